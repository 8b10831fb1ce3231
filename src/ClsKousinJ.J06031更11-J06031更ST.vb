' Builds the JISY07WK work table for one fiscal year and prefecture, then ranks its rows.
' J06031更11 empties JISY07WK and selects qualifying rows from JISY08F121. For each row it sums
' J0011-J0014 over four sources: the row itself and its DIV+30 partner in JISY08F121, plus the
' same DIV and DIV+30 in JISY09F11. It prices that count with J0017 and inserts one JISY07WK row.
' J06031更ST must run afterwards; it walks JISY07WK per TCD/HCD group in descending J0041 order and
' overwrites each row's DIV with its 1-based rank.
Partial Public Class ClsKousinJ

    'J06031更11 外来支払基金振替データ２次Ⅱ保険者集計  外来.J0011-入院.J0014
    Public Function J06031更11(ByVal gikbn1 As Integer) As Boolean
        Dim reader As Odbc.OdbcDataReader = Nothing
        Dim bRtn As Boolean = False
        ' Clearing first means each run rebuilds the table from scratch rather than appending to
        ' an earlier run's rows.
        _database.ExecuteSql("Delete From JISY07WK")
        Dim strsql As String = "select "
        strsql &= " tb1.NENDO as tb1_NENDO"                        '年度
        strsql &= ",tb1.TUKI as tb1_TUKI"                        '月
        strsql &= ",tb1.TCD as tb1_TCD"                        '都道府県コード
        strsql &= ",tb1.HCD as tb1_HCD"                        '保険者コード
        strsql &= ",tb1.DIV as tb1_DIV"                        '分類コード
        strsql &= ",tb1.CHKKEY as tb1_CHKKEY"
        strsql &= ",tb1.J0001 as tb1_J0001"                        '漢字名称
        strsql &= ",tb1.J0002 as tb1_J0002"                        '漢字名称
        strsql &= ",tb1.J0003 as tb1_J0003"                        '漢字名称
        strsql &= ",tb1.J0004 as tb1_J0004"                        '漢字名称

        strsql &= ",tb1.J0010 as tb1_J0010"                        '審査日
        strsql &= ",tb1.J0011 as tb1_J0011"
        strsql &= ",tb1.J0014 as tb1_J0014"
        strsql &= ",tb1.J0017 as tb1_J0017"                        '単価

        strsql &= " from JISY08F121 as tb1"

        ' With gikbn1 = 0 only InsurerNumber is taken; with gikbn1 = 1 every insurer whose
        ' 保険者マスタ.SEL is 1 is taken. Any other gikbn1 value matches nothing. Only DIV 01 to 30 rows
        ' are read, since DIV+30 addresses the partner row. A row is kept if J0011 is nonzero in
        ' any of the four sources summed below.
        strsql &= "  where tb1.NENDO =  '" & FiscalYear & "' " &
            " and  tb1.TCD =  " & PrefectureNumber.ToString & " " &
            " and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0)" &
            " or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1))" &
            "  and  tb1.J0010<>''" &
            "  and  tb1.HCD between 300 and 887" &
            "  and  tb1.DIV between 01 and 30" &
            "  and  (tb1.J0011<>0" &
            "  or  ( (select J0011 from JISY08F121 where  NENDO = tb1.NENDO  and  TCD = tb1.TCD  and  HCD = tb1.HCD  and  DIV = tb1.DIV+30) <>0)" &
            "  or   (select J0011 from JISY09F11 where  NENDO = tb1.NENDO  and  TCD = tb1.TCD  and  HCD = tb1.HCD  and  DIV = tb1.DIV) <>0" &
            "  or   (select J0011 from JISY09F11 where  NENDO = tb1.NENDO  and  TCD = tb1.TCD  and  HCD = tb1.HCD  and  DIV = tb1.DIV+30) <>0) "

        Dim b As Decimal
        Dim b1 As Decimal
        Dim b2 As Decimal
        Dim wJ0017 As Decimal
        Dim wTanka As Decimal
        Dim wTanka1 As Decimal
        Dim wTanka2 As Decimal
        Dim sql As String
        Try
            reader = _database.ExecuteSql2(strsql)
            If (reader.HasRows) Then
                Do Until reader.Read = False
                    ' In VB + binds tighter than &, so reader("tb1_DIV") + 30 is added numerically
                    ' before concatenation. For example, DIV 5 builds the condition DIV = 35.
                    b1 = reader("tb1_J0011") - reader("tb1_J0014") + Refer2("JISY08F121", "J0011-J0014", "NENDO = '" & reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader("tb1_TCD") & " And " & "HCD" & " = " & reader("tb1_HCD") & " And " & "DIV" & " = " & reader("tb1_DIV") + 30, "") + 0
                    ' b2 repeats the same J0011-J0014 difference against JISY09F11, for the row's
                    ' own DIV and for DIV+30.
                    b2 = Refer2("JISY09F11", "J0011-J0014", "NENDO = '" & reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader("tb1_TCD") & " And " & "HCD" & " = " & reader("tb1_HCD") & " And " & "DIV" & " = " & reader("tb1_DIV"), "") + Refer2("JISY09F11", "J0011-J0014", "NENDO = '" & reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader("tb1_TCD") & " And " & "HCD" & " = " & reader("tb1_HCD") & " And " & "DIV" & " = " & reader("tb1_DIV") + 30, "") + 0
                    b = b1 + b2
                    wJ0017 = reader("tb1_J0017") + 0

                    ' Each part is rounded down separately before adding. For example, with b1 =
                    ' 1, b2 = 1 and J0017 = 1.5, wTanka is 1 + 1 = 2, not the 3 that rounding b *
                    ' J0017 would give.
                    wTanka1 = _common.Round(b1 * wJ0017, 0, enmRoundType.ROUND_DOWN)
                    wTanka2 = _common.Round(b2 * wJ0017, 0, enmRoundType.ROUND_DOWN)
                    wTanka = wTanka1 + wTanka2

                    sql = "insert into JISY07WK("
                    sql &= "  NENDO"
                    sql &= " ,TUKI"
                    sql &= " ,TCD"
                    sql &= " ,HCD"
                    sql &= " ,DIV"
                    sql &= " ,CHKKEY"
                    sql &= " ,J0001"
                    sql &= " ,J0002"
                    sql &= " ,J0003"
                    sql &= " ,J0004"


                    sql &= " ,J0040"
                    sql &= " ,J0041"          '支払件数
                    sql &= " ,J0042"          '短期掛
                    sql &= " ,J0044"          '単価
                    sql &= " ,J0045"          '金額
                    sql &= ")"
                    sql &= " values("
                    sql &= " '" & reader("tb1_NENDO") & "'"
                    ' A null TUKI is written as SQL null; any other value is quoted.
                    sql &= "," & IIf(IsDBNull(reader("tb1_TUKI")), "null", "'" & reader("tb1_TUKI") & "'")
                    sql &= "," & reader("tb1_TCD").ToString
                    sql &= "," & reader("tb1_HCD").ToString
                    ' The source DIV is copied only provisionally, because J06031更ST later
                    ' overwrites it with a rank.
                    sql &= ",'" & reader("tb1_DIV") & "'"
                    ' Embedded single quotes are doubled so the text stays inside its SQL literal.
                    sql &= ",'" & reader("tb1_CHKKEY").ToString.Replace("'", "''") & "'"
                    sql &= ",'" & reader("tb1_J0001").ToString.Replace("'", "''") & "'"
                    sql &= ",'" & reader("tb1_J0002").ToString.Replace("'", "''") & "'"
                    sql &= ",'" & reader("tb1_J0003").ToString.Replace("'", "''") & "'"
                    sql &= ",'" & reader("tb1_J0004").ToString.Replace("'", "''") & "'"
                    ' The J0010 value is stored in J0040, matching the column order listed above.
                    sql &= ",'" & reader("tb1_J0010").ToString.Replace("'", "''") & "'"

                    ' The combined count b goes into J0041, which J06031更ST sorts on to assign
                    ' ranks.
                    sql &= ",'" & b & "'"                 '件数
                    sql &= ",0"                           '短期掛
                    ' J0044 stores the unit price as read, not the rounded amount.
                    sql &= ",'" & (reader("tb1_J0017") + 0) & "'"      '単価
                    sql &= ",'" & wTanka & "'"            '金額
                    sql &= ");"

                    _database.ExecuteSql(sql)

                Loop
            End If
            ' The method returns True on any run that reaches this line. Every failure is rethrown
            ' with the method name prefixed, so a caller sees an exception rather than False.
            bRtn = True
        Catch ex As Exception
            Throw New Exception("J06031更11 " & ex.Message, ex)
        Finally
            If reader IsNot Nothing Then reader.Dispose()
        End Try
        Return bRtn
    End Function

    'J06031更ST  順位付け
    Public Function J06031更ST() As Boolean
        Dim reader As Odbc.OdbcDataReader = Nothing
        Dim bRtn As Boolean = False
        Dim sql As String
        Dim wHCD As Integer = 0
        Dim wKEY As Integer = 0
        Dim wDIV As Integer = 0
        Dim strsql As String = "select "
        strsql &= " tb1.NENDO as tb1_NENDO"                        '年度
        strsql &= ",tb1.TUKI as tb1_TUKI"
        strsql &= ",tb1.TCD as tb1_TCD"                         '都道府県コード
        strsql &= ",tb1.HCD as tb1_HCD"                         '保険者コード
        strsql &= ",tb1.DIV as tb1_DIV"                        '分類コード
        strsql &= ",tb1.CHKKEY as tb1_CHKKEY"
        strsql &= ",tb1.J0001 as tb1_J0001"                        'マスタ 名称
        strsql &= ",tb1.J0002 as tb1_J0002"
        strsql &= ",tb1.J0003 as tb1_J0003"
        strsql &= ",tb1.J0004 as tb1_J0004"                        'マスタ 名称
        strsql &= ",tb1.J0040 as tb1_J0040"
        strsql &= ",tb1.J0041 as tb1_J0041"          '支払件数
        strsql &= ",tb1.J0042 as tb1_J0042"          '短期掛
        strsql &= ",tb1.J0044 as tb1_J0044"          '単価
        strsql &= ",tb1.J0045 as tb1_J0045"          '金額

        strsql &= " from JISY07WK as tb1"


        ' Ranking depends on rows of one insurer arriving consecutively, largest J0041 first, with
        ' J0001 breaking ties.
        strsql &= " order by tb1.HCD,tb1.J0041 desc,tb1.J0001;"

        Try
            reader = _database.ExecuteSql2(strsql)
            If (reader.HasRows) Then
                Do Until reader.Read = False
                    ' wHCD holds the previous row's TCD and wKEY its HCD. A change in either
                    ' starts a new group at rank 1; otherwise the rank goes up by one. For
                    ' example, three rows for one HCD get DIV 1, 2 and 3.
                    If wHCD <> reader("tb1_TCD") Or wKEY <> reader("tb1_HCD") Then
                        wHCD = reader("tb1_TCD")
                        wKEY = reader("tb1_HCD")
                        wDIV = 1
                    Else
                        wDIV = wDIV + 1
                    End If

                    sql = "UPDATE JISY07WK SET "
                    sql &= " DIV =  " & wDIV
                    ' The row is located by CHKKEY alone, so rows sharing a CHKKEY all receive the
                    ' rank of whichever is processed last.
                    sql &= " where CHKKEY ='" & reader("tb1_CHKKEY").ToString.Replace("'", "''") & "';"
                    _database.ExecuteSql(sql)
                Loop
            End If
            bRtn = True
        Catch ex As Exception
            ' Errors are wrapped with the method name, keeping the original as the inner
            ' exception.
            Throw New Exception("J06031更ST " & ex.Message, ex)
        Finally
            If reader IsNot Nothing Then reader.Dispose()
        End Try
        Return bRtn
    End Function

End Class
