' Recomputes the derived columns of JISY0814 rows for one fiscal year and prefecture. J07041更
' selects the matching rows and reads each row's own figures. It adds per-insurer items from
' JISY08F42 and a rate from 基礎率, then builds subtotals, grand totals and a ratio. It writes them
' back with one UPDATE per row, keyed by PKSEQ. Every value is captured from the row before its
' UPDATE is built, so each UPDATE depends only on the row's prior state and the lookup tables. The
' gikbn1 argument chooses between the single insurer InsurerNumber and every insurer flagged in
' 保険者マスタ.
Imports System.Data.Odbc

Partial Public Class ClsKousinJ

    ''' <summary>
    ''' JISY0814 更新
    ''' </summary>
    Public Function J07041更(gikbn1 As Integer) As Boolean

        ' Declared outside the Try so that Finally can dispose it. It stays Nothing if the query
        ' throws before assignment.
        Dim tb1 As OdbcDataReader = Nothing
        ' Starts False, but every failure leaves through the Throw in the Catch, so callers get
        ' either True or an exception.
        J07041更 = False

        ' Each column is aliased as tb1_<name>, and the reader is indexed by those aliases below.
        Dim Sql As String = "select "
        Sql = Sql & " tb1.PKSEQ as tb1_PKSEQ"
        Sql = Sql & ",tb1.NENDO as tb1_NENDO"
        Sql = Sql & ",tb1.TUKI as tb1_TUKI"
        Sql = Sql & ",tb1.TCD as tb1_TCD"
        Sql = Sql & ",tb1.HCD as tb1_HCD"
        Sql = Sql & ",tb1.DIV as tb1_DIV"
        Sql = Sql & ",tb1.CHKKEY as tb1_CHKKEY"
        Sql = Sql & ",tb1.J0001 as tb1_J0001"
        Sql = Sql & ",tb1.J0011 as tb1_J0011"
        Sql = Sql & ",tb1.J0012 as tb1_J0012"
        Sql = Sql & ",tb1.J0013 as tb1_J0013"
        Sql = Sql & ",tb1.J0015 as tb1_J0015"
        Sql = Sql & ",tb1.J0016 as tb1_J0016"
        Sql = Sql & ",tb1.J0017 as tb1_J0017"
        Sql = Sql & ",tb1.J0018 as tb1_J0018"
        Sql = Sql & ",tb1.J0019 as tb1_J0019"
        Sql = Sql & ",tb1.J0021 as tb1_J0021"
        Sql = Sql & ",tb1.J0022 as tb1_J0022"
        Sql = Sql & ",tb1.J0023 as tb1_J0023"
        Sql = Sql & ",tb1.J0025 as tb1_J0025"
        Sql = Sql & ",tb1.J0026 as tb1_J0026"
        Sql = Sql & ",tb1.J0027 as tb1_J0027"
        Sql = Sql & ",tb1.J0028 as tb1_J0028"
        Sql = Sql & ",tb1.J0029 as tb1_J0029"
        Sql = Sql & ",tb1.J0031 as tb1_J0031"
        Sql = Sql & ",tb1.J0032 as tb1_J0032"
        Sql = Sql & ",tb1.J0033 as tb1_J0033"
        Sql = Sql & ",tb1.J0035 as tb1_J0035"
        Sql = Sql & ",tb1.J0036 as tb1_J0036"
        Sql = Sql & ",tb1.J0037 as tb1_J0037"
        Sql = Sql & ",tb1.J0038 as tb1_J0038"
        Sql = Sql & ",tb1.J0039 as tb1_J0039"
        Sql = Sql & ",tb1.J0041 as tb1_J0041"
        Sql = Sql & ",tb1.J0042 as tb1_J0042"
        Sql = Sql & ",tb1.J0043 as tb1_J0043"
        Sql = Sql & ",tb1.J0045 as tb1_J0045"
        Sql = Sql & ",tb1.J0046 as tb1_J0046"
        Sql = Sql & ",tb1.J0047 as tb1_J0047"
        Sql = Sql & ",tb1.J0048 as tb1_J0048"
        Sql = Sql & ",tb1.J0049 as tb1_J0049"
        Sql = Sql & ",tb1.J0051 as tb1_J0051"
        Sql = Sql & ",tb1.J0052 as tb1_J0052"
        Sql = Sql & ",tb1.J0053 as tb1_J0053"
        Sql = Sql & ",tb1.J0055 as tb1_J0055"
        Sql = Sql & ",tb1.J0056 as tb1_J0056"
        Sql = Sql & ",tb1.J0057 as tb1_J0057"
        Sql = Sql & ",tb1.J0058 as tb1_J0058"
        Sql = Sql & ",tb1.J0059 as tb1_J0059"
        Sql = Sql & ",tb1.J0061 as tb1_J0061"
        Sql = Sql & ",tb1.J0062 as tb1_J0062"
        Sql = Sql & ",tb1.J0063 as tb1_J0063"
        Sql = Sql & ",tb1.J0071 as tb1_J0071"
        Sql = Sql & ",tb1.J0072 as tb1_J0072"
        Sql = Sql & ",tb1.J0073 as tb1_J0073"
        Sql = Sql & ",tb1.J0075 as tb1_J0075"
        Sql = Sql & ",tb1.J0076 as tb1_J0076"
        Sql = Sql & ",tb1.J0078 as tb1_J0078"
        Sql = Sql & ",tb1.J0079 as tb1_J0079"
        Sql = Sql & ",tb1.J0081 as tb1_J0081"
        Sql = Sql & ",tb1.J0082 as tb1_J0082"
        Sql = Sql & ",tb1.J0083 as tb1_J0083"
        Sql = Sql & ",tb1.J0085 as tb1_J0085"
        Sql = Sql & ",tb1.J0086 as tb1_J0086"
        Sql = Sql & ",tb1.J0088 as tb1_J0088"
        Sql = Sql & ",tb1.J0089 as tb1_J0089"
        Sql = Sql & ",tb1.J0091 as tb1_J0091"
        Sql = Sql & ",tb1.J0092 as tb1_J0092"
        Sql = Sql & ",tb1.J0093 as tb1_J0093"
        Sql = Sql & ",tb1.J0095 as tb1_J0095"
        Sql = Sql & ",tb1.J0096 as tb1_J0096"
        Sql = Sql & ",tb1.J0098 as tb1_J0098"
        Sql = Sql & ",tb1.J0099 as tb1_J0099"
        Sql = Sql & ",tb1.J0101 as tb1_J0101"
        Sql = Sql & ",tb1.J0102 as tb1_J0102"
        Sql = Sql & ",tb1.J0103 as tb1_J0103"
        Sql = Sql & ",tb1.J0105 as tb1_J0105"
        Sql = Sql & ",tb1.J0106 as tb1_J0106"
        Sql = Sql & ",tb1.J0108 as tb1_J0108"
        Sql = Sql & ",tb1.J0109 as tb1_J0109"
        Sql = Sql & ",tb1.J0111 as tb1_J0111"
        Sql = Sql & ",tb1.J0112 as tb1_J0112"
        Sql = Sql & ",tb1.J0113 as tb1_J0113"
        Sql = Sql & ",tb1.J0115 as tb1_J0115"
        Sql = Sql & ",tb1.J0116 as tb1_J0116"
        Sql = Sql & ",tb1.J0118 as tb1_J0118"
        Sql = Sql & ",tb1.J0119 as tb1_J0119"
        Sql = Sql & ",tb1.J0121 as tb1_J0121"
        Sql = Sql & ",tb1.J0122 as tb1_J0122"
        Sql = Sql & ",tb1.J0123 as tb1_J0123"
        Sql = Sql & ",tb1.J0131 as tb1_J0131"
        Sql = Sql & ",tb1.J0132 as tb1_J0132"
        Sql = Sql & ",tb1.J0133 as tb1_J0133"
        Sql = Sql & ",tb1.J0135 as tb1_J0135"
        Sql = Sql & ",tb1.J0136 as tb1_J0136"
        Sql = Sql & ",tb1.J0137 as tb1_J0137"
        Sql = Sql & ",tb1.J0138 as tb1_J0138"
        Sql = Sql & ",tb1.J0139 as tb1_J0139"
        Sql = Sql & ",tb1.J0141 as tb1_J0141"
        Sql = Sql & ",tb1.J0142 as tb1_J0142"
        Sql = Sql & ",tb1.J0143 as tb1_J0143"
        Sql = Sql & ",tb1.J0145 as tb1_J0145"
        Sql = Sql & ",tb1.J0146 as tb1_J0146"
        Sql = Sql & ",tb1.J0147 as tb1_J0147"
        Sql = Sql & ",tb1.J0148 as tb1_J0148"
        Sql = Sql & ",tb1.J0149 as tb1_J0149"
        Sql = Sql & ",tb1.J0151 as tb1_J0151"
        Sql = Sql & ",tb1.J0152 as tb1_J0152"
        Sql = Sql & ",tb1.J0161 as tb1_J0161"
        Sql = Sql & ",tb1.J0162 as tb1_J0162"
        Sql = Sql & ",tb1.J0163 as tb1_J0163"
        Sql = Sql & ",tb1.J0165 as tb1_J0165"
        Sql = Sql & ",tb1.J0166 as tb1_J0166"
        Sql = Sql & ",tb1.J0167 as tb1_J0167"
        Sql = Sql & ",tb1.J0168 as tb1_J0168"
        Sql = Sql & ",tb1.J0169 as tb1_J0169"
        Sql = Sql & ",tb1.J0171 as tb1_J0171"
        Sql = Sql & ",tb1.J0172 as tb1_J0172"
        Sql = Sql & ",tb1.J0173 as tb1_J0173"
        Sql = Sql & ",tb1.J0175 as tb1_J0175"
        Sql = Sql & ",tb1.J0176 as tb1_J0176"
        Sql = Sql & ",tb1.J0177 as tb1_J0177"
        Sql = Sql & ",tb1.J0178 as tb1_J0178"
        Sql = Sql & ",tb1.J0179 as tb1_J0179"
        Sql = Sql & ",tb1.J0181 as tb1_J0181"
        Sql = Sql & ",tb1.J0182 as tb1_J0182"
        Sql = Sql & ",tb1.J0191 as tb1_J0191"
        Sql = Sql & ",tb1.J0192 as tb1_J0192"
        Sql = Sql & ",tb1.J0193 as tb1_J0193"
        ' The filter is concatenated text. NENDO must equal FiscalYear as a quoted literal, and
        ' TCD must equal PrefectureNumber. With gikbn1 = 0 only rows whose HCD equals
        ' InsurerNumber pass. With gikbn1 = 1 the correlated subquery keeps every insurer of the
        ' prefecture whose 保険者マスタ SEL is 1. Any other gikbn1 satisfies neither branch and selects
        ' no rows. The bound 001–887 is numeric, so HCD is kept within 1 to 887 in every case.
        Sql += " from JISY0814 as tb1"
        '年度・都道府県・保険者
        Sql += "  where tb1.NENDO =  '" & FiscalYear & "'" _
            & "  and  tb1.TCD =  " & PrefectureNumber.ToString _
            & "  and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0)" _
            & " or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1))" _
            & "  and  tb1.HCD between 001 and 887 "

        Try

            ' The result is used directly as the forward-only reader, and UPDATEs are issued while
            ' it is still being read.
            Dim ds = _database.ExecuteSql2(Sql)
            tb1 = ds

            ' With no matching rows nothing is updated, and the function still returns True.
            If tb1.HasRows Then

                ' Each row is handled on its own: gather values, compute, then issue one UPDATE.
                While tb1.Read

                    ' NENDO is converted to Date here, and this Date is used only in the 基礎率
                    ' lookup for J0001. The JISY08F42 lookups concatenate the raw tb1_NENDO value
                    ' instead. HCD drives the 1–299 and 300–887 branches below.
                    Dim tb1_NENDO As Date = tb1("tb1_NENDO")
                    Dim tb1_HCD As Decimal = tb1("tb1_HCD")
                    ' Up to J0017 each local holds the column of the same name.
                    Dim J0011 As Decimal = tb1("tb1_J0011")
                    Dim J0012 As Decimal = tb1("tb1_J0012")
                    Dim J0015 As Decimal = tb1("tb1_J0015")
                    Dim J0016 As Decimal = tb1("tb1_J0016")
                    Dim J0017 As Decimal = tb1("tb1_J0017")
                    ' These locals are JISY08F42 items for the same NENDO, TCD and HCD, fetched
                    ' one query per value through Refer2. Their names do not match the item they
                    ' hold: J0022 is J1502, J0023 is J1506, J0027 is J1508 and J0028 is J1509.
                    Dim J0022 As Decimal = Refer2("JISY08F42", "J1502", "NENDO = " & "'" & tb1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & tb1("tb1_TCD") & " And " & "HCD" & " = " & tb1("tb1_HCD"), "")
                    Dim J0023 As Decimal = Refer2("JISY08F42", "J1506", "NENDO = " & "'" & tb1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & tb1("tb1_TCD") & " And " & "HCD" & " = " & tb1("tb1_HCD"), "")
                    Dim J0027 As Decimal = Refer2("JISY08F42", "J1508", "NENDO = " & "'" & tb1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & tb1("tb1_TCD") & " And " & "HCD" & " = " & tb1("tb1_HCD"), "")
                    Dim J0028 As Decimal = Refer2("JISY08F42", "J1509", "NENDO = " & "'" & tb1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & tb1("tb1_TCD") & " And " & "HCD" & " = " & tb1("tb1_HCD"), "")
                    ' From here on, reader locals hold the column one number lower. For example,
                    ' J0032 is column J0031 and J0038 is column J0037, so read the formulas below
                    ' by local name, not column name.
                    Dim J0032 As Decimal = tb1("tb1_J0031")
                    Dim J0033 As Decimal = tb1("tb1_J0032")
                    Dim J0036 As Decimal = tb1("tb1_J0035")
                    Dim J0037 As Decimal = tb1("tb1_J0036")
                    Dim J0038 As Decimal = tb1("tb1_J0037")

                    ' Second JISY08F42 group: J0041, J0045, J0047 and J0048 hold J2502, J2506,
                    ' J2508 and J2509. They feed Kei1 and J0063.
                    Dim J0041 As Decimal = Refer2("JISY08F42", "J2502", "NENDO = " & "'" & tb1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & tb1("tb1_TCD") & " And " & "HCD" & " = " & tb1("tb1_HCD"), "")
                    Dim J0045 As Decimal = Refer2("JISY08F42", "J2506", "NENDO = " & "'" & tb1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & tb1("tb1_TCD") & " And " & "HCD" & " = " & tb1("tb1_HCD"), "")
                    Dim J0047 As Decimal = Refer2("JISY08F42", "J2508", "NENDO = " & "'" & tb1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & tb1("tb1_TCD") & " And " & "HCD" & " = " & tb1("tb1_HCD"), "")
                    Dim J0048 As Decimal = Refer2("JISY08F42", "J2509", "NENDO = " & "'" & tb1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & tb1("tb1_TCD") & " And " & "HCD" & " = " & tb1("tb1_HCD"), "")
                    Dim J0052 As Decimal = tb1("tb1_J0051")
                    Dim J0053 As Decimal = tb1("tb1_J0052")
                    Dim J0056 As Decimal = tb1("tb1_J0055")
                    Dim J0057 As Decimal = tb1("tb1_J0056")
                    Dim J0058 As Decimal = tb1("tb1_J0057")
                    Dim J0072 As Decimal = tb1("tb1_J0071")
                    Dim J0073 As Decimal = tb1("tb1_J0072")
                    Dim J0076 As Decimal = tb1("tb1_J0075")
                    Dim J0077 As Decimal = tb1("tb1_J0076")

                    ' J0081, J0085 and J0086 hold J3502, J3508 and J3509. J0085 and J0086 feed
                    ' Kei2, while J0081 and J0086 feed J0123.
                    Dim J0081 As Decimal = Refer2("JISY08F42", "J3502", "NENDO = " & "'" & tb1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & tb1("tb1_TCD") & " And " & "HCD" & " = " & tb1("tb1_HCD"), "")
                    Dim J0085 As Decimal = Refer2("JISY08F42", "J3508", "NENDO = " & "'" & tb1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & tb1("tb1_TCD") & " And " & "HCD" & " = " & tb1("tb1_HCD"), "")
                    Dim J0086 As Decimal = Refer2("JISY08F42", "J3509", "NENDO = " & "'" & tb1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & tb1("tb1_TCD") & " And " & "HCD" & " = " & tb1("tb1_HCD"), "")
                    Dim J0092 As Decimal = tb1("tb1_J0091")
                    Dim J0093 As Decimal = tb1("tb1_J0092")
                    Dim J0096 As Decimal = tb1("tb1_J0095")
                    Dim J0097 As Decimal = tb1("tb1_J0096")

                    ' J0101, J0105 and J0106 hold J4502, J4508 and J4509, used the same way as the
                    ' J350x group.
                    Dim J0101 As Decimal = Refer2("JISY08F42", "J4502", "NENDO = " & "'" & tb1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & tb1("tb1_TCD") & " And " & "HCD" & " = " & tb1("tb1_HCD"), "")
                    Dim J0105 As Decimal = Refer2("JISY08F42", "J4508", "NENDO = " & "'" & tb1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & tb1("tb1_TCD") & " And " & "HCD" & " = " & tb1("tb1_HCD"), "")
                    Dim J0106 As Decimal = Refer2("JISY08F42", "J4509", "NENDO = " & "'" & tb1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & tb1("tb1_TCD") & " And " & "HCD" & " = " & tb1("tb1_HCD"), "")
                    Dim J0112 As Decimal = tb1("tb1_J0111")
                    Dim J0113 As Decimal = tb1("tb1_J0112")
                    Dim J0116 As Decimal = tb1("tb1_J0115")
                    Dim J0117 As Decimal = tb1("tb1_J0116")
                    Dim J0132 As Decimal = tb1("tb1_J0131")
                    Dim J0133 As Decimal = tb1("tb1_J0132")
                    Dim J0136 As Decimal = tb1("tb1_J0135")
                    Dim J0137 As Decimal = tb1("tb1_J0136")
                    Dim J0142 As Decimal = tb1("tb1_J0141")
                    Dim J0143 As Decimal = tb1("tb1_J0142")
                    Dim J0146 As Decimal = tb1("tb1_J0145")
                    Dim J0147 As Decimal = tb1("tb1_J0146")
                    Dim J0148 As Decimal = tb1("tb1_J0147")
                    Dim J0162 As Decimal = tb1("tb1_J0161")
                    Dim J0163 As Decimal = tb1("tb1_J0162")
                    Dim J0166 As Decimal = tb1("tb1_J0165")
                    Dim J0167 As Decimal = tb1("tb1_J0166")
                    Dim J0172 As Decimal = tb1("tb1_J0171")
                    Dim J0173 As Decimal = tb1("tb1_J0172")
                    Dim J0176 As Decimal = tb1("tb1_J0175")
                    Dim J0177 As Decimal = tb1("tb1_J0176")
                    Dim J0178 As Decimal = tb1("tb1_J0177")

                    ' The 基礎率 区分コード depends on the HCD band: 1–299 reads code 09, 300–887 reads
                    ' code 13, and anything else gives 0. For example, HCD 305 reads 率 for code 13
                    ' in the row's year. The rate feeds Hiho7B and Hiho9B and is written back as
                    ' J0001.
                    Dim J0001 As Decimal = If(tb1_HCD >= 1 And tb1_HCD <= 299, Refer2("基礎率", "率", "年度 = '" & tb1_NENDO & "'" & " And " & "区分コード = 09", ""), If(tb1_HCD >= 300 And tb1_HCD <= 887, Refer2("基礎率", "率", "年度 = '" & tb1_NENDO & "'" & " And " & "区分コード = 13", ""), 0))

                    ' Each HihoNA subtracts the group's third read value from its first, and
                    ' HihoNB is the group's derived amount. KeiN sums the groups of one block, and
                    ' Gokei sums the four blocks.
                    Dim Hiho1A As Decimal = J0011 - J0015
                    Dim Hiho1B As Decimal = J0012 + J0017
                    Dim Hiho2A As Decimal = J0032 - J0036
                    ' Takes 80% of Hiho2A, rounds it to zero places with DecimalRounder in
                    ' ROUND_DOWN mode, passes it through a grouped format and CDbl, then adds
                    ' J0038 (column J0037). For example, Hiho2A = 1003 gives 8024 / 10 = 802.4
                    ' before rounding. The text round trip relies on CDbl reading back the group
                    ' separators the format inserts, such as 12,345.
                    Dim Hiho2B As Decimal = CDec(CDbl(String.Format("{0:###,###,###,##0}", DecimalRounder.Round((Hiho2A * 8) / 10, 0, enmRoundType.ROUND_DOWN))) + CDbl(J0038))
                    ' Same pattern as group 2, using columns J0051, J0055 and J0057.
                    Dim Hiho3A As Decimal = J0052 - J0056
                    Dim Hiho3B As Decimal = CDec(CDbl(String.Format("{0:###,###,###,##0}", DecimalRounder.Round((Hiho3A * 8) / 10, 0, enmRoundType.ROUND_DOWN))) + CDbl(J0058))
                    ' Block 1 totals groups 1 to 3. The A side adds J1508 and J2508, and the B
                    ' side adds J1509 and J2509.
                    Dim Kei1A As Decimal = Hiho1A + J0027 + Hiho2A + J0047 + Hiho3A
                    Dim Kei1B As Decimal = Hiho1B + J0028 + Hiho2B + J0048 + Hiho3B
                    Dim Hiho4A As Decimal = J0072 - J0076
                    ' Groups 4 to 6 take their B side unchanged from one read column, with no 80%
                    ' step.
                    Dim Hiho4B As Decimal = J0073
                    Dim Hiho5A As Decimal = J0092 - J0096
                    Dim Hiho5B As Decimal = J0093
                    Dim Hiho6A As Decimal = J0112 - J0116
                    Dim Hiho6B As Decimal = J0113
                    ' Block 2 adds J3508 and J4508 on the A side and J3509 and J4509 on the B
                    ' side.
                    Dim Kei2A As Decimal = Hiho4A + J0085 + Hiho5A + J0105 + Hiho6A
                    Dim Kei2B As Decimal = Hiho4B + J0086 + Hiho5B + J0106 + Hiho6B
                    Dim Hiho7A As Decimal = J0132 - J0136
                    ' Hiho7B is two separately rounded parts: 80% of Hiho7A and Hiho7A times the
                    ' J0001 rate. For example, Hiho7A = 1000 and J0001 = 0.05 give 800 + 50 = 850.
                    Dim Hiho7Base As Decimal = CDec(String.Format("{0:###,###,###,##0}", DecimalRounder.Round((Hiho7A * 8) / 10, 0, enmRoundType.ROUND_DOWN)))
                    Dim Hiho7Add As Decimal = CDec(String.Format("{0:###,###,###,##0}", DecimalRounder.Round(Hiho7A * J0001, 0, enmRoundType.ROUND_DOWN)))
                    Dim Hiho7B As Decimal = Hiho7Base + Hiho7Add
                    Dim Hiho8A As Decimal = J0142 - J0146
                    Dim Hiho8B As Decimal = J0143 + J0148
                    Dim Kei3A As Decimal = Hiho7A + Hiho8A
                    Dim Kei3B As Decimal = Hiho7B + Hiho8B
                    Dim Hiho9A As Decimal = J0162 - J0166
                    ' Unlike Hiho7B, the combined rate 0.8 + J0001 is rounded once on the whole
                    ' product. The 0.8 literal is a Double, so the product is computed in Double
                    ' before CDec.
                    Dim Hiho9B As Decimal = CDec(String.Format("{0:###,###,###,##0}", DecimalRounder.Round(CDec(Hiho9A * (0.8 + J0001)), 0, enmRoundType.ROUND_DOWN)))
                    Dim Hiho10A As Decimal = J0172 - J0176
                    Dim Hiho10B As Decimal = J0173 + J0178
                    Dim Kei4A As Decimal = Hiho9A + Hiho10A
                    Dim Kei4B As Decimal = Hiho9B + Hiho10B
                    ' The grand totals feed J0191, J0192 and the J0193 ratio.
                    Dim GokeiA As Decimal = Kei1A + Kei2A + Kei3A + Kei4A
                    Dim GokeiB As Decimal = Kei1B + Kei2B + Kei3B + Kei4B

                    ' The SET values are appended as text with &. Because every expression uses
                    ' locals captured above, the order of the SET items does not change the
                    ' results.
                    Dim Sql_kousin As String = "UPDATE JISY0814 SET "

                    Sql_kousin += " J0001 =  " & J0001

                    ' J0013 is computed from the row as read, for example 1000 - 600 - 100 - 50 =
                    ' 250. J0018 and J0019 then receive Hiho1A and Hiho1B.
                    Sql_kousin += ",J0013 =  " & (J0011 - J0012 - J0015 - J0016)

                    Sql_kousin += ",J0018 =  " & (J0011 - J0015)

                    Sql_kousin += ",J0019 =  " & (J0012 + J0017)

                    ' J0021, J0023, J0025 and J0026 come from separate Refer2 calls for J1501,
                    ' J1503, J1504 and J1505. J0022 reuses the J1502 local.
                    Sql_kousin += ",J0021 =  " & Refer2("JISY08F42", "J1501", "NENDO = " & "'" & tb1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & tb1("tb1_TCD") & " And " & "HCD" & " = " & tb1("tb1_HCD"), "")

                    Sql_kousin += ",J0022 =  " & J0022

                    Sql_kousin += ",J0023 =  " & Refer2("JISY08F42", "J1503", "NENDO = " & "'" & tb1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & tb1("tb1_TCD") & " And " & "HCD" & " = " & tb1("tb1_HCD"), "")

                    Sql_kousin += ",J0025 =  " & Refer2("JISY08F42", "J1504", "NENDO = " & "'" & tb1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & tb1("tb1_TCD") & " And " & "HCD" & " = " & tb1("tb1_HCD"), "")

                    Sql_kousin += ",J0026 =  " & Refer2("JISY08F42", "J1505", "NENDO = " & "'" & tb1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & tb1("tb1_TCD") & " And " & "HCD" & " = " & tb1("tb1_HCD"), "")

                    ' Shifted copies: J0027, J0028 and J0029 receive J1506, J1508 and J1509
                    ' through the locals named one lower.
                    Sql_kousin += ",J0027 =  " & J0023

                    Sql_kousin += ",J0028 =  " & J0027

                    Sql_kousin += ",J0029 =  " & J0028

                    ' In column terms, J0033 = J0031 - J0032 - J0035 - J0036 and J0038 = J0031 -
                    ' J0035, because the locals are shifted.
                    Sql_kousin += ",J0033 =  " & (J0032 - J0033 - J0036 - J0037)

                    Sql_kousin += ",J0038 =  " & (J0032 - J0036)

                    ' J0039 stores Hiho2B, so it reflects the rounding step above.
                    Sql_kousin += ",J0039 =  " & Hiho2B

                    Sql_kousin += ",J0041 =  " & Refer2("JISY08F42", "J2501", "NENDO = " & "'" & tb1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & tb1("tb1_TCD") & " And " & "HCD" & " = " & tb1("tb1_HCD"), "")

                    ' J0042 takes J2502, and J0047 to J0049 take J2506, J2508 and J2509.
                    Sql_kousin += ",J0042 =  " & J0041

                    Sql_kousin += ",J0043 =  " & Refer2("JISY08F42", "J2503", "NENDO = " & "'" & tb1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & tb1("tb1_TCD") & " And " & "HCD" & " = " & tb1("tb1_HCD"), "")

                    Sql_kousin += ",J0045 =  " & Refer2("JISY08F42", "J2504", "NENDO = " & "'" & tb1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & tb1("tb1_TCD") & " And " & "HCD" & " = " & tb1("tb1_HCD"), "")

                    Sql_kousin += ",J0046 =  " & Refer2("JISY08F42", "J2505", "NENDO = " & "'" & tb1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & tb1("tb1_TCD") & " And " & "HCD" & " = " & tb1("tb1_HCD"), "")

                    Sql_kousin += ",J0047 =  " & J0045

                    Sql_kousin += ",J0048 =  " & J0047

                    Sql_kousin += ",J0049 =  " & J0048

                    ' Group 3 in column terms: J0053 = J0051 - J0052 - J0055 - J0056 and J0058 =
                    ' J0051 - J0055.
                    Sql_kousin += ",J0053 =  " & (J0052 - J0053 - J0056 - J0057)

                    Sql_kousin += ",J0058 =  " & (J0052 - J0056)

                    Sql_kousin += ",J0059 =  " & Hiho3B

                    ' J0061 and J0062 recompute Kei1A and Kei1B with the same operands.
                    Sql_kousin += ",J0061 =  " & (Hiho1A + J0027 + Hiho2A + J0047 + Hiho3A)

                    Sql_kousin += ",J0062 =  " & (Hiho1B + J0028 + Hiho2B + J0048 + Hiho3B)

                    ' Applies only to HCD 1–299: J1502 + J1506 - J1509 + J2502 + J2506 - J2509.
                    ' For example, (100 + 20 - 30) + (200 + 40 - 60) = 270. Any other HCD writes
                    ' 0.
                    Sql_kousin += ",J0063 =  " & If(tb1_HCD >= 1 And tb1_HCD <= 299, (J0022 + J0023 - J0028) + (J0041 + J0045 - J0048), 0)

                    ' Group 4 in column terms: J0073 = J0071 - J0072 - J0075 - J0076 and J0078 =
                    ' J0071 - J0075. J0079 copies column J0072.
                    Sql_kousin += ",J0073 =  " & (J0072 - J0073 - J0076 - J0077)

                    Sql_kousin += ",J0078 =  " & (J0072 - J0076)

                    Sql_kousin += ",J0079 =  " & J0073

                    ' J0081, J0083, J0085 and J0086 are fetched fresh (J3501, J3503, J3504,
                    ' J3505). J0082 reuses the J3502 local.
                    Sql_kousin += ",J0081 =  " & Refer2("JISY08F42", "J3501", "NENDO = " & "'" & tb1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & tb1("tb1_TCD") & " And " & "HCD" & " = " & tb1("tb1_HCD"), "")

                    Sql_kousin += ",J0082 =  " & J0081

                    Sql_kousin += ",J0083 =  " & Refer2("JISY08F42", "J3503", "NENDO = " & "'" & tb1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & tb1("tb1_TCD") & " And " & "HCD" & " = " & tb1("tb1_HCD"), "")

                    Sql_kousin += ",J0085 =  " & Refer2("JISY08F42", "J3504", "NENDO = " & "'" & tb1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & tb1("tb1_TCD") & " And " & "HCD" & " = " & tb1("tb1_HCD"), "")

                    Sql_kousin += ",J0086 =  " & Refer2("JISY08F42", "J3505", "NENDO = " & "'" & tb1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & tb1("tb1_TCD") & " And " & "HCD" & " = " & tb1("tb1_HCD"), "")

                    ' J0088 and J0089 receive J3508 and J3509.
                    Sql_kousin += ",J0088 =  " & J0085

                    Sql_kousin += ",J0089 =  " & J0086

                    ' Group 5 mirrors group 4 on columns J0091, J0092, J0095 and J0096.
                    Sql_kousin += ",J0093 =  " & (J0092 - J0093 - J0096 - J0097)

                    Sql_kousin += ",J0098 =  " & (J0092 - J0096)

                    Sql_kousin += ",J0099 =  " & J0093

                    ' Same layout as the J350x writes, using the J450x items.
                    Sql_kousin += ",J0101 =  " & Refer2("JISY08F42", "J4501", "NENDO = " & "'" & tb1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & tb1("tb1_TCD") & " And " & "HCD" & " = " & tb1("tb1_HCD"), "")

                    Sql_kousin += ",J0102 =  " & J0101

                    Sql_kousin += ",J0103 =  " & Refer2("JISY08F42", "J4503", "NENDO = " & "'" & tb1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & tb1("tb1_TCD") & " And " & "HCD" & " = " & tb1("tb1_HCD"), "")

                    Sql_kousin += ",J0105 =  " & Refer2("JISY08F42", "J4504", "NENDO = " & "'" & tb1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & tb1("tb1_TCD") & " And " & "HCD" & " = " & tb1("tb1_HCD"), "")

                    Sql_kousin += ",J0106 =  " & Refer2("JISY08F42", "J4505", "NENDO = " & "'" & tb1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & tb1("tb1_TCD") & " And " & "HCD" & " = " & tb1("tb1_HCD"), "")

                    Sql_kousin += ",J0108 =  " & J0105

                    Sql_kousin += ",J0109 =  " & J0106

                    ' Group 6 mirrors group 4 on columns J0111, J0112, J0115 and J0116.
                    Sql_kousin += ",J0113 =  " & (J0112 - J0113 - J0116 - J0117)

                    Sql_kousin += ",J0118 =  " & (J0112 - J0116)

                    Sql_kousin += ",J0119 =  " & J0113

                    ' J0121 and J0122 recompute Kei2A and Kei2B.
                    Sql_kousin += ",J0121 =  " & (Hiho4A + J0085 + Hiho5A + J0105 + Hiho6A)

                    Sql_kousin += ",J0122 =  " & (Hiho4B + J0086 + Hiho5B + J0106 + Hiho6B)

                    ' Applies only to HCD 1–299: (J3502 - J3509) + (J4502 - J4509). Any other HCD
                    ' writes 0.
                    Sql_kousin += ",J0123 =  " & If(tb1_HCD >= 1 And tb1_HCD <= 299, (J0081 - J0086) + (J0101 - J0106), 0)

                    ' Group 7 in column terms: J0133 = J0131 - J0132 - J0135 - J0136 and J0138 =
                    ' J0131 - J0135. J0139 takes Hiho7B.
                    Sql_kousin += ",J0133 =  " & (J0132 - J0133 - J0136 - J0137)

                    Sql_kousin += ",J0138 =  " & (J0132 - J0136)

                    Sql_kousin += ",J0139 =  " & Hiho7B

                    ' Group 8 in column terms: J0143 = J0141 - J0142 - J0145 - J0146 and J0148 =
                    ' J0141 - J0145. J0149 is column J0142 plus column J0147.
                    Sql_kousin += ",J0143 =  " & (J0142 - J0143 - J0146 - J0147)

                    Sql_kousin += ",J0148 =  " & (J0142 - J0146)

                    Sql_kousin += ",J0149 =  " & (J0143 + J0148)

                    ' J0151 and J0152 store the block 3 totals, Kei3A and Kei3B.
                    Sql_kousin += ",J0151 =  " & (Hiho7A + Hiho8A)

                    Sql_kousin += ",J0152 =  " & (Hiho7B + Hiho8B)

                    ' Group 9 follows group 7's layout on columns J0161 to J0166, with J0169
                    ' taking Hiho9B.
                    Sql_kousin += ",J0163 =  " & (J0162 - J0163 - J0166 - J0167)

                    Sql_kousin += ",J0168 =  " & (J0162 - J0166)

                    Sql_kousin += ",J0169 =  " & Hiho9B

                    ' Group 10 follows group 8's layout on columns J0171 to J0177.
                    Sql_kousin += ",J0173 =  " & (J0172 - J0173 - J0176 - J0177)

                    Sql_kousin += ",J0178 =  " & (J0172 - J0176)

                    Sql_kousin += ",J0179 =  " & (J0173 + J0178)

                    ' J0181 and J0182 store the block 4 totals.
                    Sql_kousin += ",J0181 =  " & (Hiho9A + Hiho10A)

                    Sql_kousin += ",J0182 =  " & (Hiho9B + Hiho10B)

                    ' J0191 and J0192 equal GokeiA and GokeiB.
                    Sql_kousin += ",J0191 =  " & (Kei1A + Kei2A + Kei3A + Kei4A)

                    Sql_kousin += ",J0192 =  " & (Kei1B + Kei2B + Kei3B + Kei4B)

                    ' Ratio of GokeiB to GokeiA, rounded to 8 places with ROUND_OFF and formatted
                    ' without group separators. A zero GokeiA writes 0 instead of dividing. For
                    ' example, 1000 / 3000 = 0.3333333333… becomes 0.33333333.
                    Sql_kousin += ",J0193 =  " & If(GokeiA = 0, 0, String.Format("{0:###########0.00000000}", DecimalRounder.Round(GokeiB / GokeiA, 8, enmRoundType.ROUND_OFF)))

                    ' PKSEQ comes from the row just read, so each UPDATE touches only that row.
                    Sql_kousin += " where PKSEQ = " & tb1("tb1_PKSEQ") & ";"
                    ' Each row is written as soon as it is computed, inside the read loop, with no
                    ' batching.
                    _database.ExecuteSql(Sql_kousin)

                End While

            End If

            ' Reached only after every selected row has been updated.
            J07041更 = True

        Catch ex As Exception
            ' Prefixes the method name to the message and keeps the original exception as the
            ' inner exception.
            Throw New Exception("J07041更 " & ex.Message, ex)
        Finally
            ' Disposes the reader whether the loop finished or threw. It is skipped when the query
            ' failed before tb1 was assigned.
            If tb1 IsNot Nothing Then
                tb1.Dispose()
            End If
        End Try
    End Function


End Class
