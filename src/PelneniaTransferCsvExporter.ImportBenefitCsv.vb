Partial Public Class PelneniaTransferCsvExporter

    ''' <summary>
    ''' 保険給付CSV取込
    ''' </summary>
    Public Function ImportBenefitCsv(ByVal gFILE As String) As Boolean

        ' Reads the CSV at gFILE line by line and, for each line, updates the matching 保険給付 record
        ' or inserts one. Returns True only when at least one line was processed. A missing file
        ' or an empty file leaves the result False and RecordCount unchanged. Every other failure
        ' comes back as an exception, not as False.
        ImportBenefitCsv = False
        ' Declared before the Try and set to Nothing so that the Finally block can see it and can
        ' tell whether a parser was ever created. When the file is missing, or GetEncoding fails,
        ' it is still Nothing when the Finally check runs, and no Close is attempted.
        Dim objCSVParser As Microsoft.VisualBasic.FileIO.TextFieldParser = Nothing

        ' Everything from the file check to the final count sits inside one Try. A failure at any
        ' step, whether reading or database, reaches the same Catch. The Finally runs on every
        ' exit path, including the early Exit Function below.
        Try
            ' WW_ROW is both the progress counter and the success flag. The check after the loop
            ' reads it to decide the return value, so it changes in only one place, after a line
            ' passes validation.
            Dim WW_ROW As Integer
            ' Receives the value returned by Database.ExecuteSql5 for the UPDATE. That value
            ' decides whether the INSERT runs for the current line.
            Dim WW_ANS As Long

            ' A missing file is not an error here. The method returns False without throwing, so
            ' callers must check the result to tell "no file" apart from success.
            If Not System.IO.File.Exists(gFILE) Then
                ' Leaving here keeps the False assigned at the top. The Finally still runs, finds
                ' objCSVParser still Nothing and skips Close.
                Exit Function
            End If

            ' Starts at -1 and is incremented once per processed line, so after N lines it holds N
            ' - 1. With 3 lines, WW_ROW ends at 2, and that value is what RecordCount receives.
            WW_ROW = -1
            ' Code page 932 is the Japanese Shift_JIS (Windows-31J) encoding. Reading the file
            ' with any other encoding would garble the Japanese text.
            Dim WW_ENC As System.Text.Encoding = System.Text.Encoding.GetEncoding(932)
            ' The constructor opens the file for reading. If it cannot be opened, for instance
            ' because it vanished after the Exists check, the exception goes to the Catch and
            ' comes back with the prefix, not as a False result.
            objCSVParser = New Microsoft.VisualBasic.FileIO.TextFieldParser(gFILE, WW_ENC)

            ' One string buffer is reused for both statements of a line. It is cleared before the
            ' UPDATE is built and again before the INSERT, so no text from one statement or one
            ' line carries into the next.
            Dim WW_LINEstr As String = ""
            ' Delimited mode splits each record at the delimiter set below instead of at fixed
            ' widths. Double-quoted fields are handled by the parser, so a comma inside quotes
            ' stays part of its field and is removed only by the cleanup in the loop below.
            objCSVParser.TextFieldType = FileIO.FieldType.Delimited
            ' Only the comma separates fields. A tab or a semicolon does not start a new field; a
            ' semicolon is later stripped out of the field text instead.
            objCSVParser.SetDelimiters(",")
            ' Each pass handles one record from start to end: pad and clean the fields, validate
            ' them, send the UPDATE, then send the INSERT if needed. A line is finished before the
            ' next one is read, which is why an exception leaves earlier lines written.
            While (Not objCSVParser.EndOfData)

                ' ReadFields returns the next record's fields as strings with their enclosing
                ' quotes removed. The parser skips blank lines, so they neither count toward
                ' WW_ROW nor produce SQL. A line the parser cannot split throws, which ends the
                ' import like any other failure.
                Dim WW_BYTE() As String = objCSVParser.ReadFields()
                ' The ReDim below gives every line a fresh array, so values from a longer previous
                ' line cannot survive into a shorter one.
                Dim strLINE() As String = Nothing
                ' This makes 501 slots, indexes 0 to 500. The loop below fills 0 to 499, and only
                ' indexes 0 to 174 are used later. A line with fewer fields gets "" for the rest,
                ' so the fixed indexes further down never run past the array. Fields past index
                ' 499 are dropped.
                ReDim strLINE(500)
                ' Each field is cleaned and defaulted in the same pass, so every later step sees
                ' its final text. Only indexes 0 to 499 are filled, which leaves strLINE(500) as
                ' Nothing; no code below reads it.
                For i As Integer = 0 To 499
                    ' True while i names a field the parser actually returned. For a line with 3
                    ' fields, WW_BYTE.Length is 3, so indexes 0 to 2 copy data and indexes 3 to
                    ' 499 take the Else branch.
                    If i <= WW_BYTE.Length - 1 Then
                        ' Commas, single quotes and semicolons are removed from every field before
                        ' any SQL text is built. For example, a field read as 1,234 becomes 1234.
                        ' That also means these characters can never reach the database through
                        ' this import.
                        strLINE(i) = WW_BYTE(i).Replace(",", "").Replace("'", "").Replace(";", "")
                    Else
                        ' Padding makes a short line look like one with empty trailing columns.
                        ' Its missing T columns then become "0" just below, while missing key
                        ' columns stay empty and fail validation.
                        strLINE(i) = ""
                    End If
                    ' Empty value columns (indexes 5 to 173, the T columns and SEL) become "0" so
                    ' the SQL always gets a number. The key columns 2 to 4, the dates in 0 and 1,
                    ' and CDATE in 174 are not defaulted.
                    If (i >= 5 And i <= 173 And strLINE(i) = "") Then
                        ' The check runs after cleanup, so a value field that held only stripped
                        ' characters also counts as empty. For example, a field read as ,; at
                        ' index 20 becomes "" and then "0", and T34 is written as zero.
                        strLINE(i) = "0"
                    End If
                Next

                ' Every line is checked before any SQL is built for it. Indexes 2 to 173 (TCD,
                ' HCD, DIV, the T columns and SEL) must parse as decimals in the invariant
                ' culture. An empty key column in 2 to 4 therefore fails here. The message numbers
                ' columns from 1, so a bad index 2 is reported as "column 3". The date columns 0,
                ' 1 and 174 are not checked here.
                For i As Integer = 2 To 173
                    ' Only the success or failure of the parse matters here; the parsed number
                    ' left in WW_NUM is not used afterwards.
                    Dim WW_NUM As Decimal
                    ' NumberStyles.Float accepts surrounding whitespace, a leading sign, a decimal
                    ' point and an exponent, but no thousands separators. The text itself, not
                    ' WW_NUM, is what goes into the SQL below.
                    If Not Decimal.TryParse(strLINE(i).TrimEnd().Replace("""", ""), System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, WW_NUM) Then
                        ' The exception ends the whole import. Lines before this one have already
                        ' been sent to the database and stay written, while later lines are never
                        ' read.
                        Throw New FormatException("Invalid numeric value in column " & (i + 1).ToString())
                    End If
                Next

                ' Counted only after the line passes validation.
                WW_ROW = WW_ROW + 1
                ' Clears the buffer before this line's UPDATE text is built.
                WW_LINEstr = ""
                ' The column mapping is fixed by position. Index 5 maps to T11, and the T columns
                ' run in 28 groups of six (T11 to T16, then T21 to T26, and so on up to T281 to
                ' T286), filling indexes 5 to 172. Index 173 maps to SEL and index 174 to CDATE.
                ' Column Tgk comes from index 5 + (g - 1) * 6 + (k - 1); for example, T23 is 5 + 6
                ' + 2 = 13. The INSERT below relies on the same mapping.
                WW_LINEstr = WW_LINEstr & "UPDATE 保険給付 SET "
                ' Numeric values are placed into the SQL text without quotes, so they must already
                ' be plain numbers. The validation loop above ensures this.
                WW_LINEstr = WW_LINEstr & " T11 = " & strLINE(5).TrimEnd().Replace("""", "")
                ' From T12 on, each SET item starts with a comma. Only T11 has a leading space
                ' instead, so the list has no stray comma at its start.
                WW_LINEstr = WW_LINEstr & ",T12 = " & strLINE(6).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T13 = " & strLINE(7).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T14 = " & strLINE(8).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T15 = " & strLINE(9).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T16 = " & strLINE(10).TrimEnd().Replace("""", "")
                ' The second group starts here, at index 5 + (2 - 1) * 6 = 11, directly after T16
                ' at index 10.
                WW_LINEstr = WW_LINEstr & ",T21 = " & strLINE(11).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T22 = " & strLINE(12).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T23 = " & strLINE(13).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T24 = " & strLINE(14).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T25 = " & strLINE(15).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T26 = " & strLINE(16).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T31 = " & strLINE(17).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T32 = " & strLINE(18).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T33 = " & strLINE(19).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T34 = " & strLINE(20).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T35 = " & strLINE(21).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T36 = " & strLINE(22).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T41 = " & strLINE(23).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T42 = " & strLINE(24).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T43 = " & strLINE(25).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T44 = " & strLINE(26).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T45 = " & strLINE(27).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T46 = " & strLINE(28).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T51 = " & strLINE(29).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T52 = " & strLINE(30).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T53 = " & strLINE(31).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T54 = " & strLINE(32).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T55 = " & strLINE(33).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T56 = " & strLINE(34).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T61 = " & strLINE(35).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T62 = " & strLINE(36).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T63 = " & strLINE(37).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T64 = " & strLINE(38).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T65 = " & strLINE(39).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T66 = " & strLINE(40).TrimEnd().Replace("""", "")
                ' Group 5 begins at index 5 + 4 * 6 = 29, which is T51.
                WW_LINEstr = WW_LINEstr & ",T71 = " & strLINE(41).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T72 = " & strLINE(42).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T73 = " & strLINE(43).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T74 = " & strLINE(44).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T75 = " & strLINE(45).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T76 = " & strLINE(46).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T81 = " & strLINE(47).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T82 = " & strLINE(48).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T83 = " & strLINE(49).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T84 = " & strLINE(50).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T85 = " & strLINE(51).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T86 = " & strLINE(52).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T91 = " & strLINE(53).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T92 = " & strLINE(54).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T93 = " & strLINE(55).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T94 = " & strLINE(56).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T95 = " & strLINE(57).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T96 = " & strLINE(58).TrimEnd().Replace("""", "")
                ' From group 10 on, the names gain a digit. T101 is group 10, column 1, at index 5
                ' + 9 * 6 = 59. It is not a column of group 1, even though its name starts with
                ' T1.
                WW_LINEstr = WW_LINEstr & ",T101 = " & strLINE(59).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T102 = " & strLINE(60).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T103 = " & strLINE(61).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T104 = " & strLINE(62).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T105 = " & strLINE(63).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T106 = " & strLINE(64).TrimEnd().Replace("""", "")
                ' Group 11 begins at index 5 + 10 * 6 = 65, which is T111.
                WW_LINEstr = WW_LINEstr & ",T111 = " & strLINE(65).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T112 = " & strLINE(66).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T113 = " & strLINE(67).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T114 = " & strLINE(68).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T115 = " & strLINE(69).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T116 = " & strLINE(70).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T121 = " & strLINE(71).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T122 = " & strLINE(72).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T123 = " & strLINE(73).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T124 = " & strLINE(74).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T125 = " & strLINE(75).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T126 = " & strLINE(76).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T131 = " & strLINE(77).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T132 = " & strLINE(78).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T133 = " & strLINE(79).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T134 = " & strLINE(80).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T135 = " & strLINE(81).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T136 = " & strLINE(82).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T141 = " & strLINE(83).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T142 = " & strLINE(84).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T143 = " & strLINE(85).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T144 = " & strLINE(86).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T145 = " & strLINE(87).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T146 = " & strLINE(88).TrimEnd().Replace("""", "")
                ' Group 15 begins at index 5 + 14 * 6 = 89, which is T151.
                WW_LINEstr = WW_LINEstr & ",T151 = " & strLINE(89).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T152 = " & strLINE(90).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T153 = " & strLINE(91).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T154 = " & strLINE(92).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T155 = " & strLINE(93).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T156 = " & strLINE(94).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T161 = " & strLINE(95).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T162 = " & strLINE(96).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T163 = " & strLINE(97).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T164 = " & strLINE(98).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T165 = " & strLINE(99).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T166 = " & strLINE(100).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T171 = " & strLINE(101).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T172 = " & strLINE(102).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T173 = " & strLINE(103).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T174 = " & strLINE(104).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T175 = " & strLINE(105).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T176 = " & strLINE(106).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T181 = " & strLINE(107).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T182 = " & strLINE(108).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T183 = " & strLINE(109).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T184 = " & strLINE(110).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T185 = " & strLINE(111).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T186 = " & strLINE(112).TrimEnd().Replace("""", "")
                ' Group 19 begins at index 5 + 18 * 6 = 113, which is T191.
                WW_LINEstr = WW_LINEstr & ",T191 = " & strLINE(113).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T192 = " & strLINE(114).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T193 = " & strLINE(115).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T194 = " & strLINE(116).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T195 = " & strLINE(117).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T196 = " & strLINE(118).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T201 = " & strLINE(119).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T202 = " & strLINE(120).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T203 = " & strLINE(121).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T204 = " & strLINE(122).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T205 = " & strLINE(123).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T206 = " & strLINE(124).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T211 = " & strLINE(125).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T212 = " & strLINE(126).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T213 = " & strLINE(127).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T214 = " & strLINE(128).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T215 = " & strLINE(129).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T216 = " & strLINE(130).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T221 = " & strLINE(131).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T222 = " & strLINE(132).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T223 = " & strLINE(133).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T224 = " & strLINE(134).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T225 = " & strLINE(135).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T226 = " & strLINE(136).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T231 = " & strLINE(137).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T232 = " & strLINE(138).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T233 = " & strLINE(139).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T234 = " & strLINE(140).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T235 = " & strLINE(141).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T236 = " & strLINE(142).TrimEnd().Replace("""", "")
                ' Group 24 begins at index 5 + 23 * 6 = 143, which is T241.
                WW_LINEstr = WW_LINEstr & ",T241 = " & strLINE(143).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T242 = " & strLINE(144).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T243 = " & strLINE(145).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T244 = " & strLINE(146).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T245 = " & strLINE(147).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T246 = " & strLINE(148).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T251 = " & strLINE(149).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T252 = " & strLINE(150).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T253 = " & strLINE(151).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T254 = " & strLINE(152).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T255 = " & strLINE(153).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T256 = " & strLINE(154).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T261 = " & strLINE(155).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T262 = " & strLINE(156).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T263 = " & strLINE(157).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T264 = " & strLINE(158).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T265 = " & strLINE(159).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T266 = " & strLINE(160).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T271 = " & strLINE(161).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T272 = " & strLINE(162).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T273 = " & strLINE(163).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T274 = " & strLINE(164).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T275 = " & strLINE(165).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T276 = " & strLINE(166).TrimEnd().Replace("""", "")
                ' The last group, 28, begins at index 5 + 27 * 6 = 167. Its sixth column, T286 at
                ' index 172, is the last T column.
                WW_LINEstr = WW_LINEstr & ",T281 = " & strLINE(167).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T282 = " & strLINE(168).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T283 = " & strLINE(169).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T284 = " & strLINE(170).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T285 = " & strLINE(171).TrimEnd().Replace("""", "")
                WW_LINEstr = WW_LINEstr & ",T286 = " & strLINE(172).TrimEnd().Replace("""", "")
                ' SEL is the last numeric SET item. It comes from index 173, the last index that
                ' is both defaulted to "0" and checked by the validation loop.
                WW_LINEstr = WW_LINEstr & ",SEL = " & strLINE(173).TrimEnd().Replace("""", "")
                ' CDATE must be given as at least eight characters laid out as yyyyMMdd. They are
                ' split 4-2-2 and joined with slashes, so 'YYYYMMDD' becomes 'YYYY/MM/DD'.
                ' Characters after the eighth are ignored. A non-empty value shorter than eight
                ' characters makes Substring throw, which ends the import.
                strLINE(174) = strLINE(174).TrimEnd().Replace("""", "")
                ' Equals("") is tested after the trim and the quote removal, so a CDATE that held
                ' only spaces or double quotes also writes NULL.
                If strLINE(174).Equals("") Then
                    ' An empty CDATE clears the stored date to NULL instead of leaving it as it
                    ' was.
                    WW_LINEstr = WW_LINEstr & ",CDATE = NULL"
                Else
                    ' The code does not check that the eight characters are digits or form a real
                    ' date. A value such as 12345678 is written as '1234/56/78', and acceptance is
                    ' left to the database; if the database rejects it, the resulting exception
                    ' ends the import.
                    WW_LINEstr = WW_LINEstr & ",CDATE = '" & strLINE(174).Substring(0, 4) & "/" & strLINE(174).Substring(4, 2) & "/" & strLINE(174).Substring(6, 2) & "'"
                End If
                ' The record is matched by TCD, HCD and DIV as unquoted numbers, optionally
                ' narrowed by NENDO and TUKI. Each fragment starts with spaces so the joined text
                ' keeps its keywords apart.
                WW_LINEstr = WW_LINEstr & " WHERE TCD   = " & strLINE(2).TrimEnd().Replace("""", "")
                ' HCD, like TCD, is written bare. An empty key would already have failed the
                ' validation loop, so a number always appears here.
                WW_LINEstr = WW_LINEstr & "   AND HCD   = " & strLINE(3).TrimEnd().Replace("""", "")
                ' DIV is the last of the three numeric keys. The date columns that follow are
                ' compared as quoted text or by IS NULL, never as bare numbers.
                WW_LINEstr = WW_LINEstr & "   AND DIV   = " & strLINE(4).TrimEnd().Replace("""", "")
                ' An empty NENDO in column 0 matches only rows whose NENDO is NULL, as the INSERT
                ' stores it. A non-empty value uses the same yyyyMMdd layout as CDATE: it needs at
                ' least eight characters or Substring throws.
                strLINE(0) = strLINE(0).TrimEnd().Replace("""", "")
                ' Column 0 has no "0" default and no numeric check, so whether it is empty here
                ' depends only on what the file held after cleanup and the trim just above.
                If Not strLINE(0).Equals("") Then
                    ' For a non-empty value, the literal is built the same way as CDATE's, so
                    ' NENDO is compared as a 'yyyy/MM/dd' string.
                    WW_LINEstr = WW_LINEstr & "  AND NENDO  = '" & strLINE(0).Substring(0, 4) & "/" & strLINE(0).Substring(4, 2) & "/" & strLINE(0).Substring(6, 2) & "'"
                Else
                    ' IS NULL is needed because "= NULL" would not match a NULL column in SQL. It
                    ' keeps the UPDATE able to find rows that the INSERT below stored with a NULL
                    ' NENDO.
                    WW_LINEstr = WW_LINEstr & "  AND NENDO IS NULL"
                End If
                ' TUKI follows the same rules as NENDO. When it is empty, only a NULL TUKI
                ' matches.
                strLINE(1) = strLINE(1).TrimEnd().Replace("""", "")
                ' Column 1 is trimmed and stripped once here. The INSERT branch repeats the same
                ' step, which leaves the text unchanged because it is already trimmed and free of
                ' quotes.
                If Not strLINE(1).Equals("") Then
                    ' Uses the same 4-2-2 split as NENDO, with the same eight-character minimum.
                    WW_LINEstr = WW_LINEstr & "  AND TUKI  = '" & strLINE(1).Substring(0, 4) & "/" & strLINE(1).Substring(4, 2) & "/" & strLINE(1).Substring(6, 2) & "'"
                Else
                    ' Matches a NULL TUKI, pairing with the NULL that the INSERT writes for an
                    ' empty column 1.
                    WW_LINEstr = WW_LINEstr & "  AND TUKI IS NULL"
                End If

                ' The INSERT below runs only when this call returns zero or less.
                WW_ANS = Database.ExecuteSql5(WW_LINEstr, -1)
                ' A positive result from the UPDATE call ends this line's work. Zero or a negative
                ' value sends the line on to the INSERT built below from the same cleaned fields.
                If WW_ANS <= 0 Then
                    ' Starts the INSERT text from empty. Without this reset, the INSERT would be
                    ' appended to the UPDATE text that was just sent.
                    WW_LINEstr = ""
                    ' The column list and the Values list must stay in the same order. Values come
                    ' from indexes 2, 3, 4, then 5 to 173, then 174, 0 and 1. NENDO and TUKI are
                    ' first in the CSV but last here, so adding or moving a column means changing
                    ' both lists and the UPDATE.
                    WW_LINEstr = WW_LINEstr & "INSERT INTO 保険給付( "
                    ' TCD is first in the column list, and index 2 is first in the Values list.
                    ' The three keys lead both lists in the order TCD, HCD, DIV.
                    WW_LINEstr = WW_LINEstr & " TCD"
                    WW_LINEstr = WW_LINEstr & ",HCD"
                    WW_LINEstr = WW_LINEstr & ",DIV"
                    ' The T columns follow in the same group order as in the UPDATE, T11 through
                    ' T286. The 168 names here (28 groups of six) match the 168 values taken from
                    ' indexes 5 to 172.
                    WW_LINEstr = WW_LINEstr & ",T11"
                    WW_LINEstr = WW_LINEstr & ",T12"
                    WW_LINEstr = WW_LINEstr & ",T13"
                    WW_LINEstr = WW_LINEstr & ",T14"
                    WW_LINEstr = WW_LINEstr & ",T15"
                    WW_LINEstr = WW_LINEstr & ",T16"
                    ' T21 is the seventh T name, which matches index 11 in the Values list.
                    WW_LINEstr = WW_LINEstr & ",T21"
                    WW_LINEstr = WW_LINEstr & ",T22"
                    WW_LINEstr = WW_LINEstr & ",T23"
                    WW_LINEstr = WW_LINEstr & ",T24"
                    WW_LINEstr = WW_LINEstr & ",T25"
                    WW_LINEstr = WW_LINEstr & ",T26"
                    WW_LINEstr = WW_LINEstr & ",T31"
                    WW_LINEstr = WW_LINEstr & ",T32"
                    WW_LINEstr = WW_LINEstr & ",T33"
                    WW_LINEstr = WW_LINEstr & ",T34"
                    WW_LINEstr = WW_LINEstr & ",T35"
                    WW_LINEstr = WW_LINEstr & ",T36"
                    WW_LINEstr = WW_LINEstr & ",T41"
                    WW_LINEstr = WW_LINEstr & ",T42"
                    WW_LINEstr = WW_LINEstr & ",T43"
                    WW_LINEstr = WW_LINEstr & ",T44"
                    WW_LINEstr = WW_LINEstr & ",T45"
                    WW_LINEstr = WW_LINEstr & ",T46"
                    WW_LINEstr = WW_LINEstr & ",T51"
                    WW_LINEstr = WW_LINEstr & ",T52"
                    WW_LINEstr = WW_LINEstr & ",T53"
                    WW_LINEstr = WW_LINEstr & ",T54"
                    WW_LINEstr = WW_LINEstr & ",T55"
                    WW_LINEstr = WW_LINEstr & ",T56"
                    WW_LINEstr = WW_LINEstr & ",T61"
                    WW_LINEstr = WW_LINEstr & ",T62"
                    WW_LINEstr = WW_LINEstr & ",T63"
                    WW_LINEstr = WW_LINEstr & ",T64"
                    WW_LINEstr = WW_LINEstr & ",T65"
                    WW_LINEstr = WW_LINEstr & ",T66"
                    WW_LINEstr = WW_LINEstr & ",T71"
                    WW_LINEstr = WW_LINEstr & ",T72"
                    WW_LINEstr = WW_LINEstr & ",T73"
                    WW_LINEstr = WW_LINEstr & ",T74"
                    WW_LINEstr = WW_LINEstr & ",T75"
                    WW_LINEstr = WW_LINEstr & ",T76"
                    WW_LINEstr = WW_LINEstr & ",T81"
                    WW_LINEstr = WW_LINEstr & ",T82"
                    WW_LINEstr = WW_LINEstr & ",T83"
                    WW_LINEstr = WW_LINEstr & ",T84"
                    WW_LINEstr = WW_LINEstr & ",T85"
                    WW_LINEstr = WW_LINEstr & ",T86"
                    WW_LINEstr = WW_LINEstr & ",T91"
                    WW_LINEstr = WW_LINEstr & ",T92"
                    WW_LINEstr = WW_LINEstr & ",T93"
                    WW_LINEstr = WW_LINEstr & ",T94"
                    WW_LINEstr = WW_LINEstr & ",T95"
                    WW_LINEstr = WW_LINEstr & ",T96"
                    ' T101 is the 55th T name (nine full groups of six, then one more), which
                    ' matches index 59 in the Values list.
                    WW_LINEstr = WW_LINEstr & ",T101"
                    WW_LINEstr = WW_LINEstr & ",T102"
                    WW_LINEstr = WW_LINEstr & ",T103"
                    WW_LINEstr = WW_LINEstr & ",T104"
                    WW_LINEstr = WW_LINEstr & ",T105"
                    WW_LINEstr = WW_LINEstr & ",T106"
                    WW_LINEstr = WW_LINEstr & ",T111"
                    WW_LINEstr = WW_LINEstr & ",T112"
                    WW_LINEstr = WW_LINEstr & ",T113"
                    WW_LINEstr = WW_LINEstr & ",T114"
                    WW_LINEstr = WW_LINEstr & ",T115"
                    WW_LINEstr = WW_LINEstr & ",T116"
                    WW_LINEstr = WW_LINEstr & ",T121"
                    WW_LINEstr = WW_LINEstr & ",T122"
                    WW_LINEstr = WW_LINEstr & ",T123"
                    WW_LINEstr = WW_LINEstr & ",T124"
                    WW_LINEstr = WW_LINEstr & ",T125"
                    WW_LINEstr = WW_LINEstr & ",T126"
                    WW_LINEstr = WW_LINEstr & ",T131"
                    WW_LINEstr = WW_LINEstr & ",T132"
                    WW_LINEstr = WW_LINEstr & ",T133"
                    WW_LINEstr = WW_LINEstr & ",T134"
                    WW_LINEstr = WW_LINEstr & ",T135"
                    WW_LINEstr = WW_LINEstr & ",T136"
                    WW_LINEstr = WW_LINEstr & ",T141"
                    WW_LINEstr = WW_LINEstr & ",T142"
                    WW_LINEstr = WW_LINEstr & ",T143"
                    WW_LINEstr = WW_LINEstr & ",T144"
                    WW_LINEstr = WW_LINEstr & ",T145"
                    WW_LINEstr = WW_LINEstr & ",T146"
                    WW_LINEstr = WW_LINEstr & ",T151"
                    WW_LINEstr = WW_LINEstr & ",T152"
                    WW_LINEstr = WW_LINEstr & ",T153"
                    WW_LINEstr = WW_LINEstr & ",T154"
                    WW_LINEstr = WW_LINEstr & ",T155"
                    WW_LINEstr = WW_LINEstr & ",T156"
                    WW_LINEstr = WW_LINEstr & ",T161"
                    WW_LINEstr = WW_LINEstr & ",T162"
                    WW_LINEstr = WW_LINEstr & ",T163"
                    WW_LINEstr = WW_LINEstr & ",T164"
                    WW_LINEstr = WW_LINEstr & ",T165"
                    WW_LINEstr = WW_LINEstr & ",T166"
                    WW_LINEstr = WW_LINEstr & ",T171"
                    WW_LINEstr = WW_LINEstr & ",T172"
                    WW_LINEstr = WW_LINEstr & ",T173"
                    WW_LINEstr = WW_LINEstr & ",T174"
                    WW_LINEstr = WW_LINEstr & ",T175"
                    WW_LINEstr = WW_LINEstr & ",T176"
                    WW_LINEstr = WW_LINEstr & ",T181"
                    WW_LINEstr = WW_LINEstr & ",T182"
                    WW_LINEstr = WW_LINEstr & ",T183"
                    WW_LINEstr = WW_LINEstr & ",T184"
                    WW_LINEstr = WW_LINEstr & ",T185"
                    WW_LINEstr = WW_LINEstr & ",T186"
                    WW_LINEstr = WW_LINEstr & ",T191"
                    WW_LINEstr = WW_LINEstr & ",T192"
                    WW_LINEstr = WW_LINEstr & ",T193"
                    WW_LINEstr = WW_LINEstr & ",T194"
                    WW_LINEstr = WW_LINEstr & ",T195"
                    WW_LINEstr = WW_LINEstr & ",T196"
                    WW_LINEstr = WW_LINEstr & ",T201"
                    WW_LINEstr = WW_LINEstr & ",T202"
                    WW_LINEstr = WW_LINEstr & ",T203"
                    WW_LINEstr = WW_LINEstr & ",T204"
                    WW_LINEstr = WW_LINEstr & ",T205"
                    WW_LINEstr = WW_LINEstr & ",T206"
                    WW_LINEstr = WW_LINEstr & ",T211"
                    WW_LINEstr = WW_LINEstr & ",T212"
                    WW_LINEstr = WW_LINEstr & ",T213"
                    WW_LINEstr = WW_LINEstr & ",T214"
                    WW_LINEstr = WW_LINEstr & ",T215"
                    WW_LINEstr = WW_LINEstr & ",T216"
                    WW_LINEstr = WW_LINEstr & ",T221"
                    WW_LINEstr = WW_LINEstr & ",T222"
                    WW_LINEstr = WW_LINEstr & ",T223"
                    WW_LINEstr = WW_LINEstr & ",T224"
                    WW_LINEstr = WW_LINEstr & ",T225"
                    WW_LINEstr = WW_LINEstr & ",T226"
                    WW_LINEstr = WW_LINEstr & ",T231"
                    WW_LINEstr = WW_LINEstr & ",T232"
                    WW_LINEstr = WW_LINEstr & ",T233"
                    WW_LINEstr = WW_LINEstr & ",T234"
                    WW_LINEstr = WW_LINEstr & ",T235"
                    WW_LINEstr = WW_LINEstr & ",T236"
                    WW_LINEstr = WW_LINEstr & ",T241"
                    WW_LINEstr = WW_LINEstr & ",T242"
                    WW_LINEstr = WW_LINEstr & ",T243"
                    WW_LINEstr = WW_LINEstr & ",T244"
                    WW_LINEstr = WW_LINEstr & ",T245"
                    WW_LINEstr = WW_LINEstr & ",T246"
                    WW_LINEstr = WW_LINEstr & ",T251"
                    WW_LINEstr = WW_LINEstr & ",T252"
                    WW_LINEstr = WW_LINEstr & ",T253"
                    WW_LINEstr = WW_LINEstr & ",T254"
                    WW_LINEstr = WW_LINEstr & ",T255"
                    WW_LINEstr = WW_LINEstr & ",T256"
                    WW_LINEstr = WW_LINEstr & ",T261"
                    WW_LINEstr = WW_LINEstr & ",T262"
                    WW_LINEstr = WW_LINEstr & ",T263"
                    WW_LINEstr = WW_LINEstr & ",T264"
                    WW_LINEstr = WW_LINEstr & ",T265"
                    WW_LINEstr = WW_LINEstr & ",T266"
                    WW_LINEstr = WW_LINEstr & ",T271"
                    WW_LINEstr = WW_LINEstr & ",T272"
                    WW_LINEstr = WW_LINEstr & ",T273"
                    WW_LINEstr = WW_LINEstr & ",T274"
                    WW_LINEstr = WW_LINEstr & ",T275"
                    WW_LINEstr = WW_LINEstr & ",T276"
                    WW_LINEstr = WW_LINEstr & ",T281"
                    WW_LINEstr = WW_LINEstr & ",T282"
                    WW_LINEstr = WW_LINEstr & ",T283"
                    WW_LINEstr = WW_LINEstr & ",T284"
                    WW_LINEstr = WW_LINEstr & ",T285"
                    WW_LINEstr = WW_LINEstr & ",T286"
                    ' SEL closes the numeric columns. After it come the three columns whose values
                    ' can be NULL.
                    WW_LINEstr = WW_LINEstr & ",SEL"
                    ' CDATE, NENDO and TUKI are the only columns given as quoted text or NULL;
                    ' every earlier column takes a bare number.
                    WW_LINEstr = WW_LINEstr & ",CDATE"
                    WW_LINEstr = WW_LINEstr & ",NENDO"
                    ' With TUKI, the list holds 175 names: 3 keys, 168 T columns, SEL, CDATE,
                    ' NENDO and TUKI. The Values list must produce exactly 175 entries as well.
                    WW_LINEstr = WW_LINEstr & ",TUKI"
                    ' Closes the column list and opens the values. The first value follows after a
                    ' space, without a comma.
                    WW_LINEstr = WW_LINEstr & ") Values ("
                    ' Each value is taken exactly as it was placed in the UPDATE, so an inserted
                    ' record gets the same numbers an update would have written.
                    WW_LINEstr = WW_LINEstr & " " & strLINE(2).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(3).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(4).TrimEnd().Replace("""", "")
                    ' Index 5, the first T value, lines up with T11, the fourth name in the column
                    ' list.
                    WW_LINEstr = WW_LINEstr & "," & strLINE(5).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(6).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(7).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(8).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(9).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(10).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(11).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(12).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(13).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(14).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(15).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(16).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(17).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(18).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(19).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(20).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(21).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(22).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(23).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(24).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(25).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(26).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(27).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(28).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(29).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(30).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(31).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(32).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(33).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(34).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(35).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(36).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(37).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(38).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(39).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(40).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(41).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(42).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(43).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(44).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(45).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(46).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(47).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(48).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(49).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(50).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(51).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(52).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(53).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(54).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(55).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(56).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(57).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(58).TrimEnd().Replace("""", "")
                    ' Index 59 pairs with T101, the 55th T name, which is the same link the UPDATE
                    ' uses.
                    WW_LINEstr = WW_LINEstr & "," & strLINE(59).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(60).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(61).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(62).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(63).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(64).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(65).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(66).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(67).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(68).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(69).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(70).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(71).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(72).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(73).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(74).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(75).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(76).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(77).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(78).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(79).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(80).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(81).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(82).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(83).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(84).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(85).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(86).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(87).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(88).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(89).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(90).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(91).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(92).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(93).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(94).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(95).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(96).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(97).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(98).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(99).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(100).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(101).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(102).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(103).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(104).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(105).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(106).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(107).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(108).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(109).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(110).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(111).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(112).TrimEnd().Replace("""", "")
                    ' Index 113 pairs with T191, the first column of group 19.
                    WW_LINEstr = WW_LINEstr & "," & strLINE(113).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(114).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(115).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(116).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(117).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(118).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(119).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(120).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(121).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(122).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(123).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(124).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(125).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(126).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(127).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(128).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(129).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(130).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(131).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(132).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(133).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(134).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(135).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(136).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(137).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(138).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(139).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(140).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(141).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(142).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(143).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(144).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(145).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(146).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(147).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(148).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(149).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(150).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(151).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(152).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(153).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(154).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(155).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(156).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(157).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(158).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(159).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(160).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(161).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(162).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(163).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(164).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(165).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(166).TrimEnd().Replace("""", "")
                    ' Index 167 pairs with T281, the first column of the last group.
                    WW_LINEstr = WW_LINEstr & "," & strLINE(167).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(168).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(169).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(170).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(171).TrimEnd().Replace("""", "")
                    WW_LINEstr = WW_LINEstr & "," & strLINE(172).TrimEnd().Replace("""", "")
                    ' Index 173 fills SEL, the last numeric value and the last one checked by the
                    ' validation loop.
                    WW_LINEstr = WW_LINEstr & "," & strLINE(173).TrimEnd().Replace("""", "")
                    ' strLINE(174) was already trimmed and stripped while the UPDATE was built.
                    ' This repeat leaves it unchanged, so the INSERT sees the same CDATE text the
                    ' UPDATE used.
                    strLINE(174) = strLINE(174).TrimEnd().Replace("""", "")
                    If strLINE(174).Equals("") Then
                        ' An unquoted NULL leaves the column empty for an empty CDATE, the same
                        ' outcome the UPDATE's CDATE = NULL gives.
                        WW_LINEstr = WW_LINEstr & ",NULL"
                    Else
                        ' Uses the same 4-2-2 split as the UPDATE. A non-empty value shorter than
                        ' eight characters would already have thrown there, so on this path the
                        ' Substring calls always get a long enough string.
                        WW_LINEstr = WW_LINEstr & ",'" & strLINE(174).Substring(0, 4) & "/" & strLINE(174).Substring(4, 2) & "/" & strLINE(174).Substring(6, 2) & "'"
                    End If
                    ' As with CDATE, the value was already cleaned for the WHERE clause, so this
                    ' step does not change it.
                    strLINE(0) = strLINE(0).TrimEnd().Replace("""", "")
                    ' An empty NENDO is stored as NULL, the value the UPDATE matched. TUKI below is
                    ' handled the same way.
                    If strLINE(0).Equals("") Then
                        ' NULL here is what the UPDATE's NENDO IS NULL test matches, so a later
                        ' import of the same line can find this row.
                        WW_LINEstr = WW_LINEstr & ",NULL"
                    Else
                        ' The date text written here is the same text the WHERE clause compared,
                        ' so a later import of the same line can match this row by NENDO.
                        WW_LINEstr = WW_LINEstr & ",'" & strLINE(0).Substring(0, 4) & "/" & strLINE(0).Substring(4, 2) & "/" & strLINE(0).Substring(6, 2) & "'"
                    End If
                    ' TUKI, the last value, is cleaned again, with the same no-op result.
                    strLINE(1) = strLINE(1).TrimEnd().Replace("""", "")
                    If strLINE(1).Equals("") Then
                        ' An empty TUKI is stored as NULL, which the UPDATE's TUKI IS NULL test
                        ' can match on a later run.
                        WW_LINEstr = WW_LINEstr & ",NULL"
                    Else
                        ' Built the same way as NENDO. This is the last value, followed only by
                        ' the closing parenthesis.
                        WW_LINEstr = WW_LINEstr & ",'" & strLINE(1).Substring(0, 4) & "/" & strLINE(1).Substring(4, 2) & "/" & strLINE(1).Substring(6, 2) & "'"
                    End If
                    ' Closes the Values list. The statement is now complete, with 175 values for
                    ' 175 columns.
                    WW_LINEstr = WW_LINEstr & ")"

                    ' Sent through the same call and with the same second argument, -1, as the
                    ' UPDATE.
                    WW_ANS = Database.ExecuteSql5(WW_LINEstr, -1)
                End If

            End While
            ' Closes the parser once all records have been read. The Finally block below calls
            ' Close again on the same object.
            objCSVParser.Close()

            ' True means at least one line went through. RecordCount receives WW_ROW, which is one
            ' less than the number of lines. A file with one line stores 0 and still returns True.
            If WW_ROW >= 0 Then
                ' RecordCount is set only on this success path. When no line was processed, it
                ' keeps whatever value it had before the call.
                RecordCount = WW_ROW
                ' Set in the same block as RecordCount, so neither changes unless the whole file
                ' was read without an exception.
                ImportBenefitCsv = True
            End If

        Catch ex As Exception
            ' Any failure is rethrown with the prefix "AKI0030IN " in front of its message, and
            ' the original is kept as the inner exception. This covers a bad number, a short date
            ' field, a read error and a database error. The caller gets this exception instead of
            ' a False result.
            Throw New Exception("AKI0030IN " + ex.Message, ex)

        Finally
            ' The Finally runs after a normal finish, after the early Exit Function and after the
            ' Catch rethrows. The Nothing test covers the paths where the parser was never built.
            If objCSVParser IsNot Nothing Then
                ' Releases the file even when an exception stopped the loop partway, so the file
                ' is not left open after a failed import.
                objCSVParser.Close()
            End If
        End Try

    End Function

End Class
