' Recomputes derived amounts for selected JISY0912A rows and writes each result back into the same
' row. A single SELECT over JISY0912A picks the rows. For each returned row the loop reads its
' stored amounts, pulls more amounts from JISY09F22A and a rate from 基礎率 through Refer2, builds
' section and grand totals, and sends one UPDATE keyed by PKSEQ. The class members FiscalYear,
' PrefectureNumber and InsurerNumber fill the row filter, so they must hold the intended values
' before the call. The function returns True once every row is written, and any failure comes back
' as an exception instead.
Partial Public Class ClsKousinJ

    Function J08022更(ByVal gikbn1 As Integer) As Boolean

        ' Declared outside the Try so the Finally block can dispose it. It stays Nothing if the
        ' query itself throws, which is why Finally checks it first.
        Dim rs1 As Odbc.OdbcDataReader = Nothing
        Dim jSql As String
        ' Set to True only after all rows are updated. Because the Catch block rethrows, the
        ' function never actually returns False.
        Dim flg As Boolean = False

        Dim updSql As String

        ' The SELECT lists both the input columns the loop reads and the columns it later
        ' overwrites. Each column is aliased with a tb1_ prefix, and the loop must index the
        ' reader by those aliases.
        jSql = "select "

        jSql += " " & "tb1.PKSEQ as tb1_PKSEQ"

        jSql += "," & "tb1.NENDO as tb1_NENDO"
        jSql += "," & "tb1.TUKI as tb1_TUKI"
        jSql += "," & "tb1.TCD as tb1_TCD"
        jSql += "," & "tb1.HCD as tb1_HCD"
        jSql += "," & "tb1.DIV as tb1_DIV"
        jSql += "," & "tb1.CHKKEY as tb1_CHKKEY"

        jSql += "," & "tb1.J0001 as tb1_J0001"
        jSql += "," & "tb1.J0011 as tb1_J0011"
        jSql += "," & "tb1.J0012 as tb1_J0012"
        jSql += "," & "tb1.J0013 as tb1_J0013"
        jSql += "," & "tb1.J0015 as tb1_J0015"
        jSql += "," & "tb1.J0016 as tb1_J0016"
        jSql += "," & "tb1.J0017 as tb1_J0017"
        jSql += "," & "tb1.J0018 as tb1_J0018"
        jSql += "," & "tb1.J0019 as tb1_J0019"
        jSql += "," & "tb1.J0021 as tb1_J0021"
        jSql += "," & "tb1.J0022 as tb1_J0022"
        jSql += "," & "tb1.J0023 as tb1_J0023"
        jSql += "," & "tb1.J0025 as tb1_J0025"
        jSql += "," & "tb1.J0026 as tb1_J0026"
        jSql += "," & "tb1.J0027 as tb1_J0027"
        jSql += "," & "tb1.J0028 as tb1_J0028"
        jSql += "," & "tb1.J0029 as tb1_J0029"
        jSql += "," & "tb1.J0031 as tb1_J0031"
        jSql += "," & "tb1.J0032 as tb1_J0032"
        jSql += "," & "tb1.J0033 as tb1_J0033"
        jSql += "," & "tb1.J0035 as tb1_J0035"
        jSql += "," & "tb1.J0036 as tb1_J0036"
        jSql += "," & "tb1.J0037 as tb1_J0037"
        jSql += "," & "tb1.J0038 as tb1_J0038"
        jSql += "," & "tb1.J0039 as tb1_J0039"
        jSql += "," & "tb1.J0041 as tb1_J0041"
        jSql += "," & "tb1.J0042 as tb1_J0042"
        jSql += "," & "tb1.J0043 as tb1_J0043"
        jSql += "," & "tb1.J0045 as tb1_J0045"
        jSql += "," & "tb1.J0046 as tb1_J0046"
        jSql += "," & "tb1.J0047 as tb1_J0047"
        jSql += "," & "tb1.J0048 as tb1_J0048"
        jSql += "," & "tb1.J0049 as tb1_J0049"
        jSql += "," & "tb1.J0051 as tb1_J0051"
        jSql += "," & "tb1.J0052 as tb1_J0052"
        jSql += "," & "tb1.J0053 as tb1_J0053"
        jSql += "," & "tb1.J0055 as tb1_J0055"
        jSql += "," & "tb1.J0056 as tb1_J0056"
        jSql += "," & "tb1.J0057 as tb1_J0057"
        jSql += "," & "tb1.J0058 as tb1_J0058"
        jSql += "," & "tb1.J0059 as tb1_J0059"
        jSql += "," & "tb1.J0061 as tb1_J0061"
        jSql += "," & "tb1.J0062 as tb1_J0062"
        jSql += "," & "tb1.J0071 as tb1_J0071"
        jSql += "," & "tb1.J0072 as tb1_J0072"
        jSql += "," & "tb1.J0073 as tb1_J0073"
        jSql += "," & "tb1.J0075 as tb1_J0075"
        jSql += "," & "tb1.J0076 as tb1_J0076"
        jSql += "," & "tb1.J0078 as tb1_J0078"
        jSql += "," & "tb1.J0079 as tb1_J0079"
        jSql += "," & "tb1.J0081 as tb1_J0081"
        jSql += "," & "tb1.J0082 as tb1_J0082"
        jSql += "," & "tb1.J0083 as tb1_J0083"
        jSql += "," & "tb1.J0085 as tb1_J0085"
        jSql += "," & "tb1.J0086 as tb1_J0086"
        jSql += "," & "tb1.J0088 as tb1_J0088"
        jSql += "," & "tb1.J0089 as tb1_J0089"
        jSql += "," & "tb1.J0091 as tb1_J0091"
        jSql += "," & "tb1.J0092 as tb1_J0092"
        jSql += "," & "tb1.J0093 as tb1_J0093"
        jSql += "," & "tb1.J0095 as tb1_J0095"
        jSql += "," & "tb1.J0096 as tb1_J0096"
        jSql += "," & "tb1.J0098 as tb1_J0098"
        jSql += "," & "tb1.J0099 as tb1_J0099"
        jSql += "," & "tb1.J0101 as tb1_J0101"
        jSql += "," & "tb1.J0102 as tb1_J0102"
        jSql += "," & "tb1.J0103 as tb1_J0103"
        jSql += "," & "tb1.J0105 as tb1_J0105"
        jSql += "," & "tb1.J0106 as tb1_J0106"
        jSql += "," & "tb1.J0108 as tb1_J0108"
        jSql += "," & "tb1.J0109 as tb1_J0109"
        jSql += "," & "tb1.J0111 as tb1_J0111"
        jSql += "," & "tb1.J0112 as tb1_J0112"
        jSql += "," & "tb1.J0113 as tb1_J0113"
        jSql += "," & "tb1.J0115 as tb1_J0115"
        jSql += "," & "tb1.J0116 as tb1_J0116"
        jSql += "," & "tb1.J0118 as tb1_J0118"
        jSql += "," & "tb1.J0119 as tb1_J0119"
        jSql += "," & "tb1.J0121 as tb1_J0121"
        jSql += "," & "tb1.J0122 as tb1_J0122"
        jSql += "," & "tb1.J0131 as tb1_J0131"
        jSql += "," & "tb1.J0132 as tb1_J0132"
        jSql += "," & "tb1.J0133 as tb1_J0133"
        jSql += "," & "tb1.J0135 as tb1_J0135"
        jSql += "," & "tb1.J0136 as tb1_J0136"
        jSql += "," & "tb1.J0137 as tb1_J0137"
        jSql += "," & "tb1.J0138 as tb1_J0138"
        jSql += "," & "tb1.J0139 as tb1_J0139"
        jSql += "," & "tb1.J0141 as tb1_J0141"
        jSql += "," & "tb1.J0142 as tb1_J0142"
        jSql += "," & "tb1.J0143 as tb1_J0143"
        jSql += "," & "tb1.J0145 as tb1_J0145"
        jSql += "," & "tb1.J0146 as tb1_J0146"
        jSql += "," & "tb1.J0147 as tb1_J0147"
        jSql += "," & "tb1.J0148 as tb1_J0148"
        jSql += "," & "tb1.J0149 as tb1_J0149"
        jSql += "," & "tb1.J0151 as tb1_J0151"
        jSql += "," & "tb1.J0152 as tb1_J0152"
        jSql += "," & "tb1.J0161 as tb1_J0161"
        jSql += "," & "tb1.J0162 as tb1_J0162"
        jSql += "," & "tb1.J0163 as tb1_J0163"
        jSql += "," & "tb1.J0165 as tb1_J0165"
        jSql += "," & "tb1.J0166 as tb1_J0166"
        jSql += "," & "tb1.J0167 as tb1_J0167"
        jSql += "," & "tb1.J0168 as tb1_J0168"
        jSql += "," & "tb1.J0169 as tb1_J0169"
        jSql += "," & "tb1.J0171 as tb1_J0171"
        jSql += "," & "tb1.J0172 as tb1_J0172"
        jSql += "," & "tb1.J0173 as tb1_J0173"
        jSql += "," & "tb1.J0175 as tb1_J0175"
        jSql += "," & "tb1.J0176 as tb1_J0176"
        jSql += "," & "tb1.J0177 as tb1_J0177"
        jSql += "," & "tb1.J0178 as tb1_J0178"
        jSql += "," & "tb1.J0179 as tb1_J0179"
        jSql += "," & "tb1.J0181 as tb1_J0181"
        jSql += "," & "tb1.J0182 as tb1_J0182"
        jSql += "," & "tb1.J0191 as tb1_J0191"
        jSql += "," & "tb1.J0192 as tb1_J0192"
        jSql += "," & "tb1.J0193 as tb1_J0193"

        jSql += " from JISY0912A as tb1"

        ' gikbn1 chooses the insurer scope. With 0, only rows whose HCD equals InsurerNumber
        ' match. With 1, a row matches when its insurer has SEL = 1 in 保険者マスタ for the same TCD and
        ' HCD. Any other value makes both branches false, so no rows come back and the function
        ' returns True having changed nothing. Both branches are further limited to HCD 300
        ' through 887 inclusive, so an InsurerNumber outside that range also selects nothing.
        jSql = jSql & "  where tb1.NENDO =  '" & FiscalYear & "' " &
            " and  tb1.TCD =  " & PrefectureNumber.ToString & " " &
            " and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0)" &
            " or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD) " & " = 1 " & " and   " & gikbn1.ToString & "= 1))" & " " &
            " and  tb1.HCD between 300 and 887 "

        Try
            ' rs1 is read forward only, one row per Read call, and each row's UPDATE is sent while
            ' this reader is still open.
            rs1 = _database.ExecuteSql2(jSql)

            ' When no row matches, the loop is skipped and the function still reports success.
            If rs1.HasRows Then
                While rs1.Read

                    ' NENDO is converted to Date here, and this value is used only to build the
                    ' 基礎率 filter for x7. A DBNull in this column or in any column assigned below
                    ' cannot be converted and throws, which ends the whole run through the Catch
                    ' block.
                    Dim t_nendo As Date = rs1("tb1_NENDO")

                    ' In each group, the first, second, fifth and sixth columns become consecutive
                    ' t_Z values, plus the seventh column where it is read. Here J0011, J0012,
                    ' J0015, J0016 and J0017 become t_Z0001 to t_Z0005.
                    Dim t_Z0001 As Decimal = rs1("tb1_J0011")
                    Dim t_Z0002 As Decimal = rs1("tb1_J0012")
                    Dim t_Z0003 As Decimal = rs1("tb1_J0015")
                    Dim t_Z0004 As Decimal = rs1("tb1_J0016")
                    Dim t_Z0005 As Decimal = rs1("tb1_J0017")
                    ' t_Z0006 and t_Z0007 come from JISY09F22A columns J1508 and J1509, on the row
                    ' with this row's NENDO, TCD and HCD. The same pattern with J25xx, J35xx and
                    ' J45xx follows for the other sections. These values are added into the totals
                    ' and are also written unchanged further down.
                    Dim t_Z0006 As Decimal =
                            Refer2("JISY09F22A", "J1508",
                                "NENDO = '" & rs1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rs1("tb1_TCD") & " And " & "HCD" & " = " & rs1("tb1_HCD"), "")
                    Dim t_Z0007 As Decimal =
                            Refer2("JISY09F22A", "J1509",
                                "NENDO = '" & rs1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rs1("tb1_TCD") & " And " & "HCD" & " = " & rs1("tb1_HCD"), "")

                    ' t_Z0031 to t_Z0035 come from J0031, J0032, J0035, J0036 and J0037 and feed
                    ' temp15E, temp16E and J0033.
                    Dim t_Z0031 As Decimal = rs1("tb1_J0031")
                    Dim t_Z0032 As Decimal = rs1("tb1_J0032")
                    Dim t_Z0033 As Decimal = rs1("tb1_J0035")
                    Dim t_Z0034 As Decimal = rs1("tb1_J0036")
                    Dim t_Z0035 As Decimal = rs1("tb1_J0037")
                    Dim t_Z0036 As Decimal =
                            Refer2("JISY09F22A", "J2508",
                                "NENDO = '" & rs1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rs1("tb1_TCD") & " And " & "HCD" & " = " & rs1("tb1_HCD"), "")
                    Dim t_Z0037 As Decimal =
                            Refer2("JISY09F22A", "J2509",
                                "NENDO = '" & rs1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rs1("tb1_TCD") & " And " & "HCD" & " = " & rs1("tb1_HCD"), "")

                    ' t_Z0051 to t_Z0055 come from the J005x columns and feed the G group the same
                    ' way the E group is fed above.
                    Dim t_Z0051 As Decimal = rs1("tb1_J0051")
                    Dim t_Z0052 As Decimal = rs1("tb1_J0052")
                    Dim t_Z0053 As Decimal = rs1("tb1_J0055")
                    Dim t_Z0054 As Decimal = rs1("tb1_J0056")
                    Dim t_Z0055 As Decimal = rs1("tb1_J0057")
                    ' t_Z0056 to t_Z0059 come from the J007x columns and feed temp15I, temp16I and
                    ' J0073, not the G group they follow.
                    Dim t_Z0056 As Decimal = rs1("tb1_J0071")
                    Dim t_Z0057 As Decimal = rs1("tb1_J0072")
                    Dim t_Z0058 As Decimal = rs1("tb1_J0075")
                    Dim t_Z0059 As Decimal = rs1("tb1_J0076")
                    Dim t_Z0060 As Decimal =
                            Refer2("JISY09F22A", "J3508",
                                "NENDO = '" & rs1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rs1("tb1_TCD") & " And " & "HCD" & " = " & rs1("tb1_HCD"), "")
                    Dim t_Z0061 As Decimal =
                            Refer2("JISY09F22A", "J3509",
                                "NENDO = '" & rs1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rs1("tb1_TCD") & " And " & "HCD" & " = " & rs1("tb1_HCD"), "")

                    Dim t_Z0091 As Decimal = rs1("tb1_J0091")
                    Dim t_Z0092 As Decimal = rs1("tb1_J0092")
                    Dim t_Z0093 As Decimal = rs1("tb1_J0095")
                    Dim t_Z0094 As Decimal = rs1("tb1_J0096")
                    Dim t_Z0095 As Decimal =
                            Refer2("JISY09F22A", "J4508",
                                "NENDO = '" & rs1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rs1("tb1_TCD") & " And " & "HCD" & " = " & rs1("tb1_HCD"), "")
                    Dim t_Z0096 As Decimal =
                            Refer2("JISY09F22A", "J4509",
                                "NENDO = '" & rs1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rs1("tb1_TCD") & " And " & "HCD" & " = " & rs1("tb1_HCD"), "")

                    ' The Q group reads only four columns, and its carried amount is the second
                    ' one alone.
                    Dim t_Z0111 As Decimal = rs1("tb1_J0111")
                    Dim t_Z0112 As Decimal = rs1("tb1_J0112")
                    Dim t_Z0113 As Decimal = rs1("tb1_J0115")
                    Dim t_Z0114 As Decimal = rs1("tb1_J0116")

                    ' The J013x values feed temp15O, which is one of only two carried amounts,
                    ' with temp16T, that use the x7 rate.
                    Dim t_Z0131 As Decimal = rs1("tb1_J0131")
                    Dim t_Z0132 As Decimal = rs1("tb1_J0132")
                    Dim t_Z0133 As Decimal = rs1("tb1_J0135")
                    Dim t_Z0134 As Decimal = rs1("tb1_J0136")

                    '―――――――――
                    Dim t_Z0141 As Decimal = rs1("tb1_J0141")
                    Dim t_Z0142 As Decimal = rs1("tb1_J0142")
                    Dim t_Z0143 As Decimal = rs1("tb1_J0145")
                    Dim t_Z0144 As Decimal = rs1("tb1_J0146")
                    Dim t_Z0145 As Decimal = rs1("tb1_J0147")

                    ' T group: its carried amount temp16T is computed from the base and x7 only,
                    ' without adding any of its own columns.
                    Dim t_Z0161 As Decimal = rs1("tb1_J0161")
                    Dim t_Z0162 As Decimal = rs1("tb1_J0162")
                    Dim t_Z0163 As Decimal = rs1("tb1_J0165")
                    Dim t_Z0164 As Decimal = rs1("tb1_J0166")

                    ' The U group carries like B and P: the second column plus the seventh.
                    Dim t_Z0171 As Decimal = rs1("tb1_J0171")
                    Dim t_Z0172 As Decimal = rs1("tb1_J0172")
                    Dim t_Z0173 As Decimal = rs1("tb1_J0175")
                    Dim t_Z0174 As Decimal = rs1("tb1_J0176")
                    Dim t_Z0175 As Decimal = rs1("tb1_J0177")

                    ' Rate read for the row's year with 区分コード 13 and rounded half away from
                    ' zero to 8 places. It feeds temp16O and temp16T and is stored in J0001.
                    Dim x7 As Decimal = _common.Round(Refer2("基礎率", "率", "年度 = '" & t_nendo & "' " & "And " & "区分コード = 13", ""), 8, enmRoundType.ROUND_OFF)
                    ' Each temp15 value is a base amount, the group's first column minus its
                    ' fifth. The matching temp16 value is what is carried from it; for B that is
                    ' the second column plus the seventh, so temp16B = J0012 + J0017.
                    Dim temp15B = t_Z0001 - t_Z0003
                    Dim temp16B = t_Z0002 + t_Z0005

                    Dim temp15E = t_Z0031 - t_Z0033
                    ' The E and G groups carry nine tenths of the base, rounded down to whole
                    ' units, plus the seventh column. Example: temp15E = 1005 gives 904.5, cut to
                    ' 904, and with J0037 = 50 temp16E is 954.
                    Dim temp16E = _common.Round((temp15E * 9 / 10), 0, enmRoundType.ROUND_DOWN) + t_Z0035
                    Dim temp15G = t_Z0051 - t_Z0053
                    Dim temp16G = _common.Round((temp15G * 9 / 10), 0, enmRoundType.ROUND_DOWN) + t_Z0055 '但書

                    ' Section total H adds the B, E and G bases plus the two JISY09F22A amounts of
                    ' their section. temp16H adds the carried amounts in the same order, so the 15
                    ' and 16 sides always sum matching parts.
                    Dim temp15H = temp15B + t_Z0006 + temp15E + t_Z0036 + temp15G
                    Dim temp16H = temp16B + t_Z0007 + temp16E + t_Z0037 + temp16G

                    ' For the I, K and Q groups the carried amount is just the second column, with
                    ' no rounding and no seventh column added.
                    Dim temp15I = t_Z0056 - t_Z0058
                    Dim temp16I = t_Z0057
                    Dim temp15K = t_Z0091 - t_Z0093
                    Dim temp16K = t_Z0092
                    Dim temp15Q = t_Z0111 - t_Z0113
                    Dim temp16Q = t_Z0112

                    ' Section total N is built like H, from the I, K and Q groups and the J35xx
                    ' and J45xx lookups.
                    Dim temp15N = temp15I + t_Z0060 + temp15K + t_Z0095 + temp15Q
                    Dim temp16N = temp16I + t_Z0061 + temp16K + t_Z0096 + temp16Q

                    Dim temp15O = t_Z0131 - t_Z0133
                    ' The 9/10 part and the x7 part are each rounded down on their own before
                    ' adding. Example: temp15O = 15 and x7 = 0.12345678 give 13 (from 13.5) plus 1
                    ' (from 1.8518517), so 14. Rounding the combined product once, as temp16T
                    ' does, would give 15.
                    Dim temp16O = _common.Round((temp15O * 9 / 10), 0, enmRoundType.ROUND_DOWN) + _common.Round((temp15O * x7), 0, enmRoundType.ROUND_DOWN) '但し書

                    Dim temp15P = t_Z0141 - t_Z0143
                    ' P carries like B: the second column plus the seventh, with no rounding.
                    Dim temp16P = t_Z0142 + t_Z0145

                    ' R, and V below, are two-group subtotals that feed the grand totals.
                    Dim temp15R = temp15O + temp15P
                    Dim temp16R = temp16O + temp16P

                    Dim temp15T = t_Z0161 - t_Z0163
                    ' 0.9 is a Double literal, so this product is worked out in Double and only
                    ' then turned into Decimal, and cut off to whole units. Unlike temp16O, the
                    ' 9/10 share and the x7 share are rounded together, once. Example: temp15T = 1000 and x7 =
                    ' 0.12345678 give 1023.45678, which becomes 1023.
                    Dim temp16T = _common.Round(CDec(temp15T * (0.9 + x7)), 0, enmRoundType.ROUND_DOWN)

                    Dim temp15U = t_Z0171 - t_Z0173
                    Dim temp16U = t_Z0172 + t_Z0175

                    ' V combines T and U. Together with H, N and R it makes up the grand totals
                    ' below.
                    Dim temp15V = temp15T + temp15U
                    Dim temp16V = temp16T + temp16U

                    ' temp31 is the grand base total and temp31_2 the grand carried total, each
                    ' the sum of the four section totals H, N, R and V. Example: section bases of
                    ' 100, 200, 300 and 400 give temp31 = 1000.
                    Dim temp31 = temp15H + temp15N + temp15R + temp15V
                    Dim temp31_2 = temp16H + temp16N + temp16R + temp16V

                    ' One UPDATE statement is assembled per row, listing every derived column with
                    ' its value concatenated as literal text.
                    updSql = "UPDATE JISY0912A SET "

                    ' x7 is stored as rounded, so J0001 records the same rate used for temp16O and
                    ' temp16T on this row.
                    updSql = updSql & " " & "J0001" & " =  " & x7
                    ' Each column of this kind gets its group's first column minus its second,
                    ' fifth and sixth. For example, J0011 = 1000, J0012 = 300, J0015 = 100 and
                    ' J0016 = 50 give J0013 = 550.
                    updSql = updSql & "," & "J0013" & " =  " & (t_Z0001 - t_Z0002 - t_Z0003 - t_Z0004)
                    updSql = updSql & "," & "J0018" & " =  " & temp15B
                    updSql = updSql & "," & "J0019" & " =  " & temp16B

                    ' J0021 to J0027 copy JISY09F22A columns J1501 to J1506 for the same year,
                    ' prefecture and insurer. These values are looked up directly inside the
                    ' statement rather than held in variables, and they are not part of any total.
                    updSql = updSql & "," & "J0021" & " =  " & Refer2("JISY09F22A", "J1501", "NENDO = '" & rs1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rs1("tb1_TCD") & " And " & "HCD" & " = " & rs1("tb1_HCD"), "")
                    updSql = updSql & "," & "J0022" & " =  " & Refer2("JISY09F22A", "J1502", "NENDO = '" & rs1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rs1("tb1_TCD") & " And " & "HCD" & " = " & rs1("tb1_HCD"), "")
                    updSql = updSql & "," & "J0023" & " =  " & Refer2("JISY09F22A", "J1503", "NENDO = '" & rs1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rs1("tb1_TCD") & " And " & "HCD" & " = " & rs1("tb1_HCD"), "")
                    updSql = updSql & "," & "J0025" & " =  " & Refer2("JISY09F22A", "J1504", "NENDO = '" & rs1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rs1("tb1_TCD") & " And " & "HCD" & " = " & rs1("tb1_HCD"), "")
                    updSql = updSql & "," & "J0026" & " =  " & Refer2("JISY09F22A", "J1505", "NENDO = '" & rs1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rs1("tb1_TCD") & " And " & "HCD" & " = " & rs1("tb1_HCD"), "")
                    updSql = updSql & "," & "J0027" & " =  " & Refer2("JISY09F22A", "J1506", "NENDO = '" & rs1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rs1("tb1_TCD") & " And " & "HCD" & " = " & rs1("tb1_HCD"), "")
                    ' t_Z0006 and t_Z0007 are written into J0028 and J0029 as well as summed into
                    ' temp15H and temp16H. The stored parts and the stored totals therefore come
                    ' from the same lookup values.
                    updSql = updSql & "," & "J0028" & " =  " & t_Z0006
                    updSql = updSql & "," & "J0029" & " =  " & t_Z0007
                    updSql = updSql & "," & "J0033" & " =  " & (t_Z0031 - t_Z0032 - t_Z0033 - t_Z0034)

                    updSql = updSql & "," & "J0038" & " =  " & temp15E
                    updSql = updSql & "," & "J0039" & " =  " & temp16E
                    updSql = updSql & "," & "J0041" & " =  " & Refer2("JISY09F22A", "J2501", "NENDO = '" & rs1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rs1("tb1_TCD") & " And " & "HCD" & " = " & rs1("tb1_HCD"), "")
                    updSql = updSql & "," & "J0042" & " =  " & Refer2("JISY09F22A", "J2502", "NENDO = '" & rs1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rs1("tb1_TCD") & " And " & "HCD" & " = " & rs1("tb1_HCD"), "")
                    updSql = updSql & "," & "J0043" & " =  " & Refer2("JISY09F22A", "J2503", "NENDO = '" & rs1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rs1("tb1_TCD") & " And " & "HCD" & " = " & rs1("tb1_HCD"), "")
                    updSql = updSql & "," & "J0045" & " =  " & Refer2("JISY09F22A", "J2504", "NENDO = '" & rs1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rs1("tb1_TCD") & " And " & "HCD" & " = " & rs1("tb1_HCD"), "")
                    updSql = updSql & "," & "J0046" & " =  " & Refer2("JISY09F22A", "J2505", "NENDO = '" & rs1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rs1("tb1_TCD") & " And " & "HCD" & " = " & rs1("tb1_HCD"), "")
                    updSql = updSql & "," & "J0047" & " =  " & Refer2("JISY09F22A", "J2506", "NENDO = '" & rs1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rs1("tb1_TCD") & " And " & "HCD" & " = " & rs1("tb1_HCD"), "")
                    updSql = updSql & "," & "J0048" & " =  " & t_Z0036
                    updSql = updSql & "," & "J0049" & " =  " & t_Z0037
                    updSql = updSql & "," & "J0053" & " =  " & (t_Z0051 - t_Z0052 - t_Z0053 - t_Z0054)

                    updSql = updSql & "," & "J0058" & " =  " & temp15G
                    updSql = updSql & "," & "J0059" & " =  " & temp16G
                    ' J0061 and J0062 hold section H. J0121/J0122, J0151/J0152 and J0181/J0182
                    ' below hold N, R and V in the same way.
                    updSql = updSql & "," & "J0061" & " =  " & temp15H
                    updSql = updSql & "," & "J0062" & " =  " & temp16H

                    updSql = updSql & "," & "J0073" & " =  " & (t_Z0056 - t_Z0057 - t_Z0058 - t_Z0059)
                    updSql = updSql & "," & "J0078" & " =  " & temp15I
                    updSql = updSql & "," & "J0079" & " =  " & temp16I
                    updSql = updSql & "," & "J0081" & " =  " & Refer2("JISY09F22A", "J3501", "NENDO = '" & rs1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rs1("tb1_TCD") & " And " & "HCD" & " = " & rs1("tb1_HCD"), "")
                    updSql = updSql & "," & "J0082" & " =  " & Refer2("JISY09F22A", "J3502", "NENDO = '" & rs1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rs1("tb1_TCD") & " And " & "HCD" & " = " & rs1("tb1_HCD"), "")
                    updSql = updSql & "," & "J0083" & " =  " & Refer2("JISY09F22A", "J3503", "NENDO = '" & rs1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rs1("tb1_TCD") & " And " & "HCD" & " = " & rs1("tb1_HCD"), "")
                    updSql = updSql & "," & "J0085" & " =  " & Refer2("JISY09F22A", "J3504", "NENDO = '" & rs1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rs1("tb1_TCD") & " And " & "HCD" & " = " & rs1("tb1_HCD"), "")
                    updSql = updSql & "," & "J0086" & " =  " & Refer2("JISY09F22A", "J3505", "NENDO = '" & rs1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rs1("tb1_TCD") & " And " & "HCD" & " = " & rs1("tb1_HCD"), "")
                    updSql = updSql & "," & "J0088" & " =  " & t_Z0060
                    updSql = updSql & "," & "J0089" & " =  " & t_Z0061
                    updSql = updSql & "," & "J0093" & " =  " & (t_Z0091 - t_Z0092 - t_Z0093 - t_Z0094)
                    updSql = updSql & "," & "J0098" & " =  " & temp15K
                    updSql = updSql & "," & "J0099" & " =  " & temp16K
                    updSql = updSql & "," & "J0101" & " =  " & Refer2("JISY09F22A", "J4501", "NENDO = '" & rs1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rs1("tb1_TCD") & " And " & "HCD" & " = " & rs1("tb1_HCD"), "")
                    updSql = updSql & "," & "J0102" & " =  " & Refer2("JISY09F22A", "J4502", "NENDO = '" & rs1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rs1("tb1_TCD") & " And " & "HCD" & " = " & rs1("tb1_HCD"), "")
                    updSql = updSql & "," & "J0103" & " =  " & Refer2("JISY09F22A", "J4503", "NENDO = '" & rs1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rs1("tb1_TCD") & " And " & "HCD" & " = " & rs1("tb1_HCD"), "")
                    updSql = updSql & "," & "J0105" & " =  " & Refer2("JISY09F22A", "J4504", "NENDO = '" & rs1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rs1("tb1_TCD") & " And " & "HCD" & " = " & rs1("tb1_HCD"), "")
                    updSql = updSql & "," & "J0106" & " =  " & Refer2("JISY09F22A", "J4505", "NENDO = '" & rs1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rs1("tb1_TCD") & " And " & "HCD" & " = " & rs1("tb1_HCD"), "")
                    updSql = updSql & "," & "J0108" & " =  " & t_Z0095
                    updSql = updSql & "," & "J0109" & " =  " & t_Z0096
                    updSql = updSql & "," & "J0113" & " =  " & (t_Z0111 - t_Z0112 - t_Z0113 - t_Z0114)
                    updSql = updSql & "," & "J0118" & " =  " & temp15Q
                    updSql = updSql & "," & "J0119" & " =  " & temp16Q
                    updSql = updSql & "," & "J0121" & " =  " & temp15N
                    updSql = updSql & "," & "J0122" & " =  " & temp16N
                    updSql = updSql & "," & "J0133" & " =  " & (t_Z0131 - t_Z0132 - t_Z0133 - t_Z0134)
                    updSql = updSql & "," & "J0138" & " =  " & temp15O
                    updSql = updSql & "," & "J0139" & " =  " & temp16O
                    updSql = updSql & "," & "J0143" & " =  " & (t_Z0141 - t_Z0142 - t_Z0143 - t_Z0144)
                    updSql = updSql & "," & "J0148" & " =  " & temp15P
                    updSql = updSql & "," & "J0149" & " =  " & temp16P
                    updSql = updSql & "," & "J0151" & " =  " & temp15R
                    updSql = updSql & "," & "J0152" & " =  " & temp16R
                    updSql = updSql & "," & "J0163" & " =  " & (t_Z0161 - t_Z0162 - t_Z0163 - t_Z0164)
                    updSql = updSql & "," & "J0168" & " =  " & temp15T
                    updSql = updSql & "," & "J0169" & " =  " & temp16T
                    updSql = updSql & "," & "J0173" & " =  " & (t_Z0171 - t_Z0172 - t_Z0173 - t_Z0174)
                    updSql = updSql & "," & "J0178" & " =  " & temp15U
                    updSql = updSql & "," & "J0179" & " =  " & temp16U
                    updSql = updSql & "," & "J0181" & " =  " & temp15V
                    updSql = updSql & "," & "J0182" & " =  " & temp16V
                    updSql = updSql & "," & "J0191" & " =  " & temp31
                    updSql = updSql & "," & "J0192" & " =  " & temp31_2
                    ' J0193 is the carried total as a share of the base total, rounded to 8
                    ' places. A zero base total stores 0 instead of dividing. Example: temp31 = 3
                    ' and temp31_2 = 2 give 0.66666667.
                    updSql = updSql & "," & "J0193" & " =  " & If(temp31 = 0, 0, _common.Round(temp31_2 / temp31, 8, enmRoundType.ROUND_OFF))

                    ' PKSEQ, read from the same reader row, ties the UPDATE to the row with that
                    ' PKSEQ whose values were used above.
                    updSql += " where PKSEQ = " & rs1("tb1_PKSEQ") & ";"

                    ' Each row's UPDATE runs at once. If a later row fails, rows already written
                    ' by this call stay written as far as this method is concerned, because it
                    ' does no rollback.
                    _database.ExecuteSql(updSql)

                End While
            End If

            ' Reached only when every selected row has been updated without an exception.
            flg = True

        Catch ex As Exception
            ' Wraps any error with the function name as a prefix and keeps the original as
            ' InnerException, so the caller can see where it came from. flg is never returned in
            ' this case.
            Throw New Exception("J08022更 " & ex.Message, ex)
        Finally
            ' Runs on both success and failure, so the reader is released even when a Refer2
            ' lookup or an UPDATE throws mid-loop.
            If rs1 IsNot Nothing Then
                rs1.Dispose()
            End If
        End Try

        Return flg

    End Function

End Class
