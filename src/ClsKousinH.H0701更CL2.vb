' Clears one fiscal year's figures in the HENY08012 table, resetting each matching row's text
' columns to empty strings and its numeric columns to zero. A SELECT built from the class members
' FiscalYear, PrefectureNumber and InsurerNumber, plus the gikbn1 argument, chooses the rows. An
' OdbcDataReader then walks them, and each row gets its own UPDATE keyed by PKSEQ through
' _database.ExecuteSql. The reader comes from _database.ExecuteSql2 and stays open while the
' updates run, and the Finally block disposes of it.
Imports System.Data.Odbc

Partial Public Class ClsKousinH

    ''' <summary>
    ''' gikbn1 picks the scope: 0 clears only the rows for InsurerNumber, and 1 clears every row in
    ''' the prefecture whose entry in 保険者マスタ has SEL = 1. Any other value matches nothing, so the
    ''' method returns True without changing data. The method either returns True or throws, so a
    ''' caller never sees False.
    ''' </summary>
    Public Function H0701更CL2(ByVal gikbn1 As Integer) As Boolean
        ' Declared outside the Try so the Finally block can dispose of it even when ExecuteSql2 or
        ' a later update throws.
        Dim reader As OdbcDataReader = Nothing
        ' Stays False until the whole loop has finished; because the Catch rethrows, the False
        ' value is never returned.
        Dim result As Boolean = False
        ' The SELECT is built by concatenation, so every fragment after this one must start with a
        ' comma (or a leading space for the FROM clause) to keep the column list well formed.
        Dim selectSql As String = "select "
        ' Each column is aliased with a tb1_ prefix, and the loop below reads the fields by these
        ' aliases (tb1_PKSEQ, tb1_NENDO and so on), so renaming an alias here means changing the
        ' reader lookups too.
        selectSql += " tb1.PKSEQ as tb1_PKSEQ"
        selectSql += ",tb1.NENDO as tb1_NENDO"
        selectSql += ",tb1.TUKI as tb1_TUKI"
        selectSql += ",tb1.TCD as tb1_TCD"
        selectSql += ",tb1.HCD as tb1_HCD"
        selectSql += ",tb1.DIV as tb1_DIV"
        ' The data columns come in runs of seven that share a prefix, with suffixes 01 to 07, and
        ' the UPDATE below follows the same order and grouping.
        selectSql += ",tb1.H300101 as tb1_H300101"
        selectSql += ",tb1.H300102 as tb1_H300102"
        selectSql += ",tb1.H300103 as tb1_H300103"
        selectSql += ",tb1.H300104 as tb1_H300104"
        selectSql += ",tb1.H300105 as tb1_H300105"
        selectSql += ",tb1.H300106 as tb1_H300106"
        selectSql += ",tb1.H300107 as tb1_H300107"
        selectSql += ",tb1.H300201 as tb1_H300201"
        selectSql += ",tb1.H300202 as tb1_H300202"
        selectSql += ",tb1.H300203 as tb1_H300203"
        selectSql += ",tb1.H300204 as tb1_H300204"
        selectSql += ",tb1.H300205 as tb1_H300205"
        selectSql += ",tb1.H300206 as tb1_H300206"
        selectSql += ",tb1.H300207 as tb1_H300207"
        selectSql += ",tb1.H300301 as tb1_H300301"
        selectSql += ",tb1.H300302 as tb1_H300302"
        selectSql += ",tb1.H300303 as tb1_H300303"
        selectSql += ",tb1.H300304 as tb1_H300304"
        selectSql += ",tb1.H300305 as tb1_H300305"
        selectSql += ",tb1.H300306 as tb1_H300306"
        selectSql += ",tb1.H300307 as tb1_H300307"
        selectSql += ",tb1.H300401 as tb1_H300401"
        selectSql += ",tb1.H300402 as tb1_H300402"
        selectSql += ",tb1.H300403 as tb1_H300403"
        selectSql += ",tb1.H300404 as tb1_H300404"
        selectSql += ",tb1.H300405 as tb1_H300405"
        selectSql += ",tb1.H300406 as tb1_H300406"
        selectSql += ",tb1.H300407 as tb1_H300407"
        selectSql += ",tb1.H304001 as tb1_H304001"
        selectSql += ",tb1.H304002 as tb1_H304002"
        selectSql += ",tb1.H304003 as tb1_H304003"
        selectSql += ",tb1.H304004 as tb1_H304004"
        selectSql += ",tb1.H304005 as tb1_H304005"
        selectSql += ",tb1.H304006 as tb1_H304006"
        selectSql += ",tb1.H304007 as tb1_H304007"
        ' The HGYO30x run sits between the H3040xx and H3041xx runs here, and the UPDATE also
        ' groups it with the numeric columns it sets to zero.
        selectSql += ",tb1.HGYO301 as tb1_HGYO301"
        selectSql += ",tb1.HGYO302 as tb1_HGYO302"
        selectSql += ",tb1.HGYO303 as tb1_HGYO303"
        selectSql += ",tb1.HGYO304 as tb1_HGYO304"
        selectSql += ",tb1.HGYO305 as tb1_HGYO305"
        selectSql += ",tb1.HGYO306 as tb1_HGYO306"
        selectSql += ",tb1.HGYO307 as tb1_HGYO307"
        selectSql += ",tb1.H304101 as tb1_H304101"
        selectSql += ",tb1.H304102 as tb1_H304102"
        selectSql += ",tb1.H304103 as tb1_H304103"
        selectSql += ",tb1.H304104 as tb1_H304104"
        selectSql += ",tb1.H304105 as tb1_H304105"
        selectSql += ",tb1.H304106 as tb1_H304106"
        selectSql += ",tb1.H304107 as tb1_H304107"
        selectSql += ",tb1.H304201 as tb1_H304201"
        selectSql += ",tb1.H304202 as tb1_H304202"
        selectSql += ",tb1.H304203 as tb1_H304203"
        selectSql += ",tb1.H304204 as tb1_H304204"
        selectSql += ",tb1.H304205 as tb1_H304205"
        selectSql += ",tb1.H304206 as tb1_H304206"
        selectSql += ",tb1.H304207 as tb1_H304207"
        selectSql += ",tb1.H304301 as tb1_H304301"
        selectSql += ",tb1.H304302 as tb1_H304302"
        selectSql += ",tb1.H304303 as tb1_H304303"
        selectSql += ",tb1.H304304 as tb1_H304304"
        selectSql += ",tb1.H304305 as tb1_H304305"
        selectSql += ",tb1.H304306 as tb1_H304306"
        selectSql += ",tb1.H304307 as tb1_H304307"
        selectSql += ",tb1.H304601 as tb1_H304601"
        selectSql += ",tb1.H304602 as tb1_H304602"
        selectSql += ",tb1.H304603 as tb1_H304603"
        selectSql += ",tb1.H304604 as tb1_H304604"
        selectSql += ",tb1.H304605 as tb1_H304605"
        selectSql += ",tb1.H304606 as tb1_H304606"
        selectSql += ",tb1.H304607 as tb1_H304607"
        selectSql += ",tb1.H304701 as tb1_H304701"
        selectSql += ",tb1.H304702 as tb1_H304702"
        selectSql += ",tb1.H304703 as tb1_H304703"
        selectSql += ",tb1.H304704 as tb1_H304704"
        selectSql += ",tb1.H304705 as tb1_H304705"
        selectSql += ",tb1.H304706 as tb1_H304706"
        selectSql += ",tb1.H304707 as tb1_H304707"
        ' The H400xxx, HGYO40x and H404xxx runs repeat the 300-series layout one for one, so a
        ' change to one series usually needs the matching change in the other.
        selectSql += ",tb1.H400101 as tb1_H400101"
        selectSql += ",tb1.H400102 as tb1_H400102"
        selectSql += ",tb1.H400103 as tb1_H400103"
        selectSql += ",tb1.H400104 as tb1_H400104"
        selectSql += ",tb1.H400105 as tb1_H400105"
        selectSql += ",tb1.H400106 as tb1_H400106"
        selectSql += ",tb1.H400107 as tb1_H400107"
        selectSql += ",tb1.H400201 as tb1_H400201"
        selectSql += ",tb1.H400202 as tb1_H400202"
        selectSql += ",tb1.H400203 as tb1_H400203"
        selectSql += ",tb1.H400204 as tb1_H400204"
        selectSql += ",tb1.H400205 as tb1_H400205"
        selectSql += ",tb1.H400206 as tb1_H400206"
        selectSql += ",tb1.H400207 as tb1_H400207"
        selectSql += ",tb1.H400301 as tb1_H400301"
        selectSql += ",tb1.H400302 as tb1_H400302"
        selectSql += ",tb1.H400303 as tb1_H400303"
        selectSql += ",tb1.H400304 as tb1_H400304"
        selectSql += ",tb1.H400305 as tb1_H400305"
        selectSql += ",tb1.H400306 as tb1_H400306"
        selectSql += ",tb1.H400307 as tb1_H400307"
        selectSql += ",tb1.H400401 as tb1_H400401"
        selectSql += ",tb1.H400402 as tb1_H400402"
        selectSql += ",tb1.H400403 as tb1_H400403"
        selectSql += ",tb1.H400404 as tb1_H400404"
        selectSql += ",tb1.H400405 as tb1_H400405"
        selectSql += ",tb1.H400406 as tb1_H400406"
        selectSql += ",tb1.H400407 as tb1_H400407"
        selectSql += ",tb1.H404001 as tb1_H404001"
        selectSql += ",tb1.H404002 as tb1_H404002"
        selectSql += ",tb1.H404003 as tb1_H404003"
        selectSql += ",tb1.H404004 as tb1_H404004"
        selectSql += ",tb1.H404005 as tb1_H404005"
        selectSql += ",tb1.H404006 as tb1_H404006"
        selectSql += ",tb1.H404007 as tb1_H404007"
        selectSql += ",tb1.HGYO401 as tb1_HGYO401"
        selectSql += ",tb1.HGYO402 as tb1_HGYO402"
        selectSql += ",tb1.HGYO403 as tb1_HGYO403"
        selectSql += ",tb1.HGYO404 as tb1_HGYO404"
        selectSql += ",tb1.HGYO405 as tb1_HGYO405"
        selectSql += ",tb1.HGYO406 as tb1_HGYO406"
        selectSql += ",tb1.HGYO407 as tb1_HGYO407"
        selectSql += ",tb1.H404101 as tb1_H404101"
        selectSql += ",tb1.H404102 as tb1_H404102"
        selectSql += ",tb1.H404103 as tb1_H404103"
        selectSql += ",tb1.H404104 as tb1_H404104"
        selectSql += ",tb1.H404105 as tb1_H404105"
        selectSql += ",tb1.H404106 as tb1_H404106"
        selectSql += ",tb1.H404107 as tb1_H404107"
        selectSql += ",tb1.H404201 as tb1_H404201"
        selectSql += ",tb1.H404202 as tb1_H404202"
        selectSql += ",tb1.H404203 as tb1_H404203"
        selectSql += ",tb1.H404204 as tb1_H404204"
        selectSql += ",tb1.H404205 as tb1_H404205"
        selectSql += ",tb1.H404206 as tb1_H404206"
        selectSql += ",tb1.H404207 as tb1_H404207"
        selectSql += ",tb1.H404301 as tb1_H404301"
        selectSql += ",tb1.H404302 as tb1_H404302"
        selectSql += ",tb1.H404303 as tb1_H404303"
        selectSql += ",tb1.H404304 as tb1_H404304"
        selectSql += ",tb1.H404305 as tb1_H404305"
        selectSql += ",tb1.H404306 as tb1_H404306"
        selectSql += ",tb1.H404307 as tb1_H404307"
        selectSql += ",tb1.H404601 as tb1_H404601"
        selectSql += ",tb1.H404602 as tb1_H404602"
        selectSql += ",tb1.H404603 as tb1_H404603"
        selectSql += ",tb1.H404604 as tb1_H404604"
        selectSql += ",tb1.H404605 as tb1_H404605"
        selectSql += ",tb1.H404606 as tb1_H404606"
        selectSql += ",tb1.H404607 as tb1_H404607"
        selectSql += ",tb1.H404701 as tb1_H404701"
        selectSql += ",tb1.H404702 as tb1_H404702"
        selectSql += ",tb1.H404703 as tb1_H404703"
        selectSql += ",tb1.H404704 as tb1_H404704"
        selectSql += ",tb1.H404705 as tb1_H404705"
        selectSql += ",tb1.H404706 as tb1_H404706"
        selectSql += ",tb1.H404707 as tb1_H404707"
        ' The alias tb1 lets the correlated subquery in the WHERE clause refer to the outer row's
        ' TCD and HCD.
        selectSql += " from HENY08012 as tb1"
        ' NENDO is compared as a quoted string, while TCD, HCD and gikbn1 are inserted as bare
        ' numbers. Tracing gikbn1 = 0 gives "0 = 0" in the first branch and "0= 1" in the second,
        ' so only rows with HCD equal to InsurerNumber qualify. With gikbn1 = 1 the first branch
        ' becomes "1 = 0" and drops out, so rows qualify when the master row for the same TCD and
        ' HCD has SEL = 1. If there is no master row, the subquery yields NULL, the comparison is
        ' not true, and the row is excluded.
        selectSql = selectSql & "  where tb1.NENDO =  '" & FiscalYear & "'  and  tb1.TCD =  " & PrefectureNumber.ToString & "  and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0) or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1)) "

        ' Any failure, whether in the SELECT, a read or any single UPDATE, leaves the loop at
        ' once. UPDATEs that already ran are not undone by anything in this method.
        Try
            Dim updateSql As String
            ' ExecuteSql2 returns an open reader over the selected rows; the UPDATEs in the loop
            ' go through ExecuteSql while this reader is still positioned on its current row.
            reader = _database.ExecuteSql2(selectSql)
            ' When nothing matches, the loop is skipped and the method still reports success, so
            ' an empty selection is not treated as an error.
            If reader.HasRows Then
                ' Each iteration builds and runs one UPDATE for the current row, so the number of
                ' statements equals the number of rows selected.
                While reader.Read()
                    ' The statement is rebuilt from scratch for every row, so nothing from the
                    ' previous row's PKSEQ carries over.
                    updateSql = "UPDATE HENY08012 SET "
                    ' NENDO, TCD, HCD and DIV are written back with the values just read, so these
                    ' identifying columns keep their contents and only the data columns are reset.
                    ' NENDO is re-quoted as text to match the comparison in the SELECT.
                    updateSql += " NENDO =  '" & reader("tb1_NENDO") & "'"
                    updateSql += ",TCD =  " & reader("tb1_TCD")
                    updateSql += ",HCD =  " & reader("tb1_HCD")
                    updateSql += ",DIV =  " & reader("tb1_DIV")
                    ' The H3001xx to H3004xx and H3040xx runs are reset to the empty string, which
                    ' matches how the SELECT treats these runs as text and not as numbers.
                    updateSql += ",H300101 =  ''"
                    updateSql += ",H300102 =  ''"
                    updateSql += ",H300103 =  ''"
                    updateSql += ",H300104 =  ''"
                    updateSql += ",H300105 =  ''"
                    updateSql += ",H300106 =  ''"
                    updateSql += ",H300107 =  ''"
                    updateSql += ",H300201 =  ''"
                    updateSql += ",H300202 =  ''"
                    updateSql += ",H300203 =  ''"
                    updateSql += ",H300204 =  ''"
                    updateSql += ",H300205 =  ''"
                    updateSql += ",H300206 =  ''"
                    updateSql += ",H300207 =  ''"
                    updateSql += ",H300301 =  ''"
                    updateSql += ",H300302 =  ''"
                    updateSql += ",H300303 =  ''"
                    updateSql += ",H300304 =  ''"
                    updateSql += ",H300305 =  ''"
                    updateSql += ",H300306 =  ''"
                    updateSql += ",H300307 =  ''"
                    updateSql += ",H300401 =  ''"
                    updateSql += ",H300402 =  ''"
                    updateSql += ",H300403 =  ''"
                    updateSql += ",H300404 =  ''"
                    updateSql += ",H300405 =  ''"
                    updateSql += ",H300406 =  ''"
                    updateSql += ",H300407 =  ''"
                    updateSql += ",H304001 =  ''"
                    updateSql += ",H304002 =  ''"
                    updateSql += ",H304003 =  ''"
                    updateSql += ",H304004 =  ''"
                    updateSql += ",H304005 =  ''"
                    updateSql += ",H304006 =  ''"
                    updateSql += ",H304007 =  ''"
                    ' Concatenating the Integer 0 turns it into the text "0", so these columns,
                    ' HGYO30x and the H3041xx, H3042xx, H3043xx, H3046xx and H3047xx runs, receive
                    ' an unquoted numeric zero and not an empty string.
                    updateSql += ",HGYO301 =  " & 0
                    updateSql += ",HGYO302 =  " & 0
                    updateSql += ",HGYO303 =  " & 0
                    updateSql += ",HGYO304 =  " & 0
                    updateSql += ",HGYO305 =  " & 0
                    updateSql += ",HGYO306 =  " & 0
                    updateSql += ",HGYO307 =  " & 0
                    updateSql += ",H304101 =  " & 0
                    updateSql += ",H304102 =  " & 0
                    updateSql += ",H304103 =  " & 0
                    updateSql += ",H304104 =  " & 0
                    updateSql += ",H304105 =  " & 0
                    updateSql += ",H304106 =  " & 0
                    updateSql += ",H304107 =  " & 0
                    updateSql += ",H304201 =  " & 0
                    updateSql += ",H304202 =  " & 0
                    updateSql += ",H304203 =  " & 0
                    updateSql += ",H304204 =  " & 0
                    updateSql += ",H304205 =  " & 0
                    updateSql += ",H304206 =  " & 0
                    updateSql += ",H304207 =  " & 0
                    updateSql += ",H304301 =  " & 0
                    updateSql += ",H304302 =  " & 0
                    updateSql += ",H304303 =  " & 0
                    updateSql += ",H304304 =  " & 0
                    updateSql += ",H304305 =  " & 0
                    updateSql += ",H304306 =  " & 0
                    updateSql += ",H304307 =  " & 0
                    updateSql += ",H304601 =  " & 0
                    updateSql += ",H304602 =  " & 0
                    updateSql += ",H304603 =  " & 0
                    updateSql += ",H304604 =  " & 0
                    updateSql += ",H304605 =  " & 0
                    updateSql += ",H304606 =  " & 0
                    updateSql += ",H304607 =  " & 0
                    updateSql += ",H304701 =  " & 0
                    updateSql += ",H304702 =  " & 0
                    updateSql += ",H304703 =  " & 0
                    updateSql += ",H304704 =  " & 0
                    updateSql += ",H304705 =  " & 0
                    updateSql += ",H304706 =  " & 0
                    updateSql += ",H304707 =  " & 0
                    ' The 400 series is cleared the same way as the 300 series: the H4001xx to
                    ' H4004xx and H4040xx runs become empty strings.
                    updateSql += ",H400101 =  ''"
                    updateSql += ",H400102 =  ''"
                    updateSql += ",H400103 =  ''"
                    updateSql += ",H400104 =  ''"
                    updateSql += ",H400105 =  ''"
                    updateSql += ",H400106 =  ''"
                    updateSql += ",H400107 =  ''"
                    updateSql += ",H400201 =  ''"
                    updateSql += ",H400202 =  ''"
                    updateSql += ",H400203 =  ''"
                    updateSql += ",H400204 =  ''"
                    updateSql += ",H400205 =  ''"
                    updateSql += ",H400206 =  ''"
                    updateSql += ",H400207 =  ''"
                    updateSql += ",H400301 =  ''"
                    updateSql += ",H400302 =  ''"
                    updateSql += ",H400303 =  ''"
                    updateSql += ",H400304 =  ''"
                    updateSql += ",H400305 =  ''"
                    updateSql += ",H400306 =  ''"
                    updateSql += ",H400307 =  ''"
                    updateSql += ",H400401 =  ''"
                    updateSql += ",H400402 =  ''"
                    updateSql += ",H400403 =  ''"
                    updateSql += ",H400404 =  ''"
                    updateSql += ",H400405 =  ''"
                    updateSql += ",H400406 =  ''"
                    updateSql += ",H400407 =  ''"
                    updateSql += ",H404001 =  ''"
                    updateSql += ",H404002 =  ''"
                    updateSql += ",H404003 =  ''"
                    updateSql += ",H404004 =  ''"
                    updateSql += ",H404005 =  ''"
                    updateSql += ",H404006 =  ''"
                    updateSql += ",H404007 =  ''"
                    ' HGYO40x and the H4041xx, H4042xx, H4043xx, H4046xx and H4047xx runs are set
                    ' to numeric zero, mirroring the 300-series zero block.
                    updateSql += ",HGYO401 =  " & 0
                    updateSql += ",HGYO402 =  " & 0
                    updateSql += ",HGYO403 =  " & 0
                    updateSql += ",HGYO404 =  " & 0
                    updateSql += ",HGYO405 =  " & 0
                    updateSql += ",HGYO406 =  " & 0
                    updateSql += ",HGYO407 =  " & 0
                    updateSql += ",H404101 =  " & 0
                    updateSql += ",H404102 =  " & 0
                    updateSql += ",H404103 =  " & 0
                    updateSql += ",H404104 =  " & 0
                    updateSql += ",H404105 =  " & 0
                    updateSql += ",H404106 =  " & 0
                    updateSql += ",H404107 =  " & 0
                    updateSql += ",H404201 =  " & 0
                    updateSql += ",H404202 =  " & 0
                    updateSql += ",H404203 =  " & 0
                    updateSql += ",H404204 =  " & 0
                    updateSql += ",H404205 =  " & 0
                    updateSql += ",H404206 =  " & 0
                    updateSql += ",H404207 =  " & 0
                    updateSql += ",H404301 =  " & 0
                    updateSql += ",H404302 =  " & 0
                    updateSql += ",H404303 =  " & 0
                    updateSql += ",H404304 =  " & 0
                    updateSql += ",H404305 =  " & 0
                    updateSql += ",H404306 =  " & 0
                    updateSql += ",H404307 =  " & 0
                    updateSql += ",H404601 =  " & 0
                    updateSql += ",H404602 =  " & 0
                    updateSql += ",H404603 =  " & 0
                    updateSql += ",H404604 =  " & 0
                    updateSql += ",H404605 =  " & 0
                    updateSql += ",H404606 =  " & 0
                    updateSql += ",H404607 =  " & 0
                    updateSql += ",H404701 =  " & 0
                    updateSql += ",H404702 =  " & 0
                    updateSql += ",H404703 =  " & 0
                    updateSql += ",H404704 =  " & 0
                    updateSql += ",H404705 =  " & 0
                    updateSql += ",H404706 =  " & 0
                    updateSql += ",H404707 =  " & 0
                    ' PKSEQ alone identifies the row being rewritten, so each statement touches
                    ' exactly the row the reader is on, even though the SET list also names the
                    ' key columns.
                    updateSql += " where PKSEQ = " & reader("tb1_PKSEQ") & ";"
                    ' Runs once per row; if it throws, the exception skips the remaining rows and
                    ' goes to the Catch below, which rethrows it.
                    _database.ExecuteSql(updateSql)
                End While
            End If
            ' Reached only after every selected row has been updated without an exception,
            ' including the case of zero rows.
            result = True
        Catch ex As Exception
            ' The method name is put before the original message, and the original exception is
            ' kept as the inner exception, so callers can tell which clearing step failed and
            ' still read the ODBC error.
            Throw New Exception("H0701更CL2 " & ex.Message, ex)
        Finally
            ' Runs on success and on failure alike, closing the reader that ExecuteSql2 opened.
            If reader IsNot Nothing Then
                reader.Dispose()
            End If
        End Try
        ' Always True at this point, because every failure path leaves through the rethrow in the
        ' Catch block.
        Return result
    End Function
End Class
