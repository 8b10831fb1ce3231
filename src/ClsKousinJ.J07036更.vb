' Recalculates the derived amount columns of JISY0833 for one fiscal year and prefecture, then
' writes them back row by row. J07036更 selects the matching rows and reads their stored amounts.
' It uses Refer2 to fetch more amounts for the same NENDO, TCD and HCD from JISY08F32B and a rate
' from 基礎率. It then computes block differences, four subtotals and two grand totals, and issues
' one UPDATE per row keyed by PKSEQ. Reading, computing and writing happen in one loop, so each
' row's update depends only on that row and its lookups. The filter uses the class's FiscalYear,
' PrefectureNumber and InsurerNumber, which must be set before the call.
Imports System.Data.Odbc

Partial Public Class ClsKousinJ

    ''' <summary>
    ''' Returns True once the loop has finished, including when no row matches. Any failure is
    ''' rethrown, so a caller never receives False. gikbn1 chooses the insurer filter: 0 limits rows
    ''' to InsurerNumber, and 1 takes every insurer whose 保険者マスタ row has SEL = 1. Any other value
    ''' matches neither branch, so nothing is updated.
    ''' </summary>
    Public Function J07036更(gikbn1 As Integer) As Boolean
        ' Declared outside the Try so the Finally block can reach it even when the query itself
        ' fails.
        Dim R_Reader As OdbcDataReader = Nothing
        J07036更 = False
        Dim SqlTxt As String = ""
        ' Each column gets a tb1_ alias, and the loop reads values only through these aliases, so
        ' renaming an alias means changing the matching R_Reader lookup as well.
        SqlTxt = "select "
        SqlTxt = SqlTxt & " tb1.PKSEQ as tb1_PKSEQ"
        SqlTxt = SqlTxt & ",tb1.NENDO as tb1_NENDO"
        SqlTxt = SqlTxt & ",tb1.TUKI as tb1_TUKI"
        SqlTxt = SqlTxt & ",tb1.TCD as tb1_TCD"
        SqlTxt = SqlTxt & ",tb1.HCD as tb1_HCD"
        SqlTxt = SqlTxt & ",tb1.DIV as tb1_DIV"
        SqlTxt = SqlTxt & ",tb1.CHKKEY as tb1_CHKKEY"
        SqlTxt = SqlTxt & ",tb1.J0001 as tb1_J0001"
        SqlTxt = SqlTxt & ",tb1.J0011 as tb1_J0011"
        SqlTxt = SqlTxt & ",tb1.J0012 as tb1_J0012"
        SqlTxt = SqlTxt & ",tb1.J0013 as tb1_J0013"
        SqlTxt = SqlTxt & ",tb1.J0015 as tb1_J0015"
        SqlTxt = SqlTxt & ",tb1.J0016 as tb1_J0016"
        SqlTxt = SqlTxt & ",tb1.J0017 as tb1_J0017"
        SqlTxt = SqlTxt & ",tb1.J0018 as tb1_J0018"
        SqlTxt = SqlTxt & ",tb1.J0019 as tb1_J0019"
        SqlTxt = SqlTxt & ",tb1.J0021 as tb1_J0021"
        SqlTxt = SqlTxt & ",tb1.J0022 as tb1_J0022"
        SqlTxt = SqlTxt & ",tb1.J0023 as tb1_J0023"
        SqlTxt = SqlTxt & ",tb1.J0025 as tb1_J0025"
        SqlTxt = SqlTxt & ",tb1.J0026 as tb1_J0026"
        SqlTxt = SqlTxt & ",tb1.J0027 as tb1_J0027"
        SqlTxt = SqlTxt & ",tb1.J0028 as tb1_J0028"
        SqlTxt = SqlTxt & ",tb1.J0029 as tb1_J0029"
        SqlTxt = SqlTxt & ",tb1.J0031 as tb1_J0031"
        SqlTxt = SqlTxt & ",tb1.J0032 as tb1_J0032"
        SqlTxt = SqlTxt & ",tb1.J0033 as tb1_J0033"
        SqlTxt = SqlTxt & ",tb1.J0035 as tb1_J0035"
        SqlTxt = SqlTxt & ",tb1.J0036 as tb1_J0036"
        SqlTxt = SqlTxt & ",tb1.J0037 as tb1_J0037"
        SqlTxt = SqlTxt & ",tb1.J0038 as tb1_J0038"
        SqlTxt = SqlTxt & ",tb1.J0039 as tb1_J0039"
        SqlTxt = SqlTxt & ",tb1.J0041 as tb1_J0041"
        SqlTxt = SqlTxt & ",tb1.J0042 as tb1_J0042"
        SqlTxt = SqlTxt & ",tb1.J0043 as tb1_J0043"
        SqlTxt = SqlTxt & ",tb1.J0045 as tb1_J0045"
        SqlTxt = SqlTxt & ",tb1.J0046 as tb1_J0046"
        SqlTxt = SqlTxt & ",tb1.J0047 as tb1_J0047"
        SqlTxt = SqlTxt & ",tb1.J0048 as tb1_J0048"
        SqlTxt = SqlTxt & ",tb1.J0049 as tb1_J0049"
        SqlTxt = SqlTxt & ",tb1.J0051 as tb1_J0051"
        SqlTxt = SqlTxt & ",tb1.J0052 as tb1_J0052"
        SqlTxt = SqlTxt & ",tb1.J0053 as tb1_J0053"
        SqlTxt = SqlTxt & ",tb1.J0055 as tb1_J0055"
        SqlTxt = SqlTxt & ",tb1.J0056 as tb1_J0056"
        SqlTxt = SqlTxt & ",tb1.J0057 as tb1_J0057"
        SqlTxt = SqlTxt & ",tb1.J0058 as tb1_J0058"
        SqlTxt = SqlTxt & ",tb1.J0059 as tb1_J0059"
        SqlTxt = SqlTxt & ",tb1.J0061 as tb1_J0061"
        SqlTxt = SqlTxt & ",tb1.J0062 as tb1_J0062"
        SqlTxt = SqlTxt & ",tb1.J0071 as tb1_J0071"
        SqlTxt = SqlTxt & ",tb1.J0072 as tb1_J0072"
        SqlTxt = SqlTxt & ",tb1.J0073 as tb1_J0073"
        SqlTxt = SqlTxt & ",tb1.J0075 as tb1_J0075"
        SqlTxt = SqlTxt & ",tb1.J0076 as tb1_J0076"
        SqlTxt = SqlTxt & ",tb1.J0078 as tb1_J0078"
        SqlTxt = SqlTxt & ",tb1.J0079 as tb1_J0079"
        SqlTxt = SqlTxt & ",tb1.J0081 as tb1_J0081"
        SqlTxt = SqlTxt & ",tb1.J0082 as tb1_J0082"
        SqlTxt = SqlTxt & ",tb1.J0083 as tb1_J0083"
        SqlTxt = SqlTxt & ",tb1.J0085 as tb1_J0085"
        SqlTxt = SqlTxt & ",tb1.J0086 as tb1_J0086"
        SqlTxt = SqlTxt & ",tb1.J0088 as tb1_J0088"
        SqlTxt = SqlTxt & ",tb1.J0089 as tb1_J0089"
        SqlTxt = SqlTxt & ",tb1.J0091 as tb1_J0091"
        SqlTxt = SqlTxt & ",tb1.J0092 as tb1_J0092"
        SqlTxt = SqlTxt & ",tb1.J0093 as tb1_J0093"
        SqlTxt = SqlTxt & ",tb1.J0095 as tb1_J0095"
        SqlTxt = SqlTxt & ",tb1.J0096 as tb1_J0096"
        SqlTxt = SqlTxt & ",tb1.J0098 as tb1_J0098"
        SqlTxt = SqlTxt & ",tb1.J0099 as tb1_J0099"
        SqlTxt = SqlTxt & ",tb1.J0101 as tb1_J0101"
        SqlTxt = SqlTxt & ",tb1.J0102 as tb1_J0102"
        SqlTxt = SqlTxt & ",tb1.J0103 as tb1_J0103"
        SqlTxt = SqlTxt & ",tb1.J0105 as tb1_J0105"
        SqlTxt = SqlTxt & ",tb1.J0106 as tb1_J0106"
        SqlTxt = SqlTxt & ",tb1.J0108 as tb1_J0108"
        SqlTxt = SqlTxt & ",tb1.J0109 as tb1_J0109"
        SqlTxt = SqlTxt & ",tb1.J0111 as tb1_J0111"
        SqlTxt = SqlTxt & ",tb1.J0112 as tb1_J0112"
        SqlTxt = SqlTxt & ",tb1.J0113 as tb1_J0113"
        SqlTxt = SqlTxt & ",tb1.J0115 as tb1_J0115"
        SqlTxt = SqlTxt & ",tb1.J0116 as tb1_J0116"
        SqlTxt = SqlTxt & ",tb1.J0118 as tb1_J0118"
        SqlTxt = SqlTxt & ",tb1.J0119 as tb1_J0119"
        SqlTxt = SqlTxt & ",tb1.J0121 as tb1_J0121"
        SqlTxt = SqlTxt & ",tb1.J0122 as tb1_J0122"
        SqlTxt = SqlTxt & ",tb1.J0131 as tb1_J0131"
        SqlTxt = SqlTxt & ",tb1.J0132 as tb1_J0132"
        SqlTxt = SqlTxt & ",tb1.J0133 as tb1_J0133"
        SqlTxt = SqlTxt & ",tb1.J0135 as tb1_J0135"
        SqlTxt = SqlTxt & ",tb1.J0136 as tb1_J0136"
        SqlTxt = SqlTxt & ",tb1.J0137 as tb1_J0137"
        SqlTxt = SqlTxt & ",tb1.J0138 as tb1_J0138"
        SqlTxt = SqlTxt & ",tb1.J0139 as tb1_J0139"
        SqlTxt = SqlTxt & ",tb1.J0141 as tb1_J0141"
        SqlTxt = SqlTxt & ",tb1.J0142 as tb1_J0142"
        SqlTxt = SqlTxt & ",tb1.J0143 as tb1_J0143"
        SqlTxt = SqlTxt & ",tb1.J0145 as tb1_J0145"
        SqlTxt = SqlTxt & ",tb1.J0146 as tb1_J0146"
        SqlTxt = SqlTxt & ",tb1.J0147 as tb1_J0147"
        SqlTxt = SqlTxt & ",tb1.J0148 as tb1_J0148"
        SqlTxt = SqlTxt & ",tb1.J0149 as tb1_J0149"
        SqlTxt = SqlTxt & ",tb1.J0151 as tb1_J0151"
        SqlTxt = SqlTxt & ",tb1.J0152 as tb1_J0152"
        SqlTxt = SqlTxt & ",tb1.J0161 as tb1_J0161"
        SqlTxt = SqlTxt & ",tb1.J0162 as tb1_J0162"
        SqlTxt = SqlTxt & ",tb1.J0163 as tb1_J0163"
        SqlTxt = SqlTxt & ",tb1.J0165 as tb1_J0165"
        SqlTxt = SqlTxt & ",tb1.J0166 as tb1_J0166"
        SqlTxt = SqlTxt & ",tb1.J0167 as tb1_J0167"
        SqlTxt = SqlTxt & ",tb1.J0168 as tb1_J0168"
        SqlTxt = SqlTxt & ",tb1.J0169 as tb1_J0169"
        SqlTxt = SqlTxt & ",tb1.J0171 as tb1_J0171"
        SqlTxt = SqlTxt & ",tb1.J0172 as tb1_J0172"
        SqlTxt = SqlTxt & ",tb1.J0173 as tb1_J0173"
        SqlTxt = SqlTxt & ",tb1.J0175 as tb1_J0175"
        SqlTxt = SqlTxt & ",tb1.J0176 as tb1_J0176"
        SqlTxt = SqlTxt & ",tb1.J0177 as tb1_J0177"
        SqlTxt = SqlTxt & ",tb1.J0178 as tb1_J0178"
        SqlTxt = SqlTxt & ",tb1.J0179 as tb1_J0179"
        SqlTxt = SqlTxt & ",tb1.J0181 as tb1_J0181"
        SqlTxt = SqlTxt & ",tb1.J0182 as tb1_J0182"
        SqlTxt = SqlTxt & ",tb1.J0191 as tb1_J0191"
        SqlTxt = SqlTxt & ",tb1.J0192 as tb1_J0192"
        SqlTxt = SqlTxt & ",tb1.J0193 as tb1_J0193"
        SqlTxt = SqlTxt & " from JISY0833 as tb1"
        ' NENDO is compared as quoted text while TCD and HCD are compared as numbers; every Refer2
        ' condition below repeats this same quoting.
        SqlTxt = SqlTxt & "  where tb1.NENDO =  '" & FiscalYear & "'"
        SqlTxt = SqlTxt & "  and  tb1.TCD =  " & PrefectureNumber.ToString
        SqlTxt = SqlTxt & "  and  ((tb1.HCD =  " & InsurerNumber.ToString
        ' gikbn1 is inlined as a literal, so each branch reduces to a constant test such as 0 = 0
        ' or 1 = 1. With gikbn1 = 0, only the InsurerNumber row passes. With gikbn1 = 1, the
        ' correlated subquery on 保険者マスタ, keyed by the row's own TCD and HCD, decides each row.
        SqlTxt = SqlTxt & "  and   " & gikbn1.ToString & " = 0)"
        SqlTxt = SqlTxt & " or ( (select SEL from 保険者マスタ"
        SqlTxt = SqlTxt & " where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1))"
        ' This range applies under both branches and keeps HCD between 1 and 299; the leading
        ' zeros in 001 do not change the numeric comparison.
        SqlTxt = SqlTxt & "  and  tb1.HCD between 001 and 299 "
        Try
            R_Reader = _database.ExecuteSql2(SqlTxt)
            ' On an empty result HasRows is False, the loop is skipped, and the method still
            ' returns True.
            If R_Reader.HasRows = True Then
                Do While R_Reader.Read
                    ' NENDO is held as a Date here and used only to build the 基礎率 condition; the
                    ' JISY08F32B lookups read tb1_NENDO straight from the reader instead.
                    Dim intNENDO As Date = R_Reader("tb1_NENDO")
                    ' Stored amounts are read into Decimal locals named after their columns. A
                    ' NULL in any of these columns cannot convert to Decimal and raises an
                    ' exception, which ends the whole run through the Catch below.
                    Dim J0011 As Decimal = R_Reader("tb1_J0011")
                    Dim J0012 As Decimal = R_Reader("tb1_J0012")
                    Dim J0015 As Decimal = R_Reader("tb1_J0015")
                    Dim J0016 As Decimal = R_Reader("tb1_J0016")
                    Dim J0017 As Decimal = R_Reader("tb1_J0017")
                    ' J0028 and J0029 come from JISY08F32B columns J1508 and J1509 for the same
                    ' NENDO, TCD and HCD, not from this table. They are fetched before the
                    ' subtotals because J0061 and J0062 add them in. J0048/J0049 (J2508/J2509),
                    ' J0088/J0089 (J3508/J3509) and J0108/J0109 (J4508/J4509) follow the same
                    ' pattern.
                    Dim J0028 As Decimal = Refer2("JISY08F32B", "J1508", "NENDO = '" & R_Reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & R_Reader("tb1_TCD") & " And " & "HCD" & " = " & R_Reader("tb1_HCD"), "")
                    Dim J0029 As Decimal = Refer2("JISY08F32B", "J1509", "NENDO = '" & R_Reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & R_Reader("tb1_TCD") & " And " & "HCD" & " = " & R_Reader("tb1_HCD"), "")
                    Dim J0031 As Decimal = R_Reader("tb1_J0031")
                    Dim J0032 As Decimal = R_Reader("tb1_J0032")
                    Dim J0035 As Decimal = R_Reader("tb1_J0035")
                    Dim J0036 As Decimal = R_Reader("tb1_J0036")
                    Dim J0037 As Decimal = R_Reader("tb1_J0037")
                    Dim J0048 As Decimal = Refer2("JISY08F32B", "J2508", "NENDO = '" & R_Reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & R_Reader("tb1_TCD") & " And " & "HCD" & " = " & R_Reader("tb1_HCD"), "")
                    Dim J0049 As Decimal = Refer2("JISY08F32B", "J2509", "NENDO = '" & R_Reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & R_Reader("tb1_TCD") & " And " & "HCD" & " = " & R_Reader("tb1_HCD"), "")
                    Dim J0051 As Decimal = R_Reader("tb1_J0051")
                    Dim J0052 As Decimal = R_Reader("tb1_J0052")
                    Dim J0055 As Decimal = R_Reader("tb1_J0055")
                    Dim J0056 As Decimal = R_Reader("tb1_J0056")
                    Dim J0057 As Decimal = R_Reader("tb1_J0057")
                    Dim J0071 As Decimal = R_Reader("tb1_J0071")
                    Dim J0072 As Decimal = R_Reader("tb1_J0072")
                    Dim J0075 As Decimal = R_Reader("tb1_J0075")
                    Dim J0076 As Decimal = R_Reader("tb1_J0076")
                    ' These two lookups, and J0108/J0109 below, feed the second subtotal
                    ' J0121/J0122 rather than J0061/J0062.
                    Dim J0088 As Decimal = Refer2("JISY08F32B", "J3508", "NENDO = '" & R_Reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & R_Reader("tb1_TCD") & " And " & "HCD" & " = " & R_Reader("tb1_HCD"), "")
                    Dim J0089 As Decimal = Refer2("JISY08F32B", "J3509", "NENDO = '" & R_Reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & R_Reader("tb1_TCD") & " And " & "HCD" & " = " & R_Reader("tb1_HCD"), "")
                    Dim J0091 As Decimal = R_Reader("tb1_J0091")
                    Dim J0092 As Decimal = R_Reader("tb1_J0092")
                    Dim J0095 As Decimal = R_Reader("tb1_J0095")
                    Dim J0096 As Decimal = R_Reader("tb1_J0096")
                    Dim J0108 As Decimal = Refer2("JISY08F32B", "J4508", "NENDO = '" & R_Reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & R_Reader("tb1_TCD") & " And " & "HCD" & " = " & R_Reader("tb1_HCD"), "")
                    Dim J0109 As Decimal = Refer2("JISY08F32B", "J4509", "NENDO = '" & R_Reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & R_Reader("tb1_TCD") & " And " & "HCD" & " = " & R_Reader("tb1_HCD"), "")
                    Dim J0111 As Decimal = R_Reader("tb1_J0111")
                    Dim J0112 As Decimal = R_Reader("tb1_J0112")
                    Dim J0115 As Decimal = R_Reader("tb1_J0115")
                    Dim J0116 As Decimal = R_Reader("tb1_J0116")
                    Dim J0131 As Decimal = R_Reader("tb1_J0131")
                    Dim J0132 As Decimal = R_Reader("tb1_J0132")
                    Dim J0135 As Decimal = R_Reader("tb1_J0135")
                    Dim J0136 As Decimal = R_Reader("tb1_J0136")
                    Dim J0141 As Decimal = R_Reader("tb1_J0141")
                    Dim J0142 As Decimal = R_Reader("tb1_J0142")
                    Dim J0145 As Decimal = R_Reader("tb1_J0145")
                    Dim J0146 As Decimal = R_Reader("tb1_J0146")
                    Dim J0147 As Decimal = R_Reader("tb1_J0147")
                    Dim J0161 As Decimal = R_Reader("tb1_J0161")
                    Dim J0162 As Decimal = R_Reader("tb1_J0162")
                    Dim J0165 As Decimal = R_Reader("tb1_J0165")
                    Dim J0166 As Decimal = R_Reader("tb1_J0166")
                    Dim J0171 As Decimal = R_Reader("tb1_J0171")
                    Dim J0172 As Decimal = R_Reader("tb1_J0172")
                    Dim J0175 As Decimal = R_Reader("tb1_J0175")
                    Dim J0176 As Decimal = R_Reader("tb1_J0176")
                    Dim J0177 As Decimal = R_Reader("tb1_J0177")

                    ' Takes the 率 value from 基礎率 for this year and 区分コード 09. It is stored back
                    ' into the row and added to the 80 percent share in J0139 and J0169.
                    Dim J0001 As Decimal = Refer2("基礎率", "率", "年度 = '" & intNENDO & "' And 区分コード = 09", "")
                    ' Each block of columns follows one pattern: xx8 = xx1 − xx5 and xx9 = xx2 +
                    ' xx7, and the UPDATE also writes xx3 = xx1 − xx2 − xx5 − xx6. For example,
                    ' J0011 = 500, J0012 = 200, J0015 = 100, J0016 = 50 and J0017 = 30 give J0018
                    ' = 400, J0019 = 230 and J0013 = 150.
                    Dim J0018 As Decimal = J0011 - J0015
                    Dim J0019 As Decimal = J0012 + J0017
                    Dim J0038 As Decimal = J0031 - J0035
                    ' Blocks J0031 and J0051 replace xx2 with 80 percent of the xx8 difference,
                    ' rounded to whole units in ROUND_DOWN mode, and then add xx7. For example,
                    ' J0038 = 1,000 and J0037 = 25 give 800 + 25 = 825.
                    Dim J0039 As Decimal = String.Format("{0:###,###,###,##0}", _common.Round((J0038 * 8) / 10, 0, enmRoundType.ROUND_DOWN)) + J0037  '100分の80
                    Dim J0058 As Decimal = J0051 - J0055
                    Dim J0059 As Decimal = String.Format("{0:###,###,###,##0}", _common.Round((J0058 * 8) / 10, 0, enmRoundType.ROUND_DOWN)) + J0057  '100分の80
                    ' First subtotal, over the five blocks J0011 to J0059; it depends on the
                    ' JISY08F32B values J0028 and J0048 fetched above.
                    Dim J0061 As Decimal = J0018 + J0028 + J0038 + J0048 + J0058
                    Dim J0062 As Decimal = J0019 + J0029 + J0039 + J0049 + J0059
                    Dim J0078 As Decimal = J0071 - J0075
                    ' In the blocks from J0071 to J0119, xx9 is simply xx2, with no xx7 addition
                    ' and no 80 percent share.
                    Dim J0079 As Decimal = J0072
                    Dim J0098 As Decimal = J0091 - J0095
                    Dim J0099 As Decimal = J0092
                    Dim J0118 As Decimal = J0111 - J0115
                    Dim J0119 As Decimal = J0112
                    ' Second subtotal, over the five blocks J0071 to J0119; it mixes stored
                    ' differences with the looked-up J0088 and J0108.
                    Dim J0121 As Decimal = J0078 + J0088 + J0098 + J0108 + J0118
                    Dim J0122 As Decimal = J0079 + J0089 + J0099 + J0109 + J0119
                    Dim J0138 As Decimal = J0131 - J0135
                    ' J0139 rounds its two parts separately: 80 percent of J0138, and J0138 times
                    ' the 基礎率 rate. With J0138 = 1,000 and J0001 = 0.05 this gives 800 + 50 = 850.
                    Dim J0139Base As Decimal = CDec(String.Format("{0:###,###,###,##0}", _common.Round((J0138 * 8) / 10, 0, enmRoundType.ROUND_DOWN)))  '100分の80
                    Dim J0139Extra As Decimal = CDec(String.Format("{0:###,###,###,##0}", _common.Round(J0138 * J0001, 0, enmRoundType.ROUND_DOWN)))
                    Dim J0139 As Decimal = J0139Base + J0139Extra
                    Dim J0148 As Decimal = J0141 - J0145
                    ' Block J0141 keeps the plain xx2 + xx7 pattern. J0151 and J0152 then add it
                    ' to the rated J0131 block.
                    Dim J0149 As Decimal = J0142 + J0147
                    Dim J0151 As Decimal = J0138 + J0148
                    Dim J0152 As Decimal = J0139 + J0149
                    Dim J0168 As Decimal = J0161 - J0165
                    ' Unlike J0139, J0169 applies the combined factor 0.8 + J0001 and rounds once.
                    ' The 0.8 literal is a Double, so the product is computed as a Double and
                    ' converted back with CDec. J0168 = 1,000 with J0001 = 0.05 also gives 850.
                    Dim J0169 As Decimal = CDec(String.Format("{0:###,###,###,##0}", _common.Round(CDec(J0168 * (0.8 + J0001)), 0, enmRoundType.ROUND_DOWN)))  '100分の80
                    Dim J0178 As Decimal = J0171 - J0175
                    Dim J0179 As Decimal = J0172 + J0177
                    ' Fourth subtotal: the J0161 block plus the J0171 block, built the same way as
                    ' J0151/J0152.
                    Dim J0181 As Decimal = J0168 + J0178
                    Dim J0182 As Decimal = J0169 + J0179
                    ' Grand totals over the four subtotals; J0191 is also the divisor for J0193
                    ' below.
                    Dim J0191 As Decimal = J0061 + J0121 + J0151 + J0181
                    Dim J0192 As Decimal = J0062 + J0122 + J0152 + J0182
                    ' The UPDATE repeats most formulas inline rather than using the locals. In VB,
                    ' + and − bind tighter than &, so each expression becomes a number before it
                    ' is appended. Any formula changed above must be changed here too, or the
                    ' stored column will disagree with the totals built from the local.
                    SqlTxt = "UPDATE JISY0833 SET "
                    SqlTxt = SqlTxt & " J0001 =  " & J0001
                    ' J0013 is never held in a local; the UPDATE computes and writes it directly
                    ' as the xx1 − xx2 − xx5 − xx6 remainder of the first block.
                    SqlTxt = SqlTxt & ",J0013 =  " & J0011 - J0012 - J0015 - J0016
                    SqlTxt = SqlTxt & ",J0018 =  " & J0011 - J0015
                    SqlTxt = SqlTxt & ",J0019 =  " & J0012 + J0017
                    ' J0021 to J0027 are copied straight from JISY08F32B, J1501 to J1506 in order,
                    ' with J1504 going to J0025 and J0024 skipped. Each copy is a separate Refer2
                    ' call with the same NENDO, TCD and HCD condition.
                    SqlTxt = SqlTxt & ",J0021 =  " & Refer2("JISY08F32B", "J1501", "NENDO = '" & R_Reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & R_Reader("tb1_TCD") & " And " & "HCD" & " = " & R_Reader("tb1_HCD"), "")
                    SqlTxt = SqlTxt & ",J0022 =  " & Refer2("JISY08F32B", "J1502", "NENDO = '" & R_Reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & R_Reader("tb1_TCD") & " And " & "HCD" & " = " & R_Reader("tb1_HCD"), "")
                    SqlTxt = SqlTxt & ",J0023 =  " & Refer2("JISY08F32B", "J1503", "NENDO = '" & R_Reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & R_Reader("tb1_TCD") & " And " & "HCD" & " = " & R_Reader("tb1_HCD"), "")
                    SqlTxt = SqlTxt & ",J0025 =  " & Refer2("JISY08F32B", "J1504", "NENDO = '" & R_Reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & R_Reader("tb1_TCD") & " And " & "HCD" & " = " & R_Reader("tb1_HCD"), "")
                    SqlTxt = SqlTxt & ",J0026 =  " & Refer2("JISY08F32B", "J1505", "NENDO = '" & R_Reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & R_Reader("tb1_TCD") & " And " & "HCD" & " = " & R_Reader("tb1_HCD"), "")
                    SqlTxt = SqlTxt & ",J0027 =  " & Refer2("JISY08F32B", "J1506", "NENDO = '" & R_Reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & R_Reader("tb1_TCD") & " And " & "HCD" & " = " & R_Reader("tb1_HCD"), "")
                    SqlTxt = SqlTxt & ",J0028 =  " & J0028
                    SqlTxt = SqlTxt & ",J0029 =  " & J0029
                    SqlTxt = SqlTxt & ",J0033 =  " & J0031 - J0032 - J0035 - J0036
                    SqlTxt = SqlTxt & ",J0038 =  " & J0031 - J0035
                    SqlTxt = SqlTxt & ",J0039 =  " & J0039
                    ' The J0041 block gets the same mapping from J2501 to J2506.
                    SqlTxt = SqlTxt & ",J0041 =  " & Refer2("JISY08F32B", "J2501", "NENDO = '" & R_Reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & R_Reader("tb1_TCD") & " And " & "HCD" & " = " & R_Reader("tb1_HCD"), "")
                    SqlTxt = SqlTxt & ",J0042 =  " & Refer2("JISY08F32B", "J2502", "NENDO = '" & R_Reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & R_Reader("tb1_TCD") & " And " & "HCD" & " = " & R_Reader("tb1_HCD"), "")
                    SqlTxt = SqlTxt & ",J0043 =  " & Refer2("JISY08F32B", "J2503", "NENDO = '" & R_Reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & R_Reader("tb1_TCD") & " And " & "HCD" & " = " & R_Reader("tb1_HCD"), "")
                    SqlTxt = SqlTxt & ",J0045 =  " & Refer2("JISY08F32B", "J2504", "NENDO = '" & R_Reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & R_Reader("tb1_TCD") & " And " & "HCD" & " = " & R_Reader("tb1_HCD"), "")
                    SqlTxt = SqlTxt & ",J0046 =  " & Refer2("JISY08F32B", "J2505", "NENDO = '" & R_Reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & R_Reader("tb1_TCD") & " And " & "HCD" & " = " & R_Reader("tb1_HCD"), "")
                    SqlTxt = SqlTxt & ",J0047 =  " & Refer2("JISY08F32B", "J2506", "NENDO = '" & R_Reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & R_Reader("tb1_TCD") & " And " & "HCD" & " = " & R_Reader("tb1_HCD"), "")
                    SqlTxt = SqlTxt & ",J0048 =  " & J0048
                    SqlTxt = SqlTxt & ",J0049 =  " & J0049
                    SqlTxt = SqlTxt & ",J0053 =  " & J0051 - J0052 - J0055 - J0056
                    SqlTxt = SqlTxt & ",J0058 =  " & J0051 - J0055
                    SqlTxt = SqlTxt & ",J0059 =  " & J0059
                    SqlTxt = SqlTxt & ",J0061 =  " & J0018 + J0028 + J0038 + J0048 + J0058
                    SqlTxt = SqlTxt & ",J0062 =  " & J0019 + J0029 + J0039 + J0049 + J0059
                    SqlTxt = SqlTxt & ",J0073 =  " & J0071 - J0072 - J0075 - J0076
                    SqlTxt = SqlTxt & ",J0078 =  " & J0071 - J0075
                    SqlTxt = SqlTxt & ",J0079 =  " & J0072
                    ' The J0081 and J0101 blocks copy only J3501 to J3505 and J4501 to J4505, into
                    ' xx1, xx2, xx3, xx5 and xx6; no xx7 value is written for them.
                    SqlTxt = SqlTxt & ",J0081 =  " & Refer2("JISY08F32B", "J3501", "NENDO = '" & R_Reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & R_Reader("tb1_TCD") & " And " & "HCD" & " = " & R_Reader("tb1_HCD"), "")
                    SqlTxt = SqlTxt & ",J0082 =  " & Refer2("JISY08F32B", "J3502", "NENDO = '" & R_Reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & R_Reader("tb1_TCD") & " And " & "HCD" & " = " & R_Reader("tb1_HCD"), "")
                    SqlTxt = SqlTxt & ",J0083 =  " & Refer2("JISY08F32B", "J3503", "NENDO = '" & R_Reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & R_Reader("tb1_TCD") & " And " & "HCD" & " = " & R_Reader("tb1_HCD"), "")
                    SqlTxt = SqlTxt & ",J0085 =  " & Refer2("JISY08F32B", "J3504", "NENDO = '" & R_Reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & R_Reader("tb1_TCD") & " And " & "HCD" & " = " & R_Reader("tb1_HCD"), "")
                    SqlTxt = SqlTxt & ",J0086 =  " & Refer2("JISY08F32B", "J3505", "NENDO = '" & R_Reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & R_Reader("tb1_TCD") & " And " & "HCD" & " = " & R_Reader("tb1_HCD"), "")
                    SqlTxt = SqlTxt & ",J0088 =  " & J0088
                    SqlTxt = SqlTxt & ",J0089 =  " & J0089
                    SqlTxt = SqlTxt & ",J0093 =  " & J0091 - J0092 - J0095 - J0096
                    SqlTxt = SqlTxt & ",J0098 =  " & J0091 - J0095
                    SqlTxt = SqlTxt & ",J0099 =  " & J0092
                    SqlTxt = SqlTxt & ",J0101 =  " & Refer2("JISY08F32B", "J4501", "NENDO = '" & R_Reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & R_Reader("tb1_TCD") & " And " & "HCD" & " = " & R_Reader("tb1_HCD"), "")
                    SqlTxt = SqlTxt & ",J0102 =  " & Refer2("JISY08F32B", "J4502", "NENDO = '" & R_Reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & R_Reader("tb1_TCD") & " And " & "HCD" & " = " & R_Reader("tb1_HCD"), "")
                    SqlTxt = SqlTxt & ",J0103 =  " & Refer2("JISY08F32B", "J4503", "NENDO = '" & R_Reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & R_Reader("tb1_TCD") & " And " & "HCD" & " = " & R_Reader("tb1_HCD"), "")
                    SqlTxt = SqlTxt & ",J0105 =  " & Refer2("JISY08F32B", "J4504", "NENDO = '" & R_Reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & R_Reader("tb1_TCD") & " And " & "HCD" & " = " & R_Reader("tb1_HCD"), "")
                    SqlTxt = SqlTxt & ",J0106 =  " & Refer2("JISY08F32B", "J4505", "NENDO = '" & R_Reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & R_Reader("tb1_TCD") & " And " & "HCD" & " = " & R_Reader("tb1_HCD"), "")
                    SqlTxt = SqlTxt & ",J0108 =  " & J0108
                    SqlTxt = SqlTxt & ",J0109 =  " & J0109
                    SqlTxt = SqlTxt & ",J0113 =  " & J0111 - J0112 - J0115 - J0116
                    SqlTxt = SqlTxt & ",J0118 =  " & J0111 - J0115
                    SqlTxt = SqlTxt & ",J0119 =  " & J0112
                    SqlTxt = SqlTxt & ",J0121 =  " & J0078 + J0088 + J0098 + J0108 + J0118
                    SqlTxt = SqlTxt & ",J0122 =  " & J0079 + J0089 + J0099 + J0109 + J0119
                    SqlTxt = SqlTxt & ",J0133 =  " & J0131 - J0132 - J0135 - J0136
                    SqlTxt = SqlTxt & ",J0138 =  " & J0131 - J0135
                    ' J0139 and J0169 are written from their locals, so the stored values match
                    ' the rounded amounts the subtotals used.
                    SqlTxt = SqlTxt & ",J0139 =  " & J0139
                    SqlTxt = SqlTxt & ",J0143 =  " & J0141 - J0142 - J0145 - J0146
                    SqlTxt = SqlTxt & ",J0148 =  " & J0141 - J0145
                    SqlTxt = SqlTxt & ",J0149 =  " & J0142 + J0147
                    SqlTxt = SqlTxt & ",J0151 =  " & J0138 + J0148
                    SqlTxt = SqlTxt & ",J0152 =  " & J0139 + J0149
                    SqlTxt = SqlTxt & ",J0163 =  " & J0161 - J0162 - J0165 - J0166
                    SqlTxt = SqlTxt & ",J0168 =  " & J0161 - J0165
                    SqlTxt = SqlTxt & ",J0169 =  " & J0169
                    SqlTxt = SqlTxt & ",J0173 =  " & J0171 - J0172 - J0175 - J0176
                    SqlTxt = SqlTxt & ",J0178 =  " & J0171 - J0175
                    SqlTxt = SqlTxt & ",J0179 =  " & J0172 + J0177
                    SqlTxt = SqlTxt & ",J0181 =  " & J0168 + J0178
                    SqlTxt = SqlTxt & ",J0182 =  " & J0169 + J0179
                    SqlTxt = SqlTxt & ",J0191 =  " & J0061 + J0121 + J0151 + J0181
                    SqlTxt = SqlTxt & ",J0192 =  " & J0062 + J0122 + J0152 + J0182
                    ' J0193 is J0192 / J0191, rounded to 8 places in ROUND_OFF mode and formatted
                    ' with eight decimals. When J0191 is zero it writes 0 instead of dividing. For
                    ' example, J0191 = 400 and J0192 = 100 give 0.25000000.
                    SqlTxt += ",J0193 =  " & If((J0191 = 0), 0, _
                             String.Format("{0:###########0.00000000}", _common.Round(J0192 / J0191, 8, enmRoundType.ROUND_OFF)))
                    ' Each UPDATE targets only the row just read, through its PKSEQ, and runs
                    ' before the loop moves on to the next row.
                    SqlTxt += " where PKSEQ = " & R_Reader("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(SqlTxt)
                Loop
            End If
            ' Reached after the loop finishes, and also when HasRows was False.
            J07036更 = True
        Catch ex As Exception
            ' Prefixes the message with the method name and keeps the original exception as
            ' InnerException, so callers can tell which update routine failed.
            Throw New Exception("J07036更 " & ex.Message, ex)
        Finally
            ' Disposes the reader on success and failure alike; if ExecuteSql2 threw, R_Reader is
            ' still Nothing and the check skips it.
            If R_Reader IsNot Nothing Then R_Reader.Dispose()
        End Try
    End Function

End Class
