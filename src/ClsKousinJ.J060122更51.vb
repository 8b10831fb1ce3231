' Recalculates eighteen total columns of the JISY07011 rows that match the class's FiscalYear,
' PrefectureNumber and insurer selection, for DIV 8 and HCD 300 to 887. One select reads the
' candidate rows. For each row, six Refer2 calls read amounts from JISY08K7 for KBN 7224, 7225 and
' 7226, and nine-column groups of the row itself are summed. The results are combined and written
' back by PKSEQ with one UPDATE per row, issued while the reader is still open on the shared
' _database. Option Strict Off is what lets the untyped reader values be assigned straight to Date
' and Decimal variables.
Option Strict Off
Imports System.Data.Odbc

Partial Public Class ClsKousinJ

    ''' <summary>
    ''' gikbn1 picks the scope: 0 means only the row for InsurerNumber, 1 means every insurer
    ''' flagged in 保険者マスタ. The function returns True when it finishes and throws otherwise, so it
    ''' never returns False.
    ''' </summary>
    Public Function J060122更51(gikbn1 As Integer) As Boolean
        Dim dr As OdbcDataReader = Nothing
        ' Set to True only after every row has been updated; an exception skips that assignment
        ' and leaves through the Catch.
        Dim rtn As Boolean = False
        ' The column list covers the whole J2/J20/J23/J26/J28 block of the row, but the loop reads
        ' only the keys, CHKKEY and the J2041xx, J2045xx, J2341xx, J2345xx, J2641xx and J2645xx
        ' groups.
        Dim sql As String = "select "
        sql &= " tb1.PKSEQ as tb1_PKSEQ"
        sql &= ",tb1.NENDO as tb1_NENDO"
        sql &= ",tb1.TUKI as tb1_TUKI"
        sql &= ",tb1.TCD as tb1_TCD"
        sql &= ",tb1.HCD as tb1_HCD"
        sql &= ",tb1.DIV as tb1_DIV"
        sql &= ",tb1.CHKKEY as tb1_CHKKEY"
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
        sql &= " from JISY07011 as tb1"
        ' gikbn1 is pasted into both branches so that exactly one branch can be true. With gikbn1
        ' = 0 and InsurerNumber 350, only HCD 350 qualifies. With gikbn1 = 1, any HCD whose master
        ' row for the same TCD/HCD has SEL = 1 qualifies. Any other gikbn1 matches nothing. The
        ' subquery is compared as a single value, so it relies on at most one master row per
        ' TCD/HCD pair. The HCD range still applies in both cases, so InsurerNumber 900 selects
        ' nothing.
        sql &= "  where tb1.NENDO =  '" & FiscalYear & "' " & _
         " and  tb1.TCD =  " & Me.PrefectureNumber.ToString & " " & _
         " and  ((tb1.HCD =  " & InsurerNumber.ToString & " " & _
         " and   " & gikbn1.ToString & " = 0) " & _
         "or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1)) " & _
         " and  tb1.HCD between 300 and 887" & _
         " and  tb1.DIV = 08 "

        Try
            ' The reader stays open for the whole loop, and each row's UPDATE runs through the
            ' same _database object before the next Read.
            dr = _database.ExecuteSql2(sql)
            ' With no matching rows the loop is skipped and the method still reports success
            ' without writing anything.
            If dr.HasRows = True Then
                Do Until dr.Read = False

                    ' The implicit conversion needs NENDO to be convertible to a Date; a value
                    ' that is not throws and aborts the remaining rows.
                    Dim J1年度 As Date = dr("tb1_NENDO")
                    ' The second argument is a column expression evaluated against JISY08K7. The
                    ' third argument is a filter built from this row's NENDO (quoted), TCD and HCD
                    ' (unquoted) and a fixed KBN. KBN '7224' feeds the J2021/J2201 group of
                    ' totals.
                    Dim 計1_1 As Decimal = Refer2("JISY08K7", "J0011-J0015+J0071-J0075+J0171-J0175", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "KBN" & " = " & "'7224'", "")
                    ' Uses the same filter as the line above with the second expression. That
                    ' result lands in J2031 and is added into J2211 and J2215.
                    Dim 計1_2 As Decimal = Refer2("JISY08K7", "J0031-J0035+J0051-J0055+J0091-J0095+J0111-J0115+J0161-J0165", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "KBN" & " = " & "'7224'", "")

                    ' Each Decimal assignment converts the reader value implicitly, so a NULL in
                    ' any of these columns raises an invalid cast and stops the run.
                    Dim J20420A As Decimal = dr("tb1_J204101")
                    Dim J20421A As Decimal = dr("tb1_J204102")
                    Dim J20422A As Decimal = dr("tb1_J204103")
                    Dim J20423A As Decimal = dr("tb1_J204104")
                    Dim J20424A As Decimal = dr("tb1_J204105")
                    Dim J20425A As Decimal = dr("tb1_J204106")
                    Dim J20426A As Decimal = dr("tb1_J204107")
                    Dim J20427A As Decimal = dr("tb1_J204108")
                    Dim J20428A As Decimal = dr("tb1_J204109")
                    ' This second group of nine columns is summed separately. It differs from the
                    ' first only in the total it feeds: J2205/J2215 instead of J2201/J2211.
                    Dim J20452A As Decimal = dr("tb1_J204501")
                    Dim J20453A As Decimal = dr("tb1_J204502")
                    Dim J20454A As Decimal = dr("tb1_J204503")
                    Dim J20455A As Decimal = dr("tb1_J204504")
                    Dim J20456A As Decimal = dr("tb1_J204505")
                    Dim J20457A As Decimal = dr("tb1_J204506")
                    Dim J20458A As Decimal = dr("tb1_J204507")
                    Dim J20459A As Decimal = dr("tb1_J204508")
                    Dim J20460A As Decimal = dr("tb1_J204509")

                    ' With J204101..J204109 holding 1 through 9, this yields 45, which is written
                    ' to J2201.
                    Dim 計A_1 As Decimal = J20420A _
                                            + J20421A _
                                            + J20422A _
                                            + J20423A _
                                            + J20424A _
                                            + J20425A _
                                            + J20426A _
                                            + J20427A _
                                            + J20428A

                    ' This sum is written to J2205 and becomes the third term of J2215.
                    Dim 計A_2 As Decimal = J20452A _
                                            + J20453A _
                                            + J20454A _
                                            + J20455A _
                                            + J20456A _
                                            + J20457A _
                                            + J20458A _
                                            + J20459A _
                                            + J20460A

                    ' This repeats the KBN 7224 lookup pattern with KBN '7225', whose results feed
                    ' the J2321/J2331 and J25xx totals.
                    Dim 計1_3 As Decimal = Refer2("JISY08K7", "J0011-J0015+J0071-J0075+J0171-J0175", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "KBN" & " = " & "'7225'", "")
                    Dim 計1_4 As Decimal = Refer2("JISY08K7", "J0031-J0035+J0051-J0055+J0091-J0095+J0111-J0115+J0161-J0165", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "KBN" & " = " & "'7225'", "")

                    ' The J2341xx columns play the role for KBN 7225 that J2041xx plays for 7224.
                    Dim J23441A As Decimal = dr("tb1_J234101")
                    Dim J23442A As Decimal = dr("tb1_J234102")
                    Dim J23443A As Decimal = dr("tb1_J234103")
                    Dim J23444A As Decimal = dr("tb1_J234104")
                    Dim J23445A As Decimal = dr("tb1_J234105")
                    Dim J23446A As Decimal = dr("tb1_J234106")
                    Dim J23447A As Decimal = dr("tb1_J234107")
                    Dim J23448A As Decimal = dr("tb1_J234108")
                    Dim J23449A As Decimal = dr("tb1_J234109")

                    ' The J2345xx columns mirror J2045xx and feed J2505 and J2515.
                    Dim J23465A As Decimal = dr("tb1_J234501")
                    Dim J23466A As Decimal = dr("tb1_J234502")
                    Dim J23467A As Decimal = dr("tb1_J234503")
                    Dim J23468A As Decimal = dr("tb1_J234504")
                    Dim J23469A As Decimal = dr("tb1_J234505")
                    Dim J23470A As Decimal = dr("tb1_J234506")
                    Dim J23471A As Decimal = dr("tb1_J234507")
                    Dim J23472A As Decimal = dr("tb1_J234508")
                    Dim J23473A As Decimal = dr("tb1_J234509")

                    ' Written to J2501 and added into J2511.
                    Dim 計D_1 As Decimal = J23441A _
                                            + J23442A _
                                            + J23443A _
                                            + J23444A _
                                            + J23445A _
                                            + J23446A _
                                            + J23447A _
                                            + J23448A _
                                            + J23449A

                    ' Written to J2505 and added into J2515.
                    Dim 計D_2 As Decimal = J23465A _
                                            + J23466A _
                                            + J23467A _
                                            + J23468A _
                                            + J23469A _
                                            + J23470A _
                                            + J23471A _
                                            + J23472A _
                                            + J23473A

                    ' This is the third repetition of the lookup pattern, with KBN '7226' feeding
                    ' J2621, J2631 and the J28xx totals.
                    Dim 計1_5 As Decimal = Refer2("JISY08K7", "J0011-J0015+J0071-J0075+J0171-J0175", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "KBN" & " = " & "'7226'", "")
                    Dim 計1_6 As Decimal = Refer2("JISY08K7", "J0031-J0035+J0051-J0055+J0091-J0095+J0111-J0115+J0161-J0165", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "KBN" & " = " & "'7226'", "")

                    ' The J2641xx group serves KBN 7226 in the same way the earlier groups serve
                    ' 7224 and 7225.
                    Dim J26441A As Decimal = dr("tb1_J264101")
                    Dim J26442A As Decimal = dr("tb1_J264102")
                    Dim J26443A As Decimal = dr("tb1_J264103")
                    Dim J26444A As Decimal = dr("tb1_J264104")
                    Dim J26445A As Decimal = dr("tb1_J264105")
                    Dim J26446A As Decimal = dr("tb1_J264106")
                    Dim J26447A As Decimal = dr("tb1_J264107")
                    Dim J26448A As Decimal = dr("tb1_J264108")
                    Dim J26449A As Decimal = dr("tb1_J264109")

                    ' The J2645xx group feeds J2805 and J2815.
                    Dim J26465A As Decimal = dr("tb1_J264501")
                    Dim J26466A As Decimal = dr("tb1_J264502")
                    Dim J26467A As Decimal = dr("tb1_J264503")
                    Dim J26468A As Decimal = dr("tb1_J264504")
                    Dim J26469A As Decimal = dr("tb1_J264505")
                    Dim J26470A As Decimal = dr("tb1_J264506")
                    Dim J26471A As Decimal = dr("tb1_J264507")
                    Dim J26472A As Decimal = dr("tb1_J264508")
                    Dim J26473A As Decimal = dr("tb1_J264509")

                    ' Written to J2801 and added into J2811.
                    Dim 計F_1 As Decimal = J26441A _
                                            + J26442A _
                                            + J26443A _
                                            + J26444A _
                                            + J26445A _
                                            + J26446A _
                                            + J26447A _
                                            + J26448A _
                                            + J26449A
                    ' Written to J2805 and added into J2815.
                    Dim 計F_2 As Decimal = J26465A _
                                            + J26466A _
                                            + J26467A _
                                            + J26468A _
                                            + J26469A _
                                            + J26470A _
                                            + J26471A _
                                            + J26472A _
                                            + J26473A
                    ' sql is reused for the update text; the select string is no longer needed
                    ' once the reader is open.
                    sql = "UPDATE " & "JISY07011" & " "
                    sql += "SET "

                    ' The key columns are written back with the values just read, so they do not
                    ' change; TCD, HCD and DIV are embedded unquoted as numbers.
                    sql += " " & "NENDO" & " =  " & "'" & dr("tb1_NENDO") & "'"

                    sql += "," & "TCD" & " =  " & dr("tb1_TCD")

                    sql += "," & "HCD" & " =  " & dr("tb1_HCD")

                    sql += "," & "DIV" & " =  " & dr("tb1_DIV")

                    ' Single quotes inside CHKKEY are doubled so the value stays one string
                    ' literal in the statement.
                    sql += "," & "CHKKEY" & " =  " & "'" & dr("tb1_CHKKEY").ToString.Replace("'", "''") & "'"
                    ' Decimals are concatenated as text via their default string form. Each
                    ' J20x1/J20x3 pair receives the two Refer2 results for its KBN unchanged.
                    sql += ",J2021" & " =  " & (計1_1)
                    sql += ",J2031" & " =  " & (計1_2)
                    sql += ",J2201" & " =  " & (計A_1)
                    sql += ",J2205" & " =  " & (計A_2)
                    ' Each "11" and "15" column is the two lookups plus one row sum. For example,
                    ' 計1_1 = 100, 計1_2 = 40, 計A_1 = 45 and 計A_2 = 20 give J2211 = 185 and J2215 =
                    ' 160.
                    sql += ",J2211" & " =  " & (計1_1 + 計1_2 + 計A_1)
                    sql += ",J2215" & " =  " & (計1_1 + 計1_2 + 計A_2)
                    ' These lines repeat the 7224 layout for KBN 7225: two lookups, two row sums,
                    ' then the two combined totals.
                    sql += ",J2321" & " =  " & (計1_3)
                    sql += ",J2331" & " =  " & (計1_4)
                    sql += ",J2501" & " =  " & (計D_1)
                    sql += ",J2505" & " =  " & (計D_2)
                    sql += ",J2511" & " =  " & (計1_3 + 計1_4 + 計D_1)
                    sql += ",J2515" & " =  " & (計1_3 + 計1_4 + 計D_2)
                    ' These lines repeat the layout once more for KBN 7226 and the J26/J28
                    ' columns.
                    sql += ",J2621" & " =  " & (計1_5)
                    sql += ",J2631" & " =  " & (計1_6)
                    sql += ",J2801" & " =  " & (計F_1)
                    sql += ",J2805" & " =  " & (計F_2)
                    sql += ",J2811" & " =  " & (計1_5 + 計1_6 + 計F_1)
                    sql += ",J2815" & " =  " & (計1_5 + 計1_6 + 計F_2)
                    ' PKSEQ from the same row targets exactly the record that was read, so the
                    ' statement rewrites one row per loop pass.
                    sql += " where PKSEQ = " & dr("tb1_PKSEQ") & ";"

                    ' Each row is committed by its own call. A later failure does not undo rows
                    ' already updated by this method.
                    _database.ExecuteSql(sql)
                Loop
            End If
            rtn = True
        Catch ex As Exception
            ' The message is prefixed with the routine name and the original exception is kept as
            ' InnerException, so callers can see both where and why it failed.
            Throw New Exception("J060122更51 " & ex.Message, ex)
        Finally
            ' dr is still Nothing if ExecuteSql2 itself failed, hence the check before disposing;
            ' otherwise the reader is released on both success and failure.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try
        ' This is reached only after the Try finished without an exception, so the value here is
        ' always True.
        Return rtn
    End Function

End Class
