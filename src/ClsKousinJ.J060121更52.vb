' Recomputes derived totals for every JISY07012 row of the class's fiscal year and prefecture that
' has DIV 05 and an HCD from 300 to 887, and writes them back to that same row. For each selected
' row, J060121更52 gets six sums from JISY08K7 through Refer2, two for each of the KBN values 7321,
' 7322 and 7323. It adds seven-column groups already held in the row and forms grand totals. It
' then adds those totals to matching JISY07011 columns for the same keys and issues one UPDATE
' keyed on PKSEQ. The reader stays open while the updates run, and it is disposed on every exit
' path.
Option Explicit On

Imports System.Data.OleDb
Imports System.Data.Odbc
Partial Public Class ClsKousinJ

#Region "J0601 異動処理"
        ''' <summary>
        ''' gikbn1 chooses the rows. With 0, only the class's InsurerNumber is processed. With 1,
        ''' every HCD whose 保険者マスタ row has SEL = 1 is processed. Any other value matches nothing, so
        ''' the loop is skipped and True is still returned. Whenever the method returns normally the
        ''' result is True; failures surface as exceptions instead.
        ''' </summary>
        Public Function J060121更52(ByVal gikbn1 As Integer) As Boolean
        ' Starts as Nothing so the Finally block can tell whether ExecuteSql2 ever returned a
        ' reader before disposing it.
        Dim rs30 As OdbcDataReader = Nothing
        Dim UpdateSQL As String
        ' Set to True only after the whole loop completes; an exception skips that assignment and
        ' is rethrown.
        Dim flag As Boolean = False
        Dim SQL As String

        SQL = "select "

        ' Every column is aliased with a tb1_ prefix, and the loop reads fields by these aliases,
        ' so renaming an alias means changing the matching rs30(...) lookup too.
        SQL += " tb1.PKSEQ as tb1_PKSEQ"
        SQL += ",tb1.NENDO as tb1_NENDO"
        SQL += ",tb1.TUKI as tb1_TUKI"
        SQL += ",tb1.TCD as tb1_TCD"
        SQL += ",tb1.HCD as tb1_HCD"
        SQL += ",tb1.DIV as tb1_DIV"
        SQL += ",tb1.CHKKEY as tb1_CHKKEY"

        SQL += ",tb1.J3021 as tb1_J3021"
        SQL += ",tb1.J3031 as tb1_J3031"
        SQL += ",tb1.J300101 as tb1_J300101"
        SQL += ",tb1.J300102 as tb1_J300102"
        SQL += ",tb1.J300103 as tb1_J300103"
        SQL += ",tb1.J300104 as tb1_J300104"
        SQL += ",tb1.J300105 as tb1_J300105"
        SQL += ",tb1.J300106 as tb1_J300106"
        SQL += ",tb1.J300107 as tb1_J300107"
        SQL += ",tb1.J300201 as tb1_J300201"
        SQL += ",tb1.J300202 as tb1_J300202"
        SQL += ",tb1.J300203 as tb1_J300203"
        SQL += ",tb1.J300204 as tb1_J300204"
        SQL += ",tb1.J300205 as tb1_J300205"
        SQL += ",tb1.J300206 as tb1_J300206"
        SQL += ",tb1.J300207 as tb1_J300207"
        SQL += ",tb1.J300301 as tb1_J300301"
        SQL += ",tb1.J300302 as tb1_J300302"
        SQL += ",tb1.J300303 as tb1_J300303"
        SQL += ",tb1.J300304 as tb1_J300304"
        SQL += ",tb1.J300305 as tb1_J300305"
        SQL += ",tb1.J300306 as tb1_J300306"
        SQL += ",tb1.J300307 as tb1_J300307"
        SQL += ",tb1.J300401 as tb1_J300401"
        SQL += ",tb1.J300402 as tb1_J300402"
        SQL += ",tb1.J300403 as tb1_J300403"
        SQL += ",tb1.J300404 as tb1_J300404"
        SQL += ",tb1.J300405 as tb1_J300405"
        SQL += ",tb1.J300406 as tb1_J300406"
        SQL += ",tb1.J300407 as tb1_J300407"
        SQL += ",tb1.J304001 as tb1_J304001"
        SQL += ",tb1.J304002 as tb1_J304002"
        SQL += ",tb1.J304003 as tb1_J304003"
        SQL += ",tb1.J304004 as tb1_J304004"
        SQL += ",tb1.J304005 as tb1_J304005"
        SQL += ",tb1.J304006 as tb1_J304006"
        SQL += ",tb1.J304007 as tb1_J304007"
        SQL += ",tb1.J304101 as tb1_J304101"
        SQL += ",tb1.J304102 as tb1_J304102"
        SQL += ",tb1.J304103 as tb1_J304103"
        SQL += ",tb1.J304104 as tb1_J304104"
        SQL += ",tb1.J304105 as tb1_J304105"
        SQL += ",tb1.J304106 as tb1_J304106"
        SQL += ",tb1.J304107 as tb1_J304107"
        SQL += ",tb1.J304401 as tb1_J304401"
        SQL += ",tb1.J304402 as tb1_J304402"
        SQL += ",tb1.J304403 as tb1_J304403"
        SQL += ",tb1.J304404 as tb1_J304404"
        SQL += ",tb1.J304405 as tb1_J304405"
        SQL += ",tb1.J304406 as tb1_J304406"
        SQL += ",tb1.J304407 as tb1_J304407"
        SQL += ",tb1.J304501 as tb1_J304501"
        SQL += ",tb1.J304502 as tb1_J304502"
        SQL += ",tb1.J304503 as tb1_J304503"
        SQL += ",tb1.J304504 as tb1_J304504"
        SQL += ",tb1.J304505 as tb1_J304505"
        SQL += ",tb1.J304506 as tb1_J304506"
        SQL += ",tb1.J304507 as tb1_J304507"

        SQL += ",tb1.J3201 as tb1_J3201"
        SQL += ",tb1.J3205 as tb1_J3205"
        SQL += ",tb1.J3211 as tb1_J3211"
        SQL += ",tb1.J3215 as tb1_J3215"

        SQL += ",tb1.J3321 as tb1_J3321"
        SQL += ",tb1.J3331 as tb1_J3331"
        SQL += ",tb1.J334101 as tb1_J334101"
        SQL += ",tb1.J334102 as tb1_J334102"
        SQL += ",tb1.J334103 as tb1_J334103"
        SQL += ",tb1.J334104 as tb1_J334104"
        SQL += ",tb1.J334105 as tb1_J334105"
        SQL += ",tb1.J334106 as tb1_J334106"
        SQL += ",tb1.J334107 as tb1_J334107"
        SQL += ",tb1.J334501 as tb1_J334501"
        SQL += ",tb1.J334502 as tb1_J334502"
        SQL += ",tb1.J334503 as tb1_J334503"
        SQL += ",tb1.J334504 as tb1_J334504"
        SQL += ",tb1.J334505 as tb1_J334505"
        SQL += ",tb1.J334506 as tb1_J334506"
        SQL += ",tb1.J334507 as tb1_J334507"

        SQL += ",tb1.J3501 as tb1_J3501"
        SQL += ",tb1.J3505 as tb1_J3505"
        SQL += ",tb1.J3511 as tb1_J3511"
        SQL += ",tb1.J3515 as tb1_J3515"

        SQL += ",tb1.J3621 as tb1_J3621"
        SQL += ",tb1.J3631 as tb1_J3631"
        SQL += ",tb1.J364101 as tb1_J364101"
        SQL += ",tb1.J364102 as tb1_J364102"
        SQL += ",tb1.J364103 as tb1_J364103"
        SQL += ",tb1.J364104 as tb1_J364104"
        SQL += ",tb1.J364105 as tb1_J364105"
        SQL += ",tb1.J364106 as tb1_J364106"
        SQL += ",tb1.J364107 as tb1_J364107"
        SQL += ",tb1.J364501 as tb1_J364501"
        SQL += ",tb1.J364502 as tb1_J364502"
        SQL += ",tb1.J364503 as tb1_J364503"
        SQL += ",tb1.J364504 as tb1_J364504"
        SQL += ",tb1.J364505 as tb1_J364505"
        SQL += ",tb1.J364506 as tb1_J364506"
        SQL += ",tb1.J364507 as tb1_J364507"

        SQL += ",tb1.J3801 as tb1_J3801"
        SQL += ",tb1.J3805 as tb1_J3805"
        SQL += ",tb1.J3811 as tb1_J3811"
        SQL += ",tb1.J3815 as tb1_J3815"

        SQL += ",tb1.J5211 as tb1_J5211"
        SQL += ",tb1.J5215 as tb1_J5215"
        SQL += ",tb1.J5511 as tb1_J5511"
        SQL += ",tb1.J5515 as tb1_J5515"
        SQL += ",tb1.J5811 as tb1_J5811"
        SQL += ",tb1.J5815 as tb1_J5815"

        SQL += ",tb1.J2191 as tb1_J2191"
        SQL += ",tb1.J3191 as tb1_J3191"
        SQL += ",tb1.J5191 as tb1_J5191"

        SQL += ",tb1.J2491 as tb1_J2491"
        SQL += ",tb1.J3491 as tb1_J3491"
        SQL += ",tb1.J5491 as tb1_J5491"

        SQL += ",tb1.J2791 as tb1_J2791"
        SQL += ",tb1.J3791 as tb1_J3791"
        SQL += ",tb1.J5791 as tb1_J5791"

        ' The rows are read from the same table the UPDATE below writes to.
        SQL = SQL & " from JISY07012 as tb1"

        ' The gikbn1 tests are literal-against-literal comparisons inside the SQL. For example,
        ' gikbn1 = 1 yields "1 = 0" in the first branch and "1= 1" in the second, so only the
        ' 保険者マスタ branch can hold. A missing master row makes the subquery NULL, so that row is not
        ' selected. BETWEEN includes both 300 and 887, and DIV is compared as an unquoted 05.
        SQL += "  where tb1.NENDO =  '" & FiscalYear & "'" _
            & "  and  tb1.TCD =  " & PrefectureNumber.ToString _
            & "  and  ((tb1.HCD =  " & InsurerNumber.ToString _
            & "  and   " & gikbn1.ToString & " = " & 0 & ") " _
            + "or ( (select SEL from 保険者マスタ where " _
            & " TCD = tb1.TCD " _
            & " and  HCD = tb1.HCD" _
            & ")" _
            & "  = " & 1 _
            & "  and   " & gikbn1.ToString & "= " & 1 & "))" _
            & "  and  tb1.HCD between 300 and 887 " _
            & " and  tb1.DIV = " & "05" & " "

        Try
            rs30 = _database.ExecuteSql2(SQL)

            ' With no matching rows the loop is skipped entirely, and the method still reaches
            ' flag = True.
            If rs30.HasRows = True Then
                'ACCESS読込
                While rs30.Read

                Dim gnendo As Date = rs30("tb1_NENDO")
                '社保
                Dim d0021S1 As Decimal
                Dim d0021S2 As Decimal
                Dim d0021SG As Decimal
                Dim d0031S1 As Decimal
                Dim d0031S2 As Decimal
                Dim d0031SG As Decimal
                '国保
                Dim d0021K1 As Decimal
                Dim d0021K2 As Decimal
                Dim d0021KG As Decimal
                Dim d0031K1 As Decimal
                Dim d0031K2 As Decimal
                Dim d0031KG As Decimal
                '被扶養
                Dim d0022F As Decimal
                Dim d0411G As Decimal
                Dim d0041F As Decimal
                Dim d0041G As Decimal
                Dim d0041FT As Decimal
                Dim d0041GT As Decimal

                ' Refer2 gets a table, an expression over its columns and a filter built from this
                ' row's NENDO (quoted) and TCD and HCD (unquoted), with KBN '7321'. Its result is
                ' held as a Decimal. The six JISY08K7 calls differ only in the KBN value and in
                ' which of the two expressions they use.
                d0021S1 = Refer2("JISY08K7", "J0011-J0015+J0071-J0075+J0171-J0175", _
                         "NENDO = '" & rs30("tb1_NENDO") & "'" _
                   & " And " & "TCD" & " = " & rs30("tb1_TCD") _
                   & " And " & "HCD" & " = " & rs30("tb1_HCD") _
                   & " And " & "KBN" & " = " & "'" & "7321" & "'" _
                   , "")
                ' The second expression is the companion of the first for the same KBN: five
                ' column differences summed, feeding J3031 instead of J3021.
                d0031S1 = Refer2("JISY08K7", "J0031-J0035+J0051-J0055+J0091-J0095+J0111-J0115+J0161-J0165", _
                         "NENDO = '" & rs30("tb1_NENDO") & "'" _
                    & " And " & "TCD" & " = " & rs30("tb1_TCD") _
                    & " And " & "HCD" & " = " & rs30("tb1_HCD") _
                    & " And " & "KBN" & " = " & "'" & "7321" & "'" _
                    , "")
                '退職１
                Dim J3241 As Decimal = rs30("tb1_J304101")
                Dim J3243 As Decimal = rs30("tb1_J304102")
                Dim J3245 As Decimal = rs30("tb1_J304103")
                Dim J3251 As Decimal = rs30("tb1_J304104")
                Dim J3263 As Decimal = rs30("tb1_J304105")
                Dim J3253 As Decimal = rs30("tb1_J304106")
                Dim J3261 As Decimal = rs30("tb1_J304107")
                '退職２
                Dim J3441 As Decimal = rs30("tb1_J304501")
                Dim J3443 As Decimal = rs30("tb1_J304502")
                Dim J3445 As Decimal = rs30("tb1_J304503")
                Dim J3451 As Decimal = rs30("tb1_J304504")
                Dim J3463 As Decimal = rs30("tb1_J304505")
                Dim J3453 As Decimal = rs30("tb1_J304506")
                Dim J3461 As Decimal = rs30("tb1_J304507")

                ' Each group total is the plain sum of its seven columns. For example, values 1,
                ' 2, 0, 0, 0, 0, 0 in J304101–J304107 give d0021S2 = 3.
                d0021S2 = J3241 + J3243 + J3245 + J3251 + J3263 + J3253 + J3261
                d0031S2 = J3441 + J3443 + J3445 + J3451 + J3463 + J3453 + J3461
                ' Both grand totals share the same KBN 7321 base and differ only in which group
                ' sum is added. For example, d0021S1 = 10, d0031S1 = 5, d0021S2 = 3 and d0031S2 =
                ' 4 give d0021SG = 18 and d0031SG = 19.
                d0021SG = d0021S1 + d0031S1 + d0021S2
                d0031SG = d0021S1 + d0031S1 + d0031S2

                ' This repeats the JISY08K7 lookup with KBN '7322'; the result feeds J3321, and
                ' the next call feeds J3331.
                d0021K1 = Refer2("JISY08K7", "J0011-J0015+J0071-J0075+J0171-J0175", _
                            "NENDO = '" & rs30("tb1_NENDO") & "'" _
                        & " And " & "TCD" & " = " & rs30("tb1_TCD") _
                        & " And " & "HCD" & " = " & rs30("tb1_HCD") _
                        & " And " & "KBN" & " = " & "'" & "7322" & "'" _
                        , "")
                d0031K1 = Refer2("JISY08K7", "J0031-J0035+J0051-J0055+J0091-J0095+J0111-J0115+J0161-J0165", _
                            "NENDO = '" & rs30("tb1_NENDO") & "'" _
                        & " And " & "TCD" & " = " & rs30("tb1_TCD") _
                        & " And " & "HCD" & " = " & rs30("tb1_HCD") _
                        & " And " & "KBN" & " = " & "'" & "7322" & "'" _
                          , "")
                '退職１
                Dim J3441K1 As Decimal = rs30("tb1_J334101")
                Dim J3443K1 As Decimal = rs30("tb1_J334102")
                Dim J3445K1 As Decimal = rs30("tb1_J334103")
                Dim J3451K1 As Decimal = rs30("tb1_J334104")
                Dim J3463K1 As Decimal = rs30("tb1_J334105")
                Dim J3453K1 As Decimal = rs30("tb1_J334106")
                Dim J3461K1 As Decimal = rs30("tb1_J334107")
                '退職2
                Dim J3441K2 As Decimal = rs30("tb1_J334501")
                Dim J3443K2 As Decimal = rs30("tb1_J334502")
                Dim J3445K2 As Decimal = rs30("tb1_J334503")
                Dim J3451K2 As Decimal = rs30("tb1_J334504")
                Dim J3463K2 As Decimal = rs30("tb1_J334505")
                Dim J3453K2 As Decimal = rs30("tb1_J334506")
                Dim J3461K2 As Decimal = rs30("tb1_J334507")

                ' This follows the same pattern as the 7321 totals, giving the values written to
                ' J3501, J3505, J3511 and J3515.
                d0021K2 = J3441K1 + J3443K1 + J3445K1 + J3451K1 + J3463K1 + J3453K1 + J3461K1
                d0031K2 = J3441K2 + J3443K2 + J3445K2 + J3451K2 + J3463K2 + J3453K2 + J3461K2
                d0021KG = d0021K1 + d0031K1 + d0021K2
                d0031KG = d0021K1 + d0031K1 + d0031K2

                ' The third pair of lookups uses KBN '7323'. d0022F goes to J3621, and d0411G goes
                ' to J3631 and into both FT and GT totals.
                d0022F = Refer2("JISY08K7", "J0011-J0015+J0071-J0075+J0171-J0175", _
                          "NENDO = '" & rs30("tb1_NENDO") & "'" _
                    & " And " & "TCD" & " = " & rs30("tb1_TCD") _
                    & " And " & "HCD" & " = " & rs30("tb1_HCD") _
                    & " And " & "KBN" & " = " & "'" & "7323" & "'" _
                    , "")
                d0411G = Refer2("JISY08K7", "J0031-J0035+J0051-J0055+J0091-J0095+J0111-J0115+J0161-J0165", _
                        "NENDO = '" & rs30("tb1_NENDO") & "'" _
                    & " And " & "TCD" & " = " & rs30("tb1_TCD") _
                    & " And " & "HCD" & " = " & rs30("tb1_HCD") _
                    & " And " & "KBN" & " = " & "'" & "7323" & "'" _
                    , "")

                '退職１
                Dim J3641F As Decimal = rs30("tb1_J364101")
                Dim J3643F As Decimal = rs30("tb1_J364102")
                Dim J3645F As Decimal = rs30("tb1_J364103")
                Dim J3651F As Decimal = rs30("tb1_J364104")
                Dim J3663F As Decimal = rs30("tb1_J364105")
                Dim J3653F As Decimal = rs30("tb1_J364106")
                Dim J3661F As Decimal = rs30("tb1_J364107")
                '退職２
                Dim J3641G As Decimal = rs30("tb1_J364501")
                Dim J3643G As Decimal = rs30("tb1_J364502")
                Dim J3645G As Decimal = rs30("tb1_J364503")
                Dim J3651G As Decimal = rs30("tb1_J364504")
                Dim J3663G As Decimal = rs30("tb1_J364505")
                Dim J3653G As Decimal = rs30("tb1_J364506")
                Dim J3661G As Decimal = rs30("tb1_J364507")

                d0041F = J3641F + J3643F + J3645F + J3651F + J3663F + J3653F + J3661F
                d0041G = J3641G + J3643G + J3645G + J3651G + J3663G + J3653G + J3661G
                ' For example, d0022F = 7, d0411G = 2 and d0041F = 1 give d0041FT = 10; d0041GT
                ' swaps in d0041G.
                d0041FT = d0022F + d0411G + d0041F
                d0041GT = d0022F + d0411G + d0041G

                '2018/08/01 追加↓
                '公費の数字もJISY07012に保持する必要があります。
                Dim J2191 As Decimal = rs30("tb1_J2191")
                Dim J3191 As Decimal = rs30("tb1_J3191")
                Dim J2491 As Decimal = rs30("tb1_J2491")
                Dim J3491 As Decimal = rs30("tb1_J3491")
                Dim J2791 As Decimal = rs30("tb1_J2791")
                Dim J3791 As Decimal = rs30("tb1_J3791")
                UpdateSQL = "UPDATE JISY07012 SET "
                ' The key columns are reassigned the values just read, so they keep their
                ' contents; the row is located by PKSEQ alone.
                UpdateSQL += " NENDO =  '" & rs30("tb1_NENDO") & "'"
                UpdateSQL += ",TCD =  " & rs30("tb1_TCD")
                UpdateSQL += ",HCD =  " & rs30("tb1_HCD")
                UpdateSQL += ",DIV =  " & rs30("tb1_DIV")
                ' CHKKEY is the only value re-quoted with embedded quotes doubled. For example,
                ' ab'c becomes 'ab''c', so the text stays one SQL literal.
                UpdateSQL += ",CHKKEY =  " & "'" & rs30("tb1_CHKKEY").ToString.Replace("'", "''") & "'"

                ' These are the KBN 7321 lookup results; the blocks below write the group sums and
                ' grand totals for each KBN in turn.
                UpdateSQL += ",J3021 =  " & d0021S1
                UpdateSQL += ",J3031 =  " & d0031S1

                UpdateSQL += ",J3201 =  " & d0021S2
                UpdateSQL += ",J3205 =  " & d0031S2
                UpdateSQL += ",J3211 =  " & d0021SG
                UpdateSQL += ",J3215 =  " & d0031SG
                UpdateSQL += ",J3321 =  " & d0021K1
                UpdateSQL += ",J3331 =  " & d0031K1
                UpdateSQL += ",J3501 =  " & d0021K2
                UpdateSQL += ",J3505 =  " & d0031K2
                UpdateSQL += ",J3511 =  " & d0021KG
                UpdateSQL += ",J3515 =  " & d0031KG
                UpdateSQL += ",J3621 =  " & d0022F
                UpdateSQL += ",J3631 =  " & d0411G
                UpdateSQL += ",J3801 =  " & d0041F
                UpdateSQL += ",J3805 =  " & d0041G
                UpdateSQL += ",J3811 =  " & d0041FT
                UpdateSQL += ",J3815 =  " & d0041GT

                ' Because + binds tighter than &, the JISY07011 value and d0021SG are added as
                ' numbers before being joined to the text. For example, J2211 = 100 and d0021SG =
                ' 18 append ",J5211 =  118".
                UpdateSQL += ",J5211 =  " & Refer2("JISY07011", "J2211", _
                          "NENDO = '" & rs30("tb1_NENDO") & "'" _
                    & " And " & "TCD" & " = " & rs30("tb1_TCD") _
                    & " And " & "HCD" & " = " & rs30("tb1_HCD") _
                    & " And " & "DIV" & " = " & "05" _
                    , "") + d0021SG
                UpdateSQL += ",J5215 =  " & Refer2("JISY07011", "J2215", _
                          "NENDO = '" & rs30("tb1_NENDO") & "'" _
                    & " And " & "TCD" & " = " & rs30("tb1_TCD") _
                    & " And " & "HCD" & " = " & rs30("tb1_HCD") _
                    & " And " & "DIV" & " = " & "05" _
                    , "") + d0031SG
                ' This uses the same JISY07011 keys and DIV filter, pairing J2511 with the KBN
                ' 7322 total d0021KG.
                UpdateSQL += ",J5511 =  " & Refer2("JISY07011", "J2511", _
                          "NENDO = '" & rs30("tb1_NENDO") & "'" _
                    & " And " & "TCD" & " = " & rs30("tb1_TCD") _
                    & " And " & "HCD" & " = " & rs30("tb1_HCD") _
                    & " And " & "DIV" & " = " & "05" _
                    , "") + d0021KG
                UpdateSQL += ",J5515 =  " & Refer2("JISY07011", "J2515", _
                          "NENDO = '" & rs30("tb1_NENDO") & "'" _
                    & " And " & "TCD" & " = " & rs30("tb1_TCD") _
                    & " And " & "HCD" & " = " & rs30("tb1_HCD") _
                    & " And " & "DIV" & " = " & "05" _
                    , "") + d0031KG
                ' J2811 and J2815 are paired with the KBN 7323 totals d0041FT and d0041GT.
                UpdateSQL += ",J5811 =  " & Refer2("JISY07011", "J2811", _
                          "NENDO = '" & rs30("tb1_NENDO") & "'" _
                    & " And " & "TCD" & " = " & rs30("tb1_TCD") _
                    & " And " & "HCD" & " = " & rs30("tb1_HCD") _
                    & " And " & "DIV" & " = " & "05" _
                    , "") + d0041FT
                UpdateSQL += ",J5815 =  " & Refer2("JISY07011", "J2815", _
                          "NENDO = '" & rs30("tb1_NENDO") & "'" _
                    & " And " & "TCD" & " = " & rs30("tb1_TCD") _
                    & " And " & "HCD" & " = " & rs30("tb1_HCD") _
                    & " And " & "DIV" & " = " & "05" _
                    , "") + d0041GT
                UpdateSQL += ",J2191 =  " & J2191
                UpdateSQL += ",J3191 =  " & J3191
                ' The sum is computed before concatenation. For example, J2191 = 100 and J3191 =
                ' 25 write 125, not 10025.
                UpdateSQL += ",J5191 =  " & J2191 + J3191
                UpdateSQL += ",J2491 =  " & J2491
                UpdateSQL += ",J3491 =  " & J3491
                UpdateSQL += ",J5491 =  " & J2491 + J3491
                UpdateSQL += ",J2791 =  " & J2791
                UpdateSQL += ",J3791 =  " & J3791
                UpdateSQL += ",J5791 =  " & J2791 + J3791

                ' PKSEQ is the row's own key, read from the same record, so each UPDATE targets
                ' exactly the row that produced the values.
                UpdateSQL += " where PKSEQ = " & rs30("tb1_PKSEQ") & ";"

                ' One statement is issued per row inside the loop. If a later row fails, updates
                ' already sent for earlier rows are not undone here.
                _database.ExecuteSql(UpdateSQL)
                End While
            End If

            flag = True

        Catch ex As Exception

            ' The method name is prefixed to the message, and the original exception is kept as
            ' the inner exception.
            Throw New Exception("J060121更52 " & ex.Message, ex)
        Finally
            ' This runs on success and on failure, releasing the reader even when the loop stops
            ' part way.
            If rs30 IsNot Nothing Then
                rs30.Dispose()
            End If
        End Try

        ' Assigning to the function name sets the return value; this line is reached only when no
        ' exception escaped.
        J060121更52 = flag

    End Function
#End Region

End Class
