' Recomputes the derived ratio, allocation and total columns of the HENY08001 rows selected for
' the current FiscalYear and PrefectureNumber, then writes each row back with its own UPDATE keyed
' on PKSEQ. A single select opens a reader. For each row, Refer2 reads two combined values from
' HENY091 and one value from HENY071 for the same NENDO, TCD and HCD. Those values and the row's
' fifteen H1041xx amounts form a base, from which the code derives fifteen ratios, fifteen shares
' of H1213, fifteen products with the H1046xx factors, and the H12xx sums. Rounding leftovers go
' to one column, chosen by which of H0111 and H0311 are nonzero.
Imports System.Data.Odbc

Partial Public Class ClsKousinH


    ''' <summary>
    ''' Category sets the selection mode. With 0, only the HCD in InsurerNumber is processed. With
    ''' 1, every HCD whose 保険者マスタ row has SEL = 1 is processed. Any other value matches no rows. The
    ''' method returns True once every selected row has been updated, including when none match. Any
    ''' failure is rethrown rather than returned as False, so callers only ever see True or an
    ''' exception.
    ''' </summary>
    Public Function H07更13(ByVal Category As Integer) As Boolean
        ' Declared outside the Try so that Finally can dispose of it even when ExecuteSql2 or a
        ' row update throws.
        Dim dr As OdbcDataReader = Nothing
        ' Set to True only after the read loop has finished.
        Dim Updok As Boolean = False
        Dim SQL As String = ""
        ' Rebuilt from scratch for each row, so it holds one UPDATE statement at a time.
        Dim SQLU As String
        ' Every column is aliased with a tb1_ prefix, and all reads below go through those
        ' aliases. Renaming a column therefore means changing both its select line and its
        ' dr("tb1_...") lookup.
        SQL = "select "
        SQL = SQL & " tb1.PKSEQ as tb1_PKSEQ"
        SQL = SQL & ",tb1.NENDO as tb1_NENDO"
        SQL = SQL & ",tb1.TUKI as tb1_TUKI"
        SQL = SQL & ",tb1.TCD as tb1_TCD"
        SQL = SQL & ",tb1.HCD as tb1_HCD"
        SQL = SQL & ",tb1.DIV as tb1_DIV"
        SQL = SQL & ",tb1.CHKKEY as tb1_CHKKEY"
        ' H0012, H0013 and H0016 are only carried through to the UPDATE with the values read here.
        SQL = SQL & ",tb1.H0012 as tb1_H0012"
        SQL = SQL & ",tb1.H0013 as tb1_H0013"
        SQL = SQL & ",tb1.H0016 as tb1_H0016"
        ' The H102x and H103x columns selected here are overwritten by the values recomputed
        ' below, not by the values read.
        SQL = SQL & ",tb1.H1021 as tb1_H1021"
        SQL = SQL & ",tb1.H1022 as tb1_H1022"
        SQL = SQL & ",tb1.H1023 as tb1_H1023"
        SQL = SQL & ",tb1.H1031 as tb1_H1031"
        SQL = SQL & ",tb1.H1032 as tb1_H1032"
        SQL = SQL & ",tb1.H1033 as tb1_H1033"
        ' The fifteen H1041xx amounts are the inputs behind every ratio and allocation, and they
        ' are written back unchanged.
        SQL = SQL & ",tb1.H104101 as tb1_H104101"
        SQL = SQL & ",tb1.H104102 as tb1_H104102"
        SQL = SQL & ",tb1.H104103 as tb1_H104103"
        SQL = SQL & ",tb1.H104104 as tb1_H104104"
        SQL = SQL & ",tb1.H104105 as tb1_H104105"
        SQL = SQL & ",tb1.H104106 as tb1_H104106"
        SQL = SQL & ",tb1.H104107 as tb1_H104107"
        SQL = SQL & ",tb1.H104108 as tb1_H104108"
        SQL = SQL & ",tb1.H104109 as tb1_H104109"
        SQL = SQL & ",tb1.H104110 as tb1_H104110"
        SQL = SQL & ",tb1.H104111 as tb1_H104111"
        SQL = SQL & ",tb1.H104112 as tb1_H104112"
        SQL = SQL & ",tb1.H104113 as tb1_H104113"
        SQL = SQL & ",tb1.H104114 as tb1_H104114"
        SQL = SQL & ",tb1.H104115 as tb1_H104115"
        ' The H1042xx, H1043xx and H1047xx columns are outputs of this method, and their stored
        ' values are replaced.
        SQL = SQL & ",tb1.H104201 as tb1_H104201"
        SQL = SQL & ",tb1.H104202 as tb1_H104202"
        SQL = SQL & ",tb1.H104203 as tb1_H104203"
        SQL = SQL & ",tb1.H104204 as tb1_H104204"
        SQL = SQL & ",tb1.H104205 as tb1_H104205"
        SQL = SQL & ",tb1.H104206 as tb1_H104206"
        SQL = SQL & ",tb1.H104207 as tb1_H104207"
        SQL = SQL & ",tb1.H104208 as tb1_H104208"
        SQL = SQL & ",tb1.H104209 as tb1_H104209"
        SQL = SQL & ",tb1.H104210 as tb1_H104210"
        SQL = SQL & ",tb1.H104211 as tb1_H104211"
        SQL = SQL & ",tb1.H104212 as tb1_H104212"
        SQL = SQL & ",tb1.H104213 as tb1_H104213"
        SQL = SQL & ",tb1.H104214 as tb1_H104214"
        SQL = SQL & ",tb1.H104215 as tb1_H104215"
        SQL = SQL & ",tb1.H104301 as tb1_H104301"
        SQL = SQL & ",tb1.H104302 as tb1_H104302"
        SQL = SQL & ",tb1.H104303 as tb1_H104303"
        SQL = SQL & ",tb1.H104304 as tb1_H104304"
        SQL = SQL & ",tb1.H104305 as tb1_H104305"
        SQL = SQL & ",tb1.H104306 as tb1_H104306"
        SQL = SQL & ",tb1.H104307 as tb1_H104307"
        SQL = SQL & ",tb1.H104308 as tb1_H104308"
        SQL = SQL & ",tb1.H104309 as tb1_H104309"
        SQL = SQL & ",tb1.H104310 as tb1_H104310"
        SQL = SQL & ",tb1.H104311 as tb1_H104311"
        SQL = SQL & ",tb1.H104312 as tb1_H104312"
        SQL = SQL & ",tb1.H104313 as tb1_H104313"
        SQL = SQL & ",tb1.H104314 as tb1_H104314"
        SQL = SQL & ",tb1.H104315 as tb1_H104315"
        ' H1044xx, H1048xx and H1049xx are written back as read, but their sums feed H1204, H1208
        ' and H1209. H1046xx are the factors applied to the allocated amounts.
        SQL = SQL & ",tb1.H104401 as tb1_H104401"
        SQL = SQL & ",tb1.H104402 as tb1_H104402"
        SQL = SQL & ",tb1.H104403 as tb1_H104403"
        SQL = SQL & ",tb1.H104404 as tb1_H104404"
        SQL = SQL & ",tb1.H104405 as tb1_H104405"
        SQL = SQL & ",tb1.H104406 as tb1_H104406"
        SQL = SQL & ",tb1.H104407 as tb1_H104407"
        SQL = SQL & ",tb1.H104408 as tb1_H104408"
        SQL = SQL & ",tb1.H104409 as tb1_H104409"
        SQL = SQL & ",tb1.H104410 as tb1_H104410"
        SQL = SQL & ",tb1.H104411 as tb1_H104411"
        SQL = SQL & ",tb1.H104412 as tb1_H104412"
        SQL = SQL & ",tb1.H104413 as tb1_H104413"
        SQL = SQL & ",tb1.H104414 as tb1_H104414"
        SQL = SQL & ",tb1.H104415 as tb1_H104415"
        SQL = SQL & ",tb1.H104601 as tb1_H104601"
        SQL = SQL & ",tb1.H104602 as tb1_H104602"
        SQL = SQL & ",tb1.H104603 as tb1_H104603"
        SQL = SQL & ",tb1.H104604 as tb1_H104604"
        SQL = SQL & ",tb1.H104605 as tb1_H104605"
        SQL = SQL & ",tb1.H104606 as tb1_H104606"
        SQL = SQL & ",tb1.H104607 as tb1_H104607"
        SQL = SQL & ",tb1.H104608 as tb1_H104608"
        SQL = SQL & ",tb1.H104609 as tb1_H104609"
        SQL = SQL & ",tb1.H104610 as tb1_H104610"
        SQL = SQL & ",tb1.H104611 as tb1_H104611"
        SQL = SQL & ",tb1.H104612 as tb1_H104612"
        SQL = SQL & ",tb1.H104613 as tb1_H104613"
        SQL = SQL & ",tb1.H104614 as tb1_H104614"
        SQL = SQL & ",tb1.H104615 as tb1_H104615"
        SQL = SQL & ",tb1.H104701 as tb1_H104701"
        SQL = SQL & ",tb1.H104702 as tb1_H104702"
        SQL = SQL & ",tb1.H104703 as tb1_H104703"
        SQL = SQL & ",tb1.H104704 as tb1_H104704"
        SQL = SQL & ",tb1.H104705 as tb1_H104705"
        SQL = SQL & ",tb1.H104706 as tb1_H104706"
        SQL = SQL & ",tb1.H104707 as tb1_H104707"
        SQL = SQL & ",tb1.H104708 as tb1_H104708"
        SQL = SQL & ",tb1.H104709 as tb1_H104709"
        SQL = SQL & ",tb1.H104710 as tb1_H104710"
        SQL = SQL & ",tb1.H104711 as tb1_H104711"
        SQL = SQL & ",tb1.H104712 as tb1_H104712"
        SQL = SQL & ",tb1.H104713 as tb1_H104713"
        SQL = SQL & ",tb1.H104714 as tb1_H104714"
        SQL = SQL & ",tb1.H104715 as tb1_H104715"
        SQL = SQL & ",tb1.H104801 as tb1_H104801"
        SQL = SQL & ",tb1.H104802 as tb1_H104802"
        SQL = SQL & ",tb1.H104803 as tb1_H104803"
        SQL = SQL & ",tb1.H104804 as tb1_H104804"
        SQL = SQL & ",tb1.H104805 as tb1_H104805"
        SQL = SQL & ",tb1.H104806 as tb1_H104806"
        SQL = SQL & ",tb1.H104807 as tb1_H104807"
        SQL = SQL & ",tb1.H104808 as tb1_H104808"
        SQL = SQL & ",tb1.H104809 as tb1_H104809"
        SQL = SQL & ",tb1.H104810 as tb1_H104810"
        SQL = SQL & ",tb1.H104811 as tb1_H104811"
        SQL = SQL & ",tb1.H104812 as tb1_H104812"
        SQL = SQL & ",tb1.H104813 as tb1_H104813"
        SQL = SQL & ",tb1.H104814 as tb1_H104814"
        SQL = SQL & ",tb1.H104815 as tb1_H104815"
        SQL = SQL & ",tb1.H104901 as tb1_H104901"
        SQL = SQL & ",tb1.H104902 as tb1_H104902"
        SQL = SQL & ",tb1.H104903 as tb1_H104903"
        SQL = SQL & ",tb1.H104904 as tb1_H104904"
        SQL = SQL & ",tb1.H104905 as tb1_H104905"
        SQL = SQL & ",tb1.H104906 as tb1_H104906"
        SQL = SQL & ",tb1.H104907 as tb1_H104907"
        SQL = SQL & ",tb1.H104908 as tb1_H104908"
        SQL = SQL & ",tb1.H104909 as tb1_H104909"
        SQL = SQL & ",tb1.H104910 as tb1_H104910"
        SQL = SQL & ",tb1.H104911 as tb1_H104911"
        SQL = SQL & ",tb1.H104912 as tb1_H104912"
        SQL = SQL & ",tb1.H104913 as tb1_H104913"
        SQL = SQL & ",tb1.H104914 as tb1_H104914"
        SQL = SQL & ",tb1.H104915 as tb1_H104915"
        ' Of these totals, only H1214, H1218 and H1219 are written back as read. The others are
        ' recomputed.
        SQL = SQL & ",tb1.H1201 as tb1_H1201"
        SQL = SQL & ",tb1.H1203 as tb1_H1203"
        SQL = SQL & ",tb1.H1204 as tb1_H1204"
        SQL = SQL & ",tb1.H1207 as tb1_H1207"
        SQL = SQL & ",tb1.H1208 as tb1_H1208"
        SQL = SQL & ",tb1.H1209 as tb1_H1209"
        SQL = SQL & ",tb1.H1211 as tb1_H1211"
        SQL = SQL & ",tb1.H1213 as tb1_H1213"
        SQL = SQL & ",tb1.H1214 as tb1_H1214"
        SQL = SQL & ",tb1.H1217 as tb1_H1217"
        SQL = SQL & ",tb1.H1218 as tb1_H1218"
        SQL = SQL & ",tb1.H1219 as tb1_H1219"
        SQL = SQL & " from HENY08001 as tb1"
        ' FiscalYear is inserted inside quotes, so NENDO is compared as text. PrefectureNumber and
        ' InsurerNumber go in unquoted, as numbers.
        SQL = SQL & "  where tb1.NENDO =  '" & FiscalYear & "' "
        SQL = SQL & " and  tb1.TCD =  " & PrefectureNumber.ToString & " "
        ' Category is inlined as a literal, so the database sees a comparison such as 0 = 0 on
        ' each side and only one branch of the OR can hold. In mode 1, the scalar subquery has to
        ' return at most one SEL per TCD and HCD pair. A row with no master entry gives a NULL
        ' comparison and is left out.
        SQL = SQL & " and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & Category.ToString & " = 0) or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & Category.ToString & "= 1))"
        ' 001 is a numeric literal, so the range is 1 to 299 inclusive, and it applies in both
        ' modes.
        SQL = SQL & "  and  tb1.HCD between 001 and 299 "

        Try
            ' The result is used as an open reader, and its rows are consumed one at a time below.
            dr = _database.ExecuteSql2(SQL)


            ' When nothing matches, the loop is skipped and the method still reports success.
            If dr.HasRows Then
                Do While dr.Read
                    ' H0111 is the HENY091 expression H0011-H0014+H0071-H0074+H0171-H0174 for this
                    ' row's NENDO, TCD and HCD. Whether H0111 and H0311 are zero decides which
                    ' allocation branch applies further down.
                    Dim H0111 As Decimal = Refer2("HENY091", "H0011-H0014+H0071-H0074+H0171-H0174", "NENDO = '" & dr("tb1_NENDO") & "' And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    ' H0311 uses the same filter but sums five differences, from H0031-H0034
                    ' through H0161-H0164.
                    Dim H0311 As Decimal = Refer2("HENY091", "H0031-H0034+H0051-H0054+H0091-H0094+H0111-H0114+H0161-H0164", "NENDO = '" & dr("tb1_NENDO") & "' And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    ' Each read converts the column to Decimal implicitly. A NULL in any of these
                    ' columns throws InvalidCastException, which the Catch wraps and rethrows,
                    ' ending the loop at that row.
                    Dim H1041010 As Decimal = dr("tb1_H104101")
                    Dim H1041020 As Decimal = dr("tb1_H104102")
                    Dim H1041030 As Decimal = dr("tb1_H104103")
                    Dim H1041040 As Decimal = dr("tb1_H104104")
                    Dim H1041050 As Decimal = dr("tb1_H104105")
                    Dim H1041060 As Decimal = dr("tb1_H104106")
                    Dim H1041070 As Decimal = dr("tb1_H104107")
                    Dim H1041080 As Decimal = dr("tb1_H104108")
                    Dim H1041090 As Decimal = dr("tb1_H104109")
                    Dim H1041100 As Decimal = dr("tb1_H104110")
                    Dim H1041110 As Decimal = dr("tb1_H104111")
                    Dim H1041120 As Decimal = dr("tb1_H104112")
                    Dim H1041130 As Decimal = dr("tb1_H104113")
                    Dim H1041140 As Decimal = dr("tb1_H104114")
                    Dim H1041150 As Decimal = dr("tb1_H104115")
                    ' The H1044xx values are only summed into H1204 and written back.
                    Dim H1044010 As Decimal = dr("tb1_H104401")
                    Dim H1044020 As Decimal = dr("tb1_H104402")
                    Dim H1044030 As Decimal = dr("tb1_H104403")
                    Dim H1044040 As Decimal = dr("tb1_H104404")
                    Dim H1044050 As Decimal = dr("tb1_H104405")
                    Dim H1044060 As Decimal = dr("tb1_H104406")
                    Dim H1044070 As Decimal = dr("tb1_H104407")
                    Dim H1044080 As Decimal = dr("tb1_H104408")
                    Dim H1044090 As Decimal = dr("tb1_H104409")
                    Dim H1044100 As Decimal = dr("tb1_H104410")
                    Dim H1044110 As Decimal = dr("tb1_H104411")
                    Dim H1044120 As Decimal = dr("tb1_H104412")
                    Dim H1044130 As Decimal = dr("tb1_H104413")
                    Dim H1044140 As Decimal = dr("tb1_H104414")
                    Dim H1044150 As Decimal = dr("tb1_H104415")
                    ' The H1046xx values multiply the allocated H1043xx amounts to produce
                    ' H1047xx.
                    Dim H1046010 As Decimal = dr("tb1_H104601")
                    Dim H1046020 As Decimal = dr("tb1_H104602")
                    Dim H1046030 As Decimal = dr("tb1_H104603")
                    Dim H1046040 As Decimal = dr("tb1_H104604")
                    Dim H1046050 As Decimal = dr("tb1_H104605")
                    Dim H1046060 As Decimal = dr("tb1_H104606")
                    Dim H1046070 As Decimal = dr("tb1_H104607")
                    Dim H1046080 As Decimal = dr("tb1_H104608")
                    Dim H1046090 As Decimal = dr("tb1_H104609")
                    Dim H1046100 As Decimal = dr("tb1_H104610")
                    Dim H1046110 As Decimal = dr("tb1_H104611")
                    Dim H1046120 As Decimal = dr("tb1_H104612")
                    Dim H1046130 As Decimal = dr("tb1_H104613")
                    Dim H1046140 As Decimal = dr("tb1_H104614")
                    Dim H1046150 As Decimal = dr("tb1_H104615")
                    ' The H1048xx and H1049xx values are only summed into H1208 and H1209 and
                    ' written back.
                    Dim H1048010 As Decimal = dr("tb1_H104801")
                    Dim H1048020 As Decimal = dr("tb1_H104802")
                    Dim H1048030 As Decimal = dr("tb1_H104803")
                    Dim H1048040 As Decimal = dr("tb1_H104804")
                    Dim H1048050 As Decimal = dr("tb1_H104805")
                    Dim H1048060 As Decimal = dr("tb1_H104806")
                    Dim H1048070 As Decimal = dr("tb1_H104807")
                    Dim H1048080 As Decimal = dr("tb1_H104808")
                    Dim H1048090 As Decimal = dr("tb1_H104809")
                    Dim H1048100 As Decimal = dr("tb1_H104810")
                    Dim H1048110 As Decimal = dr("tb1_H104811")
                    Dim H1048120 As Decimal = dr("tb1_H104812")
                    Dim H1048130 As Decimal = dr("tb1_H104813")
                    Dim H1048140 As Decimal = dr("tb1_H104814")
                    Dim H1048150 As Decimal = dr("tb1_H104815")
                    Dim H1049010 As Decimal = dr("tb1_H104901")
                    Dim H1049020 As Decimal = dr("tb1_H104902")
                    Dim H1049030 As Decimal = dr("tb1_H104903")
                    Dim H1049040 As Decimal = dr("tb1_H104904")
                    Dim H1049050 As Decimal = dr("tb1_H104905")
                    Dim H1049060 As Decimal = dr("tb1_H104906")
                    Dim H1049070 As Decimal = dr("tb1_H104907")
                    Dim H1049080 As Decimal = dr("tb1_H104908")
                    Dim H1049090 As Decimal = dr("tb1_H104909")
                    Dim H1049100 As Decimal = dr("tb1_H104910")
                    Dim H1049110 As Decimal = dr("tb1_H104911")
                    Dim H1049120 As Decimal = dr("tb1_H104912")
                    Dim H1049130 As Decimal = dr("tb1_H104913")
                    Dim H1049140 As Decimal = dr("tb1_H104914")
                    Dim H1049150 As Decimal = dr("tb1_H104915")
                    ' H104101 is the total of the fifteen H1041xx amounts. It is stored as H1201
                    ' and forms the third part of the base H120101.
                    Dim H104101 As Decimal = H1041010 + H1041020 + H1041030 + H1041040 + H1041050 + H1041060 + H1041070 + H1041080 + H1041090 + H1041100 + H1041110 + H1041120 + H1041130 + H1041140 + H1041150
                    ' H120101 is the common denominator for every ratio below. For example, H0111
                    ' = 200, H0311 = 100 and slot amounts summing to 700 give a base of 1000. A
                    ' base of 0 forces all fifteen ratios to 0.
                    Dim H120101 As Decimal = H0111 + H0311 + H104101
                    ' H1213 is the amount split across the fifteen slots and the H1023 and H1033
                    ' columns. It comes from HENY071 column H0074 for the same NENDO, TCD and HCD.
                    Dim H1213 As Decimal = Refer2("HENY071", "H0074", "NENDO = '" & dr("tb1_NENDO") & "' And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    ' Each ratio is the slot amount divided by the base, passed to Round with 4
                    ' places and ROUND_DOWN, and the If guards against division by zero. For
                    ' example, an amount of 250 over a base of 1000 gives exactly 0.25. A quotient
                    ' such as 1/3 can lose digits, so the fifteen ratios may fall short of their
                    ' exact total.
                    Dim H104501 As Decimal = _commonHelper.Round(If(H120101 = 0, 0, H1041010 / H120101), 4, enmRoundType.ROUND_DOWN)
                    Dim H104502 As Decimal = _commonHelper.Round(If(H120101 = 0, 0, H1041020 / H120101), 4, enmRoundType.ROUND_DOWN)
                    Dim H104503 As Decimal = _commonHelper.Round(If(H120101 = 0, 0, H1041030 / H120101), 4, enmRoundType.ROUND_DOWN)
                    Dim H104504 As Decimal = _commonHelper.Round(If(H120101 = 0, 0, H1041040 / H120101), 4, enmRoundType.ROUND_DOWN)
                    Dim H104505 As Decimal = _commonHelper.Round(If(H120101 = 0, 0, H1041050 / H120101), 4, enmRoundType.ROUND_DOWN)
                    Dim H104506 As Decimal = _commonHelper.Round(If(H120101 = 0, 0, H1041060 / H120101), 4, enmRoundType.ROUND_DOWN)
                    Dim H104507 As Decimal = _commonHelper.Round(If(H120101 = 0, 0, H1041070 / H120101), 4, enmRoundType.ROUND_DOWN)
                    Dim H104508 As Decimal = _commonHelper.Round(If(H120101 = 0, 0, H1041080 / H120101), 4, enmRoundType.ROUND_DOWN)
                    Dim H104509 As Decimal = _commonHelper.Round(If(H120101 = 0, 0, H1041090 / H120101), 4, enmRoundType.ROUND_DOWN)
                    Dim H104510 As Decimal = _commonHelper.Round(If(H120101 = 0, 0, H1041100 / H120101), 4, enmRoundType.ROUND_DOWN)
                    Dim H104511 As Decimal = _commonHelper.Round(If(H120101 = 0, 0, H1041110 / H120101), 4, enmRoundType.ROUND_DOWN)
                    Dim H104512 As Decimal = _commonHelper.Round(If(H120101 = 0, 0, H1041120 / H120101), 4, enmRoundType.ROUND_DOWN)
                    Dim H104513 As Decimal = _commonHelper.Round(If(H120101 = 0, 0, H1041130 / H120101), 4, enmRoundType.ROUND_DOWN)
                    Dim H104514 As Decimal = _commonHelper.Round(If(H120101 = 0, 0, H1041140 / H120101), 4, enmRoundType.ROUND_DOWN)
                    Dim H104515 As Decimal = _commonHelper.Round(If(H120101 = 0, 0, H1041150 / H120101), 4, enmRoundType.ROUND_DOWN)
                    ' Slot 01's working ratio is 1 minus the other fourteen ratios, not its own
                    ' ratio, so the fifteen wk ratios sum to exactly 1 and any rounding shortfall
                    ' lands in slot 01. For example, if slots 02 to 15 sum to 0.6666, slot 01 gets
                    ' 0.3334.
                    Dim H104501wk As Decimal = 1 - (H104502 + H104503 + H104504 + H104505 + H104506 + H104507 + H104508 + H104509 + H104510 + H104511 + H104512 + H104513 + H104514 + H104515)
                    Dim H104502wk As Decimal = H104502
                    Dim H104503wk As Decimal = H104503
                    Dim H104504wk As Decimal = H104504
                    Dim H104505wk As Decimal = H104505
                    Dim H104506wk As Decimal = H104506
                    Dim H104507wk As Decimal = H104507
                    Dim H104508wk As Decimal = H104508
                    Dim H104509wk As Decimal = H104509
                    Dim H104510wk As Decimal = H104510
                    Dim H104511wk As Decimal = H104511
                    Dim H104512wk As Decimal = H104512
                    Dim H104513wk As Decimal = H104513
                    Dim H104514wk As Decimal = H104514
                    Dim H104515wk As Decimal = H104515
                    ' There are three cases. A zero base gives 0 for every slot. If H0111 or H0311
                    ' is nonzero, the plain rounded ratios are used, and the remaining share is
                    ' carried by H1022 and H1032. Otherwise the wk ratios, which add to 1, are
                    ' used.
                    Dim H104201 As Decimal = If(H120101 = 0, 0, If(H0111 <> 0 Or H0311 <> 0, H104501, H104501wk))
                    Dim H104202 As Decimal = If(H120101 = 0, 0, If(H0111 <> 0 Or H0311 <> 0, H104502, H104502wk))
                    Dim H104203 As Decimal = If(H120101 = 0, 0, If(H0111 <> 0 Or H0311 <> 0, H104503, H104503wk))
                    Dim H104204 As Decimal = If(H120101 = 0, 0, If(H0111 <> 0 Or H0311 <> 0, H104504, H104504wk))
                    Dim H104205 As Decimal = If(H120101 = 0, 0, If(H0111 <> 0 Or H0311 <> 0, H104505, H104505wk))
                    Dim H104206 As Decimal = If(H120101 = 0, 0, If(H0111 <> 0 Or H0311 <> 0, H104506, H104506wk))
                    Dim H104207 As Decimal = If(H120101 = 0, 0, If(H0111 <> 0 Or H0311 <> 0, H104507, H104507wk))
                    Dim H104208 As Decimal = If(H120101 = 0, 0, If(H0111 <> 0 Or H0311 <> 0, H104508, H104508wk))
                    Dim H104209 As Decimal = If(H120101 = 0, 0, If(H0111 <> 0 Or H0311 <> 0, H104509, H104509wk))
                    Dim H104210 As Decimal = If(H120101 = 0, 0, If(H0111 <> 0 Or H0311 <> 0, H104510, H104510wk))
                    Dim H104211 As Decimal = If(H120101 = 0, 0, If(H0111 <> 0 Or H0311 <> 0, H104511, H104511wk))
                    Dim H104212 As Decimal = If(H120101 = 0, 0, If(H0111 <> 0 Or H0311 <> 0, H104512, H104512wk))
                    Dim H104213 As Decimal = If(H120101 = 0, 0, If(H0111 <> 0 Or H0311 <> 0, H104513, H104513wk))
                    Dim H104214 As Decimal = If(H120101 = 0, 0, If(H0111 <> 0 Or H0311 <> 0, H104514, H104514wk))
                    Dim H104215 As Decimal = If(H120101 = 0, 0, If(H0111 <> 0 Or H0311 <> 0, H104515, H104515wk))
                    ' Each slot amount is H1213 times the slot's share, rounded at 0 places. When
                    ' the share is 0, the slot's own H1041xx amount is used instead, which is what
                    ' happens for every slot when the base is 0. For example, H1213 = 5000 with a
                    ' share of 0.25 gives 1250.
                    Dim H104301wk As Decimal = _commonHelper.Round(If(H104201 = 0, H1041010, H1213 * H104201), 0, enmRoundType.ROUND_DOWN)
                    Dim H104302wk As Decimal = _commonHelper.Round(If(H104202 = 0, H1041020, H1213 * H104202), 0, enmRoundType.ROUND_DOWN)
                    Dim H104303wk As Decimal = _commonHelper.Round(If(H104203 = 0, H1041030, H1213 * H104203), 0, enmRoundType.ROUND_DOWN)
                    Dim H104304wk As Decimal = _commonHelper.Round(If(H104204 = 0, H1041040, H1213 * H104204), 0, enmRoundType.ROUND_DOWN)
                    Dim H104305wk As Decimal = _commonHelper.Round(If(H104205 = 0, H1041050, H1213 * H104205), 0, enmRoundType.ROUND_DOWN)
                    Dim H104306wk As Decimal = _commonHelper.Round(If(H104206 = 0, H1041060, H1213 * H104206), 0, enmRoundType.ROUND_DOWN)
                    Dim H104307wk As Decimal = _commonHelper.Round(If(H104207 = 0, H1041070, H1213 * H104207), 0, enmRoundType.ROUND_DOWN)
                    Dim H104308wk As Decimal = _commonHelper.Round(If(H104208 = 0, H1041080, H1213 * H104208), 0, enmRoundType.ROUND_DOWN)
                    Dim H104309wk As Decimal = _commonHelper.Round(If(H104209 = 0, H1041090, H1213 * H104209), 0, enmRoundType.ROUND_DOWN)
                    Dim H104310wk As Decimal = _commonHelper.Round(If(H104210 = 0, H1041100, H1213 * H104210), 0, enmRoundType.ROUND_DOWN)
                    Dim H104311wk As Decimal = _commonHelper.Round(If(H104211 = 0, H1041110, H1213 * H104211), 0, enmRoundType.ROUND_DOWN)
                    Dim H104312wk As Decimal = _commonHelper.Round(If(H104212 = 0, H1041120, H1213 * H104212), 0, enmRoundType.ROUND_DOWN)
                    Dim H104313wk As Decimal = _commonHelper.Round(If(H104213 = 0, H1041130, H1213 * H104213), 0, enmRoundType.ROUND_DOWN)
                    Dim H104314wk As Decimal = _commonHelper.Round(If(H104214 = 0, H1041140, H1213 * H104214), 0, enmRoundType.ROUND_DOWN)
                    Dim H104315wk As Decimal = _commonHelper.Round(If(H104215 = 0, H1041150, H1213 * H104215), 0, enmRoundType.ROUND_DOWN)
                    ' As with the ratios, slot 01 absorbs the remainder: it gets H1213 minus the
                    ' other fourteen rounded amounts, so the fifteen wk2 amounts add up exactly to
                    ' H1213. For example, H1213 = 1000 with slots 02 to 15 totalling 667 leaves
                    ' 333 for slot 01.
                    Dim H104301wk2 As Decimal = H1213 - (H104302wk + H104303wk + H104304wk + H104305wk + H104306wk + H104307wk + H104308wk + H104309wk + H104310wk + H104311wk + H104312wk + H104313wk + H104314wk + H104315wk)
                    Dim H104302wk2 As Decimal = H104302wk
                    Dim H104303wk2 As Decimal = H104303wk
                    Dim H104304wk2 As Decimal = H104304wk
                    Dim H104305wk2 As Decimal = H104305wk
                    Dim H104306wk2 As Decimal = H104306wk
                    Dim H104307wk2 As Decimal = H104307wk
                    Dim H104308wk2 As Decimal = H104308wk
                    Dim H104309wk2 As Decimal = H104309wk
                    Dim H104310wk2 As Decimal = H104310wk
                    Dim H104311wk2 As Decimal = H104311wk
                    Dim H104312wk2 As Decimal = H104312wk
                    Dim H104313wk2 As Decimal = H104313wk
                    Dim H104314wk2 As Decimal = H104314wk
                    Dim H104315wk2 As Decimal = H104315wk
                    ' The same H0111 and H0311 test used for the ratios chooses between the
                    ' per-slot amounts and the wk2 set, so H1203 equals H1213 exactly whenever
                    ' both are zero.
                    Dim H104301 As Decimal = If(H0111 <> 0 Or H0311 <> 0, H104301wk, H104301wk2)
                    Dim H104302 As Decimal = If(H0111 <> 0 Or H0311 <> 0, H104302wk, H104302wk2)
                    Dim H104303 As Decimal = If(H0111 <> 0 Or H0311 <> 0, H104303wk, H104303wk2)
                    Dim H104304 As Decimal = If(H0111 <> 0 Or H0311 <> 0, H104304wk, H104304wk2)
                    Dim H104305 As Decimal = If(H0111 <> 0 Or H0311 <> 0, H104305wk, H104305wk2)
                    Dim H104306 As Decimal = If(H0111 <> 0 Or H0311 <> 0, H104306wk, H104306wk2)
                    Dim H104307 As Decimal = If(H0111 <> 0 Or H0311 <> 0, H104307wk, H104307wk2)
                    Dim H104308 As Decimal = If(H0111 <> 0 Or H0311 <> 0, H104308wk, H104308wk2)
                    Dim H104309 As Decimal = If(H0111 <> 0 Or H0311 <> 0, H104309wk, H104309wk2)
                    Dim H104310 As Decimal = If(H0111 <> 0 Or H0311 <> 0, H104310wk, H104310wk2)
                    Dim H104311 As Decimal = If(H0111 <> 0 Or H0311 <> 0, H104311wk, H104311wk2)
                    Dim H104312 As Decimal = If(H0111 <> 0 Or H0311 <> 0, H104312wk, H104312wk2)
                    Dim H104313 As Decimal = If(H0111 <> 0 Or H0311 <> 0, H104313wk, H104313wk2)
                    Dim H104314 As Decimal = If(H0111 <> 0 Or H0311 <> 0, H104314wk, H104314wk2)
                    Dim H104315 As Decimal = If(H0111 <> 0 Or H0311 <> 0, H104315wk, H104315wk2)
                    ' Each H1047xx is the allocated amount times its H1046xx factor, rounded at 0
                    ' places. For example, 1250 × 0.8 = 1000.
                    Dim H104701 As Decimal = _commonHelper.Round(H104301 * H1046010, 0, enmRoundType.ROUND_DOWN)
                    Dim H104702 As Decimal = _commonHelper.Round(H104302 * H1046020, 0, enmRoundType.ROUND_DOWN)
                    Dim H104703 As Decimal = _commonHelper.Round(H104303 * H1046030, 0, enmRoundType.ROUND_DOWN)
                    Dim H104704 As Decimal = _commonHelper.Round(H104304 * H1046040, 0, enmRoundType.ROUND_DOWN)
                    Dim H104705 As Decimal = _commonHelper.Round(H104305 * H1046050, 0, enmRoundType.ROUND_DOWN)
                    Dim H104706 As Decimal = _commonHelper.Round(H104306 * H1046060, 0, enmRoundType.ROUND_DOWN)
                    Dim H104707 As Decimal = _commonHelper.Round(H104307 * H1046070, 0, enmRoundType.ROUND_DOWN)
                    Dim H104708 As Decimal = _commonHelper.Round(H104308 * H1046080, 0, enmRoundType.ROUND_DOWN)
                    Dim H104709 As Decimal = _commonHelper.Round(H104309 * H1046090, 0, enmRoundType.ROUND_DOWN)
                    Dim H104710 As Decimal = _commonHelper.Round(H104310 * H1046100, 0, enmRoundType.ROUND_DOWN)
                    Dim H104711 As Decimal = _commonHelper.Round(H104311 * H1046110, 0, enmRoundType.ROUND_DOWN)
                    Dim H104712 As Decimal = _commonHelper.Round(H104312 * H1046120, 0, enmRoundType.ROUND_DOWN)
                    Dim H104713 As Decimal = _commonHelper.Round(H104313 * H1046130, 0, enmRoundType.ROUND_DOWN)
                    Dim H104714 As Decimal = _commonHelper.Round(H104314 * H1046140, 0, enmRoundType.ROUND_DOWN)
                    Dim H104715 As Decimal = _commonHelper.Round(H104315 * H1046150, 0, enmRoundType.ROUND_DOWN)
                    ' H1207 sums the fifteen products and later feeds H1217. H1203, on the next
                    ' line, sums the fifteen allocated amounts.
                    Dim H1207 As Decimal = H104701 + H104702 + H104703 + H104704 + H104705 + H104706 + H104707 + H104708 + H104709 + H104710 + H104711 + H104712 + H104713 + H104714 + H104715
                    Dim H1203 As Decimal = H104301 + H104302 + H104303 + H104304 + H104305 + H104306 + H104307 + H104308 + H104309 + H104310 + H104311 + H104312 + H104313 + H104314 + H104315
                    ' H1032 is the share not held by the slots. When H0111 is nonzero, it is H0311
                    ' over the base, or 0 on a zero base. When H0111 is zero, it is 1 minus the
                    ' fifteen slot shares if H0311 is nonzero, and 0 otherwise. For example, base
                    ' 1000, H0111 = 0, H0311 = 100 and slot shares summing to 0.9 give 0.1.
                    Dim H1032 As Decimal = _commonHelper.Round(If(H0111 <> 0, If(H120101 <> 0, H0311 / H120101, 0), If(H0311 = 0, 0, 1 - (H104201 + H104202 + H104203 + H104204 + H104205 + H104206 + H104207 + H104208 + H104209 + H104210 + H104211 + H104212 + H104213 + H104214 + H104215))), 4, enmRoundType.ROUND_DOWN)
                    ' H1033 is the part of H1213 that belongs to H1032. When H0111 is nonzero, it
                    ' is H1213 × H1032, or H0311 itself when that share is 0. When H0111 is zero,
                    ' it is the leftover H1213 − H1203, or 0 if H0311 is 0. For example, H1213 =
                    ' 5000 and H1032 = 0.1 give 500.
                    Dim H1033 As Decimal = _commonHelper.Round(If(H0111 <> 0, If(H1032 = 0, H0311, H1213 * H1032), If(H0311 = 0, 0, H1213 - H1203)), 0, enmRoundType.ROUND_DOWN)
                    ' H1023 takes whatever of H1213 is left after H1033 and the slot amounts, so
                    ' when H0111 is nonzero, H1023 + H1033 + H1203 equals H1213 exactly. For
                    ' example, 5000 − 500 − 3500 = 1000. It is 0 when H0111 is zero.
                    Dim H1023 As Decimal = If(H0111 = 0, 0, H1213 - H1033 - H1203)
                    ' The SET list rewrites every listed column, including NENDO, TCD, HCD and
                    ' DIV, using the values just read, so carried-over columns keep their stored
                    ' values.
                    SQLU = "UPDATE " & "HENY08001" & " SET "
                    SQLU += " NENDO =  " & "'" & dr("tb1_NENDO") & "'"
                    SQLU += ",TCD =  " & dr("tb1_TCD")
                    SQLU += ",HCD =  " & dr("tb1_HCD")
                    SQLU += ",DIV =  " & dr("tb1_DIV")
                    ' Single quotes inside CHKKEY are doubled so that the value stays a single SQL
                    ' string literal.
                    SQLU += ",CHKKEY =  " & "'" & dr("tb1_CHKKEY").ToString.Replace("'", "''") & "'"
                    SQLU += ",H0012 =  " & dr("tb1_H0012")
                    ' When H0013 is NULL it is left out of the SET list, so the stored NULL is
                    ' kept rather than being replaced by a quoted value.
                    If Not IsDBNull(dr("tb1_H0013")) Then
                        SQLU += ",H0013 =  " & "'" & dr("tb1_H0013") & "'"
                    End If
                    SQLU += ",H0016 =  " & dr("tb1_H0016")
                    ' H1021 and H1031 store H0111 and H0311 as fetched from HENY091.
                    SQLU += ",H1021 =  " & H0111
                    ' When H0111 is nonzero, H1022 is the share left after H1032 and the fifteen
                    ' slot shares, so the three parts add to 1. For example, 1 − 0.1 − 0.7 = 0.2,
                    ' which matches H1023 = 1000 out of 5000. When H0111 is zero, H1022 is 0.
                    SQLU += ",H1022 =  " & If(H0111 = 0, 0, 1 - H1032 - (H104201 + H104202 + H104203 + H104204 + H104205 + H104206 + H104207 + H104208 + H104209 + H104210 + H104211 + H104212 + H104213 + H104214 + H104215))
                    SQLU += ",H1023 =  " & H1023
                    SQLU += ",H1031 =  " & H0311
                    SQLU += ",H1032 =  " & H1032
                    SQLU += ",H1033 =  " & H1033
                    ' The fifteen input amounts are written back unchanged.
                    SQLU += ",H104101 =  " & H1041010
                    SQLU += ",H104102 =  " & H1041020
                    SQLU += ",H104103 =  " & H1041030
                    SQLU += ",H104104 =  " & H1041040
                    SQLU += ",H104105 =  " & H1041050
                    SQLU += ",H104106 =  " & H1041060
                    SQLU += ",H104107 =  " & H1041070
                    SQLU += ",H104108 =  " & H1041080
                    SQLU += ",H104109 =  " & H1041090
                    SQLU += ",H104110 =  " & H1041100
                    SQLU += ",H104111 =  " & H1041110
                    SQLU += ",H104112 =  " & H1041120
                    SQLU += ",H104113 =  " & H1041130
                    SQLU += ",H104114 =  " & H1041140
                    SQLU += ",H104115 =  " & H1041150
                    ' The ratios, allocated amounts and products computed above are written out
                    ' next.
                    SQLU += ",H104201 =  " & H104201
                    SQLU += ",H104202 =  " & H104202
                    SQLU += ",H104203 =  " & H104203
                    SQLU += ",H104204 =  " & H104204
                    SQLU += ",H104205 =  " & H104205
                    SQLU += ",H104206 =  " & H104206
                    SQLU += ",H104207 =  " & H104207
                    SQLU += ",H104208 =  " & H104208
                    SQLU += ",H104209 =  " & H104209
                    SQLU += ",H104210 =  " & H104210
                    SQLU += ",H104211 =  " & H104211
                    SQLU += ",H104212 =  " & H104212
                    SQLU += ",H104213 =  " & H104213
                    SQLU += ",H104214 =  " & H104214
                    SQLU += ",H104215 =  " & H104215
                    SQLU += ",H104301 =  " & H104301
                    SQLU += ",H104302 =  " & H104302
                    SQLU += ",H104303 =  " & H104303
                    SQLU += ",H104304 =  " & H104304
                    SQLU += ",H104305 =  " & H104305
                    SQLU += ",H104306 =  " & H104306
                    SQLU += ",H104307 =  " & H104307
                    SQLU += ",H104308 =  " & H104308
                    SQLU += ",H104309 =  " & H104309
                    SQLU += ",H104310 =  " & H104310
                    SQLU += ",H104311 =  " & H104311
                    SQLU += ",H104312 =  " & H104312
                    SQLU += ",H104313 =  " & H104313
                    SQLU += ",H104314 =  " & H104314
                    SQLU += ",H104315 =  " & H104315
                    ' H1044xx, H1046xx, H1048xx and H1049xx are written back exactly as read.
                    SQLU += ",H104401 =  " & H1044010
                    SQLU += ",H104402 =  " & H1044020
                    SQLU += ",H104403 =  " & H1044030
                    SQLU += ",H104404 =  " & H1044040
                    SQLU += ",H104405 =  " & H1044050
                    SQLU += ",H104406 =  " & H1044060
                    SQLU += ",H104407 =  " & H1044070
                    SQLU += ",H104408 =  " & H1044080
                    SQLU += ",H104409 =  " & H1044090
                    SQLU += ",H104410 =  " & H1044100
                    SQLU += ",H104411 =  " & H1044110
                    SQLU += ",H104412 =  " & H1044120
                    SQLU += ",H104413 =  " & H1044130
                    SQLU += ",H104414 =  " & H1044140
                    SQLU += ",H104415 =  " & H1044150
                    SQLU += ",H104601 =  " & H1046010
                    SQLU += ",H104602 =  " & H1046020
                    SQLU += ",H104603 =  " & H1046030
                    SQLU += ",H104604 =  " & H1046040
                    SQLU += ",H104605 =  " & H1046050
                    SQLU += ",H104606 =  " & H1046060
                    SQLU += ",H104607 =  " & H1046070
                    SQLU += ",H104608 =  " & H1046080
                    SQLU += ",H104609 =  " & H1046090
                    SQLU += ",H104610 =  " & H1046100
                    SQLU += ",H104611 =  " & H1046110
                    SQLU += ",H104612 =  " & H1046120
                    SQLU += ",H104613 =  " & H1046130
                    SQLU += ",H104614 =  " & H1046140
                    SQLU += ",H104615 =  " & H1046150
                    SQLU += ",H104701 =  " & H104701
                    SQLU += ",H104702 =  " & H104702
                    SQLU += ",H104703 =  " & H104703
                    SQLU += ",H104704 =  " & H104704
                    SQLU += ",H104705 =  " & H104705
                    SQLU += ",H104706 =  " & H104706
                    SQLU += ",H104707 =  " & H104707
                    SQLU += ",H104708 =  " & H104708
                    SQLU += ",H104709 =  " & H104709
                    SQLU += ",H104710 =  " & H104710
                    SQLU += ",H104711 =  " & H104711
                    SQLU += ",H104712 =  " & H104712
                    SQLU += ",H104713 =  " & H104713
                    SQLU += ",H104714 =  " & H104714
                    SQLU += ",H104715 =  " & H104715
                    SQLU += ",H104801 =  " & H1048010
                    SQLU += ",H104802 =  " & H1048020
                    SQLU += ",H104803 =  " & H1048030
                    SQLU += ",H104804 =  " & H1048040
                    SQLU += ",H104805 =  " & H1048050
                    SQLU += ",H104806 =  " & H1048060
                    SQLU += ",H104807 =  " & H1048070
                    SQLU += ",H104808 =  " & H1048080
                    SQLU += ",H104809 =  " & H1048090
                    SQLU += ",H104810 =  " & H1048100
                    SQLU += ",H104811 =  " & H1048110
                    SQLU += ",H104812 =  " & H1048120
                    SQLU += ",H104813 =  " & H1048130
                    SQLU += ",H104814 =  " & H1048140
                    SQLU += ",H104815 =  " & H1048150
                    SQLU += ",H104901 =  " & H1049010
                    SQLU += ",H104902 =  " & H1049020
                    SQLU += ",H104903 =  " & H1049030
                    SQLU += ",H104904 =  " & H1049040
                    SQLU += ",H104905 =  " & H1049050
                    SQLU += ",H104906 =  " & H1049060
                    SQLU += ",H104907 =  " & H1049070
                    SQLU += ",H104908 =  " & H1049080
                    SQLU += ",H104909 =  " & H1049090
                    SQLU += ",H104910 =  " & H1049100
                    SQLU += ",H104911 =  " & H1049110
                    SQLU += ",H104912 =  " & H1049120
                    SQLU += ",H104913 =  " & H1049130
                    SQLU += ",H104914 =  " & H1049140
                    SQLU += ",H104915 =  " & H1049150
                    ' H1201 gets the recomputed sum H104101, not the H1201 value read from the
                    ' row.
                    SQLU += ",H1201 =  " & H104101
                    SQLU += ",H1203 =  " & H1203
                    ' In VB, & binds more loosely than +, so the fifteen values are added
                    ' numerically before the total is appended to the statement. The same applies
                    ' to H1208, H1209 and H1217.
                    SQLU += ",H1204 =  " & H1044010 + H1044020 + H1044030 + H1044040 + H1044050 + H1044060 + H1044070 + H1044080 + H1044090 + H1044100 + H1044110 + H1044120 + H1044130 + H1044140 + H1044150
                    SQLU += ",H1207 =  " & H1207
                    SQLU += ",H1208 =  " & H1048010 + H1048020 + H1048030 + H1048040 + H1048050 + H1048060 + H1048070 + H1048080 + H1048090 + H1048100 + H1048110 + H1048120 + H1048130 + H1048140 + H1048150
                    SQLU += ",H1209 =  " & H1049010 + H1049020 + H1049030 + H1049040 + H1049050 + H1049060 + H1049070 + H1049080 + H1049090 + H1049100 + H1049110 + H1049120 + H1049130 + H1049140 + H1049150
                    ' H1211 stores the base H120101, and H1213 stores the amount fetched from
                    ' HENY071.
                    SQLU += ",H1211 =  " & H120101
                    SQLU += ",H1213 =  " & H1213
                    SQLU += ",H1214 =  " & dr("tb1_H1214")
                    ' H1217 totals H1023, H1033 and the products H1207. For example, 1000 + 500 +
                    ' 2800 = 4300.
                    SQLU += ",H1217 =  " & H1023 + H1033 + H1207
                    SQLU += ",H1218 =  " & dr("tb1_H1218")
                    SQLU += ",H1219 =  " & dr("tb1_H1219")
                    ' The PKSEQ read from the same row limits the UPDATE to the row currently
                    ' being processed.
                    SQLU += " where PKSEQ = " & dr("tb1_PKSEQ") & ";"
                    ' Each row's UPDATE is sent on its own, while the reader is still positioned
                    ' on that row.
                    _database.ExecuteSql(SQLU)
                Loop
            End If
            ' Reached only after every row has been processed, or when there were no rows.
            Updok = True


        Catch ex As Exception
            ' Prefixes the message with the method name and keeps the original exception as
            ' InnerException, so callers can see which step failed.
            Throw New Exception("H07更13 " & ex.Message, ex)
        Finally
            ' Disposes of the reader on both success and failure. dr is still Nothing if
            ' ExecuteSql2 threw.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try
        ' This line is reached only without an exception, so the value returned here is True.
        Return Updok
    End Function

End Class
