' Recalculates the derived columns of JISY08K7 rows with KBN '7226' for the current FiscalYear and
' PrefectureNumber, one row at a time. A single select pulls the stored inputs of every matching
' row. For each row the method adds figures looked up with Refer2 from JISY08KF722 under the same
' NENDO, TCD, HCD and KBN, plus one rate from 基礎率. It then computes per-section differences,
' subtotals and a grand total. The results are written back with one UPDATE per row keyed on
' PKSEQ, issued while the reader is still open on the select.
Imports System.Data.Odbc

Partial Public Class ClsKousinJ
    ''' <summary>
    ''' gikbn1 = 0 limits the run to the single insurer in InsurerNumber. gikbn1 = 1 takes every
    ''' insurer whose 保険者マスタ row for the same TCD and HCD has SEL = 1. Any other value matches no
    ''' row, and the method then still returns True. Every failure is rethrown, so when the method
    ''' returns at all, it returns True.
    ''' </summary>
    Public Function J070226更(ByVal gikbn1 As Integer) As Boolean
        ' Declared outside the Try so that the Finally block can dispose it. It stays Nothing if
        ' the query itself throws, which is why Finally checks it first.
        Dim myolddr As OdbcDataReader = Nothing

        ' Becomes True only after every selected row has been read and its UPDATE has been
        ' executed.
        Dim RtnFlg As Boolean = False

        ' Holds the select first, then is overwritten for each row with that row's UPDATE, so the
        ' select text is gone once the loop starts.
        Dim strSQL As String = ""

        '----- SQL 文の生成 -----
        strSQL = "select "
        ' Each column is aliased with a tb1_ prefix, and the loop reads values by these alias
        ' names. Renaming an alias here means changing the matching myolddr("...") read below as
        ' well.
        strSQL &= " tb1.PKSEQ as tb1_PKSEQ"
        strSQL &= ",tb1.NENDO as tb1_NENDO"
        strSQL &= ",tb1.TUKI as tb1_TUKI"
        strSQL &= ",tb1.TCD as tb1_TCD"
        strSQL &= ",tb1.HCD as tb1_HCD"
        strSQL &= ",tb1.DIV as tb1_DIV"
        strSQL &= ",tb1.KBN as tb1_KBN"
        strSQL &= ",tb1.CHKKEY as tb1_CHKKEY"
        strSQL &= ",tb1.J0001 as tb1_J0001"
        strSQL &= ",tb1.J0011 as tb1_J0011"
        strSQL &= ",tb1.J0012 as tb1_J0012"
        strSQL &= ",tb1.J0013 as tb1_J0013"
        strSQL &= ",tb1.J0015 as tb1_J0015"
        strSQL &= ",tb1.J0016 as tb1_J0016"
        strSQL &= ",tb1.J0017 as tb1_J0017"
        strSQL &= ",tb1.J0018 as tb1_J0018"
        strSQL &= ",tb1.J0019 as tb1_J0019"
        strSQL &= ",tb1.J0021 as tb1_J0021"
        strSQL &= ",tb1.J0022 as tb1_J0022"
        strSQL &= ",tb1.J0023 as tb1_J0023"
        strSQL &= ",tb1.J0025 as tb1_J0025"
        strSQL &= ",tb1.J0026 as tb1_J0026"
        strSQL &= ",tb1.J0027 as tb1_J0027"
        strSQL &= ",tb1.J0028 as tb1_J0028"
        strSQL &= ",tb1.J0029 as tb1_J0029"
        strSQL &= ",tb1.J0031 as tb1_J0031"
        strSQL &= ",tb1.J0032 as tb1_J0032"
        strSQL &= ",tb1.J0033 as tb1_J0033"
        strSQL &= ",tb1.J0035 as tb1_J0035"
        strSQL &= ",tb1.J0036 as tb1_J0036"
        strSQL &= ",tb1.J0037 as tb1_J0037"
        strSQL &= ",tb1.J0038 as tb1_J0038"
        strSQL &= ",tb1.J0039 as tb1_J0039"
        strSQL &= ",tb1.J0041 as tb1_J0041"
        strSQL &= ",tb1.J0042 as tb1_J0042"
        strSQL &= ",tb1.J0043 as tb1_J0043"
        strSQL &= ",tb1.J0045 as tb1_J0045"
        strSQL &= ",tb1.J0046 as tb1_J0046"
        strSQL &= ",tb1.J0047 as tb1_J0047"
        strSQL &= ",tb1.J0048 as tb1_J0048"
        strSQL &= ",tb1.J0049 as tb1_J0049"
        strSQL &= ",tb1.J0051 as tb1_J0051"
        strSQL &= ",tb1.J0052 as tb1_J0052"
        strSQL &= ",tb1.J0053 as tb1_J0053"
        strSQL &= ",tb1.J0055 as tb1_J0055"
        strSQL &= ",tb1.J0056 as tb1_J0056"
        strSQL &= ",tb1.J0057 as tb1_J0057"
        strSQL &= ",tb1.J0058 as tb1_J0058"
        strSQL &= ",tb1.J0059 as tb1_J0059"
        strSQL &= ",tb1.J0061 as tb1_J0061"
        strSQL &= ",tb1.J0062 as tb1_J0062"
        strSQL &= ",tb1.J0063 as tb1_J0063"
        strSQL &= ",tb1.J0071 as tb1_J0071"
        strSQL &= ",tb1.J0072 as tb1_J0072"
        strSQL &= ",tb1.J0073 as tb1_J0073"
        strSQL &= ",tb1.J0075 as tb1_J0075"
        strSQL &= ",tb1.J0076 as tb1_J0076"
        strSQL &= ",tb1.J0078 as tb1_J0078"
        strSQL &= ",tb1.J0079 as tb1_J0079"
        strSQL &= ",tb1.J0081 as tb1_J0081"
        strSQL &= ",tb1.J0082 as tb1_J0082"
        strSQL &= ",tb1.J0083 as tb1_J0083"
        strSQL &= ",tb1.J0085 as tb1_J0085"
        strSQL &= ",tb1.J0086 as tb1_J0086"
        strSQL &= ",tb1.J0088 as tb1_J0088"
        strSQL &= ",tb1.J0089 as tb1_J0089"
        strSQL &= ",tb1.J0091 as tb1_J0091"
        strSQL &= ",tb1.J0092 as tb1_J0092"
        strSQL &= ",tb1.J0093 as tb1_J0093"
        strSQL &= ",tb1.J0095 as tb1_J0095"
        strSQL &= ",tb1.J0096 as tb1_J0096"
        strSQL &= ",tb1.J0098 as tb1_J0098"
        strSQL &= ",tb1.J0099 as tb1_J0099"
        strSQL &= ",tb1.J0101 as tb1_J0101"
        strSQL &= ",tb1.J0102 as tb1_J0102"
        strSQL &= ",tb1.J0103 as tb1_J0103"
        strSQL &= ",tb1.J0105 as tb1_J0105"
        strSQL &= ",tb1.J0106 as tb1_J0106"
        strSQL &= ",tb1.J0108 as tb1_J0108"
        strSQL &= ",tb1.J0109 as tb1_J0109"
        strSQL &= ",tb1.J0111 as tb1_J0111"
        strSQL &= ",tb1.J0112 as tb1_J0112"
        strSQL &= ",tb1.J0113 as tb1_J0113"
        strSQL &= ",tb1.J0115 as tb1_J0115"
        strSQL &= ",tb1.J0116 as tb1_J0116"
        strSQL &= ",tb1.J0118 as tb1_J0118"
        strSQL &= ",tb1.J0119 as tb1_J0119"
        strSQL &= ",tb1.J0121 as tb1_J0121"
        strSQL &= ",tb1.J0122 as tb1_J0122"
        strSQL &= ",tb1.J0123 as tb1_J0123"
        strSQL &= ",tb1.J0131 as tb1_J0131"
        strSQL &= ",tb1.J0132 as tb1_J0132"
        strSQL &= ",tb1.J0133 as tb1_J0133"
        strSQL &= ",tb1.J0135 as tb1_J0135"
        strSQL &= ",tb1.J0136 as tb1_J0136"
        strSQL &= ",tb1.J0137 as tb1_J0137"
        strSQL &= ",tb1.J0138 as tb1_J0138"
        strSQL &= ",tb1.J0139 as tb1_J0139"
        strSQL &= ",tb1.J0141 as tb1_J0141"
        strSQL &= ",tb1.J0142 as tb1_J0142"
        strSQL &= ",tb1.J0143 as tb1_J0143"
        strSQL &= ",tb1.J0145 as tb1_J0145"
        strSQL &= ",tb1.J0146 as tb1_J0146"
        strSQL &= ",tb1.J0147 as tb1_J0147"
        strSQL &= ",tb1.J0148 as tb1_J0148"
        strSQL &= ",tb1.J0149 as tb1_J0149"
        strSQL &= ",tb1.J0151 as tb1_J0151"
        strSQL &= ",tb1.J0152 as tb1_J0152"
        strSQL &= ",tb1.J0161 as tb1_J0161"
        strSQL &= ",tb1.J0162 as tb1_J0162"
        strSQL &= ",tb1.J0163 as tb1_J0163"
        strSQL &= ",tb1.J0165 as tb1_J0165"
        strSQL &= ",tb1.J0166 as tb1_J0166"
        strSQL &= ",tb1.J0167 as tb1_J0167"
        strSQL &= ",tb1.J0168 as tb1_J0168"
        strSQL &= ",tb1.J0169 as tb1_J0169"
        strSQL &= ",tb1.J0171 as tb1_J0171"
        strSQL &= ",tb1.J0172 as tb1_J0172"
        strSQL &= ",tb1.J0173 as tb1_J0173"
        strSQL &= ",tb1.J0175 as tb1_J0175"
        strSQL &= ",tb1.J0176 as tb1_J0176"
        strSQL &= ",tb1.J0177 as tb1_J0177"
        strSQL &= ",tb1.J0178 as tb1_J0178"
        strSQL &= ",tb1.J0179 as tb1_J0179"
        strSQL &= ",tb1.J0181 as tb1_J0181"
        strSQL &= ",tb1.J0182 as tb1_J0182"
        strSQL &= ",tb1.J0191 as tb1_J0191"
        strSQL &= ",tb1.J0192 as tb1_J0192"
        strSQL &= ",tb1.J0193 as tb1_J0193"
        strSQL &= " from JISY08K7 as tb1"
        ' NENDO is compared as a quoted string built from FiscalYear, while TCD and HCD below are
        ' compared as unquoted numbers.
        strSQL &= "  where tb1.NENDO =  '" & FiscalYear & "' "
        strSQL &= " and  tb1.TCD =  " & PrefectureNumber.ToString & " "
        ' The two OR branches are switched by gikbn1 being spliced in as a literal. With gikbn1 =
        ' 0, the row must have HCD = InsurerNumber. With gikbn1 = 1, the row's insurer must be
        ' flagged SEL = 1 in 保険者マスタ, whatever InsurerNumber holds.
        strSQL &= " and  ((tb1.HCD =  " & InsurerNumber.ToString & " "
        strSQL &= " and   " & gikbn1.ToString & " = 0) "
        ' This is a scalar subquery, so 保険者マスタ must hold at most one row per TCD and HCD pair. If
        ' no row exists, the comparison is not true and the data row is skipped.
        strSQL &= "or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1 "
        strSQL &= " and   " & gikbn1.ToString & "= 1)) "
        ' The inclusive HCD range 300 to 887 applies in both modes. An InsurerNumber outside it
        ' selects nothing even when gikbn1 = 0.
        strSQL &= " and  tb1.HCD between 300 and 887 "
        strSQL &= " and  tb1.KBN = '7226' "

        Try
            myolddr = _database.ExecuteSql2(strSQL)
            ' Reads as "if HasRows". An empty result skips the loop and still leads to RtnFlg =
            ' True.
            If Not myolddr.HasRows = False Then
                Do Until myolddr.Read = False

                    ' Reader values are converted implicitly to the declared types. A NULL in any
                    ' read column throws on conversion and ends the run through the Catch below.
                    ' NENDO becomes a Date here and is reused for the 基礎率 lookup.
                    Dim tb1_NENDO As Date = myolddr("tb1_NENDO")
                    Dim tb1_KBN As String = myolddr("tb1_KBN")

                    ' Inputs of the first section. The pairs J0011/J0015 and J0012/J0017 feed
                    ' J0018 and J0019, and J0016 is used only in the J0013 column.
                    Dim tb1_J0011 As Decimal = myolddr("tb1_J0011")
                    Dim tb1_J0012 As Decimal = myolddr("tb1_J0012")
                    Dim tb1_J0015 As Decimal = myolddr("tb1_J0015")
                    Dim tb1_J0016 As Decimal = myolddr("tb1_J0016")
                    Dim tb1_J0017 As Decimal = myolddr("tb1_J0017")

                    ' Each JxNNN figure comes from JISY08KF722 with a filter built from the
                    ' current row's NENDO, TCD, HCD and KBN. The leading digit of the name runs 1
                    ' to 4, one value per section. The 08 value joins the difference subtotal and
                    ' the 09 value joins the second subtotal. Both are also written unchanged to
                    ' their own columns.
                    Dim J1508 As Decimal = Refer2("JISY08KF722", "J1508", "NENDO = '" & myolddr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myolddr("tb1_TCD") & " And " & "HCD" & " = " & myolddr("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")

                    Dim J1509 As Decimal = Refer2("JISY08KF722", "J1509", "NENDO = '" & myolddr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myolddr("tb1_TCD") & " And " & "HCD" & " = " & myolddr("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")

                    Dim tb1_J0031 As Decimal = myolddr("tb1_J0031")
                    Dim tb1_J0032 As Decimal = myolddr("tb1_J0032")
                    Dim tb1_J0035 As Decimal = myolddr("tb1_J0035")
                    Dim tb1_J0036 As Decimal = myolddr("tb1_J0036")
                    Dim tb1_J0037 As Decimal = myolddr("tb1_J0037")

                    ' Section-2 counterparts of J1508 and J1509, feeding J0061 and J0062 and
                    ' written to J0048 and J0049.
                    Dim J2508 As Decimal = Refer2("JISY08KF722", "J2508", "NENDO = '" & myolddr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myolddr("tb1_TCD") & " And " & "HCD" & " = " & myolddr("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")

                    Dim J2509 As Decimal = Refer2("JISY08KF722", "J2509", "NENDO = '" & myolddr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myolddr("tb1_TCD") & " And " & "HCD" & " = " & myolddr("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")

                    Dim tb1_J0051 As Decimal = myolddr("tb1_J0051")
                    Dim tb1_J0052 As Decimal = myolddr("tb1_J0052")
                    Dim tb1_J0055 As Decimal = myolddr("tb1_J0055")
                    Dim tb1_J0056 As Decimal = myolddr("tb1_J0056")
                    Dim tb1_J0057 As Decimal = myolddr("tb1_J0057")
                    Dim tb1_J0071 As Decimal = myolddr("tb1_J0071")
                    Dim tb1_J0072 As Decimal = myolddr("tb1_J0072")
                    Dim tb1_J0075 As Decimal = myolddr("tb1_J0075")
                    Dim tb1_J0076 As Decimal = myolddr("tb1_J0076")

                    ' Section-3 figures, feeding J0121 and J0122 and written to J0088 and J0089.
                    Dim J3508 As Decimal = Refer2("JISY08KF722", "J3508", "NENDO = '" & myolddr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myolddr("tb1_TCD") & " And " & "HCD" & " = " & myolddr("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")

                    Dim J3509 As Decimal = Refer2("JISY08KF722", "J3509", "NENDO = '" & myolddr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myolddr("tb1_TCD") & " And " & "HCD" & " = " & myolddr("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")

                    Dim tb1_J0091 As Decimal = myolddr("tb1_J0091")
                    Dim tb1_J0092 As Decimal = myolddr("tb1_J0092")
                    Dim tb1_J0095 As Decimal = myolddr("tb1_J0095")
                    Dim tb1_J0096 As Decimal = myolddr("tb1_J0096")

                    ' Section-4 figures, feeding J0121 and J0122 and written to J0108 and J0109.
                    Dim J4508 As Decimal = Refer2("JISY08KF722", "J4508", "NENDO = '" & myolddr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myolddr("tb1_TCD") & " And " & "HCD" & " = " & myolddr("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")

                    Dim J4509 As Decimal = Refer2("JISY08KF722", "J4509", "NENDO = '" & myolddr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myolddr("tb1_TCD") & " And " & "HCD" & " = " & myolddr("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")

                    Dim tb1_J0111 As Decimal = myolddr("tb1_J0111")
                    Dim tb1_J0112 As Decimal = myolddr("tb1_J0112")
                    Dim tb1_J0115 As Decimal = myolddr("tb1_J0115")
                    Dim tb1_J0116 As Decimal = myolddr("tb1_J0116")
                    Dim tb1_J0131 As Decimal = myolddr("tb1_J0131")
                    Dim tb1_J0132 As Decimal = myolddr("tb1_J0132")
                    Dim tb1_J0135 As Decimal = myolddr("tb1_J0135")
                    Dim tb1_J0136 As Decimal = myolddr("tb1_J0136")
                    Dim tb1_J0141 As Decimal = myolddr("tb1_J0141")
                    Dim tb1_J0142 As Decimal = myolddr("tb1_J0142")
                    Dim tb1_J0145 As Decimal = myolddr("tb1_J0145")
                    Dim tb1_J0146 As Decimal = myolddr("tb1_J0146")
                    Dim tb1_J0147 As Decimal = myolddr("tb1_J0147")
                    Dim tb1_J0161 As Decimal = myolddr("tb1_J0161")
                    Dim tb1_J0162 As Decimal = myolddr("tb1_J0162")
                    Dim tb1_J0165 As Decimal = myolddr("tb1_J0165")
                    Dim tb1_J0166 As Decimal = myolddr("tb1_J0166")
                    Dim tb1_J0171 As Decimal = myolddr("tb1_J0171")
                    Dim tb1_J0172 As Decimal = myolddr("tb1_J0172")
                    Dim tb1_J0175 As Decimal = myolddr("tb1_J0175")
                    Dim tb1_J0176 As Decimal = myolddr("tb1_J0176")
                    Dim tb1_J0177 As Decimal = myolddr("tb1_J0177")

                    ' A single rate looked up from 基礎率 by year and 区分コード 13. It is stored in J0001
                    ' and used in both the J0139 and J0169 calculations below.
                    Dim inKSrate As Decimal = Refer2("基礎率", "率", "年度 = '" & tb1_NENDO & "' And 区分コード = " & 13, "")

                    ' Locals carrying a _1 suffix are written to other columns: J0112_1 goes to
                    ' J0118, J0136_1 to J0138, J0146_1 to J0148, J0162_1 to J0168, J0172_1 to
                    ' J0178 and J0176_1 to J0179.
                    Dim J0018 As Decimal
                    Dim J0019 As Decimal
                    Dim J0033 As Decimal
                    Dim J0039 As Decimal
                    Dim J0053 As Decimal
                    Dim J0059 As Decimal
                    Dim J0061 As Decimal
                    Dim J0062 As Decimal
                    Dim J0073 As Decimal
                    Dim J0093 As Decimal
                    Dim J0112_1 As Decimal
                    Dim J0121 As Decimal
                    Dim J0122 As Decimal
                    Dim J0136_1 As Decimal
                    Dim J0139 As Decimal
                    Dim J0146_1 As Decimal
                    Dim J0149 As Decimal
                    Dim J0151 As Decimal
                    Dim J0152 As Decimal
                    Dim J0162_1 As Decimal
                    Dim J0169 As Decimal
                    Dim J0172_1 As Decimal
                    Dim J0176_1 As Decimal
                    Dim J0181 As Decimal
                    Dim J0182 As Decimal
                    Dim J0191 As Decimal
                    Dim J0192 As Decimal

                    ' With J0011 = 1000, J0015 = 200, J0012 = 300 and J0017 = 50, this gives J0018
                    ' = 800 and J0019 = 350.
                    J0018 = tb1_J0011 - tb1_J0015
                    J0019 = tb1_J0012 + tb1_J0017

                    J0033 = tb1_J0031 - tb1_J0035
                    ' Ninety percent of the J0033 difference is rounded with ROUND_DOWN to 0
                    ' places, then J0037 is added. For example, J0033 = 1005 gives 904.5 before
                    ' rounding. J0059 below uses the same rule on J0053 and J0057.
                    J0039 = _common.Round(J0033 * 9 / 10, 0, enmRoundType.ROUND_DOWN) + tb1_J0037

                    J0053 = tb1_J0051 - tb1_J0055
                    J0059 = _common.Round(J0053 * 9 / 10, 0, enmRoundType.ROUND_DOWN) + tb1_J0057

                    ' First subtotal pair, combining the three row differences and the section-1
                    ' and section-2 lookups. For example, 800 + 10 + 500 + 20 + 70 gives J0061 =
                    ' 1400. J0062 adds the matching second-column figures.
                    J0061 = J0018 + J1508 + J0033 + J2508 + J0053
                    J0062 = J0019 + J1509 + J0039 + J2509 + J0059

                    J0073 = tb1_J0071 - tb1_J0075

                    J0093 = tb1_J0091 - tb1_J0095

                    J0112_1 = tb1_J0111 - tb1_J0115

                    ' Second subtotal pair. Unlike J0062, J0122 adds the raw J0072, J0092 and
                    ' J0112 with no ninety-percent step.
                    J0121 = J0073 + J3508 + J0093 + J4508 + J0112_1
                    J0122 = tb1_J0072 + J3509 + tb1_J0092 + J4509 + tb1_J0112

                    J0136_1 = tb1_J0131 - tb1_J0135
                    ' The ninety-percent share and the rate share are rounded separately, then
                    ' added. For J0136_1 = 15 and rate 0.05, the two parts are 13.5 and 0.75
                    ' before rounding.
                    J0139 = _common.Round(J0136_1 * 9 / 10, 0, enmRoundType.ROUND_DOWN) + _common.Round(J0136_1 * inKSrate, 0, enmRoundType.ROUND_DOWN)
                    J0146_1 = tb1_J0141 - tb1_J0145
                    J0149 = tb1_J0142 + tb1_J0147
                    J0151 = J0136_1 + J0146_1
                    J0152 = J0139 + J0149

                    J0162_1 = tb1_J0161 - tb1_J0165
                    ' Here the two shares are added first and rounded once, so the result can
                    ' differ from the J0139 rule by one. For example, 15 × 0.95 = 14.25 before
                    ' rounding. Because 0.9 is a Double literal, this product is evaluated as a
                    ' Double.
                    J0169 = _common.Round(J0162_1 * (0.9 + inKSrate), 0, enmRoundType.ROUND_DOWN)
                    J0172_1 = tb1_J0171 - tb1_J0175
                    J0176_1 = tb1_J0172 + tb1_J0177
                    J0181 = J0162_1 + J0172_1
                    J0182 = J0169 + J0176_1

                    ' Grand totals across the four subtotals. For example, 1400 + 600 + 300 + 200
                    ' gives J0191 = 2500.
                    J0191 = J0061 + J0121 + J0151 + J0181
                    J0192 = J0062 + J0122 + J0152 + J0182

                    '----- UPDATE文の生成 -----
                    strSQL = "UPDATE JISY08K7 SET "
                    ' The 基礎率 rate is saved on the row, so the stored J0001 shows which rate
                    ' produced J0139 and J0169.
                    strSQL &= " J0001 =  " & inKSrate
                    ' The J0013 column takes a four-term difference. With J0011 = 1000, J0012 =
                    ' 300, J0015 = 200 and J0016 = 50, it is 450, while J0018 keeps the two-term
                    ' 800.
                    strSQL &= ",J0013 =  " & tb1_J0011 - tb1_J0012 - tb1_J0015 - tb1_J0016
                    strSQL &= ",J0018 =  " & J0018
                    strSQL &= ",J0019 =  " & J0019
                    ' J1501 to J1506 are fetched again here, one Refer2 call per column, and land
                    ' in J0021, J0022, J0023, J0025, J0026 and J0027 in that order.
                    strSQL &= ",J0021 =  " & Refer2("JISY08KF722", "J1501", "NENDO = '" & myolddr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myolddr("tb1_TCD") & " And " & "HCD" & " = " & myolddr("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    strSQL &= ",J0022 =  " & Refer2("JISY08KF722", "J1502", "NENDO = '" & myolddr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myolddr("tb1_TCD") & " And " & "HCD" & " = " & myolddr("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    strSQL &= ",J0023 =  " & Refer2("JISY08KF722", "J1503", "NENDO = '" & myolddr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myolddr("tb1_TCD") & " And " & "HCD" & " = " & myolddr("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    strSQL &= ",J0025 =  " & Refer2("JISY08KF722", "J1504", "NENDO = '" & myolddr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myolddr("tb1_TCD") & " And " & "HCD" & " = " & myolddr("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    strSQL &= ",J0026 =  " & Refer2("JISY08KF722", "J1505", "NENDO = '" & myolddr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myolddr("tb1_TCD") & " And " & "HCD" & " = " & myolddr("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    strSQL &= ",J0027 =  " & Refer2("JISY08KF722", "J1506", "NENDO = '" & myolddr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myolddr("tb1_TCD") & " And " & "HCD" & " = " & myolddr("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    strSQL &= ",J0028 =  " & J1508
                    strSQL &= ",J0029 =  " & J1509
                    ' The J0033 column gets the four-term difference. The two-term local J0033
                    ' goes to J0038, which is the value used in J0039 and J0061.
                    strSQL &= ",J0033 =  " & tb1_J0031 - tb1_J0032 - tb1_J0035 - tb1_J0036
                    strSQL &= ",J0038 =  " & J0033
                    strSQL &= ",J0039 =  " & J0039
                    strSQL &= ",J0041 =  " & Refer2("JISY08KF722", "J2501", "NENDO = '" & myolddr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myolddr("tb1_TCD") & " And " & "HCD" & " = " & myolddr("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    strSQL &= ",J0042 =  " & Refer2("JISY08KF722", "J2502", "NENDO = '" & myolddr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myolddr("tb1_TCD") & " And " & "HCD" & " = " & myolddr("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    strSQL &= ",J0043 =  " & Refer2("JISY08KF722", "J2503", "NENDO = '" & myolddr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myolddr("tb1_TCD") & " And " & "HCD" & " = " & myolddr("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    strSQL &= ",J0045 =  " & Refer2("JISY08KF722", "J2504", "NENDO = '" & myolddr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myolddr("tb1_TCD") & " And " & "HCD" & " = " & myolddr("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    strSQL &= ",J0046 =  " & Refer2("JISY08KF722", "J2505", "NENDO = '" & myolddr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myolddr("tb1_TCD") & " And " & "HCD" & " = " & myolddr("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    strSQL &= ",J0047 =  " & Refer2("JISY08KF722", "J2506", "NENDO = '" & myolddr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myolddr("tb1_TCD") & " And " & "HCD" & " = " & myolddr("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    strSQL &= ",J0048 =  " & J2508
                    strSQL &= ",J0049 =  " & J2509
                    strSQL &= ",J0053 =  " & tb1_J0051 - tb1_J0052 - tb1_J0055 - tb1_J0056
                    strSQL &= ",J0058 =  " & J0053
                    strSQL &= ",J0059 =  " & J0059
                    strSQL &= ",J0061 =  " & J0061
                    strSQL &= ",J0062 =  " & J0062
                    ' J0063 and J0123 are reset to 0 on every row this method updates.
                    strSQL &= ",J0063 =  " & 0
                    ' Section 3 writes the four-term difference to J0073 and the two-term local to
                    ' J0078. J0079 receives the raw J0072, matching what J0122 adds.
                    strSQL &= ",J0073 =  " & tb1_J0071 - tb1_J0072 - tb1_J0075 - tb1_J0076
                    strSQL &= ",J0078 =  " & J0073
                    strSQL &= ",J0079 =  " & tb1_J0072
                    strSQL &= ",J0081 =  " & Refer2("JISY08KF722", "J3501", "NENDO = '" & myolddr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myolddr("tb1_TCD") & " And " & "HCD" & " = " & myolddr("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    strSQL &= ",J0082 =  " & Refer2("JISY08KF722", "J3502", "NENDO = '" & myolddr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myolddr("tb1_TCD") & " And " & "HCD" & " = " & myolddr("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    strSQL &= ",J0083 =  " & Refer2("JISY08KF722", "J3503", "NENDO = '" & myolddr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myolddr("tb1_TCD") & " And " & "HCD" & " = " & myolddr("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    strSQL &= ",J0085 =  " & Refer2("JISY08KF722", "J3504", "NENDO = '" & myolddr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myolddr("tb1_TCD") & " And " & "HCD" & " = " & myolddr("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    strSQL &= ",J0086 =  " & Refer2("JISY08KF722", "J3505", "NENDO = '" & myolddr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myolddr("tb1_TCD") & " And " & "HCD" & " = " & myolddr("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    strSQL &= ",J0088 =  " & J3508
                    strSQL &= ",J0089 =  " & J3509
                    ' Same layout for section 4. J0098 holds the two-term difference and J0099
                    ' holds the raw J0092.
                    strSQL &= ",J0093 =  " & tb1_J0091 - tb1_J0092 - tb1_J0095 - tb1_J0096
                    strSQL &= ",J0098 =  " & J0093
                    strSQL &= ",J0099 =  " & tb1_J0092
                    strSQL &= ",J0101 =  " & Refer2("JISY08KF722", "J4501", "NENDO = '" & myolddr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myolddr("tb1_TCD") & " And " & "HCD" & " = " & myolddr("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    strSQL &= ",J0102 =  " & Refer2("JISY08KF722", "J4502", "NENDO = '" & myolddr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myolddr("tb1_TCD") & " And " & "HCD" & " = " & myolddr("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    strSQL &= ",J0103 =  " & Refer2("JISY08KF722", "J4503", "NENDO = '" & myolddr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myolddr("tb1_TCD") & " And " & "HCD" & " = " & myolddr("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    strSQL &= ",J0105 =  " & Refer2("JISY08KF722", "J4504", "NENDO = '" & myolddr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myolddr("tb1_TCD") & " And " & "HCD" & " = " & myolddr("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    strSQL &= ",J0106 =  " & Refer2("JISY08KF722", "J4505", "NENDO = '" & myolddr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myolddr("tb1_TCD") & " And " & "HCD" & " = " & myolddr("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    strSQL &= ",J0108 =  " & J4508
                    strSQL &= ",J0109 =  " & J4509
                    ' J0118 takes the two-term J0111 minus J0115, and J0119 takes the raw J0112
                    ' used in J0122.
                    strSQL &= ",J0113 =  " & tb1_J0111 - tb1_J0112 - tb1_J0115 - tb1_J0116
                    strSQL &= ",J0118 =  " & J0112_1
                    strSQL &= ",J0119 =  " & tb1_J0112
                    strSQL &= ",J0121 =  " & J0121
                    strSQL &= ",J0122 =  " & J0122
                    strSQL &= ",J0123 =  " & 0
                    ' The J0133/J0138 and J0143/J0148 pairs repeat the four-term versus two-term
                    ' split for the J0151 block.
                    strSQL &= ",J0133 =  " & tb1_J0131 - tb1_J0132 - tb1_J0135 - tb1_J0136
                    strSQL &= ",J0138 =  " & J0136_1
                    strSQL &= ",J0139 =  " & J0139
                    strSQL &= ",J0143 =  " & tb1_J0141 - tb1_J0142 - tb1_J0145 - tb1_J0146
                    strSQL &= ",J0148 =  " & J0146_1
                    strSQL &= ",J0149 =  " & J0149
                    strSQL &= ",J0151 =  " & J0151
                    strSQL &= ",J0152 =  " & J0152
                    ' The J0163/J0168 and J0173/J0178 pairs repeat the same split for the J0181
                    ' block. J0179 receives J0172 + J0177.
                    strSQL &= ",J0163 =  " & tb1_J0161 - tb1_J0162 - tb1_J0165 - tb1_J0166
                    strSQL &= ",J0168 =  " & J0162_1
                    strSQL &= ",J0169 =  " & J0169
                    strSQL &= ",J0173 =  " & tb1_J0171 - tb1_J0172 - tb1_J0175 - tb1_J0176
                    strSQL &= ",J0178 =  " & J0172_1
                    strSQL &= ",J0179 =  " & J0176_1
                    strSQL &= ",J0181 =  " & J0181
                    strSQL &= ",J0182 =  " & J0182
                    strSQL &= ",J0191 =  " & J0191
                    strSQL &= ",J0192 =  " & J0192
                    ' Ratio of the second grand total to the first, rounded with ROUND_OFF to 8
                    ' places. For example, 2250 / 2500 gives 0.9. A zero J0191 stores 0 instead,
                    ' because Decimal division by zero would throw.
                    strSQL &= ",J0193 =  " & If(J0191 = 0, 0, _common.Round(J0192 / J0191, 8, enmRoundType.ROUND_OFF))

                    ' PKSEQ from the current reader row keys the update, so each UPDATE touches
                    ' only the row just read.
                    strSQL += " where PKSEQ = " & myolddr("tb1_PKSEQ") & ";"

                    ' The update runs on every loop pass, before the next row is read.
                    _database.ExecuteSql(strSQL)

                Loop
            End If
            ' Reached only when the whole loop completes without an exception.
            RtnFlg = True

        Catch ex As Exception
            ' The method name is prefixed to the message and the original exception is kept as the
            ' inner exception. The caller sees a throw rather than a False return.
            Throw New Exception("J070226更 " & ex.Message, ex)
        Finally
            ' Disposing here closes the reader on both success and failure.
            If myolddr IsNot Nothing Then
                myolddr.Dispose()
            End If
        End Try
        ' Only True can reach this line, because the one False path is the Catch, and it throws.
        Return RtnFlg
    End Function
End Class
