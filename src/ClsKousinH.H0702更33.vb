' Recomputes the rate and amount breakdown columns of selected HENY08022 rows and writes each row
' back in place. H0702更33 queries rows for the class-level FiscalYear and PrefectureNumber,
' covering either InsurerNumber alone or every insurer marked SEL = 1 in 保険者マスタ. For each row it
' reads two totals from HENY10113 and a base amount H0284 from HENY072, then derives four-place
' rates and whole-number amounts. Whichever share comes last absorbs the residual, so the rates
' add to 1 and the 健保, 厚年 and seven 前期 amounts add to H0284. One UPDATE per row, keyed by PKSEQ,
' is issued while the reader is still open.
Partial Public Class ClsKousinH

    ''' <summary>
    ''' gikbn1 picks the scope: 0 keeps only InsurerNumber, 1 keeps insurers whose SEL is 1, and any
    ''' other value matches no row. Returns True once every selected row has been updated, including
    ''' when nothing matches. On a failure it rethrows with the function name prefixed, and updates
    ''' already sent for earlier rows are not undone here.
    ''' </summary>
    Public Function H0702更33(ByVal gikbn1 As Integer) As Boolean

        Dim dr As System.Data.Odbc.OdbcDataReader = Nothing

        H0702更33 = False
        Dim SQLstr As String
        Dim SQLupd As String
        ' Every column carries a tb1_ alias, and the reader lookups below use those aliases, so
        ' renaming a column means changing both places.
        SQLstr = "select "
        SQLstr = SQLstr & " tb1.PKSEQ as tb1_PKSEQ"
        SQLstr = SQLstr & ",tb1.NENDO as tb1_NENDO"
        SQLstr = SQLstr & ",tb1.TUKI as tb1_TUKI"
        SQLstr = SQLstr & ",tb1.TCD as tb1_TCD"
        SQLstr = SQLstr & ",tb1.HCD as tb1_HCD"
        SQLstr = SQLstr & ",tb1.DIV as tb1_DIV"
        SQLstr = SQLstr & ",tb1.CHKKEY as tb1_CHKKEY"
        '-------------------前期------------------------------
        SQLstr = SQLstr & ",tb1.H3021 as tb1_H3021"
        SQLstr = SQLstr & ",tb1.H3022 as tb1_H3022"
        SQLstr = SQLstr & ",tb1.H3023 as tb1_H3023"
        '-------------------当期------------------------------
        SQLstr = SQLstr & ",tb1.H3031 as tb1_H3031"
        SQLstr = SQLstr & ",tb1.H3032 as tb1_H3032"
        SQLstr = SQLstr & ",tb1.H3033 as tb1_H3033"
        '-------------------前期内訳------------------------------
        SQLstr = SQLstr & ",tb1.H304101 as tb1_H304101"  '普通
        SQLstr = SQLstr & ",tb1.H304102 as tb1_H304102"  '臨時
        SQLstr = SQLstr & ",tb1.H304103 as tb1_H304103"  '雑所得
        SQLstr = SQLstr & ",tb1.H304104 as tb1_H304104"  '一時・住民
        SQLstr = SQLstr & ",tb1.H304105 as tb1_H304105"  '一時
        SQLstr = SQLstr & ",tb1.H304106 as tb1_H304106"  '住民
        SQLstr = SQLstr & ",tb1.H304107 as tb1_H304107"  'その他
        SQLstr = SQLstr & ",tb1.H304201 as tb1_H304201"  '普通
        SQLstr = SQLstr & ",tb1.H304202 as tb1_H304202"  '臨時
        SQLstr = SQLstr & ",tb1.H304203 as tb1_H304203"  '雑所得
        SQLstr = SQLstr & ",tb1.H304204 as tb1_H304204"  '一時・住民
        SQLstr = SQLstr & ",tb1.H304205 as tb1_H304205"  '一時
        SQLstr = SQLstr & ",tb1.H304206 as tb1_H304206"  '住民
        SQLstr = SQLstr & ",tb1.H304207 as tb1_H304207"  'その他
        SQLstr = SQLstr & ",tb1.H304301 as tb1_H304301"  '普通
        SQLstr = SQLstr & ",tb1.H304302 as tb1_H304302"  '臨時
        SQLstr = SQLstr & ",tb1.H304303 as tb1_H304303"  '雑所得
        SQLstr = SQLstr & ",tb1.H304304 as tb1_H304304"  '一時・住民
        SQLstr = SQLstr & ",tb1.H304305 as tb1_H304305"  '一時
        SQLstr = SQLstr & ",tb1.H304306 as tb1_H304306"  '住民
        SQLstr = SQLstr & ",tb1.H304307 as tb1_H304307"  'その他
        '-------------------当期内訳------------------------------
        SQLstr = SQLstr & ",tb1.H304601 as tb1_H304601"  '普通
        SQLstr = SQLstr & ",tb1.H304602 as tb1_H304602"  '臨時
        SQLstr = SQLstr & ",tb1.H304603 as tb1_H304603"  '雑所得
        SQLstr = SQLstr & ",tb1.H304604 as tb1_H304604"  '一時・住民
        SQLstr = SQLstr & ",tb1.H304605 as tb1_H304605"  '一時
        SQLstr = SQLstr & ",tb1.H304606 as tb1_H304606"  '住民
        SQLstr = SQLstr & ",tb1.H304607 as tb1_H304607"  'その他
        SQLstr = SQLstr & ",tb1.H304701 as tb1_H304701"  '普通
        SQLstr = SQLstr & ",tb1.H304702 as tb1_H304702"  '臨時
        SQLstr = SQLstr & ",tb1.H304703 as tb1_H304703"  '雑所得
        SQLstr = SQLstr & ",tb1.H304704 as tb1_H304704"  '一時・住民
        SQLstr = SQLstr & ",tb1.H304705 as tb1_H304705"  '一時
        SQLstr = SQLstr & ",tb1.H304706 as tb1_H304706"  '住民
        SQLstr = SQLstr & ",tb1.H304707 as tb1_H304707"  'その他
        SQLstr = SQLstr & ",tb1.H3171 as tb1_H3171"
        SQLstr = SQLstr & ",tb1.H3173 as tb1_H3173"
        SQLstr = SQLstr & ",tb1.H3177 as tb1_H3177"
        SQLstr = SQLstr & ",tb1.H3181 as tb1_H3181"
        SQLstr = SQLstr & ",tb1.H3183 as tb1_H3183"
        SQLstr = SQLstr & ",tb1.H3187 as tb1_H3187"
        SQLstr = SQLstr & " from HENY08022 as tb1"
        ' gikbn1 is compared as a literal inside the SQL, so the branch is chosen by the query.
        ' For gikbn1 = 0 the text becomes "0 = 0" and enables the InsurerNumber branch. The
        ' subquery branch is enabled only by 1. In both modes HCD must lie in 300..887.
        SQLstr = SQLstr & "  where tb1.NENDO =  '" & FiscalYear & "'" &
            "  and  tb1.TCD =  " & PrefectureNumber.ToString &
            "  and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0) " &
            "or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1))" &
            "  and  tb1.HCD between 300 and 887 "
        Try

            ' The reader stays open for the whole loop while ExecuteSql issues each UPDATE, so the
            ' rows being read are the same rows being rewritten.
            dr = _database.ExecuteSql2(SQLstr)
            ' With no rows the loop is skipped and the function still reports success.
            If dr.HasRows Then
                ' For each row, Refer2 pulls two signed totals from HENY10113, filtered on the
                ' row's NENDO, TCD and HCD: byH0011_0014 (健保) and byH0031_0034 (厚年). Whether each
                ' is zero steers nearly every branch below.
                While dr.Read

                    '健保
                    Dim byH0011_0014 As Decimal = Refer2("HENY10113", "H0011-H0014+H0071-H0074+H0171-H0174", "NENDO = '" & dr("tb1_NENDO") & "'" &
                                                                               " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    '厚年
                    Dim byH0031_0034 As Decimal = Refer2("HENY10113", "H0031-H0034+H0051-H0054+H0091-H0094+H0111-H0114+H0161-H0164", "NENDO = '" & dr("tb1_NENDO") & "'" &
                                                                               " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")

                    ' A DBNull in any of these columns fails the Decimal conversion and ends the
                    ' whole call through the Catch.
                    Dim byH304101 As Decimal = dr("tb1_H304101")   '普通
                    Dim byH304102 As Decimal = dr("tb1_H304102")   '臨時
                    Dim byH304103 As Decimal = dr("tb1_H304103")   '雑所得
                    Dim byH304104 As Decimal = dr("tb1_H304104")   '一時・住民
                    Dim byH304105 As Decimal = dr("tb1_H304105")   '一時
                    Dim byH304106 As Decimal = dr("tb1_H304106")   '住民
                    Dim byH304107 As Decimal = dr("tb1_H304107")   'その他
                    '-------------------当期内訳------------------------------
                    Dim byH304601 As Decimal = dr("tb1_H304601")   '普通
                    Dim byH304602 As Decimal = dr("tb1_H304602")   '臨時
                    Dim byH304603 As Decimal = dr("tb1_H304603")   '雑所得
                    Dim byH304604 As Decimal = dr("tb1_H304604")   '一時・住民
                    Dim byH304605 As Decimal = dr("tb1_H304605")   '一時
                    Dim byH304606 As Decimal = dr("tb1_H304606")   '住民
                    Dim byH304607 As Decimal = dr("tb1_H304607")   'その他
                    ' byH3171 sums the seven 前期 amounts, and byH3181 adds the 健保 and 厚年 totals to
                    ' it, giving the denominator for every rate below. Example: 健保 200, 厚年 300 and
                    ' amounts summing to 500 give byH3181 = 1000.
                    Dim byH3171 As Decimal                          '普通
                    Dim byH3181 As Decimal                          '合計額
                    byH3171 = byH304101 + byH304102 + byH304103 + byH304104 + byH304105 + byH304106 + byH304107
                    byH3181 = byH0011_0014 + byH0031_0034 + byH3171

                    ' byH0284 is the base amount that every amount below is apportioned from, and
                    ' it is stored as H3183.
                    Dim byH0284 As Decimal = Refer2("HENY072", "H0284", "NENDO = '" & dr("tb1_NENDO") & "'" &
                                                                       " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    '----------------- H0284自動積算----------------------------------------------------------------
                    Dim byH300102 As Decimal = _commonHelper.Round(If(byH3181 = 0, 0, byH304101 / byH3181), 4, enmRoundType.ROUND_DOWN)           '普通
                    Dim byH300103 As Decimal = _commonHelper.Round(If(byH3181 = 0, 0, byH304102 / byH3181), 4, enmRoundType.ROUND_DOWN)           '臨時
                    Dim byH300104 As Decimal = _commonHelper.Round(If(byH3181 = 0, 0, byH304103 / byH3181), 4, enmRoundType.ROUND_DOWN)           '雑所得
                    Dim byH300105 As Decimal = _commonHelper.Round(If(byH3181 = 0, 0, byH304104 / byH3181), 4, enmRoundType.ROUND_DOWN)           '一時・住民
                    Dim byH300106 As Decimal = _commonHelper.Round(If(byH3181 = 0, 0, byH304105 / byH3181), 4, enmRoundType.ROUND_DOWN)           '一時
                    Dim byH300107 As Decimal = _commonHelper.Round(If(byH3181 = 0, 0, byH304106 / byH3181), 4, enmRoundType.ROUND_DOWN)           '住民
                    Dim byH300108 As Decimal = _commonHelper.Round(If(byH3181 = 0, 0, byH304107 / byH3181), 4, enmRoundType.ROUND_DOWN)           'その他
                    ' The residual 普通 rate absorbs the truncation. Example: two other rates of
                    ' 0.3333 give 1 - 0.6666 = 0.3334. Because the denominator also includes the
                    ' 健保 and 厚年 totals, this residual is used only when both of those are zero.
                    Dim byH300101 As Decimal = 1 - (byH300103 + byH300104 + byH300105 + byH300106 + byH300107 + byH300108)  '普通
                    ' These copies equal the truncated ratios, so for 臨時 through その他 both branches
                    ' below pick the same value; only 普通 differs.
                    Dim byH3003021 As Decimal = byH300103
                    Dim byH3003022 As Decimal = byH300104
                    Dim byH3003023 As Decimal = byH300105
                    Dim byH3003024 As Decimal = byH300106
                    Dim byH3003025 As Decimal = byH300107
                    Dim byH3003026 As Decimal = byH300108
                    ' A zero byH3181 makes every rate 0. If 健保 or 厚年 is nonzero, 普通 keeps its
                    ' truncated ratio and the remainder goes to H3032 and H3022 later. Otherwise
                    ' 普通 takes the residual, so the seven rates sum to exactly 1.
                    Dim byH304201 As Decimal = If(byH3181 = 0, 0, If(byH0011_0014 <> 0 Or byH0031_0034 <> 0, byH300102, byH300101))     '普通
                    Dim byH304202 As Decimal = If(byH3181 = 0, 0, If(byH0011_0014 <> 0 Or byH0031_0034 <> 0, byH300103, byH3003021))    '臨時
                    Dim byH304203 As Decimal = If(byH3181 = 0, 0, If(byH0011_0014 <> 0 Or byH0031_0034 <> 0, byH300104, byH3003022))    '雑所得
                    Dim byH304204 As Decimal = If(byH3181 = 0, 0, If(byH0011_0014 <> 0 Or byH0031_0034 <> 0, byH300105, byH3003023))    '一時・住民
                    Dim byH304205 As Decimal = If(byH3181 = 0, 0, If(byH0011_0014 <> 0 Or byH0031_0034 <> 0, byH300106, byH3003024))    '一時
                    Dim byH304206 As Decimal = If(byH3181 = 0, 0, If(byH0011_0014 <> 0 Or byH0031_0034 <> 0, byH300107, byH3003025))    '住民
                    Dim byH304207 As Decimal = If(byH3181 = 0, 0, If(byH0011_0014 <> 0 Or byH0031_0034 <> 0, byH300108, byH3003026))    'その他
                    '-----------------------------------------------------------------------------------------------
                    Dim byH300202 As Decimal = _commonHelper.Round(If(byH304201 = 0, byH304101, byH0284 * byH304201), 0, enmRoundType.ROUND_DOWN)
                    Dim byH300203 As Decimal = _commonHelper.Round(If(byH304202 = 0, byH304102, byH0284 * byH304202), 0, enmRoundType.ROUND_DOWN)
                    Dim byH300204 As Decimal = _commonHelper.Round(If(byH304203 = 0, byH304103, byH0284 * byH304203), 0, enmRoundType.ROUND_DOWN)
                    Dim byH300205 As Decimal = _commonHelper.Round(If(byH304204 = 0, byH304104, byH0284 * byH304204), 0, enmRoundType.ROUND_DOWN)
                    Dim byH300206 As Decimal = _commonHelper.Round(If(byH304205 = 0, byH304105, byH0284 * byH304205), 0, enmRoundType.ROUND_DOWN)
                    Dim byH300207 As Decimal = _commonHelper.Round(If(byH304206 = 0, byH304106, byH0284 * byH304206), 0, enmRoundType.ROUND_DOWN)
                    Dim byH300208 As Decimal = _commonHelper.Round(If(byH304207 = 0, byH304107, byH0284 * byH304207), 0, enmRoundType.ROUND_DOWN)
                    ' The residual 普通 amount is byH0284 minus the other six. Example: 10000 -
                    ' (3333 + 3333) = 3334, so the seven amounts add back to byH0284.
                    Dim byH300201 As Decimal = byH0284 - (byH300203 + byH300204 + byH300205 + byH300206 + byH300207 + byH300208)
                    ' These copies mirror the rate copies above, so again only 普通 depends on the
                    ' branch.
                    Dim byH3003031 As Decimal = byH300203
                    Dim byH3003032 As Decimal = byH300204
                    Dim byH3003033 As Decimal = byH300205
                    Dim byH3003034 As Decimal = byH300206
                    Dim byH3003035 As Decimal = byH300207
                    Dim byH3003036 As Decimal = byH300208
                    ' The amount chosen follows the same test as the rates. With 健保 or 厚年 nonzero,
                    ' 普通 keeps its rounded amount and the remainder goes to byH3033 and byH3023.
                    Dim byH304301 As Decimal = If(byH0011_0014 <> 0 Or byH0031_0034 <> 0, byH300202, byH300201)     '普通
                    Dim byH304302 As Decimal = If(byH0011_0014 <> 0 Or byH0031_0034 <> 0, byH300203, byH3003031)    '臨時
                    Dim byH304303 As Decimal = If(byH0011_0014 <> 0 Or byH0031_0034 <> 0, byH300204, byH3003032)    '雑所得
                    Dim byH304304 As Decimal = If(byH0011_0014 <> 0 Or byH0031_0034 <> 0, byH300205, byH3003033)    '一時・住民
                    Dim byH304305 As Decimal = If(byH0011_0014 <> 0 Or byH0031_0034 <> 0, byH300206, byH3003034)    '一時
                    Dim byH304306 As Decimal = If(byH0011_0014 <> 0 Or byH0031_0034 <> 0, byH300207, byH3003035)    '住民
                    Dim byH304307 As Decimal = If(byH0011_0014 <> 0 Or byH0031_0034 <> 0, byH300208, byH3003036)    'その他
                    '-----------------------------------------------------------------------------------------------
                    Dim byH304701 As Decimal = _commonHelper.Round(byH304301 * byH304601, 0, enmRoundType.ROUND_DOWN)    '普通
                    Dim byH304702 As Decimal = _commonHelper.Round(byH304302 * byH304602, 0, enmRoundType.ROUND_DOWN)    '臨時
                    Dim byH304703 As Decimal = _commonHelper.Round(byH304303 * byH304603, 0, enmRoundType.ROUND_DOWN)    '雑所得
                    Dim byH304704 As Decimal = _commonHelper.Round(byH304304 * byH304604, 0, enmRoundType.ROUND_DOWN)    '一時・住民
                    Dim byH304705 As Decimal = _commonHelper.Round(byH304305 * byH304605, 0, enmRoundType.ROUND_DOWN)    '一時
                    Dim byH304706 As Decimal = _commonHelper.Round(byH304306 * byH304606, 0, enmRoundType.ROUND_DOWN)    '住民
                    Dim byH304707 As Decimal = _commonHelper.Round(byH304307 * byH304607, 0, enmRoundType.ROUND_DOWN)    'その他
                    ' byH3173 totals the apportioned 前期 amounts, and byH3177 totals the 当期
                    ' products.
                    Dim byH3173 As Decimal = byH304301 + byH304302 + byH304303 + byH304304 + byH304305 + byH304306 + byH304307
                    Dim byH3177 As Decimal = byH304701 + byH304702 + byH304703 + byH304704 + byH304705 + byH304706 + byH304707
                    '--------------------------
                    Dim byH3032 As Decimal = _commonHelper.Round(If(byH0011_0014 <> 0, If(byH3181 <> 0, byH0031_0034 / byH3181, 0), If(byH0031_0034 = 0, 0, 1 - (byH304201 + byH304202 + byH304203 + byH304204 + byH304205 + byH304206 + byH304207))), 4, enmRoundType.ROUND_DOWN)
                    ' The 厚年 amount, with 健保 nonzero, is byH0284 × byH3032 rounded down (e.g.
                    ' 10000 × 0.3 = 3000), or the raw 厚年 total when that rate is 0. With 健保 zero
                    ' it is the residual byH0284 - byH3173, or 0 when 厚年 is also zero.
                    Dim byH3033 As Decimal = _commonHelper.Round(If(byH0011_0014 <> 0, If(byH3032 = 0, byH0031_0034, byH0284 * byH3032), If(byH0031_0034 = 0, 0, byH0284 - byH3173)), 0, enmRoundType.ROUND_DOWN)
                    ' The 健保 amount takes the final residual, so 健保, 厚年 and the seven amounts add
                    ' to byH0284. Example: 10000 - 3000 - 2500 = 4500. It is 0 when 健保 is zero.
                    Dim byH3023 As Decimal = If(byH0011_0014 = 0, 0, byH0284 - byH3033 - byH3173)

                    '-----------------------------------------------------------------------------------------------
                    SQLupd = "UPDATE HENY08022 SET "
                    SQLupd += " NENDO =  '" & dr("tb1_NENDO") & "'"
                    SQLupd += ",TCD =  " & dr("tb1_TCD")
                    SQLupd += ",HCD =  " & dr("tb1_HCD")
                    SQLupd += ",DIV =  " & dr("tb1_DIV")
                    SQLupd += ",CHKKEY =  '" & dr("tb1_CHKKEY").ToString.Replace("'", "''") & "'"
                    ' H3021 and H3031 store the raw 健保 and 厚年 totals from HENY10113, not the
                    ' apportioned amounts.
                    SQLupd += ",H3021 =  " & byH0011_0014         '-----------------------------------------------
                    ' The 健保 rate is the residual 1 - byH3032 - the seven rates, so all shares sum
                    ' to 1. Example: 1 - 0.3 - 0.25 = 0.45. It is 0 when 健保 is zero.
                    SQLupd += ",H3022 =  " & (If(byH0011_0014 = 0, 0, 1 - byH3032 - (byH304201 + byH304202 + byH304203 + byH304204 + byH304205 + byH304206 + byH304207)))
                    SQLupd += ",H3023 =  " & byH3023
                    SQLupd += ",H3031 =  " & byH0031_0034         '-----------------------------------------------
                    SQLupd += ",H3032 =  " & byH3032
                    SQLupd += ",H3033 =  " & byH3033
                    SQLupd += ",H304101 =  " & byH304101
                    SQLupd += ",H304102 =  " & byH304102
                    SQLupd += ",H304103 =  " & byH304103
                    SQLupd += ",H304104 =  " & byH304104
                    SQLupd += ",H304105 =  " & byH304105
                    SQLupd += ",H304106 =  " & byH304106
                    SQLupd += ",H304107 =  " & byH304107
                    SQLupd += ",H304201 =  " & byH304201
                    SQLupd += ",H304202 =  " & byH304202
                    SQLupd += ",H304203 =  " & byH304203
                    SQLupd += ",H304204 =  " & byH304204
                    SQLupd += ",H304205 =  " & byH304205
                    SQLupd += ",H304206 =  " & byH304206
                    SQLupd += ",H304207 =  " & byH304207
                    SQLupd += ",H304301 =  " & byH304301
                    SQLupd += ",H304302 =  " & byH304302
                    SQLupd += ",H304303 =  " & byH304303
                    SQLupd += ",H304304 =  " & byH304304
                    SQLupd += ",H304305 =  " & byH304305
                    SQLupd += ",H304306 =  " & byH304306
                    SQLupd += ",H304307 =  " & byH304307
                    SQLupd += ",H304601 =  " & byH304601
                    SQLupd += ",H304602 =  " & byH304602
                    SQLupd += ",H304603 =  " & byH304603
                    SQLupd += ",H304604 =  " & byH304604
                    SQLupd += ",H304605 =  " & byH304605
                    SQLupd += ",H304606 =  " & byH304606
                    SQLupd += ",H304607 =  " & byH304607
                    SQLupd += ",H304701 =  " & byH304701
                    SQLupd += ",H304702 =  " & byH304702
                    SQLupd += ",H304703 =  " & byH304703
                    SQLupd += ",H304704 =  " & byH304704
                    SQLupd += ",H304705 =  " & byH304705
                    SQLupd += ",H304706 =  " & byH304706
                    SQLupd += ",H304707 =  " & byH304707
                    SQLupd += ",H3171 =  " & byH3171
                    SQLupd += ",H3173 =  " & byH3173
                    SQLupd += ",H3177 =  " & byH3177
                    SQLupd += ",H3181 =  " & byH3181
                    ' H3187 adds the 健保 and 厚年 amounts to byH3177, the 当期 products, rather than to
                    ' the 前期 total byH3173.
                    SQLupd += ",H3183 =  " & byH0284
                    SQLupd += ",H3187 =  " & (byH3023 + byH3033 + byH3177)
                    '-----------------------------------------------------------------------------------------------

                    SQLupd += " where PKSEQ = " & dr("tb1_PKSEQ") & ";"

                    ' Each row is updated as soon as it is computed, matched only by its PKSEQ.
                    _database.ExecuteSql(SQLupd)

                End While
            End If
            ' Reached only after every row has been processed without an exception.
            H0702更33 = True

        Catch ex As Exception
            ' The original exception is kept as the inner exception, so its stack and type survive
            ' the rethrow.
            Throw New Exception("H0702更33 " & ex.Message, ex)
        Finally
            ' The reader is disposed on every path, whether the loop finished or threw.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try

    End Function
End Class
