' Provides shared helpers for a CSV export. They turn dates into Japanese era text through the
' GENGO table, read single values or check that rows exist in the ODBC database through Database,
' and find matching rows across in-memory two-dimensional string tables. Those tables are public
' String(,) fields filled elsewhere; FieldLayouts names each table's columns, and OBJ_SET maps a
' table name to its field so HYOU_SEARCH_FPD can compare rows by named key columns. The query
' helpers build SQL by concatenation, read at most the first returned row, and rethrow errors
' caught in their Try blocks wrapped with a label. FieldLayouts and the arrays involved must be
' populated before HYOU_SEARCH_FPD runs.
Imports System.Data.Odbc

Partial Public Class PelneniaTransferCsvExporter

    ''' <summary>
    ''' Shared connection wrapper used by every query method here: ExecuteSql2 returns an
    ''' OdbcDataReader, and GetSchema returns the column list that Refer uses to decide whether a
    ''' column is numeric.
    ''' </summary>
    Public Database As New OdbcDatabase

    Public OUTCNT As Integer = 0
    Public RecordCount As Long = 0
    Public CheckCount As Integer = 0

    ''' <summary>
    ''' Untyped 101 x 6 layout table. Column 0 holds a table key that OBJ_SET understands, and
    ''' column 1 holds that table's comma-separated column names in array column order.
    ''' HYOU_SEARCH_FPD scans only rows 0 to 70 and uses the first row whose key matches.
    ''' </summary>
    Public FieldLayouts(100, 5)
    Public ALL_WK As String(,) = Nothing    '外部申請書・フォーミングデータ拠出用一時ファイルM
    Public GETUC02_AK As String(,) = Nothing    '窓口負担M_auto
    Public GETUC03_AK As String(,) = Nothing    '付加給付M_auto
    Public GETUC04_AK As String(,) = Nothing    '保険外併用費M_auto
    Public GETUC05_AK As String(,) = Nothing    '移送費M_auto
    Public GETUC0_AK As String(,) = Nothing     '請求書
    ''' <summary>
    ''' Reached by HYOU_SEARCH_FPD under the key "SRTWK"; its layout names are rewritten there
    ''' before key columns are matched.
    ''' </summary>
    Public SortWork As String(,) = Nothing
    Public SortWorkDisplay As String(,) = Nothing

    Public TfpdData As String(,) = Nothing      '拠出金報告データファイル
    Public 中区分M As String(,) = Nothing
    Public 中小区分M As String(,) = Nothing
    Public 事業M As String(,) = Nothing
    Public 保険給付 As String(,) = Nothing
    Public 保険者マスタ As String(,) = Nothing
    Public 分解ファイル As String(,) = Nothing
    Public 地単事業名 As String(,) = Nothing
    Public 地単事業設定 As String(,) = Nothing
    Public 地単有無表 As String(,) = Nothing
    Public 地単状況F As String(,) = Nothing
    Public 地単環境 As String(,) = Nothing
    Public 大区分M As String(,) = Nothing
    Public 小区分M As String(,) = Nothing
    Public 徴収金 As String(,) = Nothing
    Public 秋田療養費 As String(,) = Nothing
    Public 秋田移送費 As String(,) = Nothing

    Public 算出表A As String(,) = Nothing
    Public 算出表B As String(,) = Nothing
    Public 算出表C As String(,) = Nothing
    Public TableYBreakdownF As String(,) = Nothing
    Public 退職振替 As String(,) = Nothing

    Public 附表分解F As String(,) = Nothing '-----20221018
    Public 食事差額 As String(,) = Nothing '-----20221018
    Public 高介合算 As String(,) = Nothing '-----20221018
    Public 高額療養 As String(,) = Nothing '-----20221021
    Public CheckTableA As String(,) = Nothing '-----20221021
    Public CheckTableB As String(,) = Nothing '-----20221021
    Public CheckTableC As String(,) = Nothing '-----20221021

    ''' <summary>
    ''' Parses pDate, shifts it by KAZU units chosen by pYM ("Y" years, "M" months, "D" days), and
    ''' returns DateTime.ToString() in the current culture's default format. Any other pYM returns
    ''' the reparsed date unshifted. KAZU must convert with CInt and may be negative.
    ''' </summary>
    Public Function HIdukeWA(ByVal pDate As String, ByVal KAZU As String, ByVal pYM As String) As String
        Dim result As String = pDate
        Try
            ' An empty input is returned as-is rather than being passed to DateTime.Parse, which
            ' would throw.
            If pDate = "" Then
                Return result
            End If
            ' An 8-character value such as yyyyMMdd gets slashes inserted so that DateTime.Parse
            ' accepts it; other lengths are parsed as given.
            If Len(pDate) = 8 Then
                pDate = Mid(pDate, 1, 4) & "/" & Mid(pDate, 5, 2) & "/" & Mid(pDate, 7, 2)
            End If
            Dim dt As DateTime = DateTime.Parse(pDate)
            If pYM = "Y" Then
                dt = dt.AddYears(CInt(KAZU))
            End If
            ' AddMonths clamps to the last valid day, so adding one month to a 31st that has no
            ' counterpart lands on the last day of the next month.
            If pYM = "M" Then
                dt = dt.AddMonths(CInt(KAZU))
            End If
            If pYM = "D" Then
                dt = dt.AddDays(CInt(KAZU))
            End If
            result = dt.ToString()
            Return result
        Catch ex As Exception
            Throw New Exception("HizukeWa " & ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Returns two spaces, the era name, a space and the two-digit era year for pDate, or an empty
    ''' string when no GENGO row covers the date. The parse on the next line runs outside the Try,
    ''' so a bad date throws unwrapped.
    ''' </summary>
    Public Function GetWareki(ByVal pDate As String) As String
        Dim ret As String = ""
        Dim gengo As String = ""
        Dim year As String
        Dim dateText As String = DateTime.Parse(pDate).ToString("yyyyMMdd")
        Dim reader As OdbcDataReader = Nothing
        Dim sql As String = ""
        ' GENGO's SDATE and EDATE are compared as text against the yyyyMMdd value, so the row
        ' whose start-to-end range contains the date is selected.
        sql = "Select * FROM GENGO Where SDATE <= '" & dateText & "' AND EDATE >= '" & dateText & "';"
        Try
            reader = Database.ExecuteSql2(sql, -1)
            If reader.HasRows Then
                reader.Read()
                gengo = CStr(reader("GENGO"))
                year = CStr(reader("SDATE"))
                year = year.Substring(0, 4)
                ' The era year is the calendar year minus the era's start year plus 1, padded to
                ' two digits. For example, a start year Y0 and a date in year Y0+2 gives "03". The
                ' year comes from the first four characters of the original pDate, so pDate must
                ' begin with a four-digit year.
                year = (Integer.Parse(pDate.Substring(0, 4)) - Integer.Parse(year) + 1).ToString("00")
                ret = "  " & gengo & " " & year
            End If
            reader.Dispose()
            Return ret
        Catch ex As Exception
            Throw New Exception("GetWareki " & ex.Message, ex)
        Finally
            If reader IsNot Nothing Then reader.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Same era lookup as GetWareki, with the month appended right after the year.
    ''' </summary>
    Public Function GetWarekiYM(ByVal pDate As String) As String
        Dim ret As String = ""
        Dim gengo As String = ""
        Dim year As String
        Dim dateText As String = DateTime.Parse(pDate).ToString("yyyyMMdd")
        Dim reader As OdbcDataReader = Nothing
        Dim sql As String = ""
        sql = "Select * FROM GENGO Where SDATE <= '" & dateText & "' AND EDATE >= '" & dateText & "';"
        Try
            reader = Database.ExecuteSql2(sql, -1)
            If reader.HasRows Then
                reader.Read()
                gengo = CStr(reader("GENGO"))
                year = CStr(reader("SDATE"))
                year = year.Substring(0, 4)
                year = (Integer.Parse(pDate.Substring(0, 4)) - Integer.Parse(year) + 1).ToString("00")
                ' The month is read from characters 5 and 6 of the original pDate. This assumes a
                ' separator at index 4, as in yyyy/MM/dd; an 8-digit input without separators
                ' would yield different characters.
                ret = "  " & gengo & " " & year & pDate.Substring(5, 2)
            End If
            Return ret
        Catch ex As Exception
            Throw New Exception("GetWarekiYM " & ex.Message, ex)
        Finally
            If reader IsNot Nothing Then reader.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Fills the template FMT with era parts. After uppercasing, GG becomes the era name, JJ the
    ''' zero-padded era year, and MM and DD the zero-padded month and day. ZM and ZD become the
    ''' month and day right-aligned in two characters with a leading space.
    ''' </summary>
    Public Function GetWareki2(ByVal pDate As String, ByVal FMT As String) As String
        Dim ret As String = ""
        Dim gengo As String = ""
        Dim year As String
        Dim dateText As String = ""
        Dim format As String = ""
        Dim reader As OdbcDataReader = Nothing
        Dim sql As String = ""
        dateText = DateTime.Parse(pDate).ToString("yyyyMMdd")
        ' Uppercasing lets lowercase tokens such as "gg" work. The era name is inserted
        ' afterwards, so it keeps its own case.
        format = FMT.ToUpper()
        sql = "Select * FROM GENGO Where SDATE <= '" & dateText & "' AND EDATE >= '" & dateText & "';"
        Try
            reader = Database.ExecuteSql2(sql, -1)
            If reader.HasRows Then
                reader.Read()
                gengo = CStr(reader("GENGO"))
                year = CStr(reader("SDATE"))
                year = year.Substring(0, 4)
                year = CStr(Integer.Parse(pDate.Substring(0, 4)) - Integer.Parse(year) + 1)
                ret = format
                ret = ret.Replace("GG", gengo)
                ' Val drops leading zeros and ToString("00") restores two digits, so era year 3
                ' becomes "03".
                ret = ret.Replace("JJ", Val(year).ToString("00"))
                ret = ret.Replace("MM", dateText.Substring(4, 2))
                ret = ret.Replace("DD", dateText.Substring(6, 2))
                If format.IndexOf("ZM") >= 0 Then
                    ' Val removes the leading zero, and prefixing a space then keeping the right
                    ' two characters gives " 3" for month 03 and "12" for month 12.
                    Dim month As String = " " & Val(dateText.Substring(4, 2)).ToString()
                    month = Right(month, 2)
                    ret = ret.Replace("ZM", month)
                End If
                If format.IndexOf("ZD") >= 0 Then
                    Dim day As String = " " & Val(dateText.Substring(6, 2)).ToString()
                    day = Right(day, 2)
                    ret = ret.Replace("ZD", day)
                End If
            End If
            Return ret
        Catch ex As Exception
            Throw New Exception("GetWarekiYM2 " & ex.Message, ex)
        Finally
            If reader IsNot Nothing Then reader.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Ignores both arguments and always returns the text "False".
    ''' </summary>
    Public Function DisplayFlag(ByVal SRTWK As String(,), ByVal CNT As Integer) As String
        Return CStr(False)
    End Function

    ''' <summary>
    ''' Returns the index of the first row in table SAKI whose key columns all equal those in row
    ''' MOTO_POS of table MOTO, or -1 if none does. Key names in KEY_ITEM are resolved to column
    ''' positions through each table's FieldLayouts entry.
    ''' </summary>
    Public Function HYOU_SEARCH_FPD(ByVal MOTO As String, ByVal MOTO_POS As Integer, ByVal SAKI As String, ByVal KEY_ITEM As String()) As Integer
        Dim ret As Integer
        Dim i As Integer = 0
        Dim j As Integer = 0
        Dim source As Object = New Object
        Dim target As Object = New Object
        Dim sourcePos As Integer() = Nothing
        Dim targetPos As Integer() = Nothing
        Dim items As String() = Nothing
        Dim sourceIdx As Integer = -1
        Dim targetIdx As Integer = -1
        Dim fields As String = ""
        ret = -1
        Try
            ReDim sourcePos(0)
            ReDim targetPos(0)
            Dim found As String
            For i = 0 To 70
                If FieldLayouts(i, 0) = MOTO Then
                    fields = CStr(FieldLayouts(i, 1))
                    ' For the sort work table, an existing NENDO or TUKI column is first renamed
                    ' with a trailing 1, and the 年度 and 年月 columns then take the names NENDO and
                    ' TUKI. This way, keys named NENDO and TUKI hit those columns. Swapping the
                    ' order would make the renamed columns collide.
                    If MOTO = "SRTWK" Then
                        fields = fields.Replace("NENDO", "NENDO1")
                        fields = fields.Replace("年度", "NENDO")
                        fields = fields.Replace("TUKI", "TUKI1")
                        fields = fields.Replace("年月", "TUKI")
                    End If
                    items = fields.Split(","c)
                    ' A key missing from a layout is skipped, so sourcePos and targetPos list only
                    ' found keys, paired by position. Both layouts must contain the same keys in
                    ' the same relative order for the comparisons to line up.
                    For k As Integer = 0 To KEY_ITEM.Length - 1
                        For j = 0 To items.Length - 1
                            If items(j) = KEY_ITEM(k) Then
                                sourceIdx = sourceIdx + 1
                                ReDim Preserve sourcePos(sourceIdx)
                                sourcePos(sourceIdx) = j
                                Exit For
                            End If
                        Next
                    Next
                    Exit For
                End If
            Next
            For i = 0 To 70
                If FieldLayouts(i, 0) = SAKI Then
                    items = FieldLayouts(i, 1).split(",")
                    For k As Integer = 0 To KEY_ITEM.Length - 1
                        For j = 0 To items.Length - 1
                            If items(j) = KEY_ITEM(k) Then
                                targetIdx = targetIdx + 1
                                ReDim Preserve targetPos(targetIdx)
                                targetPos(targetIdx) = j
                                Exit For
                            End If
                        Next
                    Next
                    Exit For
                End If
            Next
            ' Arrays are fetched late-bound as Object, so the indexing and GetLength calls below
            ' resolve at run time.
            source = OBJ_SET(MOTO)
            target = OBJ_SET(SAKI)
            found = ""
            ' sourceIdx is reused here to hold the matching target row index.
            sourceIdx = -1
            For i = 0 To target.GetLength(0) - 1
                found = ""
                ' If no key was found in the target layout, targetIdx stays -1, this loop never
                ' runs, found stays empty, and the function returns -1.
                For j = 0 To targetIdx
                    ' Any single mismatch abandons the row. found is set only after a comparison
                    ' passes, so a row counts as a match only when every key compared equal.
                    If target(i, targetPos(j)) <> source(MOTO_POS, sourcePos(j)) Then
                        found = ""
                        Exit For
                    End If
                    found = "1"
                    sourceIdx = i
                Next
                If found = "1" Then
                    Exit For
                End If
            Next
            If found = "1" Then
                ret = sourceIdx
            End If
        Catch ex As Exception
            Throw New Exception("HYOU_SEARCH_FPD " & ex.Message, ex)
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' Maps a table key to the array field it names and returns the field's current array
    ''' reference, so the field must be assigned before the call. Keys are matched exactly,
    ''' including the full-width Ｙ and the half-width katakana keys. An unlisted key returns a bare
    ''' Object rather than an array.
    ''' </summary>
    Private Function OBJ_SET(ByVal CNAME As String) As Object
        Dim ret As Object = New Object
        Select Case CNAME
            Case "ALL_WK"
                ret = ALL_WK
            Case "GETUC02_AK"
                ret = GETUC02_AK
            Case "GETUC03_AK"
                ret = GETUC03_AK
            Case "GETUC04_AK"
                ret = GETUC04_AK
            Case "GETUC05_AK"
                ret = GETUC05_AK
            Case "GETUC0_AK"
                ret = GETUC0_AK
            Case "SRTWK"
                ret = SortWork
            Case "SRTWKDSP"
                ret = SortWorkDisplay
            Case "TFPDDATA"
                ret = TfpdData
            Case "中区分M"
                ret = 中区分M
            Case "中小区分M"
                ret = 中小区分M
            Case "事業M"
                ret = 事業M
            Case "保険給付"
                ret = 保険給付
            Case "保険者マスタ"
                ret = 保険者マスタ
            Case "分解ファイル"
                ret = 分解ファイル
            Case "地単事業名"
                ret = 地単事業名
            Case "地単事業設定"
                ret = 地単事業設定
            Case "地単有無表"
                ret = 地単有無表
            Case "地単状況F"
                ret = 地単状況F
            Case "地単環境"
                ret = 地単環境
            Case "大区分M"
                ret = 大区分M
            Case "小区分M"
                ret = 小区分M
            Case "徴収金"
                ret = 徴収金
            Case "秋田療養費"
                ret = 秋田療養費
            Case "秋田移送費"
                ret = 秋田移送費
            Case "算出表A"
                ret = 算出表A
            Case "算出表B"
                ret = 算出表B
            Case "算出表C"
                ret = 算出表C
            Case "表Ｙ分解F"
                ret = TableYBreakdownF
            Case "退職振替"
                ret = 退職振替
            Case "附表分解F"
                ret = 附表分解F
            Case "食事差額"
                ret = 食事差額
            Case "高介合算"
                ret = 高介合算
            Case "高額療養"
                ret = 高額療養
            Case "ﾁｪｯｸ表A"
                ret = CheckTableA
            Case "ﾁｪｯｸ表B"
                ret = CheckTableB
            Case "ﾁｪｯｸ表C"
                ret = CheckTableC
        End Select
        Return ret
    End Function

    ''' <summary>
    ''' Returns the first row's value of column or expression pItem from pTable, optionally filtered
    ''' by pCond, as a string. A null value or an empty result gives "0" for numeric items and ""
    ''' otherwise.
    ''' </summary>
    Public Function Refer(ByVal pTable As String, ByVal pItem As String, Optional ByVal pCond As String = "") As String
        Dim ret As String = ""
        Dim isExpression As Boolean = False
        Dim reader As OdbcDataReader = Nothing
        Dim sql As String = ""
        Dim schema As DataTable = New DataTable
        Dim typeName As String
        Dim isNumeric As Boolean = False
        ' Operators mark pItem as an arithmetic expression, which is then aliased "item" and
        ' treated as numeric. "*" and "/" count only when followed by a space, so "a*b" is not
        ' detected as an expression.
        If pItem.IndexOf("+") >= 0 Or pItem.IndexOf("-") >= 0 Or pItem.IndexOf("* ") >= 0 Or pItem.IndexOf("/ ") >= 0 Then
            isExpression = True
            isNumeric = True
            pItem &= " As item"
        End If
        sql = "SELECT " & pItem & " FROM " & pTable
        If pCond <> "" Then
            sql = sql & " Where " & pCond
        End If
        sql &= ";"
        Try
            If Not isExpression Then
                ' The schema lookup uses the lowercased table name and matches COLUMN_NAME against
                ' the lowercased item. Character, date and time types are text, and any other type
                ' is numeric. If no column matches, isNumeric stays False.
                schema = Database.GetSchema(pTable.ToLower())
                For i As Integer = 0 To schema.Rows.Count - 1
                    If schema.Rows(i)("COLUMN_NAME").ToString() = pItem.ToLower() Then
                        typeName = CStr(schema.Rows(i)("TYPE_NAME"))
                        If typeName.IndexOf("varchar", StringComparison.OrdinalIgnoreCase) >= 0 Or typeName.IndexOf("char", StringComparison.OrdinalIgnoreCase) >= 0 Or typeName.IndexOf("Date", StringComparison.OrdinalIgnoreCase) >= 0 Or typeName.IndexOf("time", StringComparison.OrdinalIgnoreCase) >= 0 Or typeName.IndexOf("timestamp", StringComparison.OrdinalIgnoreCase) >= 0 Then
                            isNumeric = False
                            Exit For
                        End If
                        isNumeric = True
                        Exit For
                    End If
                Next
            End If
            reader = Database.ExecuteSql2(sql, -1)
            If reader.HasRows Then
                reader.Read()
                If isExpression Then
                    ret = GetValue(reader, "item", isNumeric)
                Else
                    ret = GetValue(reader, pItem, isNumeric)
                End If
            ElseIf isNumeric Then
                ret = "0"
            Else
                ret = ""
            End If
            reader.Dispose()
        Catch ex As Exception
            ' Only the label "Refer" is put in the message; the original error is kept as the
            ' inner exception.
            Throw New Exception("Refer", ex)
        Finally
            If reader IsNot Nothing Then reader.Dispose()
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' Returns the first column of the first row as Decimal, or 0 when no row comes back or the
    ''' value is null. Expressions get the same "item" alias as in Refer, but the value is read by
    ''' position.
    ''' </summary>
    Public Function Refer2(ByVal pTable As String, ByVal pItem As String, Optional ByVal pCond As String = "") As Decimal
        Dim ret As Decimal = 0
        Dim reader As OdbcDataReader = Nothing
        Dim sql As String = ""
        If pItem.IndexOf("+") >= 0 Or pItem.IndexOf("-") >= 0 Or pItem.IndexOf("* ") >= 0 Or pItem.IndexOf("/ ") >= 0 Then
            pItem &= " As item"
        End If
        sql = "SELECT " & pItem & " FROM " & pTable
        If pCond <> "" Then
            sql = sql & " Where " & pCond
        End If
        sql &= ";"
        Try
            reader = Database.ExecuteSql2(sql, -1)
            If reader.HasRows Then
                reader.Read()
                ' CDec throws on non-numeric text; the Catch wraps that error with the "Refer2"
                ' label.
                If Not IsDBNull(reader(0)) Then ret = CDec(reader(0))
            End If
            reader.Dispose()
        Catch ex As Exception
            Throw New Exception("Refer2 " & ex.Message, ex)
        Finally
            If reader IsNot Nothing Then reader.Dispose()
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' Reads column strName from the reader's current row as text. GetOrdinal throws if the name is
    ''' not in the result. Nulls map to "0" or "" depending on pNum.
    ''' </summary>
    Public Function GetValue(ByVal myReader As OdbcDataReader, ByVal strName As String, ByVal pNum As Boolean) As String
        Dim ret As String = ""
        Dim ordinal As Integer = 0
        ordinal = myReader.GetOrdinal(strName)
        If myReader.IsDBNull(ordinal) Then
            If pNum Then
                ret = "0"
            Else
                ret = ""
            End If
        Else
            ret = myReader.GetValue(ordinal).ToString()
        End If
        Return ret
    End Function

    ''' <summary>
    ''' Strips trailing commas by walking back from the end to the last non-comma character; for
    ''' example, "a,b,," stops at position 3 and returns "a,b". An empty string returns "". A string
    ''' of only commas keeps its first comma, because the loop ends at position 1 without exiting
    ''' early.
    ''' </summary>
    Private Function TrimTrailingComma(ByVal inSTR As String) As String
        Dim i As Integer = 0
        Dim length As Integer = inSTR.Length
        For i = inSTR.Length To 1 Step -1
            length = i
            If Mid(inSTR, i, 1) <> "," Then
                Exit For
            End If
        Next
        Return Mid(inSTR, 1, length)
    End Function

    ''' <summary>
    ''' With pKbn = 1, returns True when some pItem row equals pData. Any other pKbn inverts this
    ''' and returns True only when no row matches.
    ''' </summary>
    Public Function Exist(ByVal pKbn As Integer, ByVal pData As String, ByVal pTable As String, ByVal pItem As String, Optional ByVal pCond As String = "") As Boolean
        Dim ret As Boolean = False
        Dim reader As OdbcDataReader = Nothing
        Dim sql As String = ""
        ' Single quotes in pData are doubled so that the value stays inside its SQL string
        ' literal. pCond is joined with AND to narrow the match.
        sql = "SELECT " & pItem & " FROM " & pTable & " Where " & pItem & "= '" & Replace(pData, "'", "''") & "'"
        If pCond <> "" Then
            sql = sql & " AND " & pCond
        End If
        sql &= ";"
        Try
            reader = Database.ExecuteSql2(sql, -1)
            If reader.HasRows Then
                reader.Read()
                If pKbn = 1 Then
                    ret = True
                Else
                    ret = False
                End If
            ElseIf pKbn = 1 Then
                ret = False
            Else
                ret = True
            End If
            Return ret
        Catch ex As Exception
            Throw New Exception("Exist1 " & ex.Message, ex)
        Finally
            If reader IsNot Nothing Then reader.Dispose()
        End Try
    End Function
End Class
