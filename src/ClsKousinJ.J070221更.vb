' Recalculates derived amounts for every JISY08K7 row with KBN '7221' in the current fiscal year
' and prefecture, and writes them back to the same row. One select picks the rows. For each row,
' some values come from the row itself, others from the JISY08KF722 row with the same NENDO, TCD,
' HCD and KBN through Refer2, and a rate comes from 基礎率. The method then works out differences,
' rounded-down nine-tenths shares, section subtotals, grand totals and a ratio, and sends one
' UPDATE keyed by PKSEQ. Option Strict Off lets the Object values from the reader and from Refer2
' be assigned straight to Decimal, Date and String locals.
Option Strict Off
Imports Microsoft.VisualBasic
Imports System
Imports System.Data.Odbc
Imports iTextSharp
Imports iTextSharp.text
Imports iTextSharp.text.pdf

Partial Public Class ClsKousinJ
    ''' <summary>
    ''' Returns True once every matching row has been updated. gikbn1 picks the scope: 0 limits it
    ''' to the row of InsurerNumber, and 1 takes every insurer that 保険者マスタ flags with SEL = 1. Any
    ''' other value matches neither branch, so no rows are read and the method still returns True.
    ''' In every case HCD must lie between 300 and 887.
    ''' </summary>
    Public Function J070221更(ByVal gikbn1 As Integer) As Boolean

        ' Starts as Nothing so the Finally block can tell whether ExecuteSql2 ever returned a
        ' reader before disposing it.
        Dim dr As OdbcDataReader = Nothing
        ' Becomes True only after the loop ends. Failures are rethrown, so they never return a
        ' value at all.
        Dim rtn As Boolean = False
        Dim sql As String = ""

        ' The tb1_ aliases are the names the dr(...) lookups below read, so an alias and its
        ' lookup must be renamed together.
        sql = "select "
        sql = sql + " tb1.PKSEQ as tb1_PKSEQ"
        sql = sql + ",tb1.NENDO as tb1_NENDO"
        sql = sql + ",tb1.TUKI as tb1_TUKI"
        sql = sql + ",tb1.TCD as tb1_TCD"
        sql = sql + ",tb1.HCD as tb1_HCD"
        sql = sql + ",tb1.DIV as tb1_DIV"
        sql = sql + ",tb1.KBN as tb1_KBN"
        sql = sql + ",tb1.CHKKEY as tb1_CHKKEY"
        sql = sql + ",tb1.J0001 as tb1_J0001"
        sql = sql + ",tb1.J0011 as tb1_J0011"
        sql = sql + ",tb1.J0012 as tb1_J0012"
        sql = sql + ",tb1.J0013 as tb1_J0013"
        sql = sql + ",tb1.J0015 as tb1_J0015"
        sql = sql + ",tb1.J0016 as tb1_J0016"
        sql = sql + ",tb1.J0017 as tb1_J0017"
        sql = sql + ",tb1.J0018 as tb1_J0018"
        sql = sql + ",tb1.J0019 as tb1_J0019"
        sql = sql + ",tb1.J0021 as tb1_J0021"
        sql = sql + ",tb1.J0022 as tb1_J0022"
        sql = sql + ",tb1.J0023 as tb1_J0023"
        sql = sql + ",tb1.J0025 as tb1_J0025"
        sql = sql + ",tb1.J0026 as tb1_J0026"
        sql = sql + ",tb1.J0027 as tb1_J0027"
        sql = sql + ",tb1.J0028 as tb1_J0028"
        sql = sql + ",tb1.J0029 as tb1_J0029"
        sql = sql + ",tb1.J0031 as tb1_J0031"
        sql = sql + ",tb1.J0032 as tb1_J0032"
        sql = sql + ",tb1.J0033 as tb1_J0033"
        sql = sql + ",tb1.J0035 as tb1_J0035"
        sql = sql + ",tb1.J0036 as tb1_J0036"
        sql = sql + ",tb1.J0037 as tb1_J0037"
        sql = sql + ",tb1.J0038 as tb1_J0038"
        sql = sql + ",tb1.J0039 as tb1_J0039"
        sql = sql + ",tb1.J0041 as tb1_J0041"
        sql = sql + ",tb1.J0042 as tb1_J0042"
        sql = sql + ",tb1.J0043 as tb1_J0043"
        sql = sql + ",tb1.J0045 as tb1_J0045"
        sql = sql + ",tb1.J0046 as tb1_J0046"
        sql = sql + ",tb1.J0047 as tb1_J0047"
        sql = sql + ",tb1.J0048 as tb1_J0048"
        sql = sql + ",tb1.J0049 as tb1_J0049"
        sql = sql + ",tb1.J0051 as tb1_J0051"
        sql = sql + ",tb1.J0052 as tb1_J0052"
        sql = sql + ",tb1.J0053 as tb1_J0053"
        sql = sql + ",tb1.J0055 as tb1_J0055"
        sql = sql + ",tb1.J0056 as tb1_J0056"
        sql = sql + ",tb1.J0057 as tb1_J0057"
        sql = sql + ",tb1.J0058 as tb1_J0058"
        sql = sql + ",tb1.J0059 as tb1_J0059"
        sql = sql + ",tb1.J0061 as tb1_J0061"
        sql = sql + ",tb1.J0062 as tb1_J0062"
        sql = sql + ",tb1.J0063 as tb1_J0063"
        sql = sql + ",tb1.J0071 as tb1_J0071"
        sql = sql + ",tb1.J0072 as tb1_J0072"
        sql = sql + ",tb1.J0073 as tb1_J0073"
        sql = sql + ",tb1.J0075 as tb1_J0075"
        sql = sql + ",tb1.J0076 as tb1_J0076"
        sql = sql + ",tb1.J0078 as tb1_J0078"
        sql = sql + ",tb1.J0079 as tb1_J0079"
        sql = sql + ",tb1.J0081 as tb1_J0081"
        sql = sql + ",tb1.J0082 as tb1_J0082"
        sql = sql + ",tb1.J0083 as tb1_J0083"
        sql = sql + ",tb1.J0085 as tb1_J0085"
        sql = sql + ",tb1.J0086 as tb1_J0086"
        sql = sql + ",tb1.J0088 as tb1_J0088"
        sql = sql + ",tb1.J0089 as tb1_J0089"
        sql = sql + ",tb1.J0091 as tb1_J0091"
        sql = sql + ",tb1.J0092 as tb1_J0092"
        sql = sql + ",tb1.J0093 as tb1_J0093"
        sql = sql + ",tb1.J0095 as tb1_J0095"
        sql = sql + ",tb1.J0096 as tb1_J0096"
        sql = sql + ",tb1.J0098 as tb1_J0098"
        sql = sql + ",tb1.J0099 as tb1_J0099"
        sql = sql + ",tb1.J0101 as tb1_J0101"
        sql = sql + ",tb1.J0102 as tb1_J0102"
        sql = sql + ",tb1.J0103 as tb1_J0103"
        sql = sql + ",tb1.J0105 as tb1_J0105"
        sql = sql + ",tb1.J0106 as tb1_J0106"
        sql = sql + ",tb1.J0108 as tb1_J0108"
        sql = sql + ",tb1.J0109 as tb1_J0109"
        sql = sql + ",tb1.J0111 as tb1_J0111"
        sql = sql + ",tb1.J0112 as tb1_J0112"
        sql = sql + ",tb1.J0113 as tb1_J0113"
        sql = sql + ",tb1.J0115 as tb1_J0115"
        sql = sql + ",tb1.J0116 as tb1_J0116"
        sql = sql + ",tb1.J0118 as tb1_J0118"
        sql = sql + ",tb1.J0119 as tb1_J0119"
        sql = sql + ",tb1.J0121 as tb1_J0121"
        sql = sql + ",tb1.J0122 as tb1_J0122"
        sql = sql + ",tb1.J0123 as tb1_J0123"
        sql = sql + ",tb1.J0131 as tb1_J0131"
        sql = sql + ",tb1.J0132 as tb1_J0132"
        sql = sql + ",tb1.J0133 as tb1_J0133"
        sql = sql + ",tb1.J0135 as tb1_J0135"
        sql = sql + ",tb1.J0136 as tb1_J0136"
        sql = sql + ",tb1.J0137 as tb1_J0137"
        sql = sql + ",tb1.J0138 as tb1_J0138"
        sql = sql + ",tb1.J0139 as tb1_J0139"
        sql = sql + ",tb1.J0141 as tb1_J0141"
        sql = sql + ",tb1.J0142 as tb1_J0142"
        sql = sql + ",tb1.J0143 as tb1_J0143"
        sql = sql + ",tb1.J0145 as tb1_J0145"
        sql = sql + ",tb1.J0146 as tb1_J0146"
        sql = sql + ",tb1.J0147 as tb1_J0147"
        sql = sql + ",tb1.J0148 as tb1_J0148"
        sql = sql + ",tb1.J0149 as tb1_J0149"
        sql = sql + ",tb1.J0151 as tb1_J0151"
        sql = sql + ",tb1.J0152 as tb1_J0152"
        sql = sql + ",tb1.J0161 as tb1_J0161"
        sql = sql + ",tb1.J0162 as tb1_J0162"
        sql = sql + ",tb1.J0163 as tb1_J0163"
        sql = sql + ",tb1.J0165 as tb1_J0165"
        sql = sql + ",tb1.J0166 as tb1_J0166"
        sql = sql + ",tb1.J0167 as tb1_J0167"
        sql = sql + ",tb1.J0168 as tb1_J0168"
        sql = sql + ",tb1.J0169 as tb1_J0169"
        sql = sql + ",tb1.J0171 as tb1_J0171"
        sql = sql + ",tb1.J0172 as tb1_J0172"
        sql = sql + ",tb1.J0173 as tb1_J0173"
        sql = sql + ",tb1.J0175 as tb1_J0175"
        sql = sql + ",tb1.J0176 as tb1_J0176"
        sql = sql + ",tb1.J0177 as tb1_J0177"
        sql = sql + ",tb1.J0178 as tb1_J0178"
        sql = sql + ",tb1.J0179 as tb1_J0179"
        sql = sql + ",tb1.J0181 as tb1_J0181"
        sql = sql + ",tb1.J0182 as tb1_J0182"
        sql = sql + ",tb1.J0191 as tb1_J0191"
        sql = sql + ",tb1.J0192 as tb1_J0192"
        sql = sql + ",tb1.J0193 as tb1_J0193"
        sql = sql + " from JISY08K7 as tb1"
        ' NENDO is compared as a quoted string, while TCD, HCD and gikbn1 are inlined as bare
        ' numbers. With gikbn1 = 0 and InsurerNumber = 350, the filter becomes "(HCD = 350 and 0 =
        ' 0) or (... and 0 = 1)" and keeps only HCD 350. With gikbn1 = 1, the first branch is
        ' false and the 保険者マスタ subquery must yield 1. That scalar subquery must return at most one
        ' row for each TCD/HCD pair, or the database rejects the comparison.
        sql = sql + "  where tb1.NENDO =  '" & FiscalYear & "' " _
        & " and  tb1.TCD =  " & PrefectureNumber.ToString() & " " _
        & " and  ((tb1.HCD =  " & InsurerNumber.ToString() & "  and   " & gikbn1.ToString() & " = 0) or " _
        & "( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD) " _
        & " = 1  and   " & gikbn1.ToString() & "= 1))" _
        & "  and  tb1.HCD between 300 and 887" _
        & "  and  tb1.KBN = '7221' "

        Try
            ' The reader stays open for the whole loop, while Refer2 lookups and ExecuteSql
            ' updates run against the database for each row.
            dr = _database.ExecuteSql2(sql)

            ' Rebuilt from scratch for each row and sent as a single UPDATE statement.
            Dim strSQL As String
            ' The NENDO value is converted implicitly to Date. When it is later concatenated into
            ' the 基礎率 criteria, its text form follows the current culture's date format.
            Dim eNENDO As Date
            Dim eKBN As String
            ' E-prefixed locals hold values read from the current row or looked up in JISY08KF722.
            ' Their numbers do not match the column names, for example E1501 holds column J0031.
            Dim E0011 As Decimal
            Dim E0012 As Decimal
            Dim E0015 As Decimal
            Dim E0016 As Decimal
            Dim E0017 As Decimal
            Dim E0015X As Decimal
            Dim E0016X As Decimal
            Dim E1501 As Decimal
            Dim E1502 As Decimal
            Dim E1503 As Decimal
            Dim E1504 As Decimal
            Dim E1505 As Decimal
            Dim E1506 As Decimal
            Dim E1507 As Decimal
            Dim E0031 As Decimal
            Dim E0032 As Decimal
            Dim E0035 As Decimal
            Dim E0036 As Decimal
            Dim E0037 As Decimal
            Dim E2503 As Decimal
            Dim E2504 As Decimal
            Dim E2505 As Decimal
            Dim E2506 As Decimal
            Dim E2501 As Decimal
            Dim E2502 As Decimal
            Dim E3501 As Decimal
            Dim E3502 As Decimal
            Dim E3503 As Decimal
            Dim E3504 As Decimal
            Dim E3505 As Decimal
            Dim E3509 As Decimal
            Dim E4501 As Decimal
            Dim E4502 As Decimal
            Dim E4503 As Decimal
            Dim E4504 As Decimal
            Dim E5501 As Decimal
            Dim E5502 As Decimal
            Dim E5503 As Decimal
            Dim E5504 As Decimal
            Dim E6501 As Decimal
            Dim E6502 As Decimal
            Dim E6503 As Decimal
            Dim E6504 As Decimal
            Dim E6505 As Decimal
            Dim E7501 As Decimal
            Dim E7502 As Decimal
            Dim E7503 As Decimal
            Dim E7504 As Decimal
            Dim E7601 As Decimal
            Dim E7602 As Decimal
            Dim E7603 As Decimal
            Dim E7604 As Decimal
            Dim E7605 As Decimal
            ' J-prefixed locals hold computed results. They too differ from the columns they are
            ' written to, for example local J0012 goes to column J0018 and local J0011 goes to
            ' J0001.
            Dim J0011 As Decimal
            Dim J0012 As Decimal
            Dim J0013 As Decimal
            Dim J0031 As Decimal
            Dim J0032 As Decimal
            Dim J0051 As Decimal
            Dim J0052 As Decimal
            Dim J0018 As Decimal
            Dim J0019 As Decimal
            Dim J0071 As Decimal
            Dim J0072 As Decimal
            Dim J0091 As Decimal
            Dim J0092 As Decimal
            Dim J0111 As Decimal
            Dim J0112 As Decimal
            Dim J0121 As Decimal
            Dim J0122 As Decimal
            Dim J0131 As Decimal
            Dim J0132 As Decimal
            Dim J0141 As Decimal
            Dim J0142 As Decimal
            Dim J0151 As Decimal
            Dim J0152 As Decimal
            Dim J0161 As Decimal
            Dim J0162 As Decimal
            Dim J0171 As Decimal
            Dim J0172 As Decimal
            Dim J0181 As Decimal
            Dim J0182 As Decimal
            Dim J0191 As Decimal
            Dim J0192 As Decimal


            ' An empty result skips the loop entirely and the method still reports success.
            If dr.HasRows Then

                ' Rows are handled independently, and each one is read, calculated and updated
                ' before the next Read.
                While dr.Read

                    ' A NULL in any column read here cannot be converted to Date, String or
                    ' Decimal. The conversion throws, and the Catch block wraps the error, which
                    ' ends the whole run.
                    eNENDO = dr("tb1_NENDO")
                    eKBN = dr("tb1_KBN")
                    E0011 = dr("tb1_J0011")
                    E0012 = dr("tb1_J0012")
                    E0015 = dr("tb1_J0015")
                    E0016 = dr("tb1_J0016")
                    E0017 = dr("tb1_J0017")
                    ' Each Refer2 call repeats the same NENDO/TCD/HCD/KBN criteria against
                    ' JISY08KF722 and reads one named column. E0015X takes J1508 and E0016X takes
                    ' J1509. The result is converted implicitly to Decimal.
                    E0015X = Refer2("JISY08KF722", "J1508", "NENDO = " & "'" & dr("tb1_NENDO") & "'" _
                            & " And " & "TCD" & " = " & dr("tb1_TCD") _
                            & " And " & "HCD" & " = " & dr("tb1_HCD") _
                            & " And " & "KBN" & " = " & "'" & eKBN & "'", "")
                    E0016X = Refer2("JISY08KF722", "J1509", "NENDO = " & "'" & dr("tb1_NENDO") & "'" _
                            & " And " & "TCD" & " = " & dr("tb1_TCD") _
                            & " And " & "HCD" & " = " & dr("tb1_HCD") _
                            & " And " & "KBN" & " = " & "'" & eKBN & "'", "")
                    ' Second group: E1501 to E1505 come from columns J0031, J0032, J0035, J0036
                    ' and J0037.
                    E1501 = dr("tb1_J0031")
                    E1502 = dr("tb1_J0032")
                    E1503 = dr("tb1_J0035")
                    E1504 = dr("tb1_J0036")
                    E1505 = dr("tb1_J0037")
                    ' E1506 and E1507 take J2508 and J2509 from JISY08KF722. They feed the
                    ' first-section totals and are also written back as J0048 and J0049.
                    E1506 = Refer2("JISY08KF722", "J2508", "NENDO = " & "'" & dr("tb1_NENDO") & "'" _
                            & " And " & "TCD" & " = " & dr("tb1_TCD") _
                            & " And " & "HCD" & " = " & dr("tb1_HCD") _
                            & " And " & "KBN" & " = " & "'" & eKBN & "'", "")
                    E1507 = Refer2("JISY08KF722", "J2509", "NENDO = " & "'" & dr("tb1_NENDO") & "'" _
                            & " And " & "TCD" & " = " & dr("tb1_TCD") _
                            & " And " & "HCD" & " = " & dr("tb1_HCD") _
                            & " And " & "KBN" & " = " & "'" & eKBN & "'", "")
                    ' Third group: E0031 to E0037 come from columns J0051 to J0057. The "E003x"
                    ' names repeat the pattern of the first group, not the column numbers.
                    E0031 = dr("tb1_J0051")
                    E0032 = dr("tb1_J0052")
                    E0035 = dr("tb1_J0055")
                    E0036 = dr("tb1_J0056")
                    E0037 = dr("tb1_J0057")
                    ' The J0077 column is not read for this group, so J0072 below takes E2504 with
                    ' nothing added.
                    E2503 = dr("tb1_J0071")
                    E2504 = dr("tb1_J0072")
                    E2505 = dr("tb1_J0075")
                    E2506 = dr("tb1_J0076")
                    ' E2501 and E2502 (J3508, J3509) are added into the second-section totals
                    ' J0121 and J0122.
                    E2501 = Refer2("JISY08KF722", "J3508", "NENDO = " & "'" & dr("tb1_NENDO") & "'" _
                            & " And " & "TCD" & " = " & dr("tb1_TCD") _
                            & " And " & "HCD" & " = " & dr("tb1_HCD") _
                            & " And " & "KBN" & " = " & "'" & eKBN & "'", "")
                    E2502 = Refer2("JISY08KF722", "J3509", "NENDO = " & "'" & dr("tb1_NENDO") & "'" _
                            & " And " & "TCD" & " = " & dr("tb1_TCD") _
                            & " And " & "HCD" & " = " & dr("tb1_HCD") _
                            & " And " & "KBN" & " = " & "'" & eKBN & "'", "")
                    E3501 = dr("tb1_J0091")
                    E3502 = dr("tb1_J0092")
                    E3503 = dr("tb1_J0095")
                    E3504 = dr("tb1_J0096")
                    ' E3505 and E3509 (J4508, J4509) also go into the second-section totals.
                    E3505 = Refer2("JISY08KF722", "J4508", "NENDO = " & "'" & dr("tb1_NENDO") & "'" _
                            & " And " & "TCD" & " = " & dr("tb1_TCD") _
                            & " And " & "HCD" & " = " & dr("tb1_HCD") _
                            & " And " & "KBN" & " = " & "'" & eKBN & "'", "")
                    E3509 = Refer2("JISY08KF722", "J4509", "NENDO = " & "'" & dr("tb1_NENDO") & "'" _
                            & " And " & "TCD" & " = " & dr("tb1_TCD") _
                            & " And " & "HCD" & " = " & dr("tb1_HCD") _
                            & " And " & "KBN" & " = " & "'" & eKBN & "'", "")
                    ' The remaining groups read their first, second, fifth and sixth columns.
                    ' Groups 0141 and 0171 also read their seventh column (E6505, E7605).
                    E4501 = dr("tb1_J0111")
                    E4502 = dr("tb1_J0112")
                    E4503 = dr("tb1_J0115")
                    E4504 = dr("tb1_J0116")
                    E5501 = dr("tb1_J0131")
                    E5502 = dr("tb1_J0132")
                    E5503 = dr("tb1_J0135")
                    E5504 = dr("tb1_J0136")
                    E6501 = dr("tb1_J0141")
                    E6502 = dr("tb1_J0142")
                    E6503 = dr("tb1_J0145")
                    E6504 = dr("tb1_J0146")
                    E6505 = dr("tb1_J0147")
                    E7501 = dr("tb1_J0161")
                    E7502 = dr("tb1_J0162")
                    E7503 = dr("tb1_J0165")
                    E7504 = dr("tb1_J0166")
                    E7601 = dr("tb1_J0171")
                    E7602 = dr("tb1_J0172")
                    E7603 = dr("tb1_J0175")
                    E7604 = dr("tb1_J0176")
                    E7605 = dr("tb1_J0177")
                    ' The rate is looked up in 基礎率 for the row's year with 区分コード 13 and rounded to
                    ' 8 decimals. It is stored in J0001 and scales the extra shares in J0132 and
                    ' J0162.
                    J0011 = _common.Round(Refer2("基礎率", "率", "年度 = " & "'" & eNENDO & "'" & " And 区分コード = 13", ""), 8, enmRoundType.ROUND_OFF)
                    ' Each group's difference is its first column minus its fifth. For example,
                    ' J0011 = 5000 and J0015 = 800 give 4200.
                    J0012 = E0011 - E0015
                    J0013 = E0012 + E0017
                    J0031 = E1501 - E1503
                    ' Nine-tenths of the difference is rounded down to a whole number before the
                    ' seventh column is added. For example, J0031 = 1235 gives 1111.5, which
                    ' becomes 1111, and then E1505 is added.
                    J0032 = _common.Round((J0031 * 9 / 10), 0, enmRoundType.ROUND_DOWN) + E1505
                    J0051 = E0031 - E0035
                    J0052 = _common.Round((J0051 * 9 / 10), 0, enmRoundType.ROUND_DOWN) + E0037
                    ' First-section totals combine the three group results with the two looked-up
                    ' pairs. They are written to J0061 and J0062, and both flow into the grand
                    ' totals.
                    J0018 = J0012 + E0015X + J0031 + E1506 + J0051
                    J0019 = J0013 + E0016X + J0032 + E1507 + J0052
                    ' This section has no nine-tenths step: each second value is copied unchanged
                    ' and only the difference is computed.
                    J0071 = E2503 - E2505
                    J0072 = E2504
                    J0091 = E3501 - E3503
                    J0092 = E3502
                    J0111 = E4501 - E4503
                    J0112 = E4502
                    ' Second-section totals, built the same way as J0018/J0019 from the three
                    ' groups and the two looked-up pairs.
                    J0121 = J0071 + E2501 + J0091 + E3505 + J0111
                    J0122 = J0072 + E2502 + J0092 + E3509 + J0112
                    J0131 = E5501 - E5503
                    ' The two shares are rounded down separately and then summed. With J0131 =
                    ' 1005 and a rate of 0.15, this gives 904 + 150 = 1054, whereas rounding the
                    ' combined product once would give 1055.
                    J0132 = _common.Round((J0131 * 9 / 10), 0, enmRoundType.ROUND_DOWN) + _common.Round((J0131 * J0011), 0, enmRoundType.ROUND_DOWN)
                    J0141 = E6501 - E6503
                    J0142 = E6502 + E6505
                    ' Third-section totals add the two group results of that section.
                    J0151 = J0131 + J0141
                    J0152 = J0132 + J0142
                    J0161 = E7501 - E7503
                    ' Unlike J0132, the combined factor is applied before a single round-down. The
                    ' 0.9 is a Double literal, so this product is evaluated as Double before
                    ' rounding.
                    J0162 = _common.Round((J0161 * (0.9 + J0011)), 0, enmRoundType.ROUND_DOWN)
                    J0171 = E7601 - E7603
                    J0172 = E7602 + E7605
                    J0181 = J0161 + J0171
                    J0182 = J0162 + J0172
                    ' Grand totals add the four section totals. J0193 below divides the second
                    ' total by the first.
                    J0191 = J0018 + J0121 + J0151 + J0181
                    J0192 = J0019 + J0122 + J0152 + J0182


                    ' The & operator turns each Decimal into text using the current culture, so
                    ' the statement relies on a period as the decimal separator.
                    strSQL = "UPDATE JISY08K7 SET "
                    strSQL += " J0001 =  " & J0011
                    ' Each group's third column receives first minus second minus fifth minus
                    ' sixth. For example, 1000 - 200 - 100 - 50 = 650.
                    strSQL += ",J0013 =  " & (E0011 - E0012 - E0015 - E0016)
                    strSQL += ",J0018 =  " & J0012
                    strSQL += ",J0019 =  " & J0013
                    ' J0021 through J0027 are copied unchanged from JISY08KF722 columns J1501 to
                    ' J1506. Each value is a separate lookup with identical criteria.
                    strSQL += ",J0021 =  " & Refer2("JISY08KF722", "J1501", "NENDO = " & "'" & dr("tb1_NENDO") & "'" _
                            & " And " & "TCD" & " = " & dr("tb1_TCD") _
                            & " And " & "HCD" & " = " & dr("tb1_HCD") _
                            & " And " & "KBN" & " = " & "'" & eKBN & "'", "")
                    strSQL += ",J0022 =  " & Refer2("JISY08KF722", "J1502", "NENDO = " & "'" & dr("tb1_NENDO") & "'" _
                            & " And " & "TCD" & " = " & dr("tb1_TCD") _
                            & " And " & "HCD" & " = " & dr("tb1_HCD") _
                            & " And " & "KBN" & " = " & "'" & eKBN & "'", "")
                    strSQL += ",J0023 =  " & Refer2("JISY08KF722", "J1503", "NENDO = " & "'" & dr("tb1_NENDO") & "'" _
                            & " And " & "TCD" & " = " & dr("tb1_TCD") _
                            & " And " & "HCD" & " = " & dr("tb1_HCD") _
                            & " And " & "KBN" & " = " & "'" & eKBN & "'", "")
                    strSQL += ",J0025 =  " & Refer2("JISY08KF722", "J1504", "NENDO = " & "'" & dr("tb1_NENDO") & "'" _
                            & " And " & "TCD" & " = " & dr("tb1_TCD") _
                            & " And " & "HCD" & " = " & dr("tb1_HCD") _
                            & " And " & "KBN" & " = " & "'" & eKBN & "'", "")
                    strSQL += ",J0026 =  " & Refer2("JISY08KF722", "J1505", "NENDO = " & "'" & dr("tb1_NENDO") & "'" _
                            & " And " & "TCD" & " = " & dr("tb1_TCD") _
                            & " And " & "HCD" & " = " & dr("tb1_HCD") _
                            & " And " & "KBN" & " = " & "'" & eKBN & "'", "")
                    strSQL += ",J0027 =  " & Refer2("JISY08KF722", "J1506", "NENDO = " & "'" & dr("tb1_NENDO") & "'" _
                            & " And " & "TCD" & " = " & dr("tb1_TCD") _
                            & " And " & "HCD" & " = " & dr("tb1_HCD") _
                            & " And " & "KBN" & " = " & "'" & eKBN & "'", "")
                    ' The J1508/J1509 values are stored here as well as being folded into
                    ' J0018/J0019.
                    strSQL += ",J0028 =  " & E0015X
                    strSQL += ",J0029 =  " & E0016X
                    strSQL += ",J0033 =  " & (E1501 - E1502 - E1503 - E1504)
                    strSQL += ",J0038 =  " & J0031
                    strSQL += ",J0039 =  " & J0032
                    ' J0041 through J0047 mirror JISY08KF722 columns J2501 to J2506.
                    strSQL += ",J0041 =  " & Refer2("JISY08KF722", "J2501", "NENDO = " & "'" & dr("tb1_NENDO") & "'" _
                            & " And " & "TCD" & " = " & dr("tb1_TCD") _
                            & " And " & "HCD" & " = " & dr("tb1_HCD") _
                            & " And " & "KBN" & " = " & "'" & eKBN & "'", "")
                    strSQL += ",J0042 =  " & Refer2("JISY08KF722", "J2502", "NENDO = " & "'" & dr("tb1_NENDO") & "'" _
                            & " And " & "TCD" & " = " & dr("tb1_TCD") _
                            & " And " & "HCD" & " = " & dr("tb1_HCD") _
                            & " And " & "KBN" & " = " & "'" & eKBN & "'", "")
                    strSQL += ",J0043 =  " & Refer2("JISY08KF722", "J2503", "NENDO = " & "'" & dr("tb1_NENDO") & "'" _
                            & " And " & "TCD" & " = " & dr("tb1_TCD") _
                            & " And " & "HCD" & " = " & dr("tb1_HCD") _
                            & " And " & "KBN" & " = " & "'" & eKBN & "'", "")
                    strSQL += ",J0045 =  " & Refer2("JISY08KF722", "J2504", "NENDO = " & "'" & dr("tb1_NENDO") & "'" _
                            & " And " & "TCD" & " = " & dr("tb1_TCD") _
                            & " And " & "HCD" & " = " & dr("tb1_HCD") _
                            & " And " & "KBN" & " = " & "'" & eKBN & "'", "")
                    strSQL += ",J0046 =  " & Refer2("JISY08KF722", "J2505", "NENDO = " & "'" & dr("tb1_NENDO") & "'" _
                            & " And " & "TCD" & " = " & dr("tb1_TCD") _
                            & " And " & "HCD" & " = " & dr("tb1_HCD") _
                            & " And " & "KBN" & " = " & "'" & eKBN & "'", "")
                    strSQL += ",J0047 =  " & Refer2("JISY08KF722", "J2506", "NENDO = " & "'" & dr("tb1_NENDO") & "'" _
                            & " And " & "TCD" & " = " & dr("tb1_TCD") _
                            & " And " & "HCD" & " = " & dr("tb1_HCD") _
                            & " And " & "KBN" & " = " & "'" & eKBN & "'", "")
                    strSQL += ",J0048 =  " & E1506
                    strSQL += ",J0049 =  " & E1507
                    strSQL += ",J0053 =  " & (E0031 - E0032 - E0035 - E0036)
                    strSQL += ",J0058 =  " & J0051
                    strSQL += ",J0059 =  " & J0052
                    ' First-section totals are stored here, and J0063 is always reset to 0 for
                    ' every updated row.
                    strSQL += ",J0061 =  " & J0018
                    strSQL += ",J0062 =  " & J0019
                    strSQL += ",J0063 =  " & 0
                    strSQL += ",J0073 =  " & (E2503 - E2504 - E2505 - E2506)
                    strSQL += ",J0078 =  " & J0071
                    strSQL += ",J0079 =  " & J0072
                    ' J0081 through J0086 mirror JISY08KF722 columns J3501 to J3505.
                    strSQL += ",J0081 =  " & Refer2("JISY08KF722", "J3501", "NENDO = " & "'" & dr("tb1_NENDO") & "'" _
                            & " And " & "TCD" & " = " & dr("tb1_TCD") _
                            & " And " & "HCD" & " = " & dr("tb1_HCD") _
                            & " And " & "KBN" & " = " & "'" & eKBN & "'", "")
                    strSQL += ",J0082 =  " & Refer2("JISY08KF722", "J3502", "NENDO = " & "'" & dr("tb1_NENDO") & "'" _
                            & " And " & "TCD" & " = " & dr("tb1_TCD") _
                            & " And " & "HCD" & " = " & dr("tb1_HCD") _
                            & " And " & "KBN" & " = " & "'" & eKBN & "'", "")
                    strSQL += ",J0083 =  " & Refer2("JISY08KF722", "J3503", "NENDO = " & "'" & dr("tb1_NENDO") & "'" _
                            & " And " & "TCD" & " = " & dr("tb1_TCD") _
                            & " And " & "HCD" & " = " & dr("tb1_HCD") _
                            & " And " & "KBN" & " = " & "'" & eKBN & "'", "")
                    strSQL += ",J0085 =  " & Refer2("JISY08KF722", "J3504", "NENDO = " & "'" & dr("tb1_NENDO") & "'" _
                            & " And " & "TCD" & " = " & dr("tb1_TCD") _
                            & " And " & "HCD" & " = " & dr("tb1_HCD") _
                            & " And " & "KBN" & " = " & "'" & eKBN & "'", "")
                    strSQL += ",J0086 =  " & Refer2("JISY08KF722", "J3505", "NENDO = " & "'" & dr("tb1_NENDO") & "'" _
                            & " And " & "TCD" & " = " & dr("tb1_TCD") _
                            & " And " & "HCD" & " = " & dr("tb1_HCD") _
                            & " And " & "KBN" & " = " & "'" & eKBN & "'", "")
                    strSQL += ",J0088 =  " & E2501
                    strSQL += ",J0089 =  " & E2502
                    strSQL += ",J0093 =  " & (E3501 - E3502 - E3503 - E3504)
                    strSQL += ",J0098 =  " & J0091
                    strSQL += ",J0099 =  " & J0092
                    ' J0101 through J0106 mirror JISY08KF722 columns J4501 to J4505.
                    strSQL += ",J0101 =  " & Refer2("JISY08KF722", "J4501", "NENDO = " & "'" & dr("tb1_NENDO") & "'" _
                            & " And " & "TCD" & " = " & dr("tb1_TCD") _
                            & " And " & "HCD" & " = " & dr("tb1_HCD") _
                            & " And " & "KBN" & " = " & "'" & eKBN & "'", "")
                    strSQL += ",J0102 =  " & Refer2("JISY08KF722", "J4502", "NENDO = " & "'" & dr("tb1_NENDO") & "'" _
                            & " And " & "TCD" & " = " & dr("tb1_TCD") _
                            & " And " & "HCD" & " = " & dr("tb1_HCD") _
                            & " And " & "KBN" & " = " & "'" & eKBN & "'", "")
                    strSQL += ",J0103 =  " & Refer2("JISY08KF722", "J4503", "NENDO = " & "'" & dr("tb1_NENDO") & "'" _
                            & " And " & "TCD" & " = " & dr("tb1_TCD") _
                            & " And " & "HCD" & " = " & dr("tb1_HCD") _
                            & " And " & "KBN" & " = " & "'" & eKBN & "'", "")
                    strSQL += ",J0105 =  " & Refer2("JISY08KF722", "J4504", "NENDO = " & "'" & dr("tb1_NENDO") & "'" _
                            & " And " & "TCD" & " = " & dr("tb1_TCD") _
                            & " And " & "HCD" & " = " & dr("tb1_HCD") _
                            & " And " & "KBN" & " = " & "'" & eKBN & "'", "")
                    strSQL += ",J0106 =  " & Refer2("JISY08KF722", "J4505", "NENDO = " & "'" & dr("tb1_NENDO") & "'" _
                            & " And " & "TCD" & " = " & dr("tb1_TCD") _
                            & " And " & "HCD" & " = " & dr("tb1_HCD") _
                            & " And " & "KBN" & " = " & "'" & eKBN & "'", "")
                    strSQL += ",J0108 =  " & E3505
                    strSQL += ",J0109 =  " & E3509
                    strSQL += ",J0113 =  " & (E4501 - E4502 - E4503 - E4504)
                    strSQL += ",J0118 =  " & J0111
                    strSQL += ",J0119 =  " & J0112
                    strSQL += ",J0121 =  " & J0121
                    strSQL += ",J0122 =  " & J0122
                    ' Like J0063, J0123 is always written as 0.
                    strSQL += ",J0123 =  " & 0
                    strSQL += ",J0133 =  " & (E5501 - E5502 - E5503 - E5504)
                    strSQL += ",J0138 =  " & J0131
                    strSQL += ",J0139 =  " & J0132
                    strSQL += ",J0143 =  " & (E6501 - E6502 - E6503 - E6504)
                    strSQL += ",J0148 =  " & J0141
                    strSQL += ",J0149 =  " & J0142
                    strSQL += ",J0151 =  " & J0151
                    strSQL += ",J0152 =  " & J0152
                    strSQL += ",J0163 =  " & (E7501 - E7502 - E7503 - E7504)
                    strSQL += ",J0168 =  " & J0161
                    strSQL += ",J0169 =  " & J0162
                    strSQL += ",J0173 =  " & (E7601 - E7602 - E7603 - E7604)
                    strSQL += ",J0178 =  " & J0171
                    strSQL += ",J0179 =  " & J0172
                    strSQL += ",J0181 =  " & J0181
                    strSQL += ",J0182 =  " & J0182
                    strSQL += ",J0191 =  " & J0191
                    strSQL += ",J0192 =  " & J0192
                    ' Writes 0 when J0191 is zero. If() evaluates only the chosen branch, so the
                    ' Decimal division is never attempted with a zero divisor. For example, 3000 /
                    ' 4000 gives 0.75000000.
                    strSQL += ",J0193 =  " & If(J0191 = 0, 0, _common.Round(J0192 / J0191, 8, enmRoundType.ROUND_OFF))
                    ' PKSEQ ties the update to the row just read.
                    strSQL += " where PKSEQ = " & dr("tb1_PKSEQ") & ";"

                    ' Each row's update is sent as soon as it is built, while the reader is still
                    ' positioned on that row.
                    _database.ExecuteSql(strSQL)

                End While

            End If

            rtn = True

        Catch ex As Exception
            ' Prefixes the method name to the message and keeps the original exception as the
            ' inner exception.
            Throw New Exception("J070221更 " & ex.Message, ex)

        Finally
            ' Runs on success and on failure, so the reader is released even when an update
            ' throws.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try

        Return rtn

    End Function

End Class
