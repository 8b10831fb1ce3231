' Imports a comma-separated file into the 退職振替 table one record at a time. For each record it
' first issues an UPDATE keyed on the first five fields, then issues an INSERT when that UPDATE
' returns zero or less. ImportFile4 reads the fields with TextFieldParser and copies them into a
' fixed 500-slot array after removing commas, apostrophes and semicolons. It defaults blank amount
' fields to "0" and checks fields 1 to 135 with IsNumericField before any SQL is built. Field
' values are concatenated directly into the UPDATE and INSERT text, so the stripping and the
' numeric check must run first. Any failure stops the import and is rethrown with the prefix
' "AKI0110IN".
Imports System.IO
Imports System.Globalization

Partial Public Class PelneniaTransferCsvExporter

    ''' <summary>
    ''' Returns True only when the file exists and at least one record was processed; a missing or
    ''' empty file returns False and leaves RecordCount untouched. Exceptions from parsing,
    ''' validation, date slicing or Database.ExecuteSql5 escape as a new Exception whose message is
    ''' "AKI0110IN " plus the original message, with the original kept as InnerException. Records
    ''' handled before the failure have already been passed to Database.ExecuteSql5.
    ''' </summary>
    Public Function ImportFile4(ByVal gFILE As String) As Boolean

        Dim strFILE As String
        ' Result flag; it becomes True only after the loop, when cnt shows at least one processed
        ' record.
        Dim e As Boolean = False
        ' Zero-based index of the record being processed; it stays one behind the number of
        ' records completed so far.
        Dim cnt As Integer
        ' Declared outside the Try so that the Finally block can close it, even when a failure
        ' happens inside the loop.
        Dim parser As Microsoft.VisualBasic.FileIO.TextFieldParser = Nothing
        Try

            strFILE = gFILE

            ' 指定したファイルがない場合は中止
            If File.Exists(strFILE) = False Then
                ' Exit Try still runs the Finally block; parser is still Nothing at this point, so
                ' nothing is closed and the function returns False.
                e = False
                Exit Try
            End If

            ' Starts at -1 so that the first completed record makes it 0; after three records it
            ' is 2.
            cnt = -1

            'エンコーディングは必要に応じて指定する
            Dim Enc As System.Text.Encoding = System.Text.Encoding.GetEncoding(932)
            'TextFieldParserオブジェクトを作成
            parser = New Microsoft.VisualBasic.FileIO. _
                TextFieldParser(strFILE, Enc)

            Dim strSQL As String

            strSQL = ""

            '区切り文字はカンマ
            parser.TextFieldType = FileIO.FieldType.Delimited
            ' The parser decodes the file with Windows code page 932 and splits only on commas;
            ' TextFieldParser handles quoted fields, so a comma inside quotes reaches datax as
            ' part of the field value.
            parser.SetDelimiters(",")
            ' One iteration per parsed record; TextFieldParser skips blank lines, so they never
            ' produce an UPDATE or INSERT.
            Do Until parser.EndOfData = True

                ' ReadFields returns fields without their enclosing quotes; a line it cannot parse
                ' raises an exception that ends the whole import through the Catch below.
                Dim datax() As String = parser.ReadFields
                Dim DIMF0() As String

                ' Erase followed by ReDim gives each record a fresh array, so a short record
                ' cannot inherit values left over from a longer previous one.
                Erase DIMF0
                ' ReDim 500 gives indices 0 to 500; the loop fills 0 to 499 and the SQL reads only
                ' 0 to 136, so input fields past the 500th are dropped.
                ReDim DIMF0(500)

                ' Defaulting and validation happen in the same pass, so an invalid field stops the
                ' record before any SQL for it is built or executed.
                For i As Integer = 0 To 500 - 1
                    ' Fields the record does not contain become "", so a record with only 10
                    ' fields still yields a usable index 136.
                    If i <= datax.Length - 1 Then
                        ' Stripping runs after parsing, so a quoted "1,000" becomes 1000 and a
                        ' quoted "it's" becomes its; none of these three characters from a field
                        ' can reach the SQL text.
                        DIMF0(i) = datax(i).Replace(",", "").Replace("'", "").Replace(";", "")
                    Else
                        DIMF0(i) = ""
                    End If
                    ' Indices 5 to 135 feed T11 through T265 and SEL, which are written as bare
                    ' numbers, so a blank there becomes "0" rather than an empty slot in the SQL.
                    ' Fields 0 to 4 and 136 stay blank when empty.
                    If i >= 5 And i <= 136 - 1 Then
                        If DIMF0(i) = "" Then
                            DIMF0(i) = "0"
                        End If
                    End If
                    ' Fields 1 to 135 must be numeric. Field 0 and field 136 are not checked here
                    ' because they are later sliced as eight-character text. Blank fields 1 to 4
                    ' pass, because IsNumericField accepts "".
                    If i >= 1 And i <= 136 - 1 Then
                        If Not IsNumericField(DIMF0(i)) Then
                            ' cnt has not yet been incremented for this record, so cnt + 2 is the
                            ' one-based record number: the first record gives -1 + 2 = 1. The
                            ' column is i + 1, so index 5 is reported as column 6. The Catch below
                            ' rewraps this exception with the AKI0110IN prefix.
                            Throw New FormatException("数値項目が不正です (" & (cnt + 2).ToString() & "行目 " & (i + 1).ToString() & "列目)")
                        End If
                    End If
                Next

                ' Incremented only after the whole record has passed validation.
                cnt = cnt + 1

                strSQL = ""

                ' Every value in this statement is literal SQL text; the numeric columns are
                ' unquoted, which relies on the validation and stripping done above.
                strSQL = strSQL & "UPDATE 退職振替 SET "

                ' Indices 5 to 134 map in order to T11 through T265, 26 groups of five: index 5 +
                ' 5×(g−1) + (k−1) goes to column Tgk. For example, g = 11 and k = 3 give index 57,
                ' which is T113. TrimEnd removes trailing whitespace and Replace drops any double
                ' quotes.
                strSQL = strSQL & " T11 = " & DIMF0(5).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T12 = " & DIMF0(6).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T13 = " & DIMF0(7).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T14 = " & DIMF0(8).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T15 = " & DIMF0(9).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T21 = " & DIMF0(10).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T22 = " & DIMF0(11).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T23 = " & DIMF0(12).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T24 = " & DIMF0(13).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T25 = " & DIMF0(14).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T31 = " & DIMF0(15).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T32 = " & DIMF0(16).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T33 = " & DIMF0(17).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T34 = " & DIMF0(18).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T35 = " & DIMF0(19).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T41 = " & DIMF0(20).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T42 = " & DIMF0(21).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T43 = " & DIMF0(22).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T44 = " & DIMF0(23).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T45 = " & DIMF0(24).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T51 = " & DIMF0(25).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T52 = " & DIMF0(26).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T53 = " & DIMF0(27).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T54 = " & DIMF0(28).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T55 = " & DIMF0(29).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T61 = " & DIMF0(30).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T62 = " & DIMF0(31).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T63 = " & DIMF0(32).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T64 = " & DIMF0(33).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T65 = " & DIMF0(34).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T71 = " & DIMF0(35).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T72 = " & DIMF0(36).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T73 = " & DIMF0(37).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T74 = " & DIMF0(38).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T75 = " & DIMF0(39).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T81 = " & DIMF0(40).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T82 = " & DIMF0(41).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T83 = " & DIMF0(42).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T84 = " & DIMF0(43).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T85 = " & DIMF0(44).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T91 = " & DIMF0(45).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T92 = " & DIMF0(46).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T93 = " & DIMF0(47).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T94 = " & DIMF0(48).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T95 = " & DIMF0(49).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T101 = " & DIMF0(50).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T102 = " & DIMF0(51).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T103 = " & DIMF0(52).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T104 = " & DIMF0(53).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T105 = " & DIMF0(54).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T111 = " & DIMF0(55).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T112 = " & DIMF0(56).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T113 = " & DIMF0(57).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T114 = " & DIMF0(58).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T115 = " & DIMF0(59).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T121 = " & DIMF0(60).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T122 = " & DIMF0(61).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T123 = " & DIMF0(62).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T124 = " & DIMF0(63).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T125 = " & DIMF0(64).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T131 = " & DIMF0(65).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T132 = " & DIMF0(66).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T133 = " & DIMF0(67).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T134 = " & DIMF0(68).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T135 = " & DIMF0(69).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T141 = " & DIMF0(70).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T142 = " & DIMF0(71).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T143 = " & DIMF0(72).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T144 = " & DIMF0(73).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T145 = " & DIMF0(74).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T151 = " & DIMF0(75).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T152 = " & DIMF0(76).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T153 = " & DIMF0(77).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T154 = " & DIMF0(78).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T155 = " & DIMF0(79).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T161 = " & DIMF0(80).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T162 = " & DIMF0(81).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T163 = " & DIMF0(82).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T164 = " & DIMF0(83).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T165 = " & DIMF0(84).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T171 = " & DIMF0(85).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T172 = " & DIMF0(86).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T173 = " & DIMF0(87).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T174 = " & DIMF0(88).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T175 = " & DIMF0(89).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T181 = " & DIMF0(90).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T182 = " & DIMF0(91).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T183 = " & DIMF0(92).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T184 = " & DIMF0(93).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T185 = " & DIMF0(94).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T191 = " & DIMF0(95).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T192 = " & DIMF0(96).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T193 = " & DIMF0(97).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T194 = " & DIMF0(98).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T195 = " & DIMF0(99).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T201 = " & DIMF0(100).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T202 = " & DIMF0(101).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T203 = " & DIMF0(102).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T204 = " & DIMF0(103).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T205 = " & DIMF0(104).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T211 = " & DIMF0(105).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T212 = " & DIMF0(106).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T213 = " & DIMF0(107).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T214 = " & DIMF0(108).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T215 = " & DIMF0(109).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T221 = " & DIMF0(110).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T222 = " & DIMF0(111).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T223 = " & DIMF0(112).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T224 = " & DIMF0(113).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T225 = " & DIMF0(114).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T231 = " & DIMF0(115).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T232 = " & DIMF0(116).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T233 = " & DIMF0(117).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T234 = " & DIMF0(118).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T235 = " & DIMF0(119).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T241 = " & DIMF0(120).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T242 = " & DIMF0(121).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T243 = " & DIMF0(122).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T244 = " & DIMF0(123).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T245 = " & DIMF0(124).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T251 = " & DIMF0(125).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T252 = " & DIMF0(126).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T253 = " & DIMF0(127).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T254 = " & DIMF0(128).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T255 = " & DIMF0(129).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T261 = " & DIMF0(130).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T262 = " & DIMF0(131).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T263 = " & DIMF0(132).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T264 = " & DIMF0(133).TrimEnd.Replace("""", "")
                strSQL = strSQL & ",T265 = " & DIMF0(134).TrimEnd.Replace("""", "")
                ' Index 135, the slot after the 130 T columns, is written to SEL.
                strSQL = strSQL & ",SEL  = " & DIMF0(135).TrimEnd.Replace("""", "")
                ' The normalised value is written back into the array, so the INSERT branch below
                ' works from the same text.
                DIMF0(136) = DIMF0(136).TrimEnd.Replace("""", "")
                ' An empty field 136 sets CDATE to SQL NULL; any other value goes through the date
                ' slicing below.
                If DIMF0(136).Equals("") Then
                    strSQL = strSQL & ",CDATE = NULL"
                Else
                    ' A non-empty field 136 must hold at least eight characters, read as four, two
                    ' and two; "12345678" becomes '1234/56/78'. Characters after the eighth are
                    ' ignored. Shorter text makes Substring throw, which aborts the whole import.
                    strSQL = strSQL & ",CDATE = '" & DIMF0(136).Substring(0, 4) & "/" & DIMF0(136).Substring(4, 2) & "/" & DIMF0(136).Substring(6, 2) & "'"
                End If

                ' The record key is field 0, sliced into the same four-two-two quoted text,
                ' together with fields 1 to 4. Field 0 must also be at least eight characters
                ' long, or Substring throws.
                strSQL = strSQL & " WHERE NENDO = '" & DIMF0(0).Substring(0, 4) & "/" & DIMF0(0).Substring(4, 2) & "/" & DIMF0(0).Substring(6, 2) & "'"
                ' TCD, HCD, KBN and DIV are compared as unquoted values from fields 1 to 4, the
                ' same values that the INSERT branch stores.
                strSQL = strSQL & "   AND TCD   = " & DIMF0(1).TrimEnd.Replace("""", "")
                strSQL = strSQL & "   AND HCD   = " & DIMF0(2).TrimEnd.Replace("""", "")
                strSQL = strSQL & "   AND KBN   = " & DIMF0(3).TrimEnd.Replace("""", "")
                strSQL = strSQL & "   AND DIV   = " & DIMF0(4).TrimEnd.Replace("""", "")

                ' A result of zero or less from the UPDATE sends the record to the INSERT branch;
                ' any positive result skips the INSERT for this record.
                If Database.ExecuteSql5(strSQL, -1) <= 0 Then

                    strSQL = ""

                    ' The column list and the value list below must stay in the same order: five
                    ' key columns, T11 to T265, SEL and CDATE, 137 in all, matching array indices
                    ' 0 to 136.
                    strSQL = strSQL & "INSERT INTO 退職振替( "

                    strSQL = strSQL & " NENDO"
                    strSQL = strSQL & ",TCD"
                    strSQL = strSQL & ",HCD"
                    strSQL = strSQL & ",KBN"
                    strSQL = strSQL & ",DIV"
                    strSQL = strSQL & ",T11"
                    strSQL = strSQL & ",T12"
                    strSQL = strSQL & ",T13"
                    strSQL = strSQL & ",T14"
                    strSQL = strSQL & ",T15"
                    strSQL = strSQL & ",T21"
                    strSQL = strSQL & ",T22"
                    strSQL = strSQL & ",T23"
                    strSQL = strSQL & ",T24"
                    strSQL = strSQL & ",T25"
                    strSQL = strSQL & ",T31"
                    strSQL = strSQL & ",T32"
                    strSQL = strSQL & ",T33"
                    strSQL = strSQL & ",T34"
                    strSQL = strSQL & ",T35"
                    strSQL = strSQL & ",T41"
                    strSQL = strSQL & ",T42"
                    strSQL = strSQL & ",T43"
                    strSQL = strSQL & ",T44"
                    strSQL = strSQL & ",T45"
                    strSQL = strSQL & ",T51"
                    strSQL = strSQL & ",T52"
                    strSQL = strSQL & ",T53"
                    strSQL = strSQL & ",T54"
                    strSQL = strSQL & ",T55"
                    strSQL = strSQL & ",T61"
                    strSQL = strSQL & ",T62"
                    strSQL = strSQL & ",T63"
                    strSQL = strSQL & ",T64"
                    strSQL = strSQL & ",T65"
                    strSQL = strSQL & ",T71"
                    strSQL = strSQL & ",T72"
                    strSQL = strSQL & ",T73"
                    strSQL = strSQL & ",T74"
                    strSQL = strSQL & ",T75"
                    strSQL = strSQL & ",T81"
                    strSQL = strSQL & ",T82"
                    strSQL = strSQL & ",T83"
                    strSQL = strSQL & ",T84"
                    strSQL = strSQL & ",T85"
                    strSQL = strSQL & ",T91"
                    strSQL = strSQL & ",T92"
                    strSQL = strSQL & ",T93"
                    strSQL = strSQL & ",T94"
                    strSQL = strSQL & ",T95"
                    strSQL = strSQL & ",T101"
                    strSQL = strSQL & ",T102"
                    strSQL = strSQL & ",T103"
                    strSQL = strSQL & ",T104"
                    strSQL = strSQL & ",T105"
                    strSQL = strSQL & ",T111"
                    strSQL = strSQL & ",T112"
                    strSQL = strSQL & ",T113"
                    strSQL = strSQL & ",T114"
                    strSQL = strSQL & ",T115"
                    strSQL = strSQL & ",T121"
                    strSQL = strSQL & ",T122"
                    strSQL = strSQL & ",T123"
                    strSQL = strSQL & ",T124"
                    strSQL = strSQL & ",T125"
                    strSQL = strSQL & ",T131"
                    strSQL = strSQL & ",T132"
                    strSQL = strSQL & ",T133"
                    strSQL = strSQL & ",T134"
                    strSQL = strSQL & ",T135"
                    strSQL = strSQL & ",T141"
                    strSQL = strSQL & ",T142"
                    strSQL = strSQL & ",T143"
                    strSQL = strSQL & ",T144"
                    strSQL = strSQL & ",T145"
                    strSQL = strSQL & ",T151"
                    strSQL = strSQL & ",T152"
                    strSQL = strSQL & ",T153"
                    strSQL = strSQL & ",T154"
                    strSQL = strSQL & ",T155"
                    strSQL = strSQL & ",T161"
                    strSQL = strSQL & ",T162"
                    strSQL = strSQL & ",T163"
                    strSQL = strSQL & ",T164"
                    strSQL = strSQL & ",T165"
                    strSQL = strSQL & ",T171"
                    strSQL = strSQL & ",T172"
                    strSQL = strSQL & ",T173"
                    strSQL = strSQL & ",T174"
                    strSQL = strSQL & ",T175"
                    strSQL = strSQL & ",T181"
                    strSQL = strSQL & ",T182"
                    strSQL = strSQL & ",T183"
                    strSQL = strSQL & ",T184"
                    strSQL = strSQL & ",T185"
                    strSQL = strSQL & ",T191"
                    strSQL = strSQL & ",T192"
                    strSQL = strSQL & ",T193"
                    strSQL = strSQL & ",T194"
                    strSQL = strSQL & ",T195"
                    strSQL = strSQL & ",T201"
                    strSQL = strSQL & ",T202"
                    strSQL = strSQL & ",T203"
                    strSQL = strSQL & ",T204"
                    strSQL = strSQL & ",T205"
                    strSQL = strSQL & ",T211"
                    strSQL = strSQL & ",T212"
                    strSQL = strSQL & ",T213"
                    strSQL = strSQL & ",T214"
                    strSQL = strSQL & ",T215"
                    strSQL = strSQL & ",T221"
                    strSQL = strSQL & ",T222"
                    strSQL = strSQL & ",T223"
                    strSQL = strSQL & ",T224"
                    strSQL = strSQL & ",T225"
                    strSQL = strSQL & ",T231"
                    strSQL = strSQL & ",T232"
                    strSQL = strSQL & ",T233"
                    strSQL = strSQL & ",T234"
                    strSQL = strSQL & ",T235"
                    strSQL = strSQL & ",T241"
                    strSQL = strSQL & ",T242"
                    strSQL = strSQL & ",T243"
                    strSQL = strSQL & ",T244"
                    strSQL = strSQL & ",T245"
                    strSQL = strSQL & ",T251"
                    strSQL = strSQL & ",T252"
                    strSQL = strSQL & ",T253"
                    strSQL = strSQL & ",T254"
                    strSQL = strSQL & ",T255"
                    strSQL = strSQL & ",T261"
                    strSQL = strSQL & ",T262"
                    strSQL = strSQL & ",T263"
                    strSQL = strSQL & ",T264"
                    strSQL = strSQL & ",T265"
                    strSQL = strSQL & ",SEL"
                    strSQL = strSQL & ",CDATE"
                    strSQL = strSQL & ") Values ("
                    ' Field 0 is trimmed, stripped of double quotes and written back before it is
                    ' sliced into the quoted four-two-two text for NENDO.
                    DIMF0(0) = DIMF0(0).TrimEnd.Replace("""", "")
                    strSQL = strSQL & " '" & DIMF0(0).Substring(0, 4) & "/" & DIMF0(0).Substring(4, 2) & "/" & DIMF0(0).Substring(6, 2) & "'"
                    ' Values for indices 1 to 135 follow in index order. Adding or removing one
                    ' here without the matching column above shifts every later value into the
                    ' wrong column.
                    strSQL = strSQL & "," & DIMF0(1).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(2).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(3).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(4).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(5).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(6).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(7).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(8).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(9).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(10).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(11).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(12).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(13).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(14).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(15).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(16).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(17).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(18).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(19).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(20).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(21).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(22).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(23).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(24).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(25).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(26).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(27).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(28).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(29).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(30).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(31).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(32).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(33).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(34).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(35).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(36).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(37).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(38).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(39).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(40).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(41).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(42).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(43).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(44).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(45).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(46).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(47).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(48).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(49).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(50).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(51).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(52).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(53).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(54).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(55).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(56).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(57).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(58).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(59).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(60).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(61).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(62).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(63).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(64).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(65).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(66).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(67).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(68).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(69).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(70).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(71).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(72).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(73).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(74).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(75).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(76).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(77).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(78).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(79).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(80).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(81).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(82).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(83).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(84).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(85).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(86).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(87).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(88).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(89).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(90).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(91).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(92).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(93).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(94).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(95).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(96).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(97).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(98).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(99).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(100).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(101).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(102).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(103).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(104).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(105).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(106).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(107).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(108).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(109).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(110).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(111).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(112).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(113).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(114).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(115).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(116).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(117).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(118).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(119).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(120).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(121).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(122).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(123).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(124).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(125).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(126).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(127).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(128).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(129).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(130).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(131).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(132).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(133).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(134).TrimEnd.Replace("""", "")
                    strSQL = strSQL & "," & DIMF0(135).TrimEnd.Replace("""", "")
                    ' DIMF0(136) was already normalised before the UPDATE, so repeating it here
                    ' leaves the value unchanged.
                    DIMF0(136) = DIMF0(136).TrimEnd.Replace("""", "")
                    ' An empty field 136 inserts NULL for CDATE, the same as in the UPDATE branch.
                    If DIMF0(136).Equals("") Then
                        strSQL = strSQL & ",NULL"
                    Else
                        ' Same eight-character slicing as the UPDATE branch; shorter non-empty
                        ' text throws here as well.
                        strSQL = strSQL & ",'" & DIMF0(136).Substring(0, 4) & "/" & DIMF0(136).Substring(4, 2) & "/" & DIMF0(136).Substring(6, 2) & "'"
                    End If
                    strSQL = strSQL & ")"


                    ' The INSERT's return value is ignored; only an exception from this call stops
                    ' the loop.
                    Database.ExecuteSql5(strSQL, -1)

                End If
            Loop

            ' Closed here on normal completion; the Finally block also closes it, which covers the
            ' paths that leave the loop early.
            parser.Close()

            ' cnt stays -1 when the file contains no records, so an empty file returns False. For
            ' n records RecordCount receives n − 1; five records give 4.
            If cnt >= 0 Then
                RecordCount = cnt
                e = True
            End If


        Catch ex As Exception
            ' Every exception is rewrapped here, including the FormatException raised for a bad
            ' numeric field. Callers therefore see a plain Exception and must read InnerException
            ' to get the original type.
            Throw New Exception("AKI0110IN " & ex.Message, ex)
        Finally
            ' Runs on every path, including Exit Try and any exception thrown inside the loop.
            If parser IsNot Nothing Then parser.Close()
        End Try

        ' Returns False for a missing file or a file with no records; when an exception is thrown,
        ' this return is never reached.
        Return e
    End Function

    ''' <summary>
    ''' Accepts text that is empty once trailing whitespace and double quotes are removed. Otherwise
    ''' it accepts text that Double.TryParse reads under NumberStyles.Float with the invariant
    ''' culture. That style allows surrounding whitespace, a leading sign, a decimal point and an
    ''' exponent, but no thousands separators. So "-12.5", "1e3" and " 7" pass, while "1 000" and
    ''' "12a" fail. The invariant culture fixes "." as the decimal separator; ImportFile4 has
    ''' already removed commas, so "1,5" arrives here as 15.
    ''' </summary>
    Private Shared Function IsNumericField(ByVal value As String) As Boolean
        Dim text As String = value.TrimEnd.Replace("""", "")
        ' A blank field counts as numeric; for indices 5 to 135 the caller has already replaced
        ' blanks with "0" before this check.
        If text = "" Then
            Return True
        End If
        Dim parsed As Double
        ' The parsed number is discarded; only whether parsing succeeded matters to the caller.
        Return Double.TryParse(text, NumberStyles.Float, CultureInfo.InvariantCulture, parsed)
    End Function

End Class
