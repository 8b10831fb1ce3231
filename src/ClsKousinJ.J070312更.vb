' Recalculates the derived columns of JISY08K7 rows with KBN '7312' for the current fiscal year
' and prefecture, either for one insurer or for every insurer flagged in the insurer master,
' depending on gikbn1. For each selected row it reads the raw counts and amounts, pulls matching
' figures from JISY08KF732 through Refer2 using the row's NENDO, TCD, HCD and KBN, and looks up a
' rate in 基礎率. It then computes per-group differences, 70% and rate-based amounts, group subtotals
' and grand totals, and writes them back with one UPDATE per row keyed by PKSEQ. FiscalYear,
' PrefectureNumber, InsurerNumber and _database come from the partial class, so they must hold the
' intended values when this runs.
Option Explicit On


Partial Public Class ClsKousinJ

#Region "予定ファイル更新"

    ''' <summary>
    ''' 予定ファイル更新処理7312
    ''' </summary>
    ''' <returns>処理結果(True/False)</returns>
    Public Function J070312更(ByVal gikbn1 As Integer) As Boolean
        ' Declared outside the Try so the Finally block can dispose the reader even when
        ' ExecuteSql2 or a row read throws.
        Dim dr1 As Odbc.OdbcDataReader = Nothing
        ' The result only becomes True once every selected row has been updated; because the Catch
        ' rethrows, callers in practice get either True or an exception, never False.
        J070312更 = False                                   '返り値

        ' Many of the selected columns are never read below; only the ones assigned to locals,
        ' plus PKSEQ, TCD and HCD for the lookup and UPDATE keys, feed the calculation.
        Dim sql As String = "select "
        sql &= " tb1.PKSEQ as tb1_PKSEQ"
        sql &= ",tb1.NENDO as tb1_NENDO"
        sql &= ",tb1.TUKI as tb1_TUKI"
        sql &= ",tb1.TCD as tb1_TCD"
        sql &= ",tb1.HCD as tb1_HCD"
        sql &= ",tb1.DIV as tb1_DIV"
        sql &= ",tb1.KBN as tb1_KBN"
        sql &= ",tb1.CHKKEY as tb1_CHKKEY"
        sql &= ",tb1.J0001 as tb1_J0001"
        sql &= ",tb1.J0011 as tb1_J0011"
        sql &= ",tb1.J0012 as tb1_J0012"
        sql &= ",tb1.J0013 as tb1_J0013"
        sql &= ",tb1.J0015 as tb1_J0015"
        sql &= ",tb1.J0016 as tb1_J0016"
        sql &= ",tb1.J0017 as tb1_J0017"
        sql &= ",tb1.J0018 as tb1_J0018"
        sql &= ",tb1.J0019 as tb1_J0019"
        sql &= ",tb1.J0021 as tb1_J0021"
        sql &= ",tb1.J0022 as tb1_J0022"
        sql &= ",tb1.J0023 as tb1_J0023"
        sql &= ",tb1.J0025 as tb1_J0025"
        sql &= ",tb1.J0026 as tb1_J0026"
        sql &= ",tb1.J0027 as tb1_J0027"
        sql &= ",tb1.J0028 as tb1_J0028"
        sql &= ",tb1.J0029 as tb1_J0029"
        sql &= ",tb1.J0031 as tb1_J0031"
        sql &= ",tb1.J0032 as tb1_J0032"
        sql &= ",tb1.J0033 as tb1_J0033"
        sql &= ",tb1.J0035 as tb1_J0035"
        sql &= ",tb1.J0036 as tb1_J0036"
        sql &= ",tb1.J0037 as tb1_J0037"
        sql &= ",tb1.J0038 as tb1_J0038"
        sql &= ",tb1.J0039 as tb1_J0039"
        sql &= ",tb1.J0041 as tb1_J0041"
        sql &= ",tb1.J0042 as tb1_J0042"
        sql &= ",tb1.J0043 as tb1_J0043"
        sql &= ",tb1.J0045 as tb1_J0045"
        sql &= ",tb1.J0046 as tb1_J0046"
        sql &= ",tb1.J0047 as tb1_J0047"
        sql &= ",tb1.J0048 as tb1_J0048"
        sql &= ",tb1.J0049 as tb1_J0049"
        sql &= ",tb1.J0051 as tb1_J0051"
        sql &= ",tb1.J0052 as tb1_J0052"
        sql &= ",tb1.J0053 as tb1_J0053"
        sql &= ",tb1.J0055 as tb1_J0055"
        sql &= ",tb1.J0056 as tb1_J0056"
        sql &= ",tb1.J0057 as tb1_J0057"
        sql &= ",tb1.J0058 as tb1_J0058"
        sql &= ",tb1.J0059 as tb1_J0059"
        sql &= ",tb1.J0061 as tb1_J0061"
        sql &= ",tb1.J0062 as tb1_J0062"
        sql &= ",tb1.J0063 as tb1_J0063"
        sql &= ",tb1.J0071 as tb1_J0071"
        sql &= ",tb1.J0072 as tb1_J0072"
        sql &= ",tb1.J0073 as tb1_J0073"
        sql &= ",tb1.J0075 as tb1_J0075"
        sql &= ",tb1.J0076 as tb1_J0076"
        sql &= ",tb1.J0078 as tb1_J0078"
        sql &= ",tb1.J0079 as tb1_J0079"
        sql &= ",tb1.J0081 as tb1_J0081"
        sql &= ",tb1.J0082 as tb1_J0082"
        sql &= ",tb1.J0083 as tb1_J0083"
        sql &= ",tb1.J0085 as tb1_J0085"
        sql &= ",tb1.J0086 as tb1_J0086"
        sql &= ",tb1.J0088 as tb1_J0088"
        sql &= ",tb1.J0089 as tb1_J0089"
        sql &= ",tb1.J0091 as tb1_J0091"
        sql &= ",tb1.J0092 as tb1_J0092"
        sql &= ",tb1.J0093 as tb1_J0093"
        sql &= ",tb1.J0095 as tb1_J0095"
        sql &= ",tb1.J0096 as tb1_J0096"
        sql &= ",tb1.J0098 as tb1_J0098"
        sql &= ",tb1.J0099 as tb1_J0099"
        sql &= ",tb1.J0101 as tb1_J0101"
        sql &= ",tb1.J0102 as tb1_J0102"
        sql &= ",tb1.J0103 as tb1_J0103"
        sql &= ",tb1.J0105 as tb1_J0105"
        sql &= ",tb1.J0106 as tb1_J0106"
        sql &= ",tb1.J0108 as tb1_J0108"
        sql &= ",tb1.J0109 as tb1_J0109"
        sql &= ",tb1.J0111 as tb1_J0111"
        sql &= ",tb1.J0112 as tb1_J0112"
        sql &= ",tb1.J0113 as tb1_J0113"
        sql &= ",tb1.J0115 as tb1_J0115"
        sql &= ",tb1.J0116 as tb1_J0116"
        sql &= ",tb1.J0118 as tb1_J0118"
        sql &= ",tb1.J0119 as tb1_J0119"
        sql &= ",tb1.J0121 as tb1_J0121"
        sql &= ",tb1.J0122 as tb1_J0122"
        sql &= ",tb1.J0123 as tb1_J0123"
        sql &= ",tb1.J0131 as tb1_J0131"
        sql &= ",tb1.J0132 as tb1_J0132"
        sql &= ",tb1.J0133 as tb1_J0133"
        sql &= ",tb1.J0135 as tb1_J0135"
        sql &= ",tb1.J0136 as tb1_J0136"
        sql &= ",tb1.J0137 as tb1_J0137"
        sql &= ",tb1.J0138 as tb1_J0138"
        sql &= ",tb1.J0139 as tb1_J0139"
        sql &= ",tb1.J0141 as tb1_J0141"
        sql &= ",tb1.J0142 as tb1_J0142"
        sql &= ",tb1.J0143 as tb1_J0143"
        sql &= ",tb1.J0145 as tb1_J0145"
        sql &= ",tb1.J0146 as tb1_J0146"
        sql &= ",tb1.J0147 as tb1_J0147"
        sql &= ",tb1.J0148 as tb1_J0148"
        sql &= ",tb1.J0149 as tb1_J0149"
        sql &= ",tb1.J0151 as tb1_J0151"
        sql &= ",tb1.J0152 as tb1_J0152"
        sql &= ",tb1.J0161 as tb1_J0161"
        sql &= ",tb1.J0162 as tb1_J0162"
        sql &= ",tb1.J0163 as tb1_J0163"
        sql &= ",tb1.J0165 as tb1_J0165"
        sql &= ",tb1.J0166 as tb1_J0166"
        sql &= ",tb1.J0167 as tb1_J0167"
        sql &= ",tb1.J0168 as tb1_J0168"
        sql &= ",tb1.J0169 as tb1_J0169"
        sql &= ",tb1.J0171 as tb1_J0171"
        sql &= ",tb1.J0172 as tb1_J0172"
        sql &= ",tb1.J0173 as tb1_J0173"
        sql &= ",tb1.J0175 as tb1_J0175"
        sql &= ",tb1.J0176 as tb1_J0176"
        sql &= ",tb1.J0177 as tb1_J0177"
        sql &= ",tb1.J0178 as tb1_J0178"
        sql &= ",tb1.J0179 as tb1_J0179"
        sql &= ",tb1.J0181 as tb1_J0181"
        sql &= ",tb1.J0182 as tb1_J0182"
        sql &= ",tb1.J0191 as tb1_J0191"
        sql &= ",tb1.J0192 as tb1_J0192"
        sql &= ",tb1.J0193 as tb1_J0193"
        ' gikbn1 selects the insurer filter: 0 keeps only rows for InsurerNumber, and 1 keeps rows
        ' whose TCD/HCD has SEL = 1 in 保険者マスタ. Any other value makes both branches false, so no
        ' rows match and the method returns True without updating anything. Either way HCD is
        ' limited to 300..887 and KBN to '7312'.
        sql &= " from JISY08K7 as tb1"
        sql &= "  where tb1.NENDO =  '" & FiscalYear & "'  and  tb1.TCD =  " & PrefectureNumber.ToString & _
    "  and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0) or " & _
    "( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1))" & _
    "  and  tb1.HCD between 300 and 887  and  tb1.KBN = '7312' "


        Try
            ' Each row's UPDATE below is issued on _database while this reader is still open and
            ' being iterated.
            dr1 = _database.ExecuteSql2(sql)
            ' With no matching rows the loop is skipped and the method still reports success.
            If dr1.HasRows Then
                Do While dr1.Read

                    ' NENDO is held as a Date here only to build the 基礎率 lookup; the JISY08KF732
                    ' lookups use the raw reader value instead.
                    Dim NENDO1 As Date = dr1!tb1_NENDO                                   '年度 
                    Dim kbn1 As String = dr1!tb1_KBN                                   '区分
                    ' These direct casts from the reader throw InvalidCastException if a column
                    ' holds NULL; the Catch then rewraps it with the method name.
                    Dim J0011 As Decimal = dr1!tb1_J0011                                   '件数
                    Dim J0012 As Decimal = dr1!tb1_J0012                                   '日数
                    Dim J0015 As Decimal = dr1!tb1_J0015                                   '定額自費日数
                    Dim J0016 As Decimal = dr1!tb1_J0016                                   '定額自費金額
                    Dim J0017 As Decimal = dr1!tb1_J0017                                   '定額上乗差額
                    ' The _8 and _9 figures from JISY08KF732 are fetched into locals because they
                    ' are both written back unchanged and added into the group subtotals
                    ' J0061/J0062 and J0121/J0122. Every Refer2 call in this loop uses the same
                    ' four-part key, so each row issues one separate lookup per column.
                    Dim J1508 As Decimal = _
                       Refer2("JISY08KF732", "J1508", "NENDO = '" & dr1!tb1_NENDO & "'" & " And " & _
                              "TCD" & " = " & dr1!tb1_TCD & " And " & "HCD" & " = " & dr1!tb1_HCD _
                               & " And " & "KBN" & " = '" & kbn1 & "'", "")
                    Dim J1509 As Decimal = _
                       Refer2("JISY08KF732", "J1509", "NENDO = '" & dr1!tb1_NENDO & "'" & " And " & _
                              "TCD" & " = " & dr1!tb1_TCD & " And " & "HCD" & " = " & dr1!tb1_HCD _
                               & " And " & "KBN" & " = '" & kbn1 & "'", "")
                    ' Second group of the first tier; its _8 and _9 partners J2508/J2509 sit
                    ' between this group and the J0051 group in the subtotal.
                    Dim J0031 As Decimal = dr1!tb1_J0031                                   '件数
                    Dim J0032 As Decimal = dr1!tb1_J0032                                   '日数
                    Dim J0035 As Decimal = dr1!tb1_J0035                                   '定額自費日数
                    Dim J0036 As Decimal = dr1!tb1_J0036                                   '定額自費金額
                    Dim J0037 As Decimal = dr1!tb1_J0037                                   '定額上乗差額
                    Dim J2508 As Decimal = _
                       Refer2("JISY08KF732", "J2508", "NENDO = '" & dr1!tb1_NENDO & "'" & " And " & _
                              "TCD" & " = " & dr1!tb1_TCD & " And " & "HCD" & " = " & dr1!tb1_HCD _
                               & " And " & "KBN" & " = '" & kbn1 & "'", "")
                    Dim J2509 As Decimal = _
                       Refer2("JISY08KF732", "J2509", "NENDO = '" & dr1!tb1_NENDO & "'" & " And " & _
                              "TCD" & " = " & dr1!tb1_TCD & " And " & "HCD" & " = " & dr1!tb1_HCD _
                               & " And " & "KBN" & " = '" & kbn1 & "'", "")
                    ' Third group of the first tier; together with the J0011 and J0031 groups it
                    ' feeds J0061_1 and J0062_1.
                    Dim J0051 As Decimal = dr1!tb1_J0051                                   '件数
                    Dim J0052 As Decimal = dr1!tb1_J0052                                   '日数
                    Dim J0055 As Decimal = dr1!tb1_J0055                                   '定額自費日数
                    Dim J0056 As Decimal = dr1!tb1_J0056                                   '定額自費金額
                    Dim J0057 As Decimal = dr1!tb1_J0057                                   '定額上乗差額
                    ' First group of the second tier. Unlike the first tier, its _9 value is taken
                    ' straight from J0072 with no 70% step and no extra amount added.
                    Dim J0071 As Decimal = dr1!tb1_J0071                                   '件数
                    Dim J0072 As Decimal = dr1!tb1_J0072                                   '日数
                    Dim J0075 As Decimal = dr1!tb1_J0075                                   '定額自費日数
                    Dim J0076 As Decimal = dr1!tb1_J0076                                   '定額自費金額
                    Dim J3508 As Decimal = _
                       Refer2("JISY08KF732", "J3508", "NENDO = '" & dr1!tb1_NENDO & "'" & " And " & _
                              "TCD" & " = " & dr1!tb1_TCD & " And " & "HCD" & " = " & dr1!tb1_HCD _
                               & " And " & "KBN" & " = '" & kbn1 & "'", "")
                    Dim J3509 As Decimal = _
                       Refer2("JISY08KF732", "J3509", "NENDO = '" & dr1!tb1_NENDO & "'" & " And " & _
                              "TCD" & " = " & dr1!tb1_TCD & " And " & "HCD" & " = " & dr1!tb1_HCD _
                               & " And " & "KBN" & " = '" & kbn1 & "'", "")
                    ' Second group of the second tier; J3508/J3509 come before it and J4508/J4509
                    ' after it in the J0121/J0122 subtotals.
                    Dim J0091 As Decimal = dr1!tb1_J0091                                   '件数
                    Dim J0092 As Decimal = dr1!tb1_J0092                                   '日数
                    Dim J0095 As Decimal = dr1!tb1_J0095                                   '定額自費日数
                    Dim J0096 As Decimal = dr1!tb1_J0096                                   '定額自費金額
                    Dim J4508 As Decimal = _
                       Refer2("JISY08KF732", "J4508", "NENDO = '" & dr1!tb1_NENDO & "'" & " And " & _
                              "TCD" & " = " & dr1!tb1_TCD & " And " & "HCD" & " = " & dr1!tb1_HCD _
                               & " And " & "KBN" & " = '" & kbn1 & "'", "")
                    Dim J4509 As Decimal = _
                       Refer2("JISY08KF732", "J4509", "NENDO = '" & dr1!tb1_NENDO & "'" & " And " & _
                              "TCD" & " = " & dr1!tb1_TCD & " And " & "HCD" & " = " & dr1!tb1_HCD _
                               & " And " & "KBN" & " = '" & kbn1 & "'", "")
                    ' Third group of the second tier; it has no extra-amount column and no
                    ' JISY08KF732 partner after it.
                    Dim J0111 As Decimal = dr1!tb1_J0111                                   '件数
                    Dim J0112 As Decimal = dr1!tb1_J0112                                   '日数
                    Dim J0115 As Decimal = dr1!tb1_J0115                                   '定額自費日数
                    Dim J0116 As Decimal = dr1!tb1_J0116                                   '定額自費金額

                    ' Group whose _9 value combines a 70% share and a 基礎率-rate share of the
                    ' difference, each rounded down on its own.
                    Dim J0131 As Decimal = dr1!tb1_J0131                                   '件数
                    Dim J0132 As Decimal = dr1!tb1_J0132                                   '日数
                    Dim J0135 As Decimal = dr1!tb1_J0135                                   '定額自費日数
                    Dim J0136 As Decimal = dr1!tb1_J0136                                   '定額自費金額
                    ' Paired with the J0131 group; the two are summed into J0151/J0152.
                    Dim J0141 As Decimal = dr1!tb1_J0141                                   '件数
                    Dim J0142 As Decimal = dr1!tb1_J0142                                   '日数
                    Dim J0145 As Decimal = dr1!tb1_J0145                                   '定額自費日数
                    Dim J0146 As Decimal = dr1!tb1_J0146                                   '定額自費金額
                    Dim J0147 As Decimal = dr1!tb1_J0147                                   '定額上乗差額
                    ' Group whose _9 value applies 0.7 plus the rate in a single multiplication,
                    ' so it is rounded down only once.
                    Dim J0161 As Decimal = dr1!tb1_J0161                                   '件数
                    Dim J0162 As Decimal = dr1!tb1_J0162                                   '日数
                    Dim J0165 As Decimal = dr1!tb1_J0165                                   '定額自費日数
                    Dim J0166 As Decimal = dr1!tb1_J0166                                   '定額自費金額
                    ' Paired with the J0161 group; the two are summed into J0181/J0182.
                    Dim J0171 As Decimal = dr1!tb1_J0171                                   '件数
                    Dim J0172 As Decimal = dr1!tb1_J0172                                   '日数
                    Dim J0175 As Decimal = dr1!tb1_J0175                                   '定額自費日数
                    Dim J0176 As Decimal = dr1!tb1_J0176                                   '定額自費金額
                    Dim J0177 As Decimal = dr1!tb1_J0177                                   '定額上乗差額

                    ' Rate from 基礎率 for this row's fiscal year with 区分コード 13, rounded to 8 decimal
                    ' places. It is stored in J0001 and used by J0139_1 and J0169_1, so it must be
                    ' fetched before either is computed.
                    Dim 率２ As Decimal = DecimalRounder.Round(Refer2("基礎率", "率", "年度 = '" & NENDO1 & "' And 区分コード = 13", ""), 8, enmRoundType.ROUND_OFF)

                    ' Each _8 value is the _1 value minus the _5 value of its group, e.g. 1000 and
                    ' 10 give 990.
                    Dim J0018_1 As Decimal = J0011 - J0015
                    ' In this first group the _9 value is the _2 value plus the extra amount, with
                    ' no 70% step, unlike the J0031 and J0051 groups.
                    Dim J0019_1 As Decimal = J0012 + J0017
                    Dim J0038_1 As Decimal = J0031 - J0035
                    ' 70% of the difference rounded down, plus J0037. Example: J0031 = 1005, J0035
                    ' = 0 gives J0038_1 = 1005, 1005 × 7 / 10 = 703.5, rounded down to 703, then
                    ' J0037 is added.
                    Dim J0039_1 As Decimal = DecimalRounder.Round(J0038_1 * 7 / 10, 0, enmRoundType.ROUND_DOWN) + J0037
                    Dim J0058_1 As Decimal = J0051 - J0055
                    Dim J0059_1 As Decimal = DecimalRounder.Round(J0058_1 * 7 / 10, 0, enmRoundType.ROUND_DOWN) + J0057
                    ' First-tier subtotal: the three group _8 values interleaved with the J1508
                    ' and J2508 lookups. J0062_1 sums the matching _9 values and J1509/J2509 in
                    ' the same order.
                    Dim J0061_1 As Decimal = J0018_1 + J1508 + J0038_1 + J2508 + J0058_1
                    Dim J0062_1 As Decimal = J0019_1 + J1509 + J0039_1 + J2509 + J0059_1
                    Dim J0078_1 As Decimal = J0071 - J0075
                    ' Second-tier _9 values are copied from the _2 columns as they are, with no
                    ' extra amount added.
                    Dim J0079_1 As Decimal = J0072
                    Dim J0098_1 As Decimal = J0091 - J0095
                    Dim J0099_1 As Decimal = J0092
                    Dim J0118_1 As Decimal = J0111 - J0115
                    Dim J0119_1 As Decimal = J0112
                    ' Second-tier subtotal built the same way as J0061_1, with J3508/J4508 as the
                    ' looked-up terms and J3509/J4509 for J0122_1.
                    Dim J0121_1 As Decimal = J0078_1 + J3508 + J0098_1 + J4508 + J0118_1
                    Dim J0122_1 As Decimal = J0079_1 + J3509 + J0099_1 + J4509 + J0119_1
                    Dim J0138_1 As Decimal = J0131 - J0135
                    ' The two shares are rounded down separately, which can give one less than
                    ' rounding their sum. Example: J0138_1 = 1005 and rate 0.15 give 703 + 150 =
                    ' 853, while 1005 × 0.85 = 854.25 would round down to 854.
                    Dim J0139_1 As Decimal = DecimalRounder.Round(J0138_1 * 7 / 10, 0, enmRoundType.ROUND_DOWN) + DecimalRounder.Round(J0138_1 * 率２, 0, enmRoundType.ROUND_DOWN)
                    Dim J0148_1 As Decimal = J0141 - J0145
                    ' Same shape as J0019_1: the _2 value plus the extra amount.
                    Dim J0149_1 As Decimal = J0142 + J0147
                    Dim J0151_1 As Decimal = J0138_1 + J0148_1
                    Dim J0152_1 As Decimal = J0139_1 + J0149_1
                    Dim J0168_1 As Decimal = J0161 - J0165
                    ' Unlike J0139_1, the 0.7 and the rate are added before multiplying, so there
                    ' is a single round-down. Example: 1005 × (0.7 + 0.15) = 854.25 becomes 854.
                    Dim J0169_1 As Decimal = DecimalRounder.Round(J0168_1 * (0.7 + 率２), 0, enmRoundType.ROUND_DOWN)
                    Dim J0178_1 As Decimal = J0171 - J0175
                    Dim J0179_1 As Decimal = J0172 + J0177
                    Dim J0181_1 As Decimal = J0168_1 + J0178_1
                    Dim J0182_1 As Decimal = J0169_1 + J0179_1
                    ' Grand totals across all four subtotals; J0193 below is their ratio.
                    Dim J0191_1 As Decimal = J0061_1 + J0121_1 + J0151_1 + J0181_1
                    Dim J0192_1 As Decimal = J0062_1 + J0122_1 + J0152_1 + J0182_1

                    Dim sql1 As String
                    ' Every derived value is concatenated into the statement as text, and the row
                    ' is addressed only by its PKSEQ.
                    sql1 = "UPDATE JISY08K7 SET "
                    ' The rounded rate is saved on the row, so the stored rate and the rate used
                    ' in J0139/J0169 are the same value.
                    sql1 &= " J0001 =  " & 率２
                    ' In VB the & operator binds looser than -, so the whole subtraction is
                    ' evaluated first and only its result is appended. Each _3 column follows this
                    ' pattern; none is used again in this method.
                    sql1 &= ",J0013 =  " & J0011 - J0012 - J0015 - J0016
                    sql1 &= ",J0018 =  " & J0018_1
                    sql1 &= ",J0019 =  " & J0019_1
                    ' The _1 to _6 columns of this block are copied straight from JISY08KF732,
                    ' while _8 and _9 reuse the locals read earlier, so those values are both
                    ' stored and counted in the subtotals.
                    sql1 &= ",J0021 =  " & Refer2("JISY08KF732", "J1501", "NENDO = '" & dr1!tb1_NENDO & "'" & " And " & _
                              "TCD" & " = " & dr1!tb1_TCD & " And " & "HCD" & " = " & dr1!tb1_HCD _
                               & " And " & "KBN" & " = '" & kbn1 & "'", "")
                    sql1 &= ",J0022 =  " & Refer2("JISY08KF732", "J1502", "NENDO = '" & dr1!tb1_NENDO & "'" & " And " & _
                              "TCD" & " = " & dr1!tb1_TCD & " And " & "HCD" & " = " & dr1!tb1_HCD _
                               & " And " & "KBN" & " = '" & kbn1 & "'", "")
                    sql1 &= ",J0023 =  " & Refer2("JISY08KF732", "J1503", "NENDO = '" & dr1!tb1_NENDO & "'" & " And " & _
                              "TCD" & " = " & dr1!tb1_TCD & " And " & "HCD" & " = " & dr1!tb1_HCD _
                               & " And " & "KBN" & " = '" & kbn1 & "'", "")
                    sql1 &= ",J0025 =  " & Refer2("JISY08KF732", "J1504", "NENDO = '" & dr1!tb1_NENDO & "'" & " And " & _
                              "TCD" & " = " & dr1!tb1_TCD & " And " & "HCD" & " = " & dr1!tb1_HCD _
                               & " And " & "KBN" & " = '" & kbn1 & "'", "")
                    sql1 &= ",J0026 =  " & Refer2("JISY08KF732", "J1505", "NENDO = '" & dr1!tb1_NENDO & "'" & " And " & _
                              "TCD" & " = " & dr1!tb1_TCD & " And " & "HCD" & " = " & dr1!tb1_HCD _
                               & " And " & "KBN" & " = '" & kbn1 & "'", "")
                    sql1 &= ",J0027 =  " & Refer2("JISY08KF732", "J1506", "NENDO = '" & dr1!tb1_NENDO & "'" & " And " & _
                              "TCD" & " = " & dr1!tb1_TCD & " And " & "HCD" & " = " & dr1!tb1_HCD _
                               & " And " & "KBN" & " = '" & kbn1 & "'", "")
                    ' Written from the same locals that went into J0061_1 and J0062_1, so the
                    ' stored subtotal agrees with the stored parts.
                    sql1 &= ",J0028 =  " & J1508
                    sql1 &= ",J0029 =  " & J1509
                    sql1 &= ",J0033 =  " & J0031 - J0032 - J0035 - J0036
                    sql1 &= ",J0038 =  " & J0038_1
                    sql1 &= ",J0039 =  " & J0039_1
                    sql1 &= ",J0041 =  " & Refer2("JISY08KF732", "J2501", "NENDO = '" & dr1!tb1_NENDO & "'" & " And " & _
                              "TCD" & " = " & dr1!tb1_TCD & " And " & "HCD" & " = " & dr1!tb1_HCD _
                               & " And " & "KBN" & " = '" & kbn1 & "'", "")
                    sql1 &= ",J0042 =  " & Refer2("JISY08KF732", "J2502", "NENDO = '" & dr1!tb1_NENDO & "'" & " And " & _
                              "TCD" & " = " & dr1!tb1_TCD & " And " & "HCD" & " = " & dr1!tb1_HCD _
                               & " And " & "KBN" & " = '" & kbn1 & "'", "")
                    sql1 &= ",J0043 =  " & Refer2("JISY08KF732", "J2503", "NENDO = '" & dr1!tb1_NENDO & "'" & " And " & _
                              "TCD" & " = " & dr1!tb1_TCD & " And " & "HCD" & " = " & dr1!tb1_HCD _
                               & " And " & "KBN" & " = '" & kbn1 & "'", "")
                    sql1 &= ",J0045 =  " & Refer2("JISY08KF732", "J2504", "NENDO = '" & dr1!tb1_NENDO & "'" & " And " & _
                              "TCD" & " = " & dr1!tb1_TCD & " And " & "HCD" & " = " & dr1!tb1_HCD _
                               & " And " & "KBN" & " = '" & kbn1 & "'", "")
                    sql1 &= ",J0046 =  " & Refer2("JISY08KF732", "J2505", "NENDO = '" & dr1!tb1_NENDO & "'" & " And " & _
                              "TCD" & " = " & dr1!tb1_TCD & " And " & "HCD" & " = " & dr1!tb1_HCD _
                               & " And " & "KBN" & " = '" & kbn1 & "'", "")
                    sql1 &= ",J0047 =  " & Refer2("JISY08KF732", "J2506", "NENDO = '" & dr1!tb1_NENDO & "'" & " And " & _
                              "TCD" & " = " & dr1!tb1_TCD & " And " & "HCD" & " = " & dr1!tb1_HCD _
                               & " And " & "KBN" & " = '" & kbn1 & "'", "")
                    sql1 &= ",J0048 =  " & J2508
                    sql1 &= ",J0049 =  " & J2509
                    sql1 &= ",J0053 =  " & J0051 - J0052 - J0055 - J0056
                    sql1 &= ",J0058 =  " & J0058_1
                    sql1 &= ",J0059 =  " & J0059_1
                    sql1 &= ",J0061 =  " & J0061_1
                    sql1 &= ",J0062 =  " & J0062_1
                    ' J0063 is reset to zero on each update rather than being computed.
                    sql1 &= ",J0063 =  " & 0
                    sql1 &= ",J0073 =  " & J0071 - J0072 - J0075 - J0076
                    sql1 &= ",J0078 =  " & J0078_1
                    sql1 &= ",J0079 =  " & J0079_1
                    ' The second-tier copy block takes only J3501 to J3505 into J0081 to J0086;
                    ' there is no J0087 target here.
                    sql1 &= ",J0081 =  " & Refer2("JISY08KF732", "J3501", "NENDO = '" & dr1!tb1_NENDO & "'" & " And " &
                               "TCD" & " = " & dr1!tb1_TCD & " And " & "HCD" & " = " & dr1!tb1_HCD _
                               & " And " & "KBN" & " = '" & kbn1 & "'", "")
                    sql1 &= ",J0082 =  " & Refer2("JISY08KF732", "J3502", "NENDO = '" & dr1!tb1_NENDO & "'" & " And " &
                               "TCD" & " = " & dr1!tb1_TCD & " And " & "HCD" & " = " & dr1!tb1_HCD _
                               & " And " & "KBN" & " = '" & kbn1 & "'", "")
                    sql1 &= ",J0083 =  " & Refer2("JISY08KF732", "J3503", "NENDO = '" & dr1!tb1_NENDO & "'" & " And " &
                               "TCD" & " = " & dr1!tb1_TCD & " And " & "HCD" & " = " & dr1!tb1_HCD _
                               & " And " & "KBN" & " = '" & kbn1 & "'", "")
                    sql1 &= ",J0085 =  " & Refer2("JISY08KF732", "J3504", "NENDO = '" & dr1!tb1_NENDO & "'" & " And " &
                               "TCD" & " = " & dr1!tb1_TCD & " And " & "HCD" & " = " & dr1!tb1_HCD _
                               & " And " & "KBN" & " = '" & kbn1 & "'", "")
                    sql1 &= ",J0086 =  " & Refer2("JISY08KF732", "J3505", "NENDO = '" & dr1!tb1_NENDO & "'" & " And " &
                               "TCD" & " = " & dr1!tb1_TCD & " And " & "HCD" & " = " & dr1!tb1_HCD _
                               & " And " & "KBN" & " = '" & kbn1 & "'", "")
                    sql1 &= ",J0088 =  " & J3508
                    sql1 &= ",J0089 =  " & J3509
                    sql1 &= ",J0093 =  " & J0091 - J0092 - J0095 - J0096
                    sql1 &= ",J0098 =  " & J0098_1
                    sql1 &= ",J0099 =  " & J0099_1
                    sql1 &= ",J0101 =  " & Refer2("JISY08KF732", "J4501", "NENDO = '" & dr1!tb1_NENDO & "'" & " And " &
                               "TCD" & " = " & dr1!tb1_TCD & " And " & "HCD" & " = " & dr1!tb1_HCD _
                               & " And " & "KBN" & " = '" & kbn1 & "'", "")
                    sql1 &= ",J0102 =  " & Refer2("JISY08KF732", "J4502", "NENDO = '" & dr1!tb1_NENDO & "'" & " And " &
                               "TCD" & " = " & dr1!tb1_TCD & " And " & "HCD" & " = " & dr1!tb1_HCD _
                               & " And " & "KBN" & " = '" & kbn1 & "'", "")
                    sql1 &= ",J0103 =  " & Refer2("JISY08KF732", "J4503", "NENDO = '" & dr1!tb1_NENDO & "'" & " And " &
                               "TCD" & " = " & dr1!tb1_TCD & " And " & "HCD" & " = " & dr1!tb1_HCD _
                               & " And " & "KBN" & " = '" & kbn1 & "'", "")
                    sql1 &= ",J0105 =  " & Refer2("JISY08KF732", "J4504", "NENDO = '" & dr1!tb1_NENDO & "'" & " And " &
                               "TCD" & " = " & dr1!tb1_TCD & " And " & "HCD" & " = " & dr1!tb1_HCD _
                               & " And " & "KBN" & " = '" & kbn1 & "'", "")
                    sql1 &= ",J0106 =  " & Refer2("JISY08KF732", "J4505", "NENDO = '" & dr1!tb1_NENDO & "'" & " And " &
                               "TCD" & " = " & dr1!tb1_TCD & " And " & "HCD" & " = " & dr1!tb1_HCD _
                               & " And " & "KBN" & " = '" & kbn1 & "'", "")
                    sql1 &= ",J0108 =  " & J4508
                    sql1 &= ",J0109 =  " & J4509
                    sql1 &= ",J0113 =  " & J0111 - J0112 - J0115 - J0116
                    sql1 &= ",J0118 =  " & J0118_1
                    sql1 &= ",J0119 =  " & J0119_1
                    sql1 &= ",J0121 =  " & J0121_1
                    sql1 &= ",J0122 =  " & J0122_1
                    ' J0123 is likewise reset to zero, as J0063 is for the first tier.
                    sql1 &= ",J0123 =  " & 0
                    sql1 &= ",J0133 =  " & J0131 - J0132 - J0135 - J0136
                    sql1 &= ",J0138 =  " & J0138_1
                    sql1 &= ",J0139 =  " & J0139_1
                    sql1 &= ",J0143 =  " & J0141 - J0142 - J0145 - J0146
                    sql1 &= ",J0148 =  " & J0148_1
                    sql1 &= ",J0149 =  " & J0149_1
                    sql1 &= ",J0151 =  " & J0151_1
                    sql1 &= ",J0152 =  " & J0152_1
                    sql1 &= ",J0163 =  " & J0161 - J0162 - J0165 - J0166
                    sql1 &= ",J0168 =  " & J0168_1
                    sql1 &= ",J0169 =  " & J0169_1
                    sql1 &= ",J0173 =  " & J0171 - J0172 - J0175 - J0176
                    sql1 &= ",J0178 =  " & J0178_1
                    sql1 &= ",J0179 =  " & J0179_1
                    sql1 &= ",J0181 =  " & J0181_1
                    sql1 &= ",J0182 =  " & J0182_1
                    sql1 &= ",J0191 =  " & J0191_1
                    sql1 &= ",J0192 =  " & J0192_1
                    ' Average of J0192 over J0191 to 8 decimal places, with 0 stored when J0191 is
                    ' zero so the division never runs on a zero count. Example: 1500 / 1000 stores
                    ' 1.5.
                    sql1 &= ",J0193 =  " & If(J0191_1 = 0, 0, DecimalRounder.Round(J0192_1 / J0191_1, 8, enmRoundType.ROUND_OFF))
                    ' PKSEQ comes from the current reader row, so each UPDATE touches only the row
                    ' just read.
                    sql1 += " where PKSEQ = " & dr1!tb1_PKSEQ & ";"
                    ' Updates run one by one; if a later row fails, this method does not undo the
                    ' updates already issued for earlier rows.
                    _database.ExecuteSql(sql1)
                Loop
            End If

            ' Reached only after the loop has processed every selected row, or straight away when
            ' none matched.
            J070312更 = True
        Catch ex As Exception
            ' Adds the method name in front of the message and keeps the original exception as the
            ' inner exception, so the caller sees which update step failed.
            Throw New Exception("J070312更 " + ex.Message, ex)
        Finally
            ' Closes the reader whether the loop finished, threw, or was never entered; it stays
            ' Nothing only if ExecuteSql2 itself threw.
            If dr1 IsNot Nothing Then dr1.Dispose()
        End Try
    End Function


#End Region

End Class
