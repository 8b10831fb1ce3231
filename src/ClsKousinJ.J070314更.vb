Partial Public Class ClsKousinJ

    ''' <summary>
    ''' J070314更新
    ''' </summary>
    ''' <param name="gikbn1">0:当保険者のみ 1:選択された保険者</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function J070314更(ByVal gikbn1 As Integer) As Boolean
        ' Recomputes the derived columns of each selected JISY08K7 row and writes them back one
        ' row at a time. Some figures come from JISY08KF732 and the rate comes from 基礎率.
        Dim Jdr As Odbc.OdbcDataReader = Nothing
        ' strSQL holds the single selection query, built once before the loop. strUPDATE is
        ' rebuilt from scratch for every row read, starting again with the UPDATE keyword, so no
        ' text carries over from one row to the next.
        Dim strSQL As String
        Dim strUPDATE As String

        '読込値----------------------------------
        Dim wkJ0011 As Decimal
        ' These are declared outside the loop, but every read value is assigned again on each pass
        ' before it is used. A row therefore never sees a figure left over from the previous row,
        ' and the same holds for the calculated values further down.
        Dim wkJ0012 As Decimal
        Dim wkJ0015 As Decimal
        Dim wkJ0016 As Decimal
        Dim wkJ0017 As Decimal
        ' These column 8 and 9 figures are not columns of JISY08K7. The 1508/1509 and 2508/2509
        ' pairs feed the J0061/J0062 subtotal, and the 3508/3509 and 4508/4509 pairs feed
        ' J0121/J0122.
        Dim wkJ1508 As Decimal
        Dim wkJ1509 As Decimal
        Dim wkJ0031 As Decimal
        Dim wkJ0032 As Decimal
        Dim wkJ0035 As Decimal
        Dim wkJ0036 As Decimal
        Dim wkJ0037 As Decimal
        Dim wkJ2508 As Decimal
        Dim wkJ2509 As Decimal
        Dim wkJ0051 As Decimal
        Dim wkJ0052 As Decimal
        Dim wkJ0055 As Decimal
        Dim wkJ0056 As Decimal
        Dim wkJ0057 As Decimal
        Dim wkJ0071 As Decimal
        Dim wkJ0072 As Decimal
        Dim wkJ0075 As Decimal
        Dim wkJ0076 As Decimal
        Dim wkJ3508 As Decimal
        Dim wkJ3509 As Decimal
        Dim wkJ0091 As Decimal
        Dim wkJ0092 As Decimal
        Dim wkJ0095 As Decimal
        Dim wkJ0096 As Decimal
        Dim wkJ4508 As Decimal
        Dim wkJ4509 As Decimal
        Dim wkJ0111 As Decimal
        Dim wkJ0112 As Decimal
        Dim wkJ0115 As Decimal
        Dim wkJ0116 As Decimal
        Dim wkJ0131 As Decimal
        Dim wkJ0132 As Decimal
        Dim wkJ0135 As Decimal
        Dim wkJ0136 As Decimal
        Dim wkJ0141 As Decimal
        Dim wkJ0142 As Decimal
        Dim wkJ0145 As Decimal
        Dim wkJ0146 As Decimal
        Dim wkJ0147 As Decimal
        Dim wkJ0161 As Decimal
        Dim wkJ0162 As Decimal
        Dim wkJ0165 As Decimal
        Dim wkJ0166 As Decimal
        Dim wkJ0171 As Decimal
        Dim wkJ0172 As Decimal
        Dim wkJ0175 As Decimal
        Dim wkJ0176 As Decimal
        Dim wkJ0177 As Decimal

        ' One rate is read per row, from 基礎率 with 区分コード 13. It is stored in J0001, and it is the
        ' only multiplier other than the fixed seven tenths, used in J0139 and J0169.
        Dim wk割率 As Decimal

        '算出値----------------------------------
        Dim wkJ0018 As Decimal
        ' The calculated values fall into four groups. J0018 to J0062 covers three blocks plus two
        ' JISY08KF732 pairs, and J0078 to J0122 has the same shape. J0138 to J0152 and J0168 to
        ' J0182 each cover two blocks. J0191 and J0192 then add the four subtotal pairs.
        Dim wkJ0019 As Decimal
        Dim wkJ0038 As Decimal
        Dim wkJ0039 As Decimal
        Dim wkJ0058 As Decimal
        Dim wkJ0059 As Decimal
        Dim wkJ0061 As Decimal
        Dim wkJ0062 As Decimal
        Dim wkJ0078 As Decimal
        Dim wkJ0079 As Decimal
        Dim wkJ0098 As Decimal
        Dim wkJ0099 As Decimal
        Dim wkJ0118 As Decimal
        Dim wkJ0119 As Decimal
        Dim wkJ0121 As Decimal
        Dim wkJ0122 As Decimal
        Dim wkJ0138 As Decimal
        Dim wkJ0139 As Decimal
        Dim wkJ0148 As Decimal
        Dim wkJ0149 As Decimal
        Dim wkJ0151 As Decimal
        Dim wkJ0152 As Decimal
        Dim wkJ0168 As Decimal
        Dim wkJ0169 As Decimal
        Dim wkJ0178 As Decimal
        Dim wkJ0179 As Decimal
        Dim wkJ0181 As Decimal
        Dim wkJ0182 As Decimal
        Dim wkJ0191 As Decimal
        Dim wkJ0192 As Decimal

        ' Each column is read under a tb1_ alias, and the loop looks values up by those aliases,
        ' so renaming a column here means changing the matching Jdr.Item name as well.
        strSQL = "select "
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
        ' NENDO is compared with FiscalYear as quoted text, while TCD and HCD are compared as
        ' numbers. In mode 1, a row whose TCD and HCD have no 保険者マスタ entry gets NULL from the
        ' subquery. NULL = 1 is not true, so that row is not selected.
        strSQL &= "  where tb1.NENDO =  '" & FiscalYear & "'  and  tb1.TCD =  " & PrefectureNumber.ToString & "  and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0) or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1))  and  tb1.HCD between 300 and 887  and  tb1.KBN = '7314' "

        ' The query, every lookup, every cast and every UPDATE sit in one Try. A failure on any
        ' row therefore ends the loop, and no later row is processed.
        Try

            ' The ODBC reader is forward-only, so each row's values must be taken from Jdr during
            ' that row's own pass. Nothing is kept for later rows.
            Jdr = _database.ExecuteSql2(strSQL)

            If Jdr.HasRows = True Then
                ' Read advances the reader before each pass. The first pass sees the first row,
                ' and the loop ends once the last row has been updated.
                Do Until Jdr.Read = False
                    ' NENDO is cast to Date, and that Date is later turned into text for the 基礎率
                    ' filter.
                    Dim wk条件_年度 As Date = CType(Jdr.Item("tb1_NENDO"), Date)
                    ' The filter fixes KBN at '7314', so every JISY08KF732 lookup below matches on
                    ' KBN '7314' together with this row's own NENDO, TCD and HCD.
                    Dim wk区分 As String = CType(Jdr.Item("tb1_KBN"), String)

                    ' CType of a database NULL to Decimal throws InvalidCastException, so a NULL
                    ' in any column read here stops the run with the wrapped exception.
                    wkJ0011 = CType(Jdr.Item("tb1_J0011"), Decimal)
                    wkJ0012 = CType(Jdr.Item("tb1_J0012"), Decimal)
                    wkJ0015 = CType(Jdr.Item("tb1_J0015"), Decimal)
                    wkJ0016 = CType(Jdr.Item("tb1_J0016"), Decimal)
                    wkJ0017 = CType(Jdr.Item("tb1_J0017"), Decimal)
                    ' JISY08KF732 is matched on this row's own NENDO, TCD, HCD and KBN. J1508,
                    ' J1509 and the other column 8 and 9 figures below are kept in variables
                    ' because each one is both written back (J0028, J0029 and so on) and added
                    ' into a subtotal.
                    wkJ1508 = Refer2("JISY08KF732", "J1508", "NENDO = '" & Jdr.Item("tb1_NENDO") & "' And TCD = " & Jdr.Item("tb1_TCD") & " And HCD = " & Jdr.Item("tb1_HCD") & " And KBN = '" & wk区分 & "'", "")
                    wkJ1509 = Refer2("JISY08KF732", "J1509", "NENDO = '" & Jdr.Item("tb1_NENDO") & "' And TCD = " & Jdr.Item("tb1_TCD") & " And HCD = " & Jdr.Item("tb1_HCD") & " And KBN = '" & wk区分 & "'", "")
                    ' The J0031 block reads columns 1, 2, 5, 6 and 7. Column 7 is added to the
                    ' seventy percent share in J0039, and the J0051 block reads the same set for
                    ' J0059.
                    wkJ0031 = CType(Jdr.Item("tb1_J0031"), Decimal)
                    wkJ0032 = CType(Jdr.Item("tb1_J0032"), Decimal)
                    wkJ0035 = CType(Jdr.Item("tb1_J0035"), Decimal)
                    wkJ0036 = CType(Jdr.Item("tb1_J0036"), Decimal)
                    wkJ0037 = CType(Jdr.Item("tb1_J0037"), Decimal)
                    wkJ2508 = Refer2("JISY08KF732", "J2508", "NENDO = '" & Jdr.Item("tb1_NENDO") & "' And TCD = " & Jdr.Item("tb1_TCD") & " And HCD = " & Jdr.Item("tb1_HCD") & " And KBN = '" & wk区分 & "'", "")
                    wkJ2509 = Refer2("JISY08KF732", "J2509", "NENDO = '" & Jdr.Item("tb1_NENDO") & "' And TCD = " & Jdr.Item("tb1_TCD") & " And HCD = " & Jdr.Item("tb1_HCD") & " And KBN = '" & wk区分 & "'", "")
                    wkJ0051 = CType(Jdr.Item("tb1_J0051"), Decimal)
                    wkJ0052 = CType(Jdr.Item("tb1_J0052"), Decimal)
                    wkJ0055 = CType(Jdr.Item("tb1_J0055"), Decimal)
                    wkJ0056 = CType(Jdr.Item("tb1_J0056"), Decimal)
                    wkJ0057 = CType(Jdr.Item("tb1_J0057"), Decimal)
                    ' No column 7 is read for the J0071, J0091 and J0111 blocks. Their column 3
                    ' still subtracts columns 2, 5 and 6.
                    wkJ0071 = CType(Jdr.Item("tb1_J0071"), Decimal)
                    wkJ0072 = CType(Jdr.Item("tb1_J0072"), Decimal)
                    wkJ0075 = CType(Jdr.Item("tb1_J0075"), Decimal)
                    wkJ0076 = CType(Jdr.Item("tb1_J0076"), Decimal)
                    wkJ3508 = Refer2("JISY08KF732", "J3508", "NENDO = '" & Jdr.Item("tb1_NENDO") & "' And TCD = " & Jdr.Item("tb1_TCD") & " And HCD = " & Jdr.Item("tb1_HCD") & " And KBN = '" & wk区分 & "'", "")
                    wkJ3509 = Refer2("JISY08KF732", "J3509", "NENDO = '" & Jdr.Item("tb1_NENDO") & "' And TCD = " & Jdr.Item("tb1_TCD") & " And HCD = " & Jdr.Item("tb1_HCD") & " And KBN = '" & wk区分 & "'", "")
                    wkJ0091 = CType(Jdr.Item("tb1_J0091"), Decimal)
                    wkJ0092 = CType(Jdr.Item("tb1_J0092"), Decimal)
                    wkJ0095 = CType(Jdr.Item("tb1_J0095"), Decimal)
                    wkJ0096 = CType(Jdr.Item("tb1_J0096"), Decimal)
                    wkJ4508 = Refer2("JISY08KF732", "J4508", "NENDO = '" & Jdr.Item("tb1_NENDO") & "' And TCD = " & Jdr.Item("tb1_TCD") & " And HCD = " & Jdr.Item("tb1_HCD") & " And KBN = '" & wk区分 & "'", "")
                    wkJ4509 = Refer2("JISY08KF732", "J4509", "NENDO = '" & Jdr.Item("tb1_NENDO") & "' And TCD = " & Jdr.Item("tb1_TCD") & " And HCD = " & Jdr.Item("tb1_HCD") & " And KBN = '" & wk区分 & "'", "")
                    wkJ0111 = CType(Jdr.Item("tb1_J0111"), Decimal)
                    wkJ0112 = CType(Jdr.Item("tb1_J0112"), Decimal)
                    wkJ0115 = CType(Jdr.Item("tb1_J0115"), Decimal)
                    wkJ0116 = CType(Jdr.Item("tb1_J0116"), Decimal)
                    ' The J0131 and J0161 blocks read no column 7, because their share comes from
                    ' wk割率 instead. The J0141 and J0171 blocks do read column 7 and add it to
                    ' column 2, in the same way as J0019.
                    wkJ0131 = CType(Jdr.Item("tb1_J0131"), Decimal)
                    wkJ0132 = CType(Jdr.Item("tb1_J0132"), Decimal)
                    wkJ0135 = CType(Jdr.Item("tb1_J0135"), Decimal)
                    wkJ0136 = CType(Jdr.Item("tb1_J0136"), Decimal)
                    wkJ0141 = CType(Jdr.Item("tb1_J0141"), Decimal)
                    wkJ0142 = CType(Jdr.Item("tb1_J0142"), Decimal)
                    wkJ0145 = CType(Jdr.Item("tb1_J0145"), Decimal)
                    wkJ0146 = CType(Jdr.Item("tb1_J0146"), Decimal)
                    wkJ0147 = CType(Jdr.Item("tb1_J0147"), Decimal)
                    wkJ0161 = CType(Jdr.Item("tb1_J0161"), Decimal)
                    wkJ0162 = CType(Jdr.Item("tb1_J0162"), Decimal)
                    wkJ0165 = CType(Jdr.Item("tb1_J0165"), Decimal)
                    wkJ0166 = CType(Jdr.Item("tb1_J0166"), Decimal)
                    wkJ0171 = CType(Jdr.Item("tb1_J0171"), Decimal)
                    wkJ0172 = CType(Jdr.Item("tb1_J0172"), Decimal)
                    wkJ0175 = CType(Jdr.Item("tb1_J0175"), Decimal)
                    wkJ0176 = CType(Jdr.Item("tb1_J0176"), Decimal)
                    wkJ0177 = CType(Jdr.Item("tb1_J0177"), Decimal)

                    ' Every selected row has NENDO = FiscalYear, so each row looks up the same
                    ' 区分コード 13 rate. The rate is written to J0001 and feeds J0139 and J0169.
                    wk割率 = Refer2("基礎率", "率", "年度 = '" & wk条件_年度 & "' And 区分コード = 13", "")

                    ' Each block follows one pattern: column 8 is column 1 minus column 5, and
                    ' column 9 is that block's share figure.
                    wkJ0018 = wkJ0011 - wkJ0015
                    ' Column 9 here is column 2 plus column 7, with no share calculation. J0149
                    ' and J0179 use the same rule. For example, J0012 = 700 and J0017 = 30 give
                    ' 730.
                    wkJ0019 = wkJ0012 + wkJ0017
                    wkJ0038 = wkJ0031 - wkJ0035
                    ' This is the 70 % share of the J0038 difference, made whole by _common.Round
                    ' with mode 1, plus J0037. J0038 = 1000 gives 700 + J0037. J0059 follows the
                    ' same rule.
                    wkJ0039 = _common.Round(wkJ0038 * 7 / 10, 0, enmRoundType.ROUND_DOWN) + wkJ0037
                    ' With J0051 = 2500 and J0055 = 500, J0058 is 2000. 2000 * 7 / 10 is already
                    ' whole at 1400, so with J0057 = 50, J0059 becomes 1450.
                    wkJ0058 = wkJ0051 - wkJ0055
                    wkJ0059 = _common.Round(wkJ0058 * 7 / 10, 0, enmRoundType.ROUND_DOWN) + wkJ0057
                    ' This must come after J0018, J0038 and J0058 are set. It mixes this row's
                    ' differences with the JISY08KF732 figures, and J0062 does the same with the
                    ' share columns.
                    wkJ0061 = wkJ0018 + wkJ1508 + wkJ0038 + wkJ2508 + wkJ0058
                    ' J0018 = 100, J1508 = 20, J0038 = 300, J2508 = 40 and J0058 = 500 give J0061
                    ' = 960. J0062 adds values that were already rounded, so no further rounding
                    ' is applied to it.
                    wkJ0062 = wkJ0019 + wkJ1509 + wkJ0039 + wkJ2509 + wkJ0059
                    wkJ0078 = wkJ0071 - wkJ0075
                    ' The J0071, J0091 and J0111 blocks have no 70 % share: their column 9 is a
                    ' copy of column 2.
                    wkJ0079 = wkJ0072
                    wkJ0098 = wkJ0091 - wkJ0095
                    wkJ0099 = wkJ0092
                    wkJ0118 = wkJ0111 - wkJ0115
                    wkJ0119 = wkJ0112
                    ' J0121 adds the differences of the J0071, J0091 and J0111 blocks to J3508 and
                    ' J4508. For example, 10 + 5 + 20 + 5 + 60 gives 100. J0122 adds the copied
                    ' column 2 values to J3509 and J4509.
                    wkJ0121 = wkJ0078 + wkJ3508 + wkJ0098 + wkJ4508 + wkJ0118
                    wkJ0122 = wkJ0079 + wkJ3509 + wkJ0099 + wkJ4509 + wkJ0119
                    ' J0138 is the base for the J0139 share that uses the rate.
                    wkJ0138 = wkJ0131 - wkJ0135
                    ' The 70 % share and the wk割率 share are rounded separately and then added.
                    ' With J0138 = 5 and a rate of 0.1 the parts are 3.5 and 0.5, each rounded on
                    ' its own. The result can differ by one from rounding their sum of 4.0 once,
                    ' as J0169 does.
                    wkJ0139 = _common.Round(wkJ0138 * 7 / 10, 0, enmRoundType.ROUND_DOWN) + _common.Round(wkJ0138 * wk割率, 0, enmRoundType.ROUND_DOWN)
                    ' J0148 and J0149 follow the same pattern as J0018 and J0019: column 1 minus
                    ' column 5, and column 2 plus column 7.
                    wkJ0148 = wkJ0141 - wkJ0145
                    wkJ0149 = wkJ0142 + wkJ0147
                    ' J0151 and J0152 add only the J0131 and J0141 blocks. No JISY08KF732 figure
                    ' enters this subtotal, or J0181 and J0182 either.
                    wkJ0151 = wkJ0138 + wkJ0148
                    wkJ0152 = wkJ0139 + wkJ0149
                    ' J0168 is the only base for J0169, where both shares are taken together.
                    wkJ0168 = wkJ0161 - wkJ0165
                    ' 0.7 is a Double literal, so 0.7 + wk割率 and the product are Double values
                    ' before rounding, while the other shares here use Decimal. Unlike J0139, the
                    ' 70 % share and the rate share are rounded together, once.
                    wkJ0169 = _common.Round(wkJ0168 * (0.7 + wk割率), 0, enmRoundType.ROUND_DOWN)
                    wkJ0178 = wkJ0171 - wkJ0175
                    wkJ0179 = wkJ0172 + wkJ0177
                    ' J0168 = 400 and J0178 = 100 give J0181 = 500. J0182 adds the two column 9
                    ' figures in the same way.
                    wkJ0181 = wkJ0168 + wkJ0178
                    wkJ0182 = wkJ0169 + wkJ0179
                    ' The grand totals must follow all four subtotal pairs: J0061/J0062,
                    ' J0121/J0122, J0151/J0152 and J0181/J0182.
                    wkJ0191 = wkJ0061 + wkJ0121 + wkJ0151 + wkJ0181
                    wkJ0192 = wkJ0062 + wkJ0122 + wkJ0152 + wkJ0182

                    ' The statement is built by concatenating each value's string form. J0001
                    ' comes first with no leading comma, and every later column starts with one,
                    ' so any added column must keep that comma.
                    strUPDATE = "UPDATE JISY08K7 SET "
                    ' J0001 receives the rate itself, replacing whatever the row held before, so
                    ' the stored rate is the one that produced the J0139 and J0169 written in this
                    ' same statement.
                    strUPDATE &= " J0001 =  " & wk割率
                    ' This is computed only for the UPDATE. J0011 = 1000, J0012 = 700, J0015 = 100
                    ' and J0016 = 50 give 150. J0033, J0053 and the other column 3 figures follow
                    ' the same rule.
                    strUPDATE &= ",J0013 =  " & (wkJ0011 - wkJ0012 - wkJ0015 - wkJ0016)
                    strUPDATE &= ",J0018 =  " & wkJ0018
                    strUPDATE &= ",J0019 =  " & wkJ0019
                    ' J0021 to J0027, J0041 to J0047, J0081 to J0086 and J0101 to J0106 are copied
                    ' from JISY08KF732 while the statement is built. Each is a separate Refer2
                    ' lookup, so one row costs 30 such lookups plus the rate.
                    strUPDATE &= ",J0021 =  " & Refer2("JISY08KF732", "J1501", "NENDO = '" & Jdr.Item("tb1_NENDO") & "' And TCD = " & Jdr.Item("tb1_TCD") & " And HCD = " & Jdr.Item("tb1_HCD") & " And KBN = '" & wk区分 & "'", "")
                    strUPDATE &= ",J0022 =  " & Refer2("JISY08KF732", "J1502", "NENDO = '" & Jdr.Item("tb1_NENDO") & "' And TCD = " & Jdr.Item("tb1_TCD") & " And HCD = " & Jdr.Item("tb1_HCD") & " And KBN = '" & wk区分 & "'", "")
                    strUPDATE &= ",J0023 =  " & Refer2("JISY08KF732", "J1503", "NENDO = '" & Jdr.Item("tb1_NENDO") & "' And TCD = " & Jdr.Item("tb1_TCD") & " And HCD = " & Jdr.Item("tb1_HCD") & " And KBN = '" & wk区分 & "'", "")
                    strUPDATE &= ",J0025 =  " & Refer2("JISY08KF732", "J1504", "NENDO = '" & Jdr.Item("tb1_NENDO") & "' And TCD = " & Jdr.Item("tb1_TCD") & " And HCD = " & Jdr.Item("tb1_HCD") & " And KBN = '" & wk区分 & "'", "")
                    strUPDATE &= ",J0026 =  " & Refer2("JISY08KF732", "J1505", "NENDO = '" & Jdr.Item("tb1_NENDO") & "' And TCD = " & Jdr.Item("tb1_TCD") & " And HCD = " & Jdr.Item("tb1_HCD") & " And KBN = '" & wk区分 & "'", "")
                    strUPDATE &= ",J0027 =  " & Refer2("JISY08KF732", "J1506", "NENDO = '" & Jdr.Item("tb1_NENDO") & "' And TCD = " & Jdr.Item("tb1_TCD") & " And HCD = " & Jdr.Item("tb1_HCD") & " And KBN = '" & wk区分 & "'", "")
                    ' J0028 and J0029 reuse the values already fetched for J0061 and J0062. After
                    ' the update, the stored J0061 therefore equals the stored J0018 + J0028 +
                    ' J0038 + J0048 + J0058.
                    strUPDATE &= ",J0028 =  " & wkJ1508
                    strUPDATE &= ",J0029 =  " & wkJ1509
                    ' J0033 uses the column 1 minus columns 2, 5 and 6 rule. It subtracts column 6
                    ' but not column 7, even though column 7 is added into J0039.
                    strUPDATE &= ",J0033 =  " & (wkJ0031 - wkJ0032 - wkJ0035 - wkJ0036)
                    strUPDATE &= ",J0038 =  " & wkJ0038
                    strUPDATE &= ",J0039 =  " & wkJ0039
                    strUPDATE &= ",J0041 =  " & Refer2("JISY08KF732", "J2501", "NENDO = '" & Jdr.Item("tb1_NENDO") & "' And TCD = " & Jdr.Item("tb1_TCD") & " And HCD = " & Jdr.Item("tb1_HCD") & " And KBN = '" & wk区分 & "'", "")
                    strUPDATE &= ",J0042 =  " & Refer2("JISY08KF732", "J2502", "NENDO = '" & Jdr.Item("tb1_NENDO") & "' And TCD = " & Jdr.Item("tb1_TCD") & " And HCD = " & Jdr.Item("tb1_HCD") & " And KBN = '" & wk区分 & "'", "")
                    strUPDATE &= ",J0043 =  " & Refer2("JISY08KF732", "J2503", "NENDO = '" & Jdr.Item("tb1_NENDO") & "' And TCD = " & Jdr.Item("tb1_TCD") & " And HCD = " & Jdr.Item("tb1_HCD") & " And KBN = '" & wk区分 & "'", "")
                    strUPDATE &= ",J0045 =  " & Refer2("JISY08KF732", "J2504", "NENDO = '" & Jdr.Item("tb1_NENDO") & "' And TCD = " & Jdr.Item("tb1_TCD") & " And HCD = " & Jdr.Item("tb1_HCD") & " And KBN = '" & wk区分 & "'", "")
                    strUPDATE &= ",J0046 =  " & Refer2("JISY08KF732", "J2505", "NENDO = '" & Jdr.Item("tb1_NENDO") & "' And TCD = " & Jdr.Item("tb1_TCD") & " And HCD = " & Jdr.Item("tb1_HCD") & " And KBN = '" & wk区分 & "'", "")
                    strUPDATE &= ",J0047 =  " & Refer2("JISY08KF732", "J2506", "NENDO = '" & Jdr.Item("tb1_NENDO") & "' And TCD = " & Jdr.Item("tb1_TCD") & " And HCD = " & Jdr.Item("tb1_HCD") & " And KBN = '" & wk区分 & "'", "")
                    strUPDATE &= ",J0048 =  " & wkJ2508
                    strUPDATE &= ",J0049 =  " & wkJ2509
                    strUPDATE &= ",J0053 =  " & (wkJ0051 - wkJ0052 - wkJ0055 - wkJ0056)
                    strUPDATE &= ",J0058 =  " & wkJ0058
                    strUPDATE &= ",J0059 =  " & wkJ0059
                    ' J0061 and J0062 are written from the sums above. They stay consistent with
                    ' the block columns only because all of them come from the same variables
                    ' within one row.
                    strUPDATE &= ",J0061 =  " & wkJ0061
                    strUPDATE &= ",J0062 =  " & wkJ0062
                    ' J0063 and J0123 are always written as 0.
                    strUPDATE &= ",J0063 =  " & 0
                    ' J0073, J0093 and J0113 use the same rule as J0013, even though these blocks
                    ' read no column 7.
                    strUPDATE &= ",J0073 =  " & (wkJ0071 - wkJ0072 - wkJ0075 - wkJ0076)
                    strUPDATE &= ",J0078 =  " & wkJ0078
                    strUPDATE &= ",J0079 =  " & wkJ0079
                    strUPDATE &= ",J0081 =  " & Refer2("JISY08KF732", "J3501", "NENDO = '" & Jdr.Item("tb1_NENDO") & "' And TCD = " & Jdr.Item("tb1_TCD") & " And HCD = " & Jdr.Item("tb1_HCD") & " And KBN = '" & wk区分 & "'", "")
                    strUPDATE &= ",J0082 =  " & Refer2("JISY08KF732", "J3502", "NENDO = '" & Jdr.Item("tb1_NENDO") & "' And TCD = " & Jdr.Item("tb1_TCD") & " And HCD = " & Jdr.Item("tb1_HCD") & " And KBN = '" & wk区分 & "'", "")
                    strUPDATE &= ",J0083 =  " & Refer2("JISY08KF732", "J3503", "NENDO = '" & Jdr.Item("tb1_NENDO") & "' And TCD = " & Jdr.Item("tb1_TCD") & " And HCD = " & Jdr.Item("tb1_HCD") & " And KBN = '" & wk区分 & "'", "")
                    strUPDATE &= ",J0085 =  " & Refer2("JISY08KF732", "J3504", "NENDO = '" & Jdr.Item("tb1_NENDO") & "' And TCD = " & Jdr.Item("tb1_TCD") & " And HCD = " & Jdr.Item("tb1_HCD") & " And KBN = '" & wk区分 & "'", "")
                    strUPDATE &= ",J0086 =  " & Refer2("JISY08KF732", "J3505", "NENDO = '" & Jdr.Item("tb1_NENDO") & "' And TCD = " & Jdr.Item("tb1_TCD") & " And HCD = " & Jdr.Item("tb1_HCD") & " And KBN = '" & wk区分 & "'", "")
                    ' J0088 and J0089 come from the same variables that went into J0121 and J0122,
                    ' so the stored J0121 equals the stored J0078 + J0088 + J0098 + J0108 + J0118.
                    strUPDATE &= ",J0088 =  " & wkJ3508
                    strUPDATE &= ",J0089 =  " & wkJ3509
                    strUPDATE &= ",J0093 =  " & (wkJ0091 - wkJ0092 - wkJ0095 - wkJ0096)
                    strUPDATE &= ",J0098 =  " & wkJ0098
                    strUPDATE &= ",J0099 =  " & wkJ0099
                    strUPDATE &= ",J0101 =  " & Refer2("JISY08KF732", "J4501", "NENDO = '" & Jdr.Item("tb1_NENDO") & "' And TCD = " & Jdr.Item("tb1_TCD") & " And HCD = " & Jdr.Item("tb1_HCD") & " And KBN = '" & wk区分 & "'", "")
                    strUPDATE &= ",J0102 =  " & Refer2("JISY08KF732", "J4502", "NENDO = '" & Jdr.Item("tb1_NENDO") & "' And TCD = " & Jdr.Item("tb1_TCD") & " And HCD = " & Jdr.Item("tb1_HCD") & " And KBN = '" & wk区分 & "'", "")
                    strUPDATE &= ",J0103 =  " & Refer2("JISY08KF732", "J4503", "NENDO = '" & Jdr.Item("tb1_NENDO") & "' And TCD = " & Jdr.Item("tb1_TCD") & " And HCD = " & Jdr.Item("tb1_HCD") & " And KBN = '" & wk区分 & "'", "")
                    strUPDATE &= ",J0105 =  " & Refer2("JISY08KF732", "J4504", "NENDO = '" & Jdr.Item("tb1_NENDO") & "' And TCD = " & Jdr.Item("tb1_TCD") & " And HCD = " & Jdr.Item("tb1_HCD") & " And KBN = '" & wk区分 & "'", "")
                    strUPDATE &= ",J0106 =  " & Refer2("JISY08KF732", "J4505", "NENDO = '" & Jdr.Item("tb1_NENDO") & "' And TCD = " & Jdr.Item("tb1_TCD") & " And HCD = " & Jdr.Item("tb1_HCD") & " And KBN = '" & wk区分 & "'", "")
                    strUPDATE &= ",J0108 =  " & wkJ4508
                    strUPDATE &= ",J0109 =  " & wkJ4509
                    strUPDATE &= ",J0113 =  " & (wkJ0111 - wkJ0112 - wkJ0115 - wkJ0116)
                    strUPDATE &= ",J0118 =  " & wkJ0118
                    strUPDATE &= ",J0119 =  " & wkJ0119
                    ' J0121 and J0122 are the second subtotal pair, and they feed J0191 and J0192
                    ' in this same statement.
                    strUPDATE &= ",J0121 =  " & wkJ0121
                    strUPDATE &= ",J0122 =  " & wkJ0122
                    strUPDATE &= ",J0123 =  " & 0
                    ' J0133, J0143, J0163 and J0173 follow the same rule. J0143 and J0173 subtract
                    ' column 6 but not column 7, although column 7 is added into J0149 and J0179.
                    strUPDATE &= ",J0133 =  " & (wkJ0131 - wkJ0132 - wkJ0135 - wkJ0136)
                    strUPDATE &= ",J0138 =  " & wkJ0138
                    ' J0139 is stored next to J0001. Both come from the one wk割率 lookup made for
                    ' this row.
                    strUPDATE &= ",J0139 =  " & wkJ0139
                    strUPDATE &= ",J0143 =  " & (wkJ0141 - wkJ0142 - wkJ0145 - wkJ0146)
                    strUPDATE &= ",J0148 =  " & wkJ0148
                    strUPDATE &= ",J0149 =  " & wkJ0149
                    ' J0151 equals the stored J0138 + J0148, and J0152 equals the stored J0139 +
                    ' J0149.
                    strUPDATE &= ",J0151 =  " & wkJ0151
                    strUPDATE &= ",J0152 =  " & wkJ0152
                    strUPDATE &= ",J0163 =  " & (wkJ0161 - wkJ0162 - wkJ0165 - wkJ0166)
                    strUPDATE &= ",J0168 =  " & wkJ0168
                    ' J0169 is the one written figure worked out through Double. It is already
                    ' held in the Decimal wkJ0169 by the time it is concatenated.
                    strUPDATE &= ",J0169 =  " & wkJ0169
                    strUPDATE &= ",J0173 =  " & (wkJ0171 - wkJ0172 - wkJ0175 - wkJ0176)
                    strUPDATE &= ",J0178 =  " & wkJ0178
                    strUPDATE &= ",J0179 =  " & wkJ0179
                    ' J0181 and J0182 complete the fourth subtotal pair. They add the J0161 and
                    ' J0171 blocks only.
                    strUPDATE &= ",J0181 =  " & wkJ0181
                    strUPDATE &= ",J0182 =  " & wkJ0182
                    ' The stored J0191 equals the stored J0061 + J0121 + J0151 + J0181, and J0192
                    ' equals the sum of the four matching share subtotals. J0193 is then taken
                    ' from these two.
                    strUPDATE &= ",J0191 =  " & wkJ0191
                    strUPDATE &= ",J0192 =  " & wkJ0192
                    ' When J0191 is 0 the ratio is stored as 0, because a Decimal division by zero
                    ' would throw DivideByZeroException. Otherwise it is rounded to 8 places:
                    ' J0192 = 750 and J0191 = 1000 give 0.75.
                    strUPDATE &= ",J0193 =  " & If(wkJ0191 = 0, 0D, _common.Round(wkJ0192 / wkJ0191, 8, enmRoundType.ROUND_OFF))

                    ' Each row is updated on its own by PKSEQ while Jdr is still open on the
                    ' selection.
                    strUPDATE += " where PKSEQ = " & Jdr.Item("tb1_PKSEQ") & ";"

                    'UPDATE実行
                    _database.ExecuteSql(strUPDATE)
                Loop
            End If

            ' This is reached only after every selected row is updated, and with no matching row
            ' it returns True without changes. On any failure the method throws, so it never
            ' returns False.
            J070314更 = True

        Catch ex As Exception
            ' The method name is prefixed to the message, and the original exception is kept as
            ' InnerException.
            Throw New Exception("J070314更 " + ex.Message, ex)
        Finally
            ' Jdr starts as Nothing, so this check holds when ExecuteSql2 throws before a reader
            ' exists.
            If Jdr IsNot Nothing Then
                ' Dispose closes the reader, whether the loop ran to its end or an exception was
                ' rethrown from the Catch block.
                Jdr.Dispose()
            End If
        End Try

    End Function


End Class
