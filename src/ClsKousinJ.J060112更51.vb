' For each JISY07011 row with DIV 06 that matches the class's FiscalYear and PrefectureNumber, an
' HCD between 300 and 887, and an insurer chosen by gikbn1, the method recomputes a set of J1xxx
' and J2xxx columns and writes them back. Twelve of the new values come from Refer2 lookups
' against JISY08K7, one per KBN code and column expression. Twelve more are sums of nine-column
' groups read from the same row. The J2211, J2215, J2511, J2515, J2811 and J2815 totals also add
' the value stored in the DIV 07 row with the same NENDO, TCD and HCD. The class's _database runs
' both the SELECT and each per-row UPDATE, and the method either returns True or throws.
Partial Public Class ClsKousinJ

    ''' <summary>
    ''' gikbn1 selects the row set: 0 limits the update to InsurerNumber, and 1 covers every insurer
    ''' whose 保険者マスタ SEL is 1; any other value matches no row, so nothing is updated and the result
    ''' is still True.
    ''' </summary>
    Public Function J060112更51(ByVal gikbn1 As Integer) As Boolean
        ' Declared outside the Try so the Finally block can dispose it; it stays Nothing if
        ' ExecuteSql2 fails, and the Finally skips disposal in that case.
        Dim dr1 As Odbc.OdbcDataReader = Nothing
        ' Becomes True only after every matched row has been updated; the Catch always rethrows,
        ' so callers receive either True or an exception.
        Dim bln As Boolean = False
        ' The SELECT is built by appending, and every column after the first starts with a comma,
        ' so added or removed lines must keep that pattern.
        Dim sql As String = "select "
        ' Each column gets a tb1_ alias because the loop reads the reader by these alias names;
        ' renaming an alias breaks the matching dr1("tb1_...") lookups. PKSEQ identifies the row
        ' for the UPDATE.
        sql &= " tb1.PKSEQ as tb1_PKSEQ"
        sql &= ",tb1.NENDO as tb1_NENDO"
        sql &= ",tb1.TUKI as tb1_TUKI"
        sql &= ",tb1.TCD as tb1_TCD"
        sql &= ",tb1.HCD as tb1_HCD"
        sql &= ",tb1.DIV as tb1_DIV"
        sql &= ",tb1.CHKKEY as tb1_CHKKEY"
        sql &= ",tb1.J1021 as tb1_J1021"
        sql &= ",tb1.J1031 as tb1_J1031"
        sql &= ",tb1.J100101 as tb1_J100101"
        sql &= ",tb1.J100102 as tb1_J100102"
        sql &= ",tb1.J100103 as tb1_J100103"
        sql &= ",tb1.J100104 as tb1_J100104"
        sql &= ",tb1.J100105 as tb1_J100105"
        sql &= ",tb1.J100106 as tb1_J100106"
        sql &= ",tb1.J100107 as tb1_J100107"
        sql &= ",tb1.J100108 as tb1_J100108"
        sql &= ",tb1.J100109 as tb1_J100109"
        sql &= ",tb1.J100201 as tb1_J100201"
        sql &= ",tb1.J100202 as tb1_J100202"
        sql &= ",tb1.J100203 as tb1_J100203"
        sql &= ",tb1.J100204 as tb1_J100204"
        sql &= ",tb1.J100205 as tb1_J100205"
        sql &= ",tb1.J100206 as tb1_J100206"
        sql &= ",tb1.J100207 as tb1_J100207"
        sql &= ",tb1.J100208 as tb1_J100208"
        sql &= ",tb1.J100209 as tb1_J100209"
        sql &= ",tb1.J100301 as tb1_J100301"
        sql &= ",tb1.J100302 as tb1_J100302"
        sql &= ",tb1.J100303 as tb1_J100303"
        sql &= ",tb1.J100304 as tb1_J100304"
        sql &= ",tb1.J100305 as tb1_J100305"
        sql &= ",tb1.J100306 as tb1_J100306"
        sql &= ",tb1.J100307 as tb1_J100307"
        sql &= ",tb1.J100308 as tb1_J100308"
        sql &= ",tb1.J100309 as tb1_J100309"
        sql &= ",tb1.J100401 as tb1_J100401"
        sql &= ",tb1.J100402 as tb1_J100402"
        sql &= ",tb1.J100403 as tb1_J100403"
        sql &= ",tb1.J100404 as tb1_J100404"
        sql &= ",tb1.J100405 as tb1_J100405"
        sql &= ",tb1.J100406 as tb1_J100406"
        sql &= ",tb1.J100407 as tb1_J100407"
        sql &= ",tb1.J100408 as tb1_J100408"
        sql &= ",tb1.J100409 as tb1_J100409"
        ' J104101 to J104109 and J104501 to J104509 are the two nine-column groups summed into
        ' NCF19 and NCF20.
        sql &= ",tb1.J104001 as tb1_J104001"
        sql &= ",tb1.J104002 as tb1_J104002"
        sql &= ",tb1.J104003 as tb1_J104003"
        sql &= ",tb1.J104004 as tb1_J104004"
        sql &= ",tb1.J104005 as tb1_J104005"
        sql &= ",tb1.J104006 as tb1_J104006"
        sql &= ",tb1.J104007 as tb1_J104007"
        sql &= ",tb1.J104008 as tb1_J104008"
        sql &= ",tb1.J104009 as tb1_J104009"
        sql &= ",tb1.J104101 as tb1_J104101"
        sql &= ",tb1.J104102 as tb1_J104102"
        sql &= ",tb1.J104103 as tb1_J104103"
        sql &= ",tb1.J104104 as tb1_J104104"
        sql &= ",tb1.J104105 as tb1_J104105"
        sql &= ",tb1.J104106 as tb1_J104106"
        sql &= ",tb1.J104107 as tb1_J104107"
        sql &= ",tb1.J104108 as tb1_J104108"
        sql &= ",tb1.J104109 as tb1_J104109"
        sql &= ",tb1.J104401 as tb1_J104401"
        sql &= ",tb1.J104402 as tb1_J104402"
        sql &= ",tb1.J104403 as tb1_J104403"
        sql &= ",tb1.J104404 as tb1_J104404"
        sql &= ",tb1.J104405 as tb1_J104405"
        sql &= ",tb1.J104406 as tb1_J104406"
        sql &= ",tb1.J104407 as tb1_J104407"
        sql &= ",tb1.J104408 as tb1_J104408"
        sql &= ",tb1.J104409 as tb1_J104409"
        sql &= ",tb1.J104501 as tb1_J104501"
        sql &= ",tb1.J104502 as tb1_J104502"
        sql &= ",tb1.J104503 as tb1_J104503"
        sql &= ",tb1.J104504 as tb1_J104504"
        sql &= ",tb1.J104505 as tb1_J104505"
        sql &= ",tb1.J104506 as tb1_J104506"
        sql &= ",tb1.J104507 as tb1_J104507"
        sql &= ",tb1.J104508 as tb1_J104508"
        sql &= ",tb1.J104509 as tb1_J104509"
        sql &= ",tb1.J1201 as tb1_J1201"
        sql &= ",tb1.J1205 as tb1_J1205"
        sql &= ",tb1.J1211 as tb1_J1211"
        sql &= ",tb1.J1215 as tb1_J1215"
        sql &= ",tb1.J1321 as tb1_J1321"
        sql &= ",tb1.J1331 as tb1_J1331"
        ' J134101 to J134109 and J134501 to J134509 are summed into NCF27 and NCF28.
        sql &= ",tb1.J134101 as tb1_J134101"
        sql &= ",tb1.J134102 as tb1_J134102"
        sql &= ",tb1.J134103 as tb1_J134103"
        sql &= ",tb1.J134104 as tb1_J134104"
        sql &= ",tb1.J134105 as tb1_J134105"
        sql &= ",tb1.J134106 as tb1_J134106"
        sql &= ",tb1.J134107 as tb1_J134107"
        sql &= ",tb1.J134108 as tb1_J134108"
        sql &= ",tb1.J134109 as tb1_J134109"
        sql &= ",tb1.J134501 as tb1_J134501"
        sql &= ",tb1.J134502 as tb1_J134502"
        sql &= ",tb1.J134503 as tb1_J134503"
        sql &= ",tb1.J134504 as tb1_J134504"
        sql &= ",tb1.J134505 as tb1_J134505"
        sql &= ",tb1.J134506 as tb1_J134506"
        sql &= ",tb1.J134507 as tb1_J134507"
        sql &= ",tb1.J134508 as tb1_J134508"
        sql &= ",tb1.J134509 as tb1_J134509"
        sql &= ",tb1.J1501 as tb1_J1501"
        sql &= ",tb1.J1505 as tb1_J1505"
        sql &= ",tb1.J1511 as tb1_J1511"
        sql &= ",tb1.J1515 as tb1_J1515"
        sql &= ",tb1.J1621 as tb1_J1621"
        sql &= ",tb1.J1631 as tb1_J1631"
        ' J164101 to J164109 and J164501 to J164509 are summed into NCF35 and NCF36.
        sql &= ",tb1.J164101 as tb1_J164101"
        sql &= ",tb1.J164102 as tb1_J164102"
        sql &= ",tb1.J164103 as tb1_J164103"
        sql &= ",tb1.J164104 as tb1_J164104"
        sql &= ",tb1.J164105 as tb1_J164105"
        sql &= ",tb1.J164106 as tb1_J164106"
        sql &= ",tb1.J164107 as tb1_J164107"
        sql &= ",tb1.J164108 as tb1_J164108"
        sql &= ",tb1.J164109 as tb1_J164109"
        sql &= ",tb1.J164501 as tb1_J164501"
        sql &= ",tb1.J164502 as tb1_J164502"
        sql &= ",tb1.J164503 as tb1_J164503"
        sql &= ",tb1.J164504 as tb1_J164504"
        sql &= ",tb1.J164505 as tb1_J164505"
        sql &= ",tb1.J164506 as tb1_J164506"
        sql &= ",tb1.J164507 as tb1_J164507"
        sql &= ",tb1.J164508 as tb1_J164508"
        sql &= ",tb1.J164509 as tb1_J164509"
        sql &= ",tb1.J1801 as tb1_J1801"
        sql &= ",tb1.J1805 as tb1_J1805"
        sql &= ",tb1.J1811 as tb1_J1811"
        sql &= ",tb1.J1815 as tb1_J1815"
        sql &= ",tb1.J2021 as tb1_J2021"
        sql &= ",tb1.J2031 as tb1_J2031"
        sql &= ",tb1.J200101 as tb1_J200101"
        sql &= ",tb1.J200102 as tb1_J200102"
        sql &= ",tb1.J200103 as tb1_J200103"
        sql &= ",tb1.J200104 as tb1_J200104"
        sql &= ",tb1.J200105 as tb1_J200105"
        sql &= ",tb1.J200106 as tb1_J200106"
        sql &= ",tb1.J200107 as tb1_J200107"
        sql &= ",tb1.J200108 as tb1_J200108"
        sql &= ",tb1.J200109 as tb1_J200109"
        sql &= ",tb1.J200201 as tb1_J200201"
        sql &= ",tb1.J200202 as tb1_J200202"
        sql &= ",tb1.J200203 as tb1_J200203"
        sql &= ",tb1.J200204 as tb1_J200204"
        sql &= ",tb1.J200205 as tb1_J200205"
        sql &= ",tb1.J200206 as tb1_J200206"
        sql &= ",tb1.J200207 as tb1_J200207"
        sql &= ",tb1.J200208 as tb1_J200208"
        sql &= ",tb1.J200209 as tb1_J200209"
        sql &= ",tb1.J200301 as tb1_J200301"
        sql &= ",tb1.J200302 as tb1_J200302"
        sql &= ",tb1.J200303 as tb1_J200303"
        sql &= ",tb1.J200304 as tb1_J200304"
        sql &= ",tb1.J200305 as tb1_J200305"
        sql &= ",tb1.J200306 as tb1_J200306"
        sql &= ",tb1.J200307 as tb1_J200307"
        sql &= ",tb1.J200308 as tb1_J200308"
        sql &= ",tb1.J200309 as tb1_J200309"
        sql &= ",tb1.J200401 as tb1_J200401"
        sql &= ",tb1.J200402 as tb1_J200402"
        sql &= ",tb1.J200403 as tb1_J200403"
        sql &= ",tb1.J200404 as tb1_J200404"
        sql &= ",tb1.J200405 as tb1_J200405"
        sql &= ",tb1.J200406 as tb1_J200406"
        sql &= ",tb1.J200407 as tb1_J200407"
        sql &= ",tb1.J200408 as tb1_J200408"
        sql &= ",tb1.J200409 as tb1_J200409"
        ' J204101 to J204109 and J204501 to J204509 are summed into NCF23 and NCF24.
        sql &= ",tb1.J204001 as tb1_J204001"
        sql &= ",tb1.J204002 as tb1_J204002"
        sql &= ",tb1.J204003 as tb1_J204003"
        sql &= ",tb1.J204004 as tb1_J204004"
        sql &= ",tb1.J204005 as tb1_J204005"
        sql &= ",tb1.J204006 as tb1_J204006"
        sql &= ",tb1.J204007 as tb1_J204007"
        sql &= ",tb1.J204008 as tb1_J204008"
        sql &= ",tb1.J204009 as tb1_J204009"
        sql &= ",tb1.J204101 as tb1_J204101"
        sql &= ",tb1.J204102 as tb1_J204102"
        sql &= ",tb1.J204103 as tb1_J204103"
        sql &= ",tb1.J204104 as tb1_J204104"
        sql &= ",tb1.J204105 as tb1_J204105"
        sql &= ",tb1.J204106 as tb1_J204106"
        sql &= ",tb1.J204107 as tb1_J204107"
        sql &= ",tb1.J204108 as tb1_J204108"
        sql &= ",tb1.J204109 as tb1_J204109"
        sql &= ",tb1.J204401 as tb1_J204401"
        sql &= ",tb1.J204402 as tb1_J204402"
        sql &= ",tb1.J204403 as tb1_J204403"
        sql &= ",tb1.J204404 as tb1_J204404"
        sql &= ",tb1.J204405 as tb1_J204405"
        sql &= ",tb1.J204406 as tb1_J204406"
        sql &= ",tb1.J204407 as tb1_J204407"
        sql &= ",tb1.J204408 as tb1_J204408"
        sql &= ",tb1.J204409 as tb1_J204409"
        sql &= ",tb1.J204501 as tb1_J204501"
        sql &= ",tb1.J204502 as tb1_J204502"
        sql &= ",tb1.J204503 as tb1_J204503"
        sql &= ",tb1.J204504 as tb1_J204504"
        sql &= ",tb1.J204505 as tb1_J204505"
        sql &= ",tb1.J204506 as tb1_J204506"
        sql &= ",tb1.J204507 as tb1_J204507"
        sql &= ",tb1.J204508 as tb1_J204508"
        sql &= ",tb1.J204509 as tb1_J204509"
        sql &= ",tb1.J2201 as tb1_J2201"
        sql &= ",tb1.J2205 as tb1_J2205"
        sql &= ",tb1.J2211 as tb1_J2211"
        sql &= ",tb1.J2215 as tb1_J2215"
        sql &= ",tb1.J2321 as tb1_J2321"
        sql &= ",tb1.J2331 as tb1_J2331"
        ' J234101 to J234109 and J234501 to J234509 are summed into NCF31 and NCF32.
        sql &= ",tb1.J234101 as tb1_J234101"
        sql &= ",tb1.J234102 as tb1_J234102"
        sql &= ",tb1.J234103 as tb1_J234103"
        sql &= ",tb1.J234104 as tb1_J234104"
        sql &= ",tb1.J234105 as tb1_J234105"
        sql &= ",tb1.J234106 as tb1_J234106"
        sql &= ",tb1.J234107 as tb1_J234107"
        sql &= ",tb1.J234108 as tb1_J234108"
        sql &= ",tb1.J234109 as tb1_J234109"
        sql &= ",tb1.J234501 as tb1_J234501"
        sql &= ",tb1.J234502 as tb1_J234502"
        sql &= ",tb1.J234503 as tb1_J234503"
        sql &= ",tb1.J234504 as tb1_J234504"
        sql &= ",tb1.J234505 as tb1_J234505"
        sql &= ",tb1.J234506 as tb1_J234506"
        sql &= ",tb1.J234507 as tb1_J234507"
        sql &= ",tb1.J234508 as tb1_J234508"
        sql &= ",tb1.J234509 as tb1_J234509"
        sql &= ",tb1.J2501 as tb1_J2501"
        sql &= ",tb1.J2505 as tb1_J2505"
        sql &= ",tb1.J2511 as tb1_J2511"
        sql &= ",tb1.J2515 as tb1_J2515"
        sql &= ",tb1.J2621 as tb1_J2621"
        sql &= ",tb1.J2631 as tb1_J2631"
        ' J264101 to J264109 and J264501 to J264509 are summed into NCF39 and NCF40.
        sql &= ",tb1.J264101 as tb1_J264101"
        sql &= ",tb1.J264102 as tb1_J264102"
        sql &= ",tb1.J264103 as tb1_J264103"
        sql &= ",tb1.J264104 as tb1_J264104"
        sql &= ",tb1.J264105 as tb1_J264105"
        sql &= ",tb1.J264106 as tb1_J264106"
        sql &= ",tb1.J264107 as tb1_J264107"
        sql &= ",tb1.J264108 as tb1_J264108"
        sql &= ",tb1.J264109 as tb1_J264109"
        sql &= ",tb1.J264501 as tb1_J264501"
        sql &= ",tb1.J264502 as tb1_J264502"
        sql &= ",tb1.J264503 as tb1_J264503"
        sql &= ",tb1.J264504 as tb1_J264504"
        sql &= ",tb1.J264505 as tb1_J264505"
        sql &= ",tb1.J264506 as tb1_J264506"
        sql &= ",tb1.J264507 as tb1_J264507"
        sql &= ",tb1.J264508 as tb1_J264508"
        sql &= ",tb1.J264509 as tb1_J264509"
        sql &= ",tb1.J2801 as tb1_J2801"
        sql &= ",tb1.J2805 as tb1_J2805"
        sql &= ",tb1.J2811 as tb1_J2811"
        sql &= ",tb1.J2815 as tb1_J2815"
        ' The rows read here are also the rows the loop updates, one UPDATE per row.
        sql &= " from JISY07011 as tb1"
        ' FiscalYear is quoted with single quotes doubled, while the numeric values are inserted
        ' unquoted. With gikbn1 = 0 the first branch reads "0 = 0" and keeps only HCD =
        ' InsurerNumber. With gikbn1 = 1 the second branch keeps rows whose 保険者マスタ entry for the
        ' same TCD and HCD has SEL = 1. The HCD range of 300 to 887 and DIV = 06 apply in both
        ' cases, so an InsurerNumber outside that range matches nothing.
        sql &= "  where tb1.NENDO =  '" & Replace(CStr(FiscalYear), "'", "''") & "'  and  tb1.TCD =  " & PrefectureNumber.ToString & "  and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0) or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1))  and  tb1.HCD between 300 and 887  and  tb1.DIV = 06 "
        Try

            ' ExecuteSql2 returns an open reader for the SELECT; each UPDATE later goes through
            ' ExecuteSql while this reader is still open.
            dr1 = _database.ExecuteSql2(sql)
            ' With no matching rows the loop is skipped and the method still returns True.
            If dr1.HasRows Then
                ' Each pass handles one JISY07011 row: it gathers twelve lookups and twelve row
                ' sums, then issues a single UPDATE for that row.
                Do While dr1.Read()

                    ' The assignment converts NENDO to Date, so a NENDO value that cannot convert
                    ' stops the whole run at this row through the Catch.
                    Dim Dnendo As Date = dr1("tb1_NENDO")

                    ' Every Refer2 lookup from here to the UPDATE reads JISY08K7; only the six DIV
                    ' 07 lookups inside the UPDATE read JISY07011.
                    Dim gﾌｧｲﾙ名 As String = "JISY08K7"

                    ' The column expression is passed to Refer2 as text. This first expression
                    ' pairs J0011/J0015, J0071/J0075 and J0171/J0175, and each KBN code below is
                    ' queried with it and with the second expression.
                    Dim gｶﾗﾑ名 As String = "J0011-J0015+J0071-J0075+J0171-J0175"

                    ' The filter ties the lookup to the current row's NENDO, TCD and HCD and adds
                    ' a KBN literal. NENDO and KBN are quoted, and TCD and HCD are inserted as
                    ' bare numbers.
                    Dim gｶﾗﾑ条件 As String = _
                                    "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " & _
                                    "TCD" & " = " & dr1("tb1_TCD") & " And " & _
                                        "HCD" & " = " & dr1("tb1_HCD") & " And " & _
                                    "KBN" & " = " & "'7114'"

                    'NewColumnValue
                    Dim NCF17 As Decimal = Refer2(gﾌｧｲﾙ名, gｶﾗﾑ名, gｶﾗﾑ条件, "")

                    ' The same filter is used with the second expression to give NCF18. The next
                    ' two values are plain sums of nine reader columns each. CDec raises an
                    ' exception on a DBNull column, which ends the run through the Catch. For
                    ' example, nine columns each holding 1 give NCF19 = 9.
                    gﾌｧｲﾙ名 = "JISY08K7"
                    gｶﾗﾑ名 = "J0031-J0035+J0051-J0055+J0091-J0095+J0111-J0115+J0161-J0165"
                    gｶﾗﾑ条件 = _
                            "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " & _
                            "TCD" & " = " & dr1("tb1_TCD") & " And " & _
                                "HCD" & " = " & dr1("tb1_HCD") & " And " & _
                            "KBN" & " = " & "'7114'"

                    'NewColumnValue
                    Dim NCF18 As Decimal = Refer2(gﾌｧｲﾙ名, gｶﾗﾑ名, gｶﾗﾑ条件, "")


                    'NewColumnValue
                    Dim NCF19 As Decimal = _
                    CDec(dr1("tb1_J104101")) + CDec(dr1("tb1_J104102")) + CDec(dr1("tb1_J104103")) + CDec(dr1("tb1_J104104")) + _
                    CDec(dr1("tb1_J104105")) + CDec(dr1("tb1_J104106")) + CDec(dr1("tb1_J104107")) + CDec(dr1("tb1_J104108")) + _
                    CDec(dr1("tb1_J104109"))


                    'NewColumnValue
                    Dim NCF20 As Decimal = _
                    CDec(dr1("tb1_J104501")) + CDec(dr1("tb1_J104502")) + CDec(dr1("tb1_J104503")) + CDec(dr1("tb1_J104504")) + _
                    CDec(dr1("tb1_J104505")) + CDec(dr1("tb1_J104506")) + CDec(dr1("tb1_J104507")) + CDec(dr1("tb1_J104508")) + _
                    CDec(dr1("tb1_J104509"))
                    ' KBN 7214 produces NCF21 and NCF22, and these feed the J20xx block of the
                    ' UPDATE, not the J13xx block. The computation order here therefore differs
                    ' from the order of the SET clauses.
                    gﾌｧｲﾙ名 = "JISY08K7"
                    gｶﾗﾑ名 = "J0011-J0015+J0071-J0075+J0171-J0175"
                    gｶﾗﾑ条件 = _
                                    "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " & _
                                    "TCD" & " = " & dr1("tb1_TCD") & " And " & _
                                        "HCD" & " = " & dr1("tb1_HCD") & " And " & _
                                    "KBN" & " = " & "'7214'"

                    'NewColumnValue
                    Dim NCF21 As Decimal = Refer2(gﾌｧｲﾙ名, gｶﾗﾑ名, gｶﾗﾑ条件, "")

                    ' Second expression for KBN 7214 gives NCF22, which is written to J2031. NCF23
                    ' and NCF24 then sum the J2041xx and J2045xx groups for J2201 and J2205.
                    gﾌｧｲﾙ名 = "JISY08K7"
                    gｶﾗﾑ名 = "J0031-J0035+J0051-J0055+J0091-J0095+J0111-J0115+J0161-J0165"
                    gｶﾗﾑ条件 = _
                            "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " & _
                            "TCD" & " = " & dr1("tb1_TCD") & " And " & _
                                "HCD" & " = " & dr1("tb1_HCD") & " And " & _
                            "KBN" & " = " & "'7214'"

                    'NewColumnValue
                    Dim NCF22 As Decimal = Refer2(gﾌｧｲﾙ名, gｶﾗﾑ名, gｶﾗﾑ条件, "")


                    'NewColumnValue
                    Dim NCF23 As Decimal = _
                    CDec(dr1("tb1_J204101")) + CDec(dr1("tb1_J204102")) + CDec(dr1("tb1_J204103")) + CDec(dr1("tb1_J204104")) + _
                    CDec(dr1("tb1_J204105")) + CDec(dr1("tb1_J204106")) + CDec(dr1("tb1_J204107")) + CDec(dr1("tb1_J204108")) + _
                    CDec(dr1("tb1_J204109"))


                    'NewColumnValue
                    Dim NCF24 As Decimal = _
                    CDec(dr1("tb1_J204501")) + CDec(dr1("tb1_J204502")) + CDec(dr1("tb1_J204503")) + CDec(dr1("tb1_J204504")) + _
                    CDec(dr1("tb1_J204505")) + CDec(dr1("tb1_J204506")) + CDec(dr1("tb1_J204507")) + CDec(dr1("tb1_J204508")) + _
                    CDec(dr1("tb1_J204509"))
                    ' KBN 7115 gives NCF25 and NCF26 for J1321 and J1331, and NCF27 and NCF28 sum
                    ' the J1341xx and J1345xx groups for J1501 and J1505.
                    gﾌｧｲﾙ名 = "JISY08K7"
                    gｶﾗﾑ名 = "J0011-J0015+J0071-J0075+J0171-J0175"
                    gｶﾗﾑ条件 = _
                                    "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " & _
                                    "TCD" & " = " & dr1("tb1_TCD") & " And " & _
                                        "HCD" & " = " & dr1("tb1_HCD") & " And " & _
                                    "KBN" & " = " & "'7115'"

                    'NewColumnValue
                    Dim NCF25 As Decimal = Refer2(gﾌｧｲﾙ名, gｶﾗﾑ名, gｶﾗﾑ条件, "")

                    ' Second expression for KBN 7115; the filter is rebuilt from the same reader
                    ' values, so only the KBN literal and the expression differ between blocks.
                    gﾌｧｲﾙ名 = "JISY08K7"
                    gｶﾗﾑ名 = "J0031-J0035+J0051-J0055+J0091-J0095+J0111-J0115+J0161-J0165"
                    gｶﾗﾑ条件 = _
                            "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " & _
                            "TCD" & " = " & dr1("tb1_TCD") & " And " & _
                                "HCD" & " = " & dr1("tb1_HCD") & " And " & _
                            "KBN" & " = " & "'7115'"

                    'NewColumnValue
                    Dim NCF26 As Decimal = Refer2(gﾌｧｲﾙ名, gｶﾗﾑ名, gｶﾗﾑ条件, "")


                    'NewColumnValue
                    Dim NCF27 As Decimal = _
                    CDec(dr1("tb1_J134101")) + CDec(dr1("tb1_J134102")) + CDec(dr1("tb1_J134103")) + CDec(dr1("tb1_J134104")) + _
                    CDec(dr1("tb1_J134105")) + CDec(dr1("tb1_J134106")) + CDec(dr1("tb1_J134107")) + CDec(dr1("tb1_J134108")) + _
                    CDec(dr1("tb1_J134109"))


                    'NewColumnValue
                    Dim NCF28 As Decimal = _
                    CDec(dr1("tb1_J134501")) + CDec(dr1("tb1_J134502")) + CDec(dr1("tb1_J134503")) + CDec(dr1("tb1_J134504")) + _
                    CDec(dr1("tb1_J134505")) + CDec(dr1("tb1_J134506")) + CDec(dr1("tb1_J134507")) + CDec(dr1("tb1_J134508")) + _
                    CDec(dr1("tb1_J134509"))
                    ' KBN 7215 gives NCF29 and NCF30 for J2321 and J2331, and NCF31 and NCF32 sum
                    ' the J2341xx and J2345xx groups for J2501 and J2505.
                    gﾌｧｲﾙ名 = "JISY08K7"
                    gｶﾗﾑ名 = "J0011-J0015+J0071-J0075+J0171-J0175"
                    gｶﾗﾑ条件 = _
                                    "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " & _
                                    "TCD" & " = " & dr1("tb1_TCD") & " And " & _
                                        "HCD" & " = " & dr1("tb1_HCD") & " And " & _
                                    "KBN" & " = " & "'7215'"

                    'NewColumnValue
                    Dim NCF29 As Decimal = Refer2(gﾌｧｲﾙ名, gｶﾗﾑ名, gｶﾗﾑ条件, "")

                    ' Second expression for KBN 7215; this and each other block issue their own
                    ' Refer2 call, so each row triggers twelve JISY08K7 lookups plus six DIV 07
                    ' lookups.
                    gﾌｧｲﾙ名 = "JISY08K7"
                    gｶﾗﾑ名 = "J0031-J0035+J0051-J0055+J0091-J0095+J0111-J0115+J0161-J0165"
                    gｶﾗﾑ条件 = _
                            "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " & _
                            "TCD" & " = " & dr1("tb1_TCD") & " And " & _
                                "HCD" & " = " & dr1("tb1_HCD") & " And " & _
                            "KBN" & " = " & "'7215'"

                    'NewColumnValue
                    Dim NCF30 As Decimal = Refer2(gﾌｧｲﾙ名, gｶﾗﾑ名, gｶﾗﾑ条件, "")


                    'NewColumnValue
                    Dim NCF31 As Decimal = _
                    CDec(dr1("tb1_J234101")) + CDec(dr1("tb1_J234102")) + CDec(dr1("tb1_J234103")) + CDec(dr1("tb1_J234104")) + _
                    CDec(dr1("tb1_J234105")) + CDec(dr1("tb1_J234106")) + CDec(dr1("tb1_J234107")) + CDec(dr1("tb1_J234108")) + _
                    CDec(dr1("tb1_J234109"))


                    'NewColumnValue
                    Dim NCF32 As Decimal = _
                    CDec(dr1("tb1_J234501")) + CDec(dr1("tb1_J234502")) + CDec(dr1("tb1_J234503")) + CDec(dr1("tb1_J234504")) + _
                    CDec(dr1("tb1_J234505")) + CDec(dr1("tb1_J234506")) + CDec(dr1("tb1_J234507")) + CDec(dr1("tb1_J234508")) + _
                    CDec(dr1("tb1_J234509"))
                    ' KBN 7116 gives NCF33 and NCF34 for J1621 and J1631, and NCF35 and NCF36 sum
                    ' the J1641xx and J1645xx groups for J1801 and J1805.
                    gﾌｧｲﾙ名 = "JISY08K7"
                    gｶﾗﾑ名 = "J0011-J0015+J0071-J0075+J0171-J0175"
                    gｶﾗﾑ条件 = _
                                    "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " & _
                                    "TCD" & " = " & dr1("tb1_TCD") & " And " & _
                                        "HCD" & " = " & dr1("tb1_HCD") & " And " & _
                                    "KBN" & " = " & "'7116'"

                    'NewColumnValue
                    Dim NCF33 As Decimal = Refer2(gﾌｧｲﾙ名, gｶﾗﾑ名, gｶﾗﾑ条件, "")

                    ' Second expression for KBN 7116, paired with the first exactly as in the
                    ' earlier KBN blocks.
                    gﾌｧｲﾙ名 = "JISY08K7"
                    gｶﾗﾑ名 = "J0031-J0035+J0051-J0055+J0091-J0095+J0111-J0115+J0161-J0165"
                    gｶﾗﾑ条件 = _
                            "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " & _
                            "TCD" & " = " & dr1("tb1_TCD") & " And " & _
                                "HCD" & " = " & dr1("tb1_HCD") & " And " & _
                            "KBN" & " = " & "'7116'"

                    'NewColumnValue
                    Dim NCF34 As Decimal = Refer2(gﾌｧｲﾙ名, gｶﾗﾑ名, gｶﾗﾑ条件, "")


                    'NewColumnValue
                    Dim NCF35 As Decimal = _
                    CDec(dr1("tb1_J164101")) + CDec(dr1("tb1_J164102")) + CDec(dr1("tb1_J164103")) + CDec(dr1("tb1_J164104")) + _
                    CDec(dr1("tb1_J164105")) + CDec(dr1("tb1_J164106")) + CDec(dr1("tb1_J164107")) + CDec(dr1("tb1_J164108")) + _
                    CDec(dr1("tb1_J164109"))


                    'NewColumnValue
                    Dim NCF36 As Decimal = _
                    CDec(dr1("tb1_J164501")) + CDec(dr1("tb1_J164502")) + CDec(dr1("tb1_J164503")) + CDec(dr1("tb1_J164504")) + _
                    CDec(dr1("tb1_J164505")) + CDec(dr1("tb1_J164506")) + CDec(dr1("tb1_J164507")) + CDec(dr1("tb1_J164508")) + _
                    CDec(dr1("tb1_J164509"))
                    ' KBN 7216 gives NCF37 and NCF38 for J2621 and J2631, and NCF39 and NCF40 sum
                    ' the J2641xx and J2645xx groups for J2801 and J2805.
                    gﾌｧｲﾙ名 = "JISY08K7"
                    gｶﾗﾑ名 = "J0011-J0015+J0071-J0075+J0171-J0175"
                    gｶﾗﾑ条件 = _
                                    "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " & _
                                    "TCD" & " = " & dr1("tb1_TCD") & " And " & _
                                        "HCD" & " = " & dr1("tb1_HCD") & " And " & _
                                    "KBN" & " = " & "'7216'"

                    'NewColumnValue
                    Dim NCF37 As Decimal = Refer2(gﾌｧｲﾙ名, gｶﾗﾑ名, gｶﾗﾑ条件, "")

                    ' Second expression for KBN 7216, the last lookup before the UPDATE is
                    ' assembled.
                    gﾌｧｲﾙ名 = "JISY08K7"
                    gｶﾗﾑ名 = "J0031-J0035+J0051-J0055+J0091-J0095+J0111-J0115+J0161-J0165"
                    gｶﾗﾑ条件 = _
                            "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " & _
                            "TCD" & " = " & dr1("tb1_TCD") & " And " & _
                                "HCD" & " = " & dr1("tb1_HCD") & " And " & _
                            "KBN" & " = " & "'7216'"

                    'NewColumnValue
                    Dim NCF38 As Decimal = Refer2(gﾌｧｲﾙ名, gｶﾗﾑ名, gｶﾗﾑ条件, "")


                    'NewColumnValue
                    Dim NCF39 As Decimal = _
                    CDec(dr1("tb1_J264101")) + CDec(dr1("tb1_J264102")) + CDec(dr1("tb1_J264103")) + CDec(dr1("tb1_J264104")) + _
                    CDec(dr1("tb1_J264105")) + CDec(dr1("tb1_J264106")) + CDec(dr1("tb1_J264107")) + CDec(dr1("tb1_J264108")) + _
                    CDec(dr1("tb1_J264109"))


                    'NewColumnValue
                    Dim NCF40 As Decimal = _
                    CDec(dr1("tb1_J264501")) + CDec(dr1("tb1_J264502")) + CDec(dr1("tb1_J264503")) + CDec(dr1("tb1_J264504")) + _
                    CDec(dr1("tb1_J264505")) + CDec(dr1("tb1_J264506")) + CDec(dr1("tb1_J264507")) + CDec(dr1("tb1_J264508")) + _
                    CDec(dr1("tb1_J264509"))
                    ' The sql variable is reused here; the SELECT text is no longer needed once
                    ' the reader is open.
                    sql = "UPDATE JISY07011 SET "
                    ' NENDO, TCD, HCD, DIV and CHKKEY are set to the values just read from the
                    ' same row, so they keep their values. CHKKEY has its single quotes doubled
                    ' before it is quoted.
                    sql += " NENDO =  '" & dr1("tb1_NENDO") & "'"
                    sql += ",TCD =  " & dr1("tb1_TCD")
                    sql += ",HCD =  " & dr1("tb1_HCD")
                    sql += ",DIV =  " & dr1("tb1_DIV")
                    sql += ",CHKKEY =  '" & Replace(dr1("tb1_CHKKEY").ToString, "'", "''") & "'"

                    ' In Visual Basic, + binds tighter than &, so each total in the SET clauses
                    ' below is added as a Decimal before it is turned into text.
                    sql += ",J1021 =  " & NCF17
                    sql += ",J1031 =  " & NCF18
                    sql += ",J1201 =  " & NCF19
                    sql += ",J1205 =  " & NCF20
                    ' For J1211, NCF17 = 100, NCF18 = 20 and NCF19 = 9 give 129. J1215 shares the
                    ' first two terms but ends with NCF20.
                    sql += ",J1211 =  " & NCF17 + NCF18 + NCF19
                    sql += ",J1215 =  " & NCF17 + NCF18 + NCF20

                    ' The J13xx and J15xx block repeats the pattern with KBN 7115 values and the
                    ' J1341xx and J1345xx sums, without any DIV 07 term.
                    sql += ",J1321 =  " & NCF25
                    sql += ",J1331 =  " & NCF26
                    sql += ",J1501 =  " & NCF27
                    sql += ",J1505 =  " & NCF28
                    sql += ",J1511 =  " & NCF25 + NCF26 + NCF27
                    sql += ",J1515 =  " & NCF25 + NCF26 + NCF28

                    ' The J16xx and J18xx block uses the KBN 7116 values and the J1641xx and
                    ' J1645xx sums, again without a DIV 07 term.
                    sql += ",J1621 =  " & NCF33
                    sql += ",J1631 =  " & NCF34
                    sql += ",J1801 =  " & NCF35
                    sql += ",J1805 =  " & NCF36
                    sql += ",J1811 =  " & NCF33 + NCF34 + NCF35
                    sql += ",J1815 =  " & NCF33 + NCF34 + NCF36

                    ' The J20xx and J22xx block takes the KBN 7214 values and the J2041xx and
                    ' J2045xx sums. Unlike the J1xxx blocks, its two totals also add a DIV 07
                    ' figure.
                    sql += ",J2021 =  " & NCF21
                    sql += ",J2031 =  " & NCF22
                    sql += ",J2201 =  " & NCF23
                    sql += ",J2205 =  " & NCF24
                    ' The extra term reads J2201 from the DIV 07 row with the same NENDO, TCD and
                    ' HCD, as it stands when this row is processed. For example, 100 + 20 + 9 + 40
                    ' stores 169. If that DIV 07 row is updated later, this total keeps the
                    ' earlier value.
                    sql += ",J2211 =  " & NCF21 + NCF22 + NCF23 + Refer2("JISY07011", "J2201", "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "DIV" & " = " & "07", "")
                    ' Same as J2211, but it adds NCF24 and the DIV 07 row's J2205.
                    sql += ",J2215 =  " & NCF21 + NCF22 + NCF24 + Refer2("JISY07011", "J2205", "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "DIV" & " = " & "07", "")

                    ' The J23xx and J25xx block takes the KBN 7215 values and the J2341xx and
                    ' J2345xx sums.
                    sql += ",J2321 =  " & NCF29
                    sql += ",J2331 =  " & NCF30
                    sql += ",J2501 =  " & NCF31
                    sql += ",J2505 =  " & NCF32
                    ' NCF29 + NCF30 + NCF31 plus the DIV 07 row's J2501; J2515 below follows the
                    ' same rule with NCF32 and J2505.
                    sql += ",J2511 =  " & NCF29 + NCF30 + NCF31 + Refer2("JISY07011", "J2501", "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "DIV" & " = " & "07", "")
                    sql += ",J2515 =  " & NCF29 + NCF30 + NCF32 + Refer2("JISY07011", "J2505", "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "DIV" & " = " & "07", "")

                    ' The J26xx and J28xx block takes the KBN 7216 values and the J2641xx and
                    ' J2645xx sums.
                    sql += ",J2621 =  " & NCF37
                    sql += ",J2631 =  " & NCF38
                    sql += ",J2801 =  " & NCF39
                    sql += ",J2805 =  " & NCF40
                    ' NCF37 + NCF38 + NCF39 plus the DIV 07 row's J2801; J2815 uses NCF40 and
                    ' J2805 instead.
                    sql += ",J2811 =  " & NCF37 + NCF38 + NCF39 + Refer2("JISY07011", "J2801", "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "DIV" & " = " & "07", "")
                    sql += ",J2815 =  " & NCF37 + NCF38 + NCF40 + Refer2("JISY07011", "J2805", "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "DIV" & " = " & "07", "")

                    ' Keying on PKSEQ means exactly the row read in this pass is updated.
                    sql += " where PKSEQ = " & dr1("tb1_PKSEQ") & ";"

                    ' Each UPDATE runs right away, so rows already processed stay updated if a
                    ' later row raises an exception.
                    _database.ExecuteSql(sql)

                Loop

            End If

            ' This line is reached only after every row's UPDATE has run.
            bln = True

        Catch ex As Exception

            ' The message box shows the error before rethrowing, and execution waits until the
            ' user dismisses it.
            MsgBox(ex.Message)
            ' The new exception's message starts with the method name and keeps the original as
            ' InnerException.
            Throw New Exception("J060112更51 " & ex.Message, ex)

        Finally
            ' The reader is disposed after success and after a failure, once ExecuteSql2 has
            ' returned it.
            If dr1 IsNot Nothing Then dr1.Dispose()

        End Try

        ' Reached only when no exception was thrown, so the value returned here is True.
        Return bln

    End Function

End Class
