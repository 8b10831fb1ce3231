' Reads a comma-delimited file row by row and writes each row into the 秋田療養費 table through
' Database.ExecuteSql5. Each row first becomes an UPDATE keyed on TCD, HCD, DIV, NENDO and TUKI,
' and then an INSERT of the same values when that update reports nothing. Before either statement
' is built, every field is copied into a fixed string array, stripped of characters that would
' disturb the SQL text, defaulted and checked as a number, so a bad row stops the import before
' any SQL for it is sent. Fields 0, 1 and 112 are eight-character date strings rebuilt as
' slash-separated literals, or NULL when blank. Any failure is rethrown with a fixed prefix, and
' the parser is closed on every path.
Option Strict Off
Option Explicit On
Imports System.Data.Odbc

Partial Public Class PelneniaTransferCsvExporter

    ''' <summary>
    ''' 秋田県療養費データテーブル
    ''' </summary>
    Public Function ImportFile2(ByVal gFILE As String) As Boolean
        ' Imports one Shift-JIS CSV into 秋田療養費. Each row updates the record matched by TCD, HCD,
        ' DIV, NENDO and TUKI (a blank one matching NULL), or is inserted when the update reports nothing.
        ' Returns True only when the file exists and held at least one row.
        ImportFile2 = False

        ' Declared outside the Try so the Finally block can close it. It is still Nothing when the
        ' file is missing, and the Finally block's check allows for that.
        Dim MyReader As Microsoft.VisualBasic.FileIO.TextFieldParser = Nothing
        Try
            ' A missing file is not an error here: the function returns False without throwing, so
            ' callers must test the result rather than rely on the Catch. Exit Function from
            ' inside the Try still runs the Finally block.
            If Not System.IO.File.Exists(gFILE) Then
                ImportFile2 = False
                Exit Function
            End If

            Dim LRECCNT As Integer
            ' Starting at -1 and adding one per validated row leaves n - 1 after n rows, and -1
            ' for a file with no rows. The test after the loop uses that -1 to tell an empty file
            ' from a processed one. Example: three rows leave it at 2.
            LRECCNT = -1
            ' Code page 932 is Shift-JIS. A file saved in another encoding still splits on commas,
            ' but its text fields are decoded wrongly.
            Dim shiftJIS As System.Text.Encoding = System.Text.Encoding.GetEncoding(932)
            MyReader = New Microsoft.VisualBasic.FileIO.TextFieldParser(gFILE, shiftJIS)

            Dim strSQL As String
            strSQL = ""

            ' Fields are split on commas only. TextFieldParser's default HasFieldsEnclosedInQuotes
            ' is True, so a field wrapped in double quotes may itself hold commas. The scrubbing
            ' step below removes those commas anyway.
            MyReader.TextFieldType = FileIO.FieldType.Delimited
            MyReader.SetDelimiters(",")

            Do Until MyReader.EndOfData

                Dim currentRow As String()
                ' ReadFields throws MalformedLineException on a line it cannot split, such as one
                ' with an unclosed quote. That ends the whole import through the Catch.
                currentRow = MyReader.ReadFields

                ' Declaring Tstr(500) gives 501 elements, indexes 0 to 500. The loop fills 0 to
                ' 499 and the rest of the method reads only 0 to 112. A line with extra fields has
                ' them ignored, and one with too few has the missing fields treated as blank. The
                ' array is created anew for each row, so no value carries over from the previous
                ' line.
                Dim Tstr(500) As String
                ' The same counter serves the fill loop and the validation loop below.
                Dim ix As Integer


                For ix = 0 To 499

                    If ix <= currentRow.Length - 1 Then
                        ' Commas, apostrophes and semicolons are removed from every field, numeric
                        ' or not, because each value is spliced directly into the SQL text, and an
                        ' apostrophe would end a quoted date literal early. A side effect is that
                        ' a numeric field written as "1,234" becomes "1234" before it is checked.
                        Tstr(ix) = currentRow(ix).Replace(",", "").Replace("'", "").Replace(";", "")
                    Else
                        Tstr(ix) = ""
                    End If

                    '項目の数値以降に空白の場合は"0"にする
                    If ix >= 5 And ix <= 111 And Tstr(ix) = "" Then
                        ' Only indexes 5 to 111, which map to RK11 through SEL, get this default.
                        ' The key fields at 2 to 4 do not, so a blank TCD, HCD or DIV stays empty
                        ' and fails the numeric check below.
                        Tstr(ix) = "0"
                    End If

                Next

                '数値項目(TCD～SEL)は数値であること
                Dim numValue As Decimal
                ' Each value is checked in the same trimmed, unquoted form that is later
                ' concatenated into the SQL. NumberStyles.Float with the invariant culture accepts
                ' surrounding white space, a leading sign, a decimal point and an exponent, but no
                ' thousands separators or inner spaces. So "-1.5e3" passes and reaches the SQL
                ' unchanged as that text, while "1 000" fails. Fields 0, 1 and 112 lie outside
                ' this range and are never checked as numbers.
                For ix = 2 To 111
                    If Not Decimal.TryParse(Tstr(ix).TrimEnd.Replace("""", ""), Globalization.NumberStyles.Float, _
                            Globalization.CultureInfo.InvariantCulture, numValue) Then
                        ' The message gives the zero-based array index of the failing field, and
                        ' the Catch wraps it before it reaches the caller. Because this check
                        ' comes before the counter increment and before any SQL is built, the
                        ' failing row is neither counted nor written. Rows before it have already
                        ' been sent to ExecuteSql5.
                        Throw New FormatException("数値項目が不正です。項目位置=" & ix.ToString())
                    End If
                Next

                LRECCNT = LRECCNT + 1

                ' The statement is rebuilt from empty for every row, so nothing from the previous
                ' row's UPDATE or INSERT remains.
                strSQL = ""

                ' The SET list maps fixed array positions to columns: index 5 is RK11, each later
                ' index is the next RK column in turn, index 110 is RK301 and index 111 is SEL.
                ' The INSERT branch uses the same positions, so adding or moving a column means
                ' changing both statements in step.
                strSQL += "UPDATE 秋田療養費 SET "

                ' Numeric values go in unquoted, exactly as their validated text, so the database
                ' parses them itself.
                strSQL += " RK11  = " & Tstr(5).TrimEnd.Replace("""", "")
                strSQL += ",RK12  = " & Tstr(6).TrimEnd.Replace("""", "")
                strSQL += ",RK13  = " & Tstr(7).TrimEnd.Replace("""", "")
                strSQL += ",RK14  = " & Tstr(8).TrimEnd.Replace("""", "")
                strSQL += ",RK15  = " & Tstr(9).TrimEnd.Replace("""", "")
                strSQL += ",RK21  = " & Tstr(10).TrimEnd.Replace("""", "")
                strSQL += ",RK22  = " & Tstr(11).TrimEnd.Replace("""", "")
                strSQL += ",RK23  = " & Tstr(12).TrimEnd.Replace("""", "")
                strSQL += ",RK24  = " & Tstr(13).TrimEnd.Replace("""", "")
                strSQL += ",RK25  = " & Tstr(14).TrimEnd.Replace("""", "")
                strSQL += ",RK31  = " & Tstr(15).TrimEnd.Replace("""", "")
                strSQL += ",RK32  = " & Tstr(16).TrimEnd.Replace("""", "")
                strSQL += ",RK33  = " & Tstr(17).TrimEnd.Replace("""", "")
                strSQL += ",RK34  = " & Tstr(18).TrimEnd.Replace("""", "")
                strSQL += ",RK35  = " & Tstr(19).TrimEnd.Replace("""", "")
                strSQL += ",RK41  = " & Tstr(20).TrimEnd.Replace("""", "")
                strSQL += ",RK42  = " & Tstr(21).TrimEnd.Replace("""", "")
                strSQL += ",RK43  = " & Tstr(22).TrimEnd.Replace("""", "")
                strSQL += ",RK44  = " & Tstr(23).TrimEnd.Replace("""", "")
                strSQL += ",RK45  = " & Tstr(24).TrimEnd.Replace("""", "")
                strSQL += ",RK51  = " & Tstr(25).TrimEnd.Replace("""", "")
                strSQL += ",RK52  = " & Tstr(26).TrimEnd.Replace("""", "")
                strSQL += ",RK53  = " & Tstr(27).TrimEnd.Replace("""", "")
                strSQL += ",RK54  = " & Tstr(28).TrimEnd.Replace("""", "")
                strSQL += ",RK55  = " & Tstr(29).TrimEnd.Replace("""", "")
                strSQL += ",RK61  = " & Tstr(30).TrimEnd.Replace("""", "")
                strSQL += ",RK62  = " & Tstr(31).TrimEnd.Replace("""", "")
                strSQL += ",RK63  = " & Tstr(32).TrimEnd.Replace("""", "")
                strSQL += ",RK64  = " & Tstr(33).TrimEnd.Replace("""", "")
                strSQL += ",RK65  = " & Tstr(34).TrimEnd.Replace("""", "")
                strSQL += ",RK71  = " & Tstr(35).TrimEnd.Replace("""", "")
                strSQL += ",RK72  = " & Tstr(36).TrimEnd.Replace("""", "")
                strSQL += ",RK73  = " & Tstr(37).TrimEnd.Replace("""", "")
                strSQL += ",RK74  = " & Tstr(38).TrimEnd.Replace("""", "")
                strSQL += ",RK75  = " & Tstr(39).TrimEnd.Replace("""", "")
                strSQL += ",RK111 = " & Tstr(40).TrimEnd.Replace("""", "")
                strSQL += ",RK112 = " & Tstr(41).TrimEnd.Replace("""", "")
                strSQL += ",RK113 = " & Tstr(42).TrimEnd.Replace("""", "")
                strSQL += ",RK114 = " & Tstr(43).TrimEnd.Replace("""", "")
                strSQL += ",RK115 = " & Tstr(44).TrimEnd.Replace("""", "")
                strSQL += ",RK121 = " & Tstr(45).TrimEnd.Replace("""", "")
                strSQL += ",RK122 = " & Tstr(46).TrimEnd.Replace("""", "")
                strSQL += ",RK123 = " & Tstr(47).TrimEnd.Replace("""", "")
                strSQL += ",RK124 = " & Tstr(48).TrimEnd.Replace("""", "")
                strSQL += ",RK125 = " & Tstr(49).TrimEnd.Replace("""", "")
                strSQL += ",RK131 = " & Tstr(50).TrimEnd.Replace("""", "")
                strSQL += ",RK132 = " & Tstr(51).TrimEnd.Replace("""", "")
                strSQL += ",RK133 = " & Tstr(52).TrimEnd.Replace("""", "")
                strSQL += ",RK134 = " & Tstr(53).TrimEnd.Replace("""", "")
                strSQL += ",RK135 = " & Tstr(54).TrimEnd.Replace("""", "")
                strSQL += ",RK141 = " & Tstr(55).TrimEnd.Replace("""", "")
                strSQL += ",RK142 = " & Tstr(56).TrimEnd.Replace("""", "")
                strSQL += ",RK143 = " & Tstr(57).TrimEnd.Replace("""", "")
                strSQL += ",RK144 = " & Tstr(58).TrimEnd.Replace("""", "")
                strSQL += ",RK145 = " & Tstr(59).TrimEnd.Replace("""", "")
                strSQL += ",RK151 = " & Tstr(60).TrimEnd.Replace("""", "")
                strSQL += ",RK152 = " & Tstr(61).TrimEnd.Replace("""", "")
                strSQL += ",RK153 = " & Tstr(62).TrimEnd.Replace("""", "")
                strSQL += ",RK154 = " & Tstr(63).TrimEnd.Replace("""", "")
                strSQL += ",RK155 = " & Tstr(64).TrimEnd.Replace("""", "")
                strSQL += ",RK161 = " & Tstr(65).TrimEnd.Replace("""", "")
                strSQL += ",RK162 = " & Tstr(66).TrimEnd.Replace("""", "")
                strSQL += ",RK163 = " & Tstr(67).TrimEnd.Replace("""", "")
                strSQL += ",RK164 = " & Tstr(68).TrimEnd.Replace("""", "")
                strSQL += ",RK165 = " & Tstr(69).TrimEnd.Replace("""", "")
                strSQL += ",RK171 = " & Tstr(70).TrimEnd.Replace("""", "")
                strSQL += ",RK172 = " & Tstr(71).TrimEnd.Replace("""", "")
                strSQL += ",RK173 = " & Tstr(72).TrimEnd.Replace("""", "")
                strSQL += ",RK174 = " & Tstr(73).TrimEnd.Replace("""", "")
                strSQL += ",RK175 = " & Tstr(74).TrimEnd.Replace("""", "")
                strSQL += ",RK211 = " & Tstr(75).TrimEnd.Replace("""", "")
                strSQL += ",RK212 = " & Tstr(76).TrimEnd.Replace("""", "")
                strSQL += ",RK213 = " & Tstr(77).TrimEnd.Replace("""", "")
                strSQL += ",RK214 = " & Tstr(78).TrimEnd.Replace("""", "")
                strSQL += ",RK215 = " & Tstr(79).TrimEnd.Replace("""", "")
                strSQL += ",RK221 = " & Tstr(80).TrimEnd.Replace("""", "")
                strSQL += ",RK222 = " & Tstr(81).TrimEnd.Replace("""", "")
                strSQL += ",RK223 = " & Tstr(82).TrimEnd.Replace("""", "")
                strSQL += ",RK224 = " & Tstr(83).TrimEnd.Replace("""", "")
                strSQL += ",RK225 = " & Tstr(84).TrimEnd.Replace("""", "")
                strSQL += ",RK231 = " & Tstr(85).TrimEnd.Replace("""", "")
                strSQL += ",RK232 = " & Tstr(86).TrimEnd.Replace("""", "")
                strSQL += ",RK233 = " & Tstr(87).TrimEnd.Replace("""", "")
                strSQL += ",RK234 = " & Tstr(88).TrimEnd.Replace("""", "")
                strSQL += ",RK235 = " & Tstr(89).TrimEnd.Replace("""", "")
                strSQL += ",RK241 = " & Tstr(90).TrimEnd.Replace("""", "")
                strSQL += ",RK242 = " & Tstr(91).TrimEnd.Replace("""", "")
                strSQL += ",RK243 = " & Tstr(92).TrimEnd.Replace("""", "")
                strSQL += ",RK244 = " & Tstr(93).TrimEnd.Replace("""", "")
                strSQL += ",RK245 = " & Tstr(94).TrimEnd.Replace("""", "")
                strSQL += ",RK251 = " & Tstr(95).TrimEnd.Replace("""", "")
                strSQL += ",RK252 = " & Tstr(96).TrimEnd.Replace("""", "")
                strSQL += ",RK253 = " & Tstr(97).TrimEnd.Replace("""", "")
                strSQL += ",RK254 = " & Tstr(98).TrimEnd.Replace("""", "")
                strSQL += ",RK255 = " & Tstr(99).TrimEnd.Replace("""", "")
                strSQL += ",RK261 = " & Tstr(100).TrimEnd.Replace("""", "")
                strSQL += ",RK262 = " & Tstr(101).TrimEnd.Replace("""", "")
                strSQL += ",RK263 = " & Tstr(102).TrimEnd.Replace("""", "")
                strSQL += ",RK264 = " & Tstr(103).TrimEnd.Replace("""", "")
                strSQL += ",RK265 = " & Tstr(104).TrimEnd.Replace("""", "")
                strSQL += ",RK271 = " & Tstr(105).TrimEnd.Replace("""", "")
                strSQL += ",RK272 = " & Tstr(106).TrimEnd.Replace("""", "")
                strSQL += ",RK273 = " & Tstr(107).TrimEnd.Replace("""", "")
                strSQL += ",RK274 = " & Tstr(108).TrimEnd.Replace("""", "")
                strSQL += ",RK275 = " & Tstr(109).TrimEnd.Replace("""", "")
                strSQL += ",RK301 = " & Tstr(110).TrimEnd.Replace("""", "")
                strSQL += ",SEL   = " & Tstr(111).TrimEnd.Replace("""", "")

                ' Tstr(112) is overwritten with its trimmed, unquoted form before use. A blank
                ' CDATE gives NULL. Otherwise the first eight characters are taken as four, two
                ' and two: "12345678" becomes '1234/56/78'. Any characters after the eighth are
                ' dropped. A non-blank value shorter than eight characters makes Substring throw
                ' ArgumentOutOfRangeException, which the Catch wraps.
                Tstr(112) = Tstr(112).TrimEnd.Replace("""", "")
                If Tstr(112).Equals("") Then
                    strSQL += ",CDATE = NULL"
                Else
                    strSQL += ",CDATE = '" & Tstr(112).Substring(0, 4) & "/" & Tstr(112).Substring(4, 2) & "/" _
                        & Tstr(112).Substring(6, 2) & "'"
                End If

                ' TCD, HCD and DIV are compared as bare numbers, and NENDO and TUKI follow.
                ' Together these five form the key that decides whether the row is new and must be
                ' inserted.
                strSQL += " WHERE TCD   = " & Tstr(2).TrimEnd.Replace("""", "")
                strSQL += "   AND HCD   = " & Tstr(3).TrimEnd.Replace("""", "")
                strSQL += "   AND DIV   = " & Tstr(4).TrimEnd.Replace("""", "")

                Tstr(0) = Tstr(0).TrimEnd.Replace("""", "")
                ' A blank NENDO matches only records whose NENDO is NULL, which is what the
                ' insert below stores for it.
                If Not Tstr(0).Equals("") Then
                    ' NENDO follows the same eight-character rule as CDATE, so a non-blank value
                    ' shorter than eight characters throws before any SQL for this row runs.
                    strSQL += "  AND NENDO  = '" & Tstr(0).Substring(0, 4) & "/" & Tstr(0).Substring(4, 2) & "/" _
                        & Tstr(0).Substring(6, 2) & "'"
                Else
                    strSQL += "  AND NENDO IS NULL"
                End If
                Tstr(1) = Tstr(1).TrimEnd.Replace("""", "")
                ' Same rule for TUKI. Blank means NULL on update and on insert.
                If Not Tstr(1).Equals("") Then
                    ' TUKI is rebuilt from its first eight characters in the same four, two, two
                    ' split.
                    strSQL += "  AND TUKI  = '" & Tstr(1).Substring(0, 4) & "/" & Tstr(1).Substring(4, 2) & "/" _
                        & Tstr(1).Substring(6, 2) & "'"
                Else
                    strSQL += "  AND TUKI IS NULL"
                End If

                Dim cnt As Long
                ' The result of ExecuteSql5 chooses between the update and the insert. The same
                ' second argument, -1, is passed unchanged to both calls.
                cnt = Database.ExecuteSql5(strSQL, -1)

                ' Any result of zero or less leads to the INSERT. A positive result skips it,
                ' whether one matching record or several were touched.
                If cnt <= 0 Then
                    '更新かけて変更なし、そのデータがない場合はINSERT

                    strSQL = ""

                    ' The column order here must match the value order below: TCD, HCD and DIV
                    ' come from indexes 2 to 4, the RK columns and SEL from 5 to 111, then CDATE,
                    ' NENDO and TUKI from 112, 0 and 1. In the file the NENDO and TUKI fields come
                    ' first, but here they come last.
                    strSQL += "INSERT INTO 秋田療養費( "
                    strSQL += " TCD"
                    strSQL += ",HCD"
                    strSQL += ",DIV"
                    strSQL += ",RK11"
                    strSQL += ",RK12"
                    strSQL += ",RK13"
                    strSQL += ",RK14"
                    strSQL += ",RK15"
                    strSQL += ",RK21"
                    strSQL += ",RK22"
                    strSQL += ",RK23"
                    strSQL += ",RK24"
                    strSQL += ",RK25"
                    strSQL += ",RK31"
                    strSQL += ",RK32"
                    strSQL += ",RK33"
                    strSQL += ",RK34"
                    strSQL += ",RK35"
                    strSQL += ",RK41"
                    strSQL += ",RK42"
                    strSQL += ",RK43"
                    strSQL += ",RK44"
                    strSQL += ",RK45"
                    strSQL += ",RK51"
                    strSQL += ",RK52"
                    strSQL += ",RK53"
                    strSQL += ",RK54"
                    strSQL += ",RK55"
                    strSQL += ",RK61"
                    strSQL += ",RK62"
                    strSQL += ",RK63"
                    strSQL += ",RK64"
                    strSQL += ",RK65"
                    strSQL += ",RK71"
                    strSQL += ",RK72"
                    strSQL += ",RK73"
                    strSQL += ",RK74"
                    strSQL += ",RK75"
                    strSQL += ",RK111"
                    strSQL += ",RK112"
                    strSQL += ",RK113"
                    strSQL += ",RK114"
                    strSQL += ",RK115"
                    strSQL += ",RK121"
                    strSQL += ",RK122"
                    strSQL += ",RK123"
                    strSQL += ",RK124"
                    strSQL += ",RK125"
                    strSQL += ",RK131"
                    strSQL += ",RK132"
                    strSQL += ",RK133"
                    strSQL += ",RK134"
                    strSQL += ",RK135"
                    strSQL += ",RK141"
                    strSQL += ",RK142"
                    strSQL += ",RK143"
                    strSQL += ",RK144"
                    strSQL += ",RK145"
                    strSQL += ",RK151"
                    strSQL += ",RK152"
                    strSQL += ",RK153"
                    strSQL += ",RK154"
                    strSQL += ",RK155"
                    strSQL += ",RK161"
                    strSQL += ",RK162"
                    strSQL += ",RK163"
                    strSQL += ",RK164"
                    strSQL += ",RK165"
                    strSQL += ",RK171"
                    strSQL += ",RK172"
                    strSQL += ",RK173"
                    strSQL += ",RK174"
                    strSQL += ",RK175"
                    strSQL += ",RK211"
                    strSQL += ",RK212"
                    strSQL += ",RK213"
                    strSQL += ",RK214"
                    strSQL += ",RK215"
                    strSQL += ",RK221"
                    strSQL += ",RK222"
                    strSQL += ",RK223"
                    strSQL += ",RK224"
                    strSQL += ",RK225"
                    strSQL += ",RK231"
                    strSQL += ",RK232"
                    strSQL += ",RK233"
                    strSQL += ",RK234"
                    strSQL += ",RK235"
                    strSQL += ",RK241"
                    strSQL += ",RK242"
                    strSQL += ",RK243"
                    strSQL += ",RK244"
                    strSQL += ",RK245"
                    strSQL += ",RK251"
                    strSQL += ",RK252"
                    strSQL += ",RK253"
                    strSQL += ",RK254"
                    strSQL += ",RK255"
                    strSQL += ",RK261"
                    strSQL += ",RK262"
                    strSQL += ",RK263"
                    strSQL += ",RK264"
                    strSQL += ",RK265"
                    strSQL += ",RK271"
                    strSQL += ",RK272"
                    strSQL += ",RK273"
                    strSQL += ",RK274"
                    strSQL += ",RK275"
                    strSQL += ",RK301"
                    strSQL += ",SEL  "
                    strSQL += ",CDATE"
                    strSQL += ",NENDO"
                    strSQL += ",TUKI"
                    strSQL += ") Values ("

                    ' Values are appended in the same positions as the UPDATE's SET list, again
                    ' unquoted, so each column receives the value the update would have written.
                    strSQL += " " & Tstr(2).TrimEnd.Replace("""", "")
                    strSQL += "," & Tstr(3).TrimEnd.Replace("""", "")
                    strSQL += "," & Tstr(4).TrimEnd.Replace("""", "")
                    strSQL += "," & Tstr(5).TrimEnd.Replace("""", "")
                    strSQL += "," & Tstr(6).TrimEnd.Replace("""", "")
                    strSQL += "," & Tstr(7).TrimEnd.Replace("""", "")
                    strSQL += "," & Tstr(8).TrimEnd.Replace("""", "")
                    strSQL += "," & Tstr(9).TrimEnd.Replace("""", "")
                    strSQL += "," & Tstr(10).TrimEnd.Replace("""", "")
                    strSQL += "," & Tstr(11).TrimEnd.Replace("""", "")
                    strSQL += "," & Tstr(12).TrimEnd.Replace("""", "")
                    strSQL += "," & Tstr(13).TrimEnd.Replace("""", "")
                    strSQL += "," & Tstr(14).TrimEnd.Replace("""", "")
                    strSQL += "," & Tstr(15).TrimEnd.Replace("""", "")
                    strSQL += "," & Tstr(16).TrimEnd.Replace("""", "")
                    strSQL += "," & Tstr(17).TrimEnd.Replace("""", "")
                    strSQL += "," & Tstr(18).TrimEnd.Replace("""", "")
                    strSQL += "," & Tstr(19).TrimEnd.Replace("""", "")
                    strSQL += "," & Tstr(20).TrimEnd.Replace("""", "")
                    strSQL += "," & Tstr(21).TrimEnd.Replace("""", "")
                    strSQL += "," & Tstr(22).TrimEnd.Replace("""", "")
                    strSQL += "," & Tstr(23).TrimEnd.Replace("""", "")
                    strSQL += "," & Tstr(24).TrimEnd.Replace("""", "")
                    strSQL += "," & Tstr(25).TrimEnd.Replace("""", "")
                    strSQL += "," & Tstr(26).TrimEnd.Replace("""", "")
                    strSQL += "," & Tstr(27).TrimEnd.Replace("""", "")
                    strSQL += "," & Tstr(28).TrimEnd.Replace("""", "")
                    strSQL += "," & Tstr(29).TrimEnd.Replace("""", "")
                    strSQL += "," & Tstr(30).TrimEnd.Replace("""", "")
                    strSQL += "," & Tstr(31).TrimEnd.Replace("""", "")
                    strSQL += "," & Tstr(32).TrimEnd.Replace("""", "")
                    strSQL += "," & Tstr(33).TrimEnd.Replace("""", "")
                    strSQL += "," & Tstr(34).TrimEnd.Replace("""", "")
                    strSQL += "," & Tstr(35).TrimEnd.Replace("""", "")
                    strSQL += "," & Tstr(36).TrimEnd.Replace("""", "")
                    strSQL += "," & Tstr(37).TrimEnd.Replace("""", "")
                    strSQL += "," & Tstr(38).TrimEnd.Replace("""", "")
                    strSQL += "," & Tstr(39).TrimEnd.Replace("""", "")
                    strSQL += "," & Tstr(40).TrimEnd.Replace("""", "")
                    strSQL += "," & Tstr(41).TrimEnd.Replace("""", "")
                    strSQL += "," & Tstr(42).TrimEnd.Replace("""", "")
                    strSQL += "," & Tstr(43).TrimEnd.Replace("""", "")
                    strSQL += "," & Tstr(44).TrimEnd.Replace("""", "")
                    strSQL += "," & Tstr(45).TrimEnd.Replace("""", "")
                    strSQL += "," & Tstr(46).TrimEnd.Replace("""", "")
                    strSQL += "," & Tstr(47).TrimEnd.Replace("""", "")
                    strSQL += "," & Tstr(48).TrimEnd.Replace("""", "")
                    strSQL += "," & Tstr(49).TrimEnd.Replace("""", "")
                    strSQL += "," & Tstr(50).TrimEnd.Replace("""", "")
                    strSQL += "," & Tstr(51).TrimEnd.Replace("""", "")
                    strSQL += "," & Tstr(52).TrimEnd.Replace("""", "")
                    strSQL += "," & Tstr(53).TrimEnd.Replace("""", "")
                    strSQL += "," & Tstr(54).TrimEnd.Replace("""", "")
                    strSQL += "," & Tstr(55).TrimEnd.Replace("""", "")
                    strSQL += "," & Tstr(56).TrimEnd.Replace("""", "")
                    strSQL += "," & Tstr(57).TrimEnd.Replace("""", "")
                    strSQL += "," & Tstr(58).TrimEnd.Replace("""", "")
                    strSQL += "," & Tstr(59).TrimEnd.Replace("""", "")
                    strSQL += "," & Tstr(60).TrimEnd.Replace("""", "")
                    strSQL += "," & Tstr(61).TrimEnd.Replace("""", "")
                    strSQL += "," & Tstr(62).TrimEnd.Replace("""", "")
                    strSQL += "," & Tstr(63).TrimEnd.Replace("""", "")
                    strSQL += "," & Tstr(64).TrimEnd.Replace("""", "")
                    strSQL += "," & Tstr(65).TrimEnd.Replace("""", "")
                    strSQL += "," & Tstr(66).TrimEnd.Replace("""", "")
                    strSQL += "," & Tstr(67).TrimEnd.Replace("""", "")
                    strSQL += "," & Tstr(68).TrimEnd.Replace("""", "")
                    strSQL += "," & Tstr(69).TrimEnd.Replace("""", "")
                    strSQL += "," & Tstr(70).TrimEnd.Replace("""", "")
                    strSQL += "," & Tstr(71).TrimEnd.Replace("""", "")
                    strSQL += "," & Tstr(72).TrimEnd.Replace("""", "")
                    strSQL += "," & Tstr(73).TrimEnd.Replace("""", "")
                    strSQL += "," & Tstr(74).TrimEnd.Replace("""", "")
                    strSQL += "," & Tstr(75).TrimEnd.Replace("""", "")
                    strSQL += "," & Tstr(76).TrimEnd.Replace("""", "")
                    strSQL += "," & Tstr(77).TrimEnd.Replace("""", "")
                    strSQL += "," & Tstr(78).TrimEnd.Replace("""", "")
                    strSQL += "," & Tstr(79).TrimEnd.Replace("""", "")
                    strSQL += "," & Tstr(80).TrimEnd.Replace("""", "")
                    strSQL += "," & Tstr(81).TrimEnd.Replace("""", "")
                    strSQL += "," & Tstr(82).TrimEnd.Replace("""", "")
                    strSQL += "," & Tstr(83).TrimEnd.Replace("""", "")
                    strSQL += "," & Tstr(84).TrimEnd.Replace("""", "")
                    strSQL += "," & Tstr(85).TrimEnd.Replace("""", "")
                    strSQL += "," & Tstr(86).TrimEnd.Replace("""", "")
                    strSQL += "," & Tstr(87).TrimEnd.Replace("""", "")
                    strSQL += "," & Tstr(88).TrimEnd.Replace("""", "")
                    strSQL += "," & Tstr(89).TrimEnd.Replace("""", "")
                    strSQL += "," & Tstr(90).TrimEnd.Replace("""", "")
                    strSQL += "," & Tstr(91).TrimEnd.Replace("""", "")
                    strSQL += "," & Tstr(92).TrimEnd.Replace("""", "")
                    strSQL += "," & Tstr(93).TrimEnd.Replace("""", "")
                    strSQL += "," & Tstr(94).TrimEnd.Replace("""", "")
                    strSQL += "," & Tstr(95).TrimEnd.Replace("""", "")
                    strSQL += "," & Tstr(96).TrimEnd.Replace("""", "")
                    strSQL += "," & Tstr(97).TrimEnd.Replace("""", "")
                    strSQL += "," & Tstr(98).TrimEnd.Replace("""", "")
                    strSQL += "," & Tstr(99).TrimEnd.Replace("""", "")
                    strSQL += "," & Tstr(100).TrimEnd.Replace("""", "")
                    strSQL += "," & Tstr(101).TrimEnd.Replace("""", "")
                    strSQL += "," & Tstr(102).TrimEnd.Replace("""", "")
                    strSQL += "," & Tstr(103).TrimEnd.Replace("""", "")
                    strSQL += "," & Tstr(104).TrimEnd.Replace("""", "")
                    strSQL += "," & Tstr(105).TrimEnd.Replace("""", "")
                    strSQL += "," & Tstr(106).TrimEnd.Replace("""", "")
                    strSQL += "," & Tstr(107).TrimEnd.Replace("""", "")
                    strSQL += "," & Tstr(108).TrimEnd.Replace("""", "")
                    strSQL += "," & Tstr(109).TrimEnd.Replace("""", "")
                    strSQL += "," & Tstr(110).TrimEnd.Replace("""", "")
                    strSQL += "," & Tstr(111).TrimEnd.Replace("""", "")

                    ' Tstr(112) was already trimmed and unquoted while the UPDATE was built, so
                    ' repeating the step leaves it unchanged. The CDATE value inserted is the same
                    ' one the update used.
                    Tstr(112) = Tstr(112).TrimEnd.Replace("""", "")
                    If Tstr(112).Equals("") Then
                        strSQL += ",NULL"
                    Else
                        strSQL += ",'" & Tstr(112).Substring(0, 4) & "/" & Tstr(112).Substring(4, 2) & "/" _
                            & Tstr(112).Substring(6, 2) & "'"
                    End If
                    ' Like CDATE, NENDO was already cleaned while building the update's WHERE
                    ' clause. The non-blank case uses the same eight-character split and gives the
                    ' same literal that the update compared against.
                    Tstr(0) = Tstr(0).TrimEnd.Replace("""", "")
                    ' When NENDO is blank, the inserted record has NULL here, the same value a blank
                    ' NENDO matched on update.
                    If Tstr(0).Equals("") Then
                        strSQL += ",NULL"
                    Else
                        strSQL += ",'" & Tstr(0).Substring(0, 4) & "/" & Tstr(0).Substring(4, 2) & "/" _
                            & Tstr(0).Substring(6, 2) & "'"
                    End If
                    ' TUKI goes last, matching the column list. A blank value is inserted as NULL,
                    ' and a non-blank one is split four, two and two, as for NENDO.
                    Tstr(1) = Tstr(1).TrimEnd.Replace("""", "")
                    If Tstr(1).Equals("") Then
                        strSQL += ",NULL"
                    Else
                        strSQL += ",'" & Tstr(1).Substring(0, 4) & "/" & Tstr(1).Substring(4, 2) & "/" _
                            & Tstr(1).Substring(6, 2) & "'"
                    End If

                    strSQL += ")"

                    ' The INSERT runs only for rows whose UPDATE reported nothing. After it, the
                    ' loop moves on to the next line.
                    cnt = Database.ExecuteSql5(strSQL, -1)

                End If

            Loop

            ' This closes the parser on the normal path. The Finally block closes it again on
            ' every path, including the early exit and any exception.
            MyReader.Close()

            ' A count of at least 0 means at least one row passed validation. CheckCount, which is
            ' declared outside this method and accumulates across calls, grows by LRECCNT, which
            ' is one less than the number of rows read: a five-row file adds 4. An empty file
            ' leaves CheckCount unchanged and the result False.
            If LRECCNT >= 0 Then
                CheckCount = CheckCount + LRECCNT
                ImportFile2 = True
            End If

        Catch ex As Exception
            ' Every exception, including the FormatException from validation, parser errors and
            ' Substring range errors, is rethrown as a plain Exception. Its message starts with
            ' "AKI0050IN " and its InnerException holds the original, so a caller that needs the
            ' specific type must look at InnerException.
            Throw New Exception("AKI0050IN " & ex.Message, ex)
        Finally
            ' This also runs after the early Exit Function taken for a missing file, where
            ' MyReader is still Nothing, so the check is needed.
            If MyReader IsNot Nothing Then MyReader.Close()
        End Try

    End Function

End Class
