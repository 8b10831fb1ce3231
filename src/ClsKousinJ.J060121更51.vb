' Recalculates summary columns of selected JISY07011 rows for the instance's FiscalYear and
' PrefectureNumber, choosing rows either by the current InsurerNumber or by the insurer master's
' SEL flag, depending on gikbn1. For each row it obtains six values through Refer2 from JISY08K7,
' using the row's NENDO, TCD and HCD and one of three KBN codes. It also sums six nine-column
' groups read from the row itself. It then writes these values, plus three combined totals, back
' to the same row with one UPDATE per row keyed by PKSEQ. A single _database object serves both
' the open reader and the updates, and the reader is disposed in the Finally block.
Imports System.Data.Odbc

Partial Public Class ClsKousinJ

#Region "医科　使用料"
    '           使用料更新
    Public Function J060121更51(ByVal gikbn1 As Integer) As Boolean
        ' Starts as Nothing so the Finally block disposes a reader only if ExecuteSql2 actually
        ' returned one.
        Dim dr As OdbcDataReader = Nothing
        ' Holds the return value. It becomes True only after every row has been processed; any
        ' failure is rethrown instead, so a caller gets either True or an exception.
        Dim Err As Boolean = False
        Dim strSQL As String = ""
        ' Rebuilt from scratch for every row, so no fragment of one row's UPDATE carries into the
        ' next.
        Dim strUPDATE As String = ""

        ' Every column is aliased with a tb1_ prefix, and the loop reads values back by exactly
        ' these aliases through dr(...). A column used there must therefore stay in this list
        ' under the same alias.
        strSQL = "select " &
            " tb1.PKSEQ as tb1_PKSEQ,tb1.NENDO as tb1_NENDO" &
            ",tb1.TUKI as tb1_TUKI" &
            ",tb1.TCD as tb1_TCD" &
            ",tb1.HCD as tb1_HCD" &
            ",tb1.DIV as tb1_DIV" &
            ",tb1.CHKKEY as tb1_CHKKEY" &
            ",tb1.J2021 as tb1_J2021" &
            ",tb1.J2031 as tb1_J2031" &
            ",tb1.J200101 as tb1_J200101" &
            ",tb1.J200102 as tb1_J200102" &
            ",tb1.J200103 as tb1_J200103" &
            ",tb1.J200104 as tb1_J200104" &
            ",tb1.J200105 as tb1_J200105" &
            ",tb1.J200106 as tb1_J200106" &
            ",tb1.J200107 as tb1_J200107" &
            ",tb1.J200108 as tb1_J200108" &
            ",tb1.J200109 as tb1_J200109" &
            ",tb1.J200201 as tb1_J200201" &
            ",tb1.J200202 as tb1_J200202" &
            ",tb1.J200203 as tb1_J200203" &
            ",tb1.J200204 as tb1_J200204" &
            ",tb1.J200205 as tb1_J200205" &
            ",tb1.J200206 as tb1_J200206" &
            ",tb1.J200207 as tb1_J200207" &
            ",tb1.J200208 as tb1_J200208" &
            ",tb1.J200209 as tb1_J200209" &
            ",tb1.J200301 as tb1_J200301" &
            ",tb1.J200302 as tb1_J200302" &
            ",tb1.J200303 as tb1_J200303" &
            ",tb1.J200304 as tb1_J200304" &
            ",tb1.J200305 as tb1_J200305" &
            ",tb1.J200306 as tb1_J200306" &
            ",tb1.J200307 as tb1_J200307" &
            ",tb1.J200308 as tb1_J200308" &
            ",tb1.J200309 as tb1_J200309" &
            ",tb1.J200401 as tb1_J200401" &
            ",tb1.J200402 as tb1_J200402" &
            ",tb1.J200403 as tb1_J200403" &
            ",tb1.J200404 as tb1_J200404" &
            ",tb1.J200405 as tb1_J200405" &
            ",tb1.J200406 as tb1_J200406" &
            ",tb1.J200407 as tb1_J200407" &
            ",tb1.J200408 as tb1_J200408" &
            ",tb1.J200409 as tb1_J200409" &
            ",tb1.J204001 as tb1_J204001" &
            ",tb1.J204002 as tb1_J204002" &
            ",tb1.J204003 as tb1_J204003" &
            ",tb1.J204004 as tb1_J204004" &
            ",tb1.J204005 as tb1_J204005" &
            ",tb1.J204006 as tb1_J204006" &
            ",tb1.J204007 as tb1_J204007" &
            ",tb1.J204008 as tb1_J204008" &
            ",tb1.J204009 as tb1_J204009" &
            ",tb1.J204101 as tb1_J204101" &
            ",tb1.J204102 as tb1_J204102" &
            ",tb1.J204103 as tb1_J204103" &
            ",tb1.J204104 as tb1_J204104" &
            ",tb1.J204105 as tb1_J204105" &
            ",tb1.J204106 as tb1_J204106" &
            ",tb1.J204107 as tb1_J204107" &
            ",tb1.J204108 as tb1_J204108" &
            ",tb1.J204109 as tb1_J204109" &
            ",tb1.J204401 as tb1_J204401" &
            ",tb1.J204402 as tb1_J204402" &
            ",tb1.J204403 as tb1_J204403" &
            ",tb1.J204404 as tb1_J204404" &
            ",tb1.J204405 as tb1_J204405" &
            ",tb1.J204406 as tb1_J204406" &
            ",tb1.J204407 as tb1_J204407" &
            ",tb1.J204408 as tb1_J204408" &
            ",tb1.J204409 as tb1_J204409" &
            ",tb1.J204501 as tb1_J204501" &
            ",tb1.J204502 as tb1_J204502" &
            ",tb1.J204503 as tb1_J204503" &
            ",tb1.J204504 as tb1_J204504" &
            ",tb1.J204505 as tb1_J204505" &
            ",tb1.J204506 as tb1_J204506" &
            ",tb1.J204507 as tb1_J204507" &
            ",tb1.J204508 as tb1_J204508" &
            ",tb1.J204509 as tb1_J204509" &
            ",tb1.J2201 as tb1_J2201" &
            ",tb1.J2205 as tb1_J2205" &
            ",tb1.J2211 as tb1_J2211" &
            ",tb1.J2215 as tb1_J2215" &
            ",tb1.J2321 as tb1_J2321" &
            ",tb1.J2331 as tb1_J2331" &
            ",tb1.J234101 as tb1_J234101" &
            ",tb1.J234102 as tb1_J234102" &
            ",tb1.J234103 as tb1_J234103" &
            ",tb1.J234104 as tb1_J234104" &
            ",tb1.J234105 as tb1_J234105" &
            ",tb1.J234106 as tb1_J234106" &
            ",tb1.J234107 as tb1_J234107" &
            ",tb1.J234108 as tb1_J234108" &
            ",tb1.J234109 as tb1_J234109" &
            ",tb1.J234501 as tb1_J234501" &
            ",tb1.J234502 as tb1_J234502" &
            ",tb1.J234503 as tb1_J234503" &
            ",tb1.J234504 as tb1_J234504" &
            ",tb1.J234505 as tb1_J234505" &
            ",tb1.J234506 as tb1_J234506" &
            ",tb1.J234507 as tb1_J234507" &
            ",tb1.J234508 as tb1_J234508" &
            ",tb1.J234509 as tb1_J234509" &
            ",tb1.J2501 as tb1_J2501" &
            ",tb1.J2505 as tb1_J2505" &
            ",tb1.J2511 as tb1_J2511" &
            ",tb1.J2515 as tb1_J2515" &
            ",tb1.J2621 as tb1_J2621" &
            ",tb1.J2631 as tb1_J2631" &
            ",tb1.J264101 as tb1_J264101" &
            ",tb1.J264102 as tb1_J264102" &
            ",tb1.J264103 as tb1_J264103" &
            ",tb1.J264104 as tb1_J264104" &
            ",tb1.J264105 as tb1_J264105" &
            ",tb1.J264106 as tb1_J264106" &
            ",tb1.J264107 as tb1_J264107" &
            ",tb1.J264108 as tb1_J264108" &
            ",tb1.J264109 as tb1_J264109" &
            ",tb1.J264501 as tb1_J264501" &
            ",tb1.J264502 as tb1_J264502" &
            ",tb1.J264503 as tb1_J264503" &
            ",tb1.J264504 as tb1_J264504" &
            ",tb1.J264505 as tb1_J264505" &
            ",tb1.J264506 as tb1_J264506" &
            ",tb1.J264507 as tb1_J264507" &
            ",tb1.J264508 as tb1_J264508" &
            ",tb1.J264509 as tb1_J264509" &
            ",tb1.J2801 as tb1_J2801" &
            ",tb1.J2805 as tb1_J2805" &
            ",tb1.J2811 as tb1_J2811" &
            ",tb1.J2815 as tb1_J2815"

        ' The rows are read from the same table that the loop later updates.
        strSQL += " from JISY07011 as tb1"

        ' Filter values are concatenated straight into the SQL; FiscalYear is quoted, while the
        ' numeric codes and gikbn1 are not. With gikbn1 = 0 only the instance's InsurerNumber is
        ' matched; with gikbn1 = 1 every insurer whose 保険者マスタ row for the same TCD and HCD has SEL
        ' = 1 is matched. Any other gikbn1 makes both branches false, so no rows are selected.
        ' Both cases are further limited to HCD 300 through 887 and DIV 05.
        strSQL += " " _
            & " where tb1.NENDO = " & " '" & FiscalYear & "' " _
            & " and " & " tb1.TCD = " & " " & PrefectureNumber.ToString & " " _
            & " and " & " ((tb1.HCD = " & " " & InsurerNumber.ToString & " " _
            & " and " & "  " & gikbn1.ToString & " " & "= 0) or ( (select SEL from 保険者マスタ where " _
            & " TCD = " & "tb1.TCD " _
            & " and " & " HCD = " & "tb1.HCD)" _
            & "  = 1" _
            & "  and   " & gikbn1.ToString & "= 1))" _
            & "  and " & " tb1.HCD between 300 and 887 " _
            & " and " & " tb1.DIV = " & "05 "

        Try

            ' The reader stays open during the whole loop, while ExecuteSql runs each UPDATE on
            ' the same _database object.
            dr = _database.ExecuteSql2(strSQL)

            ' With no matching rows the loop is skipped and the function still returns True.
            If dr.HasRows = True Then
                Dim dbNENDO As Date
                ' These locals are declared once outside the loop, but each one is reassigned for
                ' every row before it is used, so values never leak from one row to the next.
                Dim J204101 As Decimal
                Dim J204102 As Decimal
                Dim J204103 As Decimal
                Dim J204104 As Decimal
                Dim J204105 As Decimal
                Dim J204106 As Decimal
                Dim J204107 As Decimal
                Dim J204108 As Decimal
                Dim J204109 As Decimal
                Dim J204501 As Decimal
                Dim J204502 As Decimal
                Dim J204503 As Decimal
                Dim J204504 As Decimal
                Dim J204505 As Decimal
                Dim J204506 As Decimal
                Dim J204507 As Decimal
                Dim J204508 As Decimal
                Dim J204509 As Decimal
                Dim J234101 As Decimal
                Dim J234102 As Decimal
                Dim J234103 As Decimal
                Dim J234104 As Decimal
                Dim J234105 As Decimal
                Dim J234106 As Decimal
                Dim J234107 As Decimal
                Dim J234108 As Decimal
                Dim J234109 As Decimal
                Dim J234501 As Decimal
                Dim J234502 As Decimal
                Dim J234503 As Decimal
                Dim J234504 As Decimal
                Dim J234505 As Decimal
                Dim J234506 As Decimal
                Dim J234507 As Decimal
                Dim J234508 As Decimal
                Dim J234509 As Decimal
                Dim J264101 As Decimal
                Dim J264102 As Decimal
                Dim J264103 As Decimal
                Dim J264104 As Decimal
                Dim J264105 As Decimal
                Dim J264106 As Decimal
                Dim J264107 As Decimal
                Dim J264108 As Decimal
                Dim J264109 As Decimal
                Dim J264501 As Decimal
                Dim J264502 As Decimal
                Dim J264503 As Decimal
                Dim J264504 As Decimal
                Dim J264505 As Decimal
                Dim J264506 As Decimal
                Dim J264507 As Decimal
                Dim J264508 As Decimal
                Dim J264509 As Decimal
                Dim J2021 As Decimal
                Dim J2031 As Decimal
                Dim J2201 As Decimal
                Dim J2205 As Decimal
                Dim J2321 As Decimal
                Dim J2331 As Decimal
                Dim J2501 As Decimal
                Dim J2505 As Decimal
                Dim J2621 As Decimal
                Dim J2631 As Decimal
                Dim J2801 As Decimal
                Dim J2805 As Decimal

                ' One UPDATE is built and executed per row read, so the number of statements
                ' equals the number of matching rows.
                While dr.Read()
                    ' The Refer2 lookups below each use this row's NENDO (quoted), TCD and HCD
                    ' plus a fixed KBN string. The three sections differ only in that KBN value:
                    ' '7221', '7222' and '7223'.
                    dbNENDO = dr("tb1_NENDO")

                    '外来
                    J2021 = Refer2("JISY08K7", _
                                            "J0011-J0015+J0071-J0075+J0171-J0175", _
                                            "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "KBN" & " = " & "'7221'", "")

                    ' Each pair of Refer2 calls shares the same filter and differs only in the
                    ' column expression it passes, giving one value per expression for the
                    ' section's KBN.
                    J2031 = Refer2("JISY08K7", _
                                            "J0031-J0035+J0051-J0055+J0091-J0095+J0111-J0115+J0161-J0165", _
                                            "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "KBN" & " = " & "'7221'", "")

                    ' Reader values are converted implicitly to Decimal. A DBNull in any of these
                    ' columns raises an InvalidCastException, which ends the whole run through the
                    ' Catch block rather than skipping the row.
                    J204101 = dr("tb1_J204101")
                    J204102 = dr("tb1_J204102")
                    J204103 = dr("tb1_J204103")
                    J204104 = dr("tb1_J204104")
                    J204105 = dr("tb1_J204105")
                    J204106 = dr("tb1_J204106")
                    J204107 = dr("tb1_J204107")
                    J204108 = dr("tb1_J204108")
                    J204109 = dr("tb1_J204109")
                    J204501 = dr("tb1_J204501")
                    J204502 = dr("tb1_J204502")
                    J204503 = dr("tb1_J204503")
                    J204504 = dr("tb1_J204504")
                    J204505 = dr("tb1_J204505")
                    J204506 = dr("tb1_J204506")
                    J204507 = dr("tb1_J204507")
                    J204508 = dr("tb1_J204508")
                    J204509 = dr("tb1_J204509")
                    ' Sums the nine J20410x columns. For example, if each holds 1, J2201 = 9; if
                    ' only J204101 = 120 and J204109 = 30, J2201 = 150.
                    J2201 = J204101 + J204102 + J204103 + J204104 + J204105 + J204106 + J204107 + J204108 + J204109
                    ' Same summation over the nine J20450x columns, kept separate from J2201
                    ' because each sum feeds its own total below.
                    J2205 = J204501 + J204502 + J204503 + J204504 + J204505 + J204506 + J204507 + J204508 + J204509


                    '入院外
                    J2321 = Refer2("JISY08K7", _
                                            "J0011-J0015+J0071-J0075+J0171-J0175", _
                                            "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "KBN" & " = " & "'7222'", "")

                    ' Same expressions as the first section, but keyed by KBN '7222', so the two
                    ' sections can hold different values for the same row.
                    J2331 = Refer2("JISY08K7", _
                                            "J0031-J0035+J0051-J0055+J0091-J0095+J0111-J0115+J0161-J0165", _
                                            "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "KBN" & " = " & "'7222'", "")

                    ' Same pattern as the first section, using the J2341xx and J2345xx columns.
                    J234101 = dr("tb1_J234101")
                    J234102 = dr("tb1_J234102")
                    J234103 = dr("tb1_J234103")
                    J234104 = dr("tb1_J234104")
                    J234105 = dr("tb1_J234105")
                    J234106 = dr("tb1_J234106")
                    J234107 = dr("tb1_J234107")
                    J234108 = dr("tb1_J234108")
                    J234109 = dr("tb1_J234109")
                    J234501 = dr("tb1_J234501")
                    J234502 = dr("tb1_J234502")
                    J234503 = dr("tb1_J234503")
                    J234504 = dr("tb1_J234504")
                    J234505 = dr("tb1_J234505")
                    J234506 = dr("tb1_J234506")
                    J234507 = dr("tb1_J234507")
                    J234508 = dr("tb1_J234508")
                    J234509 = dr("tb1_J234509")
                    ' Nine-column sums again: J2501 from J23410x and J2505 from J23450x.
                    J2501 = J234101 + J234102 + J234103 + J234104 + J234105 + J234106 + J234107 + J234108 + J234109
                    J2505 = J234501 + J234502 + J234503 + J234504 + J234505 + J234506 + J234507 + J234508 + J234509

                    '特別
                    J2621 = Refer2("JISY08K7", _
                                            "J0011-J0015+J0071-J0075+J0171-J0175", _
                                            "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "KBN" & " = " & "'7223'", "")

                    ' Keyed by KBN '7223'; otherwise identical to the two earlier J2x31 lookups.
                    J2631 = Refer2("JISY08K7", _
                                            "J0031-J0035+J0051-J0055+J0091-J0095+J0111-J0115+J0161-J0165", _
                                            "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "KBN" & " = " & "'7223'", "")

                    ' The third section repeats the pattern with the J2641xx and J2645xx columns.
                    J264101 = dr("tb1_J264101")
                    J264102 = dr("tb1_J264102")
                    J264103 = dr("tb1_J264103")
                    J264104 = dr("tb1_J264104")
                    J264105 = dr("tb1_J264105")
                    J264106 = dr("tb1_J264106")
                    J264107 = dr("tb1_J264107")
                    J264108 = dr("tb1_J264108")
                    J264109 = dr("tb1_J264109")
                    J264501 = dr("tb1_J264501")
                    J264502 = dr("tb1_J264502")
                    J264503 = dr("tb1_J264503")
                    J264504 = dr("tb1_J264504")
                    J264505 = dr("tb1_J264505")
                    J264506 = dr("tb1_J264506")
                    J264507 = dr("tb1_J264507")
                    J264508 = dr("tb1_J264508")
                    J264509 = dr("tb1_J264509")
                    ' J2801 and J2805 are the nine-column sums for this section, used directly and
                    ' inside the J2811 and J2815 totals.
                    J2801 = J264101 + J264102 + J264103 + J264104 + J264105 + J264106 + J264107 + J264108 + J264109
                    J2805 = J264501 + J264502 + J264503 + J264504 + J264505 + J264506 + J264507 + J264508 + J264509

                    ' Everything in the SET list is rendered as SQL text; Decimals are appended
                    ' through their default string conversion.
                    strUPDATE = "UPDATE JISY07011 SET "
                    ' NENDO, TCD, HCD and DIV are written back with the values just read from this
                    ' same row, so these fields keep their current values.
                    strUPDATE += " NENDO = " & " '" & dr("tb1_NENDO") & "'"
                    strUPDATE += ",TCD = " & " " & dr("tb1_TCD")
                    strUPDATE += ",HCD = " & " " & dr("tb1_HCD")
                    strUPDATE += ",DIV = " & " " & dr("tb1_DIV")
                    ' CHKKEY is the only text column handled this way: single quotes are doubled
                    ' so the value survives inside the quoted SQL literal.
                    strUPDATE += ",CHKKEY = " & " '" & dr("tb1_CHKKEY").ToString.Replace("'", "''") & "'"

                    ' The Refer2 results are stored as they are, alongside the sums and totals
                    ' that depend on them.
                    strUPDATE += ",J2021 = " & " " & J2021
                    strUPDATE += ",J2031 = " & " " & J2031

                    strUPDATE += ",J2201 = " & " " & J2201
                    strUPDATE += ",J2205 = " & " " & J2205
                    ' In VB, + binds tighter than &, so the three Decimals are added before
                    ' concatenation. For example, J2021 = 10, J2031 = 5 and J2201 = 9 produce
                    ' "J2211 =  24", not "1059".
                    strUPDATE += ",J2211 = " & " " & J2021 + J2031 + J2201
                    ' Same total as J2211, except it uses the J2205 sum in place of J2201.
                    strUPDATE += ",J2215 = " & " " & J2021 + J2031 + J2205

                    strUPDATE += ",J2321 = " & " " & J2321
                    strUPDATE += ",J2331 = " & " " & J2331

                    strUPDATE += ",J2501 = " & " " & J2501
                    strUPDATE += ",J2505 = " & " " & J2505
                    ' The second section's totals follow the same precedence rule, for example
                    ' J2321 = 3, J2331 = 2 and J2501 = 150 give J2511 = 155.
                    strUPDATE += ",J2511 = " & " " & J2321 + J2331 + J2501
                    strUPDATE += ",J2515 = " & " " & J2321 + J2331 + J2505

                    strUPDATE += ",J2621 = " & " " & J2621
                    strUPDATE += ",J2631 = " & " " & J2631

                    strUPDATE += ",J2801 = " & " " & J2801
                    strUPDATE += ",J2805 = " & " " & J2805
                    ' The third section's totals combine J2621 and J2631 with J2801 or J2805 in
                    ' the same way as the two sections above.
                    strUPDATE += ",J2811 = " & " " & J2621 + J2631 + J2801
                    strUPDATE += ",J2815 = " & " " & J2621 + J2631 + J2805

                    ' PKSEQ, taken from the row being read, limits the UPDATE to exactly that row.
                    strUPDATE += " where PKSEQ = " & dr("tb1_PKSEQ") & ";"
                    ' A failure here leaves the rows already updated in place; the exception stops
                    ' the loop, so later rows are left untouched.
                    _database.ExecuteSql(strUPDATE)

                End While
            End If

            ' Reached only when the query, every lookup and every UPDATE completed without
            ' throwing.
            Err = True

        Catch ex As Exception
            ' The method name is prefixed to the message and the original exception is kept as
            ' InnerException, so callers see where the failure came from.
            Throw New Exception("J060121更51 " + ex.Message, ex)

        Finally
            ' Runs on success and on failure alike, so the reader is released even when an
            ' exception is being rethrown.
            If dr IsNot Nothing Then dr.Dispose()
        End Try


        ' In practice this is always True, because every failure leaves through the Throw above.
        Return (Err)

    End Function


#End Region


End Class
