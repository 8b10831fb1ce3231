' Recalculates the derived figures of JISY0823 rows for one fiscal year and prefecture, and writes
' them back row by row. The single method selects the matching rows with one query. For each row
' it takes base amounts from the row, takes further amounts from JISY08F32A for the same
' NENDO/TCD/HCD, and takes a rate from 基礎率. It then combines these into section subtotals, grand
' totals and a ratio, and issues one UPDATE keyed by PKSEQ before reading the next row. The class
' members FiscalYear, PrefectureNumber, InsurerNumber, _database and _common must already be set
' when it is called. Option Strict Off is needed because the Object values from the reader and
' from Refer2 are assigned straight to Date and Decimal variables.
Option Strict Off
Option Explicit On

Imports System
Imports System.Data.Odbc

Partial Public Class ClsKousinJ
    ''' <summary>
    ''' gikbn1 chooses which insurers are processed: 0 selects only the HCD equal to InsurerNumber,
    ''' and 1 selects every HCD whose 保険者マスタ row has SEL = 1. Any other value matches no rows, so
    ''' nothing is updated and the method still returns True.
    ''' </summary>
    Public Function J07035更(ByVal gikbn1 As Integer) As Boolean

        Dim dr As OdbcDataReader = Nothing
        ' Only set to True after the loop completes, and every exception is rethrown, so the
        ' method either returns True or throws. It never returns False.
        Dim returnValue As Boolean = False
        Dim strsql As String
        Dim sqlstr As String
        ' The selected column list is aliased with a tb1_ prefix, and every dr(...) lookup below
        ' uses those aliases. A column read in the loop must also be added here, or the reader
        ' lookup fails at run time.
        strsql = "select "
        strsql = strsql & " tb1.PKSEQ as tb1_PKSEQ"
        strsql = strsql & ",tb1.NENDO as tb1_NENDO"
        strsql = strsql & ",tb1.TUKI as tb1_TUKI"
        strsql = strsql & ",tb1.TCD as tb1_TCD"
        strsql = strsql & ",tb1.HCD as tb1_HCD"
        strsql = strsql & ",tb1.DIV as tb1_DIV"
        strsql = strsql & ",tb1.CHKKEY as tb1_CHKKEY"
        strsql = strsql & ",tb1.J0001 as tb1_J0001"
        strsql = strsql & ",tb1.J0011 as tb1_J0011"
        strsql = strsql & ",tb1.J0012 as tb1_J0012"
        strsql = strsql & ",tb1.J0013 as tb1_J0013"
        strsql = strsql & ",tb1.J0015 as tb1_J0015"
        strsql = strsql & ",tb1.J0016 as tb1_J0016"
        strsql = strsql & ",tb1.J0017 as tb1_J0017"
        strsql = strsql & ",tb1.J0018 as tb1_J0018"
        strsql = strsql & ",tb1.J0019 as tb1_J0019"
        strsql = strsql & ",tb1.J0021 as tb1_J0021"
        strsql = strsql & ",tb1.J0022 as tb1_J0022"
        strsql = strsql & ",tb1.J0023 as tb1_J0023"
        strsql = strsql & ",tb1.J0025 as tb1_J0025"
        strsql = strsql & ",tb1.J0026 as tb1_J0026"
        strsql = strsql & ",tb1.J0027 as tb1_J0027"
        strsql = strsql & ",tb1.J0028 as tb1_J0028"
        strsql = strsql & ",tb1.J0029 as tb1_J0029"
        strsql = strsql & ",tb1.J0031 as tb1_J0031"
        strsql = strsql & ",tb1.J0032 as tb1_J0032"
        strsql = strsql & ",tb1.J0033 as tb1_J0033"
        strsql = strsql & ",tb1.J0035 as tb1_J0035"
        strsql = strsql & ",tb1.J0036 as tb1_J0036"
        strsql = strsql & ",tb1.J0037 as tb1_J0037"
        strsql = strsql & ",tb1.J0038 as tb1_J0038"
        strsql = strsql & ",tb1.J0039 as tb1_J0039"
        strsql = strsql & ",tb1.J0041 as tb1_J0041"
        strsql = strsql & ",tb1.J0042 as tb1_J0042"
        strsql = strsql & ",tb1.J0043 as tb1_J0043"
        strsql = strsql & ",tb1.J0045 as tb1_J0045"
        strsql = strsql & ",tb1.J0046 as tb1_J0046"
        strsql = strsql & ",tb1.J0047 as tb1_J0047"
        strsql = strsql & ",tb1.J0048 as tb1_J0048"
        strsql = strsql & ",tb1.J0049 as tb1_J0049"
        strsql = strsql & ",tb1.J0051 as tb1_J0051"
        strsql = strsql & ",tb1.J0052 as tb1_J0052"
        strsql = strsql & ",tb1.J0053 as tb1_J0053"
        strsql = strsql & ",tb1.J0055 as tb1_J0055"
        strsql = strsql & ",tb1.J0056 as tb1_J0056"
        strsql = strsql & ",tb1.J0057 as tb1_J0057"
        strsql = strsql & ",tb1.J0058 as tb1_J0058"
        strsql = strsql & ",tb1.J0059 as tb1_J0059"
        strsql = strsql & ",tb1.J0061 as tb1_J0061"
        strsql = strsql & ",tb1.J0062 as tb1_J0062"
        strsql = strsql & ",tb1.J0071 as tb1_J0071"
        strsql = strsql & ",tb1.J0072 as tb1_J0072"
        strsql = strsql & ",tb1.J0073 as tb1_J0073"
        strsql = strsql & ",tb1.J0075 as tb1_J0075"
        strsql = strsql & ",tb1.J0076 as tb1_J0076"
        strsql = strsql & ",tb1.J0078 as tb1_J0078"
        strsql = strsql & ",tb1.J0079 as tb1_J0079"
        strsql = strsql & ",tb1.J0081 as tb1_J0081"
        strsql = strsql & ",tb1.J0082 as tb1_J0082"
        strsql = strsql & ",tb1.J0083 as tb1_J0083"
        strsql = strsql & ",tb1.J0085 as tb1_J0085"
        strsql = strsql & ",tb1.J0086 as tb1_J0086"
        strsql = strsql & ",tb1.J0088 as tb1_J0088"
        strsql = strsql & ",tb1.J0089 as tb1_J0089"
        strsql = strsql & ",tb1.J0091 as tb1_J0091"
        strsql = strsql & ",tb1.J0092 as tb1_J0092"
        strsql = strsql & ",tb1.J0093 as tb1_J0093"
        strsql = strsql & ",tb1.J0095 as tb1_J0095"
        strsql = strsql & ",tb1.J0096 as tb1_J0096"
        strsql = strsql & ",tb1.J0098 as tb1_J0098"
        strsql = strsql & ",tb1.J0099 as tb1_J0099"
        strsql = strsql & ",tb1.J0101 as tb1_J0101"
        strsql = strsql & ",tb1.J0102 as tb1_J0102"
        strsql = strsql & ",tb1.J0103 as tb1_J0103"
        strsql = strsql & ",tb1.J0105 as tb1_J0105"
        strsql = strsql & ",tb1.J0106 as tb1_J0106"
        strsql = strsql & ",tb1.J0108 as tb1_J0108"
        strsql = strsql & ",tb1.J0109 as tb1_J0109"
        strsql = strsql & ",tb1.J0111 as tb1_J0111"
        strsql = strsql & ",tb1.J0112 as tb1_J0112"
        strsql = strsql & ",tb1.J0113 as tb1_J0113"
        strsql = strsql & ",tb1.J0115 as tb1_J0115"
        strsql = strsql & ",tb1.J0116 as tb1_J0116"
        strsql = strsql & ",tb1.J0118 as tb1_J0118"
        strsql = strsql & ",tb1.J0119 as tb1_J0119"
        strsql = strsql & ",tb1.J0121 as tb1_J0121"
        strsql = strsql & ",tb1.J0122 as tb1_J0122"
        strsql = strsql & ",tb1.J0131 as tb1_J0131"
        strsql = strsql & ",tb1.J0132 as tb1_J0132"
        strsql = strsql & ",tb1.J0133 as tb1_J0133"
        strsql = strsql & ",tb1.J0135 as tb1_J0135"
        strsql = strsql & ",tb1.J0136 as tb1_J0136"
        strsql = strsql & ",tb1.J0137 as tb1_J0137"
        strsql = strsql & ",tb1.J0138 as tb1_J0138"
        strsql = strsql & ",tb1.J0139 as tb1_J0139"
        strsql = strsql & ",tb1.J0141 as tb1_J0141"
        strsql = strsql & ",tb1.J0142 as tb1_J0142"
        strsql = strsql & ",tb1.J0143 as tb1_J0143"
        strsql = strsql & ",tb1.J0145 as tb1_J0145"
        strsql = strsql & ",tb1.J0146 as tb1_J0146"
        strsql = strsql & ",tb1.J0147 as tb1_J0147"
        strsql = strsql & ",tb1.J0148 as tb1_J0148"
        strsql = strsql & ",tb1.J0149 as tb1_J0149"
        strsql = strsql & ",tb1.J0151 as tb1_J0151"
        strsql = strsql & ",tb1.J0152 as tb1_J0152"
        strsql = strsql & ",tb1.J0161 as tb1_J0161"
        strsql = strsql & ",tb1.J0162 as tb1_J0162"
        strsql = strsql & ",tb1.J0163 as tb1_J0163"
        strsql = strsql & ",tb1.J0165 as tb1_J0165"
        strsql = strsql & ",tb1.J0166 as tb1_J0166"
        strsql = strsql & ",tb1.J0167 as tb1_J0167"
        strsql = strsql & ",tb1.J0168 as tb1_J0168"
        strsql = strsql & ",tb1.J0169 as tb1_J0169"
        strsql = strsql & ",tb1.J0171 as tb1_J0171"
        strsql = strsql & ",tb1.J0172 as tb1_J0172"
        strsql = strsql & ",tb1.J0173 as tb1_J0173"
        strsql = strsql & ",tb1.J0175 as tb1_J0175"
        strsql = strsql & ",tb1.J0176 as tb1_J0176"
        strsql = strsql & ",tb1.J0177 as tb1_J0177"
        strsql = strsql & ",tb1.J0178 as tb1_J0178"
        strsql = strsql & ",tb1.J0179 as tb1_J0179"
        strsql = strsql & ",tb1.J0181 as tb1_J0181"
        strsql = strsql & ",tb1.J0182 as tb1_J0182"
        strsql = strsql & ",tb1.J0191 as tb1_J0191"
        strsql = strsql & ",tb1.J0192 as tb1_J0192"
        strsql = strsql & ",tb1.J0193 as tb1_J0193"
        strsql = strsql & " from JISY0823 as tb1"
        ' FiscalYear is embedded as a quoted string literal, while the numeric keys below are
        ' embedded unquoted. All filter values are concatenated into the SQL text rather than
        ' passed as parameters.
        strsql = strsql & "  where tb1.NENDO =  '" & FiscalYear & "' "
        strsql = strsql & " and  tb1.TCD =  " & PrefectureNumber.ToString
        strsql = strsql & "  and  ((tb1.HCD =  " & InsurerNumber.ToString
        ' gikbn1 is written into the SQL as a literal, so the database evaluates "0 = 0" or "1 =
        ' 1" itself. The two OR branches are mutually exclusive, and each row passes through
        ' exactly one of them depending on the argument.
        strsql = strsql & "  and   " & gikbn1.ToString & " = 0)"
        ' The scalar subquery reads SEL from 保険者マスタ for the same TCD and HCD as the outer row. A
        ' row with no master entry yields NULL, which is not equal to 1, so that row is excluded
        ' in mode 1.
        strsql = strsql & " or ( (select SEL from 保険者マスタ where "
        strsql = strsql & " TCD = tb1.TCD"
        strsql = strsql & "  and  HCD = tb1.HCD)"
        strsql = strsql & "  = 1"
        strsql = strsql & "  and   " & gikbn1.ToString & "= 1))"
        ' The literal 001 is numeric 1, so this keeps only HCD values from 1 to 299 in both modes.
        strsql = strsql & "  and  tb1.HCD between 001 and 299 "

        Try
            dr = _database.ExecuteSql2(strsql)

            ' An empty result skips the loop entirely and still counts as success.
            If dr.HasRows Then

                Do While dr.Read()
                    ' The implicit conversion to Date happens here. The 基礎率 lookup further down
                    ' uses this Date variable, whereas the JISY08F32A lookups concatenate the raw
                    ' dr("tb1_NENDO") value.
                    Dim NENDO As Date = dr("tb1_NENDO")
                    Dim J0011 As Decimal = dr("tb1_J0011")
                    Dim J0012 As Decimal = dr("tb1_J0012")
                    Dim J0015 As Decimal = dr("tb1_J0015")
                    Dim J0016 As Decimal = dr("tb1_J0016")
                    Dim J0017 As Decimal = dr("tb1_J0017")
                    ' Each Refer2 call runs its own lookup against JISY08F32A with the same
                    ' NENDO/TCD/HCD filter and a different column name. Counting these, the later
                    ' ones and the 基礎率 call, each row triggers 31 Refer2 calls.
                    Dim J0014 As Decimal = Refer2("JISY08F32A", "J1508", "NENDO = '" & dr("tb1_NENDO") &
                                             "'" &
                                             " And " & "TCD" & " = " & dr("tb1_TCD") &
                                             " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim J0020 As Decimal = Refer2("JISY08F32A", "J1509", "NENDO = '" & dr("tb1_NENDO") &
                                             "'" &
                                             " And " & "TCD" & " = " & dr("tb1_TCD") &
                                             " And " & "HCD" & " = " & dr("tb1_HCD"), "")

                    Dim J0031 As Decimal = dr("tb1_J0031")
                    Dim J0032 As Decimal = dr("tb1_J0032")
                    Dim J0035 As Decimal = dr("tb1_J0035")
                    Dim J0036 As Decimal = dr("tb1_J0036")
                    Dim J0037 As Decimal = dr("tb1_J0037")
                    ' The local names do not match the target columns. The value read from J2508
                    ' is stored in column J0048, and the one read from J2509 (local J0041) is
                    ' stored in J0049, not J0041.
                    Dim J0040 As Decimal = Refer2("JISY08F32A", "J2508", "NENDO = '" & dr("tb1_NENDO") &
                                             "'" &
                                             " And " & "TCD" & " = " & dr("tb1_TCD") &
                                             " And " & "HCD" & " = " & dr("tb1_HCD"), "")

                    Dim J0041 As Decimal = Refer2("JISY08F32A", "J2509", "NENDO = '" & dr("tb1_NENDO") &
                                             "'" &
                                             " And " & "TCD" & " = " & dr("tb1_TCD") &
                                             " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim J0051 As Decimal = dr("tb1_J0051")
                    Dim J0052 As Decimal = dr("tb1_J0052")
                    Dim J0055 As Decimal = dr("tb1_J0055")
                    Dim J0056 As Decimal = dr("tb1_J0056")
                    Dim J0057 As Decimal = dr("tb1_J0057")
                    Dim J0071 As Decimal = dr("tb1_J0071")
                    Dim J0072 As Decimal = dr("tb1_J0072")
                    Dim J0075 As Decimal = dr("tb1_J0075")
                    Dim J0076 As Decimal = dr("tb1_J0076")
                    ' Likewise, J3508 and J3509 end up in columns J0088 and J0089, and the
                    ' J4508/J4509 values below end up in J0108 and J0109.
                    Dim J0070 As Decimal = Refer2("JISY08F32A", "J3508", "NENDO = '" & dr("tb1_NENDO") &
                                             "'" &
                                             " And " & "TCD" & " = " & dr("tb1_TCD") &
                                             " And " & "HCD" & " = " & dr("tb1_HCD"), "")

                    Dim J0080 As Decimal = Refer2("JISY08F32A", "J3509", "NENDO = '" & dr("tb1_NENDO") &
                                             "'" &
                                             " And " & "TCD" & " = " & dr("tb1_TCD") &
                                             " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim J0091 As Decimal = dr("tb1_J0091")
                    Dim J0092 As Decimal = dr("tb1_J0092")
                    Dim J0095 As Decimal = dr("tb1_J0095")
                    Dim J0096 As Decimal = dr("tb1_J0096")
                    Dim J0097 As Decimal = Refer2("JISY08F32A", "J4508", "NENDO = '" & dr("tb1_NENDO") &
                                             "'" &
                                             " And " & "TCD" & " = " & dr("tb1_TCD") &
                                             " And " & "HCD" & " = " & dr("tb1_HCD"), "")

                    Dim J0098 As Decimal = Refer2("JISY08F32A", "J4509", "NENDO = '" & dr("tb1_NENDO") &
                                             "'" &
                                             " And " & "TCD" & " = " & dr("tb1_TCD") &
                                             " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim J0111 As Decimal = dr("tb1_J0111")
                    Dim J0112 As Decimal = dr("tb1_J0112")
                    Dim J0115 As Decimal = dr("tb1_J0115")
                    Dim J0116 As Decimal = dr("tb1_J0116")

                    Dim J0131 As Decimal = dr("tb1_J0131")
                    Dim J0132 As Decimal = dr("tb1_J0132")
                    Dim J0135 As Decimal = dr("tb1_J0135")
                    Dim J0136 As Decimal = dr("tb1_J0136")
                    Dim J0141 As Decimal = dr("tb1_J0141")
                    Dim J0142 As Decimal = dr("tb1_J0142")
                    Dim J0145 As Decimal = dr("tb1_J0145")
                    Dim J0146 As Decimal = dr("tb1_J0146")
                    Dim J0147 As Decimal = dr("tb1_J0147")
                    Dim J0161 As Decimal = dr("tb1_J0161")
                    Dim J0162 As Decimal = dr("tb1_J0162")
                    Dim J0165 As Decimal = dr("tb1_J0165")
                    Dim J0166 As Decimal = dr("tb1_J0166")
                    Dim J0171 As Decimal = dr("tb1_J0171")
                    Dim J0172 As Decimal = dr("tb1_J0172")
                    Dim J0175 As Decimal = dr("tb1_J0175")
                    Dim J0176 As Decimal = dr("tb1_J0176")
                    Dim J0177 As Decimal = dr("tb1_J0177")

                    Dim 率 As Decimal

                    率 = Refer2("基礎率", "率", "年度 = '" & NENDO & "' And 区分コード = 09", "")
                    Dim J0011_J0013 As Decimal
                    Dim J0012_J0019 As Decimal
                    ' J0011_J0013 is the first section's base less its deduction, and J0012_J0019
                    ' adds J0017 to J0012. Both feed the section totals at J0061/J0062.
                    J0011_J0013 = J0011 - J0015
                    J0012_J0019 = J0012 + J0017
                    Dim J0029_J0039 As Decimal
                    Dim J0030_J0096 As Decimal
                    Dim J0039 As Decimal
                    Dim J0059 As Decimal
                    J0029_J0039 = J0031 - J0035
                    ' 80% of the net amount is rounded with ROUND_DOWN to zero decimals, then
                    ' formatted and parsed back so the value is whole, and J0037 is added.
                    ' Example: J0031 = 1,000 and J0035 = 105 give 895; 895 * 8 / 10 = 716, and
                    ' with J0037 = 50 the result is 766.
                    J0039 = CDbl(String.Format("{0:###,###,###,##0}", _common.Round(J0029_J0039 * 8 / 10, 0, enmRoundType.ROUND_DOWN))) + J0037

                    J0030_J0096 = J0051 - J0055
                    ' Same 80% rule as J0039, applied to the J0051/J0055 pair and adding J0057.
                    J0059 = CDbl(String.Format("{0:###,###,###,##0}", _common.Round(J0030_J0096 * 8 / 10, 0, enmRoundType.ROUND_DOWN))) + J0057

                    Dim J0011_J0029_J0051 As Decimal
                    Dim J0012_J0030_J0090 As Decimal
                    ' Left-hand total, stored in J0061: the three net bases plus the JISY08F32A
                    ' amounts J1508 and J2508.
                    J0011_J0029_J0051 = J0011_J0013 + J0014 + J0029_J0039 + J0040 + J0030_J0096
                    ' Right-hand total, stored in J0062: the adjusted J0012, the 80% results J0039
                    ' and J0059, and the JISY08F32A amounts J1509 and J2509.
                    J0012_J0030_J0090 = J0012_J0019 + J0020 + J0039 + J0041 + J0059

                    Dim J0070_J0072 As Decimal
                    Dim J0071_J0073 As Decimal
                    Dim J0090_J0092 As Decimal
                    Dim J0091_J0093 As Decimal
                    Dim J0110_J0112 As Decimal
                    Dim J0111_J0113 As Decimal
                    ' For the J0071, J0091 and J0111 groups the right-hand value is J0072, J0092
                    ' or J0112 as read, with no 80% rule and no additional amount.
                    J0070_J0072 = J0071 - J0075
                    J0071_J0073 = J0072
                    J0090_J0092 = J0091 - J0095
                    J0091_J0093 = J0092

                    J0110_J0112 = J0111 - J0115
                    J0111_J0113 = J0112

                    Dim J0090_J0110_J0130 As Decimal
                    Dim J0091_J0111_J0131 As Decimal
                    ' J0121 is built from the three net bases plus J3508 and J4508. J0122 below is
                    ' built from the three read values plus J3509 and J4509.
                    J0090_J0110_J0130 = J0070_J0072 + J0070 + J0090_J0092 + J0097 + J0110_J0112
                    J0091_J0111_J0131 = J0071_J0073 + J0080 + J0091_J0093 + J0098 + J0111_J0113

                    Dim J0130_J0132 As Decimal
                    Dim J0131_J0133 As Decimal
                    Dim J0140_J0142 As Decimal
                    Dim J0141_J0143 As Decimal
                    Dim J0140_J0142_J0144 As Decimal
                    J0130_J0132 = J0131 - J0135
                    ' This group applies 80% plus the rate as two separately rounded products.
                    ' Example: J0131 = 1,200 and J0135 = 200 give 1,000; with a rate of 0.05 this
                    ' is 800 + 50 = 850, stored in J0139.
                    J0131_J0133 = CDec(String.Format("{0:###,###,###,##0}", _common.Round(J0130_J0132 * 8 / 10, 0, enmRoundType.ROUND_DOWN)))
                    Dim J0131_J0133_率 As Decimal = CDec(String.Format("{0:###,###,###,##0}", _common.Round(J0130_J0132 * 率, 0, enmRoundType.ROUND_DOWN)))
                    ' Because the 80% part and the rate part are rounded separately here, while
                    ' J0161_J0163 rounds the combined product once, the two formulas are not
                    ' interchangeable.
                    J0131_J0133 = J0131_J0133 + J0131_J0133_率
                    J0140_J0142 = J0141 - J0145
                    J0141_J0143 = J0142 + J0147
                    ' J0151 sums the net bases of the J0131 and J0141 groups. J0152 sums the J0139
                    ' result with J0142 + J0147.
                    J0140_J0142_J0144 = J0130_J0132 + J0140_J0142
                    Dim J0141_J0143_J0145 As Decimal
                    J0141_J0143_J0145 = J0131_J0133 + J0141_J0143

                    Dim J0160_J0162 As Decimal
                    Dim J0161_J0163 As Decimal
                    Dim J0170_J0172 As Decimal
                    Dim J0171_J0173 As Decimal
                    Dim J0170_J0172_J0174 As Decimal
                    Dim J0171_J0173_J0175 As Decimal
                    J0160_J0162 = J0161 - J0165
                    ' 0.8 is a Double literal, so the factor and the product are computed in
                    ' Double, and CDec converts back before rounding. Example: a net base of 1,000
                    ' with a rate of 0.05 gives 1,000 * 0.85 = 850.
                    J0161_J0163 = CDec(String.Format("{0:###,###,###,##0}", _common.Round(CDec(J0160_J0162 * (0.8 + 率)), 0, enmRoundType.ROUND_DOWN)))
                    J0170_J0172 = J0171 - J0175
                    J0171_J0173 = J0172 + J0177

                    ' Combined subtotals for the J0161 and J0171 groups, stored in J0181 and
                    ' J0182.
                    J0170_J0172_J0174 = J0160_J0162 + J0170_J0172
                    J0171_J0173_J0175 = J0161_J0163 + J0171_J0173

                    ' Both are computed before the UPDATE is built. J0191 and J0192 below repeat
                    ' the same four-term sums, so the three columns stay consistent only while
                    ' these expressions match.
                    Dim J0193_Denominator As Decimal = J0011_J0029_J0051 + J0090_J0110_J0130 + J0140_J0142_J0144 + J0170_J0172_J0174
                    Dim J0193_Numerator As Decimal = J0012_J0030_J0090 + J0091_J0111_J0131 + J0141_J0143_J0145 + J0171_J0173_J0175

                    ' All values are concatenated with their default string form. A new SET item
                    ' must start with a comma to follow J0001.
                    sqlstr = "UPDATE JISY0823 SET "
                    sqlstr += " J0001 =  " & 率
                    ' J0013 stores the base less both deductions. Example: 1,000 - 300 - 100 - 50
                    ' = 550.
                    sqlstr += ",J0013 =  " & (J0011 - J0012 - J0015 - J0016)
                    ' J0018 and J0019 repeat the values computed earlier as J0011_J0013 and
                    ' J0012_J0019.
                    sqlstr += ",J0018 =  " & (J0011 - J0015)
                    sqlstr += ",J0019 =  " & (J0012 + J0017)

                    ' J0021 to J0027 are copied directly from JISY08F32A columns J1501 to J1506
                    ' for the same NENDO/TCD/HCD, without further calculation.
                    sqlstr += ",J0021 =  " & Refer2("JISY08F32A", "J1501", "NENDO = '" & dr("tb1_NENDO") &
                                        "'" &
                                        " And " & "TCD" & " = " & dr("tb1_TCD") &
                                        " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    sqlstr += ",J0022 =  " & Refer2("JISY08F32A", "J1502", "NENDO = '" & dr("tb1_NENDO") &
                                        "'" &
                                        " And " & "TCD" & " = " & dr("tb1_TCD") &
                                        " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    sqlstr += ",J0023 =  " & Refer2("JISY08F32A", "J1503", "NENDO = '" & dr("tb1_NENDO") &
                                        "'" &
                                        " And " & "TCD" & " = " & dr("tb1_TCD") &
                                        " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    sqlstr += ",J0025 =  " & Refer2("JISY08F32A", "J1504", "NENDO = '" & dr("tb1_NENDO") &
                                        "'" &
                                        " And " & "TCD" & " = " & dr("tb1_TCD") &
                                        " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    sqlstr += ",J0026 =  " & Refer2("JISY08F32A", "J1505", "NENDO = '" & dr("tb1_NENDO") &
                                        "'" & " And " & "TCD" & " = " & dr("tb1_TCD") &
                                        " And " & "HCD" & " = " & dr("tb1_HCD"), "")

                    sqlstr += ",J0027 =  " & Refer2("JISY08F32A", "J1506", "NENDO = '" & dr("tb1_NENDO") &
                                                                        "'" &
                                                                        " And " & "TCD" & " = " & dr("tb1_TCD") &
                                                                        " And " & "HCD" & " = " & dr("tb1_HCD"), "")

                    ' J0028 and J0029 store the J1508 and J1509 amounts that were already added
                    ' into the first section's totals.
                    sqlstr += ",J0028 =  " & J0014
                    sqlstr += ",J0029 =  " & J0020
                    ' The same base, net and 80% pattern repeats for the J0031 and J0051 groups.
                    ' The columns J0041 to J0047 are filled from J2501 to J2506.
                    sqlstr += ",J0033 =  " & (J0031 - J0032 - J0035 - J0036)
                    sqlstr += ",J0038 =  " & (J0031 - J0035)
                    sqlstr += ",J0039 =  " & J0039
                    sqlstr += ",J0041 =  " & Refer2("JISY08F32A", "J2501", "NENDO = '" & dr("tb1_NENDO") &
                                        "'" &
                                        " And " & "TCD" & " = " & dr("tb1_TCD") &
                                        " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    sqlstr += ",J0042 =  " & Refer2("JISY08F32A", "J2502", "NENDO = '" & dr("tb1_NENDO") &
                                        "'" &
                                        " And " & "TCD" & " = " & dr("tb1_TCD") &
                                        " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    sqlstr += ",J0043 =  " & Refer2("JISY08F32A", "J2503", "NENDO = '" & dr("tb1_NENDO") &
                                        "'" &
                                        " And " & "TCD" & " = " & dr("tb1_TCD") &
                                        " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    sqlstr += ",J0045 =  " & Refer2("JISY08F32A", "J2504", "NENDO = '" & dr("tb1_NENDO") &
                                        "'" &
                                        " And " & "TCD" & " = " & dr("tb1_TCD") &
                                        " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    sqlstr += ",J0046 =  " & Refer2("JISY08F32A", "J2505", "NENDO = '" & dr("tb1_NENDO") &
                                        "'" &
                                        " And " & "TCD" & " = " & dr("tb1_TCD") &
                                        " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    sqlstr += ",J0047 =  " & Refer2("JISY08F32A", "J2506", "NENDO = '" & dr("tb1_NENDO") &
                                        "'" &
                                        " And " & "TCD" & " = " & dr("tb1_TCD") &
                                        " And " & "HCD" & " = " & dr("tb1_HCD"), "")

                    sqlstr += ",J0048 =  " & J0040
                    sqlstr += ",J0049 =  " & J0041
                    sqlstr += ",J0053 =  " & (J0051 - J0052 - J0055 - J0056)
                    sqlstr += ",J0058 =  " & (J0051 - J0055)
                    sqlstr += ",J0059 =  " & J0059
                    ' Section totals computed before the UPDATE began.
                    sqlstr += ",J0061 =  " & J0011_J0029_J0051
                    sqlstr += ",J0062 =  " & J0012_J0030_J0090
                    sqlstr += ",J0073 =  " & (J0071 - J0072 - J0075 - J0076)
                    sqlstr += ",J0078 =  " & (J0071 - J0075)
                    ' J0079, J0099 and J0119 store the unmodified J0072, J0092 and J0112.
                    sqlstr += ",J0079 =  " & J0072
                    sqlstr += ",J0081 =  " & Refer2("JISY08F32A", "J3501", "NENDO = '" & dr("tb1_NENDO") &
                                        "'" &
                                        " And " & "TCD" & " = " & dr("tb1_TCD") &
                                        " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    sqlstr += ",J0082 =  " & Refer2("JISY08F32A", "J3502", "NENDO = '" & dr("tb1_NENDO") &
                                        "'" &
                                        " And " & "TCD" & " = " & dr("tb1_TCD") &
                                        " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    sqlstr += ",J0083 =  " & Refer2("JISY08F32A", "J3503", "NENDO = '" & dr("tb1_NENDO") &
                                        "'" &
                                        " And " & "TCD" & " = " & dr("tb1_TCD") &
                                        " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    sqlstr += ",J0085 =  " & Refer2("JISY08F32A", "J3504", "NENDO = '" & dr("tb1_NENDO") &
                                        "'" &
                                        " And " & "TCD" & " = " & dr("tb1_TCD") &
                                        " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    sqlstr += ",J0086 =  " & Refer2("JISY08F32A", "J3505", "NENDO = '" & dr("tb1_NENDO") &
                                        "'" &
                                        " And " & "TCD" & " = " & dr("tb1_TCD") &
                                        " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    ' J3508 and J3509 amounts. J0081 to J0086 above come from J3501 to J3505.
                    sqlstr += ",J0088 =  " & J0070
                    sqlstr += ",J0089 =  " & J0080
                    sqlstr += ",J0093 =  " & (J0091 - J0092 - J0095 - J0096)
                    sqlstr += ",J0098 =  " & (J0091 - J0095)
                    sqlstr += ",J0099 =  " & J0092
                    sqlstr += ",J0101 =  " & Refer2("JISY08F32A", "J4501", "NENDO = '" & dr("tb1_NENDO") &
                                        "'" &
                                        " And " & "TCD" & " = " & dr("tb1_TCD") &
                                        " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    sqlstr += ",J0102 =  " & Refer2("JISY08F32A", "J4502", "NENDO = '" & dr("tb1_NENDO") &
                                        "'" &
                                        " And " & "TCD" & " = " & dr("tb1_TCD") &
                                        " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    sqlstr += ",J0103 =  " & Refer2("JISY08F32A", "J4503", "NENDO = '" & dr("tb1_NENDO") &
                                        "'" &
                                        " And " & "TCD" & " = " & dr("tb1_TCD") &
                                        " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    sqlstr += ",J0105 =  " & Refer2("JISY08F32A", "J4504", "NENDO = '" & dr("tb1_NENDO") &
                                        "'" &
                                        " And " & "TCD" & " = " & dr("tb1_TCD") &
                                        " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    sqlstr += ",J0106 =  " & Refer2("JISY08F32A", "J4505", "NENDO = '" & dr("tb1_NENDO") &
                                        "'" &
                                        " And " & "TCD" & " = " & dr("tb1_TCD") &
                                        " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    ' J4508 and J4509 amounts. J0101 to J0106 above come from J4501 to J4505.
                    sqlstr += ",J0108 =  " & J0097
                    sqlstr += ",J0109 =  " & J0098
                    sqlstr += ",J0113 =  " & (J0111 - J0112 - J0115 - J0116)
                    sqlstr += ",J0118 =  " & (J0111 - J0115)
                    sqlstr += ",J0119 =  " & J0112
                    ' Subtotals of the J0071 to J0111 groups.
                    sqlstr += ",J0121 =  " & J0090_J0110_J0130
                    sqlstr += ",J0122 =  " & J0091_J0111_J0131

                    sqlstr += ",J0133 =  " & (J0131 - J0132 - J0135 - J0136)
                    sqlstr += ",J0138 =  " & (J0131 - J0135)
                    ' J0139 holds the combined 80% and rate result from J0131_J0133.
                    sqlstr += ",J0139 =  " & J0131_J0133
                    sqlstr += ",J0143 =  " & (J0141 - J0142 - J0145 - J0146)
                    sqlstr += ",J0148 =  " & (J0141 - J0145)
                    ' In VB, + binds tighter than &, so J0142 + J0147 is summed numerically before
                    ' concatenation. This equals J0141_J0143.
                    sqlstr += ",J0149 =  " & J0142 + J0147
                    sqlstr += ",J0151 =  " & J0140_J0142_J0144
                    sqlstr += ",J0152 =  " & J0141_J0143_J0145

                    sqlstr += ",J0163 =  " & (J0161 - J0162 - J0165 - J0166)
                    sqlstr += ",J0168 =  " & (J0161 - J0165)
                    ' J0169 holds the single-rounding result of net base times (0.8 + rate).
                    sqlstr += ",J0169 =  " & J0161_J0163

                    sqlstr += ",J0173 =  " & (J0171 - J0172 - J0175 - J0176)
                    sqlstr += ",J0178 =  " & (J0171 - J0175)
                    ' As with J0149, + is evaluated before &, so this writes J0172 + J0177.
                    sqlstr += ",J0179 =  " & J0172 + J0177
                    sqlstr += ",J0181 =  " & J0170_J0172_J0174
                    sqlstr += ",J0182 =  " & J0171_J0173_J0175
                    ' Grand totals over all groups: left-hand side into J0191, right-hand side
                    ' into J0192.
                    sqlstr += ",J0191 =  " & (J0011_J0029_J0051 + J0090_J0110_J0130 + J0140_J0142_J0144 + J0170_J0172_J0174)
                    sqlstr += ",J0192 =  " & (J0012_J0030_J0090 + J0091_J0111_J0131 + J0141_J0143_J0145 + J0171_J0173_J0175)

                    ' Decimal division by zero throws, so a zero total writes 0 instead. Otherwise
                    ' the ratio is rounded to 8 decimals with ROUND_OFF and printed with 8 places.
                    ' Example: 850 / 1,000 gives "0.85000000".
                    sqlstr += ",J0193 =  " & If(J0193_Denominator = 0, 0,
                          String.Format("{0:###########0.00000000}", _common.Round(J0193_Numerator / J0193_Denominator, 8, enmRoundType.ROUND_OFF)))

                    ' The update targets only the row just read, identified by its PKSEQ.
                    sqlstr += " where PKSEQ = " & dr("tb1_PKSEQ") & ";"

                    ' Each row is written before the next one is read, so a failure partway
                    ' through leaves earlier rows already updated.
                    _database.ExecuteSql(sqlstr)

                Loop

            End If
            returnValue = True

        Catch ex As Exception
            ' The method name is prefixed to the message, and the original exception is kept as
            ' the inner exception.
            Throw New Exception("J07035更 " & ex.Message, ex)
        Finally
            ' Runs on both success and failure, so the reader is released even when a lookup or
            ' update throws.
            If dr IsNot Nothing Then dr.Dispose()
        End Try

        Return (returnValue)

    End Function

End Class
