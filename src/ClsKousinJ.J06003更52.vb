' Recomputes derived total columns in JISY07002 for one fiscal year and one prefecture, one row at
' a time. A single SELECT picks rows by year, prefecture, insurer-code range and DIV 2, and gikbn1
' chooses between the current insurer alone or every insurer flagged in 保険者マスタ. For each row,
' totals are built from Refer2 lookups on JISY0932, JISY093 and JISY07001 and from sums of nine
' numbered columns in the row itself. An UPDATE keyed by PKSEQ writes them back while the reader
' is still open. Option Strict Off lets reader values be assigned to Decimal and String locals
' with no explicit cast.
Option Strict Off
Imports System.Data.Odbc
Imports System.Web.HttpUtility

Partial Public Class ClsKousinJ

    ''' <summary>
    ''' gikbn1 is pasted into the WHERE clause as a literal, so only 0 and 1 select anything; any
    ''' other value makes both branches false and the loop never runs, yet the function still
    ''' returns True.
    ''' </summary>
    Public Function J06003更52(gikbn1 As Integer) As Boolean

        ' Declared outside the Try so the Finally block can dispose it, and set to Nothing so that
        ' block can tell when ExecuteSql2 never returned a reader.
        Dim RSPG As OdbcDataReader = Nothing

        ' Starts as False, but the Catch always rethrows, so a caller sees either True or an
        ' exception, never a False result.
        J06003更52 = False

        ' Every column is aliased with a tb1_ prefix, and the loop reads values only by these
        ' aliases, so a column added here must also be read as tb1_<name>.
        Dim SQLstr As String = "select "
        SQLstr = SQLstr & " tb1.PKSEQ as tb1_PKSEQ"
        SQLstr = SQLstr & ",tb1.NENDO as tb1_NENDO"
        SQLstr = SQLstr & ",tb1.TUKI as tb1_TUKI"
        SQLstr = SQLstr & ",tb1.TCD as tb1_TCD"
        SQLstr = SQLstr & ",tb1.HCD as tb1_HCD"
        SQLstr = SQLstr & ",tb1.DIV as tb1_DIV"
        SQLstr = SQLstr & ",tb1.CHKKEY as tb1_CHKKEY"
        SQLstr = SQLstr & ",tb1.J3021 as tb1_J3021"
        SQLstr = SQLstr & ",tb1.J3031 as tb1_J3031"
        SQLstr = SQLstr & ",tb1.J300101 as tb1_J300101"
        SQLstr = SQLstr & ",tb1.J300102 as tb1_J300102"
        SQLstr = SQLstr & ",tb1.J300103 as tb1_J300103"
        SQLstr = SQLstr & ",tb1.J300104 as tb1_J300104"
        SQLstr = SQLstr & ",tb1.J300105 as tb1_J300105"
        SQLstr = SQLstr & ",tb1.J300106 as tb1_J300106"
        SQLstr = SQLstr & ",tb1.J300107 as tb1_J300107"
        SQLstr = SQLstr & ",tb1.J300108 as tb1_J300108"
        SQLstr = SQLstr & ",tb1.J300109 as tb1_J300109"
        SQLstr = SQLstr & ",tb1.J300201 as tb1_J300201"
        SQLstr = SQLstr & ",tb1.J300202 as tb1_J300202"
        SQLstr = SQLstr & ",tb1.J300203 as tb1_J300203"
        SQLstr = SQLstr & ",tb1.J300204 as tb1_J300204"
        SQLstr = SQLstr & ",tb1.J300205 as tb1_J300205"
        SQLstr = SQLstr & ",tb1.J300206 as tb1_J300206"
        SQLstr = SQLstr & ",tb1.J300207 as tb1_J300207"
        SQLstr = SQLstr & ",tb1.J300208 as tb1_J300208"
        SQLstr = SQLstr & ",tb1.J300209 as tb1_J300209"
        SQLstr = SQLstr & ",tb1.J300301 as tb1_J300301"
        SQLstr = SQLstr & ",tb1.J300302 as tb1_J300302"
        SQLstr = SQLstr & ",tb1.J300303 as tb1_J300303"
        SQLstr = SQLstr & ",tb1.J300304 as tb1_J300304"
        SQLstr = SQLstr & ",tb1.J300305 as tb1_J300305"
        SQLstr = SQLstr & ",tb1.J300306 as tb1_J300306"
        SQLstr = SQLstr & ",tb1.J300307 as tb1_J300307"
        SQLstr = SQLstr & ",tb1.J300308 as tb1_J300308"
        SQLstr = SQLstr & ",tb1.J300309 as tb1_J300309"
        SQLstr = SQLstr & ",tb1.J300401 as tb1_J300401"
        SQLstr = SQLstr & ",tb1.J300402 as tb1_J300402"
        SQLstr = SQLstr & ",tb1.J300403 as tb1_J300403"
        SQLstr = SQLstr & ",tb1.J300404 as tb1_J300404"
        SQLstr = SQLstr & ",tb1.J300405 as tb1_J300405"
        SQLstr = SQLstr & ",tb1.J300406 as tb1_J300406"
        SQLstr = SQLstr & ",tb1.J300407 as tb1_J300407"
        SQLstr = SQLstr & ",tb1.J300408 as tb1_J300408"
        SQLstr = SQLstr & ",tb1.J300409 as tb1_J300409"
        SQLstr = SQLstr & ",tb1.J304001 as tb1_J304001"
        SQLstr = SQLstr & ",tb1.J304002 as tb1_J304002"
        SQLstr = SQLstr & ",tb1.J304003 as tb1_J304003"
        SQLstr = SQLstr & ",tb1.J304004 as tb1_J304004"
        SQLstr = SQLstr & ",tb1.J304005 as tb1_J304005"
        SQLstr = SQLstr & ",tb1.J304006 as tb1_J304006"
        SQLstr = SQLstr & ",tb1.J304007 as tb1_J304007"
        SQLstr = SQLstr & ",tb1.J304008 as tb1_J304008"
        SQLstr = SQLstr & ",tb1.J304009 as tb1_J304009"
        SQLstr = SQLstr & ",tb1.J304101 as tb1_J304101"
        SQLstr = SQLstr & ",tb1.J304102 as tb1_J304102"
        SQLstr = SQLstr & ",tb1.J304103 as tb1_J304103"
        SQLstr = SQLstr & ",tb1.J304104 as tb1_J304104"
        SQLstr = SQLstr & ",tb1.J304105 as tb1_J304105"
        SQLstr = SQLstr & ",tb1.J304106 as tb1_J304106"
        SQLstr = SQLstr & ",tb1.J304107 as tb1_J304107"
        SQLstr = SQLstr & ",tb1.J304108 as tb1_J304108"
        SQLstr = SQLstr & ",tb1.J304109 as tb1_J304109"
        SQLstr = SQLstr & ",tb1.J304401 as tb1_J304401"
        SQLstr = SQLstr & ",tb1.J304402 as tb1_J304402"
        SQLstr = SQLstr & ",tb1.J304403 as tb1_J304403"
        SQLstr = SQLstr & ",tb1.J304404 as tb1_J304404"
        SQLstr = SQLstr & ",tb1.J304405 as tb1_J304405"
        SQLstr = SQLstr & ",tb1.J304406 as tb1_J304406"
        SQLstr = SQLstr & ",tb1.J304407 as tb1_J304407"
        SQLstr = SQLstr & ",tb1.J304408 as tb1_J304408"
        SQLstr = SQLstr & ",tb1.J304409 as tb1_J304409"
        SQLstr = SQLstr & ",tb1.J304501 as tb1_J304501"
        SQLstr = SQLstr & ",tb1.J304502 as tb1_J304502"
        SQLstr = SQLstr & ",tb1.J304503 as tb1_J304503"
        SQLstr = SQLstr & ",tb1.J304504 as tb1_J304504"
        SQLstr = SQLstr & ",tb1.J304505 as tb1_J304505"
        SQLstr = SQLstr & ",tb1.J304506 as tb1_J304506"
        SQLstr = SQLstr & ",tb1.J304507 as tb1_J304507"
        SQLstr = SQLstr & ",tb1.J304508 as tb1_J304508"
        SQLstr = SQLstr & ",tb1.J304509 as tb1_J304509"
        SQLstr = SQLstr & ",tb1.J3201 as tb1_J3201"
        SQLstr = SQLstr & ",tb1.J3205 as tb1_J3205"
        SQLstr = SQLstr & ",tb1.J3211 as tb1_J3211"
        SQLstr = SQLstr & ",tb1.J3215 as tb1_J3215"
        SQLstr = SQLstr & ",tb1.J4021 as tb1_J4021"
        SQLstr = SQLstr & ",tb1.J4031 as tb1_J4031"
        SQLstr = SQLstr & ",tb1.J400101 as tb1_J400101"
        SQLstr = SQLstr & ",tb1.J400102 as tb1_J400102"
        SQLstr = SQLstr & ",tb1.J400103 as tb1_J400103"
        SQLstr = SQLstr & ",tb1.J400104 as tb1_J400104"
        SQLstr = SQLstr & ",tb1.J400105 as tb1_J400105"
        SQLstr = SQLstr & ",tb1.J400106 as tb1_J400106"
        SQLstr = SQLstr & ",tb1.J400107 as tb1_J400107"
        SQLstr = SQLstr & ",tb1.J400108 as tb1_J400108"
        SQLstr = SQLstr & ",tb1.J400109 as tb1_J400109"
        SQLstr = SQLstr & ",tb1.J400201 as tb1_J400201"
        SQLstr = SQLstr & ",tb1.J400202 as tb1_J400202"
        SQLstr = SQLstr & ",tb1.J400203 as tb1_J400203"
        SQLstr = SQLstr & ",tb1.J400204 as tb1_J400204"
        SQLstr = SQLstr & ",tb1.J400205 as tb1_J400205"
        SQLstr = SQLstr & ",tb1.J400206 as tb1_J400206"
        SQLstr = SQLstr & ",tb1.J400207 as tb1_J400207"
        SQLstr = SQLstr & ",tb1.J400208 as tb1_J400208"
        SQLstr = SQLstr & ",tb1.J400209 as tb1_J400209"
        SQLstr = SQLstr & ",tb1.J400301 as tb1_J400301"
        SQLstr = SQLstr & ",tb1.J400302 as tb1_J400302"
        SQLstr = SQLstr & ",tb1.J400303 as tb1_J400303"
        SQLstr = SQLstr & ",tb1.J400304 as tb1_J400304"
        SQLstr = SQLstr & ",tb1.J400305 as tb1_J400305"
        SQLstr = SQLstr & ",tb1.J400306 as tb1_J400306"
        SQLstr = SQLstr & ",tb1.J400307 as tb1_J400307"
        SQLstr = SQLstr & ",tb1.J400308 as tb1_J400308"
        SQLstr = SQLstr & ",tb1.J400309 as tb1_J400309"
        SQLstr = SQLstr & ",tb1.J400401 as tb1_J400401"
        SQLstr = SQLstr & ",tb1.J400402 as tb1_J400402"
        SQLstr = SQLstr & ",tb1.J400403 as tb1_J400403"
        SQLstr = SQLstr & ",tb1.J400404 as tb1_J400404"
        SQLstr = SQLstr & ",tb1.J400405 as tb1_J400405"
        SQLstr = SQLstr & ",tb1.J400406 as tb1_J400406"
        SQLstr = SQLstr & ",tb1.J400407 as tb1_J400407"
        SQLstr = SQLstr & ",tb1.J400408 as tb1_J400408"
        SQLstr = SQLstr & ",tb1.J400409 as tb1_J400409"
        SQLstr = SQLstr & ",tb1.J404001 as tb1_J404001"
        SQLstr = SQLstr & ",tb1.J404002 as tb1_J404002"
        SQLstr = SQLstr & ",tb1.J404003 as tb1_J404003"
        SQLstr = SQLstr & ",tb1.J404004 as tb1_J404004"
        SQLstr = SQLstr & ",tb1.J404005 as tb1_J404005"
        SQLstr = SQLstr & ",tb1.J404006 as tb1_J404006"
        SQLstr = SQLstr & ",tb1.J404007 as tb1_J404007"
        SQLstr = SQLstr & ",tb1.J404008 as tb1_J404008"
        SQLstr = SQLstr & ",tb1.J404009 as tb1_J404009"
        SQLstr = SQLstr & ",tb1.J404101 as tb1_J404101"
        SQLstr = SQLstr & ",tb1.J404102 as tb1_J404102"
        SQLstr = SQLstr & ",tb1.J404103 as tb1_J404103"
        SQLstr = SQLstr & ",tb1.J404104 as tb1_J404104"
        SQLstr = SQLstr & ",tb1.J404105 as tb1_J404105"
        SQLstr = SQLstr & ",tb1.J404106 as tb1_J404106"
        SQLstr = SQLstr & ",tb1.J404107 as tb1_J404107"
        SQLstr = SQLstr & ",tb1.J404108 as tb1_J404108"
        SQLstr = SQLstr & ",tb1.J404109 as tb1_J404109"
        SQLstr = SQLstr & ",tb1.J404401 as tb1_J404401"
        SQLstr = SQLstr & ",tb1.J404402 as tb1_J404402"
        SQLstr = SQLstr & ",tb1.J404403 as tb1_J404403"
        SQLstr = SQLstr & ",tb1.J404404 as tb1_J404404"
        SQLstr = SQLstr & ",tb1.J404405 as tb1_J404405"
        SQLstr = SQLstr & ",tb1.J404406 as tb1_J404406"
        SQLstr = SQLstr & ",tb1.J404407 as tb1_J404407"
        SQLstr = SQLstr & ",tb1.J404408 as tb1_J404408"
        SQLstr = SQLstr & ",tb1.J404409 as tb1_J404409"
        SQLstr = SQLstr & ",tb1.J404501 as tb1_J404501"
        SQLstr = SQLstr & ",tb1.J404502 as tb1_J404502"
        SQLstr = SQLstr & ",tb1.J404503 as tb1_J404503"
        SQLstr = SQLstr & ",tb1.J404504 as tb1_J404504"
        SQLstr = SQLstr & ",tb1.J404505 as tb1_J404505"
        SQLstr = SQLstr & ",tb1.J404506 as tb1_J404506"
        SQLstr = SQLstr & ",tb1.J404507 as tb1_J404507"
        SQLstr = SQLstr & ",tb1.J404508 as tb1_J404508"
        SQLstr = SQLstr & ",tb1.J404509 as tb1_J404509"
        SQLstr = SQLstr & ",tb1.J4201 as tb1_J4201"
        SQLstr = SQLstr & ",tb1.J4205 as tb1_J4205"
        SQLstr = SQLstr & ",tb1.J4211 as tb1_J4211"
        SQLstr = SQLstr & ",tb1.J4215 as tb1_J4215"
        SQLstr = SQLstr & ",tb1.J5211 as tb1_J5211"
        SQLstr = SQLstr & ",tb1.J5215 as tb1_J5215"
        SQLstr = SQLstr & ",tb1.J1191 as tb1_J1191"
        SQLstr = SQLstr & ",tb1.J2191 as tb1_J2191"
        SQLstr = SQLstr & ",tb1.J3191 as tb1_J3191"
        SQLstr = SQLstr & ",tb1.J4191 as tb1_J4191"
        SQLstr = SQLstr & ",tb1.J5191 as tb1_J5191"

        ' Only JISY07002 is scanned; the other tables are reached per row through Refer2 or the
        ' insurer-master subquery.
        SQLstr = SQLstr & " from JISY07002 as tb1"
        ' NENDO is compared as a quoted string while TCD and HCD are compared as bare numbers,
        ' matching how the per-row Refer2 filters below quote them.
        SQLstr = SQLstr & "  where tb1.NENDO =  '" & FiscalYear & "' "
        SQLstr = SQLstr & " and  tb1.TCD =  " & PrefectureNumber.ToString & " "

        '保険者毎処理
        '一般・高齢ならば保険者指定
        '後期ならば全体
        SQLstr = SQLstr & " and  ((tb1.HCD =  " & InsurerNumber.ToString & " "
        ' With gikbn1 = 0 the first branch keeps only rows whose HCD equals InsurerNumber; the
        ' term "0 = 0" is a constant that the database evaluates, not a column test.
        SQLstr = SQLstr & " and   " & gikbn1.ToString & " = 0)"
        ' With gikbn1 = 1 the second branch keeps every row whose insurer-master SEL is 1,
        ' whatever its HCD. This scalar subquery expects at most one master row per TCD/HCD pair;
        ' when there is none it yields NULL, and the row is excluded.
        SQLstr = SQLstr & " or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD " _
            & " and  HCD = tb1.HCD" _
            & ")  = 1 " _
            & " and   " & gikbn1.ToString & "= 1))" _
            & " "
        ' The leading zeros are part of numeric literals, so this is the inclusive range 1 to 299.
        SQLstr = SQLstr & " and  tb1.HCD between 001 and 299 "
        ' 02 is likewise the number 2; the per-row JISY07001 lookups below filter on the same DIV
        ' value.
        SQLstr = SQLstr & " and  tb1.DIV = 02 "        '(取得日)

        Try
            ' The SQL is sent as one string with no parameters; the reader stays open for the
            ' whole loop while updates go through the same _database object.
            RSPG = _database.ExecuteSql2(SQLstr)
            ' With no matching rows nothing is updated, and control falls through to the True
            ' result.
            If RSPG.HasRows Then

                Do While RSPG.Read = True

                    Dim 年度 As Date = CDate(RSPG("tb1_NENDO"))

                    '①J3021 = 請求年計（計上年月－2年）の10月～3月 総計
                    Dim J3021 As Decimal = Refer2("JISY0932", "J0011-J0015+J0071-J0075+J0171-J0175", "NENDO = '" & RSPG("tb1_NENDO") & "'" & _
                                                " And " & "TCD" & " = " & RSPG("tb1_TCD") & _
                                                " And " & "HCD" & " = " & RSPG("tb1_HCD"), "")

                    '②J3031 = 請求年計（計上年月－2年）の4月～9月 総計
                    Dim J3031 As Decimal = Refer2("JISY0932", "J0031-J0035+J0051-J0055+J0091-J0095+J0111-J0115+J0161-J0165", "NENDO = '" & RSPG("tb1_NENDO") & "'" & _
                                                " And " & "TCD" & " = " & RSPG("tb1_TCD") & _
                                                " And " & "HCD" & " = " & RSPG("tb1_HCD"), "")

                    '③J3201 = の各月の集計セット用
                    Dim J300101 As String = RSPG("tb1_J300101")
                    Dim J300102 As String = RSPG("tb1_J300102")

                    Dim J300103 As String = RSPG("tb1_J300103")
                    Dim J300104 As String = RSPG("tb1_J300104")
                    Dim J300105 As String = RSPG("tb1_J300105")
                    Dim J300106 As String = RSPG("tb1_J300106")
                    Dim J300107 As String = RSPG("tb1_J300107")
                    Dim J300108 As String = RSPG("tb1_J300108")
                    Dim J300109 As String = RSPG("tb1_J300109")

                    ' These assignments convert the reader's Object values implicitly; a NULL in
                    ' any of these columns makes the conversion throw, and the whole run ends in
                    ' the Catch.
                    Dim J304101 As Decimal = RSPG("tb1_J304101")
                    Dim J304102 As Decimal = RSPG("tb1_J304102")
                    Dim J304103 As Decimal = RSPG("tb1_J304103")
                    Dim J304104 As Decimal = RSPG("tb1_J304104")
                    Dim J304105 As Decimal = RSPG("tb1_J304105")
                    Dim J304106 As Decimal = RSPG("tb1_J304106")
                    Dim J304107 As Decimal = RSPG("tb1_J304107")
                    Dim J304108 As Decimal = RSPG("tb1_J304108")
                    Dim J304109 As Decimal = RSPG("tb1_J304109")
                    Dim J304401 As Decimal = RSPG("tb1_J304401")
                    Dim J304402 As Decimal = RSPG("tb1_J304402")
                    Dim J304403 As Decimal = RSPG("tb1_J304403")
                    Dim J304404 As Decimal = RSPG("tb1_J304404")
                    Dim J304405 As Decimal = RSPG("tb1_J304405")
                    Dim J304406 As Decimal = RSPG("tb1_J304406")
                    Dim J304407 As Decimal = RSPG("tb1_J304407")
                    Dim J304408 As Decimal = RSPG("tb1_J304408")
                    Dim J304409 As Decimal = RSPG("tb1_J304409")

                    Dim J304501 As Decimal = RSPG("tb1_J304501")
                    Dim J304502 As Decimal = RSPG("tb1_J304502")
                    Dim J304503 As Decimal = RSPG("tb1_J304503")
                    Dim J304504 As Decimal = RSPG("tb1_J304504")
                    Dim J304505 As Decimal = RSPG("tb1_J304505")
                    Dim J304506 As Decimal = RSPG("tb1_J304506")
                    Dim J304507 As Decimal = RSPG("tb1_J304507")
                    Dim J304508 As Decimal = RSPG("tb1_J304508")
                    Dim J304509 As Decimal = RSPG("tb1_J304509")

                    ' Sums the nine columns J304101..J304109; if they held 1 through 9 the total
                    ' would be 45, which is written to J3201.
                    Dim J3201tmp1 As Decimal = (J304101 + J304102 + J304103 + J304104 + J304105 + J304106 + J304107 + J304108 + J304109)
                    ' Same nine-column sum for J304501..J304509, which becomes J3205.
                    Dim J3205tmp1 As Decimal = (J304501 + J304502 + J304503 + J304504 + J304505 + J304506 + J304507 + J304508 + J304509)

                    ' x feeds both J3211 and the J5211 total. For example, J3021 = 100, J3031 = 50
                    ' and J3201tmp1 = 45 give x = 195.
                    Dim x As Decimal = J3021 + J3031 + J3201tmp1
                    ' y differs from x only in using the J3045xx sum, and it feeds J3215 and
                    ' J5215.
                    Dim y As Decimal = J3021 + J3031 + J3205tmp1

                    ' Uses the same expression and filter as J3021 but against JISY093 instead of
                    ' JISY0932, so the 3xxx and 4xxx groups differ only in their source table.
                    Dim J4021 As Decimal = Refer2("JISY093", "J0011-J0015+J0071-J0075+J0171-J0175", "NENDO = '" & RSPG("tb1_NENDO") & "'" & _
                        " And " & "TCD" & " = " & RSPG("tb1_TCD") & _
                        " And " & "HCD" & " = " & RSPG("tb1_HCD"), "")

                    ' Mirrors J3031 with JISY093 as the source; J4021 and J4031 are written back
                    ' directly and also feed xx and yy.
                    Dim J4031 As Decimal = Refer2("JISY093", "J0031-J0035+J0051-J0055+J0091-J0095+J0111-J0115+J0161-J0165", "NENDO = '" & RSPG("tb1_NENDO") & "'" & _
                        " And " & "TCD" & " = " & RSPG("tb1_TCD") & _
                        " And " & "HCD" & " = " & RSPG("tb1_HCD"), "")

                    Dim J400101 As String = RSPG("tb1_J400101")
                    Dim J400102 As String = RSPG("tb1_J400102")

                    Dim J400103 As String = RSPG("tb1_J400103")
                    Dim J400104 As String = RSPG("tb1_J400104")
                    Dim J400105 As String = RSPG("tb1_J400105")
                    Dim J400106 As String = RSPG("tb1_J400106")
                    Dim J400107 As String = RSPG("tb1_J400107")
                    Dim J400108 As String = RSPG("tb1_J400108")
                    Dim J400109 As String = RSPG("tb1_J400109")

                    ' The 4xxx block repeats the 3xxx pattern column for column; a change to one
                    ' group's formula usually needs the same change in the other.
                    Dim J404101 As Decimal = RSPG("tb1_J404101")
                    Dim J404102 As Decimal = RSPG("tb1_J404102")
                    Dim J404103 As Decimal = RSPG("tb1_J404103")
                    Dim J404104 As Decimal = RSPG("tb1_J404104")
                    Dim J404105 As Decimal = RSPG("tb1_J404105")
                    Dim J404106 As Decimal = RSPG("tb1_J404106")
                    Dim J404107 As Decimal = RSPG("tb1_J404107")
                    Dim J404108 As Decimal = RSPG("tb1_J404108")
                    Dim J404109 As Decimal = RSPG("tb1_J404109")
                    Dim J404401 As Decimal = RSPG("tb1_J404401")
                    Dim J404402 As Decimal = RSPG("tb1_J404402")
                    Dim J404403 As Decimal = RSPG("tb1_J404403")
                    Dim J404404 As Decimal = RSPG("tb1_J404404")
                    Dim J404405 As Decimal = RSPG("tb1_J404405")
                    Dim J404406 As Decimal = RSPG("tb1_J404406")
                    Dim J404407 As Decimal = RSPG("tb1_J404407")
                    Dim J404408 As Decimal = RSPG("tb1_J404408")
                    Dim J404409 As Decimal = RSPG("tb1_J404409")

                    Dim J404501 As Decimal = RSPG("tb1_J404501")
                    Dim J404502 As Decimal = RSPG("tb1_J404502")
                    Dim J404503 As Decimal = RSPG("tb1_J404503")
                    Dim J404504 As Decimal = RSPG("tb1_J404504")
                    Dim J404505 As Decimal = RSPG("tb1_J404505")
                    Dim J404506 As Decimal = RSPG("tb1_J404506")
                    Dim J404507 As Decimal = RSPG("tb1_J404507")
                    Dim J404508 As Decimal = RSPG("tb1_J404508")
                    Dim J404509 As Decimal = RSPG("tb1_J404509")

                    ' Nine-column sums for the 4xxx group, written to J4201 and J4205.
                    Dim J4201tmp1 As Decimal = (J404101 + J404102 + J404103 + J404104 + J404105 + J404106 + J404107 + J404108 + J404109)
                    Dim J4205tmp1 As Decimal = (J404501 + J404502 + J404503 + J404504 + J404505 + J404506 + J404507 + J404508 + J404509)

                    ' xx and yy pair with x and y; the example values 80, 20 and 10 would give xx
                    ' = 110, and x + xx then contributes 305 to J5211.
                    Dim xx As Decimal = J4021 + J4031 + J4201tmp1
                    Dim yy As Decimal = J4021 + J4031 + J4205tmp1

                    ' Sum of the four J*191 columns read from the same row; CDec is applied
                    ' explicitly here, and a NULL in any of them throws. The stored J5191 is
                    ' replaced, not added to.
                    Dim J5191yy As Decimal = CDec(RSPG("tb1_J1191")) + CDec(RSPG("tb1_J2191")) + CDec(RSPG("tb1_J3191")) + CDec(RSPG("tb1_J4191"))

                    ' SQLstr is reused for the per-row UPDATE; the SELECT text was already
                    ' consumed by ExecuteSql2, so overwriting it has no effect on the open reader.
                    SQLstr = "UPDATE JISY07002 SET "
                    ' Decimal values are joined into the SQL through the default string
                    ' conversion, so their text form decides what the database receives.
                    SQLstr = SQLstr & " J3021 =  " & J3021 '①J3021=　合計値
                    SQLstr = SQLstr & ",J3031 =  " & J3031 '②J3031 = 請求年計（計上年月－2年）の4月～9月 総計
                    SQLstr = SQLstr & ",J3201 =  " & J3201tmp1
                    SQLstr = SQLstr & ",J3205 =  " & J3205tmp1
                    SQLstr = SQLstr & ",J3211 =  " & x
                    SQLstr = SQLstr & ",J3215 =  " & y
                    SQLstr = SQLstr & ",J4021 =  " & J4021
                    SQLstr = SQLstr & ",J4031 =  " & J4031
                    SQLstr = SQLstr & ",J4201 =  " & J4201tmp1
                    SQLstr = SQLstr & ",J4205 =  " & J4205tmp1
                    SQLstr = SQLstr & ",J4211 =  " & xx
                    SQLstr = SQLstr & ",J4215 =  " & yy

                    ' J5211 adds the JISY07001 value of J1211+J2211 for the same year, prefecture,
                    ' insurer and DIV 2 to x and xx. For example, 500 + 195 + 110 = 805. J5215
                    ' builds the same way from J1215+J2215, y and yy.
                    SQLstr = SQLstr & ",J5211 =  " & ((Refer2("JISY07001", "J1211+J2211", "NENDO = '" & RSPG("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RSPG("tb1_TCD") & " And " & "HCD" & " = " & RSPG("tb1_HCD") & " And " & "DIV" & " = " & "02", "") + x + xx)) &
                        ",J5215 =  " & ((Refer2("JISY07001", "J1215+J2215", "NENDO = '" & RSPG("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RSPG("tb1_TCD") & " And " & "HCD" & " = " & RSPG("tb1_HCD") & " And " & "DIV" & " = " & "02", "") + y + yy)) &
                        ",J5191 =  " & J5191yy

                    ' PKSEQ, read from the current reader row, limits the update to exactly the
                    ' row whose values were just read.
                    SQLstr += " where PKSEQ = " & RSPG("tb1_PKSEQ") & ";"
                    ' Each row is written before the next Read, so a failure on a later row leaves
                    ' the earlier rows already updated; this method does nothing to undo them.
                    _database.ExecuteSql(SQLstr)
                Loop
            End If

            ' Reached only after the reader is exhausted and every UPDATE has run without an
            ' exception.
            J06003更52 = True
        Catch ex As Exception
            ' The method name is prefixed to the message, and the original exception is kept as
            ' InnerException so its stack trace survives.
            Throw New Exception("J06003更52 " & ex.Message, ex)
        Finally
            ' Runs on both success and failure, closing the reader; it is Nothing only when
            ' ExecuteSql2 threw before returning one.
            If RSPG IsNot Nothing Then RSPG.Dispose()
        End Try
    End Function


End Class
