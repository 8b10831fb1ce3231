' Recomputes and writes back the derived columns of every matching 様式Y12 row with DIV = 7 for the
' current fiscal year and prefecture. Each row is read through one data reader. Companion values
' come from the 様式Y11 row with the same year, prefecture and insurer, plus lookups in 様式Y1TBL023
' and 算定省令. Six blocks of columns (Y10xx to Y15xx) each get a payment-type label, a
' classification, a balance, a rate and two amounts. Totals combine these with the seven 様式Y11
' blocks (Y3xx to Y9xx), so the 様式Y12 block values must be computed before the total columns that
' add them up. One UPDATE keyed by PKSEQ is sent per row before the next row is read.
Option Strict Off
Imports System
Imports System.Data.Odbc


Partial Public Class ClsKousinC

    ''' <summary>
    ''' gikbn1 chooses the scope of the SELECT. 0 processes only the row of the current
    ''' InsurerNumber. 1 processes every insurer in the prefecture whose 保険者マスタ SEL is 1. Any other
    ''' value matches no row, so nothing is updated and True is still returned. Any failure is
    ''' rethrown with this method's name prefixed to the message.
    ''' </summary>
    Public Function 変Y1232更(ByVal gikbn1 As Integer) As Boolean
        ' Starts as Nothing so the Finally block can tell whether a reader was ever opened before
        ' disposing it.
        Dim dr As OdbcDataReader = Nothing
        Dim ret As Boolean = False
        Dim SQL As String

        ' 様式Y12
        ' 更新時データ参照
        SQL = "select "
        ' Every column is aliased with a tb1_ prefix, and the reads inside the loop use those
        ' aliases. A column renamed or dropped here must also change there, or the read by name
        ' fails at run time.
        SQL &= " tb1.PKSEQ as tb1_PKSEQ"
        SQL &= ",tb1.年度 as tb1_年度"
        SQL &= ",tb1.都道府県番号 as tb1_都道府県番号"
        SQL &= ",tb1.保険者番号 as tb1_保険者番号"
        SQL &= ",tb1.入力フラグ as tb1_入力フラグ"
        ' Y1000, Y1100 up to Y1500 are the text columns of the six blocks. They are read only to
        ' be written back with NULL turned into an empty string.
        SQL &= ",tb1.Y1000 as tb1_Y1000"
        SQL &= ",tb1.Y1001 as tb1_Y1001"
        SQL &= ",tb1.Y1002 as tb1_Y1002"
        SQL &= ",tb1.Y1003 as tb1_Y1003"
        SQL &= ",tb1.Y1004 as tb1_Y1004"
        SQL &= ",tb1.Y1005 as tb1_Y1005"
        SQL &= ",tb1.Y1006 as tb1_Y1006"
        SQL &= ",tb1.Y1007 as tb1_Y1007"
        SQL &= ",tb1.Y1008 as tb1_Y1008"
        SQL &= ",tb1.Y1009 as tb1_Y1009"
        SQL &= ",tb1.Y1010 as tb1_Y1010"
        SQL &= ",tb1.Y1011 as tb1_Y1011"
        SQL &= ",tb1.Y1012 as tb1_Y1012"
        ' Each block selects x00 to x12 plus x14, x16 and x17. x13 and x15 are absent from the
        ' select, so they cannot be read from dr below.
        SQL &= ",tb1.Y1014 as tb1_Y1014"
        SQL &= ",tb1.Y1016 as tb1_Y1016"
        SQL &= ",tb1.Y1017 as tb1_Y1017"
        SQL &= ",tb1.Y1100 as tb1_Y1100"
        SQL &= ",tb1.Y1101 as tb1_Y1101"
        SQL &= ",tb1.Y1102 as tb1_Y1102"
        SQL &= ",tb1.Y1103 as tb1_Y1103"
        SQL &= ",tb1.Y1104 as tb1_Y1104"
        SQL &= ",tb1.Y1105 as tb1_Y1105"
        SQL &= ",tb1.Y1106 as tb1_Y1106"
        SQL &= ",tb1.Y1107 as tb1_Y1107"
        SQL &= ",tb1.Y1108 as tb1_Y1108"
        SQL &= ",tb1.Y1109 as tb1_Y1109"
        SQL &= ",tb1.Y1110 as tb1_Y1110"
        SQL &= ",tb1.Y1111 as tb1_Y1111"
        SQL &= ",tb1.Y1112 as tb1_Y1112"
        SQL &= ",tb1.Y1114 as tb1_Y1114"
        SQL &= ",tb1.Y1116 as tb1_Y1116"
        SQL &= ",tb1.Y1117 as tb1_Y1117"
        SQL &= ",tb1.Y1200 as tb1_Y1200"
        SQL &= ",tb1.Y1201 as tb1_Y1201"
        SQL &= ",tb1.Y1202 as tb1_Y1202"
        SQL &= ",tb1.Y1203 as tb1_Y1203"
        SQL &= ",tb1.Y1204 as tb1_Y1204"
        SQL &= ",tb1.Y1205 as tb1_Y1205"
        SQL &= ",tb1.Y1206 as tb1_Y1206"
        SQL &= ",tb1.Y1207 as tb1_Y1207"
        SQL &= ",tb1.Y1208 as tb1_Y1208"
        SQL &= ",tb1.Y1209 as tb1_Y1209"
        SQL &= ",tb1.Y1210 as tb1_Y1210"
        SQL &= ",tb1.Y1211 as tb1_Y1211"
        SQL &= ",tb1.Y1212 as tb1_Y1212"
        SQL &= ",tb1.Y1214 as tb1_Y1214"
        SQL &= ",tb1.Y1216 as tb1_Y1216"
        SQL &= ",tb1.Y1217 as tb1_Y1217"
        SQL &= ",tb1.Y1300 as tb1_Y1300"
        SQL &= ",tb1.Y1301 as tb1_Y1301"
        SQL &= ",tb1.Y1302 as tb1_Y1302"
        SQL &= ",tb1.Y1303 as tb1_Y1303"
        SQL &= ",tb1.Y1304 as tb1_Y1304"
        SQL &= ",tb1.Y1305 as tb1_Y1305"
        SQL &= ",tb1.Y1306 as tb1_Y1306"
        SQL &= ",tb1.Y1307 as tb1_Y1307"
        SQL &= ",tb1.Y1308 as tb1_Y1308"
        SQL &= ",tb1.Y1309 as tb1_Y1309"
        SQL &= ",tb1.Y1310 as tb1_Y1310"
        SQL &= ",tb1.Y1311 as tb1_Y1311"
        SQL &= ",tb1.Y1312 as tb1_Y1312"
        SQL &= ",tb1.Y1314 as tb1_Y1314"
        SQL &= ",tb1.Y1316 as tb1_Y1316"
        SQL &= ",tb1.Y1317 as tb1_Y1317"
        SQL &= ",tb1.Y1400 as tb1_Y1400"
        SQL &= ",tb1.Y1401 as tb1_Y1401"
        SQL &= ",tb1.Y1402 as tb1_Y1402"
        SQL &= ",tb1.Y1403 as tb1_Y1403"
        SQL &= ",tb1.Y1404 as tb1_Y1404"
        SQL &= ",tb1.Y1405 as tb1_Y1405"
        SQL &= ",tb1.Y1406 as tb1_Y1406"
        SQL &= ",tb1.Y1407 as tb1_Y1407"
        SQL &= ",tb1.Y1408 as tb1_Y1408"
        SQL &= ",tb1.Y1409 as tb1_Y1409"
        SQL &= ",tb1.Y1410 as tb1_Y1410"
        SQL &= ",tb1.Y1411 as tb1_Y1411"
        SQL &= ",tb1.Y1412 as tb1_Y1412"
        SQL &= ",tb1.Y1414 as tb1_Y1414"
        SQL &= ",tb1.Y1416 as tb1_Y1416"
        SQL &= ",tb1.Y1417 as tb1_Y1417"
        SQL &= ",tb1.Y1500 as tb1_Y1500"
        SQL &= ",tb1.Y1501 as tb1_Y1501"
        SQL &= ",tb1.Y1502 as tb1_Y1502"
        SQL &= ",tb1.Y1503 as tb1_Y1503"
        SQL &= ",tb1.Y1504 as tb1_Y1504"
        SQL &= ",tb1.Y1505 as tb1_Y1505"
        SQL &= ",tb1.Y1506 as tb1_Y1506"
        SQL &= ",tb1.Y1507 as tb1_Y1507"
        SQL &= ",tb1.Y1508 as tb1_Y1508"
        SQL &= ",tb1.Y1509 as tb1_Y1509"
        SQL &= ",tb1.Y1510 as tb1_Y1510"
        SQL &= ",tb1.Y1511 as tb1_Y1511"
        SQL &= ",tb1.Y1512 as tb1_Y1512"
        SQL &= ",tb1.Y1514 as tb1_Y1514"
        SQL &= ",tb1.Y1516 as tb1_Y1516"
        SQL &= ",tb1.Y1517 as tb1_Y1517"
        ' From here on the list holds the total columns (Y16xx to Y21xx) and 省令8条, which the
        ' UPDATE below recomputes from the block values.
        SQL &= ",tb1.Y1601 as tb1_Y1601"
        SQL &= ",tb1.Y1607 as tb1_Y1607"
        SQL &= ",tb1.Y1608 as tb1_Y1608"
        SQL &= ",tb1.Y1609 as tb1_Y1609"
        SQL &= ",tb1.Y1610 as tb1_Y1610"
        SQL &= ",tb1.Y1611 as tb1_Y1611"
        SQL &= ",tb1.Y1612 as tb1_Y1612"
        SQL &= ",tb1.Y1616 as tb1_Y1616"
        SQL &= ",tb1.Y1617 as tb1_Y1617"
        SQL &= ",tb1.Y1716 as tb1_Y1716"
        SQL &= ",tb1.Y1717 as tb1_Y1717"
        SQL &= ",tb1.Y1816 as tb1_Y1816"
        SQL &= ",tb1.Y1817 as tb1_Y1817"
        SQL &= ",tb1.Y1916 as tb1_Y1916"
        SQL &= ",tb1.Y1917 as tb1_Y1917"
        SQL &= ",tb1.Y2016 as tb1_Y2016"
        SQL &= ",tb1.Y2017 as tb1_Y2017"
        SQL &= ",tb1.Y2107 as tb1_Y2107"
        SQL &= ",tb1.Y2108 as tb1_Y2108"
        SQL &= ",tb1.Y2109 as tb1_Y2109"
        SQL &= ",tb1.Y2110 as tb1_Y2110"
        SQL &= ",tb1.Y2111 as tb1_Y2111"
        SQL &= ",tb1.Y2112 as tb1_Y2112"
        SQL &= ",tb1.Y2116 as tb1_Y2116"
        SQL &= ",tb1.Y2117 as tb1_Y2117"
        SQL &= ",tb1.省令8条 as tb1_省令8条"
        SQL &= " from 様式Y12 as tb1"
        ' FiscalYear goes in as a quoted literal, while PrefectureNumber goes in as a bare number.
        ' The same quoting is used for 年度 in every Refer2 condition below.
        SQL &= "  where tb1.年度 =  " & "'" & FiscalYear & "' "
        SQL &= " and  tb1.都道府県番号 =  " & PrefectureNumber.ToString & " "
        ' gikbn1 is spliced into the SQL as a constant, so the database evaluates "0 = 0" or "1 =
        ' 1" to pick one branch of the OR. With 0 the insurer must equal InsurerNumber; with 1 the
        ' insurer filter is replaced by the master lookup.
        SQL &= " and  (( " & gikbn1.ToString & " = 0  and  tb1.保険者番号 =  " & InsurerNumber.ToString & ")"
        SQL &= "  or  ( "
        SQL &= "" & gikbn1.ToString & "= 1 "
        ' The correlated subquery finds the master row by TCD and HCD. An insurer with no master
        ' row gives NULL, which never equals 1, so that insurer is skipped.
        SQL &= " and   (select SEL from 保険者マスタ where  TCD = tb1.都道府県番号  and  HCD = tb1.保険者番号)  = 1"
        SQL &= "))"
        ' Only DIV = 7 rows are updated. Most 様式Y11 lookups below also use DIV = 7, but Y101 and
        ' Y102 are read from DIV = 1.
        SQL &= "  and  tb1.DIV = 7 "

        Try
            ' The reader stays open for the whole loop, and each row's UPDATE is issued through
            ' _database while it is still open.
            dr = _database.ExecuteSql2(SQL)

            If dr.HasRows Then
                ' Read returns False after the last row, which ends the loop. HasRows only skips
                ' the loop when the result is empty.
                Do Until dr.Read() = False

                    ' Option Strict Off lets the Object values from dr be assigned to Date and
                    ' Decimal without casts. A NULL in any of these non-text columns makes the
                    ' conversion throw, and the Catch turns that into the prefixed exception.
                    Dim new_tb1_年度 As Date = dr("tb1_年度")
                    Dim new_tb1_都道府県番号 As Decimal = dr("tb1_都道府県番号")
                    Dim new_tb1_保険者番号 As Decimal = dr("tb1_保険者番号")
                    ' When 入力フラグ is 1, each block keeps its stored rate x14 instead of looking it
                    ' up again.
                    Dim new_tb1_入力フラグ As Decimal = dr("tb1_入力フラグ") ' 入力済フラグ
                    ' x01 is the count summed into Y1601. x02 is the payment-type code (1 to 4)
                    ' that drives the label, the classification and whether x01 counts.
                    Dim tb1_Y1001 As Decimal = dr("tb1_Y1001")
                    Dim tb1_Y1002 As Decimal = dr("tb1_Y1002")
                    ' x06 is rounded to one decimal place before it is used as the TBL01 key in
                    ' the 様式Y1TBL023 rate lookup for x14. Blocks Y11xx to Y15xx repeat the same
                    ' pattern.
                    Dim tb1_Y1006 As Decimal = _commonHelper.Round(dr("tb1_Y1006"), 1, enmRoundType.ROUND_OFF)
                    ' x07, x08, x10 and x11 feed the balance x09. x07 minus x10 is the base of
                    ' amount x16, and x12 is passed on to CalculateRemark3Variant1232 for x17.
                    Dim tb1_Y1007 As Decimal = dr("tb1_Y1007")
                    Dim tb1_Y1008 As Decimal = dr("tb1_Y1008")
                    Dim tb1_Y1010 As Decimal = dr("tb1_Y1010")
                    Dim tb1_Y1011 As Decimal = dr("tb1_Y1011")
                    Dim tb1_Y1012 As Decimal = dr("tb1_Y1012")
                    Dim tb1_Y1101 As Decimal = dr("tb1_Y1101")
                    Dim tb1_Y1102 As Decimal = dr("tb1_Y1102")
                    Dim tb1_Y1106 As Decimal = _commonHelper.Round(dr("tb1_Y1106"), 1, enmRoundType.ROUND_OFF)
                    Dim tb1_Y1107 As Decimal = dr("tb1_Y1107")
                    Dim tb1_Y1108 As Decimal = dr("tb1_Y1108")
                    Dim tb1_Y1110 As Decimal = dr("tb1_Y1110")
                    Dim tb1_Y1111 As Decimal = dr("tb1_Y1111")
                    Dim tb1_Y1112 As Decimal = dr("tb1_Y1112")
                    Dim tb1_Y1201 As Decimal = dr("tb1_Y1201")
                    Dim tb1_Y1202 As Decimal = dr("tb1_Y1202")
                    Dim tb1_Y1206 As Decimal = _commonHelper.Round(dr("tb1_Y1206"), 1, enmRoundType.ROUND_OFF)
                    Dim tb1_Y1207 As Decimal = dr("tb1_Y1207")
                    Dim tb1_Y1208 As Decimal = dr("tb1_Y1208")
                    Dim tb1_Y1210 As Decimal = dr("tb1_Y1210")
                    Dim tb1_Y1211 As Decimal = dr("tb1_Y1211")
                    Dim tb1_Y1212 As Decimal = dr("tb1_Y1212")
                    Dim tb1_Y1301 As Decimal = dr("tb1_Y1301")
                    Dim tb1_Y1302 As Decimal = dr("tb1_Y1302")
                    Dim tb1_Y1306 As Decimal = _commonHelper.Round(dr("tb1_Y1306"), 1, enmRoundType.ROUND_OFF)
                    Dim tb1_Y1307 As Decimal = dr("tb1_Y1307")
                    Dim tb1_Y1308 As Decimal = dr("tb1_Y1308")
                    Dim tb1_Y1310 As Decimal = dr("tb1_Y1310")
                    Dim tb1_Y1311 As Decimal = dr("tb1_Y1311")
                    Dim tb1_Y1312 As Decimal = dr("tb1_Y1312")
                    Dim tb1_Y1401 As Decimal = dr("tb1_Y1401")
                    Dim tb1_Y1402 As Decimal = dr("tb1_Y1402")
                    Dim tb1_Y1406 As Decimal = _commonHelper.Round(dr("tb1_Y1406"), 1, enmRoundType.ROUND_OFF)
                    Dim tb1_Y1407 As Decimal = dr("tb1_Y1407")
                    Dim tb1_Y1408 As Decimal = dr("tb1_Y1408")
                    Dim tb1_Y1410 As Decimal = dr("tb1_Y1410")
                    Dim tb1_Y1411 As Decimal = dr("tb1_Y1411")
                    Dim tb1_Y1412 As Decimal = dr("tb1_Y1412")
                    Dim tb1_Y1501 As Decimal = dr("tb1_Y1501")
                    Dim tb1_Y1502 As Decimal = dr("tb1_Y1502")
                    Dim tb1_Y1506 As Decimal = _commonHelper.Round(dr("tb1_Y1506"), 1, enmRoundType.ROUND_OFF)
                    Dim tb1_Y1507 As Decimal = dr("tb1_Y1507")
                    Dim tb1_Y1508 As Decimal = dr("tb1_Y1508")
                    Dim tb1_Y1510 As Decimal = dr("tb1_Y1510")
                    Dim tb1_Y1511 As Decimal = dr("tb1_Y1511")
                    Dim tb1_Y1512 As Decimal = dr("tb1_Y1512")
                    ' Y101 and Y102 come from the DIV = 1 row of 様式Y11, not DIV = 7. Y102 is
                    ' rounded to three decimals and passed as the first argument of
                    ' CalculateRemark1Variant1232 for all six blocks.
                    Dim f11_Y101 As Decimal = Refer2("様式Y11", "Y101", "年度 = '" & new_tb1_年度 & "' And 都道府県番号 = " & new_tb1_都道府県番号 & " And 保険者番号 = " & new_tb1_保険者番号 & " And DIV = 1", "")
                    Dim f11_Y102 As Decimal = _commonHelper.Round(Refer2("様式Y11", "Y102", "年度 = '" & new_tb1_年度 & "' And 都道府県番号 = " & new_tb1_都道府県番号 & " And 保険者番号 = " & new_tb1_保険者番号 & " And DIV = 1", ""), 3, enmRoundType.ROUND_OFF)
                    ' For each 様式Y11 block Y3xx to Y9xx, x01 and x02 are the count and code used
                    ' in the Y1601 total, in the same way as tb1_Y1x01 and tb1_Y1x02 for this
                    ' table.
                    Dim f11_Y301 As Decimal = Refer2("様式Y11", "Y301", "年度 = '" & new_tb1_年度 & "' And 都道府県番号 = " & new_tb1_都道府県番号 & " And 保険者番号 = " & new_tb1_保険者番号 & " And DIV = 7", "")
                    Dim f11_Y302 As Decimal = Refer2("様式Y11", "Y302", "年度 = '" & new_tb1_年度 & "' And 都道府県番号 = " & new_tb1_都道府県番号 & " And 保険者番号 = " & new_tb1_保険者番号 & " And DIV = 7", "")
                    Dim f11_Y401 As Decimal = Refer2("様式Y11", "Y401", "年度 = '" & new_tb1_年度 & "' And 都道府県番号 = " & new_tb1_都道府県番号 & " And 保険者番号 = " & new_tb1_保険者番号 & " And DIV = 7", "")
                    Dim f11_Y402 As Decimal = Refer2("様式Y11", "Y402", "年度 = '" & new_tb1_年度 & "' And 都道府県番号 = " & new_tb1_都道府県番号 & " And 保険者番号 = " & new_tb1_保険者番号 & " And DIV = 7", "")
                    Dim f11_Y501 As Decimal = Refer2("様式Y11", "Y501", "年度 = '" & new_tb1_年度 & "' And 都道府県番号 = " & new_tb1_都道府県番号 & " And 保険者番号 = " & new_tb1_保険者番号 & " And DIV = 7", "")
                    Dim f11_Y502 As Decimal = Refer2("様式Y11", "Y502", "年度 = '" & new_tb1_年度 & "' And 都道府県番号 = " & new_tb1_都道府県番号 & " And 保険者番号 = " & new_tb1_保険者番号 & " And DIV = 7", "")
                    Dim f11_Y601 As Decimal = Refer2("様式Y11", "Y601", "年度 = '" & new_tb1_年度 & "' And 都道府県番号 = " & new_tb1_都道府県番号 & " And 保険者番号 = " & new_tb1_保険者番号 & " And DIV = 7", "")
                    Dim f11_Y602 As Decimal = Refer2("様式Y11", "Y602", "年度 = '" & new_tb1_年度 & "' And 都道府県番号 = " & new_tb1_都道府県番号 & " And 保険者番号 = " & new_tb1_保険者番号 & " And DIV = 7", "")
                    Dim f11_Y701 As Decimal = Refer2("様式Y11", "Y701", "年度 = '" & new_tb1_年度 & "' And 都道府県番号 = " & new_tb1_都道府県番号 & " And 保険者番号 = " & new_tb1_保険者番号 & " And DIV = 7", "")
                    Dim f11_Y702 As Decimal = Refer2("様式Y11", "Y702", "年度 = '" & new_tb1_年度 & "' And 都道府県番号 = " & new_tb1_都道府県番号 & " And 保険者番号 = " & new_tb1_保険者番号 & " And DIV = 7", "")
                    Dim f11_Y801 As Decimal = Refer2("様式Y11", "Y801", "年度 = '" & new_tb1_年度 & "' And 都道府県番号 = " & new_tb1_都道府県番号 & " And 保険者番号 = " & new_tb1_保険者番号 & " And DIV = 7", "")
                    Dim f11_Y802 As Decimal = Refer2("様式Y11", "Y802", "年度 = '" & new_tb1_年度 & "' And 都道府県番号 = " & new_tb1_都道府県番号 & " And 保険者番号 = " & new_tb1_保険者番号 & " And DIV = 7", "")
                    Dim f11_Y901 As Decimal = Refer2("様式Y11", "Y901", "年度 = '" & new_tb1_年度 & "' And 都道府県番号 = " & new_tb1_都道府県番号 & " And 保険者番号 = " & new_tb1_保険者番号 & " And DIV = 7", "")
                    Dim f11_Y902 As Decimal = Refer2("様式Y11", "Y902", "年度 = '" & new_tb1_年度 & "' And 都道府県番号 = " & new_tb1_都道府県番号 & " And 保険者番号 = " & new_tb1_保険者番号 & " And DIV = 7", "")
                    ' x04 is the class code of a 様式Y11 block. x16 and x17 are its two amounts. The
                    ' class code decides which of Y1716 to Y2017 each amount is added to.
                    Dim f11_Y304 As Decimal = Refer2("様式Y11", "Y304", "年度 = '" & new_tb1_年度 & "' And 都道府県番号 = " & new_tb1_都道府県番号 & " And 保険者番号 = " & new_tb1_保険者番号 & " And DIV = 7", "")
                    Dim f11_Y316 As Decimal = Refer2("様式Y11", "Y316", "年度 = '" & new_tb1_年度 & "' And 都道府県番号 = " & new_tb1_都道府県番号 & " And 保険者番号 = " & new_tb1_保険者番号 & " And DIV = 7", "")
                    Dim f11_Y317 As Decimal = Refer2("様式Y11", "Y317", "年度 = '" & new_tb1_年度 & "' And 都道府県番号 = " & new_tb1_都道府県番号 & " And 保険者番号 = " & new_tb1_保険者番号 & " And DIV = 7", "")
                    Dim f11_Y404 As Decimal = Refer2("様式Y11", "Y404", "年度 = '" & new_tb1_年度 & "' And 都道府県番号 = " & new_tb1_都道府県番号 & " And 保険者番号 = " & new_tb1_保険者番号 & " And DIV = 7", "")
                    Dim f11_Y416 As Decimal = Refer2("様式Y11", "Y416", "年度 = '" & new_tb1_年度 & "' And 都道府県番号 = " & new_tb1_都道府県番号 & " And 保険者番号 = " & new_tb1_保険者番号 & " And DIV = 7", "")
                    Dim f11_Y417 As Decimal = Refer2("様式Y11", "Y417", "年度 = '" & new_tb1_年度 & "' And 都道府県番号 = " & new_tb1_都道府県番号 & " And 保険者番号 = " & new_tb1_保険者番号 & " And DIV = 7", "")
                    Dim f11_Y504 As Decimal = Refer2("様式Y11", "Y504", "年度 = '" & new_tb1_年度 & "' And 都道府県番号 = " & new_tb1_都道府県番号 & " And 保険者番号 = " & new_tb1_保険者番号 & " And DIV = 7", "")
                    Dim f11_Y516 As Decimal = Refer2("様式Y11", "Y516", "年度 = '" & new_tb1_年度 & "' And 都道府県番号 = " & new_tb1_都道府県番号 & " And 保険者番号 = " & new_tb1_保険者番号 & " And DIV = 7", "")
                    Dim f11_Y517 As Decimal = Refer2("様式Y11", "Y517", "年度 = '" & new_tb1_年度 & "' And 都道府県番号 = " & new_tb1_都道府県番号 & " And 保険者番号 = " & new_tb1_保険者番号 & " And DIV = 7", "")
                    Dim f11_Y604 As Decimal = Refer2("様式Y11", "Y604", "年度 = '" & new_tb1_年度 & "' And 都道府県番号 = " & new_tb1_都道府県番号 & " And 保険者番号 = " & new_tb1_保険者番号 & " And DIV = 7", "")
                    Dim f11_Y616 As Decimal = Refer2("様式Y11", "Y616", "年度 = '" & new_tb1_年度 & "' And 都道府県番号 = " & new_tb1_都道府県番号 & " And 保険者番号 = " & new_tb1_保険者番号 & " And DIV = 7", "")
                    Dim f11_Y617 As Decimal = Refer2("様式Y11", "Y617", "年度 = '" & new_tb1_年度 & "' And 都道府県番号 = " & new_tb1_都道府県番号 & " And 保険者番号 = " & new_tb1_保険者番号 & " And DIV = 7", "")
                    Dim f11_Y704 As Decimal = Refer2("様式Y11", "Y704", "年度 = '" & new_tb1_年度 & "' And 都道府県番号 = " & new_tb1_都道府県番号 & " And 保険者番号 = " & new_tb1_保険者番号 & " And DIV = 7", "")
                    Dim f11_Y716 As Decimal = Refer2("様式Y11", "Y716", "年度 = '" & new_tb1_年度 & "' And 都道府県番号 = " & new_tb1_都道府県番号 & " And 保険者番号 = " & new_tb1_保険者番号 & " And DIV = 7", "")
                    Dim f11_Y717 As Decimal = Refer2("様式Y11", "Y717", "年度 = '" & new_tb1_年度 & "' And 都道府県番号 = " & new_tb1_都道府県番号 & " And 保険者番号 = " & new_tb1_保険者番号 & " And DIV = 7", "")
                    Dim f11_Y804 As Decimal = Refer2("様式Y11", "Y804", "年度 = '" & new_tb1_年度 & "' And 都道府県番号 = " & new_tb1_都道府県番号 & " And 保険者番号 = " & new_tb1_保険者番号 & " And DIV = 7", "")
                    Dim f11_Y816 As Decimal = Refer2("様式Y11", "Y816", "年度 = '" & new_tb1_年度 & "' And 都道府県番号 = " & new_tb1_都道府県番号 & " And 保険者番号 = " & new_tb1_保険者番号 & " And DIV = 7", "")
                    Dim f11_Y817 As Decimal = Refer2("様式Y11", "Y817", "年度 = '" & new_tb1_年度 & "' And 都道府県番号 = " & new_tb1_都道府県番号 & " And 保険者番号 = " & new_tb1_保険者番号 & " And DIV = 7", "")
                    Dim f11_Y904 As Decimal = Refer2("様式Y11", "Y904", "年度 = '" & new_tb1_年度 & "' And 都道府県番号 = " & new_tb1_都道府県番号 & " And 保険者番号 = " & new_tb1_保険者番号 & " And DIV = 7", "")
                    Dim f11_Y916 As Decimal = Refer2("様式Y11", "Y916", "年度 = '" & new_tb1_年度 & "' And 都道府県番号 = " & new_tb1_都道府県番号 & " And 保険者番号 = " & new_tb1_保険者番号 & " And DIV = 7", "")
                    Dim f11_Y917 As Decimal = Refer2("様式Y11", "Y917", "年度 = '" & new_tb1_年度 & "' And 都道府県番号 = " & new_tb1_都道府県番号 & " And 保険者番号 = " & new_tb1_保険者番号 & " And DIV = 7", "")

                    ' A 様式Y11 block's count is included only when its code is 1 or 3. For example,
                    ' Y302 = 3 with Y301 = 5 gives 5, while Y302 = 2 gives 0.
                    Dim y700 As Decimal = If(f11_Y302 = 1 Or f11_Y302 = 3, f11_Y301, 0)
                    Dim y800 As Decimal = If(f11_Y402 = 1 Or f11_Y402 = 3, f11_Y401, 0)
                    Dim y900 As Decimal = If(f11_Y502 = 1 Or f11_Y502 = 3, f11_Y501, 0)
                    Dim y1100 As Decimal = If(f11_Y602 = 1 Or f11_Y602 = 3, f11_Y601, 0)
                    Dim y1200 As Decimal = If(f11_Y702 = 1 Or f11_Y702 = 3, f11_Y701, 0)
                    Dim y1400 As Decimal = If(f11_Y802 = 1 Or f11_Y802 = 3, f11_Y801, 0)
                    Dim y1600 As Decimal = If(f11_Y902 = 1 Or f11_Y902 = 3, f11_Y901, 0)
                    ' The same rule for this table's six blocks: for example, Y1002 = 1 and Y1001
                    ' = 4 gives 4, and a code of 4 gives 0.
                    Dim y1001 As Decimal = If(tb1_Y1002 = 1 Or tb1_Y1002 = 3, tb1_Y1001, 0)
                    Dim y1101 As Decimal = If(tb1_Y1102 = 1 Or tb1_Y1102 = 3, tb1_Y1101, 0)
                    Dim y1201 As Decimal = If(tb1_Y1202 = 1 Or tb1_Y1202 = 3, tb1_Y1201, 0)
                    Dim y1301 As Decimal = If(tb1_Y1302 = 1 Or tb1_Y1302 = 3, tb1_Y1301, 0)
                    Dim y1401 As Decimal = If(tb1_Y1402 = 1 Or tb1_Y1402 = 3, tb1_Y1401, 0)
                    Dim y1501 As Decimal = If(tb1_Y1502 = 1 Or tb1_Y1502 = 3, tb1_Y1501, 0)

                    ' Maps the code to its label. Any code other than 1 to 4 (including 0) gives
                    ' an empty string, which is still written to Y1003.
                    Dim new_tb1_Y1003 As String = If(tb1_Y1002 = 1, "１号現物", If(tb1_Y1002 = 2, "１号償還払", If(tb1_Y1002 = 3, "２号現物", If(tb1_Y1002 = 4, "２号償還払", ""))))
                    ' The classification comes from the shared 様式Y11 Y102 value and this block's
                    ' code. Later steps only act on results 1 to 4; any other result gives the
                    ' empty label, a rate of 0, an amount of 0, and no share in Y1716 to Y2017.
                    Dim new_tb1_Y1004 As Decimal = CalculateRemark1Variant1232(f11_Y102, tb1_Y1002)
                    ' Label for the classification, written to Y1005, using the same 1 to 4
                    ' mapping shape as the code label.
                    Dim new_tb1_Y1005 As String = If(new_tb1_Y1004 = 1, "１号該当", If(new_tb1_Y1004 = 2, "１号非該当", If(new_tb1_Y1004 = 3, "２号該当", If(new_tb1_Y1004 = 4, "２号非該当", ""))))
                    ' The balance is recomputed on every run from the stored inputs. For example,
                    ' 1000 − 100 − 200 − 50 = 650.
                    Dim new_tb1_Y1009 As Decimal = tb1_Y1007 - tb1_Y1008 - tb1_Y1010 - tb1_Y1011
                    ' Rate choice, in order: a row with 入力フラグ = 1 keeps its stored Y1014; classes
                    ' 1 and 3 look up TBL02 by TBL01 = rounded Y1006 and the row's 年度; classes 2
                    ' and 4 use 1; anything else uses 0. The result is always rounded to four
                    ' decimals, even a stored value.
                    Dim new_tb1_Y1014 As Decimal = _commonHelper.Round(If(new_tb1_入力フラグ = 1, dr("tb1_Y1014"), If(new_tb1_Y1004 = 1 Or new_tb1_Y1004 = 3, Refer2("様式Y1TBL023", "TBL02", "TBL01 = " & tb1_Y1006 & " And NENDO = '" & new_tb1_年度 & "'", ""), If(new_tb1_Y1004 = 2 Or new_tb1_Y1004 = 4, 1, 0))), 4, enmRoundType.ROUND_OFF)
                    ' Classes 1 and 3 apply the rate to (x07 − x10) and round down at zero digits:
                    ' for example, (1000 − 200) × 0.9 = 720. Classes 2 and 4 take x07 − x10
                    ' unchanged, which is 800 here. Other classes give 0. This value must exist
                    ' before x17 is computed on the next line.
                    Dim new_tb1_Y1016 As Decimal = If(new_tb1_Y1004 = 1 Or new_tb1_Y1004 = 3, _commonHelper.Round((tb1_Y1007 - tb1_Y1010) * new_tb1_Y1014, 0, enmRoundType.ROUND_DOWN), If(new_tb1_Y1004 = 2 Or new_tb1_Y1004 = 4, tb1_Y1007 - tb1_Y1010, 0))
                    ' x17 depends on the classification, the raw x07, x10 and x12, and the x16
                    ' just computed. So x16 must be computed first.
                    Dim new_tb1_Y1017 As Decimal = CalculateRemark3Variant1232(new_tb1_Y1004, tb1_Y1007, tb1_Y1010, tb1_Y1012, new_tb1_Y1016)
                    ' Block Y11xx repeats the Y10xx steps on its own columns but shares f11_Y102
                    ' and 入力フラグ. Blocks Y12xx to Y15xx below do the same.
                    Dim new_tb1_Y1103 As String = If(tb1_Y1102 = 1, "１号現物", If(tb1_Y1102 = 2, "１号償還払", If(tb1_Y1102 = 3, "２号現物", If(tb1_Y1102 = 4, "２号償還払", ""))))
                    Dim new_tb1_Y1104 As Decimal = CalculateRemark1Variant1232(f11_Y102, tb1_Y1102)
                    Dim new_tb1_Y1105 As String = If(new_tb1_Y1104 = 1, "１号該当", If(new_tb1_Y1104 = 2, "１号非該当", If(new_tb1_Y1104 = 3, "２号該当", If(new_tb1_Y1104 = 4, "２号非該当", ""))))
                    Dim new_tb1_Y1109 As Decimal = tb1_Y1107 - tb1_Y1108 - tb1_Y1110 - tb1_Y1111
                    Dim new_tb1_Y1114 As Decimal = _commonHelper.Round(If(new_tb1_入力フラグ = 1, dr("tb1_Y1114"), If(new_tb1_Y1104 = 1 Or new_tb1_Y1104 = 3, Refer2("様式Y1TBL023", "TBL02", "TBL01 = " & tb1_Y1106 & " And NENDO = '" & new_tb1_年度 & "'", ""), If(new_tb1_Y1104 = 2 Or new_tb1_Y1104 = 4, 1, 0))), 4, enmRoundType.ROUND_OFF)
                    Dim new_tb1_Y1116 As Decimal = If(new_tb1_Y1104 = 1 Or new_tb1_Y1104 = 3, _commonHelper.Round((tb1_Y1107 - tb1_Y1110) * new_tb1_Y1114, 0, enmRoundType.ROUND_DOWN), If(new_tb1_Y1104 = 2 Or new_tb1_Y1104 = 4, tb1_Y1107 - tb1_Y1110, 0))
                    Dim new_tb1_Y1117 As Decimal = CalculateRemark3Variant1232(new_tb1_Y1104, tb1_Y1107, tb1_Y1110, tb1_Y1112, new_tb1_Y1116)
                    Dim new_tb1_Y1203 As String = If(tb1_Y1202 = 1, "１号現物", If(tb1_Y1202 = 2, "１号償還払", If(tb1_Y1202 = 3, "２号現物", If(tb1_Y1202 = 4, "２号償還払", ""))))
                    Dim new_tb1_Y1204 As Decimal = CalculateRemark1Variant1232(f11_Y102, tb1_Y1202)
                    Dim new_tb1_Y1205 As String = If(new_tb1_Y1204 = 1, "１号該当", If(new_tb1_Y1204 = 2, "１号非該当", If(new_tb1_Y1204 = 3, "２号該当", If(new_tb1_Y1204 = 4, "２号非該当", ""))))
                    Dim new_tb1_Y1209 As Decimal = tb1_Y1207 - tb1_Y1208 - tb1_Y1210 - tb1_Y1211
                    Dim new_tb1_Y1214 As Decimal = _commonHelper.Round(If(new_tb1_入力フラグ = 1, dr("tb1_Y1214"), If(new_tb1_Y1204 = 1 Or new_tb1_Y1204 = 3, Refer2("様式Y1TBL023", "TBL02", "TBL01 = " & tb1_Y1206 & " And NENDO = '" & new_tb1_年度 & "'", ""), If(new_tb1_Y1204 = 2 Or new_tb1_Y1204 = 4, 1, 0))), 4, enmRoundType.ROUND_OFF)
                    Dim new_tb1_Y1216 As Decimal = If(new_tb1_Y1204 = 1 Or new_tb1_Y1204 = 3, _commonHelper.Round((tb1_Y1207 - tb1_Y1210) * new_tb1_Y1214, 0, enmRoundType.ROUND_DOWN), If(new_tb1_Y1204 = 2 Or new_tb1_Y1204 = 4, tb1_Y1207 - tb1_Y1210, 0))
                    Dim new_tb1_Y1217 As Decimal = CalculateRemark3Variant1232(new_tb1_Y1204, tb1_Y1207, tb1_Y1210, tb1_Y1212, new_tb1_Y1216)
                    Dim new_tb1_Y1303 As String = If(tb1_Y1302 = 1, "１号現物", If(tb1_Y1302 = 2, "１号償還払", If(tb1_Y1302 = 3, "２号現物", If(tb1_Y1302 = 4, "２号償還払", ""))))
                    Dim new_tb1_Y1304 As Decimal = CalculateRemark1Variant1232(f11_Y102, tb1_Y1302)
                    Dim new_tb1_Y1305 As String = If(new_tb1_Y1304 = 1, "１号該当", If(new_tb1_Y1304 = 2, "１号非該当", If(new_tb1_Y1304 = 3, "２号該当", If(new_tb1_Y1304 = 4, "２号非該当", ""))))
                    Dim new_tb1_Y1309 As Decimal = tb1_Y1307 - tb1_Y1308 - tb1_Y1310 - tb1_Y1311
                    Dim new_tb1_Y1314 As Decimal = _commonHelper.Round(If(new_tb1_入力フラグ = 1, dr("tb1_Y1314"), If(new_tb1_Y1304 = 1 Or new_tb1_Y1304 = 3, Refer2("様式Y1TBL023", "TBL02", "TBL01 = " & tb1_Y1306 & " And NENDO = '" & new_tb1_年度 & "'", ""), If(new_tb1_Y1304 = 2 Or new_tb1_Y1304 = 4, 1, 0))), 4, enmRoundType.ROUND_OFF)
                    Dim new_tb1_Y1316 As Decimal = If(new_tb1_Y1304 = 1 Or new_tb1_Y1304 = 3, _commonHelper.Round((tb1_Y1307 - tb1_Y1310) * new_tb1_Y1314, 0, enmRoundType.ROUND_DOWN), If(new_tb1_Y1304 = 2 Or new_tb1_Y1304 = 4, tb1_Y1307 - tb1_Y1310, 0))
                    Dim new_tb1_Y1317 As Decimal = CalculateRemark3Variant1232(new_tb1_Y1304, tb1_Y1307, tb1_Y1310, tb1_Y1312, new_tb1_Y1316)
                    Dim new_tb1_Y1403 As String = If(tb1_Y1402 = 1, "１号現物", If(tb1_Y1402 = 2, "１号償還払", If(tb1_Y1402 = 3, "２号現物", If(tb1_Y1402 = 4, "２号償還払", ""))))
                    Dim new_tb1_Y1404 As Decimal = CalculateRemark1Variant1232(f11_Y102, tb1_Y1402)
                    Dim new_tb1_Y1405 As String = If(new_tb1_Y1404 = 1, "１号該当", If(new_tb1_Y1404 = 2, "１号非該当", If(new_tb1_Y1404 = 3, "２号該当", If(new_tb1_Y1404 = 4, "２号非該当", ""))))
                    Dim new_tb1_Y1409 As Decimal = tb1_Y1407 - tb1_Y1408 - tb1_Y1410 - tb1_Y1411
                    Dim new_tb1_Y1414 As Decimal = _commonHelper.Round(If(new_tb1_入力フラグ = 1, dr("tb1_Y1414"), If(new_tb1_Y1404 = 1 Or new_tb1_Y1404 = 3, Refer2("様式Y1TBL023", "TBL02", "TBL01 = " & tb1_Y1406 & " And NENDO = '" & new_tb1_年度 & "'", ""), If(new_tb1_Y1404 = 2 Or new_tb1_Y1404 = 4, 1, 0))), 4, enmRoundType.ROUND_OFF)
                    Dim new_tb1_Y1416 As Decimal = If(new_tb1_Y1404 = 1 Or new_tb1_Y1404 = 3, _commonHelper.Round((tb1_Y1407 - tb1_Y1410) * new_tb1_Y1414, 0, enmRoundType.ROUND_DOWN), If(new_tb1_Y1404 = 2 Or new_tb1_Y1404 = 4, tb1_Y1407 - tb1_Y1410, 0))
                    Dim new_tb1_Y1417 As Decimal = CalculateRemark3Variant1232(new_tb1_Y1404, tb1_Y1407, tb1_Y1410, tb1_Y1412, new_tb1_Y1416)
                    Dim new_tb1_Y1503 As String = If(tb1_Y1502 = 1, "１号現物", If(tb1_Y1502 = 2, "１号償還払", If(tb1_Y1502 = 3, "２号現物", If(tb1_Y1502 = 4, "２号償還払", ""))))
                    Dim new_tb1_Y1504 As Decimal = CalculateRemark1Variant1232(f11_Y102, tb1_Y1502)
                    Dim new_tb1_Y1505 As String = If(new_tb1_Y1504 = 1, "１号該当", If(new_tb1_Y1504 = 2, "１号非該当", If(new_tb1_Y1504 = 3, "２号該当", If(new_tb1_Y1504 = 4, "２号非該当", ""))))
                    Dim new_tb1_Y1509 As Decimal = tb1_Y1507 - tb1_Y1508 - tb1_Y1510 - tb1_Y1511
                    Dim new_tb1_Y1514 As Decimal = _commonHelper.Round(If(new_tb1_入力フラグ = 1, dr("tb1_Y1514"), If(new_tb1_Y1504 = 1 Or new_tb1_Y1504 = 3, Refer2("様式Y1TBL023", "TBL02", "TBL01 = " & tb1_Y1506 & " And NENDO = '" & new_tb1_年度 & "'", ""), If(new_tb1_Y1504 = 2 Or new_tb1_Y1504 = 4, 1, 0))), 4, enmRoundType.ROUND_OFF)
                    Dim new_tb1_Y1516 As Decimal = If(new_tb1_Y1504 = 1 Or new_tb1_Y1504 = 3, _commonHelper.Round((tb1_Y1507 - tb1_Y1510) * new_tb1_Y1514, 0, enmRoundType.ROUND_DOWN), If(new_tb1_Y1504 = 2 Or new_tb1_Y1504 = 4, tb1_Y1507 - tb1_Y1510, 0))
                    Dim new_tb1_Y1517 As Decimal = CalculateRemark3Variant1232(new_tb1_Y1504, tb1_Y1507, tb1_Y1510, tb1_Y1512, new_tb1_Y1516)
                    ' Y1601 totals the counts kept by the code-1-or-3 rule: seven 様式Y11 blocks
                    ' plus six blocks of this row. For example, counts 5 and 4 kept and all others
                    ' dropped give 9.
                    Dim new_tb1_Y1601 As Decimal = y700 + y800 + y900 + y1100 + y1200 + y1400 + y1600 + y1001 + y1101 + y1201 + y1301 + y1401 + y1501
                    ' Refer2 is passed an expression that adds seven 様式Y11 columns, so the
                    ' database returns their sum. This row's six x07 values are then added in VB.
                    Dim new_tb1_Y1607 As Decimal = Refer2("様式Y11", "Y307+Y407+Y507+Y607+Y707+Y807+Y907", "年度 = '" & new_tb1_年度 & "' And 都道府県番号 = " & new_tb1_都道府県番号 & " And 保険者番号 = " & new_tb1_保険者番号 & " And DIV = 7", "") + tb1_Y1007 + tb1_Y1107 + tb1_Y1207 + tb1_Y1307 + tb1_Y1407 + tb1_Y1507
                    Dim new_tb1_Y1608 As Decimal = Refer2("様式Y11", "Y308+Y408+Y508+Y608+Y708+Y808+Y908", "年度 = '" & new_tb1_年度 & "' And 都道府県番号 = " & new_tb1_都道府県番号 & " And 保険者番号 = " & new_tb1_保険者番号 & " And DIV = 7", "") + tb1_Y1008 + tb1_Y1108 + tb1_Y1208 + tb1_Y1308 + tb1_Y1408 + tb1_Y1508
                    ' Uses the freshly recomputed x09 balances rather than the stored ones, so
                    ' Y1609 always agrees with the Y1x09 values written in the same UPDATE.
                    Dim new_tb1_Y1609 As Decimal = Refer2("様式Y11", "Y309+Y409+Y509+Y609+Y709+Y809+Y909", "年度 = '" & new_tb1_年度 & "' And 都道府県番号 = " & new_tb1_都道府県番号 & " And 保険者番号 = " & new_tb1_保険者番号 & " And DIV = 7", "") + new_tb1_Y1009 + new_tb1_Y1109 + new_tb1_Y1209 + new_tb1_Y1309 + new_tb1_Y1409 + new_tb1_Y1509
                    Dim new_tb1_Y1610 As Decimal = Refer2("様式Y11", "Y310+Y410+Y510+Y610+Y710+Y810+Y910", "年度 = '" & new_tb1_年度 & "' And 都道府県番号 = " & new_tb1_都道府県番号 & " And 保険者番号 = " & new_tb1_保険者番号 & " And DIV = 7", "") + tb1_Y1010 + tb1_Y1110 + tb1_Y1210 + tb1_Y1310 + tb1_Y1410 + tb1_Y1510
                    Dim new_tb1_Y1611 As Decimal = Refer2("様式Y11", "Y311+Y411+Y511+Y611+Y711+Y811+Y911", "年度 = '" & new_tb1_年度 & "' And 都道府県番号 = " & new_tb1_都道府県番号 & " And 保険者番号 = " & new_tb1_保険者番号 & " And DIV = 7", "") + tb1_Y1011 + tb1_Y1111 + tb1_Y1211 + tb1_Y1311 + tb1_Y1411 + tb1_Y1511
                    Dim new_tb1_Y1612 As Decimal = Refer2("様式Y11", "Y312+Y412+Y512+Y612+Y712+Y812+Y912", "年度 = '" & new_tb1_年度 & "' And 都道府県番号 = " & new_tb1_都道府県番号 & " And 保険者番号 = " & new_tb1_保険者番号 & " And DIV = 7", "") + tb1_Y1012 + tb1_Y1112 + tb1_Y1212 + tb1_Y1312 + tb1_Y1412 + tb1_Y1512
                    ' Y1616 and Y1617 likewise add the x16 and x17 values computed above to the
                    ' 様式Y11 sums.
                    Dim new_tb1_Y1616 As Decimal = Refer2("様式Y11", "Y316+Y416+Y516+Y616+Y716+Y816+Y916", "年度 = '" & new_tb1_年度 & "' And 都道府県番号 = " & new_tb1_都道府県番号 & " And 保険者番号 = " & new_tb1_保険者番号 & " And DIV = 7", "") + new_tb1_Y1016 + new_tb1_Y1116 + new_tb1_Y1216 + new_tb1_Y1316 + new_tb1_Y1416 + new_tb1_Y1516
                    Dim new_tb1_Y1617 As Decimal = Refer2("様式Y11", "Y317+Y417+Y517+Y617+Y717+Y817+Y917", "年度 = '" & new_tb1_年度 & "' And 都道府県番号 = " & new_tb1_都道府県番号 & " And 保険者番号 = " & new_tb1_保険者番号 & " And DIV = 7", "") + new_tb1_Y1017 + new_tb1_Y1117 + new_tb1_Y1217 + new_tb1_Y1317 + new_tb1_Y1417 + new_tb1_Y1517
                    ' Text columns that are NULL become empty strings. Other text passes through
                    ' unchanged, apart from quote doubling, when it is written back.
                    Dim tb1_Y1000 As String = If(IsDBNull(dr("tb1_Y1000")), "", dr("tb1_Y1000"))
                    Dim tb1_Y1100 As String = If(IsDBNull(dr("tb1_Y1100")), "", dr("tb1_Y1100"))
                    Dim tb1_Y1200 As String = If(IsDBNull(dr("tb1_Y1200")), "", dr("tb1_Y1200"))
                    Dim tb1_Y1300 As String = If(IsDBNull(dr("tb1_Y1300")), "", dr("tb1_Y1300"))
                    Dim tb1_Y1400 As String = If(IsDBNull(dr("tb1_Y1400")), "", dr("tb1_Y1400"))
                    Dim tb1_Y1500 As String = If(IsDBNull(dr("tb1_Y1500")), "", dr("tb1_Y1500"))

                    ' A fresh UPDATE string is built for each row, reusing the SQL variable that
                    ' held the SELECT. The SELECT has already run, so overwriting it is harmless.
                    SQL = "UPDATE 様式Y12 SET "
                    ' Labels are written between single quotes. They come only from the fixed
                    ' strings above, so they carry no embedded quotes.
                    SQL &= " Y1003 =  " & "'" & new_tb1_Y1003 & "'"
                    SQL &= ",Y1004 =  " & new_tb1_Y1004
                    SQL &= ",Y1005 =  " & "'" & new_tb1_Y1005 & "'"
                    SQL &= ",Y1009 =  " & new_tb1_Y1009
                    ' For rows with 入力フラグ = 1 the stored Y1014 is written back, rounded to four
                    ' decimals.
                    SQL &= ",Y1014 =  " & new_tb1_Y1014
                    SQL &= ",Y1016 =  " & new_tb1_Y1016
                    SQL &= ",Y1017 =  " & new_tb1_Y1017
                    SQL &= ",Y1103 =  " & "'" & new_tb1_Y1103 & "'"
                    SQL &= ",Y1104 =  " & new_tb1_Y1104
                    SQL &= ",Y1105 =  " & "'" & new_tb1_Y1105 & "'"
                    SQL &= ",Y1109 =  " & new_tb1_Y1109
                    SQL &= ",Y1114 =  " & new_tb1_Y1114
                    SQL &= ",Y1116 =  " & new_tb1_Y1116
                    SQL &= ",Y1117 =  " & new_tb1_Y1117
                    SQL &= ",Y1203 =  " & "'" & new_tb1_Y1203 & "'"
                    SQL &= ",Y1204 =  " & new_tb1_Y1204
                    SQL &= ",Y1205 =  " & "'" & new_tb1_Y1205 & "'"
                    SQL &= ",Y1209 =  " & new_tb1_Y1209
                    SQL &= ",Y1214 =  " & new_tb1_Y1214
                    SQL &= ",Y1216 =  " & new_tb1_Y1216
                    SQL &= ",Y1217 =  " & new_tb1_Y1217
                    SQL &= ",Y1303 =  " & "'" & new_tb1_Y1303 & "'"
                    SQL &= ",Y1304 =  " & new_tb1_Y1304
                    SQL &= ",Y1305 =  " & "'" & new_tb1_Y1305 & "'"
                    SQL &= ",Y1309 =  " & new_tb1_Y1309
                    SQL &= ",Y1314 =  " & new_tb1_Y1314
                    SQL &= ",Y1316 =  " & new_tb1_Y1316
                    SQL &= ",Y1317 =  " & new_tb1_Y1317
                    SQL &= ",Y1403 =  " & "'" & new_tb1_Y1403 & "'"
                    SQL &= ",Y1404 =  " & new_tb1_Y1404
                    SQL &= ",Y1405 =  " & "'" & new_tb1_Y1405 & "'"
                    SQL &= ",Y1409 =  " & new_tb1_Y1409
                    SQL &= ",Y1414 =  " & new_tb1_Y1414
                    SQL &= ",Y1416 =  " & new_tb1_Y1416
                    SQL &= ",Y1417 =  " & new_tb1_Y1417
                    SQL &= ",Y1503 =  " & "'" & new_tb1_Y1503 & "'"
                    SQL &= ",Y1504 =  " & new_tb1_Y1504
                    SQL &= ",Y1505 =  " & "'" & new_tb1_Y1505 & "'"
                    SQL &= ",Y1509 =  " & new_tb1_Y1509
                    SQL &= ",Y1514 =  " & new_tb1_Y1514
                    SQL &= ",Y1516 =  " & new_tb1_Y1516
                    SQL &= ",Y1517 =  " & new_tb1_Y1517
                    ' Totals are written together with the block values they were built from, so a
                    ' row is never left with mismatched blocks and totals.
                    SQL &= ",Y1601 =  " & new_tb1_Y1601
                    SQL &= ",Y1607 =  " & new_tb1_Y1607
                    SQL &= ",Y1608 =  " & new_tb1_Y1608
                    SQL &= ",Y1609 =  " & new_tb1_Y1609
                    SQL &= ",Y1610 =  " & new_tb1_Y1610
                    SQL &= ",Y1611 =  " & new_tb1_Y1611
                    SQL &= ",Y1612 =  " & new_tb1_Y1612
                    SQL &= ",Y1616 =  " & new_tb1_Y1616
                    SQL &= ",Y1617 =  " & new_tb1_Y1617
                    ' Y1716 adds the x16 amount of every block whose class is 1: 様式Y11 blocks are
                    ' judged by their x04, and this table's blocks by the new x04. For example,
                    ' Y1004 = 1 with Y1016 = 720 adds 720 here and nothing to Y1816, Y1916 or
                    ' Y2016.
                    SQL &= ",Y1716 =  " & If(f11_Y304 = 1, f11_Y316, 0) _
                                        + If(f11_Y404 = 1, f11_Y416, 0) _
                                        + If(f11_Y504 = 1, f11_Y516, 0) _
                                        + If(f11_Y604 = 1, f11_Y616, 0) _
                                        + If(f11_Y704 = 1, f11_Y716, 0) _
                                        + If(f11_Y804 = 1, f11_Y816, 0) _
                                        + If(f11_Y904 = 1, f11_Y916, 0) _
                                        + If(new_tb1_Y1004 = 1, new_tb1_Y1016, 0) _
                                        + If(new_tb1_Y1104 = 1, new_tb1_Y1116, 0) _
                                        + If(new_tb1_Y1204 = 1, new_tb1_Y1216, 0) _
                                        + If(new_tb1_Y1304 = 1, new_tb1_Y1316, 0) _
                                        + If(new_tb1_Y1404 = 1, new_tb1_Y1416, 0) _
                                        + If(new_tb1_Y1504 = 1, new_tb1_Y1516, 0)
                    ' Y1717 is the same split for class 1, but it adds x17 amounts instead of x16.
                    SQL &= ",Y1717 =  " & If(f11_Y304 = 1, f11_Y317, 0) _
                                        + If(f11_Y404 = 1, f11_Y417, 0) _
                                        + If(f11_Y504 = 1, f11_Y517, 0) _
                                        + If(f11_Y604 = 1, f11_Y617, 0) _
                                        + If(f11_Y704 = 1, f11_Y717, 0) _
                                        + If(f11_Y804 = 1, f11_Y817, 0) _
                                        + If(f11_Y904 = 1, f11_Y917, 0) _
                                        + If(new_tb1_Y1004 = 1, new_tb1_Y1017, 0) _
                                        + If(new_tb1_Y1104 = 1, new_tb1_Y1117, 0) _
                                        + If(new_tb1_Y1204 = 1, new_tb1_Y1217, 0) _
                                        + If(new_tb1_Y1304 = 1, new_tb1_Y1317, 0) _
                                        + If(new_tb1_Y1404 = 1, new_tb1_Y1417, 0) _
                                        + If(new_tb1_Y1504 = 1, new_tb1_Y1517, 0)
                    ' Y1816 and Y1817 collect class 2 in the same way.
                    SQL &= ",Y1816 =  " & If(f11_Y304 = 2, f11_Y316, 0) _
                                        + If(f11_Y404 = 2, f11_Y416, 0) _
                                        + If(f11_Y504 = 2, f11_Y516, 0) _
                                        + If(f11_Y604 = 2, f11_Y616, 0) _
                                        + If(f11_Y704 = 2, f11_Y716, 0) _
                                        + If(f11_Y804 = 2, f11_Y816, 0) _
                                        + If(f11_Y904 = 2, f11_Y916, 0) _
                                        + If(new_tb1_Y1004 = 2, new_tb1_Y1016, 0) _
                                        + If(new_tb1_Y1104 = 2, new_tb1_Y1116, 0) _
                                        + If(new_tb1_Y1204 = 2, new_tb1_Y1216, 0) _
                                        + If(new_tb1_Y1304 = 2, new_tb1_Y1316, 0) _
                                        + If(new_tb1_Y1404 = 2, new_tb1_Y1416, 0) _
                                        + If(new_tb1_Y1504 = 2, new_tb1_Y1516, 0)
                    SQL &= ",Y1817 =  " & If(f11_Y304 = 2, f11_Y317, 0) _
                                        + If(f11_Y404 = 2, f11_Y417, 0) _
                                        + If(f11_Y504 = 2, f11_Y517, 0) _
                                        + If(f11_Y604 = 2, f11_Y617, 0) _
                                        + If(f11_Y704 = 2, f11_Y717, 0) _
                                        + If(f11_Y804 = 2, f11_Y817, 0) _
                                        + If(f11_Y904 = 2, f11_Y917, 0) _
                                        + If(new_tb1_Y1004 = 2, new_tb1_Y1017, 0) _
                                        + If(new_tb1_Y1104 = 2, new_tb1_Y1117, 0) _
                                        + If(new_tb1_Y1204 = 2, new_tb1_Y1217, 0) _
                                        + If(new_tb1_Y1304 = 2, new_tb1_Y1317, 0) _
                                        + If(new_tb1_Y1404 = 2, new_tb1_Y1417, 0) _
                                        + If(new_tb1_Y1504 = 2, new_tb1_Y1517, 0)
                    ' Y1916 and Y1917 collect class 3.
                    SQL &= ",Y1916 =  " & If(f11_Y304 = 3, f11_Y316, 0) _
                                        + If(f11_Y404 = 3, f11_Y416, 0) _
                                        + If(f11_Y504 = 3, f11_Y516, 0) _
                                        + If(f11_Y604 = 3, f11_Y616, 0) _
                                        + If(f11_Y704 = 3, f11_Y716, 0) _
                                        + If(f11_Y804 = 3, f11_Y816, 0) _
                                        + If(f11_Y904 = 3, f11_Y916, 0) _
                                        + If(new_tb1_Y1004 = 3, new_tb1_Y1016, 0) _
                                        + If(new_tb1_Y1104 = 3, new_tb1_Y1116, 0) _
                                        + If(new_tb1_Y1204 = 3, new_tb1_Y1216, 0) _
                                        + If(new_tb1_Y1304 = 3, new_tb1_Y1316, 0) _
                                        + If(new_tb1_Y1404 = 3, new_tb1_Y1416, 0) _
                                        + If(new_tb1_Y1504 = 3, new_tb1_Y1516, 0)
                    SQL &= ",Y1917 =  " & If(f11_Y304 = 3, f11_Y317, 0) _
                                        + If(f11_Y404 = 3, f11_Y417, 0) _
                                        + If(f11_Y504 = 3, f11_Y517, 0) _
                                        + If(f11_Y604 = 3, f11_Y617, 0) _
                                        + If(f11_Y704 = 3, f11_Y717, 0) _
                                        + If(f11_Y804 = 3, f11_Y817, 0) _
                                        + If(f11_Y904 = 3, f11_Y917, 0) _
                                        + If(new_tb1_Y1004 = 3, new_tb1_Y1017, 0) _
                                        + If(new_tb1_Y1104 = 3, new_tb1_Y1117, 0) _
                                        + If(new_tb1_Y1204 = 3, new_tb1_Y1217, 0) _
                                        + If(new_tb1_Y1304 = 3, new_tb1_Y1317, 0) _
                                        + If(new_tb1_Y1404 = 3, new_tb1_Y1417, 0) _
                                        + If(new_tb1_Y1504 = 3, new_tb1_Y1517, 0)
                    ' Y2016 and Y2017 collect class 4. A block whose class is outside 1 to 4 is
                    ' counted in none of the eight split columns, although its amounts still
                    ' appear in Y1616 and Y1617.
                    SQL &= ",Y2016 =  " & If(f11_Y304 = 4, f11_Y316, 0) _
                                        + If(f11_Y404 = 4, f11_Y416, 0) _
                                        + If(f11_Y504 = 4, f11_Y516, 0) _
                                        + If(f11_Y604 = 4, f11_Y616, 0) _
                                        + If(f11_Y704 = 4, f11_Y716, 0) _
                                        + If(f11_Y804 = 4, f11_Y816, 0) _
                                        + If(f11_Y904 = 4, f11_Y916, 0) _
                                        + If(new_tb1_Y1004 = 4, new_tb1_Y1016, 0) _
                                        + If(new_tb1_Y1104 = 4, new_tb1_Y1116, 0) _
                                        + If(new_tb1_Y1204 = 4, new_tb1_Y1216, 0) _
                                        + If(new_tb1_Y1304 = 4, new_tb1_Y1316, 0) _
                                        + If(new_tb1_Y1404 = 4, new_tb1_Y1416, 0) _
                                        + If(new_tb1_Y1504 = 4, new_tb1_Y1516, 0)
                    SQL &= ",Y2017 =  " & If(f11_Y304 = 4, f11_Y317, 0) _
                                        + If(f11_Y404 = 4, f11_Y417, 0) _
                                        + If(f11_Y504 = 4, f11_Y517, 0) _
                                        + If(f11_Y604 = 4, f11_Y617, 0) _
                                        + If(f11_Y704 = 4, f11_Y717, 0) _
                                        + If(f11_Y804 = 4, f11_Y817, 0) _
                                        + If(f11_Y904 = 4, f11_Y917, 0) _
                                        + If(new_tb1_Y1004 = 4, new_tb1_Y1017, 0) _
                                        + If(new_tb1_Y1104 = 4, new_tb1_Y1117, 0) _
                                        + If(new_tb1_Y1204 = 4, new_tb1_Y1217, 0) _
                                        + If(new_tb1_Y1304 = 4, new_tb1_Y1317, 0) _
                                        + If(new_tb1_Y1404 = 4, new_tb1_Y1417, 0) _
                                        + If(new_tb1_Y1504 = 4, new_tb1_Y1517, 0)
                    ' Each Y21xx total is the matching Y16xx total plus the 様式Y11 Y2xx column of
                    ' the same suffix. For example, Y2107 = Y1607 + Y207.
                    SQL &= ",Y2107 =  " & new_tb1_Y1607 + Refer2("様式Y11", "Y207", "年度 = '" & new_tb1_年度 & "' And 都道府県番号 = " & new_tb1_都道府県番号 & " And 保険者番号 = " & new_tb1_保険者番号 & " And DIV = 7", "")
                    SQL &= ",Y2108 =  " & new_tb1_Y1608 + Refer2("様式Y11", "Y208", "年度 = '" & new_tb1_年度 & "' And 都道府県番号 = " & new_tb1_都道府県番号 & " And 保険者番号 = " & new_tb1_保険者番号 & " And DIV = 7", "")
                    SQL &= ",Y2109 =  " & new_tb1_Y1609 + Refer2("様式Y11", "Y209", "年度 = '" & new_tb1_年度 & "' And 都道府県番号 = " & new_tb1_都道府県番号 & " And 保険者番号 = " & new_tb1_保険者番号 & " And DIV = 7", "")
                    SQL &= ",Y2110 =  " & new_tb1_Y1610 + Refer2("様式Y11", "Y210", "年度 = '" & new_tb1_年度 & "' And 都道府県番号 = " & new_tb1_都道府県番号 & " And 保険者番号 = " & new_tb1_保険者番号 & " And DIV = 7", "")
                    SQL &= ",Y2111 =  " & new_tb1_Y1611 + Refer2("様式Y11", "Y211", "年度 = '" & new_tb1_年度 & "' And 都道府県番号 = " & new_tb1_都道府県番号 & " And 保険者番号 = " & new_tb1_保険者番号 & " And DIV = 7", "")
                    SQL &= ",Y2112 =  " & new_tb1_Y1612 + Refer2("様式Y11", "Y212", "年度 = '" & new_tb1_年度 & "' And 都道府県番号 = " & new_tb1_都道府県番号 & " And 保険者番号 = " & new_tb1_保険者番号 & " And DIV = 7", "")
                    SQL &= ",Y2116 =  " & new_tb1_Y1616 + Refer2("様式Y11", "Y216", "年度 = '" & new_tb1_年度 & "' And 都道府県番号 = " & new_tb1_都道府県番号 & " And 保険者番号 = " & new_tb1_保険者番号 & " And DIV = 7", "")
                    SQL &= ",Y2117 =  " & new_tb1_Y1617 + Refer2("様式Y11", "Y217", "年度 = '" & new_tb1_年度 & "' And 都道府県番号 = " & new_tb1_都道府県番号 & " And 保険者番号 = " & new_tb1_保険者番号 & " And DIV = 7", "")
                    ' 省令8条 is taken from the 変更 column of 算定省令 for the row's year (NENDO),
                    ' prefecture (TCD) and insurer (HCD). Single quotes are doubled so the text
                    ' can sit inside the quoted SQL literal.
                    SQL &= ",省令8条 =  " & "'" & Replace(Refer("算定省令", "変更", "NENDO = '" & new_tb1_年度 & "' And TCD = " & new_tb1_都道府県番号 & " And HCD = " & new_tb1_保険者番号, ""), "'", "''") & "'"

                    ' The six text columns are rewritten with single quotes doubled. A text that
                    ' was NULL is stored as an empty string.
                    SQL &= ",Y1000 = '" & Replace(tb1_Y1000, "'", "''") & "'"
                    SQL &= ",Y1100 = '" & Replace(tb1_Y1100, "'", "''") & "'"
                    SQL &= ",Y1200 = '" & Replace(tb1_Y1200, "'", "''") & "'"
                    SQL &= ",Y1300 = '" & Replace(tb1_Y1300, "'", "''") & "'"
                    SQL &= ",Y1400 = '" & Replace(tb1_Y1400, "'", "''") & "'"
                    SQL &= ",Y1500 = '" & Replace(tb1_Y1500, "'", "''") & "'"

                    ' PKSEQ from the row currently under the reader picks the single row this
                    ' UPDATE changes.
                    SQL = SQL & " where PKSEQ = " & dr("tb1_PKSEQ") & ";"

                    ' Each UPDATE runs before the next Read. If a later row fails, the rows
                    ' already updated earlier in the loop are not undone by this method.
                    _database.ExecuteSql(SQL)
                Loop
            End If
            ' True is returned whether zero or many rows were updated.
            Return True
        Catch ex As Exception
            ' The original exception is kept as InnerException. The method name is put in front of
            ' the message so callers can tell which step failed.
            Throw New Exception("変Y1232更 " & ex.Message, ex)
        Finally
            ' Disposing in Finally closes the reader on success, on early return and on exception
            ' alike.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try

        Return ret
    End Function

End Class
