' Recomputes share ratios and allocated amounts for each matching row of HENY08012 and writes them
' back to that same row. One select fetches the rows. For each row, Refer2 pulls two summed
' figures from HENY0914 and one figure from HENY071, keyed by the row's NENDO, TCD and HCD; these,
' with the row's own H40410x and H40460x columns, drive every computed value. Ratios are truncated
' to four decimals and amounts to whole units, and in each case one bucket absorbs the truncation
' remainder so the parts add back up to their total. Each row is saved by an UPDATE keyed on PKSEQ
' before the next row is read.
Option Strict Off
Imports System.Data.Odbc

Partial Public Class ClsKousinH

    ''' <summary>
    ''' gikbn1 picks the row filter: 0 keeps the single insurer in InsurerNumber, and 1 keeps every
    ''' insurer flagged SEL = 1 in 保険者マスタ. Any other value matches no rows, and the method still
    ''' returns True.
    ''' </summary>
    Public Function H0701更43(ByVal gikbn1 As Integer) As Boolean

        ' Declared outside the Try so the Finally block can dispose it whether or not the query
        ' succeeded.
        Dim ddr As OdbcDataReader = Nothing
        ' Stays False only until the loop completes. The only other exit is the Catch, which
        ' rethrows, so callers never receive False from a failure.
        H0701更43 = False


        ' Every column is aliased with a tb1_ prefix, and the loop reads values by those aliases,
        ' so any renamed alias must change in both places. Only the key columns and the H40410x
        ' and H40460x groups are read back; the other selected columns are simply overwritten by
        ' the UPDATE.
        Dim strSelect As String = "select "
        strSelect += " tb1.PKSEQ as tb1_PKSEQ"
        strSelect += ",tb1.NENDO as tb1_NENDO"
        strSelect += ",tb1.TUKI as tb1_TUKI"
        strSelect += ",tb1.TCD as tb1_TCD"
        strSelect += ",tb1.HCD as tb1_HCD"
        strSelect += ",tb1.DIV as tb1_DIV"
        strSelect += ",tb1.CHKKEY as tb1_CHKKEY"
        strSelect += ",tb1.H4021 as tb1_H4021"
        strSelect += ",tb1.H4022 as tb1_H4022"
        strSelect += ",tb1.H4023 as tb1_H4023"
        strSelect += ",tb1.H4031 as tb1_H4031"
        strSelect += ",tb1.H4032 as tb1_H4032"
        strSelect += ",tb1.H4033 as tb1_H4033"
        strSelect += ",tb1.H404101 as tb1_H404101"
        strSelect += ",tb1.H404102 as tb1_H404102"
        strSelect += ",tb1.H404103 as tb1_H404103"
        strSelect += ",tb1.H404104 as tb1_H404104"
        strSelect += ",tb1.H404105 as tb1_H404105"
        strSelect += ",tb1.H404106 as tb1_H404106"
        strSelect += ",tb1.H404107 as tb1_H404107"
        strSelect += ",tb1.H404201 as tb1_H404201"
        strSelect += ",tb1.H404202 as tb1_H404202"
        strSelect += ",tb1.H404203 as tb1_H404203"
        strSelect += ",tb1.H404204 as tb1_H404204"
        strSelect += ",tb1.H404205 as tb1_H404205"
        strSelect += ",tb1.H404206 as tb1_H404206"
        strSelect += ",tb1.H404207 as tb1_H404207"
        strSelect += ",tb1.H404301 as tb1_H404301"
        strSelect += ",tb1.H404302 as tb1_H404302"
        strSelect += ",tb1.H404303 as tb1_H404303"
        strSelect += ",tb1.H404304 as tb1_H404304"
        strSelect += ",tb1.H404305 as tb1_H404305"
        strSelect += ",tb1.H404306 as tb1_H404306"
        strSelect += ",tb1.H404307 as tb1_H404307"
        strSelect += ",tb1.H404601 as tb1_H404601"
        strSelect += ",tb1.H404602 as tb1_H404602"
        strSelect += ",tb1.H404603 as tb1_H404603"
        strSelect += ",tb1.H404604 as tb1_H404604"
        strSelect += ",tb1.H404605 as tb1_H404605"
        strSelect += ",tb1.H404606 as tb1_H404606"
        strSelect += ",tb1.H404607 as tb1_H404607"
        strSelect += ",tb1.H404701 as tb1_H404701"
        strSelect += ",tb1.H404702 as tb1_H404702"
        strSelect += ",tb1.H404703 as tb1_H404703"
        strSelect += ",tb1.H404704 as tb1_H404704"
        strSelect += ",tb1.H404705 as tb1_H404705"
        strSelect += ",tb1.H404706 as tb1_H404706"
        strSelect += ",tb1.H404707 as tb1_H404707"
        strSelect += ",tb1.H4171 as tb1_H4171"
        strSelect += ",tb1.H4173 as tb1_H4173"
        strSelect += ",tb1.H4177 as tb1_H4177"
        strSelect += ",tb1.H4181 as tb1_H4181"
        strSelect += ",tb1.H4183 as tb1_H4183"
        strSelect += ",tb1.H4187 as tb1_H4187"

        strSelect += " from HENY08012 as tb1"

        ' gikbn1 is compared to a literal inside the SQL. With 0, only the row for InsurerNumber
        ' passes; with 1, only rows whose insurer has SEL = 1 in 保険者マスタ for the same TCD and HCD
        ' pass. Both cases are also limited to FiscalYear, PrefectureNumber and HCD 300 to 887
        ' inclusive.
        strSelect += "  where tb1.NENDO =  '" & FiscalYear & "' " _
                  & " and  tb1.TCD =  " & PrefectureNumber.ToString() & " " _
                  & " and  ((tb1.HCD =  " & InsurerNumber.ToString() & " " _
                  & " and   " & gikbn1.ToString() & " = 0)" _
                  & " or (" _
                  & " (select SEL from 保険者マスタ where " _
                  & " TCD = tb1.TCD " _
                  & " and  HCD = tb1.HCD) " _
                  & " = 1  and   " & gikbn1.ToString() & "= 1)) " _
                  & " and  tb1.HCD between 300 and 887 "

        Try

            ' The reader stays open for the whole loop while each row's UPDATE runs through
            ' _database.ExecuteSql.
            ddr = _database.ExecuteSql2(strSelect)

            ' With no rows the loop is skipped and the method still returns True.
            If ddr.HasRows Then
                Do While ddr.Read()

                    ' Called A below: the HENY0914 figure H0011-H0014+H0071-H0074+H0171-H0174 for
                    ' this row's NENDO, TCD and HCD. Whether A is zero decides which bucket takes
                    ' the rounding remainders later.
                    Dim H0011_0014__0071_0074__0171_0174 As Decimal = Refer2("HENY0914",
                                                        "H0011-H0014+H0071-H0074+H0171-H0174",
                                                "NENDO = '" & ddr!tb1_NENDO & "'" _
                                                & " And " & "TCD" _
                                                & " = " & ddr!tb1_TCD _
                                                & " And " & "HCD" _
                                                & " = " & ddr!tb1_HCD,
                                                "")

                    ' Called B below: the five-pair difference sum from the same HENY0914 keys.
                    ' Together with A it selects one of three allocation cases: A nonzero, A zero
                    ' with B nonzero, or both zero.
                    Dim H0031_0034__0051_0054__0091_0094__0111_0114__0161_0164 As Decimal = Refer2("HENY0914",
                                                            "H0031-H0034+H0051-H0054+H0091-H0094+H0111-H0114+H0161-H0164",
                                                    "NENDO = '" & ddr!tb1_NENDO & "'" _
                                                    & " And " & "TCD" _
                                                    & " = " & ddr!tb1_TCD _
                                                    & " And " & "HCD" _
                                                    & " = " & ddr!tb1_HCD,
                                                    "")

                    ' Option Strict Off lets these late-bound reader values convert implicitly to
                    ' Decimal. A NULL column would make the conversion throw, which aborts the run
                    ' through the Catch.
                    Dim H404101 As Decimal = ddr!tb1_H404101
                    Dim H404102 As Decimal = ddr!tb1_H404102
                    Dim H404103 As Decimal = ddr!tb1_H404103
                    Dim H404104 As Decimal = ddr!tb1_H404104
                    Dim H404105 As Decimal = ddr!tb1_H404105
                    Dim H404106 As Decimal = ddr!tb1_H404106
                    Dim H404107 As Decimal = ddr!tb1_H404107
                    ' The H40460x values are multipliers applied later to the allocated amounts;
                    ' they are not part of any ratio.
                    Dim H404601 As Decimal = ddr!tb1_H404601
                    Dim H404602 As Decimal = ddr!tb1_H404602
                    Dim H404603 As Decimal = ddr!tb1_H404603
                    Dim H404604 As Decimal = ddr!tb1_H404604
                    Dim H404605 As Decimal = ddr!tb1_H404605
                    Dim H404606 As Decimal = ddr!tb1_H404606
                    Dim H404607 As Decimal = ddr!tb1_H404607

                    ' Total of the seven H40410x parts, stored as H4171.
                    Dim H4171_work As Decimal = H404101 + H404102 + H404103 + H404104 + H404105 + H404106 + H404107

                    ' Denominator for every ratio, stored as H4181: A plus B plus the seven parts.
                    Dim work62 As Decimal = H0011_0014__0071_0074__0171_0174 + H0031_0034__0051_0054__0091_0094__0111_0114__0161_0164 + H4171_work

                    ' Called C below: H0314 from HENY071 for the same keys. This is the amount
                    ' split in proportion to the ratios, and it is stored as H4183.
                    Dim H0071_0072__0142_0145_and_0165_and_0132__0285_0288_and_0352__0224_0227_and_0313_and_0293__0274_0277_and_0335 As Decimal = Refer2("HENY071",
                                                                            "H0314",
                                                            "NENDO = '" & ddr!tb1_NENDO & "'" _
                                                            & " And " & "TCD" _
                                                            & " = " & ddr!tb1_TCD _
                                                            & " And " & "HCD" _
                                                            & " = " & ddr!tb1_HCD,
                                                            "")

                    ' Each part's share of work62, truncated (not rounded) to four decimals. When
                    ' work62 is zero the share is 0 instead of a division. Example: work62 = 3
                    ' with H404101, H404102 and H404103 each 1 gives 0.3333 for each.
                    Dim H4201base As Decimal = _commonHelper.Round(If(work62 = 0, 0, H404101 / work62), 4, enmRoundType.ROUND_DOWN)
                    Dim H4202base As Decimal = _commonHelper.Round(If(work62 = 0, 0, H404102 / work62), 4, enmRoundType.ROUND_DOWN)
                    Dim H4203base As Decimal = _commonHelper.Round(If(work62 = 0, 0, H404103 / work62), 4, enmRoundType.ROUND_DOWN)
                    Dim H4204base As Decimal = _commonHelper.Round(If(work62 = 0, 0, H404104 / work62), 4, enmRoundType.ROUND_DOWN)
                    Dim H4205base As Decimal = _commonHelper.Round(If(work62 = 0, 0, H404105 / work62), 4, enmRoundType.ROUND_DOWN)
                    Dim H4206base As Decimal = _commonHelper.Round(If(work62 = 0, 0, H404106 / work62), 4, enmRoundType.ROUND_DOWN)
                    Dim H4207base As Decimal = _commonHelper.Round(If(work62 = 0, 0, H404107 / work62), 4, enmRoundType.ROUND_DOWN)

                    ' Remainder ratio for part one: one minus the truncated shares of parts two to
                    ' seven, so the seven ratios sum to exactly 1. Continuing the example, 1 -
                    ' (0.3333 + 0.3333) = 0.3334.
                    Dim H4207base__map As Decimal = 1 - (H4202base + H4203base + H4204base + H4205base + H4206base + H4207base)

                    ' These copies equal the base values, so for parts two to seven both branches
                    ' of the selection below give the same result; only part one differs.
                    Dim H4202base_hai As Decimal = H4202base
                    Dim H4203base_hai As Decimal = H4203base
                    Dim H4204base_hai As Decimal = H4204base
                    Dim H4205base_hai As Decimal = H4205base
                    Dim H4206base_hai As Decimal = H4206base
                    Dim H4207base_hai As Decimal = H4207base

                    ' When work62 is zero, every ratio is 0. Otherwise part one takes its own
                    ' truncated share if A or B is nonzero, since they then hold part of work62.
                    ' Only when both are zero, and the seven parts alone make up work62, does part
                    ' one take the remainder ratio.
                    Dim H4201 As Decimal = If(work62 = 0, 0, If(H0011_0014__0071_0074__0171_0174 <> 0 Or H0031_0034__0051_0054__0091_0094__0111_0114__0161_0164 <> 0, H4201base, H4207base__map))
                    Dim H4202 As Decimal = If(work62 = 0, 0, If(H0011_0014__0071_0074__0171_0174 <> 0 Or H0031_0034__0051_0054__0091_0094__0111_0114__0161_0164 <> 0, H4202base, H4202base_hai))
                    Dim H4203 As Decimal = If(work62 = 0, 0, If(H0011_0014__0071_0074__0171_0174 <> 0 Or H0031_0034__0051_0054__0091_0094__0111_0114__0161_0164 <> 0, H4203base, H4203base_hai))
                    Dim H4204 As Decimal = If(work62 = 0, 0, If(H0011_0014__0071_0074__0171_0174 <> 0 Or H0031_0034__0051_0054__0091_0094__0111_0114__0161_0164 <> 0, H4204base, H4204base_hai))
                    Dim H4205 As Decimal = If(work62 = 0, 0, If(H0011_0014__0071_0074__0171_0174 <> 0 Or H0031_0034__0051_0054__0091_0094__0111_0114__0161_0164 <> 0, H4205base, H4205base_hai))
                    Dim H4206 As Decimal = If(work62 = 0, 0, If(H0011_0014__0071_0074__0171_0174 <> 0 Or H0031_0034__0051_0054__0091_0094__0111_0114__0161_0164 <> 0, H4206base, H4206base_hai))
                    Dim H4207 As Decimal = If(work62 = 0, 0, If(H0011_0014__0071_0074__0171_0174 <> 0 Or H0031_0034__0051_0054__0091_0094__0111_0114__0161_0164 <> 0, H4207base, H4207base_hai))

                    ' Each part's amount is C times its ratio, truncated to a whole number. A part
                    ' whose ratio is 0 carries its own H40410x value instead. Example: C = 1000
                    ' with ratio 0.3333 gives 333.
                    Dim H4201__from_H0071_0072__map As Decimal = _commonHelper.Round(If(H4201 = 0, H404101, H0071_0072__0142_0145_and_0165_and_0132__0285_0288_and_0352__0224_0227_and_0313_and_0293__0274_0277_and_0335 * H4201), 0, enmRoundType.ROUND_DOWN)
                    Dim H4202__from_H0071_0072__map As Decimal = _commonHelper.Round(If(H4202 = 0, H404102, H0071_0072__0142_0145_and_0165_and_0132__0285_0288_and_0352__0224_0227_and_0313_and_0293__0274_0277_and_0335 * H4202), 0, enmRoundType.ROUND_DOWN)
                    Dim H4203__from_H0071_0072__map As Decimal = _commonHelper.Round(If(H4203 = 0, H404103, H0071_0072__0142_0145_and_0165_and_0132__0285_0288_and_0352__0224_0227_and_0313_and_0293__0274_0277_and_0335 * H4203), 0, enmRoundType.ROUND_DOWN)
                    Dim H4204__from_H0071_0072__map As Decimal = _commonHelper.Round(If(H4204 = 0, H404104, H0071_0072__0142_0145_and_0165_and_0132__0285_0288_and_0352__0224_0227_and_0313_and_0293__0274_0277_and_0335 * H4204), 0, enmRoundType.ROUND_DOWN)
                    Dim H4205__from_H0071_0072__map As Decimal = _commonHelper.Round(If(H4205 = 0, H404105, H0071_0072__0142_0145_and_0165_and_0132__0285_0288_and_0352__0224_0227_and_0313_and_0293__0274_0277_and_0335 * H4205), 0, enmRoundType.ROUND_DOWN)
                    Dim H4206__from_H0071_0072__map As Decimal = _commonHelper.Round(If(H4206 = 0, H404106, H0071_0072__0142_0145_and_0165_and_0132__0285_0288_and_0352__0224_0227_and_0313_and_0293__0274_0277_and_0335 * H4206), 0, enmRoundType.ROUND_DOWN)
                    Dim H4207__from_H0071_0072__map As Decimal = _commonHelper.Round(If(H4207 = 0, H404107, H0071_0072__0142_0145_and_0165_and_0132__0285_0288_and_0352__0224_0227_and_0313_and_0293__0274_0277_and_0335 * H4207), 0, enmRoundType.ROUND_DOWN)
                    ' Whole-number remainder for part one: C minus the truncated amounts of parts
                    ' two to seven. With C = 1000 and two other parts at 333, it is 334, so the
                    ' amounts add back up to C.
                    Dim H4201__from_H0071_0072__rest As Decimal = H0071_0072__0142_0145_and_0165_and_0132__0285_0288_and_0352__0224_0227_and_0313_and_0293__0274_0277_and_0335 - (H4202__from_H0071_0072__map + H4203__from_H0071_0072__map + H4204__from_H0071_0072__map + H4205__from_H0071_0072__map + H4206__from_H0071_0072__map + H4207__from_H0071_0072__map)

                    ' Same pattern as the ratio copies: for parts two to seven, both branches
                    ' below pick the same amount.
                    Dim H4202__from_H0071_0072__map_hai As Decimal = H4202__from_H0071_0072__map
                    Dim H4203__from_H0071_0072__map_hai As Decimal = H4203__from_H0071_0072__map
                    Dim H4204__from_H0071_0072__map_hai As Decimal = H4204__from_H0071_0072__map
                    Dim H4205__from_H0071_0072__map_hai As Decimal = H4205__from_H0071_0072__map
                    Dim H4206__from_H0071_0072__map_hai As Decimal = H4206__from_H0071_0072__map
                    Dim H4207__from_H0071_0072__map_hai As Decimal = H4207__from_H0071_0072__map

                    ' Part one takes the remainder amount only when both A and B are zero.
                    ' Otherwise the bucket for A or B absorbs the truncation loss further down.
                    Dim H4201__from_H0071_0072 As Decimal = If(H0011_0014__0071_0074__0171_0174 <> 0 Or H0031_0034__0051_0054__0091_0094__0111_0114__0161_0164 <> 0, H4201__from_H0071_0072__map, H4201__from_H0071_0072__rest)
                    Dim H4202__from_H0071_0072 As Decimal = If(H0011_0014__0071_0074__0171_0174 <> 0 Or H0031_0034__0051_0054__0091_0094__0111_0114__0161_0164 <> 0, H4202__from_H0071_0072__map, H4202__from_H0071_0072__map_hai)
                    Dim H4203__from_H0071_0072 As Decimal = If(H0011_0014__0071_0074__0171_0174 <> 0 Or H0031_0034__0051_0054__0091_0094__0111_0114__0161_0164 <> 0, H4203__from_H0071_0072__map, H4203__from_H0071_0072__map_hai)
                    Dim H4204__from_H0071_0072 As Decimal = If(H0011_0014__0071_0074__0171_0174 <> 0 Or H0031_0034__0051_0054__0091_0094__0111_0114__0161_0164 <> 0, H4204__from_H0071_0072__map, H4204__from_H0071_0072__map_hai)
                    Dim H4205__from_H0071_0072 As Decimal = If(H0011_0014__0071_0074__0171_0174 <> 0 Or H0031_0034__0051_0054__0091_0094__0111_0114__0161_0164 <> 0, H4205__from_H0071_0072__map, H4205__from_H0071_0072__map_hai)
                    Dim H4206__from_H0071_0072 As Decimal = If(H0011_0014__0071_0074__0171_0174 <> 0 Or H0031_0034__0051_0054__0091_0094__0111_0114__0161_0164 <> 0, H4206__from_H0071_0072__map, H4206__from_H0071_0072__map_hai)
                    Dim H4207__from_H0071_0072 As Decimal = If(H0011_0014__0071_0074__0171_0174 <> 0 Or H0031_0034__0051_0054__0091_0094__0111_0114__0161_0164 <> 0, H4207__from_H0071_0072__map, H4207__from_H0071_0072__map_hai)

                    ' Each allocated amount times its H40460x multiplier, truncated to a whole
                    ' number and stored as H404701 to H404707.
                    Dim S4101_work As Decimal = _commonHelper.Round(H4201__from_H0071_0072 * H404601, 0, enmRoundType.ROUND_DOWN)
                    Dim S4102_work As Decimal = _commonHelper.Round(H4202__from_H0071_0072 * H404602, 0, enmRoundType.ROUND_DOWN)
                    Dim S4103_work As Decimal = _commonHelper.Round(H4203__from_H0071_0072 * H404603, 0, enmRoundType.ROUND_DOWN)
                    Dim S4104_work As Decimal = _commonHelper.Round(H4204__from_H0071_0072 * H404604, 0, enmRoundType.ROUND_DOWN)
                    Dim S4105_work As Decimal = _commonHelper.Round(H4205__from_H0071_0072 * H404605, 0, enmRoundType.ROUND_DOWN)
                    Dim S4106_work As Decimal = _commonHelper.Round(H4206__from_H0071_0072 * H404606, 0, enmRoundType.ROUND_DOWN)
                    Dim S4107_work As Decimal = _commonHelper.Round(H4207__from_H0071_0072 * H404607, 0, enmRoundType.ROUND_DOWN)

                    ' Sum of the seven allocated amounts, stored as H4173. When A and B are both
                    ' zero, this equals C because of the part-one remainder.
                    Dim H4173 As Decimal = H4201__from_H0071_0072 + H4202__from_H0071_0072 + H4203__from_H0071_0072 + H4204__from_H0071_0072 + H4205__from_H0071_0072 + H4206__from_H0071_0072 + H4207__from_H0071_0072
                    ' Sum of the seven multiplied amounts, stored as H4177 and included in H4187.
                    Dim H4177 As Decimal = S4101_work + S4102_work + S4103_work + S4104_work + S4105_work + S4106_work + S4107_work

                    ' B's ratio, truncated to four decimals and stored as H4032. If A is nonzero,
                    ' it is B over work62, or 0 when work62 is zero. If A is zero, it is 0 when B
                    ' is zero; otherwise it is 1 minus the seven part ratios, so B absorbs the
                    ' ratio loss. Example: part ratios summing to 0.6666 give 0.3334.
                    Dim work89_erea As Decimal = _commonHelper.Round(If(H0011_0014__0071_0074__0171_0174 <> 0, _
                                                   If(work62 <> 0, H0031_0034__0051_0054__0091_0094__0111_0114__0161_0164 / work62, 0), _
                                                    If(H0031_0034__0051_0054__0091_0094__0111_0114__0161_0164 = 0, 0, _
                                                    1 - (H4201 + H4202 + H4203 + H4204 + H4205 + H4206 + H4207))), 4, enmRoundType.ROUND_DOWN)

                    ' B's amount, truncated to whole units and stored as H4033. With A nonzero, it
                    ' is C times B's ratio, or B itself when that ratio is 0. With A zero, it is 0
                    ' when B is zero; otherwise it is C minus H4173, which makes B the amount
                    ' remainder bucket.
                    Dim work90_993 As Decimal = _commonHelper.Round(If(H0011_0014__0071_0074__0171_0174 <> 0, _
                                                   If(work89_erea = 0, H0031_0034__0051_0054__0091_0094__0111_0114__0161_0164, _
                                                    H0071_0072__0142_0145_and_0165_and_0132__0285_0288_and_0352__0224_0227_and_0313_and_0293__0274_0277_and_0335 * work89_erea), _
                                                    If(H0031_0034__0051_0054__0091_0094__0111_0114__0161_0164 = 0, 0, _
                                                    H0071_0072__0142_0145_and_0165_and_0132__0285_0288_and_0352__0224_0227_and_0313_and_0293__0274_0277_and_0335 - H4173)), 0, enmRoundType.ROUND_DOWN)

                    ' A's amount, stored as H4023: what is left of C after B's amount and the
                    ' seven part amounts. So when A is nonzero, A absorbs all truncation loss and
                    ' A, B and the parts sum to C. It is 0 when A is zero.
                    Dim H4208_work As Decimal = If(H0011_0014__0071_0074__0171_0174 = 0, 0, H0071_0072__0142_0145_and_0165_and_0132__0285_0288_and_0352__0224_0227_and_0313_and_0293__0274_0277_and_0335 - work90_993 - H4173)


                    Dim strUpdate As String
                    strUpdate = "UPDATE HENY08012 SET "

                    ' The key columns are written back with the values just read, so they are left
                    ' unchanged.
                    strUpdate += " NENDO =  '" & ddr!tb1_NENDO & "'"
                    strUpdate += ",TCD =  " & ddr!tb1_TCD
                    strUpdate += ",HCD =  " & ddr!tb1_HCD
                    strUpdate += ",DIV =  " & ddr!tb1_DIV
                    ' Single quotes in CHKKEY are doubled so the value stays one SQL string
                    ' literal.
                    strUpdate += ",CHKKEY =  '" & ddr!tb1_CHKKEY.ToString.Replace("'", "''") & "'"

                    strUpdate += ",H4021 =  " & H0011_0014__0071_0074__0171_0174
                    ' A's ratio (H4022) is derived rather than divided: one minus B's ratio and
                    ' the seven part ratios, so all ratios sum to 1. It is 0 when A is zero.
                    strUpdate += ",H4022 =  " & If(H0011_0014__0071_0074__0171_0174 = 0, 0, 1 - work89_erea - (H4201 + H4202 + H4203 + H4204 + H4205 + H4206 + H4207))
                    strUpdate += ",H4023 =  " & H4208_work
                    strUpdate += ",H4031 =  " & H0031_0034__0051_0054__0091_0094__0111_0114__0161_0164
                    strUpdate += ",H4032 =  " & work89_erea
                    strUpdate += ",H4033 =  " & work90_993
                    strUpdate += ",H404101 =  " & H404101
                    strUpdate += ",H404102 =  " & H404102
                    strUpdate += ",H404103 =  " & H404103
                    strUpdate += ",H404104 =  " & H404104
                    strUpdate += ",H404105 =  " & H404105
                    strUpdate += ",H404106 =  " & H404106
                    strUpdate += ",H404107 =  " & H404107
                    ' The seven part ratios; from H404301 onward come the amounts allocated from
                    ' C.
                    strUpdate += ",H404201 =  " & H4201
                    strUpdate += ",H404202 =  " & H4202
                    strUpdate += ",H404203 =  " & H4203
                    strUpdate += ",H404204 =  " & H4204
                    strUpdate += ",H404205 =  " & H4205
                    strUpdate += ",H404206 =  " & H4206
                    strUpdate += ",H404207 =  " & H4207
                    strUpdate += ",H404301 =  " & H4201__from_H0071_0072
                    strUpdate += ",H404302 =  " & H4202__from_H0071_0072
                    strUpdate += ",H404303 =  " & H4203__from_H0071_0072
                    strUpdate += ",H404304 =  " & H4204__from_H0071_0072
                    strUpdate += ",H404305 =  " & H4205__from_H0071_0072
                    strUpdate += ",H404306 =  " & H4206__from_H0071_0072
                    strUpdate += ",H404307 =  " & H4207__from_H0071_0072
                    strUpdate += ",H404601 =  " & H404601
                    strUpdate += ",H404602 =  " & H404602
                    strUpdate += ",H404603 =  " & H404603
                    strUpdate += ",H404604 =  " & H404604
                    strUpdate += ",H404605 =  " & H404605
                    strUpdate += ",H404606 =  " & H404606
                    strUpdate += ",H404607 =  " & H404607
                    ' Amounts multiplied by the H40460x factors.
                    strUpdate += ",H404701 =  " & S4101_work
                    strUpdate += ",H404702 =  " & S4102_work
                    strUpdate += ",H404703 =  " & S4103_work
                    strUpdate += ",H404704 =  " & S4104_work
                    strUpdate += ",H404705 =  " & S4105_work
                    strUpdate += ",H404706 =  " & S4106_work
                    strUpdate += ",H404707 =  " & S4107_work


                    strUpdate += ",H4171 =  " & H4171_work
                    strUpdate += ",H4173 =  " & H4173
                    strUpdate += ",H4177 =  " & H4177
                    ' H4181 holds the ratio denominator, and H4183 holds the amount C that was
                    ' split.
                    strUpdate += ",H4181 =  " & work62
                    strUpdate += ",H4183 =  " & H0071_0072__0142_0145_and_0165_and_0132__0285_0288_and_0352__0224_0227_and_0313_and_0293__0274_0277_and_0335
                    ' H4187 totals A's amount, B's amount and the multiplied part amounts; it uses
                    ' H4177, not H4173.
                    strUpdate += ",H4187 =  " & (H4208_work + work90_993 + H4177)

                    ' PKSEQ from the selected row identifies the single row rewritten.
                    strUpdate += " where PKSEQ = " & ddr!tb1_PKSEQ & ";"

                    ' Runs while the reader is still positioned on this row.
                    _database.ExecuteSql(strUpdate)

                Loop
            End If
            ' Reached only after the reader is exhausted, including when no rows matched.
            H0701更43 = True
        Catch ex As Exception
            ' Rethrows with the method name prefixed to the message, keeping the original
            ' exception as the inner exception.
            Throw New Exception("H0701更43 " & ex.Message, ex)
        Finally
            ' Disposes the reader on both success and failure. It is still Nothing only if
            ' ExecuteSql2 threw before assigning it.
            If ddr IsNot Nothing Then ddr.Dispose()

        End Try

    End Function


End Class
