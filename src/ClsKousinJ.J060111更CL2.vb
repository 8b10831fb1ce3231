' Clears a fixed set of J3xxxx and J4xxxx columns in table JISY07012 for one fiscal year and
' prefecture, either for a single insurer or for every insurer flagged in 保険者マスタ. The whole job is
' one function: it builds a SELECT filtered by FiscalYear, PrefectureNumber and, depending on its
' gikbn1 argument, either InsurerNumber or the master table's SEL flag. It then walks the
' resulting reader and sends one UPDATE per row, keyed by that row's PKSEQ. FiscalYear,
' PrefectureNumber, InsurerNumber and _database are class members read here, so they must hold the
' intended values before the call. Each UPDATE is sent while the reader is still open, and the
' reader is disposed on both success and failure.
Imports System.Data.Odbc

Partial Public Class ClsKousinJ '条件：当該年度のデータのみ
    '処理概要：保険者ごとでなく、当該年度すべての保険者のデータ

#Region "J060111更CL2"
    ''' <summary>
    ''' gikbn1 selects the scope. 0 limits the work to the row whose HCD equals InsurerNumber. 1
    ''' covers every insurer whose master SEL is 1. Any other value matches no rows, and the
    ''' function still returns True.
    ''' </summary>
    Public Function J060111更CL2(gikbn1 As Integer) As Boolean

        ' Starts as Nothing so the Finally block can tell whether ExecuteSql2 ever returned a
        ' reader before disposing it.
        Dim dr2 As OdbcDataReader = Nothing
        ' The result is only ever True or an exception. Every failure path rethrows from the Catch
        ' block, so callers never actually receive this False.
        J060111更CL2 = False

        '該当レコードは基本的に当該年度、当該都道府県の健保組合しか更新されない

        Dim sql As String = "select "
        ' Each column is aliased with a tb1_ prefix, and the update loop reads values back by
        ' these alias names. Renaming an alias here requires changing the matching dr2("...")
        ' lookup below.
        sql += " tb1.PKSEQ as tb1_PKSEQ"
        sql += ",tb1.NENDO as tb1_NENDO"
        sql += ",tb1.TUKI as tb1_TUKI"
        sql += ",tb1.TCD as tb1_TCD"
        sql += ",tb1.HCD as tb1_HCD"
        sql += ",tb1.DIV as tb1_DIV"
        sql += ",tb1.CHKKEY as tb1_CHKKEY"
        sql += ",tb1.J300101 as tb1_J300101"
        sql += ",tb1.J300102 as tb1_J300102"
        sql += ",tb1.J300103 as tb1_J300103"
        sql += ",tb1.J300104 as tb1_J300104"
        sql += ",tb1.J300105 as tb1_J300105"
        sql += ",tb1.J300106 as tb1_J300106"
        sql += ",tb1.J300107 as tb1_J300107"
        sql += ",tb1.J300201 as tb1_J300201"
        sql += ",tb1.J300202 as tb1_J300202"
        sql += ",tb1.J300203 as tb1_J300203"
        sql += ",tb1.J300204 as tb1_J300204"
        sql += ",tb1.J300205 as tb1_J300205"
        sql += ",tb1.J300206 as tb1_J300206"
        sql += ",tb1.J300207 as tb1_J300207"
        sql += ",tb1.J300301 as tb1_J300301"
        sql += ",tb1.J300302 as tb1_J300302"
        sql += ",tb1.J300303 as tb1_J300303"
        sql += ",tb1.J300304 as tb1_J300304"
        sql += ",tb1.J300305 as tb1_J300305"
        sql += ",tb1.J300306 as tb1_J300306"
        sql += ",tb1.J300307 as tb1_J300307"
        sql += ",tb1.J300401 as tb1_J300401"
        sql += ",tb1.J300402 as tb1_J300402"
        sql += ",tb1.J300403 as tb1_J300403"
        sql += ",tb1.J300404 as tb1_J300404"
        sql += ",tb1.J300405 as tb1_J300405"
        sql += ",tb1.J300406 as tb1_J300406"
        sql += ",tb1.J300407 as tb1_J300407"
        sql += ",tb1.J304001 as tb1_J304001"
        sql += ",tb1.J304002 as tb1_J304002"
        sql += ",tb1.J304003 as tb1_J304003"
        sql += ",tb1.J304004 as tb1_J304004"
        sql += ",tb1.J304005 as tb1_J304005"
        sql += ",tb1.J304006 as tb1_J304006"
        sql += ",tb1.J304007 as tb1_J304007"
        sql += ",tb1.J304101 as tb1_J304101"
        sql += ",tb1.J304102 as tb1_J304102"
        sql += ",tb1.J304103 as tb1_J304103"
        sql += ",tb1.J304104 as tb1_J304104"
        sql += ",tb1.J304105 as tb1_J304105"
        sql += ",tb1.J304106 as tb1_J304106"
        sql += ",tb1.J304107 as tb1_J304107"
        sql += ",tb1.J304401 as tb1_J304401"
        sql += ",tb1.J304402 as tb1_J304402"
        sql += ",tb1.J304403 as tb1_J304403"
        sql += ",tb1.J304404 as tb1_J304404"
        sql += ",tb1.J304405 as tb1_J304405"
        sql += ",tb1.J304406 as tb1_J304406"
        sql += ",tb1.J304407 as tb1_J304407"
        sql += ",tb1.J304501 as tb1_J304501"
        sql += ",tb1.J304502 as tb1_J304502"
        sql += ",tb1.J304503 as tb1_J304503"
        sql += ",tb1.J304504 as tb1_J304504"
        sql += ",tb1.J304505 as tb1_J304505"
        sql += ",tb1.J304506 as tb1_J304506"
        sql += ",tb1.J304507 as tb1_J304507"
        sql += ",tb1.J334101 as tb1_J334101"
        sql += ",tb1.J334102 as tb1_J334102"
        sql += ",tb1.J334103 as tb1_J334103"
        sql += ",tb1.J334104 as tb1_J334104"
        sql += ",tb1.J334105 as tb1_J334105"
        sql += ",tb1.J334106 as tb1_J334106"
        sql += ",tb1.J334107 as tb1_J334107"
        sql += ",tb1.J334501 as tb1_J334501"
        sql += ",tb1.J334502 as tb1_J334502"
        sql += ",tb1.J334503 as tb1_J334503"
        sql += ",tb1.J334504 as tb1_J334504"
        sql += ",tb1.J334505 as tb1_J334505"
        sql += ",tb1.J334506 as tb1_J334506"
        sql += ",tb1.J334507 as tb1_J334507"
        sql += ",tb1.J364101 as tb1_J364101"
        sql += ",tb1.J364102 as tb1_J364102"
        sql += ",tb1.J364103 as tb1_J364103"
        sql += ",tb1.J364104 as tb1_J364104"
        sql += ",tb1.J364105 as tb1_J364105"
        sql += ",tb1.J364106 as tb1_J364106"
        sql += ",tb1.J364107 as tb1_J364107"
        sql += ",tb1.J364501 as tb1_J364501"
        sql += ",tb1.J364502 as tb1_J364502"
        sql += ",tb1.J364503 as tb1_J364503"
        sql += ",tb1.J364504 as tb1_J364504"
        sql += ",tb1.J364505 as tb1_J364505"
        sql += ",tb1.J364506 as tb1_J364506"
        sql += ",tb1.J364507 as tb1_J364507"
        sql += ",tb1.J400101 as tb1_J400101"
        sql += ",tb1.J400102 as tb1_J400102"
        sql += ",tb1.J400103 as tb1_J400103"
        sql += ",tb1.J400104 as tb1_J400104"
        sql += ",tb1.J400105 as tb1_J400105"
        sql += ",tb1.J400106 as tb1_J400106"
        sql += ",tb1.J400107 as tb1_J400107"
        sql += ",tb1.J400201 as tb1_J400201"
        sql += ",tb1.J400202 as tb1_J400202"
        sql += ",tb1.J400203 as tb1_J400203"
        sql += ",tb1.J400204 as tb1_J400204"
        sql += ",tb1.J400205 as tb1_J400205"
        sql += ",tb1.J400206 as tb1_J400206"
        sql += ",tb1.J400207 as tb1_J400207"
        sql += ",tb1.J400301 as tb1_J400301"
        sql += ",tb1.J400302 as tb1_J400302"
        sql += ",tb1.J400303 as tb1_J400303"
        sql += ",tb1.J400304 as tb1_J400304"
        sql += ",tb1.J400305 as tb1_J400305"
        sql += ",tb1.J400306 as tb1_J400306"
        sql += ",tb1.J400307 as tb1_J400307"
        sql += ",tb1.J400401 as tb1_J400401"
        sql += ",tb1.J400402 as tb1_J400402"
        sql += ",tb1.J400403 as tb1_J400403"
        sql += ",tb1.J400404 as tb1_J400404"
        sql += ",tb1.J400405 as tb1_J400405"
        sql += ",tb1.J400406 as tb1_J400406"
        sql += ",tb1.J400407 as tb1_J400407"
        sql += ",tb1.J404001 as tb1_J404001"
        sql += ",tb1.J404002 as tb1_J404002"
        sql += ",tb1.J404003 as tb1_J404003"
        sql += ",tb1.J404004 as tb1_J404004"
        sql += ",tb1.J404005 as tb1_J404005"
        sql += ",tb1.J404006 as tb1_J404006"
        sql += ",tb1.J404007 as tb1_J404007"
        sql += ",tb1.J404101 as tb1_J404101"
        sql += ",tb1.J404102 as tb1_J404102"
        sql += ",tb1.J404103 as tb1_J404103"
        sql += ",tb1.J404104 as tb1_J404104"
        sql += ",tb1.J404105 as tb1_J404105"
        sql += ",tb1.J404106 as tb1_J404106"
        sql += ",tb1.J404107 as tb1_J404107"
        sql += ",tb1.J404401 as tb1_J404401"
        sql += ",tb1.J404402 as tb1_J404402"
        sql += ",tb1.J404403 as tb1_J404403"
        sql += ",tb1.J404404 as tb1_J404404"
        sql += ",tb1.J404405 as tb1_J404405"
        sql += ",tb1.J404406 as tb1_J404406"
        sql += ",tb1.J404407 as tb1_J404407"
        sql += ",tb1.J404501 as tb1_J404501"
        sql += ",tb1.J404502 as tb1_J404502"
        sql += ",tb1.J404503 as tb1_J404503"
        sql += ",tb1.J404504 as tb1_J404504"
        sql += ",tb1.J404505 as tb1_J404505"
        sql += ",tb1.J404506 as tb1_J404506"
        sql += ",tb1.J404507 as tb1_J404507"
        sql += ",tb1.J434101 as tb1_J434101"
        sql += ",tb1.J434102 as tb1_J434102"
        sql += ",tb1.J434103 as tb1_J434103"
        sql += ",tb1.J434104 as tb1_J434104"
        sql += ",tb1.J434105 as tb1_J434105"
        sql += ",tb1.J434106 as tb1_J434106"
        sql += ",tb1.J434107 as tb1_J434107"
        sql += ",tb1.J434501 as tb1_J434501"
        sql += ",tb1.J434502 as tb1_J434502"
        sql += ",tb1.J434503 as tb1_J434503"
        sql += ",tb1.J434504 as tb1_J434504"
        sql += ",tb1.J434505 as tb1_J434505"
        sql += ",tb1.J434506 as tb1_J434506"
        sql += ",tb1.J434507 as tb1_J434507"
        sql += ",tb1.J464101 as tb1_J464101"
        sql += ",tb1.J464102 as tb1_J464102"
        sql += ",tb1.J464103 as tb1_J464103"
        sql += ",tb1.J464104 as tb1_J464104"
        sql += ",tb1.J464105 as tb1_J464105"
        sql += ",tb1.J464106 as tb1_J464106"
        sql += ",tb1.J464107 as tb1_J464107"
        sql += ",tb1.J464501 as tb1_J464501"
        sql += ",tb1.J464502 as tb1_J464502"
        sql += ",tb1.J464503 as tb1_J464503"
        sql += ",tb1.J464504 as tb1_J464504"
        sql += ",tb1.J464505 as tb1_J464505"
        sql += ",tb1.J464506 as tb1_J464506"
        sql += ",tb1.J464507 as tb1_J464507"
        sql += " from JISY07012 as tb1"

        ' FiscalYear is compared as a quoted string literal, while TCD and the HCD values below
        ' are inlined unquoted as numbers. Changing the type of either side means changing the
        ' quoting here.
        sql += "  where tb1.NENDO =  " & "'" & FiscalYear & "'"
        ' The prefecture filter applies in both scopes, so even the gikbn1 = 1 branch never
        ' reaches rows of another prefecture.
        sql += "  and  tb1.TCD =  " & PrefectureNumber.ToString
        sql += "  and  ((tb1.HCD =  " & InsurerNumber.ToString
        ' gikbn1 is inlined as a literal on both sides of the OR, so the database itself picks the
        ' branch. For example, with gikbn1 = 0 this becomes "0 = 0", which keeps the
        ' single-insurer test, while the other branch becomes "0= 1" and is always false.
        sql += "  and   " & gikbn1.ToString & " = 0)"

        sql += " or "
        ' The correlated subquery looks up SEL in 保険者マスタ for the row's own TCD and HCD. A row with
        ' no master entry yields NULL there, which is not equal to 1, so that row is excluded. The
        ' closing "))" ends both the subquery group and the outer OR group opened two clauses
        ' earlier.
        sql += "( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1))"
        ' BETWEEN is inclusive, so HCD values 300 and 887 themselves are included. An
        ' InsurerNumber outside this range selects nothing even when gikbn1 is 0.
        sql += "  and  tb1.HCD between 300 and 887"
        ' 03 is a numeric literal, so this matches DIV = 3.
        sql += "  and  tb1.DIV = 03 "

        Try
            ' The reader stays open for the whole loop below, because each UPDATE is issued
            ' between Read calls rather than after the rows have been collected.
            dr2 = _database.ExecuteSql2(sql)

            ' With no matching rows the loop is skipped entirely and the function still reports
            ' True.
            If dr2.HasRows Then

                While dr2.Read

                    ' A new statement is built for each row. Nothing is carried between iterations
                    ' except the reader position.
                    Dim sqlUp As String = "UPDATE JISY07012 SET "

                    ' NENDO, TCD, HCD and DIV are written back with the values just read from the
                    ' same row, so these key columns keep their values. In effect only CHKKEY and
                    ' the J columns are rewritten.
                    sqlUp += " NENDO =  " & "'" & dr2("tb1_NENDO") & "'"
                    sqlUp += ",TCD =  " & dr2("tb1_TCD")
                    sqlUp += ",HCD =  " & dr2("tb1_HCD")
                    sqlUp += ",DIV =  " & dr2("tb1_DIV")
                    ' Single quotes inside CHKKEY are doubled so they cannot end the SQL literal
                    ' early. For example, a value A'B is written as 'A''B'.
                    sqlUp += ",CHKKEY =  " & "'" & dr2("tb1_CHKKEY").ToString.Replace("'", "''") & "'"

                    '1月はクリア
                    sqlUp += ",J300101 =  ''"
                    ' The columns in this part of the statement form groups of seven suffixes (01
                    ' to 07) under each four-digit prefix, and every column in a group gets the
                    ' same treatment.
                    sqlUp += ",J300102 =  ''"
                    sqlUp += ",J300103 =  ''"
                    sqlUp += ",J300104 =  ''"
                    sqlUp += ",J300105 =  ''"
                    sqlUp += ",J300106 =  ''"
                    sqlUp += ",J300107 =  ''"
                    sqlUp += ",J300201 =  ''"
                    sqlUp += ",J300202 =  ''"
                    sqlUp += ",J300203 =  ''"
                    sqlUp += ",J300204 =  ''"
                    sqlUp += ",J300205 =  ''"
                    sqlUp += ",J300206 =  ''"
                    sqlUp += ",J300207 =  ''"
                    sqlUp += ",J300301 =  ''"
                    sqlUp += ",J300302 =  ''"
                    sqlUp += ",J300303 =  ''"
                    sqlUp += ",J300304 =  ''"
                    sqlUp += ",J300305 =  ''"
                    sqlUp += ",J300306 =  ''"
                    sqlUp += ",J300307 =  ''"
                    sqlUp += ",J300401 =  ''"
                    sqlUp += ",J300402 =  ''"
                    sqlUp += ",J300403 =  ''"
                    sqlUp += ",J300404 =  ''"
                    sqlUp += ",J300405 =  ''"
                    sqlUp += ",J300406 =  ''"
                    sqlUp += ",J300407 =  ''"
                    ' The J3040xx group is cleared to an empty string, like the J3001 to J3004
                    ' groups, rather than to 0.
                    sqlUp += ",J304001 =  ''"
                    sqlUp += ",J304002 =  ''"
                    sqlUp += ",J304003 =  ''"
                    sqlUp += ",J304004 =  ''"
                    sqlUp += ",J304005 =  ''"
                    sqlUp += ",J304006 =  ''"
                    sqlUp += ",J304007 =  ''"
                    ' From here the J3041, J3044, J3045, J3341, J3345, J3641 and J3645 groups are
                    ' set to 0. Concatenating the integer 0 puts the text "0" into the statement,
                    ' so these columns are assigned a number instead of an empty string.
                    sqlUp += ",J304101 =  " & 0
                    sqlUp += ",J304102 =  " & 0
                    sqlUp += ",J304103 =  " & 0
                    sqlUp += ",J304104 =  " & 0
                    sqlUp += ",J304105 =  " & 0
                    sqlUp += ",J304106 =  " & 0
                    sqlUp += ",J304107 =  " & 0
                    sqlUp += ",J304401 =  " & 0
                    sqlUp += ",J304402 =  " & 0
                    sqlUp += ",J304403 =  " & 0
                    sqlUp += ",J304404 =  " & 0
                    sqlUp += ",J304405 =  " & 0
                    sqlUp += ",J304406 =  " & 0
                    sqlUp += ",J304407 =  " & 0
                    sqlUp += ",J304501 =  " & 0
                    sqlUp += ",J304502 =  " & 0
                    sqlUp += ",J304503 =  " & 0
                    sqlUp += ",J304504 =  " & 0
                    sqlUp += ",J304505 =  " & 0
                    sqlUp += ",J304506 =  " & 0
                    sqlUp += ",J304507 =  " & 0
                    sqlUp += ",J334101 =  " & 0
                    sqlUp += ",J334102 =  " & 0
                    sqlUp += ",J334103 =  " & 0
                    sqlUp += ",J334104 =  " & 0
                    sqlUp += ",J334105 =  " & 0
                    sqlUp += ",J334106 =  " & 0
                    sqlUp += ",J334107 =  " & 0
                    sqlUp += ",J334501 =  " & 0
                    sqlUp += ",J334502 =  " & 0
                    sqlUp += ",J334503 =  " & 0
                    sqlUp += ",J334504 =  " & 0
                    sqlUp += ",J334505 =  " & 0
                    sqlUp += ",J334506 =  " & 0
                    sqlUp += ",J334507 =  " & 0
                    sqlUp += ",J364101 =  " & 0
                    sqlUp += ",J364102 =  " & 0
                    sqlUp += ",J364103 =  " & 0
                    sqlUp += ",J364104 =  " & 0
                    sqlUp += ",J364105 =  " & 0
                    sqlUp += ",J364106 =  " & 0
                    sqlUp += ",J364107 =  " & 0
                    sqlUp += ",J364501 =  " & 0
                    sqlUp += ",J364502 =  " & 0
                    sqlUp += ",J364503 =  " & 0
                    sqlUp += ",J364504 =  " & 0
                    sqlUp += ",J364505 =  " & 0
                    sqlUp += ",J364506 =  " & 0
                    sqlUp += ",J364507 =  " & 0
                    ' The J400 series repeats the J300 layout exactly. Groups 4001 to 4004 and
                    ' 4040 get '', and the remaining groups get 0, so any change to one series is
                    ' normally mirrored in the other.
                    sqlUp += ",J400101 =  ''"
                    sqlUp += ",J400102 =  ''"
                    sqlUp += ",J400103 =  ''"
                    sqlUp += ",J400104 =  ''"
                    sqlUp += ",J400105 =  ''"
                    sqlUp += ",J400106 =  ''"
                    sqlUp += ",J400107 =  ''"
                    sqlUp += ",J400201 =  ''"
                    sqlUp += ",J400202 =  ''"
                    sqlUp += ",J400203 =  ''"
                    sqlUp += ",J400204 =  ''"
                    sqlUp += ",J400205 =  ''"
                    sqlUp += ",J400206 =  ''"
                    sqlUp += ",J400207 =  ''"
                    sqlUp += ",J400301 =  ''"
                    sqlUp += ",J400302 =  ''"
                    sqlUp += ",J400303 =  ''"
                    sqlUp += ",J400304 =  ''"
                    sqlUp += ",J400305 =  ''"
                    sqlUp += ",J400306 =  ''"
                    sqlUp += ",J400307 =  ''"
                    sqlUp += ",J400401 =  ''"
                    sqlUp += ",J400402 =  ''"
                    sqlUp += ",J400403 =  ''"
                    sqlUp += ",J400404 =  ''"
                    sqlUp += ",J400405 =  ''"
                    sqlUp += ",J400406 =  ''"
                    sqlUp += ",J400407 =  ''"
                    sqlUp += ",J404001 =  ''"
                    sqlUp += ",J404002 =  ''"
                    sqlUp += ",J404003 =  ''"
                    sqlUp += ",J404004 =  ''"
                    sqlUp += ",J404005 =  ''"
                    sqlUp += ",J404006 =  ''"
                    sqlUp += ",J404007 =  ''"
                    ' Same numeric reset as the J3041 group above, applied to the matching J4041
                    ' columns.
                    sqlUp += ",J404101 =  " & 0
                    sqlUp += ",J404102 =  " & 0
                    sqlUp += ",J404103 =  " & 0
                    sqlUp += ",J404104 =  " & 0
                    sqlUp += ",J404105 =  " & 0
                    sqlUp += ",J404106 =  " & 0
                    sqlUp += ",J404107 =  " & 0
                    sqlUp += ",J404401 =  " & 0
                    sqlUp += ",J404402 =  " & 0
                    sqlUp += ",J404403 =  " & 0
                    sqlUp += ",J404404 =  " & 0
                    sqlUp += ",J404405 =  " & 0
                    sqlUp += ",J404406 =  " & 0
                    sqlUp += ",J404407 =  " & 0
                    sqlUp += ",J404501 =  " & 0
                    sqlUp += ",J404502 =  " & 0
                    sqlUp += ",J404503 =  " & 0
                    sqlUp += ",J404504 =  " & 0
                    sqlUp += ",J404505 =  " & 0
                    sqlUp += ",J404506 =  " & 0
                    sqlUp += ",J404507 =  " & 0
                    sqlUp += ",J434101 =  " & 0
                    sqlUp += ",J434102 =  " & 0
                    sqlUp += ",J434103 =  " & 0
                    sqlUp += ",J434104 =  " & 0
                    sqlUp += ",J434105 =  " & 0
                    sqlUp += ",J434106 =  " & 0
                    sqlUp += ",J434107 =  " & 0
                    sqlUp += ",J434501 =  " & 0
                    sqlUp += ",J434502 =  " & 0
                    sqlUp += ",J434503 =  " & 0
                    sqlUp += ",J434504 =  " & 0
                    sqlUp += ",J434505 =  " & 0
                    sqlUp += ",J434506 =  " & 0
                    sqlUp += ",J434507 =  " & 0
                    ' The last numeric groups, J4641 and J4645, are set to 0. The final assignment
                    ' has no trailing comma because the WHERE clause follows directly.
                    sqlUp += ",J464101 =  " & 0
                    sqlUp += ",J464102 =  " & 0
                    sqlUp += ",J464103 =  " & 0
                    sqlUp += ",J464104 =  " & 0
                    sqlUp += ",J464105 =  " & 0
                    sqlUp += ",J464106 =  " & 0
                    sqlUp += ",J464107 =  " & 0
                    sqlUp += ",J464501 =  " & 0
                    sqlUp += ",J464502 =  " & 0
                    sqlUp += ",J464503 =  " & 0
                    sqlUp += ",J464504 =  " & 0
                    sqlUp += ",J464505 =  " & 0
                    sqlUp += ",J464506 =  " & 0
                    sqlUp += ",J464507 =  " & 0

                    ' Each UPDATE targets exactly the row just read, by PKSEQ, so one SELECT row
                    ' produces one UPDATE.
                    sqlUp += " where PKSEQ = " & dr2("tb1_PKSEQ") & ";"

                    ' Statements run one at a time in reading order. If one throws, the rows
                    ' already processed have had their UPDATEs sent, and the loop stops at the
                    ' failing row.
                    _database.ExecuteSql(sqlUp)

                End While

            End If

            ' Set only after every selected row has been handled, including the case where nothing
            ' was selected.
            J060111更CL2 = True

        Catch ex As Exception
            ' The function name is prefixed to the message and the original exception is kept as
            ' the inner exception, so the failing SQL call can still be traced.
            Throw New Exception("J060111更CL2 " & ex.Message, ex)
        Finally
            ' Runs whether the loop finished or threw, releasing the reader that the UPDATEs were
            ' interleaved with.
            If dr2 IsNot Nothing Then
                dr2.Dispose()
            End If
        End Try

    End Function
#End Region

End Class
