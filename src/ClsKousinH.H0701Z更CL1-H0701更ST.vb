' Runs two batch updates over the HENY08 tables through the shared _database object, reading rows
' with ExecuteSql2 and writing one UPDATE per row with ExecuteSql while the reader is still open.
' H0701Z更CL1 selects HENY08011A rows for FiscalYear and PrefectureNumber, limited either to
' InsurerNumber or to insurers flagged in 保険者マスタ, then clears the H20xx text columns and zeroes
' the HGYO/H204xx numeric columns of each row. H0701更ST renumbers DIV in HENY08WK as a 1-based
' running count inside each HCD, following a fixed sort order. Both wrap any error with their own
' name and dispose the reader in Finally.
Option Explicit On
Imports System.Data.Odbc
Partial Public Class ClsKousinH

    ''' <summary>
    '''**************************************************************************************
    '''機能：      H0701更新CL1データ更新 新十条から保険者毎に新十条に更新
    ''' 
    '''戻り値      True:成功 False:失敗
    ''' 
    '''備考：
    '''**************************************************************************************
    ''' </summary>
    ''' <returns></returns>
    Public Function H0701Z更CL1(gikbn1 As Integer) As Boolean

        ' Declared outside Try so Finally can dispose it; it stays Nothing if ExecuteSql2 throws
        ' before returning, which is why Finally checks for Nothing.
        Dim dbread As OdbcDataReader = Nothing
        ' Only set to True after the loop finishes; because Catch always rethrows, the function
        ' either returns True or throws, and False is never returned.
        Dim bRet As Boolean = False
        Dim SQL As String
        Dim SQL1 As String

        ' Of the columns selected here, only PKSEQ, NENDO, TCD, HCD and DIV are read back from the
        ' reader when the UPDATE is built.
        SQL = "select "
        SQL = SQL & " tb1.PKSEQ" & " as tb1_PKSEQ"
        SQL = SQL & ",tb1.NENDO" & " as tb1_NENDO"
        SQL = SQL & ",tb1.TUKI" & " as tb1_TUKI"
        SQL = SQL & ",tb1.TCD" & " as tb1_TCD"
        SQL = SQL & ",tb1.HCD" & " as tb1_HCD"
        SQL = SQL & ",tb1.DIV" & " as tb1_DIV"
        SQL = SQL & ",tb1.H200101" & " as tb1_H200101"
        SQL = SQL & ",tb1.H200102" & " as tb1_H200102"
        SQL = SQL & ",tb1.H200103" & " as tb1_H200103"
        SQL = SQL & ",tb1.H200104" & " as tb1_H200104"
        SQL = SQL & ",tb1.H200105" & " as tb1_H200105"
        SQL = SQL & ",tb1.H200106" & " as tb1_H200106"
        SQL = SQL & ",tb1.H200107" & " as tb1_H200107"
        SQL = SQL & ",tb1.H200108" & " as tb1_H200108"
        SQL = SQL & ",tb1.H200109" & " as tb1_H200109"
        SQL = SQL & ",tb1.H200201" & " as tb1_H200201"
        SQL = SQL & ",tb1.H200202" & " as tb1_H200202"
        SQL = SQL & ",tb1.H200203" & " as tb1_H200203"
        SQL = SQL & ",tb1.H200204" & " as tb1_H200204"
        SQL = SQL & ",tb1.H200205" & " as tb1_H200205"
        SQL = SQL & ",tb1.H200206" & " as tb1_H200206"
        SQL = SQL & ",tb1.H200207" & " as tb1_H200207"
        SQL = SQL & ",tb1.H200208" & " as tb1_H200208"
        SQL = SQL & ",tb1.H200209" & " as tb1_H200209"
        SQL = SQL & ",tb1.H200301" & " as tb1_H200301"
        SQL = SQL & ",tb1.H200302" & " as tb1_H200302"
        SQL = SQL & ",tb1.H200303" & " as tb1_H200303"
        SQL = SQL & ",tb1.H200304" & " as tb1_H200304"
        SQL = SQL & ",tb1.H200305" & " as tb1_H200305"
        SQL = SQL & ",tb1.H200306" & " as tb1_H200306"
        SQL = SQL & ",tb1.H200307" & " as tb1_H200307"
        SQL = SQL & ",tb1.H200308" & " as tb1_H200308"
        SQL = SQL & ",tb1.H200309" & " as tb1_H200309"
        SQL = SQL & ",tb1.H200401" & " as tb1_H200401"
        SQL = SQL & ",tb1.H200402" & " as tb1_H200402"
        SQL = SQL & ",tb1.H200403" & " as tb1_H200403"
        SQL = SQL & ",tb1.H200404" & " as tb1_H200404"
        SQL = SQL & ",tb1.H200405" & " as tb1_H200405"
        SQL = SQL & ",tb1.H200406" & " as tb1_H200406"
        SQL = SQL & ",tb1.H200407" & " as tb1_H200407"
        SQL = SQL & ",tb1.H200408" & " as tb1_H200408"
        SQL = SQL & ",tb1.H200409" & " as tb1_H200409"
        SQL = SQL & ",tb1.H204001" & " as tb1_H204001"
        SQL = SQL & ",tb1.H204002" & " as tb1_H204002"
        SQL = SQL & ",tb1.H204003" & " as tb1_H204003"
        SQL = SQL & ",tb1.H204004" & " as tb1_H204004"
        SQL = SQL & ",tb1.H204005" & " as tb1_H204005"
        SQL = SQL & ",tb1.H204006" & " as tb1_H204006"
        SQL = SQL & ",tb1.H204007" & " as tb1_H204007"
        SQL = SQL & ",tb1.H204008" & " as tb1_H204008"
        SQL = SQL & ",tb1.H204009" & " as tb1_H204009"
        SQL = SQL & ",tb1.HGYO201" & " as tb1_HGYO201"
        SQL = SQL & ",tb1.HGYO202" & " as tb1_HGYO202"
        SQL = SQL & ",tb1.HGYO203" & " as tb1_HGYO203"
        SQL = SQL & ",tb1.HGYO204" & " as tb1_HGYO204"
        SQL = SQL & ",tb1.HGYO205" & " as tb1_HGYO205"
        SQL = SQL & ",tb1.HGYO206" & " as tb1_HGYO206"
        SQL = SQL & ",tb1.HGYO207" & " as tb1_HGYO207"
        SQL = SQL & ",tb1.HGYO208" & " as tb1_HGYO208"
        SQL = SQL & ",tb1.HGYO209" & " as tb1_HGYO209"
        SQL = SQL & ",tb1.H204101" & " as tb1_H204101"
        SQL = SQL & ",tb1.H204102" & " as tb1_H204102"
        SQL = SQL & ",tb1.H204103" & " as tb1_H204103"
        SQL = SQL & ",tb1.H204104" & " as tb1_H204104"
        SQL = SQL & ",tb1.H204105" & " as tb1_H204105"
        SQL = SQL & ",tb1.H204106" & " as tb1_H204106"
        SQL = SQL & ",tb1.H204107" & " as tb1_H204107"
        SQL = SQL & ",tb1.H204108" & " as tb1_H204108"
        SQL = SQL & ",tb1.H204109" & " as tb1_H204109"
        SQL = SQL & ",tb1.H204201" & " as tb1_H204201"
        SQL = SQL & ",tb1.H204202" & " as tb1_H204202"
        SQL = SQL & ",tb1.H204203" & " as tb1_H204203"
        SQL = SQL & ",tb1.H204204" & " as tb1_H204204"
        SQL = SQL & ",tb1.H204205" & " as tb1_H204205"
        SQL = SQL & ",tb1.H204206" & " as tb1_H204206"
        SQL = SQL & ",tb1.H204207" & " as tb1_H204207"
        SQL = SQL & ",tb1.H204208" & " as tb1_H204208"
        SQL = SQL & ",tb1.H204209" & " as tb1_H204209"
        SQL = SQL & ",tb1.H204301" & " as tb1_H204301"
        SQL = SQL & ",tb1.H204302" & " as tb1_H204302"
        SQL = SQL & ",tb1.H204303" & " as tb1_H204303"
        SQL = SQL & ",tb1.H204304" & " as tb1_H204304"
        SQL = SQL & ",tb1.H204305" & " as tb1_H204305"
        SQL = SQL & ",tb1.H204306" & " as tb1_H204306"
        SQL = SQL & ",tb1.H204307" & " as tb1_H204307"
        SQL = SQL & ",tb1.H204308" & " as tb1_H204308"
        SQL = SQL & ",tb1.H204309" & " as tb1_H204309"
        SQL = SQL & ",tb1.H204601" & " as tb1_H204601"
        SQL = SQL & ",tb1.H204602" & " as tb1_H204602"
        SQL = SQL & ",tb1.H204603" & " as tb1_H204603"
        SQL = SQL & ",tb1.H204604" & " as tb1_H204604"
        SQL = SQL & ",tb1.H204605" & " as tb1_H204605"
        SQL = SQL & ",tb1.H204606" & " as tb1_H204606"
        SQL = SQL & ",tb1.H204607" & " as tb1_H204607"
        SQL = SQL & ",tb1.H204608" & " as tb1_H204608"
        SQL = SQL & ",tb1.H204609" & " as tb1_H204609"
        SQL = SQL & ",tb1.H204701" & " as tb1_H204701"
        SQL = SQL & ",tb1.H204702" & " as tb1_H204702"
        SQL = SQL & ",tb1.H204703" & " as tb1_H204703"
        SQL = SQL & ",tb1.H204704" & " as tb1_H204704"
        SQL = SQL & ",tb1.H204705" & " as tb1_H204705"
        SQL = SQL & ",tb1.H204706" & " as tb1_H204706"
        SQL = SQL & ",tb1.H204707" & " as tb1_H204707"
        SQL = SQL & ",tb1.H204708" & " as tb1_H204708"
        SQL = SQL & ",tb1.H204709" & " as tb1_H204709"


        SQL = SQL & " from HENY08011A as tb1"
        ' gikbn1 picks the filter: with 0 the first branch reads e.g. "tb1.HCD = 12 and 0 = 0" for
        ' InsurerNumber 12 and the second branch is false because "0= 1" fails; with 1 the first
        ' branch fails and rows pass only when their 保険者マスタ row (same TCD and HCD) has SEL = 1.
        ' Any other gikbn1 value makes both branches false, so nothing is selected. FiscalYear is
        ' compared as a quoted string, TCD and HCD as unquoted numbers. A row with no master match
        ' gets NULL from the subquery, so the comparison is not true and the row is excluded.
        SQL = SQL & " " _
                         & " where tb1.NENDO = " & " '" & FiscalYear & "' " _
                         & " and  tb1.TCD = " & " " & PrefectureNumber.ToString & " " _
                         & " and  ((tb1.HCD " & "= " & " " & InsurerNumber.ToString & " " & " and " & "  " & gikbn1.ToString & " = 0)" _
                         & " or ( (select SEL from 保険者マスタ where " _
                         & " TCD" & " = tb1.TCD " & " and " _
                         & " HCD" & " = tb1.HCD" & ") " & " = 1 " & " and " & "  " & gikbn1.ToString & "= 1)) " _
                         & ""


        Try
            ' Returns an open reader over the selected rows; the updates below run on the same
            ' _database object while this reader is still being read.
            dbread = _database.ExecuteSql2(SQL)
            ' With no matching rows the loop is skipped and the method still reports success.
            If dbread.HasRows Then
                Do While dbread.Read
                    ' A separate UPDATE is built and run for each selected row, so rows are
                    ' changed one at a time rather than in a single set-based statement.
                    SQL1 = "UPDATE HENY08011A SET "
                    ' NENDO is written back as its own value, with single quotes doubled so it
                    ' stays inside the SQL string literal.
                    SQL1 += " NENDO = " & " '" & Replace(dbread.Item("tb1_NENDO") & "", "'", "''") & "'"
                    ' TCD, HCD and DIV are also written back unchanged and without quotes, so the
                    ' row's identifying values stay the same and only the columns below are reset.
                    SQL1 += ",TCD = " & " " & dbread.Item("tb1_TCD")
                    SQL1 += ",HCD = " & " " & dbread.Item("tb1_HCD")
                    SQL1 += ",DIV = " & " " & dbread.Item("tb1_DIV")

                    ' The H2001xx–H2004xx and H2040xx columns are set to the empty string literal
                    ' '', not NULL.
                    SQL1 += ",H200101 = " & " " & "'" & "'"
                    SQL1 += ",H200102 = " & " " & "'" & "'"
                    SQL1 += ",H200103 = " & " " & "'" & "'"
                    SQL1 += ",H200104 = " & " " & "'" & "'"
                    SQL1 += ",H200105 = " & " " & "'" & "'"
                    SQL1 += ",H200106 = " & " " & "'" & "'"
                    SQL1 += ",H200107 = " & " " & "'" & "'"
                    SQL1 += ",H200108 = " & " " & "'" & "'"
                    SQL1 += ",H200109 = " & " " & "'" & "'"
                    SQL1 += ",H200201 = " & " " & "'" & "'"
                    SQL1 += ",H200202 = " & " " & "'" & "'"
                    SQL1 += ",H200203 = " & " " & "'" & "'"
                    SQL1 += ",H200204 = " & " " & "'" & "'"
                    SQL1 += ",H200205 = " & " " & "'" & "'"
                    SQL1 += ",H200206 = " & " " & "'" & "'"
                    SQL1 += ",H200207 = " & " " & "'" & "'"
                    SQL1 += ",H200208 = " & " " & "'" & "'"
                    SQL1 += ",H200209 = " & " " & "'" & "'"
                    SQL1 += ",H200301 = " & " " & "'" & "'"
                    SQL1 += ",H200302 = " & " " & "'" & "'"
                    SQL1 += ",H200303 = " & " " & "'" & "'"
                    SQL1 += ",H200304 = " & " " & "'" & "'"
                    SQL1 += ",H200305 = " & " " & "'" & "'"
                    SQL1 += ",H200306 = " & " " & "'" & "'"
                    SQL1 += ",H200307 = " & " " & "'" & "'"
                    SQL1 += ",H200308 = " & " " & "'" & "'"
                    SQL1 += ",H200309 = " & " " & "'" & "'"
                    SQL1 += ",H200401 = " & " " & "'" & "'"
                    SQL1 += ",H200402 = " & " " & "'" & "'"
                    SQL1 += ",H200403 = " & " " & "'" & "'"
                    SQL1 += ",H200404 = " & " " & "'" & "'"
                    SQL1 += ",H200405 = " & " " & "'" & "'"
                    SQL1 += ",H200406 = " & " " & "'" & "'"
                    SQL1 += ",H200407 = " & " " & "'" & "'"
                    SQL1 += ",H200408 = " & " " & "'" & "'"
                    SQL1 += ",H200409 = " & " " & "'" & "'"
                    SQL1 += ",H204001 = " & " " & "'" & "'"
                    SQL1 += ",H204002 = " & " " & "'" & "'"
                    SQL1 += ",H204003 = " & " " & "'" & "'"
                    SQL1 += ",H204004 = " & " " & "'" & "'"
                    SQL1 += ",H204005 = " & " " & "'" & "'"
                    SQL1 += ",H204006 = " & " " & "'" & "'"
                    SQL1 += ",H204007 = " & " " & "'" & "'"
                    SQL1 += ",H204008 = " & " " & "'" & "'"
                    SQL1 += ",H204009 = " & " " & "'" & "'"
                    ' The HGYO2xx and H2041xx–H2047xx columns are set to numeric 0.
                    SQL1 += ",HGYO201 = " & " " & 0
                    SQL1 += ",HGYO202 = " & " " & 0
                    SQL1 += ",HGYO203 = " & " " & 0
                    SQL1 += ",HGYO204 = " & " " & 0
                    SQL1 += ",HGYO205 = " & " " & 0
                    SQL1 += ",HGYO206 = " & " " & 0
                    SQL1 += ",HGYO207 = " & " " & 0
                    SQL1 += ",HGYO208 = " & " " & 0
                    SQL1 += ",HGYO209 = " & " " & 0
                    SQL1 += ",H204101 = " & " " & 0
                    SQL1 += ",H204102 = " & " " & 0
                    SQL1 += ",H204103 = " & " " & 0
                    SQL1 += ",H204104 = " & " " & 0
                    SQL1 += ",H204105 = " & " " & 0
                    SQL1 += ",H204106 = " & " " & 0
                    SQL1 += ",H204107 = " & " " & 0
                    SQL1 += ",H204108 = " & " " & 0
                    SQL1 += ",H204109 = " & " " & 0
                    SQL1 += ",H204201 = " & " " & 0
                    SQL1 += ",H204202 = " & " " & 0
                    SQL1 += ",H204203 = " & " " & 0
                    SQL1 += ",H204204 = " & " " & 0
                    SQL1 += ",H204205 = " & " " & 0
                    SQL1 += ",H204206 = " & " " & 0
                    SQL1 += ",H204207 = " & " " & 0
                    SQL1 += ",H204208 = " & " " & 0
                    SQL1 += ",H204209 = " & " " & 0
                    SQL1 += ",H204301 = " & " " & 0
                    SQL1 += ",H204302 = " & " " & 0
                    SQL1 += ",H204303 = " & " " & 0
                    SQL1 += ",H204304 = " & " " & 0
                    SQL1 += ",H204305 = " & " " & 0
                    SQL1 += ",H204306 = " & " " & 0
                    SQL1 += ",H204307 = " & " " & 0
                    SQL1 += ",H204308 = " & " " & 0
                    SQL1 += ",H204309 = " & " " & 0
                    SQL1 += ",H204601 = " & " " & 0
                    SQL1 += ",H204602 = " & " " & 0
                    SQL1 += ",H204603 = " & " " & 0
                    SQL1 += ",H204604 = " & " " & 0
                    SQL1 += ",H204605 = " & " " & 0
                    SQL1 += ",H204606 = " & " " & 0
                    SQL1 += ",H204607 = " & " " & 0
                    SQL1 += ",H204608 = " & " " & 0
                    SQL1 += ",H204609 = " & " " & 0
                    SQL1 += ",H204701 = " & " " & 0
                    SQL1 += ",H204702 = " & " " & 0
                    SQL1 += ",H204703 = " & " " & 0
                    SQL1 += ",H204704 = " & " " & 0
                    SQL1 += ",H204705 = " & " " & 0
                    SQL1 += ",H204706 = " & " " & 0
                    SQL1 += ",H204707 = " & " " & 0
                    SQL1 += ",H204708 = " & " " & 0
                    SQL1 += ",H204709 = " & " " & 0

                    ' PKSEQ picks out exactly the row just read; it is concatenated without
                    ' quotes, so it is treated as a number.
                    SQL1 += " where PKSEQ = " & dbread.Item("tb1_PKSEQ") & ";"
                    ' Runs immediately inside the loop, so rows updated before a failure stay
                    ' updated when a later statement throws.
                    _database.ExecuteSql(SQL1)
                Loop
            End If
            ' Reached only after every selected row has been updated, or straight away when no row
            ' matched.
            bRet = True

        Catch ex As Exception
            ' Prefixes the method name to the message and keeps the original exception as
            ' InnerException so callers can still inspect it.
            Throw New Exception("H0701Z更CL1 " & ex.Message, ex)
        Finally
            ' Closes the reader whether the loop finished or threw.
            If dbread IsNot Nothing Then
                dbread.Dispose()
            End If
        End Try
        Return bRet
    End Function

    ''' <summary>
    '''**************************************************************************************
    '''機能：      H0701更新ソート順番再設定
    ''' 
    '''戻り値      True:成功 False:失敗
    ''' 
    '''備考：
    '''**************************************************************************************
    ''' </summary>
    ''' <returns></returns>
    Public Function H0701更ST() As Boolean

        Dim dbread As OdbcDataReader = Nothing
        Dim bRet As Boolean = False
        Dim SQL As String
        Dim SQL1 As String
        ' Holds the HCD of the previous row; starting at 0 also works when the first HCD is 0,
        ' because CNT then goes from 0 to 1 in the Else branch.
        Dim OLDHCD As Integer = 0
        ' Running position within the current HCD group; this is the value written into DIV.
        Dim CNT As Integer = 0

        SQL = "select "
        SQL = SQL & " tb1.NENDO" & " as tb1_NENDO"
        SQL = SQL & ",tb1.TCD" & " as tb1_TCD"
        SQL = SQL & ",tb1.HCD" & " as tb1_HCD"
        SQL = SQL & ",tb1.DIV" & " as tb1_DIV"
        SQL = SQL & ",tb1.GYO" & " as tb1_GYO"
        ' Only HCD and CHKKEY are read back in the loop; NENDO, TCD, DIV and GYO are selected but
        ' not used.
        SQL = SQL & ",tb1.CHKKEY" & " as tb1_CHKKEY"

        SQL = SQL & " from HENY08WK as tb1"
        ' This order sets the numbering: rows are grouped by HCD and, within each HCD, ranked by
        ' H0042 descending, then H0001, then GYO. Changing the order changes which row gets DIV 1.
        SQL = SQL & " order by tb1.HCD,tb1.H0042 desc,tb1.H0001,tb1.GYO;"
        Try

            dbread = _database.ExecuteSql2(SQL)
            If dbread.HasRows Then
                Do While dbread.Read
                    ' A change of HCD restarts the count. For example, HCD values 5, 5, 5, 7, 7 in
                    ' read order get DIV 1, 2, 3, 1, 2. Because the query sorts by HCD, each HCD
                    ' forms one contiguous run and is numbered only once.
                    If OLDHCD <> dbread.Item("tb1_HCD") Then
                        OLDHCD = dbread.Item("tb1_HCD")
                        CNT = 1
                    Else
                        CNT += 1
                    End If
                    SQL1 = "UPDATE HENY08WK SET "
                    ' CNT is written unquoted, so DIV receives a plain integer.
                    SQL1 += " DIV = " & " " & CNT

                    ' CHKKEY selects the row to renumber, with single quotes doubled to keep it
                    ' inside the literal; if several rows share a CHKKEY, all of them end up with
                    ' the DIV of the last such row read.
                    SQL1 += " where CHKKEY ='" & Replace(dbread.Item("tb1_CHKKEY") & "", "'", "''") & "';"
                    ' Runs while the reader is still open, one statement per row, in sorted order.
                    _database.ExecuteSql(SQL1)
                Loop
            End If
            ' Set only after every row has been renumbered, or straight away when HENY08WK is
            ' empty.
            bRet = True
        Catch ex As Exception
            ' Adds the method name to the message and keeps the original exception as
            ' InnerException; any DIV values already written stay in place.
            Throw New Exception("H0701更ST " & ex.Message, ex)
        Finally
            If dbread IsNot Nothing Then
                dbread.Dispose()
            End If
        End Try
        ' Always True at this point, since every failure leaves through the rethrow in Catch.
        Return bRet

    End Function
End Class
