' Recomputes the derived columns of JISY0932 rows for one NENDO and one TCD. For each selected row
' it reads the stored amounts and fetches more amounts by Refer2 from JISY08F32C, keyed by the
' row's NENDO, TCD and HCD. It also fetches a rate from 基礎率. It then writes subtotals, rounded
' 7/10 and rate shares, block totals, two grand totals and their ratio back to that row with one
' UPDATE keyed by PKSEQ. FiscalYear, PrefectureNumber and InsurerNumber must hold the target
' values before the call. gikbn1 chooses between a single HCD and every HCD flagged in 保険者マスタ.
Imports System.Data.Odbc
Imports BRINOVAN.[Const]
Imports BRINOVAN.Pub
Imports BRINOVAN.ClsComFnc
Partial Public Class ClsKousinJ

    ''' <summary>
    ''' J0702012_被保険者台帳 更新
    ''' </summary>
    Public Function J07033更(gikbn1 As Integer) As Boolean
        '----------------------------------------------------------------
        '-     J07033更 "J07033更"
        '-
        '-     SRC 14/01/06 J0702012_被保険者台帳
        '-
        '-     機能
        '-         被保険者台帳 更新
        '----------------------------------------------------------------
        Dim rs As OdbcDataReader = Nothing
        ' Stays False until the loop finishes. The Catch always rethrows, so the function only
        ' ever returns True, and callers see failures as exceptions rather than as False.
        Dim rt As Boolean = False

        Dim Sql1 As String = ""

        Sql1 = "select "

        ' Every column gets a tb1_ alias, and the reads below look columns up by these aliases. A
        ' renamed alias here must be renamed in the matching rs(...) read.
        Sql1 = Sql1 & " tb1.PKSEQ as tb1_PKSEQ"
        Sql1 = Sql1 & ",tb1.NENDO as tb1_NENDO"
        Sql1 = Sql1 & ",tb1.TUKI as tb1_TUKI"
        Sql1 = Sql1 & ",tb1.TCD as tb1_TCD"
        Sql1 = Sql1 & ",tb1.HCD as tb1_HCD"
        Sql1 = Sql1 & ",tb1.DIV as tb1_DIV"
        Sql1 = Sql1 & ",tb1.CHKKEY as tb1_CHKKEY"
        Sql1 = Sql1 & ",tb1.J0001 as tb1_J0001"
        Sql1 = Sql1 & ",tb1.J0011 as tb1_J0011"
        Sql1 = Sql1 & ",tb1.J0012 as tb1_J0012"
        Sql1 = Sql1 & ",tb1.J0013 as tb1_J0013"
        Sql1 = Sql1 & ",tb1.J0015 as tb1_J0015"
        Sql1 = Sql1 & ",tb1.J0016 as tb1_J0016"
        Sql1 = Sql1 & ",tb1.J0017 as tb1_J0017"
        Sql1 = Sql1 & ",tb1.J0018 as tb1_J0018"
        Sql1 = Sql1 & ",tb1.J0019 as tb1_J0019"
        Sql1 = Sql1 & ",tb1.J0021 as tb1_J0021"
        Sql1 = Sql1 & ",tb1.J0022 as tb1_J0022"
        Sql1 = Sql1 & ",tb1.J0023 as tb1_J0023"
        Sql1 = Sql1 & ",tb1.J0025 as tb1_J0025"
        Sql1 = Sql1 & ",tb1.J0026 as tb1_J0026"
        Sql1 = Sql1 & ",tb1.J0027 as tb1_J0027"
        Sql1 = Sql1 & ",tb1.J0028 as tb1_J0028"
        Sql1 = Sql1 & ",tb1.J0029 as tb1_J0029"
        Sql1 = Sql1 & ",tb1.J0031 as tb1_J0031"
        Sql1 = Sql1 & ",tb1.J0032 as tb1_J0032"
        Sql1 = Sql1 & ",tb1.J0033 as tb1_J0033"
        Sql1 = Sql1 & ",tb1.J0035 as tb1_J0035"
        Sql1 = Sql1 & ",tb1.J0036 as tb1_J0036"
        Sql1 = Sql1 & ",tb1.J0037 as tb1_J0037"
        Sql1 = Sql1 & ",tb1.J0038 as tb1_J0038"
        Sql1 = Sql1 & ",tb1.J0039 as tb1_J0039"
        Sql1 = Sql1 & ",tb1.J0041 as tb1_J0041"
        Sql1 = Sql1 & ",tb1.J0042 as tb1_J0042"
        Sql1 = Sql1 & ",tb1.J0043 as tb1_J0043"
        Sql1 = Sql1 & ",tb1.J0045 as tb1_J0045"
        Sql1 = Sql1 & ",tb1.J0046 as tb1_J0046"
        Sql1 = Sql1 & ",tb1.J0047 as tb1_J0047"
        Sql1 = Sql1 & ",tb1.J0048 as tb1_J0048"
        Sql1 = Sql1 & ",tb1.J0049 as tb1_J0049"
        Sql1 = Sql1 & ",tb1.J0051 as tb1_J0051"
        Sql1 = Sql1 & ",tb1.J0052 as tb1_J0052"
        Sql1 = Sql1 & ",tb1.J0053 as tb1_J0053"
        Sql1 = Sql1 & ",tb1.J0055 as tb1_J0055"
        Sql1 = Sql1 & ",tb1.J0056 as tb1_J0056"
        Sql1 = Sql1 & ",tb1.J0057 as tb1_J0057"
        Sql1 = Sql1 & ",tb1.J0058 as tb1_J0058"
        Sql1 = Sql1 & ",tb1.J0059 as tb1_J0059"
        Sql1 = Sql1 & ",tb1.J0061 as tb1_J0061"
        Sql1 = Sql1 & ",tb1.J0062 as tb1_J0062"
        Sql1 = Sql1 & ",tb1.J0071 as tb1_J0071"
        Sql1 = Sql1 & ",tb1.J0072 as tb1_J0072"
        Sql1 = Sql1 & ",tb1.J0073 as tb1_J0073"
        Sql1 = Sql1 & ",tb1.J0075 as tb1_J0075"
        Sql1 = Sql1 & ",tb1.J0076 as tb1_J0076"
        Sql1 = Sql1 & ",tb1.J0078 as tb1_J0078"
        Sql1 = Sql1 & ",tb1.J0079 as tb1_J0079"
        Sql1 = Sql1 & ",tb1.J0081 as tb1_J0081"
        Sql1 = Sql1 & ",tb1.J0082 as tb1_J0082"
        Sql1 = Sql1 & ",tb1.J0083 as tb1_J0083"
        Sql1 = Sql1 & ",tb1.J0085 as tb1_J0085"
        Sql1 = Sql1 & ",tb1.J0086 as tb1_J0086"
        Sql1 = Sql1 & ",tb1.J0088 as tb1_J0088"
        Sql1 = Sql1 & ",tb1.J0089 as tb1_J0089"
        Sql1 = Sql1 & ",tb1.J0091 as tb1_J0091"
        Sql1 = Sql1 & ",tb1.J0092 as tb1_J0092"
        Sql1 = Sql1 & ",tb1.J0093 as tb1_J0093"
        Sql1 = Sql1 & ",tb1.J0095 as tb1_J0095"
        Sql1 = Sql1 & ",tb1.J0096 as tb1_J0096"
        Sql1 = Sql1 & ",tb1.J0098 as tb1_J0098"
        Sql1 = Sql1 & ",tb1.J0099 as tb1_J0099"
        Sql1 = Sql1 & ",tb1.J0101 as tb1_J0101"
        Sql1 = Sql1 & ",tb1.J0102 as tb1_J0102"
        Sql1 = Sql1 & ",tb1.J0103 as tb1_J0103"
        Sql1 = Sql1 & ",tb1.J0105 as tb1_J0105"
        Sql1 = Sql1 & ",tb1.J0106 as tb1_J0106"
        Sql1 = Sql1 & ",tb1.J0108 as tb1_J0108"
        Sql1 = Sql1 & ",tb1.J0109 as tb1_J0109"
        Sql1 = Sql1 & ",tb1.J0111 as tb1_J0111"
        Sql1 = Sql1 & ",tb1.J0112 as tb1_J0112"
        Sql1 = Sql1 & ",tb1.J0113 as tb1_J0113"
        Sql1 = Sql1 & ",tb1.J0115 as tb1_J0115"
        Sql1 = Sql1 & ",tb1.J0116 as tb1_J0116"
        Sql1 = Sql1 & ",tb1.J0118 as tb1_J0118"
        Sql1 = Sql1 & ",tb1.J0119 as tb1_J0119"
        Sql1 = Sql1 & ",tb1.J0121 as tb1_J0121"
        Sql1 = Sql1 & ",tb1.J0122 as tb1_J0122"
        Sql1 = Sql1 & ",tb1.J0131 as tb1_J0131"
        Sql1 = Sql1 & ",tb1.J0132 as tb1_J0132"
        Sql1 = Sql1 & ",tb1.J0133 as tb1_J0133"
        Sql1 = Sql1 & ",tb1.J0135 as tb1_J0135"
        Sql1 = Sql1 & ",tb1.J0136 as tb1_J0136"
        Sql1 = Sql1 & ",tb1.J0137 as tb1_J0137"
        Sql1 = Sql1 & ",tb1.J0138 as tb1_J0138"
        Sql1 = Sql1 & ",tb1.J0139 as tb1_J0139"
        Sql1 = Sql1 & ",tb1.J0141 as tb1_J0141"
        Sql1 = Sql1 & ",tb1.J0142 as tb1_J0142"
        Sql1 = Sql1 & ",tb1.J0143 as tb1_J0143"
        Sql1 = Sql1 & ",tb1.J0145 as tb1_J0145"
        Sql1 = Sql1 & ",tb1.J0146 as tb1_J0146"
        Sql1 = Sql1 & ",tb1.J0147 as tb1_J0147"
        Sql1 = Sql1 & ",tb1.J0148 as tb1_J0148"
        Sql1 = Sql1 & ",tb1.J0149 as tb1_J0149"
        Sql1 = Sql1 & ",tb1.J0151 as tb1_J0151"
        Sql1 = Sql1 & ",tb1.J0152 as tb1_J0152"
        Sql1 = Sql1 & ",tb1.J0161 as tb1_J0161"
        Sql1 = Sql1 & ",tb1.J0162 as tb1_J0162"
        Sql1 = Sql1 & ",tb1.J0163 as tb1_J0163"
        Sql1 = Sql1 & ",tb1.J0165 as tb1_J0165"
        Sql1 = Sql1 & ",tb1.J0166 as tb1_J0166"
        Sql1 = Sql1 & ",tb1.J0167 as tb1_J0167"
        Sql1 = Sql1 & ",tb1.J0168 as tb1_J0168"
        Sql1 = Sql1 & ",tb1.J0169 as tb1_J0169"
        Sql1 = Sql1 & ",tb1.J0171 as tb1_J0171"
        Sql1 = Sql1 & ",tb1.J0172 as tb1_J0172"
        Sql1 = Sql1 & ",tb1.J0173 as tb1_J0173"
        Sql1 = Sql1 & ",tb1.J0175 as tb1_J0175"
        Sql1 = Sql1 & ",tb1.J0176 as tb1_J0176"
        Sql1 = Sql1 & ",tb1.J0177 as tb1_J0177"
        Sql1 = Sql1 & ",tb1.J0178 as tb1_J0178"
        Sql1 = Sql1 & ",tb1.J0179 as tb1_J0179"
        Sql1 = Sql1 & ",tb1.J0181 as tb1_J0181"
        Sql1 = Sql1 & ",tb1.J0182 as tb1_J0182"
        Sql1 = Sql1 & ",tb1.J0191 as tb1_J0191"
        Sql1 = Sql1 & ",tb1.J0192 as tb1_J0192"
        Sql1 = Sql1 & ",tb1.J0193 as tb1_J0193"

        Sql1 = Sql1 & " from JISY0932 as tb1"

        ' NENDO is compared as quoted text, while TCD and HCD are spliced in unquoted, so they are
        ' compared as numbers.
        Sql1 = Sql1 & "  where tb1.NENDO =  '" & FiscalYear & "' "
        Sql1 = Sql1 & " and  tb1.TCD =  " & PrefectureNumber.ToString()

        ' gikbn1 becomes a literal in the SQL, so at most one branch can hold. With 0, only the
        ' row whose HCD is InsurerNumber qualifies. With 1, every HCD whose 保険者マスタ row for the
        ' same TCD has SEL = 1 qualifies, and a missing master row makes the subquery NULL, which
        ' excludes that HCD. Any other gikbn1 matches nothing and the function returns True with
        ' no row changed. In all cases HCD must lie between 1 and 299; the leading zeros are plain
        ' numeric literals.
        Sql1 = Sql1 & "  and  ((tb1.HCD =  " & InsurerNumber.ToString() & "  and   " & gikbn1.ToString & " = 0) or " & _
            "( (select SEL from 保険者マスタ where  TCD = tb1.TCD " & _
            " and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1))" & _
            "  and  tb1.HCD between 001 and 299 "

        Try
            ' The reader stays open for the whole loop, and each row's UPDATE is issued through
            ' _database while it is still open.
            rs = _database.ExecuteSql2(Sql1)
            ' With no matching rows nothing is updated, and the result is still True.
            If rs.HasRows Then
                Do While rs.Read()

                    ' Every working variable below is assigned from the current row before it is
                    ' read, so no value from an earlier row leaks into the sums. Decimal keeps the
                    ' additions and subtractions exact; only the rounded share steps lose
                    ' precision.
                    Dim aaa_年度 As Date
                    Dim a_ア11 As Decimal
                    Dim a_ア12 As Decimal
                    Dim a_ア15 As Decimal
                    Dim a_ア16 As Decimal
                    Dim a_ア17 As Decimal
                    Dim c1_ｳ61 As Decimal
                    Dim b_イ11 As Decimal
                    Dim b_イ12 As Decimal
                    Dim b_イ15 As Decimal
                    Dim b_イ16 As Decimal
                    Dim b_イ17 As Decimal
                    Dim e_オ11 As Decimal
                    Dim c3_ｳ24 As Decimal
                    Dim c3_ｳ29 As Decimal
                    Dim d_I11 As Decimal
                    Dim d_I12 As Decimal
                    Dim d_I15 As Decimal
                    Dim d_I16 As Decimal
                    Dim d_I17 As Decimal
                    Dim a_ア24 As Decimal
                    Dim a_ア25 As Decimal
                    Dim a_ア26 As Decimal
                    Dim a_ア27 As Decimal
                    Dim c4_ｳ33 As Decimal
                    Dim c4_ｳ37 As Decimal
                    Dim b_イ24 As Decimal
                    Dim b_イ25 As Decimal
                    Dim b_イ26 As Decimal
                    Dim b_イ27 As Decimal
                    Dim d_I24 As Decimal
                    Dim d_I25 As Decimal
                    Dim b_イ31 As Decimal
                    Dim b_イ32 As Decimal
                    Dim b_イ35 As Decimal
                    Dim b_イ36 As Decimal
                    Dim d_I31 As Decimal
                    Dim d_I32 As Decimal
                    Dim d_I35 As Decimal
                    Dim d_I36 As Decimal
                    Dim e_オ31 As Decimal
                    Dim e_オ32 As Decimal
                    Dim e_オ35 As Decimal
                    Dim e_オ36 As Decimal
                    Dim e_オ37 As Decimal
                    Dim c_ウ11 As Decimal
                    Dim c_ウ12 As Decimal
                    Dim c_ウ15 As Decimal
                    Dim c_ウ16 As Decimal
                    Dim c_ウ21 As Decimal
                    Dim c_ウ22 As Decimal
                    Dim c_ウ25 As Decimal
                    Dim c_ウ26 As Decimal
                    Dim c_ウ27 As Decimal
                    Dim c1_ｳ22 As Decimal
                    Dim aa3 As Decimal
                    Dim aa4 As Decimal
                    Dim bb11 As Decimal
                    Dim bb12 As Decimal
                    Dim c3_ｳ23 As Decimal
                    Dim dd12 As Decimal
                    Dim なしA3 As Decimal
                    Dim なしA4 As Decimal
                    Dim b_イ61 As Decimal
                    Dim b_イ62 As Decimal
                    Dim c3_ｳ27 As Decimal
                    Dim c3_ｳ28 As Decimal
                    Dim d_I63 As Decimal
                    Dim d_I64 As Decimal
                    Dim a_ア65 As Decimal
                    Dim a_ア66 As Decimal
                    Dim d_I41 As Decimal
                    Dim d_I42 As Decimal
                    Dim d_I43 As Decimal
                    Dim d_I44 As Decimal
                    Dim e_オ41 As Decimal
                    Dim e_オ42 As Decimal
                    Dim d_I45 As Decimal
                    Dim d_I46 As Decimal
                    Dim c_ウ41 As Decimal
                    Dim c_ウ42 As Decimal
                    Dim c_ウ43 As Decimal
                    Dim c_ウ44 As Decimal
                    Dim c_ウ45 As Decimal
                    Dim c_ウ46 As Decimal
                    Dim bbb_イ計 As Decimal
                    Dim c_ウ計 As Decimal

                    ' NENDO is converted to Date on assignment. This Date, not the raw column
                    ' value, later builds the 基礎率 filter.
                    aaa_年度 = rs("tb1_NENDO")

                    ' CDec throws on a NULL column, and the Catch below turns that into a failure
                    ' of the whole run. Non-NULL numeric values of any type become Decimal.
                    a_ア11 = CDec(rs("tb1_J0011"))
                    a_ア12 = CDec(rs("tb1_J0012"))
                    a_ア15 = CDec(rs("tb1_J0015"))
                    a_ア16 = CDec(rs("tb1_J0016"))
                    a_ア17 = CDec(rs("tb1_J0017"))

                    ' Each Refer2 call fetches one JISY08F32C column for the row matching this
                    ' row's NENDO, TCD and HCD, with an empty fourth argument. The result is
                    ' converted to Decimal on assignment.
                    c1_ｳ61 = Refer2("JISY08F32C", "J1508", _
                                    "NENDO = '" & rs("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rs("tb1_TCD") & " And " & "HCD" & " = " & rs("tb1_HCD"), "")
                    ' Values read from the ...08 columns (J1508, J2508, J3508, J4508) all end up
                    ' in bbb_イ計, and values read from the ...09 columns all end up in c_ウ計. They
                    ' are also stored unchanged further down.
                    b_イ11 = Refer2("JISY08F32C", "J1509", _
                                    "NENDO = '" & rs("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rs("tb1_TCD") & " And " & "HCD" & " = " & rs("tb1_HCD"), "")

                    ' The variable suffixes do not follow the column numbers here: b_イ12 through
                    ' b_イ17 read J0031, J0032, J0035 and J0036, and e_オ11 reads J0037.
                    b_イ12 = CDec(rs("tb1_J0031"))
                    b_イ15 = CDec(rs("tb1_J0032"))
                    b_イ16 = CDec(rs("tb1_J0035"))
                    b_イ17 = CDec(rs("tb1_J0036"))
                    e_オ11 = CDec(rs("tb1_J0037"))

                    ' J2508 and J2509 are stored again as J0048 and J0049 and also enter the なしA3
                    ' and なしA4 sums.
                    c3_ｳ24 = Refer2("JISY08F32C", "J2508", _
                                    "NENDO = '" & rs("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rs("tb1_TCD") & " And " & "HCD" & " = " & rs("tb1_HCD"), "")

                    c3_ｳ29 = Refer2("JISY08F32C", "J2509", _
                                    "NENDO = '" & rs("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rs("tb1_TCD") & " And " & "HCD" & " = " & rs("tb1_HCD"), "")

                    ' d_I11 to d_I17 come from J0051 to J0057. d_I12 and d_I16 are used only in
                    ' the J0053 remainder, and d_I17 is added to the rounded share in dd12.
                    d_I11 = CDec(rs("tb1_J0051"))
                    d_I12 = CDec(rs("tb1_J0052"))
                    d_I15 = CDec(rs("tb1_J0055"))
                    d_I16 = CDec(rs("tb1_J0056"))
                    d_I17 = CDec(rs("tb1_J0057"))
                    ' The a_ア2x values give J0073, J0078 and J0079 directly, and through b_イ61 and
                    ' b_イ62 they reach J0121 and J0122.
                    a_ア24 = CDec(rs("tb1_J0071"))
                    a_ア25 = CDec(rs("tb1_J0072"))
                    a_ア26 = CDec(rs("tb1_J0075"))
                    a_ア27 = CDec(rs("tb1_J0076"))

                    ' J3508 and J3509 are stored as J0088 and J0089 and added into a_ア65 and
                    ' a_ア66.
                    c4_ｳ33 = Refer2("JISY08F32C", "J3508", _
                                    "NENDO = '" & rs("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rs("tb1_TCD") & " And " & "HCD" & " = " & rs("tb1_HCD"), "")

                    c4_ｳ37 = Refer2("JISY08F32C", "J3509", _
                                    "NENDO = '" & rs("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rs("tb1_TCD") & " And " & "HCD" & " = " & rs("tb1_HCD"), "")

                    ' b_イ24 to b_イ27 give J0093 directly and J0098 and J0099 through c3_ｳ27 and
                    ' c3_ｳ28.
                    b_イ24 = CDec(rs("tb1_J0091"))
                    b_イ25 = CDec(rs("tb1_J0092"))
                    b_イ26 = CDec(rs("tb1_J0095"))
                    b_イ27 = CDec(rs("tb1_J0096"))

                    ' J4508 and J4509 become J0108 and J0109 and join the a_ア65 and a_ア66 totals.
                    d_I24 = Refer2("JISY08F32C", "J4508", _
                                    "NENDO = '" & rs("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rs("tb1_TCD") & " And " & "HCD" & " = " & rs("tb1_HCD"), "")

                    d_I25 = Refer2("JISY08F32C", "J4509", _
                                    "NENDO = '" & rs("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rs("tb1_TCD") & " And " & "HCD" & " = " & rs("tb1_HCD"), "")

                    ' b_イ31 to b_イ36 give J0113 directly and J0118 and J0119 through d_I63 and
                    ' d_I64.
                    b_イ31 = CDec(rs("tb1_J0111"))
                    b_イ32 = CDec(rs("tb1_J0112"))
                    b_イ35 = CDec(rs("tb1_J0115"))
                    b_イ36 = CDec(rs("tb1_J0116"))
                    ' d_I31 minus d_I35 is the base that is split into a 7/10 share and a rate
                    ' share further down.
                    d_I31 = CDec(rs("tb1_J0131"))
                    d_I32 = CDec(rs("tb1_J0132"))
                    d_I35 = CDec(rs("tb1_J0135"))
                    d_I36 = CDec(rs("tb1_J0136"))
                    ' The e_オ3x values form a block that is merged into the d_I4x totals rather
                    ' than totalled on its own.
                    e_オ31 = CDec(rs("tb1_J0141"))
                    e_オ32 = CDec(rs("tb1_J0142"))
                    e_オ35 = CDec(rs("tb1_J0145"))
                    e_オ36 = CDec(rs("tb1_J0146"))
                    e_オ37 = CDec(rs("tb1_J0147"))
                    ' The c_ウ values form two pairs, from J0161 to J0166 and from J0171 to J0177.
                    ' Only the first pair is rounded.
                    c_ウ11 = CDec(rs("tb1_J0161"))
                    c_ウ12 = CDec(rs("tb1_J0162"))
                    c_ウ15 = CDec(rs("tb1_J0165"))
                    c_ウ16 = CDec(rs("tb1_J0166"))
                    c_ウ21 = CDec(rs("tb1_J0171"))
                    c_ウ22 = CDec(rs("tb1_J0172"))
                    c_ウ25 = CDec(rs("tb1_J0175"))
                    c_ウ26 = CDec(rs("tb1_J0176"))
                    c_ウ27 = CDec(rs("tb1_J0177"))

                    ' 基礎率テーブルの改修
                    c1_ｳ22 = Refer2("基礎率", "率", _
                                    "年度 = '" & aaa_年度 & "' And 区分コード = 09", "")
                    ' c1_ｳ22, the 率 fetched just above from 基礎率 for 区分コード 09, is used as a
                    ' multiplier in d_I43 and c_ウ42 and is stored as J0001. Its 年度 filter is built
                    ' from aaa_年度, so the literal is the Date's text form, not the raw NENDO text
                    ' used by the JISY08F32C lookups. aa3 and aa4 start the first pair of block
                    ' totals.
                    aa3 = a_ア11 - a_ア15     ' （ア－11）－（ア－15）
                    aa4 = a_ア12 + a_ア17     ' （ア－12＋ア－17）
                    bb11 = b_イ12 - b_イ16
                    ' bb12 takes 7/10 of bb11 through _common.Round with 0 places and ROUND_DOWN
                    ' and formats it as grouped digits. The + with the Decimal e_オ11 then converts
                    ' that text back to a number before adding. Example: bb11 = 1235 gives 864.5
                    ' before rounding. If that rounds to 864, bb12 is 864 plus e_オ11. The grouped
                    ' text must parse back under the current culture.
                    bb12 = String.Format("{0:###,###,###,##0}", _common.Round(bb11 * 7 / 10, 0, enmRoundType.ROUND_DOWN)) + e_オ11
                    c3_ｳ23 = d_I11 - d_I15
                    ' dd12 applies the same 7/10 rule to c3_ｳ23 and adds d_I17. It sits on the
                    ' share side of the first block, as bb12 does.
                    dd12 = String.Format("{0:###,###,###,##0}", _common.Round(c3_ｳ23 * 7 / 10, 0, enmRoundType.ROUND_DOWN)) + d_I17
                    なしA3 = aa3 + c1_ｳ61 + bb11 + c3_ｳ24 + c3_ｳ23
                    なしA4 = aa4 + b_イ11 + bb12 + c3_ｳ29 + dd12
                    ' なしA3 (differences plus the ...08 lookups) and なしA4 (remainders, shares and
                    ' the ...09 lookups), summed just above, close the first block. This second
                    ' block uses only differences and plain copies, with no rounding.
                    b_イ61 = a_ア24 - a_ア26
                    b_イ62 = a_ア25
                    c3_ｳ27 = b_イ24 - b_イ26
                    c3_ｳ28 = b_イ25
                    d_I63 = b_イ31 - b_イ35
                    d_I64 = b_イ32
                    ' a_ア65 and a_ア66 are the second block's totals, later written as J0121 and
                    ' J0122.
                    a_ア65 = b_イ61 + c4_ｳ33 + c3_ｳ27 + d_I24 + d_I63
                    a_ア66 = b_イ62 + c4_ｳ37 + c3_ｳ28 + d_I25 + d_I64

                    ' d_I41 is split two ways from the same base. d_I42 is its 7/10 share and
                    ' d_I43 its c1_ｳ22 share, each rounded separately before they are added in
                    ' d_I44. Example: d_I41 = 1000 with rate 0.1 gives 700 + 100 = 800.
                    d_I41 = d_I31 - d_I35
                    ' String.Format produces grouped text, and the assignment to Decimal converts
                    ' it back, so the stored value is the rounded figure.
                    d_I42 = String.Format("{0:###,###,###,##0}", _common.Round(d_I41 * 7 / 10, 0, enmRoundType.ROUND_DOWN))
                    d_I43 = String.Format("{0:###,###,###,##0}", _common.Round(d_I41 * c1_ｳ22, 0, enmRoundType.ROUND_DOWN))
                    d_I44 = d_I42 + d_I43
                    ' The オ block adds into the d_I totals: differences into d_I45, remainders
                    ' plus shares into d_I46.
                    e_オ41 = e_オ31 - e_オ35
                    e_オ42 = e_オ32 + e_オ37
                    d_I45 = d_I41 + e_オ41
                    d_I46 = d_I44 + e_オ42
                    c_ウ41 = c_ウ11 - c_ウ15
                    ' 0.7 is a Double literal, so 7/10 plus the rate is applied in Double and
                    ' rounded once. d_I44 instead rounds each share on its own, so the two methods
                    ' need not agree for the same base and rate. Example: c_ウ41 = 1000 with rate
                    ' 0.1 gives 800.
                    c_ウ42 = String.Format("{0:###,###,###,##0}", _common.Round(c_ウ41 * (0.7 + c1_ｳ22), 0, enmRoundType.ROUND_DOWN))
                    ' The second ウ pair is not rounded. c_ウ45 and c_ウ46 then combine both pairs.
                    c_ウ43 = c_ウ21 - c_ウ25
                    c_ウ44 = c_ウ22 + c_ウ27
                    c_ウ45 = c_ウ41 + c_ウ43
                    c_ウ46 = c_ウ42 + c_ウ44
                    ' bbb_イ計 sums the difference-side totals of all four blocks, and c_ウ計 sums the
                    ' share-side totals. Their quotient becomes J0193.
                    bbb_イ計 = なしA3 + a_ア65 + d_I45 + c_ウ45
                    c_ウ計 = なしA4 + a_ア66 + d_I46 + c_ウ46


                    ' The UPDATE is built as text. In VB, & binds more loosely than + and -, so
                    ' each expression below is evaluated as a Decimal first and then appended in
                    ' its string form.
                    Dim Sql As String = ""
                    Sql = "UPDATE JISY0932 SET "
                    ' J0001 is overwritten with the rate used for d_I43 and c_ウ42 on this row.
                    Sql = Sql & " J0001 =  " & c1_ｳ22

                    ' J0013 is J0011 minus J0012, J0015 and J0016. J0018 and J0019 repeat aa3 and
                    ' aa4.
                    Sql = Sql & ",J0013 =  " & a_ア11 - a_ア12 - a_ア15 - a_ア16

                    Sql = Sql & ",J0018 =  " & a_ア11 - a_ア15

                    Sql = Sql & ",J0019 =  " & a_ア12 + a_ア17

                    ' J0021, J0022, J0023, J0025, J0026 and J0027 are copied from J1501 to J1506
                    ' in that order. Each copy is a separate Refer2 call with the same row filter.
                    Sql = Sql & ",J0021 =  " & Refer2("JISY08F32C", "J1501", _
                                    "NENDO = '" & rs("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rs("tb1_TCD") & " And " & "HCD" & " = " & rs("tb1_HCD"), "")
                    Sql = Sql & ",J0022 =  " & Refer2("JISY08F32C", "J1502", _
                                    "NENDO = '" & rs("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rs("tb1_TCD") & " And " & "HCD" & " = " & rs("tb1_HCD"), "")
                    Sql = Sql & ",J0023 =  " & Refer2("JISY08F32C", "J1503", _
                                    "NENDO = '" & rs("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rs("tb1_TCD") & " And " & "HCD" & " = " & rs("tb1_HCD"), "")
                    Sql = Sql & ",J0025 =  " & Refer2("JISY08F32C", "J1504", _
                                    "NENDO = '" & rs("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rs("tb1_TCD") & " And " & "HCD" & " = " & rs("tb1_HCD"), "")
                    Sql = Sql & ",J0026 =  " & Refer2("JISY08F32C", "J1505", _
                                    "NENDO = '" & rs("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rs("tb1_TCD") & " And " & "HCD" & " = " & rs("tb1_HCD"), "")
                    Sql = Sql & ",J0027 =  " & Refer2("JISY08F32C", "J1506", _
                                    "NENDO = '" & rs("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rs("tb1_TCD") & " And " & "HCD" & " = " & rs("tb1_HCD"), "")
                    ' J0028 and J0029 store the J1508 and J1509 values fetched earlier, the same
                    ' ones summed into なしA3 and なしA4.
                    Sql = Sql & ",J0028 =  " & c1_ｳ61
                    Sql = Sql & ",J0029 =  " & b_イ11
                    ' J0033 is J0031 minus J0032, J0035 and J0036, through the offset variables
                    ' read earlier. J0038 repeats bb11.
                    Sql = Sql & ",J0033 =  " & b_イ12 - b_イ15 - b_イ16 - b_イ17
                    Sql = Sql & ",J0038 =  " & b_イ12 - b_イ16
                    ' J0039 stores bb12, the rounded 7/10 share plus e_オ11.
                    Sql = Sql & ",J0039 =  " & bb12
                    ' J0041 to J0047 (skipping J0044) copy J2501 to J2506, in the same way as the
                    ' J0021 group.
                    Sql = Sql & ",J0041 =  " & Refer2("JISY08F32C", "J2501", _
                                    "NENDO = '" & rs("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rs("tb1_TCD") & " And " & "HCD" & " = " & rs("tb1_HCD"), "")
                    Sql = Sql & ",J0042 =  " & Refer2("JISY08F32C", "J2502", _
                                    "NENDO = '" & rs("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rs("tb1_TCD") & " And " & "HCD" & " = " & rs("tb1_HCD"), "")
                    Sql = Sql & ",J0043 =  " & Refer2("JISY08F32C", "J2503", _
                                    "NENDO = '" & rs("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rs("tb1_TCD") & " And " & "HCD" & " = " & rs("tb1_HCD"), "")
                    Sql = Sql & ",J0045 =  " & Refer2("JISY08F32C", "J2504", _
                                    "NENDO = '" & rs("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rs("tb1_TCD") & " And " & "HCD" & " = " & rs("tb1_HCD"), "")
                    Sql = Sql & ",J0046 =  " & Refer2("JISY08F32C", "J2505", _
                                    "NENDO = '" & rs("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rs("tb1_TCD") & " And " & "HCD" & " = " & rs("tb1_HCD"), "")
                    Sql = Sql & ",J0047 =  " & Refer2("JISY08F32C", "J2506", _
                                    "NENDO = '" & rs("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rs("tb1_TCD") & " And " & "HCD" & " = " & rs("tb1_HCD"), "")


                    Sql = Sql & ",J0048 =  " & c3_ｳ24
                    Sql = Sql & ",J0049 =  " & c3_ｳ29
                    ' J0053, J0058 and J0059 follow the J0013, J0018 and J0019 pattern for the
                    ' d_I1x values, with dd12 on the share side.
                    Sql = Sql & ",J0053 =  " & d_I11 - d_I12 - d_I15 - d_I16
                    Sql = Sql & ",J0058 =  " & d_I11 - d_I15
                    Sql = Sql & ",J0059 =  " & dd12
                    ' J0061 and J0062 repeat the expressions of なしA3 and なしA4, so the stored
                    ' values match those that went into the grand totals. Both places must change
                    ' together.
                    Sql = Sql & ",J0061 =  " & aa3 + c1_ｳ61 + bb11 + c3_ｳ24 + c3_ｳ23

                    Sql = Sql & ",J0062 =  " & aa4 + b_イ11 + bb12 + c3_ｳ29 + dd12

                    ' This block has no rounded share: J0079 is a_ア25 itself and J0078 is a_ア24
                    ' minus a_ア26.
                    Sql = Sql & ",J0073 =  " & a_ア24 - a_ア25 - a_ア26 - a_ア27
                    Sql = Sql & ",J0078 =  " & a_ア24 - a_ア26
                    Sql = Sql & ",J0079 =  " & a_ア25
                    ' This group has five lookups: J3501 to J3505 go into J0081, J0082, J0083,
                    ' J0085 and J0086.
                    Sql = Sql & ",J0081 =  " & Refer2("JISY08F32C", "J3501", _
                            "NENDO = '" & rs("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rs("tb1_TCD") & " And " & "HCD" & " = " & rs("tb1_HCD"), "")
                    Sql = Sql & ",J0082 =  " & Refer2("JISY08F32C", "J3502", _
                            "NENDO = '" & rs("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rs("tb1_TCD") & " And " & "HCD" & " = " & rs("tb1_HCD"), "")
                    Sql = Sql & ",J0083 =  " & Refer2("JISY08F32C", "J3503", _
                            "NENDO = '" & rs("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rs("tb1_TCD") & " And " & "HCD" & " = " & rs("tb1_HCD"), "")
                    Sql = Sql & ",J0085 =  " & Refer2("JISY08F32C", "J3504", _
                            "NENDO = '" & rs("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rs("tb1_TCD") & " And " & "HCD" & " = " & rs("tb1_HCD"), "")
                    Sql = Sql & ",J0086 =  " & Refer2("JISY08F32C", "J3505", _
                            "NENDO = '" & rs("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rs("tb1_TCD") & " And " & "HCD" & " = " & rs("tb1_HCD"), "")
                    Sql = Sql & ",J0088 =  " & c4_ｳ33
                    Sql = Sql & ",J0089 =  " & c4_ｳ37
                    ' J0093, J0098 and J0099 follow the same remainder, difference and copy
                    ' pattern for the b_イ2x values.
                    Sql = Sql & ",J0093 =  " & b_イ24 - b_イ25 - b_イ26 - b_イ27
                    Sql = Sql & ",J0098 =  " & b_イ24 - b_イ26
                    Sql = Sql & ",J0099 =  " & b_イ25
                    ' J0101 to J0106 (skipping J0104) copy J4501 to J4505. J0108 and J0109 below
                    ' then take J4508 and J4509.
                    Sql = Sql & ",J0101 =  " & Refer2("JISY08F32C", "J4501", _
                            "NENDO = '" & rs("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rs("tb1_TCD") & " And " & "HCD" & " = " & rs("tb1_HCD"), "")
                    Sql = Sql & ",J0102 =  " & Refer2("JISY08F32C", "J4502", _
                            "NENDO = '" & rs("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rs("tb1_TCD") & " And " & "HCD" & " = " & rs("tb1_HCD"), "")
                    Sql = Sql & ",J0103 =  " & Refer2("JISY08F32C", "J4503", _
                            "NENDO = '" & rs("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rs("tb1_TCD") & " And " & "HCD" & " = " & rs("tb1_HCD"), "")
                    Sql = Sql & ",J0105 =  " & Refer2("JISY08F32C", "J4504", _
                            "NENDO = '" & rs("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rs("tb1_TCD") & " And " & "HCD" & " = " & rs("tb1_HCD"), "")
                    Sql = Sql & ",J0106 =  " & Refer2("JISY08F32C", "J4505", _
                            "NENDO = '" & rs("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rs("tb1_TCD") & " And " & "HCD" & " = " & rs("tb1_HCD"), "")
                    Sql = Sql & ",J0108 =  " & d_I24
                    Sql = Sql & ",J0109 =  " & d_I25
                    ' J0113, J0118 and J0119 follow the same pattern for the b_イ3x values. J0118
                    ' and J0119 equal d_I63 and d_I64.
                    Sql = Sql & ",J0113 =  " & b_イ31 - b_イ32 - b_イ35 - b_イ36
                    Sql = Sql & ",J0118 =  " & b_イ31 - b_イ35
                    Sql = Sql & ",J0119 =  " & b_イ32
                    ' J0121 and J0122 repeat the a_ア65 and a_ア66 expressions.
                    Sql = Sql & ",J0121 =  " & b_イ61 + c4_ｳ33 + c3_ｳ27 + d_I24 + d_I63
                    Sql = Sql & ",J0122 =  " & b_イ62 + c4_ｳ37 + c3_ｳ28 + d_I25 + d_I64
                    ' J0138 is d_I41, and J0139 stores d_I44, the sum of the two separately
                    ' rounded shares of d_I41.
                    Sql = Sql & ",J0133 =  " & d_I31 - d_I32 - d_I35 - d_I36
                    Sql = Sql & ",J0138 =  " & d_I31 - d_I35
                    Sql = Sql & ",J0139 =  " & d_I44
                    ' J0148 and J0149 equal e_オ41 and e_オ42. J0151 and J0152 equal d_I45 and
                    ' d_I46.
                    Sql = Sql & ",J0143 =  " & e_オ31 - e_オ32 - e_オ35 - e_オ36

                    Sql = Sql & ",J0148 =  " & e_オ31 - e_オ35
                    Sql = Sql & ",J0149 =  " & e_オ32 + e_オ37
                    Sql = Sql & ",J0151 =  " & d_I41 + e_オ41
                    Sql = Sql & ",J0152 =  " & d_I44 + e_オ42
                    ' J0168 is c_ウ41, and J0169 stores c_ウ42, the combined share rounded once.
                    Sql = Sql & ",J0163 =  " & c_ウ11 - c_ウ12 - c_ウ15 - c_ウ16
                    Sql = Sql & ",J0168 =  " & c_ウ11 - c_ウ15
                    Sql = Sql & ",J0169 =  " & c_ウ42
                    ' J0178 and J0179 equal c_ウ43 and c_ウ44. J0181 and J0182 equal c_ウ45 and
                    ' c_ウ46.
                    Sql = Sql & ",J0173 =  " & c_ウ21 - c_ウ22 - c_ウ25 - c_ウ26
                    Sql = Sql & ",J0178 =  " & c_ウ21 - c_ウ25
                    Sql = Sql & ",J0179 =  " & c_ウ22 + c_ウ27
                    Sql = Sql & ",J0181 =  " & c_ウ41 + c_ウ43
                    Sql = Sql & ",J0182 =  " & c_ウ42 + c_ウ44
                    ' J0191 and J0192 repeat the bbb_イ計 and c_ウ計 expressions, the two grand
                    ' totals.
                    Sql = Sql & ",J0191 =  " & なしA3 + a_ア65 + d_I45 + c_ウ45
                    Sql = Sql & ",J0192 =  " & なしA4 + a_ア66 + d_I46 + c_ウ46

                    ' Decimal division by zero throws, so a zero difference total writes 0 instead
                    ' of a ratio.
                    If (bbb_イ計 = 0) Then
                        Sql = Sql & ",J0193 =  " & 0
                    Else
                        ' Otherwise J0193 is c_ウ計 / bbb_イ計, rounded to 8 places with ROUND_OFF and
                        ' written with exactly 8 decimals. Example: 3 / 4 gives 0.75000000.
                        Sql = Sql & ",J0193 =  " & String.Format("{0:###########0.00000000}", _common.Round(c_ウ計 / bbb_イ計, 8, enmRoundType.ROUND_OFF))
                    End If
                    ' PKSEQ from the same reader row picks the row to rewrite, so each selected
                    ' row is updated once, from its own values and lookups.
                    Sql = Sql & " where PKSEQ = " & rs("tb1_PKSEQ") & ";"

                    ' Each row is written as soon as it is computed, before the next row is read.
                    _database.ExecuteSql(Sql)

                Loop
            End If
            rt = True

        Catch ex As Exception
            ' Any failure (a NULL column, a lookup that cannot convert, or a SQL error) is
            ' rethrown with the function name prefixed to the message and the original kept as the
            ' inner exception.
            Throw New Exception("J07033更 " + ex.Message, ex)

        Finally
            ' The reader is disposed on both success and failure. It is Nothing only if
            ' ExecuteSql2 failed before returning.
            If rs IsNot Nothing Then
                rs.Dispose()
            End If
        End Try

        ' Reached only after the loop completes, so the value returned here is always True.
        Return rt

    End Function

End Class
