' Copies per-division values from the JISY07WK work table into the division-suffixed columns of
' JISY07002 rows whose DIV is 00, for the current fiscal year and prefecture. One SELECT joins the
' two tables. Depending on gikbn1, it keeps either a single insurer or every insurer with SEL = 1
' in 保険者マスタ. Each joined row then produces its own UPDATE, keyed by PKSEQ. FiscalYear,
' PrefectureNumber, InsurerNumber, _database and _common are class members shared with the rest of
' ClsKousinJ.
Imports System.Data.Odbc

Partial Public Class ClsKousinJ

    ''' <summary>
    ''' gikbn1 sets the insurer scope: 0 limits rows to InsurerNumber, and 1 limits them to insurers
    ''' whose SEL is 1. Any other value matches no row, so the function succeeds without updating
    ''' anything. It returns True once every row is processed, including when none match. Errors are
    ''' rethrown rather than reported as False.
    ''' </summary>
    Function J06001更43(ByVal gikbn1 As Integer) As Boolean
        Dim r As OdbcDataReader = Nothing
        ' The integer 0 converts to False, so the result stays False until the loop has finished.
        J06001更43 = 0
        Dim str As String = ""
        Dim strSQL As String
        Dim DIV As Integer
        ' The select list reads tb1's key columns and its J40xx/J404xx columns for suffixes 01 to
        ' 09, plus tb2's DIV and the seven tb2 values that the update copies.
        str = "select "
        str = str & " tb1." & "PKSEQ" & " as tb1_PKSEQ"
        str = str & ",tb1." & "NENDO" & " as tb1_NENDO"
        str = str & ",tb1." & "TUKI" & " as tb1_TUKI"
        str = str & ",tb1." & "TCD" & " as tb1_TCD"
        str = str & ",tb1." & "HCD" & " as tb1_HCD"
        str = str & ",tb1." & "DIV" & " as tb1_DIV"
        str = str & ",tb1." & "CHKKEY" & " as tb1_CHKKEY"
        str = str & ",tb1." & "J400101" & " as tb1_J400101"
        str = str & ",tb1." & "J400102" & " as tb1_J400102"
        str = str & ",tb1." & "J400103" & " as tb1_J400103"
        str = str & ",tb1." & "J400104" & " as tb1_J400104"
        str = str & ",tb1." & "J400105" & " as tb1_J400105"
        str = str & ",tb1." & "J400106" & " as tb1_J400106"
        str = str & ",tb1." & "J400107" & " as tb1_J400107"
        str = str & ",tb1." & "J400108" & " as tb1_J400108"
        str = str & ",tb1." & "J400109" & " as tb1_J400109"
        str = str & ",tb1." & "J400201" & " as tb1_J400201"
        str = str & ",tb1." & "J400202" & " as tb1_J400202"
        str = str & ",tb1." & "J400203" & " as tb1_J400203"
        str = str & ",tb1." & "J400204" & " as tb1_J400204"
        str = str & ",tb1." & "J400205" & " as tb1_J400205"
        str = str & ",tb1." & "J400206" & " as tb1_J400206"
        str = str & ",tb1." & "J400207" & " as tb1_J400207"
        str = str & ",tb1." & "J400208" & " as tb1_J400208"
        str = str & ",tb1." & "J400209" & " as tb1_J400209"
        str = str & ",tb1." & "J400301" & " as tb1_J400301"
        str = str & ",tb1." & "J400302" & " as tb1_J400302"
        str = str & ",tb1." & "J400303" & " as tb1_J400303"
        str = str & ",tb1." & "J400304" & " as tb1_J400304"
        str = str & ",tb1." & "J400305" & " as tb1_J400305"
        str = str & ",tb1." & "J400306" & " as tb1_J400306"
        str = str & ",tb1." & "J400307" & " as tb1_J400307"
        str = str & ",tb1." & "J400308" & " as tb1_J400308"
        str = str & ",tb1." & "J400309" & " as tb1_J400309"
        str = str & ",tb1." & "J400401" & " as tb1_J400401"
        str = str & ",tb1." & "J400402" & " as tb1_J400402"
        str = str & ",tb1." & "J400403" & " as tb1_J400403"
        str = str & ",tb1." & "J400404" & " as tb1_J400404"
        str = str & ",tb1." & "J400405" & " as tb1_J400405"
        str = str & ",tb1." & "J400406" & " as tb1_J400406"
        str = str & ",tb1." & "J400407" & " as tb1_J400407"
        str = str & ",tb1." & "J400408" & " as tb1_J400408"
        str = str & ",tb1." & "J400409" & " as tb1_J400409"
        str = str & ",tb1." & "J404001" & " as tb1_J404001"
        str = str & ",tb1." & "J404002" & " as tb1_J404002"
        str = str & ",tb1." & "J404003" & " as tb1_J404003"
        str = str & ",tb1." & "J404004" & " as tb1_J404004"
        str = str & ",tb1." & "J404005" & " as tb1_J404005"
        str = str & ",tb1." & "J404006" & " as tb1_J404006"
        str = str & ",tb1." & "J404007" & " as tb1_J404007"
        str = str & ",tb1." & "J404008" & " as tb1_J404008"
        str = str & ",tb1." & "J404009" & " as tb1_J404009"
        str = str & ",tb1." & "J404101" & " as tb1_J404101"
        str = str & ",tb1." & "J404102" & " as tb1_J404102"
        str = str & ",tb1." & "J404103" & " as tb1_J404103"
        str = str & ",tb1." & "J404104" & " as tb1_J404104"
        str = str & ",tb1." & "J404105" & " as tb1_J404105"
        str = str & ",tb1." & "J404106" & " as tb1_J404106"
        str = str & ",tb1." & "J404107" & " as tb1_J404107"
        str = str & ",tb1." & "J404108" & " as tb1_J404108"
        str = str & ",tb1." & "J404109" & " as tb1_J404109"
        str = str & ",tb1." & "J404201" & " as tb1_J404201"
        str = str & ",tb1." & "J404202" & " as tb1_J404202"
        str = str & ",tb1." & "J404203" & " as tb1_J404203"
        str = str & ",tb1." & "J404204" & " as tb1_J404204"
        str = str & ",tb1." & "J404205" & " as tb1_J404205"
        str = str & ",tb1." & "J404206" & " as tb1_J404206"
        str = str & ",tb1." & "J404207" & " as tb1_J404207"
        str = str & ",tb1." & "J404208" & " as tb1_J404208"
        str = str & ",tb1." & "J404209" & " as tb1_J404209"
        str = str & ",tb1." & "J404401" & " as tb1_J404401"
        str = str & ",tb1." & "J404402" & " as tb1_J404402"
        str = str & ",tb1." & "J404403" & " as tb1_J404403"
        str = str & ",tb1." & "J404404" & " as tb1_J404404"
        str = str & ",tb1." & "J404405" & " as tb1_J404405"
        str = str & ",tb1." & "J404406" & " as tb1_J404406"
        str = str & ",tb1." & "J404407" & " as tb1_J404407"
        str = str & ",tb1." & "J404408" & " as tb1_J404408"
        str = str & ",tb1." & "J404409" & " as tb1_J404409"
        str = str & ",tb1." & "J404501" & " as tb1_J404501"
        str = str & ",tb1." & "J404502" & " as tb1_J404502"
        str = str & ",tb1." & "J404503" & " as tb1_J404503"
        str = str & ",tb1." & "J404504" & " as tb1_J404504"
        str = str & ",tb1." & "J404505" & " as tb1_J404505"
        str = str & ",tb1." & "J404506" & " as tb1_J404506"
        str = str & ",tb1." & "J404507" & " as tb1_J404507"
        str = str & ",tb1." & "J404508" & " as tb1_J404508"
        str = str & ",tb1." & "J404509" & " as tb1_J404509"
        str = str & ",tb1." & "J404701" & " as tb1_J404701"
        str = str & ",tb1." & "J404702" & " as tb1_J404702"
        str = str & ",tb1." & "J404703" & " as tb1_J404703"
        str = str & ",tb1." & "J404704" & " as tb1_J404704"
        str = str & ",tb1." & "J404705" & " as tb1_J404705"
        str = str & ",tb1." & "J404706" & " as tb1_J404706"
        str = str & ",tb1." & "J404707" & " as tb1_J404707"
        str = str & ",tb1." & "J404708" & " as tb1_J404708"
        str = str & ",tb1." & "J404709" & " as tb1_J404709"
        str = str & ",tb1." & "J404801" & " as tb1_J404801"
        str = str & ",tb1." & "J404802" & " as tb1_J404802"
        str = str & ",tb1." & "J404803" & " as tb1_J404803"
        str = str & ",tb1." & "J404804" & " as tb1_J404804"
        str = str & ",tb1." & "J404805" & " as tb1_J404805"
        str = str & ",tb1." & "J404806" & " as tb1_J404806"
        str = str & ",tb1." & "J404807" & " as tb1_J404807"
        str = str & ",tb1." & "J404808" & " as tb1_J404808"
        str = str & ",tb1." & "J404809" & " as tb1_J404809"
        str = str & ",tb2." & "DIV" & " as tb2_DIV"
        str = str & ",tb2." & "J0001" & " as tb2_J0001"
        str = str & ",tb2." & "J0002" & " as tb2_J0002"
        str = str & ",tb2." & "J0003" & " as tb2_J0003"
        str = str & ",tb2." & "J0004" & " as tb2_J0004"
        str = str & ",tb2." & "J0040" & " as tb2_J0040"
        str = str & ",tb2." & "J0041" & " as tb2_J0041"
        str = str & ",tb2." & "J0044" & " as tb2_J0044"
        str = str & " from JISY07002 as tb1"
        ' The join matches on fiscal year, prefecture and insurer, so one tb1 row can pair with
        ' several tb2 rows that differ in DIV.
        str = str & " inner join JISY07WK as tb2 on tb1.NENDO =  tb2.NENDO and tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD"
        ' NENDO is compared as a quoted string, while TCD and HCD are compared as bare numbers.
        ' gikbn1 is embedded literally, so only one branch can hold: for 1, "0 = 0" is false,
        ' leaving only the SEL test. If the 保険者マスタ subquery finds no row, it yields NULL and that
        ' row is excluded. tb1.DIV = 00 picks the row to update, and tb2.DIV <= 9 keeps the padded
        ' suffix at two digits.
        str = str & " " & " where " & "tb1." & "NENDO" & " = " & " '" & FiscalYear & "' " & " and " & " " & "tb1." & "TCD" & " = " & " " & PrefectureNumber.ToString & " " & " and " & " ((" & "tb1." & "HCD" & " = " & " " & InsurerNumber.ToString & " " & " and " & _
            "  " & gikbn1.ToString & " = 0) or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and " & _
            "  " & gikbn1.ToString & "= 1))" & " and " & " " & "tb1." & "NENDO" & " = " & "tb2." & "NENDO" & " " & " and " & " " & "tb1." & "TCD" & " = " & "tb2." & "TCD" & " " & " and " & " " & "tb1." & "HCD" & " = " & "tb2." & "HCD" & " " & " and " & " " & "tb1." & "DIV" & " = " & "00 " & " and " & " " & "tb2." & "DIV" & " <= 9" & ""
        Try
            ' ExecuteSql2 returns an open reader. The Finally block disposes it whether or not the
            ' loop fails.
            r = _database.ExecuteSql2(str)
            If r.HasRows Then
                ' A tb1 row joined to several tb2 rows is read once per pairing. Each pass
                ' rewrites a different column group, chosen by that tb2 row's DIV, so the row
                ' fills in one division at a time.
                While r.Read
                    ' ToString("d2") pads to two digits. For example, DIV 3 gives the suffix "03",
                    ' so J0001 lands in J400103 and J0044 lands in J404403.
                    DIV = CInt(r("tb2_DIV"))
                    strSQL = "UPDATE JISY07002 SET "

                    ' The four J000x codes and J0040 are written as quoted text through SqlText.
                    ' J0041 and J0044 below are concatenated unquoted, as numbers.
                    strSQL += " J4001" & DIV.ToString("d2") & "='" + SqlText(r("tb2_J0001")) + "'"
                    strSQL += ",J4002" & DIV.ToString("d2") & "='" + SqlText(r("tb2_J0002")) + "'"
                    strSQL += ",J4003" & DIV.ToString("d2") & "='" + SqlText(r("tb2_J0003")) + "'"
                    strSQL += ",J4004" & DIV.ToString("d2") & "='" + SqlText(r("tb2_J0004")) + "'"
                    strSQL += ",J4040" & DIV.ToString("d2") & "='" + SqlText(r("tb2_J0040")) + "'"
                    strSQL += ",J4041" & DIV.ToString("d2") & "=" & r("tb2_J0041")
                    strSQL += ",J4044" & DIV.ToString("d2") & "=" & r("tb2_J0044")

                    ' J4045xx receives the product of J0041 and J0044, passed to _common.Round
                    ' with 0 digits and ROUND_DOWN. The result is formatted with no grouping and
                    ' at least one digit. For example, J0041 = 12 and J0044 = 2.5 give 30, which
                    ' is written as 30.
                    strSQL += ",J4045" & DIV.ToString("d2") & "=" & String.Format("{0:###########0}", _common.Round(r("tb2_J0041") * r("tb2_J0044"), 0, enmRoundType.ROUND_DOWN)) & ""

                    ' The update is keyed only by the PKSEQ of the tb1 row read in this pass,
                    ' which is concatenated as a bare value.
                    strSQL += " where PKSEQ = " & r("tb1_PKSEQ") & ";"
                    ' Each UPDATE runs immediately, one statement per joined row, while the reader
                    ' is still open on the SELECT.
                    _database.ExecuteSql(strSQL)
                End While
            End If
            ' This line is reached only after every returned row has been updated, and 1 converts
            ' to True.
            J06001更43 = 1
        Catch ex As Exception
            ' The rethrown exception prefixes the method name to the message and keeps the
            ' original exception as InnerException. Updates already executed before the failure
            ' are not undone here.
            Throw New Exception("J06001更43 " & ex.Message, ex)
        Finally
            ' The reader may still be Nothing if ExecuteSql2 threw before returning, hence the
            ' check before disposing.
            If r IsNot Nothing Then r.Dispose()
        End Try

    End Function


End Class
