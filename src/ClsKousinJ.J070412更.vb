' Recomputes derived figures on JISY08K7 rows with KBN '7412' for the current FiscalYear and
' PrefectureNumber, selecting rows either by InsurerNumber or by the SEL flag in 保険者マスタ, as gikbn1
' decides. J070412更 opens one reader over the matching rows. For each row it combines the row's
' own columns with values fetched through Refer2 from JISY08KF742 (same NENDO, TCD, HCD and KBN)
' and with a rate from 基礎率 where 区分コード is 13. It derives per-section differences, rounded 80
' percent amounts, section subtotals, grand totals J0191/J0192 and their ratio J0193, then writes
' them back with one UPDATE per row keyed on PKSEQ. Any failure is rethrown with the method name
' as a prefix, and the reader is disposed on every path.
Partial Public Class ClsKousinJ

    Public Function J070412更(ByVal gikbn1 As Integer) As Boolean
        ' Starts as Nothing so the Finally block can tell whether ExecuteSql2 ever returned a
        ' reader before disposing it.
        Dim dataGyou As Odbc.OdbcDataReader = Nothing

        ' Callers see True after a normal run; errors surface as exceptions from the Catch block,
        ' so this False is never returned by itself.
        J070412更 = False

        Dim sSQL As String
        ' Every selected column is aliased with a tb1_ prefix, and the loop reads values back by
        ' those alias names, so renaming an alias means changing the matching dataGyou("...")
        ' lookup as well.
        sSQL = "select "
        sSQL &= " tb1.PKSEQ as tb1_PKSEQ"
        sSQL &= ",tb1.NENDO as tb1_NENDO"
        sSQL &= ",tb1.TUKI as tb1_TUKI"
        sSQL &= ",tb1.TCD as tb1_TCD"
        sSQL &= ",tb1.HCD as tb1_HCD"
        sSQL &= ",tb1.DIV as tb1_DIV"
        sSQL &= ",tb1.KBN as tb1_KBN"
        sSQL &= ",tb1.CHKKEY as tb1_CHKKEY"
        sSQL &= ",tb1.J0001 as tb1_J0001"
        sSQL &= ",tb1.J0011 as tb1_J0011"
        sSQL &= ",tb1.J0012 as tb1_J0012"
        sSQL &= ",tb1.J0013 as tb1_J0013"
        sSQL &= ",tb1.J0015 as tb1_J0015"
        sSQL &= ",tb1.J0016 as tb1_J0016"
        sSQL &= ",tb1.J0017 as tb1_J0017"
        sSQL &= ",tb1.J0018 as tb1_J0018"
        sSQL &= ",tb1.J0019 as tb1_J0019"
        sSQL &= ",tb1.J0021 as tb1_J0021"
        sSQL &= ",tb1.J0022 as tb1_J0022"
        sSQL &= ",tb1.J0023 as tb1_J0023"
        sSQL &= ",tb1.J0025 as tb1_J0025"
        sSQL &= ",tb1.J0026 as tb1_J0026"
        sSQL &= ",tb1.J0027 as tb1_J0027"
        sSQL &= ",tb1.J0028 as tb1_J0028"
        sSQL &= ",tb1.J0029 as tb1_J0029"
        sSQL &= ",tb1.J0031 as tb1_J0031"
        sSQL &= ",tb1.J0032 as tb1_J0032"
        sSQL &= ",tb1.J0033 as tb1_J0033"
        sSQL &= ",tb1.J0035 as tb1_J0035"
        sSQL &= ",tb1.J0036 as tb1_J0036"
        sSQL &= ",tb1.J0037 as tb1_J0037"
        sSQL &= ",tb1.J0038 as tb1_J0038"
        sSQL &= ",tb1.J0039 as tb1_J0039"
        sSQL &= ",tb1.J0041 as tb1_J0041"
        sSQL &= ",tb1.J0042 as tb1_J0042"
        sSQL &= ",tb1.J0043 as tb1_J0043"
        sSQL &= ",tb1.J0045 as tb1_J0045"
        sSQL &= ",tb1.J0046 as tb1_J0046"
        sSQL &= ",tb1.J0047 as tb1_J0047"
        sSQL &= ",tb1.J0048 as tb1_J0048"
        sSQL &= ",tb1.J0049 as tb1_J0049"
        sSQL &= ",tb1.J0051 as tb1_J0051"
        sSQL &= ",tb1.J0052 as tb1_J0052"
        sSQL &= ",tb1.J0053 as tb1_J0053"
        sSQL &= ",tb1.J0055 as tb1_J0055"
        sSQL &= ",tb1.J0056 as tb1_J0056"
        sSQL &= ",tb1.J0057 as tb1_J0057"
        sSQL &= ",tb1.J0058 as tb1_J0058"
        sSQL &= ",tb1.J0059 as tb1_J0059"
        sSQL &= ",tb1.J0061 as tb1_J0061"
        sSQL &= ",tb1.J0062 as tb1_J0062"
        sSQL &= ",tb1.J0063 as tb1_J0063"
        sSQL &= ",tb1.J0071 as tb1_J0071"
        sSQL &= ",tb1.J0072 as tb1_J0072"
        sSQL &= ",tb1.J0073 as tb1_J0073"
        sSQL &= ",tb1.J0075 as tb1_J0075"
        sSQL &= ",tb1.J0076 as tb1_J0076"
        sSQL &= ",tb1.J0078 as tb1_J0078"
        sSQL &= ",tb1.J0079 as tb1_J0079"
        sSQL &= ",tb1.J0081 as tb1_J0081"
        sSQL &= ",tb1.J0082 as tb1_J0082"
        sSQL &= ",tb1.J0083 as tb1_J0083"
        sSQL &= ",tb1.J0085 as tb1_J0085"
        sSQL &= ",tb1.J0086 as tb1_J0086"
        sSQL &= ",tb1.J0088 as tb1_J0088"
        sSQL &= ",tb1.J0089 as tb1_J0089"
        sSQL &= ",tb1.J0091 as tb1_J0091"
        sSQL &= ",tb1.J0092 as tb1_J0092"
        sSQL &= ",tb1.J0093 as tb1_J0093"
        sSQL &= ",tb1.J0095 as tb1_J0095"
        sSQL &= ",tb1.J0096 as tb1_J0096"
        sSQL &= ",tb1.J0098 as tb1_J0098"
        sSQL &= ",tb1.J0099 as tb1_J0099"
        sSQL &= ",tb1.J0101 as tb1_J0101"
        sSQL &= ",tb1.J0102 as tb1_J0102"
        sSQL &= ",tb1.J0103 as tb1_J0103"
        sSQL &= ",tb1.J0105 as tb1_J0105"
        sSQL &= ",tb1.J0106 as tb1_J0106"
        sSQL &= ",tb1.J0108 as tb1_J0108"
        sSQL &= ",tb1.J0109 as tb1_J0109"
        sSQL &= ",tb1.J0111 as tb1_J0111"
        sSQL &= ",tb1.J0112 as tb1_J0112"
        sSQL &= ",tb1.J0113 as tb1_J0113"
        sSQL &= ",tb1.J0115 as tb1_J0115"
        sSQL &= ",tb1.J0116 as tb1_J0116"
        sSQL &= ",tb1.J0118 as tb1_J0118"
        sSQL &= ",tb1.J0119 as tb1_J0119"
        sSQL &= ",tb1.J0121 as tb1_J0121"
        sSQL &= ",tb1.J0122 as tb1_J0122"
        sSQL &= ",tb1.J0123 as tb1_J0123"
        sSQL &= ",tb1.J0131 as tb1_J0131"
        sSQL &= ",tb1.J0132 as tb1_J0132"
        sSQL &= ",tb1.J0133 as tb1_J0133"
        sSQL &= ",tb1.J0135 as tb1_J0135"
        sSQL &= ",tb1.J0136 as tb1_J0136"
        sSQL &= ",tb1.J0137 as tb1_J0137"
        sSQL &= ",tb1.J0138 as tb1_J0138"
        sSQL &= ",tb1.J0139 as tb1_J0139"
        sSQL &= ",tb1.J0141 as tb1_J0141"
        sSQL &= ",tb1.J0142 as tb1_J0142"
        sSQL &= ",tb1.J0143 as tb1_J0143"
        sSQL &= ",tb1.J0145 as tb1_J0145"
        sSQL &= ",tb1.J0146 as tb1_J0146"
        sSQL &= ",tb1.J0147 as tb1_J0147"
        sSQL &= ",tb1.J0148 as tb1_J0148"
        sSQL &= ",tb1.J0149 as tb1_J0149"
        sSQL &= ",tb1.J0151 as tb1_J0151"
        sSQL &= ",tb1.J0152 as tb1_J0152"
        sSQL &= ",tb1.J0161 as tb1_J0161"
        sSQL &= ",tb1.J0162 as tb1_J0162"
        sSQL &= ",tb1.J0163 as tb1_J0163"
        sSQL &= ",tb1.J0165 as tb1_J0165"
        sSQL &= ",tb1.J0166 as tb1_J0166"
        sSQL &= ",tb1.J0167 as tb1_J0167"
        sSQL &= ",tb1.J0168 as tb1_J0168"
        sSQL &= ",tb1.J0169 as tb1_J0169"
        sSQL &= ",tb1.J0171 as tb1_J0171"
        sSQL &= ",tb1.J0172 as tb1_J0172"
        sSQL &= ",tb1.J0173 as tb1_J0173"
        sSQL &= ",tb1.J0175 as tb1_J0175"
        sSQL &= ",tb1.J0176 as tb1_J0176"
        sSQL &= ",tb1.J0177 as tb1_J0177"
        sSQL &= ",tb1.J0178 as tb1_J0178"
        sSQL &= ",tb1.J0179 as tb1_J0179"
        sSQL &= ",tb1.J0181 as tb1_J0181"
        sSQL &= ",tb1.J0182 as tb1_J0182"
        sSQL &= ",tb1.J0191 as tb1_J0191"
        sSQL &= ",tb1.J0192 as tb1_J0192"
        sSQL &= ",tb1.J0193 as tb1_J0193"
        sSQL &= " from JISY08K7 as tb1"  '事業所ファイル 
        ' The row filter. With gikbn1 = 0 only rows whose HCD equals InsurerNumber qualify. With
        ' gikbn1 = 1 the row qualifies when 保険者マスタ has SEL = 1 for the same TCD and HCD; the
        ' scalar subquery must find at most one master row. Any other gikbn1 value matches
        ' nothing, so the method returns True without updating. HCD 300 to 887 and KBN '7412'
        ' apply in every case.
        sSQL &= "  where tb1.NENDO =  '" & FiscalYear & "' " _
                   & " and  tb1.TCD =  " & PrefectureNumber.ToString() & " " _
                   & " and  ((tb1.HCD =  " & InsurerNumber.ToString() & "  and   " & gikbn1.ToString() & " = 0) or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD) " _
                   & " = 1 " _
                   & " and   " & gikbn1.ToString() & "= 1)) " _
                   & " and  tb1.HCD between 300 and 887 " _
                   & " and  tb1.KBN = '7412' "

        Try
            ' ExecuteSql2 supplies the forward-only reader that drives the loop; the updates below
            ' are sent through ExecuteSql while this reader is still open.
            dataGyou = _database.ExecuteSql2(sSQL)
            ' With no matching rows the loop is skipped and the method still reports True.
            If dataGyou.HasRows = True Then
                While dataGyou.Read()
                    ' The reader's object values are implicitly converted to the declared types; a
                    ' DBNull in any of these columns makes the conversion throw, which the Catch
                    ' block wraps.
                    Dim tb1_NENDO As Date = dataGyou("tb1_NENDO")
                    Dim tb1_KBN As String = dataGyou("tb1_KBN")
                    Dim tb1_J0011 As Decimal = dataGyou("tb1_J0011")
                    Dim tb1_J0012 As Decimal = dataGyou("tb1_J0012")
                    Dim tb1_J0015 As Decimal = dataGyou("tb1_J0015")
                    Dim tb1_J0016 As Decimal = dataGyou("tb1_J0016")
                    Dim tb1_J0017 As Decimal = dataGyou("tb1_J0017")
                    ' J1508/J1509 and the later J2508..J4509 come from the JISY08KF742 row with
                    ' the same NENDO, TCD, HCD and KBN as the current row. They feed the section
                    ' totals and are also stored as J0028/J0029, J0048/J0049, J0088/J0089 and
                    ' J0108/J0109.
                    Dim tb1_J1508 As Decimal = Refer2("JISY08KF742", "J1508", "NENDO = '" & dataGyou("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataGyou("tb1_TCD") & " And " & "HCD" & " = " & dataGyou("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    Dim tb1_J1509 As Decimal = Refer2("JISY08KF742", "J1509", "NENDO = '" & dataGyou("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataGyou("tb1_TCD") & " And " & "HCD" & " = " & dataGyou("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    Dim tb1_J0031 As Decimal = dataGyou("tb1_J0031")
                    Dim tb1_J0032 As Decimal = dataGyou("tb1_J0032")
                    Dim tb1_J0035 As Decimal = dataGyou("tb1_J0035")
                    Dim tb1_J0036 As Decimal = dataGyou("tb1_J0036")
                    Dim tb1_J0037 As Decimal = dataGyou("tb1_J0037")
                    Dim tb1_J2508 As Decimal = Refer2("JISY08KF742", "J2508", "NENDO = '" & dataGyou("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataGyou("tb1_TCD") & " And " & "HCD" & " = " & dataGyou("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    Dim tb1_J2509 As Decimal = Refer2("JISY08KF742", "J2509", "NENDO = '" & dataGyou("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataGyou("tb1_TCD") & " And " & "HCD" & " = " & dataGyou("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    Dim tb1_J0051 As Decimal = dataGyou("tb1_J0051")
                    Dim tb1_J0052 As Decimal = dataGyou("tb1_J0052")
                    Dim tb1_J0055 As Decimal = dataGyou("tb1_J0055")
                    Dim tb1_J0056 As Decimal = dataGyou("tb1_J0056")
                    Dim tb1_J0057 As Decimal = dataGyou("tb1_J0057")
                    Dim tb1_J0071 As Decimal = dataGyou("tb1_J0071")
                    Dim tb1_J0072 As Decimal = dataGyou("tb1_J0072")
                    Dim tb1_J0075 As Decimal = dataGyou("tb1_J0075")
                    Dim tb1_J0076 As Decimal = dataGyou("tb1_J0076")
                    Dim tb1_J3508 As Decimal = Refer2("JISY08KF742", "J3508", "NENDO = '" & dataGyou("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataGyou("tb1_TCD") & " And " & "HCD" & " = " & dataGyou("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    Dim tb1_J3509 As Decimal = Refer2("JISY08KF742", "J3509", "NENDO = '" & dataGyou("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataGyou("tb1_TCD") & " And " & "HCD" & " = " & dataGyou("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    Dim tb1_J0091 As Decimal = dataGyou("tb1_J0091")
                    Dim tb1_J0092 As Decimal = dataGyou("tb1_J0092")
                    Dim tb1_J0095 As Decimal = dataGyou("tb1_J0095")
                    Dim tb1_J0096 As Decimal = dataGyou("tb1_J0096")
                    Dim tb1_J4508 As Decimal = Refer2("JISY08KF742", "J4508", "NENDO = '" & dataGyou("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataGyou("tb1_TCD") & " And " & "HCD" & " = " & dataGyou("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    Dim tb1_J4509 As Decimal = Refer2("JISY08KF742", "J4509", "NENDO = '" & dataGyou("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataGyou("tb1_TCD") & " And " & "HCD" & " = " & dataGyou("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    Dim tb1_J0111 As Decimal = dataGyou("tb1_J0111")
                    Dim tb1_J0112 As Decimal = dataGyou("tb1_J0112")
                    Dim tb1_J0115 As Decimal = dataGyou("tb1_J0115")
                    Dim tb1_J0116 As Decimal = dataGyou("tb1_J0116")
                    Dim tb1_J0131 As Decimal = dataGyou("tb1_J0131")
                    Dim tb1_J0132 As Decimal = dataGyou("tb1_J0132")
                    Dim tb1_J0135 As Decimal = dataGyou("tb1_J0135")
                    Dim tb1_J0136 As Decimal = dataGyou("tb1_J0136")
                    Dim tb1_J0141 As Decimal = dataGyou("tb1_J0141")
                    Dim tb1_J0142 As Decimal = dataGyou("tb1_J0142")
                    Dim tb1_J0145 As Decimal = dataGyou("tb1_J0145")
                    Dim tb1_J0146 As Decimal = dataGyou("tb1_J0146")
                    Dim tb1_J0147 As Decimal = dataGyou("tb1_J0147")
                    Dim tb1_J0161 As Decimal = dataGyou("tb1_J0161")
                    Dim tb1_J0162 As Decimal = dataGyou("tb1_J0162")
                    Dim tb1_J0165 As Decimal = dataGyou("tb1_J0165")
                    Dim tb1_J0166 As Decimal = dataGyou("tb1_J0166")
                    Dim tb1_J0171 As Decimal = dataGyou("tb1_J0171")
                    Dim tb1_J0172 As Decimal = dataGyou("tb1_J0172")
                    Dim tb1_J0175 As Decimal = dataGyou("tb1_J0175")
                    Dim tb1_J0176 As Decimal = dataGyou("tb1_J0176")
                    Dim tb1_J0177 As Decimal = dataGyou("tb1_J0177")
                    ' The year's rate for 区分コード 13 is rounded to 8 places with ROUND_OFF. It is
                    ' used in J0139 and J0169 and stored in J0001, so each row records the rate it
                    ' was computed with.
                    Dim R_13 As Decimal = DecimalRounder.Round(Refer2("基礎率", "率", "年度 = '" & tb1_NENDO & "' And 区分コード = 13", ""), 8, enmRoundType.ROUND_OFF)
                    ' Each section computes a first column minus a deducted column. wk_J0013 is
                    ' written to J0018, not to J0013; J0013 receives a separate four-term
                    ' difference at the UPDATE.
                    Dim wk_J0013 As Decimal = tb1_J0011 - tb1_J0015
                    ' The first section's paired figure is J0012 plus J0017, with no 80 percent
                    ' step, unlike the second and third sections.
                    Dim wk_J0019 As Decimal = tb1_J0012 + tb1_J0017
                    Dim wk_J0038 As Decimal = tb1_J0031 - tb1_J0035
                    ' Takes 80 percent of the difference, rounded down to a whole number, and adds
                    ' J0037. For example, J0031 = 1003 and J0035 = 0 give wk_J0038 = 1003; 1003 *
                    ' 8 / 10 = 802.4 becomes 802, plus J0037.
                    Dim wk_J0039 As Decimal = DecimalRounder.Round(wk_J0038 * 8 / 10, 0, enmRoundType.ROUND_DOWN) + tb1_J0037
                    Dim wk_J0058 As Decimal = tb1_J0051 - tb1_J0055
                    Dim wk_J0059 As Decimal = DecimalRounder.Round(wk_J0058 * 8 / 10, 0, enmRoundType.ROUND_DOWN) + tb1_J0057
                    ' The first subtotal adds the three section differences and the two looked-up
                    ' amounts J1508 and J2508. wk_J0062 builds the matching paired subtotal from
                    ' J1509 and J2509.
                    Dim wk_J0061 As Decimal = wk_J0013 + tb1_J1508 + wk_J0038 + tb1_J2508 + wk_J0058
                    Dim wk_J0062 As Decimal = wk_J0019 + tb1_J1509 + wk_J0039 + tb1_J2509 + wk_J0059
                    Dim wk_J0078 As Decimal = tb1_J0071 - tb1_J0075
                    ' In the fourth to sixth sections the paired figure is J0072, J0092 or J0112
                    ' as stored, with no percentage or added column.
                    Dim wk_J0079 As Decimal = tb1_J0072
                    Dim wk_J0098 As Decimal = tb1_J0091 - tb1_J0095
                    Dim wk_J0099 As Decimal = tb1_J0092
                    Dim wk_J0118 As Decimal = tb1_J0111 - tb1_J0115
                    Dim wk_J0119 As Decimal = tb1_J0112
                    ' The second subtotal has the same shape as wk_J0061, using the looked-up
                    ' J3508/J4508 and J3509/J4509 values.
                    Dim wk_J0121 As Decimal = wk_J0078 + tb1_J3508 + wk_J0098 + tb1_J4508 + wk_J0118
                    Dim wk_J0122 As Decimal = wk_J0079 + tb1_J3509 + wk_J0099 + tb1_J4509 + wk_J0119
                    Dim wk_J0138 As Decimal = tb1_J0131 - tb1_J0135
                    ' Rounds the 80 percent part and the R_13 part down separately and then adds
                    ' them. For example, wk_J0138 = 1 and R_13 = 0.25 give 0 + 0 = 0.
                    Dim wk_J0139 As Decimal = DecimalRounder.Round(wk_J0138 * 8 / 10, 0, enmRoundType.ROUND_DOWN) + DecimalRounder.Round(wk_J0138 * R_13, 0, enmRoundType.ROUND_DOWN)
                    Dim wk_J0148 As Decimal = tb1_J0141 - tb1_J0145
                    Dim wk_J0149 As Decimal = tb1_J0142 + tb1_J0147
                    ' The third subtotal joins the 0138 and 0148 sections; there are no looked-up
                    ' amounts here.
                    Dim wk_J0151 As Decimal = wk_J0138 + wk_J0148
                    Dim wk_J0152 As Decimal = wk_J0139 + wk_J0149
                    Dim wk_J0168 As Decimal = tb1_J0161 - tb1_J0165
                    ' Multiplies by the combined factor 0.8 + R_13 and rounds once, so the result
                    ' can differ from the J0139 method. For example, wk_J0168 = 1 and R_13 = 0.25
                    ' give 1 * 1.05 = 1.05, which becomes 1 instead of 0.
                    Dim wk_J0169 As Decimal = DecimalRounder.Round(wk_J0168 * (0.8 + R_13), 0, enmRoundType.ROUND_DOWN)
                    Dim wk_J0178 As Decimal = tb1_J0171 - tb1_J0175
                    Dim wk_J0179 As Decimal = tb1_J0172 + tb1_J0177
                    ' The fourth subtotal joins the 0168 and 0178 sections.
                    Dim wk_J0181 As Decimal = wk_J0168 + wk_J0178
                    Dim wk_J0182 As Decimal = wk_J0169 + wk_J0179
                    ' The grand totals add the four subtotals. J0193 is computed from these two
                    ' values.
                    Dim wk_J0191 As Decimal = wk_J0061 + wk_J0121 + wk_J0151 + wk_J0181
                    Dim wk_J0192 As Decimal = wk_J0062 + wk_J0122 + wk_J0152 + wk_J0182

                    ' The UPDATE text is built with &. Because & binds more loosely than -, an
                    ' expression such as tb1_J0011 - tb1_J0012 - ... is evaluated first and its
                    ' result is appended.
                    sSQL = "UPDATE JISY08K7 SET "
                    sSQL &= " J0001 =  " & R_13
                    ' Four-term difference. For example, 500 - 100 - 50 - 20 = 330 is written to
                    ' J0013. The same pattern fills J0033, J0053, J0073, J0093, J0113, J0133,
                    ' J0143, J0163 and J0173.
                    sSQL &= ",J0013 =  " & tb1_J0011 - tb1_J0012 - tb1_J0015 - tb1_J0016
                    sSQL &= ",J0018 =  " & wk_J0013
                    sSQL &= ",J0019 =  " & wk_J0019
                    ' J0021 to J0027 are copied from JISY08KF742 columns J1501 to J1506. Each
                    ' column is a separate Refer2 call with the same key.
                    sSQL &= ",J0021 =  " & Refer2("JISY08KF742", "J1501", "NENDO = '" & dataGyou("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataGyou("tb1_TCD") & " And " & "HCD" & " = " & dataGyou("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    sSQL &= ",J0022 =  " & Refer2("JISY08KF742", "J1502", "NENDO = '" & dataGyou("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataGyou("tb1_TCD") & " And " & "HCD" & " = " & dataGyou("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    sSQL &= ",J0023 =  " & Refer2("JISY08KF742", "J1503", "NENDO = '" & dataGyou("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataGyou("tb1_TCD") & " And " & "HCD" & " = " & dataGyou("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    sSQL &= ",J0025 =  " & Refer2("JISY08KF742", "J1504", "NENDO = '" & dataGyou("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataGyou("tb1_TCD") & " And " & "HCD" & " = " & dataGyou("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    sSQL &= ",J0026 =  " & Refer2("JISY08KF742", "J1505", "NENDO = '" & dataGyou("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataGyou("tb1_TCD") & " And " & "HCD" & " = " & dataGyou("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    sSQL &= ",J0027 =  " & Refer2("JISY08KF742", "J1506", "NENDO = '" & dataGyou("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataGyou("tb1_TCD") & " And " & "HCD" & " = " & dataGyou("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    ' These reuse the J1508/J1509 values fetched before the calculations, so the
                    ' stored values match the ones used in wk_J0061 and wk_J0062.
                    sSQL &= ",J0028 =  " & tb1_J1508
                    sSQL &= ",J0029 =  " & tb1_J1509
                    sSQL &= ",J0033 =  " & tb1_J0031 - tb1_J0032 - tb1_J0035 - tb1_J0036
                    sSQL &= ",J0038 =  " & wk_J0038
                    sSQL &= ",J0039 =  " & wk_J0039
                    sSQL &= ",J0041 =  " & Refer2("JISY08KF742", "J2501", "NENDO = '" & dataGyou("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataGyou("tb1_TCD") & " And " & "HCD" & " = " & dataGyou("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    sSQL &= ",J0042 =  " & Refer2("JISY08KF742", "J2502", "NENDO = '" & dataGyou("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataGyou("tb1_TCD") & " And " & "HCD" & " = " & dataGyou("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    sSQL &= ",J0043 =  " & Refer2("JISY08KF742", "J2503", "NENDO = '" & dataGyou("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataGyou("tb1_TCD") & " And " & "HCD" & " = " & dataGyou("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    sSQL &= ",J0045 =  " & Refer2("JISY08KF742", "J2504", "NENDO = '" & dataGyou("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataGyou("tb1_TCD") & " And " & "HCD" & " = " & dataGyou("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    sSQL &= ",J0046 =  " & Refer2("JISY08KF742", "J2505", "NENDO = '" & dataGyou("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataGyou("tb1_TCD") & " And " & "HCD" & " = " & dataGyou("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    sSQL &= ",J0047 =  " & Refer2("JISY08KF742", "J2506", "NENDO = '" & dataGyou("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataGyou("tb1_TCD") & " And " & "HCD" & " = " & dataGyou("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    sSQL &= ",J0048 =  " & tb1_J2508
                    sSQL &= ",J0049 =  " & tb1_J2509
                    sSQL &= ",J0053 =  " & tb1_J0051 - tb1_J0052 - tb1_J0055 - tb1_J0056
                    sSQL &= ",J0058 =  " & wk_J0058
                    sSQL &= ",J0059 =  " & wk_J0059
                    sSQL &= ",J0061 =  " & wk_J0061
                    sSQL &= ",J0062 =  " & wk_J0062
                    ' J0063 is reset to 0 on every processed row; J0123 is reset the same way.
                    sSQL &= ",J0063 =  " & 0
                    sSQL &= ",J0073 =  " & tb1_J0071 - tb1_J0072 - tb1_J0075 - tb1_J0076
                    sSQL &= ",J0078 =  " & wk_J0078
                    sSQL &= ",J0079 =  " & wk_J0079
                    ' Sections three and four copy only five looked-up values each (…01 to …05),
                    ' unlike the six in sections one and two.
                    sSQL &= ",J0081 =  " & Refer2("JISY08KF742", "J3501", "NENDO = '" & dataGyou("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataGyou("tb1_TCD") & " And " & "HCD" & " = " & dataGyou("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    sSQL &= ",J0082 =  " & Refer2("JISY08KF742", "J3502", "NENDO = '" & dataGyou("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataGyou("tb1_TCD") & " And " & "HCD" & " = " & dataGyou("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    sSQL &= ",J0083 =  " & Refer2("JISY08KF742", "J3503", "NENDO = '" & dataGyou("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataGyou("tb1_TCD") & " And " & "HCD" & " = " & dataGyou("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    sSQL &= ",J0085 =  " & Refer2("JISY08KF742", "J3504", "NENDO = '" & dataGyou("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataGyou("tb1_TCD") & " And " & "HCD" & " = " & dataGyou("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    sSQL &= ",J0086 =  " & Refer2("JISY08KF742", "J3505", "NENDO = '" & dataGyou("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataGyou("tb1_TCD") & " And " & "HCD" & " = " & dataGyou("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    sSQL &= ",J0088 =  " & tb1_J3508
                    sSQL &= ",J0089 =  " & tb1_J3509
                    sSQL &= ",J0093 =  " & tb1_J0091 - tb1_J0092 - tb1_J0095 - tb1_J0096
                    sSQL &= ",J0098 =  " & wk_J0098
                    sSQL &= ",J0099 =  " & wk_J0099
                    sSQL &= ",J0101 =  " & Refer2("JISY08KF742", "J4501", "NENDO = '" & dataGyou("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataGyou("tb1_TCD") & " And " & "HCD" & " = " & dataGyou("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    sSQL &= ",J0102 =  " & Refer2("JISY08KF742", "J4502", "NENDO = '" & dataGyou("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataGyou("tb1_TCD") & " And " & "HCD" & " = " & dataGyou("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    sSQL &= ",J0103 =  " & Refer2("JISY08KF742", "J4503", "NENDO = '" & dataGyou("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataGyou("tb1_TCD") & " And " & "HCD" & " = " & dataGyou("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    sSQL &= ",J0105 =  " & Refer2("JISY08KF742", "J4504", "NENDO = '" & dataGyou("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataGyou("tb1_TCD") & " And " & "HCD" & " = " & dataGyou("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    sSQL &= ",J0106 =  " & Refer2("JISY08KF742", "J4505", "NENDO = '" & dataGyou("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataGyou("tb1_TCD") & " And " & "HCD" & " = " & dataGyou("tb1_HCD") & " And " & "KBN" & " = '" & tb1_KBN & "'", "")
                    sSQL &= ",J0108 =  " & tb1_J4508
                    sSQL &= ",J0109 =  " & tb1_J4509
                    sSQL &= ",J0113 =  " & tb1_J0111 - tb1_J0112 - tb1_J0115 - tb1_J0116
                    sSQL &= ",J0118 =  " & wk_J0118
                    sSQL &= ",J0119 =  " & wk_J0119
                    sSQL &= ",J0121 =  " & wk_J0121
                    sSQL &= ",J0122 =  " & wk_J0122
                    sSQL &= ",J0123 =  " & 0
                    sSQL &= ",J0133 =  " & tb1_J0131 - tb1_J0132 - tb1_J0135 - tb1_J0136
                    sSQL &= ",J0138 =  " & wk_J0138
                    sSQL &= ",J0139 =  " & wk_J0139
                    sSQL &= ",J0143 =  " & tb1_J0141 - tb1_J0142 - tb1_J0145 - tb1_J0146
                    sSQL &= ",J0148 =  " & wk_J0148
                    sSQL &= ",J0149 =  " & wk_J0149
                    sSQL &= ",J0151 =  " & wk_J0151
                    sSQL &= ",J0152 =  " & wk_J0152
                    sSQL &= ",J0163 =  " & tb1_J0161 - tb1_J0162 - tb1_J0165 - tb1_J0166
                    sSQL &= ",J0168 =  " & wk_J0168
                    sSQL &= ",J0169 =  " & wk_J0169
                    sSQL &= ",J0173 =  " & tb1_J0171 - tb1_J0172 - tb1_J0175 - tb1_J0176
                    sSQL &= ",J0178 =  " & wk_J0178
                    sSQL &= ",J0179 =  " & wk_J0179
                    sSQL &= ",J0181 =  " & wk_J0181
                    sSQL &= ",J0182 =  " & wk_J0182
                    ' Grand totals are stored alongside their ratio below.
                    sSQL &= ",J0191 =  " & wk_J0191
                    sSQL &= ",J0192 =  " & wk_J0192
                    ' The ratio of the paired grand total to the base grand total is rounded to 8
                    ' places, and 0 is stored when the base is 0 to avoid dividing by zero. For
                    ' example, 850 / 1000 stores 0.85.
                    sSQL &= ",J0193 =  " & If(wk_J0191 = 0, 0, DecimalRounder.Round(wk_J0192 / wk_J0191, 8, enmRoundType.ROUND_OFF))
                    ' The key comes from the row just read, so each UPDATE touches only that row;
                    ' the other filter columns are not repeated here.
                    sSQL += " where PKSEQ = " & dataGyou("tb1_PKSEQ") & ";"
                    ' Runs once per row inside the loop, so the rows already updated stay changed
                    ' if a later row fails.
                    _database.ExecuteSql(sSQL)
                End While
            End If

            ' Reached only after every selected row has been read and updated.
            J070412更 = True
        Catch ex As Exception
            ' Prefixes the method name to the message and keeps the original exception as
            ' InnerException.
            Throw New Exception("J070412更 " & ex.Message, ex)
        Finally
            ' Runs on success and on failure, closing the reader even when an UPDATE throws
            ' partway through the loop.
            If dataGyou IsNot Nothing Then dataGyou.Dispose()
        End Try
    End Function

End Class
