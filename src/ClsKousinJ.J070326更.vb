' Recalculates the derived J columns of JISY08K7 rows whose KBN is '7326' and writes them back one
' row at a time. A single select reads the rows chosen by FiscalYear, PrefectureNumber and
' InsurerNumber and by the gikbn1 switch. For each row, extra figures come from JISY08KF732 and
' the 基礎率 table through Refer2, keyed on the row's own NENDO, TCD, HCD and KBN. Read and fetched
' values are combined into per-group differences, subtotals, grand totals and a ratio, and an
' UPDATE keyed on PKSEQ is sent through _database.ExecuteSql. Any failure is rethrown with the
' method name prefixed, and the reader is disposed in the Finally block.
Imports System.Data.Odbc


Partial Public Class ClsKousinJ

    ''' <summary>
    ''' Returns True once the loop over the selected rows has finished; it has no path that returns
    ''' False, because any exception is rethrown wrapped. gikbn1 sets the insurer scope: 0 limits
    ''' the update to InsurerNumber, 1 to insurers flagged SEL = 1 in 保険者マスタ, and any other value
    ''' matches no rows.
    ''' </summary>
    Public Function J070326更(ByVal gikbn1 As Integer) As Boolean

        ' Declared outside the Try so the Finally block can still reach and dispose it.
        Dim dr1 As OdbcDataReader = Nothing
        Dim w_bool As Boolean = False

        ' The select returns the row key, the filter columns and the J columns under tb1_ aliases.
        ' The loop reads only some of them, so a column added to the calculation must also be
        ' listed here with the same alias pattern.
        Dim SQLtxt As String = "select "
        SQLtxt &= " tb1.PKSEQ as tb1_PKSEQ"
        SQLtxt &= ",tb1.NENDO as tb1_NENDO"
        SQLtxt &= ",tb1.TUKI as tb1_TUKI"
        SQLtxt &= ",tb1.TCD as tb1_TCD"
        SQLtxt &= ",tb1.HCD as tb1_HCD"
        SQLtxt &= ",tb1.DIV as tb1_DIV"
        SQLtxt &= ",tb1.KBN as tb1_KBN"
        SQLtxt &= ",tb1.CHKKEY as tb1_CHKKEY"
        SQLtxt &= ",tb1.J0001 as tb1_J0001"
        SQLtxt &= ",tb1.J0011 as tb1_J0011"
        SQLtxt &= ",tb1.J0012 as tb1_J0012"
        SQLtxt &= ",tb1.J0013 as tb1_J0013"
        SQLtxt &= ",tb1.J0015 as tb1_J0015"
        SQLtxt &= ",tb1.J0016 as tb1_J0016"
        SQLtxt &= ",tb1.J0017 as tb1_J0017"
        SQLtxt &= ",tb1.J0018 as tb1_J0018"
        SQLtxt &= ",tb1.J0019 as tb1_J0019"
        SQLtxt &= ",tb1.J0021 as tb1_J0021"
        SQLtxt &= ",tb1.J0022 as tb1_J0022"
        SQLtxt &= ",tb1.J0023 as tb1_J0023"
        SQLtxt &= ",tb1.J0025 as tb1_J0025"
        SQLtxt &= ",tb1.J0026 as tb1_J0026"
        SQLtxt &= ",tb1.J0027 as tb1_J0027"
        SQLtxt &= ",tb1.J0028 as tb1_J0028"
        SQLtxt &= ",tb1.J0029 as tb1_J0029"
        SQLtxt &= ",tb1.J0031 as tb1_J0031"
        SQLtxt &= ",tb1.J0032 as tb1_J0032"
        SQLtxt &= ",tb1.J0033 as tb1_J0033"
        SQLtxt &= ",tb1.J0035 as tb1_J0035"
        SQLtxt &= ",tb1.J0036 as tb1_J0036"
        SQLtxt &= ",tb1.J0037 as tb1_J0037"
        SQLtxt &= ",tb1.J0038 as tb1_J0038"
        SQLtxt &= ",tb1.J0039 as tb1_J0039"
        SQLtxt &= ",tb1.J0041 as tb1_J0041"
        SQLtxt &= ",tb1.J0042 as tb1_J0042"
        SQLtxt &= ",tb1.J0043 as tb1_J0043"
        SQLtxt &= ",tb1.J0045 as tb1_J0045"
        SQLtxt &= ",tb1.J0046 as tb1_J0046"
        SQLtxt &= ",tb1.J0047 as tb1_J0047"
        SQLtxt &= ",tb1.J0048 as tb1_J0048"
        SQLtxt &= ",tb1.J0049 as tb1_J0049"
        SQLtxt &= ",tb1.J0051 as tb1_J0051"
        SQLtxt &= ",tb1.J0052 as tb1_J0052"
        SQLtxt &= ",tb1.J0053 as tb1_J0053"
        SQLtxt &= ",tb1.J0055 as tb1_J0055"
        SQLtxt &= ",tb1.J0056 as tb1_J0056"
        SQLtxt &= ",tb1.J0057 as tb1_J0057"
        SQLtxt &= ",tb1.J0058 as tb1_J0058"
        SQLtxt &= ",tb1.J0059 as tb1_J0059"
        SQLtxt &= ",tb1.J0061 as tb1_J0061"
        SQLtxt &= ",tb1.J0062 as tb1_J0062"
        SQLtxt &= ",tb1.J0063 as tb1_J0063"
        SQLtxt &= ",tb1.J0071 as tb1_J0071"
        SQLtxt &= ",tb1.J0072 as tb1_J0072"
        SQLtxt &= ",tb1.J0073 as tb1_J0073"
        SQLtxt &= ",tb1.J0075 as tb1_J0075"
        SQLtxt &= ",tb1.J0076 as tb1_J0076"
        SQLtxt &= ",tb1.J0078 as tb1_J0078"
        SQLtxt &= ",tb1.J0079 as tb1_J0079"
        SQLtxt &= ",tb1.J0081 as tb1_J0081"
        SQLtxt &= ",tb1.J0082 as tb1_J0082"
        SQLtxt &= ",tb1.J0083 as tb1_J0083"
        SQLtxt &= ",tb1.J0085 as tb1_J0085"
        SQLtxt &= ",tb1.J0086 as tb1_J0086"
        SQLtxt &= ",tb1.J0088 as tb1_J0088"
        SQLtxt &= ",tb1.J0089 as tb1_J0089"
        SQLtxt &= ",tb1.J0091 as tb1_J0091"
        SQLtxt &= ",tb1.J0092 as tb1_J0092"
        SQLtxt &= ",tb1.J0093 as tb1_J0093"
        SQLtxt &= ",tb1.J0095 as tb1_J0095"
        SQLtxt &= ",tb1.J0096 as tb1_J0096"
        SQLtxt &= ",tb1.J0098 as tb1_J0098"
        SQLtxt &= ",tb1.J0099 as tb1_J0099"
        SQLtxt &= ",tb1.J0101 as tb1_J0101"
        SQLtxt &= ",tb1.J0102 as tb1_J0102"
        SQLtxt &= ",tb1.J0103 as tb1_J0103"
        SQLtxt &= ",tb1.J0105 as tb1_J0105"
        SQLtxt &= ",tb1.J0106 as tb1_J0106"
        SQLtxt &= ",tb1.J0108 as tb1_J0108"
        SQLtxt &= ",tb1.J0109 as tb1_J0109"
        SQLtxt &= ",tb1.J0111 as tb1_J0111"
        SQLtxt &= ",tb1.J0112 as tb1_J0112"
        SQLtxt &= ",tb1.J0113 as tb1_J0113"
        SQLtxt &= ",tb1.J0115 as tb1_J0115"
        SQLtxt &= ",tb1.J0116 as tb1_J0116"
        SQLtxt &= ",tb1.J0118 as tb1_J0118"
        SQLtxt &= ",tb1.J0119 as tb1_J0119"
        SQLtxt &= ",tb1.J0121 as tb1_J0121"
        SQLtxt &= ",tb1.J0122 as tb1_J0122"
        SQLtxt &= ",tb1.J0123 as tb1_J0123"
        SQLtxt &= ",tb1.J0131 as tb1_J0131"
        SQLtxt &= ",tb1.J0132 as tb1_J0132"
        SQLtxt &= ",tb1.J0133 as tb1_J0133"
        SQLtxt &= ",tb1.J0135 as tb1_J0135"
        SQLtxt &= ",tb1.J0136 as tb1_J0136"
        SQLtxt &= ",tb1.J0137 as tb1_J0137"
        SQLtxt &= ",tb1.J0138 as tb1_J0138"
        SQLtxt &= ",tb1.J0139 as tb1_J0139"
        SQLtxt &= ",tb1.J0141 as tb1_J0141"
        SQLtxt &= ",tb1.J0142 as tb1_J0142"
        SQLtxt &= ",tb1.J0143 as tb1_J0143"
        SQLtxt &= ",tb1.J0145 as tb1_J0145"
        SQLtxt &= ",tb1.J0146 as tb1_J0146"
        SQLtxt &= ",tb1.J0147 as tb1_J0147"
        SQLtxt &= ",tb1.J0148 as tb1_J0148"
        SQLtxt &= ",tb1.J0149 as tb1_J0149"
        SQLtxt &= ",tb1.J0151 as tb1_J0151"
        SQLtxt &= ",tb1.J0152 as tb1_J0152"
        SQLtxt &= ",tb1.J0161 as tb1_J0161"
        SQLtxt &= ",tb1.J0162 as tb1_J0162"
        SQLtxt &= ",tb1.J0163 as tb1_J0163"
        SQLtxt &= ",tb1.J0165 as tb1_J0165"
        SQLtxt &= ",tb1.J0166 as tb1_J0166"
        SQLtxt &= ",tb1.J0167 as tb1_J0167"
        SQLtxt &= ",tb1.J0168 as tb1_J0168"
        SQLtxt &= ",tb1.J0169 as tb1_J0169"
        SQLtxt &= ",tb1.J0171 as tb1_J0171"
        SQLtxt &= ",tb1.J0172 as tb1_J0172"
        SQLtxt &= ",tb1.J0173 as tb1_J0173"
        SQLtxt &= ",tb1.J0175 as tb1_J0175"
        SQLtxt &= ",tb1.J0176 as tb1_J0176"
        SQLtxt &= ",tb1.J0177 as tb1_J0177"
        SQLtxt &= ",tb1.J0178 as tb1_J0178"
        SQLtxt &= ",tb1.J0179 as tb1_J0179"
        SQLtxt &= ",tb1.J0181 as tb1_J0181"
        SQLtxt &= ",tb1.J0182 as tb1_J0182"
        SQLtxt &= ",tb1.J0191 as tb1_J0191"
        SQLtxt &= ",tb1.J0192 as tb1_J0192"
        SQLtxt &= ",tb1.J0193 as tb1_J0193"
        SQLtxt &= " from JISY08K7 as tb1"
        ' FiscalYear is placed in quotes as text, while PrefectureNumber and InsurerNumber below
        ' go in unquoted as numbers.
        SQLtxt &= " " & " where tb1.NENDO =  " & "'" & FiscalYear & "'"
        SQLtxt &= " " & " and  tb1.TCD =  " & PrefectureNumber.ToString
        ' gikbn1 is written into the SQL as a literal, so each branch reduces to a constant test.
        ' With 0, only the left branch can match (HCD = InsurerNumber). With 1, only the right
        ' branch can match (the 保険者マスタ row for the same TCD and HCD has SEL = 1).
        SQLtxt &= " " & " and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0)" & " or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1 " & " and   " & gikbn1.ToString & "= 1))"
        ' The range is inclusive and applies on top of either gikbn1 branch, so an InsurerNumber
        ' outside 300 to 887 selects nothing.
        SQLtxt &= " " & " and  tb1.HCD between 300 and 887"
        SQLtxt &= " " & " and  tb1.KBN = '7326' "
        Try
            dr1 = _database.ExecuteSql2(SQLtxt)
            ' With no matching rows the loop is skipped and the method still returns True.
            If dr1.HasRows Then
                While dr1.Read = True
                    ' NENDO is read as a Date and is used below only to key the 基礎率 lookup; the
                    ' JISY08KF732 lookups take the reader value directly.
                    Dim wnendo As Date = dr1("tb1_NENDO")
                    Dim wkbn16 As String = dr1("tb1_KBN")
                    ' Each field is assigned straight to Decimal, so a NULL in any of these
                    ' columns raises an exception that ends the loop through the Catch below.
                    Dim wj0011 As Decimal = dr1("tb1_J0011")
                    Dim wj0012 As Decimal = dr1("tb1_J0012")
                    Dim wj0015 As Decimal = dr1("tb1_J0015")
                    Dim wj0016 As Decimal = dr1("tb1_J0016")
                    Dim wj0017 As Decimal = dr1("tb1_J0017")
                    ' These figures come from the JISY08KF732 row with the same NENDO, TCD, HCD
                    ' and KBN. The …08 and …09 values feed the subtotals and are also written
                    ' back, while the …01 to …06 values fetched in the UPDATE are only copied.
                    Dim w_j1508 As Decimal = Refer2("JISY08KF732", "J1508", "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "KBN" & " = '" & wkbn16 & "'", "")
                    Dim w_j1509 As Decimal = Refer2("JISY08KF732", "J1509", "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "KBN" & " = '" & wkbn16 & "'", "")
                    Dim wj0031 As Decimal = dr1("tb1_J0031")
                    Dim wj0032 As Decimal = dr1("tb1_J0032")
                    Dim wj0035 As Decimal = dr1("tb1_J0035")
                    Dim wj0036 As Decimal = dr1("tb1_J0036")
                    Dim wj0037 As Decimal = dr1("tb1_J0037")
                    Dim w_j2508 As Decimal = Refer2("JISY08KF732", "J2508", "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "KBN" & " = '" & wkbn16 & "'", "")
                    Dim w_j2509 As Decimal = Refer2("JISY08KF732", "J2509", "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "KBN" & " = '" & wkbn16 & "'", "")
                    Dim wj0051 As Decimal = dr1("tb1_J0051")
                    Dim wj0052 As Decimal = dr1("tb1_J0052")
                    Dim wj0055 As Decimal = dr1("tb1_J0055")
                    Dim wj0056 As Decimal = dr1("tb1_J0056")
                    Dim wj0057 As Decimal = dr1("tb1_J0057")
                    Dim wj0071 As Decimal = dr1("tb1_J0071")
                    Dim wj0072 As Decimal = dr1("tb1_J0072")
                    Dim wj0075 As Decimal = dr1("tb1_J0075")
                    Dim wj0076 As Decimal = dr1("tb1_J0076")
                    Dim w_j3508 As Decimal = Refer2("JISY08KF732", "J3508", "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "KBN" & " = '" & wkbn16 & "'", "")
                    Dim w_j3509 As Decimal = Refer2("JISY08KF732", "J3509", "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "KBN" & " = '" & wkbn16 & "'", "")
                    Dim wj0091 As Decimal = dr1("tb1_J0091")
                    Dim wj0092 As Decimal = dr1("tb1_J0092")
                    Dim wj0095 As Decimal = dr1("tb1_J0095")
                    Dim wj0096 As Decimal = dr1("tb1_J0096")
                    Dim w_j4508 As Decimal = Refer2("JISY08KF732", "J4508", "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "KBN" & " = '" & wkbn16 & "'", "")
                    Dim w_j4509 As Decimal = Refer2("JISY08KF732", "J4509", "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "KBN" & " = '" & wkbn16 & "'", "")
                    Dim wj0111 As Decimal = dr1("tb1_J0111")
                    Dim wj0112 As Decimal = dr1("tb1_J0112")
                    Dim wj0115 As Decimal = dr1("tb1_J0115")
                    Dim wj0116 As Decimal = dr1("tb1_J0116")

                    Dim wj0131 As Decimal = dr1("tb1_J0131")
                    Dim wj0132 As Decimal = dr1("tb1_J0132")
                    Dim wj0135 As Decimal = dr1("tb1_J0135")
                    Dim wj0136 As Decimal = dr1("tb1_J0136")

                    Dim wj0141 As Decimal = dr1("tb1_J0141")
                    Dim wj0142 As Decimal = dr1("tb1_J0142")
                    Dim wj0145 As Decimal = dr1("tb1_J0145")
                    Dim wj0146 As Decimal = dr1("tb1_J0146")
                    Dim wj0147 As Decimal = dr1("tb1_J0147")

                    Dim wj0161 As Decimal = dr1("tb1_J0161")
                    Dim wj0162 As Decimal = dr1("tb1_J0162")
                    Dim wj0165 As Decimal = dr1("tb1_J0165")
                    Dim wj0166 As Decimal = dr1("tb1_J0166")
                    Dim wj0171 As Decimal = dr1("tb1_J0171")
                    Dim wj0172 As Decimal = dr1("tb1_J0172")
                    Dim wj0175 As Decimal = dr1("tb1_J0175")
                    Dim wj0176 As Decimal = dr1("tb1_J0176")
                    Dim wj0177 As Decimal = dr1("tb1_J0177")

                    ' One rate per row, looked up in 基礎率 by the row's year and 区分コード 13. It is
                    ' written to J0001 and scales J0139 and J0169.
                    Dim w_基礎率 As Decimal = Refer2("基礎率", "率", "年度 = '" & wnendo & "'" & " And " & "区分コード = 13", "")

                    ' The groups share one shape: the …8 figure is the …1 column minus the …5
                    ' column. The …9 figure is built from the …2 and …7 columns or from a rounded
                    ' share of the …8 figure.
                    Dim wj0018 As Decimal = wj0011 - wj0015
                    Dim wj0019 As Decimal = wj0012 + wj0017
                    Dim wj0038 As Decimal = wj0031 - wj0035
                    ' Eight tenths of J0038 is rounded to a whole number with ROUND_DOWN before
                    ' J0037 is added. For example, J0038 = 1234 gives 987.2, kept as 987, so J0037
                    ' = 50 makes J0039 = 1037.
                    Dim wj0039 As Decimal = _common.Round(wj0038 * 8 / 10, 0, enmRoundType.ROUND_DOWN) + wj0037
                    Dim wj0058 As Decimal = wj0051 - wj0055
                    Dim wj0059 As Decimal = _common.Round(wj0058 * 8 / 10, 0, enmRoundType.ROUND_DOWN) + wj0057
                    ' First subtotal pair: the results of the J0011, J0031 and J0051 groups plus
                    ' the JISY08KF732 figures J1508/J1509 and J2508/J2509 placed between them.
                    Dim wj0061 As Decimal = wj0018 + w_j1508 + wj0038 + w_j2508 + wj0058
                    Dim wj0062 As Decimal = wj0019 + w_j1509 + wj0039 + w_j2509 + wj0059


                    Dim wj0078 As Decimal = wj0071 - wj0075
                    ' Here the …9 figure is J0072 unchanged, with no …7 column added as in wj0019;
                    ' wj0099 and wj0119 follow the same rule.
                    Dim wj0079 As Decimal = wj0072

                    Dim wj0098 As Decimal = wj0091 - wj0095
                    Dim wj0099 As Decimal = wj0092

                    Dim wj0118 As Decimal = wj0111 - wj0115
                    Dim wj0119 As Decimal = wj0112

                    ' Second subtotal pair, built like J0061/J0062 from the J0071, J0091 and J0111
                    ' groups with J3508/J3509 and J4508/J4509.
                    Dim wj0121 As Decimal = wj0078 + w_j3508 + wj0098 + w_j4508 + wj0118
                    Dim wj0122 As Decimal = wj0079 + w_j3509 + wj0099 + w_j4509 + wj0119

                    Dim wj0138 As Decimal = wj0131 - wj0135
                    ' The two parts are rounded down separately and then added, so a fraction is
                    ' dropped from each. With J0138 = 1007 and a rate of 0.1, this gives 805.6→805
                    ' plus 100.7→100, so 905.
                    Dim wj0139 As Decimal = _common.Round(wj0138 * 8 / 10, 0, enmRoundType.ROUND_DOWN) + _common.Round(wj0138 * w_基礎率, 0, enmRoundType.ROUND_DOWN)

                    Dim wj0148 As Decimal = wj0141 - wj0145
                    ' J0147 is added to J0142 directly, with no rounding step, the same shape as
                    ' J0019 and J0179.
                    Dim wj0149 As Decimal = wj0142 + wj0147

                    Dim wj0151 As Decimal = wj0138 + wj0148
                    Dim wj0152 As Decimal = wj0139 + wj0149

                    Dim wj0168 As Decimal = wj0161 - wj0165
                    ' The factor 0.8 plus the rate is applied first and rounded once; 0.8 is a
                    ' Double literal, so the product is a Double expression. With J0168 = 1007 and
                    ' a rate of 0.1, the result is 906.3→906, one more than the J0139 method gives
                    ' for the same input.
                    Dim wj0169 As Decimal = _common.Round(wj0168 * (0.8 + w_基礎率), 0, enmRoundType.ROUND_DOWN)

                    Dim wj0178 As Decimal = wj0171 - wj0175
                    Dim wj0179 As Decimal = wj0172 + wj0177

                    Dim wj0181 As Decimal = wj0168 + wj0178
                    Dim wj0182 As Decimal = wj0169 + wj0179

                    ' The grand totals add the four subtotal pairs J0061/J0062, J0121/J0122,
                    ' J0151/J0152 and J0181/J0182.
                    Dim wj0191 As Decimal = wj0061 + wj0121 + wj0151 + wj0181
                    Dim wj0192 As Decimal = wj0062 + wj0122 + wj0152 + wj0182

                    ' SQLtxt is reused for the per-row UPDATE, since the reader already holds the
                    ' select's results. The UPDATE changes none of NENDO, TCD, HCD or KBN, so rows
                    ' still to be read keep matching the select's filter.
                    SQLtxt = "UPDATE JISY08K7 SET "
                    SQLtxt &= " J0001 =  " & w_基礎率
                    ' & binds more loosely than -, so the four-way difference is computed as a
                    ' Decimal first and then appended. Every …3 column below works the same way.
                    SQLtxt &= ",J0013 =  " & wj0011 - wj0012 - wj0015 - wj0016
                    SQLtxt &= ",J0018 =  " & wj0018
                    SQLtxt &= ",J0019 =  " & wj0019
                    ' J0021, J0022, J0023, J0025, J0026 and J0027 take J1501 to J1506 in that
                    ' order. Each comes from its own Refer2 call with the same condition.
                    SQLtxt &= ",J0021 =  " & Refer2("JISY08KF732", "J1501", "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "KBN" & " = '" & wkbn16 & "'", "")
                    SQLtxt &= ",J0022 =  " & Refer2("JISY08KF732", "J1502", "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "KBN" & " = '" & wkbn16 & "'", "")
                    SQLtxt &= ",J0023 =  " & Refer2("JISY08KF732", "J1503", "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "KBN" & " = '" & wkbn16 & "'", "")
                    SQLtxt &= ",J0025 =  " & Refer2("JISY08KF732", "J1504", "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "KBN" & " = '" & wkbn16 & "'", "")
                    SQLtxt &= ",J0026 =  " & Refer2("JISY08KF732", "J1505", "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "KBN" & " = '" & wkbn16 & "'", "")
                    SQLtxt &= ",J0027 =  " & Refer2("JISY08KF732", "J1506", "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "KBN" & " = '" & wkbn16 & "'", "")
                    ' J0028 and J0029 reuse the values fetched above, so the stored figures match
                    ' what went into J0061 and J0062.
                    SQLtxt &= ",J0028 =  " & w_j1508
                    SQLtxt &= ",J0029 =  " & w_j1509

                    SQLtxt &= ",J0033 =  " & wj0031 - wj0032 - wj0035 - wj0036
                    SQLtxt &= ",J0038 =  " & wj0038
                    SQLtxt &= ",J0039 =  " & wj0039
                    SQLtxt &= ",J0041 =  " & Refer2("JISY08KF732", "J2501", "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "KBN" & " = '" & wkbn16 & "'", "")
                    SQLtxt &= ",J0042 =  " & Refer2("JISY08KF732", "J2502", "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "KBN" & " = '" & wkbn16 & "'", "")
                    SQLtxt &= ",J0043 =  " & Refer2("JISY08KF732", "J2503", "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "KBN" & " = '" & wkbn16 & "'", "")
                    SQLtxt &= ",J0045 =  " & Refer2("JISY08KF732", "J2504", "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "KBN" & " = '" & wkbn16 & "'", "")
                    SQLtxt &= ",J0046 =  " & Refer2("JISY08KF732", "J2505", "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "KBN" & " = '" & wkbn16 & "'", "")
                    SQLtxt &= ",J0047 =  " & Refer2("JISY08KF732", "J2506", "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "KBN" & " = '" & wkbn16 & "'", "")
                    SQLtxt &= ",J0048 =  " & w_j2508
                    SQLtxt &= ",J0049 =  " & w_j2509

                    SQLtxt &= ",J0053 =  " & wj0051 - wj0052 - wj0055 - wj0056
                    SQLtxt &= ",J0058 =  " & wj0058
                    SQLtxt &= ",J0059 =  " & wj0059
                    SQLtxt &= ",J0061 =  " & wj0061
                    SQLtxt &= ",J0062 =  " & wj0062
                    ' J0063 is always written as 0, and so is J0123 below.
                    SQLtxt &= ",J0063 =  " & 0


                    SQLtxt &= ",J0073 =  " & wj0071 - wj0072 - wj0075 - wj0076
                    SQLtxt &= ",J0078 =  " & wj0078
                    SQLtxt &= ",J0079 =  " & wj0079

                    ' J0081, J0082, J0083, J0085 and J0086 take J3501 to J3505 in that order, from
                    ' the same JISY08KF732 row.
                    SQLtxt &= ",J0081 =  " & Refer2("JISY08KF732", "J3501", "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "KBN" & " = '" & wkbn16 & "'", "")
                    SQLtxt &= ",J0082 =  " & Refer2("JISY08KF732", "J3502", "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "KBN" & " = '" & wkbn16 & "'", "")
                    SQLtxt &= ",J0083 =  " & Refer2("JISY08KF732", "J3503", "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "KBN" & " = '" & wkbn16 & "'", "")
                    SQLtxt &= ",J0085 =  " & Refer2("JISY08KF732", "J3504", "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "KBN" & " = '" & wkbn16 & "'", "")
                    SQLtxt &= ",J0086 =  " & Refer2("JISY08KF732", "J3505", "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "KBN" & " = '" & wkbn16 & "'", "")
                    SQLtxt &= ",J0088 =  " & w_j3508
                    SQLtxt &= ",J0089 =  " & w_j3509

                    SQLtxt &= ",J0093 =  " & wj0091 - wj0092 - wj0095 - wj0096
                    SQLtxt &= ",J0098 =  " & wj0098
                    SQLtxt &= ",J0099 =  " & wj0099

                    ' J0101, J0102, J0103, J0105 and J0106 take J4501 to J4505 in the same
                    ' pattern.
                    SQLtxt &= ",J0101 =  " & Refer2("JISY08KF732", "J4501", "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "KBN" & " = '" & wkbn16 & "'", "")
                    SQLtxt &= ",J0102 =  " & Refer2("JISY08KF732", "J4502", "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "KBN" & " = '" & wkbn16 & "'", "")
                    SQLtxt &= ",J0103 =  " & Refer2("JISY08KF732", "J4503", "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "KBN" & " = '" & wkbn16 & "'", "")
                    SQLtxt &= ",J0105 =  " & Refer2("JISY08KF732", "J4504", "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "KBN" & " = '" & wkbn16 & "'", "")
                    SQLtxt &= ",J0106 =  " & Refer2("JISY08KF732", "J4505", "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "KBN" & " = '" & wkbn16 & "'", "")
                    SQLtxt &= ",J0108 =  " & w_j4508
                    SQLtxt &= ",J0109 =  " & w_j4509

                    SQLtxt &= ",J0113 =  " & wj0111 - wj0112 - wj0115 - wj0116
                    SQLtxt &= ",J0118 =  " & wj0118
                    SQLtxt &= ",J0119 =  " & wj0119

                    SQLtxt &= ",J0121 =  " & wj0121
                    SQLtxt &= ",J0122 =  " & wj0122
                    SQLtxt &= ",J0123 =  " & 0


                    SQLtxt &= ",J0133 =  " & wj0131 - wj0132 - wj0135 - wj0136
                    SQLtxt &= ",J0138 =  " & wj0138
                    SQLtxt &= ",J0139 =  " & wj0139

                    SQLtxt &= ",J0143 =  " & wj0141 - wj0142 - wj0145 - wj0146
                    SQLtxt &= ",J0148 =  " & wj0148
                    SQLtxt &= ",J0149 =  " & wj0149

                    SQLtxt &= ",J0151 =  " & wj0151
                    SQLtxt &= ",J0152 =  " & wj0152

                    SQLtxt &= ",J0163 =  " & wj0161 - wj0162 - wj0165 - wj0166
                    SQLtxt &= ",J0168 =  " & wj0168
                    SQLtxt &= ",J0169 =  " & wj0169


                    SQLtxt &= ",J0173 =  " & wj0171 - wj0172 - wj0175 - wj0176
                    SQLtxt &= ",J0178 =  " & wj0178
                    SQLtxt &= ",J0179 =  " & wj0179

                    SQLtxt &= ",J0181 =  " & wj0181
                    SQLtxt &= ",J0182 =  " & wj0182


                    SQLtxt &= ",J0191 =  " & wj0191
                    SQLtxt &= ",J0192 =  " & wj0192
                    ' This is the ratio of the grand totals, rounded with ROUND_OFF to 8 decimals.
                    ' A J0191 of zero writes 0 instead of dividing. For example, J0192 = 300 and
                    ' J0191 = 400 give 0.75.
                    SQLtxt &= ",J0193 =  " & If(wj0191 = 0, 0, _common.Round(wj0192 / wj0191, 8, enmRoundType.ROUND_OFF))

                    ' PKSEQ from the current reader row keys the UPDATE to that row.
                    SQLtxt &= " where PKSEQ = " & dr1("tb1_PKSEQ") & ";"
                    ' Runs once per row inside the loop, so an exception here stops the later
                    ' rows; this method does not undo rows already updated.
                    _database.ExecuteSql(SQLtxt)

                End While
            End If

            ' Reached only after the loop finishes without an exception.
            w_bool = True

        Catch ex As Exception
            ' The method name is prefixed to the message and the original exception is kept as
            ' InnerException.
            Throw New Exception("J070326更 " & ex.Message, ex)
        Finally
            ' Runs on both success and failure; dr1 stays Nothing when ExecuteSql2 throws.
            If dr1 IsNot Nothing Then dr1.Dispose()
        End Try
        ' Always True at this point, because every failure leaves through the Throw above.
        Return w_bool
    End Function

End Class
