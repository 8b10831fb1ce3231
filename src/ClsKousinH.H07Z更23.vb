' Recomputes derived amounts on selected rows of HENY08003A and writes each row back with its own
' UPDATE. H07Z更23 selects rows for the class's FiscalYear and PrefectureNumber. Depending on
' gikbn1, it takes either InsurerNumber alone or every HCD flagged in 保険者マスタ. For each row it sums
' the fifteen 2041 values and divides each one by a denominator that adds figures read through
' Refer2 from HENY08003. It then scales those shares by H2213 from the same table and multiplies
' the results by the 2046 factors. The UPDATE also copies H0013 and H0020 from the joined
' HENY08001 and HENY08002 rows and refreshes the H22xx totals, using the class's _database and
' _commonHelper members.
Imports System.Data.Odbc
Imports System.Web
Imports System.Web.HttpContext
Imports System.Web.HttpServerUtility
Imports System.Web.UI
Imports iTextSharp.text
Imports iTextSharp.text.pdf

Partial Public Class ClsKousinH

    ''' <summary>
    ''' H07Z更23
    ''' </summary>
    Function H07Z更23(gikbn1 As Integer) As Boolean

        ' Declared outside the Try so the Finally block can dispose it even when ExecuteSql2 or a
        ' read fails partway through.
        Dim R_Rec As OdbcDataReader = Nothing
        ' Starts as False, but the only other exits are the assignment of True after the loop or a
        ' rethrown exception, so a call that returns normally always returns True, even when no
        ' rows matched.
        H07Z更23 = False

        ' The same variable first holds the select and is later reused for each row's UPDATE text,
        ' which is safe because the select has already been executed by then.
        Dim SQL As String = ""

        ' The select list pulls every column the UPDATE rewrites: the key fields, the eight blocks
        ' of fifteen columns (2041, 2042, 2043, 2044, 2046, 2047, 2048, 2049), the old H22xx
        ' totals, and H0013/H0020 from both joins. The tb1_, tb2_ and tb3_ aliases keep same-named
        ' columns such as H0013 apart, which is why the loop reads by aliased name.
        SQL = "select "
        SQL += " tb1.PKSEQ as tb1_PKSEQ"
        SQL += ",tb1.NENDO as tb1_NENDO"
        SQL += ",tb1.TUKI as tb1_TUKI"
        SQL += ",tb1.TCD as tb1_TCD"
        SQL += ",tb1.HCD as tb1_HCD"
        SQL += ",tb1.DIV as tb1_DIV"
        SQL += ",tb1.CHKKEY as tb1_CHKKEY"
        SQL += ",tb1.H0013 as tb1_H0013"
        SQL += ",tb1.H0020 as tb1_H0020"
        SQL += ",tb1.H204101 as tb1_H204101"
        SQL += ",tb1.H204102 as tb1_H204102"
        SQL += ",tb1.H204103 as tb1_H204103"
        SQL += ",tb1.H204104 as tb1_H204104"
        SQL += ",tb1.H204105 as tb1_H204105"
        SQL += ",tb1.H204106 as tb1_H204106"
        SQL += ",tb1.H204107 as tb1_H204107"
        SQL += ",tb1.H204108 as tb1_H204108"
        SQL += ",tb1.H204109 as tb1_H204109"
        SQL += ",tb1.H204110 as tb1_H204110"
        SQL += ",tb1.H204111 as tb1_H204111"
        SQL += ",tb1.H204112 as tb1_H204112"
        SQL += ",tb1.H204113 as tb1_H204113"
        SQL += ",tb1.H204114 as tb1_H204114"
        SQL += ",tb1.H204115 as tb1_H204115"
        SQL += ",tb1.H204201 as tb1_H204201"
        SQL += ",tb1.H204202 as tb1_H204202"
        SQL += ",tb1.H204203 as tb1_H204203"
        SQL += ",tb1.H204204 as tb1_H204204"
        SQL += ",tb1.H204205 as tb1_H204205"
        SQL += ",tb1.H204206 as tb1_H204206"
        SQL += ",tb1.H204207 as tb1_H204207"
        SQL += ",tb1.H204208 as tb1_H204208"
        SQL += ",tb1.H204209 as tb1_H204209"
        SQL += ",tb1.H204210 as tb1_H204210"
        SQL += ",tb1.H204211 as tb1_H204211"
        SQL += ",tb1.H204212 as tb1_H204212"
        SQL += ",tb1.H204213 as tb1_H204213"
        SQL += ",tb1.H204214 as tb1_H204214"
        SQL += ",tb1.H204215 as tb1_H204215"
        SQL += ",tb1.H204301 as tb1_H204301"
        SQL += ",tb1.H204302 as tb1_H204302"
        SQL += ",tb1.H204303 as tb1_H204303"
        SQL += ",tb1.H204304 as tb1_H204304"
        SQL += ",tb1.H204305 as tb1_H204305"
        SQL += ",tb1.H204306 as tb1_H204306"
        SQL += ",tb1.H204307 as tb1_H204307"
        SQL += ",tb1.H204308 as tb1_H204308"
        SQL += ",tb1.H204309 as tb1_H204309"
        SQL += ",tb1.H204310 as tb1_H204310"
        SQL += ",tb1.H204311 as tb1_H204311"
        SQL += ",tb1.H204312 as tb1_H204312"
        SQL += ",tb1.H204313 as tb1_H204313"
        SQL += ",tb1.H204314 as tb1_H204314"
        SQL += ",tb1.H204315 as tb1_H204315"
        SQL += ",tb1.H204401 as tb1_H204401"
        SQL += ",tb1.H204402 as tb1_H204402"
        SQL += ",tb1.H204403 as tb1_H204403"
        SQL += ",tb1.H204404 as tb1_H204404"
        SQL += ",tb1.H204405 as tb1_H204405"
        SQL += ",tb1.H204406 as tb1_H204406"
        SQL += ",tb1.H204407 as tb1_H204407"
        SQL += ",tb1.H204408 as tb1_H204408"
        SQL += ",tb1.H204409 as tb1_H204409"
        SQL += ",tb1.H204410 as tb1_H204410"
        SQL += ",tb1.H204411 as tb1_H204411"
        SQL += ",tb1.H204412 as tb1_H204412"
        SQL += ",tb1.H204413 as tb1_H204413"
        SQL += ",tb1.H204414 as tb1_H204414"
        SQL += ",tb1.H204415 as tb1_H204415"
        SQL += ",tb1.H204601 as tb1_H204601"
        SQL += ",tb1.H204602 as tb1_H204602"
        SQL += ",tb1.H204603 as tb1_H204603"
        SQL += ",tb1.H204604 as tb1_H204604"
        SQL += ",tb1.H204605 as tb1_H204605"
        SQL += ",tb1.H204606 as tb1_H204606"
        SQL += ",tb1.H204607 as tb1_H204607"
        SQL += ",tb1.H204608 as tb1_H204608"
        SQL += ",tb1.H204609 as tb1_H204609"
        SQL += ",tb1.H204610 as tb1_H204610"
        SQL += ",tb1.H204611 as tb1_H204611"
        SQL += ",tb1.H204612 as tb1_H204612"
        SQL += ",tb1.H204613 as tb1_H204613"
        SQL += ",tb1.H204614 as tb1_H204614"
        SQL += ",tb1.H204615 as tb1_H204615"
        SQL += ",tb1.H204701 as tb1_H204701"
        SQL += ",tb1.H204702 as tb1_H204702"
        SQL += ",tb1.H204703 as tb1_H204703"
        SQL += ",tb1.H204704 as tb1_H204704"
        SQL += ",tb1.H204705 as tb1_H204705"
        SQL += ",tb1.H204706 as tb1_H204706"
        SQL += ",tb1.H204707 as tb1_H204707"
        SQL += ",tb1.H204708 as tb1_H204708"
        SQL += ",tb1.H204709 as tb1_H204709"
        SQL += ",tb1.H204710 as tb1_H204710"
        SQL += ",tb1.H204711 as tb1_H204711"
        SQL += ",tb1.H204712 as tb1_H204712"
        SQL += ",tb1.H204713 as tb1_H204713"
        SQL += ",tb1.H204714 as tb1_H204714"
        SQL += ",tb1.H204715 as tb1_H204715"
        SQL += ",tb1.H204801 as tb1_H204801"
        SQL += ",tb1.H204802 as tb1_H204802"
        SQL += ",tb1.H204803 as tb1_H204803"
        SQL += ",tb1.H204804 as tb1_H204804"
        SQL += ",tb1.H204805 as tb1_H204805"
        SQL += ",tb1.H204806 as tb1_H204806"
        SQL += ",tb1.H204807 as tb1_H204807"
        SQL += ",tb1.H204808 as tb1_H204808"
        SQL += ",tb1.H204809 as tb1_H204809"
        SQL += ",tb1.H204810 as tb1_H204810"
        SQL += ",tb1.H204811 as tb1_H204811"
        SQL += ",tb1.H204812 as tb1_H204812"
        SQL += ",tb1.H204813 as tb1_H204813"
        SQL += ",tb1.H204814 as tb1_H204814"
        SQL += ",tb1.H204815 as tb1_H204815"
        SQL += ",tb1.H204901 as tb1_H204901"
        SQL += ",tb1.H204902 as tb1_H204902"
        SQL += ",tb1.H204903 as tb1_H204903"
        SQL += ",tb1.H204904 as tb1_H204904"
        SQL += ",tb1.H204905 as tb1_H204905"
        SQL += ",tb1.H204906 as tb1_H204906"
        SQL += ",tb1.H204907 as tb1_H204907"
        SQL += ",tb1.H204908 as tb1_H204908"
        SQL += ",tb1.H204909 as tb1_H204909"
        SQL += ",tb1.H204910 as tb1_H204910"
        SQL += ",tb1.H204911 as tb1_H204911"
        SQL += ",tb1.H204912 as tb1_H204912"
        SQL += ",tb1.H204913 as tb1_H204913"
        SQL += ",tb1.H204914 as tb1_H204914"
        SQL += ",tb1.H204915 as tb1_H204915"
        SQL += ",tb1.H2201 as tb1_H2201"
        SQL += ",tb1.H2203 as tb1_H2203"
        SQL += ",tb1.H2204 as tb1_H2204"
        SQL += ",tb1.H2207 as tb1_H2207"
        SQL += ",tb1.H2208 as tb1_H2208"
        SQL += ",tb1.H2209 as tb1_H2209"
        SQL += ",tb2.H0013 as tb2_H0013"
        SQL += ",tb3.H0020 as tb3_H0020"
        ' tb1 is HENY08003A, the table being updated; the figures the shares depend on come from
        ' HENY08003 and are fetched separately for each row through Refer2.
        SQL += " from HENY08003A as tb1"
        ' Left joins keep tb1 rows that have no match in HENY08001 or HENY08002; the joined
        ' columns then come back as DBNull, which the UPDATE turns into Null.
        SQL += " left join HENY08001 as tb2 on tb1.NENDO =  tb2.NENDO and tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD"
        SQL += " left join HENY08002 as tb3 on tb1.NENDO =  tb3.NENDO and tb1.TCD =  tb3.TCD and tb1.HCD =  tb3.HCD"
        ' FiscalYear is embedded as a quoted literal with single quotes doubled, while
        ' PrefectureNumber, InsurerNumber and gikbn1 are embedded as bare numbers.
        SQL += "  where tb1.NENDO =  '" & Replace(FiscalYear, "'", "''") & "'"
        SQL += "  and  tb1.TCD =  " & PrefectureNumber.ToString
        ' gikbn1 is spliced in as a literal so the database picks the branch. With 0, only HCD =
        ' InsurerNumber matches; with 1, only rows whose 保険者マスタ entry for the same TCD and HCD has
        ' SEL = 1. Any other value makes both branches false, so nothing is selected and the
        ' method returns True without updating. Example: gikbn1 = 0 and InsurerNumber = 12 yield
        ' "(tb1.HCD = 12 and 0 = 0) or (... and 0= 1)", leaving only HCD 12.
        SQL += "  and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0)"
        SQL += " or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1"
        SQL += "  and   " & gikbn1.ToString & "= 1))"
        ' The literal 001 is read as the number 1, so this keeps HCD from 1 to 299 inclusive, and
        ' the limit applies in both gikbn1 modes, including the single-insurer one.
        SQL += "  and  tb1.HCD between 001 and 299 "

        Try
            ' The rows are walked forward once through the returned reader, and each one produces
            ' its own UPDATE.
            R_Rec = _database.ExecuteSql2(SQL)
            ' With no rows the loop is skipped and execution goes straight to setting the result
            ' to True.
            If R_Rec.HasRows Then
                ' Each Read advances to the next selected row; all of that row's inputs are held
                ' in locals before any UPDATE text is built.
                Do While R_Rec.Read()
                    ' Each column is converted to Decimal implicitly, and a DBNull in any of them
                    ' cannot convert, so the exception lands in the Catch and stops processing at
                    ' that row. The 2041 block feeds the share calculation. The 2044, 2046, 2048
                    ' and 2049 blocks are written back as read, with 2046 also serving as
                    ' multipliers.
                    Dim N204101 As Decimal = R_Rec("tb1_H204101")
                    Dim N204102 As Decimal = R_Rec("tb1_H204102")
                    Dim N204103 As Decimal = R_Rec("tb1_H204103")
                    Dim N204104 As Decimal = R_Rec("tb1_H204104")
                    Dim N204105 As Decimal = R_Rec("tb1_H204105")
                    Dim N204106 As Decimal = R_Rec("tb1_H204106")
                    Dim N204107 As Decimal = R_Rec("tb1_H204107")
                    Dim N204108 As Decimal = R_Rec("tb1_H204108")
                    Dim N204109 As Decimal = R_Rec("tb1_H204109")
                    Dim N204110 As Decimal = R_Rec("tb1_H204110")
                    Dim N204111 As Decimal = R_Rec("tb1_H204111")
                    Dim N204112 As Decimal = R_Rec("tb1_H204112")
                    Dim N204113 As Decimal = R_Rec("tb1_H204113")
                    Dim N204114 As Decimal = R_Rec("tb1_H204114")
                    Dim N204115 As Decimal = R_Rec("tb1_H204115")
                    Dim N204401 As Decimal = R_Rec("tb1_H204401")
                    Dim N204402 As Decimal = R_Rec("tb1_H204402")
                    Dim N204403 As Decimal = R_Rec("tb1_H204403")
                    Dim N204404 As Decimal = R_Rec("tb1_H204404")
                    Dim N204405 As Decimal = R_Rec("tb1_H204405")
                    Dim N204406 As Decimal = R_Rec("tb1_H204406")
                    Dim N204407 As Decimal = R_Rec("tb1_H204407")
                    Dim N204408 As Decimal = R_Rec("tb1_H204408")
                    Dim N204409 As Decimal = R_Rec("tb1_H204409")
                    Dim N204410 As Decimal = R_Rec("tb1_H204410")
                    Dim N204411 As Decimal = R_Rec("tb1_H204411")
                    Dim N204412 As Decimal = R_Rec("tb1_H204412")
                    Dim N204413 As Decimal = R_Rec("tb1_H204413")
                    Dim N204414 As Decimal = R_Rec("tb1_H204414")
                    Dim N204415 As Decimal = R_Rec("tb1_H204415")
                    Dim N204601 As Decimal = R_Rec("tb1_H204601")
                    Dim N204602 As Decimal = R_Rec("tb1_H204602")
                    Dim N204603 As Decimal = R_Rec("tb1_H204603")
                    Dim N204604 As Decimal = R_Rec("tb1_H204604")
                    Dim N204605 As Decimal = R_Rec("tb1_H204605")
                    Dim N204606 As Decimal = R_Rec("tb1_H204606")
                    Dim N204607 As Decimal = R_Rec("tb1_H204607")
                    Dim N204608 As Decimal = R_Rec("tb1_H204608")
                    Dim N204609 As Decimal = R_Rec("tb1_H204609")
                    Dim N204610 As Decimal = R_Rec("tb1_H204610")
                    Dim N204611 As Decimal = R_Rec("tb1_H204611")
                    Dim N204612 As Decimal = R_Rec("tb1_H204612")
                    Dim N204613 As Decimal = R_Rec("tb1_H204613")
                    Dim N204614 As Decimal = R_Rec("tb1_H204614")
                    Dim N204615 As Decimal = R_Rec("tb1_H204615")
                    Dim N204801 As Decimal = R_Rec("tb1_H204801")
                    Dim N204802 As Decimal = R_Rec("tb1_H204802")
                    Dim N204803 As Decimal = R_Rec("tb1_H204803")
                    Dim N204804 As Decimal = R_Rec("tb1_H204804")
                    Dim N204805 As Decimal = R_Rec("tb1_H204805")
                    Dim N204806 As Decimal = R_Rec("tb1_H204806")
                    Dim N204807 As Decimal = R_Rec("tb1_H204807")
                    Dim N204808 As Decimal = R_Rec("tb1_H204808")
                    Dim N204809 As Decimal = R_Rec("tb1_H204809")
                    Dim N204810 As Decimal = R_Rec("tb1_H204810")
                    Dim N204811 As Decimal = R_Rec("tb1_H204811")
                    Dim N204812 As Decimal = R_Rec("tb1_H204812")
                    Dim N204813 As Decimal = R_Rec("tb1_H204813")
                    Dim N204814 As Decimal = R_Rec("tb1_H204814")
                    Dim N204815 As Decimal = R_Rec("tb1_H204815")
                    Dim N204901 As Decimal = R_Rec("tb1_H204901")
                    Dim N204902 As Decimal = R_Rec("tb1_H204902")
                    Dim N204903 As Decimal = R_Rec("tb1_H204903")
                    Dim N204904 As Decimal = R_Rec("tb1_H204904")
                    Dim N204905 As Decimal = R_Rec("tb1_H204905")
                    Dim N204906 As Decimal = R_Rec("tb1_H204906")
                    Dim N204907 As Decimal = R_Rec("tb1_H204907")
                    Dim N204908 As Decimal = R_Rec("tb1_H204908")
                    Dim N204909 As Decimal = R_Rec("tb1_H204909")
                    Dim N204910 As Decimal = R_Rec("tb1_H204910")
                    Dim N204911 As Decimal = R_Rec("tb1_H204911")
                    Dim N204912 As Decimal = R_Rec("tb1_H204912")
                    Dim N204913 As Decimal = R_Rec("tb1_H204913")
                    Dim N204914 As Decimal = R_Rec("tb1_H204914")
                    Dim N204915 As Decimal = R_Rec("tb1_H204915")

                    ' N2201 is the sum of the fifteen 2041 values; it is stored in H2201 and also
                    ' added into the share denominator below.
                    Dim N2201 As Decimal = N204101 + N204102 + N204103 + N204104 + N204105 + N204106 + N204107 + N204108 + N204109 + N204110 + N204111 + N204112 + N204113 + N204114 + N204115

                    ' The denominator N2221 adds H2021+H2031+H2201 from HENY08003 (not the A
                    ' table) for the same NENDO, TCD and HCD to the freshly computed N2201. The
                    ' filter is built from the current row's values, with NENDO quoted and escaped
                    ' the same way as in the main query.
                    Dim N2221 As Decimal = Refer2("HENY08003", "H2021+H2031+H2201", "NENDO = '" & R_Rec("tb1_NENDO").ToString.Replace("'", "''") & "'" _
                                                  & " And " & "TCD" & " = " & R_Rec("tb1_TCD") _
                                                  & " And " & "HCD" & " = " & R_Rec("tb1_HCD"), "") + N2201

                    ' Each N2042xx is its 2041 value's share of N2221, cut to four decimal places,
                    ' with 0 used instead of dividing when N2221 is 0. Example: N204101 = 300 and
                    ' N2221 = 700 give 0.428571..., stored as 0.4285.
                    Dim N204201 As Decimal = _commonHelper.Round(If(N2221 = 0, 0, N204101 / N2221), 4, enmRoundType.ROUND_DOWN)
                    Dim N204202 As Decimal = _commonHelper.Round(If(N2221 = 0, 0, N204102 / N2221), 4, enmRoundType.ROUND_DOWN)
                    Dim N204203 As Decimal = _commonHelper.Round(If(N2221 = 0, 0, N204103 / N2221), 4, enmRoundType.ROUND_DOWN)
                    Dim N204204 As Decimal = _commonHelper.Round(If(N2221 = 0, 0, N204104 / N2221), 4, enmRoundType.ROUND_DOWN)
                    Dim N204205 As Decimal = _commonHelper.Round(If(N2221 = 0, 0, N204105 / N2221), 4, enmRoundType.ROUND_DOWN)
                    Dim N204206 As Decimal = _commonHelper.Round(If(N2221 = 0, 0, N204106 / N2221), 4, enmRoundType.ROUND_DOWN)
                    Dim N204207 As Decimal = _commonHelper.Round(If(N2221 = 0, 0, N204107 / N2221), 4, enmRoundType.ROUND_DOWN)
                    Dim N204208 As Decimal = _commonHelper.Round(If(N2221 = 0, 0, N204108 / N2221), 4, enmRoundType.ROUND_DOWN)
                    Dim N204209 As Decimal = _commonHelper.Round(If(N2221 = 0, 0, N204109 / N2221), 4, enmRoundType.ROUND_DOWN)
                    Dim N204210 As Decimal = _commonHelper.Round(If(N2221 = 0, 0, N204110 / N2221), 4, enmRoundType.ROUND_DOWN)
                    Dim N204211 As Decimal = _commonHelper.Round(If(N2221 = 0, 0, N204111 / N2221), 4, enmRoundType.ROUND_DOWN)
                    Dim N204212 As Decimal = _commonHelper.Round(If(N2221 = 0, 0, N204112 / N2221), 4, enmRoundType.ROUND_DOWN)
                    Dim N204213 As Decimal = _commonHelper.Round(If(N2221 = 0, 0, N204113 / N2221), 4, enmRoundType.ROUND_DOWN)
                    Dim N204214 As Decimal = _commonHelper.Round(If(N2221 = 0, 0, N204114 / N2221), 4, enmRoundType.ROUND_DOWN)
                    Dim N204215 As Decimal = _commonHelper.Round(If(N2221 = 0, 0, N204115 / N2221), 4, enmRoundType.ROUND_DOWN)

                    ' N2213 is the amount the shares are applied to, read from HENY08003 with the
                    ' same key filter as N2221.
                    Dim N2213 As Decimal = Refer2("HENY08003", "H2213", "NENDO = '" & R_Rec("tb1_NENDO").ToString.Replace("'", "''") & "'" _
                                               & " And " & "TCD" & " = " & R_Rec("tb1_TCD") _
                                               & " And " & "HCD" & " = " & R_Rec("tb1_HCD"), "")

                    ' Each N2043xx is N2213 times its share, cut to a whole number, except that a
                    ' zero share falls back to the raw 2041 value. A share is zero when N2221 is 0
                    ' or when the 2041 value is too small to survive the four-place cut, so such
                    ' items keep their own amount. Example: share 0.4285 with N2213 = 10000 gives
                    ' 4285; with N2221 = 0, N204101 = 300 gives 300.
                    Dim N204301 As Decimal = _commonHelper.Round(If(N204201 = 0, N204101, N2213 * N204201), 0, enmRoundType.ROUND_DOWN)
                    Dim N204302 As Decimal = _commonHelper.Round(If(N204202 = 0, N204102, N2213 * N204202), 0, enmRoundType.ROUND_DOWN)
                    Dim N204303 As Decimal = _commonHelper.Round(If(N204203 = 0, N204103, N2213 * N204203), 0, enmRoundType.ROUND_DOWN)
                    Dim N204304 As Decimal = _commonHelper.Round(If(N204204 = 0, N204104, N2213 * N204204), 0, enmRoundType.ROUND_DOWN)
                    Dim N204305 As Decimal = _commonHelper.Round(If(N204205 = 0, N204105, N2213 * N204205), 0, enmRoundType.ROUND_DOWN)
                    Dim N204306 As Decimal = _commonHelper.Round(If(N204206 = 0, N204106, N2213 * N204206), 0, enmRoundType.ROUND_DOWN)
                    Dim N204307 As Decimal = _commonHelper.Round(If(N204207 = 0, N204107, N2213 * N204207), 0, enmRoundType.ROUND_DOWN)
                    Dim N204308 As Decimal = _commonHelper.Round(If(N204208 = 0, N204108, N2213 * N204208), 0, enmRoundType.ROUND_DOWN)
                    Dim N204309 As Decimal = _commonHelper.Round(If(N204209 = 0, N204109, N2213 * N204209), 0, enmRoundType.ROUND_DOWN)
                    Dim N204310 As Decimal = _commonHelper.Round(If(N204210 = 0, N204110, N2213 * N204210), 0, enmRoundType.ROUND_DOWN)
                    Dim N204311 As Decimal = _commonHelper.Round(If(N204211 = 0, N204111, N2213 * N204211), 0, enmRoundType.ROUND_DOWN)
                    Dim N204312 As Decimal = _commonHelper.Round(If(N204212 = 0, N204112, N2213 * N204212), 0, enmRoundType.ROUND_DOWN)
                    Dim N204313 As Decimal = _commonHelper.Round(If(N204213 = 0, N204113, N2213 * N204213), 0, enmRoundType.ROUND_DOWN)
                    Dim N204314 As Decimal = _commonHelper.Round(If(N204214 = 0, N204114, N2213 * N204214), 0, enmRoundType.ROUND_DOWN)
                    Dim N204315 As Decimal = _commonHelper.Round(If(N204215 = 0, N204115, N2213 * N204215), 0, enmRoundType.ROUND_DOWN)

                    ' Each N2047xx is the matching 2043 amount times its 2046 factor, rounded down
                    ' to a whole number. Example: 4285 × 1.5 = 6427.5 becomes 6427. Because it
                    ' uses the 2043 results, this block has to come after them.
                    Dim N204701 As Decimal = _commonHelper.Round(N204301 * N204601, 0, enmRoundType.ROUND_DOWN)
                    Dim N204702 As Decimal = _commonHelper.Round(N204302 * N204602, 0, enmRoundType.ROUND_DOWN)
                    Dim N204703 As Decimal = _commonHelper.Round(N204303 * N204603, 0, enmRoundType.ROUND_DOWN)
                    Dim N204704 As Decimal = _commonHelper.Round(N204304 * N204604, 0, enmRoundType.ROUND_DOWN)
                    Dim N204705 As Decimal = _commonHelper.Round(N204305 * N204605, 0, enmRoundType.ROUND_DOWN)
                    Dim N204706 As Decimal = _commonHelper.Round(N204306 * N204606, 0, enmRoundType.ROUND_DOWN)
                    Dim N204707 As Decimal = _commonHelper.Round(N204307 * N204607, 0, enmRoundType.ROUND_DOWN)
                    Dim N204708 As Decimal = _commonHelper.Round(N204308 * N204608, 0, enmRoundType.ROUND_DOWN)
                    Dim N204709 As Decimal = _commonHelper.Round(N204309 * N204609, 0, enmRoundType.ROUND_DOWN)
                    Dim N204710 As Decimal = _commonHelper.Round(N204310 * N204610, 0, enmRoundType.ROUND_DOWN)
                    Dim N204711 As Decimal = _commonHelper.Round(N204311 * N204611, 0, enmRoundType.ROUND_DOWN)
                    Dim N204712 As Decimal = _commonHelper.Round(N204312 * N204612, 0, enmRoundType.ROUND_DOWN)
                    Dim N204713 As Decimal = _commonHelper.Round(N204313 * N204613, 0, enmRoundType.ROUND_DOWN)
                    Dim N204714 As Decimal = _commonHelper.Round(N204314 * N204614, 0, enmRoundType.ROUND_DOWN)
                    Dim N204715 As Decimal = _commonHelper.Round(N204315 * N204615, 0, enmRoundType.ROUND_DOWN)

                    ' One UPDATE per selected row, keyed by PKSEQ. NENDO, TCD, HCD, DIV and CHKKEY
                    ' are set back to the values just read, so the row's identity is unchanged.
                    ' Text values are quoted with single quotes doubled, and numbers are appended
                    ' in their default string form.
                    SQL = "UPDATE HENY08003A SET "
                    SQL += " NENDO =  '" & R_Rec("tb1_NENDO").ToString.Replace("'", "''") & "'"
                    SQL += ",TCD =  " & R_Rec("tb1_TCD")
                    SQL += ",HCD =  " & R_Rec("tb1_HCD")
                    SQL += ",DIV =  " & R_Rec("tb1_DIV")
                    SQL += ",CHKKEY =  '" & R_Rec("tb1_CHKKEY").ToString.Replace("'", "''") & "'"
                    ' DBNull here means the left join found no HENY08001 row, or its H0013 is
                    ' null, and the column is then cleared to Null instead of keeping its old
                    ' value.
                    If IsDBNull(R_Rec("tb2_H0013")) Then
                        SQL += ",H0013 = Null"
                    Else
                        SQL += ",H0013 = '" & R_Rec("tb2_H0013").ToString.Replace("'", "''") & "'"
                    End If
                    ' The same rule applies to H0020, taken from the HENY08002 join.
                    If IsDBNull(R_Rec("tb3_H0020")) Then
                        SQL += ",H0020 = Null"
                    Else
                        SQL += ",H0020 = '" & R_Rec("tb3_H0020").ToString.Replace("'", "''") & "'"
                    End If
                    ' The 2041 inputs are written back unchanged, while the 2042 and 2043 blocks
                    ' that follow receive the values recomputed above.
                    SQL += ",H204101 =  " & N204101
                    SQL += ",H204102 =  " & N204102
                    SQL += ",H204103 =  " & N204103
                    SQL += ",H204104 =  " & N204104
                    SQL += ",H204105 =  " & N204105
                    SQL += ",H204106 =  " & N204106
                    SQL += ",H204107 =  " & N204107
                    SQL += ",H204108 =  " & N204108
                    SQL += ",H204109 =  " & N204109
                    SQL += ",H204110 =  " & N204110
                    SQL += ",H204111 =  " & N204111
                    SQL += ",H204112 =  " & N204112
                    SQL += ",H204113 =  " & N204113
                    SQL += ",H204114 =  " & N204114
                    SQL += ",H204115 =  " & N204115
                    SQL += ",H204201 =  " & N204201
                    SQL += ",H204202 =  " & N204202
                    SQL += ",H204203 =  " & N204203
                    SQL += ",H204204 =  " & N204204
                    SQL += ",H204205 =  " & N204205
                    SQL += ",H204206 =  " & N204206
                    SQL += ",H204207 =  " & N204207
                    SQL += ",H204208 =  " & N204208
                    SQL += ",H204209 =  " & N204209
                    SQL += ",H204210 =  " & N204210
                    SQL += ",H204211 =  " & N204211
                    SQL += ",H204212 =  " & N204212
                    SQL += ",H204213 =  " & N204213
                    SQL += ",H204214 =  " & N204214
                    SQL += ",H204215 =  " & N204215
                    SQL += ",H204301 =  " & N204301
                    SQL += ",H204302 =  " & N204302
                    SQL += ",H204303 =  " & N204303
                    SQL += ",H204304 =  " & N204304
                    SQL += ",H204305 =  " & N204305
                    SQL += ",H204306 =  " & N204306
                    SQL += ",H204307 =  " & N204307
                    SQL += ",H204308 =  " & N204308
                    SQL += ",H204309 =  " & N204309
                    SQL += ",H204310 =  " & N204310
                    SQL += ",H204311 =  " & N204311
                    SQL += ",H204312 =  " & N204312
                    SQL += ",H204313 =  " & N204313
                    SQL += ",H204314 =  " & N204314
                    SQL += ",H204315 =  " & N204315
                    ' The 2044 block is only read, so these assignments restore the values already
                    ' stored.
                    SQL += ",H204401 =  " & N204401
                    SQL += ",H204402 =  " & N204402
                    SQL += ",H204403 =  " & N204403
                    SQL += ",H204404 =  " & N204404
                    SQL += ",H204405 =  " & N204405
                    SQL += ",H204406 =  " & N204406
                    SQL += ",H204407 =  " & N204407
                    SQL += ",H204408 =  " & N204408
                    SQL += ",H204409 =  " & N204409
                    SQL += ",H204410 =  " & N204410
                    SQL += ",H204411 =  " & N204411
                    SQL += ",H204412 =  " & N204412
                    SQL += ",H204413 =  " & N204413
                    SQL += ",H204414 =  " & N204414
                    SQL += ",H204415 =  " & N204415
                    ' The 2046 factors are written back as read; they enter the calculation only
                    ' as multipliers for the 2047 block that follows.
                    SQL += ",H204601 =  " & N204601
                    SQL += ",H204602 =  " & N204602
                    SQL += ",H204603 =  " & N204603
                    SQL += ",H204604 =  " & N204604
                    SQL += ",H204605 =  " & N204605
                    SQL += ",H204606 =  " & N204606
                    SQL += ",H204607 =  " & N204607
                    SQL += ",H204608 =  " & N204608
                    SQL += ",H204609 =  " & N204609
                    SQL += ",H204610 =  " & N204610
                    SQL += ",H204611 =  " & N204611
                    SQL += ",H204612 =  " & N204612
                    SQL += ",H204613 =  " & N204613
                    SQL += ",H204614 =  " & N204614
                    SQL += ",H204615 =  " & N204615
                    SQL += ",H204701 =  " & N204701
                    SQL += ",H204702 =  " & N204702
                    SQL += ",H204703 =  " & N204703
                    SQL += ",H204704 =  " & N204704
                    SQL += ",H204705 =  " & N204705
                    SQL += ",H204706 =  " & N204706
                    SQL += ",H204707 =  " & N204707
                    SQL += ",H204708 =  " & N204708
                    SQL += ",H204709 =  " & N204709
                    SQL += ",H204710 =  " & N204710
                    SQL += ",H204711 =  " & N204711
                    SQL += ",H204712 =  " & N204712
                    SQL += ",H204713 =  " & N204713
                    SQL += ",H204714 =  " & N204714
                    SQL += ",H204715 =  " & N204715
                    ' The 2048 and 2049 blocks are likewise unchanged by this method and are
                    ' rewritten only so the statement covers the whole row.
                    SQL += ",H204801 =  " & N204801
                    SQL += ",H204802 =  " & N204802
                    SQL += ",H204803 =  " & N204803
                    SQL += ",H204804 =  " & N204804
                    SQL += ",H204805 =  " & N204805
                    SQL += ",H204806 =  " & N204806
                    SQL += ",H204807 =  " & N204807
                    SQL += ",H204808 =  " & N204808
                    SQL += ",H204809 =  " & N204809
                    SQL += ",H204810 =  " & N204810
                    SQL += ",H204811 =  " & N204811
                    SQL += ",H204812 =  " & N204812
                    SQL += ",H204813 =  " & N204813
                    SQL += ",H204814 =  " & N204814
                    SQL += ",H204815 =  " & N204815
                    SQL += ",H204901 =  " & N204901
                    SQL += ",H204902 =  " & N204902
                    SQL += ",H204903 =  " & N204903
                    SQL += ",H204904 =  " & N204904
                    SQL += ",H204905 =  " & N204905
                    SQL += ",H204906 =  " & N204906
                    SQL += ",H204907 =  " & N204907
                    SQL += ",H204908 =  " & N204908
                    SQL += ",H204909 =  " & N204909
                    SQL += ",H204910 =  " & N204910
                    SQL += ",H204911 =  " & N204911
                    SQL += ",H204912 =  " & N204912
                    SQL += ",H204913 =  " & N204913
                    SQL += ",H204914 =  " & N204914
                    SQL += ",H204915 =  " & N204915
                    ' H2201 takes the 2041 sum computed at the top of the loop; the totals after
                    ' it sum their blocks inline.
                    SQL += ",H2201 =  " & N2201
                    ' Because + binds tighter than & in Visual Basic, the fifteen Decimals are
                    ' added first and only their total is appended. H2203 sums truncated or
                    ' fallback amounts, so it can differ from N2213. Example: shares 0.4285 and
                    ' 0.5714 of 10000 give 4285 + 5714 = 9999.
                    SQL += ",H2203 =  " & N204301 + N204302 + N204303 + N204304 + N204305 + N204306 + N204307 + N204308 + N204309 + N204310 + N204311 + N204312 + N204313 + N204314 + N204315
                    SQL += ",H2204 =  " & N204401 + N204402 + N204403 + N204404 + N204405 + N204406 + N204407 + N204408 + N204409 + N204410 + N204411 + N204412 + N204413 + N204414 + N204415
                    ' H2207 totals the recomputed 2047 amounts, while H2204, H2208 and H2209 are
                    ' refreshed from parts that were only read.
                    SQL += ",H2207 =  " & N204701 + N204702 + N204703 + N204704 + N204705 + N204706 + N204707 + N204708 + N204709 + N204710 + N204711 + N204712 + N204713 + N204714 + N204715
                    SQL += ",H2208 =  " & N204801 + N204802 + N204803 + N204804 + N204805 + N204806 + N204807 + N204808 + N204809 + N204810 + N204811 + N204812 + N204813 + N204814 + N204815
                    SQL += ",H2209 =  " & N204901 + N204902 + N204903 + N204904 + N204905 + N204906 + N204907 + N204908 + N204909 + N204910 + N204911 + N204912 + N204913 + N204914 + N204915
                    ' PKSEQ from the selected row picks the single row to change; the trailing
                    ' semicolon ends the statement text.
                    SQL += " where PKSEQ = " & R_Rec("tb1_PKSEQ") & ";"

                    ' Runs while the select's reader is still open, so each row is written before
                    ' the next one is read.
                    _database.ExecuteSql(SQL)

                Loop
            End If

            ' Reached after every selected row has been updated, or immediately when none matched.
            H07Z更23 = True
        Catch ex As Exception
            ' A failure from the select, a conversion, Refer2 or an UPDATE is rethrown with the
            ' method name prefixed to the message and the original kept as InnerException. Rows
            ' updated before the failure are not undone here.
            Throw New Exception("H07Z更23 " & ex.Message, ex)
        Finally
            ' The reader is disposed whether the loop finished or threw; the Nothing check covers
            ' a failure before ExecuteSql2 returned.
            If R_Rec IsNot Nothing Then
                R_Rec.Dispose()
            End If
        End Try
    End Function

End Class
