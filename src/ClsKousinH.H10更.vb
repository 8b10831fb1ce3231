' Recomputes the derived columns of selected HENY11 rows. A select query picks rows for the
' current fiscal year and prefecture, and either one insurer or every insurer whose 保険者マスタ row has
' SEL = 1. Each row is read and combined with figures fetched through Refer2 from the HENY08 and
' HENY09 tables under the same NENDO, TCD and HCD. The row is then written back with one UPDATE
' matched on PKSEQ. The columns form four parallel groups (H01xx to H04xx) plus an H05xx group
' that totals them, and FiscalYear, PrefectureNumber, InsurerNumber, _database and _commonHelper
' must already be set on the instance.
Imports System.Data.Odbc

Partial Public Class ClsKousinH
    ''' <summary>
    ''' Category 0 limits the run to InsurerNumber, and 1 covers every insurer flagged SEL = 1. Any
    ''' other value makes both branches of the filter false, so no row matches and the method
    ''' returns True without updating anything.
    ''' </summary>
    Public Function H10更(Category As Integer) As Boolean
        ' Declared outside the Try so the Finally block can dispose it. It stays Nothing if
        ' ExecuteSql2 throws, which is why the Finally checks it before disposing.
        Dim dr As OdbcDataReader = Nothing
        ' Every path either reaches the True assignment after the loop or leaves through the
        ' rethrow in Catch, so callers see True or an exception.
        H10更 = False

        Dim SQL As String = "select "

        ' Each column gets a tb1_ alias, and the loop reads the row back only by these alias
        ' names.
        SQL &= " tb1.PKSEQ as tb1_PKSEQ"
        SQL &= ",tb1.NENDO as tb1_NENDO"
        SQL &= ",tb1.TUKI as tb1_TUKI"
        SQL &= ",tb1.TCD as tb1_TCD"
        SQL &= ",tb1.HCD as tb1_HCD"
        SQL &= ",tb1.DIV as tb1_DIV"
        SQL &= ",tb1.CHKKEY as tb1_CHKKEY"
        SQL &= ",tb1.H0051 as tb1_H0051"
        SQL &= ",tb1.H0052 as tb1_H0052"
        SQL &= ",tb1.H0053 as tb1_H0053"
        SQL &= ",tb1.H0061 as tb1_H0061"
        SQL &= ",tb1.H0062 as tb1_H0062"
        SQL &= ",tb1.H0063 as tb1_H0063"
        SQL &= ",tb1.H0071 as tb1_H0071"
        SQL &= ",tb1.H0072 as tb1_H0072"
        SQL &= ",tb1.H0073 as tb1_H0073"
        SQL &= ",tb1.H0081 as tb1_H0081"
        SQL &= ",tb1.H0082 as tb1_H0082"
        SQL &= ",tb1.H0111 as tb1_H0111"
        SQL &= ",tb1.H0112 as tb1_H0112"
        SQL &= ",tb1.H0113 as tb1_H0113"
        SQL &= ",tb1.H0121 as tb1_H0121"
        SQL &= ",tb1.H0122 as tb1_H0122"
        SQL &= ",tb1.H0123 as tb1_H0123"
        SQL &= ",tb1.H0131 as tb1_H0131"
        SQL &= ",tb1.H0132 as tb1_H0132"
        SQL &= ",tb1.H0133 as tb1_H0133"
        SQL &= ",tb1.H0134 as tb1_H0134"
        SQL &= ",tb1.H0135 as tb1_H0135"
        SQL &= ",tb1.H0161 as tb1_H0161"
        SQL &= ",tb1.H0162 as tb1_H0162"
        SQL &= ",tb1.H0211 as tb1_H0211"
        SQL &= ",tb1.H0212 as tb1_H0212"
        SQL &= ",tb1.H0213 as tb1_H0213"
        SQL &= ",tb1.H0221 as tb1_H0221"
        SQL &= ",tb1.H0222 as tb1_H0222"
        SQL &= ",tb1.H0223 as tb1_H0223"
        SQL &= ",tb1.H0231 as tb1_H0231"
        SQL &= ",tb1.H0232 as tb1_H0232"
        SQL &= ",tb1.H0233 as tb1_H0233"
        SQL &= ",tb1.H0234 as tb1_H0234"
        SQL &= ",tb1.H0235 as tb1_H0235"
        SQL &= ",tb1.H0261 as tb1_H0261"
        SQL &= ",tb1.H0262 as tb1_H0262"
        SQL &= ",tb1.H0311 as tb1_H0311"
        SQL &= ",tb1.H0312 as tb1_H0312"
        SQL &= ",tb1.H0313 as tb1_H0313"
        SQL &= ",tb1.H0321 as tb1_H0321"
        SQL &= ",tb1.H0322 as tb1_H0322"
        SQL &= ",tb1.H0323 as tb1_H0323"
        SQL &= ",tb1.H0331 as tb1_H0331"
        SQL &= ",tb1.H0332 as tb1_H0332"
        SQL &= ",tb1.H0333 as tb1_H0333"
        SQL &= ",tb1.H0334 as tb1_H0334"
        SQL &= ",tb1.H0335 as tb1_H0335"
        SQL &= ",tb1.H0361 as tb1_H0361"
        SQL &= ",tb1.H0362 as tb1_H0362"
        SQL &= ",tb1.H0411 as tb1_H0411"
        SQL &= ",tb1.H0412 as tb1_H0412"
        SQL &= ",tb1.H0413 as tb1_H0413"
        SQL &= ",tb1.H0421 as tb1_H0421"
        SQL &= ",tb1.H0422 as tb1_H0422"
        SQL &= ",tb1.H0423 as tb1_H0423"
        SQL &= ",tb1.H0431 as tb1_H0431"
        SQL &= ",tb1.H0432 as tb1_H0432"
        SQL &= ",tb1.H0433 as tb1_H0433"
        SQL &= ",tb1.H0434 as tb1_H0434"
        SQL &= ",tb1.H0435 as tb1_H0435"
        SQL &= ",tb1.H0461 as tb1_H0461"
        SQL &= ",tb1.H0462 as tb1_H0462"
        SQL &= ",tb1.H0511 as tb1_H0511"
        SQL &= ",tb1.H0512 as tb1_H0512"
        SQL &= ",tb1.H0513 as tb1_H0513"
        SQL &= ",tb1.H0521 as tb1_H0521"
        SQL &= ",tb1.H0522 as tb1_H0522"
        SQL &= ",tb1.H0523 as tb1_H0523"
        SQL &= ",tb1.H0531 as tb1_H0531"
        SQL &= ",tb1.H0532 as tb1_H0532"
        SQL &= ",tb1.H0533 as tb1_H0533"
        SQL &= ",tb1.H0534 as tb1_H0534"
        SQL &= ",tb1.H0535 as tb1_H0535"
        SQL &= ",tb1.H0561 as tb1_H0561"
        SQL &= ",tb1.H0562 as tb1_H0562"

        SQL &= " from HENY11 as tb1"

        ' NENDO is compared as quoted text, while TCD and HCD are compared as numbers. All three
        ' values are concatenated straight into the statement.
        SQL &= "  where tb1.NENDO =  '" & FiscalYear & "' "
        SQL &= " and  tb1.TCD =  " & PrefectureNumber.ToString & " "
        ' Example: with Category = 0 and InsurerNumber = 12, only HCD 12 qualifies. With Category
        ' = 1, the insurer number is ignored and the correlated lookup on 保険者マスタ decides each row.
        SQL &= " and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & Category.ToString & " = 0)"
        SQL &= " or ("
        ' The subquery is correlated on tb1.TCD and tb1.HCD, so each candidate row is checked
        ' against its own insurer's SEL flag.
        SQL &= " (select SEL from 保険者マスタ "
        SQL &= "where  TCD = tb1.TCD  and  HCD = tb1.HCD) "
        SQL &= " = 1 "
        SQL &= " and   " & Category.ToString & "= 1))"
        ' The range applies to both Category branches, and 001 is just the number 1. An
        ' InsurerNumber of 300 or more therefore selects nothing, even with Category 0.
        SQL &= " and  tb1.HCD between 001 and 299 "
        Try
            Dim updSql As String = ""

            dr = _database.ExecuteSql2(SQL)

            ' With no matching rows, the loop is skipped and the method still reports success.
            If dr.HasRows = True Then
                While dr.Read = True
                    ' These are the values taken from the current HENY11 row itself. A database
                    ' null here fails the Decimal conversion and surfaces through the Catch.
                    Dim w31kin72 As Decimal = dr("tb1_H0051")
                    Dim w31kin74 As Decimal = dr("tb1_H0052")
                    Dim w31num72 As Decimal = dr("tb1_H0061")
                    Dim w31num74 As Decimal = dr("tb1_H0062")
                    Dim w32num04 As Decimal = dr("tb1_H0081")
                    ' Each Refer2 call fetches one column from another table, filtered on this
                    ' row's NENDO, TCD and HCD. The four groups draw from HENY08001, HENY08002 and
                    ' HENY08003.
                    Dim w42num02 As Decimal = Refer2("HENY08001", "H1217", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim w42kin07 As Decimal = dr("tb1_H0112")
                    Dim w42num07 As Decimal = Refer2("HENY08002", "H1191", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim w43kin06 As Decimal = dr("tb1_H0122")
                    ' The group 1 rate comes from HENY091. It is rounded to five places with
                    ' ROUND_OFF before it multiplies anything, and groups 2 to 4 take theirs from
                    ' HENY0912, HENY0913 and HENY0914 in the same way.
                    Dim w43num05 As Decimal = _commonHelper.Round(Refer2("HENY091", "H0193", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), ""), 5, enmRoundType.ROUND_OFF)
                    Dim w44num02 As Decimal = Refer2("HENY08003", "H1221", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim w45num02 As Decimal = Refer2("HENY08003", "H2217", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim w52kin07 As Decimal = dr("tb1_H0212")
                    Dim w52num07 As Decimal = Refer2("HENY08002", "H2191", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim w53kin06 As Decimal = dr("tb1_H0222")
                    Dim w53num05 As Decimal = _commonHelper.Round(Refer2("HENY0912", "H0193", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), ""), 5, enmRoundType.ROUND_OFF)
                    Dim w54num02 As Decimal = Refer2("HENY08003", "H2221", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim w55num02 As Decimal = Refer2("HENY08002", "H3217", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim w62kin07 As Decimal = dr("tb1_H0312")
                    Dim w62num07 As Decimal = Refer2("HENY08002", "H3191", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim w63kin06 As Decimal = dr("tb1_H0322")
                    Dim w63num05 As Decimal = _commonHelper.Round(Refer2("HENY0913", "H0193", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), ""), 5, enmRoundType.ROUND_OFF)
                    Dim w64num02 As Decimal = Refer2("HENY08003", "H3221", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim w65num02 As Decimal = Refer2("HENY08002", "H4217", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim w72kin07 As Decimal = dr("tb1_H0412")
                    Dim w72num07 As Decimal = Refer2("HENY08002", "H4191", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim w73kin06 As Decimal = dr("tb1_H0422")
                    Dim w73num05 As Decimal = _commonHelper.Round(Refer2("HENY0914", "H0193", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), ""), 5, enmRoundType.ROUND_OFF)
                    Dim w74num02 As Decimal = Refer2("HENY08003", "H4221", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim w75num02 As Decimal = Refer2("HENY08002", "H4307", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    ' The H05xx group's second base is looked up from HENY08002.H5191 rather than
                    ' read from the row.
                    Dim w82kin07 As Decimal = Refer2("HENY08002", "H5191", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")

                    ' These row-level differences become H0053 and H0063, and their sum becomes
                    ' H0073.
                    Dim w44kinR As Decimal = w31kin72 - w31kin74
                    Dim w44numR As Decimal = w31num72 - w31num74

                    ' The group 1 chain works like this. Say w42num02 = 5000 and w42kin07 = 1200,
                    ' giving 3800, and w42num07 = 2000 and w43kin06 = 500, giving 1500. The total
                    ' w44num04 is then 5300, and with a rate of 0.12345 the product is 654.285
                    ' before rounding to zero places with ROUND_DOWN.
                    Dim w44num01 As Decimal = w42num02 - w42kin07
                    Dim w44kin02 As Decimal = w42num07 - w43kin06
                    Dim w44num04 As Decimal = w44num01 + w44kin02
                    Dim w44num03 As Decimal = _commonHelper.Round(w44num04 * w43num05, 0, enmRoundType.ROUND_DOWN)
                    ' This takes 32 percent of the HENY08003 base. For example, 1001 gives 320.32
                    ' before ROUND_DOWN to zero places.
                    Dim w44num06 As Decimal = _commonHelper.Round(w44num02 * 32 / 100, 0, enmRoundType.ROUND_DOWN)

                    ' Group 2 repeats the group 1 pattern. Its first base comes from
                    ' HENY08003.H2217, and its deductions come from the row's H0212 and H0222.
                    Dim w45num01 As Decimal = w45num02 - w52kin07
                    Dim w45num06 As Decimal = w52num07 - w53kin06
                    Dim w45num04 As Decimal = w45num01 + w45num06
                    Dim w45num03 As Decimal = _commonHelper.Round(w45num04 * w53num05, 0, enmRoundType.ROUND_DOWN)
                    ' Here the 32 percent base is w54num02 (HENY08003.H2221), not w45num02.
                    Dim w45num07 As Decimal = _commonHelper.Round(w54num02 * 32 / 100, 0, enmRoundType.ROUND_DOWN)

                    ' Group 3 uses the same pattern with the row's H0312 and H0322 and the
                    ' HENY0913 rate.
                    Dim w55num01 As Decimal = w55num02 - w62kin07
                    Dim w55num06 As Decimal = w62num07 - w63kin06
                    Dim w55num04 As Decimal = w55num01 + w55num06
                    Dim w55num03 As Decimal = _commonHelper.Round(w55num04 * w63num05, 0, enmRoundType.ROUND_DOWN)
                    Dim w55num07 As Decimal = _commonHelper.Round(w64num02 * 32 / 100, 0, enmRoundType.ROUND_DOWN)

                    ' Group 4 uses the same pattern with the row's H0412 and H0422 and the
                    ' HENY0914 rate.
                    Dim w74num01 As Decimal = w65num02 - w72kin07
                    Dim w74num06 As Decimal = w72num07 - w73kin06
                    Dim w74num04 As Decimal = w74num01 + w74num06
                    Dim w74num03 As Decimal = _commonHelper.Round(w74num04 * w73num05, 0, enmRoundType.ROUND_DOWN)
                    Dim w74num07 As Decimal = _commonHelper.Round(w74num02 * 32 / 100, 0, enmRoundType.ROUND_DOWN)

                    ' This sums the first deduction of all four groups. It is written to H0512 and
                    ' subtracted from the HENY08002.H4307 base.
                    Dim w83num155 As Decimal
                    w83num155 = w42kin07 + w52kin07 + w62kin07 + w72kin07
                    Dim w83num02 As Decimal = w75num02 - w83num155

                    ' This sums the second deduction of all four groups. It is written to H0522
                    ' and subtracted from the H5191 base.
                    Dim w83num158 As Decimal
                    w83num158 = w43kin06 + w53kin06 + w63kin06 + w73kin06
                    Dim w83num05 As Decimal = w82kin07 - w83num158

                    Dim w83num06 As Decimal = w83num02 + w83num05
                    ' This totals the four per-group products, each already rounded to zero
                    ' places. The total becomes H0535 and is the numerator of the ratio stored in
                    ' H0534.
                    Dim w83num14 As Decimal = w44num03 + w45num03 + w55num03 + w74num03

                    ' One UPDATE is built per row by concatenating the computed Decimals as text,
                    ' and only the derived columns are assigned.
                    updSql = "UPDATE HENY11 SET "
                    updSql &= " H0053 =  " & w44kinR
                    updSql &= ",H0063 =  " & w44numR

                    ' These store cross sums of the two amount/number pairs read from H0051,
                    ' H0052, H0061 and H0062.
                    updSql &= ",H0071 =  " & w31kin72 + w31num72
                    updSql &= ",H0072 =  " & w31kin74 + w31num74
                    updSql &= ",H0073 =  " & w44kinR + w44numR

                    ' H0082 holds half of H0081. For example, 7 gives 3.5 before rounding to zero
                    ' places with ROUND_DOWN.
                    updSql &= ",H0082 =  " & _commonHelper.Round(w32num04 * 1 / 2, 0, enmRoundType.ROUND_DOWN)

                    ' Columns ending in 1, 2 and 3 within each group hold base, deduction and
                    ' difference. The source row supplies the deduction (H0112), so only base and
                    ' difference are written here.
                    updSql &= ",H0111 =  " & w42num02
                    updSql &= ",H0113 =  " & w44num01
                    updSql &= ",H0121 =  " & w42num07
                    updSql &= ",H0123 =  " & w44kin02

                    ' The Hxx31 to Hxx35 columns of each group hold summed bases, summed
                    ' deductions, net total, rate and product, in that order.
                    updSql &= ",H0131 =  " & w42num02 + w42num07
                    updSql &= ",H0132 =  " & w42kin07 + w43kin06
                    updSql &= ",H0133 =  " & w44num04
                    updSql &= ",H0134 =  " & _commonHelper.Round(w43num05, 5, enmRoundType.ROUND_OFF)
                    updSql &= ",H0135 =  " & _commonHelper.Round(w44num03, 0, enmRoundType.ROUND_DOWN)

                    updSql &= ",H0161 =  " & w44num02
                    updSql &= ",H0162 =  " & _commonHelper.Round(w44num06, 0, enmRoundType.ROUND_DOWN)

                    updSql &= ",H0211 =  " & w45num02
                    updSql &= ",H0213 =  " & w45num01

                    updSql &= ",H0221 =  " & w52num07
                    updSql &= ",H0223 =  " & w45num06

                    updSql &= ",H0231 =  " & w45num02 + w52num07
                    updSql &= ",H0232 =  " & w52kin07 + w53kin06
                    updSql &= ",H0233 =  " & w45num04
                    ' The group 2 rate is rounded again to five places with ROUND_OFF before
                    ' storing, matching H0134, H0334 and H0434.
                    updSql &= ",H0234 =  " & _commonHelper.Round(w53num05, 5, enmRoundType.ROUND_OFF)
                    updSql &= ",H0235 =  " & _commonHelper.Round(w45num03, 0, enmRoundType.ROUND_DOWN)

                    updSql &= ",H0261 =  " & w54num02
                    updSql &= ",H0262 =  " & _commonHelper.Round(w45num07, 0, enmRoundType.ROUND_DOWN)

                    updSql &= ",H0311 =  " & w55num02
                    updSql &= ",H0313 =  " & w55num01

                    updSql &= ",H0321 =  " & w62num07
                    updSql &= ",H0323 =  " & w55num06

                    updSql &= ",H0331 =  " & w55num02 + w62num07
                    updSql &= ",H0332 =  " & w62kin07 + w63kin06
                    updSql &= ",H0333 =  " & w55num04
                    updSql &= ",H0334 =  " & _commonHelper.Round(w63num05, 5, enmRoundType.ROUND_OFF)
                    updSql &= ",H0335 =  " & _commonHelper.Round(w55num03, 0, enmRoundType.ROUND_DOWN)

                    updSql &= ",H0361 =  " & w64num02
                    updSql &= ",H0362 =  " & _commonHelper.Round(w55num07, 0, enmRoundType.ROUND_DOWN)

                    updSql &= ",H0411 =  " & w65num02
                    updSql &= ",H0413 =  " & w74num01

                    updSql &= ",H0421 =  " & w72num07
                    updSql &= ",H0423 =  " & w74num06

                    updSql &= ",H0431 =  " & w65num02 + w72num07
                    updSql &= ",H0432 =  " & w72kin07 + w73kin06
                    updSql &= ",H0433 =  " & w74num04
                    updSql &= ",H0434 =  " & _commonHelper.Round(w73num05, 5, enmRoundType.ROUND_OFF)
                    updSql &= ",H0435 =  " & _commonHelper.Round(w74num03, 0, enmRoundType.ROUND_DOWN)

                    updSql &= ",H0461 =  " & w74num02
                    updSql &= ",H0462 =  " & _commonHelper.Round(w74num07, 0, enmRoundType.ROUND_DOWN)

                    ' The H051x and H052x columns store each overall base, the four-group
                    ' deduction total, and their difference.
                    updSql &= ",H0511 =  " & w75num02
                    updSql &= ",H0512 =  " & w83num155
                    updSql &= ",H0513 =  " & w83num02

                    updSql &= ",H0521 =  " & w82kin07
                    updSql &= ",H0522 =  " & w83num158
                    updSql &= ",H0523 =  " & w83num05

                    ' H0531 to H0533 combine the two overall sets into summed bases, summed
                    ' deductions and the net total w83num06.
                    updSql &= ",H0531 =  " & w75num02 + w82kin07
                    updSql &= ",H0532 =  " & w83num155 + w83num158
                    updSql &= ",H0533 =  " & w83num06

                    ' The zero check keeps a zero net total from dividing by zero and stores 0
                    ' instead. Otherwise, for example, 250 / 1000 gives 0.25, rounded to four
                    ' places with ROUND_DOWN.
                    updSql &= ",H0534 =  " & _commonHelper.Round(If(w83num06 = 0, 0, w83num14 / w83num06), 4, enmRoundType.ROUND_DOWN)
                    updSql &= ",H0535 =  " & w83num14
                    ' These are the four 32 percent bases and the four 32 percent results, each
                    ' summed across the groups.
                    updSql &= ",H0561 =  " & w44num02 + w54num02 + w64num02 + w74num02
                    updSql &= ",H0562 =  " & w44num06 + w45num07 + w55num07 + w74num07
                    ' PKSEQ from the current row identifies exactly which HENY11 row receives the
                    ' new values.
                    updSql += " where PKSEQ = " & dr("tb1_PKSEQ") & ";"

                    ' Each update runs immediately while the reader is still positioned on the
                    ' row, so rows are updated one at a time as they are read.
                    _database.ExecuteSql(updSql)
                End While
            End If

            H10更 = True
        Catch ex As Exception
            ' The method name is added as a prefix to the message, and the original exception is
            ' kept as the inner exception.
            Throw New Exception("H10更 " & ex.Message, ex)
        Finally
            ' The reader is disposed on success and on failure alike, including when the loop
            ' stops partway through.
            If dr IsNot Nothing Then dr.Dispose()
        End Try
    End Function

End Class
