' Recalculates stored totals and ratios on JISY07002 rows for one fiscal year and prefecture, and
' for either one insurer or a selected group of insurers. J06002更52 reads the matching rows with a
' single query through _database.ExecuteSql2. For each row it fetches more figures from JISY07001
' and JISY08A through Refer2 and combines them with the row's own monthly columns. It then writes
' the results back with one UPDATE per row, keyed on PKSEQ. FiscalYear, PrefectureNumber and
' InsurerNumber are read from outside the method and must hold the intended values before the
' call.
Imports System.Data.Odbc

Partial Public Class ClsKousinJ

    ''' <summary>
    ''' gikbn1 chooses which rows are recalculated. With 0, only the row for InsurerNumber is
    ''' processed. With 1, every insurer flagged SEL = 1 in 保険者マスタ is processed. Any other value
    ''' matches no row, so nothing is updated and the method still returns True.
    ''' </summary>
    Public Function J06002更52(ByVal gikbn1 As Integer) As Boolean
        ' Starts as Nothing so the Finally block can tell whether a reader was ever opened before
        ' disposing it.
        Dim dr1 As OdbcDataReader = Nothing

        ' The result only changes to True after the loop finishes. Failures leave through the
        ' rethrow in Catch, so a normal return always yields True.
        J06002更52 = False

        ' Every column is given a tb1_ alias, and the reader fields below are looked up by those
        ' aliases. Renaming a column here means changing the matching dr1("tb1_...") lookups too.
        Dim wsql1 As String = "select "
        wsql1 = wsql1 + " tb1.PKSEQ as tb1_PKSEQ"
        wsql1 = wsql1 + ",tb1.NENDO as tb1_NENDO"
        wsql1 = wsql1 + ",tb1.TUKI as tb1_TUKI"
        wsql1 = wsql1 + ",tb1.TCD as tb1_TCD"
        wsql1 = wsql1 + ",tb1.HCD as tb1_HCD"
        wsql1 = wsql1 + ",tb1.DIV as tb1_DIV"
        wsql1 = wsql1 + ",tb1.CHKKEY as tb1_CHKKEY"
        wsql1 = wsql1 + ",tb1.J3021 as tb1_J3021"
        wsql1 = wsql1 + ",tb1.J3031 as tb1_J3031"
        wsql1 = wsql1 + ",tb1.J300101 as tb1_J300101"
        wsql1 = wsql1 + ",tb1.J300102 as tb1_J300102"
        wsql1 = wsql1 + ",tb1.J300103 as tb1_J300103"
        wsql1 = wsql1 + ",tb1.J300104 as tb1_J300104"
        wsql1 = wsql1 + ",tb1.J300105 as tb1_J300105"
        wsql1 = wsql1 + ",tb1.J300106 as tb1_J300106"
        wsql1 = wsql1 + ",tb1.J300107 as tb1_J300107"
        wsql1 = wsql1 + ",tb1.J300108 as tb1_J300108"
        wsql1 = wsql1 + ",tb1.J300109 as tb1_J300109"
        wsql1 = wsql1 + ",tb1.J300201 as tb1_J300201"
        wsql1 = wsql1 + ",tb1.J300202 as tb1_J300202"
        wsql1 = wsql1 + ",tb1.J300203 as tb1_J300203"
        wsql1 = wsql1 + ",tb1.J300204 as tb1_J300204"
        wsql1 = wsql1 + ",tb1.J300205 as tb1_J300205"
        wsql1 = wsql1 + ",tb1.J300206 as tb1_J300206"
        wsql1 = wsql1 + ",tb1.J300207 as tb1_J300207"
        wsql1 = wsql1 + ",tb1.J300208 as tb1_J300208"
        wsql1 = wsql1 + ",tb1.J300209 as tb1_J300209"
        wsql1 = wsql1 + ",tb1.J300301 as tb1_J300301"
        wsql1 = wsql1 + ",tb1.J300302 as tb1_J300302"
        wsql1 = wsql1 + ",tb1.J300303 as tb1_J300303"
        wsql1 = wsql1 + ",tb1.J300304 as tb1_J300304"
        wsql1 = wsql1 + ",tb1.J300305 as tb1_J300305"
        wsql1 = wsql1 + ",tb1.J300306 as tb1_J300306"
        wsql1 = wsql1 + ",tb1.J300307 as tb1_J300307"
        wsql1 = wsql1 + ",tb1.J300308 as tb1_J300308"
        wsql1 = wsql1 + ",tb1.J300309 as tb1_J300309"
        wsql1 = wsql1 + ",tb1.J300401 as tb1_J300401"
        wsql1 = wsql1 + ",tb1.J300402 as tb1_J300402"
        wsql1 = wsql1 + ",tb1.J300403 as tb1_J300403"
        wsql1 = wsql1 + ",tb1.J300404 as tb1_J300404"
        wsql1 = wsql1 + ",tb1.J300405 as tb1_J300405"
        wsql1 = wsql1 + ",tb1.J300406 as tb1_J300406"
        wsql1 = wsql1 + ",tb1.J300407 as tb1_J300407"
        wsql1 = wsql1 + ",tb1.J300408 as tb1_J300408"
        wsql1 = wsql1 + ",tb1.J300409 as tb1_J300409"
        wsql1 = wsql1 + ",tb1.J304001 as tb1_J304001"
        wsql1 = wsql1 + ",tb1.J304002 as tb1_J304002"
        wsql1 = wsql1 + ",tb1.J304003 as tb1_J304003"
        wsql1 = wsql1 + ",tb1.J304004 as tb1_J304004"
        wsql1 = wsql1 + ",tb1.J304005 as tb1_J304005"
        wsql1 = wsql1 + ",tb1.J304006 as tb1_J304006"
        wsql1 = wsql1 + ",tb1.J304007 as tb1_J304007"
        wsql1 = wsql1 + ",tb1.J304008 as tb1_J304008"
        wsql1 = wsql1 + ",tb1.J304009 as tb1_J304009"
        wsql1 = wsql1 + ",tb1.J304101 as tb1_J304101"
        wsql1 = wsql1 + ",tb1.J304102 as tb1_J304102"
        wsql1 = wsql1 + ",tb1.J304103 as tb1_J304103"
        wsql1 = wsql1 + ",tb1.J304104 as tb1_J304104"
        wsql1 = wsql1 + ",tb1.J304105 as tb1_J304105"
        wsql1 = wsql1 + ",tb1.J304106 as tb1_J304106"
        wsql1 = wsql1 + ",tb1.J304107 as tb1_J304107"
        wsql1 = wsql1 + ",tb1.J304108 as tb1_J304108"
        wsql1 = wsql1 + ",tb1.J304109 as tb1_J304109"
        wsql1 = wsql1 + ",tb1.J304201 as tb1_J304201"
        wsql1 = wsql1 + ",tb1.J304202 as tb1_J304202"
        wsql1 = wsql1 + ",tb1.J304203 as tb1_J304203"
        wsql1 = wsql1 + ",tb1.J304204 as tb1_J304204"
        wsql1 = wsql1 + ",tb1.J304205 as tb1_J304205"
        wsql1 = wsql1 + ",tb1.J304206 as tb1_J304206"
        wsql1 = wsql1 + ",tb1.J304207 as tb1_J304207"
        wsql1 = wsql1 + ",tb1.J304208 as tb1_J304208"
        wsql1 = wsql1 + ",tb1.J304209 as tb1_J304209"
        wsql1 = wsql1 + ",tb1.J304701 as tb1_J304701"
        wsql1 = wsql1 + ",tb1.J304702 as tb1_J304702"
        wsql1 = wsql1 + ",tb1.J304703 as tb1_J304703"
        wsql1 = wsql1 + ",tb1.J304704 as tb1_J304704"
        wsql1 = wsql1 + ",tb1.J304705 as tb1_J304705"
        wsql1 = wsql1 + ",tb1.J304706 as tb1_J304706"
        wsql1 = wsql1 + ",tb1.J304707 as tb1_J304707"
        wsql1 = wsql1 + ",tb1.J304708 as tb1_J304708"
        wsql1 = wsql1 + ",tb1.J304709 as tb1_J304709"
        wsql1 = wsql1 + ",tb1.J304801 as tb1_J304801"
        wsql1 = wsql1 + ",tb1.J304802 as tb1_J304802"
        wsql1 = wsql1 + ",tb1.J304803 as tb1_J304803"
        wsql1 = wsql1 + ",tb1.J304804 as tb1_J304804"
        wsql1 = wsql1 + ",tb1.J304805 as tb1_J304805"
        wsql1 = wsql1 + ",tb1.J304806 as tb1_J304806"
        wsql1 = wsql1 + ",tb1.J304807 as tb1_J304807"
        wsql1 = wsql1 + ",tb1.J304808 as tb1_J304808"
        wsql1 = wsql1 + ",tb1.J304809 as tb1_J304809"
        wsql1 = wsql1 + ",tb1.J304401 as tb1_J304401"
        wsql1 = wsql1 + ",tb1.J304402 as tb1_J304402"
        wsql1 = wsql1 + ",tb1.J304403 as tb1_J304403"
        wsql1 = wsql1 + ",tb1.J304404 as tb1_J304404"
        wsql1 = wsql1 + ",tb1.J304405 as tb1_J304405"
        wsql1 = wsql1 + ",tb1.J304406 as tb1_J304406"
        wsql1 = wsql1 + ",tb1.J304407 as tb1_J304407"
        wsql1 = wsql1 + ",tb1.J304408 as tb1_J304408"
        wsql1 = wsql1 + ",tb1.J304409 as tb1_J304409"
        wsql1 = wsql1 + ",tb1.J304501 as tb1_J304501"
        wsql1 = wsql1 + ",tb1.J304502 as tb1_J304502"
        wsql1 = wsql1 + ",tb1.J304503 as tb1_J304503"
        wsql1 = wsql1 + ",tb1.J304504 as tb1_J304504"
        wsql1 = wsql1 + ",tb1.J304505 as tb1_J304505"
        wsql1 = wsql1 + ",tb1.J304506 as tb1_J304506"
        wsql1 = wsql1 + ",tb1.J304507 as tb1_J304507"
        wsql1 = wsql1 + ",tb1.J304508 as tb1_J304508"
        wsql1 = wsql1 + ",tb1.J304509 as tb1_J304509"
        wsql1 = wsql1 + ",tb1.J3201 as tb1_J3201"
        wsql1 = wsql1 + ",tb1.J3202 as tb1_J3202"
        wsql1 = wsql1 + ",tb1.J3207 as tb1_J3207"
        wsql1 = wsql1 + ",tb1.J3208 as tb1_J3208"
        wsql1 = wsql1 + ",tb1.J3205 as tb1_J3205"
        wsql1 = wsql1 + ",tb1.J3211 as tb1_J3211"
        wsql1 = wsql1 + ",tb1.J3212 as tb1_J3212"
        wsql1 = wsql1 + ",tb1.J3217 as tb1_J3217"
        wsql1 = wsql1 + ",tb1.J3218 as tb1_J3218"
        wsql1 = wsql1 + ",tb1.J3215 as tb1_J3215"
        wsql1 = wsql1 + ",tb1.J3221 as tb1_J3221"
        wsql1 = wsql1 + ",tb1.J4212 as tb1_J4212"
        wsql1 = wsql1 + ",tb1.J4217 as tb1_J4217"
        wsql1 = wsql1 + ",tb1.J4218 as tb1_J4218"
        wsql1 = wsql1 + ",tb1.J5211 as tb1_J5211"
        wsql1 = wsql1 + ",tb1.J5212 as tb1_J5212"
        wsql1 = wsql1 + ",tb1.J5217 as tb1_J5217"
        wsql1 = wsql1 + ",tb1.J5219 as tb1_J5219"
        wsql1 = wsql1 + ",tb1.J5213 as tb1_J5213"
        wsql1 = wsql1 + ",tb1.J5218 as tb1_J5218"
        wsql1 = wsql1 + ",tb1.J5220 as tb1_J5220"
        wsql1 = wsql1 + ",tb1.J5215 as tb1_J5215"
        wsql1 = wsql1 + ",tb1.J2191 as tb1_J2191"
        wsql1 = wsql1 + ",tb1.J3191 as tb1_J3191"
        wsql1 = wsql1 + ",tb1.J5191 as tb1_J5191"
        ' The alias tb1 is also what the correlated subquery on 保険者マスタ uses to match TCD and HCD
        ' against the outer row.
        wsql1 = wsql1 + " from JISY07002 as tb1"

        ' The gikbn1 value is compared inside the SQL itself, so only one branch of the OR can be
        ' true. For example, gikbn1 = 0 turns the second branch into "1= 1" being false, leaving
        ' only HCD = InsurerNumber. The literals 001, 299 and 01 are numeric, so the filter keeps
        ' HCD from 1 to 299 with DIV equal to 1.
        wsql1 = wsql1 + "  where tb1.NENDO =  '" & FiscalYear & "'" &
                            "  and  tb1.TCD =  " & PrefectureNumber.ToString &
            "  and  ((tb1.HCD =  " & InsurerNumber.ToString &
            "  and   " & gikbn1.ToString & " = 0)" &
            " or ( (select SEL from 保険者マスタ where " &
            " TCD = tb1.TCD " &
            " and  HCD = tb1.HCD)  = 1 " &
            " and   " & gikbn1.ToString & "= 1))" &
            "  and  tb1.HCD between 001 and 299" &
            "  and  tb1.DIV = 01 " & ""


        Try
            Dim wsql As String
            ' The reader stays open for the whole loop, and each UPDATE below is sent while it is
            ' still positioned on the current row.
            dr1 = _database.ExecuteSql2(wsql1)

            ' When no row matches, the loop is skipped and the method still reports success.
            If dr1.HasRows Then
                Do While dr1.Read
                    Dim M_NENDO As Date = dr1("tb1_NENDO")

                    ' J0011, J0015 and J0022 are looked up on the JISY07001 row with the same
                    ' NENDO, TCD and HCD and DIV = 01. They are used only as the divisors for
                    ' J5213, J5218 and J5220 further down.
                    Dim J0011 As Decimal = Refer2("JISY07001", "J0011",
                       "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " &
                       "TCD" & " = " & dr1("tb1_TCD") & " And " &
                       "HCD" & " = " & dr1("tb1_HCD") & " And " &
                       "DIV" & " = " & "01", "")

                    Dim J0015 As Decimal = Refer2("JISY07001", "J0015",
                       "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " &
                       "TCD" & " = " & dr1("tb1_TCD") & " And " &
                       "HCD" & " = " & dr1("tb1_HCD") & " And " &
                       "DIV" & " = " & "01", "")

                    Dim J0022 As Decimal = Refer2("JISY07001", "J0022",
                       "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " &
                       "TCD" & " = " & dr1("tb1_TCD") & " And " &
                       "HCD" & " = " & dr1("tb1_HCD") & " And " &
                       "DIV" & " = " & "01", "")

                    ' The JISY08A lookups have no DIV condition, unlike the JISY07001 ones. This
                    ' sum is written to J3021 and is also part of J3211, J3215, J5211 and J5215.
                    Dim J0011_J0015_J0071_J0075_J0171_J0175 As Decimal = Refer2("JISY08A", "J0011-J0015+J0071-J0075+J0171-J0175",
                       "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " &
                       "TCD" & " = " & dr1("tb1_TCD") & " And " &
                       "HCD" & " = " & dr1("tb1_HCD"), "")

                    ' This second JISY08A sum is written to J3031 and, together with the previous
                    ' one, forms the base of J3211 and J3215.
                    Dim J0031_J0035_J0051_J0055_J0091_J0095_J0111_J0115_J0161_J0165 As Decimal = Refer2("JISY08A", "J0031-J0035+J0051-J0055+J0091-J0095+J0111-J0115+J0161-J0165",
                    "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " &
                    "TCD" & " = " & dr1("tb1_TCD") & " And " &
                    "HCD" & " = " & dr1("tb1_HCD"), "")

                    Dim J300101 As String = dr1("tb1_J300101")
                    Dim J300102 As String = dr1("tb1_J300102")
                    Dim J300103 As String = dr1("tb1_J300103")
                    Dim J300104 As String = dr1("tb1_J300104")
                    Dim J300105 As String = dr1("tb1_J300105")
                    Dim J300106 As String = dr1("tb1_J300106")
                    Dim J300107 As String = dr1("tb1_J300107")
                    Dim J300108 As String = dr1("tb1_J300108")
                    Dim J300109 As String = dr1("tb1_J300109")
                    ' These columns are converted to Decimal on assignment. A NULL in any of them
                    ' makes the conversion throw, which ends the run through the Catch block.
                    Dim J304101 As Decimal = dr1("tb1_J304101")
                    Dim J304102 As Decimal = dr1("tb1_J304102")
                    Dim J304103 As Decimal = dr1("tb1_J304103")
                    Dim J304104 As Decimal = dr1("tb1_J304104")
                    Dim J304105 As Decimal = dr1("tb1_J304105")
                    Dim J304106 As Decimal = dr1("tb1_J304106")
                    Dim J304107 As Decimal = dr1("tb1_J304107")
                    Dim J304108 As Decimal = dr1("tb1_J304108")
                    Dim J304109 As Decimal = dr1("tb1_J304109")
                    Dim J304201 As Decimal = dr1("tb1_J304201")
                    Dim J304202 As Decimal = dr1("tb1_J304202")
                    Dim J304203 As Decimal = dr1("tb1_J304203")
                    Dim J304204 As Decimal = dr1("tb1_J304204")
                    Dim J304205 As Decimal = dr1("tb1_J304205")
                    Dim J304206 As Decimal = dr1("tb1_J304206")
                    Dim J304207 As Decimal = dr1("tb1_J304207")
                    Dim J304208 As Decimal = dr1("tb1_J304208")
                    Dim J304209 As Decimal = dr1("tb1_J304209")
                    Dim J304701 As Decimal = dr1("tb1_J304701")
                    Dim J304702 As Decimal = dr1("tb1_J304702")
                    Dim J304703 As Decimal = dr1("tb1_J304703")
                    Dim J304704 As Decimal = dr1("tb1_J304704")
                    Dim J304705 As Decimal = dr1("tb1_J304705")
                    Dim J304706 As Decimal = dr1("tb1_J304706")
                    Dim J304707 As Decimal = dr1("tb1_J304707")
                    Dim J304708 As Decimal = dr1("tb1_J304708")
                    Dim J304709 As Decimal = dr1("tb1_J304709")
                    Dim J304801 As Decimal = dr1("tb1_J304801")
                    Dim J304802 As Decimal = dr1("tb1_J304802")
                    Dim J304803 As Decimal = dr1("tb1_J304803")
                    Dim J304804 As Decimal = dr1("tb1_J304804")
                    Dim J304805 As Decimal = dr1("tb1_J304805")
                    Dim J304806 As Decimal = dr1("tb1_J304806")
                    Dim J304807 As Decimal = dr1("tb1_J304807")
                    Dim J304808 As Decimal = dr1("tb1_J304808")
                    Dim J304809 As Decimal = dr1("tb1_J304809")
                    Dim J304401 As Decimal = dr1("tb1_J304401")
                    Dim J304402 As Decimal = dr1("tb1_J304402")
                    Dim J304403 As Decimal = dr1("tb1_J304403")
                    Dim J304404 As Decimal = dr1("tb1_J304404")
                    Dim J304405 As Decimal = dr1("tb1_J304405")
                    Dim J304406 As Decimal = dr1("tb1_J304406")
                    Dim J304407 As Decimal = dr1("tb1_J304407")
                    Dim J304408 As Decimal = dr1("tb1_J304408")
                    Dim J304409 As Decimal = dr1("tb1_J304409")
                    Dim J304501 As Decimal = dr1("tb1_J304501")
                    Dim J304502 As Decimal = dr1("tb1_J304502")
                    Dim J304503 As Decimal = dr1("tb1_J304503")
                    Dim J304504 As Decimal = dr1("tb1_J304504")
                    Dim J304505 As Decimal = dr1("tb1_J304505")
                    Dim J304506 As Decimal = dr1("tb1_J304506")
                    Dim J304507 As Decimal = dr1("tb1_J304507")
                    Dim J304508 As Decimal = dr1("tb1_J304508")
                    Dim J304509 As Decimal = dr1("tb1_J304509")

                    ' wsum1 adds the nine J3041xx columns and wsum2 the nine J3045xx columns. For
                    ' example, nine values of 10 each give 90.
                    Dim wsum1 As Decimal = J304101 + J304102 + J304103 + J304104 + J304105 + J304106 + J304107 + J304108 + J304109
                    Dim wsum2 As Decimal = J304501 + J304502 + J304503 + J304504 + J304505 + J304506 + J304507 + J304508 + J304509

                    ' gouken_J3201 is the same value written to J3211. It is kept in a variable so
                    ' J5211 can add it to the JISY07001 J2211 figure.
                    Dim gouken_J3201 As Decimal = J0011_J0015_J0071_J0075_J0171_J0175 + J0031_J0035_J0051_J0055_J0091_J0095_J0111_J0115_J0161_J0165 + wsum1
                    Dim kin_J3212 As Decimal = dr1("tb1_J3212")
                    Dim kin_J3217 As Decimal = dr1("tb1_J3217")
                    Dim kin_J3218 As Decimal = dr1("tb1_J3218")
                    ' gouken_J5215 matches the value written to J3215 and feeds J5215 the same
                    ' way. For example, 100 + 50 + wsum2 of 30 gives 180.
                    Dim gouken_J5215 As Decimal = J0011_J0015_J0071_J0075_J0171_J0175 + J0031_J0035_J0051_J0055_J0091_J0095_J0111_J0115_J0161_J0165 + wsum2
                    Dim J4212 As Decimal = dr1("tb1_J4212")
                    Dim J4217 As Decimal = dr1("tb1_J4217")
                    Dim J4218 As Decimal = dr1("tb1_J4218")
                    ' J5212, J5217 and J5219 each add a two-column sum from JISY07001 to the
                    ' current row's J32xx and J42xx values. Those row values are read before this
                    ' row's UPDATE runs. For example, J1212+J2212 = 40, J3212 = 10 and J4212 = 5
                    ' give 55.
                    Dim J5212 As Decimal = Refer2("JISY07001", "J1212+J2212",
                       "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " &
                       "TCD" & " = " & dr1("tb1_TCD") & " And " &
                       "HCD" & " = " & dr1("tb1_HCD") & " And " &
                       "DIV" & " = " & "01", "") + kin_J3212 + J4212
                    Dim J5217 As Decimal = Refer2("JISY07001", "J1217+J2217",
                       "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " &
                       "TCD" & " = " & dr1("tb1_TCD") & " And " &
                       "HCD" & " = " & dr1("tb1_HCD") & " And " &
                       "DIV" & " = " & "01", "") + kin_J3217 + J4217
                    Dim J5219 As Decimal = Refer2("JISY07001", "J1218+J2218",
                       "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " &
                       "TCD" & " = " & dr1("tb1_TCD") & " And " &
                       "HCD" & " = " & dr1("tb1_HCD") & " And " &
                       "DIV" & " = " & "01", "") + kin_J3218 + J4218
                    Dim J2191 As Decimal = dr1("tb1_J2191")
                    Dim J3191 As Decimal = dr1("tb1_J3191")

                    ' Every value is concatenated into the statement as text, so each assignment
                    ' below relies on the Decimal's string form being valid in SQL.
                    wsql = "UPDATE JISY07002 SET "
                    wsql = wsql & " J3021 =  " & J0011_J0015_J0071_J0075_J0171_J0175               '計画J3021
                    wsql = wsql & ",J3031 =  " & J0031_J0035_J0051_J0055_J0091_J0095_J0111_J0115_J0161_J0165    '計画J3031
                    ' These nine-term sums are recomputed inline. J3201 receives the same total as
                    ' wsum1, and J3205 the same total as wsum2.
                    wsql = wsql & ",J3201 =  " & J304101 + J304102 + J304103 + J304104 + J304105 + J304106 + J304107 + J304108 + J304109          '計画J3201
                    wsql = wsql & ",J3202 =  " & J304201 + J304202 + J304203 + J304204 + J304205 + J304206 + J304207 + J304208 + J304209          '計画J3202
                    wsql = wsql & ",J3207 =  " & J304701 + J304702 + J304703 + J304704 + J304705 + J304706 + J304707 + J304708 + J304709          '計画J3207
                    wsql = wsql & ",J3208 =  " & J304801 + J304802 + J304803 + J304804 + J304805 + J304806 + J304807 + J304808 + J304809          '計画J3208
                    wsql = wsql & ",J3205 =  " & J304501 + J304502 + J304503 + J304504 + J304505 + J304506 + J304507 + J304508 + J304509
                    ' J3211 is the two JISY08A sums plus wsum1. For example, 100 + 50 + 30 = 180.
                    wsql = wsql & ",J3211 =  " & J0011_J0015_J0071_J0075_J0171_J0175 + J0031_J0035_J0051_J0055_J0091_J0095_J0111_J0115_J0161_J0165 + wsum1
                    wsql = wsql & ",J3215 =  " & J0011_J0015_J0071_J0075_J0171_J0175 + J0031_J0035_J0051_J0055_J0091_J0095_J0111_J0115_J0161_J0165 + wsum2
                    ' J3221 comes straight from JISY08A, again matched only on NENDO, TCD and HCD.
                    wsql = wsql & ",J3221 =  " & Refer2("JISY08A", "J0063+J0123",
                        "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " &
                        "TCD" & " = " & dr1("tb1_TCD") & " And " &
                        "HCD" & " = " & dr1("tb1_HCD") & "", ""
                        )

                    ' J5211 is JISY07001's J2211 plus gouken_J3201. Continuing the example, J2211
                    ' = 20 gives 20 + 180 = 200.
                    wsql = wsql & ",J5211 =  " & Refer2("JISY07001", "J2211",
                       "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " &
                       "TCD" & " = " & dr1("tb1_TCD") & " And " &
                       "HCD" & " = " & dr1("tb1_HCD") & " And " &
                       "DIV" & " = " & "01", "") + gouken_J3201

                    wsql = wsql & ",J5212 =  " & J5212                                      '_J5212
                    wsql = wsql & ",J5217 =  " & J5217                                      '_J5217
                    wsql = wsql & ",J5219 =  " & J5219                                      '_J5219

                    ' Each ratio divides a computed total by its JISY07001 base and writes 0 when
                    ' the base is zero, so a missing base never causes a division. The quotient is
                    ' passed to _common.Round with 3 and ROUND_DOWN. For example, J5212 = 1000 and
                    ' J0011 = 3 give 333.333… before rounding.
                    wsql = wsql & ",J5213 =  " & If(J0011 = 0, 0, _common.Round(J5212 / J0011, 3, enmRoundType.ROUND_DOWN))                      '_J5213
                    wsql = wsql & ",J5218 =  " & If(J0015 = 0, 0, _common.Round(J5217 / J0015, 3, enmRoundType.ROUND_DOWN))                    '_J5218
                    wsql = wsql & ",J5220 =  " & If(J0022 = 0, 0, _common.Round(J5219 / J0022, 3, enmRoundType.ROUND_DOWN))                    '_J5220
                    ' J5215 is JISY07001's J2215 plus gouken_J5215, mirroring how J5211 is built
                    ' from gouken_J3201.
                    wsql = wsql & ",J5215 =  " & Refer2("JISY07001", "J2215",
                        "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " &
                        "TCD" & " = " & dr1("tb1_TCD") & " And " &
                        "HCD" & " = " & dr1("tb1_HCD") & " And " &
                        "DIV" & " = " & "01", "") + gouken_J5215


                    ' J5191 is the sum of the row's own J2191 and J3191 as read by the query.
                    wsql = wsql & ",J5191 =  " & J2191 + J3191
                    ' PKSEQ is taken from the current reader row, so each statement updates
                    ' exactly the row being processed.
                    wsql += " where PKSEQ = " & dr1("tb1_PKSEQ") & ";"
                    ' One statement is executed per row, in reader order.
                    _database.ExecuteSql(wsql)

                Loop
            End If
            ' Reached only after every selected row has been updated, or straight away when
            ' nothing matched.
            J06002更52 = True
        Catch ex As Exception
            ' The method name is prefixed to the message and the original exception is kept as the
            ' inner exception. The caller sees the failure rather than a False result.
            Throw New Exception("J06002更52 " & ex.Message, ex)
        Finally
            ' Disposes the reader on success and on failure alike, including when the exception
            ' happens partway through the loop.
            If dr1 IsNot Nothing Then
                dr1.Dispose()
            End If
        End Try
    End Function

End Class
