' Recalculates ratio and amount columns for each HENY08011 row of the current FiscalYear and
' PrefectureNumber whose insurer code lies between 300 and 887, and writes each result straight
' back. One SELECT feeds a reader loop. For every row the loop pulls further totals through Refer2
' from HENY0912, HENY071 and HENY08011A, derives ratios and whole amounts through
' _commonHelper.Round, and sends one UPDATE keyed on PKSEQ through _database.ExecuteSql. Option
' Strict Off lets reader and Refer2 values convert implicitly to Decimal.
Option Strict Off

Imports System.Data.Odbc
Imports System.Web
Imports System.Web.HttpContext

Partial Public Class ClsKousinH


    ''' <summary>
    ''' gikbn1 picks the row set. With 0, only the insurer in InsurerNumber is processed. With 1,
    ''' every insurer whose SEL in 保険者マスタ is 1 is processed. Any other value matches no row, so
    ''' nothing is updated and True is still returned. Failures never return False, because the
    ''' Catch rethrows.
    ''' </summary>
    Public Function H0701更23(ByVal gikbn1 As Integer) As Boolean

        ' R0 is declared outside the loop but is set afresh at the top of each row, so no value
        ' carries over between rows.
        Dim R0 As Decimal
        Dim dr As OdbcDataReader = Nothing
        Dim ret As Boolean = False
        Dim SQL As String = ""
        Dim strSQL As String

        ' Each selected column gets a tb1_ alias, and the loop reads values back only through
        ' these aliases, so a renamed alias must change in both places.
        SQL = "select "

        SQL = SQL & " tb1.PKSEQ as tb1_PKSEQ"
        SQL = SQL & ",tb1.NENDO as tb1_NENDO"
        SQL = SQL & ",tb1.TUKI as tb1_TUKI"
        SQL = SQL & ",tb1.TCD as tb1_TCD"
        SQL = SQL & ",tb1.HCD as tb1_HCD"
        SQL = SQL & ",tb1.DIV as tb1_DIV"
        SQL = SQL & ",tb1.CHKKEY as tb1_CHKKEY"
        SQL = SQL & ",tb1.H2021 as tb1_H2021"
        SQL = SQL & ",tb1.H2022 as tb1_H2022"
        SQL = SQL & ",tb1.H2023 as tb1_H2023"
        SQL = SQL & ",tb1.H2031 as tb1_H2031"
        SQL = SQL & ",tb1.H2032 as tb1_H2032"
        SQL = SQL & ",tb1.H2033 as tb1_H2033"
        SQL = SQL & ",tb1.H204101 as tb1_H204101"
        SQL = SQL & ",tb1.H204102 as tb1_H204102"
        SQL = SQL & ",tb1.H204103 as tb1_H204103"
        SQL = SQL & ",tb1.H204104 as tb1_H204104"
        SQL = SQL & ",tb1.H204105 as tb1_H204105"
        SQL = SQL & ",tb1.H204106 as tb1_H204106"
        SQL = SQL & ",tb1.H204107 as tb1_H204107"
        SQL = SQL & ",tb1.H204108 as tb1_H204108"
        SQL = SQL & ",tb1.H204109 as tb1_H204109"
        SQL = SQL & ",tb1.H204201 as tb1_H204201"
        SQL = SQL & ",tb1.H204202 as tb1_H204202"
        SQL = SQL & ",tb1.H204203 as tb1_H204203"
        SQL = SQL & ",tb1.H204204 as tb1_H204204"
        SQL = SQL & ",tb1.H204205 as tb1_H204205"
        SQL = SQL & ",tb1.H204206 as tb1_H204206"
        SQL = SQL & ",tb1.H204207 as tb1_H204207"
        SQL = SQL & ",tb1.H204208 as tb1_H204208"
        SQL = SQL & ",tb1.H204209 as tb1_H204209"

        SQL = SQL & ",tb1.H204301 as tb1_H204301"
        SQL = SQL & ",tb1.H204302 as tb1_H204302"
        SQL = SQL & ",tb1.H204303 as tb1_H204303"
        SQL = SQL & ",tb1.H204304 as tb1_H204304"
        SQL = SQL & ",tb1.H204305 as tb1_H204305"
        SQL = SQL & ",tb1.H204306 as tb1_H204306"
        SQL = SQL & ",tb1.H204307 as tb1_H204307"
        SQL = SQL & ",tb1.H204308 as tb1_H204308"
        SQL = SQL & ",tb1.H204309 as tb1_H204309"

        SQL = SQL & ",tb1.H204601 as tb1_H204601"
        SQL = SQL & ",tb1.H204602 as tb1_H204602"
        SQL = SQL & ",tb1.H204603 as tb1_H204603"
        SQL = SQL & ",tb1.H204604 as tb1_H204604"
        SQL = SQL & ",tb1.H204605 as tb1_H204605"
        SQL = SQL & ",tb1.H204606 as tb1_H204606"
        SQL = SQL & ",tb1.H204607 as tb1_H204607"
        SQL = SQL & ",tb1.H204608 as tb1_H204608"
        SQL = SQL & ",tb1.H204609 as tb1_H204609"
        SQL = SQL & ",tb1.H204701 as tb1_H204701"
        SQL = SQL & ",tb1.H204702 as tb1_H204702"
        SQL = SQL & ",tb1.H204703 as tb1_H204703"
        SQL = SQL & ",tb1.H204704 as tb1_H204704"
        SQL = SQL & ",tb1.H204705 as tb1_H204705"
        SQL = SQL & ",tb1.H204706 as tb1_H204706"
        SQL = SQL & ",tb1.H204707 as tb1_H204707"
        SQL = SQL & ",tb1.H204708 as tb1_H204708"
        SQL = SQL & ",tb1.H204709 as tb1_H204709"
        SQL = SQL & ",tb1.H2171 as tb1_H2171"
        SQL = SQL & ",tb1.H2173 as tb1_H2173"
        SQL = SQL & ",tb1.H2177 as tb1_H2177"
        SQL = SQL & ",tb1.H2181 as tb1_H2181"
        SQL = SQL & ",tb1.H2183 as tb1_H2183"
        SQL = SQL & ",tb1.H2187 as tb1_H2187"

        SQL = SQL & " from HENY08011 as tb1"

        ' gikbn1 is decided inside the SQL text itself. With gikbn1 = 0 the first branch ends in
        ' "0 = 0" and the second in "0= 1", so only HCD = InsurerNumber can match. With 1 the
        ' reverse holds, and the 保険者マスタ subquery must return 1 for the row's own TCD and HCD.
        SQL = SQL & "  where tb1.NENDO = " & " '" & FiscalYear & "' " &
                    " and " & " tb1.TCD = " & " " & PrefectureNumber.ToString & " " & " and " &
                    " (" & "(" & "tb1.HCD = " & " " & InsurerNumber.ToString & " " & " and " & " " & " " & gikbn1.ToString & " = 0" &
                    ")" & " or " & "(" & " (select SEL from 保険者マスタ where " & " TCD = tb1.TCD " & " and " &
                    " HCD = tb1.HCD) " & " = 1 " & " and " & " " & " " & gikbn1.ToString & "= 1" &
                    ")" & ")" & " " & " and " &
                    " tb1.HCD between 300 and 887 "

        Try

            ' Rows are updated one by one while this reader is still open, and nothing in this
            ' method undoes updates already sent if a later row fails.
            dr = _database.ExecuteSql2(SQL)

            ' An empty result skips the loop entirely, and ret still becomes True.
            If dr.HasRows = True Then

                Do Until dr.Read = False

                    ' R0 and R1 are signed combinations of HENY0912 columns for the same NENDO,
                    ' TCD and HCD as the current row. Whether each is zero chooses most of the
                    ' branches below.
                    R0 = Refer2("HENY0912", "H0011-H0014+H0071-H0074+H0171-H0174",
                                "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")

                    Dim R1 As Decimal = Refer2("HENY0912", "H0031-H0034+H0051-H0054+H0091-H0094+H0111-H0114+H0161-H0164",
                    "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")

                    ' R26 to R34 are the nine amounts already stored in this row. They are written
                    ' back unchanged and serve as fallbacks when a ratio is zero. A NULL column
                    ' fails the implicit Decimal conversion and ends in the Catch.
                    Dim R26 As Decimal = dr("tb1_H204101")
                    Dim R27 As Decimal = dr("tb1_H204102")
                    Dim R28 As Decimal = dr("tb1_H204103")
                    Dim R29 As Decimal = dr("tb1_H204104")
                    Dim R30 As Decimal = dr("tb1_H204105")
                    Dim R31 As Decimal = dr("tb1_H204106")
                    Dim R32 As Decimal = dr("tb1_H204107")
                    Dim R33 As Decimal = dr("tb1_H204108")
                    Dim R34 As Decimal = dr("tb1_H204109")

                    ' R50 to R58 are the per-column factors applied to the amounts W36 to W44.
                    ' They too are written back unchanged.
                    Dim R50 As Decimal = dr("tb1_H204601")
                    Dim R51 As Decimal = dr("tb1_H204602")
                    Dim R52 As Decimal = dr("tb1_H204603")
                    Dim R53 As Decimal = dr("tb1_H204604")
                    Dim R54 As Decimal = dr("tb1_H204605")
                    Dim R55 As Decimal = dr("tb1_H204606")
                    Dim R56 As Decimal = dr("tb1_H204607")
                    Dim R57 As Decimal = dr("tb1_H204608")
                    Dim R58 As Decimal = dr("tb1_H204609")

                    Dim R2 As Decimal = R26 + R27 + R28 + R29 + R30 + R31 + R32 + R33 + R34

                    ' R3 is the single HENY071 total that all the ratios below are applied to.
                    Dim R3 As Decimal = Refer2("HENY071", "H0184",
                        "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")

                    ' R4 to R12 come from HENY08011A, not from the row being updated. Only their
                    ' sum is used, subtracted from the remainder ratio W3, from R24 and from
                    ' H2022.
                    Dim R4 As Decimal = Refer2("HENY08011A", "H204201",
                        "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim R5 As Decimal = Refer2("HENY08011A", "H204202",
                        "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim R6 As Decimal = Refer2("HENY08011A", "H204203",
                        "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim R7 As Decimal = Refer2("HENY08011A", "H204204",
                        "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim R8 As Decimal = Refer2("HENY08011A", "H204205",
                        "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim R9 As Decimal = Refer2("HENY08011A", "H204206",
                        "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim R10 As Decimal = Refer2("HENY08011A", "H204207",
                        "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim R11 As Decimal = Refer2("HENY08011A", "H204208",
                        "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim R12 As Decimal = Refer2("HENY08011A", "H204209",
                        "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")

                    ' R13 to R21 come from HENY08011A as well. Their sum is taken off R3 when the
                    ' remainder amount W35 is formed.
                    Dim R13 As Decimal = Refer2("HENY08011A", "H204301",
                        "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim R14 As Decimal = Refer2("HENY08011A", "H204302",
                        "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim R15 As Decimal = Refer2("HENY08011A", "H204303",
                        "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim R16 As Decimal = Refer2("HENY08011A", "H204304",
                        "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim R17 As Decimal = Refer2("HENY08011A", "H204305",
                        "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim R18 As Decimal = Refer2("HENY08011A", "H204306",
                        "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim R19 As Decimal = Refer2("HENY08011A", "H204307",
                        "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim R20 As Decimal = Refer2("HENY08011A", "H204308",
                        "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim R21 As Decimal = Refer2("HENY08011A", "H204309",
                        "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")

                    ' R22 enters nothing but the denominator R23.
                    Dim R22 As Decimal = Refer2("HENY08011A", "H2171",
                        "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")

                    ' R23 is the common denominator for every ratio. For example, R0 = 100, R1 =
                    ' 300, R2 = 500 and R22 = 100 give R23 = 1000.
                    Dim R23 As Decimal = R0 + R1 + R2 + R22
                    ' Each of W26 to W34 is the matching stored amount's share of R23, cut to four
                    ' decimals with ROUND_DOWN. For example, R27 = 600 and R23 = 1000 give W27 =
                    ' 0.6. A zero R23 yields 0 instead of dividing by zero.
                    Dim W26 As Decimal = _commonHelper.Round(If(R23 = 0, 0, R26 / R23), 4, enmRoundType.ROUND_DOWN)
                    Dim W27 As Decimal = _commonHelper.Round(If(R23 = 0, 0, R27 / R23), 4, enmRoundType.ROUND_DOWN)
                    Dim W28 As Decimal = _commonHelper.Round(If(R23 = 0, 0, R28 / R23), 4, enmRoundType.ROUND_DOWN)
                    Dim W29 As Decimal = _commonHelper.Round(If(R23 = 0, 0, R29 / R23), 4, enmRoundType.ROUND_DOWN)
                    Dim W30 As Decimal = _commonHelper.Round(If(R23 = 0, 0, R30 / R23), 4, enmRoundType.ROUND_DOWN)
                    Dim W31 As Decimal = _commonHelper.Round(If(R23 = 0, 0, R31 / R23), 4, enmRoundType.ROUND_DOWN)
                    Dim W32 As Decimal = _commonHelper.Round(If(R23 = 0, 0, R32 / R23), 4, enmRoundType.ROUND_DOWN)
                    Dim W33 As Decimal = _commonHelper.Round(If(R23 = 0, 0, R33 / R23), 4, enmRoundType.ROUND_DOWN)
                    Dim W34 As Decimal = _commonHelper.Round(If(R23 = 0, 0, R34 / R23), 4, enmRoundType.ROUND_DOWN)

                    ' W3 is the share left after W27 to W34 and R4 to R12. W26 is left out because
                    ' W3 may take its place. For example, W27 = 0.6 with the other W zero and R4
                    ' to R12 summing to 0.1 gives W3 = 0.3.
                    Dim W3 As Decimal = 1 - (W27 + W28 + W29 + W30 + W31 + W32 + W33 + W34 + R4 + R5 + R6 + R7 + R8 + R9 + R10 + R11 + R12)

                    ' R36 to R44 are plain copies of W27 to W34.
                    Dim R36 As Decimal = W27
                    Dim R37 As Decimal = W28
                    Dim R38 As Decimal = W29
                    Dim R39 As Decimal = W30
                    Dim R40 As Decimal = W31
                    Dim R41 As Decimal = W32
                    Dim R42 As Decimal = W33
                    Dim R44 As Decimal = W34

                    ' W25 becomes H204201. It is 0 when R23 is zero, the remainder W3 when R0 and
                    ' R1 are both zero, and W26 otherwise. For example, with R0 = R1 = 0, R26 =
                    ' 200 and R23 = 1000, W25 is 0.3 from the W3 example rather than W26 = 0.2.
                    Dim W25 As Decimal = If(R23 = 0, 0, If(R0 = 0 And R1 = 0, W3, W26))
                    ' Since R36 to R44 copy W27 to W34, both inner branches give the same value.
                    ' W45 to W52 therefore match W27 to W34 whenever R23 is nonzero.
                    Dim W45 As Decimal = If(R23 = 0, 0, If(R0 = 0 And R1 = 0, R36, W27))
                    Dim W46 As Decimal = If(R23 = 0, 0, If(R0 = 0 And R1 = 0, R37, W28))
                    Dim W47 As Decimal = If(R23 = 0, 0, If(R0 = 0 And R1 = 0, R38, W29))
                    Dim W48 As Decimal = If(R23 = 0, 0, If(R0 = 0 And R1 = 0, R39, W30))
                    Dim W49 As Decimal = If(R23 = 0, 0, If(R0 = 0 And R1 = 0, R40, W31))
                    Dim W50 As Decimal = If(R23 = 0, 0, If(R0 = 0 And R1 = 0, R41, W32))
                    Dim W51 As Decimal = If(R23 = 0, 0, If(R0 = 0 And R1 = 0, R42, W33))
                    Dim W52 As Decimal = If(R23 = 0, 0, If(R0 = 0 And R1 = 0, R44, W34))

                    ' W53 to W61 turn each ratio into a whole-unit share of R3, cut down. A zero
                    ' ratio falls back to the stored amount. For example, R3 = 5000 and W45 = 0.6
                    ' give W54 = 3000, while W45 = 0 makes W54 equal R27. When R23 is zero, every
                    ' ratio is zero, so all nine amounts are R26 to R34.
                    Dim W53 As Decimal = _commonHelper.Round(If(W25 = 0, R26, R3 * W25), 0, enmRoundType.ROUND_DOWN)
                    Dim W54 As Decimal = _commonHelper.Round(If(W45 = 0, R27, R3 * W45), 0, enmRoundType.ROUND_DOWN)
                    Dim W55 As Decimal = _commonHelper.Round(If(W46 = 0, R28, R3 * W46), 0, enmRoundType.ROUND_DOWN)
                    Dim W56 As Decimal = _commonHelper.Round(If(W47 = 0, R29, R3 * W47), 0, enmRoundType.ROUND_DOWN)
                    Dim W57 As Decimal = _commonHelper.Round(If(W48 = 0, R30, R3 * W48), 0, enmRoundType.ROUND_DOWN)
                    Dim W58 As Decimal = _commonHelper.Round(If(W49 = 0, R31, R3 * W49), 0, enmRoundType.ROUND_DOWN)
                    Dim W59 As Decimal = _commonHelper.Round(If(W50 = 0, R32, R3 * W50), 0, enmRoundType.ROUND_DOWN)
                    Dim W60 As Decimal = _commonHelper.Round(If(W51 = 0, R33, R3 * W51), 0, enmRoundType.ROUND_DOWN)
                    Dim W61 As Decimal = _commonHelper.Round(If(W52 = 0, R34, R3 * W52), 0, enmRoundType.ROUND_DOWN)

                    ' W35 is the part of R3 not covered by W54 to W61 and R13 to R21. Using it in
                    ' place of W53 makes the nine amounts plus R13 to R21 add back to R3. For
                    ' example, R3 = 5000, W54 = 3000 and R13 to R21 summing to 400 give W35 =
                    ' 1600.
                    Dim W35 As Decimal = R3 - (W54 + W55 + W56 + W57 + W58 + W59 + W60 + W61 + R13 + R14 + R15 + R16 + R17 + R18 + R19 + R20 + R21)

                    Dim W62 As Decimal = W54
                    Dim W63 As Decimal = W55
                    Dim W64 As Decimal = W56
                    Dim W65 As Decimal = W57
                    Dim W66 As Decimal = W58
                    Dim W67 As Decimal = W59
                    Dim W68 As Decimal = W60
                    Dim W69 As Decimal = W61

                    ' Only W36 depends on the case: it takes the remainder W35 when R0 and R1 are
                    ' both zero, and the proportional W53 otherwise. W37 to W44 equal W54 to W61
                    ' either way. These nine amounts become H204301 to H204309.
                    Dim W36 As Decimal = If(R0 = 0 And R1 = 0, W35, W53)
                    Dim W37 As Decimal = If(R0 = 0 And R1 = 0, W62, W54)
                    Dim W38 As Decimal = If(R0 = 0 And R1 = 0, W63, W55)
                    Dim W39 As Decimal = If(R0 = 0 And R1 = 0, W64, W56)
                    Dim W40 As Decimal = If(R0 = 0 And R1 = 0, W65, W57)
                    Dim W41 As Decimal = If(R0 = 0 And R1 = 0, W66, W58)
                    Dim W42 As Decimal = If(R0 = 0 And R1 = 0, W67, W59)
                    Dim W43 As Decimal = If(R0 = 0 And R1 = 0, W68, W60)
                    Dim W44 As Decimal = If(R0 = 0 And R1 = 0, W69, W61)

                    ' Each product multiplies an amount by its R50 to R58 factor and cuts the
                    ' result to whole units. For example, W37 = 3000 and R51 = 0.5 give R65 =
                    ' 1500.
                    Dim R64 As Decimal = _commonHelper.Round(W36 * R50, 0, enmRoundType.ROUND_DOWN)
                    Dim R65 As Decimal = _commonHelper.Round(W37 * R51, 0, enmRoundType.ROUND_DOWN)
                    Dim R66 As Decimal = _commonHelper.Round(W38 * R52, 0, enmRoundType.ROUND_DOWN)
                    Dim R67 As Decimal = _commonHelper.Round(W39 * R53, 0, enmRoundType.ROUND_DOWN)
                    Dim R68 As Decimal = _commonHelper.Round(W40 * R54, 0, enmRoundType.ROUND_DOWN)
                    Dim R69 As Decimal = _commonHelper.Round(W41 * R55, 0, enmRoundType.ROUND_DOWN)
                    Dim R70 As Decimal = _commonHelper.Round(W42 * R56, 0, enmRoundType.ROUND_DOWN)
                    Dim R71 As Decimal = _commonHelper.Round(W43 * R57, 0, enmRoundType.ROUND_DOWN)
                    Dim R72 As Decimal = _commonHelper.Round(W44 * R58, 0, enmRoundType.ROUND_DOWN)

                    ' R63 totals the nine amounts and is stored in H2173. It is also subtracted
                    ' from R3 in R25 and R35.
                    Dim R63 As Decimal = W36 + W37 + W38 + W39 + W40 + W41 + W42 + W43 + W44

                    ' R59 and R60 are the H2173 and H2177 totals held in HENY08011A. R59 is
                    ' subtracted from R3 in R25 and R35, and R60 only adds into H2187.
                    Dim R59 As Decimal = Refer2("HENY08011A", "H2173",
                     "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")

                    Dim R60 As Decimal = Refer2("HENY08011A", "H2177",
                        "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")

                    ' R61 totals the nine cut-down products and is stored in H2177.
                    Dim R61 As Decimal = R64 + R65 + R66 + R67 + R68 + R69 + R70 + R71 + R72

                    ' R24 becomes H2032 and is cut to four decimals. When R0 is nonzero, it is
                    ' R1's share of R23, so R1 = 300 with R23 = 1000 gives 0.3. When only R0 is
                    ' zero, it is 1 minus the nine written ratios and R4 to R12. When both are
                    ' zero, it is 0.
                    Dim R24 As Decimal = _commonHelper.Round(If(R0 = 0, If(R1 = 0, 0, 1 - (W25 + W45 + W46 + W47 + W48 + W49 + W50 + W51 + W52) - (R4 + R5 + R6 + R7 + R8 + R9 + R10 + R11 + R12)), If(R23 = 0, 0, R1 / R23)), 4, enmRoundType.ROUND_DOWN)
                    ' R25 becomes H2033. When R0 is nonzero, it is R3 × R24, cut to whole units,
                    ' so 5000 × 0.3 gives 1500; if R24 came out zero, it is R1 instead. When only
                    ' R0 is zero, it is R3 minus R63 and R59. When both are zero, it is 0.
                    Dim R25 As Decimal = _commonHelper.Round(If(R0 = 0, If(R1 = 0, 0, R3 - R63 - R59), If(R24 = 0, R1, R3 * R24)), 0, enmRoundType.ROUND_DOWN)

                    ' R35 becomes H2023 and takes the part of R3 left after R25, R63 and R59, but
                    ' only when R0 is nonzero. For example, 5000 − 1500 − 3000 − 200 = 300.
                    Dim R35 As Decimal = If(R0 = 0, 0, R3 - R25 - R63 - R59)

                    ' NENDO, TCD, HCD, DIV and CHKKEY are rewritten with the values just read, so
                    ' only the computed columns change content. PKSEQ alone picks the row.
                    strSQL = "UPDATE HENY08011 SET "
                    strSQL += " NENDO =  '" & dr("tb1_NENDO") & "'"
                    strSQL += ",TCD =  " & dr("tb1_TCD")
                    strSQL += ",HCD =  " & dr("tb1_HCD")

                    strSQL += ",DIV =  " & dr("tb1_DIV")
                    ' Single quotes inside CHKKEY are doubled so the value stays inside its SQL
                    ' string literal.
                    strSQL += ",CHKKEY =  '" & dr("tb1_CHKKEY").ToString.Replace("'", "''") & "'"

                    strSQL += ",H2021 =  " & R0
                    ' H2022 is computed inline and left unrounded. When R0 is nonzero, it is 1
                    ' minus R24, W25, W45 to W52 and R4 to R12. When R0 is zero, it is 0.
                    strSQL += ",H2022 =  " & If(R0 = 0, 0, 1 - R24 - (W25 + W45 + W46 + W47 + W48 + W49 + W50 + W51 + W52) - (R4 + R5 + R6 + R7 + R8 + R9 + R10 + R11 + R12))
                    strSQL += ",H2023 =  " & R35
                    strSQL += ",H2031 =  " & R1
                    strSQL += ",H2032 =  " & R24
                    strSQL += ",H2033 =  " & R25
                    strSQL += ",H204101 =  " & R26
                    strSQL += ",H204102 =  " & R27
                    strSQL += ",H204103 =  " & R28
                    strSQL += ",H204104 =  " & R29
                    strSQL += ",H204105 =  " & R30
                    strSQL += ",H204106 =  " & R31
                    strSQL += ",H204107 =  " & R32
                    strSQL += ",H204108 =  " & R33
                    strSQL += ",H204109 =  " & R34
                    ' H204201 to H204209 receive the ratios, H204301 to H204309 the amounts and
                    ' H204701 to H204709 the products from the steps above.
                    strSQL += ",H204201 =  " & W25
                    strSQL += ",H204202 =  " & W45
                    strSQL += ",H204203 =  " & W46
                    strSQL += ",H204204 =  " & W47
                    strSQL += ",H204205 =  " & W48
                    strSQL += ",H204206 =  " & W49
                    strSQL += ",H204207 =  " & W50
                    strSQL += ",H204208 =  " & W51
                    strSQL += ",H204209 =  " & W52
                    strSQL += ",H204301 =  " & W36
                    strSQL += ",H204302 =  " & W37
                    strSQL += ",H204303 =  " & W38
                    strSQL += ",H204304 =  " & W39
                    strSQL += ",H204305 =  " & W40
                    strSQL += ",H204306 =  " & W41
                    strSQL += ",H204307 =  " & W42
                    strSQL += ",H204308 =  " & W43
                    strSQL += ",H204309 =  " & W44
                    strSQL += ",H204601 =  " & R50
                    strSQL += ",H204602 =  " & R51
                    strSQL += ",H204603 =  " & R52
                    strSQL += ",H204604 =  " & R53
                    strSQL += ",H204605 =  " & R54
                    strSQL += ",H204606 =  " & R55
                    strSQL += ",H204607 =  " & R56
                    strSQL += ",H204608 =  " & R57
                    strSQL += ",H204609 =  " & R58
                    strSQL += ",H204701 =  " & R64
                    strSQL += ",H204702 =  " & R65
                    strSQL += ",H204703 =  " & R66
                    strSQL += ",H204704 =  " & R67
                    strSQL += ",H204705 =  " & R68
                    strSQL += ",H204706 =  " & R69
                    strSQL += ",H204707 =  " & R70
                    strSQL += ",H204708 =  " & R71
                    strSQL += ",H204709 =  " & R72
                    ' H2171 receives R2, the sum of this row's own nine stored amounts, and H2181
                    ' further down receives the denominator R23.
                    strSQL += ",H2171 =  " & R2
                    strSQL += ",H2173 =  " & R63
                    strSQL += ",H2177 =  " & R61
                    strSQL += ",H2181 =  " & R23
                    strSQL += ",H2183 =  " & R3
                    ' H2187 adds R35, R25, R61 and R60. The sum is formed before it is joined to
                    ' the text, because + binds more tightly than &.
                    strSQL += ",H2187 =  " & R35 + R25 + R61 + R60
                    strSQL += " where PKSEQ = " & dr("tb1_PKSEQ") & ";"
                    ' One UPDATE is sent per reader row. If it fails, the loop stops and control
                    ' passes to the Catch.
                    _database.ExecuteSql(strSQL)

                Loop

            Else
                'なにもなし
            End If

            ' ret is set only after every row has been processed, so True means the loop ran to
            ' its end.
            ret = True
        Catch ex As Exception
            ' The method name is prefixed to the message and the original exception is kept as the
            ' inner exception.
            Throw New Exception("H0701更23 " & ex.Message, ex)
        Finally
            ' The reader is disposed whether the method succeeds or fails. It is still Nothing if
            ' ExecuteSql2 itself threw.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try

        Return ret

    End Function


End Class
