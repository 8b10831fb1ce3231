Imports System.Data.Odbc
Imports System.Data.SqlClient

Partial Public Class ClsKousinJ

    ''' <summary>
    ''' Clears all seven insurer slots (suffixes 01 to 07) on the DIV 03 rows of the selected year
    ''' and prefecture. Text columns become empty strings and amount columns become 0, which are the
    ''' same columns J060111更33 fills. Clearing first means a slot with no work row ends up blank
    ''' instead of keeping an earlier value.
    ''' </summary>
    Public Function J060111更32(ByVal gikbn1 As Integer) As Boolean
        ' Starts as Nothing so the Finally block can tell whether ExecuteSql2 ever returned a
        ' reader before it disposes it.
        Dim reader As Odbc.OdbcDataReader = Nothing
        ' Assigning to the function name sets the return value without leaving the method, and
        ' Exit Function later returns whatever it holds at that point.
        J060111更32 = False
        ' ﾊﾝｲ collects the select list and 条件 the where clause, and they are joined only after
        ' both are complete.
        Dim ﾊﾝｲ As String
        Dim 条件 As String
        ' SQL first holds the select and is then overwritten with one UPDATE per row. The reader
        ' already holds the results, so reusing the variable does not affect the loop.
        Dim SQL As String

        '----------１年度--------------
        ﾊﾝｲ = "select "
        ﾊﾝｲ &= " tb1.PKSEQ as tb1_PKSEQ"
        ﾊﾝｲ &= ",tb1.NENDO as tb1_NENDO"
        ﾊﾝｲ &= ",tb1.TUKI as tb1_TUKI"
        ﾊﾝｲ &= ",tb1.TCD as tb1_TCD"
        ﾊﾝｲ &= ",tb1.HCD as tb1_HCD"
        ﾊﾝｲ &= ",tb1.DIV as tb1_DIV"
        ﾊﾝｲ &= ",tb1.CHKKEY as tb1_CHKKEY"
        ﾊﾝｲ &= ",tb1.J300101 as tb1_J300101"
        ﾊﾝｲ &= ",tb1.J300102 as tb1_J300102"
        ﾊﾝｲ &= ",tb1.J300103 as tb1_J300103"
        ﾊﾝｲ &= ",tb1.J300104 as tb1_J300104"
        ﾊﾝｲ &= ",tb1.J300105 as tb1_J300105"
        ﾊﾝｲ &= ",tb1.J300106 as tb1_J300106"
        ﾊﾝｲ &= ",tb1.J300107 as tb1_J300107"
        ﾊﾝｲ &= ",tb1.J300201 as tb1_J300201"
        ﾊﾝｲ &= ",tb1.J300202 as tb1_J300202"
        ﾊﾝｲ &= ",tb1.J300203 as tb1_J300203"
        ﾊﾝｲ &= ",tb1.J300204 as tb1_J300204"
        ﾊﾝｲ &= ",tb1.J300205 as tb1_J300205"
        ﾊﾝｲ &= ",tb1.J300206 as tb1_J300206"
        ﾊﾝｲ &= ",tb1.J300207 as tb1_J300207"
        ﾊﾝｲ &= ",tb1.J300301 as tb1_J300301"
        ﾊﾝｲ &= ",tb1.J300302 as tb1_J300302"
        ﾊﾝｲ &= ",tb1.J300303 as tb1_J300303"
        ﾊﾝｲ &= ",tb1.J300304 as tb1_J300304"
        ﾊﾝｲ &= ",tb1.J300305 as tb1_J300305"
        ﾊﾝｲ &= ",tb1.J300306 as tb1_J300306"
        ﾊﾝｲ &= ",tb1.J300307 as tb1_J300307"
        ﾊﾝｲ &= ",tb1.J300401 as tb1_J300401"
        ﾊﾝｲ &= ",tb1.J300402 as tb1_J300402"
        ﾊﾝｲ &= ",tb1.J300403 as tb1_J300403"
        ﾊﾝｲ &= ",tb1.J300404 as tb1_J300404"
        ﾊﾝｲ &= ",tb1.J300405 as tb1_J300405"
        ﾊﾝｲ &= ",tb1.J300406 as tb1_J300406"
        ﾊﾝｲ &= ",tb1.J300407 as tb1_J300407"
        ﾊﾝｲ &= ",tb1.J304001 as tb1_J304001"
        ﾊﾝｲ &= ",tb1.J304002 as tb1_J304002"
        ﾊﾝｲ &= ",tb1.J304003 as tb1_J304003"
        ﾊﾝｲ &= ",tb1.J304004 as tb1_J304004"
        ﾊﾝｲ &= ",tb1.J304005 as tb1_J304005"
        ﾊﾝｲ &= ",tb1.J304006 as tb1_J304006"
        ﾊﾝｲ &= ",tb1.J304007 as tb1_J304007"
        ﾊﾝｲ &= ",tb1.J304101 as tb1_J304101"
        ﾊﾝｲ &= ",tb1.J304102 as tb1_J304102"
        ﾊﾝｲ &= ",tb1.J304103 as tb1_J304103"
        ﾊﾝｲ &= ",tb1.J304104 as tb1_J304104"
        ﾊﾝｲ &= ",tb1.J304105 as tb1_J304105"
        ﾊﾝｲ &= ",tb1.J304106 as tb1_J304106"
        ﾊﾝｲ &= ",tb1.J304107 as tb1_J304107"
        ﾊﾝｲ &= ",tb1.J304401 as tb1_J304401"
        ﾊﾝｲ &= ",tb1.J304402 as tb1_J304402"
        ﾊﾝｲ &= ",tb1.J304403 as tb1_J304403"
        ﾊﾝｲ &= ",tb1.J304404 as tb1_J304404"
        ﾊﾝｲ &= ",tb1.J304405 as tb1_J304405"
        ﾊﾝｲ &= ",tb1.J304406 as tb1_J304406"
        ﾊﾝｲ &= ",tb1.J304407 as tb1_J304407"
        ﾊﾝｲ &= ",tb1.J304501 as tb1_J304501"
        ﾊﾝｲ &= ",tb1.J304502 as tb1_J304502"
        ﾊﾝｲ &= ",tb1.J304503 as tb1_J304503"
        ﾊﾝｲ &= ",tb1.J304504 as tb1_J304504"
        ﾊﾝｲ &= ",tb1.J304505 as tb1_J304505"
        ﾊﾝｲ &= ",tb1.J304506 as tb1_J304506"
        ﾊﾝｲ &= ",tb1.J304507 as tb1_J304507"
        ﾊﾝｲ &= ",tb1.J334101 as tb1_J334101"
        ﾊﾝｲ &= ",tb1.J334102 as tb1_J334102"
        ﾊﾝｲ &= ",tb1.J334103 as tb1_J334103"
        ﾊﾝｲ &= ",tb1.J334104 as tb1_J334104"
        ﾊﾝｲ &= ",tb1.J334105 as tb1_J334105"
        ﾊﾝｲ &= ",tb1.J334106 as tb1_J334106"
        ﾊﾝｲ &= ",tb1.J334107 as tb1_J334107"
        ﾊﾝｲ &= ",tb1.J334501 as tb1_J334501"
        ﾊﾝｲ &= ",tb1.J334502 as tb1_J334502"
        ﾊﾝｲ &= ",tb1.J334503 as tb1_J334503"
        ﾊﾝｲ &= ",tb1.J334504 as tb1_J334504"
        ﾊﾝｲ &= ",tb1.J334505 as tb1_J334505"
        ﾊﾝｲ &= ",tb1.J334506 as tb1_J334506"
        ﾊﾝｲ &= ",tb1.J334507 as tb1_J334507"
        ﾊﾝｲ &= ",tb1.J364101 as tb1_J364101"
        ﾊﾝｲ &= ",tb1.J364102 as tb1_J364102"
        ﾊﾝｲ &= ",tb1.J364103 as tb1_J364103"
        ﾊﾝｲ &= ",tb1.J364104 as tb1_J364104"
        ﾊﾝｲ &= ",tb1.J364105 as tb1_J364105"
        ﾊﾝｲ &= ",tb1.J364106 as tb1_J364106"
        ﾊﾝｲ &= ",tb1.J364107 as tb1_J364107"
        ﾊﾝｲ &= ",tb1.J364501 as tb1_J364501"
        ﾊﾝｲ &= ",tb1.J364502 as tb1_J364502"
        ﾊﾝｲ &= ",tb1.J364503 as tb1_J364503"
        ﾊﾝｲ &= ",tb1.J364504 as tb1_J364504"
        ﾊﾝｲ &= ",tb1.J364505 as tb1_J364505"
        ﾊﾝｲ &= ",tb1.J364506 as tb1_J364506"
        ﾊﾝｲ &= ",tb1.J364507 as tb1_J364507"
        ﾊﾝｲ &= " from JISY07012 as tb1"
        条件 = "  where tb1.NENDO = " & " '" & FiscalYear & "' "
        条件 &= " and " & " tb1.TCD =  " & PrefectureNumber.ToString
        条件 &= "  and " & " ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0)"
        条件 &= " or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1 " & " and   " & gikbn1.ToString & "= 1))"
        条件 &= "  and " & " tb1.DIV = 03 "
        ' gikbn1 = 0 picks only InsurerNumber. gikbn1 = 1 picks every insurer whose 保険者マスタ.SEL is
        ' 1. Any other value matches no row, so nothing is updated and the method still returns
        ' True.
        SQL = ﾊﾝｲ & 条件

        ' Only the database work sits inside the Try, so any error from the select or from an
        ' UPDATE gets the method name prefixed below.
        Try

            ' The reader is read forward once while the UPDATE statements run, and it stays open
            ' until the Finally block.
            reader = _database.ExecuteSql2(SQL)

            ' No matching rows means no UPDATE runs, and the result is still True.
            If reader.HasRows = True Then

                ' Read returns False after the last row, which ends the loop. Each pass handles
                ' exactly one DIV 03 row.
                Do Until reader.Read() <> True

                    ' The select text is no longer needed once the reader is open, so SQL is
                    ' rebuilt from scratch for this row's UPDATE.
                    SQL = "UPDATE JISY07012 SET "
                    ' NENDO, TCD, HCD, DIV and CHKKEY are written back with the values just read,
                    ' so the row keys stay unchanged. Only the slot columns differ.
                    SQL += " NENDO = " & " '" & reader("tb1_NENDO") & "'" '年度
                    ' TCD, HCD and DIV go in unquoted as numbers, which matches how the where
                    ' clause compares them.
                    SQL += ",TCD =  " & reader("tb1_TCD")
                    SQL += ",HCD =  " & reader("tb1_HCD")
                    SQL += ",DIV =  " & reader("tb1_DIV")
                    ' Doubling single quotes keeps a CHKKEY such as A'B inside its literal,
                    ' written as 'A''B'.
                    SQL += ",CHKKEY = " & " '" & reader("tb1_CHKKEY").ToString.Replace("'", "''") & "'" '項目名称
                    ' The text slots J3001xx to J3004xx and J3040xx are reset to empty strings.
                    ' J060111更33 later refills them from the work table's J0001 to J0004 and
                    ' J0040.
                    SQL += ",J300101 =  ''"
                    SQL += ",J300102 =  ''"
                    SQL += ",J300103 =  ''"
                    SQL += ",J300104 =  ''"
                    SQL += ",J300105 =  ''"
                    SQL += ",J300106 =  ''"
                    SQL += ",J300107 =  ''"
                    SQL += ",J300201 =  ''"
                    SQL += ",J300202 =  ''"
                    SQL += ",J300203 =  ''"
                    SQL += ",J300204 =  ''"
                    SQL += ",J300205 =  ''"
                    SQL += ",J300206 =  ''"
                    SQL += ",J300207 =  ''"
                    SQL += ",J300301 =  ''"
                    SQL += ",J300302 =  ''"
                    SQL += ",J300303 =  ''"
                    SQL += ",J300304 =  ''"
                    SQL += ",J300305 =  ''"
                    SQL += ",J300306 =  ''"
                    SQL += ",J300307 =  ''"
                    SQL += ",J300401 =  ''"
                    SQL += ",J300402 =  ''"
                    SQL += ",J300403 =  ''"
                    SQL += ",J300404 =  ''"
                    SQL += ",J300405 =  ''"
                    SQL += ",J300406 =  ''"
                    SQL += ",J300407 =  ''"
                    ' J3040xx is the last text family. From here on the columns are numeric.
                    SQL += ",J304001 =  ''"
                    SQL += ",J304002 =  ''"
                    SQL += ",J304003 =  ''"
                    SQL += ",J304004 =  ''"
                    SQL += ",J304005 =  ''"
                    SQL += ",J304006 =  ''"
                    SQL += ",J304007 =  ''"
                    ' The numeric 0 is concatenated as the text 0, giving J304101 = 0. J3041xx,
                    ' J3044xx and J3045xx hold the count, rate and product that J060111更33 writes.
                    SQL += ",J304101 =  " & 0
                    SQL += ",J304102 =  " & 0
                    SQL += ",J304103 =  " & 0
                    SQL += ",J304104 =  " & 0
                    SQL += ",J304105 =  " & 0
                    SQL += ",J304106 =  " & 0
                    SQL += ",J304107 =  " & 0
                    SQL += ",J304401 =  " & 0
                    SQL += ",J304402 =  " & 0
                    SQL += ",J304403 =  " & 0
                    SQL += ",J304404 =  " & 0
                    SQL += ",J304405 =  " & 0
                    SQL += ",J304406 =  " & 0
                    SQL += ",J304407 =  " & 0
                    SQL += ",J304501 =  " & 0
                    SQL += ",J304502 =  " & 0
                    SQL += ",J304503 =  " & 0
                    SQL += ",J304504 =  " & 0
                    SQL += ",J304505 =  " & 0
                    SQL += ",J304506 =  " & 0
                    SQL += ",J304507 =  " & 0
                    ' J3341xx and J3345xx are reset, so a slot with no work row shows 0 for both
                    ' the amount and its rate product.
                    SQL += ",J334101 =  " & 0
                    SQL += ",J334102 =  " & 0
                    SQL += ",J334103 =  " & 0
                    SQL += ",J334104 =  " & 0
                    SQL += ",J334105 =  " & 0
                    SQL += ",J334106 =  " & 0
                    SQL += ",J334107 =  " & 0
                    SQL += ",J334501 =  " & 0
                    SQL += ",J334502 =  " & 0
                    SQL += ",J334503 =  " & 0
                    SQL += ",J334504 =  " & 0
                    SQL += ",J334505 =  " & 0
                    SQL += ",J334506 =  " & 0
                    SQL += ",J334507 =  " & 0
                    ' J3641xx and J3645xx follow the same pattern for the third amount, which
                    ' J060111更33 copies from the work table's J0641.
                    SQL += ",J364101 =  " & 0
                    SQL += ",J364102 =  " & 0
                    SQL += ",J364103 =  " & 0
                    SQL += ",J364104 =  " & 0
                    SQL += ",J364105 =  " & 0
                    SQL += ",J364106 =  " & 0
                    SQL += ",J364107 =  " & 0
                    SQL += ",J364501 =  " & 0
                    SQL += ",J364502 =  " & 0
                    SQL += ",J364503 =  " & 0
                    SQL += ",J364504 =  " & 0
                    SQL += ",J364505 =  " & 0
                    SQL += ",J364506 =  " & 0
                    SQL += ",J364507 =  " & 0
                    ' PKSEQ is taken unquoted from the row just read, so each UPDATE touches only
                    ' rows carrying that PKSEQ.
                    SQL += " where PKSEQ = " & reader("tb1_PKSEQ") & ";"

                    ' Each statement runs on its own. If one fails, the exception leaves the loop
                    ' and the rows already cleared stay cleared.
                    _database.ExecuteSql(SQL)

                Loop

            End If

            ' The caller sees either True or an exception. The False assigned at the start is
            ' never returned, because every failure path throws.
            J060111更32 = True

            ' Exit Function returns True at once, and the Finally block still runs first.
            Exit Function
        Catch ue As Exception
            ' The method name is prefixed to the message, and the original exception is kept as
            ' InnerException for callers that log it.
            Throw New Exception("J060111更32 " & ue.Message, ue)
        Finally
            ' Runs on both success and failure, so the reader is always disposed.
            If reader IsNot Nothing Then
                ' Disposing closes the reader, which releases the select that stayed open during
                ' the UPDATEs.
                reader.Dispose()
            End If
        End Try
    End Function
    ''' <summary>
    ''' Fills one insurer slot on a DIV 03 row for each matching JISY07WK row, where the work row's
    ''' DIV picks the slot. One insurer with work rows of DIV 1 and DIV 2 therefore gets two UPDATEs
    ''' on the same PKSEQ, each writing a different set of columns.
    ''' </summary>
    Public Function J060111更33(ByVal gikbn1 As Integer) As Boolean
        ' As in J060111更32, starting at Nothing lets the Finally block skip disposal when the
        ' query never returned a reader.
        Dim reader As Odbc.OdbcDataReader = Nothing
        ' Stays False only until the loop completes. A failure throws instead of returning this
        ' value.
        J060111更33 = False
        Dim ﾊﾝｲ As String
        Dim 条件 As String
        ' SQL holds the joined select first and then one UPDATE per reader row.
        Dim SQL As String
        '----------１年度--------------
        ﾊﾝｲ = "select "
        ﾊﾝｲ &= " tb1.PKSEQ as tb1_PKSEQ"
        ﾊﾝｲ &= ",tb1.NENDO as tb1_NENDO"
        ﾊﾝｲ &= ",tb1.TUKI as tb1_TUKI"
        ﾊﾝｲ &= ",tb1.TCD as tb1_TCD"
        ﾊﾝｲ &= ",tb1.HCD as tb1_HCD"
        ﾊﾝｲ &= ",tb1.DIV as tb1_DIV"
        ﾊﾝｲ &= ",tb1.CHKKEY as tb1_CHKKEY"
        ﾊﾝｲ &= ",tb1.J300101 as tb1_J300101"
        ﾊﾝｲ &= ",tb1.J300102 as tb1_J300102"
        ﾊﾝｲ &= ",tb1.J300103 as tb1_J300103"
        ﾊﾝｲ &= ",tb1.J300104 as tb1_J300104"
        ﾊﾝｲ &= ",tb1.J300105 as tb1_J300105"
        ﾊﾝｲ &= ",tb1.J300106 as tb1_J300106"
        ﾊﾝｲ &= ",tb1.J300107 as tb1_J300107"
        ﾊﾝｲ &= ",tb1.J300201 as tb1_J300201"
        ﾊﾝｲ &= ",tb1.J300202 as tb1_J300202"
        ﾊﾝｲ &= ",tb1.J300203 as tb1_J300203"
        ﾊﾝｲ &= ",tb1.J300204 as tb1_J300204"
        ﾊﾝｲ &= ",tb1.J300205 as tb1_J300205"
        ﾊﾝｲ &= ",tb1.J300206 as tb1_J300206"
        ﾊﾝｲ &= ",tb1.J300207 as tb1_J300207"
        ﾊﾝｲ &= ",tb1.J300301 as tb1_J300301"
        ﾊﾝｲ &= ",tb1.J300302 as tb1_J300302"
        ﾊﾝｲ &= ",tb1.J300303 as tb1_J300303"
        ﾊﾝｲ &= ",tb1.J300304 as tb1_J300304"
        ﾊﾝｲ &= ",tb1.J300305 as tb1_J300305"
        ﾊﾝｲ &= ",tb1.J300306 as tb1_J300306"
        ﾊﾝｲ &= ",tb1.J300307 as tb1_J300307"
        ﾊﾝｲ &= ",tb1.J300401 as tb1_J300401"
        ﾊﾝｲ &= ",tb1.J300402 as tb1_J300402"
        ﾊﾝｲ &= ",tb1.J300403 as tb1_J300403"
        ﾊﾝｲ &= ",tb1.J300404 as tb1_J300404"
        ﾊﾝｲ &= ",tb1.J300405 as tb1_J300405"
        ﾊﾝｲ &= ",tb1.J300406 as tb1_J300406"
        ﾊﾝｲ &= ",tb1.J300407 as tb1_J300407"
        ﾊﾝｲ &= ",tb1.J304001 as tb1_J304001"
        ﾊﾝｲ &= ",tb1.J304002 as tb1_J304002"
        ﾊﾝｲ &= ",tb1.J304003 as tb1_J304003"
        ﾊﾝｲ &= ",tb1.J304004 as tb1_J304004"
        ﾊﾝｲ &= ",tb1.J304005 as tb1_J304005"
        ﾊﾝｲ &= ",tb1.J304006 as tb1_J304006"
        ﾊﾝｲ &= ",tb1.J304007 as tb1_J304007"
        ﾊﾝｲ &= ",tb1.J304101 as tb1_J304101"
        ﾊﾝｲ &= ",tb1.J304102 as tb1_J304102"
        ﾊﾝｲ &= ",tb1.J304103 as tb1_J304103"
        ﾊﾝｲ &= ",tb1.J304104 as tb1_J304104"
        ﾊﾝｲ &= ",tb1.J304105 as tb1_J304105"
        ﾊﾝｲ &= ",tb1.J304106 as tb1_J304106"
        ﾊﾝｲ &= ",tb1.J304107 as tb1_J304107"
        ﾊﾝｲ &= ",tb1.J304401 as tb1_J304401"
        ﾊﾝｲ &= ",tb1.J304402 as tb1_J304402"
        ﾊﾝｲ &= ",tb1.J304403 as tb1_J304403"
        ﾊﾝｲ &= ",tb1.J304404 as tb1_J304404"
        ﾊﾝｲ &= ",tb1.J304405 as tb1_J304405"
        ﾊﾝｲ &= ",tb1.J304406 as tb1_J304406"
        ﾊﾝｲ &= ",tb1.J304407 as tb1_J304407"
        ﾊﾝｲ &= ",tb1.J304501 as tb1_J304501"
        ﾊﾝｲ &= ",tb1.J304502 as tb1_J304502"
        ﾊﾝｲ &= ",tb1.J304503 as tb1_J304503"
        ﾊﾝｲ &= ",tb1.J304504 as tb1_J304504"
        ﾊﾝｲ &= ",tb1.J304505 as tb1_J304505"
        ﾊﾝｲ &= ",tb1.J304506 as tb1_J304506"
        ﾊﾝｲ &= ",tb1.J304507 as tb1_J304507"
        ﾊﾝｲ &= ",tb1.J334101 as tb1_J334101"
        ﾊﾝｲ &= ",tb1.J334102 as tb1_J334102"
        ﾊﾝｲ &= ",tb1.J334103 as tb1_J334103"
        ﾊﾝｲ &= ",tb1.J334104 as tb1_J334104"
        ﾊﾝｲ &= ",tb1.J334105 as tb1_J334105"
        ﾊﾝｲ &= ",tb1.J334106 as tb1_J334106"
        ﾊﾝｲ &= ",tb1.J334107 as tb1_J334107"
        ﾊﾝｲ &= ",tb1.J334501 as tb1_J334501"
        ﾊﾝｲ &= ",tb1.J334502 as tb1_J334502"
        ﾊﾝｲ &= ",tb1.J334503 as tb1_J334503"
        ﾊﾝｲ &= ",tb1.J334504 as tb1_J334504"
        ﾊﾝｲ &= ",tb1.J334505 as tb1_J334505"
        ﾊﾝｲ &= ",tb1.J334506 as tb1_J334506"
        ﾊﾝｲ &= ",tb1.J334507 as tb1_J334507"
        ﾊﾝｲ &= ",tb1.J364101 as tb1_J364101"
        ﾊﾝｲ &= ",tb1.J364102 as tb1_J364102"
        ﾊﾝｲ &= ",tb1.J364103 as tb1_J364103"
        ﾊﾝｲ &= ",tb1.J364104 as tb1_J364104"
        ﾊﾝｲ &= ",tb1.J364105 as tb1_J364105"
        ﾊﾝｲ &= ",tb1.J364106 as tb1_J364106"
        ﾊﾝｲ &= ",tb1.J364107 as tb1_J364107"
        ﾊﾝｲ &= ",tb1.J364501 as tb1_J364501"
        ﾊﾝｲ &= ",tb1.J364502 as tb1_J364502"
        ﾊﾝｲ &= ",tb1.J364503 as tb1_J364503"
        ﾊﾝｲ &= ",tb1.J364504 as tb1_J364504"
        ﾊﾝｲ &= ",tb1.J364505 as tb1_J364505"
        ﾊﾝｲ &= ",tb1.J364506 as tb1_J364506"
        ﾊﾝｲ &= ",tb1.J364507 as tb1_J364507"
        '-------------------------------
        ﾊﾝｲ &= ",tb2.DIV as tb2_DIV"
        ﾊﾝｲ &= ",tb2.J0001 as tb2_J0001"
        ﾊﾝｲ &= ",tb2.J0002 as tb2_J0002"
        ﾊﾝｲ &= ",tb2.J0003 as tb2_J0003"
        ﾊﾝｲ &= ",tb2.J0004 as tb2_J0004"
        ﾊﾝｲ &= ",tb2.J0040 as tb2_J0040"
        ﾊﾝｲ &= ",tb2.J0041 as tb2_J0041"
        ﾊﾝｲ &= ",tb2.J0044 as tb2_J0044"
        ﾊﾝｲ &= ",tb2.J0341 as tb2_J0341"
        ﾊﾝｲ &= ",tb2.J0641 as tb2_J0641"
        ﾊﾝｲ &= " from JISY07012 as tb1"
        ﾊﾝｲ &= " inner join JISY07WK as tb2 on tb1.NENDO = " & " tb2.NENDO and tb1.TCD = " & " tb2.TCD and tb1.HCD = " & " tb2.HCD"
        条件 = "  where tb1.NENDO = " & " '" & FiscalYear & "' "
        条件 &= " and " & " tb1.TCD =  " & PrefectureNumber.ToString
        条件 &= "  and " & " ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0)"
        条件 &= " or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1 " & " and   " & gikbn1.ToString & "= 1))"
        条件 &= " and " & " tb1.NENDO = tb2.NENDO " & " and " & " tb1.TCD = tb2.TCD " & " and " & " tb1.HCD = tb2.HCD "
        条件 &= " and " & " tb1.DIV = 03" & " and tb2.DIV <= 7"
        ' tb2.DIV <= 7 is needed because slot columns exist only for suffixes 01 to 07. The select
        ' has no ORDER BY, so if two work rows share a DIV, the one read last decides that slot.
        SQL = ﾊﾝｲ & 条件

        ' Everything from the query to the last UPDATE is wrapped, so any failure surfaces with
        ' the method name prefixed.
        Try

            ' Reads JISY07WK as J060111更31 last left it, joined on NENDO, TCD and HCD. If this
            ' runs before J060111更31, it uses whatever the work table held earlier.
            reader = _database.ExecuteSql2(SQL)

            ' With no joined rows, no UPDATE runs and the method still returns True, leaving the
            ' DIV 03 rows as J060111更32 cleared them.
            If reader.HasRows = True Then

                ' Each pass handles one pairing of a DIV 03 row with one work row, so an insurer
                ' with several work rows is visited several times.
                Do Until reader.Read() <> True

                    ' These casts throw on a null work-table value. The exception ends the loop at
                    ' that row and is rethrown below.
                    Dim 被保険者数 As Decimal = reader("tb2_J0041")
                    ' The rate is rounded to 4 decimal places before use. The stored J3044xx is
                    ' then the exact factor used in the three products below.
                    Dim 決定率 As Decimal = _common.Round(reader("tb2_J0044"), 4, enmRoundType.ROUND_OFF) ' 決定率は 小数点以下4桁
                    ' J0341 is the KBN 7312 sum that J060111更31 built from the DIV and DIV+18
                    ' rows. J0041 above is the matching KBN 7311 sum.
                    Dim 給付費計金額 As Decimal = reader("tb2_J0341")
                    ' J0641 is the KBN 7313 sum, built the same way in J060111更31.
                    Dim 再掲居宅サービス給付費計金額 As Decimal = reader("tb2_J0641")

                    ' Rebuilt for each work row, so no slot columns from a previous row carry into
                    ' this statement.
                    SQL = "UPDATE JISY07012 SET "
                    SQL += " NENDO = " & " '" & reader("tb1_NENDO") & "'" '年度
                    SQL += ",TCD =  " & reader("tb1_TCD")
                    SQL += ",HCD =  " & reader("tb1_HCD")
                    SQL += ",DIV =  " & reader("tb1_DIV")
                    SQL += ",CHKKEY = " & " '" & reader("tb1_CHKKEY").ToString.Replace("'", "''") & "'" '項目名称

                    ' A DIV of 3 formats as "03", so "J3001" becomes J300103 and "J3345" becomes
                    ' J334503.
                    Dim ss As Integer = reader("tb2_DIV")
                    ' Convert.ToString turns a database null into an empty string. Null text
                    ' fields therefore store '' instead of throwing, as the Decimal casts above
                    ' do.
                    SQL += ",J3001" & ss.ToString("d2") & "='" & Convert.ToString(reader("tb2_J0001")).Replace("'", "''") & "'" '保険者区分
                    SQL += ",J3002" & ss.ToString("d2") & "='" & Convert.ToString(reader("tb2_J0002")).Replace("'", "''") & "'" '保険者コード
                    SQL += ",J3003" & ss.ToString("d2") & "='" & Convert.ToString(reader("tb2_J0003")).Replace("'", "''") & "'" '保険者名
                    SQL += ",J3004" & ss.ToString("d2") & "='" & Convert.ToString(reader("tb2_J0004")).Replace("'", "''") & "'" '会計区分
                    ' J3040xx receives the work row's J0040, which J060111更31 filled from the
                    ' classification code J0010.
                    SQL += ",J3040" & ss.ToString("d2") & "='" & Convert.ToString(reader("tb2_J0040")).Replace("'", "''") & "'" '保険者種類

                    ' The count is written unquoted, so the column receives it as a number.
                    SQL += ",J3041" & ss.ToString("d2") & "=" & 被保険者数 ' J0041:被保険者数
                    SQL += ",J3044" & ss.ToString("d2") & "=" & 決定率 ' J0044:　均等割決定率
                    ' Example: 1,234 insured persons at a rate of 0.1235 give 152.399, which is
                    ' rounded to whole units before it is stored.
                    SQL += ",J3045" & ss.ToString("d2") & "=" & _common.Round(被保険者数 * 決定率, 0, enmRoundType.ROUND_DOWN) ' J0045：　均等割額計算値

                    ' The amount is stored as read, while its rate product goes to J3345xx.
                    SQL += ",J3341" & ss.ToString("d2") & "=" & 給付費計金額 ' J0341：給付費計金額
                    ' Example: an amount of 10,000 at a rate of 0.1235 gives 1,235. That value is
                    ' already whole, so the rounding leaves it unchanged.
                    SQL += ",J3345" & ss.ToString("d2") & "=" & _common.Round(給付費計金額 * 決定率, 0, enmRoundType.ROUND_DOWN) ' J0345：　均等割額計算値

                    ' The third amount uses the same pair of columns: the raw value in J3641xx and
                    ' its rate product in J3645xx.
                    SQL += ",J3641" & ss.ToString("d2") & "=" & 再掲居宅サービス給付費計金額 ' J0641：再掲）居宅サービス
                    ' Example: 2,500 at 0.1235 gives 308.75, which is rounded to whole units by
                    ' the same call used for the other two products.
                    SQL += ",J3645" & ss.ToString("d2") & "=" & _common.Round(再掲居宅サービス給付費計金額 * 決定率, 0, enmRoundType.ROUND_DOWN) ' J0645：再掲）　均等割額計算値

                    ' Each UPDATE targets a single row through PKSEQ, which comes from the reader
                    ' row currently being processed.
                    SQL += " where PKSEQ = " & reader("tb1_PKSEQ") & ";"

                    ' Two work rows with different DIV values write separate slot columns on the
                    ' same PKSEQ, so their UPDATEs do not overwrite each other.
                    _database.ExecuteSql(SQL)

                Loop

            End If
            ' Reached only after every joined row has been written.
            J060111更33 = True

            ' Exit Function returns at once, and the Finally block still disposes the reader.
            Exit Function
        Catch ue As Exception
            ' The original exception stays as InnerException, so the underlying database error is
            ' not lost.
            Throw New Exception("J060111更33 " & ue.Message, ue)
        Finally
            ' Runs on success and on failure alike.
            If reader IsNot Nothing Then
                ' Closing the reader ends the joined select that stayed open while the UPDATEs
                ' ran.
                reader.Dispose()
            End If
        End Try
    End Function

End Class
