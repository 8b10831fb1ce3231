' Recalculates and writes back the derived columns of the JISY08K7 rows with KBN '7111' for the
' class's fiscal year and prefecture, for either one insurer or every selected insurer. For each
' matching row, the single method reads the raw columns and pulls several columns from the
' JISY08KF712 row with the same NENDO, TCD, HCD and KBN. It also fetches a rate from 基礎率, then
' recomputes per-section differences, subtotals, a grand total and a ratio. Each result pair is
' recomputed only when its input flag is 0; otherwise the stored value is kept, and it still feeds
' the totals. One UPDATE keyed on PKSEQ is issued per row while the reader is still being
' iterated.
Imports System.Data.Odbc
Partial Public Class ClsKousinJ

    ''' <summary>
    ''' gikbn1 chooses the row set: 0 limits it to HCD = InsurerNumber, and 1 takes every HCD whose
    ''' 保険者マスタ row has SEL = 1. Any other value matches no row, so nothing is updated and True is
    ''' returned. Callers see either True or an exception, never False, because every failure inside
    ''' the Try is rethrown rather than swallowed.
    ''' </summary>
    Public Function J070111更(gikbn1 As Integer) As Boolean

        Dim sql As String
        Dim odr As OdbcDataReader = Nothing

        ' Holds the row's NENDO as a Date; only the rate lookup uses it, through its string form
        ' in the condition text.
        Dim TAISYOU_NENDO As Date
        Dim TAISYOU_KBN As String

        ' Raw inputs copied from the current row. They feed both the flag-controlled
        ' recalculations and the unconditional difference columns such as J0013, which use them
        ' whatever the flags say.
        Dim J0011 As Decimal
        Dim J0012 As Decimal
        Dim J0015 As Decimal
        Dim J0016 As Decimal
        Dim J0017 As Decimal
        Dim J0031 As Decimal
        Dim J0032 As Decimal
        Dim J0034 As Decimal
        Dim J0035 As Decimal
        Dim J0036 As Decimal
        Dim J0037 As Decimal
        Dim J0051 As Decimal
        Dim J0052 As Decimal
        Dim J0054 As Decimal
        Dim J0055 As Decimal
        Dim J0056 As Decimal
        Dim J0057 As Decimal
        Dim J0071 As Decimal
        Dim J0072 As Decimal
        Dim J0075 As Decimal
        Dim J0076 As Decimal
        Dim J0091 As Decimal
        Dim J0092 As Decimal
        Dim J0095 As Decimal
        Dim J0096 As Decimal
        Dim J0111 As Decimal
        Dim J0112 As Decimal
        Dim J0115 As Decimal
        Dim J0116 As Decimal
        Dim J0131 As Decimal
        Dim J0132 As Decimal
        Dim J0134 As Decimal
        Dim J0135 As Decimal
        Dim J0136 As Decimal
        Dim J0141 As Decimal
        Dim J0142 As Decimal
        Dim J0145 As Decimal
        Dim J0146 As Decimal
        Dim J0147 As Decimal
        Dim J0161 As Decimal
        Dim J0162 As Decimal
        Dim J0165 As Decimal
        Dim J0166 As Decimal
        Dim J0171 As Decimal
        Dim J0172 As Decimal
        Dim J0175 As Decimal
        Dim J0176 As Decimal
        Dim J0177 As Decimal
        Dim J0191 As Decimal
        Dim J0192 As Decimal
        Dim J0193 As Decimal

        ' Values written back per row. Each is either recomputed or taken from the stored column,
        ' depending on its input flag. The J0028/J0029, J0048/J0049, J0088/J0089 and J0108/J0109
        ' pairs instead always come from JISY08KF712, with no flag involved.
        Dim v再計算J0018 As Decimal
        Dim v再計算J0019 As Decimal
        Dim v再計算J0028 As Decimal
        Dim v再計算J0029 As Decimal
        Dim v再計算J0038 As Decimal
        Dim v再計算J0039 As Decimal
        Dim v再計算J0048 As Decimal
        Dim v再計算J0049 As Decimal
        Dim v再計算J0058 As Decimal
        Dim v再計算J0059 As Decimal

        ' Section subtotals and the 0151/0181 pair totals, rebuilt on every row from the values
        ' above whether or not those were recomputed.
        Dim v再計算J0061 As Decimal
        Dim v再計算J0062 As Decimal

        Dim v再計算J0078 As Decimal
        Dim v再計算J0079 As Decimal
        Dim v再計算J0088 As Decimal
        Dim v再計算J0089 As Decimal
        Dim v再計算J0098 As Decimal
        Dim v再計算J0099 As Decimal
        Dim v再計算J0108 As Decimal
        Dim v再計算J0109 As Decimal
        Dim v再計算J0118 As Decimal
        Dim v再計算J0119 As Decimal

        Dim v再計算J0121 As Decimal
        Dim v再計算J0122 As Decimal

        Dim v再計算J0138 As Decimal
        Dim v再計算J0139 As Decimal
        Dim v再計算J0148 As Decimal
        Dim v再計算J0149 As Decimal
        Dim v再計算J0151 As Decimal
        Dim v再計算J0152 As Decimal

        Dim v再計算J0168 As Decimal
        Dim v再計算J0169 As Decimal
        Dim v再計算J0178 As Decimal
        Dim v再計算J0179 As Decimal
        Dim v再計算J0181 As Decimal
        Dim v再計算J0182 As Decimal

        ' Rate from 基礎率 for the row's year and 区分コード 13. It is rounded to 8 places, stored into
        ' J0001, and used as an extra factor in J0139 and J0169.
        Dim v率 As Decimal

        ' UPDATE text, rebuilt from scratch for each row so no SET clause leaks into the next
        ' row's statement.
        Dim str更新 As String

        J070111更 = False

        sql = "select "
        sql += " tb1.PKSEQ as tb1_PKSEQ"
        sql += ",tb1.NENDO as tb1_NENDO"
        sql += ",tb1.TUKI as tb1_TUKI"
        sql += ",tb1.TCD as tb1_TCD"
        sql += ",tb1.HCD as tb1_HCD"
        sql += ",tb1.DIV as tb1_DIV"
        sql += ",tb1.KBN as tb1_KBN"
        sql += ",tb1.CHKKEY as tb1_CHKKEY"
        sql += ",tb1.J0001 as tb1_J0001"
        sql += ",tb1.J0011 as tb1_J0011"
        sql += ",tb1.J0012 as tb1_J0012"
        sql += ",tb1.J0013 as tb1_J0013"
        sql += ",tb1.J0014 as tb1_J0014"
        sql += ",tb1.J0015 as tb1_J0015"
        sql += ",tb1.J0016 as tb1_J0016"
        sql += ",tb1.J0017 as tb1_J0017"
        sql += ",tb1.J0018 as tb1_J0018"
        sql += ",tb1.J0019 as tb1_J0019"
        sql += ",tb1.J0021 as tb1_J0021"
        sql += ",tb1.J0022 as tb1_J0022"
        sql += ",tb1.J0023 as tb1_J0023"
        sql += ",tb1.J0024 as tb1_J0024"
        sql += ",tb1.J0025 as tb1_J0025"
        sql += ",tb1.J0026 as tb1_J0026"
        sql += ",tb1.J0027 as tb1_J0027"
        sql += ",tb1.J0028 as tb1_J0028"
        sql += ",tb1.J0029 as tb1_J0029"
        sql += ",tb1.J0031 as tb1_J0031"
        sql += ",tb1.J0032 as tb1_J0032"
        sql += ",tb1.J0033 as tb1_J0033"
        sql += ",tb1.J0034 as tb1_J0034"
        sql += ",tb1.J0035 as tb1_J0035"
        sql += ",tb1.J0036 as tb1_J0036"
        sql += ",tb1.J0037 as tb1_J0037"
        sql += ",tb1.J0038 as tb1_J0038"
        sql += ",tb1.J0039 as tb1_J0039"
        sql += ",tb1.J0041 as tb1_J0041"
        sql += ",tb1.J0042 as tb1_J0042"
        sql += ",tb1.J0043 as tb1_J0043"
        sql += ",tb1.J0044 as tb1_J0044"
        sql += ",tb1.J0045 as tb1_J0045"
        sql += ",tb1.J0046 as tb1_J0046"
        sql += ",tb1.J0047 as tb1_J0047"
        sql += ",tb1.J0048 as tb1_J0048"
        sql += ",tb1.J0049 as tb1_J0049"
        sql += ",tb1.J0051 as tb1_J0051"
        sql += ",tb1.J0052 as tb1_J0052"
        sql += ",tb1.J0053 as tb1_J0053"
        sql += ",tb1.J0054 as tb1_J0054"
        sql += ",tb1.J0055 as tb1_J0055"
        sql += ",tb1.J0056 as tb1_J0056"
        sql += ",tb1.J0057 as tb1_J0057"
        sql += ",tb1.J0058 as tb1_J0058"
        sql += ",tb1.J0059 as tb1_J0059"
        sql += ",tb1.J0061 as tb1_J0061"
        sql += ",tb1.J0062 as tb1_J0062"
        sql += ",tb1.J0063 as tb1_J0063"
        sql += ",tb1.J0071 as tb1_J0071"
        sql += ",tb1.J0072 as tb1_J0072"
        sql += ",tb1.J0073 as tb1_J0073"
        sql += ",tb1.J0075 as tb1_J0075"
        sql += ",tb1.J0076 as tb1_J0076"
        sql += ",tb1.J0078 as tb1_J0078"
        sql += ",tb1.J0079 as tb1_J0079"
        sql += ",tb1.J0081 as tb1_J0081"
        sql += ",tb1.J0082 as tb1_J0082"
        sql += ",tb1.J0083 as tb1_J0083"
        sql += ",tb1.J0085 as tb1_J0085"
        sql += ",tb1.J0086 as tb1_J0086"
        sql += ",tb1.J0088 as tb1_J0088"
        sql += ",tb1.J0089 as tb1_J0089"
        sql += ",tb1.J0091 as tb1_J0091"
        sql += ",tb1.J0092 as tb1_J0092"
        sql += ",tb1.J0093 as tb1_J0093"
        sql += ",tb1.J0095 as tb1_J0095"
        sql += ",tb1.J0096 as tb1_J0096"
        sql += ",tb1.J0098 as tb1_J0098"
        sql += ",tb1.J0099 as tb1_J0099"
        sql += ",tb1.J0101 as tb1_J0101"
        sql += ",tb1.J0102 as tb1_J0102"
        sql += ",tb1.J0103 as tb1_J0103"
        sql += ",tb1.J0105 as tb1_J0105"
        sql += ",tb1.J0106 as tb1_J0106"
        sql += ",tb1.J0108 as tb1_J0108"
        sql += ",tb1.J0109 as tb1_J0109"
        sql += ",tb1.J0111 as tb1_J0111"
        sql += ",tb1.J0112 as tb1_J0112"
        sql += ",tb1.J0113 as tb1_J0113"
        sql += ",tb1.J0115 as tb1_J0115"
        sql += ",tb1.J0116 as tb1_J0116"
        sql += ",tb1.J0118 as tb1_J0118"
        sql += ",tb1.J0119 as tb1_J0119"
        sql += ",tb1.J0121 as tb1_J0121"
        sql += ",tb1.J0122 as tb1_J0122"
        sql += ",tb1.J0123 as tb1_J0123"
        sql += ",tb1.J0131 as tb1_J0131"
        sql += ",tb1.J0132 as tb1_J0132"
        sql += ",tb1.J0133 as tb1_J0133"
        sql += ",tb1.J0134 as tb1_J0134"
        sql += ",tb1.J0135 as tb1_J0135"
        sql += ",tb1.J0136 as tb1_J0136"
        sql += ",tb1.J0137 as tb1_J0137"
        sql += ",tb1.J0138 as tb1_J0138"
        sql += ",tb1.J0139 as tb1_J0139"
        sql += ",tb1.J0141 as tb1_J0141"
        sql += ",tb1.J0142 as tb1_J0142"
        sql += ",tb1.J0143 as tb1_J0143"
        sql += ",tb1.J0144 as tb1_J0144"
        sql += ",tb1.J0145 as tb1_J0145"
        sql += ",tb1.J0146 as tb1_J0146"
        sql += ",tb1.J0147 as tb1_J0147"
        sql += ",tb1.J0148 as tb1_J0148"
        sql += ",tb1.J0149 as tb1_J0149"
        sql += ",tb1.J0151 as tb1_J0151"
        sql += ",tb1.J0152 as tb1_J0152"
        sql += ",tb1.J0161 as tb1_J0161"
        sql += ",tb1.J0162 as tb1_J0162"
        sql += ",tb1.J0163 as tb1_J0163"
        sql += ",tb1.J0165 as tb1_J0165"
        sql += ",tb1.J0166 as tb1_J0166"
        sql += ",tb1.J0167 as tb1_J0167"
        sql += ",tb1.J0168 as tb1_J0168"
        sql += ",tb1.J0169 as tb1_J0169"
        sql += ",tb1.J0171 as tb1_J0171"
        sql += ",tb1.J0172 as tb1_J0172"
        sql += ",tb1.J0173 as tb1_J0173"
        sql += ",tb1.J0175 as tb1_J0175"
        sql += ",tb1.J0176 as tb1_J0176"
        sql += ",tb1.J0177 as tb1_J0177"
        sql += ",tb1.J0178 as tb1_J0178"
        sql += ",tb1.J0179 as tb1_J0179"
        sql += ",tb1.J0181 as tb1_J0181"
        sql += ",tb1.J0182 as tb1_J0182"
        sql += ",tb1.J0191 as tb1_J0191"
        sql += ",tb1.J0192 as tb1_J0192"
        sql += ",tb1.J0193 as tb1_J0193"
        ' The ten input flags each guard one pair of result columns: 01 for J0018/J0019 through 10
        ' for J0178/J0179, in section order.
        sql += ",tb1.入力フラグ01 as tb1_入力フラグ01"
        sql += ",tb1.入力フラグ02 as tb1_入力フラグ02"
        sql += ",tb1.入力フラグ03 as tb1_入力フラグ03"
        sql += ",tb1.入力フラグ04 as tb1_入力フラグ04"
        sql += ",tb1.入力フラグ05 as tb1_入力フラグ05"
        sql += ",tb1.入力フラグ06 as tb1_入力フラグ06"
        sql += ",tb1.入力フラグ07 as tb1_入力フラグ07"
        sql += ",tb1.入力フラグ08 as tb1_入力フラグ08"
        sql += ",tb1.入力フラグ09 as tb1_入力フラグ09"
        sql += ",tb1.入力フラグ10 as tb1_入力フラグ10"
        sql += " from JISY08K7 as tb1"

        ' FiscalYear, PrefectureNumber and InsurerNumber are class members concatenated directly
        ' into the text. NENDO is compared as quoted text, while TCD and HCD are compared as bare
        ' numbers.
        sql += "  where tb1.NENDO =  '" & FiscalYear & "' "
        sql += " and  tb1.TCD =  " & PrefectureNumber.ToString & " "
        ' When gikbn1 is 0 the first branch applies; when it is 1 the scalar subquery must yield
        ' SEL = 1 for the row's TCD/HCD. A row with no 保険者マスタ entry makes the subquery NULL, so
        ' that row is excluded.
        sql += " and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0) or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1))"
        ' The HCD range applies in both modes. An InsurerNumber outside 300–887 therefore selects
        ' nothing, even when gikbn1 is 0.
        sql += "  and  tb1.HCD between 300 and 887 "
        sql += " and  tb1.KBN = '7111' "

        Try
            ' The reader stays open for the whole loop and is disposed only in Finally, including
            ' when an UPDATE inside the loop throws.
            odr = _database.ExecuteSql2(sql)
            ' With no matching rows the loop is skipped and the method still reports True.
            If (odr.HasRows) Then

                Do While (odr.Read())

                    ' TAISYOU_KBN is always '7111' here, given the WHERE clause. It is reused in
                    ' every JISY08KF712 condition so that lookups stay on the same KBN.
                    TAISYOU_NENDO = odr!tb1_NENDO
                    TAISYOU_KBN = odr!tb1_KBN

                    ' Assigning a reader field to a Decimal fails on DBNull. That failure lands in
                    ' the Catch and surfaces as an exception prefixed with the method name.
                    J0011 = odr!tb1_J0011
                    J0012 = odr!tb1_J0012
                    J0015 = odr!tb1_J0015
                    J0016 = odr!tb1_J0016
                    J0017 = odr!tb1_J0017

                    ' Passes Refer2 the table JISY08KF712, the column J1508 and a condition built
                    ' from this row's NENDO, TCD, HCD and KBN. The result becomes the section-2
                    ' pair that enters the J0061/J0062 subtotal unconditionally.
                    v再計算J0028 = Refer2("JISY08KF712", "J1508", "NENDO = '" & odr!tb1_NENDO & "'" & " And " & "TCD" & " = " & odr!tb1_TCD & " And " & "HCD" & " = " & odr!tb1_HCD & " And " & "KBN" & " = '" & TAISYOU_KBN & "'", "")
                    v再計算J0029 = Refer2("JISY08KF712", "J1509", "NENDO = '" & odr!tb1_NENDO & "'" & " And " & "TCD" & " = " & odr!tb1_TCD & " And " & "HCD" & " = " & odr!tb1_HCD & " And " & "KBN" & " = '" & TAISYOU_KBN & "'", "")

                    J0031 = odr!tb1_J0031
                    J0032 = odr!tb1_J0032
                    J0034 = odr!tb1_J0034
                    J0035 = odr!tb1_J0035
                    J0036 = odr!tb1_J0036
                    J0037 = odr!tb1_J0037

                    ' Same lookup pattern for the J2508/J2509 pair, which enters the J0061/J0062
                    ' subtotal without any input flag.
                    v再計算J0048 = Refer2("JISY08KF712", "J2508", "NENDO = '" & odr!tb1_NENDO & "'" & " And " & "TCD" & " = " & odr!tb1_TCD & " And " & "HCD" & " = " & odr!tb1_HCD & " And " & "KBN" & " = '" & TAISYOU_KBN & "'", "")
                    v再計算J0049 = Refer2("JISY08KF712", "J2509", "NENDO = '" & odr!tb1_NENDO & "'" & " And " & "TCD" & " = " & odr!tb1_TCD & " And " & "HCD" & " = " & odr!tb1_HCD & " And " & "KBN" & " = '" & TAISYOU_KBN & "'", "")

                    J0051 = odr!tb1_J0051
                    J0052 = odr!tb1_J0052
                    J0054 = odr!tb1_J0054
                    J0055 = odr!tb1_J0055
                    J0056 = odr!tb1_J0056
                    J0057 = odr!tb1_J0057

                    J0071 = odr!tb1_J0071
                    J0072 = odr!tb1_J0072
                    J0075 = odr!tb1_J0075
                    J0076 = odr!tb1_J0076

                    ' Same lookup for J3508/J3509, which becomes the J0088/J0089 pair inside the
                    ' J0121/J0122 subtotal.
                    v再計算J0088 = Refer2("JISY08KF712", "J3508", "NENDO = '" & odr!tb1_NENDO & "'" & " And " & "TCD" & " = " & odr!tb1_TCD & " And " & "HCD" & " = " & odr!tb1_HCD & " And " & "KBN" & " = '" & TAISYOU_KBN & "'", "")
                    v再計算J0089 = Refer2("JISY08KF712", "J3509", "NENDO = '" & odr!tb1_NENDO & "'" & " And " & "TCD" & " = " & odr!tb1_TCD & " And " & "HCD" & " = " & odr!tb1_HCD & " And " & "KBN" & " = '" & TAISYOU_KBN & "'", "")

                    J0091 = odr!tb1_J0091
                    J0092 = odr!tb1_J0092
                    J0095 = odr!tb1_J0095
                    J0096 = odr!tb1_J0096

                    ' Same lookup for J4508/J4509, which becomes the J0108/J0109 pair inside the
                    ' J0121/J0122 subtotal.
                    v再計算J0108 = Refer2("JISY08KF712", "J4508", "NENDO = '" & odr!tb1_NENDO & "'" & " And " & "TCD" & " = " & odr!tb1_TCD & " And " & "HCD" & " = " & odr!tb1_HCD & " And " & "KBN" & " = '" & TAISYOU_KBN & "'", "")
                    v再計算J0109 = Refer2("JISY08KF712", "J4509", "NENDO = '" & odr!tb1_NENDO & "'" & " And " & "TCD" & " = " & odr!tb1_TCD & " And " & "HCD" & " = " & odr!tb1_HCD & " And " & "KBN" & " = '" & TAISYOU_KBN & "'", "")

                    J0111 = odr!tb1_J0111
                    J0112 = odr!tb1_J0112
                    J0115 = odr!tb1_J0115
                    J0116 = odr!tb1_J0116
                    J0131 = odr!tb1_J0131
                    J0132 = odr!tb1_J0132
                    J0134 = odr!tb1_J0134
                    J0135 = odr!tb1_J0135
                    J0136 = odr!tb1_J0136
                    J0141 = odr!tb1_J0141
                    J0142 = odr!tb1_J0142
                    J0145 = odr!tb1_J0145
                    J0146 = odr!tb1_J0146
                    J0147 = odr!tb1_J0147
                    J0161 = odr!tb1_J0161
                    J0162 = odr!tb1_J0162
                    J0165 = odr!tb1_J0165
                    J0166 = odr!tb1_J0166
                    J0171 = odr!tb1_J0171
                    J0172 = odr!tb1_J0172
                    J0175 = odr!tb1_J0175
                    J0176 = odr!tb1_J0176
                    J0177 = odr!tb1_J0177

                    '率
                    v率 = _common.Round(Refer2("基礎率", "率", "年度 = '" & TAISYOU_NENDO & "'" & " And 区分コード = 13", ""), 8, enmRoundType.ROUND_OFF)

                    '再計算部分

                    v再計算J0018 = (If(odr!tb1_入力フラグ01 = 0, J0011 - J0015, odr!tb1_J0018))
                    ' Flag 01 governs both J0018 and J0019. When it is 0, J0018 = J0011 - J0015
                    ' and J0019 = J0012 + J0017; for example, 500 - 20 = 480 and 300 + 10 = 310.
                    ' Any other flag value keeps both stored columns unchanged.
                    v再計算J0019 = (If(odr!tb1_入力フラグ01 = 0, J0012 + J0017, odr!tb1_J0019))
                    ' Flag 02 recomputes J0038 first, because J0039 is derived from the new J0038
                    ' rather than from the stored one.
                    v再計算J0038 = (If(odr!tb1_入力フラグ02 = 0, J0031 - J0035, odr!tb1_J0038))
                    ' J0039 = J0038 * 7 / 10 rounded with ROUND_DOWN at 0 places, minus J0034,
                    ' plus J0037. For example, J0038 = 1005 gives 703.5 before rounding; after
                    ' rounding, 100 for J0034 is subtracted and 20 for J0037 is added.
                    v再計算J0039 = (If(odr!tb1_入力フラグ02 = 0, _common.Round(v再計算J0038 * 7 / 10, 0, enmRoundType.ROUND_DOWN) - J0034 + J0037, odr!tb1_J0039))
                    ' Flag 03 uses the same shape as flag 02, applied to J0051–J0057.
                    v再計算J0058 = (If(odr!tb1_入力フラグ03 = 0, J0051 - J0055, odr!tb1_J0058))
                    v再計算J0059 = (If(odr!tb1_入力フラグ03 = 0, _common.Round(v再計算J0058 * 7 / 10, 0, enmRoundType.ROUND_DOWN) - J0054 + J0057, odr!tb1_J0059))

                    ' These subtotals sum the five section pairs. That includes the JISY08KF712
                    ' values J0028/J0029 and J0048/J0049, so all of them must be assigned before
                    ' this line.
                    v再計算J0061 = v再計算J0018 + v再計算J0028 + v再計算J0038 + v再計算J0048 + v再計算J0058
                    v再計算J0062 = v再計算J0019 + v再計算J0029 + v再計算J0039 + v再計算J0049 + v再計算J0059

                    ' Flags 04–06 follow a simpler rule: the first column is a difference, and the
                    ' second column copies J0072, J0092 or J0112 directly, with no 7/10 factor.
                    v再計算J0078 = (If(odr!tb1_入力フラグ04 = 0, J0071 - J0075, odr!tb1_J0078))
                    v再計算J0079 = (If(odr!tb1_入力フラグ04 = 0, J0072, odr!tb1_J0079))
                    v再計算J0098 = (If(odr!tb1_入力フラグ05 = 0, J0091 - J0095, odr!tb1_J0098))
                    v再計算J0099 = (If(odr!tb1_入力フラグ05 = 0, J0092, odr!tb1_J0099))
                    v再計算J0118 = (If(odr!tb1_入力フラグ06 = 0, J0111 - J0115, odr!tb1_J0118))
                    v再計算J0119 = (If(odr!tb1_入力フラグ06 = 0, J0112, odr!tb1_J0119))


                    ' Subtotal of sections 0078–0118, including the looked-up J0088/J0089 and
                    ' J0108/J0109 pairs.
                    v再計算J0121 = v再計算J0078 + v再計算J0088 + v再計算J0098 + v再計算J0108 + v再計算J0118
                    v再計算J0122 = v再計算J0079 + v再計算J0089 + v再計算J0099 + v再計算J0109 + v再計算J0119

                    ' Flag 07 recomputes J0138 first because J0139 depends on it, following the
                    ' same ordering as flags 02 and 03.
                    v再計算J0138 = (If(odr!tb1_入力フラグ07 = 0, J0131 - J0135, odr!tb1_J0138))
                    ' J0139 adds a second ROUND_DOWN term that uses the rate. With J0138 = 1000,
                    ' J0134 = 50 and v率 = 0.1, the result is 700 - 50 + 100 = 750.
                    v再計算J0139 = (If(odr!tb1_入力フラグ07 = 0, _common.Round(v再計算J0138 * 7 / 10, 0, enmRoundType.ROUND_DOWN) - J0134 + _common.Round(v再計算J0138 * v率, 0, enmRoundType.ROUND_DOWN), odr!tb1_J0139))
                    ' Flag 08 follows the flag 01 rule: a difference, plus J0142 + J0147.
                    v再計算J0148 = (If(odr!tb1_入力フラグ08 = 0, J0141 - J0145, odr!tb1_J0148))
                    v再計算J0149 = (If(odr!tb1_入力フラグ08 = 0, J0142 + J0147, odr!tb1_J0149))

                    ' Pair total for the two flag 07/08 sections only.
                    v再計算J0151 = v再計算J0138 + v再計算J0148
                    v再計算J0152 = v再計算J0139 + v再計算J0149


                    ' Flag 09 recomputes J0168 before J0169, which multiplies it.
                    v再計算J0168 = (If(odr!tb1_入力フラグ09 = 0, J0161 - J0165, odr!tb1_J0168))
                    ' 0.7 is a Double literal, so 0.7 + v率 and the product are Double before
                    ' rounding down. With J0168 = 1000 and v率 = 0.1, the result is 800.
                    v再計算J0169 = (If(odr!tb1_入力フラグ09 = 0, _common.Round((v再計算J0168 * (0.7 + v率)), 0, enmRoundType.ROUND_DOWN), odr!tb1_J0169))
                    ' Flag 10 follows the flag 01 rule: a difference, plus J0172 + J0177.
                    v再計算J0178 = (If(odr!tb1_入力フラグ10 = 0, J0171 - J0175, odr!tb1_J0178))
                    v再計算J0179 = (If(odr!tb1_入力フラグ10 = 0, J0172 + J0177, odr!tb1_J0179))

                    ' Pair total for the two flag 09/10 sections.
                    v再計算J0181 = v再計算J0168 + v再計算J0178
                    v再計算J0182 = v再計算J0169 + v再計算J0179

                    ' The grand totals sum the four subtotals. That includes every flag-kept value
                    ' and every JISY08KF712 value, so they change even when all flags are nonzero.
                    J0191 = (v再計算J0061 + v再計算J0121 + v再計算J0151 + v再計算J0181)
                    J0192 = (v再計算J0062 + v再計算J0122 + v再計算J0152 + v再計算J0182)
                    ' The ratio is guarded against J0191 = 0 and then rounded to 8 places. For
                    ' example, J0192 = 2 and J0191 = 3 give 2/3 rounded to 8 places, while J0191 =
                    ' 0 gives 0 instead of a division error.
                    J0193 = (If(J0191 = 0, 0, _common.Round((J0192 / J0191), 8, enmRoundType.ROUND_OFF)))

                    ' Every value is appended as text through default conversion. The statement
                    ' therefore carries literal numbers rather than parameters.
                    str更新 = "UPDATE JISY08K7 SET "
                    ' J0001 receives the freshly fetched rate, so the row records the rate its
                    ' J0139 and J0169 were based on.
                    str更新 += " J0001 =  " & v率

                    ' J0013 and the other ...3 columns are always recomputed from the raw reads,
                    ' regardless of the input flags.
                    str更新 += ",J0013 =  " & (J0011 - J0012 - J0015 - J0016)
                    str更新 += ",J0018 =  " & v再計算J0018
                    str更新 += ",J0019 =  " & v再計算J0019

                    ' J0021–J0027 are copied straight from JISY08KF712 for the same key, with one
                    ' separate Refer2 query per column. J0024 comes from J1311 rather than the
                    ' J150x sequence.
                    str更新 += ",J0021 =  " & Refer2("JISY08KF712", "J1501", "NENDO = '" & odr!tb1_NENDO & "'" & " And " & "TCD" & " = " & odr!tb1_TCD & " And " & "HCD" & " = " & odr!tb1_HCD & " And " & "KBN" & " = '" & TAISYOU_KBN & "'", "")
                    str更新 += ",J0022 =  " & Refer2("JISY08KF712", "J1502", "NENDO = '" & odr!tb1_NENDO & "'" & " And " & "TCD" & " = " & odr!tb1_TCD & " And " & "HCD" & " = " & odr!tb1_HCD & " And " & "KBN" & " = '" & TAISYOU_KBN & "'", "")
                    str更新 += ",J0023 =  " & Refer2("JISY08KF712", "J1503", "NENDO = '" & odr!tb1_NENDO & "'" & " And " & "TCD" & " = " & odr!tb1_TCD & " And " & "HCD" & " = " & odr!tb1_HCD & " And " & "KBN" & " = '" & TAISYOU_KBN & "'", "")
                    str更新 += ",J0024 =  " & Refer2("JISY08KF712", "J1311", "NENDO = '" & odr!tb1_NENDO & "'" & " And " & "TCD" & " = " & odr!tb1_TCD & " And " & "HCD" & " = " & odr!tb1_HCD & " And " & "KBN" & " = '" & TAISYOU_KBN & "'", "")
                    str更新 += ",J0025 =  " & Refer2("JISY08KF712", "J1504", "NENDO = '" & odr!tb1_NENDO & "'" & " And " & "TCD" & " = " & odr!tb1_TCD & " And " & "HCD" & " = " & odr!tb1_HCD & " And " & "KBN" & " = '" & TAISYOU_KBN & "'", "")
                    str更新 += ",J0026 =  " & Refer2("JISY08KF712", "J1505", "NENDO = '" & odr!tb1_NENDO & "'" & " And " & "TCD" & " = " & odr!tb1_TCD & " And " & "HCD" & " = " & odr!tb1_HCD & " And " & "KBN" & " = '" & TAISYOU_KBN & "'", "")
                    str更新 += ",J0027 =  " & Refer2("JISY08KF712", "J1506", "NENDO = '" & odr!tb1_NENDO & "'" & " And " & "TCD" & " = " & odr!tb1_TCD & " And " & "HCD" & " = " & odr!tb1_HCD & " And " & "KBN" & " = '" & TAISYOU_KBN & "'", "")

                    ' The section pair looked up earlier is written back, so the stored columns
                    ' match what entered the J0061/J0062 subtotal.
                    str更新 += ",J0028 =  " & v再計算J0028
                    str更新 += ",J0029 =  " & v再計算J0029

                    ' Section 0031 difference column, computed from the raw reads like J0013.
                    str更新 += ",J0033 =  " & (J0031 - J0032 - J0035 - J0036)
                    str更新 += ",J0038 =  " & v再計算J0038
                    str更新 += ",J0039 =  " & v再計算J0039
                    ' J0041–J0047 are copied from JISY08KF712 in the same way, with J0044 taken
                    ' from J2311.
                    str更新 += ",J0041 =  " & Refer2("JISY08KF712", "J2501", "NENDO = '" & odr!tb1_NENDO & "'" & " And " & "TCD" & " = " & odr!tb1_TCD & " And " & "HCD" & " = " & odr!tb1_HCD & " And " & "KBN" & " = '" & TAISYOU_KBN & "'", "")
                    str更新 += ",J0042 =  " & Refer2("JISY08KF712", "J2502", "NENDO = '" & odr!tb1_NENDO & "'" & " And " & "TCD" & " = " & odr!tb1_TCD & " And " & "HCD" & " = " & odr!tb1_HCD & " And " & "KBN" & " = '" & TAISYOU_KBN & "'", "")
                    str更新 += ",J0043 =  " & Refer2("JISY08KF712", "J2503", "NENDO = '" & odr!tb1_NENDO & "'" & " And " & "TCD" & " = " & odr!tb1_TCD & " And " & "HCD" & " = " & odr!tb1_HCD & " And " & "KBN" & " = '" & TAISYOU_KBN & "'", "")
                    str更新 += ",J0044 =  " & Refer2("JISY08KF712", "J2311", "NENDO = '" & odr!tb1_NENDO & "'" & " And " & "TCD" & " = " & odr!tb1_TCD & " And " & "HCD" & " = " & odr!tb1_HCD & " And " & "KBN" & " = '" & TAISYOU_KBN & "'", "")
                    str更新 += ",J0045 =  " & Refer2("JISY08KF712", "J2504", "NENDO = '" & odr!tb1_NENDO & "'" & " And " & "TCD" & " = " & odr!tb1_TCD & " And " & "HCD" & " = " & odr!tb1_HCD & " And " & "KBN" & " = '" & TAISYOU_KBN & "'", "")
                    str更新 += ",J0046 =  " & Refer2("JISY08KF712", "J2505", "NENDO = '" & odr!tb1_NENDO & "'" & " And " & "TCD" & " = " & odr!tb1_TCD & " And " & "HCD" & " = " & odr!tb1_HCD & " And " & "KBN" & " = '" & TAISYOU_KBN & "'", "")
                    str更新 += ",J0047 =  " & Refer2("JISY08KF712", "J2506", "NENDO = '" & odr!tb1_NENDO & "'" & " And " & "TCD" & " = " & odr!tb1_TCD & " And " & "HCD" & " = " & odr!tb1_HCD & " And " & "KBN" & " = '" & TAISYOU_KBN & "'", "")

                    str更新 += ",J0048 =  " & v再計算J0048
                    str更新 += ",J0049 =  " & v再計算J0049

                    ' Section 0051 difference column, computed from the raw reads regardless of
                    ' flag 03.
                    str更新 += ",J0053 =  " & (J0051 - J0052 - J0055 - J0056)

                    str更新 += ",J0058 =  " & v再計算J0058
                    str更新 += ",J0059 =  " & v再計算J0059
                    str更新 += ",J0061 =  " & v再計算J0061
                    str更新 += ",J0062 =  " & v再計算J0062
                    ' J0063 is reset to 0 on every run, whatever it held before.
                    str更新 += ",J0063 =  " & 0

                    ' Difference column for section 0071, unconditional like J0013.
                    str更新 += ",J0073 =  " & (J0071 - J0072 - J0075 - J0076)
                    str更新 += ",J0078 =  " & v再計算J0078
                    str更新 += ",J0079 =  " & v再計算J0079

                    ' Only J0081–J0083, J0085 and J0086 are copied for this section. Columns
                    ' without a SET clause here keep their stored values.
                    str更新 += ",J0081 =  " & Refer2("JISY08KF712", "J3501", "NENDO = '" & odr!tb1_NENDO & "'" & " And " & "TCD" & " = " & odr!tb1_TCD & " And " & "HCD" & " = " & odr!tb1_HCD & " And " & "KBN" & " = '" & TAISYOU_KBN & "'", "")
                    str更新 += ",J0082 =  " & Refer2("JISY08KF712", "J3502", "NENDO = '" & odr!tb1_NENDO & "'" & " And " & "TCD" & " = " & odr!tb1_TCD & " And " & "HCD" & " = " & odr!tb1_HCD & " And " & "KBN" & " = '" & TAISYOU_KBN & "'", "")
                    str更新 += ",J0083 =  " & Refer2("JISY08KF712", "J3503", "NENDO = '" & odr!tb1_NENDO & "'" & " And " & "TCD" & " = " & odr!tb1_TCD & " And " & "HCD" & " = " & odr!tb1_HCD & " And " & "KBN" & " = '" & TAISYOU_KBN & "'", "")
                    str更新 += ",J0085 =  " & Refer2("JISY08KF712", "J3504", "NENDO = '" & odr!tb1_NENDO & "'" & " And " & "TCD" & " = " & odr!tb1_TCD & " And " & "HCD" & " = " & odr!tb1_HCD & " And " & "KBN" & " = '" & TAISYOU_KBN & "'", "")
                    str更新 += ",J0086 =  " & Refer2("JISY08KF712", "J3505", "NENDO = '" & odr!tb1_NENDO & "'" & " And " & "TCD" & " = " & odr!tb1_TCD & " And " & "HCD" & " = " & odr!tb1_HCD & " And " & "KBN" & " = '" & TAISYOU_KBN & "'", "")
                    str更新 += ",J0088 =  " & v再計算J0088
                    str更新 += ",J0089 =  " & v再計算J0089
                    ' Difference column for section 0091, unconditional like J0013.
                    str更新 += ",J0093 =  " & (J0091 - J0092 - J0095 - J0096)
                    str更新 += ",J0098 =  " & v再計算J0098
                    str更新 += ",J0099 =  " & v再計算J0099

                    ' Copies J4501–J4505 into J0101–J0103, J0105 and J0106 for the same key.
                    str更新 += ",J0101 =  " & Refer2("JISY08KF712", "J4501", "NENDO = '" & odr!tb1_NENDO & "'" & " And " & "TCD" & " = " & odr!tb1_TCD & " And " & "HCD" & " = " & odr!tb1_HCD & " And " & "KBN" & " = '" & TAISYOU_KBN & "'", "")
                    str更新 += ",J0102 =  " & Refer2("JISY08KF712", "J4502", "NENDO = '" & odr!tb1_NENDO & "'" & " And " & "TCD" & " = " & odr!tb1_TCD & " And " & "HCD" & " = " & odr!tb1_HCD & " And " & "KBN" & " = '" & TAISYOU_KBN & "'", "")
                    str更新 += ",J0103 =  " & Refer2("JISY08KF712", "J4503", "NENDO = '" & odr!tb1_NENDO & "'" & " And " & "TCD" & " = " & odr!tb1_TCD & " And " & "HCD" & " = " & odr!tb1_HCD & " And " & "KBN" & " = '" & TAISYOU_KBN & "'", "")
                    str更新 += ",J0105 =  " & Refer2("JISY08KF712", "J4504", "NENDO = '" & odr!tb1_NENDO & "'" & " And " & "TCD" & " = " & odr!tb1_TCD & " And " & "HCD" & " = " & odr!tb1_HCD & " And " & "KBN" & " = '" & TAISYOU_KBN & "'", "")
                    str更新 += ",J0106 =  " & Refer2("JISY08KF712", "J4505", "NENDO = '" & odr!tb1_NENDO & "'" & " And " & "TCD" & " = " & odr!tb1_TCD & " And " & "HCD" & " = " & odr!tb1_HCD & " And " & "KBN" & " = '" & TAISYOU_KBN & "'", "")

                    str更新 += ",J0108 =  " & v再計算J0108
                    str更新 += ",J0109 =  " & v再計算J0109

                    ' Difference column for section 0111, unconditional like J0013.
                    str更新 += ",J0113 =  " & (J0111 - J0112 - J0115 - J0116)
                    str更新 += ",J0118 =  " & v再計算J0118
                    str更新 += ",J0119 =  " & v再計算J0119
                    ' The section 0078–0118 subtotal is written back alongside its parts.
                    str更新 += ",J0121 =  " & v再計算J0121
                    str更新 += ",J0122 =  " & v再計算J0122
                    ' J0123 is reset to 0 on every run, like J0063.
                    str更新 += ",J0123 =  " & 0

                    ' Difference columns for sections 0131 and 0141 are computed from raw reads
                    ' only.
                    str更新 += ",J0133 =  " & (J0131 - J0132 - J0135 - J0136)
                    str更新 += ",J0138 =  " & v再計算J0138
                    str更新 += ",J0139 =  " & v再計算J0139

                    str更新 += ",J0143 =  " & (J0141 - J0142 - J0145 - J0146)
                    str更新 += ",J0148 =  " & v再計算J0148
                    str更新 += ",J0149 =  " & v再計算J0149

                    ' Pair total of the flag 07/08 sections.
                    str更新 += ",J0151 =  " & v再計算J0151
                    str更新 += ",J0152 =  " & v再計算J0152

                    ' Difference columns for sections 0161 and 0171 are computed from raw reads
                    ' only.
                    str更新 += ",J0163 =  " & (J0161 - J0162 - J0165 - J0166)
                    str更新 += ",J0168 =  " & v再計算J0168
                    str更新 += ",J0169 =  " & v再計算J0169
                    str更新 += ",J0173 =  " & (J0171 - J0172 - J0175 - J0176)
                    str更新 += ",J0178 =  " & v再計算J0178
                    str更新 += ",J0179 =  " & v再計算J0179
                    ' Pair total of the flag 09/10 sections.
                    str更新 += ",J0181 =  " & v再計算J0181
                    str更新 += ",J0182 =  " & v再計算J0182

                    ' The grand totals and their ratio are written last; they depend on every
                    ' value above.
                    str更新 += ",J0191 =  " & J0191
                    str更新 += ",J0192 =  " & J0192
                    str更新 += ",J0193 =  " & J0193

                    ' PKSEQ from the current reader row targets exactly the row that was read, so
                    ' each row is updated once.
                    str更新 += " where PKSEQ = " & odr!tb1_PKSEQ & ";"
                    ' The UPDATE runs before the reader advances. Rows processed before any
                    ' failure have already been written when the exception propagates.
                    _database.ExecuteSql(str更新)

                Loop

            End If

            ' This is reached only after every row is updated, or when there were no rows.
            J070111更 = True

        Catch ex As Exception
            ' The message is prefixed with the method name, and the original exception is kept as
            ' the inner exception for the caller.
            Throw New Exception("J070111更 " + ex.Message, ex)

        Finally
            ' The reader can still be Nothing if ExecuteSql2 itself threw, hence the check before
            ' disposing.
            If odr IsNot Nothing Then odr.Dispose()

        End Try

    End Function

End Class
