' Recalculates the derived columns of the JISY08K7 rows whose KBN is '7322' for the class's
' FiscalYear and PrefectureNumber, limited to HCD 300 to 887 and to either InsurerNumber alone or
' every insurer flagged SEL = 1 in 保険者マスタ. For each selected row it combines the row's own
' J-columns with figures from the matching JISY08KF732 row and a rate from the 基礎率 table. It then
' writes all results back with one UPDATE keyed on that row's PKSEQ. Queries go through the class
' member _database and rounding through _common, and each row is updated while the reader over the
' selection is still open.
Partial Public Class ClsKousinJ
    ''' <summary>
    ''' Returns True once every selected row has been updated, and rethrows any failure, so False is
    ''' never returned. gikbn1 picks the insurer scope inside the WHERE clause. A value of 0 limits
    ''' the run to InsurerNumber, and 1 takes every HCD whose 保険者マスタ SEL is 1. Any other value
    ''' matches no rows, so nothing is updated and True is still returned.
    ''' </summary>
    Public Function J070322更(gikbn1 As Integer) As Boolean
        ' Starts as Nothing so the Finally block can tell whether ExecuteSql2 ever handed back a
        ' reader.
        Dim reader As System.Data.Odbc.OdbcDataReader = Nothing
        Dim retn As Boolean = False
        Dim sql As String

        ' Every column is aliased with a tb1_ prefix, and the loop reads values only through those
        ' aliases, so renaming a column means changing both the alias here and the reader.Item key
        ' below.
        sql = "select "
        sql = sql & " tb1.PKSEQ as tb1_PKSEQ"
        sql = sql & ",tb1.NENDO as tb1_NENDO"
        sql = sql & ",tb1.TUKI as tb1_TUKI"
        sql = sql & ",tb1.TCD as tb1_TCD"
        sql = sql & ",tb1.HCD as tb1_HCD"
        sql = sql & ",tb1.DIV as tb1_DIV"
        sql = sql & ",tb1.KBN as tb1_KBN"
        sql = sql & ",tb1.CHKKEY as tb1_CHKKEY"
        sql = sql & ",tb1.J0001 as tb1_J0001"
        sql = sql & ",tb1.J0011 as tb1_J0011"
        sql = sql & ",tb1.J0012 as tb1_J0012"
        sql = sql & ",tb1.J0013 as tb1_J0013"
        sql = sql & ",tb1.J0015 as tb1_J0015"
        sql = sql & ",tb1.J0016 as tb1_J0016"
        sql = sql & ",tb1.J0017 as tb1_J0017"
        sql = sql & ",tb1.J0018 as tb1_J0018"
        sql = sql & ",tb1.J0019 as tb1_J0019"
        sql = sql & ",tb1.J0021 as tb1_J0021"
        sql = sql & ",tb1.J0022 as tb1_J0022"
        sql = sql & ",tb1.J0023 as tb1_J0023"
        sql = sql & ",tb1.J0025 as tb1_J0025"
        sql = sql & ",tb1.J0026 as tb1_J0026"
        sql = sql & ",tb1.J0027 as tb1_J0027"
        sql = sql & ",tb1.J0028 as tb1_J0028"
        sql = sql & ",tb1.J0029 as tb1_J0029"
        sql = sql & ",tb1.J0031 as tb1_J0031"
        sql = sql & ",tb1.J0032 as tb1_J0032"
        sql = sql & ",tb1.J0033 as tb1_J0033"
        sql = sql & ",tb1.J0035 as tb1_J0035"
        sql = sql & ",tb1.J0036 as tb1_J0036"
        sql = sql & ",tb1.J0037 as tb1_J0037"
        sql = sql & ",tb1.J0038 as tb1_J0038"
        sql = sql & ",tb1.J0039 as tb1_J0039"
        sql = sql & ",tb1.J0041 as tb1_J0041"
        sql = sql & ",tb1.J0042 as tb1_J0042"
        sql = sql & ",tb1.J0043 as tb1_J0043"
        sql = sql & ",tb1.J0045 as tb1_J0045"
        sql = sql & ",tb1.J0046 as tb1_J0046"
        sql = sql & ",tb1.J0047 as tb1_J0047"
        sql = sql & ",tb1.J0048 as tb1_J0048"
        sql = sql & ",tb1.J0049 as tb1_J0049"
        sql = sql & ",tb1.J0051 as tb1_J0051"
        sql = sql & ",tb1.J0052 as tb1_J0052"
        sql = sql & ",tb1.J0053 as tb1_J0053"
        sql = sql & ",tb1.J0055 as tb1_J0055"
        sql = sql & ",tb1.J0056 as tb1_J0056"
        sql = sql & ",tb1.J0057 as tb1_J0057"
        sql = sql & ",tb1.J0058 as tb1_J0058"
        sql = sql & ",tb1.J0059 as tb1_J0059"
        sql = sql & ",tb1.J0061 as tb1_J0061"
        sql = sql & ",tb1.J0062 as tb1_J0062"
        sql = sql & ",tb1.J0063 as tb1_J0063"
        sql = sql & ",tb1.J0071 as tb1_J0071"
        sql = sql & ",tb1.J0072 as tb1_J0072"
        sql = sql & ",tb1.J0073 as tb1_J0073"
        sql = sql & ",tb1.J0075 as tb1_J0075"
        sql = sql & ",tb1.J0076 as tb1_J0076"
        sql = sql & ",tb1.J0078 as tb1_J0078"
        sql = sql & ",tb1.J0079 as tb1_J0079"
        sql = sql & ",tb1.J0081 as tb1_J0081"
        sql = sql & ",tb1.J0082 as tb1_J0082"
        sql = sql & ",tb1.J0083 as tb1_J0083"
        sql = sql & ",tb1.J0085 as tb1_J0085"
        sql = sql & ",tb1.J0086 as tb1_J0086"
        sql = sql & ",tb1.J0088 as tb1_J0088"
        sql = sql & ",tb1.J0089 as tb1_J0089"
        sql = sql & ",tb1.J0091 as tb1_J0091"
        sql = sql & ",tb1.J0092 as tb1_J0092"
        sql = sql & ",tb1.J0093 as tb1_J0093"
        sql = sql & ",tb1.J0095 as tb1_J0095"
        sql = sql & ",tb1.J0096 as tb1_J0096"
        sql = sql & ",tb1.J0098 as tb1_J0098"
        sql = sql & ",tb1.J0099 as tb1_J0099"
        sql = sql & ",tb1.J0101 as tb1_J0101"
        sql = sql & ",tb1.J0102 as tb1_J0102"
        sql = sql & ",tb1.J0103 as tb1_J0103"
        sql = sql & ",tb1.J0105 as tb1_J0105"
        sql = sql & ",tb1.J0106 as tb1_J0106"
        sql = sql & ",tb1.J0108 as tb1_J0108"
        sql = sql & ",tb1.J0109 as tb1_J0109"
        sql = sql & ",tb1.J0111 as tb1_J0111"
        sql = sql & ",tb1.J0112 as tb1_J0112"
        sql = sql & ",tb1.J0113 as tb1_J0113"
        sql = sql & ",tb1.J0115 as tb1_J0115"
        sql = sql & ",tb1.J0116 as tb1_J0116"
        sql = sql & ",tb1.J0118 as tb1_J0118"
        sql = sql & ",tb1.J0119 as tb1_J0119"
        sql = sql & ",tb1.J0121 as tb1_J0121"
        sql = sql & ",tb1.J0122 as tb1_J0122"
        sql = sql & ",tb1.J0123 as tb1_J0123"
        sql = sql & ",tb1.J0131 as tb1_J0131"
        sql = sql & ",tb1.J0132 as tb1_J0132"
        sql = sql & ",tb1.J0133 as tb1_J0133"
        sql = sql & ",tb1.J0135 as tb1_J0135"
        sql = sql & ",tb1.J0136 as tb1_J0136"
        sql = sql & ",tb1.J0137 as tb1_J0137"
        sql = sql & ",tb1.J0138 as tb1_J0138"
        sql = sql & ",tb1.J0139 as tb1_J0139"
        sql = sql & ",tb1.J0141 as tb1_J0141"
        sql = sql & ",tb1.J0142 as tb1_J0142"
        sql = sql & ",tb1.J0143 as tb1_J0143"
        sql = sql & ",tb1.J0145 as tb1_J0145"
        sql = sql & ",tb1.J0146 as tb1_J0146"
        sql = sql & ",tb1.J0147 as tb1_J0147"
        sql = sql & ",tb1.J0148 as tb1_J0148"
        sql = sql & ",tb1.J0149 as tb1_J0149"
        sql = sql & ",tb1.J0151 as tb1_J0151"
        sql = sql & ",tb1.J0152 as tb1_J0152"
        sql = sql & ",tb1.J0161 as tb1_J0161"
        sql = sql & ",tb1.J0162 as tb1_J0162"
        sql = sql & ",tb1.J0163 as tb1_J0163"
        sql = sql & ",tb1.J0165 as tb1_J0165"
        sql = sql & ",tb1.J0166 as tb1_J0166"
        sql = sql & ",tb1.J0167 as tb1_J0167"
        sql = sql & ",tb1.J0168 as tb1_J0168"
        sql = sql & ",tb1.J0169 as tb1_J0169"
        sql = sql & ",tb1.J0171 as tb1_J0171"
        sql = sql & ",tb1.J0172 as tb1_J0172"
        sql = sql & ",tb1.J0173 as tb1_J0173"
        sql = sql & ",tb1.J0175 as tb1_J0175"
        sql = sql & ",tb1.J0176 as tb1_J0176"
        sql = sql & ",tb1.J0177 as tb1_J0177"
        sql = sql & ",tb1.J0178 as tb1_J0178"
        sql = sql & ",tb1.J0179 as tb1_J0179"
        sql = sql & ",tb1.J0181 as tb1_J0181"
        sql = sql & ",tb1.J0182 as tb1_J0182"
        sql = sql & ",tb1.J0191 as tb1_J0191"
        sql = sql & ",tb1.J0192 as tb1_J0192"
        sql = sql & ",tb1.J0193 as tb1_J0193"
        sql = sql & " from JISY08K7 as tb1"

        ' NENDO is compared as a quoted text literal, while TCD and HCD are compared as bare
        ' numbers; all three values are spliced straight into the SQL text.
        sql = sql & "  where tb1.NENDO =  '" & FiscalYear & "' "
        sql = sql & " and  tb1.TCD =  " & PrefectureNumber.ToString
        ' Both scope branches sit in one OR, and gikbn1 is written into the SQL as a number
        ' compared with 0 and 1, so the database picks the branch. With gikbn1 = 1 the correlated
        ' subquery reads SEL for each row's own TCD and HCD. A row whose insurer has no master
        ' entry gets NULL there, fails the = 1 test and is left out.
        sql = sql & "  and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0) or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1))"
        ' This range applies to both branches, so with gikbn1 = 0 an InsurerNumber outside 300 to
        ' 887 selects nothing.
        sql = sql & "  and  tb1.HCD between 300 and 887 "
        sql = sql & " and  tb1.KBN = '7322' "

        Try
            ' ExecuteSql2 returns an OdbcDataReader over the selection, and the loop walks it
            ' forward one row at a time.
            reader = _database.ExecuteSql2(sql)
            ' With no matching rows the loop is skipped entirely and the method still returns
            ' True.
            If reader.HasRows Then
                Do Until Not reader.Read
                    ' 年度 is NENDO converted to Date and is used only to build the 基礎率 lookup; the
                    ' JISY08KF732 lookups reuse the raw tb1_NENDO value instead.
                    Dim 年度 As Date = reader.Item("tb1_NENDO")
                    Dim 区分 As String = reader.Item("tb1_KBN")
                    Dim J0011 As Decimal = reader.Item("tb1_J0011")
                    Dim J0012 As Decimal = reader.Item("tb1_J0012")
                    Dim J0015 As Decimal = reader.Item("tb1_J0015")
                    Dim J0016 As Decimal = reader.Item("tb1_J0016")
                    Dim J0017 As Decimal = reader.Item("tb1_J0017")
                    ' Each JISY08KF732 lookup filters on the current row's NENDO, TCD, HCD and
                    ' KBN, so the figure comes from the companion row with the same key. The J?508
                    ' and J?509 values fetched here are both stored back unchanged and added into
                    ' the subtotals.
                    Dim J1508 As Decimal = Refer2("JISY08KF732", "J1508", "NENDO = '" & reader.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader.Item("tb1_TCD") & " And " & "HCD" & " = " & reader.Item("tb1_HCD") & " And " & "KBN" & " = '" & 区分 & "'", "")

                    Dim J1509 As Decimal = Refer2("JISY08KF732", "J1509", "NENDO = '" & reader.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader.Item("tb1_TCD") & " And " & "HCD" & " = " & reader.Item("tb1_HCD") & " And " & "KBN" & " = '" & 区分 & "'", "")

                    Dim J0031 As Decimal = reader.Item("tb1_J0031")
                    Dim J0032 As Decimal = reader.Item("tb1_J0032")
                    Dim J0035 As Decimal = reader.Item("tb1_J0035")
                    Dim J0036 As Decimal = reader.Item("tb1_J0036")
                    Dim J0037 As Decimal = reader.Item("tb1_J0037")
                    Dim J2508 As Decimal = Refer2("JISY08KF732", "J2508", "NENDO = '" & reader.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader.Item("tb1_TCD") & " And " & "HCD" & " = " & reader.Item("tb1_HCD") & " And " & "KBN" & " = '" & 区分 & "'", "")

                    Dim J2509 As Decimal = Refer2("JISY08KF732", "J2509", "NENDO = '" & reader.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader.Item("tb1_TCD") & " And " & "HCD" & " = " & reader.Item("tb1_HCD") & " And " & "KBN" & " = '" & 区分 & "'", "")

                    Dim J0051 As Decimal = reader.Item("tb1_J0051")
                    Dim J0052 As Decimal = reader.Item("tb1_J0052")
                    Dim J0055 As Decimal = reader.Item("tb1_J0055")
                    Dim J0056 As Decimal = reader.Item("tb1_J0056")
                    Dim J0057 As Decimal = reader.Item("tb1_J0057")
                    Dim J0071 As Decimal = reader.Item("tb1_J0071")
                    Dim J0072 As Decimal = reader.Item("tb1_J0072")
                    Dim J0075 As Decimal = reader.Item("tb1_J0075")
                    Dim J0076 As Decimal = reader.Item("tb1_J0076")
                    Dim J3508 As Decimal = Refer2("JISY08KF732", "J3508", "NENDO = '" & reader.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader.Item("tb1_TCD") & " And " & "HCD" & " = " & reader.Item("tb1_HCD") & " And " & "KBN" & " = '" & 区分 & "'", "")

                    Dim J3509 As Decimal = Refer2("JISY08KF732", "J3509", "NENDO = '" & reader.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader.Item("tb1_TCD") & " And " & "HCD" & " = " & reader.Item("tb1_HCD") & " And " & "KBN" & " = '" & 区分 & "'", "")

                    Dim J0091 As Decimal = reader.Item("tb1_J0091")
                    Dim J0092 As Decimal = reader.Item("tb1_J0092")
                    Dim J0095 As Decimal = reader.Item("tb1_J0095")
                    Dim J0096 As Decimal = reader.Item("tb1_J0096")
                    Dim J4508 As Decimal = Refer2("JISY08KF732", "J4508", "NENDO = '" & reader.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader.Item("tb1_TCD") & " And " & "HCD" & " = " & reader.Item("tb1_HCD") & " And " & "KBN" & " = '" & 区分 & "'", "")

                    Dim J4509 As Decimal = Refer2("JISY08KF732", "J4509", "NENDO = '" & reader.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader.Item("tb1_TCD") & " And " & "HCD" & " = " & reader.Item("tb1_HCD") & " And " & "KBN" & " = '" & 区分 & "'", "")

                    Dim J0111 As Decimal = reader.Item("tb1_J0111")
                    Dim J0112 As Decimal = reader.Item("tb1_J0112")
                    Dim J0115 As Decimal = reader.Item("tb1_J0115")
                    Dim J0116 As Decimal = reader.Item("tb1_J0116")
                    Dim J0131 As Decimal = reader.Item("tb1_J0131")
                    Dim J0132 As Decimal = reader.Item("tb1_J0132")
                    Dim J0135 As Decimal = reader.Item("tb1_J0135")
                    Dim J0136 As Decimal = reader.Item("tb1_J0136")
                    Dim J0141 As Decimal = reader.Item("tb1_J0141")
                    Dim J0142 As Decimal = reader.Item("tb1_J0142")
                    Dim J0145 As Decimal = reader.Item("tb1_J0145")
                    Dim J0146 As Decimal = reader.Item("tb1_J0146")
                    Dim J0147 As Decimal = reader.Item("tb1_J0147")
                    Dim J0161 As Decimal = reader.Item("tb1_J0161")
                    Dim J0162 As Decimal = reader.Item("tb1_J0162")
                    Dim J0165 As Decimal = reader.Item("tb1_J0165")
                    Dim J0166 As Decimal = reader.Item("tb1_J0166")
                    Dim J0171 As Decimal = reader.Item("tb1_J0171")
                    Dim J0172 As Decimal = reader.Item("tb1_J0172")
                    Dim J0175 As Decimal = reader.Item("tb1_J0175")
                    Dim J0176 As Decimal = reader.Item("tb1_J0176")
                    Dim J0177 As Decimal = reader.Item("tb1_J0177")

                    ' Read for the row's year with 区分コード 13 and rounded to 8 decimal places. It
                    ' feeds 被保険者21率 and 被保険者22率 and is stored in J0001. It is fetched again for
                    ' every row, even when all rows share one year.
                    Dim 基礎率 As Decimal = _common.Round(Refer2("基礎率", "率", "年度 = '" & 年度 & "' And 区分コード = 13", ""), 8, enmRoundType.ROUND_OFF)
                    ' Every block takes its first column minus its fifth (J0011 - J0015 here,
                    ' J0031 - J0035 for 9, and so on). The second-plus-seventh rule of 被扶養者 recurs
                    ' in 被保険者21uaa and 被保険者22uaa.
                    Dim 被保険者 As Decimal = J0011 - J0015
                    Dim 被扶養者 As Decimal = J0012 + J0017
                    Dim 被保険者9 As Decimal = J0031 - J0035
                    ' Eight tenths of 被保険者9, truncated to a whole number, plus J0037. For 被保険者9 =
                    ' 123, 123 * 8 / 10 = 98.4 truncates to 98, and J0037 = 5 then gives 103.
                    ' 被保険者10率 follows the same rule with J0057.
                    Dim 被保険者9率 As Decimal = _common.Round(被保険者9 * 8 / 10, 0, enmRoundType.ROUND_DOWN) + J0037
                    Dim 被保険者10 As Decimal = J0051 - J0055
                    Dim 被保険者10率 As Decimal = _common.Round(被保険者10 * 8 / 10, 0, enmRoundType.ROUND_DOWN) + J0057
                    ' The first subtotal pair mixes this row's values with JISY08KF732 figures:
                    ' J1508 and J2508 count on the 被保険者 side, and J1509 and J2509 on the 被扶養者
                    ' side.
                    Dim 小計被保険者 As Decimal = 被保険者 + J1508 + 被保険者9 + J2508 + 被保険者10
                    Dim 小計被扶養者 As Decimal = 被扶養者 + J1509 + 被保険者9率 + J2509 + 被保険者10率
                    Dim 被保険者11 As Decimal = J0071 - J0075
                    ' Blocks 11, 13 and 17 pass their second column (J0072, J0092, J0112) to the
                    ' 被扶養者-side subtotal unchanged, with no eight-tenths factor.
                    Dim 被保険者11ua As Decimal = J0072
                    Dim 被保険者13 As Decimal = J0091 - J0095
                    Dim 被保険者13ua As Decimal = J0092
                    Dim 被保険者17 As Decimal = J0111 - J0115
                    Dim 被保険者17ua As Decimal = J0112
                    ' Same shape as the first subtotal pair, with J3508 and J4508 on the 被保険者 side
                    ' and J3509 and J4509 on the 被扶養者 side.
                    Dim 小計被保険者11 As Decimal = 被保険者11 + J3508 + 被保険者13 + J4508 + 被保険者17
                    Dim 小計被扶養者11 As Decimal = 被保険者11ua + J3509 + 被保険者13ua + J4509 + 被保険者17ua

                    Dim 被保険者21 As Decimal = J0131 - J0135
                    ' Applies 0.8 and 基礎率 separately, truncating each product before adding,
                    ' whereas 被保険者22率 truncates once after adding the factors. With a value of 7
                    ' and 基礎率 = 0.1, this rule gives 5 + 0 = 5 and the block 22 rule gives 7 * 0.9
                    ' = 6.3, truncated to 6. The two rules can therefore differ by one for the
                    ' same inputs.
                    Dim 被保険者21率 As Decimal = _common.Round(被保険者21 * 8 / 10, 0, enmRoundType.ROUND_DOWN) + _common.Round(被保険者21 * 基礎率, 0, enmRoundType.ROUND_DOWN)
                    Dim 被保険者21ua As Decimal = J0141 - J0145
                    Dim 被保険者21uaa As Decimal = J0142 + J0147
                    ' 小計被保険者21 sums the two 被保険者 parts, and 小計被保険者21率 sums the two 率 parts; block
                    ' 22 is built the same way.
                    Dim 小計被保険者21 As Decimal = 被保険者21 + 被保険者21ua
                    Dim 小計被保険者21率 As Decimal = 被保険者21率 + 被保険者21uaa

                    Dim 被保険者22 As Decimal = J0161 - J0165
                    ' The literal 0.8 is a Double, so 0.8 + 基礎率 and the product are worked out in
                    ' Double before rounding, unlike the Decimal 8 / 10 used for blocks 9, 10 and
                    ' 21.
                    Dim 被保険者22率 As Decimal = _common.Round(被保険者22 * (0.8 + 基礎率), 0, enmRoundType.ROUND_DOWN)
                    Dim 被保険者22ua As Decimal = J0171 - J0175
                    Dim 被保険者22uaa As Decimal = J0172 + J0177
                    Dim 小計被保険者22 As Decimal = 被保険者22 + 被保険者22ua
                    Dim 小計被保険者22率 As Decimal = 被保険者22率 + 被保険者22uaa

                    ' The grand totals add the four subtotal pairs. The 率 subtotals of blocks 21
                    ' and 22 count on the 被扶養者 side, which becomes the numerator of J0193.
                    Dim 合計被保険者 As Decimal = 小計被保険者 + 小計被保険者11 + 小計被保険者21 + 小計被保険者22
                    Dim 合計被扶養者 As Decimal = 小計被扶養者 + 小計被扶養者11 + 小計被保険者21率 + 小計被保険者22率

                    ' sql can be overwritten here because the reader was already opened from the
                    ' SELECT text.
                    sql = "UPDATE JISY08K7 SET "
                    sql = sql & " J0001 =  " & 基礎率
                    ' VB evaluates the subtractions before the & concatenation, so the single
                    ' difference J0011 - J0012 - J0015 - J0016 is written, not four numbers as
                    ' text. The same holds for every difference column below, and Decimals become
                    ' text through concatenation with no explicit formatting.
                    sql = sql & ",J0013 =  " & J0011 - J0012 - J0015 - J0016
                    sql = sql & ",J0018 =  " & 被保険者
                    sql = sql & ",J0019 =  " & 被扶養者
                    ' J0021 to J0027, skipping J0024, copy J1501 to J1506 from JISY08KF732; the J3
                    ' and J4 groups further down copy only J?501 to J?505.
                    sql = sql & ",J0021 =  " & Refer2("JISY08KF732", "J1501", "NENDO = '" & reader.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader.Item("tb1_TCD") & " And " & "HCD" & " = " & reader.Item("tb1_HCD") & " And " & "KBN" & " = '" & 区分 & "'", "")

                    sql = sql & ",J0022 =  " & Refer2("JISY08KF732", "J1502", "NENDO = '" & reader.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader.Item("tb1_TCD") & " And " & "HCD" & " = " & reader.Item("tb1_HCD") & " And " & "KBN" & " = '" & 区分 & "'", "")

                    sql = sql & ",J0023 =  " & Refer2("JISY08KF732", "J1503", "NENDO = '" & reader.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader.Item("tb1_TCD") & " And " & "HCD" & " = " & reader.Item("tb1_HCD") & " And " & "KBN" & " = '" & 区分 & "'", "")

                    sql = sql & ",J0025 =  " & Refer2("JISY08KF732", "J1504", "NENDO = '" & reader.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader.Item("tb1_TCD") & " And " & "HCD" & " = " & reader.Item("tb1_HCD") & " And " & "KBN" & " = '" & 区分 & "'", "")

                    sql = sql & ",J0026 =  " & Refer2("JISY08KF732", "J1505", "NENDO = '" & reader.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader.Item("tb1_TCD") & " And " & "HCD" & " = " & reader.Item("tb1_HCD") & " And " & "KBN" & " = '" & 区分 & "'", "")

                    sql = sql & ",J0027 =  " & Refer2("JISY08KF732", "J1506", "NENDO = '" & reader.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader.Item("tb1_TCD") & " And " & "HCD" & " = " & reader.Item("tb1_HCD") & " And " & "KBN" & " = '" & 区分 & "'", "")

                    ' Stores the same J1508 and J1509 that went into the subtotals, so the stored
                    ' parts and the stored sums come from one lookup.
                    sql = sql & ",J0028 =  " & J1508
                    sql = sql & ",J0029 =  " & J1509
                    sql = sql & ",J0033 =  " & J0031 - J0032 - J0035 - J0036
                    sql = sql & ",J0038 =  " & 被保険者9
                    sql = sql & ",J0039 =  " & 被保険者9率
                    sql = sql & ",J0041 =  " & Refer2("JISY08KF732", "J2501", "NENDO = '" & reader.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader.Item("tb1_TCD") & " And " & "HCD" & " = " & reader.Item("tb1_HCD") & " And " & "KBN" & " = '" & 区分 & "'", "")

                    sql = sql & ",J0042 =  " & Refer2("JISY08KF732", "J2502", "NENDO = '" & reader.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader.Item("tb1_TCD") & " And " & "HCD" & " = " & reader.Item("tb1_HCD") & " And " & "KBN" & " = '" & 区分 & "'", "")

                    sql = sql & ",J0043 =  " & Refer2("JISY08KF732", "J2503", "NENDO = '" & reader.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader.Item("tb1_TCD") & " And " & "HCD" & " = " & reader.Item("tb1_HCD") & " And " & "KBN" & " = '" & 区分 & "'", "")

                    sql = sql & ",J0045 =  " & Refer2("JISY08KF732", "J2504", "NENDO = '" & reader.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader.Item("tb1_TCD") & " And " & "HCD" & " = " & reader.Item("tb1_HCD") & " And " & "KBN" & " = '" & 区分 & "'", "")

                    sql = sql & ",J0046 =  " & Refer2("JISY08KF732", "J2505", "NENDO = '" & reader.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader.Item("tb1_TCD") & " And " & "HCD" & " = " & reader.Item("tb1_HCD") & " And " & "KBN" & " = '" & 区分 & "'", "")

                    sql = sql & ",J0047 =  " & Refer2("JISY08KF732", "J2506", "NENDO = '" & reader.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader.Item("tb1_TCD") & " And " & "HCD" & " = " & reader.Item("tb1_HCD") & " And " & "KBN" & " = '" & 区分 & "'", "")

                    sql = sql & ",J0048 =  " & J2508
                    sql = sql & ",J0049 =  " & J2509
                    sql = sql & ",J0053 =  " & J0051 - J0052 - J0055 - J0056
                    sql = sql & ",J0058 =  " & 被保険者10
                    sql = sql & ",J0059 =  " & 被保険者10率
                    sql = sql & ",J0061 =  " & 小計被保険者
                    sql = sql & ",J0062 =  " & 小計被扶養者
                    ' J0063 here and J0123 further down are reset to 0 on every run, whatever they
                    ' held before.
                    sql = sql & ",J0063 =  " & 0
                    sql = sql & ",J0073 =  " & J0071 - J0072 - J0075 - J0076
                    sql = sql & ",J0078 =  " & 被保険者11
                    sql = sql & ",J0079 =  " & 被保険者11ua
                    sql = sql & ",J0081 =  " & Refer2("JISY08KF732", "J3501", "NENDO = '" & reader.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader.Item("tb1_TCD") & " And " & "HCD" & " = " & reader.Item("tb1_HCD") & " And " & "KBN" & " = '" & 区分 & "'", "")

                    sql = sql & ",J0082 =  " & Refer2("JISY08KF732", "J3502", "NENDO = '" & reader.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader.Item("tb1_TCD") & " And " & "HCD" & " = " & reader.Item("tb1_HCD") & " And " & "KBN" & " = '" & 区分 & "'", "")

                    sql = sql & ",J0083 =  " & Refer2("JISY08KF732", "J3503", "NENDO = '" & reader.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader.Item("tb1_TCD") & " And " & "HCD" & " = " & reader.Item("tb1_HCD") & " And " & "KBN" & " = '" & 区分 & "'", "")

                    sql = sql & ",J0085 =  " & Refer2("JISY08KF732", "J3504", "NENDO = '" & reader.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader.Item("tb1_TCD") & " And " & "HCD" & " = " & reader.Item("tb1_HCD") & " And " & "KBN" & " = '" & 区分 & "'", "")

                    sql = sql & ",J0086 =  " & Refer2("JISY08KF732", "J3505", "NENDO = '" & reader.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader.Item("tb1_TCD") & " And " & "HCD" & " = " & reader.Item("tb1_HCD") & " And " & "KBN" & " = '" & 区分 & "'", "")

                    sql = sql & ",J0088 =  " & J3508
                    sql = sql & ",J0089 =  " & J3509
                    sql = sql & ",J0093 =  " & J0091 - J0092 - J0095 - J0096
                    sql = sql & ",J0098 =  " & 被保険者13
                    sql = sql & ",J0099 =  " & 被保険者13ua
                    sql = sql & ",J0101 =  " & Refer2("JISY08KF732", "J4501", "NENDO = '" & reader.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader.Item("tb1_TCD") & " And " & "HCD" & " = " & reader.Item("tb1_HCD") & " And " & "KBN" & " = '" & 区分 & "'", "")

                    sql = sql & ",J0102 =  " & Refer2("JISY08KF732", "J4502", "NENDO = '" & reader.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader.Item("tb1_TCD") & " And " & "HCD" & " = " & reader.Item("tb1_HCD") & " And " & "KBN" & " = '" & 区分 & "'", "")

                    sql = sql & ",J0103 =  " & Refer2("JISY08KF732", "J4503", "NENDO = '" & reader.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader.Item("tb1_TCD") & " And " & "HCD" & " = " & reader.Item("tb1_HCD") & " And " & "KBN" & " = '" & 区分 & "'", "")

                    sql = sql & ",J0105 =  " & Refer2("JISY08KF732", "J4504", "NENDO = '" & reader.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader.Item("tb1_TCD") & " And " & "HCD" & " = " & reader.Item("tb1_HCD") & " And " & "KBN" & " = '" & 区分 & "'", "")

                    sql = sql & ",J0106 =  " & Refer2("JISY08KF732", "J4505", "NENDO = '" & reader.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader.Item("tb1_TCD") & " And " & "HCD" & " = " & reader.Item("tb1_HCD") & " And " & "KBN" & " = '" & 区分 & "'", "")

                    sql = sql & ",J0108 =  " & J4508
                    sql = sql & ",J0109 =  " & J4509
                    sql = sql & ",J0113 =  " & J0111 - J0112 - J0115 - J0116
                    sql = sql & ",J0118 =  " & 被保険者17
                    sql = sql & ",J0119 =  " & 被保険者17ua
                    sql = sql & ",J0121 =  " & 小計被保険者11
                    sql = sql & ",J0122 =  " & 小計被扶養者11
                    sql = sql & ",J0123 =  " & 0
                    sql = sql & ",J0133 =  " & J0131 - J0132 - J0135 - J0136
                    sql = sql & ",J0138 =  " & 被保険者21
                    sql = sql & ",J0139 =  " & 被保険者21率
                    sql = sql & ",J0143 =  " & J0141 - J0142 - J0145 - J0146
                    sql = sql & ",J0148 =  " & 被保険者21ua
                    sql = sql & ",J0149 =  " & 被保険者21uaa
                    sql = sql & ",J0151 =  " & 小計被保険者21
                    sql = sql & ",J0152 =  " & 小計被保険者21率
                    sql = sql & ",J0163 =  " & J0161 - J0162 - J0165 - J0166
                    sql = sql & ",J0168 =  " & 被保険者22
                    sql = sql & ",J0169 =  " & 被保険者22率
                    sql = sql & ",J0173 =  " & J0171 - J0172 - J0175 - J0176
                    sql = sql & ",J0178 =  " & 被保険者22ua
                    sql = sql & ",J0179 =  " & 被保険者22uaa
                    sql = sql & ",J0181 =  " & 小計被保険者22
                    sql = sql & ",J0182 =  " & 小計被保険者22率
                    sql = sql & ",J0191 =  " & 合計被保険者
                    sql = sql & ",J0192 =  " & 合計被扶養者
                    ' The ratio of the 被扶養者 total to the 被保険者 total, rounded to 8 decimal places;
                    ' for example, 150 / 120 gives 1.25. When 合計被保険者 is 0 it writes 0, and because
                    ' VB's If operator evaluates only the chosen branch, the division is never
                    ' attempted.
                    sql = sql & ",J0193 =  " & If(合計被保険者 = 0, 0, _common.Round(合計被扶養者 / 合計被保険者, 8, enmRoundType.ROUND_OFF))
                    ' Keyed on the PKSEQ just read, so only the current row changes even when
                    ' several rows share the same NENDO, TCD, HCD and KBN.
                    sql = sql & " where PKSEQ = " & reader.Item("tb1_PKSEQ") & ";"

                    ' Each row's UPDATE is sent before the next row is read. The method opens no
                    ' transaction of its own, so a failure on a later row does not undo the rows
                    ' already sent.
                    _database.ExecuteSql(sql)

                Loop
            End If
            ' Reached only after the loop has finished without an exception.
            retn = True
        Catch ex As Exception
            ' Prefixes the message with the method name and keeps the original as InnerException;
            ' since the exception escapes, callers get either True or an exception.
            Throw New Exception("J070322更 " & ex.Message, ex)
        Finally
            ' Runs whether the loop ended normally or threw. The Nothing check covers ExecuteSql2
            ' failing before any reader was assigned.
            If reader IsNot Nothing Then
                reader.Dispose()
            End If
        End Try
        Return retn
    End Function

End Class
