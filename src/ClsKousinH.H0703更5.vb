' Recalculates derived totals, ratios and split amounts for the HENY08032 rows of one fiscal year
' and prefecture, then writes them back to each row. The one function reads the matching rows
' through _database.ExecuteSql2 and, for each row, fetches more figures from HENY08031, HENY08012
' and HENY08022 with Refer2, keyed on that row's NENDO, TCD and HCD. It combines these with the
' row's own columns and issues one UPDATE per row, keyed on PKSEQ. It relies on the class state
' FiscalYear, PrefectureNumber, InsurerNumber, _database and _commonHelper, and rethrows any
' failure with the method name prefixed.
Imports System.Data.Odbc

Partial Public Class ClsKousinH

    '更新処理
    ''' <summary>
    ''' H0703更5
    ''' </summary>
    Public Function H0703更5(ByVal gikbn1 As Integer) As Boolean

        ' SqlString holds the single select that drives the loop, while Sqlcmd is rebuilt from
        ' scratch for every row read.
        Dim SqlString As String
        Dim Sqlcmd As String

        ' Starting dr at Nothing lets the Finally block tell whether ExecuteSql2 ever returned a
        ' reader before disposing it.
        Dim dr As OdbcDataReader = Nothing

        ' Stays False until the whole loop finishes, but every exception is rethrown, so whenever
        ' the method returns at all it returns True.
        Dim rtn As Boolean = False

        ' E, F and G values are looked up in HENY08031 for each row, while the H values come from
        ' the row's own H318x columns.
        Dim E5 As Decimal
        Dim E7 As Decimal
        Dim E8 As Decimal
        Dim E10 As Decimal
        Dim E12 As Decimal
        Dim E14 As Decimal
        Dim F5 As Decimal
        Dim F7 As Decimal
        Dim F8 As Decimal
        Dim F10 As Decimal
        Dim F12 As Decimal
        Dim F14 As Decimal
        Dim G5 As Decimal
        Dim G7 As Decimal
        Dim G8 As Decimal
        Dim H5 As Decimal
        Dim H7 As Decimal
        Dim H8 As Decimal
        Dim H10 As Decimal
        Dim H12 As Decimal
        Dim H14 As Decimal

        ' O4 through O11 and R7 come from the row's H418x columns, while R10 and the U values are
        ' sums of two lookups in HENY08012 and HENY08022.
        Dim O4 As Decimal
        Dim O5 As Decimal
        Dim O7 As Decimal
        Dim O10 As Decimal
        Dim O11 As Decimal
        Dim R7 As Decimal
        Dim R10 As Decimal
        Dim U7 As Decimal
        Dim U10 As Decimal
        Dim U11 As Decimal

        ' Each Y/Z pair is read from the row's H52xx to H543x columns and feeds the ratio and
        ' split steps below.
        Dim Y6 As Decimal
        Dim Z6 As Decimal
        Dim Y8 As Decimal
        Dim Z8 As Decimal
        Dim Y9 As Decimal
        Dim Z9 As Decimal
        Dim Y12 As Decimal
        Dim Z12 As Decimal

        Dim Y7 As Decimal
        Dim Z7 As Decimal
        Dim Y10 As Decimal
        Dim Z10 As Decimal
        Dim Y13 As Decimal
        Dim Z13 As Decimal
        Dim Y15 As Decimal
        Dim Z15 As Decimal

        ' The AD totals are written back and also serve as numerators of the three-decimal ratios
        ' in the UPDATE.
        Dim AD8 As Decimal
        Dim AD9 As Decimal
        Dim AD12 As Decimal

        ' The AA values are ratios truncated to 12 decimals and are used to scale the Y/Z pairs.
        Dim AA8 As Decimal
        Dim AA12 As Decimal
        Dim AA13 As Decimal
        Dim AA15 As Decimal

        ' AB and AC hold the scaled parts of a Y/Z pair, and AE and AF hold what is left over, so
        ' each pair is split without losing units.
        Dim AB6 As Decimal
        Dim AC6 As Decimal
        Dim AD6 As Decimal
        Dim AE6 As Decimal
        Dim AF6 As Decimal

        Dim AB9 As Decimal
        Dim AC9 As Decimal
        Dim AE9 As Decimal
        Dim AF9 As Decimal

        Dim AB7 As Decimal
        Dim AC7 As Decimal
        Dim AE7 As Decimal
        Dim AF7 As Decimal

        Dim AB10 As Decimal
        Dim AC10 As Decimal
        Dim AE10 As Decimal
        Dim AF10 As Decimal

        ' The select lists every column of interest, but the loop reads only the key columns and
        ' some of the H3xxx, H4xxx and H5xxx columns.
        SqlString = "select "
        SqlString &= " tb1.PKSEQ as tb1_PKSEQ"
        SqlString &= ",tb1.NENDO as tb1_NENDO"
        SqlString &= ",tb1.TUKI as tb1_TUKI"
        SqlString &= ",tb1.TCD as tb1_TCD"
        SqlString &= ",tb1.HCD as tb1_HCD"
        SqlString &= ",tb1.DIV as tb1_DIV"
        SqlString &= ",tb1.CHKKEY as tb1_CHKKEY"
        SqlString &= ",tb1.H3181 as tb1_H3181"
        SqlString &= ",tb1.H3183 as tb1_H3183"
        SqlString &= ",tb1.H3184 as tb1_H3184"
        SqlString &= ",tb1.H3187 as tb1_H3187"
        SqlString &= ",tb1.H3188 as tb1_H3188"
        SqlString &= ",tb1.H3189 as tb1_H3189"
        SqlString &= ",tb1.H4181 as tb1_H4181"
        SqlString &= ",tb1.H4183 as tb1_H4183"
        SqlString &= ",tb1.H4184 as tb1_H4184"
        SqlString &= ",tb1.H4187 as tb1_H4187"
        SqlString &= ",tb1.H4188 as tb1_H4188"
        SqlString &= ",tb1.H4189 as tb1_H4189"
        SqlString &= ",tb1.H4201 as tb1_H4201"
        SqlString &= ",tb1.H4203 as tb1_H4203"
        SqlString &= ",tb1.H4204 as tb1_H4204"
        SqlString &= ",tb1.H4205 as tb1_H4205"
        SqlString &= ",tb1.H4207 as tb1_H4207"
        SqlString &= ",tb1.H4208 as tb1_H4208"
        SqlString &= ",tb1.H4209 as tb1_H4209"
        SqlString &= ",tb1.H4210 as tb1_H4210"
        SqlString &= ",tb1.H4211 as tb1_H4211"
        SqlString &= ",tb1.H1191 as tb1_H1191"
        SqlString &= ",tb1.H2191 as tb1_H2191"
        SqlString &= ",tb1.H3191 as tb1_H3191"
        SqlString &= ",tb1.H4191 as tb1_H4191"
        SqlString &= ",tb1.H5191 as tb1_H5191"
        SqlString &= ",tb1.H5251 as tb1_H5251"
        SqlString &= ",tb1.H5252 as tb1_H5252"
        SqlString &= ",tb1.H5254 as tb1_H5254"
        SqlString &= ",tb1.H5261 as tb1_H5261"
        SqlString &= ",tb1.H5262 as tb1_H5262"
        SqlString &= ",tb1.H5264 as tb1_H5264"
        SqlString &= ",tb1.H5271 as tb1_H5271"
        SqlString &= ",tb1.H5272 as tb1_H5272"
        SqlString &= ",tb1.H5274 as tb1_H5274"
        SqlString &= ",tb1.H5281 as tb1_H5281"
        SqlString &= ",tb1.H5282 as tb1_H5282"
        SqlString &= ",tb1.H5283 as tb1_H5283"
        SqlString &= ",tb1.H5291 as tb1_H5291"
        SqlString &= ",tb1.H5292 as tb1_H5292"
        SqlString &= ",tb1.H5294 as tb1_H5294"
        SqlString &= ",tb1.H5311 as tb1_H5311"
        SqlString &= ",tb1.H5312 as tb1_H5312"
        SqlString &= ",tb1.H5314 as tb1_H5314"
        SqlString &= ",tb1.H5321 as tb1_H5321"
        SqlString &= ",tb1.H5322 as tb1_H5322"
        SqlString &= ",tb1.H5323 as tb1_H5323"
        SqlString &= ",tb1.H5361 as tb1_H5361"
        SqlString &= ",tb1.H5362 as tb1_H5362"
        SqlString &= ",tb1.H5363 as tb1_H5363"
        SqlString &= ",tb1.H5371 as tb1_H5371"
        SqlString &= ",tb1.H5372 as tb1_H5372"
        SqlString &= ",tb1.H5373 as tb1_H5373"
        SqlString &= ",tb1.H5381 as tb1_H5381"
        SqlString &= ",tb1.H5382 as tb1_H5382"
        SqlString &= ",tb1.H5383 as tb1_H5383"
        SqlString &= ",tb1.H5391 as tb1_H5391"
        SqlString &= ",tb1.H5392 as tb1_H5392"
        SqlString &= ",tb1.H5393 as tb1_H5393"
        SqlString &= ",tb1.H5401 as tb1_H5401"
        SqlString &= ",tb1.H5402 as tb1_H5402"
        SqlString &= ",tb1.H5403 as tb1_H5403"
        SqlString &= ",tb1.H5411 as tb1_H5411"
        SqlString &= ",tb1.H5412 as tb1_H5412"
        SqlString &= ",tb1.H5413 as tb1_H5413"
        SqlString &= ",tb1.H5421 as tb1_H5421"
        SqlString &= ",tb1.H5422 as tb1_H5422"
        SqlString &= ",tb1.H5423 as tb1_H5423"
        SqlString &= ",tb1.H5424 as tb1_H5424"
        SqlString &= ",tb1.H5431 as tb1_H5431"
        SqlString &= ",tb1.H5432 as tb1_H5432"
        SqlString &= ",tb1.H5433 as tb1_H5433"
        SqlString &= ",tb1.H5441 as tb1_H5441"
        SqlString &= ",tb1.H5442 as tb1_H5442"
        SqlString &= ",tb1.H5444 as tb1_H5444"
        SqlString &= ",tb1.H5452 as tb1_H5452"
        SqlString &= ",tb1.H5454 as tb1_H5454"
        SqlString &= ",tb1.H5462 as tb1_H5462"
        SqlString &= ",tb1.H5464 as tb1_H5464"

        SqlString &= " from HENY08032 as tb1"
        ' FiscalYear is quoted as text, while PrefectureNumber and InsurerNumber are concatenated
        ' unquoted and so must render as numbers.
        SqlString &= "  where tb1.NENDO =  '" & FiscalYear & "'"
        SqlString &= "  and  tb1.TCD =  " & PrefectureNumber.ToString
        ' When gikbn1 is 0, only the row for InsurerNumber matches. When it is 1, every insurer
        ' whose 保険者マスタ row for the same TCD and HCD has SEL = 1 matches. Any other value matches
        ' no row.
        SqlString &= "  and  ((tb1.HCD =  " & InsurerNumber.ToString
        SqlString &= "  and   " & gikbn1.ToString & " = 0)"
        SqlString &= " or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD "
        SqlString &= " and  HCD = tb1.HCD)  = 1 "
        ' The HCD range of 300 to 887 applies to both branches of the condition above.
        SqlString &= " and   " & gikbn1.ToString & "= 1))  and  tb1.HCD between 300 and 887 "

        Try

            ' The reader stays open for the whole loop, while Refer2 and ExecuteSql run further
            ' statements for each row.
            dr = _database.ExecuteSql2(SqlString)

            ' With no matching rows nothing is updated, and the method still reports True.
            If dr.HasRows Then
                While dr.Read

                    '==========================================
                    E5 = Refer2("HENY08031", "H0012", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")

                    ' Each Refer2 call reads one HENY08031 column for the current row's NENDO, TCD
                    ' and HCD, with NENDO quoted and the codes unquoted. E5, E7 and E8 later
                    ' become the divisors for H4205, H4209 and H4211.
                    E7 = Refer2("HENY08031", "H0016", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")

                    E8 = Refer2("HENY08031", "H0023", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")

                    E10 = Refer2("HENY08031", "H1181", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")

                    E12 = Refer2("HENY08031", "H1183", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")

                    E14 = Refer2("HENY08031", "H1184", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")

                    F5 = Refer2("HENY08031", "H1187", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")

                    F7 = Refer2("HENY08031", "H1188", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")

                    F8 = Refer2("HENY08031", "H1189", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")

                    F10 = Refer2("HENY08031", "H2181", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")

                    F12 = Refer2("HENY08031", "H2183", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")

                    F14 = Refer2("HENY08031", "H2184", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")

                    G5 = Refer2("HENY08031", "H2187", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")

                    G7 = Refer2("HENY08031", "H2188", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")

                    G8 = Refer2("HENY08031", "H2189", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")

                    ' CType on a NULL column throws, which aborts the whole run through the Catch
                    ' block below.
                    H5 = CType(dr("tb1_H3181"), Decimal)

                    H7 = CType(dr("tb1_H3183"), Decimal)

                    H8 = CType(dr("tb1_H3184"), Decimal)

                    H10 = CType(dr("tb1_H3187"), Decimal)

                    H12 = CType(dr("tb1_H3188"), Decimal)

                    H14 = CType(dr("tb1_H3189"), Decimal)

                    O4 = CType(dr("tb1_H4181"), Decimal)

                    O5 = CType(dr("tb1_H4183"), Decimal)

                    O7 = CType(dr("tb1_H4184"), Decimal)

                    O10 = CType(dr("tb1_H4187"), Decimal)

                    O11 = CType(dr("tb1_H4188"), Decimal)

                    R7 = CType(dr("tb1_H4189"), Decimal)

                    ' Each U value and R10 adds the same column from HENY08012 and HENY08022. The
                    ' four results are written to H1191 through H4191, and their sum goes to
                    ' H5191.
                    U7 = Refer2("HENY08012", "H1191", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "") + Refer2("HENY08022", "H1191", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")

                    U10 = Refer2("HENY08012", "H2191", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "") + Refer2("HENY08022", "H2191", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")

                    U11 = Refer2("HENY08012", "H3191", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "") + Refer2("HENY08022", "H3191", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")

                    R10 = Refer2("HENY08012", "H4191", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "") + Refer2("HENY08022", "H4191", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")

                    ' These Y/Z columns are inputs only. The UPDATE never writes them back, only
                    ' sums and scaled parts of them.
                    Y6 = CType(dr("tb1_H5271"), Decimal)

                    Z6 = CType(dr("tb1_H5272"), Decimal)

                    Y8 = CType(dr("tb1_H5281"), Decimal)

                    Z8 = CType(dr("tb1_H5282"), Decimal)

                    Y9 = CType(dr("tb1_H5311"), Decimal)

                    Z9 = CType(dr("tb1_H5312"), Decimal)

                    Y12 = CType(dr("tb1_H5321"), Decimal)

                    Z12 = CType(dr("tb1_H5322"), Decimal)

                    Y7 = CType(dr("tb1_H5381"), Decimal)

                    Z7 = CType(dr("tb1_H5382"), Decimal)

                    Y10 = CType(dr("tb1_H5411"), Decimal)

                    Z10 = CType(dr("tb1_H5412"), Decimal)

                    Y13 = CType(dr("tb1_H5421"), Decimal)

                    Z13 = CType(dr("tb1_H5422"), Decimal)

                    Y15 = CType(dr("tb1_H5431"), Decimal)

                    Z15 = CType(dr("tb1_H5432"), Decimal)

                    ' Each AD total adds one E or F value, one F or G value, one H value and one O
                    ' or R value. For example, E14=10, F14=20, H8=30 and O7=40 give AD8=100.
                    AD8 = E14 + F14 + H8 + O7

                    AD9 = F7 + G7 + H12 + O11

                    AD12 = F8 + G8 + H14 + R7

                    ' AA8 is Z8/Y8 truncated to 12 decimals, or 0 when Y8 is 0. For example, Z8=1
                    ' and Y8=3 give 0.333333333333.
                    AA8 = _commonHelper.Round(If(Y8 = 0, 0, Z8 / Y8), 12, enmRoundType.ROUND_DOWN)

                    AA12 = _commonHelper.Round(If(Y12 = 0, 0, Z12 / Y12), 12, enmRoundType.ROUND_DOWN)

                    ' Unlike the other ratios, AA13 is Y13's share of Y13+Z13, and H5424 receives
                    ' its complement. For example, Y13=30 and Z13=70 give 0.3 and 0.7.
                    AA13 = _commonHelper.Round(If(Y13 + Z13 = 0, 0, Y13 / (Y13 + Z13)), 12, enmRoundType.ROUND_DOWN)

                    AA15 = _commonHelper.Round(If(Y15 = 0, 0, Z15 / Y15), 12, enmRoundType.ROUND_DOWN)

                    ' Y9 and Z9 are scaled by AA12 and truncated to whole units. AE9 and AF9 then
                    ' take the remainders, so AB9+AE9 equals Y9 exactly.
                    AB9 = _commonHelper.Round(Y9 * AA12, 0, enmRoundType.ROUND_DOWN)
                    AC9 = _commonHelper.Round(Z9 * AA12, 0, enmRoundType.ROUND_DOWN)

                    AB6 = _commonHelper.Round(Y6 * AA8, 0, enmRoundType.ROUND_DOWN)
                    ' AC6 takes three quarters of Z6*AA8. For example, Z6=1000 and AA8=0.5 give
                    ' 500*3/4 = 375.
                    AC6 = _commonHelper.Round(Z6 * AA8 * 3 / 4, 0, enmRoundType.ROUND_DOWN)

                    ' The remainders are taken after truncation, so no unit is dropped from Y9 or
                    ' Z9.
                    AE9 = Y9 - AB9
                    AF9 = Z9 - AC9

                    AE6 = Y6 - AB6
                    ' AD6 is the remaining quarter of the scaled Z6. Continuing the example, it is
                    ' 500-375 = 125, and AF6 = 1000-375-125 = 500, so AC6+AD6+AF6 always equals
                    ' Z6.
                    AD6 = _commonHelper.Round(Z6 * AA8, 0, enmRoundType.ROUND_DOWN) - AC6
                    AF6 = Z6 - AC6 - AD6

                    ' Both pair 7 and pair 10 are scaled by AA15, which is Z15/Y15. They do not
                    ' use a ratio of their own.
                    AB10 = _commonHelper.Round(Y10 * AA15, 0, enmRoundType.ROUND_DOWN)
                    AC10 = _commonHelper.Round(Z10 * AA15, 0, enmRoundType.ROUND_DOWN)

                    AB7 = _commonHelper.Round(Y7 * AA15, 0, enmRoundType.ROUND_DOWN)
                    AC7 = _commonHelper.Round(Z7 * AA15, 0, enmRoundType.ROUND_DOWN)

                    ' As with pair 9, AB7+AE7 equals Y7 and AC7+AF7 equals Z7 exactly.
                    AE7 = Y7 - AB7
                    AF7 = Z7 - AC7

                    AE10 = Y10 - AB10
                    AF10 = Z10 - AC10

                    ' The values are concatenated into the statement as literals. No parameters
                    ' are used.
                    Sqlcmd = "UPDATE HENY08032 SET "
                    ' H4201, H4203 and H4207 follow the same four-term sum as the AD totals, but
                    ' they are computed inline.
                    Sqlcmd &= " H4201 =  " & E10 + F10 + H5 + O4
                    Sqlcmd &= ",H4203 =  " & E12 + F12 + H7 + O5
                    Sqlcmd &= ",H4204 =  " & AD8
                    ' This is AD8/E5 truncated to 3 decimals, or 0 when E5 is 0. For example,
                    ' AD8=2 and E5=3 store 0.666. H4209 and H4211 repeat this with AD9/E7 and
                    ' AD12/E8.
                    Sqlcmd &= ",H4205 =  " & _commonHelper.Round(If(E5 = 0, 0, AD8 / E5), 3, enmRoundType.ROUND_DOWN)
                    Sqlcmd &= ",H4207 =  " & F5 + G5 + H10 + O10
                    Sqlcmd &= ",H4208 =  " & AD9
                    Sqlcmd &= ",H4209 =  " & _commonHelper.Round(If(E7 = 0, 0, AD9 / E7), 3, enmRoundType.ROUND_DOWN)
                    Sqlcmd &= ",H4210 =  " & AD12
                    Sqlcmd &= ",H4211 =  " & _commonHelper.Round(If(E8 = 0, 0, AD12 / E8), 3, enmRoundType.ROUND_DOWN)
                    Sqlcmd &= ",H1191 =  " & U7
                    Sqlcmd &= ",H2191 =  " & U10
                    Sqlcmd &= ",H3191 =  " & U11
                    Sqlcmd &= ",H4191 =  " & R10
                    ' H5191 is the grand total of the four summed lookups written just above it.
                    Sqlcmd &= ",H5191 =  " & U7 + U10 + U11 + R10
                    Sqlcmd &= ",H5251 =  " & AE6
                    Sqlcmd &= ",H5252 =  " & AF6
                    ' Each group of three columns receives two parts and then their sum, and the
                    ' same pattern repeats for every split pair below.
                    Sqlcmd &= ",H5254 =  " & AE6 + AF6
                    Sqlcmd &= ",H5261 =  " & AB6
                    Sqlcmd &= ",H5262 =  " & AC6
                    Sqlcmd &= ",H5264 =  " & AB6 + AC6
                    ' The Y+Z sums store the full amounts that the parts in the surrounding
                    ' columns were split from.
                    Sqlcmd &= ",H5274 =  " & Y6 + Z6
                    Sqlcmd &= ",H5283 =  " & AA8
                    Sqlcmd &= ",H5291 =  " & AE9
                    Sqlcmd &= ",H5292 =  " & AF9
                    Sqlcmd &= ",H5294 =  " & AE9 + AF9
                    Sqlcmd &= ",H5314 =  " & Y9 + Z9
                    Sqlcmd &= ",H5323 =  " & AA12
                    Sqlcmd &= ",H5361 =  " & AE7
                    Sqlcmd &= ",H5362 =  " & AF7
                    Sqlcmd &= ",H5363 =  " & AE7 + AF7
                    Sqlcmd &= ",H5371 =  " & AB7
                    Sqlcmd &= ",H5372 =  " & AC7
                    Sqlcmd &= ",H5373 =  " & AB7 + AC7
                    Sqlcmd &= ",H5383 =  " & Y7 + Z7
                    Sqlcmd &= ",H5391 =  " & AE10
                    Sqlcmd &= ",H5392 =  " & AF10
                    Sqlcmd &= ",H5393 =  " & AE10 + AF10
                    Sqlcmd &= ",H5401 =  " & AB10
                    Sqlcmd &= ",H5402 =  " & AC10
                    Sqlcmd &= ",H5403 =  " & AB10 + AC10
                    Sqlcmd &= ",H5413 =  " & Y10 + Z10
                    ' H5423 and H5424 always add up to 1.
                    Sqlcmd &= ",H5423 =  " & AA13
                    Sqlcmd &= ",H5424 =  " & 1 - AA13
                    Sqlcmd &= ",H5433 =  " & AA15
                    Sqlcmd &= ",H5441 =  " & AB9
                    Sqlcmd &= ",H5442 =  " & AC9
                    Sqlcmd &= ",H5444 =  " & AB9 + AC9
                    ' H5462 and H5464 both receive the same AD6 value.
                    Sqlcmd &= ",H5462 =  " & AD6
                    Sqlcmd &= ",H5464 =  " & AD6

                    ' PKSEQ ties the update to the row just read, so each iteration changes
                    ' exactly that row.
                    Sqlcmd += " where PKSEQ = " & dr("tb1_PKSEQ") & ";"

                    ' Each row is updated by its own statement. This method starts no transaction
                    ' or rollback, so rows updated before a failure stay as written by it.
                    _database.ExecuteSql(Sqlcmd)

                End While
            End If
            ' This point is reached only after every row has been read and updated without an
            ' exception.
            rtn = True

        Catch ex As Exception
            ' The original exception is kept as the inner exception, and the message is prefixed
            ' with the method name to show where it happened.
            Throw New Exception("H0703更5 " + ex.Message, ex)
        Finally
            ' The reader is disposed whether the loop finished or threw, but only if ExecuteSql2
            ' returned one.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try

        ' Only a completed run reaches this return, so the value returned is True.
        Return rtn
    End Function


End Class
