' Recalculates the derived columns of the 様式Y11 rows with DIV = 2 for the class's FiscalYear and
' PrefectureNumber. It works either on the single InsurerNumber or on every insurer whose 保険者マスタ
' row has SEL = 1. For each row returned by the ODBC reader, it fetches the matching 様式Y12 入力フラグ
' and the DIV = 1 row's Y102. It then walks seven parallel blocks, Y3xx through Y9xx, and in each
' derives a category code with CalcY121Remark1, a rate, an amount and a remark via
' CalcY121Remark3. Everything is written back in one UPDATE per row, keyed on PKSEQ. Option Strict
' Off is relied on throughout, because reader values of type Object are assigned to Decimal, Date
' and String variables without explicit casts.
Option Strict Off
Imports System.Data.Odbc

Partial Public Class ClsKousinC

    ''' <summary>
    ''' 【様式Y11】の再計算を行う
    ''' </summary>
    ''' <param name="gikbn1">0 単一保険者 1 保険者マスタで選択された保険者</param>
    ''' <returns>更新成功の場合、True</returns>
    Public Function 変Y121更(ByVal gikbn1 As Integer) As Boolean
        ' Declared outside the Try so the Finally block can dispose it; it stays Nothing if
        ' ExecuteSql2 throws before returning.
        Dim adoReader As Odbc.OdbcDataReader = Nothing
        変Y121更 = False
        ' Every column gets a tb1_ alias, and the reader lookups below index by these aliases, so
        ' renaming one here means renaming its lookup too.
        Dim SQL As String = "select "
        SQL += " tb1.PKSEQ as tb1_PKSEQ"
        SQL += ",tb1.年度 as tb1_年度"
        SQL += ",tb1.都道府県番号 as tb1_都道府県番号"
        SQL += ",tb1.保険者番号 as tb1_保険者番号"
        SQL += ",tb1.Y207 as tb1_Y207"
        SQL += ",tb1.Y208 as tb1_Y208"
        SQL += ",tb1.Y209 as tb1_Y209"
        SQL += ",tb1.Y210 as tb1_Y210"
        SQL += ",tb1.Y211 as tb1_Y211"
        SQL += ",tb1.Y212 as tb1_Y212"
        SQL += ",tb1.Y216 as tb1_Y216"
        SQL += ",tb1.Y217 as tb1_Y217"
        SQL += ",tb1.Y300 as tb1_Y300"
        SQL += ",tb1.Y301 as tb1_Y301"
        SQL += ",tb1.Y302 as tb1_Y302"
        SQL += ",tb1.Y303 as tb1_Y303"
        SQL += ",tb1.Y304 as tb1_Y304"
        SQL += ",tb1.Y305 as tb1_Y305"
        SQL += ",tb1.Y306 as tb1_Y306"
        SQL += ",tb1.Y307 as tb1_Y307"
        SQL += ",tb1.Y308 as tb1_Y308"
        SQL += ",tb1.Y309 as tb1_Y309"
        SQL += ",tb1.Y310 as tb1_Y310"
        SQL += ",tb1.Y311 as tb1_Y311"
        SQL += ",tb1.Y312 as tb1_Y312"
        SQL += ",tb1.Y314 as tb1_Y314"
        SQL += ",tb1.Y316 as tb1_Y316"
        SQL += ",tb1.Y317 as tb1_Y317"
        SQL += ",tb1.Y400 as tb1_Y400"
        SQL += ",tb1.Y401 as tb1_Y401"
        SQL += ",tb1.Y402 as tb1_Y402"
        SQL += ",tb1.Y403 as tb1_Y403"
        SQL += ",tb1.Y404 as tb1_Y404"
        SQL += ",tb1.Y405 as tb1_Y405"
        SQL += ",tb1.Y406 as tb1_Y406"
        SQL += ",tb1.Y407 as tb1_Y407"
        SQL += ",tb1.Y408 as tb1_Y408"
        SQL += ",tb1.Y409 as tb1_Y409"
        SQL += ",tb1.Y410 as tb1_Y410"
        SQL += ",tb1.Y411 as tb1_Y411"
        SQL += ",tb1.Y412 as tb1_Y412"
        SQL += ",tb1.Y414 as tb1_Y414"
        SQL += ",tb1.Y416 as tb1_Y416"
        SQL += ",tb1.Y417 as tb1_Y417"
        SQL += ",tb1.Y500 as tb1_Y500"
        SQL += ",tb1.Y501 as tb1_Y501"
        SQL += ",tb1.Y502 as tb1_Y502"
        SQL += ",tb1.Y503 as tb1_Y503"
        SQL += ",tb1.Y504 as tb1_Y504"
        SQL += ",tb1.Y505 as tb1_Y505"
        SQL += ",tb1.Y506 as tb1_Y506"
        SQL += ",tb1.Y507 as tb1_Y507"
        SQL += ",tb1.Y508 as tb1_Y508"
        SQL += ",tb1.Y509 as tb1_Y509"
        SQL += ",tb1.Y510 as tb1_Y510"
        SQL += ",tb1.Y511 as tb1_Y511"
        SQL += ",tb1.Y512 as tb1_Y512"
        SQL += ",tb1.Y514 as tb1_Y514"
        SQL += ",tb1.Y516 as tb1_Y516"
        SQL += ",tb1.Y517 as tb1_Y517"
        SQL += ",tb1.Y600 as tb1_Y600"
        SQL += ",tb1.Y601 as tb1_Y601"
        SQL += ",tb1.Y602 as tb1_Y602"
        SQL += ",tb1.Y603 as tb1_Y603"
        SQL += ",tb1.Y604 as tb1_Y604"
        SQL += ",tb1.Y605 as tb1_Y605"
        SQL += ",tb1.Y606 as tb1_Y606"
        SQL += ",tb1.Y607 as tb1_Y607"
        SQL += ",tb1.Y608 as tb1_Y608"
        SQL += ",tb1.Y609 as tb1_Y609"
        SQL += ",tb1.Y610 as tb1_Y610"
        SQL += ",tb1.Y611 as tb1_Y611"
        SQL += ",tb1.Y612 as tb1_Y612"
        SQL += ",tb1.Y614 as tb1_Y614"
        SQL += ",tb1.Y616 as tb1_Y616"
        SQL += ",tb1.Y617 as tb1_Y617"
        SQL += ",tb1.Y700 as tb1_Y700"
        SQL += ",tb1.Y701 as tb1_Y701"
        SQL += ",tb1.Y702 as tb1_Y702"
        SQL += ",tb1.Y703 as tb1_Y703"
        SQL += ",tb1.Y704 as tb1_Y704"
        SQL += ",tb1.Y705 as tb1_Y705"
        SQL += ",tb1.Y706 as tb1_Y706"
        SQL += ",tb1.Y707 as tb1_Y707"
        SQL += ",tb1.Y708 as tb1_Y708"
        SQL += ",tb1.Y709 as tb1_Y709"
        SQL += ",tb1.Y710 as tb1_Y710"
        SQL += ",tb1.Y711 as tb1_Y711"
        SQL += ",tb1.Y712 as tb1_Y712"
        SQL += ",tb1.Y714 as tb1_Y714"
        SQL += ",tb1.Y716 as tb1_Y716"
        SQL += ",tb1.Y717 as tb1_Y717"
        SQL += ",tb1.Y800 as tb1_Y800"
        SQL += ",tb1.Y801 as tb1_Y801"
        SQL += ",tb1.Y802 as tb1_Y802"
        SQL += ",tb1.Y803 as tb1_Y803"
        SQL += ",tb1.Y804 as tb1_Y804"
        SQL += ",tb1.Y805 as tb1_Y805"
        SQL += ",tb1.Y806 as tb1_Y806"
        SQL += ",tb1.Y807 as tb1_Y807"
        SQL += ",tb1.Y808 as tb1_Y808"
        SQL += ",tb1.Y809 as tb1_Y809"
        SQL += ",tb1.Y810 as tb1_Y810"
        SQL += ",tb1.Y811 as tb1_Y811"
        SQL += ",tb1.Y812 as tb1_Y812"
        SQL += ",tb1.Y814 as tb1_Y814"
        SQL += ",tb1.Y816 as tb1_Y816"
        SQL += ",tb1.Y817 as tb1_Y817"
        SQL += ",tb1.Y900 as tb1_Y900"
        SQL += ",tb1.Y901 as tb1_Y901"
        SQL += ",tb1.Y902 as tb1_Y902"
        SQL += ",tb1.Y903 as tb1_Y903"
        SQL += ",tb1.Y904 as tb1_Y904"
        SQL += ",tb1.Y905 as tb1_Y905"
        SQL += ",tb1.Y906 as tb1_Y906"
        SQL += ",tb1.Y907 as tb1_Y907"
        SQL += ",tb1.Y908 as tb1_Y908"
        SQL += ",tb1.Y909 as tb1_Y909"
        SQL += ",tb1.Y910 as tb1_Y910"
        SQL += ",tb1.Y911 as tb1_Y911"
        SQL += ",tb1.Y912 as tb1_Y912"
        SQL += ",tb1.Y914 as tb1_Y914"
        SQL += ",tb1.Y916 as tb1_Y916"
        SQL += ",tb1.Y917 as tb1_Y917"
        SQL += " from 様式Y11 as tb1"
        ' The filter values are concatenated straight into the SQL text; 年度 is quoted as a string
        ' literal while the prefecture and insurer numbers are embedded as bare numbers.
        SQL += "  where tb1.年度 =  '" & FiscalYear & "' "
        SQL += " and  tb1.都道府県番号 =  " & PrefectureNumber.ToString
        ' gikbn1 is embedded as a literal so the database itself picks the branch. With 0 the text
        ' reads "(( 0 = 0 and 保険者番号 = InsurerNumber) or ( 0= 1 ...))", so only the left branch can
        ' match. With 1 only the master-flag branch can match, and with any other value neither
        ' branch matches and no rows come back.
        SQL += "  and  (( " & gikbn1.ToString & " = 0 "
        SQL += " and  tb1.保険者番号 =  " & InsurerNumber.ToString & ")"
        SQL += "  or  ( " & gikbn1.ToString & "= 1 "
        SQL += " and  "
        ' Correlated subquery on TCD/HCD; when an insurer has no master row the subquery yields
        ' NULL, the "= 1" test is not true, and that row is excluded.
        SQL += " (select SEL from 保険者マスタ"
        SQL += " where  TCD = tb1.都道府県番号 "
        SQL += " and  HCD = tb1.保険者番号)"
        SQL += "  = 1))"
        ' Only DIV = 2 rows are read and updated; the DIV = 1 row with the same key is consulted
        ' separately for Y102.
        SQL += "  and  tb1.DIV = 2 "

        Try
            adoReader = _database.ExecuteSql2(SQL)
            Dim strSQL3 As String
            ' With no matching rows the loop is skipped and the function still returns True.
            If adoReader.HasRows = True Then
                While adoReader.Read() = True

                    ' These implicit conversions throw if a column holds DBNull, and that
                    ' exception is rethrown by the Catch below with the method name prefixed.
                    Dim i1_年度 As Date = adoReader("tb1_年度")
                    Dim i1_都道府県番号 As Decimal = adoReader("tb1_都道府県番号")
                    Dim i1_保険者番号 As Decimal = adoReader("tb1_保険者番号")

                    Dim i1_Y207 As Decimal = adoReader("tb1_Y207")
                    Dim i1_Y208 As Decimal = adoReader("tb1_Y208")
                    Dim i1_Y210 As Decimal = adoReader("tb1_Y210")
                    Dim i1_Y211 As Decimal = adoReader("tb1_Y211")
                    Dim i1_Y212 As Decimal = adoReader("tb1_Y212")
                    Dim i1_Y302 As Decimal = adoReader("tb1_Y302")
                    ' Y306 and its counterparts in the other blocks are rounded to one decimal
                    ' place, and it is this rounded value that becomes the TBL01 key in the
                    ' 様式Y1TBL02 lookup for the block.
                    Dim i1_Y306 As Decimal = _commonHelper.Round(CDec(adoReader("tb1_Y306")), 1, enmRoundType.ROUND_OFF)
                    Dim i1_Y307 As Decimal = adoReader("tb1_Y307")
                    Dim i1_Y308 As Decimal = adoReader("tb1_Y308")
                    Dim i1_Y310 As Decimal = adoReader("tb1_Y310")
                    Dim i1_Y311 As Decimal = adoReader("tb1_Y311")
                    Dim i1_Y312 As Decimal = adoReader("tb1_Y312")
                    Dim i1_Y402 As Decimal = adoReader("tb1_Y402")
                    Dim i1_Y406 As Decimal = _commonHelper.Round(CDec(adoReader("tb1_Y406")), 1, enmRoundType.ROUND_OFF)
                    Dim i1_Y407 As Decimal = adoReader("tb1_Y407")
                    Dim i1_Y408 As Decimal = adoReader("tb1_Y408")
                    Dim i1_Y410 As Decimal = adoReader("tb1_Y410")
                    Dim i1_Y411 As Decimal = adoReader("tb1_Y411")
                    Dim i1_Y412 As Decimal = adoReader("tb1_Y412")
                    Dim i1_Y502 As Decimal = adoReader("tb1_Y502")
                    Dim i1_Y506 As Decimal = _commonHelper.Round(CDec(adoReader("tb1_Y506")), 1, enmRoundType.ROUND_OFF)
                    Dim i1_Y507 As Decimal = adoReader("tb1_Y507")
                    Dim i1_Y508 As Decimal = adoReader("tb1_Y508")
                    Dim i1_Y510 As Decimal = adoReader("tb1_Y510")
                    Dim i1_Y511 As Decimal = adoReader("tb1_Y511")
                    Dim i1_Y512 As Decimal = adoReader("tb1_Y512")
                    Dim i1_Y602 As Decimal = adoReader("tb1_Y602")
                    Dim i1_Y606 As Decimal = _commonHelper.Round(CDec(adoReader("tb1_Y606")), 1, enmRoundType.ROUND_OFF)
                    Dim i1_Y607 As Decimal = adoReader("tb1_Y607")
                    Dim i1_Y608 As Decimal = adoReader("tb1_Y608")
                    Dim i1_Y610 As Decimal = adoReader("tb1_Y610")
                    Dim i1_Y611 As Decimal = adoReader("tb1_Y611")
                    Dim i1_Y612 As Decimal = adoReader("tb1_Y612")
                    Dim i1_Y702 As Decimal = adoReader("tb1_Y702")
                    Dim i1_Y706 As Decimal = _commonHelper.Round(CDec(adoReader("tb1_Y706")), 1, enmRoundType.ROUND_OFF)
                    Dim i1_Y707 As Decimal = adoReader("tb1_Y707")
                    Dim i1_Y708 As Decimal = adoReader("tb1_Y708")
                    Dim i1_Y710 As Decimal = adoReader("tb1_Y710")
                    Dim i1_Y711 As Decimal = adoReader("tb1_Y711")
                    Dim i1_Y712 As Decimal = adoReader("tb1_Y712")
                    Dim i1_Y802 As Decimal = adoReader("tb1_Y802")
                    Dim i1_Y806 As Decimal = _commonHelper.Round(CDec(adoReader("tb1_Y806")), 1, enmRoundType.ROUND_OFF)
                    Dim i1_Y807 As Decimal = adoReader("tb1_Y807")
                    Dim i1_Y808 As Decimal = adoReader("tb1_Y808")
                    Dim i1_Y810 As Decimal = adoReader("tb1_Y810")
                    Dim i1_Y811 As Decimal = adoReader("tb1_Y811")
                    Dim i1_Y812 As Decimal = adoReader("tb1_Y812")
                    Dim i1_Y902 As Decimal = adoReader("tb1_Y902")
                    Dim i1_Y906 As Decimal = _commonHelper.Round(CDec(adoReader("tb1_Y906")), 1, enmRoundType.ROUND_OFF)
                    Dim i1_Y907 As Decimal = adoReader("tb1_Y907")
                    Dim i1_Y908 As Decimal = adoReader("tb1_Y908")
                    Dim i1_Y910 As Decimal = adoReader("tb1_Y910")
                    Dim i1_Y911 As Decimal = adoReader("tb1_Y911")
                    Dim i1_Y912 As Decimal = adoReader("tb1_Y912")

                    ' Per-row lookup of the 様式Y12 row with the same 年度, 都道府県番号 and 保険者番号 and DIV =
                    ' 2. When its 入力フラグ equals 1, every block keeps the rate already stored in the
                    ' row instead of recomputing it.
                    Dim w_入力フラグ As Decimal = Refer2("様式Y12", "入力フラグ",
                                                     "年度 = '" & i1_年度 & "'" &
                                                     " And 都道府県番号 = " & i1_都道府県番号 &
                                                     " And 保険者番号 = " & i1_保険者番号 &
                                                     " And DIV = 2", "")

                    ' Y102 comes from the DIV = 1 row of the same key, rounded to three decimal
                    ' places, and is shared by all seven CalcY121Remark1 calls below.
                    Dim w_Y102 As Decimal = _commonHelper.Round(Refer2("様式Y11", "Y102",
                                                     "年度 = '" & i1_年度 & "'" &
                                                     " And 都道府県番号 = " & i1_都道府県番号 &
                                                     " And 保険者番号 = " & i1_保険者番号 &
                                                     " And DIV = 1", ""), 3, enmRoundType.ROUND_OFF)

                    ' The code returned here drives the rest of the block. Codes 1 and 3 take a
                    ' table rate and a rate-adjusted amount, codes 2 and 4 take rate 1 and the
                    ' plain difference, and any other value gives 0 for both.
                    Dim w_Y304 As Decimal = CalcY121Remark1(w_Y102, i1_Y302)
                    ' The rate is chosen by If(), which evaluates only the chosen branch, so
                    ' Refer2 is queried only when needed. When the flag is 1, the stored Y314 is
                    ' kept. Otherwise codes 1 or 3 look up TBL02 by rounded Y306 and year, codes 2
                    ' or 4 give 1, and anything else gives 0. The result, including a kept stored
                    ' value, is rounded to four decimal places, so code 2 stores 1.0000.
                    Dim w_Y314 As Decimal = _commonHelper.Round(CDec(If(w_入力フラグ = 1, adoReader("tb1_Y314"),
                                        If(w_Y304 = 1 Or w_Y304 = 3,
                                           Refer2("様式Y1TBL02", "TBL02", "TBL01 = " & i1_Y306 & " And NENDO = '" & i1_年度 & "'", ""),
                                           If(w_Y304 = 2 Or w_Y304 = 4, 1, 0)
                                           )
                                        )), 4, enmRoundType.ROUND_OFF)

                    ' For codes 1 or 3, (Y307 − Y310) × rate is rounded to zero decimals in
                    ' ROUND_DOWN mode; for example 1000 − 200 = 800 at rate 0.9 gives 720. For
                    ' codes 2 or 4 the difference is used unchanged, and otherwise the result is
                    ' 0.
                    Dim w_Y316 As Decimal = If(w_Y304 = 1 Or w_Y304 = 3,
                        _commonHelper.Round((i1_Y307 - i1_Y310) * w_Y314, 0, enmRoundType.ROUND_DOWN),
                        If(w_Y304 = 2 Or w_Y304 = 4,
                           i1_Y307 - i1_Y310, 0))

                    ' The Y4xx block repeats the Y3xx logic, with code from Y402, lookup key Y406,
                    ' and stored rate Y414 kept when the flag is 1.
                    Dim w_Y405 As Decimal = CalcY121Remark1(w_Y102, i1_Y402)
                    Dim w_Y414 As Decimal = _commonHelper.Round(CDec(If(w_入力フラグ = 1, adoReader("tb1_Y414"),
                                        If(w_Y405 = 1 Or w_Y405 = 3,
                                           Refer2("様式Y1TBL02", "TBL02", "TBL01 = " & i1_Y406 & " And NENDO = '" & i1_年度 & "'", ""),
                                           If(w_Y405 = 2 Or w_Y405 = 4, 1, 0)
                                           )
                                        )), 4, enmRoundType.ROUND_OFF)

                    ' Amount for the Y4xx block, from Y407 − Y410 scaled by w_Y414 under the same
                    ' code rules as w_Y316.
                    Dim w_Y416 As Decimal = If(w_Y405 = 1 Or w_Y405 = 3,
                        _commonHelper.Round((i1_Y407 - i1_Y410) * w_Y414, 0, enmRoundType.ROUND_DOWN),
                        If(w_Y405 = 2 Or w_Y405 = 4,
                           i1_Y407 - i1_Y410, 0))

                    ' The Y5xx block follows the same pattern, with its code from Y502.
                    Dim w_Y505 As Decimal = CalcY121Remark1(w_Y102, i1_Y502)
                    ' The rate is looked up by the rounded Y506 unless the 入力フラグ keeps the stored
                    ' Y514.
                    Dim w_Y514 As Decimal = _commonHelper.Round(CDec(If(w_入力フラグ = 1, adoReader("tb1_Y514"),
                                        If(w_Y505 = 1 Or w_Y505 = 3,
                                           Refer2("様式Y1TBL02", "TBL02", "TBL01 = " & i1_Y506 & " And NENDO = '" & i1_年度 & "'", ""),
                                           If(w_Y505 = 2 Or w_Y505 = 4, 1, 0)
                                           )
                                        )), 4, enmRoundType.ROUND_OFF)

                    ' Amount for the Y5xx block, from Y507 − Y510.
                    Dim w_Y516 As Decimal = If(w_Y505 = 1 Or w_Y505 = 3,
                           _commonHelper.Round((i1_Y507 - i1_Y510) * w_Y514, 0, enmRoundType.ROUND_DOWN),
                           If(w_Y505 = 2 Or w_Y505 = 4,
                              i1_Y507 - i1_Y510, 0))

                    ' The Y6xx block uses its code from Y602.
                    Dim w_Y605 As Decimal = CalcY121Remark1(w_Y102, i1_Y602)
                    ' The rate comes from TBL02 keyed by the rounded Y606, or the stored Y614 is
                    ' kept when the flag is 1.
                    Dim w_Y614 As Decimal = _commonHelper.Round(CDec(If(w_入力フラグ = 1, adoReader("tb1_Y614"),
                                        If(w_Y605 = 1 Or w_Y605 = 3,
                                           Refer2("様式Y1TBL02", "TBL02", "TBL01 = " & i1_Y606 & " And NENDO = '" & i1_年度 & "'", ""),
                                           If(w_Y605 = 2 Or w_Y605 = 4, 1, 0)
                                           )
                                        )), 4, enmRoundType.ROUND_OFF)

                    ' Amount for the Y6xx block, from Y607 − Y610.
                    Dim w_Y616 As Decimal = If(w_Y605 = 1 Or w_Y605 = 3,
                          _commonHelper.Round((i1_Y607 - i1_Y610) * w_Y614, 0, enmRoundType.ROUND_DOWN),
                          If(w_Y605 = 2 Or w_Y605 = 4,
                             i1_Y607 - i1_Y610, 0))

                    ' The Y7xx block uses its code from Y702.
                    Dim w_Y705 As Decimal = CalcY121Remark1(w_Y102, i1_Y702)
                    ' The rate comes from TBL02 keyed by the rounded Y706, or the stored Y714 is
                    ' kept.
                    Dim w_Y714 As Decimal = _commonHelper.Round(CDec(If(w_入力フラグ = 1, adoReader("tb1_Y714"),
                                        If(w_Y705 = 1 Or w_Y705 = 3,
                                           Refer2("様式Y1TBL02", "TBL02", "TBL01 = " & i1_Y706 & " And NENDO = '" & i1_年度 & "'", ""),
                                           If(w_Y705 = 2 Or w_Y705 = 4, 1, 0)
                                           )
                                        )), 4, enmRoundType.ROUND_OFF)

                    ' Unlike the other blocks, the ROUND_DOWN rounding wraps the whole If here.
                    ' For codes 2 or 4 the plain difference Y707 − Y710 is therefore also rounded
                    ' to zero decimals, whereas the other blocks pass that difference through as
                    ' it is.
                    Dim w_Y716 As Decimal = _commonHelper.Round(If(w_Y705 = 1 Or w_Y705 = 3,
                          (i1_Y707 - i1_Y710) * w_Y714,
                          If(w_Y705 = 2 Or w_Y705 = 4,
                             i1_Y707 - i1_Y710, 0)), 0, enmRoundType.ROUND_DOWN)

                    ' The Y8xx block uses its code from Y802.
                    Dim w_Y805 As Decimal = CalcY121Remark1(w_Y102, i1_Y802)
                    ' The rate comes from TBL02 keyed by the rounded Y806, or the stored Y814 is
                    ' kept.
                    Dim w_Y814 As Decimal = _commonHelper.Round(CDec(If(w_入力フラグ = 1, adoReader("tb1_Y814"),
                                        If(w_Y805 = 1 Or w_Y805 = 3,
                                           Refer2("様式Y1TBL02", "TBL02", "TBL01 = " & i1_Y806 & " And NENDO = '" & i1_年度 & "'", ""),
                                           If(w_Y805 = 2 Or w_Y805 = 4, 1, 0)
                                           )
                                        )), 4, enmRoundType.ROUND_OFF)

                    ' Amount for the Y8xx block, from Y807 − Y810.
                    Dim w_Y816 As Decimal = If(w_Y805 = 1 Or w_Y805 = 3,
                        _commonHelper.Round((i1_Y807 - i1_Y810) * w_Y814, 0, enmRoundType.ROUND_DOWN),
                        If(w_Y805 = 2 Or w_Y805 = 4,
                           i1_Y807 - i1_Y810, 0))

                    ' The Y9xx block uses its code from Y902.
                    Dim w_Y905 As Decimal = CalcY121Remark1(w_Y102, i1_Y902)
                    ' The rate comes from TBL02 keyed by the rounded Y906, or the stored Y914 is
                    ' kept.
                    Dim w_Y914 As Decimal = _commonHelper.Round(CDec(If(w_入力フラグ = 1, adoReader("tb1_Y914"),
                                        If(w_Y905 = 1 Or w_Y905 = 3,
                                           Refer2("様式Y1TBL02", "TBL02", "TBL01 = " & i1_Y906 & " And NENDO = '" & i1_年度 & "'", ""),
                                           If(w_Y905 = 2 Or w_Y905 = 4, 1, 0)
                                           )
                                        )), 4, enmRoundType.ROUND_OFF)

                    ' Amount for the Y9xx block, from Y907 − Y910.
                    Dim w_Y916 As Decimal = If(w_Y905 = 1 Or w_Y905 = 3,
                        _commonHelper.Round((i1_Y907 - i1_Y910) * w_Y914, 0, enmRoundType.ROUND_DOWN),
                        If(w_Y905 = 2 Or w_Y905 = 4,
                           i1_Y907 - i1_Y910, 0))

                    ' Text columns map DBNull to an empty string so the quote-doubling below has a
                    ' string to work on; their values are written back as read.
                    Dim Y300 As String = If(IsDBNull(adoReader("tb1_Y300")), "", adoReader("tb1_Y300"))
                    Dim Y400 As String = If(IsDBNull(adoReader("tb1_Y400")), "", adoReader("tb1_Y400"))
                    Dim Y500 As String = If(IsDBNull(adoReader("tb1_Y500")), "", adoReader("tb1_Y500"))
                    Dim Y600 As String = If(IsDBNull(adoReader("tb1_Y600")), "", adoReader("tb1_Y600"))
                    Dim Y700 As String = If(IsDBNull(adoReader("tb1_Y700")), "", adoReader("tb1_Y700"))
                    Dim Y800 As String = If(IsDBNull(adoReader("tb1_Y800")), "", adoReader("tb1_Y800"))
                    Dim Y900 As String = If(IsDBNull(adoReader("tb1_Y900")), "", adoReader("tb1_Y900"))

                    ' One UPDATE per row, covering every derived column of all seven blocks, is
                    ' built and sent before the reader moves to the next row.
                    strSQL3 = "UPDATE 様式Y11 SET "
                    ' Worked case: Y207 = 1000, Y208 = 100, Y210 = 200 and Y211 = 50 give Y209 =
                    ' 650, Y216 = 800, and Y217 = 100 + Y212.
                    strSQL3 += " Y209 =  " & (i1_Y207 - i1_Y208 - i1_Y210 - i1_Y211)
                    strSQL3 += ",Y216 =  " & (i1_Y207 - i1_Y210)
                    strSQL3 += ",Y217 =  " & (i1_Y208 + i1_Y212)

                    ' The stored code in Y302 becomes its label: codes 1 to 4 map to the four
                    ' labels, and any other value writes an empty string.
                    strSQL3 += ",Y303 =  '" & If(i1_Y302 = 1, "１号現物", If(i1_Y302 = 2, "１号償還払", If(i1_Y302 = 3, "２号現物", If(i1_Y302 = 4, "２号償還払", "")))) & "'"
                    ' Y304 receives the numeric code from CalcY121Remark1 and Y305 its label, with
                    ' the same four-way mapping and an empty label for other codes.
                    strSQL3 += ",Y304 =  " & w_Y304
                    strSQL3 += ",Y305 =  '" & If(w_Y304 = 1, "１号該当", If(w_Y304 = 2, "１号非該当", If(w_Y304 = 3, "２号該当", If(w_Y304 = 4, "２号非該当", "")))) & "'"
                    ' The same four-term subtraction as Y209, applied to this block's columns.
                    strSQL3 += ",Y309 =  " & (i1_Y307 - i1_Y308 - i1_Y310 - i1_Y311)
                    ' The rate and amount computed above are written here, so a kept stored rate
                    ' is rewritten in its four-decimal form.
                    strSQL3 += ",Y314 =  " & w_Y314
                    strSQL3 += ",Y316 =  " & w_Y316
                    ' The remark comes from CalcY121Remark3, given the block's code, Y307, Y310,
                    ' Y312 and the amount just computed.
                    strSQL3 += ",Y317 =  " & CalcY121Remark3(w_Y304, i1_Y307, i1_Y310, i1_Y312, w_Y316)

                    ' The Y4xx block writes the same set of columns as the Y3xx block: code label,
                    ' code, code label, difference, rate, amount, remark.
                    strSQL3 += ",Y403 =  '" & If(i1_Y402 = 1, "１号現物", If(i1_Y402 = 2, "１号償還払", If(i1_Y402 = 3, "２号現物", If(i1_Y402 = 4, "２号償還払", "")))) & "'"
                    strSQL3 += ",Y404 =  " & w_Y405
                    strSQL3 += ",Y405 =  '" & If(w_Y405 = 1, "１号該当", If(w_Y405 = 2, "１号非該当", If(w_Y405 = 3, "２号該当", If(w_Y405 = 4, "２号非該当", "")))) & "'"
                    strSQL3 += ",Y409 =  " & (i1_Y407 - i1_Y408 - i1_Y410 - i1_Y411)
                    strSQL3 += ",Y414 =  " & w_Y414
                    strSQL3 += ",Y416 =  " & w_Y416
                    strSQL3 += ",Y417 =  " & CalcY121Remark3(w_Y405, i1_Y407, i1_Y410, i1_Y412, w_Y416)

                    ' The Y5xx block writes its columns in the same order.
                    strSQL3 += ",Y503 =  '" & If(i1_Y502 = 1, "１号現物", If(i1_Y502 = 2, "１号償還払", If(i1_Y502 = 3, "２号現物", If(i1_Y502 = 4, "２号償還払", "")))) & "'"
                    strSQL3 += ",Y504 =  " & w_Y505
                    strSQL3 += ",Y505 =  '" & If(w_Y505 = 1, "１号該当", If(w_Y505 = 2, "１号非該当", If(w_Y505 = 3, "２号該当", If(w_Y505 = 4, "２号非該当", "")))) & "'"
                    strSQL3 += ",Y509 =  " & (i1_Y507 - i1_Y508 - i1_Y510 - i1_Y511)
                    strSQL3 += ",Y514 =  " & w_Y514
                    strSQL3 += ",Y516 =  " & w_Y516
                    strSQL3 += ",Y517 =  " & CalcY121Remark3(w_Y505, i1_Y507, i1_Y510, i1_Y512, w_Y516)

                    ' The Y6xx block writes its columns in the same order.
                    strSQL3 += ",Y603 =  '" & If(i1_Y602 = 1, "１号現物", If(i1_Y602 = 2, "１号償還払", If(i1_Y602 = 3, "２号現物", If(i1_Y602 = 4, "２号償還払", "")))) & "'"
                    strSQL3 += ",Y604 =  " & w_Y605
                    strSQL3 += ",Y605 =  '" & If(w_Y605 = 1, "１号該当", If(w_Y605 = 2, "１号非該当", If(w_Y605 = 3, "２号該当", If(w_Y605 = 4, "２号非該当", "")))) & "'"
                    strSQL3 += ",Y609 =  " & (i1_Y607 - i1_Y608 - i1_Y610 - i1_Y611)
                    strSQL3 += ",Y614 =  " & w_Y614
                    strSQL3 += ",Y616 =  " & w_Y616
                    strSQL3 += ",Y617 =  " & CalcY121Remark3(w_Y605, i1_Y607, i1_Y610, i1_Y612, w_Y616)

                    ' The Y7xx block writes its columns; its Y716 is the variant rounded as a
                    ' whole above.
                    strSQL3 += ",Y703 =  '" & If(i1_Y702 = 1, "１号現物", If(i1_Y702 = 2, "１号償還払", If(i1_Y702 = 3, "２号現物", If(i1_Y702 = 4, "２号償還払", "")))) & "'"
                    strSQL3 += ",Y704 =  " & w_Y705
                    strSQL3 += ",Y705 =  '" & If(w_Y705 = 1, "１号該当", If(w_Y705 = 2, "１号非該当", If(w_Y705 = 3, "２号該当", If(w_Y705 = 4, "２号非該当", "")))) & "'"
                    strSQL3 += ",Y709 =  " & (i1_Y707 - i1_Y708 - i1_Y710 - i1_Y711)
                    strSQL3 += ",Y714 =  " & w_Y714
                    strSQL3 += ",Y716 =  " & w_Y716
                    strSQL3 += ",Y717 =  " & CalcY121Remark3(w_Y705, i1_Y707, i1_Y710, i1_Y712, w_Y716)

                    ' The Y8xx block writes its columns in the same order.
                    strSQL3 += ",Y803 =  '" & If(i1_Y802 = 1, "１号現物", If(i1_Y802 = 2, "１号償還払", If(i1_Y802 = 3, "２号現物", If(i1_Y802 = 4, "２号償還払", "")))) & "'"
                    strSQL3 += ",Y804 =  " & w_Y805
                    strSQL3 += ",Y805 =  '" & If(w_Y805 = 1, "１号該当", If(w_Y805 = 2, "１号非該当", If(w_Y805 = 3, "２号該当", If(w_Y805 = 4, "２号非該当", "")))) & "'"
                    strSQL3 += ",Y809 =  " & (i1_Y807 - i1_Y808 - i1_Y810 - i1_Y811)
                    strSQL3 += ",Y814 =  " & w_Y814
                    strSQL3 += ",Y816 =  " & w_Y816
                    strSQL3 += ",Y817 =  " & CalcY121Remark3(w_Y805, i1_Y807, i1_Y810, i1_Y812, w_Y816)

                    ' The Y9xx block writes its columns in the same order.
                    strSQL3 += ",Y903 =  '" & If(i1_Y902 = 1, "１号現物", If(i1_Y902 = 2, "１号償還払", If(i1_Y902 = 3, "２号現物", If(i1_Y902 = 4, "２号償還払", "")))) & "'"
                    strSQL3 += ",Y904 =  " & w_Y905
                    strSQL3 += ",Y905 =  '" & If(w_Y905 = 1, "１号該当", If(w_Y905 = 2, "１号非該当", If(w_Y905 = 3, "２号該当", If(w_Y905 = 4, "２号非該当", "")))) & "'"
                    strSQL3 += ",Y909 =  " & (i1_Y907 - i1_Y908 - i1_Y910 - i1_Y911)
                    strSQL3 += ",Y914 =  " & w_Y914
                    strSQL3 += ",Y916 =  " & w_Y916
                    strSQL3 += ",Y917 =  " & CalcY121Remark3(w_Y905, i1_Y907, i1_Y910, i1_Y912, w_Y916)

                    ' Doubling single quotes keeps the text values valid inside the quoted SQL
                    ' literals.
                    strSQL3 += ",Y300 = '" & Y300.Replace("'", "''") & "'"
                    strSQL3 += ",Y400 = '" & Y400.Replace("'", "''") & "'"
                    strSQL3 += ",Y500 = '" & Y500.Replace("'", "''") & "'"
                    strSQL3 += ",Y600 = '" & Y600.Replace("'", "''") & "'"
                    strSQL3 += ",Y700 = '" & Y700.Replace("'", "''") & "'"
                    strSQL3 += ",Y800 = '" & Y800.Replace("'", "''") & "'"
                    strSQL3 += ",Y900 = '" & Y900.Replace("'", "''") & "'"

                    ' PKSEQ from the current reader row identifies the single row to update.
                    strSQL3 += " where PKSEQ = " & adoReader("tb1_PKSEQ") & ";"

                    ' Each UPDATE runs as its row is read, so if a later row throws, the rows
                    ' already processed keep their new values.
                    _database.ExecuteSql(strSQL3)
                End While
            End If


            変Y121更 = True

        Catch ex As Exception
            ' The False set at the start is never returned; any failure reaches the caller as this
            ' exception, with the method name prefixed and the original kept as the inner
            ' exception.
            Throw New Exception("変Y121更 " & ex.Message, ex)

        Finally
            ' Runs on success and on failure; the null check covers the case where ExecuteSql2
            ' threw before a reader existed.
            If adoReader IsNot Nothing Then
                adoReader.Dispose()
            End If
        End Try
    End Function

End Class
