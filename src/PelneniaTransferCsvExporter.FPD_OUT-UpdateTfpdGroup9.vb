' Reads a comma-delimited text file of numbers into the two-dimensional SortWork array and writes
' that array's values to the database through Database.ExecuteSql5. SortWork holds one record per
' column (second index) and one field per row (first index). Rows 0–3, 6 and 9 feed the SRTWKDSP
' key, and rows 2, 3, 9, 29 and 30 feed the TFPDDATA key. Row 5 selects records for the group
' updates, and rows 13–22 hold the values converted from file fields 0–9. TFPD読込 appends columns,
' SaveSortWorkSelection marks records as selected in SRTWKDSP, and the nine UpdateTfpdGroup
' methods copy subsets of rows 13–22 into TFPDDATA columns whose names depend on the group. Every
' statement is assembled as text, with EscapeSqlText and ToSqlNumberOrNull formatting the values,
' and each write method returns False without touching the database while SortWork is Nothing.
Imports System.Data.Odbc
Imports System.IO
Partial Public Class PelneniaTransferCsvExporter

    ''' <summary>
    ''' Sets CheckCount back to zero and returns True. Any exception is rethrown with the prefix
    ''' "FPD_OUT " and the original exception kept as the inner exception.
    ''' </summary>
    Public Function FPD_OUT(ByVal g年度 As String, KEN As String, ByVal gPATH As String, ByVal TCD As String, ByVal HCD As String, ByVal FKS As String) As Boolean
        Try
            CheckCount = 0

            Return True

        Catch ex As Exception
            Throw New Exception("FPD_OUT " & ex.Message, ex)
        Finally

        End Try
    End Function

    Public Function ImportFpd(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gPATH As String, ByVal gTCD As String) As Boolean

        ImportFpd = True

        Try

        Catch ex As Exception
            Throw New Exception("FPD_IN " & ex.Message, ex)
        End Try

    End Function

    ''' <summary>
    ''' Formats a value for use inside a quoted SQL string literal by doubling each single quote, so
    ''' a'b becomes a''b. Nothing becomes an empty string, which makes the caller's literal ''.
    ''' </summary>
    Private Shared Function EscapeSqlText(ByVal value As String) As String
        If value Is Nothing Then Return ""
        Return value.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Puts a value into the SQL text unchanged when IsNumeric accepts it, for example "12" stays
    ''' 12. Nothing, an empty string and "abc" all become the bare word NULL, so the caller never
    ''' wraps this result in quotes.
    ''' </summary>
    Private Shared Function ToSqlNumberOrNull(ByVal value As String) As String
        If value IsNot Nothing AndAlso IsNumeric(value) Then Return value
        Return "NULL"
    End Function

    ''' <summary>
    ''' Marks SRTWKDSP rows as selected (SEL = 1), one row per SortWork column. An UPDATE is tried
    ''' first, and an INSERT with the same key runs only when that UPDATE reports no affected rows,
    ''' so repeated calls do not add duplicate key rows. Returns False only when SortWork is
    ''' Nothing. Any database error is rethrown with the prefix "SRTWKOUT ".
    ''' </summary>
    Public Function SaveSortWorkSelection() As Boolean
        Dim WW_INT As Integer
        SaveSortWorkSelection = False

        Try
            If Me.SortWork Is Nothing Then
                SaveSortWorkSelection = False
                Exit Function
            End If

            Dim SQLstring As String = ""
            Dim WW_CNT As Integer

            ' Walks the columns in order and stops at the first column whose row 0 is Nothing or
            ' whose row 1 is empty. Columns after such a gap are never written, even if they hold
            ' data.
            For WW_INT = 0 To Me.SortWork.GetLength(1) - 1
                If Me.SortWork(0, WW_INT) Is Nothing Then Exit For
                ' In Visual Basic, comparing a Nothing string with "" is True, so a Nothing in row
                ' 1 also ends the loop here.
                If Me.SortWork(1, WW_INT) = "" Then Exit For

                'SRTWKDSP更新(選択にする)
                SQLstring = ""
                SQLstring += "UPDATE SRTWKDSP"
                ' The integer 1 is concatenated into the text, giving SET SEL = 1.
                SQLstring += "   SET SEL = " & 1
                SQLstring += " WHERE "

                SQLstring += "   NENDO = '" & EscapeSqlText(Me.SortWork(0, WW_INT)) & "'"
                SQLstring += "     AND TUKI = '" & EscapeSqlText(Me.SortWork(1, WW_INT)) & "'"
                SQLstring += "     AND TCD = '" & EscapeSqlText(Me.SortWork(2, WW_INT)) & "'"
                SQLstring += "     AND HCD = '" & EscapeSqlText(Me.SortWork(3, WW_INT)) & "'"
                ' KIND is always matched against a single blank, and the INSERT below stores the
                ' same blank, so the UPDATE on the next call finds that inserted row.
                SQLstring += "     AND KIND = ' '"
                SQLstring += "     AND YMKIND = '" & EscapeSqlText(Me.SortWork(6, WW_INT)) & "'"
                SQLstring += "     AND DIV = '" & EscapeSqlText(Me.SortWork(9, WW_INT)) & "'"

                ' The return value is treated as the number of rows the UPDATE affected. Zero or a
                ' negative value leads to the INSERT.
                WW_CNT = Database.ExecuteSql5(SQLstring, -1) 'DBの更新、削除、挿入SQLを実行する

                '対象データがない場合はINSERT
                If WW_CNT <= 0 Then
                    'SRTWKDSP登録
                    SQLstring = ""
                    ' The inserted key columns mirror the UPDATE's WHERE clause exactly (rows 0,
                    ' 1, 2, 3, 6 and 9 plus the blank KIND). Any key column added to one statement
                    ' must also be added to the other.
                    SQLstring += "Insert Into SRTWKDSP"
                    SQLstring += "  ("
                    SQLstring += "NENDO"
                    SQLstring += ",TUKI"
                    SQLstring += ",TCD"
                    SQLstring += ",HCD"
                    SQLstring += ",KIND"
                    SQLstring += ",YMKIND"
                    SQLstring += ",DIV"
                    SQLstring += ",SEL"
                    SQLstring += ",年度"
                    SQLstring += ",年月"
                    SQLstring += ") Values  ("
                    SQLstring += "'" & EscapeSqlText(Me.SortWork(0, WW_INT)) & "'"
                    SQLstring += ",'" & EscapeSqlText(Me.SortWork(1, WW_INT)) & "'"
                    SQLstring += ",'" & EscapeSqlText(Me.SortWork(2, WW_INT)) & "'"
                    SQLstring += ",'" & EscapeSqlText(Me.SortWork(3, WW_INT)) & "'"
                    SQLstring += ",' '"
                    SQLstring += ",'" & EscapeSqlText(Me.SortWork(6, WW_INT)) & "'"
                    SQLstring += ",'" & EscapeSqlText(Me.SortWork(9, WW_INT)) & "'"
                    ' A newly inserted row starts as selected, the same state the UPDATE sets on
                    ' an existing row.
                    SQLstring += "," & 1
                    ' 年度 and 年月 come from rows 29 and 30. These are written only on insert, and an
                    ' existing row keeps its stored values.
                    SQLstring += ",'" & EscapeSqlText(Me.SortWork(29, WW_INT)) & "'"
                    SQLstring += ",'" & EscapeSqlText(Me.SortWork(30, WW_INT)) & "'"
                    SQLstring += ")"

                    Database.ExecuteSql5(SQLstring, -1) 'DBの更新、削除、挿入SQLを実行する

                End If
            Next

        Catch ex As Exception
            ' The original exception is kept as the inner exception. Rows already updated or
            ' inserted before the failure stay written, because each statement runs separately.
            Throw New Exception("SRTWKOUT " & ex.Message, ex)
        End Try
        ' Reached only when the loop finishes without an exception.
        SaveSortWorkSelection = True
    End Function

    ''' <summary>
    ''' Appends one SortWork column per line of gFILE, filling rows 13–22 from the first ten fields.
    ''' Returns True when at least one line was read and False when the file does not exist or has
    ''' no data lines. After a True result, RecordCount holds the index of the last record read
    ''' relative to the first column this call added.
    ''' </summary>
    Public Function TFPD読込(ByVal gFILE As String) As Boolean

        TFPD読込 = False
        Try
            ' A missing file returns False before SortWork is touched.
            If Not File.Exists(gFILE) Then
                TFPD読込 = False
                Exit Function
            End If

            Dim WW_tSR As Integer = -1
            Dim WW_tCOUNT As Integer = 0
            ' The file's bytes are decoded with code page 932. Fields are split on commas by
            ' TextFieldParser, which also handles quoted fields.
            Dim WW_ENC As System.Text.Encoding = System.Text.Encoding.GetEncoding(932)
            '=== マイクロソフトVB用テキストファイル読込 ===
            Using WW_tFILE As New Microsoft.VisualBasic.FileIO.TextFieldParser(gFILE, WW_ENC)
                '読込位置の設定（デリミタあり）
                WW_tFILE.TextFieldType = FileIO.FieldType.Delimited

                'デリミタの設定
                WW_tFILE.SetDelimiters(",")
                '=== SRTWK配列拡張 ===
                If Me.SortWork Is Nothing Then
                    ' A new array has 301 rows (0 to 300) and one column, so the first record goes
                    ' into column 0.
                    ReDim Me.SortWork(300, 0)                                      're-dim配列
                    WW_tCOUNT = 0
                Else
                    ' ReDim Preserve can only resize the last dimension, which is why records are
                    ' columns. One column is added ahead of the read loop, and WW_tCOUNT is set to
                    ' its index. For example, an existing length of 4 becomes 5, and the first new
                    ' record lands in column 4. If the file has no data lines, this extra column
                    ' stays with all rows Nothing.
                    ReDim Preserve Me.SortWork(300, Me.SortWork.GetLength(1))   're-dim配列
                    WW_tCOUNT = Me.SortWork.GetLength(1) - 1
                End If

                '=== 読込順にSRTWK配列書き込み ===
                While Not WW_tFILE.EndOfData                                  'ファイル終端までループ
                    Dim WW_LINEstr() As String                                 '１レコード項目配列

                    'データ読込
                    WW_LINEstr = WW_tFILE.ReadFields()

                    'インポイント合わせ
                    Dim WW_LINE() As String
                    ' Declares 501 slots (0 to 500), and the loop fills 0 to 499, so slot 500
                    ' stays Nothing. Fields a line lacks become "", which means a short line still
                    ' yields ten values.
                    ReDim WW_LINE(500)
                    Dim i As Integer
                    For i = 0 To 499
                        If WW_LINEstr.Length - 1 >= i Then
                            ' Commas, single quotes and semicolons are stripped from each field,
                            ' so 1,234 inside a quoted field becomes 1234 before Val reads it.
                            WW_LINE(i) = WW_LINEstr(i).Replace(",", "").Replace("'", "").Replace(";", "")
                        Else
                            WW_LINE(i) = ""
                        End If
                    Next i

                    ' WW_tSR counts records from 0. The first record reuses the column added
                    ' before the loop, and every later record first grows the array by one more
                    ' column.
                    WW_tSR += 1
                    'レコード追加
                    If WW_tSR > 0 Then
                        '現在の配列を１行増やす
                        ReDim Preserve Me.SortWork(300, Me.SortWork.GetLength(1))   're-dim配列
                    End If

                    'クリア
                    For WW_INX As Integer = 0 To Me.SortWork.GetLength(0) - 1
                        ' Every one of the 301 rows of the target column is set to "". Rows not
                        ' filled below, such as the key rows 0–12 and 29–30, therefore stay empty
                        ' rather than Nothing.
                        Me.SortWork(WW_INX, WW_tSR + WW_tCOUNT) = ""
                    Next

                    'Set Data
                    Me.SortWork(13, WW_tSR + WW_tCOUNT) = Val(WW_LINE(0).TrimEnd().Replace("""", ""))
                    Me.SortWork(14, WW_tSR + WW_tCOUNT) = Val(WW_LINE(1).TrimEnd().Replace("""", ""))
                    Me.SortWork(15, WW_tSR + WW_tCOUNT) = Val(WW_LINE(2).TrimEnd().Replace("""", ""))
                    Me.SortWork(16, WW_tSR + WW_tCOUNT) = Val(WW_LINE(3).TrimEnd().Replace("""", ""))
                    Me.SortWork(17, WW_tSR + WW_tCOUNT) = Val(WW_LINE(4).TrimEnd().Replace("""", ""))
                    Me.SortWork(18, WW_tSR + WW_tCOUNT) = Val(WW_LINE(5).TrimEnd().Replace("""", ""))
                    Me.SortWork(19, WW_tSR + WW_tCOUNT) = Val(WW_LINE(6).TrimEnd().Replace("""", ""))
                    Me.SortWork(20, WW_tSR + WW_tCOUNT) = Val(WW_LINE(7).TrimEnd().Replace("""", ""))
                    Me.SortWork(21, WW_tSR + WW_tCOUNT) = Val(WW_LINE(8).TrimEnd().Replace("""", ""))
                    Me.SortWork(22, WW_tSR + WW_tCOUNT) = Val(WW_LINE(9).TrimEnd().Replace("""", ""))

                End While
                '=== ファイル閉じる ===
                WW_tFILE.Close()                                            'ファイルクローズ

            End Using

            ' With no data lines WW_tSR stays -1, so the function returns False and RecordCount
            ' keeps its earlier value.
            If WW_tSR >= 0 Then
                ' RecordCount gets the last zero-based index, not the count. Three lines give
                ' WW_tSR = 2, so RecordCount = 2.
                RecordCount = WW_tSR
                TFPD読込 = True
            End If

            Exit Function

        Catch ex As Exception
            ' Errors from opening or parsing the file are rethrown with the prefix "TFPD読込 " and
            ' the original as the inner exception.
            Throw New Exception("TFPD読込 " & ex.Message, ex)
        Finally
        End Try

    End Function

    ''' <summary>
    ''' Writes rows 13, 14 and 15 into TFPDDATA columns T11, T12 and T13 for every leading SortWork
    ''' column whose row 5 equals one of the five given codes. Groups 2 to 4 follow this same
    ''' pattern with their own column numbers.
    ''' </summary>
    Public Function UpdateTfpdGroup1(ByVal gSEQ1 As String, ByVal gSEQ2 As String, ByVal gSEQ3 As String, ByVal gSEQ4 As String, ByVal gSEQ5 As String) As Boolean
        Dim WW_INT As Integer
        UpdateTfpdGroup1 = False
        Try
            If Me.SortWork Is Nothing Then
                UpdateTfpdGroup1 = False
                Exit Function
            End If

            Dim SQLstring As String = ""

            ' Stops at the first column whose row 0 is Nothing or empty. Columns after that gap
            ' are not examined.
            For WW_INT = 0 To Me.SortWork.GetLength(1) - 1
                If Me.SortWork(0, WW_INT) Is Nothing Then Exit For
                If Me.SortWork(0, WW_INT) = "" Then Exit For
                ' Or evaluates all five comparisons. A code passed as "" matches any column whose
                ' row 5 is empty or Nothing, so leaving a slot blank does not disable it.
                If Me.SortWork(5, WW_INT) = gSEQ1 Or Me.SortWork(5, WW_INT) = gSEQ2 _
                                               Or Me.SortWork(5, WW_INT) = gSEQ3 _
                                               Or Me.SortWork(5, WW_INT) = gSEQ4 _
                                               Or Me.SortWork(5, WW_INT) = gSEQ5 Then

                    ' WW_HEN stays empty, so the first assignment has no leading comma, and each
                    ' later assignment is prefixed with WW_CAMMA to build the comma-separated SET
                    ' list.
                    Dim WW_HEN As String = ""
                    Dim WW_CAMMA As String = ""
                    WW_HEN = ""
                    SQLstring = ""
                    SQLstring += "UPDATE TFPDDATA"
                    SQLstring += "   SET "
                    ' A value that IsNumeric rejects is written as NULL, so an empty row 13 clears
                    ' T11.
                    SQLstring += WW_HEN & "T11 = " & ToSqlNumberOrNull(Me.SortWork(13, WW_INT))
                    WW_CAMMA = ","
                    SQLstring += WW_CAMMA & "T12 = " & ToSqlNumberOrNull(Me.SortWork(14, WW_INT))
                    WW_CAMMA = ","
                    SQLstring += WW_CAMMA & "T13 = " & ToSqlNumberOrNull(Me.SortWork(15, WW_INT))
                    WW_CAMMA = ","

                    ' TFPDDATA is keyed by rows 29 and 30 as quoted text, with rows 2, 3 and 9
                    ' unquoted through ToSqlNumberOrNull. This key differs from the one
                    ' SaveSortWorkSelection uses for SRTWKDSP.
                    SQLstring += " WHERE "
                    SQLstring += " NENDO = '" & EscapeSqlText(Me.SortWork(29, WW_INT)) & "'"
                    SQLstring += " AND TUKI = '" & EscapeSqlText(Me.SortWork(30, WW_INT)) & "'"
                    SQLstring += " AND TCD = " & ToSqlNumberOrNull(Me.SortWork(2, WW_INT))
                    SQLstring += " AND HCD = " & ToSqlNumberOrNull(Me.SortWork(3, WW_INT))
                    SQLstring += " AND DIV = " & ToSqlNumberOrNull(Me.SortWork(9, WW_INT))
                    ' One UPDATE runs per matching column, and the affected-row count is not
                    ' checked. No row is inserted when the key finds nothing.
                    Database.ExecuteSql5(SQLstring, -1) 'DBの更新、削除、挿入SQLを実行する
                End If
            Next

        Catch ex As Exception
            ' The prefix DTFDIS001 identifies this group. The following groups use DTFDIS002
            ' through DTFDIS009.
            Throw New Exception("DTFDIS001 " & ex.Message, ex)
        End Try
        UpdateTfpdGroup1 = True
    End Function

    ''' <summary>
    ''' Same selection and key as group 1, writing rows 13, 14 and 15 into T21, T22 and T23.
    ''' </summary>
    Public Function UpdateTfpdGroup2(ByVal gSEQ1 As String, ByVal gSEQ2 As String, ByVal gSEQ3 As String, ByVal gSEQ4 As String, ByVal gSEQ5 As String) As Boolean
        Dim WW_INT As Integer
        UpdateTfpdGroup2 = False
        Try
            If Me.SortWork Is Nothing Then
                UpdateTfpdGroup2 = False
                Exit Function
            End If

            Dim SQLstring As String = ""

            For WW_INT = 0 To Me.SortWork.GetLength(1) - 1
                If Me.SortWork(0, WW_INT) Is Nothing Then Exit For
                If Me.SortWork(0, WW_INT) = "" Then Exit For
                If Me.SortWork(5, WW_INT) = gSEQ1 Or Me.SortWork(5, WW_INT) = gSEQ2 _
                                               Or Me.SortWork(5, WW_INT) = gSEQ3 _
                                               Or Me.SortWork(5, WW_INT) = gSEQ4 _
                                               Or Me.SortWork(5, WW_INT) = gSEQ5 Then

                    Dim WW_HEN As String = ""
                    Dim WW_CAMMA As String = ""
                    WW_HEN = ""
                    SQLstring = ""
                    SQLstring += "UPDATE TFPDDATA"
                    SQLstring += "   SET "
                    SQLstring += WW_HEN & "T21 = " & ToSqlNumberOrNull(Me.SortWork(13, WW_INT))
                    WW_CAMMA = ","
                    SQLstring += WW_CAMMA & "T22 = " & ToSqlNumberOrNull(Me.SortWork(14, WW_INT))
                    WW_CAMMA = ","
                    SQLstring += WW_CAMMA & "T23 = " & ToSqlNumberOrNull(Me.SortWork(15, WW_INT))
                    WW_CAMMA = ","

                    SQLstring += " WHERE "
                    SQLstring += " NENDO = '" & EscapeSqlText(Me.SortWork(29, WW_INT)) & "'"
                    SQLstring += " AND TUKI = '" & EscapeSqlText(Me.SortWork(30, WW_INT)) & "'"
                    SQLstring += " AND TCD = " & ToSqlNumberOrNull(Me.SortWork(2, WW_INT))
                    SQLstring += " AND HCD = " & ToSqlNumberOrNull(Me.SortWork(3, WW_INT))
                    SQLstring += " AND DIV = " & ToSqlNumberOrNull(Me.SortWork(9, WW_INT))
                    Database.ExecuteSql5(SQLstring, -1) 'DBの更新、削除、挿入SQLを実行する
                End If
            Next

        Catch ex As Exception
            Throw New Exception("DTFDIS002 " & ex.Message, ex)
        End Try
        UpdateTfpdGroup2 = True
    End Function


    ''' <summary>
    ''' Same selection and key as group 1, writing rows 13, 14 and 15 into T31, T32 and T33.
    ''' </summary>
    Public Function UpdateTfpdGroup3(ByVal gSEQ1 As String, ByVal gSEQ2 As String, ByVal gSEQ3 As String, ByVal gSEQ4 As String, ByVal gSEQ5 As String) As Boolean
        Dim WW_INT As Integer
        UpdateTfpdGroup3 = False
        Try
            If Me.SortWork Is Nothing Then
                UpdateTfpdGroup3 = False
                Exit Function
            End If

            Dim SQLstring As String = ""

            For WW_INT = 0 To Me.SortWork.GetLength(1) - 1
                If Me.SortWork(0, WW_INT) Is Nothing Then Exit For
                If Me.SortWork(0, WW_INT) = "" Then Exit For
                If Me.SortWork(5, WW_INT) = gSEQ1 Or Me.SortWork(5, WW_INT) = gSEQ2 _
                                               Or Me.SortWork(5, WW_INT) = gSEQ3 _
                                               Or Me.SortWork(5, WW_INT) = gSEQ4 _
                                               Or Me.SortWork(5, WW_INT) = gSEQ5 Then

                    Dim WW_HEN As String = ""
                    Dim WW_CAMMA As String = ""
                    WW_HEN = ""
                    SQLstring = ""
                    SQLstring += "UPDATE TFPDDATA"
                    SQLstring += "   SET "
                    SQLstring += WW_HEN & "T31 = " & ToSqlNumberOrNull(Me.SortWork(13, WW_INT))
                    WW_CAMMA = ","
                    SQLstring += WW_CAMMA & "T32 = " & ToSqlNumberOrNull(Me.SortWork(14, WW_INT))
                    WW_CAMMA = ","
                    SQLstring += WW_CAMMA & "T33 = " & ToSqlNumberOrNull(Me.SortWork(15, WW_INT))
                    WW_CAMMA = ","

                    SQLstring += " WHERE "
                    SQLstring += " NENDO = '" & EscapeSqlText(Me.SortWork(29, WW_INT)) & "'"
                    SQLstring += " AND TUKI = '" & EscapeSqlText(Me.SortWork(30, WW_INT)) & "'"
                    SQLstring += " AND TCD = " & ToSqlNumberOrNull(Me.SortWork(2, WW_INT))
                    SQLstring += " AND HCD = " & ToSqlNumberOrNull(Me.SortWork(3, WW_INT))
                    SQLstring += " AND DIV = " & ToSqlNumberOrNull(Me.SortWork(9, WW_INT))
                    Database.ExecuteSql5(SQLstring, -1) 'DBの更新、削除、挿入SQLを実行する
                End If
            Next

        Catch ex As Exception
            Throw New Exception("DTFDIS003 " & ex.Message, ex)
        End Try
        UpdateTfpdGroup3 = True
    End Function

    ''' <summary>
    ''' Same selection and key as group 1, writing rows 13, 14 and 15 into T41, T42 and T43.
    ''' </summary>
    Public Function UpdateTfpdGroup4(ByVal gSEQ1 As String, ByVal gSEQ2 As String, ByVal gSEQ3 As String, ByVal gSEQ4 As String, ByVal gSEQ5 As String) As Boolean
        Dim WW_INT As Integer
        UpdateTfpdGroup4 = False
        Try
            If Me.SortWork Is Nothing Then
                UpdateTfpdGroup4 = False
                Exit Function
            End If

            Dim SQLstring As String = ""

            For WW_INT = 0 To Me.SortWork.GetLength(1) - 1
                If Me.SortWork(0, WW_INT) Is Nothing Then Exit For
                If Me.SortWork(0, WW_INT) = "" Then Exit For
                If Me.SortWork(5, WW_INT) = gSEQ1 Or Me.SortWork(5, WW_INT) = gSEQ2 _
                                               Or Me.SortWork(5, WW_INT) = gSEQ3 _
                                               Or Me.SortWork(5, WW_INT) = gSEQ4 _
                                               Or Me.SortWork(5, WW_INT) = gSEQ5 Then

                    Dim WW_HEN As String = ""
                    Dim WW_CAMMA As String = ""
                    WW_HEN = ""
                    SQLstring = ""
                    SQLstring += "UPDATE TFPDDATA"
                    SQLstring += "   SET "
                    SQLstring += WW_HEN & "T41 = " & ToSqlNumberOrNull(Me.SortWork(13, WW_INT))
                    WW_CAMMA = ","
                    SQLstring += WW_CAMMA & "T42 = " & ToSqlNumberOrNull(Me.SortWork(14, WW_INT))
                    WW_CAMMA = ","
                    SQLstring += WW_CAMMA & "T43 = " & ToSqlNumberOrNull(Me.SortWork(15, WW_INT))
                    WW_CAMMA = ","

                    SQLstring += " WHERE "
                    SQLstring += " NENDO = '" & EscapeSqlText(Me.SortWork(29, WW_INT)) & "'"
                    SQLstring += " AND TUKI = '" & EscapeSqlText(Me.SortWork(30, WW_INT)) & "'"
                    SQLstring += " AND TCD = " & ToSqlNumberOrNull(Me.SortWork(2, WW_INT))
                    SQLstring += " AND HCD = " & ToSqlNumberOrNull(Me.SortWork(3, WW_INT))
                    SQLstring += " AND DIV = " & ToSqlNumberOrNull(Me.SortWork(9, WW_INT))
                    Database.ExecuteSql5(SQLstring, -1) 'DBの更新、削除、挿入SQLを実行する
                End If
            Next

        Catch ex As Exception
            Throw New Exception("DTFDIS004 " & ex.Message, ex)
        End Try
        UpdateTfpdGroup4 = True
    End Function

    ''' <summary>
    ''' Writes five values per matching column: rows 16, 17, 18, 21 and 22 go to T54, T57, T55, T56
    ''' and T58. Rows 13–15 are not written for this group.
    ''' </summary>
    Public Function UpdateTfpdGroup5(ByVal gSEQ1 As String, ByVal gSEQ2 As String, ByVal gSEQ3 As String, ByVal gSEQ4 As String, ByVal gSEQ5 As String) As Boolean
        Dim WW_INT As Integer
        UpdateTfpdGroup5 = False
        Try
            If Me.SortWork Is Nothing Then
                UpdateTfpdGroup5 = False
                Exit Function
            End If

            Dim SQLstring As String = ""

            For WW_INT = 0 To Me.SortWork.GetLength(1) - 1
                If Me.SortWork(0, WW_INT) Is Nothing Then Exit For
                If Me.SortWork(0, WW_INT) = "" Then Exit For
                If Me.SortWork(5, WW_INT) = gSEQ1 Or Me.SortWork(5, WW_INT) = gSEQ2 _
                                               Or Me.SortWork(5, WW_INT) = gSEQ3 _
                                               Or Me.SortWork(5, WW_INT) = gSEQ4 _
                                               Or Me.SortWork(5, WW_INT) = gSEQ5 Then

                    Dim WW_HEN As String = ""
                    Dim WW_CAMMA As String = ""
                    WW_HEN = ""
                    SQLstring = ""
                    SQLstring += "UPDATE TFPDDATA"
                    SQLstring += "   SET "
                    SQLstring += WW_HEN & "T54 = " & ToSqlNumberOrNull(Me.SortWork(16, WW_INT))
                    WW_CAMMA = ","
                    ' The column suffix does not follow row order. Row 17 goes to T57, row 18 to
                    ' T55 and row 21 to T56, so a reordering edit must keep each row paired with
                    ' its column.
                    SQLstring += WW_CAMMA & "T57 = " & ToSqlNumberOrNull(Me.SortWork(17, WW_INT))
                    WW_CAMMA = ","
                    SQLstring += WW_CAMMA & "T55 = " & ToSqlNumberOrNull(Me.SortWork(18, WW_INT))
                    WW_CAMMA = ","
                    SQLstring += WW_CAMMA & "T56 = " & ToSqlNumberOrNull(Me.SortWork(21, WW_INT))
                    WW_CAMMA = ","
                    SQLstring += WW_CAMMA & "T58 = " & ToSqlNumberOrNull(Me.SortWork(22, WW_INT))
                    WW_CAMMA = ","

                    SQLstring += " WHERE "
                    SQLstring += " NENDO = '" & EscapeSqlText(Me.SortWork(29, WW_INT)) & "'"
                    SQLstring += " AND TUKI = '" & EscapeSqlText(Me.SortWork(30, WW_INT)) & "'"
                    SQLstring += " AND TCD = " & ToSqlNumberOrNull(Me.SortWork(2, WW_INT))
                    SQLstring += " AND HCD = " & ToSqlNumberOrNull(Me.SortWork(3, WW_INT))
                    SQLstring += " AND DIV = " & ToSqlNumberOrNull(Me.SortWork(9, WW_INT))
                    Database.ExecuteSql5(SQLstring, -1) 'DBの更新、削除、挿入SQLを実行する
                End If
            Next

        Catch ex As Exception
            Throw New Exception("DTFDIS005 " & ex.Message, ex)
        End Try
        UpdateTfpdGroup5 = True
    End Function

    ''' <summary>
    ''' Writes eight values per matching column, rows 13–18 and 21–22, into T61–T68. The same
    ''' row-to-column pattern repeats in groups 7 to 9.
    ''' </summary>
    Public Function UpdateTfpdGroup6(ByVal gSEQ1 As String, ByVal gSEQ2 As String, ByVal gSEQ3 As String, ByVal gSEQ4 As String, ByVal gSEQ5 As String) As Boolean
        Dim WW_INT As Integer
        UpdateTfpdGroup6 = False
        Try
            If Me.SortWork Is Nothing Then
                UpdateTfpdGroup6 = False
                Exit Function
            End If

            Dim SQLstring As String = ""

            For WW_INT = 0 To Me.SortWork.GetLength(1) - 1
                If Me.SortWork(0, WW_INT) Is Nothing Then Exit For
                If Me.SortWork(0, WW_INT) = "" Then Exit For
                If Me.SortWork(5, WW_INT) = gSEQ1 Or Me.SortWork(5, WW_INT) = gSEQ2 _
                                               Or Me.SortWork(5, WW_INT) = gSEQ3 _
                                               Or Me.SortWork(5, WW_INT) = gSEQ4 _
                                               Or Me.SortWork(5, WW_INT) = gSEQ5 Then

                    Dim WW_HEN As String = ""
                    Dim WW_CAMMA As String = ""
                    WW_HEN = ""
                    SQLstring = ""
                    SQLstring += "UPDATE TFPDDATA"
                    SQLstring += "   SET "
                    SQLstring += WW_HEN & "T61 = " & ToSqlNumberOrNull(Me.SortWork(13, WW_INT))
                    WW_CAMMA = ","
                    SQLstring += WW_CAMMA & "T62 = " & ToSqlNumberOrNull(Me.SortWork(14, WW_INT))
                    WW_CAMMA = ","
                    SQLstring += WW_CAMMA & "T63 = " & ToSqlNumberOrNull(Me.SortWork(15, WW_INT))
                    WW_CAMMA = ","
                    SQLstring += WW_CAMMA & "T64 = " & ToSqlNumberOrNull(Me.SortWork(16, WW_INT))
                    WW_CAMMA = ","
                    ' As in group 5, row 17 goes to the column ending in 7, row 18 to the one
                    ' ending in 5, row 21 to 6 and row 22 to 8.
                    SQLstring += WW_CAMMA & "T67 = " & ToSqlNumberOrNull(Me.SortWork(17, WW_INT))
                    WW_CAMMA = ","
                    SQLstring += WW_CAMMA & "T65 = " & ToSqlNumberOrNull(Me.SortWork(18, WW_INT))
                    WW_CAMMA = ","
                    SQLstring += WW_CAMMA & "T66 = " & ToSqlNumberOrNull(Me.SortWork(21, WW_INT))
                    WW_CAMMA = ","
                    SQLstring += WW_CAMMA & "T68 = " & ToSqlNumberOrNull(Me.SortWork(22, WW_INT))
                    WW_CAMMA = ","

                    SQLstring += " WHERE "
                    SQLstring += " NENDO = '" & EscapeSqlText(Me.SortWork(29, WW_INT)) & "'"
                    SQLstring += " AND TUKI = '" & EscapeSqlText(Me.SortWork(30, WW_INT)) & "'"
                    SQLstring += " AND TCD = " & ToSqlNumberOrNull(Me.SortWork(2, WW_INT))
                    SQLstring += " AND HCD = " & ToSqlNumberOrNull(Me.SortWork(3, WW_INT))
                    SQLstring += " AND DIV = " & ToSqlNumberOrNull(Me.SortWork(9, WW_INT))
                    Database.ExecuteSql5(SQLstring, -1) 'DBの更新、削除、挿入SQLを実行する
                End If
            Next

        Catch ex As Exception
            Throw New Exception("DTFDIS006 " & ex.Message, ex)
        End Try
        UpdateTfpdGroup6 = True
    End Function


    ''' <summary>
    ''' Same eight-value mapping as group 6, into T71–T78.
    ''' </summary>
    Public Function UpdateTfpdGroup7(ByVal gSEQ1 As String, ByVal gSEQ2 As String, ByVal gSEQ3 As String, ByVal gSEQ4 As String, ByVal gSEQ5 As String) As Boolean
        Dim WW_INT As Integer
        UpdateTfpdGroup7 = False
        Try
            If Me.SortWork Is Nothing Then
                UpdateTfpdGroup7 = False
                Exit Function
            End If

            Dim SQLstring As String = ""

            For WW_INT = 0 To Me.SortWork.GetLength(1) - 1
                If Me.SortWork(0, WW_INT) Is Nothing Then Exit For
                If Me.SortWork(0, WW_INT) = "" Then Exit For
                If Me.SortWork(5, WW_INT) = gSEQ1 Or Me.SortWork(5, WW_INT) = gSEQ2 _
                                               Or Me.SortWork(5, WW_INT) = gSEQ3 _
                                               Or Me.SortWork(5, WW_INT) = gSEQ4 _
                                               Or Me.SortWork(5, WW_INT) = gSEQ5 Then

                    Dim WW_HEN As String = ""
                    Dim WW_CAMMA As String = ""
                    WW_HEN = ""
                    SQLstring = ""
                    SQLstring += "UPDATE TFPDDATA"
                    SQLstring += "   SET "
                    SQLstring += WW_HEN & "T71 = " & ToSqlNumberOrNull(Me.SortWork(13, WW_INT))
                    WW_CAMMA = ","
                    SQLstring += WW_CAMMA & "T72 = " & ToSqlNumberOrNull(Me.SortWork(14, WW_INT))
                    WW_CAMMA = ","
                    SQLstring += WW_CAMMA & "T73 = " & ToSqlNumberOrNull(Me.SortWork(15, WW_INT))
                    WW_CAMMA = ","
                    SQLstring += WW_CAMMA & "T74 = " & ToSqlNumberOrNull(Me.SortWork(16, WW_INT))
                    WW_CAMMA = ","
                    SQLstring += WW_CAMMA & "T77 = " & ToSqlNumberOrNull(Me.SortWork(17, WW_INT))
                    WW_CAMMA = ","
                    SQLstring += WW_CAMMA & "T75 = " & ToSqlNumberOrNull(Me.SortWork(18, WW_INT))
                    WW_CAMMA = ","
                    SQLstring += WW_CAMMA & "T76 = " & ToSqlNumberOrNull(Me.SortWork(21, WW_INT))
                    WW_CAMMA = ","
                    SQLstring += WW_CAMMA & "T78 = " & ToSqlNumberOrNull(Me.SortWork(22, WW_INT))
                    WW_CAMMA = ","

                    SQLstring += " WHERE "
                    SQLstring += " NENDO = '" & EscapeSqlText(Me.SortWork(29, WW_INT)) & "'"
                    SQLstring += " AND TUKI = '" & EscapeSqlText(Me.SortWork(30, WW_INT)) & "'"
                    SQLstring += " AND TCD = " & ToSqlNumberOrNull(Me.SortWork(2, WW_INT))
                    SQLstring += " AND HCD = " & ToSqlNumberOrNull(Me.SortWork(3, WW_INT))
                    SQLstring += " AND DIV = " & ToSqlNumberOrNull(Me.SortWork(9, WW_INT))
                    Database.ExecuteSql5(SQLstring, -1) 'DBの更新、削除、挿入SQLを実行する
                End If
            Next

        Catch ex As Exception
            Throw New Exception("DTFDIS007 " & ex.Message, ex)
        End Try
        UpdateTfpdGroup7 = True
    End Function

    ''' <summary>
    ''' Same eight-value mapping as group 6, into T81–T88.
    ''' </summary>
    Public Function UpdateTfpdGroup8(ByVal gSEQ1 As String, ByVal gSEQ2 As String, ByVal gSEQ3 As String, ByVal gSEQ4 As String, ByVal gSEQ5 As String) As Boolean
        Dim WW_INT As Integer
        UpdateTfpdGroup8 = False
        Try
            If Me.SortWork Is Nothing Then
                UpdateTfpdGroup8 = False
                Exit Function
            End If

            Dim SQLstring As String = ""

            For WW_INT = 0 To Me.SortWork.GetLength(1) - 1
                If Me.SortWork(0, WW_INT) Is Nothing Then Exit For
                If Me.SortWork(0, WW_INT) = "" Then Exit For
                If Me.SortWork(5, WW_INT) = gSEQ1 Or Me.SortWork(5, WW_INT) = gSEQ2 _
                                               Or Me.SortWork(5, WW_INT) = gSEQ3 _
                                               Or Me.SortWork(5, WW_INT) = gSEQ4 _
                                               Or Me.SortWork(5, WW_INT) = gSEQ5 Then

                    Dim WW_HEN As String = ""
                    Dim WW_CAMMA As String = ""
                    WW_HEN = ""
                    SQLstring = ""
                    SQLstring += "UPDATE TFPDDATA"
                    SQLstring += "   SET "
                    SQLstring += WW_HEN & "T81 = " & ToSqlNumberOrNull(Me.SortWork(13, WW_INT))
                    WW_CAMMA = ","
                    SQLstring += WW_CAMMA & "T82 = " & ToSqlNumberOrNull(Me.SortWork(14, WW_INT))
                    WW_CAMMA = ","
                    SQLstring += WW_CAMMA & "T83 = " & ToSqlNumberOrNull(Me.SortWork(15, WW_INT))
                    WW_CAMMA = ","
                    SQLstring += WW_CAMMA & "T84 = " & ToSqlNumberOrNull(Me.SortWork(16, WW_INT))
                    WW_CAMMA = ","
                    SQLstring += WW_CAMMA & "T87 = " & ToSqlNumberOrNull(Me.SortWork(17, WW_INT))
                    WW_CAMMA = ","
                    SQLstring += WW_CAMMA & "T85 = " & ToSqlNumberOrNull(Me.SortWork(18, WW_INT))
                    WW_CAMMA = ","
                    SQLstring += WW_CAMMA & "T86 = " & ToSqlNumberOrNull(Me.SortWork(21, WW_INT))
                    WW_CAMMA = ","
                    SQLstring += WW_CAMMA & "T88 = " & ToSqlNumberOrNull(Me.SortWork(22, WW_INT))
                    WW_CAMMA = ","

                    SQLstring += " WHERE "
                    SQLstring += " NENDO = '" & EscapeSqlText(Me.SortWork(29, WW_INT)) & "'"
                    SQLstring += " AND TUKI = '" & EscapeSqlText(Me.SortWork(30, WW_INT)) & "'"
                    SQLstring += " AND TCD = " & ToSqlNumberOrNull(Me.SortWork(2, WW_INT))
                    SQLstring += " AND HCD = " & ToSqlNumberOrNull(Me.SortWork(3, WW_INT))
                    SQLstring += " AND DIV = " & ToSqlNumberOrNull(Me.SortWork(9, WW_INT))
                    Database.ExecuteSql5(SQLstring, -1) 'DBの更新、削除、挿入SQLを実行する
                End If
            Next

        Catch ex As Exception
            Throw New Exception("DTFDIS008 " & ex.Message, ex)
        End Try
        UpdateTfpdGroup8 = True
    End Function


    ''' <summary>
    ''' Same eight-value mapping as group 6, into T91–T98, for columns whose row 5 matches one of
    ''' the five codes.
    ''' </summary>
    Public Function UpdateTfpdGroup9(ByVal gSEQ1 As String, ByVal gSEQ2 As String, ByVal gSEQ3 As String, ByVal gSEQ4 As String, ByVal gSEQ5 As String) As Boolean
        Dim WW_INT As Integer
        UpdateTfpdGroup9 = False
        Try
            If Me.SortWork Is Nothing Then
                UpdateTfpdGroup9 = False
                Exit Function
            End If

            Dim SQLstring As String = ""

            For WW_INT = 0 To Me.SortWork.GetLength(1) - 1
                If Me.SortWork(0, WW_INT) Is Nothing Then Exit For
                If Me.SortWork(0, WW_INT) = "" Then Exit For
                If Me.SortWork(5, WW_INT) = gSEQ1 Or Me.SortWork(5, WW_INT) = gSEQ2 _
                                               Or Me.SortWork(5, WW_INT) = gSEQ3 _
                                               Or Me.SortWork(5, WW_INT) = gSEQ4 _
                                               Or Me.SortWork(5, WW_INT) = gSEQ5 Then

                    Dim WW_HEN As String = ""
                    Dim WW_CAMMA As String = ""
                    WW_HEN = ""
                    SQLstring = ""
                    SQLstring += "UPDATE TFPDDATA"
                    SQLstring += "   SET "
                    SQLstring += WW_HEN & "T91 = " & ToSqlNumberOrNull(Me.SortWork(13, WW_INT))
                    WW_CAMMA = ","
                    SQLstring += WW_CAMMA & "T92 = " & ToSqlNumberOrNull(Me.SortWork(14, WW_INT))
                    WW_CAMMA = ","
                    SQLstring += WW_CAMMA & "T93 = " & ToSqlNumberOrNull(Me.SortWork(15, WW_INT))
                    WW_CAMMA = ","
                    SQLstring += WW_CAMMA & "T94 = " & ToSqlNumberOrNull(Me.SortWork(16, WW_INT))
                    WW_CAMMA = ","
                    SQLstring += WW_CAMMA & "T97 = " & ToSqlNumberOrNull(Me.SortWork(17, WW_INT))
                    WW_CAMMA = ","
                    SQLstring += WW_CAMMA & "T95 = " & ToSqlNumberOrNull(Me.SortWork(18, WW_INT))
                    WW_CAMMA = ","
                    SQLstring += WW_CAMMA & "T96 = " & ToSqlNumberOrNull(Me.SortWork(21, WW_INT))
                    WW_CAMMA = ","
                    ' Row 22 fills T98 last, and no comma follows it before the WHERE clause is
                    ' appended.
                    SQLstring += WW_CAMMA & "T98 = " & ToSqlNumberOrNull(Me.SortWork(22, WW_INT))
                    WW_CAMMA = ","

                    SQLstring += " WHERE "
                    SQLstring += " NENDO = '" & EscapeSqlText(Me.SortWork(29, WW_INT)) & "'"
                    SQLstring += " AND TUKI = '" & EscapeSqlText(Me.SortWork(30, WW_INT)) & "'"
                    SQLstring += " AND TCD = " & ToSqlNumberOrNull(Me.SortWork(2, WW_INT))
                    SQLstring += " AND HCD = " & ToSqlNumberOrNull(Me.SortWork(3, WW_INT))
                    SQLstring += " AND DIV = " & ToSqlNumberOrNull(Me.SortWork(9, WW_INT))
                    ' Each matching column gets its own UPDATE, so a failure partway through
                    ' leaves the earlier columns already written.
                    Database.ExecuteSql5(SQLstring, -1) 'DBの更新、削除、挿入SQLを実行する
                End If
            Next

        Catch ex As Exception
            Throw New Exception("DTFDIS009 " & ex.Message, ex)
        End Try
        ' True means the loop finished, even if no column matched and no statement ran.
        UpdateTfpdGroup9 = True
    End Function

End Class
