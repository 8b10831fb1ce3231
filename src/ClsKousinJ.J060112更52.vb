Option Explicit On

Imports System.Data.Odbc

Partial Public Class ClsKousinJ
    ''' <summary>
    ''' 介護給付費適正化システム(2417)
    ''' </summary>
    Public Function J060112更52(ByVal gikbn1 As Integer) As Boolean

        ' Recomputes the totals of each selected JISY07012 record. For six KBN codes it reads two
        ' amounts from JISY08K7 and sums two sets of seven detail columns. It then writes the
        ' lookups, the sums and the cross-table grand totals back to the record by PKSEQ. It
        ' returns True when the loop completes; errors are thrown, never returned as False.
        Dim myreader As OdbcDataReader = Nothing   'DataReaderオブジェクト
        ' Assigning to the function name sets the implicit return value that the final Return
        ' hands back. It starts as False and is only ever moved to True, after the loop has run to
        ' the end inside the Try.
        J060112更52 = False

        ' strSQL first holds the SELECT and is then rebuilt from scratch for each record's UPDATE.
        ' The SELECT has already been sent to ExecuteSql2 before the loop starts, so overwriting
        ' the string inside the loop does not disturb the open reader.
        Dim strSQL As String = ""
        ' These two are declared outside the loop, but every record reassigns both before use, so
        ' no value carries from one insurer to the next.
        Dim SOUGATI01 As Decimal
        ' SOUGATI01 and SOUGATI02 hold the KBN 7314 pair of lookups. The other five pairs
        ' (SOUGATI1401 to SOUGATI1802) are declared with Dim inside the loop where they are first
        ' assigned, so each pass gets fresh variables for them.
        Dim SOUGATI02 As Decimal

        ' Every column is selected under a tb1_ alias, and the loop reads fields only by those
        ' alias names. Renaming or adding a column therefore means changing both the select line
        ' and every myreader("tb1_…") that reads it; a name missing from the select makes the
        ' reader lookup throw inside the loop.
        strSQL = "select "
        ' PKSEQ is read only to build the WHERE clause of each record's UPDATE, which targets the
        ' row by this value alone.
        strSQL += " tb1.PKSEQ as tb1_PKSEQ"

        ' These key columns are read so the UPDATE can write them back exactly as they are. NENDO
        ' is also reused as text in every Refer2 criteria string, and TCD and HCD are reused as
        ' unquoted numbers there.
        strSQL += ",tb1.NENDO as tb1_NENDO"
        strSQL += ",tb1.TUKI as tb1_TUKI"
        strSQL += ",tb1.TCD as tb1_TCD"
        strSQL += ",tb1.HCD as tb1_HCD"
        strSQL += ",tb1.DIV as tb1_DIV"
        strSQL += ",tb1.CHKKEY as tb1_CHKKEY"

        strSQL += ",tb1.J3021 as tb1_J3021"
        strSQL += ",tb1.J3031 as tb1_J3031"
        strSQL += ",tb1.J300101 as tb1_J300101"
        strSQL += ",tb1.J300102 as tb1_J300102"
        strSQL += ",tb1.J300103 as tb1_J300103"
        strSQL += ",tb1.J300104 as tb1_J300104"
        strSQL += ",tb1.J300105 as tb1_J300105"
        strSQL += ",tb1.J300106 as tb1_J300106"
        strSQL += ",tb1.J300107 as tb1_J300107"
        strSQL += ",tb1.J300201 as tb1_J300201"
        strSQL += ",tb1.J300202 as tb1_J300202"
        strSQL += ",tb1.J300203 as tb1_J300203"
        strSQL += ",tb1.J300204 as tb1_J300204"
        strSQL += ",tb1.J300205 as tb1_J300205"
        strSQL += ",tb1.J300206 as tb1_J300206"
        strSQL += ",tb1.J300207 as tb1_J300207"
        strSQL += ",tb1.J300301 as tb1_J300301"
        strSQL += ",tb1.J300302 as tb1_J300302"
        strSQL += ",tb1.J300303 as tb1_J300303"
        strSQL += ",tb1.J300304 as tb1_J300304"
        strSQL += ",tb1.J300305 as tb1_J300305"
        strSQL += ",tb1.J300306 as tb1_J300306"
        strSQL += ",tb1.J300307 as tb1_J300307"
        strSQL += ",tb1.J300401 as tb1_J300401"
        strSQL += ",tb1.J300402 as tb1_J300402"
        strSQL += ",tb1.J300403 as tb1_J300403"
        strSQL += ",tb1.J300404 as tb1_J300404"
        strSQL += ",tb1.J300405 as tb1_J300405"
        strSQL += ",tb1.J300406 as tb1_J300406"
        strSQL += ",tb1.J300407 as tb1_J300407"
        strSQL += ",tb1.J304001 as tb1_J304001"
        strSQL += ",tb1.J304002 as tb1_J304002"
        strSQL += ",tb1.J304003 as tb1_J304003"
        strSQL += ",tb1.J304004 as tb1_J304004"
        strSQL += ",tb1.J304005 as tb1_J304005"
        strSQL += ",tb1.J304006 as tb1_J304006"
        strSQL += ",tb1.J304007 as tb1_J304007"
        ' The J3041xx columns are the seven details that are summed into KAIGO13011 and written to
        ' J3201.
        strSQL += ",tb1.J304101 as tb1_J304101"
        strSQL += ",tb1.J304102 as tb1_J304102"
        strSQL += ",tb1.J304103 as tb1_J304103"
        strSQL += ",tb1.J304104 as tb1_J304104"
        strSQL += ",tb1.J304105 as tb1_J304105"
        strSQL += ",tb1.J304106 as tb1_J304106"
        strSQL += ",tb1.J304107 as tb1_J304107"
        strSQL += ",tb1.J304401 as tb1_J304401"
        strSQL += ",tb1.J304402 as tb1_J304402"
        strSQL += ",tb1.J304403 as tb1_J304403"
        strSQL += ",tb1.J304404 as tb1_J304404"
        strSQL += ",tb1.J304405 as tb1_J304405"
        strSQL += ",tb1.J304406 as tb1_J304406"
        strSQL += ",tb1.J304407 as tb1_J304407"
        ' The J3045xx columns are the seven details that are summed into KAIGO13015 and written to
        ' J3205.
        strSQL += ",tb1.J304501 as tb1_J304501"
        strSQL += ",tb1.J304502 as tb1_J304502"
        strSQL += ",tb1.J304503 as tb1_J304503"
        strSQL += ",tb1.J304504 as tb1_J304504"
        strSQL += ",tb1.J304505 as tb1_J304505"
        strSQL += ",tb1.J304506 as tb1_J304506"
        strSQL += ",tb1.J304507 as tb1_J304507"
        strSQL += ",tb1.J3201 as tb1_J3201"
        strSQL += ",tb1.J3205 as tb1_J3205"
        strSQL += ",tb1.J3211 as tb1_J3211"
        strSQL += ",tb1.J3215 as tb1_J3215"

        ' This block has the same layout as the J30 block for the second group. J3341xx and
        ' J3345xx feed the KBN 7315 sums that are written to J3501 and J3505.
        strSQL += ",tb1.J3321 as tb1_J3321"
        strSQL += ",tb1.J3331 as tb1_J3331"
        strSQL += ",tb1.J334101 as tb1_J334101"
        strSQL += ",tb1.J334102 as tb1_J334102"
        strSQL += ",tb1.J334103 as tb1_J334103"
        strSQL += ",tb1.J334104 as tb1_J334104"
        strSQL += ",tb1.J334105 as tb1_J334105"
        strSQL += ",tb1.J334106 as tb1_J334106"
        strSQL += ",tb1.J334107 as tb1_J334107"
        strSQL += ",tb1.J334501 as tb1_J334501"
        strSQL += ",tb1.J334502 as tb1_J334502"
        strSQL += ",tb1.J334503 as tb1_J334503"
        strSQL += ",tb1.J334504 as tb1_J334504"
        strSQL += ",tb1.J334505 as tb1_J334505"
        strSQL += ",tb1.J334506 as tb1_J334506"
        strSQL += ",tb1.J334507 as tb1_J334507"
        strSQL += ",tb1.J3501 as tb1_J3501"
        strSQL += ",tb1.J3505 as tb1_J3505"
        strSQL += ",tb1.J3511 as tb1_J3511"
        strSQL += ",tb1.J3515 as tb1_J3515"

        ' Third group: J3641xx and J3645xx feed the KBN 7316 sums that are written to J3801 and
        ' J3805.
        strSQL += ",tb1.J3621 as tb1_J3621"
        strSQL += ",tb1.J3631 as tb1_J3631"
        strSQL += ",tb1.J364101 as tb1_J364101"
        strSQL += ",tb1.J364102 as tb1_J364102"
        strSQL += ",tb1.J364103 as tb1_J364103"
        strSQL += ",tb1.J364104 as tb1_J364104"
        strSQL += ",tb1.J364105 as tb1_J364105"
        strSQL += ",tb1.J364106 as tb1_J364106"
        strSQL += ",tb1.J364107 as tb1_J364107"
        strSQL += ",tb1.J364501 as tb1_J364501"
        strSQL += ",tb1.J364502 as tb1_J364502"
        strSQL += ",tb1.J364503 as tb1_J364503"
        strSQL += ",tb1.J364504 as tb1_J364504"
        strSQL += ",tb1.J364505 as tb1_J364505"
        strSQL += ",tb1.J364506 as tb1_J364506"
        strSQL += ",tb1.J364507 as tb1_J364507"
        strSQL += ",tb1.J3801 as tb1_J3801"
        strSQL += ",tb1.J3805 as tb1_J3805"
        strSQL += ",tb1.J3811 as tb1_J3811"
        strSQL += ",tb1.J3815 as tb1_J3815"

        ' The J40… block mirrors the J30 block with 74xx codes. J4041xx and J4045xx feed the KBN
        ' 7414 sums that are written to J4201 and J4205.
        strSQL += ",tb1.J4021 as tb1_J4021"
        strSQL += ",tb1.J4031 as tb1_J4031"
        strSQL += ",tb1.J400101 as tb1_J400101"
        strSQL += ",tb1.J400102 as tb1_J400102"
        strSQL += ",tb1.J400103 as tb1_J400103"
        strSQL += ",tb1.J400104 as tb1_J400104"
        strSQL += ",tb1.J400105 as tb1_J400105"
        strSQL += ",tb1.J400106 as tb1_J400106"
        strSQL += ",tb1.J400107 as tb1_J400107"
        strSQL += ",tb1.J400201 as tb1_J400201"
        strSQL += ",tb1.J400202 as tb1_J400202"
        strSQL += ",tb1.J400203 as tb1_J400203"
        strSQL += ",tb1.J400204 as tb1_J400204"
        strSQL += ",tb1.J400205 as tb1_J400205"
        strSQL += ",tb1.J400206 as tb1_J400206"
        strSQL += ",tb1.J400207 as tb1_J400207"
        strSQL += ",tb1.J400301 as tb1_J400301"
        strSQL += ",tb1.J400302 as tb1_J400302"
        strSQL += ",tb1.J400303 as tb1_J400303"
        strSQL += ",tb1.J400304 as tb1_J400304"
        strSQL += ",tb1.J400305 as tb1_J400305"
        strSQL += ",tb1.J400306 as tb1_J400306"
        strSQL += ",tb1.J400307 as tb1_J400307"
        strSQL += ",tb1.J400401 as tb1_J400401"
        strSQL += ",tb1.J400402 as tb1_J400402"
        strSQL += ",tb1.J400403 as tb1_J400403"
        strSQL += ",tb1.J400404 as tb1_J400404"
        strSQL += ",tb1.J400405 as tb1_J400405"
        strSQL += ",tb1.J400406 as tb1_J400406"
        strSQL += ",tb1.J400407 as tb1_J400407"
        strSQL += ",tb1.J404001 as tb1_J404001"
        strSQL += ",tb1.J404002 as tb1_J404002"
        strSQL += ",tb1.J404003 as tb1_J404003"
        strSQL += ",tb1.J404004 as tb1_J404004"
        strSQL += ",tb1.J404005 as tb1_J404005"
        strSQL += ",tb1.J404006 as tb1_J404006"
        strSQL += ",tb1.J404007 as tb1_J404007"
        strSQL += ",tb1.J404101 as tb1_J404101"
        strSQL += ",tb1.J404102 as tb1_J404102"
        strSQL += ",tb1.J404103 as tb1_J404103"
        strSQL += ",tb1.J404104 as tb1_J404104"
        strSQL += ",tb1.J404105 as tb1_J404105"
        strSQL += ",tb1.J404106 as tb1_J404106"
        strSQL += ",tb1.J404107 as tb1_J404107"
        strSQL += ",tb1.J404401 as tb1_J404401"
        strSQL += ",tb1.J404402 as tb1_J404402"
        strSQL += ",tb1.J404403 as tb1_J404403"
        strSQL += ",tb1.J404404 as tb1_J404404"
        strSQL += ",tb1.J404405 as tb1_J404405"
        strSQL += ",tb1.J404406 as tb1_J404406"
        strSQL += ",tb1.J404407 as tb1_J404407"
        strSQL += ",tb1.J404501 as tb1_J404501"
        strSQL += ",tb1.J404502 as tb1_J404502"
        strSQL += ",tb1.J404503 as tb1_J404503"
        strSQL += ",tb1.J404504 as tb1_J404504"
        strSQL += ",tb1.J404505 as tb1_J404505"
        strSQL += ",tb1.J404506 as tb1_J404506"
        strSQL += ",tb1.J404507 as tb1_J404507"
        strSQL += ",tb1.J4201 as tb1_J4201"
        strSQL += ",tb1.J4205 as tb1_J4205"
        strSQL += ",tb1.J4211 as tb1_J4211"
        strSQL += ",tb1.J4215 as tb1_J4215"

        ' J4341xx and J4345xx feed the KBN 7415 sums that are written to J4501 and J4505.
        strSQL += ",tb1.J4321 as tb1_J4321"
        strSQL += ",tb1.J4331 as tb1_J4331"
        strSQL += ",tb1.J434101 as tb1_J434101"
        strSQL += ",tb1.J434102 as tb1_J434102"
        strSQL += ",tb1.J434103 as tb1_J434103"
        strSQL += ",tb1.J434104 as tb1_J434104"
        strSQL += ",tb1.J434105 as tb1_J434105"
        strSQL += ",tb1.J434106 as tb1_J434106"
        strSQL += ",tb1.J434107 as tb1_J434107"
        strSQL += ",tb1.J434501 as tb1_J434501"
        strSQL += ",tb1.J434502 as tb1_J434502"
        strSQL += ",tb1.J434503 as tb1_J434503"
        strSQL += ",tb1.J434504 as tb1_J434504"
        strSQL += ",tb1.J434505 as tb1_J434505"
        strSQL += ",tb1.J434506 as tb1_J434506"
        strSQL += ",tb1.J434507 as tb1_J434507"
        strSQL += ",tb1.J4501 as tb1_J4501"
        strSQL += ",tb1.J4505 as tb1_J4505"
        strSQL += ",tb1.J4511 as tb1_J4511"
        strSQL += ",tb1.J4515 as tb1_J4515"

        ' J4641xx and J4645xx feed the KBN 7416 sums that are written to J4801 and J4805.
        strSQL += ",tb1.J4621 as tb1_J4621"
        strSQL += ",tb1.J4631 as tb1_J4631"
        strSQL += ",tb1.J464101 as tb1_J464101"
        strSQL += ",tb1.J464102 as tb1_J464102"
        strSQL += ",tb1.J464103 as tb1_J464103"
        strSQL += ",tb1.J464104 as tb1_J464104"
        strSQL += ",tb1.J464105 as tb1_J464105"
        strSQL += ",tb1.J464106 as tb1_J464106"
        strSQL += ",tb1.J464107 as tb1_J464107"
        strSQL += ",tb1.J464501 as tb1_J464501"
        strSQL += ",tb1.J464502 as tb1_J464502"
        strSQL += ",tb1.J464503 as tb1_J464503"
        strSQL += ",tb1.J464504 as tb1_J464504"
        strSQL += ",tb1.J464505 as tb1_J464505"
        strSQL += ",tb1.J464506 as tb1_J464506"
        strSQL += ",tb1.J464507 as tb1_J464507"
        strSQL += ",tb1.J4801 as tb1_J4801"
        strSQL += ",tb1.J4805 as tb1_J4805"
        strSQL += ",tb1.J4811 as tb1_J4811"
        strSQL += ",tb1.J4815 as tb1_J4815"

        ' These six grand-total columns are selected, but the UPDATE recomputes every one of them
        ' from JISY07011 and the fresh sums, so their stored values never flow into the result.
        strSQL += ",tb1.J5211 as tb1_J5211"
        strSQL += ",tb1.J5215 as tb1_J5215"
        strSQL += ",tb1.J5511 as tb1_J5511"
        strSQL += ",tb1.J5515 as tb1_J5515"
        strSQL += ",tb1.J5811 as tb1_J5811"
        strSQL += ",tb1.J5815 as tb1_J5815"
        ' These fifteen columns form three rows of five (x191, x491, x791). The loop reads the J1
        ' to J4 members of each row. The J5 member of each row is never read, only overwritten
        ' with the sum of the other four.
        strSQL += ",tb1.J1191 as tb1_J1191"
        strSQL += ",tb1.J2191 as tb1_J2191"
        strSQL += ",tb1.J3191 as tb1_J3191"
        strSQL += ",tb1.J4191 as tb1_J4191"
        strSQL += ",tb1.J5191 as tb1_J5191"
        strSQL += ",tb1.J1491 as tb1_J1491"
        strSQL += ",tb1.J2491 as tb1_J2491"
        strSQL += ",tb1.J3491 as tb1_J3491"
        strSQL += ",tb1.J4491 as tb1_J4491"
        strSQL += ",tb1.J5491 as tb1_J5491"
        strSQL += ",tb1.J1791 as tb1_J1791"
        strSQL += ",tb1.J2791 as tb1_J2791"
        strSQL += ",tb1.J3791 as tb1_J3791"
        strSQL += ",tb1.J4791 as tb1_J4791"
        strSQL += ",tb1.J5791 as tb1_J5791"

        ' The alias tb1 is required because the correlated subquery in the WHERE compares 保険者マスタ
        ' columns against tb1.TCD and tb1.HCD of the outer row.
        strSQL += " from JISY07012 as tb1"

        ' gikbn1 selects the scope. 0 limits the run to InsurerNumber. 1 takes every insurer in
        ' the prefecture whose 保険者マスタ SEL is 1. Any other value matches no row. The HCD range
        ' 300–887 and DIV = 06 apply in both modes, so an InsurerNumber outside that range updates
        ' nothing. The subquery expects at most one 保険者マスタ row per TCD and HCD.
        strSQL += " " _
               & " where tb1.NENDO =  '" & FiscalYear & "' " _
               & " and " _
               & " tb1.TCD =  " & PrefectureNumber.ToString & " " _
               & " and " _
               & " ((tb1.HCD =  " & InsurerNumber.ToString & " " _
               & " and  " _
               & " " & gikbn1.ToString & " = 0) or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1)) " _
               & " and " _
               & " tb1.HCD between 300 and 887 " _
               & " and " _
               & " tb1.DIV = 06 "

        ' Everything from running the query to the last UPDATE sits inside this Try. A failure in
        ' any lookup, any Decimal conversion or any UPDATE therefore goes to the single Catch
        ' below, which stops the whole run rather than skipping the bad record.
        Try
            ' The SELECT runs once. Its reader stays open for the whole loop, while twelve
            ' JISY08K7 lookups, six JISY07011 lookups and one UPDATE run for each row it returns.
            myreader = _database.ExecuteSql2(strSQL)

            ' When no row matches, the loop is skipped and the method falls through to set True.
            ' The test only guards the loop, since Read would also return False at once on an
            ' empty result.
            If myreader.HasRows = True Then
                ' Read moves forward one record per pass, so each matched record is processed
                ' once. The SELECT has no ORDER BY, so the processing order is whatever the
                ' database returns; a failure midway therefore leaves an unpredictable mix of
                ' updated and untouched records.
                Do While (myreader.Read())
                    Dim DT_NENDO As Date '年度
                    ' Assigning the field to a Date variable converts it. A NENDO value that
                    ' cannot be converted to a date throws here, and the Catch ends the run before
                    ' this record is changed.
                    DT_NENDO = myreader("tb1_NENDO")

                    ' Each KBN code feeds one column group: 7314 goes to J3021/J3031 and
                    ' J3201–J3215, 7315 to J3321/J3331 and J3501–J3515, and 7316 to J3621/J3631
                    ' and J3801–J3815. The matching 74xx codes feed the J4… columns with the same
                    ' numbers. The variable numbers (1401, 1501, 1601…) do not follow the column
                    ' numbers, so match them through the KBN code and the UPDATE lines.
                    SOUGATI01 = Refer2("JISY08K7", "J0011-J0015+J0071-J0075+J0171-J0175" _
                                       , "NENDO = '" & myreader("tb1_NENDO") & "'" _
                                       & " And " & "TCD" & " = " & myreader("tb1_TCD") _
                                       & " And " & "HCD" & " = " & myreader("tb1_HCD") _
                                       & " And " & "KBN" & " = " & "'" & "7314" & "'" _
                                       , "")
                    ' The first lookup of each pair always uses the three-term expression and the
                    ' second always uses the five-term one, for all six KBN codes. Any change to
                    ' either expression has to be copied to all six pairs. Each record costs
                    ' twelve JISY08K7 lookups and six JISY07011 lookups before its UPDATE.
                    SOUGATI02 = Refer2("JISY08K7", "J0031-J0035+J0051-J0055+J0091-J0095+J0111-J0115+J0161-J0165" _
                                       , "NENDO = '" & myreader("tb1_NENDO") & "'" _
                                       & " And " & "TCD" & " = " & myreader("tb1_TCD") _
                                       & " And " & "HCD" & " = " & myreader("tb1_HCD") _
                                       & " And " & "KBN" & " = " & "'" & "7314" & "'" _
                                       , "")
                    ' A NULL detail column cannot convert to Decimal, so the read throws. The
                    ' Catch then ends the run, leaving this record and all later ones unchanged.
                    Dim J304101 As Decimal = myreader("tb1_J304101")
                    ' The remaining six J3041xx details are read the same way. Each read converts
                    ' the field to Decimal with the same NULL rule as the first.
                    Dim J304102 As Decimal = myreader("tb1_J304102")
                    Dim J304103 As Decimal = myreader("tb1_J304103")
                    Dim J304104 As Decimal = myreader("tb1_J304104")
                    Dim J304105 As Decimal = myreader("tb1_J304105")
                    Dim J304106 As Decimal = myreader("tb1_J304106")
                    Dim J304107 As Decimal = myreader("tb1_J304107")

                    ' The second set of seven, J3045xx, is read the same way and feeds only the
                    ' 15-side totals (KAIGO13015 and KAIGO1315).
                    Dim J304501 As Decimal = myreader("tb1_J304501")
                    Dim J304502 As Decimal = myreader("tb1_J304502")
                    Dim J304503 As Decimal = myreader("tb1_J304503")
                    Dim J304504 As Decimal = myreader("tb1_J304504")
                    Dim J304505 As Decimal = myreader("tb1_J304505")
                    Dim J304506 As Decimal = myreader("tb1_J304506")
                    Dim J304507 As Decimal = myreader("tb1_J304507")

                    ' Worked example: J304101–J304107 = 10, 20, 30, 40, 50, 60, 70 gives
                    ' KAIGO13011 = 280. With SOUGATI01 = 100 and SOUGATI02 = 50, KAIGO1311 = 430.
                    Dim KAIGO13011 As Decimal = J304101 + J304102 + J304103 + J304104 + J304105 + J304106 + J304107
                    ' KAIGO13015 is written to J3205. For example, with J304501 to J304507 all 5,
                    ' it is 7 × 5 = 35.
                    Dim KAIGO13015 As Decimal = J304501 + J304502 + J304503 + J304504 + J304505 + J304506 + J304507

                    ' The 11 and 15 totals add the same pair of lookups; only the detail sum
                    ' differs (…41xx versus …45xx).
                    Dim KAIGO1311 As Decimal = SOUGATI01 + SOUGATI02 + KAIGO13011
                    ' Continuing that example, KAIGO1315 = 100 + 50 + 35 = 185. This value is
                    ' written to J3215 and also feeds J5215 together with KAIGO1415.
                    Dim KAIGO1315 As Decimal = SOUGATI01 + SOUGATI02 + KAIGO13015

                    ' Same steps as the KBN 7314 block, here for KBN 7414, the J4041xx/J4045xx
                    ' details and the J4021–J4215 columns.
                    Dim SOUGATI1401 As Decimal = Refer2("JISY08K7", "J0011-J0015+J0071-J0075+J0171-J0175" _
                                       , "NENDO = '" & myreader("tb1_NENDO") & "'" _
                                       & " And " & "TCD" & " = " & myreader("tb1_TCD") _
                                       & " And " & "HCD" & " = " & myreader("tb1_HCD") _
                                       & " And " & "KBN" & " = " & "'" & "7414" & "'" _
                                       , "")
                    ' The criteria strings put NENDO and KBN in quotes as text, but insert TCD and
                    ' HCD unquoted, exactly as they are read from the record. Only the KBN literal
                    ' changes between the six pairs of lookups.
                    Dim SOUGATI1402 As Decimal = Refer2("JISY08K7", "J0031-J0035+J0051-J0055+J0091-J0095+J0111-J0115+J0161-J0165" _
                                       , "NENDO = '" & myreader("tb1_NENDO") & "'" _
                                       & " And " & "TCD" & " = " & myreader("tb1_TCD") _
                                       & " And " & "HCD" & " = " & myreader("tb1_HCD") _
                                       & " And " & "KBN" & " = " & "'" & "7414" & "'" _
                                       , "")
                    ' J4041xx are the details behind the KBN 7414 sums. A NULL in any of them
                    ' throws, just as for the J3041xx reads.
                    Dim J404101 As Decimal = myreader("tb1_J404101")
                    Dim J404102 As Decimal = myreader("tb1_J404102")
                    Dim J404103 As Decimal = myreader("tb1_J404103")
                    Dim J404104 As Decimal = myreader("tb1_J404104")
                    Dim J404105 As Decimal = myreader("tb1_J404105")
                    Dim J404106 As Decimal = myreader("tb1_J404106")
                    Dim J404107 As Decimal = myreader("tb1_J404107")

                    ' The J4045xx set feeds KAIGO14015 and, through it, KAIGO1415.
                    Dim J404501 As Decimal = myreader("tb1_J404501")
                    Dim J404502 As Decimal = myreader("tb1_J404502")
                    Dim J404503 As Decimal = myreader("tb1_J404503")
                    Dim J404504 As Decimal = myreader("tb1_J404504")
                    Dim J404505 As Decimal = myreader("tb1_J404505")
                    Dim J404506 As Decimal = myreader("tb1_J404506")
                    Dim J404507 As Decimal = myreader("tb1_J404507")

                    ' KAIGO14011 is written to J4201 and KAIGO14015 to J4205. These mirror J3201
                    ' and J3205 for KBN 7314.
                    Dim KAIGO14011 As Decimal = J404101 + J404102 + J404103 + J404104 + J404105 + J404106 + J404107
                    Dim KAIGO14015 As Decimal = J404501 + J404502 + J404503 + J404504 + J404505 + J404506 + J404507

                    ' KAIGO1411 is written to J4211 and is added with KAIGO1311 into J5211.
                    ' KAIGO1415 plays the same part for J4215 and J5215.
                    Dim KAIGO1411 As Decimal = SOUGATI1401 + SOUGATI1402 + KAIGO14011
                    Dim KAIGO1415 As Decimal = SOUGATI1401 + SOUGATI1402 + KAIGO14015

                    ' J1191 to J4191 are written back exactly as read; only J5191 is recomputed,
                    ' as their sum. The x491 and x791 columns below work the same way.
                    Dim J11K4 As Decimal = myreader("tb1_J1191")
                    ' J12K4 carries J2191, J13K4 carries J3191 and J14K4 carries J4191. The digits
                    ' in the variable names do not follow the digits in the column names.
                    Dim J12K4 As Decimal = myreader("tb1_J2191")
                    Dim J13K4 As Decimal = myreader("tb1_J3191")
                    Dim J14K4 As Decimal = myreader("tb1_J4191")

                    ' KBN 7315 feeds J3321/J3331 and J3501–J3515 from the J3341xx/J3345xx details,
                    ' even though these variables are numbered 15.
                    Dim SOUGATI1501 As Decimal = Refer2("JISY08K7", "J0011-J0015+J0071-J0075+J0171-J0175" _
                                       , "NENDO = '" & myreader("tb1_NENDO") & "'" _
                                       & " And " & "TCD" & " = " & myreader("tb1_TCD") _
                                       & " And " & "HCD" & " = " & myreader("tb1_HCD") _
                                       & " And " & "KBN" & " = " & "'" & "7315" & "'" _
                                       , "")
                    ' SOUGATI1501 is written to J3321 and SOUGATI1502 to J3331. These are the two
                    ' lookups for KBN 7315.
                    Dim SOUGATI1502 As Decimal = Refer2("JISY08K7", "J0031-J0035+J0051-J0055+J0091-J0095+J0111-J0115+J0161-J0165" _
                                       , "NENDO = '" & myreader("tb1_NENDO") & "'" _
                                       & " And " & "TCD" & " = " & myreader("tb1_TCD") _
                                       & " And " & "HCD" & " = " & myreader("tb1_HCD") _
                                       & " And " & "KBN" & " = " & "'" & "7315" & "'" _
                                       , "")
                    ' The J3341xx details sum into KAIGO15011, which is written to J3501.
                    Dim J334101 As Decimal = myreader("tb1_J334101")
                    Dim J334102 As Decimal = myreader("tb1_J334102")
                    Dim J334103 As Decimal = myreader("tb1_J334103")
                    Dim J334104 As Decimal = myreader("tb1_J334104")
                    Dim J334105 As Decimal = myreader("tb1_J334105")
                    Dim J334106 As Decimal = myreader("tb1_J334106")
                    Dim J334107 As Decimal = myreader("tb1_J334107")

                    ' The J3345xx details sum into KAIGO15015, which is written to J3505.
                    Dim J334501 As Decimal = myreader("tb1_J334501")
                    Dim J334502 As Decimal = myreader("tb1_J334502")
                    Dim J334503 As Decimal = myreader("tb1_J334503")
                    Dim J334504 As Decimal = myreader("tb1_J334504")
                    Dim J334505 As Decimal = myreader("tb1_J334505")
                    Dim J334506 As Decimal = myreader("tb1_J334506")
                    Dim J334507 As Decimal = myreader("tb1_J334507")

                    ' Example: with J334101 to J334107 all 2, KAIGO15011 = 14. With both KBN 7315
                    ' lookups at 0, KAIGO1511 is also 14.
                    Dim KAIGO15011 As Decimal = J334101 + J334102 + J334103 + J334104 + J334105 + J334106 + J334107
                    Dim KAIGO15015 As Decimal = J334501 + J334502 + J334503 + J334504 + J334505 + J334506 + J334507

                    ' KAIGO1511 is written to J3511 and is added with KAIGO1611 into J5511.
                    ' KAIGO1515 goes to J3515 and, with KAIGO1615, into J5515.
                    Dim KAIGO1511 As Decimal = SOUGATI1501 + SOUGATI1502 + KAIGO15011
                    Dim KAIGO1515 As Decimal = SOUGATI1501 + SOUGATI1502 + KAIGO15015

                    ' KBN 7415 feeds J4321/J4331 and J4501–J4515 from the J4341xx/J4345xx details.
                    Dim SOUGATI1601 As Decimal = Refer2("JISY08K7", "J0011-J0015+J0071-J0075+J0171-J0175" _
                                       , "NENDO = '" & myreader("tb1_NENDO") & "'" _
                                       & " And " & "TCD" & " = " & myreader("tb1_TCD") _
                                       & " And " & "HCD" & " = " & myreader("tb1_HCD") _
                                       & " And " & "KBN" & " = " & "'" & "7415" & "'" _
                                       , "")
                    ' SOUGATI1601 is written to J4321 and SOUGATI1602 to J4331. These are the two
                    ' lookups for KBN 7415.
                    Dim SOUGATI1602 As Decimal = Refer2("JISY08K7", "J0031-J0035+J0051-J0055+J0091-J0095+J0111-J0115+J0161-J0165" _
                                       , "NENDO = '" & myreader("tb1_NENDO") & "'" _
                                       & " And " & "TCD" & " = " & myreader("tb1_TCD") _
                                       & " And " & "HCD" & " = " & myreader("tb1_HCD") _
                                       & " And " & "KBN" & " = " & "'" & "7415" & "'" _
                                       , "")
                    ' The J4341xx details sum into KAIGO16011, which is written to J4501.
                    Dim J434101 As Decimal = myreader("tb1_J434101")
                    Dim J434102 As Decimal = myreader("tb1_J434102")
                    Dim J434103 As Decimal = myreader("tb1_J434103")
                    Dim J434104 As Decimal = myreader("tb1_J434104")
                    Dim J434105 As Decimal = myreader("tb1_J434105")
                    Dim J434106 As Decimal = myreader("tb1_J434106")
                    Dim J434107 As Decimal = myreader("tb1_J434107")

                    ' The J4345xx details sum into KAIGO16015, which is written to J4505.
                    Dim J434501 As Decimal = myreader("tb1_J434501")
                    Dim J434502 As Decimal = myreader("tb1_J434502")
                    Dim J434503 As Decimal = myreader("tb1_J434503")
                    Dim J434504 As Decimal = myreader("tb1_J434504")
                    Dim J434505 As Decimal = myreader("tb1_J434505")
                    Dim J434506 As Decimal = myreader("tb1_J434506")
                    Dim J434507 As Decimal = myreader("tb1_J434507")

                    Dim KAIGO16011 As Decimal = J434101 + J434102 + J434103 + J434104 + J434105 + J434106 + J434107
                    Dim KAIGO16015 As Decimal = J434501 + J434502 + J434503 + J434504 + J434505 + J434506 + J434507

                    ' KAIGO1611 is written to J4511 and is the 74xx half of J5511. KAIGO1615 is
                    ' written to J4515 and is the 74xx half of J5515.
                    Dim KAIGO1611 As Decimal = SOUGATI1601 + SOUGATI1602 + KAIGO16011
                    Dim KAIGO1615 As Decimal = SOUGATI1601 + SOUGATI1602 + KAIGO16015

                    ' J14K9 holds J1491, J24K9 holds J2491, J34K9 holds J3491 and J44K9 holds
                    ' J4491. All four are written back unchanged and summed into J5491.
                    Dim J14K9 As Decimal = myreader("tb1_J1491")
                    Dim J24K9 As Decimal = myreader("tb1_J2491")
                    Dim J34K9 As Decimal = myreader("tb1_J3491")
                    Dim J44K9 As Decimal = myreader("tb1_J4491")

                    ' KBN 7316 feeds J3621/J3631 and J3801–J3815 from the J3641xx/J3645xx details.
                    Dim SOUGATI1701 As Decimal = Refer2("JISY08K7", "J0011-J0015+J0071-J0075+J0171-J0175" _
                                       , "NENDO = '" & myreader("tb1_NENDO") & "'" _
                                       & " And " & "TCD" & " = " & myreader("tb1_TCD") _
                                       & " And " & "HCD" & " = " & myreader("tb1_HCD") _
                                       & " And " & "KBN" & " = " & "'" & "7316" & "'" _
                                       , "")
                    ' SOUGATI1701 is written to J3621 and SOUGATI1702 to J3631. These are the two
                    ' lookups for KBN 7316.
                    Dim SOUGATI1702 As Decimal = Refer2("JISY08K7", "J0031-J0035+J0051-J0055+J0091-J0095+J0111-J0115+J0161-J0165" _
                                       , "NENDO = '" & myreader("tb1_NENDO") & "'" _
                                       & " And " & "TCD" & " = " & myreader("tb1_TCD") _
                                       & " And " & "HCD" & " = " & myreader("tb1_HCD") _
                                       & " And " & "KBN" & " = " & "'" & "7316" & "'" _
                                       , "")
                    ' The J3641xx details sum into KAIGO17011, which is written to J3801.
                    Dim J364101 As Decimal = myreader("tb1_J364101")
                    Dim J364102 As Decimal = myreader("tb1_J364102")
                    Dim J364103 As Decimal = myreader("tb1_J364103")
                    Dim J364104 As Decimal = myreader("tb1_J364104")
                    Dim J364105 As Decimal = myreader("tb1_J364105")
                    Dim J364106 As Decimal = myreader("tb1_J364106")
                    Dim J364107 As Decimal = myreader("tb1_J364107")

                    ' The J3645xx details sum into KAIGO17015, which is written to J3805.
                    Dim J364501 As Decimal = myreader("tb1_J364501")
                    Dim J364502 As Decimal = myreader("tb1_J364502")
                    Dim J364503 As Decimal = myreader("tb1_J364503")
                    Dim J364504 As Decimal = myreader("tb1_J364504")
                    Dim J364505 As Decimal = myreader("tb1_J364505")
                    Dim J364506 As Decimal = myreader("tb1_J364506")
                    Dim J364507 As Decimal = myreader("tb1_J364507")

                    Dim KAIGO17011 As Decimal = J364101 + J364102 + J364103 + J364104 + J364105 + J364106 + J364107
                    Dim KAIGO17015 As Decimal = J364501 + J364502 + J364503 + J364504 + J364505 + J364506 + J364507

                    ' KAIGO1711 is written to J3811 and is added with KAIGO1811 into J5811.
                    ' KAIGO1715 goes to J3815 and, with KAIGO1815, into J5815.
                    Dim KAIGO1711 As Decimal = SOUGATI1701 + SOUGATI1702 + KAIGO17011
                    Dim KAIGO1715 As Decimal = SOUGATI1701 + SOUGATI1702 + KAIGO17015

                    ' KBN 7416 feeds J4621/J4631 and J4801–J4815 from the J4641xx/J4645xx details.
                    Dim SOUGATI1801 As Decimal = Refer2("JISY08K7", "J0011-J0015+J0071-J0075+J0171-J0175" _
                                       , "NENDO = '" & myreader("tb1_NENDO") & "'" _
                                       & " And " & "TCD" & " = " & myreader("tb1_TCD") _
                                       & " And " & "HCD" & " = " & myreader("tb1_HCD") _
                                       & " And " & "KBN" & " = " & "'" & "7416" & "'" _
                                       , "")
                    ' SOUGATI1801 is written to J4621 and SOUGATI1802 to J4631. This pair is the
                    ' last of the twelve JISY08K7 lookups for the record.
                    Dim SOUGATI1802 As Decimal = Refer2("JISY08K7", "J0031-J0035+J0051-J0055+J0091-J0095+J0111-J0115+J0161-J0165" _
                                       , "NENDO = '" & myreader("tb1_NENDO") & "'" _
                                       & " And " & "TCD" & " = " & myreader("tb1_TCD") _
                                       & " And " & "HCD" & " = " & myreader("tb1_HCD") _
                                       & " And " & "KBN" & " = " & "'" & "7416" & "'" _
                                       , "")

                    ' The J4641xx details sum into KAIGO18011, which is written to J4801.
                    Dim J464101 As Decimal = myreader("tb1_J464101")
                    Dim J464102 As Decimal = myreader("tb1_J464102")
                    Dim J464103 As Decimal = myreader("tb1_J464103")
                    Dim J464104 As Decimal = myreader("tb1_J464104")
                    Dim J464105 As Decimal = myreader("tb1_J464105")
                    Dim J464106 As Decimal = myreader("tb1_J464106")
                    Dim J464107 As Decimal = myreader("tb1_J464107")

                    ' The J4645xx details sum into KAIGO18015, which is written to J4805.
                    Dim J464501 As Decimal = myreader("tb1_J464501")
                    Dim J464502 As Decimal = myreader("tb1_J464502")
                    Dim J464503 As Decimal = myreader("tb1_J464503")
                    Dim J464504 As Decimal = myreader("tb1_J464504")
                    Dim J464505 As Decimal = myreader("tb1_J464505")
                    Dim J464506 As Decimal = myreader("tb1_J464506")
                    Dim J464507 As Decimal = myreader("tb1_J464507")

                    Dim KAIGO18011 As Decimal = J464101 + J464102 + J464103 + J464104 + J464105 + J464106 + J464107
                    Dim KAIGO18015 As Decimal = J464501 + J464502 + J464503 + J464504 + J464505 + J464506 + J464507

                    ' KAIGO1811 is written to J4811 and is the 74xx half of J5811. KAIGO1815 is
                    ' written to J4815 and is the 74xx half of J5815.
                    Dim KAIGO1811 As Decimal = SOUGATI1801 + SOUGATI1802 + KAIGO18011
                    Dim KAIGO1815 As Decimal = SOUGATI1801 + SOUGATI1802 + KAIGO18015

                    ' J14K17 holds J1791, J24K17 holds J2791, J34K17 holds J3791 and J44K17 holds
                    ' J4791. Like the x191 and x491 rows, they are written back unchanged and
                    ' summed into J5791.
                    Dim J14K17 As Decimal = myreader("tb1_J1791")
                    Dim J24K17 As Decimal = myreader("tb1_J2791")
                    Dim J34K17 As Decimal = myreader("tb1_J3791")
                    Dim J44K17 As Decimal = myreader("tb1_J4791")

                    ' NENDO, TCD, HCD, DIV and CHKKEY are set to the values just read, so they
                    ' keep their current values. The record is located by PKSEQ alone.
                    strSQL = "UPDATE JISY07012 SET "
                    ' NENDO is put in quotes as text, as in the SELECT's WHERE clause. TCD, HCD
                    ' and DIV are written unquoted, as the reader's values convert to text.
                    strSQL += " NENDO =  '" & myreader("tb1_NENDO") & "'"
                    strSQL += ",TCD =  " & myreader("tb1_TCD")
                    strSQL += ",HCD =  " & myreader("tb1_HCD")
                    strSQL += ",DIV =  " & myreader("tb1_DIV")
                    ' CHKKEY is the only value whose single quotes are doubled, so a quote inside
                    ' it cannot end the SQL literal. A NULL CHKKEY reads as DBNull, whose ToString
                    ' is an empty string, so it would be written back as '' rather than NULL.
                    strSQL += ",CHKKEY =  '" & myreader("tb1_CHKKEY").ToString.Replace("'", "''") & "'"

                    ' From here on, the SET list writes the computed values. For each group, the
                    ' two lookups go to the x021/x031 columns, and the four sums go to the columns
                    ' ending 01, 05, 11 and 15.
                    strSQL += ",J3021 =  " & SOUGATI01
                    strSQL += ",J3031 =  " & SOUGATI02
                    ' The detail sums: the J3041xx total goes to J3201 and the J3045xx total to
                    ' J3205.
                    strSQL += ",J3201 =  " & KAIGO13011
                    strSQL += ",J3205 =  " & KAIGO13015
                    ' J3211 and J3215 hold the lookups plus the matching detail sum, so J3211 −
                    ' J3201 always equals J3021 + J3031 within this UPDATE.
                    strSQL += ",J3211 =  " & KAIGO1311
                    strSQL += ",J3215 =  " & KAIGO1315

                    ' The KBN 7315 group takes its values from SOUGATI1501 and SOUGATI1502 and the
                    ' 15-numbered sums.
                    strSQL += ",J3321 =  " & SOUGATI1501
                    strSQL += ",J3331 =  " & SOUGATI1502
                    strSQL += ",J3501 =  " & KAIGO15011
                    strSQL += ",J3505 =  " & KAIGO15015
                    strSQL += ",J3511 =  " & KAIGO1511
                    strSQL += ",J3515 =  " & KAIGO1515

                    ' The KBN 7316 group takes its values from the SOUGATI17xx lookups and the
                    ' 17-numbered sums.
                    strSQL += ",J3621 =  " & SOUGATI1701
                    strSQL += ",J3631 =  " & SOUGATI1702
                    strSQL += ",J3801 =  " & KAIGO17011
                    strSQL += ",J3805 =  " & KAIGO17015
                    strSQL += ",J3811 =  " & KAIGO1711
                    strSQL += ",J3815 =  " & KAIGO1715

                    ' The 74xx groups follow the three 73xx groups. The SET order does not matter,
                    ' because every value is a literal computed before the statement was built.
                    strSQL += ",J4021 =  " & SOUGATI1401
                    strSQL += ",J4031 =  " & SOUGATI1402

                    ' The KBN 7414 sums are written to J4201 to J4215, in the same pattern as
                    ' J3201 to J3215.
                    strSQL += ",J4201 =  " & KAIGO14011
                    strSQL += ",J4205 =  " & KAIGO14015
                    strSQL += ",J4211 =  " & KAIGO1411
                    strSQL += ",J4215 =  " & KAIGO1415

                    ' The KBN 7415 lookups are written to J4321 and J4331.
                    strSQL += ",J4321 =  " & SOUGATI1601
                    strSQL += ",J4331 =  " & SOUGATI1602

                    ' The KBN 7415 sums are written to J4501 to J4515.
                    strSQL += ",J4501 =  " & KAIGO16011
                    strSQL += ",J4505 =  " & KAIGO16015
                    strSQL += ",J4511 =  " & KAIGO1611
                    strSQL += ",J4515 =  " & KAIGO1615

                    ' The KBN 7416 lookups are written to J4621 and J4631.
                    strSQL += ",J4621 =  " & SOUGATI1801
                    strSQL += ",J4631 =  " & SOUGATI1802

                    ' The KBN 7416 sums are written to J4801 to J4815.
                    strSQL += ",J4801 =  " & KAIGO18011
                    strSQL += ",J4805 =  " & KAIGO18015
                    strSQL += ",J4811 =  " & KAIGO1811
                    strSQL += ",J4815 =  " & KAIGO1815

                    ' J5211 is the grand total of four groups: J1211 and J2211 read from the
                    ' JISY07011 record with the same NENDO, TCD, HCD and DIV, plus J3211 and J4211
                    ' as just computed here (KAIGO1311 and KAIGO1411), not as stored. The other
                    ' J5xxx lines follow the same rule, J5xyy = J1xyy + J2xyy + J3xyy + J4xyy.
                    ' Because + binds tighter than &, the three amounts are added before the
                    ' result is appended; changing a + to & would append digits instead. Example:
                    ' 500 from JISY07011, KAIGO1311 = 430 and KAIGO1411 = 70 give J5211 = 1000.
                    strSQL += ",J5211 =  " & Refer2("JISY07011", "J1211+J2211" _
                                                    , "NENDO = '" & myreader("tb1_NENDO") & "'" _
                                                    & " And " & "TCD" & " = " & myreader("tb1_TCD") _
                                                    & " And " & "HCD" & " = " & myreader("tb1_HCD") _
                                                    & " And " & "DIV" & " = " & "06" _
                                                    , "") + KAIGO1311 + KAIGO1411
                    ' The JISY07011 part is read as it stands when this runs, so its J1 and J2
                    ' values need to be current before this method is called.
                    strSQL += ",J5215 =  " & Refer2("JISY07011", "J1215+J2215" _
                                                    , "NENDO = '" & myreader("tb1_NENDO") & "'" _
                                                    & " And " & "TCD" & " = " & myreader("tb1_TCD") _
                                                    & " And " & "HCD" & " = " & myreader("tb1_HCD") _
                                                    & " And " & "DIV" & " = " & "06" _
                                                    , "") + KAIGO1315 + KAIGO1415

                    ' J5511 adds JISY07011's J1511 + J2511 to KAIGO1511 and KAIGO1611, the totals
                    ' for KBN 7315 and 7415. For example, 200 from JISY07011, KAIGO1511 = 30 and
                    ' KAIGO1611 = 20 give J5511 = 250.
                    strSQL += ",J5511 =  " & Refer2("JISY07011", "J1511+J2511" _
                                                    , "NENDO = '" & myreader("tb1_NENDO") & "'" _
                                                    & " And " & "TCD" & " = " & myreader("tb1_TCD") _
                                                    & " And " & "HCD" & " = " & myreader("tb1_HCD") _
                                                    & " And " & "DIV" & " = " & "06" _
                                                    , "") + KAIGO1511 + KAIGO1611
                    ' J5515 uses the same JISY07011 criteria but the 15-side columns and totals:
                    ' KAIGO1515 and KAIGO1615.
                    strSQL += ",J5515 =  " & Refer2("JISY07011", "J1515+J2515" _
                                                    , "NENDO = '" & myreader("tb1_NENDO") & "'" _
                                                    & " And " & "TCD" & " = " & myreader("tb1_TCD") _
                                                    & " And " & "HCD" & " = " & myreader("tb1_HCD") _
                                                    & " And " & "DIV" & " = " & "06" _
                                                    , "") + KAIGO1515 + KAIGO1615

                    ' J5811 takes the totals for KBN 7316 and 7416 (KAIGO1711 and KAIGO1811) on
                    ' top of JISY07011's J1811 + J2811.
                    strSQL += ",J5811 =  " & Refer2("JISY07011", "J1811+J2811" _
                                                    , "NENDO = '" & myreader("tb1_NENDO") & "'" _
                                                    & " And " & "TCD" & " = " & myreader("tb1_TCD") _
                                                    & " And " & "HCD" & " = " & myreader("tb1_HCD") _
                                                    & " And " & "DIV" & " = " & "06" _
                                                    , "") + KAIGO1711 + KAIGO1811
                    ' J5815 takes KAIGO1715 and KAIGO1815 on top of JISY07011's J1815 + J2815. It
                    ' is the last of the six JISY07011 lookups for this record.
                    strSQL += ",J5815 =  " & Refer2("JISY07011", "J1815+J2815" _
                                                    , "NENDO = '" & myreader("tb1_NENDO") & "'" _
                                                    & " And " & "TCD" & " = " & myreader("tb1_TCD") _
                                                    & " And " & "HCD" & " = " & myreader("tb1_HCD") _
                                                    & " And " & "DIV" & " = " & "06" _
                                                    , "") + KAIGO1715 + KAIGO1815

                    ' J1191 to J4191 are rewritten with the values just read, so this record's
                    ' values in these columns do not change.
                    strSQL += ",J1191 =  " & J11K4
                    strSQL += ",J2191 =  " & J12K4
                    strSQL += ",J3191 =  " & J13K4
                    strSQL += ",J4191 =  " & J14K4
                    ' + is evaluated before &, so the four values are summed first. Example: 1, 2,
                    ' 3 and 4 give J5191 = 10.
                    strSQL += ",J5191 =  " & J11K4 + J12K4 + J13K4 + J14K4

                    ' The x491 row is handled the same way: four columns are rewritten unchanged,
                    ' and only J5491 below is new.
                    strSQL += ",J1491 =  " & J14K9
                    strSQL += ",J2491 =  " & J24K9
                    strSQL += ",J3491 =  " & J34K9
                    strSQL += ",J4491 =  " & J44K9
                    ' Same rule as J5191: the sum of the four columns read from this record.
                    strSQL += ",J5491 =  " & J14K9 + J24K9 + J34K9 + J44K9

                    ' The x791 row is handled the same way: J1791 to J4791 are rewritten unchanged
                    ' ahead of the J5791 sum.
                    strSQL += ",J1791 =  " & J14K17
                    strSQL += ",J2791 =  " & J24K17
                    strSQL += ",J3791 =  " & J34K17
                    strSQL += ",J4791 =  " & J44K17
                    ' Same rule as J5191, for the x791 columns.
                    strSQL += ",J5791 =  " & J14K17 + J24K17 + J34K17 + J44K17

                    ' PKSEQ is the only row filter. Each UPDATE targets the record with the PKSEQ
                    ' read in this pass of the loop.
                    strSQL += " where PKSEQ = " & myreader("tb1_PKSEQ") & ";"

                    ' Each record's UPDATE runs as soon as it is built, while the reader is still
                    ' on that record. This method opens no transaction, so nothing here undoes
                    ' updates already run when a later record fails.
                    _database.ExecuteSql(strSQL)


                Loop

            End If
            ' This is also reached when no row matches. True means the loop finished, not that any
            ' record was updated.
            J060112更52 = True
        Catch ex As Exception
            ' Failures are rethrown with the method name prefixed to the message and the original
            ' exception kept as the inner exception. The return value is therefore never False.
            Throw New Exception("J060112更52 " + ex.Message, ex)
        Finally
            ' Runs on both success and failure, so the reader is released even when a lookup or
            ' UPDATE throws mid-loop.
            If myreader IsNot Nothing Then myreader.Dispose()
        End Try

        ' This line is reached only after the Try completes, because the Catch always throws. By
        ' then the Finally has already disposed of the reader.
        Return J060112更52
    End Function

End Class
