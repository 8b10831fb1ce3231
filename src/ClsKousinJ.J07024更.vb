' Recalculates the derived columns of every JISY0923 row for the current fiscal year and
' prefecture, then writes them back one row at a time. For each selected row it reads the input
' amounts and looks up further amounts in JISY08F22E by the row's NENDO, TCD and HCD. It also
' looks up a rate from the 基礎率 table by year. It then computes differences, 90% truncations,
' section totals, grand totals and a final ratio. An UPDATE keyed on PKSEQ stores the results.
' FiscalYear, PrefectureNumber, InsurerNumber, _database and _common are class members this method
' depends on.
Imports System.Data.Odbc

Partial Public Class ClsKousinJ

    ''' <summary>
    ''' gikbn1 chooses which insurers are processed. With 0, only the row whose HCD equals
    ''' InsurerNumber is processed. With 1, every insurer whose 保険者マスタ.SEL is 1 is processed. With
    ''' any other value, no row matches. The function either returns True or throws, because the
    ''' Catch block always rethrows.
    ''' </summary>
    Function J07024更(ByVal gikbn1 As Integer) As Boolean

        ' Declared outside the Try so that the Finally block can dispose of it. It stays Nothing
        ' if the query throws before a reader is returned.
        Dim myReader As OdbcDataReader = Nothing
        ' Set to True only after every selected row has been updated. It is also True when no row
        ' matched.
        Dim flag As Boolean = False

        ' One string variable is reused: first it holds the SELECT, then, inside the loop, it is
        ' rebuilt as each row's UPDATE.
        Dim strSQL As String
        '取り込んだデータから該当レコードを取得
        strSQL = "select "
        ' PKSEQ identifies the row for the UPDATE's WHERE clause. NENDO, TCD and HCD form the key
        ' for every JISY08F22E lookup made for that row.
        strSQL += " tb1.PKSEQ as tb1_PKSEQ"
        strSQL += ",tb1.NENDO as tb1_NENDO"
        strSQL += ",tb1.TUKI as tb1_TUKI"
        strSQL += ",tb1.TCD as tb1_TCD"
        strSQL += ",tb1.HCD as tb1_HCD"
        strSQL += ",tb1.DIV as tb1_DIV"
        strSQL += ",tb1.CHKKEY as tb1_CHKKEY"

        ' Every column is aliased with a tb1_ prefix, and the loop indexes the reader by these
        ' alias names. Renaming a column means changing both the alias here and the
        ' myReader("tb1_...") access.
        strSQL += ",tb1.J0001 as tb1_J0001"
        strSQL += ",tb1.J0011 as tb1_J0011"
        strSQL += ",tb1.J0012 as tb1_J0012"
        strSQL += ",tb1.J0013 as tb1_J0013"
        strSQL += ",tb1.J0015 as tb1_J0015"
        strSQL += ",tb1.J0016 as tb1_J0016"
        strSQL += ",tb1.J0017 as tb1_J0017"
        strSQL += ",tb1.J0018 as tb1_J0018"
        strSQL += ",tb1.J0019 as tb1_J0019"
        strSQL += ",tb1.J0021 as tb1_J0021"
        strSQL += ",tb1.J0022 as tb1_J0022"
        strSQL += ",tb1.J0023 as tb1_J0023"
        strSQL += ",tb1.J0025 as tb1_J0025"
        strSQL += ",tb1.J0026 as tb1_J0026"
        strSQL += ",tb1.J0027 as tb1_J0027"
        strSQL += ",tb1.J0028 as tb1_J0028"
        strSQL += ",tb1.J0029 as tb1_J0029"
        strSQL += ",tb1.J0031 as tb1_J0031"
        strSQL += ",tb1.J0032 as tb1_J0032"
        strSQL += ",tb1.J0033 as tb1_J0033"
        strSQL += ",tb1.J0035 as tb1_J0035"
        strSQL += ",tb1.J0036 as tb1_J0036"
        strSQL += ",tb1.J0037 as tb1_J0037"
        strSQL += ",tb1.J0038 as tb1_J0038"
        strSQL += ",tb1.J0039 as tb1_J0039"
        strSQL += ",tb1.J0041 as tb1_J0041"
        strSQL += ",tb1.J0042 as tb1_J0042"
        strSQL += ",tb1.J0043 as tb1_J0043"
        strSQL += ",tb1.J0045 as tb1_J0045"
        strSQL += ",tb1.J0046 as tb1_J0046"
        strSQL += ",tb1.J0047 as tb1_J0047"
        strSQL += ",tb1.J0048 as tb1_J0048"
        strSQL += ",tb1.J0049 as tb1_J0049"
        strSQL += ",tb1.J0051 as tb1_J0051"
        strSQL += ",tb1.J0052 as tb1_J0052"
        strSQL += ",tb1.J0053 as tb1_J0053"
        strSQL += ",tb1.J0055 as tb1_J0055"
        strSQL += ",tb1.J0056 as tb1_J0056"
        strSQL += ",tb1.J0057 as tb1_J0057"
        strSQL += ",tb1.J0058 as tb1_J0058"
        strSQL += ",tb1.J0059 as tb1_J0059"
        strSQL += ",tb1.J0061 as tb1_J0061"
        strSQL += ",tb1.J0062 as tb1_J0062"
        strSQL += ",tb1.J0071 as tb1_J0071"
        strSQL += ",tb1.J0072 as tb1_J0072"
        strSQL += ",tb1.J0073 as tb1_J0073"
        strSQL += ",tb1.J0075 as tb1_J0075"
        strSQL += ",tb1.J0076 as tb1_J0076"
        strSQL += ",tb1.J0078 as tb1_J0078"
        strSQL += ",tb1.J0079 as tb1_J0079"
        strSQL += ",tb1.J0081 as tb1_J0081"
        strSQL += ",tb1.J0082 as tb1_J0082"
        strSQL += ",tb1.J0083 as tb1_J0083"
        strSQL += ",tb1.J0085 as tb1_J0085"
        strSQL += ",tb1.J0086 as tb1_J0086"
        strSQL += ",tb1.J0088 as tb1_J0088"
        strSQL += ",tb1.J0089 as tb1_J0089"
        strSQL += ",tb1.J0091 as tb1_J0091"
        strSQL += ",tb1.J0092 as tb1_J0092"
        strSQL += ",tb1.J0093 as tb1_J0093"
        strSQL += ",tb1.J0095 as tb1_J0095"
        strSQL += ",tb1.J0096 as tb1_J0096"
        strSQL += ",tb1.J0098 as tb1_J0098"
        strSQL += ",tb1.J0099 as tb1_J0099"
        strSQL += ",tb1.J0101 as tb1_J0101"
        strSQL += ",tb1.J0102 as tb1_J0102"
        strSQL += ",tb1.J0103 as tb1_J0103"
        strSQL += ",tb1.J0105 as tb1_J0105"
        strSQL += ",tb1.J0106 as tb1_J0106"
        strSQL += ",tb1.J0108 as tb1_J0108"
        strSQL += ",tb1.J0109 as tb1_J0109"
        strSQL += ",tb1.J0111 as tb1_J0111"
        strSQL += ",tb1.J0112 as tb1_J0112"
        strSQL += ",tb1.J0113 as tb1_J0113"
        strSQL += ",tb1.J0115 as tb1_J0115"
        strSQL += ",tb1.J0116 as tb1_J0116"
        strSQL += ",tb1.J0118 as tb1_J0118"
        strSQL += ",tb1.J0119 as tb1_J0119"
        strSQL += ",tb1.J0121 as tb1_J0121"
        strSQL += ",tb1.J0122 as tb1_J0122"
        strSQL += ",tb1.J0131 as tb1_J0131"
        strSQL += ",tb1.J0132 as tb1_J0132"
        strSQL += ",tb1.J0133 as tb1_J0133"
        strSQL += ",tb1.J0135 as tb1_J0135"
        strSQL += ",tb1.J0136 as tb1_J0136"
        strSQL += ",tb1.J0137 as tb1_J0137"
        strSQL += ",tb1.J0138 as tb1_J0138"
        strSQL += ",tb1.J0139 as tb1_J0139"
        strSQL += ",tb1.J0141 as tb1_J0141"
        strSQL += ",tb1.J0142 as tb1_J0142"
        strSQL += ",tb1.J0143 as tb1_J0143"
        strSQL += ",tb1.J0145 as tb1_J0145"
        strSQL += ",tb1.J0146 as tb1_J0146"
        strSQL += ",tb1.J0147 as tb1_J0147"
        strSQL += ",tb1.J0148 as tb1_J0148"
        strSQL += ",tb1.J0149 as tb1_J0149"
        strSQL += ",tb1.J0151 as tb1_J0151"
        strSQL += ",tb1.J0152 as tb1_J0152"
        strSQL += ",tb1.J0161 as tb1_J0161"
        strSQL += ",tb1.J0162 as tb1_J0162"
        strSQL += ",tb1.J0163 as tb1_J0163"
        strSQL += ",tb1.J0165 as tb1_J0165"
        strSQL += ",tb1.J0166 as tb1_J0166"
        strSQL += ",tb1.J0167 as tb1_J0167"
        strSQL += ",tb1.J0168 as tb1_J0168"
        strSQL += ",tb1.J0169 as tb1_J0169"
        strSQL += ",tb1.J0171 as tb1_J0171"
        strSQL += ",tb1.J0172 as tb1_J0172"
        strSQL += ",tb1.J0173 as tb1_J0173"
        strSQL += ",tb1.J0175 as tb1_J0175"
        strSQL += ",tb1.J0176 as tb1_J0176"
        strSQL += ",tb1.J0177 as tb1_J0177"
        strSQL += ",tb1.J0178 as tb1_J0178"
        strSQL += ",tb1.J0179 as tb1_J0179"
        strSQL += ",tb1.J0181 as tb1_J0181"
        strSQL += ",tb1.J0182 as tb1_J0182"
        strSQL += ",tb1.J0191 as tb1_J0191"
        strSQL += ",tb1.J0192 as tb1_J0192"
        strSQL += ",tb1.J0193 as tb1_J0193"

        ' The same table is both read here and written by the UPDATE inside the loop.
        strSQL += " from JISY0923 as tb1"
        ' HCD is compared as a number, so between 001 and 299 means 1 to 299. gikbn1 is pasted in
        ' as a literal, which turns one branch into "0 = 0" and the other into "0 = 1". For
        ' example, gikbn1 = 1 keeps only the branch that checks 保険者マスタ.SEL for the row's own TCD
        ' and HCD.
        strSQL += "  where tb1.NENDO = " _
                 & " '" & FiscalYear & "'" _
                 & " " _
                 & " and  tb1.TCD = " & " " & PrefectureNumber.ToString & "  and" _
                 & " " _
                 & " ((tb1.HCD = " & " " & InsurerNumber.ToString & " " _
                 & " and   " & gikbn1.ToString & " = 0) or ( (select SEL from 保険者マスタ where" _
                 & " " _
                 & " TCD = tb1.TCD" _
                 & "  and " _
                 & " HCD = tb1.HCD) " _
                 & " = 1 " _
                 & " and   " & gikbn1.ToString & "= 1))  and  tb1.HCD between 001 and 299 "

        ' Any failure in the query, in a lookup, in a conversion or in an UPDATE ends the loop.
        ' Rows already updated before the failure keep their new values.
        Try

            ' ExecuteSql2 returns an open reader, and that reader is used for the rest of the
            ' method.
            myReader = _database.ExecuteSql2(strSQL)

            ' When no row matches, nothing is updated and the method still returns True.
            If myReader.HasRows = True Then

                ' NENDO is read into a Date. That Date is then concatenated into the 基礎率 lookup
                ' condition.
                Dim tNENDO As Date                      '[作成年度]

                ' Each variable holds one column of the current row, named after that column. Each
                ' is overwritten on every pass of the loop, either from the reader, from a
                ' JISY08F22E lookup or by a calculation, so no value carries over from one row to
                ' the next.
                Dim ｱ00009_J0011_当月収納額 As Decimal
                Dim ｱ00009_J0012_戻入額 As Decimal
                Dim ｱ00009_J0015_3月末 As Decimal
                Dim ｱ00009_J0016_戻入額 As Decimal
                Dim ｱ00009_J0017_増減 As Decimal
                ' J0018 is J0011 minus J0015, and J0019 is J0012 plus J0017. Both go into the
                ' J0061/J0062 totals.
                Dim ｱ00009_J0018_国調定 As Decimal
                Dim ｱ00009_J0019_国調定 As Decimal
                ' J0028 and J0029 are not taken from tb1. They come from JISY08F22E columns J1508
                ' and J1509 for the same year, prefecture and insurer.
                Dim ｱ00009_J0028_退特掲 As Decimal
                Dim ｱ00009_J0029_退特掲 As Decimal
                Dim ｱ00009_J0031_介護納付 As Decimal
                Dim ｱ00009_J0032_介護納付 As Decimal
                ' J0038 is J0031 minus J0035. J0039 takes 90% of J0038, drops the fraction and
                ' adds J0037. For example, J0038 = 1005 and J0037 = 50 give 904.5, then 904, then
                ' 954.
                Dim ｱ00009_J0035_介護納付 As Decimal
                Dim ｱ00009_J0036_介護納付 As Decimal
                Dim ｱ00009_J0037_介護納付 As Decimal
                Dim ｱ00009_J0038_介護納付 As Decimal
                ' The truncated 90% value is formatted with digit grouping. Visual Basic's
                ' implicit conversion then adds it back as a number before the result is stored as
                ' a Decimal.
                Dim ｱ00009_J0039_介護納付 As Decimal
                ' J0048 and J0049 come from JISY08F22E columns J2508 and J2509, not from tb1.
                Dim ｱ00009_J0048_後期者支 As Decimal
                Dim ｱ00009_J0049_後期者支 As Decimal
                Dim ｱ00009_J0051_退後期者 As Decimal
                Dim ｱ00009_J0052_退後期者 As Decimal
                Dim ｱ00009_J0055_退後期者 As Decimal
                Dim ｱ00009_J0056_退後期者 As Decimal
                Dim ｱ00009_J0057_退後期者 As Decimal
                Dim ｱ00009_J0058_退後期者 As Decimal
                ' J0058 is J0051 minus J0055. J0059 is 90% of J0058, truncated, plus J0057,
                ' computed the same way as J0039.
                Dim ｱ00009_J0059_退後期者 As Decimal
                ' J0061 adds the first figure of each of the five sections (J0018, J0028, J0038,
                ' J0048, J0058). J0062 adds the second figure of each (J0019, J0029, J0039, J0049,
                ' J0059).
                Dim ｱ00009_J0061_合計 As Decimal
                Dim ｱ00009_J0062_合計 As Decimal
                Dim ｱ00009_J0071_老S分 As Decimal
                Dim ｱ00009_J0072_老S分 As Decimal
                Dim ｱ00009_J0075_老S分 As Decimal
                Dim ｱ00009_J0076_老S分 As Decimal
                ' J0078 is J0071 minus J0075. J0079 is simply J0072. J0098/J0099 and J0118/J0119
                ' follow the same pattern from their own inputs.
                Dim ｱ00009_J0078_老S分 As Decimal
                Dim ｱ00009_J0079_老S分 As Decimal
                ' J0088 and J0089 come from JISY08F22E columns J3508 and J3509.
                Dim ｱ00009_J0088_介護納付金 As Decimal
                Dim ｱ00009_J0089_介護納付金 As Decimal
                Dim ｱ00009_J0091_後期者支 As Decimal
                Dim ｱ00009_J0092_後期者支 As Decimal
                Dim ｱ00009_J0095_後期者支 As Decimal
                Dim ｱ00009_J0096_後期者支 As Decimal
                Dim ｱ00009_J0098_後期者支 As Decimal
                Dim ｱ00009_J0099_後期者支 As Decimal
                ' J0108 and J0109 come from JISY08F22E columns J4508 and J4509.
                Dim ｱ00009_J0108_国保運営 As Decimal
                Dim ｱ00009_J0109_国保運営 As Decimal
                Dim ｱ00009_J0111_後期者指 As Decimal
                Dim ｱ00009_J0112_後期者指 As Decimal
                Dim ｱ00009_J0115_後期者指 As Decimal
                Dim ｱ00009_J0116_後期者指 As Decimal
                Dim ｱ00009_J0118_後期者指 As Decimal
                Dim ｱ00009_J0119_後期者指 As Decimal
                ' J0121 sums J0078, J0088, J0098, J0108 and J0118. J0122 sums the matching second
                ' figures.
                Dim ｱ00009_J0121_保険者納 As Decimal
                Dim ｱ00009_J0122_保険者納 As Decimal
                Dim ｱ00009_J0131_退職特掲 As Decimal
                Dim ｱ00009_J0132_退職特掲 As Decimal
                Dim ｱ00009_J0135_退職特掲 As Decimal
                Dim ｱ00009_J0136_退職特掲 As Decimal
                ' J0137 is J0138 times 基礎率, truncated. It is added to J0139 after J0139 has been
                ' set to the truncated 90% of J0138.
                Dim ｱ00009_J0137_退職特掲 As Decimal
                Dim ｱ00009_J0138_退職特掲 As Decimal
                ' For example, J0138 = 1000 and 基礎率 = 0.05 give J0139 = 900 + 50 = 950. This is
                ' the only J00x9 in this section that adds the rate portion instead of another
                ' input column.
                Dim ｱ00009_J0139_退職特掲 As Decimal
                Dim ｱ00009_J0141_退職退後期支 As Decimal
                Dim ｱ00009_J0142_退職退後期支 As Decimal
                Dim ｱ00009_J0145_退職退後期支 As Decimal
                Dim ｱ00009_J0146_退職退後期支 As Decimal
                Dim ｱ00009_J0147_退職退後期支 As Decimal
                Dim ｱ00009_J0148_退職退後期支 As Decimal
                Dim ｱ00009_J0149_退職退後期支 As Decimal
                ' J0151 is J0138 plus J0148, and J0152 is J0139 plus J0149. Both feed the grand
                ' totals.
                Dim ｱ00009_J0151_退職合計 As Decimal
                Dim ｱ00009_J0152_退職合計 As Decimal
                Dim ｱ00009_J0161_退職老S分 As Decimal
                Dim ｱ00009_J0162_退職老S分 As Decimal
                Dim ｱ00009_J0165_退職老S分 As Decimal
                Dim ｱ00009_J0166_退職老S分 As Decimal
                Dim ｱ00009_J0168_退職老S分 As Decimal
                ' J0169 truncates once, using the combined rate 0.9 + 基礎率. Because of this it can
                ' differ by 1 from truncating the two parts separately. For example, 1019 at a
                ' rate of 0.05 gives 968 here, but 917 + 50 = 967 when the parts are truncated one
                ' by one.
                Dim ｱ00009_J0169_退職老S分 As Decimal
                Dim ｱ00009_J0171_退職介護納付 As Decimal
                Dim ｱ00009_J0172_退職介護納付 As Decimal
                Dim ｱ00009_J0175_退職介護納付 As Decimal
                Dim ｱ00009_J0176_退職介護納付 As Decimal
                Dim ｱ00009_J0177_退職介護納付 As Decimal
                Dim ｱ00009_J0178_退職介護納付 As Decimal
                Dim ｱ00009_J0179_退職介護納付 As Decimal
                Dim ｱ00009_J0181_退職後期者支 As Decimal
                Dim ｱ00009_J0182_退職後期者支 As Decimal
                ' J0191 adds J0061, J0121, J0151 and J0181. J0192 adds the matching second
                ' figures. J0191 is also the divisor for the J0193 ratio.
                Dim ｱ00009_J0191_総核数 As Decimal
                Dim ｱ00009_J0192_総被保険 As Decimal

                ' Looked up again on every row, using that row's year and 区分コード 09. The rate is
                ' stored in J0001 and also used to compute J0137, J0139 and J0169.
                Dim 基礎率 As Decimal

                ' Each pass reads one row, makes its lookups, computes every derived value and
                ' runs that row's UPDATE. The computed variables must be set before the UPDATE
                ' text is built, because several SET clauses concatenate them.
                While myReader.Read()

                    '変更対象レコード(年度、保険者コード)
                    tNENDO = myReader("tb1_NENDO")

                    ｱ00009_J0011_当月収納額 = myReader("tb1_J0011")
                    ｱ00009_J0012_戻入額 = myReader("tb1_J0012")
                    ｱ00009_J0015_3月末 = myReader("tb1_J0015")
                    ｱ00009_J0016_戻入額 = myReader("tb1_J0016")
                    ｱ00009_J0017_増減 = myReader("tb1_J0017")
                    ｱ00009_J0028_退特掲 = Refer2("JISY08F22E", "J1508", "NENDO = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD"), "")
                    ｱ00009_J0029_退特掲 = Refer2("JISY08F22E", "J1509", "NENDO = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD"), "")
                    ｱ00009_J0031_介護納付 = myReader("tb1_J0031")
                    ｱ00009_J0032_介護納付 = myReader("tb1_J0032")
                    ｱ00009_J0035_介護納付 = myReader("tb1_J0035")
                    ｱ00009_J0036_介護納付 = myReader("tb1_J0036")
                    ｱ00009_J0037_介護納付 = myReader("tb1_J0037")
                    ｱ00009_J0048_後期者支 = Refer2("JISY08F22E", "J2508", "NENDO = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD"), "")
                    ｱ00009_J0049_後期者支 = Refer2("JISY08F22E", "J2509", "NENDO = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD"), "")
                    ｱ00009_J0051_退後期者 = myReader("tb1_J0051")
                    ｱ00009_J0052_退後期者 = myReader("tb1_J0052")
                    ｱ00009_J0055_退後期者 = myReader("tb1_J0055")
                    ｱ00009_J0056_退後期者 = myReader("tb1_J0056")
                    ｱ00009_J0057_退後期者 = myReader("tb1_J0057")
                    ｱ00009_J0071_老S分 = myReader("tb1_J0071")
                    ｱ00009_J0072_老S分 = myReader("tb1_J0072")
                    ｱ00009_J0075_老S分 = myReader("tb1_J0075")
                    ｱ00009_J0076_老S分 = myReader("tb1_J0076")
                    ｱ00009_J0088_介護納付金 = Refer2("JISY08F22E", "J3508", "NENDO = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD"), "")
                    ｱ00009_J0089_介護納付金 = Refer2("JISY08F22E", "J3509", "NENDO = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD"), "")
                    ｱ00009_J0091_後期者支 = myReader("tb1_J0091")
                    ｱ00009_J0092_後期者支 = myReader("tb1_J0092")
                    ｱ00009_J0095_後期者支 = myReader("tb1_J0095")
                    ｱ00009_J0096_後期者支 = myReader("tb1_J0096")
                    ｱ00009_J0108_国保運営 = Refer2("JISY08F22E", "J4508", "NENDO = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD"), "")
                    ｱ00009_J0109_国保運営 = Refer2("JISY08F22E", "J4509", "NENDO = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD"), "")
                    ｱ00009_J0111_後期者指 = myReader("tb1_J0111")
                    ｱ00009_J0112_後期者指 = myReader("tb1_J0112")
                    ｱ00009_J0115_後期者指 = myReader("tb1_J0115")
                    ｱ00009_J0116_後期者指 = myReader("tb1_J0116")
                    ｱ00009_J0131_退職特掲 = myReader("tb1_J0131")
                    ｱ00009_J0132_退職特掲 = myReader("tb1_J0132")
                    ｱ00009_J0135_退職特掲 = myReader("tb1_J0135")
                    ｱ00009_J0136_退職特掲 = myReader("tb1_J0136")
                    ｱ00009_J0141_退職退後期支 = myReader("tb1_J0141")
                    ｱ00009_J0142_退職退後期支 = myReader("tb1_J0142")
                    ｱ00009_J0145_退職退後期支 = myReader("tb1_J0145")
                    ｱ00009_J0146_退職退後期支 = myReader("tb1_J0146")
                    ｱ00009_J0147_退職退後期支 = myReader("tb1_J0147")
                    ｱ00009_J0161_退職老S分 = myReader("tb1_J0161")
                    ｱ00009_J0162_退職老S分 = myReader("tb1_J0162")
                    ｱ00009_J0165_退職老S分 = myReader("tb1_J0165")
                    ｱ00009_J0166_退職老S分 = myReader("tb1_J0166")
                    ｱ00009_J0171_退職介護納付 = myReader("tb1_J0171")
                    ｱ00009_J0172_退職介護納付 = myReader("tb1_J0172")
                    ｱ00009_J0175_退職介護納付 = myReader("tb1_J0175")
                    ｱ00009_J0176_退職介護納付 = myReader("tb1_J0176")
                    ｱ00009_J0177_退職介護納付 = myReader("tb1_J0177")

                    基礎率 = Refer2("基礎率", "率", "年度 = '" & tNENDO & "'" & " And 区分コード = 09", "")

                    ｱ00009_J0018_国調定 = ｱ00009_J0011_当月収納額 - ｱ00009_J0015_3月末
                    ｱ00009_J0019_国調定 = ｱ00009_J0012_戻入額 + ｱ00009_J0017_増減
                    ｱ00009_J0038_介護納付 = ｱ00009_J0031_介護納付 - ｱ00009_J0035_介護納付
                    ｱ00009_J0039_介護納付 = String.Format("{0:###,###,###,##0}", _common.Round(ｱ00009_J0038_介護納付 * 9 / 10, 0, enmRoundType.ROUND_DOWN)) + ｱ00009_J0037_介護納付
                    ｱ00009_J0058_退後期者 = ｱ00009_J0051_退後期者 - ｱ00009_J0055_退後期者
                    ｱ00009_J0059_退後期者 = String.Format("{0:###,###,###,##0}", _common.Round(ｱ00009_J0058_退後期者 * 9 / 10, 0, enmRoundType.ROUND_DOWN)) + ｱ00009_J0057_退後期者
                    ｱ00009_J0061_合計 = ｱ00009_J0018_国調定 + ｱ00009_J0028_退特掲 + ｱ00009_J0038_介護納付 + ｱ00009_J0048_後期者支 + ｱ00009_J0058_退後期者
                    ｱ00009_J0062_合計 = ｱ00009_J0019_国調定 + ｱ00009_J0029_退特掲 + ｱ00009_J0039_介護納付 + ｱ00009_J0049_後期者支 + ｱ00009_J0059_退後期者
                    ｱ00009_J0078_老S分 = ｱ00009_J0071_老S分 - ｱ00009_J0075_老S分
                    ｱ00009_J0079_老S分 = ｱ00009_J0072_老S分
                    ｱ00009_J0098_後期者支 = ｱ00009_J0091_後期者支 - ｱ00009_J0095_後期者支
                    ｱ00009_J0099_後期者支 = ｱ00009_J0092_後期者支
                    ｱ00009_J0118_後期者指 = ｱ00009_J0111_後期者指 - ｱ00009_J0115_後期者指
                    ｱ00009_J0119_後期者指 = ｱ00009_J0112_後期者指
                    ｱ00009_J0121_保険者納 = ｱ00009_J0078_老S分 + ｱ00009_J0088_介護納付金 + ｱ00009_J0098_後期者支 + ｱ00009_J0108_国保運営 + ｱ00009_J0118_後期者指
                    ｱ00009_J0122_保険者納 = ｱ00009_J0079_老S分 + ｱ00009_J0089_介護納付金 + ｱ00009_J0099_後期者支 + ｱ00009_J0109_国保運営 + ｱ00009_J0119_後期者指
                    ｱ00009_J0138_退職特掲 = ｱ00009_J0131_退職特掲 - ｱ00009_J0135_退職特掲
                    ｱ00009_J0139_退職特掲 = String.Format("{0:###,###,###,##0}", _common.Round(ｱ00009_J0138_退職特掲 * 9 / 10, 0, enmRoundType.ROUND_DOWN))
                    ｱ00009_J0137_退職特掲 = String.Format("{0:###,###,###,##0}", _common.Round(ｱ00009_J0138_退職特掲 * 基礎率, 0, enmRoundType.ROUND_DOWN))
                    ｱ00009_J0139_退職特掲 = ｱ00009_J0139_退職特掲 + ｱ00009_J0137_退職特掲
                    ｱ00009_J0148_退職退後期支 = ｱ00009_J0141_退職退後期支 - ｱ00009_J0145_退職退後期支
                    ｱ00009_J0149_退職退後期支 = ｱ00009_J0142_退職退後期支 + ｱ00009_J0147_退職退後期支
                    ｱ00009_J0151_退職合計 = ｱ00009_J0138_退職特掲 + ｱ00009_J0148_退職退後期支
                    ｱ00009_J0152_退職合計 = ｱ00009_J0139_退職特掲 + ｱ00009_J0149_退職退後期支
                    ｱ00009_J0168_退職老S分 = ｱ00009_J0161_退職老S分 - ｱ00009_J0165_退職老S分
                    ｱ00009_J0169_退職老S分 = String.Format("{0:###,###,###,##0}", _common.Round(CDec(ｱ00009_J0168_退職老S分 * (0.9 + 基礎率)), 0, enmRoundType.ROUND_DOWN))
                    ｱ00009_J0178_退職介護納付 = ｱ00009_J0171_退職介護納付 - ｱ00009_J0175_退職介護納付
                    ｱ00009_J0179_退職介護納付 = ｱ00009_J0172_退職介護納付 + ｱ00009_J0177_退職介護納付
                    ｱ00009_J0181_退職後期者支 = ｱ00009_J0168_退職老S分 + ｱ00009_J0178_退職介護納付
                    ｱ00009_J0182_退職後期者支 = ｱ00009_J0169_退職老S分 + ｱ00009_J0179_退職介護納付
                    ｱ00009_J0191_総核数 = ｱ00009_J0061_合計 + ｱ00009_J0121_保険者納 + ｱ00009_J0151_退職合計 + ｱ00009_J0181_退職後期者支
                    ｱ00009_J0192_総被保険 = ｱ00009_J0062_合計 + ｱ00009_J0122_保険者納 + ｱ00009_J0152_退職合計 + ｱ00009_J0182_退職後期者支

                    '更新文
                    strSQL = "UPDATE JISY0923 SET "
                    ' Values are concatenated into the SQL as unquoted numeric text, so each one
                    ' must convert to a plain number.
                    strSQL += " J0001 =  " & 基礎率
                    ' This four-term difference (first minus second minus fifth minus sixth input)
                    ' is built inline and never kept in a variable. For example, 500 − 20 − 100 −
                    ' 10 = 370. The same pattern produces J0033, J0053, J0073, J0093, J0113,
                    ' J0133, J0143, J0163 and J0173.
                    strSQL += ",J0013 =  " & ｱ00009_J0011_当月収納額 - ｱ00009_J0012_戻入額 - ｱ00009_J0015_3月末 - ｱ00009_J0016_戻入額
                    strSQL += ",J0018 =  " & ｱ00009_J0011_当月収納額 - ｱ00009_J0015_3月末
                    strSQL += ",J0019 =  " & ｱ00009_J0012_戻入額 + ｱ00009_J0017_増減
                    ' J0021 through J0027 (there is no J0024) are copied directly from JISY08F22E
                    ' columns J1501 to J1506. Each copy runs its own lookup with the same row key.
                    strSQL += ",J0021 =  " & Refer2("JISY08F22E", "J1501", "NENDO = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD"), "")
                    strSQL += ",J0022 =  " & Refer2("JISY08F22E", "J1502", "NENDO = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD"), "")
                    strSQL += ",J0023 =  " & Refer2("JISY08F22E", "J1503", "NENDO = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD"), "")
                    strSQL += ",J0025 =  " & Refer2("JISY08F22E", "J1504", "NENDO = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD"), "")
                    strSQL += ",J0026 =  " & Refer2("JISY08F22E", "J1505", "NENDO = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD"), "")
                    strSQL += ",J0027 =  " & Refer2("JISY08F22E", "J1506", "NENDO = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD"), "")
                    strSQL += ",J0028 =  " & ｱ00009_J0028_退特掲
                    strSQL += ",J0029 =  " & ｱ00009_J0029_退特掲
                    ' The four-term difference for the care section, built from the J0031, J0032,
                    ' J0035 and J0036 inputs.
                    strSQL += ",J0033 =  " & ｱ00009_J0031_介護納付 - ｱ00009_J0032_介護納付 - ｱ00009_J0035_介護納付 - ｱ00009_J0036_介護納付
                    strSQL += ",J0038 =  " & ｱ00009_J0031_介護納付 - ｱ00009_J0035_介護納付
                    ' Uses the value computed before the UPDATE, which already includes the 90%
                    ' truncation and J0037.
                    strSQL += ",J0039 =  " & ｱ00009_J0039_介護納付
                    ' J0041 through J0047 come from J2501 to J2506, following the same row-key
                    ' pattern as the J150x copies.
                    strSQL += ",J0041 =  " & Refer2("JISY08F22E", "J2501", "NENDO = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD"), "")
                    strSQL += ",J0042 =  " & Refer2("JISY08F22E", "J2502", "NENDO = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD"), "")
                    strSQL += ",J0043 =  " & Refer2("JISY08F22E", "J2503", "NENDO = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD"), "")
                    strSQL += ",J0045 =  " & Refer2("JISY08F22E", "J2504", "NENDO = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD"), "")
                    strSQL += ",J0046 =  " & Refer2("JISY08F22E", "J2505", "NENDO = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD"), "")
                    strSQL += ",J0047 =  " & Refer2("JISY08F22E", "J2506", "NENDO = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD"), "")
                    strSQL += ",J0048 =  " & ｱ00009_J0048_後期者支
                    strSQL += ",J0049 =  " & ｱ00009_J0049_後期者支
                    strSQL += ",J0053 =  " & ｱ00009_J0051_退後期者 - ｱ00009_J0052_退後期者 - ｱ00009_J0055_退後期者 - ｱ00009_J0056_退後期者
                    strSQL += ",J0058 =  " & ｱ00009_J0051_退後期者 - ｱ00009_J0055_退後期者
                    strSQL += ",J0059 =  " & ｱ00009_J0059_退後期者
                    ' The J0061 and J0062 totals are rebuilt inline from the same variables. They
                    ' therefore equal the variables used later in J0191/J0192 only as long as both
                    ' expressions are kept the same.
                    strSQL += ",J0061 =  " & ｱ00009_J0018_国調定 + ｱ00009_J0028_退特掲 + ｱ00009_J0038_介護納付 + ｱ00009_J0048_後期者支 + ｱ00009_J0058_退後期者
                    strSQL += ",J0062 =  " & ｱ00009_J0019_国調定 + ｱ00009_J0029_退特掲 + ｱ00009_J0039_介護納付 + ｱ00009_J0049_後期者支 + ｱ00009_J0059_退後期者
                    ' The four-term difference for the J007x section.
                    strSQL += ",J0073 =  " & ｱ00009_J0071_老S分 - ｱ00009_J0072_老S分 - ｱ00009_J0075_老S分 - ｱ00009_J0076_老S分
                    strSQL += ",J0078 =  " & ｱ00009_J0071_老S分 - ｱ00009_J0075_老S分
                    strSQL += ",J0079 =  " & ｱ00009_J0072_老S分
                    ' J0081 through J0086 come from J3501 to J3505. J0084 is not written.
                    strSQL += ",J0081 =  " & Refer2("JISY08F22E", "J3501", "NENDO = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD"), "")
                    strSQL += ",J0082 =  " & Refer2("JISY08F22E", "J3502", "NENDO = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD"), "")
                    strSQL += ",J0083 =  " & Refer2("JISY08F22E", "J3503", "NENDO = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD"), "")
                    strSQL += ",J0085 =  " & Refer2("JISY08F22E", "J3504", "NENDO = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD"), "")
                    strSQL += ",J0086 =  " & Refer2("JISY08F22E", "J3505", "NENDO = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD"), "")
                    strSQL += ",J0088 =  " & ｱ00009_J0088_介護納付金
                    strSQL += ",J0089 =  " & ｱ00009_J0089_介護納付金
                    ' The four-term difference for the J009x section. J0099 just copies J0092.
                    strSQL += ",J0093 =  " & ｱ00009_J0091_後期者支 - ｱ00009_J0092_後期者支 - ｱ00009_J0095_後期者支 - ｱ00009_J0096_後期者支
                    strSQL += ",J0098 =  " & ｱ00009_J0091_後期者支 - ｱ00009_J0095_後期者支
                    strSQL += ",J0099 =  " & ｱ00009_J0092_後期者支
                    ' J0101 through J0106 come from J4501 to J4505. J0104 is not written.
                    strSQL += ",J0101 =  " & Refer2("JISY08F22E", "J4501", "NENDO = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD"), "")
                    strSQL += ",J0102 =  " & Refer2("JISY08F22E", "J4502", "NENDO = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD"), "")
                    strSQL += ",J0103 =  " & Refer2("JISY08F22E", "J4503", "NENDO = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD"), "")
                    strSQL += ",J0105 =  " & Refer2("JISY08F22E", "J4504", "NENDO = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD"), "")
                    strSQL += ",J0106 =  " & Refer2("JISY08F22E", "J4505", "NENDO = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD"), "")
                    strSQL += ",J0108 =  " & ｱ00009_J0108_国保運営
                    strSQL += ",J0109 =  " & ｱ00009_J0109_国保運営
                    ' The four-term difference for the J011x section. J0119 just copies J0112.
                    strSQL += ",J0113 =  " & ｱ00009_J0111_後期者指 - ｱ00009_J0112_後期者指 - ｱ00009_J0115_後期者指 - ｱ00009_J0116_後期者指
                    strSQL += ",J0118 =  " & ｱ00009_J0111_後期者指 - ｱ00009_J0115_後期者指
                    strSQL += ",J0119 =  " & ｱ00009_J0112_後期者指
                    ' These two section totals depend on the J0088/J0089 and J0108/J0109 lookups
                    ' made earlier in the loop.
                    strSQL += ",J0121 =  " & ｱ00009_J0078_老S分 + ｱ00009_J0088_介護納付金 + ｱ00009_J0098_後期者支 + ｱ00009_J0108_国保運営 + ｱ00009_J0118_後期者指
                    strSQL += ",J0122 =  " & ｱ00009_J0079_老S分 + ｱ00009_J0089_介護納付金 + ｱ00009_J0099_後期者支 + ｱ00009_J0109_国保運営 + ｱ00009_J0119_後期者指
                    ' The four-term difference for the J013x section.
                    strSQL += ",J0133 =  " & ｱ00009_J0131_退職特掲 - ｱ00009_J0132_退職特掲 - ｱ00009_J0135_退職特掲 - ｱ00009_J0136_退職特掲
                    strSQL += ",J0138 =  " & ｱ00009_J0131_退職特掲 - ｱ00009_J0135_退職特掲
                    ' Includes the 基礎率 portion added to the truncated 90% figure, as described at
                    ' its declaration.
                    strSQL += ",J0139 =  " & ｱ00009_J0139_退職特掲
                    ' The four-term difference for the J014x section.
                    strSQL += ",J0143 =  " & ｱ00009_J0141_退職退後期支 - ｱ00009_J0142_退職退後期支 - ｱ00009_J0145_退職退後期支 - ｱ00009_J0146_退職退後期支
                    strSQL += ",J0148 =  " & ｱ00009_J0141_退職退後期支 - ｱ00009_J0145_退職退後期支
                    ' Unlike J0119, J0149 adds the seventh input (J0147) to J0142 instead of
                    ' copying J0142 alone.
                    strSQL += ",J0149 =  " & ｱ00009_J0142_退職退後期支 + ｱ00009_J0147_退職退後期支
                    strSQL += ",J0151 =  " & ｱ00009_J0138_退職特掲 + ｱ00009_J0148_退職退後期支
                    strSQL += ",J0152 =  " & ｱ00009_J0139_退職特掲 + ｱ00009_J0149_退職退後期支
                    ' The four-term difference for the J016x section.
                    strSQL += ",J0163 =  " & ｱ00009_J0161_退職老S分 - ｱ00009_J0162_退職老S分 - ｱ00009_J0165_退職老S分 - ｱ00009_J0166_退職老S分
                    strSQL += ",J0168 =  " & ｱ00009_J0161_退職老S分 - ｱ00009_J0165_退職老S分
                    ' The single truncation of J0168 × (0.9 + 基礎率).
                    strSQL += ",J0169 =  " & ｱ00009_J0169_退職老S分
                    ' The four-term difference for the J017x section. J0179 adds J0177 to J0172,
                    ' in the same way as J0149.
                    strSQL += ",J0173 =  " & ｱ00009_J0171_退職介護納付 - ｱ00009_J0172_退職介護納付 - ｱ00009_J0175_退職介護納付 - ｱ00009_J0176_退職介護納付
                    strSQL += ",J0178 =  " & ｱ00009_J0171_退職介護納付 - ｱ00009_J0175_退職介護納付
                    strSQL += ",J0179 =  " & ｱ00009_J0172_退職介護納付 + ｱ00009_J0177_退職介護納付
                    ' J0181 and J0182 combine the J016x and J017x sections.
                    strSQL += ",J0181 =  " & ｱ00009_J0168_退職老S分 + ｱ00009_J0178_退職介護納付
                    strSQL += ",J0182 =  " & ｱ00009_J0169_退職老S分 + ｱ00009_J0179_退職介護納付
                    ' J0191 and J0192 are built from the same four section totals as the
                    ' variables, so J0193 below uses matching figures.
                    strSQL += ",J0191 =  " & ｱ00009_J0061_合計 + ｱ00009_J0121_保険者納 + ｱ00009_J0151_退職合計 + ｱ00009_J0181_退職後期者支
                    strSQL += ",J0192 =  " & ｱ00009_J0062_合計 + ｱ00009_J0122_保険者納 + ｱ00009_J0152_退職合計 + ｱ00009_J0182_退職後期者支
                    ' When J0191 is 0, the division is skipped and J0193 is 0. Otherwise J0193 is
                    ' J0192 / J0191, rounded to 8 decimals. For example, 950 / 1000 is written as
                    ' 0.95000000.
                    strSQL += ",J0193 =  " & If(ｱ00009_J0191_総核数 = 0, 0, String.Format("{0:###########0.00000000}", _common.Round(ｱ00009_J0192_総被保険 / ｱ00009_J0191_総核数, 8, enmRoundType.ROUND_OFF)))
                    ' Updates only the row that was just read, identified by its PKSEQ.
                    strSQL += " where PKSEQ = " & myReader("tb1_PKSEQ") & ";"


                    ' Runs while myReader is still open over the same table, so each row is
                    ' written before the next one is read.
                    _database.ExecuteSql(strSQL)

                End While

            End If

            ' Reached only when the query and every per-row UPDATE have succeeded.
            flag = True
        Catch ex As Exception
            ' Prefixes the method name to the message and keeps the original exception as the
            ' inner exception.
            Throw New Exception("J07024更 " + ex.Message, ex)
        Finally
            ' Runs on success and on failure alike, so the reader is released in both cases.
            If myReader IsNot Nothing Then
                myReader.Dispose()
            End If
        End Try

        ' Returns True; a failure never gets here, because the Catch block rethrows.
        Return flag

    End Function


End Class
