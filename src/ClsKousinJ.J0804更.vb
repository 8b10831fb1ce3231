' Recomputes derived figures in JISY0914 for one fiscal year and prefecture, either for the single
' insurer InsurerNumber or for every insurer whose 保険者マスタ row has SEL = 1. J0804更 reads the
' matching rows with a reader. For each row it fetches extra amounts from JISY09F42 and a rate
' from 基礎率 through Refer2, then computes differences, group subtotals, a grand total and a ratio.
' It writes them back with one UPDATE per row, keyed by PKSEQ. The class members FiscalYear,
' PrefectureNumber, InsurerNumber, _database and Refer2 supply the inputs. Each UPDATE is sent
' through _database while the reader from ExecuteSql2 is still being read.
Partial Public Class ClsKousinJ

    '--------------------------------------------------------------------
    ' SQL ｾｯﾄ(update) ---｡
    '                                       
    '  機能      :SQL ｾｯﾄ(update)
    '  返り値    :TRUE=処理終了ｺｰﾄﾞ,FALSE=処理失敗
    '  機能説明  :
    '  備考      :
    '--------------------------------------------------------------------
    Public Function J0804更(ByVal gikbn1 As Integer) As Boolean
        ' Declared outside the Try so the Finally block can reach it. It stays Nothing if
        ' ExecuteSql2 throws before returning a reader.
        Dim R_Reader As Odbc.OdbcDataReader = Nothing
        ' Set before any work starts. The Catch rethrows instead of returning, so a caller gets
        ' either True or an exception and never a False result from this method.
        J0804更 = False
        Dim sqlstr As String
        ' Each column is aliased with a tb1_ prefix, and the loop reads values by those alias
        ' names, so a column renamed here needs the matching R_Reader key renamed too. Several
        ' selected columns, such as TUKI, DIV, CHKKEY, J0001, J0013 and J0023, are never read
        ' below. Only the columns named in the loop feed the calculation.
        sqlstr = "select "
        sqlstr += " tb1.PKSEQ as tb1_PKSEQ"
        sqlstr += ",tb1.NENDO as tb1_NENDO"
        sqlstr += ",tb1.TUKI as tb1_TUKI"
        sqlstr += ",tb1.TCD as tb1_TCD"
        sqlstr += ",tb1.HCD as tb1_HCD"
        sqlstr += ",tb1.DIV as tb1_DIV"
        sqlstr += ",tb1.CHKKEY as tb1_CHKKEY"
        sqlstr += ",tb1.J0001 as tb1_J0001"
        sqlstr += ",tb1.J0011 as tb1_J0011"
        sqlstr += ",tb1.J0012 as tb1_J0012"
        sqlstr += ",tb1.J0013 as tb1_J0013"
        sqlstr += ",tb1.J0015 as tb1_J0015"
        sqlstr += ",tb1.J0016 as tb1_J0016"
        sqlstr += ",tb1.J0017 as tb1_J0017"
        sqlstr += ",tb1.J0018 as tb1_J0018"
        sqlstr += ",tb1.J0019 as tb1_J0019"
        sqlstr += ",tb1.J0021 as tb1_J0021"
        sqlstr += ",tb1.J0022 as tb1_J0022"
        sqlstr += ",tb1.J0023 as tb1_J0023"
        sqlstr += ",tb1.J0025 as tb1_J0025"
        sqlstr += ",tb1.J0026 as tb1_J0026"
        sqlstr += ",tb1.J0027 as tb1_J0027"
        sqlstr += ",tb1.J0028 as tb1_J0028"
        sqlstr += ",tb1.J0029 as tb1_J0029"
        sqlstr += ",tb1.J0031 as tb1_J0031"
        sqlstr += ",tb1.J0032 as tb1_J0032"
        sqlstr += ",tb1.J0033 as tb1_J0033"
        sqlstr += ",tb1.J0035 as tb1_J0035"
        sqlstr += ",tb1.J0036 as tb1_J0036"
        sqlstr += ",tb1.J0037 as tb1_J0037"
        sqlstr += ",tb1.J0038 as tb1_J0038"
        sqlstr += ",tb1.J0039 as tb1_J0039"
        sqlstr += ",tb1.J0041 as tb1_J0041"
        sqlstr += ",tb1.J0042 as tb1_J0042"
        sqlstr += ",tb1.J0043 as tb1_J0043"
        sqlstr += ",tb1.J0045 as tb1_J0045"
        sqlstr += ",tb1.J0046 as tb1_J0046"
        sqlstr += ",tb1.J0047 as tb1_J0047"
        sqlstr += ",tb1.J0048 as tb1_J0048"
        sqlstr += ",tb1.J0049 as tb1_J0049"
        sqlstr += ",tb1.J0051 as tb1_J0051"
        sqlstr += ",tb1.J0052 as tb1_J0052"
        sqlstr += ",tb1.J0053 as tb1_J0053"
        sqlstr += ",tb1.J0055 as tb1_J0055"
        sqlstr += ",tb1.J0056 as tb1_J0056"
        sqlstr += ",tb1.J0057 as tb1_J0057"
        sqlstr += ",tb1.J0058 as tb1_J0058"
        sqlstr += ",tb1.J0059 as tb1_J0059"
        sqlstr += ",tb1.J0061 as tb1_J0061"
        sqlstr += ",tb1.J0062 as tb1_J0062"
        sqlstr += ",tb1.J0071 as tb1_J0071"
        sqlstr += ",tb1.J0072 as tb1_J0072"
        sqlstr += ",tb1.J0073 as tb1_J0073"
        sqlstr += ",tb1.J0075 as tb1_J0075"
        sqlstr += ",tb1.J0076 as tb1_J0076"
        sqlstr += ",tb1.J0078 as tb1_J0078"
        sqlstr += ",tb1.J0079 as tb1_J0079"
        sqlstr += ",tb1.J0081 as tb1_J0081"
        sqlstr += ",tb1.J0082 as tb1_J0082"
        sqlstr += ",tb1.J0083 as tb1_J0083"
        sqlstr += ",tb1.J0085 as tb1_J0085"
        sqlstr += ",tb1.J0086 as tb1_J0086"
        sqlstr += ",tb1.J0088 as tb1_J0088"
        sqlstr += ",tb1.J0089 as tb1_J0089"
        sqlstr += ",tb1.J0091 as tb1_J0091"
        sqlstr += ",tb1.J0092 as tb1_J0092"
        sqlstr += ",tb1.J0093 as tb1_J0093"
        sqlstr += ",tb1.J0095 as tb1_J0095"
        sqlstr += ",tb1.J0096 as tb1_J0096"
        sqlstr += ",tb1.J0098 as tb1_J0098"
        sqlstr += ",tb1.J0099 as tb1_J0099"
        sqlstr += ",tb1.J0101 as tb1_J0101"
        sqlstr += ",tb1.J0102 as tb1_J0102"
        sqlstr += ",tb1.J0103 as tb1_J0103"
        sqlstr += ",tb1.J0105 as tb1_J0105"
        sqlstr += ",tb1.J0106 as tb1_J0106"
        sqlstr += ",tb1.J0108 as tb1_J0108"
        sqlstr += ",tb1.J0109 as tb1_J0109"
        sqlstr += ",tb1.J0111 as tb1_J0111"
        sqlstr += ",tb1.J0112 as tb1_J0112"
        sqlstr += ",tb1.J0113 as tb1_J0113"
        sqlstr += ",tb1.J0115 as tb1_J0115"
        sqlstr += ",tb1.J0116 as tb1_J0116"
        sqlstr += ",tb1.J0118 as tb1_J0118"
        sqlstr += ",tb1.J0119 as tb1_J0119"
        sqlstr += ",tb1.J0121 as tb1_J0121"
        sqlstr += ",tb1.J0122 as tb1_J0122"
        sqlstr += ",tb1.J0131 as tb1_J0131"
        sqlstr += ",tb1.J0132 as tb1_J0132"
        sqlstr += ",tb1.J0133 as tb1_J0133"
        sqlstr += ",tb1.J0135 as tb1_J0135"
        sqlstr += ",tb1.J0136 as tb1_J0136"
        sqlstr += ",tb1.J0137 as tb1_J0137"
        sqlstr += ",tb1.J0138 as tb1_J0138"
        sqlstr += ",tb1.J0139 as tb1_J0139"
        sqlstr += ",tb1.J0141 as tb1_J0141"
        sqlstr += ",tb1.J0142 as tb1_J0142"
        sqlstr += ",tb1.J0143 as tb1_J0143"
        sqlstr += ",tb1.J0145 as tb1_J0145"
        sqlstr += ",tb1.J0146 as tb1_J0146"
        sqlstr += ",tb1.J0147 as tb1_J0147"
        sqlstr += ",tb1.J0148 as tb1_J0148"
        sqlstr += ",tb1.J0149 as tb1_J0149"
        sqlstr += ",tb1.J0151 as tb1_J0151"
        sqlstr += ",tb1.J0152 as tb1_J0152"
        sqlstr += ",tb1.J0161 as tb1_J0161"
        sqlstr += ",tb1.J0162 as tb1_J0162"
        sqlstr += ",tb1.J0163 as tb1_J0163"
        sqlstr += ",tb1.J0165 as tb1_J0165"
        sqlstr += ",tb1.J0166 as tb1_J0166"
        sqlstr += ",tb1.J0167 as tb1_J0167"
        sqlstr += ",tb1.J0168 as tb1_J0168"
        sqlstr += ",tb1.J0169 as tb1_J0169"
        sqlstr += ",tb1.J0171 as tb1_J0171"
        sqlstr += ",tb1.J0172 as tb1_J0172"
        sqlstr += ",tb1.J0173 as tb1_J0173"
        sqlstr += ",tb1.J0175 as tb1_J0175"
        sqlstr += ",tb1.J0176 as tb1_J0176"
        sqlstr += ",tb1.J0177 as tb1_J0177"
        sqlstr += ",tb1.J0178 as tb1_J0178"
        sqlstr += ",tb1.J0179 as tb1_J0179"
        sqlstr += ",tb1.J0181 as tb1_J0181"
        sqlstr += ",tb1.J0182 as tb1_J0182"
        sqlstr += ",tb1.J0191 as tb1_J0191"
        sqlstr += ",tb1.J0192 as tb1_J0192"
        sqlstr += ",tb1.J0193 as tb1_J0193"
        sqlstr += " from JISY0914 as tb1"
        ' gikbn1 is pasted in as a literal, so the OR chooses the mode. With gikbn1 = 0 the text
        ' reads "(HCD = InsurerNumber and 0 = 0) or (... and 0= 1)", which limits the rows to one
        ' insurer. With 1, it keeps every HCD whose 保険者マスタ row for the same TCD and HCD has SEL =
        ' 1. Any other value makes both sides false, so no rows return and the method still
        ' reports True. The HCD range 300 to 887 applies in both modes, so an InsurerNumber
        ' outside that range selects nothing.
        sqlstr += "  where tb1.NENDO =  '" & FiscalYear & "' " _
               & " and  tb1.TCD =  " & PrefectureNumber.ToString & " " _
               & " and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " _
               & gikbn1.ToString & " = 0) or ( " _
               & "(select SEL from 保険者マスタ where " & " TCD = tb1.TCD " _
               & " and " & " HCD = tb1.HCD) " _
               & " = 1 " _
               & " and " _
               & "  " & gikbn1.ToString & "= 1)) " _
               & " and  tb1.HCD between 300 and 887 "
        Try
            ' The reader returned here drives the whole row loop. Assigning it to R_Reader lets
            ' the Finally block dispose it whether the loop finishes or fails.
            R_Reader = _database.ExecuteSql2(sqlstr)
            ' Rebuilt from scratch for every row, so no SET text carries over from one row to the
            ' next.
            Dim sqlupd As String
            ' When no rows match, nothing is updated and control falls through to the True result.
            If R_Reader.HasRows Then

                ' Each row is handled on its own: inputs are read, values derived, and one UPDATE
                ' for that PKSEQ is sent before the next Read. A failure part way through
                ' therefore leaves the earlier rows already sent to the database.
                While R_Reader.Read()


                    'select ﾕｰｻﾞｰ文	: 変数宣言 : Dim 変数	as 型
                    Dim NENDO As Date = R_Reader("tb1_NENDO")

                    ' Reader values are converted to Decimal on assignment. A NULL in any of these
                    ' input columns cannot convert to Decimal and would raise an exception, which
                    ' the Catch then wraps.
                    Dim J0011 As Decimal = R_Reader("tb1_J0011")
                    Dim J0012 As Decimal = R_Reader("tb1_J0012")
                    Dim J0015 As Decimal = R_Reader("tb1_J0015")
                    Dim J0016 As Decimal = R_Reader("tb1_J0016")
                    Dim J0017 As Decimal = R_Reader("tb1_J0017")
                    ' The local J0021 and J0022 come from JISY09F42 columns J1508 and J1509 for
                    ' the row's NENDO, TCD and HCD. The J0021 and J0022 columns written later come
                    ' from J1501 and J1502 instead. These locals feed the J0028 and J0029 columns
                    ' and the subtotals J0061 and J0062.
                    Dim J0021 As Decimal = Refer2("JISY09F42", "J1508",
                                                  "NENDO = '" & R_Reader("tb1_NENDO") & "' " _
                                                & "And " & "TCD" & " = " & R_Reader("tb1_TCD") & " " _
                                                & "And " & "HCD" & " = " & R_Reader("tb1_HCD"), "")
                    Dim J0022 As Decimal = Refer2("JISY09F42", "J1509",
                                                  "NENDO = '" & R_Reader("tb1_NENDO") & "' " _
                                                & "And " & "TCD" & " = " & R_Reader("tb1_TCD") & " " _
                                                & "And " & "HCD" & " = " & R_Reader("tb1_HCD"), "")

                    Dim J0031 As Decimal = R_Reader("tb1_J0031")
                    Dim J0032 As Decimal = R_Reader("tb1_J0032")
                    Dim J0035 As Decimal = R_Reader("tb1_J0035")
                    Dim J0036 As Decimal = R_Reader("tb1_J0036")
                    Dim J0037 As Decimal = R_Reader("tb1_J0037")
                    ' Same pattern for the second group: J2508 and J2509 land in the locals J0041
                    ' and J0042. They are written to the J0048 and J0049 columns and added into
                    ' J0061 and J0062, while the J0041 and J0042 columns get J2501 and J2502.
                    Dim J0041 As Decimal = Refer2("JISY09F42", "J2508",
                                                  "NENDO = '" & R_Reader("tb1_NENDO") & "' " _
                                                & "And " & "TCD" & " = " & R_Reader("tb1_TCD") & " " _
                                                & "And " & "HCD" & " = " & R_Reader("tb1_HCD"), "")
                    Dim J0042 As Decimal = Refer2("JISY09F42", "J2509",
                                                  "NENDO = '" & R_Reader("tb1_NENDO") & "' " _
                                                & "And " & "TCD" & " = " & R_Reader("tb1_TCD") & " " _
                                                & "And " & "HCD" & " = " & R_Reader("tb1_HCD"), "")

                    Dim J0051 As Decimal = R_Reader("tb1_J0051")
                    Dim J0052 As Decimal = R_Reader("tb1_J0052")
                    Dim J0055 As Decimal = R_Reader("tb1_J0055")
                    Dim J0056 As Decimal = R_Reader("tb1_J0056")
                    Dim J0057 As Decimal = R_Reader("tb1_J0057")
                    Dim J0071 As Decimal = R_Reader("tb1_J0071")
                    Dim J0072 As Decimal = R_Reader("tb1_J0072")
                    Dim J0075 As Decimal = R_Reader("tb1_J0075")
                    Dim J0076 As Decimal = R_Reader("tb1_J0076")
                    ' J3508 and J3509 fill the locals J0081 and J0082. These go to the J0088 and
                    ' J0089 columns and into the J0121 and J0122 subtotals, while the J0081 and
                    ' J0082 columns are set from J3501 and J3502.
                    Dim J0081 As Decimal = Refer2("JISY09F42", "J3508",
                                                  "NENDO = '" & R_Reader("tb1_NENDO") & "' " _
                                                & "And " & "TCD" & " = " & R_Reader("tb1_TCD") & " " _
                                                & "And " & "HCD" & " = " & R_Reader("tb1_HCD"), "")
                    Dim J0082 As Decimal = Refer2("JISY09F42", "J3509",
                                                  "NENDO = '" & R_Reader("tb1_NENDO") & "' " _
                                                & "And " & "TCD" & " = " & R_Reader("tb1_TCD") & " " _
                                                & "And " & "HCD" & " = " & R_Reader("tb1_HCD"), "")

                    Dim J0091 As Decimal = R_Reader("tb1_J0091")
                    Dim J0092 As Decimal = R_Reader("tb1_J0092")
                    Dim J0095 As Decimal = R_Reader("tb1_J0095")
                    Dim J0096 As Decimal = R_Reader("tb1_J0096")
                    ' J4508 and J4509 fill the locals J0101 and J0102. They are written to J0108
                    ' and J0109 and summed into J0121 and J0122, while the J0101 and J0102 columns
                    ' take J4501 and J4502.
                    Dim J0101 As Decimal = Refer2("JISY09F42", "J4508",
                                                  "NENDO = '" & R_Reader("tb1_NENDO") & "' " _
                                                & "And " & "TCD" & " = " & R_Reader("tb1_TCD") & " " _
                                                & "And " & "HCD" & " = " & R_Reader("tb1_HCD"), "")
                    Dim J0102 As Decimal = Refer2("JISY09F42", "J4509",
                                                  "NENDO = '" & R_Reader("tb1_NENDO") & "' " _
                                                & "And " & "TCD" & " = " & R_Reader("tb1_TCD") & " " _
                                                & "And " & "HCD" & " = " & R_Reader("tb1_HCD"), "")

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

                    ' The rate is looked up once per row from 基礎率, column 率, for the row's year
                    ' and 区分コード 13, then rounded to 8 decimals with ROUND_OFF. It is stored in
                    ' J0001 and used as the extra multiplier in J0138 and J0168. The year enters
                    ' the condition through the Date variable NENDO, so its text is whatever VB's
                    ' Date-to-String conversion produces.
                    Dim v_基礎率 As Decimal = DecimalRounder.Round(Refer2("基礎率", "率",
                                                  "年度 = '" & NENDO & "' " _
                                                & "And 区分コード = 13", ""), 8, enmRoundType.ROUND_OFF)


                    ' The local differences use two terms, for example J0011 - J0015. The
                    ' same-numbered columns ending in 3 are written further down from four-term
                    ' differences computed inline, so the subtotals below are built from these
                    ' two-term locals, not from the values stored in J0013, J0033 and so on.
                    Dim J0018 As Decimal = J0011 - J0015
                    Dim J0019 As Decimal = J0012 + J0017
                    Dim J0038 As Decimal = J0031 - J0035
                    ' Eight tenths of the difference is rounded to a whole number with ROUND_DOWN,
                    ' then J0037 is added. For example, J0038 = 1234 gives 987.2 before rounding,
                    ' and J0037 is added to the rounded figure. J0059 follows the same rule with
                    ' J0058 and J0057.
                    Dim J0039 As Decimal = DecimalRounder.Round(J0038 * 8 / 10, 0, enmRoundType.ROUND_DOWN) + J0037
                    Dim J0058 As Decimal = J0051 - J0055
                    Dim J0059 As Decimal = DecimalRounder.Round(J0058 * 8 / 10, 0, enmRoundType.ROUND_DOWN) + J0057

                    ' First group subtotals. For example, J0018 = 500, J0021 = 30, J0038 = 400,
                    ' J0041 = 20 and J0058 = 300 give J0061 = 1250. J0062 adds the matching
                    ' amount-side locals in the same way.
                    Dim J0061 As Decimal = J0018 + J0021 + J0038 + J0041 + J0058
                    Dim J0062 As Decimal = J0019 + J0022 + J0039 + J0042 + J0059

                    ' J0078, J0098 and J0118 simply copy J0072, J0092 and J0112. These copies go
                    ' to the J0079, J0099 and J0119 columns. The J0078, J0098 and J0118 columns
                    ' receive the two-term differences J0073, J0093 and J0113.
                    Dim J0073 As Decimal = J0071 - J0075
                    Dim J0078 As Decimal = J0072
                    Dim J0093 As Decimal = J0091 - J0095
                    Dim J0098 As Decimal = J0092
                    Dim J0113 As Decimal = J0111 - J0115
                    Dim J0118 As Decimal = J0112

                    ' Second group subtotals mix row columns with the JISY09F42 lookups held in
                    ' J0081, J0101, J0082 and J0102.
                    Dim J0121 As Decimal = J0073 + J0081 + J0093 + J0101 + J0113
                    Dim J0122 As Decimal = J0078 + J0082 + J0098 + J0102 + J0118

                    Dim J0133 As Decimal = J0131 - J0135
                    ' The two parts are rounded to whole numbers separately and then added, while
                    ' J0168 below rounds once after adding 0.8 and the rate. The results can
                    ' differ. With a difference of 1009 and a rate of 0.09, the separate parts are
                    ' 807.2 and 90.81, which give 897 if ROUND_DOWN drops fractions. The combined
                    ' form gives 898.01, which becomes 898.
                    Dim J0138 As Decimal = DecimalRounder.Round(J0133 * 8 / 10, 0, enmRoundType.ROUND_DOWN) + DecimalRounder.Round(J0133 * v_基礎率, 0, enmRoundType.ROUND_DOWN)
                    Dim J0143 As Decimal = J0141 - J0145
                    Dim J0148 As Decimal = J0142 + J0147

                    Dim J0151 As Decimal = J0133 + J0143
                    Dim J0152 As Decimal = J0138 + J0148

                    Dim J0163 As Decimal = J0161 - J0165
                    ' One rounding over the summed factor, unlike J0138 above. With J0163 = 1000
                    ' and a rate of 0.05 the product is 850 exactly, so both styles agree only
                    ' when the fractions do not carry.
                    Dim J0168 As Decimal = DecimalRounder.Round(J0163 * (0.8 + v_基礎率), 0, enmRoundType.ROUND_DOWN)
                    Dim J0173 As Decimal = J0171 - J0175
                    Dim J0178 As Decimal = J0172 + J0177
                    Dim J0181 As Decimal = J0163 + J0173
                    Dim J0182 As Decimal = J0168 + J0178


                    ' Grand totals add the four group subtotals. J0193 later divides J0192 by
                    ' J0191.
                    Dim J0191 As Decimal = J0061 + J0121 + J0151 + J0181
                    Dim J0192 As Decimal = J0062 + J0122 + J0152 + J0182

                    ' Values are concatenated straight into the statement text. Because & binds
                    ' more loosely than - in VB, inline expressions such as J0011 - J0012 - J0015
                    ' - J0016 are evaluated before concatenation. For example, 1000 - 200 - 100 -
                    ' 50 puts 650 into the SQL.
                    sqlupd = "UPDATE JISY0914 SET "
                    'select ﾕｰｻﾞｰ文	: ｾｯﾄ文 : 
                    'J0001 = [v_基礎率]
                    sqlupd += " J0001 =  " & v_基礎率
                    'J0013 = J0011 - J0012 - J0015 - J0016
                    sqlupd += ",J0013 =  " & J0011 - J0012 - J0015 - J0016
                    'J0018 = J0011 - J0015
                    sqlupd += ",J0018 =  " & J0018
                    'J0019 = J0012 + J0017
                    sqlupd += ",J0019 =  " & J0019
                    ' These SET values call Refer2 again for every row, with the same NENDO, TCD
                    ' and HCD condition as the locals, but for different JISY09F42 columns (J1501
                    ' onward) than the J1508/J1509 values held in the locals.
                    sqlupd += ",J0021 =  " & Refer2("JISY09F42", "J1501",
                                                  "NENDO = '" & R_Reader("tb1_NENDO") & "' " _
                                                & "And " & "TCD" & " = " & R_Reader("tb1_TCD") & " " _
                                                & "And " & "HCD" & " = " & R_Reader("tb1_HCD"), "")
                    sqlupd += ",J0022 =  " & Refer2("JISY09F42", "J1502",
                                                  "NENDO = '" & R_Reader("tb1_NENDO") & "' " _
                                                & "And " & "TCD" & " = " & R_Reader("tb1_TCD") & " " _
                                                & "And " & "HCD" & " = " & R_Reader("tb1_HCD"), "")
                    'J0023 = F(doc1 = "JISY09F42" , "J1503", "NENDO = '" & doc1.NENDO & "' And " & "TCD" & " = " & doc1.TCD & " And " & "HCD" & " = " & doc1.HCD)
                    sqlupd += ",J0023 =  " & Refer2("JISY09F42", "J1503",
                                                  "NENDO = '" & R_Reader("tb1_NENDO") & "' " _
                                                & "And " & "TCD" & " = " & R_Reader("tb1_TCD") & " " _
                                                & "And " & "HCD" & " = " & R_Reader("tb1_HCD"), "")
                    'J0025 = F(doc1 = "JISY09F42" , "J1504", "NENDO = '" & doc1.NENDO & "' And " & "TCD" & " = " & doc1.TCD & " And " & "HCD" & " = " & doc1.HCD)
                    sqlupd += ",J0025 =  " & Refer2("JISY09F42", "J1504",
                                                  "NENDO = '" & R_Reader("tb1_NENDO") & "' " _
                                                & "And " & "TCD" & " = " & R_Reader("tb1_TCD") & " " _
                                                & "And " & "HCD" & " = " & R_Reader("tb1_HCD"), "")
                    'J0026 = F(doc1 = "JISY09F42" , "J1505", "NENDO = '" & doc1.NENDO & "' And " & "TCD" & " = " & doc1.TCD & " And " & "HCD" & " = " & doc1.HCD)
                    sqlupd += ",J0026 =  " & Refer2("JISY09F42", "J1505",
                                                  "NENDO = '" & R_Reader("tb1_NENDO") & "' " _
                                                & "And " & "TCD" & " = " & R_Reader("tb1_TCD") & " " _
                                                & "And " & "HCD" & " = " & R_Reader("tb1_HCD"), "")
                    'J0027 = F(doc1 = "JISY09F42" , "J1506", "NENDO = '" & doc1.NENDO & "' And " & "TCD" & " = " & doc1.TCD & " And " & "HCD" & " = " & doc1.HCD)
                    sqlupd += ",J0027 =  " & Refer2("JISY09F42", "J1506",
                                                  "NENDO = '" & R_Reader("tb1_NENDO") & "' " _
                                                & "And " & "TCD" & " = " & R_Reader("tb1_TCD") & " " _
                                                & "And " & "HCD" & " = " & R_Reader("tb1_HCD"), "")
                    ' J0028 and J0029 take the J1508 and J1509 values held in the locals J0021 and
                    ' J0022. The J0021 and J0022 columns just written hold J1501 and J1502.
                    sqlupd += ",J0028 =  " & J0021
                    sqlupd += ",J0029 =  " & J0022
                    'J0033 = J0031 - J0032 - J0035 - J0036
                    sqlupd += ",J0033 =  " & J0031 - J0032 - J0035 - J0036
                    'J0038 = J0031 - J0035
                    sqlupd += ",J0038 =  " & J0038
                    'J0039 = round(J0038 *8/10,0) + J0037
                    sqlupd += ",J0039 =  " & J0039
                    'J0041 = F(doc1 = "JISY09F42" , "J2501", "NENDO = '" & doc1.NENDO & "' And " & "TCD" & " = " & doc1.TCD & " And " & "HCD" & " = " & doc1.HCD)
                    sqlupd += ",J0041 =  " & Refer2("JISY09F42", "J2501",
                                                  "NENDO = '" & R_Reader("tb1_NENDO") & "' " _
                                                & "And " & "TCD" & " = " & R_Reader("tb1_TCD") & " " _
                                                & "And " & "HCD" & " = " & R_Reader("tb1_HCD"), "")
                    'J0042 = F(doc1 = "JISY09F42" , "J2502", "NENDO = '" & doc1.NENDO & "' And " & "TCD" & " = " & doc1.TCD & " And " & "HCD" & " = " & doc1.HCD)
                    sqlupd += ",J0042 =  " & Refer2("JISY09F42", "J2502",
                                                  "NENDO = '" & R_Reader("tb1_NENDO") & "' " _
                                                & "And " & "TCD" & " = " & R_Reader("tb1_TCD") & " " _
                                                & "And " & "HCD" & " = " & R_Reader("tb1_HCD"), "")
                    'J0043 = F(doc1 = "JISY09F42" , "J2503", "NENDO = '" & doc1.NENDO & "' And " & "TCD" & " = " & doc1.TCD & " And " & "HCD" & " = " & doc1.HCD)
                    sqlupd += ",J0043 =  " & Refer2("JISY09F42", "J2503",
                                                  "NENDO = '" & R_Reader("tb1_NENDO") & "' " _
                                                & "And " & "TCD" & " = " & R_Reader("tb1_TCD") & " " _
                                                & "And " & "HCD" & " = " & R_Reader("tb1_HCD"), "")
                    'J0045 = F(doc1 = "JISY09F42" , "J2504", "NENDO = '" & doc1.NENDO & "' And " & "TCD" & " = " & doc1.TCD & " And " & "HCD" & " = " & doc1.HCD)
                    sqlupd += ",J0045 =  " & Refer2("JISY09F42", "J2504",
                                                  "NENDO = '" & R_Reader("tb1_NENDO") & "' " _
                                                & "And " & "TCD" & " = " & R_Reader("tb1_TCD") & " " _
                                                & "And " & "HCD" & " = " & R_Reader("tb1_HCD"), "")
                    'J0046 = F(doc1 = "JISY09F42" , "J2505", "NENDO = '" & doc1.NENDO & "' And " & "TCD" & " = " & doc1.TCD & " And " & "HCD" & " = " & doc1.HCD)
                    sqlupd += ",J0046 =  " & Refer2("JISY09F42", "J2505",
                                                  "NENDO = '" & R_Reader("tb1_NENDO") & "' " _
                                                & "And " & "TCD" & " = " & R_Reader("tb1_TCD") & " " _
                                                & "And " & "HCD" & " = " & R_Reader("tb1_HCD"), "")
                    'J0047 = F(doc1 = "JISY09F42" , "J2506", "NENDO = '" & doc1.NENDO & "' And " & "TCD" & " = " & doc1.TCD & " And " & "HCD" & " = " & doc1.HCD)
                    sqlupd += ",J0047 =  " & Refer2("JISY09F42", "J2506",
                                                  "NENDO = '" & R_Reader("tb1_NENDO") & "' " _
                                                & "And " & "TCD" & " = " & R_Reader("tb1_TCD") & " " _
                                                & "And " & "HCD" & " = " & R_Reader("tb1_HCD"), "")
                    ' J0048 and J0049 take J2508 and J2509 from the locals J0041 and J0042,
                    ' mirroring J0028 and J0029 in the first group.
                    sqlupd += ",J0048 =  " & J0041
                    sqlupd += ",J0049 =  " & J0042
                    'J0053 = J0051 - J0052 - J0055 - J0056
                    sqlupd += ",J0053 =  " & J0051 - J0052 - J0055 - J0056
                    'J0058 = J0051 - J0055
                    sqlupd += ",J0058 =  " & J0058
                    'J0059 = round(J0058 * 8/10,0) + J0057
                    sqlupd += ",J0059 =  " & J0059
                    'J0061 = J0018 + J0021 + J0038 + J0041 + J0058
                    sqlupd += ",J0061 =  " & J0061
                    'J0062 = J0019 + J0022 + J0039 + J0042 + J0059
                    sqlupd += ",J0062 =  " & J0062
                    'J0073 = J0071 - J0072 - J0075 - J0076
                    sqlupd += ",J0073 =  " & J0071 - J0072 - J0075 - J0076
                    ' The J0078 column receives the local J0073, which is J0071 - J0075, not the
                    ' four-term value written to the J0073 column just above. J0079 then receives
                    ' J0072 through the local J0078.
                    sqlupd += ",J0078 =  " & J0073
                    sqlupd += ",J0079 =  " & J0078
                    'J0081 = F(doc1 = "JISY09F42" , "J3501", "NENDO = '" & doc1.NENDO & "' And " & "TCD" & " = " & doc1.TCD & " And " & "HCD" & " = " & doc1.HCD)
                    sqlupd += ",J0081 =  " & Refer2("JISY09F42", "J3501",
                                                  "NENDO = '" & R_Reader("tb1_NENDO") & "' " _
                                                & "And " & "TCD" & " = " & R_Reader("tb1_TCD") & " " _
                                                & "And " & "HCD" & " = " & R_Reader("tb1_HCD"), "")
                    ' J0082 through J0086 take J3502 to J3505 from the same JISY09F42 row, and
                    ' J0081 above takes J3501. The J3508 and J3509 values come later, from the
                    ' locals, into J0088 and J0089.
                    sqlupd += ",J0082 =  " & Refer2("JISY09F42", "J3502",
                                                  "NENDO = '" & R_Reader("tb1_NENDO") & "' " _
                                                & "And " & "TCD" & " = " & R_Reader("tb1_TCD") & " " _
                                                & "And " & "HCD" & " = " & R_Reader("tb1_HCD"), "")
                    sqlupd += ",J0083 =  " & Refer2("JISY09F42", "J3503",
                                                  "NENDO = '" & R_Reader("tb1_NENDO") & "' " _
                                                & "And " & "TCD" & " = " & R_Reader("tb1_TCD") & " " _
                                                & "And " & "HCD" & " = " & R_Reader("tb1_HCD"), "")
                    sqlupd += ",J0085 =  " & Refer2("JISY09F42", "J3504",
                                                  "NENDO = '" & R_Reader("tb1_NENDO") & "' " _
                                                & "And " & "TCD" & " = " & R_Reader("tb1_TCD") & " " _
                                                & "And " & "HCD" & " = " & R_Reader("tb1_HCD"), "")
                    sqlupd += ",J0086 =  " & Refer2("JISY09F42", "J3505",
                                                  "NENDO = '" & R_Reader("tb1_NENDO") & "' " _
                                                & "And " & "TCD" & " = " & R_Reader("tb1_TCD") & " " _
                                                & "And " & "HCD" & " = " & R_Reader("tb1_HCD"), "")
                    'J0088 = F(doc1 = "JISY09F42" , "J3508", "NENDO = '" & doc1.NENDO & "' And " & "TCD" & " = " & doc1.TCD & " And " & "HCD" & " = " & doc1.HCD)
                    sqlupd += ",J0088 =  " & J0081
                    'J0089 = F(doc1 = "JISY09F42" , "J3509", "NENDO = '" & doc1.NENDO & "' And " & "TCD" & " = " & doc1.TCD & " And " & "HCD" & " = " & doc1.HCD)
                    sqlupd += ",J0089 =  " & J0082

                    'J0093 = J0091 - J0092 - J0095 - J0096
                    sqlupd += ",J0093 =  " & J0091 - J0092 - J0095 - J0096
                    ' Same shift as J0078 and J0079: J0098 gets J0091 - J0095 and J0099 gets
                    ' J0092.
                    sqlupd += ",J0098 =  " & J0093
                    sqlupd += ",J0099 =  " & J0098
                    'J0101 = F(doc1 = "JISY09F42" , "J4501", "NENDO = '" & doc1.NENDO & "' And " & "TCD" & " = " & doc1.TCD & " And " & "HCD" & " = " & doc1.HCD)
                    sqlupd += ",J0101 =  " & Refer2("JISY09F42", "J4501",
                                                  "NENDO = '" & R_Reader("tb1_NENDO") & "' " _
                                                & "And " & "TCD" & " = " & R_Reader("tb1_TCD") & " " _
                                                & "And " & "HCD" & " = " & R_Reader("tb1_HCD"), "")
                    'J0102 = F(doc1 = "JISY09F42" , "J4502", "NENDO = '" & doc1.NENDO & "' And " & "TCD" & " = " & doc1.TCD & " And " & "HCD" & " = " & doc1.HCD)
                    sqlupd += ",J0102 =  " & Refer2("JISY09F42", "J4502",
                                                  "NENDO = '" & R_Reader("tb1_NENDO") & "' " _
                                                & "And " & "TCD" & " = " & R_Reader("tb1_TCD") & " " _
                                                & "And " & "HCD" & " = " & R_Reader("tb1_HCD"), "")
                    'J0103 = F(doc1 = "JISY09F42" , "J4503", "NENDO = '" & doc1.NENDO & "' And " & "TCD" & " = " & doc1.TCD & " And " & "HCD" & " = " & doc1.HCD)
                    sqlupd += ",J0103 =  " & Refer2("JISY09F42", "J4503",
                                                  "NENDO = '" & R_Reader("tb1_NENDO") & "' " _
                                                & "And " & "TCD" & " = " & R_Reader("tb1_TCD") & " " _
                                                & "And " & "HCD" & " = " & R_Reader("tb1_HCD"), "")
                    'J0105 = F(doc1 = "JISY09F42" , "J4504", "NENDO = '" & doc1.NENDO & "' And " & "TCD" & " = " & doc1.TCD & " And " & "HCD" & " = " & doc1.HCD)
                    sqlupd += ",J0105 =  " & Refer2("JISY09F42", "J4504",
                                                  "NENDO = '" & R_Reader("tb1_NENDO") & "' " _
                                                & "And " & "TCD" & " = " & R_Reader("tb1_TCD") & " " _
                                                & "And " & "HCD" & " = " & R_Reader("tb1_HCD"), "")
                    'J0106 = F(doc1 = "JISY09F42" , "J4505", "NENDO = '" & doc1.NENDO & "' And " & "TCD" & " = " & doc1.TCD & " And " & "HCD" & " = " & doc1.HCD)
                    sqlupd += ",J0106 =  " & Refer2("JISY09F42", "J4505",
                                                  "NENDO = '" & R_Reader("tb1_NENDO") & "' " _
                                                & "And " & "TCD" & " = " & R_Reader("tb1_TCD") & " " _
                                                & "And " & "HCD" & " = " & R_Reader("tb1_HCD"), "")
                    'J0108 = F(doc1 = "JISY09F42" , "J4508", "NENDO = '" & doc1.NENDO & "' And " & "TCD" & " = " & doc1.TCD & " And " & "HCD" & " = " & doc1.HCD)
                    sqlupd += ",J0108 =  " & J0101
                    'J0109 = F(doc1 = "JISY09F42" , "J4509", "NENDO = '" & doc1.NENDO & "' And " & "TCD" & " = " & doc1.TCD & " And " & "HCD" & " = " & doc1.HCD)
                    sqlupd += ",J0109 =  " & J0102


                    'J0113 = J0111 - J0112 - J0115 - J0116
                    sqlupd += ",J0113 =  " & J0111 - J0112 - J0115 - J0116
                    ' J0118 gets the two-term difference J0111 - J0115 and J0119 gets J0112. J0121
                    ' and J0122 then carry the subtotals computed from the locals.
                    sqlupd += ",J0118 =  " & J0113
                    sqlupd += ",J0119 =  " & J0118
                    'J0121 = J0073 + J0081 + J0093 + J0101 + J0113
                    sqlupd += ",J0121 =  " & J0121
                    'J0122 = J0078 + J0082 + J0098 + J0102 + J0118
                    sqlupd += ",J0122 =  " & J0122

                    'J0133 = J0131 - J0132 - J0135 - J0136
                    sqlupd += ",J0133 =  " & J0131 - J0132 - J0135 - J0136
                    ' The J0138 column gets the local J0133 (J0131 - J0135), and J0139 gets the
                    ' rounded amount computed in the local J0138. J0151 and J0152 are sums of
                    ' these locals, not of the inline J0133 and J0143 column values.
                    sqlupd += ",J0138 =  " & J0133
                    sqlupd += ",J0139 =  " & J0138
                    'J0143 = J0141 - J0142 - J0145 - J0146
                    sqlupd += ",J0143 =  " & J0141 - J0142 - J0145 - J0146
                    ' J0148 gets J0141 - J0145 and J0149 gets J0142 + J0147. Unlike J0138, this
                    ' group has no rate-based amount.
                    sqlupd += ",J0148 =  " & J0143
                    sqlupd += ",J0149 =  " & J0148
                    'J0151 = J0133 + J0143
                    sqlupd += ",J0151 =  " & J0151
                    'J0152 = J0138 + J0148
                    sqlupd += ",J0152 =  " & J0152


                    'J0163 = J0161 - J0162 - J0165 - J0166
                    sqlupd += ",J0163 =  " & J0161 - J0162 - J0165 - J0166
                    ' J0168 gets the difference J0161 - J0165, and J0169 gets the amount rounded
                    ' once with the factor 0.8 plus the rate.
                    sqlupd += ",J0168 =  " & J0163
                    sqlupd += ",J0169 =  " & J0168

                    'J0173 = J0171 - J0172 - J0175 - J0176
                    sqlupd += ",J0173 =  " & J0171 - J0172 - J0175 - J0176
                    ' J0178 gets J0171 - J0175 and J0179 gets J0172 + J0177, paralleling the J0148
                    ' and J0149 pair.
                    sqlupd += ",J0178 =  " & J0173
                    sqlupd += ",J0179 =  " & J0178
                    ' J0181 and J0182 sum the two-term differences and the amounts of the last two
                    ' groups. Like the other totals, they feed J0191 and J0192.
                    sqlupd += ",J0181 =  " & J0181
                    ' J0193, set below, is J0192 / J0191 rounded to 8 decimals, with 0 when J0191
                    ' is 0 to avoid division by zero. For example, 850 / 1000 gives 0.85. The
                    ' UPDATE then targets only the row whose PKSEQ matches the one being read.
                    sqlupd += ",J0182 =  " & J0182

                    'J0191 = J0061 + J0121 + J0151 + J0181
                    sqlupd += ",J0191 =  " & J0191
                    'J0192 = J0062 + J0122 + J0152 + J0182
                    sqlupd += ",J0192 =  " & J0192
                    'J0193 = J0192 / J0191
                    sqlupd += ",J0193 =  " & If(J0191 = 0, 0, DecimalRounder.Round(J0192 / J0191, 8, enmRoundType.ROUND_OFF))

                    'select ﾕｰｻﾞｰ文	: 条件文	: where PKSEQ = pid
                    sqlupd += " where PKSEQ = " & R_Reader("tb1_PKSEQ") & ";"
                    'select Func条件文(txt = sqlupd,fields = "PKSEQ",DirectData = pid,typestr = "Decimal")
                    _database.ExecuteSql(sqlupd)


                End While
            End If
            'select ﾕｰｻﾞｰ文	: 値戻し	: r = True
            J0804更 = True
        Catch ex As Exception
            ' Any failure, including one UPDATE failing midway, is rethrown with the method name
            ' prefixed and the original kept as InnerException. UPDATEs already sent for earlier
            ' rows are not undone here.
            Throw New Exception("J0804更 " & ex.Message, ex)
        Finally
            ' Runs on both success and failure. The Nothing check covers the case where
            ' ExecuteSql2 threw before a reader was assigned.
            If R_Reader IsNot Nothing Then
                R_Reader.Dispose()
            End If

        End Try
    End Function

End Class
