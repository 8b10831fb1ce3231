' Reads a Shift-JIS comma-separated file one record at a time and writes each record into the 高介合算
' table. It first tries an UPDATE keyed on TCD, HCD, DIV, NENDO and TUKI, and runs an INSERT when
' the update reports no changed rows. Each record is padded to fixed positions and has commas,
' apostrophes and semicolons removed. Its numeric positions are defaulted to "0" and passed to
' RequireNumericField before any SQL text is built from them. Positions 0 and 1 feed NENDO and
' TUKI, 2 to 4 the key columns, 5 to 109 the 105 T columns, 110 to 139 the CHK text columns, 140
' SEL and 141 CDATE, and both statements use this same mapping. Each statement goes to
' Database.ExecuteSql5 as soon as its record is built, the shared CheckCount field is raised after
' the whole file has been read, and any failure is rethrown with an "AKI007BIN" prefix.
Partial Public Class PelneniaTransferCsvExporter

    ''' <summary>
    ''' Returns True when the file exists, every record was processed without an exception, and at
    ''' least one record was read. Returns False for a missing path or a file with no data records,
    ''' and throws for every other failure.
    ''' </summary>
    Public Function ImportFile3(ByVal gFILE As String) As Boolean

        ' Stays False unless the loop finishes and at least one record was counted; on the normal
        ' path this is the value returned.
        Dim FLAG As Boolean = False
        ' Declared outside the Try so the Finally block can close it; it is still Nothing when the
        ' missing-path check returns early, and the Finally test covers that case.
        Dim reader As Microsoft.VisualBasic.FileIO.TextFieldParser = Nothing
        Try
            ' A missing path gives False instead of an exception, so a caller has to check the
            ' result to tell this apart from a successful import.
            If Not System.IO.File.Exists(gFILE) Then
                Return (False)
            End If

            ' Starts at -1 so that after N records it holds N - 1: three records leave 2, a single
            ' record leaves 0, and an empty file leaves -1.
            Dim cnt As Int32 = -1
            ' Code page 932 is Shift-JIS, so Japanese text in the CHK positions is decoded before
            ' it is placed into the SQL.
            Dim sjis As System.Text.Encoding = System.Text.Encoding.GetEncoding(932)
            reader = New Microsoft.VisualBasic.FileIO.TextFieldParser(gFILE, sjis)
            Dim sql As String = ""

            reader.TextFieldType = Microsoft.VisualBasic.FileIO.FieldType.Delimited
            reader.SetDelimiters(",")

            ' One pass per parsed record, and each pass runs its own statements before the next
            ' record is read. A later record therefore sees what earlier records wrote: two
            ' records with the same key produce an INSERT and then an UPDATE.
            While Not reader.EndOfData
                ' The array has as many entries as the record has fields, which can be fewer or
                ' more than the positions read below.
                Dim cols() As String = reader.ReadFields()

                ' Declaring clm(500) gives indices 0 to 500, and a new array is made for each
                ' record so no value carries over from the previous one. The loop fills 0 to 499,
                ' index 500 stays unset, and only 0 to 141 are read later.
                Dim clm(500) As String
                Dim i As Int32

                ' Copies fields 0 to 499 and stores "" for any position past the end of the
                ' record. A record with 100 fields still yields an entry for every index the SQL
                ' reads, and fields past index 499 are dropped.
                For i = 0 To 499
                    If i <= cols.Length - 1 Then
                        ' Commas, apostrophes and semicolons are removed from every field,
                        ' including the text and date positions. "1,234" becomes "1234", and a CHK
                        ' value can hold no apostrophe to end its single-quoted literal.
                        clm(i) = cols(i).Replace(",", "").Replace("'", "").Replace(";", "")
                    Else
                        clm(i) = ""
                    End If

                    ' And binds tighter than Or, so this reads (5 to 109) or 140. The T positions
                    ' and SEL become "0" when empty, while the keys at 2 to 4, the CHK text and
                    ' the three date positions keep "".
                    If (i >= 5 And i <= 109 Or i = 140) And clm(i) = "" Then
                        clm(i) = "0"
                    End If
                Next

                ' Covers positions 2 to 109 and 140: the three keys, the T values and SEL.
                ' Positions 0, 1 and 110 to 139 are skipped, and 141 lies outside the loop. The
                ' text checked is trimmed and quote-free, exactly as it is later concatenated
                ' unquoted into the SQL.
                For i = 2 To 140
                    If i <= 109 Or i = 140 Then
                        ' Runs for every position of the record before any statement for it is
                        ' built. If it throws, the Catch below ends the import, and the records
                        ' before this one have already been sent.
                        RequireNumericField(clm(i).TrimEnd.Replace("""", ""))
                    End If
                Next

                ' Counted before the statements run, so a record whose SQL later fails is still
                ' counted, though CheckCount is only updated when the whole loop completes.
                cnt = cnt + 1

                ' Cleared for each record because the same variable holds the UPDATE text and,
                ' when needed, the INSERT text.
                sql = ""
                sql = sql & "UPDATE 高介合算 SET "
                ' The T columns form fifteen groups of seven, T11 to T157, and column Tgk reads
                ' position 5 + 7 × (g − 1) + (k − 1). T23 reads 5 + 7 + 2 = 14, and T157 reads 5 +
                ' 98 + 6 = 109. Values go in unquoted, as numbers.
                sql = sql & " T11 = " & clm(5).TrimEnd.Replace("""", "")
                sql = sql & ",T12 = " & clm(6).TrimEnd.Replace("""", "")
                sql = sql & ",T13 = " & clm(7).TrimEnd.Replace("""", "")
                sql = sql & ",T14 = " & clm(8).TrimEnd.Replace("""", "")
                sql = sql & ",T15 = " & clm(9).TrimEnd.Replace("""", "")
                sql = sql & ",T16 = " & clm(10).TrimEnd.Replace("""", "")
                sql = sql & ",T17 = " & clm(11).TrimEnd.Replace("""", "")

                sql = sql & ",T21 = " & clm(12).TrimEnd.Replace("""", "")
                sql = sql & ",T22 = " & clm(13).TrimEnd.Replace("""", "")
                sql = sql & ",T23 = " & clm(14).TrimEnd.Replace("""", "")
                sql = sql & ",T24 = " & clm(15).TrimEnd.Replace("""", "")
                sql = sql & ",T25 = " & clm(16).TrimEnd.Replace("""", "")
                sql = sql & ",T26 = " & clm(17).TrimEnd.Replace("""", "")
                sql = sql & ",T27 = " & clm(18).TrimEnd.Replace("""", "")

                sql = sql & ",T31 = " & clm(19).TrimEnd.Replace("""", "")
                sql = sql & ",T32 = " & clm(20).TrimEnd.Replace("""", "")
                sql = sql & ",T33 = " & clm(21).TrimEnd.Replace("""", "")
                sql = sql & ",T34 = " & clm(22).TrimEnd.Replace("""", "")
                sql = sql & ",T35 = " & clm(23).TrimEnd.Replace("""", "")
                sql = sql & ",T36 = " & clm(24).TrimEnd.Replace("""", "")
                sql = sql & ",T37 = " & clm(25).TrimEnd.Replace("""", "")

                sql = sql & ",T41 = " & clm(26).TrimEnd.Replace("""", "")
                sql = sql & ",T42 = " & clm(27).TrimEnd.Replace("""", "")
                sql = sql & ",T43 = " & clm(28).TrimEnd.Replace("""", "")
                sql = sql & ",T44 = " & clm(29).TrimEnd.Replace("""", "")
                sql = sql & ",T45 = " & clm(30).TrimEnd.Replace("""", "")
                sql = sql & ",T46 = " & clm(31).TrimEnd.Replace("""", "")
                sql = sql & ",T47 = " & clm(32).TrimEnd.Replace("""", "")

                sql = sql & ",T51 = " & clm(33).TrimEnd.Replace("""", "")
                sql = sql & ",T52 = " & clm(34).TrimEnd.Replace("""", "")
                sql = sql & ",T53 = " & clm(35).TrimEnd.Replace("""", "")
                sql = sql & ",T54 = " & clm(36).TrimEnd.Replace("""", "")
                sql = sql & ",T55 = " & clm(37).TrimEnd.Replace("""", "")
                sql = sql & ",T56 = " & clm(38).TrimEnd.Replace("""", "")
                sql = sql & ",T57 = " & clm(39).TrimEnd.Replace("""", "")

                sql = sql & ",T61 = " & clm(40).TrimEnd.Replace("""", "")
                sql = sql & ",T62 = " & clm(41).TrimEnd.Replace("""", "")
                sql = sql & ",T63 = " & clm(42).TrimEnd.Replace("""", "")
                sql = sql & ",T64 = " & clm(43).TrimEnd.Replace("""", "")
                sql = sql & ",T65 = " & clm(44).TrimEnd.Replace("""", "")
                sql = sql & ",T66 = " & clm(45).TrimEnd.Replace("""", "")
                sql = sql & ",T67 = " & clm(46).TrimEnd.Replace("""", "")

                sql = sql & ",T71 = " & clm(47).TrimEnd.Replace("""", "")
                sql = sql & ",T72 = " & clm(48).TrimEnd.Replace("""", "")
                sql = sql & ",T73 = " & clm(49).TrimEnd.Replace("""", "")
                sql = sql & ",T74 = " & clm(50).TrimEnd.Replace("""", "")
                sql = sql & ",T75 = " & clm(51).TrimEnd.Replace("""", "")
                sql = sql & ",T76 = " & clm(52).TrimEnd.Replace("""", "")
                sql = sql & ",T77 = " & clm(53).TrimEnd.Replace("""", "")

                sql = sql & ",T81 = " & clm(54).TrimEnd.Replace("""", "")
                sql = sql & ",T82 = " & clm(55).TrimEnd.Replace("""", "")
                sql = sql & ",T83 = " & clm(56).TrimEnd.Replace("""", "")
                sql = sql & ",T84 = " & clm(57).TrimEnd.Replace("""", "")
                sql = sql & ",T85 = " & clm(58).TrimEnd.Replace("""", "")
                sql = sql & ",T86 = " & clm(59).TrimEnd.Replace("""", "")
                sql = sql & ",T87 = " & clm(60).TrimEnd.Replace("""", "")

                sql = sql & ",T91 = " & clm(61).TrimEnd.Replace("""", "")
                sql = sql & ",T92 = " & clm(62).TrimEnd.Replace("""", "")
                sql = sql & ",T93 = " & clm(63).TrimEnd.Replace("""", "")
                sql = sql & ",T94 = " & clm(64).TrimEnd.Replace("""", "")
                sql = sql & ",T95 = " & clm(65).TrimEnd.Replace("""", "")
                sql = sql & ",T96 = " & clm(66).TrimEnd.Replace("""", "")
                sql = sql & ",T97 = " & clm(67).TrimEnd.Replace("""", "")

                sql = sql & ",T101 = " & clm(68).TrimEnd.Replace("""", "")
                sql = sql & ",T102 = " & clm(69).TrimEnd.Replace("""", "")
                sql = sql & ",T103 = " & clm(70).TrimEnd.Replace("""", "")
                sql = sql & ",T104 = " & clm(71).TrimEnd.Replace("""", "")
                sql = sql & ",T105 = " & clm(72).TrimEnd.Replace("""", "")
                sql = sql & ",T106 = " & clm(73).TrimEnd.Replace("""", "")
                sql = sql & ",T107 = " & clm(74).TrimEnd.Replace("""", "")

                sql = sql & ",T111 = " & clm(75).TrimEnd.Replace("""", "")
                sql = sql & ",T112 = " & clm(76).TrimEnd.Replace("""", "")
                sql = sql & ",T113 = " & clm(77).TrimEnd.Replace("""", "")
                sql = sql & ",T114 = " & clm(78).TrimEnd.Replace("""", "")
                sql = sql & ",T115 = " & clm(79).TrimEnd.Replace("""", "")
                sql = sql & ",T116 = " & clm(80).TrimEnd.Replace("""", "")
                sql = sql & ",T117 = " & clm(81).TrimEnd.Replace("""", "")

                sql = sql & ",T121 = " & clm(82).TrimEnd.Replace("""", "")
                sql = sql & ",T122 = " & clm(83).TrimEnd.Replace("""", "")
                sql = sql & ",T123 = " & clm(84).TrimEnd.Replace("""", "")
                sql = sql & ",T124 = " & clm(85).TrimEnd.Replace("""", "")
                sql = sql & ",T125 = " & clm(86).TrimEnd.Replace("""", "")
                sql = sql & ",T126 = " & clm(87).TrimEnd.Replace("""", "")
                sql = sql & ",T127 = " & clm(88).TrimEnd.Replace("""", "")

                sql = sql & ",T131 = " & clm(89).TrimEnd.Replace("""", "")
                sql = sql & ",T132 = " & clm(90).TrimEnd.Replace("""", "")
                sql = sql & ",T133 = " & clm(91).TrimEnd.Replace("""", "")
                sql = sql & ",T134 = " & clm(92).TrimEnd.Replace("""", "")
                sql = sql & ",T135 = " & clm(93).TrimEnd.Replace("""", "")
                sql = sql & ",T136 = " & clm(94).TrimEnd.Replace("""", "")
                sql = sql & ",T137 = " & clm(95).TrimEnd.Replace("""", "")

                sql = sql & ",T141 = " & clm(96).TrimEnd.Replace("""", "")
                sql = sql & ",T142 = " & clm(97).TrimEnd.Replace("""", "")
                sql = sql & ",T143 = " & clm(98).TrimEnd.Replace("""", "")
                sql = sql & ",T144 = " & clm(99).TrimEnd.Replace("""", "")
                sql = sql & ",T145 = " & clm(100).TrimEnd.Replace("""", "")
                sql = sql & ",T146 = " & clm(101).TrimEnd.Replace("""", "")
                sql = sql & ",T147 = " & clm(102).TrimEnd.Replace("""", "")

                ' The last group ends at position 109, the same upper bound used by the default
                ' and check loops, so extending the T columns also means widening those loops.
                sql = sql & ",T151 = " & clm(103).TrimEnd.Replace("""", "")
                sql = sql & ",T152 = " & clm(104).TrimEnd.Replace("""", "")
                sql = sql & ",T153 = " & clm(105).TrimEnd.Replace("""", "")
                sql = sql & ",T154 = " & clm(106).TrimEnd.Replace("""", "")
                sql = sql & ",T155 = " & clm(107).TrimEnd.Replace("""", "")
                sql = sql & ",T156 = " & clm(108).TrimEnd.Replace("""", "")
                sql = sql & ",T157 = " & clm(109).TrimEnd.Replace("""", "")

                ' CHK01 to CHK30 take positions 110 to 139 as quoted text. These were neither
                ' defaulted nor checked, so an empty field is stored as an empty string, not as 0
                ' or NULL.
                sql = sql & ",CHK01 = '" & clm(110).TrimEnd.Replace("""", "") & "'"
                sql = sql & ",CHK02 = '" & clm(111).TrimEnd.Replace("""", "") & "'"
                sql = sql & ",CHK03 = '" & clm(112).TrimEnd.Replace("""", "") & "'"
                sql = sql & ",CHK04 = '" & clm(113).TrimEnd.Replace("""", "") & "'"
                sql = sql & ",CHK05 = '" & clm(114).TrimEnd.Replace("""", "") & "'"
                sql = sql & ",CHK06 = '" & clm(115).TrimEnd.Replace("""", "") & "'"
                sql = sql & ",CHK07 = '" & clm(116).TrimEnd.Replace("""", "") & "'"
                sql = sql & ",CHK08 = '" & clm(117).TrimEnd.Replace("""", "") & "'"
                sql = sql & ",CHK09 = '" & clm(118).TrimEnd.Replace("""", "") & "'"
                sql = sql & ",CHK10 = '" & clm(119).TrimEnd.Replace("""", "") & "'"
                sql = sql & ",CHK11 = '" & clm(120).TrimEnd.Replace("""", "") & "'"
                sql = sql & ",CHK12 = '" & clm(121).TrimEnd.Replace("""", "") & "'"
                sql = sql & ",CHK13 = '" & clm(122).TrimEnd.Replace("""", "") & "'"
                sql = sql & ",CHK14 = '" & clm(123).TrimEnd.Replace("""", "") & "'"
                sql = sql & ",CHK15 = '" & clm(124).TrimEnd.Replace("""", "") & "'"

                sql = sql & ",CHK16 = '" & clm(125).TrimEnd.Replace("""", "") & "'"
                sql = sql & ",CHK17 = '" & clm(126).TrimEnd.Replace("""", "") & "'"
                sql = sql & ",CHK18 = '" & clm(127).TrimEnd.Replace("""", "") & "'"
                sql = sql & ",CHK19 = '" & clm(128).TrimEnd.Replace("""", "") & "'"
                sql = sql & ",CHK20 = '" & clm(129).TrimEnd.Replace("""", "") & "'"
                sql = sql & ",CHK21 = '" & clm(130).TrimEnd.Replace("""", "") & "'"
                sql = sql & ",CHK22 = '" & clm(131).TrimEnd.Replace("""", "") & "'"
                sql = sql & ",CHK23 = '" & clm(132).TrimEnd.Replace("""", "") & "'"
                sql = sql & ",CHK24 = '" & clm(133).TrimEnd.Replace("""", "") & "'"
                sql = sql & ",CHK25 = '" & clm(134).TrimEnd.Replace("""", "") & "'"
                sql = sql & ",CHK26 = '" & clm(135).TrimEnd.Replace("""", "") & "'"
                sql = sql & ",CHK27 = '" & clm(136).TrimEnd.Replace("""", "") & "'"
                sql = sql & ",CHK28 = '" & clm(137).TrimEnd.Replace("""", "") & "'"
                sql = sql & ",CHK29 = '" & clm(138).TrimEnd.Replace("""", "") & "'"
                sql = sql & ",CHK30 = '" & clm(139).TrimEnd.Replace("""", "") & "'"

                ' SEL is the one numeric position outside 5 to 109, which is why both earlier
                ' loops test i = 140 separately.
                sql = sql & ",SEL = " & clm(140).TrimEnd.Replace("""", "")
                ' Position 141 is untouched by the earlier loops apart from the copy, so it is
                ' trimmed here and may still be "".
                clm(141) = clm(141).TrimEnd.Replace("""", "")

                If clm(141).Equals("") Then
                    sql = sql & ",CDATE = NULL"
                Else
                    ' A non-empty value is read as eight characters yyyyMMdd and written as
                    ' yyyy/MM/dd text, so "12345678" becomes '1234/56/78'. Fewer than eight
                    ' characters makes Substring throw, which ends the import through the Catch.
                    ' Only trailing spaces are trimmed, so leading spaces shift the pieces.
                    sql = sql & ",CDATE = '" & clm(141).Substring(0, 4) & "/" & clm(141).Substring(4, 2) & "/" & clm(141).Substring(6, 2) & "'"
                End If

                ' The key columns are compared unquoted, as numbers, using positions 2 to 4. These
                ' positions passed the check but were not defaulted to "0".
                sql = sql & " WHERE TCD   = " & clm(2).TrimEnd.Replace("""", "")
                sql = sql & "   AND HCD   = " & clm(3).TrimEnd.Replace("""", "")
                sql = sql & "   AND DIV   = " & clm(4).TrimEnd.Replace("""", "")
                ' NENDO and TUKI come from positions 0 and 1 and use the same eight-character
                ' split as CDATE; neither takes part in the numeric check.
                clm(0) = clm(0).TrimEnd.Replace("""", "")
                ' An empty NENDO or TUKI matches only a NULL in that column, which is what the
                ' INSERT stores for an empty date.
                If Not clm(0).Equals("") Then
                    sql = sql & "  AND NENDO  = '" & clm(0).Substring(0, 4) & "/" & clm(0).Substring(4, 2) & "/" & clm(0).Substring(6, 2) & "'"
                Else
                    sql = sql & "  AND NENDO IS NULL"
                End If
                clm(1) = clm(1).TrimEnd.Replace("""", "")
                If Not clm(1).Equals("") Then
                    sql = sql & "  AND TUKI  = '" & clm(1).Substring(0, 4) & "/" & clm(1).Substring(4, 2) & "/" & clm(1).Substring(6, 2) & "'"
                Else
                    sql = sql & "  AND TUKI IS NULL"
                End If

                ' The returned value is taken as the number of rows the UPDATE changed. Both
                ' statements pass -1 as the second argument.
                Dim renewCount As Long = Database.ExecuteSql5(sql, -1)

                ' Zero or less means no row matched the key, so the record is inserted instead.
                ' With two file records sharing a key, the first inserts and the second updates,
                ' leaving the later record's values.
                If renewCount <= 0 Then
                    sql = ""
                    ' This column list and the value list below must keep the same order: TCD,
                    ' HCD, DIV, the 105 T columns, CHK01 to CHK30, SEL, CDATE, NENDO, TUKI. Adding
                    ' or moving a column in one list without the other shifts every following
                    ' value into the wrong column.
                    sql = sql & "INSERT INTO 高介合算( "
                    sql = sql & " TCD"
                    sql = sql & ",HCD"
                    sql = sql & ",DIV"
                    sql = sql & ",T11"
                    sql = sql & ",T12"
                    sql = sql & ",T13"
                    sql = sql & ",T14"
                    sql = sql & ",T15"
                    sql = sql & ",T16"
                    sql = sql & ",T17"
                    sql = sql & ",T21"
                    sql = sql & ",T22"
                    sql = sql & ",T23"
                    sql = sql & ",T24"
                    sql = sql & ",T25"
                    sql = sql & ",T26"
                    sql = sql & ",T27"
                    sql = sql & ",T31"
                    sql = sql & ",T32"
                    sql = sql & ",T33"
                    sql = sql & ",T34"
                    sql = sql & ",T35"
                    sql = sql & ",T36"
                    sql = sql & ",T37"
                    sql = sql & ",T41"
                    sql = sql & ",T42"
                    sql = sql & ",T43"
                    sql = sql & ",T44"
                    sql = sql & ",T45"
                    sql = sql & ",T46"
                    sql = sql & ",T47"
                    sql = sql & ",T51"
                    sql = sql & ",T52"
                    sql = sql & ",T53"
                    sql = sql & ",T54"
                    sql = sql & ",T55"
                    sql = sql & ",T56"
                    sql = sql & ",T57"
                    sql = sql & ",T61"
                    sql = sql & ",T62"
                    sql = sql & ",T63"
                    sql = sql & ",T64"
                    sql = sql & ",T65"
                    sql = sql & ",T66"
                    sql = sql & ",T67"
                    sql = sql & ",T71"
                    sql = sql & ",T72"
                    sql = sql & ",T73"
                    sql = sql & ",T74"
                    sql = sql & ",T75"
                    sql = sql & ",T76"
                    sql = sql & ",T77"
                    sql = sql & ",T81"
                    sql = sql & ",T82"
                    sql = sql & ",T83"
                    sql = sql & ",T84"
                    sql = sql & ",T85"
                    sql = sql & ",T86"
                    sql = sql & ",T87"
                    sql = sql & ",T91"
                    sql = sql & ",T92"
                    sql = sql & ",T93"
                    sql = sql & ",T94"
                    sql = sql & ",T95"
                    sql = sql & ",T96"
                    sql = sql & ",T97"
                    sql = sql & ",T101"
                    sql = sql & ",T102"
                    sql = sql & ",T103"
                    sql = sql & ",T104"
                    sql = sql & ",T105"
                    sql = sql & ",T106"
                    sql = sql & ",T107"
                    sql = sql & ",T111"
                    sql = sql & ",T112"
                    sql = sql & ",T113"
                    sql = sql & ",T114"
                    sql = sql & ",T115"
                    sql = sql & ",T116"
                    sql = sql & ",T117"
                    sql = sql & ",T121"
                    sql = sql & ",T122"
                    sql = sql & ",T123"
                    sql = sql & ",T124"
                    sql = sql & ",T125"
                    sql = sql & ",T126"
                    sql = sql & ",T127"
                    sql = sql & ",T131"
                    sql = sql & ",T132"
                    sql = sql & ",T133"
                    sql = sql & ",T134"
                    sql = sql & ",T135"
                    sql = sql & ",T136"
                    sql = sql & ",T137"
                    sql = sql & ",T141"
                    sql = sql & ",T142"
                    sql = sql & ",T143"
                    sql = sql & ",T144"
                    sql = sql & ",T145"
                    sql = sql & ",T146"
                    sql = sql & ",T147"
                    sql = sql & ",T151"
                    sql = sql & ",T152"
                    sql = sql & ",T153"
                    sql = sql & ",T154"
                    sql = sql & ",T155"
                    sql = sql & ",T156"
                    sql = sql & ",T157"
                    ' The CHK columns follow T157 directly, matching the value list, where
                    ' position 110 follows position 109.
                    sql = sql & ",CHK01"
                    sql = sql & ",CHK02"
                    sql = sql & ",CHK03"
                    sql = sql & ",CHK04"
                    sql = sql & ",CHK05"
                    sql = sql & ",CHK06"
                    sql = sql & ",CHK07"
                    sql = sql & ",CHK08"
                    sql = sql & ",CHK09"
                    sql = sql & ",CHK10"
                    sql = sql & ",CHK11"
                    sql = sql & ",CHK12"
                    sql = sql & ",CHK13"
                    sql = sql & ",CHK14"
                    sql = sql & ",CHK15"
                    sql = sql & ",CHK16"
                    sql = sql & ",CHK17"
                    sql = sql & ",CHK18"
                    sql = sql & ",CHK19"
                    sql = sql & ",CHK20"
                    sql = sql & ",CHK21"
                    sql = sql & ",CHK22"
                    sql = sql & ",CHK23"
                    sql = sql & ",CHK24"
                    sql = sql & ",CHK25"
                    sql = sql & ",CHK26"
                    sql = sql & ",CHK27"
                    sql = sql & ",CHK28"
                    sql = sql & ",CHK29"
                    sql = sql & ",CHK30"
                    sql = sql & ",SEL"
                    sql = sql & ",CDATE"
                    ' NENDO and TUKI come last in this list, although their values are read from
                    ' positions 0 and 1.
                    sql = sql & ",NENDO"
                    sql = sql & ",TUKI"
                    sql = sql & ") Values ("
                    ' Values run through positions 2 to 141 in order and then 0 and 1. TCD takes
                    ' position 2 and T11 takes position 5, as in the UPDATE.
                    sql = sql & " " & clm(2).TrimEnd.Replace("""", "")
                    sql = sql & "," & clm(3).TrimEnd.Replace("""", "")
                    sql = sql & "," & clm(4).TrimEnd.Replace("""", "")
                    sql = sql & "," & clm(5).TrimEnd.Replace("""", "")
                    sql = sql & "," & clm(6).TrimEnd.Replace("""", "")
                    sql = sql & "," & clm(7).TrimEnd.Replace("""", "")
                    sql = sql & "," & clm(8).TrimEnd.Replace("""", "")
                    sql = sql & "," & clm(9).TrimEnd.Replace("""", "")
                    sql = sql & "," & clm(10).TrimEnd.Replace("""", "")
                    sql = sql & "," & clm(11).TrimEnd.Replace("""", "")
                    sql = sql & "," & clm(12).TrimEnd.Replace("""", "")
                    sql = sql & "," & clm(13).TrimEnd.Replace("""", "")
                    sql = sql & "," & clm(14).TrimEnd.Replace("""", "")
                    sql = sql & "," & clm(15).TrimEnd.Replace("""", "")
                    sql = sql & "," & clm(16).TrimEnd.Replace("""", "")
                    sql = sql & "," & clm(17).TrimEnd.Replace("""", "")
                    sql = sql & "," & clm(18).TrimEnd.Replace("""", "")
                    sql = sql & "," & clm(19).TrimEnd.Replace("""", "")
                    sql = sql & "," & clm(20).TrimEnd.Replace("""", "")
                    sql = sql & "," & clm(21).TrimEnd.Replace("""", "")
                    sql = sql & "," & clm(22).TrimEnd.Replace("""", "")
                    sql = sql & "," & clm(23).TrimEnd.Replace("""", "")
                    sql = sql & "," & clm(24).TrimEnd.Replace("""", "")
                    sql = sql & "," & clm(25).TrimEnd.Replace("""", "")
                    sql = sql & "," & clm(26).TrimEnd.Replace("""", "")
                    sql = sql & "," & clm(27).TrimEnd.Replace("""", "")
                    sql = sql & "," & clm(28).TrimEnd.Replace("""", "")
                    sql = sql & "," & clm(29).TrimEnd.Replace("""", "")
                    sql = sql & "," & clm(30).TrimEnd.Replace("""", "")
                    sql = sql & "," & clm(31).TrimEnd.Replace("""", "")
                    sql = sql & "," & clm(32).TrimEnd.Replace("""", "")
                    sql = sql & "," & clm(33).TrimEnd.Replace("""", "")
                    sql = sql & "," & clm(34).TrimEnd.Replace("""", "")
                    sql = sql & "," & clm(35).TrimEnd.Replace("""", "")
                    sql = sql & "," & clm(36).TrimEnd.Replace("""", "")
                    sql = sql & "," & clm(37).TrimEnd.Replace("""", "")
                    sql = sql & "," & clm(38).TrimEnd.Replace("""", "")
                    sql = sql & "," & clm(39).TrimEnd.Replace("""", "")
                    sql = sql & "," & clm(40).TrimEnd.Replace("""", "")
                    sql = sql & "," & clm(41).TrimEnd.Replace("""", "")
                    sql = sql & "," & clm(42).TrimEnd.Replace("""", "")
                    sql = sql & "," & clm(43).TrimEnd.Replace("""", "")
                    sql = sql & "," & clm(44).TrimEnd.Replace("""", "")
                    sql = sql & "," & clm(45).TrimEnd.Replace("""", "")
                    sql = sql & "," & clm(46).TrimEnd.Replace("""", "")
                    sql = sql & "," & clm(47).TrimEnd.Replace("""", "")
                    sql = sql & "," & clm(48).TrimEnd.Replace("""", "")
                    sql = sql & "," & clm(49).TrimEnd.Replace("""", "")
                    sql = sql & "," & clm(50).TrimEnd.Replace("""", "")
                    sql = sql & "," & clm(51).TrimEnd.Replace("""", "")
                    sql = sql & "," & clm(52).TrimEnd.Replace("""", "")
                    sql = sql & "," & clm(53).TrimEnd.Replace("""", "")
                    sql = sql & "," & clm(54).TrimEnd.Replace("""", "")
                    sql = sql & "," & clm(55).TrimEnd.Replace("""", "")
                    sql = sql & "," & clm(56).TrimEnd.Replace("""", "")
                    sql = sql & "," & clm(57).TrimEnd.Replace("""", "")
                    sql = sql & "," & clm(58).TrimEnd.Replace("""", "")
                    sql = sql & "," & clm(59).TrimEnd.Replace("""", "")
                    sql = sql & "," & clm(60).TrimEnd.Replace("""", "")
                    sql = sql & "," & clm(61).TrimEnd.Replace("""", "")
                    sql = sql & "," & clm(62).TrimEnd.Replace("""", "")
                    sql = sql & "," & clm(63).TrimEnd.Replace("""", "")
                    sql = sql & "," & clm(64).TrimEnd.Replace("""", "")
                    sql = sql & "," & clm(65).TrimEnd.Replace("""", "")
                    sql = sql & "," & clm(66).TrimEnd.Replace("""", "")
                    sql = sql & "," & clm(67).TrimEnd.Replace("""", "")
                    sql = sql & "," & clm(68).TrimEnd.Replace("""", "")
                    sql = sql & "," & clm(69).TrimEnd.Replace("""", "")
                    sql = sql & "," & clm(70).TrimEnd.Replace("""", "")
                    sql = sql & "," & clm(71).TrimEnd.Replace("""", "")
                    sql = sql & "," & clm(72).TrimEnd.Replace("""", "")
                    sql = sql & "," & clm(73).TrimEnd.Replace("""", "")
                    sql = sql & "," & clm(74).TrimEnd.Replace("""", "")
                    sql = sql & "," & clm(75).TrimEnd.Replace("""", "")
                    sql = sql & "," & clm(76).TrimEnd.Replace("""", "")
                    sql = sql & "," & clm(77).TrimEnd.Replace("""", "")
                    sql = sql & "," & clm(78).TrimEnd.Replace("""", "")
                    sql = sql & "," & clm(79).TrimEnd.Replace("""", "")
                    sql = sql & "," & clm(80).TrimEnd.Replace("""", "")
                    sql = sql & "," & clm(81).TrimEnd.Replace("""", "")
                    sql = sql & "," & clm(82).TrimEnd.Replace("""", "")
                    sql = sql & "," & clm(83).TrimEnd.Replace("""", "")
                    sql = sql & "," & clm(84).TrimEnd.Replace("""", "")
                    sql = sql & "," & clm(85).TrimEnd.Replace("""", "")
                    sql = sql & "," & clm(86).TrimEnd.Replace("""", "")
                    sql = sql & "," & clm(87).TrimEnd.Replace("""", "")
                    sql = sql & "," & clm(88).TrimEnd.Replace("""", "")
                    sql = sql & "," & clm(89).TrimEnd.Replace("""", "")
                    sql = sql & "," & clm(90).TrimEnd.Replace("""", "")
                    sql = sql & "," & clm(91).TrimEnd.Replace("""", "")
                    sql = sql & "," & clm(92).TrimEnd.Replace("""", "")
                    sql = sql & "," & clm(93).TrimEnd.Replace("""", "")
                    sql = sql & "," & clm(94).TrimEnd.Replace("""", "")
                    sql = sql & "," & clm(95).TrimEnd.Replace("""", "")
                    sql = sql & "," & clm(96).TrimEnd.Replace("""", "")
                    sql = sql & "," & clm(97).TrimEnd.Replace("""", "")
                    sql = sql & "," & clm(98).TrimEnd.Replace("""", "")
                    sql = sql & "," & clm(99).TrimEnd.Replace("""", "")
                    sql = sql & "," & clm(100).TrimEnd.Replace("""", "")
                    sql = sql & "," & clm(101).TrimEnd.Replace("""", "")
                    sql = sql & "," & clm(102).TrimEnd.Replace("""", "")
                    sql = sql & "," & clm(103).TrimEnd.Replace("""", "")
                    sql = sql & "," & clm(104).TrimEnd.Replace("""", "")
                    sql = sql & "," & clm(105).TrimEnd.Replace("""", "")
                    sql = sql & "," & clm(106).TrimEnd.Replace("""", "")
                    sql = sql & "," & clm(107).TrimEnd.Replace("""", "")
                    sql = sql & "," & clm(108).TrimEnd.Replace("""", "")
                    sql = sql & "," & clm(109).TrimEnd.Replace("""", "")
                    ' CHK text is quoted here exactly as in the UPDATE, so an empty position
                    ' becomes '' rather than NULL.
                    sql = sql & ",'" & clm(110).TrimEnd.Replace("""", "") & "'"
                    sql = sql & ",'" & clm(111).TrimEnd.Replace("""", "") & "'"
                    sql = sql & ",'" & clm(112).TrimEnd.Replace("""", "") & "'"
                    sql = sql & ",'" & clm(113).TrimEnd.Replace("""", "") & "'"
                    sql = sql & ",'" & clm(114).TrimEnd.Replace("""", "") & "'"
                    sql = sql & ",'" & clm(115).TrimEnd.Replace("""", "") & "'"
                    sql = sql & ",'" & clm(116).TrimEnd.Replace("""", "") & "'"
                    sql = sql & ",'" & clm(117).TrimEnd.Replace("""", "") & "'"
                    sql = sql & ",'" & clm(118).TrimEnd.Replace("""", "") & "'"
                    sql = sql & ",'" & clm(119).TrimEnd.Replace("""", "") & "'"
                    sql = sql & ",'" & clm(120).TrimEnd.Replace("""", "") & "'"
                    sql = sql & ",'" & clm(121).TrimEnd.Replace("""", "") & "'"
                    sql = sql & ",'" & clm(122).TrimEnd.Replace("""", "") & "'"
                    sql = sql & ",'" & clm(123).TrimEnd.Replace("""", "") & "'"
                    sql = sql & ",'" & clm(124).TrimEnd.Replace("""", "") & "'"
                    sql = sql & ",'" & clm(125).TrimEnd.Replace("""", "") & "'"
                    sql = sql & ",'" & clm(126).TrimEnd.Replace("""", "") & "'"
                    sql = sql & ",'" & clm(127).TrimEnd.Replace("""", "") & "'"
                    sql = sql & ",'" & clm(128).TrimEnd.Replace("""", "") & "'"
                    sql = sql & ",'" & clm(129).TrimEnd.Replace("""", "") & "'"
                    sql = sql & ",'" & clm(130).TrimEnd.Replace("""", "") & "'"
                    sql = sql & ",'" & clm(131).TrimEnd.Replace("""", "") & "'"
                    sql = sql & ",'" & clm(132).TrimEnd.Replace("""", "") & "'"
                    sql = sql & ",'" & clm(133).TrimEnd.Replace("""", "") & "'"
                    sql = sql & ",'" & clm(134).TrimEnd.Replace("""", "") & "'"
                    sql = sql & ",'" & clm(135).TrimEnd.Replace("""", "") & "'"
                    sql = sql & ",'" & clm(136).TrimEnd.Replace("""", "") & "'"
                    sql = sql & ",'" & clm(137).TrimEnd.Replace("""", "") & "'"
                    sql = sql & ",'" & clm(138).TrimEnd.Replace("""", "") & "'"
                    sql = sql & ",'" & clm(139).TrimEnd.Replace("""", "") & "'"
                    ' SEL is unquoted and is "0" when the field was empty, because of the default
                    ' applied in the first loop.
                    sql = sql & "," & clm(140).TrimEnd.Replace("""", "")
                    clm(141) = clm(141).TrimEnd.Replace("""", "")

                    ' An empty CDATE is inserted as NULL, matching the UPDATE's CDATE = NULL; a
                    ' non-empty one uses the same yyyy/MM/dd split.
                    If clm(141).Equals("") Then
                        sql = sql & ",NULL"
                    Else
                        sql = sql & ",'" & clm(141).Substring(0, 4) & "/" & clm(141).Substring(4, 2) & "/" & clm(141).Substring(6, 2) & "'"
                    End If
                    ' Position 0 is tested after the same trim as in the WHERE clause, so an empty
                    ' NENDO becomes NULL here just as it became IS NULL there.
                    clm(0) = clm(0).TrimEnd.Replace("""", "")

                    ' NENDO and TUKI are stored as NULL when empty. A later UPDATE for the
                    ' same record with empty dates matches NULL, so it will still find this
                    ' row.
                    If clm(0).Equals("") Then
                        sql = sql & ",NULL"
                    Else
                        sql = sql & ",'" & clm(0).Substring(0, 4) & "/" & clm(0).Substring(4, 2) & "/" & clm(0).Substring(6, 2) & "'"
                    End If
                    clm(1) = clm(1).TrimEnd.Replace("""", "")
                    If clm(1).Equals("") Then
                        sql = sql & ",NULL"
                    Else
                        sql = sql & ",'" & clm(1).Substring(0, 4) & "/" & clm(1).Substring(4, 2) & "/" & clm(1).Substring(6, 2) & "'"
                    End If

                    ' Closes the VALUES list; the value count has to equal the column count above.
                    sql = sql & ")"

                    ' The return value is not read here, so an insert that returns rather than
                    ' throws neither stops the loop nor changes FLAG.
                    Database.ExecuteSql5(sql, -1)

                End If

            End While
            ' Closes the file after the last record; the Finally block calls Close again on the
            ' same reader.
            reader.Close()
            ' With an empty file cnt stays -1 and FLAG stays False. Otherwise CheckCount grows by
            ' cnt, one less than the records read, so three records add 2.
            If cnt >= 0 Then
                CheckCount = CheckCount + cnt
                FLAG = True
            End If
        Catch ex As Exception
            ' Wraps every failure and keeps the original as InnerException: a malformed line from
            ' the parser, the numeric check, a short date in Substring, or the database call.
            ' Records before the failing one have already been passed to ExecuteSql5, and
            ' CheckCount is left unchanged.
            Throw New Exception("AKI007BIN " & ex.Message, ex)
        Finally
            ' Runs on every exit after the reader is created, including the exception path, so the
            ' file is closed even when a record fails.
            If reader IsNot Nothing Then reader.Close()
        End Try
        ' Reached only on the normal path; False here means the file held no data records.
        Return (FLAG)
    End Function

End Class
