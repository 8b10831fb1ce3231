' Recalculates derived amount columns of JISY08K7 rows with KBN '7316' for FiscalYear and
' PrefectureNumber, either for the single insurer InsurerNumber or for every insurer marked SEL =
' 1 in 保険者マスタ, as chosen by gikbn1. One SELECT opens a reader over the matching rows. For each row
' the stored amounts are read, further values come from JISY08KF732 and a rate from 基礎率 through
' Refer2, and differences, weighted amounts and totals are computed in local variables. Those
' results are written back with one UPDATE per row keyed by PKSEQ, through the same _database used
' for the query.
Option Explicit On

Partial Public Class ClsKousinJ

    ''' <summary>
    ''' Returns True once every matching row has been recalculated, including when no row matches.
    ''' Any failure is rethrown, so a caller gets True or an exception, never False. gikbn1 sets the
    ''' scope: 0 limits the work to HCD = InsurerNumber, 1 covers every HCD whose 保険者マスタ row has SEL
    ''' = 1, and any other value matches no row under the WHERE clause built below.
    ''' </summary>
    Function J070316更(gikbn1 As Integer) As Boolean

        ' Declared outside the Try so the Finally block can dispose it; it stays Nothing if
        ' ExecuteSql2 throws.
        Dim myReader As Odbc.OdbcDataReader = Nothing

        ' Default result, replaced by True only after the loop finishes without an exception.
        J070316更 = False

        ' The tb1_ aliases are the names the loop reads columns by, so renaming an alias here
        ' needs the same change in every myReader lookup. Several selected columns are recomputed
        ' below rather than read.
        Dim sSQL As String = "select "
        sSQL += " tb1.PKSEQ as tb1_PKSEQ"
        sSQL += ",tb1.NENDO as tb1_NENDO"
        sSQL += ",tb1.TUKI as tb1_TUKI"
        sSQL += ",tb1.TCD as tb1_TCD"
        sSQL += ",tb1.HCD as tb1_HCD"
        sSQL += ",tb1.DIV as tb1_DIV"
        sSQL += ",tb1.KBN as tb1_KBN"
        sSQL += ",tb1.CHKKEY as tb1_CHKKEY"
        sSQL += ",tb1.J0001 as tb1_J0001"
        sSQL += ",tb1.J0011 as tb1_J0011"
        sSQL += ",tb1.J0012 as tb1_J0012"
        sSQL += ",tb1.J0013 as tb1_J0013"
        sSQL += ",tb1.J0015 as tb1_J0015"
        sSQL += ",tb1.J0016 as tb1_J0016"
        sSQL += ",tb1.J0017 as tb1_J0017"
        sSQL += ",tb1.J0018 as tb1_J0018"
        sSQL += ",tb1.J0019 as tb1_J0019"
        sSQL += ",tb1.J0021 as tb1_J0021"
        sSQL += ",tb1.J0022 as tb1_J0022"
        sSQL += ",tb1.J0023 as tb1_J0023"
        sSQL += ",tb1.J0025 as tb1_J0025"
        sSQL += ",tb1.J0026 as tb1_J0026"
        sSQL += ",tb1.J0027 as tb1_J0027"
        sSQL += ",tb1.J0028 as tb1_J0028"
        sSQL += ",tb1.J0029 as tb1_J0029"
        sSQL += ",tb1.J0031 as tb1_J0031"
        sSQL += ",tb1.J0032 as tb1_J0032"
        sSQL += ",tb1.J0033 as tb1_J0033"
        sSQL += ",tb1.J0035 as tb1_J0035"
        sSQL += ",tb1.J0036 as tb1_J0036"
        sSQL += ",tb1.J0037 as tb1_J0037"
        sSQL += ",tb1.J0038 as tb1_J0038"
        sSQL += ",tb1.J0039 as tb1_J0039"
        sSQL += ",tb1.J0041 as tb1_J0041"
        sSQL += ",tb1.J0042 as tb1_J0042"
        sSQL += ",tb1.J0043 as tb1_J0043"
        sSQL += ",tb1.J0045 as tb1_J0045"
        sSQL += ",tb1.J0046 as tb1_J0046"
        sSQL += ",tb1.J0047 as tb1_J0047"
        sSQL += ",tb1.J0048 as tb1_J0048"
        sSQL += ",tb1.J0049 as tb1_J0049"
        sSQL += ",tb1.J0051 as tb1_J0051"
        sSQL += ",tb1.J0052 as tb1_J0052"
        sSQL += ",tb1.J0053 as tb1_J0053"
        sSQL += ",tb1.J0055 as tb1_J0055"
        sSQL += ",tb1.J0056 as tb1_J0056"
        sSQL += ",tb1.J0057 as tb1_J0057"
        sSQL += ",tb1.J0058 as tb1_J0058"
        sSQL += ",tb1.J0059 as tb1_J0059"
        sSQL += ",tb1.J0061 as tb1_J0061"
        sSQL += ",tb1.J0062 as tb1_J0062"
        sSQL += ",tb1.J0063 as tb1_J0063"
        sSQL += ",tb1.J0071 as tb1_J0071"
        sSQL += ",tb1.J0072 as tb1_J0072"
        sSQL += ",tb1.J0073 as tb1_J0073"
        sSQL += ",tb1.J0075 as tb1_J0075"
        sSQL += ",tb1.J0076 as tb1_J0076"
        sSQL += ",tb1.J0078 as tb1_J0078"
        sSQL += ",tb1.J0079 as tb1_J0079"
        sSQL += ",tb1.J0081 as tb1_J0081"
        sSQL += ",tb1.J0082 as tb1_J0082"
        sSQL += ",tb1.J0083 as tb1_J0083"
        sSQL += ",tb1.J0085 as tb1_J0085"
        sSQL += ",tb1.J0086 as tb1_J0086"
        sSQL += ",tb1.J0088 as tb1_J0088"
        sSQL += ",tb1.J0089 as tb1_J0089"
        sSQL += ",tb1.J0091 as tb1_J0091"
        sSQL += ",tb1.J0092 as tb1_J0092"
        sSQL += ",tb1.J0093 as tb1_J0093"
        sSQL += ",tb1.J0095 as tb1_J0095"
        sSQL += ",tb1.J0096 as tb1_J0096"
        sSQL += ",tb1.J0098 as tb1_J0098"
        sSQL += ",tb1.J0099 as tb1_J0099"
        sSQL += ",tb1.J0101 as tb1_J0101"
        sSQL += ",tb1.J0102 as tb1_J0102"
        sSQL += ",tb1.J0103 as tb1_J0103"
        sSQL += ",tb1.J0105 as tb1_J0105"
        sSQL += ",tb1.J0106 as tb1_J0106"
        sSQL += ",tb1.J0108 as tb1_J0108"
        sSQL += ",tb1.J0109 as tb1_J0109"
        sSQL += ",tb1.J0111 as tb1_J0111"
        sSQL += ",tb1.J0112 as tb1_J0112"
        sSQL += ",tb1.J0113 as tb1_J0113"
        sSQL += ",tb1.J0115 as tb1_J0115"
        sSQL += ",tb1.J0116 as tb1_J0116"
        sSQL += ",tb1.J0118 as tb1_J0118"
        sSQL += ",tb1.J0119 as tb1_J0119"
        sSQL += ",tb1.J0121 as tb1_J0121"
        sSQL += ",tb1.J0122 as tb1_J0122"
        sSQL += ",tb1.J0123 as tb1_J0123"
        sSQL += ",tb1.J0131 as tb1_J0131"
        sSQL += ",tb1.J0132 as tb1_J0132"
        sSQL += ",tb1.J0133 as tb1_J0133"
        sSQL += ",tb1.J0135 as tb1_J0135"
        sSQL += ",tb1.J0136 as tb1_J0136"
        sSQL += ",tb1.J0137 as tb1_J0137"
        sSQL += ",tb1.J0138 as tb1_J0138"
        sSQL += ",tb1.J0139 as tb1_J0139"
        sSQL += ",tb1.J0141 as tb1_J0141"
        sSQL += ",tb1.J0142 as tb1_J0142"
        sSQL += ",tb1.J0143 as tb1_J0143"
        sSQL += ",tb1.J0145 as tb1_J0145"
        sSQL += ",tb1.J0146 as tb1_J0146"
        sSQL += ",tb1.J0147 as tb1_J0147"
        sSQL += ",tb1.J0148 as tb1_J0148"
        sSQL += ",tb1.J0149 as tb1_J0149"
        sSQL += ",tb1.J0151 as tb1_J0151"
        sSQL += ",tb1.J0152 as tb1_J0152"
        sSQL += ",tb1.J0161 as tb1_J0161"
        sSQL += ",tb1.J0162 as tb1_J0162"
        sSQL += ",tb1.J0163 as tb1_J0163"
        sSQL += ",tb1.J0165 as tb1_J0165"
        sSQL += ",tb1.J0166 as tb1_J0166"
        sSQL += ",tb1.J0167 as tb1_J0167"
        sSQL += ",tb1.J0168 as tb1_J0168"
        sSQL += ",tb1.J0169 as tb1_J0169"
        sSQL += ",tb1.J0171 as tb1_J0171"
        sSQL += ",tb1.J0172 as tb1_J0172"
        sSQL += ",tb1.J0173 as tb1_J0173"
        sSQL += ",tb1.J0175 as tb1_J0175"
        sSQL += ",tb1.J0176 as tb1_J0176"
        sSQL += ",tb1.J0177 as tb1_J0177"
        sSQL += ",tb1.J0178 as tb1_J0178"
        sSQL += ",tb1.J0179 as tb1_J0179"
        sSQL += ",tb1.J0181 as tb1_J0181"
        sSQL += ",tb1.J0182 as tb1_J0182"
        sSQL += ",tb1.J0191 as tb1_J0191"
        sSQL += ",tb1.J0192 as tb1_J0192"
        sSQL += ",tb1.J0193 as tb1_J0193"
        sSQL += " from JISY08K7 as tb1"
        ' NENDO is compared as quoted text, while TCD and HCD are spliced in as bare numeric
        ' literals.
        sSQL += "  where tb1.NENDO =  '" & FiscalYear & "' "
        sSQL += " and  tb1.TCD =  " & PrefectureNumber.ToString() & " "
        ' The scope switch is done in SQL. With gikbn1 = 0 the literal test "0 = 0" is true and
        ' only HCD = InsurerNumber passes, while "0 = 1" disables the other branch. With gikbn1 =
        ' 1 the two branches swap roles. Example: gikbn1 = 0 with InsurerNumber = 305 selects only
        ' HCD 305.
        sSQL += " and  ((tb1.HCD =  " & InsurerNumber.ToString() & "  and   " & gikbn1.ToString() & " = 0)"
        ' The correlated subquery reads SEL for the row's own TCD and HCD. When there is no master
        ' entry it yields NULL, which is not equal to 1, so that row is left out in the gikbn1 = 1
        ' case.
        sSQL += " or ( (select SEL from 保険者マスタ where "
        sSQL += " TCD = tb1.TCD "
        sSQL += " and  "
        sSQL += "HCD = tb1.HCD) "
        sSQL += " = 1 "
        sSQL += " and   "
        sSQL += gikbn1.ToString() & "= 1)) "

        ' The HCD range and the KBN filter apply to both branches. An InsurerNumber outside 300 to
        ' 887 therefore selects nothing, even with gikbn1 = 0.
        sSQL += " and  tb1.HCD between 300 and 887 "
        sSQL += " and  tb1.KBN = '7316' "

        Try
            ' The SELECT text has been consumed at this point, so sSQL is free to be reused for
            ' each UPDATE below.
            myReader = _database.ExecuteSql2(sSQL)

            ' With no matching rows the loop is skipped and the function still reports True.
            If myReader.HasRows Then

                While (myReader.Read())

                    Dim wYYYY As Date
                    ' NENDO must be convertible by CDate. The resulting Date is used only in the
                    ' 基礎率 lookup condition, and string concatenation renders it in the current
                    ' culture's date format.
                    wYYYY = CDate(myReader("tb1_NENDO"))

                    '各項目取り出し
                    Dim kbn As String
                    ' kbn always holds '7316' because of the WHERE filter. It is still read from
                    ' the row and passed into every JISY08KF732 lookup condition.
                    kbn = CStr(myReader("tb1_KBN"))

                    ' CDec throws on a DBNull value, so a NULL in any amount read here aborts the
                    ' run through the Catch block. This function does not revert rows that were
                    ' already updated.
                    Dim J0011 As Decimal = CDec(myReader("tb1_J0011"))
                    Dim J0012 As Decimal = CDec(myReader("tb1_J0012"))
                    Dim J0015 As Decimal = CDec(myReader("tb1_J0015"))
                    Dim J0016 As Decimal = CDec(myReader("tb1_J0016"))
                    Dim J0017 As Decimal = CDec(myReader("tb1_J0017"))
                    'J1508 入院食事単価（点）
                    Dim J1508 As Decimal = Refer2("JISY08KF732", "J1508", "NENDO = '" & myReader("tb1_NENDO") & "' And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD") & " And " & "KBN" & " = '" & kbn & "'", "")
                    'J1509　入院食事上段
                    Dim J1509 As Decimal = Refer2("JISY08KF732", "J1509", "NENDO = '" & myReader("tb1_NENDO") & "' And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD") & " And " & "KBN" & " = '" & kbn & "'", "")
                    ' These amounts, together with the J2508 and J2509 lookups below, feed J0033,
                    ' J0038, J0039 and the J0061/J0062 totals.
                    Dim J0031 As Decimal = CDec(myReader("tb1_J0031"))
                    Dim J0032 As Decimal = CDec(myReader("tb1_J0032"))
                    Dim J0035 As Decimal = CDec(myReader("tb1_J0035"))
                    Dim J0036 As Decimal = CDec(myReader("tb1_J0036"))
                    Dim J0037 As Decimal = CDec(myReader("tb1_J0037"))
                    'J2508　入院生活療養食事単価
                    Dim J2508 As Decimal = Refer2("JISY08KF732", "J2508", "NENDO = '" & myReader("tb1_NENDO") & "' And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD") & " And " & "KBN" & " = '" & kbn & "'", "")
                    'J2509　入院生活療養食事上段
                    Dim J2509 As Decimal = Refer2("JISY08KF732", "J2509", "NENDO = '" & myReader("tb1_NENDO") & "' And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD") & " And " & "KBN" & " = '" & kbn & "'", "")
                    ' J0051 to J0057 feed J0053, J0058 and J0059, the last group summed into J0061
                    ' and J0062. J0071 to J0076 start the set that sums into J0121 and J0122.
                    Dim J0051 As Decimal = CDec(myReader("tb1_J0051"))
                    Dim J0052 As Decimal = CDec(myReader("tb1_J0052"))
                    Dim J0055 As Decimal = CDec(myReader("tb1_J0055"))
                    Dim J0056 As Decimal = CDec(myReader("tb1_J0056"))
                    Dim J0057 As Decimal = CDec(myReader("tb1_J0057"))
                    Dim J0071 As Decimal = CDec(myReader("tb1_J0071"))
                    Dim J0072 As Decimal = CDec(myReader("tb1_J0072"))
                    Dim J0075 As Decimal = CDec(myReader("tb1_J0075"))
                    Dim J0076 As Decimal = CDec(myReader("tb1_J0076"))
                    'J3508　約食事単価
                    Dim J3508 As Decimal = Refer2("JISY08KF732", "J3508", "NENDO = '" & myReader("tb1_NENDO") & "' And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD") & " And " & "KBN" & " = '" & kbn & "'", "")
                    'J3509　約食事上段
                    Dim J3509 As Decimal = Refer2("JISY08KF732", "J3509", "NENDO = '" & myReader("tb1_NENDO") & "' And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD") & " And " & "KBN" & " = '" & kbn & "'", "")
                    ' J0091 to J0096, and J0111 to J0116 further down, complete the J0121/J0122
                    ' set. Unlike J0039 and J0059, their second values J0079, J0099 and J0119 are
                    ' copied straight from J0072, J0092 and J0112, with no 7/10 factor.
                    Dim J0091 As Decimal = CDec(myReader("tb1_J0091"))
                    Dim J0092 As Decimal = CDec(myReader("tb1_J0092"))
                    Dim J0095 As Decimal = CDec(myReader("tb1_J0095"))
                    Dim J0096 As Decimal = CDec(myReader("tb1_J0096"))
                    'J4508　訪問看護時食事療養費単価
                    Dim J4508 As Decimal = Refer2("JISY08KF732", "J4508", "NENDO = '" & myReader("tb1_NENDO") & "' And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD") & " And " & "KBN" & " = '" & kbn & "'", "")
                    'J4509　訪問看護時食事療養費上段
                    Dim J4509 As Decimal = Refer2("JISY08KF732", "J4509", "NENDO = '" & myReader("tb1_NENDO") & "' And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD") & " And " & "KBN" & " = '" & kbn & "'", "")
                    Dim J0111 As Decimal = CDec(myReader("tb1_J0111"))
                    Dim J0112 As Decimal = CDec(myReader("tb1_J0112"))
                    Dim J0115 As Decimal = CDec(myReader("tb1_J0115"))
                    Dim J0116 As Decimal = CDec(myReader("tb1_J0116"))
                    ' J0131 to J0147 feed the J0151/J0152 pair, and J0161 to J0177 feed the
                    ' J0181/J0182 pair. Within these sets only J0139 and J0169 use the 基礎率 rate.
                    Dim J0131 As Decimal = CDec(myReader("tb1_J0131"))
                    Dim J0132 As Decimal = CDec(myReader("tb1_J0132"))
                    Dim J0135 As Decimal = CDec(myReader("tb1_J0135"))
                    Dim J0136 As Decimal = CDec(myReader("tb1_J0136"))
                    Dim J0141 As Decimal = CDec(myReader("tb1_J0141"))
                    Dim J0142 As Decimal = CDec(myReader("tb1_J0142"))
                    Dim J0145 As Decimal = CDec(myReader("tb1_J0145"))
                    Dim J0146 As Decimal = CDec(myReader("tb1_J0146"))
                    Dim J0147 As Decimal = CDec(myReader("tb1_J0147"))
                    Dim J0161 As Decimal = CDec(myReader("tb1_J0161"))
                    Dim J0162 As Decimal = CDec(myReader("tb1_J0162"))
                    Dim J0165 As Decimal = CDec(myReader("tb1_J0165"))
                    Dim J0166 As Decimal = CDec(myReader("tb1_J0166"))
                    Dim J0171 As Decimal = CDec(myReader("tb1_J0171"))
                    Dim J0172 As Decimal = CDec(myReader("tb1_J0172"))
                    Dim J0175 As Decimal = CDec(myReader("tb1_J0175"))
                    Dim J0176 As Decimal = CDec(myReader("tb1_J0176"))
                    Dim J0177 As Decimal = CDec(myReader("tb1_J0177"))

                    ' WORK1 is the 基礎率 rate for the row's year with 区分コード 13. It is fetched once
                    ' per row, stored back as J0001, and used in J0139 and J0169. The two formulas
                    ' round differently: J0139 rounds J0138*7/10 and J0138*rate separately and
                    ' then adds them, while J0169 rounds J0168*(7/10+rate) once. For example, with
                    ' 5 and a rate of 0.1 the first form has 3.5 and 0.5 before rounding and the
                    ' second has 4.0, so the results can differ.
                    Dim WORK1 As Decimal = Refer2("基礎率", "率", "年度 = '" & wYYYY & "' And 区分コード = 13", "")

                    'J0018=J0011-J0015
                    Dim J0018 As Decimal = J0011 - J0015
                    'J0019=J0012+J0017
                    Dim J0019 As Decimal = J0012 + J0017
                    'J0038=J0031-J0035
                    Dim J0038 As Decimal = J0031 - J0035
                    'J0039=ROUND(J0038*7/10,0)+J0037
                    Dim J0039 As Decimal = _common.Round(J0038 * 7 / 10, 0, enmRoundType.ROUND_DOWN) + J0037
                    'J0058=J0051-J0055
                    Dim J0058 As Decimal = J0051 - J0055
                    'J0059=ROUND(J0058*7/10,0)+J0057
                    Dim J0059 As Decimal = _common.Round(J0058 * 7 / 10, 0, enmRoundType.ROUND_DOWN) + J0057
                    'J0061=J0018+J1508+J0038+J2508+J0058
                    Dim J0061 As Decimal = J0018 + J1508 + J0038 + J2508 + J0058
                    'J0062=J0019+J1509+J0039+J2509+J0059
                    Dim J0062 As Decimal = J0019 + J1509 + J0039 + J2509 + J0059

                    'J0078=J0071-J0075
                    Dim J0078 As Decimal = J0071 - J0075
                    'J0079 = J0072
                    Dim J0079 As Decimal = J0072
                    'J0098=J0091-J0095
                    Dim J0098 As Decimal = J0091 - J0095
                    'J0099 = J0092
                    Dim J0099 As Decimal = J0092
                    'J0118=J0111-J0115
                    Dim J0118 As Decimal = J0111 - J0115
                    'J0119 = J0112
                    Dim J0119 As Decimal = J0112
                    'J0121=J0078+J3508+J0098+J4508+J0118
                    Dim J0121 As Decimal = J0078 + J3508 + J0098 + J4508 + J0118
                    'J0122=J0079+J3509+J0099+J4509+J0119
                    Dim J0122 As Decimal = J0079 + J3509 + J0099 + J4509 + J0119

                    'J0138=J0131-J0135
                    Dim J0138 As Decimal = J0131 - J0135
                    'J0139=ROUND(J0138*7/10,0)+ROUND(J0138*基礎率,0)
                    Dim J0139 As Decimal = _common.Round(J0138 * 7 / 10, 0, enmRoundType.ROUND_DOWN) + _common.Round(J0138 * WORK1, 0, enmRoundType.ROUND_DOWN)

                    'J0148=J0141-J0145
                    Dim J0148 As Decimal = J0141 - J0145
                    'J0149=J0142+J0147
                    Dim J0149 As Decimal = J0142 + J0147
                    'J0151=J0138+J0148
                    Dim J0151 As Decimal = J0138 + J0148
                    'J0152=J0139+J0149
                    Dim J0152 As Decimal = J0139 + J0149

                    'J0168=J0161-J0165
                    Dim J0168 As Decimal = J0161 - J0165
                    'J0169=ROUND(J0168*(7/10+基礎率),0)
                    Dim J0169 As Decimal = _common.Round(J0168 * (7 / 10 + WORK1), 0, enmRoundType.ROUND_DOWN)

                    'J0178=J0171-J0175
                    Dim J0178 As Decimal = J0171 - J0175
                    'J0179=J0172+J0177
                    Dim J0179 As Decimal = J0172 + J0177

                    'J0181=J0168+J0178
                    Dim J0181 As Decimal = J0168 + J0178
                    'J0182=J0169+J0179
                    Dim J0182 As Decimal = J0169 + J0179

                    'J0191=J0061+J0121+J0151+J0181
                    Dim J0191 As Decimal = J0061 + J0121 + J0151 + J0181
                    'J0192=J0062+J0122+J0152+J0182
                    Dim J0192 As Decimal = J0062 + J0122 + J0152 + J0182

                    ' One UPDATE writes all recomputed values of the current row. Derived values
                    ' are held in locals because several, such as J0018 and J0038, are stored as
                    ' columns and also enter the totals.
                    sSQL = "UPDATE JISY08K7 SET "
                    ' Storing the rate keeps with the row the WORK1 value that its J0139 and J0169
                    ' were computed from.
                    sSQL += " J0001 =  " & WORK1
                    ' Each of these columns is the first amount less the second, fifth and sixth.
                    ' For example, J0011 = 100, J0012 = 20, J0015 = 10 and J0016 = 5 give J0013 =
                    ' 65. The same pattern repeats for J0033 through J0173.
                    sSQL += ",J0013 =  " & (J0011 - J0012 - J0015 - J0016)
                    sSQL += ",J0018 =  " & J0018
                    sSQL += ",J0019 =  " & J0019
                    ' J0021, J0022, J0023, J0025, J0026 and J0027 take J1501 to J1506 in that
                    ' order from JISY08KF732, keyed by the row's NENDO, TCD, HCD and KBN. Each
                    ' value is a separate Refer2 call with the same condition.
                    sSQL += ",J0021 =  " & Refer2("JISY08KF732", "J1501", "NENDO = '" & myReader("tb1_NENDO") & "' And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD") & " And " & "KBN" & " = '" & kbn & "'", "")
                    sSQL += ",J0022 =  " & Refer2("JISY08KF732", "J1502", "NENDO = '" & myReader("tb1_NENDO") & "' And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD") & " And " & "KBN" & " = '" & kbn & "'", "")
                    sSQL += ",J0023 =  " & Refer2("JISY08KF732", "J1503", "NENDO = '" & myReader("tb1_NENDO") & "' And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD") & " And " & "KBN" & " = '" & kbn & "'", "")
                    sSQL += ",J0025 =  " & Refer2("JISY08KF732", "J1504", "NENDO = '" & myReader("tb1_NENDO") & "' And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD") & " And " & "KBN" & " = '" & kbn & "'", "")
                    sSQL += ",J0026 =  " & Refer2("JISY08KF732", "J1505", "NENDO = '" & myReader("tb1_NENDO") & "' And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD") & " And " & "KBN" & " = '" & kbn & "'", "")
                    sSQL += ",J0027 =  " & Refer2("JISY08KF732", "J1506", "NENDO = '" & myReader("tb1_NENDO") & "' And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD") & " And " & "KBN" & " = '" & kbn & "'", "")
                    ' J0028 and J0029 reuse the J1508 and J1509 values already fetched for J0061
                    ' and J0062, so the stored columns and the totals come from the same lookup.
                    sSQL += ",J0028 =  " & J1508
                    sSQL += ",J0029 =  " & J1509
                    sSQL += ",J0033 =  " & (J0031 - J0032 - J0035 - J0036)
                    sSQL += ",J0038 =  " & J0038
                    ' J0039 is J0038*7/10 rounded to 0 places with ROUND_DOWN, plus J0037. For
                    ' J0038 = 15 the product is 10.5 before rounding.
                    sSQL += ",J0039 =  " & J0039
                    ' Same keyed lookup as the first group: J2501 to J2506 fill J0041 to J0047.
                    sSQL += ",J0041 =  " & Refer2("JISY08KF732", "J2501", "NENDO = '" & myReader("tb1_NENDO") & "' And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD") & " And " & "KBN" & " = '" & kbn & "'", "")
                    sSQL += ",J0042 =  " & Refer2("JISY08KF732", "J2502", "NENDO = '" & myReader("tb1_NENDO") & "' And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD") & " And " & "KBN" & " = '" & kbn & "'", "")
                    sSQL += ",J0043 =  " & Refer2("JISY08KF732", "J2503", "NENDO = '" & myReader("tb1_NENDO") & "' And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD") & " And " & "KBN" & " = '" & kbn & "'", "")
                    sSQL += ",J0045 =  " & Refer2("JISY08KF732", "J2504", "NENDO = '" & myReader("tb1_NENDO") & "' And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD") & " And " & "KBN" & " = '" & kbn & "'", "")
                    sSQL += ",J0046 =  " & Refer2("JISY08KF732", "J2505", "NENDO = '" & myReader("tb1_NENDO") & "' And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD") & " And " & "KBN" & " = '" & kbn & "'", "")
                    sSQL += ",J0047 =  " & Refer2("JISY08KF732", "J2506", "NENDO = '" & myReader("tb1_NENDO") & "' And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD") & " And " & "KBN" & " = '" & kbn & "'", "")
                    sSQL += ",J0048 =  " & J2508
                    sSQL += ",J0049 =  " & J2509
                    sSQL += ",J0053 =  " & (J0051 - J0052 - J0055 - J0056)
                    sSQL += ",J0058 =  " & J0058
                    sSQL += ",J0059 =  " & J0059
                    ' J0061 adds the differences J0018, J0038 and J0058 and the J1508 and J2508
                    ' lookups. J0062 adds their counterparts J0019, J0039, J0059, J1509 and J2509.
                    sSQL += ",J0061 =  " & J0061
                    sSQL += ",J0062 =  " & J0062
                    ' J0063, and J0123 below, are set to 0 on every run rather than derived.
                    sSQL += ",J0063 =  " & 0
                    sSQL += ",J0073 =  " & (J0071 - J0072 - J0075 - J0076)
                    sSQL += ",J0078 =  " & J0078
                    sSQL += ",J0079 =  " & J0079
                    ' J3501 to J3505 fill J0081 to J0086 here, and J4501 to J4505 fill J0101 to
                    ' J0106 below, by the same keyed lookup.
                    sSQL += ",J0081 =  " & Refer2("JISY08KF732", "J3501", "NENDO = '" & myReader("tb1_NENDO") & "' And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD") & " And " & "KBN" & " = '" & kbn & "'", "")
                    sSQL += ",J0082 =  " & Refer2("JISY08KF732", "J3502", "NENDO = '" & myReader("tb1_NENDO") & "' And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD") & " And " & "KBN" & " = '" & kbn & "'", "")
                    sSQL += ",J0083 =  " & Refer2("JISY08KF732", "J3503", "NENDO = '" & myReader("tb1_NENDO") & "' And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD") & " And " & "KBN" & " = '" & kbn & "'", "")
                    sSQL += ",J0085 =  " & Refer2("JISY08KF732", "J3504", "NENDO = '" & myReader("tb1_NENDO") & "' And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD") & " And " & "KBN" & " = '" & kbn & "'", "")
                    sSQL += ",J0086 =  " & Refer2("JISY08KF732", "J3505", "NENDO = '" & myReader("tb1_NENDO") & "' And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD") & " And " & "KBN" & " = '" & kbn & "'", "")
                    sSQL += ",J0088 =  " & J3508
                    sSQL += ",J0089 =  " & J3509
                    sSQL += ",J0093 =  " & (J0091 - J0092 - J0095 - J0096)
                    sSQL += ",J0098 =  " & J0098
                    sSQL += ",J0099 =  " & J0099
                    sSQL += ",J0101 =  " & Refer2("JISY08KF732", "J4501", "NENDO = '" & myReader("tb1_NENDO") & "' And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD") & " And " & "KBN" & " = '" & kbn & "'", "")
                    sSQL += ",J0102 =  " & Refer2("JISY08KF732", "J4502", "NENDO = '" & myReader("tb1_NENDO") & "' And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD") & " And " & "KBN" & " = '" & kbn & "'", "")
                    sSQL += ",J0103 =  " & Refer2("JISY08KF732", "J4503", "NENDO = '" & myReader("tb1_NENDO") & "' And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD") & " And " & "KBN" & " = '" & kbn & "'", "")
                    sSQL += ",J0105 =  " & Refer2("JISY08KF732", "J4504", "NENDO = '" & myReader("tb1_NENDO") & "' And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD") & " And " & "KBN" & " = '" & kbn & "'", "")
                    sSQL += ",J0106 =  " & Refer2("JISY08KF732", "J4505", "NENDO = '" & myReader("tb1_NENDO") & "' And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD") & " And " & "KBN" & " = '" & kbn & "'", "")
                    sSQL += ",J0108 =  " & J4508
                    sSQL += ",J0109 =  " & J4509
                    sSQL += ",J0113 =  " & (J0111 - J0112 - J0115 - J0116)
                    sSQL += ",J0118 =  " & J0118
                    sSQL += ",J0119 =  " & J0119
                    ' J0121 sums J0078, J0098 and J0118 with J3508 and J4508. J0122 sums J0079,
                    ' J0099 and J0119 with J3509 and J4509.
                    sSQL += ",J0121 =  " & J0121
                    sSQL += ",J0122 =  " & J0122
                    sSQL += ",J0123 =  " & 0
                    sSQL += ",J0133 =  " & (J0131 - J0132 - J0135 - J0136)
                    sSQL += ",J0138 =  " & J0138
                    sSQL += ",J0139 =  " & J0139
                    sSQL += ",J0143 =  " & (J0141 - J0142 - J0145 - J0146)
                    sSQL += ",J0148 =  " & J0148
                    sSQL += ",J0149 =  " & J0149
                    ' J0151/J0152 combine the J0138 and J0148 sets, and J0181/J0182 below combine
                    ' the J0168 and J0178 sets.
                    sSQL += ",J0151 =  " & J0151
                    sSQL += ",J0152 =  " & J0152
                    sSQL += ",J0163 =  " & (J0161 - J0162 - J0165 - J0166)
                    sSQL += ",J0168 =  " & J0168
                    sSQL += ",J0169 =  " & J0169
                    sSQL += ",J0173 =  " & (J0171 - J0172 - J0175 - J0176)
                    sSQL += ",J0178 =  " & J0178
                    sSQL += ",J0179 =  " & J0179
                    sSQL += ",J0181 =  " & J0181
                    sSQL += ",J0182 =  " & J0182
                    ' J0191 and J0192 are the grand totals of the four subtotals J0061, J0121,
                    ' J0151, J0181 and J0062, J0122, J0152, J0182.
                    sSQL += ",J0191 =  " & J0191
                    sSQL += ",J0192 =  " & J0192
                    ' J0193 is J0192 / J0191 rounded to 8 places with ROUND_OFF, for example 3 / 4
                    ' gives 0.75. The zero check writes 0 instead of letting Decimal division
                    ' raise DivideByZeroException.
                    sSQL += ",J0193 =  " & If(J0191 = 0, 0D, _common.Round(J0192 / J0191, 8, enmRoundType.ROUND_OFF))

                    ' PKSEQ from the current reader row ties the UPDATE to the row whose values
                    ' were just read.
                    sSQL += " where PKSEQ = " & myReader("tb1_PKSEQ") & ";"

                    ' Each UPDATE is executed while the reader is still open on the SELECT.
                    _database.ExecuteSql(sSQL)
                End While

            End If

            ' Reached only after the UPDATE of every matching row has run.
            J070316更 = True

        Catch ex As Exception
            ' The function name is prefixed to the message so the caller can see where the failure
            ' happened, and the original exception is kept as InnerException.
            Throw New Exception("J070316更 " + ex.Message, ex)

        Finally
            ' Disposes the reader on both success and failure. The Nothing check covers an
            ' exception thrown before ExecuteSql2 returned.
            If myReader IsNot Nothing Then
                myReader.Dispose()
            End If
        End Try

    End Function
End Class
