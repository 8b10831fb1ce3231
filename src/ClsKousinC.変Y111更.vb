' Recomputes the derived columns of 様式Y11 rows and writes them back with one UPDATE per row. One
' SELECT picks the rows by fiscal year, prefecture and DIV, and by either a single insurer or
' every insurer flagged in 保険者マスタ, depending on gikbn1. Each row read from the OdbcDataReader is
' combined with per-insurer Refer2 lookups into 様式Y12, 様式X1 and 様式Y1TBL01. The results then pass
' through CalculateRevision111Remark1 and CalculateRevision111Remark3 in seven parallel column
' groups, Y3xx through Y9xx. The SQL variable is reused to build each UPDATE keyed by PKSEQ, which
' runs through _database.ExecuteSql while the reader is still open. The method returns True after
' the last row or throws a wrapped exception, and the Finally block disposes the reader if it was
' opened.
Imports System.Data.Odbc
Partial Public Class ClsKousinC

    '**********************************************************************************
    '処 理 名：更新
    '関 数 名：変Y111更
    '引    数：gikbn1：議員区分（0,1)
    '戻 り 値：True:成功 , False:失敗
    '処理説明：現行テーブル更新
    '**********************************************************************************
    Public Function 変Y111更(ByVal gikbn1 As Integer) As Boolean

        ' Declared outside the Try so the Finally block can dispose it whether the query or a row
        ' update fails; it stays Nothing if ExecuteSql2 throws.
        Dim dr As System.Data.Odbc.OdbcDataReader = Nothing
        ' Only ever set to True just before returning; every failure leaves through the Catch as
        ' an exception, so a caller never receives False from this method.
        Dim ret As Boolean = False
        '変数定義
        Dim SQL As String = "select "
        ' Every column is aliased with a tb1_ prefix, and the loop reads values back by these
        ' alias names, so renaming an alias here means changing the matching dr("...") lookup
        ' below as well.
        SQL += " tb1.PKSEQ as tb1_PKSEQ"
        SQL += ",tb1.年度 as tb1_年度"
        SQL += ",tb1.都道府県番号 as tb1_都道府県番号"
        SQL += ",tb1.保険者番号 as tb1_保険者番号"
        SQL += ",tb1.Y101 as tb1_Y101"
        SQL += ",tb1.Y102 as tb1_Y102"
        SQL += ",tb1.Y207 as tb1_Y207"
        SQL += ",tb1.Y208 as tb1_Y208"
        SQL += ",tb1.Y209 as tb1_Y209"
        SQL += ",tb1.Y218 as tb1_Y218"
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
        SQL += ",tb1.Y318 as tb1_Y318"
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
        SQL += ",tb1.Y418 as tb1_Y418"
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
        SQL += ",tb1.Y518 as tb1_Y518"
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
        SQL += ",tb1.Y618 as tb1_Y618"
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
        SQL += ",tb1.Y718 as tb1_Y718"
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
        SQL += ",tb1.Y818 as tb1_Y818"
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
        SQL += ",tb1.Y918 as tb1_Y918"
        SQL += ",tb1.Y910 as tb1_Y910"
        SQL += ",tb1.Y911 as tb1_Y911"
        SQL += ",tb1.Y912 as tb1_Y912"
        SQL += ",tb1.Y914 as tb1_Y914"
        SQL += ",tb1.Y916 as tb1_Y916"
        SQL += ",tb1.Y917 as tb1_Y917"

        ' 様式Y11 is both the source of this SELECT and the target of the per-row UPDATE below, so
        ' the rows read here are exactly the rows rewritten.
        SQL += " from 様式Y11 as tb1"

        ' gikbn1 is pasted in as a literal, so the database picks the branch. With 0, only the
        ' current InsurerNumber's row matches. With 1, every insurer of the prefecture whose
        ' 保険者マスタ SEL is 1 matches. With any other value neither branch holds, no rows come back,
        ' and the method returns True without updating anything. For example, gikbn1 = 1 yields
        ' "(( 1 = 0 and ...) or ( 1= 1 and (select SEL ...) = 1))". Only DIV = 1 rows are taken
        ' either way.
        SQL += "  where tb1.年度 =  '" & FiscalYear & "' " _
                    & " and  tb1.都道府県番号 =  " & PrefectureNumber.ToString() & " " _
                    & " and  (( " & gikbn1.ToString() & " = 0 " _
                    & " and  tb1.保険者番号 =  " & InsurerNumber.ToString() & ") " _
                    & " or  ( " & gikbn1.ToString() & "= 1 " _
                    & " and   (select SEL from 保険者マスタ where " _
                    & " TCD = tb1.都道府県番号 " _
                    & " and  HCD = tb1.保険者番号) " _
                    & " = 1)) " _
                    & " and  tb1.DIV = 1 "

        ' Everything from the query through the last UPDATE runs inside this Try, so any failure
        ' is reported through the single wrapped exception below.
        Try

            ' ExecuteSql2 returns the reader that drives the loop; the UPDATEs go through
            ' ExecuteSql on the same _database object while this reader is still being read.
            dr = _database.ExecuteSql2(SQL)

            ' With no matching rows the loop is skipped and the method still reports success.
            If dr.HasRows Then
                ' Each iteration handles one 様式Y11 row completely, including its lookups, its
                ' seven group calculations and its UPDATE, before Read advances to the next row.
                Do While dr.Read

                    ' The year key is read as a Date and concatenated back into every Refer2
                    ' filter below, so those filters compare 年度 against whatever string form that
                    ' Date produces.
                    Dim tb1_年度_Y101 As Date = dr("tb1_年度")
                    ' Together with the year, these two keys identify the insurer whose 様式Y12 and
                    ' 様式X1 data feed this row's calculation.
                    Dim tb1_都道府県番号_Y101 As Decimal = dr("tb1_都道府県番号")
                    Dim tb1_保険者番号_Y101 As Decimal = dr("tb1_保険者番号")

                    ' Each local keeps its source column in the middle of its name. The value is
                    ' just that column of this row converted to Decimal, and a NULL in any of
                    ' these numeric columns makes the conversion throw, which ends the whole run
                    ' through the Catch.
                    Dim tb1_Y207_Y104 As Decimal = dr("tb1_Y207")
                    Dim tb1_Y208_Y108 As Decimal = dr("tb1_Y208")
                    Dim tb1_Y210_Y110 As Decimal = dr("tb1_Y210")
                    Dim tb1_Y211_Y111 As Decimal = dr("tb1_Y211")
                    Dim tb1_Y212_Y112 As Decimal = dr("tb1_Y212")
                    Dim tb1_Y302_Y208 As Decimal = dr("tb1_Y302")
                    ' The Yx06 value of each of the seven groups is rounded to one decimal place
                    ' with ROUND_OFF because it becomes the TBL01 key of that group's 様式Y1TBL01
                    ' lookup; for instance, 12.34 becomes 12.3.
                    Dim tb1_Y306_Y202 As Decimal = _commonHelper.Round(dr("tb1_Y306"), 1, enmRoundType.ROUND_OFF)
                    Dim tb1_Y307_Y203 As Decimal = dr("tb1_Y307")
                    Dim tb1_Y308_Y204 As Decimal = dr("tb1_Y308")
                    ' The Yx18 values are read only to be handed to CalculateRevision111Remark3
                    ' for the group's Yx17 column.
                    Dim tb1_Y318_Y208 As Decimal = dr("tb1_Y318")
                    Dim tb1_Y310_Y110 As Decimal = dr("tb1_Y310")
                    Dim tb1_Y311_Y111 As Decimal = dr("tb1_Y311")
                    Dim tb1_Y312_Y112 As Decimal = dr("tb1_Y312")
                    Dim tb1_Y402_Y208 As Decimal = dr("tb1_Y402")
                    Dim tb1_Y406_Y202 As Decimal = _commonHelper.Round(dr("tb1_Y406"), 1, enmRoundType.ROUND_OFF)
                    Dim tb1_Y407_Y203 As Decimal = dr("tb1_Y407")
                    Dim tb1_Y408_Y204 As Decimal = dr("tb1_Y408")
                    Dim tb1_Y418_Y208 As Decimal = dr("tb1_Y418")
                    Dim tb1_Y410_Y110 As Decimal = dr("tb1_Y410")
                    Dim tb1_Y411_Y111 As Decimal = dr("tb1_Y411")
                    Dim tb1_Y412_Y112 As Decimal = dr("tb1_Y412")
                    Dim tb1_Y502_Y208 As Decimal = dr("tb1_Y502")
                    Dim tb1_Y506_Y202 As Decimal = _commonHelper.Round(dr("tb1_Y506"), 1, enmRoundType.ROUND_OFF)
                    Dim tb1_Y507_Y203 As Decimal = dr("tb1_Y507")
                    Dim tb1_Y508_Y204 As Decimal = dr("tb1_Y508")
                    Dim tb1_Y518_Y208 As Decimal = dr("tb1_Y518")
                    Dim tb1_Y510_Y110 As Decimal = dr("tb1_Y510")
                    Dim tb1_Y511_Y111 As Decimal = dr("tb1_Y511")
                    Dim tb1_Y512_Y112 As Decimal = dr("tb1_Y512")
                    Dim tb1_Y602_Y208 As Decimal = dr("tb1_Y602")
                    Dim tb1_Y606_Y202 As Decimal = _commonHelper.Round(dr("tb1_Y606"), 1, enmRoundType.ROUND_OFF)
                    Dim tb1_Y607_Y203 As Decimal = dr("tb1_Y607")
                    Dim tb1_Y608_Y204 As Decimal = dr("tb1_Y608")
                    Dim tb1_Y618_Y208 As Decimal = dr("tb1_Y618")
                    Dim tb1_Y610_Y110 As Decimal = dr("tb1_Y610")
                    Dim tb1_Y611_Y111 As Decimal = dr("tb1_Y611")
                    Dim tb1_Y612_Y112 As Decimal = dr("tb1_Y612")
                    Dim tb1_Y702_Y208 As Decimal = dr("tb1_Y702")
                    Dim tb1_Y706_Y202 As Decimal = _commonHelper.Round(dr("tb1_Y706"), 1, enmRoundType.ROUND_OFF)
                    Dim tb1_Y707_Y203 As Decimal = dr("tb1_Y707")
                    Dim tb1_Y708_Y204 As Decimal = dr("tb1_Y708")
                    Dim tb1_Y718_Y208 As Decimal = dr("tb1_Y718")
                    Dim tb1_Y710_Y110 As Decimal = dr("tb1_Y710")
                    Dim tb1_Y711_Y111 As Decimal = dr("tb1_Y711")
                    Dim tb1_Y712_Y112 As Decimal = dr("tb1_Y712")
                    Dim tb1_Y802_Y208 As Decimal = dr("tb1_Y802")
                    Dim tb1_Y806_Y202 As Decimal = _commonHelper.Round(dr("tb1_Y806"), 1, enmRoundType.ROUND_OFF)
                    Dim tb1_Y807_Y203 As Decimal = dr("tb1_Y807")
                    Dim tb1_Y808_Y204 As Decimal = dr("tb1_Y808")
                    Dim tb1_Y818_Y208 As Decimal = dr("tb1_Y818")
                    Dim tb1_Y810_Y110 As Decimal = dr("tb1_Y810")
                    Dim tb1_Y811_Y111 As Decimal = dr("tb1_Y811")
                    Dim tb1_Y812_Y112 As Decimal = dr("tb1_Y812")
                    Dim tb1_Y902_Y208 As Decimal = dr("tb1_Y902")
                    Dim tb1_Y906_Y202 As Decimal = _commonHelper.Round(dr("tb1_Y906"), 1, enmRoundType.ROUND_OFF)
                    Dim tb1_Y907_Y203 As Decimal = dr("tb1_Y907")
                    Dim tb1_Y908_Y204 As Decimal = dr("tb1_Y908")
                    Dim tb1_Y918_Y208 As Decimal = dr("tb1_Y918")
                    Dim tb1_Y910_Y110 As Decimal = dr("tb1_Y910")
                    Dim tb1_Y911_Y111 As Decimal = dr("tb1_Y911")
                    Dim tb1_Y912_Y112 As Decimal = dr("tb1_Y912")

                    ' ret1 is the 入力フラグ of the insurer's DIV = 1 row in 様式Y12. When it equals 1,
                    ' every group keeps the Yx14 value already stored in this row instead of
                    ' deriving a new one.
                    Dim ret1 As Decimal = Refer2("様式Y12", "入力フラグ", "年度 = '" & tb1_年度_Y101 & "' And 都道府県番号 = " & tb1_都道府県番号_Y101 & " And 保険者番号 = " & tb1_保険者番号_Y101 & " And DIV = 1", "")
                    ' ret2 is X074 from 様式X1 for the same year, prefecture and insurer; it is
                    ' written to Y101 and is the divisor of the ratio computed next.
                    Dim ret2 As Decimal = Refer2("様式X1", "X074", "年度 = '" & tb1_年度_Y101 & "' And 都道府県番号 = " & tb1_都道府県番号_Y101 & " And 保険者番号 = " & tb1_保険者番号_Y101, "")

                    '*****(様式Y12)******************************************************************************************
                    Dim sy12y1601 As Decimal = 0
                    ' Sums Y1601 over the insurer's 様式Y12 rows with DIV 1, 2, 5 or 7, divides by
                    ' ret2, multiplies by 100, and rounds to three decimals with ROUND_DOWN. When
                    ' ret2 is 0, the If skips the lookup and division entirely and yields 0. For
                    ' example, a sum of 250 with ret2 = 800 gives 250 / 800 * 100 = 31.25. The
                    ' result goes to Y102 and into all seven CalculateRevision111Remark1 calls.
                    sy12y1601 = _commonHelper.Round(If(ret2 = 0, 0, Refer2("様式Y12", "sum(Y1601)", "年度 = '" & tb1_年度_Y101 & "' And 都道府県番号 = " & tb1_都道府県番号_Y101 & " And 保険者番号 = " & tb1_保険者番号_Y101 & " And  (DIV = 1 Or DIV = 2 Or DIV = 5 Or DIV = 7)", "") / ret2 * 100), 3, enmRoundType.ROUND_DOWN)

                    '*******(様式Y11)********************************************************************************************************
                    Dim sy11y104_1 As Decimal = 0

                    ' The code derived from the percentage and the group's Y302 value steers every
                    ' later branch of this group: 1 or 3 use a looked-up rate, 2 or 4 use the
                    ' plain amount, and anything else zeroes the results. The same code is written
                    ' to Y304 and spelled out as text in Y305.
                    sy11y104_1 = CalculateRevision111Remark1(sy12y1601, tb1_Y302_Y208)

                    ' No initial value is needed because every branch of the If below assigns one.
                    Dim sy11y304_1 As Decimal
                    ' The entered flag wins over the code: with ret1 = 1 the stored Y314 is kept
                    ' and re-rounded below, even when the code is 2, 4 or outside 1 to 4.
                    If ret1 = 1 Then
                        sy11y304_1 = dr("tb1_Y314")
                    ElseIf sy11y104_1 = 1 Or sy11y104_1 = 3 Then
                        ' Looks up TBL02 in 様式Y1TBL01 by the rounded Y306 value and the year; the
                        ' returned rate scales the Y316 amount below.
                        sy11y304_1 = Refer2("様式Y1TBL01", "TBL02", "TBL01 = " & tb1_Y306_Y202 & " And NENDO = '" & tb1_年度_Y101 & "'", "")
                    ElseIf sy11y104_1 = 2 Or sy11y104_1 = 4 Then
                        ' Codes 2 and 4 use a rate of exactly 1, which matches the unscaled amount
                        ' those codes get below.
                        sy11y304_1 = 1
                    Else
                        sy11y304_1 = 0
                    End If
                    ' Whichever branch produced the rate, it is stored in Y314 with four decimals
                    ' under ROUND_OFF; for example, 0.91234 becomes 0.9123.
                    sy11y304_1 = _commonHelper.Round(sy11y304_1, 4, enmRoundType.ROUND_OFF)

                    ' The amount depends only on the code, not on ret1, so with ret1 = 1 and code
                    ' 1 or 3 the kept Y314 rate is the one applied.
                    Dim sy11y305_1 As Decimal
                    If sy11y104_1 = 1 Or sy11y104_1 = 3 Then
                        ' The amount is (Y307 - Y310) times the rate, cut to whole units with
                        ' ROUND_DOWN; with Y307 = 1000, Y310 = 200 and a rate of 0.9 this gives
                        ' 720.
                        sy11y305_1 = _commonHelper.Round((tb1_Y307_Y203 - tb1_Y310_Y110) * sy11y304_1, 0, enmRoundType.ROUND_DOWN)
                    ElseIf sy11y104_1 = 2 Or sy11y104_1 = 4 Then
                        ' For codes 2 and 4 the difference is taken as is, with no rate applied:
                        ' 1000 - 200 gives 800.
                        sy11y305_1 = tb1_Y307_Y203 - tb1_Y310_Y110
                    Else
                        sy11y305_1 = 0
                    End If

                    ' The second group repeats the Y3xx steps on the Y4xx columns, with Y402 as
                    ' the code input. Groups three to seven below repeat them for Y5xx through
                    ' Y9xx, so a rule change has to be made in all seven places.
                    Dim sy11y104_2 As Decimal = 0

                    sy11y104_2 = CalculateRevision111Remark1(sy12y1601, tb1_Y402_Y208)

                    Dim sy11y404_2 As Decimal
                    If ret1 = 1 Then
                        sy11y404_2 = dr("tb1_Y414")
                    ElseIf sy11y104_2 = 1 Or sy11y104_2 = 3 Then
                        sy11y404_2 = Refer2("様式Y1TBL01", "TBL02", "TBL01 = " & tb1_Y406_Y202 & " And NENDO = '" & tb1_年度_Y101 & "'", "")
                    ElseIf sy11y104_2 = 2 Or sy11y104_2 = 4 Then
                        sy11y404_2 = 1
                    Else
                        sy11y404_2 = 0
                    End If
                    sy11y404_2 = _commonHelper.Round(sy11y404_2, 4, enmRoundType.ROUND_OFF)

                    Dim sy11y405_2 As Decimal
                    If sy11y104_2 = 1 Or sy11y104_2 = 3 Then
                        sy11y405_2 = _commonHelper.Round((tb1_Y407_Y203 - tb1_Y410_Y110) * sy11y404_2, 0, enmRoundType.ROUND_DOWN)
                    ElseIf sy11y104_2 = 2 Or sy11y104_2 = 4 Then
                        sy11y405_2 = tb1_Y407_Y203 - tb1_Y410_Y110
                    Else
                        sy11y405_2 = 0
                    End If

                    ' The third group covers the Y5xx columns, with its code derived from Y502.
                    Dim sy11y104_3 As Decimal = 0

                    sy11y104_3 = CalculateRevision111Remark1(sy12y1601, tb1_Y502_Y208)

                    Dim sy11y504_3 As Decimal
                    If ret1 = 1 Then
                        sy11y504_3 = dr("tb1_Y514")
                    ElseIf sy11y104_3 = 1 Or sy11y104_3 = 3 Then
                        sy11y504_3 = Refer2("様式Y1TBL01", "TBL02", "TBL01 = " & tb1_Y506_Y202 & " And NENDO = '" & tb1_年度_Y101 & "'", "")
                    ElseIf sy11y104_3 = 2 Or sy11y104_3 = 4 Then
                        sy11y504_3 = 1
                    Else
                        sy11y504_3 = 0
                    End If
                    sy11y504_3 = _commonHelper.Round(sy11y504_3, 4, enmRoundType.ROUND_OFF)

                    Dim sy11y505_3 As Decimal
                    If sy11y104_3 = 1 Or sy11y104_3 = 3 Then
                        sy11y505_3 = _commonHelper.Round((tb1_Y507_Y203 - tb1_Y510_Y110) * sy11y504_3, 0, enmRoundType.ROUND_DOWN)
                    ElseIf sy11y104_3 = 2 Or sy11y104_3 = 4 Then
                        sy11y505_3 = tb1_Y507_Y203 - tb1_Y510_Y110
                    Else
                        sy11y505_3 = 0
                    End If

                    ' The fourth group covers the Y6xx columns, with its code derived from Y602.
                    Dim sy11y104_4 As Decimal = 0

                    sy11y104_4 = CalculateRevision111Remark1(sy12y1601, tb1_Y602_Y208)

                    Dim sy11y604_4 As Decimal
                    If ret1 = 1 Then
                        sy11y604_4 = dr("tb1_Y614")
                    ElseIf sy11y104_4 = 1 Or sy11y104_4 = 3 Then
                        sy11y604_4 = Refer2("様式Y1TBL01", "TBL02", "TBL01 = " & tb1_Y606_Y202 & " And NENDO = '" & tb1_年度_Y101 & "'", "")
                    ElseIf sy11y104_4 = 2 Or sy11y104_4 = 4 Then
                        sy11y604_4 = 1
                    Else
                        sy11y604_4 = 0
                    End If
                    sy11y604_4 = _commonHelper.Round(sy11y604_4, 4, enmRoundType.ROUND_OFF)

                    Dim sy11y605_4 As Decimal
                    If sy11y104_4 = 1 Or sy11y104_4 = 3 Then
                        sy11y605_4 = _commonHelper.Round((tb1_Y607_Y203 - tb1_Y610_Y110) * sy11y604_4, 0, enmRoundType.ROUND_DOWN)
                    ElseIf sy11y104_4 = 2 Or sy11y104_4 = 4 Then
                        sy11y605_4 = tb1_Y607_Y203 - tb1_Y610_Y110
                    Else
                        sy11y605_4 = 0
                    End If

                    ' The fifth group covers the Y7xx columns, with its code derived from Y702.
                    Dim sy11y104_5 As Decimal = 0

                    sy11y104_5 = CalculateRevision111Remark1(sy12y1601, tb1_Y702_Y208)

                    Dim sy11y704_5 As Decimal
                    If ret1 = 1 Then
                        sy11y704_5 = dr("tb1_Y714")
                    ElseIf sy11y104_5 = 1 Or sy11y104_5 = 3 Then
                        sy11y704_5 = Refer2("様式Y1TBL01", "TBL02", "TBL01 = " & tb1_Y706_Y202 & " And NENDO = '" & tb1_年度_Y101 & "'", "")
                    ElseIf sy11y104_5 = 2 Or sy11y104_5 = 4 Then
                        sy11y704_5 = 1
                    Else
                        sy11y704_5 = 0
                    End If
                    sy11y704_5 = _commonHelper.Round(sy11y704_5, 4, enmRoundType.ROUND_OFF)

                    Dim sy11y705_5 As Decimal
                    If sy11y104_5 = 1 Or sy11y104_5 = 3 Then
                        sy11y705_5 = _commonHelper.Round((tb1_Y707_Y203 - tb1_Y710_Y110) * sy11y704_5, 0, enmRoundType.ROUND_DOWN)
                    ElseIf sy11y104_5 = 2 Or sy11y104_5 = 4 Then
                        sy11y705_5 = tb1_Y707_Y203 - tb1_Y710_Y110
                    Else
                        sy11y705_5 = 0
                    End If

                    ' The sixth group covers the Y8xx columns, with its code derived from Y802.
                    Dim sy11y104_6 As Decimal = 0

                    sy11y104_6 = CalculateRevision111Remark1(sy12y1601, tb1_Y802_Y208)

                    Dim sy11y804_6 As Decimal
                    If ret1 = 1 Then
                        sy11y804_6 = dr("tb1_Y814")
                    ElseIf sy11y104_6 = 1 Or sy11y104_6 = 3 Then
                        sy11y804_6 = Refer2("様式Y1TBL01", "TBL02", "TBL01 = " & tb1_Y806_Y202 & " And NENDO = '" & tb1_年度_Y101 & "'", "")
                    ElseIf sy11y104_6 = 2 Or sy11y104_6 = 4 Then
                        sy11y804_6 = 1
                    Else
                        sy11y804_6 = 0
                    End If
                    sy11y804_6 = _commonHelper.Round(sy11y804_6, 4, enmRoundType.ROUND_OFF)

                    Dim sy11y805_6 As Decimal
                    If sy11y104_6 = 1 Or sy11y104_6 = 3 Then
                        ' The product and its rounding are split over two statements here, which
                        ' yields the same value as the single-expression form used by the other
                        ' groups.
                        sy11y805_6 = (tb1_Y807_Y203 - tb1_Y810_Y110) * sy11y804_6
                        sy11y805_6 = _commonHelper.Round(sy11y805_6, 0, enmRoundType.ROUND_DOWN)
                    ElseIf sy11y104_6 = 2 Or sy11y104_6 = 4 Then
                        sy11y805_6 = tb1_Y807_Y203 - tb1_Y810_Y110
                    Else
                        sy11y805_6 = 0
                    End If

                    ' The seventh group covers the Y9xx columns, with its code derived from Y902.
                    Dim sy11y104_7 As Decimal = 0

                    sy11y104_7 = CalculateRevision111Remark1(sy12y1601, tb1_Y902_Y208)

                    Dim sy11y904_7 As Decimal
                    If ret1 = 1 Then
                        sy11y904_7 = dr("tb1_Y914")
                    ElseIf sy11y104_7 = 1 Or sy11y104_7 = 3 Then
                        sy11y904_7 = Refer2("様式Y1TBL01", "TBL02", "TBL01 = " & tb1_Y906_Y202 & " And NENDO = '" & tb1_年度_Y101 & "'", "")
                    ElseIf sy11y104_7 = 2 Or sy11y104_7 = 4 Then
                        sy11y904_7 = 1
                    Else
                        sy11y904_7 = 0
                    End If
                    sy11y904_7 = _commonHelper.Round(sy11y904_7, 4, enmRoundType.ROUND_OFF)

                    Dim sy11y905_7 As Decimal
                    If sy11y104_7 = 1 Or sy11y104_7 = 3 Then
                        sy11y905_7 = (tb1_Y907_Y203 - tb1_Y910_Y110) * sy11y904_7
                        sy11y905_7 = _commonHelper.Round(sy11y905_7, 0, enmRoundType.ROUND_DOWN)
                    ElseIf sy11y104_7 = 2 Or sy11y104_7 = 4 Then
                        sy11y905_7 = tb1_Y907_Y203 - tb1_Y910_Y110
                    Else
                        sy11y905_7 = 0
                    End If

                    ' The seven free-text columns are carried into the UPDATE unchanged, except
                    ' that a NULL becomes an empty string, so after the update such a column holds
                    ' '' instead of NULL.
                    Dim tbl1_Y300 As String = ""
                    Dim tbl1_Y400 As String = ""
                    Dim tbl1_Y500 As String = ""
                    Dim tbl1_Y600 As String = ""
                    Dim tbl1_Y700 As String = ""
                    Dim tbl1_Y800 As String = ""
                    Dim tbl1_Y900 As String = ""
                    ' The IsDBNull check is needed because converting DBNull to a String throws in
                    ' Visual Basic.
                    tbl1_Y300 = If(IsDBNull(dr("tb1_Y300")), "", dr("tb1_Y300"))
                    tbl1_Y400 = If(IsDBNull(dr("tb1_Y400")), "", dr("tb1_Y400"))
                    tbl1_Y500 = If(IsDBNull(dr("tb1_Y500")), "", dr("tb1_Y500"))
                    tbl1_Y600 = If(IsDBNull(dr("tb1_Y600")), "", dr("tb1_Y600"))
                    tbl1_Y700 = If(IsDBNull(dr("tb1_Y700")), "", dr("tb1_Y700"))
                    tbl1_Y800 = If(IsDBNull(dr("tb1_Y800")), "", dr("tb1_Y800"))
                    tbl1_Y900 = If(IsDBNull(dr("tb1_Y900")), "", dr("tb1_Y900"))

                    '**********************************************************************************************************************************
                    SQL = "UPDATE 様式Y11 SET "
                    ' The UPDATE is built in the same SQL variable that held the SELECT; Y101
                    ' takes the 様式X1 count and Y102 the percentage computed above.
                    SQL += " Y101 =  " & ret2                           '被保険者数
                    SQL += ",Y102 =  " & sy12y1601                               '延判定比所得金額354万円未満

                    ' Y209 = Y207 - Y208 - Y210 - Y211; for example, 100 - 10 - 5 - 3 gives 82.
                    SQL += ",Y209 =  " & tb1_Y207_Y104 - tb1_Y208_Y108 - tb1_Y210_Y110 - tb1_Y211_Y111   '計
                    ' Y216 subtracts only Y210 from Y207; with the numbers above, 100 - 5 gives
                    ' 95.
                    SQL += ",Y216 =  " & tb1_Y207_Y104 - tb1_Y210_Y110                                   '１号
                    ' Y217 adds Y212 to Y208; with Y208 = 10 and Y212 = 4 it is 14.
                    SQL += ",Y217 =  " & tb1_Y208_Y108 + tb1_Y212_Y112                                   '２号
                    ' The group's input code is turned into its label in Y303, and codes other
                    ' than 1 to 4 give an empty string; Y403 through Y903 repeat this mapping.
                    SQL += ",Y303 =  '" & If(tb1_Y302_Y208 = 1, "１号現物",
                                          If(tb1_Y302_Y208 = 2, "１号償還払",
                                          If(tb1_Y302_Y208 = 3, "２号現物",
                                          If(tb1_Y302_Y208 = 4, "２号償還払", "")))) & "'"
                    ' Y304 stores the derived numeric code and Y305 the matching label, with ''
                    ' for any code outside 1 to 4.
                    SQL += ",Y304 =  " & sy11y104_1 & ""

                    SQL += ",Y305 =  '" & If(sy11y104_1 = 1, "１号該当",
                                          If(sy11y104_1 = 2, "１号非該当",
                                          If(sy11y104_1 = 3, "２号該当",
                                          If(sy11y104_1 = 4, "２号非該当", "")))) & "'"
                    ' Y309 = Y307 - Y308 - Y310 - Y311; for example, 1000 - 50 - 200 - 30 gives
                    ' 720. The Y316 amount starts from only Y307 - Y310.
                    SQL += ",Y309 =  " & tb1_Y307_Y203 - tb1_Y308_Y204 - tb1_Y310_Y110 - tb1_Y311_Y111  '計
                    ' Y314 and Y316 receive the rate and amount computed above, so a later run
                    ' with ret1 = 1 reads this stored Y314 back as its rate.
                    SQL += ",Y314 =  " & sy11y304_1 & ""
                    SQL += ",Y316 =  " & sy11y305_1 & ""
                    ' Y317 comes from CalculateRevision111Remark3, given the code, Y307, Y310,
                    ' Y312, the rate, the Y316 amount and Y318, all taken from this row or
                    ' computed for it in this iteration.
                    SQL += ",Y317 =  " & CalculateRevision111Remark3(sy11y104_1, tb1_Y307_Y203, tb1_Y310_Y110, tb1_Y312_Y112, sy11y304_1, sy11y305_1, tb1_Y318_Y208) & ""

                    ' Groups two to seven are written with the same pattern: x03 is the input
                    ' code's label, x04 and x05 are the derived code and its label, x09 the total,
                    ' x14 the rate, x16 the amount, and x17 the CalculateRevision111Remark3
                    ' result.
                    SQL += ",Y403 =  '" & If(tb1_Y402_Y208 = 1, "１号現物",
                                          If(tb1_Y402_Y208 = 2, "１号償還払",
                                          If(tb1_Y402_Y208 = 3, "２号現物",
                                          If(tb1_Y402_Y208 = 4, "２号償還払", "")))) & "'"
                    SQL += ",Y404 =  " & sy11y104_2 & ""
                    SQL += ",Y405 =  '" & If(sy11y104_2 = 1, "１号該当",
                                          If(sy11y104_2 = 2, "１号非該当",
                                          If(sy11y104_2 = 3, "２号該当",
                                          If(sy11y104_2 = 4, "２号非該当", "")))) & "'"
                    SQL += ",Y409 =  " & tb1_Y407_Y203 - tb1_Y408_Y204 - tb1_Y410_Y110 - tb1_Y411_Y111  '計
                    SQL += ",Y414 =  " & sy11y404_2 & ""
                    SQL += ",Y416 =  " & sy11y405_2 & ""
                    SQL += ",Y417 =  " & CalculateRevision111Remark3(sy11y104_2, tb1_Y407_Y203, tb1_Y410_Y110, tb1_Y412_Y112, sy11y404_2, sy11y405_2, tb1_Y418_Y208) & ""

                    SQL += ",Y503 =  '" & If(tb1_Y502_Y208 = 1, "１号現物",
                                          If(tb1_Y502_Y208 = 2, "１号償還払",
                                          If(tb1_Y502_Y208 = 3, "２号現物",
                                          If(tb1_Y502_Y208 = 4, "２号償還払", "")))) & "'"
                    SQL += ",Y504 =  " & sy11y104_3 & ""
                    SQL += ",Y505 =  '" & If(sy11y104_3 = 1, "１号該当",
                                          If(sy11y104_3 = 2, "１号非該当",
                                          If(sy11y104_3 = 3, "２号該当",
                                          If(sy11y104_3 = 4, "２号非該当", "")))) & "'"
                    SQL += ",Y509 =  " & tb1_Y507_Y203 - tb1_Y508_Y204 - tb1_Y510_Y110 - tb1_Y511_Y111  '計
                    SQL += ",Y514 =  " & sy11y504_3 & ""
                    SQL += ",Y516 =  " & sy11y505_3 & ""
                    SQL += ",Y517 =  " & CalculateRevision111Remark3(sy11y104_3, tb1_Y507_Y203, tb1_Y510_Y110, tb1_Y512_Y112, sy11y504_3, sy11y505_3, tb1_Y518_Y208) & ""

                    SQL += ",Y603 =  '" & If(tb1_Y602_Y208 = 1, "１号現物",
                                          If(tb1_Y602_Y208 = 2, "１号償還払",
                                          If(tb1_Y602_Y208 = 3, "２号現物",
                                          If(tb1_Y602_Y208 = 4, "２号償還払", "")))) & "'"
                    SQL += ",Y604 =  " & sy11y104_4 & ""
                    SQL += ",Y605 =  '" & If(sy11y104_4 = 1, "１号該当",
                                          If(sy11y104_4 = 2, "１号非該当",
                                          If(sy11y104_4 = 3, "２号該当",
                                          If(sy11y104_4 = 4, "２号非該当", "")))) & "'"
                    SQL += ",Y609 =  " & tb1_Y607_Y203 - tb1_Y608_Y204 - tb1_Y610_Y110 - tb1_Y611_Y111  '計
                    SQL += ",Y614 =  " & sy11y604_4 & ""
                    SQL += ",Y616 =  " & sy11y605_4 & ""
                    SQL += ",Y617 =  " & CalculateRevision111Remark3(sy11y104_4, tb1_Y607_Y203, tb1_Y610_Y110, tb1_Y612_Y112, sy11y604_4, sy11y605_4, tb1_Y618_Y208) & ""

                    SQL += ",Y703 =  '" & If(tb1_Y702_Y208 = 1, "１号現物",
                                          If(tb1_Y702_Y208 = 2, "１号償還払",
                                          If(tb1_Y702_Y208 = 3, "２号現物",
                                          If(tb1_Y702_Y208 = 4, "２号償還払", "")))) & "'"
                    SQL += ",Y704 =  " & sy11y104_5 & ""
                    SQL += ",Y705 =  '" & If(sy11y104_5 = 1, "１号該当",
                                          If(sy11y104_5 = 2, "１号非該当",
                                          If(sy11y104_5 = 3, "２号該当",
                                          If(sy11y104_5 = 4, "２号非該当", "")))) & "'"
                    SQL += ",Y709 =  " & tb1_Y707_Y203 - tb1_Y708_Y204 - tb1_Y710_Y110 - tb1_Y711_Y111  '計
                    SQL += ",Y714 =  " & sy11y704_5 & ""
                    SQL += ",Y716 =  " & sy11y705_5 & ""
                    SQL += ",Y717 =  " & CalculateRevision111Remark3(sy11y104_5, tb1_Y707_Y203, tb1_Y710_Y110, tb1_Y712_Y112, sy11y704_5, sy11y705_5, tb1_Y718_Y208) & ""

                    SQL += ",Y803 =  '" & If(tb1_Y802_Y208 = 1, "１号現物",
                                          If(tb1_Y802_Y208 = 2, "１号償還払",
                                          If(tb1_Y802_Y208 = 3, "２号現物",
                                          If(tb1_Y802_Y208 = 4, "２号償還払", "")))) & "'"
                    SQL += ",Y804 =  " & sy11y104_6 & ""
                    SQL += ",Y805 =  '" & If(sy11y104_6 = 1, "１号該当",
                                          If(sy11y104_6 = 2, "１号非該当",
                                          If(sy11y104_6 = 3, "２号該当",
                                          If(sy11y104_6 = 4, "２号非該当", "")))) & "'"
                    SQL += ",Y809 =  " & tb1_Y807_Y203 - tb1_Y808_Y204 - tb1_Y810_Y110 - tb1_Y811_Y111  '計
                    SQL += ",Y814 =  " & sy11y804_6 & ""
                    SQL += ",Y816 =  " & sy11y805_6 & ""
                    SQL += ",Y817 =  " & CalculateRevision111Remark3(sy11y104_6, tb1_Y807_Y203, tb1_Y810_Y110, tb1_Y812_Y112, sy11y804_6, sy11y805_6, tb1_Y818_Y208) & ""

                    SQL += ",Y903 =  '" & If(tb1_Y902_Y208 = 1, "１号現物",
                                          If(tb1_Y902_Y208 = 2, "１号償還払",
                                          If(tb1_Y902_Y208 = 3, "２号現物",
                                          If(tb1_Y902_Y208 = 4, "２号償還払", "")))) & "'"
                    SQL += ",Y904 =  " & sy11y104_7 & ""
                    SQL += ",Y905 =  '" & If(sy11y104_7 = 1, "１号該当",
                                          If(sy11y104_7 = 2, "１号非該当",
                                          If(sy11y104_7 = 3, "２号該当",
                                          If(sy11y104_7 = 4, "２号非該当", "")))) & "'"
                    SQL += ",Y909 =  " & tb1_Y907_Y203 - tb1_Y908_Y204 - tb1_Y910_Y110 - tb1_Y911_Y111  '計
                    SQL += ",Y914 =  " & sy11y904_7 & ""
                    SQL += ",Y916 =  " & sy11y905_7 & ""
                    SQL += ",Y917 =  " & CalculateRevision111Remark3(sy11y104_7, tb1_Y907_Y203, tb1_Y910_Y110, tb1_Y912_Y112, sy11y904_7, sy11y905_7, tb1_Y918_Y208) & ""

                    ' Single quotes inside the text are doubled so each value stays inside its SQL
                    ' string literal.
                    SQL += ",Y300 = '" & tbl1_Y300.Replace("'", "''") & "'"
                    SQL += ",Y400 = '" & tbl1_Y400.Replace("'", "''") & "'"
                    SQL += ",Y500 = '" & tbl1_Y500.Replace("'", "''") & "'"
                    SQL += ",Y600 = '" & tbl1_Y600.Replace("'", "''") & "'"
                    SQL += ",Y700 = '" & tbl1_Y700.Replace("'", "''") & "'"
                    SQL += ",Y800 = '" & tbl1_Y800.Replace("'", "''") & "'"
                    SQL += ",Y900 = '" & tbl1_Y900.Replace("'", "''") & "'"

                    ' PKSEQ from the current reader row limits the UPDATE to exactly the row whose
                    ' values were used.
                    SQL += " where PKSEQ = " & dr("tb1_PKSEQ") & ";"

                    ' One statement per row, executed before the reader advances to the next row.
                    _database.ExecuteSql(SQL)

                Loop

            End If

            ' Reached only after the loop finishes or when no rows matched.
            ret = True
            Return ret

        Catch ex As Exception

            ' Any error from the query, a conversion, a lookup or an UPDATE is rethrown with the
            ' method name prefixed to the message, and the original is kept as the inner
            ' exception.
            Throw New Exception("変Y111更 " & ex.Message, ex)

        Finally

            ' Runs on success and on failure alike; the reader is closed here and not after the
            ' loop because the Return above leaves the Try directly.
            If dr IsNot Nothing Then dr.Dispose()

        End Try
    End Function

End Class
