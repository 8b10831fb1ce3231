' Recalculates the derived amount columns of table JISY0922 for one fiscal year and prefecture and
' writes them back row by row. J07023更 selects the rows that qualify and calls Refer2 with table
' JISY08F22D, a column name and a NENDO/TCD/HCD condition for each row's extra amounts. It also
' uses Refer2 for a rate from 基礎率. From these it computes per-section differences, adjusted
' amounts, subtotals, a grand total and a ratio, then issues one UPDATE per row keyed by PKSEQ.
' The row filter reads the members FiscalYear, PrefectureNumber and InsurerNumber, so they must be
' set before the call. All database work goes through _database, and rounding goes through
' _common.
Partial Public Class ClsKousinJ
    ''' <summary>
    ''' gikbn1 selects the scope. With 0, only rows whose HCD equals InsurerNumber are taken. With
    ''' 1, rows are taken whose insurer has SEL = 1 in 保険者マスタ. Any other value satisfies neither
    ''' branch of the WHERE clause, so no row is updated and the function still returns True.
    ''' </summary>
    Public Function J07023更(ByVal gikbn1 As Integer) As Boolean
        Dim RS As System.Data.Odbc.OdbcDataReader = Nothing
        ' False is only the starting value. Every failure leaves as a thrown exception, so a
        ' normal return always yields True.
        J07023更 = False
        Dim jSql As String

        ' These locals hold the values computed for the current row. Later steps reuse them in the
        ' subtotals J0061/J0062, J0121/J0122, J0151/J0152, J0181/J0182 and in the grand totals, so
        ' they are assigned before any sum that reads them.
        Dim J0018 As Decimal
        Dim J0019 As Decimal
        Dim J0038 As Decimal
        Dim J0039 As Decimal
        Dim J0058 As Decimal
        Dim J0059 As Decimal
        Dim J0061 As Decimal
        Dim J0062 As Decimal
        Dim J0078 As Decimal
        Dim J0079 As Decimal
        Dim J0098 As Decimal
        Dim J0099 As Decimal
        Dim J0118 As Decimal
        Dim J0119 As Decimal
        Dim J0121 As Decimal
        Dim J0122 As Decimal
        Dim J0138 As Decimal
        Dim J0139 As Decimal
        Dim J0148 As Decimal
        Dim J0149 As Decimal
        Dim J0151 As Decimal
        Dim J0152 As Decimal
        Dim J0168 As Decimal
        Dim J0169 As Decimal
        Dim J0178 As Decimal
        Dim J0179 As Decimal
        Dim J0181 As Decimal
        Dim J0182 As Decimal
        Dim J0191 As Decimal
        Dim J0192 As Decimal

        ' These hold per-row values from Refer2 on JISY08F22D. Each one is written back unchanged
        ' (J0028/J0029, J0048/J0049, J0088/J0089, J0108/J0109) and is also added into a subtotal,
        ' so the stored column and the subtotal stay consistent.
        Dim iJ1508 As Decimal
        Dim iJ1509 As Decimal
        Dim iJ2508 As Decimal
        Dim iJ2509 As Decimal
        Dim iJ3508 As Decimal
        Dim iJ3509 As Decimal
        Dim iJ4508 As Decimal
        Dim iJ4509 As Decimal

        ' This rate is stored in J0001 and scales J0138 and J0168 in the J0139 and J0169
        ' calculations.
        Dim kjs_ritu As Decimal

        jSql = "select "
        ' Every column is aliased with a tb1_ prefix, and the loop reads values only through these
        ' aliases, so renaming an alias here means changing the matching RS.Item key below.
        jSql += " tb1.PKSEQ as tb1_PKSEQ"
        jSql += ",tb1.NENDO as tb1_NENDO" '年度
        jSql += ",tb1.TUKI as tb1_TUKI"
        jSql += ",tb1.TCD as tb1_TCD"
        jSql += ",tb1.HCD as tb1_HCD"
        jSql += ",tb1.DIV as tb1_DIV"
        jSql += ",tb1.CHKKEY as tb1_CHKKEY"
        jSql += ",tb1.J0001 as tb1_J0001"
        jSql += ",tb1.J0011 as tb1_J0011"
        jSql += ",tb1.J0012 as tb1_J0012"
        jSql += ",tb1.J0013 as tb1_J0013"
        jSql += ",tb1.J0015 as tb1_J0015"
        jSql += ",tb1.J0016 as tb1_J0016"
        jSql += ",tb1.J0017 as tb1_J0017"
        jSql += ",tb1.J0018 as tb1_J0018"
        jSql += ",tb1.J0019 as tb1_J0019"
        jSql += ",tb1.J0021 as tb1_J0021"
        jSql += ",tb1.J0022 as tb1_J0022"
        jSql += ",tb1.J0023 as tb1_J0023"
        jSql += ",tb1.J0025 as tb1_J0025"
        jSql += ",tb1.J0026 as tb1_J0026"
        jSql += ",tb1.J0027 as tb1_J0027"
        jSql += ",tb1.J0028 as tb1_J0028"
        jSql += ",tb1.J0029 as tb1_J0029"
        jSql += ",tb1.J0031 as tb1_J0031"
        jSql += ",tb1.J0032 as tb1_J0032"
        jSql += ",tb1.J0033 as tb1_J0033"
        jSql += ",tb1.J0035 as tb1_J0035"
        jSql += ",tb1.J0036 as tb1_J0036"
        jSql += ",tb1.J0037 as tb1_J0037"
        jSql += ",tb1.J0038 as tb1_J0038"
        jSql += ",tb1.J0039 as tb1_J0039"
        jSql += ",tb1.J0041 as tb1_J0041"
        jSql += ",tb1.J0042 as tb1_J0042"
        jSql += ",tb1.J0043 as tb1_J0043"
        jSql += ",tb1.J0045 as tb1_J0045"
        jSql += ",tb1.J0046 as tb1_J0046"
        jSql += ",tb1.J0047 as tb1_J0047"
        jSql += ",tb1.J0048 as tb1_J0048"
        jSql += ",tb1.J0049 as tb1_J0049"
        jSql += ",tb1.J0051 as tb1_J0051"
        jSql += ",tb1.J0052 as tb1_J0052"
        jSql += ",tb1.J0053 as tb1_J0053"
        jSql += ",tb1.J0055 as tb1_J0055"
        jSql += ",tb1.J0056 as tb1_J0056"
        jSql += ",tb1.J0057 as tb1_J0057"
        jSql += ",tb1.J0058 as tb1_J0058"
        jSql += ",tb1.J0059 as tb1_J0059"
        jSql += ",tb1.J0061 as tb1_J0061"
        jSql += ",tb1.J0062 as tb1_J0062"
        jSql += ",tb1.J0071 as tb1_J0071"
        jSql += ",tb1.J0072 as tb1_J0072"
        jSql += ",tb1.J0073 as tb1_J0073"
        jSql += ",tb1.J0075 as tb1_J0075"
        jSql += ",tb1.J0076 as tb1_J0076"
        jSql += ",tb1.J0078 as tb1_J0078"
        jSql += ",tb1.J0079 as tb1_J0079"
        jSql += ",tb1.J0081 as tb1_J0081"
        jSql += ",tb1.J0082 as tb1_J0082"
        jSql += ",tb1.J0083 as tb1_J0083"
        jSql += ",tb1.J0085 as tb1_J0085"
        jSql += ",tb1.J0086 as tb1_J0086"
        jSql += ",tb1.J0088 as tb1_J0088"
        jSql += ",tb1.J0089 as tb1_J0089"
        jSql += ",tb1.J0091 as tb1_J0091"
        jSql += ",tb1.J0092 as tb1_J0092"
        jSql += ",tb1.J0093 as tb1_J0093"
        jSql += ",tb1.J0095 as tb1_J0095"
        jSql += ",tb1.J0096 as tb1_J0096"
        jSql += ",tb1.J0098 as tb1_J0098"
        jSql += ",tb1.J0099 as tb1_J0099"
        jSql += ",tb1.J0101 as tb1_J0101"
        jSql += ",tb1.J0102 as tb1_J0102"
        jSql += ",tb1.J0103 as tb1_J0103"
        jSql += ",tb1.J0105 as tb1_J0105"
        jSql += ",tb1.J0106 as tb1_J0106"
        jSql += ",tb1.J0108 as tb1_J0108"
        jSql += ",tb1.J0109 as tb1_J0109"
        jSql += ",tb1.J0111 as tb1_J0111"
        jSql += ",tb1.J0112 as tb1_J0112"
        jSql += ",tb1.J0113 as tb1_J0113"
        jSql += ",tb1.J0115 as tb1_J0115"
        jSql += ",tb1.J0116 as tb1_J0116"
        jSql += ",tb1.J0118 as tb1_J0118"
        jSql += ",tb1.J0119 as tb1_J0119"
        jSql += ",tb1.J0121 as tb1_J0121"
        jSql += ",tb1.J0122 as tb1_J0122"
        jSql += ",tb1.J0131 as tb1_J0131"
        jSql += ",tb1.J0132 as tb1_J0132"
        jSql += ",tb1.J0133 as tb1_J0133"
        jSql += ",tb1.J0135 as tb1_J0135"
        jSql += ",tb1.J0136 as tb1_J0136"
        jSql += ",tb1.J0137 as tb1_J0137"
        jSql += ",tb1.J0138 as tb1_J0138"
        jSql += ",tb1.J0139 as tb1_J0139"
        jSql += ",tb1.J0141 as tb1_J0141"
        jSql += ",tb1.J0142 as tb1_J0142"
        jSql += ",tb1.J0143 as tb1_J0143"
        jSql += ",tb1.J0145 as tb1_J0145"
        jSql += ",tb1.J0146 as tb1_J0146"
        jSql += ",tb1.J0147 as tb1_J0147"
        jSql += ",tb1.J0148 as tb1_J0148"
        jSql += ",tb1.J0149 as tb1_J0149"
        jSql += ",tb1.J0151 as tb1_J0151"
        jSql += ",tb1.J0152 as tb1_J0152"
        jSql += ",tb1.J0161 as tb1_J0161"
        jSql += ",tb1.J0162 as tb1_J0162"
        jSql += ",tb1.J0163 as tb1_J0163"
        jSql += ",tb1.J0165 as tb1_J0165"
        jSql += ",tb1.J0166 as tb1_J0166"
        jSql += ",tb1.J0167 as tb1_J0167"
        jSql += ",tb1.J0168 as tb1_J0168"
        jSql += ",tb1.J0169 as tb1_J0169"
        jSql += ",tb1.J0171 as tb1_J0171"
        jSql += ",tb1.J0172 as tb1_J0172"
        jSql += ",tb1.J0173 as tb1_J0173"
        jSql += ",tb1.J0175 as tb1_J0175"
        jSql += ",tb1.J0176 as tb1_J0176"
        jSql += ",tb1.J0177 as tb1_J0177"
        jSql += ",tb1.J0178 as tb1_J0178"
        jSql += ",tb1.J0179 as tb1_J0179"
        jSql += ",tb1.J0181 as tb1_J0181"
        jSql += ",tb1.J0182 as tb1_J0182"
        jSql += ",tb1.J0191 as tb1_J0191"
        jSql += ",tb1.J0192 as tb1_J0192"
        jSql += ",tb1.J0193 as tb1_J0193"
        jSql += " from JISY0922 as tb1"
        ' FiscalYear is embedded as quoted text, while PrefectureNumber, InsurerNumber and gikbn1
        ' are embedded as bare numbers. gikbn1 becomes a constant comparison: for gikbn1 = 0 the
        ' text reads "0 = 0", which turns on the InsurerNumber branch, and "0= 1" turns off the
        ' 保険者マスタ branch. The unquoted "001 and 299" compares HCD with the numbers 1 to 299.
        jSql += "  where tb1.NENDO =  '" & FiscalYear & "' " & " and " & _
            " tb1.TCD =  " & PrefectureNumber.ToString & "  and " & _
            " ((tb1.HCD =  " & InsurerNumber.ToString & "  and " & _
            "  " & gikbn1.ToString & " = 0) or ( (select SEL from 保険者マスタ where  " & _
            "TCD = tb1.TCD  and " & _
            " HCD = tb1.HCD)" & _
            "  = 1 " & _
            " and   " & gikbn1.ToString & "= 1))  and " & _
            " tb1.HCD between 001 and 299 "

        Try
            ' An empty result skips the loop entirely, so the function still reaches J07023更 =
            ' True and changes nothing.
            RS = _database.ExecuteSql2(jSql)
            If RS.HasRows Then
                While RS.Read

                    ' NENDO is converted to Date here. Only the 基礎率 lookup uses this Date, so that
                    ' condition gets the Date's string form, while the JISY08F22D lookups
                    ' concatenate the raw column value.
                    Dim wk_NENDO As Date = RS.Item("tb1_NENDO")
                    Dim rJ0011 As Decimal = RS.Item("tb1_J0011")
                    Dim rJ0012 As Decimal = RS.Item("tb1_J0012")
                    Dim rJ0015 As Decimal = RS.Item("tb1_J0015")
                    Dim rJ0016 As Decimal = RS.Item("tb1_J0016")
                    Dim rJ0017 As Decimal = RS.Item("tb1_J0017")
                    ' The same condition text is rebuilt for every Refer2 call on this row: NENDO
                    ' in quotes, TCD and HCD as bare numbers. Changing the key columns means
                    ' editing each of these calls.
                    iJ1508 = Refer2("JISY08F22D", "J1508", "NENDO = '" & RS.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RS.Item("tb1_TCD") & " And " & "HCD" & " = " & RS.Item("tb1_HCD"), "")
                    iJ1509 = Refer2("JISY08F22D", "J1509", "NENDO = '" & RS.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RS.Item("tb1_TCD") & " And " & "HCD" & " = " & RS.Item("tb1_HCD"), "")
                    Dim rJ0031 As Decimal = RS.Item("tb1_J0031")
                    Dim rJ0032 As Decimal = RS.Item("tb1_J0032")
                    Dim rJ0035 As Decimal = RS.Item("tb1_J0035")
                    Dim rJ0036 As Decimal = RS.Item("tb1_J0036")
                    Dim rJ0037 As Decimal = RS.Item("tb1_J0037")
                    iJ2508 = Refer2("JISY08F22D", "J2508", "NENDO = '" & RS.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RS.Item("tb1_TCD") & " And " & "HCD" & " = " & RS.Item("tb1_HCD"), "")
                    iJ2509 = Refer2("JISY08F22D", "J2509", "NENDO = '" & RS.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RS.Item("tb1_TCD") & " And " & "HCD" & " = " & RS.Item("tb1_HCD"), "")
                    Dim rJ0051 As Decimal = RS.Item("tb1_J0051")
                    Dim rJ0052 As Decimal = RS.Item("tb1_J0052")
                    Dim rJ0055 As Decimal = RS.Item("tb1_J0055")
                    Dim rJ0056 As Decimal = RS.Item("tb1_J0056")
                    Dim rJ0057 As Decimal = RS.Item("tb1_J0057")
                    Dim rJ0071 As Decimal = RS.Item("tb1_J0071")
                    Dim rJ0072 As Decimal = RS.Item("tb1_J0072")
                    Dim rJ0075 As Decimal = RS.Item("tb1_J0075")
                    Dim rJ0076 As Decimal = RS.Item("tb1_J0076")
                    iJ3508 = Refer2("JISY08F22D", "J3508", "NENDO = '" & RS.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RS.Item("tb1_TCD") & " And " & "HCD" & " = " & RS.Item("tb1_HCD"), "")
                    iJ3509 = Refer2("JISY08F22D", "J3509", "NENDO = '" & RS.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RS.Item("tb1_TCD") & " And " & "HCD" & " = " & RS.Item("tb1_HCD"), "")
                    Dim rJ0091 As Decimal = RS.Item("tb1_J0091")
                    Dim rJ0092 As Decimal = RS.Item("tb1_J0092")
                    Dim rJ0095 As Decimal = RS.Item("tb1_J0095")
                    Dim rJ0096 As Decimal = RS.Item("tb1_J0096")
                    iJ4508 = Refer2("JISY08F22D", "J4508", "NENDO = '" & RS.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RS.Item("tb1_TCD") & " And " & "HCD" & " = " & RS.Item("tb1_HCD"), "")
                    iJ4509 = Refer2("JISY08F22D", "J4509", "NENDO = '" & RS.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RS.Item("tb1_TCD") & " And " & "HCD" & " = " & RS.Item("tb1_HCD"), "")
                    Dim rJ0111 As Decimal = RS.Item("tb1_J0111")
                    Dim rJ0112 As Decimal = RS.Item("tb1_J0112")
                    Dim rJ0115 As Decimal = RS.Item("tb1_J0115")
                    Dim rJ0116 As Decimal = RS.Item("tb1_J0116")
                    Dim rJ0131 As Decimal = RS.Item("tb1_J0131")
                    Dim rJ0132 As Decimal = RS.Item("tb1_J0132")
                    Dim rJ0135 As Decimal = RS.Item("tb1_J0135")
                    Dim rJ0136 As Decimal = RS.Item("tb1_J0136")
                    Dim rJ0141 As Decimal = RS.Item("tb1_J0141")
                    Dim rJ0142 As Decimal = RS.Item("tb1_J0142")
                    Dim rJ0145 As Decimal = RS.Item("tb1_J0145")
                    Dim rJ0146 As Decimal = RS.Item("tb1_J0146")
                    Dim rJ0147 As Decimal = RS.Item("tb1_J0147")
                    Dim rJ0161 As Decimal = RS.Item("tb1_J0161")
                    Dim rJ0162 As Decimal = RS.Item("tb1_J0162")
                    Dim rJ0165 As Decimal = RS.Item("tb1_J0165")
                    Dim rJ0166 As Decimal = RS.Item("tb1_J0166")
                    Dim rJ0171 As Decimal = RS.Item("tb1_J0171")
                    Dim rJ0172 As Decimal = RS.Item("tb1_J0172")
                    Dim rJ0175 As Decimal = RS.Item("tb1_J0175")
                    Dim rJ0176 As Decimal = RS.Item("tb1_J0176")
                    Dim rJ0177 As Decimal = RS.Item("tb1_J0177")
                    ' Every selected row has NENDO equal to FiscalYear, so this lookup runs with
                    ' the same condition on each pass of the loop. 区分コード is compared with the
                    ' literal 09.
                    kjs_ritu = Refer2("基礎率", "率", "年度 = '" & wk_NENDO & "' And 区分コード = 09", "")

                    ' Each section follows the same shape: the …8 value is column …1 minus column
                    ' …5, and the …9 value is built from column …2.
                    J0018 = rJ0011 - rJ0015
                    ' In section 1 the …9 value is a plain sum, J0012 + J0017, with no 80% step,
                    ' unlike sections 2 and 3.
                    J0019 = rJ0012 + rJ0017
                    J0038 = rJ0031 - rJ0035
                    ' J0038 is scaled by 8/10, rounded with ROUND_DOWN to 0 places, and formatted
                    ' with group separators. That text is converted back with CDbl and rJ0037 is
                    ' added as a Double. For example, J0038 = 12345 gives 9876, formatted as
                    ' "9,876" and read back as 9876, so rJ0037 = 100 gives J0039 = 9976.
                    J0039 = CDec(CDbl(String.Format("{0:###,###,###,##0}", _common.Round(J0038 * 8 / 10, 0, enmRoundType.ROUND_DOWN))) + CDbl(rJ0037))
                    J0058 = rJ0051 - rJ0055
                    ' Section 3 repeats the 80% rule of section 2, using J0058 and rJ0057.
                    J0059 = CDec(CDbl(String.Format("{0:###,###,###,##0}", _common.Round(J0058 * 8 / 10, 0, enmRoundType.ROUND_DOWN))) + CDbl(rJ0057))
                    ' These subtotals add the three section differences to the JISY08F22D values
                    ' J1508 and J2508. J0062 adds the …9 values to J1509 and J2509 in the same
                    ' way.
                    J0061 = J0018 + iJ1508 + J0038 + iJ2508 + J0058
                    J0062 = J0019 + iJ1509 + J0039 + iJ2509 + J0059
                    J0078 = rJ0071 - rJ0075
                    ' In sections 4 to 6 the …9 value is copied straight from column …2, with no
                    ' addition and no scaling.
                    J0079 = rJ0072
                    J0098 = rJ0091 - rJ0095
                    J0099 = rJ0092
                    J0118 = rJ0111 - rJ0115
                    J0119 = rJ0112
                    ' This subtotal covers sections 4 to 6 together with the J3508/J4508 lookups,
                    ' and J0122 does the same with J3509/J4509.
                    J0121 = J0078 + iJ3508 + J0098 + iJ4508 + J0118
                    J0122 = J0079 + iJ3509 + J0099 + iJ4509 + J0119
                    J0138 = rJ0131 - rJ0135
                    ' The two parts are rounded down separately and then added. For example, J0138
                    ' = 3 with a rate of 0.3 gives 2.4 → 2 and 0.9 → 0, so J0139 = 2.
                    J0139 = CDec(String.Format("{0:###,###,###,##0}", _common.Round(J0138 * 8 / 10, 0, enmRoundType.ROUND_DOWN))) + CDec(String.Format("{0:###,###,###,##0}", _common.Round(J0138 * kjs_ritu, 0, enmRoundType.ROUND_DOWN)))
                    J0148 = rJ0141 - rJ0145
                    J0149 = rJ0142 + rJ0147
                    J0151 = J0138 + J0148
                    J0152 = J0139 + J0149
                    J0168 = rJ0161 - rJ0165
                    ' Here the combined rate 0.8 + kjs_ritu is applied once and rounded once. The
                    ' literal 0.8 is a Double, so the product is computed as a Double before CDec.
                    ' For the same inputs as J0139 (3 and 0.3), this gives 3.3 → 3 rather than 2,
                    ' so the two formulas are not interchangeable.
                    J0169 = CDec(String.Format("{0:###,###,###,##0}", _common.Round(CDec(J0168 * (0.8 + kjs_ritu)), 0, enmRoundType.ROUND_DOWN)))
                    J0178 = rJ0171 - rJ0175
                    ' Like J0149, this is a plain sum of columns …2 and …7.
                    J0179 = rJ0172 + rJ0177
                    J0181 = J0168 + J0178
                    J0182 = J0169 + J0179
                    ' The grand totals add the four subtotals. J0193 is derived from them further
                    ' down.
                    J0191 = J0061 + J0121 + J0151 + J0181
                    J0192 = J0062 + J0122 + J0152 + J0182

                    ' The UPDATE text is built by concatenating each Decimal's string form.
                    ' Several SET expressions repeat the arithmetic of the locals above instead of
                    ' using them, so a formula change has to be made in both places.
                    jSql = "UPDATE JISY0922 SET "
                    jSql += " J0001 =  " & kjs_ritu
                    ' The …3 columns are computed only here: column …1 minus …2, …5 and …6. For
                    ' example, 100 − 30 − 10 − 5 gives J0013 = 55.
                    jSql += ",J0013 =  " & (rJ0011 - rJ0012 - rJ0015 - rJ0016) 'J0013,
                    jSql += ",J0018 =  " & (rJ0011 - rJ0015) 'J0018,
                    jSql += ",J0019 =  " & (rJ0012 + rJ0017) 'J0019,
                    ' J0021, J0022, J0023, J0025, J0026 and J0027 take J1501 to J1506 in that
                    ' order, so J0024 is not set. Each value costs a separate Refer2 call with the
                    ' same row condition.
                    jSql += ",J0021 =  " & Refer2("JISY08F22D", "J1501", "NENDO = '" & RS.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RS.Item("tb1_TCD") & " And " & "HCD" & " = " & RS.Item("tb1_HCD"), "")
                    jSql += ",J0022 =  " & Refer2("JISY08F22D", "J1502", "NENDO = '" & RS.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RS.Item("tb1_TCD") & " And " & "HCD" & " = " & RS.Item("tb1_HCD"), "")
                    jSql += ",J0023 =  " & Refer2("JISY08F22D", "J1503", "NENDO = '" & RS.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RS.Item("tb1_TCD") & " And " & "HCD" & " = " & RS.Item("tb1_HCD"), "")
                    jSql += ",J0025 =  " & Refer2("JISY08F22D", "J1504", "NENDO = '" & RS.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RS.Item("tb1_TCD") & " And " & "HCD" & " = " & RS.Item("tb1_HCD"), "")
                    jSql += ",J0026 =  " & Refer2("JISY08F22D", "J1505", "NENDO = '" & RS.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RS.Item("tb1_TCD") & " And " & "HCD" & " = " & RS.Item("tb1_HCD"), "")
                    jSql += ",J0027 =  " & Refer2("JISY08F22D", "J1506", "NENDO = '" & RS.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RS.Item("tb1_TCD") & " And " & "HCD" & " = " & RS.Item("tb1_HCD"), "")
                    ' These are the same values already added into J0061/J0062, so the stored
                    ' columns match the subtotals.
                    jSql += ",J0028 =  " & iJ1508
                    jSql += ",J0029 =  " & iJ1509
                    jSql += ",J0033 =  " & (rJ0031 - rJ0032 - rJ0035 - rJ0036)
                    jSql += ",J0038 =  " & (rJ0031 - rJ0035) 'J0038,
                    jSql += ",J0039 =  " & J0039 'J0039,
                    ' Section 2 maps J2501 to J2506 onto J0041, J0042, J0043, J0045, J0046 and
                    ' J0047, mirroring section 1.
                    jSql += ",J0041 =  " & Refer2("JISY08F22D", "J2501", "NENDO = '" & RS.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RS.Item("tb1_TCD") & " And " & "HCD" & " = " & RS.Item("tb1_HCD"), "")
                    jSql += ",J0042 =  " & Refer2("JISY08F22D", "J2502", "NENDO = '" & RS.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RS.Item("tb1_TCD") & " And " & "HCD" & " = " & RS.Item("tb1_HCD"), "")
                    jSql += ",J0043 =  " & Refer2("JISY08F22D", "J2503", "NENDO = '" & RS.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RS.Item("tb1_TCD") & " And " & "HCD" & " = " & RS.Item("tb1_HCD"), "")
                    jSql += ",J0045 =  " & Refer2("JISY08F22D", "J2504", "NENDO = '" & RS.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RS.Item("tb1_TCD") & " And " & "HCD" & " = " & RS.Item("tb1_HCD"), "")
                    jSql += ",J0046 =  " & Refer2("JISY08F22D", "J2505", "NENDO = '" & RS.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RS.Item("tb1_TCD") & " And " & "HCD" & " = " & RS.Item("tb1_HCD"), "")
                    jSql += ",J0047 =  " & Refer2("JISY08F22D", "J2506", "NENDO = '" & RS.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RS.Item("tb1_TCD") & " And " & "HCD" & " = " & RS.Item("tb1_HCD"), "")
                    jSql += ",J0048 =  " & iJ2508 'J0048,
                    jSql += ",J0049 =  " & iJ2509 'J0049,
                    jSql += ",J0053 =  " & (rJ0051 - rJ0052 - rJ0055 - rJ0056)
                    jSql += ",J0058 =  " & (rJ0051 - rJ0055) 'J0058,
                    jSql += ",J0059 =  " & J0059 'J0059,
                    ' This sum repeats the J0061 local term by term, so the written value equals
                    ' the one used later in J0191.
                    jSql += ",J0061 =  " & (J0018 + iJ1508 + J0038 + iJ2508 + J0058)
                    jSql += ",J0062 =  " & (J0019 + iJ1509 + J0039 + iJ2509 + J0059)
                    jSql += ",J0073 =  " & (rJ0071 - rJ0072 - rJ0075 - rJ0076) 'J0073,
                    jSql += ",J0078 =  " & (rJ0071 - rJ0075) 'J0078,
                    jSql += ",J0079 =  " & rJ0072 'J0079,
                    ' Section 4 maps only J3501 to J3505, onto J0081, J0082, J0083, J0085 and
                    ' J0086, with no sixth lookup.
                    jSql += ",J0081 =  " & Refer2("JISY08F22D", "J3501", "NENDO = '" & RS.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RS.Item("tb1_TCD") & " And " & "HCD" & " = " & RS.Item("tb1_HCD"), "")
                    jSql += ",J0082 =  " & Refer2("JISY08F22D", "J3502", "NENDO = '" & RS.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RS.Item("tb1_TCD") & " And " & "HCD" & " = " & RS.Item("tb1_HCD"), "")
                    jSql += ",J0083 =  " & Refer2("JISY08F22D", "J3503", "NENDO = '" & RS.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RS.Item("tb1_TCD") & " And " & "HCD" & " = " & RS.Item("tb1_HCD"), "")
                    jSql += ",J0085 =  " & Refer2("JISY08F22D", "J3504", "NENDO = '" & RS.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RS.Item("tb1_TCD") & " And " & "HCD" & " = " & RS.Item("tb1_HCD"), "")
                    jSql += ",J0086 =  " & Refer2("JISY08F22D", "J3505", "NENDO = '" & RS.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RS.Item("tb1_TCD") & " And " & "HCD" & " = " & RS.Item("tb1_HCD"), "")
                    jSql += ",J0088 =  " & iJ3508 'J0088,
                    jSql += ",J0089 =  " & iJ3509 'J0089,
                    jSql += ",J0093 =  " & (rJ0091 - rJ0092 - rJ0095 - rJ0096)
                    jSql += ",J0098 =  " & (rJ0091 - rJ0095)
                    jSql += ",J0099 =  " & rJ0092 'J0099,
                    ' J4501 to J4505 fill J0101, J0102, J0103, J0105 and J0106 in the same way as
                    ' J3501 to J3505.
                    jSql += ",J0101 =  " & Refer2("JISY08F22D", "J4501", "NENDO = '" & RS.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RS.Item("tb1_TCD") & " And " & "HCD" & " = " & RS.Item("tb1_HCD"), "")
                    jSql += ",J0102 =  " & Refer2("JISY08F22D", "J4502", "NENDO = '" & RS.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RS.Item("tb1_TCD") & " And " & "HCD" & " = " & RS.Item("tb1_HCD"), "")
                    jSql += ",J0103 =  " & Refer2("JISY08F22D", "J4503", "NENDO = '" & RS.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RS.Item("tb1_TCD") & " And " & "HCD" & " = " & RS.Item("tb1_HCD"), "")
                    jSql += ",J0105 =  " & Refer2("JISY08F22D", "J4504", "NENDO = '" & RS.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RS.Item("tb1_TCD") & " And " & "HCD" & " = " & RS.Item("tb1_HCD"), "")
                    jSql += ",J0106 =  " & Refer2("JISY08F22D", "J4505", "NENDO = '" & RS.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RS.Item("tb1_TCD") & " And " & "HCD" & " = " & RS.Item("tb1_HCD"), "")
                    jSql += ",J0108 =  " & iJ4508 'J0108,
                    jSql += ",J0109 =  " & iJ4509 'J0109,
                    jSql += ",J0113 =  " & (rJ0111 - rJ0112 - rJ0115 - rJ0116)
                    jSql += ",J0118 =  " & (rJ0111 - rJ0115) 'J0118,
                    jSql += ",J0119 =  " & rJ0112 'J0119,
                    jSql += ",J0121 =  " & (J0078 + iJ3508 + J0098 + iJ4508 + J0118)
                    jSql += ",J0122 =  " & (J0079 + iJ3509 + J0099 + iJ4509 + J0119)
                    jSql += ",J0133 =  " & (rJ0131 - rJ0132 - rJ0135 - rJ0136)
                    jSql += ",J0138 =  " & (rJ0131 - rJ0135) 'J0138,
                    jSql += ",J0139 =  " & J0139 'J0139,
                    jSql += ",J0143 =  " & (rJ0141 - rJ0142 - rJ0145 - rJ0146) 'J0143,
                    jSql += ",J0148 =  " & (rJ0141 - rJ0145) 'J0148,
                    jSql += ",J0149 =  " & (rJ0142 + rJ0147) 'J0149,
                    ' These subtotals are written from the locals, so they already include the
                    ' rounded J0139.
                    jSql += ",J0151 =  " & (J0138 + J0148)
                    jSql += ",J0152 =  " & (J0139 + J0149)
                    jSql += ",J0163 =  " & (rJ0161 - rJ0162 - rJ0165 - rJ0166) 'J0163,
                    jSql += ",J0168 =  " & (rJ0161 - rJ0165) 'J0168,
                    ' The rounded local J0169 is written as computed above, and J0182 below reuses
                    ' it.
                    jSql += ",J0169 =  " & J0169 'J0169,
                    jSql += ",J0173 =  " & (rJ0171 - rJ0172 - rJ0175 - rJ0176) 'J0173,
                    jSql += ",J0178 =  " & (rJ0171 - rJ0175) 'J0178,
                    jSql += ",J0179 =  " & (rJ0172 + rJ0177) 'J0179,
                    jSql += ",J0181 =  " & (J0168 + J0178)
                    jSql += ",J0182 =  " & (J0169 + J0179)
                    jSql += ",J0191 =  " & (J0061 + J0121 + J0151 + J0181)
                    jSql += ",J0192 =  " & (J0062 + J0122 + J0152 + J0182)
                    ' When J0191 is 0 the ratio is written as 0, so the Decimal division is never
                    ' attempted. Otherwise J0192 / J0191 is rounded with ROUND_OFF to 8 places and
                    ' formatted with exactly 8 decimals. For example, J0192 = 1 and J0191 = 3 give
                    ' 0.33333333.
                    jSql += ",J0193 =  " & If(J0191 = 0, 0, String.Format("{0:###########0.00000000}", _common.Round(J0192 / J0191, 8, enmRoundType.ROUND_OFF)))
                    ' Each row is matched back by its own PKSEQ from the select, so the UPDATE
                    ' touches exactly the row just read.
                    jSql += " where PKSEQ = " & RS.Item("tb1_PKSEQ") & ";"
                    ' The update runs inside the read loop while RS is still open. This method
                    ' issues no rollback, so rows already updated stay changed if a later row
                    ' fails.
                    _database.ExecuteSql(jSql)
                End While
            End If

            ' This is reached only after every selected row has been updated, or when no row was
            ' selected.
            J07023更 = True
        Catch ex As Exception
            ' The message is prefixed with the method name, and the original exception is kept as
            ' the inner exception for the caller.
            Throw New Exception("J07023更 " & ex.Message, ex)
        Finally
            ' The reader is disposed on success and on failure. The Nothing check covers a failure
            ' in ExecuteSql2 before RS was assigned.
            If RS IsNot Nothing Then
                RS.Dispose()
            End If
        End Try
    End Function
End Class
