' Recomputes the derived figures on JISY08K7 rows whose KBN is '7325' and writes them back, for
' the current fiscal year and prefecture and for either the class's InsurerNumber or every insurer
' flagged in 保険者マスタ, as gikbn1 selects. Each row from the reader has its input columns read and
' extra figures fetched through Refer2: from JISY08KF732 by the row's NENDO, TCD, HCD and KBN, and
' a rate from 基礎率. Section differences, 8/10 amounts and grand totals are then derived from them.
' One UPDATE per row, keyed by PKSEQ, runs while the reader is still open. The function either
' returns True after the loop or throws a wrapped exception, and the reader is disposed in every
' path.
Partial Public Class ClsKousinJ
    Public Function J070325更(gikbn1 As Integer) As Boolean
        Dim dr As System.Data.Odbc.OdbcDataReader = Nothing
        ' Default result only. True is assigned after the loop finishes and the Catch always
        ' rethrows, so a caller never receives False from this method.
        J070325更 = False
        Dim sql As String = "select "

        ' Every selected column gets a tb1_ alias, and the loop reads values back by those alias
        ' strings, so renaming a column here means renaming its dr.Item lookup too.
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
        sql &= " from JISY08K7 as tb1"

        ' NENDO is compared as a quoted literal, while PrefectureNumber and InsurerNumber are
        ' appended with ToString and no quotes, so the SQL compares TCD and HCD as numbers.
        sql &= "  where tb1.NENDO = " & " '" & FiscalYear & "' " '年度
        sql &= " and " & " tb1.TCD = " & " " & PrefectureNumber.ToString & " " '当初のみ
        ' The gikbn1 value is pasted into both branches as a literal. With gikbn1 = 0 the text
        ' reads "(tb1.HCD = n and 0 = 0) or (... and 0= 1)", so only the single insurer matches.
        ' With 1, only rows whose correlated 保険者マスタ lookup on the same TCD and HCD returns SEL = 1
        ' match, and a missing master row gives NULL, which drops the row. Any other gikbn1 value
        ' makes both branches false.
        sql &= " and  ((tb1.HCD = " & " " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0) or ( (select SEL from 保険者マスタ where " & " TCD = tb1.TCD " & " and " & " HCD = tb1.HCD) " & " = 1 " & " and   " & gikbn1.ToString & "= 1))"
        ' BETWEEN is inclusive at both ends, so HCD 300 and 887 are kept. Under gikbn1 = 0, an
        ' InsurerNumber outside that range returns no rows at all.
        sql &= "  and " & " tb1.HCD between 300 and 887 " '国民健保以外
        ' KBN is matched as text, and the value read back into J70_KBN is reused in every
        ' JISY08KF732 lookup filter below.
        sql &= " and " & " tb1.KBN = " & "'" & "7325" & "' "

        Dim UPDATE_sql As String
        Try
            ' The reader stays open for the whole loop, and each row's UPDATE is executed through
            ' _database.ExecuteSql while it is still open.
            dr = _database.ExecuteSql2(sql)
            ' With no matching rows the loop is skipped and the function still ends with True.
            If dr.HasRows Then
                Do While dr.Read
                    ' NENDO is held as a Date and later concatenated into the 基礎率 filter with &,
                    ' which turns it into text through the current culture's date format.
                    Dim J70_Nendo As Date = dr.Item("tb1_NENDO")
                    Dim J70_KBN As String = dr.Item("tb1_KBN")

                    ' These are implicit conversions from dr.Item to Decimal. A NULL column
                    ' arrives as DBNull and the conversion throws, which ends the whole run
                    ' through the Catch below.
                    Dim J70_J0011 As Decimal = dr.Item("tb1_J0011")
                    Dim J70_J0012 As Decimal = dr.Item("tb1_J0012")
                    Dim J70_J0015 As Decimal = dr.Item("tb1_J0015")
                    Dim J70_J0016 As Decimal = dr.Item("tb1_J0016")
                    Dim J70_J0017 As Decimal = dr.Item("tb1_J0017")
                    ' Refer2 receives a table, a column, a WHERE fragment built from this row's
                    ' NENDO, TCD, HCD and KBN, and an empty final argument, and its result is
                    ' converted to Decimal. The same four-key filter is rebuilt for every
                    ' JISY08KF732 lookup here and in the UPDATE.
                    Dim J70_J1508 As Decimal = Refer2("JISY08KF732", "J1508", "NENDO = '" & dr.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD") & " And " & "KBN" & " = '" & J70_KBN & "'", "")
                    Dim J70_J1509 As Decimal = Refer2("JISY08KF732", "J1509", "NENDO = '" & dr.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD") & " And " & "KBN" & " = '" & J70_KBN & "'", "")
                    Dim J70_J0031 As Decimal = dr.Item("tb1_J0031")
                    Dim J70_J0032 As Decimal = dr.Item("tb1_J0032")
                    Dim J70_J0035 As Decimal = dr.Item("tb1_J0035")
                    Dim J70_J0036 As Decimal = dr.Item("tb1_J0036")
                    Dim J70_J0037 As Decimal = dr.Item("tb1_J0037")
                    Dim J70_J2508 As Decimal = Refer2("JISY08KF732", "J2508", "NENDO = '" & dr.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD") & " And " & "KBN" & " = '" & J70_KBN & "'", "")
                    Dim J70_J2509 As Decimal = Refer2("JISY08KF732", "J2509", "NENDO = '" & dr.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD") & " And " & "KBN" & " = '" & J70_KBN & "'", "")
                    Dim J70_J0051 As Decimal = dr.Item("tb1_J0051")
                    Dim J70_J0052 As Decimal = dr.Item("tb1_J0052")
                    Dim J70_J0055 As Decimal = dr.Item("tb1_J0055")
                    Dim J70_J0056 As Decimal = dr.Item("tb1_J0056")
                    Dim J70_J0057 As Decimal = dr.Item("tb1_J0057")
                    Dim J70_J0071 As Decimal = dr.Item("tb1_J0071")
                    Dim J70_J0072 As Decimal = dr.Item("tb1_J0072")
                    Dim J70_J0075 As Decimal = dr.Item("tb1_J0075")
                    Dim J70_J0076 As Decimal = dr.Item("tb1_J0076")
                    Dim J70_J3508 As Decimal = Refer2("JISY08KF732", "J3508", "NENDO = '" & dr.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD") & " And " & "KBN" & " = '" & J70_KBN & "'", "")
                    Dim J70_J3509 As Decimal = Refer2("JISY08KF732", "J3509", "NENDO = '" & dr.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD") & " And " & "KBN" & " = '" & J70_KBN & "'", "")
                    Dim J70_J0091 As Decimal = dr.Item("tb1_J0091")
                    Dim J70_J0092 As Decimal = dr.Item("tb1_J0092")
                    Dim J70_J0095 As Decimal = dr.Item("tb1_J0095")
                    Dim J70_J0096 As Decimal = dr.Item("tb1_J0096")
                    Dim J70_J4508 As Decimal = Refer2("JISY08KF732", "J4508", "NENDO = '" & dr.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD") & " And " & "KBN" & " = '" & J70_KBN & "'", "")
                    Dim J70_J4509 As Decimal = Refer2("JISY08KF732", "J4509", "NENDO = '" & dr.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD") & " And " & "KBN" & " = '" & J70_KBN & "'", "")
                    Dim J70_J0111 As Decimal = dr.Item("tb1_J0111")
                    Dim J70_J0112 As Decimal = dr.Item("tb1_J0112")
                    Dim J70_J0115 As Decimal = dr.Item("tb1_J0115")
                    Dim J70_J0116 As Decimal = dr.Item("tb1_J0116")
                    Dim J70_J0131 As Decimal = dr.Item("tb1_J0131")
                    Dim J70_J0132 As Decimal = dr.Item("tb1_J0132")
                    Dim J70_J0135 As Decimal = dr.Item("tb1_J0135")
                    Dim J70_J0136 As Decimal = dr.Item("tb1_J0136")
                    Dim J70_J0141 As Decimal = dr.Item("tb1_J0141")
                    Dim J70_J0142 As Decimal = dr.Item("tb1_J0142")
                    Dim J70_J0145 As Decimal = dr.Item("tb1_J0145")
                    Dim J70_J0146 As Decimal = dr.Item("tb1_J0146")
                    Dim J70_J0147 As Decimal = dr.Item("tb1_J0147")
                    Dim J70_J0161 As Decimal = dr.Item("tb1_J0161")
                    Dim J70_J0162 As Decimal = dr.Item("tb1_J0162")
                    Dim J70_J0165 As Decimal = dr.Item("tb1_J0165")
                    Dim J70_J0166 As Decimal = dr.Item("tb1_J0166")
                    Dim J70_J0171 As Decimal = dr.Item("tb1_J0171")
                    Dim J70_J0172 As Decimal = dr.Item("tb1_J0172")
                    Dim J70_J0175 As Decimal = dr.Item("tb1_J0175")
                    Dim J70_J0176 As Decimal = dr.Item("tb1_J0176")
                    Dim J70_J0177 As Decimal = dr.Item("tb1_J0177")

                    ' A rate chosen by the row's year and 区分コード 13. It is written to J0001 and
                    ' multiplied into J0138 and J0168.
                    Dim J70_Ritsu As Decimal = Refer2("基礎率", "率", "年度 = '" & J70_Nendo & "' And 区分コード = 13", "")
                    ' Most blocks follow one shape: the "A" figure is the block's first input
                    ' minus its fifth (J0011 − J0015 here, then J0031 − J0035, J0051 − J0055 and
                    ' so on).
                    Dim J70_J0018 As Decimal = J70_J0011 - J70_J0015 '標準報酬
                    Dim J70_J0019 As Decimal = J70_J0012 + J70_J0017 '被保険者数
                    Dim J70_J0038 As Decimal = J70_J0031 - J70_J0035 'Ａ
                    ' The 8/10 share is passed to _common.Round with 0 digits in ROUND_DOWN mode
                    ' before J0037 is added. For example, J0038 = 1234 and J0037 = 50 give 987.2,
                    ' then 987, then 1037.
                    Dim J70_J0039 As Decimal = _common.Round(J70_J0038 * 8 / 10, 0, enmRoundType.ROUND_DOWN) + J70_J0037 'Ｂ
                    Dim J70_J0058 As Decimal = J70_J0051 - J70_J0055 'Ａ
                    Dim J70_J0059 As Decimal = _common.Round(J70_J0058 * 8 / 10, 0, enmRoundType.ROUND_DOWN) + J70_J0057 'Ｂ
                    ' J0061 and J0062 each add five terms: the three section values plus the two
                    ' JISY08KF732 figures that sit between them (J1508/J2508 on one side,
                    ' J1509/J2509 on the other).
                    Dim J70_J0061 As Decimal = J70_J0018 + J70_J1508 + J70_J0038 + J70_J2508 + J70_J0058 '男　標準報酬
                    Dim J70_J0062 As Decimal = J70_J0019 + J70_J1509 + J70_J0039 + J70_J2509 + J70_J0059 '女　被保険者数
                    ' The B figures of the 07x and 09x sections are copied straight from the
                    ' second input, with no subtraction.
                    Dim J70_J0078 As Decimal = J70_J0071 - J70_J0075 '保険料Ａ
                    Dim J70_J0079 As Decimal = J70_J0072 '保険料Ｂ
                    Dim J70_J0098 As Decimal = J70_J0091 - J70_J0095 '療養諸費
                    Dim J70_J0099 As Decimal = J70_J0092 '（うち保険者納付金）
                    Dim J70_J0113 As Decimal = J70_J0111 - J70_J0115 'Ａ
                    Dim J70_J0119 As Decimal = J70_J0112 '納付金分
                    ' Same five-term pattern as J0061/J0062, using sections 07x, 09x and 11x with
                    ' the J3508/J4508 and J3509/J4509 lookups.
                    Dim J70_J0121 As Decimal = J70_J0078 + J70_J3508 + J70_J0098 + J70_J4508 + J70_J0113
                    Dim J70_J0122 As Decimal = J70_J0079 + J70_J3509 + J70_J0099 + J70_J4509 + J70_J0119
                    Dim J70_J0133 As Decimal = J70_J0131 - J70_J0135 'Ａ
                    ' The two parts are rounded down separately and then added. For example, J0133
                    ' = 1000 and rate 0.05 give 800 + 50 = 850.
                    Dim J70_J0138 As Decimal = _common.Round(J70_J0133 * 8 / 10, 0, enmRoundType.ROUND_DOWN) + _common.Round(J70_J0133 * J70_Ritsu, 0, enmRoundType.ROUND_DOWN)
                    Dim J70_J0143 As Decimal = J70_J0141 - J70_J0145 'Ａ
                    Dim J70_J0148 As Decimal = J70_J0142 + J70_J0147 'Ｂ
                    Dim J70_J0151 As Decimal = J70_J0133 + J70_J0143
                    Dim J70_J0152 As Decimal = J70_J0138 + J70_J0148
                    Dim J70_J0163 As Decimal = J70_J0161 - J70_J0165 'Ａ
                    ' Here a single rounding is applied to the combined factor, so the result can
                    ' be one more than the two-part rounding of J0138. With 1006 and rate 0.09,
                    ' the split form gives 804 + 90 = 894, while 1006 × 0.89 = 895.34 rounds down
                    ' to 895.
                    Dim J70_J0168 As Decimal = _common.Round(J70_J0163 * (0.8 + J70_Ritsu), 0, enmRoundType.ROUND_DOWN)
                    Dim J70_J0173 As Decimal = J70_J0171 - J70_J0175 'Ａ
                    Dim J70_J0178 As Decimal = J70_J0172 + J70_J0177 'Ｂ
                    Dim J70_J0181 As Decimal = J70_J0163 + J70_J0173
                    Dim J70_J0182 As Decimal = J70_J0168 + J70_J0178
                    ' The grand total adds the four section totals (J0061, J0121, J0151, J0181).
                    ' J0192 adds their counterparts, and the pair later feeds the J0193 ratio.
                    Dim J70_J0191 As Decimal = J70_J0061 + J70_J0121 + J70_J0151 + J70_J0181 '総額合計
                    Dim J70_J0192 As Decimal = J70_J0062 + J70_J0122 + J70_J0152 + J70_J0182 '女

                    ' Values are concatenated straight into the text. The WHERE clause added after
                    ' the SET list limits the statement to the row just read.
                    UPDATE_sql = "UPDATE JISY08K7 SET "

                    ' J0001 stores the 基礎率 rate used for this row's J0138 and J0168.
                    UPDATE_sql &= " J0001 =  " & J70_Ritsu
                    ' The & operator binds looser than subtraction, so the whole difference is
                    ' computed first and then appended. For example, 100 − 10 − 20 − 5 is written
                    ' as "J0013 = 65".
                    UPDATE_sql &= ",J0013 =  " & J70_J0011 - J70_J0012 - J70_J0015 - J70_J0016
                    UPDATE_sql &= ",J0018 =  " & J70_J0018
                    UPDATE_sql &= ",J0019 =  " & J70_J0019
                    ' J0021–J0027 take J1501–J1506 straight from JISY08KF732. Each one is a
                    ' separate Refer2 call with the identical filter, and none is kept in a
                    ' variable.
                    UPDATE_sql &= ",J0021 =  " & Refer2("JISY08KF732", "J1501", "NENDO = '" & dr.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD") & " And " & "KBN" & " = '" & J70_KBN & "'", "")
                    UPDATE_sql &= ",J0022 =  " & Refer2("JISY08KF732", "J1502", "NENDO = '" & dr.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD") & " And " & "KBN" & " = '" & J70_KBN & "'", "")
                    UPDATE_sql &= ",J0023 =  " & Refer2("JISY08KF732", "J1503", "NENDO = '" & dr.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD") & " And " & "KBN" & " = '" & J70_KBN & "'", "")
                    UPDATE_sql &= ",J0025 =  " & Refer2("JISY08KF732", "J1504", "NENDO = '" & dr.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD") & " And " & "KBN" & " = '" & J70_KBN & "'", "")
                    UPDATE_sql &= ",J0026 =  " & Refer2("JISY08KF732", "J1505", "NENDO = '" & dr.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD") & " And " & "KBN" & " = '" & J70_KBN & "'", "")
                    UPDATE_sql &= ",J0027 =  " & Refer2("JISY08KF732", "J1506", "NENDO = '" & dr.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD") & " And " & "KBN" & " = '" & J70_KBN & "'", "")
                    ' These reuse the values fetched earlier, the same ones added into
                    ' J0061/J0062, so the stored parts match the totals.
                    UPDATE_sql &= ",J0028 =  " & J70_J1508
                    UPDATE_sql &= ",J0029 =  " & J70_J1509
                    UPDATE_sql &= ",J0033 =  " & J70_J0031 - J70_J0032 - J70_J0035 - J70_J0036
                    UPDATE_sql &= ",J0038 =  " & J70_J0038
                    UPDATE_sql &= ",J0039 =  " & J70_J0039
                    ' Same direct copy pattern for the 03x section, from J2501–J2506.
                    UPDATE_sql &= ",J0041 =  " & Refer2("JISY08KF732", "J2501", "NENDO = '" & dr.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD") & " And " & "KBN" & " = '" & J70_KBN & "'", "")
                    UPDATE_sql &= ",J0042 =  " & Refer2("JISY08KF732", "J2502", "NENDO = '" & dr.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD") & " And " & "KBN" & " = '" & J70_KBN & "'", "")
                    UPDATE_sql &= ",J0043 =  " & Refer2("JISY08KF732", "J2503", "NENDO = '" & dr.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD") & " And " & "KBN" & " = '" & J70_KBN & "'", "")
                    UPDATE_sql &= ",J0045 =  " & Refer2("JISY08KF732", "J2504", "NENDO = '" & dr.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD") & " And " & "KBN" & " = '" & J70_KBN & "'", "")
                    UPDATE_sql &= ",J0046 =  " & Refer2("JISY08KF732", "J2505", "NENDO = '" & dr.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD") & " And " & "KBN" & " = '" & J70_KBN & "'", "")
                    UPDATE_sql &= ",J0047 =  " & Refer2("JISY08KF732", "J2506", "NENDO = '" & dr.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD") & " And " & "KBN" & " = '" & J70_KBN & "'", "")
                    UPDATE_sql &= ",J0048 =  " & J70_J2508
                    UPDATE_sql &= ",J0049 =  " & J70_J2509
                    UPDATE_sql &= ",J0053 =  " & J70_J0051 - J70_J0052 - J70_J0055 - J70_J0056
                    UPDATE_sql &= ",J0058 =  " & J70_J0058
                    UPDATE_sql &= ",J0059 =  " & J70_J0059
                    UPDATE_sql &= ",J0061 =  " & J70_J0061
                    UPDATE_sql &= ",J0062 =  " & J70_J0062
                    ' J0063, and J0123 further down, are reset to 0 on every run regardless of
                    ' their prior contents.
                    UPDATE_sql &= ",J0063 =  " & 0
                    UPDATE_sql &= ",J0073 =  " & J70_J0071 - J70_J0072 - J70_J0075 - J70_J0076
                    UPDATE_sql &= ",J0078 =  " & J70_J0078
                    UPDATE_sql &= ",J0079 =  " & J70_J0079
                    ' Same direct copy pattern for the 07x section, from J3501–J3505; J0087 is not
                    ' set here.
                    UPDATE_sql &= ",J0081 =  " & Refer2("JISY08KF732", "J3501", "NENDO = '" & dr.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD") & " And " & "KBN" & " = '" & J70_KBN & "'", "")
                    UPDATE_sql &= ",J0082 =  " & Refer2("JISY08KF732", "J3502", "NENDO = '" & dr.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD") & " And " & "KBN" & " = '" & J70_KBN & "'", "")
                    UPDATE_sql &= ",J0083 =  " & Refer2("JISY08KF732", "J3503", "NENDO = '" & dr.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD") & " And " & "KBN" & " = '" & J70_KBN & "'", "")
                    UPDATE_sql &= ",J0085 =  " & Refer2("JISY08KF732", "J3504", "NENDO = '" & dr.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD") & " And " & "KBN" & " = '" & J70_KBN & "'", "")
                    UPDATE_sql &= ",J0086 =  " & Refer2("JISY08KF732", "J3505", "NENDO = '" & dr.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD") & " And " & "KBN" & " = '" & J70_KBN & "'", "")
                    UPDATE_sql &= ",J0088 =  " & J70_J3508
                    UPDATE_sql &= ",J0089 =  " & J70_J3509
                    UPDATE_sql &= ",J0093 =  " & J70_J0091 - J70_J0092 - J70_J0095 - J70_J0096
                    UPDATE_sql &= ",J0098 =  " & J70_J0098
                    UPDATE_sql &= ",J0099 =  " & J70_J0099
                    ' Same direct copy pattern for the 09x section, from J4501–J4505.
                    UPDATE_sql &= ",J0101 =  " & Refer2("JISY08KF732", "J4501", "NENDO = '" & dr.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD") & " And " & "KBN" & " = '" & J70_KBN & "'", "")
                    UPDATE_sql &= ",J0102 =  " & Refer2("JISY08KF732", "J4502", "NENDO = '" & dr.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD") & " And " & "KBN" & " = '" & J70_KBN & "'", "")
                    UPDATE_sql &= ",J0103 =  " & Refer2("JISY08KF732", "J4503", "NENDO = '" & dr.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD") & " And " & "KBN" & " = '" & J70_KBN & "'", "")
                    UPDATE_sql &= ",J0105 =  " & Refer2("JISY08KF732", "J4504", "NENDO = '" & dr.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD") & " And " & "KBN" & " = '" & J70_KBN & "'", "")
                    UPDATE_sql &= ",J0106 =  " & Refer2("JISY08KF732", "J4505", "NENDO = '" & dr.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD") & " And " & "KBN" & " = '" & J70_KBN & "'", "")
                    UPDATE_sql &= ",J0108 =  " & J70_J4508
                    UPDATE_sql &= ",J0109 =  " & J70_J4509
                    ' From this section onward the stored column is one slot past the variable's
                    ' name. Column J0113 gets the four-term difference, J0118 gets J70_J0113 and
                    ' J0119 gets J70_J0119.
                    UPDATE_sql &= ",J0113 =  " & J70_J0111 - J70_J0112 - J70_J0115 - J70_J0116
                    UPDATE_sql &= ",J0118 =  " & J70_J0113
                    UPDATE_sql &= ",J0119 =  " & J70_J0119
                    UPDATE_sql &= ",J0121 =  " & J70_J0121
                    UPDATE_sql &= ",J0122 =  " & J70_J0122
                    UPDATE_sql &= ",J0123 =  " & 0
                    UPDATE_sql &= ",J0133 =  " & J70_J0131 - J70_J0132 - J70_J0135 - J70_J0136
                    ' Same shift: J0138 holds the A value (J70_J0133) and J0139 holds the rounded
                    ' amount computed as J70_J0138.
                    UPDATE_sql &= ",J0138 =  " & J70_J0133
                    UPDATE_sql &= ",J0139 =  " & J70_J0138
                    UPDATE_sql &= ",J0143 =  " & J70_J0141 - J70_J0142 - J70_J0145 - J70_J0146
                    ' J0148/J0149 receive the A and B values J70_J0143 and J70_J0148 of the 14x
                    ' section.
                    UPDATE_sql &= ",J0148 =  " & J70_J0143
                    UPDATE_sql &= ",J0149 =  " & J70_J0148
                    UPDATE_sql &= ",J0151 =  " & J70_J0151
                    UPDATE_sql &= ",J0152 =  " & J70_J0152
                    UPDATE_sql &= ",J0163 =  " & J70_J0161 - J70_J0162 - J70_J0165 - J70_J0166
                    ' J0168/J0169 receive the A value and the single-rounded amount of the 16x
                    ' section.
                    UPDATE_sql &= ",J0168 =  " & J70_J0163
                    UPDATE_sql &= ",J0169 =  " & J70_J0168
                    UPDATE_sql &= ",J0173 =  " & J70_J0171 - J70_J0172 - J70_J0175 - J70_J0176
                    ' J0178/J0179 receive the A and B values of the 17x section.
                    UPDATE_sql &= ",J0178 =  " & J70_J0173
                    UPDATE_sql &= ",J0179 =  " & J70_J0178
                    UPDATE_sql &= ",J0181 =  " & J70_J0181
                    UPDATE_sql &= ",J0182 =  " & J70_J0182
                    UPDATE_sql &= ",J0191 =  " & J70_J0191
                    UPDATE_sql &= ",J0192 =  " & J70_J0192
                    ' The ratio J0192 / J0191 is rounded to 8 places in ROUND_OFF mode. When J0191
                    ' is 0 it becomes 0 instead, because Decimal division by zero would throw. For
                    ' example, 250 / 1000 stores 0.25.
                    UPDATE_sql &= ",J0193 =  " & If(J70_J0191 = 0, 0, _common.Round(J70_J0192 / J70_J0191, 8, enmRoundType.ROUND_OFF))

                    ' PKSEQ is appended unquoted, so the statement touches only the row currently
                    ' under the reader.
                    UPDATE_sql += " where PKSEQ = " & dr.Item("tb1_PKSEQ") & ";"
                    ' This method opens no transaction itself, so each row is written as soon as
                    ' it is computed. Any all-or-nothing behaviour across rows would have to come
                    ' from the caller.
                    _database.ExecuteSql(UPDATE_sql)
                Loop
            End If
            ' Reached only after every matching row has been updated, or immediately when none
            ' matched.
            J070325更 = True
        Catch ex As Exception
            ' The method name is prefixed to the message and the original exception is kept as
            ' InnerException, so failures from the SELECT, Refer2, conversions or an UPDATE all
            ' surface here.
            Throw New Exception("J070325更 " & ex.Message, ex)
        Finally
            ' dr is still Nothing if ExecuteSql2 itself threw, which is why it is checked before
            ' Dispose.
            If dr IsNot Nothing Then dr.Dispose()
        End Try
    End Function
End Class
