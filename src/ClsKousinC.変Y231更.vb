' Recalculates the derived amounts of the 様式Y21 and 様式Y22 rows for one fiscal year and prefecture,
' where DIV is 5, and writes them back. A single SELECT joins each Y21 row with its matching Y22,
' Y11 and Y12 rows; Y11 and Y12 supply a per-category rate, a mode code and a text value. For each
' joined row the loop computes 13 categories (3–9 from Y21, 10–15 from Y22) plus the Y2xx group,
' then issues one UPDATE for the Y21 row and one for the Y22 row. The Y22 totals depend on every
' category computed earlier in the same iteration, so the Y21 values must be computed first.
Imports System.Data.Odbc

Partial Public Class ClsKousinC
    ''' <summary>
    ''' 酒様式Y21を更新
    ''' </summary>
    ''' <param name="gikbn1">議員区分</param>  
    ''' <returns>True:更新 False:未更新</returns>
    Public Function 変Y231更(ByVal gikbn1 As Integer) As Boolean
        ' Declared before the Try and initialised to Nothing so that the Finally block can tell
        ' whether ExecuteSql2 ever returned a reader before it calls Dispose.
        Dim myRd As OdbcDataReader = Nothing
        ' Becomes True only after the query and every row's updates have finished, including when
        ' no rows match. Any exception is rethrown from the Catch, so a caller receives either
        ' True or an exception.
        Dim iRet As Boolean = False
        ' Holds one UPDATE statement at a time. It is rebuilt from scratch with a plain assignment
        ' before the Y21 statement and again before the Y22 statement, so no text from a previous
        ' row or table carries over.
        Dim StrSQL As String

        'SELECT文（WHERE部は条件ごとに追加）
        Dim sSql As String

        ' Every selected column gets an alias prefixed with its table alias (tb1_ to tb4_). The
        ' four tables share column names such as PKSEQ, 年度, Y300 and Y1000, and the reader loop
        ' looks each value up by these aliases, not by the bare names.
        sSql = "select "
        ' tb1_PKSEQ and tb2_PKSEQ are the keys the two UPDATE statements target. Each update
        ' therefore changes exactly the Y21 or Y22 row that produced this joined result row.
        sSql += " tb1.PKSEQ as tb1_PKSEQ"                                                                     'PKSEQ
        sSql += ",tb2.PKSEQ as tb2_PKSEQ"                                                                     'PKSEQ
        sSql += ",tb3.PKSEQ as tb3_PKSEQ"                                                                     'PKSEQ
        sSql += ",tb4.PKSEQ as tb4_PKSEQ"                                                                     'PKSEQ

        ' The tb1 year, prefecture and insurer values are read into DateD1, TdfCd and HkshCd. They
        ' build the filter passed to Refer for the 省令8条 column of the Y22 update.
        sSql += ",tb1.年度 as tb1_年度"                                                                       '年度
        sSql += ",tb1.都道府県番号 as tb1_都道府県番号"                                                       '都道府県番号
        sSql += ",tb1.保険者番号 as tb1_保険者番号"                                                           '保険者番号

        'Y21用
        sSql += ",tb1.Y207 as tb1_Y207"             '②**Y209用
        ' Y207, Y208, Y210 and Y211 are the inputs of the Y2xx group. They feed Y209, Y216 and
        ' Y217, and they are added into the Y2107–Y2117 grand totals written to Y22.
        sSql += ",tb1.Y208 as tb1_Y208"             '③**Y217用
        sSql += ",tb1.Y209 as tb1_Y209"
        sSql += ",tb1.Y210 as tb1_Y210"             '④**Y209用
        sSql += ",tb1.Y211 as tb1_Y211"             '⑤**Y209用
        sSql += ",tb1.Y216 as tb1_Y216"
        sSql += ",tb1.Y217 as tb1_Y217"
        ' From here each Y21 category N (3 to 9) follows one pattern. N07, N08, N10 and N11 are
        ' the inputs. N09, N14, N16, N17 and the text column N00 are overwritten by the update,
        ' using values computed from these inputs and from tb3.
        sSql += ",tb1.Y300 as tb1_Y300"
        sSql += ",tb1.Y307 as tb1_Y307"             '②**Y309用
        sSql += ",tb1.Y308 as tb1_Y308"             '②**Y317用
        sSql += ",tb1.Y309 as tb1_Y309"
        sSql += ",tb1.Y310 as tb1_Y310"             '④**Y309用
        sSql += ",tb1.Y311 as tb1_Y311"             '⑤**Y309用
        sSql += ",tb1.Y314 as tb1_Y314"
        sSql += ",tb1.Y316 as tb1_Y316"             'Y316用 Y34-Y35の乗率>0の場合に乗ずる調整率
        sSql += ",tb1.Y317 as tb1_Y317"             'Y317用 CAL(Y318a,Y318b)
        sSql += ",tb1.Y400 as tb1_Y400"             '酒Y400付加給付適用(表示)
        sSql += ",tb1.Y407 as tb1_Y407"             '②**Y409用
        sSql += ",tb1.Y408 as tb1_Y408"             '②**Y417用
        sSql += ",tb1.Y409 as tb1_Y409"
        sSql += ",tb1.Y410 as tb1_Y410"             '④**Y409用
        sSql += ",tb1.Y411 as tb1_Y411"             '⑤**Y409用
        sSql += ",tb1.Y414 as tb1_Y414"
        sSql += ",tb1.Y416 as tb1_Y416"             'Y416用 Y44-Y45の乗率>0の場合に乗ずる調整率
        sSql += ",tb1.Y417 as tb1_Y417"             'Y417用 CAL(Y418a,Y418b)
        sSql += ",tb1.Y500 as tb1_Y500"             '薬Y500付加給付適用(表示)
        sSql += ",tb1.Y507 as tb1_Y507"             '②**Y509用
        sSql += ",tb1.Y508 as tb1_Y508"             '②**Y517用
        sSql += ",tb1.Y509 as tb1_Y509"
        sSql += ",tb1.Y510 as tb1_Y510"             '④**Y509用
        sSql += ",tb1.Y511 as tb1_Y511"             '⑤**Y509用
        sSql += ",tb1.Y514 as tb1_Y514"
        sSql += ",tb1.Y516 as tb1_Y516"             'Y516用 Y54-Y55の乗率>0の場合に乗ずる調整率
        sSql += ",tb1.Y517 as tb1_Y517"             'Y517用 CAL(Y518a,Y518b)
        sSql += ",tb1.Y600 as tb1_Y600"             '歯Y600付加給付適用(表示)
        sSql += ",tb1.Y607 as tb1_Y607"             '②**Y609用
        sSql += ",tb1.Y608 as tb1_Y608"             '②**Y617用
        sSql += ",tb1.Y609 as tb1_Y609"
        sSql += ",tb1.Y610 as tb1_Y610"             '④**Y609用
        sSql += ",tb1.Y611 as tb1_Y611"             '⑤**Y609用
        sSql += ",tb1.Y614 as tb1_Y614"
        sSql += ",tb1.Y616 as tb1_Y616"             'Y616用 Y64-Y65の乗率>0の場合に乗ずる調整率
        sSql += ",tb1.Y617 as tb1_Y617"             'Y617用 CAL(Y618a,Y618b)
        sSql += ",tb1.Y700 as tb1_Y700"             '訪Y700付加給付適用(表示)
        sSql += ",tb1.Y707 as tb1_Y707"             '②**Y709用
        sSql += ",tb1.Y708 as tb1_Y708"             '②**Y717用
        sSql += ",tb1.Y709 as tb1_Y709"
        sSql += ",tb1.Y710 as tb1_Y710"             '④**Y709用
        sSql += ",tb1.Y711 as tb1_Y711"             '⑤**Y709用
        sSql += ",tb1.Y714 as tb1_Y714"
        sSql += ",tb1.Y716 as tb1_Y716"             'Y716用 Y74-Y75の乗率>0の場合に乗ずる調整率
        sSql += ",tb1.Y717 as tb1_Y717"             'Y717用 CAL(Y718a,Y718b)
        sSql += ",tb1.Y800 as tb1_Y800"             '居Y800付加給付適用(表示)
        sSql += ",tb1.Y807 as tb1_Y807"             '②**Y809用
        sSql += ",tb1.Y808 as tb1_Y808"             '②**Y817用
        sSql += ",tb1.Y809 as tb1_Y809"
        sSql += ",tb1.Y810 as tb1_Y810"             '④**Y809用
        sSql += ",tb1.Y811 as tb1_Y811"             '⑤**Y809用
        sSql += ",tb1.Y814 as tb1_Y814"
        sSql += ",tb1.Y816 as tb1_Y816"             'Y816用 Y84-Y85の乗率>0の場合に乗ずる調整率
        sSql += ",tb1.Y817 as tb1_Y817"             'Y817用 CAL(Y818a,Y818b)
        sSql += ",tb1.Y900 as tb1_Y900"             '施Y900付加給付適用(表示)
        sSql += ",tb1.Y907 as tb1_Y907"             '②**Y909用
        sSql += ",tb1.Y908 as tb1_Y908"             '②**Y917用
        sSql += ",tb1.Y909 as tb1_Y909"
        sSql += ",tb1.Y910 as tb1_Y910"             '④**Y909用
        sSql += ",tb1.Y911 as tb1_Y911"             '⑤**Y909用
        sSql += ",tb1.Y914 as tb1_Y914"
        sSql += ",tb1.Y916 as tb1_Y916"             'Y916用 Y94-Y95の乗率>0の場合に乗ずる調整率
        sSql += ",tb1.Y917 as tb1_Y917"             'Y917用 CAL(Y918a,Y918b)
        'Y22用
        sSql += ",tb2.年度 as tb2_年度"                                                                       '年度
        ' The tb2 identity columns are selected but not read in the loop. The Y22 row is matched
        ' through the join and updated only by tb2_PKSEQ.
        sSql += ",tb2.都道府県番号 as tb2_都道府県番号"                                                       '都道府県番号
        sSql += ",tb2.保険者番号 as tb2_保険者番号"                                                           '保険者番号

        'Y22用
        sSql += ",tb2.Y1000 as tb2_Y1000"             '歯Y1000付加給付適用(表示)
        ' Y22 categories 10 to 15 follow the same N07/N08/N10/N11 input pattern as the Y21
        ' categories. The Y16xx to Y21xx columns listed after them are cross-category totals that
        ' the Y22 update rewrites completely.
        sSql += ",tb2.Y1007 as tb2_Y1007"             '②**Y1009用
        sSql += ",tb2.Y1008 as tb2_Y1008"             '②**Y1017用
        sSql += ",tb2.Y1009 as tb2_Y1009"
        sSql += ",tb2.Y1010 as tb2_Y1010"             '④**Y1009用
        sSql += ",tb2.Y1011 as tb2_Y1011"             '⑤**Y1009用
        sSql += ",tb2.Y1014 as tb2_Y1014"
        sSql += ",tb2.Y1016 as tb2_Y1016"             'Y16用 Y104-Y105の乗率>0の場合に乗ずる調整率
        sSql += ",tb2.Y1017 as tb2_Y1017"             'Y1017用 CAL(Y1018a,Y1018b)
        sSql += ",tb2.Y1100 as tb2_Y1100"             '訪Y1100付加給付適用(表示)
        sSql += ",tb2.Y1107 as tb2_Y1107"             '②**Y1109用
        sSql += ",tb2.Y1108 as tb2_Y1108"             '②**Y1117用
        sSql += ",tb2.Y1109 as tb2_Y1109"
        sSql += ",tb2.Y1110 as tb2_Y1110"             '④**Y1109用
        sSql += ",tb2.Y1111 as tb2_Y1111"             '⑤**Y1109用
        sSql += ",tb2.Y1114 as tb2_Y1114"
        sSql += ",tb2.Y1116 as tb2_Y1116"             'Y1116用 Y114-Y115の乗率>0の場合に乗ずる調整率
        sSql += ",tb2.Y1117 as tb2_Y1117"             'Y1117用 CAL(Y1118a,Y1118b)
        sSql += ",tb2.Y1200 as tb2_Y1200"             '居Y1200付加給付適用(表示)
        sSql += ",tb2.Y1207 as tb2_Y1207"             '②**Y1209用
        sSql += ",tb2.Y1208 as tb2_Y1208"             '②**Y1217用
        sSql += ",tb2.Y1209 as tb2_Y1209"
        sSql += ",tb2.Y1210 as tb2_Y1210"             '④**Y1209用
        sSql += ",tb2.Y1211 as tb2_Y1211"             '⑤**Y1209用
        sSql += ",tb2.Y1214 as tb2_Y1214"
        sSql += ",tb2.Y1216 as tb2_Y1216"             'Y1216用 Y124-Y125の乗率>0の場合に乗ずる調整率
        sSql += ",tb2.Y1217 as tb2_Y1217"             'Y1217用 CAL(Y1218a,Y1218b)
        sSql += ",tb2.Y1300 as tb2_Y1300"             '施Y1300付加給付適用(表示)
        sSql += ",tb2.Y1307 as tb2_Y1307"             '②**Y1309用
        sSql += ",tb2.Y1308 as tb2_Y1308"             '②**Y1317用
        sSql += ",tb2.Y1309 as tb2_Y1309"
        sSql += ",tb2.Y1310 as tb2_Y1310"             '④**Y1309用
        sSql += ",tb2.Y1311 as tb2_Y1311"             '⑤**Y1309用
        sSql += ",tb2.Y1314 as tb2_Y1314"
        sSql += ",tb2.Y1316 as tb2_Y1316"             'Y1316用 Y134-Y135の乗率>0の場合に乗ずる調整率
        sSql += ",tb2.Y1317 as tb2_Y1317"             'Y1317用 CAL(Y1318a,Y1318b)
        sSql += ",tb2.Y1400 as tb2_Y1400"             '酒Y1400付加給付適用(表示)
        sSql += ",tb2.Y1407 as tb2_Y1407"             '②**Y1409用
        sSql += ",tb2.Y1408 as tb2_Y1408"             '②**Y1417用
        sSql += ",tb2.Y1409 as tb2_Y1409"
        sSql += ",tb2.Y1410 as tb2_Y1410"             '④**Y1409用
        sSql += ",tb2.Y1411 as tb2_Y1411"             '⑤**Y1409用
        sSql += ",tb2.Y1414 as tb2_Y1414"
        sSql += ",tb2.Y1416 as tb2_Y1416"             'Y1416用 Y144-Y145の乗率>0の場合に乗ずる調整率
        sSql += ",tb2.Y1417 as tb2_Y1417"             'Y1417用 CAL(Y1418a,Y1418b)
        sSql += ",tb2.Y1500 as tb2_Y1500"             '薬Y1500付加給付適用(表示)
        sSql += ",tb2.Y1507 as tb2_Y1507"             '②**Y1509用
        sSql += ",tb2.Y1508 as tb2_Y1508"             '②**Y1517用
        sSql += ",tb2.Y1509 as tb2_Y1509"
        sSql += ",tb2.Y1510 as tb2_Y1510"             '④**Y1509用
        sSql += ",tb2.Y1511 as tb2_Y1511"             '⑤**Y1509用
        sSql += ",tb2.Y1514 as tb2_Y1514"
        sSql += ",tb2.Y1516 as tb2_Y1516"             'Y1516用 Y154-Y155の乗率>0の場合に乗ずる調整率
        sSql += ",tb2.Y1517 as tb2_Y1517"             'Y1517用 CAL(Y1518a,Y1518b)
        sSql += ",tb2.Y1607 as tb2_Y1607"             '②**Y1609用
        sSql += ",tb2.Y1608 as tb2_Y1608"             '②**Y1617用
        sSql += ",tb2.Y1609 as tb2_Y1609"
        sSql += ",tb2.Y1610 as tb2_Y1610"             '④**Y1609用
        sSql += ",tb2.Y1611 as tb2_Y1611"             '⑤**Y1609用
        sSql += ",tb2.Y1616 as tb2_Y1616"             'Y1616用 Y164-Y165の乗率>0の場合に乗ずる調整率
        sSql += ",tb2.Y1617 as tb2_Y1617"             'Y1617用 CAL(Y1618a,Y1618b)
        sSql += ",tb2.Y1716 as tb2_Y1716"             'Y1716用 Y174-Y175の乗率>0の場合に乗ずる調整率
        sSql += ",tb2.Y1717 as tb2_Y1717"             'Y1717用 CAL(Y1718a,Y1718b)
        sSql += ",tb2.Y1816 as tb2_Y1816"             'Y1816用 Y184-Y185の乗率>0の場合に乗ずる調整率
        sSql += ",tb2.Y1817 as tb2_Y1817"             'Y1817用 CAL(Y1818a,Y1818b)
        sSql += ",tb2.Y1916 as tb2_Y1916"             'Y1916用 Y94-Y95の乗率>0の場合に乗ずる調整率
        sSql += ",tb2.Y1917 as tb2_Y1917"             'Y1917用 CAL(Y1918a,Y1918b)
        sSql += ",tb2.Y2016 as tb2_Y2016"             'Y2016用 Y204-Y205の乗率>0の場合に乗ずる調整率
        sSql += ",tb2.Y2017 as tb2_Y2017"             'Y2017用 CAL(Y2018a,Y2018b)
        sSql += ",tb2.Y2107 as tb2_Y2107"             '②**Y2109用
        sSql += ",tb2.Y2108 as tb2_Y2108"             '②**Y2117用
        sSql += ",tb2.Y2109 as tb2_Y2109"             '④**Y2109用
        sSql += ",tb2.Y2110 as tb2_Y2110"             '⑤**Y2109用
        sSql += ",tb2.Y2111 as tb2_Y2111"             '⑥**Y2109用
        sSql += ",tb2.Y2116 as tb2_Y2116"             'Y216用
        sSql += ",tb2.Y2117 as tb2_Y2117"             'Y217用
        sSql += ",tb2.省令8条 as tb2_省令8条"         '省令8条
        'Y11用
        sSql += ",tb3.Y300 as tb3_Y300"
        ' For each Y21 category N, 様式Y11 (tb3) supplies three values. N00 is text copied into Y21.
        ' N14 is the rate, rounded before use. N04 is the mode code that selects both the formula
        ' and the Y17–Y20 total bucket the category falls into.
        sSql += ",tb3.Y314 as tb3_Y314"             '④乗率
        sSql += ",tb3.Y304 as tb3_Y304"             'Y316用 Y304用
        sSql += ",tb3.Y400 as tb3_Y400"
        sSql += ",tb3.Y414 as tb3_Y414"             '④乗率
        sSql += ",tb3.Y404 as tb3_Y404"             'Y416用 Y404用
        sSql += ",tb3.Y500 as tb3_Y500"
        sSql += ",tb3.Y514 as tb3_Y514"             '④乗率
        sSql += ",tb3.Y504 as tb3_Y504"             'Y516用 Y504用
        sSql += ",tb3.Y600 as tb3_Y600"
        sSql += ",tb3.Y614 as tb3_Y614"             '④乗率
        sSql += ",tb3.Y604 as tb3_Y604"             'Y616用 Y604用
        sSql += ",tb3.Y700 as tb3_Y700"
        sSql += ",tb3.Y714 as tb3_Y714"             '④乗率
        sSql += ",tb3.Y704 as tb3_Y704"             'Y718b用
        sSql += ",tb3.Y800 as tb3_Y800"
        sSql += ",tb3.Y814 as tb3_Y814"             '④乗率
        sSql += ",tb3.Y804 as tb3_Y804"             'Y818b用
        sSql += ",tb3.Y900 as tb3_Y900"
        sSql += ",tb3.Y914 as tb3_Y914"             '④乗率
        sSql += ",tb3.Y904 as tb3_Y904"             'Y918b用
        'Y12用
        sSql += ",tb4.Y1000 as tb4_Y1000"
        ' 様式Y12 (tb4) plays the same role for the Y22 categories 10 to 15. It supplies the text,
        ' rate and mode code that are applied to the tb2 inputs.
        sSql += ",tb4.Y1014 as tb4_Y1014"             '④乗率
        sSql += ",tb4.Y1004 as tb4_Y1004"             'Y1016用 Y1004用
        sSql += ",tb4.Y1100 as tb4_Y1100"
        sSql += ",tb4.Y1114 as tb4_Y1114"             '④乗率
        sSql += ",tb4.Y1104 as tb4_Y1104"             'Y1116用 Y1104用
        sSql += ",tb4.Y1200 as tb4_Y1200"
        sSql += ",tb4.Y1214 as tb4_Y1214"             '④乗率
        sSql += ",tb4.Y1204 as tb4_Y1204"             'Y1218b用
        sSql += ",tb4.Y1300 as tb4_Y1300"
        sSql += ",tb4.Y1314 as tb4_Y1314"             '④乗率
        sSql += ",tb4.Y1304 as tb4_Y1304"             'Y1318b用
        sSql += ",tb4.Y1400 as tb4_Y1400"
        sSql += ",tb4.Y1414 as tb4_Y1414"             '④乗率
        sSql += ",tb4.Y1404 as tb4_Y1404"             'Y1418b用
        sSql += ",tb4.Y1500 as tb4_Y1500"
        sSql += ",tb4.Y1514 as tb4_Y1514"             '④乗率
        sSql += ",tb4.Y1504 as tb4_Y1504"             'Y1518b用

        ' tb1 drives the result. A joined row exists only when all four tables have a row for the
        ' same year, prefecture, insurer and DIV.
        sSql += " from 様式Y21 as tb1"
        ' The joins are inner joins. A Y21 row with no matching Y22, Y11 or Y12 row is left out of
        ' the result, so neither it nor its partner rows are recalculated.
        sSql += " inner join 様式Y22 as tb2 on tb1.年度 =  tb2.年度 and tb1.都道府県番号 =  tb2.都道府県番号 and tb1.保険者番号 =  tb2.保険者番号 and tb1.DIV =  tb2.DIV"
        sSql += " inner join 様式Y11 as tb3 on tb1.年度 =  tb3.年度 and tb1.都道府県番号 =  tb3.都道府県番号 and tb1.保険者番号 =  tb3.保険者番号 and tb1.DIV =  tb3.DIV"
        sSql += " inner join 様式Y12 as tb4 on tb1.年度 =  tb4.年度 and tb1.都道府県番号 =  tb4.都道府県番号 and tb1.保険者番号 =  tb4.保険者番号 and tb1.DIV =  tb4.DIV"
        ' FiscalYear is inserted as a quoted text literal; PrefectureNumber, InsurerNumber and
        ' gikbn1 are inserted unquoted through ToString. The join equalities repeated below only
        ' restate the ON clauses. gikbn1 is inlined as a literal on both sides of the OR, so at
        ' most one branch can hold. With 0, only the row of InsurerNumber is selected. With 1,
        ' every insurer in the prefecture whose 保険者マスタ row has SEL = 1 is selected. With any other
        ' value, no row matches and the method still returns True.
        sSql += " " & " where tb1.年度 =  '" & FiscalYear & "' " & _
                                " and  tb1.都道府県番号 =  " & PrefectureNumber.ToString & _
                                " and  tb1.年度 = tb2.年度 " & _
                                " and  tb1.都道府県番号 = tb2.都道府県番号 " & _
                                " and  tb1.保険者番号 = tb2.保険者番号 " & _
                                " and  tb1.年度 = tb3.年度 " & _
                                " and  tb1.都道府県番号 = tb3.都道府県番号 " & _
                                " and  tb1.保険者番号 = tb3.保険者番号 " & _
                                " and  tb1.年度 = tb4.年度 " & _
                                " and  tb1.都道府県番号 = tb4.都道府県番号 " & _
                                " and  tb1.保険者番号 = tb4.保険者番号 " & _
                                "  and  (( " & gikbn1.ToString & " = 0   and  tb1.保険者番号 =  " & InsurerNumber.ToString & _
                                ")  or  ( " & gikbn1.ToString & "= 1  and   (select SEL from 保険者マスタ where  TCD = tb1.都道府県番号  and  HCD = tb1.保険者番号) " & _
                                " = 1)) " & _
                                " and  tb1.DIV = 5 " & _
                                " and  tb1.DIV = tb2.DIV " & _
                                " and  tb1.DIV = tb3.DIV " & _
                                " and  tb1.DIV = tb4.DIV"


        ' The Try covers both the SELECT and every per-row UPDATE. Any failure in either is
        ' reported through the same wrapped exception in the Catch.
        Try
            'SQL実行
            myRd = _database.ExecuteSql2(sSql)

            '対象データ有の場合更新
            If myRd.HasRows() = True Then
                ' Each joined row is handled completely inside one iteration: read, compute,
                ' update Y21, update Y22. The reader stays open while ExecuteSql runs the two
                ' updates for that row.
                While myRd.Read
                    'Ｙ21用
                    Dim DateD1 As Date
                    ' TdfCd and HkshCd take the tb1 prefecture and insurer numbers through
                    ' implicit conversion from the reader's Object values. They are used only in
                    ' the 省令8条 lookup filter.
                    Dim TdfCd As Decimal
                    Dim HkshCd As Decimal
                    ' decD1 and decD2 hold the re-listed corrected values of categories 3 and 4;
                    ' they are written to Y317 and Y417. The other categories keep this value in a
                    ' variable named after the target column, such as Y517.
                    Dim decD1 As Decimal
                    Dim decD2 As Decimal
                    ' Naming used below: N07, N08, N10 and N11 are raw inputs read from Y21 or
                    ' Y22. Nt1 is the rounded rate from Y11 or Y12. Nf1 is the corrected
                    ' difference written to N16. N17 (or decD1/decD2) is the corrected re-listed
                    ' amount.
                    Dim Y207 As Decimal             '（変更前）②-1（収入）
                    Dim Y208 As Decimal             '（変更前）②-2（（再掲）療養給付費等差額負担相当額）
                    Dim Y210 As Decimal             '（変更前）②-1（支出）
                    Dim Y211 As Decimal             '（変更前）②-2（（再掲）困難事例等対策委員会費）
                    Dim Y307 As Decimal             '（変更前）②-3（療担給付費負担金）
                    Dim Y308 As Decimal             '（変更前）②-4（高確法関連交付金）
                    Dim Y310 As Decimal             '（変更前）②-3（指定項目の補正前）
                    Dim Y311 As Decimal             '（変更前）②-4（指定項目の補正前）
                    ' Y314t1 is written back unchanged to Y314, so the stored rate is always the
                    ' rounded one actually used in this row's products.
                    Dim Y314t1 As Decimal           '（変更後）④-1（指定項目の補正後）乗率
                    Dim Y314f1 As Decimal           '（変更後）④-1（指定項目の補正後）
                    Dim Y407 As Decimal             '（変更前）②-3（療担給付費負担金）
                    Dim Y408 As Decimal             '（変更前）②-4（高確法関連交付金）
                    Dim Y410 As Decimal             '（変更前）②-3（指定項目の補正前）
                    Dim Y411 As Decimal             '（変更前）②-4（指定項目の補正前）
                    Dim Y414t1 As Decimal           '（変更後）④-1（指定項目の補正後）乗率
                    Dim Y414f1 As Decimal           '（変更後）④-1（指定項目の補正後）
                    Dim Y507 As Decimal             '（変更前）②-3（療担給付費負担金）
                    Dim Y508 As Decimal             '（変更前）②-4（高確法関連交付金）
                    Dim Y510 As Decimal             '（変更前）②-3（指定項目の補正前）
                    Dim Y511 As Decimal             '（変更前）②-4（指定項目の補正前）
                    Dim Y514t1 As Decimal           '（変更後）④-1（指定項目の補正後）乗率
                    Dim Y514f1 As Decimal           '（変更後）④-1（指定項目の補正後）
                    ' Y517 to Y917 are not in the clearing block. Every branch of their
                    ' If/ElseIf/Else assigns them on every iteration, so no stale value from the
                    ' previous row can survive.
                    Dim Y517 As Decimal             '（変更後）指定項目の補正後（再掲）
                    Dim Y607 As Decimal             '（変更前）②-3（療担給付費負担金）
                    Dim Y608 As Decimal             '（変更前）②-4（高確法関連交付金）
                    Dim Y610 As Decimal             '（変更前）②-3（指定項目の補正前）
                    Dim Y611 As Decimal             '（変更前）②-4（指定項目の補正前）
                    Dim Y614t1 As Decimal           '（変更後）④-1（指定項目の補正後）乗率
                    Dim Y614f1 As Decimal           '（変更後）④-1（指定項目の補正後）
                    Dim Y617 As Decimal             '（変更後）指定項目の補正後（再掲）
                    Dim Y707 As Decimal             '（変更前）②-3（療担給付費負担金）
                    Dim Y708 As Decimal             '（変更前）②-4（高確法関連交付金）
                    Dim Y710 As Decimal             '（変更前）②-3（指定項目の補正前）
                    Dim Y711 As Decimal             '（変更前）②-4（指定項目の補正前）
                    Dim Y714t1 As Decimal           '（変更後）④-1（指定項目の補正後）乗率
                    Dim Y714f1 As Decimal           '（変更後）④-1（指定項目の補正後）
                    Dim Y717 As Decimal             '（変更後）指定項目の補正後（再掲）
                    Dim Y807 As Decimal             '（変更前）②-3（療担給付費負担金）
                    Dim Y808 As Decimal             '（変更前）②-4（高確法関連交付金）
                    Dim Y810 As Decimal             '（変更前）②-3（指定項目の補正前）
                    Dim Y811 As Decimal             '（変更前）②-4（指定項目の補正前）
                    Dim Y814t1 As Decimal           '（変更後）④-1（指定項目の補正後）乗率
                    Dim Y814f1 As Decimal           '（変更後）④-1（指定項目の補正後）
                    Dim Y817 As Decimal             '（変更後）指定項目の補正後（再掲）
                    Dim Y907 As Decimal             '（変更前）②-3（療担給付費負担金）
                    Dim Y908 As Decimal             '（変更前）②-4（高確法関連交付金）
                    Dim Y910 As Decimal             '（変更前）②-3（指定項目の補正前）
                    Dim Y911 As Decimal             '（変更前）②-4（指定項目の補正前）
                    Dim Y914t1 As Decimal           '（変更後）④-1（指定項目の補正後）乗率
                    Dim Y914f1 As Decimal           '（変更後）④-1（指定項目の補正後）
                    Dim Y917 As Decimal             '（変更後）指定項目の補正後（再掲）
                    'Y22用
                    Dim Y1007 As Decimal           '（変更前）②-3（療担給付費負担金）
                    Dim Y1008 As Decimal           '（変更前）②-4（高確法関連交付金）
                    Dim Y1010 As Decimal           '（変更前）②-3（指定項目の補正前）
                    Dim Y1011 As Decimal           '（変更前）②-4（指定項目の補正前）
                    Dim Y1014t1 As Decimal          '（変更後）④-1（指定項目の補正後）乗率
                    Dim Y1014f1 As Decimal           '（変更後）④-1（指定項目の補正後）
                    Dim Y1017 As Decimal           '（変更後）指定項目の補正後（再掲）
                    Dim Y1107 As Decimal           '（変更前）②-3（療担給付費負担金）
                    Dim Y1108 As Decimal           '（変更前）②-4（高確法関連交付金）
                    Dim Y1110 As Decimal           '（変更前）②-3（指定項目の補正前）
                    Dim Y1111 As Decimal           '（変更前）②-4（指定項目の補正前）
                    Dim Y1114t1 As Decimal          '（変更後）④-1（指定項目の補正後）乗率
                    Dim Y1114f1 As Decimal           '（変更後）④-1（指定項目の補正後）
                    Dim Y1117 As Decimal           '（変更後）指定項目の補正後（再掲）
                    Dim Y1207 As Decimal           '（変更前）②-3（療担給付費負担金）
                    Dim Y1208 As Decimal           '（変更前）②-4（高確法関連交付金）
                    Dim Y1210 As Decimal           '（変更前）②-3（指定項目の補正前）
                    Dim Y1211 As Decimal           '（変更前）②-4（指定項目の補正前）
                    Dim Y1214t1 As Decimal          '（変更後）④-1（指定項目の補正後）乗率
                    Dim Y1214f1 As Decimal           '（変更後）④-1（指定項目の補正後）
                    Dim Y1217 As Decimal           '（変更後）指定項目の補正後（再掲）
                    Dim Y1307 As Decimal           '（変更前）②-3（療担給付費負担金）
                    Dim Y1308 As Decimal           '（変更前）②-4（高確法関連交付金）
                    Dim Y1310 As Decimal           '（変更前）②-3（指定項目の補正前）
                    Dim Y1311 As Decimal           '（変更前）②-4（指定項目の補正前）
                    Dim Y1314t1 As Decimal          '（変更後）④-1（指定項目の補正後）乗率
                    Dim Y1314f1 As Decimal           '（変更後）④-1（指定項目の補正後）
                    Dim Y1317 As Decimal           '（変更後）指定項目の補正後（再掲）
                    Dim Y1407 As Decimal           '（変更前）②-3（療担給付費負担金）
                    Dim Y1408 As Decimal           '（変更前）②-4（高確法関連交付金）
                    Dim Y1410 As Decimal           '（変更前）②-3（指定項目の補正前）
                    Dim Y1411 As Decimal           '（変更前）②-4（指定項目の補正前）
                    Dim Y1414t1 As Decimal          '（変更後）④-1（指定項目の補正後）乗率
                    Dim Y1414f1 As Decimal           '（変更後）④-1（指定項目の補正後）
                    Dim Y1417 As Decimal           '（変更後）指定項目の補正後（再掲）
                    Dim Y1507 As Decimal           '（変更前）②-3（療担給付費負担金）
                    Dim Y1508 As Decimal           '（変更前）②-4（高確法関連交付金）
                    Dim Y1510 As Decimal           '（変更前）②-3（指定項目の補正前）
                    Dim Y1511 As Decimal           '（変更前）②-4（指定項目の補正前）
                    Dim Y1514t1 As Decimal          '（変更後）④-1（指定項目の補正後）乗率
                    Dim Y1514f1 As Decimal           '（変更後）④-1（指定項目の補正後）
                    Dim Y1517 As Decimal           '（変更後）指定項目の補正後（再掲）

                    '更新するカラム(Ｙ21用)
                    Dim strY209 As Decimal           '(Y209)
                    ' The str prefix does not mean text here; these are Decimal results of plain
                    ' additions and subtractions. They are concatenated into the UPDATE text
                    ' without quotes.
                    Dim strY216 As Decimal           '(Y216)
                    Dim strY217 As Decimal           '(Y217)
                    Dim strY309 As Decimal           '(Y309)
                    Dim strY409 As Decimal           '(Y409)
                    Dim strY509 As Decimal           '(Y509)
                    Dim strY609 As Decimal           '(Y609)
                    Dim strY709 As Decimal           '(Y709)
                    Dim strY809 As Decimal           '(Y809)
                    Dim strY909 As Decimal           '(Y909)
                    ' These receive the N00 text from Y11 and are written to Y21 as quoted
                    ' literals. A DBNull source becomes an empty string first.
                    Dim strY300 As String           '(Y300)　テキスト
                    Dim strY400 As String           '(Y400)　テキスト
                    Dim strY500 As String           '(Y500)　テキスト
                    Dim strY600 As String           '(Y600)　テキスト
                    Dim strY700 As String           '(Y700)　テキスト
                    Dim strY800 As String           '(Y800)　テキスト
                    Dim strY900 As String           '(Y900)　テキスト

                    'Ｙ22用
                    '更新するカラム(Ｙ22用)
                    Dim strY1009 As Decimal           '(Y1009)
                    ' strY1607 to strY1617 are totals over all 13 categories (3–15). They are
                    ' computed after every category value of the current row exists.
                    Dim strY1109 As Decimal           '(Y1109)
                    Dim strY1209 As Decimal           '(Y1209)
                    Dim strY1309 As Decimal           '(Y1309)
                    Dim strY1409 As Decimal           '(Y1409)
                    Dim strY1509 As Decimal           '(Y1509)
                    Dim strY1607 As Decimal           '(Y1607)
                    Dim strY1608 As Decimal           '(Y1608)
                    Dim strY1609 As Decimal           '(Y1609)
                    Dim strY1610 As Decimal           '(Y1610)
                    Dim strY1611 As Decimal           '(Y1611)
                    Dim strY1616 As Decimal           '(Y1616)
                    Dim strY1617 As Decimal           '(Y1617)
                    ' These are the Y12 text values copied into Y22 with the same DBNull and quote
                    ' handling as the Y21 text columns.
                    Dim strY1000 As String           '(Y1000)　テキスト
                    Dim strY1100 As String           '(Y1100)　テキスト
                    Dim strY1200 As String           '(Y1200)　テキスト
                    Dim strY1300 As String           '(Y1300)　テキスト
                    Dim strY1400 As String           '(Y1400)　テキスト
                    Dim strY1500 As String           '(Y1500)　テキスト

                    '変数クリア
                    '----Y21----
                    decD1 = 0           '小数計算用
                    ' A Dim without an initialiser inside a While body keeps its value from the
                    ' previous iteration in Visual Basic. Without this clearing block, a variable
                    ' that was not reassigned would carry over the previous row's figure into this
                    ' row's update.
                    decD2 = 0           '小数計算用
                    Y207 = 0            '（変更前）②-1（収入）
                    Y208 = 0            '（変更前）②-2（（再掲）療養給付費等差額負担相当額）
                    Y210 = 0            '（変更前）②-1（支出）
                    Y211 = 0            '（変更前）②-2（（再掲）困難事例等対策委員会費）
                    Y307 = 0            '（変更前）②-3（療担給付費負担金）
                    Y308 = 0            '（変更前）②-4（高確法関連交付金）
                    Y310 = 0            '（変更前）②-3（指定項目の補正前）
                    Y311 = 0            '（変更前）②-4（指定項目の補正前）
                    Y314t1 = 0          '（変更後）④-1（指定項目の補正後）乗率
                    Y314f1 = 0          '（変更後）④-1（指定項目の補正後）
                    Y407 = 0            '（変更前）②-3（療担給付費負担金）
                    Y408 = 0            '（変更前）②-4（高確法関連交付金）
                    Y410 = 0            '（変更前）②-3（指定項目の補正前）
                    Y411 = 0            '（変更前）②-4（指定項目の補正前）
                    Y414t1 = 0          '（変更後）④-1（指定項目の補正後）乗率
                    Y414f1 = 0          '（変更後）④-1（指定項目の補正後）
                    Y507 = 0            '（変更前）②-3（療担給付費負担金）
                    Y508 = 0            '（変更前）②-4（高確法関連交付金）
                    Y510 = 0            '（変更前）②-3（指定項目の補正前）
                    Y511 = 0            '（変更前）②-4（指定項目の補正前）
                    Y514t1 = 0          '（変更後）④-1（指定項目の補正後）乗率
                    Y514f1 = 0          '（変更後）④-1（指定項目の補正後）
                    Y607 = 0            '（変更前）②-3（療担給付費負担金）
                    Y608 = 0            '（変更前）②-4（高確法関連交付金）
                    Y610 = 0            '（変更前）②-3（指定項目の補正前）
                    Y611 = 0            '（変更前）②-4（指定項目の補正前）
                    Y614t1 = 0          '（変更後）④-1（指定項目の補正後）乗率
                    Y614f1 = 0          '（変更後）④-1（指定項目の補正後）
                    Y707 = 0            '（変更前）②-3（療担給付費負担金）
                    Y708 = 0            '（変更前）②-4（高確法関連交付金）
                    Y710 = 0            '（変更前）②-3（指定項目の補正前）
                    Y711 = 0            '（変更前）②-4（指定項目の補正前）
                    Y714t1 = 0          '（変更後）④-1（指定項目の補正後）乗率
                    Y714f1 = 0          '（変更後）④-1（指定項目の補正後）
                    Y807 = 0            '（変更前）②-3（療担給付費負担金）
                    Y808 = 0            '（変更前）②-4（高確法関連交付金）
                    Y810 = 0            '（変更前）②-3（指定項目の補正前）
                    Y811 = 0            '（変更前）②-4（指定項目の補正前）
                    Y814t1 = 0          '（変更後）④-1（指定項目の補正後）乗率
                    Y814f1 = 0          '（変更後）④-1（指定項目の補正後）
                    Y907 = 0            '（変更前）②-3（療担給付費負担金）
                    Y908 = 0            '（変更前）②-4（高確法関連交付金）
                    Y910 = 0            '（変更前）②-3（指定項目の補正前）
                    Y911 = 0            '（変更前）②-4（指定項目の補正前）
                    Y914t1 = 0          '（変更後）④-1（指定項目の補正後）乗率
                    Y914f1 = 0          '（変更後）④-1（指定項目の補正後）
                    '----Y22----
                    Y1007 = 0           '（変更前）②-3（療担給付費負担金）
                    ' Same reset for the Y22 category inputs and results. It also keeps each row's
                    ' Y16xx–Y21xx totals built only from the current row.
                    Y1008 = 0           '（変更前）②-4（高確法関連交付金）
                    Y1010 = 0           '（変更前）②-3（指定項目の補正前）
                    Y1011 = 0           '（変更前）②-4（指定項目の補正前）
                    Y1014t1 = 0         '（変更後）④-1（指定項目の補正後）乗率
                    Y1014f1 = 0          '（変更後）④-1（指定項目の補正後）
                    Y1107 = 0           '（変更前）②-3（療担給付費負担金）
                    Y1108 = 0           '（変更前）②-4（高確法関連交付金）
                    Y1110 = 0           '（変更前）②-3（指定項目の補正前）
                    Y1111 = 0           '（変更前）②-4（指定項目の補正前）
                    Y1114t1 = 0         '（変更後）④-1（指定項目の補正後）乗率
                    Y1114f1 = 0          '（変更後）④-1（指定項目の補正後）
                    Y1207 = 0           '（変更前）②-3（療担給付費負担金）
                    Y1208 = 0           '（変更前）②-4（高確法関連交付金）
                    Y1210 = 0           '（変更前）②-3（指定項目の補正前）
                    Y1211 = 0           '（変更前）②-4（指定項目の補正前）
                    Y1214t1 = 0         '（変更後）④-1（指定項目の補正後）乗率
                    Y1214f1 = 0          '（変更後）④-1（指定項目の補正後）
                    Y1307 = 0           '（変更前）②-3（療担給付費負担金）
                    Y1308 = 0           '（変更前）②-4（高確法関連交付金）
                    Y1310 = 0           '（変更前）②-3（指定項目の補正前）
                    Y1311 = 0           '（変更前）②-4（指定項目の補正前）
                    Y1314t1 = 0         '（変更後）④-1（指定項目の補正後）乗率
                    Y1314f1 = 0          '（変更後）④-1（指定項目の補正後）
                    Y1407 = 0           '（変更前）②-3（療担給付費負担金）
                    Y1408 = 0           '（変更前）②-4（高確法関連交付金）
                    Y1410 = 0           '（変更前）②-3（指定項目の補正前）
                    Y1411 = 0           '（変更前）②-4（指定項目の補正前）
                    Y1414t1 = 0         '（変更後）④-1（指定項目の補正後）乗率
                    Y1414f1 = 0          '（変更後）④-1（指定項目の補正後）
                    Y1507 = 0           '（変更前）②-3（療担給付費負担金）
                    Y1508 = 0           '（変更前）②-4（高確法関連交付金）
                    Y1510 = 0           '（変更前）②-3（指定項目の補正前）
                    Y1511 = 0           '（変更前）②-4（指定項目の補正前）
                    Y1514t1 = 0         '（変更後）④-1（指定項目の補正後）乗率
                    Y1514f1 = 0          '（変更後）④-1（指定項目の補正後）

                    ' The text holders are reset for the same carry-over reason. Each is
                    ' reassigned from the reader later in the iteration, with DBNull mapped to an
                    ' empty string.
                    strY300 = ""        'Y300
                    strY400 = ""        'Y400
                    strY500 = ""        'Y500
                    strY600 = ""        'Y600
                    strY700 = ""        'Y700
                    strY800 = ""        'Y800
                    strY900 = ""        'Y900
                    'Y22用
                    strY1000 = ""        'Y1000
                    strY1100 = ""        'Y1100
                    strY1200 = ""        'Y1200
                    strY1300 = ""        'Y1300
                    strY1400 = ""        'Y1400
                    strY1500 = ""        'Y1500

                    '----Y21----
                    DateD1 = myRd("tb1_年度")                                   '年度
                    ' The reader's Object values are converted implicitly into Date and Decimal. A
                    ' DBNull in any of these columns makes the conversion throw, and the Catch
                    ' rewraps the error with the method name.
                    TdfCd = myRd("tb1_都道府県番号")                            '都道府県番号
                    HkshCd = myRd("tb1_保険者番号")                             '保険者番号

                    ' The category 2 inputs feed only the Y209, Y216 and Y217 formulas and the
                    ' Y2107–Y2117 grand totals. No rate or mode code applies to them.
                    Y207 = myRd("tb1_Y207")
                    Y208 = myRd("tb1_Y208")
                    Y210 = myRd("tb1_Y210")
                    Y211 = myRd("tb1_Y211")
                    Y307 = myRd("tb1_Y307")
                    Y308 = myRd("tb1_Y308")
                    Y310 = myRd("tb1_Y310")
                    Y311 = myRd("tb1_Y311")
                    ' The tb3 rate is rounded to 4 decimal places with ROUND_OFF before any use.
                    ' The same rounded value multiplies both the difference and Y308, and it is
                    ' written to Y314.
                    Y314t1 = _commonHelper.Round(myRd("tb3_Y314"), 4, enmRoundType.ROUND_OFF)
                    ' Mode code 1 or 3 scales the difference Y307−Y310 by the rate and rounds to 0
                    ' digits with ROUND_DOWN. Example: Y307=1000, Y310=200, rate 0.95 gives
                    ' 800×0.95 = 760.
                    If myRd("tb3_Y304") = 1 Or myRd("tb3_Y304") = 3 Then
                        Y314f1 = _commonHelper.Round(((Y307 - Y310) * Y314t1), 0, enmRoundType.ROUND_DOWN) '「④差引（加減）後」の計算 ※四捨五入
                    ElseIf myRd("tb3_Y304") = 2 Or myRd("tb3_Y304") = 4 Then
                        ' With mode code 2 or 4, no rate is applied. In the same example Y316
                        ' receives 1000−200 = 800.
                        Y314f1 = (Y307 - Y310)                            '「④差引（加減）後」の計算　※簡単な小数計算
                    Else
                        ' Any code other than 1 to 4, including 0, gives 0. That category then
                        ' adds nothing to Y1616 or to any Y1716–Y2016 bucket.
                        Y314f1 = 0                                        '上記以外なら0をセット
                    End If

                    ' The re-listed amount uses the same code test on Y308 alone. Example:
                    ' Y308=300 and rate 0.95 give 285 under code 1 or 3, 300 under code 2 or 4,
                    ' and 0 otherwise. The result goes to Y317.
                    If myRd("tb3_Y304") = 1 Or myRd("tb3_Y304") = 3 Then
                        decD1 = _commonHelper.Round((Y308 * Y314t1), 0, enmRoundType.ROUND_DOWN)           '「④指定項目の補正後（再掲）」の計算　※四捨五入
                    ElseIf myRd("tb3_Y304") = 2 Or myRd("tb3_Y304") = 4 Then
                        decD1 = Y308                                      '「④指定項目の補正後（再掲）」の計算　※簡単な小数計算
                    Else
                        decD1 = 0                                         '上記以外なら0をセット
                    End If

                    ' Category 4 repeats the category 3 logic with its own rate and code from tb3
                    ' (Y414, Y404). Its re-listed amount is kept in decD2 and written to Y417.
                    Y407 = myRd("tb1_Y407")
                    Y408 = myRd("tb1_Y408")
                    Y410 = myRd("tb1_Y410")
                    Y411 = myRd("tb1_Y411")
                    ' Each category has its own rounded rate. A rate change in Y11 for one
                    ' category does not affect another category's results.
                    Y414t1 = _commonHelper.Round(myRd("tb3_Y414"), 4, enmRoundType.ROUND_OFF)
                    If myRd("tb3_Y404") = 1 Or myRd("tb3_Y404") = 3 Then
                        Y414f1 = _commonHelper.Round(((Y407 - Y410) * Y414t1), 0, enmRoundType.ROUND_DOWN) '「⑤差引（加減）後」の計算 ※四捨五入
                    ElseIf myRd("tb3_Y404") = 2 Or myRd("tb3_Y404") = 4 Then
                        Y414f1 = (Y407 - Y410)                            '「⑤差引（加減）後」の計算　※簡単な小数計算
                    Else
                        Y414f1 = 0                                        '上記以外なら0をセット
                    End If

                    If myRd("tb3_Y404") = 1 Or myRd("tb3_Y404") = 3 Then
                        decD2 = _commonHelper.Round((Y408 * Y414t1), 0, enmRoundType.ROUND_DOWN)           '「⑤指定項目の補正後（再掲）」の計算　※四捨五入
                    ElseIf myRd("tb3_Y404") = 2 Or myRd("tb3_Y404") = 4 Then
                        decD2 = Y408                                      '「⑤指定項目の補正後（再掲）」の計算　※簡単な小数計算
                    Else
                        decD2 = 0                                         '上記以外なら0をセット
                    End If

                    '薬
                    Y507 = myRd("tb1_Y507")
                    ' Category 5 (薬) follows the same steps. It takes Y514 and Y504 from tb3 and
                    ' stores its re-listed result in Y517.
                    Y508 = myRd("tb1_Y508")
                    Y510 = myRd("tb1_Y510")
                    Y511 = myRd("tb1_Y511")
                    Y514t1 = _commonHelper.Round(myRd("tb3_Y514"), 4, enmRoundType.ROUND_OFF)
                    If myRd("tb3_Y504") = 1 Or myRd("tb3_Y504") = 3 Then
                        Y514f1 = _commonHelper.Round(((Y507 - Y510) * Y514t1), 0, enmRoundType.ROUND_DOWN) '「⑤差引（加減）後」の計算 ※四捨五入
                    ElseIf myRd("tb3_Y504") = 2 Or myRd("tb3_Y504") = 4 Then
                        Y514f1 = (Y507 - Y510)                            '「⑤差引（加減）後」の計算　※簡単な小数計算
                    Else
                        Y514f1 = 0                                        '上記以外なら0をセット
                    End If

                    If myRd("tb3_Y504") = 1 Or myRd("tb3_Y504") = 3 Then
                        Y517 = _commonHelper.Round((Y508 * Y514t1), 0, enmRoundType.ROUND_DOWN)           '「⑤指定項目の補正後（再掲）」の計算　※四捨五入
                    ElseIf myRd("tb3_Y504") = 2 Or myRd("tb3_Y504") = 4 Then
                        Y517 = Y508                                      '「⑤指定項目の補正後（再掲）」の計算　※簡単な小数計算
                    Else
                        Y517 = 0                                         '上記以外なら0をセット
                    End If

                    '歯
                    Y607 = myRd("tb1_Y607")
                    ' Category 6 (歯) follows the same steps using tb3 Y614 and Y604.
                    Y608 = myRd("tb1_Y608")
                    Y610 = myRd("tb1_Y610")
                    Y611 = myRd("tb1_Y611")
                    Y614t1 = _commonHelper.Round(myRd("tb3_Y614"), 4, enmRoundType.ROUND_OFF)
                    If myRd("tb3_Y604") = 1 Or myRd("tb3_Y604") = 3 Then
                        Y614f1 = _commonHelper.Round(((Y607 - Y610) * Y614t1), 0, enmRoundType.ROUND_DOWN) '「⑤差引（加減）後」の計算 ※四捨五入
                    ElseIf myRd("tb3_Y604") = 2 Or myRd("tb3_Y604") = 4 Then
                        Y614f1 = (Y607 - Y610)                            '「⑤差引（加減）後」の計算　※簡単な小数計算
                    Else
                        Y614f1 = 0                                        '上記以外なら0をセット
                    End If

                    If myRd("tb3_Y604") = 1 Or myRd("tb3_Y604") = 3 Then
                        Y617 = _commonHelper.Round((Y608 * Y614t1), 0, enmRoundType.ROUND_DOWN)           '「⑤指定項目の補正後（再掲）」の計算　※四捨五入
                    ElseIf myRd("tb3_Y604") = 2 Or myRd("tb3_Y604") = 4 Then
                        Y617 = Y608                                      '「⑤指定項目の補正後（再掲）」の計算　※簡単な小数計算
                    Else
                        Y617 = 0                                         '上記以外なら0をセット
                    End If

                    '訪
                    Y707 = myRd("tb1_Y707")
                    ' Category 7 (訪) follows the same steps using tb3 Y714 and Y704.
                    Y708 = myRd("tb1_Y708")
                    Y710 = myRd("tb1_Y710")
                    Y711 = myRd("tb1_Y711")
                    Y714t1 = _commonHelper.Round(myRd("tb3_Y714"), 4, enmRoundType.ROUND_OFF)
                    If myRd("tb3_Y704") = 1 Or myRd("tb3_Y704") = 3 Then
                        Y714f1 = _commonHelper.Round(((Y707 - Y710) * Y714t1), 0, enmRoundType.ROUND_DOWN) '「⑤差引（加減）後」の計算 ※四捨五入
                    ElseIf myRd("tb3_Y704") = 2 Or myRd("tb3_Y704") = 4 Then
                        Y714f1 = (Y707 - Y710)                            '「⑤差引（加減）後」の計算　※簡単な小数計算
                    Else
                        Y714f1 = 0                                        '上記以外なら0をセット
                    End If

                    If myRd("tb3_Y704") = 1 Or myRd("tb3_Y704") = 3 Then
                        Y717 = _commonHelper.Round((Y708 * Y714t1), 0, enmRoundType.ROUND_DOWN)           '「⑤指定項目の補正後（再掲）」の計算　※四捨五入
                    ElseIf myRd("tb3_Y704") = 2 Or myRd("tb3_Y704") = 4 Then
                        Y717 = Y708                                      '「⑤指定項目の補正後（再掲）」の計算　※簡単な小数計算
                    Else
                        Y717 = 0                                         '上記以外なら0をセット
                    End If

                    '居
                    Y807 = myRd("tb1_Y807")
                    ' Category 8 (居) follows the same steps using tb3 Y814 and Y804.
                    Y808 = myRd("tb1_Y808")
                    Y810 = myRd("tb1_Y810")
                    Y811 = myRd("tb1_Y811")
                    Y814t1 = _commonHelper.Round(myRd("tb3_Y814"), 4, enmRoundType.ROUND_OFF)
                    If myRd("tb3_Y804") = 1 Or myRd("tb3_Y804") = 3 Then
                        Y814f1 = _commonHelper.Round(((Y807 - Y810) * Y814t1), 0, enmRoundType.ROUND_DOWN) '「⑤差引（加減）後」の計算 ※四捨五入
                    ElseIf myRd("tb3_Y804") = 2 Or myRd("tb3_Y804") = 4 Then
                        Y814f1 = (Y807 - Y810)                            '「⑤差引（加減）後」の計算　※簡単な小数計算
                    Else
                        Y814f1 = 0                                        '上記以外なら0をセット
                    End If

                    If myRd("tb3_Y804") = 1 Or myRd("tb3_Y804") = 3 Then
                        Y817 = _commonHelper.Round((Y808 * Y814t1), 0, enmRoundType.ROUND_DOWN)           '「⑤指定項目の補正後（再掲）」の計算　※四捨五入
                    ElseIf myRd("tb3_Y804") = 2 Or myRd("tb3_Y804") = 4 Then
                        Y817 = Y808                                      '「⑤指定項目の補正後（再掲）」の計算　※簡単な小数計算
                    Else
                        Y817 = 0                                         '上記以外なら0をセット
                    End If

                    '施
                    Y907 = myRd("tb1_Y907")
                    ' Category 9 (施) is the last Y21 category. From here on, inputs come from tb2
                    ' and rates and codes come from tb4.
                    Y908 = myRd("tb1_Y908")
                    Y910 = myRd("tb1_Y910")
                    Y911 = myRd("tb1_Y911")
                    Y914t1 = _commonHelper.Round(myRd("tb3_Y914"), 4, enmRoundType.ROUND_OFF)
                    If myRd("tb3_Y904") = 1 Or myRd("tb3_Y904") = 3 Then
                        Y914f1 = _commonHelper.Round(((Y907 - Y910) * Y914t1), 0, enmRoundType.ROUND_DOWN) '「⑤差引（加減）後」の計算 ※四捨五入
                    ElseIf myRd("tb3_Y904") = 2 Or myRd("tb3_Y904") = 4 Then
                        Y914f1 = (Y907 - Y910)                            '「⑤差引（加減）後」の計算　※簡単な小数計算
                    Else
                        Y914f1 = 0                                        '上記以外なら0をセット
                    End If

                    If myRd("tb3_Y904") = 1 Or myRd("tb3_Y904") = 3 Then
                        Y917 = _commonHelper.Round((Y908 * Y914t1), 0, enmRoundType.ROUND_DOWN)           '「⑤指定項目の補正後（再掲）」の計算　※四捨五入
                    ElseIf myRd("tb3_Y904") = 2 Or myRd("tb3_Y904") = 4 Then
                        Y917 = Y908                                      '「⑤指定項目の補正後（再掲）」の計算　※簡単な小数計算
                    Else
                        Y917 = 0                                         '上記以外なら0をセット
                    End If

                    '----Y22----
                    '酒
                    Y1007 = myRd("tb2_Y1007")
                    ' Category 10 reads its inputs from Y22 (tb2) but its rate Y1014 and code
                    ' Y1004 from Y12 (tb4). The formulas are otherwise identical to the Y21
                    ' categories.
                    Y1008 = myRd("tb2_Y1008")
                    Y1010 = myRd("tb2_Y1010")
                    Y1011 = myRd("tb2_Y1011")
                    Y1014t1 = _commonHelper.Round(myRd("tb4_Y1014"), 4, enmRoundType.ROUND_OFF)
                    If myRd("tb4_Y1004") = 1 Or myRd("tb4_Y1004") = 3 Then
                        Y1014f1 = _commonHelper.Round(((Y1007 - Y1010) * Y1014t1), 0, enmRoundType.ROUND_DOWN) '「④差引（加減）後」の計算 ※四捨五入
                    ElseIf myRd("tb4_Y1004") = 2 Or myRd("tb4_Y1004") = 4 Then
                        Y1014f1 = (Y1007 - Y1010)                            '「④差引（加減）後」の計算　※簡単な小数計算
                    Else
                        Y1014f1 = 0                                        '上記以外なら0をセット
                    End If

                    If myRd("tb4_Y1004") = 1 Or myRd("tb4_Y1004") = 3 Then
                        Y1017 = _commonHelper.Round((Y1008 * Y1014t1), 0, enmRoundType.ROUND_DOWN)           '「④指定項目の補正後（再掲）」の計算　※四捨五入
                    ElseIf myRd("tb4_Y1004") = 2 Or myRd("tb4_Y1004") = 4 Then
                        Y1017 = Y1008                                      '「④指定項目の補正後（再掲）」の計算　※簡単な小数計算
                    Else
                        Y1017 = 0                                         '上記以外なら0をセット
                    End If

                    '訪
                    Y1107 = myRd("tb2_Y1107")
                    ' Category 11 follows the same steps using tb4 Y1114 and Y1104.
                    Y1108 = myRd("tb2_Y1108")
                    Y1110 = myRd("tb2_Y1110")
                    Y1111 = myRd("tb2_Y1111")
                    Y1114t1 = _commonHelper.Round(myRd("tb4_Y1114"), 4, enmRoundType.ROUND_OFF)
                    If myRd("tb4_Y1104") = 1 Or myRd("tb4_Y1104") = 3 Then
                        Y1114f1 = _commonHelper.Round(((Y1107 - Y1110) * Y1114t1), 0, enmRoundType.ROUND_DOWN) '「⑤差引（加減）後」の計算 ※四捨五入
                    ElseIf myRd("tb4_Y1104") = 2 Or myRd("tb4_Y1104") = 4 Then
                        Y1114f1 = (Y1107 - Y1110)                            '「⑤差引（加減）後」の計算　※簡単な小数計算
                    Else
                        Y1114f1 = 0                                        '上記以外なら0をセット
                    End If

                    If myRd("tb4_Y1104") = 1 Or myRd("tb4_Y1104") = 3 Then
                        Y1117 = _commonHelper.Round((Y1108 * Y1114t1), 0, enmRoundType.ROUND_DOWN)           '「⑤指定項目の補正後（再掲）」の計算　※四捨五入
                    ElseIf myRd("tb4_Y1104") = 2 Or myRd("tb4_Y1104") = 4 Then
                        Y1117 = Y1108                                      '「⑤指定項目の補正後（再掲）」の計算　※簡単な小数計算
                    Else
                        Y1117 = 0                                         '上記以外なら0をセット
                    End If

                    '居
                    Y1207 = myRd("tb2_Y1207")
                    ' Category 12 follows the same steps using tb4 Y1214 and Y1204.
                    Y1208 = myRd("tb2_Y1208")
                    Y1210 = myRd("tb2_Y1210")
                    Y1211 = myRd("tb2_Y1211")
                    Y1214t1 = _commonHelper.Round(myRd("tb4_Y1214"), 4, enmRoundType.ROUND_OFF)
                    If myRd("tb4_Y1204") = 1 Or myRd("tb4_Y1204") = 3 Then
                        Y1214f1 = _commonHelper.Round(((Y1207 - Y1210) * Y1214t1), 0, enmRoundType.ROUND_DOWN) '「⑤差引（加減）後」の計算 ※四捨五入
                    ElseIf myRd("tb4_Y1204") = 2 Or myRd("tb4_Y1204") = 4 Then
                        Y1214f1 = (Y1207 - Y1210)                            '「⑤差引（加減）後」の計算　※簡単な小数計算
                    Else
                        Y1214f1 = 0                                        '上記以外なら0をセット
                    End If

                    If myRd("tb4_Y1204") = 1 Or myRd("tb4_Y1204") = 3 Then
                        Y1217 = _commonHelper.Round((Y1208 * Y1214t1), 0, enmRoundType.ROUND_DOWN)           '「⑤指定項目の補正後（再掲）」の計算　※四捨五入
                    ElseIf myRd("tb4_Y1204") = 2 Or myRd("tb4_Y1204") = 4 Then
                        Y1217 = Y1208                                      '「⑤指定項目の補正後（再掲）」の計算　※簡単な小数計算
                    Else
                        Y1217 = 0                                         '上記以外なら0をセット
                    End If

                    '施
                    Y1307 = myRd("tb2_Y1307")
                    ' Category 13 follows the same steps using tb4 Y1314 and Y1304.
                    Y1308 = myRd("tb2_Y1308")
                    Y1310 = myRd("tb2_Y1310")
                    Y1311 = myRd("tb2_Y1311")
                    Y1314t1 = _commonHelper.Round(myRd("tb4_Y1314"), 4, enmRoundType.ROUND_OFF)
                    If myRd("tb4_Y1304") = 1 Or myRd("tb4_Y1304") = 3 Then
                        Y1314f1 = _commonHelper.Round(((Y1307 - Y1310) * Y1314t1), 0, enmRoundType.ROUND_DOWN) '「⑤差引（加減）後」の計算 ※四捨五入
                    ElseIf myRd("tb4_Y1304") = 2 Or myRd("tb4_Y1304") = 4 Then
                        Y1314f1 = (Y1307 - Y1310)                            '「⑤差引（加減）後」の計算　※簡単な小数計算
                    Else
                        Y1314f1 = 0                                        '上記以外なら0をセット
                    End If

                    If myRd("tb4_Y1304") = 1 Or myRd("tb4_Y1304") = 3 Then
                        Y1317 = _commonHelper.Round((Y1308 * Y1314t1), 0, enmRoundType.ROUND_DOWN)           '「⑤指定項目の補正後（再掲）」の計算　※四捨五入
                    ElseIf myRd("tb4_Y1304") = 2 Or myRd("tb4_Y1304") = 4 Then
                        Y1317 = Y1308                                      '「⑤指定項目の補正後（再掲）」の計算　※簡単な小数計算
                    Else
                        Y1317 = 0                                         '上記以外なら0をセット
                    End If

                    '酒
                    Y1407 = myRd("tb2_Y1407")
                    ' Category 14 follows the same steps using tb4 Y1414 and Y1404.
                    Y1408 = myRd("tb2_Y1408")
                    Y1410 = myRd("tb2_Y1410")
                    Y1411 = myRd("tb2_Y1411")
                    Y1414t1 = _commonHelper.Round(myRd("tb4_Y1414"), 4, enmRoundType.ROUND_OFF)
                    If myRd("tb4_Y1404") = 1 Or myRd("tb4_Y1404") = 3 Then
                        Y1414f1 = _commonHelper.Round(((Y1407 - Y1410) * Y1414t1), 0, enmRoundType.ROUND_DOWN) '「⑤差引（加減）後」の計算 ※四捨五入
                    ElseIf myRd("tb4_Y1404") = 2 Or myRd("tb4_Y1404") = 4 Then
                        Y1414f1 = (Y1407 - Y1410)                            '「⑤差引（加減）後」の計算　※簡単な小数計算
                    Else
                        Y1414f1 = 0                                        '上記以外なら0をセット
                    End If

                    If myRd("tb4_Y1404") = 1 Or myRd("tb4_Y1404") = 3 Then
                        Y1417 = _commonHelper.Round((Y1408 * Y1414t1), 0, enmRoundType.ROUND_DOWN)           '「⑤指定項目の補正後（再掲）」の計算　※四捨五入
                    ElseIf myRd("tb4_Y1404") = 2 Or myRd("tb4_Y1404") = 4 Then
                        Y1417 = Y1408                                      '「⑤指定項目の補正後（再掲）」の計算　※簡単な小数計算
                    Else
                        Y1417 = 0                                         '上記以外なら0をセット
                    End If

                    '薬
                    Y1507 = myRd("tb2_Y1507")
                    ' Category 15 is the last one included in the Y16xx–Y20xx totals.
                    Y1508 = myRd("tb2_Y1508")
                    Y1510 = myRd("tb2_Y1510")
                    Y1511 = myRd("tb2_Y1511")
                    Y1514t1 = _commonHelper.Round(myRd("tb4_Y1514"), 4, enmRoundType.ROUND_OFF)
                    If myRd("tb4_Y1504") = 1 Or myRd("tb4_Y1504") = 3 Then
                        Y1514f1 = _commonHelper.Round(((Y1507 - Y1510) * Y1514t1), 0, enmRoundType.ROUND_DOWN) '「⑤差引（加減）後」の計算 ※四捨五入
                    ElseIf myRd("tb4_Y1504") = 2 Or myRd("tb4_Y1504") = 4 Then
                        Y1514f1 = (Y1507 - Y1510)                            '「⑤差引（加減）後」の計算　※簡単な小数計算
                    Else
                        Y1514f1 = 0                                        '上記以外なら0をセット
                    End If

                    If myRd("tb4_Y1504") = 1 Or myRd("tb4_Y1504") = 3 Then
                        Y1517 = _commonHelper.Round((Y1508 * Y1514t1), 0, enmRoundType.ROUND_DOWN)           '「⑤指定項目の補正後（再掲）」の計算　※四捨五入
                    ElseIf myRd("tb4_Y1504") = 2 Or myRd("tb4_Y1504") = 4 Then
                        Y1517 = Y1508                                      '「⑤指定項目の補正後（再掲）」の計算　※簡単な小数計算
                    Else
                        Y1517 = 0                                         '上記以外なら0をセット
                    End If

                    ' Y209 subtracts the three other inputs from Y207. Example: Y207=500,
                    ' Y208=100, Y210=200, Y211=50 gives 150.
                    strY209 = Y207 - Y208 - Y210 - Y211
                    ' With the same numbers, Y216 = 500−200 = 300. Unlike Y209, it subtracts only
                    ' Y210.
                    strY216 = Y207 - Y210
                    ' Y217 is a straight copy of Y208, so it always equals the re-listed input of
                    ' category 2.
                    strY217 = Y208

                    ' Each category's N09 is N07−N08−N10−N11, computed from raw inputs, never from
                    ' the rated values. Example: 1000−300−200−100 = 400.
                    strY309 = Y307 - Y308 - Y310 - Y311
                    strY409 = Y407 - Y408 - Y410 - Y411
                    strY509 = Y507 - Y508 - Y510 - Y511
                    strY609 = Y607 - Y608 - Y610 - Y611
                    strY709 = Y707 - Y708 - Y710 - Y711
                    strY809 = Y807 - Y808 - Y810 - Y811
                    strY909 = Y907 - Y908 - Y910 - Y911

                    ' Same formula for the Y22 categories. These results are written to Y22 and
                    ' also summed into Y1609.
                    strY1009 = Y1007 - Y1008 - Y1010 - Y1011
                    strY1109 = Y1107 - Y1108 - Y1110 - Y1111
                    strY1209 = Y1207 - Y1208 - Y1210 - Y1211
                    strY1309 = Y1307 - Y1308 - Y1310 - Y1311
                    strY1409 = Y1407 - Y1408 - Y1410 - Y1411
                    strY1509 = Y1507 - Y1508 - Y1510 - Y1511

                    ' Y1607 sums N07 over the 13 categories 3 to 15; category 2 is not included
                    ' here. Y2107 adds Y207 to this sum.
                    strY1607 = Y307 + Y407 + Y507 + Y607 + Y707 + Y807 + Y907 + Y1007 + Y1107 + Y1207 + Y1307 + Y1407 + Y1507
                    strY1608 = Y308 + Y408 + Y508 + Y608 + Y708 + Y808 + Y908 + Y1008 + Y1108 + Y1208 + Y1308 + Y1408 + Y1508
                    ' Because each term is N07−N08−N10−N11, Y1609 always equals
                    ' Y1607−Y1608−Y1610−Y1611 for the same row.
                    strY1609 = strY309 + strY409 + strY509 + strY609 + strY709 + strY809 + strY909 + strY1009 + strY1109 + strY1209 + strY1309 + strY1409 + strY1509
                    strY1610 = Y310 + Y410 + Y510 + Y610 + Y710 + Y810 + Y910 + Y1010 + Y1110 + Y1210 + Y1310 + Y1410 + Y1510
                    strY1611 = Y311 + Y411 + Y511 + Y611 + Y711 + Y811 + Y911 + Y1011 + Y1111 + Y1211 + Y1311 + Y1411 + Y1511
                    ' Y1616 sums the corrected differences of all 13 categories regardless of
                    ' their mode codes. Codes outside 1 to 4 contribute 0 because their Nf1 is 0.
                    strY1616 = Y314f1 + Y414f1 + Y514f1 + Y614f1 + Y714f1 + Y814f1 + Y914f1 + Y1014f1 + Y1114f1 + Y1214f1 + Y1314f1 + Y1414f1 + Y1514f1
                    ' decD1 and decD2 stand for categories 3 and 4 in this sum. Together with Y517
                    ' to Y1517, that gives one term per category.
                    strY1617 = decD1 + decD2 + Y517 + Y617 + Y717 + Y817 + Y917 + Y1017 + Y1117 + Y1217 + Y1317 + Y1417 + Y1517

                    ' The text columns from Y11 are copied into Y21 as they are. IsDBNull is
                    ' checked first so that a NULL becomes an empty string instead of failing the
                    ' String assignment.
                    strY300 = If(IsDBNull(myRd("tb3_Y300")) = True, "", myRd("tb3_Y300"))
                    strY400 = If(IsDBNull(myRd("tb3_Y400")) = True, "", myRd("tb3_Y400"))
                    strY500 = If(IsDBNull(myRd("tb3_Y500")) = True, "", myRd("tb3_Y500"))
                    strY600 = If(IsDBNull(myRd("tb3_Y600")) = True, "", myRd("tb3_Y600"))
                    strY700 = If(IsDBNull(myRd("tb3_Y700")) = True, "", myRd("tb3_Y700"))
                    strY800 = If(IsDBNull(myRd("tb3_Y800")) = True, "", myRd("tb3_Y800"))
                    strY900 = If(IsDBNull(myRd("tb3_Y900")) = True, "", myRd("tb3_Y900"))

                    ' Y12 text columns are copied into Y22 the same way.
                    strY1000 = If(IsDBNull(myRd("tb4_Y1000")) = True, "", myRd("tb4_Y1000"))
                    strY1100 = If(IsDBNull(myRd("tb4_Y1100")) = True, "", myRd("tb4_Y1100"))
                    strY1200 = If(IsDBNull(myRd("tb4_Y1200")) = True, "", myRd("tb4_Y1200"))
                    strY1300 = If(IsDBNull(myRd("tb4_Y1300")) = True, "", myRd("tb4_Y1300"))
                    strY1400 = If(IsDBNull(myRd("tb4_Y1400")) = True, "", myRd("tb4_Y1400"))
                    strY1500 = If(IsDBNull(myRd("tb4_Y1500")) = True, "", myRd("tb4_Y1500"))

                    ' The Y21 update writes only computed columns: N09, N14, N16, N17 and the text
                    ' N00 of categories 3 to 9, plus Y209, Y216 and Y217. The input columns N07,
                    ' N08, N10 and N11 are left unchanged.
                    StrSQL = "UPDATE 様式Y21 SET "
                    StrSQL &= " Y209 =  " & strY209
                    StrSQL &= ",Y216 =  " & strY216
                    StrSQL &= ",Y217 =  " & strY217
                    StrSQL &= ",Y309 =  " & strY309
                    ' N14 receives the rounded rate, N16 the corrected difference, and N17 the
                    ' corrected re-listed amount.
                    StrSQL &= ",Y314 =  " & Y314t1
                    StrSQL &= ",Y316 =  " & Y314f1
                    StrSQL &= ",Y317 =  " & decD1
                    StrSQL &= ",Y409 =  " & strY409
                    StrSQL &= ",Y414 =  " & Y414t1
                    StrSQL &= ",Y416 =  " & Y414f1
                    StrSQL &= ",Y417 =  " & decD2
                    StrSQL &= ",Y509 =  " & strY509
                    StrSQL &= ",Y514 =  " & Y514t1
                    StrSQL &= ",Y516 =  " & Y514f1
                    StrSQL &= ",Y517 =  " & Y517
                    StrSQL &= ",Y609 =  " & strY609
                    StrSQL &= ",Y614 =  " & Y614t1
                    StrSQL &= ",Y616 =  " & Y614f1
                    StrSQL &= ",Y617 =  " & Y617
                    StrSQL &= ",Y709 =  " & strY709
                    StrSQL &= ",Y714 =  " & Y714t1
                    StrSQL &= ",Y716 =  " & Y714f1
                    StrSQL &= ",Y717 =  " & Y717
                    StrSQL &= ",Y809 =  " & strY809
                    StrSQL &= ",Y814 =  " & Y814t1
                    StrSQL &= ",Y816 =  " & Y814f1
                    StrSQL &= ",Y817 =  " & Y817
                    StrSQL &= ",Y909 =  " & strY909
                    StrSQL &= ",Y914 =  " & Y914t1
                    StrSQL &= ",Y916 =  " & Y914f1
                    StrSQL &= ",Y917 =  " & Y917
                    ' Doubling each single quote keeps text that contains an apostrophe from
                    ' ending the SQL literal early.
                    StrSQL &= ",Y300 = '" & strY300.Replace("'", "''") & "'"
                    StrSQL &= ",Y400 = '" & strY400.Replace("'", "''") & "'"
                    StrSQL &= ",Y500 = '" & strY500.Replace("'", "''") & "'"
                    StrSQL &= ",Y600 = '" & strY600.Replace("'", "''") & "'"
                    StrSQL &= ",Y700 = '" & strY700.Replace("'", "''") & "'"
                    StrSQL &= ",Y800 = '" & strY800.Replace("'", "''") & "'"
                    StrSQL &= ",Y900 = '" & strY900.Replace("'", "''") & "'"

                    ' The WHERE uses only tb1_PKSEQ, so exactly the Y21 row behind this joined row
                    ' is updated.
                    StrSQL += " where PKSEQ = " & myRd("tb1_PKSEQ") & ";"

                    'Y21更新
                    _database.ExecuteSql(StrSQL)

                    ' StrSQL is reassigned here, which discards the Y21 statement before the Y22
                    ' statement is built.
                    StrSQL = "UPDATE 様式Y22 SET "
                    StrSQL &= " Y1009 =  " & strY1009
                    StrSQL &= ",Y1014 =  " & Y1014t1
                    StrSQL &= ",Y1016 =  " & Y1014f1
                    StrSQL &= ",Y1017 =  " & Y1017
                    StrSQL &= ",Y1109 =  " & strY1109
                    StrSQL &= ",Y1114 =  " & Y1114t1
                    StrSQL &= ",Y1116 =  " & Y1114f1
                    StrSQL &= ",Y1117 =  " & Y1117
                    StrSQL &= ",Y1209 =  " & strY1209
                    StrSQL &= ",Y1214 =  " & Y1214t1
                    StrSQL &= ",Y1216 =  " & Y1214f1
                    StrSQL &= ",Y1217 =  " & Y1217
                    StrSQL &= ",Y1309 =  " & strY1309
                    StrSQL &= ",Y1314 =  " & Y1314t1
                    StrSQL &= ",Y1316 =  " & Y1314f1
                    StrSQL &= ",Y1317 =  " & Y1317
                    StrSQL &= ",Y1409 =  " & strY1409
                    StrSQL &= ",Y1414 =  " & Y1414t1
                    StrSQL &= ",Y1416 =  " & Y1414f1
                    StrSQL &= ",Y1417 =  " & Y1417
                    StrSQL &= ",Y1509 =  " & strY1509
                    StrSQL &= ",Y1514 =  " & Y1514t1
                    StrSQL &= ",Y1516 =  " & Y1514f1
                    StrSQL &= ",Y1517 =  " & Y1517
                    ' Cross-category totals for categories 3 to 15, computed earlier in this
                    ' iteration.
                    StrSQL &= ",Y1607 =  " & strY1607
                    StrSQL &= ",Y1608 =  " & strY1608
                    StrSQL &= ",Y1609 =  " & strY1609
                    StrSQL &= ",Y1610 =  " & strY1610
                    StrSQL &= ",Y1611 =  " & strY1611
                    StrSQL &= ",Y1616 =  " & strY1616
                    StrSQL &= ",Y1617 =  " & strY1617
                    ' Y1716 adds only the corrected differences of categories whose mode code is
                    ' 1. Example: codes 1 for categories 3 and 4 with Y314f1=760 and Y414f1=40 and
                    ' no other code 1 give 800.
                    StrSQL &= ",Y1716 =  " & If(myRd("tb3_Y304") = 1, Y314f1, 0) + If(myRd("tb3_Y404") = 1, Y414f1, 0) + If(myRd("tb3_Y504") = 1, Y514f1, 0) + If(myRd("tb3_Y604") = 1, Y614f1, 0) + _
                              If(myRd("tb3_Y704") = 1, Y714f1, 0) + If(myRd("tb3_Y804") = 1, Y814f1, 0) + If(myRd("tb3_Y904") = 1, Y914f1, 0) + If(myRd("tb4_Y1004") = 1, Y1014f1, 0) + _
                              If(myRd("tb4_Y1104") = 1, Y1114f1, 0) + If(myRd("tb4_Y1204") = 1, Y1214f1, 0) + If(myRd("tb4_Y1304") = 1, Y1314f1, 0) + If(myRd("tb4_Y1404") = 1, Y1414f1, 0) + _
                              If(myRd("tb4_Y1504") = 1, Y1514f1, 0)
                    ' Y1717 uses the same code-1 filter on the re-listed amounts, with decD1 and
                    ' decD2 standing for categories 3 and 4.
                    StrSQL &= ",Y1717 =  " & If(myRd("tb3_Y304") = 1, decD1, 0) + If(myRd("tb3_Y404") = 1, decD2, 0) + If(myRd("tb3_Y504") = 1, Y517, 0) + If(myRd("tb3_Y604") = 1, Y617, 0) + _
                              If(myRd("tb3_Y704") = 1, Y717, 0) + If(myRd("tb3_Y804") = 1, Y817, 0) + If(myRd("tb3_Y904") = 1, Y917, 0) + If(myRd("tb4_Y1004") = 1, Y1017, 0) + _
                              If(myRd("tb4_Y1104") = 1, Y1117, 0) + If(myRd("tb4_Y1204") = 1, Y1217, 0) + If(myRd("tb4_Y1304") = 1, Y1317, 0) + If(myRd("tb4_Y1404") = 1, Y1417, 0) + _
                              If(myRd("tb4_Y1504") = 1, Y1517, 0)
                    ' Code 2 goes to Y1816 and Y1817. A category always lands in at most one of
                    ' the four buckets because each code is tested for equality with a single
                    ' value.
                    StrSQL &= ",Y1816 =  " & If(myRd("tb3_Y304") = 2, Y314f1, 0) + If(myRd("tb3_Y404") = 2, Y414f1, 0) + If(myRd("tb3_Y504") = 2, Y514f1, 0) + If(myRd("tb3_Y604") = 2, Y614f1, 0) + _
                              If(myRd("tb3_Y704") = 2, Y714f1, 0) + If(myRd("tb3_Y804") = 2, Y814f1, 0) + If(myRd("tb3_Y904") = 2, Y914f1, 0) + If(myRd("tb4_Y1004") = 2, Y1014f1, 0) + _
                              If(myRd("tb4_Y1104") = 2, Y1114f1, 0) + If(myRd("tb4_Y1204") = 2, Y1214f1, 0) + If(myRd("tb4_Y1304") = 2, Y1314f1, 0) + If(myRd("tb4_Y1404") = 2, Y1414f1, 0) + _
                              If(myRd("tb4_Y1504") = 2, Y1514f1, 0)
                    StrSQL &= ",Y1817 =  " & If(myRd("tb3_Y304") = 2, decD1, 0) + If(myRd("tb3_Y404") = 2, decD2, 0) + If(myRd("tb3_Y504") = 2, Y517, 0) + If(myRd("tb3_Y604") = 2, Y617, 0) + _
                              If(myRd("tb3_Y704") = 2, Y717, 0) + If(myRd("tb3_Y804") = 2, Y817, 0) + If(myRd("tb3_Y904") = 2, Y917, 0) + If(myRd("tb4_Y1004") = 2, Y1017, 0) + _
                              If(myRd("tb4_Y1104") = 2, Y1117, 0) + If(myRd("tb4_Y1204") = 2, Y1217, 0) + If(myRd("tb4_Y1304") = 2, Y1317, 0) + If(myRd("tb4_Y1404") = 2, Y1417, 0) + _
                              If(myRd("tb4_Y1504") = 2, Y1517, 0)
                    ' Code 3 goes to Y1916 and Y1917.
                    StrSQL &= ",Y1916 =  " & If(myRd("tb3_Y304") = 3, Y314f1, 0) + If(myRd("tb3_Y404") = 3, Y414f1, 0) + If(myRd("tb3_Y504") = 3, Y514f1, 0) + If(myRd("tb3_Y604") = 3, Y614f1, 0) + _
                              If(myRd("tb3_Y704") = 3, Y714f1, 0) + If(myRd("tb3_Y804") = 3, Y814f1, 0) + If(myRd("tb3_Y904") = 3, Y914f1, 0) + If(myRd("tb4_Y1004") = 3, Y1014f1, 0) + _
                              If(myRd("tb4_Y1104") = 3, Y1114f1, 0) + If(myRd("tb4_Y1204") = 3, Y1214f1, 0) + If(myRd("tb4_Y1304") = 3, Y1314f1, 0) + If(myRd("tb4_Y1404") = 3, Y1414f1, 0) + _
                              If(myRd("tb4_Y1504") = 3, Y1514f1, 0)
                    StrSQL &= ",Y1917 =  " & If(myRd("tb3_Y304") = 3, decD1, 0) + If(myRd("tb3_Y404") = 3, decD2, 0) + If(myRd("tb3_Y504") = 3, Y517, 0) + If(myRd("tb3_Y604") = 3, Y617, 0) + _
                              If(myRd("tb3_Y704") = 3, Y717, 0) + If(myRd("tb3_Y804") = 3, Y817, 0) + If(myRd("tb3_Y904") = 3, Y917, 0) + If(myRd("tb4_Y1004") = 3, Y1017, 0) + _
                              If(myRd("tb4_Y1104") = 3, Y1117, 0) + If(myRd("tb4_Y1204") = 3, Y1217, 0) + If(myRd("tb4_Y1304") = 3, Y1317, 0) + If(myRd("tb4_Y1404") = 3, Y1417, 0) + _
                              If(myRd("tb4_Y1504") = 3, Y1517, 0)
                    ' Code 4 goes to Y2016 and Y2017. Any code outside 1 to 4 has a zero Nf1 and a
                    ' zero re-listed amount, so Y1716+Y1816+Y1916+Y2016 always equals Y1616, and
                    ' likewise for the 17 columns and Y1617.
                    StrSQL &= ",Y2016 =  " & If(myRd("tb3_Y304") = 4, Y314f1, 0) + If(myRd("tb3_Y404") = 4, Y414f1, 0) + If(myRd("tb3_Y504") = 4, Y514f1, 0) + If(myRd("tb3_Y604") = 4, Y614f1, 0) + _
                              If(myRd("tb3_Y704") = 4, Y714f1, 0) + If(myRd("tb3_Y804") = 4, Y814f1, 0) + If(myRd("tb3_Y904") = 4, Y914f1, 0) + If(myRd("tb4_Y1004") = 4, Y1014f1, 0) + _
                              If(myRd("tb4_Y1104") = 4, Y1114f1, 0) + If(myRd("tb4_Y1204") = 4, Y1214f1, 0) + If(myRd("tb4_Y1304") = 4, Y1314f1, 0) + If(myRd("tb4_Y1404") = 4, Y1414f1, 0) + _
                              If(myRd("tb4_Y1504") = 4, Y1514f1, 0)
                    StrSQL &= ",Y2017 =  " & If(myRd("tb3_Y304") = 4, decD1, 0) + If(myRd("tb3_Y404") = 4, decD2, 0) + If(myRd("tb3_Y504") = 4, Y517, 0) + If(myRd("tb3_Y604") = 4, Y617, 0) + _
                              If(myRd("tb3_Y704") = 4, Y717, 0) + If(myRd("tb3_Y804") = 4, Y817, 0) + If(myRd("tb3_Y904") = 4, Y917, 0) + If(myRd("tb4_Y1004") = 4, Y1017, 0) + _
                              If(myRd("tb4_Y1104") = 4, Y1117, 0) + If(myRd("tb4_Y1204") = 4, Y1217, 0) + If(myRd("tb4_Y1304") = 4, Y1317, 0) + If(myRd("tb4_Y1404") = 4, Y1417, 0) + _
                              If(myRd("tb4_Y1504") = 4, Y1517, 0)
                    ' The Y21xx columns are grand totals: each adds the category 2 figure from Y21
                    ' to the matching 13-category total. Example: Y207=500 and strY1607=4000 give
                    ' Y2107=4500.
                    StrSQL &= ",Y2107 =  " & Y207 + strY1607
                    StrSQL &= ",Y2108 =  " & Y208 + strY1608
                    StrSQL &= ",Y2109 =  " & strY209 + strY1609
                    StrSQL &= ",Y2110 =  " & Y210 + strY1610
                    StrSQL &= ",Y2111 =  " & Y211 + strY1611
                    ' Y2116 and Y2117 combine category 2's Y216 and Y217 with the corrected totals
                    ' Y1616 and Y1617.
                    StrSQL &= ",Y2116 =  " & strY216 + strY1616
                    StrSQL &= ",Y2117 =  " & strY217 + strY1617
                    '省令８条
                    StrSQL &= ",省令8条 =  '" & (Refer("算定省令", "変更",
                        "NENDO = '" & DateD1 & "' And TCD = " & TdfCd & " And HCD = " & HkshCd, "") & "").Replace("'", "''") & "'"
                    ' The 省令8条 value just before this line comes from Refer on 算定省令 column 変更,
                    ' filtered by tb1's year, prefecture and insurer and given an empty-string
                    ' default. Its quotes are doubled like those of these text columns.
                    StrSQL &= ",Y1000 = '" & strY1000.Replace("'", "''") & "'"
                    StrSQL &= ",Y1100 = '" & strY1100.Replace("'", "''") & "'"
                    StrSQL &= ",Y1200 = '" & strY1200.Replace("'", "''") & "'"
                    StrSQL &= ",Y1300 = '" & strY1300.Replace("'", "''") & "'"
                    StrSQL &= ",Y1400 = '" & strY1400.Replace("'", "''") & "'"
                    StrSQL &= ",Y1500 = '" & strY1500.Replace("'", "''") & "'"

                    ' Only tb2_PKSEQ is used, so exactly the Y22 row joined to the Y21 row just
                    ' updated is changed.
                    StrSQL += " where PKSEQ = " & myRd("tb2_PKSEQ") & ";"

                    'Y22更新
                    _database.ExecuteSql(StrSQL)

                End While
            End If
            '変更は行われちゃ
            iRet = True

        Catch ex As Exception
            ' The method name is prefixed to the message and the original exception is kept as
            ' InnerException, so callers can still see the root cause.
            Throw New Exception("変Y231更 " & ex.Message, ex)
        Finally
            ' The reader is disposed in every case, including when a per-row update throws partway
            ' through the loop.
            If myRd IsNot Nothing Then
                myRd.Dispose()
            End If
        End Try

        ' iRet is False here only if control never reached the assignment to True. The Catch
        ' always rethrows, so this return always yields True.
        Return iRet
    End Function
  
End Class
