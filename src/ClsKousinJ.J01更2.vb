' Recalculates the derived amount columns of JISY01 rows for the class's FiscalYear and
' PrefectureNumber, row by row. The single function selects matching rows. For each row it
' combines stored values with figures pulled through Refer2 from related tables and from the
' banded tables 別表06 and 別表07, then writes everything back with one UPDATE keyed by PKSEQ. The
' select reader stays open while each row's UPDATE runs through _database.ExecuteSql, and it is
' disposed in Finally. A failure anywhere is rethrown with the method name prefixed.
Imports System.Data.Odbc

Partial Public Class ClsKousinJ

    ''' <summary>
    ''' gikbn1 picks the row filter: 0 keeps only rows whose HCD equals InsurerNumber, and 1 keeps
    ''' rows whose 保険者マスタ entry has SEL = 1. Any other value satisfies neither branch, so no rows
    ''' are updated. The result is True whenever the loop finishes, including with zero rows,
    ''' because failures are rethrown rather than returned as False.
    ''' </summary>
    Public Function J01更2(ByVal gikbn1 As Integer) As Boolean

        Dim dr As OdbcDataReader = Nothing
        ' rtn only becomes True after the loop, and the Catch always throws, so a caller never
        ' receives False from this function.
        Dim rtn As Boolean = False
        Dim sql As String = "select "
        sql += " tb1.PKSEQ as tb1_PKSEQ"
        sql += ",tb1.NENDO as tb1_NENDO"
        sql += ",tb1.TUKI as tb1_TUKI"
        sql += ",tb1.TCD as tb1_TCD"
        sql += ",tb1.HCD as tb1_HCD"
        sql += ",tb1.DIV as tb1_DIV"
        sql += ",tb1.CHKKEY as tb1_CHKKEY"
        sql += ",tb1.J0021 as tb1_J0021"
        sql += ",tb1.J0031 as tb1_J0031"
        sql += ",tb1.J0022 as tb1_J0022"
        sql += ",tb1.J0032_A as tb1_J0032_A"
        sql += ",tb1.J0023_A as tb1_J0023_A"
        sql += ",tb1.J0024 as tb1_J0024"
        sql += ",tb1.J0033_A as tb1_J0033_A"
        sql += ",tb1.J0034 as tb1_J0034"
        sql += ",tb1.J0035_A as tb1_J0035_A"
        sql += ",tb1.J0036_A as tb1_J0036_A"
        sql += ",tb1.J0101 as tb1_J0101"
        sql += ",tb1.J0111 as tb1_J0111"
        sql += ",tb1.J0131 as tb1_J0131"
        sql += ",tb1.J0134 as tb1_J0134"
        sql += ",tb1.J0132 as tb1_J0132"
        sql += ",tb1.J0133 as tb1_J0133"
        sql += ",tb1.J0136 as tb1_J0136"
        sql += ",tb1.J0137 as tb1_J0137"
        sql += ",tb1.J0138 as tb1_J0138"
        sql += ",tb1.J0139 as tb1_J0139"
        sql += ",tb1.J0041_A as tb1_J0041_A"
        sql += ",tb1.J0042_A as tb1_J0042_A"
        sql += ",tb1.J0043 as tb1_J0043"
        sql += ",tb1.J0051 as tb1_J0051"
        sql += ",tb1.J0052 as tb1_J0052"
        sql += ",tb1.J0053 as tb1_J0053"
        sql += ",tb1.J0054 as tb1_J0054"
        sql += ",tb1.J0061 as tb1_J0061"
        sql += ",tb1.J0062 as tb1_J0062"
        sql += ",tb1.J0063 as tb1_J0063"
        sql += ",tb1.J0064 as tb1_J0064"
        sql += ",tb1.J0065 as tb1_J0065"
        sql += ",tb1.J0071 as tb1_J0071"
        sql += ",tb1.J0072 as tb1_J0072"
        sql += ",tb1.J0073 as tb1_J0073"
        sql += ",tb1.J0074 as tb1_J0074"
        sql += ",tb1.J0081 as tb1_J0081"
        sql += ",tb1.J0082 as tb1_J0082"
        sql += ",tb1.J0083 as tb1_J0083"
        sql += ",tb1.J0084 as tb1_J0084"
        sql += ",tb1.J0091 as tb1_J0091"
        sql += ",tb1.J0092 as tb1_J0092"
        sql += ",tb1.J0093 as tb1_J0093"
        sql += ",tb1.J0094 as tb1_J0094"
        sql += ",tb1.J0121 as tb1_J0121"
        sql += ",tb1.J0122 as tb1_J0122"
        sql += ",tb1.J0123 as tb1_J0123"
        sql += ",tb1.J0124 as tb1_J0124"
        sql += ",tb1.J0141 as tb1_J0141"
        sql += ",tb1.J0142 as tb1_J0142"
        sql += ",tb1.J0143 as tb1_J0143"
        sql += ",tb1.J0144 as tb1_J0144"
        sql += ",tb1.J0160 as tb1_J0160"
        sql += ",tb1.J0901 as tb1_J0901"
        sql += " from JISY01 as tb1"
        ' The filter values are concatenated into the SQL text: NENDO as a quoted string, TCD and
        ' HCD as bare numbers.
        sql += "  where tb1.NENDO =  '" & FiscalYear & "' "
        sql += " and  tb1.TCD =  " & PrefectureNumber.ToString & " "
        sql += " and  ((tb1.HCD =  " & InsurerNumber.ToString & " "
        ' gikbn1 is inlined as a literal so the database decides which OR branch is live; with
        ' gikbn1 = 1 this half becomes "1 = 0" and drops out.
        sql += " and   " & gikbn1.ToString & " = 0) "
        ' The scalar subquery needs at most one 保険者マスタ row per TCD/HCD; when there is no row, the
        ' comparison yields NULL and the row is excluded.
        sql += "or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD "
        sql += " and  HCD = tb1.HCD)  = 1 "
        sql += " and   " & gikbn1.ToString & "= 1))"
        ' The HCD range 300–887 applies in both filter modes.
        sql += " and  tb1.HCD between 300 and 887 "

        Try
            ' The reader is held open across every per-row UPDATE issued below.
            dr = _database.ExecuteSql2(sql)

            If dr.HasRows Then

                While dr.Read

                    ' 年度, 事業所 and 保険者 are used only to build the 組合調整率 lookup condition.
                    Dim 年度 As Date = dr("tb1_NENDO")
                    Dim 事業所 As Decimal = dr("tb1_TCD")
                    Dim 保険者 As Decimal = dr("tb1_HCD")

                    ' dr2 is 1 when 運用環境.SYSTEM and 運用環境.ZKM are both 1, or when SYSTEM is 2 and
                    ' this row's 保険者マスタ.ZKM is 1. VB's And/Or do not short-circuit, so all four
                    ' Refer2 calls run for every row. When dr2 is 1, the category codes below are
                    ' forced to 0 and the category amounts keep their stored values.
                    Dim dr2 As Decimal = If((Refer2("運用環境", "SYSTEM", "", "") = 1 And Refer2("運用環境", "ZKM", "", "") = 1) _
                                            Or (Refer2("運用環境", "SYSTEM", "", "") = 2 And Refer2("保険者マスタ", "ZKM", "TCD = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "") = 1), 1, 0)

                    Dim w_J0021 As Decimal = dr("tb1_J0021")
                    Dim w_J0032_A As Decimal = dr("tb1_J0032_A")
                    Dim w_J0101 As Decimal = dr("tb1_J0101")
                    Dim w_J0134 As Decimal = dr("tb1_J0134")

                    Dim w_J0051 As Decimal = Refer2("JISY041", "J0051", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim w_J0141 As Decimal = Refer2("JISY041", "J0141", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")

                    Dim w_J0052 As Decimal = dr("tb1_J0052")

                    ' Each JISY12 figure is paired with a stored JISY01 column for the difference
                    ' splits at the end: J0082 with J0082, J0112 with J0092, J0142 with J0122, and
                    ' J0182 with J0142.
                    Dim w_J0082 As Decimal = Refer2("JISY12", "J0082", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim w_J0082_ As Decimal = dr("tb1_J0082")
                    Dim w_J0112 As Decimal = Refer2("JISY12", "J0112", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim w_J0092 As Decimal = dr("tb1_J0092")
                    Dim w_J0142 As Decimal = Refer2("JISY12", "J0142", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim w_J0122 As Decimal = dr("tb1_J0122")
                    Dim w_J0182 As Decimal = Refer2("JISY12", "J0182", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim w_J0142_ As Decimal = dr("tb1_J0142")
                    Dim wj0160 As Decimal
                    ' When J0901 is 1 the stored rate J0160 is kept; otherwise the 支給調整率 for HJKBN
                    ' 2 is read from 組合調整率. Either way, the value is written back to J0160.
                    If dr("tb1_J0901") = 1 Then
                        wj0160 = dr("tb1_J0160")
                    Else
                        wj0160 = Refer2("組合調整率", "支給調整率", "NENDO = '" & 年度 & "' And " & "HJKBN = 2" & " And " & "TCD = " & 事業所 & " And " & "HCD = " & 保険者, "")
                    End If

                    ' Annual counts become truncated monthly figures, for example 1,000 / 12 =
                    ' 83.33 → 83. work_J0021 keys the 別表06 bands and is stored as J0031;
                    ' work_J0101 keys 別表07 and is stored as J0111.
                    Dim work_J0021 As Decimal = _common.Round((w_J0021 / 12), 0, enmRoundType.ROUND_DOWN)
                    Dim work_J0101 As Decimal = _common.Round((w_J0101 / 12), 0, enmRoundType.ROUND_DOWN)

                    ' Val turns the stored text code into a number, and a code that does not start
                    ' with digits gives 0. A NULL value or dr2 = 1 also gives 0.
                    Dim w_J0023_A As Decimal = If(IsDBNull(dr("tb1_J0023_A")) Or dr2 = 1, 0, Val(dr("tb1_J0023_A")))
                    ' Like J0136 below, this code is read without a NULL check and is zeroed only
                    ' by dr2.
                    Dim w_J0034 As Decimal = If(dr2 = 1, 0, dr("tb1_J0034"))
                    Dim w_J0132 As Decimal = If(IsDBNull(dr("tb1_J0132")) Or dr2 = 1, 0, Val(dr("tb1_J0132")))
                    Dim w_J0136 As Decimal = If(dr2 = 1, 0, dr("tb1_J0136"))

                    ' These three lookups read the same 別表06 band (DIV 2, 区分 0, SH ≤ work_J0021 ≤
                    ' EH): the step amount 加算金額, the step width 増加被保険者, and the band start SH.
                    Dim w_J0023_A_別表 As Decimal = Refer2("別表06", "加算金額", "NENDO ='" & dr("tb1_NENDO") & "'" & " And " & "DIV = 2" & " And " & "区分 = 0" & " And " & "SH" & " <= " & work_J0021 & " And " & "EH" & " >= " & work_J0021, "")
                    Dim w_J0023_A_シーリング As Decimal = Refer2("別表06", "増加被保険者", "NENDO ='" & dr("tb1_NENDO") & "'" & " And " & "DIV = 2" & " And " & "区分 = 0" & " And " & "SH" & " <= " & work_J0021 & " And " & "EH" & " >= " & work_J0021, "")
                    Dim w_J0023_A_区分 As Decimal = Refer2("別表06", "SH", "NENDO ='" & dr("tb1_NENDO") & "'" & " And " & "DIV = 2" & " And " & "区分 = 0" & " And " & "SH" & " <= " & work_J0021 & " And " & "EH" & " >= " & work_J0021, "")
                    ' The extra amount is floor((work_J0021 − SH) / 増加被保険者) × 加算金額. For example,
                    ' work 130, SH 100, width 10 and step 500 give 3 × 500 = 1,500. A width of 0,
                    ' including a missing band, yields 0 instead of dividing by zero.
                    Dim w_J0023_A_減額 As Decimal = If(w_J0023_A_シーリング <> 0, _common.Round(((work_J0021 - w_J0023_A_区分) / w_J0023_A_シーリング), 0, enmRoundType.ROUND_DOWN) * w_J0023_A_別表, 0)

                    ' J0022 is recomputed as the band's 金額 plus the step amount only when the
                    ' stored value is 0 or the stored J0031 differs from the new monthly figure.
                    ' Otherwise the stored amount is kept. Because J0031 is rewritten with
                    ' work_J0021, rerunning with unchanged counts preserves manually kept amounts.
                    Dim w_J0022 As Decimal = If((dr("tb1_J0022") = 0 Or dr("tb1_J0031") <> work_J0021), Refer2("別表06", "金額", "NENDO ='" & dr("tb1_NENDO") & "'" & " And " & "DIV = 2" & " And " & "区分 = 0" & " And " & "SH" & " <= " & work_J0021 & " And " & "EH" & " >= " & work_J0021, "") + w_J0023_A_減額, dr("tb1_J0022"))

                    ' Codes 1–7 select 区分 equal to the code. Any other code maps to 99, and the
                    ' three band lookups are skipped and read as 0.
                    Dim w_J0024_ As Decimal = If((w_J0023_A >= 1 And w_J0023_A <= 7), w_J0023_A, 99)
                    Dim w_J0024_別表 As Decimal = If((w_J0023_A >= 1 And w_J0023_A <= 7), Refer2("別表06", "加算金額", "NENDO ='" & dr("tb1_NENDO") & "'" & " And " & "DIV = 2" & " And " & "区分 = " & w_J0024_ & " And " & "SH" & " <= " & work_J0021 & " And " & "EH" & " >= " & work_J0021, ""), 0)
                    Dim w_J0024_シーリング As Decimal = If((w_J0023_A >= 1 And w_J0023_A <= 7), Refer2("別表06", "増加被保険者", "NENDO ='" & dr("tb1_NENDO") & "'" & " And " & "DIV = 2" & " And " & "区分 = " & w_J0024_ & " And " & "SH" & " <= " & work_J0021 & " And " & "EH" & " >= " & work_J0021, ""), 0)
                    Dim w_J0024_区分 As Decimal = If((w_J0023_A >= 1 And w_J0023_A <= 7), Refer2("別表06", "SH", "NENDO ='" & dr("tb1_NENDO") & "'" & " And " & "DIV = 2" & " And " & "区分 = " & w_J0024_ & " And " & "SH" & " <= " & work_J0021 & " And " & "EH" & " >= " & work_J0021, ""), 0)
                    Dim w_J0024_減額 As Decimal = If(w_J0024_シーリング <> 0, _common.Round(((work_J0021 - w_J0024_区分) / w_J0024_シーリング), 0, enmRoundType.ROUND_DOWN) * w_J0024_別表, 0)

                    ' There are three outcomes: dr2 = 1 keeps the stored J0024; a code outside 1–7
                    ' gives 0; otherwise the J0022 recompute rule applies with 区分 set to the code.
                    Dim w_J0024 As Decimal = If(dr2 = 1, dr("tb1_J0024"), If((w_J0023_A >= 1 And w_J0023_A <= 7), If((dr("tb1_J0024") = 0 Or dr("tb1_J0031") <> work_J0021), Refer2("別表06", "金額", "NENDO ='" & dr("tb1_NENDO") & "'" & " And " & "DIV = 2" & " And " & "区分 = " & w_J0024_ & " And " & "SH" & " <= " & work_J0021 & " And " & "EH" & " >= " & work_J0021, "") + w_J0024_減額, dr("tb1_J0024")), 0))

                    ' J0034 codes 1–4 use 区分 11–14 (code 3 → 13); other codes map to 99 and skip
                    ' the lookups.
                    Dim w_J0034_ As Decimal = If((w_J0034 >= 1 And w_J0034 <= 4), w_J0034 + 10, 99)
                    Dim w_J0034_別表 As Decimal = If((w_J0034 >= 1 And w_J0034 <= 4), Refer2("別表06", "加算金額", "NENDO ='" & dr("tb1_NENDO") & "'" & " And " & "DIV = 2" & " And " & "区分 = " & w_J0034_ & " And " & "SH" & " <= " & work_J0021 & " And " & "EH" & " >= " & work_J0021, ""), 0)
                    Dim w_J0034_シーリング As Decimal = If((w_J0034 >= 1 And w_J0034 <= 4), Refer2("別表06", "増加被保険者", "NENDO ='" & dr("tb1_NENDO") & "'" & " And " & "DIV = 2" & " And " & "区分 = " & w_J0034_ & " And " & "SH" & " <= " & work_J0021 & " And " & "EH" & " >= " & work_J0021, ""), 0)
                    Dim w_J0034_区分 As Decimal = If((w_J0034 >= 1 And w_J0034 <= 4), Refer2("別表06", "SH", "NENDO ='" & dr("tb1_NENDO") & "'" & " And " & "DIV = 2" & " And " & "区分 = " & w_J0034_ & " And " & "SH" & " <= " & work_J0021 & " And " & "EH" & " >= " & work_J0021, ""), 0)
                    Dim w_J0034_減額 As Decimal = If(w_J0034_シーリング <> 0, _common.Round(((work_J0021 - w_J0034_区分) / w_J0034_シーリング), 0, enmRoundType.ROUND_DOWN) * w_J0034_別表, 0)

                    ' This follows the same three-way choice as J0024, driven by the J0034 code
                    ' and its 区分 11–14 band.
                    Dim w_J0035_A As Decimal = If(dr2 = 1, dr("tb1_J0035_A"), If((w_J0034 >= 1 And w_J0034 <= 4), If((dr("tb1_J0035_A") = 0 Or dr("tb1_J0031") <> work_J0021), Refer2("別表06", "金額", "NENDO ='" & dr("tb1_NENDO") & "'" & " And " & "DIV = 2" & " And " & "区分 = " & w_J0034_ & " And " & "SH" & " <= " & work_J0021 & " And " & "EH" & " >= " & work_J0021, "") + w_J0034_減額, dr("tb1_J0035_A")), 0))

                    ' The 別表07 block mirrors the 別表06 logic but is keyed by work_J0101 and
                    ' compares against the stored J0111 instead of J0031.
                    Dim w_J0131_ As Decimal = Refer2("別表07", "加算金額", "NENDO ='" & dr("tb1_NENDO") & "'" & " And " & "DIV = 2" & " And " & "区分 = 0" & " And " & "SH" & " <= " & work_J0101 & " And " & "EH" & " >= " & work_J0101, "")
                    Dim w_J0131_シーリング As Decimal = Refer2("別表07", "増加被保険者", "NENDO ='" & dr("tb1_NENDO") & "'" & " And " & "DIV = 2" & " And " & "区分 = 0" & " And " & "SH" & " <= " & work_J0101 & " And " & "EH" & " >= " & work_J0101, "")
                    Dim w_J0131_区分 As Decimal = Refer2("別表07", "SH", "NENDO ='" & dr("tb1_NENDO") & "'" & " And " & "DIV = 2" & " And " & "区分 = 0" & " And " & "SH" & " <= " & work_J0101 & " And " & "EH" & " >= " & work_J0101, "")
                    Dim w_J0131_減額 As Decimal = If(w_J0131_シーリング <> 0, _common.Round(((work_J0101 - w_J0131_区分) / w_J0131_シーリング), 0, enmRoundType.ROUND_DOWN) * w_J0131_, 0)

                    Dim w_J0131 As Decimal = If((dr("tb1_J0131") = 0 Or dr("tb1_J0111") <> work_J0101), Refer2("別表07", "金額", "NENDO ='" & dr("tb1_NENDO") & "'" & " And " & "DIV = 2" & " And " & "区分 = 0" & " And " & "SH" & " <= " & work_J0101 & " And " & "EH" & " >= " & work_J0101, "") + w_J0131_減額, dr("tb1_J0131"))

                    ' J0132 codes 1–7 select 区分 directly, the same way J0023_A does for 別表06.
                    Dim w_J0134_ As Decimal = If((w_J0132 >= 1 And w_J0132 <= 7), w_J0132, 99)
                    Dim w_J0134_別表 As Decimal = If((w_J0132 >= 1 And w_J0132 <= 7), Refer2("別表07", "加算金額", "NENDO ='" & dr("tb1_NENDO") & "'" & " And " & "DIV = 2" & " And " & "区分 = " & w_J0134_ & " And " & "SH" & " <= " & work_J0101 & " And " & "EH" & " >= " & work_J0101, ""), 0)
                    Dim w_J0134_シーリング As Decimal = If((w_J0132 >= 1 And w_J0132 <= 7), Refer2("別表07", "増加被保険者", "NENDO ='" & dr("tb1_NENDO") & "'" & " And " & "DIV = 2" & " And " & "区分 = " & w_J0134_ & " And " & "SH" & " <= " & work_J0101 & " And " & "EH" & " >= " & work_J0101, ""), 0)
                    Dim w_J0134_区分 As Decimal = If((w_J0132 >= 1 And w_J0132 <= 7), Refer2("別表07", "SH", "NENDO ='" & dr("tb1_NENDO") & "'" & " And " & "DIV = 2" & " And " & "区分 = " & w_J0134_ & " And " & "SH" & " <= " & work_J0101 & " And " & "EH" & " >= " & work_J0101, ""), 0)
                    Dim w_J0134_減額 As Decimal = If(w_J0134_シーリング <> 0, _common.Round(((work_J0101 - w_J0134_区分) / w_J0134_シーリング), 0, enmRoundType.ROUND_DOWN) * w_J0134_別表, 0)

                    ' dr2 = 1 keeps the stored J0133; otherwise the amount is zero or recomputed,
                    ' exactly as for J0024.
                    Dim w_J0133 As Decimal = If(dr2 = 1, dr("tb1_J0133"), If((w_J0132 >= 1 And w_J0132 <= 7), If((dr("tb1_J0133") = 0 Or dr("tb1_J0111") <> work_J0101), Refer2("別表07", "金額", "NENDO ='" & dr("tb1_NENDO") & "'" & " And " & "DIV = 2" & " And " & "区分 = " & w_J0134_ & " And " & "SH" & " <= " & work_J0101 & " And " & "EH" & " >= " & work_J0101, "") + w_J0134_減額, dr("tb1_J0133")), 0))

                    ' J0136 codes 1–4 map to 区分 11–14 in 別表07.
                    Dim w_J0136_ As Decimal = If((w_J0136 >= 1 And w_J0136 <= 4), w_J0136 + 10, 99)
                    Dim w_J0136_別表 As Decimal = If((w_J0136 >= 1 And w_J0136 <= 4), Refer2("別表07", "加算金額", "NENDO ='" & dr("tb1_NENDO") & "'" & " And " & "DIV = 2" & " And " & "区分 = " & w_J0136_ & " And " & "SH" & " <= " & work_J0101 & " And " & "EH" & " >= " & work_J0101, ""), 0)
                    Dim w_J0136_シーリング As Decimal = If((w_J0136 >= 1 And w_J0136 <= 4), Refer2("別表07", "増加被保険者", "NENDO ='" & dr("tb1_NENDO") & "'" & " And " & "DIV = 2" & " And " & "区分 = " & w_J0136_ & " And " & "SH" & " <= " & work_J0101 & " And " & "EH" & " >= " & work_J0101, ""), 0)
                    Dim w_J0136_区分 As Decimal = If((w_J0136 >= 1 And w_J0136 <= 4), Refer2("別表07", "SH", "NENDO ='" & dr("tb1_NENDO") & "'" & " And " & "DIV = 2" & " And " & "区分 = " & w_J0136_ & " And " & "SH" & " <= " & work_J0101 & " And " & "EH" & " >= " & work_J0101, ""), 0)
                    Dim w_J0136_減額 As Decimal = If(w_J0136_シーリング <> 0, _common.Round(((work_J0101 - w_J0136_区分) / w_J0136_シーリング), 0, enmRoundType.ROUND_DOWN) * w_J0136_別表, 0)

                    Dim w_J0137 As Decimal = If(dr2 = 1, dr("tb1_J0137"), If((w_J0136 >= 1 And w_J0136 <= 4), If((dr("tb1_J0137") = 0 Or dr("tb1_J0111") <> work_J0101), Refer2("別表07", "金額", "NENDO ='" & dr("tb1_NENDO") & "'" & " And " & "DIV = 2" & " And " & "区分 = " & w_J0136_ & " And " & "SH" & " <= " & work_J0101 & " And " & "EH" & " >= " & work_J0101, "") + w_J0136_減額, dr("tb1_J0137")), 0))

                    ' w_J0036_A totals the 別表06 side and w_J0036 totals the 別表07 side, written as
                    ' J0138. w_J0039 is their sum, written as J0139. J0032_A and J0134 enter as
                    ' stored, without recalculation.
                    Dim w_J0036_A As Decimal = w_J0022 + w_J0024 + w_J0032_A + w_J0035_A
                    Dim w_J0036 As Decimal = w_J0131 + w_J0133 + w_J0134 + w_J0137
                    Dim w_J0039 As Decimal = w_J0036_A + w_J0036

                    Dim w_J0051_J0052 As Decimal = w_J0051 + w_J0141
                    ' The rate is applied to the smaller of the grand total and the JISY041 sum,
                    ' then divided by 100 and truncated. For example, totals 10,000 vs 8,000 at
                    ' rate 95 give 8,000 × 95 / 100 = 7,600. When they are equal, either operand
                    ' gives the same result.
                    Dim w_J0139_ As Decimal = If(w_J0039 > w_J0051_J0052, _common.Round((w_J0051_J0052 * wj0160) / 100, 0, enmRoundType.ROUND_DOWN), _common.Round((w_J0039 * wj0160) / 100, 0, enmRoundType.ROUND_DOWN))

                    ' The first sum uses the four JISY12 figures and the second the four matching
                    ' stored JISY01 columns; both are written as J0071/J0072 and split at
                    ' J0073/J0074.
                    Dim w_J0081_J0091 As Decimal = w_J0082 + w_J0112 + w_J0182 + w_J0142
                    Dim w_J0081_J0121 As Decimal = w_J0082_ + w_J0092 + w_J0142_ + w_J0122

                    ' The UPDATE is built as text with every value concatenated in, one statement
                    ' per selected row.
                    Dim sql_sets As String = "UPDATE JISY01 SET "
                    sql_sets += " J0031 =  " & work_J0021
                    ' J0023_A and J0132 are written back as quoted text, matching how they are
                    ' read through Val.
                    sql_sets += ",J0023_A =  '" & w_J0023_A & "'"
                    ' J0033_A is cleared to an empty string on every run.
                    sql_sets += ",J0033_A =  ''"
                    sql_sets += ",J0034 =  " & w_J0034
                    ' This repeats the w_J0036_A expression, so J0036_A equals the first addend of
                    ' w_J0039.
                    sql_sets += ",J0036_A =  " & w_J0022 + w_J0024 + w_J0032_A + w_J0035_A

                    sql_sets += ",J0111 =  " & work_J0101
                    sql_sets += ",J0132 =  '" & w_J0132 & "'"
                    sql_sets += ",J0136 =  " & w_J0136

                    sql_sets += ",J0022 =  " & w_J0022
                    sql_sets += ",J0024 =  " & w_J0024
                    sql_sets += ",J0035_A = " & w_J0035_A
                    sql_sets += ",J0131 =  " & w_J0131
                    sql_sets += ",J0133 =  " & w_J0133
                    sql_sets += ",J0137 =  " & w_J0137
                    sql_sets += ",J0138 =  " & w_J0036
                    sql_sets += ",J0139 =  " & w_J0039

                    ' The same JISY041 lookups as w_J0051 and w_J0141 are run again for the stored
                    ' copies.
                    sql_sets += ",J0041_A =  " & Refer2("JISY041", "J0051", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    sql_sets += ",J0042_A =  " & Refer2("JISY041", "J0141", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    sql_sets += ",J0043 =  " & w_J0051_J0052
                    sql_sets += ",J0051 =  " & w_J0139_

                    sql_sets += ",J0053 =  " & If(w_J0139_ > w_J0052, w_J0139_ - w_J0052, 0)
                    sql_sets += ",J0054 =  " & If(w_J0052 > w_J0139_, w_J0052 - w_J0139_, 0)
                    ' J0061 adds JISY101.J0533 and the JISY102 expression J0533+J0633 for DIV 00
                    ' and DIV 01, four lookups in all.
                    sql_sets += ",J0061 =  " & Refer2("JISY101", "J0533", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "DIV" & " = " & "00", "") + Refer2("JISY102", "J0533+J0633", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "DIV" & " = " & "00", "") + Refer2("JISY101", "J0533", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "DIV" & " = " & "01", "") + Refer2("JISY102", "J0533+J0633", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "DIV" & " = " & "01", "")
                    sql_sets += ",J0062 =  " & Refer2("JISY07041", "J5242", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    sql_sets += ",J0063 =  " & Refer2("JISY07041", "J5323", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    sql_sets += ",J0064 =  " & Refer2("JISY07041", "J5283", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    ' J0065 adds JISY101.J0071 for DIV 00 and DIV 01.
                    sql_sets += ",J0065 =  " & Refer2("JISY101", "J0071", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "DIV" & " = " & "00", "") + Refer2("JISY101", "J0071", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "DIV" & " = " & "01", "")
                    sql_sets += ",J0071 =  " & w_J0081_J0091
                    sql_sets += ",J0072 =  " & w_J0081_J0121
                    ' Each positive difference goes to exactly one of J0073/J0074; equal totals
                    ' leave both at 0.
                    sql_sets += ",J0073 =  " & If(w_J0081_J0091 > w_J0081_J0121, w_J0081_J0091 - w_J0081_J0121, 0)
                    sql_sets += ",J0074 =  " & If(w_J0081_J0121 > w_J0081_J0091, w_J0081_J0121 - w_J0081_J0091, 0)

                    ' Each JISY12 figure becomes the new value of its own column, and its gap from
                    ' the paired stored value is split into a positive-only "over" and "under"
                    ' column. The same pattern repeats at 226, 230 and 234.
                    sql_sets += ",J0081 =  " & w_J0082
                    sql_sets += ",J0083 =  " & If(w_J0082 > w_J0082_, w_J0082 - w_J0082_, 0)
                    sql_sets += ",J0084 =  " & If(w_J0082_ > w_J0082, w_J0082_ - w_J0082, 0)

                    sql_sets += ",J0091 =  " & w_J0112
                    sql_sets += ",J0093 =  " & If(w_J0112 > w_J0092, w_J0112 - w_J0092, 0)
                    sql_sets += ",J0094 =  " & If(w_J0092 > w_J0112, w_J0092 - w_J0112, 0)

                    sql_sets += ",J0121 =  " & w_J0142
                    sql_sets += ",J0123 =  " & If(w_J0142 > w_J0122, w_J0142 - w_J0122, 0)
                    sql_sets += ",J0124 =  " & If(w_J0122 > w_J0142, w_J0122 - w_J0142, 0)

                    ' J0141 receives JISY12.J0182 and is compared against the stored J0142, not
                    ' J0141.
                    sql_sets += ",J0141 =  " & w_J0182
                    sql_sets += ",J0143 =  " & If(w_J0182 > w_J0142_, w_J0182 - w_J0142_, 0)
                    sql_sets += ",J0144 =  " & If(w_J0142_ > w_J0182, w_J0142_ - w_J0182, 0)

                    ' The rate actually used is stored, so rows with J0901 = 1 keep their rate on
                    ' later runs.
                    sql_sets += ",J0160 =  " & wj0160
                    ' PKSEQ from the reader identifies the single row to update.
                    sql_sets += " where PKSEQ = " & dr("tb1_PKSEQ") & ";"

                    ' Each row's UPDATE runs before the next row is read from the still-open
                    ' reader.
                    _database.ExecuteSql(sql_sets)


                End While
            End If
            ' This is reached also when the select returns no rows.
            rtn = True
        Catch ex As Exception
            ' The original exception is kept as InnerException, and its message is prefixed with
            ' the method name.
            Throw New System.Exception("J01更2 " & ex.Message, ex)
        Finally
            ' The reader is disposed on success and on failure; it stays Nothing only if
            ' ExecuteSql2 itself threw.
            If dr IsNot Nothing Then dr.Dispose()
        End Try
        Return rtn

    End Function

End Class
