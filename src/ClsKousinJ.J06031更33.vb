' Copies the per-division values of the JISY07WK work table into the matching columns of the
' fiscal-year-wide JISY07032 rows (DIV 00). It selects those rows for the current FiscalYear and
' PrefectureNumber, either for one insurer or for every insurer flagged in 保険者マスタ. Each joined row
' is then written back with one UPDATE keyed by PKSEQ. The column suffix of that update comes from
' the work-table DIV. The method either returns True or throws; the reader is always disposed.
Option Strict Off
Option Explicit On

Imports System.Data.Odbc
Imports System.Math

Partial Public Class ClsKousinJ

    '************************************************************************************************
    '* メソッド名     : Public Function J06031更33(ByVal gikbn1 As Integer) As Boolean
    '* 
    '* 戻り値         : True  --> 常にTrue
    '* 
    '* 備考           : 新旧保険料対比表  2)単年度比較表　TB1(医療勘定現計）
    '************************************************************************************************
    Public Function J06031更33(ByVal gikbn1 As Integer) As Boolean

        ' Holds the SELECT first and is then rebuilt as a fresh UPDATE statement for every row
        ' read.
        Dim Ft As String = String.Empty
        Dim SqlRd As OdbcDataReader = Nothing

        ' Only set to True after the loop finishes, and any failure is rethrown, so False is never
        ' actually returned.
        Dim MyRet As Boolean = False

        Dim 保険料率 As Decimal
        Dim 一般 As Decimal
        Dim 介護 As Decimal

        ' Work-table DIV of the current row; it chooses which column group (suffix 01, 02, …)
        ' receives the values.
        Dim tb1_J30Dtl As Integer

        Try

            '****処理対象データの取り込み****
            Ft = "select "
            Ft = Ft & " tb1.PKSEQ as tb1_PKSEQ"
            Ft = Ft & ",tb1.NENDO as tb1_NENDO"
            Ft = Ft & ",tb1.TUKI as tb1_TUKI"
            Ft = Ft & ",tb1.TCD as tb1_TCD"
            Ft = Ft & ",tb1.HCD as tb1_HCD"
            Ft = Ft & ",tb1.DIV as tb1_DIV"
            Ft = Ft & ",tb1.CHKKEY as tb1_CHKKEY"
            Ft = Ft & ",tb1.J300101 as tb1_J300101"
            Ft = Ft & ",tb1.J300102 as tb1_J300102"
            Ft = Ft & ",tb1.J300103 as tb1_J300103"
            Ft = Ft & ",tb1.J300104 as tb1_J300104"
            Ft = Ft & ",tb1.J300105 as tb1_J300105"
            Ft = Ft & ",tb1.J300106 as tb1_J300106"
            Ft = Ft & ",tb1.J300107 as tb1_J300107"
            Ft = Ft & ",tb1.J300201 as tb1_J300201"
            Ft = Ft & ",tb1.J300202 as tb1_J300202"
            Ft = Ft & ",tb1.J300203 as tb1_J300203"
            Ft = Ft & ",tb1.J300204 as tb1_J300204"
            Ft = Ft & ",tb1.J300205 as tb1_J300205"
            Ft = Ft & ",tb1.J300206 as tb1_J300206"
            Ft = Ft & ",tb1.J300207 as tb1_J300207"
            Ft = Ft & ",tb1.J300301 as tb1_J300301"
            Ft = Ft & ",tb1.J300302 as tb1_J300302"
            Ft = Ft & ",tb1.J300303 as tb1_J300303"
            Ft = Ft & ",tb1.J300304 as tb1_J300304"
            Ft = Ft & ",tb1.J300305 as tb1_J300305"
            Ft = Ft & ",tb1.J300306 as tb1_J300306"
            Ft = Ft & ",tb1.J300307 as tb1_J300307"
            Ft = Ft & ",tb1.J300401 as tb1_J300401"
            Ft = Ft & ",tb1.J300402 as tb1_J300402"
            Ft = Ft & ",tb1.J300403 as tb1_J300403"
            Ft = Ft & ",tb1.J300404 as tb1_J300404"
            Ft = Ft & ",tb1.J300405 as tb1_J300405"
            Ft = Ft & ",tb1.J300406 as tb1_J300406"
            Ft = Ft & ",tb1.J300407 as tb1_J300407"
            Ft = Ft & ",tb1.J304001 as tb1_J304001"
            Ft = Ft & ",tb1.J304002 as tb1_J304002"
            Ft = Ft & ",tb1.J304003 as tb1_J304003"
            Ft = Ft & ",tb1.J304004 as tb1_J304004"
            Ft = Ft & ",tb1.J304005 as tb1_J304005"
            Ft = Ft & ",tb1.J304006 as tb1_J304006"
            Ft = Ft & ",tb1.J304007 as tb1_J304007"
            Ft = Ft & ",tb1.J304101 as tb1_J304101"
            Ft = Ft & ",tb1.J304102 as tb1_J304102"
            Ft = Ft & ",tb1.J304103 as tb1_J304103"
            Ft = Ft & ",tb1.J304104 as tb1_J304104"
            Ft = Ft & ",tb1.J304105 as tb1_J304105"
            Ft = Ft & ",tb1.J304106 as tb1_J304106"
            Ft = Ft & ",tb1.J304107 as tb1_J304107"
            Ft = Ft & ",tb1.J304201 as tb1_J304201"
            Ft = Ft & ",tb1.J304202 as tb1_J304202"
            Ft = Ft & ",tb1.J304203 as tb1_J304203"
            Ft = Ft & ",tb1.J304204 as tb1_J304204"
            Ft = Ft & ",tb1.J304205 as tb1_J304205"
            Ft = Ft & ",tb1.J304206 as tb1_J304206"
            Ft = Ft & ",tb1.J304207 as tb1_J304207"
            Ft = Ft & ",tb1.J304401 as tb1_J304401"
            Ft = Ft & ",tb1.J304402 as tb1_J304402"
            Ft = Ft & ",tb1.J304403 as tb1_J304403"
            Ft = Ft & ",tb1.J304404 as tb1_J304404"
            Ft = Ft & ",tb1.J304405 as tb1_J304405"
            Ft = Ft & ",tb1.J304406 as tb1_J304406"
            Ft = Ft & ",tb1.J304407 as tb1_J304407"
            Ft = Ft & ",tb1.J304501 as tb1_J304501"
            Ft = Ft & ",tb1.J304502 as tb1_J304502"
            Ft = Ft & ",tb1.J304503 as tb1_J304503"
            Ft = Ft & ",tb1.J304504 as tb1_J304504"
            Ft = Ft & ",tb1.J304505 as tb1_J304505"
            Ft = Ft & ",tb1.J304506 as tb1_J304506"
            Ft = Ft & ",tb1.J304507 as tb1_J304507"
            Ft = Ft & ",tb1.J304701 as tb1_J304701"
            Ft = Ft & ",tb1.J304702 as tb1_J304702"
            Ft = Ft & ",tb1.J304703 as tb1_J304703"
            Ft = Ft & ",tb1.J304704 as tb1_J304704"
            Ft = Ft & ",tb1.J304705 as tb1_J304705"
            Ft = Ft & ",tb1.J304706 as tb1_J304706"
            Ft = Ft & ",tb1.J304707 as tb1_J304707"
            Ft = Ft & ",tb1.J304801 as tb1_J304801"
            Ft = Ft & ",tb1.J304802 as tb1_J304802"
            Ft = Ft & ",tb1.J304803 as tb1_J304803"
            Ft = Ft & ",tb1.J304804 as tb1_J304804"
            Ft = Ft & ",tb1.J304805 as tb1_J304805"
            Ft = Ft & ",tb1.J304806 as tb1_J304806"
            Ft = Ft & ",tb1.J304807 as tb1_J304807"
            Ft = Ft & ",tb2.DIV as tb2_DIV"
            Ft = Ft & ",tb2.J0001 as tb2_J0001"
            Ft = Ft & ",tb2.J0002 as tb2_J0002"
            Ft = Ft & ",tb2.J0003 as tb2_J0003"
            Ft = Ft & ",tb2.J0004 as tb2_J0004"
            Ft = Ft & ",tb2.J0040 as tb2_J0040"
            Ft = Ft & ",tb2.J0041 as tb2_J0041"
            Ft = Ft & ",tb2.J0044 as tb2_J0044"
            Ft = Ft & ",tb2.J0045 as tb2_J0045"

            Ft = Ft & " from JISY07032 as tb1"
            Ft = Ft & " inner join JISY07WK as tb2 on tb1.NENDO =  tb2.NENDO and tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD"
            ' gikbn1 picks the insurer scope inside the SQL itself. With 0, only rows whose HCD
            ' equals InsurerNumber match. With 1, every HCD whose 保険者マスタ row has SEL = 1 matches.
            ' Any other value makes both branches false, so nothing is selected. Only tb1 rows
            ' with DIV 00 are read, joined to work rows with DIV up to 7.
            Ft = Ft & "  where tb1.NENDO =  '" & FiscalYear & "' " _
                  & " and  tb1.TCD =  " & PrefectureNumber.ToString() _
                  & "  and " & " ((tb1.HCD =  " & InsurerNumber.ToString() _
                  & "  and   " & gikbn1.ToString() & " = 0)" & " or ( (select SEL from 保険者マスタ" _
                  & " where  TCD = tb1.TCD" _
                  & "  and  HCD = tb1.HCD)  = 1" _
                  & "  and   " & gikbn1.ToString() & "= 1)) " _
                  & "and " & " tb1.NENDO = tb2.NENDO " _
                  & " and " & " tb1.TCD = tb2.TCD " _
                  & " and " & " tb1.HCD = tb2.HCD " _
                  & " and " & " tb1.DIV = 00 and tb2.DIV <= 7"
            ' If no row matches, the loop is skipped, nothing is updated, and the method still
            ' ends with True.
            SqlRd = _database.ExecuteSql2(Ft)
            If SqlRd.HasRows = True Then

                ' The join yields one row per matching work-table record. The same tb1 row (same
                ' PKSEQ) can therefore come back several times, once per tb2 DIV, and be updated
                ' once for each.
                While SqlRd.Read

                    一般 = SqlRd("tb2_J0041")
                    保険料率 = _common.Round(SqlRd("tb2_J0044"), 4, enmRoundType.ROUND_OFF)
                    介護 = SqlRd("tb2_J0045")

                    ' The keys and the J3042xx, J3047xx and J3048xx groups are written back with
                    ' the values just read, so they stay as they were. CHKKEY has each single
                    ' quote doubled so the SQL string literal stays intact.
                    Ft = "UPDATE JISY07032 SET " _
                          & " NENDO =  '" & SqlRd("tb1_NENDO") & "'" _
                          & ",TCD =  " & SqlRd("tb1_TCD") _
                          & ",HCD =  " & SqlRd("tb1_HCD") _
                          & ",DIV =  " & SqlRd("tb1_DIV") _
                          & ",CHKKEY =  '" & SqlRd("tb1_CHKKEY").ToString().Replace("'", "''") & "'" _
                          & ",J304201 =  " & SqlRd("tb1_J304201") _
                          & ",J304202 =  " & SqlRd("tb1_J304202") _
                          & ",J304203 =  " & SqlRd("tb1_J304203") _
                          & ",J304204 =  " & SqlRd("tb1_J304204") _
                          & ",J304205 =  " & SqlRd("tb1_J304205") _
                          & ",J304206 =  " & SqlRd("tb1_J304206") _
                          & ",J304207 =  " & SqlRd("tb1_J304207") _
                          & ",J304701 =  " & SqlRd("tb1_J304701") _
                          & ",J304702 =  " & SqlRd("tb1_J304702") _
                          & ",J304703 =  " & SqlRd("tb1_J304703") _
                          & ",J304704 =  " & SqlRd("tb1_J304704") _
                          & ",J304705 =  " & SqlRd("tb1_J304705") _
                          & ",J304706 =  " & SqlRd("tb1_J304706") _
                          & ",J304707 =  " & SqlRd("tb1_J304707") _
                          & ",J304801 =  " & SqlRd("tb1_J304801") _
                          & ",J304802 =  " & SqlRd("tb1_J304802") _
                          & ",J304803 =  " & SqlRd("tb1_J304803") _
                          & ",J304804 =  " & SqlRd("tb1_J304804") _
                          & ",J304805 =  " & SqlRd("tb1_J304805") _
                          & ",J304806 =  " & SqlRd("tb1_J304806") _
                          & ",J304807 =  " & SqlRd("tb1_J304807")

                    ' With Option Strict Off, the reader's Object value is converted to Integer
                    ' implicitly; a value that cannot be converted raises an exception and aborts
                    ' the whole run.
                    tb1_J30Dtl = SqlRd("tb2_DIV")      '一般 or 島嶼前期 or島嶼後期 or 一般後期 
                    ' Column names are built from a prefix plus the DIV padded to two digits. For
                    ' example, DIV 3 becomes "03", giving J300103, J304403 and so on, and DIV 7
                    ' gives J300107. The first five values are text, quoted with their single
                    ' quotes doubled. 一般, the four-place 保険料率 and 介護 are appended unquoted as
                    ' numbers.
                    Ft = Ft _
                          & ",J3001" & tb1_J30Dtl.ToString("d2") & "='" & SqlRd("tb2_J0001").ToString().Replace("'", "''") & "'" _
                          & ",J3002" & tb1_J30Dtl.ToString("d2") & "='" & SqlRd("tb2_J0002").ToString().Replace("'", "''") & "'" _
                          & ",J3003" & tb1_J30Dtl.ToString("d2") & "='" & SqlRd("tb2_J0003").ToString().Replace("'", "''") & "'" _
                          & ",J3004" & tb1_J30Dtl.ToString("d2") & "='" & SqlRd("tb2_J0004").ToString().Replace("'", "''") & "'" _
                          & ",J3040" & tb1_J30Dtl.ToString("d2") & "='" & SqlRd("tb2_J0040").ToString().Replace("'", "''") & "'" _
                          & ",J3041" & tb1_J30Dtl.ToString("d2") & "=" & 一般 _
                          & ",J3044" & tb1_J30Dtl.ToString("d2") & "=" & 保険料率 _
                          & ",J3045" & tb1_J30Dtl.ToString("d2") & "=" & 介護

                    ' PKSEQ identifies the single JISY07032 row being updated, so each statement
                    ' touches only the row it was read from.
                    Ft = Ft _
                          & " where PKSEQ = " & SqlRd("tb1_PKSEQ") & ";"

                    ' Each UPDATE runs immediately, one statement per joined row, while the reader
                    ' is still open. Rows already updated stay updated if a later one fails.
                    _database.ExecuteSql(Ft)
                End While
            End If

            ' Reached only when every UPDATE has run without an exception.
            MyRet = True

        Catch ex As Exception
            ' Adds the method name to the message and keeps the original exception as
            ' InnerException, so callers can see where the failure came from.
            Throw New Exception("J06031更33 " & ex.Message, ex)

        Finally
            ' Runs on success and failure alike, so the reader is released even when an UPDATE
            ' throws partway through.
            If SqlRd IsNot Nothing Then SqlRd.Dispose()

        End Try

        ' In practice always True here, because every failure path leaves through the rethrown
        ' exception.
        Return MyRet

    End Function

End Class
