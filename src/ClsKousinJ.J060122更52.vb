' Recomputes derived totals on existing JISY07012 rows and writes them back in place. One SELECT
' picks the rows for FiscalYear and PrefectureNumber, chosen either by InsurerNumber or by the SEL
' flag in 保険者マスタ. For each row, the loop gets signed differences from JISY08K7 for KBN 7324, 7325
' and 7326 and adds up seven-column groups from the row itself. It combines these with values from
' JISY07011 and issues one UPDATE per row, matched on PKSEQ. The caller gets True or a wrapped
' exception, and the reader is disposed on both paths.
Imports System.Data.Odbc

Partial Public Class ClsKousinJ

    ''' <summary>
    ''' gikbn1 chooses how rows are matched: 0 keeps only rows whose HCD equals InsurerNumber, and 1
    ''' keeps rows whose insurer has SEL = 1 in 保険者マスタ. Any other value makes both branches of the
    ''' filter false, so no row is selected and the method still returns True.
    ''' </summary>
    Function J060122更52(ByVal gikbn1 As Integer) As Boolean

        ' The reader starts as Nothing so the Finally block can tell whether ExecuteSql2 ever
        ' returned a reader before it disposes it.
        Dim reader As OdbcDataReader = Nothing
        ' KekkaBln is only set to True at the end of the Try block, and the Catch always rethrows,
        ' so a caller never gets False back.
        Dim KekkaBln As Boolean = False

        Dim strSQL As String

        ' Each column is given a tb1_ alias, and the reader lookups below use those aliases, so
        ' renaming a column means changing both the alias and every reader("tb1_...") that reads
        ' it.
        strSQL = "select "
        strSQL = strSQL & " tb1.PKSEQ as tb1_PKSEQ"
        strSQL = strSQL & ",tb1.NENDO as tb1_NENDO"
        strSQL = strSQL & ",tb1.TUKI as tb1_TUKI"
        strSQL = strSQL & ",tb1.TCD as tb1_TCD"
        strSQL = strSQL & ",tb1.HCD as tb1_HCD"
        strSQL = strSQL & ",tb1.DIV as tb1_DIV"
        strSQL = strSQL & ",tb1.CHKKEY as tb1_CHKKEY"
        strSQL = strSQL & ",tb1.J3021 as tb1_J3021"
        strSQL = strSQL & ",tb1.J3031 as tb1_J3031"
        strSQL = strSQL & ",tb1.J300101 as tb1_J300101"
        strSQL = strSQL & ",tb1.J300102 as tb1_J300102"
        strSQL = strSQL & ",tb1.J300103 as tb1_J300103"
        strSQL = strSQL & ",tb1.J300104 as tb1_J300104"
        strSQL = strSQL & ",tb1.J300105 as tb1_J300105"
        strSQL = strSQL & ",tb1.J300106 as tb1_J300106"
        strSQL = strSQL & ",tb1.J300107 as tb1_J300107"
        strSQL = strSQL & ",tb1.J300201 as tb1_J300201"
        strSQL = strSQL & ",tb1.J300202 as tb1_J300202"
        strSQL = strSQL & ",tb1.J300203 as tb1_J300203"
        strSQL = strSQL & ",tb1.J300204 as tb1_J300204"
        strSQL = strSQL & ",tb1.J300205 as tb1_J300205"
        strSQL = strSQL & ",tb1.J300206 as tb1_J300206"
        strSQL = strSQL & ",tb1.J300207 as tb1_J300207"
        strSQL = strSQL & ",tb1.J300301 as tb1_J300301"
        strSQL = strSQL & ",tb1.J300302 as tb1_J300302"
        strSQL = strSQL & ",tb1.J300303 as tb1_J300303"
        strSQL = strSQL & ",tb1.J300304 as tb1_J300304"
        strSQL = strSQL & ",tb1.J300305 as tb1_J300305"
        strSQL = strSQL & ",tb1.J300306 as tb1_J300306"
        strSQL = strSQL & ",tb1.J300307 as tb1_J300307"
        strSQL = strSQL & ",tb1.J300401 as tb1_J300401"
        strSQL = strSQL & ",tb1.J300402 as tb1_J300402"
        strSQL = strSQL & ",tb1.J300403 as tb1_J300403"
        strSQL = strSQL & ",tb1.J300404 as tb1_J300404"
        strSQL = strSQL & ",tb1.J300405 as tb1_J300405"
        strSQL = strSQL & ",tb1.J300406 as tb1_J300406"
        strSQL = strSQL & ",tb1.J300407 as tb1_J300407"
        strSQL = strSQL & ",tb1.J304001 as tb1_J304001"
        strSQL = strSQL & ",tb1.J304002 as tb1_J304002"
        strSQL = strSQL & ",tb1.J304003 as tb1_J304003"
        strSQL = strSQL & ",tb1.J304004 as tb1_J304004"
        strSQL = strSQL & ",tb1.J304005 as tb1_J304005"
        strSQL = strSQL & ",tb1.J304006 as tb1_J304006"
        strSQL = strSQL & ",tb1.J304007 as tb1_J304007"
        strSQL = strSQL & ",tb1.J304101 as tb1_J304101"
        strSQL = strSQL & ",tb1.J304102 as tb1_J304102"
        strSQL = strSQL & ",tb1.J304103 as tb1_J304103"
        strSQL = strSQL & ",tb1.J304104 as tb1_J304104"
        strSQL = strSQL & ",tb1.J304105 as tb1_J304105"
        strSQL = strSQL & ",tb1.J304106 as tb1_J304106"
        strSQL = strSQL & ",tb1.J304107 as tb1_J304107"
        strSQL = strSQL & ",tb1.J304401 as tb1_J304401"
        strSQL = strSQL & ",tb1.J304402 as tb1_J304402"
        strSQL = strSQL & ",tb1.J304403 as tb1_J304403"
        strSQL = strSQL & ",tb1.J304404 as tb1_J304404"
        strSQL = strSQL & ",tb1.J304405 as tb1_J304405"
        strSQL = strSQL & ",tb1.J304406 as tb1_J304406"
        strSQL = strSQL & ",tb1.J304407 as tb1_J304407"
        strSQL = strSQL & ",tb1.J304501 as tb1_J304501"
        strSQL = strSQL & ",tb1.J304502 as tb1_J304502"
        strSQL = strSQL & ",tb1.J304503 as tb1_J304503"
        strSQL = strSQL & ",tb1.J304504 as tb1_J304504"
        strSQL = strSQL & ",tb1.J304505 as tb1_J304505"
        strSQL = strSQL & ",tb1.J304506 as tb1_J304506"
        strSQL = strSQL & ",tb1.J304507 as tb1_J304507"
        ' The J3201 to J3215 values selected here are not used for the new values; the UPDATE
        ' overwrites them with sums computed in the loop.
        strSQL = strSQL & ",tb1.J3201 as tb1_J3201"
        strSQL = strSQL & ",tb1.J3205 as tb1_J3205"
        strSQL = strSQL & ",tb1.J3211 as tb1_J3211"
        strSQL = strSQL & ",tb1.J3215 as tb1_J3215"

        strSQL = strSQL & ",tb1.J3321 as tb1_J3321"
        strSQL = strSQL & ",tb1.J3331 as tb1_J3331"
        strSQL = strSQL & ",tb1.J334101 as tb1_J334101"
        strSQL = strSQL & ",tb1.J334102 as tb1_J334102"
        strSQL = strSQL & ",tb1.J334103 as tb1_J334103"
        strSQL = strSQL & ",tb1.J334104 as tb1_J334104"
        strSQL = strSQL & ",tb1.J334105 as tb1_J334105"
        strSQL = strSQL & ",tb1.J334106 as tb1_J334106"
        strSQL = strSQL & ",tb1.J334107 as tb1_J334107"
        strSQL = strSQL & ",tb1.J334501 as tb1_J334501"
        strSQL = strSQL & ",tb1.J334502 as tb1_J334502"
        strSQL = strSQL & ",tb1.J334503 as tb1_J334503"
        strSQL = strSQL & ",tb1.J334504 as tb1_J334504"
        strSQL = strSQL & ",tb1.J334505 as tb1_J334505"
        strSQL = strSQL & ",tb1.J334506 as tb1_J334506"
        strSQL = strSQL & ",tb1.J334507 as tb1_J334507"
        strSQL = strSQL & ",tb1.J3501 as tb1_J3501"
        strSQL = strSQL & ",tb1.J3505 as tb1_J3505"
        strSQL = strSQL & ",tb1.J3511 as tb1_J3511"
        strSQL = strSQL & ",tb1.J3515 as tb1_J3515"

        strSQL = strSQL & ",tb1.J3621 as tb1_J3621"
        strSQL = strSQL & ",tb1.J3631 as tb1_J3631"
        strSQL = strSQL & ",tb1.J364101 as tb1_J364101"
        strSQL = strSQL & ",tb1.J364102 as tb1_J364102"
        strSQL = strSQL & ",tb1.J364103 as tb1_J364103"
        strSQL = strSQL & ",tb1.J364104 as tb1_J364104"
        strSQL = strSQL & ",tb1.J364105 as tb1_J364105"
        strSQL = strSQL & ",tb1.J364106 as tb1_J364106"
        strSQL = strSQL & ",tb1.J364107 as tb1_J364107"

        strSQL = strSQL & ",tb1.J364501 as tb1_J364501"
        strSQL = strSQL & ",tb1.J364502 as tb1_J364502"
        strSQL = strSQL & ",tb1.J364503 as tb1_J364503"
        strSQL = strSQL & ",tb1.J364504 as tb1_J364504"
        strSQL = strSQL & ",tb1.J364505 as tb1_J364505"
        strSQL = strSQL & ",tb1.J364506 as tb1_J364506"
        strSQL = strSQL & ",tb1.J364507 as tb1_J364507"
        strSQL = strSQL & ",tb1.J3801 as tb1_J3801"
        strSQL = strSQL & ",tb1.J3805 as tb1_J3805"
        strSQL = strSQL & ",tb1.J3811 as tb1_J3811"
        strSQL = strSQL & ",tb1.J3815 as tb1_J3815"

        ' The J52xx, J55xx and J58xx columns are rebuilt in the UPDATE from JISY07011 values plus
        ' the working sums, so their selected values do not feed into the result.
        strSQL = strSQL & ",tb1.J5211 as tb1_J5211"
        strSQL = strSQL & ",tb1.J5215 as tb1_J5215"
        strSQL = strSQL & ",tb1.J5511 as tb1_J5511"
        strSQL = strSQL & ",tb1.J5515 as tb1_J5515"
        strSQL = strSQL & ",tb1.J5811 as tb1_J5811"
        strSQL = strSQL & ",tb1.J5815 as tb1_J5815"

        ' The J2191 to J2791 pairs are read and written back unchanged, and the J5x91 columns are
        ' replaced by the sum of each pair.
        strSQL = strSQL & ",tb1.J2191 as tb1_J2191"
        strSQL = strSQL & ",tb1.J3191 as tb1_J3191"
        strSQL = strSQL & ",tb1.J5191 as tb1_J5191"
        strSQL = strSQL & ",tb1.J2491 as tb1_J2491"
        strSQL = strSQL & ",tb1.J3491 as tb1_J3491"
        strSQL = strSQL & ",tb1.J5491 as tb1_J5491"
        strSQL = strSQL & ",tb1.J2791 as tb1_J2791"
        strSQL = strSQL & ",tb1.J3791 as tb1_J3791"
        strSQL = strSQL & ",tb1.J5791 as tb1_J5791"

        strSQL = strSQL & " from JISY07012 as tb1"
        ' FiscalYear is wrapped in quotes as a string literal, while the TCD and HCD values below
        ' are inserted unquoted as numbers.
        strSQL = strSQL & "  where tb1.NENDO =  '" & FiscalYear & "' "
        strSQL = strSQL & " and  tb1.TCD =  " & PrefectureNumber.ToString & " "
        ' gikbn1 is written into the SQL as a literal, so the database evaluates the OR. For
        ' example, with gikbn1 = 0 and InsurerNumber = 301 the text becomes "(tb1.HCD = 301 and 0
        ' = 0) or (... and 0= 1)", which reduces to HCD = 301. With gikbn1 = 1 only the subquery
        ' branch can be true, and its result is compared as a single value.
        strSQL = strSQL & " and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0) or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1 " & " and   " & gikbn1.ToString & "= 1)) "
        ' BETWEEN includes both ends, so HCD 300 and 887 qualify. In mode 0, an InsurerNumber
        ' outside this range selects nothing.
        strSQL = strSQL & " and  tb1.HCD between 300 and 887 "
        ' DIV is compared to the unquoted literal 08, which matches the way the UPDATE writes DIV
        ' back without quotes.
        strSQL = strSQL & " and  tb1.DIV = 08 "

        Try

            '1.既存データ検索
            reader = _database.ExecuteSql2(strSQL)

            ' If there are no matching rows, the loop is skipped and the method still reaches
            ' KekkaBln = True.
            If reader.HasRows Then
                'データが存在すれば
                Dim strSQL3 As String

                Dim KEY_NENDO As Date

                ' Each row's UPDATE is issued inside this loop, before the next Read, while this
                ' reader is still open on the SELECT.
                While reader.Read()
                    '年度キー取得
                    KEY_NENDO = reader("tb1_NENDO")

                    '療養給付費等交付金Ｊ　集計処理

                    '短期
                    Dim J0011_J0075_7324 As Decimal
                    ' Refer2 receives the table, a column expression, a WHERE condition built from
                    ' the current row's NENDO, TCD and HCD with KBN '7324', and an empty fourth
                    ' argument. Its result is stored as a Decimal. The expression alternately
                    ' subtracts and adds: with J0011=100, J0015=20, J0071=50, J0075=10, J0171=0
                    ' and J0175=0 it gives 100-20+50-10+0-0 = 120.
                    J0011_J0075_7324 = Refer2("JISY08K7",
                                              "J0011-J0015+J0071-J0075+J0171-J0175",
                                              "NENDO = '" & reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader("tb1_TCD") & " And " & "HCD" & " = " & reader("tb1_HCD") & " And " & "KBN" & " = " & "'7324'",
                                              ""
                                          )
                    ' Same lookup, but over five pairs of columns. Each pair is added as the first
                    ' column minus the second, and the five results are summed.
                    Dim J0031_J0165_7324 As Decimal
                    J0031_J0165_7324 = Refer2("JISY08K7",
                                              "J0031-J0035+J0051-J0055+J0091-J0095+J0111-J0115+J0161-J0165",
                                              "NENDO = '" & reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader("tb1_TCD") & " And " & "HCD" & " = " & reader("tb1_HCD") & " And " & "KBN" & " = " & "'7324'",
                                              ""
                                          )

                    Dim J304101 As Decimal
                    Dim J304102 As Decimal
                    Dim J304103 As Decimal
                    Dim J304104 As Decimal
                    Dim J304105 As Decimal
                    Dim J304106 As Decimal
                    Dim J304107 As Decimal
                    ' Each value is converted to Decimal on assignment, so a NULL in any of these
                    ' columns raises a conversion error. That error is caught below and rethrown
                    ' with the method name.
                    J304101 = reader("tb1_J304101")
                    J304102 = reader("tb1_J304102")
                    J304103 = reader("tb1_J304103")
                    J304104 = reader("tb1_J304104")
                    J304105 = reader("tb1_J304105")
                    J304106 = reader("tb1_J304106")
                    J304107 = reader("tb1_J304107")

                    Dim J304501 As Decimal
                    Dim J304502 As Decimal
                    Dim J304503 As Decimal
                    Dim J304504 As Decimal
                    Dim J304505 As Decimal
                    Dim J304506 As Decimal
                    Dim J304507 As Decimal
                    J304501 = reader("tb1_J304501")
                    J304502 = reader("tb1_J304502")
                    J304503 = reader("tb1_J304503")
                    J304504 = reader("tb1_J304504")
                    J304505 = reader("tb1_J304505")
                    J304506 = reader("tb1_J304506")
                    J304507 = reader("tb1_J304507")


                    Dim W_J3201 As Decimal
                    ' Sums columns 01 to 07 of the J3041 group. For example, seven values of 100
                    ' give W_J3201 = 700.
                    W_J3201 = J304101 + J304102 + J304103 + J304104 + J304105 + J304106 + J304107


                    Dim W_J3205 As Decimal
                    ' Same seven-column sum, over the J3045 group.
                    W_J3205 = J304501 + J304502 + J304503 + J304504 + J304505 + J304506 + J304507


                    Dim W_J3211 As Decimal
                    ' W_J3211 and W_J3215 share the two JISY08K7 differences and differ only in
                    ' which seven-column sum is added. With 120 and 30 from the lookups and
                    ' W_J3201 = 700, W_J3211 = 850.
                    W_J3211 = J0011_J0075_7324 + J0031_J0165_7324 + W_J3201


                    Dim W_J3215 As Decimal
                    W_J3215 = J0011_J0075_7324 + J0031_J0165_7324 + W_J3205

                    Dim J2191 As Decimal
                    Dim J3191 As Decimal
                    ' These two are written back as they are, and their sum goes into J5191.
                    J2191 = reader("tb1_J2191")
                    J3191 = reader("tb1_J3191")

                    '老人
                    Dim J0011_J0075_7325 As Decimal
                    ' Repeats the same pair of lookups with KBN '7325'. The results feed J3321,
                    ' J3331 and the J35xx sums, in the same pattern as the 7324 block above.
                    J0011_J0075_7325 = Refer2("JISY08K7",
                                              "J0011-J0015+J0071-J0075+J0171-J0175",
                                              "NENDO = '" & reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader("tb1_TCD") & " And " & "HCD" & " = " & reader("tb1_HCD") & " And " & "KBN" & " = " & "'7325'",
                                              ""
                                          )
                    Dim J0031_J0165_7325 As Decimal
                    J0031_J0165_7325 = Refer2("JISY08K7",
                                              "J0031-J0035+J0051-J0055+J0091-J0095+J0111-J0115+J0161-J0165",
                                              "NENDO = '" & reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader("tb1_TCD") & " And " & "HCD" & " = " & reader("tb1_HCD") & " And " & "KBN" & " = " & "'7325'",
                                              ""
                                          )

                    Dim J334101 As Decimal
                    Dim J334102 As Decimal
                    Dim J334103 As Decimal
                    Dim J334104 As Decimal
                    Dim J334105 As Decimal
                    Dim J334106 As Decimal
                    Dim J334107 As Decimal
                    J334101 = reader("tb1_J334101")
                    J334102 = reader("tb1_J334102")
                    J334103 = reader("tb1_J334103")
                    J334104 = reader("tb1_J334104")
                    J334105 = reader("tb1_J334105")
                    J334106 = reader("tb1_J334106")
                    J334107 = reader("tb1_J334107")

                    Dim J334501 As Decimal
                    Dim J334502 As Decimal
                    Dim J334503 As Decimal
                    Dim J334504 As Decimal
                    Dim J334505 As Decimal
                    Dim J334506 As Decimal
                    Dim J334507 As Decimal
                    J334501 = reader("tb1_J334501")
                    J334502 = reader("tb1_J334502")
                    J334503 = reader("tb1_J334503")
                    J334504 = reader("tb1_J334504")
                    J334505 = reader("tb1_J334505")
                    J334506 = reader("tb1_J334506")
                    J334507 = reader("tb1_J334507")


                    Dim W_J3501 As Decimal
                    ' Seven-column sum of the J3341 group, which becomes J3501.
                    W_J3501 = J334101 + J334102 + J334103 + J334104 + J334105 + J334106 + J334107


                    Dim W_J3505 As Decimal
                    ' Seven-column sum of the J3345 group, which becomes J3505.
                    W_J3505 = J334501 + J334502 + J334503 + J334504 + J334505 + J334506 + J334507


                    Dim W_J3511 As Decimal
                    ' Each total combines both 7325 differences with one group sum, so J3511 and
                    ' J3515 differ only by W_J3501 versus W_J3505.
                    W_J3511 = J0011_J0075_7325 + J0031_J0165_7325 + W_J3501


                    Dim W_J3515 As Decimal
                    W_J3515 = J0011_J0075_7325 + J0031_J0165_7325 + W_J3505

                    Dim J2491 As Decimal
                    Dim J3491 As Decimal
                    J2491 = reader("tb1_J2491")
                    J3491 = reader("tb1_J3491")

                    '後期
                    Dim J0011_J0075_7326 As Decimal
                    ' The third repeat, with KBN '7326'. It feeds J3621, J3631 and the J38xx sums.
                    J0011_J0075_7326 = Refer2("JISY08K7",
                                              "J0011-J0015+J0071-J0075+J0171-J0175",
                                              "NENDO = '" & reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader("tb1_TCD") & " And " & "HCD" & " = " & reader("tb1_HCD") & " And " & "KBN" & " = " & "'7326'",
                                              ""
                                          )
                    Dim J0031_J0165_7326 As Decimal
                    J0031_J0165_7326 = Refer2("JISY08K7",
                                              "J0031-J0035+J0051-J0055+J0091-J0095+J0111-J0115+J0161-J0165",
                                              "NENDO = '" & reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader("tb1_TCD") & " And " & "HCD" & " = " & reader("tb1_HCD") & " And " & "KBN" & " = " & "'7326'",
                                              ""
                                          )

                    Dim J364101 As Decimal
                    Dim J364102 As Decimal
                    Dim J364103 As Decimal
                    Dim J364104 As Decimal
                    Dim J364105 As Decimal
                    Dim J364106 As Decimal
                    Dim J364107 As Decimal
                    J364101 = reader("tb1_J364101")
                    J364102 = reader("tb1_J364102")
                    J364103 = reader("tb1_J364103")
                    J364104 = reader("tb1_J364104")
                    J364105 = reader("tb1_J364105")
                    J364106 = reader("tb1_J364106")
                    J364107 = reader("tb1_J364107")

                    Dim J364501 As Decimal
                    Dim J364502 As Decimal
                    Dim J364503 As Decimal
                    Dim J364504 As Decimal
                    Dim J364505 As Decimal
                    Dim J364506 As Decimal
                    Dim J364507 As Decimal
                    J364501 = reader("tb1_J364501")
                    J364502 = reader("tb1_J364502")
                    J364503 = reader("tb1_J364503")
                    J364504 = reader("tb1_J364504")
                    J364505 = reader("tb1_J364505")
                    J364506 = reader("tb1_J364506")
                    J364507 = reader("tb1_J364507")


                    Dim W_J3801 As Decimal
                    ' Seven-column sum of the J3641 group, which becomes J3801.
                    W_J3801 = J364101 + J364102 + J364103 + J364104 + J364105 + J364106 + J364107


                    Dim W_J3805 As Decimal
                    ' Seven-column sum of the J3645 group, which becomes J3805.
                    W_J3805 = J364501 + J364502 + J364503 + J364504 + J364505 + J364506 + J364507


                    Dim W_J3811 As Decimal
                    ' Both 7326 differences plus one group sum, following the same pairing as the
                    ' two blocks above.
                    W_J3811 = J0011_J0075_7326 + J0031_J0165_7326 + W_J3801


                    Dim W_J3815 As Decimal
                    W_J3815 = J0011_J0075_7326 + J0031_J0165_7326 + W_J3805

                    Dim J2791 As Decimal
                    Dim J3791 As Decimal
                    J2791 = reader("tb1_J2791")
                    J3791 = reader("tb1_J3791")

                    ' The key columns are set to the values just read from the same row, so they
                    ' keep their current values. Only the computed columns actually change.
                    strSQL3 = "UPDATE JISY07012 SET "

                    strSQL3 = strSQL3 & " NENDO =  '" & reader("tb1_NENDO") & "'"
                    strSQL3 = strSQL3 & ",TCD =  " & reader("tb1_TCD")
                    strSQL3 = strSQL3 & ",HCD =  " & reader("tb1_HCD")
                    strSQL3 = strSQL3 & ",DIV =  " & reader("tb1_DIV")
                    ' Doubling each single quote keeps a CHKKEY that contains an apostrophe inside
                    ' one SQL string literal.
                    strSQL3 = strSQL3 & ",CHKKEY =  '" & reader("tb1_CHKKEY").ToString.Replace("'", "''") & "'"

                    ' The two 7324 differences are stored in their own columns, alongside the
                    ' totals built from them.
                    strSQL3 = strSQL3 & ",J3021" & " =  " & J0011_J0075_7324
                    strSQL3 = strSQL3 & ",J3031" & " =  " & J0031_J0165_7324

                    ' The four 7324-based working sums are written as unquoted numeric literals.
                    strSQL3 = strSQL3 & ",J3201" & " =  " & W_J3201
                    strSQL3 = strSQL3 & ",J3205" & " =  " & W_J3205
                    strSQL3 = strSQL3 & ",J3211" & " =  " & W_J3211
                    strSQL3 = strSQL3 & ",J3215" & " =  " & W_J3215

                    ' The 7325 differences, in the same layout as the 7324 pair above.
                    strSQL3 = strSQL3 & ",J3321" & " =  " & J0011_J0075_7325
                    strSQL3 = strSQL3 & ",J3331" & " =  " & J0031_J0165_7325

                    strSQL3 = strSQL3 & ",J3501" & " =  " & W_J3501
                    strSQL3 = strSQL3 & ",J3505" & " =  " & W_J3505
                    strSQL3 = strSQL3 & ",J3511" & " =  " & W_J3511
                    strSQL3 = strSQL3 & ",J3515" & " =  " & W_J3515

                    ' The 7326 differences, in the same layout again.
                    strSQL3 = strSQL3 & ",J3621" & " =  " & J0011_J0075_7326
                    strSQL3 = strSQL3 & ",J3631" & " =  " & J0031_J0165_7326

                    strSQL3 = strSQL3 & ",J3801" & " =  " & W_J3801
                    strSQL3 = strSQL3 & ",J3805" & " =  " & W_J3805
                    strSQL3 = strSQL3 & ",J3811" & " =  " & W_J3811
                    strSQL3 = strSQL3 & ",J3815" & " =  " & W_J3815

                    '療養の給付等　月報計
                    strSQL3 = strSQL3 & ",J5211" & " =  " & Refer2("JISY07011",
                                                                           "J2211",
                                                                           "NENDO = '" & reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader("tb1_TCD") & " And " & "HCD" & " = " & reader("tb1_HCD") & " And " & "DIV" & " = " & "08",
                                                                           "") + W_J3211
                    ' Because + binds tighter than & in Visual Basic, the JISY07011 value and the
                    ' working sum are added as numbers before the text is appended. For example,
                    ' J2215 = 5000 and W_J3215 = 850 write J5215 = 5850. The lookup uses the same
                    ' NENDO, TCD and HCD as the current row, with DIV 08.
                    strSQL3 = strSQL3 & ",J5215" & " =  " & Refer2("JISY07011",
                                                                           "J2215",
                                                                           "NENDO = '" & reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader("tb1_TCD") & " And " & "HCD" & " = " & reader("tb1_HCD") & " And " & "DIV" & " = " & "08",
                                                                           "") + W_J3215
                    ' Same pattern for the 7325 totals: J2511 plus W_J3511 goes into J5511, and
                    ' J2515 plus W_J3515 goes into J5515.
                    strSQL3 = strSQL3 & ",J5511" & " =  " & Refer2("JISY07011",
                                                                           "J2511",
                                                                           "NENDO = '" & reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader("tb1_TCD") & " And " & "HCD" & " = " & reader("tb1_HCD") & " And " & "DIV" & " = " & "08",
                                                                           "") + W_J3511
                    strSQL3 = strSQL3 & ",J5515" & " =  " & Refer2("JISY07011",
                                                                           "J2515",
                                                                           "NENDO = '" & reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader("tb1_TCD") & " And " & "HCD" & " = " & reader("tb1_HCD") & " And " & "DIV" & " = " & "08",
                                                                           "") + W_J3515
                    ' Same pattern for the 7326 totals: J2811 plus W_J3811 goes into J5811, and
                    ' J2815 plus W_J3815 goes into J5815.
                    strSQL3 = strSQL3 & ",J5811" & " =  " & Refer2("JISY07011",
                                                                           "J2811",
                                                                           "NENDO = '" & reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader("tb1_TCD") & " And " & "HCD" & " = " & reader("tb1_HCD") & " And " & "DIV" & " = " & "08",
                                                                           "") + W_J3811
                    strSQL3 = strSQL3 & ",J5815" & " =  " & Refer2("JISY07011",
                                                                           "J2815",
                                                                           "NENDO = '" & reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader("tb1_TCD") & " And " & "HCD" & " = " & reader("tb1_HCD") & " And " & "DIV" & " = " & "08",
                                                                           "") + W_J3815

                    '被保険者等数　月報計
                    strSQL3 = strSQL3 & ",J2191" & " =  " & J2191
                    strSQL3 = strSQL3 & ",J3191" & " =  " & J3191
                    ' The sum is computed before concatenation. For example, J2191 = 40 and J3191
                    ' = 60 write 100, not "4060".
                    strSQL3 = strSQL3 & ",J5191" & " =  " & J2191 + J3191


                    '受診延日数　月報計
                    strSQL3 = strSQL3 & ",J2491" & " =  " & J2491
                    strSQL3 = strSQL3 & ",J3491" & " =  " & J3491
                    ' J5491 is the numeric sum of the two values written just above, by the same
                    ' precedence rule.
                    strSQL3 = strSQL3 & ",J5491" & " =  " & J2491 + J3491

                    '決定点数　月報計
                    strSQL3 = strSQL3 & ",J2791" & " =  " & J2791
                    strSQL3 = strSQL3 & ",J3791" & " =  " & J3791
                    ' J5791 is the numeric sum of J2791 and J3791, computed before it is appended.
                    strSQL3 = strSQL3 & ",J5791" & " =  " & J2791 + J3791


                    ' The UPDATE is limited to the row that was read, matched by its PKSEQ value.
                    strSQL3 = strSQL3 & " where PKSEQ = " & reader("tb1_PKSEQ") & ";"

                    ' One UPDATE statement is run for each row returned by the SELECT.
                    _database.ExecuteSql(strSQL3)


                End While

            End If

            ' This line is reached only when every row has been processed, or when no row matched.
            KekkaBln = True

        Catch ex As Exception
            ' The method name is put in front of the message, and the original exception is kept
            ' as the inner exception.
            Throw New Exception("J060122更52 " & ex.Message, ex)
        Finally
            ' The Nothing check is needed because reader is never assigned when ExecuteSql2
            ' throws, and Dispose runs on both the success and failure paths.
            If reader IsNot Nothing Then
                reader.Dispose()
            End If
        End Try

        ' This always returns True, because every failure leaves the method through the rethrow
        ' above.
        Return KekkaBln
    End Function

End Class
