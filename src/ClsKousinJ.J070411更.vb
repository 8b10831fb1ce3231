' Recomputes derived amounts for each JISY08K7 row with KBN '7411' in the current fiscal year and
' prefecture, and writes them back one row at a time. One SELECT picks the rows, filtered by
' FiscalYear and PrefectureNumber, plus either the single InsurerNumber or every insurer flagged
' SEL = 1 in 保険者マスタ, as gikbn1 chooses. For each row read, the loop takes stored amounts and
' fetches extra values from JISY08KF742 and one rate from 基礎率 through Refer2. From these it
' derives differences, 8/10 reductions, subtotals and grand totals. It then issues one UPDATE
' keyed by PKSEQ through _database.ExecuteSql while the reader is still open. The reader is
' disposed in Finally, and any failure is rethrown with the method name prefixed to its message.
Partial Public Class ClsKousinJ

    '更新SQL文作成
    '戻値:   True   OK
    Public Function J070411更(gikbn1 As Integer) As Boolean
        ' Starts as Nothing so the Finally block can tell whether ExecuteSql2 returned a reader
        ' before it tries to dispose it.
        Dim dr As Odbc.OdbcDataReader = Nothing
        ' Set to True only after the whole loop finishes. Because Catch always rethrows, the
        ' function returns True whenever it returns normally, including when no rows match.
        Dim bRtn As Boolean = False
        ' strSQL holds the single SELECT. strSQL1 is rebuilt from scratch for each row as that
        ' row's UPDATE statement.
        Dim strSQL, strSQL1 As String

        ' Every column is aliased with a tb1_ prefix, and the loop reads values only through these
        ' aliases. Renaming an alias here means changing the matching dr.Item key below.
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

        ' All columns come from this one table, which the UPDATE below also writes to.
        strSQL &= " from JISY08K7 as tb1"


        ' NENDO is compared as a quoted text literal built from FiscalYear. TCD is compared as an
        ' unquoted number built from PrefectureNumber.
        strSQL &= "  where tb1.NENDO = " & " '" & FiscalYear & "' "
        strSQL &= " and " & " tb1.TCD = " & " " & PrefectureNumber.ToString & " "
        ' gikbn1 selects one of two OR branches. With 0, only rows whose HCD equals InsurerNumber
        ' match. With 1, rows match when the 保険者マスタ entry for the same TCD and HCD has SEL = 1.
        ' Any other value makes both branches false, so no rows are returned. The subquery is
        ' compared as a single value, so it relies on one master row per TCD/HCD pair.
        strSQL &= " and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0) or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1))"
        ' This range applies in both gikbn1 modes. With gikbn1 = 0 and an InsurerNumber outside
        ' 300–887, the query returns nothing and the method still returns True.
        strSQL &= "  and  tb1.HCD between 300 and 887"
        ' The same KBN value is read back into J0011Ed14 and reused as a key in every JISY08KF742
        ' lookup.
        strSQL &= "  and " & " tb1.KBN =" & " '7411' "

        Try
            ' ExecuteSql2 returns an open data reader. It is assigned to dr before anything else
            ' can fail, so Finally can release it.
            dr = _database.ExecuteSql2(strSQL)

            ' With no matching rows the loop is skipped entirely and nothing is updated, but bRtn
            ' still becomes True.
            If dr.HasRows = True Then

                ' Each row read gets its own lookups, calculations and UPDATE, so rows are
                ' independent and processed in reader order.
                While dr.Read = True

                    ' NENDO is implicitly converted to Date here. This value feeds only the 基礎率
                    ' lookup, where its string form becomes the 年度 criterion. The JISY08KF742
                    ' lookups use the raw column value instead.
                    Dim J0011Ed11 As Date = dr.Item("tb1_NENDO")
                    ' Kept as text so it can be wrapped in quotes in each JISY08KF742 criterion.
                    Dim J0011Ed14 As String = dr.Item("tb1_KBN")
                    ' Each dr.Item value is converted implicitly to Decimal. A DBNull column
                    ' cannot convert to Decimal and throws, which the Catch block wraps, so one
                    ' null amount stops the whole run.
                    Dim J0011Ed1 As Decimal = dr.Item("tb1_J0011")
                    Dim J0011Ed6 As Decimal = dr.Item("tb1_J0012")
                    Dim J0011Ed2 As Decimal = dr.Item("tb1_J0015")
                    Dim J0011Ed7 As Decimal = dr.Item("tb1_J0016")
                    ' J0017 is added to J0012 later. The next two lookups take J1508 and J1509
                    ' from the JISY08KF742 row that matches this row's NENDO, TCD, HCD and KBN.
                    ' They are written back as J0028 and J0029 and also flow into the J0061 and
                    ' J0062 totals.
                    Dim J0011Ed3 As Decimal = dr.Item("tb1_J0017")

                    ' 旧基礎率t620100.率 
                    Dim J0011Ed5 As Decimal = Refer2("JISY08KF742", "J1508",
                        "NENDO = '" & dr.Item("tb1_NENDO") & "'" & " And " & _
                        "TCD" & " = " & dr.Item("tb1_TCD") & " And " & _
                        "HCD" & " = " & dr.Item("tb1_HCD") & " And " & _
                        "KBN" & " = '" & J0011Ed14 & "'", "")

                    ' 旧新給与未満率t620100.率 
                    Dim J0011Ed13 As Decimal = Refer2("JISY08KF742", "J1509",
                        "NENDO = '" & dr.Item("tb1_NENDO") & "'" & " And " & _
                        "TCD" & " = " & dr.Item("tb1_TCD") & " And " & _
                        "HCD" & " = " & dr.Item("tb1_HCD") & " And " & _
                        "KBN" & " = '" & J0011Ed14 & "'", "")

                    ' Second block, J0031–J0037. It follows the same layout as the first block,
                    ' with the difference J0031 − J0035 and a remaining column J0036.
                    Dim J0011Ed8 As Decimal = dr.Item("tb1_J0031")
                    Dim J0011Ed9 As Decimal = dr.Item("tb1_J0032")
                    Dim J0011Ed10 As Decimal = dr.Item("tb1_J0035")
                    Dim J0011Ed11A As Decimal = dr.Item("tb1_J0036")
                    ' J0037 is added after the 8/10 reduction of this block's difference to form
                    ' J0039. It is not reduced itself.
                    Dim J0011Ed11B As Decimal = dr.Item("tb1_J0037")

                    ' 旧基礎率t620100.率 
                    Dim J0011Ed12 As Decimal = Refer2("JISY08KF742", "J2508",
                        "NENDO = '" & dr.Item("tb1_NENDO") & "'" & " And " & _
                        "TCD" & " = " & dr.Item("tb1_TCD") & " And " & _
                        "HCD" & " = " & dr.Item("tb1_HCD") & " And " & _
                        "KBN" & " = '" & J0011Ed14 & "'", "")

                    ' 旧新給与未満率t620100.率 
                    Dim J0011Ed15 As Decimal = Refer2("JISY08KF742", "J2509",
                        "NENDO = '" & dr.Item("tb1_NENDO") & "'" & " And " & _
                        "TCD" & " = " & dr.Item("tb1_TCD") & " And " & _
                        "HCD" & " = " & dr.Item("tb1_HCD") & " And " & _
                        "KBN" & " = '" & J0011Ed14 & "'", "")

                    ' Third block, J0051–J0057, handled exactly like the second block. The lookups
                    ' just above supply J2508 and J2509, which are stored as J0048 and J0049.
                    Dim J0011Ed16 As Decimal = dr.Item("tb1_J0051")
                    Dim J0011Ed17 As Decimal = dr.Item("tb1_J0052")
                    Dim J0011Ed18 As Decimal = dr.Item("tb1_J0055")
                    Dim J0011Ed19 As Decimal = dr.Item("tb1_J0056")
                    Dim J0011Ed20 As Decimal = dr.Item("tb1_J0057")

                    ' Fourth block, J0071–J0076. Unlike the earlier blocks, its second column is
                    ' carried forward unreduced rather than scaled by 8/10.
                    Dim J0011Ed21 As Decimal = dr.Item("tb1_J0071")
                    Dim J0011Ed22 As Decimal = dr.Item("tb1_J0072")
                    Dim J0011Ed23 As Decimal = dr.Item("tb1_J0075")
                    Dim J0011Ed24 As Decimal = dr.Item("tb1_J0076")

                    ' 旧基礎率t620100.率 
                    Dim J0011Ed25 As Decimal = Refer2("JISY08KF742", "J3508",
                        "NENDO = '" & dr.Item("tb1_NENDO") & "'" & " And " & _
                        "TCD" & " = " & dr.Item("tb1_TCD") & " And " & _
                        "HCD" & " = " & dr.Item("tb1_HCD") & " And " & _
                        "KBN" & " = '" & J0011Ed14 & "'", "")
                    ' 旧新給与未満率t620100.率 
                    Dim J0011Ed26 As Decimal = Refer2("JISY08KF742", "J3509",
                        "NENDO = '" & dr.Item("tb1_NENDO") & "'" & " And " & _
                        "TCD" & " = " & dr.Item("tb1_TCD") & " And " & _
                        "HCD" & " = " & dr.Item("tb1_HCD") & " And " & _
                        "KBN" & " = '" & J0011Ed14 & "'", "")

                    ' Fifth block, J0091–J0096, treated like the fourth. J3508 and J3509 from the
                    ' lookups just above join these amounts in the J0121 and J0122 sums.
                    Dim J0011Ed27 As Decimal = dr.Item("tb1_J0091")
                    Dim J0011Ed28 As Decimal = dr.Item("tb1_J0092")
                    Dim J0011Ed29 As Decimal = dr.Item("tb1_J0095")
                    Dim J0011Ed30 As Decimal = dr.Item("tb1_J0096")

                    ' 旧基礎率t620100.率 
                    Dim J0011Ed31 As Decimal = Refer2("JISY08KF742", "J4508",
                        "NENDO = '" & dr.Item("tb1_NENDO") & "'" & " And " & _
                        "TCD" & " = " & dr.Item("tb1_TCD") & " And " & _
                        "HCD" & " = " & dr.Item("tb1_HCD") & " And " & _
                        "KBN" & " = '" & J0011Ed14 & "'", "")
                    ' 旧新給与未満率t620100.率 
                    Dim J0011Ed32 As Decimal = Refer2("JISY08KF742", "J4509",
                        "NENDO = '" & dr.Item("tb1_NENDO") & "'" & " And " & _
                        "TCD" & " = " & dr.Item("tb1_TCD") & " And " & _
                        "HCD" & " = " & dr.Item("tb1_HCD") & " And " & _
                        "KBN" & " = '" & J0011Ed14 & "'", "")

                    ' Sixth block, J0111–J0116, treated like the fourth and fifth. J4508 and J4509
                    ' from the preceding lookups are added between the fifth and sixth blocks'
                    ' values.
                    Dim J0011Ed33 As Decimal = dr.Item("tb1_J0111")
                    Dim J0011Ed34 As Decimal = dr.Item("tb1_J0112")
                    Dim J0011Ed35 As Decimal = dr.Item("tb1_J0115")
                    Dim J0011Ed36 As Decimal = dr.Item("tb1_J0116")

                    ' J0131–J0136 and J0141–J0147 are two parallel blocks whose differences are
                    ' summed into J0151. Only the J0131 block's difference gets the 8/10-plus-rate
                    ' treatment.
                    Dim J0011Ed50 As Decimal = dr.Item("tb1_J0131")
                    Dim J0011Ed51 As Decimal = dr.Item("tb1_J0132")
                    Dim J0011Ed52 As Decimal = dr.Item("tb1_J0135")
                    Dim J0011Ed53 As Decimal = dr.Item("tb1_J0136")
                    Dim J0011Ed54 As Decimal = dr.Item("tb1_J0141")
                    Dim J0011Ed55 As Decimal = dr.Item("tb1_J0142")
                    Dim J0011Ed56 As Decimal = dr.Item("tb1_J0145")
                    Dim J0011Ed57 As Decimal = dr.Item("tb1_J0146")
                    Dim J0011Ed58 As Decimal = dr.Item("tb1_J0147")

                    ' J0161–J0166 block. Its difference is scaled by 0.8 plus the 基礎率 rate in a
                    ' single rounding step.
                    Dim J0011Ed59 As Decimal = dr.Item("tb1_J0161")
                    Dim J0011Ed60 As Decimal = dr.Item("tb1_J0162")
                    Dim J0011Ed61 As Decimal = dr.Item("tb1_J0165")
                    Dim J0011Ed62 As Decimal = dr.Item("tb1_J0166")

                    ' J0171–J0177 block. Its difference and its J0172 + J0177 sum are added to the
                    ' J0161 block's figures to give J0181 and J0182.
                    Dim J0011Ed63 As Decimal = dr.Item("tb1_J0171")
                    Dim J0011Ed64 As Decimal = dr.Item("tb1_J0172")
                    Dim J0011Ed65 As Decimal = dr.Item("tb1_J0175")
                    Dim J0011Ed66 As Decimal = dr.Item("tb1_J0176")
                    ' After this value, the loop reads 率 from 基礎率 using the date-form year and
                    ' 区分コード 13, rounded to 8 places with ROUND_OFF. That one rate is written to
                    ' J0001 and used in both the J0139 and J0169 calculations.
                    Dim J0011Ed67 As Decimal = dr.Item("tb1_J0177")

                    ' 旧基礎率t620100.率 
                    Dim wKIS_J1508 As Decimal = _common.Round(Refer2("基礎率", "率",
                        "年度 = '" & J0011Ed11 & "'" & " And " & _
                        "区分コード" & " = " & 13, ""), 8, enmRoundType.ROUND_OFF)

                    ' 現5/給与
                    Dim J0015Ed As Decimal
                    ' Difference of J0011 and J0015, stored as J0018. For example, 500000 − 20000
                    ' gives 480000.
                    J0015Ed = J0011Ed1 - J0011Ed2

                    ' 現10/給与
                    Dim J0015Ed2 As Decimal
                    ' Unlike the older blocks, the first block's second figure is the plain sum
                    ' J0012 + J0017 with no 8/10 reduction. It is stored as J0019.
                    J0015Ed2 = J0011Ed6 + J0011Ed3

                    ' 旧11/給与
                    Dim J0016Ed As Decimal
                    ' Difference J0031 − J0035, stored as J0038. It also feeds J0061 directly and
                    ' J0039 after reduction.
                    J0016Ed = J0011Ed8 - J0011Ed10

                    ' 現12(1)
                    Dim J0016Ed3 As Decimal
                    ' The difference is multiplied by 8/10, rounded to 0 places with ROUND_DOWN,
                    ' then J0037 is added. For example, a difference of 12347 gives 9877.6, which
                    ' rounds to a whole number before J0037 is added. The result is stored as
                    ' J0039.
                    J0016Ed3 = _common.Round(((J0016Ed * 8) / 10), 0, enmRoundType.ROUND_DOWN) + J0011Ed11B

                    ' 旧20/給与
                    Dim J0017Ed As Decimal
                    ' Same as J0016Ed, but for J0051 − J0055. Stored as J0058.
                    J0017Ed = J0011Ed16 - J0011Ed18

                    ' 現21(1)
                    Dim J0017Ed3 As Decimal
                    ' Same 8/10 reduction as J0016Ed3, plus J0057. Stored as J0059.
                    J0017Ed3 = _common.Round(((J0017Ed * 8) / 10), 0, enmRoundType.ROUND_DOWN) + J0011Ed20

                    ' 現5/標賞
                    Dim J0018Ed As Decimal
                    ' Left-side subtotal over the first three blocks, with the J1508 and J2508
                    ' lookups placed between them. Stored as J0061 and counted again in J0191.
                    J0018Ed = J0015Ed + J0011Ed5 + J0016Ed + J0011Ed12 + J0017Ed

                    ' 現10/標賞
                    Dim J0018Ed2 As Decimal
                    ' Right-side counterpart of J0018Ed, built from the reduced figures and the
                    ' J1509 and J2509 lookups. Stored as J0062 and counted again in J0192.
                    J0018Ed2 = J0015Ed2 + J0011Ed13 + J0016Ed3 + J0011Ed15 + J0017Ed3

                    ' 旧31/標賞
                    Dim J0018Ed3 As Decimal
                    ' J0071 − J0075, stored as J0078.
                    J0018Ed3 = J0011Ed21 - J0011Ed23

                    ' 旧32/標賞
                    Dim J0018Ed5 As Decimal
                    ' Carried over unchanged and stored as J0079. The fourth to sixth blocks apply
                    ' no reduction on this side.
                    J0018Ed5 = J0011Ed22

                    ' 旧40/標賞
                    Dim J0018Ed9 As Decimal
                    ' J0091 − J0095, stored as J0098.
                    J0018Ed9 = J0011Ed27 - J0011Ed29

                    ' 旧41/標賞
                    Dim J0018Ed11 As Decimal
                    ' Copied unchanged into J0099.
                    J0018Ed11 = J0011Ed28

                    ' 旧50/標賞
                    Dim J0018Ed15 As Decimal
                    ' J0111 − J0115, stored as J0118.
                    J0018Ed15 = J0011Ed33 - J0011Ed35

                    ' 旧51/標賞
                    Dim J0018Ed17 As Decimal
                    ' Copied unchanged into J0119.
                    J0018Ed17 = J0011Ed34

                    ' 現5/９０%
                    Dim J0021Ed As Decimal
                    ' Subtotal over the fourth to sixth blocks, with the J3508 and J4508 lookups
                    ' interleaved. Stored as J0121 and counted in J0191.
                    J0021Ed = J0018Ed3 + J0011Ed25 + J0018Ed9 + J0011Ed31 + J0018Ed15

                    ' 現10/90%
                    Dim J0021Ed2 As Decimal
                    ' Counterpart of J0021Ed, built from the unreduced second columns and the
                    ' J3509 and J4509 lookups. Stored as J0122 and counted in J0192.
                    J0021Ed2 = J0018Ed5 + J0011Ed26 + J0018Ed11 + J0011Ed32 + J0018Ed17

                    ' 現5/74(1)
                    Dim J0021Ed3 As Decimal
                    ' J0131 − J0135, stored as J0138. It is also the base for J0139.
                    J0021Ed3 = J0011Ed50 - J0011Ed52

                    ' 現18/74(1)
                    Dim J0021Ed5 As Decimal
                    ' J0141 − J0145, stored as J0148.
                    J0021Ed5 = J0011Ed54 - J0011Ed56

                    ' 現19/74(1)
                    Dim J0021Ed6 As Decimal
                    ' Combined difference of both blocks, stored as J0151 and added into J0191.
                    J0021Ed6 = J0021Ed3 + J0021Ed5

                    ' 現5/介護標
                    Dim J0022Ed As Decimal
                    ' Sum of J0142 and J0147, stored as J0149.
                    J0022Ed = J0011Ed55 + J0011Ed58

                    ' 現5/7(1)
                    Dim J0022Ed2 As Decimal
                    ' The two parts are rounded down separately, and the 基礎率 rate is not added to
                    ' 0.8 first. For example, a base of 10001 with a rate of 0.0123 gives 8000.8 →
                    ' 8000 and 123.0123 → 123, for 8123. This can differ by 1 from rounding the
                    ' combined product, as J0023Ed2 does. Stored as J0139.
                    J0022Ed2 = _common.Round(((J0021Ed3 * 8) / 10), 0, enmRoundType.ROUND_DOWN) + _common.Round(J0021Ed3 * wKIS_J1508, 0, enmRoundType.ROUND_DOWN)

                    ' 現21/介護標
                    Dim J0022Ed3 As Decimal
                    ' J0139 plus J0149, stored as J0152 and added into J0192.
                    J0022Ed3 = J0022Ed2 + J0022Ed

                    ' 旧 5/給与
                    Dim J0023Ed As Decimal
                    ' J0161 − J0165, stored as J0168.
                    J0023Ed = J0011Ed59 - J0011Ed61

                    Dim J0023Ed2 As Decimal
                    ' 0.8 is a Double, so the rate, the sum and the product are all computed as
                    ' Double before CDec converts back. The product is then rounded down once. For
                    ' example, 10000 × (0.8 + 0.0123) gives 8123. Stored as J0169.
                    J0023Ed2 = _common.Round(CDec(J0023Ed * (0.8 + wKIS_J1508)), 0, enmRoundType.ROUND_DOWN)

                    ' 旧 5/標賞
                    Dim J0023Ed9 As Decimal
                    ' J0171 − J0175, stored as J0178.
                    J0023Ed9 = J0011Ed63 - J0011Ed65
                    ' 現 5/標賞
                    Dim J0023Ed11 As Decimal
                    ' Sum of J0172 and J0177, stored as J0179.
                    J0023Ed11 = J0011Ed64 + J0011Ed67

                    ' 旧5/介護給
                    Dim J0023Ed20 As Decimal
                    ' Combined differences of the J0161 and J0171 blocks, stored as J0181.
                    J0023Ed20 = J0023Ed + J0023Ed9
                    ' 現5/介護標
                    Dim J0023Ed21 As Decimal
                    ' Combined adjusted figures of the J0161 and J0171 blocks, stored as J0182.
                    J0023Ed21 = J0023Ed2 + J0023Ed11

                    ' 合計
                    Dim J0191Ed As Decimal
                    ' Grand total of the four left-side subtotals, stored as J0191. It is also the
                    ' denominator for J0193.
                    J0191Ed = J0018Ed + J0021Ed + J0021Ed6 + J0023Ed20
                    ' Grand total of the four right-side subtotals, stored as J0192. It is the
                    ' numerator for J0193.
                    Dim J0192Ed As Decimal
                    ' Both totals must be complete before the UPDATE is built, because J0193 is
                    ' derived from them.
                    J0192Ed = J0018Ed2 + J0021Ed2 + J0022Ed3 + J0023Ed21

                    'SQL文作成
                    strSQL1 = "UPDATE JISY08K7 SET "
                    ' Values are appended as the default string form of each Decimal, with no
                    ' quoting, so they arrive as numeric literals.
                    strSQL1 = strSQL1 & " J0001 = " & " " & wKIS_J1508
                    ' & binds more loosely than -, so the four-way difference is computed first
                    ' and then appended. For example, 500000 − 10000 − 20000 − 5000 appends
                    ' 465000.
                    strSQL1 = strSQL1 & ",J0013 = " & " " & J0011Ed1 - J0011Ed6 - J0011Ed2 - J0011Ed7
                    strSQL1 = strSQL1 & ",J0018 = " & " " & J0015Ed
                    strSQL1 = strSQL1 & ",J0019 = " & " " & J0015Ed2
                    ' J0021 through J0027 are copied straight from J1501–J1506 of the matching
                    ' JISY08KF742 row. Each copy is a separate Refer2 call with the same criteria.
                    strSQL1 = strSQL1 & ",J0021 = " & " " & Refer2("JISY08KF742", "J1501", "NENDO = '" & dr.Item("tb1_NENDO") & "'" & " And " & _
                                                                                "TCD" & " = " & dr.Item("tb1_TCD") & " And " & _
                                                                                "HCD" & " = " & dr.Item("tb1_HCD") & " And " & _
                                                                                "KBN" & " = '" & J0011Ed14 & "'", "")

                    strSQL1 = strSQL1 & ",J0022 = " & " " & Refer2("JISY08KF742", "J1502", "NENDO = '" & dr.Item("tb1_NENDO") & "'" & " And " & _
                                                                                "TCD" & " = " & dr.Item("tb1_TCD") & " And " & _
                                                                                "HCD" & " = " & dr.Item("tb1_HCD") & " And " & _
                                                                                "KBN" & " = '" & J0011Ed14 & "'", "")

                    strSQL1 = strSQL1 & ",J0023 = " & " " & Refer2("JISY08KF742", "J1503", "NENDO = '" & dr.Item("tb1_NENDO") & "'" & " And " & _
                                                                                "TCD" & " = " & dr.Item("tb1_TCD") & " And " & _
                                                                                "HCD" & " = " & dr.Item("tb1_HCD") & " And " & _
                                                                                "KBN" & " = '" & J0011Ed14 & "'", "")

                    strSQL1 = strSQL1 & ",J0025 = " & " " & Refer2("JISY08KF742", "J1504", "NENDO = '" & dr.Item("tb1_NENDO") & "'" & " And " & _
                                                                                "TCD" & " = " & dr.Item("tb1_TCD") & " And " & _
                                                                                "HCD" & " = " & dr.Item("tb1_HCD") & " And " & _
                                                                                "KBN" & " = '" & J0011Ed14 & "'", "")

                    strSQL1 = strSQL1 & ",J0026 = " & " " & Refer2("JISY08KF742", "J1505", "NENDO = '" & dr.Item("tb1_NENDO") & "'" & " And " & _
                                                                                "TCD" & " = " & dr.Item("tb1_TCD") & " And " & _
                                                                                "HCD" & " = " & dr.Item("tb1_HCD") & " And " & _
                                                                                "KBN" & " = '" & J0011Ed14 & "'", "")

                    strSQL1 = strSQL1 & ",J0027 = " & " " & Refer2("JISY08KF742", "J1506", "NENDO = '" & dr.Item("tb1_NENDO") & "'" & " And " & _
                                                                                "TCD" & " = " & dr.Item("tb1_TCD") & " And " & _
                                                                                "HCD" & " = " & dr.Item("tb1_HCD") & " And " & _
                                                                                "KBN" & " = '" & J0011Ed14 & "'", "")


                    ' The J1508 and J1509 values fetched earlier are stored here, so the columns
                    ' hold exactly what went into J0061 and J0062.
                    strSQL1 = strSQL1 & ",J0028 = " & " " & J0011Ed5
                    strSQL1 = strSQL1 & ",J0029 = " & " " & J0011Ed13
                    strSQL1 = strSQL1 & ",J0033 = " & " " & J0011Ed8 - J0011Ed9 - J0011Ed10 - J0011Ed11A
                    strSQL1 = strSQL1 & ",J0038 = " & " " & J0016Ed
                    strSQL1 = strSQL1 & ",J0039 = " & " " & J0016Ed3


                    ' J0041 through J0047 are copied from J2501–J2506, using the same per-row
                    ' criteria as the first block's copies.
                    strSQL1 = strSQL1 & ",J0041 = " & " " & Refer2("JISY08KF742", "J2501", "NENDO = '" & dr.Item("tb1_NENDO") & "'" & " And " & _
                                                                                "TCD" & " = " & dr.Item("tb1_TCD") & " And " & _
                                                                                "HCD" & " = " & dr.Item("tb1_HCD") & " And " & _
                                                                                "KBN" & " = '" & J0011Ed14 & "'", "")

                    strSQL1 = strSQL1 & ",J0042 = " & " " & Refer2("JISY08KF742", "J2502", "NENDO = '" & dr.Item("tb1_NENDO") & "'" & " And " & _
                                                                                "TCD" & " = " & dr.Item("tb1_TCD") & " And " & _
                                                                                "HCD" & " = " & dr.Item("tb1_HCD") & " And " & _
                                                                                "KBN" & " = '" & J0011Ed14 & "'", "")

                    strSQL1 = strSQL1 & ",J0043 = " & " " & Refer2("JISY08KF742", "J2503", "NENDO = '" & dr.Item("tb1_NENDO") & "'" & " And " & _
                                                                                "TCD" & " = " & dr.Item("tb1_TCD") & " And " & _
                                                                                "HCD" & " = " & dr.Item("tb1_HCD") & " And " & _
                                                                                "KBN" & " = '" & J0011Ed14 & "'", "")

                    strSQL1 = strSQL1 & ",J0045 = " & " " & Refer2("JISY08KF742", "J2504", "NENDO = '" & dr.Item("tb1_NENDO") & "'" & " And " & _
                                                                                "TCD" & " = " & dr.Item("tb1_TCD") & " And " & _
                                                                                "HCD" & " = " & dr.Item("tb1_HCD") & " And " & _
                                                                                "KBN" & " = '" & J0011Ed14 & "'", "")

                    strSQL1 = strSQL1 & ",J0046 = " & " " & Refer2("JISY08KF742", "J2505", "NENDO = '" & dr.Item("tb1_NENDO") & "'" & " And " & _
                                                                                "TCD" & " = " & dr.Item("tb1_TCD") & " And " & _
                                                                                "HCD" & " = " & dr.Item("tb1_HCD") & " And " & _
                                                                                "KBN" & " = '" & J0011Ed14 & "'", "")

                    strSQL1 = strSQL1 & ",J0047 = " & " " & Refer2("JISY08KF742", "J2506", "NENDO = '" & dr.Item("tb1_NENDO") & "'" & " And " & _
                                                                                "TCD" & " = " & dr.Item("tb1_TCD") & " And " & _
                                                                                "HCD" & " = " & dr.Item("tb1_HCD") & " And " & _
                                                                                "KBN" & " = '" & J0011Ed14 & "'", "")

                    strSQL1 = strSQL1 & ",J0048 = " & " " & J0011Ed12
                    strSQL1 = strSQL1 & ",J0049 = " & " " & J0011Ed15

                    strSQL1 = strSQL1 & ",J0053 = " & " " & J0011Ed16 - J0011Ed17 - J0011Ed18 - J0011Ed19
                    strSQL1 = strSQL1 & ",J0058 = " & " " & J0017Ed
                    strSQL1 = strSQL1 & ",J0059 = " & " " & J0017Ed3
                    strSQL1 = strSQL1 & ",J0061 = " & " " & J0018Ed
                    strSQL1 = strSQL1 & ",J0062 = " & " " & J0018Ed2
                    ' J0063 is reset to 0 on every update, regardless of its stored value. J0123
                    ' gets the same treatment further down.
                    strSQL1 = strSQL1 & ",J0063 = " & " " & 0

                    strSQL1 = strSQL1 & ",J0073 = " & " " & J0011Ed21 - J0011Ed22 - J0011Ed23 - J0011Ed24
                    strSQL1 = strSQL1 & ",J0078 = " & " " & J0018Ed3
                    strSQL1 = strSQL1 & ",J0079 = " & " " & J0018Ed5

                    ' J0081 through J0086 are copied from J3501–J3505 of JISY08KF742.
                    strSQL1 = strSQL1 & ",J0081 = " & " " & Refer2("JISY08KF742", "J3501", "NENDO = '" & dr.Item("tb1_NENDO") & "'" & " And " & _
                                                                                "TCD" & " = " & dr.Item("tb1_TCD") & " And " & _
                                                                                "HCD" & " = " & dr.Item("tb1_HCD") & " And " & _
                                                                                "KBN" & " = '" & J0011Ed14 & "'", "")

                    strSQL1 = strSQL1 & ",J0082 = " & " " & Refer2("JISY08KF742", "J3502", "NENDO = '" & dr.Item("tb1_NENDO") & "'" & " And " & _
                                                                                "TCD" & " = " & dr.Item("tb1_TCD") & " And " & _
                                                                                "HCD" & " = " & dr.Item("tb1_HCD") & " And " & _
                                                                                "KBN" & " = '" & J0011Ed14 & "'", "")

                    strSQL1 = strSQL1 & ",J0083 = " & " " & Refer2("JISY08KF742", "J3503", "NENDO = '" & dr.Item("tb1_NENDO") & "'" & " And " & _
                                                                                "TCD" & " = " & dr.Item("tb1_TCD") & " And " & _
                                                                                "HCD" & " = " & dr.Item("tb1_HCD") & " And " & _
                                                                                "KBN" & " = '" & J0011Ed14 & "'", "")

                    strSQL1 = strSQL1 & ",J0085 = " & " " & Refer2("JISY08KF742", "J3504", "NENDO = '" & dr.Item("tb1_NENDO") & "'" & " And " & _
                                                                                "TCD" & " = " & dr.Item("tb1_TCD") & " And " & _
                                                                                "HCD" & " = " & dr.Item("tb1_HCD") & " And " & _
                                                                                "KBN" & " = '" & J0011Ed14 & "'", "")

                    strSQL1 = strSQL1 & ",J0086 = " & " " & Refer2("JISY08KF742", "J3505", "NENDO = '" & dr.Item("tb1_NENDO") & "'" & " And " & _
                                                                                "TCD" & " = " & dr.Item("tb1_TCD") & " And " & _
                                                                                "HCD" & " = " & dr.Item("tb1_HCD") & " And " & _
                                                                                "KBN" & " = '" & J0011Ed14 & "'", "")

                    strSQL1 = strSQL1 & ",J0088 = " & " " & J0011Ed25
                    strSQL1 = strSQL1 & ",J0089 = " & " " & J0011Ed26
                    strSQL1 = strSQL1 & ",J0093 = " & " " & J0011Ed27 - J0011Ed28 - J0011Ed29 - J0011Ed30
                    strSQL1 = strSQL1 & ",J0098 = " & " " & J0018Ed9
                    strSQL1 = strSQL1 & ",J0099 = " & " " & J0018Ed11

                    ' J0101 through J0106 are copied from J4501–J4505 of JISY08KF742.
                    strSQL1 = strSQL1 & ",J0101 = " & " " & Refer2("JISY08KF742", "J4501", "NENDO = '" & dr.Item("tb1_NENDO") & "'" & " And " & _
                                                                                "TCD" & " = " & dr.Item("tb1_TCD") & " And " & _
                                                                                "HCD" & " = " & dr.Item("tb1_HCD") & " And " & _
                                                                                "KBN" & " = '" & J0011Ed14 & "'", "")

                    strSQL1 = strSQL1 & ",J0102 = " & " " & Refer2("JISY08KF742", "J4502", "NENDO = '" & dr.Item("tb1_NENDO") & "'" & " And " & _
                                                                                "TCD" & " = " & dr.Item("tb1_TCD") & " And " & _
                                                                                "HCD" & " = " & dr.Item("tb1_HCD") & " And " & _
                                                                                "KBN" & " = '" & J0011Ed14 & "'", "")

                    strSQL1 = strSQL1 & ",J0103 = " & " " & Refer2("JISY08KF742", "J4503", "NENDO = '" & dr.Item("tb1_NENDO") & "'" & " And " & _
                                                                                "TCD" & " = " & dr.Item("tb1_TCD") & " And " & _
                                                                                "HCD" & " = " & dr.Item("tb1_HCD") & " And " & _
                                                                                "KBN" & " = '" & J0011Ed14 & "'", "")

                    strSQL1 = strSQL1 & ",J0105 = " & " " & Refer2("JISY08KF742", "J4504", "NENDO = '" & dr.Item("tb1_NENDO") & "'" & " And " & _
                                                                                "TCD" & " = " & dr.Item("tb1_TCD") & " And " & _
                                                                                "HCD" & " = " & dr.Item("tb1_HCD") & " And " & _
                                                                                "KBN" & " = '" & J0011Ed14 & "'", "")

                    strSQL1 = strSQL1 & ",J0106 = " & " " & Refer2("JISY08KF742", "J4505", "NENDO = '" & dr.Item("tb1_NENDO") & "'" & " And " & _
                                                                                "TCD" & " = " & dr.Item("tb1_TCD") & " And " & _
                                                                                "HCD" & " = " & dr.Item("tb1_HCD") & " And " & _
                                                                                "KBN" & " = '" & J0011Ed14 & "'", "")

                    strSQL1 = strSQL1 & ",J0108 = " & " " & J0011Ed31
                    strSQL1 = strSQL1 & ",J0109 = " & " " & J0011Ed32

                    strSQL1 = strSQL1 & ",J0113 = " & " " & J0011Ed33 - J0011Ed34 - J0011Ed35 - J0011Ed36
                    strSQL1 = strSQL1 & ",J0118 = " & " " & J0018Ed15
                    strSQL1 = strSQL1 & ",J0119 = " & " " & J0018Ed17
                    strSQL1 = strSQL1 & ",J0121 = " & " " & J0021Ed
                    strSQL1 = strSQL1 & ",J0122 = " & " " & J0021Ed2
                    strSQL1 = strSQL1 & ",J0123 = " & " " & 0


                    ' Difference columns for the two blocks follow the same four-way subtraction
                    ' as the earlier blocks.
                    strSQL1 = strSQL1 & ",J0133 = " & " " & J0011Ed50 - J0011Ed51 - J0011Ed52 - J0011Ed53
                    strSQL1 = strSQL1 & ",J0138 = " & " " & J0021Ed3
                    strSQL1 = strSQL1 & ",J0139 = " & " " & J0022Ed2
                    strSQL1 = strSQL1 & ",J0143 = " & " " & J0011Ed54 - J0011Ed55 - J0011Ed56 - J0011Ed57
                    strSQL1 = strSQL1 & ",J0148 = " & " " & J0021Ed5
                    strSQL1 = strSQL1 & ",J0149 = " & " " & J0022Ed

                    strSQL1 = strSQL1 & ",J0151 = " & " " & J0021Ed6
                    strSQL1 = strSQL1 & ",J0152 = " & " " & J0022Ed3

                    ' J0161 block results: difference, adjusted figure and remainder.
                    strSQL1 = strSQL1 & ",J0163 = " & " " & J0011Ed59 - J0011Ed60 - J0011Ed61 - J0011Ed62
                    strSQL1 = strSQL1 & ",J0168 = " & " " & J0023Ed
                    strSQL1 = strSQL1 & ",J0169 = " & " " & J0023Ed2

                    strSQL1 = strSQL1 & ",J0173 = " & " " & J0011Ed63 - J0011Ed64 - J0011Ed65 - J0011Ed66
                    strSQL1 = strSQL1 & ",J0178 = " & " " & J0023Ed9
                    strSQL1 = strSQL1 & ",J0179 = " & " " & J0023Ed11

                    strSQL1 = strSQL1 & ",J0181 = " & " " & J0023Ed20
                    strSQL1 = strSQL1 & ",J0182 = " & " " & J0023Ed21
                    strSQL1 = strSQL1 & ",J0191 = " & " " & J0191Ed
                    ' J0193 is J0192 divided by J0191, rounded to 8 places with ROUND_OFF. It is
                    ' written as 0 when J0191 is 0, which avoids a Decimal division-by-zero
                    ' exception. For example, J0192 = 81230 and J0191 = 100000 give 0.8123.
                    strSQL1 = strSQL1 & ",J0192 = " & " " & J0192Ed

                    ' 介護保険料率 現額率(6)分母分子
                    strSQL1 = strSQL1 & ",J0193 = " & " " & If(J0191Ed = 0, 0, _common.Round(J0192Ed / J0191Ed, 8, enmRoundType.ROUND_OFF))


                    ' 更新 実行
                    '更新 SQL文生成
                    strSQL1 += " where PKSEQ = " & dr.Item("tb1_PKSEQ") & ";"
                    ' Each row's UPDATE runs while the reader is still positioned on that row. A
                    ' failure here aborts the remaining rows, and rows already updated keep their
                    ' new values.
                    _database.ExecuteSql(strSQL1)

                End While

            End If

            ' Reached only after every matched row has been updated without an exception.
            bRtn = True

        Catch ex As Exception
            ' The original exception is kept as InnerException. Only the message gains the method
            ' name as a prefix.
            Throw New Exception("J070411更 " & ex.Message, ex)
        Finally
            '終了処理
            If dr IsNot Nothing Then
                ' Runs on success and on failure, so the reader is released even when an update
                ' throws mid-loop.
                dr.Dispose()
            End If

        End Try

        ' Returns True unless an exception propagated earlier.
        Return bRtn
    End Function


End Class
