Option Explicit On

Imports System.Data.Odbc

Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports System.Drawing


Partial Public Class ClsKousinC

#Region "変Y132更 " 'V6.0.2
    ''' <summary>
    ''' Recalculates the derived columns of every DIV = 5 row of 様式Y12 for FiscalYear and
    ''' PrefectureNumber, for one insurer or the selected ones depending on gikbn1, and writes them
    ''' back row by row. Six service blocks, Y10xx to Y15xx, are each classified, rated and
    ''' adjusted. The Y16xx to Y21xx totals then combine them with the matching 様式Y11 figures.
    ''' </summary>
    Public Function 変Y132更(gikbn1 As Integer) As Boolean
        ' Starts as Nothing so that, when ExecuteSql2 throws before a reader exists, the Finally
        ' block skips Dispose instead of calling it on a null reference.
        Dim dbReader As OdbcDataReader = Nothing
        Dim Ret As Boolean = False
        ' Holds the SELECT first. Inside the loop it is reassigned to each row's UPDATE text,
        ' which works because the SELECT has already been executed and the open reader no longer
        ' depends on the string.
        Dim strSQL As String

        'Y1.3.2 金額集計
        strSQL = "select "
        ' Every column is aliased with a tb1_ prefix, and every read below indexes the reader by
        ' these aliases. Adding or renaming a column therefore means changing both the alias here
        ' and the matching dbReader lookup. PKSEQ is selected so that the UPDATE can target the
        ' same row.
        strSQL = strSQL & " tb1.PKSEQ as tb1_PKSEQ"
        strSQL = strSQL & ",tb1.年度 as tb1_年度"
        strSQL = strSQL & ",tb1.都道府県番号 as tb1_都道府県番号"
        strSQL = strSQL & ",tb1.保険者番号 as tb1_保険者番号"
        strSQL = strSQL & ",tb1.入力フラグ as tb1_入力フラグ"
        ' Y1000 to Y1500, one per block, are text columns that are read only to be written back.
        ' See the IsDBNull handling further down.
        strSQL = strSQL & ",tb1.Y1000 as tb1_Y1000"
        strSQL = strSQL & ",tb1.Y1001 as tb1_Y1001"
        strSQL = strSQL & ",tb1.Y1002 as tb1_Y1002"
        strSQL = strSQL & ",tb1.Y1003 as tb1_Y1003"
        strSQL = strSQL & ",tb1.Y1004 as tb1_Y1004"
        strSQL = strSQL & ",tb1.Y1005 as tb1_Y1005"
        strSQL = strSQL & ",tb1.Y1006 as tb1_Y1006"
        strSQL = strSQL & ",tb1.Y1007 as tb1_Y1007"
        strSQL = strSQL & ",tb1.Y1008 as tb1_Y1008"
        strSQL = strSQL & ",tb1.Y1009 as tb1_Y1009"
        strSQL = strSQL & ",tb1.Y1010 as tb1_Y1010"
        strSQL = strSQL & ",tb1.Y1011 as tb1_Y1011"
        strSQL = strSQL & ",tb1.Y1012 as tb1_Y1012"
        ' Y1x14 holds each block's rate. The stored value is read only when 入力フラグ = 1; otherwise a
        ' freshly looked-up rate replaces it.
        strSQL = strSQL & ",tb1.Y1014 as tb1_Y1014"
        strSQL = strSQL & ",tb1.Y1016 as tb1_Y1016"
        strSQL = strSQL & ",tb1.Y1017 as tb1_Y1017"
        strSQL = strSQL & ",tb1.Y1100 as tb1_Y1100"
        strSQL = strSQL & ",tb1.Y1101 as tb1_Y1101"
        strSQL = strSQL & ",tb1.Y1102 as tb1_Y1102"
        strSQL = strSQL & ",tb1.Y1103 as tb1_Y1103"
        strSQL = strSQL & ",tb1.Y1104 as tb1_Y1104"
        strSQL = strSQL & ",tb1.Y1105 as tb1_Y1105"
        strSQL = strSQL & ",tb1.Y1106 as tb1_Y1106"
        strSQL = strSQL & ",tb1.Y1107 as tb1_Y1107"
        strSQL = strSQL & ",tb1.Y1108 as tb1_Y1108"
        strSQL = strSQL & ",tb1.Y1109 as tb1_Y1109"
        strSQL = strSQL & ",tb1.Y1110 as tb1_Y1110"
        strSQL = strSQL & ",tb1.Y1111 as tb1_Y1111"
        strSQL = strSQL & ",tb1.Y1112 as tb1_Y1112"
        strSQL = strSQL & ",tb1.Y1114 as tb1_Y1114"
        strSQL = strSQL & ",tb1.Y1116 as tb1_Y1116"
        strSQL = strSQL & ",tb1.Y1117 as tb1_Y1117"
        strSQL = strSQL & ",tb1.Y1200 as tb1_Y1200"
        strSQL = strSQL & ",tb1.Y1201 as tb1_Y1201"
        strSQL = strSQL & ",tb1.Y1202 as tb1_Y1202"
        strSQL = strSQL & ",tb1.Y1203 as tb1_Y1203"
        strSQL = strSQL & ",tb1.Y1204 as tb1_Y1204"
        strSQL = strSQL & ",tb1.Y1205 as tb1_Y1205"
        strSQL = strSQL & ",tb1.Y1206 as tb1_Y1206"
        strSQL = strSQL & ",tb1.Y1207 as tb1_Y1207"
        strSQL = strSQL & ",tb1.Y1208 as tb1_Y1208"
        strSQL = strSQL & ",tb1.Y1209 as tb1_Y1209"
        strSQL = strSQL & ",tb1.Y1210 as tb1_Y1210"
        strSQL = strSQL & ",tb1.Y1211 as tb1_Y1211"
        strSQL = strSQL & ",tb1.Y1212 as tb1_Y1212"
        strSQL = strSQL & ",tb1.Y1214 as tb1_Y1214"
        strSQL = strSQL & ",tb1.Y1216 as tb1_Y1216"
        strSQL = strSQL & ",tb1.Y1217 as tb1_Y1217"
        strSQL = strSQL & ",tb1.Y1300 as tb1_Y1300"
        strSQL = strSQL & ",tb1.Y1301 as tb1_Y1301"
        strSQL = strSQL & ",tb1.Y1302 as tb1_Y1302"
        strSQL = strSQL & ",tb1.Y1303 as tb1_Y1303"
        strSQL = strSQL & ",tb1.Y1304 as tb1_Y1304"
        strSQL = strSQL & ",tb1.Y1305 as tb1_Y1305"
        strSQL = strSQL & ",tb1.Y1306 as tb1_Y1306"
        strSQL = strSQL & ",tb1.Y1307 as tb1_Y1307"
        strSQL = strSQL & ",tb1.Y1308 as tb1_Y1308"
        strSQL = strSQL & ",tb1.Y1309 as tb1_Y1309"
        strSQL = strSQL & ",tb1.Y1310 as tb1_Y1310"
        strSQL = strSQL & ",tb1.Y1311 as tb1_Y1311"
        strSQL = strSQL & ",tb1.Y1312 as tb1_Y1312"
        strSQL = strSQL & ",tb1.Y1314 as tb1_Y1314"
        strSQL = strSQL & ",tb1.Y1316 as tb1_Y1316"
        strSQL = strSQL & ",tb1.Y1317 as tb1_Y1317"
        strSQL = strSQL & ",tb1.Y1400 as tb1_Y1400"
        strSQL = strSQL & ",tb1.Y1401 as tb1_Y1401"
        strSQL = strSQL & ",tb1.Y1402 as tb1_Y1402"
        strSQL = strSQL & ",tb1.Y1403 as tb1_Y1403"
        strSQL = strSQL & ",tb1.Y1404 as tb1_Y1404"
        strSQL = strSQL & ",tb1.Y1405 as tb1_Y1405"
        strSQL = strSQL & ",tb1.Y1406 as tb1_Y1406"
        strSQL = strSQL & ",tb1.Y1407 as tb1_Y1407"
        strSQL = strSQL & ",tb1.Y1408 as tb1_Y1408"
        strSQL = strSQL & ",tb1.Y1409 as tb1_Y1409"
        strSQL = strSQL & ",tb1.Y1410 as tb1_Y1410"
        strSQL = strSQL & ",tb1.Y1411 as tb1_Y1411"
        strSQL = strSQL & ",tb1.Y1412 as tb1_Y1412"
        strSQL = strSQL & ",tb1.Y1414 as tb1_Y1414"
        strSQL = strSQL & ",tb1.Y1416 as tb1_Y1416"
        strSQL = strSQL & ",tb1.Y1417 as tb1_Y1417"
        strSQL = strSQL & ",tb1.Y1500 as tb1_Y1500"
        strSQL = strSQL & ",tb1.Y1501 as tb1_Y1501"
        strSQL = strSQL & ",tb1.Y1502 as tb1_Y1502"
        strSQL = strSQL & ",tb1.Y1503 as tb1_Y1503"
        strSQL = strSQL & ",tb1.Y1504 as tb1_Y1504"
        strSQL = strSQL & ",tb1.Y1505 as tb1_Y1505"
        strSQL = strSQL & ",tb1.Y1506 as tb1_Y1506"
        strSQL = strSQL & ",tb1.Y1507 as tb1_Y1507"
        strSQL = strSQL & ",tb1.Y1508 as tb1_Y1508"
        strSQL = strSQL & ",tb1.Y1509 as tb1_Y1509"
        strSQL = strSQL & ",tb1.Y1510 as tb1_Y1510"
        strSQL = strSQL & ",tb1.Y1511 as tb1_Y1511"
        strSQL = strSQL & ",tb1.Y1512 as tb1_Y1512"
        strSQL = strSQL & ",tb1.Y1514 as tb1_Y1514"
        strSQL = strSQL & ",tb1.Y1516 as tb1_Y1516"
        strSQL = strSQL & ",tb1.Y1517 as tb1_Y1517"
        strSQL = strSQL & ",tb1.Y1601 as tb1_Y1601"
        strSQL = strSQL & ",tb1.Y1607 as tb1_Y1607"
        strSQL = strSQL & ",tb1.Y1608 as tb1_Y1608"
        strSQL = strSQL & ",tb1.Y1609 as tb1_Y1609"
        strSQL = strSQL & ",tb1.Y1610 as tb1_Y1610"
        strSQL = strSQL & ",tb1.Y1611 as tb1_Y1611"
        strSQL = strSQL & ",tb1.Y1612 as tb1_Y1612"
        strSQL = strSQL & ",tb1.Y1616 as tb1_Y1616"
        strSQL = strSQL & ",tb1.Y1617 as tb1_Y1617"
        strSQL = strSQL & ",tb1.Y1716 as tb1_Y1716"
        strSQL = strSQL & ",tb1.Y1717 as tb1_Y1717"
        strSQL = strSQL & ",tb1.Y1816 as tb1_Y1816"
        strSQL = strSQL & ",tb1.Y1817 as tb1_Y1817"
        strSQL = strSQL & ",tb1.Y1916 as tb1_Y1916"
        strSQL = strSQL & ",tb1.Y1917 as tb1_Y1917"
        strSQL = strSQL & ",tb1.Y2016 as tb1_Y2016"
        strSQL = strSQL & ",tb1.Y2017 as tb1_Y2017"
        strSQL = strSQL & ",tb1.Y2107 as tb1_Y2107"
        strSQL = strSQL & ",tb1.Y2108 as tb1_Y2108"
        strSQL = strSQL & ",tb1.Y2109 as tb1_Y2109"
        strSQL = strSQL & ",tb1.Y2110 as tb1_Y2110"
        strSQL = strSQL & ",tb1.Y2111 as tb1_Y2111"
        strSQL = strSQL & ",tb1.Y2112 as tb1_Y2112"
        strSQL = strSQL & ",tb1.Y2116 as tb1_Y2116"
        strSQL = strSQL & ",tb1.Y2117 as tb1_Y2117"
        strSQL = strSQL & ",tb1.省令8条 as tb1_省令8条"
        ' The tb1 alias is required because the correlated 保険者マスタ subquery in the WHERE clause
        ' refers to tb1.都道府県番号 and tb1.保険者番号.
        strSQL = strSQL & " from 様式Y12 as tb1"
        ' gikbn1 = 0 limits the update to InsurerNumber. gikbn1 = 1 takes every insurer of the
        ' prefecture whose 保険者マスタ SEL is 1. Any other value matches no row, and the function still
        ' returns True. The scalar subquery must find at most one 保険者マスタ row per TCD and HCD. Only
        ' DIV = 5 rows are recalculated.
        strSQL = strSQL & "  where" & _
                " tb1.年度 =  " & "'" & FiscalYear & "'" & _
                " " & " and " & _
                " tb1.都道府県番号 =  " & PrefectureNumber.ToString & _
                " " & " and " & _
                " (( " & gikbn1.ToString & " = 0 " & _
                " and " & _
                " tb1.保険者番号 =  " & InsurerNumber.ToString & ")" & _
                " " & " or " & _
                " ( " & gikbn1.ToString & "= 1 " & _
                " and " & _
                " " & " (" & _
                "select SEL from 保険者マスタ where " & _
                " TCD = tb1.都道府県番号 " & " and " & _
                " HCD = tb1.保険者番号) " & " = 1))" & _
                " " & " and " & _
                " tb1.DIV = 5 "

        ' One Try covers the SELECT, every Refer2 and Refer lookup and every UPDATE. A failure
        ' anywhere, in any row, ends the whole run through the Catch below.
        Try
            ' The reader stays open for the whole loop, while Refer2, Refer and ExecuteSql issue
            ' further statements for each row through the same _database object.
            dbReader = _database.ExecuteSql2(strSQL)

            ' With no matching row nothing is written, and the function still returns True.
            If dbReader.HasRows Then
                ' 様式Y1.2(12)
                While dbReader.Read
                    ' 年度 is read as a Date and later concatenated into lookup conditions, so those
                    ' conditions use the Date's text form in the current culture. Decimal values
                    ' concatenated into SQL are likewise formatted by the current culture.
                    Dim SY1_年度 As Date = dbReader("tb1_年度")
                    ' Numeric columns are converted straight to Decimal, so a NULL in any of them
                    ' throws. That ends the run, and the rows before it have already been updated.
                    Dim SY1_都道府県番号 As Decimal = dbReader("tb1_都道府県番号")
                    ' Prefecture and insurer numbers are concatenated unquoted into every 様式Y11
                    ' and 算定省令 lookup condition, so they are compared as numbers there. Only the
                    ' year is quoted.
                    Dim SY1_保険者番号 As Decimal = dbReader("tb1_保険者番号")
                    ' Only the value 1 is tested. A value of 0, or any other value, makes every
                    ' block recompute its rate instead of keeping the stored Y1x14.
                    Dim SY1_入力フラグ As Decimal = dbReader("tb1_入力フラグ")
                    ' Y1001 is this block's count. It is added to Y1601 only when Y1002 is 1 or 3;
                    ' see d備考2A2.
                    Dim SY1_Y1001 As Decimal = dbReader("tb1_Y1001")
                    ' Y1002 is the block's code. It drives the Y1003 label, the classification
                    ' returned by CalculateRemark1Variant132 and the Y1601 filter, so a change to
                    ' its meaning affects all three.
                    Dim SY1_Y1002 As Decimal = dbReader("tb1_Y1002")
                    ' The rate lookup for this block matches TBL01 against this rounded value, so
                    ' the rounding decides which rate row is found.
                    Dim SY1_Y1006 As Decimal = _commonHelper.Round(dbReader("tb1_Y1006"), 1, enmRoundType.ROUND_OFF) 'Y1.0.2 四捨五入桁数変更
                    ' Y1007 is the block's base amount. It feeds Y1009, the rated amount Y1016,
                    ' the helper that yields Y1017, and the Y1607 total.
                    Dim SY1_Y1007 As Decimal = dbReader("tb1_Y1007")
                    ' Y1008 is only subtracted in Y1009 and summed into Y1608. It enters neither
                    ' the rated amount Y1016 nor the Y1017 helper.
                    Dim SY1_Y1008 As Decimal = dbReader("tb1_Y1008")
                    ' Y1010 is subtracted twice: once in Y1009, and once from Y1007 before the
                    ' rate is applied for Y1016. It is also passed to the Y1017 helper.
                    Dim SY1_Y1010 As Decimal = dbReader("tb1_Y1010")
                    ' Y1011 is subtracted only in Y1009 and summed into Y1611.
                    Dim SY1_Y1011 As Decimal = dbReader("tb1_Y1011")
                    ' Y1012 enters only the Y1017 helper and the Y1612 total.
                    Dim SY1_Y1012 As Decimal = dbReader("tb1_Y1012")
                    ' The Y11xx to Y15xx reads below mirror the Y10xx ones, one block each, and
                    ' each column suffix plays the same role in every block.
                    Dim SY1_Y1101 As Decimal = dbReader("tb1_Y1101")
                    Dim SY1_Y1102 As Decimal = dbReader("tb1_Y1102")
                    ' Rounded to one place for the same reason as Y1006: the Y11xx rate lookup
                    ' keys on this value. The same holds for Y1206 to Y1506.
                    Dim SY1_Y1106 As Decimal = _commonHelper.Round(dbReader("tb1_Y1106"), 1, enmRoundType.ROUND_OFF) 'Y1.0.2 四捨五入桁数変更
                    Dim SY1_Y1107 As Decimal = dbReader("tb1_Y1107")
                    Dim SY1_Y1108 As Decimal = dbReader("tb1_Y1108")
                    Dim SY1_Y1110 As Decimal = dbReader("tb1_Y1110")
                    Dim SY1_Y1111 As Decimal = dbReader("tb1_Y1111")
                    Dim SY1_Y1112 As Decimal = dbReader("tb1_Y1112")
                    Dim SY1_Y1201 As Decimal = dbReader("tb1_Y1201")
                    Dim SY1_Y1202 As Decimal = dbReader("tb1_Y1202")
                    Dim SY1_Y1206 As Decimal = _commonHelper.Round(dbReader("tb1_Y1206"), 1, enmRoundType.ROUND_OFF) 'Y1.0.2 四捨五入桁数変更
                    Dim SY1_Y1207 As Decimal = dbReader("tb1_Y1207")
                    Dim SY1_Y1208 As Decimal = dbReader("tb1_Y1208")
                    Dim SY1_Y1210 As Decimal = dbReader("tb1_Y1210")
                    Dim SY1_Y1211 As Decimal = dbReader("tb1_Y1211")
                    Dim SY1_Y1212 As Decimal = dbReader("tb1_Y1212")
                    Dim SY1_Y1301 As Decimal = dbReader("tb1_Y1301")
                    Dim SY1_Y1302 As Decimal = dbReader("tb1_Y1302")
                    Dim SY1_Y1306 As Decimal = _commonHelper.Round(dbReader("tb1_Y1306"), 1, enmRoundType.ROUND_OFF) 'Y1.0.2 四捨五入桁数変更
                    Dim SY1_Y1307 As Decimal = dbReader("tb1_Y1307")
                    Dim SY1_Y1308 As Decimal = dbReader("tb1_Y1308")
                    Dim SY1_Y1310 As Decimal = dbReader("tb1_Y1310")
                    Dim SY1_Y1311 As Decimal = dbReader("tb1_Y1311")
                    Dim SY1_Y1312 As Decimal = dbReader("tb1_Y1312")
                    Dim SY1_Y1401 As Decimal = dbReader("tb1_Y1401")
                    Dim SY1_Y1402 As Decimal = dbReader("tb1_Y1402")
                    Dim SY1_Y1406 As Decimal = _commonHelper.Round(dbReader("tb1_Y1406"), 1, enmRoundType.ROUND_OFF) 'Y1.0.2 四捨五入桁数変更
                    Dim SY1_Y1407 As Decimal = dbReader("tb1_Y1407")
                    Dim SY1_Y1408 As Decimal = dbReader("tb1_Y1408")
                    Dim SY1_Y1410 As Decimal = dbReader("tb1_Y1410")
                    Dim SY1_Y1411 As Decimal = dbReader("tb1_Y1411")
                    Dim SY1_Y1412 As Decimal = dbReader("tb1_Y1412")
                    Dim SY1_Y1501 As Decimal = dbReader("tb1_Y1501")
                    Dim SY1_Y1502 As Decimal = dbReader("tb1_Y1502")
                    Dim SY1_Y1506 As Decimal = _commonHelper.Round(dbReader("tb1_Y1506"), 1, enmRoundType.ROUND_OFF) 'Y1.0.2 四捨五入桁数変更
                    Dim SY1_Y1507 As Decimal = dbReader("tb1_Y1507")
                    Dim SY1_Y1508 As Decimal = dbReader("tb1_Y1508")
                    Dim SY1_Y1510 As Decimal = dbReader("tb1_Y1510")
                    Dim SY1_Y1511 As Decimal = dbReader("tb1_Y1511")
                    Dim SY1_Y1512 As Decimal = dbReader("tb1_Y1512")

                    '---------------------------------------------------------------------------------
                    ' 様式Y1.1(1)
                    '---------------------------------------------------------------------------------
                    '(12)
                    '割合 Y1.1.1
                    Dim S_Y1_Y101 As Decimal = Refer2("様式Y11", "Y101", "年度 = '" & SY1_年度 & "'" & " And 都道府県番号 = " & SY1_都道府県番号 & " And 保険者番号 = " & SY1_保険者番号 & " And DIV = 1", "")
                    '割合 Y1.1.2  'Y1.0.2 四捨五入桁数変更
                    Dim S_Y1_Y102 As Decimal = _commonHelper.Round(Refer2("様式Y11", "Y102", "年度 = '" & SY1_年度 & "'" & " And 都道府県番号 = " & SY1_都道府県番号 & " And 保険者番号 = " & SY1_保険者番号 & " And DIV = 1", ""), 3, enmRoundType.ROUND_OFF)
                    'Y1.3.0二-B
                    Dim S_Y1_Y301 As Decimal = Refer2("様式Y11", "Y301", "年度 = '" & SY1_年度 & "'" & " And 都道府県番号 = " & SY1_都道府県番号 & " And 保険者番号 = " & SY1_保険者番号 & " And DIV = 5", "")
                    ' Y101 and Y102 above come from the DIV = 1 row of 様式Y11. This and every later
                    ' 様式Y11 lookup read the DIV = 5 row of the same year, prefecture and insurer,
                    ' and each call is a separate query.
                    Dim S_Y1_Y302 As Decimal = Refer2("様式Y11", "Y302", "年度 = '" & SY1_年度 & "'" & " And 都道府県番号 = " & SY1_都道府県番号 & " And 保険者番号 = " & SY1_保険者番号 & " And DIV = 5", "")
                    Dim S_Y1_Y401 As Decimal = Refer2("様式Y11", "Y401", "年度 = '" & SY1_年度 & "'" & " And 都道府県番号 = " & SY1_都道府県番号 & " And 保険者番号 = " & SY1_保険者番号 & " And DIV = 5", "")
                    Dim S_Y1_Y402 As Decimal = Refer2("様式Y11", "Y402", "年度 = '" & SY1_年度 & "'" & " And 都道府県番号 = " & SY1_都道府県番号 & " And 保険者番号 = " & SY1_保険者番号 & " And DIV = 5", "")
                    Dim S_Y1_Y501 As Decimal = Refer2("様式Y11", "Y501", "年度 = '" & SY1_年度 & "'" & " And 都道府県番号 = " & SY1_都道府県番号 & " And 保険者番号 = " & SY1_保険者番号 & " And DIV = 5", "")
                    Dim S_Y1_Y502 As Decimal = Refer2("様式Y11", "Y502", "年度 = '" & SY1_年度 & "'" & " And 都道府県番号 = " & SY1_都道府県番号 & " And 保険者番号 = " & SY1_保険者番号 & " And DIV = 5", "")
                    Dim S_Y1_Y601 As Decimal = Refer2("様式Y11", "Y601", "年度 = '" & SY1_年度 & "'" & " And 都道府県番号 = " & SY1_都道府県番号 & " And 保険者番号 = " & SY1_保険者番号 & " And DIV = 5", "")
                    Dim S_Y1_Y602 As Decimal = Refer2("様式Y11", "Y602", "年度 = '" & SY1_年度 & "'" & " And 都道府県番号 = " & SY1_都道府県番号 & " And 保険者番号 = " & SY1_保険者番号 & " And DIV = 5", "")
                    Dim S_Y1_Y701 As Decimal = Refer2("様式Y11", "Y701", "年度 = '" & SY1_年度 & "'" & " And 都道府県番号 = " & SY1_都道府県番号 & " And 保険者番号 = " & SY1_保険者番号 & " And DIV = 5", "")
                    Dim S_Y1_Y702 As Decimal = Refer2("様式Y11", "Y702", "年度 = '" & SY1_年度 & "'" & " And 都道府県番号 = " & SY1_都道府県番号 & " And 保険者番号 = " & SY1_保険者番号 & " And DIV = 5", "")
                    Dim S_Y1_Y801 As Decimal = Refer2("様式Y11", "Y801", "年度 = '" & SY1_年度 & "'" & " And 都道府県番号 = " & SY1_都道府県番号 & " And 保険者番号 = " & SY1_保険者番号 & " And DIV = 5", "")
                    Dim S_Y1_Y802 As Decimal = Refer2("様式Y11", "Y802", "年度 = '" & SY1_年度 & "'" & " And 都道府県番号 = " & SY1_都道府県番号 & " And 保険者番号 = " & SY1_保険者番号 & " And DIV = 5", "")
                    Dim S_Y1_Y901 As Decimal = Refer2("様式Y11", "Y901", "年度 = '" & SY1_年度 & "'" & " And 都道府県番号 = " & SY1_都道府県番号 & " And 保険者番号 = " & SY1_保険者番号 & " And DIV = 5", "")
                    Dim S_Y1_Y902 As Decimal = Refer2("様式Y11", "Y902", "年度 = '" & SY1_年度 & "'" & " And 都道府県番号 = " & SY1_都道府県番号 & " And 保険者番号 = " & SY1_保険者番号 & " And DIV = 5", "")
                    'Y1.3.1二-A
                    Dim S_Y1_Y304 As Decimal = Refer2("様式Y11", "Y304", "年度 = '" & SY1_年度 & "'" & " And 都道府県番号 = " & SY1_都道府県番号 & " And 保険者番号 = " & SY1_保険者番号 & " And DIV = 5", "")
                    Dim S_Y1_Y316 As Decimal = Refer2("様式Y11", "Y316", "年度 = '" & SY1_年度 & "'" & " And 都道府県番号 = " & SY1_都道府県番号 & " And 保険者番号 = " & SY1_保険者番号 & " And DIV = 5", "")
                    Dim S_Y1_Y317 As Decimal = Refer2("様式Y11", "Y317", "年度 = '" & SY1_年度 & "'" & " And 都道府県番号 = " & SY1_都道府県番号 & " And 保険者番号 = " & SY1_保険者番号 & " And DIV = 5", "")

                    Dim S_Y1_Y404 As Decimal = Refer2("様式Y11", "Y404", "年度 = '" & SY1_年度 & "'" & " And 都道府県番号 = " & SY1_都道府県番号 & " And 保険者番号 = " & SY1_保険者番号 & " And DIV = 5", "")
                    Dim S_Y1_Y416 As Decimal = Refer2("様式Y11", "Y416", "年度 = '" & SY1_年度 & "'" & " And 都道府県番号 = " & SY1_都道府県番号 & " And 保険者番号 = " & SY1_保険者番号 & " And DIV = 5", "")
                    Dim S_Y1_Y417 As Decimal = Refer2("様式Y11", "Y417", "年度 = '" & SY1_年度 & "'" & " And 都道府県番号 = " & SY1_都道府県番号 & " And 保険者番号 = " & SY1_保険者番号 & " And DIV = 5", "")

                    Dim S_Y1_Y504 As Decimal = Refer2("様式Y11", "Y504", "年度 = '" & SY1_年度 & "'" & " And 都道府県番号 = " & SY1_都道府県番号 & " And 保険者番号 = " & SY1_保険者番号 & " And DIV = 5", "")
                    Dim S_Y1_Y516 As Decimal = Refer2("様式Y11", "Y516", "年度 = '" & SY1_年度 & "'" & " And 都道府県番号 = " & SY1_都道府県番号 & " And 保険者番号 = " & SY1_保険者番号 & " And DIV = 5", "")
                    Dim S_Y1_Y517 As Decimal = Refer2("様式Y11", "Y517", "年度 = '" & SY1_年度 & "'" & " And 都道府県番号 = " & SY1_都道府県番号 & " And 保険者番号 = " & SY1_保険者番号 & " And DIV = 5", "")

                    Dim S_Y1_Y604 As Decimal = Refer2("様式Y11", "Y604", "年度 = '" & SY1_年度 & "'" & " And 都道府県番号 = " & SY1_都道府県番号 & " And 保険者番号 = " & SY1_保険者番号 & " And DIV = 5", "")
                    Dim S_Y1_Y616 As Decimal = Refer2("様式Y11", "Y616", "年度 = '" & SY1_年度 & "'" & " And 都道府県番号 = " & SY1_都道府県番号 & " And 保険者番号 = " & SY1_保険者番号 & " And DIV = 5", "")
                    Dim S_Y1_Y617 As Decimal = Refer2("様式Y11", "Y617", "年度 = '" & SY1_年度 & "'" & " And 都道府県番号 = " & SY1_都道府県番号 & " And 保険者番号 = " & SY1_保険者番号 & " And DIV = 5", "")

                    Dim S_Y1_Y704 As Decimal = Refer2("様式Y11", "Y704", "年度 = '" & SY1_年度 & "'" & " And 都道府県番号 = " & SY1_都道府県番号 & " And 保険者番号 = " & SY1_保険者番号 & " And DIV = 5", "")
                    Dim S_Y1_Y716 As Decimal = Refer2("様式Y11", "Y716", "年度 = '" & SY1_年度 & "'" & " And 都道府県番号 = " & SY1_都道府県番号 & " And 保険者番号 = " & SY1_保険者番号 & " And DIV = 5", "")
                    Dim S_Y1_Y717 As Decimal = Refer2("様式Y11", "Y717", "年度 = '" & SY1_年度 & "'" & " And 都道府県番号 = " & SY1_都道府県番号 & " And 保険者番号 = " & SY1_保険者番号 & " And DIV = 5", "")

                    Dim S_Y1_Y804 As Decimal = Refer2("様式Y11", "Y804", "年度 = '" & SY1_年度 & "'" & " And 都道府県番号 = " & SY1_都道府県番号 & " And 保険者番号 = " & SY1_保険者番号 & " And DIV = 5", "")
                    Dim S_Y1_Y816 As Decimal = Refer2("様式Y11", "Y816", "年度 = '" & SY1_年度 & "'" & " And 都道府県番号 = " & SY1_都道府県番号 & " And 保険者番号 = " & SY1_保険者番号 & " And DIV = 5", "")
                    Dim S_Y1_Y817 As Decimal = Refer2("様式Y11", "Y817", "年度 = '" & SY1_年度 & "'" & " And 都道府県番号 = " & SY1_都道府県番号 & " And 保険者番号 = " & SY1_保険者番号 & " And DIV = 5", "")

                    Dim S_Y1_Y904 As Decimal = Refer2("様式Y11", "Y904", "年度 = '" & SY1_年度 & "'" & " And 都道府県番号 = " & SY1_都道府県番号 & " And 保険者番号 = " & SY1_保険者番号 & " And DIV = 5", "")
                    Dim S_Y1_Y916 As Decimal = Refer2("様式Y11", "Y916", "年度 = '" & SY1_年度 & "'" & " And 都道府県番号 = " & SY1_都道府県番号 & " And 保険者番号 = " & SY1_保険者番号 & " And DIV = 5", "")
                    Dim S_Y1_Y917 As Decimal = Refer2("様式Y11", "Y917", "年度 = '" & SY1_年度 & "'" & " And 都道府県番号 = " & SY1_都道府県番号 & " And 保険者番号 = " & SY1_保険者番号 & " And DIV = 5", "")
                    '施設予防No.1
                    Dim d備考2A1 As Decimal = If(S_Y1_Y302 = 1 Or S_Y1_Y302 = 3, S_Y1_Y301, 0)
                    Dim d備考2B1 As Decimal = If(S_Y1_Y402 = 1 Or S_Y1_Y402 = 3, S_Y1_Y401, 0)
                    Dim d備考2C1 As Decimal = If(S_Y1_Y502 = 1 Or S_Y1_Y502 = 3, S_Y1_Y501, 0)
                    Dim d備考2D1 As Decimal = If(S_Y1_Y602 = 1 Or S_Y1_Y602 = 3, S_Y1_Y601, 0)
                    Dim d備考2E1 As Decimal = If(S_Y1_Y702 = 1 Or S_Y1_Y702 = 3, S_Y1_Y701, 0)
                    Dim d備考2F1 As Decimal = If(S_Y1_Y802 = 1 Or S_Y1_Y802 = 3, S_Y1_Y801, 0)
                    Dim d備考2G1 As Decimal = If(S_Y1_Y902 = 1 Or S_Y1_Y902 = 3, S_Y1_Y901, 0)
                    '居住系No.1
                    Dim d備考2A2 As Decimal = If(SY1_Y1002 = 1 Or SY1_Y1002 = 3, SY1_Y1001, 0)
                    Dim d備考2B2 As Decimal = If(SY1_Y1102 = 1 Or SY1_Y1102 = 3, SY1_Y1101, 0)
                    Dim d備考2C2 As Decimal = If(SY1_Y1202 = 1 Or SY1_Y1202 = 3, SY1_Y1201, 0)
                    Dim d備考2D2 As Decimal = If(SY1_Y1302 = 1 Or SY1_Y1302 = 3, SY1_Y1301, 0)
                    Dim d備考2E2 As Decimal = If(SY1_Y1402 = 1 Or SY1_Y1402 = 3, SY1_Y1401, 0)
                    Dim d備考2F2 As Decimal = If(SY1_Y1502 = 1 Or SY1_Y1502 = 3, SY1_Y1501, 0)

                    ' All six blocks classify with the same S_Y1_Y102 ratio and differ only in
                    ' their own Y1x02 code. The result, 1 to 4, is written to Y1x04 and labelled
                    ' in Y1x05.
                    Dim d備考1A1 As Decimal = CalculateRemark1Variant132(S_Y1_Y102, SY1_Y1002)
                    ' Declared apart from its assignment, unlike the rates of the other five
                    ' blocks. It holds the rate rounded to four places, which is both applied
                    ' below and written to Y1014.
                    Dim YF003 As Decimal

                    ' With 入力フラグ = 1 the rate already stored in Y1014 is kept, so an entered rate
                    ' survives recalculation; it is still rounded and written back. Otherwise
                    ' classifications 1 and 3 look up TBL02 in 様式Y1TBL032 by the rounded Y1006 and
                    ' the year, 2 and 4 use a factor of 1, and any other code gives 0.
                    YF003 = _commonHelper.Round(If(SY1_入力フラグ = 1, dbReader("tb1_Y1014"), If(d備考1A1 = 1 Or d備考1A1 = 3, Refer2("様式Y1TBL032", "TBL02", "TBL01 = " & SY1_Y1006 & " And NENDO = '" & SY1_年度 & "'", ""), If(d備考1A1 = 2 Or d備考1A1 = 4, 1, 0))), 4, enmRoundType.ROUND_OFF) '四捨五入桁数変更

                    '施設予防No.1
                    Dim d備考9A1 As Decimal = SY1_Y1007 - SY1_Y1008 - SY1_Y1010 - SY1_Y1011
                    ' Classifications 1 and 3 apply the rate to Y1007 less Y1010 and round the
                    ' product; 2 and 4 take the difference as is; anything else gives 0. For
                    ' example, Y1007 = 10000, Y1010 = 2000 and a rate of 0.9 give 7200 under code
                    ' 1, and 8000 under code 2.
                    Dim d備考3A1 As Decimal = If(d備考1A1 = 1 Or d備考1A1 = 3, _commonHelper.Round((SY1_Y1007 - SY1_Y1010) * YF003, 0, enmRoundType.ROUND_DOWN), If(d備考1A1 = 2 Or d備考1A1 = 4, SY1_Y1007 - SY1_Y1010, 0))
                    ' Takes d備考3A1 as an input, so it must stay after that line; the same holds in
                    ' the five blocks below.
                    Dim dY1017 As Decimal = CalculateRemark3Variant132(d備考1A1, SY1_Y1007, SY1_Y1010, SY1_Y1012, d備考3A1)

                    ' Second block: the shared ratio S_Y1_Y102, this time with the Y1102 code.
                    Dim d備考1B1 As Decimal = CalculateRemark1Variant132(S_Y1_Y102, SY1_Y1102)
                    ' Same rule as YF003, for the Y11xx columns. Each block keys the rate lookup
                    ' on its own rounded Y1x06 and reads its own stored Y1x14 when 入力フラグ = 1.
                    Dim YF003_2 As Decimal = _commonHelper.Round(If(SY1_入力フラグ = 1, dbReader("tb1_Y1114"), If(d備考1B1 = 1 Or d備考1B1 = 3, Refer2("様式Y1TBL032", "TBL02", "TBL01 = " & SY1_Y1106 & " And NENDO = '" & SY1_年度 & "'", ""), If(d備考1B1 = 2 Or d備考1B1 = 4, 1, 0))), 4, enmRoundType.ROUND_OFF) '四捨五入桁数変更
                    '居住系
                    Dim d備考9B1 As Decimal = SY1_Y1107 - SY1_Y1108 - SY1_Y1110 - SY1_Y1111
                    ' For example, Y1107 = 12345, Y1110 = 45 and a rate of 0.8333 give 12300 ×
                    ' 0.8333 = 10249.59, rounded down to 10249 under code 1 or 3. Under code 2 or
                    ' 4 the result is 12300.
                    Dim d備考3B1 As Decimal = If(d備考1B1 = 1 Or d備考1B1 = 3, _commonHelper.Round((SY1_Y1107 - SY1_Y1110) * YF003_2, 0, enmRoundType.ROUND_DOWN), If(d備考1B1 = 2 Or d備考1B1 = 4, SY1_Y1107 - SY1_Y1110, 0))
                    ' Unlike dY1217, the helper's result is used unrounded here, as it is in the
                    ' Y10xx, Y13xx, Y14xx and Y15xx blocks.
                    Dim dY1117 As Decimal = CalculateRemark3Variant132(d備考1B1, SY1_Y1107, SY1_Y1110, SY1_Y1112, d備考3B1)

                    ' Third block, for the Y12xx columns. Of the six blocks, only this one rounds
                    ' its Y1x17 result afterwards.
                    Dim d備考1B2 As Decimal = CalculateRemark1Variant132(S_Y1_Y102, SY1_Y1202)
                    ' Keys the lookup on the rounded Y1206, and keeps the stored Y1214 when 入力フラグ
                    ' = 1.
                    Dim YF003_3 As Decimal = _commonHelper.Round(If(SY1_入力フラグ = 1, dbReader("tb1_Y1214"), If(d備考1B2 = 1 Or d備考1B2 = 3, Refer2("様式Y1TBL032", "TBL02", "TBL01 = " & SY1_Y1206 & " And NENDO = '" & SY1_年度 & "'", ""), If(d備考1B2 = 2 Or d備考1B2 = 4, 1, 0))), 4, enmRoundType.ROUND_OFF) '四捨五入桁数変更
                    '施設予防No.2
                    Dim d備考9B2 As Decimal = SY1_Y1207 - SY1_Y1208 - SY1_Y1210 - SY1_Y1211
                    ' Same rated-amount rule as d備考3A1, applied to the Y12xx columns.
                    Dim d備考3B2 As Decimal = If(d備考1B2 = 1 Or d備考1B2 = 3, _commonHelper.Round((SY1_Y1207 - SY1_Y1210) * YF003_3, 0, enmRoundType.ROUND_DOWN), If(d備考1B2 = 2 Or d備考1B2 = 4, SY1_Y1207 - SY1_Y1210, 0))
                    ' Only this block rounds the helper's result before it is stored in Y1217 and
                    ' added into Y1617, the Y17xx to Y20xx buckets and Y2117.
                    Dim dY1217 As Decimal = _commonHelper.Round(CalculateRemark3Variant132(d備考1B2, SY1_Y1207, SY1_Y1210, SY1_Y1212, d備考3B2), 0, enmRoundType.ROUND_DOWN)

                    ' Fourth block, for the Y13xx columns, classified with the Y1302 code.
                    Dim d備考1C1 As Decimal = CalculateRemark1Variant132(S_Y1_Y102, SY1_Y1302)
                    ' The lookup key is the rounded Y1306, and the value kept when 入力フラグ = 1 is
                    ' Y1314.
                    Dim YF003_4 As Decimal = _commonHelper.Round(If(SY1_入力フラグ = 1, dbReader("tb1_Y1314"), If(d備考1C1 = 1 Or d備考1C1 = 3, Refer2("様式Y1TBL032", "TBL02", "TBL01 = " & SY1_Y1306 & " And NENDO = '" & SY1_年度 & "'", ""), If(d備考1C1 = 2 Or d備考1C1 = 4, 1, 0))), 4, enmRoundType.ROUND_OFF) '四捨五入桁数変更
                    '居住系
                    Dim d備考9C1 As Decimal = SY1_Y1307 - SY1_Y1308 - SY1_Y1310 - SY1_Y1311
                    ' Rated amount for the Y13xx block. Under codes 1 and 3 the product is cut to
                    ' a whole number with ROUND_DOWN rather than rounded to the nearest.
                    Dim d備考3C1 As Decimal = If(d備考1C1 = 1 Or d備考1C1 = 3, _commonHelper.Round((SY1_Y1307 - SY1_Y1310) * YF003_4, 0, enmRoundType.ROUND_DOWN), If(d備考1C1 = 2 Or d備考1C1 = 4, SY1_Y1307 - SY1_Y1310, 0))
                    ' The Y1317 value comes straight from the helper and is used unrounded.
                    Dim dY1317 As Decimal = CalculateRemark3Variant132(d備考1C1, SY1_Y1307, SY1_Y1310, SY1_Y1312, d備考3C1)

                    ' Fifth block, for the Y14xx columns, classified with the Y1402 code.
                    Dim d備考1D1 As Decimal = CalculateRemark1Variant132(S_Y1_Y102, SY1_Y1402)
                    ' The lookup key is the rounded Y1406, and Y1414 is kept when 入力フラグ = 1.
                    Dim YF003_5 As Decimal = _commonHelper.Round(If(SY1_入力フラグ = 1, dbReader("tb1_Y1414"), If(d備考1D1 = 1 Or d備考1D1 = 3, Refer2("様式Y1TBL032", "TBL02", "TBL01 = " & SY1_Y1406 & " And NENDO = '" & SY1_年度 & "'", ""), If(d備考1D1 = 2 Or d備考1D1 = 4, 1, 0))), 4, enmRoundType.ROUND_OFF) '四捨五入桁数変更
                    '居住系
                    Dim d備考9D1 As Decimal = SY1_Y1407 - SY1_Y1408 - SY1_Y1410 - SY1_Y1411
                    ' Rated amount for the Y14xx block, written to Y1416.
                    Dim d備考3D1 As Decimal = If(d備考1D1 = 1 Or d備考1D1 = 3, _commonHelper.Round((SY1_Y1407 - SY1_Y1410) * YF003_5, 0, enmRoundType.ROUND_DOWN), If(d備考1D1 = 2 Or d備考1D1 = 4, SY1_Y1407 - SY1_Y1410, 0))
                    ' Y1417 is the helper's result for the Y14xx block, fed by the rated amount
                    ' just computed.
                    Dim dY1417 As Decimal = CalculateRemark3Variant132(d備考1D1, SY1_Y1407, SY1_Y1410, SY1_Y1412, d備考3D1)

                    ' Sixth block, for the Y15xx columns, classified with the Y1502 code.
                    Dim d備考1E1 As Decimal = CalculateRemark1Variant132(S_Y1_Y102, SY1_Y1502)
                    ' The lookup key is the rounded Y1506, and Y1514 is kept when 入力フラグ = 1.
                    Dim YF003_6 As Decimal = _commonHelper.Round(If(SY1_入力フラグ = 1, dbReader("tb1_Y1514"), If(d備考1E1 = 1 Or d備考1E1 = 3, Refer2("様式Y1TBL032", "TBL02", "TBL01 = " & SY1_Y1506 & " And NENDO = '" & SY1_年度 & "'", ""), If(d備考1E1 = 2 Or d備考1E1 = 4, 1, 0))), 4, enmRoundType.ROUND_OFF) '四捨五入桁数変更

                    ' This becomes Y1509. For example, Y1507 = 8000, Y1508 = 1000, Y1510 = 500 and
                    ' Y1511 = 0 give 6500.
                    Dim d備考9E1 As Decimal = SY1_Y1507 - SY1_Y1508 - SY1_Y1510 - SY1_Y1511
                    ' Rated amount for the Y15xx block, written to Y1516.
                    Dim d備考3E1 As Decimal = If(d備考1E1 = 1 Or d備考1E1 = 3, _commonHelper.Round((SY1_Y1507 - SY1_Y1510) * YF003_6, 0, enmRoundType.ROUND_DOWN), If(d備考1E1 = 2 Or d備考1E1 = 4, SY1_Y1507 - SY1_Y1510, 0))
                    ' Computed last among the blocks. The totals and buckets below read every
                    ' block's results, so they must come after this line.
                    Dim dY1517 As Decimal = CalculateRemark3Variant132(d備考1E1, SY1_Y1507, SY1_Y1510, SY1_Y1512, d備考3E1)

                    ' The second Refer2 argument is an SQL expression, so the seven 様式Y11 columns
                    ' are summed by the database before the six 様式Y12 amounts of this row are
                    ' added. The result is stored in Y1607 and feeds Y2107.
                    Dim d備考3AT As Decimal = Refer2("様式Y11", "Y307+Y407+Y507+Y607+Y707+Y807+Y907", "年度 = '" & SY1_年度 & "'" & " And 都道府県番号 = " & SY1_都道府県番号 & " And 保険者番号 = " & SY1_保険者番号 & " And DIV = 5", "") + SY1_Y1007 + SY1_Y1107 + SY1_Y1207 + SY1_Y1307 + SY1_Y1407 + SY1_Y1507
                    ' Same pattern for the 08 columns. For example, 様式Y11 Y308 to Y908 summing to
                    ' 4000, plus this row's six values summing to 1500, give Y1608 = 5500, which
                    ' also feeds Y2108.
                    Dim d備考3AU As Decimal = Refer2("様式Y11", "Y308+Y408+Y508+Y608+Y708+Y808+Y908", "年度 = '" & SY1_年度 & "'" & " And 都道府県番号 = " & SY1_都道府県番号 & " And 保険者番号 = " & SY1_保険者番号 & " And DIV = 5", "") + SY1_Y1008 + SY1_Y1108 + SY1_Y1208 + SY1_Y1308 + SY1_Y1408 + SY1_Y1508
                    ' Unlike the other totals, this one adds the d備考9 values computed in this
                    ' pass, not the stored Y1x09 columns. Y1616 and Y1617 likewise use the freshly
                    ' computed d備考3 and dY values. The 07, 08, 10, 11 and 12 totals use the
                    ' amounts as read.
                    Dim d備考3AV As Decimal = Refer2("様式Y11", "Y309+Y409+Y509+Y609+Y709+Y809+Y909", "年度 = '" & SY1_年度 & "'" & " And 都道府県番号 = " & SY1_都道府県番号 & " And 保険者番号 = " & SY1_保険者番号 & " And DIV = 5", "") + d備考9A1 + d備考9B1 + d備考9B2 + d備考9C1 + d備考9D1 + d備考9E1
                    ' Total of the 10 columns, using the stored Y1x10 amounts. It is stored in
                    ' Y1610 and feeds Y2110.
                    Dim d備考3AW As Decimal = Refer2("様式Y11", "Y310+Y410+Y510+Y610+Y710+Y810+Y910", "年度 = '" & SY1_年度 & "'" & " And 都道府県番号 = " & SY1_都道府県番号 & " And 保険者番号 = " & SY1_保険者番号 & " And DIV = 5", "") + SY1_Y1010 + SY1_Y1110 + SY1_Y1210 + SY1_Y1310 + SY1_Y1410 + SY1_Y1510
                    ' Total of the 11 columns, stored in Y1611 and feeding Y2111.
                    Dim d備考3AX As Decimal = Refer2("様式Y11", "Y311+Y411+Y511+Y611+Y711+Y811+Y911", "年度 = '" & SY1_年度 & "'" & " And 都道府県番号 = " & SY1_都道府県番号 & " And 保険者番号 = " & SY1_保険者番号 & " And DIV = 5", "") + SY1_Y1011 + SY1_Y1111 + SY1_Y1211 + SY1_Y1311 + SY1_Y1411 + SY1_Y1511
                    ' Total of the 12 columns, stored in Y1612 and feeding Y2112.
                    Dim d備考3AY As Decimal = Refer2("様式Y11", "Y312+Y412+Y512+Y612+Y712+Y812+Y912", "年度 = '" & SY1_年度 & "'" & " And 都道府県番号 = " & SY1_都道府県番号 & " And 保険者番号 = " & SY1_保険者番号 & " And DIV = 5", "") + SY1_Y1012 + SY1_Y1112 + SY1_Y1212 + SY1_Y1312 + SY1_Y1412 + SY1_Y1512
                    ' Adds the six d備考3 rated amounts computed above, so it must follow them. The
                    ' total goes to Y1616 and, with Y216 added, to Y2116.
                    Dim d備考3AZ As Decimal = Refer2("様式Y11", "Y316+Y416+Y516+Y616+Y716+Y816+Y916", "年度 = '" & SY1_年度 & "'" & " And 都道府県番号 = " & SY1_都道府県番号 & " And 保険者番号 = " & SY1_保険者番号 & " And DIV = 5", "") + d備考3A1 + d備考3B1 + d備考3B2 + d備考3C1 + d備考3D1 + d備考3E1
                    ' Adds the six Y1x17 results, including the rounded dY1217. It is stored in
                    ' Y1617 and feeds Y2117.
                    Dim d備考3BA As Decimal = Refer2("様式Y11", "Y317+Y417+Y517+Y617+Y717+Y817+Y917", "年度 = '" & SY1_年度 & "'" & " And 都道府県番号 = " & SY1_都道府県番号 & " And 保険者番号 = " & SY1_保険者番号 & " And DIV = 5", "") + dY1017 + dY1117 + dY1217 + dY1317 + dY1417 + dY1517

                    ' A NULL text column is saved back as an empty string; otherwise these values
                    ' are rewritten unchanged.
                    Dim Y1000 As String = If(IsDBNull(dbReader("tb1_Y1000")), "", dbReader("tb1_Y1000"))
                    ' Same NULL-to-empty handling for the other five text columns.
                    Dim Y1100 As String = If(IsDBNull(dbReader("tb1_Y1100")), "", dbReader("tb1_Y1100"))
                    Dim Y1200 As String = If(IsDBNull(dbReader("tb1_Y1200")), "", dbReader("tb1_Y1200"))
                    Dim Y1300 As String = If(IsDBNull(dbReader("tb1_Y1300")), "", dbReader("tb1_Y1300"))
                    Dim Y1400 As String = If(IsDBNull(dbReader("tb1_Y1400")), "", dbReader("tb1_Y1400"))
                    Dim Y1500 As String = If(IsDBNull(dbReader("tb1_Y1500")), "", dbReader("tb1_Y1500"))

                    ' A fresh UPDATE string is built for each row, so every computed column of
                    ' that row is written in one statement.
                    strSQL = "UPDATE 様式Y12 SET "
                    ' Codes outside 1 to 4 store an empty label rather than failing.
                    strSQL &= " Y1003 =  '" & If(SY1_Y1002 = 1, "１号現物", If(SY1_Y1002 = 2, "１号償還払", If(SY1_Y1002 = 3, "２号現物", If(SY1_Y1002 = 4, "２号償還払", "")))) & "'"
                    ' The classification is stored as a bare number; Y1005 carries its text label.
                    strSQL &= ",Y1004 =  " & d備考1A1
                    strSQL &= ",Y1005 =  '" & If(d備考1A1 = 1, "１号該当", If(d備考1A1 = 2, "１号非該当", If(d備考1A1 = 3, "２号該当", If(d備考1A1 = 4, "２号非該当", "")))) & "'"
                    ' d備考9A1 is Y1007 less Y1008, Y1010 and Y1011; for example, 10000 − 1500 −
                    ' 2000 − 500 = 6000.
                    strSQL &= ",Y1009 =  " & d備考9A1
                    ' Under 入力フラグ = 1 this still rewrites Y1014, with the stored rate rounded to
                    ' four places. For example, 0.91237 becomes 0.9124.
                    strSQL &= ",Y1014 =  " & YF003
                    ' Y1016 receives the rated amount. It and Y1017 below are also part of the
                    ' Y1616 and Y1617 totals and one bucket pair each.
                    strSQL &= ",Y1016 =  " & d備考3A1
                    strSQL &= ",Y1017 =  " & dY1017

                    ' Same code labelling as Y1003, applied to the second block's code Y1102.
                    strSQL &= ",Y1103 =  '" & If(SY1_Y1102 = 1, "１号現物", If(SY1_Y1102 = 2, "１号償還払", If(SY1_Y1102 = 3, "２号現物", If(SY1_Y1102 = 4, "２号償還払", "")))) & "'"
                    strSQL &= ",Y1104 =  " & d備考1B1
                    strSQL &= ",Y1105 =  '" & If(d備考1B1 = 1, "１号該当", If(d備考1B1 = 2, "１号非該当", If(d備考1B1 = 3, "２号該当", If(d備考1B1 = 4, "２号非該当", "")))) & "'"
                    strSQL &= ",Y1109 =  " & d備考9B1
                    strSQL &= ",Y1114 =  " & YF003_2
                    strSQL &= ",Y1116 =  " & d備考3B1
                    strSQL &= ",Y1117 =  " & dY1117

                    ' Same code labelling, applied to the third block's code Y1202.
                    strSQL &= ",Y1203 =  '" & If(SY1_Y1202 = 1, "１号現物", If(SY1_Y1202 = 2, "１号償還払", If(SY1_Y1202 = 3, "２号現物", If(SY1_Y1202 = 4, "２号償還払", "")))) & "'"
                    strSQL &= ",Y1204 =  " & d備考1B2
                    strSQL &= ",Y1205 =  '" & If(d備考1B2 = 1, "１号該当", If(d備考1B2 = 2, "１号非該当", If(d備考1B2 = 3, "２号該当", If(d備考1B2 = 4, "２号非該当", "")))) & "'"
                    strSQL &= ",Y1209 =  " & d備考9B2
                    strSQL &= ",Y1214 =  " & YF003_3
                    strSQL &= ",Y1216 =  " & d備考3B2
                    ' dY1217 has already been cut to a whole number before it is written here.
                    strSQL &= ",Y1217 =  " & dY1217

                    ' Same code labelling, applied to the fourth block's code Y1302.
                    strSQL &= ",Y1303 =  '" & If(SY1_Y1302 = 1, "１号現物", If(SY1_Y1302 = 2, "１号償還払", If(SY1_Y1302 = 3, "２号現物", If(SY1_Y1302 = 4, "２号償還払", "")))) & "'"
                    strSQL &= ",Y1304 =  " & d備考1C1
                    strSQL &= ",Y1305 =  '" & If(d備考1C1 = 1, "１号該当", If(d備考1C1 = 2, "１号非該当", If(d備考1C1 = 3, "２号該当", If(d備考1C1 = 4, "２号非該当", "")))) & "'"
                    strSQL &= ",Y1309 =  " & d備考9C1
                    strSQL &= ",Y1314 =  " & YF003_4
                    strSQL &= ",Y1316 =  " & d備考3C1
                    strSQL &= ",Y1317 =  " & dY1317

                    ' Same code labelling, applied to the fifth block's code Y1402.
                    strSQL &= ",Y1403 =  '" & If(SY1_Y1402 = 1, "１号現物", If(SY1_Y1402 = 2, "１号償還払", If(SY1_Y1402 = 3, "２号現物", If(SY1_Y1402 = 4, "２号償還払", "")))) & "'"
                    strSQL &= ",Y1404 =  " & d備考1D1
                    strSQL &= ",Y1405 =  '" & If(d備考1D1 = 1, "１号該当", If(d備考1D1 = 2, "１号非該当", If(d備考1D1 = 3, "２号該当", If(d備考1D1 = 4, "２号非該当", "")))) & "'"
                    strSQL &= ",Y1409 =  " & d備考9D1
                    strSQL &= ",Y1414 =  " & YF003_5
                    strSQL &= ",Y1416 =  " & d備考3D1
                    strSQL &= ",Y1417 =  " & dY1417

                    ' Same code labelling, applied to the sixth block's code Y1502.
                    strSQL &= ",Y1503 =  '" & If(SY1_Y1502 = 1, "１号現物", If(SY1_Y1502 = 2, "１号償還払", If(SY1_Y1502 = 3, "２号現物", If(SY1_Y1502 = 4, "２号償還払", "")))) & "'"
                    strSQL &= ",Y1504 =  " & d備考1E1
                    strSQL &= ",Y1505 =  '" & If(d備考1E1 = 1, "１号該当", If(d備考1E1 = 2, "１号非該当", If(d備考1E1 = 3, "２号該当", If(d備考1E1 = 4, "２号非該当", "")))) & "'"
                    strSQL &= ",Y1509 =  " & d備考9E1
                    strSQL &= ",Y1514 =  " & YF003_6
                    strSQL &= ",Y1516 =  " & d備考3E1
                    strSQL &= ",Y1517 =  " & dY1517


                    ' Counts Yn01 only where the paired code is 1 or 3, the codes labelled 現物 in
                    ' the Y1x03 text. That covers seven entries from 様式Y11, Y3xx to Y9xx, and six
                    ' from this row.
                    strSQL &= ",Y1601 =  " & d備考2A1 + d備考2B1 + d備考2C1 + d備考2D1 + d備考2E1 + d備考2F1 + d備考2G1 + d備考2A2 + d備考2B2 + d備考2C2 + d備考2D2 + d備考2E2 + d備考2F2
                    ' The Y16xx totals are written from values computed before this statement.
                    ' Each covers both the 様式Y11 DIV = 5 row and this row's six blocks.
                    strSQL &= ",Y1607 =  " & d備考3AT
                    strSQL &= ",Y1608 =  " & d備考3AU
                    strSQL &= ",Y1609 =  " & d備考3AV
                    strSQL &= ",Y1610 =  " & d備考3AW
                    strSQL &= ",Y1611 =  " & d備考3AX
                    strSQL &= ",Y1612 =  " & d備考3AY
                    ' Y1616 holds the combined rated amounts, and the Y1716 to Y2016 buckets below
                    ' split the same items by code.
                    strSQL &= ",Y1616 =  " & d備考3AZ
                    strSQL &= ",Y1617 =  " & d備考3BA

                    '定員 
                    strSQL &= ",Y1716 =  " & If(S_Y1_Y304 = 1, S_Y1_Y316, 0) + If(S_Y1_Y404 = 1, S_Y1_Y416, 0) + If(S_Y1_Y504 = 1, S_Y1_Y516, 0) + If(S_Y1_Y604 = 1, S_Y1_Y616, 0) + If(S_Y1_Y704 = 1, S_Y1_Y716, 0) + If(S_Y1_Y804 = 1, S_Y1_Y816, 0) + If(S_Y1_Y904 = 1, S_Y1_Y916, 0) + If(d備考1A1 = 1, d備考3A1, 0) + If(d備考1B1 = 1, d備考3B1, 0) + If(d備考1B2 = 1, d備考3B2, 0) + If(d備考1C1 = 1, d備考3C1, 0) + If(d備考1D1 = 1, d備考3D1, 0) + If(d備考1E1 = 1, d備考3E1, 0)
                    ' The Y1716 to Y2017 pairs split the same items that Y1616 and Y1617 total, by
                    ' code. 様式Y11 entries are split by their Yn04 code and each 様式Y12 block by its
                    ' classification d備考1xx, into buckets 1, 2, 3 and 4 in that order. An item
                    ' whose code is outside 1 to 4 lands in no bucket, and then the four pairs no
                    ' longer add up to Y1616 and Y1617.
                    strSQL &= ",Y1717 =  " & If(S_Y1_Y304 = 1, S_Y1_Y317, 0) + If(S_Y1_Y404 = 1, S_Y1_Y417, 0) + If(S_Y1_Y504 = 1, S_Y1_Y517, 0) + If(S_Y1_Y604 = 1, S_Y1_Y617, 0) + If(S_Y1_Y704 = 1, S_Y1_Y717, 0) + If(S_Y1_Y804 = 1, S_Y1_Y817, 0) + If(S_Y1_Y904 = 1, S_Y1_Y917, 0) + If(d備考1A1 = 1, dY1017, 0) + If(d備考1B1 = 1, dY1117, 0) + If(d備考1B2 = 1, dY1217, 0) + If(d備考1C1 = 1, dY1317, 0) + If(d備考1D1 = 1, dY1417, 0) + If(d備考1E1 = 1, dY1517, 0)
                    '短期入所生活介護
                    strSQL &= ",Y1816 =  " & If(S_Y1_Y304 = 2, S_Y1_Y316, 0) + If(S_Y1_Y404 = 2, S_Y1_Y416, 0) + If(S_Y1_Y504 = 2, S_Y1_Y516, 0) + If(S_Y1_Y604 = 2, S_Y1_Y616, 0) + If(S_Y1_Y704 = 2, S_Y1_Y716, 0) + If(S_Y1_Y804 = 2, S_Y1_Y816, 0) + If(S_Y1_Y904 = 2, S_Y1_Y916, 0) + If(d備考1A1 = 2, d備考3A1, 0) + If(d備考1B1 = 2, d備考3B1, 0) + If(d備考1B2 = 2, d備考3B2, 0) + If(d備考1C1 = 2, d備考3C1, 0) + If(d備考1D1 = 2, d備考3D1, 0) + If(d備考1E1 = 2, d備考3E1, 0)
                    ' Bucket 2 of the 17 columns, matching the items of Y1816 one for one.
                    strSQL &= ",Y1817 =  " & If(S_Y1_Y304 = 2, S_Y1_Y317, 0) + If(S_Y1_Y404 = 2, S_Y1_Y417, 0) + If(S_Y1_Y504 = 2, S_Y1_Y517, 0) + If(S_Y1_Y604 = 2, S_Y1_Y617, 0) + If(S_Y1_Y704 = 2, S_Y1_Y717, 0) + If(S_Y1_Y804 = 2, S_Y1_Y817, 0) + If(S_Y1_Y904 = 2, S_Y1_Y917, 0) + If(d備考1A1 = 2, dY1017, 0) + If(d備考1B1 = 2, dY1117, 0) + If(d備考1B2 = 2, dY1217, 0) + If(d備考1C1 = 2, dY1317, 0) + If(d備考1D1 = 2, dY1417, 0) + If(d備考1E1 = 2, dY1517, 0)
                    '医療でのみ入力あり
                    strSQL &= ",Y1916 =  " & If(S_Y1_Y304 = 3, S_Y1_Y316, 0) + If(S_Y1_Y404 = 3, S_Y1_Y416, 0) + If(S_Y1_Y504 = 3, S_Y1_Y516, 0) + If(S_Y1_Y604 = 3, S_Y1_Y616, 0) + If(S_Y1_Y704 = 3, S_Y1_Y716, 0) + If(S_Y1_Y804 = 3, S_Y1_Y816, 0) + If(S_Y1_Y904 = 3, S_Y1_Y916, 0) + If(d備考1A1 = 3, d備考3A1, 0) + If(d備考1B1 = 3, d備考3B1, 0) + If(d備考1B2 = 3, d備考3B2, 0) + If(d備考1C1 = 3, d備考3C1, 0) + If(d備考1D1 = 3, d備考3D1, 0) + If(d備考1E1 = 3, d備考3E1, 0)
                    ' Bucket 3 of the 17 columns, matching the items of Y1916 one for one.
                    strSQL &= ",Y1917 =  " & If(S_Y1_Y304 = 3, S_Y1_Y317, 0) + If(S_Y1_Y404 = 3, S_Y1_Y417, 0) + If(S_Y1_Y504 = 3, S_Y1_Y517, 0) + If(S_Y1_Y604 = 3, S_Y1_Y617, 0) + If(S_Y1_Y704 = 3, S_Y1_Y717, 0) + If(S_Y1_Y804 = 3, S_Y1_Y817, 0) + If(S_Y1_Y904 = 3, S_Y1_Y917, 0) + If(d備考1A1 = 3, dY1017, 0) + If(d備考1B1 = 3, dY1117, 0) + If(d備考1B2 = 3, dY1217, 0) + If(d備考1C1 = 3, dY1317, 0) + If(d備考1D1 = 3, dY1417, 0) + If(d備考1E1 = 3, dY1517, 0)
                    '九州で認知症対応
                    strSQL &= ",Y2016 =  " & If(S_Y1_Y304 = 4, S_Y1_Y316, 0) + If(S_Y1_Y404 = 4, S_Y1_Y416, 0) + If(S_Y1_Y504 = 4, S_Y1_Y516, 0) + If(S_Y1_Y604 = 4, S_Y1_Y616, 0) + If(S_Y1_Y704 = 4, S_Y1_Y716, 0) + If(S_Y1_Y804 = 4, S_Y1_Y816, 0) + If(S_Y1_Y904 = 4, S_Y1_Y916, 0) + If(d備考1A1 = 4, d備考3A1, 0) + If(d備考1B1 = 4, d備考3B1, 0) + If(d備考1B2 = 4, d備考3B2, 0) + If(d備考1C1 = 4, d備考3C1, 0) + If(d備考1D1 = 4, d備考3D1, 0) + If(d備考1E1 = 4, d備考3E1, 0)
                    ' Bucket 4 of the 17 columns, matching the items of Y2016 one for one.
                    strSQL &= ",Y2017 =  " & If(S_Y1_Y304 = 4, S_Y1_Y317, 0) + If(S_Y1_Y404 = 4, S_Y1_Y417, 0) + If(S_Y1_Y504 = 4, S_Y1_Y517, 0) + If(S_Y1_Y604 = 4, S_Y1_Y617, 0) + If(S_Y1_Y704 = 4, S_Y1_Y717, 0) + If(S_Y1_Y804 = 4, S_Y1_Y817, 0) + If(S_Y1_Y904 = 4, S_Y1_Y917, 0) + If(d備考1A1 = 4, dY1017, 0) + If(d備考1B1 = 4, dY1117, 0) + If(d備考1B2 = 4, dY1217, 0) + If(d備考1C1 = 4, dY1317, 0) + If(d備考1D1 = 4, dY1417, 0) + If(d備考1E1 = 4, dY1517, 0)

                    ' Each Y21xx adds the 様式Y11 Y2xx value to the matching Y16xx total of this
                    ' row. For example, Y207 = 50000 and d備考3AT = 30000 give Y2107 = 80000.
                    strSQL &= ",Y2107 =  " & Refer2("様式Y11", "Y207", "年度 = '" & SY1_年度 & "'" & " And 都道府県番号 = " & SY1_都道府県番号 & " And 保険者番号 = " & SY1_保険者番号 & " And DIV = 5", "") + d備考3AT
                    ' Same rule as Y2107, here adding Y208 to the Y1608 total.
                    strSQL &= ",Y2108 =  " & Refer2("様式Y11", "Y208", "年度 = '" & SY1_年度 & "'" & " And 都道府県番号 = " & SY1_都道府県番号 & " And 保険者番号 = " & SY1_保険者番号 & " And DIV = 5", "") + d備考3AU
                    ' Adds Y209 to the Y1609 total, which includes this pass's recomputed d備考9
                    ' values.
                    strSQL &= ",Y2109 =  " & Refer2("様式Y11", "Y209", "年度 = '" & SY1_年度 & "'" & " And 都道府県番号 = " & SY1_都道府県番号 & " And 保険者番号 = " & SY1_保険者番号 & " And DIV = 5", "") + d備考3AV
                    strSQL &= ",Y2110 =  " & Refer2("様式Y11", "Y210", "年度 = '" & SY1_年度 & "'" & " And 都道府県番号 = " & SY1_都道府県番号 & " And 保険者番号 = " & SY1_保険者番号 & " And DIV = 5", "") + d備考3AW
                    strSQL &= ",Y2111 =  " & Refer2("様式Y11", "Y211", "年度 = '" & SY1_年度 & "'" & " And 都道府県番号 = " & SY1_都道府県番号 & " And 保険者番号 = " & SY1_保険者番号 & " And DIV = 5", "") + d備考3AX
                    strSQL &= ",Y2112 =  " & Refer2("様式Y11", "Y212", "年度 = '" & SY1_年度 & "'" & " And 都道府県番号 = " & SY1_都道府県番号 & " And 保険者番号 = " & SY1_保険者番号 & " And DIV = 5", "") + d備考3AY
                    ' Adds Y216 to the Y1616 total of rated amounts.
                    strSQL &= ",Y2116 =  " & Refer2("様式Y11", "Y216", "年度 = '" & SY1_年度 & "'" & " And 都道府県番号 = " & SY1_都道府県番号 & " And 保険者番号 = " & SY1_保険者番号 & " And DIV = 5", "") + d備考3AZ
                    ' Adds Y217 to the Y1617 total, which already includes the rounded dY1217.
                    strSQL &= ",Y2117 =  " & Refer2("様式Y11", "Y217", "年度 = '" & SY1_年度 & "'" & " And 都道府県番号 = " & SY1_都道府県番号 & " And 保険者番号 = " & SY1_保険者番号 & " And DIV = 5", "") + d備考3BA


                    ' The text from 算定省令 has its single quotes doubled so it stays inside the SQL
                    ' literal.
                    strSQL &= ",省令8条 =  '" & Replace(Refer("算定省令", "変更", "NENDO = '" & SY1_年度 & "'" & _
                                                                    " And TCD = " & SY1_都道府県番号 & _
                                                                    " And HCD = " & SY1_保険者番号, ""), "'", "''") & "'"

                    ' The six text columns are written back with single quotes doubled, so text
                    ' containing an apostrophe stays one SQL literal.
                    strSQL &= ",Y1000 = '" & Y1000.Replace("'", "''") & "'"
                    strSQL &= ",Y1100 = '" & Y1100.Replace("'", "''") & "'"
                    strSQL &= ",Y1200 = '" & Y1200.Replace("'", "''") & "'"
                    strSQL &= ",Y1300 = '" & Y1300.Replace("'", "''") & "'"
                    strSQL &= ",Y1400 = '" & Y1400.Replace("'", "''") & "'"
                    strSQL &= ",Y1500 = '" & Y1500.Replace("'", "''") & "'"

                    ' Each UPDATE targets only the row just read, by its PKSEQ.
                    strSQL += " where PKSEQ = " & dbReader("tb1_PKSEQ") & ";"

                    ' Each row is written before the next is read; nothing here rolls back earlier
                    ' rows if a later one fails.
                    _database.ExecuteSql(strSQL)

                End While
            End If
            ' Reached on every normal exit, so the function never returns False; failures surface
            ' only as the exception below.
            Ret = True

        Catch ex As Exception
            ' Rethrows with the method name prefixed and the original exception kept as
            ' InnerException.
            Throw New Exception("変Y132更 " & ex.Message, ex)
        Finally
            ' The reader is disposed on both the normal and the failure path.
            If dbReader IsNot Nothing Then dbReader.Dispose()
        End Try

        Return Ret
    End Function
#End Region

End Class
