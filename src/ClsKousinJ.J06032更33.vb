' Copies per-division figures from the JISY07WK work table into numbered slot columns of
' JISY07032. A single join query picks JISY07032 rows with DIV 1 for the instance's FiscalYear and
' PrefectureNumber, together with their JISY07WK rows of DIV up to 7. gikbn1 decides whether the
' query covers one insurer or every flagged insurer. Each joined row then drives one UPDATE, keyed
' by PKSEQ, that writes the work values into the slot whose two-digit suffix is tb2.DIV. _database
' runs both the read and the writes.
Imports System.Data.Odbc
Imports Microsoft.Reporting.WebForms

Partial Public Class ClsKousinJ

    ''' <summary>総合事業利用者情報の更新</summary>
    ''' <remarks>総合計画(JISY07WK)より更新</remarks>
    Public Function J06032更33(ByVal gikbn1 As Integer) As Boolean
        Dim dr1 As OdbcDataReader = Nothing
        ' Starts False but is returned only after it is set True; every failure leaves through the
        ' rethrow in Catch, so callers see True or an exception.
        Dim ret As Boolean = False

        ' The slot columns come in groups of seven, suffixed 01 to 07, matching the tb2.DIV values
        ' the filter allows.
        Dim strSQL As String = "select "
        strSQL += " tb1.PKSEQ as tb1_PKSEQ"
        strSQL += ",tb1.NENDO as tb1_NENDO"
        strSQL += ",tb1.TUKI as tb1_TUKI"
        strSQL += ",tb1.TCD as tb1_TCD"
        strSQL += ",tb1.HCD as tb1_HCD"
        strSQL += ",tb1.DIV as tb1_DIV"
        strSQL += ",tb1.CHKKEY as tb1_CHKKEY"
        strSQL += ",tb1.J300101 as tb1_J300101"
        strSQL += ",tb1.J300102 as tb1_J300102"
        strSQL += ",tb1.J300103 as tb1_J300103"
        strSQL += ",tb1.J300104 as tb1_J300104"
        strSQL += ",tb1.J300105 as tb1_J300105"
        strSQL += ",tb1.J300106 as tb1_J300106"
        strSQL += ",tb1.J300107 as tb1_J300107"
        strSQL += ",tb1.J300201 as tb1_J300201"
        strSQL += ",tb1.J300202 as tb1_J300202"
        strSQL += ",tb1.J300203 as tb1_J300203"
        strSQL += ",tb1.J300204 as tb1_J300204"
        strSQL += ",tb1.J300205 as tb1_J300205"
        strSQL += ",tb1.J300206 as tb1_J300206"
        strSQL += ",tb1.J300207 as tb1_J300207"
        strSQL += ",tb1.J300301 as tb1_J300301"
        strSQL += ",tb1.J300302 as tb1_J300302"
        strSQL += ",tb1.J300303 as tb1_J300303"
        strSQL += ",tb1.J300304 as tb1_J300304"
        strSQL += ",tb1.J300305 as tb1_J300305"
        strSQL += ",tb1.J300306 as tb1_J300306"
        strSQL += ",tb1.J300307 as tb1_J300307"
        strSQL += ",tb1.J300401 as tb1_J300401"
        strSQL += ",tb1.J300402 as tb1_J300402"
        strSQL += ",tb1.J300403 as tb1_J300403"
        strSQL += ",tb1.J300404 as tb1_J300404"
        strSQL += ",tb1.J300405 as tb1_J300405"
        strSQL += ",tb1.J300406 as tb1_J300406"
        strSQL += ",tb1.J300407 as tb1_J300407"
        strSQL += ",tb1.J304001 as tb1_J304001"
        strSQL += ",tb1.J304002 as tb1_J304002"
        strSQL += ",tb1.J304003 as tb1_J304003"
        strSQL += ",tb1.J304004 as tb1_J304004"
        strSQL += ",tb1.J304005 as tb1_J304005"
        strSQL += ",tb1.J304006 as tb1_J304006"
        strSQL += ",tb1.J304007 as tb1_J304007"
        strSQL += ",tb1.J304101 as tb1_J304101"
        strSQL += ",tb1.J304102 as tb1_J304102"
        strSQL += ",tb1.J304103 as tb1_J304103"
        strSQL += ",tb1.J304104 as tb1_J304104"
        strSQL += ",tb1.J304105 as tb1_J304105"
        strSQL += ",tb1.J304106 as tb1_J304106"
        strSQL += ",tb1.J304107 as tb1_J304107"
        strSQL += ",tb1.J304201 as tb1_J304201"
        strSQL += ",tb1.J304202 as tb1_J304202"
        strSQL += ",tb1.J304203 as tb1_J304203"
        strSQL += ",tb1.J304204 as tb1_J304204"
        strSQL += ",tb1.J304205 as tb1_J304205"
        strSQL += ",tb1.J304206 as tb1_J304206"
        strSQL += ",tb1.J304207 as tb1_J304207"
        strSQL += ",tb1.J304401 as tb1_J304401"
        strSQL += ",tb1.J304402 as tb1_J304402"
        strSQL += ",tb1.J304403 as tb1_J304403"
        strSQL += ",tb1.J304404 as tb1_J304404"
        strSQL += ",tb1.J304405 as tb1_J304405"
        strSQL += ",tb1.J304406 as tb1_J304406"
        strSQL += ",tb1.J304407 as tb1_J304407"
        strSQL += ",tb1.J304501 as tb1_J304501"
        strSQL += ",tb1.J304502 as tb1_J304502"
        strSQL += ",tb1.J304503 as tb1_J304503"
        strSQL += ",tb1.J304504 as tb1_J304504"
        strSQL += ",tb1.J304505 as tb1_J304505"
        strSQL += ",tb1.J304506 as tb1_J304506"
        strSQL += ",tb1.J304507 as tb1_J304507"
        strSQL += ",tb1.J304701 as tb1_J304701"
        strSQL += ",tb1.J304702 as tb1_J304702"
        strSQL += ",tb1.J304703 as tb1_J304703"
        strSQL += ",tb1.J304704 as tb1_J304704"
        strSQL += ",tb1.J304705 as tb1_J304705"
        strSQL += ",tb1.J304706 as tb1_J304706"
        strSQL += ",tb1.J304707 as tb1_J304707"
        strSQL += ",tb1.J304801 as tb1_J304801"
        strSQL += ",tb1.J304802 as tb1_J304802"
        strSQL += ",tb1.J304803 as tb1_J304803"
        strSQL += ",tb1.J304804 as tb1_J304804"
        strSQL += ",tb1.J304805 as tb1_J304805"
        strSQL += ",tb1.J304806 as tb1_J304806"
        strSQL += ",tb1.J304807 as tb1_J304807"
        ' tb2.DIV is read per row to pick which slot suffix receives this work row's values.
        strSQL += ",tb2.DIV as tb2_DIV"
        strSQL += ",tb2.J0001 as tb2_J0001"
        strSQL += ",tb2.J0002 as tb2_J0002"
        strSQL += ",tb2.J0003 as tb2_J0003"
        strSQL += ",tb2.J0004 as tb2_J0004"
        strSQL += ",tb2.J0040 as tb2_J0040"
        strSQL += ",tb2.J0041 as tb2_J0041"
        strSQL += ",tb2.J0044 as tb2_J0044"
        strSQL += ",tb2.J0045 as tb2_J0045"
        strSQL += " from JISY07032 as tb1"
        ' One JISY07032 row joins every JISY07WK row of the same year, prefecture and insurer. So
        ' the same PKSEQ is updated once per work DIV, and each pass fills a different slot.
        strSQL += " inner join JISY07WK as tb2 on tb1.NENDO =  tb2.NENDO and tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD"
        ' With gikbn1 = 0 only HCD = InsurerNumber matches. With gikbn1 = 1 every insurer in the
        ' prefecture whose 保険者マスタ SEL is 1 matches. Any other value satisfies neither branch and
        ' selects nothing. tb1.DIV = 01 is a numeric comparison with 1.
        strSQL += " " & " where tb1.NENDO =  '" & FiscalYear & "'" & " " & " and  tb1.TCD =  " & PrefectureNumber.ToString & " " & " and  ((tb1.HCD =  " & InsurerNumber.ToString & " " & " and   " & gikbn1.ToString & " = 0) or " _
        & "( " _
        & "(" _
        & "select SEL from 保険者マスタ where " _
        & " TCD = tb1.TCD " _
        & " " & " and  HCD = tb1.HCD" _
        & ")" _
        & "  = 1 " & " and   " & gikbn1.ToString & "= 1))" _
        & " and  tb1.NENDO = tb2.NENDO" & " " & " and  tb1.TCD = tb2.TCD" & " " & " and  tb1.HCD = tb2.HCD" & " " & " and  tb1.DIV = 01" & " and tb2.DIV <= 7"

        Try
            dr1 = _database.ExecuteSql2(strSQL)
            ' With no matching rows nothing is updated and the method still returns True.
            If dr1.HasRows Then
                While dr1.Read
                    ' Implicit conversion from the reader's Object, so a NULL here raises an
                    ' exception that ends the run through Catch.
                    Dim wJ0041 As Decimal = dr1("tb2_J0041")
                    ' Rounded to 4 decimal places with the ROUND_OFF mode of _common.Round before
                    ' being written. The other two amounts are written unrounded.
                    Dim wJ0044 As Decimal = _common.Round(dr1("tb2_J0044"), 4, enmRoundType.ROUND_OFF)
                    Dim wJ0045 As Decimal = dr1("tb2_J0045")

                    ' Key columns and the J3042xx, J3047xx and J3048xx groups are written back
                    ' with the values just read, leaving them unchanged by this statement.
                    strSQL = "UPDATE JISY07032 SET "
                    ' Text values get the leading "" & and doubled single quotes so they can sit
                    ' inside a quoted SQL literal.
                    strSQL += " NENDO =  '" & CStr("" & dr1("tb1_NENDO")).Replace("'", "''") & "'"
                    ' Numeric fields are concatenated without quotes.
                    strSQL += ",TCD =  " & dr1("tb1_TCD")
                    strSQL += ",HCD =  " & dr1("tb1_HCD")
                    strSQL += ",DIV =  " & dr1("tb1_DIV")
                    strSQL += ",CHKKEY =  '" & CStr("" & dr1("tb1_CHKKEY")).Replace("'", "''") & "'"
                    strSQL += ",J304201 =  " & dr1("tb1_J304201")
                    strSQL += ",J304202 =  " & dr1("tb1_J304202")
                    strSQL += ",J304203 =  " & dr1("tb1_J304203")
                    strSQL += ",J304204 =  " & dr1("tb1_J304204")
                    strSQL += ",J304205 =  " & dr1("tb1_J304205")
                    strSQL += ",J304206 =  " & dr1("tb1_J304206")
                    strSQL += ",J304207 =  " & dr1("tb1_J304207")
                    strSQL += ",J304701 =  " & dr1("tb1_J304701")
                    strSQL += ",J304702 =  " & dr1("tb1_J304702")
                    strSQL += ",J304703 =  " & dr1("tb1_J304703")
                    strSQL += ",J304704 =  " & dr1("tb1_J304704")
                    strSQL += ",J304705 =  " & dr1("tb1_J304705")
                    strSQL += ",J304706 =  " & dr1("tb1_J304706")
                    strSQL += ",J304707 =  " & dr1("tb1_J304707")
                    strSQL += ",J304801 =  " & dr1("tb1_J304801")
                    strSQL += ",J304802 =  " & dr1("tb1_J304802")
                    strSQL += ",J304803 =  " & dr1("tb1_J304803")
                    strSQL += ",J304804 =  " & dr1("tb1_J304804")
                    strSQL += ",J304805 =  " & dr1("tb1_J304805")
                    strSQL += ",J304806 =  " & dr1("tb1_J304806")
                    strSQL += ",J304807 =  " & dr1("tb1_J304807")

                    ' Example: DIV 3 gives suffix "03", so J0001 goes to J300103 and J0044 to
                    ' J304403.
                    Dim DIV As Integer = dr1("tb2_DIV")
                    strSQL += ",J3001" & DIV.ToString("d2") & "='" & CStr("" & dr1("tb2_J0001")).Replace("'", "''") & "'"
                    strSQL += ",J3002" & DIV.ToString("d2") & "='" & CStr("" & dr1("tb2_J0002")).Replace("'", "''") & "'"
                    strSQL += ",J3003" & DIV.ToString("d2") & "='" & CStr("" & dr1("tb2_J0003")).Replace("'", "''") & "'"
                    strSQL += ",J3004" & DIV.ToString("d2") & "='" & CStr("" & dr1("tb2_J0004")).Replace("'", "''") & "'"
                    strSQL += ",J3040" & DIV.ToString("d2") & "='" & CStr("" & dr1("tb2_J0040")).Replace("'", "''") & "'"
                    ' The three amounts are appended as unquoted numeric literals. The other five
                    ' work fields are written as quoted text.
                    strSQL += ",J3041" & DIV.ToString("d2") & "=" & wJ0041
                    strSQL += ",J3044" & DIV.ToString("d2") & "=" & wJ0044
                    strSQL += ",J3045" & DIV.ToString("d2") & "=" & wJ0045

                    ' PKSEQ alone identifies the row, so the repeated key columns in SET do not
                    ' affect which row is hit.
                    strSQL += " where PKSEQ = " & dr1("tb1_PKSEQ") & ";"

                    ' Runs while dr1 is still open, one statement per joined row. An update
                    ' failure stops the loop, and rows updated before it are not undone here.
                    _database.ExecuteSql(strSQL)

                End While
            End If
            ret = True

        Catch ex As Exception
            ' The method name is prefixed to the message and the original exception kept as inner
            ' exception.
            Throw New Exception("J06032更33 " & ex.Message, ex)
        Finally
            ' The reader is released whether the loop finished or threw.
            If dr1 IsNot Nothing Then dr1.Dispose()
        End Try
        Return ret
    End Function
End Class
