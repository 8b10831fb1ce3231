Imports System.Data.Odbc

Partial Public Class ClsKousinC
    ''' <summary>
    ''' Recomputes the derived columns of 様式Y21 and 様式Y22 for FiscalYear and PrefectureNumber, using
    ''' rates, type codes and labels from 様式Y11 and 様式Y12. Returns True once every matched row is
    ''' written, including when none matched. Any failure is raised as an exception rather than
    ''' returned as False.
    ''' </summary>
    Public Function 変Y2231更(
                ByVal gikbn1 As Integer
                ) As Boolean

        ' RS starts as Nothing so that the Finally block can tell whether ExecuteSql2 returned a
        ' reader at all. If the select itself throws, nothing was opened and nothing is disposed.
        Dim RS As OdbcDataReader = Nothing
        ' res is set to True in one place only, after the whole loop. No step inside the loop
        ' changes it, so reaching that assignment means every joined row was written.
        Dim res As Boolean = False

        '請求
        Dim strSQL As String = "select "
        ' Every selected column is aliased with its table prefix because the same column names
        ' occur in more than one joined table; for example, Y300 exists in both 様式Y21 (tb1) and
        ' 様式Y11 (tb3). The reads below go by these aliases. tb1_PKSEQ and tb2_PKSEQ become the
        ' keys of the two UPDATE statements.
        strSQL += " tb1.PKSEQ as tb1_PKSEQ"
        strSQL += ",tb2.PKSEQ as tb2_PKSEQ"
        strSQL += ",tb3.PKSEQ as tb3_PKSEQ"
        strSQL += ",tb4.PKSEQ as tb4_PKSEQ"
        ' The Y21 row's year, prefecture and insurer are read back inside the loop to build the
        ' filter for the 算定省令 lookup that fills 省令8条.
        strSQL += ",tb1.年度 as tb1_年度"
        strSQL += ",tb1.都道府県番号 as tb1_都道府県番号"
        strSQL += ",tb1.保険者番号 as tb1_保険者番号"
        ' Y21 columns are grouped by category, b in Y2xx through i in Y9xx. In each group, 07, 08,
        ' 10 and 11 are the amounts the calculations start from. The method rewrites 09, 16 and
        ' 17, and also 14 and the 00 label for categories c to i.
        strSQL += ",tb1.Y207 as tb1_Y207"
        strSQL += ",tb1.Y208 as tb1_Y208"
        strSQL += ",tb1.Y209 as tb1_Y209"
        strSQL += ",tb1.Y210 as tb1_Y210"
        strSQL += ",tb1.Y211 as tb1_Y211"
        strSQL += ",tb1.Y216 as tb1_Y216"
        strSQL += ",tb1.Y217 as tb1_Y217"
        strSQL += ",tb1.Y300 as tb1_Y300"
        strSQL += ",tb1.Y307 as tb1_Y307"
        strSQL += ",tb1.Y308 as tb1_Y308"
        strSQL += ",tb1.Y309 as tb1_Y309"
        strSQL += ",tb1.Y310 as tb1_Y310"
        strSQL += ",tb1.Y311 as tb1_Y311"
        strSQL += ",tb1.Y314 as tb1_Y314"
        strSQL += ",tb1.Y316 as tb1_Y316"
        strSQL += ",tb1.Y317 as tb1_Y317"
        strSQL += ",tb1.Y400 as tb1_Y400"
        strSQL += ",tb1.Y407 as tb1_Y407"
        strSQL += ",tb1.Y408 as tb1_Y408"
        strSQL += ",tb1.Y409 as tb1_Y409"
        strSQL += ",tb1.Y410 as tb1_Y410"
        strSQL += ",tb1.Y411 as tb1_Y411"
        strSQL += ",tb1.Y414 as tb1_Y414"
        strSQL += ",tb1.Y416 as tb1_Y416"
        strSQL += ",tb1.Y417 as tb1_Y417"
        strSQL += ",tb1.Y500 as tb1_Y500"
        strSQL += ",tb1.Y507 as tb1_Y507"
        strSQL += ",tb1.Y508 as tb1_Y508"
        strSQL += ",tb1.Y509 as tb1_Y509"
        strSQL += ",tb1.Y510 as tb1_Y510"
        strSQL += ",tb1.Y511 as tb1_Y511"
        strSQL += ",tb1.Y514 as tb1_Y514"
        strSQL += ",tb1.Y516 as tb1_Y516"
        strSQL += ",tb1.Y517 as tb1_Y517"
        strSQL += ",tb1.Y600 as tb1_Y600"
        strSQL += ",tb1.Y607 as tb1_Y607"
        strSQL += ",tb1.Y608 as tb1_Y608"
        strSQL += ",tb1.Y609 as tb1_Y609"
        strSQL += ",tb1.Y610 as tb1_Y610"
        strSQL += ",tb1.Y611 as tb1_Y611"
        strSQL += ",tb1.Y614 as tb1_Y614"
        strSQL += ",tb1.Y616 as tb1_Y616"
        strSQL += ",tb1.Y617 as tb1_Y617"
        strSQL += ",tb1.Y700 as tb1_Y700"
        strSQL += ",tb1.Y707 as tb1_Y707"
        strSQL += ",tb1.Y708 as tb1_Y708"
        strSQL += ",tb1.Y709 as tb1_Y709"
        strSQL += ",tb1.Y710 as tb1_Y710"
        strSQL += ",tb1.Y711 as tb1_Y711"
        strSQL += ",tb1.Y714 as tb1_Y714"
        strSQL += ",tb1.Y716 as tb1_Y716"
        strSQL += ",tb1.Y717 as tb1_Y717"
        strSQL += ",tb1.Y800 as tb1_Y800"
        strSQL += ",tb1.Y807 as tb1_Y807"
        strSQL += ",tb1.Y808 as tb1_Y808"
        strSQL += ",tb1.Y809 as tb1_Y809"
        strSQL += ",tb1.Y810 as tb1_Y810"
        strSQL += ",tb1.Y811 as tb1_Y811"
        strSQL += ",tb1.Y814 as tb1_Y814"
        strSQL += ",tb1.Y816 as tb1_Y816"
        strSQL += ",tb1.Y817 as tb1_Y817"
        strSQL += ",tb1.Y900 as tb1_Y900"
        strSQL += ",tb1.Y907 as tb1_Y907"
        strSQL += ",tb1.Y908 as tb1_Y908"
        strSQL += ",tb1.Y909 as tb1_Y909"
        strSQL += ",tb1.Y910 as tb1_Y910"
        strSQL += ",tb1.Y911 as tb1_Y911"
        strSQL += ",tb1.Y914 as tb1_Y914"
        strSQL += ",tb1.Y916 as tb1_Y916"
        strSQL += ",tb1.Y917 as tb1_Y917"
        ' The Y22 side (tb2) holds categories d to i in column groups Y10xx through Y15xx. These
        ' are followed by the total groups Y16xx to Y21xx and the 省令8条 text, all of which the
        ' second UPDATE recomputes from the Y21 and Y22 inputs.
        strSQL += ",tb2.年度 as tb2_年度"
        strSQL += ",tb2.都道府県番号 as tb2_都道府県番号"
        strSQL += ",tb2.保険者番号 as tb2_保険者番号"
        strSQL += ",tb2.Y1000 as tb2_Y1000"
        strSQL += ",tb2.Y1007 as tb2_Y1007"
        strSQL += ",tb2.Y1008 as tb2_Y1008"
        strSQL += ",tb2.Y1009 as tb2_Y1009"
        strSQL += ",tb2.Y1010 as tb2_Y1010"
        strSQL += ",tb2.Y1011 as tb2_Y1011"
        strSQL += ",tb2.Y1014 as tb2_Y1014"
        strSQL += ",tb2.Y1016 as tb2_Y1016"
        strSQL += ",tb2.Y1017 as tb2_Y1017"
        strSQL += ",tb2.Y1100 as tb2_Y1100"
        strSQL += ",tb2.Y1107 as tb2_Y1107"
        strSQL += ",tb2.Y1108 as tb2_Y1108"
        strSQL += ",tb2.Y1109 as tb2_Y1109"
        strSQL += ",tb2.Y1110 as tb2_Y1110"
        strSQL += ",tb2.Y1111 as tb2_Y1111"
        strSQL += ",tb2.Y1114 as tb2_Y1114"
        strSQL += ",tb2.Y1116 as tb2_Y1116"
        strSQL += ",tb2.Y1117 as tb2_Y1117"
        strSQL += ",tb2.Y1200 as tb2_Y1200"
        strSQL += ",tb2.Y1207 as tb2_Y1207"
        strSQL += ",tb2.Y1208 as tb2_Y1208"
        strSQL += ",tb2.Y1209 as tb2_Y1209"
        strSQL += ",tb2.Y1210 as tb2_Y1210"
        strSQL += ",tb2.Y1211 as tb2_Y1211"
        strSQL += ",tb2.Y1214 as tb2_Y1214"
        strSQL += ",tb2.Y1216 as tb2_Y1216"
        strSQL += ",tb2.Y1217 as tb2_Y1217"
        strSQL += ",tb2.Y1300 as tb2_Y1300"
        strSQL += ",tb2.Y1307 as tb2_Y1307"
        strSQL += ",tb2.Y1308 as tb2_Y1308"
        strSQL += ",tb2.Y1309 as tb2_Y1309"
        strSQL += ",tb2.Y1310 as tb2_Y1310"
        strSQL += ",tb2.Y1311 as tb2_Y1311"
        strSQL += ",tb2.Y1314 as tb2_Y1314"
        strSQL += ",tb2.Y1316 as tb2_Y1316"
        strSQL += ",tb2.Y1317 as tb2_Y1317"
        strSQL += ",tb2.Y1400 as tb2_Y1400"
        strSQL += ",tb2.Y1407 as tb2_Y1407"
        strSQL += ",tb2.Y1408 as tb2_Y1408"
        strSQL += ",tb2.Y1409 as tb2_Y1409"
        strSQL += ",tb2.Y1410 as tb2_Y1410"
        strSQL += ",tb2.Y1411 as tb2_Y1411"
        strSQL += ",tb2.Y1414 as tb2_Y1414"
        strSQL += ",tb2.Y1416 as tb2_Y1416"
        strSQL += ",tb2.Y1417 as tb2_Y1417"
        strSQL += ",tb2.Y1500 as tb2_Y1500"
        strSQL += ",tb2.Y1507 as tb2_Y1507"
        strSQL += ",tb2.Y1508 as tb2_Y1508"
        strSQL += ",tb2.Y1509 as tb2_Y1509"
        strSQL += ",tb2.Y1510 as tb2_Y1510"
        strSQL += ",tb2.Y1511 as tb2_Y1511"
        strSQL += ",tb2.Y1514 as tb2_Y1514"
        strSQL += ",tb2.Y1516 as tb2_Y1516"
        strSQL += ",tb2.Y1517 as tb2_Y1517"
        strSQL += ",tb2.Y1607 as tb2_Y1607"
        strSQL += ",tb2.Y1608 as tb2_Y1608"
        strSQL += ",tb2.Y1609 as tb2_Y1609"
        strSQL += ",tb2.Y1610 as tb2_Y1610"
        strSQL += ",tb2.Y1611 as tb2_Y1611"
        strSQL += ",tb2.Y1616 as tb2_Y1616"
        strSQL += ",tb2.Y1617 as tb2_Y1617"
        strSQL += ",tb2.Y1716 as tb2_Y1716"
        strSQL += ",tb2.Y1717 as tb2_Y1717"
        strSQL += ",tb2.Y1816 as tb2_Y1816"
        strSQL += ",tb2.Y1817 as tb2_Y1817"
        strSQL += ",tb2.Y1916 as tb2_Y1916"
        strSQL += ",tb2.Y1917 as tb2_Y1917"
        strSQL += ",tb2.Y2016 as tb2_Y2016"
        strSQL += ",tb2.Y2017 as tb2_Y2017"
        strSQL += ",tb2.Y2107 as tb2_Y2107"
        strSQL += ",tb2.Y2108 as tb2_Y2108"
        strSQL += ",tb2.Y2109 as tb2_Y2109"
        strSQL += ",tb2.Y2110 as tb2_Y2110"
        strSQL += ",tb2.Y2111 as tb2_Y2111"
        strSQL += ",tb2.Y2116 as tb2_Y2116"
        strSQL += ",tb2.Y2117 as tb2_Y2117"
        strSQL += ",tb2.省令8条 as tb2_省令8条"
        ' For each Y21 category c to i, the 様式Y11 row (tb3) supplies three values: the label in
        ' x00, the rate in x14 and the type code in x04. The code decides how the 16 and 17
        ' amounts are derived and which split total they fall into.
        strSQL += ",tb3.Y300 as tb3_Y300"
        strSQL += ",tb3.Y314 as tb3_Y314"
        strSQL += ",tb3.Y304 as tb3_Y304"
        strSQL += ",tb3.Y400 as tb3_Y400"
        strSQL += ",tb3.Y414 as tb3_Y414"
        strSQL += ",tb3.Y404 as tb3_Y404"
        strSQL += ",tb3.Y500 as tb3_Y500"
        strSQL += ",tb3.Y514 as tb3_Y514"
        strSQL += ",tb3.Y504 as tb3_Y504"
        strSQL += ",tb3.Y600 as tb3_Y600"
        strSQL += ",tb3.Y614 as tb3_Y614"
        strSQL += ",tb3.Y604 as tb3_Y604"
        strSQL += ",tb3.Y700 as tb3_Y700"
        strSQL += ",tb3.Y714 as tb3_Y714"
        strSQL += ",tb3.Y704 as tb3_Y704"
        strSQL += ",tb3.Y800 as tb3_Y800"
        strSQL += ",tb3.Y814 as tb3_Y814"
        strSQL += ",tb3.Y804 as tb3_Y804"
        strSQL += ",tb3.Y900 as tb3_Y900"
        strSQL += ",tb3.Y914 as tb3_Y914"
        strSQL += ",tb3.Y904 as tb3_Y904"
        ' The 様式Y12 row (tb4) plays the same role for the Y22 categories: label, rate and type
        ' code for the groups Y10xx to Y15xx.
        strSQL += ",tb4.Y1000 as tb4_Y1000"
        strSQL += ",tb4.Y1014 as tb4_Y1014"
        strSQL += ",tb4.Y1004 as tb4_Y1004"
        strSQL += ",tb4.Y1100 as tb4_Y1100"
        strSQL += ",tb4.Y1114 as tb4_Y1114"
        strSQL += ",tb4.Y1104 as tb4_Y1104"
        strSQL += ",tb4.Y1200 as tb4_Y1200"
        strSQL += ",tb4.Y1214 as tb4_Y1214"
        strSQL += ",tb4.Y1204 as tb4_Y1204"
        strSQL += ",tb4.Y1300 as tb4_Y1300"
        strSQL += ",tb4.Y1314 as tb4_Y1314"
        strSQL += ",tb4.Y1304 as tb4_Y1304"
        strSQL += ",tb4.Y1400 as tb4_Y1400"
        strSQL += ",tb4.Y1414 as tb4_Y1414"
        strSQL += ",tb4.Y1404 as tb4_Y1404"
        strSQL += ",tb4.Y1500 as tb4_Y1500"
        strSQL += ",tb4.Y1514 as tb4_Y1514"
        strSQL += ",tb4.Y1504 as tb4_Y1504"
        ' The inner joins need a matching Y22, Y11 and Y12 row for the same year, prefecture,
        ' insurer and DIV. An insurer missing from any of the four tables is skipped without
        ' error.
        strSQL += " from 様式Y21 as tb1"
        strSQL += " inner join 様式Y22 as tb2 on tb1.年度 =  tb2.年度 and tb1.都道府県番号 =  tb2.都道府県番号 and tb1.保険者番号 =  tb2.保険者番号 and tb1.DIV =  tb2.DIV"
        strSQL += " inner join 様式Y11 as tb3 on tb1.年度 =  tb3.年度 and tb1.都道府県番号 =  tb3.都道府県番号 and tb1.保険者番号 =  tb3.保険者番号 and tb1.DIV =  tb3.DIV"
        strSQL += " inner join 様式Y12 as tb4 on tb1.年度 =  tb4.年度 and tb1.都道府県番号 =  tb4.都道府県番号 and tb1.保険者番号 =  tb4.保険者番号 and tb1.DIV =  tb4.DIV"
        ' FiscalYear goes in as a quoted literal, while PrefectureNumber and, below, InsurerNumber
        ' go in as bare numbers. The method takes only gikbn1, so all three instance members have
        ' to be set before it is called.
        strSQL += " " & " where tb1.年度 =  '" & FiscalYear & "'"
        strSQL += " " & " and  tb1.都道府県番号 =  " & PrefectureNumber.ToString
        strSQL += " and  tb1.年度 = tb2.年度 " & " and  tb1.都道府県番号 = tb2.都道府県番号 " & " and  tb1.保険者番号 = tb2.保険者番号 " & " and  tb1.年度 = tb3.年度 " & " and  tb1.都道府県番号 = tb3.都道府県番号 " & " and  tb1.保険者番号 = tb3.保険者番号 " & " and  tb1.年度 = tb4.年度 " & " and  tb1.都道府県番号 = tb4.都道府県番号 " & " and  tb1.保険者番号 = tb4.保険者番号 "
        ' gikbn1 = 0 limits the run to the single insurer in InsurerNumber. gikbn1 = 1 takes every
        ' insurer of the prefecture whose 保険者マスタ row has SEL = 1. Any other value makes both
        ' branches false, so no row is read and the method still returns True. Only DIV 7 rows are
        ' recalculated.
        strSQL += "  and  (( " + gikbn1.ToString + " = 0  " + " and  tb1.保険者番号 =  " & InsurerNumber.ToString & ") " & " or  ( " + gikbn1.ToString & "= 1 " & " and  " & " (select SEL from 保険者マスタ where  TCD = tb1.都道府県番号 " & " and  HCD = tb1.保険者番号)  = 1)) " & " and  tb1.DIV = 7 " & " and  tb1.DIV = tb2.DIV " & " and  tb1.DIV = tb3.DIV " & " and  tb1.DIV = tb4.DIV"
        ' The Try spans the select, the loop and every UPDATE. A failure at any of these steps
        ' reaches the same Catch.
        Try
            ' strSQL2 is rebuilt from scratch twice for each joined row: once for the Y21 update
            ' and once for the Y22 update.
            Dim strSQL2 As String
            ' The per-row updates below go through ExecuteSql while this reader is still being
            ' read. Any change to how _database manages its connection therefore affects both
            ' calls together.
            RS = _database.ExecuteSql2(strSQL)
            ' With no matching rows nothing is updated and the method returns True.
            If RS.HasRows = True Then
                ' Each joined row yields one Y21 update and one Y22 update. If a key has more than
                ' one row in any joined table, the join returns one row per combination. The same
                ' Y21 or Y22 row is then rewritten once per combination, and the last write is
                ' kept.
                While RS.Read
                    'キー
                    Dim w_年度 As Date = RS("tb1_年度")
                    ' The prefecture and insurer numbers are read as Decimal and appear unquoted
                    ' in that same filter, as TCD and HCD.
                    Dim w_都道府県番号 As Decimal = RS("tb1_都道府県番号")
                    Dim w_保険者番号 As Decimal = RS("tb1_保険者番号")

                    ' Columns 07, 08, 10 and 11 are inputs read as they stand and never written
                    ' here. The 09, 16 and 17 columns, plus 14 for rated categories, are derived
                    ' and overwritten below. A rerun on unchanged inputs therefore recomputes the
                    ' same figures.
                    Dim y1_b07 As Decimal = RS("tb1_Y207")
                    ' A NULL in any input column makes the implicit Decimal conversion throw. The
                    ' Catch then wraps the error. Updates already sent for earlier rows stay in
                    ' place, because nothing in this method undoes them.
                    Dim y1_b08 As Decimal = RS("tb1_Y208")
                    Dim y1_b10 As Decimal = RS("tb1_Y210")
                    Dim y1_b11 As Decimal = RS("tb1_Y211")
                    ' Category c is Y21's first rated category. It differs from b in having a
                    ' rate, a type code and a label, all taken from Y11.
                    Dim y1_c07 As Decimal = RS("tb1_Y307")
                    Dim y1_c08 As Decimal = RS("tb1_Y308")
                    Dim y1_c10 As Decimal = RS("tb1_Y310")
                    ' The 11 column enters only the 09 remainder. The 16 and 17 amounts are built
                    ' from 07, 08 and 10 alone, so changing 11 moves 09 and the totals of 09 but
                    ' nothing else.
                    Dim y1_c11 As Decimal = RS("tb1_Y311")
                    ' The rate is rounded once here. That same value is written back to Y314 and
                    ' used in the products below, so the stored rate and the stored amounts stay
                    ' consistent. Each Y21 category takes its rate, type code and label from the
                    ' matching Y11 row.
                    Dim y1_c14 As Decimal = _commonHelper.Round(CDec(RS("tb3_Y314")), 4, enmRoundType.ROUND_OFF)
                    ' Codes 1 and 3 scale the amount by the rounded rate and round the product
                    ' with _commonHelper.Round(…, 0, enmRoundType.ROUND_DOWN). Codes 2 and 4 take the amount unscaled,
                    ' and any other code yields zero. Example: Y307 = 1000, Y310 = 200 and rate
                    ' 0.7 give 560 under code 1 or 3, and 800 under code 2 or 4.
                    Dim y1_c16 As Decimal = If(RS("tb3_Y304") = 1 Or RS("tb3_Y304") = 3, _commonHelper.Round((y1_c07 - y1_c10) * y1_c14, 0, enmRoundType.ROUND_DOWN), If(RS("tb3_Y304") = 2 Or RS("tb3_Y304") = 4, y1_c07 - y1_c10, 0))
                    ' This applies the same code rule as the 16 column, but to Y308 alone, with
                    ' nothing subtracted. Example: Y308 = 300 and rate 0.7 give 210 under code 1
                    ' or 3, and 300 under code 2 or 4.
                    Dim y1_c17 As Decimal = If(RS("tb3_Y304") = 1 Or RS("tb3_Y304") = 3, _commonHelper.Round(y1_c08 * y1_c14, 0, enmRoundType.ROUND_DOWN), If(RS("tb3_Y304") = 2 Or RS("tb3_Y304") = 4, y1_c08, 0))
                    ' Categories d to i repeat category c's pattern exactly, each with its own Y21
                    ' column group (Y4xx to Y9xx) and its own Y11 rate and code columns. A change
                    ' to one formula must be copied to all seven Y21 categories and all six Y22
                    ' ones.
                    Dim y1_d07 As Decimal = RS("tb1_Y407")
                    Dim y1_d08 As Decimal = RS("tb1_Y408")
                    Dim y1_d10 As Decimal = RS("tb1_Y410")
                    Dim y1_d11 As Decimal = RS("tb1_Y411")
                    ' CDec on the Y11 rate throws when that rate is NULL. It runs for every
                    ' category whatever the type code, so even a code 2 or 4 category, whose
                    ' amounts ignore the rate, needs a non-NULL rate.
                    Dim y1_d14 As Decimal = _commonHelper.Round(CDec(RS("tb3_Y414")), 4, enmRoundType.ROUND_OFF)
                    ' The code is tested against 1 and 3 first, and against 2 and 4 only when that
                    ' fails, so exactly one branch applies. For example, a code of 0 in Y404 gives
                    ' y1_d16 = 0 and y1_d17 = 0 even when Y407 and Y408 are non-zero.
                    Dim y1_d16 As Decimal = If(RS("tb3_Y404") = 1 Or RS("tb3_Y404") = 3, _commonHelper.Round((y1_d07 - y1_d10) * y1_d14, 0, enmRoundType.ROUND_DOWN), If(RS("tb3_Y404") = 2 Or RS("tb3_Y404") = 4, y1_d07 - y1_d10, 0))
                    Dim y1_d17 As Decimal = If(RS("tb3_Y404") = 1 Or RS("tb3_Y404") = 3, _commonHelper.Round(y1_d08 * y1_d14, 0, enmRoundType.ROUND_DOWN), If(RS("tb3_Y404") = 2 Or RS("tb3_Y404") = 4, y1_d08, 0))
                    Dim y1_e07 As Decimal = RS("tb1_Y507")
                    Dim y1_e08 As Decimal = RS("tb1_Y508")
                    Dim y1_e10 As Decimal = RS("tb1_Y510")
                    Dim y1_e11 As Decimal = RS("tb1_Y511")
                    Dim y1_e14 As Decimal = _commonHelper.Round(CDec(RS("tb3_Y514")), 4, enmRoundType.ROUND_OFF)
                    Dim y1_e16 As Decimal = If(RS("tb3_Y504") = 1 Or RS("tb3_Y504") = 3, _commonHelper.Round((y1_e07 - y1_e10) * y1_e14, 0, enmRoundType.ROUND_DOWN), If(RS("tb3_Y504") = 2 Or RS("tb3_Y504") = 4, y1_e07 - y1_e10, 0))
                    Dim y1_e17 As Decimal = If(RS("tb3_Y504") = 1 Or RS("tb3_Y504") = 3, _commonHelper.Round(y1_e08 * y1_e14, 0, enmRoundType.ROUND_DOWN), If(RS("tb3_Y504") = 2 Or RS("tb3_Y504") = 4, y1_e08, 0))
                    Dim y1_f07 As Decimal = RS("tb1_Y607")
                    Dim y1_f08 As Decimal = RS("tb1_Y608")
                    Dim y1_f10 As Decimal = RS("tb1_Y610")
                    Dim y1_f11 As Decimal = RS("tb1_Y611")
                    Dim y1_f14 As Decimal = _commonHelper.Round(CDec(RS("tb3_Y614")), 4, enmRoundType.ROUND_OFF)
                    Dim y1_f16 As Decimal = If(RS("tb3_Y604") = 1 Or RS("tb3_Y604") = 3, _commonHelper.Round((y1_f07 - y1_f10) * y1_f14, 0, enmRoundType.ROUND_DOWN), If(RS("tb3_Y604") = 2 Or RS("tb3_Y604") = 4, y1_f07 - y1_f10, 0))
                    Dim y1_f17 As Decimal = If(RS("tb3_Y604") = 1 Or RS("tb3_Y604") = 3, _commonHelper.Round(y1_f08 * y1_f14, 0, enmRoundType.ROUND_DOWN), If(RS("tb3_Y604") = 2 Or RS("tb3_Y604") = 4, y1_f08, 0))
                    Dim y1_g07 As Decimal = RS("tb1_Y707")
                    Dim y1_g08 As Decimal = RS("tb1_Y708")
                    Dim y1_g10 As Decimal = RS("tb1_Y710")
                    Dim y1_g11 As Decimal = RS("tb1_Y711")
                    Dim y1_g14 As Decimal = _commonHelper.Round(CDec(RS("tb3_Y714")), 4, enmRoundType.ROUND_OFF)
                    Dim y1_g16 As Decimal = If(RS("tb3_Y704") = 1 Or RS("tb3_Y704") = 3, _commonHelper.Round((y1_g07 - y1_g10) * y1_g14, 0, enmRoundType.ROUND_DOWN), If(RS("tb3_Y704") = 2 Or RS("tb3_Y704") = 4, y1_g07 - y1_g10, 0))
                    Dim y1_g17 As Decimal = If(RS("tb3_Y704") = 1 Or RS("tb3_Y704") = 3, _commonHelper.Round(y1_g08 * y1_g14, 0, enmRoundType.ROUND_DOWN), If(RS("tb3_Y704") = 2 Or RS("tb3_Y704") = 4, y1_g08, 0))
                    Dim y1_h07 As Decimal = RS("tb1_Y807")
                    Dim y1_h08 As Decimal = RS("tb1_Y808")
                    Dim y1_h10 As Decimal = RS("tb1_Y810")
                    Dim y1_h11 As Decimal = RS("tb1_Y811")
                    Dim y1_h14 As Decimal = _commonHelper.Round(CDec(RS("tb3_Y814")), 4, enmRoundType.ROUND_OFF)
                    Dim y1_h16 As Decimal = If(RS("tb3_Y804") = 1 Or RS("tb3_Y804") = 3, _commonHelper.Round((y1_h07 - y1_h10) * y1_h14, 0, enmRoundType.ROUND_DOWN), If(RS("tb3_Y804") = 2 Or RS("tb3_Y804") = 4, y1_h07 - y1_h10, 0))
                    Dim y1_h17 As Decimal = If(RS("tb3_Y804") = 1 Or RS("tb3_Y804") = 3, _commonHelper.Round(y1_h08 * y1_h14, 0, enmRoundType.ROUND_DOWN), If(RS("tb3_Y804") = 2 Or RS("tb3_Y804") = 4, y1_h08, 0))
                    Dim y1_i07 As Decimal = RS("tb1_Y907")
                    Dim y1_i08 As Decimal = RS("tb1_Y908")
                    Dim y1_i10 As Decimal = RS("tb1_Y910")
                    Dim y1_i11 As Decimal = RS("tb1_Y911")
                    Dim y1_i14 As Decimal = _commonHelper.Round(CDec(RS("tb3_Y914")), 4, enmRoundType.ROUND_OFF)
                    Dim y1_i16 As Decimal = If(RS("tb3_Y904") = 1 Or RS("tb3_Y904") = 3, _commonHelper.Round((y1_i07 - y1_i10) * y1_i14, 0, enmRoundType.ROUND_DOWN), If(RS("tb3_Y904") = 2 Or RS("tb3_Y904") = 4, y1_i07 - y1_i10, 0))
                    Dim y1_i17 As Decimal = If(RS("tb3_Y904") = 1 Or RS("tb3_Y904") = 3, _commonHelper.Round(y1_i08 * y1_i14, 0, enmRoundType.ROUND_DOWN), If(RS("tb3_Y904") = 2 Or RS("tb3_Y904") = 4, y1_i08, 0))
                    ' Y22 categories read their rate, type code and label from the Y12 row, while
                    ' the Y21 categories above use Y11.
                    Dim y2_d07 As Decimal = RS("tb2_Y1007")
                    ' Y22 has no b or c category here; its first rated category is d, in Y10xx.
                    ' The y2_ variables with letters d to i therefore refer to the groups Y10xx to
                    ' Y15xx, not Y4xx to Y9xx as with y1_.
                    Dim y2_d08 As Decimal = RS("tb2_Y1008")
                    Dim y2_d10 As Decimal = RS("tb2_Y1010")
                    Dim y2_d11 As Decimal = RS("tb2_Y1011")
                    ' The Y12 rate goes through the same four-place rounding as the Y21 rates.
                    ' That rounded value is both stored in Y1014 and used for the d amounts.
                    Dim y2_d14 As Decimal = _commonHelper.Round(CDec(RS("tb4_Y1014")), 4, enmRoundType.ROUND_OFF)
                    Dim y2_d16 As Decimal = If(RS("tb4_Y1004") = 1 Or RS("tb4_Y1004") = 3, _commonHelper.Round((y2_d07 - y2_d10) * y2_d14, 0, enmRoundType.ROUND_DOWN), If(RS("tb4_Y1004") = 2 Or RS("tb4_Y1004") = 4, y2_d07 - y2_d10, 0))
                    Dim y2_d17 As Decimal = If(RS("tb4_Y1004") = 1 Or RS("tb4_Y1004") = 3, _commonHelper.Round(y2_d08 * y2_d14, 0, enmRoundType.ROUND_DOWN), If(RS("tb4_Y1004") = 2 Or RS("tb4_Y1004") = 4, y2_d08, 0))
                    Dim y2_e07 As Decimal = RS("tb2_Y1107")
                    Dim y2_e08 As Decimal = RS("tb2_Y1108")
                    Dim y2_e10 As Decimal = RS("tb2_Y1110")
                    Dim y2_e11 As Decimal = RS("tb2_Y1111")
                    Dim y2_e14 As Decimal = _commonHelper.Round(CDec(RS("tb4_Y1114")), 4, enmRoundType.ROUND_OFF)
                    Dim y2_e16 As Decimal = If(RS("tb4_Y1104") = 1 Or RS("tb4_Y1104") = 3, _commonHelper.Round((y2_e07 - y2_e10) * y2_e14, 0, enmRoundType.ROUND_DOWN), If(RS("tb4_Y1104") = 2 Or RS("tb4_Y1104") = 4, y2_e07 - y2_e10, 0))
                    Dim y2_e17 As Decimal = If(RS("tb4_Y1104") = 1 Or RS("tb4_Y1104") = 3, _commonHelper.Round(y2_e08 * y2_e14, 0, enmRoundType.ROUND_DOWN), If(RS("tb4_Y1104") = 2 Or RS("tb4_Y1104") = 4, y2_e08, 0))
                    Dim y2_f07 As Decimal = RS("tb2_Y1207")
                    Dim y2_f08 As Decimal = RS("tb2_Y1208")
                    Dim y2_f10 As Decimal = RS("tb2_Y1210")
                    Dim y2_f11 As Decimal = RS("tb2_Y1211")
                    Dim y2_f14 As Decimal = _commonHelper.Round(CDec(RS("tb4_Y1214")), 4, enmRoundType.ROUND_OFF)
                    ' The rounded rate feeds both the 16 and the 17 amount of its category. A code
                    ' 1 or 3 category with rate 0 therefore ends with both amounts at 0, while its
                    ' 09 remainder is unaffected.
                    Dim y2_f16 As Decimal = If(RS("tb4_Y1204") = 1 Or RS("tb4_Y1204") = 3, _commonHelper.Round((y2_f07 - y2_f10) * y2_f14, 0, enmRoundType.ROUND_DOWN), If(RS("tb4_Y1204") = 2 Or RS("tb4_Y1204") = 4, y2_f07 - y2_f10, 0))
                    Dim y2_f17 As Decimal = If(RS("tb4_Y1204") = 1 Or RS("tb4_Y1204") = 3, _commonHelper.Round(y2_f08 * y2_f14, 0, enmRoundType.ROUND_DOWN), If(RS("tb4_Y1204") = 2 Or RS("tb4_Y1204") = 4, y2_f08, 0))
                    Dim y2_g07 As Decimal = RS("tb2_Y1307")
                    Dim y2_g08 As Decimal = RS("tb2_Y1308")
                    Dim y2_g10 As Decimal = RS("tb2_Y1310")
                    Dim y2_g11 As Decimal = RS("tb2_Y1311")
                    Dim y2_g14 As Decimal = _commonHelper.Round(CDec(RS("tb4_Y1314")), 4, enmRoundType.ROUND_OFF)
                    Dim y2_g16 As Decimal = If(RS("tb4_Y1304") = 1 Or RS("tb4_Y1304") = 3, _commonHelper.Round((y2_g07 - y2_g10) * y2_g14, 0, enmRoundType.ROUND_DOWN), If(RS("tb4_Y1304") = 2 Or RS("tb4_Y1304") = 4, y2_g07 - y2_g10, 0))
                    Dim y2_g17 As Decimal = If(RS("tb4_Y1304") = 1 Or RS("tb4_Y1304") = 3, _commonHelper.Round(y2_g08 * y2_g14, 0, enmRoundType.ROUND_DOWN), If(RS("tb4_Y1304") = 2 Or RS("tb4_Y1304") = 4, y2_g08, 0))
                    Dim y2_h07 As Decimal = RS("tb2_Y1407")
                    Dim y2_h08 As Decimal = RS("tb2_Y1408")
                    Dim y2_h10 As Decimal = RS("tb2_Y1410")
                    Dim y2_h11 As Decimal = RS("tb2_Y1411")
                    Dim y2_h14 As Decimal = _commonHelper.Round(CDec(RS("tb4_Y1414")), 4, enmRoundType.ROUND_OFF)
                    Dim y2_h16 As Decimal = If(RS("tb4_Y1404") = 1 Or RS("tb4_Y1404") = 3, _commonHelper.Round((y2_h07 - y2_h10) * y2_h14, 0, enmRoundType.ROUND_DOWN), If(RS("tb4_Y1404") = 2 Or RS("tb4_Y1404") = 4, y2_h07 - y2_h10, 0))
                    Dim y2_h17 As Decimal = If(RS("tb4_Y1404") = 1 Or RS("tb4_Y1404") = 3, _commonHelper.Round(y2_h08 * y2_h14, 0, enmRoundType.ROUND_DOWN), If(RS("tb4_Y1404") = 2 Or RS("tb4_Y1404") = 4, y2_h08, 0))
                    Dim y2_i07 As Decimal = RS("tb2_Y1507")
                    Dim y2_i08 As Decimal = RS("tb2_Y1508")
                    Dim y2_i10 As Decimal = RS("tb2_Y1510")
                    Dim y2_i11 As Decimal = RS("tb2_Y1511")
                    Dim y2_i14 As Decimal = _commonHelper.Round(CDec(RS("tb4_Y1514")), 4, enmRoundType.ROUND_OFF)
                    ' When 07 is below 10, the 16 amount is negative: unscaled under codes 2 and
                    ' 4, and the rounded negative product under codes 1 and 3. Nothing here clamps
                    ' it to zero, and the negative value flows into the totals.
                    Dim y2_i16 As Decimal = If(RS("tb4_Y1504") = 1 Or RS("tb4_Y1504") = 3, _commonHelper.Round((y2_i07 - y2_i10) * y2_i14, 0, enmRoundType.ROUND_DOWN), If(RS("tb4_Y1504") = 2 Or RS("tb4_Y1504") = 4, y2_i07 - y2_i10, 0))
                    Dim y2_i17 As Decimal = If(RS("tb4_Y1504") = 1 Or RS("tb4_Y1504") = 3, _commonHelper.Round(y2_i08 * y2_i14, 0, enmRoundType.ROUND_DOWN), If(RS("tb4_Y1504") = 2 Or RS("tb4_Y1504") = 4, y2_i08, 0))

                    ' Row b has no rate or type code. Its 16 column is 07 minus 10 and its 17
                    ' column is 08, never scaled. It is left out of the Y16xx totals and enters
                    ' only the Y21xx grand totals.
                    Dim y1_b09 As Decimal = (y1_b07 - y1_b08 - y1_b10 - y1_b11)
                    ' Example for b: Y207 = 500, Y208 = 120, Y210 = 50 and Y211 = 30 give Y209 =
                    ' 300, Y216 = 450 and Y217 = 120, whatever rates or codes Y11 holds.
                    Dim y1_b16 As Decimal = (y1_b07 - y1_b10)
                    Dim y1_b17 As Decimal = y1_b08
                    ' The 09 column is the remainder 07 − 08 − 10 − 11 and can go negative. It is
                    ' always recomputed from the inputs, never read back. Example: 1000 − 300 −
                    ' 200 − 100 = 400.
                    Dim y1_c09 As Decimal = (y1_c07 - y1_c08 - y1_c10 - y1_c11)
                    ' Categories d to i of Y21, and all the Y22 categories, use the same
                    ' remainder. The 09 value is never scaled by a rate, so the type code has no
                    ' effect on it.
                    Dim y1_d09 As Decimal = (y1_d07 - y1_d08 - y1_d10 - y1_d11)
                    Dim y1_e09 As Decimal = (y1_e07 - y1_e08 - y1_e10 - y1_e11)
                    Dim y1_f09 As Decimal = (y1_f07 - y1_f08 - y1_f10 - y1_f11)
                    Dim y1_g09 As Decimal = (y1_g07 - y1_g08 - y1_g10 - y1_g11)
                    Dim y1_h09 As Decimal = (y1_h07 - y1_h08 - y1_h10 - y1_h11)
                    Dim y1_i09 As Decimal = (y1_i07 - y1_i08 - y1_i10 - y1_i11)
                    ' The Y22 remainders come from tb2's own 07, 08, 10 and 11 columns, not from
                    ' any Y21 value.
                    Dim y2_d09 As Decimal = (y2_d07 - y2_d08 - y2_d10 - y2_d11)
                    Dim y2_e09 As Decimal = (y2_e07 - y2_e08 - y2_e10 - y2_e11)
                    Dim y2_f09 As Decimal = (y2_f07 - y2_f08 - y2_f10 - y2_f11)
                    Dim y2_g09 As Decimal = (y2_g07 - y2_g08 - y2_g10 - y2_g11)
                    Dim y2_h09 As Decimal = (y2_h07 - y2_h08 - y2_h10 - y2_h11)
                    Dim y2_i09 As Decimal = (y2_i07 - y2_i08 - y2_i10 - y2_i11)
                    ' The Y16xx totals sum exactly thirteen rated categories: c to i from Y21 and
                    ' d to i from Y22. A category added to either table must also be added to
                    ' every total here and to every split below.
                    Dim y2_Y1607 As Decimal = (y1_c07 + y1_d07 + y1_e07 + y1_f07 + y1_g07 + y1_h07 + y1_i07 + y2_d07 + y2_e07 + y2_f07 + y2_g07 + y2_h07 + y2_i07)
                    Dim y2_Y1608 As Decimal = (y1_c08 + y1_d08 + y1_e08 + y1_f08 + y1_g08 + y1_h08 + y1_i08 + y2_d08 + y2_e08 + y2_f08 + y2_g08 + y2_h08 + y2_i08)
                    ' Because each 09 is 07 − 08 − 10 − 11, Y1609 always equals Y1607 − Y1608 −
                    ' Y1610 − Y1611 over the same thirteen categories. For example, totals of
                    ' 4000, 900, 600 and 300 give 2200.
                    Dim y2_Y1609 As Decimal = (y1_c09 + y1_d09 + y1_e09 + y1_f09 + y1_g09 + y1_h09 + y1_i09 + y2_d09 + y2_e09 + y2_f09 + y2_g09 + y2_h09 + y2_i09)
                    Dim y2_Y1610 As Decimal = (y1_c10 + y1_d10 + y1_e10 + y1_f10 + y1_g10 + y1_h10 + y1_i10 + y2_d10 + y2_e10 + y2_f10 + y2_g10 + y2_h10 + y2_i10)
                    Dim y2_Y1611 As Decimal = (y1_c11 + y1_d11 + y1_e11 + y1_f11 + y1_g11 + y1_h11 + y1_i11 + y2_d11 + y2_e11 + y2_f11 + y2_g11 + y2_h11 + y2_i11)
                    ' The 16 and 17 amounts are rounded per category before they are added here.
                    ' Y1616 and Y1617 are therefore sums of already-rounded values, not a single
                    ' rounding of the summed products.
                    Dim y2_Y1616 As Decimal = (y1_c16 + y1_d16 + y1_e16 + y1_f16 + y1_g16 + y1_h16 + y1_i16 + y2_d16 + y2_e16 + y2_f16 + y2_g16 + y2_h16 + y2_i16)
                    Dim y2_Y1617 As Decimal = (y1_c17 + y1_d17 + y1_e17 + y1_f17 + y1_g17 + y1_h17 + y1_i17 + y2_d17 + y2_e17 + y2_f17 + y2_g17 + y2_h17 + y2_i17)

                    ' Category labels are copied from Y11 into Y21, and from Y12 into Y22 further
                    ' down. A null label is written as an empty string, not as NULL.
                    Dim y3_c00 As String = If(IsDBNull(RS("tb3_Y300")), "", RS("tb3_Y300"))
                    Dim y3_d00 As String = If(IsDBNull(RS("tb3_Y400")), "", RS("tb3_Y400"))
                    Dim y3_e00 As String = If(IsDBNull(RS("tb3_Y500")), "", RS("tb3_Y500"))
                    Dim y3_f00 As String = If(IsDBNull(RS("tb3_Y600")), "", RS("tb3_Y600"))
                    Dim y3_g00 As String = If(IsDBNull(RS("tb3_Y700")), "", RS("tb3_Y700"))
                    Dim y3_h00 As String = If(IsDBNull(RS("tb3_Y800")), "", RS("tb3_Y800"))
                    Dim y3_i00 As String = If(IsDBNull(RS("tb3_Y900")), "", RS("tb3_Y900"))
                    ' The Y22 labels come from the Y12 row (tb4) and go to Y1000 through Y1500 of
                    ' Y22.
                    Dim y4_d00 As String = If(IsDBNull(RS("tb4_Y1000")), "", RS("tb4_Y1000"))
                    Dim y4_e00 As String = If(IsDBNull(RS("tb4_Y1100")), "", RS("tb4_Y1100"))
                    Dim y4_f00 As String = If(IsDBNull(RS("tb4_Y1200")), "", RS("tb4_Y1200"))
                    Dim y4_g00 As String = If(IsDBNull(RS("tb4_Y1300")), "", RS("tb4_Y1300"))
                    Dim y4_h00 As String = If(IsDBNull(RS("tb4_Y1400")), "", RS("tb4_Y1400"))
                    Dim y4_i00 As String = If(IsDBNull(RS("tb4_Y1500")), "", RS("tb4_Y1500"))

                    ' The Y21 statement sets b's 09, 16 and 17, then 09, 14, 16 and 17 for each of
                    ' c to i, then the seven labels. The 07, 08, 10 and 11 inputs are not in the
                    ' SET list, so they keep what was stored.
                    strSQL2 = "UPDATE 様式Y21 SET "
                    strSQL2 += " Y209 =  " & y1_b09
                    strSQL2 += ",Y216 =  " & y1_b16
                    strSQL2 += ",Y217 =  " & y1_b17
                    strSQL2 += ",Y309 =  " & y1_c09
                    strSQL2 += ",Y314 =  " & y1_c14
                    strSQL2 += ",Y316 =  " & y1_c16
                    strSQL2 += ",Y317 =  " & y1_c17
                    strSQL2 += ",Y409 =  " & y1_d09
                    strSQL2 += ",Y414 =  " & y1_d14
                    strSQL2 += ",Y416 =  " & y1_d16
                    strSQL2 += ",Y417 =  " & y1_d17
                    strSQL2 += ",Y509 =  " & y1_e09
                    strSQL2 += ",Y514 =  " & y1_e14
                    strSQL2 += ",Y516 =  " & y1_e16
                    strSQL2 += ",Y517 =  " & y1_e17
                    strSQL2 += ",Y609 =  " & y1_f09
                    strSQL2 += ",Y614 =  " & y1_f14
                    strSQL2 += ",Y616 =  " & y1_f16
                    strSQL2 += ",Y617 =  " & y1_f17
                    strSQL2 += ",Y709 =  " & y1_g09
                    strSQL2 += ",Y714 =  " & y1_g14
                    strSQL2 += ",Y716 =  " & y1_g16
                    strSQL2 += ",Y717 =  " & y1_g17
                    strSQL2 += ",Y809 =  " & y1_h09
                    strSQL2 += ",Y814 =  " & y1_h14
                    strSQL2 += ",Y816 =  " & y1_h16
                    strSQL2 += ",Y817 =  " & y1_h17
                    strSQL2 += ",Y909 =  " & y1_i09
                    strSQL2 += ",Y914 =  " & y1_i14
                    strSQL2 += ",Y916 =  " & y1_i16
                    strSQL2 += ",Y917 =  " & y1_i17
                    ' Single quotes are doubled so that a label containing an apostrophe still
                    ' forms one SQL string literal.
                    strSQL2 += ",Y300 = '" & Replace(y3_c00, "'", "''") & "'"
                    strSQL2 += ",Y400 = '" & Replace(y3_d00, "'", "''") & "'"
                    strSQL2 += ",Y500 = '" & Replace(y3_e00, "'", "''") & "'"
                    strSQL2 += ",Y600 = '" & Replace(y3_f00, "'", "''") & "'"
                    strSQL2 += ",Y700 = '" & Replace(y3_g00, "'", "''") & "'"
                    strSQL2 += ",Y800 = '" & Replace(y3_h00, "'", "''") & "'"
                    strSQL2 += ",Y900 = '" & Replace(y3_i00, "'", "''") & "'"
                    ' Each joined row updates exactly the Y21 row it was read from, by its PKSEQ.
                    ' Y22 is updated the same way below, by tb2_PKSEQ.
                    strSQL2 += " where PKSEQ = " & RS("tb1_PKSEQ") & ";"
                    ' The Y21 row is written before the Y22 statement is even built. A failure
                    ' while building or running the Y22 update leaves this row's Y21 changes in
                    ' place, with the paired Y22 row not yet updated.
                    _database.ExecuteSql(strSQL2)

                    ' The Y22 statement sets 09, 14, 16 and 17 for categories d to i, the
                    ' thirteen-category totals, the four type-code splits, the grand totals, the
                    ' 省令8条 text and the six labels, all in one statement.
                    strSQL2 = "UPDATE 様式Y22 SET "
                    strSQL2 += " Y1009 =  " & y2_d09
                    strSQL2 += ",Y1014 =  " & y2_d14
                    strSQL2 += ",Y1016 =  " & y2_d16
                    strSQL2 += ",Y1017 =  " & y2_d17
                    strSQL2 += ",Y1109 =  " & y2_e09
                    strSQL2 += ",Y1114 =  " & y2_e14
                    strSQL2 += ",Y1116 =  " & y2_e16
                    strSQL2 += ",Y1117 =  " & y2_e17
                    strSQL2 += ",Y1209 =  " & y2_f09
                    strSQL2 += ",Y1214 =  " & y2_f14
                    strSQL2 += ",Y1216 =  " & y2_f16
                    strSQL2 += ",Y1217 =  " & y2_f17
                    strSQL2 += ",Y1309 =  " & y2_g09
                    strSQL2 += ",Y1314 =  " & y2_g14
                    strSQL2 += ",Y1316 =  " & y2_g16
                    strSQL2 += ",Y1317 =  " & y2_g17
                    strSQL2 += ",Y1409 =  " & y2_h09
                    strSQL2 += ",Y1414 =  " & y2_h14
                    strSQL2 += ",Y1416 =  " & y2_h16
                    strSQL2 += ",Y1417 =  " & y2_h17
                    strSQL2 += ",Y1509 =  " & y2_i09
                    strSQL2 += ",Y1514 =  " & y2_i14
                    strSQL2 += ",Y1516 =  " & y2_i16
                    strSQL2 += ",Y1517 =  " & y2_i17
                    ' These totals include Y21's categories c to i. Y22's total columns therefore
                    ' change whenever Y21 inputs change, even when Y22's own inputs do not.
                    strSQL2 += ",Y1607 =  " & y2_Y1607
                    strSQL2 += ",Y1608 =  " & y2_Y1608
                    strSQL2 += ",Y1609 =  " & y2_Y1609
                    strSQL2 += ",Y1610 =  " & y2_Y1610
                    strSQL2 += ",Y1611 =  " & y2_Y1611
                    strSQL2 += ",Y1616 =  " & y2_Y1616
                    strSQL2 += ",Y1617 =  " & y2_Y1617
                    ' The four splits sort the category amounts by the type code in the Y11 or Y12
                    ' x04 column. Code 1 goes to Y17xx, 2 to Y18xx, 3 to Y19xx and 4 to Y20xx. A
                    ' category with any other code already has 16 and 17 of zero, so Y1716 + Y1816
                    ' + Y1916 + Y2016 always equals Y1616, and the same holds for the 17 columns.
                    ' A new code value needs the 16/17 formulas and these sums changed together.
                    strSQL2 += ",Y1716 =  " & (If(RS("tb3_Y304") = 1, y1_c16, 0) + If(RS("tb3_Y404") = 1, y1_d16, 0) + If(RS("tb3_Y504") = 1, y1_e16, 0) + If(RS("tb3_Y604") = 1, y1_f16, 0) + If(RS("tb3_Y704") = 1, y1_g16, 0) + If(RS("tb3_Y804") = 1, y1_h16, 0) + If(RS("tb3_Y904") = 1, y1_i16, 0) + If(RS("tb4_Y1004") = 1, y2_d16, 0) + If(RS("tb4_Y1104") = 1, y2_e16, 0) + If(RS("tb4_Y1204") = 1, y2_f16, 0) + If(RS("tb4_Y1304") = 1, y2_g16, 0) + If(RS("tb4_Y1404") = 1, y2_h16, 0) + If(RS("tb4_Y1504") = 1, y2_i16, 0))
                    strSQL2 += ",Y1717 =  " & (If(RS("tb3_Y304") = 1, y1_c17, 0) + If(RS("tb3_Y404") = 1, y1_d17, 0) + If(RS("tb3_Y504") = 1, y1_e17, 0) + If(RS("tb3_Y604") = 1, y1_f17, 0) + If(RS("tb3_Y704") = 1, y1_g17, 0) + If(RS("tb3_Y804") = 1, y1_h17, 0) + If(RS("tb3_Y904") = 1, y1_i17, 0) + If(RS("tb4_Y1004") = 1, y2_d17, 0) + If(RS("tb4_Y1104") = 1, y2_e17, 0) + If(RS("tb4_Y1204") = 1, y2_f17, 0) + If(RS("tb4_Y1304") = 1, y2_g17, 0) + If(RS("tb4_Y1404") = 1, y2_h17, 0) + If(RS("tb4_Y1504") = 1, y2_i17, 0))
                    ' Code 2 amounts land here unscaled. For example, a Y22 category e with code
                    ' 2, Y1107 = 800 and Y1110 = 100 contributes 700 to Y1816 and its Y1108
                    ' amount, as stored, to Y1817.
                    strSQL2 += ",Y1816 =  " & (If(RS("tb3_Y304") = 2, y1_c16, 0) + If(RS("tb3_Y404") = 2, y1_d16, 0) + If(RS("tb3_Y504") = 2, y1_e16, 0) + If(RS("tb3_Y604") = 2, y1_f16, 0) + If(RS("tb3_Y704") = 2, y1_g16, 0) + If(RS("tb3_Y804") = 2, y1_h16, 0) + If(RS("tb3_Y904") = 2, y1_i16, 0) + If(RS("tb4_Y1004") = 2, y2_d16, 0) + If(RS("tb4_Y1104") = 2, y2_e16, 0) + If(RS("tb4_Y1204") = 2, y2_f16, 0) + If(RS("tb4_Y1304") = 2, y2_g16, 0) + If(RS("tb4_Y1404") = 2, y2_h16, 0) + If(RS("tb4_Y1504") = 2, y2_i16, 0))
                    strSQL2 += ",Y1817 =  " & (If(RS("tb3_Y304") = 2, y1_c17, 0) + If(RS("tb3_Y404") = 2, y1_d17, 0) + If(RS("tb3_Y504") = 2, y1_e17, 0) + If(RS("tb3_Y604") = 2, y1_f17, 0) + If(RS("tb3_Y704") = 2, y1_g17, 0) + If(RS("tb3_Y804") = 2, y1_h17, 0) + If(RS("tb3_Y904") = 2, y1_i17, 0) + If(RS("tb4_Y1004") = 2, y2_d17, 0) + If(RS("tb4_Y1104") = 2, y2_e17, 0) + If(RS("tb4_Y1204") = 2, y2_f17, 0) + If(RS("tb4_Y1304") = 2, y2_g17, 0) + If(RS("tb4_Y1404") = 2, y2_h17, 0) + If(RS("tb4_Y1504") = 2, y2_i17, 0))
                    ' Code 3 amounts are rate-scaled like code 1 but are kept apart from them in
                    ' the Y19xx split. For example, category c with code 3, Y307 = 1000, Y310 =
                    ' 200 and rate 0.7 puts 560 here and nothing in Y1716.
                    strSQL2 += ",Y1916 =  " & (If(RS("tb3_Y304") = 3, y1_c16, 0) + If(RS("tb3_Y404") = 3, y1_d16, 0) + If(RS("tb3_Y504") = 3, y1_e16, 0) + If(RS("tb3_Y604") = 3, y1_f16, 0) + If(RS("tb3_Y704") = 3, y1_g16, 0) + If(RS("tb3_Y804") = 3, y1_h16, 0) + If(RS("tb3_Y904") = 3, y1_i16, 0) + If(RS("tb4_Y1004") = 3, y2_d16, 0) + If(RS("tb4_Y1104") = 3, y2_e16, 0) + If(RS("tb4_Y1204") = 3, y2_f16, 0) + If(RS("tb4_Y1304") = 3, y2_g16, 0) + If(RS("tb4_Y1404") = 3, y2_h16, 0) + If(RS("tb4_Y1504") = 3, y2_i16, 0))
                    strSQL2 += ",Y1917 =  " & (If(RS("tb3_Y304") = 3, y1_c17, 0) + If(RS("tb3_Y404") = 3, y1_d17, 0) + If(RS("tb3_Y504") = 3, y1_e17, 0) + If(RS("tb3_Y604") = 3, y1_f17, 0) + If(RS("tb3_Y704") = 3, y1_g17, 0) + If(RS("tb3_Y804") = 3, y1_h17, 0) + If(RS("tb3_Y904") = 3, y1_i17, 0) + If(RS("tb4_Y1004") = 3, y2_d17, 0) + If(RS("tb4_Y1104") = 3, y2_e17, 0) + If(RS("tb4_Y1204") = 3, y2_f17, 0) + If(RS("tb4_Y1304") = 3, y2_g17, 0) + If(RS("tb4_Y1404") = 3, y2_h17, 0) + If(RS("tb4_Y1504") = 3, y2_i17, 0))
                    ' Code 4 mirrors code 2, with amounts taken unscaled, but the sums go to the
                    ' Y20xx split instead of Y18xx.
                    strSQL2 += ",Y2016 =  " & (If(RS("tb3_Y304") = 4, y1_c16, 0) + If(RS("tb3_Y404") = 4, y1_d16, 0) + If(RS("tb3_Y504") = 4, y1_e16, 0) + If(RS("tb3_Y604") = 4, y1_f16, 0) + If(RS("tb3_Y704") = 4, y1_g16, 0) + If(RS("tb3_Y804") = 4, y1_h16, 0) + If(RS("tb3_Y904") = 4, y1_i16, 0) + If(RS("tb4_Y1004") = 4, y2_d16, 0) + If(RS("tb4_Y1104") = 4, y2_e16, 0) + If(RS("tb4_Y1204") = 4, y2_f16, 0) + If(RS("tb4_Y1304") = 4, y2_g16, 0) + If(RS("tb4_Y1404") = 4, y2_h16, 0) + If(RS("tb4_Y1504") = 4, y2_i16, 0))
                    strSQL2 += ",Y2017 =  " & (If(RS("tb3_Y304") = 4, y1_c17, 0) + If(RS("tb3_Y404") = 4, y1_d17, 0) + If(RS("tb3_Y504") = 4, y1_e17, 0) + If(RS("tb3_Y604") = 4, y1_f17, 0) + If(RS("tb3_Y704") = 4, y1_g17, 0) + If(RS("tb3_Y804") = 4, y1_h17, 0) + If(RS("tb3_Y904") = 4, y1_i17, 0) + If(RS("tb4_Y1004") = 4, y2_d17, 0) + If(RS("tb4_Y1104") = 4, y2_e17, 0) + If(RS("tb4_Y1204") = 4, y2_f17, 0) + If(RS("tb4_Y1304") = 4, y2_g17, 0) + If(RS("tb4_Y1404") = 4, y2_h17, 0) + If(RS("tb4_Y1504") = 4, y2_i17, 0))
                    ' The grand totals add row b to the Y16xx totals computed above. Example: Y207
                    ' = 500 and Y1607 = 4000 give Y2107 = 4500.
                    strSQL2 += ",Y2107 =  " & (y1_b07 + y2_Y1607)
                    ' Y2109 is b's remainder plus Y1609, so it also equals Y2107 − Y2108 − Y2110 −
                    ' Y2111.
                    strSQL2 += ",Y2108 =  " & (y1_b08 + y2_Y1608)
                    strSQL2 += ",Y2109 =  " & (y1_b09 + y2_Y1609)
                    strSQL2 += ",Y2110 =  " & (y1_b10 + y2_Y1610)
                    strSQL2 += ",Y2111 =  " & (y1_b11 + y2_Y1611)
                    ' Row b sits in no split, so Y2116 equals Y216 + Y1716 + Y1816 + Y1916 +
                    ' Y2016. Likewise, Y2117 equals Y217 plus the four 17 splits.
                    strSQL2 += ",Y2116 =  " & (y1_b16 + y2_Y1616)
                    strSQL2 += ",Y2117 =  " & (y1_b17 + y2_Y1617)
                    ' The regulation text is looked up with Refer on 算定省令, keyed by this row's
                    ' year, prefecture and insurer. Its single quotes are doubled before it goes
                    ' into the literal.
                    strSQL2 += ",省令8条 =  '" & Replace(Refer("算定省令", "変更", "NENDO = '" & w_年度 & "' And TCD = " & w_都道府県番号 & " And HCD = " & w_保険者番号, ""), "'", "''") & "'"
                    ' The six Y22 labels are copied from Y12 the same way the Y21 labels were
                    ' copied from Y11, with NULL written as an empty string.
                    strSQL2 += ",Y1000 = '" & Replace(y4_d00, "'", "''") & "'"
                    strSQL2 += ",Y1100 = '" & Replace(y4_e00, "'", "''") & "'"
                    strSQL2 += ",Y1200 = '" & Replace(y4_f00, "'", "''") & "'"
                    strSQL2 += ",Y1300 = '" & Replace(y4_g00, "'", "''") & "'"
                    strSQL2 += ",Y1400 = '" & Replace(y4_h00, "'", "''") & "'"
                    strSQL2 += ",Y1500 = '" & Replace(y4_i00, "'", "''") & "'"
                    ' tb2_PKSEQ picks the Y22 row the join paired with this Y21 row, so each
                    ' statement touches one row.
                    strSQL2 += " where PKSEQ = " & RS("tb2_PKSEQ") & ";"
                    ' Once this second statement succeeds, the loop moves to the next joined row.
                    ' No step between rows checks or combines results across insurers.
                    _database.ExecuteSql(strSQL2)
                End While
            End If
            ' This is reached only after the updates for every row have succeeded.
            res = True
        Catch ex As Exception
            ' The message is prefixed with the method name, and the original exception is kept as
            ' the inner exception.
            Throw New Exception("変Y2231更 " & ex.Message, ex)
        Finally
            ' The reader is disposed on success and on failure. Because the Catch rethrows, this
            ' runs before the exception leaves the method.
            If RS IsNot Nothing Then RS.Dispose()
        End Try

        Return res
    End Function
End Class
