Partial Public Class ClsKousinJ

    ''' <summary>
    ''' ７－３－２３ の集計項目を更新する
    ''' </summary>
    ''' <param name="gikbn1">０＝ヘッダー保険者、１＝保険者マスタで選択された保険者</param>
    Public Function J070323更(gikbn1 As Integer) As Boolean
        ' The reader is shared by the loop and the Finally block, so it is declared outside Try.
        Dim dr As Odbc.OdbcDataReader = Nothing
        ' Holds the return value. It is read only after the Finally block has disposed the reader,
        ' so a caller never gets a result while the reader is still open.
        Dim result As Boolean = False

        'gikbn1は=0:ヘッダー保険者
        'データＳＥＬ文
        Dim sql As String = "select "
        ' Each column gets a tb1_ alias, and the loop reads fields only by these aliases. A column
        ' added here needs the same alias in its dr(...) lookup, and removing one here makes that
        ' lookup fail at run time.
        sql &= " tb1.PKSEQ as tb1_PKSEQ"
        sql &= ",tb1.NENDO as tb1_NENDO"
        sql &= ",tb1.TUKI as tb1_TUKI"
        sql &= ",tb1.TCD as tb1_TCD"
        sql &= ",tb1.HCD as tb1_HCD"
        sql &= ",tb1.DIV as tb1_DIV"
        sql &= ",tb1.KBN as tb1_KBN"
        sql &= ",tb1.CHKKEY as tb1_CHKKEY"
        sql &= ",tb1.J0001 as tb1_J0001"
        ' Input amounts come from the x1, x2, x5, x6 and, in some sections, x7 columns. The x3, x8
        ' and x9 style columns and the group totals are recomputed and written back by the UPDATE
        ' below.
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
        ' The UPDATE below writes back into this same table and finds each row by the PKSEQ value
        ' selected here.
        sql &= " from JISY08K7 as tb1"
        ' gikbn1 = 0 selects only the header insurer (InsurerNumber). gikbn1 = 1 selects every
        ' insurer of the prefecture whose 保険者マスタ row has SEL = 1. Any other value matches no rows,
        ' and the method then returns True without updating anything. HCD is limited to 300–887
        ' inclusive, and only section 7323 rows are read.
        sql &= "  where tb1.NENDO =  '" & FiscalYear & "' " & _
                " and  tb1.TCD =  " & PrefectureNumber.ToString & " " & _
                " and  ((tb1.HCD =  " & InsurerNumber.ToString & " " & _
                " and   " & gikbn1.ToString & " = 0) or ( " & _
                "(select SEL from 保険者マスタ where " & _
                " TCD = tb1.TCD " & _
                " and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1)) " & _
                " and  tb1.HCD between 300 and 887 " & _
                " and  tb1.KBN = '7323' "

        ' Everything from the query through the last UPDATE runs inside this Try. An error from
        ' the reader, a Refer2 lookup, a conversion or an UPDATE therefore ends in the same Catch.
        Try

            ' If ExecuteSql2 throws, dr keeps its Nothing value, which is why the Finally block
            ' checks it before disposing.
            dr = _database.ExecuteSql2(sql)

            ' When no row matches, the loop is skipped and the method still reports success.
            If dr.HasRows Then
                ' One pass handles one selected row. It reads the row's inputs, fetches the
                ' matching JISY08KF732 values, computes every total and issues a single UPDATE for
                ' that row's PKSEQ before moving to the next row.
                Do While dr.Read
                    'データを取得します

                    '各項目の値を取得
                    Dim w_NENDO As Date = CType(dr("tb1_NENDO"), DateTime)
                    ' The query keeps only KBN = '7323', so this holds that value on every row. It
                    ' is reused as the KBN key in each JISY08KF732 lookup, which keeps those
                    ' lookups on the same section code.
                    Dim w_KBN As String = dr("tb1_KBN")
                    ' CDec fails on a database null. A null in any of these columns aborts the
                    ' whole call. Rows updated earlier in the loop are not undone by this method.
                    Dim w_J0011 As Decimal = CDec(dr("tb1_J0011"))
                    Dim w_J0012 As Decimal = CDec(dr("tb1_J0012"))
                    Dim w_J0015 As Decimal = CDec(dr("tb1_J0015"))
                    Dim w_J0016 As Decimal = CDec(dr("tb1_J0016"))
                    ' J0017 is the only x7 input of the first section. It is added to J0012 to
                    ' give w_OL1, the computed side of that section.
                    Dim w_J0017 As Decimal = CDec(dr("tb1_J0017"))

                    ' The 08 and 09 values from JISY08KF732 are read once and used twice: in the
                    ' section totals below and in the J0028/J0029-style columns. This keeps the
                    ' stored columns and totals equal. Reading them again at write time could let
                    ' them drift apart.
                    Dim w_J1508 As Decimal = Refer2("JISY08KF732", "J1508", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " _
                                           & "TCD" & " = " & dr("tb1_TCD") & " And " _
                                           & "HCD" & " = " & dr("tb1_HCD") & " And " _
                                           & "KBN" & " = '" & w_KBN & "'", "")
                    ' If Refer2 returns something that cannot become a Decimal, this assignment
                    ' raises an exception and stops the whole run, just as a null column does.
                    Dim w_J1509 As Decimal = Refer2("JISY08KF732", "J1509", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " _
                                           & "TCD" & " = " & dr("tb1_TCD") & " And " _
                                           & "HCD" & " = " & dr("tb1_HCD") & " And " _
                                           & "KBN" & " = '" & w_KBN & "'", "")

                    ' Inputs of the J003x section. Its net amount is J0031 − J0035, and J0032 and
                    ' J0036 appear only in the J0033 remainder.
                    Dim w_J0031 As Decimal = CDec(dr("tb1_J0031"))
                    Dim w_J0032 As Decimal = CDec(dr("tb1_J0032"))
                    Dim w_J0035 As Decimal = CDec(dr("tb1_J0035"))
                    Dim w_J0036 As Decimal = CDec(dr("tb1_J0036"))
                    Dim w_J0037 As Decimal = CDec(dr("tb1_J0037"))

                    ' J2508 and J2509 belong to the second JISY08KF732 section. They sit between
                    ' the J003x and J005x sections in both totals and are stored in J0048/J0049.
                    Dim w_J2508 As Decimal = Refer2("JISY08KF732", "J2508", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " _
                                           & "TCD" & " = " & dr("tb1_TCD") & " And " _
                                           & "HCD" & " = " & dr("tb1_HCD") & " And " _
                                           & "KBN" & " = '" & w_KBN & "'", "")
                    Dim w_J2509 As Decimal = Refer2("JISY08KF732", "J2509", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " _
                                           & "TCD" & " = " & dr("tb1_TCD") & " And " _
                                           & "HCD" & " = " & dr("tb1_HCD") & " And " _
                                           & "KBN" & " = '" & w_KBN & "'", "")

                    ' Inputs of the J005x section, handled the same way as J003x. J0057 joins its
                    ' 8/10 computed amount, and J0052/J0056 feed only J0053.
                    Dim w_J0051 As Decimal = CDec(dr("tb1_J0051"))
                    Dim w_J0052 As Decimal = CDec(dr("tb1_J0052"))
                    Dim w_J0055 As Decimal = CDec(dr("tb1_J0055"))
                    Dim w_J0056 As Decimal = CDec(dr("tb1_J0056"))
                    Dim w_J0057 As Decimal = CDec(dr("tb1_J0057"))

                    ' Inputs of the J007x section, which opens the second group. Here the computed
                    ' amount is simply J0072, with no 8/10 factor and no added x7 term.
                    Dim w_J0071 As Decimal = CDec(dr("tb1_J0071"))
                    Dim w_J0072 As Decimal = CDec(dr("tb1_J0072"))
                    Dim w_J0075 As Decimal = CDec(dr("tb1_J0075"))
                    Dim w_J0076 As Decimal = CDec(dr("tb1_J0076"))
                    ' J3508/J3509 are this group's JISY08KF732 values. They are placed between
                    ' J007x and J009x in w_O815 and w_O11.
                    Dim w_J3508 As Decimal = Refer2("JISY08KF732", "J3508", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " _
                                           & "TCD" & " = " & dr("tb1_TCD") & " And " _
                                           & "HCD" & " = " & dr("tb1_HCD") & " And " _
                                           & "KBN" & " = '" & w_KBN & "'", "")
                    Dim w_J3509 As Decimal = Refer2("JISY08KF732", "J3509", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " _
                                           & "TCD" & " = " & dr("tb1_TCD") & " And " _
                                           & "HCD" & " = " & dr("tb1_HCD") & " And " _
                                           & "KBN" & " = '" & w_KBN & "'", "")

                    ' Inputs of the J009x section. J0092 becomes its computed amount w_O2
                    ' unchanged.
                    Dim w_J0091 As Decimal = CDec(dr("tb1_J0091"))
                    Dim w_J0092 As Decimal = CDec(dr("tb1_J0092"))
                    Dim w_J0095 As Decimal = CDec(dr("tb1_J0095"))
                    Dim w_J0096 As Decimal = CDec(dr("tb1_J0096"))

                    ' J4508/J4509 sit between J009x and J011x in the second group's totals and are
                    ' stored in J0108/J0109.
                    Dim w_J4508 As Decimal = Refer2("JISY08KF732", "J4508", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " _
                                           & "TCD" & " = " & dr("tb1_TCD") & " And " _
                                           & "HCD" & " = " & dr("tb1_HCD") & " And " _
                                           & "KBN" & " = '" & w_KBN & "'", "")
                    Dim w_J4509 As Decimal = Refer2("JISY08KF732", "J4509", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " _
                                           & "TCD" & " = " & dr("tb1_TCD") & " And " _
                                           & "HCD" & " = " & dr("tb1_HCD") & " And " _
                                           & "KBN" & " = '" & w_KBN & "'", "")

                    ' Inputs of the J011x section, the last of the second group. J0112 is used as
                    ' its computed amount.
                    Dim w_J0111 As Decimal = CDec(dr("tb1_J0111"))
                    Dim w_J0112 As Decimal = CDec(dr("tb1_J0112"))
                    Dim w_J0115 As Decimal = CDec(dr("tb1_J0115"))
                    Dim w_J0116 As Decimal = CDec(dr("tb1_J0116"))

                    ' The J013x and J014x sections make up the third group. J0132, J0136 and J0146
                    ' feed only the remainders, and J0142 is also part of the J014x computed
                    ' amount.
                    Dim w_J0131 As Decimal = CDec(dr("tb1_J0131"))
                    Dim w_J0132 As Decimal = CDec(dr("tb1_J0132"))
                    Dim w_J0135 As Decimal = CDec(dr("tb1_J0135"))
                    Dim w_J0136 As Decimal = CDec(dr("tb1_J0136"))
                    Dim w_J0141 As Decimal = CDec(dr("tb1_J0141"))
                    Dim w_J0142 As Decimal = CDec(dr("tb1_J0142"))
                    Dim w_J0145 As Decimal = CDec(dr("tb1_J0145"))
                    Dim w_J0146 As Decimal = CDec(dr("tb1_J0146"))

                    ' J0147 is added to J0142 for the J014x computed amount. The J013x section has
                    ' no such term and uses the rate w_RITU instead.
                    Dim w_J0147 As Decimal = CDec(dr("tb1_J0147"))

                    ' Inputs of the J016x section. Its computed amount is derived from the net
                    ' amount with the combined 0.8 + rate factor.
                    Dim w_J0161 As Decimal = CDec(dr("tb1_J0161"))
                    Dim w_J0162 As Decimal = CDec(dr("tb1_J0162"))
                    Dim w_J0165 As Decimal = CDec(dr("tb1_J0165"))
                    Dim w_J0166 As Decimal = CDec(dr("tb1_J0166"))

                    ' Inputs of the J017x section. J0177 is added to J0172 for its computed
                    ' amount, mirroring the J014x section.
                    Dim w_J0171 As Decimal = CDec(dr("tb1_J0171"))
                    Dim w_J0172 As Decimal = CDec(dr("tb1_J0172"))
                    Dim w_J0175 As Decimal = CDec(dr("tb1_J0175"))
                    Dim w_J0176 As Decimal = CDec(dr("tb1_J0176"))
                    Dim w_J0177 As Decimal = CDec(dr("tb1_J0177"))


                    'ワークデータを計算
                    Dim w_RITU As Decimal = _common.Round(Refer2("基礎率", "率", "年度 = '" & w_NENDO & "' And 区分コード = 13", ""), 8, enmRoundType.ROUND_OFF)


                    ' Net amount of the first section. For example, J0011 = 1000 and J0015 = 50
                    ' give 950, which is stored in J0018 and counted in w_O410.
                    Dim w_OL2 As Decimal = w_J0011 - w_J0015
                    ' Unlike w_OL5 and w_OL7, this section takes J0012 as it is, with no 8/10
                    ' factor.
                    Dim w_OL1 As Decimal = w_J0012 + w_J0017

                    ' Net amount of the J003x section. It is stored in J0038 and used as the base
                    ' of w_OL5.
                    Dim w_OL6 As Decimal = w_J0031 - w_J0035
                    ' The computed amount is 8/10 of the net amount, rounded, plus J0037. For
                    ' example, net 1000 gives 800 + J0037.
                    Dim w_OL5 As Decimal = _common.Round(w_OL6 * 8 / 10, 0, enmRoundType.ROUND_DOWN) + w_J0037

                    ' Net amount of the J005x section. It is stored in J0058 and used as the base
                    ' of w_OL7.
                    Dim w_OL8 As Decimal = w_J0051 - w_J0055
                    ' Same rule as w_OL5, applied to the J005x section.
                    Dim w_OL7 As Decimal = _common.Round(w_OL8 * 8 / 10, 0, enmRoundType.ROUND_DOWN) + w_J0057

                    ' Total of the first three sections. Net amounts and computed amounts are
                    ' summed separately, and the two JISY08KF732 sections are placed between them
                    ' in the same order as their columns.
                    Dim w_O410 As Decimal = w_OL2 + w_J1508 + w_OL6 + w_J2508 + w_OL8
                    ' Computed-side total for the first group, in the same section order as
                    ' w_O410. For example, 300 + 10 + 800 + 20 + 400 = 1530, which is stored in
                    ' J0062.
                    Dim w_O10 As Decimal = w_OL1 + w_J1509 + w_OL5 + w_J2509 + w_OL7

                    ' Net amounts of the second group's three sections, each its x1 column minus
                    ' its x5 column. They are stored in J0078, J0098 and J0118.
                    Dim w_O110 As Decimal = w_J0071 - w_J0075
                    ' In this group the computed amount is the x2 column taken as it is, so w_O1,
                    ' w_O2 and w_O9 are plain copies of J0072, J0092 and J0112.
                    Dim w_O1 As Decimal = w_J0072
                    Dim w_O111 As Decimal = w_J0091 - w_J0095
                    Dim w_O2 As Decimal = w_J0092

                    Dim w_O813 As Decimal = w_J0111 - w_J0115
                    Dim w_O9 As Decimal = w_J0112

                    ' Total of the second group, built the same way as w_O410/w_O10 but without
                    ' the 8/10 factor. Its computed side takes J0072, J0092 and J0112 as they are.
                    Dim w_O815 As Decimal = w_O110 + w_J3508 + w_O111 + w_J4508 + w_O813
                    ' Computed-side total for the second group. For example, 500 + 5 + 400 + 5 +
                    ' 300 = 1210, which is stored in J0122.
                    Dim w_O11 As Decimal = w_O1 + w_J3509 + w_O2 + w_J4509 + w_O9

                    ' Net amount of the J013x section. It is stored in J0138 and used as the base
                    ' of w_O1008.
                    Dim w_O1012 As Decimal = w_J0131 - w_J0135
                    ' The 8/10 part and the rate part are each rounded on their own and then
                    ' added. With w_O1012 = 1234, the first part is 987.2 before rounding.
                    Dim w_O1008 As Decimal = _common.Round(w_O1012 * 8 / 10, 0, enmRoundType.ROUND_DOWN) + _common.Round(w_O1012 * w_RITU, 0, enmRoundType.ROUND_DOWN)
                    ' Net amount of the J014x section, stored in J0148.
                    Dim w_O1016 As Decimal = w_J0141 - w_J0145
                    ' Computed amount of J014x: J0142 plus J0147, with no rate applied. For
                    ' example, 600 + 40 = 640.
                    Dim w_O1014 As Decimal = w_J0142 + w_J0147

                    ' Third group total: the J013x and J014x sections added side by side, net
                    ' amounts to net and computed amounts to computed.
                    Dim w_O1021 As Decimal = w_O1012 + w_O1016
                    ' Computed-side total of the third group. It is stored in J0152 next to the
                    ' net total in J0151.
                    Dim w_O1019 As Decimal = w_O1008 + w_O1014

                    ' Net amount of the J016x section. It is stored in J0168 and used as the base
                    ' of w_O1108.
                    Dim w_O1111 As Decimal = w_J0161 - w_J0165
                    ' 0.8 is a Double literal, so this rate and the product are computed as Double
                    ' rather than Decimal. The rate is also applied once to the whole amount,
                    ' whereas w_O1008 rounds its two parts separately and adds them. The two
                    ' results can differ, so do not merge the two formulas.
                    Dim w_O1108 As Decimal = _common.Round(w_O1111 * (0.8 + w_RITU), 0, enmRoundType.ROUND_DOWN)
                    ' Net amount of the J017x section, stored in J0178.
                    Dim w_O1113 As Decimal = w_J0171 - w_J0175
                    ' Computed amount of J017x, with the same shape as w_O1014. For example, 600 +
                    ' 40 = 640, which is stored in J0179.
                    Dim w_O1112 As Decimal = w_J0172 + w_J0177

                    ' Fourth group total, made from the J016x and J017x sections in the same way.
                    Dim w_O1121 As Decimal = w_O1111 + w_O1113
                    ' Computed-side total of the fourth group, stored in J0182 beside the net
                    ' total in J0181.
                    Dim w_O1119 As Decimal = w_O1108 + w_O1112

                    ' Grand totals over all four groups. These feed J0191/J0192 and the ratio in
                    ' J0193.
                    Dim w_O1311 As Decimal = w_O410 + w_O815 + w_O1021 + w_O1121
                    ' Grand computed amount, the sum of the four computed-side totals. It is the
                    ' numerator of the J0193 ratio.
                    Dim w_O1309 As Decimal = w_O10 + w_O11 + w_O1019 + w_O1119

                    ' Set in both branches below. It holds the ratio that is written to J0193.
                    Dim w_O1315 As Decimal

                    ' Decimal division by zero throws, so a zero grand total stores a ratio of 0
                    ' instead of failing the whole run.
                    If w_O1311 = 0 Then
                        ' A zero grand net amount gives a ratio of 0 even when the grand computed
                        ' amount is not zero.
                        w_O1315 = 0
                    Else
                        ' The ratio is the grand computed amount over the grand net amount. For
                        ' example, 750 / 1000 gives 0.75, kept to the precision given to Round.
                        w_O1315 = _common.Round(w_O1309 / w_O1311, 8, enmRoundType.ROUND_OFF)
                    End If

                    'データを更新

                    '　更新項目設定
                    Dim resSQL As String = "UPDATE JISY08K7 SET "
                    ' J0001 receives the rounded 基礎率 rate used for this row. Like the other
                    ' computed values, it is written as unquoted number text from ToString.
                    resSQL &= " J0001 =  " & w_RITU.ToString
                    ' The remainder column is the first column minus the other three. For example,
                    ' 1000 − 700 − 100 − 50 = 150. Every section's x3 column follows this pattern.
                    resSQL &= ",J0013 =  " & (w_J0011 - w_J0012 - w_J0015 - w_J0016).ToString
                    ' Each section stores its net amount in the x8 column and its computed amount
                    ' in the x9 column. J0018 and J0019 are the first section's pair.
                    resSQL &= ",J0018 =  " & w_OL2.ToString
                    resSQL &= ",J0019 =  " & w_OL1.ToString
                    ' Columns 01–06 are copied from the matching JISY08KF732 row with the same
                    ' year, prefecture, insurer and section code. They are not used in any total
                    ' here.
                    resSQL &= ",J0021 =  " & Refer2("JISY08KF732", "J1501", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " _
                                           & "TCD" & " = " & dr("tb1_TCD") & " And " _
                                           & "HCD" & " = " & dr("tb1_HCD") & " And " _
                                           & "KBN" & " = '" & w_KBN & "'", "")
                    ' Each copied column runs its own Refer2 query with the same key. One row
                    ' therefore issues six lookups here, on top of the two already made for J1508
                    ' and J1509.
                    resSQL &= ",J0022 =  " & Refer2("JISY08KF732", "J1502", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " _
                                           & "TCD" & " = " & dr("tb1_TCD") & " And " _
                                           & "HCD" & " = " & dr("tb1_HCD") & " And " _
                                           & "KBN" & " = '" & w_KBN & "'", "")
                    resSQL &= ",J0023 =  " & Refer2("JISY08KF732", "J1503", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " _
                                           & "TCD" & " = " & dr("tb1_TCD") & " And " _
                                           & "HCD" & " = " & dr("tb1_HCD") & " And " _
                                           & "KBN" & " = '" & w_KBN & "'", "")
                    ' The destination skips J0024, so source column J1504 lands in J0025, and
                    ' J1505/J1506 land in J0026/J0027.
                    resSQL &= ",J0025 =  " & Refer2("JISY08KF732", "J1504", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " _
                                           & "TCD" & " = " & dr("tb1_TCD") & " And " _
                                           & "HCD" & " = " & dr("tb1_HCD") & " And " _
                                           & "KBN" & " = '" & w_KBN & "'", "")
                    resSQL &= ",J0026 =  " & Refer2("JISY08KF732", "J1505", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " _
                                           & "TCD" & " = " & dr("tb1_TCD") & " And " _
                                           & "HCD" & " = " & dr("tb1_HCD") & " And " _
                                           & "KBN" & " = '" & w_KBN & "'", "")
                    resSQL &= ",J0027 =  " & Refer2("JISY08KF732", "J1506", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " _
                                           & "TCD" & " = " & dr("tb1_TCD") & " And " _
                                           & "HCD" & " = " & dr("tb1_HCD") & " And " _
                                           & "KBN" & " = '" & w_KBN & "'", "")
                    ' J0028 holds the value counted on the net side (w_O410), and J0029 holds the
                    ' one counted on the computed side (w_O10).
                    resSQL &= ",J0028 =  " & w_J1508.ToString
                    resSQL &= ",J0029 =  " & w_J1509.ToString
                    ' Remainder for J003x. For example, 1000 − 600 − 100 − 20 = 280.
                    resSQL &= ",J0033 =  " & (w_J0031 - w_J0032 - w_J0035 - w_J0036).ToString
                    resSQL &= ",J0038 =  " & w_OL6.ToString
                    ' With a net amount of 1000 and J0037 = 15, w_OL5 is 800 + 15 = 815.
                    resSQL &= ",J0039 =  " & w_OL5.ToString
                    ' The second section's copies follow the same layout: J2501–J2506 go into
                    ' J0041–J0047, skipping J0044.
                    resSQL &= ",J0041 =  " & Refer2("JISY08KF732", "J2501", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " _
                                           & "TCD" & " = " & dr("tb1_TCD") & " And " _
                                           & "HCD" & " = " & dr("tb1_HCD") & " And " _
                                           & "KBN" & " = '" & w_KBN & "'", "")
                    resSQL &= ",J0042 =  " & Refer2("JISY08KF732", "J2502", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " _
                                           & "TCD" & " = " & dr("tb1_TCD") & " And " _
                                           & "HCD" & " = " & dr("tb1_HCD") & " And " _
                                           & "KBN" & " = '" & w_KBN & "'", "")
                    resSQL &= ",J0043 =  " & Refer2("JISY08KF732", "J2503", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " _
                                           & "TCD" & " = " & dr("tb1_TCD") & " And " _
                                           & "HCD" & " = " & dr("tb1_HCD") & " And " _
                                           & "KBN" & " = '" & w_KBN & "'", "")
                    resSQL &= ",J0045 =  " & Refer2("JISY08KF732", "J2504", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " _
                                           & "TCD" & " = " & dr("tb1_TCD") & " And " _
                                           & "HCD" & " = " & dr("tb1_HCD") & " And " _
                                           & "KBN" & " = '" & w_KBN & "'", "")
                    resSQL &= ",J0046 =  " & Refer2("JISY08KF732", "J2505", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " _
                                           & "TCD" & " = " & dr("tb1_TCD") & " And " _
                                           & "HCD" & " = " & dr("tb1_HCD") & " And " _
                                           & "KBN" & " = '" & w_KBN & "'", "")
                    resSQL &= ",J0047 =  " & Refer2("JISY08KF732", "J2506", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " _
                                           & "TCD" & " = " & dr("tb1_TCD") & " And " _
                                           & "HCD" & " = " & dr("tb1_HCD") & " And " _
                                           & "KBN" & " = '" & w_KBN & "'", "")
                    ' Stored net-side and computed-side values of the second JISY08KF732 section,
                    ' matching their places in w_O410 and w_O10.
                    resSQL &= ",J0048 =  " & w_J2508.ToString
                    resSQL &= ",J0049 =  " & w_J2509.ToString
                    resSQL &= ",J0053 =  " & (w_J0051 - w_J0052 - w_J0055 - w_J0056).ToString
                    resSQL &= ",J0058 =  " & w_OL8.ToString
                    resSQL &= ",J0059 =  " & w_OL7.ToString
                    ' First group totals: J0061 is the net total and J0062 is the computed total.
                    resSQL &= ",J0061 =  " & w_O410.ToString
                    resSQL &= ",J0062 =  " & w_O10.ToString
                    ' J0063 and J0123 are reset to 0 on every run, whatever they held before.
                    resSQL &= ",J0063 =  " & "0"
                    ' Remainder for J007x. J0072 is subtracted here even though it is also the
                    ' whole computed amount w_O1.
                    resSQL &= ",J0073 =  " & (w_J0071 - w_J0072 - w_J0075 - w_J0076).ToString
                    resSQL &= ",J0078 =  " & w_O110.ToString
                    resSQL &= ",J0079 =  " & w_O1.ToString
                    ' For the third and fourth JISY08KF732 sections only five columns are copied.
                    ' Columns 01–05 go into the x1, x2, x3, x5 and x6 positions, and there is no
                    ' 06 copy into an x7 column.
                    resSQL &= ",J0081 =  " & Refer2("JISY08KF732", "J3501", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " _
                                           & "TCD" & " = " & dr("tb1_TCD") & " And " _
                                           & "HCD" & " = " & dr("tb1_HCD") & " And " _
                                           & "KBN" & " = '" & w_KBN & "'", "")
                    resSQL &= ",J0082 =  " & Refer2("JISY08KF732", "J3502", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " _
                                           & "TCD" & " = " & dr("tb1_TCD") & " And " _
                                           & "HCD" & " = " & dr("tb1_HCD") & " And " _
                                           & "KBN" & " = '" & w_KBN & "'", "")
                    resSQL &= ",J0083 =  " & Refer2("JISY08KF732", "J3503", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " _
                                           & "TCD" & " = " & dr("tb1_TCD") & " And " _
                                           & "HCD" & " = " & dr("tb1_HCD") & " And " _
                                           & "KBN" & " = '" & w_KBN & "'", "")
                    resSQL &= ",J0085 =  " & Refer2("JISY08KF732", "J3504", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " _
                                           & "TCD" & " = " & dr("tb1_TCD") & " And " _
                                           & "HCD" & " = " & dr("tb1_HCD") & " And " _
                                           & "KBN" & " = '" & w_KBN & "'", "")
                    resSQL &= ",J0086 =  " & Refer2("JISY08KF732", "J3505", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " _
                                           & "TCD" & " = " & dr("tb1_TCD") & " And " _
                                           & "HCD" & " = " & dr("tb1_HCD") & " And " _
                                           & "KBN" & " = '" & w_KBN & "'", "")
                    ' J0088/J0089 hold the values counted in w_O815 and w_O11.
                    resSQL &= ",J0088 =  " & w_J3508.ToString
                    resSQL &= ",J0089 =  " & w_J3509.ToString
                    ' Remainder for J009x. For example, 800 − 400 − 100 − 50 = 250.
                    resSQL &= ",J0093 =  " & (w_J0091 - w_J0092 - w_J0095 - w_J0096).ToString
                    resSQL &= ",J0098 =  " & w_O111.ToString
                    resSQL &= ",J0099 =  " & w_O2.ToString
                    ' The fourth section uses the same five-column copy: J4501–J4505 go into
                    ' J0101–J0106, without J0104.
                    resSQL &= ",J0101 =  " & Refer2("JISY08KF732", "J4501", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " _
                                           & "TCD" & " = " & dr("tb1_TCD") & " And " _
                                           & "HCD" & " = " & dr("tb1_HCD") & " And " _
                                           & "KBN" & " = '" & w_KBN & "'", "")
                    resSQL &= ",J0102 =  " & Refer2("JISY08KF732", "J4502", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " _
                                           & "TCD" & " = " & dr("tb1_TCD") & " And " _
                                           & "HCD" & " = " & dr("tb1_HCD") & " And " _
                                           & "KBN" & " = '" & w_KBN & "'", "")
                    resSQL &= ",J0103 =  " & Refer2("JISY08KF732", "J4503", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " _
                                           & "TCD" & " = " & dr("tb1_TCD") & " And " _
                                           & "HCD" & " = " & dr("tb1_HCD") & " And " _
                                           & "KBN" & " = '" & w_KBN & "'", "")
                    resSQL &= ",J0105 =  " & Refer2("JISY08KF732", "J4504", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " _
                                           & "TCD" & " = " & dr("tb1_TCD") & " And " _
                                           & "HCD" & " = " & dr("tb1_HCD") & " And " _
                                           & "KBN" & " = '" & w_KBN & "'", "")
                    resSQL &= ",J0106 =  " & Refer2("JISY08KF732", "J4505", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " _
                                           & "TCD" & " = " & dr("tb1_TCD") & " And " _
                                           & "HCD" & " = " & dr("tb1_HCD") & " And " _
                                           & "KBN" & " = '" & w_KBN & "'", "")
                    resSQL &= ",J0108 =  " & w_J4508.ToString
                    resSQL &= ",J0109 =  " & w_J4509.ToString
                    resSQL &= ",J0113 =  " & (w_J0111 - w_J0112 - w_J0115 - w_J0116).ToString
                    resSQL &= ",J0118 =  " & w_O813.ToString
                    resSQL &= ",J0119 =  " & w_O9.ToString
                    ' Second group totals: J0121 is the net total and J0122 is the computed total.
                    resSQL &= ",J0121 =  " & w_O815.ToString
                    resSQL &= ",J0122 =  " & w_O11.ToString
                    resSQL &= ",J0123 =  " & "0"
                    ' J013x remainder, followed by its net amount in J0138 and its rate-based
                    ' computed amount in J0139.
                    resSQL &= ",J0133 =  " & (w_J0131 - w_J0132 - w_J0135 - w_J0136).ToString
                    resSQL &= ",J0138 =  " & w_O1012.ToString
                    resSQL &= ",J0139 =  " & w_O1008.ToString
                    resSQL &= ",J0143 =  " & (w_J0141 - w_J0142 - w_J0145 - w_J0146).ToString
                    resSQL &= ",J0148 =  " & w_O1016.ToString
                    resSQL &= ",J0149 =  " & w_O1014.ToString
                    ' Third group totals: J0151 is the net total and J0152 is the computed total.
                    resSQL &= ",J0151 =  " & w_O1021.ToString
                    resSQL &= ",J0152 =  " & w_O1019.ToString
                    ' J016x remainder, followed by its net amount and the Double-based computed
                    ' amount w_O1108.
                    resSQL &= ",J0163 =  " & (w_J0161 - w_J0162 - w_J0165 - w_J0166).ToString
                    resSQL &= ",J0168 =  " & w_O1111.ToString
                    resSQL &= ",J0169 =  " & w_O1108.ToString
                    resSQL &= ",J0173 =  " & (w_J0171 - w_J0172 - w_J0175 - w_J0176).ToString
                    resSQL &= ",J0178 =  " & w_O1113.ToString
                    resSQL &= ",J0179 =  " & w_O1112.ToString
                    ' Fourth group totals, J0181 for net and J0182 for computed.
                    resSQL &= ",J0181 =  " & w_O1121.ToString
                    resSQL &= ",J0182 =  " & w_O1119.ToString
                    ' Grand totals and their ratio. J0193 is 0 whenever J0191 is 0.
                    resSQL &= ",J0191 =  " & w_O1311.ToString
                    resSQL &= ",J0192 =  " & w_O1309.ToString
                    resSQL &= ",J0193 =  " & w_O1315.ToString

                    'キー条件追加
                    resSQL += " where PKSEQ = " & dr("tb1_PKSEQ") & ";"
                    ' Runs one UPDATE per selected row through ExecuteSql, separately from the
                    ' reader that ExecuteSql2 opened. The loop reads the next row only after this
                    ' call returns.
                    _database.ExecuteSql(resSQL)
                Loop
            End If
            ' This is reached only after every selected row has been written. An empty result also
            ' reaches it and returns True.
            result = True
        Catch ex As Exception
            ' The method name is prefixed to the message, and the original exception is kept as
            ' the inner exception. Because every failure is rethrown, this function never returns
            ' False.
            Throw New Exception("J070323更 " & ex.Message, ex)
        Finally
            ' Disposes the reader on success and on error. When ExecuteSql2 failed, dr is Nothing
            ' and nothing is released.
            If dr IsNot Nothing Then dr.Dispose()
        End Try

        ' Reached only on success, because the Catch always throws. The value is therefore True
        ' here.
        Return result

    End Function

End Class
