' Recomputes the derived columns of 様式3 rows for one fiscal year and prefecture. A select picks
' either the row for InsurerNumber (gikbn1 = 0) or every row whose insurer has SEL = 1 in 保険者マスタ
' (gikbn1 = 1). Each row's year, prefecture and insurer values then drive Refer2 lookups into the
' 様式Y11/Y12/Y21/Y22, Y3, X1 and X3 tables. The results are summed, scaled to thousands and rounded
' through _commonHelper.Round, combined into totals and grant figures, and written back to the
' same row by PKSEQ before the next row is read. Any failure is rethrown with the method name
' prefixed.
Imports System.Data.Odbc

Partial Public Class ClsKousinC

    ''' <summary>
    ''' Held as Object, so ExecuteSql2 and ExecuteSql are bound late and only resolved when the
    ''' calls run.
    ''' </summary>
    Dim _database As Object
    ''' <summary>
    ''' Returns True whenever it finishes; a failed query, lookup or update surfaces as an exception
    ''' rather than False. A gikbn1 other than 0 or 1 matches neither branch of the where clause, so
    ''' no rows are touched and True is still returned.
    ''' </summary>
    Public Function 変03更(gikbn1 As Integer) As Boolean
        Dim dr As OdbcDataReader = Nothing
        Dim blnRtn As Boolean = False
        ' The tb1_ aliases are the names the loop reads back through dr; only PKSEQ and the three
        ' key columns are read, and the other selected columns are recalculated rather than used.
        Dim strSQL As String = "select "
        strSQL += " tb1.PKSEQ as tb1_PKSEQ"
        strSQL += ",tb1.年度 as tb1_年度"
        strSQL += ",tb1.都道府県番号 as tb1_都道府県番号"
        strSQL += ",tb1.保険者番号 as tb1_保険者番号"
        strSQL += ",tb1.A011 as tb1_A011"
        strSQL += ",tb1.A012 as tb1_A012"
        strSQL += ",tb1.A013 as tb1_A013"
        strSQL += ",tb1.A014 as tb1_A014"
        strSQL += ",tb1.A025A as tb1_A025A"
        strSQL += ",tb1.A026A as tb1_A026A"
        strSQL += ",tb1.A027A as tb1_A027A"
        strSQL += ",tb1.A025B as tb1_A025B"
        strSQL += ",tb1.A026B as tb1_A026B"
        strSQL += ",tb1.A027B as tb1_A027B"
        strSQL += ",tb1.A031 as tb1_A031"
        strSQL += ",tb1.A038 as tb1_A038"
        strSQL += ",tb1.A041 as tb1_A041"
        strSQL += ",tb1.A042A as tb1_A042A"
        strSQL += ",tb1.A043 as tb1_A043"
        strSQL += ",tb1.A044 as tb1_A044"
        strSQL += ",tb1.A045 as tb1_A045"
        strSQL += ",tb1.A047 as tb1_A047"
        strSQL += ",tb1.A048 as tb1_A048"
        strSQL += ",tb1.A056 as tb1_A056"
        strSQL += ",tb1.A057 as tb1_A057"
        strSQL += ",tb1.A058 as tb1_A058"
        strSQL += ",tb1.省令8条 as tb1_省令8条"

        strSQL += " from 様式3 as tb1"
        ' FiscalYear is quoted as text, while the prefecture and insurer numbers are embedded as
        ' bare numbers.
        strSQL += "  where tb1.年度 =  " & "'" & FiscalYear & "'"
        strSQL += "  and  tb1.都道府県番号 =  " & PrefectureNumber.ToString
        ' gikbn1 is written into the SQL as a literal, so the database picks the branch: with 0
        ' only the row for InsurerNumber matches, with 1 every insurer in the prefecture whose
        ' 保険者マスタ row, matched on TCD and HCD, has SEL = 1.
        strSQL += "  and  (( " & gikbn1.ToString & " = 0 " & " and  tb1.保険者番号 =  " & InsurerNumber.ToString & ")"
        strSQL += "  or  ( " & gikbn1.ToString & "= 1 " & " and  " & " (select SEL from 保険者マスタ where " & " TCD = tb1.都道府県番号 " & " and  HCD = tb1.保険者番号) " & " = 1" & ")) "

        Try
            ' dr stays open for the whole loop and is released in Finally.
            dr = _database.ExecuteSql2(strSQL)

            ' With no matching rows the loop is skipped and the method still reports True.
            If dr.HasRows = True Then
                While dr.Read()
                    ' These assignments convert reader values implicitly, so a DBNull in a key
                    ' column fails the conversion and ends the run through the Catch. wkNenndo is
                    ' a Date, so every Refer2 filter below carries its text form.
                    Dim wkNenndo As Date = dr("tb1_年度")
                    Dim wk都道府県番号 As Decimal = dr("tb1_都道府県番号")
                    Dim wk保険者番号 As Decimal = dr("tb1_保険者番号")
                    Dim wkA011 As Decimal
                    Dim wkA012 As Decimal
                    Dim wkA013 As Decimal
                    Dim wkA025A As Decimal
                    Dim wkA026A As Decimal
                    Dim wkA027A As Decimal
                    Dim wkA025B As Decimal
                    Dim wkA027B As Decimal
                    Dim wkA031 As Decimal
                    Dim wkA038 As Decimal
                    Dim wkA041 As Decimal
                    Dim wkA042A As Decimal
                    Dim wkA043 As Decimal
                    Dim wkA044 As Decimal
                    Dim wkA045 As Decimal
                    Dim wkA048 As Decimal
                    Dim wkA056 As Decimal
                    Dim wkA057 As Decimal
                    Dim wkA058 As Decimal
                    Dim wk前期高瀬_前年度退職被保険者等分 As Decimal
                    Dim wk前期高瀬_療養の給付等に要した費用の額の診療分A As Decimal
                    Dim wk後期高瀬_前年度退職被保険者等分 As Decimal
                    Dim wk後期高瀬_療養の給付等に要した費用の額の診療分B As Decimal
                    Dim wk前期 As Decimal
                    Dim wk後期 As Decimal
                    Dim wk前定率 As Double
                    ' strSQL2 is rebuilt from scratch for each row.
                    Dim strSQL2 As String
                    '①自己負担額
                    wkA011 = _commonHelper.Round((Refer2("様式Y11", "Y216", "年度 = '" & wkNenndo & "' And 都道府県番号 = " & wk都道府県番号 & " And 保険者番号 = " & wk保険者番号 & " And DIV = 1", "") + (Refer2("様式Y12", "Y1607", "年度 = '" & wkNenndo & "' And 都道府県番号 = " & wk都道府県番号 & " And 保険者番号 = " & wk保険者番号 & " And DIV = 1", "") - Refer2("様式Y12", "Y1610", "年度 = '" & wkNenndo & "' And 都道府県番号 = " & wk都道府県番号 & " And 保険者番号 = " & wk保険者番号 & " And DIV = 1", ""))) / 1000, 0, enmRoundType.ROUND_OFF)
                    ' Self-pay total: for each DIV in the order 1, 2, 7, 5, the 様式Y11/Y21 Y216
                    ' value plus Y1607 minus Y1610 from the matching Y12/Y22 table is divided by
                    ' 1000 and rounded on its own before being added. Rounding each term
                    ' separately means the sum can differ from rounding one grand total; for
                    ' example Y216 = 1,234,567, Y1607 = 10,000 and Y1610 = 4,000 give 1,240.567
                    ' before rounding.
                    wkA011 += _commonHelper.Round((Refer2("様式Y21", "Y216", "年度 = '" & wkNenndo & "' And 都道府県番号 = " & wk都道府県番号 & " And 保険者番号 = " & wk保険者番号 & " And DIV = 1", "") + (Refer2("様式Y22", "Y1607", "年度 = '" & wkNenndo & "' And 都道府県番号 = " & wk都道府県番号 & " And 保険者番号 = " & wk保険者番号 & " And DIV = 1", "") - Refer2("様式Y22", "Y1610", "年度 = '" & wkNenndo & "' And 都道府県番号 = " & wk都道府県番号 & " And 保険者番号 = " & wk保険者番号 & " And DIV = 1", ""))) / 1000, 0, enmRoundType.ROUND_OFF)
                    wkA011 += _commonHelper.Round((Refer2("様式Y11", "Y216", "年度 = '" & wkNenndo & "' And 都道府県番号 = " & wk都道府県番号 & " And 保険者番号 = " & wk保険者番号 & " And DIV = 2", "") + (Refer2("様式Y12", "Y1607", "年度 = '" & wkNenndo & "' And 都道府県番号 = " & wk都道府県番号 & " And 保険者番号 = " & wk保険者番号 & " And DIV = 2", "") - Refer2("様式Y12", "Y1610", "年度 = '" & wkNenndo & "' And 都道府県番号 = " & wk都道府県番号 & " And 保険者番号 = " & wk保険者番号 & " And DIV = 2", ""))) / 1000, 0, enmRoundType.ROUND_OFF)
                    wkA011 += _commonHelper.Round((Refer2("様式Y21", "Y216", "年度 = '" & wkNenndo & "' And 都道府県番号 = " & wk都道府県番号 & " And 保険者番号 = " & wk保険者番号 & " And DIV = 2", "") + (Refer2("様式Y22", "Y1607", "年度 = '" & wkNenndo & "' And 都道府県番号 = " & wk都道府県番号 & " And 保険者番号 = " & wk保険者番号 & " And DIV = 2", "") - Refer2("様式Y22", "Y1610", "年度 = '" & wkNenndo & "' And 都道府県番号 = " & wk都道府県番号 & " And 保険者番号 = " & wk保険者番号 & " And DIV = 2", ""))) / 1000, 0, enmRoundType.ROUND_OFF)
                    wkA011 += _commonHelper.Round((Refer2("様式Y11", "Y216", "年度 = '" & wkNenndo & "' And 都道府県番号 = " & wk都道府県番号 & " And 保険者番号 = " & wk保険者番号 & " And DIV = 7", "") + (Refer2("様式Y12", "Y1607", "年度 = '" & wkNenndo & "' And 都道府県番号 = " & wk都道府県番号 & " And 保険者番号 = " & wk保険者番号 & " And DIV = 7", "") - Refer2("様式Y12", "Y1610", "年度 = '" & wkNenndo & "' And 都道府県番号 = " & wk都道府県番号 & " And 保険者番号 = " & wk保険者番号 & " And DIV = 7", ""))) / 1000, 0, enmRoundType.ROUND_OFF)
                    wkA011 += _commonHelper.Round((Refer2("様式Y21", "Y216", "年度 = '" & wkNenndo & "' And 都道府県番号 = " & wk都道府県番号 & " And 保険者番号 = " & wk保険者番号 & " And DIV = 7", "") + (Refer2("様式Y22", "Y1607", "年度 = '" & wkNenndo & "' And 都道府県番号 = " & wk都道府県番号 & " And 保険者番号 = " & wk保険者番号 & " And DIV = 7", "") - Refer2("様式Y22", "Y1610", "年度 = '" & wkNenndo & "' And 都道府県番号 = " & wk都道府県番号 & " And 保険者番号 = " & wk保険者番号 & " And DIV = 7", ""))) / 1000, 0, enmRoundType.ROUND_OFF)
                    wkA011 += _commonHelper.Round((Refer2("様式Y11", "Y216", "年度 = '" & wkNenndo & "' And 都道府県番号 = " & wk都道府県番号 & " And 保険者番号 = " & wk保険者番号 & " And DIV = 5", "") + (Refer2("様式Y12", "Y1607", "年度 = '" & wkNenndo & "' And 都道府県番号 = " & wk都道府県番号 & " And 保険者番号 = " & wk保険者番号 & " And DIV = 5", "") - Refer2("様式Y12", "Y1610", "年度 = '" & wkNenndo & "' And 都道府県番号 = " & wk都道府県番号 & " And 保険者番号 = " & wk保険者番号 & " And DIV = 5", ""))) / 1000, 0, enmRoundType.ROUND_OFF)
                    wkA011 += _commonHelper.Round((Refer2("様式Y21", "Y216", "年度 = '" & wkNenndo & "' And 都道府県番号 = " & wk都道府県番号 & " And 保険者番号 = " & wk保険者番号 & " And DIV = 5", "") + (Refer2("様式Y22", "Y1607", "年度 = '" & wkNenndo & "' And 都道府県番号 = " & wk都道府県番号 & " And 保険者番号 = " & wk保険者番号 & " And DIV = 5", "") - Refer2("様式Y22", "Y1610", "年度 = '" & wkNenndo & "' And 都道府県番号 = " & wk都道府県番号 & " And 保険者番号 = " & wk保険者番号 & " And DIV = 5", ""))) / 1000, 0, enmRoundType.ROUND_OFF)
                    ' DIV 4 has no Y1607/Y1610 adjustment; only Y216 from each table is added.
                    wkA011 += _commonHelper.Round((Refer2("様式Y11", "Y216", "年度 = '" & wkNenndo & "' And 都道府県番号 = " & wk都道府県番号 & " And 保険者番号 = " & wk保険者番号 & " And DIV = 4", "") / 1000), 0, enmRoundType.ROUND_OFF)
                    wkA011 += _commonHelper.Round((Refer2("様式Y21", "Y216", "年度 = '" & wkNenndo & "' And 都道府県番号 = " & wk都道府県番号 & " And 保険者番号 = " & wk保険者番号 & " And DIV = 4", "") / 1000), 0, enmRoundType.ROUND_OFF)
                    '②調整
                    wkA012 = _commonHelper.Round(Refer2("様式Y12", "Y2116", "年度 = '" & wkNenndo & "' And 都道府県番号 = " & wk都道府県番号 & " And 保険者番号 = " & wk保険者番号 & " And DIV = 1", "") / 1000, 0, enmRoundType.ROUND_OFF)
                    ' Adjustment: Y2116 from 様式Y12 and 様式Y22 for the same five DIV values, each
                    ' scaled to thousands and rounded separately. The cash-benefit figure that
                    ' follows differs: its five 様式Y22 Y2416 values are summed first and rounded
                    ' once.
                    wkA012 += _commonHelper.Round(Refer2("様式Y22", "Y2116", "年度 = '" & wkNenndo & "' And 都道府県番号 = " & wk都道府県番号 & " And 保険者番号 = " & wk保険者番号 & " And DIV = 1", "") / 1000, 0, enmRoundType.ROUND_OFF)
                    wkA012 += _commonHelper.Round(Refer2("様式Y12", "Y2116", "年度 = '" & wkNenndo & "' And 都道府県番号 = " & wk都道府県番号 & " And 保険者番号 = " & wk保険者番号 & " And DIV = 2", "") / 1000, 0, enmRoundType.ROUND_OFF)
                    wkA012 += _commonHelper.Round(Refer2("様式Y22", "Y2116", "年度 = '" & wkNenndo & "' And 都道府県番号 = " & wk都道府県番号 & " And 保険者番号 = " & wk保険者番号 & " And DIV = 2", "") / 1000, 0, enmRoundType.ROUND_OFF)
                    wkA012 += _commonHelper.Round(Refer2("様式Y12", "Y2116", "年度 = '" & wkNenndo & "' And 都道府県番号 = " & wk都道府県番号 & " And 保険者番号 = " & wk保険者番号 & " And DIV = 7", "") / 1000, 0, enmRoundType.ROUND_OFF)
                    wkA012 += _commonHelper.Round(Refer2("様式Y22", "Y2116", "年度 = '" & wkNenndo & "' And 都道府県番号 = " & wk都道府県番号 & " And 保険者番号 = " & wk保険者番号 & " And DIV = 7", "") / 1000, 0, enmRoundType.ROUND_OFF)
                    wkA012 += _commonHelper.Round(Refer2("様式Y12", "Y2116", "年度 = '" & wkNenndo & "' And 都道府県番号 = " & wk都道府県番号 & " And 保険者番号 = " & wk保険者番号 & " And DIV = 5", "") / 1000, 0, enmRoundType.ROUND_OFF)
                    wkA012 += _commonHelper.Round(Refer2("様式Y22", "Y2116", "年度 = '" & wkNenndo & "' And 都道府県番号 = " & wk都道府県番号 & " And 保険者番号 = " & wk保険者番号 & " And DIV = 5", "") / 1000, 0, enmRoundType.ROUND_OFF)
                    wkA012 += _commonHelper.Round(Refer2("様式Y12", "Y2116", "年度 = '" & wkNenndo & "' And 都道府県番号 = " & wk都道府県番号 & " And 保険者番号 = " & wk保険者番号 & " And DIV = 4", "") / 1000, 0, enmRoundType.ROUND_OFF)
                    wkA012 += _commonHelper.Round(Refer2("様式Y22", "Y2116", "年度 = '" & wkNenndo & "' And 都道府県番号 = " & wk都道府県番号 & " And 保険者番号 = " & wk保険者番号 & " And DIV = 4", "") / 1000, 0, enmRoundType.ROUND_OFF)

                    '③現金給付費
                    wkA013 = _commonHelper.Round((Refer2("様式Y22", "Y2416", "年度 = '" & wkNenndo & "' And 都道府県番号 = " & wk都道府県番号 & " And 保険者番号 = " & wk保険者番号 & " And DIV = 1", "") + Refer2("様式Y22", "Y2416", "年度 = '" & wkNenndo & "' And 都道府県番号 = " & wk都道府県番号 & " And 保険者番号 = " & wk保険者番号 & " And DIV = 2", "") + Refer2("様式Y22", "Y2416", "年度 = '" & wkNenndo & "' And 都道府県番号 = " & wk都道府県番号 & " And 保険者番号 = " & wk保険者番号 & " And DIV = 7", "") + Refer2("様式Y22", "Y2416", "年度 = '" & wkNenndo & "' And 都道府県番号 = " & wk都道府県番号 & " And 保険者番号 = " & wk保険者番号 & " And DIV = 5", "") + Refer2("様式Y22", "Y2416", "年度 = '" & wkNenndo & "' And 都道府県番号 = " & wk都道府県番号 & " And 保険者番号 = " & wk保険者番号 & " And DIV = 4", "")) / 1000, 0, enmRoundType.ROUND_OFF)
                    'Second:負担金計－負担金
                    '前期高齢者A
                    wkA025A = Refer2("様式Y3", "Y056", "年度 = '" & wkNenndo & "' And 都道府県番号 = " & wk都道府県番号 & " And 保険者番号 = " & wk保険者番号, "")
                    '前期高齢者B
                    wkA026A = Refer2("様式Y3", "Y055", "年度 = '" & wkNenndo & "' And 都道府県番号 = " & wk都道府県番号 & " And 保険者番号 = " & wk保険者番号, "")
                    ' wkA027A stays in raw units here; it enters the results only after being
                    ' divided by 1000 and rounded, in wkA041 and wkA045.
                    wkA027A = Refer2("様式X3", "X674", "年度 = '" & wkNenndo & "' And 都道府県番号 = " & wk都道府県番号 & " And 保険者番号 = " & wk保険者番号, "")
                    '退職者（ｱ)
                    wkA025B = wkA026A
                    ' wk前期 and wk後期 are each the sum of two 様式X3 columns (X023 + X024 and X123 +
                    ' X124), and wkA027B carries wk後期. Since wkA025B copies the Y055 value and
                    ' wkA031 the Y056 value, wkA038 works out to Y055 + wk前期 - wk後期 + Y056.
                    wk前期高瀬_前年度退職被保険者等分 = Refer2("様式X3", "X023", "年度 = '" & wkNenndo & "' And 都道府県番号 = " & wk都道府県番号 & " And 保険者番号 = " & wk保険者番号, "")
                    wk前期高瀬_療養の給付等に要した費用の額の診療分A = Refer2("様式X3", "X024", "年度 = '" & wkNenndo & "' And 都道府県番号 = " & wk都道府県番号 & " And 保険者番号 = " & wk保険者番号, "")
                    wk前期 = wk前期高瀬_前年度退職被保険者等分 + wk前期高瀬_療養の給付等に要した費用の額の診療分A
                    wk後期高瀬_前年度退職被保険者等分 = Refer2("様式X3", "X123", "年度 = '" & wkNenndo & "' And 都道府県番号 = " & wk都道府県番号 & " And 保険者番号 = " & wk保険者番号, "")
                    wk後期高瀬_療養の給付等に要した費用の額の診療分B = Refer2("様式X3", "X124", "年度 = '" & wkNenndo & "' And 都道府県番号 = " & wk都道府県番号 & " And 保険者番号 = " & wk保険者番号, "")
                    wk後期 = wk後期高瀬_前年度退職被保険者等分 + wk後期高瀬_療養の給付等に要した費用の額の診療分B
                    wkA027B = wk後期
                    '療担金計
                    wkA031 = wkA025A
                    'Third:負担金調整
                    wkA038 = wkA025B + wk前期 - wkA027B + wkA031
                    'Fourth:負担金
                    '④前期高齢者交付金
                    wk前定率 = 0.41
                    ' The halving applies only to the rounded wkA027A thousands, not to the whole
                    ' difference. Example: wkA031 = 5,000 and wkA027A = 2,000,000 give 2,000
                    ' thousands, half is 1,000, and (5,000 - 1,000) x 0.41 = 1,640. wk前定率 is a
                    ' Double, so these products are computed in Double before rounding.
                    wkA041 = _commonHelper.Round(((wkA031) - _commonHelper.Round((wkA027A) / 1000, 0, enmRoundType.ROUND_OFF) / 2) * wk前定率, 0, enmRoundType.ROUND_OFF)
                    '前期高齢者調整額
                    wkA042A = _commonHelper.Round(((wk前期 - wkA027B) * wk前定率), 0, enmRoundType.ROUND_OFF)
                    ' wkA043 applies the same 0.41 rate to the Y055 value, as wkA042A does to wk前期
                    ' minus wk後期; the three parts are rounded separately before wkA044 adds them.
                    wkA043 = _commonHelper.Round(wkA026A * wk前定率, 0, enmRoundType.ROUND_OFF)
                    wkA044 = wkA041 + wkA042A + wkA043
                    ' A negative total is floored at 0 before it is subtracted in wkA056; for
                    ' example -300 + 100 + 50 = -150 is stored as 0.
                    If wkA044 < 0 Then
                        wkA044 = 0
                    End If
                    ' The same rounded thousands of wkA027A used inside wkA041, stored here
                    ' without halving.
                    wkA045 = _commonHelper.Round((wkA027A) / 1000, 0, enmRoundType.ROUND_OFF)
                    wkA048 = Refer2("様式X1", "X044", "年度 = '" & wkNenndo & "' And 都道府県番号 = " & wk都道府県番号 & " And 保険者番号 = " & wk保険者番号, "")
                    ' Example: wkA038 = 9,000, wkA044 = 1,640 and wkA045 = 2,000 give wkA056 =
                    ' 5,360.
                    wkA056 = (((wkA038) - (wkA044)) - (wkA045))
                    ' The zero check avoids dividing by zero when the X044 lookup is 0. Example:
                    ' wkA056 = 5,360 and wkA048 = 2,000 give 2.68 x 1000 = 2,680.
                    wkA057 = If(wkA048 = 0, 0, _commonHelper.Round(((wkA056) / (wkA048) * 1000), 0, enmRoundType.ROUND_OFF))
                    wkA058 = Refer2("様式X1", "X014", "年度 = '" & wkNenndo & "' And 都道府県番号 = " & wk都道府県番号 & " And 保険者番号 = " & wk保険者番号, "")
                    ' Some columns receive values other than their same-named variables: A014
                    ' takes wkA025B, A025A and A026A take the raw X023 and X024 lookups, and A027A
                    ' takes wk前期.
                    strSQL2 = "UPDATE 様式3 SET "
                    ' Each value is appended through its default string conversion, so that text
                    ' is what the database parses.
                    strSQL2 += " A011 =  " & (wkA011)
                    strSQL2 += ",A012 =  " & (wkA012)
                    strSQL2 += ",A013 =  " & (wkA013)
                    strSQL2 += ",A014 =  " & (wkA025B)
                    strSQL2 += ",A025A =  " & (wk前期高瀬_前年度退職被保険者等分)
                    strSQL2 += ",A026A =  " & (wk前期高瀬_療養の給付等に要した費用の額の診療分A)
                    strSQL2 += ",A027A =  " & (wk前期)
                    strSQL2 += ",A025B =  " & (wk後期高瀬_前年度退職被保険者等分)
                    strSQL2 += ",A026B =  " & (wk後期高瀬_療養の給付等に要した費用の額の診療分B)
                    strSQL2 += ",A027B =  " & (wkA027B)
                    strSQL2 += ",A031 =  " & (wkA031)
                    strSQL2 += ",A038 =  " & (wkA038)
                    strSQL2 += ",A041 =  " & (wkA041)
                    strSQL2 += ",A042A =  " & (wkA042A)
                    strSQL2 += ",A043 =  " & (wkA043)
                    strSQL2 += ",A044 =  " & (wkA044)
                    strSQL2 += ",A045 =  " & (wkA045)
                    ' A047 is looked up directly here and is not kept in a variable.
                    strSQL2 += ",A047 =  " & (Refer2("様式X1", "X024", "年度 = '" & wkNenndo & "' And 都道府県番号 = " & wk都道府県番号 & " And 保険者番号 = " & wk保険者番号, ""))
                    strSQL2 += ",A048 =  " & (wkA048)
                    strSQL2 += ",A056 =  " & (wkA056)
                    strSQL2 += ",A057 =  " & (wkA057)
                    strSQL2 += ",A058 =  " & (wkA058)
                    ' The 算定省令 value returned by Refer for this NENDO, TCD and HCD is text, so
                    ' every single quote in it is doubled to keep it inside the quoted SQL
                    ' literal.
                    strSQL2 += ",省令8条 =  " & "'" & (Replace(Refer("算定省令", "変更", "NENDO = '" & wkNenndo & "' And TCD = " & wk都道府県番号 & " And HCD = " & wk保険者番号, ""), "'", "''")) & "'"
                    ' The update targets the row whose keys fed the lookups, by the PKSEQ of the
                    ' current reader row.
                    strSQL2 += " where PKSEQ = " & dr("tb1_PKSEQ") & ";"

                    ' The update runs inside the read loop, before dr.Read moves to the next row.
                    _database.ExecuteSql(strSQL2)
                End While
            End If
            ' Reached only when every selected row has been processed without an exception.
            blnRtn = True
        Catch ex As Exception
            ' The method name is prefixed to the message, and the original exception is kept as
            ' the inner exception.
            Throw New Exception("変03更 " & ex.Message, ex)
        Finally
            ' Runs on success and on failure, so the reader is disposed even when an update
            ' throws.
            If dr IsNot Nothing Then dr.Dispose()
        End Try
        Return blnRtn
    End Function
End Class
