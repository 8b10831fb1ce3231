' Recomputes derived totals on JISY07012 rows and writes them back with one UPDATE per row. The
' rows handled are those of division 03 for the current fiscal year and prefecture with insurer
' codes 300 to 887, limited either to one insurer or to insurers flagged in 保険者マスタ. For each row,
' six blocks pair two Refer2 figures from JISY08K7, each keyed by a KBN code, with sums of seven
' stored sub-columns, giving the 3xxx and 4xxx totals. The J5xxx totals then add figures from
' JISY07011 to the matching 3xxx and 4xxx totals. Refer2, _database and the fiscal year,
' prefecture and insurer members are class state; everything else is local to the call, and within
' a row every partial total must be computed before the grand total that adds it.
Option Explicit On

Imports System.Data.Odbc

Partial Public Class ClsKousinJ

    ''' <summary>
    ''' gikbn1 picks which rows are recalculated: 0 limits the run to the insurer in InsurerNumber,
    ''' and 1 takes every insurer whose 保険者マスタ row has SEL = 1. The function returns True when the
    ''' loop finishes. Any failure is rethrown instead of returning False.
    ''' </summary>
    Function J060111更52(ByVal gikbn1 As Integer) As Boolean
        ' Starts as Nothing so the Finally block can tell whether ExecuteSql2 ever produced a
        ' reader before something threw.
        Dim rs As OdbcDataReader = Nothing
        ' Stays False until every selected row has been updated. Since the Catch always rethrows,
        ' False is never actually returned.
        Dim blnRtn As Boolean = False

        ' Every column is aliased with a tb1_ prefix, and the loop reads values only through these
        ' aliases. Renaming an alias means changing each matching rs("tb1_...") lookup, or the
        ' lookup fails at run time.
        Dim strsql As String = "select "
        strsql += " tb1.PKSEQ as tb1_PKSEQ"
        strsql += ",tb1.NENDO as tb1_NENDO"
        strsql += ",tb1.TUKI as tb1_TUKI"
        strsql += ",tb1.TCD as tb1_TCD"
        strsql += ",tb1.HCD as tb1_HCD"
        strsql += ",tb1.DIV as tb1_DIV"
        strsql += ",tb1.CHKKEY as tb1_CHKKEY"
        strsql += ",tb1.J3021 as tb1_J3021"
        strsql += ",tb1.J3031 as tb1_J3031"
        strsql += ",tb1.J300101 as tb1_J300101"
        strsql += ",tb1.J300102 as tb1_J300102"
        strsql += ",tb1.J300103 as tb1_J300103"
        strsql += ",tb1.J300104 as tb1_J300104"
        strsql += ",tb1.J300105 as tb1_J300105"
        strsql += ",tb1.J300106 as tb1_J300106"
        strsql += ",tb1.J300107 as tb1_J300107"
        strsql += ",tb1.J300201 as tb1_J300201"
        strsql += ",tb1.J300202 as tb1_J300202"
        strsql += ",tb1.J300203 as tb1_J300203"
        strsql += ",tb1.J300204 as tb1_J300204"
        strsql += ",tb1.J300205 as tb1_J300205"
        strsql += ",tb1.J300206 as tb1_J300206"
        strsql += ",tb1.J300207 as tb1_J300207"
        strsql += ",tb1.J300301 as tb1_J300301"
        strsql += ",tb1.J300302 as tb1_J300302"
        strsql += ",tb1.J300303 as tb1_J300303"
        strsql += ",tb1.J300304 as tb1_J300304"
        strsql += ",tb1.J300305 as tb1_J300305"
        strsql += ",tb1.J300306 as tb1_J300306"
        strsql += ",tb1.J300307 as tb1_J300307"
        strsql += ",tb1.J300401 as tb1_J300401"
        strsql += ",tb1.J300402 as tb1_J300402"
        strsql += ",tb1.J300403 as tb1_J300403"
        strsql += ",tb1.J300404 as tb1_J300404"
        strsql += ",tb1.J300405 as tb1_J300405"
        strsql += ",tb1.J300406 as tb1_J300406"
        strsql += ",tb1.J300407 as tb1_J300407"
        strsql += ",tb1.J304001 as tb1_J304001"
        strsql += ",tb1.J304002 as tb1_J304002"
        strsql += ",tb1.J304003 as tb1_J304003"
        strsql += ",tb1.J304004 as tb1_J304004"
        strsql += ",tb1.J304005 as tb1_J304005"
        strsql += ",tb1.J304006 as tb1_J304006"
        strsql += ",tb1.J304007 as tb1_J304007"
        strsql += ",tb1.J304101 as tb1_J304101"
        strsql += ",tb1.J304102 as tb1_J304102"
        strsql += ",tb1.J304103 as tb1_J304103"
        strsql += ",tb1.J304104 as tb1_J304104"
        strsql += ",tb1.J304105 as tb1_J304105"
        strsql += ",tb1.J304106 as tb1_J304106"
        strsql += ",tb1.J304107 as tb1_J304107"
        strsql += ",tb1.J304401 as tb1_J304401"
        strsql += ",tb1.J304402 as tb1_J304402"
        strsql += ",tb1.J304403 as tb1_J304403"
        strsql += ",tb1.J304404 as tb1_J304404"
        strsql += ",tb1.J304405 as tb1_J304405"
        strsql += ",tb1.J304406 as tb1_J304406"
        strsql += ",tb1.J304407 as tb1_J304407"
        strsql += ",tb1.J304501 as tb1_J304501"
        strsql += ",tb1.J304502 as tb1_J304502"
        strsql += ",tb1.J304503 as tb1_J304503"
        strsql += ",tb1.J304504 as tb1_J304504"
        strsql += ",tb1.J304505 as tb1_J304505"
        strsql += ",tb1.J304506 as tb1_J304506"
        strsql += ",tb1.J304507 as tb1_J304507"
        strsql += ",tb1.J3201 as tb1_J3201"
        strsql += ",tb1.J3205 as tb1_J3205"
        strsql += ",tb1.J3211 as tb1_J3211"
        strsql += ",tb1.J3215 as tb1_J3215"
        strsql += ",tb1.J3321 as tb1_J3321"
        strsql += ",tb1.J3331 as tb1_J3331"
        strsql += ",tb1.J334101 as tb1_J334101"
        strsql += ",tb1.J334102 as tb1_J334102"
        strsql += ",tb1.J334103 as tb1_J334103"
        strsql += ",tb1.J334104 as tb1_J334104"
        strsql += ",tb1.J334105 as tb1_J334105"
        strsql += ",tb1.J334106 as tb1_J334106"
        strsql += ",tb1.J334107 as tb1_J334107"
        strsql += ",tb1.J334501 as tb1_J334501"
        strsql += ",tb1.J334502 as tb1_J334502"
        strsql += ",tb1.J334503 as tb1_J334503"
        strsql += ",tb1.J334504 as tb1_J334504"
        strsql += ",tb1.J334505 as tb1_J334505"
        strsql += ",tb1.J334506 as tb1_J334506"
        strsql += ",tb1.J334507 as tb1_J334507"
        strsql += ",tb1.J3501 as tb1_J3501"
        strsql += ",tb1.J3505 as tb1_J3505"
        strsql += ",tb1.J3511 as tb1_J3511"
        strsql += ",tb1.J3515 as tb1_J3515"
        strsql += ",tb1.J3621 as tb1_J3621"
        strsql += ",tb1.J3631 as tb1_J3631"
        strsql += ",tb1.J364101 as tb1_J364101"
        strsql += ",tb1.J364102 as tb1_J364102"
        strsql += ",tb1.J364103 as tb1_J364103"
        strsql += ",tb1.J364104 as tb1_J364104"
        strsql += ",tb1.J364105 as tb1_J364105"
        strsql += ",tb1.J364106 as tb1_J364106"
        strsql += ",tb1.J364107 as tb1_J364107"
        strsql += ",tb1.J364501 as tb1_J364501"
        strsql += ",tb1.J364502 as tb1_J364502"
        strsql += ",tb1.J364503 as tb1_J364503"
        strsql += ",tb1.J364504 as tb1_J364504"
        strsql += ",tb1.J364505 as tb1_J364505"
        strsql += ",tb1.J364506 as tb1_J364506"
        strsql += ",tb1.J364507 as tb1_J364507"
        strsql += ",tb1.J3801 as tb1_J3801"
        strsql += ",tb1.J3805 as tb1_J3805"
        strsql += ",tb1.J3811 as tb1_J3811"
        strsql += ",tb1.J3815 as tb1_J3815"
        strsql += ",tb1.J4021 as tb1_J4021"
        strsql += ",tb1.J4031 as tb1_J4031"
        strsql += ",tb1.J400101 as tb1_J400101"
        strsql += ",tb1.J400102 as tb1_J400102"
        strsql += ",tb1.J400103 as tb1_J400103"
        strsql += ",tb1.J400104 as tb1_J400104"
        strsql += ",tb1.J400105 as tb1_J400105"
        strsql += ",tb1.J400106 as tb1_J400106"
        strsql += ",tb1.J400107 as tb1_J400107"
        strsql += ",tb1.J400201 as tb1_J400201"
        strsql += ",tb1.J400202 as tb1_J400202"
        strsql += ",tb1.J400203 as tb1_J400203"
        strsql += ",tb1.J400204 as tb1_J400204"
        strsql += ",tb1.J400205 as tb1_J400205"
        strsql += ",tb1.J400206 as tb1_J400206"
        strsql += ",tb1.J400207 as tb1_J400207"
        strsql += ",tb1.J400301 as tb1_J400301"
        strsql += ",tb1.J400302 as tb1_J400302"
        strsql += ",tb1.J400303 as tb1_J400303"
        strsql += ",tb1.J400304 as tb1_J400304"
        strsql += ",tb1.J400305 as tb1_J400305"
        strsql += ",tb1.J400306 as tb1_J400306"
        strsql += ",tb1.J400307 as tb1_J400307"
        strsql += ",tb1.J400401 as tb1_J400401"
        strsql += ",tb1.J400402 as tb1_J400402"
        strsql += ",tb1.J400403 as tb1_J400403"
        strsql += ",tb1.J400404 as tb1_J400404"
        strsql += ",tb1.J400405 as tb1_J400405"
        strsql += ",tb1.J400406 as tb1_J400406"
        strsql += ",tb1.J400407 as tb1_J400407"
        strsql += ",tb1.J404001 as tb1_J404001"
        strsql += ",tb1.J404002 as tb1_J404002"
        strsql += ",tb1.J404003 as tb1_J404003"
        strsql += ",tb1.J404004 as tb1_J404004"
        strsql += ",tb1.J404005 as tb1_J404005"
        strsql += ",tb1.J404006 as tb1_J404006"
        strsql += ",tb1.J404007 as tb1_J404007"
        strsql += ",tb1.J404101 as tb1_J404101"
        strsql += ",tb1.J404102 as tb1_J404102"
        strsql += ",tb1.J404103 as tb1_J404103"
        strsql += ",tb1.J404104 as tb1_J404104"
        strsql += ",tb1.J404105 as tb1_J404105"
        strsql += ",tb1.J404106 as tb1_J404106"
        strsql += ",tb1.J404107 as tb1_J404107"
        strsql += ",tb1.J404401 as tb1_J404401"
        strsql += ",tb1.J404402 as tb1_J404402"
        strsql += ",tb1.J404403 as tb1_J404403"
        strsql += ",tb1.J404404 as tb1_J404404"
        strsql += ",tb1.J404405 as tb1_J404405"
        strsql += ",tb1.J404406 as tb1_J404406"
        strsql += ",tb1.J404407 as tb1_J404407"
        strsql += ",tb1.J404501 as tb1_J404501"
        strsql += ",tb1.J404502 as tb1_J404502"
        strsql += ",tb1.J404503 as tb1_J404503"
        strsql += ",tb1.J404504 as tb1_J404504"
        strsql += ",tb1.J404505 as tb1_J404505"
        strsql += ",tb1.J404506 as tb1_J404506"
        strsql += ",tb1.J404507 as tb1_J404507"
        strsql += ",tb1.J4201 as tb1_J4201"
        strsql += ",tb1.J4205 as tb1_J4205"
        strsql += ",tb1.J4211 as tb1_J4211"
        strsql += ",tb1.J4215 as tb1_J4215"
        strsql += ",tb1.J4321 as tb1_J4321"
        strsql += ",tb1.J4331 as tb1_J4331"
        strsql += ",tb1.J434101 as tb1_J434101"
        strsql += ",tb1.J434102 as tb1_J434102"
        strsql += ",tb1.J434103 as tb1_J434103"
        strsql += ",tb1.J434104 as tb1_J434104"
        strsql += ",tb1.J434105 as tb1_J434105"
        strsql += ",tb1.J434106 as tb1_J434106"
        strsql += ",tb1.J434107 as tb1_J434107"
        strsql += ",tb1.J434501 as tb1_J434501"
        strsql += ",tb1.J434502 as tb1_J434502"
        strsql += ",tb1.J434503 as tb1_J434503"
        strsql += ",tb1.J434504 as tb1_J434504"
        strsql += ",tb1.J434505 as tb1_J434505"
        strsql += ",tb1.J434506 as tb1_J434506"
        strsql += ",tb1.J434507 as tb1_J434507"
        strsql += ",tb1.J4501 as tb1_J4501"
        strsql += ",tb1.J4505 as tb1_J4505"
        strsql += ",tb1.J4511 as tb1_J4511"
        strsql += ",tb1.J4515 as tb1_J4515"
        strsql += ",tb1.J4621 as tb1_J4621"
        strsql += ",tb1.J4631 as tb1_J4631"
        strsql += ",tb1.J464101 as tb1_J464101"
        strsql += ",tb1.J464102 as tb1_J464102"
        strsql += ",tb1.J464103 as tb1_J464103"
        strsql += ",tb1.J464104 as tb1_J464104"
        strsql += ",tb1.J464105 as tb1_J464105"
        strsql += ",tb1.J464106 as tb1_J464106"
        strsql += ",tb1.J464107 as tb1_J464107"
        strsql += ",tb1.J464501 as tb1_J464501"
        strsql += ",tb1.J464502 as tb1_J464502"
        strsql += ",tb1.J464503 as tb1_J464503"
        strsql += ",tb1.J464504 as tb1_J464504"
        strsql += ",tb1.J464505 as tb1_J464505"
        strsql += ",tb1.J464506 as tb1_J464506"
        strsql += ",tb1.J464507 as tb1_J464507"
        strsql += ",tb1.J4801 as tb1_J4801"
        strsql += ",tb1.J4805 as tb1_J4805"
        strsql += ",tb1.J4811 as tb1_J4811"
        strsql += ",tb1.J4815 as tb1_J4815"
        strsql += ",tb1.J5211 as tb1_J5211"
        strsql += ",tb1.J5215 as tb1_J5215"
        strsql += ",tb1.J5511 as tb1_J5511"
        strsql += ",tb1.J5515 as tb1_J5515"
        strsql += ",tb1.J5811 as tb1_J5811"
        strsql += ",tb1.J5815 as tb1_J5815"
        strsql += ",tb1.J1191 as tb1_J1191"
        strsql += ",tb1.J2191 as tb1_J2191"
        strsql += ",tb1.J3191 as tb1_J3191"
        strsql += ",tb1.J4191 as tb1_J4191"
        strsql += ",tb1.J5191 as tb1_J5191"
        strsql += ",tb1.J1491 as tb1_J1491"
        strsql += ",tb1.J2491 as tb1_J2491"
        strsql += ",tb1.J3491 as tb1_J3491"
        strsql += ",tb1.J4491 as tb1_J4491"
        strsql += ",tb1.J5491 as tb1_J5491"
        strsql += ",tb1.J1791 as tb1_J1791"
        strsql += ",tb1.J2791 as tb1_J2791"
        strsql += ",tb1.J3791 as tb1_J3791"
        strsql += ",tb1.J4791 as tb1_J4791"
        strsql += ",tb1.J5791 as tb1_J5791"

        ' The WHERE clause below is appended directly after this FROM text, so the leading spaces
        ' in each piece keep the keywords separated.
        strsql += " from JISY07012 as tb1"
        ' NENDO is compared as a quoted literal, while TCD and HCD are compared as bare numbers.
        ' The gikbn1 test is rendered into the SQL itself. With gikbn1 = 0, the first branch reads
        ' "0 = 0" and the second "0 = 1", so only HCD = InsurerNumber passes. With 1, only rows
        ' whose insurer has SEL = 1 pass. Any other value, such as 2, matches nothing. The 300 to
        ' 887 range and DIV = 03 apply in both modes, so an InsurerNumber outside that range
        ' yields no rows.
        strsql += "  where tb1.NENDO =  '" & FiscalYear & "' " &
                                " and  tb1.TCD =  " & PrefectureNumber.ToString & " " &
                                " and  ((tb1.HCD =  " & InsurerNumber.ToString & " " &
                                                " and   " & gikbn1.ToString & " = 0)" &
                                        " or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1 " &
                                                " and   " & gikbn1.ToString & "= 1)) " &
                                " and  tb1.HCD between 300 and 887 " &
                                " and  tb1.DIV = 03 "

        ' All reading, lookup and update work sits inside this Try, so the Finally disposes the
        ' reader however the loop ends.
        Try
            ' The reader stays open for the whole loop while further lookups and updates are
            ' issued through the same _database object.
            rs = _database.ExecuteSql2(strsql)
            ' With no matching rows the loop is skipped and the function still reports success.
            If rs.HasRows = True Then
                ' Each pass advances the reader by one row and produces exactly one UPDATE. Per
                ' row, 18 Refer2 lookups run before it: two for each of the six blocks and one for
                ' each of the six J5xxx totals.
                Do Until rs.Read = False

                    ' NENDO is implicitly converted to Date here on every row. A NENDO value that
                    ' cannot convert raises an exception that ends the whole run.
                    Dim TKEY As Date = rs("tb1_NENDO")
                    ' These totals are declared without a value and so start at 0. Each is
                    ' assigned below before it is appended to the UPDATE.
                    Dim T3021 As Decimal
                    Dim T3031 As Decimal
                    Dim T3201 As Decimal
                    Dim T3205 As Decimal
                    Dim T3211 As Decimal
                    Dim T3215 As Decimal
                    Dim T3321 As Decimal
                    Dim T3331 As Decimal
                    Dim T3501 As Decimal
                    Dim T3505 As Decimal
                    Dim T3511 As Decimal
                    Dim T3515 As Decimal
                    Dim T3621 As Decimal
                    Dim T3631 As Decimal
                    Dim T3801 As Decimal
                    Dim T3805 As Decimal
                    Dim T3811 As Decimal
                    Dim T3815 As Decimal
                    Dim T4021 As Decimal
                    Dim T4031 As Decimal
                    Dim T4201 As Decimal
                    Dim T4205 As Decimal
                    Dim T4211 As Decimal
                    Dim T4215 As Decimal
                    Dim T4321 As Decimal
                    Dim T4331 As Decimal
                    Dim T4501 As Decimal
                    Dim T4505 As Decimal
                    Dim T4511 As Decimal
                    Dim T4515 As Decimal
                    Dim T4621 As Decimal
                    Dim T4631 As Decimal
                    Dim T4801 As Decimal
                    Dim T4805 As Decimal
                    Dim T4811 As Decimal
                    Dim T4815 As Decimal
                    Dim T5211 As Decimal
                    Dim T5215 As Decimal
                    Dim T5511 As Decimal
                    Dim T5515 As Decimal
                    Dim T5811 As Decimal
                    Dim T5815 As Decimal
                    ' These twelve values are carried through unchanged and summed into the J5x91
                    ' columns at the end. A NULL in any of them cannot convert to Decimal and
                    ' aborts the loop.
                    Dim T1191 As Decimal = rs("tb1_J1191")
                    Dim T2191 As Decimal = rs("tb1_J2191")
                    Dim T3191 As Decimal = rs("tb1_J3191")
                    Dim T4191 As Decimal = rs("tb1_J4191")
                    Dim T1491 As Decimal = rs("tb1_J1491")
                    Dim T2491 As Decimal = rs("tb1_J2491")
                    Dim T3491 As Decimal = rs("tb1_J3491")
                    Dim T4491 As Decimal = rs("tb1_J4491")
                    Dim T1791 As Decimal = rs("tb1_J1791")
                    Dim T2791 As Decimal = rs("tb1_J2791")
                    Dim T3791 As Decimal = rs("tb1_J3791")
                    Dim T4791 As Decimal = rs("tb1_J4791")

                    ' The SET list rewrites NENDO, TCD, HCD and DIV with the values just read, so
                    ' the row's keys stay the same. The row to update is picked by PKSEQ at the
                    ' end of the statement.
                    strsql = "UPDATE JISY07012 SET "
                    ' NENDO is placed between quotes as read, matching how the lookups below quote
                    ' it.
                    strsql += " NENDO =  '" & rs("tb1_NENDO") & "'"
                    strsql += ",TCD =  " & rs("tb1_TCD")
                    strsql += ",HCD =  " & rs("tb1_HCD")
                    strsql += ",DIV =  " & rs("tb1_DIV")
                    ' Single quotes inside CHKKEY are doubled so the value stays one SQL literal;
                    ' a key such as A'B is written as 'A''B'.
                    strsql += ",CHKKEY =  '" & rs("tb1_CHKKEY").ToString.Replace("'", "''") & "'"

                    ' Refer2 receives the JISY08K7 table name, an arithmetic column expression, a
                    ' condition for the same NENDO, TCD and HCD as the current row, and an empty
                    ' fourth argument; its result is stored as Decimal. Every later block reuses
                    ' this same pair of expressions and changes only KBN: 7311, 7312 and 7313 feed
                    ' the 3xxx blocks, and 7411, 7412 and 7413 feed the 4xxx blocks.
                    T3021 = Refer2("JISY08K7", "J0011-J0015+J0071-J0075+J0171-J0175",
                       "NENDO = " & "'" & rs("tb1_NENDO") & "'" & " And " &
                       "TCD" & " = " & rs("tb1_TCD") & " And " &
                       "HCD" & " = " & rs("tb1_HCD") & " And " &
                           "KBN" & " = " & "'7311'", "")

                    ' J3021 and J3031 are appended as soon as they are known; every other derived
                    ' column is appended in the run starting at J3201. Each column appears only
                    ' once in the SET list.
                    strsql += ",J3021 =  " & T3021.ToString

                    ' The second expression of the pair combines the J0031 to J0165 columns for
                    ' the same key and KBN. Its result becomes the middle term of both the J3211
                    ' and J3215 totals.
                    T3031 = Refer2("JISY08K7", "J0031-J0035+J0051-J0055+J0091-J0095+J0111-J0115+J0161-J0165",
                               "NENDO = " & "'" & rs("tb1_NENDO") & "'" & " And " &
                               "TCD" & " = " & rs("tb1_TCD") & " And " &
                               "HCD" & " = " & rs("tb1_HCD") & " And " &
                                   "KBN" & " = " & "'7311'", "")

                    strsql += ",J3031 =  " & T3031.ToString

                    ' The seven stored sub-columns of the first group are read from the current
                    ' row. Only their sum is written back, to J3201.
                    Dim T304101 As Decimal = rs("tb1_J304101")
                    Dim T304102 As Decimal = rs("tb1_J304102")
                    Dim T304103 As Decimal = rs("tb1_J304103")
                    Dim T304104 As Decimal = rs("tb1_J304104")
                    Dim T304105 As Decimal = rs("tb1_J304105")
                    Dim T304106 As Decimal = rs("tb1_J304106")
                    Dim T304107 As Decimal = rs("tb1_J304107")

                    ' The second group of seven sub-columns is summed in the same way and feeds
                    ' J3205.
                    Dim T304501 As Decimal = rs("tb1_J304501")
                    Dim T304502 As Decimal = rs("tb1_J304502")
                    Dim T304503 As Decimal = rs("tb1_J304503")
                    Dim T304504 As Decimal = rs("tb1_J304504")
                    Dim T304505 As Decimal = rs("tb1_J304505")
                    Dim T304506 As Decimal = rs("tb1_J304506")
                    Dim T304507 As Decimal = rs("tb1_J304507")

                    ' Each sum adds its seven sub-columns in full; for example, sub-values 1, 2,
                    ' 0, 0, 3, 0 and 4 give 10. The sums go into J3201 and J3205; the stored
                    ' J304001 and J304005 columns are not part of this UPDATE.
                    Dim T304001 As Decimal = T304101 + T304102 + T304103 + T304104 + T304105 + T304106 + T304107
                    Dim T304005 As Decimal = T304501 + T304502 + T304503 + T304504 + T304505 + T304506 + T304507

                    T3201 = T304001
                    T3205 = T304005

                    ' Both totals share the two Refer2 figures and differ only in which
                    ' seven-column sum they add. For example, T3021 = 100, T3031 = 50 and T3201 =
                    ' 10 give T3211 = 160.
                    T3211 = T3021 + T3031 + T3201
                    T3215 = T3021 + T3031 + T3205

                    ' The second 3xxx block repeats the pattern with KBN 7312. It produces J3321
                    ' and J3331, the J3341xx and J3345xx sums as J3501 and J3505, and the totals
                    ' J3511 and J3515.
                    T3321 = Refer2("JISY08K7", "J0011-J0015+J0071-J0075+J0171-J0175",
                               "NENDO = " & "'" & rs("tb1_NENDO") & "'" & " And " &
                               "TCD" & " = " & rs("tb1_TCD") & " And " &
                               "HCD" & " = " & rs("tb1_HCD") & " And " &
                                   "KBN" & " = " & "'7312'", "")

                    T3331 = Refer2("JISY08K7", "J0031-J0035+J0051-J0055+J0091-J0095+J0111-J0115+J0161-J0165",
                           "NENDO = " & "'" & rs("tb1_NENDO") & "'" & " And " &
                           "TCD" & " = " & rs("tb1_TCD") & " And " &
                           "HCD" & " = " & rs("tb1_HCD") & " And " &
                                "KBN" & " = " & "'7312'", "")

                    Dim T334101 As Decimal = rs("tb1_J334101")
                    Dim T334102 As Decimal = rs("tb1_J334102")
                    Dim T334103 As Decimal = rs("tb1_J334103")
                    Dim T334104 As Decimal = rs("tb1_J334104")
                    Dim T334105 As Decimal = rs("tb1_J334105")
                    Dim T334106 As Decimal = rs("tb1_J334106")
                    Dim T334107 As Decimal = rs("tb1_J334107")

                    Dim T334501 As Decimal = rs("tb1_J334501")
                    Dim T334502 As Decimal = rs("tb1_J334502")
                    Dim T334503 As Decimal = rs("tb1_J334503")
                    Dim T334504 As Decimal = rs("tb1_J334504")
                    Dim T334505 As Decimal = rs("tb1_J334505")
                    Dim T334506 As Decimal = rs("tb1_J334506")
                    Dim T334507 As Decimal = rs("tb1_J334507")

                    ' These sums play the same role as the first block's, for the J3341xx and
                    ' J3345xx sub-columns.
                    Dim T334001 As Decimal = T334101 + T334102 + T334103 + T334104 + T334105 + T334106 + T334107
                    Dim T334005 As Decimal = T334501 + T334502 + T334503 + T334504 + T334505 + T334506 + T334507

                    T3501 = T334001
                    T3505 = T334005

                    ' As in the first block, each total equals the two KBN 7312 lookups plus one
                    ' seven-column sum.
                    T3511 = T3321 + T3331 + T3501
                    T3515 = T3321 + T3331 + T3505

                    ' The third 3xxx block uses KBN 7313 with the J3641xx and J3645xx sub-columns.
                    ' It fills J3621, J3631, J3801, J3805, J3811 and J3815.
                    T3621 = Refer2("JISY08K7", "J0011-J0015+J0071-J0075+J0171-J0175",
                               "NENDO = " & "'" & rs("tb1_NENDO") & "'" & " And " &
                               "TCD" & " = " & rs("tb1_TCD") & " And " &
                               "HCD" & " = " & rs("tb1_HCD") & " And " &
                                   "KBN" & " = " & "'7313'", "")

                    T3631 = Refer2("JISY08K7", "J0031-J0035+J0051-J0055+J0091-J0095+J0111-J0115+J0161-J0165",
                           "NENDO = " & "'" & rs("tb1_NENDO") & "'" & " And " &
                           "TCD" & " = " & rs("tb1_TCD") & " And " &
                           "HCD" & " = " & rs("tb1_HCD") & " And " &
                                "KBN" & " = " & "'7313'", "")

                    Dim T364101 As Decimal = rs("tb1_J364101")
                    Dim T364102 As Decimal = rs("tb1_J364102")
                    Dim T364103 As Decimal = rs("tb1_J364103")
                    Dim T364104 As Decimal = rs("tb1_J364104")
                    Dim T364105 As Decimal = rs("tb1_J364105")
                    Dim T364106 As Decimal = rs("tb1_J364106")
                    Dim T364107 As Decimal = rs("tb1_J364107")

                    Dim T364501 As Decimal = rs("tb1_J364501")
                    Dim T364502 As Decimal = rs("tb1_J364502")
                    Dim T364503 As Decimal = rs("tb1_J364503")
                    Dim T364504 As Decimal = rs("tb1_J364504")
                    Dim T364505 As Decimal = rs("tb1_J364505")
                    Dim T364506 As Decimal = rs("tb1_J364506")
                    Dim T364507 As Decimal = rs("tb1_J364507")

                    Dim T364001 As Decimal = T364101 + T364102 + T364103 + T364104 + T364105 + T364106 + T364107
                    Dim T364005 As Decimal = T364501 + T364502 + T364503 + T364504 + T364505 + T364506 + T364507

                    T3801 = T364001
                    T3805 = T364005

                    ' J3811 and J3815 are later added into J5811 and J5815, so they must be
                    ' computed before those lines.
                    T3811 = T3621 + T3631 + T3801
                    T3815 = T3621 + T3631 + T3805

                    ' The 4xxx blocks mirror the three 3xxx blocks one for one, using KBN 7411,
                    ' 7412 and 7413. This block fills J4021 to J4215 from the J4041xx and J4045xx
                    ' sub-columns.
                    T4021 = Refer2("JISY08K7", "J0011-J0015+J0071-J0075+J0171-J0175",
                       "NENDO = " & "'" & rs("tb1_NENDO") & "'" & " And " &
                       "TCD" & " = " & rs("tb1_TCD") & " And " &
                       "HCD" & " = " & rs("tb1_HCD") & " And " &
                           "KBN" & " = " & "'7411'", "")

                    T4031 = Refer2("JISY08K7", "J0031-J0035+J0051-J0055+J0091-J0095+J0111-J0115+J0161-J0165",
                           "NENDO = " & "'" & rs("tb1_NENDO") & "'" & " And " &
                           "TCD" & " = " & rs("tb1_TCD") & " And " &
                           "HCD" & " = " & rs("tb1_HCD") & " And " &
                                "KBN" & " = " & "'7411'", "")

                    Dim T404101 As Decimal = rs("tb1_J404101")
                    Dim T404102 As Decimal = rs("tb1_J404102")
                    Dim T404103 As Decimal = rs("tb1_J404103")
                    Dim T404104 As Decimal = rs("tb1_J404104")
                    Dim T404105 As Decimal = rs("tb1_J404105")
                    Dim T404106 As Decimal = rs("tb1_J404106")
                    Dim T404107 As Decimal = rs("tb1_J404107")

                    Dim T404501 As Decimal = rs("tb1_J404501")
                    Dim T404502 As Decimal = rs("tb1_J404502")
                    Dim T404503 As Decimal = rs("tb1_J404503")
                    Dim T404504 As Decimal = rs("tb1_J404504")
                    Dim T404505 As Decimal = rs("tb1_J404505")
                    Dim T404506 As Decimal = rs("tb1_J404506")
                    Dim T404507 As Decimal = rs("tb1_J404507")

                    ' The same seven-column sums as in the 3xxx blocks, here feeding J4201 and
                    ' J4205.
                    Dim T404001 As Decimal = T404101 + T404102 + T404103 + T404104 + T404105 + T404106 + T404107
                    Dim T404005 As Decimal = T404501 + T404502 + T404503 + T404504 + T404505 + T404506 + T404507

                    T4201 = T404001
                    T4205 = T404005

                    ' T4211 and T4215 are each added into the matching J52xx total together with
                    ' their 3xxx counterparts.
                    T4211 = T4021 + T4031 + T4201
                    T4215 = T4021 + T4031 + T4205

                    ' The second 4xxx block, with KBN 7412 and the J4341xx and J4345xx
                    ' sub-columns, feeds J4321 to J4515.
                    T4321 = Refer2("JISY08K7", "J0011-J0015+J0071-J0075+J0171-J0175",
                               "NENDO = " & "'" & rs("tb1_NENDO") & "'" & " And " &
                               "TCD" & " = " & rs("tb1_TCD") & " And " &
                               "HCD" & " = " & rs("tb1_HCD") & " And " &
                                   "KBN" & " = " & "'7412'", "")

                    T4331 = Refer2("JISY08K7", "J0031-J0035+J0051-J0055+J0091-J0095+J0111-J0115+J0161-J0165",
                           "NENDO = " & "'" & rs("tb1_NENDO") & "'" & " And " &
                           "TCD" & " = " & rs("tb1_TCD") & " And " &
                           "HCD" & " = " & rs("tb1_HCD") & " And " &
                                "KBN" & " = " & "'7412'", "")

                    Dim T434101 As Decimal = rs("tb1_J434101")
                    Dim T434102 As Decimal = rs("tb1_J434102")
                    Dim T434103 As Decimal = rs("tb1_J434103")
                    Dim T434104 As Decimal = rs("tb1_J434104")
                    Dim T434105 As Decimal = rs("tb1_J434105")
                    Dim T434106 As Decimal = rs("tb1_J434106")
                    Dim T434107 As Decimal = rs("tb1_J434107")

                    Dim T434501 As Decimal = rs("tb1_J434501")
                    Dim T434502 As Decimal = rs("tb1_J434502")
                    Dim T434503 As Decimal = rs("tb1_J434503")
                    Dim T434504 As Decimal = rs("tb1_J434504")
                    Dim T434505 As Decimal = rs("tb1_J434505")
                    Dim T434506 As Decimal = rs("tb1_J434506")
                    Dim T434507 As Decimal = rs("tb1_J434507")

                    Dim T434001 As Decimal = T434101 + T434102 + T434103 + T434104 + T434105 + T434106 + T434107
                    Dim T434005 As Decimal = T434501 + T434502 + T434503 + T434504 + T434505 + T434506 + T434507

                    T4501 = T434001
                    T4505 = T434005

                    ' These totals are added into J5511 and J5515 further down.
                    T4511 = T4321 + T4331 + T4501
                    T4515 = T4321 + T4331 + T4505

                    ' The last 4xxx block, with KBN 7413 and the J4641xx and J4645xx sub-columns,
                    ' feeds J4621 to J4815.
                    T4621 = Refer2("JISY08K7", "J0011-J0015+J0071-J0075+J0171-J0175",
                               "NENDO = " & "'" & rs("tb1_NENDO") & "'" & " And " &
                               "TCD" & " = " & rs("tb1_TCD") & " And " &
                               "HCD" & " = " & rs("tb1_HCD") & " And " &
                                   "KBN" & " = " & "'7413'", "")

                    T4631 = Refer2("JISY08K7", "J0031-J0035+J0051-J0055+J0091-J0095+J0111-J0115+J0161-J0165",
                           "NENDO = " & "'" & rs("tb1_NENDO") & "'" & " And " &
                           "TCD" & " = " & rs("tb1_TCD") & " And " &
                           "HCD" & " = " & rs("tb1_HCD") & " And " &
                                "KBN" & " = " & "'7413'", "")

                    Dim T464101 As Decimal = rs("tb1_J464101")
                    Dim T464102 As Decimal = rs("tb1_J464102")
                    Dim T464103 As Decimal = rs("tb1_J464103")
                    Dim T464104 As Decimal = rs("tb1_J464104")
                    Dim T464105 As Decimal = rs("tb1_J464105")
                    Dim T464106 As Decimal = rs("tb1_J464106")
                    Dim T464107 As Decimal = rs("tb1_J464107")

                    Dim T464501 As Decimal = rs("tb1_J464501")
                    Dim T464502 As Decimal = rs("tb1_J464502")
                    Dim T464503 As Decimal = rs("tb1_J464503")
                    Dim T464504 As Decimal = rs("tb1_J464504")
                    Dim T464505 As Decimal = rs("tb1_J464505")
                    Dim T464506 As Decimal = rs("tb1_J464506")
                    Dim T464507 As Decimal = rs("tb1_J464507")

                    Dim T464001 As Decimal = T464101 + T464102 + T464103 + T464104 + T464105 + T464106 + T464107
                    Dim T464005 As Decimal = T464501 + T464502 + T464503 + T464504 + T464505 + T464506 + T464507

                    T4801 = T464001
                    T4805 = T464005

                    ' These totals are added into J5811 and J5815 further down.
                    T4811 = T4621 + T4631 + T4801
                    T4815 = T4621 + T4631 + T4805

                    '統計集計計1-4に次葉集計3+4を求める
                    T5211 = Refer2("JISY07011", "J1211+J2211",
                         "NENDO = " & "'" & rs("tb1_NENDO") & "'" & " And " &
                         "TCD" & " = " & rs("tb1_TCD") & " And " &
                         "HCD" & " = " & rs("tb1_HCD") & " And " &
                         "DIV" & " = " & "03", "")

                    ' The JISY07011 figure for the same key and DIV 03 is increased by the 3xxx
                    ' and 4xxx totals computed above; for example, 200 + 160 + 40 = 400. This line
                    ' must stay after T3211 and T4211 are assigned, or they would still be 0.
                    T5211 = T5211 + T3211 + T4211

                    ' The derived 3xxx and 4xxx values are appended in one run. Each is rendered
                    ' with Decimal.ToString as a bare number in the SET list.
                    strsql += ",J3201 =  " & T3201.ToString
                    strsql += ",J3205 =  " & T3205.ToString
                    strsql += ",J3211 =  " & T3211.ToString
                    strsql += ",J3215 =  " & T3215.ToString
                    strsql += ",J3321 =  " & T3321.ToString
                    strsql += ",J3331 =  " & T3331.ToString
                    strsql += ",J3501 =  " & T3501.ToString
                    strsql += ",J3505 =  " & T3505.ToString
                    strsql += ",J3511 =  " & T3511.ToString
                    strsql += ",J3515 =  " & T3515.ToString
                    strsql += ",J3621 =  " & T3621.ToString
                    strsql += ",J3631 =  " & T3631.ToString
                    strsql += ",J3801 =  " & T3801.ToString
                    strsql += ",J3805 =  " & T3805.ToString
                    strsql += ",J3811 =  " & T3811.ToString
                    strsql += ",J3815 =  " & T3815.ToString
                    strsql += ",J4021 =  " & T4021.ToString
                    strsql += ",J4031 =  " & T4031.ToString
                    strsql += ",J4201 =  " & T4201.ToString
                    strsql += ",J4205 =  " & T4205.ToString
                    strsql += ",J4211 =  " & T4211.ToString
                    strsql += ",J4215 =  " & T4215.ToString
                    strsql += ",J4321 =  " & T4321.ToString
                    strsql += ",J4331 =  " & T4331.ToString
                    strsql += ",J4501 =  " & T4501.ToString
                    strsql += ",J4505 =  " & T4505.ToString
                    strsql += ",J4511 =  " & T4511.ToString
                    strsql += ",J4515 =  " & T4515.ToString
                    strsql += ",J4621 =  " & T4621.ToString
                    strsql += ",J4631 =  " & T4631.ToString
                    strsql += ",J4801 =  " & T4801.ToString
                    strsql += ",J4805 =  " & T4805.ToString
                    strsql += ",J4811 =  " & T4811.ToString
                    strsql += ",J4815 =  " & T4815.ToString
                    strsql += ",J5211 =  " & T5211.ToString

                    ' Each of the six J5xxx totals follows one pattern. A JISY07011 sum of the
                    ' 1xxx and 2xxx columns with the same suffix is added to the 3xxx and 4xxx
                    ' totals with that suffix; here the suffix is 15.
                    T5215 = Refer2("JISY07011", "J1215+J2215",
                        "NENDO = " & "'" & rs("tb1_NENDO") & "'" & " And " &
                        "TCD" & " = " & rs("tb1_TCD") & " And " &
                        "HCD" & " = " & rs("tb1_HCD") & " And " &
                        "DIV" & " = " & "03", "")

                    ' As with J5211, the lookup result is only a starting value; the two totals
                    ' from this row are added to it before it is written.
                    T5215 = T5215 + T3215 + T4215

                    strsql += ",J5215 =  " & T5215.ToString

                    ' The suffix-11 pattern for the 55 series: J1511 + J2511 from JISY07011, plus
                    ' T3511 and T4511.
                    T5511 = Refer2("JISY07011", "J1511+J2511",
                         "NENDO = " & "'" & rs("tb1_NENDO") & "'" & " And " &
                         "TCD" & " = " & rs("tb1_TCD") & " And " &
                         "HCD" & " = " & rs("tb1_HCD") & " And " &
                         "DIV" & " = " & "03", "")

                    ' The two blocks for KBN 7312 and 7412 are combined here.
                    T5511 = T5511 + T3511 + T4511

                    strsql += ",J5511 =  " & T5511.ToString

                    ' The suffix-15 counterpart of the previous lookup, completed with T3515 and
                    ' T4515.
                    T5515 = Refer2("JISY07011", "J1515+J2515",
                         "NENDO = " & "'" & rs("tb1_NENDO") & "'" & " And " &
                         "TCD" & " = " & rs("tb1_TCD") & " And " &
                         "HCD" & " = " & rs("tb1_HCD") & " And " &
                         "DIV" & " = " & "03", "")

                    T5515 = T5515 + T3515 + T4515

                    strsql += ",J5515 =  " & T5515.ToString

                    ' The 58 series uses J1811 + J2811 from JISY07011, plus the KBN 7313 and 7413
                    ' block totals.
                    T5811 = Refer2("JISY07011", "J1811+J2811",
                         "NENDO = " & "'" & rs("tb1_NENDO") & "'" & " And " &
                         "TCD" & " = " & rs("tb1_TCD") & " And " &
                         "HCD" & " = " & rs("tb1_HCD") & " And " &
                         "DIV" & " = " & "03", "")

                    ' The two blocks for KBN 7313 and 7413 are combined here.
                    T5811 = T5811 + T3811 + T4811

                    strsql += ",J5811 =  " & T5811.ToString

                    ' This is the last lookup for the row; after it, only the four-part J5x91 sums
                    ' remain to be added.
                    T5815 = Refer2("JISY07011", "J1815+J2815",
                         "NENDO = " & "'" & rs("tb1_NENDO") & "'" & " And " &
                         "TCD" & " = " & rs("tb1_TCD") & " And " &
                         "HCD" & " = " & rs("tb1_HCD") & " And " &
                         "DIV" & " = " & "03", "")

                    T5815 = T5815 + T3815 + T4815

                    strsql += ",J5815 =  " & T5815.ToString

                    ' The J1x91 to J4x91 values are written back exactly as read. J5191, J5491 and
                    ' J5791 are rebuilt from them, so their stored values are replaced rather than
                    ' used.
                    strsql += ",J1191 =  " & T1191.ToString
                    strsql += ",J2191 =  " & T2191.ToString
                    strsql += ",J3191 =  " & T3191.ToString
                    strsql += ",J4191 =  " & T4191.ToString
                    ' The fifth column is the plain sum of the four read above; for example, 5 + 0
                    ' + 7 + 3 gives J5191 = 15.
                    strsql += ",J5191 =  " & (T1191 + T2191 + T3191 + T4191).ToString
                    strsql += ",J1491 =  " & T1491.ToString
                    strsql += ",J2491 =  " & T2491.ToString
                    strsql += ",J3491 =  " & T3491.ToString
                    strsql += ",J4491 =  " & T4491.ToString
                    strsql += ",J5491 =  " & (T1491 + T2491 + T3491 + T4491).ToString
                    strsql += ",J1791 =  " & T1791.ToString
                    strsql += ",J2791 =  " & T2791.ToString
                    strsql += ",J3791 =  " & T3791.ToString
                    strsql += ",J4791 =  " & T4791.ToString
                    strsql += ",J5791 =  " & (T1791 + T2791 + T3791 + T4791).ToString
                    ' PKSEQ from the current row limits the UPDATE to exactly that row. The
                    ' statement ends with a semicolon.
                    strsql += " where PKSEQ = " & rs("tb1_PKSEQ") & ";"
                    ' Each row's UPDATE runs before the reader moves on. Nothing in this method
                    ' rolls back rows already updated if a later row fails.
                    _database.ExecuteSql(strsql)
                Loop
            End If
            ' Reached only when every row has been read and updated without an exception.
            blnRtn = True
        Catch ex As Exception
            ' The method name is prefixed to the message and the original exception is kept as the
            ' inner exception, so callers see which recalculation failed.
            Throw (New Exception("J060111更52 " & ex.Message, ex))
        Finally
            ' rs is still Nothing if ExecuteSql2 itself threw. Otherwise the reader is disposed on
            ' both the success and the failure path.
            If rs IsNot Nothing Then rs.Dispose()
        End Try
        ' Only True reaches this line, because every failure leaves through the rethrow above.
        Return blnRtn
    End Function

End Class
