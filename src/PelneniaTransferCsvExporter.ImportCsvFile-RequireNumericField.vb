Partial Public Class PelneniaTransferCsvExporter

    ''' <summary>
    ''' Reads gFILE as a Shift-JIS CSV. For each line it updates the TFPDDATA row with the same TCD,
    ''' HCD and DIV (and NENDO and TUKI when given), or inserts one when the update reports no row.
    ''' Returns True only when at least one line was read. Each line is written before the next is
    ''' read.
    ''' </summary>
    Public Function ImportCsvFile(ByVal gFILE As String) As Boolean

        ' Starts False so that a missing file or a file with no lines reports that nothing was
        ' read.
        ImportCsvFile = False

        ' Declared before the Try and set to Nothing so the Finally block can tell whether a
        ' parser was ever created. It stays Nothing when the existence check returns early or when
        ' the constructor throws.
        Dim tfp As Microsoft.VisualBasic.FileIO.TextFieldParser = Nothing

        ' The Try covers the existence check, the read loop and every database call, so any
        ' exception from them reaches the one Catch below. The Finally runs on every exit path,
        ' including both Exit Function statements.
        Try

            '存在チェック
            If System.IO.File.Exists(gFILE) = False Then
                ' The return value is already False from the first assignment. This path returns
                ' before any parser exists, so a missing path gives the caller False and no
                ' exception.
                ImportCsvFile = False
                ' Exit Function inside the Try still runs the Finally, which skips Close here
                ' because tfp is still Nothing.
                Exit Function
            End If

            ' Both the copy loop and the numeric-check loop use this index. Each loop sets its own
            ' start value, so nothing carries over between the loops or between lines.
            Dim J As Integer
            ' Read only after the loop, where it decides both the return value and how much
            ' CheckCount grows.
            Dim INTC As Integer

            ' -1 means no line has been read yet; see the check after the loop.
            INTC = -1

            ' The path is passed on unchanged, so the parser opens the same string that
            ' File.Exists tested above.
            Dim CSV_FILE As String = gFILE   '読みこむCSVファイルのパスを指定する

            '読み込むCSVファイルのエンコーディングを指定する
            'Shift JISならば"Shift_JIS"とする
            Dim enc As System.Text.Encoding =
                System.Text.Encoding.GetEncoding(932)

            'TextFieldParserオブジェクトを作成する
            tfp = New Microsoft.VisualBasic.FileIO.TextFieldParser(
                CSV_FILE, enc)

            ' One buffer holds the UPDATE text. When the UPDATE reports no row, the buffer is
            ' cleared and reused for the INSERT, so each statement is built from empty.
            Dim SQLSTR As String = ""

            '読み込むCSVファイルの区切り文字，カンマとする
            tfp.TextFieldType =
                Microsoft.VisualBasic.FileIO.FieldType.Delimited
            '区切り文字はカンマ（","）とする
            tfp.SetDelimiters(",")

            ' Each pass takes one record from the parser. The loop ends when the parser reports no
            ' more data, so the UPDATE and possible INSERT run once per record returned by
            ' ReadFields.
            While (Not tfp.EndOfData)
                ' Raw fields as the parser returned them. Their count varies from line to line.
                Dim stcsvw() As String
                ' Fixed-size working copy. Every later step reads fields from it by position, so
                ' the position of a value in the CSV line fixes the column it lands in.
                Dim stcsv2() As String

                ' ReadFields throws MalformedLineException when it cannot parse a line. That ends
                ' the import through the Catch with no SQL run for that line.
                stcsvw = tfp.ReadFields()
                ' ReDim with 500 gives indexes 0 to 500, and the loop fills 0 to 499. Fields past
                ' the 500th in a line are dropped, and missing ones read as "".
                ReDim stcsv2(500)
                ' A line with 190 fields fills indexes 0 to 189 from the file and 190 to 499 with
                ' "". A line with 3 fields has "" from index 3 onward before the defaults below
                ' are applied.
                For J = 0 To 499
                    ' Length - 1 is the last index the line supplied, so this test keeps the read
                    ' from stcsvw inside a short line.
                    If J <= stcsvw.Length - 1 Then
                        ' The cleaned fields are joined straight into SQL text, so commas, single
                        ' quotes and semicolons are stripped here. Stripping the comma also turns
                        ' a quoted figure such as "1,234" into 1234, which the numeric check can
                        ' then accept.
                        stcsv2(J) = stcsvw(J).Replace(",", "").Replace("'", "").Replace(";", "")
                    Else
                        ' From here a missing field is handled exactly like a blank one. Missing
                        ' fields 0, 1 and 186 give NULL dates, missing fields 5 to 185 give 0, and
                        ' missing keys 2 to 4 fail the numeric check.
                        stcsv2(J) = ""
                    End If

                    ' Only fields 5 to 185 (the T figures and SEL) turn blank into "0". The date
                    ' fields 0, 1 and 186 stay blank so they can become NULL. The keys 2 to 4 also
                    ' stay blank, and a blank key then fails the numeric check.
                    If J >= 5 And J <= 185 Then
                        ' The test runs after the stripping above. A field holding only commas,
                        ' quotes or semicolons, such as ";", is therefore blank here and becomes
                        ' "0".
                        If stcsv2(J) = "" Then
                            ' "0" passes RequireNumericField and becomes the literal 0 in both the
                            ' SET list and the VALUES list.
                            stcsv2(J) = "0"
                        End If
                    End If

                Next

                ' This runs before any SQL for the line is built, so a non-numeric key or figure
                ' throws before the line reaches the table.
                For J = 2 To 185
                    ' The returned text replaces the field in place, so the TrimEnd and Replace
                    ' calls later applied to fields 2 to 185 no longer change them. Fields 0, 1
                    ' and 186 lie outside this range and get no format check. Only their length is
                    ' tested, by Substring, when a date is built.
                    stcsv2(J) = RequireNumericField(stcsv2(J))
                Next

                ' The counter rises only after the whole line has passed the numeric check. A line
                ' that throws is not counted, and no later line is read.
                INTC = INTC + 1
                ' Clears the text left from the previous line's UPDATE or INSERT.
                SQLSTR = ""
                ' The statement is built as the SET list, then CDATE, then the WHERE on TCD, HCD,
                ' DIV, NENDO and TUKI. The SET list uses the same fields as the INSERT below, so
                ' either path writes the same figures.
                SQLSTR = SQLSTR & "UPDATE TFPDDATA SET "
                ' Figures go in as bare numeric literals. Fields 5 to 184 map in order to T11
                ' through T288, so field 5 is T11 and field 184 is T288.
                SQLSTR = SQLSTR & " T11= " & stcsv2(5).TrimEnd.Replace("""", "")
                ' Every assignment from here on starts with a comma, because only T11 opens the
                ' SET list. A field 6 of "12" adds ",T12 = 12".
                SQLSTR = SQLSTR & ",T12 = " & stcsv2(6).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T13 = " & stcsv2(7).TrimEnd.Replace("""", "")
                ' T1 to T4 have three columns each. The index is 5 + 3 × (group − 1) + (position −
                ' 1), so T21 is 5 + 3 + 0 = 8.
                SQLSTR = SQLSTR & ",T21 = " & stcsv2(8).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T22 = " & stcsv2(9).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T23 = " & stcsv2(10).TrimEnd.Replace("""", "")
                ' By the same rule T31 is 5 + 3 × 2 + 0 = 11.
                SQLSTR = SQLSTR & ",T31 = " & stcsv2(11).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T32 = " & stcsv2(12).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T33 = " & stcsv2(13).TrimEnd.Replace("""", "")
                ' T41 at field 14 starts the last three-column group, which ends with T43 at field
                ' 16.
                SQLSTR = SQLSTR & ",T41 = " & stcsv2(14).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T42 = " & stcsv2(15).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T43 = " & stcsv2(16).TrimEnd.Replace("""", "")
                ' T5 starts the eight-column groups, T5 to T15, which cover fields 17 to 104. The
                ' index is 17 + 8 × (group − 5) + (position − 1), so T58 is 17 + 0 + 7 = 24.
                SQLSTR = SQLSTR & ",T51 = " & stcsv2(17).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T52 = " & stcsv2(18).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T53 = " & stcsv2(19).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T54 = " & stcsv2(20).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T55 = " & stcsv2(21).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T56 = " & stcsv2(22).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T57 = " & stcsv2(23).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T58 = " & stcsv2(24).TrimEnd.Replace("""", "")
                ' T61 is 17 + 8 × 1 + 0 = 25. Each eight-column group begins eight fields after
                ' the one before it.
                SQLSTR = SQLSTR & ",T61 = " & stcsv2(25).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T62 = " & stcsv2(26).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T63 = " & stcsv2(27).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T64 = " & stcsv2(28).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T65 = " & stcsv2(29).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T66 = " & stcsv2(30).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T67 = " & stcsv2(31).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T68 = " & stcsv2(32).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T71 = " & stcsv2(33).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T72 = " & stcsv2(34).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T73 = " & stcsv2(35).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T74 = " & stcsv2(36).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T75 = " & stcsv2(37).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T76 = " & stcsv2(38).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T77 = " & stcsv2(39).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T78 = " & stcsv2(40).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T81 = " & stcsv2(41).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T82 = " & stcsv2(42).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T83 = " & stcsv2(43).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T84 = " & stcsv2(44).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T85 = " & stcsv2(45).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T86 = " & stcsv2(46).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T87 = " & stcsv2(47).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T88 = " & stcsv2(48).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T91 = " & stcsv2(49).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T92 = " & stcsv2(50).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T93 = " & stcsv2(51).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T94 = " & stcsv2(52).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T95 = " & stcsv2(53).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T96 = " & stcsv2(54).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T97 = " & stcsv2(55).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T98 = " & stcsv2(56).TrimEnd.Replace("""", "")
                ' After T98 the names gain a digit: group 10, then position. T101 is 17 + 8 × 5 +
                ' 0 = 57 by the same rule.
                SQLSTR = SQLSTR & ",T101 = " & stcsv2(57).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T102 = " & stcsv2(58).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T103 = " & stcsv2(59).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T104 = " & stcsv2(60).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T105 = " & stcsv2(61).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T106 = " & stcsv2(62).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T107 = " & stcsv2(63).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T108 = " & stcsv2(64).TrimEnd.Replace("""", "")
                ' T111 is 17 + 8 × 6 + 0 = 65. It is a different column from T11, which takes
                ' field 5, although both names start with "T11".
                SQLSTR = SQLSTR & ",T111 = " & stcsv2(65).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T112 = " & stcsv2(66).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T113 = " & stcsv2(67).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T114 = " & stcsv2(68).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T115 = " & stcsv2(69).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T116 = " & stcsv2(70).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T117 = " & stcsv2(71).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T118 = " & stcsv2(72).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T121 = " & stcsv2(73).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T122 = " & stcsv2(74).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T123 = " & stcsv2(75).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T124 = " & stcsv2(76).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T125 = " & stcsv2(77).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T126 = " & stcsv2(78).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T127 = " & stcsv2(79).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T128 = " & stcsv2(80).TrimEnd.Replace("""", "")
                ' T131 is 17 + 8 × 8 + 0 = 81.
                SQLSTR = SQLSTR & ",T131 = " & stcsv2(81).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T132 = " & stcsv2(82).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T133 = " & stcsv2(83).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T134 = " & stcsv2(84).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T135 = " & stcsv2(85).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T136 = " & stcsv2(86).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T137 = " & stcsv2(87).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T138 = " & stcsv2(88).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T141 = " & stcsv2(89).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T142 = " & stcsv2(90).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T143 = " & stcsv2(91).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T144 = " & stcsv2(92).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T145 = " & stcsv2(93).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T146 = " & stcsv2(94).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T147 = " & stcsv2(95).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T148 = " & stcsv2(96).TrimEnd.Replace("""", "")
                ' T151 is 17 + 8 × 10 + 0 = 97. This is the last eight-column group of the run,
                ' ending with T158 at field 104.
                SQLSTR = SQLSTR & ",T151 = " & stcsv2(97).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T152 = " & stcsv2(98).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T153 = " & stcsv2(99).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T154 = " & stcsv2(100).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T155 = " & stcsv2(101).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T156 = " & stcsv2(102).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T157 = " & stcsv2(103).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T158 = " & stcsv2(104).TrimEnd.Replace("""", "")
                ' From T16 to T27 each group has six columns, positions 1 to 6, covering fields
                ' 105 to 176. The index is 105 + 6 × (group − 16) + (position − 1), so T161 is
                ' 105.
                SQLSTR = SQLSTR & ",T161 = " & stcsv2(105).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T162 = " & stcsv2(106).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T163 = " & stcsv2(107).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T164 = " & stcsv2(108).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T165 = " & stcsv2(109).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T166 = " & stcsv2(110).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T171 = " & stcsv2(111).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T172 = " & stcsv2(112).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T173 = " & stcsv2(113).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T174 = " & stcsv2(114).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T175 = " & stcsv2(115).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T176 = " & stcsv2(116).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T181 = " & stcsv2(117).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T182 = " & stcsv2(118).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T183 = " & stcsv2(119).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T184 = " & stcsv2(120).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T185 = " & stcsv2(121).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T186 = " & stcsv2(122).TrimEnd.Replace("""", "")
                ' T191 is 105 + 6 × 3 + 0 = 123.
                SQLSTR = SQLSTR & ",T191 = " & stcsv2(123).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T192 = " & stcsv2(124).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T193 = " & stcsv2(125).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T194 = " & stcsv2(126).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T195 = " & stcsv2(127).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T196 = " & stcsv2(128).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T201 = " & stcsv2(129).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T202 = " & stcsv2(130).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T203 = " & stcsv2(131).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T204 = " & stcsv2(132).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T205 = " & stcsv2(133).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T206 = " & stcsv2(134).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T211 = " & stcsv2(135).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T212 = " & stcsv2(136).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T213 = " & stcsv2(137).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T214 = " & stcsv2(138).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T215 = " & stcsv2(139).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T216 = " & stcsv2(140).TrimEnd.Replace("""", "")
                ' T221 is 105 + 6 × 6 + 0 = 141.
                SQLSTR = SQLSTR & ",T221 = " & stcsv2(141).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T222 = " & stcsv2(142).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T223 = " & stcsv2(143).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T224 = " & stcsv2(144).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T225 = " & stcsv2(145).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T226 = " & stcsv2(146).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T231 = " & stcsv2(147).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T232 = " & stcsv2(148).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T233 = " & stcsv2(149).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T234 = " & stcsv2(150).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T235 = " & stcsv2(151).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T236 = " & stcsv2(152).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T241 = " & stcsv2(153).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T242 = " & stcsv2(154).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T243 = " & stcsv2(155).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T244 = " & stcsv2(156).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T245 = " & stcsv2(157).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T246 = " & stcsv2(158).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T251 = " & stcsv2(159).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T252 = " & stcsv2(160).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T253 = " & stcsv2(161).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T254 = " & stcsv2(162).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T255 = " & stcsv2(163).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T256 = " & stcsv2(164).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T261 = " & stcsv2(165).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T262 = " & stcsv2(166).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T263 = " & stcsv2(167).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T264 = " & stcsv2(168).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T265 = " & stcsv2(169).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T266 = " & stcsv2(170).TrimEnd.Replace("""", "")
                ' T271 is 105 + 6 × 11 + 0 = 171. This is the last six-column group, ending with
                ' T276 at field 176.
                SQLSTR = SQLSTR & ",T271 = " & stcsv2(171).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T272 = " & stcsv2(172).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T273 = " & stcsv2(173).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T274 = " & stcsv2(174).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T275 = " & stcsv2(175).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T276 = " & stcsv2(176).TrimEnd.Replace("""", "")
                ' The last group, T28, has eight columns again, on fields 177 to 184.
                SQLSTR = SQLSTR & ",T281 = " & stcsv2(177).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T282 = " & stcsv2(178).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T283 = " & stcsv2(179).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T284 = " & stcsv2(180).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T285 = " & stcsv2(181).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T286 = " & stcsv2(182).TrimEnd.Replace("""", "")
                SQLSTR = SQLSTR & ",T287 = " & stcsv2(183).TrimEnd.Replace("""", "")
                ' T288 at field 184 ends the figure assignments. The groups give 4 × 3 + 11 × 8 +
                ' 12 × 6 + 8 = 180 columns.
                SQLSTR = SQLSTR & ",T288 = " & stcsv2(184).TrimEnd.Replace("""", "")
                ' SEL takes field 185, the last field given the "0" default and the numeric check.
                SQLSTR = SQLSTR & ",SEL = " & stcsv2(185).TrimEnd.Replace("""", "")
                ' A blank field 186 sets CDATE to NULL. Any other value is split as yyyyMMdd, like
                ' the date keys below.
                If stcsv2(186).Equals("") Then
                    ' NULL is written as an unquoted keyword, so the column takes no value rather
                    ' than a string.
                    SQLSTR = SQLSTR & ",CDATE = NULL"
                Else
                    ' Field 186 is used here as the first loop left it, without the TrimEnd and
                    ' quote stripping that the INSERT branch applies before its own test. Only the
                    ' first eight characters are read, and they are not checked as digits, so
                    ' "2024ab01" becomes '2024/ab/01' and is sent as written.
                    SQLSTR = SQLSTR & ",CDATE = '" & stcsv2(186).Substring(0, 4) & "/" & stcsv2(186).Substring(4, 2) & "/" & stcsv2(186).Substring(6, 2) & "'"
                End If
                ' Keys are written unquoted, so they must be numeric. RequireNumericField has
                ' already rejected anything else for fields 2 to 4, including a blank key.
                SQLSTR = SQLSTR & " WHERE TCD   = " & stcsv2(2).TrimEnd.Replace("""", "")
                ' Each fragment begins with spaces because the one before it ends with a value and
                ' no trailing space. Without them, "AND" would run into the number before it.
                SQLSTR = SQLSTR & "   AND HCD   = " & stcsv2(3).TrimEnd.Replace("""", "")
                ' DIV completes the numeric part of the match, and the two date conditions added
                ' below narrow it further.
                SQLSTR = SQLSTR & "   AND DIV   = " & stcsv2(4).TrimEnd.Replace("""", "")

                ' The trimmed text is stored back into the array, so the INSERT branch later sees
                ' the same value the WHERE clause used.
                stcsv2(0) = stcsv2(0).TrimEnd.Replace("""", "")
                ' When field 0 is blank, the UPDATE matches only rows whose NENDO is NULL, which
                ' is what the INSERT path stores for a blank date. The same holds for TUKI below.
                If Not stcsv2(0).Equals("") Then
                    ' Field 0 is read as yyyyMMdd, so "20240401" becomes '2024/04/01'. A non-blank
                    ' value shorter than eight characters makes Substring throw, which ends the
                    ' import through the Catch. Characters after the eighth are ignored.
                    SQLSTR = SQLSTR & "  AND NENDO  = '" & stcsv2(0).Substring(0, 4) & "/" & stcsv2(0).Substring(4, 2) & "/" & stcsv2(0).Substring(6, 2) & "'"
                Else
                    ' IS NULL is needed because an equality test against NULL is never true in
                    ' SQL. Written as "= NULL", the test would match no row, and every line with a
                    ' blank date would take the INSERT path.
                    SQLSTR = SQLSTR & "  AND NENDO IS NULL"
                End If
                ' Same cleanup as for field 0, stored back for the INSERT branch.
                stcsv2(1) = stcsv2(1).TrimEnd.Replace("""", "")
                If Not stcsv2(1).Equals("") Then
                    ' TUKI uses the same eight-character split, so "20240401" becomes
                    ' '2024/04/01'. Any non-blank value of one to seven characters throws from
                    ' Substring.
                    SQLSTR = SQLSTR & "  AND TUKI  = '" & stcsv2(1).Substring(0, 4) & "/" & stcsv2(1).Substring(4, 2) & "/" & stcsv2(1).Substring(6, 2) & "'"
                Else
                    ' The WHERE clause always carries five conditions. A row that differs from the
                    ' line only in NENDO or TUKI is therefore not updated, and a new row is
                    ' inserted instead.
                    SQLSTR = SQLSTR & "  AND TUKI IS NULL"
                End If

                ' A result of zero or less is treated as no existing row matched, and the same
                ' figures are then inserted as a new row.
                If Database.ExecuteSql5(SQLSTR, -1) <= 0 Then
                    ' Clears the UPDATE text. The INSERT reuses the fields already cleaned and
                    ' checked for the UPDATE, so no field is parsed or checked twice.
                    SQLSTR = ""
                    ' The column list and the value list below must stay in the same order. Fields
                    ' 2 to 4 go to TCD, HCD and DIV, and fields 5 to 184 to the 180 columns T11 to
                    ' T288. Field 185 goes to SEL, then fields 186, 0 and 1 go to CDATE, NENDO and
                    ' TUKI. Adding or moving a column means changing both lists together.
                    SQLSTR = SQLSTR & "INSERT INTO TFPDDATA( "
                    ' TCD is the first column and so has no leading comma. Every later column name
                    ' starts with one.
                    SQLSTR = SQLSTR & " TCD"
                    SQLSTR = SQLSTR & ",HCD"
                    SQLSTR = SQLSTR & ",DIV"
                    ' The T columns follow the same order as the SET list above. Value 4, from
                    ' field 5, pairs with T11 here just as it does in the UPDATE.
                    SQLSTR = SQLSTR & ",T11"
                    SQLSTR = SQLSTR & ",T12"
                    SQLSTR = SQLSTR & ",T13"
                    SQLSTR = SQLSTR & ",T21"
                    SQLSTR = SQLSTR & ",T22"
                    SQLSTR = SQLSTR & ",T23"
                    SQLSTR = SQLSTR & ",T31"
                    SQLSTR = SQLSTR & ",T32"
                    SQLSTR = SQLSTR & ",T33"
                    SQLSTR = SQLSTR & ",T41"
                    SQLSTR = SQLSTR & ",T42"
                    SQLSTR = SQLSTR & ",T43"
                    SQLSTR = SQLSTR & ",T51"
                    SQLSTR = SQLSTR & ",T52"
                    SQLSTR = SQLSTR & ",T53"
                    SQLSTR = SQLSTR & ",T54"
                    SQLSTR = SQLSTR & ",T55"
                    SQLSTR = SQLSTR & ",T56"
                    SQLSTR = SQLSTR & ",T57"
                    SQLSTR = SQLSTR & ",T58"
                    SQLSTR = SQLSTR & ",T61"
                    SQLSTR = SQLSTR & ",T62"
                    SQLSTR = SQLSTR & ",T63"
                    SQLSTR = SQLSTR & ",T64"
                    SQLSTR = SQLSTR & ",T65"
                    SQLSTR = SQLSTR & ",T66"
                    SQLSTR = SQLSTR & ",T67"
                    SQLSTR = SQLSTR & ",T68"
                    SQLSTR = SQLSTR & ",T71"
                    SQLSTR = SQLSTR & ",T72"
                    SQLSTR = SQLSTR & ",T73"
                    SQLSTR = SQLSTR & ",T74"
                    SQLSTR = SQLSTR & ",T75"
                    SQLSTR = SQLSTR & ",T76"
                    SQLSTR = SQLSTR & ",T77"
                    SQLSTR = SQLSTR & ",T78"
                    SQLSTR = SQLSTR & ",T81"
                    SQLSTR = SQLSTR & ",T82"
                    SQLSTR = SQLSTR & ",T83"
                    SQLSTR = SQLSTR & ",T84"
                    SQLSTR = SQLSTR & ",T85"
                    SQLSTR = SQLSTR & ",T86"
                    SQLSTR = SQLSTR & ",T87"
                    SQLSTR = SQLSTR & ",T88"
                    SQLSTR = SQLSTR & ",T91"
                    SQLSTR = SQLSTR & ",T92"
                    SQLSTR = SQLSTR & ",T93"
                    SQLSTR = SQLSTR & ",T94"
                    SQLSTR = SQLSTR & ",T95"
                    SQLSTR = SQLSTR & ",T96"
                    SQLSTR = SQLSTR & ",T97"
                    SQLSTR = SQLSTR & ",T98"
                    SQLSTR = SQLSTR & ",T101"
                    SQLSTR = SQLSTR & ",T102"
                    SQLSTR = SQLSTR & ",T103"
                    SQLSTR = SQLSTR & ",T104"
                    SQLSTR = SQLSTR & ",T105"
                    SQLSTR = SQLSTR & ",T106"
                    SQLSTR = SQLSTR & ",T107"
                    SQLSTR = SQLSTR & ",T108"
                    ' T111 here and T11 near the top of the list are separate columns. Each takes
                    ' its own field, 65 and 5.
                    SQLSTR = SQLSTR & ",T111"
                    SQLSTR = SQLSTR & ",T112"
                    SQLSTR = SQLSTR & ",T113"
                    SQLSTR = SQLSTR & ",T114"
                    SQLSTR = SQLSTR & ",T115"
                    SQLSTR = SQLSTR & ",T116"
                    SQLSTR = SQLSTR & ",T117"
                    SQLSTR = SQLSTR & ",T118"
                    SQLSTR = SQLSTR & ",T121"
                    SQLSTR = SQLSTR & ",T122"
                    SQLSTR = SQLSTR & ",T123"
                    SQLSTR = SQLSTR & ",T124"
                    SQLSTR = SQLSTR & ",T125"
                    SQLSTR = SQLSTR & ",T126"
                    SQLSTR = SQLSTR & ",T127"
                    SQLSTR = SQLSTR & ",T128"
                    SQLSTR = SQLSTR & ",T131"
                    SQLSTR = SQLSTR & ",T132"
                    SQLSTR = SQLSTR & ",T133"
                    SQLSTR = SQLSTR & ",T134"
                    SQLSTR = SQLSTR & ",T135"
                    SQLSTR = SQLSTR & ",T136"
                    SQLSTR = SQLSTR & ",T137"
                    SQLSTR = SQLSTR & ",T138"
                    SQLSTR = SQLSTR & ",T141"
                    SQLSTR = SQLSTR & ",T142"
                    SQLSTR = SQLSTR & ",T143"
                    SQLSTR = SQLSTR & ",T144"
                    SQLSTR = SQLSTR & ",T145"
                    SQLSTR = SQLSTR & ",T146"
                    SQLSTR = SQLSTR & ",T147"
                    SQLSTR = SQLSTR & ",T148"
                    SQLSTR = SQLSTR & ",T151"
                    SQLSTR = SQLSTR & ",T152"
                    SQLSTR = SQLSTR & ",T153"
                    SQLSTR = SQLSTR & ",T154"
                    SQLSTR = SQLSTR & ",T155"
                    SQLSTR = SQLSTR & ",T156"
                    SQLSTR = SQLSTR & ",T157"
                    SQLSTR = SQLSTR & ",T158"
                    SQLSTR = SQLSTR & ",T161"
                    SQLSTR = SQLSTR & ",T162"
                    SQLSTR = SQLSTR & ",T163"
                    SQLSTR = SQLSTR & ",T164"
                    SQLSTR = SQLSTR & ",T165"
                    SQLSTR = SQLSTR & ",T166"
                    SQLSTR = SQLSTR & ",T171"
                    SQLSTR = SQLSTR & ",T172"
                    SQLSTR = SQLSTR & ",T173"
                    SQLSTR = SQLSTR & ",T174"
                    SQLSTR = SQLSTR & ",T175"
                    SQLSTR = SQLSTR & ",T176"
                    SQLSTR = SQLSTR & ",T181"
                    SQLSTR = SQLSTR & ",T182"
                    SQLSTR = SQLSTR & ",T183"
                    SQLSTR = SQLSTR & ",T184"
                    SQLSTR = SQLSTR & ",T185"
                    SQLSTR = SQLSTR & ",T186"
                    SQLSTR = SQLSTR & ",T191"
                    SQLSTR = SQLSTR & ",T192"
                    SQLSTR = SQLSTR & ",T193"
                    SQLSTR = SQLSTR & ",T194"
                    SQLSTR = SQLSTR & ",T195"
                    SQLSTR = SQLSTR & ",T196"
                    SQLSTR = SQLSTR & ",T201"
                    SQLSTR = SQLSTR & ",T202"
                    SQLSTR = SQLSTR & ",T203"
                    SQLSTR = SQLSTR & ",T204"
                    SQLSTR = SQLSTR & ",T205"
                    SQLSTR = SQLSTR & ",T206"
                    SQLSTR = SQLSTR & ",T211"
                    SQLSTR = SQLSTR & ",T212"
                    SQLSTR = SQLSTR & ",T213"
                    SQLSTR = SQLSTR & ",T214"
                    SQLSTR = SQLSTR & ",T215"
                    SQLSTR = SQLSTR & ",T216"
                    SQLSTR = SQLSTR & ",T221"
                    SQLSTR = SQLSTR & ",T222"
                    SQLSTR = SQLSTR & ",T223"
                    SQLSTR = SQLSTR & ",T224"
                    SQLSTR = SQLSTR & ",T225"
                    SQLSTR = SQLSTR & ",T226"
                    SQLSTR = SQLSTR & ",T231"
                    SQLSTR = SQLSTR & ",T232"
                    SQLSTR = SQLSTR & ",T233"
                    SQLSTR = SQLSTR & ",T234"
                    SQLSTR = SQLSTR & ",T235"
                    SQLSTR = SQLSTR & ",T236"
                    SQLSTR = SQLSTR & ",T241"
                    SQLSTR = SQLSTR & ",T242"
                    SQLSTR = SQLSTR & ",T243"
                    SQLSTR = SQLSTR & ",T244"
                    SQLSTR = SQLSTR & ",T245"
                    SQLSTR = SQLSTR & ",T246"
                    SQLSTR = SQLSTR & ",T251"
                    SQLSTR = SQLSTR & ",T252"
                    SQLSTR = SQLSTR & ",T253"
                    SQLSTR = SQLSTR & ",T254"
                    SQLSTR = SQLSTR & ",T255"
                    SQLSTR = SQLSTR & ",T256"
                    SQLSTR = SQLSTR & ",T261"
                    SQLSTR = SQLSTR & ",T262"
                    SQLSTR = SQLSTR & ",T263"
                    SQLSTR = SQLSTR & ",T264"
                    SQLSTR = SQLSTR & ",T265"
                    SQLSTR = SQLSTR & ",T266"
                    SQLSTR = SQLSTR & ",T271"
                    SQLSTR = SQLSTR & ",T272"
                    SQLSTR = SQLSTR & ",T273"
                    SQLSTR = SQLSTR & ",T274"
                    SQLSTR = SQLSTR & ",T275"
                    SQLSTR = SQLSTR & ",T276"
                    SQLSTR = SQLSTR & ",T281"
                    SQLSTR = SQLSTR & ",T282"
                    SQLSTR = SQLSTR & ",T283"
                    SQLSTR = SQLSTR & ",T284"
                    SQLSTR = SQLSTR & ",T285"
                    SQLSTR = SQLSTR & ",T286"
                    SQLSTR = SQLSTR & ",T287"
                    SQLSTR = SQLSTR & ",T288"
                    ' SEL follows T288, just as field 185 follows field 184 in the value list.
                    SQLSTR = SQLSTR & ",SEL"
                    ' CDATE comes before NENDO and TUKI in the column list, even though its field,
                    ' 186, comes after fields 0 and 1 in the CSV line.
                    SQLSTR = SQLSTR & ",CDATE"
                    SQLSTR = SQLSTR & ",NENDO"
                    ' TUKI closes the list at 187 columns: three keys, 180 figures, SEL and three
                    ' dates.
                    SQLSTR = SQLSTR & ",TUKI"

                    ' The value list after this point must give exactly 187 entries, in the column
                    ' order above.
                    SQLSTR = SQLSTR & ") Values ("
                    ' Values are written unquoted, as in the WHERE clause. The first one takes a
                    ' space instead of a comma because nothing comes before it.
                    SQLSTR = SQLSTR & " " & stcsv2(2).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(3).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(4).TrimEnd.Replace("""", "")
                    ' Field 5 goes to T11 here, as in the SET list. From this line through field
                    ' 184, each value follows the field order with no gap.
                    SQLSTR = SQLSTR & "," & stcsv2(5).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(6).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(7).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(8).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(9).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(10).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(11).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(12).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(13).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(14).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(15).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(16).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(17).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(18).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(19).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(20).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(21).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(22).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(23).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(24).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(25).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(26).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(27).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(28).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(29).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(30).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(31).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(32).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(33).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(34).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(35).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(36).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(37).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(38).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(39).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(40).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(41).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(42).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(43).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(44).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(45).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(46).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(47).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(48).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(49).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(50).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(51).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(52).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(53).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(54).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(55).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(56).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(57).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(58).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(59).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(60).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(61).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(62).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(63).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(64).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(65).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(66).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(67).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(68).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(69).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(70).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(71).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(72).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(73).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(74).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(75).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(76).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(77).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(78).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(79).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(80).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(81).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(82).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(83).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(84).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(85).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(86).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(87).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(88).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(89).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(90).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(91).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(92).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(93).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(94).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(95).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(96).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(97).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(98).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(99).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(100).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(101).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(102).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(103).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(104).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(105).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(106).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(107).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(108).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(109).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(110).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(111).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(112).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(113).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(114).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(115).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(116).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(117).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(118).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(119).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(120).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(121).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(122).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(123).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(124).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(125).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(126).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(127).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(128).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(129).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(130).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(131).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(132).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(133).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(134).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(135).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(136).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(137).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(138).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(139).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(140).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(141).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(142).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(143).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(144).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(145).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(146).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(147).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(148).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(149).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(150).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(151).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(152).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(153).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(154).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(155).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(156).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(157).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(158).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(159).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(160).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(161).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(162).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(163).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(164).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(165).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(166).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(167).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(168).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(169).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(170).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(171).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(172).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(173).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(174).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(175).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(176).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(177).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(178).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(179).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(180).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(181).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(182).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(183).TrimEnd.Replace("""", "")
                    SQLSTR = SQLSTR & "," & stcsv2(184).TrimEnd.Replace("""", "")
                    ' Field 185 is value 184 and pairs with SEL.
                    SQLSTR = SQLSTR & "," & stcsv2(185).TrimEnd.Replace("""", "")
                    ' Trailing white space and double quotes are removed before the blank test and
                    ' the date split. The result is stored back, though nothing later reads it.
                    stcsv2(186) = stcsv2(186).TrimEnd.Replace("""", "")
                    If stcsv2(186).Equals("") Then
                        ' An unquoted NULL, not the string 'NULL', so CDATE is left empty rather
                        ' than given text.
                        SQLSTR = SQLSTR & ",NULL"
                    Else
                        ' Same yyyyMMdd split as in the UPDATE; a blank field gives NULL.
                        SQLSTR = SQLSTR & ",'" & stcsv2(186).Substring(0, 4) & "/" & stcsv2(186).Substring(4, 2) & "/" & stcsv2(186).Substring(6, 2) & "'"
                    End If
                    ' NENDO and TUKI come after CDATE because that is their place in the column
                    ' list.
                    stcsv2(0) = stcsv2(0).TrimEnd.Replace("""", "")
                    ' Field 0 was already trimmed and stored back while the WHERE clause was
                    ' built, so this second cleanup finds nothing more to remove.
                    If stcsv2(0).Equals("") Then
                        ' This is value 186 of 187, matching the place of NENDO after CDATE in the
                        ' column list.
                        SQLSTR = SQLSTR & ",NULL"
                    Else
                        ' Same split as in the WHERE clause, so an updated row and an inserted row
                        ' built from the same field 0 carry the same NENDO text.
                        SQLSTR = SQLSTR & ",'" & stcsv2(0).Substring(0, 4) & "/" & stcsv2(0).Substring(4, 2) & "/" & stcsv2(0).Substring(6, 2) & "'"
                    End If
                    ' Same stored-back cleanup as for field 0. The UPDATE already cleaned this
                    ' field, so it is unchanged here.
                    stcsv2(1) = stcsv2(1).TrimEnd.Replace("""", "")
                    ' The last value, number 187, which pairs with TUKI.
                    If stcsv2(1).Equals("") Then
                        SQLSTR = SQLSTR & ",NULL"
                    Else
                        ' As with NENDO, only the first eight characters are used, so "202404011"
                        ' still gives '2024/04/01'.
                        SQLSTR = SQLSTR & ",'" & stcsv2(1).Substring(0, 4) & "/" & stcsv2(1).Substring(4, 2) & "/" & stcsv2(1).Substring(6, 2) & "'"
                    End If
                    ' Closes the value list with 187 values for 187 columns: fields 2 to 185, then
                    ' 186, 0 and 1.
                    SQLSTR = SQLSTR & ")"

                    ' Its return value is not read, so only an exception from this call ends the
                    ' import. Rows written for earlier lines stay in the table when a later line
                    ' fails, because this method makes no call that undoes them.
                    Database.ExecuteSql5(SQLSTR, -1)
                End If
            End While
            ' Closes the parser once reading is done. On the way out, the Finally calls Close on
            ' the same object again.
            tfp.Close()

            ' INTC starts at -1 and rises by one per line, so it ends at lines read minus one.
            ' Three lines leave it at 2, and 2 is what CheckCount gains. An empty file leaves it
            ' at -1, so the result stays False and CheckCount is unchanged.
            If INTC >= 0 Then
                ' CheckCount is only added to here, never reset, so calls made one after another
                ' add their counts together.
                CheckCount = CheckCount + INTC
                ' True whenever the parser returned at least one line, whether those lines took
                ' the UPDATE or the INSERT path.
                ImportCsvFile = True
            End If

            ' Leaves before the Catch, and the Finally still runs.
            Exit Function

        Catch ex As Exception

            ' Any failure ends the loop at that line: a missing or non-numeric field, a short
            ' date, a parser or database error. It is rethrown with the AKI0010IN prefix, and the
            ' original kept as the inner exception. CheckCount is not increased, because the
            ' update after the loop is never reached.
            Throw New System.Exception("AKI0010IN " & ex.Message, ex)

        Finally
            ' Nothing only when the file was missing or the parser could not be created. In both
            ' cases there is nothing to close.
            If tfp IsNot Nothing Then
                ' Runs on success, on the early return and when the Catch rethrows, so the
                ' parser's file is released on each path.
                tfp.Close()
            End If
        End Try

    End Function

    ''' <summary>
    ''' Checks that a field parses as a Decimal under the invariant culture, then returns the
    ''' trimmed, quote-free text rather than the parsed number, so the exact text goes into the SQL.
    ''' "007" stays "007". The Float style accepts a leading sign, a decimal point, an exponent and
    ''' white space at either end, so "-1.5" and "2E3" pass. A thousands separator, an empty string
    ''' or a value outside the Decimal range fails. Failure throws FormatException with the text in
    ''' the message.
    ''' </summary>
    Private Shared Function RequireNumericField(ByVal value As String) As String
        ' Only trailing white space is trimmed, while a double quote anywhere is removed, so a
        ' field of 1"2 becomes 12 and passes. Leading spaces stay in the returned text, which the
        ' Float style allows.
        Dim text As String = value.TrimEnd.Replace("""", "")
        ' Receives the parsed value only because TryParse requires an output variable. Nothing
        ' reads it afterwards.
        Dim number As Decimal
        ' The invariant culture keeps "." as the decimal point whatever the server culture, the
        ' same point a SQL numeric literal uses.
        If Not Decimal.TryParse(text, System.Globalization.NumberStyles.Float,
                                System.Globalization.CultureInfo.InvariantCulture, number) Then
            ' The message names the rejected text. The Catch in ImportCsvFile puts its own prefix
            ' in front of this message when it rethrows.
            Throw New System.FormatException("数値ではありません: " & text)
        End If
        ' Any string returned here has already parsed as a Decimal, so the check and the SQL text
        ' stay in step.
        Return text
    End Function

End Class
