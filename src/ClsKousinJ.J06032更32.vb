' Resets one block of columns in table JISY07032 for a fiscal year, prefecture and either one
' insurer or every selected insurer, and leaves another block holding the values it already had.
' The public method selects the matching rows, then issues one UPDATE per row, keyed on PKSEQ,
' while it walks the reader. It takes its filter values from FiscalYear, PrefectureNumber and
' InsurerNumber and runs both statements through _database. The shared helper ToSqlText turns a
' read value into a quoted SQL text literal for the string columns that are written back.
Imports System.Data.Odbc

Partial Public Class ClsKousinJ

    ''' <summary>
    ''' gikbn1 picks the insurer scope: 0 limits the rows to InsurerNumber, and 1 takes every
    ''' insurer in the prefecture whose master row has SEL = 1. Any other value matches no rows, so
    ''' nothing is updated and the method still returns True.
    ''' </summary>
    Public Function J06032更32(gikbn1 As Integer) As Boolean
        Dim dr As OdbcDataReader = Nothing
        ' This flag is set only after the whole loop finishes, and every failure is rethrown
        ' rather than returned, so a normal return always yields True.
        Dim flg As Boolean = False

        ' The tb1_ aliases are the names the reader is indexed by below, so renaming a column here
        ' means changing the matching dr(...) lookup as well.
        Dim strSql As String = "select "
        strSql = strSql & " tb1.PKSEQ as tb1_PKSEQ"
        strSql = strSql & ",tb1.NENDO as tb1_NENDO"
        strSql = strSql & ",tb1.TUKI as tb1_TUKI"
        strSql = strSql & ",tb1.TCD as tb1_TCD"
        strSql = strSql & ",tb1.HCD as tb1_HCD"
        strSql = strSql & ",tb1.DIV as tb1_DIV"
        strSql = strSql & ",tb1.CHKKEY as tb1_CHKKEY"
        strSql = strSql & ",tb1.J300101 as tb1_J300101"
        strSql = strSql & ",tb1.J300102 as tb1_J300102"
        strSql = strSql & ",tb1.J300103 as tb1_J300103"
        strSql = strSql & ",tb1.J300104 as tb1_J300104"
        strSql = strSql & ",tb1.J300105 as tb1_J300105"
        strSql = strSql & ",tb1.J300106 as tb1_J300106"
        strSql = strSql & ",tb1.J300107 as tb1_J300107"
        strSql = strSql & ",tb1.J300201 as tb1_J300201"
        strSql = strSql & ",tb1.J300202 as tb1_J300202"
        strSql = strSql & ",tb1.J300203 as tb1_J300203"
        strSql = strSql & ",tb1.J300204 as tb1_J300204"
        strSql = strSql & ",tb1.J300205 as tb1_J300205"
        strSql = strSql & ",tb1.J300206 as tb1_J300206"
        strSql = strSql & ",tb1.J300207 as tb1_J300207"
        strSql = strSql & ",tb1.J300301 as tb1_J300301"
        strSql = strSql & ",tb1.J300302 as tb1_J300302"
        strSql = strSql & ",tb1.J300303 as tb1_J300303"
        strSql = strSql & ",tb1.J300304 as tb1_J300304"
        strSql = strSql & ",tb1.J300305 as tb1_J300305"
        strSql = strSql & ",tb1.J300306 as tb1_J300306"
        strSql = strSql & ",tb1.J300307 as tb1_J300307"
        strSql = strSql & ",tb1.J300401 as tb1_J300401"
        strSql = strSql & ",tb1.J300402 as tb1_J300402"
        strSql = strSql & ",tb1.J300403 as tb1_J300403"
        strSql = strSql & ",tb1.J300404 as tb1_J300404"
        strSql = strSql & ",tb1.J300405 as tb1_J300405"
        strSql = strSql & ",tb1.J300406 as tb1_J300406"
        strSql = strSql & ",tb1.J300407 as tb1_J300407"
        strSql = strSql & ",tb1.J304001 as tb1_J304001"
        strSql = strSql & ",tb1.J304002 as tb1_J304002"
        strSql = strSql & ",tb1.J304003 as tb1_J304003"
        strSql = strSql & ",tb1.J304004 as tb1_J304004"
        strSql = strSql & ",tb1.J304005 as tb1_J304005"
        strSql = strSql & ",tb1.J304006 as tb1_J304006"
        strSql = strSql & ",tb1.J304007 as tb1_J304007"
        strSql = strSql & ",tb1.J304101 as tb1_J304101"
        strSql = strSql & ",tb1.J304102 as tb1_J304102"
        strSql = strSql & ",tb1.J304103 as tb1_J304103"
        strSql = strSql & ",tb1.J304104 as tb1_J304104"
        strSql = strSql & ",tb1.J304105 as tb1_J304105"
        strSql = strSql & ",tb1.J304106 as tb1_J304106"
        strSql = strSql & ",tb1.J304107 as tb1_J304107"
        strSql = strSql & ",tb1.J304201 as tb1_J304201"
        strSql = strSql & ",tb1.J304202 as tb1_J304202"
        strSql = strSql & ",tb1.J304203 as tb1_J304203"
        strSql = strSql & ",tb1.J304204 as tb1_J304204"
        strSql = strSql & ",tb1.J304205 as tb1_J304205"
        strSql = strSql & ",tb1.J304206 as tb1_J304206"
        strSql = strSql & ",tb1.J304207 as tb1_J304207"
        strSql = strSql & ",tb1.J304401 as tb1_J304401"
        strSql = strSql & ",tb1.J304402 as tb1_J304402"
        strSql = strSql & ",tb1.J304403 as tb1_J304403"
        strSql = strSql & ",tb1.J304404 as tb1_J304404"
        strSql = strSql & ",tb1.J304405 as tb1_J304405"
        strSql = strSql & ",tb1.J304406 as tb1_J304406"
        strSql = strSql & ",tb1.J304407 as tb1_J304407"
        strSql = strSql & ",tb1.J304501 as tb1_J304501"
        strSql = strSql & ",tb1.J304502 as tb1_J304502"
        strSql = strSql & ",tb1.J304503 as tb1_J304503"
        strSql = strSql & ",tb1.J304504 as tb1_J304504"
        strSql = strSql & ",tb1.J304505 as tb1_J304505"
        strSql = strSql & ",tb1.J304506 as tb1_J304506"
        strSql = strSql & ",tb1.J304507 as tb1_J304507"
        strSql = strSql & ",tb1.J304701 as tb1_J304701"
        strSql = strSql & ",tb1.J304702 as tb1_J304702"
        strSql = strSql & ",tb1.J304703 as tb1_J304703"
        strSql = strSql & ",tb1.J304704 as tb1_J304704"
        strSql = strSql & ",tb1.J304705 as tb1_J304705"
        strSql = strSql & ",tb1.J304706 as tb1_J304706"
        strSql = strSql & ",tb1.J304707 as tb1_J304707"
        strSql = strSql & ",tb1.J304801 as tb1_J304801"
        strSql = strSql & ",tb1.J304802 as tb1_J304802"
        strSql = strSql & ",tb1.J304803 as tb1_J304803"
        strSql = strSql & ",tb1.J304804 as tb1_J304804"
        strSql = strSql & ",tb1.J304805 as tb1_J304805"
        strSql = strSql & ",tb1.J304806 as tb1_J304806"
        strSql = strSql & ",tb1.J304807 as tb1_J304807"
        strSql = strSql & " from JISY07032 as tb1"
        ' The insurer test is pushed into SQL by writing gikbn1 as a literal. With gikbn1 = 0 the
        ' second branch becomes "0= 1" and only HCD = InsurerNumber can match. With gikbn1 = 1 the
        ' first branch becomes "1 = 0" and only rows whose 保険者マスタ entry for the same TCD/HCD has
        ' SEL = 1 qualify. A missing master row makes the subquery NULL, so that row is excluded.
        ' The literal 01 compares as the number 1.
        strSql = strSql & "  where tb1.NENDO =  '" & FiscalYear & "' " _
                        & " and  tb1.TCD =  " & PrefectureNumber.ToString & " " _
                        & " and  ((tb1.HCD =  " & InsurerNumber.ToString & " " _
                        & " and   " & gikbn1.ToString & " = 0)" _
                        & " or ( (select SEL from 保険者マスタ where " _
                        & " TCD = tb1.TCD " _
                        & " and  HCD = tb1.HCD" _
                        & ")  = 1 " _
                        & " and   " & gikbn1.ToString & "= 1))" _
                        & " and  tb1.DIV = 01 "

        Dim strUpdate As String

        Try


            ' The reader stays open for the whole loop, and each row's UPDATE is run while it is
            ' still positioned on that row.
            dr = _database.ExecuteSql2(strSql)
            ' If no rows match, the loop is skipped and the method still succeeds with nothing
            ' changed.
            If dr.HasRows Then
                While dr.Read()

                    ' Each statement rewrites one row, found by the PKSEQ read from that same row.
                    ' Rows are updated one statement at a time, so a failure partway leaves the
                    ' earlier rows already changed.
                    strUpdate = "UPDATE JISY07032 SET "
                    ' The key columns are written back with their own values. NENDO and CHKKEY
                    ' pass through ToSqlText, so a NULL in either becomes an empty string literal
                    ' rather than staying NULL. TCD, HCD and DIV are numeric and are appended
                    ' unquoted.
                    strUpdate = strUpdate & " NENDO =  " & ToSqlText(dr("tb1_NENDO"))
                    strUpdate = strUpdate & ",TCD =  " & dr("tb1_TCD")
                    strUpdate = strUpdate & ",HCD =  " & dr("tb1_HCD")
                    strUpdate = strUpdate & ",DIV =  " & dr("tb1_DIV")
                    strUpdate = strUpdate & ",CHKKEY =  " & ToSqlText(dr("tb1_CHKKEY"))
                    ' The seven-column groups J3001xx–J3004xx and J3040xx are cleared to the empty
                    ' string literal ''.
                    strUpdate = strUpdate & ",J300101 =  " & "''"
                    strUpdate = strUpdate & ",J300102 =  " & "''"
                    strUpdate = strUpdate & ",J300103 =  " & "''"
                    strUpdate = strUpdate & ",J300104 =  " & "''"
                    strUpdate = strUpdate & ",J300105 =  " & "''"
                    strUpdate = strUpdate & ",J300106 =  " & "''"
                    strUpdate = strUpdate & ",J300107 =  " & "''"
                    strUpdate = strUpdate & ",J300201 =  " & "''"
                    strUpdate = strUpdate & ",J300202 =  " & "''"
                    strUpdate = strUpdate & ",J300203 =  " & "''"
                    strUpdate = strUpdate & ",J300204 =  " & "''"
                    strUpdate = strUpdate & ",J300205 =  " & "''"
                    strUpdate = strUpdate & ",J300206 =  " & "''"
                    strUpdate = strUpdate & ",J300207 =  " & "''"
                    strUpdate = strUpdate & ",J300301 =  " & "''"
                    strUpdate = strUpdate & ",J300302 =  " & "''"
                    strUpdate = strUpdate & ",J300303 =  " & "''"
                    strUpdate = strUpdate & ",J300304 =  " & "''"
                    strUpdate = strUpdate & ",J300305 =  " & "''"
                    strUpdate = strUpdate & ",J300306 =  " & "''"
                    strUpdate = strUpdate & ",J300307 =  " & "''"
                    strUpdate = strUpdate & ",J300401 =  " & "''"
                    strUpdate = strUpdate & ",J300402 =  " & "''"
                    strUpdate = strUpdate & ",J300403 =  " & "''"
                    strUpdate = strUpdate & ",J300404 =  " & "''"
                    strUpdate = strUpdate & ",J300405 =  " & "''"
                    strUpdate = strUpdate & ",J300406 =  " & "''"
                    strUpdate = strUpdate & ",J300407 =  " & "''"
                    strUpdate = strUpdate & ",J304001 =  " & "''"
                    strUpdate = strUpdate & ",J304002 =  " & "''"
                    strUpdate = strUpdate & ",J304003 =  " & "''"
                    strUpdate = strUpdate & ",J304004 =  " & "''"
                    strUpdate = strUpdate & ",J304005 =  " & "''"
                    strUpdate = strUpdate & ",J304006 =  " & "''"
                    strUpdate = strUpdate & ",J304007 =  " & "''"
                    ' The J3041xx group is cleared to the number 0. VB converts 0 to the text "0"
                    ' when it concatenates the number.
                    strUpdate = strUpdate & ",J304101 =  " & 0
                    strUpdate = strUpdate & ",J304102 =  " & 0
                    strUpdate = strUpdate & ",J304103 =  " & 0
                    strUpdate = strUpdate & ",J304104 =  " & 0
                    strUpdate = strUpdate & ",J304105 =  " & 0
                    strUpdate = strUpdate & ",J304106 =  " & 0
                    strUpdate = strUpdate & ",J304107 =  " & 0
                    ' The J3042xx group is copied back unchanged from the values just read, so
                    ' these columns keep their current contents.
                    strUpdate = strUpdate & ",J304201 =  " & dr("tb1_J304201")
                    strUpdate = strUpdate & ",J304202 =  " & dr("tb1_J304202")
                    strUpdate = strUpdate & ",J304203 =  " & dr("tb1_J304203")
                    strUpdate = strUpdate & ",J304204 =  " & dr("tb1_J304204")
                    strUpdate = strUpdate & ",J304205 =  " & dr("tb1_J304205")
                    strUpdate = strUpdate & ",J304206 =  " & dr("tb1_J304206")
                    strUpdate = strUpdate & ",J304207 =  " & dr("tb1_J304207")
                    ' The J3044xx and J3045xx groups are also zeroed.
                    strUpdate = strUpdate & ",J304401 =  " & 0
                    strUpdate = strUpdate & ",J304402 =  " & 0
                    strUpdate = strUpdate & ",J304403 =  " & 0
                    strUpdate = strUpdate & ",J304404 =  " & 0
                    strUpdate = strUpdate & ",J304405 =  " & 0
                    strUpdate = strUpdate & ",J304406 =  " & 0
                    strUpdate = strUpdate & ",J304407 =  " & 0
                    strUpdate = strUpdate & ",J304501 =  " & 0
                    strUpdate = strUpdate & ",J304502 =  " & 0
                    strUpdate = strUpdate & ",J304503 =  " & 0
                    strUpdate = strUpdate & ",J304504 =  " & 0
                    strUpdate = strUpdate & ",J304505 =  " & 0
                    strUpdate = strUpdate & ",J304506 =  " & 0
                    strUpdate = strUpdate & ",J304507 =  " & 0
                    ' The J3047xx and J3048xx groups, like J3042xx, are rewritten with the values
                    ' already stored, so this update keeps them as they are.
                    strUpdate = strUpdate & ",J304701 =  " & dr("tb1_J304701")
                    strUpdate = strUpdate & ",J304702 =  " & dr("tb1_J304702")
                    strUpdate = strUpdate & ",J304703 =  " & dr("tb1_J304703")
                    strUpdate = strUpdate & ",J304704 =  " & dr("tb1_J304704")
                    strUpdate = strUpdate & ",J304705 =  " & dr("tb1_J304705")
                    strUpdate = strUpdate & ",J304706 =  " & dr("tb1_J304706")
                    strUpdate = strUpdate & ",J304707 =  " & dr("tb1_J304707")
                    strUpdate = strUpdate & ",J304801 =  " & dr("tb1_J304801")
                    strUpdate = strUpdate & ",J304802 =  " & dr("tb1_J304802")
                    strUpdate = strUpdate & ",J304803 =  " & dr("tb1_J304803")
                    strUpdate = strUpdate & ",J304804 =  " & dr("tb1_J304804")
                    strUpdate = strUpdate & ",J304805 =  " & dr("tb1_J304805")
                    strUpdate = strUpdate & ",J304806 =  " & dr("tb1_J304806")
                    strUpdate = strUpdate & ",J304807 =  " & dr("tb1_J304807")
                    ' PKSEQ is the only condition in the WHERE clause, so each statement touches
                    ' only the single row it was built from.
                    strUpdate = strUpdate & " where PKSEQ = " & dr("tb1_PKSEQ") & ";"

                    _database.ExecuteSql(strUpdate)

                End While
            End If
            flg = True
        Catch ex As Exception
            ' The method name is added as a prefix to the message, and the original exception is
            ' kept as the inner exception so the failing statement's error stays available to
            ' callers.
            Throw New Exception("J06032更32 " & ex.Message, ex)
        Finally
            ' The reader is disposed on both the success path and the exception path. It can still
            ' be Nothing if ExecuteSql2 threw before returning.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try

        Return flg

    End Function

    ''' <summary>
    ''' This helper builds a quoted SQL text literal from a reader value. For example, O'Neil
    ''' becomes 'O''Neil' because each single quote is doubled.
    ''' </summary>
    Private Shared Function ToSqlText(value As Object) As String
        ' A database NULL is turned into the empty string literal rather than SQL NULL, so a NULL
        ' column read here is stored back as ''.
        If IsDBNull(value) Then Return "''"
        ' CStr turns non-string values such as numbers into text before quoting. Doubling every
        ' single quote keeps an embedded quote from ending the literal early.
        Return "'" & CStr(value).Replace("'", "''") & "'"
    End Function


End Class
