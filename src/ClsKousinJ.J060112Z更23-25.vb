' Recomputes and cleans up rows of the JISY07011 table for the fiscal year and prefecture held in
' the class's FiscalYear, PrefectureNumber and InsurerNumber members. Each SQL statement is built
' as text and run through _database. J060112Z更23 copies per-division figures from JISY07WK into
' suffixed columns of JISY07011 and stores their products with a rate, and J060112Z更24 sets each
' row's SEL flag from how many JISY07WK rows share its NENDO, TCD and HCD. J060112Z更25 then
' deletes the rows whose SEL is 1, so 更24 has to run first for the deletion to reflect current
' counts. Text values read back from the database pass through QuoteLiteral before they are placed
' inside quoted SQL literals.
Partial Public Class ClsKousinJ

    ''' <summary>
    ''' Reads each division-7 JISY07011 row paired with the JISY07WK rows of divisions 10 to 18 for
    ''' the same year, prefecture and insurer, then issues one UPDATE per pair. A JISY07011 row
    ''' matched by several JISY07WK divisions is therefore updated once per division, each time into
    ''' a different set of columns. Returns True once all pairs are written, and any failure is
    ''' rethrown with the method name prefixed.
    ''' </summary>
    Public Function J060112Z更23(ByVal gikbn1 As Integer) As Boolean
        Dim dr As Odbc.OdbcDataReader = Nothing
        Dim result As Boolean = False
        Dim SQLtxt As String = "select "
        SQLtxt += " tb1.PKSEQ as tb1_PKSEQ"
        SQLtxt += ",tb1.NENDO as tb1_NENDO"
        SQLtxt += ",tb1.TUKI as tb1_TUKI"
        SQLtxt += ",tb1.TCD as tb1_TCD"
        SQLtxt += ",tb1.HCD as tb1_HCD"
        SQLtxt += ",tb1.DIV as tb1_DIV"
        SQLtxt += ",tb1.CHKKEY as tb1_CHKKEY"
        SQLtxt += ",tb1.J200101 as tb1_J200101"
        SQLtxt += ",tb1.J200102 as tb1_J200102"
        SQLtxt += ",tb1.J200103 as tb1_J200103"
        SQLtxt += ",tb1.J200104 as tb1_J200104"
        SQLtxt += ",tb1.J200105 as tb1_J200105"
        SQLtxt += ",tb1.J200106 as tb1_J200106"
        SQLtxt += ",tb1.J200107 as tb1_J200107"
        SQLtxt += ",tb1.J200108 as tb1_J200108"
        SQLtxt += ",tb1.J200109 as tb1_J200109"
        SQLtxt += ",tb1.J200201 as tb1_J200201"
        SQLtxt += ",tb1.J200202 as tb1_J200202"
        SQLtxt += ",tb1.J200203 as tb1_J200203"
        SQLtxt += ",tb1.J200204 as tb1_J200204"
        SQLtxt += ",tb1.J200205 as tb1_J200205"
        SQLtxt += ",tb1.J200206 as tb1_J200206"
        SQLtxt += ",tb1.J200207 as tb1_J200207"
        SQLtxt += ",tb1.J200208 as tb1_J200208"
        SQLtxt += ",tb1.J200209 as tb1_J200209"
        SQLtxt += ",tb1.J200301 as tb1_J200301"
        SQLtxt += ",tb1.J200302 as tb1_J200302"
        SQLtxt += ",tb1.J200303 as tb1_J200303"
        SQLtxt += ",tb1.J200304 as tb1_J200304"
        SQLtxt += ",tb1.J200305 as tb1_J200305"
        SQLtxt += ",tb1.J200306 as tb1_J200306"
        SQLtxt += ",tb1.J200307 as tb1_J200307"
        SQLtxt += ",tb1.J200308 as tb1_J200308"
        SQLtxt += ",tb1.J200309 as tb1_J200309"
        SQLtxt += ",tb1.J200401 as tb1_J200401"
        SQLtxt += ",tb1.J200402 as tb1_J200402"
        SQLtxt += ",tb1.J200403 as tb1_J200403"
        SQLtxt += ",tb1.J200404 as tb1_J200404"
        SQLtxt += ",tb1.J200405 as tb1_J200405"
        SQLtxt += ",tb1.J200406 as tb1_J200406"
        SQLtxt += ",tb1.J200407 as tb1_J200407"
        SQLtxt += ",tb1.J200408 as tb1_J200408"
        SQLtxt += ",tb1.J200409 as tb1_J200409"
        SQLtxt += ",tb1.J204001 as tb1_J204001"
        SQLtxt += ",tb1.J204002 as tb1_J204002"
        SQLtxt += ",tb1.J204003 as tb1_J204003"
        SQLtxt += ",tb1.J204004 as tb1_J204004"
        SQLtxt += ",tb1.J204005 as tb1_J204005"
        SQLtxt += ",tb1.J204006 as tb1_J204006"
        SQLtxt += ",tb1.J204007 as tb1_J204007"
        SQLtxt += ",tb1.J204008 as tb1_J204008"
        SQLtxt += ",tb1.J204009 as tb1_J204009"
        SQLtxt += ",tb1.J204101 as tb1_J204101"
        SQLtxt += ",tb1.J204102 as tb1_J204102"
        SQLtxt += ",tb1.J204103 as tb1_J204103"
        SQLtxt += ",tb1.J204104 as tb1_J204104"
        SQLtxt += ",tb1.J204105 as tb1_J204105"
        SQLtxt += ",tb1.J204106 as tb1_J204106"
        SQLtxt += ",tb1.J204107 as tb1_J204107"
        SQLtxt += ",tb1.J204108 as tb1_J204108"
        SQLtxt += ",tb1.J204109 as tb1_J204109"
        SQLtxt += ",tb1.J204401 as tb1_J204401"
        SQLtxt += ",tb1.J204402 as tb1_J204402"
        SQLtxt += ",tb1.J204403 as tb1_J204403"
        SQLtxt += ",tb1.J204404 as tb1_J204404"
        SQLtxt += ",tb1.J204405 as tb1_J204405"
        SQLtxt += ",tb1.J204406 as tb1_J204406"
        SQLtxt += ",tb1.J204407 as tb1_J204407"
        SQLtxt += ",tb1.J204408 as tb1_J204408"
        SQLtxt += ",tb1.J204409 as tb1_J204409"
        SQLtxt += ",tb1.J204501 as tb1_J204501"
        SQLtxt += ",tb1.J204502 as tb1_J204502"
        SQLtxt += ",tb1.J204503 as tb1_J204503"
        SQLtxt += ",tb1.J204504 as tb1_J204504"
        SQLtxt += ",tb1.J204505 as tb1_J204505"
        SQLtxt += ",tb1.J204506 as tb1_J204506"
        SQLtxt += ",tb1.J204507 as tb1_J204507"
        SQLtxt += ",tb1.J204508 as tb1_J204508"
        SQLtxt += ",tb1.J204509 as tb1_J204509"
        SQLtxt += ",tb1.J234101 as tb1_J234101"
        SQLtxt += ",tb1.J234102 as tb1_J234102"
        SQLtxt += ",tb1.J234103 as tb1_J234103"
        SQLtxt += ",tb1.J234104 as tb1_J234104"
        SQLtxt += ",tb1.J234105 as tb1_J234105"
        SQLtxt += ",tb1.J234106 as tb1_J234106"
        SQLtxt += ",tb1.J234107 as tb1_J234107"
        SQLtxt += ",tb1.J234108 as tb1_J234108"
        SQLtxt += ",tb1.J234109 as tb1_J234109"
        SQLtxt += ",tb1.J234501 as tb1_J234501"
        SQLtxt += ",tb1.J234502 as tb1_J234502"
        SQLtxt += ",tb1.J234503 as tb1_J234503"
        SQLtxt += ",tb1.J234504 as tb1_J234504"
        SQLtxt += ",tb1.J234505 as tb1_J234505"
        SQLtxt += ",tb1.J234506 as tb1_J234506"
        SQLtxt += ",tb1.J234507 as tb1_J234507"
        SQLtxt += ",tb1.J234508 as tb1_J234508"
        SQLtxt += ",tb1.J234509 as tb1_J234509"
        SQLtxt += ",tb1.J264101 as tb1_J264101"
        SQLtxt += ",tb1.J264102 as tb1_J264102"
        SQLtxt += ",tb1.J264103 as tb1_J264103"
        SQLtxt += ",tb1.J264104 as tb1_J264104"
        SQLtxt += ",tb1.J264105 as tb1_J264105"
        SQLtxt += ",tb1.J264106 as tb1_J264106"
        SQLtxt += ",tb1.J264107 as tb1_J264107"
        SQLtxt += ",tb1.J264108 as tb1_J264108"
        SQLtxt += ",tb1.J264109 as tb1_J264109"
        SQLtxt += ",tb1.J264501 as tb1_J264501"
        SQLtxt += ",tb1.J264502 as tb1_J264502"
        SQLtxt += ",tb1.J264503 as tb1_J264503"
        SQLtxt += ",tb1.J264504 as tb1_J264504"
        SQLtxt += ",tb1.J264505 as tb1_J264505"
        SQLtxt += ",tb1.J264506 as tb1_J264506"
        SQLtxt += ",tb1.J264507 as tb1_J264507"
        SQLtxt += ",tb1.J264508 as tb1_J264508"
        SQLtxt += ",tb1.J264509 as tb1_J264509"

        SQLtxt += ",tb2.DIV as tb2_DIV"
        SQLtxt += ",tb2.J0001 as tb2_J0001"
        SQLtxt += ",tb2.J0002 as tb2_J0002"
        SQLtxt += ",tb2.J0003 as tb2_J0003"
        SQLtxt += ",tb2.J0004 as tb2_J0004"
        SQLtxt += ",tb2.J0040 as tb2_J0040"
        SQLtxt += ",tb2.J0041 as tb2_J0041"
        SQLtxt += ",tb2.J0044 as tb2_J0044"
        SQLtxt += ",tb2.J0341 as tb2_J0341"
        SQLtxt += ",tb2.J0641 as tb2_J0641"
        SQLtxt += " from JISY07011 as tb1"
        SQLtxt += " inner join JISY07WK as tb2 on tb1.NENDO =  tb2.NENDO and tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD"
        ' gikbn1 picks the scope. With 0, only the single insurer in InsurerNumber is read, and
        ' with 1, every insurer of the prefecture whose 保険者マスタ SEL is 1 is read. Any other value
        ' makes both branches false, so no rows are selected. An insurer missing from 保険者マスタ
        ' yields a NULL comparison, which excludes it.
        SQLtxt += "  where tb1.NENDO =  '" & FiscalYear & "' "
        SQLtxt += " and  tb1.TCD =  " & PrefectureNumber.ToString & " "
        SQLtxt += " and  ((tb1.HCD =  " & InsurerNumber.ToString & " "
        SQLtxt += " and   " & gikbn1.ToString & " = 0) "
        SQLtxt += " or ( (select SEL from 保険者マスタ where "
        SQLtxt += " TCD = tb1.TCD "
        SQLtxt += " and  HCD = tb1.HCD) "
        SQLtxt += " = 1 "
        SQLtxt += " and   " & gikbn1.ToString & "= 1)) "
        SQLtxt += " and  tb1.NENDO = tb2.NENDO "
        SQLtxt += " and  tb1.TCD = tb2.TCD "
        SQLtxt += " and  tb1.HCD = tb2.HCD "
        ' Only JISY07WK divisions 10 through 18 are taken, matching the nine column suffixes 01 to
        ' 09 produced in the loop.
        SQLtxt += " and  tb2.DIV >= 10 "
        SQLtxt += " and  tb2.DIV <= 18 "
        SQLtxt += " and  tb1.DIV = 07"
        Try
            dr = _database.ExecuteSql2(SQLtxt)
            If dr.HasRows = True Then
                Do While dr.Read
                    Dim WK_4 As Decimal = dr.Item("tb2_J0041")       '実数
                    ' The rate is rounded to four decimal places once, and that rounded value is
                    ' both stored and used in all three products, so the stored rate and the
                    ' products agree.
                    Dim WK_E As Decimal = _common.Round(dr.Item("tb2_J0044"), 4, enmRoundType.ROUND_OFF)        '保険料率
                    Dim WK_7 As Decimal = dr.Item("tb2_J0341")       '標準報酬額
                    Dim WK_C As Decimal = dr.Item("tb2_J0641")       '標準賞与額
                    SQLtxt = "UPDATE JISY07011 SET "
                    ' The key columns are rewritten with the values just read, so they keep their
                    ' current contents. Text columns go through QuoteLiteral, while numeric ones
                    ' are inserted as read.
                    SQLtxt += " NENDO =  '" & QuoteLiteral(dr.Item("tb1_NENDO")) & "'"
                    SQLtxt += ",TCD =  " & dr.Item("tb1_TCD")
                    SQLtxt += ",HCD =  " & dr.Item("tb1_HCD")
                    SQLtxt += ",DIV =  " & dr.Item("tb1_DIV")
                    SQLtxt += ",CHKKEY =  '" & QuoteLiteral(dr.Item("tb1_CHKKEY")) & "'"
                    ' Maps the division to a two-digit column suffix. For example, DIV 12 gives J
                    ' = 3, formatted "03", so this pass writes J200103, J204103, J234503 and so
                    ' on.
                    Dim J As Integer = dr.Item("tb2_DIV") - 9
                    SQLtxt += ",J2001" & J.ToString("d2") & "='" & QuoteLiteral(dr.Item("tb2_J0001")) & "'"
                    SQLtxt += ",J2002" & J.ToString("d2") & "='" & QuoteLiteral(dr.Item("tb2_J0002")) & "'"
                    SQLtxt += ",J2003" & J.ToString("d2") & "='" & QuoteLiteral(dr.Item("tb2_J0003")) & "'"
                    SQLtxt += ",J2004" & J.ToString("d2") & "='" & QuoteLiteral(dr.Item("tb2_J0004")) & "'"
                    SQLtxt += ",J2040" & J.ToString("d2") & "='" & QuoteLiteral(dr.Item("tb2_J0040")) & "'"
                    SQLtxt += ",J2041" & J.ToString("d2") & "=" & WK_4
                    SQLtxt += ",J2044" & J.ToString("d2") & "=" & WK_E
                    ' Each amount is multiplied by the rounded rate and rounded with ROUND_DOWN to
                    ' zero decimals. For example, J0041 = 1000 and a rate of 0.0877 give 87.7
                    ' before rounding into J2045 of the same suffix. The same pattern pairs J0341
                    ' with J2345 and J0641 with J2645.
                    SQLtxt += ",J2045" & J.ToString("d2") & "=" & _common.Round(WK_4 * WK_E, 0, enmRoundType.ROUND_DOWN)
                    SQLtxt += ",J2341" & J.ToString("d2") & "=" & WK_7
                    SQLtxt += ",J2345" & J.ToString("d2") & "=" & _common.Round(WK_7 * WK_E, 0, enmRoundType.ROUND_DOWN)
                    SQLtxt += ",J2641" & J.ToString("d2") & "=" & WK_C
                    SQLtxt += ",J2645" & J.ToString("d2") & "=" & _common.Round(WK_C * WK_E, 0, enmRoundType.ROUND_DOWN)
                    ' PKSEQ pins the update to the one JISY07011 row of the current pair.
                    SQLtxt += " where PKSEQ = " & dr.Item("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(SQLtxt)
                Loop
            End If
            Return True
        Catch ex As Exception
            Throw New Exception("J060112Z更23 " & ex.Message, ex)
        Finally
            ' The reader is disposed on every exit, including the rethrow path.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Sets the SEL flag on each division-7 JISY07011 row of an insurer numbered 300 to 887, using
    ''' the same gikbn1 scoping as J060112Z更23. Rows outside that number range keep whatever SEL
    ''' they already had. Returns True after all rows are processed and wraps any failure with the
    ''' method name.
    ''' </summary>
    Public Function J060112Z更24(ByVal gikbn1 As Integer) As Boolean
        Dim dr As Odbc.OdbcDataReader = Nothing
        Dim result As Boolean = False
        Dim SQLtxt As String = "select "
        SQLtxt += " tb1.PKSEQ as tb1_PKSEQ"
        SQLtxt += ",tb1.NENDO as tb1_NENDO"
        SQLtxt += ",tb1.TCD as tb1_TCD"
        SQLtxt += ",tb1.HCD as tb1_HCD"
        SQLtxt += ",tb1.SEL as tb1_SEL"
        SQLtxt += " from JISY07011 as tb1"
        SQLtxt += "  where tb1.NENDO =  '" & FiscalYear & "' "
        SQLtxt += " and  tb1.TCD =  " & PrefectureNumber.ToString & " "
        SQLtxt += " and  ((tb1.HCD =  " & InsurerNumber.ToString & " "
        SQLtxt += " and   " & gikbn1.ToString & " = 0) "
        SQLtxt += " or ( (select SEL from 保険者マスタ where "
        SQLtxt += " TCD = tb1.TCD "
        SQLtxt += " and  HCD = tb1.HCD) "
        SQLtxt += " = 1 "
        SQLtxt += " and   " & gikbn1.ToString & "= 1)) "
        SQLtxt += " and  tb1.HCD between 300 and 887 "
        SQLtxt += " and  tb1.DIV = 07 "
        Try
            dr = _database.ExecuteSql2(SQLtxt)
            If dr.HasRows = True Then
                Do While dr.Read
                    '数量を取得
                    Dim WK_suryo As Decimal = Refer2("JISY07WK", "count(NENDO) as cnt", "NENDO = '" & QuoteLiteral(dr.Item("tb1_NENDO")) & "' And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD"), "")
                    SQLtxt = "UPDATE JISY07011 SET "
                    ' Fewer than 10 matching rows marks the row with 1, otherwise 0. A count of 9
                    ' gives SEL = 1, and 10 gives SEL = 0. With no matching rows, COUNT yields 0,
                    ' so the row is marked 1.
                    SQLtxt += " SEL =  " & If(WK_suryo < 10, 1, 0)
                    SQLtxt += " where PKSEQ = " & dr.Item("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(SQLtxt)
                Loop
            End If
            Return True
        Catch ex As Exception
            Throw New Exception("J060112Z更24 " & ex.Message, ex)
        Finally
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Deletes every JISY07011 row of the fiscal year and prefecture whose SEL is 1, across all
    ''' insurers and divisions and regardless of gikbn1, which removes the rows flagged by
    ''' J060112Z更24. Returns True on success. A failure is rethrown with the method name, so False
    ''' is never returned.
    ''' </summary>
    Public Function J060112Z更25(ByVal gikbn1 As Integer) As Boolean
        Dim result As Boolean = False
        Dim SQLtxt As String = " " & " Delete From JISY07011 as tb1 "
        SQLtxt += "  where tb1.NENDO ='" & FiscalYear & "' and tb1.TCD = " & PrefectureNumber & " and tb1.SEL = 1"

        Try
            _database.ExecuteSql(SQLtxt)
            result = True
        Catch ex As Exception
            Throw New Exception("J060112Z更25 " & ex.Message, ex)
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Converts the value to text and doubles each single quote, so it's becomes it''s. This keeps
    ''' the value inside the surrounding quoted literal of the SQL being built.
    ''' </summary>
    Private Function QuoteLiteral(ByVal value As Object) As String
        Return ("" & value).Replace("'", "''")
    End Function

End Class
