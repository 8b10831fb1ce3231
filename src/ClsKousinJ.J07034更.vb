' Recalculates the derived amount columns of table JISY0933 for one year and prefecture, and
' writes them back row by row. J07034更 reads the matching rows through an ODBC reader, using
' FiscalYear, PrefectureNumber and InsurerNumber from the class. It pulls companion figures from
' JISY08F32D and a rate from 基礎率 through Refer2. It then computes differences, eighty-percent
' benefit amounts, group totals and a final ratio, and issues one UPDATE per row keyed on PKSEQ.
' The reader stays open while each UPDATE runs through _database.ExecuteSql, and it is disposed in
' Finally whether the loop ends normally or by an exception.
Imports System.Data.Odbc

Partial Public Class ClsKousinJ

    ''' <summary>
    ''' gikbn1 chooses the row set: 0 limits the update to the class's InsurerNumber, and 1 takes
    ''' every insurer whose 保険者マスタ.SEL is 1. Returns True after all matching rows are updated. Any
    ''' failure is rethrown wrapped, so the initial False is never actually returned.
    ''' </summary>
    Public Function J07034更(ByVal gikbn1 As Integer) As Boolean
        ' Starts as Nothing so the Finally block can tell whether ExecuteSql2 ever produced a
        ' reader.
        Dim odr As OdbcDataReader = Nothing
        J07034更 = False
        Dim SQL As String
        ' Every selected column gets a tb1_ alias, and the odr(...) reads below must use these
        ' alias names. Renaming a column here without changing the matching read makes that read
        ' fail at run time.
        SQL = "select "
        SQL += " tb1.PKSEQ as tb1_PKSEQ"
        SQL += ",tb1.NENDO as tb1_NENDO"
        SQL += ",tb1.TUKI as tb1_TUKI"
        SQL += ",tb1.TCD as tb1_TCD"
        SQL += ",tb1.HCD as tb1_HCD"
        SQL += ",tb1.DIV as tb1_DIV"
        SQL += ",tb1.CHKKEY as tb1_CHKKEY"
        SQL += ",tb1.J0001 as tb1_J0001"
        SQL += ",tb1.J0011 as tb1_J0011"
        SQL += ",tb1.J0012 as tb1_J0012"
        SQL += ",tb1.J0013 as tb1_J0013"
        SQL += ",tb1.J0015 as tb1_J0015"
        SQL += ",tb1.J0016 as tb1_J0016"
        SQL += ",tb1.J0017 as tb1_J0017"
        SQL += ",tb1.J0018 as tb1_J0018"
        SQL += ",tb1.J0019 as tb1_J0019"
        SQL += ",tb1.J0021 as tb1_J0021"
        SQL += ",tb1.J0022 as tb1_J0022"
        SQL += ",tb1.J0023 as tb1_J0023"
        SQL += ",tb1.J0025 as tb1_J0025"
        SQL += ",tb1.J0026 as tb1_J0026"
        SQL += ",tb1.J0027 as tb1_J0027"
        SQL += ",tb1.J0028 as tb1_J0028"
        SQL += ",tb1.J0029 as tb1_J0029"
        SQL += ",tb1.J0031 as tb1_J0031"
        SQL += ",tb1.J0032 as tb1_J0032"
        SQL += ",tb1.J0033 as tb1_J0033"
        SQL += ",tb1.J0035 as tb1_J0035"
        SQL += ",tb1.J0036 as tb1_J0036"
        SQL += ",tb1.J0037 as tb1_J0037"
        SQL += ",tb1.J0038 as tb1_J0038"
        SQL += ",tb1.J0039 as tb1_J0039"
        SQL += ",tb1.J0041 as tb1_J0041"
        SQL += ",tb1.J0042 as tb1_J0042"
        SQL += ",tb1.J0043 as tb1_J0043"
        SQL += ",tb1.J0045 as tb1_J0045"
        SQL += ",tb1.J0046 as tb1_J0046"
        SQL += ",tb1.J0047 as tb1_J0047"
        SQL += ",tb1.J0048 as tb1_J0048"
        SQL += ",tb1.J0049 as tb1_J0049"
        SQL += ",tb1.J0051 as tb1_J0051"
        SQL += ",tb1.J0052 as tb1_J0052"
        SQL += ",tb1.J0053 as tb1_J0053"
        SQL += ",tb1.J0055 as tb1_J0055"
        SQL += ",tb1.J0056 as tb1_J0056"
        SQL += ",tb1.J0057 as tb1_J0057"
        SQL += ",tb1.J0058 as tb1_J0058"
        SQL += ",tb1.J0059 as tb1_J0059"
        SQL += ",tb1.J0061 as tb1_J0061"
        SQL += ",tb1.J0062 as tb1_J0062"
        SQL += ",tb1.J0071 as tb1_J0071"
        SQL += ",tb1.J0072 as tb1_J0072"
        SQL += ",tb1.J0073 as tb1_J0073"
        SQL += ",tb1.J0075 as tb1_J0075"
        SQL += ",tb1.J0076 as tb1_J0076"
        SQL += ",tb1.J0078 as tb1_J0078"
        SQL += ",tb1.J0079 as tb1_J0079"
        SQL += ",tb1.J0081 as tb1_J0081"
        SQL += ",tb1.J0082 as tb1_J0082"
        SQL += ",tb1.J0083 as tb1_J0083"
        SQL += ",tb1.J0085 as tb1_J0085"
        SQL += ",tb1.J0086 as tb1_J0086"
        SQL += ",tb1.J0088 as tb1_J0088"
        SQL += ",tb1.J0089 as tb1_J0089"
        SQL += ",tb1.J0091 as tb1_J0091"
        SQL += ",tb1.J0092 as tb1_J0092"
        SQL += ",tb1.J0093 as tb1_J0093"
        SQL += ",tb1.J0095 as tb1_J0095"
        SQL += ",tb1.J0096 as tb1_J0096"
        SQL += ",tb1.J0098 as tb1_J0098"
        SQL += ",tb1.J0099 as tb1_J0099"
        SQL += ",tb1.J0101 as tb1_J0101"
        SQL += ",tb1.J0102 as tb1_J0102"
        SQL += ",tb1.J0103 as tb1_J0103"
        SQL += ",tb1.J0105 as tb1_J0105"
        SQL += ",tb1.J0106 as tb1_J0106"
        SQL += ",tb1.J0108 as tb1_J0108"
        SQL += ",tb1.J0109 as tb1_J0109"
        SQL += ",tb1.J0111 as tb1_J0111"
        SQL += ",tb1.J0112 as tb1_J0112"
        SQL += ",tb1.J0113 as tb1_J0113"
        SQL += ",tb1.J0115 as tb1_J0115"
        SQL += ",tb1.J0116 as tb1_J0116"
        SQL += ",tb1.J0118 as tb1_J0118"
        SQL += ",tb1.J0119 as tb1_J0119"
        SQL += ",tb1.J0121 as tb1_J0121"
        SQL += ",tb1.J0122 as tb1_J0122"
        SQL += ",tb1.J0131 as tb1_J0131"
        SQL += ",tb1.J0132 as tb1_J0132"
        SQL += ",tb1.J0133 as tb1_J0133"
        SQL += ",tb1.J0135 as tb1_J0135"
        SQL += ",tb1.J0136 as tb1_J0136"
        SQL += ",tb1.J0137 as tb1_J0137"
        SQL += ",tb1.J0138 as tb1_J0138"
        SQL += ",tb1.J0139 as tb1_J0139"
        SQL += ",tb1.J0141 as tb1_J0141"
        SQL += ",tb1.J0142 as tb1_J0142"
        SQL += ",tb1.J0143 as tb1_J0143"
        SQL += ",tb1.J0145 as tb1_J0145"
        SQL += ",tb1.J0146 as tb1_J0146"
        SQL += ",tb1.J0147 as tb1_J0147"
        SQL += ",tb1.J0148 as tb1_J0148"
        SQL += ",tb1.J0149 as tb1_J0149"
        SQL += ",tb1.J0151 as tb1_J0151"
        SQL += ",tb1.J0152 as tb1_J0152"
        SQL += ",tb1.J0161 as tb1_J0161"
        SQL += ",tb1.J0162 as tb1_J0162"
        SQL += ",tb1.J0163 as tb1_J0163"
        SQL += ",tb1.J0165 as tb1_J0165"
        SQL += ",tb1.J0166 as tb1_J0166"
        SQL += ",tb1.J0167 as tb1_J0167"
        SQL += ",tb1.J0168 as tb1_J0168"
        SQL += ",tb1.J0169 as tb1_J0169"
        SQL += ",tb1.J0171 as tb1_J0171"
        SQL += ",tb1.J0172 as tb1_J0172"
        SQL += ",tb1.J0173 as tb1_J0173"
        SQL += ",tb1.J0175 as tb1_J0175"
        SQL += ",tb1.J0176 as tb1_J0176"
        SQL += ",tb1.J0177 as tb1_J0177"
        SQL += ",tb1.J0178 as tb1_J0178"
        SQL += ",tb1.J0179 as tb1_J0179"
        SQL += ",tb1.J0181 as tb1_J0181"
        SQL += ",tb1.J0182 as tb1_J0182"
        SQL += ",tb1.J0191 as tb1_J0191"
        SQL += ",tb1.J0192 as tb1_J0192"
        SQL += ",tb1.J0193 as tb1_J0193"
        SQL += " from JISY0933 as tb1"
        ' gikbn1 is pasted into the SQL as a literal, so the test is done by the database. With
        ' gikbn1 = 0 the clause reads "0 = 0", so only HCD = InsurerNumber passes. With 1, only
        ' rows whose insurer has SEL = 1 pass. Any other value makes both branches false, so no
        ' rows are selected and the method returns True without updating anything. HCD is further
        ' limited to 1 through 299.
        SQL += "  where tb1.NENDO =  '" & FiscalYear & "' " & _
                " and  tb1.TCD =  " & PrefectureNumber.ToString & " " & _
                " and  ((tb1.HCD =  " & InsurerNumber.ToString & " " & _
                " and   " & gikbn1.ToString & " = 0) or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1 " & _
                " and   " & gikbn1.ToString & "= 1)) " & _
                " and  tb1.HCD between 001 and 299 "
        Try
            odr = _database.ExecuteSql2(SQL)
            ' With no matching rows the loop is skipped and the method still reports success.
            If odr.HasRows = True Then
                Do While odr.Read
                    ' NENDO is converted to Date here, and only this value is used later in the
                    ' 基礎率 lookup. A value that cannot convert raises an exception that goes to
                    ' Catch.
                    Dim Nendo As Date = odr("tb1_NENDO")

                    ' First block: the input amounts read from this row and later combined into
                    ' J0013, J0018 and J0019.
                    Dim 入力行 As Decimal = odr("tb1_J0011")
                    Dim うち食事療養標準負担額 As Decimal = odr("tb1_J0012")
                    Dim うち事業主が仮 As Decimal = odr("tb1_J0015")
                    Dim うち特別入院時食事負担特例 As Decimal = odr("tb1_J0016")
                    Dim うち老人訪問看護療養費 As Decimal = odr("tb1_J0017")
                    ' Refer2 fetches column J1508 from JISY08F32D for the row with the same NENDO,
                    ' TCD and HCD as the current JISY0933 row. The same key pattern is repeated
                    ' for every JISY08F32D lookup in this loop.
                    Dim J1508 As Decimal = Refer2("JISY08F32D", "J1508", "NENDO = '" & odr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & odr("tb1_TCD") & " And " & "HCD" & " = " & odr("tb1_HCD"), "")
                    Dim J1509 As Decimal = Refer2("JISY08F32D", "J1509", "NENDO = '" & odr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & odr("tb1_TCD") & " And " & "HCD" & " = " & odr("tb1_HCD"), "")

                    ' Second and third blocks: each has a total, a previous-period part and
                    ' deductions, and each pairs with the J2508/J2509 lookups.
                    Dim 計 As Decimal = odr("tb1_J0031")
                    Dim 前期分 As Decimal = odr("tb1_J0032")
                    Dim うち高額療養費 As Decimal = odr("tb1_J0035")
                    Dim うち食事療養標準負担額_A As Decimal = odr("tb1_J0036")
                    Dim うち老人訪問看護療養費_B As Decimal = odr("tb1_J0037")
                    Dim J2508 As Decimal = Refer2("JISY08F32D", "J2508", "NENDO = '" & odr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & odr("tb1_TCD") & " And " & "HCD" & " = " & odr("tb1_HCD"), "")
                    Dim J2509 As Decimal = Refer2("JISY08F32D", "J2509", "NENDO = '" & odr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & odr("tb1_TCD") & " And " & "HCD" & " = " & odr("tb1_HCD"), "")

                    Dim 計_A As Decimal = odr("tb1_J0051")
                    Dim 前期分_B As Decimal = odr("tb1_J0052")
                    Dim うち高額療養費_C As Decimal = odr("tb1_J0055")
                    Dim うち食事療養標準負担額_D As Decimal = odr("tb1_J0056")
                    Dim うち老人訪問看護療養費_E As Decimal = odr("tb1_J0057")
                    ' The 計_F, 計_H and 計_K groups feed the J0121/J0122 totals. Their "benefit"
                    ' side copies the previous-period figure rather than taking a percentage.
                    Dim 計_F As Decimal = odr("tb1_J0071")
                    Dim 前期分_G As Decimal = odr("tb1_J0072")
                    Dim うち食事療養標準負担額_F As Decimal = odr("tb1_J0075")
                    Dim うち老人訪問看護療養費_G As Decimal = odr("tb1_J0076")
                    Dim J3508 As Decimal = Refer2("JISY08F32D", "J3508", "NENDO = '" & odr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & odr("tb1_TCD") & " And " & "HCD" & " = " & odr("tb1_HCD"), "")
                    Dim J3509 As Decimal = Refer2("JISY08F32D", "J3509", "NENDO = '" & odr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & odr("tb1_TCD") & " And " & "HCD" & " = " & odr("tb1_HCD"), "")

                    Dim 計_H As Decimal = odr("tb1_J0091")
                    Dim 前期分_H As Decimal = odr("tb1_J0092")
                    Dim うち高額療養費_I As Decimal = odr("tb1_J0095")
                    Dim うち食事療養標準負担額_J As Decimal = odr("tb1_J0096")
                    Dim J4508 As Decimal = Refer2("JISY08F32D", "J4508", "NENDO = '" & odr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & odr("tb1_TCD") & " And " & "HCD" & " = " & odr("tb1_HCD"), "")
                    Dim J4509 As Decimal = Refer2("JISY08F32D", "J4509", "NENDO = '" & odr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & odr("tb1_TCD") & " And " & "HCD" & " = " & odr("tb1_HCD"), "")
                    Dim 計_K As Decimal = odr("tb1_J0111")
                    Dim 前期分_L As Decimal = odr("tb1_J0112")
                    Dim うち食事療養標準負担額_K As Decimal = odr("tb1_J0115")
                    Dim うち老人訪問看護療養費_L As Decimal = odr("tb1_J0116")

                    ' The 計_M and 計_N groups feed J0151/J0152. Here the benefit uses the 基礎率 rate
                    ' on top of the eighty-percent share.
                    Dim 計_M As Decimal = odr("tb1_J0131")
                    Dim 前期分_M As Decimal = odr("tb1_J0132")
                    Dim うち高額療養費_O As Decimal = odr("tb1_J0135")
                    Dim うち食事療養標準負担額_M As Decimal = odr("tb1_J0136")
                    Dim 計_N As Decimal = odr("tb1_J0141")
                    Dim 前期分_N As Decimal = odr("tb1_J0142")
                    Dim うち食事療養標準負担額_O As Decimal = odr("tb1_J0145")
                    Dim うち老人訪問看護療養費_P As Decimal = odr("tb1_J0146")
                    Dim うち入院時生活療養費 As Decimal = odr("tb1_J0147")

                    ' The 計_P and 計_Q groups feed J0181/J0182. Here the benefit applies 0.8 plus
                    ' the rate in a single multiplication.
                    Dim 計_P As Decimal = odr("tb1_J0161")
                    Dim 前期分_P As Decimal = odr("tb1_J0162")
                    Dim うち高額療養費_Q As Decimal = odr("tb1_J0165")
                    Dim うち食事療養標準負担額_P As Decimal = odr("tb1_J0166")
                    Dim 計_Q As Decimal = odr("tb1_J0171")
                    Dim 前期分_R As Decimal = odr("tb1_J0172")
                    Dim うち食事療養標準負担額_Q As Decimal = odr("tb1_J0175")
                    Dim うち老人訪問看護療養費_R As Decimal = odr("tb1_J0176")
                    Dim afterJ6509後期高齢者支援金分 As Decimal = odr("tb1_J0177")

                    Dim 率 As Decimal = Refer2("基礎率", "率", "年度 = '" & Nendo & "' And 区分コード = 09", "")

                    ' These locals repeat the expressions written to the UPDATE below. The totals
                    ' and the ratio are built from them, so a change to one formula must be made
                    ' in both places or the stored parts and totals will disagree.
                    Dim 差引J0018 As Decimal = 入力行 - うち事業主が仮
                    Dim 合計J0019 As Decimal = うち食事療養標準負担額 + うち老人訪問看護療養費
                    Dim 差引J0038 As Decimal = 計 - うち高額療養費
                    ' The benefit is 80 percent of (total minus high-cost amount), rounded down to
                    ' a whole unit, plus the visiting-nursing amount. For example, a 差引 of
                    ' 1,234,567 gives 987,653.6, which rounds down to 987,653. Formatting to
                    ' "987,653" and converting back with CDbl relies on the current culture
                    ' reading the comma as a group separator.
                    Dim 給付J0039 As Decimal = CDbl(String.Format("{0:###,###,###,##0}", _common.Round(差引J0038 * 8 / 10, 0, enmRoundType.ROUND_DOWN))) + うち老人訪問看護療養費_B
                    Dim 差引J0058 As Decimal = 計_A - うち高額療養費_C
                    Dim 給付J0059 As Decimal = CDbl(String.Format("{0:###,###,###,##0}", _common.Round(差引J0058 * 8 / 10, 0, enmRoundType.ROUND_DOWN))) + うち老人訪問看護療養費_E
                    Dim 合計J0061 As Decimal = 差引J0018 + J1508 + 差引J0038 + J2508 + 差引J0058
                    Dim 合計J0062 As Decimal = 合計J0019 + J1509 + 給付J0039 + J2509 + 給付J0059
                    Dim 差引J0078 As Decimal = 計_F - うち食事療養標準負担額_F
                    ' On this side the benefit figure is just the previous-period amount, with no
                    ' percentage applied.
                    Dim 前期J0079 As Decimal = 前期分_G
                    Dim 差引J0098 As Decimal = 計_H - うち高額療養費_I
                    Dim 前期J0099 As Decimal = 前期分_H
                    Dim 差引J0118 As Decimal = 計_K - うち食事療養標準負担額_K
                    Dim 前期J0119 As Decimal = 前期分_L
                    ' J0121/J0122 pair up the same way as J0061/J0062, but use the third and
                    ' fourth JISY08F32D groups and the previous-period copies.
                    Dim 合計J0121 As Decimal = 差引J0078 + J3508 + 差引J0098 + J4508 + 差引J0118
                    Dim 合計J0122 As Decimal = 前期J0079 + J3509 + 前期J0099 + J4509 + 前期J0119
                    Dim 差引J0138 As Decimal = 計_M - うち高額療養費_O
                    ' The 80 percent and rate shares are each rounded down before they are added.
                    ' The formatted strings are converted back to Decimal implicitly.
                    Dim 八割分 As Decimal = String.Format("{0:###,###,###,##0}", _common.Round(差引J0138 * 8 / 10, 0, enmRoundType.ROUND_DOWN))
                    Dim 率分 As Decimal = String.Format("{0:###,###,###,##0}", _common.Round(差引J0138 * 率, 0, enmRoundType.ROUND_DOWN))
                    Dim 給付J0139 As Decimal = 八割分 + 率分
                    Dim 差引J0148 As Decimal = 計_N - うち食事療養標準負担額_O
                    ' On this side the previous-period amount is added to the 入院時生活療養費 figure read
                    ' from J0147.
                    Dim 合計J0149 As Decimal = 前期分_N + うち入院時生活療養費
                    Dim 合計J0151 As Decimal = 差引J0138 + 差引J0148
                    Dim 合計J0152 As Decimal = 給付J0139 + 合計J0149
                    Dim 差引J0168 As Decimal = 計_P - うち高額療養費_Q
                    ' One combined factor is used here. With a rate of 0.05, a 差引 of 10,000 gives
                    ' 8,500.
                    Dim 給付J0169 As Decimal = String.Format("{0:###,###,###,##0}", _common.Round(差引J0168 * (0.8 + 率), 0, enmRoundType.ROUND_DOWN))
                    Dim 差引J0178 As Decimal = 計_Q - うち食事療養標準負担額_Q
                    ' The previous-period amount is added to the J0177 figure.
                    Dim 合計J0179 As Decimal = 前期分_R + afterJ6509後期高齢者支援金分
                    Dim 合計J0181 As Decimal = 差引J0168 + 差引J0178
                    Dim 合計J0182 As Decimal = 給付J0169 + 合計J0179
                    ' The four group totals give the denominator (the difference side) and the
                    ' numerator (the benefit side) of the ratio stored in J0193.
                    Dim 分母 As Decimal = 合計J0061 + 合計J0121 + 合計J0151 + 合計J0181
                    Dim 分子 As Decimal = 合計J0062 + 合計J0122 + 合計J0152 + 合計J0182

                    ' The UPDATE writes back every derived column for this row. Numeric values are
                    ' concatenated as text, so their string form under the current culture becomes
                    ' the SQL literal.
                    SQL = "UPDATE JISY0933 SET "
                    ' The rate applied in this pass is saved on the row.
                    SQL += " J0001 =  " & 率
                    ' J0013 is the input amount minus the meal-cost, employer and special-meal
                    ' deductions.
                    SQL += ",J0013 =  " & (入力行 - うち食事療養標準負担額 - うち事業主が仮 - うち特別入院時食事負担特例)
                    SQL += ",J0018 =  " & (入力行 - うち事業主が仮)
                    SQL += ",J0019 =  " & (うち食事療養標準負担額 + うち老人訪問看護療養費)
                    ' J0021 to J0027 are copied straight from J1501 to J1506 of the same
                    ' JISY08F32D row. J0024 is not assigned, so it keeps its stored value.
                    SQL += ",J0021 =  " & Refer2("JISY08F32D", "J1501", "NENDO = '" & odr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & odr("tb1_TCD") & " And " & "HCD" & " = " & odr("tb1_HCD"), "")
                    SQL += ",J0022 =  " & Refer2("JISY08F32D", "J1502", "NENDO = '" & odr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & odr("tb1_TCD") & " And " & "HCD" & " = " & odr("tb1_HCD"), "")
                    SQL += ",J0023 =  " & Refer2("JISY08F32D", "J1503", "NENDO = '" & odr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & odr("tb1_TCD") & " And " & "HCD" & " = " & odr("tb1_HCD"), "")
                    SQL += ",J0025 =  " & Refer2("JISY08F32D", "J1504", "NENDO = '" & odr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & odr("tb1_TCD") & " And " & "HCD" & " = " & odr("tb1_HCD"), "")
                    SQL += ",J0026 =  " & Refer2("JISY08F32D", "J1505", "NENDO = '" & odr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & odr("tb1_TCD") & " And " & "HCD" & " = " & odr("tb1_HCD"), "")
                    SQL += ",J0027 =  " & Refer2("JISY08F32D", "J1506", "NENDO = '" & odr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & odr("tb1_TCD") & " And " & "HCD" & " = " & odr("tb1_HCD"), "")
                    ' J0028 and J0029 reuse the J1508 and J1509 values read earlier, so they match
                    ' what went into J0061 and J0062.
                    SQL += ",J0028 =  " & J1508
                    SQL += ",J0029 =  " & J1509

                    ' J0033 is the total minus the previous-period, high-cost and meal-cost parts.
                    SQL += ",J0033 =  " & (計 - 前期分 - うち高額療養費 - うち食事療養標準負担額_A)
                    SQL += ",J0038 =  " & (計 - うち高額療養費)
                    SQL += ",J0039 =  " & 給付J0039
                    SQL += ",J0041 =  " & Refer2("JISY08F32D", "J2501", "NENDO = '" & odr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & odr("tb1_TCD") & " And " & "HCD" & " = " & odr("tb1_HCD"), "")
                    SQL += ",J0042 =  " & Refer2("JISY08F32D", "J2502", "NENDO = '" & odr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & odr("tb1_TCD") & " And " & "HCD" & " = " & odr("tb1_HCD"), "")
                    SQL += ",J0043 =  " & Refer2("JISY08F32D", "J2503", "NENDO = '" & odr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & odr("tb1_TCD") & " And " & "HCD" & " = " & odr("tb1_HCD"), "")
                    SQL += ",J0045 =  " & Refer2("JISY08F32D", "J2504", "NENDO = '" & odr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & odr("tb1_TCD") & " And " & "HCD" & " = " & odr("tb1_HCD"), "")
                    SQL += ",J0046 =  " & Refer2("JISY08F32D", "J2505", "NENDO = '" & odr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & odr("tb1_TCD") & " And " & "HCD" & " = " & odr("tb1_HCD"), "")
                    SQL += ",J0047 =  " & Refer2("JISY08F32D", "J2506", "NENDO = '" & odr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & odr("tb1_TCD") & " And " & "HCD" & " = " & odr("tb1_HCD"), "")
                    SQL += ",J0048 =  " & J2508
                    SQL += ",J0049 =  " & J2509

                    ' The third block follows the same pattern as the second: net amount,
                    ' difference, eighty-percent benefit.
                    SQL += ",J0053 =  " & (計_A - 前期分_B - うち高額療養費_C - うち食事療養標準負担額_D)
                    SQL += ",J0058 =  " & (計_A - うち高額療養費_C)
                    SQL += ",J0059 =  " & 給付J0059
                    ' These two totals are recomputed inline with the same terms as 合計J0061 and
                    ' 合計J0062.
                    SQL += ",J0061 =  " & (差引J0018 + J1508 + 差引J0038 + J2508 + 差引J0058)
                    SQL += ",J0062 =  " & (合計J0019 + J1509 + 給付J0039 + J2509 + 給付J0059)

                    ' J0073, J0093 and J0113 follow the same shape: the total minus the
                    ' previous-period and deduction parts.
                    SQL += ",J0073 =  " & (計_F - 前期分_G - うち食事療養標準負担額_F - うち老人訪問看護療養費_G)
                    SQL += ",J0078 =  " & (計_F - うち食事療養標準負担額_F)
                    SQL += ",J0079 =  " & 前期分_G
                    ' J3501–J3505 and later J4501–J4505 fill J0081–J0086 and J0101–J0106. J0084
                    ' and J0104 are not assigned.
                    SQL += ",J0081 =  " & Refer2("JISY08F32D", "J3501", "NENDO = '" & odr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & odr("tb1_TCD") & " And " & "HCD" & " = " & odr("tb1_HCD"), "")
                    SQL += ",J0082 =  " & Refer2("JISY08F32D", "J3502", "NENDO = '" & odr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & odr("tb1_TCD") & " And " & "HCD" & " = " & odr("tb1_HCD"), "")
                    SQL += ",J0083 =  " & Refer2("JISY08F32D", "J3503", "NENDO = '" & odr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & odr("tb1_TCD") & " And " & "HCD" & " = " & odr("tb1_HCD"), "")
                    SQL += ",J0085 =  " & Refer2("JISY08F32D", "J3504", "NENDO = '" & odr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & odr("tb1_TCD") & " And " & "HCD" & " = " & odr("tb1_HCD"), "")
                    SQL += ",J0086 =  " & Refer2("JISY08F32D", "J3505", "NENDO = '" & odr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & odr("tb1_TCD") & " And " & "HCD" & " = " & odr("tb1_HCD"), "")
                    SQL += ",J0088 =  " & J3508
                    SQL += ",J0089 =  " & J3509
                    SQL += ",J0093 =  " & (計_H - 前期分_H - うち高額療養費_I - うち食事療養標準負担額_J)
                    SQL += ",J0098 =  " & (計_H - うち高額療養費_I)
                    SQL += ",J0099 =  " & 前期分_H
                    SQL += ",J0101 =  " & Refer2("JISY08F32D", "J4501", "NENDO = '" & odr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & odr("tb1_TCD") & " And " & "HCD" & " = " & odr("tb1_HCD"), "")
                    SQL += ",J0102 =  " & Refer2("JISY08F32D", "J4502", "NENDO = '" & odr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & odr("tb1_TCD") & " And " & "HCD" & " = " & odr("tb1_HCD"), "")
                    SQL += ",J0103 =  " & Refer2("JISY08F32D", "J4503", "NENDO = '" & odr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & odr("tb1_TCD") & " And " & "HCD" & " = " & odr("tb1_HCD"), "")
                    SQL += ",J0105 =  " & Refer2("JISY08F32D", "J4504", "NENDO = '" & odr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & odr("tb1_TCD") & " And " & "HCD" & " = " & odr("tb1_HCD"), "")
                    SQL += ",J0106 =  " & Refer2("JISY08F32D", "J4505", "NENDO = '" & odr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & odr("tb1_TCD") & " And " & "HCD" & " = " & odr("tb1_HCD"), "")
                    SQL += ",J0108 =  " & J4508
                    SQL += ",J0109 =  " & J4509

                    SQL += ",J0113 =  " & (計_K - 前期分_L - うち食事療養標準負担額_K - うち老人訪問看護療養費_L)
                    SQL += ",J0118 =  " & (計_K - うち食事療養標準負担額_K)
                    SQL += ",J0119 =  " & 前期分_L
                    ' Same sums as 合計J0121 and 合計J0122.
                    SQL += ",J0121 =  " & (差引J0078 + J3508 + 差引J0098 + J4508 + 差引J0118)
                    SQL += ",J0122 =  " & (前期J0079 + J3509 + 前期J0099 + J4509 + 前期J0119)

                    SQL += ",J0133 =  " & (計_M - 前期分_M - うち高額療養費_O - うち食事療養標準負担額_M)
                    SQL += ",J0138 =  " & (計_M - うち高額療養費_O)
                    SQL += ",J0139 =  " & 給付J0139
                    SQL += ",J0143 =  " & (計_N - 前期分_N - うち食事療養標準負担額_O - うち老人訪問看護療養費_P)
                    SQL += ",J0148 =  " & (計_N - うち食事療養標準負担額_O)
                    SQL += ",J0149 =  " & (前期分_N + うち入院時生活療養費)
                    SQL += ",J0151 =  " & (差引J0138 + 差引J0148)
                    SQL += ",J0152 =  " & (給付J0139 + 合計J0149)

                    SQL += ",J0163 =  " & (計_P - 前期分_P - うち高額療養費_Q - うち食事療養標準負担額_P)
                    SQL += ",J0168 =  " & (計_P - うち高額療養費_Q)
                    SQL += ",J0169 =  " & 給付J0169
                    SQL += ",J0173 =  " & (計_Q - 前期分_R - うち食事療養標準負担額_Q - うち老人訪問看護療養費_R)
                    SQL += ",J0178 =  " & (計_Q - うち食事療養標準負担額_Q)
                    SQL += ",J0179 =  " & (前期分_R + afterJ6509後期高齢者支援金分)
                    SQL += ",J0181 =  " & (差引J0168 + 差引J0178)
                    SQL += ",J0182 =  " & (給付J0169 + 合計J0179)

                    ' These sums equal 分母 and 分子.
                    SQL += ",J0191 =  " & (合計J0061 + 合計J0121 + 合計J0151 + 合計J0181)
                    SQL += ",J0192 =  " & (合計J0062 + 合計J0122 + 合計J0152 + 合計J0182)

                    'J0193
                    SQL += ",J0193 =  " & If(分母 = 0, 0, String.Format("{0:###########0.00000000}", _common.Round(分子 / 分母, 8, enmRoundType.ROUND_OFF)))

                    ' The update is confined to the row just read by using its primary key.
                    SQL += " where PKSEQ = " & odr("tb1_PKSEQ") & ";"

                    ' Each row is written before the next Read. An exception here leaves the loop
                    ' and goes to Catch, so rows after the failing one are not updated.
                    _database.ExecuteSql(SQL)

                Loop
            End If
            ' Reached only after every selected row has been processed, or when none were
            ' selected.
            J07034更 = True
        Catch ex As Exception
            ' The method name is prefixed to the message and the original exception is kept as the
            ' inner exception, so callers can see both where and why it failed.
            Throw New Exception("J07034更 " & ex.Message, ex)
        Finally
            ' The reader is released on both the success path and the error path.
            If odr IsNot Nothing Then odr.Dispose()
        End Try
        Exit Function
    End Function

End Class
