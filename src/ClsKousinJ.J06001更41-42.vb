' Prepares two stages of the J06001 update for the fiscal year, prefecture and insurer held by the
' class in FiscalYear, PrefectureNumber and InsurerNumber, running all SQL through _database.
' J06001更41 empties the work table JISY07WK and refills it with one row per qualifying JISY08F41
' row, pairing each row with the row 18 DIV numbers above it to compute a combined count.
' J06001更42 finds the DIV 00 rows of JISY07002 for the same scope and resets a block of their
' per-column values to empty text or zero. Both take gikbn1 to choose between the single insurer
' (0) and every insurer flagged with SEL = 1 in 保険者マスタ (1). Both report failure by throwing rather
' than by returning False.
Imports System.Data.Odbc
Partial Public Class ClsKousinJ
    ''' <summary>
    ''' Reads the matching JISY08F41 rows through an OdbcDataReader and issues one INSERT into
    ''' JISY07WK per row as it reads, so the work table ends up holding the selected rows in their
    ''' transformed form. Returns True once every row is written; any failure in the select or an
    ''' insert is rethrown, so False never reaches the caller.
    ''' </summary>
    Public Function J06001更41(ByVal gikbn1 As Integer) As Boolean
        Dim RecData As OdbcDataReader = Nothing
        Dim Ret As Boolean = False
        ' The work table is emptied before the select so each call leaves only this run's rows;
        ' without it a second call would append duplicates. The delete runs outside the Try, so an
        ' error here propagates without the J06001更41 prefix.
        _database.ExecuteSql("Delete From JISY07WK")
        Dim SqlSt As String = ""
        SqlSt = "select "
        SqlSt &= " tb1.NENDO as tb1_NENDO"            '年度
        SqlSt &= ",tb1.TUKI as tb1_TUKI"              '審査年月
        SqlSt &= ",tb1.TCD as tb1_TCD"                '都道府県
        SqlSt &= ",tb1.HCD as tb1_HCD"                '保険者
        SqlSt &= ",tb1.DIV as tb1_DIV"                '縦計番号
        SqlSt &= ",tb1.CHKKEY as tb1_CHKKEY"          'ﾁｪｯｸｹｰ
        SqlSt &= ",tb1.J0001 as tb1_J0001"            'ﾃ-ﾌﾞﾙ入力_被保険者区分
        SqlSt &= ",tb1.J0002 as tb1_J0002"            'ﾃ-ﾌﾞﾙ入力_保険割合
        SqlSt &= ",tb1.J0003 as tb1_J0003"            'ﾃ-ﾌﾞﾙ入力_入院区分
        SqlSt &= ",tb1.J0004 as tb1_J0004"            'ﾃ-ﾌﾞﾙ入力_医科入院外区分
        SqlSt &= ",tb1.J0010 as tb1_J0010"            '高額該当番号
        SqlSt &= ",tb1.J0011 as tb1_J0011"            '補正後請求件数
        SqlSt &= ",tb1.J0014 as tb1_J0014"            '過誤減件数
        SqlSt &= ",tb1.J0017 as tb1_J0017"            '補正後請求額
        SqlSt &= " from JISY08F41 as tb1"
        ' gikbn1 is spliced in as a literal, so with 0 the insurer test reads (HCD = InsurerNumber
        ' and 0 = 0) or (SEL = 1 and 0 = 1) and selects one insurer; with 1 it selects every
        ' insurer whose 保険者マスタ row has SEL = 1, and any other value matches no rows. Rows also
        ' need a non-empty J0010, HCD 1–299 and DIV 1–18, and are kept when their own J0011 or the
        ' J0011 of the same key at DIV+18 is non-zero; a missing companion row gives NULL, which
        ' fails the <>0 test.
        SqlSt &= " " & " where tb1.NENDO = " & " '" & FiscalYear & "'" & " " & " and " & " tb1.TCD = " & " " & PrefectureNumber.ToString & " " & " and " & " ((tb1.HCD = " & " " & InsurerNumber.ToString & " " & " and " & "  " & gikbn1.ToString & " = 0) or ( " & "(select SEL from 保険者マスタ where " & " TCD = tb1.TCD " & " and " & " HCD = tb1.HCD" & ") " & " = 1 " & " and " & "  " & gikbn1.ToString & "= 1))" & " " & " and " & " tb1.J0010<>''" & " " & " and " & " tb1.HCD between 001 and 299" & " " & " and " & " tb1.DIV between 01 and 18" & " " & " and " & " (tb1.J0011<>0 " & " or " & " ( " & "(select J0011 from JISY08F41 where " & " NENDO = tb1.NENDO " & " and " & " TCD = tb1.TCD " & " and " & " HCD = tb1.HCD " & " and " & " DIV = tb1.DIV+18) <>0)) "
        Try
            ' When the select returns no rows the loop is skipped, nothing is inserted and the
            ' method still returns True, leaving JISY07WK empty.
            RecData = _database.ExecuteSql2(SqlSt)
            If RecData.HasRows = True Then
                While RecData.Read = True
                    Dim Str As String
                    ' The key and table-input columns are copied as they are; J0040 to J0045
                    ' receive values derived below, in the same order as this column list.
                    Str = "insert into JISY07WK("
                    Str &= "  NENDO"            '年度
                    Str &= " ,TUKI"              '審査年月
                    Str &= " ,TCD"                '都道府県
                    Str &= " ,HCD"                '保険者
                    Str &= " ,DIV"                '縦計番号
                    Str &= " ,CHKKEY"          'ﾁｪｯｸｹｰ
                    Str &= " ,J0001"            'ﾃ-ﾌﾞﾙ入力_被保険者区分
                    Str &= " ,J0002"            'ﾃ-ﾌﾞﾙ入力_保険割合
                    Str &= " ,J0003"            'ﾃ-ﾌﾞﾙ入力_入院区分
                    Str &= " ,J0004"            'ﾃ-ﾌﾞﾙ入力_医科入院外区分
                    Str &= " ,J0040"
                    Str &= " ,J0041"
                    Str &= " ,J0042"
                    Str &= " ,J0044"
                    Str &= " ,J0045"

                    Str &= ")"
                    Str &= " values("
                    ' NENDO is always quoted; TUKI becomes the bare keyword null when the reader
                    ' holds DBNull and a quoted literal otherwise.
                    Str += " '" + RecData("tb1_NENDO") + "'" '年度
                    Str += "," + IIf(IsDBNull(RecData("tb1_TUKI")) = True, "null", "'" & RecData("tb1_TUKI") & "'")
                    ' TCD, HCD and DIV go in unquoted, as numbers, matching how the select
                    ' compares them.
                    Str &= "," & "" & RecData("tb1_TCD").ToString & ""
                    Str &= "," & "" & RecData("tb1_HCD").ToString & ""
                    Str &= "," & "" & RecData("tb1_DIV").ToString & ""
                    ' Text values have each single quote doubled so a value such as O'X stays one
                    ' SQL literal.
                    Str += ",'" + RecData("tb1_CHKKEY").ToString.Replace("'", "''") + "'" 'ﾁｪｯｸｹｰ
                    Str += ",'" + RecData("tb1_J0001").ToString.Replace("'", "''") + "'" 'ﾃｰﾌﾞﾙ入力被保険者区分
                    Str += ",'" + RecData("tb1_J0002").ToString.Replace("'", "''") + "'" 'ﾃｰﾌﾞﾙ入力保険割合
                    Str += ",'" + RecData("tb1_J0003").ToString.Replace("'", "''") + "'" 'ﾃｰﾌﾞﾙ入力入院区分
                    Str += ",'" + RecData("tb1_J0004").ToString.Replace("'", "''") + "'" 'ﾃｰﾌﾞﾙ入力医科入院外区分

                    ' J0010 is stored in J0040.
                    Str += ",'" + RecData("tb1_J0010").ToString.Replace("'", "''") + "'"
                    ' J0041 holds the net count across the DIV pair: this row's J0011 minus J0014,
                    ' plus what Refer2 returns for J0011-J0014 on the same NENDO, TCD and HCD at
                    ' DIV+18, with "" passed as its last argument. The + 18 binds before &, so DIV
                    ' 5 looks up DIV 23. Example: J0011 = 10 and J0014 = 2 with Refer2 yielding 3
                    ' give 11.
                    Str &= "," & "" & ((RecData("tb1_J0011") - RecData("tb1_J0014")) + Refer2("JISY08F41", "J0011-J0014", "NENDO = '" & RecData("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RecData("tb1_TCD") & " And " & "HCD" & " = " & RecData("tb1_HCD") & " And " & "DIV" & " = " & RecData("tb1_DIV") + 18, "")).ToString & ""
                    ' J0042 and J0045 always start at 0, while J0044 takes J0017 unchanged.
                    Str &= "," & "0"
                    Str &= "," & "" & RecData("tb1_J0017").ToString & ""
                    Str &= "," & "0"
                    Str &= ");"
                    ' Each INSERT runs as soon as its row is read, while the reader is still open.
                    _database.ExecuteSql(Str)
                End While
            End If
            Ret = True
        Catch oExcept As Exception
            ' The method name is prefixed to the message and the original exception kept as
            ' InnerException, so callers can tell which stage failed.
            Throw New Exception("J06001更41 " & oExcept.Message, oExcept)
        Finally
            ' Finally releases the reader whether the loop finished or threw.
            If RecData IsNot Nothing Then
                RecData.Dispose()
            End If
        End Try
        Return Ret
    End Function
    ''' <summary>
    ''' Resets, for every DIV 00 row of JISY07002 in scope, the J400101–J400409 and J4040xx columns
    ''' to empty text and the J4041xx, J4044xx and J4045xx columns to zero, one UPDATE per row keyed
    ''' by PKSEQ. Unlike J06001更41 it deletes and inserts nothing; True is returned after the last
    ''' update, and failures are rethrown.
    ''' </summary>
    Public Function J06001更42(ByVal gikbn1 As Integer) As Boolean
        Dim RecData As OdbcDataReader = Nothing
        Dim Ret As Boolean = False
        Dim SqlSt As String = ""
        SqlSt = "select "
        ' PKSEQ identifies the row each UPDATE resets.
        SqlSt &= " tb1.PKSEQ as tb1_PKSEQ"            '連番
        SqlSt &= ",tb1.NENDO as tb1_NENDO"            '年度
        SqlSt &= ",tb1.TUKI as tb1_TUKI"              '審査年月
        SqlSt &= ",tb1.TCD as tb1_TCD"                '都道府県
        SqlSt &= ",tb1.HCD as tb1_HCD"                '保険者
        SqlSt &= ",tb1.DIV as tb1_DIV"                '縦計番号
        SqlSt &= ",tb1.CHKKEY as tb1_CHKKEY"          'ﾁｪｯｸｹｰ
        SqlSt &= ",tb1.J400101 as tb1_J400101"        '医科本人外来
        SqlSt &= ",tb1.J400102 as tb1_J400102"        '医科本人外来
        SqlSt &= ",tb1.J400103 as tb1_J400103"        '医科本人外来
        SqlSt &= ",tb1.J400104 as tb1_J400104"        '医科本人外来
        SqlSt &= ",tb1.J400105 as tb1_J400105"        '医科本人外来
        SqlSt &= ",tb1.J400106 as tb1_J400106"        '医科本人外来
        SqlSt &= ",tb1.J400107 as tb1_J400107"        '医科本人外来
        SqlSt &= ",tb1.J400108 as tb1_J400108"        '医科本人外来
        SqlSt &= ",tb1.J400109 as tb1_J400109"        '医科本人外来
        SqlSt &= ",tb1.J400201 as tb1_J400201"        '医科本人訪問
        SqlSt &= ",tb1.J400202 as tb1_J400202"        '医科本人訪問
        SqlSt &= ",tb1.J400203 as tb1_J400203"        '医科本人訪問
        SqlSt &= ",tb1.J400204 as tb1_J400204"        '医科本人訪問
        SqlSt &= ",tb1.J400205 as tb1_J400205"        '医科本人訪問
        SqlSt &= ",tb1.J400206 as tb1_J400206"        '医科本人訪問
        SqlSt &= ",tb1.J400207 as tb1_J400207"        '医科本人訪問
        SqlSt &= ",tb1.J400208 as tb1_J400208"        '医科本人訪問
        SqlSt &= ",tb1.J400209 as tb1_J400209"        '医科本人訪問
        SqlSt &= ",tb1.J400301 as tb1_J400301"        '医科本人入院
        SqlSt &= ",tb1.J400302 as tb1_J400302"        '医科本人入院
        SqlSt &= ",tb1.J400303 as tb1_J400303"        '医科本人入院
        SqlSt &= ",tb1.J400304 as tb1_J400304"        '医科本人入院
        SqlSt &= ",tb1.J400305 as tb1_J400305"        '医科本人入院
        SqlSt &= ",tb1.J400306 as tb1_J400306"        '医科本人入院
        SqlSt &= ",tb1.J400307 as tb1_J400307"        '医科本人入院
        SqlSt &= ",tb1.J400308 as tb1_J400308"        '医科本人入院
        SqlSt &= ",tb1.J400309 as tb1_J400309"        '医科本人入院
        SqlSt &= ",tb1.J400401 as tb1_J400401"        '医科本人歯科
        SqlSt &= ",tb1.J400402 as tb1_J400402"        '医科本人歯科
        SqlSt &= ",tb1.J400403 as tb1_J400403"        '医科本人歯科
        SqlSt &= ",tb1.J400404 as tb1_J400404"        '医科本人歯科
        SqlSt &= ",tb1.J400405 as tb1_J400405"        '医科本人歯科
        SqlSt &= ",tb1.J400406 as tb1_J400406"        '医科本人歯科
        SqlSt &= ",tb1.J400407 as tb1_J400407"        '医科本人歯科
        SqlSt &= ",tb1.J400408 as tb1_J400408"        '医科本人歯科
        SqlSt &= ",tb1.J400409 as tb1_J400409"        '医科本人歯科
        SqlSt &= ",tb1.J404001 as tb1_J404001"        '食事外来
        SqlSt &= ",tb1.J404002 as tb1_J404002"        '食事外来
        SqlSt &= ",tb1.J404003 as tb1_J404003"        '食事外来
        SqlSt &= ",tb1.J404004 as tb1_J404004"        '食事外来
        SqlSt &= ",tb1.J404005 as tb1_J404005"        '食事外来
        SqlSt &= ",tb1.J404006 as tb1_J404006"        '食事外来
        SqlSt &= ",tb1.J404007 as tb1_J404007"        '食事外来
        SqlSt &= ",tb1.J404008 as tb1_J404008"        '食事外来
        SqlSt &= ",tb1.J404009 as tb1_J404009"        '食事外来
        SqlSt &= ",tb1.J404101 as tb1_J404101"        '本人外来対象
        SqlSt &= ",tb1.J404102 as tb1_J404102"        '本人外来対象
        SqlSt &= ",tb1.J404103 as tb1_J404103"        '本人外来対象
        SqlSt &= ",tb1.J404104 as tb1_J404104"        '本人外来対象
        SqlSt &= ",tb1.J404105 as tb1_J404105"        '本人外来対象
        SqlSt &= ",tb1.J404106 as tb1_J404106"        '本人外来対象
        SqlSt &= ",tb1.J404107 as tb1_J404107"        '本人外来対象
        SqlSt &= ",tb1.J404108 as tb1_J404108"        '本人外来対象
        SqlSt &= ",tb1.J404109 as tb1_J404109"        '本人外来対象
        SqlSt &= ",tb1.J404201 as tb1_J404201"        '本人訪問対象
        SqlSt &= ",tb1.J404202 as tb1_J404202"        '本人訪問対象
        SqlSt &= ",tb1.J404203 as tb1_J404203"        '本人訪問対象
        SqlSt &= ",tb1.J404204 as tb1_J404204"        '本人訪問対象
        SqlSt &= ",tb1.J404205 as tb1_J404205"        '本人訪問対象
        SqlSt &= ",tb1.J404206 as tb1_J404206"        '本人訪問対象
        SqlSt &= ",tb1.J404207 as tb1_J404207"        '本人訪問対象
        SqlSt &= ",tb1.J404208 as tb1_J404208"        '本人訪問対象
        SqlSt &= ",tb1.J404209 as tb1_J404209"        '本人訪問対象
        SqlSt &= ",tb1.J404401 as tb1_J404401"        '食事訪問対象
        SqlSt &= ",tb1.J404402 as tb1_J404402"        '食事訪問対象
        SqlSt &= ",tb1.J404403 as tb1_J404403"        '食事訪問対象
        SqlSt &= ",tb1.J404404 as tb1_J404404"        '食事訪問対象
        SqlSt &= ",tb1.J404405 as tb1_J404405"        '食事訪問対象
        SqlSt &= ",tb1.J404406 as tb1_J404406"        '食事訪問対象
        SqlSt &= ",tb1.J404407 as tb1_J404407"        '食事訪問対象
        SqlSt &= ",tb1.J404408 as tb1_J404408"        '食事訪問対象
        SqlSt &= ",tb1.J404409 as tb1_J404409"        '食事訪問対象
        SqlSt &= ",tb1.J404501 as tb1_J404501"        '医科食事訪問対象
        SqlSt &= ",tb1.J404502 as tb1_J404502"        '医科食事訪問対象
        SqlSt &= ",tb1.J404503 as tb1_J404503"        '医科食事訪問対象
        SqlSt &= ",tb1.J404504 as tb1_J404504"        '医科食事訪問対象
        SqlSt &= ",tb1.J404505 as tb1_J404505"        '医科食事訪問対象
        SqlSt &= ",tb1.J404506 as tb1_J404506"        '医科食事訪問対象
        SqlSt &= ",tb1.J404507 as tb1_J404507"        '医科食事訪問対象
        SqlSt &= ",tb1.J404508 as tb1_J404508"        '医科食事訪問対象
        SqlSt &= ",tb1.J404509 as tb1_J404509"        '医科食事訪問対象
        SqlSt &= ",tb1.J404701 as tb1_J404701"        '外食加算外来対象
        SqlSt &= ",tb1.J404702 as tb1_J404702"        '外食加算外来対象
        SqlSt &= ",tb1.J404703 as tb1_J404703"        '外食加算外来対象
        SqlSt &= ",tb1.J404704 as tb1_J404704"        '外食加算外来対象
        SqlSt &= ",tb1.J404705 as tb1_J404705"        '外食加算外来対象
        SqlSt &= ",tb1.J404706 as tb1_J404706"        '外食加算外来対象
        SqlSt &= ",tb1.J404707 as tb1_J404707"        '外食加算外来対象
        SqlSt &= ",tb1.J404708 as tb1_J404708"        '外食加算外来対象
        SqlSt &= ",tb1.J404709 as tb1_J404709"        '外食加算外来対象
        SqlSt &= ",tb1.J404801 as tb1_J404801"        '外食加算訪問対象
        SqlSt &= ",tb1.J404802 as tb1_J404802"        '外食加算訪問対象
        SqlSt &= ",tb1.J404803 as tb1_J404803"        '外食加算訪問対象
        SqlSt &= ",tb1.J404804 as tb1_J404804"        '外食加算訪問対象
        SqlSt &= ",tb1.J404805 as tb1_J404805"        '外食加算訪問対象
        SqlSt &= ",tb1.J404806 as tb1_J404806"        '外食加算訪問対象
        SqlSt &= ",tb1.J404807 as tb1_J404807"        '外食加算訪問対象
        SqlSt &= ",tb1.J404808 as tb1_J404808"        '外食加算訪問対象
        SqlSt &= ",tb1.J404809 as tb1_J404809"        '外食加算訪問対象
        SqlSt &= " from JISY07002 as tb1"
        ' Same insurer choice as J06001更41, driven by gikbn1 as 0 or 1, but restricted to the DIV
        ' 00 rows; DIV 00 is compared as the number 0.
        SqlSt &= " " & " where tb1.NENDO = " & " '" & FiscalYear & "'" & " " & " and " & " tb1.TCD = " & " " & PrefectureNumber.ToString & " " & " and " & " ((tb1.HCD = " & " " & InsurerNumber.ToString & " " & " and " & "  " & gikbn1.ToString & " = 0) or ( " & "(select SEL from 保険者マスタ where " & " TCD = tb1.TCD " & " and " & " HCD = tb1.HCD" & ") " & " = 1 " & " and " & "  " & gikbn1.ToString & "= 1))" & " " & " and " & " tb1.DIV = 00 "
        Try
            RecData = _database.ExecuteSql2(SqlSt)
            If RecData.HasRows = True Then
                While RecData.Read = True
                    Dim MotoStr As String
                    'クリア
                    MotoStr = "UPDATE JISY07002 SET "
                    ' The groups J4001xx to J4004xx and J4040xx, nine columns each, are set to
                    ' empty strings.
                    MotoStr &= " J400101 = ''"
                    MotoStr &= ",J400102 = ''"
                    MotoStr &= ",J400103 = ''"
                    MotoStr &= ",J400104 = ''"
                    MotoStr &= ",J400105 = ''"
                    MotoStr &= ",J400106 = ''"
                    MotoStr &= ",J400107 = ''"
                    MotoStr &= ",J400108 = ''"
                    MotoStr &= ",J400109 = ''"
                    MotoStr &= ",J400201 = ''"
                    MotoStr &= ",J400202 = ''"
                    MotoStr &= ",J400203 = ''"
                    MotoStr &= ",J400204 = ''"
                    MotoStr &= ",J400205 = ''"
                    MotoStr &= ",J400206 = ''"
                    MotoStr &= ",J400207 = ''"
                    MotoStr &= ",J400208 = ''"
                    MotoStr &= ",J400209 = ''"
                    MotoStr &= ",J400301 = ''"
                    MotoStr &= ",J400302 = ''"
                    MotoStr &= ",J400303 = ''"
                    MotoStr &= ",J400304 = ''"
                    MotoStr &= ",J400305 = ''"
                    MotoStr &= ",J400306 = ''"
                    MotoStr &= ",J400307 = ''"
                    MotoStr &= ",J400308 = ''"
                    MotoStr &= ",J400309 = ''"
                    MotoStr &= ",J400401 = ''"
                    MotoStr &= ",J400402 = ''"
                    MotoStr &= ",J400403 = ''"
                    MotoStr &= ",J400404 = ''"
                    MotoStr &= ",J400405 = ''"
                    MotoStr &= ",J400406 = ''"
                    MotoStr &= ",J400407 = ''"
                    MotoStr &= ",J400408 = ''"
                    MotoStr &= ",J400409 = ''"
                    MotoStr &= ",J404001 = ''"
                    MotoStr &= ",J404002 = ''"
                    MotoStr &= ",J404003 = ''"
                    MotoStr &= ",J404004 = ''"
                    MotoStr &= ",J404005 = ''"
                    MotoStr &= ",J404006 = ''"
                    MotoStr &= ",J404007 = ''"
                    MotoStr &= ",J404008 = ''"
                    MotoStr &= ",J404009 = ''"
                    ' The groups J4041xx, J4044xx and J4045xx are set to the number 0, which the &
                    ' operator writes into the SQL text as 0.
                    MotoStr &= ",J404101 =  " & 0
                    MotoStr &= ",J404102 =  " & 0
                    MotoStr &= ",J404103 =  " & 0
                    MotoStr &= ",J404104 =  " & 0
                    MotoStr &= ",J404105 =  " & 0
                    MotoStr &= ",J404106 =  " & 0
                    MotoStr &= ",J404107 =  " & 0
                    MotoStr &= ",J404108 =  " & 0
                    MotoStr &= ",J404109 =  " & 0
                    MotoStr &= ",J404401 =  " & 0
                    MotoStr &= ",J404402 =  " & 0
                    MotoStr &= ",J404403 =  " & 0
                    MotoStr &= ",J404404 =  " & 0
                    MotoStr &= ",J404405 =  " & 0
                    MotoStr &= ",J404406 =  " & 0
                    MotoStr &= ",J404407 =  " & 0
                    MotoStr &= ",J404408 =  " & 0
                    MotoStr &= ",J404409 =  " & 0
                    MotoStr &= ",J404501 =  " & 0
                    MotoStr &= ",J404502 =  " & 0
                    MotoStr &= ",J404503 =  " & 0
                    MotoStr &= ",J404504 =  " & 0
                    MotoStr &= ",J404505 =  " & 0
                    MotoStr &= ",J404506 =  " & 0
                    MotoStr &= ",J404507 =  " & 0
                    MotoStr &= ",J404508 =  " & 0
                    MotoStr &= ",J404509 =  " & 0
                    ' Restricting by PKSEQ limits each UPDATE to the row just read; running the
                    ' method again simply writes the same cleared values.
                    MotoStr += " where PKSEQ = " & RecData("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(MotoStr)
                End While
            End If
            ' Reached only when every selected row has been updated; with no rows it is reached
            ' straight away.
            Ret = True
        Catch oExcept As Exception
            ' As in J06001更41, the method name is prefixed and the original exception kept as
            ' InnerException.
            Throw New Exception("J06001更42 " & oExcept.Message, oExcept)
        Finally
            If RecData IsNot Nothing Then
                RecData.Dispose()
            End If
        End Try
        Return Ret
    End Function
End Class
