' Recomputes the derived columns of the DIV = 7 rows in 様式Y11 for the current FiscalYear and
' PrefectureNumber, then writes each row back with its own UPDATE keyed by PKSEQ. When gikbn1 is 0
' it selects only the row for InsurerNumber, and when it is 1 it selects every insurer whose
' 保険者マスタ SEL is 1. Each row has seven parallel blocks, Y3xx through Y9xx, and each block turns a
' code into a label, gets a category from CalcY1231Remark1, picks a rate and computes an amount.
' The method depends on the shared _database, _commonHelper, FiscalYear, PrefectureNumber and
' InsurerNumber, and it runs the updates while the reader is still open.
Partial Public Class ClsKousinC

    ''' <summary>
    ''' gikbn1 is written into the WHERE clause as a literal, so the server decides which OR branch
    ''' applies. Any value other than 0 or 1 makes both branches false, selects no rows and still
    ''' returns True.
    ''' </summary>
    Function 変Y1231更(ByVal gikbn1 As Integer) As Boolean
        ' Starts as Nothing so the Finally block can tell whether ExecuteSql2 ever returned a
        ' reader before it disposes one.
        Dim dr As Odbc.OdbcDataReader = Nothing
        Dim blnRtn As Boolean = False
        ' Every column is aliased with a tb1_ prefix, and the loop reads the values only through
        ' these aliases. Renaming a column here means renaming its dr("tb1_…") lookup as well.
        Dim sql As String = "select "
        Dim sc As String
        sql += " tb1.PKSEQ as tb1_PKSEQ"
        sql += ",tb1.年度 as tb1_年度"
        sql += ",tb1.都道府県番号 as tb1_都道府県番号"
        sql += ",tb1.保険者番号 as tb1_保険者番号"
        sql += ",tb1.Y207 as tb1_Y207"
        sql += ",tb1.Y208 as tb1_Y208"
        sql += ",tb1.Y209 as tb1_Y209"
        sql += ",tb1.Y218 as tb1_Y218"
        sql += ",tb1.Y210 as tb1_Y210"
        sql += ",tb1.Y211 as tb1_Y211"
        sql += ",tb1.Y212 as tb1_Y212"
        sql += ",tb1.Y216 as tb1_Y216"
        sql += ",tb1.Y217 as tb1_Y217"
        sql += ",tb1.Y300 as tb1_Y300"
        sql += ",tb1.Y301 as tb1_Y301"
        sql += ",tb1.Y302 as tb1_Y302"
        sql += ",tb1.Y303 as tb1_Y303"
        sql += ",tb1.Y304 as tb1_Y304"
        sql += ",tb1.Y305 as tb1_Y305"
        sql += ",tb1.Y306 as tb1_Y306"
        sql += ",tb1.Y307 as tb1_Y307"
        sql += ",tb1.Y308 as tb1_Y308"
        sql += ",tb1.Y309 as tb1_Y309"
        sql += ",tb1.Y310 as tb1_Y310"
        sql += ",tb1.Y311 as tb1_Y311"
        sql += ",tb1.Y312 as tb1_Y312"
        sql += ",tb1.Y314 as tb1_Y314"
        sql += ",tb1.Y316 as tb1_Y316"
        sql += ",tb1.Y317 as tb1_Y317"
        sql += ",tb1.Y400 as tb1_Y400"
        sql += ",tb1.Y401 as tb1_Y401"
        sql += ",tb1.Y402 as tb1_Y402"
        sql += ",tb1.Y403 as tb1_Y403"
        sql += ",tb1.Y404 as tb1_Y404"
        sql += ",tb1.Y405 as tb1_Y405"
        sql += ",tb1.Y406 as tb1_Y406"
        sql += ",tb1.Y407 as tb1_Y407"
        sql += ",tb1.Y408 as tb1_Y408"
        sql += ",tb1.Y409 as tb1_Y409"
        sql += ",tb1.Y410 as tb1_Y410"
        sql += ",tb1.Y411 as tb1_Y411"
        sql += ",tb1.Y412 as tb1_Y412"
        sql += ",tb1.Y414 as tb1_Y414"
        sql += ",tb1.Y416 as tb1_Y416"
        sql += ",tb1.Y417 as tb1_Y417"
        sql += ",tb1.Y500 as tb1_Y500"
        sql += ",tb1.Y501 as tb1_Y501"
        sql += ",tb1.Y502 as tb1_Y502"
        sql += ",tb1.Y503 as tb1_Y503"
        sql += ",tb1.Y504 as tb1_Y504"
        sql += ",tb1.Y505 as tb1_Y505"
        sql += ",tb1.Y506 as tb1_Y506"
        sql += ",tb1.Y507 as tb1_Y507"
        sql += ",tb1.Y508 as tb1_Y508"
        sql += ",tb1.Y509 as tb1_Y509"
        sql += ",tb1.Y510 as tb1_Y510"
        sql += ",tb1.Y511 as tb1_Y511"
        sql += ",tb1.Y512 as tb1_Y512"
        sql += ",tb1.Y514 as tb1_Y514"
        sql += ",tb1.Y516 as tb1_Y516"
        sql += ",tb1.Y517 as tb1_Y517"
        sql += ",tb1.Y600 as tb1_Y600"
        sql += ",tb1.Y601 as tb1_Y601"
        sql += ",tb1.Y602 as tb1_Y602"
        sql += ",tb1.Y603 as tb1_Y603"
        sql += ",tb1.Y604 as tb1_Y604"
        sql += ",tb1.Y605 as tb1_Y605"
        sql += ",tb1.Y606 as tb1_Y606"
        sql += ",tb1.Y607 as tb1_Y607"
        sql += ",tb1.Y608 as tb1_Y608"
        sql += ",tb1.Y609 as tb1_Y609"
        sql += ",tb1.Y610 as tb1_Y610"
        sql += ",tb1.Y611 as tb1_Y611"
        sql += ",tb1.Y612 as tb1_Y612"
        sql += ",tb1.Y614 as tb1_Y614"
        sql += ",tb1.Y616 as tb1_Y616"
        sql += ",tb1.Y617 as tb1_Y617"
        sql += ",tb1.Y700 as tb1_Y700"
        sql += ",tb1.Y701 as tb1_Y701"
        sql += ",tb1.Y702 as tb1_Y702"
        sql += ",tb1.Y703 as tb1_Y703"
        sql += ",tb1.Y704 as tb1_Y704"
        sql += ",tb1.Y705 as tb1_Y705"
        sql += ",tb1.Y706 as tb1_Y706"
        sql += ",tb1.Y707 as tb1_Y707"
        sql += ",tb1.Y708 as tb1_Y708"
        sql += ",tb1.Y709 as tb1_Y709"
        sql += ",tb1.Y710 as tb1_Y710"
        sql += ",tb1.Y711 as tb1_Y711"
        sql += ",tb1.Y712 as tb1_Y712"
        sql += ",tb1.Y714 as tb1_Y714"
        sql += ",tb1.Y716 as tb1_Y716"
        sql += ",tb1.Y717 as tb1_Y717"
        sql += ",tb1.Y800 as tb1_Y800"
        sql += ",tb1.Y801 as tb1_Y801"
        sql += ",tb1.Y802 as tb1_Y802"
        sql += ",tb1.Y803 as tb1_Y803"
        sql += ",tb1.Y804 as tb1_Y804"
        sql += ",tb1.Y805 as tb1_Y805"
        sql += ",tb1.Y806 as tb1_Y806"
        sql += ",tb1.Y807 as tb1_Y807"
        sql += ",tb1.Y808 as tb1_Y808"
        sql += ",tb1.Y809 as tb1_Y809"
        sql += ",tb1.Y810 as tb1_Y810"
        sql += ",tb1.Y811 as tb1_Y811"
        sql += ",tb1.Y812 as tb1_Y812"
        sql += ",tb1.Y814 as tb1_Y814"
        sql += ",tb1.Y816 as tb1_Y816"
        sql += ",tb1.Y817 as tb1_Y817"
        sql += ",tb1.Y900 as tb1_Y900"
        sql += ",tb1.Y901 as tb1_Y901"
        sql += ",tb1.Y902 as tb1_Y902"
        sql += ",tb1.Y903 as tb1_Y903"
        sql += ",tb1.Y904 as tb1_Y904"
        sql += ",tb1.Y905 as tb1_Y905"
        sql += ",tb1.Y906 as tb1_Y906"
        sql += ",tb1.Y907 as tb1_Y907"
        sql += ",tb1.Y908 as tb1_Y908"
        sql += ",tb1.Y909 as tb1_Y909"
        sql += ",tb1.Y910 as tb1_Y910"
        sql += ",tb1.Y911 as tb1_Y911"
        sql += ",tb1.Y912 as tb1_Y912"
        sql += ",tb1.Y914 as tb1_Y914"
        sql += ",tb1.Y916 as tb1_Y916"
        sql += ",tb1.Y917 as tb1_Y917"

        ' The same table 様式Y11 is both read here and updated below, row by row, through PKSEQ.
        sql += " from 様式Y11 as tb1"
        ' The year is compared as a quoted literal built from FiscalYear.
        sql += "  where tb1.年度 =  " & "'" & FiscalYear & "'"
        sql += "  and  tb1.都道府県番号 =  " & PrefectureNumber.ToString()
        ' Branch for a single insurer, used when gikbn1 = 0.
        sql += "  and  (( " & gikbn1.ToString() & " = 0  and  tb1.保険者番号 =  " & InsurerNumber.ToString() & ")"
        ' Branch for a batch, used when gikbn1 = 1. The subquery matches 保険者マスタ on TCD and HCD
        ' against the row's prefecture and insurer, and it keeps only rows whose SEL is 1.
        sql += "  or  ( " & gikbn1.ToString() & "= 1  and   (select SEL from 保険者マスタ where  TCD = tb1.都道府県番号  and  HCD = tb1.保険者番号)  = 1))"
        ' Only DIV 7 rows are recomputed. The per-row lookups below read 様式Y12 at DIV 7 and read
        ' Y102 from the same insurer's DIV 1 row of 様式Y11.
        sql += "  and  tb1.DIV = 7 "


        ' The query, the loop and every UPDATE sit in one Try. A failure on any row stops the
        ' remaining rows, and this method does not undo updates already executed for earlier rows.
        Try
            ' The returned reader is checked with HasRows. When no rows come back, the loop is
            ' skipped and the method still reports success.
            dr = _database.ExecuteSql2(sql)

            '読込んだデータが無ければここでお仕舞い
            If dr.HasRows = True Then
                '読込んだレコードを１件ずつ処理する
                While dr.Read = True
                    ' 年度 is held as a DateTime, and its string form is what gets concatenated into
                    ' the later Refer2 filters. The numeric columns below are converted implicitly
                    ' with no DBNull check, so a NULL in any of them raises a cast error that is
                    ' rethrown at the Catch.
                    Dim wcp1_年度 As DateTime = dr("tb1_年度")
                    Dim wcp1_都道府県番号 As Decimal = dr("tb1_都道府県番号")
                    Dim wcp1_保険者番号 As Decimal = dr("tb1_保険者番号")
                    Dim wcp1_Y207 As Decimal = dr("tb1_Y207")
                    Dim wcp1_Y208 As Decimal = dr("tb1_Y208")
                    Dim wcp1_Y210 As Decimal = dr("tb1_Y210")
                    Dim wcp1_Y211 As Decimal = dr("tb1_Y211")
                    Dim wcp1_Y212 As Decimal = dr("tb1_Y212")
                    Dim wcp1_Y302 As Decimal = dr("tb1_Y302")
                    ' The Y306 value is rounded to one decimal with ROUND_OFF before use, because
                    ' it becomes the TBL01 key in the 様式Y1TBL023 lookup for block 3. Y406, Y506,
                    ' Y606, Y706, Y806 and Y906 get the same treatment for their own blocks.
                    Dim wcp1_Y306 As Decimal = _commonHelper.Round(dr("tb1_Y306"), 1, enmRoundType.ROUND_OFF)
                    Dim wcp1_Y307 As Decimal = dr("tb1_Y307")
                    Dim wcp1_Y308 As Decimal = dr("tb1_Y308")
                    Dim wcp1_Y310 As Decimal = dr("tb1_Y310")
                    Dim wcp1_Y311 As Decimal = dr("tb1_Y311")
                    Dim wcp1_Y312 As Decimal = dr("tb1_Y312")
                    Dim wcp1_Y402 As Decimal = dr("tb1_Y402")
                    Dim wcp1_Y406 As Decimal = _commonHelper.Round(dr("tb1_Y406"), 1, enmRoundType.ROUND_OFF)
                    Dim wcp1_Y407 As Decimal = dr("tb1_Y407")
                    Dim wcp1_Y408 As Decimal = dr("tb1_Y408")
                    Dim wcp1_Y410 As Decimal = dr("tb1_Y410")
                    Dim wcp1_Y411 As Decimal = dr("tb1_Y411")
                    Dim wcp1_Y412 As Decimal = dr("tb1_Y412")
                    Dim wcp1_Y502 As Decimal = dr("tb1_Y502")
                    Dim wcp1_Y506 As Decimal = _commonHelper.Round(dr("tb1_Y506"), 1, enmRoundType.ROUND_OFF)
                    Dim wcp1_Y507 As Decimal = dr("tb1_Y507")
                    Dim wcp1_Y508 As Decimal = dr("tb1_Y508")
                    Dim wcp1_Y510 As Decimal = dr("tb1_Y510")
                    Dim wcp1_Y511 As Decimal = dr("tb1_Y511")
                    Dim wcp1_Y512 As Decimal = dr("tb1_Y512")
                    Dim wcp1_Y602 As Decimal = dr("tb1_Y602")
                    Dim wcp1_Y606 As Decimal = _commonHelper.Round(dr("tb1_Y606"), 1, enmRoundType.ROUND_OFF)
                    Dim wcp1_Y607 As Decimal = dr("tb1_Y607")
                    Dim wcp1_Y608 As Decimal = dr("tb1_Y608")
                    Dim wcp1_Y610 As Decimal = dr("tb1_Y610")
                    Dim wcp1_Y611 As Decimal = dr("tb1_Y611")
                    Dim wcp1_Y612 As Decimal = dr("tb1_Y612")
                    Dim wcp1_Y702 As Decimal = dr("tb1_Y702")
                    Dim wcp1_Y706 As Decimal = _commonHelper.Round(dr("tb1_Y706"), 1, enmRoundType.ROUND_OFF)
                    Dim wcp1_Y707 As Decimal = dr("tb1_Y707")
                    Dim wcp1_Y708 As Decimal = dr("tb1_Y708")
                    Dim wcp1_Y710 As Decimal = dr("tb1_Y710")
                    Dim wcp1_Y711 As Decimal = dr("tb1_Y711")
                    Dim wcp1_Y712 As Decimal = dr("tb1_Y712")
                    Dim wcp1_Y802 As Decimal = dr("tb1_Y802")
                    Dim wcp1_Y806 As Decimal = _commonHelper.Round(dr("tb1_Y806"), 1, enmRoundType.ROUND_OFF)
                    Dim wcp1_Y807 As Decimal = dr("tb1_Y807")
                    Dim wcp1_Y808 As Decimal = dr("tb1_Y808")
                    Dim wcp1_Y810 As Decimal = dr("tb1_Y810")
                    Dim wcp1_Y811 As Decimal = dr("tb1_Y811")
                    Dim wcp1_Y812 As Decimal = dr("tb1_Y812")
                    Dim wcp1_Y902 As Decimal = dr("tb1_Y902")
                    Dim wcp1_Y906 As Decimal = _commonHelper.Round(dr("tb1_Y906"), 1, enmRoundType.ROUND_OFF)
                    Dim wcp1_Y907 As Decimal = dr("tb1_Y907")
                    Dim wcp1_Y908 As Decimal = dr("tb1_Y908")
                    Dim wcp1_Y910 As Decimal = dr("tb1_Y910")
                    Dim wcp1_Y911 As Decimal = dr("tb1_Y911")
                    Dim wcp1_Y912 As Decimal = dr("tb1_Y912")


                    '↓ここからデータの更新

                    Dim wc91 As Decimal = Refer2("様式Y12", "入力フラグ", "年度 = '" & wcp1_年度 & "' And 都道府県番号 = " & wcp1_都道府県番号 & " And 保険者番号 = " & wcp1_保険者番号 & " And DIV = 7", "")
                    ' wc92 is Y102 from the same insurer's DIV 1 row, rounded to three places.
                    ' Together with each block's code it feeds CalcY1231Remark1, whose result (1
                    ' to 4, per the labels below) chooses the rate and amount rules. wc91, the
                    ' 入力フラグ of 様式Y12, overrides only the rate: when it is 1, each block keeps the
                    ' rate already stored in the row, such as Y314, instead of looking it up.
                    Dim wc92 As Decimal = _commonHelper.Round(Refer2("様式Y11", "Y102", "年度 = '" & wcp1_年度 & "' And 都道府県番号 = " & wcp1_都道府県番号 & " And 保険者番号 = " & wcp1_保険者番号 & " And DIV = 1", ""), 3, enmRoundType.ROUND_OFF)

                    '⑦国保連合会 備考１
                    Dim wc931 As Decimal = CalcY1231Remark1(wc92, wcp1_Y302)
                    '⑦国保連合会 列Y
                    Dim wc932 As Decimal = _commonHelper.Round(If(wc91 = 1, dr("tb1_Y314"), If(wc931 = 1 Or wc931 = 3, Refer2("様式Y1TBL023", "TBL02", "TBL01 = " & wcp1_Y306 & " And NENDO = '" & wcp1_年度 & "'", ""), CDec(If(wc931 = 2 Or wc931 = 4, 1, 0)))), 4, enmRoundType.ROUND_OFF)
                    '⑦国保連合会 列Ｗ
                    Dim wc93 As Decimal = If(wc931 = 1 Or wc931 = 3, _commonHelper.Round((wcp1_Y307 - wcp1_Y310) * wc932, 0, enmRoundType.ROUND_DOWN), If(wc931 = 2 Or wc931 = 4, wcp1_Y307 - wcp1_Y310, 0))
                    '⑧審査支払機関 備考１
                    Dim wc941 As Decimal = CalcY1231Remark1(wc92, wcp1_Y402)
                    '⑧審査支払機関 列Ｙ
                    Dim wc942 As Decimal = _commonHelper.Round(If(wc91 = 1, dr("tb1_Y414"), If(wc941 = 1 Or wc941 = 3, Refer2("様式Y1TBL023", "TBL02", "TBL01 = " & wcp1_Y406 & " And NENDO = '" & wcp1_年度 & "'", ""), CDec(If(wc941 = 2 Or wc941 = 4, 1, 0)))), 4, enmRoundType.ROUND_OFF)
                    '⑧審査支払機関 列Ｗ
                    Dim wc94 As Decimal = If(wc941 = 1 Or wc941 = 3, _commonHelper.Round((wcp1_Y407 - wcp1_Y410) * wc942, 0, enmRoundType.ROUND_DOWN), If(wc941 = 2 Or wc941 = 4, wcp1_Y407 - wcp1_Y410, 0))
                    '⑨@国保連合会 備考１
                    Dim wc951 As Decimal = CalcY1231Remark1(wc92, wcp1_Y502)
                    '⑨@国保連合会 列Y
                    Dim wc952 As Decimal = _commonHelper.Round(If(wc91 = 1, dr("tb1_Y514"), If(wc951 = 1 Or wc951 = 3, Refer2("様式Y1TBL023", "TBL02", "TBL01 = " & wcp1_Y506 & " And NENDO = '" & wcp1_年度 & "'", ""), CDec(If(wc951 = 2 Or wc951 = 4, 1, 0)))), 4, enmRoundType.ROUND_OFF)
                    '⑨@国保連合会 列Ｗ
                    Dim wc95 As Decimal = If(wc951 = 1 Or wc951 = 3, _commonHelper.Round((wcp1_Y507 - wcp1_Y510) * wc952, 0, enmRoundType.ROUND_DOWN), If(wc951 = 2 Or wc951 = 4, wcp1_Y507 - wcp1_Y510, 0))
                    '⑨A審査支払機関 備考１
                    Dim wc961 As Decimal = CalcY1231Remark1(wc92, wcp1_Y602)
                    '⑨A審査支払機関 列Y
                    Dim wc962 As Decimal = _commonHelper.Round(If(wc91 = 1, dr("tb1_Y614"), If(wc961 = 1 Or wc961 = 3, Refer2("様式Y1TBL023", "TBL02", "TBL01 = " & wcp1_Y606 & " And NENDO = '" & wcp1_年度 & "'", ""), CDec(If(wc961 = 2 Or wc961 = 4, 1, 0)))), 4, enmRoundType.ROUND_OFF)
                    '⑨A審査支払機関 列Ｗ
                    Dim wc96 As Decimal = If(wc961 = 1 Or wc961 = 3, _commonHelper.Round((wcp1_Y607 - wcp1_Y610) * wc962, 0, enmRoundType.ROUND_DOWN), If(wc961 = 2 Or wc961 = 4, wcp1_Y607 - wcp1_Y610, 0))
                    '⑩国保連合会 備考１
                    Dim wc971 As Decimal = CalcY1231Remark1(wc92, wcp1_Y702)
                    '⑩国保連合会 列Y
                    Dim wc972 As Decimal = _commonHelper.Round(If(wc91 = 1, dr("tb1_Y714"), If(wc971 = 1 Or wc971 = 3, Refer2("様式Y1TBL023", "TBL02", "TBL01 = " & wcp1_Y706 & " And NENDO = '" & wcp1_年度 & "'", ""), CDec(If(wc971 = 2 Or wc971 = 4, 1, 0)))), 4, enmRoundType.ROUND_OFF)
                    '⑩国保連合会 列Ｗ
                    Dim wc97 As Decimal = If(wc971 = 1 Or wc971 = 3, _commonHelper.Round((wcp1_Y707 - wcp1_Y710) * wc972, 0, enmRoundType.ROUND_DOWN), If(wc971 = 2 Or wc971 = 4, wcp1_Y707 - wcp1_Y710, 0))
                    '⑩審査支払機関 備考１
                    Dim wc981 As Decimal = CalcY1231Remark1(wc92, wcp1_Y802)
                    '⑩審査支払機関 列Y
                    Dim wc982 As Decimal = _commonHelper.Round(If(wc91 = 1, dr("tb1_Y814"), If(wc981 = 1 Or wc981 = 3, Refer2("様式Y1TBL023", "TBL02", "TBL01 = " & wcp1_Y806 & " And NENDO = '" & wcp1_年度 & "'", ""), CDec(If(wc981 = 2 Or wc981 = 4, 1, 0)))), 4, enmRoundType.ROUND_OFF)
                    '⑩審査支払機関 列Ｗ
                    Dim wc98 As Decimal = If(wc981 = 1 Or wc981 = 3, _commonHelper.Round((wcp1_Y807 - wcp1_Y810) * wc982, 0, enmRoundType.ROUND_DOWN), If(wc981 = 2 Or wc981 = 4, wcp1_Y807 - wcp1_Y810, 0))
                    '⑪国保連合会 備考１
                    Dim wc991 As Decimal = CalcY1231Remark1(wc92, wcp1_Y902)
                    '⑪国保連合会 列Y
                    Dim wc992 As Decimal = _commonHelper.Round(If(wc91 = 1, dr("tb1_Y914"), If(wc991 = 1 Or wc991 = 3, Refer2("様式Y1TBL023", "TBL02", "TBL01 = " & wcp1_Y906 & " And NENDO = '" & wcp1_年度 & "'", ""), CDec(If(wc991 = 2 Or wc991 = 4, 1, 0)))), 4, enmRoundType.ROUND_OFF)
                    '⑪国保連合会 列Ｗ
                    Dim wc99 As Decimal = If(wc991 = 1 Or wc991 = 3, _commonHelper.Round((wcp1_Y907 - wcp1_Y910) * wc992, 0, enmRoundType.ROUND_DOWN), If(wc991 = 2 Or wc991 = 4, wcp1_Y907 - wcp1_Y910, 0))


                    ' The text columns Y300 to Y900 fall back to "" when NULL, so Replace has a
                    ' string to work on. A NULL is therefore rewritten as empty text by the
                    ' update.
                    Dim wcp1_Y300 As String = If(IsDBNull(dr("tb1_Y300")), "", dr("tb1_Y300"))
                    Dim wcp1_Y400 As String = If(IsDBNull(dr("tb1_Y400")), "", dr("tb1_Y400"))
                    Dim wcp1_Y500 As String = If(IsDBNull(dr("tb1_Y500")), "", dr("tb1_Y500"))
                    Dim wcp1_Y600 As String = If(IsDBNull(dr("tb1_Y600")), "", dr("tb1_Y600"))
                    Dim wcp1_Y700 As String = If(IsDBNull(dr("tb1_Y700")), "", dr("tb1_Y700"))
                    Dim wcp1_Y800 As String = If(IsDBNull(dr("tb1_Y800")), "", dr("tb1_Y800"))
                    Dim wcp1_Y900 As String = If(IsDBNull(dr("tb1_Y900")), "", dr("tb1_Y900"))

                    '更新データの作成
                    sc = "UPDATE 様式Y11 SET "
                    ' Y209 = Y207 − Y208 − Y210 − Y211. For example, 1000 − 200 − 300 − 100 = 400.
                    ' Each Decimal is concatenated by its default string conversion, which follows
                    ' the current culture's number format.
                    sc += " Y209 =  " & wcp1_Y207 - wcp1_Y208 - wcp1_Y210 - wcp1_Y211
                    ' Y216 = Y207 − Y210, and Y217 on the next line = Y208 + Y212. Both are
                    ' computed from this row's values only.
                    sc += ",Y216 =  " & wcp1_Y207 - wcp1_Y210
                    sc += ",Y217 =  " & wcp1_Y208 + wcp1_Y212

                    ' Code 1 to 4 maps to a fixed label, and any other code writes an empty
                    ' string. Blocks 4 to 9 repeat this mapping with their own Yx02 code.
                    sc += ",Y303 =  '" & If(wcp1_Y302 = 1, "１号現物", If(wcp1_Y302 = 2, "１号償還払", If(wcp1_Y302 = 3, "２号現物", If(wcp1_Y302 = 4, "２号償還払", "")))) & "'"
                    ' The category number is stored as well as its label on the next line. A
                    ' category outside 1 to 4 gives an empty label, a rate of 0 (unless wc91 is 1)
                    ' and an amount of 0.
                    sc += ",Y304 =  " & wc931
                    sc += ",Y305 =  '" & If(wc931 = 1, "１号該当", If(wc931 = 2, "１号非該当", If(wc931 = 3, "２号該当", If(wc931 = 4, "２号非該当", "")))) & "'"
                    ' Y309 = Y307 − Y308 − Y310 − Y311, following the same pattern as Y209 but
                    ' inside block 3.
                    sc += ",Y309 =  " & wcp1_Y307 - wcp1_Y308 - wcp1_Y310 - wcp1_Y311
                    ' The rate is the stored Y314 when wc91 = 1. Otherwise it is the TBL02 value
                    ' for key rounded Y306 and this year when the category is 1 or 3, exactly 1
                    ' for category 2 or 4, or 0 for any other category. The result is rounded to
                    ' four places.
                    sc += ",Y314 =  " & wc932
                    ' For category 1 or 3 the amount is (Y307 − Y310) × rate with ROUND_DOWN to
                    ' whole units; for example, (10000 − 2000) × 0.75 = 6000. For category 2 or 4
                    ' it is Y307 − Y310 without the rate, even if wc91 supplied a stored rate. Any
                    ' other category gives 0.
                    sc += ",Y316 =  " & wc93
                    ' CalculateRemark3Variant1231 receives the category, Y307, Y310, Y312 and the
                    ' amount just computed. Its result is written unquoted as a numeric value.
                    sc += ",Y317 =  " & CalculateRemark3Variant1231(wc931, wcp1_Y307, wcp1_Y310, wcp1_Y312, wc93)
                    ' Block 4 repeats block 3 with the Y4xx columns, Y402 as its code, Y406 as its
                    ' rate key and Y414 as its stored rate.
                    sc += ",Y403 =  '" & If(wcp1_Y402 = 1, "１号現物", If(wcp1_Y402 = 2, "１号償還払", If(wcp1_Y402 = 3, "２号現物", If(wcp1_Y402 = 4, "２号償還払", "")))) & "'"
                    sc += ",Y404 =  " & wc941
                    sc += ",Y405 =  '" & If(wc941 = 1, "１号該当", If(wc941 = 2, "１号非該当", If(wc941 = 3, "２号該当", If(wc941 = 4, "２号非該当", "")))) & "'"
                    ' Y409 = Y407 − Y408 − Y410 − Y411.
                    sc += ",Y409 =  " & wcp1_Y407 - wcp1_Y408 - wcp1_Y410 - wcp1_Y411
                    sc += ",Y414 =  " & wc942
                    sc += ",Y416 =  " & wc94
                    ' Remark 3 for block 4 is built from its own category and amount, wc941 and
                    ' wc94.
                    sc += ",Y417 =  " & CalculateRemark3Variant1231(wc941, wcp1_Y407, wcp1_Y410, wcp1_Y412, wc94)

                    ' Block 5 uses the same rules with the Y5xx columns, Y502, Y506 and Y514.
                    sc += ",Y503 =  '" & If(wcp1_Y502 = 1, "１号現物", If(wcp1_Y502 = 2, "１号償還払", If(wcp1_Y502 = 3, "２号現物", If(wcp1_Y502 = 4, "２号償還払", "")))) & "'"
                    sc += ",Y504 =  " & wc951
                    sc += ",Y505 =  '" & If(wc951 = 1, "１号該当", If(wc951 = 2, "１号非該当", If(wc951 = 3, "２号該当", If(wc951 = 4, "２号非該当", "")))) & "'"
                    sc += ",Y509 =  " & wcp1_Y507 - wcp1_Y508 - wcp1_Y510 - wcp1_Y511
                    sc += ",Y514 =  " & wc952
                    sc += ",Y516 =  " & wc95
                    sc += ",Y517 =  " & CalculateRemark3Variant1231(wc951, wcp1_Y507, wcp1_Y510, wcp1_Y512, wc95)

                    ' Block 6 uses the same rules with the Y6xx columns, Y602, Y606 and Y614.
                    sc += ",Y603 =  '" & If(wcp1_Y602 = 1, "１号現物", If(wcp1_Y602 = 2, "１号償還払", If(wcp1_Y602 = 3, "２号現物", If(wcp1_Y602 = 4, "２号償還払", "")))) & "'"
                    sc += ",Y604 =  " & wc961
                    sc += ",Y605 =  '" & If(wc961 = 1, "１号該当", If(wc961 = 2, "１号非該当", If(wc961 = 3, "２号該当", If(wc961 = 4, "２号非該当", "")))) & "'"
                    sc += ",Y609 =  " & wcp1_Y607 - wcp1_Y608 - wcp1_Y610 - wcp1_Y611
                    sc += ",Y614 =  " & wc962
                    sc += ",Y616 =  " & wc96
                    sc += ",Y617 =  " & CalculateRemark3Variant1231(wc961, wcp1_Y607, wcp1_Y610, wcp1_Y612, wc96)

                    ' Block 7 uses the same rules with the Y7xx columns, Y702, Y706 and Y714.
                    sc += ",Y703 =  '" & If(wcp1_Y702 = 1, "１号現物", If(wcp1_Y702 = 2, "１号償還払", If(wcp1_Y702 = 3, "２号現物", If(wcp1_Y702 = 4, "２号償還払", "")))) & "'"
                    sc += ",Y704 =  " & wc971
                    sc += ",Y705 =  '" & If(wc971 = 1, "１号該当", If(wc971 = 2, "１号非該当", If(wc971 = 3, "２号該当", If(wc971 = 4, "２号非該当", "")))) & "'"
                    sc += ",Y709 =  " & wcp1_Y707 - wcp1_Y708 - wcp1_Y710 - wcp1_Y711
                    sc += ",Y714 =  " & wc972
                    sc += ",Y716 =  " & wc97
                    sc += ",Y717 =  " & CalculateRemark3Variant1231(wc971, wcp1_Y707, wcp1_Y710, wcp1_Y712, wc97)

                    ' Block 8 uses the same rules with the Y8xx columns, Y802, Y806 and Y814.
                    sc += ",Y803 =  '" & If(wcp1_Y802 = 1, "１号現物", If(wcp1_Y802 = 2, "１号償還払", If(wcp1_Y802 = 3, "２号現物", If(wcp1_Y802 = 4, "２号償還払", "")))) & "'"
                    sc += ",Y804 =  " & wc981
                    sc += ",Y805 =  '" & If(wc981 = 1, "１号該当", If(wc981 = 2, "１号非該当", If(wc981 = 3, "２号該当", If(wc981 = 4, "２号非該当", "")))) & "'"
                    sc += ",Y809 =  " & wcp1_Y807 - wcp1_Y808 - wcp1_Y810 - wcp1_Y811
                    sc += ",Y814 =  " & wc982
                    sc += ",Y816 =  " & wc98
                    sc += ",Y817 =  " & CalculateRemark3Variant1231(wc981, wcp1_Y807, wcp1_Y810, wcp1_Y812, wc98)

                    ' Block 9 uses the same rules with the Y9xx columns, Y902, Y906 and Y914.
                    sc += ",Y903 =  '" & If(wcp1_Y902 = 1, "１号現物", If(wcp1_Y902 = 2, "１号償還払", If(wcp1_Y902 = 3, "２号現物", If(wcp1_Y902 = 4, "２号償還払", "")))) & "'"
                    sc += ",Y904 =  " & wc991
                    sc += ",Y905 =  '" & If(wc991 = 1, "１号該当", If(wc991 = 2, "１号非該当", If(wc991 = 3, "２号該当", If(wc991 = 4, "２号非該当", "")))) & "'"
                    ' Y909 = Y907 − Y908 − Y910 − Y911, which is the last of the seven parallel
                    ' subtractions.
                    sc += ",Y909 =  " & wcp1_Y907 - wcp1_Y908 - wcp1_Y910 - wcp1_Y911
                    sc += ",Y914 =  " & wc992
                    sc += ",Y916 =  " & wc99
                    sc += ",Y917 =  " & CalculateRemark3Variant1231(wc991, wcp1_Y907, wcp1_Y910, wcp1_Y912, wc99)

                    ' Single quotes are doubled so that text containing an apostrophe still forms
                    ' a valid string literal when the value is written back.
                    sc += ",Y300 = '" & wcp1_Y300.Replace("'", "''") & "'"
                    sc += ",Y400 = '" & wcp1_Y400.Replace("'", "''") & "'"
                    sc += ",Y500 = '" & wcp1_Y500.Replace("'", "''") & "'"
                    sc += ",Y600 = '" & wcp1_Y600.Replace("'", "''") & "'"
                    sc += ",Y700 = '" & wcp1_Y700.Replace("'", "''") & "'"
                    sc += ",Y800 = '" & wcp1_Y800.Replace("'", "''") & "'"
                    sc += ",Y900 = '" & wcp1_Y900.Replace("'", "''") & "'"


                    ' The UPDATE targets only the current reader row through its PKSEQ, so each
                    ' selected row gets exactly one statement.
                    sc += " where PKSEQ = " & dr("tb1_PKSEQ") & ";"
                    ' The statement runs while dr is still positioned on this row, and the next
                    ' Read continues with the following selected row.
                    _database.ExecuteSql(sc)
                End While
            End If
            ' Set only after every row has been processed or none was found. Because failures are
            ' rethrown, the function returns True or throws and never returns False.
            blnRtn = True

        Catch ex As Exception
            ' The message is prefixed with the method name, and the original exception is kept as
            ' InnerException for the caller.
            Throw New Exception("変Y1231更 " & ex.Message, ex)

        Finally
            ' The reader is disposed on both success and failure. The Nothing check covers the
            ' case where ExecuteSql2 itself threw.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If

        End Try

        変Y1231更 = blnRtn
    End Function

End Class
