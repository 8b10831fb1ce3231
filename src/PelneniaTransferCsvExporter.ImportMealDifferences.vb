' Imports one CSV file of meal-difference rows into the 食事差額 table, doing one upsert per record.
' ImportMealDifferences reads each record with a code page 932 TextFieldParser, cleans and pads
' the fields, and turns the numeric ones into invariant literals through ToNumericLiteral. It then
' runs an UPDATE keyed on TCD, HCD, DIV, NENDO and TUKI, and runs an INSERT of the same values
' when the update reports no row. Field positions are fixed: 0 and 1 are the NENDO and TUKI dates,
' 2 to 4 are the keys, 5 to 63 are the T columns and SEL, and 64 is CDATE.
Imports System.Data.Odbc
Imports System.Globalization
Imports System.Web
Partial Public Class PelneniaTransferCsvExporter

    '*
    '* 食事差額マスタ取り込み
    '* 
    Public Function ImportMealDifferences(ByVal gFILE As String) As Boolean

        ' ret is never set to True, so it is the result only when the file holds no record at all.
        Dim ret As Boolean = False

        Try
            ' A missing file returns False without an exception, unlike every other failure, which
            ' goes through the Catch below.
            If Not System.IO.File.Exists(gFILE) Then
                Return False
            End If

            ' Starts at -1 and is incremented once per record, so it ends at the record count
            ' minus one: 3 records leave 2, and an empty file leaves -1.
            Dim Total_Count As Integer = -1

            Dim cp932 As System.Text.Encoding = System.Text.Encoding.GetEncoding(932)
            ' TextFieldParser honours double-quoted fields by default, so a quoted value
            ' containing commas arrives as a single field.
            Using myReader As New Microsoft.VisualBasic.FileIO.TextFieldParser(gFILE, cp932)

            Dim strSQL As String = ""

            myReader.TextFieldType = Microsoft.VisualBasic.FileIO.FieldType.Delimited
            myReader.SetDelimiters(",")

            While Not myReader.EndOfData
                ' A line with broken quoting makes ReadFields throw, which ends the import through
                ' the Catch.
                Dim strArray() As String = myReader.ReadFields()

                '配列を初期化
                Dim strField() As String = Nothing
                ' ReDim 500 gives indices 0 to 500. The loop fills 0 to 499, so input columns
                ' beyond 500 are dropped, and only indices 0 to 64 are read later.
                ReDim strField(500)

                For wI As Integer = 0 To 500 - 1
                    'null文字列を空白に置き換え
                    If wI <= strArray.Length - 1 Then
                        ' Commas, single quotes and semicolons are removed from every field before
                        ' any of it is concatenated into SQL text. For example, a quoted 1,000
                        ' becomes 1000.
                        strField(wI) = strArray(wI).Replace(",", "").Replace("'", "").Replace(";", "")
                    Else
                        ' Records shorter than 65 columns are padded with empty strings, so the
                        ' fixed indices up to 64 never run past the array.
                        strField(wI) = ""
                    End If

                    ' Blank amount fields 5 to 63 become 0. Key fields 2 to 4 get no default, so a
                    ' blank key reaches ToNumericLiteral as an empty string and fails there.
                    ' Statements for the earlier records have already run by then.
                    If 5 <= wI And wI <= 63 And strField(wI) = "" Then
                        strField(wI) = "0"
                    End If

                Next

                '数値項目は数値として解釈できる値のみ使用
                For wI As Integer = 2 To 63
                    ' Fields 2 to 63 are replaced by invariant numeric text, and that text is
                    ' embedded in the SQL without quotes. A value such as abc throws a
                    ' FormatException here, and the Catch wraps it.
                    strField(wI) = ToNumericLiteral(strField(wI))
                Next

                Total_Count = Total_Count + 1


                strSQL = ""
                ' Fields 5 to 63 are already normalized, so their TrimEnd and Replace calls leave
                ' them unchanged. Columns are assigned in CSV order, with field 5 going to T11 and
                ' field 63 going to SEL.
                strSQL &= "UPDATE 食事差額 SET "
                strSQL &= " T11 = " & strField(5).TrimEnd().Replace("""", "")
                strSQL &= ",T12 = " & strField(6).TrimEnd().Replace("""", "")
                strSQL &= ",T14 = " & strField(7).TrimEnd().Replace("""", "")
                strSQL &= ",T15 = " & strField(8).TrimEnd().Replace("""", "")
                strSQL &= ",T16 = " & strField(9).TrimEnd().Replace("""", "")
                strSQL &= ",T21 = " & strField(10).TrimEnd().Replace("""", "")
                strSQL &= ",T22 = " & strField(11).TrimEnd().Replace("""", "")
                strSQL &= ",T24 = " & strField(12).TrimEnd().Replace("""", "")
                strSQL &= ",T25 = " & strField(13).TrimEnd().Replace("""", "")
                strSQL &= ",T26 = " & strField(14).TrimEnd().Replace("""", "")
                strSQL &= ",T31 = " & strField(15).TrimEnd().Replace("""", "")
                strSQL &= ",T32 = " & strField(16).TrimEnd().Replace("""", "")
                strSQL &= ",T34 = " & strField(17).TrimEnd().Replace("""", "")
                strSQL &= ",T35 = " & strField(18).TrimEnd().Replace("""", "")
                strSQL &= ",T36 = " & strField(19).TrimEnd().Replace("""", "")
                strSQL &= ",T41 = " & strField(20).TrimEnd().Replace("""", "")
                strSQL &= ",T42 = " & strField(21).TrimEnd().Replace("""", "")
                strSQL &= ",T44 = " & strField(22).TrimEnd().Replace("""", "")
                strSQL &= ",T45 = " & strField(23).TrimEnd().Replace("""", "")
                strSQL &= ",T46 = " & strField(24).TrimEnd().Replace("""", "")
                strSQL &= ",T51 = " & strField(25).TrimEnd().Replace("""", "")
                strSQL &= ",T52 = " & strField(26).TrimEnd().Replace("""", "")
                strSQL &= ",T54 = " & strField(27).TrimEnd().Replace("""", "")
                strSQL &= ",T55 = " & strField(28).TrimEnd().Replace("""", "")
                strSQL &= ",T56 = " & strField(29).TrimEnd().Replace("""", "")
                strSQL &= ",T61 = " & strField(30).TrimEnd().Replace("""", "")
                strSQL &= ",T62 = " & strField(31).TrimEnd().Replace("""", "")
                strSQL &= ",T64 = " & strField(32).TrimEnd().Replace("""", "")
                strSQL &= ",T65 = " & strField(33).TrimEnd().Replace("""", "")
                strSQL &= ",T66 = " & strField(34).TrimEnd().Replace("""", "")
                strSQL &= ",T71 = " & strField(35).TrimEnd().Replace("""", "")
                strSQL &= ",T72 = " & strField(36).TrimEnd().Replace("""", "")
                strSQL &= ",T74 = " & strField(37).TrimEnd().Replace("""", "")
                strSQL &= ",T75 = " & strField(38).TrimEnd().Replace("""", "")
                strSQL &= ",T76 = " & strField(39).TrimEnd().Replace("""", "")
                strSQL &= ",T81 = " & strField(40).TrimEnd().Replace("""", "")
                strSQL &= ",T82 = " & strField(41).TrimEnd().Replace("""", "")
                strSQL &= ",T84 = " & strField(42).TrimEnd().Replace("""", "")
                strSQL &= ",T85 = " & strField(43).TrimEnd().Replace("""", "")
                strSQL &= ",T86 = " & strField(44).TrimEnd().Replace("""", "")
                strSQL &= ",T91 = " & strField(45).TrimEnd().Replace("""", "")
                strSQL &= ",T92 = " & strField(46).TrimEnd().Replace("""", "")
                strSQL &= ",T94 = " & strField(47).TrimEnd().Replace("""", "")
                strSQL &= ",T95 = " & strField(48).TrimEnd().Replace("""", "")
                strSQL &= ",T96 = " & strField(49).TrimEnd().Replace("""", "")
                strSQL &= ",T101 = " & strField(50).TrimEnd().Replace("""", "")
                strSQL &= ",T102 = " & strField(51).TrimEnd().Replace("""", "")
                strSQL &= ",T104 = " & strField(52).TrimEnd().Replace("""", "")
                strSQL &= ",T105 = " & strField(53).TrimEnd().Replace("""", "")
                strSQL &= ",T106 = " & strField(54).TrimEnd().Replace("""", "")
                strSQL &= ",T111 = " & strField(55).TrimEnd().Replace("""", "")
                strSQL &= ",T112 = " & strField(56).TrimEnd().Replace("""", "")
                strSQL &= ",T114 = " & strField(57).TrimEnd().Replace("""", "")
                strSQL &= ",T115 = " & strField(58).TrimEnd().Replace("""", "")
                strSQL &= ",T116 = " & strField(59).TrimEnd().Replace("""", "")
                strSQL &= ",T121 = " & strField(60).TrimEnd().Replace("""", "")
                strSQL &= ",T131 = " & strField(61).TrimEnd().Replace("""", "")
                strSQL &= ",T141 = " & strField(62).TrimEnd().Replace("""", "")
                strSQL &= ",SEL = " & strField(63).TrimEnd().Replace("""", "")
                ' Field 64 skipped numeric normalization, so it is trimmed and stripped of double
                ' quotes here before it is sliced.
                strField(64) = strField(64).TrimEnd().Replace("""", "")

                If strField(64).Equals("") Then
                    strSQL &= ",CDATE = NULL"
                Else
                    ' Characters 0 to 3, 4 to 5 and 6 to 7 are joined with slashes into a quoted
                    ' literal, so yyyyMMdd text becomes yyyy/MM/dd. Characters after the eighth
                    ' are ignored, and a value shorter than 8 characters makes Substring throw.
                    strSQL &= ",CDATE = '" & strField(64).Substring(0, 4) & "/" & strField(64).Substring(4, 2) & "/" & strField(64).Substring(6, 2) & "'"
                End If

                ' The key values are numeric literals from fields 2 to 4. Together with NENDO and
                ' TUKI they identify the row, and the INSERT below writes the same five values.
                strSQL &= " WHERE TCD   = " & strField(2).TrimEnd().Replace("""", "")
                strSQL &= "   AND HCD   = " & strField(3).TrimEnd().Replace("""", "")
                strSQL &= "   AND DIV   = " & strField(4).TrimEnd().Replace("""", "")

                strField(0) = strField(0).TrimEnd().Replace("""", "")

                ' An empty NENDO matches only rows whose NENDO is NULL, as the insert stores it.
                If Not strField(0).Equals("") Then
                    ' A non-empty NENDO is sliced into a date literal in the same way as CDATE, so
                    ' it is subject to the same 8-character requirement.
                    strSQL &= "  AND NENDO  = '" & strField(0).Substring(0, 4) & "/" & strField(0).Substring(4, 2) & "/" & strField(0).Substring(6, 2) & "'"
                Else
                    strSQL &= "  AND NENDO IS NULL"
                End If

                strField(1) = strField(1).TrimEnd().Replace("""", "")

                ' The same applies to TUKI: when it is empty, only a NULL TUKI matches.
                If Not strField(1).Equals("") Then
                    strSQL &= "  AND TUKI  = '" & strField(1).Substring(0, 4) & "/" & strField(1).Substring(4, 2) & "/" & strField(1).Substring(6, 2) & "'"
                Else
                    strSQL &= "  AND TUKI IS NULL"
                End If

                ' The UPDATE is tried first. When ExecuteSql5 returns zero or less, the record is
                ' treated as new and inserted, so re-importing a file overwrites rows instead of
                ' duplicating them.
                If Database.ExecuteSql5(strSQL, -1) <= 0 Then
                    strSQL = ""
                    ' The column order here must match the value order below: keys, the T columns,
                    ' SEL, then CDATE, NENDO and TUKI. Adding or moving a column means editing
                    ' this list, the values and the UPDATE together.
                    strSQL &= "INSERT INTO 食事差額( "
                    strSQL &= " TCD"
                    strSQL &= ",HCD"
                    strSQL &= ",DIV"
                    strSQL &= ",T11"
                    strSQL &= ",T12"
                    strSQL &= ",T14"
                    strSQL &= ",T15"
                    strSQL &= ",T16"
                    strSQL &= ",T21"
                    strSQL &= ",T22"
                    strSQL &= ",T24"
                    strSQL &= ",T25"
                    strSQL &= ",T26"
                    strSQL &= ",T31"
                    strSQL &= ",T32"
                    strSQL &= ",T34"
                    strSQL &= ",T35"
                    strSQL &= ",T36"
                    strSQL &= ",T41"
                    strSQL &= ",T42"
                    strSQL &= ",T44"
                    strSQL &= ",T45"
                    strSQL &= ",T46"
                    strSQL &= ",T51"
                    strSQL &= ",T52"
                    strSQL &= ",T54"
                    strSQL &= ",T55"
                    strSQL &= ",T56"
                    strSQL &= ",T61"
                    strSQL &= ",T62"
                    strSQL &= ",T64"
                    strSQL &= ",T65"
                    strSQL &= ",T66"
                    strSQL &= ",T71"
                    strSQL &= ",T72"
                    strSQL &= ",T74"
                    strSQL &= ",T75"
                    strSQL &= ",T76"
                    strSQL &= ",T81"
                    strSQL &= ",T82"
                    strSQL &= ",T84"
                    strSQL &= ",T85"
                    strSQL &= ",T86"
                    strSQL &= ",T91"
                    strSQL &= ",T92"
                    strSQL &= ",T94"
                    strSQL &= ",T95"
                    strSQL &= ",T96"
                    strSQL &= ",T101"
                    strSQL &= ",T102"
                    strSQL &= ",T104"
                    strSQL &= ",T105"
                    strSQL &= ",T106"
                    strSQL &= ",T111"
                    strSQL &= ",T112"
                    strSQL &= ",T114"
                    strSQL &= ",T115"
                    strSQL &= ",T116"
                    strSQL &= ",T121"
                    strSQL &= ",T131"
                    strSQL &= ",T141"
                    strSQL &= ",SEL"
                    strSQL &= ",CDATE"
                    strSQL &= ",NENDO"
                    strSQL &= ",TUKI"
                    strSQL &= ") Values ("
                    ' Values start at field 2. Fields 0 and 1 are appended last because NENDO and
                    ' TUKI come last in the column list.
                    strSQL &= " " & strField(2).TrimEnd().Replace("""", "")
                    strSQL &= "," & strField(3).TrimEnd().Replace("""", "")
                    strSQL &= "," & strField(4).TrimEnd().Replace("""", "")
                    strSQL &= "," & strField(5).TrimEnd().Replace("""", "")
                    strSQL &= "," & strField(6).TrimEnd().Replace("""", "")
                    strSQL &= "," & strField(7).TrimEnd().Replace("""", "")
                    strSQL &= "," & strField(8).TrimEnd().Replace("""", "")
                    strSQL &= "," & strField(9).TrimEnd().Replace("""", "")
                    strSQL &= "," & strField(10).TrimEnd().Replace("""", "")
                    strSQL &= "," & strField(11).TrimEnd().Replace("""", "")
                    strSQL &= "," & strField(12).TrimEnd().Replace("""", "")
                    strSQL &= "," & strField(13).TrimEnd().Replace("""", "")
                    strSQL &= "," & strField(14).TrimEnd().Replace("""", "")
                    strSQL &= "," & strField(15).TrimEnd().Replace("""", "")
                    strSQL &= "," & strField(16).TrimEnd().Replace("""", "")
                    strSQL &= "," & strField(17).TrimEnd().Replace("""", "")
                    strSQL &= "," & strField(18).TrimEnd().Replace("""", "")
                    strSQL &= "," & strField(19).TrimEnd().Replace("""", "")
                    strSQL &= "," & strField(20).TrimEnd().Replace("""", "")
                    strSQL &= "," & strField(21).TrimEnd().Replace("""", "")
                    strSQL &= "," & strField(22).TrimEnd().Replace("""", "")
                    strSQL &= "," & strField(23).TrimEnd().Replace("""", "")
                    strSQL &= "," & strField(24).TrimEnd().Replace("""", "")
                    strSQL &= "," & strField(25).TrimEnd().Replace("""", "")
                    strSQL &= "," & strField(26).TrimEnd().Replace("""", "")
                    strSQL &= "," & strField(27).TrimEnd().Replace("""", "")
                    strSQL &= "," & strField(28).TrimEnd().Replace("""", "")
                    strSQL &= "," & strField(29).TrimEnd().Replace("""", "")
                    strSQL &= "," & strField(30).TrimEnd().Replace("""", "")
                    strSQL &= "," & strField(31).TrimEnd().Replace("""", "")
                    strSQL &= "," & strField(32).TrimEnd().Replace("""", "")
                    strSQL &= "," & strField(33).TrimEnd().Replace("""", "")
                    strSQL &= "," & strField(34).TrimEnd().Replace("""", "")
                    strSQL &= "," & strField(35).TrimEnd().Replace("""", "")
                    strSQL &= "," & strField(36).TrimEnd().Replace("""", "")
                    strSQL &= "," & strField(37).TrimEnd().Replace("""", "")
                    strSQL &= "," & strField(38).TrimEnd().Replace("""", "")
                    strSQL &= "," & strField(39).TrimEnd().Replace("""", "")
                    strSQL &= "," & strField(40).TrimEnd().Replace("""", "")
                    strSQL &= "," & strField(41).TrimEnd().Replace("""", "")
                    strSQL &= "," & strField(42).TrimEnd().Replace("""", "")
                    strSQL &= "," & strField(43).TrimEnd().Replace("""", "")
                    strSQL &= "," & strField(44).TrimEnd().Replace("""", "")
                    strSQL &= "," & strField(45).TrimEnd().Replace("""", "")
                    strSQL &= "," & strField(46).TrimEnd().Replace("""", "")
                    strSQL &= "," & strField(47).TrimEnd().Replace("""", "")
                    strSQL &= "," & strField(48).TrimEnd().Replace("""", "")
                    strSQL &= "," & strField(49).TrimEnd().Replace("""", "")
                    strSQL &= "," & strField(50).TrimEnd().Replace("""", "")
                    strSQL &= "," & strField(51).TrimEnd().Replace("""", "")
                    strSQL &= "," & strField(52).TrimEnd().Replace("""", "")
                    strSQL &= "," & strField(53).TrimEnd().Replace("""", "")
                    strSQL &= "," & strField(54).TrimEnd().Replace("""", "")
                    strSQL &= "," & strField(55).TrimEnd().Replace("""", "")
                    strSQL &= "," & strField(56).TrimEnd().Replace("""", "")
                    strSQL &= "," & strField(57).TrimEnd().Replace("""", "")
                    strSQL &= "," & strField(58).TrimEnd().Replace("""", "")
                    strSQL &= "," & strField(59).TrimEnd().Replace("""", "")
                    strSQL &= "," & strField(60).TrimEnd().Replace("""", "")
                    strSQL &= "," & strField(61).TrimEnd().Replace("""", "")
                    strSQL &= "," & strField(62).TrimEnd().Replace("""", "")
                    strSQL &= "," & strField(63).TrimEnd().Replace("""", "")
                    ' Repeating the trim on field 64 is harmless because it is idempotent. The
                    ' UPDATE branch already normalized it the same way.
                    strField(64) = strField(64).TrimEnd().Replace("""", "")
                    ' As in the UPDATE, an empty date field is NULL here.
                    If strField(64).Equals("") Then
                        strSQL &= ",NULL"
                    Else
                        strSQL &= ",'" & strField(64).Substring(0, 4) & "/" & strField(64).Substring(4, 2) & "/" & strField(64).Substring(6, 2) & "'"
                    End If

                    ' An empty NENDO or TUKI is stored as NULL, which is exactly what the IS NULL
                    ' branch of the UPDATE matches when the same record is imported again.
                    strField(0) = strField(0).TrimEnd().Replace("""", "")
                    If strField(0).Equals("") Then
                        strSQL &= ",NULL"
                    Else
                        strSQL &= ",'" & strField(0).Substring(0, 4) & "/" & strField(0).Substring(4, 2) & "/" & strField(0).Substring(6, 2) & "'"
                    End If

                    strField(1) = strField(1).TrimEnd().Replace("""", "")
                    If strField(1).Equals("") Then
                        strSQL &= ",NULL"
                    Else
                        strSQL &= ",'" & strField(1).Substring(0, 4) & "/" & strField(1).Substring(4, 2) & "/" & strField(1).Substring(6, 2) & "'"
                    End If
                    strSQL &= ")"

                    ' The return value of the INSERT is not examined, so only an exception from it
                    ' stops the loop.
                    Database.ExecuteSql5(strSQL, -1)

                End If

            End While

            ' The Using block also disposes the reader when an exception leaves the loop, so the
            ' file handle is released on both paths.
            myReader.Close()
            End Using

            ' True is returned only when at least one record was read. RecordCount receives
            ' Total_Count as it stands, so for 3 records it is set to 2.
            If Total_Count >= 0 Then
                RecordCount = Total_Count
                Return True
            End If

            ' Reached only for an existing file with no records, and it returns False.
            Return ret


        Catch ex As Exception
            ' Every exception from reading, parsing, slicing or ExecuteSql5 is rethrown with the
            ' AKI0040IN prefix, and the original is kept as InnerException.
            Throw New Exception("AKI0040IN " & ex.Message, ex)

        Finally

        End Try
    End Function

    ''' <summary>
    ''' Trims trailing spaces, removes double quotes, then parses the text as a Decimal with
    ''' NumberStyles.Float in the invariant culture. That style accepts surrounding white space, a
    ''' leading sign, a decimal point and an exponent, but not thousands separators. The result is
    ''' returned as invariant text, and Decimal keeps the scale, so " -3.50" becomes "-3.50" and
    ''' "+7" becomes "7". Empty text throws a FormatException, and a value outside the Decimal range
    ''' throws an OverflowException.
    ''' </summary>
    Private Shared Function ToNumericLiteral(ByVal value As String) As String
        Dim text As String = value.TrimEnd().Replace("""", "")
        Return Decimal.Parse(text, NumberStyles.Float, CultureInfo.InvariantCulture).ToString(CultureInfo.InvariantCulture)
    End Function

End Class
