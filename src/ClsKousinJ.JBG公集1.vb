' Rebuilds one prefecture-level summary row in JBNG for a fiscal year. JBG公集1 first deletes the
' JBNG rows for the year, prefecture and insurer. It then sums the JISNG detail columns of
' insurers 001–299 that 報告マスタ flags with J_ADD = 1. Finally it inserts those totals, plus derived
' balance columns, under HCD 999. Every SQL statement goes through _database, and the class-level
' _checkKey is set inside the method before the insert reads it. Delete, select and insert run in
' that order inside one Try, so a failure stops the later steps.
Partial Public Class ClsKousinJ

    ''' <summary>
    ''' Declared As Object, so ExecuteSql and ExecuteSql2 are late-bound and resolved at run time. A
    ''' missing or mistyped method shows up only when the call runs, not at compile time.
    ''' </summary>
    Private _database As Object

    '変更したらこれも変更のこと―>  FNC_JBG実行(xxxx).vb('xxxx'をコピー)
    Function JBG公集1() As Boolean

        'JBNGにINSERTするSQL作成
        Dim setsql As String = ""
        Dim getsql As String = ""
        ' Starts as Nothing so the Finally block can tell whether ExecuteSql2 ever returned a
        ' reader before disposing it.
        Dim rs As Odbc.OdbcDataReader = Nothing

        ' The method never actually returns False. The result becomes True only after the whole
        ' Try succeeds, and every failure is rethrown from the Catch, so callers get either True
        ' or an exception.
        JBG公集1 = False
        '------------------------------
        '   CHKKEY GET
        '------------------------------

        _checkKey = FiscalYear.ToString("yyyy") + "000000" + PrefectureNumber.ToString("d2") + InsurerNumber.ToString("d3") + Division.ToString("d2")
        '------------------------------
        '   対象をDELETE
        '------------------------------
        Dim delsql As String = "delete from JBNG"
        ' Values are concatenated straight into the SQL text. This delete is keyed on
        ' InsurerNumber, while the row inserted later uses HCD 999, so only an InsurerNumber of
        ' 999 matches the inserted row.
        delsql &= " where nendo = '" & FiscalYear & "' and tcd = " & PrefectureNumber.ToString & " and hcd = " & InsurerNumber & ";"
        '----------------------------------------------------------------------------------------------------------------------
        '   JISNG SELECT
        '----------------------------------------------------------------------------------------------------------------------
        getsql = "select "
        ' Only NENDO and TCD are selected unsummed, because the query groups by exactly those two
        ' columns.
        getsql &= " NENDO as tb1_NENDO "
        getsql &= ",TCD   as tb1_TCD "
        getsql &= ",sum(J0011) as tb1_J0011"
        getsql &= ",sum(J0012) as tb1_J0012"
        getsql &= ",sum(J0013) as tb1_J0013"
        getsql &= ",sum(J0014) as tb1_J0014"
        getsql &= ",sum(J0021) as tb1_J0021"
        getsql &= ",sum(J0022) as tb1_J0022"
        getsql &= ",sum(J0023) as tb1_J0023"
        getsql &= ",sum(J0024) as tb1_J0024"
        getsql &= ",sum(J0031) as tb1_J0031"
        getsql &= ",sum(J0032) as tb1_J0032"
        getsql &= ",sum(J0033) as tb1_J0033"
        getsql &= ",sum(J0034) as tb1_J0034"
        getsql &= ",sum(J0041) as tb1_J0041"
        getsql &= ",sum(J0042) as tb1_J0042"
        getsql &= ",sum(J0043) as tb1_J0043"
        getsql &= ",sum(J0044) as tb1_J0044"
        getsql &= ",sum(J0051) as tb1_J0051"
        getsql &= ",sum(J0052) as tb1_J0052"
        getsql &= ",sum(J0053) as tb1_J0053"
        getsql &= ",sum(J0054) as tb1_J0054"
        getsql &= ",sum(J0061) as tb1_J0061"
        getsql &= ",sum(J0062) as tb1_J0062"
        getsql &= ",sum(J0063) as tb1_J0063"
        getsql &= ",sum(J0064) as tb1_J0064"
        getsql &= ",sum(J0071) as tb1_J0071"
        getsql &= ",sum(J0072) as tb1_J0072"
        ' The J0075, J0085, J0095, J0105 and J0135 sums are the ones subtracted when the JB00x3
        ' balances are derived before the insert.
        getsql &= ",sum(J0075) as tb1_J0075"
        getsql &= ",sum(J0131) as tb1_J0131"
        getsql &= ",sum(J0132) as tb1_J0132"
        getsql &= ",sum(J0135) as tb1_J0135"
        getsql &= ",sum(J0082) as tb1_J0082"
        getsql &= ",sum(J0085) as tb1_J0085"
        getsql &= ",sum(J0091) as tb1_J0091"
        getsql &= ",sum(J0092) as tb1_J0092"
        getsql &= ",sum(J0095) as tb1_J0095"
        getsql &= ",sum(J0121) as tb1_J0121"
        getsql &= ",sum(J0122) as tb1_J0122"
        getsql &= ",sum(J0125) as tb1_J0125"
        getsql &= ",sum(J0101) as tb1_J0101"
        getsql &= ",sum(J0102) as tb1_J0102"
        getsql &= ",sum(J0105) as tb1_J0105"

        ' Filters on one year and one prefecture, then groups by nendo and tcd, so the result has
        ' at most one row. If no insurer qualifies, GROUP BY yields no rows at all, not a row of
        ' zeros.
        getsql &= " from JISNG as tb1"
        ' The 報告マスタ subquery is scalar. If it finds no row, NULL = 1 is not true and the insurer
        ' is excluded. If it finds several rows for one TCD/HCD, the database rejects the query.
        getsql &= "  where tb1.NENDO =  '" & FiscalYear & "' " & _
                  "  and  tb1.TCD =  " & PrefectureNumber.ToString & " " & _
                  "  and  tb1.HCD between 001 and 299 " & _
                  " and   (select J_ADD from 報告マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD) " & _
                  " = 1 and tb1.NENDO =  '" & FiscalYear & "' " & _
                  "  and  tb1.TCD =  " & PrefectureNumber.ToString & " " & _
                  " and  tb1.HCD between 001 and 299 " & _
                  " and   (select J_ADD from 報告マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD) " & _
                  " = 1 group by nendo, tcd"
        getsql += ";"

        Try

            ' The delete runs before the select and the insert. If it throws, nothing is read or
            ' inserted.
            _database.ExecuteSql(delsql)
            rs = _database.ExecuteSql2(getsql) '県SELECT

            ' With no qualifying rows, nothing is inserted, yet the JBNG rows removed above stay
            ' deleted and the method still returns True.
            If (rs.HasRows) Then

                ' A single Read is enough because the grouping allows at most one row.
                rs.Read()

                ' Each sum is cast to Decimal. A column whose values are all NULL sums to NULL,
                ' and the DBNull conversion then throws, which reaches the caller as the wrapped
                ' exception.
                Dim tb1_J0011 As Decimal = rs("tb1_J0011")
                Dim tb1_J0012 As Decimal = rs("tb1_J0012")
                Dim tb1_J0013 As Decimal = rs("tb1_J0013")
                Dim tb1_J0014 As Decimal = rs("tb1_J0014")
                Dim tb1_J0021 As Decimal = rs("tb1_J0021")
                Dim tb1_J0022 As Decimal = rs("tb1_J0022")
                Dim tb1_J0023 As Decimal = rs("tb1_J0023")
                Dim tb1_J0024 As Decimal = rs("tb1_J0024")
                Dim tb1_J0031 As Decimal = rs("tb1_J0031")
                Dim tb1_J0032 As Decimal = rs("tb1_J0032")
                Dim tb1_J0033 As Decimal = rs("tb1_J0033")
                Dim tb1_J0034 As Decimal = rs("tb1_J0034")
                Dim tb1_J0041 As Decimal = rs("tb1_J0041")
                Dim tb1_J0042 As Decimal = rs("tb1_J0042")
                Dim tb1_J0043 As Decimal = rs("tb1_J0043")
                Dim tb1_J0044 As Decimal = rs("tb1_J0044")
                Dim tb1_J0051 As Decimal = rs("tb1_J0051")
                Dim tb1_J0052 As Decimal = rs("tb1_J0052")
                Dim tb1_J0053 As Decimal = rs("tb1_J0053")
                Dim tb1_J0054 As Decimal = rs("tb1_J0054")
                Dim tb1_J0061 As Decimal = rs("tb1_J0061")
                Dim tb1_J0062 As Decimal = rs("tb1_J0062")
                Dim tb1_J0063 As Decimal = rs("tb1_J0063")
                Dim tb1_J0064 As Decimal = rs("tb1_J0064")
                Dim tb1_J0071 As Decimal = rs("tb1_J0071")
                Dim tb1_J0072 As Decimal = rs("tb1_J0072")
                Dim tb1_J0075 As Decimal = rs("tb1_J0075")
                Dim tb1_J0131 As Decimal = rs("tb1_J0131")
                Dim tb1_J0132 As Decimal = rs("tb1_J0132")
                Dim tb1_J0135 As Decimal = rs("tb1_J0135")
                Dim tb1_J0082 As Decimal = rs("tb1_J0082")
                Dim tb1_J0085 As Decimal = rs("tb1_J0085")
                Dim tb1_J0091 As Decimal = rs("tb1_J0091")
                Dim tb1_J0092 As Decimal = rs("tb1_J0092")
                Dim tb1_J0095 As Decimal = rs("tb1_J0095")
                Dim tb1_J0121 As Decimal = rs("tb1_J0121")
                Dim tb1_J0122 As Decimal = rs("tb1_J0122")
                Dim tb1_J0125 As Decimal = rs("tb1_J0125")
                Dim tb1_J0101 As Decimal = rs("tb1_J0101")
                Dim tb1_J0102 As Decimal = rs("tb1_J0102")
                Dim tb1_J0105 As Decimal = rs("tb1_J0105")


                Dim wjb0073 As Decimal
                Dim wjb0083 As Decimal
                Dim wjb0093 As Decimal
                Dim wjb0103 As Decimal

                ' These four balances repeat the JB0073, JB0083, JB0093 and JB0103 formulas used
                ' in the VALUES list, so JB0113 can total them. For example, J0071 = 500, J0072 =
                ' 120 and J0075 = 30 give 350.
                wjb0073 = tb1_J0071 - tb1_J0072 - tb1_J0075
                wjb0083 = -tb1_J0082 - tb1_J0085
                wjb0093 = tb1_J0091 - tb1_J0092 - tb1_J0095
                wjb0103 = tb1_J0101 - tb1_J0102 - tb1_J0105


                ' The column list and the VALUES list below are matched by position. Adding,
                ' removing or reordering a column means changing both lists at the same place.
                setsql = "insert into JBNG("
                setsql &= "  NENDO"
                setsql &= " ,TUKI"
                setsql &= " ,TCD"
                setsql &= " ,HCD"
                setsql &= " ,DIV"
                setsql &= " ,CHKKEY"
                setsql &= " ,JB0011"
                setsql &= " ,JB0012"
                setsql &= " ,JB0013"
                setsql &= " ,JB0014"
                setsql &= " ,JB0015"
                setsql &= " ,JB0021"
                setsql &= " ,JB0022"
                setsql &= " ,JB0023"
                setsql &= " ,JB0024"
                setsql &= " ,JB0025"
                setsql &= " ,JB0031"
                setsql &= " ,JB0032"
                setsql &= " ,JB0033"
                setsql &= " ,JB0034"
                setsql &= " ,JB0035"
                setsql &= " ,JB0041"
                setsql &= " ,JB0042"
                setsql &= " ,JB0043"
                setsql &= " ,JB0044"
                setsql &= " ,JB0045"
                setsql &= " ,JB0051"
                setsql &= " ,JB0052"
                setsql &= " ,JB0053"
                setsql &= " ,JB0054"
                setsql &= " ,JB0055"
                setsql &= " ,JB0061"
                setsql &= " ,JB0062"
                setsql &= " ,JB0063"
                setsql &= " ,JB0064"
                setsql &= " ,JB0065"
                setsql &= " ,JB0071"
                setsql &= " ,JB0072"
                setsql &= " ,JB0073"
                setsql &= " ,JB0075"
                setsql &= " ,JB0131"
                setsql &= " ,JB0132"
                setsql &= " ,JB0133"
                setsql &= " ,JB0135"
                setsql &= " ,JB0082"
                setsql &= " ,JB0083"
                setsql &= " ,JB0085"
                setsql &= " ,JB0091"
                setsql &= " ,JB0092"
                setsql &= " ,JB0093"
                setsql &= " ,JB0095"
                setsql &= " ,JB0121"
                setsql &= " ,JB0122"
                setsql &= " ,JB0123"
                setsql &= " ,JB0125"
                setsql &= " ,JB0101"
                setsql &= " ,JB0102"
                setsql &= " ,JB0103"
                setsql &= " ,JB0105"
                setsql &= " ,JB0111"
                setsql &= " ,JB0112"
                setsql &= " ,JB0113"
                setsql &= " ,JB0115"
                setsql &= ")"
                setsql &= " values("
                setsql += " '" & rs("tb1_NENDO") & "'"
                ' TUKI is written as NULL because the row covers the whole fiscal year, not a
                ' single month.
                setsql &= ",null"
                ' TCD is taken from the result row. It equals PrefectureNumber because the select
                ' filters on it.
                setsql += "," & rs("tb1_TCD")
                ' HCD is the literal 999, not any of the insurer codes 001–299 that were summed
                ' into this row.
                setsql += "," & 999
                setsql += "," & Division
                ' _checkKey was built at the start of the method as FiscalYear formatted "yyyy",
                ' six zeros, then the prefecture in 2 digits, the insurer in 3 and the division in
                ' 2. For example, prefecture 5, insurer 12 and division 1 add "05", "012" and "01"
                ' after the zeros.
                setsql += ",'" & _checkKey & "'"
                setsql &= "," & tb1_J0011 'JB0011   1.財政力指数
                setsql &= "," & tb1_J0012 'JB0012   2.標　準　財　政　規　模
                setsql &= "," & tb1_J0013 '          基準財政収入額
                setsql &= "," & tb1_J0014 '          基準財政需要額
                ' Derived total for the group: first column minus second, plus third and fourth.
                ' For example, 100 − 30 + 5 + 2 = 77. The same shape repeats for JB0025 through
                ' JB0065.
                setsql &= "," & tb1_J0011 - tb1_J0012 + tb1_J0013 + tb1_J0014 'JB0015
                setsql &= "," & tb1_J0021 '3.税収入額
                setsql &= "," & tb1_J0022 '債務負担行為に基づく支出額
                setsql &= "," & tb1_J0023 '1・2に準ずる収入額（使用料予測額）
                setsql &= "," & tb1_J0024 '1・2に準ずる支出額
                setsql &= "," & tb1_J0021 - tb1_J0022 + tb1_J0023 + tb1_J0024 'JB0025
                setsql &= "," & tb1_J0031 '4．　土　地
                setsql &= "," & tb1_J0032 ' "　　資金収入額
                setsql &= "," & tb1_J0033 ' "  除却費及損却費
                setsql &= "," & tb1_J0034 ' "　　減価償却額
                setsql &= "," & tb1_J0031 - tb1_J0032 + tb1_J0033 + tb1_J0034 'JB0035
                setsql &= "," & tb1_J0041 '　　建　物
                setsql &= "," & tb1_J0042 ' "　資金収入額
                setsql &= "," & tb1_J0043 '  "　 除却費及損却費
                setsql &= "," & tb1_J0044 ' "　　減価償却額
                setsql &= "," & tb1_J0041 - tb1_J0042 + tb1_J0043 + tb1_J0044 'JB0045
                setsql &= "," & tb1_J0051 ' 5　工作物
                setsql &= "," & tb1_J0052 ' "　資金収入額
                setsql &= "," & tb1_J0053 '  "　 除却費及損却費
                setsql &= "," & tb1_J0054 ' 　"　減価償却額
                setsql &= "," & tb1_J0051 - tb1_J0052 + tb1_J0053 + tb1_J0054 'JB0055
                setsql &= "," & tb1_J0061 ' 6　立　　木竹
                setsql &= "," & tb1_J0062 ' "　資金収入額
                setsql &= "," & tb1_J0063 ' "　 除却費及損却費
                setsql &= "," & tb1_J0064 ' 　"　減価償却額
                setsql &= "," & tb1_J0061 - tb1_J0062 + tb1_J0063 + tb1_J0064 'JB0065
                setsql &= "," & tb1_J0071 ' 7 .投資及出資金　　指定正味財産増加額（仮）
                setsql &= "," & tb1_J0072 ' "　　指定正味財産減少額 (仮)
                ' Balance columns in the 7, 8, 10, 12 and 13 groups use the other shape: first
                ' column minus second minus fifth. For example, 500 − 120 − 30 = 350.
                setsql &= "," & tb1_J0071 - tb1_J0072 - tb1_J0075 ' JB0073
                setsql &= "," & tb1_J0075 ' JB0075
                '              JBNG作成起票による自動振替仕訳(土地売却、建物売却、固定資産売却益)
                setsql &= "," & tb1_J0131 'JB0131   8. 土地売却額
                setsql &= "," & tb1_J0132 ' JB0132   資金収入額
                setsql &= "," & tb1_J0131 - tb1_J0132 - tb1_J0135 ' JB0133
                setsql &= "," & tb1_J0135 'JB0135   固定資産売却益
                setsql &= "," & tb1_J0082 '9. 投資及出資金に係る使用料等収入額（減額） JB0082
                ' Group 9 has no first column, so JB0083 is the negation of both terms. For
                ' example, J0082 = 40 and J0085 = 10 give −50.
                setsql &= "," & -tb1_J0082 - tb1_J0085 ' JB0083
                setsql &= "," & tb1_J0085 ' JB0085  投資及出資金に係る使用料等予測額
                setsql &= "," & tb1_J0091 ' JB0091  10. 貸　付　金
                setsql &= "," & tb1_J0092 ' JB0092  資金支出額
                setsql &= "," & tb1_J0091 - tb1_J0092 - tb1_J0095 ' JB0093
                setsql &= "," & tb1_J0095 ' JB0095
                setsql &= "," & tb1_J0121 ' JB0121  12. 徴収不能引当金
                setsql &= "," & tb1_J0122 ' JB0122
                setsql &= "," & tb1_J0121 - tb1_J0122 - tb1_J0125 ' JB0123
                setsql &= "," & tb1_J0125 ' JB0125
                setsql &= "," & tb1_J0101 ' JB0101  13. 有価証券
                setsql &= "," & tb1_J0102 ' JB0102
                setsql &= "," & tb1_J0101 - tb1_J0102 - tb1_J0105 ' JB0103
                setsql &= "," & tb1_J0105 ' JB0105
                ' JB0111 totals only the first columns of groups 7, 10 and 13, because group 9 has
                ' no such column.
                setsql &= "," & tb1_J0071 + tb1_J0091 + tb1_J0101 ' JB0111
                setsql &= "," & tb1_J0072 + tb1_J0082 + tb1_J0092 + tb1_J0102 ' JB0112
                ' JB0113 adds the four precomputed balances, so it always equals the sum of the
                ' JB0073, JB0083, JB0093 and JB0103 values in this same row.
                setsql &= "," & wjb0073 + wjb0083 + wjb0093 + wjb0103 ' JB0113
                setsql &= "," & tb1_J0075 + tb1_J0085 + tb1_J0095 + tb1_J0105 ' JB0115
                setsql &= ");"

                ' The insert runs on the same _database object as the delete, after the reader has
                ' been fully read.
                _database.ExecuteSql(setsql)

            End If
            JBG公集1 = True

        Catch ex As Exception
            ' The error is rethrown with the method name prefixed to the message and the original
            ' kept as InnerException. The Finally block still disposes the reader.
            Throw New Exception("JBG公集1 " + ex.Message, ex)
        Finally
            If rs IsNot Nothing Then rs.Dispose()
        End Try

    End Function

End Class
