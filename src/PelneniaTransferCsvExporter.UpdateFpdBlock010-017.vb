Imports System.Data.Odbc
Imports System.Web
Imports System.Math

Partial Public Class PelneniaTransferCsvExporter

    ''' <summary>
    ''' 書き込み処理2(TFPDDATA)
    ''' </summary>
    Public Function UpdateFpdBlock010(ByVal gSEQ1 As String, ByVal gSEQ2 As String, ByVal gSEQ3 As String, ByVal gSEQ4 As String, ByVal gSEQ5 As String) As Boolean

        ' The result starts as False and becomes True only at the end, after the whole scan
        ' finishes without an exception. A caller therefore sees False only when SortWork is
        ' Nothing, because any failure inside the Try is rethrown rather than returned.
        UpdateFpdBlock010 = False
        Try

            ' Without a work table there is nothing to write. Exit Function keeps the False result
            ' already set, and no SQL is run.
            If SortWork Is Nothing Then
                UpdateFpdBlock010 = False
                Exit Function
            End If

            Dim strSQL As String = ""

            '処理区分の抽出
            For i = 0 To SortWork.GetLength(1) - 1
                ' SortWork is indexed as (field, row): the loop walks the second dimension as
                ' rows, and the first index picks a field. A row whose field 0 is Nothing marks
                ' the end of the filled data, so the scan stops there even if the array has spare
                ' capacity.
                If SortWork(0, i) Is Nothing Then
                    Exit For
                End If
                ' An empty field 0 also ends the scan. Rows after the first blank one are never
                ' reached, so filled rows must be packed from index 0.
                If SortWork(0, i) = "" Then
                    Exit For
                End If

                ' Only rows whose field 5 equals one of the five passed codes are written. Passing
                ' the same code twice adds nothing: with codes A, B, B, C, C, a row whose field 5
                ' is B still yields one UPDATE.
                If SortWork(5, i) = gSEQ1 Or SortWork(5, i) = gSEQ2 Or SortWork(5, i) = gSEQ3 _
                        Or SortWork(5, i) = gSEQ4 Or SortWork(5, i) = gSEQ5 Then

                    Dim C As String = ""

                    ' C is the separator placed before each SET item. It is empty for the first
                    ' item, so the list does not start with a comma, and "," for every later one.
                    C = ""
                    ' strSQL is rebuilt from scratch for each matching row, so each such row
                    ' produces exactly one UPDATE statement.
                    strSQL = ""

                    strSQL = strSQL & "UPDATE TFPDDATA"
                    strSQL = strSQL & "   SET "
                    ' Each source field sits six slots after the written offset: 07 + 6 reads
                    ' field 13. So T101 to T104 take fields 13 to 16, T107 and T105 take 17 and
                    ' 18, and T106 and T108 take 21 and 22; fields 19 and 20 are not read. Values
                    ' are appended without quotes, so each must already be SQL literal text. An
                    ' empty field leaves "T101 = ,", the database rejects the statement, and the
                    ' error reaches the Catch below.
                    strSQL = strSQL & C & "T101 = " & SortWork(07 + 6, i) : C = ","        'T101
                    strSQL = strSQL & C & "T102 = " & SortWork(08 + 6, i) : C = ","        'T102
                    strSQL = strSQL & C & "T103 = " & SortWork(09 + 6, i) : C = ","        'T103
                    strSQL = strSQL & C & "T104 = " & SortWork(10 + 6, i) : C = ","        'T104
                    ' T107 is placed before T105 because the items follow the field order (17,
                    ' then 18), not the column numbers.
                    strSQL = strSQL & C & "T107 = " & SortWork(11 + 6, i) : C = ","        'T107
                    strSQL = strSQL & C & "T105 = " & SortWork(12 + 6, i) : C = ","        'T105
                    strSQL = strSQL & C & "T106 = " & SortWork(15 + 6, i) : C = ","        'T106
                    strSQL = strSQL & C & "T108 = " & SortWork(16 + 6, i) : C = ","        'T108
                    ' No comma follows the last SET item; the WHERE clause is appended directly
                    ' after it.
                    strSQL = strSQL & "" & " WHERE "
                    ' The key takes NENDO and TUKI from fields 29 and 30 (23 + 6 and 24 + 6),
                    ' quoted as text, and TCD, HCD and DIV from fields 2, 3 and 9, appended
                    ' unquoted. If no record has that key, nothing changes, and the method does
                    ' not check how many records were touched.
                    strSQL = strSQL & " NENDO = '" & SortWork(23 + 6, i) & "'"
                    strSQL = strSQL & " AND TUKI = '" & SortWork(24 + 6, i) & "'"
                    strSQL = strSQL & " AND TCD = " & SortWork(2, i)
                    strSQL = strSQL & " AND HCD = " & SortWork(3, i)
                    strSQL = strSQL & " AND DIV = " & SortWork(9, i)

                    ' Each statement is sent at once, on its own. If a later row fails, this
                    ' method does nothing to undo updates already sent for earlier rows.
                    Database.ExecuteSql5(strSQL, -1)

                End If


            Next

        Catch ex As Exception

            ' The prefix DTFDIS010 identifies which block failed, and the original exception is
            ' kept as the inner exception.
            Throw New Exception("DTFDIS010 " & ex.Message, ex)

        End Try

        ' Reached when the scan runs to the array's end or stops at a blank row. This includes the
        ' case where no row matched and no SQL ran.
        UpdateFpdBlock010 = True

    End Function

    ''' <summary>
    ''' 書き込み処理2(TFPDDATA)
    ''' </summary>
    Public Function UpdateFpdBlock011(ByVal gSEQ1 As String, ByVal gSEQ2 As String, ByVal gSEQ3 As String, ByVal gSEQ4 As String, ByVal gSEQ5 As String) As Boolean

        ' Same result rules as UpdateFpdBlock010: False only for a missing SortWork, True after a
        ' completed scan, an exception otherwise.
        UpdateFpdBlock011 = False
        Try

            If SortWork Is Nothing Then
                UpdateFpdBlock011 = False
                Exit Function
            End If

            Dim strSQL As String = ""

            '処理区分の抽出
            For i = 0 To SortWork.GetLength(1) - 1
                ' The same end-of-data rule applies: the first row whose field 0 is Nothing or
                ' empty stops the loop.
                If SortWork(0, i) Is Nothing Then
                    Exit For
                End If
                If SortWork(0, i) = "" Then
                    Exit For
                End If

                ' Field 5 is matched against the five codes, so the caller's codes decide which
                ' rows receive T16x values.
                If SortWork(5, i) = gSEQ1 Or SortWork(5, i) = gSEQ2 Or SortWork(5, i) = gSEQ3 _
                        Or SortWork(5, i) = gSEQ4 Or SortWork(5, i) = gSEQ5 Then

                    Dim C As String = ""

                    C = ""
                    ' Clearing strSQL per row keeps this row's statement free of text from the
                    ' previous match.
                    strSQL = ""

                    strSQL = strSQL & "UPDATE TFPDDATA"
                    strSQL = strSQL & "   SET "
                    ' This block writes six columns from fields 13, 14, 15, 16, 18 and 21. Unlike
                    ' UpdateFpdBlock010, it reads neither field 17 (11 + 6) nor field 22. For
                    ' example, T165 comes from 12 + 6 = 18 and T166 from 15 + 6 = 21.
                    strSQL = strSQL & C & "T161 = " & SortWork(07 + 6, i) : C = ","        'T161
                    strSQL = strSQL & C & "T162 = " & SortWork(08 + 6, i) : C = ","        'T162
                    strSQL = strSQL & C & "T163 = " & SortWork(09 + 6, i) : C = ","        'T163
                    strSQL = strSQL & C & "T164 = " & SortWork(10 + 6, i) : C = ","        'T164
                    strSQL = strSQL & C & "T165 = " & SortWork(12 + 6, i) : C = ","        'T165
                    strSQL = strSQL & C & "T166 = " & SortWork(15 + 6, i) : C = ","        'T166
                    strSQL = strSQL & "" & " WHERE "
                    ' The WHERE clause is identical in all eight blocks. Each block therefore
                    ' targets the same TFPDDATA record for a given row and sets a different column
                    ' group on it.
                    strSQL = strSQL & " NENDO = '" & SortWork(23 + 6, i) & "'"
                    strSQL = strSQL & " AND TUKI = '" & SortWork(24 + 6, i) & "'"
                    strSQL = strSQL & " AND TCD = " & SortWork(2, i)
                    strSQL = strSQL & " AND HCD = " & SortWork(3, i)
                    strSQL = strSQL & " AND DIV = " & SortWork(9, i)

                    ' Matching rows are written one statement at a time, in array order.
                    Database.ExecuteSql5(strSQL, -1)

                End If

            Next

        Catch ex As Exception

            ' DTFDIS011 marks failures from this block; the message keeps the original text after
            ' the prefix.
            Throw New Exception("DTFDIS011 " & ex.Message, ex)

        End Try

        ' True here means the scan completed, not that any record was updated.
        UpdateFpdBlock011 = True

    End Function

    ''' <summary>
    ''' 書き込み処理2(TFPDDATA)
    ''' </summary>
    Public Function UpdateFpdBlock012(ByVal gSEQ1 As String, ByVal gSEQ2 As String, ByVal gSEQ3 As String, ByVal gSEQ4 As String, ByVal gSEQ5 As String) As Boolean

        ' Result handling matches the other blocks: False for a missing SortWork, True after a
        ' finished scan.
        UpdateFpdBlock012 = False
        Try

            If SortWork Is Nothing Then
                UpdateFpdBlock012 = False
                Exit Function
            End If

            Dim strSQL As String = ""

            '処理区分の抽出
            For i = 0 To SortWork.GetLength(1) - 1
                ' A Nothing or empty field 0 ends the scan, so later rows are skipped.
                If SortWork(0, i) Is Nothing Then
                    Exit For
                End If
                If SortWork(0, i) = "" Then
                    Exit For
                End If

                ' Rows whose field 5 matches none of the five codes are passed over without any
                ' SQL.
                If SortWork(5, i) = gSEQ1 Or SortWork(5, i) = gSEQ2 Or SortWork(5, i) = gSEQ3 _
                        Or SortWork(5, i) = gSEQ4 Or SortWork(5, i) = gSEQ5 Then

                    Dim C As String = ""

                    C = ""
                    strSQL = ""

                    strSQL = strSQL & "UPDATE TFPDDATA"
                    strSQL = strSQL & "   SET "
                    ' T171 to T176 follow the same six-field pattern as UpdateFpdBlock011: fields
                    ' 13, 14, 15, 16, 18 and 21. Only the column group differs.
                    strSQL = strSQL & C & "T171 = " & SortWork(07 + 6, i) : C = ","        'T171
                    strSQL = strSQL & C & "T172 = " & SortWork(08 + 6, i) : C = ","        'T172
                    strSQL = strSQL & C & "T173 = " & SortWork(09 + 6, i) : C = ","        'T173
                    strSQL = strSQL & C & "T174 = " & SortWork(10 + 6, i) : C = ","        'T174
                    strSQL = strSQL & C & "T175 = " & SortWork(12 + 6, i) : C = ","        'T175
                    strSQL = strSQL & C & "T176 = " & SortWork(15 + 6, i) : C = ","        'T176
                    strSQL = strSQL & "" & " WHERE "
                    ' NENDO and TUKI are wrapped in single quotes, while TCD, HCD and DIV go in
                    ' bare. Their field values must fit those forms or the statement fails.
                    strSQL = strSQL & " NENDO = '" & SortWork(23 + 6, i) & "'"
                    strSQL = strSQL & " AND TUKI = '" & SortWork(24 + 6, i) & "'"
                    strSQL = strSQL & " AND TCD = " & SortWork(2, i)
                    strSQL = strSQL & " AND HCD = " & SortWork(3, i)
                    strSQL = strSQL & " AND DIV = " & SortWork(9, i)

                    ' A failure here stops the loop, and the remaining rows are not written.
                    Database.ExecuteSql5(strSQL, -1)

                End If

            Next

        Catch ex As Exception

            ' The DTFDIS012 prefix distinguishes this block's errors from the other blocks'
            ' errors.
            Throw New Exception("DTFDIS012 " & ex.Message, ex)

        End Try

        UpdateFpdBlock012 = True

    End Function

    ''' <summary>
    ''' 書き込み処理2(TFPDDATA)
    ''' </summary>
    Public Function UpdateFpdBlock013(ByVal gSEQ1 As String, ByVal gSEQ2 As String, ByVal gSEQ3 As String, ByVal gSEQ4 As String, ByVal gSEQ5 As String) As Boolean

        ' Starts as False, so only the normal end of the Try path turns the result to True.
        UpdateFpdBlock013 = False
        Try

            If SortWork Is Nothing Then
                UpdateFpdBlock013 = False
                Exit Function
            End If

            Dim strSQL As String = ""

            '処理区分の抽出
            For i = 0 To SortWork.GetLength(1) - 1
                ' The end-of-data check runs before the field 5 test, so a blank row ends the scan
                ' even if later rows would match.
                If SortWork(0, i) Is Nothing Then
                    Exit For
                End If
                If SortWork(0, i) = "" Then
                    Exit For
                End If

                ' The five codes are compared with the string equality operator; each matching row
                ' gets one UPDATE, whichever code it matched.
                If SortWork(5, i) = gSEQ1 Or SortWork(5, i) = gSEQ2 Or SortWork(5, i) = gSEQ3 _
                        Or SortWork(5, i) = gSEQ4 Or SortWork(5, i) = gSEQ5 Then

                    Dim C As String = ""

                    C = ""
                    strSQL = ""

                    strSQL = strSQL & "UPDATE TFPDDATA"
                    strSQL = strSQL & "   SET "
                    ' T181 to T186 take fields 13, 14, 15, 16, 18 and 21. For example, T184 reads
                    ' 10 + 6 = 16.
                    strSQL = strSQL & C & "T181 = " & SortWork(07 + 6, i) : C = ","        'T181
                    strSQL = strSQL & C & "T182 = " & SortWork(08 + 6, i) : C = ","        'T182
                    strSQL = strSQL & C & "T183 = " & SortWork(09 + 6, i) : C = ","        'T183
                    strSQL = strSQL & C & "T184 = " & SortWork(10 + 6, i) : C = ","        'T184
                    strSQL = strSQL & C & "T185 = " & SortWork(12 + 6, i) : C = ","        'T185
                    strSQL = strSQL & C & "T186 = " & SortWork(15 + 6, i) : C = ","        'T186
                    strSQL = strSQL & "" & " WHERE "
                    strSQL = strSQL & " NENDO = '" & SortWork(23 + 6, i) & "'"
                    strSQL = strSQL & " AND TUKI = '" & SortWork(24 + 6, i) & "'"
                    strSQL = strSQL & " AND TCD = " & SortWork(2, i)
                    strSQL = strSQL & " AND HCD = " & SortWork(3, i)
                    strSQL = strSQL & " AND DIV = " & SortWork(9, i)

                    ' Each row's statement runs before the next row is examined.
                    Database.ExecuteSql5(strSQL, -1)

                End If

            Next

        Catch ex As Exception

            ' Errors are tagged DTFDIS013 and wrap the original exception.
            Throw New Exception("DTFDIS013 " & ex.Message, ex)

        End Try

        UpdateFpdBlock013 = True

    End Function

    ''' <summary>
    ''' 書き込み処理2(TFPDDATA)
    ''' </summary>
    Public Function UpdateFpdBlock014(ByVal gSEQ1 As String, ByVal gSEQ2 As String, ByVal gSEQ3 As String, ByVal gSEQ4 As String, ByVal gSEQ5 As String) As Boolean

        UpdateFpdBlock014 = False
        Try

            ' With no work table, the method leaves False and runs nothing.
            If SortWork Is Nothing Then
                UpdateFpdBlock014 = False
                Exit Function
            End If

            Dim strSQL As String = ""

            '処理区分の抽出
            For i = 0 To SortWork.GetLength(1) - 1
                If SortWork(0, i) Is Nothing Then
                    Exit For
                End If
                If SortWork(0, i) = "" Then
                    Exit For
                End If

                ' Field 5 selects the rows; the key fields come from the same row.
                If SortWork(5, i) = gSEQ1 Or SortWork(5, i) = gSEQ2 Or SortWork(5, i) = gSEQ3 _
                        Or SortWork(5, i) = gSEQ4 Or SortWork(5, i) = gSEQ5 Then

                    Dim C As String = ""

                    C = ""
                    strSQL = ""

                    strSQL = strSQL & "UPDATE TFPDDATA"
                    strSQL = strSQL & "   SET "
                    ' T191 to T196 use the six-field pattern: T195 reads 12 + 6 = 18 and T196
                    ' reads 15 + 6 = 21, so fields 17, 19 and 20 are not read.
                    strSQL = strSQL & C & "T191 = " & SortWork(07 + 6, i) : C = ","        'T191
                    strSQL = strSQL & C & "T192 = " & SortWork(08 + 6, i) : C = ","        'T192
                    strSQL = strSQL & C & "T193 = " & SortWork(09 + 6, i) : C = ","        'T193
                    strSQL = strSQL & C & "T194 = " & SortWork(10 + 6, i) : C = ","        'T194
                    strSQL = strSQL & C & "T195 = " & SortWork(12 + 6, i) : C = ","        'T195
                    strSQL = strSQL & C & "T196 = " & SortWork(15 + 6, i) : C = ","        'T196
                    strSQL = strSQL & "" & " WHERE "
                    strSQL = strSQL & " NENDO = '" & SortWork(23 + 6, i) & "'"
                    strSQL = strSQL & " AND TUKI = '" & SortWork(24 + 6, i) & "'"
                    strSQL = strSQL & " AND TCD = " & SortWork(2, i)
                    strSQL = strSQL & " AND HCD = " & SortWork(3, i)
                    strSQL = strSQL & " AND DIV = " & SortWork(9, i)

                    ' One UPDATE per matching row; the number of records changed is not inspected.
                    Database.ExecuteSql5(strSQL, -1)

                End If

            Next

        Catch ex As Exception

            ' DTFDIS014 tags this block's failures.
            Throw New Exception("DTFDIS014 " & ex.Message, ex)

        End Try

        UpdateFpdBlock014 = True

    End Function

    ''' <summary>
    ''' 書き込み処理2(TFPDDATA)
    ''' </summary>
    Public Function UpdateFpdBlock015(ByVal gSEQ1 As String, ByVal gSEQ2 As String, ByVal gSEQ3 As String, ByVal gSEQ4 As String, ByVal gSEQ5 As String) As Boolean

        UpdateFpdBlock015 = False
        Try

            If SortWork Is Nothing Then
                UpdateFpdBlock015 = False
                Exit Function
            End If

            Dim strSQL As String = ""

            '処理区分の抽出
            For i = 0 To SortWork.GetLength(1) - 1
                ' Scanning stops at the first row with a Nothing or empty field 0.
                If SortWork(0, i) Is Nothing Then
                    Exit For
                End If
                If SortWork(0, i) = "" Then
                    Exit For
                End If

                If SortWork(5, i) = gSEQ1 Or SortWork(5, i) = gSEQ2 Or SortWork(5, i) = gSEQ3 _
                        Or SortWork(5, i) = gSEQ4 Or SortWork(5, i) = gSEQ5 Then

                    Dim C As String = ""

                    C = ""
                    strSQL = ""

                    strSQL = strSQL & "UPDATE TFPDDATA"
                    strSQL = strSQL & "   SET "
                    ' T201 to T206 come from fields 13, 14, 15, 16, 18 and 21, the same layout as
                    ' the T16x to T19x blocks.
                    strSQL = strSQL & C & "T201 = " & SortWork(07 + 6, i) : C = ","        'T201
                    strSQL = strSQL & C & "T202 = " & SortWork(08 + 6, i) : C = ","        'T202
                    strSQL = strSQL & C & "T203 = " & SortWork(09 + 6, i) : C = ","        'T203
                    strSQL = strSQL & C & "T204 = " & SortWork(10 + 6, i) : C = ","        'T204
                    strSQL = strSQL & C & "T205 = " & SortWork(12 + 6, i) : C = ","        'T205
                    strSQL = strSQL & C & "T206 = " & SortWork(15 + 6, i) : C = ","        'T206
                    strSQL = strSQL & "" & " WHERE "
                    strSQL = strSQL & " NENDO = '" & SortWork(23 + 6, i) & "'"
                    strSQL = strSQL & " AND TUKI = '" & SortWork(24 + 6, i) & "'"
                    strSQL = strSQL & " AND TCD = " & SortWork(2, i)
                    strSQL = strSQL & " AND HCD = " & SortWork(3, i)
                    strSQL = strSQL & " AND DIV = " & SortWork(9, i)

                    ' Updates already sent by this block stay sent if a later row throws.
                    Database.ExecuteSql5(strSQL, -1)

                End If

            Next

        Catch ex As Exception

            ' DTFDIS015 prefixes this block's errors.
            Throw New Exception("DTFDIS015 " & ex.Message, ex)

        End Try

        UpdateFpdBlock015 = True

    End Function

    ''' <summary>
    ''' 書き込み処理2(TFPDDATA)
    ''' </summary>
    Public Function UpdateFpdBlock016(ByVal gSEQ1 As String, ByVal gSEQ2 As String, ByVal gSEQ3 As String, ByVal gSEQ4 As String, ByVal gSEQ5 As String) As Boolean

        UpdateFpdBlock016 = False
        Try

            If SortWork Is Nothing Then
                UpdateFpdBlock016 = False
                Exit Function
            End If

            Dim strSQL As String = ""

            '処理区分の抽出
            For i = 0 To SortWork.GetLength(1) - 1
                ' A blank field 0 ends this block's scan as well.
                If SortWork(0, i) Is Nothing Then
                    Exit For
                End If
                If SortWork(0, i) = "" Then
                    Exit For
                End If

                If SortWork(5, i) = gSEQ1 Or SortWork(5, i) = gSEQ2 Or SortWork(5, i) = gSEQ3 _
                        Or SortWork(5, i) = gSEQ4 Or SortWork(5, i) = gSEQ5 Then

                    Dim C As String = ""

                    C = ""
                    strSQL = ""

                    strSQL = strSQL & "UPDATE TFPDDATA"
                    strSQL = strSQL & "   SET "
                    ' T251 to T256 follow the same mapping. Even with the changed column numbers,
                    ' T255 still reads field 18 and T256 field 21.
                    strSQL = strSQL & C & "T251 = " & SortWork(07 + 6, i) : C = ","        'T251
                    strSQL = strSQL & C & "T252 = " & SortWork(08 + 6, i) : C = ","        'T252
                    strSQL = strSQL & C & "T253 = " & SortWork(09 + 6, i) : C = ","        'T253
                    strSQL = strSQL & C & "T254 = " & SortWork(10 + 6, i) : C = ","        'T254
                    strSQL = strSQL & C & "T255 = " & SortWork(12 + 6, i) : C = ","        'T255
                    strSQL = strSQL & C & "T256 = " & SortWork(15 + 6, i) : C = ","        'T256
                    strSQL = strSQL & "" & " WHERE "
                    strSQL = strSQL & " NENDO = '" & SortWork(23 + 6, i) & "'"
                    strSQL = strSQL & " AND TUKI = '" & SortWork(24 + 6, i) & "'"
                    strSQL = strSQL & " AND TCD = " & SortWork(2, i)
                    strSQL = strSQL & " AND HCD = " & SortWork(3, i)
                    strSQL = strSQL & " AND DIV = " & SortWork(9, i)

                    ' Executed once for each row whose field 5 matched.
                    Database.ExecuteSql5(strSQL, -1)

                End If

            Next

        Catch ex As Exception

            ' DTFDIS016 prefixes this block's errors, with the inner exception kept.
            Throw New Exception("DTFDIS016 " & ex.Message, ex)

        End Try

        UpdateFpdBlock016 = True

    End Function

    ''' <summary>
    ''' 書き込み処理2(TFPDDATA)
    ''' </summary>
    Public Function UpdateFpdBlock017(ByVal gSEQ1 As String, ByVal gSEQ2 As String, ByVal gSEQ3 As String, ByVal gSEQ4 As String, ByVal gSEQ5 As String) As Boolean

        UpdateFpdBlock017 = False
        Try

            If SortWork Is Nothing Then
                UpdateFpdBlock017 = False
                Exit Function
            End If

            Dim strSQL As String = ""

            '処理区分の抽出
            For i = 0 To SortWork.GetLength(1) - 1
                ' The same end-of-data stop applies to the last block.
                If SortWork(0, i) Is Nothing Then
                    Exit For
                End If
                If SortWork(0, i) = "" Then
                    Exit For
                End If

                If SortWork(5, i) = gSEQ1 Or SortWork(5, i) = gSEQ2 Or SortWork(5, i) = gSEQ3 _
                        Or SortWork(5, i) = gSEQ4 Or SortWork(5, i) = gSEQ5 Then

                    Dim C As String = ""

                    C = ""
                    strSQL = ""

                    strSQL = strSQL & "UPDATE TFPDDATA"
                    strSQL = strSQL & "   SET "
                    ' T271 to T276 use fields 13, 14, 15, 16, 18 and 21, as in the other
                    ' six-column blocks.
                    strSQL = strSQL & C & "T271 = " & SortWork(07 + 6, i) : C = ","        'T271
                    strSQL = strSQL & C & "T272 = " & SortWork(08 + 6, i) : C = ","        'T272
                    strSQL = strSQL & C & "T273 = " & SortWork(09 + 6, i) : C = ","        'T273
                    strSQL = strSQL & C & "T274 = " & SortWork(10 + 6, i) : C = ","        'T274
                    strSQL = strSQL & C & "T275 = " & SortWork(12 + 6, i) : C = ","        'T275
                    strSQL = strSQL & C & "T276 = " & SortWork(15 + 6, i) : C = ","        'T276
                    strSQL = strSQL & "" & " WHERE "
                    strSQL = strSQL & " NENDO = '" & SortWork(23 + 6, i) & "'"
                    strSQL = strSQL & " AND TUKI = '" & SortWork(24 + 6, i) & "'"
                    strSQL = strSQL & " AND TCD = " & SortWork(2, i)
                    strSQL = strSQL & " AND HCD = " & SortWork(3, i)
                    strSQL = strSQL & " AND DIV = " & SortWork(9, i)

                    ' Each matching row is written individually here too.
                    Database.ExecuteSql5(strSQL, -1)

                End If

            Next

        Catch ex As Exception

            ' DTFDIS017 identifies failures from this final block.
            Throw New Exception("DTFDIS017 " & ex.Message, ex)

        End Try

        ' The result is True whenever the scan completes, even when no code matched any row.
        UpdateFpdBlock017 = True

    End Function

End Class
