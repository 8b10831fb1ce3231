Imports System.Data.Odbc

Partial Public Class ClsKousinJ

    ''' <summary>
    ''' Clears one block of statistics in JISY07012 for the fiscal year and prefecture held in the
    ''' public fields, touching only rows with HCD between 300 and 887 and DIV 5. gikbn1 = 0 clears
    ''' the single insurer in InsurerNumber. gikbn1 = 1 clears every insurer whose SEL in 保険者マスタ is
    ''' 1. Any other value matches no rows. The function returns True whenever it returns at all,
    ''' including when no row matched; every failure is rethrown instead.
    ''' </summary>
    Public Function J060121更CL2(ByVal gikbn1 As Integer) As Boolean

        ' The reader is declared outside the Try so the Finally block can reach it. It stays
        ' Nothing if the select throws before a reader comes back, and the Finally checks for
        ' that.
        Dim myExec As OdbcDataReader = Nothing
        ' Holds the return value across the Try so the single Return after Finally can hand it
        ' back. It only becomes True once the update loop has finished.
        Dim result As Boolean = False

        ' The select list is built one column per line: seven key columns first, then 168
        ' statistic columns in twelve-group blocks. Every column is given a tb1_ alias, and the
        ' loop below reads values by those alias names.
        Dim stSQL As String = "select "
        ' PKSEQ identifies the row that each generated UPDATE targets in its where clause. The
        ' alias tb1_PKSEQ must match the name read at the end of the loop.
        stSQL = stSQL & " tb1.PKSEQ as tb1_PKSEQ"
        ' NENDO is read so the UPDATE can write the same fiscal year back into the row.
        stSQL = stSQL & ",tb1.NENDO as tb1_NENDO"
        ' TUKI is not in the where clause, so a matching row is cleared whatever its month value.
        ' Rows for several months of one fiscal year all qualify.
        stSQL = stSQL & ",tb1.TUKI as tb1_TUKI"
        ' TCD is filtered to PrefectureNumber. It also feeds the correlated lookup into 保険者マスタ,
        ' which matches on both TCD and HCD.
        stSQL = stSQL & ",tb1.TCD as tb1_TCD"
        ' HCD is both range-checked (300 to 887) and used in the master lookup. In mode 0 it is
        ' also compared with InsurerNumber.
        stSQL = stSQL & ",tb1.HCD as tb1_HCD"
        ' DIV is compared with the unquoted literal 05, which is a number equal to 5, not the text
        ' "05".
        stSQL = stSQL & ",tb1.DIV as tb1_DIV"
        ' CHKKEY is read so it can be written back into the row. It is the only key column whose
        ' value gets quote escaping in the UPDATE.
        stSQL = stSQL & ",tb1.CHKKEY as tb1_CHKKEY"
        ' The J30 block starts here. Columns come in groups of seven with suffixes 01 to 07, and
        ' the UPDATE lists the same groups in the same order with their reset values.
        stSQL = stSQL & ",tb1.J300101 as tb1_J300101"
        stSQL = stSQL & ",tb1.J300102 as tb1_J300102"
        stSQL = stSQL & ",tb1.J300103 as tb1_J300103"
        stSQL = stSQL & ",tb1.J300104 as tb1_J300104"
        stSQL = stSQL & ",tb1.J300105 as tb1_J300105"
        stSQL = stSQL & ",tb1.J300106 as tb1_J300106"
        stSQL = stSQL & ",tb1.J300107 as tb1_J300107"
        stSQL = stSQL & ",tb1.J300201 as tb1_J300201"
        stSQL = stSQL & ",tb1.J300202 as tb1_J300202"
        stSQL = stSQL & ",tb1.J300203 as tb1_J300203"
        stSQL = stSQL & ",tb1.J300204 as tb1_J300204"
        stSQL = stSQL & ",tb1.J300205 as tb1_J300205"
        stSQL = stSQL & ",tb1.J300206 as tb1_J300206"
        stSQL = stSQL & ",tb1.J300207 as tb1_J300207"
        stSQL = stSQL & ",tb1.J300301 as tb1_J300301"
        stSQL = stSQL & ",tb1.J300302 as tb1_J300302"
        stSQL = stSQL & ",tb1.J300303 as tb1_J300303"
        stSQL = stSQL & ",tb1.J300304 as tb1_J300304"
        stSQL = stSQL & ",tb1.J300305 as tb1_J300305"
        stSQL = stSQL & ",tb1.J300306 as tb1_J300306"
        stSQL = stSQL & ",tb1.J300307 as tb1_J300307"
        stSQL = stSQL & ",tb1.J300401 as tb1_J300401"
        stSQL = stSQL & ",tb1.J300402 as tb1_J300402"
        stSQL = stSQL & ",tb1.J300403 as tb1_J300403"
        stSQL = stSQL & ",tb1.J300404 as tb1_J300404"
        stSQL = stSQL & ",tb1.J300405 as tb1_J300405"
        stSQL = stSQL & ",tb1.J300406 as tb1_J300406"
        stSQL = stSQL & ",tb1.J300407 as tb1_J300407"
        ' J3040 is the last J30 group that the UPDATE clears to text. Every group selected after
        ' it up to J3645 is set to zero instead.
        stSQL = stSQL & ",tb1.J304001 as tb1_J304001"
        stSQL = stSQL & ",tb1.J304002 as tb1_J304002"
        stSQL = stSQL & ",tb1.J304003 as tb1_J304003"
        stSQL = stSQL & ",tb1.J304004 as tb1_J304004"
        stSQL = stSQL & ",tb1.J304005 as tb1_J304005"
        stSQL = stSQL & ",tb1.J304006 as tb1_J304006"
        stSQL = stSQL & ",tb1.J304007 as tb1_J304007"
        ' J3041 is the first zeroed group. The J30 block has twelve groups in all, 84 columns.
        stSQL = stSQL & ",tb1.J304101 as tb1_J304101"
        stSQL = stSQL & ",tb1.J304102 as tb1_J304102"
        stSQL = stSQL & ",tb1.J304103 as tb1_J304103"
        stSQL = stSQL & ",tb1.J304104 as tb1_J304104"
        stSQL = stSQL & ",tb1.J304105 as tb1_J304105"
        stSQL = stSQL & ",tb1.J304106 as tb1_J304106"
        stSQL = stSQL & ",tb1.J304107 as tb1_J304107"
        stSQL = stSQL & ",tb1.J304401 as tb1_J304401"
        stSQL = stSQL & ",tb1.J304402 as tb1_J304402"
        stSQL = stSQL & ",tb1.J304403 as tb1_J304403"
        stSQL = stSQL & ",tb1.J304404 as tb1_J304404"
        stSQL = stSQL & ",tb1.J304405 as tb1_J304405"
        stSQL = stSQL & ",tb1.J304406 as tb1_J304406"
        stSQL = stSQL & ",tb1.J304407 as tb1_J304407"
        stSQL = stSQL & ",tb1.J304501 as tb1_J304501"
        stSQL = stSQL & ",tb1.J304502 as tb1_J304502"
        stSQL = stSQL & ",tb1.J304503 as tb1_J304503"
        stSQL = stSQL & ",tb1.J304504 as tb1_J304504"
        stSQL = stSQL & ",tb1.J304505 as tb1_J304505"
        stSQL = stSQL & ",tb1.J304506 as tb1_J304506"
        stSQL = stSQL & ",tb1.J304507 as tb1_J304507"
        ' The J33 and J36 groups appear only with suffixes 41 and 45, and the UPDATE zeroes them
        ' too.
        stSQL = stSQL & ",tb1.J334101 as tb1_J334101"
        stSQL = stSQL & ",tb1.J334102 as tb1_J334102"
        stSQL = stSQL & ",tb1.J334103 as tb1_J334103"
        stSQL = stSQL & ",tb1.J334104 as tb1_J334104"
        stSQL = stSQL & ",tb1.J334105 as tb1_J334105"
        stSQL = stSQL & ",tb1.J334106 as tb1_J334106"
        stSQL = stSQL & ",tb1.J334107 as tb1_J334107"
        stSQL = stSQL & ",tb1.J334501 as tb1_J334501"
        stSQL = stSQL & ",tb1.J334502 as tb1_J334502"
        stSQL = stSQL & ",tb1.J334503 as tb1_J334503"
        stSQL = stSQL & ",tb1.J334504 as tb1_J334504"
        stSQL = stSQL & ",tb1.J334505 as tb1_J334505"
        stSQL = stSQL & ",tb1.J334506 as tb1_J334506"
        stSQL = stSQL & ",tb1.J334507 as tb1_J334507"
        stSQL = stSQL & ",tb1.J364101 as tb1_J364101"
        stSQL = stSQL & ",tb1.J364102 as tb1_J364102"
        stSQL = stSQL & ",tb1.J364103 as tb1_J364103"
        stSQL = stSQL & ",tb1.J364104 as tb1_J364104"
        stSQL = stSQL & ",tb1.J364105 as tb1_J364105"
        stSQL = stSQL & ",tb1.J364106 as tb1_J364106"
        stSQL = stSQL & ",tb1.J364107 as tb1_J364107"
        stSQL = stSQL & ",tb1.J364501 as tb1_J364501"
        stSQL = stSQL & ",tb1.J364502 as tb1_J364502"
        stSQL = stSQL & ",tb1.J364503 as tb1_J364503"
        stSQL = stSQL & ",tb1.J364504 as tb1_J364504"
        stSQL = stSQL & ",tb1.J364505 as tb1_J364505"
        stSQL = stSQL & ",tb1.J364506 as tb1_J364506"
        stSQL = stSQL & ",tb1.J364507 as tb1_J364507"
        ' The J40 block repeats the J30 layout with 4 in place of 3 in the second digit, again
        ' twelve groups of seven.
        stSQL = stSQL & ",tb1.J400101 as tb1_J400101"
        stSQL = stSQL & ",tb1.J400102 as tb1_J400102"
        stSQL = stSQL & ",tb1.J400103 as tb1_J400103"
        stSQL = stSQL & ",tb1.J400104 as tb1_J400104"
        stSQL = stSQL & ",tb1.J400105 as tb1_J400105"
        stSQL = stSQL & ",tb1.J400106 as tb1_J400106"
        stSQL = stSQL & ",tb1.J400107 as tb1_J400107"
        stSQL = stSQL & ",tb1.J400201 as tb1_J400201"
        stSQL = stSQL & ",tb1.J400202 as tb1_J400202"
        stSQL = stSQL & ",tb1.J400203 as tb1_J400203"
        stSQL = stSQL & ",tb1.J400204 as tb1_J400204"
        stSQL = stSQL & ",tb1.J400205 as tb1_J400205"
        stSQL = stSQL & ",tb1.J400206 as tb1_J400206"
        stSQL = stSQL & ",tb1.J400207 as tb1_J400207"
        stSQL = stSQL & ",tb1.J400301 as tb1_J400301"
        stSQL = stSQL & ",tb1.J400302 as tb1_J400302"
        stSQL = stSQL & ",tb1.J400303 as tb1_J400303"
        stSQL = stSQL & ",tb1.J400304 as tb1_J400304"
        stSQL = stSQL & ",tb1.J400305 as tb1_J400305"
        stSQL = stSQL & ",tb1.J400306 as tb1_J400306"
        stSQL = stSQL & ",tb1.J400307 as tb1_J400307"
        stSQL = stSQL & ",tb1.J400401 as tb1_J400401"
        stSQL = stSQL & ",tb1.J400402 as tb1_J400402"
        stSQL = stSQL & ",tb1.J400403 as tb1_J400403"
        stSQL = stSQL & ",tb1.J400404 as tb1_J400404"
        stSQL = stSQL & ",tb1.J400405 as tb1_J400405"
        stSQL = stSQL & ",tb1.J400406 as tb1_J400406"
        stSQL = stSQL & ",tb1.J400407 as tb1_J400407"
        ' J4040 closes the text-cleared part of the J40 block, just as J3040 does in the J30
        ' block.
        stSQL = stSQL & ",tb1.J404001 as tb1_J404001"
        stSQL = stSQL & ",tb1.J404002 as tb1_J404002"
        stSQL = stSQL & ",tb1.J404003 as tb1_J404003"
        stSQL = stSQL & ",tb1.J404004 as tb1_J404004"
        stSQL = stSQL & ",tb1.J404005 as tb1_J404005"
        stSQL = stSQL & ",tb1.J404006 as tb1_J404006"
        stSQL = stSQL & ",tb1.J404007 as tb1_J404007"
        stSQL = stSQL & ",tb1.J404101 as tb1_J404101"
        stSQL = stSQL & ",tb1.J404102 as tb1_J404102"
        stSQL = stSQL & ",tb1.J404103 as tb1_J404103"
        stSQL = stSQL & ",tb1.J404104 as tb1_J404104"
        stSQL = stSQL & ",tb1.J404105 as tb1_J404105"
        stSQL = stSQL & ",tb1.J404106 as tb1_J404106"
        stSQL = stSQL & ",tb1.J404107 as tb1_J404107"
        stSQL = stSQL & ",tb1.J404401 as tb1_J404401"
        stSQL = stSQL & ",tb1.J404402 as tb1_J404402"
        stSQL = stSQL & ",tb1.J404403 as tb1_J404403"
        stSQL = stSQL & ",tb1.J404404 as tb1_J404404"
        stSQL = stSQL & ",tb1.J404405 as tb1_J404405"
        stSQL = stSQL & ",tb1.J404406 as tb1_J404406"
        stSQL = stSQL & ",tb1.J404407 as tb1_J404407"
        stSQL = stSQL & ",tb1.J404501 as tb1_J404501"
        stSQL = stSQL & ",tb1.J404502 as tb1_J404502"
        stSQL = stSQL & ",tb1.J404503 as tb1_J404503"
        stSQL = stSQL & ",tb1.J404504 as tb1_J404504"
        stSQL = stSQL & ",tb1.J404505 as tb1_J404505"
        stSQL = stSQL & ",tb1.J404506 as tb1_J404506"
        stSQL = stSQL & ",tb1.J404507 as tb1_J404507"
        stSQL = stSQL & ",tb1.J434101 as tb1_J434101"
        stSQL = stSQL & ",tb1.J434102 as tb1_J434102"
        stSQL = stSQL & ",tb1.J434103 as tb1_J434103"
        stSQL = stSQL & ",tb1.J434104 as tb1_J434104"
        stSQL = stSQL & ",tb1.J434105 as tb1_J434105"
        stSQL = stSQL & ",tb1.J434106 as tb1_J434106"
        stSQL = stSQL & ",tb1.J434107 as tb1_J434107"
        stSQL = stSQL & ",tb1.J434501 as tb1_J434501"
        stSQL = stSQL & ",tb1.J434502 as tb1_J434502"
        stSQL = stSQL & ",tb1.J434503 as tb1_J434503"
        stSQL = stSQL & ",tb1.J434504 as tb1_J434504"
        stSQL = stSQL & ",tb1.J434505 as tb1_J434505"
        stSQL = stSQL & ",tb1.J434506 as tb1_J434506"
        stSQL = stSQL & ",tb1.J434507 as tb1_J434507"
        stSQL = stSQL & ",tb1.J464101 as tb1_J464101"
        stSQL = stSQL & ",tb1.J464102 as tb1_J464102"
        stSQL = stSQL & ",tb1.J464103 as tb1_J464103"
        stSQL = stSQL & ",tb1.J464104 as tb1_J464104"
        stSQL = stSQL & ",tb1.J464105 as tb1_J464105"
        stSQL = stSQL & ",tb1.J464106 as tb1_J464106"
        stSQL = stSQL & ",tb1.J464107 as tb1_J464107"
        stSQL = stSQL & ",tb1.J464501 as tb1_J464501"
        stSQL = stSQL & ",tb1.J464502 as tb1_J464502"
        stSQL = stSQL & ",tb1.J464503 as tb1_J464503"
        stSQL = stSQL & ",tb1.J464504 as tb1_J464504"
        stSQL = stSQL & ",tb1.J464505 as tb1_J464505"
        stSQL = stSQL & ",tb1.J464506 as tb1_J464506"
        stSQL = stSQL & ",tb1.J464507 as tb1_J464507"
        ' The tb1 alias lets the subquery in the where clause refer to the outer row's TCD and
        ' HCD, so the master lookup is evaluated per row.
        stSQL = stSQL & " from JISY07012 as tb1"
        ' gikbn1 is spliced in as a literal, so exactly one OR branch can hold. Example: gikbn1 =
        ' 0, InsurerNumber = 301, PrefectureNumber = 13 gives "tb1.TCD = 13 and ((tb1.HCD = 301
        ' and 0 = 0) or (... and 0= 1))", which keeps only HCD 301. With gikbn1 = 1 the first
        ' branch becomes "1 = 0" and only SEL = 1 insurers remain. The HCD range applies in both
        ' modes, so an InsurerNumber outside 300–887 clears nothing. The SEL lookup is a scalar
        ' subquery: an insurer with no master row yields NULL and is skipped. NENDO is compared to
        ' the text CStr produces for FiscalYear, and that text follows the current culture's date
        ' format.
        stSQL = stSQL & "  where tb1.NENDO = " & " '" & CStr(FiscalYear) & "' " & " and  tb1.TCD =  " & PrefectureNumber.ToString & "  and " & " ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0) or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1 " & " and   " & gikbn1.ToString & "= 1)) " & " and  tb1.HCD between 300 and 887 " & " and  tb1.DIV = 05 "

        ' A single Try covers both the select and every per-row update. Any failure in either is
        ' wrapped by the same Catch and reported under this function's name.
        Try

            ' The finished select text is sent here and the returned reader is kept in myExec.
            ' From this point the Finally is responsible for disposing it.
            myExec = _database.ExecuteSql2(stSQL)
            ' With no matching rows nothing is updated and the function still reports True.
            If (myExec.HasRows) Then

                ' sql is declared once outside the loop and given a fresh value at the start of
                ' each pass.
                Dim sql As String

                ' One UPDATE is built and run per matched row while the reader is still open on
                ' the select.
                While (myExec.Read())

                    ' The statement is rebuilt from scratch on each pass, so no column list
                    ' carries over between rows.
                    sql = "UPDATE JISY07012 SET "
                    ' NENDO, TCD, HCD, DIV and CHKKEY are written back with the values just read,
                    ' so the row keeps its identity. NENDO and CHKKEY are quoted as text; TCD, HCD
                    ' and DIV go in unquoted as numbers.
                    sql += "" & " NENDO = " & " '" & myExec("tb1_NENDO") & "'"
                    ' Every assignment after NENDO starts with a comma, because the NENDO
                    ' assignment opened the SET list without one. Adding or removing a column
                    ' means keeping that pattern. TCD goes in exactly as read, so a value of 13
                    ' becomes "TCD =  13".
                    sql += "," & "TCD = " & " " & myExec("tb1_TCD")
                    ' HCD is written back as read, which keeps it inside the 300 to 887 range that
                    ' selected the row.
                    sql += "," & "HCD = " & " " & myExec("tb1_HCD")
                    ' DIV is written back as read and unquoted, like TCD and HCD.
                    sql += "," & "DIV = " & " " & myExec("tb1_DIV")
                    ' ToString is followed by doubling every single quote, so a CHKKEY of ab'c is
                    ' written as 'ab''c' and the literal stays closed.
                    sql += "," & "CHKKEY = " & " " & "'" & myExec("tb1_CHKKEY").ToString.Replace("'", "''") & "'"
                    ' Groups J3001–J3004 and J3040 are cleared to empty strings rather than zero.
                    sql += "," & "J300101 = " & " " & "''"
                    sql += "," & "J300102 = " & " " & "''"
                    sql += "," & "J300103 = " & " " & "''"
                    sql += "," & "J300104 = " & " " & "''"
                    sql += "," & "J300105 = " & " " & "''"
                    sql += "," & "J300106 = " & " " & "''"
                    sql += "," & "J300107 = " & " " & "''"
                    ' Second text group. Each column gets the SQL literal '' rather than NULL.
                    sql += "," & "J300201 = " & " " & "''"
                    sql += "," & "J300202 = " & " " & "''"
                    sql += "," & "J300203 = " & " " & "''"
                    sql += "," & "J300204 = " & " " & "''"
                    sql += "," & "J300205 = " & " " & "''"
                    sql += "," & "J300206 = " & " " & "''"
                    sql += "," & "J300207 = " & " " & "''"
                    ' Third text group, cleared like the two before it.
                    sql += "," & "J300301 = " & " " & "''"
                    sql += "," & "J300302 = " & " " & "''"
                    sql += "," & "J300303 = " & " " & "''"
                    sql += "," & "J300304 = " & " " & "''"
                    sql += "," & "J300305 = " & " " & "''"
                    sql += "," & "J300306 = " & " " & "''"
                    sql += "," & "J300307 = " & " " & "''"
                    ' Fourth text group. Its suffixes, like every group's, run 01 to 07.
                    sql += "," & "J300401 = " & " " & "''"
                    sql += "," & "J300402 = " & " " & "''"
                    sql += "," & "J300403 = " & " " & "''"
                    sql += "," & "J300404 = " & " " & "''"
                    sql += "," & "J300405 = " & " " & "''"
                    sql += "," & "J300406 = " & " " & "''"
                    sql += "," & "J300407 = " & " " & "''"
                    ' J3040 is the last group cleared with ''. Changing the reset value of a group
                    ' means editing all seven of its lines.
                    sql += "," & "J304001 = " & " " & "''"
                    sql += "," & "J304002 = " & " " & "''"
                    sql += "," & "J304003 = " & " " & "''"
                    sql += "," & "J304004 = " & " " & "''"
                    sql += "," & "J304005 = " & " " & "''"
                    sql += "," & "J304006 = " & " " & "''"
                    sql += "," & "J304007 = " & " " & "''"
                    ' Groups J3041, J3044, J3045, J3341, J3345, J3641 and J3645 are reset to 0.
                    ' CStr(0) is "0" under any culture.
                    sql += "," & "J304101 = " & " " & CStr(0)
                    sql += "," & "J304102 = " & " " & CStr(0)
                    sql += "," & "J304103 = " & " " & CStr(0)
                    sql += "," & "J304104 = " & " " & CStr(0)
                    sql += "," & "J304105 = " & " " & CStr(0)
                    sql += "," & "J304106 = " & " " & CStr(0)
                    sql += "," & "J304107 = " & " " & CStr(0)
                    ' Zeroed group J3044. The literal 0 goes in unquoted, unlike the '' used for
                    ' the text groups.
                    sql += "," & "J304401 = " & " " & CStr(0)
                    sql += "," & "J304402 = " & " " & CStr(0)
                    sql += "," & "J304403 = " & " " & CStr(0)
                    sql += "," & "J304404 = " & " " & CStr(0)
                    sql += "," & "J304405 = " & " " & CStr(0)
                    sql += "," & "J304406 = " & " " & CStr(0)
                    sql += "," & "J304407 = " & " " & CStr(0)
                    ' Zeroed group J3045, the last J304 group.
                    sql += "," & "J304501 = " & " " & CStr(0)
                    sql += "," & "J304502 = " & " " & CStr(0)
                    sql += "," & "J304503 = " & " " & CStr(0)
                    sql += "," & "J304504 = " & " " & CStr(0)
                    sql += "," & "J304505 = " & " " & CStr(0)
                    sql += "," & "J304506 = " & " " & CStr(0)
                    sql += "," & "J304507 = " & " " & CStr(0)
                    ' The J33 groups, suffixes 41 and 45, are zeroed in the same way as the J304
                    ' groups.
                    sql += "," & "J334101 = " & " " & CStr(0)
                    sql += "," & "J334102 = " & " " & CStr(0)
                    sql += "," & "J334103 = " & " " & CStr(0)
                    sql += "," & "J334104 = " & " " & CStr(0)
                    sql += "," & "J334105 = " & " " & CStr(0)
                    sql += "," & "J334106 = " & " " & CStr(0)
                    sql += "," & "J334107 = " & " " & CStr(0)
                    sql += "," & "J334501 = " & " " & CStr(0)
                    sql += "," & "J334502 = " & " " & CStr(0)
                    sql += "," & "J334503 = " & " " & CStr(0)
                    sql += "," & "J334504 = " & " " & CStr(0)
                    sql += "," & "J334505 = " & " " & CStr(0)
                    sql += "," & "J334506 = " & " " & CStr(0)
                    sql += "," & "J334507 = " & " " & CStr(0)
                    ' The J36 groups, suffixes 41 and 45, close the J30 block.
                    sql += "," & "J364101 = " & " " & CStr(0)
                    sql += "," & "J364102 = " & " " & CStr(0)
                    sql += "," & "J364103 = " & " " & CStr(0)
                    sql += "," & "J364104 = " & " " & CStr(0)
                    sql += "," & "J364105 = " & " " & CStr(0)
                    sql += "," & "J364106 = " & " " & CStr(0)
                    sql += "," & "J364107 = " & " " & CStr(0)
                    sql += "," & "J364501 = " & " " & CStr(0)
                    sql += "," & "J364502 = " & " " & CStr(0)
                    sql += "," & "J364503 = " & " " & CStr(0)
                    sql += "," & "J364504 = " & " " & CStr(0)
                    sql += "," & "J364505 = " & " " & CStr(0)
                    sql += "," & "J364506 = " & " " & CStr(0)
                    ' The last J30 column. The next assignment keeps the leading comma, so the J30
                    ' and J40 blocks form one unbroken SET list.
                    sql += "," & "J364507 = " & " " & CStr(0)
                    ' The J40xxxx block mirrors the J30xxxx block. Groups J4001–J4004 and J4040
                    ' are cleared to empty strings, and the following groups are zeroed.
                    sql += "," & "J400101 = " & " " & "''"
                    sql += "," & "J400102 = " & " " & "''"
                    sql += "," & "J400103 = " & " " & "''"
                    sql += "," & "J400104 = " & " " & "''"
                    sql += "," & "J400105 = " & " " & "''"
                    sql += "," & "J400106 = " & " " & "''"
                    sql += "," & "J400107 = " & " " & "''"
                    ' Second J40 text group, cleared with ''.
                    sql += "," & "J400201 = " & " " & "''"
                    sql += "," & "J400202 = " & " " & "''"
                    sql += "," & "J400203 = " & " " & "''"
                    sql += "," & "J400204 = " & " " & "''"
                    sql += "," & "J400205 = " & " " & "''"
                    sql += "," & "J400206 = " & " " & "''"
                    sql += "," & "J400207 = " & " " & "''"
                    ' Third J40 text group.
                    sql += "," & "J400301 = " & " " & "''"
                    sql += "," & "J400302 = " & " " & "''"
                    sql += "," & "J400303 = " & " " & "''"
                    sql += "," & "J400304 = " & " " & "''"
                    sql += "," & "J400305 = " & " " & "''"
                    sql += "," & "J400306 = " & " " & "''"
                    sql += "," & "J400307 = " & " " & "''"
                    ' Fourth J40 text group.
                    sql += "," & "J400401 = " & " " & "''"
                    sql += "," & "J400402 = " & " " & "''"
                    sql += "," & "J400403 = " & " " & "''"
                    sql += "," & "J400404 = " & " " & "''"
                    sql += "," & "J400405 = " & " " & "''"
                    sql += "," & "J400406 = " & " " & "''"
                    sql += "," & "J400407 = " & " " & "''"
                    ' J4040 is the last J40 group cleared with ''. The zeroed groups follow.
                    sql += "," & "J404001 = " & " " & "''"
                    sql += "," & "J404002 = " & " " & "''"
                    sql += "," & "J404003 = " & " " & "''"
                    sql += "," & "J404004 = " & " " & "''"
                    sql += "," & "J404005 = " & " " & "''"
                    sql += "," & "J404006 = " & " " & "''"
                    sql += "," & "J404007 = " & " " & "''"
                    ' Groups J4041, J4044, J4045, J4341, J4345, J4641 and J4645 are reset to 0,
                    ' matching their J30xxxx counterparts.
                    sql += "," & "J404101 = " & " " & CStr(0)
                    sql += "," & "J404102 = " & " " & CStr(0)
                    sql += "," & "J404103 = " & " " & CStr(0)
                    sql += "," & "J404104 = " & " " & CStr(0)
                    sql += "," & "J404105 = " & " " & CStr(0)
                    sql += "," & "J404106 = " & " " & CStr(0)
                    sql += "," & "J404107 = " & " " & CStr(0)
                    ' Zeroed group J4044.
                    sql += "," & "J404401 = " & " " & CStr(0)
                    sql += "," & "J404402 = " & " " & CStr(0)
                    sql += "," & "J404403 = " & " " & CStr(0)
                    sql += "," & "J404404 = " & " " & CStr(0)
                    sql += "," & "J404405 = " & " " & CStr(0)
                    sql += "," & "J404406 = " & " " & CStr(0)
                    sql += "," & "J404407 = " & " " & CStr(0)
                    ' Zeroed group J4045.
                    sql += "," & "J404501 = " & " " & CStr(0)
                    sql += "," & "J404502 = " & " " & CStr(0)
                    sql += "," & "J404503 = " & " " & CStr(0)
                    sql += "," & "J404504 = " & " " & CStr(0)
                    sql += "," & "J404505 = " & " " & CStr(0)
                    sql += "," & "J404506 = " & " " & CStr(0)
                    sql += "," & "J404507 = " & " " & CStr(0)
                    ' The J43 groups, suffixes 41 and 45, are zeroed like their J33 counterparts.
                    sql += "," & "J434101 = " & " " & CStr(0)
                    sql += "," & "J434102 = " & " " & CStr(0)
                    sql += "," & "J434103 = " & " " & CStr(0)
                    sql += "," & "J434104 = " & " " & CStr(0)
                    sql += "," & "J434105 = " & " " & CStr(0)
                    sql += "," & "J434106 = " & " " & CStr(0)
                    sql += "," & "J434107 = " & " " & CStr(0)
                    sql += "," & "J434501 = " & " " & CStr(0)
                    sql += "," & "J434502 = " & " " & CStr(0)
                    sql += "," & "J434503 = " & " " & CStr(0)
                    sql += "," & "J434504 = " & " " & CStr(0)
                    sql += "," & "J434505 = " & " " & CStr(0)
                    sql += "," & "J434506 = " & " " & CStr(0)
                    sql += "," & "J434507 = " & " " & CStr(0)
                    ' The J46 groups, suffixes 41 and 45, mirror J36 and end the SET list.
                    sql += "," & "J464101 = " & " " & CStr(0)
                    sql += "," & "J464102 = " & " " & CStr(0)
                    sql += "," & "J464103 = " & " " & CStr(0)
                    sql += "," & "J464104 = " & " " & CStr(0)
                    sql += "," & "J464105 = " & " " & CStr(0)
                    sql += "," & "J464106 = " & " " & CStr(0)
                    sql += "," & "J464107 = " & " " & CStr(0)
                    sql += "," & "J464501 = " & " " & CStr(0)
                    sql += "," & "J464502 = " & " " & CStr(0)
                    sql += "," & "J464503 = " & " " & CStr(0)
                    sql += "," & "J464504 = " & " " & CStr(0)
                    sql += "," & "J464505 = " & " " & CStr(0)
                    sql += "," & "J464506 = " & " " & CStr(0)
                    ' This last assignment has no trailing comma, because the where clause is
                    ' appended next. A full statement reads like "UPDATE JISY07012 SET  NENDO =
                    ' '…',TCD =  13,…,J464507 =  0 where PKSEQ = 42;".
                    sql += "," & "J464507 = " & " " & CStr(0)
                    ' PKSEQ comes from the same row, so each statement changes exactly that row
                    ' and no other.
                    sql += " where PKSEQ = " & myExec("tb1_PKSEQ") & ";"

                    ' This method begins no transaction of its own. If a later row fails, rows
                    ' already cleared stay cleared and the exception propagates.
                    _database.ExecuteSql(sql)

                End While

            End If

            ' Reached only after every matched row has been updated without error.
            result = True

        Catch ex As Exception
            ' The function name is prefixed to the message, and the original exception is kept as
            ' InnerException for the full stack.
            Throw New Exception("J060121更CL2 " & ex.Message, ex)
        Finally
            ' The reader is still Nothing when ExecuteSql2 itself threw. Otherwise it is disposed
            ' on success and on failure alike.
            If myExec IsNot Nothing Then
                ' Dispose releases the reader the select opened. Without it, the reader would stay
                ' open past the end of this function on both the success and failure paths.
                Call myExec.Dispose()
            End If
        End Try

        ' Always True here, because every failure leaves through the Throw above.
        Return result

    End Function

End Class
