' Recomputes the derived levy totals in JISY093 for one fiscal year and prefecture, covering
' either one insurer or every insurer flagged in 保険者マスタ, and writes them back row by row. The
' method reads each matching row and combines its stored amounts with figures looked up from
' JISY08F42C and a rate from 基礎率. It builds subtotals in four sections plus a grand total, then
' issues one UPDATE per row keyed by PKSEQ. FiscalYear, PrefectureNumber, InsurerNumber, _database
' and _common are class members shared with the rest of ClsKousinJ and must be set before the
' call. Option Strict Off is relied on for the implicit conversions from reader values and
' formatted text to Decimal.
Option Strict Off
Option Explicit On

Partial Public Class ClsKousinJ

    ''' <summary>
    ''' gikbn1 sets the scope. With 0, only the row whose HCD equals InsurerNumber is processed;
    ''' with 1, every insurer whose 保険者マスタ SEL is 1 is processed. Any other value matches no row, so
    ''' nothing is updated and True is still returned. On failure an exception propagates, so a
    ''' caller never receives False from a failed run.
    ''' </summary>
    Public Function J07043更(ByVal gikbn1 As Integer) As Boolean
        ' Declared outside Try so the Finally block can dispose the reader whether the loop
        ' finishes or throws.
        Dim dr As Odbc.OdbcDataReader = Nothing
        J07043更 = False

        Dim sql As String
        ' Every column is aliased with a tb1_ prefix, and the loop reads values by those alias
        ' names, so renaming a column here means renaming its dr(...) lookup too.
        sql = "select "
        sql = sql & " tb1.PKSEQ as tb1_PKSEQ"
        sql = sql & ",tb1.NENDO as tb1_NENDO"
        sql = sql & ",tb1.TUKI as tb1_TUKI"
        sql = sql & ",tb1.TCD as tb1_TCD"
        sql = sql & ",tb1.HCD as tb1_HCD"
        sql = sql & ",tb1.DIV as tb1_DIV"
        sql = sql & ",tb1.CHKKEY as tb1_CHKKEY"
        sql = sql & ",tb1.J0001 as tb1_J0001"
        sql = sql & ",tb1.J0011 as tb1_J0011"
        sql = sql & ",tb1.J0012 as tb1_J0012"
        sql = sql & ",tb1.J0013 as tb1_J0013"
        sql = sql & ",tb1.J0015 as tb1_J0015"
        sql = sql & ",tb1.J0016 as tb1_J0016"
        sql = sql & ",tb1.J0017 as tb1_J0017"
        sql = sql & ",tb1.J0018 as tb1_J0018"
        sql = sql & ",tb1.J0019 as tb1_J0019"
        sql = sql & ",tb1.J0021 as tb1_J0021"
        sql = sql & ",tb1.J0022 as tb1_J0022"
        sql = sql & ",tb1.J0023 as tb1_J0023"
        sql = sql & ",tb1.J0025 as tb1_J0025"
        sql = sql & ",tb1.J0026 as tb1_J0026"
        sql = sql & ",tb1.J0027 as tb1_J0027"
        sql = sql & ",tb1.J0028 as tb1_J0028"
        sql = sql & ",tb1.J0029 as tb1_J0029"
        sql = sql & ",tb1.J0031 as tb1_J0031"
        sql = sql & ",tb1.J0032 as tb1_J0032"
        sql = sql & ",tb1.J0033 as tb1_J0033"
        sql = sql & ",tb1.J0035 as tb1_J0035"
        sql = sql & ",tb1.J0036 as tb1_J0036"
        sql = sql & ",tb1.J0037 as tb1_J0037"
        sql = sql & ",tb1.J0038 as tb1_J0038"
        sql = sql & ",tb1.J0039 as tb1_J0039"
        sql = sql & ",tb1.J0041 as tb1_J0041"
        sql = sql & ",tb1.J0042 as tb1_J0042"
        sql = sql & ",tb1.J0043 as tb1_J0043"
        sql = sql & ",tb1.J0045 as tb1_J0045"
        sql = sql & ",tb1.J0046 as tb1_J0046"
        sql = sql & ",tb1.J0047 as tb1_J0047"
        sql = sql & ",tb1.J0048 as tb1_J0048"
        sql = sql & ",tb1.J0049 as tb1_J0049"
        sql = sql & ",tb1.J0051 as tb1_J0051"
        sql = sql & ",tb1.J0052 as tb1_J0052"
        sql = sql & ",tb1.J0053 as tb1_J0053"
        sql = sql & ",tb1.J0055 as tb1_J0055"
        sql = sql & ",tb1.J0056 as tb1_J0056"
        sql = sql & ",tb1.J0057 as tb1_J0057"
        sql = sql & ",tb1.J0058 as tb1_J0058"
        sql = sql & ",tb1.J0059 as tb1_J0059"
        sql = sql & ",tb1.J0061 as tb1_J0061"
        sql = sql & ",tb1.J0062 as tb1_J0062"
        sql = sql & ",tb1.J0071 as tb1_J0071"
        sql = sql & ",tb1.J0072 as tb1_J0072"
        sql = sql & ",tb1.J0073 as tb1_J0073"
        sql = sql & ",tb1.J0075 as tb1_J0075"
        sql = sql & ",tb1.J0076 as tb1_J0076"
        sql = sql & ",tb1.J0078 as tb1_J0078"
        sql = sql & ",tb1.J0079 as tb1_J0079"
        sql = sql & ",tb1.J0081 as tb1_J0081"
        sql = sql & ",tb1.J0082 as tb1_J0082"
        sql = sql & ",tb1.J0083 as tb1_J0083"
        sql = sql & ",tb1.J0085 as tb1_J0085"
        sql = sql & ",tb1.J0086 as tb1_J0086"
        sql = sql & ",tb1.J0088 as tb1_J0088"
        sql = sql & ",tb1.J0089 as tb1_J0089"
        sql = sql & ",tb1.J0091 as tb1_J0091"
        sql = sql & ",tb1.J0092 as tb1_J0092"
        sql = sql & ",tb1.J0093 as tb1_J0093"
        sql = sql & ",tb1.J0095 as tb1_J0095"
        sql = sql & ",tb1.J0096 as tb1_J0096"
        sql = sql & ",tb1.J0098 as tb1_J0098"
        sql = sql & ",tb1.J0099 as tb1_J0099"
        sql = sql & ",tb1.J0101 as tb1_J0101"
        sql = sql & ",tb1.J0102 as tb1_J0102"
        sql = sql & ",tb1.J0103 as tb1_J0103"
        sql = sql & ",tb1.J0105 as tb1_J0105"
        sql = sql & ",tb1.J0106 as tb1_J0106"
        sql = sql & ",tb1.J0108 as tb1_J0108"
        sql = sql & ",tb1.J0109 as tb1_J0109"
        sql = sql & ",tb1.J0111 as tb1_J0111"
        sql = sql & ",tb1.J0112 as tb1_J0112"
        sql = sql & ",tb1.J0113 as tb1_J0113"
        sql = sql & ",tb1.J0115 as tb1_J0115"
        sql = sql & ",tb1.J0116 as tb1_J0116"
        sql = sql & ",tb1.J0118 as tb1_J0118"
        sql = sql & ",tb1.J0119 as tb1_J0119"
        sql = sql & ",tb1.J0121 as tb1_J0121"
        sql = sql & ",tb1.J0122 as tb1_J0122"
        sql = sql & ",tb1.J0131 as tb1_J0131"
        sql = sql & ",tb1.J0132 as tb1_J0132"
        sql = sql & ",tb1.J0133 as tb1_J0133"
        sql = sql & ",tb1.J0135 as tb1_J0135"
        sql = sql & ",tb1.J0136 as tb1_J0136"
        sql = sql & ",tb1.J0137 as tb1_J0137"
        sql = sql & ",tb1.J0138 as tb1_J0138"
        sql = sql & ",tb1.J0139 as tb1_J0139"
        sql = sql & ",tb1.J0141 as tb1_J0141"
        sql = sql & ",tb1.J0142 as tb1_J0142"
        sql = sql & ",tb1.J0143 as tb1_J0143"
        sql = sql & ",tb1.J0145 as tb1_J0145"
        sql = sql & ",tb1.J0146 as tb1_J0146"
        sql = sql & ",tb1.J0147 as tb1_J0147"
        sql = sql & ",tb1.J0148 as tb1_J0148"
        sql = sql & ",tb1.J0149 as tb1_J0149"
        sql = sql & ",tb1.J0151 as tb1_J0151"
        sql = sql & ",tb1.J0152 as tb1_J0152"
        sql = sql & ",tb1.J0161 as tb1_J0161"
        sql = sql & ",tb1.J0162 as tb1_J0162"
        sql = sql & ",tb1.J0163 as tb1_J0163"
        sql = sql & ",tb1.J0165 as tb1_J0165"
        sql = sql & ",tb1.J0166 as tb1_J0166"
        sql = sql & ",tb1.J0167 as tb1_J0167"
        sql = sql & ",tb1.J0168 as tb1_J0168"
        sql = sql & ",tb1.J0169 as tb1_J0169"
        sql = sql & ",tb1.J0171 as tb1_J0171"
        sql = sql & ",tb1.J0172 as tb1_J0172"
        sql = sql & ",tb1.J0173 as tb1_J0173"
        sql = sql & ",tb1.J0175 as tb1_J0175"
        sql = sql & ",tb1.J0176 as tb1_J0176"
        sql = sql & ",tb1.J0177 as tb1_J0177"
        sql = sql & ",tb1.J0178 as tb1_J0178"
        sql = sql & ",tb1.J0179 as tb1_J0179"
        sql = sql & ",tb1.J0181 as tb1_J0181"
        sql = sql & ",tb1.J0182 as tb1_J0182"
        sql = sql & ",tb1.J0191 as tb1_J0191"
        sql = sql & ",tb1.J0192 as tb1_J0192"
        sql = sql & ",tb1.J0193 as tb1_J0193"
        sql = sql & " from JISY093 as tb1"

        ' gikbn1 is embedded as a literal, so the SQL contains either '0 = 0' or '1 = 1' and
        ' switches between the single-insurer branch and the 保険者マスタ branch. Example: gikbn1 = 1
        ' makes the first branch '... and 1 = 0', which is always false, so only insurers whose
        ' master row has SEL = 1 are kept. An insurer with no master row gives a NULL comparison
        ' and is excluded. The HCD range applies to both branches and is compared as the numbers 1
        ' through 299.
        sql = sql _
            & "  where tb1.NENDO =  '" & FiscalYear & "' " _
            & " and " _
            & " tb1.TCD =  " & PrefectureNumber.ToString & " " _
            & " and " _
            & " ((tb1.HCD =  " & InsurerNumber.ToString & " " & " and " _
            & "  " & gikbn1.ToString & " = 0) or " _
            & "( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD) " _
            & " = 1 " & " and " _
            & "  " & gikbn1.ToString & "= 1)) " _
            & " and " _
            & " tb1.HCD between 001 and 299 "

        Try
            ' ExecuteSql2 returns an open reader over the selection; each row is recalculated and
            ' written back before the next Read.
            dr = _database.ExecuteSql2(sql)

            ' When nothing matches, the loop is skipped and the method still reports success.
            If dr.HasRows = True Then
                '保健者ループ START
                While (dr.Read())

                    ' The year is converted implicitly to Date and used only as the 年度 key for the
                    ' rate lookup below; the JISY08F42C lookups use the raw NENDO value from the
                    ' reader instead.
                    Dim w年度 As Date = dr("tb1_NENDO")

                    ' 賦課兼掛率
                    Dim w他1_Ａ As Decimal = dr("tb1_J0011")                 '他保険料総額
                    Dim w他1_Ｂ As Decimal = dr("tb1_J0012")                 '他保険料納付額
                    Dim w他1_Ｃ As Decimal = dr("tb1_J0015")                 '他保険者協力安定交付金
                    Dim w他1_Ｄ As Decimal = dr("tb1_J0016")                 '他特定健診分
                    Dim w他1_Ｅ As Decimal = dr("tb1_J0017")                 '他後期分
                    ' Figures not stored in JISY093 are fetched through Refer2 from the JISY08F42C
                    ' row with the same NENDO, TCD and HCD as the current row. Every such call
                    ' here and in the UPDATE builds the same condition, so a change to the key
                    ' must be made in each call.
                    Dim w他1_Ｆ As Decimal = Refer2("JISY08F42C", "J1508",
                                         "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")          '他准用保険者分
                    Dim w全体1_Ａ As Decimal = Refer2("JISY08F42C", "J1509",
                                         "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    ' Reader values convert to Decimal implicitly. A NULL in any of these columns
                    ' fails the conversion and aborts the run through the Catch block.
                    Dim w全体1_Ｂ As Decimal = dr("tb1_J0031")
                    Dim w全体1_Ｃ As Decimal = dr("tb1_J0032")
                    Dim w全体1_Ｄ As Decimal = dr("tb1_J0035")
                    Dim w全体1_Ｅ As Decimal = dr("tb1_J0036")
                    Dim w全体1_Ｆ As Decimal = dr("tb1_J0037")
                    Dim w全体1_Ｇ As Decimal = Refer2("JISY08F42C", "J2508",
                                         "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim w全体1_Ｈ As Decimal = Refer2("JISY08F42C", "J2509",
                                         "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    ' 他2 reads two column groups: J0051 to J0057 feed ws3, and J0071 to J0076 feed
                    ' ws5.
                    Dim w他2_Ａ As Decimal = dr("tb1_J0051")
                    Dim w他2_Ｂ As Decimal = dr("tb1_J0052")
                    Dim w他2_Ｃ As Decimal = dr("tb1_J0055")
                    Dim w他2_Ｄ As Decimal = dr("tb1_J0056")
                    Dim w他2_Ｅ As Decimal = dr("tb1_J0057")
                    Dim w他2_Ｆ As Decimal = dr("tb1_J0071")
                    Dim w他2_Ｇ As Decimal = dr("tb1_J0072")
                    Dim w他2_Ｈ As Decimal = dr("tb1_J0075")
                    Dim w他2_Ｉ As Decimal = dr("tb1_J0076")
                    Dim w全体2_Ａ As Decimal = Refer2("JISY08F42C", "J3508",
                                         "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim w全体2_Ｂ As Decimal = Refer2("JISY08F42C", "J3509",
                                         "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim w全体2_Ｃ As Decimal = dr("tb1_J0091")
                    Dim w全体2_Ｄ As Decimal = dr("tb1_J0092")
                    Dim w全体2_Ｅ As Decimal = dr("tb1_J0095")
                    Dim w全体2_Ｆ As Decimal = dr("tb1_J0096")
                    Dim w退雇_Ⅰ_Ａ As Decimal = Refer2("JISY08F42C", "J4508",
                                         "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim w退雇_Ⅱ_Ａ As Decimal = Refer2("JISY08F42C", "J4509",
                                         "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim w他3_Ａ As Decimal = dr("tb1_J0111")
                    Dim w他3_Ｂ As Decimal = dr("tb1_J0112")
                    Dim w他3_Ｃ As Decimal = dr("tb1_J0115")
                    Dim w他3_Ｄ As Decimal = dr("tb1_J0116")
                    ' 全体3 reads two parallel column groups: J0131 to J0136 become ws9, and J0141
                    ' to J0147 become ws10.
                    Dim w全体3_Ａ As Decimal = dr("tb1_J0131")
                    Dim w全体3_Ｂ As Decimal = dr("tb1_J0132")
                    Dim w全体3_Ｃ As Decimal = dr("tb1_J0135")
                    Dim w全体3_Ｄ As Decimal = dr("tb1_J0136")
                    Dim w全体3_Ｅ As Decimal = dr("tb1_J0141")
                    Dim w全体3_Ｆ As Decimal = dr("tb1_J0142")
                    Dim w全体3_Ｇ As Decimal = dr("tb1_J0145")
                    Dim w全体3_Ｈ As Decimal = dr("tb1_J0146")
                    Dim w全体3_Ｉ As Decimal = dr("tb1_J0147")
                    Dim w他4_Ａ As Decimal = dr("tb1_J0161")
                    Dim w他4_Ｂ As Decimal = dr("tb1_J0162")
                    Dim w他4_Ｃ As Decimal = dr("tb1_J0165")
                    Dim w他4_Ｄ As Decimal = dr("tb1_J0166")
                    Dim w全体4_Ａ As Decimal = dr("tb1_J0171")
                    Dim w全体4_Ｂ As Decimal = dr("tb1_J0172")
                    Dim w全体4_Ｃ As Decimal = dr("tb1_J0175")
                    Dim w全体4_Ｄ As Decimal = dr("tb1_J0176")
                    Dim w全体4_Ｅ As Decimal = dr("tb1_J0177")
                    ' The rate is fetched per row from 基礎率 with 区分コード 09 for the row's year. It is
                    ' written to J0001 and scales ws9_Ｄ and ws12_Ｂ. The Date is concatenated into
                    ' the condition, so its text form follows the current culture's date format.
                    Dim w率 As Decimal = Refer2("基礎率", "率",
                                         "年度 = '" & w年度 & "' And 区分コード = 09", "")         '率

                    ' 賦課計
                    Dim ws1_Ａ As Decimal
                    ' Each section pairs an upper total (suffix Ａ, usually an amount minus its
                    ' deduction column) with a lower total (suffix Ｂ). The UPDATE recomputes the
                    ' same expressions, so the written columns equal these variables; for example,
                    ' J0018 = ws1_Ａ and J0019 = ws1_Ｂ.
                    ws1_Ａ = w他1_Ａ - w他1_Ｃ                               '他(Ａ)計(上段)
                    Dim ws1_Ｂ As Decimal
                    ws1_Ｂ = w他1_Ｂ + w他1_Ｅ                               '他(Ａ)計(下段)
                    Dim ws2_Ａ As Decimal
                    ws2_Ａ = w全体1_Ｂ - w全体1_Ｄ                           '全体(Ａ)計(上段)
                    Dim ws2_Ｂ As Decimal
                    ' Takes 8/10 of the upper total, rounded with ROUND_DOWN to whole units, then
                    ' adds J0037. The rounded value is formatted with digit grouping, and that
                    ' text is converted back to a number for the addition, which Option Strict Off
                    ' allows. Example: ws2_Ａ = 12,347 gives 98,776 / 10 = 9,877.6, kept as 9,877;
                    ' with J0037 = 100 the result is 9,977.
                    ws2_Ｂ = String.Format("{0:###,###,###,##0}", _common.Round((ws2_Ａ * 8) / 10, 0, enmRoundType.ROUND_DOWN)) + w全体1_Ｆ             '全体(Ａ)計(下段)
                    Dim ws3_Ａ As Decimal
                    ws3_Ａ = w他2_Ａ - w他2_Ｃ                               '他(Ｂ)計(上段)
                    Dim ws3_Ｂ As Decimal
                    ' Same 8/10 rounding as ws2_Ｂ, applied to the 他(Ｂ) upper total and increased
                    ' by J0057; the result is written to J0059.
                    ws3_Ｂ = String.Format("{0:###,###,###,##0}", _common.Round((ws3_Ａ * 8) / 10, 0, enmRoundType.ROUND_DOWN)) + w他2_Ｅ               '他(Ｂ)計(下段)
                    Dim ws4_Ａ As Decimal
                    ' Section 1 totals combine the 他 and 全体 subtotals with the four JISY08F42C
                    ' figures. ws4 feeds both J0061/J0062 and the grand total ws15.
                    ws4_Ａ = ws1_Ａ + w他1_Ｆ + ws2_Ａ + w全体1_Ｇ + ws3_Ａ  '賦課計 上段
                    Dim ws4_Ｂ As Decimal
                    ws4_Ｂ = ws1_Ｂ + w全体1_Ａ + ws2_Ｂ + w全体1_Ｈ + ws3_Ｂ  '賦課計 下段
                    Dim ws5_Ａ As Decimal
                    ' Section 2 has no rounding step: each lower total is a stored column itself
                    ' (J0072, J0092, J0112), not a computed share.
                    ws5_Ａ = w他2_Ｆ - w他2_Ｈ
                    Dim ws5_Ｂ As Decimal
                    ws5_Ｂ = w他2_Ｇ
                    Dim ws6_Ａ As Decimal
                    ws6_Ａ = w全体2_Ｃ - w全体2_Ｅ
                    Dim ws6_Ｂ As Decimal
                    ws6_Ｂ = w全体2_Ｄ
                    Dim ws7_Ａ As Decimal
                    ws7_Ａ = w他3_Ａ - w他3_Ｃ
                    Dim ws7_Ｂ As Decimal
                    ws7_Ｂ = w他3_Ｂ
                    Dim ws8_Ａ As Decimal
                    ' ws8 adds the 退雇 figures from JISY08F42C (J4508/J4509) to the section 2
                    ' subtotals and is written to J0121/J0122.
                    ws8_Ａ = ws5_Ａ + w全体2_Ａ + ws6_Ａ + w退雇_Ⅰ_Ａ + ws7_Ａ '上段
                    Dim ws8_Ｂ As Decimal
                    ws8_Ｂ = ws5_Ｂ + w全体2_Ｂ + ws6_Ｂ + w退雇_Ⅱ_Ａ + ws7_Ｂ '下段
                    Dim ws9_Ａ As Decimal
                    ' Section 3's lower total is built from two separately rounded shares of the
                    ' same base: 8/10 of ws9_Ａ, and ws9_Ａ times the rate. Each share is rounded
                    ' down to whole units before they are summed. Example: ws9_Ａ = 1,005 and w率 =
                    ' 0.15 give 804 and 150.75 → 150, so ws9_Ｂ = 954.
                    ws9_Ａ = w全体3_Ａ - w全体3_Ｃ
                    Dim ws9_Ｃ As Decimal
                    ws9_Ｃ = String.Format("{0:###,###,###,##0}", _common.Round((ws9_Ａ * 8) / 10, 0, enmRoundType.ROUND_DOWN))
                    Dim ws9_Ｄ As Decimal
                    ws9_Ｄ = String.Format("{0:###,###,###,##0}", _common.Round(ws9_Ａ * w率, 0, enmRoundType.ROUND_DOWN))
                    Dim ws9_Ｂ As Decimal
                    ws9_Ｂ = ws9_Ｃ + ws9_Ｄ
                    Dim ws10_Ａ As Decimal
                    ws10_Ａ = w全体3_Ｅ - w全体3_Ｇ
                    Dim ws10_Ｂ As Decimal
                    ws10_Ｂ = w全体3_Ｆ + w全体3_Ｉ
                    Dim ws11_Ａ As Decimal
                    ' ws11 merges the two parts of section 3 and is written to J0151/J0152.
                    ws11_Ａ = ws9_Ａ + ws10_Ａ
                    Dim ws11_Ｂ As Decimal
                    ws11_Ｂ = ws9_Ｂ + ws10_Ｂ
                    Dim ws12_Ａ As Decimal
                    ws12_Ａ = w他4_Ａ - w他4_Ｃ
                    Dim ws12_Ｂ As Decimal
                    ' Section 4 multiplies by 8/10 plus the rate in one step and rounds down once.
                    ' Section 3 instead rounds its two shares separately, so the two methods can
                    ' differ by one unit for the same inputs. 0.8 is a Double literal, so the
                    ' factor is computed as Double. Example: ws12_Ａ = 1,000 with w率 = 0.15 gives
                    ' 1,000 × 0.95 = 950.
                    ws12_Ｂ = String.Format("{0:###,###,###,##0}", _common.Round(ws12_Ａ * (0.8 + w率), 0, enmRoundType.ROUND_DOWN))
                    Dim ws13_Ａ As Decimal
                    ws13_Ａ = w全体4_Ａ - w全体4_Ｃ
                    Dim ws13_Ｂ As Decimal
                    ws13_Ｂ = w全体4_Ｂ + w全体4_Ｅ
                    Dim ws14_Ａ As Decimal
                    ws14_Ａ = ws12_Ａ + ws13_Ａ
                    Dim ws14_Ｂ As Decimal
                    ws14_Ｂ = ws12_Ｂ + ws13_Ｂ
                    Dim ws15_Ａ As Decimal
                    ' Grand totals across the four sections. ws15_Ａ is the divisor for J0193.
                    ws15_Ａ = ws4_Ａ + ws8_Ａ + ws11_Ａ + ws14_Ａ
                    Dim ws15_Ｂ As Decimal
                    ws15_Ｂ = ws4_Ｂ + ws8_Ｂ + ws11_Ｂ + ws14_Ｂ

                    'レコード更新
                    Dim sqlUpdate As String
                    ' Values are concatenated into the statement as text. Each Decimal is rendered
                    ' in its default string form, so the grouping added by String.Format above
                    ' does not reach the SQL.
                    sqlUpdate = "UPDATE JISY093 SET "
                    ' Records the rate that was applied to this row's ws9_Ｄ and ws12_Ｂ.
                    sqlUpdate = sqlUpdate & " J0001 =  " & w率 ' 賦課率
                    ' Columns built as the first amount minus the next three (J0013, J0033, J0053,
                    ' J0073 and the like) differ from the 小計 columns such as J0018, which subtract
                    ' only the deduction. Example: 他1 amounts Ａ 1,000, Ｂ 300, Ｃ 100, Ｄ 50 give
                    ' J0013 = 550 and J0018 = 900.
                    sqlUpdate = sqlUpdate & ",J0013 =  " & w他1_Ａ - w他1_Ｂ - w他1_Ｃ - w他1_Ｄ ' 他保険(Ａ)納付額（計）
                    sqlUpdate = sqlUpdate & ",J0018 =  " & w他1_Ａ - w他1_Ｃ ' 他保険(Ａ)他保険者協力
                    sqlUpdate = sqlUpdate & ",J0019 =  " & w他1_Ｂ + w他1_Ｅ ' 他保険(Ａ)一般保健者努力支援
                    ' The 全体 breakdown columns are copied straight from the JISY08F42C row for the
                    ' current key, with no further calculation.
                    sqlUpdate = sqlUpdate & ",J0021 =  " & Refer2("JISY08F42C", "J1501",
                                         "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "") ' 全体(Ａ)賦課額（一般）
                    sqlUpdate = sqlUpdate & ",J0022 =  " & Refer2("JISY08F42C", "J1502",
                                         "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "") ' 全体(Ａ)前期分
                    sqlUpdate = sqlUpdate & ",J0023 =  " & Refer2("JISY08F42C", "J1503",
                                         "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "") ' 全体(Ａ)後期分
                    sqlUpdate = sqlUpdate & ",J0025 =  " & Refer2("JISY08F42C", "J1504",
                                         "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "") ' 全体後期分(1号×2号配分)
                    sqlUpdate = sqlUpdate & ",J0026 =  " & Refer2("JISY08F42C", "J1505",
                                         "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "") ' 全体分後期(2号×3号配分)
                    sqlUpdate = sqlUpdate & ",J0027 =  " & Refer2("JISY08F42C", "J1506",
                                         "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "") ' 全体調整額
                    sqlUpdate = sqlUpdate & ",J0028 =  " & w他1_Ｆ ' 他准用保険分
                    sqlUpdate = sqlUpdate & ",J0029 =  " & w全体1_Ａ
                    sqlUpdate = sqlUpdate & ",J0033 =  " & w全体1_Ｂ - w全体1_Ｃ - w全体1_Ｄ - w全体1_Ｅ
                    sqlUpdate = sqlUpdate & ",J0038 =  " & w全体1_Ｂ - w全体1_Ｄ
                    ' J0039 receives the rounded 8/10 result held in ws2_Ｂ; J0059, J0139 and J0169
                    ' carry the other rounded results.
                    sqlUpdate = sqlUpdate & ",J0039 =  " & ws2_Ｂ
                    sqlUpdate = sqlUpdate & ",J0041 =  " & Refer2("JISY08F42C", "J2501",
                                         "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "") ' 全体加入者割額
                    sqlUpdate = sqlUpdate & ",J0042 =  " & Refer2("JISY08F42C", "J2502",
                                         "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "") ' 全体総所得金額等按分所
                    sqlUpdate = sqlUpdate & ",J0043 =  " & Refer2("JISY08F42C", "J2503",
                                         "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "") ' 全体資産額按分
                    sqlUpdate = sqlUpdate & ",J0045 =  " & Refer2("JISY08F42C", "J2504",
                                         "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "") ' 全体(Ｂ)賦課額
                    sqlUpdate = sqlUpdate & ",J0046 =  " & Refer2("JISY08F42C", "J2505",
                                         "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "") ' 全体合計所得金額等按分所
                    sqlUpdate = sqlUpdate & ",J0047 =  " & Refer2("JISY08F42C", "J2506",
                                         "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "") ' 全体所得金額総額（按分所得総額）
                    sqlUpdate = sqlUpdate & ",J0048 =  " & w全体1_Ｇ
                    sqlUpdate = sqlUpdate & ",J0049 =  " & w全体1_Ｈ
                    sqlUpdate = sqlUpdate & ",J0053 =  " & w他2_Ａ - w他2_Ｂ - w他2_Ｃ - w他2_Ｄ ' 他介護保険(Ｂ)納付額（計）
                    sqlUpdate = sqlUpdate & ",J0058 =  " & w他2_Ａ - w他2_Ｃ ' 他（Ｂ)前期分（小計）
                    sqlUpdate = sqlUpdate & ",J0059 =  " & ws3_Ｂ ' 他(Ｂ)後期分
                    ' Recomputed here rather than taken from ws4_Ａ and ws4_Ｂ, but identical to
                    ' them. If a term changes, keep both in step.
                    sqlUpdate = sqlUpdate & ",J0061 =  " & ws1_Ａ + w他1_Ｆ + ws2_Ａ + w全体1_Ｇ + ws3_Ａ ' 全体(Ａ)賦課額計(概算または報告)
                    sqlUpdate = sqlUpdate & ",J0062 =  " & ws1_Ｂ + w全体1_Ａ + ws2_Ｂ + w全体1_Ｈ + ws3_Ｂ ' 全体(Ａ)賦課額計(確定)
                    sqlUpdate = sqlUpdate & ",J0073 =  " & w他2_Ｆ - w他2_Ｇ - w他2_Ｈ - w他2_Ｉ ' 他(Ｃ)納付額（計）(上段)
                    sqlUpdate = sqlUpdate & ",J0078 =  " & w他2_Ｆ - w他2_Ｈ ' 他後期高齢者調整額（小計）
                    sqlUpdate = sqlUpdate & ",J0079 =  " & w他2_Ｇ ' 他後期高齢者負担金
                    sqlUpdate = sqlUpdate & ",J0081 =  " & Refer2("JISY08F42C", "J3501",
                                         "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "") ' 全体(後期)賦課額（被保険者数割）
                    sqlUpdate = sqlUpdate & ",J0082 =  " & Refer2("JISY08F42C", "J3502",
                                         "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "") ' 全体(後期)前期分
                    sqlUpdate = sqlUpdate & ",J0083 =  " & Refer2("JISY08F42C", "J3503",
                                         "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "") ' 全体(後期)後期分
                    sqlUpdate = sqlUpdate & ",J0085 =  " & Refer2("JISY08F42C", "J3504",
                                         "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "") ' 全体後期分(1号 × 2号配分)
                    sqlUpdate = sqlUpdate & ",J0086 =  " & Refer2("JISY08F42C", "J3505",
                                         "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "") ' 全体配分後期(2号 × 3号配分)
                    sqlUpdate = sqlUpdate & ",J0088 =  " & w全体2_Ａ ' 後期高齢者支援金額（報告分）
                    sqlUpdate = sqlUpdate & ",J0089 =  " & w全体2_Ｂ ' 全体後期高齢者支援
                    sqlUpdate = sqlUpdate & ",J0093 =  " & w全体2_Ｃ - w全体2_Ｄ - w全体2_Ｅ - w全体2_Ｆ
                    sqlUpdate = sqlUpdate & ",J0098 =  " & w全体2_Ｃ - w全体2_Ｅ
                    sqlUpdate = sqlUpdate & ",J0099 =  " & w全体2_Ｄ
                    sqlUpdate = sqlUpdate & ",J0101 =  " & Refer2("JISY08F42C", "J4501",
                                         "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "") ' 全体(退_雇_)賦課額（被保険者割）
                    sqlUpdate = sqlUpdate & ",J0102 =  " & Refer2("JISY08F42C", "J4502",
                                         "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "") ' 全体(退_雇_)前期分
                    sqlUpdate = sqlUpdate & ",J0103 =  " & Refer2("JISY08F42C", "J4503",
                                         "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "") ' 全体(退_雇_)後期分
                    sqlUpdate = sqlUpdate & ",J0105 =  " & Refer2("JISY08F42C", "J4504",
                                         "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "") ' 全体後期分(1号 × 2号配分)
                    sqlUpdate = sqlUpdate & ",J0106 =  " & Refer2("JISY08F42C", "J4505",
                                         "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "") ' 全体後期分(2号 × 3号配分)
                    sqlUpdate = sqlUpdate & ",J0108 =  " & w退雇_Ⅰ_Ａ
                    sqlUpdate = sqlUpdate & ",J0109 =  " & w退雇_Ⅱ_Ａ
                    sqlUpdate = sqlUpdate & ",J0113 =  " & w他3_Ａ - w他3_Ｂ - w他3_Ｃ - w他3_Ｄ
                    sqlUpdate = sqlUpdate & ",J0118 =  " & w他3_Ａ - w他3_Ｃ
                    sqlUpdate = sqlUpdate & ",J0119 =  " & w他3_Ｂ
                    ' Same value as ws8_Ａ and ws8_Ｂ, recomputed inline; keep both in step.
                    sqlUpdate = sqlUpdate & ",J0121 =  " & ws5_Ａ + w全体2_Ａ + ws6_Ａ + w退雇_Ⅰ_Ａ + ws7_Ａ
                    sqlUpdate = sqlUpdate & ",J0122 =  " & ws5_Ｂ + w全体2_Ｂ + ws6_Ｂ + w退雇_Ⅱ_Ａ + ws7_Ｂ
                    sqlUpdate = sqlUpdate & ",J0133 =  " & w全体3_Ａ - w全体3_Ｂ - w全体3_Ｃ - w全体3_Ｄ
                    sqlUpdate = sqlUpdate & ",J0138 =  " & w全体3_Ａ - w全体3_Ｃ
                    sqlUpdate = sqlUpdate & ",J0139 =  " & ws9_Ｂ
                    sqlUpdate = sqlUpdate & ",J0143 =  " & w全体3_Ｅ - w全体3_Ｆ - w全体3_Ｇ - w全体3_Ｈ
                    sqlUpdate = sqlUpdate & ",J0148 =  " & w全体3_Ｅ - w全体3_Ｇ
                    sqlUpdate = sqlUpdate & ",J0149 =  " & w全体3_Ｆ + w全体3_Ｉ
                    ' Same value as ws11_Ａ and ws11_Ｂ, recomputed inline.
                    sqlUpdate = sqlUpdate & ",J0151 =  " & ws9_Ａ + ws10_Ａ
                    sqlUpdate = sqlUpdate & ",J0152 =  " & ws9_Ｂ + ws10_Ｂ
                    sqlUpdate = sqlUpdate & ",J0163 =  " & w他4_Ａ - w他4_Ｂ - w他4_Ｃ - w他4_Ｄ
                    sqlUpdate = sqlUpdate & ",J0168 =  " & w他4_Ａ - w他4_Ｃ
                    sqlUpdate = sqlUpdate & ",J0169 =  " & ws12_Ｂ
                    sqlUpdate = sqlUpdate & ",J0173 =  " & w全体4_Ａ - w全体4_Ｂ - w全体4_Ｃ - w全体4_Ｄ
                    sqlUpdate = sqlUpdate & ",J0178 =  " & w全体4_Ａ - w全体4_Ｃ
                    sqlUpdate = sqlUpdate & ",J0179 =  " & w全体4_Ｂ + w全体4_Ｅ
                    ' Same value as ws14_Ａ and ws14_Ｂ, recomputed inline.
                    sqlUpdate = sqlUpdate & ",J0181 =  " & ws12_Ａ + ws13_Ａ
                    sqlUpdate = sqlUpdate & ",J0182 =  " & ws12_Ｂ + ws13_Ｂ
                    ' Same value as ws15_Ａ and ws15_Ｂ, the figures used for J0193 below.
                    sqlUpdate = sqlUpdate & ",J0191 =  " & ws4_Ａ + ws8_Ａ + ws11_Ａ + ws14_Ａ ' 合計 (上段)
                    sqlUpdate = sqlUpdate & ",J0192 =  " & ws4_Ｂ + ws8_Ｂ + ws11_Ｂ + ws14_Ｂ ' 合計 (下段)
                    ' J0193 is the lower grand total divided by the upper one, rounded to 8
                    ' decimals with ROUND_OFF and formatted without grouping. A zero upper total
                    ' writes 0 instead of dividing. Example: ws15_Ａ = 3 and ws15_Ｂ = 2 give
                    ' 0.66666667.
                    sqlUpdate += ",J0193 =  " _
                                  & If(ws15_Ａ = 0, 0, String.Format("{0:###########0.00000000}", _common.Round(ws15_Ｂ / ws15_Ａ, 8, enmRoundType.ROUND_OFF))) ' 確定計

                    ' PKSEQ from the current reader row selects which record receives the
                    ' recalculated values.
                    sqlUpdate += " where PKSEQ = " & dr("tb1_PKSEQ") & ";"
                    ' The update runs at once, while the reader is still positioned on the
                    ' remaining rows.
                    _database.ExecuteSql(sqlUpdate)


                End While
            End If
            ' Reached only after every matched row has been updated, or when no row matched.
            J07043更 = True

            ' Leaving here still runs Finally, which disposes the reader.
            Exit Function
        Catch ex As Exception
            ' Prefixes the method name to the message and keeps the original exception as
            ' InnerException; Finally still disposes the reader.
            Throw New Exception("J07043更 " + ex.Message, ex)
        Finally
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try
    End Function
End Class
