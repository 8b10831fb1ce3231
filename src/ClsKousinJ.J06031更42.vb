' Resets a fixed set of J400 and J404 item columns in JISY07032 for one fiscal year and
' prefecture, working record by record. J06031更42 first builds and runs a SELECT that picks one of
' two row sets, chosen by gikbn1: the current insurer's rows, or the rows of every insurer marked
' in 保険者マスタ. It then walks the reader and, for each row, builds and runs one UPDATE keyed by
' PKSEQ. That UPDATE blanks the J4001xx–J4004xx and J4040xx columns, zeroes the J4041xx, J4044xx
' and J4045xx columns, and writes the J4042xx, J4047xx and J4048xx values back exactly as read.
' FiscalYear, PrefectureNumber, InsurerNumber and _database come from the shared state of the
' partial class ClsKousinJ.
Imports System.Data.Odbc

Imports System.Web

Partial Public Class ClsKousinJ

#Region "平成29年の決算用（更正後、２表）"

    ''' <summary>
    ''' gikbn1 selects the scope: 0 limits the pass to InsurerNumber, and 1 covers every insurer in
    ''' the prefecture whose SEL flag is 1. Any other value matches no rows, so nothing is updated
    ''' and the function still returns True.
    ''' </summary>
    Public Function J06031更42(ByVal gikbn1 As Integer) As Boolean
        ' The reader is declared outside the Try so that the Finally block can dispose it even if
        ' the SELECT or an UPDATE throws.
        Dim R As OdbcDataReader = Nothing
        ' This only becomes True after every row has been updated. A failure rethrows instead of
        ' returning, so in practice a caller sees True or an exception, never False.
        Dim returnCode As Boolean = False

        ' Each column is aliased with a tb1_ prefix, and the loop below reads values by those
        ' alias names, so renaming an alias here means changing the matching R("...") lookup.
        Dim SQLSTR As String = "select "
        SQLSTR &= " tb1.PKSEQ as tb1_PKSEQ"
        SQLSTR &= ",tb1.NENDO as tb1_NENDO"
        SQLSTR &= ",tb1.TUKI as tb1_TUKI"
        SQLSTR &= ",tb1.TCD as tb1_TCD"
        SQLSTR &= ",tb1.HCD as tb1_HCD"
        SQLSTR &= ",tb1.DIV as tb1_DIV"
        SQLSTR &= ",tb1.CHKKEY as tb1_CHKKEY"
        SQLSTR &= ",tb1.J400101 as tb1_J400101"        '精神及び神経弊害
        SQLSTR &= ",tb1.J400102 as tb1_J400102"
        SQLSTR &= ",tb1.J400103 as tb1_J400103"
        SQLSTR &= ",tb1.J400104 as tb1_J400104"
        SQLSTR &= ",tb1.J400105 as tb1_J400105"
        SQLSTR &= ",tb1.J400106 as tb1_J400106"
        SQLSTR &= ",tb1.J400107 as tb1_J400107"

        SQLSTR &= ",tb1.J400201 as tb1_J400201"        'その他の精神弊害
        SQLSTR &= ",tb1.J400202 as tb1_J400202"
        SQLSTR &= ",tb1.J400203 as tb1_J400203"
        SQLSTR &= ",tb1.J400204 as tb1_J400204"
        SQLSTR &= ",tb1.J400205 as tb1_J400205"
        SQLSTR &= ",tb1.J400206 as tb1_J400206"
        SQLSTR &= ",tb1.J400207 as tb1_J400207"

        SQLSTR &= ",tb1.J400301 as tb1_J400301"        '認知症
        SQLSTR &= ",tb1.J400302 as tb1_J400302"
        SQLSTR &= ",tb1.J400303 as tb1_J400303"
        SQLSTR &= ",tb1.J400304 as tb1_J400304"
        SQLSTR &= ",tb1.J400305 as tb1_J400305"
        SQLSTR &= ",tb1.J400306 as tb1_J400306"
        SQLSTR &= ",tb1.J400307 as tb1_J400307"

        SQLSTR &= ",tb1.J400401 as tb1_J400401"        '総合失調症
        SQLSTR &= ",tb1.J400402 as tb1_J400402"
        SQLSTR &= ",tb1.J400403 as tb1_J400403"
        SQLSTR &= ",tb1.J400404 as tb1_J400404"
        SQLSTR &= ",tb1.J400405 as tb1_J400405"
        SQLSTR &= ",tb1.J400406 as tb1_J400406"
        SQLSTR &= ",tb1.J400407 as tb1_J400407"

        '11行目
        SQLSTR &= ",tb1.J404001 as tb1_J404001"
        SQLSTR &= ",tb1.J404002 as tb1_J404002"
        SQLSTR &= ",tb1.J404003 as tb1_J404003"
        SQLSTR &= ",tb1.J404004 as tb1_J404004"
        SQLSTR &= ",tb1.J404005 as tb1_J404005"
        SQLSTR &= ",tb1.J404006 as tb1_J404006"
        SQLSTR &= ",tb1.J404007 as tb1_J404007"

        SQLSTR &= ",tb1.J404101 as tb1_J404101"        '行動及び心理症状
        SQLSTR &= ",tb1.J404102 as tb1_J404102"
        SQLSTR &= ",tb1.J404103 as tb1_J404103"
        SQLSTR &= ",tb1.J404104 as tb1_J404104"
        SQLSTR &= ",tb1.J404105 as tb1_J404105"
        SQLSTR &= ",tb1.J404106 as tb1_J404106"
        SQLSTR &= ",tb1.J404107 as tb1_J404107"

        SQLSTR &= ",tb1.J404201 as tb1_J404201"        '徘徊
        SQLSTR &= ",tb1.J404202 as tb1_J404202"
        SQLSTR &= ",tb1.J404203 as tb1_J404203"
        SQLSTR &= ",tb1.J404204 as tb1_J404204"
        SQLSTR &= ",tb1.J404205 as tb1_J404205"
        SQLSTR &= ",tb1.J404206 as tb1_J404206"
        SQLSTR &= ",tb1.J404207 as tb1_J404207"

        SQLSTR &= ",tb1.J404401 as tb1_J404401"        '抑うつの状態
        SQLSTR &= ",tb1.J404402 as tb1_J404402"
        SQLSTR &= ",tb1.J404403 as tb1_J404403"
        SQLSTR &= ",tb1.J404404 as tb1_J404404"
        SQLSTR &= ",tb1.J404405 as tb1_J404405"
        SQLSTR &= ",tb1.J404406 as tb1_J404406"
        SQLSTR &= ",tb1.J404407 as tb1_J404407"

        SQLSTR &= ",tb1.J404501 as tb1_J404501"        '暴言
        SQLSTR &= ",tb1.J404502 as tb1_J404502"
        SQLSTR &= ",tb1.J404503 as tb1_J404503"
        SQLSTR &= ",tb1.J404504 as tb1_J404504"
        SQLSTR &= ",tb1.J404505 as tb1_J404505"
        SQLSTR &= ",tb1.J404506 as tb1_J404506"
        SQLSTR &= ",tb1.J404507 as tb1_J404507"

        SQLSTR &= ",tb1.J404701 as tb1_J404701"        '焦燥感
        SQLSTR &= ",tb1.J404702 as tb1_J404702"
        SQLSTR &= ",tb1.J404703 as tb1_J404703"
        SQLSTR &= ",tb1.J404704 as tb1_J404704"
        SQLSTR &= ",tb1.J404705 as tb1_J404705"
        SQLSTR &= ",tb1.J404706 as tb1_J404706"
        SQLSTR &= ",tb1.J404707 as tb1_J404707"

        SQLSTR &= ",tb1.J404801 as tb1_J404801"        '幻覚・妄想
        SQLSTR &= ",tb1.J404802 as tb1_J404802"
        SQLSTR &= ",tb1.J404803 as tb1_J404803"
        SQLSTR &= ",tb1.J404804 as tb1_J404804"
        SQLSTR &= ",tb1.J404805 as tb1_J404805"
        SQLSTR &= ",tb1.J404806 as tb1_J404806"
        SQLSTR &= ",tb1.J404807 as tb1_J404807"

        SQLSTR &= " from JISY07032 as tb1"
        ' FiscalYear is placed inside quotes as a string literal, while PrefectureNumber and
        ' InsurerNumber are placed unquoted as numbers.
        SQLSTR &= "  where tb1.NENDO =  '" & FiscalYear & "' "
        SQLSTR &= " and  tb1.TCD =  " & PrefectureNumber.ToString & " "
        ' Both scopes are encoded in SQL by comparing the literal gikbn1 with 0 and 1. With gikbn1
        ' = 0 and InsurerNumber 5, the clause reads "((tb1.HCD = 5 and 0 = 0) or (... and 0= 1))",
        ' so only the left half can match. With gikbn1 = 1 the left half is false for every row.
        SQLSTR &= " and  ((tb1.HCD =  " & InsurerNumber.ToString & " "
        SQLSTR &= " and   " & gikbn1.ToString & " = 0)"
        ' This correlated subquery looks up the master row for the same TCD and HCD. A row whose
        ' insurer has no master entry yields NULL, which is not equal to 1, so it is excluded
        ' under gikbn1 = 1.
        SQLSTR &= " or ( (select SEL from 保険者マスタ where "
        SQLSTR &= " TCD = tb1.TCD "
        SQLSTR &= " and  HCD = tb1.HCD)  = 1 "
        SQLSTR &= " and   " & gikbn1.ToString & "= 1))"
        ' The numeric literal 00 compares as 0, so only division-0 rows are touched.
        SQLSTR &= "  and  tb1.DIV = 00 "

        Try

            ' The whole result set is read while the per-row UPDATEs run, so each UPDATE happens
            ' before the next row is read.
            R = _database.ExecuteSql2(SQLSTR)
            ' If there are no rows, the loop is skipped entirely and the function still reports
            ' success.
            If R.HasRows Then
                Do While R.Read()
                    ' NENDO, TCD, HCD and DIV are set to the values just read, so the key and
                    ' identity columns of the row end up unchanged.
                    Dim sql As String = "UPDATE JISY07032 SET "
                    sql += " NENDO =  '" & R("tb1_NENDO") & "'"
                    sql += ",TCD =  " & R("tb1_TCD")
                    sql += ",HCD =  " & R("tb1_HCD")
                    sql += ",DIV =  " & R("tb1_DIV")
                    ' CHKKEY is the only text value taken from the row, and any single quote in it
                    ' is doubled so that the value stays inside its SQL string literal.
                    sql += ",CHKKEY =  '" & R("tb1_CHKKEY").ToString.Replace("'", "''") & "'"
                    ' The J4001xx through J4004xx groups and the J4040xx group are written as
                    ' empty strings rather than zero.
                    sql += ",J400101 =  ''"
                    sql += ",J400102 =  ''"
                    sql += ",J400103 =  ''"
                    sql += ",J400104 =  ''"
                    sql += ",J400105 =  ''"
                    sql += ",J400106 =  ''"

                    sql += ",J400107 =  ''"
                    sql += ",J400201 =  ''"
                    sql += ",J400202 =  ''"
                    sql += ",J400203 =  ''"
                    sql += ",J400204 =  ''"
                    sql += ",J400205 =  ''"
                    sql += ",J400206 =  ''"
                    sql += ",J400207 =  ''"

                    sql += ",J400301 =  ''"
                    sql += ",J400302 =  ''"
                    sql += ",J400303 =  ''"
                    sql += ",J400304 =  ''"
                    sql += ",J400305 =  ''"
                    sql += ",J400306 =  ''"
                    sql += ",J400307 =  ''"

                    sql += ",J400401 =  ''"
                    sql += ",J400402 =  ''"
                    sql += ",J400403 =  ''"
                    sql += ",J400404 =  ''"
                    sql += ",J400405 =  ''"
                    sql += ",J400406 =  ''"
                    sql += ",J400407 =  ''"

                    sql += ",J404001 =  ''"
                    sql += ",J404002 =  ''"
                    sql += ",J404003 =  ''"
                    sql += ",J404004 =  ''"
                    sql += ",J404005 =  ''"
                    sql += ",J404006 =  ''"
                    sql += ",J404007 =  ''"

                    ' The J4041xx, J4044xx and J4045xx groups are reset to the number 0, which is
                    ' added to the SQL text as the digit 0.
                    sql += ",J404101 =  " & 0
                    sql += ",J404102 =  " & 0
                    sql += ",J404103 =  " & 0
                    sql += ",J404104 =  " & 0
                    sql += ",J404105 =  " & 0
                    sql += ",J404106 =  " & 0
                    sql += ",J404107 =  " & 0

                    ' The J4042xx, J4047xx and J4048xx groups are not reset. The values read from
                    ' the same row are added back unquoted, so they keep their current contents.
                    sql += ",J404201 =  " & R("tb1_J404201")
                    sql += ",J404202 =  " & R("tb1_J404202")
                    sql += ",J404203 =  " & R("tb1_J404203")
                    sql += ",J404204 =  " & R("tb1_J404204")
                    sql += ",J404205 =  " & R("tb1_J404205")
                    sql += ",J404206 =  " & R("tb1_J404206")
                    sql += ",J404207 =  " & R("tb1_J404207")

                    sql += ",J404401 =  " & 0
                    sql += ",J404402 =  " & 0
                    sql += ",J404403 =  " & 0
                    sql += ",J404404 =  " & 0
                    sql += ",J404405 =  " & 0
                    sql += ",J404406 =  " & 0
                    sql += ",J404407 =  " & 0

                    sql += ",J404501 =  " & 0
                    sql += ",J404502 =  " & 0
                    sql += ",J404503 =  " & 0
                    sql += ",J404504 =  " & 0
                    sql += ",J404505 =  " & 0
                    sql += ",J404506 =  " & 0
                    sql += ",J404507 =  " & 0

                    sql += ",J404701 =  " & R("tb1_J404701")
                    sql += ",J404702 =  " & R("tb1_J404702")
                    sql += ",J404703 =  " & R("tb1_J404703")
                    sql += ",J404704 =  " & R("tb1_J404704")
                    sql += ",J404705 =  " & R("tb1_J404705")
                    sql += ",J404706 =  " & R("tb1_J404706")
                    sql += ",J404707 =  " & R("tb1_J404707")

                    sql += ",J404801 =  " & R("tb1_J404801")
                    sql += ",J404802 =  " & R("tb1_J404802")
                    sql += ",J404803 =  " & R("tb1_J404803")
                    sql += ",J404804 =  " & R("tb1_J404804")
                    sql += ",J404805 =  " & R("tb1_J404805")
                    sql += ",J404806 =  " & R("tb1_J404806")
                    sql += ",J404807 =  " & R("tb1_J404807")

                    ' PKSEQ ties each UPDATE to exactly the row that supplied the values above.
                    sql += " where PKSEQ = " & R("tb1_PKSEQ") & ";"

                    ' Each row is written by its own statement as soon as it is read. A failure
                    ' partway through therefore leaves the earlier rows already updated.
                    _database.ExecuteSql(sql)
                Loop

            End If

            ' This is reached only after the loop has completed, whether it processed rows or
            ' found none.
            returnCode = True

        Catch ex As Exception
            ' The method name is added to the front of the message so that the caller can tell
            ' which update pass failed, and the original exception is kept as the inner exception.
            Throw New Exception("J06031更42 " & ex.Message, ex)
        Finally
            ' The reader is disposed on both the success path and the failure path. The null check
            ' covers a failure before ExecuteSql2 returns.
            If R IsNot Nothing Then R.Dispose()
        End Try

        Return returnCode

    End Function

#End Region


End Class
