' Rewrites rows of the JISNB table for the current fiscal year and prefecture so that insurer
' codes 300 to 887 keep their values in column groups J005x–J008x and J010x, while lower codes
' have those columns set to zero. JNB0更 first reads the matching rows with one SELECT, then walks
' the reader and issues one UPDATE per row keyed by PKSEQ. It relies on FiscalYear,
' PrefectureNumber, InsurerNumber and _database from the rest of the class.
Partial Public Class ClsKousinJ

    ''総括表用データ作成
    ''' <summary>
    ''' 総括表用データ作成
    ''' </summary>
    ''' <param name="gikbn1">0:指定保険者のみ 1:選択対象の保険者すべて</param>
    Public Function JNB0更(ByVal gikbn1 As Integer) As Boolean
        ' Declared outside Try so that Finally can dispose it even when the query itself throws.
        Dim tmpreader As System.Data.Odbc.OdbcDataReader = Nothing
        ' Becomes True only after every row has been processed; any failure throws instead of
        ' leaving this False to be returned.
        Dim r As Boolean = False
        Dim strSQL As String = "" ''SQL文
        ''保険者総括表用 
        strSQL = "select "
        ' Every column is aliased with a tb1_ prefix, and the update loop reads values back by
        ' those aliases.
        strSQL += " tb1.PKSEQ as tb1_PKSEQ"
        strSQL += ",tb1.NENDO as tb1_NENDO"
        strSQL += ",tb1.TUKI as tb1_TUKI"
        strSQL += ",tb1.TCD as tb1_TCD"
        strSQL += ",tb1.HCD as tb1_HCD"
        strSQL += ",tb1.DIV as tb1_DIV"
        strSQL += ",tb1.CHKKEY as tb1_CHKKEY"
        strSQL += ",tb1.J0011 as tb1_J0011"
        strSQL += ",tb1.J0012 as tb1_J0012"
        strSQL += ",tb1.J0013 as tb1_J0013"
        strSQL += ",tb1.J0014 as tb1_J0014"
        strSQL += ",tb1.J0015 as tb1_J0015"
        strSQL += ",tb1.J0021 as tb1_J0021"
        strSQL += ",tb1.J0022 as tb1_J0022"
        strSQL += ",tb1.J0023 as tb1_J0023"
        strSQL += ",tb1.J0024 as tb1_J0024"
        strSQL += ",tb1.J0025 as tb1_J0025"
        strSQL += ",tb1.J0031 as tb1_J0031"
        strSQL += ",tb1.J0032 as tb1_J0032"
        strSQL += ",tb1.J0033 as tb1_J0033"
        strSQL += ",tb1.J0034 as tb1_J0034"
        strSQL += ",tb1.J0035 as tb1_J0035"
        strSQL += ",tb1.J0041 as tb1_J0041"
        strSQL += ",tb1.J0042 as tb1_J0042"
        strSQL += ",tb1.J0043 as tb1_J0043"
        strSQL += ",tb1.J0044 as tb1_J0044"
        strSQL += ",tb1.J0045 as tb1_J0045"
        strSQL += ",tb1.J0051 as tb1_J0051"
        strSQL += ",tb1.J0052 as tb1_J0052"
        strSQL += ",tb1.J0053 as tb1_J0053"
        strSQL += ",tb1.J0054 as tb1_J0054"
        strSQL += ",tb1.J0055 as tb1_J0055"
        strSQL += ",tb1.J0061 as tb1_J0061"
        strSQL += ",tb1.J0062 as tb1_J0062"
        strSQL += ",tb1.J0063 as tb1_J0063"
        strSQL += ",tb1.J0064 as tb1_J0064"
        strSQL += ",tb1.J0065 as tb1_J0065"
        strSQL += ",tb1.J0071 as tb1_J0071"
        strSQL += ",tb1.J0072 as tb1_J0072"
        strSQL += ",tb1.J0073 as tb1_J0073"
        strSQL += ",tb1.J0074 as tb1_J0074"
        strSQL += ",tb1.J0075 as tb1_J0075"
        strSQL += ",tb1.J0081 as tb1_J0081"
        strSQL += ",tb1.J0082 as tb1_J0082"
        strSQL += ",tb1.J0083 as tb1_J0083"
        strSQL += ",tb1.J0084 as tb1_J0084"
        strSQL += ",tb1.J0085 as tb1_J0085"
        strSQL += ",tb1.J0091 as tb1_J0091"
        strSQL += ",tb1.J0092 as tb1_J0092"
        strSQL += ",tb1.J0093 as tb1_J0093"
        strSQL += ",tb1.J0094 as tb1_J0094"
        strSQL += ",tb1.J0095 as tb1_J0095"
        strSQL += ",tb1.J0101 as tb1_J0101"
        strSQL += ",tb1.J0102 as tb1_J0102"
        strSQL += ",tb1.J0103 as tb1_J0103"
        strSQL += ",tb1.J0104 as tb1_J0104"
        strSQL += ",tb1.J0105 as tb1_J0105"
        strSQL += " from JISNB as tb1"
        ' Fiscal year is compared as a quoted string, while prefecture and insurer codes below are
        ' inserted as bare numbers.
        strSQL += "  where tb1.NENDO = " & " '" & FiscalYear & "'"
        strSQL += " " & " and " & " tb1.TCD = " & " " & Me.PrefectureNumber.ToString()
        ' gikbn1 is written into the SQL as a literal so the database picks the branch: with 0,
        ' only rows of Me.InsurerNumber match; with 1, rows of every insurer whose 保険者マスタ SEL
        ' equals 1 match; any other value makes both branches false and selects nothing.
        strSQL += " " & " and " & " ((tb1.HCD = " & " " & Me.InsurerNumber.ToString()
        strSQL += " " & " and " & "  " & gikbn1.ToString() & " = 0)"
        strSQL += " " & "or" & " ("
        strSQL += " (select SEL from 保険者マスタ where  TCD = tb1.TCD " & " and " & " HCD = tb1.HCD)  = 1"
        strSQL += " " & " and " & "  " & gikbn1.ToString() & "= 1))"
        ' Insurer codes outside 1 to 887 are never read and so are never updated; 001 is simply
        ' the number 1.
        strSQL += " " & " and " & " tb1.HCD between 001 and 887 "
        Try

            tmpreader = _database.ExecuteSql2(strSQL)

            '読込データの更新
            If tmpreader.HasRows = True Then

                Do While tmpreader.Read = True
                    ' Built fresh for each row, so statements from earlier rows never carry over.
                    Dim strUpdate As String = "UPDATE JISNB SET "
                    ' Each column keeps its stored value when HCD is 300 to 887 and becomes 0
                    ' otherwise; for example HCD 150 writes J0051 = 0, while HCD 300 writes J0051
                    ' back unchanged. And evaluates both comparisons every time.
                    strUpdate += " J0051 =  " & If(tmpreader.Item("tb1_HCD") >= 300 And tmpreader.Item("tb1_HCD") <= 887, tmpreader.Item("tb1_J0051"), 0)
                    strUpdate += ",J0052 =  " & If(tmpreader.Item("tb1_HCD") >= 300 And tmpreader.Item("tb1_HCD") <= 887, tmpreader.Item("tb1_J0052"), 0)
                    strUpdate += ",J0053 =  " & If(tmpreader.Item("tb1_HCD") >= 300 And tmpreader.Item("tb1_HCD") <= 887, tmpreader.Item("tb1_J0053"), 0)
                    strUpdate += ",J0054 =  " & If(tmpreader.Item("tb1_HCD") >= 300 And tmpreader.Item("tb1_HCD") <= 887, tmpreader.Item("tb1_J0054"), 0)
                    strUpdate += ",J0055 =  " & If(tmpreader.Item("tb1_HCD") >= 300 And tmpreader.Item("tb1_HCD") <= 887, tmpreader.Item("tb1_J0055"), 0)
                    strUpdate += ",J0061 =  " & If(tmpreader.Item("tb1_HCD") >= 300 And tmpreader.Item("tb1_HCD") <= 887, tmpreader.Item("tb1_J0061"), 0)
                    strUpdate += ",J0062 =  " & If(tmpreader.Item("tb1_HCD") >= 300 And tmpreader.Item("tb1_HCD") <= 887, tmpreader.Item("tb1_J0062"), 0)
                    strUpdate += ",J0063 =  " & If(tmpreader.Item("tb1_HCD") >= 300 And tmpreader.Item("tb1_HCD") <= 887, tmpreader.Item("tb1_J0063"), 0)
                    strUpdate += ",J0064 =  " & If(tmpreader.Item("tb1_HCD") >= 300 And tmpreader.Item("tb1_HCD") <= 887, tmpreader.Item("tb1_J0064"), 0)
                    strUpdate += ",J0065 =  " & If(tmpreader.Item("tb1_HCD") >= 300 And tmpreader.Item("tb1_HCD") <= 887, tmpreader.Item("tb1_J0065"), 0)
                    strUpdate += ",J0071 =  " & If(tmpreader.Item("tb1_HCD") >= 300 And tmpreader.Item("tb1_HCD") <= 887, tmpreader.Item("tb1_J0071"), 0)
                    strUpdate += ",J0072 =  " & If(tmpreader.Item("tb1_HCD") >= 300 And tmpreader.Item("tb1_HCD") <= 887, tmpreader.Item("tb1_J0072"), 0)
                    strUpdate += ",J0073 =  " & If(tmpreader.Item("tb1_HCD") >= 300 And tmpreader.Item("tb1_HCD") <= 887, tmpreader.Item("tb1_J0073"), 0)
                    strUpdate += ",J0074 =  " & If(tmpreader.Item("tb1_HCD") >= 300 And tmpreader.Item("tb1_HCD") <= 887, tmpreader.Item("tb1_J0074"), 0)
                    strUpdate += ",J0075 =  " & If(tmpreader.Item("tb1_HCD") >= 300 And tmpreader.Item("tb1_HCD") <= 887, tmpreader.Item("tb1_J0075"), 0)
                    strUpdate += ",J0081 =  " & If(tmpreader.Item("tb1_HCD") >= 300 And tmpreader.Item("tb1_HCD") <= 887, tmpreader.Item("tb1_J0081"), 0)
                    strUpdate += ",J0082 =  " & If(tmpreader.Item("tb1_HCD") >= 300 And tmpreader.Item("tb1_HCD") <= 887, tmpreader.Item("tb1_J0082"), 0)
                    strUpdate += ",J0083 =  " & If(tmpreader.Item("tb1_HCD") >= 300 And tmpreader.Item("tb1_HCD") <= 887, tmpreader.Item("tb1_J0083"), 0)
                    strUpdate += ",J0084 =  " & If(tmpreader.Item("tb1_HCD") >= 300 And tmpreader.Item("tb1_HCD") <= 887, tmpreader.Item("tb1_J0084"), 0)
                    strUpdate += ",J0085 =  " & If(tmpreader.Item("tb1_HCD") >= 300 And tmpreader.Item("tb1_HCD") <= 887, tmpreader.Item("tb1_J0085"), 0)
                    ' J0091–J0095 are not in the SET list, so those columns, like J0011–J0045,
                    ' keep their stored values.
                    strUpdate += ",J0101 =  " & If(tmpreader.Item("tb1_HCD") >= 300 And tmpreader.Item("tb1_HCD") <= 887, tmpreader.Item("tb1_J0101"), 0)
                    strUpdate += ",J0102 =  " & If(tmpreader.Item("tb1_HCD") >= 300 And tmpreader.Item("tb1_HCD") <= 887, tmpreader.Item("tb1_J0102"), 0)
                    strUpdate += ",J0103 =  " & If(tmpreader.Item("tb1_HCD") >= 300 And tmpreader.Item("tb1_HCD") <= 887, tmpreader.Item("tb1_J0103"), 0)
                    strUpdate += ",J0104 =  " & If(tmpreader.Item("tb1_HCD") >= 300 And tmpreader.Item("tb1_HCD") <= 887, tmpreader.Item("tb1_J0104"), 0)
                    strUpdate += ",J0105 =  " & If(tmpreader.Item("tb1_HCD") >= 300 And tmpreader.Item("tb1_HCD") <= 887, tmpreader.Item("tb1_J0105"), 0)
                    ' The PKSEQ of the row just read limits each UPDATE to that row.
                    strUpdate += " where PKSEQ = " & tmpreader.Item("tb1_PKSEQ") & ";"

                    ' Each statement runs at once and no transaction is opened here, so rows
                    ' updated before a failure stay updated.
                    _database.ExecuteSql(strUpdate)
                Loop
            End If
            r = True

        Catch ex As Exception
            ' Prefixes the message with the method name and keeps the original as the inner
            ' exception; callers receive this exception, never a False result.
            Throw New Exception("JNB0更 " & ex.Message, ex)
        Finally
            'データリーダーはクローズ
            If tmpreader IsNot Nothing Then
                ' Runs on success and failure alike, releasing the reader.
                tmpreader.Dispose()
            End If
        End Try
        ' Only reached when no exception escaped, so the value returned here is always True.
        Return r
    End Function


End Class
