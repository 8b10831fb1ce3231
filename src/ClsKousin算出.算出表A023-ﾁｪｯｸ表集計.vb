Partial Public Class ClsKousin算出

    ''' <summary>
    ''' 算出表A023　集計
    ''' Fills the 算出表A rows that 算出表A01 made for FiscalYear, PrefectureCode and InsurerNumber with
    ''' the figures of the twelve months from FiscalYear, the 支出負担行為月 the calculation tables
    ''' print in their heading. gDIV = 0 fills every division, as in 算出表A00. True or throws.
    ''' </summary>
    Public Function 算出表A023(ByVal gDIV As Integer) As Boolean
        算出表A023 = False
        Try
            Call 算出表集計("算出表A", gDIV, FiscalYear.ToString("yyyy/MM/dd"), DateAdd("m", 11, FiscalYear).ToString("yyyy/MM/dd"), True)
            算出表A023 = True
        Catch ex As Exception
            Throw New Exception("算出表A023 " & ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' 算出表B023　集計
    ''' Same as 算出表A023 for 算出表B, which has no 移送費 row (T511 to T515). 更DIV stays as 算出表B01 set it.
    ''' </summary>
    Public Function 算出表B023(ByVal gDIV As Integer) As Boolean
        算出表B023 = False
        Try
            Call 算出表集計("算出表B", gDIV, FiscalYear.ToString("yyyy/MM/dd"), DateAdd("m", 11, FiscalYear).ToString("yyyy/MM/dd"), False)
            算出表B023 = True
        Catch ex As Exception
            Throw New Exception("算出表B023 " & ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' 算出表C022　集計
    ''' Same as 算出表A023 for 算出表C (実績報告用). Its months run from June of the fiscal year to May of
    ''' the next, the range ﾁｪｯｸ表C画 also sums for the C check figures.
    ''' </summary>
    Public Function 算出表C022(ByVal gDIV As Integer) As Boolean
        算出表C022 = False
        Try
            Call 算出表集計("算出表C", gDIV, FiscalYear.ToString("yyyy") & "/06/01", FiscalYear.AddYears(1).ToString("yyyy") & "/05/01", True)
            算出表C022 = True
        Catch ex As Exception
            Throw New Exception("算出表C022 " & ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Writes into pTable, for each division, the sums over the months gS_TUKI to gE_TUKI of the
    ''' monthly tables. In a row of five the columns are 1 費用額, 2 保険者負担, 3 一部負担, 4 他法負担 and
    ''' 5 件数; a row of four has the first four.
    ''' </summary>
    Private Sub 算出表集計(ByVal pTable As String, ByVal gDIV As Integer, ByVal gS_TUKI As String, ByVal gE_TUKI As String, ByVal p移送費 As Boolean)
        Dim 項目 As New List(Of String())
        Dim r As Integer
        Dim c As Integer

        '保険給付（件数,日数,費用額,保険者負担,一部負担,他法負担 の順）
        ' Rows 1 to 11 are 計 (T5x), 事業 NO 1 to 9 (T6x to T14x) and 一般 (T15x): row r reads group r + 4.
        For r = 1 To 11
            For c = 1 To 5
                項目.Add({"T" & r & c, "T" & (r + 4) & If(c = 5, 1, c + 2)})
            Next
        Next
        ' Rows 21 to 31 are the 入院時食事療養費 rows: 計 (T26x), 事業 NO 1 to 9 (T16x to T24x), 一般 (T25x).
        For r = 21 To 31
            For c = 1 To 4
                項目.Add({"T" & r & c, "T" & If(r = 21, 26, r - 6) & (c + 2)})
            Next
        Next
        Call 算出表更新(pTable, "保険給付", 項目, gDIV, gS_TUKI, gE_TUKI)

        '療養費（RK271～RK275 = 件数,費用額,保険者負担,一部負担,他法負担）
        項目.Clear()
        For c = 1 To 5
            項目.Add({"T41" & c, "RK27" & If(c = 5, 1, c + 1)})
        Next
        Call 算出表更新(pTable, "秋田療養費", 項目, gDIV, gS_TUKI, gE_TUKI)

        '移送費（IK31～IK35 は療養費と同じ並び）
        If p移送費 Then
            項目.Clear()
            For c = 1 To 5
                項目.Add({"T51" & c, "IK3" & If(c = 5, 1, c + 1)})
            Next
            Call 算出表更新(pTable, "秋田移送費", 項目, gDIV, gS_TUKI, gE_TUKI)
        End If

        '食事差額（事業 NO n が Tn1 件数, Tn4 保険者負担, Tn5 一部負担, Tn6 他法負担）
        ' Rows 61 to 69 are 事業 NO 1 to 9; their columns are 件数, 保険者負担, 一部負担 and 他法負担.
        項目.Clear()
        For r = 1 To 9
            For c = 1 To 4
                項目.Add({"T6" & r & c, "T" & r & If(c = 1, 1, c + 2)})
            Next
        Next
        Call 算出表更新(pTable, "食事差額", 項目, gDIV, gS_TUKI, gE_TUKI)
    End Sub

    ''' <summary>
    ''' One UPDATE of pTable from the per-division sums of pSource. Each item is {pTable column,
    ''' pSource column}. A division with no month in the range keeps the zeros 算出表x01 wrote.
    ''' </summary>
    Private Sub 算出表更新(ByVal pTable As String, ByVal pSource As String, ByVal p項目 As List(Of String()), ByVal gDIV As Integer, ByVal gS_TUKI As String, ByVal gE_TUKI As String)
        Dim StrSql As String = "UPDATE " & pTable & " as tb1 SET "
        Dim StrSel As String = "select tb2.DIV"
        Dim i As Integer

        For i = 0 To p項目.Count - 1
            StrSql &= If(i = 0, " ", ",") & p項目(i)(0) & " = k." & p項目(i)(0)
            StrSel &= ",coalesce(sum(tb2." & p項目(i)(1) & "),0) as " & p項目(i)(0)
        Next
        StrSel &= " from " & pSource & " as tb2"
        StrSel &= " where tb2.TUKI between ? and ?"
        StrSel &= " and tb2.TCD = ? and tb2.HCD = ?"
        StrSel &= " group by tb2.DIV"
        Dim 値 As New List(Of Object) From {CDate(gS_TUKI), CDate(gE_TUKI), PrefectureCode, InsurerNumber}

        StrSql &= " from (" & StrSel & ") as k"
        StrSql &= " where tb1.NENDO = ? and tb1.TCD = ? and tb1.HCD = ? and tb1.DIV = k.DIV"
        値.AddRange({FiscalYear, PrefectureCode, InsurerNumber})
        'gDIV=0は全て
        If gDIV <> 0 Then
            StrSql &= " and tb1.DIV = ?"
            値.Add(gDIV)
        End If
        StrSql &= ";"

        _database.ExecuteSql(StrSql, -1, 値.ToArray)
    End Sub

    ''' <summary>
    ''' ﾁｪｯｸ表A024　集計
    ''' Fills the ﾁｪｯｸ表A row RebuildCheckTable made: the 算出表A figures summed over the divisions,
    ''' under the same item numbers, and ALL_OK. True or throws.
    ''' </summary>
    Public Function ﾁｪｯｸ表A024() As Boolean
        ﾁｪｯｸ表A024 = False
        Try
            Call ﾁｪｯｸ表集計("ﾁｪｯｸ表A", "算出表A", "T11,T12,T21,T22,T31,T32,T41,T42,T51,T52,T53,T55,T63,T65,T73,T75,T83,T85," &
                "T91,T92,T93,T94,T101,T102,T103,T104,T111,T112,T113,T114,T211,T212,T213,T214,T221,T222,T223,T224,T234,T252," &
                "T631,T632,T633,T634", "", True)
            ﾁｪｯｸ表A024 = True
        Catch ex As Exception
            Throw New Exception("ﾁｪｯｸ表A024 " & ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' ﾁｪｯｸ表B023　集計
    ''' Same as ﾁｪｯｸ表A024 for the ﾁｪｯｸ表B row RegenerateCheckTable made, from 算出表B.
    ''' </summary>
    Public Function ﾁｪｯｸ表B023() As Boolean
        ﾁｪｯｸ表B023 = False
        Try
            Call ﾁｪｯｸ表集計("ﾁｪｯｸ表B", "算出表B", "T11,T12,T21,T22,T31,T32,T41,T42,T51,T52,T53,T55,T63,T65,T73,T75,T83,T85," &
                "T91,T92,T93,T94,T101,T102,T103,T104,T111,T112,T113,T114,T252,T631,T632,T633,T634", "", True)
            ﾁｪｯｸ表B023 = True
        Catch ex As Exception
            Throw New Exception("ﾁｪｯｸ表B023 " & ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' ﾁｪｯｸ表C023　集計
    ''' Same as ﾁｪｯｸ表A024 for the ﾁｪｯｸ表C row RegenerateCheckTable2 made, from 算出表C, plus the figures
    ''' ﾁｪｯｸ表C画 shows: ① T901 and ⑤ T907 from 食事差額, ②③⑥⑦ T902, T903, T908 and T909 as saved by
    ''' WriteCheckTableC, their sums T904 and T910, and in T906 and T912 the amount by which ② + ③
    ''' misses ① and ⑥ + ⑦ misses ⑤, by the same rule as the screen's ★不一致★.
    ''' </summary>
    Public Function ﾁｪｯｸ表C023() As Boolean
        ﾁｪｯｸ表C023 = False
        Try
            Dim 期間 As String = " and TUKI between '" & FiscalYear.ToString("yyyy") & "/06/01' and '" & FiscalYear.AddYears(1).ToString("yyyy") & "/05/01'"
            Dim キー As String = "NENDO = '" & FiscalYear & "' and TCD = " & PrefectureCode & " And HCD = " & InsurerNumber & " And DIV = 00"
            Dim N901 As Decimal = Refer2("食事差額", "SUM(T141)", "TCD = " & PrefectureCode & " and HCD = " & InsurerNumber & " and DIV = 2" & 期間, "")
            Dim N902 As Decimal = Refer2("ALL_WK", "SUUJI01", キー, "")
            Dim N903 As Decimal = Refer2("ALL_WK", "SUUJI02", キー, "")
            Dim N907 As Decimal = Refer2("食事差額", "SUM(T141)", "TCD = " & PrefectureCode & " and HCD = " & InsurerNumber & " and DIV = 3" & 期間, "")
            Dim N908 As Decimal = Refer2("ALL_WK", "SUUJI03", キー, "")
            Dim N909 As Decimal = Refer2("ALL_WK", "SUUJI04", キー, "")
            '②＋③　≠　①、⑥＋⑦　≠　⑤（②③、⑥⑦のどちらかが0なら比べない）
            Dim N906 As Decimal = If(N902 <> 0 And N903 <> 0, N901 - (N902 + N903), 0)
            Dim N912 As Decimal = If(N908 <> 0 And N909 <> 0, N907 - (N908 + N909), 0)

            Dim 追加 As String = ",T901 = ?,T902 = ?,T903 = ?,T904 = ?,T906 = ?,T907 = ?,T908 = ?,T909 = ?,T910 = ?,T912 = ?"

            Call ﾁｪｯｸ表集計("ﾁｪｯｸ表C", "算出表C", "T11,T12,T21,T22,T31,T32,T41,T42,T51,T52,T53,T55,T63,T65,T73,T75,T83,T85," &
                "T91,T92,T93,T94,T101,T102,T103,T104,T111,T112,T113,T114,T214,T221,T222,T223,T224,T231,T232,T233,T234," &
                "T241,T242,T243,T244,T251,T252,T253,T254,T261,T262,T263,T264,T271,T272,T273,T274,T281,T282,T283,T284," &
                "T291,T292,T293,T294,T301,T302,T303,T304,T631,T632,T633,T634", 追加, N906 = 0 And N912 = 0,
                N901, N902, N903, N902 + N903, N906, N907, N908, N909, N908 + N909, N912)
            ﾁｪｯｸ表C023 = True
        Catch ex As Exception
            Throw New Exception("ﾁｪｯｸ表C023 " & ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Updates the pTable row for FiscalYear, PrefectureCode and InsurerNumber: each item in p項目
    ''' gets the sum of the same column of pSource over the divisions, p追加 adds further SET items
    ''' (their ? take p追加値),
    ''' and ALL_OK is 1 when pSource has rows for the year, in every one of them each 計 row (T1x,
    ''' T21x) equals the sum of its 事業 rows and 一般 row, and pOK holds; otherwise 0.
    ''' </summary>
    Private Sub ﾁｪｯｸ表集計(ByVal pTable As String, ByVal pSource As String, ByVal p項目 As String, ByVal p追加 As String, ByVal pOK As Boolean, ByVal ParamArray p追加値() As Object)
        Dim キー As String = "NENDO = '" & FiscalYear & "' and TCD = " & PrefectureCode & " and HCD = " & InsurerNumber
        Dim 不一致 As String = ""
        Dim r As Integer
        Dim c As Integer

        For c = 1 To 5
            不一致 &= " or T1" & c & " <> T2" & c
            For r = 3 To 11
                不一致 &= "+T" & r & c
            Next
        Next
        For c = 1 To 4
            不一致 &= " or T21" & c & " <> T22" & c
            For r = 23 To 31
                不一致 &= "+T" & r & c
            Next
        Next
        Dim 件数 As Decimal = Refer2(pSource, "count(*)", キー, "")
        Dim 不一致件数 As Decimal = Refer2(pSource, "count(*)", キー & " and (" & 不一致.Substring(4) & ")", "")

        Dim StrSql As String = "UPDATE " & pTable & " as tb1 SET ALL_OK = ?"
        Dim 値 As New List(Of Object) From {If(件数 > 0 And 不一致件数 = 0 And pOK, 1, 0)}
        Dim StrSel As String = ""
        For Each 項 As String In p項目.Split(","c)
            StrSql &= "," & 項 & " = k." & 項
            StrSel &= If(StrSel = "", "select ", ",") & "coalesce(sum(tb2." & 項 & "),0) as " & 項
        Next
        StrSql &= p追加
        値.AddRange(p追加値)
        StrSql &= " from (" & StrSel & " from " & pSource & " as tb2"
        StrSql &= " where tb2.NENDO = ? and tb2.TCD = ? and tb2.HCD = ?) as k"
        StrSql &= " where tb1.NENDO = ? and tb1.TCD = ? and tb1.HCD = ?;"
        値.AddRange({FiscalYear, PrefectureCode, InsurerNumber, FiscalYear, PrefectureCode, InsurerNumber})

        _database.ExecuteSql(StrSql, -1, 値.ToArray)
    End Sub

End Class
