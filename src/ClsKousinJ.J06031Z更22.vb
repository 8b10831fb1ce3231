' Resets a set of JISY07031 rows. It selects rows whose DIV is 02 for the class's FiscalYear and
' PrefectureNumber, limited either to the class's InsurerNumber or to insurers flagged in 保険者マスタ,
' depending on gikbn1. It then sends one UPDATE per row, keyed by PKSEQ. Each UPDATE writes the
' key columns back as read, blanks the J2001xx to J2004xx and J2040xx groups, zeroes J2041xx,
' J2044xx and J2045xx, and writes J2042xx, J2047xx and J2048xx back with their read values. Option
' Strict Off is what lets the Object values from the reader's indexer be joined into SQL text with
' &.
Option Strict Off
Imports System.Data.Odbc
Imports System.Data.SqlClient
Imports System.Web.HttpContext
Imports System.Web.UI
Partial Public Class ClsKousinJ

    ''' <summary>
    ''' 区分02の行について、様式項目を空白に、金額項目の一部を0に更新する。
    ''' </summary>
    Public Function J06031Z更22(ByVal gikbn1 As Integer) As Boolean
        ' Declared before the Try so the Finally block can dispose it. It stays Nothing if the
        ' select itself throws, which is why the Finally checks for Nothing.
        Dim EmpTbl As OdbcDataReader = Nothing
        ' Assigning to the function name sets the return value. False is only a starting value:
        ' every failure below throws instead of returning, so callers get either True or an
        ' exception.
        J06031Z更22 = False
        Dim strSQL As String = "select "
        ' Every column is aliased with a tb1_ prefix, and the loop reads values back only through
        ' those aliases. Renaming an alias here means changing the matching EmpTbl(...) lookup as
        ' well.
        strSQL = strSQL _
                            & " tb1.PKSEQ as tb1_PKSEQ" _
                            & ",tb1.NENDO as tb1_NENDO" _
                            & ",tb1.TUKI as tb1_TUKI" _
                            & ",tb1.TCD as tb1_TCD" _
                            & ",tb1.HCD as tb1_HCD" _
                            & ",tb1.DIV as tb1_DIV" _
                            & ",tb1.CHKKEY as tb1_CHKKEY" _
                            & ",tb1.J200101 as tb1_J200101" _
                            & ",tb1.J200102 as tb1_J200102" _
                            & ",tb1.J200103 as tb1_J200103" _
                            & ",tb1.J200104 as tb1_J200104" _
                            & ",tb1.J200105 as tb1_J200105" _
                            & ",tb1.J200106 as tb1_J200106" _
                            & ",tb1.J200107 as tb1_J200107" _
                            & ",tb1.J200108 as tb1_J200108" _
                            & ",tb1.J200109 as tb1_J200109" _
                            & ",tb1.J200201 as tb1_J200201" _
                            & ",tb1.J200202 as tb1_J200202" _
                            & ",tb1.J200203 as tb1_J200203" _
                            & ",tb1.J200204 as tb1_J200204" _
                            & ",tb1.J200205 as tb1_J200205" _
                            & ",tb1.J200206 as tb1_J200206" _
                            & ",tb1.J200207 as tb1_J200207" _
                            & ",tb1.J200208 as tb1_J200208" _
                            & ",tb1.J200209 as tb1_J200209" _
                            & ",tb1.J200301 as tb1_J200301" _
                            & ",tb1.J200302 as tb1_J200302" _
                            & ",tb1.J200303 as tb1_J200303" _
                            & ",tb1.J200304 as tb1_J200304" _
                            & ",tb1.J200305 as tb1_J200305" _
                            & ",tb1.J200306 as tb1_J200306" _
                            & ",tb1.J200307 as tb1_J200307" _
                            & ",tb1.J200308 as tb1_J200308" _
                            & ",tb1.J200309 as tb1_J200309" _
                            & ",tb1.J200401 as tb1_J200401" _
                            & ",tb1.J200402 as tb1_J200402" _
                            & ",tb1.J200403 as tb1_J200403" _
                            & ",tb1.J200404 as tb1_J200404" _
                            & ",tb1.J200405 as tb1_J200405" _
                            & ",tb1.J200406 as tb1_J200406" _
                            & ",tb1.J200407 as tb1_J200407" _
                            & ",tb1.J200408 as tb1_J200408" _
                            & ",tb1.J200409 as tb1_J200409" _
                            & ",tb1.J204001 as tb1_J204001" _
                            & ",tb1.J204002 as tb1_J204002" _
                            & ",tb1.J204003 as tb1_J204003" _
                            & ",tb1.J204004 as tb1_J204004" _
                            & ",tb1.J204005 as tb1_J204005" _
                            & ",tb1.J204006 as tb1_J204006" _
                            & ",tb1.J204007 as tb1_J204007" _
                            & ",tb1.J204008 as tb1_J204008" _
                            & ",tb1.J204009 as tb1_J204009" _
                            & ",tb1.J204101 as tb1_J204101" _
                            & ",tb1.J204102 as tb1_J204102" _
                            & ",tb1.J204103 as tb1_J204103" _
                            & ",tb1.J204104 as tb1_J204104" _
                            & ",tb1.J204105 as tb1_J204105" _
                            & ",tb1.J204106 as tb1_J204106" _
                            & ",tb1.J204107 as tb1_J204107" _
                            & ",tb1.J204108 as tb1_J204108" _
                            & ",tb1.J204109 as tb1_J204109" _
                            & ",tb1.J204201 as tb1_J204201" _
                            & ",tb1.J204202 as tb1_J204202" _
                            & ",tb1.J204203 as tb1_J204203" _
                            & ",tb1.J204204 as tb1_J204204" _
                            & ",tb1.J204205 as tb1_J204205" _
                            & ",tb1.J204206 as tb1_J204206" _
                            & ",tb1.J204207 as tb1_J204207" _
                            & ",tb1.J204208 as tb1_J204208" _
                            & ",tb1.J204209 as tb1_J204209" _
                            & ",tb1.J204401 as tb1_J204401" _
                            & ",tb1.J204402 as tb1_J204402" _
                            & ",tb1.J204403 as tb1_J204403" _
                            & ",tb1.J204404 as tb1_J204404" _
                            & ",tb1.J204405 as tb1_J204405" _
                            & ",tb1.J204406 as tb1_J204406" _
                            & ",tb1.J204407 as tb1_J204407" _
                            & ",tb1.J204408 as tb1_J204408" _
                            & ",tb1.J204409 as tb1_J204409" _
                            & ",tb1.J204501 as tb1_J204501" _
                            & ",tb1.J204502 as tb1_J204502" _
                            & ",tb1.J204503 as tb1_J204503" _
                            & ",tb1.J204504 as tb1_J204504" _
                            & ",tb1.J204505 as tb1_J204505" _
                            & ",tb1.J204506 as tb1_J204506" _
                            & ",tb1.J204507 as tb1_J204507" _
                            & ",tb1.J204508 as tb1_J204508" _
                            & ",tb1.J204509 as tb1_J204509" _
                            & ",tb1.J204701 as tb1_J204701" _
                            & ",tb1.J204702 as tb1_J204702" _
                            & ",tb1.J204703 as tb1_J204703" _
                            & ",tb1.J204704 as tb1_J204704" _
                            & ",tb1.J204705 as tb1_J204705" _
                            & ",tb1.J204706 as tb1_J204706" _
                            & ",tb1.J204707 as tb1_J204707" _
                            & ",tb1.J204708 as tb1_J204708" _
                            & ",tb1.J204709 as tb1_J204709" _
                            & ",tb1.J204801 as tb1_J204801" _
                            & ",tb1.J204802 as tb1_J204802" _
                            & ",tb1.J204803 as tb1_J204803" _
                            & ",tb1.J204804 as tb1_J204804" _
                            & ",tb1.J204805 as tb1_J204805" _
                            & ",tb1.J204806 as tb1_J204806" _
                            & ",tb1.J204807 as tb1_J204807" _
                            & ",tb1.J204808 as tb1_J204808" _
                            & ",tb1.J204809 as tb1_J204809"


        ' The same table is read here and updated in the loop, where each row is located again by
        ' the PKSEQ read from it.
        strSQL = strSQL & " from JISY07031 as tb1"

        ' gikbn1 is embedded as a literal to choose between two branches. With gikbn1 = 0 the text
        ' reads (tb1.HCD = InsurerNumber and 0 = 0) or (... and 0 = 1), so only InsurerNumber is
        ' matched. With gikbn1 = 1 the first branch becomes 1 = 0, and a row matches when 保険者マスタ
        ' has SEL = 1 for its TCD and HCD. Any other value fails both branches, so nothing is
        ' selected and the method still returns True. NENDO is compared as quoted text, while 02
        ' is written unquoted as a numeric literal.
        strSQL = strSQL & "  where tb1.NENDO =  '" & FiscalYear & "' " _
                        & " and  tb1.TCD =  " & PrefectureNumber.ToString & " " _
                        & " and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0) or " _
                        & "( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1 " _
                        & " and   " & gikbn1.ToString & "= 1)) " _
                        & " and  tb1.DIV = " & "02" & " "

        ' The Try covers the select and every per-row UPDATE, so one failing UPDATE stops the
        ' loop. Rows updated before it are not reverted by this method.
        Try
            ' ExecuteSql2 returns the reader that drives the loop. The same _database object then
            ' runs each UPDATE through ExecuteSql while this reader is still open.
            EmpTbl = _database.ExecuteSql2(strSQL)
            ' With no matching rows the loop is skipped and the method still reports True, so an
            ' empty selection counts as success.
            If EmpTbl.HasRows = True Then
                ' Each Read moves to one selected row, and that row's UPDATE is built and executed
                ' before the next Read. Rows are processed one at a time in the order the query
                ' returns them.
                While EmpTbl.Read()
                    '更新値作成
                    Dim strUpdate As String = "UPDATE JISY07031 SET "

                    ' NENDO, TCD, HCD and DIV are set to the values just read, so they end
                    ' unchanged. NENDO is quoted as text, while TCD, HCD and DIV are written as
                    ' bare values, the same way the where clause compares them.
                    strUpdate = strUpdate & " NENDO =  '" & EmpTbl("tb1_NENDO") & "'"
                    strUpdate = strUpdate & ",TCD =  " & EmpTbl("tb1_TCD")
                    strUpdate = strUpdate & ",HCD =  " & EmpTbl("tb1_HCD")
                    strUpdate = strUpdate & ",DIV =  " & EmpTbl("tb1_DIV")
                    ' CHKKEY is the only read-back value that gets escaped. Each single quote is
                    ' doubled so the value stays inside its literal; for example, a'b becomes
                    ' 'a''b'.
                    strUpdate = strUpdate & ",CHKKEY =  '" & EmpTbl("tb1_CHKKEY").ToString.Replace("'", "''") & "'"
                    ' Five groups of nine columns (J2001xx, J2002xx, J2003xx, J2004xx and J2040xx)
                    ' are set to the empty string whatever was read for them.
                    strUpdate = strUpdate & ",J200101 =  ''"
                    strUpdate = strUpdate & ",J200102 =  ''"
                    strUpdate = strUpdate & ",J200103 =  ''"
                    strUpdate = strUpdate & ",J200104 =  ''"
                    strUpdate = strUpdate & ",J200105 =  ''"
                    strUpdate = strUpdate & ",J200106 =  ''"
                    strUpdate = strUpdate & ",J200107 =  ''"
                    strUpdate = strUpdate & ",J200108 =  ''"
                    strUpdate = strUpdate & ",J200109 =  ''"
                    strUpdate = strUpdate & ",J200201 =  ''"
                    strUpdate = strUpdate & ",J200202 =  ''"
                    strUpdate = strUpdate & ",J200203 =  ''"
                    strUpdate = strUpdate & ",J200204 =  ''"
                    strUpdate = strUpdate & ",J200205 =  ''"
                    strUpdate = strUpdate & ",J200206 =  ''"
                    strUpdate = strUpdate & ",J200207 =  ''"
                    strUpdate = strUpdate & ",J200208 =  ''"
                    strUpdate = strUpdate & ",J200209 =  ''"
                    strUpdate = strUpdate & ",J200301 =  ''"
                    strUpdate = strUpdate & ",J200302 =  ''"
                    strUpdate = strUpdate & ",J200303 =  ''"
                    strUpdate = strUpdate & ",J200304 =  ''"
                    strUpdate = strUpdate & ",J200305 =  ''"
                    strUpdate = strUpdate & ",J200306 =  ''"
                    strUpdate = strUpdate & ",J200307 =  ''"
                    strUpdate = strUpdate & ",J200308 =  ''"
                    strUpdate = strUpdate & ",J200309 =  ''"
                    strUpdate = strUpdate & ",J200401 =  ''"
                    strUpdate = strUpdate & ",J200402 =  ''"
                    strUpdate = strUpdate & ",J200403 =  ''"
                    strUpdate = strUpdate & ",J200404 =  ''"
                    strUpdate = strUpdate & ",J200405 =  ''"
                    strUpdate = strUpdate & ",J200406 =  ''"
                    strUpdate = strUpdate & ",J200407 =  ''"
                    strUpdate = strUpdate & ",J200408 =  ''"
                    strUpdate = strUpdate & ",J200409 =  ''"
                    strUpdate = strUpdate & ",J204001 =  ''"
                    strUpdate = strUpdate & ",J204002 =  ''"
                    strUpdate = strUpdate & ",J204003 =  ''"
                    strUpdate = strUpdate & ",J204004 =  ''"
                    strUpdate = strUpdate & ",J204005 =  ''"
                    strUpdate = strUpdate & ",J204006 =  ''"
                    strUpdate = strUpdate & ",J204007 =  ''"
                    strUpdate = strUpdate & ",J204008 =  ''"
                    strUpdate = strUpdate & ",J204009 =  ''"
                    ' J2041xx is set to zero. The & operator turns the Integer 0 into the text 0,
                    ' so the SQL receives a bare numeric literal.
                    strUpdate = strUpdate & ",J204101 =  " & 0
                    strUpdate = strUpdate & ",J204102 =  " & 0
                    strUpdate = strUpdate & ",J204103 =  " & 0
                    strUpdate = strUpdate & ",J204104 =  " & 0
                    strUpdate = strUpdate & ",J204105 =  " & 0
                    strUpdate = strUpdate & ",J204106 =  " & 0
                    strUpdate = strUpdate & ",J204107 =  " & 0
                    strUpdate = strUpdate & ",J204108 =  " & 0
                    strUpdate = strUpdate & ",J204109 =  " & 0
                    ' J2042xx is written back with the values just read, so its contents stay as
                    ' they were. The values are inserted unquoted.
                    strUpdate = strUpdate & ",J204201 =  " & EmpTbl("tb1_J204201")
                    strUpdate = strUpdate & ",J204202 =  " & EmpTbl("tb1_J204202")
                    strUpdate = strUpdate & ",J204203 =  " & EmpTbl("tb1_J204203")
                    strUpdate = strUpdate & ",J204204 =  " & EmpTbl("tb1_J204204")
                    strUpdate = strUpdate & ",J204205 =  " & EmpTbl("tb1_J204205")
                    strUpdate = strUpdate & ",J204206 =  " & EmpTbl("tb1_J204206")
                    strUpdate = strUpdate & ",J204207 =  " & EmpTbl("tb1_J204207")
                    strUpdate = strUpdate & ",J204208 =  " & EmpTbl("tb1_J204208")
                    strUpdate = strUpdate & ",J204209 =  " & EmpTbl("tb1_J204209")
                    ' J2044xx and J2045xx, eighteen columns in all, are zeroed the same way as
                    ' J2041xx.
                    strUpdate = strUpdate & ",J204401 =  " & 0
                    strUpdate = strUpdate & ",J204402 =  " & 0
                    strUpdate = strUpdate & ",J204403 =  " & 0
                    strUpdate = strUpdate & ",J204404 =  " & 0
                    strUpdate = strUpdate & ",J204405 =  " & 0
                    strUpdate = strUpdate & ",J204406 =  " & 0
                    strUpdate = strUpdate & ",J204407 =  " & 0
                    strUpdate = strUpdate & ",J204408 =  " & 0
                    strUpdate = strUpdate & ",J204409 =  " & 0
                    strUpdate = strUpdate & ",J204501 =  " & 0
                    strUpdate = strUpdate & ",J204502 =  " & 0
                    strUpdate = strUpdate & ",J204503 =  " & 0
                    strUpdate = strUpdate & ",J204504 =  " & 0
                    strUpdate = strUpdate & ",J204505 =  " & 0
                    strUpdate = strUpdate & ",J204506 =  " & 0
                    strUpdate = strUpdate & ",J204507 =  " & 0
                    strUpdate = strUpdate & ",J204508 =  " & 0
                    strUpdate = strUpdate & ",J204509 =  " & 0
                    ' J2047xx and J2048xx are written back unchanged from the current row, handled
                    ' the same way as J2042xx.
                    strUpdate = strUpdate & ",J204701 =  " & EmpTbl("tb1_J204701")
                    strUpdate = strUpdate & ",J204702 =  " & EmpTbl("tb1_J204702")
                    strUpdate = strUpdate & ",J204703 =  " & EmpTbl("tb1_J204703")
                    strUpdate = strUpdate & ",J204704 =  " & EmpTbl("tb1_J204704")
                    strUpdate = strUpdate & ",J204705 =  " & EmpTbl("tb1_J204705")
                    strUpdate = strUpdate & ",J204706 =  " & EmpTbl("tb1_J204706")
                    strUpdate = strUpdate & ",J204707 =  " & EmpTbl("tb1_J204707")
                    strUpdate = strUpdate & ",J204708 =  " & EmpTbl("tb1_J204708")
                    strUpdate = strUpdate & ",J204709 =  " & EmpTbl("tb1_J204709")
                    strUpdate = strUpdate & ",J204801 =  " & EmpTbl("tb1_J204801")
                    strUpdate = strUpdate & ",J204802 =  " & EmpTbl("tb1_J204802")
                    strUpdate = strUpdate & ",J204803 =  " & EmpTbl("tb1_J204803")
                    strUpdate = strUpdate & ",J204804 =  " & EmpTbl("tb1_J204804")
                    strUpdate = strUpdate & ",J204805 =  " & EmpTbl("tb1_J204805")
                    strUpdate = strUpdate & ",J204806 =  " & EmpTbl("tb1_J204806")
                    strUpdate = strUpdate & ",J204807 =  " & EmpTbl("tb1_J204807")
                    strUpdate = strUpdate & ",J204808 =  " & EmpTbl("tb1_J204808")
                    strUpdate = strUpdate & ",J204809 =  " & EmpTbl("tb1_J204809")
                    ' PKSEQ limits each UPDATE to rows carrying the PKSEQ just read. Without this
                    ' clause, every row of JISY07031 would receive this row's values.
                    strUpdate = strUpdate & " where PKSEQ = " & EmpTbl("tb1_PKSEQ") & ";"

                    ' Runs immediately for the current row, so the number of UPDATE statements
                    ' sent equals the number of rows the select returned.
                    _database.ExecuteSql(strUpdate)

                End While
            End If
            ' Reached only after every selected row has been updated without an exception.
            J06031Z更22 = True
            ' Exit Function leaves through the Finally block, so the reader is disposed on the
            ' success path as well.
            Exit Function
        Catch ex As Exception
            ' Wraps any failure, from the select or from an UPDATE, with the method name prepended
            ' to the message and the original kept as InnerException. This lets callers tell which
            ' update routine failed.
            Throw New Exception("J06031Z更22 " & ex.Message, ex)
        Finally
            ' Closes the reader on success and on failure. The Nothing check covers the case where
            ' ExecuteSql2 threw before a reader was assigned.
            If EmpTbl IsNot Nothing Then EmpTbl.Dispose()
        End Try
    End Function

End Class
