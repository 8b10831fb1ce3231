' Resets a block of J-columns in JISY07012 rows to blank text or zero, for rows chosen by fiscal
' year, prefecture, insurer range and division. J060122更CL2 first builds one SELECT whose filter
' depends on gikbn1 and on the class members FiscalYear, PrefectureNumber and InsurerNumber. It
' then walks the reader and issues one UPDATE per row, keyed by PKSEQ. Each UPDATE writes the
' row's own NENDO, TCD, HCD, DIV and CHKKEY back and clears every J-column, setting text groups to
' '' and numeric groups to 0. The method owns the reader and disposes it in Finally, and any
' failure is rethrown with the method name prefixed.
Option Explicit On

Imports System.Data.Odbc
Partial Public Class ClsKousinJ

    ''' <summary>
    ''' gikbn1 picks the insurer scope: 0 limits the work to the single insurer InsurerNumber, and 1
    ''' takes every insurer whose SEL flag in 保険者マスタ is 1. Any other value makes both branches of
    ''' the filter false, so no row matches and the method returns True without changing anything.
    ''' </summary>
    Public Function J060122更CL2(ByVal gikbn1 As Integer) As Boolean
        ' Starts as Nothing so the Finally block can tell whether a reader was ever obtained.
        Dim rs1 As OdbcDataReader = Nothing
        ' Stays False until every matched row has been updated; because the Catch rethrows, a
        ' caller only ever receives True or an exception.
        Dim RET As Boolean = False
        Dim upSQL As String

        Dim strSQL As String

        ' The select list covers PKSEQ, the key columns and 168 J-columns, seven per group with
        ' suffixes 01 to 07; the J-groups listed here are the same ones cleared in the UPDATE
        ' below.
        strSQL = "select "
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
        strSQL += ",tb1.J334101 as tb1_J334101"
        strSQL += ",tb1.J334102 as tb1_J334102"
        strSQL += ",tb1.J334103 as tb1_J334103"
        strSQL += ",tb1.J334104 as tb1_J334104"
        strSQL += ",tb1.J334105 as tb1_J334105"
        strSQL += ",tb1.J334106 as tb1_J334106"
        strSQL += ",tb1.J334107 as tb1_J334107"
        strSQL += ",tb1.J334501 as tb1_J334501"
        strSQL += ",tb1.J334502 as tb1_J334502"
        strSQL += ",tb1.J334503 as tb1_J334503"
        strSQL += ",tb1.J334504 as tb1_J334504"
        strSQL += ",tb1.J334505 as tb1_J334505"
        strSQL += ",tb1.J334506 as tb1_J334506"
        strSQL += ",tb1.J334507 as tb1_J334507"
        strSQL += ",tb1.J364101 as tb1_J364101"
        strSQL += ",tb1.J364102 as tb1_J364102"
        strSQL += ",tb1.J364103 as tb1_J364103"
        strSQL += ",tb1.J364104 as tb1_J364104"
        strSQL += ",tb1.J364105 as tb1_J364105"
        strSQL += ",tb1.J364106 as tb1_J364106"
        strSQL += ",tb1.J364107 as tb1_J364107"
        strSQL += ",tb1.J364501 as tb1_J364501"
        strSQL += ",tb1.J364502 as tb1_J364502"
        strSQL += ",tb1.J364503 as tb1_J364503"
        strSQL += ",tb1.J364504 as tb1_J364504"
        strSQL += ",tb1.J364505 as tb1_J364505"
        strSQL += ",tb1.J364506 as tb1_J364506"
        strSQL += ",tb1.J364507 as tb1_J364507"
        strSQL += ",tb1.J400101 as tb1_J400101"
        strSQL += ",tb1.J400102 as tb1_J400102"
        strSQL += ",tb1.J400103 as tb1_J400103"
        strSQL += ",tb1.J400104 as tb1_J400104"
        strSQL += ",tb1.J400105 as tb1_J400105"
        strSQL += ",tb1.J400106 as tb1_J400106"
        strSQL += ",tb1.J400107 as tb1_J400107"
        strSQL += ",tb1.J400201 as tb1_J400201"
        strSQL += ",tb1.J400202 as tb1_J400202"
        strSQL += ",tb1.J400203 as tb1_J400203"
        strSQL += ",tb1.J400204 as tb1_J400204"
        strSQL += ",tb1.J400205 as tb1_J400205"
        strSQL += ",tb1.J400206 as tb1_J400206"
        strSQL += ",tb1.J400207 as tb1_J400207"
        strSQL += ",tb1.J400301 as tb1_J400301"
        strSQL += ",tb1.J400302 as tb1_J400302"
        strSQL += ",tb1.J400303 as tb1_J400303"
        strSQL += ",tb1.J400304 as tb1_J400304"
        strSQL += ",tb1.J400305 as tb1_J400305"
        strSQL += ",tb1.J400306 as tb1_J400306"
        strSQL += ",tb1.J400307 as tb1_J400307"
        strSQL += ",tb1.J400401 as tb1_J400401"
        strSQL += ",tb1.J400402 as tb1_J400402"
        strSQL += ",tb1.J400403 as tb1_J400403"
        strSQL += ",tb1.J400404 as tb1_J400404"
        strSQL += ",tb1.J400405 as tb1_J400405"
        strSQL += ",tb1.J400406 as tb1_J400406"
        strSQL += ",tb1.J400407 as tb1_J400407"
        strSQL += ",tb1.J404001 as tb1_J404001"
        strSQL += ",tb1.J404002 as tb1_J404002"
        strSQL += ",tb1.J404003 as tb1_J404003"
        strSQL += ",tb1.J404004 as tb1_J404004"
        strSQL += ",tb1.J404005 as tb1_J404005"
        strSQL += ",tb1.J404006 as tb1_J404006"
        strSQL += ",tb1.J404007 as tb1_J404007"
        strSQL += ",tb1.J404101 as tb1_J404101"
        strSQL += ",tb1.J404102 as tb1_J404102"
        strSQL += ",tb1.J404103 as tb1_J404103"
        strSQL += ",tb1.J404104 as tb1_J404104"
        strSQL += ",tb1.J404105 as tb1_J404105"
        strSQL += ",tb1.J404106 as tb1_J404106"
        strSQL += ",tb1.J404107 as tb1_J404107"
        strSQL += ",tb1.J404401 as tb1_J404401"
        strSQL += ",tb1.J404402 as tb1_J404402"
        strSQL += ",tb1.J404403 as tb1_J404403"
        strSQL += ",tb1.J404404 as tb1_J404404"
        strSQL += ",tb1.J404405 as tb1_J404405"
        strSQL += ",tb1.J404406 as tb1_J404406"
        strSQL += ",tb1.J404407 as tb1_J404407"
        strSQL += ",tb1.J404501 as tb1_J404501"
        strSQL += ",tb1.J404502 as tb1_J404502"
        strSQL += ",tb1.J404503 as tb1_J404503"
        strSQL += ",tb1.J404504 as tb1_J404504"
        strSQL += ",tb1.J404505 as tb1_J404505"
        strSQL += ",tb1.J404506 as tb1_J404506"
        strSQL += ",tb1.J404507 as tb1_J404507"
        strSQL += ",tb1.J434101 as tb1_J434101"
        strSQL += ",tb1.J434102 as tb1_J434102"
        strSQL += ",tb1.J434103 as tb1_J434103"
        strSQL += ",tb1.J434104 as tb1_J434104"
        strSQL += ",tb1.J434105 as tb1_J434105"
        strSQL += ",tb1.J434106 as tb1_J434106"
        strSQL += ",tb1.J434107 as tb1_J434107"
        strSQL += ",tb1.J434501 as tb1_J434501"
        strSQL += ",tb1.J434502 as tb1_J434502"
        strSQL += ",tb1.J434503 as tb1_J434503"
        strSQL += ",tb1.J434504 as tb1_J434504"
        strSQL += ",tb1.J434505 as tb1_J434505"
        strSQL += ",tb1.J434506 as tb1_J434506"
        strSQL += ",tb1.J434507 as tb1_J434507"
        strSQL += ",tb1.J464101 as tb1_J464101"
        strSQL += ",tb1.J464102 as tb1_J464102"
        strSQL += ",tb1.J464103 as tb1_J464103"
        strSQL += ",tb1.J464104 as tb1_J464104"
        strSQL += ",tb1.J464105 as tb1_J464105"
        strSQL += ",tb1.J464106 as tb1_J464106"
        strSQL += ",tb1.J464107 as tb1_J464107"
        strSQL += ",tb1.J464501 as tb1_J464501"
        strSQL += ",tb1.J464502 as tb1_J464502"
        strSQL += ",tb1.J464503 as tb1_J464503"
        strSQL += ",tb1.J464504 as tb1_J464504"
        strSQL += ",tb1.J464505 as tb1_J464505"
        strSQL += ",tb1.J464506 as tb1_J464506"
        strSQL += ",tb1.J464507 as tb1_J464507"

        ' The tb1 alias is also used by the correlated subquery in the filter, which looks up
        ' 保険者マスタ by tb1.TCD and tb1.HCD for each candidate row.
        strSQL += " from JISY07012 as tb1"

        ' FiscalYear is wrapped in single quotes, so NENDO is compared as text; PrefectureNumber
        ' on the next line is inserted as bare digits from ToString, so TCD is compared as a
        ' number.
        strSQL += "  where tb1.NENDO =  '" & FiscalYear & "' "
        strSQL += " and  tb1.TCD =  " & PrefectureNumber.ToString
        ' gikbn1 is pasted in as a literal and compared with 0 or 1 inside the SQL, turning it
        ' into a switch: with gikbn1 = 0 this branch becomes "(tb1.HCD = <InsurerNumber> and 0 =
        ' 0)", which reduces to the HCD match, while the second branch becomes "... and 0= 1" and
        ' is always false.
        strSQL += "  and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0)"
        ' With gikbn1 = 1 the first branch is false, and a row qualifies only when the 保険者マスタ row
        ' for the same TCD and HCD has SEL = 1; if that lookup finds no row, the comparison yields
        ' NULL and the row is not selected.
        strSQL += " or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1 " & " and   " & gikbn1.ToString & "= 1))"
        ' BETWEEN is inclusive, so HCD values of 300 and 887 both qualify; the range also applies
        ' when gikbn1 = 0, so an InsurerNumber outside 300 to 887 matches nothing.
        strSQL += "  and  tb1.HCD between 300 and 887 "

        ' Only division 08 rows are touched; together with the TCD and HCD conditions, this
        ' guarantees that TCD, HCD and DIV are non-null in every returned row, which the UPDATE
        ' depends on when it pastes them in unquoted.
        strSQL += " and  tb1.DIV = 08 "

        Try

            ' ExecuteSql2 hands back an open reader; if it throws, rs1 stays Nothing and the
            ' Finally block skips disposal.
            rs1 = _database.ExecuteSql2(strSQL)
            ' With no matching rows, no UPDATE is sent and the method still returns True.
            If rs1.HasRows Then
                ' Each UPDATE writes fixed values plus the row's own key values, so the order in
                ' which the reader returns rows does not change the end result.
                While rs1.Read()

                    ' One UPDATE is built and sent per row while the reader is still positioned on
                    ' it; this method does no rollback, so if a later row fails, the rows already
                    ' updated stay updated as far as this code is concerned.
                    upSQL = "UPDATE JISY07012 SET "
                    ' Appending "" turns a DBNull into an empty string, and Replace then doubles
                    ' every single quote, so a value such as O'X is sent as 'O''X' and still forms
                    ' one SQL literal.
                    upSQL += " NENDO =  '" & Replace(rs1("tb1_NENDO") & "", "'", "''") & "'"
                    ' TCD, HCD and DIV receive the same values just read, so these assignments
                    ' leave the key columns as they were; they are concatenated without quotes
                    ' because the SELECT filter ensured they are present.
                    upSQL += ",TCD =  " & rs1("tb1_TCD")
                    upSQL += ",HCD =  " & rs1("tb1_HCD")
                    upSQL += ",DIV =  " & rs1("tb1_DIV")
                    ' CHKKEY gets the same null-to-empty and quote-doubling treatment as NENDO and
                    ' is likewise written back unchanged.
                    upSQL += ",CHKKEY =  '" & Replace(rs1("tb1_CHKKEY") & "", "'", "''") & "'"
                    ' The text groups J3001 to J3004 and J3040, seven columns each and 35 in all,
                    ' are set to empty strings.
                    upSQL += ",J300101 =  ''"
                    upSQL += ",J300102 =  ''"
                    upSQL += ",J300103 =  ''"
                    upSQL += ",J300104 =  ''"
                    upSQL += ",J300105 =  ''"
                    upSQL += ",J300106 =  ''"
                    upSQL += ",J300107 =  ''"
                    upSQL += ",J300201 =  ''"
                    upSQL += ",J300202 =  ''"
                    upSQL += ",J300203 =  ''"
                    upSQL += ",J300204 =  ''"
                    upSQL += ",J300205 =  ''"
                    upSQL += ",J300206 =  ''"
                    upSQL += ",J300207 =  ''"
                    upSQL += ",J300301 =  ''"
                    upSQL += ",J300302 =  ''"
                    upSQL += ",J300303 =  ''"
                    upSQL += ",J300304 =  ''"
                    upSQL += ",J300305 =  ''"
                    upSQL += ",J300306 =  ''"
                    upSQL += ",J300307 =  ''"
                    upSQL += ",J300401 =  ''"
                    upSQL += ",J300402 =  ''"
                    upSQL += ",J300403 =  ''"
                    upSQL += ",J300404 =  ''"
                    upSQL += ",J300405 =  ''"
                    upSQL += ",J300406 =  ''"
                    upSQL += ",J300407 =  ''"
                    upSQL += ",J304001 =  ''"
                    upSQL += ",J304002 =  ''"
                    upSQL += ",J304003 =  ''"
                    upSQL += ",J304004 =  ''"
                    upSQL += ",J304005 =  ''"
                    upSQL += ",J304006 =  ''"
                    upSQL += ",J304007 =  ''"
                    ' From here the numeric groups J3041, J3044, J3045, J3341, J3345, J3641 and
                    ' J3645 are set to 0, which is 49 columns; "& 0" just appends the digit 0 to
                    ' the SQL text.
                    upSQL += ",J304101 =  " & 0
                    upSQL += ",J304102 =  " & 0
                    upSQL += ",J304103 =  " & 0
                    upSQL += ",J304104 =  " & 0
                    upSQL += ",J304105 =  " & 0
                    upSQL += ",J304106 =  " & 0
                    upSQL += ",J304107 =  " & 0
                    upSQL += ",J304401 =  " & 0
                    upSQL += ",J304402 =  " & 0
                    upSQL += ",J304403 =  " & 0
                    upSQL += ",J304404 =  " & 0
                    upSQL += ",J304405 =  " & 0
                    upSQL += ",J304406 =  " & 0
                    upSQL += ",J304407 =  " & 0
                    upSQL += ",J304501 =  " & 0
                    upSQL += ",J304502 =  " & 0
                    upSQL += ",J304503 =  " & 0
                    upSQL += ",J304504 =  " & 0
                    upSQL += ",J304505 =  " & 0
                    upSQL += ",J304506 =  " & 0
                    upSQL += ",J304507 =  " & 0
                    upSQL += ",J334101 =  " & 0
                    upSQL += ",J334102 =  " & 0
                    upSQL += ",J334103 =  " & 0
                    upSQL += ",J334104 =  " & 0
                    upSQL += ",J334105 =  " & 0
                    upSQL += ",J334106 =  " & 0
                    upSQL += ",J334107 =  " & 0
                    upSQL += ",J334501 =  " & 0
                    upSQL += ",J334502 =  " & 0
                    upSQL += ",J334503 =  " & 0
                    upSQL += ",J334504 =  " & 0
                    upSQL += ",J334505 =  " & 0
                    upSQL += ",J334506 =  " & 0
                    upSQL += ",J334507 =  " & 0
                    upSQL += ",J364101 =  " & 0
                    upSQL += ",J364102 =  " & 0
                    upSQL += ",J364103 =  " & 0
                    upSQL += ",J364104 =  " & 0
                    upSQL += ",J364105 =  " & 0
                    upSQL += ",J364106 =  " & 0
                    upSQL += ",J364107 =  " & 0
                    upSQL += ",J364501 =  " & 0
                    upSQL += ",J364502 =  " & 0
                    upSQL += ",J364503 =  " & 0
                    upSQL += ",J364504 =  " & 0
                    upSQL += ",J364505 =  " & 0
                    upSQL += ",J364506 =  " & 0
                    upSQL += ",J364507 =  " & 0
                    ' The J4 side repeats the same layout: J4001 to J4004 and J4040 become empty
                    ' strings, another 35 columns.
                    upSQL += ",J400101 =  ''"
                    upSQL += ",J400102 =  ''"
                    upSQL += ",J400103 =  ''"
                    upSQL += ",J400104 =  ''"
                    upSQL += ",J400105 =  ''"
                    upSQL += ",J400106 =  ''"
                    upSQL += ",J400107 =  ''"
                    upSQL += ",J400201 =  ''"
                    upSQL += ",J400202 =  ''"
                    upSQL += ",J400203 =  ''"
                    upSQL += ",J400204 =  ''"
                    upSQL += ",J400205 =  ''"
                    upSQL += ",J400206 =  ''"
                    upSQL += ",J400207 =  ''"
                    upSQL += ",J400301 =  ''"
                    upSQL += ",J400302 =  ''"
                    upSQL += ",J400303 =  ''"
                    upSQL += ",J400304 =  ''"
                    upSQL += ",J400305 =  ''"
                    upSQL += ",J400306 =  ''"
                    upSQL += ",J400307 =  ''"
                    upSQL += ",J400401 =  ''"
                    upSQL += ",J400402 =  ''"
                    upSQL += ",J400403 =  ''"
                    upSQL += ",J400404 =  ''"
                    upSQL += ",J400405 =  ''"
                    upSQL += ",J400406 =  ''"
                    upSQL += ",J400407 =  ''"
                    upSQL += ",J404001 =  ''"
                    upSQL += ",J404002 =  ''"
                    upSQL += ",J404003 =  ''"
                    upSQL += ",J404004 =  ''"
                    upSQL += ",J404005 =  ''"
                    upSQL += ",J404006 =  ''"
                    upSQL += ",J404007 =  ''"
                    ' J4041, J4044, J4045, J4341, J4345, J4641 and J4645 are zeroed, another 49
                    ' columns, so each row has 35 + 49 + 35 + 49 = 168 columns cleared, exactly
                    ' the J-columns selected above.
                    upSQL += ",J404101 =  " & 0
                    upSQL += ",J404102 =  " & 0
                    upSQL += ",J404103 =  " & 0
                    upSQL += ",J404104 =  " & 0
                    upSQL += ",J404105 =  " & 0
                    upSQL += ",J404106 =  " & 0
                    upSQL += ",J404107 =  " & 0
                    upSQL += ",J404401 =  " & 0
                    upSQL += ",J404402 =  " & 0
                    upSQL += ",J404403 =  " & 0
                    upSQL += ",J404404 =  " & 0
                    upSQL += ",J404405 =  " & 0
                    upSQL += ",J404406 =  " & 0
                    upSQL += ",J404407 =  " & 0
                    upSQL += ",J404501 =  " & 0
                    upSQL += ",J404502 =  " & 0
                    upSQL += ",J404503 =  " & 0
                    upSQL += ",J404504 =  " & 0
                    upSQL += ",J404505 =  " & 0
                    upSQL += ",J404506 =  " & 0
                    upSQL += ",J404507 =  " & 0
                    upSQL += ",J434101 =  " & 0
                    upSQL += ",J434102 =  " & 0
                    upSQL += ",J434103 =  " & 0
                    upSQL += ",J434104 =  " & 0
                    upSQL += ",J434105 =  " & 0
                    upSQL += ",J434106 =  " & 0
                    upSQL += ",J434107 =  " & 0
                    upSQL += ",J434501 =  " & 0
                    upSQL += ",J434502 =  " & 0
                    upSQL += ",J434503 =  " & 0
                    upSQL += ",J434504 =  " & 0
                    upSQL += ",J434505 =  " & 0
                    upSQL += ",J434506 =  " & 0
                    upSQL += ",J434507 =  " & 0
                    upSQL += ",J464101 =  " & 0
                    upSQL += ",J464102 =  " & 0
                    upSQL += ",J464103 =  " & 0
                    upSQL += ",J464104 =  " & 0
                    upSQL += ",J464105 =  " & 0
                    upSQL += ",J464106 =  " & 0
                    upSQL += ",J464107 =  " & 0
                    upSQL += ",J464501 =  " & 0
                    upSQL += ",J464502 =  " & 0
                    upSQL += ",J464503 =  " & 0
                    upSQL += ",J464504 =  " & 0
                    upSQL += ",J464505 =  " & 0
                    upSQL += ",J464506 =  " & 0
                    upSQL += ",J464507 =  " & 0

                    ' PKSEQ picks the row to change, and the trailing semicolon ends the
                    ' statement.
                    upSQL += " where PKSEQ = " & rs1("tb1_PKSEQ") & ";"

                    ' Each statement is sent on its own; an error here leaves the loop, passes to
                    ' the Catch and skips setting RET.
                    _database.ExecuteSql(upSQL)

                End While

            End If

            ' Reached only after the reader is exhausted and every UPDATE has been sent.
            RET = True

        Catch ex As System.Exception
            ' The method name is prefixed to the message so the caller can tell which step failed,
            ' and the original exception is kept as InnerException.
            Throw New System.Exception("J060122更CL2 " & ex.Message, ex)

        Finally
            ' Runs on both success and failure, so the reader is released even when an UPDATE
            ' throws partway through the loop.
            If rs1 IsNot Nothing Then
                rs1.Dispose()
            End If
        End Try

        ' Only reached on success, so the value returned here is always True.
        Return RET

    End Function


End Class
