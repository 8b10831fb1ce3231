' Recalculates the summary columns of every JISY08K7 row with KBN '7222' for the current fiscal
' year and prefecture, and writes them back one row at a time. J070222更 selects the rows. For each
' row it combines values read from the row itself, totals looked up in JISY08KF722 under the same
' NENDO/TCD/HCD/KBN key, and a rate from 基礎率, then issues a single UPDATE keyed on PKSEQ. The
' columns read as inputs never overlap the columns written, so a second run over unchanged data
' and lookups writes the same values. The method relies on FiscalYear, PrefectureNumber,
' InsurerNumber, _database and Refer2 being available on the class when it is called.
Imports System.Data.SqlClient
Partial Public Class ClsKousinJ

#Region "情報更新J"
    ''' <summary>
    ''' Returns True once every selected row has been updated, including when no row matches; any
    ''' failure surfaces as an exception rather than a False result. gikbn1 picks the scope: 0
    ''' limits the update to the single insurer in InsurerNumber, 1 covers every insurer whose
    ''' 保険者マスタ row has SEL = 1, and any other value matches no rows.
    ''' </summary>
    Public Function J070222更(ByVal gikbn1 As Integer) As Boolean

        ' Starts as Nothing so the Finally block can tell whether the query ever returned a
        ' reader.
        Dim dR As System.Data.Odbc.OdbcDataReader = Nothing
        ' Only ever set to True just before returning; the error path throws instead of returning
        ' this flag.
        Dim flgSeikyu As Boolean = False
        ' Rebuilt from scratch for each row inside the loop.
        Dim strUpdate As String

        ' Each column is aliased with a tb1_ prefix, and the loop reads fields by those aliases,
        ' so renaming or dropping an alias here breaks the matching dR(...) lookup at run time
        ' rather than at compile time.
        Dim strSelect As String = "select "
        strSelect += " tb1.PKSEQ as tb1_PKSEQ"
        strSelect += ",tb1.NENDO as tb1_NENDO"
        strSelect += ",tb1.TUKI as tb1_TUKI"
        strSelect += ",tb1.TCD as tb1_TCD"
        strSelect += ",tb1.HCD as tb1_HCD"
        strSelect += ",tb1.DIV as tb1_DIV"
        strSelect += ",tb1.KBN as tb1_KBN"
        strSelect += ",tb1.CHKKEY as tb1_CHKKEY"
        strSelect += ",tb1.J0001 as tb1_J0001"
        strSelect += ",tb1.J0011 as tb1_J0011"
        strSelect += ",tb1.J0012 as tb1_J0012"
        strSelect += ",tb1.J0013 as tb1_J0013"
        strSelect += ",tb1.J0015 as tb1_J0015"
        strSelect += ",tb1.J0016 as tb1_J0016"
        strSelect += ",tb1.J0017 as tb1_J0017"
        strSelect += ",tb1.J0018 as tb1_J0018"
        strSelect += ",tb1.J0019 as tb1_J0019"
        strSelect += ",tb1.J0021 as tb1_J0021"
        strSelect += ",tb1.J0022 as tb1_J0022"
        strSelect += ",tb1.J0023 as tb1_J0023"
        strSelect += ",tb1.J0025 as tb1_J0025"
        strSelect += ",tb1.J0026 as tb1_J0026"
        strSelect += ",tb1.J0027 as tb1_J0027"
        strSelect += ",tb1.J0028 as tb1_J0028"
        strSelect += ",tb1.J0029 as tb1_J0029"
        strSelect += ",tb1.J0031 as tb1_J0031"
        strSelect += ",tb1.J0032 as tb1_J0032"
        strSelect += ",tb1.J0033 as tb1_J0033"
        strSelect += ",tb1.J0035 as tb1_J0035"
        strSelect += ",tb1.J0036 as tb1_J0036"
        strSelect += ",tb1.J0037 as tb1_J0037"
        strSelect += ",tb1.J0038 as tb1_J0038"
        strSelect += ",tb1.J0039 as tb1_J0039"
        strSelect += ",tb1.J0041 as tb1_J0041"
        strSelect += ",tb1.J0042 as tb1_J0042"
        strSelect += ",tb1.J0043 as tb1_J0043"
        strSelect += ",tb1.J0045 as tb1_J0045"
        strSelect += ",tb1.J0046 as tb1_J0046"
        strSelect += ",tb1.J0047 as tb1_J0047"
        strSelect += ",tb1.J0048 as tb1_J0048"
        strSelect += ",tb1.J0049 as tb1_J0049"
        strSelect += ",tb1.J0051 as tb1_J0051"
        strSelect += ",tb1.J0052 as tb1_J0052"
        strSelect += ",tb1.J0053 as tb1_J0053"
        strSelect += ",tb1.J0055 as tb1_J0055"
        strSelect += ",tb1.J0056 as tb1_J0056"
        strSelect += ",tb1.J0057 as tb1_J0057"
        strSelect += ",tb1.J0058 as tb1_J0058"
        strSelect += ",tb1.J0059 as tb1_J0059"
        strSelect += ",tb1.J0061 as tb1_J0061"
        strSelect += ",tb1.J0062 as tb1_J0062"
        strSelect += ",tb1.J0063 as tb1_J0063"
        strSelect += ",tb1.J0071 as tb1_J0071"
        strSelect += ",tb1.J0072 as tb1_J0072"
        strSelect += ",tb1.J0073 as tb1_J0073"
        strSelect += ",tb1.J0075 as tb1_J0075"
        strSelect += ",tb1.J0076 as tb1_J0076"
        strSelect += ",tb1.J0078 as tb1_J0078"
        strSelect += ",tb1.J0079 as tb1_J0079"
        strSelect += ",tb1.J0081 as tb1_J0081"
        strSelect += ",tb1.J0082 as tb1_J0082"
        strSelect += ",tb1.J0083 as tb1_J0083"
        strSelect += ",tb1.J0085 as tb1_J0085"
        strSelect += ",tb1.J0086 as tb1_J0086"
        strSelect += ",tb1.J0088 as tb1_J0088"
        strSelect += ",tb1.J0089 as tb1_J0089"
        strSelect += ",tb1.J0091 as tb1_J0091"
        strSelect += ",tb1.J0092 as tb1_J0092"
        strSelect += ",tb1.J0093 as tb1_J0093"
        strSelect += ",tb1.J0095 as tb1_J0095"
        strSelect += ",tb1.J0096 as tb1_J0096"
        strSelect += ",tb1.J0098 as tb1_J0098"
        strSelect += ",tb1.J0099 as tb1_J0099"
        strSelect += ",tb1.J0101 as tb1_J0101"
        strSelect += ",tb1.J0102 as tb1_J0102"
        strSelect += ",tb1.J0103 as tb1_J0103"
        strSelect += ",tb1.J0105 as tb1_J0105"
        strSelect += ",tb1.J0106 as tb1_J0106"
        strSelect += ",tb1.J0108 as tb1_J0108"
        strSelect += ",tb1.J0109 as tb1_J0109"
        strSelect += ",tb1.J0111 as tb1_J0111"
        strSelect += ",tb1.J0112 as tb1_J0112"
        strSelect += ",tb1.J0113 as tb1_J0113"
        strSelect += ",tb1.J0115 as tb1_J0115"
        strSelect += ",tb1.J0116 as tb1_J0116"
        strSelect += ",tb1.J0118 as tb1_J0118"
        strSelect += ",tb1.J0119 as tb1_J0119"
        strSelect += ",tb1.J0121 as tb1_J0121"
        strSelect += ",tb1.J0122 as tb1_J0122"
        strSelect += ",tb1.J0123 as tb1_J0123"
        strSelect += ",tb1.J0131 as tb1_J0131"
        strSelect += ",tb1.J0132 as tb1_J0132"
        strSelect += ",tb1.J0133 as tb1_J0133"
        strSelect += ",tb1.J0135 as tb1_J0135"
        strSelect += ",tb1.J0136 as tb1_J0136"
        strSelect += ",tb1.J0137 as tb1_J0137"
        strSelect += ",tb1.J0138 as tb1_J0138"
        strSelect += ",tb1.J0139 as tb1_J0139"
        strSelect += ",tb1.J0141 as tb1_J0141"
        strSelect += ",tb1.J0142 as tb1_J0142"
        strSelect += ",tb1.J0143 as tb1_J0143"
        strSelect += ",tb1.J0145 as tb1_J0145"
        strSelect += ",tb1.J0146 as tb1_J0146"
        strSelect += ",tb1.J0147 as tb1_J0147"
        strSelect += ",tb1.J0148 as tb1_J0148"
        strSelect += ",tb1.J0149 as tb1_J0149"
        strSelect += ",tb1.J0151 as tb1_J0151"
        strSelect += ",tb1.J0152 as tb1_J0152"
        strSelect += ",tb1.J0161 as tb1_J0161"
        strSelect += ",tb1.J0162 as tb1_J0162"
        strSelect += ",tb1.J0163 as tb1_J0163"
        strSelect += ",tb1.J0165 as tb1_J0165"
        strSelect += ",tb1.J0166 as tb1_J0166"
        strSelect += ",tb1.J0167 as tb1_J0167"
        strSelect += ",tb1.J0168 as tb1_J0168"
        strSelect += ",tb1.J0169 as tb1_J0169"
        strSelect += ",tb1.J0171 as tb1_J0171"
        strSelect += ",tb1.J0172 as tb1_J0172"
        strSelect += ",tb1.J0173 as tb1_J0173"
        strSelect += ",tb1.J0175 as tb1_J0175"
        strSelect += ",tb1.J0176 as tb1_J0176"
        strSelect += ",tb1.J0177 as tb1_J0177"
        strSelect += ",tb1.J0178 as tb1_J0178"
        strSelect += ",tb1.J0179 as tb1_J0179"
        strSelect += ",tb1.J0181 as tb1_J0181"
        strSelect += ",tb1.J0182 as tb1_J0182"
        strSelect += ",tb1.J0191 as tb1_J0191"
        strSelect += ",tb1.J0192 as tb1_J0192"
        strSelect += ",tb1.J0193 as tb1_J0193"
        strSelect += " from JISY08K7 as tb1"
        ' Both scopes fix NENDO, TCD and KBN and keep HCD between 300 and 887. When gikbn1 is 0,
        ' the first branch matches only HCD = InsurerNumber. When it is 1, the correlated subquery
        ' reads SEL from 保険者マスタ for the row's own TCD and HCD, so a row with no master entry
        ' yields NULL there and is left out. For example, with gikbn1 = 1 and InsurerNumber = 305,
        ' a row with HCD 410 is updated if its master SEL is 1, regardless of 305.
        strSelect += "  where tb1.NENDO =  '" & FiscalYear & "' " & _
                " and  tb1.TCD =  " & PrefectureNumber.ToString() & " " & _
                " and  ((tb1.HCD =  " & InsurerNumber.ToString() & " " & _
                " and   " & gikbn1.ToString() & " = 0) or ( " & _
                "(select SEL from 保険者マスタ where  TCD = tb1.TCD " & _
                " and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString() & "= 1)) " & _
                " and  tb1.HCD between 300 and 887 " & _
                " and  tb1.KBN = '7222' "
        'J1403     7222     単独（その２）
        Try
            ' The reader stays open for the whole loop while each row's lookups and UPDATE run
            ' through _database. If HasRows is False, nothing is touched and the method still
            ' reports True.
            dR = _database.ExecuteSql2(strSelect)
            If dR.HasRows Then
                ' One pass per selected row; each pass issues 31 Refer2 lookups and one UPDATE, so
                ' run time grows with both the row count and the cost of each lookup.
                Do While dR.Read

                    ' NENDO is converted from the reader's Object value to Date. This Date form is
                    ' used only in the 基礎率 lookup, where its string form supplies the year text;
                    ' the JISY08KF722 lookups below embed the raw column value instead.
                    Dim tbl1年度 As Date = dR("tb1_NENDO")
                    ' Always '7222' because of the query filter, but it is taken from the row and
                    ' reused as the KBN key of every JISY08KF722 lookup.
                    Dim tbl1区分 As String = dR("tb1_KBN")
                    ' Each field is converted to Decimal implicitly. A NULL column arrives as
                    ' DBNull, which cannot convert; that throws, lands in the Catch below and
                    ' stops the remaining rows.
                    Dim mJ0011 As Decimal = dR("tb1_J0011")
                    Dim mJ0012 As Decimal = dR("tb1_J0012")
                    Dim mJ0015 As Decimal = dR("tb1_J0015")
                    Dim mJ0016 As Decimal = dR("tb1_J0016")
                    Dim mJ0017 As Decimal = dR("tb1_J0017")
                    ' The eight JISY08KF722 totals are held in locals because each one feeds a
                    ' grand sum below and is also written back unchanged (J0028, J0029, J0048 and
                    ' so on). Every lookup uses the same key: the current row's NENDO, TCD, HCD
                    ' and KBN.
                    Dim m入院Listの入院計 As Decimal = Refer2("JISY08KF722", "J1508", _
                                                "NENDO = '" & dR("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dR("tb1_TCD") & " And " & "HCD" & " = " & dR("tb1_HCD") & " And " & "KBN" & " = '" & tbl1区分 & "'", "")
                    Dim m入外Listの入院計 As Decimal = Refer2("JISY08KF722", "J1509", _
                                                "NENDO = '" & dR("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dR("tb1_TCD") & " And " & "HCD" & " = " & dR("tb1_HCD") & " And " & "KBN" & " = '" & tbl1区分 & "'", "")
                    Dim mJ0031 As Decimal = dR("tb1_J0031")
                    Dim mJ0032 As Decimal = dR("tb1_J0032")
                    Dim mJ0035 As Decimal = dR("tb1_J0035")
                    Dim mJ0036 As Decimal = dR("tb1_J0036")
                    Dim mJ0037 As Decimal = dR("tb1_J0037")
                    Dim m出院Listの入院計 As Decimal = Refer2("JISY08KF722", "J2508", _
                                                "NENDO = '" & dR("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dR("tb1_TCD") & " And " & "HCD" & " = " & dR("tb1_HCD") & " And " & "KBN" & " = '" & tbl1区分 & "'", "")
                    Dim m出外Listの入院計 As Decimal = Refer2("JISY08KF722", "J2509", _
                                                "NENDO = '" & dR("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dR("tb1_TCD") & " And " & "HCD" & " = " & dR("tb1_HCD") & " And " & "KBN" & " = '" & tbl1区分 & "'", "")
                    Dim mJ0051 As Decimal = dR("tb1_J0051")
                    Dim mJ0052 As Decimal = dR("tb1_J0052")
                    Dim mJ0055 As Decimal = dR("tb1_J0055")
                    Dim mJ0056 As Decimal = dR("tb1_J0056")
                    Dim mJ0057 As Decimal = dR("tb1_J0057")
                    Dim mJ0071 As Decimal = dR("tb1_J0071")
                    Dim mJ0072 As Decimal = dR("tb1_J0072")
                    Dim mJ0075 As Decimal = dR("tb1_J0075")
                    Dim mJ0076 As Decimal = dR("tb1_J0076")
                    Dim m他院Listの入院計 As Decimal = Refer2("JISY08KF722", "J3508", _
                                                "NENDO = '" & dR("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dR("tb1_TCD") & " And " & "HCD" & " = " & dR("tb1_HCD") & " And " & "KBN" & " = '" & tbl1区分 & "'", "")
                    Dim m他院入外Listの入院計 As Decimal = Refer2("JISY08KF722", "J3509", _
                                                "NENDO = '" & dR("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dR("tb1_TCD") & " And " & "HCD" & " = " & dR("tb1_HCD") & " And " & "KBN" & " = '" & tbl1区分 & "'", "")
                    Dim mJ0091 As Decimal = dR("tb1_J0091")
                    Dim mJ0092 As Decimal = dR("tb1_J0092")
                    Dim mJ0095 As Decimal = dR("tb1_J0095")
                    Dim mJ0096 As Decimal = dR("tb1_J0096")
                    Dim m優し外Listの入院計 As Decimal = Refer2("JISY08KF722", "J4508", _
                                                "NENDO = '" & dR("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dR("tb1_TCD") & " And " & "HCD" & " = " & dR("tb1_HCD") & " And " & "KBN" & " = '" & tbl1区分 & "'", "")
                    Dim m優し入外Listの入院計 As Decimal = Refer2("JISY08KF722", "J4509", _
                                                "NENDO = '" & dR("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dR("tb1_TCD") & " And " & "HCD" & " = " & dR("tb1_HCD") & " And " & "KBN" & " = '" & tbl1区分 & "'", "")
                    Dim mJ0111 As Decimal = dR("tb1_J0111")
                    Dim mJ0112 As Decimal = dR("tb1_J0112")
                    Dim mJ0115 As Decimal = dR("tb1_J0115")
                    Dim mJ0116 As Decimal = dR("tb1_J0116")
                    Dim mJ0131 As Decimal = dR("tb1_J0131")
                    Dim mJ0132 As Decimal = dR("tb1_J0132")
                    Dim mJ0135 As Decimal = dR("tb1_J0135")
                    Dim mJ0136 As Decimal = dR("tb1_J0136")
                    Dim mJ0141 As Decimal = dR("tb1_J0141")
                    Dim mJ0142 As Decimal = dR("tb1_J0142")
                    Dim mJ0145 As Decimal = dR("tb1_J0145")
                    Dim mJ0146 As Decimal = dR("tb1_J0146")
                    Dim mJ0147 As Decimal = dR("tb1_J0147")
                    Dim mJ0161 As Decimal = dR("tb1_J0161")
                    Dim mJ0162 As Decimal = dR("tb1_J0162")
                    Dim mJ0165 As Decimal = dR("tb1_J0165")
                    Dim mJ0166 As Decimal = dR("tb1_J0166")
                    Dim mJ0171 As Decimal = dR("tb1_J0171")
                    Dim mJ0172 As Decimal = dR("tb1_J0172")
                    Dim mJ0175 As Decimal = dR("tb1_J0175")
                    Dim mJ0176 As Decimal = dR("tb1_J0176")
                    Dim mJ0177 As Decimal = dR("tb1_J0177")
                    ' Rate fetched from 基礎率 for the row's year with 区分コード 13, then rounded to 8
                    ' decimal places with ROUND_OFF. It is stored as is in J0001 and multiplies
                    ' the j0139c41 and j0169c41 amounts. Because it is looked up per row, rows of
                    ' the same year fetch the same rate repeatedly.
                    Dim m基礎額率 As Decimal = DecimalRounder.Round(Refer2("基礎率", "率", "年度 = '" & tbl1年度 & "' And 区分コード = 13", ""), 8, enmRoundType.ROUND_OFF)       '1996/04/01計算区分対応 一般 入院 自費    RoundにてMidRound()に対応
                    ' Locals named jNNNNc41 do not land in the column with the same number:
                    ' j0013c41 goes to J0018, j0039c41 to J0038, j0040c41 to J0039 and so on.
                    ' Check the SET list below before changing any of them.
                    Dim j0013c41 As Decimal = mJ0011 - mJ0015
                    Dim j0014c41 As Decimal = mJ0012 + mJ0017
                    Dim j0039c41 As Decimal = mJ0031 - mJ0035
                    ' Nine tenths of the net amount, rounded at zero places with ROUND_DOWN, plus
                    ' J0037 added unrounded. For example, j0039c41 = 1005 gives 904.5, which
                    ' becomes 904 if ROUND_DOWN drops the fraction; J0037 = 20 then makes 924.
                    Dim j0040c41 As Decimal = DecimalRounder.Round(j0039c41 * 9 / 10, 0, enmRoundType.ROUND_DOWN) + mJ0037
                    Dim j0059c41 As Decimal = mJ0051 - mJ0055
                    ' Same nine-tenths rule as j0040c41, applied to the J0051/J0055 group, with
                    ' J0057 added.
                    Dim j0060c41 As Decimal = DecimalRounder.Round(j0059c41 * 9 / 10, 0, enmRoundType.ROUND_DOWN) + mJ0057
                    ' Grand total of the first block: the three net amounts plus two JISY08KF722
                    ' totals. j0062c41 is the parallel sum of the second values of each group.
                    ' These two go to J0061 and J0062.
                    Dim j0061c41 As Decimal = j0013c41 + m入院Listの入院計 + j0039c41 + m出院Listの入院計 + j0059c41
                    Dim j0062c41 As Decimal = j0014c41 + m入外Listの入院計 + j0040c41 + m出外Listの入院計 + j0060c41
                    Dim j0081c41 As Decimal = mJ0071 - mJ0075
                    ' Unlike the earlier groups, the second value of this group and of the next
                    ' two is J0072, J0092 or J0112 taken as is, with no nine-tenths step and
                    ' nothing added.
                    Dim j0082c41 As Decimal = mJ0072
                    Dim j0101c41 As Decimal = mJ0091 - mJ0095
                    Dim j0102c41 As Decimal = mJ0092
                    Dim j0121c41 As Decimal = mJ0111 - mJ0115
                    Dim j0122c41 As Decimal = mJ0112
                    ' Grand totals of the second block, written to J0121 and J0122 rather than to
                    ' columns with these numbers.
                    Dim j0151c41 As Decimal = j0081c41 + m他院Listの入院計 + j0101c41 + m優し外Listの入院計 + j0121c41
                    Dim j0152c41 As Decimal = j0082c41 + m他院入外Listの入院計 + j0102c41 + m優し入外Listの入院計 + j0122c41
                    Dim j0139c41 As Decimal = mJ0131 - mJ0135
                    ' The two parts are rounded separately and then added. With j0139c41 = 15 and
                    ' a rate of 0.05, 13.5 and 0.75 round down to 13 and 0 (assuming ROUND_DOWN
                    ' drops the fraction), giving 13. By contrast, j0170c41's single rounding of
                    ' 15 × 0.95 = 14.25 would give 14. The two formulas are not interchangeable.
                    Dim j0140c41 As Decimal = DecimalRounder.Round(j0139c41 * 9 / 10, 0, enmRoundType.ROUND_DOWN) + DecimalRounder.Round(j0139c41 * m基礎額率, 0, enmRoundType.ROUND_DOWN)
                    Dim j0149c41 As Decimal = mJ0141 - mJ0145
                    Dim j0150c41 As Decimal = mJ0142 + mJ0147
                    ' Sums of the J0131 and J0141 groups, written to J0151 and J0152.
                    Dim j0159c41 As Decimal = j0139c41 + j0149c41
                    Dim j0160c41 As Decimal = j0140c41 + j0150c41
                    Dim j0169c41 As Decimal = mJ0161 - mJ0165
                    ' Here the rate is added to 0.9 and the product is rounded once. 0.9 is a
                    ' Double literal, so in Visual Basic the sum and product are evaluated as
                    ' Double rather than Decimal before rounding.
                    Dim j0170c41 As Decimal = DecimalRounder.Round(j0169c41 * (0.9 + m基礎額率), 0, enmRoundType.ROUND_DOWN)
                    Dim j0179c41 As Decimal = mJ0171 - mJ0175
                    Dim j0180c41 As Decimal = mJ0172 + mJ0177
                    ' Sums of the J0161 and J0171 groups, written to J0181 and J0182.
                    Dim j0189c41 As Decimal = j0169c41 + j0179c41
                    Dim j0190c41 As Decimal = j0170c41 + j0180c41
                    ' Overall totals across the four blocks; j0191c41 is also the divisor for
                    ' J0193.
                    Dim j0191c41 As Decimal = j0061c41 + j0151c41 + j0159c41 + j0189c41
                    Dim j0192c41 As Decimal = j0062c41 + j0152c41 + j0160c41 + j0190c41


                    ' Each value is concatenated into the SQL text as a literal, and Decimal
                    ' values become text through the current culture's number format.
                    strUpdate = "UPDATE JISY08K7 SET "
                    strUpdate += " " & "J0001" & " =  " & m基礎額率 '1996/04/01計算区分対応 一般 入院 自費    年度別の"率"とし整数化は行わない
                    ' Because & binds more loosely than -, the subtraction is evaluated first and
                    ' only its result is appended. With J0011 = 100, J0012 = 30, J0015 = 10 and
                    ' J0016 = 5, the text ",J0013 =  55" is added.
                    strUpdate += "," & "J0013" & " =  " & mJ0011 - mJ0012 - mJ0015 - mJ0016 'J0011-J0012-J0015-J0016
                    strUpdate += "," & "J0018" & " =  " & j0013c41
                    strUpdate += "," & "J0019" & " =  " & j0014c41
                    ' Values copied straight from JISY08KF722 are fetched here, while the SQL is
                    ' being built, rather than beforehand. Whatever Refer2 returns is appended as
                    ' text, so its return type and formatting decide the literal that gets
                    ' written.
                    strUpdate += "," & "J0021" & " =  " & Refer2("JISY08KF722", "J1501", _
                                                "NENDO = '" & dR("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dR("tb1_TCD") & " And " & "HCD" & " = " & dR("tb1_HCD") & " And " & "KBN" & " = '" & tbl1区分 & "'", "")
                    strUpdate += "," & "J0022" & " =  " & Refer2("JISY08KF722", "J1502", _
                                                "NENDO = '" & dR("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dR("tb1_TCD") & " And " & "HCD" & " = " & dR("tb1_HCD") & " And " & "KBN" & " = '" & tbl1区分 & "'", "")
                    strUpdate += "," & "J0023" & " =  " & Refer2("JISY08KF722", "J1503", _
                                                "NENDO = '" & dR("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dR("tb1_TCD") & " And " & "HCD" & " = " & dR("tb1_HCD") & " And " & "KBN" & " = '" & tbl1区分 & "'", "")
                    strUpdate += "," & "J0025" & " =  " & Refer2("JISY08KF722", "J1504", _
                                                "NENDO = '" & dR("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dR("tb1_TCD") & " And " & "HCD" & " = " & dR("tb1_HCD") & " And " & "KBN" & " = '" & tbl1区分 & "'", "")
                    strUpdate += "," & "J0026" & " =  " & Refer2("JISY08KF722", "J1505", _
                                                "NENDO = '" & dR("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dR("tb1_TCD") & " And " & "HCD" & " = " & dR("tb1_HCD") & " And " & "KBN" & " = '" & tbl1区分 & "'", "")
                    strUpdate += "," & "J0027" & " =  " & Refer2("JISY08KF722", "J1506", _
                                                "NENDO = '" & dR("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dR("tb1_TCD") & " And " & "HCD" & " = " & dR("tb1_HCD") & " And " & "KBN" & " = '" & tbl1区分 & "'", "")
                    ' Reuses the total already fetched for j0061c41, so the stored column and the
                    ' grand total come from the same lookup.
                    strUpdate += "," & "J0028" & " =  " & m入院Listの入院計 'Listの入院計
                    strUpdate += "," & "J0029" & " =  " & m入外Listの入院計 'Listの入院計
                    strUpdate += "," & "J0033" & " =  " & mJ0031 - mJ0032 - mJ0035 - mJ0036 'J0031-J0032-J0035-J0036
                    ' The existing comment gives the local's number, not the target; this net
                    ' amount goes into J0038.
                    strUpdate += "," & "J0038" & " =  " & j0039c41     'J0039
                    strUpdate += "," & "J0039" & " =  " & j0040c41     'J0040
                    strUpdate += "," & "J0041" & " =  " & Refer2("JISY08KF722", "J2501", _
                                                "NENDO = '" & dR("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dR("tb1_TCD") & " And " & "HCD" & " = " & dR("tb1_HCD") & " And " & "KBN" & " = '" & tbl1区分 & "'", "")
                    strUpdate += "," & "J0042" & " =  " & Refer2("JISY08KF722", "J2502", _
                                                "NENDO = '" & dR("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dR("tb1_TCD") & " And " & "HCD" & " = " & dR("tb1_HCD") & " And " & "KBN" & " = '" & tbl1区分 & "'", "")
                    strUpdate += "," & "J0043" & " =  " & Refer2("JISY08KF722", "J2503", _
                                                "NENDO = '" & dR("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dR("tb1_TCD") & " And " & "HCD" & " = " & dR("tb1_HCD") & " And " & "KBN" & " = '" & tbl1区分 & "'", "")
                    strUpdate += "," & "J0045" & " =  " & Refer2("JISY08KF722", "J2504", _
                                                "NENDO = '" & dR("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dR("tb1_TCD") & " And " & "HCD" & " = " & dR("tb1_HCD") & " And " & "KBN" & " = '" & tbl1区分 & "'", "")
                    strUpdate += "," & "J0046" & " =  " & Refer2("JISY08KF722", "J2505", _
                                                "NENDO = '" & dR("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dR("tb1_TCD") & " And " & "HCD" & " = " & dR("tb1_HCD") & " And " & "KBN" & " = '" & tbl1区分 & "'", "")
                    strUpdate += "," & "J0047" & " =  " & Refer2("JISY08KF722", "J2506", _
                                                "NENDO = '" & dR("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dR("tb1_TCD") & " And " & "HCD" & " = " & dR("tb1_HCD") & " And " & "KBN" & " = '" & tbl1区分 & "'", "")
                    strUpdate += "," & "J0048" & " =  " & m出院Listの入院計 '出院Listの入院計
                    strUpdate += "," & "J0049" & " =  " & m出外Listの入院計 '出外Listの入院計
                    strUpdate += "," & "J0053" & " =  " & mJ0051 - mJ0052 - mJ0055 - mJ0056 'J0051-J0052-J0055-J0056
                    strUpdate += "," & "J0058" & " =  " & j0059c41     'J0059
                    strUpdate += "," & "J0059" & " =  " & j0060c41     'J0060
                    ' CStr and plain & give the same text for a Decimal; either way the value is
                    ' formatted with the current culture.
                    strUpdate += "," & "J0061" & " =  " & CStr(j0061c41) 'j0061       '1996/04/01 集計表(2)の修正例３に対応
                    strUpdate += "," & "J0062" & " =  " & CStr(j0062c41) 'j0062       '1996/04/01 集計表(2)の修正例３に対応
                    ' Written as the constant 0 for every updated row, as is J0123 below.
                    strUpdate += "," & "J0063" & " =  " & 0 '1996/04/01 集計表(2)の修正例３に対応
                    strUpdate += "," & "J0073" & " =  " & mJ0071 - mJ0072 - mJ0075 - mJ0076 'J0071-J0072-J0075-J0076
                    strUpdate += "," & "J0078" & " =  " & j0081c41     'J0081
                    strUpdate += "," & "J0079" & " =  " & j0082c41     'J0082
                    ' J0081 is filled from a lookup, while the amount computed as j0081c41 from
                    ' J0071 and J0075 was already placed in J0078 above.
                    strUpdate += "," & "J0081" & " =  " & Refer2("JISY08KF722", "J3501", _
                                                "NENDO = '" & dR("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dR("tb1_TCD") & " And " & "HCD" & " = " & dR("tb1_HCD") & " And " & "KBN" & " = '" & tbl1区分 & "'", "")
                    strUpdate += "," & "J0082" & " =  " & Refer2("JISY08KF722", "J3502", _
                                                "NENDO = '" & dR("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dR("tb1_TCD") & " And " & "HCD" & " = " & dR("tb1_HCD") & " And " & "KBN" & " = '" & tbl1区分 & "'", "")
                    strUpdate += "," & "J0083" & " =  " & Refer2("JISY08KF722", "J3503", _
                                                "NENDO = '" & dR("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dR("tb1_TCD") & " And " & "HCD" & " = " & dR("tb1_HCD") & " And " & "KBN" & " = '" & tbl1区分 & "'", "")
                    strUpdate += "," & "J0085" & " =  " & Refer2("JISY08KF722", "J3504", _
                                                "NENDO = '" & dR("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dR("tb1_TCD") & " And " & "HCD" & " = " & dR("tb1_HCD") & " And " & "KBN" & " = '" & tbl1区分 & "'", "")
                    strUpdate += "," & "J0086" & " =  " & Refer2("JISY08KF722", "J3505", _
                                                "NENDO = '" & dR("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dR("tb1_TCD") & " And " & "HCD" & " = " & dR("tb1_HCD") & " And " & "KBN" & " = '" & tbl1区分 & "'", "")
                    strUpdate += "," & "J0088" & " =  " & m他院Listの入院計 '他院Listの入院計
                    strUpdate += "," & "J0089" & " =  " & m他院入外Listの入院計 '他院入外Listの入院計
                    strUpdate += "," & "J0093" & " =  " & mJ0091 - mJ0092 - mJ0095 - mJ0096 'J0091-J0092-J0095-J0096
                    strUpdate += "," & "J0098" & " =  " & j0101c41     'J0101
                    strUpdate += "," & "J0099" & " =  " & j0102c41     'J0102
                    strUpdate += "," & "J0101" & " =  " & Refer2("JISY08KF722", "J4501", _
                                                "NENDO = '" & dR("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dR("tb1_TCD") & " And " & "HCD" & " = " & dR("tb1_HCD") & " And " & "KBN" & " = '" & tbl1区分 & "'", "")
                    strUpdate += "," & "J0102" & " =  " & Refer2("JISY08KF722", "J4502", _
                                                "NENDO = '" & dR("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dR("tb1_TCD") & " And " & "HCD" & " = " & dR("tb1_HCD") & " And " & "KBN" & " = '" & tbl1区分 & "'", "")
                    strUpdate += "," & "J0103" & " =  " & Refer2("JISY08KF722", "J4503", _
                                                "NENDO = '" & dR("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dR("tb1_TCD") & " And " & "HCD" & " = " & dR("tb1_HCD") & " And " & "KBN" & " = '" & tbl1区分 & "'", "")
                    strUpdate += "," & "J0105" & " =  " & Refer2("JISY08KF722", "J4504", _
                                                "NENDO = '" & dR("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dR("tb1_TCD") & " And " & "HCD" & " = " & dR("tb1_HCD") & " And " & "KBN" & " = '" & tbl1区分 & "'", "")
                    strUpdate += "," & "J0106" & " =  " & Refer2("JISY08KF722", "J4505", _
                                                "NENDO = '" & dR("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dR("tb1_TCD") & " And " & "HCD" & " = " & dR("tb1_HCD") & " And " & "KBN" & " = '" & tbl1区分 & "'", "")
                    strUpdate += "," & "J0108" & " =  " & m優し外Listの入院計 '優し外Listの入院計
                    strUpdate += "," & "J0109" & " =  " & m優し入外Listの入院計 '優し入外Listの入院計
                    strUpdate += "," & "J0113" & " =  " & mJ0111 - mJ0112 - mJ0115 - mJ0116 'J0111-J0112-J0115-J0116
                    strUpdate += "," & "J0118" & " =  " & j0121c41     'J0121
                    strUpdate += "," & "J0119" & " =  " & j0122c41     'J0122
                    ' J0121 and J0122 receive the second block's grand totals, not values from the
                    ' J0111 group.
                    strUpdate += "," & "J0121" & " =  " & CStr(j0151c41) 'j0151       '1996/04/01 集計表(2)の修正例３に対応
                    strUpdate += "," & "J0122" & " =  " & CStr(j0152c41) 'j0152       '1996/04/01 集計表(2)の修正例３に対応
                    strUpdate += "," & "J0123" & " =  " & 0 '1996/04/01 集計表(2)の修正例３に対応
                    strUpdate += "," & "J0133" & " =  " & mJ0131 - mJ0132 - mJ0135 - mJ0136 'J0131-J0132-J0135-J0136
                    strUpdate += "," & "J0138" & " =  " & j0139c41     'J0139
                    strUpdate += "," & "J0139" & " =  " & j0140c41     'J0140
                    strUpdate += "," & "J0143" & " =  " & mJ0141 - mJ0142 - mJ0145 - mJ0146 'J0141-J0142-J0145-J0146
                    strUpdate += "," & "J0148" & " =  " & j0149c41     'J0149
                    strUpdate += "," & "J0149" & " =  " & j0150c41     'J0150
                    strUpdate += "," & "J0151" & " =  " & CStr(j0159c41) 'j0159       '1996/04/01 集計表(2)の修正例３に対応
                    strUpdate += "," & "J0152" & " =  " & CStr(j0160c41) 'j0160       '1996/04/01 集計表(2)の修正例３に対応
                    strUpdate += "," & "J0163" & " =  " & mJ0161 - mJ0162 - mJ0165 - mJ0166 'J0161-J0162-J0165-J0166
                    strUpdate += "," & "J0168" & " =  " & j0169c41     'J0169
                    strUpdate += "," & "J0169" & " =  " & j0170c41     'J0170
                    strUpdate += "," & "J0173" & " =  " & mJ0171 - mJ0172 - mJ0175 - mJ0176 'J0171-J0172-J0175-J0176
                    strUpdate += "," & "J0178" & " =  " & j0179c41     'J0179
                    strUpdate += "," & "J0179" & " =  " & j0180c41     'J0180
                    strUpdate += "," & "J0181" & " =  " & j0189c41 'j0189       '1996/04/01 集計表(2)の修正例３に対応
                    strUpdate += "," & "J0182" & " =  " & j0190c41 'j0190       '1996/04/01 集計表(2)の修正例３に対応
                    strUpdate += "," & "J0191" & " =  " & j0191c41 'j0191
                    strUpdate += "," & "J0192" & " =  " & j0192c41 'j0192
                    ' Ratio of the two overall totals to 8 decimal places with ROUND_OFF; the zero
                    ' check avoids a DivideByZeroException from Decimal division. For example,
                    ' j0191c41 = 3 and j0192c41 = 2 give 0.666666… rounded at 8 places, while
                    ' j0191c41 = 0 writes 0 whatever j0192c41 holds.
                    strUpdate += "," & "J0193" & " =  " & If(j0191c41 = 0, 0, DecimalRounder.Round(j0192c41 / j0191c41, 8, enmRoundType.ROUND_OFF)) '1996/04/01 集計表(2)の修正例３に対応
                    ' Each UPDATE targets exactly the row that was read, through its PKSEQ.
                    strUpdate += " where " & "PKSEQ" & " = " & dR("tb1_PKSEQ") & ";"

                    ' Each row is written immediately and separately. This method opens no
                    ' transaction of its own, so if a later row fails, rows already updated keep
                    ' their new values.
                    _database.ExecuteSql(strUpdate)
                Loop

            End If

            ' Reached only after the loop has finished without an exception.
            flgSeikyu = True

            ' The Finally block still runs after this Return and disposes the reader.
            Return flgSeikyu

        Catch ex As Exception
            ' Prefixes the method name to the message and keeps the original exception as
            ' InnerException, so callers can see which recalculation failed. This covers query,
            ' conversion, lookup and update errors alike.
            Throw New Exception("J070222更 " & ex.Message, ex)
        Finally
            ' Disposes the reader on both success and failure; the Nothing check covers an
            ' exception raised before ExecuteSql2 returned.
            If dR IsNot Nothing Then dR.Dispose()
        End Try

    End Function
#End Region

End Class
