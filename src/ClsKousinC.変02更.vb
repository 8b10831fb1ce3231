' Recalculates the stored amounts of each matching 様式2 row and writes them back to that row. The
' method selects the rows to process, then for each one pulls figures from other 様式 tables through
' Refer2 using the row's 年度, 都道府県番号 and 保険者番号. It runs three parallel chains, each of the form
' base minus target, then a percentage reduction, then a floor at zero. It sends one UPDATE per
' row and stores the sum of the three floored results in B048.
Imports System.Data.Odbc

Partial Public Class ClsKousinC



    ''' <summary>
    ''' gikbn1 chooses the scope: 0 processes only the row for InsurerNumber, and 1 processes every
    ''' insurer in the prefecture whose 保険者マスタ SEL is 1. Any other value matches no rows, and the
    ''' method still returns True. The result is True or an exception; False is never returned.
    ''' </summary>
    Public Function 変02更(ByVal gikbn1 As Integer) As Boolean

        Dim myReader As OdbcDataReader = Nothing

        Dim SQL As String

        ' B019, B039 and B069, with their 入力フラグ columns, are read back so that rates entered by
        ' hand can be kept on recalculation.
        SQL = "select "
        SQL = SQL & " tb1.PKSEQ as tb1_PKSEQ"
        SQL = SQL & ",tb1.年度 as tb1_年度"
        SQL = SQL & ",tb1.都道府県番号 as tb1_都道府県番号"
        SQL = SQL & ",tb1.保険者番号 as tb1_保険者番号"
        SQL = SQL & ",tb1.B011 as tb1_B011"
        SQL = SQL & ",tb1.B012 as tb1_B012"
        SQL = SQL & ",tb1.B013 as tb1_B013"
        SQL = SQL & ",tb1.B014 as tb1_B014"
        SQL = SQL & ",tb1.B015 as tb1_B015"
        SQL = SQL & ",tb1.B016 as tb1_B016"
        SQL = SQL & ",tb1.B017 as tb1_B017"
        SQL = SQL & ",tb1.B018 as tb1_B018"
        SQL = SQL & ",tb1.B019 as tb1_B019"
        SQL = SQL & ",tb1.入力フラグ01 as tb1_入力フラグ01"
        SQL = SQL & ",tb1.B020 as tb1_B020"
        SQL = SQL & ",tb1.B021 as tb1_B021"
        SQL = SQL & ",tb1.B022 as tb1_B022"
        SQL = SQL & ",tb1.B027 as tb1_B027"
        SQL = SQL & ",tb1.B031 as tb1_B031"
        SQL = SQL & ",tb1.B032 as tb1_B032"
        SQL = SQL & ",tb1.B033 as tb1_B033"
        SQL = SQL & ",tb1.B034 as tb1_B034"
        SQL = SQL & ",tb1.B035 as tb1_B035"
        SQL = SQL & ",tb1.B036 as tb1_B036"
        SQL = SQL & ",tb1.B037 as tb1_B037"
        SQL = SQL & ",tb1.B038 as tb1_B038"
        SQL = SQL & ",tb1.B039 as tb1_B039"
        SQL = SQL & ",tb1.入力フラグ02 as tb1_入力フラグ02"
        SQL = SQL & ",tb1.B040 as tb1_B040"
        SQL = SQL & ",tb1.B041 as tb1_B041"
        SQL = SQL & ",tb1.B042 as tb1_B042"
        SQL = SQL & ",tb1.B047 as tb1_B047"
        SQL = SQL & ",tb1.B048 as tb1_B048"
        SQL = SQL & ",tb1.B051 as tb1_B051"
        SQL = SQL & ",tb1.B052 as tb1_B052"
        SQL = SQL & ",tb1.B053 as tb1_B053"
        SQL = SQL & ",tb1.B054 as tb1_B054"
        SQL = SQL & ",tb1.B055 as tb1_B055"
        SQL = SQL & ",tb1.B056 as tb1_B056"
        SQL = SQL & ",tb1.B057 as tb1_B057"
        SQL = SQL & ",tb1.B058 as tb1_B058"
        SQL = SQL & ",tb1.B059 as tb1_B059"
        SQL = SQL & ",tb1.B060 as tb1_B060"
        SQL = SQL & ",tb1.B061 as tb1_B061"
        SQL = SQL & ",tb1.B062 as tb1_B062"
        SQL = SQL & ",tb1.B063 as tb1_B063"
        SQL = SQL & ",tb1.B064 as tb1_B064"
        SQL = SQL & ",tb1.B065 as tb1_B065"
        SQL = SQL & ",tb1.B066 as tb1_B066"
        SQL = SQL & ",tb1.B067 as tb1_B067"
        SQL = SQL & ",tb1.B068 as tb1_B068"
        SQL = SQL & ",tb1.B069 as tb1_B069"
        SQL = SQL & ",tb1.入力フラグ03 as tb1_入力フラグ03"
        SQL = SQL & ",tb1.B070 as tb1_B070"
        SQL = SQL & ",tb1.B071 as tb1_B071"
        SQL = SQL & ",tb1.B072 as tb1_B072"
        SQL = SQL & ",tb1.B073 as tb1_B073"
        SQL = SQL & ",tb1.入力フラグ01 as tb1_入力フラグ01"
        SQL = SQL & ",tb1.入力フラグ02 as tb1_入力フラグ02"
        SQL = SQL & ",tb1.入力フラグ03 as tb1_入力フラグ03"
        SQL = SQL & ",tb1.省令8条 as tb1_省令8条"
        SQL = SQL & " from 様式2 as tb1"


        ' FiscalYear, PrefectureNumber and InsurerNumber come from the class and must be set
        ' before the call. The gikbn1 tests are embedded as literal comparisons, so the database
        ' picks the branch.
        SQL = SQL & "  where tb1.年度 =  '" & FiscalYear & "' " & _
                " and  tb1.都道府県番号 =  " & PrefectureNumber.ToString & " " & _
                " and  (( " & gikbn1.ToString & " = 0 " & _
                " and  tb1.保険者番号 =  " & InsurerNumber.ToString & "" & _
                ")" & _
                "  or  ( " & gikbn1.ToString & "= 1 " & _
                " and  " & _
                " (select SEL from 保険者マスタ where " & _
                " TCD = tb1.都道府県番号" & _
                "  and  HCD = tb1.保険者番号)" & _
                "  = 1))" & _
                " "


        Try

            myReader = _database.ExecuteSql2(SQL)

            ' When no rows match, nothing is updated and the method still reports success.
            If myReader.HasRows Then
                While myReader.Read
                    ' These three key values build the where clause of every Refer2 lookup below,
                    ' so every figure comes from the same year, prefecture and insurer as the row
                    ' being updated.
                    Dim dstable_年度 As Date = CType(myReader("tb1_年度"), Date)
                    Dim dstable_都道府県番号 As Decimal = CType(myReader("tb1_都道府県番号"), Decimal)
                    Dim dstable_保険者番号 As Decimal = CType(myReader("tb1_保険者番号"), Decimal)
                    Dim 対象額 As Decimal = Refer2("様式3", "A056", "年度 = '" & dstable_年度 & "' And 都道府県番号 = " & dstable_都道府県番号 & " And 保険者番号 = " & dstable_保険者番号, "")
                    Dim 負担相当額 As Decimal = Refer2("様式4", "A1194", "年度 = '" & dstable_年度 & "' And 都道府県番号 = " & dstable_都道府県番号 & " And 保険者番号 = " & dstable_保険者番号, "")
                    Dim 負担金の割合選択 As Decimal = Refer2("様式X4", "X162", "年度 = '" & dstable_年度 & "' And 都道府県番号 = " & dstable_都道府県番号 & " And 保険者番号 = " & dstable_保険者番号, "")
                    Dim 入力選択A063 As Decimal = Refer2("様式32", "A066", "年度 = '" & dstable_年度 & "' And 都道府県番号 = " & dstable_都道府県番号 & " And 保険者番号 = " & dstable_保険者番号, "")
                    Dim 計算選択X164 As Decimal = Refer2("様式X4", "X164", "年度 = '" & dstable_年度 & "' And 都道府県番号 = " & dstable_都道府県番号 & " And 保険者番号 = " & dstable_保険者番号, "")
                    ' Several inputs are rounded to a fixed number of decimals before use, so
                    ' results depend on these precisions. X344 goes to 5 places, and the same
                    ' rounded value is later stored in B054.
                    Dim 内訳率X344 As Decimal = _commonHelper.Round(Refer2("様式X2", "X344", "年度 = '" & dstable_年度 & "' And 都道府県番号 = " & dstable_都道府県番号 & " And 保険者番号 = " & dstable_保険者番号, ""), 5, enmRoundType.ROUND_OFF)
                    Dim 基準額 As Decimal = Refer2("様式32", "A094", "年度 = '" & dstable_年度 & "' And 都道府県番号 = " & dstable_都道府県番号 & " And 保険者番号 = " & dstable_保険者番号, "")
                    Dim Ｃ合計 As Decimal = Refer2("様式42", "A1194", "年度 = '" & dstable_年度 & "' And 都道府県番号 = " & dstable_都道府県番号 & " And 保険者番号 = " & dstable_保険者番号, "")
                    Dim 計算選択X072 As Decimal = Refer2("様式X1", "X044", "年度 = '" & dstable_年度 & "' And 都道府県番号 = " & dstable_都道府県番号 & " And 保険者番号 = " & dstable_保険者番号, "")
                    Dim 計算選択X001 As Decimal = Refer2("様式X4", "X001", "年度 = '" & dstable_年度 & "' And 都道府県番号 = " & dstable_都道府県番号 & " And 保険者番号 = " & dstable_保険者番号, "")
                    Dim 被保険者数X072 As Decimal = _commonHelper.Round(Refer2("様式X4", "X072", "年度 = '" & dstable_年度 & "' And 都道府県番号 = " & dstable_都道府県番号 & " And 保険者番号 = " & dstable_保険者番号, ""), 4, enmRoundType.ROUND_OFF)
                    Dim 負担金率_第2号X082 As Decimal = _commonHelper.Round(Refer2("様式X4", "X082", "年度 = '" & dstable_年度 & "' And 都道府県番号 = " & dstable_都道府県番号 & " And 保険者番号 = " & dstable_保険者番号, ""), 2, enmRoundType.ROUND_OFF)
                    Dim 負担金率_調整後_第2号X082A As Decimal = _commonHelper.Round(Refer2("様式X4", "X082A", "年度 = '" & dstable_年度 & "' And 都道府県番号 = " & dstable_都道府県番号 & " And 保険者番号 = " & dstable_保険者番号, ""), 2, enmRoundType.ROUND_OFF)
                    Dim 被保険者率X092 As Decimal = _commonHelper.Round(Refer2("様式X4", "X092", "年度 = '" & dstable_年度 & "' And 都道府県番号 = " & dstable_都道府県番号 & " And 保険者番号 = " & dstable_保険者番号, ""), 2, enmRoundType.ROUND_OFF)
                    Dim 被保険者負担率_調整前_第2号X102 As Decimal = _commonHelper.Round(Refer2("様式X4", "X102", "年度 = '" & dstable_年度 & "' And 都道府県番号 = " & dstable_都道府県番号 & " And 保険者番号 = " & dstable_保険者番号, ""), 9, enmRoundType.ROUND_OFF)
                    Dim 被保険者負担率_調整後_第2号X112 As Decimal = _commonHelper.Round(Refer2("様式X4", "X112", "年度 = '" & dstable_年度 & "' And 都道府県番号 = " & dstable_都道府県番号 & " And 保険者番号 = " & dstable_保険者番号, ""), 6, enmRoundType.ROUND_OFF)
                    Dim 被保険者負担率_調整後_第2号X112A As Decimal = _commonHelper.Round(Refer2("様式X4", "X112A", "年度 = '" & dstable_年度 & "' And 都道府県番号 = " & dstable_都道府県番号 & " And 保険者番号 = " & dstable_保険者番号, ""), 12, enmRoundType.ROUND_OFF)
                    Dim 国負担率_調整前_第2号X122 As Decimal = _commonHelper.Round(Refer2("様式X4", "X122", "年度 = '" & dstable_年度 & "' And 都道府県番号 = " & dstable_都道府県番号 & " And 保険者番号 = " & dstable_保険者番号, ""), 6, enmRoundType.ROUND_OFF)
                    Dim 負担金率_予防関係X084 As Decimal = _commonHelper.Round(Refer2("様式X4", "X084", "年度 = '" & dstable_年度 & "' And 都道府県番号 = " & dstable_都道府県番号 & " And 保険者番号 = " & dstable_保険者番号, ""), 2, enmRoundType.ROUND_OFF)
                    Dim 国負担率_調整後_予防関係X114 As Decimal = _commonHelper.Round(Refer2("様式X4", "X114", "年度 = '" & dstable_年度 & "' And 都道府県番号 = " & dstable_都道府県番号 & " And 保険者番号 = " & dstable_保険者番号, ""), 12, enmRoundType.ROUND_OFF)
                    Dim 基準率A048 As Decimal = Refer2("様式3", "A048", "年度 = '" & dstable_年度 & "' And 都道府県番号 = " & dstable_都道府県番号 & " And 保険者番号 = " & dstable_保険者番号, "")
                    Dim 透析分集計除外額A057 As Decimal = Refer2("様式3", "A057", "年度 = '" & dstable_年度 & "' And 都道府県番号 = " & dstable_都道府県番号 & " And 保険者番号 = " & dstable_保険者番号, "")
                    Dim 負担金率_合計A067 As Decimal = Refer2("様式32", "A067", "年度 = '" & dstable_年度 & "' And 都道府県番号 = " & dstable_都道府県番号 & " And 保険者番号 = " & dstable_保険者番号, "")
                    Dim 全体加算額A1172 As Decimal = Refer2("様式5", "A1172", "年度 = '" & dstable_年度 & "' And 都道府県番号 = " & dstable_都道府県番号 & " And 保険者番号 = " & dstable_保険者番号, "")
                    Dim 全体調整額A1182 As Decimal = Refer2("様式5", "A1182", "年度 = '" & dstable_年度 & "' And 都道府県番号 = " & dstable_都道府県番号 & " And 保険者番号 = " & dstable_保険者番号, "")
                    Dim A1092 As Decimal = Refer2("様式5", "A1092", "年度 = '" & dstable_年度 & "' And 都道府県番号 = " & dstable_都道府県番号 & " And 保険者番号 = " & dstable_保険者番号, "")
                    ' The B057 value already stored on the row, not the 様式3 A057 lookup, is what
                    ' feeds the computed reduction rate.
                    Dim 透析分集計除外額B As Decimal = _commonHelper.Round(CType(myReader("tb1_B057"), Decimal), 5, enmRoundType.ROUND_OFF)
                    ' When 入力フラグ03 is 1, the rate stored in B069 is kept; otherwise it is
                    ' recomputed by 変02更_減額率計算. B069 receives this value again below, so a
                    ' hand-entered rate survives each recalculation.
                    Dim 減額率B As Decimal = If(myReader("tb1_入力フラグ03") = 1, myReader("tb1_B069"), 変02更_減額率計算(内訳率X344, 透析分集計除外額B, 計算選択X072))
                    Dim 割合選択C As Decimal = _commonHelper.Round(被保険者負担率_調整後_第2号X112A, 12, enmRoundType.ROUND_OFF)
                    ' 対象額Ｃ is the 様式42 total scaled by the X112A ratio. It is later added into
                    ' 対象額D2.
                    Dim 対象額Ｃ As Decimal = Ｃ合計 * 割合選択C
                    Dim 負担率差額C As Decimal = Refer2("様式X4", "X162A", "年度 = '" & dstable_年度 & "' And 都道府県番号 = " & dstable_都道府県番号 & " And 保険者番号 = " & dstable_保険者番号, "")
                    ' Takes the smaller of X072*A057+X082 and X092, comparing after rounding the
                    ' sum to 2 places. For example, 0.5*2+10 = 11.00 against X092 = 12 gives
                    ' 11.00, while against X092 = 10.5 it gives 10.50.
                    Dim 割合選択D As Decimal = _commonHelper.Round(If(_commonHelper.Round(被保険者数X072 * 透析分集計除外額A057 + 負担金率_第2号X082, 2, enmRoundType.ROUND_OFF) <= 被保険者率X092, 被保険者数X072 * 透析分集計除外額A057 + 負担金率_第2号X082, 被保険者率X092), 2, enmRoundType.ROUND_OFF)
                    Dim 対象額D As Decimal = 割合選択D * 基準率A048 / 1000
                    ' Uses the same smaller-of rule as 割合選択D, with X102, A057 and X112 capped by
                    ' X122, at 6 decimals.
                    Dim 割合選択E As Decimal = _commonHelper.Round(If(_commonHelper.Round(被保険者負担率_調整前_第2号X102 * 透析分集計除外額A057 + 被保険者負担率_調整後_第2号X112, 6, enmRoundType.ROUND_OFF) <= 国負担率_調整前_第2号X122, 被保険者負担率_調整前_第2号X102 * 透析分集計除外額A057 + 被保険者負担率_調整後_第2号X112, 国負担率_調整前_第2号X122), 6, enmRoundType.ROUND_OFF)
                    Dim 加算額E As Decimal = 負担相当額 * 割合選択E
                    ' 対象額G is the target of the first chain, and its difference from 対象額 drives
                    ' B018 through B027.
                    Dim 対象額G As Decimal = 対象額D + 加算額E
                    ' A positive 減額額G means the looked-up 対象額 exceeds the computed target. A
                    ' negative value passes straight through to 調整前額J1.
                    Dim 減額額G As Decimal = 対象額 - 対象額G
                    ' When 入力フラグ01 is 1, the stored B019 rate is kept; otherwise it is recomputed
                    ' with the same inputs as 減額率B.
                    Dim 減額率G As Decimal = If(myReader("tb1_入力フラグ01") = 1, myReader("tb1_B019"), 変02更_減額率計算(内訳率X344, 透析分集計除外額B, 計算選択X072))
                    ' This is zero when 計算選択X001 is 1 or the difference is negative. Otherwise a
                    ' positive 負担金の割合選択 takes precedence over 減額率G as the percentage. Example: a
                    ' difference of 200 with a rate of 10 gives 20.
                    Dim 加算額D1 As Decimal = If(計算選択X001 = 1 Or 減額額G < 0, 0, If(負担金の割合選択 > 0, 減額額G * 負担金の割合選択 / 100, 減額額G * 減額率G / 100))
                    ' Continuing the example, 200 - 20 gives 180. A difference of -100 gives -100
                    ' here, because 加算額D1 is then 0.
                    Dim 調整前額J1 As Decimal = If(減額額G < 0, 減額額G, 減額額G - 加算額D1)
                    ' Negative results are floored at zero, so -100 becomes 0 while 180 stays 180.
                    Dim 調整後額K1 As Decimal = If(調整前額J1 > 0, 調整前額J1, 0)
                    Dim 負担金率_A068 As Decimal = _commonHelper.Round(負担金率_予防関係X084, 2, enmRoundType.ROUND_OFF)
                    ' Dividing by 1000 applies the rounded X084 to the A067 total as a
                    ' per-thousand rate.
                    Dim Ｄ合計 As Decimal = 負担金率_A068 * 負担金率_合計A067 / 1000
                    Dim 負担金率_調整後_A071 As Decimal = _commonHelper.Round(負担金率_調整後_第2号X082A, 2, enmRoundType.ROUND_OFF)
                    Dim 対象額A072 As Decimal = 負担金率_調整後_A071 * 基準率A048 / 1000
                    ' The second chain targets the X082A-based amount plus 対象額Ｃ against 基準額 from
                    ' 様式32.
                    Dim 対象額D2 As Decimal = 対象額A072 + 対象額Ｃ
                    Dim 減額額D As Decimal = 基準額 - 対象額D2
                    ' Applies the same rule as 加算額D1, with 負担率差額C taking precedence over 減額率B.
                    Dim 加算額D2 As Decimal = If(計算選択X001 = 1 Or 減額額D < 0, 0, If(負担率差額C > 0, 減額額D * 負担率差額C / 100, 減額額D * 減額率B / 100))
                    Dim 調整前額J2 As Decimal = If(減額額D < 0, 減額額D, 減額額D - 加算額D2)
                    Dim 調整後額K2 As Decimal = If(調整前額J2 > 0, 調整前額J2, 0)
                    ' Uses A1182 when A1172 is positive and falls back to A1092 otherwise.
                    Dim 全体係数 As Decimal = If(全体加算額A1172 > 0, 全体調整額A1182, A1092)
                    Dim 負担率_調整後 As Decimal = _commonHelper.Round(国負担率_調整後_予防関係X114, 12, enmRoundType.ROUND_OFF)
                    Dim 加算額J3 As Decimal = 全体係数 * 負担率_調整後
                    Dim 対象額J3 As Decimal = Ｄ合計 + 加算額J3
                    ' The third chain measures A066 from 様式32 against Ｄ合計 plus the scaled 全体係数.
                    Dim 減額額J3 As Decimal = 入力選択A063 - 対象額J3
                    ' When 入力フラグ02 is 1, the stored B039 rate is kept; otherwise it is recomputed.
                    Dim 減額率Ｃ As Decimal = If(myReader("tb1_入力フラグ02") = 1, myReader("tb1_B039"), 変02更_減額率計算(内訳率X344, 透析分集計除外額B, 計算選択X072))
                    ' Applies the same rule as the other chains, with X164 taking precedence over
                    ' 減額率Ｃ.
                    Dim 加算額 As Decimal = If(計算選択X001 = 1 Or 減額額J3 < 0, 0, If(計算選択X164 > 0, 減額額J3 * 計算選択X164 / 100, 減額額J3 * 減額率Ｃ / 100))
                    Dim 調整前額 As Decimal = If(減額額J3 < 0, 減額額J3, 減額額J3 - 加算額)
                    Dim 調整後額 As Decimal = If(調整前額 > 0, 調整前額, 0)
                    ' The decimals are concatenated into the statement as text, and the SQL
                    ' variable is reused because the select text is no longer needed once the
                    ' reader is open.
                    SQL = "UPDATE 様式2 SET "
                    SQL = SQL & " B011 =  " & 対象額
                    SQL = SQL & ",B012 =  " & 割合選択D
                    SQL = SQL & ",B013 =  " & 対象額D
                    SQL = SQL & ",B014 =  " & 負担相当額
                    SQL = SQL & ",B015 =  " & 割合選択E
                    SQL = SQL & ",B016 =  " & 加算額E
                    SQL = SQL & ",B017 =  " & 対象額G
                    SQL = SQL & ",B018 =  " & 減額額G
                    SQL = SQL & ",B019 =  " & 減額率G
                    SQL = SQL & ",B020 =  " & 負担金の割合選択
                    SQL = SQL & ",B021 =  " & 加算額D1
                    SQL = SQL & ",B022 =  " & 調整前額J1
                    SQL = SQL & ",B027 =  " & 調整後額K1
                    SQL = SQL & ",B031 =  " & 入力選択A063
                    SQL = SQL & ",B032 =  " & 負担金率_A068
                    SQL = SQL & ",B033 =  " & Ｄ合計
                    SQL = SQL & ",B034 =  " & 全体係数
                    SQL = SQL & ",B035 =  " & 負担率_調整後
                    SQL = SQL & ",B036 =  " & 加算額J3
                    SQL = SQL & ",B037 =  " & 対象額J3
                    SQL = SQL & ",B038 =  " & 減額額J3
                    SQL = SQL & ",B039 =  " & 減額率Ｃ
                    SQL = SQL & ",B040 =  " & 計算選択X164
                    SQL = SQL & ",B041 =  " & 加算額
                    SQL = SQL & ",B042 =  " & 調整前額
                    SQL = SQL & ",B047 =  " & 調整後額
                    ' B048 totals the three floored chain results K1, 調整後額 and K2, so none of the
                    ' three chains can contribute a negative amount.
                    SQL = SQL & ",B048 =  " & 調整後額K1 + 調整後額 + 調整後額K2
                    ' B051 through B060 copy 様式X2 values onto the row, with B060 rounded to 2
                    ' places; B054 reuses the rounded X344.
                    SQL = SQL & ",B051 =  " & Refer2("様式X2", "X284", "年度 = '" & dstable_年度 & "' And 都道府県番号 = " & dstable_都道府県番号 & " And 保険者番号 = " & dstable_保険者番号, "")
                    SQL = SQL & ",B052 =  " & Refer2("様式X2", "X324", "年度 = '" & dstable_年度 & "' And 都道府県番号 = " & dstable_都道府県番号 & " And 保険者番号 = " & dstable_保険者番号, "")
                    SQL = SQL & ",B053 =  " & Refer2("様式X2", "X334", "年度 = '" & dstable_年度 & "' And 都道府県番号 = " & dstable_都道府県番号 & " And 保険者番号 = " & dstable_保険者番号, "")
                    SQL = SQL & ",B054 =  " & 内訳率X344
                    SQL = SQL & ",B058 =  " & Refer2("様式X2", "X376-X380", "年度 = '" & dstable_年度 & "' And 都道府県番号 = " & dstable_都道府県番号 & " And 保険者番号 = " & dstable_保険者番号, "")
                    SQL = SQL & ",B059 =  " & Refer2("様式X2", "X378", "年度 = '" & dstable_年度 & "' And 都道府県番号 = " & dstable_都道府県番号 & " And 保険者番号 = " & dstable_保険者番号, "")
                    SQL = SQL & ",B060 =  " & _commonHelper.Round(Refer2("様式X2", "X382", "年度 = '" & dstable_年度 & "' And 都道府県番号 = " & dstable_都道府県番号 & " And 保険者番号 = " & dstable_保険者番号, ""), 2, enmRoundType.ROUND_OFF)
                    SQL = SQL & ",B061 =  " & 基準額
                    SQL = SQL & ",B062 =  " & 負担金率_調整後_A071
                    SQL = SQL & ",B063 =  " & 対象額A072
                    SQL = SQL & ",B064 =  " & Ｃ合計
                    SQL = SQL & ",B065 =  " & 割合選択C
                    SQL = SQL & ",B066 =  " & 対象額Ｃ
                    SQL = SQL & ",B067 =  " & 対象額D2
                    SQL = SQL & ",B068 =  " & 減額額D
                    SQL = SQL & ",B069 =  " & 減額率B
                    SQL = SQL & ",B070 =  " & 負担率差額C
                    SQL = SQL & ",B071 =  " & 加算額D2
                    SQL = SQL & ",B072 =  " & 調整前額J2
                    SQL = SQL & ",B073 =  " & 調整後額K2
                    ' The input flags are written back unchanged so that stored rates stay locked
                    ' on later runs.
                    SQL = SQL & ",入力フラグ01 =  " & myReader("tb1_入力フラグ01")
                    SQL = SQL & ",入力フラグ02 =  " & myReader("tb1_入力フラグ02")
                    SQL = SQL & ",入力フラグ03 =  " & myReader("tb1_入力フラグ03")
                    ' Single quotes in the looked-up text are doubled because the value is placed
                    ' inside a quoted SQL string literal.
                    SQL = SQL & ",省令8条 =  '" & Replace(Refer("算定省令", "変更", "NENDO = '" & dstable_年度 & "' And TCD = " & dstable_都道府県番号 & " And HCD = " & dstable_保険者番号, ""), "'", "''") & "'"
                    ' PKSEQ from the selected row targets exactly that row.
                    SQL = SQL & " where PKSEQ = " & myReader("tb1_PKSEQ") & ";"

                    ' The update runs while the reader is still positioned on the row, once per
                    ' row read.
                    _database.ExecuteSql(SQL)
                End While
            End If

            変02更 = True
        Catch ex As Exception
            ' The method name is prefixed to the message and the original exception kept as the
            ' inner exception. Rows already updated are not undone by this method.
            Throw New Exception("変02更 " & ex.Message, ex)
        Finally
            ' The reader is disposed whether the loop finished or failed partway.
            If myReader IsNot Nothing Then
                myReader.Dispose()
            End If
        End Try
    End Function

End Class
