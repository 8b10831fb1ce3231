Imports Microsoft.VisualBasic.FileIO
Imports System.IO
Imports System.Web
Imports System.Globalization

Partial Public Class PelneniaTransferCsvExporter
    '************************************************************************************
    '機能：AKI0020.csv関連
    '引数：gFILE 取込ファイル
    '戻値：True 取込あり
    '************************************************************************************
    Public Function ImportFile(ByVal gFILE As String) As Boolean
        ' Reads the Shift-JIS CSV at gFILE and writes each row into 徴収金. A row matched by TCD,
        ' HCD, DIV and, when given, NENDO and TUKI is updated; an insert is run only when the
        ' update result is zero or less. The function returns True only when at least one row was
        ' read. It stays False when the file does not exist or holds no rows.
        ImportFile = False
        ' Declared outside the Try and set to Nothing so the Finally block can test it. It stays
        ' Nothing when the file is missing or the parser constructor throws, and Close is then
        ' skipped.
        Dim MyReader As Microsoft.VisualBasic.FileIO.TextFieldParser = Nothing

        ' Everything from the existence check onward sits inside this Try. The early Exit Function
        ' below still passes through the Finally block, and every exception reaches the single
        ' Catch at the end.
        Try

            '存在チェック
            If Not File.Exists(gFILE) Then
                ' A missing file is not treated as an error here. The caller gets False, and
                ' nothing is read or written.
                ImportFile = False
                ' Leaving here returns the False set just above. The Finally block still runs, but
                ' MyReader is still Nothing, so no Close is attempted and CheckCount is untouched.
                Exit Function
            End If

            ' This starts at -1, so after n rows it holds n - 1, and it stays -1 for a file with
            ' no rows. Both the final ii >= 0 test and the CheckCount addition depend on this
            ' starting value.
            Dim ii As Integer = -1
            ' Code page 932 is the Windows Shift-JIS encoding. The file must be in that encoding
            ' for any Japanese text in it to decode correctly.
            Dim enc As System.Text.Encoding = System.Text.Encoding.GetEncoding(932)
            ' ReadFields throws on a line it cannot parse. That exception leaves the loop at once
            ' and is rewrapped by the Catch below.
            MyReader = New Microsoft.VisualBasic.FileIO.TextFieldParser(gFILE, enc)

            ' One buffer serves both statements for a row. It is cleared before the UPDATE is
            ' built, then cleared again before the INSERT text replaces it. Without the second
            ' reset, the INSERT would be appended to the UPDATE text.
            Dim strSQL As String = ""                   'SQL文

            ' Fields are split on commas. TextFieldParser treats double-quoted fields as one field
            ' by default, so a quoted value may itself contain commas.
            MyReader.TextFieldType = FileIO.FieldType.Delimited
            ' Only the comma splits fields. A line with no comma at all gives a single field, so
            ' fields 1 onward come from the padding below. Semicolons are not separators here;
            ' they are removed from field text further down.
            MyReader.SetDelimiters(",")
            '1行ずつ読み込み
            While Not MyReader.EndOfData
                '読込行をフィールドに分割
                Dim currentRow As String() = MyReader.ReadFields()
                ' The array is allocated afresh for each row, so a short row never sees values
                ' left over from a longer previous row. Every index beyond the row's own length is
                ' filled by the padding branch.
                Dim currentField As String() = Nothing
                '読み込んだフィールドをループ
                ReDim currentField(500)
                ' currentField has indexes 0 to 500, but only 0 to 499 are filled here. Columns
                ' past the 500th are dropped, and index 500 stays Nothing. Only indexes 0 to 206
                ' are read below. Padding a short row with empty strings ensures every index up to
                ' 206 exists, so the index access below never goes out of range.
                For i As Integer = 0 To 499
                    ' currentRow.Length - 1 is the last index the parser returned. For a 3-field
                    ' row, indexes 0 to 2 are copied and 3 to 499 take the padding branch. A row
                    ' of 600 fields copies only the first 500.
                    If i <= currentRow.Length - 1 Then
                        ' Every comma, single quote and semicolon is removed from the field before
                        ' any other use, so no later code sees these three characters. For
                        ' example, a quoted "1,200" becomes 1200.
                        currentField(i) = currentRow(i).Replace(",", "").Replace("'", "").Replace(";", "")
                    Else
                        ' Padding with an empty string, rather than leaving Nothing, lets the
                        ' TrimEnd, Replace and Equals calls below run on every index they touch.
                        ' Fields 2 to 4 stay empty and fail the numeric check, which skips the
                        ' row. Fields 0, 1 and 206 stay empty and become NULL.
                        currentField(i) = ""
                    End If
                    ' Empty fields 5 to 205 (the T columns and SEL) become "0", so a missing
                    ' amount is written as zero and passes the numeric check. Fields 0 to 4 and
                    ' 206 are left empty when missing.
                    If i >= 5 And i <= 205 And currentField(i) = "" Then currentField(i) = "0"
                Next

                ' The row is counted before the numeric check, so a row skipped below still adds
                ' to ii.
                ii = ii + 1

                '数値項目以外はSQLに使わない
                Dim allNumeric As Boolean = True
                ' This checks fields 2 to 205: the key values TCD, HCD and DIV, every T amount,
                ' and SEL. An empty key field fails the check, so a row without a code is skipped.
                ' Fields 0, 1 and 206 are not checked here; they are handled as 8-character dates.
                For j As Integer = 2 To 205
                    ' The parsed Decimal is discarded; only the success flag matters, and the SQL
                    ' receives the text itself. So "00012" passes and is written as 00012, and
                    ' "1E3" is written as 1E3. A value outside the Decimal range, such as 1E40,
                    ' fails and skips the row. Leading spaces pass the parse and are kept in the
                    ' text.
                    Dim numValue As Decimal
                    ' The text is trimmed at the end and stripped of double quotes exactly as it
                    ' is when placed into the SQL below, so the text checked is the text written.
                    ' NumberStyles.Float with the invariant culture accepts a leading sign, a '.'
                    ' decimal point, surrounding white space and an exponent. For example, "-12.5"
                    ' and "1E3" pass, while "12a" fails.
                    If Not Decimal.TryParse(currentField(j).TrimEnd.Replace("""", ""), NumberStyles.Float, CultureInfo.InvariantCulture, numValue) Then allNumeric = False
                Next
                ' A single failing field skips the whole row. No update or insert runs for it, and
                ' no error is raised; the file simply moves on to the next row.
                If Not allNumeric Then Continue While

                ' Each row builds its statement from an empty string, so nothing carries over from
                ' the previous row.
                strSQL = ""
                ' The same table name appears in the INSERT below. Both must name the same table,
                ' or an unmatched update would insert elsewhere.
                strSQL = strSQL & "UPDATE 徴収金 SET "

                ' The T columns map to fields by group and position: a name made of T, group g and
                ' position p takes field 5 + 6*(g-1) + (p-1). For example, T101 is group 10,
                ' position 1, which gives field 5 + 54 + 0 = 59, and T316 gives field 190. After
                ' T316 the list continues with T324 and T325 at fields 191 and 192, then T331 to
                ' T346 at fields 193 to 204. That makes 200 T columns for fields 5 to 204. The
                ' insert below uses the same fields in the same order.
                strSQL = strSQL & " T11 = " & currentField(5).TrimEnd.Replace("""", "")
                ' T12 is group 1, position 2, so it takes field 5 + 0 + 1 = 6. Every SET item
                ' after the first begins with a comma, and T11 has none. A column added ahead of
                ' T11 must take over the comma-free form.
                strSQL = strSQL & ",T12 = " & currentField(6).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T13 = " & currentField(7).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T14 = " & currentField(8).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T15 = " & currentField(9).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T16 = " & currentField(10).TrimEnd.Replace("""", "")
                ' Group 2 starts here: T21 takes field 5 + 6 + 0 = 11.
                strSQL = strSQL & ",T21 = " & currentField(11).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T22 = " & currentField(12).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T23 = " & currentField(13).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T24 = " & currentField(14).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T25 = " & currentField(15).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T26 = " & currentField(16).TrimEnd.Replace("""", "")
                ' Group 3 starts at field 5 + 12 = 17.
                strSQL = strSQL & ",T31 = " & currentField(17).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T32 = " & currentField(18).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T33 = " & currentField(19).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T34 = " & currentField(20).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T35 = " & currentField(21).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T36 = " & currentField(22).TrimEnd.Replace("""", "")
                ' T41 takes field 5 + 18 = 23.
                strSQL = strSQL & ",T41 = " & currentField(23).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T42 = " & currentField(24).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T43 = " & currentField(25).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T44 = " & currentField(26).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T45 = " & currentField(27).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T46 = " & currentField(28).TrimEnd.Replace("""", "")
                ' T51 takes field 5 + 24 = 29.
                strSQL = strSQL & ",T51 = " & currentField(29).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T52 = " & currentField(30).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T53 = " & currentField(31).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T54 = " & currentField(32).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T55 = " & currentField(33).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T56 = " & currentField(34).TrimEnd.Replace("""", "")
                ' T61 takes field 5 + 30 = 35.
                strSQL = strSQL & ",T61 = " & currentField(35).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T62 = " & currentField(36).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T63 = " & currentField(37).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T64 = " & currentField(38).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T65 = " & currentField(39).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T66 = " & currentField(40).TrimEnd.Replace("""", "")
                ' T71 takes field 5 + 36 = 41.
                strSQL = strSQL & ",T71 = " & currentField(41).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T72 = " & currentField(42).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T73 = " & currentField(43).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T74 = " & currentField(44).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T75 = " & currentField(45).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T76 = " & currentField(46).TrimEnd.Replace("""", "")
                ' T81 takes field 5 + 42 = 47.
                strSQL = strSQL & ",T81 = " & currentField(47).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T82 = " & currentField(48).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T83 = " & currentField(49).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T84 = " & currentField(50).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T85 = " & currentField(51).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T86 = " & currentField(52).TrimEnd.Replace("""", "")
                ' T91 takes field 5 + 48 = 53. The next group, T101, has a three-digit name but
                ' still follows the same group-and-position rule.
                strSQL = strSQL & ",T91 = " & currentField(53).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T92 = " & currentField(54).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T93 = " & currentField(55).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T94 = " & currentField(56).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T95 = " & currentField(57).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T96 = " & currentField(58).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T101 = " & currentField(59).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T102 = " & currentField(60).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T103 = " & currentField(61).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T104 = " & currentField(62).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T105 = " & currentField(63).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T106 = " & currentField(64).TrimEnd.Replace("""", "")
                ' T111 takes field 5 + 60 = 65.
                strSQL = strSQL & ",T111 = " & currentField(65).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T112 = " & currentField(66).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T113 = " & currentField(67).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T114 = " & currentField(68).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T115 = " & currentField(69).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T116 = " & currentField(70).TrimEnd.Replace("""", "")
                ' T121 takes field 5 + 66 = 71.
                strSQL = strSQL & ",T121 = " & currentField(71).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T122 = " & currentField(72).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T123 = " & currentField(73).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T124 = " & currentField(74).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T125 = " & currentField(75).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T126 = " & currentField(76).TrimEnd.Replace("""", "")
                ' T131 takes field 5 + 72 = 77.
                strSQL = strSQL & ",T131 = " & currentField(77).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T132 = " & currentField(78).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T133 = " & currentField(79).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T134 = " & currentField(80).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T135 = " & currentField(81).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T136 = " & currentField(82).TrimEnd.Replace("""", "")
                ' T141 takes field 5 + 78 = 83.
                strSQL = strSQL & ",T141 = " & currentField(83).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T142 = " & currentField(84).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T143 = " & currentField(85).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T144 = " & currentField(86).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T145 = " & currentField(87).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T146 = " & currentField(88).TrimEnd.Replace("""", "")
                ' T151 takes field 5 + 84 = 89.
                strSQL = strSQL & ",T151 = " & currentField(89).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T152 = " & currentField(90).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T153 = " & currentField(91).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T154 = " & currentField(92).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T155 = " & currentField(93).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T156 = " & currentField(94).TrimEnd.Replace("""", "")
                ' T161 takes field 5 + 90 = 95.
                strSQL = strSQL & ",T161 = " & currentField(95).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T162 = " & currentField(96).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T163 = " & currentField(97).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T164 = " & currentField(98).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T165 = " & currentField(99).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T166 = " & currentField(100).TrimEnd.Replace("""", "")
                ' T171 takes field 5 + 96 = 101.
                strSQL = strSQL & ",T171 = " & currentField(101).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T172 = " & currentField(102).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T173 = " & currentField(103).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T174 = " & currentField(104).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T175 = " & currentField(105).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T176 = " & currentField(106).TrimEnd.Replace("""", "")
                ' T181 takes field 5 + 102 = 107.
                strSQL = strSQL & ",T181 = " & currentField(107).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T182 = " & currentField(108).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T183 = " & currentField(109).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T184 = " & currentField(110).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T185 = " & currentField(111).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T186 = " & currentField(112).TrimEnd.Replace("""", "")
                ' T191 takes field 5 + 108 = 113.
                strSQL = strSQL & ",T191 = " & currentField(113).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T192 = " & currentField(114).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T193 = " & currentField(115).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T194 = " & currentField(116).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T195 = " & currentField(117).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T196 = " & currentField(118).TrimEnd.Replace("""", "")
                ' T201 takes field 5 + 114 = 119.
                strSQL = strSQL & ",T201 = " & currentField(119).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T202 = " & currentField(120).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T203 = " & currentField(121).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T204 = " & currentField(122).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T205 = " & currentField(123).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T206 = " & currentField(124).TrimEnd.Replace("""", "")
                ' T211 takes field 5 + 120 = 125.
                strSQL = strSQL & ",T211 = " & currentField(125).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T212 = " & currentField(126).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T213 = " & currentField(127).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T214 = " & currentField(128).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T215 = " & currentField(129).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T216 = " & currentField(130).TrimEnd.Replace("""", "")
                ' T221 takes field 5 + 126 = 131.
                strSQL = strSQL & ",T221 = " & currentField(131).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T222 = " & currentField(132).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T223 = " & currentField(133).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T224 = " & currentField(134).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T225 = " & currentField(135).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T226 = " & currentField(136).TrimEnd.Replace("""", "")
                ' T231 takes field 5 + 132 = 137.
                strSQL = strSQL & ",T231 = " & currentField(137).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T232 = " & currentField(138).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T233 = " & currentField(139).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T234 = " & currentField(140).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T235 = " & currentField(141).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T236 = " & currentField(142).TrimEnd.Replace("""", "")
                ' T241 takes field 5 + 138 = 143.
                strSQL = strSQL & ",T241 = " & currentField(143).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T242 = " & currentField(144).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T243 = " & currentField(145).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T244 = " & currentField(146).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T245 = " & currentField(147).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T246 = " & currentField(148).TrimEnd.Replace("""", "")
                ' T251 takes field 5 + 144 = 149.
                strSQL = strSQL & ",T251 = " & currentField(149).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T252 = " & currentField(150).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T253 = " & currentField(151).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T254 = " & currentField(152).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T255 = " & currentField(153).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T256 = " & currentField(154).TrimEnd.Replace("""", "")
                ' T261 takes field 5 + 150 = 155.
                strSQL = strSQL & ",T261 = " & currentField(155).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T262 = " & currentField(156).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T263 = " & currentField(157).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T264 = " & currentField(158).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T265 = " & currentField(159).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T266 = " & currentField(160).TrimEnd.Replace("""", "")
                ' T271 takes field 5 + 156 = 161.
                strSQL = strSQL & ",T271 = " & currentField(161).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T272 = " & currentField(162).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T273 = " & currentField(163).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T274 = " & currentField(164).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T275 = " & currentField(165).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T276 = " & currentField(166).TrimEnd.Replace("""", "")
                ' T281 takes field 5 + 162 = 167.
                strSQL = strSQL & ",T281 = " & currentField(167).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T282 = " & currentField(168).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T283 = " & currentField(169).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T284 = " & currentField(170).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T285 = " & currentField(171).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T286 = " & currentField(172).TrimEnd.Replace("""", "")
                ' T291 takes field 5 + 168 = 173.
                strSQL = strSQL & ",T291 = " & currentField(173).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T292 = " & currentField(174).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T293 = " & currentField(175).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T294 = " & currentField(176).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T295 = " & currentField(177).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T296 = " & currentField(178).TrimEnd.Replace("""", "")
                ' T301 takes field 5 + 174 = 179.
                strSQL = strSQL & ",T301 = " & currentField(179).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T302 = " & currentField(180).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T303 = " & currentField(181).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T304 = " & currentField(182).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T305 = " & currentField(183).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T306 = " & currentField(184).TrimEnd.Replace("""", "")
                ' T311 takes field 5 + 180 = 185. This is the last group with all six positions
                ' before the list changes shape.
                strSQL = strSQL & ",T311 = " & currentField(185).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T312 = " & currentField(186).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T313 = " & currentField(187).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T314 = " & currentField(188).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T315 = " & currentField(189).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T316 = " & currentField(190).TrimEnd.Replace("""", "")
                ' From here the group-and-position rule no longer gives the field. By that rule
                ' T324 would be 5 + 186 + 3 = 194, but it takes the next field in sequence, 191.
                ' These last twelve T columns are matched to fields purely by position.
                strSQL = strSQL & ",T324 = " & currentField(191).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T325 = " & currentField(192).TrimEnd.Replace("""", "")
                ' T331 takes field 193, the next in sequence. The group-and-position rule would
                ' give 197.
                strSQL = strSQL & ",T331 = " & currentField(193).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T332 = " & currentField(194).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T333 = " & currentField(195).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T334 = " & currentField(196).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T335 = " & currentField(197).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T336 = " & currentField(198).TrimEnd.Replace("""", "")
                ' T341 takes field 199. T342 to T346 then follow on to field 204, the last T
                ' field.
                strSQL = strSQL & ",T341 = " & currentField(199).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T342 = " & currentField(200).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T343 = " & currentField(201).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T344 = " & currentField(202).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T345 = " & currentField(203).TrimEnd.Replace("""", "")
                ' T346 is the 200th T column and takes field 204. Field 205, which goes to SEL, is
                ' the next value in sequence.
                strSQL = strSQL & ",T346 = " & currentField(204).TrimEnd.Replace("""", "")

                ' SEL takes field 205, the last field covered by the zero default and the numeric
                ' check.
                strSQL = strSQL & ",SEL = " & currentField(205).TrimEnd.Replace("""", "")
                ' Cleaning field 206 in place means the copy made for the INSERT below repeats the
                ' same trim on text that is already clean. Field 206 has no zero default and no
                ' numeric check, so only its length governs what happens next.
                currentField(206) = currentField(206).TrimEnd.Replace("""", "")

                ' An empty field 206 writes NULL into CDATE.
                If currentField(206).Equals("") Then
                    ' NULL is written as the bare keyword without quotes, so the column receives a
                    ' real null rather than the text NULL.
                    strSQL = strSQL & ",CDATE = NULL"
                Else
                    ' Field 206 is read in yyyyMMdd order and split into yyyy/MM/dd; for example,
                    ' 12345678 becomes '1234/56/78'. Characters after the eighth are ignored. A
                    ' non-empty value shorter than 8 characters throws
                    ' ArgumentOutOfRangeException, which ends the whole import through the Catch.
                    strSQL = strSQL & ",CDATE = '" & currentField(206).Substring(0, 4) & "/" & currentField(206).Substring(4, 2) & "/" & currentField(206).Substring(6, 2) & "'"
                End If

                ' The match always uses TCD, HCD and DIV from fields 2 to 4. These have already
                ' passed the numeric check, so none of them is empty here.
                strSQL = strSQL & " WHERE TCD   = " & currentField(2).TrimEnd.Replace("""", "")
                ' HCD, like TCD and DIV, is written without quotes. The text must therefore be a
                ' literal the database accepts as it stands, which the numeric check has already
                ' required.
                strSQL = strSQL & "   AND HCD   = " & currentField(3).TrimEnd.Replace("""", "")
                ' DIV ends the fixed part of the key. NENDO and TUKI are added next, with either a
                ' value or an IS NULL test.
                strSQL = strSQL & "   AND DIV   = " & currentField(4).TrimEnd.Replace("""", "")
                ' Fields 0 and 1 are cleaned in place, and the insert below reuses these cleaned
                ' values.
                currentField(0) = currentField(0).TrimEnd.Replace("""", "")

                ' With an empty field 0 the update matches only rows whose NENDO is NULL, as the
                ' insert stores it. TUKI below follows the same rule. Both use the same 8-character
                ' split as CDATE and throw the same way on a shorter value.
                If Not currentField(0).Equals("") Then
                    ' For example, field 0 "12340506" adds AND NENDO = '1234/05/06'. No digit
                    ' check applies to field 0, so any eight leading characters are split the same
                    ' way.
                    strSQL = strSQL & "  AND NENDO  = '" & currentField(0).Substring(0, 4) & "/" & currentField(0).Substring(4, 2) & "/" & currentField(0).Substring(6, 2) & "'"
                Else
                    ' IS NULL is needed because an equals comparison with NULL is never true in
                    ' SQL. Writing = NULL here would match no row and send every such record to
                    ' the INSERT.
                    strSQL = strSQL & "  AND NENDO IS NULL"
                End If
                ' Field 1 is cleaned in place like field 0, so the INSERT below reuses the cleaned
                ' text.
                currentField(1) = currentField(1).TrimEnd.Replace("""", "")
                ' An empty field 1 leads to the IS NULL branch. Any other value must have at least
                ' eight characters.
                If Not currentField(1).Equals("") Then
                    ' For example, field 1 "12340506" adds AND TUKI = '1234/05/06'. Only the first
                    ' eight characters are used.
                    strSQL = strSQL & "  AND TUKI  = '" & currentField(1).Substring(0, 4) & "/" & currentField(1).Substring(4, 2) & "/" & currentField(1).Substring(6, 2) & "'"
                Else
                    ' As with NENDO, this pairs with the NULL the INSERT writes for an empty field
                    ' 1, so a record stored with no TUKI can be matched again on a later run.
                    strSQL = strSQL & "  AND TUKI IS NULL"
                End If

                ' The insert is built only when the update result is zero or less; otherwise the
                ' row counts as stored. Because the update runs first, a matching row is rewritten
                ' in place, and no second row is added for it.
                If Database.ExecuteSql5(strSQL, -1) <= 0 Then
                    ' Clearing the buffer drops the UPDATE text so the INSERT starts on its own. A
                    ' record with the same keys earlier in the same file goes through the same
                    ' update-then-insert path, in file order.
                    strSQL = ""
                    ' The column list and the value list below are positional: TCD, HCD, DIV, the
                    ' 200 T columns, SEL, CDATE, NENDO and TUKI. Adding, removing or reordering a
                    ' column needs the same change in both lists and in the update above.
                    strSQL = strSQL & "INSERT INTO 徴収金( "
                    ' TCD is the first column and pairs with field 2, the first entry in the value
                    ' list.
                    strSQL = strSQL & " TCD"
                    ' HCD pairs with field 3.
                    strSQL = strSQL & ",HCD"
                    ' DIV pairs with field 4. The T columns start at the fourth column.
                    strSQL = strSQL & ",DIV"

                    ' These names must stay in the same order as the SET list of the update, since
                    ' the values below take fields 5 to 204 in sequence.
                    strSQL = strSQL & ",T11"
                    ' T12 is the 5th column and pairs with field 6. In general, the k-th T column
                    ' is column 3 + k and takes field 4 + k.
                    strSQL = strSQL & ",T12"
                    strSQL = strSQL & ",T13"
                    strSQL = strSQL & ",T14"
                    strSQL = strSQL & ",T15"
                    strSQL = strSQL & ",T16"
                    ' T21 is the 7th T column, so it is column 10 and takes field 11.
                    strSQL = strSQL & ",T21"
                    strSQL = strSQL & ",T22"
                    strSQL = strSQL & ",T23"
                    strSQL = strSQL & ",T24"
                    strSQL = strSQL & ",T25"
                    strSQL = strSQL & ",T26"
                    ' T31 is the 13th T column: column 16, field 17.
                    strSQL = strSQL & ",T31"
                    strSQL = strSQL & ",T32"
                    strSQL = strSQL & ",T33"
                    strSQL = strSQL & ",T34"
                    strSQL = strSQL & ",T35"
                    strSQL = strSQL & ",T36"
                    ' T41 is the 19th T column: column 22, field 23.
                    strSQL = strSQL & ",T41"
                    strSQL = strSQL & ",T42"
                    strSQL = strSQL & ",T43"
                    strSQL = strSQL & ",T44"
                    strSQL = strSQL & ",T45"
                    strSQL = strSQL & ",T46"
                    ' T51 is the 25th T column: column 28, field 29.
                    strSQL = strSQL & ",T51"
                    strSQL = strSQL & ",T52"
                    strSQL = strSQL & ",T53"
                    strSQL = strSQL & ",T54"
                    strSQL = strSQL & ",T55"
                    strSQL = strSQL & ",T56"
                    ' T61 is the 31st T column: column 34, field 35.
                    strSQL = strSQL & ",T61"
                    strSQL = strSQL & ",T62"
                    strSQL = strSQL & ",T63"
                    strSQL = strSQL & ",T64"
                    strSQL = strSQL & ",T65"
                    strSQL = strSQL & ",T66"
                    ' T71 is the 37th T column: column 40, field 41.
                    strSQL = strSQL & ",T71"
                    strSQL = strSQL & ",T72"
                    strSQL = strSQL & ",T73"
                    strSQL = strSQL & ",T74"
                    strSQL = strSQL & ",T75"
                    strSQL = strSQL & ",T76"
                    ' T81 is the 43rd T column: column 46, field 47.
                    strSQL = strSQL & ",T81"
                    strSQL = strSQL & ",T82"
                    strSQL = strSQL & ",T83"
                    strSQL = strSQL & ",T84"
                    strSQL = strSQL & ",T85"
                    strSQL = strSQL & ",T86"
                    ' T91 is the 49th T column: column 52, field 53.
                    strSQL = strSQL & ",T91"
                    strSQL = strSQL & ",T92"
                    strSQL = strSQL & ",T93"
                    strSQL = strSQL & ",T94"
                    strSQL = strSQL & ",T95"
                    strSQL = strSQL & ",T96"
                    ' T101 is the 55th T column: column 58, field 59.
                    strSQL = strSQL & ",T101"
                    strSQL = strSQL & ",T102"
                    strSQL = strSQL & ",T103"
                    strSQL = strSQL & ",T104"
                    strSQL = strSQL & ",T105"
                    strSQL = strSQL & ",T106"
                    ' T111 is the 61st T column: column 64, field 65.
                    strSQL = strSQL & ",T111"
                    strSQL = strSQL & ",T112"
                    strSQL = strSQL & ",T113"
                    strSQL = strSQL & ",T114"
                    strSQL = strSQL & ",T115"
                    strSQL = strSQL & ",T116"
                    ' T121 is the 67th T column: column 70, field 71.
                    strSQL = strSQL & ",T121"
                    strSQL = strSQL & ",T122"
                    strSQL = strSQL & ",T123"
                    strSQL = strSQL & ",T124"
                    strSQL = strSQL & ",T125"
                    strSQL = strSQL & ",T126"
                    ' T131 is the 73rd T column: column 76, field 77.
                    strSQL = strSQL & ",T131"
                    strSQL = strSQL & ",T132"
                    strSQL = strSQL & ",T133"
                    strSQL = strSQL & ",T134"
                    strSQL = strSQL & ",T135"
                    strSQL = strSQL & ",T136"
                    ' T141 is the 79th T column: column 82, field 83.
                    strSQL = strSQL & ",T141"
                    strSQL = strSQL & ",T142"
                    strSQL = strSQL & ",T143"
                    strSQL = strSQL & ",T144"
                    strSQL = strSQL & ",T145"
                    strSQL = strSQL & ",T146"
                    ' T151 is the 85th T column: column 88, field 89.
                    strSQL = strSQL & ",T151"
                    strSQL = strSQL & ",T152"
                    strSQL = strSQL & ",T153"
                    strSQL = strSQL & ",T154"
                    strSQL = strSQL & ",T155"
                    strSQL = strSQL & ",T156"
                    ' T161 is the 91st T column: column 94, field 95.
                    strSQL = strSQL & ",T161"
                    strSQL = strSQL & ",T162"
                    strSQL = strSQL & ",T163"
                    strSQL = strSQL & ",T164"
                    strSQL = strSQL & ",T165"
                    strSQL = strSQL & ",T166"
                    ' T171 is the 97th T column: column 100, field 101.
                    strSQL = strSQL & ",T171"
                    strSQL = strSQL & ",T172"
                    strSQL = strSQL & ",T173"
                    strSQL = strSQL & ",T174"
                    strSQL = strSQL & ",T175"
                    strSQL = strSQL & ",T176"
                    ' T181 is the 103rd T column: column 106, field 107.
                    strSQL = strSQL & ",T181"
                    strSQL = strSQL & ",T182"
                    strSQL = strSQL & ",T183"
                    strSQL = strSQL & ",T184"
                    strSQL = strSQL & ",T185"
                    strSQL = strSQL & ",T186"
                    ' T191 is the 109th T column: column 112, field 113.
                    strSQL = strSQL & ",T191"
                    strSQL = strSQL & ",T192"
                    strSQL = strSQL & ",T193"
                    strSQL = strSQL & ",T194"
                    strSQL = strSQL & ",T195"
                    strSQL = strSQL & ",T196"
                    ' T201 is the 115th T column: column 118, field 119.
                    strSQL = strSQL & ",T201"
                    strSQL = strSQL & ",T202"
                    strSQL = strSQL & ",T203"
                    strSQL = strSQL & ",T204"
                    strSQL = strSQL & ",T205"
                    strSQL = strSQL & ",T206"
                    ' T211 is the 121st T column: column 124, field 125.
                    strSQL = strSQL & ",T211"
                    strSQL = strSQL & ",T212"
                    strSQL = strSQL & ",T213"
                    strSQL = strSQL & ",T214"
                    strSQL = strSQL & ",T215"
                    strSQL = strSQL & ",T216"
                    ' T221 is the 127th T column: column 130, field 131.
                    strSQL = strSQL & ",T221"
                    strSQL = strSQL & ",T222"
                    strSQL = strSQL & ",T223"
                    strSQL = strSQL & ",T224"
                    strSQL = strSQL & ",T225"
                    strSQL = strSQL & ",T226"
                    ' T231 is the 133rd T column: column 136, field 137.
                    strSQL = strSQL & ",T231"
                    strSQL = strSQL & ",T232"
                    strSQL = strSQL & ",T233"
                    strSQL = strSQL & ",T234"
                    strSQL = strSQL & ",T235"
                    strSQL = strSQL & ",T236"
                    ' T241 is the 139th T column: column 142, field 143.
                    strSQL = strSQL & ",T241"
                    strSQL = strSQL & ",T242"
                    strSQL = strSQL & ",T243"
                    strSQL = strSQL & ",T244"
                    strSQL = strSQL & ",T245"
                    strSQL = strSQL & ",T246"
                    ' T251 is the 145th T column: column 148, field 149.
                    strSQL = strSQL & ",T251"
                    strSQL = strSQL & ",T252"
                    strSQL = strSQL & ",T253"
                    strSQL = strSQL & ",T254"
                    strSQL = strSQL & ",T255"
                    strSQL = strSQL & ",T256"
                    ' T261 is the 151st T column: column 154, field 155.
                    strSQL = strSQL & ",T261"
                    strSQL = strSQL & ",T262"
                    strSQL = strSQL & ",T263"
                    strSQL = strSQL & ",T264"
                    strSQL = strSQL & ",T265"
                    strSQL = strSQL & ",T266"
                    ' T271 is the 157th T column: column 160, field 161.
                    strSQL = strSQL & ",T271"
                    strSQL = strSQL & ",T272"
                    strSQL = strSQL & ",T273"
                    strSQL = strSQL & ",T274"
                    strSQL = strSQL & ",T275"
                    strSQL = strSQL & ",T276"
                    ' T281 is the 163rd T column: column 166, field 167.
                    strSQL = strSQL & ",T281"
                    strSQL = strSQL & ",T282"
                    strSQL = strSQL & ",T283"
                    strSQL = strSQL & ",T284"
                    strSQL = strSQL & ",T285"
                    strSQL = strSQL & ",T286"
                    ' T291 is the 169th T column: column 172, field 173.
                    strSQL = strSQL & ",T291"
                    strSQL = strSQL & ",T292"
                    strSQL = strSQL & ",T293"
                    strSQL = strSQL & ",T294"
                    strSQL = strSQL & ",T295"
                    strSQL = strSQL & ",T296"
                    ' T301 is the 175th T column: column 178, field 179.
                    strSQL = strSQL & ",T301"
                    strSQL = strSQL & ",T302"
                    strSQL = strSQL & ",T303"
                    strSQL = strSQL & ",T304"
                    strSQL = strSQL & ",T305"
                    strSQL = strSQL & ",T306"
                    ' T311 is the 181st T column: column 184, field 185.
                    strSQL = strSQL & ",T311"
                    strSQL = strSQL & ",T312"
                    strSQL = strSQL & ",T313"
                    strSQL = strSQL & ",T314"
                    strSQL = strSQL & ",T315"
                    strSQL = strSQL & ",T316"
                    ' T324 follows T316 directly here too. As the 187th T column it is column 190
                    ' and takes field 191, which keeps it aligned with the SET list.
                    strSQL = strSQL & ",T324"
                    strSQL = strSQL & ",T325"
                    ' T331 is the 189th T column: column 192, field 193.
                    strSQL = strSQL & ",T331"
                    strSQL = strSQL & ",T332"
                    strSQL = strSQL & ",T333"
                    strSQL = strSQL & ",T334"
                    strSQL = strSQL & ",T335"
                    strSQL = strSQL & ",T336"
                    ' T341 is the 195th T column. The list ends with T346, the 200th, at column
                    ' 203, field 204.
                    strSQL = strSQL & ",T341"
                    strSQL = strSQL & ",T342"
                    strSQL = strSQL & ",T343"
                    strSQL = strSQL & ",T344"
                    strSQL = strSQL & ",T345"
                    strSQL = strSQL & ",T346"

                    ' The last four columns take their values out of file order: SEL from field
                    ' 205, CDATE from 206, NENDO from 0 and TUKI from 1.
                    strSQL = strSQL & ",SEL"
                    ' CDATE is column 205 of 207. It pairs with the value built from field 206.
                    strSQL = strSQL & ",CDATE"
                    ' NENDO is column 206. It pairs with the value built from field 0.
                    strSQL = strSQL & ",NENDO"
                    ' TUKI is column 207, the last. It pairs with the value built from field 1.
                    strSQL = strSQL & ",TUKI"
                    ' The column list is closed here. The value list that follows must supply
                    ' exactly 207 entries in the same order.
                    strSQL = strSQL & ") Values ("

                    ' Values follow the column order above: fields 2 to 4 for the keys, then
                    ' fields 5 to 204 for the T columns.
                    strSQL = strSQL & " " & currentField(2).TrimEnd.Replace("""", "")
                    ' The value list has no comma before its first entry, TCD. Every later entry,
                    ' starting with HCD here, adds its own leading comma, mirroring the column
                    ' list.
                    strSQL = strSQL & "," & currentField(3).TrimEnd.Replace("""", "")
                    ' DIV is the third value. The next entry, field 5, fills T11 as the fourth
                    ' column.
                    strSQL = strSQL & "," & currentField(4).TrimEnd.Replace("""", "")

                    ' Field 5 fills T11, the fourth column. From here to field 204, each value
                    ' takes the field one higher than the one before.
                    strSQL = strSQL & "," & currentField(5).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(6).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(7).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(8).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(9).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(10).TrimEnd.Replace("""", "")
                    ' Field 11 fills T21, the 10th column.
                    strSQL = strSQL & "," & currentField(11).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(12).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(13).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(14).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(15).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(16).TrimEnd.Replace("""", "")
                    ' Field 17 fills T31.
                    strSQL = strSQL & "," & currentField(17).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(18).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(19).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(20).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(21).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(22).TrimEnd.Replace("""", "")
                    ' Field 23 fills T41.
                    strSQL = strSQL & "," & currentField(23).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(24).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(25).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(26).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(27).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(28).TrimEnd.Replace("""", "")
                    ' Field 29 fills T51.
                    strSQL = strSQL & "," & currentField(29).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(30).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(31).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(32).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(33).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(34).TrimEnd.Replace("""", "")
                    ' Field 35 fills T61.
                    strSQL = strSQL & "," & currentField(35).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(36).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(37).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(38).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(39).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(40).TrimEnd.Replace("""", "")
                    ' Field 41 fills T71.
                    strSQL = strSQL & "," & currentField(41).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(42).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(43).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(44).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(45).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(46).TrimEnd.Replace("""", "")
                    ' Field 47 fills T81.
                    strSQL = strSQL & "," & currentField(47).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(48).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(49).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(50).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(51).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(52).TrimEnd.Replace("""", "")
                    ' Field 53 fills T91.
                    strSQL = strSQL & "," & currentField(53).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(54).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(55).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(56).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(57).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(58).TrimEnd.Replace("""", "")
                    ' Field 59 fills T101, the 58th column.
                    strSQL = strSQL & "," & currentField(59).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(60).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(61).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(62).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(63).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(64).TrimEnd.Replace("""", "")
                    ' Field 65 fills T111.
                    strSQL = strSQL & "," & currentField(65).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(66).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(67).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(68).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(69).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(70).TrimEnd.Replace("""", "")
                    ' Field 71 fills T121.
                    strSQL = strSQL & "," & currentField(71).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(72).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(73).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(74).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(75).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(76).TrimEnd.Replace("""", "")
                    ' Field 77 fills T131.
                    strSQL = strSQL & "," & currentField(77).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(78).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(79).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(80).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(81).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(82).TrimEnd.Replace("""", "")
                    ' Field 83 fills T141.
                    strSQL = strSQL & "," & currentField(83).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(84).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(85).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(86).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(87).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(88).TrimEnd.Replace("""", "")
                    ' Field 89 fills T151.
                    strSQL = strSQL & "," & currentField(89).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(90).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(91).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(92).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(93).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(94).TrimEnd.Replace("""", "")
                    ' Field 95 fills T161.
                    strSQL = strSQL & "," & currentField(95).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(96).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(97).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(98).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(99).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(100).TrimEnd.Replace("""", "")
                    ' Field 101 fills T171.
                    strSQL = strSQL & "," & currentField(101).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(102).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(103).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(104).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(105).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(106).TrimEnd.Replace("""", "")
                    ' Field 107 fills T181.
                    strSQL = strSQL & "," & currentField(107).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(108).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(109).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(110).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(111).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(112).TrimEnd.Replace("""", "")
                    ' Field 113 fills T191.
                    strSQL = strSQL & "," & currentField(113).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(114).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(115).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(116).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(117).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(118).TrimEnd.Replace("""", "")
                    ' Field 119 fills T201.
                    strSQL = strSQL & "," & currentField(119).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(120).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(121).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(122).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(123).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(124).TrimEnd.Replace("""", "")
                    ' Field 125 fills T211.
                    strSQL = strSQL & "," & currentField(125).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(126).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(127).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(128).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(129).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(130).TrimEnd.Replace("""", "")
                    ' Field 131 fills T221.
                    strSQL = strSQL & "," & currentField(131).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(132).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(133).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(134).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(135).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(136).TrimEnd.Replace("""", "")
                    ' Field 137 fills T231.
                    strSQL = strSQL & "," & currentField(137).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(138).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(139).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(140).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(141).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(142).TrimEnd.Replace("""", "")
                    ' Field 143 fills T241.
                    strSQL = strSQL & "," & currentField(143).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(144).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(145).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(146).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(147).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(148).TrimEnd.Replace("""", "")
                    ' Field 149 fills T251.
                    strSQL = strSQL & "," & currentField(149).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(150).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(151).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(152).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(153).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(154).TrimEnd.Replace("""", "")
                    ' Field 155 fills T261.
                    strSQL = strSQL & "," & currentField(155).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(156).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(157).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(158).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(159).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(160).TrimEnd.Replace("""", "")
                    ' Field 161 fills T271.
                    strSQL = strSQL & "," & currentField(161).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(162).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(163).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(164).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(165).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(166).TrimEnd.Replace("""", "")
                    ' Field 167 fills T281.
                    strSQL = strSQL & "," & currentField(167).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(168).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(169).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(170).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(171).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(172).TrimEnd.Replace("""", "")
                    ' Field 173 fills T291.
                    strSQL = strSQL & "," & currentField(173).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(174).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(175).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(176).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(177).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(178).TrimEnd.Replace("""", "")
                    ' Field 179 fills T301.
                    strSQL = strSQL & "," & currentField(179).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(180).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(181).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(182).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(183).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(184).TrimEnd.Replace("""", "")
                    ' Field 185 fills T311.
                    strSQL = strSQL & "," & currentField(185).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(186).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(187).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(188).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(189).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(190).TrimEnd.Replace("""", "")
                    ' Field 191 fills T324, the column that follows T316 in the list.
                    strSQL = strSQL & "," & currentField(191).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(192).TrimEnd.Replace("""", "")
                    ' Field 193 fills T331.
                    strSQL = strSQL & "," & currentField(193).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(194).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(195).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(196).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(197).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(198).TrimEnd.Replace("""", "")
                    ' Field 199 fills T341.
                    strSQL = strSQL & "," & currentField(199).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(200).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(201).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(202).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & currentField(203).TrimEnd.Replace("""", "")
                    ' Field 204 fills T346, the 203rd column and the last T value.
                    strSQL = strSQL & "," & currentField(204).TrimEnd.Replace("""", "")

                    ' SEL again comes from field 205, already defaulted to "0" when empty.
                    strSQL = strSQL & "," & currentField(205).TrimEnd.Replace("""", "")
                    ' Field 206 is trimmed and unquoted before the empty test. An empty value
                    ' stores NULL; otherwise it gets the same yyyyMMdd split as in the update.
                    currentField(206) = currentField(206).TrimEnd.Replace("""", "")
                    ' Field 206 was already cleaned before the UPDATE, so this test gives the same
                    ' result the UPDATE's CDATE branch did.
                    If currentField(206).Equals("") Then
                        ' A bare NULL is written for CDATE, the same value the UPDATE would have
                        ' set.
                        strSQL = strSQL & ",NULL"
                    Else
                        ' The same split as in the UPDATE: "12340506" becomes '1234/05/06'.
                        strSQL = strSQL & ",'" & currentField(206).Substring(0, 4) & "/" & currentField(206).Substring(4, 2) & "/" & currentField(206).Substring(6, 2) & "'"
                    End If
                    ' Field 0 was cleaned before the UPDATE, so this repeats the trim on text that
                    ' is already clean.
                    currentField(0) = currentField(0).TrimEnd.Replace("""", "")
                    ' An empty NENDO or TUKI is stored as NULL, the value the update matched.
                    If currentField(0).Equals("") Then
                        ' NULL for NENDO pairs with the NENDO IS NULL test in the UPDATE, so a
                        ' later run with the same empty field finds this record.
                        strSQL = strSQL & ",NULL"
                    Else
                        ' Field 0 gets the same eight-character split used in the UPDATE's NENDO
                        ' condition, so the stored text matches what a later UPDATE compares
                        ' against.
                        strSQL = strSQL & ",'" & currentField(0).Substring(0, 4) & "/" & currentField(0).Substring(4, 2) & "/" & currentField(0).Substring(6, 2) & "'"
                    End If
                    ' Field 1 was cleaned in place before the UPDATE. Repeating the trim leaves
                    ' the same text.
                    currentField(1) = currentField(1).TrimEnd.Replace("""", "")
                    ' An empty field 1 gives NULL, which a later UPDATE matches with TUKI IS NULL.
                    If currentField(1).Equals("") Then
                        ' NULL for TUKI fills the 207th and last column.
                        strSQL = strSQL & ",NULL"
                    Else
                        ' The same 8-character rule applies to field 1. A shorter non-empty value
                        ' throws here and ends the import.
                        strSQL = strSQL & ",'" & currentField(1).Substring(0, 4) & "/" & currentField(1).Substring(4, 2) & "/" & currentField(1).Substring(6, 2) & "'"
                    End If

                    ' The closing parenthesis ends the value list. It must come after TUKI, the
                    ' last column named in the list above.
                    strSQL = strSQL & ")"

                    ' Any exception from the insert ends the import through the Catch. Rows
                    ' written earlier in the same file are not undone by this method.
                    Database.ExecuteSql5(strSQL, -1)

                End If

            End While

            ' Closing here releases the file as soon as the loop ends. The Finally block calls
            ' Close again on this same reader.
            MyReader.Close()

            ' CheckCount grows by ii, which is the number of rows read minus one, including rows
            ' skipped by the numeric check. For example, a file of 5 rows adds 4 to CheckCount,
            ' and a 1-row file adds 0 but still returns True. CheckCount is not reset here, so it
            ' accumulates across calls.
            If ii >= 0 Then
                '******************************
                CheckCount = CheckCount + ii
                '******************************
                ImportFile = True
            End If

        Catch ex As Exception

            ' Any failure is rethrown with the prefix "AKI0020IN " and the original as the inner
            ' exception. This covers a parse error, a date field shorter than 8 characters and a
            ' database error. Rows already written by earlier statements stay written.
            Throw New Exception("AKI0020IN " + ex.Message, ex)

        Finally
            ' This runs on every path: normal end, the early exit for a missing file, and a
            ' rethrown error. The reader is closed whenever it was created, including when an
            ' exception left the loop part-way through the file.
            If MyReader IsNot Nothing Then MyReader.Close()
        End Try

    End Function
End Class
