' Recomputes derived figures on the 様式Y21 and 様式Y22 records for one fiscal year and prefecture,
' and writes them back to those records. A single select joins 様式Y21, 様式Y22, 様式Y11 and 様式Y12 on
' year, prefecture, insurer and DIV. It keeps only DIV 1, and either one insurer or the insurers
' flagged in 保険者マスタ. For each joined row it derives, per numbered group, a remainder, a 4-place
' ratio and two values scaled by that ratio according to a code from 様式Y11 or 様式Y12, then totals
' the groups overall and by code. It issues one UPDATE on the 様式Y21 row and one on the 様式Y22 row,
' each keyed by PKSEQ, before reading the next joined row.
Partial Public Class ClsKousinC

    ''' <summary>
    ''' gikbn1 picks the insurer scope inside the WHERE clause. 0 limits the run to the class's
    ''' InsurerNumber, and 1 takes every insurer in the prefecture whose 保険者マスタ SEL is 1. Any other
    ''' value matches no rows, so nothing is updated and True is still returned. The method returns
    ''' True once every row is processed; any failure is rethrown instead of returning False.
    ''' </summary>
    Public Function 変Y211更(gikbn1 As Integer) As Boolean
        ' Starts as Nothing so the Finally block can tell whether the query ever produced a reader
        ' that needs disposing.
        Dim myReader As System.Data.Odbc.OdbcDataReader = Nothing
        ' Set to True only after the read loop finishes, so it marks a complete pass over all
        ' selected rows.
        Dim result As Boolean = False
        ' Reused: it first holds the select, and inside the loop it is overwritten with each
        ' UPDATE statement.
        Dim strSQL As String

        ' Every selected column is aliased with its table prefix (tb1_, tb2_, and so on), because
        ' the four tables share column names such as 年度, Y300 and PKSEQ. The reader below looks
        ' values up by these aliases, so renaming an alias here means changing the matching
        ' myReader lookup as well.
        strSQL = "select "
        ' The four PKSEQ values identify the source rows. Only tb1 and tb2 keys are used later, as
        ' the targets of the two UPDATE statements.
        strSQL &= " tb1.PKSEQ as tb1_PKSEQ"
        strSQL &= ",tb2.PKSEQ as tb2_PKSEQ"
        strSQL &= ",tb3.PKSEQ as tb3_PKSEQ"
        strSQL &= ",tb4.PKSEQ as tb4_PKSEQ"
        ' The key columns of tb1. The year, prefecture and insurer read from here are later passed
        ' into the Refer condition for 省令8条.
        strSQL &= ",tb1.年度 as tb1_年度"
        strSQL &= ",tb1.都道府県番号 as tb1_都道府県番号"
        strSQL &= ",tb1.保険者番号 as tb1_保険者番号"
        ' The 様式Y21 amount columns come in groups Y2xx through Y9xx. The xx07, xx08, xx10 and xx11
        ' columns are inputs to the calculations below, and xx09, xx14, xx16 and xx17 are columns
        ' that the UPDATE overwrites.
        strSQL &= ",tb1.Y207 as tb1_Y207"
        strSQL &= ",tb1.Y208 as tb1_Y208"
        strSQL &= ",tb1.Y209 as tb1_Y209"
        strSQL &= ",tb1.Y210 as tb1_Y210"
        strSQL &= ",tb1.Y211 as tb1_Y211"
        strSQL &= ",tb1.Y216 as tb1_Y216"
        strSQL &= ",tb1.Y217 as tb1_Y217"
        strSQL &= ",tb1.Y300 as tb1_Y300"
        strSQL &= ",tb1.Y307 as tb1_Y307"
        strSQL &= ",tb1.Y308 as tb1_Y308"
        strSQL &= ",tb1.Y309 as tb1_Y309"
        strSQL &= ",tb1.Y310 as tb1_Y310"
        strSQL &= ",tb1.Y311 as tb1_Y311"
        strSQL &= ",tb1.Y314 as tb1_Y314"
        strSQL &= ",tb1.Y316 as tb1_Y316"
        strSQL &= ",tb1.Y317 as tb1_Y317"
        strSQL &= ",tb1.Y400 as tb1_Y400"
        strSQL &= ",tb1.Y407 as tb1_Y407"
        strSQL &= ",tb1.Y408 as tb1_Y408"
        strSQL &= ",tb1.Y409 as tb1_Y409"
        strSQL &= ",tb1.Y410 as tb1_Y410"
        strSQL &= ",tb1.Y411 as tb1_Y411"
        strSQL &= ",tb1.Y414 as tb1_Y414"
        strSQL &= ",tb1.Y416 as tb1_Y416"
        strSQL &= ",tb1.Y417 as tb1_Y417"
        strSQL &= ",tb1.Y500 as tb1_Y500"
        strSQL &= ",tb1.Y507 as tb1_Y507"
        strSQL &= ",tb1.Y508 as tb1_Y508"
        strSQL &= ",tb1.Y509 as tb1_Y509"
        strSQL &= ",tb1.Y510 as tb1_Y510"
        strSQL &= ",tb1.Y511 as tb1_Y511"
        strSQL &= ",tb1.Y514 as tb1_Y514"
        strSQL &= ",tb1.Y516 as tb1_Y516"
        strSQL &= ",tb1.Y517 as tb1_Y517"
        strSQL &= ",tb1.Y600 as tb1_Y600"
        strSQL &= ",tb1.Y607 as tb1_Y607"
        strSQL &= ",tb1.Y608 as tb1_Y608"
        strSQL &= ",tb1.Y609 as tb1_Y609"
        strSQL &= ",tb1.Y610 as tb1_Y610"
        strSQL &= ",tb1.Y611 as tb1_Y611"
        strSQL &= ",tb1.Y614 as tb1_Y614"
        strSQL &= ",tb1.Y616 as tb1_Y616"
        strSQL &= ",tb1.Y617 as tb1_Y617"
        strSQL &= ",tb1.Y700 as tb1_Y700"
        strSQL &= ",tb1.Y707 as tb1_Y707"
        strSQL &= ",tb1.Y708 as tb1_Y708"
        strSQL &= ",tb1.Y709 as tb1_Y709"
        strSQL &= ",tb1.Y710 as tb1_Y710"
        strSQL &= ",tb1.Y711 as tb1_Y711"
        strSQL &= ",tb1.Y714 as tb1_Y714"
        strSQL &= ",tb1.Y716 as tb1_Y716"
        strSQL &= ",tb1.Y717 as tb1_Y717"
        strSQL &= ",tb1.Y800 as tb1_Y800"
        strSQL &= ",tb1.Y807 as tb1_Y807"
        strSQL &= ",tb1.Y808 as tb1_Y808"
        strSQL &= ",tb1.Y809 as tb1_Y809"
        strSQL &= ",tb1.Y810 as tb1_Y810"
        strSQL &= ",tb1.Y811 as tb1_Y811"
        strSQL &= ",tb1.Y814 as tb1_Y814"
        strSQL &= ",tb1.Y816 as tb1_Y816"
        strSQL &= ",tb1.Y817 as tb1_Y817"
        strSQL &= ",tb1.Y900 as tb1_Y900"
        strSQL &= ",tb1.Y907 as tb1_Y907"
        strSQL &= ",tb1.Y908 as tb1_Y908"
        strSQL &= ",tb1.Y909 as tb1_Y909"
        strSQL &= ",tb1.Y910 as tb1_Y910"
        strSQL &= ",tb1.Y911 as tb1_Y911"
        strSQL &= ",tb1.Y914 as tb1_Y914"
        strSQL &= ",tb1.Y916 as tb1_Y916"
        strSQL &= ",tb1.Y917 as tb1_Y917"
        ' The 様式Y22 columns follow the same group pattern for Y10xx–Y15xx, Y32xx and Y33xx. The
        ' Y16xx–Y21xx columns are totals that the UPDATE rewrites.
        strSQL &= ",tb2.年度 as tb2_年度"
        strSQL &= ",tb2.都道府県番号 as tb2_都道府県番号"
        strSQL &= ",tb2.保険者番号 as tb2_保険者番号"
        strSQL &= ",tb2.Y1000 as tb2_Y1000"
        strSQL &= ",tb2.Y1007 as tb2_Y1007"
        strSQL &= ",tb2.Y1008 as tb2_Y1008"
        strSQL &= ",tb2.Y1009 as tb2_Y1009"
        strSQL &= ",tb2.Y1010 as tb2_Y1010"
        strSQL &= ",tb2.Y1011 as tb2_Y1011"
        strSQL &= ",tb2.Y1014 as tb2_Y1014"
        strSQL &= ",tb2.Y1016 as tb2_Y1016"
        strSQL &= ",tb2.Y1017 as tb2_Y1017"
        strSQL &= ",tb2.Y1100 as tb2_Y1100"
        strSQL &= ",tb2.Y1107 as tb2_Y1107"
        strSQL &= ",tb2.Y1108 as tb2_Y1108"
        strSQL &= ",tb2.Y1109 as tb2_Y1109"
        strSQL &= ",tb2.Y1110 as tb2_Y1110"
        strSQL &= ",tb2.Y1111 as tb2_Y1111"
        strSQL &= ",tb2.Y1114 as tb2_Y1114"
        strSQL &= ",tb2.Y1116 as tb2_Y1116"
        strSQL &= ",tb2.Y1117 as tb2_Y1117"
        strSQL &= ",tb2.Y1200 as tb2_Y1200"
        strSQL &= ",tb2.Y1207 as tb2_Y1207"
        strSQL &= ",tb2.Y1208 as tb2_Y1208"
        strSQL &= ",tb2.Y1209 as tb2_Y1209"
        strSQL &= ",tb2.Y1210 as tb2_Y1210"
        strSQL &= ",tb2.Y1211 as tb2_Y1211"
        strSQL &= ",tb2.Y1214 as tb2_Y1214"
        strSQL &= ",tb2.Y1216 as tb2_Y1216"
        strSQL &= ",tb2.Y1217 as tb2_Y1217"
        strSQL &= ",tb2.Y1300 as tb2_Y1300"
        strSQL &= ",tb2.Y1307 as tb2_Y1307"
        strSQL &= ",tb2.Y1308 as tb2_Y1308"
        strSQL &= ",tb2.Y1309 as tb2_Y1309"
        strSQL &= ",tb2.Y1310 as tb2_Y1310"
        strSQL &= ",tb2.Y1311 as tb2_Y1311"
        strSQL &= ",tb2.Y1314 as tb2_Y1314"
        strSQL &= ",tb2.Y1316 as tb2_Y1316"
        strSQL &= ",tb2.Y1317 as tb2_Y1317"
        strSQL &= ",tb2.Y1400 as tb2_Y1400"
        strSQL &= ",tb2.Y1407 as tb2_Y1407"
        strSQL &= ",tb2.Y1408 as tb2_Y1408"
        strSQL &= ",tb2.Y1409 as tb2_Y1409"
        strSQL &= ",tb2.Y1410 as tb2_Y1410"
        strSQL &= ",tb2.Y1411 as tb2_Y1411"
        strSQL &= ",tb2.Y1414 as tb2_Y1414"
        strSQL &= ",tb2.Y1416 as tb2_Y1416"
        strSQL &= ",tb2.Y1417 as tb2_Y1417"
        strSQL &= ",tb2.Y1500 as tb2_Y1500"
        strSQL &= ",tb2.Y1507 as tb2_Y1507"
        strSQL &= ",tb2.Y1508 as tb2_Y1508"
        strSQL &= ",tb2.Y1509 as tb2_Y1509"
        strSQL &= ",tb2.Y1510 as tb2_Y1510"
        strSQL &= ",tb2.Y1511 as tb2_Y1511"
        strSQL &= ",tb2.Y1514 as tb2_Y1514"
        strSQL &= ",tb2.Y1516 as tb2_Y1516"
        strSQL &= ",tb2.Y1517 as tb2_Y1517"
        strSQL &= ",tb2.Y3200 as tb2_Y3200"
        strSQL &= ",tb2.Y3207 as tb2_Y3207"
        strSQL &= ",tb2.Y3208 as tb2_Y3208"
        strSQL &= ",tb2.Y3209 as tb2_Y3209"
        strSQL &= ",tb2.Y3210 as tb2_Y3210"
        strSQL &= ",tb2.Y3211 as tb2_Y3211"
        strSQL &= ",tb2.Y3214 as tb2_Y3214"
        strSQL &= ",tb2.Y3216 as tb2_Y3216"
        strSQL &= ",tb2.Y3217 as tb2_Y3217"
        strSQL &= ",tb2.Y3300 as tb2_Y3300"
        strSQL &= ",tb2.Y3307 as tb2_Y3307"
        strSQL &= ",tb2.Y3308 as tb2_Y3308"
        strSQL &= ",tb2.Y3309 as tb2_Y3309"
        strSQL &= ",tb2.Y3310 as tb2_Y3310"
        strSQL &= ",tb2.Y3311 as tb2_Y3311"
        strSQL &= ",tb2.Y3314 as tb2_Y3314"
        strSQL &= ",tb2.Y3316 as tb2_Y3316"
        strSQL &= ",tb2.Y3317 as tb2_Y3317"
        strSQL &= ",tb2.Y1607 as tb2_Y1607"
        strSQL &= ",tb2.Y1608 as tb2_Y1608"
        strSQL &= ",tb2.Y1609 as tb2_Y1609"
        strSQL &= ",tb2.Y1610 as tb2_Y1610"
        strSQL &= ",tb2.Y1611 as tb2_Y1611"
        strSQL &= ",tb2.Y1616 as tb2_Y1616"
        strSQL &= ",tb2.Y1617 as tb2_Y1617"
        strSQL &= ",tb2.Y1716 as tb2_Y1716"
        strSQL &= ",tb2.Y1717 as tb2_Y1717"
        strSQL &= ",tb2.Y1816 as tb2_Y1816"
        strSQL &= ",tb2.Y1817 as tb2_Y1817"
        strSQL &= ",tb2.Y1916 as tb2_Y1916"
        strSQL &= ",tb2.Y1917 as tb2_Y1917"
        strSQL &= ",tb2.Y2016 as tb2_Y2016"
        strSQL &= ",tb2.Y2017 as tb2_Y2017"
        strSQL &= ",tb2.Y2107 as tb2_Y2107"
        strSQL &= ",tb2.Y2108 as tb2_Y2108"
        strSQL &= ",tb2.Y2109 as tb2_Y2109"
        strSQL &= ",tb2.Y2110 as tb2_Y2110"
        strSQL &= ",tb2.Y2111 as tb2_Y2111"
        strSQL &= ",tb2.Y2116 as tb2_Y2116"
        strSQL &= ",tb2.Y2117 as tb2_Y2117"
        ' 省令8条 is selected here, but its stored value is replaced in the UPDATE by the result of
        ' the Refer call.
        strSQL &= ",tb2.省令8条 as tb2_省令8条"

        ' From 様式Y11 each group contributes a triple. xx00 is a text value copied into 様式Y21, xx14
        ' is the ratio, and xx04 is the code that selects how the ratio is applied.
        strSQL &= ",tb3.Y300 as tb3_Y300"
        strSQL &= ",tb3.Y314 as tb3_Y314"
        strSQL &= ",tb3.Y304 as tb3_Y304"

        strSQL &= ",tb3.Y400 as tb3_Y400"
        strSQL &= ",tb3.Y414 as tb3_Y414"
        strSQL &= ",tb3.Y404 as tb3_Y404"

        strSQL &= ",tb3.Y500 as tb3_Y500"
        strSQL &= ",tb3.Y514 as tb3_Y514"
        strSQL &= ",tb3.Y504 as tb3_Y504"

        strSQL &= ",tb3.Y600 as tb3_Y600"
        strSQL &= ",tb3.Y614 as tb3_Y614"
        strSQL &= ",tb3.Y604 as tb3_Y604"

        strSQL &= ",tb3.Y700 as tb3_Y700"
        strSQL &= ",tb3.Y714 as tb3_Y714"
        strSQL &= ",tb3.Y704 as tb3_Y704"

        strSQL &= ",tb3.Y800 as tb3_Y800"
        strSQL &= ",tb3.Y814 as tb3_Y814"
        strSQL &= ",tb3.Y804 as tb3_Y804"

        strSQL &= ",tb3.Y900 as tb3_Y900"
        strSQL &= ",tb3.Y914 as tb3_Y914"
        strSQL &= ",tb3.Y904 as tb3_Y904"

        ' 様式Y12 supplies the same triples for the groups that live in 様式Y22 (Y10xx–Y15xx, Y32xx,
        ' Y33xx).
        strSQL &= ",tb4.Y1000 as tb4_Y1000"
        strSQL &= ",tb4.Y1014 as tb4_Y1014"
        strSQL &= ",tb4.Y1004 as tb4_Y1004"

        strSQL &= ",tb4.Y1100 as tb4_Y1100"
        strSQL &= ",tb4.Y1114 as tb4_Y1114"
        strSQL &= ",tb4.Y1104 as tb4_Y1104"

        strSQL &= ",tb4.Y1200 as tb4_Y1200"
        strSQL &= ",tb4.Y1214 as tb4_Y1214"
        strSQL &= ",tb4.Y1204 as tb4_Y1204"

        strSQL &= ",tb4.Y1300 as tb4_Y1300"
        strSQL &= ",tb4.Y1314 as tb4_Y1314"
        strSQL &= ",tb4.Y1304 as tb4_Y1304"

        strSQL &= ",tb4.Y1400 as tb4_Y1400"
        strSQL &= ",tb4.Y1414 as tb4_Y1414"
        strSQL &= ",tb4.Y1404 as tb4_Y1404"

        strSQL &= ",tb4.Y1500 as tb4_Y1500"
        strSQL &= ",tb4.Y1514 as tb4_Y1514"
        strSQL &= ",tb4.Y1504 as tb4_Y1504"

        strSQL &= ",tb4.Y3200 as tb4_Y3200"
        strSQL &= ",tb4.Y3214 as tb4_Y3214"
        strSQL &= ",tb4.Y3204 as tb4_Y3204"

        strSQL &= ",tb4.Y3300 as tb4_Y3300"
        strSQL &= ",tb4.Y3314 as tb4_Y3314"
        strSQL &= ",tb4.Y3304 as tb4_Y3304"

        ' These are all inner joins, so a 様式Y21 row is processed only if 様式Y22, 様式Y11 and 様式Y12
        ' each have a row with the same year, prefecture, insurer and DIV. An insurer missing from
        ' any one of them is silently skipped.
        strSQL &= " from 様式Y21 as tb1"
        strSQL &= " inner join 様式Y22 as tb2 on tb1.年度 =  tb2.年度 and tb1.都道府県番号 =  tb2.都道府県番号 and tb1.保険者番号 =  tb2.保険者番号 and tb1.DIV =  tb2.DIV"
        strSQL &= " inner join 様式Y11 as tb3 on tb1.年度 =  tb3.年度 and tb1.都道府県番号 =  tb3.都道府県番号 and tb1.保険者番号 =  tb3.保険者番号 and tb1.DIV =  tb3.DIV"
        strSQL &= " inner join 様式Y12 as tb4 on tb1.年度 =  tb4.年度 and tb1.都道府県番号 =  tb4.都道府県番号 and tb1.保険者番号 =  tb4.保険者番号 and tb1.DIV =  tb4.DIV"

        ' The year is compared as a quoted literal and the prefecture as a bare number. The gikbn1
        ' value is placed in the SQL text itself, so the scope test is evaluated by the database
        ' on every row. For gikbn1 = 1, a scalar subquery looks up SEL in 保険者マスタ by TCD/HCD for
        ' each row.
        strSQL &= "  where tb1.年度 =  '" & FiscalYear & "' " _
                & " and  tb1.都道府県番号 =  " & PrefectureNumber.ToString & "" _
                & " and  tb1.年度 = tb2.年度 " _
                & " and  tb1.都道府県番号 = tb2.都道府県番号 " _
                & " and  tb1.保険者番号 = tb2.保険者番号 " _
                & " and  tb1.年度 = tb3.年度 " _
                & " and  tb1.都道府県番号 = tb3.都道府県番号 " _
                & " and  tb1.保険者番号 = tb3.保険者番号 " _
                & " and  tb1.年度 = tb4.年度 " _
                & " and  tb1.都道府県番号 = tb4.都道府県番号 " _
                & " and  tb1.保険者番号 = tb4.保険者番号  " _
                & " and  (( " & gikbn1.ToString & " = 0  " _
                & " and  tb1.保険者番号 =  " & InsurerNumber.ToString & ") " _
                & " or  ( " & gikbn1.ToString & "= 1 " _
                & " and   (select SEL from 保険者マスタ where  TCD = tb1.都道府県番号 " _
                & " and  HCD = tb1.保険者番号) " _
                & " = 1)) " _
                & " and  tb1.DIV = 1 " _
                & " and  tb1.DIV = tb2.DIV " _
                & " and  tb1.DIV = tb3.DIV " _
                & " and  tb1.DIV = tb4.DIV"

        ' Everything from the query through both UPDATEs shares this single handler, so a failure
        ' part-way leaves the rows updated up to that point in place.
        Try
            ' The reader stays open for the whole loop, and the UPDATE statements below are
            ' executed through the same _database object while it is still open.
            myReader = _database.ExecuteSql2(strSQL)
            ' With no matching rows the loop is skipped and the method still returns True.
            If myReader.HasRows Then
                While myReader.Read
                    ' 年度 is read as a Date and later concatenated into the Refer condition string
                    ' as NENDO.
                    Dim VTb1_年度 As Date = myReader("tb1_年度")
                    Dim VTb1_都道府県番号 As Decimal = myReader("tb1_都道府県番号")
                    Dim VTb1_保険者番号 As Decimal = myReader("tb1_保険者番号")

                    ' Inputs for the Y3xx group in 様式Y21. The same read-then-derive block repeats
                    ' for every group down to Y33xx; only the column numbers change.
                    Dim VTb1_Y207 As Decimal = myReader("tb1_Y207")
                    Dim VTb1_Y208 As Decimal = myReader("tb1_Y208")
                    Dim VTb1_Y210 As Decimal = myReader("tb1_Y210")
                    Dim VTb1_Y211 As Decimal = myReader("tb1_Y211")
                    Dim VTb1_Y307 As Decimal = myReader("tb1_Y307")
                    Dim VTb1_Y308 As Decimal = myReader("tb1_Y308")
                    Dim VTb1_Y310 As Decimal = myReader("tb1_Y310")
                    Dim VTb1_Y311 As Decimal = myReader("tb1_Y311")
                    ' The ratio is rounded to 4 decimal places with ROUND_OFF before any use. The
                    ' rounded value is both the multiplier here and the value written back to
                    ' 様式Y21 Y314.
                    Dim VTb31_Y314 As Decimal = _commonHelper.Round(CDec(myReader("tb3_Y314")), 4, enmRoundType.ROUND_OFF)
                    ' The code in tb3_Y304 selects the rule. For 1 or 3 the result is (Y307 −
                    ' Y310) × ratio, rounded down to a whole number: with Y307 = 1000, Y310 = 200
                    ' and ratio 0.1234, that is 800 × 0.1234 = 98.72, which becomes 98. For 2 or 4
                    ' it is the unscaled 800. Any other code gives 0.
                    Dim VTb3_Y304 As Decimal = If(myReader("tb3_Y304") = 1 Or myReader("tb3_Y304") = 3, _commonHelper.Round((VTb1_Y307 - VTb1_Y310) * VTb31_Y314, 0, enmRoundType.ROUND_DOWN), If(myReader("tb3_Y304") = 2 Or myReader("tb3_Y304") = 4, VTb1_Y307 - VTb1_Y310, 0))
                    ' Uses the same code switch as the value above but applies it to Y308 alone,
                    ' with no subtraction. With Y308 = 300 and ratio 0.1234 under code 1 or 3, it
                    ' gives 37.02, which becomes 37. Under code 2 or 4 it is 300.
                    Dim VTb3_Y305 As Decimal = If(myReader("tb3_Y304") = 1 Or myReader("tb3_Y304") = 3, _commonHelper.Round(VTb1_Y308 * VTb31_Y314, 0, enmRoundType.ROUND_DOWN), If(myReader("tb3_Y304") = 2 Or myReader("tb3_Y304") = 4, VTb1_Y308, 0))

                    ' The Y4xx group repeats the Y3xx pattern, using tb1 Y407/Y408/Y410/Y411 with
                    ' the 様式Y11 Y414 ratio and the Y404 code.
                    Dim VTb1_Y407 As Decimal = myReader("tb1_Y407")
                    Dim VTb1_Y408 As Decimal = myReader("tb1_Y408")
                    Dim VTb1_Y410 As Decimal = myReader("tb1_Y410")
                    Dim VTb1_Y411 As Decimal = myReader("tb1_Y411")
                    Dim VTb3_Y414 As Decimal = _commonHelper.Round(CDec(myReader("tb3_Y414")), 4, enmRoundType.ROUND_OFF)
                    ' For codes outside 1–4 both scaled values are 0. Those codes then add nothing
                    ' to the Y1616/Y1617 totals or to any of the per-code sums.
                    Dim VTb3_Y404 As Decimal = If(myReader("tb3_Y404") = 1 Or myReader("tb3_Y404") = 3, _commonHelper.Round((VTb1_Y407 - VTb1_Y410) * VTb3_Y414, 0, enmRoundType.ROUND_DOWN), If(myReader("tb3_Y404") = 2 Or myReader("tb3_Y404") = 4, VTb1_Y407 - VTb1_Y410, 0))
                    Dim VTb3_Y405 As Decimal = If(myReader("tb3_Y404") = 1 Or myReader("tb3_Y404") = 3, _commonHelper.Round(VTb1_Y408 * VTb3_Y414, 0, enmRoundType.ROUND_DOWN), If(myReader("tb3_Y404") = 2 Or myReader("tb3_Y404") = 4, VTb1_Y408, 0))

                    ' The Y5xx group works the same way. The VT51/VT53 prefixes are only local
                    ' names for the tb1 and tb3 sources.
                    Dim VT51_Y507 As Decimal = myReader("tb1_Y507")
                    Dim VT51_Y508 As Decimal = myReader("tb1_Y508")
                    Dim VT51_Y510 As Decimal = myReader("tb1_Y510")
                    Dim VT51_Y511 As Decimal = myReader("tb1_Y511")
                    Dim VT53_Y514 As Decimal = _commonHelper.Round(CDec(myReader("tb3_Y514")), 4, enmRoundType.ROUND_OFF)
                    Dim VTb3_Y504 As Decimal = If(myReader("tb3_Y504") = 1 Or myReader("tb3_Y504") = 3, _commonHelper.Round((VT51_Y507 - VT51_Y510) * VT53_Y514, 0, enmRoundType.ROUND_DOWN), If(myReader("tb3_Y504") = 2 Or myReader("tb3_Y504") = 4, VT51_Y507 - VT51_Y510, 0))
                    Dim VTb3_Y505 As Decimal = If(myReader("tb3_Y504") = 1 Or myReader("tb3_Y504") = 3, _commonHelper.Round(VT51_Y508 * VT53_Y514, 0, enmRoundType.ROUND_DOWN), If(myReader("tb3_Y504") = 2 Or myReader("tb3_Y504") = 4, VT51_Y508, 0))

                    ' The Y6xx group uses the same derivation, with its ratio from tb3_Y614 and
                    ' its code from tb3_Y604.
                    Dim VT61_Y607 As Decimal = myReader("tb1_Y607")
                    Dim VT61_Y608 As Decimal = myReader("tb1_Y608")
                    Dim VT61_Y610 As Decimal = myReader("tb1_Y610")
                    Dim VT61_Y611 As Decimal = myReader("tb1_Y611")
                    Dim VT63_Y614 As Decimal = _commonHelper.Round(CDec(myReader("tb3_Y614")), 4, enmRoundType.ROUND_OFF)
                    Dim VTb3_Y604 As Decimal = If(myReader("tb3_Y604") = 1 Or myReader("tb3_Y604") = 3, _commonHelper.Round((VT61_Y607 - VT61_Y610) * VT63_Y614, 0, enmRoundType.ROUND_DOWN), If(myReader("tb3_Y604") = 2 Or myReader("tb3_Y604") = 4, VT61_Y607 - VT61_Y610, 0))
                    Dim VTb3_Y605 As Decimal = If(myReader("tb3_Y604") = 1 Or myReader("tb3_Y604") = 3, _commonHelper.Round(VT61_Y608 * VT63_Y614, 0, enmRoundType.ROUND_DOWN), If(myReader("tb3_Y604") = 2 Or myReader("tb3_Y604") = 4, VT61_Y608, 0))

                    ' The Y7xx group uses the same derivation, with its ratio from tb3_Y714 and
                    ' its code from tb3_Y704.
                    Dim VT71_Y707 As Decimal = myReader("tb1_Y707")
                    Dim VT71_Y708 As Decimal = myReader("tb1_Y708")
                    Dim VT71_Y710 As Decimal = myReader("tb1_Y710")
                    Dim VT71_Y711 As Decimal = myReader("tb1_Y711")
                    Dim VT73_Y714 As Decimal = _commonHelper.Round(CDec(myReader("tb3_Y714")), 4, enmRoundType.ROUND_OFF)
                    Dim VTb3_Y704 As Decimal = If(myReader("tb3_Y704") = 1 Or myReader("tb3_Y704") = 3, _commonHelper.Round((VT71_Y707 - VT71_Y710) * VT73_Y714, 0, enmRoundType.ROUND_DOWN), If(myReader("tb3_Y704") = 2 Or myReader("tb3_Y704") = 4, VT71_Y707 - VT71_Y710, 0))
                    Dim VTb3_Y705 As Decimal = If(myReader("tb3_Y704") = 1 Or myReader("tb3_Y704") = 3, _commonHelper.Round(VT71_Y708 * VT73_Y714, 0, enmRoundType.ROUND_DOWN), If(myReader("tb3_Y704") = 2 Or myReader("tb3_Y704") = 4, VT71_Y708, 0))

                    ' The Y8xx group uses the same derivation, with its ratio from tb3_Y814 and
                    ' its code from tb3_Y804.
                    Dim VT81_Y807 As Decimal = myReader("tb1_Y807")
                    Dim VT81_Y808 As Decimal = myReader("tb1_Y808")
                    Dim VT81_Y810 As Decimal = myReader("tb1_Y810")
                    Dim VT81_Y811 As Decimal = myReader("tb1_Y811")
                    Dim VT83_Y814 As Decimal = _commonHelper.Round(CDec(myReader("tb3_Y814")), 4, enmRoundType.ROUND_OFF)
                    Dim VTb3_Y804 As Decimal = If(myReader("tb3_Y804") = 1 Or myReader("tb3_Y804") = 3, _commonHelper.Round((VT81_Y807 - VT81_Y810) * VT83_Y814, 0, enmRoundType.ROUND_DOWN), If(myReader("tb3_Y804") = 2 Or myReader("tb3_Y804") = 4, VT81_Y807 - VT81_Y810, 0))
                    Dim VTb3_Y805 As Decimal = If(myReader("tb3_Y804") = 1 Or myReader("tb3_Y804") = 3, _commonHelper.Round(VT81_Y808 * VT83_Y814, 0, enmRoundType.ROUND_DOWN), If(myReader("tb3_Y804") = 2 Or myReader("tb3_Y804") = 4, VT81_Y808, 0))

                    ' The Y9xx group uses the same derivation. It is the last group stored in
                    ' 様式Y21.
                    Dim VT91_Y907 As Decimal = myReader("tb1_Y907")
                    Dim VT91_Y908 As Decimal = myReader("tb1_Y908")
                    Dim VT91_Y910 As Decimal = myReader("tb1_Y910")
                    Dim VT91_Y911 As Decimal = myReader("tb1_Y911")
                    Dim VT93_Y914 As Decimal = _commonHelper.Round(CDec(myReader("tb3_Y914")), 4, enmRoundType.ROUND_OFF)
                    Dim VTb3_Y904 As Decimal = If(myReader("tb3_Y904") = 1 Or myReader("tb3_Y904") = 3, _commonHelper.Round((VT91_Y907 - VT91_Y910) * VT93_Y914, 0, enmRoundType.ROUND_DOWN), If(myReader("tb3_Y904") = 2 Or myReader("tb3_Y904") = 4, VT91_Y907 - VT91_Y910, 0))
                    Dim VTb3_Y905 As Decimal = If(myReader("tb3_Y904") = 1 Or myReader("tb3_Y904") = 3, _commonHelper.Round(VT91_Y908 * VT93_Y914, 0, enmRoundType.ROUND_DOWN), If(myReader("tb3_Y904") = 2 Or myReader("tb3_Y904") = 4, VT91_Y908, 0))

                    ' From here the groups come from 様式Y22, with ratio and code from 様式Y12. The
                    ' local names do not match the column numbers: V21207 holds tb2 Y1007, V21307
                    ' holds tb2 Y1107, and so on. Check the column alias, not the variable name,
                    ' when editing.
                    Dim V21207 As Decimal = myReader("tb2_Y1007")
                    Dim V21208 As Decimal = myReader("tb2_Y1008")
                    Dim V21210 As Decimal = myReader("tb2_Y1010")
                    Dim V21211 As Decimal = myReader("tb2_Y1011")
                    ' The ratio is rounded to 4 places exactly as in the 様式Y21 groups, and it is
                    ' written back to 様式Y22 Y1014.
                    Dim V41014 As Decimal = _commonHelper.Round(CDec(myReader("tb4_Y1014")), 4, enmRoundType.ROUND_OFF)
                    ' The code is tested as 1/3 versus 2/4 and the values are derived as in the
                    ' Y3xx case, but here they are stored into 様式Y22 Y1016 and Y1017.
                    Dim V41004 As Decimal = If(myReader("tb4_Y1004") = 1 Or myReader("tb4_Y1004") = 3, _commonHelper.Round((V21207 - V21210) * V41014, 0, enmRoundType.ROUND_DOWN), If(myReader("tb4_Y1004") = 2 Or myReader("tb4_Y1004") = 4, (V21207 - V21210), 0))
                    Dim V41005 As Decimal = If(myReader("tb4_Y1004") = 1 Or myReader("tb4_Y1004") = 3, _commonHelper.Round(V21208 * V41014, 0, enmRoundType.ROUND_DOWN), If(myReader("tb4_Y1004") = 2 Or myReader("tb4_Y1004") = 4, V21208, 0))

                    ' The Y11xx group reads tb2 Y1107/Y1108/Y1110/Y1111 into V213xx names and
                    ' applies the tb4 Y1114 ratio under the Y1104 code.
                    Dim V21307 As Decimal = myReader("tb2_Y1107")
                    Dim V21308 As Decimal = myReader("tb2_Y1108")
                    Dim V21310 As Decimal = myReader("tb2_Y1110")
                    Dim V21311 As Decimal = myReader("tb2_Y1111")
                    Dim V41114 As Decimal = _commonHelper.Round(CDec(myReader("tb4_Y1114")), 4, enmRoundType.ROUND_OFF)
                    Dim V41104 As Decimal = If(myReader("tb4_Y1104") = 1 Or myReader("tb4_Y1104") = 3, _commonHelper.Round((V21307 - V21310) * V41114, 0, enmRoundType.ROUND_DOWN), If(myReader("tb4_Y1104") = 2 Or myReader("tb4_Y1104") = 4, (V21307 - V21310), 0))
                    Dim V41105 As Decimal = If(myReader("tb4_Y1104") = 1 Or myReader("tb4_Y1104") = 3, _commonHelper.Round(V21308 * V41114, 0, enmRoundType.ROUND_DOWN), If(myReader("tb4_Y1104") = 2 Or myReader("tb4_Y1104") = 4, V21308, 0))

                    ' The Y12xx group reads tb2 Y1207–Y1211 into V214xx names and applies the
                    ' ratio and code from tb4 Y1214/Y1204.
                    Dim V21407 As Decimal = myReader("tb2_Y1207")
                    Dim V21408 As Decimal = myReader("tb2_Y1208")
                    Dim V21410 As Decimal = myReader("tb2_Y1210")
                    Dim V21411 As Decimal = myReader("tb2_Y1211")
                    Dim V41214 As Decimal = _commonHelper.Round(CDec(myReader("tb4_Y1214")), 4, enmRoundType.ROUND_OFF)
                    Dim V41204 As Decimal = If(myReader("tb4_Y1204") = 1 Or myReader("tb4_Y1204") = 3, _commonHelper.Round((V21407 - V21410) * V41214, 0, enmRoundType.ROUND_DOWN), If(myReader("tb4_Y1204") = 2 Or myReader("tb4_Y1204") = 4, (V21407 - V21410), 0))
                    Dim V41205 As Decimal = If(myReader("tb4_Y1204") = 1 Or myReader("tb4_Y1204") = 3, _commonHelper.Round(V21408 * V41214, 0, enmRoundType.ROUND_DOWN), If(myReader("tb4_Y1204") = 2 Or myReader("tb4_Y1204") = 4, V21408, 0))

                    ' The Y13xx group reads tb2 Y1307–Y1311 into V215xx names and applies the
                    ' ratio and code from tb4 Y1314/Y1304.
                    Dim V21507 As Decimal = myReader("tb2_Y1307")
                    Dim V21508 As Decimal = myReader("tb2_Y1308")
                    Dim V21510 As Decimal = myReader("tb2_Y1310")
                    Dim V21511 As Decimal = myReader("tb2_Y1311")
                    Dim V41314 As Decimal = _commonHelper.Round(CDec(myReader("tb4_Y1314")), 4, enmRoundType.ROUND_OFF)
                    Dim V41304 As Decimal = If(myReader("tb4_Y1304") = 1 Or myReader("tb4_Y1304") = 3, _commonHelper.Round((V21507 - V21510) * V41314, 0, enmRoundType.ROUND_DOWN), If(myReader("tb4_Y1304") = 2 Or myReader("tb4_Y1304") = 4, (V21507 - V21510), 0))
                    Dim V41305 As Decimal = If(myReader("tb4_Y1304") = 1 Or myReader("tb4_Y1304") = 3, _commonHelper.Round(V21508 * V41314, 0, enmRoundType.ROUND_DOWN), If(myReader("tb4_Y1304") = 2 Or myReader("tb4_Y1304") = 4, V21508, 0))

                    ' The Y14xx group reads tb2 Y1407–Y1411 into V216xx names and applies the
                    ' ratio and code from tb4 Y1414/Y1404.
                    Dim V21607 As Decimal = myReader("tb2_Y1407")
                    Dim V21608 As Decimal = myReader("tb2_Y1408")
                    Dim V21610 As Decimal = myReader("tb2_Y1410")
                    Dim V21611 As Decimal = myReader("tb2_Y1411")
                    Dim V41414 As Decimal = _commonHelper.Round(CDec(myReader("tb4_Y1414")), 4, enmRoundType.ROUND_OFF)
                    Dim V41404 As Decimal = If(myReader("tb4_Y1404") = 1 Or myReader("tb4_Y1404") = 3, _commonHelper.Round((V21607 - V21610) * V41414, 0, enmRoundType.ROUND_DOWN), If(myReader("tb4_Y1404") = 2 Or myReader("tb4_Y1404") = 4, (V21607 - V21610), 0))
                    Dim V41405 As Decimal = If(myReader("tb4_Y1404") = 1 Or myReader("tb4_Y1404") = 3, _commonHelper.Round(V21608 * V41414, 0, enmRoundType.ROUND_DOWN), If(myReader("tb4_Y1404") = 2 Or myReader("tb4_Y1404") = 4, V21608, 0))

                    ' The Y15xx group reads tb2 Y1507–Y1511 into V217xx names and applies the
                    ' ratio and code from tb4 Y1514/Y1504.
                    Dim V21707 As Decimal = myReader("tb2_Y1507")
                    Dim V21708 As Decimal = myReader("tb2_Y1508")
                    Dim V21710 As Decimal = myReader("tb2_Y1510")
                    Dim V21711 As Decimal = myReader("tb2_Y1511")
                    Dim V41514 As Decimal = _commonHelper.Round(CDec(myReader("tb4_Y1514")), 4, enmRoundType.ROUND_OFF)
                    Dim V41504 As Decimal = If(myReader("tb4_Y1504") = 1 Or myReader("tb4_Y1504") = 3, _commonHelper.Round((V21707 - V21710) * V41514, 0, enmRoundType.ROUND_DOWN), If(myReader("tb4_Y1504") = 2 Or myReader("tb4_Y1504") = 4, (V21707 - V21710), 0))
                    Dim V41505 As Decimal = If(myReader("tb4_Y1504") = 1 Or myReader("tb4_Y1504") = 3, _commonHelper.Round(V21708 * V41514, 0, enmRoundType.ROUND_DOWN), If(myReader("tb4_Y1504") = 2 Or myReader("tb4_Y1504") = 4, V21708, 0))

                    ' The Y32xx and Y33xx groups follow the same pattern. They are included in
                    ' every total below alongside Y3xx–Y15xx, giving fifteen groups in the sums.
                    Dim V23207 As Decimal = myReader("tb2_Y3207")
                    Dim V23208 As Decimal = myReader("tb2_Y3208")
                    Dim V23210 As Decimal = myReader("tb2_Y3210")
                    Dim V23211 As Decimal = myReader("tb2_Y3211")
                    Dim V43214 As Decimal = _commonHelper.Round(CDec(myReader("tb4_Y3214")), 4, enmRoundType.ROUND_OFF)
                    Dim V43204 As Decimal = If(myReader("tb4_Y3204") = 1 Or myReader("tb4_Y3204") = 3, _commonHelper.Round((V23207 - V23210) * V43214, 0, enmRoundType.ROUND_DOWN), If(myReader("tb4_Y3204") = 2 Or myReader("tb4_Y3204") = 4, (V23207 - V23210), 0))
                    Dim V43205 As Decimal = If(myReader("tb4_Y3204") = 1 Or myReader("tb4_Y3204") = 3, _commonHelper.Round(V23208 * V43214, 0, enmRoundType.ROUND_DOWN), If(myReader("tb4_Y3204") = 2 Or myReader("tb4_Y3204") = 4, V23208, 0))

                    Dim V23307 As Decimal = myReader("tb2_Y3307")
                    Dim V23308 As Decimal = myReader("tb2_Y3308")
                    Dim V23310 As Decimal = myReader("tb2_Y3310")
                    Dim V23311 As Decimal = myReader("tb2_Y3311")
                    Dim V43314 As Decimal = _commonHelper.Round(CDec(myReader("tb4_Y3314")), 4, enmRoundType.ROUND_OFF)
                    Dim V43304 As Decimal = If(myReader("tb4_Y3304") = 1 Or myReader("tb4_Y3304") = 3, _commonHelper.Round((V23307 - V23310) * V43314, 0, enmRoundType.ROUND_DOWN), If(myReader("tb4_Y3304") = 2 Or myReader("tb4_Y3304") = 4, (V23307 - V23310), 0))
                    Dim V43305 As Decimal = If(myReader("tb4_Y3304") = 1 Or myReader("tb4_Y3304") = 3, _commonHelper.Round(V23308 * V43314, 0, enmRoundType.ROUND_DOWN), If(myReader("tb4_Y3304") = 2 Or myReader("tb4_Y3304") = 4, V23308, 0))

                    ' The Y2xx group has no ratio. Its remainder is xx07 − xx08 − xx10 − xx11; for
                    ' example 1000 − 100 − 200 − 50 = 650. This value is stored in Y209 even
                    ' though the local variable is named Y297.
                    Dim Y297 As Decimal = VTb1_Y207 - VTb1_Y208 - VTb1_Y210 - VTb1_Y211
                    ' For the Y2xx group the two figures that other groups derive by ratio are
                    ' taken unscaled. Y216 is Y207 − Y210 and Y217 is Y208.
                    Dim Y216 As Decimal = VTb1_Y207 - VTb1_Y210
                    Dim Y217 As Decimal = VTb1_Y208
                    ' Each group's remainder has the same shape as Y209. It is written to that
                    ' group's xx09 column in the UPDATE statements.
                    Dim Y307 As Decimal = VTb1_Y307 - VTb1_Y308 - VTb1_Y310 - VTb1_Y311
                    Dim Y407 As Decimal = VTb1_Y407 - VTb1_Y408 - VTb1_Y410 - VTb1_Y411
                    Dim Y507 As Decimal = VT51_Y507 - VT51_Y508 - VT51_Y510 - VT51_Y511
                    Dim Y607 As Decimal = VT61_Y607 - VT61_Y608 - VT61_Y610 - VT61_Y611
                    Dim Y707 As Decimal = VT71_Y707 - VT71_Y708 - VT71_Y710 - VT71_Y711
                    Dim Y807 As Decimal = VT81_Y807 - VT81_Y808 - VT81_Y810 - VT81_Y811
                    Dim Y907 As Decimal = VT91_Y907 - VT91_Y908 - VT91_Y910 - VT91_Y911
                    Dim Y1007 As Decimal = V21207 - V21208 - V21210 - V21211
                    Dim Y1107 As Decimal = V21307 - V21308 - V21310 - V21311
                    Dim Y1207 As Decimal = V21407 - V21408 - V21410 - V21411
                    Dim Y1307 As Decimal = V21507 - V21508 - V21510 - V21511
                    Dim Y1407 As Decimal = V21607 - V21608 - V21610 - V21611
                    Dim Y1507 As Decimal = V21707 - V21708 - V21710 - V21711
                    Dim Y3207 As Decimal = V23207 - V23208 - V23210 - V23211
                    Dim Y3307 As Decimal = V23307 - V23308 - V23310 - V23311

                    ' Totals across the fifteen groups Y3xx–Y15xx, Y32xx and Y33xx. Each total
                    ' adds that group column (xx07, xx08, xx10, xx11) from every group. The Y2xx
                    ' group is left out here and added only in the Y21xx grand totals.
                    Dim Y1607 As Decimal = VTb1_Y307 + VTb1_Y407 + VT51_Y507 + VT61_Y607 + VT71_Y707 + VT81_Y807 + VT91_Y907 + V21207 + V21307 + V21407 + V21507 + V21607 + V21707 + V23207 + V23307
                    Dim Y1608 As Decimal = VTb1_Y308 + VTb1_Y408 + VT51_Y508 + VT61_Y608 + VT71_Y708 + VT81_Y808 + VT91_Y908 + V21208 + V21308 + V21408 + V21508 + V21608 + V21708 + V23208 + V23308
                    ' Because each remainder is xx07 − xx08 − xx10 − xx11, this sum always equals
                    ' Y1607 − Y1608 − Y1610 − Y1611.
                    Dim Y1609 As Decimal = Y307 + Y407 + Y507 + Y607 + Y707 + Y807 + Y907 + Y1007 + Y1107 + Y1207 + Y1307 + Y1407 + Y1507 + Y3207 + Y3307
                    Dim Y1610 As Decimal = VTb1_Y310 + VTb1_Y410 + VT51_Y510 + VT61_Y610 + VT71_Y710 + VT81_Y810 + VT91_Y910 + V21210 + V21310 + V21410 + V21510 + V21610 + V21710 + V23210 + V23310
                    Dim Y1611 As Decimal = VTb1_Y311 + VTb1_Y411 + VT51_Y511 + VT61_Y611 + VT71_Y711 + VT81_Y811 + VT91_Y911 + V21211 + V21311 + V21411 + V21511 + V21611 + V21711 + V23211 + V23311
                    ' Sums of the ratio-scaled values over the fifteen groups. Groups with a code
                    ' outside 1–4 contribute 0, since their scaled values are 0.
                    Dim Y1616 As Decimal = VTb3_Y304 + VTb3_Y404 + VTb3_Y504 + VTb3_Y604 + VTb3_Y704 + VTb3_Y804 + VTb3_Y904 + V41004 + V41104 + V41204 + V41304 + V41404 + V41504 + V43204 + V43304
                    Dim Y1617 As Decimal = VTb3_Y305 + VTb3_Y405 + VTb3_Y505 + VTb3_Y605 + VTb3_Y705 + VTb3_Y805 + VTb3_Y905 + V41005 + V41105 + V41205 + V41305 + V41405 + V41505 + V43205 + V43305

                    ' A NULL text column becomes an empty string, so the UPDATE writes '' rather
                    ' than NULL into the matching 様式Y21 or 様式Y22 column.
                    Dim VTb3_Y300 As String = If(IsDBNull(myReader("tb3_Y300")), "", myReader("tb3_Y300"))
                    Dim VTb3_Y400 As String = If(IsDBNull(myReader("tb3_Y400")), "", myReader("tb3_Y400"))
                    Dim VTb3_Y500 As String = If(IsDBNull(myReader("tb3_Y500")), "", myReader("tb3_Y500"))
                    Dim VTb3_Y600 As String = If(IsDBNull(myReader("tb3_Y600")), "", myReader("tb3_Y600"))
                    Dim VTb3_Y700 As String = If(IsDBNull(myReader("tb3_Y700")), "", myReader("tb3_Y700"))
                    Dim VTb3_Y800 As String = If(IsDBNull(myReader("tb3_Y800")), "", myReader("tb3_Y800"))
                    Dim VTb3_Y900 As String = If(IsDBNull(myReader("tb3_Y900")), "", myReader("tb3_Y900"))
                    Dim V41000 As String = If(IsDBNull(myReader("tb4_Y1000")), "", myReader("tb4_Y1000"))
                    Dim V41100 As String = If(IsDBNull(myReader("tb4_Y1100")), "", myReader("tb4_Y1100"))
                    Dim V41200 As String = If(IsDBNull(myReader("tb4_Y1200")), "", myReader("tb4_Y1200"))
                    Dim V41300 As String = If(IsDBNull(myReader("tb4_Y1300")), "", myReader("tb4_Y1300"))
                    Dim V41400 As String = If(IsDBNull(myReader("tb4_Y1400")), "", myReader("tb4_Y1400"))
                    Dim V41500 As String = If(IsDBNull(myReader("tb4_Y1500")), "", myReader("tb4_Y1500"))
                    Dim V43200 As String = If(IsDBNull(myReader("tb4_Y3200")), "", myReader("tb4_Y3200"))
                    Dim V43300 As String = If(IsDBNull(myReader("tb4_Y3300")), "", myReader("tb4_Y3300"))

                    ' Rewrites only derived columns of the 様式Y21 row. The xx07, xx08, xx10 and
                    ' xx11 inputs are left untouched, so running the method again on unchanged
                    ' data writes the same values.
                    strSQL = "UPDATE 様式Y21 SET "
                    strSQL &= " Y209 =  " & Y297
                    strSQL &= ",Y216 =  " & Y216
                    strSQL &= ",Y217 =  " & Y217
                    strSQL &= ",Y309 =  " & Y307
                    ' The 4-place rounded ratio is stored, not the raw 様式Y11 value, so 様式Y21 keeps
                    ' the exact multiplier used for Y316/Y317.
                    strSQL &= ",Y314 =  " & VTb31_Y314
                    strSQL &= ",Y316 =  " & VTb3_Y304
                    strSQL &= ",Y317 =  " & VTb3_Y305
                    strSQL &= ",Y409 =  " & Y407
                    strSQL &= ",Y414 =  " & VTb3_Y414
                    strSQL &= ",Y416 =  " & VTb3_Y404
                    strSQL &= ",Y417 =  " & VTb3_Y405
                    strSQL &= ",Y509 =  " & Y507
                    strSQL &= ",Y514 =  " & VT53_Y514
                    strSQL &= ",Y516 =  " & VTb3_Y504
                    strSQL &= ",Y517 =  " & VTb3_Y505
                    strSQL &= ",Y609 =  " & Y607
                    strSQL &= ",Y614 =  " & VT63_Y614
                    strSQL &= ",Y616 =  " & VTb3_Y604
                    strSQL &= ",Y617 =  " & VTb3_Y605
                    strSQL &= ",Y709 =  " & Y707
                    strSQL &= ",Y714 =  " & VT73_Y714
                    strSQL &= ",Y716 =  " & VTb3_Y704
                    strSQL &= ",Y717 =  " & VTb3_Y705
                    strSQL &= ",Y809 =  " & Y807
                    strSQL &= ",Y814 =  " & VT83_Y814
                    strSQL &= ",Y816 =  " & VTb3_Y804
                    strSQL &= ",Y817 =  " & VTb3_Y805
                    strSQL &= ",Y909 =  " & Y907
                    strSQL &= ",Y914 =  " & VT93_Y914
                    strSQL &= ",Y916 =  " & VTb3_Y904
                    strSQL &= ",Y917 =  " & VTb3_Y905
                    ' Text values are embedded as quoted literals, with each apostrophe doubled so
                    ' it stays inside the literal.
                    strSQL &= ",Y300 = '" & Replace(VTb3_Y300, "'", "''") & "'"
                    strSQL &= ",Y400 = '" & Replace(VTb3_Y400, "'", "''") & "'"
                    strSQL &= ",Y500 = '" & Replace(VTb3_Y500, "'", "''") & "'"
                    strSQL &= ",Y600 = '" & Replace(VTb3_Y600, "'", "''") & "'"
                    strSQL &= ",Y700 = '" & Replace(VTb3_Y700, "'", "''") & "'"
                    strSQL &= ",Y800 = '" & Replace(VTb3_Y800, "'", "''") & "'"
                    strSQL &= ",Y900 = '" & Replace(VTb3_Y900, "'", "''") & "'"
                    ' The target is the 様式Y21 row that produced this joined row, identified by the
                    ' tb1 PKSEQ alias.
                    strSQL += " where PKSEQ = " & myReader("tb1_PKSEQ") & ";"

                    ' Runs before the 様式Y22 update. If it throws, the 様式Y22 row for this insurer
                    ' is not updated.
                    _database.ExecuteSql(strSQL)

                    ' Rewrites the 様式Y22 groups' derived columns and all the cross-group totals on
                    ' the matching 様式Y22 row.
                    strSQL = "UPDATE 様式Y22 SET "
                    strSQL &= " Y1009 =  " & Y1007
                    strSQL &= ",Y1014 =  " & V41014
                    strSQL &= ",Y1016 =  " & V41004
                    strSQL &= ",Y1017 =  " & V41005
                    strSQL &= ",Y1109 =  " & Y1107
                    strSQL &= ",Y1114 =  " & V41114
                    strSQL &= ",Y1116 =  " & V41104
                    strSQL &= ",Y1117 =  " & V41105
                    strSQL &= ",Y1209 =  " & Y1207
                    strSQL &= ",Y1214 =  " & V41214
                    strSQL &= ",Y1216 =  " & V41204
                    strSQL &= ",Y1217 =  " & V41205
                    strSQL &= ",Y1309 =  " & Y1307
                    strSQL &= ",Y1314 =  " & V41314
                    strSQL &= ",Y1316 =  " & V41304
                    strSQL &= ",Y1317 =  " & V41305
                    strSQL &= ",Y1409 =  " & Y1407
                    strSQL &= ",Y1414 =  " & V41414
                    strSQL &= ",Y1416 =  " & V41404
                    strSQL &= ",Y1417 =  " & V41405
                    strSQL &= ",Y1509 =  " & Y1507
                    strSQL &= ",Y1514 =  " & V41514
                    strSQL &= ",Y1516 =  " & V41504
                    strSQL &= ",Y1517 =  " & V41505
                    strSQL &= ",Y3209 =  " & Y3207
                    strSQL &= ",Y3214 =  " & V43214
                    strSQL &= ",Y3216 =  " & V43204
                    strSQL &= ",Y3217 =  " & V43205
                    strSQL &= ",Y3309 =  " & Y3307
                    strSQL &= ",Y3314 =  " & V43314
                    strSQL &= ",Y3316 =  " & V43304
                    strSQL &= ",Y3317 =  " & V43305
                    ' These are the fifteen-group totals computed above: the Y16xx row of 様式Y22.
                    strSQL &= ",Y1607 =  " & Y1607
                    strSQL &= ",Y1608 =  " & Y1608
                    strSQL &= ",Y1609 =  " & Y1609
                    strSQL &= ",Y1610 =  " & Y1610
                    strSQL &= ",Y1611 =  " & Y1611
                    strSQL &= ",Y1616 =  " & Y1616
                    strSQL &= ",Y1617 =  " & Y1617
                    ' Y1716 adds the scaled xx04-based values of only those groups whose code is
                    ' 1; the next lines do the same for codes 2, 3 and 4. Every nonzero scaled
                    ' value belongs to exactly one code, so Y1716 + Y1816 + Y1916 + Y2016 always
                    ' equals Y1616. For example, codes 1 and 3 yielding 98 and 40 put 98 into
                    ' Y1716, 40 into Y1916, and 138 into Y1616.
                    strSQL &= ",Y1716 =  " & ((If(myReader("tb3_Y304") = 1, VTb3_Y304, 0)) + (If(myReader("tb3_Y404") = 1, VTb3_Y404, 0)) + (If(myReader("tb3_Y504") = 1, VTb3_Y504, 0)) + (If(myReader("tb3_Y604") = 1, VTb3_Y604, 0)) + (If(myReader("tb3_Y704") = 1, VTb3_Y704, 0)) + (If(myReader("tb3_Y804") = 1, VTb3_Y804, 0)) + (If(myReader("tb3_Y904") = 1, VTb3_Y904, 0)) + (If(myReader("tb4_Y1004") = 1, V41004, 0)) + (If(myReader("tb4_Y1104") = 1, V41104, 0)) + (If(myReader("tb4_Y1204") = 1, V41204, 0)) + (If(myReader("tb4_Y1304") = 1, V41304, 0)) + (If(myReader("tb4_Y1404") = 1, V41404, 0)) + (If(myReader("tb4_Y1504") = 1, V41504, 0)) + (If(myReader("tb4_Y3204") = 1, V43204, 0)) + (If(myReader("tb4_Y3304") = 1, V43304, 0)))
                    ' This is the same split as above, applied to the xx05-based values. Y1717 +
                    ' Y1817 + Y1917 + Y2017 equals Y1617.
                    strSQL &= ",Y1717 =  " & ((If(myReader("tb3_Y304") = 1, VTb3_Y305, 0)) + (If(myReader("tb3_Y404") = 1, VTb3_Y405, 0)) + (If(myReader("tb3_Y504") = 1, VTb3_Y505, 0)) + (If(myReader("tb3_Y604") = 1, VTb3_Y605, 0)) + (If(myReader("tb3_Y704") = 1, VTb3_Y705, 0)) + (If(myReader("tb3_Y804") = 1, VTb3_Y805, 0)) + (If(myReader("tb3_Y904") = 1, VTb3_Y905, 0)) + (If(myReader("tb4_Y1004") = 1, V41005, 0)) + (If(myReader("tb4_Y1104") = 1, V41105, 0)) + (If(myReader("tb4_Y1204") = 1, V41205, 0)) + (If(myReader("tb4_Y1304") = 1, V41305, 0)) + (If(myReader("tb4_Y1404") = 1, V41405, 0)) + (If(myReader("tb4_Y1504") = 1, V41505, 0)) + (If(myReader("tb4_Y3204") = 1, V43205, 0)) + (If(myReader("tb4_Y3304") = 1, V43305, 0)))
                    ' This is the code-2 share of the scaled values. Under code 2 these values are
                    ' unscaled differences, because the ratio is not applied.
                    strSQL &= ",Y1816 =  " & ((If(myReader("tb3_Y304") = 2, VTb3_Y304, 0)) + (If(myReader("tb3_Y404") = 2, VTb3_Y404, 0)) + (If(myReader("tb3_Y504") = 2, VTb3_Y504, 0)) + (If(myReader("tb3_Y604") = 2, VTb3_Y604, 0)) + (If(myReader("tb3_Y704") = 2, VTb3_Y704, 0)) + (If(myReader("tb3_Y804") = 2, VTb3_Y804, 0)) + (If(myReader("tb3_Y904") = 2, VTb3_Y904, 0)) + (If(myReader("tb4_Y1004") = 2, V41004, 0)) + (If(myReader("tb4_Y1104") = 2, V41104, 0)) + (If(myReader("tb4_Y1204") = 2, V41204, 0)) + (If(myReader("tb4_Y1304") = 2, V41304, 0)) + (If(myReader("tb4_Y1404") = 2, V41404, 0)) + (If(myReader("tb4_Y1504") = 2, V41504, 0)) + (If(myReader("tb4_Y3204") = 2, V43204, 0)) + (If(myReader("tb4_Y3304") = 2, V43304, 0)))
                    strSQL &= ",Y1817 =  " & ((If(myReader("tb3_Y304") = 2, VTb3_Y305, 0)) + (If(myReader("tb3_Y404") = 2, VTb3_Y405, 0)) + (If(myReader("tb3_Y504") = 2, VTb3_Y505, 0)) + (If(myReader("tb3_Y604") = 2, VTb3_Y605, 0)) + (If(myReader("tb3_Y704") = 2, VTb3_Y705, 0)) + (If(myReader("tb3_Y804") = 2, VTb3_Y805, 0)) + (If(myReader("tb3_Y904") = 2, VTb3_Y905, 0)) + (If(myReader("tb4_Y1004") = 2, V41005, 0)) + (If(myReader("tb4_Y1104") = 2, V41105, 0)) + (If(myReader("tb4_Y1204") = 2, V41205, 0)) + (If(myReader("tb4_Y1304") = 2, V41305, 0)) + (If(myReader("tb4_Y1404") = 2, V41405, 0)) + (If(myReader("tb4_Y1504") = 2, V41505, 0)) + (If(myReader("tb4_Y3204") = 2, V43205, 0)) + (If(myReader("tb4_Y3304") = 2, V43305, 0)))
                    ' This is the code-3 share. Code 3 is scaled by the ratio, just like code 1.
                    strSQL &= ",Y1916 =  " & ((If(myReader("tb3_Y304") = 3, VTb3_Y304, 0)) + (If(myReader("tb3_Y404") = 3, VTb3_Y404, 0)) + (If(myReader("tb3_Y504") = 3, VTb3_Y504, 0)) + (If(myReader("tb3_Y604") = 3, VTb3_Y604, 0)) + (If(myReader("tb3_Y704") = 3, VTb3_Y704, 0)) + (If(myReader("tb3_Y804") = 3, VTb3_Y804, 0)) + (If(myReader("tb3_Y904") = 3, VTb3_Y904, 0)) + (If(myReader("tb4_Y1004") = 3, V41004, 0)) + (If(myReader("tb4_Y1104") = 3, V41104, 0)) + (If(myReader("tb4_Y1204") = 3, V41204, 0)) + (If(myReader("tb4_Y1304") = 3, V41304, 0)) + (If(myReader("tb4_Y1404") = 3, V41404, 0)) + (If(myReader("tb4_Y1504") = 3, V41504, 0)) + (If(myReader("tb4_Y3204") = 3, V43204, 0)) + (If(myReader("tb4_Y3304") = 3, V43304, 0)))
                    strSQL &= ",Y1917 =  " & ((If(myReader("tb3_Y304") = 3, VTb3_Y305, 0)) + (If(myReader("tb3_Y404") = 3, VTb3_Y405, 0)) + (If(myReader("tb3_Y504") = 3, VTb3_Y505, 0)) + (If(myReader("tb3_Y604") = 3, VTb3_Y605, 0)) + (If(myReader("tb3_Y704") = 3, VTb3_Y705, 0)) + (If(myReader("tb3_Y804") = 3, VTb3_Y805, 0)) + (If(myReader("tb3_Y904") = 3, VTb3_Y905, 0)) + (If(myReader("tb4_Y1004") = 3, V41005, 0)) + (If(myReader("tb4_Y1104") = 3, V41105, 0)) + (If(myReader("tb4_Y1204") = 3, V41205, 0)) + (If(myReader("tb4_Y1304") = 3, V41305, 0)) + (If(myReader("tb4_Y1404") = 3, V41405, 0)) + (If(myReader("tb4_Y1504") = 3, V41505, 0)) + (If(myReader("tb4_Y3204") = 3, V43205, 0)) + (If(myReader("tb4_Y3304") = 3, V43305, 0)))
                    ' This is the code-4 share. Code 4 is unscaled, like code 2.
                    strSQL &= ",Y2016 =  " & ((If(myReader("tb3_Y304") = 4, VTb3_Y304, 0)) + (If(myReader("tb3_Y404") = 4, VTb3_Y404, 0)) + (If(myReader("tb3_Y504") = 4, VTb3_Y504, 0)) + (If(myReader("tb3_Y604") = 4, VTb3_Y604, 0)) + (If(myReader("tb3_Y704") = 4, VTb3_Y704, 0)) + (If(myReader("tb3_Y804") = 4, VTb3_Y804, 0)) + (If(myReader("tb3_Y904") = 4, VTb3_Y904, 0)) + (If(myReader("tb4_Y1004") = 4, V41004, 0)) + (If(myReader("tb4_Y1104") = 4, V41104, 0)) + (If(myReader("tb4_Y1204") = 4, V41204, 0)) + (If(myReader("tb4_Y1304") = 4, V41304, 0)) + (If(myReader("tb4_Y1404") = 4, V41404, 0)) + (If(myReader("tb4_Y1504") = 4, V41504, 0)) + (If(myReader("tb4_Y3204") = 4, V43204, 0)) + (If(myReader("tb4_Y3304") = 4, V43304, 0)))
                    strSQL &= ",Y2017 =  " & ((If(myReader("tb3_Y304") = 4, VTb3_Y305, 0)) + (If(myReader("tb3_Y404") = 4, VTb3_Y405, 0)) + (If(myReader("tb3_Y504") = 4, VTb3_Y505, 0)) + (If(myReader("tb3_Y604") = 4, VTb3_Y605, 0)) + (If(myReader("tb3_Y704") = 4, VTb3_Y705, 0)) + (If(myReader("tb3_Y804") = 4, VTb3_Y805, 0)) + (If(myReader("tb3_Y904") = 4, VTb3_Y905, 0)) + (If(myReader("tb4_Y1004") = 4, V41005, 0)) + (If(myReader("tb4_Y1104") = 4, V41105, 0)) + (If(myReader("tb4_Y1204") = 4, V41205, 0)) + (If(myReader("tb4_Y1304") = 4, V41305, 0)) + (If(myReader("tb4_Y1404") = 4, V41405, 0)) + (If(myReader("tb4_Y1504") = 4, V41505, 0)) + (If(myReader("tb4_Y3204") = 4, V43205, 0)) + (If(myReader("tb4_Y3304") = 4, V43305, 0)))
                    ' The grand totals add the Y2xx group of 様式Y21 to the fifteen-group totals.
                    ' For example, Y207 = 1000 and Y1607 = 5000 give Y2107 = 6000.
                    strSQL &= ",Y2107 =  " & (VTb1_Y207 + Y1607)
                    strSQL &= ",Y2108 =  " & (VTb1_Y208 + Y1608)
                    ' Combines the Y2xx remainder with the fifteen-group remainder total, so Y2109
                    ' equals Y2107 − Y2108 − Y2110 − Y2111.
                    strSQL &= ",Y2109 =  " & (Y297 + Y1609)
                    strSQL &= ",Y2110 =  " & (VTb1_Y210 + Y1610)
                    strSQL &= ",Y2111 =  " & (VTb1_Y211 + Y1611)
                    ' The Y2xx group adds its unscaled Y216/Y217 figures here, because it has no
                    ' ratio or code of its own.
                    strSQL &= ",Y2116 =  " & (Y216 + Y1616)
                    strSQL &= ",Y2117 =  " & (Y217 + Y1617)
                    ' The text values from 様式Y12 are copied into 様式Y22 with the same NULL-to-empty
                    ' and quote-doubling rules used for 様式Y21.
                    strSQL &= ",Y1000 = '" & Replace(V41000, "'", "''") & "'"
                    strSQL &= ",Y1100 = '" & Replace(V41100, "'", "''") & "'"
                    strSQL &= ",Y1200 = '" & Replace(V41200, "'", "''") & "'"
                    strSQL &= ",Y1300 = '" & Replace(V41300, "'", "''") & "'"
                    strSQL &= ",Y1400 = '" & Replace(V41400, "'", "''") & "'"
                    strSQL &= ",Y1500 = '" & Replace(V41500, "'", "''") & "'"
                    strSQL &= ",Y3200 = '" & Replace(V43200, "'", "''") & "'"
                    strSQL &= ",Y3300 = '" & Replace(V43300, "'", "''") & "'"
                    ' 省令8条 is overwritten with Refer's string result, called with 算定省令, 変更, a
                    ' condition on NENDO, TCD and HCD built from this row's tb1 keys, and an empty
                    ' fourth argument. The year is concatenated from a Date, so its text form
                    ' follows the Date-to-String conversion.
                    strSQL &= ",省令8条 =  '" & Replace(Refer("算定省令", "変更", "NENDO = '" & VTb1_年度 & "' And TCD = " & VTb1_都道府県番号 & " And HCD = " & VTb1_保険者番号, ""), "'", "''") & "'"
                    ' The target is the 様式Y22 row that joined to this 様式Y21 row, identified by the
                    ' tb2 PKSEQ alias.
                    strSQL += " where PKSEQ = " & myReader("tb2_PKSEQ") & ";"

                    ' After this the loop reads the next joined row. Each insurer's pair of
                    ' records is updated in one pass, and no later row depends on values written
                    ' here.
                    _database.ExecuteSql(strSQL)

                End While
            End If
            ' Reached after the loop ends normally, including the case where the query returned no
            ' rows.
            result = True
        Catch ex As Exception
            ' The method name is prefixed to the message and the original exception is kept as
            ' InnerException, so callers see where the failure arose and still get the underlying
            ' error details.
            Throw New Exception("変Y211更 " & ex.Message, ex)
        Finally
            ' Runs on both the success and the failure path, closing the reader that was kept open
            ' during the updates.
            If myReader IsNot Nothing Then myReader.Dispose()
        End Try
        ' Returned only on the success path, because every failure leaves by the rethrow above.
        Return result
    End Function

End Class
