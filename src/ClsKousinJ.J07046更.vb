' Recalculates the derived total, difference and ratio columns of JISY0834 rows for one fiscal
' year and prefecture. J07046更 selects the rows, reads their base amounts, and fetches further
' amounts from JISY08F42B through Refer2, keyed on each row's NENDO, TCD and HCD. It also fetches
' one rate from 基礎率 through Refer2 and combines it with fixed 8/10 factors. It then writes every
' result back with one UPDATE per row, keyed on PKSEQ. The selection depends on the class members
' FiscalYear, PrefectureNumber and InsurerNumber, and the reads and writes go through the class
' members _database and _common.
Partial Public Class ClsKousinJ
    ''' <summary>
    ''' gikbn1 chooses the insurer scope. With 0, only rows whose HCD equals InsurerNumber are
    ''' chosen. With 1, rows are chosen whose insurer has SEL = 1 in 保険者マスタ. Any other value
    ''' satisfies neither branch, so no row is chosen and the function still returns True. A failure
    ''' surfaces as a thrown exception rather than as a False result.
    ''' </summary>
    Public Function J07046更(ByVal gikbn1 As Integer) As Boolean
        ' Starts as Nothing so the Finally block disposes the reader only if ExecuteSql2 actually
        ' returned one.
        Dim sdr As Odbc.OdbcDataReader = Nothing
        J07046更 = False
        ' Every column gets a tb1_ alias, and the loop below reads values only through these
        ' aliases. Renaming an alias therefore means changing the matching sdr("tb1_...") lookup
        ' too.
        Dim sSql As String = "select "
        sSql += " tb1.PKSEQ as tb1_PKSEQ"
        sSql += ",tb1.NENDO as tb1_NENDO"
        sSql += ",tb1.TUKI as tb1_TUKI"
        sSql += ",tb1.TCD as tb1_TCD"
        sSql += ",tb1.HCD as tb1_HCD"
        sSql += ",tb1.DIV as tb1_DIV"
        sSql += ",tb1.CHKKEY as tb1_CHKKEY"
        sSql += ",tb1.J0001 as tb1_J0001"
        sSql += ",tb1.J0011 as tb1_J0011"
        sSql += ",tb1.J0012 as tb1_J0012"
        sSql += ",tb1.J0013 as tb1_J0013"
        sSql += ",tb1.J0015 as tb1_J0015"
        sSql += ",tb1.J0016 as tb1_J0016"
        sSql += ",tb1.J0017 as tb1_J0017"
        sSql += ",tb1.J0018 as tb1_J0018"
        sSql += ",tb1.J0019 as tb1_J0019"
        sSql += ",tb1.J0021 as tb1_J0021"
        sSql += ",tb1.J0022 as tb1_J0022"
        sSql += ",tb1.J0023 as tb1_J0023"
        sSql += ",tb1.J0025 as tb1_J0025"
        sSql += ",tb1.J0026 as tb1_J0026"
        sSql += ",tb1.J0027 as tb1_J0027"
        sSql += ",tb1.J0028 as tb1_J0028"
        sSql += ",tb1.J0029 as tb1_J0029"
        sSql += ",tb1.J0031 as tb1_J0031"
        sSql += ",tb1.J0032 as tb1_J0032"
        sSql += ",tb1.J0033 as tb1_J0033"
        sSql += ",tb1.J0035 as tb1_J0035"
        sSql += ",tb1.J0036 as tb1_J0036"
        sSql += ",tb1.J0037 as tb1_J0037"
        sSql += ",tb1.J0038 as tb1_J0038"
        sSql += ",tb1.J0039 as tb1_J0039"
        sSql += ",tb1.J0041 as tb1_J0041"
        sSql += ",tb1.J0042 as tb1_J0042"
        sSql += ",tb1.J0043 as tb1_J0043"
        sSql += ",tb1.J0045 as tb1_J0045"
        sSql += ",tb1.J0046 as tb1_J0046"
        sSql += ",tb1.J0047 as tb1_J0047"
        sSql += ",tb1.J0048 as tb1_J0048"
        sSql += ",tb1.J0049 as tb1_J0049"
        sSql += ",tb1.J0051 as tb1_J0051"
        sSql += ",tb1.J0052 as tb1_J0052"
        sSql += ",tb1.J0053 as tb1_J0053"
        sSql += ",tb1.J0055 as tb1_J0055"
        sSql += ",tb1.J0056 as tb1_J0056"
        sSql += ",tb1.J0057 as tb1_J0057"
        sSql += ",tb1.J0058 as tb1_J0058"
        sSql += ",tb1.J0059 as tb1_J0059"
        sSql += ",tb1.J0061 as tb1_J0061"
        sSql += ",tb1.J0062 as tb1_J0062"
        sSql += ",tb1.J0071 as tb1_J0071"
        sSql += ",tb1.J0072 as tb1_J0072"
        sSql += ",tb1.J0073 as tb1_J0073"
        sSql += ",tb1.J0075 as tb1_J0075"
        sSql += ",tb1.J0076 as tb1_J0076"
        sSql += ",tb1.J0078 as tb1_J0078"
        sSql += ",tb1.J0079 as tb1_J0079"
        sSql += ",tb1.J0081 as tb1_J0081"
        sSql += ",tb1.J0082 as tb1_J0082"
        sSql += ",tb1.J0083 as tb1_J0083"
        sSql += ",tb1.J0085 as tb1_J0085"
        sSql += ",tb1.J0086 as tb1_J0086"
        sSql += ",tb1.J0088 as tb1_J0088"
        sSql += ",tb1.J0089 as tb1_J0089"
        sSql += ",tb1.J0091 as tb1_J0091"
        sSql += ",tb1.J0092 as tb1_J0092"
        sSql += ",tb1.J0093 as tb1_J0093"
        sSql += ",tb1.J0095 as tb1_J0095"
        sSql += ",tb1.J0096 as tb1_J0096"
        sSql += ",tb1.J0098 as tb1_J0098"
        sSql += ",tb1.J0099 as tb1_J0099"
        sSql += ",tb1.J0101 as tb1_J0101"
        sSql += ",tb1.J0102 as tb1_J0102"
        sSql += ",tb1.J0103 as tb1_J0103"
        sSql += ",tb1.J0105 as tb1_J0105"
        sSql += ",tb1.J0106 as tb1_J0106"
        sSql += ",tb1.J0108 as tb1_J0108"
        sSql += ",tb1.J0109 as tb1_J0109"
        sSql += ",tb1.J0111 as tb1_J0111"
        sSql += ",tb1.J0112 as tb1_J0112"
        sSql += ",tb1.J0113 as tb1_J0113"
        sSql += ",tb1.J0115 as tb1_J0115"
        sSql += ",tb1.J0116 as tb1_J0116"
        sSql += ",tb1.J0118 as tb1_J0118"
        sSql += ",tb1.J0119 as tb1_J0119"
        sSql += ",tb1.J0121 as tb1_J0121"
        sSql += ",tb1.J0122 as tb1_J0122"
        sSql += ",tb1.J0131 as tb1_J0131"
        sSql += ",tb1.J0132 as tb1_J0132"
        sSql += ",tb1.J0133 as tb1_J0133"
        sSql += ",tb1.J0135 as tb1_J0135"
        sSql += ",tb1.J0136 as tb1_J0136"
        sSql += ",tb1.J0137 as tb1_J0137"
        sSql += ",tb1.J0138 as tb1_J0138"
        sSql += ",tb1.J0139 as tb1_J0139"
        sSql += ",tb1.J0141 as tb1_J0141"
        sSql += ",tb1.J0142 as tb1_J0142"
        sSql += ",tb1.J0143 as tb1_J0143"
        sSql += ",tb1.J0145 as tb1_J0145"
        sSql += ",tb1.J0146 as tb1_J0146"
        sSql += ",tb1.J0147 as tb1_J0147"
        sSql += ",tb1.J0148 as tb1_J0148"
        sSql += ",tb1.J0149 as tb1_J0149"
        sSql += ",tb1.J0151 as tb1_J0151"
        sSql += ",tb1.J0152 as tb1_J0152"
        sSql += ",tb1.J0161 as tb1_J0161"
        sSql += ",tb1.J0162 as tb1_J0162"
        sSql += ",tb1.J0163 as tb1_J0163"
        sSql += ",tb1.J0165 as tb1_J0165"
        sSql += ",tb1.J0166 as tb1_J0166"
        sSql += ",tb1.J0167 as tb1_J0167"
        sSql += ",tb1.J0168 as tb1_J0168"
        sSql += ",tb1.J0169 as tb1_J0169"
        sSql += ",tb1.J0171 as tb1_J0171"
        sSql += ",tb1.J0172 as tb1_J0172"
        sSql += ",tb1.J0173 as tb1_J0173"
        sSql += ",tb1.J0175 as tb1_J0175"
        sSql += ",tb1.J0176 as tb1_J0176"
        sSql += ",tb1.J0177 as tb1_J0177"
        sSql += ",tb1.J0178 as tb1_J0178"
        sSql += ",tb1.J0179 as tb1_J0179"
        sSql += ",tb1.J0181 as tb1_J0181"
        sSql += ",tb1.J0182 as tb1_J0182"
        sSql += ",tb1.J0191 as tb1_J0191"
        sSql += ",tb1.J0192 as tb1_J0192"
        sSql += ",tb1.J0193 as tb1_J0193"
        sSql += " from JISY0834 as tb1"
        ' Values are concatenated straight into the text. NENDO is quoted as a string, while TCD
        ' and HCD are written unquoted as numbers. gikbn1 becomes a literal, so with gikbn1 = 0
        ' the test "0 = 0" enables the InsurerNumber branch and "0= 1" disables the 保険者マスタ branch.
        ' The scalar subquery must yield at most one SEL per TCD/HCD. The 001 and 299 bounds are
        ' compared numerically, so they act as 1 and 299.
        sSql += "  where tb1.NENDO =  '" & FiscalYear & "' " _
                  & " and  tb1.TCD =  " & PrefectureNumber _
                  & "  and  ((tb1.HCD =  " & InsurerNumber _
                  & "  and   " & gikbn1 & " = 0)" _
                  & " or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1" _
                  & "  and   " & gikbn1 & "= 1))" _
                  & "  and  tb1.HCD between 001 and 299 "


        Try
            ' The reader stays open for the whole loop, while each row's UPDATE is sent through
            ' _database.ExecuteSql.
            sdr = _database.ExecuteSql2(sSql)
            ' With no matching rows the loop is skipped, and the function still reaches the True
            ' assignment.
            If sdr.HasRows Then
                Do While sdr.Read()

                    ' Converted to Date because this value is what 225 concatenates into the 基礎率
                    ' filter. Its text there therefore comes from VB's Date-to-String conversion,
                    ' whereas the JISY08F42B filters concatenate the raw reader value.
                    Dim tb01_nendo As Date = CType(sdr("tb1_NENDO"), Date)
                    ' CType of a NULL column (DBNull) to Decimal throws InvalidCastException. The
                    ' Catch block then wraps it, so one NULL amount aborts the remaining rows.
                    Dim tb01_J0011 As Decimal = CType(sdr("tb1_J0011"), Decimal)
                    Dim tb01_J0012 As Decimal = CType(sdr("tb1_J0012"), Decimal)
                    Dim tb01_J0015 As Decimal = CType(sdr("tb1_J0015"), Decimal)
                    Dim tb01_J0016 As Decimal = CType(sdr("tb1_J0016"), Decimal)
                    Dim tb01_J0017 As Decimal = CType(sdr("tb1_J0017"), Decimal)
                    ' Each of these JISY08F42B lookups filters on the current row's NENDO, TCD and
                    ' HCD. The x508/x509 values are kept in variables because each feeds both its
                    ' own target column (J0028/J0029 and so on) and a subtotal (J0061/J0062 or
                    ' J0121/J0122).
                    Dim J01_J1508 As Decimal = Refer2("JISY08F42B", "J1508", "NENDO = '" & sdr("tb1_NENDO") & "'" _
                                                        & " And " & "TCD" & " = " & sdr("tb1_TCD") _
                                                        & " And " & "HCD" & " = " & sdr("tb1_HCD"), "")
                    Dim J01_J1509 As Decimal = Refer2("JISY08F42B", "J1509", "NENDO = '" & sdr("tb1_NENDO") & "'" _
                                                        & " And " & "TCD" & " = " & sdr("tb1_TCD") _
                                                        & " And " & "HCD" & " = " & sdr("tb1_HCD"), "")


                    ' Base amounts of the J003x block. Its x9 result is rounded to 8/10 at 230,
                    ' unlike the J001x block.
                    Dim tb01_J0031 As Decimal = CType(sdr("tb1_J0031"), Decimal)
                    Dim tb01_J0032 As Decimal = CType(sdr("tb1_J0032"), Decimal)
                    Dim tb01_J0035 As Decimal = CType(sdr("tb1_J0035"), Decimal)
                    Dim tb01_J0036 As Decimal = CType(sdr("tb1_J0036"), Decimal)
                    Dim tb01_J0037 As Decimal = CType(sdr("tb1_J0037"), Decimal)
                    Dim J01_J2508 As Decimal = Refer2("JISY08F42B", "J2508", "NENDO = '" & sdr("tb1_NENDO") & "'" _
                                                      & " And " & "TCD" & " = " & sdr("tb1_TCD") _
                                                      & " And " & "HCD" & " = " & sdr("tb1_HCD"), "")
                    Dim J01_J2509 As Decimal = Refer2("JISY08F42B", "J2509", "NENDO = '" & sdr("tb1_NENDO") & "'" _
                                                      & " And " & "TCD" & " = " & sdr("tb1_TCD") _
                                                      & " And " & "HCD" & " = " & sdr("tb1_HCD"), "")


                    ' Base amounts of the J005x block, which follows the J003x rule, and of the
                    ' J007x block, whose x9 result is just J0072.
                    Dim tb01_J0051 As Decimal = CType(sdr("tb1_J0051"), Decimal)
                    Dim tb01_J0052 As Decimal = CType(sdr("tb1_J0052"), Decimal)
                    Dim tb01_J0055 As Decimal = CType(sdr("tb1_J0055"), Decimal)
                    Dim tb01_J0056 As Decimal = CType(sdr("tb1_J0056"), Decimal)
                    Dim tb01_J0057 As Decimal = CType(sdr("tb1_J0057"), Decimal)
                    Dim tb01_J0071 As Decimal = CType(sdr("tb1_J0071"), Decimal)
                    Dim tb01_J0072 As Decimal = CType(sdr("tb1_J0072"), Decimal)
                    Dim tb01_J0075 As Decimal = CType(sdr("tb1_J0075"), Decimal)
                    Dim tb01_J0076 As Decimal = CType(sdr("tb1_J0076"), Decimal)
                    Dim J01_J3508 As Decimal = Refer2("JISY08F42B", "J3508", "NENDO = '" & sdr("tb1_NENDO") & "'" _
                                                      & " And " & "TCD" & " = " & sdr("tb1_TCD") _
                                                      & " And " & "HCD" & " = " & sdr("tb1_HCD"), "")
                    Dim J01_J3509 As Decimal = Refer2("JISY08F42B", "J3509", "NENDO = '" & sdr("tb1_NENDO") & "'" _
                                                      & " And " & "TCD" & " = " & sdr("tb1_TCD") _
                                                      & " And " & "HCD" & " = " & sdr("tb1_HCD"), "")

                    ' Base amounts of the J009x block, which has the same shape as J007x, with x9
                    ' equal to J0092.
                    Dim tb01_J0091 As Decimal = CType(sdr("tb1_J0091"), Decimal)
                    Dim tb01_J0092 As Decimal = CType(sdr("tb1_J0092"), Decimal)
                    Dim tb01_J0095 As Decimal = CType(sdr("tb1_J0095"), Decimal)
                    Dim tb01_J0096 As Decimal = CType(sdr("tb1_J0096"), Decimal)
                    Dim J01_J4508 As Decimal = Refer2("JISY08F42B", "J4508", "NENDO = '" & sdr("tb1_NENDO") & "'" _
                                                               & " And " & "TCD" & " = " & sdr("tb1_TCD") _
                                                               & " And " & "HCD" & " = " & sdr("tb1_HCD"), "")
                    Dim J01_J4509 As Decimal = Refer2("JISY08F42B", "J4509", "NENDO = '" & sdr("tb1_NENDO") & "'" _
                                                               & " And " & "TCD" & " = " & sdr("tb1_TCD") _
                                                               & " And " & "HCD" & " = " & sdr("tb1_HCD"), "")


                    ' Base amounts of the J011x, J013x, J014x, J016x and J017x blocks. Only J013x
                    ' and J016x use the rate from 225.
                    Dim tb01_J0111 As Decimal = CType(sdr("tb1_J0111"), Decimal)
                    Dim tb01_J0112 As Decimal = CType(sdr("tb1_J0112"), Decimal)
                    Dim tb01_J0115 As Decimal = CType(sdr("tb1_J0115"), Decimal)
                    Dim tb01_J0116 As Decimal = CType(sdr("tb1_J0116"), Decimal)
                    Dim tb01_J0131 As Decimal = CType(sdr("tb1_J0131"), Decimal)
                    Dim tb01_J0132 As Decimal = CType(sdr("tb1_J0132"), Decimal)
                    Dim tb01_J0135 As Decimal = CType(sdr("tb1_J0135"), Decimal)
                    Dim tb01_J0136 As Decimal = CType(sdr("tb1_J0136"), Decimal)
                    Dim tb01_J0141 As Decimal = CType(sdr("tb1_J0141"), Decimal)
                    Dim tb01_J0142 As Decimal = CType(sdr("tb1_J0142"), Decimal)
                    Dim tb01_J0145 As Decimal = CType(sdr("tb1_J0145"), Decimal)
                    Dim tb01_J0146 As Decimal = CType(sdr("tb1_J0146"), Decimal)
                    Dim tb01_J0147 As Decimal = CType(sdr("tb1_J0147"), Decimal)
                    Dim tb01_J0161 As Decimal = CType(sdr("tb1_J0161"), Decimal)
                    Dim tb01_J0162 As Decimal = CType(sdr("tb1_J0162"), Decimal)
                    Dim tb01_J0165 As Decimal = CType(sdr("tb1_J0165"), Decimal)
                    Dim tb01_J0166 As Decimal = CType(sdr("tb1_J0166"), Decimal)
                    Dim tb01_J0171 As Decimal = CType(sdr("tb1_J0171"), Decimal)
                    Dim tb01_J0172 As Decimal = CType(sdr("tb1_J0172"), Decimal)
                    Dim tb01_J0175 As Decimal = CType(sdr("tb1_J0175"), Decimal)
                    Dim tb01_J0176 As Decimal = CType(sdr("tb1_J0176"), Decimal)
                    Dim tb01_J0177 As Decimal = CType(sdr("tb1_J0177"), Decimal)
                    ' One rate per fiscal year, taken from 基礎率 with 区分コード 09. It is written to
                    ' J0001 and added into the J0139 and J0169 formulas.
                    Dim リレーション0 As Decimal = Refer2("基礎率", "率", "年度 = '" & tb01_nendo & "' And 区分コード = 09", "")

                    ' The block pattern for base n is x8 = n1 − n5. For J001x, J014x and J017x it
                    ' is also x9 = n2 + n7. Example: J0011 = 500 and J0015 = 20 give J0018 = 480.
                    Dim J01_J0018 As Decimal = tb01_J0011 - tb01_J0015
                    Dim J01_J0019 As Decimal = tb01_J0012 + tb01_J0017
                    Dim J01_J0038 As Decimal = tb01_J0031 - tb01_J0035
                    ' Worked example: J0031 = 1000 and J0035 = 1 give J0038 = 999. Then 999 * 8 /
                    ' 10 = 799.2, which becomes 799 with ROUND_DOWN, and J0037 is added. The
                    ' rounded value is formatted with digit grouping and parsed back by CDbl, so
                    ' the round trip relies on the current culture reading its own group
                    ' separator.
                    Dim J01_J0039 As Decimal = CDbl(String.Format("{0:###,###,###,##0}", _common.Round(J01_J0038 * 8 / 10, 0, enmRoundType.ROUND_DOWN))) + tb01_J0037
                    ' Same 8/10 rule as the J003x block, applied to J005x.
                    Dim J01_J0058 As Decimal = tb01_J0051 - tb01_J0055
                    Dim J01_J0059 As Decimal = CDbl(String.Format("{0:###,###,###,##0}", _common.Round(J01_J0058 * 8 / 10, 0, enmRoundType.ROUND_DOWN))) + tb01_J0057
                    ' First subtotal: the three x8 differences of blocks J001x, J003x and J005x,
                    ' plus J1508 and J2508 from JISY08F42B. The line below pairs the matching x9
                    ' values with J1509 and J2509.
                    Dim J01_J0061 As Decimal = J01_J0018 + J01_J1508 + J01_J0038 + J01_J2508 + J01_J0058
                    Dim J01_J0062 As Decimal = J01_J0019 + J01_J1509 + J01_J0039 + J01_J2509 + J01_J0059
                    ' The J007x, J009x and J011x blocks take x9 as n2 alone, with no n7 term and
                    ' no rounding.
                    Dim J01_J0078 As Decimal = tb01_J0071 - tb01_J0075
                    Dim J01_J0079 As Decimal = tb01_J0072
                    Dim J01_J0098 As Decimal = tb01_J0091 - tb01_J0095
                    Dim J01_J0099 As Decimal = tb01_J0092
                    Dim J01_J0118 As Decimal = tb01_J0111 - tb01_J0115
                    Dim J01_J0119 As Decimal = tb01_J0112
                    ' Second subtotal, the same shape as J0061/J0062 but over J007x, J009x and
                    ' J011x, with J3508/J4508 and J3509/J4509.
                    Dim J01_J0121 As Decimal = J01_J0078 + J01_J3508 + J01_J0098 + J01_J4508 + J01_J0118
                    Dim J01_J0122 As Decimal = J01_J0079 + J01_J3509 + J01_J0099 + J01_J4509 + J01_J0119
                    Dim J01_J0138 As Decimal = tb01_J0131 - tb01_J0135
                    ' J0139 is the sum of two parts that are each rounded down separately, not one
                    ' rounding of (0.8 + rate). Example: J0138 = 999 and rate 0.15 give 799 + 149
                    ' = 948. Rounding 949.05 once would give 949.
                    Dim J01_J0139a As Decimal = CDec(String.Format("{0:###,###,###,##0}", _common.Round(J01_J0138 * 8 / 10, 0, enmRoundType.ROUND_DOWN)))
                    Dim J01_J0139b As Decimal = CDec(String.Format("{0:###,###,###,##0}", _common.Round(J01_J0138 * リレーション0, 0, enmRoundType.ROUND_DOWN)))
                    Dim J01_J0139 As Decimal = J01_J0139a + J01_J0139b
                    ' The J014x block uses the plain x9 = n2 + n7 rule.
                    Dim J01_J0148 As Decimal = tb01_J0141 - tb01_J0145
                    Dim J01_J0149 As Decimal = tb01_J0142 + tb01_J0147
                    ' Third subtotal: J013x plus J014x.
                    Dim J01_J0151 As Decimal = J01_J0138 + J01_J0148
                    Dim J01_J0152 As Decimal = J01_J0139 + J01_J0149
                    Dim J01_J0168 As Decimal = tb01_J0161 - tb01_J0165
                    ' Unlike 244, this rounds once over the combined factor (0.8 + rate). Because
                    ' 0.8 is a Double literal, the product is computed in Double before rounding.
                    ' With J0168 = 999 and rate 0.15, 949.05 becomes 949.
                    Dim J01_J0169 As Decimal = CDec(String.Format("{0:###,###,###,##0}", _common.Round(J01_J0168 * (0.8 + リレーション0), 0, enmRoundType.ROUND_DOWN)))
                    Dim J01_J0178 As Decimal = tb01_J0171 - tb01_J0175
                    Dim J01_J0179 As Decimal = tb01_J0172 + tb01_J0177
                    ' Fourth subtotal: J016x plus J017x.
                    Dim J01_J0181 As Decimal = J01_J0168 + J01_J0178
                    Dim J01_J0182 As Decimal = J01_J0169 + J01_J0179
                    ' Grand totals over the four subtotals. They feed J0191, J0192 and the ratio
                    ' J0193.
                    Dim J01_J0191 As Decimal = J01_J0061 + J01_J0121 + J01_J0151 + J01_J0181
                    Dim J01_J0192 As Decimal = J01_J0062 + J01_J0122 + J01_J0152 + J01_J0182

                    ' sSql is reused for the UPDATE, which is safe here because the SELECT text
                    ' was already executed at 144.
                    sSql = "UPDATE JISY0834 SET "

                    sSql += " J0001 =  " & リレーション0
                    ' In VB, & binds more loosely than + and −, so the arithmetic is evaluated
                    ' before concatenation. Replacing & with + would change the meaning. The nx3
                    ' columns (n1 − n2 − n5 − n6) are computed only inline and kept in no
                    ' variable.
                    sSql += ",J0013 =  " & tb01_J0011 - tb01_J0012 - tb01_J0015 - tb01_J0016
                    ' Recomputed inline. This equals J01_J0018, which the subtotal uses, so both
                    ' formulas must change together.
                    sSql += ",J0018 =  " & tb01_J0011 - tb01_J0015
                    sSql += ",J0019 =  " & tb01_J0012 + tb01_J0017
                    ' J0021 through J0027 copy JISY08F42B columns J1501 through J1506 for the same
                    ' NENDO, TCD and HCD. The results are concatenated as Refer2 returns them,
                    ' without passing through a Decimal variable.
                    sSql += ",J0021 =  " & Refer2("JISY08F42B", "J1501", "NENDO = '" & sdr("tb1_NENDO") & "'" _
                                               & " And " & "TCD" & " = " & sdr("tb1_TCD") _
                                               & " And " & "HCD" & " = " & sdr("tb1_HCD"), "")
                    sSql += ",J0022 =  " & Refer2("JISY08F42B", "J1502", "NENDO = '" & sdr("tb1_NENDO") & "'" _
                                               & " And " & "TCD" & " = " & sdr("tb1_TCD") _
                                               & " And " & "HCD" & " = " & sdr("tb1_HCD"), "")

                    sSql += ",J0023 =  " & Refer2("JISY08F42B", "J1503", "NENDO = '" & sdr("tb1_NENDO") & "'" _
                                               & " And " & "TCD" & " = " & sdr("tb1_TCD") _
                                               & " And " & "HCD" & " = " & sdr("tb1_HCD"), "")
                    sSql += ",J0025 =  " & Refer2("JISY08F42B", "J1504", "NENDO = '" & sdr("tb1_NENDO") & "'" _
                                               & " And " & "TCD" & " = " & sdr("tb1_TCD") _
                                               & " And " & "HCD" & " = " & sdr("tb1_HCD"), "")

                    sSql += ",J0026 =  " & Refer2("JISY08F42B", "J1505", "NENDO = '" & sdr("tb1_NENDO") & "'" _
                                               & " And " & "TCD" & " = " & sdr("tb1_TCD") _
                                               & " And " & "HCD" & " = " & sdr("tb1_HCD"), "")
                    sSql += ",J0027 =  " & Refer2("JISY08F42B", "J1506", "NENDO = '" & sdr("tb1_NENDO") & "'" _
                                               & " And " & "TCD" & " = " & sdr("tb1_TCD") _
                                               & " And " & "HCD" & " = " & sdr("tb1_HCD"), "")
                    ' Reuses the values fetched at 154 and 157, so these columns match what went
                    ' into the J0061/J0062 subtotal.
                    sSql += ",J0028 =  " & J01_J1508

                    sSql += ",J0029 =  " & J01_J1509



                    ' J003x block. J0038 is recomputed inline, while J0039 uses the rounded
                    ' variable from 230.
                    sSql += ",J0033 =  " & tb01_J0031 - tb01_J0032 - tb01_J0035 - tb01_J0036
                    sSql += ",J0038 =  " & tb01_J0031 - tb01_J0035
                    sSql += ",J0039 =  " & J01_J0039

                    ' J0041 through J0047 copy J2501 through J2506, following the same pattern as
                    ' the J1501 group.
                    sSql += ",J0041 =  " & Refer2("JISY08F42B", "J2501", "NENDO = '" & sdr("tb1_NENDO") & "'" _
                                               & " And " & "TCD" & " = " & sdr("tb1_TCD") _
                                               & " And " & "HCD" & " = " & sdr("tb1_HCD"), "")
                    sSql += ",J0042 =  " & Refer2("JISY08F42B", "J2502", "NENDO = '" & sdr("tb1_NENDO") & "'" _
                                               & " And " & "TCD" & " = " & sdr("tb1_TCD") _
                                               & " And " & "HCD" & " = " & sdr("tb1_HCD"), "")

                    sSql += ",J0043 =  " & Refer2("JISY08F42B", "J2503", "NENDO = '" & sdr("tb1_NENDO") & "'" _
                                               & " And " & "TCD" & " = " & sdr("tb1_TCD") _
                                               & " And " & "HCD" & " = " & sdr("tb1_HCD"), "")
                    sSql += ",J0045 =  " & Refer2("JISY08F42B", "J2504", "NENDO = '" & sdr("tb1_NENDO") & "'" _
                                               & " And " & "TCD" & " = " & sdr("tb1_TCD") _
                                               & " And " & "HCD" & " = " & sdr("tb1_HCD"), "")

                    sSql += ",J0046 =  " & Refer2("JISY08F42B", "J2505", "NENDO = '" & sdr("tb1_NENDO") & "'" _
                                               & " And " & "TCD" & " = " & sdr("tb1_TCD") _
                                               & " And " & "HCD" & " = " & sdr("tb1_HCD"), "")
                    sSql += ",J0047 =  " & Refer2("JISY08F42B", "J2506", "NENDO = '" & sdr("tb1_NENDO") & "'" _
                                               & " And " & "TCD" & " = " & sdr("tb1_TCD") _
                                               & " And " & "HCD" & " = " & sdr("tb1_HCD"), "")
                    sSql += ",J0048 =  " & J01_J2508

                    sSql += ",J0049 =  " & J01_J2509

                    ' J005x block, with J0059 taken from the rounded variable at 232.
                    sSql += ",J0053 =  " & tb01_J0051 - tb01_J0052 - tb01_J0055 - tb01_J0056
                    sSql += ",J0058 =  " & tb01_J0051 - tb01_J0055
                    sSql += ",J0059 =  " & J01_J0059

                    ' Same expression as J01_J0061, which the grand total at 405 uses. Both places
                    ' must stay in step.
                    sSql += ",J0061 =  " & J01_J0018 + J01_J1508 + J01_J0038 + J01_J2508 + J01_J0058
                    sSql += ",J0062 =  " & J01_J0019 + J01_J1509 + J01_J0039 + J01_J2509 + J01_J0059

                    ' J007x block. J0079 is just J0072.
                    sSql += ",J0073 =  " & tb01_J0071 - tb01_J0072 - tb01_J0075 - tb01_J0076
                    sSql += ",J0078 =  " & tb01_J0071 - tb01_J0075
                    sSql += ",J0079 =  " & tb01_J0072
                    ' J0081 through J0087 copy J3501 through J3506, and J0088/J0089 reuse the
                    ' variables from 184 and 187.
                    sSql += ",J0081 =  " & Refer2("JISY08F42B", "J3501", "NENDO = '" & sdr("tb1_NENDO") & "'" _
                                               & " And " & "TCD" & " = " & sdr("tb1_TCD") _
                                               & " And " & "HCD" & " = " & sdr("tb1_HCD"), "")
                    sSql += ",J0082 =  " & Refer2("JISY08F42B", "J3502", "NENDO = '" & sdr("tb1_NENDO") & "'" _
                                               & " And " & "TCD" & " = " & sdr("tb1_TCD") _
                                               & " And " & "HCD" & " = " & sdr("tb1_HCD"), "")

                    sSql += ",J0083 =  " & Refer2("JISY08F42B", "J3503", "NENDO = '" & sdr("tb1_NENDO") & "'" _
                                               & " And " & "TCD" & " = " & sdr("tb1_TCD") _
                                               & " And " & "HCD" & " = " & sdr("tb1_HCD"), "")
                    sSql += ",J0085 =  " & Refer2("JISY08F42B", "J3504", "NENDO = '" & sdr("tb1_NENDO") & "'" _
                                               & " And " & "TCD" & " = " & sdr("tb1_TCD") _
                                               & " And " & "HCD" & " = " & sdr("tb1_HCD"), "")

                    sSql += ",J0086 =  " & Refer2("JISY08F42B", "J3505", "NENDO = '" & sdr("tb1_NENDO") & "'" _
                                               & " And " & "TCD" & " = " & sdr("tb1_TCD") _
                                               & " And " & "HCD" & " = " & sdr("tb1_HCD"), "")
                    sSql += ",J0088 =  " & J01_J3508

                    sSql += ",J0089 =  " & J01_J3509

                    ' J009x block, with the same shape as J007x.
                    sSql += ",J0093 =  " & tb01_J0091 - tb01_J0092 - tb01_J0095 - tb01_J0096
                    sSql += ",J0098 =  " & tb01_J0091 - tb01_J0095
                    sSql += ",J0099 =  " & tb01_J0092

                    ' J0101 through J0106 copy J4501 through J4506, and J0108/J0109 reuse the
                    ' variables from 195 and 198.
                    sSql += ",J0101 =  " & Refer2("JISY08F42B", "J4501", "NENDO = '" & sdr("tb1_NENDO") & "'" _
                                               & " And " & "TCD" & " = " & sdr("tb1_TCD") _
                                               & " And " & "HCD" & " = " & sdr("tb1_HCD"), "")
                    sSql += ",J0102 =  " & Refer2("JISY08F42B", "J4502", "NENDO = '" & sdr("tb1_NENDO") & "'" _
                                               & " And " & "TCD" & " = " & sdr("tb1_TCD") _
                                               & " And " & "HCD" & " = " & sdr("tb1_HCD"), "")

                    sSql += ",J0103 =  " & Refer2("JISY08F42B", "J4503", "NENDO = '" & sdr("tb1_NENDO") & "'" _
                                               & " And " & "TCD" & " = " & sdr("tb1_TCD") _
                                               & " And " & "HCD" & " = " & sdr("tb1_HCD"), "")
                    sSql += ",J0105 =  " & Refer2("JISY08F42B", "J4504", "NENDO = '" & sdr("tb1_NENDO") & "'" _
                                               & " And " & "TCD" & " = " & sdr("tb1_TCD") _
                                               & " And " & "HCD" & " = " & sdr("tb1_HCD"), "")

                    sSql += ",J0106 =  " & Refer2("JISY08F42B", "J4505", "NENDO = '" & sdr("tb1_NENDO") & "'" _
                                               & " And " & "TCD" & " = " & sdr("tb1_TCD") _
                                               & " And " & "HCD" & " = " & sdr("tb1_HCD"), "")
                    sSql += ",J0108 =  " & J01_J4508

                    sSql += ",J0109 =  " & J01_J4509

                    ' J011x block, with the same shape as J007x.
                    sSql += ",J0113 =  " & tb01_J0111 - tb01_J0112 - tb01_J0115 - tb01_J0116
                    sSql += ",J0118 =  " & tb01_J0111 - tb01_J0115
                    sSql += ",J0119 =  " & tb01_J0112

                    ' Same expressions as J01_J0121 and J01_J0122 at 241 and 242.
                    sSql += ",J0121 =  " & J01_J0078 + J01_J3508 + J01_J0098 + J01_J4508 + J01_J0118
                    sSql += ",J0122 =  " & J01_J0079 + J01_J3509 + J01_J0099 + J01_J4509 + J01_J0119

                    ' J013x block. J0139 is the doubly rounded sum from 244 through 246.
                    sSql += ",J0133 =  " & tb01_J0131 - tb01_J0132 - tb01_J0135 - tb01_J0136
                    sSql += ",J0138 =  " & tb01_J0131 - tb01_J0135
                    sSql += ",J0139 =  " & J01_J0139
                    ' J014x block.
                    sSql += ",J0143 =  " & tb01_J0141 - tb01_J0142 - tb01_J0145 - tb01_J0146
                    sSql += ",J0148 =  " & tb01_J0141 - tb01_J0145
                    sSql += ",J0149 =  " & tb01_J0142 + tb01_J0147

                    ' These must equal J01_J0151 and J01_J0152, which feed 405 and 406.
                    sSql += ",J0151 =  " & J01_J0138 + J01_J0148

                    sSql += ",J0152 =  " & J01_J0139 + J01_J0149

                    ' J016x block. J0169 comes from the single rounding at 252.
                    sSql += ",J0163 =  " & tb01_J0161 - tb01_J0162 - tb01_J0165 - tb01_J0166
                    sSql += ",J0168 =  " & tb01_J0161 - tb01_J0165
                    sSql += ",J0169 =  " & J01_J0169

                    ' J017x block and the fourth subtotal.
                    sSql += ",J0173 =  " & tb01_J0171 - tb01_J0172 - tb01_J0175 - tb01_J0176
                    sSql += ",J0178 =  " & tb01_J0171 - tb01_J0175
                    sSql += ",J0179 =  " & tb01_J0172 + tb01_J0177
                    sSql += ",J0181 =  " & J01_J0168 + J01_J0178
                    sSql += ",J0182 =  " & J01_J0169 + J01_J0179


                    ' Grand totals, built from the variables rather than from the inline
                    ' expressions above.
                    sSql += ",J0191 =  " & J01_J0061 + J01_J0121 + J01_J0151 + J01_J0181
                    sSql += ",J0192 =  " & J01_J0062 + J01_J0122 + J01_J0152 + J01_J0182

                    ' Ratio J0192 / J0191 rounded to 8 places with ROUND_OFF, written with 8
                    ' decimals and no grouping. A zero J0191 writes 0 instead of dividing.
                    ' Example: 1500 / 2000 gives 0.75000000.
                    sSql += ",J0193 =  " & If(J01_J0191 = 0, 0, String.Format("{0:###########0.00000000}", _common.Round(J01_J0192 / J01_J0191, 8, enmRoundType.ROUND_OFF)))

                    ' PKSEQ identifies exactly the row just read, so each UPDATE touches one row.
                    sSql += " where PKSEQ = " & sdr("tb1_PKSEQ") & ";"
                    ' This method opens no transaction of its own. Rows already updated before an
                    ' exception stay as written by this call.
                    _database.ExecuteSql(sSql)
                Loop
            End If
            ' Reached after the loop finishes, including when no rows matched.
            J07046更 = True
        Catch ex As Exception
            ' Prefixes the method name and keeps the original exception as InnerException. Callers
            ' therefore never see a False return from a failure.
            Throw New Exception("J07046更 " & ex.Message, ex)
        Finally
            ' Runs on success and on failure, so the reader is released even when an update
            ' throws.
            If sdr IsNot Nothing Then sdr.Dispose()
        End Try
    End Function

End Class
