' Recomputes total columns for one key across five joined tables, GETUC0 and GETUC02 to GETUC05,
' and resets a set of other columns to zero. A single SELECT joins the five tables on TUKI, TCD
' and HCD, filtered by the class members YearMonth, PrefectureCode and InsurerNumber. For each
' joined row, the needed values are first copied into Decimal locals, and then one UPDATE per
' table is issued, each targeting that table's PKSEQ. Because every total is built from those
' locals, it reflects the values as selected, not as changed by earlier updates in the same pass.
' The result is True once every row is handled, and a failure surfaces as a wrapped exception
' rather than as False.
Partial Public Class ClsKousin月年

    ''' <summary>
    ''' Returns True after every joined row has been rewritten, including when the key matches no
    ''' rows at all. Callers can only get False if the function is left before the final assignment,
    ''' because errors are rethrown rather than reported through the return value.
    ''' </summary>
    Function GC0更42(g保険者選択 As Integer) As Boolean
        ' Declared outside the Try so the Finally block can reach it. It stays Nothing if the
        ' query call throws before assigning, and the disposal check below allows for that.
        Dim iReader As Odbc.OdbcDataReader = Nothing
        ' Starts False and becomes True only after the read loop finishes without an exception.
        GC0更42 = False
        Dim iStrSQL As String
        ' Builds one SELECT that reads all five tables at once, so each iteration of the loop
        ' below has every value it needs for five updates in a single reader row.
        iStrSQL = "select "
        ' Every column is aliased as table alias, underscore, column name (tb1.G0C031 becomes
        ' tb1_G0C031). The same G0C-style names could otherwise collide across tables, and the
        ' loop reads fields strictly by these aliases.
        iStrSQL = iStrSQL & " tb1.PKSEQ as tb1_PKSEQ"
        ' The PKSEQ of each of the five tables is selected so that each UPDATE below can target
        ' its own table's row by that value.
        iStrSQL = iStrSQL & ",tb2.PKSEQ as tb2_PKSEQ"
        iStrSQL = iStrSQL & ",tb3.PKSEQ as tb3_PKSEQ"
        iStrSQL = iStrSQL & ",tb4.PKSEQ as tb4_PKSEQ"
        iStrSQL = iStrSQL & ",tb5.PKSEQ as tb5_PKSEQ"

        ' GETUC0 columns come first. The loop reads fields by alias, so selecting a column here
        ' does not change any update unless the loop also reads it and uses it in a SET clause.
        iStrSQL = iStrSQL & ",tb1.NENDO as tb1_NENDO"
        iStrSQL = iStrSQL & ",tb1.TUKI as tb1_TUKI"
        iStrSQL = iStrSQL & ",tb1.TCD as tb1_TCD"
        iStrSQL = iStrSQL & ",tb1.HCD as tb1_HCD"
        iStrSQL = iStrSQL & ",tb1.DIV as tb1_DIV"
        iStrSQL = iStrSQL & ",tb1.CHKKEY as tb1_CHKKEY"
        iStrSQL = iStrSQL & ",tb1.G0C348 as tb1_G0C348"
        iStrSQL = iStrSQL & ",tb1.G0C349 as tb1_G0C349"
        iStrSQL = iStrSQL & ",tb1.G0C350 as tb1_G0C350"
        iStrSQL = iStrSQL & ",tb1.G0C031 as tb1_G0C031"
        iStrSQL = iStrSQL & ",tb1.G0C032 as tb1_G0C032"
        iStrSQL = iStrSQL & ",tb1.G0C151 as tb1_G0C151"
        iStrSQL = iStrSQL & ",tb1.G0C033 as tb1_G0C033"
        iStrSQL = iStrSQL & ",tb1.G0C034 as tb1_G0C034"
        iStrSQL = iStrSQL & ",tb1.G0C035 as tb1_G0C035"
        iStrSQL = iStrSQL & ",tb1.G0C154 as tb1_G0C154"
        iStrSQL = iStrSQL & ",tb1.G0C036 as tb1_G0C036"
        iStrSQL = iStrSQL & ",tb1.G0C351 as tb1_G0C351"
        iStrSQL = iStrSQL & ",tb1.G0C352 as tb1_G0C352"
        iStrSQL = iStrSQL & ",tb1.G0C353 as tb1_G0C353"
        iStrSQL = iStrSQL & ",tb1.G0C037 as tb1_G0C037"
        iStrSQL = iStrSQL & ",tb1.G0C038 as tb1_G0C038"
        iStrSQL = iStrSQL & ",tb1.G0C152 as tb1_G0C152"
        iStrSQL = iStrSQL & ",tb1.G0C039 as tb1_G0C039"
        iStrSQL = iStrSQL & ",tb1.G0C040 as tb1_G0C040"
        iStrSQL = iStrSQL & ",tb1.G0C041 as tb1_G0C041"
        iStrSQL = iStrSQL & ",tb1.G0C155 as tb1_G0C155"
        iStrSQL = iStrSQL & ",tb1.G0C042 as tb1_G0C042"
        iStrSQL = iStrSQL & ",tb1.G0C354 as tb1_G0C354"
        iStrSQL = iStrSQL & ",tb1.G0C355 as tb1_G0C355"
        iStrSQL = iStrSQL & ",tb1.G0C356 as tb1_G0C356"
        iStrSQL = iStrSQL & ",tb1.G0C043 as tb1_G0C043"
        iStrSQL = iStrSQL & ",tb1.G0C044 as tb1_G0C044"
        iStrSQL = iStrSQL & ",tb1.G0C153 as tb1_G0C153"
        iStrSQL = iStrSQL & ",tb1.G0C045 as tb1_G0C045"
        iStrSQL = iStrSQL & ",tb1.G0C046 as tb1_G0C046"
        iStrSQL = iStrSQL & ",tb1.G0C047 as tb1_G0C047"
        iStrSQL = iStrSQL & ",tb1.G0C156 as tb1_G0C156"
        iStrSQL = iStrSQL & ",tb1.G0C048 as tb1_G0C048"
        iStrSQL = iStrSQL & ",tb1.G0C357 as tb1_G0C357"
        iStrSQL = iStrSQL & ",tb1.G0C358 as tb1_G0C358"
        iStrSQL = iStrSQL & ",tb1.G0C049 as tb1_G0C049"
        iStrSQL = iStrSQL & ",tb1.G0C050 as tb1_G0C050"
        iStrSQL = iStrSQL & ",tb1.G0C051 as tb1_G0C051"
        iStrSQL = iStrSQL & ",tb1.G0C052 as tb1_G0C052"
        iStrSQL = iStrSQL & ",tb1.G0C053 as tb1_G0C053"
        iStrSQL = iStrSQL & ",tb1.G0C359 as tb1_G0C359"
        iStrSQL = iStrSQL & ",tb1.G0C360 as tb1_G0C360"
        iStrSQL = iStrSQL & ",tb1.G0C054 as tb1_G0C054"
        iStrSQL = iStrSQL & ",tb1.G0C055 as tb1_G0C055"
        iStrSQL = iStrSQL & ",tb1.G0C056 as tb1_G0C056"
        iStrSQL = iStrSQL & ",tb1.G0C057 as tb1_G0C057"
        iStrSQL = iStrSQL & ",tb1.G0C058 as tb1_G0C058"
        iStrSQL = iStrSQL & ",tb1.G0C361 as tb1_G0C361"
        iStrSQL = iStrSQL & ",tb1.G0C362 as tb1_G0C362"
        iStrSQL = iStrSQL & ",tb1.G0C059 as tb1_G0C059"
        iStrSQL = iStrSQL & ",tb1.G0C060 as tb1_G0C060"
        iStrSQL = iStrSQL & ",tb1.G0C061 as tb1_G0C061"
        iStrSQL = iStrSQL & ",tb1.G0C062 as tb1_G0C062"
        iStrSQL = iStrSQL & ",tb1.G0C063 as tb1_G0C063"
        iStrSQL = iStrSQL & ",tb1.G0C363 as tb1_G0C363"
        iStrSQL = iStrSQL & ",tb1.G0C364 as tb1_G0C364"
        iStrSQL = iStrSQL & ",tb1.G0C365 as tb1_G0C365"
        iStrSQL = iStrSQL & ",tb1.G0C157 as tb1_G0C157"
        iStrSQL = iStrSQL & ",tb1.G0C158 as tb1_G0C158"
        iStrSQL = iStrSQL & ",tb1.G0C159 as tb1_G0C159"
        iStrSQL = iStrSQL & ",tb1.G0C160 as tb1_G0C160"
        iStrSQL = iStrSQL & ",tb1.G0C161 as tb1_G0C161"
        iStrSQL = iStrSQL & ",tb1.G0C162 as tb1_G0C162"
        iStrSQL = iStrSQL & ",tb1.G0C163 as tb1_G0C163"
        iStrSQL = iStrSQL & ",tb1.G0C366 as tb1_G0C366"
        iStrSQL = iStrSQL & ",tb1.G0C367 as tb1_G0C367"
        iStrSQL = iStrSQL & ",tb1.G0C368 as tb1_G0C368"
        iStrSQL = iStrSQL & ",tb1.G0C164 as tb1_G0C164"
        iStrSQL = iStrSQL & ",tb1.G0C165 as tb1_G0C165"
        iStrSQL = iStrSQL & ",tb1.G0C166 as tb1_G0C166"
        iStrSQL = iStrSQL & ",tb1.G0C167 as tb1_G0C167"
        iStrSQL = iStrSQL & ",tb1.G0C168 as tb1_G0C168"
        iStrSQL = iStrSQL & ",tb1.G0C169 as tb1_G0C169"
        iStrSQL = iStrSQL & ",tb1.G0C170 as tb1_G0C170"
        iStrSQL = iStrSQL & ",tb1.G0C369 as tb1_G0C369"
        iStrSQL = iStrSQL & ",tb1.G0C370 as tb1_G0C370"
        iStrSQL = iStrSQL & ",tb1.G0C371 as tb1_G0C371"
        iStrSQL = iStrSQL & ",tb1.G0C171 as tb1_G0C171"
        iStrSQL = iStrSQL & ",tb1.G0C172 as tb1_G0C172"
        iStrSQL = iStrSQL & ",tb1.G0C173 as tb1_G0C173"
        iStrSQL = iStrSQL & ",tb1.G0C174 as tb1_G0C174"
        iStrSQL = iStrSQL & ",tb1.G0C175 as tb1_G0C175"
        iStrSQL = iStrSQL & ",tb1.G0C176 as tb1_G0C176"
        iStrSQL = iStrSQL & ",tb1.G0C177 as tb1_G0C177"
        iStrSQL = iStrSQL & ",tb1.G0C064 as tb1_G0C064"
        iStrSQL = iStrSQL & ",tb1.G0C105 as tb1_G0C105"
        iStrSQL = iStrSQL & ",tb1.G0C066 as tb1_G0C066"
        iStrSQL = iStrSQL & ",tb1.G0C068 as tb1_G0C068"
        iStrSQL = iStrSQL & ",tb1.G0C069 as tb1_G0C069"
        iStrSQL = iStrSQL & ",tb1.G0C106 as tb1_G0C106"
        iStrSQL = iStrSQL & ",tb1.G0C071 as tb1_G0C071"
        iStrSQL = iStrSQL & ",tb1.G0C073 as tb1_G0C073"
        iStrSQL = iStrSQL & ",tb1.G0C074 as tb1_G0C074"

        ' GETUC02 block: it includes both the source columns for its two totals and the total
        ' columns G0C379 and G0C395 themselves, which the update overwrites.
        iStrSQL = iStrSQL & ",tb2.G0C372 as tb2_G0C372"
        iStrSQL = iStrSQL & ",tb2.G0C373 as tb2_G0C373"
        iStrSQL = iStrSQL & ",tb2.G0C374 as tb2_G0C374"
        iStrSQL = iStrSQL & ",tb2.G0C375 as tb2_G0C375"
        iStrSQL = iStrSQL & ",tb2.G0C376 as tb2_G0C376"
        iStrSQL = iStrSQL & ",tb2.G0C581 as tb2_G0C581"
        iStrSQL = iStrSQL & ",tb2.G0C377 as tb2_G0C377"
        iStrSQL = iStrSQL & ",tb2.G0C582 as tb2_G0C582"
        iStrSQL = iStrSQL & ",tb2.G0C378 as tb2_G0C378"
        iStrSQL = iStrSQL & ",tb2.G0C583 as tb2_G0C583"
        iStrSQL = iStrSQL & ",tb2.G0C379 as tb2_G0C379"
        iStrSQL = iStrSQL & ",tb2.G0C380 as tb2_G0C380"
        iStrSQL = iStrSQL & ",tb2.G0C381 as tb2_G0C381"
        iStrSQL = iStrSQL & ",tb2.G0C382 as tb2_G0C382"
        iStrSQL = iStrSQL & ",tb2.G0C383 as tb2_G0C383"
        iStrSQL = iStrSQL & ",tb2.G0C384 as tb2_G0C384"
        iStrSQL = iStrSQL & ",tb2.G0C385 as tb2_G0C385"
        iStrSQL = iStrSQL & ",tb2.G0C386 as tb2_G0C386"
        iStrSQL = iStrSQL & ",tb2.G0C387 as tb2_G0C387"
        iStrSQL = iStrSQL & ",tb2.G0C388 as tb2_G0C388"
        iStrSQL = iStrSQL & ",tb2.G0C389 as tb2_G0C389"
        iStrSQL = iStrSQL & ",tb2.G0C390 as tb2_G0C390"
        iStrSQL = iStrSQL & ",tb2.G0C391 as tb2_G0C391"
        iStrSQL = iStrSQL & ",tb2.G0C392 as tb2_G0C392"
        iStrSQL = iStrSQL & ",tb2.G0C584 as tb2_G0C584"
        iStrSQL = iStrSQL & ",tb2.G0C393 as tb2_G0C393"
        iStrSQL = iStrSQL & ",tb2.G0C585 as tb2_G0C585"
        iStrSQL = iStrSQL & ",tb2.G0C394 as tb2_G0C394"
        iStrSQL = iStrSQL & ",tb2.G0C586 as tb2_G0C586"
        iStrSQL = iStrSQL & ",tb2.G0C395 as tb2_G0C395"

        ' GETUC03 block, with the same shape as the GETUC02 block: sources for two totals plus the
        ' totals G0C403 and G0C419.
        iStrSQL = iStrSQL & ",tb3.G0C396 as tb3_G0C396"
        iStrSQL = iStrSQL & ",tb3.G0C397 as tb3_G0C397"
        iStrSQL = iStrSQL & ",tb3.G0C398 as tb3_G0C398"
        iStrSQL = iStrSQL & ",tb3.G0C399 as tb3_G0C399"
        iStrSQL = iStrSQL & ",tb3.G0C400 as tb3_G0C400"
        iStrSQL = iStrSQL & ",tb3.G0C587 as tb3_G0C587"
        iStrSQL = iStrSQL & ",tb3.G0C401 as tb3_G0C401"
        iStrSQL = iStrSQL & ",tb3.G0C588 as tb3_G0C588"
        iStrSQL = iStrSQL & ",tb3.G0C402 as tb3_G0C402"
        iStrSQL = iStrSQL & ",tb3.G0C589 as tb3_G0C589"
        iStrSQL = iStrSQL & ",tb3.G0C403 as tb3_G0C403"
        iStrSQL = iStrSQL & ",tb3.G0C404 as tb3_G0C404"
        iStrSQL = iStrSQL & ",tb3.G0C405 as tb3_G0C405"
        iStrSQL = iStrSQL & ",tb3.G0C406 as tb3_G0C406"
        iStrSQL = iStrSQL & ",tb3.G0C407 as tb3_G0C407"
        iStrSQL = iStrSQL & ",tb3.G0C408 as tb3_G0C408"
        iStrSQL = iStrSQL & ",tb3.G0C409 as tb3_G0C409"
        iStrSQL = iStrSQL & ",tb3.G0C410 as tb3_G0C410"
        iStrSQL = iStrSQL & ",tb3.G0C411 as tb3_G0C411"
        iStrSQL = iStrSQL & ",tb3.G0C412 as tb3_G0C412"
        iStrSQL = iStrSQL & ",tb3.G0C413 as tb3_G0C413"
        iStrSQL = iStrSQL & ",tb3.G0C414 as tb3_G0C414"
        iStrSQL = iStrSQL & ",tb3.G0C415 as tb3_G0C415"
        iStrSQL = iStrSQL & ",tb3.G0C416 as tb3_G0C416"
        iStrSQL = iStrSQL & ",tb3.G0C590 as tb3_G0C590"
        iStrSQL = iStrSQL & ",tb3.G0C417 as tb3_G0C417"
        iStrSQL = iStrSQL & ",tb3.G0C591 as tb3_G0C591"
        iStrSQL = iStrSQL & ",tb3.G0C418 as tb3_G0C418"
        iStrSQL = iStrSQL & ",tb3.G0C592 as tb3_G0C592"
        iStrSQL = iStrSQL & ",tb3.G0C419 as tb3_G0C419"

        ' GETUC04 block: sources for the totals G0C425 and G0C437, and the columns G0C426 to
        ' G0C431 that the update clears.
        iStrSQL = iStrSQL & ",tb4.G0C420 as tb4_G0C420"
        iStrSQL = iStrSQL & ",tb4.G0C421 as tb4_G0C421"
        iStrSQL = iStrSQL & ",tb4.G0C422 as tb4_G0C422"
        iStrSQL = iStrSQL & ",tb4.G0C423 as tb4_G0C423"
        iStrSQL = iStrSQL & ",tb4.G0C593 as tb4_G0C593"
        iStrSQL = iStrSQL & ",tb4.G0C424 as tb4_G0C424"
        iStrSQL = iStrSQL & ",tb4.G0C594 as tb4_G0C594"
        iStrSQL = iStrSQL & ",tb4.G0C425 as tb4_G0C425"
        iStrSQL = iStrSQL & ",tb4.G0C426 as tb4_G0C426"
        iStrSQL = iStrSQL & ",tb4.G0C427 as tb4_G0C427"
        iStrSQL = iStrSQL & ",tb4.G0C428 as tb4_G0C428"
        iStrSQL = iStrSQL & ",tb4.G0C429 as tb4_G0C429"
        iStrSQL = iStrSQL & ",tb4.G0C430 as tb4_G0C430"
        iStrSQL = iStrSQL & ",tb4.G0C431 as tb4_G0C431"
        iStrSQL = iStrSQL & ",tb4.G0C432 as tb4_G0C432"
        iStrSQL = iStrSQL & ",tb4.G0C433 as tb4_G0C433"
        iStrSQL = iStrSQL & ",tb4.G0C434 as tb4_G0C434"
        iStrSQL = iStrSQL & ",tb4.G0C435 as tb4_G0C435"
        iStrSQL = iStrSQL & ",tb4.G0C595 as tb4_G0C595"
        iStrSQL = iStrSQL & ",tb4.G0C436 as tb4_G0C436"
        iStrSQL = iStrSQL & ",tb4.G0C596 as tb4_G0C596"
        iStrSQL = iStrSQL & ",tb4.G0C437 as tb4_G0C437"

        ' GETUC05 block: besides its own totals G0C572 and G0C580, several of these columns
        ' (G0C559, G0C560, G0C562, G0C563, G0C599 to G0C602) feed totals written into GETUC0.
        iStrSQL = iStrSQL & ",tb5.G0C559 as tb5_G0C559"
        iStrSQL = iStrSQL & ",tb5.G0C560 as tb5_G0C560"
        iStrSQL = iStrSQL & ",tb5.G0C561 as tb5_G0C561"
        iStrSQL = iStrSQL & ",tb5.G0C562 as tb5_G0C562"
        iStrSQL = iStrSQL & ",tb5.G0C563 as tb5_G0C563"
        iStrSQL = iStrSQL & ",tb5.G0C564 as tb5_G0C564"
        iStrSQL = iStrSQL & ",tb5.G0C565 as tb5_G0C565"
        iStrSQL = iStrSQL & ",tb5.G0C566 as tb5_G0C566"
        iStrSQL = iStrSQL & ",tb5.G0C567 as tb5_G0C567"
        iStrSQL = iStrSQL & ",tb5.G0C568 as tb5_G0C568"
        iStrSQL = iStrSQL & ",tb5.G0C569 as tb5_G0C569"
        iStrSQL = iStrSQL & ",tb5.G0C570 as tb5_G0C570"
        iStrSQL = iStrSQL & ",tb5.G0C571 as tb5_G0C571"
        iStrSQL = iStrSQL & ",tb5.G0C572 as tb5_G0C572"
        iStrSQL = iStrSQL & ",tb5.G0C573 as tb5_G0C573"
        iStrSQL = iStrSQL & ",tb5.G0C574 as tb5_G0C574"
        iStrSQL = iStrSQL & ",tb5.G0C575 as tb5_G0C575"
        iStrSQL = iStrSQL & ",tb5.G0C576 as tb5_G0C576"
        iStrSQL = iStrSQL & ",tb5.G0C577 as tb5_G0C577"
        iStrSQL = iStrSQL & ",tb5.G0C578 as tb5_G0C578"
        iStrSQL = iStrSQL & ",tb5.G0C579 as tb5_G0C579"
        iStrSQL = iStrSQL & ",tb5.G0C580 as tb5_G0C580"
        iStrSQL = iStrSQL & ",tb5.G0C597 as tb5_G0C597"
        iStrSQL = iStrSQL & ",tb5.G0C598 as tb5_G0C598"
        iStrSQL = iStrSQL & ",tb5.G0C599 as tb5_G0C599"
        iStrSQL = iStrSQL & ",tb5.G0C600 as tb5_G0C600"
        iStrSQL = iStrSQL & ",tb5.G0C601 as tb5_G0C601"
        iStrSQL = iStrSQL & ",tb5.G0C602 as tb5_G0C602"

        ' GETUC0 drives the query, and each other table joins to it on the same three key columns.
        iStrSQL = iStrSQL & " from GETUC0 as tb1"
        ' Inner joins mean that a key present in GETUC0 but missing from any other table yields no
        ' row. In that case nothing is updated in any of the five tables, yet the function still
        ' returns True. If a key matches several rows in one table, the join returns every
        ' combination, so the same row can be updated more than once.
        iStrSQL = iStrSQL & " inner join GETUC02 as tb2 on tb1.TUKI =  tb2.TUKI and tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD"
        iStrSQL = iStrSQL & " inner join GETUC03 as tb3 on tb1.TUKI =  tb3.TUKI and tb1.TCD =  tb3.TCD and tb1.HCD =  tb3.HCD"
        iStrSQL = iStrSQL & " inner join GETUC04 as tb4 on tb1.TUKI =  tb4.TUKI and tb1.TCD =  tb4.TCD and tb1.HCD =  tb4.HCD"
        iStrSQL = iStrSQL & " inner join GETUC05 as tb5 on tb1.TUKI =  tb5.TUKI and tb1.TCD =  tb5.TCD and tb1.HCD =  tb5.HCD"

        ' The key values are embedded as literals. YearMonth goes inside quotes with each
        ' apostrophe doubled, so A'B becomes 'A''B' and stays one string literal. PrefectureCode
        ' and InsurerNumber are appended unquoted through ToString.
        iStrSQL = iStrSQL & " where tb1.TUKI = '" & Replace(CStr(YearMonth), "'", "''") & "' and tb1.TCD = " & PrefectureCode.ToString() & " and tb1.HCD = " & InsurerNumber.ToString() & ";"

        ' Everything from running the query through the last update shares one handler, so a
        ' failure at any step ends the whole run at that point.
        Try
            ' ExecuteSql2 on the class's _database returns the OdbcDataReader that this method
            ' then owns and disposes in Finally.
            iReader = _database.ExecuteSql2(iStrSQL)

            ' This test only skips the loop. With no rows, Read would return False on its first
            ' call anyway, so both paths reach the True assignment.
            If iReader.HasRows = True Then
                ' One iteration per joined row: all five updates for that row are sent before the
                ' reader advances to the next row.
                Do While iReader.Read

                    ' CDec converts each field to Decimal. A DBNull in any of these columns raises
                    ' InvalidCastException, which stops the loop at that row and is rethrown by
                    ' the Catch below.
                    Dim w_tb1_G0C031 As Decimal = CDec(iReader("tb1_G0C031"))
                    Dim w_tb1_G0C032 As Decimal = CDec(iReader("tb1_G0C032"))
                    Dim w_tb1_G0C033 As Decimal = CDec(iReader("tb1_G0C033"))
                    Dim w_tb1_G0C034 As Decimal = CDec(iReader("tb1_G0C034"))
                    ' GETUC05 values are read alongside GETUC0 values because each of the four
                    ' GETUC0 totals includes two GETUC05 columns.
                    Dim w_tb5_G0C559 As Decimal = CDec(iReader("tb5_G0C559"))
                    Dim w_tb1_G0C035 As Decimal = CDec(iReader("tb1_G0C035"))
                    Dim w_tb5_G0C560 As Decimal = CDec(iReader("tb5_G0C560"))
                    Dim w_tb1_G0C043 As Decimal = CDec(iReader("tb1_G0C043"))
                    Dim w_tb1_G0C044 As Decimal = CDec(iReader("tb1_G0C044"))
                    Dim w_tb1_G0C045 As Decimal = CDec(iReader("tb1_G0C045"))
                    Dim w_tb1_G0C046 As Decimal = CDec(iReader("tb1_G0C046"))
                    Dim w_tb5_G0C562 As Decimal = CDec(iReader("tb5_G0C562"))
                    Dim w_tb1_G0C047 As Decimal = CDec(iReader("tb1_G0C047"))
                    Dim w_tb5_G0C563 As Decimal = CDec(iReader("tb5_G0C563"))
                    Dim w_tb5_G0C565 As Decimal = CDec(iReader("tb5_G0C565"))
                    Dim w_tb5_G0C566 As Decimal = CDec(iReader("tb5_G0C566"))
                    Dim w_tb5_G0C567 As Decimal = CDec(iReader("tb5_G0C567"))
                    Dim w_tb5_G0C568 As Decimal = CDec(iReader("tb5_G0C568"))
                    Dim w_tb5_G0C569 As Decimal = CDec(iReader("tb5_G0C569"))
                    Dim w_tb5_G0C570 As Decimal = CDec(iReader("tb5_G0C570"))
                    Dim w_tb5_G0C571 As Decimal = CDec(iReader("tb5_G0C571"))
                    Dim w_tb5_G0C573 As Decimal = CDec(iReader("tb5_G0C573"))
                    Dim w_tb5_G0C574 As Decimal = CDec(iReader("tb5_G0C574"))
                    Dim w_tb5_G0C575 As Decimal = CDec(iReader("tb5_G0C575"))
                    Dim w_tb5_G0C576 As Decimal = CDec(iReader("tb5_G0C576"))
                    Dim w_tb5_G0C577 As Decimal = CDec(iReader("tb5_G0C577"))
                    Dim w_tb5_G0C578 As Decimal = CDec(iReader("tb5_G0C578"))
                    Dim w_tb5_G0C579 As Decimal = CDec(iReader("tb5_G0C579"))
                    ' GETUC02 inputs, in two groups of seven; each group is summed into one
                    ' GETUC02 total.
                    Dim w_tb2_G0C375 As Decimal = CDec(iReader("tb2_G0C375"))
                    Dim w_tb2_G0C376 As Decimal = CDec(iReader("tb2_G0C376"))
                    Dim w_tb2_G0C581 As Decimal = CDec(iReader("tb2_G0C581"))
                    Dim w_tb2_G0C377 As Decimal = CDec(iReader("tb2_G0C377"))
                    Dim w_tb2_G0C582 As Decimal = CDec(iReader("tb2_G0C582"))
                    Dim w_tb2_G0C378 As Decimal = CDec(iReader("tb2_G0C378"))
                    Dim w_tb2_G0C583 As Decimal = CDec(iReader("tb2_G0C583"))
                    Dim w_tb2_G0C391 As Decimal = CDec(iReader("tb2_G0C391"))
                    Dim w_tb2_G0C392 As Decimal = CDec(iReader("tb2_G0C392"))
                    Dim w_tb2_G0C584 As Decimal = CDec(iReader("tb2_G0C584"))
                    Dim w_tb2_G0C393 As Decimal = CDec(iReader("tb2_G0C393"))
                    Dim w_tb2_G0C585 As Decimal = CDec(iReader("tb2_G0C585"))
                    Dim w_tb2_G0C394 As Decimal = CDec(iReader("tb2_G0C394"))
                    Dim w_tb2_G0C586 As Decimal = CDec(iReader("tb2_G0C586"))
                    ' GETUC03 inputs, in two groups of seven, feeding G0C403 and G0C419.
                    Dim w_tb3_G0C399 As Decimal = CDec(iReader("tb3_G0C399"))
                    Dim w_tb3_G0C400 As Decimal = CDec(iReader("tb3_G0C400"))
                    Dim w_tb3_G0C587 As Decimal = CDec(iReader("tb3_G0C587"))
                    Dim w_tb3_G0C401 As Decimal = CDec(iReader("tb3_G0C401"))
                    Dim w_tb3_G0C588 As Decimal = CDec(iReader("tb3_G0C588"))
                    Dim w_tb3_G0C402 As Decimal = CDec(iReader("tb3_G0C402"))
                    Dim w_tb3_G0C589 As Decimal = CDec(iReader("tb3_G0C589"))
                    Dim w_tb3_G0C415 As Decimal = CDec(iReader("tb3_G0C415"))
                    Dim w_tb3_G0C416 As Decimal = CDec(iReader("tb3_G0C416"))
                    Dim w_tb3_G0C590 As Decimal = CDec(iReader("tb3_G0C590"))
                    Dim w_tb3_G0C417 As Decimal = CDec(iReader("tb3_G0C417"))
                    Dim w_tb3_G0C591 As Decimal = CDec(iReader("tb3_G0C591"))
                    Dim w_tb3_G0C418 As Decimal = CDec(iReader("tb3_G0C418"))
                    Dim w_tb3_G0C592 As Decimal = CDec(iReader("tb3_G0C592"))
                    ' GETUC04 inputs, in two groups of seven, feeding G0C425 and G0C437.
                    Dim w_tb4_G0C420 As Decimal = CDec(iReader("tb4_G0C420"))
                    Dim w_tb4_G0C421 As Decimal = CDec(iReader("tb4_G0C421"))
                    Dim w_tb4_G0C422 As Decimal = CDec(iReader("tb4_G0C422"))
                    Dim w_tb4_G0C423 As Decimal = CDec(iReader("tb4_G0C423"))
                    Dim w_tb4_G0C593 As Decimal = CDec(iReader("tb4_G0C593"))
                    Dim w_tb4_G0C424 As Decimal = CDec(iReader("tb4_G0C424"))
                    Dim w_tb4_G0C594 As Decimal = CDec(iReader("tb4_G0C594"))
                    Dim w_tb4_G0C432 As Decimal = CDec(iReader("tb4_G0C432"))
                    Dim w_tb4_G0C433 As Decimal = CDec(iReader("tb4_G0C433"))
                    Dim w_tb4_G0C434 As Decimal = CDec(iReader("tb4_G0C434"))
                    Dim w_tb4_G0C435 As Decimal = CDec(iReader("tb4_G0C435"))
                    Dim w_tb4_G0C595 As Decimal = CDec(iReader("tb4_G0C595"))
                    Dim w_tb4_G0C436 As Decimal = CDec(iReader("tb4_G0C436"))
                    Dim w_tb4_G0C596 As Decimal = CDec(iReader("tb4_G0C596"))
                    ' Inputs for the two five-term GETUC0 totals, G0C069 and G0C074, mixing GETUC0
                    ' and GETUC05 columns.
                    Dim w_tb1_G0C105 As Decimal = CDec(iReader("tb1_G0C105"))
                    Dim w_tb1_G0C066 As Decimal = CDec(iReader("tb1_G0C066"))
                    Dim w_tb5_G0C599 As Decimal = CDec(iReader("tb5_G0C599"))
                    Dim w_tb5_G0C600 As Decimal = CDec(iReader("tb5_G0C600"))
                    Dim w_tb1_G0C068 As Decimal = CDec(iReader("tb1_G0C068"))
                    Dim w_tb1_G0C106 As Decimal = CDec(iReader("tb1_G0C106"))
                    Dim w_tb1_G0C071 As Decimal = CDec(iReader("tb1_G0C071"))
                    Dim w_tb5_G0C601 As Decimal = CDec(iReader("tb5_G0C601"))
                    Dim w_tb5_G0C602 As Decimal = CDec(iReader("tb5_G0C602"))
                    Dim w_tb1_G0C073 As Decimal = CDec(iReader("tb1_G0C073"))


                    ' The GETUC0 update clears a long run of columns and rewrites four totals.
                    ' Each value is concatenated into the statement as literal text, and & 0
                    ' contributes the text 0.
                    iStrSQL = "UPDATE GETUC0 SET "
                    iStrSQL = iStrSQL & " G0C348 =  " & 0
                    iStrSQL = iStrSQL & ",G0C349 =  " & 0
                    iStrSQL = iStrSQL & ",G0C350 =  " & 0
                    iStrSQL = iStrSQL & ",G0C151 =  " & 0
                    iStrSQL = iStrSQL & ",G0C154 =  " & 0
                    ' The total is G0C031 to G0C035 plus GETUC05 G0C559 and G0C560. For example,
                    ' 10, 20, 30, 40, 50 with 1 and 2 gives 153. None of the seven source columns
                    ' is in the cleared set, so the sources keep their values.
                    iStrSQL = iStrSQL & ",G0C036 =  " & w_tb1_G0C031 + w_tb1_G0C032 + w_tb1_G0C033 + w_tb1_G0C034 + w_tb1_G0C035 + w_tb5_G0C559 + w_tb5_G0C560
                    iStrSQL = iStrSQL & ",G0C351 =  " & 0
                    iStrSQL = iStrSQL & ",G0C352 =  " & 0
                    iStrSQL = iStrSQL & ",G0C353 =  " & 0
                    iStrSQL = iStrSQL & ",G0C037 =  " & 0
                    iStrSQL = iStrSQL & ",G0C038 =  " & 0
                    iStrSQL = iStrSQL & ",G0C152 =  " & 0
                    iStrSQL = iStrSQL & ",G0C039 =  " & 0
                    iStrSQL = iStrSQL & ",G0C040 =  " & 0
                    iStrSQL = iStrSQL & ",G0C041 =  " & 0
                    iStrSQL = iStrSQL & ",G0C155 =  " & 0
                    iStrSQL = iStrSQL & ",G0C042 =  " & 0
                    iStrSQL = iStrSQL & ",G0C354 =  " & 0
                    iStrSQL = iStrSQL & ",G0C355 =  " & 0
                    iStrSQL = iStrSQL & ",G0C356 =  " & 0
                    iStrSQL = iStrSQL & ",G0C153 =  " & 0
                    iStrSQL = iStrSQL & ",G0C156 =  " & 0
                    ' Built the same way from G0C043 to G0C047 plus GETUC05 G0C562 and G0C563. The
                    ' old G0C048 value is not an input, so it is replaced, not added to.
                    iStrSQL = iStrSQL & ",G0C048 =  " & w_tb1_G0C043 + w_tb1_G0C044 + w_tb1_G0C045 + w_tb1_G0C046 + w_tb1_G0C047 + w_tb5_G0C562 + w_tb5_G0C563
                    iStrSQL = iStrSQL & ",G0C357 =  " & 0
                    iStrSQL = iStrSQL & ",G0C358 =  " & 0
                    iStrSQL = iStrSQL & ",G0C049 =  " & 0
                    iStrSQL = iStrSQL & ",G0C050 =  " & 0
                    iStrSQL = iStrSQL & ",G0C051 =  " & 0
                    iStrSQL = iStrSQL & ",G0C052 =  " & 0
                    iStrSQL = iStrSQL & ",G0C053 =  " & 0
                    iStrSQL = iStrSQL & ",G0C359 =  " & 0
                    iStrSQL = iStrSQL & ",G0C360 =  " & 0
                    iStrSQL = iStrSQL & ",G0C054 =  " & 0
                    iStrSQL = iStrSQL & ",G0C055 =  " & 0
                    iStrSQL = iStrSQL & ",G0C056 =  " & 0
                    iStrSQL = iStrSQL & ",G0C057 =  " & 0
                    iStrSQL = iStrSQL & ",G0C058 =  " & 0
                    iStrSQL = iStrSQL & ",G0C361 =  " & 0
                    iStrSQL = iStrSQL & ",G0C362 =  " & 0
                    iStrSQL = iStrSQL & ",G0C059 =  " & 0
                    iStrSQL = iStrSQL & ",G0C060 =  " & 0
                    iStrSQL = iStrSQL & ",G0C061 =  " & 0
                    iStrSQL = iStrSQL & ",G0C062 =  " & 0
                    iStrSQL = iStrSQL & ",G0C063 =  " & 0
                    iStrSQL = iStrSQL & ",G0C363 =  " & 0
                    iStrSQL = iStrSQL & ",G0C364 =  " & 0
                    iStrSQL = iStrSQL & ",G0C365 =  " & 0
                    iStrSQL = iStrSQL & ",G0C157 =  " & 0
                    iStrSQL = iStrSQL & ",G0C158 =  " & 0
                    iStrSQL = iStrSQL & ",G0C159 =  " & 0
                    iStrSQL = iStrSQL & ",G0C160 =  " & 0
                    iStrSQL = iStrSQL & ",G0C161 =  " & 0
                    iStrSQL = iStrSQL & ",G0C162 =  " & 0
                    iStrSQL = iStrSQL & ",G0C163 =  " & 0
                    iStrSQL = iStrSQL & ",G0C366 =  " & 0
                    iStrSQL = iStrSQL & ",G0C367 =  " & 0
                    iStrSQL = iStrSQL & ",G0C368 =  " & 0
                    iStrSQL = iStrSQL & ",G0C164 =  " & 0
                    iStrSQL = iStrSQL & ",G0C165 =  " & 0
                    iStrSQL = iStrSQL & ",G0C166 =  " & 0
                    iStrSQL = iStrSQL & ",G0C167 =  " & 0
                    iStrSQL = iStrSQL & ",G0C168 =  " & 0
                    iStrSQL = iStrSQL & ",G0C169 =  " & 0
                    iStrSQL = iStrSQL & ",G0C170 =  " & 0
                    iStrSQL = iStrSQL & ",G0C369 =  " & 0
                    iStrSQL = iStrSQL & ",G0C370 =  " & 0
                    iStrSQL = iStrSQL & ",G0C371 =  " & 0
                    iStrSQL = iStrSQL & ",G0C171 =  " & 0
                    iStrSQL = iStrSQL & ",G0C172 =  " & 0
                    iStrSQL = iStrSQL & ",G0C173 =  " & 0
                    iStrSQL = iStrSQL & ",G0C174 =  " & 0
                    iStrSQL = iStrSQL & ",G0C175 =  " & 0
                    iStrSQL = iStrSQL & ",G0C176 =  " & 0
                    iStrSQL = iStrSQL & ",G0C177 =  " & 0
                    ' Only five terms here: three GETUC0 columns and two GETUC05 columns. For
                    ' example, 100 + 200 + 300 + 4 + 5 writes 609.
                    iStrSQL = iStrSQL & ",G0C069 =  " & w_tb1_G0C105 + w_tb1_G0C066 + w_tb1_G0C068 + w_tb5_G0C599 + w_tb5_G0C600
                    ' The parallel five-term total from G0C106, G0C071 and G0C073 plus GETUC05
                    ' G0C601 and G0C602.
                    iStrSQL = iStrSQL & ",G0C074 =  " & w_tb1_G0C106 + w_tb1_G0C071 + w_tb1_G0C073 + w_tb5_G0C601 + w_tb5_G0C602
                    ' The WHERE clause limits the update to rows whose PKSEQ equals the joined
                    ' GETUC0 row's value, appended as the reader returns it.
                    iStrSQL += " where PKSEQ = " & iReader("tb1_PKSEQ") & ";"
                    ' Nothing from this call is inspected. Only an exception stops the loop, so an
                    ' update that matches no row passes unnoticed here.
                    _database.ExecuteSql(iStrSQL)

                    ' The GETUC02 update clears G0C372 to G0C374 and G0C380 to G0C390, and
                    ' rewrites the two totals G0C379 and G0C395.
                    iStrSQL = "UPDATE GETUC02 SET "
                    iStrSQL = iStrSQL & " G0C372 =  " & 0
                    iStrSQL = iStrSQL & ",G0C373 =  " & 0
                    iStrSQL = iStrSQL & ",G0C374 =  " & 0
                    ' The seven-term sum of G0C375 to G0C378 and G0C581 to G0C583. For example, 1
                    ' through 7 across those columns writes 28.
                    iStrSQL = iStrSQL & ",G0C379 =  " & w_tb2_G0C375 + w_tb2_G0C376 + w_tb2_G0C377 + w_tb2_G0C378 + w_tb2_G0C581 + w_tb2_G0C582 + w_tb2_G0C583
                    iStrSQL = iStrSQL & ",G0C380 =  " & 0
                    iStrSQL = iStrSQL & ",G0C381 =  " & 0
                    iStrSQL = iStrSQL & ",G0C382 =  " & 0
                    iStrSQL = iStrSQL & ",G0C383 =  " & 0
                    iStrSQL = iStrSQL & ",G0C384 =  " & 0
                    iStrSQL = iStrSQL & ",G0C385 =  " & 0
                    iStrSQL = iStrSQL & ",G0C386 =  " & 0
                    iStrSQL = iStrSQL & ",G0C387 =  " & 0
                    iStrSQL = iStrSQL & ",G0C388 =  " & 0
                    iStrSQL = iStrSQL & ",G0C389 =  " & 0
                    iStrSQL = iStrSQL & ",G0C390 =  " & 0
                    ' The second GETUC02 total, from G0C391 to G0C394 and G0C584 to G0C586. None
                    ' of these is cleared by this statement.
                    iStrSQL = iStrSQL & ",G0C395 =  " & w_tb2_G0C391 + w_tb2_G0C392 + w_tb2_G0C393 + w_tb2_G0C394 + w_tb2_G0C584 + w_tb2_G0C585 + w_tb2_G0C586
                    ' Uses the GETUC02 PKSEQ from the same joined row, so each table's update
                    ' targets its own row rather than the GETUC0 key.
                    iStrSQL += " where PKSEQ = " & iReader("tb2_PKSEQ") & ";"
                    _database.ExecuteSql(iStrSQL)

                    ' The GETUC03 update has the same shape as GETUC02: three leading columns
                    ' cleared, one total, eleven columns cleared, then a second total.
                    iStrSQL = "UPDATE GETUC03 SET "
                    iStrSQL = iStrSQL & " G0C396 =  " & 0
                    iStrSQL = iStrSQL & ",G0C397 =  " & 0
                    iStrSQL = iStrSQL & ",G0C398 =  " & 0
                    ' The seven-term sum of G0C399 to G0C402 and G0C587 to G0C589, taken from the
                    ' values as selected.
                    iStrSQL = iStrSQL & ",G0C403 =  " & w_tb3_G0C399 + w_tb3_G0C400 + w_tb3_G0C401 + w_tb3_G0C402 + w_tb3_G0C587 + w_tb3_G0C588 + w_tb3_G0C589
                    iStrSQL = iStrSQL & ",G0C404 =  " & 0
                    iStrSQL = iStrSQL & ",G0C405 =  " & 0
                    iStrSQL = iStrSQL & ",G0C406 =  " & 0
                    iStrSQL = iStrSQL & ",G0C407 =  " & 0
                    iStrSQL = iStrSQL & ",G0C408 =  " & 0
                    iStrSQL = iStrSQL & ",G0C409 =  " & 0
                    iStrSQL = iStrSQL & ",G0C410 =  " & 0
                    iStrSQL = iStrSQL & ",G0C411 =  " & 0
                    iStrSQL = iStrSQL & ",G0C412 =  " & 0
                    iStrSQL = iStrSQL & ",G0C413 =  " & 0
                    iStrSQL = iStrSQL & ",G0C414 =  " & 0
                    ' The second GETUC03 total, from G0C415 to G0C418 and G0C590 to G0C592.
                    iStrSQL = iStrSQL & ",G0C419 =  " & w_tb3_G0C415 + w_tb3_G0C416 + w_tb3_G0C417 + w_tb3_G0C418 + w_tb3_G0C590 + w_tb3_G0C591 + w_tb3_G0C592
                    iStrSQL += " where PKSEQ = " & iReader("tb3_PKSEQ") & ";"
                    _database.ExecuteSql(iStrSQL)

                    ' The GETUC04 update writes two totals and clears G0C426 to G0C431 between
                    ' them, with no cleared columns before the first total.
                    iStrSQL = "UPDATE GETUC04 SET "
                    ' G0C420 to G0C424 plus G0C593 and G0C594. For example, 5, 5, 5, 5, 5, 1, 1
                    ' writes 27.
                    iStrSQL = iStrSQL & " G0C425 =  " & w_tb4_G0C420 + w_tb4_G0C421 + w_tb4_G0C422 + w_tb4_G0C423 + w_tb4_G0C424 + w_tb4_G0C593 + w_tb4_G0C594
                    iStrSQL = iStrSQL & ",G0C426 =  " & 0
                    iStrSQL = iStrSQL & ",G0C427 =  " & 0
                    iStrSQL = iStrSQL & ",G0C428 =  " & 0
                    iStrSQL = iStrSQL & ",G0C429 =  " & 0
                    iStrSQL = iStrSQL & ",G0C430 =  " & 0
                    iStrSQL = iStrSQL & ",G0C431 =  " & 0
                    ' The second GETUC04 total, from G0C432 to G0C436 plus G0C595 and G0C596.
                    iStrSQL = iStrSQL & ",G0C437 =  " & w_tb4_G0C432 + w_tb4_G0C433 + w_tb4_G0C434 + w_tb4_G0C435 + w_tb4_G0C436 + w_tb4_G0C595 + w_tb4_G0C596
                    iStrSQL += " where PKSEQ = " & iReader("tb4_PKSEQ") & ";"
                    _database.ExecuteSql(iStrSQL)

                    ' The GETUC05 update only rewrites two totals and clears nothing. It runs
                    ' last, but the GETUC0 totals above already used the GETUC05 values read
                    ' before any update.
                    iStrSQL = "UPDATE GETUC05 SET "
                    ' The sum of the seven consecutive columns G0C565 to G0C571. For example,
                    ' values 1 through 7 write 28.
                    iStrSQL = iStrSQL & " G0C572 =  " & w_tb5_G0C565 + w_tb5_G0C566 + w_tb5_G0C567 + w_tb5_G0C568 + w_tb5_G0C569 + w_tb5_G0C570 + w_tb5_G0C571
                    ' The sum of the seven consecutive columns G0C573 to G0C579, written to
                    ' G0C580.
                    iStrSQL = iStrSQL & ",G0C580 =  " & w_tb5_G0C573 + w_tb5_G0C574 + w_tb5_G0C575 + w_tb5_G0C576 + w_tb5_G0C577 + w_tb5_G0C578 + w_tb5_G0C579
                    iStrSQL += " where PKSEQ = " & iReader("tb5_PKSEQ") & ";"
                    _database.ExecuteSql(iStrSQL)

                Loop
            End If
            ' Reached after the loop ends normally or when no rows matched. Any exception above
            ' skips this line.
            GC0更42 = True

            ' Leaves before the Catch. The Finally block still runs, so the reader is disposed on
            ' the success path too.
            Exit Function
        Catch ex As Exception
            ' The message is prefixed with the method name, and the original exception is kept as
            ' InnerException. Callers therefore see a failure as an exception, never as a False
            ' result.
            Throw New Exception("GC0更42 " & ex.Message, ex)
        Finally
            ' Runs on both success and failure. The Nothing check covers the case where
            ' ExecuteSql2 threw before the reader was assigned.
            If iReader IsNot Nothing Then iReader.Dispose()
        End Try
    End Function

End Class
