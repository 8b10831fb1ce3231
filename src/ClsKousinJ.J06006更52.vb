' Recalculates the summary columns of each JISY07002B row that matches the class's FiscalYear and
' PrefectureNumber, covering either the single InsurerNumber or every insurer whose master SEL
' flag is 1, depending on the gikbn1 argument. For each selected row it reads nine-column salary
' groups from the row itself and gets further amounts from Refer2 against JISY0833, JISY0834 and
' JISY07001B, using filters built from the row's NENDO, TCD and HCD. It then writes the derived
' totals back with one UPDATE per row, keyed on PKSEQ. All database work goes through the shared
' _database object: ExecuteSql2 opens the reader and ExecuteSql runs each update.
Imports System.Data.Odbc


Partial Public Class ClsKousinJ

    '更新処理52
    Public Function J06006更52(ByVal gikbn1 As Integer) As Boolean

        ' Declared outside the Try so the Finally block can dispose the reader on both the success
        ' path and the failure path.
        Dim dr52 As OdbcDataReader = Nothing
        ' Set to True only after every row has been processed. Any exception is rethrown in the
        ' Catch, so the function either returns True or throws; it never returns False to the
        ' caller.
        Dim flag_success As Boolean = False
        ' The SELECT gives every column a tb1_ alias, and each dr52(...) lookup below uses that
        ' alias, so renaming a column here means changing the matching reader index as well.
        Dim strSQL52 As String = ""
        ' Rebuilt from scratch for every row read, so each UPDATE holds only the current row's
        ' values and its own PKSEQ condition.
        Dim strUpdate52 As String = ""

        ' Many of the selected columns are never read back below, but the aliases that are read
        ' must stay in this list, or the reader lookup fails at run time and the Catch turns that
        ' failure into an exception.
        strSQL52 = "select " _
        & " tb1.PKSEQ as tb1_PKSEQ" _
        & ",tb1.NENDO as tb1_NENDO" _
        & ",tb1.TUKI as tb1_TUKI" _
        & ",tb1.TCD as tb1_TCD" _
        & ",tb1.HCD as tb1_HCD" _
        & ",tb1.DIV as tb1_DIV" _
        & ",tb1.CHKKEY as tb1_CHKKEY" _
        & ",tb1.J3021 as tb1_J3021" _
        & ",tb1.J3031 as tb1_J3031" _
        & ",tb1.J300101 as tb1_J300101" _
        & ",tb1.J300102 as tb1_J300102" _
        & ",tb1.J300103 as tb1_J300103" _
        & ",tb1.J300104 as tb1_J300104" _
        & ",tb1.J300105 as tb1_J300105" _
        & ",tb1.J300106 as tb1_J300106" _
        & ",tb1.J300107 as tb1_J300107" _
        & ",tb1.J300108 as tb1_J300108" _
        & ",tb1.J300109 as tb1_J300109" _
        & ",tb1.J300201 as tb1_J300201" _
        & ",tb1.J300202 as tb1_J300202" _
        & ",tb1.J300203 as tb1_J300203" _
        & ",tb1.J300204 as tb1_J300204" _
        & ",tb1.J300205 as tb1_J300205" _
        & ",tb1.J300206 as tb1_J300206" _
        & ",tb1.J300207 as tb1_J300207" _
        & ",tb1.J300208 as tb1_J300208" _
        & ",tb1.J300209 as tb1_J300209" _
        & ",tb1.J300301 as tb1_J300301" _
        & ",tb1.J300302 as tb1_J300302" _
        & ",tb1.J300303 as tb1_J300303" _
        & ",tb1.J300304 as tb1_J300304" _
        & ",tb1.J300305 as tb1_J300305" _
        & ",tb1.J300306 as tb1_J300306" _
        & ",tb1.J300307 as tb1_J300307" _
        & ",tb1.J300308 as tb1_J300308" _
        & ",tb1.J300309 as tb1_J300309" _
        & ",tb1.J300401 as tb1_J300401" _
        & ",tb1.J300402 as tb1_J300402" _
        & ",tb1.J300403 as tb1_J300403" _
        & ",tb1.J300404 as tb1_J300404" _
        & ",tb1.J300405 as tb1_J300405" _
        & ",tb1.J300406 as tb1_J300406" _
        & ",tb1.J300407 as tb1_J300407" _
        & ",tb1.J300408 as tb1_J300408" _
        & ",tb1.J300409 as tb1_J300409" _
        & ",tb1.J304001 as tb1_J304001" _
        & ",tb1.J304002 as tb1_J304002" _
        & ",tb1.J304003 as tb1_J304003" _
        & ",tb1.J304004 as tb1_J304004" _
        & ",tb1.J304005 as tb1_J304005" _
        & ",tb1.J304006 as tb1_J304006" _
        & ",tb1.J304007 as tb1_J304007" _
        & ",tb1.J304008 as tb1_J304008" _
        & ",tb1.J304009 as tb1_J304009" _
        & ",tb1.J304101 as tb1_J304101" _
        & ",tb1.J304102 as tb1_J304102" _
        & ",tb1.J304103 as tb1_J304103" _
        & ",tb1.J304104 as tb1_J304104" _
        & ",tb1.J304105 as tb1_J304105" _
        & ",tb1.J304106 as tb1_J304106" _
        & ",tb1.J304107 as tb1_J304107" _
        & ",tb1.J304108 as tb1_J304108" _
        & ",tb1.J304109 as tb1_J304109" _
        & ",tb1.J304401 as tb1_J304401" _
        & ",tb1.J304402 as tb1_J304402" _
        & ",tb1.J304403 as tb1_J304403" _
        & ",tb1.J304404 as tb1_J304404" _
        & ",tb1.J304405 as tb1_J304405" _
        & ",tb1.J304406 as tb1_J304406" _
        & ",tb1.J304407 as tb1_J304407" _
        & ",tb1.J304408 as tb1_J304408" _
        & ",tb1.J304409 as tb1_J304409" _
        & ",tb1.J304501 as tb1_J304501" _
        & ",tb1.J304502 as tb1_J304502" _
        & ",tb1.J304503 as tb1_J304503" _
        & ",tb1.J304504 as tb1_J304504" _
        & ",tb1.J304505 as tb1_J304505" _
        & ",tb1.J304506 as tb1_J304506" _
        & ",tb1.J304507 as tb1_J304507" _
        & ",tb1.J304508 as tb1_J304508" _
        & ",tb1.J304509 as tb1_J304509" _
        & ",tb1.J3201 as tb1_J3201" _
        & ",tb1.J3205 as tb1_J3205" _
        & ",tb1.J3211 as tb1_J3211" _
        & ",tb1.J3215 as tb1_J3215" _
        & ",tb1.J4021 as tb1_J4021" _
        & ",tb1.J4031 as tb1_J4031" _
        & ",tb1.J400101 as tb1_J400101" _
        & ",tb1.J400102 as tb1_J400102" _
        & ",tb1.J400103 as tb1_J400103" _
        & ",tb1.J400104 as tb1_J400104" _
        & ",tb1.J400105 as tb1_J400105" _
        & ",tb1.J400106 as tb1_J400106" _
        & ",tb1.J400107 as tb1_J400107" _
        & ",tb1.J400108 as tb1_J400108" _
        & ",tb1.J400109 as tb1_J400109" _
        & ",tb1.J400201 as tb1_J400201" _
        & ",tb1.J400202 as tb1_J400202" _
        & ",tb1.J400203 as tb1_J400203" _
        & ",tb1.J400204 as tb1_J400204" _
        & ",tb1.J400205 as tb1_J400205" _
        & ",tb1.J400206 as tb1_J400206" _
        & ",tb1.J400207 as tb1_J400207" _
        & ",tb1.J400208 as tb1_J400208" _
        & ",tb1.J400209 as tb1_J400209" _
        & ",tb1.J400301 as tb1_J400301" _
        & ",tb1.J400302 as tb1_J400302" _
        & ",tb1.J400303 as tb1_J400303" _
        & ",tb1.J400304 as tb1_J400304" _
        & ",tb1.J400305 as tb1_J400305" _
        & ",tb1.J400306 as tb1_J400306" _
        & ",tb1.J400307 as tb1_J400307" _
        & ",tb1.J400308 as tb1_J400308" _
        & ",tb1.J400309 as tb1_J400309" _
        & ",tb1.J400401 as tb1_J400401" _
        & ",tb1.J400402 as tb1_J400402" _
        & ",tb1.J400403 as tb1_J400403" _
        & ",tb1.J400404 as tb1_J400404" _
        & ",tb1.J400405 as tb1_J400405" _
        & ",tb1.J400406 as tb1_J400406" _
        & ",tb1.J400407 as tb1_J400407" _
        & ",tb1.J400408 as tb1_J400408" _
        & ",tb1.J400409 as tb1_J400409" _
        & ",tb1.J404001 as tb1_J404001" _
        & ",tb1.J404002 as tb1_J404002" _
        & ",tb1.J404003 as tb1_J404003" _
        & ",tb1.J404004 as tb1_J404004" _
        & ",tb1.J404005 as tb1_J404005" _
        & ",tb1.J404006 as tb1_J404006" _
        & ",tb1.J404007 as tb1_J404007" _
        & ",tb1.J404008 as tb1_J404008" _
        & ",tb1.J404009 as tb1_J404009" _
        & ",tb1.J404101 as tb1_J404101" _
        & ",tb1.J404102 as tb1_J404102" _
        & ",tb1.J404103 as tb1_J404103" _
        & ",tb1.J404104 as tb1_J404104" _
        & ",tb1.J404105 as tb1_J404105" _
        & ",tb1.J404106 as tb1_J404106" _
        & ",tb1.J404107 as tb1_J404107" _
        & ",tb1.J404108 as tb1_J404108" _
        & ",tb1.J404109 as tb1_J404109" _
        & ",tb1.J404401 as tb1_J404401" _
        & ",tb1.J404402 as tb1_J404402" _
        & ",tb1.J404403 as tb1_J404403" _
        & ",tb1.J404404 as tb1_J404404" _
        & ",tb1.J404405 as tb1_J404405" _
        & ",tb1.J404406 as tb1_J404406" _
        & ",tb1.J404407 as tb1_J404407" _
        & ",tb1.J404408 as tb1_J404408" _
        & ",tb1.J404409 as tb1_J404409" _
        & ",tb1.J404501 as tb1_J404501" _
        & ",tb1.J404502 as tb1_J404502" _
        & ",tb1.J404503 as tb1_J404503" _
        & ",tb1.J404504 as tb1_J404504" _
        & ",tb1.J404505 as tb1_J404505" _
        & ",tb1.J404506 as tb1_J404506" _
        & ",tb1.J404507 as tb1_J404507" _
        & ",tb1.J404508 as tb1_J404508" _
        & ",tb1.J404509 as tb1_J404509" _
        & ",tb1.J4201 as tb1_J4201" _
        & ",tb1.J4205 as tb1_J4205" _
        & ",tb1.J4211 as tb1_J4211" _
        & ",tb1.J4215 as tb1_J4215" _
        & ",tb1.J5211 as tb1_J5211" _
        & ",tb1.J5215 as tb1_J5215" _
        & ",tb1.J1191 as tb1_J1191" _
        & ",tb1.J2191 as tb1_J2191" _
        & ",tb1.J3191 as tb1_J3191" _
        & ",tb1.J4191 as tb1_J4191" _
        & ",tb1.J5191 as tb1_J5191" _
        & " from JISY07002B as tb1"
        ' Values are joined straight into the SQL text: FiscalYear is quoted as a string, while
        ' the numbers are not. gikbn1 is written in as a literal, so the database chooses the mode
        ' itself. With 0 only HCD = InsurerNumber matches (for example InsurerNumber 12 selects
        ' just insurer 12). With 1 every HCD from 1 to 299 whose 保険者マスタ SEL is 1 matches. Any
        ' other value makes both branches false, and no rows are selected.
        strSQL52 += "  where tb1.NENDO =  '" & FiscalYear & "' " _
        & " and  tb1.TCD =  " & PrefectureNumber.ToString() & " " _
        & " and  ((tb1.HCD =  " & InsurerNumber.ToString() & " " & " and   " & gikbn1.ToString() & " = 0)" _
        & " or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1 " _
        & " and   " & gikbn1.ToString() & "= 1)) " _
        & " and  tb1.HCD between 001 and 299 "

        ' Every step, from reading to computing to updating, happens inside this block, so a
        ' failure on any row stops the loop. Rows already updated before the failure keep their
        ' new values.
        Try
            ' ExecuteSql2 returns an open OdbcDataReader over the rows selected above. The updates
            ' further down are issued while this reader is still open.
            dr52 = _database.ExecuteSql2(strSQL52)
            ' If no row matches, the loop is skipped and the function still reports success.
            If dr52.HasRows = True Then
                ' Each pass handles exactly one JISY07002B row: it reads that row's inputs,
                ' computes its totals and sends its UPDATE before the next Read.
                While dr52.Read()

                    '①決算書_トップ.年度
                    Dim G01年度 As Date = dr52("tb1_NENDO")

                    '②決算書_トップ.当期事業活動支出計の部
                    Dim G11 As Decimal = Refer2("JISY0833", "J0011-J0015+J0071-J0075+J0171-J0175", _
                                        "NENDO = '" & dr52("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr52("tb1_TCD") & " And " & "HCD" & " = " & dr52("tb1_HCD"), "")
                    '③決算書_トップ.当期資本的支出計の部
                    Dim G12 As Decimal = Refer2("JISY0833", "J0031-J0035+J0051-J0055+J0091-J0095+J0111-J0115+J0161-J0165", _
                                        "NENDO = '" & dr52("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr52("tb1_TCD") & " And " & "HCD" & " = " & dr52("tb1_HCD"), "")
                    '④決算書_給与.給与費明細書（地方公務員等共済組合負担金）
                    Dim GR01 As String = dr52("tb1_J300101")
                    ' Assigning the reader's Object value to a String uses implicit conversion, so
                    ' a NULL in these columns raises a cast error, which the Catch below reports.
                    Dim GR02 As String = dr52("tb1_J300102")
                    Dim GR03 As String = dr52("tb1_J300103")
                    Dim GR04 As String = dr52("tb1_J300104")
                    Dim GR05 As String = dr52("tb1_J300105")
                    Dim GR06 As String = dr52("tb1_J300106")
                    Dim GR07 As String = dr52("tb1_J300107")
                    Dim GR08 As String = dr52("tb1_J300108")
                    Dim GR09 As String = dr52("tb1_J300109")
                    '④決算書_給与.給与費明細書（小計
                    Dim GF01 As Decimal = dr52("tb1_J304101")
                    ' The nine GF values feed both SIEN12SOKEI and the inline sum written to
                    ' J3201. These are two separate copies of the same sum, so changing one copy
                    ' without the other makes J3201 and J3211 disagree.
                    Dim GF02 As Decimal = dr52("tb1_J304102")
                    Dim GF03 As Decimal = dr52("tb1_J304103")
                    Dim GF04 As Decimal = dr52("tb1_J304104")
                    Dim GF05 As Decimal = dr52("tb1_J304105")
                    Dim GF06 As Decimal = dr52("tb1_J304106")
                    Dim GF07 As Decimal = dr52("tb1_J304107")
                    Dim GF08 As Decimal = dr52("tb1_J304108")
                    Dim GF09 As Decimal = dr52("tb1_J304109")
                    '④決算書_給与.給与費明細書（その他の法定福利費
                    Dim GD01 As Decimal = dr52("tb1_J304401")
                    ' These columns are converted to Decimal like the others. A NULL here aborts
                    ' the whole run in the same way as a NULL in the groups that feed the totals.
                    Dim GD02 As Decimal = dr52("tb1_J304402")
                    Dim GD03 As Decimal = dr52("tb1_J304403")
                    Dim GD04 As Decimal = dr52("tb1_J304404")
                    Dim GD05 As Decimal = dr52("tb1_J304405")
                    Dim GD06 As Decimal = dr52("tb1_J304406")
                    Dim GD07 As Decimal = dr52("tb1_J304407")
                    Dim GD08 As Decimal = dr52("tb1_J304408")
                    Dim GD09 As Decimal = dr52("tb1_J304409")
                    '④決算書_給与.給与費明細書（計）
                    Dim GT01 As Decimal = dr52("tb1_J304501")
                    ' The nine GT values make up the 日 figures. They feed SIEN13NITHEI and the
                    ' inline sum for J3205, following the same two-copy pattern as GF. For
                    ' example, nine values of 10 give 90 in both places.
                    Dim GT02 As Decimal = dr52("tb1_J304502")
                    Dim GT03 As Decimal = dr52("tb1_J304503")
                    Dim GT04 As Decimal = dr52("tb1_J304504")
                    Dim GT05 As Decimal = dr52("tb1_J304505")
                    Dim GT06 As Decimal = dr52("tb1_J304506")
                    Dim GT07 As Decimal = dr52("tb1_J304507")
                    Dim GT08 As Decimal = dr52("tb1_J304508")
                    Dim GT09 As Decimal = dr52("tb1_J304509")


                    '⑥決算書_トップ.当期事業活動支出計の部　給与費　補填財源充当額
                    '総額　計
                    Dim SIEN12SOKEI = GF01 + GF02 + GF03 + GF04 + GF05 + GF06 + GF07 + GF08 + GF09
                    '日　計
                    Dim SIEN13NITHEI = GT01 + GT02 + GT03 + GT04 + GT05 + GT06 + GT07 + GT08 + GT09

                    '⑦決算書_トップ.当期事業活動支出計の部　計
                    '総額　計
                    Dim SIEN21SOKEI = G11 + G12 + SIEN12SOKEI
                    '再掲　日　計
                    Dim SIEN22SOKEI = G11 + G12 + SIEN13NITHEI

                    '⑨決算書_トップ.当期資本的収入計の部　企業債
                    Dim SIKA31KIGYOSAI As Decimal = Refer2("JISY0834", "J0011-J0015+J0071-J0075+J0171-J0175", _
                                        "NENDO = '" & dr52("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr52("tb1_TCD") & " And " & "HCD" & " = " & dr52("tb1_HCD"), "")
                    '⑩決算書_トップ.当期資本的収入計の部　国（都道府県）補助金
                    Dim SIKA32KOKUTODOHUKEN As Decimal = Refer2("JISY0834", "J0031-J0035+J0051-J0055+J0091-J0095+J0111-J0115+J0161-J0165", _
                                        "NENDO = '" & dr52("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr52("tb1_TCD") & " And " & "HCD" & " = " & dr52("tb1_HCD"), "")
                    '⑪決算書_給与.給与費明細書（地方公務員等共済組合負担金）
                    Dim FR01 As String = dr52("tb1_J400101")
                    ' These are read as String in the same way as the GR group, so the same NULL
                    ' rule applies.
                    Dim FR02 As String = dr52("tb1_J400102")
                    Dim FR03 As String = dr52("tb1_J400103")
                    Dim FR04 As String = dr52("tb1_J400104")
                    Dim FR05 As String = dr52("tb1_J400105")
                    Dim FR06 As String = dr52("tb1_J400106")
                    Dim FR07 As String = dr52("tb1_J400107")
                    Dim FR08 As String = dr52("tb1_J400108")
                    Dim FR09 As String = dr52("tb1_J400109")
                    '⑪決算書_給与.給与費明細書（小計）
                    Dim FF01 As Decimal = dr52("tb1_J404101")
                    ' The nine FF values feed SIKA42SOKEI and the inline sum for J4201. Like GF,
                    ' they must stay consistent with the J4211 total.
                    Dim FF02 As Decimal = dr52("tb1_J404102")
                    Dim FF03 As Decimal = dr52("tb1_J404103")
                    Dim FF04 As Decimal = dr52("tb1_J404104")
                    Dim FF05 As Decimal = dr52("tb1_J404105")
                    Dim FF06 As Decimal = dr52("tb1_J404106")
                    Dim FF07 As Decimal = dr52("tb1_J404107")
                    Dim FF08 As Decimal = dr52("tb1_J404108")
                    Dim FF09 As Decimal = dr52("tb1_J404109")
                    '⑪決算書_給与.給与費明細書（その他の法定福利費
                    Dim FD01 As Decimal = dr52("tb1_J404401")
                    ' These conversions run for every row, so a NULL in any of these columns stops
                    ' processing at this row.
                    Dim FD02 As Decimal = dr52("tb1_J404402")
                    Dim FD03 As Decimal = dr52("tb1_J404403")
                    Dim FD04 As Decimal = dr52("tb1_J404404")
                    Dim FD05 As Decimal = dr52("tb1_J404405")
                    Dim FD06 As Decimal = dr52("tb1_J404406")
                    Dim FD07 As Decimal = dr52("tb1_J404407")
                    Dim FD08 As Decimal = dr52("tb1_J404408")
                    Dim FD09 As Decimal = dr52("tb1_J404409")
                    '⑪決算書_給与.給与費明細書（計）
                    Dim FT01 As Decimal = dr52("tb1_J404501")
                    ' The nine FT values feed SIKA43NITHEI and the inline sum for J4205, which in
                    ' turn reach J4215 and J5215.
                    Dim FT02 As Decimal = dr52("tb1_J404502")
                    Dim FT03 As Decimal = dr52("tb1_J404503")
                    Dim FT04 As Decimal = dr52("tb1_J404504")
                    Dim FT05 As Decimal = dr52("tb1_J404505")
                    Dim FT06 As Decimal = dr52("tb1_J404506")
                    Dim FT07 As Decimal = dr52("tb1_J404507")
                    Dim FT08 As Decimal = dr52("tb1_J404508")
                    Dim FT09 As Decimal = dr52("tb1_J404509")

                    '⑭決算書_トップ.当期資本的収入計の部　給与費　補填財源充当額
                    '総額　計
                    Dim SIKA42SOKEI = FF01 + FF02 + FF03 + FF04 + FF05 + FF06 + FF07 + FF08 + FF09
                    '日　計
                    Dim SIKA43NITHEI = FT01 + FT02 + FT03 + FT04 + FT05 + FT06 + FT07 + FT08 + FT09

                    '⑮決算書_トップ.当期資本的収入計の部　計
                    '総額　計
                    Dim SIKA51SOKEI = SIKA31KIGYOSAI + SIKA32KOKUTODOHUKEN + SIKA42SOKEI
                    '日　計
                    Dim SIKA52SOKEI = SIKA31KIGYOSAI + SIKA32KOKUTODOHUKEN + SIKA43NITHEI



                    '⑯決算書_地共.本年度残高（内地方公務員等共済組合負担金）
                    Dim M01 = CDec(dr52("tb1_J1191"))
                    ' Together with M01, these four values are converted with CDec and summed into
                    ' J5191. A NULL in any of the four columns fails the conversion before the
                    ' UPDATE is built. For example, M01 to M04 of 5, 6, 7 and 8 write J5191 = 26.
                    Dim M02 = CDec(dr52("tb1_J2191"))
                    Dim M03 = CDec(dr52("tb1_J3191"))
                    Dim M04 = CDec(dr52("tb1_J4191"))


                    ' 決算書_トップに更新
                    strUpdate52 = "UPDATE JISY07002B SET "

                    'B表
                    'J3021    B表.当期事業活動支出計の部　給与費執行額　総額　計　給与費
                    strUpdate52 += " J3021 =  " & CStr(G11)

                    'J3031    B表.当期資本的支出計の部　給与費執行額　総額　計　給与費
                    strUpdate52 += ",J3031 =  " & CStr(G12)

                    'J3201    B表.当期事業活動支出計の部　給与費執行額　総額　補填財源充当額　計　給与費
                    strUpdate52 += ",J3201 =  " & CStr(GF01 + GF02 + GF03 + GF04 + GF05 + GF06 + GF07 + GF08 + GF09)

                    'J3205    B表.当期事業活動支出計の部　給与費執行額　日　補填財源充当額　計　給与費
                    strUpdate52 += ",J3205 =  " & CStr(GT01 + GT02 + GT03 + GT04 + GT05 + GT06 + GT07 + GT08 + GT09)

                    'J3211    B表.当期事業活動支出計の部　計　給与費執行額　総額　補填財源充当額　計　給与費
                    strUpdate52 += ",J3211 =  " & CStr(G11 + G12 + SIEN12SOKEI)

                    'J3215    B表.当期事業活動支出計の部　計　給与費執行額　総額　補填財源充当額　日　給与費
                    strUpdate52 += ",J3215 =  " & CStr(G11 + G12 + SIEN13NITHEI)

                    'J4021    B表.当期資本的収入計の部　企業債　給与費執行額　総額　計　給与費
                    strUpdate52 += ",J4021 =  " & CStr(SIKA31KIGYOSAI)

                    'J4031    B表.当期資本的収入計の部　国（都道府県）補助金　給与費執行額　総額　計　給与費
                    strUpdate52 += ",J4031 =  " & CStr(SIKA32KOKUTODOHUKEN)

                    'J4201    B表.当期資本的収入計の部　給与費執行額　総額　補填財源充当額　計　給与費
                    strUpdate52 += ",J4201 =  " & CStr(FF01 + FF02 + FF03 + FF04 + FF05 + FF06 + FF07 + FF08 + FF09)

                    'J4205    B表.当期資本的収入計の部　給与費執行額　日　補填財源充当額　計　給与費
                    strUpdate52 += ",J4205 =  " & CStr(FT01 + FT02 + FT03 + FT04 + FT05 + FT06 + FT07 + FT08 + FT09)

                    'J4211    B表.当期資本的収入計の部　計　給与費執行額　総額　補填財源充当額　計　給与費
                    strUpdate52 += ",J4211 =  " & CStr(SIKA31KIGYOSAI + SIKA32KOKUTODOHUKEN + SIKA42SOKEI)

                    'J4215    B表.当期資本的収入計の部　計　給与費執行額　総額　補填財源充当額　日　給与費
                    strUpdate52 += ",J4215 =  " & CStr(SIKA31KIGYOSAI + SIKA32KOKUTODOHUKEN + SIKA43NITHEI)

                    '■ソフト要件
                    '　B表.5.本年度残高（地共以外）　総額　計　給与費　残高
                    'J5211    B表.5.本年度残高（地共以外）　総額　計
                    'J5215    B表.5.本年度残高（地共以外）　日　計
                    strUpdate52 += ",J5211 =  " & CStr(Refer2("JISY07001B", "J1211+J2211", _
                                        "NENDO = '" & dr52("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr52("tb1_TCD") & " And " & "HCD" & " = " & dr52("tb1_HCD"), "") + SIEN21SOKEI + SIKA51SOKEI)
                    ' J5215 mirrors J5211 using the 日 figures: the Refer2 value from JISY07001B
                    ' plus SIEN22SOKEI plus SIKA52SOKEI. For example, 200 + 180 + 35 gives 415,
                    ' where 180 is G11 100 + G12 50 + GT sum 30, and 35 is the two Refer2 amounts
                    ' 10 + 5 plus the FT sum 20. Both intermediate totals have to be computed
                    ' before this line, which is why they are built above rather than inline.
                    strUpdate52 += ",J5215 =  " & CStr(Refer2("JISY07001B", "J1215+J2215", _
                                        "NENDO = '" & dr52("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr52("tb1_TCD") & " And " & "HCD" & " = " & dr52("tb1_HCD"), "") + SIEN22SOKEI + SIKA52SOKEI)


                    'J5191 本年度残高計 給与費    本年度残高は、(1)から(4)の合計額とする。
                    strUpdate52 += ",J5191 =  " & CStr(M01 + M02 + M03 + M04)

                    ' Restricting the UPDATE to the row's own PKSEQ means each computed set of
                    ' values touches only the record it was derived from. The computed numbers
                    ' enter the statement through CStr and are not quoted.
                    strUpdate52 += " where PKSEQ = " & dr52("tb1_PKSEQ") & ";"

                    ' Executed once per row inside the loop. A failure here goes to the Catch,
                    ' which stops processing of the remaining rows.
                    _database.ExecuteSql(strUpdate52)

                End While
            End If

            ' This point is reached only after the reader is exhausted without an exception,
            ' including the case where there are no rows.
            flag_success = True
            ' Exit Try leaves the block, and the Finally below still runs to dispose the reader.
            Exit Try

        Catch ex As Exception

            ' The exception is wrapped with the method name as a prefix and the original exception
            ' as InnerException, so the caller sees where the failure happened without losing the
            ' underlying ODBC or conversion error.
            Throw New Exception("J06006更52 " & ex.Message, ex)

        Finally
            ' Disposing the reader here releases it whether the loop completed or an exception is
            ' propagating. The check covers a failure inside ExecuteSql2 that leaves dr52 as
            ' Nothing.
            If dr52 IsNot Nothing Then dr52.Dispose()

        End Try

        ' Reached only on the success path, so this always returns True.
        Return flag_success

    End Function


End Class
