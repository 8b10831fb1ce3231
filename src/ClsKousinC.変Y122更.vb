' Recomputes the derived columns of each 様式Y12 row with DIV = 2 for the class's FiscalYear and
' PrefectureNumber, and writes them back one row at a time. A row is chosen either for the single
' InsurerNumber or for every insurer whose 保険者マスタ SEL is 1. For each row it fetches companion
' figures from 様式Y11 through Refer2 and classifies the six Y12 groups (Y10xx to Y15xx) with
' CalcY122Remark1. It then derives per-group amounts and sums the seven Y11 groups and the six Y12
' groups into the totals Y16xx to Y21xx. The per-group results must be computed before the totals
' that add them, and each row's UPDATE is keyed by its PKSEQ.
Imports System.Data.Odbc

Partial Public Class ClsKousinC
    ''' <summary>
    ''' gikbn1 selects the scope of rows: 0 means the InsurerNumber row only, 1 means every insurer
    ''' whose 保険者マスタ entry has SEL = 1, and any other value matches no row. The method returns True
    ''' once every selected row has been updated. Any failure is rethrown as a wrapped exception, so
    ''' a caller never receives False from a failed run.
    ''' </summary>
    Public Function 変Y122更(ByVal gikbn1 As Integer) As Boolean
        ' Starts as Nothing so the Finally block can tell whether a reader was ever opened before
        ' it disposes one.
        Dim dr As OdbcDataReader = Nothing
        ' Becomes True only after the read loop finishes, so it reports that every selected row
        ' was updated.
        Dim flg As Boolean = False
        ' sql holds the single SELECT that drives the loop, and sql2 is rebuilt for each row as
        ' that row's UPDATE statement.
        Dim sql, sql2 As String

        ' Each selected column is aliased with a tb1_ prefix, and the loop reads the fields only
        ' through these alias names. Renaming a column here means changing the matching
        ' dr("tb1_…") lookup as well.
        sql = "select "
        sql = sql & " tb1.PKSEQ as tb1_PKSEQ"
        sql = sql & ",tb1.年度 as tb1_年度"
        sql = sql & ",tb1.都道府県番号 as tb1_都道府県番号"
        sql = sql & ",tb1.保険者番号 as tb1_保険者番号"
        sql = sql & ",tb1.入力フラグ as tb1_入力フラグ"
        sql = sql & ",tb1.Y1000 as tb1_Y1000"
        sql = sql & ",tb1.Y1001 as tb1_Y1001"
        sql = sql & ",tb1.Y1002 as tb1_Y1002"
        sql = sql & ",tb1.Y1003 as tb1_Y1003"
        sql = sql & ",tb1.Y1004 as tb1_Y1004"
        sql = sql & ",tb1.Y1005 as tb1_Y1005"
        sql = sql & ",tb1.Y1006 as tb1_Y1006"
        sql = sql & ",tb1.Y1007 as tb1_Y1007"
        sql = sql & ",tb1.Y1008 as tb1_Y1008"
        sql = sql & ",tb1.Y1009 as tb1_Y1009"
        sql = sql & ",tb1.Y1010 as tb1_Y1010"
        sql = sql & ",tb1.Y1011 as tb1_Y1011"
        sql = sql & ",tb1.Y1012 as tb1_Y1012"
        sql = sql & ",tb1.Y1014 as tb1_Y1014"
        sql = sql & ",tb1.Y1016 as tb1_Y1016"
        sql = sql & ",tb1.Y1017 as tb1_Y1017"
        sql = sql & ",tb1.Y1100 as tb1_Y1100"
        sql = sql & ",tb1.Y1101 as tb1_Y1101"
        sql = sql & ",tb1.Y1102 as tb1_Y1102"
        sql = sql & ",tb1.Y1103 as tb1_Y1103"
        sql = sql & ",tb1.Y1104 as tb1_Y1104"
        sql = sql & ",tb1.Y1105 as tb1_Y1105"
        sql = sql & ",tb1.Y1106 as tb1_Y1106"
        sql = sql & ",tb1.Y1107 as tb1_Y1107"
        sql = sql & ",tb1.Y1108 as tb1_Y1108"
        sql = sql & ",tb1.Y1109 as tb1_Y1109"
        sql = sql & ",tb1.Y1110 as tb1_Y1110"
        sql = sql & ",tb1.Y1111 as tb1_Y1111"
        sql = sql & ",tb1.Y1112 as tb1_Y1112"
        sql = sql & ",tb1.Y1114 as tb1_Y1114"
        sql = sql & ",tb1.Y1116 as tb1_Y1116"
        sql = sql & ",tb1.Y1117 as tb1_Y1117"
        sql = sql & ",tb1.Y1200 as tb1_Y1200"
        sql = sql & ",tb1.Y1201 as tb1_Y1201"
        sql = sql & ",tb1.Y1202 as tb1_Y1202"
        sql = sql & ",tb1.Y1203 as tb1_Y1203"
        sql = sql & ",tb1.Y1204 as tb1_Y1204"
        sql = sql & ",tb1.Y1205 as tb1_Y1205"
        sql = sql & ",tb1.Y1206 as tb1_Y1206"
        sql = sql & ",tb1.Y1207 as tb1_Y1207"
        sql = sql & ",tb1.Y1208 as tb1_Y1208"
        sql = sql & ",tb1.Y1209 as tb1_Y1209"
        sql = sql & ",tb1.Y1210 as tb1_Y1210"
        sql = sql & ",tb1.Y1211 as tb1_Y1211"
        sql = sql & ",tb1.Y1212 as tb1_Y1212"
        sql = sql & ",tb1.Y1214 as tb1_Y1214"
        sql = sql & ",tb1.Y1216 as tb1_Y1216"
        sql = sql & ",tb1.Y1217 as tb1_Y1217"
        sql = sql & ",tb1.Y1300 as tb1_Y1300"
        sql = sql & ",tb1.Y1301 as tb1_Y1301"
        sql = sql & ",tb1.Y1302 as tb1_Y1302"
        sql = sql & ",tb1.Y1303 as tb1_Y1303"
        sql = sql & ",tb1.Y1304 as tb1_Y1304"
        sql = sql & ",tb1.Y1305 as tb1_Y1305"
        sql = sql & ",tb1.Y1306 as tb1_Y1306"
        sql = sql & ",tb1.Y1307 as tb1_Y1307"
        sql = sql & ",tb1.Y1308 as tb1_Y1308"
        sql = sql & ",tb1.Y1309 as tb1_Y1309"
        sql = sql & ",tb1.Y1310 as tb1_Y1310"
        sql = sql & ",tb1.Y1311 as tb1_Y1311"
        sql = sql & ",tb1.Y1312 as tb1_Y1312"
        sql = sql & ",tb1.Y1314 as tb1_Y1314"
        sql = sql & ",tb1.Y1316 as tb1_Y1316"
        sql = sql & ",tb1.Y1317 as tb1_Y1317"
        sql = sql & ",tb1.Y1400 as tb1_Y1400"
        sql = sql & ",tb1.Y1401 as tb1_Y1401"
        sql = sql & ",tb1.Y1402 as tb1_Y1402"
        sql = sql & ",tb1.Y1403 as tb1_Y1403"
        sql = sql & ",tb1.Y1404 as tb1_Y1404"
        sql = sql & ",tb1.Y1405 as tb1_Y1405"
        sql = sql & ",tb1.Y1406 as tb1_Y1406"
        sql = sql & ",tb1.Y1407 as tb1_Y1407"
        sql = sql & ",tb1.Y1408 as tb1_Y1408"
        sql = sql & ",tb1.Y1409 as tb1_Y1409"
        sql = sql & ",tb1.Y1410 as tb1_Y1410"
        sql = sql & ",tb1.Y1411 as tb1_Y1411"
        sql = sql & ",tb1.Y1412 as tb1_Y1412"
        sql = sql & ",tb1.Y1414 as tb1_Y1414"
        sql = sql & ",tb1.Y1416 as tb1_Y1416"
        sql = sql & ",tb1.Y1417 as tb1_Y1417"
        sql = sql & ",tb1.Y1500 as tb1_Y1500"
        sql = sql & ",tb1.Y1501 as tb1_Y1501"
        sql = sql & ",tb1.Y1502 as tb1_Y1502"
        sql = sql & ",tb1.Y1503 as tb1_Y1503"
        sql = sql & ",tb1.Y1504 as tb1_Y1504"
        sql = sql & ",tb1.Y1505 as tb1_Y1505"
        sql = sql & ",tb1.Y1506 as tb1_Y1506"
        sql = sql & ",tb1.Y1507 as tb1_Y1507"
        sql = sql & ",tb1.Y1508 as tb1_Y1508"
        sql = sql & ",tb1.Y1509 as tb1_Y1509"
        sql = sql & ",tb1.Y1510 as tb1_Y1510"
        sql = sql & ",tb1.Y1511 as tb1_Y1511"
        sql = sql & ",tb1.Y1512 as tb1_Y1512"
        sql = sql & ",tb1.Y1514 as tb1_Y1514"
        sql = sql & ",tb1.Y1516 as tb1_Y1516"
        sql = sql & ",tb1.Y1517 as tb1_Y1517"
        sql = sql & ",tb1.Y1601 as tb1_Y1601"
        sql = sql & ",tb1.Y1607 as tb1_Y1607"
        sql = sql & ",tb1.Y1608 as tb1_Y1608"
        sql = sql & ",tb1.Y1609 as tb1_Y1609"
        sql = sql & ",tb1.Y1610 as tb1_Y1610"
        sql = sql & ",tb1.Y1611 as tb1_Y1611"
        sql = sql & ",tb1.Y1612 as tb1_Y1612"
        sql = sql & ",tb1.Y1616 as tb1_Y1616"
        sql = sql & ",tb1.Y1617 as tb1_Y1617"
        sql = sql & ",tb1.Y1716 as tb1_Y1716"
        sql = sql & ",tb1.Y1717 as tb1_Y1717"
        sql = sql & ",tb1.Y1816 as tb1_Y1816"
        sql = sql & ",tb1.Y1817 as tb1_Y1817"
        sql = sql & ",tb1.Y1916 as tb1_Y1916"
        sql = sql & ",tb1.Y1917 as tb1_Y1917"
        sql = sql & ",tb1.Y2016 as tb1_Y2016"
        sql = sql & ",tb1.Y2017 as tb1_Y2017"
        sql = sql & ",tb1.Y2107 as tb1_Y2107"
        sql = sql & ",tb1.Y2108 as tb1_Y2108"
        sql = sql & ",tb1.Y2109 as tb1_Y2109"
        sql = sql & ",tb1.Y2110 as tb1_Y2110"
        sql = sql & ",tb1.Y2111 as tb1_Y2111"
        sql = sql & ",tb1.Y2112 as tb1_Y2112"
        sql = sql & ",tb1.Y2116 as tb1_Y2116"
        sql = sql & ",tb1.Y2117 as tb1_Y2117"
        sql = sql & ",tb1.省令8条 as tb1_省令8条"
        ' 様式Y12 is the only table in the FROM clause, so each result row maps to exactly one PKSEQ
        ' to update.
        sql = sql & " from 様式Y12 as tb1"
        ' The year is quoted as text, while prefecture, insurer and gikbn1 are inserted as bare
        ' numbers. With gikbn1 = 1, the correlated subquery on 保険者マスタ matches TCD/HCD against the
        ' row's own prefecture and insurer, and only rows whose SEL is 1 pass. With gikbn1 = 0,
        ' the insurer must equal InsurerNumber. The DIV = 2 filter applies in both cases.
        sql = sql & "  where tb1.年度 =  '" & FiscalYear & "'  and  tb1.都道府県番号 =  " & PrefectureNumber.ToString & "  and  (( " & gikbn1.ToString & " = 0  and  tb1.保険者番号 =  " & InsurerNumber.ToString & ")  or  ( " & gikbn1.ToString & "= 1  and   (select SEL from 保険者マスタ where  TCD = tb1.都道府県番号  and  HCD = tb1.保険者番号)  = 1))  and  tb1.DIV = 2 "

        Try
            ' _database.ExecuteSql2 returns an open OdbcDataReader, which the Finally block
            ' disposes.
            dr = _database.ExecuteSql2(sql)

            ' With no matching rows the loop is skipped, and the method still reaches flg = True.
            ' An empty selection therefore counts as success.
            If dr.HasRows Then
                While dr.Read
                    ' Each field is converted implicitly to Date or Decimal. A DB null in any of
                    ' these columns fails the conversion, and the Catch reports it.
                    Dim tb1_年度 As Date = dr("tb1_年度")
                    Dim tb1_都道府県番号 As Decimal = dr("tb1_都道府県番号")
                    Dim tb1_保険者番号 As Decimal = dr("tb1_保険者番号")
                    Dim tb1_入力フラグ As Decimal = dr("tb1_入力フラグ")
                    ' The 先-prefixed locals hold the row's stored Y12 values, which are the inputs
                    ' to the per-group calculations below. The x01/x02 pairs feed the 省略 sums, and
                    ' x07, x08, x10, x11 and x12 feed the amounts.
                    Dim 先Y1001 As Decimal = dr("tb1_Y1001")
                    Dim 先Y1002 As Decimal = dr("tb1_Y1002")
                    ' Y1006 goes through _commonHelper.Round with 1 and ROUND_OFF before it is
                    ' used as the TBL01 key into 様式Y1TBL02. The lookup therefore matches the
                    ' rounded value, not the raw one. The same applies to Y1106, Y1206, Y1306,
                    ' Y1406 and Y1506.
                    Dim 先Y1006 As Decimal = _commonHelper.Round(dr("tb1_Y1006"), 1, enmRoundType.ROUND_OFF)
                    Dim 先Y1007 As Decimal = dr("tb1_Y1007")
                    Dim 先Y1008 As Decimal = dr("tb1_Y1008")
                    Dim 先Y1010 As Decimal = dr("tb1_Y1010")
                    Dim 先Y1011 As Decimal = dr("tb1_Y1011")
                    Dim 先Y1012 As Decimal = dr("tb1_Y1012")
                    Dim 先Y1101 As Decimal = dr("tb1_Y1101")
                    Dim 先Y1102 As Decimal = dr("tb1_Y1102")
                    Dim 先Y1106 As Decimal = _commonHelper.Round(dr("tb1_Y1106"), 1, enmRoundType.ROUND_OFF)
                    Dim 先Y1107 As Decimal = dr("tb1_Y1107")
                    Dim 先Y1108 As Decimal = dr("tb1_Y1108")
                    Dim 先Y1110 As Decimal = dr("tb1_Y1110")
                    Dim 先Y1111 As Decimal = dr("tb1_Y1111")
                    Dim 先Y1112 As Decimal = dr("tb1_Y1112")
                    Dim 先Y1201 As Decimal = dr("tb1_Y1201")
                    Dim 先Y1202 As Decimal = dr("tb1_Y1202")
                    Dim 先Y1206 As Decimal = _commonHelper.Round(dr("tb1_Y1206"), 1, enmRoundType.ROUND_OFF)
                    Dim 先Y1207 As Decimal = dr("tb1_Y1207")
                    Dim 先Y1208 As Decimal = dr("tb1_Y1208")
                    Dim 先Y1210 As Decimal = dr("tb1_Y1210")
                    Dim 先Y1211 As Decimal = dr("tb1_Y1211")
                    Dim 先Y1212 As Decimal = dr("tb1_Y1212")
                    Dim 先Y1301 As Decimal = dr("tb1_Y1301")
                    Dim 先Y1302 As Decimal = dr("tb1_Y1302")
                    Dim 先Y1306 As Decimal = _commonHelper.Round(dr("tb1_Y1306"), 1, enmRoundType.ROUND_OFF)
                    Dim 先Y1307 As Decimal = dr("tb1_Y1307")
                    Dim 先Y1308 As Decimal = dr("tb1_Y1308")
                    Dim 先Y1310 As Decimal = dr("tb1_Y1310")
                    Dim 先Y1311 As Decimal = dr("tb1_Y1311")
                    Dim 先Y1312 As Decimal = dr("tb1_Y1312")
                    Dim 先Y1401 As Decimal = dr("tb1_Y1401")
                    Dim 先Y1402 As Decimal = dr("tb1_Y1402")
                    Dim 先Y1406 As Decimal = _commonHelper.Round(dr("tb1_Y1406"), 1, enmRoundType.ROUND_OFF)
                    Dim 先Y1407 As Decimal = dr("tb1_Y1407")
                    Dim 先Y1408 As Decimal = dr("tb1_Y1408")
                    Dim 先Y1410 As Decimal = dr("tb1_Y1410")
                    Dim 先Y1411 As Decimal = dr("tb1_Y1411")
                    Dim 先Y1412 As Decimal = dr("tb1_Y1412")
                    Dim 先Y1501 As Decimal = dr("tb1_Y1501")
                    Dim 先Y1502 As Decimal = dr("tb1_Y1502")
                    Dim 先Y1506 As Decimal = _commonHelper.Round(dr("tb1_Y1506"), 1, enmRoundType.ROUND_OFF)
                    Dim 先Y1507 As Decimal = dr("tb1_Y1507")
                    Dim 先Y1508 As Decimal = dr("tb1_Y1508")
                    Dim 先Y1510 As Decimal = dr("tb1_Y1510")
                    Dim 先Y1511 As Decimal = dr("tb1_Y1511")
                    Dim 先Y1512 As Decimal = dr("tb1_Y1512")

                    'Y101　食道療養給付費の額
                    Refer2("様式Y11", "Y101", "年度 = '" & tb1_年度 & "' And 都道府県番号 = " & tb1_都道府県番号 & " And 保険者番号 = " & tb1_保険者番号 & " And DIV = 1", "")
                    'Y102　療養病床療養給付費の額
                    Dim y102 As Decimal = _commonHelper.Round(Refer2("様式Y11", "Y102", "年度 = '" & tb1_年度 & "' And 都道府県番号 = " & tb1_都道府県番号 & " And 保険者番号 = " & tb1_保険者番号 & " And DIV = 1", ""), 3, enmRoundType.ROUND_OFF)

                    '計算省略を決定
                    Dim y301 As Decimal = Refer2("様式Y11", "Y301", "年度 = '" & tb1_年度 & "' And 都道府県番号 = " & tb1_都道府県番号 & " And 保険者番号 = " & tb1_保険者番号 & " And DIV = 2", "")
                    ' Each Refer2 call filters 様式Y11 on the current row's year, prefecture and
                    ' insurer with DIV = 2. The Y102 value above uses DIV = 1 instead. The x01
                    ' values from Y3xx through Y9xx pair with the x02 codes that decide whether
                    ' they count toward Y1601.
                    Dim y302 As Decimal = Refer2("様式Y11", "Y302", "年度 = '" & tb1_年度 & "' And 都道府県番号 = " & tb1_都道府県番号 & " And 保険者番号 = " & tb1_保険者番号 & " And DIV = 2", "")
                    Dim y401 As Decimal = Refer2("様式Y11", "Y401", "年度 = '" & tb1_年度 & "' And 都道府県番号 = " & tb1_都道府県番号 & " And 保険者番号 = " & tb1_保険者番号 & " And DIV = 2", "")
                    Dim y402 As Decimal = Refer2("様式Y11", "Y402", "年度 = '" & tb1_年度 & "' And 都道府県番号 = " & tb1_都道府県番号 & " And 保険者番号 = " & tb1_保険者番号 & " And DIV = 2", "")
                    Dim y501 As Decimal = Refer2("様式Y11", "Y501", "年度 = '" & tb1_年度 & "' And 都道府県番号 = " & tb1_都道府県番号 & " And 保険者番号 = " & tb1_保険者番号 & " And DIV = 2", "")
                    Dim y502 As Decimal = Refer2("様式Y11", "Y502", "年度 = '" & tb1_年度 & "' And 都道府県番号 = " & tb1_都道府県番号 & " And 保険者番号 = " & tb1_保険者番号 & " And DIV = 2", "")
                    Dim y601 As Decimal = Refer2("様式Y11", "Y601", "年度 = '" & tb1_年度 & "' And 都道府県番号 = " & tb1_都道府県番号 & " And 保険者番号 = " & tb1_保険者番号 & " And DIV = 2", "")
                    Dim y602 As Decimal = Refer2("様式Y11", "Y602", "年度 = '" & tb1_年度 & "' And 都道府県番号 = " & tb1_都道府県番号 & " And 保険者番号 = " & tb1_保険者番号 & " And DIV = 2", "")
                    Dim y701 As Decimal = Refer2("様式Y11", "Y701", "年度 = '" & tb1_年度 & "' And 都道府県番号 = " & tb1_都道府県番号 & " And 保険者番号 = " & tb1_保険者番号 & " And DIV = 2", "")
                    Dim y702 As Decimal = Refer2("様式Y11", "Y702", "年度 = '" & tb1_年度 & "' And 都道府県番号 = " & tb1_都道府県番号 & " And 保険者番号 = " & tb1_保険者番号 & " And DIV = 2", "")
                    Dim y801 As Decimal = Refer2("様式Y11", "Y801", "年度 = '" & tb1_年度 & "' And 都道府県番号 = " & tb1_都道府県番号 & " And 保険者番号 = " & tb1_保険者番号 & " And DIV = 2", "")
                    Dim y802 As Decimal = Refer2("様式Y11", "Y802", "年度 = '" & tb1_年度 & "' And 都道府県番号 = " & tb1_都道府県番号 & " And 保険者番号 = " & tb1_保険者番号 & " And DIV = 2", "")
                    Dim y901 As Decimal = Refer2("様式Y11", "Y901", "年度 = '" & tb1_年度 & "' And 都道府県番号 = " & tb1_都道府県番号 & " And 保険者番号 = " & tb1_保険者番号 & " And DIV = 2", "")
                    Dim y902 As Decimal = Refer2("様式Y11", "Y902", "年度 = '" & tb1_年度 & "' And 都道府県番号 = " & tb1_都道府県番号 & " And 保険者番号 = " & tb1_保険者番号 & " And DIV = 2", "")
                    '入力ｶｰﾄﾞ1の特例該当日数
                    Dim y304 As Decimal = Refer2("様式Y11", "Y304", "年度 = '" & tb1_年度 & "' And 都道府県番号 = " & tb1_都道府県番号 & " And 保険者番号 = " & tb1_保険者番号 & " And DIV = 2", "")
                    '入力ｶｰﾄﾞ1の特例給付費の額
                    Dim y316 As Decimal = Refer2("様式Y11", "Y316", "年度 = '" & tb1_年度 & "' And 都道府県番号 = " & tb1_都道府県番号 & " And 保険者番号 = " & tb1_保険者番号 & " And DIV = 2", "")
                    '入力ｶｰﾄﾞ1の特例現物給付費の額
                    Dim y317 As Decimal = Refer2("様式Y11", "Y317", "年度 = '" & tb1_年度 & "' And 都道府県番号 = " & tb1_都道府県番号 & " And 保険者番号 = " & tb1_保険者番号 & " And DIV = 2", "")
                    '入力ｶｰﾄﾞ2の特例該当日数
                    Dim y404 As Decimal = Refer2("様式Y11", "Y404", "年度 = '" & tb1_年度 & "' And 都道府県番号 = " & tb1_都道府県番号 & " And 保険者番号 = " & tb1_保険者番号 & " And DIV = 2", "")
                    '入力ｶｰﾄﾞ2の特例給付費の額
                    Dim y416 As Decimal = Refer2("様式Y11", "Y416", "年度 = '" & tb1_年度 & "' And 都道府県番号 = " & tb1_都道府県番号 & " And 保険者番号 = " & tb1_保険者番号 & " And DIV = 2", "")
                    '入力ｶｰﾄﾞ2の特例現物給付費の額
                    Dim y417 As Decimal = Refer2("様式Y11", "Y417", "年度 = '" & tb1_年度 & "' And 都道府県番号 = " & tb1_都道府県番号 & " And 保険者番号 = " & tb1_保険者番号 & " And DIV = 2", "")
                    '入力ｶｰﾄﾞ3の特例該当日数
                    Dim y504 As Decimal = Refer2("様式Y11", "Y504", "年度 = '" & tb1_年度 & "' And 都道府県番号 = " & tb1_都道府県番号 & " And 保険者番号 = " & tb1_保険者番号 & " And DIV = 2", "")
                    '入力ｶｰﾄﾞ3の特例給付費の額
                    Dim y516 As Decimal = Refer2("様式Y11", "Y516", "年度 = '" & tb1_年度 & "' And 都道府県番号 = " & tb1_都道府県番号 & " And 保険者番号 = " & tb1_保険者番号 & " And DIV = 2", "")
                    '入力ｶｰﾄﾞ3の特例現物給付費の額
                    Dim y517 As Decimal = Refer2("様式Y11", "Y517", "年度 = '" & tb1_年度 & "' And 都道府県番号 = " & tb1_都道府県番号 & " And 保険者番号 = " & tb1_保険者番号 & " And DIV = 2", "")
                    '入力ｶｰﾄﾞ4の特例該当日数
                    Dim y604 As Decimal = Refer2("様式Y11", "Y604", "年度 = '" & tb1_年度 & "' And 都道府県番号 = " & tb1_都道府県番号 & " And 保険者番号 = " & tb1_保険者番号 & " And DIV = 2", "")
                    '入力ｶｰﾄﾞ4の特例給付費の額
                    Dim y616 As Decimal = Refer2("様式Y11", "Y616", "年度 = '" & tb1_年度 & "' And 都道府県番号 = " & tb1_都道府県番号 & " And 保険者番号 = " & tb1_保険者番号 & " And DIV = 2", "")
                    '入力ｶｰﾄﾞ4の特例現物給付費の額
                    Dim y617 As Decimal = Refer2("様式Y11", "Y617", "年度 = '" & tb1_年度 & "' And 都道府県番号 = " & tb1_都道府県番号 & " And 保険者番号 = " & tb1_保険者番号 & " And DIV = 2", "")
                    '入力ｶｰﾄﾞ5の特例該当日数
                    Dim y704 As Decimal = Refer2("様式Y11", "Y704", "年度 = '" & tb1_年度 & "' And 都道府県番号 = " & tb1_都道府県番号 & " And 保険者番号 = " & tb1_保険者番号 & " And DIV = 2", "")
                    '入力ｶｰﾄﾞ5の特例給付費の額
                    Dim y716 As Decimal = Refer2("様式Y11", "Y716", "年度 = '" & tb1_年度 & "' And 都道府県番号 = " & tb1_都道府県番号 & " And 保険者番号 = " & tb1_保険者番号 & " And DIV = 2", "")
                    '入力ｶｰﾄﾞ5の特例現物給付費の額
                    Dim y717 As Decimal = Refer2("様式Y11", "Y717", "年度 = '" & tb1_年度 & "' And 都道府県番号 = " & tb1_都道府県番号 & " And 保険者番号 = " & tb1_保険者番号 & " And DIV = 2", "")
                    '入力ｶｰﾄﾞ6の特例該当日数
                    Dim y804 As Decimal = Refer2("様式Y11", "Y804", "年度 = '" & tb1_年度 & "' And 都道府県番号 = " & tb1_都道府県番号 & " And 保険者番号 = " & tb1_保険者番号 & " And DIV = 2", "")
                    '入力ｶｰﾄﾞ6の特例給付費の額
                    Dim y816 As Decimal = Refer2("様式Y11", "Y816", "年度 = '" & tb1_年度 & "' And 都道府県番号 = " & tb1_都道府県番号 & " And 保険者番号 = " & tb1_保険者番号 & " And DIV = 2", "")
                    '入力ｶｰﾄﾞ6の特例現物給付費の額
                    Dim y817 As Decimal = Refer2("様式Y11", "Y817", "年度 = '" & tb1_年度 & "' And 都道府県番号 = " & tb1_都道府県番号 & " And 保険者番号 = " & tb1_保険者番号 & " And DIV = 2", "")
                    '入力ｶｰﾄﾞ7の特例該当日数
                    Dim y904 As Decimal = Refer2("様式Y11", "Y904", "年度 = '" & tb1_年度 & "' And 都道府県番号 = " & tb1_都道府県番号 & " And 保険者番号 = " & tb1_保険者番号 & " And DIV = 2", "")
                    '入力ｶｰﾄﾞ7の特例給付費の額
                    Dim y916 As Decimal = Refer2("様式Y11", "Y916", "年度 = '" & tb1_年度 & "' And 都道府県番号 = " & tb1_都道府県番号 & " And 保険者番号 = " & tb1_保険者番号 & " And DIV = 2", "")
                    '入力ｶｰﾄﾞ7の特例現物給付費の額
                    Dim y917 As Decimal = Refer2("様式Y11", "Y917", "年度 = '" & tb1_年度 & "' And 都道府県番号 = " & tb1_都道府県番号 & " And 保険者番号 = " & tb1_保険者番号 & " And DIV = 2", "")

                    ' A group's x01 value counts only when its x02 code is 1 or 3, and otherwise
                    ' contributes 0. For example, y302 = 3 with y301 = 12 gives 12, while y302 = 2
                    ' gives 0.
                    Dim 省略Y3 As Decimal = If(y302 = 1 Or y302 = 3, y301, 0)
                    Dim 省略Y4 As Decimal = If(y402 = 1 Or y402 = 3, y401, 0)
                    Dim 省略Y5 As Decimal = If(y502 = 1 Or y502 = 3, y501, 0)
                    Dim 省略Y6 As Decimal = If(y602 = 1 Or y602 = 3, y601, 0)
                    Dim 省略Y7 As Decimal = If(y702 = 1 Or y702 = 3, y701, 0)
                    Dim 省略Y8 As Decimal = If(y802 = 1 Or y802 = 3, y801, 0)
                    Dim 省略Y9 As Decimal = If(y902 = 1 Or y902 = 3, y901, 0)

                    ' The same 1-or-3 rule is applied to the row's own Y10xx to Y15xx columns. The
                    ' thirteen 省略 values (seven from 様式Y11, six from 様式Y12) are added together
                    ' into Y1601 in the UPDATE.
                    Dim 省略Y10 As Decimal = If(先Y1002 = 1 Or 先Y1002 = 3, 先Y1001, 0)
                    Dim 省略Y11 As Decimal = If(先Y1102 = 1 Or 先Y1102 = 3, 先Y1101, 0)
                    Dim 省略Y12 As Decimal = If(先Y1202 = 1 Or 先Y1202 = 3, 先Y1201, 0)
                    Dim 省略Y13 As Decimal = If(先Y1302 = 1 Or 先Y1302 = 3, 先Y1301, 0)
                    Dim 省略Y14 As Decimal = If(先Y1402 = 1 Or 先Y1402 = 3, 先Y1401, 0)
                    Dim 省略Y15 As Decimal = If(先Y1502 = 1 Or 先Y1502 = 3, 先Y1501, 0)

                    ' y1004 is the group's class code, taken from CalcY122Remark1 with the Y102
                    ' value and the group's x02 code. Codes 1 and 3 take the table-ratio path,
                    ' codes 2 and 4 take the full-amount path, and any other value zeroes the
                    ' group's 16/17 amounts. The code also chooses which of Y1716 to Y2017 the
                    ' group feeds.
                    Dim y1004 As Decimal = CalcY122Remark1(y102, 先Y1002)
                    ' When 入力フラグ is 1, the stored Y1014 is kept as entered. Otherwise codes 1 and
                    ' 3 look up TBL02 in 様式Y1TBL02 by the rounded Y1006 and the year, codes 2 and
                    ' 4 use 1, and anything else uses 0. The result passes through
                    ' _commonHelper.Round with 4 and ROUND_OFF.
                    Dim y1014 As Decimal = _commonHelper.Round(If(tb1_入力フラグ = 1, dr("tb1_Y1014"), If(y1004 = 1 Or y1004 = 3, Refer2("様式Y1TBL02", "TBL02", "TBL01 = " & 先Y1006 & " And NENDO = '" & tb1_年度 & "'", ""), If(y1004 = 2 Or y1004 = 4, 1, 0))), 4, enmRoundType.ROUND_OFF)
                    ' The subtraction uses the stored columns directly. For example, 1000 − 100 −
                    ' 200 − 50 gives 650. The result is written as Y1009 and also feeds the Y1609
                    ' total.
                    Dim y1009 As Decimal = 先Y1007 - 先Y1008 - 先Y1010 - 先Y1011
                    'Y1016 合算対象額等の高額療養費の規定の改定 省令第８⑺条適用除外額
                    Dim y1016 As Decimal
                    ' For codes 1 and 3, (Y1007 − Y1010) is scaled by the ratio. For example,
                    ' (1000 − 200) × 0.3333 = 266.64, which is then passed to _commonHelper.Round
                    ' with 0 and ROUND_DOWN.
                    If y1004 = 1 Or y1004 = 3 Then
                        y1016 = _commonHelper.Round((先Y1007 - 先Y1010) * y1014, 0, enmRoundType.ROUND_DOWN)
                    ElseIf y1004 = 2 Or y1004 = 4 Then
                        y1016 = 先Y1007 - 先Y1010
                    Else
                        ' For an unclassified group this amount is 0, so the group adds nothing to
                        ' Y1616 or to the Y17xx to Y20xx buckets.
                        y1016 = 0
                    End If
                    'Y1017 合算対象額等の高額療養費の規定の改定 省令第８⑺条適用後の額
                    Dim y1017 As Decimal = CalcY122Remark3(y1004, 先Y1007, 先Y1010, 先Y1012, y1016)

                    ' The Y11xx group repeats the Y10xx derivation exactly, using its own x02
                    ' code, the rounded Y1106 as lookup key, and the stored Y1114 when 入力フラグ is 1.
                    Dim y1104 As Decimal = CalcY122Remark1(y102, 先Y1102)
                    Dim y1114 As Decimal = _commonHelper.Round(If(tb1_入力フラグ = 1, dr("tb1_Y1114"), If(y1104 = 1 Or y1104 = 3, Refer2("様式Y1TBL02", "TBL02", "TBL01 = " & 先Y1106 & " And NENDO = '" & tb1_年度 & "'", ""), If(y1104 = 2 Or y1104 = 4, 1, 0))), 4, enmRoundType.ROUND_OFF)
                    ' The stored Y1107, Y1108, Y1110 and Y1111 give Y1109, which also feeds the
                    ' Y1609 total.
                    Dim y1109 As Decimal = 先Y1107 - 先Y1108 - 先Y1110 - 先Y1111
                    'Y1116 合算対象額等の高額療養費の規定の改定 省令第８⑺条適用除外額
                    Dim y1116 As Decimal
                    If y1104 = 1 Or y1104 = 3 Then
                        y1116 = _commonHelper.Round((先Y1107 - 先Y1110) * y1114, 0, enmRoundType.ROUND_DOWN)
                    ElseIf y1104 = 2 Or y1104 = 4 Then
                        y1116 = 先Y1107 - 先Y1110
                    Else
                        y1116 = 0
                    End If
                    'Y1117 合算対象額等の高額療養費の規定の改定 省令第８⑺条適用後の額
                    Dim y1117 As Decimal = CalcY122Remark3(y1104, 先Y1107, 先Y1110, 先Y1112, y1116)

                    ' The Y12xx group uses the same steps again. Its lookup key is the rounded
                    ' Y1206, and its class code is drawn from Y1202 with the shared Y102 value.
                    Dim y1204 As Decimal = CalcY122Remark1(y102, 先Y1202)
                    Dim y1214 As Decimal = _commonHelper.Round(If(tb1_入力フラグ = 1, dr("tb1_Y1214"), If(y1204 = 1 Or y1204 = 3, Refer2("様式Y1TBL02", "TBL02", "TBL01 = " & 先Y1206 & " And NENDO = '" & tb1_年度 & "'", ""), If(y1204 = 2 Or y1204 = 4, 1, 0))), 4, enmRoundType.ROUND_OFF)
                    Dim y1209 As Decimal = 先Y1207 - 先Y1208 - 先Y1210 - 先Y1211
                    'Y1216 合算対象額等の高額療養費の規定の改定 省令第８⑺条適用除外額
                    Dim y1216 As Decimal
                    ' Codes 1 and 3 scale (Y1207 − Y1210) by y1214. Codes 2 and 4 take the
                    ' difference as is.
                    If y1204 = 1 Or y1204 = 3 Then
                        y1216 = _commonHelper.Round((先Y1207 - 先Y1210) * y1214, 0, enmRoundType.ROUND_DOWN)
                    ElseIf y1204 = 2 Or y1204 = 4 Then
                        y1216 = 先Y1207 - 先Y1210
                    Else
                        y1216 = 0
                    End If
                    'Y1217 合算対象額等の高額療養費の規定の改定 省令第８⑺条適用後の額
                    Dim y1217 As Decimal = CalcY122Remark3(y1204, 先Y1207, 先Y1210, 先Y1212, y1216)

                    ' The Y13xx group follows the same pattern, keyed by the rounded Y1306, with
                    ' its class code taken from Y1302.
                    Dim y1304 As Decimal = CalcY122Remark1(y102, 先Y1302)
                    Dim y1314 As Decimal = _commonHelper.Round(If(tb1_入力フラグ = 1, dr("tb1_Y1314"), If(y1304 = 1 Or y1304 = 3, Refer2("様式Y1TBL02", "TBL02", "TBL01 = " & 先Y1306 & " And NENDO = '" & tb1_年度 & "'", ""), If(y1304 = 2 Or y1304 = 4, 1, 0))), 4, enmRoundType.ROUND_OFF)
                    Dim y1309 As Decimal = 先Y1307 - 先Y1308 - 先Y1310 - 先Y1311
                    'Y1316 合算対象額等の高額療養費の規定の改定 省令第８⑺条適用除外額
                    Dim y1316 As Decimal
                    ' Only codes 1 through 4 produce a nonzero Y1316. Any other result from
                    ' CalcY122Remark1 falls to 0.
                    If y1304 = 1 Or y1304 = 3 Then
                        y1316 = _commonHelper.Round((先Y1307 - 先Y1310) * y1314, 0, enmRoundType.ROUND_DOWN)
                    ElseIf y1304 = 2 Or y1304 = 4 Then
                        y1316 = 先Y1307 - 先Y1310
                    Else
                        y1316 = 0
                    End If
                    'Y1317 合算対象額等の高額療養費の規定の改定 省令第８⑺条適用後の額
                    Dim y1317 As Decimal = CalcY122Remark3(y1304, 先Y1307, 先Y1310, 先Y1312, y1316)

                    ' The Y14xx group follows the same pattern, keyed by the rounded Y1406, with
                    ' its class code taken from Y1402.
                    Dim y1404 As Decimal = CalcY122Remark1(y102, 先Y1402)
                    Dim y1414 As Decimal = _commonHelper.Round(If(tb1_入力フラグ = 1, dr("tb1_Y1414"), If(y1404 = 1 Or y1404 = 3, Refer2("様式Y1TBL02", "TBL02", "TBL01 = " & 先Y1406 & " And NENDO = '" & tb1_年度 & "'", ""), If(y1404 = 2 Or y1404 = 4, 1, 0))), 4, enmRoundType.ROUND_OFF)
                    Dim y1409 As Decimal = 先Y1407 - 先Y1408 - 先Y1410 - 先Y1411
                    'Y1416 合算対象額等の高額療養費の規定の改定 省令第８⑺条適用除外額
                    Dim y1416 As Decimal
                    If y1404 = 1 Or y1404 = 3 Then
                        y1416 = _commonHelper.Round((先Y1407 - 先Y1410) * y1414, 0, enmRoundType.ROUND_DOWN)
                    ElseIf y1404 = 2 Or y1404 = 4 Then
                        y1416 = 先Y1407 - 先Y1410
                    Else
                        y1416 = 0
                    End If
                    'Y1417 合算対象額等の高額療養費の規定の改定 省令第８⑺条適用後の額
                    Dim y1417 As Decimal = CalcY122Remark3(y1404, 先Y1407, 先Y1410, 先Y1412, y1416)

                    ' The Y15xx group is the last of the six, keyed by the rounded Y1506, with its
                    ' class code taken from Y1502.
                    Dim y1504 As Decimal = CalcY122Remark1(y102, 先Y1502)
                    Dim y1514 As Decimal = _commonHelper.Round(If(tb1_入力フラグ = 1, dr("tb1_Y1514"), If(y1504 = 1 Or y1504 = 3, Refer2("様式Y1TBL02", "TBL02", "TBL01 = " & 先Y1506 & " And NENDO = '" & tb1_年度 & "'", ""), If(y1504 = 2 Or y1504 = 4, 1, 0))), 4, enmRoundType.ROUND_OFF)
                    Dim y1509 As Decimal = 先Y1507 - 先Y1508 - 先Y1510 - 先Y1511
                    'Y1516 合算対象額等の高額療養費の規定の改定 省令第８⑺条適用除外額
                    Dim y1516 As Decimal
                    If y1504 = 1 Or y1504 = 3 Then
                        y1516 = _commonHelper.Round((先Y1507 - 先Y1510) * y1514, 0, enmRoundType.ROUND_DOWN)
                    ElseIf y1504 = 2 Or y1504 = 4 Then
                        y1516 = 先Y1507 - 先Y1510
                    Else
                        y1516 = 0
                    End If
                    'Y1517 合算対象額等の高額療養費の規定の改定 省令第８⑺条適用後の額
                    Dim y1517 As Decimal = CalcY122Remark3(y1504, 先Y1507, 先Y1510, 先Y1512, y1516)

                    ' Refer2 receives a column expression and returns the sum of Y307 through Y907
                    ' from 様式Y11. The six stored Y12 x07 columns are added to that sum. The
                    ' resulting total also feeds Y2107.
                    Dim 先Y1607 As Decimal = Refer2("様式Y11", "Y307+Y407+Y507+Y607+Y707+Y807+Y907", "年度 = '" & tb1_年度 & "' And 都道府県番号 = " & tb1_都道府県番号 & " And 保険者番号 = " & tb1_保険者番号 & " And DIV = 2", "") + 先Y1007 + 先Y1107 + 先Y1207 + 先Y1307 + 先Y1407 + 先Y1507
                    Dim 先Y1608 As Decimal = Refer2("様式Y11", "Y308+Y408+Y508+Y608+Y708+Y808+Y908", "年度 = '" & tb1_年度 & "' And 都道府県番号 = " & tb1_都道府県番号 & " And 保険者番号 = " & tb1_保険者番号 & " And DIV = 2", "") + 先Y1008 + 先Y1108 + 先Y1208 + 先Y1308 + 先Y1408 + 先Y1508
                    ' Unlike its neighbours, the Y1609 total adds the newly computed y1009 to
                    ' y1509 rather than stored columns. These values must therefore be computed
                    ' before this line.
                    Dim 先Y1609 As Decimal = Refer2("様式Y11", "Y309+Y409+Y509+Y609+Y709+Y809+Y909", "年度 = '" & tb1_年度 & "' And 都道府県番号 = " & tb1_都道府県番号 & " And 保険者番号 = " & tb1_保険者番号 & " And DIV = 2", "") + y1009 + y1109 + y1209 + y1309 + y1409 + y1509
                    Dim 先Y1610 As Decimal = Refer2("様式Y11", "Y310+Y410+Y510+Y610+Y710+Y810+Y910", "年度 = '" & tb1_年度 & "' And 都道府県番号 = " & tb1_都道府県番号 & " And 保険者番号 = " & tb1_保険者番号 & " And DIV = 2", "") + 先Y1010 + 先Y1110 + 先Y1210 + 先Y1310 + 先Y1410 + 先Y1510
                    Dim 先Y1611 As Decimal = Refer2("様式Y11", "Y311+Y411+Y511+Y611+Y711+Y811+Y911", "年度 = '" & tb1_年度 & "' And 都道府県番号 = " & tb1_都道府県番号 & " And 保険者番号 = " & tb1_保険者番号 & " And DIV = 2", "") + 先Y1011 + 先Y1111 + 先Y1211 + 先Y1311 + 先Y1411 + 先Y1511
                    Dim 先Y1612 As Decimal = Refer2("様式Y11", "Y312+Y412+Y512+Y612+Y712+Y812+Y912", "年度 = '" & tb1_年度 & "' And 都道府県番号 = " & tb1_都道府県番号 & " And 保険者番号 = " & tb1_保険者番号 & " And DIV = 2", "") + 先Y1012 + 先Y1112 + 先Y1212 + 先Y1312 + 先Y1412 + 先Y1512

                    ' Y1616 adds the 様式Y11 Y316 to Y916 sum to the six freshly computed x16
                    ' amounts, and Y1617 does the same with the x17 amounts. Both totals feed
                    ' Y2116 and Y2117.
                    Dim Y1616 As Decimal = Refer2("様式Y11", "Y316+Y416+Y516+Y616+Y716+Y816+Y916", "年度 = '" & tb1_年度 & "' And 都道府県番号 = " & tb1_都道府県番号 & " And 保険者番号 = " & tb1_保険者番号 & " And DIV = 2", "") + y1016 + y1116 + y1216 + y1316 + y1416 + y1516
                    Dim Y1617 As Decimal = Refer2("様式Y11", "Y317+Y417+Y517+Y617+Y717+Y817+Y917", "年度 = '" & tb1_年度 & "' And 都道府県番号 = " & tb1_都道府県番号 & " And 保険者番号 = " & tb1_保険者番号 & " And DIV = 2", "") + y1017 + y1117 + y1217 + y1317 + y1417 + y1517

                    ' Only these text columns are null-checked. A DB null becomes an empty string,
                    ' which is written back to Y1000 through Y1500 below.
                    Dim y1003N As String = CStr(If(IsDBNull(dr("tb1_Y1000")), "", dr("tb1_Y1000")))
                    Dim y1103N As String = CStr(If(IsDBNull(dr("tb1_Y1100")), "", dr("tb1_Y1100")))
                    Dim y1203N As String = CStr(If(IsDBNull(dr("tb1_Y1200")), "", dr("tb1_Y1200")))
                    Dim y1303N As String = CStr(If(IsDBNull(dr("tb1_Y1300")), "", dr("tb1_Y1300")))
                    Dim y1403N As String = CStr(If(IsDBNull(dr("tb1_Y1400")), "", dr("tb1_Y1400")))
                    Dim y1503N As String = CStr(If(IsDBNull(dr("tb1_Y1500")), "", dr("tb1_Y1500")))

                    ' The UPDATE is assembled as one literal string with the computed numbers
                    ' concatenated directly into it.
                    sql2 = "UPDATE 様式Y12 SET "
                    ' Codes 1 through 4 in Y1002 map to four fixed labels, and any other code
                    ' writes an empty string into Y1003.
                    sql2 = sql2 & " Y1003 =  '" & If(先Y1002 = 1, "１号現物", If(先Y1002 = 2, "１号償還払", If(先Y1002 = 3, "２号現物", If(先Y1002 = 4, "２号償還払", "")))) & "'"
                    sql2 = sql2 & ",Y1004 =  " & y1004
                    ' Y1005 labels the computed class code in the same way, so a code outside 1
                    ' through 4 stores an empty label.
                    sql2 = sql2 & ",Y1005 =  '" & If(y1004 = 1, "１号該当", If(y1004 = 2, "１号非該当", If(y1004 = 3, "２号該当", If(y1004 = 4, "２号非該当", "")))) & "'"
                    ' Decimal values are concatenated through VB's default Decimal-to-String
                    ' conversion.
                    sql2 = sql2 & ",Y1009 =  " & y1009
                    sql2 = sql2 & ",Y1014 =  " & y1014
                    sql2 = sql2 & ",Y1016 =  " & y1016
                    sql2 = sql2 & ",Y1017 =  " & y1017

                    sql2 = sql2 & ",Y1103 =  '" & If(先Y1102 = 1, "１号現物", If(先Y1102 = 2, "１号償還払", If(先Y1102 = 3, "２号現物", If(先Y1102 = 4, "２号償還払", "")))) & "'"
                    sql2 = sql2 & ",Y1104 =  " & y1104
                    sql2 = sql2 & ",Y1105 =  '" & If(y1104 = 1, "１号該当", If(y1104 = 2, "１号非該当", If(y1104 = 3, "２号該当", If(y1104 = 4, "２号非該当", "")))) & "'"
                    sql2 = sql2 & ",Y1109 =  " & y1109
                    sql2 = sql2 & ",Y1114 =  " & y1114
                    sql2 = sql2 & ",Y1116 =  " & y1116
                    sql2 = sql2 & ",Y1117 =  " & y1117

                    sql2 = sql2 & ",Y1203 =  '" & If(先Y1202 = 1, "１号現物", If(先Y1202 = 2, "１号償還払", If(先Y1202 = 3, "２号現物", If(先Y1202 = 4, "２号償還払", "")))) & "'"
                    sql2 = sql2 & ",Y1204 =  " & y1204
                    sql2 = sql2 & ",Y1205 =  '" & If(y1204 = 1, "１号該当", If(y1204 = 2, "１号非該当", If(y1204 = 3, "２号該当", If(y1204 = 4, "２号非該当", "")))) & "'"
                    sql2 = sql2 & ",Y1209 =  " & y1209
                    sql2 = sql2 & ",Y1214 =  " & y1214
                    sql2 = sql2 & ",Y1216 =  " & y1216
                    sql2 = sql2 & ",Y1217 =  " & y1217

                    ' This block writes the Y13xx group's values.
                    sql2 = sql2 & ",Y1303 =  '" & If(先Y1302 = 1, "１号現物", If(先Y1302 = 2, "１号償還払", If(先Y1302 = 3, "２号現物", If(先Y1302 = 4, "２号償還払", "")))) & "'"
                    sql2 = sql2 & ",Y1304 =  " & y1304
                    sql2 = sql2 & ",Y1305 =  '" & If(y1304 = 1, "１号該当", If(y1304 = 2, "１号非該当", If(y1304 = 3, "２号該当", If(y1304 = 4, "２号非該当", "")))) & "'"
                    sql2 = sql2 & ",Y1309 =  " & y1309
                    sql2 = sql2 & ",Y1314 =  " & y1314
                    sql2 = sql2 & ",Y1316 =  " & y1316
                    sql2 = sql2 & ",Y1317 =  " & y1317

                    ' This block writes the Y14xx group's values.
                    sql2 = sql2 & ",Y1403 =  '" & If(先Y1402 = 1, "１号現物", If(先Y1402 = 2, "１号償還払", If(先Y1402 = 3, "２号現物", If(先Y1402 = 4, "２号償還払", "")))) & "'"
                    sql2 = sql2 & ",Y1404 =  " & y1404
                    sql2 = sql2 & ",Y1405 =  '" & If(y1404 = 1, "１号該当", If(y1404 = 2, "１号非該当", If(y1404 = 3, "２号該当", If(y1404 = 4, "２号非該当", "")))) & "'"
                    sql2 = sql2 & ",Y1409 =  " & y1409
                    sql2 = sql2 & ",Y1414 =  " & y1414
                    sql2 = sql2 & ",Y1416 =  " & y1416
                    sql2 = sql2 & ",Y1417 =  " & y1417

                    ' This block writes the Y15xx group's values, which completes the six
                    ' per-group column sets.
                    sql2 = sql2 & ",Y1503 =  '" & If(先Y1502 = 1, "１号現物", If(先Y1502 = 2, "１号償還払", If(先Y1502 = 3, "２号現物", If(先Y1502 = 4, "２号償還払", "")))) & "'"
                    sql2 = sql2 & ",Y1504 =  " & y1504
                    sql2 = sql2 & ",Y1505 =  '" & If(y1504 = 1, "１号該当", If(y1504 = 2, "１号非該当", If(y1504 = 3, "２号該当", If(y1504 = 4, "２号非該当", "")))) & "'"
                    sql2 = sql2 & ",Y1509 =  " & y1509
                    sql2 = sql2 & ",Y1514 =  " & y1514
                    sql2 = sql2 & ",Y1516 =  " & y1516
                    sql2 = sql2 & ",Y1517 =  " & y1517

                    '計算
                    sql2 = sql2 & ",Y1601 =  " & 省略Y3 + 省略Y4 + 省略Y5 + 省略Y6 + 省略Y7 + 省略Y8 + 省略Y9 + 省略Y10 + 省略Y11 + 省略Y12 + 省略Y13 + 省略Y14 + 省略Y15
                    sql2 = sql2 & ",Y1607 =  " & 先Y1607
                    sql2 = sql2 & ",Y1608 =  " & 先Y1608
                    sql2 = sql2 & ",Y1609 =  " & 先Y1609
                    sql2 = sql2 & ",Y1610 =  " & 先Y1610
                    sql2 = sql2 & ",Y1611 =  " & 先Y1611
                    sql2 = sql2 & ",Y1612 =  " & 先Y1612
                    sql2 = sql2 & ",Y1616 =  " & Y1616
                    sql2 = sql2 & ",Y1617 =  " & Y1617

                    ' The Y17xx columns collect x16 and x17 amounts only from groups whose code is
                    ' 1. Y11 groups use their x04 column as the code, and Y12 groups use the
                    ' computed class code. For example, if y304 = 1 and y1004 = 1 while all others
                    ' differ, then Y1716 = y316 + y1016.
                    sql2 = sql2 & ",Y1716 =  " & If(y304 = 1, y316, 0) + If(y404 = 1, y416, 0) + If(y504 = 1, y516, 0) + If(y604 = 1, y616, 0) + If(y704 = 1, y716, 0) + If(y804 = 1, y816, 0) + If(y904 = 1, y916, 0) + If(y1004 = 1, y1016, 0) + If(y1104 = 1, y1116, 0) + If(y1204 = 1, y1216, 0) + If(y1304 = 1, y1316, 0) + If(y1404 = 1, y1416, 0) + If(y1504 = 1, y1516, 0)
                    sql2 = sql2 & ",Y1717 =  " & If(y304 = 1, y317, 0) + If(y404 = 1, y417, 0) + If(y504 = 1, y517, 0) + If(y604 = 1, y617, 0) + If(y704 = 1, y717, 0) + If(y804 = 1, y817, 0) + If(y904 = 1, y917, 0) + If(y1004 = 1, y1017, 0) + If(y1104 = 1, y1117, 0) + If(y1204 = 1, y1217, 0) + If(y1304 = 1, y1317, 0) + If(y1404 = 1, y1417, 0) + If(y1504 = 1, y1517, 0)

                    ' The Y18xx columns collect the same amounts from groups whose code is 2.
                    sql2 = sql2 & ",Y1816 =  " & If(y304 = 2, y316, 0) + If(y404 = 2, y416, 0) + If(y504 = 2, y516, 0) + If(y604 = 2, y616, 0) + If(y704 = 2, y716, 0) + If(y804 = 2, y816, 0) + If(y904 = 2, y916, 0) + If(y1004 = 2, y1016, 0) + If(y1104 = 2, y1116, 0) + If(y1204 = 2, y1216, 0) + If(y1304 = 2, y1316, 0) + If(y1404 = 2, y1416, 0) + If(y1504 = 2, y1516, 0)
                    sql2 = sql2 & ",Y1817 =  " & If(y304 = 2, y317, 0) + If(y404 = 2, y417, 0) + If(y504 = 2, y517, 0) + If(y604 = 2, y617, 0) + If(y704 = 2, y717, 0) + If(y804 = 2, y817, 0) + If(y904 = 2, y917, 0) + If(y1004 = 2, y1017, 0) + If(y1104 = 2, y1117, 0) + If(y1204 = 2, y1217, 0) + If(y1304 = 2, y1317, 0) + If(y1404 = 2, y1417, 0) + If(y1504 = 2, y1517, 0)

                    ' The Y19xx columns collect amounts from groups whose code is 3.
                    sql2 = sql2 & ",Y1916 =  " & If(y304 = 3, y316, 0) + If(y404 = 3, y416, 0) + If(y504 = 3, y516, 0) + If(y604 = 3, y616, 0) + If(y704 = 3, y716, 0) + If(y804 = 3, y816, 0) + If(y904 = 3, y916, 0) + If(y1004 = 3, y1016, 0) + If(y1104 = 3, y1116, 0) + If(y1204 = 3, y1216, 0) + If(y1304 = 3, y1316, 0) + If(y1404 = 3, y1416, 0) + If(y1504 = 3, y1516, 0)
                    sql2 = sql2 & ",Y1917 =  " & If(y304 = 3, y317, 0) + If(y404 = 3, y417, 0) + If(y504 = 3, y517, 0) + If(y604 = 3, y617, 0) + If(y704 = 3, y717, 0) + If(y804 = 3, y817, 0) + If(y904 = 3, y917, 0) + If(y1004 = 3, y1017, 0) + If(y1104 = 3, y1117, 0) + If(y1204 = 3, y1217, 0) + If(y1304 = 3, y1317, 0) + If(y1404 = 3, y1417, 0) + If(y1504 = 3, y1517, 0)

                    ' The Y20xx columns collect amounts from groups whose code is 4. A group with
                    ' any other code lands in none of Y17xx through Y20xx, although it still
                    ' counts in Y1616 and Y1617.
                    sql2 = sql2 & ",Y2016 =  " & If(y304 = 4, y316, 0) + If(y404 = 4, y416, 0) + If(y504 = 4, y516, 0) + If(y604 = 4, y616, 0) + If(y704 = 4, y716, 0) + If(y804 = 4, y816, 0) + If(y904 = 4, y916, 0) + If(y1004 = 4, y1016, 0) + If(y1104 = 4, y1116, 0) + If(y1204 = 4, y1216, 0) + If(y1304 = 4, y1316, 0) + If(y1404 = 4, y1416, 0) + If(y1504 = 4, y1516, 0)
                    sql2 = sql2 & ",Y2017 =  " & If(y304 = 4, y317, 0) + If(y404 = 4, y417, 0) + If(y504 = 4, y517, 0) + If(y604 = 4, y617, 0) + If(y704 = 4, y717, 0) + If(y804 = 4, y817, 0) + If(y904 = 4, y917, 0) + If(y1004 = 4, y1017, 0) + If(y1104 = 4, y1117, 0) + If(y1204 = 4, y1217, 0) + If(y1304 = 4, y1317, 0) + If(y1404 = 4, y1417, 0) + If(y1504 = 4, y1517, 0)

                    ' Each Y21xx value adds the single 様式Y11 Y2xx figure to the matching Y16xx
                    ' total. For example, Y207 = 300 and 先Y1607 = 1200 give Y2107 = 1500.
                    sql2 = sql2 & ",Y2107 =  " & Refer2("様式Y11", "Y207", "年度 = '" & tb1_年度 & "' And 都道府県番号 = " & tb1_都道府県番号 & " And 保険者番号 = " & tb1_保険者番号 & " And DIV = 2", "") + 先Y1607
                    sql2 = sql2 & ",Y2108 =  " & Refer2("様式Y11", "Y208", "年度 = '" & tb1_年度 & "' And 都道府県番号 = " & tb1_都道府県番号 & " And 保険者番号 = " & tb1_保険者番号 & " And DIV = 2", "") + 先Y1608
                    sql2 = sql2 & ",Y2109 =  " & Refer2("様式Y11", "Y209", "年度 = '" & tb1_年度 & "' And 都道府県番号 = " & tb1_都道府県番号 & " And 保険者番号 = " & tb1_保険者番号 & " And DIV = 2", "") + 先Y1609
                    sql2 = sql2 & ",Y2110 =  " & Refer2("様式Y11", "Y210", "年度 = '" & tb1_年度 & "' And 都道府県番号 = " & tb1_都道府県番号 & " And 保険者番号 = " & tb1_保険者番号 & " And DIV = 2", "") + 先Y1610
                    sql2 = sql2 & ",Y2111 =  " & Refer2("様式Y11", "Y211", "年度 = '" & tb1_年度 & "' And 都道府県番号 = " & tb1_都道府県番号 & " And 保険者番号 = " & tb1_保険者番号 & " And DIV = 2", "") + 先Y1611
                    sql2 = sql2 & ",Y2112 =  " & Refer2("様式Y11", "Y212", "年度 = '" & tb1_年度 & "' And 都道府県番号 = " & tb1_都道府県番号 & " And 保険者番号 = " & tb1_保険者番号 & " And DIV = 2", "") + 先Y1612
                    sql2 = sql2 & ",Y2116 =  " & Refer2("様式Y11", "Y216", "年度 = '" & tb1_年度 & "' And 都道府県番号 = " & tb1_都道府県番号 & " And 保険者番号 = " & tb1_保険者番号 & " And DIV = 2", "") + Y1616
                    sql2 = sql2 & ",Y2117 =  " & Refer2("様式Y11", "Y217", "年度 = '" & tb1_年度 & "' And 都道府県番号 = " & tb1_都道府県番号 & " And 保険者番号 = " & tb1_保険者番号 & " And DIV = 2", "") + Y1617

                    ' Refer reads the 変更 column of 算定省令 for the row's year, prefecture and
                    ' insurer. Any single quote in it is doubled so that the quoted literal stays
                    ' well-formed.
                    sql2 = sql2 & ",省令8条 =  '" & Replace(Refer("算定省令", "変更", "NENDO = '" & tb1_年度 & "' And TCD = " & tb1_都道府県番号 & " And HCD = " & tb1_保険者番号, ""), "'", "''") & "'"
                    ' The values read into Y1000 through Y1500 are written back to the same
                    ' columns, with quotes doubled. A DB null there becomes an empty string.
                    sql2 = sql2 & ",Y1000 = '" & y1003N.Replace("'", "''") & "'"
                    sql2 = sql2 & ",Y1100 = '" & y1103N.Replace("'", "''") & "'"
                    sql2 = sql2 & ",Y1200 = '" & y1203N.Replace("'", "''") & "'"
                    sql2 = sql2 & ",Y1300 = '" & y1303N.Replace("'", "''") & "'"
                    sql2 = sql2 & ",Y1400 = '" & y1403N.Replace("'", "''") & "'"
                    sql2 = sql2 & ",Y1500 = '" & y1503N.Replace("'", "''") & "'"

                    ' PKSEQ comes from the current reader row, so each UPDATE changes only the row
                    ' just read.
                    sql2 += " where PKSEQ = " & dr("tb1_PKSEQ") & ";"

                    ' Each row's UPDATE is executed immediately, before the next row is read.
                    _database.ExecuteSql(sql2)

                End While
            End If

            ' This is reached only after the loop completes without an exception.
            flg = True

        Catch ex As Exception
            ' The message gains the method name as a prefix, and the original exception is kept as
            ' InnerException.
            Throw New Exception("変Y122更 " & ex.Message, ex)
        Finally
            ' The reader is disposed on both success and failure. The Nothing check covers the
            ' case where ExecuteSql2 threw before returning a reader.
            If dr IsNot Nothing Then dr.Dispose()
        End Try
        ' The return value is True whenever the Try block completes.
        Return flg
    End Function
End Class
