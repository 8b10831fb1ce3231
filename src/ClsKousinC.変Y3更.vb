Option Strict Off
Option Explicit On

Partial Public Class ClsKousinC

    '****************************************************************
    '　NAME：様式Y3更新
    '****************************************************************
    Function 変Y3更(ByVal gikbn1 As Integer) As Boolean

        Dim drT As Odbc.OdbcDataReader = Nothing
        変Y3更 = False

        Dim strSelect As String
        ' strUpdate is assigned afresh at the start of each row's UPDATE, so nothing from one row
        ' carries into the next.
        Dim strUpdate As String

        ' The loop reads only PKSEQ, the year, the prefecture and the insurer from this reader.
        ' Every column it writes is rebuilt from 様式Y11, 様式Y12, 様式Y22 and the 算定省令 lookup. Unlike
        ' 変Y232更 and 変Y242更, there is no DIV filter here, so every 様式Y3 row that matches the year,
        ' the prefecture and the mode is updated.
        strSelect = "select "
        strSelect += " tb1.PKSEQ as tb1_PKSEQ"
        strSelect += ",tb1.年度 as tb1_年度"
        strSelect += ",tb1.都道府県番号 as tb1_都道府県番号"
        strSelect += ",tb1.保険者番号 as tb1_保険者番号"
        strSelect += ",tb1.Y011 as tb1_Y011"
        strSelect += ",tb1.Y012 as tb1_Y012"
        strSelect += ",tb1.Y013B as tb1_Y013B"
        strSelect += ",tb1.Y014B as tb1_Y014B"
        strSelect += ",tb1.Y015 as tb1_Y015"
        strSelect += ",tb1.Y016 as tb1_Y016"
        strSelect += ",tb1.Y017 as tb1_Y017"
        strSelect += ",tb1.Y018 as tb1_Y018"
        strSelect += ",tb1.Y021 as tb1_Y021"
        strSelect += ",tb1.Y022 as tb1_Y022"
        strSelect += ",tb1.Y023B as tb1_Y023B"
        strSelect += ",tb1.Y024B as tb1_Y024B"
        strSelect += ",tb1.Y025 as tb1_Y025"
        strSelect += ",tb1.Y026 as tb1_Y026"
        strSelect += ",tb1.Y027 as tb1_Y027"
        strSelect += ",tb1.Y028 as tb1_Y028"
        strSelect += ",tb1.Y0021B as tb1_Y0021B"
        strSelect += ",tb1.Y0022B as tb1_Y0022B"
        strSelect += ",tb1.Y0023B as tb1_Y0023B"
        strSelect += ",tb1.Y0024B as tb1_Y0024B"
        strSelect += ",tb1.Y0025B as tb1_Y0025B"
        strSelect += ",tb1.Y0026B as tb1_Y0026B"
        strSelect += ",tb1.Y0027B as tb1_Y0027B"
        strSelect += ",tb1.Y0028B as tb1_Y0028B"
        strSelect += ",tb1.Y031A as tb1_Y031A"
        strSelect += ",tb1.Y032A as tb1_Y032A"
        strSelect += ",tb1.Y033A as tb1_Y033A"
        strSelect += ",tb1.Y034A as tb1_Y034A"
        strSelect += ",tb1.Y035A as tb1_Y035A"
        strSelect += ",tb1.Y036A as tb1_Y036A"
        strSelect += ",tb1.Y037A as tb1_Y037A"
        strSelect += ",tb1.Y038A as tb1_Y038A"
        strSelect += ",tb1.Y041 as tb1_Y041"
        strSelect += ",tb1.Y042 as tb1_Y042"
        strSelect += ",tb1.Y043B as tb1_Y043B"
        strSelect += ",tb1.Y044B as tb1_Y044B"
        strSelect += ",tb1.Y045 as tb1_Y045"
        strSelect += ",tb1.Y046 as tb1_Y046"
        strSelect += ",tb1.Y047 as tb1_Y047"
        strSelect += ",tb1.Y048 as tb1_Y048"
        strSelect += ",tb1.Y051 as tb1_Y051"
        strSelect += ",tb1.Y052 as tb1_Y052"
        strSelect += ",tb1.Y055 as tb1_Y055"
        strSelect += ",tb1.Y056 as tb1_Y056"
        strSelect += ",tb1.Y057 as tb1_Y057"
        strSelect += ",tb1.Y058 as tb1_Y058"
        strSelect += ",tb1.省令8条 as tb1_省令8条"
        strSelect += " from 様式Y3 as tb1"
        ' gikbn1 is inlined as a literal, so the query itself picks the mode. 0 selects only the
        ' row for InsurerNumber; 1 selects every insurer in the prefecture whose 保険者マスタ SEL is 1.
        ' Any other value matches nothing, and the function still returns True. The subquery is
        ' compared as a single value, so it relies on one master row per TCD and HCD pair.
        strSelect += "  where tb1.年度 =  '" & FiscalYear & "' " _
                 & " and  tb1.都道府県番号 =  " & PrefectureNumber.ToString _
                 & "  and " _
                 & " (" _
                 & "( " & gikbn1.ToString _
                 & " = 0  and  tb1.保険者番号 =  " & InsurerNumber.ToString & ")" _
                 & "  or " _
                 & " ( " & gikbn1.ToString _
                 & "= 1 " _
                 & " and  " _
                 & " (select SEL from 保険者マスタ where  TCD = tb1.都道府県番号  and  HCD = tb1.保険者番号)  = 1)" _
                 & ") "
        Try
            ' The reader stays open through the whole loop, while each row runs its Refer2 and
            ' Refer lookups and its UPDATE on _database.
            drT = _database.ExecuteSql2(strSelect)

            ' With no rows, the loop is skipped and the function still returns True.
            If drT.HasRows Then
                ' The Dim statements inside the loop have no initializer, and VB keeps such locals
                ' from one pass to the next. Each of them is assigned before it is read in every
                ' pass, so no row picks up values left from the previous one.
                While drT.Read()

                    Dim dtNendo As Date               '年度
                    ' The year is read as a Date. Every filter below embeds it between quotes
                    ' through its default string conversion.
                    dtNendo = drT("tb1_年度")

                    ' The prefecture and insurer numbers are held as Decimal and embedded unquoted
                    ' in each filter through their default string form.
                    Dim intTCode As Decimal           '都道府県
                    intTCode = drT("tb1_都道府県番号")

                    Dim intHCode As Decimal           '保険者
                    intHCode = drT("tb1_保険者番号")

                    Dim WY2116_1 As Decimal
                    Dim WY2416_1 As Decimal
                    Dim WY2117_1 As Decimal
                    Dim WY2417_1 As Decimal

                    ' These are the DIV = 1 lookups. Y2116 and Y2117 come from 様式Y12, and Y2416
                    ' and Y2417 come from 様式Y22. The pair sums become Y011 and Y012.
                    WY2116_1 = Refer2("様式Y12", "Y2116",
                                 "年度 = '" & dtNendo & "' " _
                                 & "And 都道府県番号 = " & intTCode & " " _
                                 & "And 保険者番号 = " & intHCode & " " _
                                 & "And DIV = 1", "")
                    WY2416_1 = Refer2("様式Y22", "Y2416",
                                 "年度 = '" & dtNendo & "' " _
                                 & "And 都道府県番号 = " & intTCode & " " _
                                 & "And 保険者番号 = " & intHCode & " " _
                                 & "And DIV = 1", "")
                    WY2117_1 = Refer2("様式Y12", "Y2117",
                                 "年度 = '" & dtNendo & "' " _
                                 & "And 都道府県番号 = " & intTCode & " " _
                                 & "And 保険者番号 = " & intHCode & " " _
                                 & "And DIV = 1", "")
                    WY2417_1 = Refer2("様式Y22", "Y2417",
                                 "年度 = '" & dtNendo & "' " _
                                 & "And 都道府県番号 = " & intTCode & " " _
                                 & "And 保険者番号 = " & intHCode & " " _
                                 & "And DIV = 1", "")
                    ' All of these counts are read with DIV = 1. Y218 to Y918 come from 様式Y11,
                    ' while Y1018 to Y1518, Y3218 and Y3318 come from 様式Y12. From Y318 on, each
                    ' count is later multiplied by the weight with the same number, read from the
                    ' same form.
                    Dim WY123_1 As Decimal
                    WY123_1 = Refer2("様式Y11", "Y218",
                                 "年度 = '" & dtNendo & "' " _
                                 & "And 都道府県番号 = " & intTCode & " " _
                                 & "And 保険者番号 = " & intHCode & " " _
                                 & "And DIV = 1", "")
                    Dim WY123_2 As Decimal
                    WY123_2 = Refer2("様式Y11", "Y318",
                                 "年度 = '" & dtNendo & "' " _
                                 & "And 都道府県番号 = " & intTCode & " " _
                                 & "And 保険者番号 = " & intHCode & " " _
                                 & "And DIV = 1", "")
                    Dim WY123_3 As Decimal
                    WY123_3 = Refer2("様式Y11", "Y418",
                                 "年度 = '" & dtNendo & "' " _
                                 & "And 都道府県番号 = " & intTCode & " " _
                                 & "And 保険者番号 = " & intHCode & " " _
                                 & "And DIV = 1", "")
                    Dim WY124_1 As Decimal
                    WY124_1 = Refer2("様式Y11", "Y518",
                                 "年度 = '" & dtNendo & "' " _
                                 & "And 都道府県番号 = " & intTCode & " " _
                                 & "And 保険者番号 = " & intHCode & " " _
                                 & "And DIV = 1", "")
                    Dim WY124_2 As Decimal
                    WY124_2 = Refer2("様式Y11", "Y618",
                                 "年度 = '" & dtNendo & "' " _
                                 & "And 都道府県番号 = " & intTCode & " " _
                                 & "And 保険者番号 = " & intHCode & " " _
                                 & "And DIV = 1", "")
                    Dim WY124_3 As Decimal
                    WY124_3 = Refer2("様式Y11", "Y718",
                                 "年度 = '" & dtNendo & "' " _
                                 & "And 都道府県番号 = " & intTCode & " " _
                                 & "And 保険者番号 = " & intHCode & " " _
                                 & "And DIV = 1", "")
                    Dim WY125_1 As Decimal
                    WY125_1 = Refer2("様式Y11", "Y818",
                                 "年度 = '" & dtNendo & "' " _
                                 & "And 都道府県番号 = " & intTCode & " " _
                                 & "And 保険者番号 = " & intHCode & " " _
                                 & "And DIV = 1", "")
                    Dim WY125_2 As Decimal
                    WY125_2 = Refer2("様式Y11", "Y918",
                                 "年度 = '" & dtNendo & "' " _
                                 & "And 都道府県番号 = " & intTCode & " " _
                                 & "And 保険者番号 = " & intHCode & " " _
                                 & "And DIV = 1", "")
                    Dim WY126_1 As Decimal
                    WY126_1 = Refer2("様式Y12", "Y1018",
                                 "年度 = '" & dtNendo & "' " _
                                 & "And 都道府県番号 = " & intTCode & " " _
                                 & "And 保険者番号 = " & intHCode & " " _
                                 & "And DIV = 1", "")
                    Dim WY126_2 As Decimal
                    WY126_2 = Refer2("様式Y12", "Y1118",
                                 "年度 = '" & dtNendo & "' " _
                                 & "And 都道府県番号 = " & intTCode & " " _
                                 & "And 保険者番号 = " & intHCode & " " _
                                 & "And DIV = 1", "")
                    Dim WY126_3 As Decimal
                    WY126_3 = Refer2("様式Y12", "Y1218",
                                 "年度 = '" & dtNendo & "' " _
                                 & "And 都道府県番号 = " & intTCode & " " _
                                 & "And 保険者番号 = " & intHCode & " " _
                                 & "And DIV = 1", "")
                    Dim WY126_4 As Decimal
                    WY126_4 = Refer2("様式Y12", "Y1318",
                                 "年度 = '" & dtNendo & "' " _
                                 & "And 都道府県番号 = " & intTCode & " " _
                                 & "And 保険者番号 = " & intHCode & " " _
                                 & "And DIV = 1", "")
                    Dim WY126_5 As Decimal
                    WY126_5 = Refer2("様式Y12", "Y1418",
                                 "年度 = '" & dtNendo & "' " _
                                 & "And 都道府県番号 = " & intTCode & " " _
                                 & "And 保険者番号 = " & intHCode & " " _
                                 & "And DIV = 1", "")
                    Dim WY126_6 As Decimal
                    WY126_6 = Refer2("様式Y12", "Y1518",
                                 "年度 = '" & dtNendo & "' " _
                                 & "And 都道府県番号 = " & intTCode & " " _
                                 & "And 保険者番号 = " & intHCode & " " _
                                 & "And DIV = 1", "")
                    Dim WY136_1 As Decimal
                    WY136_1 = Refer2("様式Y12", "Y3218",
                                 "年度 = '" & dtNendo & "' " _
                                 & "And 都道府県番号 = " & intTCode & " " _
                                 & "And 保険者番号 = " & intHCode & " " _
                                 & "And DIV = 1", "")
                    Dim WY136_2 As Decimal
                    WY136_2 = Refer2("様式Y12", "Y3318",
                                 "年度 = '" & dtNendo & "' " _
                                 & "And 都道府県番号 = " & intTCode & " " _
                                 & "And 保険者番号 = " & intHCode & " " _
                                 & "And DIV = 1", "")
                    Dim eISI3_1 As Decimal
                    ' Each Yn14 weight is rounded via Round(…, 4, 0) before use, so WSum_1 and
                    ' WY016 multiply by the rounded weights.
                    eISI3_1 = _commonHelper.Round(Refer2("様式Y11", "Y314",
                                 "年度 = '" & dtNendo & "' " _
                                 & "And 都道府県番号 = " & intTCode & " " _
                                 & "And 保険者番号 = " & intHCode & " " _
                                 & "And DIV = 1", ""), 4, enmRoundType.ROUND_OFF)
                    Dim eISI4_1 As Decimal
                    eISI4_1 = _commonHelper.Round(Refer2("様式Y11", "Y414",
                                 "年度 = '" & dtNendo & "' " _
                                 & "And 都道府県番号 = " & intTCode & " " _
                                 & "And 保険者番号 = " & intHCode & " " _
                                 & "And DIV = 1", ""), 4, enmRoundType.ROUND_OFF)
                    Dim eISI5_1 As Decimal
                    eISI5_1 = _commonHelper.Round(Refer2("様式Y11", "Y514",
                                 "年度 = '" & dtNendo & "' " _
                                 & "And 都道府県番号 = " & intTCode & " " _
                                 & "And 保険者番号 = " & intHCode & " " _
                                 & "And DIV = 1", ""), 4, enmRoundType.ROUND_OFF)
                    Dim eISI6_1 As Decimal
                    eISI6_1 = _commonHelper.Round(Refer2("様式Y11", "Y614",
                                 "年度 = '" & dtNendo & "' " _
                                 & "And 都道府県番号 = " & intTCode & " " _
                                 & "And 保険者番号 = " & intHCode & " " _
                                 & "And DIV = 1", ""), 4, enmRoundType.ROUND_OFF)
                    Dim eISI7_1 As Decimal
                    eISI7_1 = _commonHelper.Round(Refer2("様式Y11", "Y714",
                                 "年度 = '" & dtNendo & "' " _
                                 & "And 都道府県番号 = " & intTCode & " " _
                                 & "And 保険者番号 = " & intHCode & " " _
                                 & "And DIV = 1", ""), 4, enmRoundType.ROUND_OFF)
                    Dim eISI8_1 As Decimal
                    eISI8_1 = _commonHelper.Round(Refer2("様式Y11", "Y814",
                                 "年度 = '" & dtNendo & "' " _
                                 & "And 都道府県番号 = " & intTCode & " " _
                                 & "And 保険者番号 = " & intHCode & " " _
                                 & "And DIV = 1", ""), 4, enmRoundType.ROUND_OFF)
                    Dim eISI9_1 As Decimal
                    eISI9_1 = _commonHelper.Round(Refer2("様式Y11", "Y914",
                                 "年度 = '" & dtNendo & "' " _
                                 & "And 都道府県番号 = " & intTCode & " " _
                                 & "And 保険者番号 = " & intHCode & " " _
                                 & "And DIV = 1", ""), 4, enmRoundType.ROUND_OFF)
                    Dim eISI10_1 As Decimal
                    ' From Y1014 on, the weights come from 様式Y12, matching the counts Y1018 to
                    ' Y3318 that are read from 様式Y12 above.
                    eISI10_1 = _commonHelper.Round(Refer2("様式Y12", "Y1014",
                                 "年度 = '" & dtNendo & "' " _
                                 & "And 都道府県番号 = " & intTCode & " " _
                                 & "And 保険者番号 = " & intHCode & " " _
                                 & "And DIV = 1", ""), 4, enmRoundType.ROUND_OFF)
                    Dim eISI11_1 As Decimal
                    eISI11_1 = _commonHelper.Round(Refer2("様式Y12", "Y1114",
                                 "年度 = '" & dtNendo & "' " _
                                 & "And 都道府県番号 = " & intTCode & " " _
                                 & "And 保険者番号 = " & intHCode & " " _
                                 & "And DIV = 1", ""), 4, enmRoundType.ROUND_OFF)
                    Dim eISI12_1 As Decimal
                    eISI12_1 = _commonHelper.Round(Refer2("様式Y12", "Y1214",
                                 "年度 = '" & dtNendo & "' " _
                                 & "And 都道府県番号 = " & intTCode & " " _
                                 & "And 保険者番号 = " & intHCode & " " _
                                 & "And DIV = 1", ""), 4, enmRoundType.ROUND_OFF)
                    Dim eISI13_1 As Decimal
                    eISI13_1 = _commonHelper.Round(Refer2("様式Y12", "Y1314",
                                 "年度 = '" & dtNendo & "' " _
                                 & "And 都道府県番号 = " & intTCode & " " _
                                 & "And 保険者番号 = " & intHCode & " " _
                                 & "And DIV = 1", ""), 4, enmRoundType.ROUND_OFF)
                    Dim eISI14_1 As Decimal
                    eISI14_1 = _commonHelper.Round(Refer2("様式Y12", "Y1414",
                                 "年度 = '" & dtNendo & "' " _
                                 & "And 都道府県番号 = " & intTCode & " " _
                                 & "And 保険者番号 = " & intHCode & " " _
                                 & "And DIV = 1", ""), 4, enmRoundType.ROUND_OFF)
                    Dim eISI15_1 As Decimal
                    eISI15_1 = _commonHelper.Round(Refer2("様式Y12", "Y1514",
                                 "年度 = '" & dtNendo & "' " _
                                 & "And 都道府県番号 = " & intTCode & " " _
                                 & "And 保険者番号 = " & intHCode & " " _
                                 & "And DIV = 1", ""), 4, enmRoundType.ROUND_OFF)
                    Dim eISI16_1 As Decimal
                    eISI16_1 = _commonHelper.Round(Refer2("様式Y12", "Y3214",
                                 "年度 = '" & dtNendo & "' " _
                                 & "And 都道府県番号 = " & intTCode & " " _
                                 & "And 保険者番号 = " & intHCode & " " _
                                 & "And DIV = 1", ""), 4, enmRoundType.ROUND_OFF)
                    Dim eISI17_1 As Decimal
                    eISI17_1 = _commonHelper.Round(Refer2("様式Y12", "Y3314",
                                 "年度 = '" & dtNendo & "' " _
                                 & "And 都道府県番号 = " & intTCode & " " _
                                 & "And 保険者番号 = " & intHCode & " " _
                                 & "And DIV = 1", ""), 4, enmRoundType.ROUND_OFF)

                    ' 調剤実日数 (様式Y22.Y2418) enters WTotal_1 and WY016. 調剤実日数人 (様式Y11.Y102, rounded
                    ' via Round(…, 3, 0)) serves only as a switch. When it is above 1, the
                    ' per-thousand figures of categories 1, 2, 7 and 5 use the adjusted rate. It
                    ' is always read with DIV = 1, whatever the category.
                    Dim 調剤実日数 As Decimal
                    Dim 調剤実日数人 As Decimal

                    調剤実日数 = Refer2("様式Y22", "Y2418",
                                  "年度 = '" & dtNendo & "' " _
                                & "And 都道府県番号 = " & intTCode & " " _
                                & "And 保険者番号 = " & intHCode & " " _
                                & "And DIV = 1", "")
                    調剤実日数人 = _commonHelper.Round(Refer2("様式Y11", "Y102",
                                  "年度 = '" & dtNendo & "' " _
                                & "And 都道府県番号 = " & intTCode & " " _
                                & "And 保険者番号 = " & intHCode & " " _
                                & "And DIV = 1", ""), 3, enmRoundType.ROUND_OFF)

                    ' WY22_2117_x reads Y2117 from 様式Y22, whereas WY2117_x reads it from 様式Y12.
                    ' The 様式Y22 value feeds Y0x6 and is stored unchanged in Y0x8; the 様式Y12 value
                    ' feeds only the count sums.
                    Dim WY2112_1 As Decimal
                    Dim WY2412_1 As Decimal
                    Dim WY22_2117_1 As Decimal

                    ' WY2112_1 and WY2412_1 are used only in the fallback branch of WY015, taken
                    ' when 調剤実日数人 is 1 or less. In the rate branch they have no effect.
                    WY2112_1 = Refer2("様式Y12", "Y2112",
                                 "年度 = '" & dtNendo & "' " _
                                 & "And 都道府県番号 = " & intTCode & " " _
                                 & "And 保険者番号 = " & intHCode & " " _
                                 & "And DIV = 1", "")
                    WY2412_1 = Refer2("様式Y22", "Y2412",
                                 "年度 = '" & dtNendo & "' " _
                                 & "And 都道府県番号 = " & intTCode & " " _
                                 & "And 保険者番号 = " & intHCode & " " _
                                 & "And DIV = 1", "")
                    WY22_2117_1 = Refer2("様式Y22", "Y2117",
                                 "年度 = '" & dtNendo & "' " _
                                 & "And 都道府県番号 = " & intTCode & " " _
                                 & "And 保険者番号 = " & intHCode & " " _
                                 & "And DIV = 1", "")

                    ' The same seven lookups are repeated for DIV = 2. Groups 7, 5 and 4 follow
                    ' the same pattern and feed the Y002xB, Y03xA and Y04x columns.
                    Dim WY2116_2 As Decimal
                    Dim WY2117_2 As Decimal
                    Dim WY2416_2 As Decimal
                    Dim WY2417_2 As Decimal
                    Dim WY2112_2 As Decimal
                    Dim WY2412_2 As Decimal
                    Dim WY22_2117_2 As Decimal

                    WY2116_2 = Refer2("様式Y12", "Y2116",
                                 "年度 = '" & dtNendo & "' " _
                                 & "And 都道府県番号 = " & intTCode & " " _
                                 & "And 保険者番号 = " & intHCode & " " _
                                 & "And DIV = 2", "")
                    WY2117_2 = Refer2("様式Y12", "Y2117",
                                 "年度 = '" & dtNendo & "' " _
                                 & "And 都道府県番号 = " & intTCode & " " _
                                 & "And 保険者番号 = " & intHCode & " " _
                                 & "And DIV = 2", "")
                    WY2416_2 = Refer2("様式Y22", "Y2416",
                                 "年度 = '" & dtNendo & "' " _
                                 & "And 都道府県番号 = " & intTCode & " " _
                                 & "And 保険者番号 = " & intHCode & " " _
                                 & "And DIV = 2", "")
                    WY2417_2 = Refer2("様式Y22", "Y2417",
                                 "年度 = '" & dtNendo & "' " _
                                 & "And 都道府県番号 = " & intTCode & " " _
                                 & "And 保険者番号 = " & intHCode & " " _
                                 & "And DIV = 2", "")
                    WY2112_2 = Refer2("様式Y12", "Y2112",
                                 "年度 = '" & dtNendo & "' " _
                                 & "And 都道府県番号 = " & intTCode & " " _
                                 & "And 保険者番号 = " & intHCode & " " _
                                 & "And DIV = 2", "")
                    WY2412_2 = Refer2("様式Y22", "Y2412",
                                 "年度 = '" & dtNendo & "' " _
                                 & "And 都道府県番号 = " & intTCode & " " _
                                 & "And 保険者番号 = " & intHCode & " " _
                                 & "And DIV = 2", "")
                    WY22_2117_2 = Refer2("様式Y22", "Y2117",
                                 "年度 = '" & dtNendo & "' " _
                                 & "And 都道府県番号 = " & intTCode & " " _
                                 & "And 保険者番号 = " & intHCode & " " _
                                 & "And DIV = 2", "")

                    ' The DIV = 7 values feed the Y002xB columns and the third term of each Y05x
                    ' total.
                    Dim WY2116_7 As Decimal
                    Dim WY2117_7 As Decimal
                    Dim WY2416_7 As Decimal
                    Dim WY2417_7 As Decimal
                    Dim WY2112_7 As Decimal
                    Dim WY2412_7 As Decimal
                    Dim WY22_2117_7 As Decimal

                    WY2116_7 = Refer2("様式Y12", "Y2116",
                                 "年度 = '" & dtNendo & "' " _
                                 & "And 都道府県番号 = " & intTCode & " " _
                                 & "And 保険者番号 = " & intHCode & " " _
                                 & "And DIV = 7", "")
                    WY2117_7 = Refer2("様式Y12", "Y2117",
                                 "年度 = '" & dtNendo & "' " _
                                 & "And 都道府県番号 = " & intTCode & " " _
                                 & "And 保険者番号 = " & intHCode & " " _
                                 & "And DIV = 7", "")
                    WY2416_7 = Refer2("様式Y22", "Y2416",
                                 "年度 = '" & dtNendo & "' " _
                                 & "And 都道府県番号 = " & intTCode & " " _
                                 & "And 保険者番号 = " & intHCode & " " _
                                 & "And DIV = 7", "")
                    WY2417_7 = Refer2("様式Y22", "Y2417",
                                 "年度 = '" & dtNendo & "' " _
                                 & "And 都道府県番号 = " & intTCode & " " _
                                 & "And 保険者番号 = " & intHCode & " " _
                                 & "And DIV = 7", "")
                    WY2112_7 = Refer2("様式Y12", "Y2112",
                                 "年度 = '" & dtNendo & "' " _
                                 & "And 都道府県番号 = " & intTCode & " " _
                                 & "And 保険者番号 = " & intHCode & " " _
                                 & "And DIV = 7", "")
                    WY2412_7 = Refer2("様式Y22", "Y2412",
                                 "年度 = '" & dtNendo & "' " _
                                 & "And 都道府県番号 = " & intTCode & " " _
                                 & "And 保険者番号 = " & intHCode & " " _
                                 & "And DIV = 7", "")
                    WY22_2117_7 = Refer2("様式Y22", "Y2117",
                                 "年度 = '" & dtNendo & "' " _
                                 & "And 都道府県番号 = " & intTCode & " " _
                                 & "And 保険者番号 = " & intHCode & " " _
                                 & "And DIV = 7", "")

                    Dim WY2116_5 As Decimal
                    Dim WY2416_5 As Decimal
                    Dim WY2117_5 As Decimal
                    Dim WY2417_5 As Decimal
                    Dim WY2112_5 As Decimal
                    Dim WY2412_5 As Decimal
                    Dim WY22_2117_5 As Decimal

                    WY2116_5 = Refer2("様式Y12", "Y2116",
                                "年度 = '" & dtNendo & "' " _
                                & "And 都道府県番号 = " & intTCode & " " _
                                & "And 保険者番号 = " & intHCode & " " _
                                & "And DIV = 5", "")
                    ' For DIV = 5, Y2416, Y2417 and Y2412 of 様式Y22 are columns that 変Y232更 writes,
                    ' as B + E, C + F and Y2212 + Y2312. This category therefore sees them as that
                    ' method last stored them.
                    WY2416_5 = Refer2("様式Y22", "Y2416",
                                 "年度 = '" & dtNendo & "' " _
                                & "And 都道府県番号 = " & intTCode & " " _
                                & "And 保険者番号 = " & intHCode & " " _
                                & "And DIV = 5", "")
                    WY2117_5 = Refer2("様式Y12", "Y2117",
                                 "年度 = '" & dtNendo & "' " _
                                & "And 都道府県番号 = " & intTCode & " " _
                                & "And 保険者番号 = " & intHCode & " " _
                                & "And DIV = 5", "")
                    WY2417_5 = Refer2("様式Y22", "Y2417",
                                 "年度 = '" & dtNendo & "' " _
                                & "And 都道府県番号 = " & intTCode & " " _
                                & "And 保険者番号 = " & intHCode & " " _
                                & "And DIV = 5", "")
                    WY2112_5 = Refer2("様式Y12", "Y2112",
                                 "年度 = '" & dtNendo & "' " _
                                & "And 都道府県番号 = " & intTCode & " " _
                                & "And 保険者番号 = " & intHCode & " " _
                                & "And DIV = 5", "")
                    WY2412_5 = Refer2("様式Y22", "Y2412",
                                 "年度 = '" & dtNendo & "' " _
                                & "And 都道府県番号 = " & intTCode & " " _
                                & "And 保険者番号 = " & intHCode & " " _
                                & "And DIV = 5", "")
                    WY22_2117_5 = Refer2("様式Y22", "Y2117",
                                 "年度 = '" & dtNendo & "' " _
                                & "And 都道府県番号 = " & intTCode & " " _
                                & "And 保険者番号 = " & intHCode & " " _
                                & "And DIV = 5", "")

                    Dim WY2116_4 As Decimal
                    Dim WY2416_4 As Decimal
                    Dim WY2117_4 As Decimal
                    Dim WY2417_4 As Decimal
                    Dim WY2112_4 As Decimal
                    Dim WY2412_4 As Decimal
                    Dim WY22_2117_4 As Decimal

                    WY2116_4 = Refer2("様式Y12", "Y2116",
                                 "年度 = '" & dtNendo & "' " _
                                & "And 都道府県番号 = " & intTCode & " " _
                                & "And 保険者番号 = " & intHCode & " " _
                                & "And DIV = 4", "")
                    ' For DIV = 4, Y2416, Y2417 and Y2412 of 様式Y22 are written by 変Y242更, which
                    ' uses the 8/10 factor that WY046 also applies.
                    WY2416_4 = Refer2("様式Y22", "Y2416",
                                 "年度 = '" & dtNendo & "' " _
                                & "And 都道府県番号 = " & intTCode & " " _
                                & "And 保険者番号 = " & intHCode & " " _
                                & "And DIV = 4", "")
                    WY2117_4 = Refer2("様式Y12", "Y2117",
                                 "年度 = '" & dtNendo & "' " _
                                & "And 都道府県番号 = " & intTCode & " " _
                                & "And 保険者番号 = " & intHCode & " " _
                                & "And DIV = 4", "")
                    WY2417_4 = Refer2("様式Y22", "Y2417",
                                 "年度 = '" & dtNendo & "' " _
                                & "And 都道府県番号 = " & intTCode & " " _
                                & "And 保険者番号 = " & intHCode & " " _
                                & "And DIV = 4", "")
                    WY2112_4 = Refer2("様式Y12", "Y2112",
                                 "年度 = '" & dtNendo & "' " _
                                & "And 都道府県番号 = " & intTCode & " " _
                                & "And 保険者番号 = " & intHCode & " " _
                                & "And DIV = 4", "")
                    WY2412_4 = Refer2("様式Y22", "Y2412",
                                 "年度 = '" & dtNendo & "' " _
                                & "And 都道府県番号 = " & intTCode & " " _
                                & "And 保険者番号 = " & intHCode & " " _
                                & "And DIV = 4", "")
                    WY22_2117_4 = Refer2("様式Y22", "Y2117",
                                 "年度 = '" & dtNendo & "' " _
                                & "And 都道府県番号 = " & intTCode & " " _
                                & "And 保険者番号 = " & intHCode & " " _
                                & "And DIV = 4", "")

                    'DIV = 1
                    Dim WY011 As Decimal
                    ' The DIV = 1 category is the only one that subtracts the weighted counts and
                    ' 調剤実日数, in both WAdj_1 and WY016. WSum_1 and WTotal_1 exist only for this
                    ' category.
                    Dim WY012 As Decimal
                    Dim WRate_1 As Decimal
                    Dim sY013B As String
                    Dim WSum_1 As Decimal
                    Dim WTotal_1 As Decimal
                    Dim WAdj_1 As Decimal
                    Dim sY014B As String
                    Dim WY015 As Decimal
                    Dim WY016 As Decimal
                    Dim WY017 As Decimal
                    Dim WY018 As Decimal

                    ' Example: WY2116_1 = 1,200,000 and WY2416_1 = 800,000 give WY011 = 2,000,000.
                    ' This is the base used by the rate, by WAdj_1 and by the rate branch of
                    ' WY015.
                    WY011 = WY2116_1 + WY2416_1
                    ' WY012 is the numerator of WRate_1. Both sums are stored as they are in Y011
                    ' and Y012 and added into Y051 and Y052.
                    WY012 = WY2117_1 + WY2417_1
                    ' A zero denominator yields 0 instead of dividing, and a negative ratio is
                    ' clamped to 0, so the stored rate is never below zero. Example: WY012 =
                    ' 1,500,000 over WY011 = 2,000,000 gives 0.75.
                    WRate_1 = If(WY011 = 0, _commonHelper.Round_Over13Digit(0, 15, enmRoundType.ROUND_OFF),
                                 If(_commonHelper.Round(WY012 / WY011, 15, enmRoundType.ROUND_OFF) >= 0, _commonHelper.Round(WY012 / WY011, 15, enmRoundType.ROUND_OFF), _commonHelper.Round(0, 15, enmRoundType.ROUND_OFF)))
                    ' The rate is stored as a formatted string in the quoted Y013B column;
                    ' Cn_DigitFormat sets the stored precision.
                    sY013B = WRate_1.ToString(Cn_DigitFormat)
                    ' Each Yn18 count is weighted by the Yn14 value read from the same table with
                    ' the same filter, for example Y318 with Y314 and Y3218 with Y3214. WY123_1
                    ' (Y218) has no weight and is added separately in WTotal_1. A pair added here
                    ' must also be added to the inline copy in WY016.
                    WSum_1 = WY123_2 * eISI3_1 _
                           + WY123_3 * eISI4_1 _
                           + WY124_1 * eISI5_1 _
                           + WY124_2 * eISI6_1 _
                           + WY124_3 * eISI7_1 _
                           + WY125_1 * eISI8_1 _
                           + WY125_2 * eISI9_1 _
                           + WY126_1 * eISI10_1 _
                           + WY126_2 * eISI11_1 _
                           + WY126_3 * eISI12_1 _
                           + WY126_4 * eISI13_1 _
                           + WY126_5 * eISI14_1 _
                           + WY126_6 * eISI15_1 _
                           + WY136_1 * eISI16_1 _
                           + WY136_2 * eISI17_1
                    ' Besides WSum_1, the total includes the unweighted WY123_1 and 調剤実日数. WAdj_1
                    ' divides it by WY011.
                    WTotal_1 = WY123_1 + WSum_1 + 調剤実日数
                    ' This adjustment subtracts 0.7 less the ratio of WTotal_1 to WY011. Unlike
                    ' the other categories, it is not clamped at zero, so Y014B can be stored
                    ' negative, and WY015 then yields 0. Example: WRate_1 = 0.75, WTotal_1 =
                    ' 100,000 and WY011 = 2,000,000 give 0.75 - (0.7 - 0.05) = 0.10. The WY011 = 0
                    ' test keeps the Decimal division from throwing DivideByZeroException.
                    WAdj_1 = If(WY011 = 0, _commonHelper.Round_Over13Digit(0, 15, enmRoundType.ROUND_OFF),
                                _commonHelper.Round_Over13Digit(WRate_1 - (0.7D - _commonHelper.Round_Over13Digit(_commonHelper.Round_Over13Digit(WTotal_1, 0, enmRoundType.ROUND_DOWN) / WY011, 15, enmRoundType.ROUND_DOWN)), 15, enmRoundType.ROUND_OFF))
                    sY014B = WAdj_1.ToString(Cn_DigitFormat)
                    ' The rate-based branch applies only when 調剤実日数人 is above 1; otherwise the
                    ' figure falls back to (Y2112 + Y2412) / 1000. The adjustment is parsed back
                    ' from the formatted string sY014B, so the precision kept by Cn_DigitFormat
                    ' flows into this result. The product is computed in Double before CDec.
                    ' Example: WY011 = 2,000,000 and sY014B = 0.1 give 2,000,000 * 0.1 / 1000 =
                    ' 200.
                    WY015 = If(調剤実日数人 > 1,
                               If(CDbl(sY014B) > 0, _commonHelper.Round(CDec(CDbl(WY011) * CDbl(sY014B) / 1000), 0, enmRoundType.ROUND_OFF), 0),
                               _commonHelper.Round((WY2112_1 + WY2412_1) / 1000, 0, enmRoundType.ROUND_OFF))
                    ' Each part is rounded to thousands on its own before they are combined, so
                    ' the result can differ from rounding the whole expression once. The weighted
                    ' sum here repeats WY123_1 plus WSum_1 inline and has to be kept in step with
                    ' WSum_1. Example: WY2116_1 = 1,200,000 and WY2416_1 = 800,000 give (1,200 +
                    ' 800) * 7 / 10 = 1,400. Add a weighted total of 90,000, 調剤実日数 of 10,000 and
                    ' WY22_2117_1 of 50,000, and the result is 1,400 - (90 + 10) + 50 = 1,350.
                    WY016 = _commonHelper.Round((_commonHelper.Round(WY2116_1 / 1000, 0, enmRoundType.ROUND_OFF) + _commonHelper.Round(WY2416_1 / 1000, 0, enmRoundType.ROUND_OFF)) * 7 / 10 _
                                    - (_commonHelper.Round(_commonHelper.Round(WY123_1 _
                                    + WY123_2 * eISI3_1 _
                                    + WY123_3 * eISI4_1 _
                                    + WY124_1 * eISI5_1 _
                                    + WY124_2 * eISI6_1 _
                                    + WY124_3 * eISI7_1 _
                                    + WY125_1 * eISI8_1 _
                                    + WY125_2 * eISI9_1 _
                                    + WY126_1 * eISI10_1 _
                                    + WY126_2 * eISI11_1 _
                                    + WY126_3 * eISI12_1 _
                                    + WY126_4 * eISI13_1 _
                                    + WY126_5 * eISI14_1 _
                                    + WY126_6 * eISI15_1 _
                                    + WY136_1 * eISI16_1 _
                                    + WY136_2 * eISI17_1, 0, enmRoundType.ROUND_OFF) / 1000, 0, enmRoundType.ROUND_OFF) _
                                    + _commonHelper.Round(調剤実日数 / 1000, 0, enmRoundType.ROUND_OFF)) _
                                    + WY22_2117_1 / 1000, 0, enmRoundType.ROUND_OFF)
                    ' This is the sum of the separately rounded thousands, the same base that
                    ' WY016 multiplies by 7/10.
                    WY017 = _commonHelper.Round(WY2116_1 / 1000, 0, enmRoundType.ROUND_OFF) + _commonHelper.Round(WY2416_1 / 1000, 0, enmRoundType.ROUND_OFF)
                    ' This value is stored without dividing by 1000, unlike the other figures of
                    ' this group.
                    WY018 = WY22_2117_1

                    'DIV = 2
                    Dim WY021 As Decimal
                    ' The DIV = 2 category has no weighted counts. Its adjustment is the rate
                    ' above a fixed 0.9, and WY026 adds WY22_2117_2 / 1000 to 9/10 of the rounded
                    ' base.
                    Dim WY022 As Decimal
                    Dim WRate_2 As Decimal
                    Dim sY023B As String
                    Dim WAdj_2 As Decimal
                    Dim sY024B As String
                    Dim WY025 As Decimal
                    Dim WY026 As Decimal
                    Dim WY027 As Decimal
                    Dim WY028 As Decimal

                    ' Example: WY2116_2 = 600,000 and WY2416_2 = 400,000 give WY021 = 1,000,000.
                    ' With WY022 = 950,000, the rate is 0.95 and WAdj_2 is 0.05. When 調剤実日数人 is
                    ' above 1, WY025 is 1,000,000 × 0.05 / 1000 = 50.
                    WY021 = WY2116_2 + WY2416_2
                    WY022 = WY2117_2 + WY2417_2
                    ' This follows the same zero-denominator and negative-clamp rule as WRate_1,
                    ' but uses Round rather than Round_Over13Digit.
                    WRate_2 = If(WY021 = 0, _commonHelper.Round(0, 15, enmRoundType.ROUND_OFF),
                                 If(_commonHelper.Round(WY022 / WY021, 15, enmRoundType.ROUND_OFF) >= 0, _commonHelper.Round(WY022 / WY021, 15, enmRoundType.ROUND_OFF), _commonHelper.Round(0, 15, enmRoundType.ROUND_OFF)))
                    sY023B = WRate_2.ToString(Cn_DigitFormat)
                    ' This subtracts from the unformatted WRate_2; rates at or below 0.9 give 0.
                    ' Example: a rate of 0.95 gives 0.05.
                    WAdj_2 = If(WRate_2 - 0.9D > 0, _commonHelper.Round(WRate_2 - 0.9D, 15, enmRoundType.ROUND_OFF), _commonHelper.Round(0, 15, enmRoundType.ROUND_OFF))
                    sY024B = WAdj_2.ToString(Cn_DigitFormat)
                    ' This is the same switch as WY015, with the adjustment parsed back from
                    ' sY024B.
                    WY025 = If(調剤実日数人 > 1,
                               If(CDbl(sY024B) > 0, _commonHelper.Round(CDec(CDbl(WY021) * CDbl(sY024B) / 1000), 0, enmRoundType.ROUND_OFF), 0),
                               _commonHelper.Round((WY2112_2 + WY2412_2) / 1000, 0, enmRoundType.ROUND_OFF))
                    ' The 9/10 factor matches the 0.9 threshold of WAdj_2. Unlike WY016, nothing
                    ' is subtracted for the weighted totals.
                    WY026 = _commonHelper.Round((_commonHelper.Round(WY2116_2 / 1000, 0, enmRoundType.ROUND_OFF) + _commonHelper.Round(WY2416_2 / 1000, 0, enmRoundType.ROUND_OFF)) * 9 / 10 _
                                    + WY22_2117_2 / 1000, 0, enmRoundType.ROUND_OFF)
                    ' Both parts are already whole thousands, so the outer Round acts on a whole
                    ' number. WY017, WY037 and WY047 compute the same sum without it.
                    WY027 = _commonHelper.Round(_commonHelper.Round(WY2116_2 / 1000, 0, enmRoundType.ROUND_OFF) + _commonHelper.Round(WY2416_2 / 1000, 0, enmRoundType.ROUND_OFF), 0, enmRoundType.ROUND_OFF)
                    WY028 = WY22_2117_2

                    'DIV = 7
                    Dim WY0021 As Decimal
                    ' The DIV = 7 category uses a 0.8 threshold and an 8/10 factor and writes the
                    ' B-suffixed Y002x columns. Several of those columns are rebuilt inline in the
                    ' UPDATE rather than taken from these variables.
                    Dim WY0022 As Decimal
                    Dim WRate_7 As Decimal
                    Dim sY0023B As String
                    Dim WAdj_7 As Decimal
                    Dim sY0024B As String
                    Dim WY0025 As Decimal
                    Dim WY0026 As Decimal
                    Dim WY0027 As Decimal
                    Dim WY0028 As Decimal

                    WY0021 = WY2116_7 + WY2416_7
                    WY0022 = WY2117_7 + WY2417_7
                    ' This follows the same zero-denominator and clamp rule as the other
                    ' categories. WY0021 = 0 gives a rate of 0, and therefore an adjustment of 0
                    ' and a rate-branch figure of 0.
                    WRate_7 = If(WY0021 = 0, _commonHelper.Round(0, 15, enmRoundType.ROUND_OFF),
                                 If(_commonHelper.Round(WY0022 / WY0021, 15, enmRoundType.ROUND_OFF) >= 0, _commonHelper.Round(WY0022 / WY0021, 15, enmRoundType.ROUND_OFF), _commonHelper.Round(0, 15, enmRoundType.ROUND_OFF)))
                    sY0023B = WRate_7.ToString(Cn_DigitFormat)
                    ' The test uses the unformatted WRate_7, but the subtraction uses the value
                    ' parsed back from sY0023B. The two agree only as far as Cn_DigitFormat keeps
                    ' the digits. Example: a rate of 0.85 gives 0.05; rates of 0.8 or below give
                    ' 0.
                    WAdj_7 = If(WRate_7 - 0.8D > 0, _commonHelper.Round(CDec(sY0023B) - 0.8D, 15, enmRoundType.ROUND_OFF), _commonHelper.Round(0, 15, enmRoundType.ROUND_OFF))
                    sY0024B = WAdj_7.ToString(Cn_DigitFormat)
                    ' This is the same switch as WY015, with the adjustment parsed back from
                    ' sY0024B.
                    WY0025 = If(調剤実日数人 > 1,
                                If(CDbl(sY0024B) > 0, _commonHelper.Round(CDec(CDbl(WY0021) * CDbl(sY0024B) / 1000), 0, enmRoundType.ROUND_OFF), 0),
                                _commonHelper.Round((WY2112_7 + WY2412_7) / 1000, 0, enmRoundType.ROUND_OFF))
                    ' The 8/10 factor matches the 0.8 threshold of WAdj_7.
                    WY0026 = _commonHelper.Round((_commonHelper.Round(WY2116_7 / 1000, 0, enmRoundType.ROUND_OFF) + _commonHelper.Round(WY2416_7 / 1000, 0, enmRoundType.ROUND_OFF)) * 8 / 10 _
                                    + WY22_2117_7 / 1000, 0, enmRoundType.ROUND_OFF)
                    ' Y0027B in the UPDATE repeats this sum without the outer Round. Because both
                    ' parts are whole thousands, the stored value matches WY0027, which goes into
                    ' Y057.
                    WY0027 = _commonHelper.Round(_commonHelper.Round(WY2116_7 / 1000, 0, enmRoundType.ROUND_OFF) + _commonHelper.Round(WY2416_7 / 1000, 0, enmRoundType.ROUND_OFF), 0, enmRoundType.ROUND_OFF)
                    WY0028 = WY22_2117_7

                    'DIV = 5
                    Dim WY031 As Decimal
                    ' The DIV = 5 category writes the A-suffixed Y03x columns and uses a 0.7
                    ' threshold with a 7/10 factor. This is the same 7/10 that 変Y232更 applies to
                    ' DIV = 5 in 様式Y22.
                    Dim WY032 As Decimal
                    Dim WRate_5 As Decimal
                    Dim sY033A As String
                    Dim WAdj_5 As Decimal
                    Dim sY034A As String
                    Dim WY035 As Decimal
                    Dim WY036 As Decimal
                    Dim WY037 As Decimal
                    Dim WY038 As Decimal

                    ' Example: WY031 = 1,000,000 and WY032 = 820,000 give a rate of 0.82 and
                    ' WAdj_5 = 0.12. In the rate branch, WY035 = 1,000,000 × 0.12 / 1000 = 120.
                    WY031 = WY2116_5 + WY2416_5
                    WY032 = WY2117_5 + WY2417_5
                    WRate_5 = If(WY031 = 0, _commonHelper.Round(0, 15, enmRoundType.ROUND_OFF),
                                 If(_commonHelper.Round(WY032 / WY031, 15, enmRoundType.ROUND_OFF) >= 0, _commonHelper.Round(WY032 / WY031, 15, enmRoundType.ROUND_OFF), _commonHelper.Round(0, 15, enmRoundType.ROUND_OFF)))
                    sY033A = WRate_5.ToString(Cn_DigitFormat)
                    ' Both the test and the subtraction use the rate parsed back from sY033A, not
                    ' WRate_5. Example: a rate of 0.82 gives 0.12; rates of 0.7 or below give 0.
                    WAdj_5 = If(CDec(sY033A) - 0.7D > 0, _commonHelper.Round(CDec(sY033A) - 0.7D, 15, enmRoundType.ROUND_OFF), _commonHelper.Round(0, 15, enmRoundType.ROUND_OFF))
                    sY034A = WAdj_5.ToString(Cn_DigitFormat)
                    ' This is the same switch as WY015, with the adjustment parsed back from
                    ' sY034A.
                    WY035 = If(調剤実日数人 > 1,
                               If(CDbl(sY034A) > 0, _commonHelper.Round(CDec(CDbl(WY031) * CDbl(sY034A) / 1000), 0, enmRoundType.ROUND_OFF), 0),
                               _commonHelper.Round((WY2112_5 + WY2412_5) / 1000, 0, enmRoundType.ROUND_OFF))
                    ' The 7/10 factor matches the 0.7 threshold of WAdj_5.
                    WY036 = _commonHelper.Round((_commonHelper.Round(WY2116_5 / 1000, 0, enmRoundType.ROUND_OFF) + _commonHelper.Round(WY2416_5 / 1000, 0, enmRoundType.ROUND_OFF)) * 7 / 10 _
                                    + WY22_2117_5 / 1000, 0, enmRoundType.ROUND_OFF)
                    ' Unlike WY027 and WY0027, this sum has no outer Round. That makes no
                    ' difference, because both parts are whole thousands.
                    WY037 = _commonHelper.Round(WY2116_5 / 1000, 0, enmRoundType.ROUND_OFF) + _commonHelper.Round(WY2416_5 / 1000, 0, enmRoundType.ROUND_OFF)
                    WY038 = WY22_2117_5

                    'DIV = 4
                    Dim WY041 As Decimal
                    ' The DIV = 4 category keeps a rate but has no adjustment variable. Its Y044B
                    ' string is built inline in the UPDATE, and its per-thousand figure WY045
                    ' never uses the rate.
                    Dim WY042 As Decimal
                    Dim WRate_4 As Decimal
                    Dim sY043B As String
                    Dim WY045 As Decimal
                    Dim WY046 As Decimal
                    Dim WY047 As Decimal
                    Dim WY048 As Decimal

                    WY041 = WY2116_4 + WY2416_4
                    WY042 = WY2117_4 + WY2417_4
                    ' Example: WY041 = 2,000,000 and WY042 = 1,700,000 give a rate of 0.85, so
                    ' Y044B receives 0.05 in the Cn_DigitFormat form. WY045 still comes from
                    ' (Y2112 + Y2412) / 1000.
                    WRate_4 = If(WY041 = 0, _commonHelper.Round(0, 15, enmRoundType.ROUND_OFF),
                                 If(_commonHelper.Round(WY042 / WY041, 15, enmRoundType.ROUND_OFF) >= 0, _commonHelper.Round(WY042 / WY041, 15, enmRoundType.ROUND_OFF), _commonHelper.Round(0, 15, enmRoundType.ROUND_OFF)))
                    ' sY043B is only stored, in the quoted Y043B column. Unlike sY0023B and
                    ' sY033A, it is never parsed back into a calculation.
                    sY043B = WRate_4.ToString(Cn_DigitFormat)
                    ' This category has no 調剤実日数人 test and no adjustment variable, so WY045 always
                    ' uses (Y2112 + Y2412) / 1000.
                    WY045 = _commonHelper.Round((WY2112_4 + WY2412_4) / 1000, 0, enmRoundType.ROUND_OFF)
                    ' The 8/10 factor matches the 0.8 threshold used for Y044B.
                    WY046 = _commonHelper.Round((_commonHelper.Round(WY2116_4 / 1000, 0, enmRoundType.ROUND_OFF) + _commonHelper.Round(WY2416_4 / 1000, 0, enmRoundType.ROUND_OFF)) * 8 / 10 _
                                    + WY22_2117_4 / 1000, 0, enmRoundType.ROUND_OFF)
                    ' WY047 feeds Y047 and the last term of Y057.
                    WY047 = _commonHelper.Round(WY2116_4 / 1000, 0, enmRoundType.ROUND_OFF) + _commonHelper.Round(WY2416_4 / 1000, 0, enmRoundType.ROUND_OFF)
                    WY048 = WY22_2117_4

                    ' One UPDATE is sent per selected row. Decimals are inserted in their default
                    ' string form, while the rate columns are quoted strings.
                    strUpdate = "UPDATE 様式Y3 SET "
                    ' Y011 and Y012 receive the raw sums, not values divided by 1000 as for Y015
                    ' to Y017.
                    strUpdate += " Y011 =  " & WY011
                    strUpdate += ",Y012 =  " & WY012
                    strUpdate += ",Y013B =  '" & sY013B & "'"
                    strUpdate += ",Y014B =  '" & sY014B & "'"
                    strUpdate += ",Y015 =  " & WY015
                    strUpdate += ",Y016 =  " & WY016
                    strUpdate += ",Y017 =  " & WY017
                    strUpdate += ",Y018 =  " & WY018
                    strUpdate += ",Y021 =  " & WY021
                    strUpdate += ",Y022 =  " & WY022
                    strUpdate += ",Y023B =  '" & sY023B & "'"
                    strUpdate += ",Y024B =  '" & sY024B & "'"
                    strUpdate += ",Y025 =  " & WY025
                    strUpdate += ",Y026 =  " & WY026
                    strUpdate += ",Y027 =  " & WY027
                    strUpdate += ",Y028 =  " & WY028
                    ' Y0021B and Y0022B are built from the same sums as WY0021 and WY0022, so they
                    ' equal the values added into Y051 and Y052.
                    strUpdate += ",Y0021B =  " & (WY2116_7 + WY2416_7)
                    strUpdate += ",Y0022B =  " & (WY2117_7 + WY2417_7)
                    strUpdate += ",Y0023B =  '" & sY0023B & "'"
                    strUpdate += ",Y0024B =  '" & sY0024B & "'"
                    ' Y0025B and Y0026B repeat the WY0025 and WY0026 formulas without the final
                    ' Round, and Y0025B is built in Double. These columns can therefore hold
                    ' fractions, while the totals Y055 and Y056 add the rounded WY0025 and WY0026.
                    strUpdate += ",Y0025B =  " & If(調剤実日数人 > 1,
                                                     If(CDbl(sY0024B) > 0, CDbl(WY0021) * CDbl(sY0024B) / 1000, 0),
                                                     CDbl((WY2112_7 + WY2412_7) / 1000))
                    ' Example: rounded parts of 1,200 and 800 give 2,000 × 8/10 = 1,600. With
                    ' WY22_2117_7 = 50,500, this column receives 1,600 + 50.5 = 1,650.5, while
                    ' WY0026 rounds the same sum before it enters Y056.
                    strUpdate += ",Y0026B =  " & ((_commonHelper.Round(WY2116_7 / 1000, 0, enmRoundType.ROUND_OFF) + _commonHelper.Round(WY2416_7 / 1000, 0, enmRoundType.ROUND_OFF)) * 8 / 10 _
                                                     + WY22_2117_7 / 1000)
                    strUpdate += ",Y0027B =  " & (_commonHelper.Round(WY2116_7 / 1000, 0, enmRoundType.ROUND_OFF) + _commonHelper.Round(WY2416_7 / 1000, 0, enmRoundType.ROUND_OFF))
                    ' Like Y018, Y028, Y038 and Y048, this column takes the 様式Y22 Y2117 value as
                    ' read, not divided by 1000.
                    strUpdate += ",Y0028B =  " & WY22_2117_7
                    ' The DIV = 5 columns take the working variables directly, with no inline
                    ' rebuild as in the DIV = 7 block.
                    strUpdate += ",Y031A =  " & WY031
                    strUpdate += ",Y032A =  " & WY032
                    strUpdate += ",Y033A =  '" & sY033A & "'"
                    strUpdate += ",Y034A =  '" & sY034A & "'"
                    strUpdate += ",Y035A =  " & WY035
                    strUpdate += ",Y036A =  " & WY036
                    strUpdate += ",Y037A =  " & WY037
                    strUpdate += ",Y038A =  " & WY038
                    strUpdate += ",Y041 =  " & WY041
                    strUpdate += ",Y042 =  " & WY042
                    strUpdate += ",Y043B =  '" & sY043B & "'"
                    ' Y044B is built inline from the unformatted WRate_4 minus 0.8, clamped at
                    ' zero. It does not feed WY045.
                    strUpdate += ",Y044B =  '" & If(WRate_4 - 0.8D > 0, _commonHelper.Round(WRate_4 - 0.8D, 15, enmRoundType.ROUND_OFF), _commonHelper.Round(0, 15, enmRoundType.ROUND_OFF)).ToString(Cn_DigitFormat) & "'"
                    strUpdate += ",Y045 =  " & WY045
                    strUpdate += ",Y046 =  " & WY046
                    strUpdate += ",Y047 =  " & WY047
                    strUpdate += ",Y048 =  " & WY048
                    ' Y051 to Y058 total the five categories 1, 2, 7, 5 and 4 from the rounded
                    ' working values; the rate columns are not totalled. A new category has to be
                    ' added to all six sums.
                    strUpdate += ",Y051 =  " & (WY011 + WY021 + WY0021 + WY031 + WY041)
                    strUpdate += ",Y052 =  " & (WY012 + WY022 + WY0022 + WY032 + WY042)
                    ' Example: WY015 = 200, WY025 = 50, WY0025 = 0, WY035 = 120 and WY045 = 30
                    ' give Y055 = 400.
                    strUpdate += ",Y055 =  " & (WY015 + WY025 + WY0025 + WY035 + WY045)
                    strUpdate += ",Y056 =  " & (WY016 + WY026 + WY0026 + WY036 + WY046)
                    ' Y057 adds the per-category bases, each already the sum of two rounded
                    ' thousands.
                    strUpdate += ",Y057 =  " & (WY017 + WY027 + WY0027 + WY037 + WY047)
                    strUpdate += ",Y058 =  " & (WY018 + WY028 + WY0028 + WY038 + WY048)
                    ' 省令8条 is looked up by NENDO, TCD and HCD and written as a quoted string.
                    strUpdate += ",省令8条 =  '" & Replace(Refer("算定省令", "変更", "NENDO = '" & dtNendo & "' And TCD = " & intTCode & " And HCD = " & intHCode, ""), "'", "''") & "'"
                    ' The row is matched by the PKSEQ read in the select, so only rows chosen by
                    ' the filter are changed.
                    strUpdate += " where PKSEQ = " & drT("tb1_PKSEQ") & ";"
                    ' Each UPDATE is sent as soon as it is built, while drT is still open. If a
                    ' later row throws, the rows already updated keep their new values.
                    _database.ExecuteSql(strUpdate)

                End While
            End If
            変Y3更 = True
            ' Exit Function leaves through the Finally block, so drT is disposed on this path too.
            Exit Function

        Catch ex As Exception
            ' The exception is wrapped with the function name, and the original is kept as
            ' InnerException. On failure the caller gets an exception rather than False.
            Throw New Exception("変Y3更 " & ex.Message, ex)
        Finally
            ' Disposing in Finally closes the reader on both success and failure. drT starts as
            ' Nothing for the case where ExecuteSql2 throws.
            If drT IsNot Nothing Then drT.Dispose()
        End Try

    End Function

End Class
