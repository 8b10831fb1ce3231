' Maintains the summary rows of table JISY07011 for the current fiscal year and prefecture.
' J060111Z更51 adds up each nine-column facility breakdown into its matching total column.
' J060111Z更24 sets each row's SEL flag from a row count taken from JISY07WK, and J060111Z更25
' deletes the rows of the year and prefecture whose SEL is 1. The first two methods use the same
' row filter, in which gikbn1 chooses between the single insurer in InsurerNumber and every
' insurer flagged in 保険者マスタ. Each method reads rows with _database.ExecuteSql2 and then writes one
' UPDATE per row, keyed by PKSEQ, through _database.ExecuteSql. The delete acts only on SEL values
' already stored, so it removes whatever 更24 last flagged.
Option Explicit On '明示的宣言必須

Imports System
Imports System.Data.Odbc

Partial Public Class ClsKousinJ

    ''' <summary>'事業の事業所数更新（合計の人数）
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>' 2019'11/08　No.142 調整支援事業
    ''' </remarks>
    Public Function J060111Z更51(ByVal gikbn1 As Integer) As Boolean
        Dim dtrTG As OdbcDataReader = Nothing
        ' The result becomes True only after every row has been updated. Any error is rethrown
        ' from the Catch, so a caller gets either True or an exception.
        J060111Z更51 = False
        Dim strSQL As String

        ' The select list pulls the keys and many J2 columns. The loop reads the keys, CHKKEY and
        ' the six nine-column groups J2041, J2045, J2341, J2345, J2641 and J2645, writing their
        ' sums into J2201, J2205, J2501, J2505, J2801 and J2805.
        strSQL = "select "
        strSQL = strSQL & " tb1.PKSEQ as tb1_PKSEQ"
        strSQL = strSQL & ",tb1.NENDO as tb1_NENDO"
        strSQL = strSQL & ",tb1.TUKI as tb1_TUKI"
        strSQL = strSQL & ",tb1.TCD as tb1_TCD"
        strSQL = strSQL & ",tb1.HCD as tb1_HCD"
        strSQL = strSQL & ",tb1.DIV as tb1_DIV"
        strSQL = strSQL & ",tb1.CHKKEY as tb1_CHKKEY"
        strSQL = strSQL & ",tb1.J200101 as tb1_J200101"
        strSQL = strSQL & ",tb1.J200102 as tb1_J200102"
        strSQL = strSQL & ",tb1.J200103 as tb1_J200103"
        strSQL = strSQL & ",tb1.J200104 as tb1_J200104"
        strSQL = strSQL & ",tb1.J200105 as tb1_J200105"
        strSQL = strSQL & ",tb1.J200106 as tb1_J200106"
        strSQL = strSQL & ",tb1.J200107 as tb1_J200107"
        strSQL = strSQL & ",tb1.J200108 as tb1_J200108"
        strSQL = strSQL & ",tb1.J200109 as tb1_J200109"
        strSQL = strSQL & ",tb1.J200201 as tb1_J200201"
        strSQL = strSQL & ",tb1.J200202 as tb1_J200202"
        strSQL = strSQL & ",tb1.J200203 as tb1_J200203"
        strSQL = strSQL & ",tb1.J200204 as tb1_J200204"
        strSQL = strSQL & ",tb1.J200205 as tb1_J200205"
        strSQL = strSQL & ",tb1.J200206 as tb1_J200206"
        strSQL = strSQL & ",tb1.J200207 as tb1_J200207"
        strSQL = strSQL & ",tb1.J200208 as tb1_J200208"
        strSQL = strSQL & ",tb1.J200209 as tb1_J200209"
        strSQL = strSQL & ",tb1.J200301 as tb1_J200301"
        strSQL = strSQL & ",tb1.J200302 as tb1_J200302"
        strSQL = strSQL & ",tb1.J200303 as tb1_J200303"
        strSQL = strSQL & ",tb1.J200304 as tb1_J200304"
        strSQL = strSQL & ",tb1.J200305 as tb1_J200305"
        strSQL = strSQL & ",tb1.J200306 as tb1_J200306"
        strSQL = strSQL & ",tb1.J200307 as tb1_J200307"
        strSQL = strSQL & ",tb1.J200308 as tb1_J200308"
        strSQL = strSQL & ",tb1.J200309 as tb1_J200309"
        strSQL = strSQL & ",tb1.J200401 as tb1_J200401"
        strSQL = strSQL & ",tb1.J200402 as tb1_J200402"
        strSQL = strSQL & ",tb1.J200403 as tb1_J200403"
        strSQL = strSQL & ",tb1.J200404 as tb1_J200404"
        strSQL = strSQL & ",tb1.J200405 as tb1_J200405"
        strSQL = strSQL & ",tb1.J200406 as tb1_J200406"
        strSQL = strSQL & ",tb1.J200407 as tb1_J200407"
        strSQL = strSQL & ",tb1.J200408 as tb1_J200408"
        strSQL = strSQL & ",tb1.J200409 as tb1_J200409"
        strSQL = strSQL & ",tb1.J204001 as tb1_J204001"
        strSQL = strSQL & ",tb1.J204002 as tb1_J204002"
        strSQL = strSQL & ",tb1.J204003 as tb1_J204003"
        strSQL = strSQL & ",tb1.J204004 as tb1_J204004"
        strSQL = strSQL & ",tb1.J204005 as tb1_J204005"
        strSQL = strSQL & ",tb1.J204006 as tb1_J204006"
        strSQL = strSQL & ",tb1.J204007 as tb1_J204007"
        strSQL = strSQL & ",tb1.J204008 as tb1_J204008"
        strSQL = strSQL & ",tb1.J204009 as tb1_J204009"
        strSQL = strSQL & ",tb1.J204101 as tb1_J204101"
        strSQL = strSQL & ",tb1.J204102 as tb1_J204102"
        strSQL = strSQL & ",tb1.J204103 as tb1_J204103"
        strSQL = strSQL & ",tb1.J204104 as tb1_J204104"
        strSQL = strSQL & ",tb1.J204105 as tb1_J204105"
        strSQL = strSQL & ",tb1.J204106 as tb1_J204106"
        strSQL = strSQL & ",tb1.J204107 as tb1_J204107"
        strSQL = strSQL & ",tb1.J204108 as tb1_J204108"
        strSQL = strSQL & ",tb1.J204109 as tb1_J204109"
        strSQL = strSQL & ",tb1.J204401 as tb1_J204401"
        strSQL = strSQL & ",tb1.J204402 as tb1_J204402"
        strSQL = strSQL & ",tb1.J204403 as tb1_J204403"
        strSQL = strSQL & ",tb1.J204404 as tb1_J204404"
        strSQL = strSQL & ",tb1.J204405 as tb1_J204405"
        strSQL = strSQL & ",tb1.J204406 as tb1_J204406"
        strSQL = strSQL & ",tb1.J204407 as tb1_J204407"
        strSQL = strSQL & ",tb1.J204408 as tb1_J204408"
        strSQL = strSQL & ",tb1.J204409 as tb1_J204409"
        strSQL = strSQL & ",tb1.J204501 as tb1_J204501"
        strSQL = strSQL & ",tb1.J204502 as tb1_J204502"
        strSQL = strSQL & ",tb1.J204503 as tb1_J204503"
        strSQL = strSQL & ",tb1.J204504 as tb1_J204504"
        strSQL = strSQL & ",tb1.J204505 as tb1_J204505"
        strSQL = strSQL & ",tb1.J204506 as tb1_J204506"
        strSQL = strSQL & ",tb1.J204507 as tb1_J204507"
        strSQL = strSQL & ",tb1.J204508 as tb1_J204508"
        strSQL = strSQL & ",tb1.J204509 as tb1_J204509"
        strSQL = strSQL & ",tb1.J2201 as tb1_J2201"
        strSQL = strSQL & ",tb1.J2205 as tb1_J2205"
        strSQL = strSQL & ",tb1.J234101 as tb1_J234101"
        strSQL = strSQL & ",tb1.J234102 as tb1_J234102"
        strSQL = strSQL & ",tb1.J234103 as tb1_J234103"
        strSQL = strSQL & ",tb1.J234104 as tb1_J234104"
        strSQL = strSQL & ",tb1.J234105 as tb1_J234105"
        strSQL = strSQL & ",tb1.J234106 as tb1_J234106"
        strSQL = strSQL & ",tb1.J234107 as tb1_J234107"
        strSQL = strSQL & ",tb1.J234108 as tb1_J234108"
        strSQL = strSQL & ",tb1.J234109 as tb1_J234109"
        strSQL = strSQL & ",tb1.J234501 as tb1_J234501"
        strSQL = strSQL & ",tb1.J234502 as tb1_J234502"
        strSQL = strSQL & ",tb1.J234503 as tb1_J234503"
        strSQL = strSQL & ",tb1.J234504 as tb1_J234504"
        strSQL = strSQL & ",tb1.J234505 as tb1_J234505"
        strSQL = strSQL & ",tb1.J234506 as tb1_J234506"
        strSQL = strSQL & ",tb1.J234507 as tb1_J234507"
        strSQL = strSQL & ",tb1.J234508 as tb1_J234508"
        strSQL = strSQL & ",tb1.J234509 as tb1_J234509"
        strSQL = strSQL & ",tb1.J2501 as tb1_J2501"
        strSQL = strSQL & ",tb1.J2505 as tb1_J2505"
        strSQL = strSQL & ",tb1.J264101 as tb1_J264101"
        strSQL = strSQL & ",tb1.J264102 as tb1_J264102"
        strSQL = strSQL & ",tb1.J264103 as tb1_J264103"
        strSQL = strSQL & ",tb1.J264104 as tb1_J264104"
        strSQL = strSQL & ",tb1.J264105 as tb1_J264105"
        strSQL = strSQL & ",tb1.J264106 as tb1_J264106"
        strSQL = strSQL & ",tb1.J264107 as tb1_J264107"
        strSQL = strSQL & ",tb1.J264108 as tb1_J264108"
        strSQL = strSQL & ",tb1.J264109 as tb1_J264109"
        strSQL = strSQL & ",tb1.J264501 as tb1_J264501"
        strSQL = strSQL & ",tb1.J264502 as tb1_J264502"
        strSQL = strSQL & ",tb1.J264503 as tb1_J264503"
        strSQL = strSQL & ",tb1.J264504 as tb1_J264504"
        strSQL = strSQL & ",tb1.J264505 as tb1_J264505"
        strSQL = strSQL & ",tb1.J264506 as tb1_J264506"
        strSQL = strSQL & ",tb1.J264507 as tb1_J264507"
        strSQL = strSQL & ",tb1.J264508 as tb1_J264508"
        strSQL = strSQL & ",tb1.J264509 as tb1_J264509"
        strSQL = strSQL & ",tb1.J2801 as tb1_J2801"
        strSQL = strSQL & ",tb1.J2805 as tb1_J2805"
        strSQL = strSQL & " from JISY07011 as tb1"
        ' gikbn1 is placed into the SQL as a literal, so one branch reduces to 0 = 0 or 1 = 1.
        ' With gikbn1 = 0, only rows whose HCD equals InsurerNumber match. With 1, rows match when
        ' the 保険者マスタ row for the same TCD and HCD has SEL = 1; a missing master row yields NULL
        ' and is excluded. Any other gikbn1 value matches nothing.
        strSQL = strSQL & "  where tb1.NENDO = " & " '" & (FiscalYear) & "' " & " and  tb1.TCD =  " & PrefectureNumber.ToString & "  and " & " ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0)" & " or ( (select SEL from 保険者マスタ where " & " TCD = tb1.TCD " & " and " & " HCD = tb1.HCD)  = 1 " & " and   " & gikbn1.ToString & "= 1)) " & " and  tb1.HCD between 300 and 887 " & " and  tb1.DIV = 04 "

        Try
            dtrTG = _database.ExecuteSql2(strSQL)
            ' With no matching rows the loop is skipped, nothing is updated and the method still
            ' returns True.
            If dtrTG.HasRows = True Then

                ' Read returns False after the last row, so this loops exactly once per selected
                ' row.
                Do Until dtrTG.Read <> True
                    Dim ﾈﾝﾄﾞ As Date = CDate(dtrTG.Item("tb1_NENDO"))
                    ' Each conversion reads the column from the current row. A NULL in any summed
                    ' column makes CDec throw, which ends the whole run through the Catch,
                    ' possibly after earlier rows were already updated.
                    Dim J204101 As Decimal = CDec(dtrTG.Item("tb1_J204101")) 'c	04_総括表01 J2041  養護老人ホーム  1
                    Dim J204102 As Decimal = CDec(dtrTG.Item("tb1_J204102")) 'c	04_総括表01 J2041  養護老人ホーム  2
                    Dim J204103 As Decimal = CDec(dtrTG.Item("tb1_J204103")) 'c	04_総括表01 J2041  養護老人ホーム  3
                    Dim J204104 As Decimal = CDec(dtrTG.Item("tb1_J204104")) 'c	04_総括表01 J2041  養護老人ホーム  4
                    Dim J204105 As Decimal = CDec(dtrTG.Item("tb1_J204105")) 'c	04_総括表01 J2041  養護老人ホーム  5
                    Dim J204106 As Decimal = CDec(dtrTG.Item("tb1_J204106")) 'c	04_総括表01 J2041  養護老人ホーム  6
                    Dim J204107 As Decimal = CDec(dtrTG.Item("tb1_J204107")) 'c	04_総括表01 J2041  養護老人ホーム  7
                    Dim J204108 As Decimal = CDec(dtrTG.Item("tb1_J204108")) 'c	04_総括表01 J2041  養護老人ホーム  8
                    Dim J204109 As Decimal = CDec(dtrTG.Item("tb1_J204109")) 'c	04_総括表01 J2041  養護老人ホーム  9
                    Dim J204501 As Decimal = CDec(dtrTG.Item("tb1_J204501")) 'c	04_総括表01 J2045  軽費老人ホーム  1
                    Dim J204502 As Decimal = CDec(dtrTG.Item("tb1_J204502")) 'c	04_総括表01 J2045  軽費老人ホーム  2
                    Dim J204503 As Decimal = CDec(dtrTG.Item("tb1_J204503")) 'c	04_総括表01 J2045  軽費老人ホーム  3
                    Dim J204504 As Decimal = CDec(dtrTG.Item("tb1_J204504")) 'c	04_総括表01 J2045  軽費老人ホーム  4
                    Dim J204505 As Decimal = CDec(dtrTG.Item("tb1_J204505")) 'c	04_総括表01 J2045  軽費老人ホーム  5
                    Dim J204506 As Decimal = CDec(dtrTG.Item("tb1_J204506")) 'c	04_総括表01 J2045  軽費老人ホーム  6
                    Dim J204507 As Decimal = CDec(dtrTG.Item("tb1_J204507")) 'c	04_総括表01 J2045  軽費老人ホーム  7
                    Dim J204508 As Decimal = CDec(dtrTG.Item("tb1_J204508")) 'c	04_総括表01 J2045  軽費老人ホーム  8
                    Dim J204509 As Decimal = CDec(dtrTG.Item("tb1_J204509")) 'c	04_総括表01 J2045  軽費老人ホーム  9
                    Dim J234101 As Decimal = CDec(dtrTG.Item("tb1_J234101")) 'c	04_総括表01 J2341  療養病床を有する病院（介護療養型医療施設 1
                    Dim J234102 As Decimal = CDec(dtrTG.Item("tb1_J234102")) 'c	04_総括表01 J2341  療養病床を有する病院（介護療養型医療施設 2
                    Dim J234103 As Decimal = CDec(dtrTG.Item("tb1_J234103")) 'c	04_総括表01 J2341  療養病床を有する病院（介護療養型医療施設 3
                    Dim J234104 As Decimal = CDec(dtrTG.Item("tb1_J234104")) 'c	04_総括表01 J2341  療養病床を有する病院（介護療養型医療施設 4
                    Dim J234105 As Decimal = CDec(dtrTG.Item("tb1_J234105")) 'c	04_総括表01 J2341  療養病床を有する病院（介護療養型医療施設 5
                    Dim J234106 As Decimal = CDec(dtrTG.Item("tb1_J234106")) 'c	04_総括表01 J2341  療養病床を有する病院（介護療養型医療施設 6
                    Dim J234107 As Decimal = CDec(dtrTG.Item("tb1_J234107")) 'c	04_総括表01 J2341  療養病床を有する病院（介護療養型医療施設 7
                    Dim J234108 As Decimal = CDec(dtrTG.Item("tb1_J234108")) 'c	04_総括表01 J2341  療養病床を有する病院（介護療養型医療施設 8
                    Dim J234109 As Decimal = CDec(dtrTG.Item("tb1_J234109")) 'c	04_総括表01 J2341  療養病床を有する病院（介護療養型医療施設 9
                    Dim J234501 As Decimal = CDec(dtrTG.Item("tb1_J234501")) 'c	04_総括表01 J2345  老人保健施設  1
                    Dim J234502 As Decimal = CDec(dtrTG.Item("tb1_J234502")) 'c	04_総括表01 J2345  老人保健施設  2
                    Dim J234503 As Decimal = CDec(dtrTG.Item("tb1_J234503")) 'c	04_総括表01 J2345  老人保健施設  3
                    Dim J234504 As Decimal = CDec(dtrTG.Item("tb1_J234504")) 'c	04_総括表01 J2345  老人保健施設  4
                    Dim J234505 As Decimal = CDec(dtrTG.Item("tb1_J234505")) 'c	04_総括表01 J2345  老人保健施設  5
                    Dim J234506 As Decimal = CDec(dtrTG.Item("tb1_J234506")) 'c	04_総括表01 J2345  老人保健施設  6
                    Dim J234507 As Decimal = CDec(dtrTG.Item("tb1_J234507")) 'c	04_総括表01 J2345  老人保健施設  7
                    Dim J234508 As Decimal = CDec(dtrTG.Item("tb1_J234508")) 'c	04_総括表01 J2345  老人保健施設  8
                    Dim J234509 As Decimal = CDec(dtrTG.Item("tb1_J234509")) 'c	04_総括表01 J2345  老人保健施設  9
                    Dim J264101 As Decimal = CDec(dtrTG.Item("tb1_J264101")) 'c	04_総括表01 J2641  介護医療院 1
                    Dim J264102 As Decimal = CDec(dtrTG.Item("tb1_J264102")) 'c	04_総括表01 J2641  介護医療院 2
                    Dim J264103 As Decimal = CDec(dtrTG.Item("tb1_J264103")) 'c	04_総括表01 J2641  介護医療院 3
                    Dim J264104 As Decimal = CDec(dtrTG.Item("tb1_J264104")) 'c	04_総括表01 J2641  介護医療院 4
                    Dim J264105 As Decimal = CDec(dtrTG.Item("tb1_J264105")) 'c	04_総括表01 J2641  介護医療院 5
                    Dim J264106 As Decimal = CDec(dtrTG.Item("tb1_J264106")) 'c	04_総括表01 J2641  介護医療院 6
                    Dim J264107 As Decimal = CDec(dtrTG.Item("tb1_J264107")) 'c	04_総括表01 J2641  介護医療院 7
                    Dim J264108 As Decimal = CDec(dtrTG.Item("tb1_J264108")) 'c	04_総括表01 J2641  介護医療院 8
                    Dim J264109 As Decimal = CDec(dtrTG.Item("tb1_J264109")) 'c	04_総括表01 J2641  介護医療院 9
                    Dim J264501 As Decimal = CDec(dtrTG.Item("tb1_J264501")) 'c	04_総括表01 J2681  療養病床を有する病院（医療療養病床 1
                    Dim J264502 As Decimal = CDec(dtrTG.Item("tb1_J264502")) 'c	04_総括表01 J2681  療養病床を有する病院（医療療養病床 2
                    Dim J264503 As Decimal = CDec(dtrTG.Item("tb1_J264503")) 'c	04_総括表01 J2681  療養病床を有する病院（医療療養病床 3
                    Dim J264504 As Decimal = CDec(dtrTG.Item("tb1_J264504")) 'c	04_総括表01 J2681  療養病床を有する病院（医療療養病床 4
                    Dim J264505 As Decimal = CDec(dtrTG.Item("tb1_J264505")) 'c	04_総括表01 J2681  療養病床を有する病院（医療療養病床 5
                    Dim J264506 As Decimal = CDec(dtrTG.Item("tb1_J264506")) 'c	04_総括表01 J2681  療養病床を有する病院（医療療養病床 6
                    Dim J264507 As Decimal = CDec(dtrTG.Item("tb1_J264507")) 'c	04_総括表01 J2681  療養病床を有する病院（医療療養病床 7
                    Dim J264508 As Decimal = CDec(dtrTG.Item("tb1_J264508")) 'c	04_総括表01 J2681  療養病床を有する病院（医療療養病床 8
                    Dim J264509 As Decimal = CDec(dtrTG.Item("tb1_J264509")) 'c	04_総括表01 J2681  療養病床を有する病院（医療療養病床 9

                    ' The key columns are written back with the values just read, so only the six
                    ' totals actually change. CHKKEY has its single quotes doubled so the value
                    ' stays inside its SQL string literal.
                    strSQL = "UPDATE JISY07011 SET "
                    strSQL += " NENDO = " & " '" & dtrTG.Item("tb1_NENDO") & "'"
                    strSQL += ",TCD = " & " " & dtrTG.Item("tb1_TCD")
                    strSQL += ",HCD = " & " " & dtrTG.Item("tb1_HCD")
                    strSQL += ",DIV = " & " " & dtrTG.Item("tb1_DIV")
                    strSQL += ",CHKKEY = " & " '" & dtrTG.Item("tb1_CHKKEY").ToString.Replace("'", "''") & "'"

                    ' Each total is the plain sum of its nine detail cells. For example, J204101
                    ' to J204109 of 3, 0, 2, 0, 0, 1, 0, 0, 4 give J2201 = 10, and CStr writes
                    ' that number into the statement.
                    strSQL = strSQL & ",J2201 = " & " " & CStr(J204101 + J204102 + J204103 + J204104 + J204105 + J204106 + J204107 + J204108 + J204109)
                    strSQL = strSQL & ",J2205 = " & " " & CStr(J204501 + J204502 + J204503 + J204504 + J204505 + J204506 + J204507 + J204508 + J204509)
                    strSQL = strSQL & ",J2501 = " & " " & CStr(J234101 + J234102 + J234103 + J234104 + J234105 + J234106 + J234107 + J234108 + J234109)
                    strSQL = strSQL & ",J2505 = " & " " & CStr(J234501 + J234502 + J234503 + J234504 + J234505 + J234506 + J234507 + J234508 + J234509)
                    strSQL = strSQL & ",J2801 = " & " " & CStr(J264101 + J264102 + J264103 + J264104 + J264105 + J264106 + J264107 + J264108 + J264109)
                    ' J2805 is summed from the J2645 columns J264501 to J264509, whatever the
                    ' inline labels above say.
                    strSQL = strSQL & ",J2805 = " & " " & CStr(J264501 + J264502 + J264503 + J264504 + J264505 + J264506 + J264507 + J264508 + J264509)

                    ' PKSEQ limits the update to the row currently under the reader, so each
                    ' selected row gets its own statement.
                    strSQL += " where PKSEQ = " & dtrTG.Item("tb1_PKSEQ") & ";"
                    ' The update is sent while the reader is still open on later rows. Its values
                    ' come only from the row already read, so the order of rows does not affect
                    ' the totals.
                    _database.ExecuteSql(strSQL)
                Loop
            End If
            'SQL ｺﾏﾝﾄﾞ処理結果をセット
            J060111Z更51 = True
        Catch exOdb As Exception
            ' The method name is prefixed to the message and the original exception is kept as the
            ' inner exception, so callers can tell which step failed.
            Throw New Exception("J060111Z更51 " & exOdb.Message, exOdb)
        Finally
            ' The reader is released on both success and failure. It stays Nothing if ExecuteSql2
            ' threw before returning one.
            If dtrTG IsNot Nothing Then
                dtrTG.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Flags each JISY07011 row selected by the same year, prefecture, insurer and DIV filter as
    ''' J060111Z更51. SEL is set to 1 when fewer than ten matching rows exist in JISY07WK and to 0
    ''' otherwise. It returns True or throws, in the same way as J060111Z更51.
    ''' </summary>
    Public Function J060111Z更24(ByVal gikbn1 As Integer) As Boolean
        Dim dtrTG As OdbcDataReader = Nothing
        J060111Z更24 = False
        Dim strSQL As String

        strSQL = "select "
        strSQL = strSQL & " tb1.PKSEQ as tb1_PKSEQ"
        strSQL = strSQL & ",tb1.NENDO as tb1_NENDO"
        strSQL = strSQL & ",tb1.TCD as tb1_TCD"
        strSQL = strSQL & ",tb1.HCD as tb1_HCD"
        strSQL = strSQL & ",tb1.SEL as tb1_SEL"
        strSQL = strSQL & " from JISY07011 as tb1"
        ' This condition is identical to the one in J060111Z更51, so gikbn1 has the same meaning
        ' here: 0 for the InsurerNumber insurer alone, 1 for insurers flagged in 保険者マスタ, and any
        ' other value selects nothing.
        strSQL = strSQL & "  where tb1.NENDO = " & " '" & (FiscalYear) & "' " & " and  tb1.TCD =  " & PrefectureNumber.ToString & "  and " & " ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0)" & " or ( (select SEL from 保険者マスタ where " & " TCD = tb1.TCD " & " and " & " HCD = tb1.HCD)  = 1 " & " and   " & gikbn1.ToString & "= 1)) " & " and  tb1.HCD between 300 and 887 " & " and  tb1.DIV = 04 "

        Try
            dtrTG = _database.ExecuteSql2(strSQL)
            If dtrTG.HasRows = True Then

                Do Until dtrTG.Read <> True
                    ' Refer2 is asked for count(NENDO) over JISY07WK rows with the same NENDO, TCD
                    ' and HCD as the current row. Its result is taken as the number of
                    ' establishments behind this summary row.
                    Dim 事業所数 As Decimal = Refer2("JISY07WK", "count(NENDO) as cnt",
                    "NENDO = " & "'" & dtrTG.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dtrTG.Item("tb1_TCD") & " And " & "HCD" & " = " & dtrTG.Item("tb1_HCD"), "")

                    strSQL = "UPDATE JISY07011 SET "
                    ' The threshold is strict. A count of 9 stores SEL = 1 and a count of 10
                    ' stores SEL = 0. A count of 0, meaning no JISY07WK rows, also gives 1.
                    strSQL = strSQL & " SEL = " & " " & If(事業所数 < 10, 1, 0)

                    ' Only SEL is written, and only on the row being read, so the flag always
                    ' reflects that row's own count from this run.
                    strSQL += " where PKSEQ = " & dtrTG.Item("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(strSQL)
                Loop
            End If
            'SQL ｺﾏﾝﾄﾞ処理結果をセット
            J060111Z更24 = True
        Catch exOdb As Exception
            ' As in J060111Z更51, the original error becomes the inner exception and the method
            ' name leads the message.
            Throw New Exception("J060111Z更24 " & exOdb.Message, exOdb)
        Finally
            If dtrTG IsNot Nothing Then
                dtrTG.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Removes the rows flagged by J060111Z更24. Unlike the other two methods, the delete filters
    ''' only by fiscal year, prefecture and SEL, so flagged rows of any HCD or DIV are removed.
    ''' </summary>
    Public Function J060111Z更25(ByVal gikbn1 As Integer) As Boolean
        J060111Z更25 = False

        Dim sql As String = "  Delete From JISY07011 as tb1 "
        ' The condition reads the stored SEL column of JISY07011 itself, not 保険者マスタ, so rows that
        ' were never run through J060111Z更24 are removed only if their SEL already holds 1.
        sql = sql & "  where " & "tb1.NENDO =" & "'" & FiscalYear & "'" & " and tb1.TCD = " & PrefectureNumber & " and tb1.SEL = 1"
        Try
            ' The delete is a single statement with no reader, so there is nothing to dispose and
            ' no Finally block. Zero matching rows is not an error and still returns True.
            _database.ExecuteSql(sql)
            'SQL ｺﾏﾝﾄﾞ処理結果をセット
            J060111Z更25 = True
        Catch exOdb As Exception
            ' A failed delete is rethrown with this method's name prefixed and the original error
            ' kept as the inner exception.
            Throw New Exception("J060111Z更25 " & exOdb.Message, exOdb)
        End Try
    End Function

End Class
