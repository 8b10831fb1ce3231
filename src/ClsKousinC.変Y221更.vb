Imports System.Web.UI.WebControls
Imports System.Web.UI


Partial Public Class ClsKousinC


    ''' <summary>
    ''' Recomputes the derived columns of forms Y21 and Y22 for the fiscal year and prefecture held
    ''' by the class, taking rates, kind codes and text columns from Y11 and Y12. It never returns
    ''' False: every failure is rethrown. True is returned even when no row matched.
    ''' </summary>
    Function 変Y221更(ByVal gikbn1 As Integer) As Boolean
        ' MyReader starts as Nothing so the Finally block can tell whether ExecuteSql2 ever
        ' returned a reader. If the query itself throws, there is nothing to dispose and the
        ' Dispose call is skipped.
        Dim MyReader As System.Data.Odbc.OdbcDataReader = Nothing
        ' The SELECT text is built up piece by piece in sql and sent once. Each alias added here
        ' must match, letter for letter, the name used in a MyReader(...) lookup below, because a
        ' lookup by a name the reader does not have fails at run time.
        Dim sql As String = ""
        ' Ret is the value handed to the final Return. It changes only once, after the loop has
        ' finished every row.
        Dim Ret As Boolean = False

        ' Every column is aliased with its table prefix because the same names, such as Y300 and
        ' Y1000, occur in more than one of the joined tables.
        sql = "select "
        ' tb1_PKSEQ and tb2_PKSEQ are the keys the two UPDATE statements put in their where
        ' clauses. Both come from the same joined row, so the Y21 row and Y22 row written in one
        ' pass always share year, prefecture, insurer and DIV.
        sql &= " tb1.PKSEQ as tb1_PKSEQ"
        sql &= ",tb2.PKSEQ as tb2_PKSEQ"
        sql &= ",tb3.PKSEQ as tb3_PKSEQ"
        sql &= ",tb4.PKSEQ as tb4_PKSEQ"
        ' The key columns of tb1 are read back as vnendo, vtdfkno and vhknjano and feed only the
        ' 省令8条 reference lookup. The update statements find their rows by PKSEQ, not by these
        ' keys.
        sql &= ",tb1.年度 as tb1_年度"
        sql &= ",tb1.都道府県番号 as tb1_都道府県番号"
        sql &= ",tb1.保険者番号 as tb1_保険者番号"
        ' Y207, Y208, Y210 and Y211 are the inputs of the Y2xx row. From them the loop derives
        ' Y209, Y216 and Y217, and the Y2xx share of every grand total in Y21xx.
        sql &= ",tb1.Y207 as tb1_Y207"
        sql &= ",tb1.Y208 as tb1_Y208"
        sql &= ",tb1.Y209 as tb1_Y209"
        sql &= ",tb1.Y210 as tb1_Y210"
        sql &= ",tb1.Y211 as tb1_Y211"
        sql &= ",tb1.Y216 as tb1_Y216"
        sql &= ",tb1.Y217 as tb1_Y217"
        ' For each category Y3xx to Y9xx, the amounts x07, x08, x10 and x11 are read from Y21
        ' itself. The text x00 and the rate x14 that get written come from Y11 (tb3) further down.
        sql &= ",tb1.Y300 as tb1_Y300"
        sql &= ",tb1.Y307 as tb1_Y307"
        sql &= ",tb1.Y308 as tb1_Y308"
        sql &= ",tb1.Y309 as tb1_Y309"
        sql &= ",tb1.Y310 as tb1_Y310"
        sql &= ",tb1.Y311 as tb1_Y311"
        sql &= ",tb1.Y314 as tb1_Y314"
        sql &= ",tb1.Y316 as tb1_Y316"
        sql &= ",tb1.Y317 as tb1_Y317"
        sql &= ",tb1.Y400 as tb1_Y400"
        sql &= ",tb1.Y407 as tb1_Y407"
        sql &= ",tb1.Y408 as tb1_Y408"
        sql &= ",tb1.Y409 as tb1_Y409"
        sql &= ",tb1.Y410 as tb1_Y410"
        sql &= ",tb1.Y411 as tb1_Y411"
        sql &= ",tb1.Y414 as tb1_Y414"
        sql &= ",tb1.Y416 as tb1_Y416"
        sql &= ",tb1.Y417 as tb1_Y417"
        sql &= ",tb1.Y500 as tb1_Y500"
        sql &= ",tb1.Y507 as tb1_Y507"
        sql &= ",tb1.Y508 as tb1_Y508"
        sql &= ",tb1.Y509 as tb1_Y509"
        sql &= ",tb1.Y510 as tb1_Y510"
        sql &= ",tb1.Y511 as tb1_Y511"
        sql &= ",tb1.Y514 as tb1_Y514"
        sql &= ",tb1.Y516 as tb1_Y516"
        sql &= ",tb1.Y517 as tb1_Y517"
        sql &= ",tb1.Y600 as tb1_Y600"
        sql &= ",tb1.Y607 as tb1_Y607"
        sql &= ",tb1.Y608 as tb1_Y608"
        sql &= ",tb1.Y609 as tb1_Y609"
        sql &= ",tb1.Y610 as tb1_Y610"
        sql &= ",tb1.Y611 as tb1_Y611"
        sql &= ",tb1.Y614 as tb1_Y614"
        sql &= ",tb1.Y616 as tb1_Y616"
        sql &= ",tb1.Y617 as tb1_Y617"
        sql &= ",tb1.Y700 as tb1_Y700"
        sql &= ",tb1.Y707 as tb1_Y707"
        sql &= ",tb1.Y708 as tb1_Y708"
        sql &= ",tb1.Y709 as tb1_Y709"
        sql &= ",tb1.Y710 as tb1_Y710"
        sql &= ",tb1.Y711 as tb1_Y711"
        sql &= ",tb1.Y714 as tb1_Y714"
        sql &= ",tb1.Y716 as tb1_Y716"
        sql &= ",tb1.Y717 as tb1_Y717"
        sql &= ",tb1.Y800 as tb1_Y800"
        sql &= ",tb1.Y807 as tb1_Y807"
        sql &= ",tb1.Y808 as tb1_Y808"
        sql &= ",tb1.Y809 as tb1_Y809"
        sql &= ",tb1.Y810 as tb1_Y810"
        sql &= ",tb1.Y811 as tb1_Y811"
        sql &= ",tb1.Y814 as tb1_Y814"
        sql &= ",tb1.Y816 as tb1_Y816"
        sql &= ",tb1.Y817 as tb1_Y817"
        ' Y9xx is the last category held in Y21. Its amounts feed vY909, v916 and v917, and
        ' through them every Y16xx total and kind bucket written to Y22.
        sql &= ",tb1.Y900 as tb1_Y900"
        sql &= ",tb1.Y907 as tb1_Y907"
        sql &= ",tb1.Y908 as tb1_Y908"
        sql &= ",tb1.Y909 as tb1_Y909"
        sql &= ",tb1.Y910 as tb1_Y910"
        sql &= ",tb1.Y911 as tb1_Y911"
        sql &= ",tb1.Y914 as tb1_Y914"
        sql &= ",tb1.Y916 as tb1_Y916"
        sql &= ",tb1.Y917 as tb1_Y917"
        ' tb2's key columns equal tb1's because of the join conditions. The loop reads only the
        ' tb1 copies.
        sql &= ",tb2.年度 as tb2_年度"
        sql &= ",tb2.都道府県番号 as tb2_都道府県番号"
        sql &= ",tb2.保険者番号 as tb2_保険者番号"
        ' Y22 holds categories Y10xx to Y15xx with the same x07, x08, x10 and x11 layout as the
        ' categories in Y21. That is why one set of formulas covers all thirteen categories below.
        sql &= ",tb2.Y1000 as tb2_Y1000"
        sql &= ",tb2.Y1007 as tb2_Y1007"
        sql &= ",tb2.Y1008 as tb2_Y1008"
        sql &= ",tb2.Y1009 as tb2_Y1009"
        sql &= ",tb2.Y1010 as tb2_Y1010"
        sql &= ",tb2.Y1011 as tb2_Y1011"
        sql &= ",tb2.Y1014 as tb2_Y1014"
        sql &= ",tb2.Y1016 as tb2_Y1016"
        sql &= ",tb2.Y1017 as tb2_Y1017"
        sql &= ",tb2.Y1100 as tb2_Y1100"
        sql &= ",tb2.Y1107 as tb2_Y1107"
        sql &= ",tb2.Y1108 as tb2_Y1108"
        sql &= ",tb2.Y1109 as tb2_Y1109"
        sql &= ",tb2.Y1110 as tb2_Y1110"
        sql &= ",tb2.Y1111 as tb2_Y1111"
        sql &= ",tb2.Y1114 as tb2_Y1114"
        sql &= ",tb2.Y1116 as tb2_Y1116"
        sql &= ",tb2.Y1117 as tb2_Y1117"
        sql &= ",tb2.Y1200 as tb2_Y1200"
        sql &= ",tb2.Y1207 as tb2_Y1207"
        sql &= ",tb2.Y1208 as tb2_Y1208"
        sql &= ",tb2.Y1209 as tb2_Y1209"
        sql &= ",tb2.Y1210 as tb2_Y1210"
        sql &= ",tb2.Y1211 as tb2_Y1211"
        sql &= ",tb2.Y1214 as tb2_Y1214"
        sql &= ",tb2.Y1216 as tb2_Y1216"
        sql &= ",tb2.Y1217 as tb2_Y1217"
        sql &= ",tb2.Y1300 as tb2_Y1300"
        sql &= ",tb2.Y1307 as tb2_Y1307"
        sql &= ",tb2.Y1308 as tb2_Y1308"
        sql &= ",tb2.Y1309 as tb2_Y1309"
        sql &= ",tb2.Y1310 as tb2_Y1310"
        sql &= ",tb2.Y1311 as tb2_Y1311"
        sql &= ",tb2.Y1314 as tb2_Y1314"
        sql &= ",tb2.Y1316 as tb2_Y1316"
        sql &= ",tb2.Y1317 as tb2_Y1317"
        sql &= ",tb2.Y1400 as tb2_Y1400"
        sql &= ",tb2.Y1407 as tb2_Y1407"
        sql &= ",tb2.Y1408 as tb2_Y1408"
        sql &= ",tb2.Y1409 as tb2_Y1409"
        sql &= ",tb2.Y1410 as tb2_Y1410"
        sql &= ",tb2.Y1411 as tb2_Y1411"
        sql &= ",tb2.Y1414 as tb2_Y1414"
        sql &= ",tb2.Y1416 as tb2_Y1416"
        sql &= ",tb2.Y1417 as tb2_Y1417"
        sql &= ",tb2.Y1500 as tb2_Y1500"
        sql &= ",tb2.Y1507 as tb2_Y1507"
        sql &= ",tb2.Y1508 as tb2_Y1508"
        sql &= ",tb2.Y1509 as tb2_Y1509"
        sql &= ",tb2.Y1510 as tb2_Y1510"
        sql &= ",tb2.Y1511 as tb2_Y1511"
        sql &= ",tb2.Y1514 as tb2_Y1514"
        sql &= ",tb2.Y1516 as tb2_Y1516"
        sql &= ",tb2.Y1517 as tb2_Y1517"
        ' Columns Y1607 through Y2117 are written back from values the loop computes. Their stored
        ' values do not feed any calculation below.
        sql &= ",tb2.Y1607 as tb2_Y1607"
        sql &= ",tb2.Y1608 as tb2_Y1608"
        sql &= ",tb2.Y1609 as tb2_Y1609"
        sql &= ",tb2.Y1610 as tb2_Y1610"
        sql &= ",tb2.Y1611 as tb2_Y1611"
        sql &= ",tb2.Y1616 as tb2_Y1616"
        sql &= ",tb2.Y1617 as tb2_Y1617"
        sql &= ",tb2.Y1716 as tb2_Y1716"
        sql &= ",tb2.Y1717 as tb2_Y1717"
        sql &= ",tb2.Y1816 as tb2_Y1816"
        sql &= ",tb2.Y1817 as tb2_Y1817"
        sql &= ",tb2.Y1916 as tb2_Y1916"
        sql &= ",tb2.Y1917 as tb2_Y1917"
        sql &= ",tb2.Y2016 as tb2_Y2016"
        sql &= ",tb2.Y2017 as tb2_Y2017"
        sql &= ",tb2.Y2107 as tb2_Y2107"
        sql &= ",tb2.Y2108 as tb2_Y2108"
        sql &= ",tb2.Y2109 as tb2_Y2109"
        sql &= ",tb2.Y2110 as tb2_Y2110"
        sql &= ",tb2.Y2111 as tb2_Y2111"
        sql &= ",tb2.Y2116 as tb2_Y2116"
        sql &= ",tb2.Y2117 as tb2_Y2117"
        ' The stored 省令8条 is replaced on each run by the result of the Refer lookup.
        sql &= ",tb2.省令8条 as tb2_省令8条"
        ' Y11 supplies three values for each category Y3xx to Y9xx. These are the text column x00,
        ' the rate x14 and the kind code x04, which picks the formula for x16 and x17.
        sql &= ",tb3.Y300 as tb3_Y300"
        sql &= ",tb3.Y314 as tb3_Y314"
        sql &= ",tb3.Y304 as tb3_Y304"
        sql &= ",tb3.Y400 as tb3_Y400"
        sql &= ",tb3.Y414 as tb3_Y414"
        sql &= ",tb3.Y404 as tb3_Y404"
        sql &= ",tb3.Y500 as tb3_Y500"
        sql &= ",tb3.Y514 as tb3_Y514"
        sql &= ",tb3.Y504 as tb3_Y504"
        sql &= ",tb3.Y600 as tb3_Y600"
        sql &= ",tb3.Y614 as tb3_Y614"
        sql &= ",tb3.Y604 as tb3_Y604"
        sql &= ",tb3.Y700 as tb3_Y700"
        sql &= ",tb3.Y714 as tb3_Y714"
        sql &= ",tb3.Y704 as tb3_Y704"
        sql &= ",tb3.Y800 as tb3_Y800"
        sql &= ",tb3.Y814 as tb3_Y814"
        sql &= ",tb3.Y804 as tb3_Y804"
        sql &= ",tb3.Y900 as tb3_Y900"
        sql &= ",tb3.Y914 as tb3_Y914"
        sql &= ",tb3.Y904 as tb3_Y904"
        ' Y12 supplies the same three values, text x00, rate x14 and kind code x04, for categories
        ' Y10xx to Y15xx.
        sql &= ",tb4.Y1000 as tb4_Y1000"
        sql &= ",tb4.Y1014 as tb4_Y1014"
        sql &= ",tb4.Y1004 as tb4_Y1004"
        sql &= ",tb4.Y1100 as tb4_Y1100"
        sql &= ",tb4.Y1114 as tb4_Y1114"
        sql &= ",tb4.Y1104 as tb4_Y1104"
        sql &= ",tb4.Y1200 as tb4_Y1200"
        sql &= ",tb4.Y1214 as tb4_Y1214"
        sql &= ",tb4.Y1204 as tb4_Y1204"
        sql &= ",tb4.Y1300 as tb4_Y1300"
        sql &= ",tb4.Y1314 as tb4_Y1314"
        sql &= ",tb4.Y1304 as tb4_Y1304"
        sql &= ",tb4.Y1400 as tb4_Y1400"
        sql &= ",tb4.Y1414 as tb4_Y1414"
        sql &= ",tb4.Y1404 as tb4_Y1404"
        sql &= ",tb4.Y1500 as tb4_Y1500"
        sql &= ",tb4.Y1514 as tb4_Y1514"
        sql &= ",tb4.Y1504 as tb4_Y1504"
        ' Y21 drives the query. Its year, prefecture, insurer and DIV are the values each joined
        ' table is matched against, and its filter values come from the class state and gikbn1.
        sql &= " from 様式Y21 as tb1"
        ' Because these are inner joins, an insurer is processed only when all four forms Y21,
        ' Y22, Y11 and Y12 exist for the same year, prefecture, insurer and DIV. If any one is
        ' missing, that insurer is skipped without error.
        sql &= " inner join 様式Y22 as tb2 on tb1.年度 =  tb2.年度 and tb1.都道府県番号 =  tb2.都道府県番号 and tb1.保険者番号 =  tb2.保険者番号 and tb1.DIV =  tb2.DIV"
        ' Y11 is matched on the same four keys. If two Y11 rows matched one Y21 row, the join
        ' would give two result rows, and the second row's updates would overwrite the first's for
        ' the same PKSEQ.
        sql &= " inner join 様式Y11 as tb3 on tb1.年度 =  tb3.年度 and tb1.都道府県番号 =  tb3.都道府県番号 and tb1.保険者番号 =  tb3.保険者番号 and tb1.DIV =  tb3.DIV"
        ' Y12 is matched the same way. A duplicate Y12 row would likewise repeat the updates for
        ' the same Y21 and Y22 pair, and the last row read would decide the stored values.
        sql &= " inner join 様式Y12 as tb4 on tb1.年度 =  tb4.年度 and tb1.都道府県番号 =  tb4.都道府県番号 and tb1.保険者番号 =  tb4.保険者番号 and tb1.DIV =  tb4.DIV"
        ' gikbn1 = 0 limits the run to InsurerNumber. gikbn1 = 1 takes every insurer in the
        ' prefecture whose 保険者マスタ row has SEL = 1. An insurer with no master row is excluded,
        ' because the subquery then yields NULL. Any other gikbn1 matches no row, so the function
        ' returns True without updating anything. Only DIV = 2 rows are read.
        sql &= " " &
            " where tb1.年度 =  '" & FiscalYear & "' " &
            " and  tb1.都道府県番号 =  " & PrefectureNumber.ToString & "" &
            " and  tb1.年度 = tb2.年度 " &
            " and  tb1.都道府県番号 = tb2.都道府県番号 " &
            " and  tb1.保険者番号 = tb2.保険者番号 " &
            " and  tb1.年度 = tb3.年度 " &
            " and  tb1.都道府県番号 = tb3.都道府県番号 " &
            " and  tb1.保険者番号 = tb3.保険者番号 " &
            " and  tb1.年度 = tb4.年度 " &
            " and  tb1.都道府県番号 = tb4.都道府県番号 " &
            " and  tb1.保険者番号 = tb4.保険者番号 " &
            "  and  (( " & gikbn1.ToString & " = 0  " &
            " and  tb1.保険者番号 =  " & InsurerNumber.ToString & ")  " &
            "or  ( " & gikbn1.ToString & "= 1 " &
            " and   (select SEL from 保険者マスタ where  TCD = tb1.都道府県番号 " &
            " and  HCD = tb1.保険者番号)  = 1)) " &
            " and  tb1.DIV = 2 " &
            " and  tb1.DIV = tb2.DIV " &
            " and  tb1.DIV = tb3.DIV " &
            " and  tb1.DIV = tb4.DIV"


        ' Each row's updates go out as separate statements inside this Try. Nothing in this method
        ' undoes rows already written when a later row throws, so a failure partway can leave some
        ' insurers recomputed and the rest unchanged.
        Try

            ' The reader stays open for the whole loop while ExecuteSql sends each row's two
            ' UPDATE statements.
            MyReader = _database.ExecuteSql2(sql)   'SQL実行
            ' SqlUp is reset by assigning the UPDATE prefix before each statement. Text from the
            ' Y21 statement or from the previous row therefore never carries over.
            Dim SqlUp As String = ""
            ' With no matching rows nothing is written and the function still reports success.
            If MyReader.HasRows() = True Then
                ' Each Read moves to one joined row, which is one insurer's matching Y21, Y22, Y11
                ' and Y12 set. Every value computed below is local to that pass.
                Do While MyReader.Read()

                    ' 年度 is read as a Date and later concatenated into the Refer filter. Its text
                    ' there is whatever VB's default Date-to-String conversion produces.
                    Dim vnendo As Date = CDate(MyReader("tb1_年度"))
                    ' The prefecture and insurer numbers are read as Decimal and concatenated
                    ' unquoted into the Refer filter, so they are compared there as numbers.
                    Dim vtdfkno As Decimal = CDec(MyReader("tb1_都道府県番号"))
                    Dim vhknjano As Decimal = CDec(MyReader("tb1_保険者番号"))

                    ' CDec throws on DBNull, so a NULL in any numeric column read here aborts the
                    ' run through the Catch below. Only the text columns Y300 to Y1500 get a
                    ' default for NULL.
                    Dim v207 As Decimal = CDec(MyReader("tb1_Y207"))
                    Dim v208 As Decimal = CDec(MyReader("tb1_Y208"))
                    Dim v210 As Decimal = CDec(MyReader("tb1_Y210"))
                    Dim v211 As Decimal = CDec(MyReader("tb1_Y211"))
                    ' For every category, x07 is the amount the other figures start from. x09
                    ' subtracts x08, x10 and x11 from it, x16 subtracts only x10 before scaling,
                    ' and x17 ignores x07 and works on x08 alone.
                    Dim v307 As Decimal = CDec(MyReader("tb1_Y307"))
                    Dim v308 As Decimal = CDec(MyReader("tb1_Y308"))
                    Dim v310 As Decimal = CDec(MyReader("tb1_Y310"))
                    ' x11 enters only x09 and the Y1611 and Y2111 totals. It plays no part in x16
                    ' or x17, so changing it never alters any scaled amount or kind bucket.
                    Dim v311 As Decimal = CDec(MyReader("tb1_Y311"))
                    ' The rate is rounded to four places before use. This rounded value is the
                    ' multiplier below and also the value written back to Y314, so the stored rate
                    ' always matches the one the amounts were computed with.
                    Dim v314 As Decimal = _commonHelper.Round(CDec(MyReader("tb3_Y314")), 4, enmRoundType.ROUND_OFF)
                    ' The kind code in tb3_Y304 decides how this category is carried. Codes 1 and
                    ' 3 scale by the rounded rate v314. Codes 2 and 4 take the amount unscaled.
                    ' Any other code, including 0, gives 0. With v307 = 1000, v310 = 100 and v314
                    ' = 0.2500, codes 1 or 3 give 225 and codes 2 or 4 give 900. The same rule
                    ' repeats for every category through Y15xx, each reading its own kind column.
                    Dim v316 As Decimal = If(MyReader("tb3_Y304") = 1 Or MyReader("tb3_Y304") = 3,
_commonHelper.Round((v307 - v310) * v314, 0, enmRoundType.ROUND_DOWN), If(MyReader("tb3_Y304") = 2 Or MyReader("tb3_Y304") = 4, (v307 - v310), 0))
                    ' Unlike v316, the x17 amount scales v308 alone, with nothing subtracted. With
                    ' v308 = 200 and v314 = 0.2500, codes 1 or 3 give 50 and codes 2 or 4 give
                    ' 200.
                    Dim v317 As Decimal = If(MyReader("tb3_Y304") = 1 Or MyReader("tb3_Y304") = 3, _commonHelper.Round(v308 * v314, 0, enmRoundType.ROUND_DOWN), If(MyReader("tb3_Y304") = 2 Or MyReader("tb3_Y304") = 4, v308, 0))
                    Dim v407 As Decimal = CDec(MyReader("tb1_Y407"))
                    Dim v408 As Decimal = CDec(MyReader("tb1_Y408"))
                    Dim v410 As Decimal = CDec(MyReader("tb1_Y410"))
                    Dim v411 As Decimal = CDec(MyReader("tb1_Y411"))
                    ' Y4xx repeats the Y3xx pattern, with its rate from tb3_Y414 and its kind code
                    ' from tb3_Y404. The rounded rate is both the multiplier and the value written
                    ' to Y414.
                    Dim v414 As Decimal = _commonHelper.Round(CDec(MyReader("tb3_Y414")), 4, enmRoundType.ROUND_OFF)
                    ' Worked example: v407 = 800, v410 = 30 and v414 = 0.3333 give 770 × 0.3333 =
                    ' 256.641, rounded down to 256 for codes 1 or 3. Codes 2 or 4 give 770.
                    Dim v416 As Decimal = If(MyReader("tb3_Y404") = 1 Or MyReader("tb3_Y404") = 3,
_commonHelper.Round((v407 - v410) * v414, 0, enmRoundType.ROUND_DOWN), If(MyReader("tb3_Y404") = 2 Or MyReader("tb3_Y404") = 4, (v407 - v410), 0))
                    ' With v408 = 90 and v414 = 0.3333, codes 1 or 3 give 90 × 0.3333 = 29.997. It
                    ' is rounded down to 29, not 30, because amounts are always rounded down,
                    ' never to the nearest.
                    Dim v417 As Decimal = If(MyReader("tb3_Y404") = 1 Or MyReader("tb3_Y404") = 3, _commonHelper.Round(v408 * v414, 0, enmRoundType.ROUND_DOWN), If(MyReader("tb3_Y404") = 2 Or MyReader("tb3_Y404") = 4, v408, 0))
                    Dim v507 As Decimal = CDec(MyReader("tb1_Y507"))
                    Dim v508 As Decimal = CDec(MyReader("tb1_Y508"))
                    Dim v510 As Decimal = CDec(MyReader("tb1_Y510"))
                    Dim v511 As Decimal = CDec(MyReader("tb1_Y511"))
                    ' Each category rounds its own rate independently. Two categories with the
                    ' same stored rate therefore always use the same four-place multiplier.
                    Dim v514 As Decimal = _commonHelper.Round(CDec(MyReader("tb3_Y514")), 4, enmRoundType.ROUND_OFF)
                    ' A category whose code is outside 1 to 4 still gets x09 computed from its
                    ' amounts below. It writes 0 to x16 and x17, though, and adds nothing to
                    ' Y1616, Y1617 or any kind bucket.
                    Dim v516 As Decimal = If(MyReader("tb3_Y504") = 1 Or MyReader("tb3_Y504") = 3,
_commonHelper.Round((v507 - v510) * v514, 0, enmRoundType.ROUND_DOWN), If(MyReader("tb3_Y504") = 2 Or MyReader("tb3_Y504") = 4, (v507 - v510), 0))
                    ' If() evaluates only the branch it picks, so Round runs only for codes 1 and
                    ' 3. Or evaluates both of its comparisons every time.
                    Dim v517 As Decimal = If(MyReader("tb3_Y504") = 1 Or MyReader("tb3_Y504") = 3, _commonHelper.Round(v508 * v514, 0, enmRoundType.ROUND_DOWN), If(MyReader("tb3_Y504") = 2 Or MyReader("tb3_Y504") = 4, v508, 0))
                    Dim v607 As Decimal = CDec(MyReader("tb1_Y607"))
                    Dim v608 As Decimal = CDec(MyReader("tb1_Y608"))
                    Dim v610 As Decimal = CDec(MyReader("tb1_Y610"))
                    Dim v611 As Decimal = CDec(MyReader("tb1_Y611"))
                    ' Y6xx takes its rate from tb3_Y614 and its kind code from tb3_Y604.
                    Dim v614 As Decimal = _commonHelper.Round(CDec(MyReader("tb3_Y614")), 4, enmRoundType.ROUND_OFF)
                    ' Nothing clamps x07 - x10 at zero. With v607 = 100 and v610 = 150, codes 2 or
                    ' 4 put -50 into Y616 and into every total it feeds.
                    Dim v616 As Decimal = If(MyReader("tb3_Y604") = 1 Or MyReader("tb3_Y604") = 3,
_commonHelper.Round((v607 - v610) * v614, 0, enmRoundType.ROUND_DOWN), If(MyReader("tb3_Y604") = 2 Or MyReader("tb3_Y604") = 4, (v607 - v610), 0))
                    Dim v617 As Decimal = If(MyReader("tb3_Y604") = 1 Or MyReader("tb3_Y604") = 3, _commonHelper.Round(v608 * v614, 0, enmRoundType.ROUND_DOWN), If(MyReader("tb3_Y604") = 2 Or MyReader("tb3_Y604") = 4, v608, 0))
                    Dim v707 As Decimal = CDec(MyReader("tb1_Y707"))
                    Dim v708 As Decimal = CDec(MyReader("tb1_Y708"))
                    Dim v710 As Decimal = CDec(MyReader("tb1_Y710"))
                    Dim v711 As Decimal = CDec(MyReader("tb1_Y711"))
                    ' Y7xx takes its rate from tb3_Y714 and its kind code from tb3_Y704.
                    Dim v714 As Decimal = _commonHelper.Round(CDec(MyReader("tb3_Y714")), 4, enmRoundType.ROUND_OFF)
                    ' With a rate of 1.0000 and whole-number amounts, codes 1 or 3 give the same
                    ' figure as codes 2 or 4. Any fractional part of the amounts would be dropped
                    ' by the rounding down in the scaled branch only.
                    Dim v716 As Decimal = If(MyReader("tb3_Y704") = 1 Or MyReader("tb3_Y704") = 3,
_commonHelper.Round((v707 - v710) * v714, 0, enmRoundType.ROUND_DOWN), If(MyReader("tb3_Y704") = 2 Or MyReader("tb3_Y704") = 4, (v707 - v710), 0))
                    Dim v717 As Decimal = If(MyReader("tb3_Y704") = 1 Or MyReader("tb3_Y704") = 3, _commonHelper.Round(v708 * v714, 0, enmRoundType.ROUND_DOWN), If(MyReader("tb3_Y704") = 2 Or MyReader("tb3_Y704") = 4, v708, 0))
                    Dim v807 As Decimal = CDec(MyReader("tb1_Y807"))
                    Dim v808 As Decimal = CDec(MyReader("tb1_Y808"))
                    Dim v810 As Decimal = CDec(MyReader("tb1_Y810"))
                    Dim v811 As Decimal = CDec(MyReader("tb1_Y811"))
                    ' Y8xx takes its rate from tb3_Y814 and its kind code from tb3_Y804.
                    Dim v814 As Decimal = _commonHelper.Round(CDec(MyReader("tb3_Y814")), 4, enmRoundType.ROUND_OFF)
                    ' A rate of 0 makes codes 1 or 3 yield 0 for Y816 and Y817, while codes 2 or 4
                    ' still carry the full v807 - v810 and v808. The rate has no effect on the
                    ' unscaled kinds.
                    Dim v816 As Decimal = If(MyReader("tb3_Y804") = 1 Or MyReader("tb3_Y804") = 3,
_commonHelper.Round((v807 - v810) * v814, 0, enmRoundType.ROUND_DOWN), If(MyReader("tb3_Y804") = 2 Or MyReader("tb3_Y804") = 4, (v807 - v810), 0))
                    Dim v817 As Decimal = If(MyReader("tb3_Y804") = 1 Or MyReader("tb3_Y804") = 3, _commonHelper.Round(v808 * v814, 0, enmRoundType.ROUND_DOWN), If(MyReader("tb3_Y804") = 2 Or MyReader("tb3_Y804") = 4, v808, 0))
                    Dim v907 As Decimal = CDec(MyReader("tb1_Y907"))
                    Dim v908 As Decimal = CDec(MyReader("tb1_Y908"))
                    Dim v910 As Decimal = CDec(MyReader("tb1_Y910"))
                    Dim v911 As Decimal = CDec(MyReader("tb1_Y911"))
                    ' Y9xx is the last category paired with Y11. Its rate comes from tb3_Y914 and
                    ' its kind code from tb3_Y904.
                    Dim v914 As Decimal = _commonHelper.Round(CDec(MyReader("tb3_Y914")), 4, enmRoundType.ROUND_OFF)
                    Dim v916 As Decimal = If(MyReader("tb3_Y904") = 1 Or MyReader("tb3_Y904") = 3,
                        _commonHelper.Round((v907 - v910) * v914, 0, enmRoundType.ROUND_DOWN), If(MyReader("tb3_Y904") = 2 Or MyReader("tb3_Y904") = 4, (v907 - v910), 0))
                    Dim v917 As Decimal = If(MyReader("tb3_Y904") = 1 Or MyReader("tb3_Y904") = 3, _commonHelper.Round(v908 * v914, 0, enmRoundType.ROUND_DOWN), If(MyReader("tb3_Y904") = 2 Or MyReader("tb3_Y904") = 4, v908, 0))
                    ' From Y10xx on, the amounts come from Y22 (tb2). x09, x14, x16 and x17 are
                    ' still computed exactly as for the Y21 categories.
                    Dim v1007 As Decimal = CDec(MyReader("tb2_Y1007"))
                    Dim v1008 As Decimal = CDec(MyReader("tb2_Y1008"))
                    Dim v1010 As Decimal = CDec(MyReader("tb2_Y1010"))
                    Dim v1011 As Decimal = CDec(MyReader("tb2_Y1011"))
                    ' Categories Y10xx to Y15xx take their rate and kind code from Y12 (tb4) and
                    ' their amounts from Y22 (tb2). Y3xx to Y9xx likewise pair Y21 with Y11.
                    Dim v1014 As Decimal = _commonHelper.Round(CDec(MyReader("tb4_Y1014")), 4, enmRoundType.ROUND_OFF)
                    ' Worked example with code 2: v1007 = 600 and v1010 = 100 give 500, written to
                    ' Y1016 and also counted in Y1616 and Y1816.
                    Dim v1016 As Decimal = If(MyReader("tb4_Y1004") = 1 Or MyReader("tb4_Y1004") = 3,
_commonHelper.Round((v1007 - v1010) * v1014, 0, enmRoundType.ROUND_DOWN), If(MyReader("tb4_Y1004") = 2 Or MyReader("tb4_Y1004") = 4, (v1007 - v1010), 0))
                    ' With the same code 2 and v1008 = 40, Y1017 is 40 and lands in Y1617 and
                    ' Y1817.
                    Dim v1017 As Decimal = If(MyReader("tb4_Y1004") = 1 Or MyReader("tb4_Y1004") = 3, _commonHelper.Round(v1008 * v1014, 0, enmRoundType.ROUND_DOWN), If(MyReader("tb4_Y1004") = 2 Or MyReader("tb4_Y1004") = 4, v1008, 0))

                    Dim v1107 As Decimal = CDec(MyReader("tb2_Y1107"))
                    Dim v1108 As Decimal = CDec(MyReader("tb2_Y1108"))
                    Dim v1110 As Decimal = CDec(MyReader("tb2_Y1110"))
                    Dim v1111 As Decimal = CDec(MyReader("tb2_Y1111"))
                    ' Y11xx takes its rate from tb4_Y1114 and its kind code from tb4_Y1104.
                    Dim v1114 As Decimal = _commonHelper.Round(CDec(MyReader("tb4_Y1114")), 4, enmRoundType.ROUND_OFF)
                    Dim v1116 As Decimal = If(MyReader("tb4_Y1104") = 1 Or MyReader("tb4_Y1104") = 3,
_commonHelper.Round((v1107 - v1110) * v1114, 0, enmRoundType.ROUND_DOWN), If(MyReader("tb4_Y1104") = 2 Or MyReader("tb4_Y1104") = 4, (v1107 - v1110), 0))
                    Dim v1117 As Decimal = If(MyReader("tb4_Y1104") = 1 Or MyReader("tb4_Y1104") = 3, _commonHelper.Round(v1108 * v1114, 0, enmRoundType.ROUND_DOWN), If(MyReader("tb4_Y1104") = 2 Or MyReader("tb4_Y1104") = 4, v1108, 0))
                    Dim v1207 As Decimal = CDec(MyReader("tb2_Y1207"))
                    Dim v1208 As Decimal = CDec(MyReader("tb2_Y1208"))
                    Dim v1210 As Decimal = CDec(MyReader("tb2_Y1210"))
                    Dim v1211 As Decimal = CDec(MyReader("tb2_Y1211"))
                    ' Y12xx takes its rate from tb4_Y1214 and its kind code from tb4_Y1204.
                    Dim v1214 As Decimal = _commonHelper.Round(CDec(MyReader("tb4_Y1214")), 4, enmRoundType.ROUND_OFF)
                    Dim v1216 As Decimal = If(MyReader("tb4_Y1204") = 1 Or MyReader("tb4_Y1204") = 3,
_commonHelper.Round((v1207 - v1210) * v1214, 0, enmRoundType.ROUND_DOWN), If(MyReader("tb4_Y1204") = 2 Or MyReader("tb4_Y1204") = 4, (v1207 - v1210), 0))
                    Dim v1217 As Decimal = If(MyReader("tb4_Y1204") = 1 Or MyReader("tb4_Y1204") = 3, _commonHelper.Round(v1208 * v1214, 0, enmRoundType.ROUND_DOWN), If(MyReader("tb4_Y1204") = 2 Or MyReader("tb4_Y1204") = 4, v1208, 0))
                    Dim v1307 As Decimal = CDec(MyReader("tb2_Y1307"))
                    Dim v1308 As Decimal = CDec(MyReader("tb2_Y1308"))
                    Dim v1310 As Decimal = CDec(MyReader("tb2_Y1310"))
                    Dim v1311 As Decimal = CDec(MyReader("tb2_Y1311"))
                    ' Y13xx takes its rate from tb4_Y1314 and its kind code from tb4_Y1304.
                    Dim v1314 As Decimal = _commonHelper.Round(CDec(MyReader("tb4_Y1314")), 4, enmRoundType.ROUND_OFF)
                    Dim v1316 As Decimal = If(MyReader("tb4_Y1304") = 1 Or MyReader("tb4_Y1304") = 3,
_commonHelper.Round((v1307 - v1310) * v1314, 0, enmRoundType.ROUND_DOWN), If(MyReader("tb4_Y1304") = 2 Or MyReader("tb4_Y1304") = 4, (v1307 - v1310), 0))
                    Dim v1317 As Decimal = If(MyReader("tb4_Y1304") = 1 Or MyReader("tb4_Y1304") = 3, _commonHelper.Round(v1308 * v1314, 0, enmRoundType.ROUND_DOWN), If(MyReader("tb4_Y1304") = 2 Or MyReader("tb4_Y1304") = 4, v1308, 0))
                    Dim v1407 As Decimal = CDec(MyReader("tb2_Y1407"))
                    Dim v1408 As Decimal = CDec(MyReader("tb2_Y1408"))
                    Dim v1410 As Decimal = CDec(MyReader("tb2_Y1410"))
                    Dim v1411 As Decimal = CDec(MyReader("tb2_Y1411"))
                    ' Y14xx takes its rate from tb4_Y1414 and its kind code from tb4_Y1404.
                    Dim v1414 As Decimal = _commonHelper.Round(CDec(MyReader("tb4_Y1414")), 4, enmRoundType.ROUND_OFF)
                    Dim v1416 As Decimal = If(MyReader("tb4_Y1404") = 1 Or MyReader("tb4_Y1404") = 3,
_commonHelper.Round((v1407 - v1410) * v1414, 0, enmRoundType.ROUND_DOWN), If(MyReader("tb4_Y1404") = 2 Or MyReader("tb4_Y1404") = 4, (v1407 - v1410), 0))
                    Dim v1417 As Decimal = If(MyReader("tb4_Y1404") = 1 Or MyReader("tb4_Y1404") = 3, _commonHelper.Round(v1408 * v1414, 0, enmRoundType.ROUND_DOWN), If(MyReader("tb4_Y1404") = 2 Or MyReader("tb4_Y1404") = 4, v1408, 0))
                    Dim v1507 As Decimal = CDec(MyReader("tb2_Y1507"))
                    Dim v1508 As Decimal = CDec(MyReader("tb2_Y1508"))
                    Dim v1510 As Decimal = CDec(MyReader("tb2_Y1510"))
                    Dim v1511 As Decimal = CDec(MyReader("tb2_Y1511"))
                    ' Y15xx is the last category. It takes its rate from tb4_Y1514 and its kind
                    ' code from tb4_Y1504.
                    Dim v1514 As Decimal = _commonHelper.Round(CDec(MyReader("tb4_Y1514")), 4, enmRoundType.ROUND_OFF)
                    Dim v1516 As Decimal = If(MyReader("tb4_Y1504") = 1 Or MyReader("tb4_Y1504") = 3,
                        _commonHelper.Round((v1507 - v1510) * v1514, 0, enmRoundType.ROUND_DOWN), If(MyReader("tb4_Y1504") = 2 Or MyReader("tb4_Y1504") = 4, (v1507 - v1510), 0))
                    Dim v1517 As Decimal = If(MyReader("tb4_Y1504") = 1 Or MyReader("tb4_Y1504") = 3,
                        _commonHelper.Round(v1508 * v1514, 0, enmRoundType.ROUND_DOWN), If(MyReader("tb4_Y1504") = 2 Or MyReader("tb4_Y1504") = 4, v1508, 0))

                    ' The Y2xx row has no rate or kind code. Y216 and Y217 are always the unscaled
                    ' Y207 - Y210 and Y208. These values are recomputed from the raw columns and
                    ' the stored Y209, Y216 and Y217 are never read, so old values in those
                    ' columns do not affect the result.
                    Dim SHOU8 As Decimal = v207 - v208 - v210 - v211
                    ' With the same inputs SHOU8SHOO = 500 - 50 = 450. It is written to Y216 and
                    ' forms the Y2xx part of Y2116.
                    Dim SHOU8SHOO As Decimal = v207 - v210
                    ' Y208 is carried unchanged into Y217 and into the Y2117 total.
                    Dim SHOU8TOKUNAN As Decimal = v208

                    ' Each category's x09 is x07 less x08, x10 and x11, and nothing stops it going
                    ' negative. Example: 1000 - 200 - 100 - 50 = 650.
                    Dim vY309 As Decimal = v307 - v308 - v310 - v311
                    ' The x09 values for Y3xx to Y9xx go back to Y21. Those for Y10xx to Y15xx go
                    ' to Y22.
                    Dim vY409 As Decimal = v407 - v408 - v410 - v411
                    Dim vY509 As Decimal = v507 - v508 - v510 - v511
                    Dim vY609 As Decimal = v607 - v608 - v610 - v611
                    Dim vY709 As Decimal = v707 - v708 - v710 - v711
                    Dim vY809 As Decimal = v807 - v808 - v810 - v811
                    Dim vY909 As Decimal = v907 - v908 - v910 - v911
                    ' From here the x09 values belong to Y22's own categories. All thirteen, from
                    ' both forms, are summed into vY1609.
                    Dim vY1009 As Decimal = v1007 - v1008 - v1010 - v1011
                    Dim vY1109 As Decimal = v1107 - v1108 - v1110 - v1111
                    Dim vY1209 As Decimal = v1207 - v1208 - v1210 - v1211
                    Dim vY1309 As Decimal = v1307 - v1308 - v1310 - v1311
                    Dim vY1409 As Decimal = v1407 - v1408 - v1410 - v1411
                    Dim vY1509 As Decimal = v1507 - v1508 - v1510 - v1511

                    ' The Y16xx totals sum all thirteen categories, Y3xx to Y15xx. A category
                    ' added above must also be added to each of these sums and to each kind bucket
                    ' below.
                    Dim vY1607 As Decimal = v307 + v407 + v507 + v607 + v707 + v807 + v907 + v1007 + v1107 + v1207 + v1307 + v1407 + v1507
                    ' vY1608 sums x08 over all thirteen categories, whatever their kind code.
                    Dim vY1608 As Decimal = v308 + v408 + v508 + v608 + v708 + v808 + v908 + v1008 + v1108 + v1208 + v1308 + v1408 + v1508
                    ' Since each x09 is x07 - x08 - x10 - x11, vY1609 always equals vY1607 -
                    ' vY1608 - vY1610 - vY1611.
                    Dim vY1609 As Decimal = vY309 + vY409 + vY509 + vY609 + vY709 + vY809 + vY909 + vY1009 + vY1109 + vY1209 + vY1309 + vY1409 + vY1509

                    ' vY1610 and vY1611 sum x10 and x11 over all thirteen categories, whatever
                    ' their kind code.
                    Dim vY1610 As Decimal = v310 + v410 + v510 + v610 + v710 + v810 + v910 + v1010 + v1110 + v1210 + v1310 + v1410 + v1510
                    Dim vY1611 As Decimal = v311 + v411 + v511 + v611 + v711 + v811 + v911 + v1011 + v1111 + v1211 + v1311 + v1411 + v1511

                    ' Example: if only Y3xx (code 1, v316 = 225) and Y4xx (code 2, v416 = 900) are
                    ' nonzero, vY1616 = 1125.
                    Dim vY1616 As Decimal = v316 + v416 + v516 + v616 + v716 + v816 + v916 + v1016 + v1116 + v1216 + v1316 + v1416 + v1516


                    ' vY1617 sums the x17 amounts, which are already scaled or unscaled by their
                    ' own category's kind code.
                    Dim vY1617 As Decimal = v317 + v417 + v517 + v617 + v717 + v817 + v917 + v1017 + v1117 + v1217 + v1317 + v1417 + v1517


                    ' Y1716 to Y2017 split the category amounts by kind code 1, 2, 3 and 4. Rows
                    ' with any other code already contribute 0 to Y1616, so Y1616 always equals
                    ' Y1716 + Y1816 + Y1916 + Y2016, and the same holds for the x17 columns.
                    ' Adding a kind code means changing both the per-category formulas and these
                    ' buckets. Otherwise its amounts drop out of every total.
                    Dim vY1716 As Decimal = If(MyReader("tb3_Y304") = 1, v316, 0) +
                            If(MyReader("tb3_Y404") = 1, v416, 0) +
                            If(MyReader("tb3_Y504") = 1, v516, 0) +
                            If(MyReader("tb3_Y604") = 1, v616, 0) +
                            If(MyReader("tb3_Y704") = 1, v716, 0) +
                            If(MyReader("tb3_Y804") = 1, v816, 0) +
                            If(MyReader("tb3_Y904") = 1, v916, 0) +
                            If(MyReader("tb4_Y1004") = 1, v1016, 0) +
                            If(MyReader("tb4_Y1104") = 1, v1116, 0) +
                            If(MyReader("tb4_Y1204") = 1, v1216, 0) +
                            If(MyReader("tb4_Y1304") = 1, v1316, 0) +
                            If(MyReader("tb4_Y1404") = 1, v1416, 0) +
                            If(MyReader("tb4_Y1504") = 1, v1516, 0)

                    ' vY1717 holds the x17 amounts of the code 1 categories. With v317 = 50 as the
                    ' only code 1 amount, it is 50.
                    Dim vY1717 As Decimal = If(MyReader("tb3_Y304") = 1, v317, 0) +
                            If(MyReader("tb3_Y404") = 1, v417, 0) +
                            If(MyReader("tb3_Y504") = 1, v517, 0) +
                            If(MyReader("tb3_Y604") = 1, v617, 0) +
                            If(MyReader("tb3_Y704") = 1, v717, 0) +
                            If(MyReader("tb3_Y804") = 1, v817, 0) +
                            If(MyReader("tb3_Y904") = 1, v917, 0) +
                            If(MyReader("tb4_Y1004") = 1, v1017, 0) +
                            If(MyReader("tb4_Y1104") = 1, v1117, 0) +
                            If(MyReader("tb4_Y1204") = 1, v1217, 0) +
                            If(MyReader("tb4_Y1304") = 1, v1317, 0) +
                            If(MyReader("tb4_Y1404") = 1, v1417, 0) +
                            If(MyReader("tb4_Y1504") = 1, v1517, 0)


                    ' vY1816 gathers the unscaled x16 amounts of code 2 categories. In the example
                    ' above, Y4xx's 900 lands here and Y3xx's 225 goes to Y1716.
                    Dim vY1816 As Decimal = If(MyReader("tb3_Y304") = 2, v316, 0) +
                            If(MyReader("tb3_Y404") = 2, v416, 0) +
                            If(MyReader("tb3_Y504") = 2, v516, 0) +
                            If(MyReader("tb3_Y604") = 2, v616, 0) +
                            If(MyReader("tb3_Y704") = 2, v716, 0) +
                            If(MyReader("tb3_Y804") = 2, v816, 0) +
                            If(MyReader("tb3_Y904") = 2, v916, 0) +
                            If(MyReader("tb4_Y1004") = 2, v1016, 0) +
                            If(MyReader("tb4_Y1104") = 2, v1116, 0) +
                            If(MyReader("tb4_Y1204") = 2, v1216, 0) +
                            If(MyReader("tb4_Y1304") = 2, v1316, 0) +
                            If(MyReader("tb4_Y1404") = 2, v1416, 0) +
                            If(MyReader("tb4_Y1504") = 2, v1516, 0)


                    ' vY1817 gathers the x17 amounts of code 2 categories, which are the plain x08
                    ' values.
                    Dim vY1817 As Decimal = If(MyReader("tb3_Y304") = 2, v317, 0) +
                            If(MyReader("tb3_Y404") = 2, v417, 0) +
                            If(MyReader("tb3_Y504") = 2, v517, 0) +
                            If(MyReader("tb3_Y604") = 2, v617, 0) +
                            If(MyReader("tb3_Y704") = 2, v717, 0) +
                            If(MyReader("tb3_Y804") = 2, v817, 0) +
                            If(MyReader("tb3_Y904") = 2, v917, 0) +
                            If(MyReader("tb4_Y1004") = 2, v1017, 0) +
                            If(MyReader("tb4_Y1104") = 2, v1117, 0) +
                            If(MyReader("tb4_Y1204") = 2, v1217, 0) +
                            If(MyReader("tb4_Y1304") = 2, v1317, 0) +
                            If(MyReader("tb4_Y1404") = 2, v1417, 0) +
                            If(MyReader("tb4_Y1504") = 2, v1517, 0)

                    ' vY1916 gathers code 3 amounts. These are scaled by their rates exactly like
                    ' code 1 but kept in a separate bucket.
                    Dim vY1916 As Decimal = If(MyReader("tb3_Y304") = 3, v316, 0) +
                                If(MyReader("tb3_Y404") = 3, v416, 0) +
                                If(MyReader("tb3_Y504") = 3, v516, 0) +
                                If(MyReader("tb3_Y604") = 3, v616, 0) +
                                If(MyReader("tb3_Y704") = 3, v716, 0) +
                                If(MyReader("tb3_Y804") = 3, v816, 0) +
                                If(MyReader("tb3_Y904") = 3, v916, 0) +
                                If(MyReader("tb4_Y1004") = 3, v1016, 0) +
                                If(MyReader("tb4_Y1104") = 3, v1116, 0) +
                                If(MyReader("tb4_Y1204") = 3, v1216, 0) +
                                If(MyReader("tb4_Y1304") = 3, v1316, 0) +
                                If(MyReader("tb4_Y1404") = 3, v1416, 0) +
                                If(MyReader("tb4_Y1504") = 3, v1516, 0)

                    ' vY1917 gathers the x17 amounts of code 3 categories.
                    Dim vY1917 As Decimal = If(MyReader("tb3_Y304") = 3, v317, 0) +
                                If(MyReader("tb3_Y404") = 3, v417, 0) +
                                If(MyReader("tb3_Y504") = 3, v517, 0) +
                                If(MyReader("tb3_Y604") = 3, v617, 0) +
                                If(MyReader("tb3_Y704") = 3, v717, 0) +
                                If(MyReader("tb3_Y804") = 3, v817, 0) +
                                If(MyReader("tb3_Y904") = 3, v917, 0) +
                                If(MyReader("tb4_Y1004") = 3, v1017, 0) +
                                If(MyReader("tb4_Y1104") = 3, v1117, 0) +
                                If(MyReader("tb4_Y1204") = 3, v1217, 0) +
                                If(MyReader("tb4_Y1304") = 3, v1317, 0) +
                                If(MyReader("tb4_Y1404") = 3, v1417, 0) +
                                If(MyReader("tb4_Y1504") = 3, v1517, 0)


                    ' vY2016 gathers code 4 amounts. These are unscaled like code 2 but kept in a
                    ' separate bucket.
                    Dim vY2016 As Decimal = If(MyReader("tb3_Y304") = 4, v316, 0) +
                                If(MyReader("tb3_Y404") = 4, v416, 0) +
                                If(MyReader("tb3_Y504") = 4, v516, 0) +
                                If(MyReader("tb3_Y604") = 4, v616, 0) +
                                If(MyReader("tb3_Y704") = 4, v716, 0) +
                                If(MyReader("tb3_Y804") = 4, v816, 0) +
                                If(MyReader("tb3_Y904") = 4, v916, 0) +
                                If(MyReader("tb4_Y1004") = 4, v1016, 0) +
                                If(MyReader("tb4_Y1104") = 4, v1116, 0) +
                                If(MyReader("tb4_Y1204") = 4, v1216, 0) +
                                If(MyReader("tb4_Y1304") = 4, v1316, 0) +
                                If(MyReader("tb4_Y1404") = 4, v1416, 0) +
                                If(MyReader("tb4_Y1504") = 4, v1516, 0)

                    ' vY2017 is the last bucket. Together with vY1717, vY1817 and vY1917 it adds
                    ' up to vY1617.
                    Dim vY2017 As Decimal = If(MyReader("tb3_Y304") = 4, v317, 0) +
                                If(MyReader("tb3_Y404") = 4, v417, 0) +
                                If(MyReader("tb3_Y504") = 4, v517, 0) +
                                If(MyReader("tb3_Y604") = 4, v617, 0) +
                                If(MyReader("tb3_Y704") = 4, v717, 0) +
                                If(MyReader("tb3_Y804") = 4, v817, 0) +
                                If(MyReader("tb3_Y904") = 4, v917, 0) +
                                If(MyReader("tb4_Y1004") = 4, v1017, 0) +
                                If(MyReader("tb4_Y1104") = 4, v1117, 0) +
                                If(MyReader("tb4_Y1204") = 4, v1217, 0) +
                                If(MyReader("tb4_Y1304") = 4, v1317, 0) +
                                If(MyReader("tb4_Y1404") = 4, v1417, 0) +
                                If(MyReader("tb4_Y1504") = 4, v1517, 0)

                    ' Grand totals add the Y2xx row to the thirteen category totals in Y16xx. The
                    ' Y2xx row appears only here, not in Y16xx or in the kind buckets Y17xx to
                    ' Y20xx. Example: v207 = 500 and vY1607 = 4000 give Y2107 = 4500.
                    Dim vY2107 As Decimal = v207 + vY1607
                    ' vY2108 adds the raw Y208 to the x08 total of the thirteen categories.
                    Dim vY2108 As Decimal = v208 + vY1608
                    ' vY2109 uses SHOU8 computed above, not the stored Y209. With SHOU8 = 330 and
                    ' vY1609 = 650 it is 980.
                    Dim vY2109 As Decimal = SHOU8 + vY1609
                    ' vY2110 and vY2111 add the raw Y210 and Y211 to the matching category totals.
                    Dim vY2110 As Decimal = v210 + vY1610
                    Dim vY2111 As Decimal = v211 + vY1611

                    ' The Y2xx row has no kind code, so it enters Y2116 unscaled. With SHOU8SHOO =
                    ' 450 and vY1616 = 1125, vY2116 = 1575.
                    Dim vY2116 As Decimal = SHOU8SHOO + vY1616
                    ' vY2117 is Y208 plus vY1617. With v208 = 100 and vY1617 = 250 it is 350.
                    Dim vY2117 As Decimal = SHOU8TOKUNAN + vY1617

                    '省令8条
                    Dim SHOURIST As String = ""
                    ' The 省令8条 value comes from the reference lookup for this row's year,
                    ' prefecture and insurer. Whatever the lookup returns replaces the stored
                    ' value on every run.
                    SHOURIST = Refer("算定省令", "変更", "NENDO = '" & vnendo & "' And TCD = " & vtdfkno & " And HCD = " & vhknjano, "")


                    ' These text columns are copied from Y11 and Y12 onto Y21 and Y22, and a NULL
                    ' is written as an empty string.
                    Dim v300 As String = If(IsDBNull(MyReader("tb3_Y300")), "", MyReader("tb3_Y300"))
                    ' The Y300 written back comes from tb3_Y300. The tb1_Y300 value selected above
                    ' is not read here.
                    Dim v400 As String = If(IsDBNull(MyReader("tb3_Y400")), "", MyReader("tb3_Y400"))
                    Dim v500 As String = If(IsDBNull(MyReader("tb3_Y500")), "", MyReader("tb3_Y500"))
                    Dim v600 As String = If(IsDBNull(MyReader("tb3_Y600")), "", MyReader("tb3_Y600"))
                    Dim v700 As String = If(IsDBNull(MyReader("tb3_Y700")), "", MyReader("tb3_Y700"))
                    Dim v800 As String = If(IsDBNull(MyReader("tb3_Y800")), "", MyReader("tb3_Y800"))
                    Dim v900 As String = If(IsDBNull(MyReader("tb3_Y900")), "", MyReader("tb3_Y900"))
                    ' For Y10xx to Y15xx the text comes from Y12 (tb4) and is written to Y22.
                    Dim v1000 As String = If(IsDBNull(MyReader("tb4_Y1000")), "", MyReader("tb4_Y1000"))
                    Dim v1100 As String = If(IsDBNull(MyReader("tb4_Y1100")), "", MyReader("tb4_Y1100"))
                    Dim v1200 As String = If(IsDBNull(MyReader("tb4_Y1200")), "", MyReader("tb4_Y1200"))
                    Dim v1300 As String = If(IsDBNull(MyReader("tb4_Y1300")), "", MyReader("tb4_Y1300"))
                    Dim v1400 As String = If(IsDBNull(MyReader("tb4_Y1400")), "", MyReader("tb4_Y1400"))
                    ' Any non-NULL value is assigned to String here. Strings pass through
                    ' unchanged, and other types go through VB's implicit conversion.
                    Dim v1500 As String = If(IsDBNull(MyReader("tb4_Y1500")), "", MyReader("tb4_Y1500"))

                    'Y21 更新
                    SqlUp = "UPDATE 様式Y21 SET "
                    ' Every value written to Y21 is derived from the current row, and none of the
                    ' input columns x07, x08, x10 or x11 is overwritten, so rerunning over
                    ' unchanged inputs writes the same figures. Single quotes in text values are
                    ' doubled so the value stays inside its SQL string literal.
                    SqlUp &= " Y209 =  " & SHOU8 &
                        ",Y216 =  " & SHOU8SHOO &
                        ",Y217 =  " & SHOU8TOKUNAN &
                        ",Y309 =  " & vY309 &
                        ",Y314 =  " & v314 &
                        ",Y316 =  " & v316 &
                        ",Y317 =  " & v317 &
                        ",Y409 =  " & vY409 &
                        ",Y414 =  " & v414 &
                        ",Y416 =  " & v416 &
                        ",Y417 =  " & v417 &
                        ",Y509 =  " & vY509 &
                        ",Y514 =  " & v514 &
                        ",Y516 =  " & v516 &
                        ",Y517 =  " & v517 &
                        ",Y609 =  " & vY609 &
                        ",Y614 =  " & v614 &
                        ",Y616 =  " & v616 &
                        ",Y617 =  " & v617 &
                        ",Y709 =  " & vY709 &
                        ",Y714 =  " & v714 &
                        ",Y716 =  " & v716 &
                        ",Y717 =  " & v717 &
                        ",Y809 =  " & vY809 &
                        ",Y814 =  " & v814 &
                        ",Y816 =  " & v816 &
                        ",Y817 =  " & v817 &
                        ",Y909 =  " & vY909 &
                        ",Y914 =  " & v914 &
                        ",Y916 =  " & v916 &
                        ",Y917 =  " & v917 &
                        ",Y300 = '" & Replace(v300, "'", "''") & "'" &
                        ",Y400 = '" & Replace(v400, "'", "''") & "'" &
                        ",Y500 = '" & Replace(v500, "'", "''") & "'" &
                        ",Y600 = '" & Replace(v600, "'", "''") & "'" &
                        ",Y700 = '" & Replace(v700, "'", "''") & "'" &
                        ",Y800 = '" & Replace(v800, "'", "''") & "'" &
                        ",Y900 = '" & Replace(v900, "'", "''") & "'" &
                        ""
                    ' Each update targets one row by the PKSEQ read in this join row, so only the
                    ' form rows that were read are changed.
                    SqlUp &= " where PKSEQ = " & MyReader("tb1_PKSEQ") & ";"
                    ' The Y21 statement is sent before the Y22 one. If the Y22 update throws, this
                    ' row's Y21 changes have already been sent and the exception ends the loop.
                    _database.ExecuteSql(SqlUp)

                    'Y22 更新 
                    SqlUp = "UPDATE 様式Y22 SET "
                    ' Y22 receives its own categories plus the Y16xx totals, the kind buckets and
                    ' the grand totals, which all depend on every category of both forms.
                    SqlUp &= " Y1009 =  " & vY1009 &
                        ",Y1014 =  " & v1014 &
                        ",Y1016 =  " & v1016 &
                        ",Y1017 =  " & v1017 &
                        ",Y1109 =  " & vY1109 &
                        ",Y1114 =  " & v1114 &
                        ",Y1116 =  " & v1116 &
                        ",Y1117 =  " & v1117 &
                        ",Y1209 =  " & vY1209 &
                        ",Y1214 =  " & v1214 &
                        ",Y1216 =  " & v1216 &
                        ",Y1217 =  " & v1217 &
                        ",Y1309 =  " & vY1309 &
                        ",Y1314 =  " & v1314 &
                        ",Y1316 =  " & v1316 &
                        ",Y1317 =  " & v1317 &
                        ",Y1409 =  " & vY1409 &
                        ",Y1414 =  " & v1414 &
                        ",Y1416 =  " & v1416 &
                        ",Y1417 =  " & v1417 &
                        ",Y1509 =  " & vY1509 &
                        ",Y1514 =  " & v1514 &
                        ",Y1516 =  " & v1516 &
                        ",Y1517 =  " & v1517 &
                        ",Y1607 =  " & vY1607 &
                        ",Y1608 =  " & vY1608 &
                        ",Y1609 =  " & vY1609 &
                        ",Y1610 =  " & vY1610 &
                        ",Y1611 =  " & vY1611 &
                        ",Y1616 =  " & vY1616 &
                        ",Y1617 =  " & vY1617 &
                        ",Y1716 =  " & vY1716 &
                        ",Y1717 =  " & vY1717 &
                        ",Y1816 =  " & vY1816 &
                        ",Y1817 =  " & vY1817 &
                        ",Y1916 =  " & vY1916 &
                        ",Y1917 =  " & vY1917 &
                        ",Y2016 =  " & vY2016 &
                        ",Y2017 =  " & vY2017 &
                        ",Y2107 =  " & vY2107 &
                        ",Y2108 =  " & vY2108 &
                        ",Y2109 =  " & vY2109 &
                        ",Y2110 =  " & vY2110 &
                        ",Y2111 =  " & vY2111 &
                        ",Y2116 =  " & vY2116 &
                        ",Y2117 =  " & vY2117 &
                        ",省令8条 =  '" & Replace(SHOURIST, "'", "''") & "'" &
                        ",Y1000 = '" & Replace(v1000, "'", "''") & "'" &
                        ",Y1100 = '" & Replace(v1100, "'", "''") & "'" &
                        ",Y1200 = '" & Replace(v1200, "'", "''") & "'" &
                        ",Y1300 = '" & Replace(v1300, "'", "''") & "'" &
                        ",Y1400 = '" & Replace(v1400, "'", "''") & "'" &
                        ",Y1500 = '" & Replace(v1500, "'", "''") & "'" &
                        ""
                    ' tb2_PKSEQ comes from the same joined row as tb1_PKSEQ, so the Y22 row that
                    ' receives the totals is the one paired with the Y21 row just updated.
                    SqlUp &= " where PKSEQ = " & MyReader("tb2_PKSEQ") & ";"
                    ' Y22 is written second, using every value computed for this row. Nothing
                    ' later in the pass depends on either update.
                    _database.ExecuteSql(SqlUp)

                Loop
            End If
            ' Reached only after every matching row has been written.
            Ret = True

        Catch ex As Exception
            ' The message is prefixed with the method name, and the original exception is kept as
            ' InnerException for the caller.
            Throw New Exception("変Y221更 " + ex.Message, ex)
        Finally
            ' The reader is disposed on success and on failure alike.
            If MyReader IsNot Nothing Then
                ' Disposing here releases the reader even when a conversion or an update threw
                ' partway through the loop.
                Call MyReader.Dispose()
            End If
        End Try

        ' Ret is True here, because any failure has already left the method through the rethrow in
        ' Catch.
        Return Ret
    End Function


End Class
