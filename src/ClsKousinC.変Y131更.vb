' Recomputes the derived columns of the 様式Y11 rows with DIV = 5 for the current FiscalYear and
' PrefectureNumber, and writes each row back at once. 変Y131更 selects the rows and reads each row's
' figures into locals. For each of seven column groups (Y3xx through Y9xx) it derives a class
' through CalculateRemark1Variant131, a rate Yx14, an amount Yx16 and a value Yx17 through
' CalculateRemark3Variant131. Refer2 lookups supply an input flag from 様式Y12, one factor from the
' DIV = 1 row of 様式Y11, and rates from 様式Y1TBL032. Each row is updated by its PKSEQ while the
' reader stays open, and the reader is disposed in Finally.
Imports System.Data.Odbc

Partial Public Class ClsKousinC
    ''' <summary>
    ''' 様式Y131更新
    ''' </summary>
    Public Function 変Y131更(ByVal gikbn1 As Integer) As Boolean
        ' Declared outside Try so Finally can dispose it; it stays Nothing if ExecuteSql2 throws
        ' before assigning it.
        Dim URdr As OdbcDataReader = Nothing
        Dim strSQL As String
        ' Becomes True only after the loop has finished every selected row.
        Dim bln As Boolean = False

        ' The UPDATE text is rebuilt from its start for each row inside the loop.
        Dim UPDSQL As String

        '-- 自己負担の計算 --
        strSQL = "select "

        'tb1
        strSQL += " tb1.PKSEQ as tb1_PKSEQ"
        ' Each column gets a tb1_ alias, and the reader below fetches fields by these alias
        ' strings, so renaming an alias here means changing the matching URdr(...) key as well.
        strSQL += ",tb1.年度 as tb1_年度"
        strSQL += ",tb1.都道府県番号 as tb1_都道府県番号"
        strSQL += ",tb1.保険者番号 as tb1_保険者番号"
        strSQL += ",tb1.Y207 as tb1_Y207"
        strSQL += ",tb1.Y208 as tb1_Y208"
        strSQL += ",tb1.Y209 as tb1_Y209"
        strSQL += ",tb1.Y218 as tb1_Y218"
        strSQL += ",tb1.Y210 as tb1_Y210"
        strSQL += ",tb1.Y211 as tb1_Y211"
        strSQL += ",tb1.Y212 as tb1_Y212"
        strSQL += ",tb1.Y216 as tb1_Y216"
        strSQL += ",tb1.Y217 as tb1_Y217"
        strSQL += ",tb1.Y300 as tb1_Y300"
        strSQL += ",tb1.Y301 as tb1_Y301"
        strSQL += ",tb1.Y302 as tb1_Y302"
        strSQL += ",tb1.Y303 as tb1_Y303"
        strSQL += ",tb1.Y304 as tb1_Y304"
        strSQL += ",tb1.Y305 as tb1_Y305"
        strSQL += ",tb1.Y306 as tb1_Y306"
        strSQL += ",tb1.Y307 as tb1_Y307"
        strSQL += ",tb1.Y308 as tb1_Y308"
        strSQL += ",tb1.Y309 as tb1_Y309"
        strSQL += ",tb1.Y310 as tb1_Y310"
        strSQL += ",tb1.Y311 as tb1_Y311"
        strSQL += ",tb1.Y312 as tb1_Y312"
        strSQL += ",tb1.Y314 as tb1_Y314"
        strSQL += ",tb1.Y316 as tb1_Y316"
        strSQL += ",tb1.Y317 as tb1_Y317"
        strSQL += ",tb1.Y400 as tb1_Y400"
        strSQL += ",tb1.Y401 as tb1_Y401"
        strSQL += ",tb1.Y402 as tb1_Y402"
        strSQL += ",tb1.Y403 as tb1_Y403"
        strSQL += ",tb1.Y404 as tb1_Y404"
        strSQL += ",tb1.Y405 as tb1_Y405"
        strSQL += ",tb1.Y406 as tb1_Y406"
        strSQL += ",tb1.Y407 as tb1_Y407"
        strSQL += ",tb1.Y408 as tb1_Y408"
        strSQL += ",tb1.Y409 as tb1_Y409"
        strSQL += ",tb1.Y410 as tb1_Y410"
        strSQL += ",tb1.Y411 as tb1_Y411"
        strSQL += ",tb1.Y412 as tb1_Y412"
        strSQL += ",tb1.Y414 as tb1_Y414"
        strSQL += ",tb1.Y416 as tb1_Y416"
        strSQL += ",tb1.Y417 as tb1_Y417"
        strSQL += ",tb1.Y500 as tb1_Y500"
        strSQL += ",tb1.Y501 as tb1_Y501"
        strSQL += ",tb1.Y502 as tb1_Y502"
        strSQL += ",tb1.Y503 as tb1_Y503"
        strSQL += ",tb1.Y504 as tb1_Y504"
        strSQL += ",tb1.Y505 as tb1_Y505"
        strSQL += ",tb1.Y506 as tb1_Y506"
        strSQL += ",tb1.Y507 as tb1_Y507"
        strSQL += ",tb1.Y508 as tb1_Y508"
        strSQL += ",tb1.Y509 as tb1_Y509"
        strSQL += ",tb1.Y510 as tb1_Y510"
        strSQL += ",tb1.Y511 as tb1_Y511"
        strSQL += ",tb1.Y512 as tb1_Y512"
        strSQL += ",tb1.Y514 as tb1_Y514"
        strSQL += ",tb1.Y516 as tb1_Y516"
        strSQL += ",tb1.Y517 as tb1_Y517"
        strSQL += ",tb1.Y600 as tb1_Y600"
        strSQL += ",tb1.Y601 as tb1_Y601"
        strSQL += ",tb1.Y602 as tb1_Y602"
        strSQL += ",tb1.Y603 as tb1_Y603"
        strSQL += ",tb1.Y604 as tb1_Y604"
        strSQL += ",tb1.Y605 as tb1_Y605"
        strSQL += ",tb1.Y606 as tb1_Y606"
        strSQL += ",tb1.Y607 as tb1_Y607"
        strSQL += ",tb1.Y608 as tb1_Y608"
        strSQL += ",tb1.Y609 as tb1_Y609"
        strSQL += ",tb1.Y610 as tb1_Y610"
        strSQL += ",tb1.Y611 as tb1_Y611"
        strSQL += ",tb1.Y612 as tb1_Y612"
        strSQL += ",tb1.Y614 as tb1_Y614"
        strSQL += ",tb1.Y616 as tb1_Y616"
        strSQL += ",tb1.Y617 as tb1_Y617"
        strSQL += ",tb1.Y700 as tb1_Y700"
        strSQL += ",tb1.Y701 as tb1_Y701"
        strSQL += ",tb1.Y702 as tb1_Y702"
        strSQL += ",tb1.Y703 as tb1_Y703"
        strSQL += ",tb1.Y704 as tb1_Y704"
        strSQL += ",tb1.Y705 as tb1_Y705"
        strSQL += ",tb1.Y706 as tb1_Y706"
        strSQL += ",tb1.Y707 as tb1_Y707"
        strSQL += ",tb1.Y708 as tb1_Y708"
        strSQL += ",tb1.Y709 as tb1_Y709"
        strSQL += ",tb1.Y710 as tb1_Y710"
        strSQL += ",tb1.Y711 as tb1_Y711"
        strSQL += ",tb1.Y712 as tb1_Y712"
        strSQL += ",tb1.Y714 as tb1_Y714"
        strSQL += ",tb1.Y716 as tb1_Y716"
        strSQL += ",tb1.Y717 as tb1_Y717"
        strSQL += ",tb1.Y800 as tb1_Y800"
        strSQL += ",tb1.Y801 as tb1_Y801"
        strSQL += ",tb1.Y802 as tb1_Y802"
        strSQL += ",tb1.Y803 as tb1_Y803"
        strSQL += ",tb1.Y804 as tb1_Y804"
        strSQL += ",tb1.Y805 as tb1_Y805"
        strSQL += ",tb1.Y806 as tb1_Y806"
        strSQL += ",tb1.Y807 as tb1_Y807"
        strSQL += ",tb1.Y808 as tb1_Y808"
        strSQL += ",tb1.Y809 as tb1_Y809"
        strSQL += ",tb1.Y810 as tb1_Y810"
        strSQL += ",tb1.Y811 as tb1_Y811"
        strSQL += ",tb1.Y812 as tb1_Y812"
        strSQL += ",tb1.Y814 as tb1_Y814"
        strSQL += ",tb1.Y816 as tb1_Y816"
        strSQL += ",tb1.Y817 as tb1_Y817"
        strSQL += ",tb1.Y900 as tb1_Y900"
        strSQL += ",tb1.Y901 as tb1_Y901"
        strSQL += ",tb1.Y902 as tb1_Y902"
        strSQL += ",tb1.Y903 as tb1_Y903"
        strSQL += ",tb1.Y904 as tb1_Y904"
        strSQL += ",tb1.Y905 as tb1_Y905"
        strSQL += ",tb1.Y906 as tb1_Y906"
        strSQL += ",tb1.Y907 as tb1_Y907"
        strSQL += ",tb1.Y908 as tb1_Y908"
        strSQL += ",tb1.Y909 as tb1_Y909"
        strSQL += ",tb1.Y910 as tb1_Y910"
        strSQL += ",tb1.Y911 as tb1_Y911"
        strSQL += ",tb1.Y912 as tb1_Y912"
        strSQL += ",tb1.Y914 as tb1_Y914"
        strSQL += ",tb1.Y916 as tb1_Y916"
        strSQL += ",tb1.Y917 as tb1_Y917"

        strSQL += " from 様式Y11 as tb1"

        ' The row filter is built as literal SQL. gikbn1 is spliced in as a number, so both
        ' alternatives sit in the query and the database chooses. With gikbn1 = 0 the text reads
        ' "0 = 0 and tb1.保険者番号 = InsurerNumber", so only the current insurer's row qualifies. With
        ' 1 it reads "1 = 1 and (select SEL ...) = 1", so every insurer of the prefecture whose
        ' 保険者マスタ row has SEL = 1 qualifies. Any other value makes both alternatives false, so no
        ' rows come back and the method still succeeds.
        strSQL += "  where tb1.年度 =  '" & FiscalYear & "' " _
               & " and " & " tb1.都道府県番号 =  " & PrefectureNumber.ToString & " " _
               & " and" _
               & " (" _
               & "( " & gikbn1.ToString & " = 0 " _
               & " and " & " tb1.保険者番号 =  " & InsurerNumber.ToString & ")" _
               & " or " _
               & " ( " & gikbn1.ToString & "= 1 " _
               & " and " _
               & " " _
               & " (select SEL from 保険者マスタ where " _
               & " TCD = tb1.都道府県番号 " _
               & " and " _
               & " HCD = tb1.保険者番号)" _
               & "  = 1))" _
               & " " _
               & " and " _
               & " tb1.DIV = 5 "
        Try

            ' ExecuteSql2 returns an open reader that stays open for the whole loop, while each
            ' update goes through ExecuteSql.
            URdr = _database.ExecuteSql2(strSQL)

            ' When nothing matches, the loop is skipped and the method still reports success.
            If URdr.HasRows Then

                ' Each iteration handles one DIV = 5 row completely, from the lookups to its own
                ' UPDATE, before the next row is read.
                Do While URdr.Read

                    ' The text columns Y300 to Y900 are held as strings so they can be written
                    ' back at the end of the SET list.
                    Dim w_Y300 As String
                    Dim w_Y400 As String
                    Dim w_Y500 As String
                    Dim w_Y600 As String
                    Dim w_Y700 As String
                    Dim w_Y800 As String
                    Dim w_Y900 As String

                    ' These are the keys of the current row. They are reused to build the Refer2
                    ' conditions for the matching 様式Y12 row and for the DIV = 1 row of 様式Y11.
                    Dim strNendo As DateTime
                    Dim intTodoufukenNo As Decimal
                    Dim intHokenjyaNo As Decimal

                    strNendo = URdr("tb1_年度")
                    intTodoufukenNo = URdr("tb1_都道府県番号")
                    intHokenjyaNo = URdr("tb1_保険者番号")

                    ' These are the numeric inputs for the seven groups, plus Y207, Y208, Y210,
                    ' Y211 and Y212 for the first group's extra columns. A DBNull in any of these
                    ' columns makes the implicit Decimal conversion throw, and the Catch below
                    ' then ends the whole run.
                    Dim w_Y207 As Decimal = URdr("tb1_Y207")
                    Dim w_Y208 As Decimal = URdr("tb1_Y208")
                    Dim w_Y210 As Decimal = URdr("tb1_Y210")
                    Dim w_Y211 As Decimal = URdr("tb1_Y211")
                    Dim w_Y212 As Decimal = URdr("tb1_Y212")
                    Dim w_Y302 As Decimal = URdr("tb1_Y302")
                    ' Yx06 is rounded to one decimal place with ROUND_OFF before use, because its
                    ' text is embedded in the 様式Y1TBL032 condition "TBL01 = ..."; the equality
                    ' test means the rounded value is what has to match a TBL01 key.
                    Dim w_Y306 As Decimal = _commonHelper.Round(CDec(URdr("tb1_Y306")), 1, enmRoundType.ROUND_OFF)
                    Dim w_Y307 As Decimal = URdr("tb1_Y307")
                    Dim w_Y308 As Decimal = URdr("tb1_Y308")
                    Dim w_Y310 As Decimal = URdr("tb1_Y310")
                    Dim w_Y311 As Decimal = URdr("tb1_Y311")
                    Dim w_Y312 As Decimal = URdr("tb1_Y312")
                    Dim w_Y402 As Decimal = URdr("tb1_Y402")
                    Dim w_Y406 As Decimal = _commonHelper.Round(CDec(URdr("tb1_Y406")), 1, enmRoundType.ROUND_OFF)
                    Dim w_Y407 As Decimal = URdr("tb1_Y407")
                    Dim w_Y408 As Decimal = URdr("tb1_Y408")
                    Dim w_Y410 As Decimal = URdr("tb1_Y410")
                    Dim w_Y411 As Decimal = URdr("tb1_Y411")
                    Dim w_Y412 As Decimal = URdr("tb1_Y412")
                    Dim w_Y502 As Decimal = URdr("tb1_Y502")
                    Dim w_Y506 As Decimal = _commonHelper.Round(CDec(URdr("tb1_Y506")), 1, enmRoundType.ROUND_OFF)
                    Dim w_Y507 As Decimal = URdr("tb1_Y507")
                    Dim w_Y508 As Decimal = URdr("tb1_Y508")
                    Dim w_Y510 As Decimal = URdr("tb1_Y510")
                    Dim w_Y511 As Decimal = URdr("tb1_Y511")
                    Dim w_Y512 As Decimal = URdr("tb1_Y512")
                    Dim w_Y602 As Decimal = URdr("tb1_Y602")
                    Dim w_Y606 As Decimal = _commonHelper.Round(CDec(URdr("tb1_Y606")), 1, enmRoundType.ROUND_OFF)
                    Dim w_Y607 As Decimal = URdr("tb1_Y607")
                    Dim w_Y608 As Decimal = URdr("tb1_Y608")
                    Dim w_Y610 As Decimal = URdr("tb1_Y610")
                    Dim w_Y611 As Decimal = URdr("tb1_Y611")
                    Dim w_Y612 As Decimal = URdr("tb1_Y612")
                    Dim w_Y702 As Decimal = URdr("tb1_Y702")
                    Dim w_Y706 As Decimal = _commonHelper.Round(CDec(URdr("tb1_Y706")), 1, enmRoundType.ROUND_OFF)
                    Dim w_Y707 As Decimal = URdr("tb1_Y707")
                    Dim w_Y708 As Decimal = URdr("tb1_Y708")
                    Dim w_Y710 As Decimal = URdr("tb1_Y710")
                    Dim w_Y711 As Decimal = URdr("tb1_Y711")
                    Dim w_Y712 As Decimal = URdr("tb1_Y712")
                    Dim w_Y802 As Decimal = URdr("tb1_Y802")
                    Dim w_Y806 As Decimal = _commonHelper.Round(CDec(URdr("tb1_Y806")), 1, enmRoundType.ROUND_OFF)
                    Dim w_Y807 As Decimal = URdr("tb1_Y807")
                    Dim w_Y808 As Decimal = URdr("tb1_Y808")
                    Dim w_Y810 As Decimal = URdr("tb1_Y810")
                    Dim w_Y811 As Decimal = URdr("tb1_Y811")
                    Dim w_Y812 As Decimal = URdr("tb1_Y812")
                    Dim w_Y902 As Decimal = URdr("tb1_Y902")
                    Dim w_Y906 As Decimal = _commonHelper.Round(CDec(URdr("tb1_Y906")), 1, enmRoundType.ROUND_OFF)
                    Dim w_Y907 As Decimal = URdr("tb1_Y907")
                    Dim w_Y908 As Decimal = URdr("tb1_Y908")
                    Dim w_Y910 As Decimal = URdr("tb1_Y910")
                    Dim w_Y911 As Decimal = URdr("tb1_Y911")
                    Dim w_Y912 As Decimal = URdr("tb1_Y912")

                    ' Reads 入力フラグ from the 様式Y12 row with the same year, prefecture and insurer
                    ' and DIV = 5. When it equals 1, each group keeps the Yx14 already stored in
                    ' the row instead of deriving it, but Yx16 and Yx17 are still recomputed from
                    ' that kept value.
                    Dim w_Y131Flg As Decimal = Refer2("様式Y12", "入力フラグ",
                        "年度 = '" & strNendo & "' And " _
                        & "都道府県番号 = " & intTodoufukenNo & " And " _
                        & "保険者番号 = " & intHokenjyaNo & " And " _
                        & "DIV = 5", "")
                    ' Despite its name, w_Y101 holds column Y102 of the same insurer's DIV = 1 row
                    ' in 様式Y11, rounded to three decimals. It is the first argument to
                    ' CalculateRemark1Variant131 for all seven groups, so one lookup per row
                    ' serves them all.
                    Dim w_Y101 As Decimal = _commonHelper.Round(Refer2("様式Y11", "Y102",
                        "年度 = '" & strNendo & "' And " _
                        & "都道府県番号 = " & intTodoufukenNo & " And " _
                        & "保険者番号 = " & intHokenjyaNo & " And " _
                        & "DIV = 1", ""), 3, enmRoundType.ROUND_OFF)

                    '-- 自己負担の計算 --
                    'Y304 自己負担区分１
                    Dim w_Y304Naiyou_1 As Decimal
                    ' Classifies group 1 from w_Y101 and its Y302 code. The result picks the
                    ' branch for Y314 and Y316 and is written to Y304 and, as text, to Y305.
                    ' Classes 1 and 3 take the table-rate path, 2 and 4 the unscaled path, and any
                    ' other value gives zeros.
                    w_Y304Naiyou_1 = CalculateRemark1Variant131(w_Y101, w_Y302)

                    'Y314 高額療養費支給額１
                    Dim w_Y314Naiyou_1 As Decimal
                    ' Y314 is chosen in order. When the input flag is 1, the stored tb1_Y314 is
                    ' kept. Otherwise class 1 or 3 reads TBL02 from 様式Y1TBL032 for TBL01 = rounded
                    ' Y306 and the same year, class 2 or 4 gives 1, and any other class gives 0.
                    ' The chosen value is then rounded to four decimals.
                    w_Y314Naiyou_1 = _commonHelper.Round(CDec(If(w_Y131Flg = 1, URdr("tb1_Y314"),
                                  If(w_Y304Naiyou_1 = 1 Or w_Y304Naiyou_1 = 3, Refer2("様式Y1TBL032",
                                                    "TBL02",
                                                    "TBL01 = " & w_Y306 & " And " _
                                                    & "NENDO = '" & strNendo & "'", ""),
                                  If(w_Y304Naiyou_1 = 2 Or w_Y304Naiyou_1 = 4, 1, 0)))), 4, enmRoundType.ROUND_OFF)

                    'Y316 (Y307－Y310)×Y314
                    Dim w_Y316Naiyou_1 As Decimal
                    ' For class 1 or 3, Y316 is (Y307 − Y310) × Y314 rounded down to a whole
                    ' number. For example, Y307 = 10000, Y310 = 2000 and Y314 = 0.3333 give 8000 ×
                    ' 0.3333 = 2666.4, stored as 2666. Class 2 or 4 takes Y307 − Y310 unscaled,
                    ' and other classes give 0.
                    w_Y316Naiyou_1 = If(w_Y304Naiyou_1 = 1 Or w_Y304Naiyou_1 = 3, _commonHelper.Round((w_Y307 - w_Y310) * w_Y314Naiyou_1, 0, enmRoundType.ROUND_DOWN),
                                     If(w_Y304Naiyou_1 = 2 Or w_Y304Naiyou_1 = 4, (w_Y307 - w_Y310), 0))

                    'Y304 自己負担区分２
                    Dim w_Y304Naiyou_2 As Decimal
                    ' Groups 2 to 7 repeat the same three steps on their own columns: the x02 code
                    ' feeds the classifier, x06 keys the table lookup, x14 is the kept value, and
                    ' x07 − x10 is the base amount.
                    w_Y304Naiyou_2 = CalculateRemark1Variant131(w_Y101, w_Y402)

                    'Y314 高額療養費支給額２
                    Dim w_Y314Naiyou_2 As Decimal
                    ' For group 2, the stored tb1_Y414 is kept when the input flag is 1, and Y406
                    ' keys the table lookup otherwise.
                    w_Y314Naiyou_2 = _commonHelper.Round(CDec(If(w_Y131Flg = 1, URdr("tb1_Y414"),
                                  If(w_Y304Naiyou_2 = 1 Or w_Y304Naiyou_2 = 3, Refer2("様式Y1TBL032",
                                                    "TBL02",
                                                    "TBL01 = " & w_Y406 & " And " _
                                                    & "NENDO = '" & strNendo & "'", ""),
                                  If(w_Y304Naiyou_2 = 2 Or w_Y304Naiyou_2 = 4, 1, 0)))), 4, enmRoundType.ROUND_OFF)

                    'Y316 (Y307－Y310)×Y314
                    Dim w_Y316Naiyou_2 As Decimal
                    ' The heading above names the group-1 columns, but this line computes Y416
                    ' from Y407, Y410 and Y414 for group 2.
                    w_Y316Naiyou_2 = If(w_Y304Naiyou_2 = 1 Or w_Y304Naiyou_2 = 3, _commonHelper.Round((w_Y407 - w_Y410) * w_Y314Naiyou_2, 0, enmRoundType.ROUND_DOWN),
                                     If(w_Y304Naiyou_2 = 2 Or w_Y304Naiyou_2 = 4, (w_Y407 - w_Y410), 0))

                    'Y304 自己負担区分３
                    Dim w_Y304Naiyou_3 As Decimal
                    ' The classifier input for group 3 is its own Y502 code, with the same w_Y101
                    ' shared by every group.
                    w_Y304Naiyou_3 = CalculateRemark1Variant131(w_Y101, w_Y502)

                    'Y314 高額療養費支給額３
                    Dim w_Y314Naiyou_3 As Decimal
                    ' For group 3, tb1_Y514 is kept under the input flag, and Y506 keys the table
                    ' lookup otherwise.
                    w_Y314Naiyou_3 = _commonHelper.Round(CDec(If(w_Y131Flg = 1, URdr("tb1_Y514"),
                                  If(w_Y304Naiyou_3 = 1 Or w_Y304Naiyou_3 = 3, Refer2("様式Y1TBL032",
                                                    "TBL02",
                                                    "TBL01 = " & w_Y506 & " And " _
                                                    & "NENDO = '" & strNendo & "'", ""),
                                  If(w_Y304Naiyou_3 = 2 Or w_Y304Naiyou_3 = 4, 1, 0)))), 4, enmRoundType.ROUND_OFF)

                    'Y316 (Y307－Y310)×Y314
                    Dim w_Y316Naiyou_3 As Decimal
                    ' This computes Y516 from Y507 − Y510 and Y514 for group 3, with the same
                    ' rounding-down rule.
                    w_Y316Naiyou_3 = If(w_Y304Naiyou_3 = 1 Or w_Y304Naiyou_3 = 3, _commonHelper.Round((w_Y507 - w_Y510) * w_Y314Naiyou_3, 0, enmRoundType.ROUND_DOWN),
                                     If(w_Y304Naiyou_3 = 2 Or w_Y304Naiyou_3 = 4, (w_Y507 - w_Y510), 0))

                    'Y304 自己負担区分４
                    Dim w_Y304Naiyou_4 As Decimal
                    ' The classifier input for group 4 is its Y602 code.
                    w_Y304Naiyou_4 = CalculateRemark1Variant131(w_Y101, w_Y602)

                    'Y314 高額療養費支給額４
                    Dim w_Y314Naiyou_4 As Decimal
                    ' For group 4, tb1_Y614 is kept under the input flag, and Y606 keys the table
                    ' lookup otherwise.
                    w_Y314Naiyou_4 = _commonHelper.Round(CDec(If(w_Y131Flg = 1, URdr("tb1_Y614"),
                                  If(w_Y304Naiyou_4 = 1 Or w_Y304Naiyou_4 = 3, Refer2("様式Y1TBL032",
                                                    "TBL02",
                                                    "TBL01 = " & w_Y606 & " And " _
                                                    & "NENDO = '" & strNendo & "'", ""),
                                  If(w_Y304Naiyou_4 = 2 Or w_Y304Naiyou_4 = 4, 1, 0)))), 4, enmRoundType.ROUND_OFF)

                    'Y316 (Y307－Y310)×Y314
                    Dim w_Y316Naiyou_4 As Decimal
                    ' This computes Y616 from Y607 − Y610 and Y614 for group 4.
                    w_Y316Naiyou_4 = If(w_Y304Naiyou_4 = 1 Or w_Y304Naiyou_4 = 3, _commonHelper.Round((w_Y607 - w_Y610) * w_Y314Naiyou_4, 0, enmRoundType.ROUND_DOWN),
                                     If(w_Y304Naiyou_4 = 2 Or w_Y304Naiyou_4 = 4, (w_Y607 - w_Y610), 0))

                    'Y304 自己負担区分5
                    Dim w_Y304Naiyou_5 As Decimal
                    ' The classifier input for group 5 is its Y702 code.
                    w_Y304Naiyou_5 = CalculateRemark1Variant131(w_Y101, w_Y702)

                    'Y314 高額療養費支給額５
                    Dim w_Y314Naiyou_5 As Decimal
                    ' For group 5, tb1_Y714 is kept under the input flag, and Y706 keys the table
                    ' lookup otherwise.
                    w_Y314Naiyou_5 = _commonHelper.Round(CDec(If(w_Y131Flg = 1, URdr("tb1_Y714"),
                                  If(w_Y304Naiyou_5 = 1 Or w_Y304Naiyou_5 = 3, Refer2("様式Y1TBL032",
                                                    "TBL02",
                                                    "TBL01 = " & w_Y706 & " And " _
                                                    & "NENDO = '" & strNendo & "'", ""),
                                  If(w_Y304Naiyou_5 = 2 Or w_Y304Naiyou_5 = 4, 1, 0)))), 4, enmRoundType.ROUND_OFF)

                    'Y316 (Y307－Y310)×Y314
                    Dim w_Y316Naiyou_5 As Decimal
                    ' This computes Y716 from Y707 − Y710 and Y714 for group 5.
                    w_Y316Naiyou_5 = If(w_Y304Naiyou_5 = 1 Or w_Y304Naiyou_5 = 3, _commonHelper.Round((w_Y707 - w_Y710) * w_Y314Naiyou_5, 0, enmRoundType.ROUND_DOWN),
                                     If(w_Y304Naiyou_5 = 2 Or w_Y304Naiyou_5 = 4, (w_Y707 - w_Y710), 0))

                    'Y304 自己負担区分6
                    Dim w_Y304Naiyou_6 As Decimal
                    ' The classifier input for group 6 is its Y802 code.
                    w_Y304Naiyou_6 = CalculateRemark1Variant131(w_Y101, w_Y802)

                    'Y314 高額療養費支給額6
                    Dim w_Y314Naiyou_6 As Decimal
                    ' For group 6, tb1_Y814 is kept under the input flag, and Y806 keys the table
                    ' lookup otherwise.
                    w_Y314Naiyou_6 = _commonHelper.Round(CDec(If(w_Y131Flg = 1, URdr("tb1_Y814"),
                                  If(w_Y304Naiyou_6 = 1 Or w_Y304Naiyou_6 = 3, Refer2("様式Y1TBL032",
                                                    "TBL02",
                                                    "TBL01 = " & w_Y806 & " And " _
                                                    & "NENDO = '" & strNendo & "'", ""),
                                  If(w_Y304Naiyou_6 = 2 Or w_Y304Naiyou_6 = 4, 1, 0)))), 4, enmRoundType.ROUND_OFF)

                    'Y316 (Y307－Y310)×Y314
                    Dim w_Y316Naiyou_6 As Decimal
                    ' This computes Y816 from Y807 − Y810 and Y814 for group 6.
                    w_Y316Naiyou_6 = If(w_Y304Naiyou_6 = 1 Or w_Y304Naiyou_6 = 3, _commonHelper.Round((w_Y807 - w_Y810) * w_Y314Naiyou_6, 0, enmRoundType.ROUND_DOWN),
                                     If(w_Y304Naiyou_6 = 2 Or w_Y304Naiyou_6 = 4, (w_Y807 - w_Y810), 0))

                    'Y304 自己負担区分7
                    Dim w_Y304Naiyou_7 As Decimal
                    ' The classifier input for group 7 is its Y902 code.
                    w_Y304Naiyou_7 = CalculateRemark1Variant131(w_Y101, w_Y902)

                    'Y314 高額療養費支給額7
                    Dim w_Y314Naiyou_7 As Decimal
                    ' For group 7, tb1_Y914 is kept under the input flag, and Y906 keys the table
                    ' lookup otherwise.
                    w_Y314Naiyou_7 = _commonHelper.Round(CDec(If(w_Y131Flg = 1, URdr("tb1_Y914"),
                                  If(w_Y304Naiyou_7 = 1 Or w_Y304Naiyou_7 = 3, Refer2("様式Y1TBL032",
                                                    "TBL02",
                                                    "TBL01 = " & w_Y906 & " And " _
                                                    & "NENDO = '" & strNendo & "'", ""),
                                  If(w_Y304Naiyou_7 = 2 Or w_Y304Naiyou_7 = 4, 1, 0)))), 4, enmRoundType.ROUND_OFF)

                    'Y316 (Y307－Y310)×Y314
                    Dim w_Y316Naiyou_7 As Decimal
                    ' This computes Y916 from Y907 − Y910 and Y914 for group 7.
                    w_Y316Naiyou_7 = If(w_Y304Naiyou_7 = 1 Or w_Y304Naiyou_7 = 3, _commonHelper.Round((w_Y907 - w_Y910) * w_Y314Naiyou_7, 0, enmRoundType.ROUND_DOWN),
                                     If(w_Y304Naiyou_7 = 2 Or w_Y304Naiyou_7 = 4, (w_Y907 - w_Y910), 0))

                    ' A DBNull text becomes an empty string. These values are written back
                    ' unchanged at the end of the SET list, so the only change they undergo is
                    ' that nulls turn into empty strings.
                    w_Y300 = If(IsDBNull(URdr("tb1_Y300")), "", URdr("tb1_Y300"))
                    w_Y400 = If(IsDBNull(URdr("tb1_Y400")), "", URdr("tb1_Y400"))
                    w_Y500 = If(IsDBNull(URdr("tb1_Y500")), "", URdr("tb1_Y500"))
                    w_Y600 = If(IsDBNull(URdr("tb1_Y600")), "", URdr("tb1_Y600"))
                    w_Y700 = If(IsDBNull(URdr("tb1_Y700")), "", URdr("tb1_Y700"))
                    w_Y800 = If(IsDBNull(URdr("tb1_Y800")), "", URdr("tb1_Y800"))
                    w_Y900 = If(IsDBNull(URdr("tb1_Y900")), "", URdr("tb1_Y900"))

                    ' Builds the SET list for one row. Only the first group also writes Y209 =
                    ' Y207 − Y208 − Y210 − Y211. Each group writes x03 as a label chosen from its
                    ' x02 code (1 to 4 map to the four labels, anything else gives empty text) and
                    ' x04 as the class. It also writes x05 as a label for the class and x09 = x07
                    ' − x08 − x10 − x11, followed by x14 and x16. Last comes x17 from
                    ' CalculateRemark3Variant131(class, x07, x10, x12, x16). Numbers are
                    ' concatenated as Decimal text, so x07 = 5000, x08 = 1000, x10 = 500 and x11 =
                    ' 0 put "x09 = 3500" into the statement.
                    UPDSQL = "UPDATE 様式Y11 SET "

                    '自己負担額１
                    UPDSQL = UPDSQL + " Y209 =  " & (w_Y207 - w_Y208 - w_Y210 - w_Y211)
                    ' Y216 is Y207 − Y210; for example, 12000 − 3000 writes 9000.
                    UPDSQL = UPDSQL + ",Y216 =  " & (w_Y207 - w_Y210)
                    ' Y217 is Y208 + Y212; for example, 1500 + 500 writes 2000.
                    UPDSQL = UPDSQL + ",Y217 =  " & (w_Y208 + w_Y212)
                    '表示用
                    UPDSQL = UPDSQL + ",Y303 =  '" & If(w_Y302 = 1, "１号現物", If(w_Y302 = 2, "１号償還払", If(w_Y302 = 3, "２号現物", If(w_Y302 = 4, "２号償還払", "")))) & "'"
                    '自己負担区分１
                    UPDSQL = UPDSQL + ",Y304 =  " & w_Y304Naiyou_1
                    '表示用
                    UPDSQL = UPDSQL + ",Y305 =  '" & If(w_Y304Naiyou_1 = 1, "１号該当", If(w_Y304Naiyou_1 = 2, "１号非該当", If(w_Y304Naiyou_1 = 3, "２号該当", If(w_Y304Naiyou_1 = 4, "２号非該当", "")))) & "'"
                    '自己負担額２
                    UPDSQL = UPDSQL + ",Y309 =  " & (w_Y307 - w_Y308 - w_Y310 - w_Y311)
                    'Y314
                    UPDSQL = UPDSQL + ",Y314 =  " & w_Y314Naiyou_1
                    'Y316
                    UPDSQL = UPDSQL + ",Y316 =  " & w_Y316Naiyou_1
                    'Y317
                    UPDSQL = UPDSQL + ",Y317 =  " & CalculateRemark3Variant131(w_Y304Naiyou_1, w_Y307, w_Y310, w_Y312, w_Y316Naiyou_1)

                    '表示用()
                    UPDSQL = UPDSQL + ",Y403 =  '" & If(w_Y402 = 1, "１号現物", If(w_Y402 = 2, "１号償還払", If(w_Y402 = 3, "２号現物", If(w_Y402 = 4, "２号償還払", "")))) & "'"
                    '自己負担区分２
                    UPDSQL = UPDSQL + ",Y404 =  " & w_Y304Naiyou_2
                    '表示用()
                    UPDSQL = UPDSQL + ",Y405 =  '" & If(w_Y304Naiyou_2 = 1, "１号該当", If(w_Y304Naiyou_2 = 2, "１号非該当", If(w_Y304Naiyou_2 = 3, "２号該当", If(w_Y304Naiyou_2 = 4, "２号非該当", "")))) & "'"
                    '自己負担額２
                    UPDSQL = UPDSQL + ",Y409 =  " & (w_Y407 - w_Y408 - w_Y410 - w_Y411)
                    'Y314
                    UPDSQL = UPDSQL + ",Y414 =  " & w_Y314Naiyou_2
                    'Y316
                    UPDSQL = UPDSQL + ",Y416 =  " & w_Y316Naiyou_2
                    'Y317
                    UPDSQL = UPDSQL + ",Y417 =  " & CalculateRemark3Variant131(w_Y304Naiyou_2, w_Y407, w_Y410, w_Y412, w_Y316Naiyou_2)

                    '表示用()
                    UPDSQL = UPDSQL + ",Y503 =  '" & If(w_Y502 = 1, "１号現物", If(w_Y502 = 2, "１号償還払", If(w_Y502 = 3, "２号現物", If(w_Y502 = 4, "２号償還払", "")))) & "'"
                    '自己負担区分３
                    UPDSQL = UPDSQL + ",Y504 =  " & w_Y304Naiyou_3
                    '表示用()
                    UPDSQL = UPDSQL + ",Y505 =  '" & If(w_Y304Naiyou_3 = 1, "１号該当", If(w_Y304Naiyou_3 = 2, "１号非該当", If(w_Y304Naiyou_3 = 3, "２号該当", If(w_Y304Naiyou_3 = 4, "２号非該当", "")))) & "'"
                    '自己負担額３
                    UPDSQL = UPDSQL + ",Y509 =  " & (w_Y507 - w_Y508 - w_Y510 - w_Y511)
                    'Y314
                    UPDSQL = UPDSQL + ",Y514 =  " & w_Y314Naiyou_3
                    'Y316
                    UPDSQL = UPDSQL + ",Y516 =  " & w_Y316Naiyou_3
                    'Y317
                    UPDSQL = UPDSQL + ",Y517 =  " & CalculateRemark3Variant131(w_Y304Naiyou_3, w_Y507, w_Y510, w_Y512, w_Y316Naiyou_3)


                    '表示用()
                    UPDSQL = UPDSQL + ",Y603 =  '" & If(w_Y602 = 1, "１号現物", If(w_Y602 = 2, "１号償還払", If(w_Y602 = 3, "２号現物", If(w_Y602 = 4, "２号償還払", "")))) & "'"
                    '自己負担区分4
                    UPDSQL = UPDSQL + ",Y604 =  " & w_Y304Naiyou_4
                    '表示用()
                    UPDSQL = UPDSQL + ",Y605 =  '" & If(w_Y304Naiyou_4 = 1, "１号該当", If(w_Y304Naiyou_4 = 2, "１号非該当", If(w_Y304Naiyou_4 = 3, "２号該当", If(w_Y304Naiyou_4 = 4, "２号非該当", "")))) & "'"
                    '自己負担額4
                    UPDSQL = UPDSQL + ",Y609 =  " & (w_Y607 - w_Y608 - w_Y610 - w_Y611)
                    'Y314
                    UPDSQL = UPDSQL + ",Y614 =  " & w_Y314Naiyou_4
                    'Y316
                    UPDSQL = UPDSQL + ",Y616 =  " & w_Y316Naiyou_4
                    'Y317
                    UPDSQL = UPDSQL + ",Y617 =  " & CalculateRemark3Variant131(w_Y304Naiyou_4, w_Y607, w_Y610, w_Y612, w_Y316Naiyou_4)

                    '表示用()
                    UPDSQL = UPDSQL + ",Y703 =  '" & If(w_Y702 = 1, "１号現物", If(w_Y702 = 2, "１号償還払", If(w_Y702 = 3, "２号現物", If(w_Y702 = 4, "２号償還払", "")))) & "'"
                    '自己負担区分5
                    UPDSQL = UPDSQL + ",Y704 =  " & w_Y304Naiyou_5
                    '表示用()
                    UPDSQL = UPDSQL + ",Y705 =  '" & If(w_Y304Naiyou_5 = 1, "１号該当", If(w_Y304Naiyou_5 = 2, "１号非該当", If(w_Y304Naiyou_5 = 3, "２号該当", If(w_Y304Naiyou_5 = 4, "２号非該当", "")))) & "'"
                    '自己負担額5
                    UPDSQL = UPDSQL + ",Y709 =  " & (w_Y707 - w_Y708 - w_Y710 - w_Y711)
                    'Y314
                    UPDSQL = UPDSQL + ",Y714 =  " & w_Y314Naiyou_5
                    'Y316
                    UPDSQL = UPDSQL + ",Y716 =  " & w_Y316Naiyou_5
                    'Y317
                    UPDSQL = UPDSQL + ",Y717 =  " & CalculateRemark3Variant131(w_Y304Naiyou_5, w_Y707, w_Y710, w_Y712, w_Y316Naiyou_5)

                    '表示用()
                    UPDSQL = UPDSQL + ",Y803 =  '" & If(w_Y802 = 1, "１号現物", If(w_Y802 = 2, "１号償還払", If(w_Y802 = 3, "２号現物", If(w_Y802 = 4, "２号償還払", "")))) & "'"
                    '自己負担区分6
                    UPDSQL = UPDSQL + ",Y804 =  " & w_Y304Naiyou_6
                    '表示用()
                    UPDSQL = UPDSQL + ",Y805 =  '" & If(w_Y304Naiyou_6 = 1, "１号該当", If(w_Y304Naiyou_6 = 2, "１号非該当", If(w_Y304Naiyou_6 = 3, "２号該当", If(w_Y304Naiyou_6 = 4, "２号非該当", "")))) & "'"
                    '自己負担額6
                    UPDSQL = UPDSQL + ",Y809 =  " & (w_Y807 - w_Y808 - w_Y810 - w_Y811)
                    'Y314
                    UPDSQL = UPDSQL + ",Y814 =  " & w_Y314Naiyou_6
                    'Y316
                    UPDSQL = UPDSQL + ",Y816 =  " & w_Y316Naiyou_6
                    'Y317
                    UPDSQL = UPDSQL + ",Y817 =  " & CalculateRemark3Variant131(w_Y304Naiyou_6, w_Y807, w_Y810, w_Y812, w_Y316Naiyou_6)

                    '表示用()
                    UPDSQL = UPDSQL + ",Y903 =  '" & If(w_Y902 = 1, "１号現物", If(w_Y902 = 2, "１号償還払", If(w_Y902 = 3, "２号現物", If(w_Y902 = 4, "２号償還払", "")))) & "'"
                    '自己負担区分7
                    UPDSQL = UPDSQL + ",Y904 =  " & w_Y304Naiyou_7
                    '表示用()
                    UPDSQL = UPDSQL + ",Y905 =  '" & If(w_Y304Naiyou_7 = 1, "１号該当", If(w_Y304Naiyou_7 = 2, "１号非該当", If(w_Y304Naiyou_7 = 3, "２号該当", If(w_Y304Naiyou_7 = 4, "２号非該当", "")))) & "'"
                    '自己負担額7
                    UPDSQL = UPDSQL + ",Y909 =  " & (w_Y907 - w_Y908 - w_Y910 - w_Y911)
                    'Y314
                    UPDSQL = UPDSQL + ",Y914 =  " & w_Y314Naiyou_7
                    'Y316
                    UPDSQL = UPDSQL + ",Y916 =  " & w_Y316Naiyou_7
                    'Y317
                    UPDSQL = UPDSQL + ",Y917 =  " & CalculateRemark3Variant131(w_Y304Naiyou_7, w_Y907, w_Y910, w_Y912, w_Y316Naiyou_7)

                    ' Single quotes inside the text are doubled so the literal stays well formed,
                    ' so a stored A'B is written as 'A''B' and reads back as A'B.
                    UPDSQL = UPDSQL + ",Y300 = '" & Replace(w_Y300, "'", "''") & "'"
                    UPDSQL = UPDSQL + ",Y400 = '" & Replace(w_Y400, "'", "''") & "'"
                    UPDSQL = UPDSQL + ",Y500 = '" & Replace(w_Y500, "'", "''") & "'"
                    UPDSQL = UPDSQL + ",Y600 = '" & Replace(w_Y600, "'", "''") & "'"
                    UPDSQL = UPDSQL + ",Y700 = '" & Replace(w_Y700, "'", "''") & "'"
                    UPDSQL = UPDSQL + ",Y800 = '" & Replace(w_Y800, "'", "''") & "'"
                    UPDSQL = UPDSQL + ",Y900 = '" & Replace(w_Y900, "'", "''") & "'"
                    ' The WHERE clause targets only the row just read, keyed by its PKSEQ, so each
                    ' statement changes at most that one row.
                    UPDSQL = UPDSQL + (" where PKSEQ = " & URdr("tb1_PKSEQ") & ";")
                    ' The update runs immediately, once per row, while URdr is still positioned on
                    ' the row. Rows updated before a later failure are not undone by this method.
                    _database.ExecuteSql(UPDSQL)
                Loop

            End If

            ' Reached only when every selected row has been processed without an exception.
            bln = True

        Catch ex As Exception
            ' Prefixes the method name to the message and keeps the original as InnerException, so
            ' a failure reaches the caller as an exception rather than as a False result.
            Throw New Exception("変Y131更 " & ex.Message, ex)

        Finally
            ' Disposes the reader on both success and failure; the check covers the case where
            ' ExecuteSql2 threw and URdr is still Nothing.
            If URdr IsNot Nothing Then
                URdr.Dispose()
            End If

        End Try

        ' Since Catch always rethrows, this line is reached only after bln was set True, so
        ' callers get either True or an exception.
        Return bln

    End Function

End Class
