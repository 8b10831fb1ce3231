Partial Public Class ClsKousinC

    '-----------------------------------------------------------------------------------
    '　処理概要   :  様式Y12更新処理
    '-----------------------------------------------------------------------------------  
    Public Function 変Y112更(ByVal gikbn1 As Integer) As Boolean

        ' Each selected 様式Y12 row is recalculated from its own columns, 様式Y11 for the same key,
        ' 様式Y1TBL01 and 算定省令, then written back to the same row. myReader starts as Nothing so the
        ' Finally block can tell whether a reader was opened.
        Dim myReader As Odbc.OdbcDataReader = Nothing
        ' sSql holds the select first and is then reused for each row's UPDATE.
        Dim sSql As String

        変Y112更 = False

        ' Each column is aliased with a tb1_ prefix and read back by that alias. Adding or
        ' renaming a column means changing both the select list and the reader lookup.
        sSql = "select "
        ' PKSEQ is read only at the end of each pass, where it becomes the WHERE of that row's
        ' UPDATE. It must therefore identify exactly one 様式Y12 row.
        sSql += " tb1.PKSEQ as tb1_PKSEQ"
        ' The year comes back as a Date into wkey1_1. It keys every 様式Y11 lookup, every 様式Y1TBL01
        ' lookup (as NENDO) and the 算定省令 lookup for the row.
        sSql += ",tb1.年度 as tb1_年度"
        ' Read into wkey1_2, this is compared with 都道府県番号 in 様式Y11 and with TCD in 算定省令.
        sSql += ",tb1.都道府県番号 as tb1_都道府県番号"
        ' Read into wkey1_3, this is compared with 保険者番号 in 様式Y11 and with HCD in 算定省令.
        sSql += ",tb1.保険者番号 as tb1_保険者番号"
        ' A single flag per row decides, for all eight categories at once, whether the stored xx14
        ' rates are kept or recomputed.
        sSql += ",tb1.入力フラグ as tb1_入力フラグ"

        ' Y1000 takes part in no calculation. It is only read and written back through wY1000.
        sSql += ",tb1.Y1000 as tb1_Y1000"
        ' Y1001 reaches the results only through 対象額_Y1001, which adds it to Y1601 when the Y1002
        ' code is 1 or 3.
        sSql += ",tb1.Y1001 as tb1_Y1001"
        ' Y1002 is the 一号 code. It picks the Y1003 label, is passed to CalcY112Remark1 and gates
        ' Y1001 in the Y1601 sum.
        sSql += ",tb1.Y1002 as tb1_Y1002"
        ' The UPDATE rewrites Y1003 from the Y1002 code on every run.
        sSql += ",tb1.Y1003 as tb1_Y1003"
        ' The UPDATE stores 一号備考１ here, the value CalcY112Remark1 returns for this row.
        sSql += ",tb1.Y1004 as tb1_Y1004"
        ' Y1005 is rewritten as the label that matches the 一号備考１ value stored in Y1004.
        sSql += ",tb1.Y1005 as tb1_Y1005"
        ' Y1006 goes through _commonHelper.Round with 1 and ROUND_OFF before it is used as the
        ' TBL01 key, so the table is searched with the rounded value.
        sSql += ",tb1.Y1006 as tb1_Y1006"
        ' Y1007 feeds four results: the Y1009 count, the Y1016 amount, the CalcY112Remark3 input
        ' behind Y1017 and the Y1607 total.
        sSql += ",tb1.Y1007 as tb1_Y1007"
        ' Y1008 is subtracted only in the Y1009 count and is added into Y1608. The amount does not
        ' use it.
        sSql += ",tb1.Y1008 as tb1_Y1008"
        ' Y1009 is overwritten with the 一号 target count recomputed in this pass.
        sSql += ",tb1.Y1009 as tb1_Y1009"
        ' Y1018 is passed last to CalcY112Remark3 and added into Y1618. It enters neither the
        ' count nor the amount.
        sSql += ",tb1.Y1018 as tb1_Y1018"

        ' Y1010 is subtracted in both the count and the amount, and is added into Y1610.
        sSql += ",tb1.Y1010 as tb1_Y1010"
        ' Y1011 is subtracted only in the count and is added into Y1611.
        sSql += ",tb1.Y1011 as tb1_Y1011"
        ' Y1012 is the fourth argument to CalcY112Remark3 and is part of Y1612.
        sSql += ",tb1.Y1012 as tb1_Y1012"
        ' Y1014 is both an input and an output. With 入力フラグ = 1 it is read and re-rounded.
        ' Otherwise the UPDATE replaces it with the looked-up rate, 1 or 0.
        sSql += ",tb1.Y1014 as tb1_Y1014"
        ' Y1016 receives 一号決定額. The same amount is added into Y1616 and into whichever of Y1716,
        ' Y1816, Y1916 or Y2016 matches 一号備考１.
        sSql += ",tb1.Y1016 as tb1_Y1016"
        ' Y1017 receives the rounded CalcY112Remark3 result. It is also added into Y1617 and into
        ' the Y1717–Y2017 bucket chosen by 一号備考１.
        sSql += ",tb1.Y1017 as tb1_Y1017"

        ' The Y11xx group repeats the Y10xx layout for the 二号 category. Its text column Y1100 is
        ' only carried through wY1100.
        sSql += ",tb1.Y1100 as tb1_Y1100"
        ' Y1101 counts toward Y1601 through 対象額_Y1101, and only when the Y1102 code is 1 or 3.
        sSql += ",tb1.Y1101 as tb1_Y1101"
        ' Y1102 is the 二号 code. It is passed to CalcY112Remark1 and decides the Y1103 label.
        sSql += ",tb1.Y1102 as tb1_Y1102"
        ' The UPDATE rewrites Y1103 from the Y1102 code.
        sSql += ",tb1.Y1103 as tb1_Y1103"
        ' Y1104 receives 二号備考１.
        sSql += ",tb1.Y1104 as tb1_Y1104"
        ' Y1105 is rewritten as the label of 二号備考１.
        sSql += ",tb1.Y1105 as tb1_Y1105"
        ' Y1106 is rounded to one place and becomes the TBL01 key for the 二号 rate lookup.
        sSql += ",tb1.Y1106 as tb1_Y1106"
        ' Y1107 is the 二号 base for the count, the amount, the CalcY112Remark3 input and the Y1607
        ' total.
        sSql += ",tb1.Y1107 as tb1_Y1107"
        ' Y1108 is subtracted in the 二号 count and added into Y1608.
        sSql += ",tb1.Y1108 as tb1_Y1108"
        ' Y1109 receives the 二号 target count.
        sSql += ",tb1.Y1109 as tb1_Y1109"
        ' Y1118 is passed last to the 二号 CalcY112Remark3 call and summed into Y1618.
        sSql += ",tb1.Y1118 as tb1_Y1118"

        ' Y1110 is subtracted in both the 二号 count and amount, and is summed into Y1610.
        sSql += ",tb1.Y1110 as tb1_Y1110"
        ' Y1111 is subtracted in the 二号 count only, and is summed into Y1611.
        sSql += ",tb1.Y1111 as tb1_Y1111"
        ' Y1112 is the fourth CalcY112Remark3 argument for 二号 and is summed into Y1612.
        sSql += ",tb1.Y1112 as tb1_Y1112"
        ' Y1114 is kept when 入力フラグ = 1. Otherwise it is replaced with the 二号 rate from 様式Y1TBL01,
        ' 1 or 0.
        sSql += ",tb1.Y1114 as tb1_Y1114"
        ' Y1116 receives 二号決定額, which also feeds Y1616 and one of the Y1716–Y2016 buckets.
        sSql += ",tb1.Y1116 as tb1_Y1116"
        ' Y1117 receives the rounded 二号 CalcY112Remark3 result, which also feeds Y1617 and one of
        ' the Y1717–Y2017 buckets.
        sSql += ",tb1.Y1117 as tb1_Y1117"

        ' The Y12xx group holds the 三号 category, with the same column roles as Y10xx. Y1200 is
        ' only carried through.
        sSql += ",tb1.Y1200 as tb1_Y1200"
        ' Y1201 counts toward Y1601 only when the Y1202 code is 1 or 3.
        sSql += ",tb1.Y1201 as tb1_Y1201"
        ' Y1202 is the 三号 code for CalcY112Remark1 and for the Y1203 label.
        sSql += ",tb1.Y1202 as tb1_Y1202"
        sSql += ",tb1.Y1203 as tb1_Y1203"
        sSql += ",tb1.Y1204 as tb1_Y1204"
        sSql += ",tb1.Y1205 as tb1_Y1205"
        ' Y1206 is rounded and used only as the 三号 TBL01 key. It is never added into a total.
        sSql += ",tb1.Y1206 as tb1_Y1206"
        ' Y1207 is the 三号 base that sits under the count, the amount, CalcY112Remark3 and Y1607.
        sSql += ",tb1.Y1207 as tb1_Y1207"
        sSql += ",tb1.Y1208 as tb1_Y1208"
        sSql += ",tb1.Y1209 as tb1_Y1209"
        sSql += ",tb1.Y1218 as tb1_Y1218"

        sSql += ",tb1.Y1210 as tb1_Y1210"
        sSql += ",tb1.Y1211 as tb1_Y1211"
        sSql += ",tb1.Y1212 as tb1_Y1212"
        ' Y1214 is read back only when 入力フラグ = 1. Otherwise the UPDATE overwrites it with the
        ' freshly chosen rate.
        sSql += ",tb1.Y1214 as tb1_Y1214"
        ' Y1216 receives 三号決定額.
        sSql += ",tb1.Y1216 as tb1_Y1216"
        ' Y1217 receives the rounded 三号 CalcY112Remark3 result.
        sSql += ",tb1.Y1217 as tb1_Y1217"

        ' The Y13xx group holds the 四号 category in the same column positions. Y1300 is only
        ' carried through.
        sSql += ",tb1.Y1300 as tb1_Y1300"
        sSql += ",tb1.Y1301 as tb1_Y1301"
        ' Y1302 is the 四号 code.
        sSql += ",tb1.Y1302 as tb1_Y1302"
        sSql += ",tb1.Y1303 as tb1_Y1303"
        sSql += ",tb1.Y1304 as tb1_Y1304"
        sSql += ",tb1.Y1305 as tb1_Y1305"
        ' Y1306 is rounded and used as the 四号 TBL01 key.
        sSql += ",tb1.Y1306 as tb1_Y1306"
        ' Y1307 is the 四号 base.
        sSql += ",tb1.Y1307 as tb1_Y1307"
        sSql += ",tb1.Y1308 as tb1_Y1308"
        sSql += ",tb1.Y1309 as tb1_Y1309"
        sSql += ",tb1.Y1318 as tb1_Y1318"

        sSql += ",tb1.Y1310 as tb1_Y1310"
        sSql += ",tb1.Y1311 as tb1_Y1311"
        sSql += ",tb1.Y1312 as tb1_Y1312"
        ' Y1314 is either kept or replaced, as with the other xx14 columns.
        sSql += ",tb1.Y1314 as tb1_Y1314"
        ' Y1316 receives 四号決定額.
        sSql += ",tb1.Y1316 as tb1_Y1316"
        ' Y1317 receives the rounded 四号 CalcY112Remark3 result.
        sSql += ",tb1.Y1317 as tb1_Y1317"

        ' The Y14xx group holds the 過半基準 category in the same positions. Y1400 is only carried
        ' through.
        sSql += ",tb1.Y1400 as tb1_Y1400"
        sSql += ",tb1.Y1401 as tb1_Y1401"
        ' Y1402 is the 過半基準 code.
        sSql += ",tb1.Y1402 as tb1_Y1402"
        sSql += ",tb1.Y1403 as tb1_Y1403"
        sSql += ",tb1.Y1404 as tb1_Y1404"
        sSql += ",tb1.Y1405 as tb1_Y1405"
        ' Y1406 is rounded and used as the 過半基準 TBL01 key.
        sSql += ",tb1.Y1406 as tb1_Y1406"
        ' Y1407 is the 過半基準 base.
        sSql += ",tb1.Y1407 as tb1_Y1407"
        sSql += ",tb1.Y1408 as tb1_Y1408"
        sSql += ",tb1.Y1409 as tb1_Y1409"
        sSql += ",tb1.Y1418 as tb1_Y1418"

        sSql += ",tb1.Y1410 as tb1_Y1410"
        sSql += ",tb1.Y1411 as tb1_Y1411"
        sSql += ",tb1.Y1412 as tb1_Y1412"
        ' Y1414 is kept under 入力フラグ = 1, otherwise recomputed.
        sSql += ",tb1.Y1414 as tb1_Y1414"
        ' Y1416 receives 過半基準決定額.
        sSql += ",tb1.Y1416 as tb1_Y1416"
        ' Y1417 receives the rounded 過半基準 CalcY112Remark3 result.
        sSql += ",tb1.Y1417 as tb1_Y1417"

        ' The Y15xx group holds the 特例 category in the same positions. Y1500 is only carried
        ' through.
        sSql += ",tb1.Y1500 as tb1_Y1500"
        sSql += ",tb1.Y1501 as tb1_Y1501"
        ' Y1502 is the 特例 code.
        sSql += ",tb1.Y1502 as tb1_Y1502"
        sSql += ",tb1.Y1503 as tb1_Y1503"
        sSql += ",tb1.Y1504 as tb1_Y1504"
        sSql += ",tb1.Y1505 as tb1_Y1505"
        ' Y1506 is rounded and used as the 特例 TBL01 key.
        sSql += ",tb1.Y1506 as tb1_Y1506"
        ' Y1507 is the 特例 base.
        sSql += ",tb1.Y1507 as tb1_Y1507"
        sSql += ",tb1.Y1508 as tb1_Y1508"
        sSql += ",tb1.Y1509 as tb1_Y1509"
        sSql += ",tb1.Y1518 as tb1_Y1518"

        sSql += ",tb1.Y1510 as tb1_Y1510"
        sSql += ",tb1.Y1511 as tb1_Y1511"
        sSql += ",tb1.Y1512 as tb1_Y1512"
        ' Y1514 is kept under 入力フラグ = 1, otherwise recomputed.
        sSql += ",tb1.Y1514 as tb1_Y1514"
        ' Y1516 receives 特例決定額.
        sSql += ",tb1.Y1516 as tb1_Y1516"
        ' Y1517 receives the rounded 特例 CalcY112Remark3 result.
        sSql += ",tb1.Y1517 as tb1_Y1517"

        ' The Y32xx group is a second 三号 set with its own code, key and stored rate, handled
        ' exactly like Y12xx. Y3200 is only carried through.
        sSql += ",tb1.Y3200 as tb1_Y3200"
        sSql += ",tb1.Y3201 as tb1_Y3201"
        ' Y3202 is the code for the second 三号 set.
        sSql += ",tb1.Y3202 as tb1_Y3202"
        sSql += ",tb1.Y3203 as tb1_Y3203"
        sSql += ",tb1.Y3204 as tb1_Y3204"
        sSql += ",tb1.Y3205 as tb1_Y3205"
        ' Y3206 is the TBL01 key for the second 三号 set after rounding.
        sSql += ",tb1.Y3206 as tb1_Y3206"
        ' Y3207 is the base of the second 三号 set.
        sSql += ",tb1.Y3207 as tb1_Y3207"
        sSql += ",tb1.Y3208 as tb1_Y3208"
        sSql += ",tb1.Y3209 as tb1_Y3209"
        sSql += ",tb1.Y3218 as tb1_Y3218"

        sSql += ",tb1.Y3210 as tb1_Y3210"
        sSql += ",tb1.Y3211 as tb1_Y3211"
        sSql += ",tb1.Y3212 as tb1_Y3212"
        ' Y3214 is kept under 入力フラグ = 1, otherwise recomputed.
        sSql += ",tb1.Y3214 as tb1_Y3214"
        ' Y3216 receives 三号決定額_２.
        sSql += ",tb1.Y3216 as tb1_Y3216"
        ' Y3217 receives the rounded CalcY112Remark3 result for the second 三号 set.
        sSql += ",tb1.Y3217 as tb1_Y3217"

        ' The Y33xx group is a second 四号 set in the same positions. Y3300 is only carried through.
        sSql += ",tb1.Y3300 as tb1_Y3300"
        sSql += ",tb1.Y3301 as tb1_Y3301"
        ' Y3302 is the code for the second 四号 set.
        sSql += ",tb1.Y3302 as tb1_Y3302"
        sSql += ",tb1.Y3303 as tb1_Y3303"
        sSql += ",tb1.Y3304 as tb1_Y3304"
        sSql += ",tb1.Y3305 as tb1_Y3305"
        ' Y3306 is the TBL01 key for the second 四号 set after rounding.
        sSql += ",tb1.Y3306 as tb1_Y3306"
        ' Y3307 is the base of the second 四号 set.
        sSql += ",tb1.Y3307 as tb1_Y3307"
        sSql += ",tb1.Y3308 as tb1_Y3308"
        sSql += ",tb1.Y3309 as tb1_Y3309"
        sSql += ",tb1.Y3318 as tb1_Y3318"

        sSql += ",tb1.Y3310 as tb1_Y3310"
        sSql += ",tb1.Y3311 as tb1_Y3311"
        sSql += ",tb1.Y3312 as tb1_Y3312"
        ' Y3314 is kept under 入力フラグ = 1, otherwise recomputed.
        sSql += ",tb1.Y3314 as tb1_Y3314"
        ' Y3316 receives 四号決定額_２.
        sSql += ",tb1.Y3316 as tb1_Y3316"
        ' Y3317 receives the rounded CalcY112Remark3 result for the second 四号 set.
        sSql += ",tb1.Y3317 as tb1_Y3317"

        ' Y1601 is recomputed on each run as the sum of fifteen 対象額 values. Seven come from 様式Y11
        ' and eight from this row.
        sSql += ",tb1.Y1601 as tb1_Y1601"
        ' Y1607 becomes the 様式Y11 sum of Y307 through Y907 plus this row's eight xx07 columns.
        sSql += ",tb1.Y1607 as tb1_Y1607"
        ' Y1608 is built the same way from Y308 through Y908 and the eight xx08 columns.
        sSql += ",tb1.Y1608 as tb1_Y1608"
        ' Y1609 is built from the target counts computed in this pass, not from the xx09 values
        ' the row held before.
        sSql += ",tb1.Y1609 as tb1_Y1609"
        ' Y1618 is built from Y318 through Y918 and the eight xx18 duplicate counts.
        sSql += ",tb1.Y1618 as tb1_Y1618"

        ' Y1610 is built from Y310 through Y910 and the eight xx10 columns.
        sSql += ",tb1.Y1610 as tb1_Y1610"
        ' Y1611 is built from Y311 through Y911 and the eight xx11 columns.
        sSql += ",tb1.Y1611 as tb1_Y1611"
        ' Y1612 is built from Y312 through Y912 and the eight xx12 columns.
        sSql += ",tb1.Y1612 as tb1_Y1612"
        ' Y1616 adds the eight fresh 決定額 values to Y316 through Y916, whatever their codes are.
        sSql += ",tb1.Y1616 as tb1_Y1616"
        ' Y1617 adds the eight rounded CalcY112Remark3 results to Y317 through Y917, whatever
        ' their codes are.
        sSql += ",tb1.Y1617 as tb1_Y1617"

        ' Y1716 and Y1717 collect every amount whose code is 1: the seven 様式Y11 七号 pairs by their
        ' xx04 code, and the eight category amounts by 備考１. For example, 七号用額 = 1 with Y316 = 500
        ' and 一号備考１ = 1 with 一号決定額 = 56 gives Y1716 = 556 when nothing else has code 1.
        sSql += ",tb1.Y1716 as tb1_Y1716"
        sSql += ",tb1.Y1717 as tb1_Y1717"

        ' Y1816 and Y1817 take the amounts whose code is 2. An amount with code 2 lands here and
        ' in none of the other three buckets.
        sSql += ",tb1.Y1816 as tb1_Y1816"
        sSql += ",tb1.Y1817 as tb1_Y1817"

        ' Y1916 and Y1917 take the amounts whose code is 3.
        sSql += ",tb1.Y1916 as tb1_Y1916"
        sSql += ",tb1.Y1917 as tb1_Y1917"

        ' Y2016 and Y2017 take code 4. Each bucket test is an equality, so the four buckets add up
        ' to the Y1616 or Y1617 total only when all fifteen codes are 1, 2, 3 or 4. Any other code
        ' drops that amount from every bucket but keeps it in the total.
        sSql += ",tb1.Y2016 as tb1_Y2016"
        sSql += ",tb1.Y2017 as tb1_Y2017"

        ' Y2107 becomes 様式Y11 Y207 plus the freshly computed Ret_Y1607. For example, 30 + 120
        ' stores 150.
        sSql += ",tb1.Y2107 as tb1_Y2107"
        ' Y2108 is 様式Y11 Y208 plus Ret_Y1608.
        sSql += ",tb1.Y2108 as tb1_Y2108"
        ' Y2109 is 様式Y11 Y209 plus Ret_Y1609, so it also reflects this pass's recomputed counts.
        sSql += ",tb1.Y2109 as tb1_Y2109"
        ' Y2118 is 様式Y11 Y218 plus Ret_Y1618.
        sSql += ",tb1.Y2118 as tb1_Y2118"

        ' Y2110 is 様式Y11 Y210 plus Ret_Y1610.
        sSql += ",tb1.Y2110 as tb1_Y2110"
        ' Y2111 is 様式Y11 Y211 plus Ret_Y1611.
        sSql += ",tb1.Y2111 as tb1_Y2111"
        ' Y2112 is 様式Y11 Y212 plus Ret_Y1612.
        sSql += ",tb1.Y2112 as tb1_Y2112"
        ' Y2116 is 様式Y11 Y216 plus Ret_Y1616.
        sSql += ",tb1.Y2116 as tb1_Y2116"
        ' Y2117 is 様式Y11 Y217 plus Ret_Y1617.
        sSql += ",tb1.Y2117 as tb1_Y2117"

        ' 省令8条 is overwritten with 算定省令.変更, read through Refer rather than Refer2, for the same
        ' year, prefecture and insurer.
        sSql += ",tb1.省令8条 as tb1_省令8条"

        ' The correlated 保険者マスタ subquery in the WHERE also uses the alias tb1, so renaming it
        ' means changing that condition too.
        sSql += " from 様式Y12 as tb1"
        ' gikbn1 = 0 limits the update to the row of InsurerNumber. gikbn1 = 1 takes every insurer
        ' whose 保険者マスタ.SEL is 1. Any other value matches no row, so the function returns True
        ' without changing anything. Only DIV = 1 rows are touched. The SEL subquery is compared
        ' as a single value, so more than one 保険者マスタ row for a TCD/HCD pair makes the query fail.
        sSql += "  where tb1.年度 =  '" & Replace(CStr(FiscalYear), "'", "''") & "'  and  tb1.都道府県番号 =  " & PrefectureNumber.ToString _
            & "  and  (( " & gikbn1.ToString & " = 0  and  tb1.保険者番号 =  " & InsurerNumber.ToString & ")  or  ( " & gikbn1.ToString _
            & "= 1  and   (select SEL from 保険者マスタ where  TCD = tb1.都道府県番号  and  HCD = tb1.保険者番号)  = 1))  and  tb1.DIV = 1 "

        ' The Try covers the select, every lookup and every UPDATE. Any exception from these ends
        ' the whole run, not just the current row.
        Try

            ' The reader returned here stays open through the loop while each Refer2, Refer and
            ' ExecuteSql call below runs its own statement.
            myReader = _database.ExecuteSql2(sSql)

            ' When no row matches, nothing is updated and the function still returns True.
            If myReader.HasRows Then
                ' Each pass handles one selected row. Every local below is declared with an
                ' initializer, so each pass starts from this row's values and nothing carries over
                ' from the previous row.
                Do While myReader.Read() = True

                    ' 年度 is read as a Date and joined into every filter below. VB's default
                    ' Date-to-String conversion uses the current culture's date format, so the
                    ' filters only match if the database accepts that format.
                    Dim wkey1_1 As Date = myReader("tb1_年度")
                    ' Because this is a Decimal, the prefecture number is pasted into every filter
                    ' without quotes, as a numeric literal.
                    Dim wkey1_2 As Decimal = myReader("tb1_都道府県番号")
                    ' The insurer number is also pasted unquoted. It is the insurer part of the
                    ' key for 様式Y11 and, as HCD, for 算定省令.
                    Dim wkey1_3 As Decimal = myReader("tb1_保険者番号")
                    ' 入力フラグ = 1 makes every category below keep the rate already stored in its
                    ' xx14 column instead of recomputing it.
                    Dim 入力フラグ As Decimal = myReader("tb1_入力フラグ")

                    ' From here on, each column is converted straight to Decimal with no DBNull
                    ' check. A NULL throws and aborts the whole call through the Catch.
                    Dim 受診者数_現物 As Decimal = myReader("tb1_Y1001")
                    ' Y1002 is used as a code 1–4, not as a count. It feeds CalcY112Remark1,
                    ' 対象額_Y1001 and the Y1003 label. Each category's xx02 column plays the same
                    ' role.
                    Dim 受診者数_償還 As Decimal = myReader("tb1_Y1002")
                    ' The rounded 設定率 is the TBL01 key for the 一号 lookup in 様式Y1TBL01. Each
                    ' category's xx06 column is the key for its own lookup.
                    Dim 設定率 As Decimal = _commonHelper.Round(CDec(myReader("tb1_Y1006")), 1, enmRoundType.ROUND_OFF)

                    ' This one value appears in the count, the amount, CalcY112Remark3 and
                    ' Ret_Y1607, so a change to how Y1007 is read changes all four.
                    Dim 受診者数_現物計 As Decimal = myReader("tb1_Y1007")
                    ' This holds Y1008, the xx08 column that is subtracted from the count and
                    ' added into Ret_Y1608.
                    Dim 受診者数_現物_他機関分 As Decimal = myReader("tb1_Y1008")
                    ' This duplicate count from Y1018 goes to CalcY112Remark3 as the last argument
                    ' and into Ret_Y1618.
                    Dim 受診者数_現物_重複分 As Decimal = myReader("tb1_Y1018")
                    ' Y1010 is subtracted from Y1007 in both the count and the amount, passed
                    ' third to CalcY112Remark3 and summed into Ret_Y1610.
                    Dim 決定者数 As Decimal = myReader("tb1_Y1010")
                    ' Only the count subtracts Y1011. It is also summed into Ret_Y1611.
                    Dim 決定者数_他機関分 As Decimal = myReader("tb1_Y1011")
                    ' Y1012 is the fourth argument to CalcY112Remark3 and part of Ret_Y1612.
                    Dim 決定者数_重複分 As Decimal = myReader("tb1_Y1012")

                    ' Y1101 matters only through 対象額_Y1101. The 二号 count and amount use Y1107
                    ' instead.
                    Dim 受診者数_現物_過半基礎分 As Decimal = myReader("tb1_Y1101")
                    ' This holds Y1102, which serves as the 二号 code for CalcY112Remark1, the
                    ' 対象額_Y1101 gate and the Y1103 label.
                    Dim 受診者数_現物_過半基礎_他機関分 As Decimal = myReader("tb1_Y1102")
                    ' This is the key for the 二号 TBL01 lookup, rounded the same way as 設定率.
                    Dim 過半設定率 As Decimal = _commonHelper.Round(CDec(myReader("tb1_Y1106")), 1, enmRoundType.ROUND_OFF)

                    ' This holds Y1107, the 二号 base used by the count, the amount, CalcY112Remark3
                    ' and Ret_Y1607.
                    Dim 受診者数_現物_過半基礎分_計 As Decimal = myReader("tb1_Y1107")
                    ' This holds Y1108. It is subtracted in the 二号 count and added into Ret_Y1608.
                    Dim 受診者数_現物_過半基礎分_支払額 As Decimal = myReader("tb1_Y1108")
                    ' Y1118 is passed last to the 二号 CalcY112Remark3 call and added into
                    ' Ret_Y1618.
                    Dim 受診者数_現物_過半基礎_重複分 As Decimal = myReader("tb1_Y1118")

                    ' Y1110 is subtracted in both the 二号 count and amount.
                    Dim 決定者数_過半 As Decimal = myReader("tb1_Y1110")
                    ' Y1111 is subtracted in the 二号 count only.
                    Dim 決定者数_過半_他機関分 As Decimal = myReader("tb1_Y1111")
                    ' Y1112 is the fourth argument to the 二号 CalcY112Remark3 call.
                    Dim 決定者数_過半基礎_重複分 As Decimal = myReader("tb1_Y1112")

                    ' Y1201 counts only through 対象額_Y1201, toward Y1601.
                    Dim 受診者数_現物_産科分_総数 As Decimal = myReader("tb1_Y1201")
                    ' This holds Y1202, the 三号 code.
                    Dim 受診者数_現物_産科_他機関分 As Decimal = myReader("tb1_Y1202")
                    ' Y1206, after rounding, is used only as the 三号 TBL01 value.
                    Dim 産科_定額 As Decimal = _commonHelper.Round(CDec(myReader("tb1_Y1206")), 1, enmRoundType.ROUND_OFF)

                    ' Y1207 is the 三号 base.
                    Dim 受診者数_現物_産科分_計 As Decimal = myReader("tb1_Y1207")
                    ' Y1208 is subtracted in the 三号 count and summed into Ret_Y1608.
                    Dim 受診者数_現物_産科分_支払額 As Decimal = myReader("tb1_Y1208")
                    ' Y1218 goes to CalcY112Remark3 and Ret_Y1618.
                    Dim 受診者数_現物_産科_重複分 As Decimal = myReader("tb1_Y1218")

                    ' Y1210 is subtracted in both the 三号 count and amount.
                    Dim 決定者数_産科 As Decimal = myReader("tb1_Y1210")
                    ' Y1211 is subtracted in the 三号 count only.
                    Dim 決定者数_産科_他機関分 As Decimal = myReader("tb1_Y1211")
                    ' Y1212 is the fourth argument to the 三号 CalcY112Remark3 call.
                    Dim 決定者数_産科_重複分 As Decimal = myReader("tb1_Y1212")

                    ' Y1301 counts only through 対象額_Y1301.
                    Dim 受診者数_現物_基準総数 As Decimal = myReader("tb1_Y1301")
                    ' This holds Y1302, the 四号 code.
                    Dim 受診者数_現物_基準_他機関分 As Decimal = myReader("tb1_Y1302")
                    ' Y1306, after rounding, is the 四号 TBL01 value.
                    Dim 基準額_定額 As Decimal = _commonHelper.Round(CDec(myReader("tb1_Y1306")), 1, enmRoundType.ROUND_OFF)

                    ' Y1307 is the 四号 base.
                    Dim 受診者数_現物_基準_計 As Decimal = myReader("tb1_Y1307")
                    ' Y1308 is subtracted in the 四号 count and summed into Ret_Y1608.
                    Dim 受診者数_現物_基準_支払額 As Decimal = myReader("tb1_Y1308")
                    ' Y1318 goes to CalcY112Remark3 and Ret_Y1618.
                    Dim 受診者数_現物_基準_重複分 As Decimal = myReader("tb1_Y1318")

                    ' Y1310 is subtracted in both the 四号 count and amount.
                    Dim 決定者数_基準 As Decimal = myReader("tb1_Y1310")
                    Dim 決定者数_基準_他機関分 As Decimal = myReader("tb1_Y1311")
                    ' Y1312 is the fourth argument to the 四号 CalcY112Remark3 call.
                    Dim 決定者数_基準_重複分 As Decimal = myReader("tb1_Y1312")

                    ' Y1401 counts only through 対象額_Y1401.
                    Dim 受診者数_現物_過半基準総数 As Decimal = myReader("tb1_Y1401")
                    ' This holds Y1402, the 過半基準 code.
                    Dim 受診者数_現物_過半基準_他機関分 As Decimal = myReader("tb1_Y1402")
                    ' Y1406, after rounding, is the 過半基準 TBL01 value.
                    Dim 過半基準額_定額 As Decimal = _commonHelper.Round(CDec(myReader("tb1_Y1406")), 1, enmRoundType.ROUND_OFF)

                    ' Y1407 is the 過半基準 base.
                    Dim 受診者数_現物_過半基準_計 As Decimal = myReader("tb1_Y1407")
                    Dim 受診者数_現物_過半基準_支払額 As Decimal = myReader("tb1_Y1408")
                    Dim 受診者数_現物_過半基準_重複分 As Decimal = myReader("tb1_Y1418")

                    ' Y1410 is subtracted in both the 過半基準 count and amount.
                    Dim 決定者数_過半基準 As Decimal = myReader("tb1_Y1410")
                    Dim 決定者数_過半基準_他機関分 As Decimal = myReader("tb1_Y1411")
                    Dim 決定者数_過半基準_重複分 As Decimal = myReader("tb1_Y1412")

                    ' Y1501 counts only through 対象額_Y1501.
                    Dim 受診者数_現物_特例総数 As Decimal = myReader("tb1_Y1501")
                    ' This holds Y1502, the 特例 code.
                    Dim 受診者数_現物_特例_他機関分 As Decimal = myReader("tb1_Y1502")
                    ' Y1506, after rounding, is the 特例 TBL01 value.
                    Dim 特例額_定額 As Decimal = _commonHelper.Round(CDec(myReader("tb1_Y1506")), 1, enmRoundType.ROUND_OFF)

                    ' Y1507 is the 特例 base.
                    Dim 受診者数_現物_特例_計 As Decimal = myReader("tb1_Y1507")
                    Dim 受診者数_現物_特例_支払額 As Decimal = myReader("tb1_Y1508")
                    Dim 受診者数_現物_特例_重複分 As Decimal = myReader("tb1_Y1518")

                    ' Y1510 is subtracted in both the 特例 count and amount.
                    Dim 決定者数_特例 As Decimal = myReader("tb1_Y1510")
                    Dim 決定者数_特例_他機関分 As Decimal = myReader("tb1_Y1511")
                    Dim 決定者数_特例_重複分 As Decimal = myReader("tb1_Y1512")

                    ' The second 三号 set reads Y3201 for 対象額_Y3201. Its names end in a full-width
                    ' ２.
                    Dim 受診者数_現物_産科分_総数_２ As Decimal = myReader("tb1_Y3201")
                    ' This holds Y3202, the code for the second 三号 set.
                    Dim 受診者数_現物_産科_他機関分_２ As Decimal = myReader("tb1_Y3202")
                    ' Y3206, after rounding, is the TBL01 value for the second 三号 set.
                    Dim 産科_定額_２ As Decimal = _commonHelper.Round(CDec(myReader("tb1_Y3206")), 1, enmRoundType.ROUND_OFF)

                    ' Y3207 is the base of the second 三号 set.
                    Dim 受診者数_現物_産科分_計_２ As Decimal = myReader("tb1_Y3207")
                    Dim 受診者数_現物_産科分_支払額_２ As Decimal = myReader("tb1_Y3208")
                    Dim 受診者数_現物_産科_重複分_２ As Decimal = myReader("tb1_Y3218")

                    ' Y3210 is subtracted in both the count and the amount of the second 三号 set.
                    Dim 決定者数_産科_２ As Decimal = myReader("tb1_Y3210")
                    Dim 決定者数_産科_他機関分_２ As Decimal = myReader("tb1_Y3211")
                    Dim 決定者数_産科_重複分_２ As Decimal = myReader("tb1_Y3212")

                    ' The Y33xx reads use a half-width _2 suffix, while the 四号…_２ results below
                    ' use a full-width one. They are different identifiers.
                    Dim 受診者数_現物_基準総数_2 As Decimal = myReader("tb1_Y3301")
                    ' This holds Y3302, the code for the second 四号 set.
                    Dim 受診者数_現物_基準_他機関分_2 As Decimal = myReader("tb1_Y3302")
                    ' Y3306, after rounding, is the TBL01 value for the second 四号 set.
                    Dim 基準額_定額_2 As Decimal = _commonHelper.Round(CDec(myReader("tb1_Y3306")), 1, enmRoundType.ROUND_OFF)

                    ' Y3307 is the base of the second 四号 set.
                    Dim 受診者数_現物_基準_計_2 As Decimal = myReader("tb1_Y3307")
                    Dim 受診者数_現物_基準_支払額_2 As Decimal = myReader("tb1_Y3308")
                    Dim 受診者数_現物_基準_重複分_2 As Decimal = myReader("tb1_Y3318")

                    ' Y3310 is subtracted in both the count and the amount of the second 四号 set.
                    Dim 決定者数_基準_2 As Decimal = myReader("tb1_Y3310")
                    Dim 決定者数_基準_他機関分_2 As Decimal = myReader("tb1_Y3311")
                    Dim 決定者数_基準_重複分_2 As Decimal = myReader("tb1_Y3312")

                    Refer2(
                           "様式Y11",
                           "Y101",
                           "年度 = '" & wkey1_1 & "'" _
                           & " And 都道府県番号 = " & wkey1_2 & " And 保険者番号 = " & wkey1_3 _
                           & " And DIV = 1",
                           "")

                    ' This value (Y102, rounded with 3, 0) is shared by all eight CalcY112Remark1
                    ' calls. The other argument is each category's own xx02 code.
                    Dim 団体設定の支給率等 As Decimal = _commonHelper.Round(Refer2(
                                        "様式Y11",
                                        "Y102",
                                        "年度 = '" & wkey1_1 & "'" _
                                        & " And 都道府県番号 = " & wkey1_2 & " And 保険者番号 = " & wkey1_3 _
                                        & " And DIV = 1",
                                        ""), 3, enmRoundType.ROUND_OFF)


                    ' Every 様式Y11 read uses the same key (year, prefecture, insurer, DIV = 1) and
                    ' runs as its own query, one per value.
                    Dim 被保険者数_当該年度4月 As Decimal = Refer2(
                                        "様式Y11",
                                        "Y301",
                                        "年度 = '" & wkey1_1 & "'" _
                                        & " And 都道府県番号 = " & wkey1_2 & " And 保険者番号 = " & wkey1_3 _
                                        & " And DIV = 1",
                                        "")

                    ' Y302 is tested only for 1 or 3 in 対象額_Y301, where it decides whether Y301
                    ' counts toward Y1601.
                    Dim 被保険者数_当該年度3月 As Decimal = Refer2(
                                        "様式Y11",
                                        "Y302",
                                        "年度 = '" & wkey1_1 & "'" _
                                        & " And 都道府県番号 = " & wkey1_2 & " And 保険者番号 = " & wkey1_3 _
                                        & " And DIV = 1",
                                        "")

                    ' Y401 is the value side of 対象額_Y401. Y402 below is its code.
                    Dim 前期高齢者加入率 As Decimal = Refer2(
                                        "様式Y11",
                                        "Y401",
                                        "年度 = '" & wkey1_1 & "'" _
                                        & " And 都道府県番号 = " & wkey1_2 & " And 保険者番号 = " & wkey1_3 _
                                        & " And DIV = 1",
                                        "")

                    ' Y402 is only compared with 1 and 3, choosing whether Y401 enters Y1601.
                    Dim 前期高齢者負担率 As Decimal = Refer2(
                                        "様式Y11",
                                        "Y402",
                                        "年度 = '" & wkey1_1 & "'" _
                                        & " And 都道府県番号 = " & wkey1_2 & " And 保険者番号 = " & wkey1_3 _
                                        & " And DIV = 1",
                                        "")

                    ' Y501 is counted in Y1601 when Y502 is 1 or 3.
                    Dim 給付費等見込額 As Decimal = Refer2(
                                        "様式Y11",
                                        "Y501",
                                        "年度 = '" & wkey1_1 & "'" _
                                        & " And 都道府県番号 = " & wkey1_2 & " And 保険者番号 = " & wkey1_3 _
                                        & " And DIV = 1",
                                        "")

                    ' Y502 serves as the code for Y501.
                    Dim 給付費等見込額_国確定 As Decimal = Refer2(
                                        "様式Y11",
                                        "Y502",
                                        "年度 = '" & wkey1_1 & "'" _
                                        & " And 都道府県番号 = " & wkey1_2 & " And 保険者番号 = " & wkey1_3 _
                                        & " And DIV = 1",
                                        "")

                    ' Y601 is gated by Y602 in the same way.
                    Dim 被保険者数_令和元年度4月保険者 As Decimal = Refer2(
                                        "様式Y11",
                                        "Y601",
                                        "年度 = '" & wkey1_1 & "'" _
                                        & " And 都道府県番号 = " & wkey1_2 & " And 保険者番号 = " & wkey1_3 _
                                        & " And DIV = 1",
                                        "")

                    ' Y602 serves as the code for Y601.
                    Dim 被保険者数_令和元年度3月保険者 As Decimal = Refer2(
                                        "様式Y11",
                                        "Y602",
                                        "年度 = '" & wkey1_1 & "'" _
                                        & " And 都道府県番号 = " & wkey1_2 & " And 保険者番号 = " & wkey1_3 _
                                        & " And DIV = 1",
                                        "")

                    ' Y701 is gated by Y702.
                    Dim 当初_医療給付費等見込額_国調整後 As Decimal = Refer2(
                                        "様式Y11",
                                        "Y701",
                                        "年度 = '" & wkey1_1 & "'" _
                                        & " And 都道府県番号 = " & wkey1_2 & " And 保険者番号 = " & wkey1_3 _
                                        & " And DIV = 1",
                                        "")

                    ' Y702 serves as the code for Y701.
                    Dim 当初_医療給付費等見込額_国調整前 As Decimal = Refer2(
                                        "様式Y11",
                                        "Y702",
                                        "年度 = '" & wkey1_1 & "'" _
                                        & " And 都道府県番号 = " & wkey1_2 & " And 保険者番号 = " & wkey1_3 _
                                        & " And DIV = 1",
                                        "")

                    ' Y801 is gated by Y802.
                    Dim 平成29年度4月被保険者数_調整後 As Decimal = Refer2(
                                        "様式Y11",
                                        "Y801",
                                        "年度 = '" & wkey1_1 & "'" _
                                        & " And 都道府県番号 = " & wkey1_2 & " And 保険者番号 = " & wkey1_3 _
                                        & " And DIV = 1",
                                        "")

                    ' Y802 serves as the code for Y801.
                    Dim 平成29年度4月被保険者数_調整前 As Decimal = Refer2(
                                        "様式Y11",
                                        "Y802",
                                        "年度 = '" & wkey1_1 & "'" _
                                        & " And 都道府県番号 = " & wkey1_2 & " And 保険者番号 = " & wkey1_3 _
                                        & " And DIV = 1",
                                        "")

                    ' Y901 is gated by Y902.
                    Dim 全国平均_医療給付費等見込額_国調整後 As Decimal = Refer2(
                                        "様式Y11",
                                        "Y901",
                                        "年度 = '" & wkey1_1 & "'" _
                                        & " And 都道府県番号 = " & wkey1_2 & " And 保険者番号 = " & wkey1_3 _
                                        & " And DIV = 1",
                                        "")

                    ' Y902 is the code for Y901. With the six pairs above, it completes the seven
                    ' 様式Y11 terms of Y1601.
                    Dim 全国平均_医療給付費等見込額_国調整前 As Decimal = Refer2(
                                        "様式Y11",
                                        "Y902",
                                        "年度 = '" & wkey1_1 & "'" _
                                        & " And 都道府県番号 = " & wkey1_2 & " And 保険者番号 = " & wkey1_3 _
                                        & " And DIV = 1",
                                        "")

                    ' 七号用額 and the other 七号 values (Y304, Y404 … Y904) are used only as codes 1–4.
                    ' They choose the bucket for the paired xx16 and xx17 amounts in Y1716–Y2017
                    ' and are never added themselves.
                    Dim 七号用額 As Decimal = Refer2(
                                        "様式Y11",
                                        "Y304",
                                        "年度 = '" & wkey1_1 & "'" _
                                        & " And 都道府県番号 = " & wkey1_2 & " And 保険者番号 = " & wkey1_3 _
                                        & " And DIV = 1",
                                        "")


                    ' Y316 is counted in two places: in whichever Y1716–Y2016 bucket 七号用額 selects,
                    ' and inside Ret_Y1616, whose query sums Y316 through Y916 with no code test.
                    Dim 後期額_前期係数を掛ける As Decimal = Refer2(
                                        "様式Y11",
                                        "Y316",
                                        "年度 = '" & wkey1_1 & "'" _
                                        & " And 都道府県番号 = " & wkey1_2 & " And 保険者番号 = " & wkey1_3 _
                                        & " And DIV = 1",
                                        "")


                    ' Y317 pairs with 七号用額 for Y1717–Y2017 and is also part of the Ret_Y1617 sum.
                    Dim 前期額_前期係数を掛ける As Decimal = Refer2(
                                        "様式Y11",
                                        "Y317",
                                        "年度 = '" & wkey1_1 & "'" _
                                        & " And 都道府県番号 = " & wkey1_2 & " And 保険者番号 = " & wkey1_3 _
                                        & " And DIV = 1",
                                        "")

                    ' Y404 is the code for Y416 and Y417 and is compared with 1 through 4.
                    Dim 七号当初額 As Decimal = Refer2(
                                        "様式Y11",
                                        "Y404",
                                        "年度 = '" & wkey1_1 & "'" _
                                        & " And 都道府県番号 = " & wkey1_2 & " And 保険者番号 = " & wkey1_3 _
                                        & " And DIV = 1",
                                        "")

                    ' Y416 is placed in the Y1716–Y2016 bucket that 七号当初額 selects.
                    Dim 後期額_当初前期係数を掛ける As Decimal = Refer2(
                                        "様式Y11",
                                        "Y416",
                                        "年度 = '" & wkey1_1 & "'" _
                                        & " And 都道府県番号 = " & wkey1_2 & " And 保険者番号 = " & wkey1_3 _
                                        & " And DIV = 1",
                                        "")

                    ' Y417 uses the same code, on the Y1717–Y2017 side.
                    Dim 前期額_当初前期係数を掛ける As Decimal = Refer2(
                                        "様式Y11",
                                        "Y417",
                                        "年度 = '" & wkey1_1 & "'" _
                                        & " And 都道府県番号 = " & wkey1_2 & " And 保険者番号 = " & wkey1_3 _
                                        & " And DIV = 1",
                                        "")

                    ' Y504 selects the bucket for Y516 and Y517.
                    Dim 七号決定時精算額 As Decimal = Refer2(
                                        "様式Y11",
                                        "Y504",
                                        "年度 = '" & wkey1_1 & "'" _
                                        & " And 都道府県番号 = " & wkey1_2 & " And 保険者番号 = " & wkey1_3 _
                                        & " And DIV = 1",
                                        "")

                    ' Y516 goes into the Y1716–Y2016 side and into Ret_Y1616.
                    Dim 後期額_決定時前期係数を掛ける As Decimal = Refer2(
                                        "様式Y11",
                                        "Y516",
                                        "年度 = '" & wkey1_1 & "'" _
                                        & " And 都道府県番号 = " & wkey1_2 & " And 保険者番号 = " & wkey1_3 _
                                        & " And DIV = 1",
                                        "")

                    ' Y517 goes into the Y1717–Y2017 side and into Ret_Y1617.
                    Dim 前期額_決定時前期係数を掛ける As Decimal = Refer2(
                                        "様式Y11",
                                        "Y517",
                                        "年度 = '" & wkey1_1 & "'" _
                                        & " And 都道府県番号 = " & wkey1_2 & " And 保険者番号 = " & wkey1_3 _
                                        & " And DIV = 1",
                                        "")

                    ' Y604 selects the bucket for Y616 and Y617.
                    Dim 七号確定時交付額 As Decimal = Refer2(
                                        "様式Y11",
                                        "Y604",
                                        "年度 = '" & wkey1_1 & "'" _
                                        & " And 都道府県番号 = " & wkey1_2 & " And 保険者番号 = " & wkey1_3 _
                                        & " And DIV = 1",
                                        "")

                    ' Y616 is placed by Y604.
                    Dim 後期額_確定時前期係数を掛ける As Decimal = Refer2(
                                        "様式Y11",
                                        "Y616",
                                        "年度 = '" & wkey1_1 & "'" _
                                        & " And 都道府県番号 = " & wkey1_2 & " And 保険者番号 = " & wkey1_3 _
                                        & " And DIV = 1",
                                        "")

                    ' Y617 is placed by Y604.
                    Dim 前期額_確定時前期係数を掛ける As Decimal = Refer2(
                                        "様式Y11",
                                        "Y617",
                                        "年度 = '" & wkey1_1 & "'" _
                                        & " And 都道府県番号 = " & wkey1_2 & " And 保険者番号 = " & wkey1_3 _
                                        & " And DIV = 1",
                                        "")

                    ' Y704 selects the bucket for Y716 and Y717.
                    Dim 七号確定時精算額 As Decimal = Refer2(
                                        "様式Y11",
                                        "Y704",
                                        "年度 = '" & wkey1_1 & "'" _
                                        & " And 都道府県番号 = " & wkey1_2 & " And 保険者番号 = " & wkey1_3 _
                                        & " And DIV = 1",
                                        "")

                    ' Y716 is placed by Y704.
                    Dim 後期額_確定時精算前期係数を掛ける As Decimal = Refer2(
                                        "様式Y11",
                                        "Y716",
                                        "年度 = '" & wkey1_1 & "'" _
                                        & " And 都道府県番号 = " & wkey1_2 & " And 保険者番号 = " & wkey1_3 _
                                        & " And DIV = 1",
                                        "")

                    ' Y717 is placed by Y704.
                    Dim 前期額_確定時精算前期係数を掛ける As Decimal = Refer2(
                                        "様式Y11",
                                        "Y717",
                                        "年度 = '" & wkey1_1 & "'" _
                                        & " And 都道府県番号 = " & wkey1_2 & " And 保険者番号 = " & wkey1_3 _
                                        & " And DIV = 1",
                                        "")

                    ' Y804 selects the bucket for Y816 and Y817.
                    Dim 七号却下確定時交付額 As Decimal = Refer2(
                                        "様式Y11",
                                        "Y804",
                                        "年度 = '" & wkey1_1 & "'" _
                                        & " And 都道府県番号 = " & wkey1_2 & " And 保険者番号 = " & wkey1_3 _
                                        & " And DIV = 1",
                                        "")

                    ' Y816 is placed by Y804.
                    Dim 後期額_却下確定時前期係数を掛ける As Decimal = Refer2(
                                        "様式Y11",
                                        "Y816",
                                        "年度 = '" & wkey1_1 & "'" _
                                        & " And 都道府県番号 = " & wkey1_2 & " And 保険者番号 = " & wkey1_3 _
                                        & " And DIV = 1",
                                        "")

                    ' Y817 is placed by Y804.
                    Dim 前期額_却下確定時前期係数を掛ける As Decimal = Refer2(
                                        "様式Y11",
                                        "Y817",
                                        "年度 = '" & wkey1_1 & "'" _
                                        & " And 都道府県番号 = " & wkey1_2 & " And 保険者番号 = " & wkey1_3 _
                                        & " And DIV = 1",
                                        "")

                    ' Y904 selects the bucket for Y916 and Y917.
                    Dim 七号却下確定時精算額 As Decimal = Refer2(
                                        "様式Y11",
                                        "Y904",
                                        "年度 = '" & wkey1_1 & "'" _
                                        & " And 都道府県番号 = " & wkey1_2 & " And 保険者番号 = " & wkey1_3 _
                                        & " And DIV = 1",
                                        "")

                    ' Y916 is placed by Y904.
                    Dim 後期額_却下確定時精算前期係数を掛ける As Decimal = Refer2(
                                        "様式Y11",
                                        "Y916",
                                        "年度 = '" & wkey1_1 & "'" _
                                        & " And 都道府県番号 = " & wkey1_2 & " And 保険者番号 = " & wkey1_3 _
                                        & " And DIV = 1",
                                        "")

                    ' Y917 is placed by Y904. It is the last 様式Y11 value read before the 対象額
                    ' pairs.
                    Dim 前期額_却下確定時精算前期係数を掛ける As Decimal = Refer2(
                                        "様式Y11",
                                        "Y917",
                                        "年度 = '" & wkey1_1 & "'" _
                                        & " And 都道府県番号 = " & wkey1_2 & " And 保険者番号 = " & wkey1_3 _
                                        & " And DIV = 1",
                                        "")

                    ' Each 対象額 pairs a value with a code column. The value counts only when its
                    ' code is 1 or 3 and is 0 otherwise. For the 様式Y12 pairs these are the codes
                    ' labelled １号現物 and ２号現物 in xx03. For example, Y1002 = 3 with Y1001 = 40 gives
                    ' 40, while Y1002 = 2 gives 0. The fifteen values are summed into Y1601.
                    Dim 対象額_Y301 As Decimal = If(被保険者数_当該年度3月 = 1 Or 被保険者数_当該年度3月 = 3, 被保険者数_当該年度4月, 0)
                    ' For example, Y402 = 3 with Y401 = 0.25 adds 0.25 to Y1601, while Y402 = 4
                    ' adds nothing.
                    Dim 対象額_Y401 As Decimal = If(前期高齢者負担率 = 1 Or 前期高齢者負担率 = 3, 前期高齢者加入率, 0)
                    ' Y502 = 1 with Y501 = 900 adds 900.
                    Dim 対象額_Y501 As Decimal = If(給付費等見込額_国確定 = 1 Or 給付費等見込額_国確定 = 3, 給付費等見込額, 0)
                    Dim 対象額_Y601 As Decimal = If(被保険者数_令和元年度3月保険者 = 1 Or 被保険者数_令和元年度3月保険者 = 3, 被保険者数_令和元年度4月保険者, 0)
                    Dim 対象額_Y701 As Decimal = If(当初_医療給付費等見込額_国調整前 = 1 Or 当初_医療給付費等見込額_国調整前 = 3, 当初_医療給付費等見込額_国調整後, 0)
                    Dim 対象額_Y801 As Decimal = If(平成29年度4月被保険者数_調整前 = 1 Or 平成29年度4月被保険者数_調整前 = 3, 平成29年度4月被保険者数_調整後, 0)
                    Dim 対象額_Y901 As Decimal = If(全国平均_医療給付費等見込額_国調整前 = 1 Or 全国平均_医療給付費等見込額_国調整前 = 3, 全国平均_医療給付費等見込額_国調整後, 0)
                    Dim 対象額_Y1001 As Decimal = If(受診者数_償還 = 1 Or 受診者数_償還 = 3, 受診者数_現物, 0)
                    ' From here on the pairs come from this 様式Y12 row instead of 様式Y11. Y1102 = 1
                    ' with Y1101 = 12 adds 12.
                    Dim 対象額_Y1101 As Decimal = If(受診者数_現物_過半基礎_他機関分 = 1 Or 受診者数_現物_過半基礎_他機関分 = 3, 受診者数_現物_過半基礎分, 0)
                    Dim 対象額_Y1201 As Decimal = If(受診者数_現物_産科_他機関分 = 1 Or 受診者数_現物_産科_他機関分 = 3, 受診者数_現物_産科分_総数, 0)
                    Dim 対象額_Y1301 As Decimal = If(受診者数_現物_基準_他機関分 = 1 Or 受診者数_現物_基準_他機関分 = 3, 受診者数_現物_基準総数, 0)
                    Dim 対象額_Y1401 As Decimal = If(受診者数_現物_過半基準_他機関分 = 1 Or 受診者数_現物_過半基準_他機関分 = 3, 受診者数_現物_過半基準総数, 0)
                    Dim 対象額_Y1501 As Decimal = If(受診者数_現物_特例_他機関分 = 1 Or 受診者数_現物_特例_他機関分 = 3, 受診者数_現物_特例総数, 0)
                    ' The second 三号 set is gated by its own code, Y3202.
                    Dim 対象額_Y3201 As Decimal = If(受診者数_現物_産科_他機関分_２ = 1 Or 受診者数_現物_産科_他機関分_２ = 3, 受診者数_現物_産科分_総数_２, 0)
                    ' Y3301 is the fifteenth term, gated by Y3302.
                    Dim 対象額_Y3301 As Decimal = If(受診者数_現物_基準_他機関分_2 = 1 Or 受診者数_現物_基準_他機関分_2 = 3, 受診者数_現物_基準総数_2, 0)

                    '１号処理
                    Dim 一号備考１ As Decimal = CalcY112Remark1(団体設定の支給率等, 受診者数_償還)
                    ' When 入力フラグ is 1, the rate already stored in Y1014 is kept and only
                    ' re-rounded. Otherwise, code 1 or 3 looks up TBL02 in 様式Y1TBL01 for this year
                    ' with 設定率 as TBL01, code 2 or 4 gives a rate of 1, and any other code gives
                    ' 0. Y1014 is read only on the first path, where a NULL makes CDec throw.
                    Dim 一号決定時設定率 As Decimal = _commonHelper.Round(CDec(If(入力フラグ = 1,
                                                myReader("tb1_Y1014"),
                                                If(一号備考１ = 1 Or 一号備考１ = 3,
                                                Refer2(
                                                        "様式Y1TBL01",
                                                        "TBL02",
                                                        "TBL01 = " & 設定率 & " And NENDO = '" & wkey1_1 & "'",
                                                        ""),
                                                    If(一号備考１ = 2 Or 一号備考１ = 4, 1, 0)))), 4, enmRoundType.ROUND_OFF)
                    ' The target count is Y1007 − Y1008 − Y1010 − Y1011, for example 100 − 10 − 30
                    ' − 5 = 55. Every category uses the same column positions (xx07 − xx08 − xx10
                    ' − xx11), even where its variable names differ. No lower bound is applied, so
                    ' the stored count can be negative.
                    Dim 一号当初決定対象人数 As Decimal = 受診者数_現物計 - 受診者数_現物_他機関分 - 決定者数 - 決定者数_他機関分
                    ' For codes 1 and 3 the amount is (Y1007 − Y1010) × rate, rounded by
                    ' _commonHelper.Round with 0, 1. For example, (100 − 30) × 0.8 = 56. For codes
                    ' 2 and 4 it is the plain difference, 70, which matches the rate of 1 above.
                    ' Any other code gives 0. Only Y1010 is subtracted here, unlike the target
                    ' count above.
                    Dim 一号決定額 As Decimal = If(一号備考１ = 1 Or 一号備考１ = 3,
                                                    _commonHelper.Round((受診者数_現物計 - 決定者数) * 一号決定時設定率, 0, enmRoundType.ROUND_DOWN),
                                                    If(一号備考１ = 2 Or 一号備考１ = 4, 受診者数_現物計 - 決定者数, 0))
                    ' CalcY112Remark3 receives the amount computed just above, so 一号決定額 has to be
                    ' worked out before this line. The same order holds in every category.
                    Dim Y1017 As Decimal = _commonHelper.Round(CalcY112Remark3(一号備考１, 受診者数_現物計, 決定者数, 決定者数_重複分,
                                                    一号決定時設定率, 一号決定額, 受診者数_現物_重複分), 0, enmRoundType.ROUND_DOWN)

                    '２号処理
                    Dim 二号備考１ As Decimal = CalcY112Remark1(団体設定の支給率等, 受診者数_現物_過半基礎_他機関分)
                    ' These are the same steps as 一号 on the Y11xx columns: code Y1102, rate key
                    ' Y1106 and stored rate Y1114.
                    Dim 二号決定時設定率 As Decimal = _commonHelper.Round(CDec(If(入力フラグ = 1,
                                                myReader("tb1_Y1114"),
                                                If(二号備考１ = 1 Or 二号備考１ = 3,
                                                Refer2(
                                                        "様式Y1TBL01",
                                                        "TBL02",
                                                        "TBL01 = " & 過半設定率 & " And NENDO = '" & wkey1_1 & "'",
                                                        ""),
                                                    If(二号備考１ = 2 Or 二号備考１ = 4, 1, 0)))), 4, enmRoundType.ROUND_OFF)
                    ' The 二号 count is Y1107 − Y1108 − Y1110 − Y1111. For example, 80 − 5 − 20 − 3
                    ' = 52.
                    Dim 二号当初決定対象人数 As Decimal = 受診者数_現物_過半基礎分_計 - 受診者数_現物_過半基礎分_支払額 - 決定者数_過半 - 決定者数_過半_他機関分
                    ' With code 1 or 3, Y1107 = 80, Y1110 = 20 and a rate of 0.5, the amount is
                    ' (80 − 20) × 0.5 = 30. Code 2 or 4 gives 60, and any other code gives 0.
                    Dim 二号決定額 As Decimal = If(二号備考１ = 1 Or 二号備考１ = 3,
                                                    _commonHelper.Round((受診者数_現物_過半基礎分_計 - 決定者数_過半) * 二号決定時設定率, 0, enmRoundType.ROUND_DOWN),
                                                    If(二号備考１ = 2 Or 二号備考１ = 4, 受診者数_現物_過半基礎分_計 - 決定者数_過半, 0))
                    ' The arguments keep 一号's order: code, Y1107, Y1110, Y1112, rate, the amount
                    ' just computed, and Y1118.
                    Dim Y1117 As Decimal = _commonHelper.Round(CalcY112Remark3(二号備考１, 受診者数_現物_過半基礎分_計, 決定者数_過半, 決定者数_過半基礎_重複分,
                                                    二号決定時設定率, 二号決定額, 受診者数_現物_過半基礎_重複分), 0, enmRoundType.ROUND_DOWN)

                    '３号処理
                    Dim 三号備考１ As Decimal = CalcY112Remark1(団体設定の支給率等, 受診者数_現物_産科_他機関分)
                    ' These are the same steps on the Y12xx columns: code Y1202, rate key Y1206
                    ' and stored rate Y1214.
                    Dim 三号決定時設定率 As Decimal = _commonHelper.Round(CDec(If(入力フラグ = 1,
                                                myReader("tb1_Y1214"),
                                                If(三号備考１ = 1 Or 三号備考１ = 3,
                                                Refer2(
                                                        "様式Y1TBL01",
                                                        "TBL02",
                                                        "TBL01 = " & 産科_定額 & " And NENDO = '" & wkey1_1 & "'",
                                                        ""),
                                                    If(三号備考１ = 2 Or 三号備考１ = 4, 1, 0)))), 4, enmRoundType.ROUND_OFF)
                    ' The 三号 count is Y1207 − Y1208 − Y1210 − Y1211. For example, 60 − 4 − 10 − 2
                    ' = 44.
                    Dim 三号当初決定対象人数 As Decimal = 受診者数_現物_産科分_計 - 受診者数_現物_産科分_支払額 - 決定者数_産科 - 決定者数_産科_他機関分
                    ' With code 3, Y1207 = 60, Y1210 = 10 and a rate of 0.6, the amount is (60 −
                    ' 10) × 0.6 = 30. Code 2 or 4 gives 50.
                    Dim 三号決定額 As Decimal = If(三号備考１ = 1 Or 三号備考１ = 3,
                                                    _commonHelper.Round((受診者数_現物_産科分_計 - 決定者数_産科) * 三号決定時設定率, 0, enmRoundType.ROUND_DOWN),
                                                    If(三号備考１ = 2 Or 三号備考１ = 4, 受診者数_現物_産科分_計 - 決定者数_産科, 0))
                    ' The arguments are the code, Y1207, Y1210, Y1212, rate, 三号決定額 and Y1218.
                    Dim Y1217 As Decimal = _commonHelper.Round(CalcY112Remark3(三号備考１, 受診者数_現物_産科分_計, 決定者数_産科, 決定者数_産科_重複分,
                                                    三号決定時設定率, 三号決定額, 受診者数_現物_産科_重複分), 0, enmRoundType.ROUND_DOWN)

                    '４号処理
                    Dim 四号備考１ As Decimal = CalcY112Remark1(団体設定の支給率等, 受診者数_現物_基準_他機関分)
                    ' These are the same steps on the Y13xx columns: code Y1302, rate key Y1306
                    ' and stored rate Y1314.
                    Dim 四号決定時設定率 As Decimal = _commonHelper.Round(CDec(If(入力フラグ = 1,
                                                myReader("tb1_Y1314"),
                                                If(四号備考１ = 1 Or 四号備考１ = 3,
                                                Refer2(
                                                        "様式Y1TBL01",
                                                        "TBL02",
                                                        "TBL01 = " & 基準額_定額 & " And NENDO = '" & wkey1_1 & "'",
                                                        ""),
                                                    If(四号備考１ = 2 Or 四号備考１ = 4, 1, 0)))), 4, enmRoundType.ROUND_OFF)
                    ' The 四号 count is Y1307 − Y1308 − Y1310 − Y1311.
                    Dim 四号当初決定対象人数 As Decimal = 受診者数_現物_基準_計 - 受診者数_現物_基準_支払額 - 決定者数_基準 - 決定者数_基準_他機関分
                    ' Codes 2 and 4 give the plain Y1307 − Y1310 difference, matching the rate of
                    ' 1 chosen above.
                    Dim 四号決定額 As Decimal = If(四号備考１ = 1 Or 四号備考１ = 3,
                                                    _commonHelper.Round((受診者数_現物_基準_計 - 決定者数_基準) * 四号決定時設定率, 0, enmRoundType.ROUND_DOWN),
                                                    If(四号備考１ = 2 Or 四号備考１ = 4, 受診者数_現物_基準_計 - 決定者数_基準, 0))
                    ' The arguments are the code, Y1307, Y1310, Y1312, rate, 四号決定額 and Y1318.
                    Dim Y1317 As Decimal = _commonHelper.Round(CalcY112Remark3(四号備考１, 受診者数_現物_基準_計, 決定者数_基準, 決定者数_基準_重複分,
                                                    四号決定時設定率, 四号決定額, 受診者数_現物_基準_重複分), 0, enmRoundType.ROUND_DOWN)

                    '過半基準処理
                    Dim 過半基準備考１ As Decimal = CalcY112Remark1(団体設定の支給率等, 受診者数_現物_過半基準_他機関分)
                    ' These are the same steps on the Y14xx columns: code Y1402, rate key Y1406
                    ' and stored rate Y1414.
                    Dim 過半基準決定時設定率 As Decimal = _commonHelper.Round(CDec(If(入力フラグ = 1,
                                                myReader("tb1_Y1414"),
                                                If(過半基準備考１ = 1 Or 過半基準備考１ = 3,
                                                Refer2(
                                                        "様式Y1TBL01",
                                                        "TBL02",
                                                        "TBL01 = " & 過半基準額_定額 & " And NENDO = '" & wkey1_1 & "'",
                                                        ""),
                                                    If(過半基準備考１ = 2 Or 過半基準備考１ = 4, 1, 0)))), 4, enmRoundType.ROUND_OFF)
                    ' The 過半基準 count is Y1407 − Y1408 − Y1410 − Y1411.
                    Dim 過半基準当初決定対象人数 As Decimal = 受診者数_現物_過半基準_計 - 受診者数_現物_過半基準_支払額 - 決定者数_過半基準 - 決定者数_過半基準_他機関分
                    ' A code outside 1–4 makes both the rate and this amount 0.
                    Dim 過半基準決定額 As Decimal = If(過半基準備考１ = 1 Or 過半基準備考１ = 3,
                                                    _commonHelper.Round((受診者数_現物_過半基準_計 - 決定者数_過半基準) * 過半基準決定時設定率, 0, enmRoundType.ROUND_DOWN),
                                                    If(過半基準備考１ = 2 Or 過半基準備考１ = 4, 受診者数_現物_過半基準_計 - 決定者数_過半基準, 0))
                    ' The arguments are the code, Y1407, Y1410, Y1412, rate, 過半基準決定額 and Y1418.
                    Dim Y1417 As Decimal = _commonHelper.Round(CalcY112Remark3(過半基準備考１, 受診者数_現物_過半基準_計, 決定者数_過半基準, 決定者数_過半基準_重複分,
                                                    過半基準決定時設定率, 過半基準決定額, 受診者数_現物_過半基準_重複分), 0, enmRoundType.ROUND_DOWN)

                    '特例処理
                    Dim 特例備考１ As Decimal = CalcY112Remark1(団体設定の支給率等, 受診者数_現物_特例_他機関分)
                    ' These are the same steps on the Y15xx columns: code Y1502, rate key Y1506
                    ' and stored rate Y1514.
                    Dim 特例決定時設定率 As Decimal = _commonHelper.Round(CDec(If(入力フラグ = 1,
                                                myReader("tb1_Y1514"),
                                                If(特例備考１ = 1 Or 特例備考１ = 3,
                                                Refer2(
                                                        "様式Y1TBL01",
                                                        "TBL02",
                                                        "TBL01 = " & 特例額_定額 & " And NENDO = '" & wkey1_1 & "'",
                                                        ""),
                                                    If(特例備考１ = 2 Or 特例備考１ = 4, 1, 0)))), 4, enmRoundType.ROUND_OFF)
                    ' The 特例 count is Y1507 − Y1508 − Y1510 − Y1511.
                    Dim 特例当初決定対象人数 As Decimal = 受診者数_現物_特例_計 - 受診者数_現物_特例_支払額 - 決定者数_特例 - 決定者数_特例_他機関分
                    ' The 特例 amount follows the same three-way choice on 特例備考１.
                    Dim 特例決定額 As Decimal = If(特例備考１ = 1 Or 特例備考１ = 3,
                                                    _commonHelper.Round((受診者数_現物_特例_計 - 決定者数_特例) * 特例決定時設定率, 0, enmRoundType.ROUND_DOWN),
                                                    If(特例備考１ = 2 Or 特例備考１ = 4, 受診者数_現物_特例_計 - 決定者数_特例, 0))
                    ' The arguments are the code, Y1507, Y1510, Y1512, rate, 特例決定額 and Y1518.
                    Dim Y1517 As Decimal = _commonHelper.Round(CalcY112Remark3(特例備考１, 受診者数_現物_特例_計, 決定者数_特例, 決定者数_特例_重複分,
                                                    特例決定時設定率, 特例決定額, 受診者数_現物_特例_重複分), 0, enmRoundType.ROUND_DOWN)

                    '３号処理（２）
                    Dim 三号備考１_２ As Decimal = CalcY112Remark1(団体設定の支給率等, 受診者数_現物_産科_他機関分_２)
                    ' These are the same steps on the Y32xx columns: code Y3202, rate key Y3206
                    ' and stored rate Y3214.
                    Dim 三号決定時設定率_２ As Decimal = _commonHelper.Round(CDec(If(入力フラグ = 1,
                                                myReader("tb1_Y3214"),
                                                If(三号備考１_２ = 1 Or 三号備考１_２ = 3,
                                                Refer2(
                                                        "様式Y1TBL01",
                                                        "TBL02",
                                                        "TBL01 = " & 産科_定額_２ & " And NENDO = '" & wkey1_1 & "'",
                                                        ""),
                                                    If(三号備考１_２ = 2 Or 三号備考１_２ = 4, 1, 0)))), 4, enmRoundType.ROUND_OFF)
                    ' The count for the second 三号 set is Y3207 − Y3208 − Y3210 − Y3211.
                    Dim 三号当初決定対象人数_２ As Decimal = 受診者数_現物_産科分_計_２ - 受診者数_現物_産科分_支払額_２ - 決定者数_産科_２ - 決定者数_産科_他機関分_２
                    ' The amount for the second 三号 set uses Y3207 − Y3210 and the rate chosen from
                    ' Y3202's 備考１.
                    Dim 三号決定額_２ As Decimal = If(三号備考１_２ = 1 Or 三号備考１_２ = 3,
                                                    _commonHelper.Round((受診者数_現物_産科分_計_２ - 決定者数_産科_２) * 三号決定時設定率_２, 0, enmRoundType.ROUND_DOWN),
                                                    If(三号備考１_２ = 2 Or 三号備考１_２ = 4, 受診者数_現物_産科分_計_２ - 決定者数_産科_２, 0))
                    ' The arguments are the code, Y3207, Y3210, Y3212, rate, 三号決定額_２ and Y3218.
                    Dim Y3217 As Decimal = _commonHelper.Round(CalcY112Remark3(三号備考１_２, 受診者数_現物_産科分_計_２, 決定者数_産科_２, 決定者数_産科_重複分_２,
                                                    三号決定時設定率_２, 三号決定額_２, 受診者数_現物_産科_重複分_２), 0, enmRoundType.ROUND_DOWN)

                    '４号処理（２）
                    Dim 四号備考１_２ As Decimal = CalcY112Remark1(団体設定の支給率等, 受診者数_現物_基準_他機関分_2)
                    ' These are the same steps on the Y33xx columns: code Y3302, rate key Y3306
                    ' and stored rate Y3314.
                    Dim 四号決定時設定率_２ As Decimal = _commonHelper.Round(CDec(If(入力フラグ = 1,
                                                myReader("tb1_Y3314"),
                                                If(四号備考１_２ = 1 Or 四号備考１_２ = 3,
                                                Refer2(
                                                        "様式Y1TBL01",
                                                        "TBL02",
                                                        "TBL01 = " & 基準額_定額_2 & " And NENDO = '" & wkey1_1 & "'",
                                                        ""),
                                                    If(四号備考１_２ = 2 Or 四号備考１_２ = 4, 1, 0)))), 4, enmRoundType.ROUND_OFF)
                    ' The count for the second 四号 set is Y3307 − Y3308 − Y3310 − Y3311.
                    Dim 四号当初決定対象人数_２ As Decimal = 受診者数_現物_基準_計_2 - 受診者数_現物_基準_支払額_2 - 決定者数_基準_2 - 決定者数_基準_他機関分_2
                    ' The amount for the second 四号 set uses Y3307 − Y3310.
                    Dim 四号決定額_２ As Decimal = If(四号備考１_２ = 1 Or 四号備考１_２ = 3,
                                                    _commonHelper.Round((受診者数_現物_基準_計_2 - 決定者数_基準_2) * 四号決定時設定率_２, 0, enmRoundType.ROUND_DOWN),
                                                    If(四号備考１_２ = 2 Or 四号備考１_２ = 4, 受診者数_現物_基準_計_2 - 決定者数_基準_2, 0))
                    ' The arguments are the code, Y3307, Y3310, Y3312, rate, 四号決定額_２ and Y3318.
                    Dim Y3317 As Decimal = _commonHelper.Round(CalcY112Remark3(四号備考１_２, 受診者数_現物_基準_計_2, 決定者数_基準_2, 決定者数_基準_重複分_2,
                                                    四号決定時設定率_２, 四号決定額_２, 受診者数_現物_基準_重複分_2), 0, enmRoundType.ROUND_DOWN)

                    ' The 様式Y11 part is one query that sums Y307…Y907 for this key. The eight xx07
                    ' values of this row are then added. For example, 80 from 様式Y11 plus 40 from
                    ' here stores 120. 様式Y11 values are taken as stored at the time of this run,
                    ' so a later change there reaches Y16xx only when this runs again.
                    Dim Ret_Y1607 As Decimal = Refer2(
                                        "様式Y11",
                                        "Y307+Y407+Y507+Y607+Y707+Y807+Y907",
                                        "年度 = '" & wkey1_1 & "'" _
                                        & " And 都道府県番号 = " & wkey1_2 & " And 保険者番号 = " & wkey1_3 _
                                        & " And DIV = 1",
                                        "") _
                                        + 受診者数_現物計 + 受診者数_現物_過半基礎分_計 + 受診者数_現物_産科分_計 + 受診者数_現物_基準_計 _
                                        + 受診者数_現物_過半基準_計 + 受診者数_現物_特例_計 + 受診者数_現物_産科分_計_２ + 受診者数_現物_基準_計_2

                    ' For example, Y308 through Y908 summing to 10 in 様式Y11 plus eight xx08 values
                    ' summing to 6 gives 16. Y2108 later adds Y208 on top.
                    Dim Ret_Y1608 As Decimal = Refer2(
                                        "様式Y11",
                                        "Y308+Y408+Y508+Y608+Y708+Y808+Y908",
                                        "年度 = '" & wkey1_1 & "'" _
                                        & " And 都道府県番号 = " & wkey1_2 & " And 保険者番号 = " & wkey1_3 _
                                        & " And DIV = 1",
                                        "") _
                                        + 受診者数_現物_他機関分 + 受診者数_現物_過半基礎分_支払額 + 受診者数_現物_産科分_支払額 + 受診者数_現物_基準_支払額 _
                                        + 受診者数_現物_過半基準_支払額 + 受診者数_現物_特例_支払額 + 受診者数_現物_産科分_支払額_２ + 受診者数_現物_基準_支払額_2

                    ' Ret_Y1609, Ret_Y1616 and Ret_Y1617 add the counts and amounts computed in
                    ' this pass, not the values the row held before the update.
                    Dim Ret_Y1609 As Decimal = Refer2(
                                        "様式Y11",
                                        "Y309+Y409+Y509+Y609+Y709+Y809+Y909",
                                        "年度 = '" & wkey1_1 & "'" _
                                        & " And 都道府県番号 = " & wkey1_2 & " And 保険者番号 = " & wkey1_3 _
                                        & " And DIV = 1",
                                        "") _
                                        + 一号当初決定対象人数 + 二号当初決定対象人数 + 三号当初決定対象人数 + 四号当初決定対象人数 _
                                        + 過半基準当初決定対象人数 + 特例当初決定対象人数 + 三号当初決定対象人数_２ + 四号当初決定対象人数_２

                    ' The xx18 duplicate counts added here are the same values each category
                    ' passed to CalcY112Remark3.
                    Dim Ret_Y1618 As Decimal = Refer2(
                                        "様式Y11",
                                        "Y318+Y418+Y518+Y618+Y718+Y818+Y918",
                                        "年度 = '" & wkey1_1 & "'" _
                                        & " And 都道府県番号 = " & wkey1_2 & " And 保険者番号 = " & wkey1_3 _
                                        & " And DIV = 1",
                                        "") _
                                        + 受診者数_現物_重複分 + 受診者数_現物_過半基礎_重複分 + 受診者数_現物_産科_重複分 + 受診者数_現物_基準_重複分 _
                                        + 受診者数_現物_過半基準_重複分 + 受診者数_現物_特例_重複分 + 受診者数_現物_産科_重複分_２ + 受診者数_現物_基準_重複分_2

                    ' The eight xx10 values are added to Y310 through Y910.
                    Dim Ret_Y1610 As Decimal = Refer2(
                                        "様式Y11",
                                        "Y310+Y410+Y510+Y610+Y710+Y810+Y910",
                                        "年度 = '" & wkey1_1 & "'" _
                                        & " And 都道府県番号 = " & wkey1_2 & " And 保険者番号 = " & wkey1_3 _
                                        & " And DIV = 1",
                                        "") _
                                        + 決定者数 + 決定者数_過半 + 決定者数_産科 + 決定者数_基準 _
                                        + 決定者数_過半基準 + 決定者数_特例 + 決定者数_産科_２ + 決定者数_基準_2

                    ' The eight xx11 values are added to Y311 through Y911.
                    Dim Ret_Y1611 As Decimal = Refer2(
                                        "様式Y11",
                                        "Y311+Y411+Y511+Y611+Y711+Y811+Y911",
                                        "年度 = '" & wkey1_1 & "'" _
                                        & " And 都道府県番号 = " & wkey1_2 & " And 保険者番号 = " & wkey1_3 _
                                        & " And DIV = 1",
                                        "") _
                                        + 決定者数_他機関分 + 決定者数_過半_他機関分 + 決定者数_産科_他機関分 + 決定者数_基準_他機関分 _
                                        + 決定者数_過半基準_他機関分 + 決定者数_特例_他機関分 + 決定者数_産科_他機関分_２ + 決定者数_基準_他機関分_2

                    ' The eight xx12 values are added to Y312 through Y912.
                    Dim Ret_Y1612 As Decimal = Refer2(
                                        "様式Y11",
                                        "Y312+Y412+Y512+Y612+Y712+Y812+Y912",
                                        "年度 = '" & wkey1_1 & "'" _
                                        & " And 都道府県番号 = " & wkey1_2 & " And 保険者番号 = " & wkey1_3 _
                                        & " And DIV = 1",
                                        "") _
                                        + 決定者数_重複分 + 決定者数_過半基礎_重複分 + 決定者数_産科_重複分 + 決定者数_基準_重複分 _
                                        + 決定者数_過半基準_重複分 + 決定者数_特例_重複分 + 決定者数_産科_重複分_２ + 決定者数_基準_重複分_2

                    ' The eight 決定額 values are added whatever their 備考１ is, so an amount whose 備考１
                    ' is outside 1–4 still counts here even though it reaches no Y1716–Y2016
                    ' bucket.
                    Dim Ret_Y1616 As Decimal = Refer2(
                                        "様式Y11",
                                        "Y316+Y416+Y516+Y616+Y716+Y816+Y916",
                                        "年度 = '" & wkey1_1 & "'" _
                                        & " And 都道府県番号 = " & wkey1_2 & " And 保険者番号 = " & wkey1_3 _
                                        & " And DIV = 1",
                                        "") _
                                        + 一号決定額 + 二号決定額 + 三号決定額 + 四号決定額 _
                                        + 過半基準決定額 + 特例決定額 + 三号決定額_２ + 四号決定額_２

                    ' The eight rounded xx17 results are added here. Y2117 later adds 様式Y11 Y217.
                    Dim Ret_Y1617 As Decimal = Refer2(
                                        "様式Y11",
                                        "Y317+Y417+Y517+Y617+Y717+Y817+Y917",
                                        "年度 = '" & wkey1_1 & "'" _
                                        & " And 都道府県番号 = " & wkey1_2 & " And 保険者番号 = " & wkey1_3 _
                                        & " And DIV = 1",
                                        "") _
                                        + Y1017 + Y1117 + Y1217 + Y1317 _
                                        + Y1417 + Y1517 + Y3217 + Y3317

                    ' A NULL in these eight text columns becomes an empty string, and the UPDATE
                    ' writes it back. After this call those columns hold '' instead of NULL.
                    Dim wY1000 As String = CStr(If(IsDBNull(myReader("tb1_Y1000")), "", myReader("tb1_Y1000")))
                    ' Each of the other text columns is turned from NULL into '' in the same way
                    ' and written back to its own column.
                    Dim wY1100 As String = CStr(If(IsDBNull(myReader("tb1_Y1100")), "", myReader("tb1_Y1100")))
                    Dim wY1200 As String = CStr(If(IsDBNull(myReader("tb1_Y1200")), "", myReader("tb1_Y1200")))
                    Dim wY1300 As String = CStr(If(IsDBNull(myReader("tb1_Y1300")), "", myReader("tb1_Y1300")))
                    Dim wY1400 As String = CStr(If(IsDBNull(myReader("tb1_Y1400")), "", myReader("tb1_Y1400")))
                    Dim wY1500 As String = CStr(If(IsDBNull(myReader("tb1_Y1500")), "", myReader("tb1_Y1500")))
                    Dim wY3200 As String = CStr(If(IsDBNull(myReader("tb1_Y3200")), "", myReader("tb1_Y3200")))
                    Dim wY3300 As String = CStr(If(IsDBNull(myReader("tb1_Y3300")), "", myReader("tb1_Y3300")))

                    ' Each selected row gets its own UPDATE, sent before the next row is read, so
                    ' rows handled before a failure have already been sent. The xx03 labels come
                    ' from each category's code (1 １号現物, 2 １号償還払, 3 ２号現物, 4 ２号償還払, anything else
                    ' empty). The xx05 labels come from 備考１ (1 １号該当, 2 １号非該当, 3 ２号該当, 4 ２号非該当,
                    ' anything else empty).
                    sSql = "UPDATE 様式Y12 SET "

                    'Y1003
                    sSql += " Y1003 =  '" & If(受診者数_償還 = 1, "１号現物",
                               If(受診者数_償還 = 2, "１号償還払",
                                   If(受診者数_償還 = 3, "２号現物",
                                       If(受診者数_償還 = 4, "２号償還払", "")))) & "'"

                    'Y1004
                    sSql += ",Y1004 =  " & 一号備考１

                    'Y1005
                    sSql += ",Y1005 =  '" & If(一号備考１ = 1, "１号該当",
                               If(一号備考１ = 2, "１号非該当",
                                   If(一号備考１ = 3, "２号該当",
                                       If(一号備考１ = 4, "２号非該当", "")))) & "'"

                    'Y1009
                    sSql += ",Y1009 =  " & 一号当初決定対象人数

                    'Y1014
                    sSql += ",Y1014 =  " & 一号決定時設定率

                    'Y1016
                    sSql += ",Y1016 =  " & 一号決定額

                    'Y1017
                    sSql += ",Y1017 =  " & Y1017

                    'Y1103
                    sSql += ",Y1103 =  '" & If(受診者数_現物_過半基礎_他機関分 = 1, "１号現物",
                               If(受診者数_現物_過半基礎_他機関分 = 2, "１号償還払",
                                   If(受診者数_現物_過半基礎_他機関分 = 3, "２号現物",
                                       If(受診者数_現物_過半基礎_他機関分 = 4, "２号償還払", "")))) & "'"

                    'Y1104
                    sSql += ",Y1104 =  " & 二号備考１

                    'Y1105
                    sSql += ",Y1105 =  '" & If(二号備考１ = 1, "１号該当",
                               If(二号備考１ = 2, "１号非該当",
                                   If(二号備考１ = 3, "２号該当",
                                       If(二号備考１ = 4, "２号非該当", "")))) & "'"

                    'Y1109
                    sSql += ",Y1109 =  " & 二号当初決定対象人数

                    'Y1114
                    sSql += ",Y1114 =  " & 二号決定時設定率

                    'Y1116
                    sSql += ",Y1116 =  " & 二号決定額

                    'Y1117
                    sSql += ",Y1117 =  " & Y1117


                    'Y1203
                    sSql += ",Y1203 =  '" & If(受診者数_現物_産科_他機関分 = 1, "１号現物",
                               If(受診者数_現物_産科_他機関分 = 2, "１号償還払",
                                   If(受診者数_現物_産科_他機関分 = 3, "２号現物",
                                       If(受診者数_現物_産科_他機関分 = 4, "２号償還払", "")))) & "'"

                    'Y1204
                    sSql += ",Y1204 =  " & 三号備考１

                    'Y1205
                    sSql += ",Y1205 =  '" & If(三号備考１ = 1, "１号該当",
                               If(三号備考１ = 2, "１号非該当",
                                   If(三号備考１ = 3, "２号該当",
                                       If(三号備考１ = 4, "２号非該当", "")))) & "'"

                    'Y1209
                    sSql += ",Y1209 =  " & 三号当初決定対象人数

                    'Y1214
                    sSql += ",Y1214 =  " & 三号決定時設定率

                    'Y1216
                    sSql += ",Y1216 =  " & 三号決定額

                    'Y1217
                    sSql += ",Y1217 =  " & Y1217

                    'Y1303
                    sSql += ",Y1303 =  '" & If(受診者数_現物_基準_他機関分 = 1, "１号現物",
                               If(受診者数_現物_基準_他機関分 = 2, "１号償還払",
                                   If(受診者数_現物_基準_他機関分 = 3, "２号現物",
                                       If(受診者数_現物_基準_他機関分 = 4, "２号償還払", "")))) & "'"

                    'Y1304
                    sSql += ",Y1304 =  " & 四号備考１

                    'Y1305
                    sSql += ",Y1305 =  '" & If(四号備考１ = 1, "１号該当",
                               If(四号備考１ = 2, "１号非該当",
                                   If(四号備考１ = 3, "２号該当",
                                       If(四号備考１ = 4, "２号非該当", "")))) & "'"

                    'Y1309
                    sSql += ",Y1309 =  " & 四号当初決定対象人数

                    'Y1314
                    sSql += ",Y1314 =  " & 四号決定時設定率

                    'Y1316
                    sSql += ",Y1316 =  " & 四号決定額

                    'Y1317
                    sSql += ",Y1317 =  " & Y1317

                    'Y1403
                    sSql += ",Y1403 =  '" & If(受診者数_現物_過半基準_他機関分 = 1, "１号現物",
                               If(受診者数_現物_過半基準_他機関分 = 2, "１号償還払",
                                   If(受診者数_現物_過半基準_他機関分 = 3, "２号現物",
                                       If(受診者数_現物_過半基準_他機関分 = 4, "２号償還払", "")))) & "'"

                    'Y1404
                    sSql += ",Y1404 =  " & 過半基準備考１

                    'Y1405
                    sSql += ",Y1405 =  '" & If(過半基準備考１ = 1, "１号該当",
                               If(過半基準備考１ = 2, "１号非該当",
                                   If(過半基準備考１ = 3, "２号該当",
                                       If(過半基準備考１ = 4, "２号非該当", "")))) & "'"

                    'Y1409
                    sSql += ",Y1409 =  " & 過半基準当初決定対象人数

                    'Y1414
                    sSql += ",Y1414 =  " & 過半基準決定時設定率

                    'Y1416
                    sSql += ",Y1416 =  " & 過半基準決定額

                    'Y1417
                    sSql += ",Y1417 =  " & Y1417

                    'Y1503
                    sSql += ",Y1503 =  '" & If(受診者数_現物_特例_他機関分 = 1, "１号現物",
                               If(受診者数_現物_特例_他機関分 = 2, "１号償還払",
                                   If(受診者数_現物_特例_他機関分 = 3, "２号現物",
                                       If(受診者数_現物_特例_他機関分 = 4, "２号償還払", "")))) & "'"

                    'Y1504
                    sSql += ",Y1504 =  " & 特例備考１

                    'Y1505
                    sSql += ",Y1505 =  '" & If(特例備考１ = 1, "１号該当",
                               If(特例備考１ = 2, "１号非該当",
                                   If(特例備考１ = 3, "２号該当",
                                       If(特例備考１ = 4, "２号非該当", "")))) & "'"

                    'Y1509
                    sSql += ",Y1509 =  " & 特例当初決定対象人数

                    'Y1514
                    sSql += ",Y1514 =  " & 特例決定時設定率

                    'Y1516
                    sSql += ",Y1516 =  " & 特例決定額

                    'Y1517
                    sSql += ",Y1517 =  " & Y1517

                    'Y3203
                    sSql += ",Y3203 =  '" & If(受診者数_現物_産科_他機関分_２ = 1, "１号現物",
                               If(受診者数_現物_産科_他機関分_２ = 2, "１号償還払",
                                   If(受診者数_現物_産科_他機関分_２ = 3, "２号現物",
                                       If(受診者数_現物_産科_他機関分_２ = 4, "２号償還払", "")))) & "'"

                    'Y3204
                    sSql += ",Y3204 =  " & 三号備考１_２

                    'Y3205
                    sSql += ",Y3205 =  '" & If(三号備考１_２ = 1, "１号該当",
                               If(三号備考１_２ = 2, "１号非該当",
                                   If(三号備考１_２ = 3, "２号該当",
                                       If(三号備考１_２ = 4, "２号非該当", "")))) & "'"

                    'Y3209
                    sSql += ",Y3209 =  " & 三号当初決定対象人数_２

                    'Y3214
                    sSql += ",Y3214 =  " & 三号決定時設定率_２

                    'Y3216
                    sSql += ",Y3216 =  " & 三号決定額_２

                    'Y3217
                    sSql += ",Y3217 =  " & Y3217

                    'Y3303
                    sSql += ",Y3303 =  '" & If(受診者数_現物_基準_他機関分_2 = 1, "１号現物",
                               If(受診者数_現物_基準_他機関分_2 = 2, "１号償還払",
                                   If(受診者数_現物_基準_他機関分_2 = 3, "２号現物",
                                       If(受診者数_現物_基準_他機関分_2 = 4, "２号償還払", "")))) & "'"

                    'Y3304
                    sSql += ",Y3304 =  " & 四号備考１_２

                    'Y3305
                    sSql += ",Y3305 =  '" & If(四号備考１_２ = 1, "１号該当",
                               If(四号備考１_２ = 2, "１号非該当",
                                   If(四号備考１_２ = 3, "２号該当",
                                       If(四号備考１_２ = 4, "２号非該当", "")))) & "'"

                    'Y3309
                    sSql += ",Y3309 =  " & 四号当初決定対象人数_２

                    'Y3314
                    sSql += ",Y3314 =  " & 四号決定時設定率_２

                    'Y3316
                    sSql += ",Y3316 =  " & 四号決定額_２

                    'Y3317
                    sSql += ",Y3317 =  " & Y3317

                    'Y1601
                    sSql += ",Y1601 =  " & (対象額_Y301 + 対象額_Y401 + 対象額_Y501 + 対象額_Y601 + 対象額_Y701 + 対象額_Y801 + 対象額_Y901 _
                                          + 対象額_Y1001 + 対象額_Y1101 + 対象額_Y1201 + 対象額_Y1301 + 対象額_Y1401 + 対象額_Y1501 _
                                          + 対象額_Y3201 + 対象額_Y3301)

                    'Y1607
                    sSql += ",Y1607 =  " & Ret_Y1607

                    'Y1608
                    sSql += ",Y1608 =  " & Ret_Y1608

                    'Y1609
                    sSql += ",Y1609 =  " & Ret_Y1609

                    'Y1618
                    sSql += ",Y1618 =  " & Ret_Y1618

                    'Y1610
                    sSql += ",Y1610 =  " & Ret_Y1610

                    'Y1611
                    sSql += ",Y1611 =  " & Ret_Y1611

                    'Y1612
                    sSql += ",Y1612 =  " & Ret_Y1612

                    'Y1616
                    sSql += ",Y1616 =  " & Ret_Y1616

                    'Y1617
                    sSql += ",Y1617 =  " & Ret_Y1617

                    'Y1716
                    sSql += ",Y1716 =  " & (If(七号用額 = 1, 後期額_前期係数を掛ける, 0) _
                                          + If(七号当初額 = 1, 後期額_当初前期係数を掛ける, 0) _
                                          + If(七号決定時精算額 = 1, 後期額_決定時前期係数を掛ける, 0) _
                                          + If(七号確定時交付額 = 1, 後期額_確定時前期係数を掛ける, 0) _
                                          + If(七号確定時精算額 = 1, 後期額_確定時精算前期係数を掛ける, 0) _
                                          + If(七号却下確定時交付額 = 1, 後期額_却下確定時前期係数を掛ける, 0) _
                                          + If(七号却下確定時精算額 = 1, 後期額_却下確定時精算前期係数を掛ける, 0) _
                                          + If(一号備考１ = 1, 一号決定額, 0) _
                                          + If(二号備考１ = 1, 二号決定額, 0) _
                                          + If(三号備考１ = 1, 三号決定額, 0) _
                                          + If(四号備考１ = 1, 四号決定額, 0) _
                                          + If(過半基準備考１ = 1, 過半基準決定額, 0) _
                                          + If(特例備考１ = 1, 特例決定額, 0) _
                                          + If(三号備考１_２ = 1, 三号決定額_２, 0) _
                                          + If(四号備考１_２ = 1, 四号決定額_２, 0))

                    'Y1717
                    sSql += ",Y1717 =  " & (If(七号用額 = 1, 前期額_前期係数を掛ける, 0) _
                                          + If(七号当初額 = 1, 前期額_当初前期係数を掛ける, 0) _
                                          + If(七号決定時精算額 = 1, 前期額_決定時前期係数を掛ける, 0) _
                                          + If(七号確定時交付額 = 1, 前期額_確定時前期係数を掛ける, 0) _
                                          + If(七号確定時精算額 = 1, 前期額_確定時精算前期係数を掛ける, 0) _
                                          + If(七号却下確定時交付額 = 1, 前期額_却下確定時前期係数を掛ける, 0) _
                                          + If(七号却下確定時精算額 = 1, 前期額_却下確定時精算前期係数を掛ける, 0) _
                                          + If(一号備考１ = 1, Y1017, 0) _
                                          + If(二号備考１ = 1, Y1117, 0) _
                                          + If(三号備考１ = 1, Y1217, 0) _
                                          + If(四号備考１ = 1, Y1317, 0) _
                                          + If(過半基準備考１ = 1, Y1417, 0) _
                                          + If(特例備考１ = 1, Y1517, 0) _
                                          + If(三号備考１_２ = 1, Y3217, 0) _
                                          + If(四号備考１_２ = 1, Y3317, 0))

                    'Y1816
                    sSql += ",Y1816 =  " & (If(七号用額 = 2, 後期額_前期係数を掛ける, 0) _
                                          + If(七号当初額 = 2, 後期額_当初前期係数を掛ける, 0) _
                                          + If(七号決定時精算額 = 2, 後期額_決定時前期係数を掛ける, 0) _
                                          + If(七号確定時交付額 = 2, 後期額_確定時前期係数を掛ける, 0) _
                                          + If(七号確定時精算額 = 2, 後期額_確定時精算前期係数を掛ける, 0) _
                                          + If(七号却下確定時交付額 = 2, 後期額_却下確定時前期係数を掛ける, 0) _
                                          + If(七号却下確定時精算額 = 2, 後期額_却下確定時精算前期係数を掛ける, 0) _
                                          + If(一号備考１ = 2, 一号決定額, 0) _
                                          + If(二号備考１ = 2, 二号決定額, 0) _
                                          + If(三号備考１ = 2, 三号決定額, 0) _
                                          + If(四号備考１ = 2, 四号決定額, 0) _
                                          + If(過半基準備考１ = 2, 過半基準決定額, 0) _
                                          + If(特例備考１ = 2, 特例決定額, 0) _
                                          + If(三号備考１_２ = 2, 三号決定額_２, 0) _
                                          + If(四号備考１_２ = 2, 四号決定額_２, 0))

                    'Y1817
                    sSql += ",Y1817 =  " & (If(七号用額 = 2, 前期額_前期係数を掛ける, 0) _
                                          + If(七号当初額 = 2, 前期額_当初前期係数を掛ける, 0) _
                                          + If(七号決定時精算額 = 2, 前期額_決定時前期係数を掛ける, 0) _
                                          + If(七号確定時交付額 = 2, 前期額_確定時前期係数を掛ける, 0) _
                                          + If(七号確定時精算額 = 2, 前期額_確定時精算前期係数を掛ける, 0) _
                                          + If(七号却下確定時交付額 = 2, 前期額_却下確定時前期係数を掛ける, 0) _
                                          + If(七号却下確定時精算額 = 2, 前期額_却下確定時精算前期係数を掛ける, 0) _
                                          + If(一号備考１ = 2, Y1017, 0) _
                                          + If(二号備考１ = 2, Y1117, 0) _
                                          + If(三号備考１ = 2, Y1217, 0) _
                                          + If(四号備考１ = 2, Y1317, 0) _
                                          + If(過半基準備考１ = 2, Y1417, 0) _
                                          + If(特例備考１ = 2, Y1517, 0) _
                                          + If(三号備考１_２ = 2, Y3217, 0) _
                                          + If(四号備考１_２ = 2, Y3317, 0))

                    'Y1916
                    sSql += ",Y1916 =  " & (If(七号用額 = 3, 後期額_前期係数を掛ける, 0) _
                                          + If(七号当初額 = 3, 後期額_当初前期係数を掛ける, 0) _
                                          + If(七号決定時精算額 = 3, 後期額_決定時前期係数を掛ける, 0) _
                                          + If(七号確定時交付額 = 3, 後期額_確定時前期係数を掛ける, 0) _
                                          + If(七号確定時精算額 = 3, 後期額_確定時精算前期係数を掛ける, 0) _
                                          + If(七号却下確定時交付額 = 3, 後期額_却下確定時前期係数を掛ける, 0) _
                                          + If(七号却下確定時精算額 = 3, 後期額_却下確定時精算前期係数を掛ける, 0) _
                                          + If(一号備考１ = 3, 一号決定額, 0) _
                                          + If(二号備考１ = 3, 二号決定額, 0) _
                                          + If(三号備考１ = 3, 三号決定額, 0) _
                                          + If(四号備考１ = 3, 四号決定額, 0) _
                                          + If(過半基準備考１ = 3, 過半基準決定額, 0) _
                                          + If(特例備考１ = 3, 特例決定額, 0) _
                                          + If(三号備考１_２ = 3, 三号決定額_２, 0) _
                                          + If(四号備考１_２ = 3, 四号決定額_２, 0))

                    'Y1917
                    sSql += ",Y1917 =  " & (If(七号用額 = 3, 前期額_前期係数を掛ける, 0) _
                                          + If(七号当初額 = 3, 前期額_当初前期係数を掛ける, 0) _
                                          + If(七号決定時精算額 = 3, 前期額_決定時前期係数を掛ける, 0) _
                                          + If(七号確定時交付額 = 3, 前期額_確定時前期係数を掛ける, 0) _
                                          + If(七号確定時精算額 = 3, 前期額_確定時精算前期係数を掛ける, 0) _
                                          + If(七号却下確定時交付額 = 3, 前期額_却下確定時前期係数を掛ける, 0) _
                                          + If(七号却下確定時精算額 = 3, 前期額_却下確定時精算前期係数を掛ける, 0) _
                                          + If(一号備考１ = 3, Y1017, 0) _
                                          + If(二号備考１ = 3, Y1117, 0) _
                                          + If(三号備考１ = 3, Y1217, 0) _
                                          + If(四号備考１ = 3, Y1317, 0) _
                                          + If(過半基準備考１ = 3, Y1417, 0) _
                                          + If(特例備考１ = 3, Y1517, 0) _
                                          + If(三号備考１_２ = 3, Y3217, 0) _
                                          + If(四号備考１_２ = 3, Y3317, 0))

                    'Y2016
                    sSql += ",Y2016 =  " & (If(七号用額 = 4, 後期額_前期係数を掛ける, 0) _
                                          + If(七号当初額 = 4, 後期額_当初前期係数を掛ける, 0) _
                                          + If(七号決定時精算額 = 4, 後期額_決定時前期係数を掛ける, 0) _
                                          + If(七号確定時交付額 = 4, 後期額_確定時前期係数を掛ける, 0) _
                                          + If(七号確定時精算額 = 4, 後期額_確定時精算前期係数を掛ける, 0) _
                                          + If(七号却下確定時交付額 = 4, 後期額_却下確定時前期係数を掛ける, 0) _
                                          + If(七号却下確定時精算額 = 4, 後期額_却下確定時精算前期係数を掛ける, 0) _
                                          + If(一号備考１ = 4, 一号決定額, 0) _
                                          + If(二号備考１ = 4, 二号決定額, 0) _
                                          + If(三号備考１ = 4, 三号決定額, 0) _
                                          + If(四号備考１ = 4, 四号決定額, 0) _
                                          + If(過半基準備考１ = 4, 過半基準決定額, 0) _
                                          + If(特例備考１ = 4, 特例決定額, 0) _
                                          + If(三号備考１_２ = 4, 三号決定額_２, 0) _
                                          + If(四号備考１_２ = 4, 四号決定額_２, 0))

                    'Y2017
                    sSql += ",Y2017 =  " & (If(七号用額 = 4, 前期額_前期係数を掛ける, 0) _
                                          + If(七号当初額 = 4, 前期額_当初前期係数を掛ける, 0) _
                                          + If(七号決定時精算額 = 4, 前期額_決定時前期係数を掛ける, 0) _
                                          + If(七号確定時交付額 = 4, 前期額_確定時前期係数を掛ける, 0) _
                                          + If(七号確定時精算額 = 4, 前期額_確定時精算前期係数を掛ける, 0) _
                                          + If(七号却下確定時交付額 = 4, 前期額_却下確定時前期係数を掛ける, 0) _
                                          + If(七号却下確定時精算額 = 4, 前期額_却下確定時精算前期係数を掛ける, 0) _
                                          + If(一号備考１ = 4, Y1017, 0) _
                                          + If(二号備考１ = 4, Y1117, 0) _
                                          + If(三号備考１ = 4, Y1217, 0) _
                                          + If(四号備考１ = 4, Y1317, 0) _
                                          + If(過半基準備考１ = 4, Y1417, 0) _
                                          + If(特例備考１ = 4, Y1517, 0) _
                                          + If(三号備考１_２ = 4, Y3217, 0) _
                                          + If(四号備考１_２ = 4, Y3317, 0))

                    'Y2107
                    sSql += ",Y2107 =  " & (Refer2(
                                        "様式Y11",
                                        "Y207",
                                        "年度 = '" & wkey1_1 & "'" _
                                        & " And 都道府県番号 = " & wkey1_2 & " And 保険者番号 = " & wkey1_3 _
                                        & " And DIV = 1",
                                        "") + Ret_Y1607)

                    'Y2108
                    sSql += ",Y2108 =  " & (Refer2(
                                        "様式Y11",
                                        "Y208",
                                        "年度 = '" & wkey1_1 & "'" _
                                        & " And 都道府県番号 = " & wkey1_2 & " And 保険者番号 = " & wkey1_3 _
                                        & " And DIV = 1",
                                        "") + Ret_Y1608)

                    'Y2109
                    sSql += ",Y2109 =  " & (Refer2(
                                        "様式Y11",
                                        "Y209",
                                        "年度 = '" & wkey1_1 & "'" _
                                        & " And 都道府県番号 = " & wkey1_2 & " And 保険者番号 = " & wkey1_3 _
                                        & " And DIV = 1",
                                        "") + Ret_Y1609)

                    'Y2118
                    sSql += ",Y2118 =  " & (Refer2(
                                        "様式Y11",
                                        "Y218",
                                        "年度 = '" & wkey1_1 & "'" _
                                        & " And 都道府県番号 = " & wkey1_2 & " And 保険者番号 = " & wkey1_3 _
                                        & " And DIV = 1",
                                        "") + Ret_Y1618)

                    'Y2110
                    sSql += ",Y2110 =  " & (Refer2(
                                        "様式Y11",
                                        "Y210",
                                        "年度 = '" & wkey1_1 & "'" _
                                        & " And 都道府県番号 = " & wkey1_2 & " And 保険者番号 = " & wkey1_3 _
                                        & " And DIV = 1",
                                        "") + Ret_Y1610)

                    'Y2111
                    sSql += ",Y2111 =  " & (Refer2(
                                        "様式Y11",
                                        "Y211",
                                        "年度 = '" & wkey1_1 & "'" _
                                        & " And 都道府県番号 = " & wkey1_2 & " And 保険者番号 = " & wkey1_3 _
                                        & " And DIV = 1",
                                        "") + Ret_Y1611)

                    'Y2112
                    sSql += ",Y2112 =  " & (Refer2(
                                        "様式Y11",
                                        "Y212",
                                        "年度 = '" & wkey1_1 & "'" _
                                        & " And 都道府県番号 = " & wkey1_2 & " And 保険者番号 = " & wkey1_3 _
                                        & " And DIV = 1",
                                        "") + Ret_Y1612)

                    'Y2116
                    sSql += ",Y2116 =  " & (Refer2(
                                        "様式Y11",
                                        "Y216",
                                        "年度 = '" & wkey1_1 & "'" _
                                        & " And 都道府県番号 = " & wkey1_2 & " And 保険者番号 = " & wkey1_3 _
                                        & " And DIV = 1",
                                        "") + Ret_Y1616)

                    'Y2117
                    sSql += ",Y2117 =  " & (Refer2(
                                        "様式Y11",
                                        "Y217",
                                        "年度 = '" & wkey1_1 & "'" _
                                        & " And 都道府県番号 = " & wkey1_2 & " And 保険者番号 = " & wkey1_3 _
                                        & " And DIV = 1",
                                        "") + Ret_Y1617)


                    ' 省令8条 is replaced by 算定省令.変更 for the same year, prefecture and insurer
                    ' (NENDO, TCD, HCD). Embedded single quotes are doubled so the value stays one
                    ' SQL literal.
                    sSql += ",省令8条 =  '" & Replace(Refer("算定省令", "変更", "NENDO = '" & wkey1_1 & "' And TCD = " & wkey1_2 & " And HCD = " & wkey1_3, ""), "'", "''") & "'"

                    ' The value is written back unchanged apart from NULL becoming '', with quotes
                    ' doubled to keep it one literal.
                    sSql += ",Y1000 = '" & Replace(wY1000, "'", "''") & "'"

                    ' wY1100 goes back to Y1100 with its quotes doubled.
                    sSql += ",Y1100 = '" & Replace(wY1100, "'", "''") & "'"

                    ' wY1200 goes back to Y1200.
                    sSql += ",Y1200 = '" & Replace(wY1200, "'", "''") & "'"

                    ' wY1300 goes back to Y1300.
                    sSql += ",Y1300 = '" & Replace(wY1300, "'", "''") & "'"

                    ' wY1400 goes back to Y1400.
                    sSql += ",Y1400 = '" & Replace(wY1400, "'", "''") & "'"

                    ' wY1500 goes back to Y1500.
                    sSql += ",Y1500 = '" & Replace(wY1500, "'", "''") & "'"

                    ' wY3200 goes back to Y3200.
                    sSql += ",Y3200 = '" & Replace(wY3200, "'", "''") & "'"

                    ' wY3300 goes back to Y3300. It is the last SET item before the WHERE.
                    sSql += ",Y3300 = '" & Replace(wY3300, "'", "''") & "'"


                    ' PKSEQ from the select picks the row, so each UPDATE touches only the row its
                    ' values were computed from.
                    sSql += " where PKSEQ = " & myReader("tb1_PKSEQ") & ";"

                    ' The whole SET list for this row goes out as one UPDATE statement, so all of
                    ' the row's recomputed columns are written together.
                    Call _database.ExecuteSql(sSql)

                Loop
            End If

            変Y112更 = True

        Catch ex As Exception
            ' The method name is prefixed to the message and the original exception is kept as
            ' InnerException. Because every failure is rethrown, callers get either True or an
            ' exception. The False set at the start is never returned.
            Throw New Exception("変Y112更 " + ex.Message, ex)
        Finally
            ' This runs on both success and failure. myReader is still Nothing only when
            ' ExecuteSql2 threw.
            If myReader IsNot Nothing Then
                ' Disposing releases the select's reader. Nothing else in this method is closed
                ' here.
                Call myReader.Dispose()
            End If
        End Try

    End Function

End Class
