Imports System.Data.SqlClient
Imports System.IO

Imports iTextSharp.text
Imports iTextSharp.text.pdf

Partial Public Class PelneniaTransferCsvExporter

    '****************************************************************
    '高額療養取り込み
    '****************************************************************
    Public Function ImportCsvFile3(ByVal gFILE As String) As Boolean

        ' Every failure below ends the whole import through the Catch, including an unreadable
        ' line, a bad number or a short date field. Rows already sent to the database in earlier
        ' passes of the loop are not undone by this method.
        Dim tfp As Microsoft.VisualBasic.FileIO.TextFieldParser = Nothing
        ' The Try also covers the existence check, and its Finally runs on every Exit Function as
        ' well as on an exception. The parser is therefore closed on each path that opened it.
        Try
            ' The result stays False unless at least one row is read. A missing file returns False
            ' without raising an exception.
            ImportCsvFile3 = False

            'テキストファイルがない場合
            If System.IO.File.Exists(gFILE) = False Then
                ImportCsvFile3 = False
                ' The file was never opened on this path, so tfp is still Nothing and the Finally
                ' does nothing.
                Exit Function
            End If

            ' Starts at -1, so after N rows it holds N-1. An empty file leaves it at -1.
            Dim logCNT As Integer = -1

            'SHIFT JISで読みこむ 
            Dim enc As System.Text.Encoding =
                System.Text.Encoding.GetEncoding(932)

            '文字列の取得 
            tfp = New Microsoft.VisualBasic.FileIO.TextFieldParser(gFILE, enc)

            '区切り文字　は カンマ 
            Dim wSQL As String = ""

            ' Fields are split on commas only. A line that ReadFields cannot parse raises
            ' MalformedLineException, which stops the import.
            tfp.TextFieldType = FileIO.FieldType.Delimited
            ' TextFieldParser treats quoted fields as a unit by default, so a comma inside double
            ' quotes stays within one field and is only removed by the Replace below.
            tfp.SetDelimiters(",")

            '行終端まで
            While (Not tfp.EndOfData)

                '項目配列にカンマ区切りで読み込む
                Dim inbuf() As String = tfp.ReadFields()
                ' Field layout: 0 NENDO, 1 TUKI, 2 TCD, 3 HCD, 4 DIV, 5 to 109 T11 to T157, 110 to
                ' 139 CHK01 to CHK30, 140 SEL, 141 CDATE.
                Dim cbuf() As String = Nothing

                '取込バッファ
                ReDim cbuf(500)

                ' ReDim cbuf(500) gives 501 slots. Only 0 to 499 are filled and only 0 to 141 are
                ' read. Extra columns are dropped and short lines are padded with "".
                For ii = 0 To 500 - 1
                    ' For example, a 142-field row copies 0 to 141 and pads 142 to 499 with "". A
                    ' row of 600 fields never copies fields 500 and up.
                    If ii <= inbuf.Length - 1 Then
                        ' Commas, apostrophes and semicolons are stripped from every field because
                        ' the values are spliced straight into SQL text. The CHK values sit
                        ' between single quotes, and an apostrophe left in would end the literal
                        ' early. A quoted "1,200" becomes "1200" before any number check.
                        cbuf(ii) = inbuf(ii).Replace(",", "").Replace("'", "").Replace(";", "")
                    Else
                        ' Padding lets a short row still be read through field 141. Missing T
                        ' fields become 0, missing CHK fields become '', and a missing CDATE
                        ' becomes NULL. Missing key fields throw.
                        cbuf(ii) = ""
                    End If

                    '数値であれば null を 0 に置き換える
                    If (ii >= 5 And ii <= 109) Or
                            ii = 140 Then
                        ' Only the T fields and SEL default to 0. The key fields 2 to 4 do not, so
                        ' an empty office, insured person or division code reaches ToSqlNumber and
                        ' stops the import.
                        If cbuf(ii) = "" Then cbuf(ii) = "0"
                    End If

                    '数値項目は数値として解釈できる値のみ受け付ける
                    If (ii >= 2 And ii <= 109) Or
                            ii = 140 Then
                        ' Defaulting must come first, because ToSqlNumber rejects an empty string.
                        ' Keys are normalised too, so "007" becomes 7 and is compared as TCD = 7.
                        cbuf(ii) = ToSqlNumber(cbuf(ii))
                    End If
                Next

                ' Counted for every row, whether it takes the update or the insert path.
                logCNT = logCNT + 1

                ' The statement is rebuilt from scratch for each row, so nothing from the previous
                ' row's UPDATE or INSERT carries over.
                wSQL = ""
                ' Field 5 + 7*(g-1) + (k-1) feeds column Tgk. For example, T23 reads field 5+7+2 =
                ' 14 and T157 reads field 109. These values go in unquoted.
                wSQL += "UPDATE 高額療養 SET "
                ' For numeric fields the TrimEnd and quote removal change nothing here, because
                ' ToSqlNumber already did both and returned plain Decimal text.
                wSQL += " T11 = " & (cbuf(5).TrimEnd).Replace("""", "")
                wSQL += ",T12 = " & (cbuf(6).TrimEnd).Replace("""", "")
                wSQL += ",T13 = " & (cbuf(7).TrimEnd).Replace("""", "")
                wSQL += ",T14 = " & (cbuf(8).TrimEnd).Replace("""", "")
                wSQL += ",T15 = " & (cbuf(9).TrimEnd).Replace("""", "")
                wSQL += ",T16 = " & (cbuf(10).TrimEnd).Replace("""", "")
                wSQL += ",T17 = " & (cbuf(11).TrimEnd).Replace("""", "")
                wSQL += ",T21 = " & (cbuf(12).TrimEnd).Replace("""", "")
                wSQL += ",T22 = " & (cbuf(13).TrimEnd).Replace("""", "")
                wSQL += ",T23 = " & (cbuf(14).TrimEnd).Replace("""", "")
                wSQL += ",T24 = " & (cbuf(15).TrimEnd).Replace("""", "")
                wSQL += ",T25 = " & (cbuf(16).TrimEnd).Replace("""", "")
                wSQL += ",T26 = " & (cbuf(17).TrimEnd).Replace("""", "")
                wSQL += ",T27 = " & (cbuf(18).TrimEnd).Replace("""", "")
                ' Group 3 starts at field 5+7*2 = 19 and runs T31 to T37 through field 25.
                wSQL += ",T31 = " & (cbuf(19).TrimEnd).Replace("""", "")
                wSQL += ",T32 = " & (cbuf(20).TrimEnd).Replace("""", "")
                wSQL += ",T33 = " & (cbuf(21).TrimEnd).Replace("""", "")
                wSQL += ",T34 = " & (cbuf(22).TrimEnd).Replace("""", "")
                wSQL += ",T35 = " & (cbuf(23).TrimEnd).Replace("""", "")
                wSQL += ",T36 = " & (cbuf(24).TrimEnd).Replace("""", "")
                wSQL += ",T37 = " & (cbuf(25).TrimEnd).Replace("""", "")
                wSQL += ",T41 = " & (cbuf(26).TrimEnd).Replace("""", "")
                wSQL += ",T42 = " & (cbuf(27).TrimEnd).Replace("""", "")
                wSQL += ",T43 = " & (cbuf(28).TrimEnd).Replace("""", "")
                wSQL += ",T44 = " & (cbuf(29).TrimEnd).Replace("""", "")
                wSQL += ",T45 = " & (cbuf(30).TrimEnd).Replace("""", "")
                wSQL += ",T46 = " & (cbuf(31).TrimEnd).Replace("""", "")
                wSQL += ",T47 = " & (cbuf(32).TrimEnd).Replace("""", "")
                ' Group 5 starts at field 5+7*4 = 33, so T51 is field 33 and T57 is field 39.
                wSQL += ",T51 = " & (cbuf(33).TrimEnd).Replace("""", "")
                wSQL += ",T52 = " & (cbuf(34).TrimEnd).Replace("""", "")
                wSQL += ",T53 = " & (cbuf(35).TrimEnd).Replace("""", "")
                wSQL += ",T54 = " & (cbuf(36).TrimEnd).Replace("""", "")
                wSQL += ",T55 = " & (cbuf(37).TrimEnd).Replace("""", "")
                wSQL += ",T56 = " & (cbuf(38).TrimEnd).Replace("""", "")
                wSQL += ",T57 = " & (cbuf(39).TrimEnd).Replace("""", "")
                wSQL += ",T61 = " & (cbuf(40).TrimEnd).Replace("""", "")
                wSQL += ",T62 = " & (cbuf(41).TrimEnd).Replace("""", "")
                wSQL += ",T63 = " & (cbuf(42).TrimEnd).Replace("""", "")
                wSQL += ",T64 = " & (cbuf(43).TrimEnd).Replace("""", "")
                wSQL += ",T65 = " & (cbuf(44).TrimEnd).Replace("""", "")
                wSQL += ",T66 = " & (cbuf(45).TrimEnd).Replace("""", "")
                wSQL += ",T67 = " & (cbuf(46).TrimEnd).Replace("""", "")
                ' Group 7 starts at field 5+7*6 = 47.
                wSQL += ",T71 = " & (cbuf(47).TrimEnd).Replace("""", "")
                wSQL += ",T72 = " & (cbuf(48).TrimEnd).Replace("""", "")
                wSQL += ",T73 = " & (cbuf(49).TrimEnd).Replace("""", "")
                wSQL += ",T74 = " & (cbuf(50).TrimEnd).Replace("""", "")
                wSQL += ",T75 = " & (cbuf(51).TrimEnd).Replace("""", "")
                wSQL += ",T76 = " & (cbuf(52).TrimEnd).Replace("""", "")
                wSQL += ",T77 = " & (cbuf(53).TrimEnd).Replace("""", "")
                wSQL += ",T81 = " & (cbuf(54).TrimEnd).Replace("""", "")
                wSQL += ",T82 = " & (cbuf(55).TrimEnd).Replace("""", "")
                wSQL += ",T83 = " & (cbuf(56).TrimEnd).Replace("""", "")
                wSQL += ",T84 = " & (cbuf(57).TrimEnd).Replace("""", "")
                wSQL += ",T85 = " & (cbuf(58).TrimEnd).Replace("""", "")
                wSQL += ",T86 = " & (cbuf(59).TrimEnd).Replace("""", "")
                wSQL += ",T87 = " & (cbuf(60).TrimEnd).Replace("""", "")
                wSQL += ",T91 = " & (cbuf(61).TrimEnd).Replace("""", "")
                wSQL += ",T92 = " & (cbuf(62).TrimEnd).Replace("""", "")
                wSQL += ",T93 = " & (cbuf(63).TrimEnd).Replace("""", "")
                wSQL += ",T94 = " & (cbuf(64).TrimEnd).Replace("""", "")
                wSQL += ",T95 = " & (cbuf(65).TrimEnd).Replace("""", "")
                wSQL += ",T96 = " & (cbuf(66).TrimEnd).Replace("""", "")
                wSQL += ",T97 = " & (cbuf(67).TrimEnd).Replace("""", "")
                ' From group 10 onward the column names have three digits, but the same rule
                ' holds: T101 reads field 5+7*9 = 68.
                wSQL += ",T101 = " & (cbuf(68).TrimEnd).Replace("""", "")
                wSQL += ",T102 = " & (cbuf(69).TrimEnd).Replace("""", "")
                wSQL += ",T103 = " & (cbuf(70).TrimEnd).Replace("""", "")
                wSQL += ",T104 = " & (cbuf(71).TrimEnd).Replace("""", "")
                wSQL += ",T105 = " & (cbuf(72).TrimEnd).Replace("""", "")
                wSQL += ",T106 = " & (cbuf(73).TrimEnd).Replace("""", "")
                wSQL += ",T107 = " & (cbuf(74).TrimEnd).Replace("""", "")
                wSQL += ",T111 = " & (cbuf(75).TrimEnd).Replace("""", "")
                wSQL += ",T112 = " & (cbuf(76).TrimEnd).Replace("""", "")
                wSQL += ",T113 = " & (cbuf(77).TrimEnd).Replace("""", "")
                wSQL += ",T114 = " & (cbuf(78).TrimEnd).Replace("""", "")
                wSQL += ",T115 = " & (cbuf(79).TrimEnd).Replace("""", "")
                wSQL += ",T116 = " & (cbuf(80).TrimEnd).Replace("""", "")
                wSQL += ",T117 = " & (cbuf(81).TrimEnd).Replace("""", "")
                wSQL += ",T121 = " & (cbuf(82).TrimEnd).Replace("""", "")
                wSQL += ",T122 = " & (cbuf(83).TrimEnd).Replace("""", "")
                wSQL += ",T123 = " & (cbuf(84).TrimEnd).Replace("""", "")
                wSQL += ",T124 = " & (cbuf(85).TrimEnd).Replace("""", "")
                wSQL += ",T125 = " & (cbuf(86).TrimEnd).Replace("""", "")
                wSQL += ",T126 = " & (cbuf(87).TrimEnd).Replace("""", "")
                wSQL += ",T127 = " & (cbuf(88).TrimEnd).Replace("""", "")
                ' Group 13 starts at field 5+7*12 = 89 and runs T131 to T137 through field 95.
                wSQL += ",T131 = " & (cbuf(89).TrimEnd).Replace("""", "")
                wSQL += ",T132 = " & (cbuf(90).TrimEnd).Replace("""", "")
                wSQL += ",T133 = " & (cbuf(91).TrimEnd).Replace("""", "")
                wSQL += ",T134 = " & (cbuf(92).TrimEnd).Replace("""", "")
                wSQL += ",T135 = " & (cbuf(93).TrimEnd).Replace("""", "")
                wSQL += ",T136 = " & (cbuf(94).TrimEnd).Replace("""", "")
                wSQL += ",T137 = " & (cbuf(95).TrimEnd).Replace("""", "")
                wSQL += ",T141 = " & (cbuf(96).TrimEnd).Replace("""", "")
                wSQL += ",T142 = " & (cbuf(97).TrimEnd).Replace("""", "")
                wSQL += ",T143 = " & (cbuf(98).TrimEnd).Replace("""", "")
                wSQL += ",T144 = " & (cbuf(99).TrimEnd).Replace("""", "")
                wSQL += ",T145 = " & (cbuf(100).TrimEnd).Replace("""", "")
                wSQL += ",T146 = " & (cbuf(101).TrimEnd).Replace("""", "")
                wSQL += ",T147 = " & (cbuf(102).TrimEnd).Replace("""", "")
                wSQL += ",T151 = " & (cbuf(103).TrimEnd).Replace("""", "")
                wSQL += ",T152 = " & (cbuf(104).TrimEnd).Replace("""", "")
                wSQL += ",T153 = " & (cbuf(105).TrimEnd).Replace("""", "")
                wSQL += ",T154 = " & (cbuf(106).TrimEnd).Replace("""", "")
                wSQL += ",T155 = " & (cbuf(107).TrimEnd).Replace("""", "")
                wSQL += ",T156 = " & (cbuf(108).TrimEnd).Replace("""", "")
                ' T157 is the last numeric field, field 5+7*14+6 = 109. Field 110 onward is text.
                wSQL += ",T157 = " & (cbuf(109).TrimEnd).Replace("""", "")
                ' CHK values are written as quoted text with no further check. An empty field
                ' writes '' rather than NULL.
                wSQL += ",CHK01 = '" & (cbuf(110).TrimEnd).Replace("""", "") & "'"
                ' CHKnn reads field 109+nn; for example, CHK02 reads 111 and CHK30 reads 139.
                wSQL += ",CHK02 = '" & (cbuf(111).TrimEnd).Replace("""", "") & "'"
                wSQL += ",CHK03 = '" & (cbuf(112).TrimEnd).Replace("""", "") & "'"
                wSQL += ",CHK04 = '" & (cbuf(113).TrimEnd).Replace("""", "") & "'"
                wSQL += ",CHK05 = '" & (cbuf(114).TrimEnd).Replace("""", "") & "'"
                wSQL += ",CHK06 = '" & (cbuf(115).TrimEnd).Replace("""", "") & "'"
                wSQL += ",CHK07 = '" & (cbuf(116).TrimEnd).Replace("""", "") & "'"
                wSQL += ",CHK08 = '" & (cbuf(117).TrimEnd).Replace("""", "") & "'"
                wSQL += ",CHK09 = '" & (cbuf(118).TrimEnd).Replace("""", "") & "'"
                wSQL += ",CHK10 = '" & (cbuf(119).TrimEnd).Replace("""", "") & "'"
                wSQL += ",CHK11 = '" & (cbuf(120).TrimEnd).Replace("""", "") & "'"
                wSQL += ",CHK12 = '" & (cbuf(121).TrimEnd).Replace("""", "") & "'"
                wSQL += ",CHK13 = '" & (cbuf(122).TrimEnd).Replace("""", "") & "'"
                wSQL += ",CHK14 = '" & (cbuf(123).TrimEnd).Replace("""", "") & "'"
                wSQL += ",CHK15 = '" & (cbuf(124).TrimEnd).Replace("""", "") & "'"
                wSQL += ",CHK16 = '" & (cbuf(125).TrimEnd).Replace("""", "") & "'"
                wSQL += ",CHK17 = '" & (cbuf(126).TrimEnd).Replace("""", "") & "'"
                wSQL += ",CHK18 = '" & (cbuf(127).TrimEnd).Replace("""", "") & "'"
                wSQL += ",CHK19 = '" & (cbuf(128).TrimEnd).Replace("""", "") & "'"
                wSQL += ",CHK20 = '" & (cbuf(129).TrimEnd).Replace("""", "") & "'"
                wSQL += ",CHK21 = '" & (cbuf(130).TrimEnd).Replace("""", "") & "'"
                wSQL += ",CHK22 = '" & (cbuf(131).TrimEnd).Replace("""", "") & "'"
                wSQL += ",CHK23 = '" & (cbuf(132).TrimEnd).Replace("""", "") & "'"
                wSQL += ",CHK24 = '" & (cbuf(133).TrimEnd).Replace("""", "") & "'"
                wSQL += ",CHK25 = '" & (cbuf(134).TrimEnd).Replace("""", "") & "'"
                wSQL += ",CHK26 = '" & (cbuf(135).TrimEnd).Replace("""", "") & "'"
                wSQL += ",CHK27 = '" & (cbuf(136).TrimEnd).Replace("""", "") & "'"
                wSQL += ",CHK28 = '" & (cbuf(137).TrimEnd).Replace("""", "") & "'"
                wSQL += ",CHK29 = '" & (cbuf(138).TrimEnd).Replace("""", "") & "'"
                ' Double quotes were removed from CHK values too, along with the apostrophes
                ' stripped earlier. The text between the quotes therefore holds neither quote
                ' character.
                wSQL += ",CHK30 = '" & (cbuf(139).TrimEnd).Replace("""", "") & "'"
                ' SEL has already been through ToSqlNumber, so it is a plain number here.
                wSQL += ",SEL = " & (cbuf(140).TrimEnd).Replace("""", "")
                ' The cleaned value is written back into cbuf(141), so the INSERT branch sees the
                ' same text. Its own cleaning there leaves it unchanged.
                cbuf(141) = (cbuf(141).TrimEnd).Replace("""", "")
                ' CDATE must be empty or at least 8 characters in yyyyMMdd form, and it is written
                ' as 'yyyy/MM/dd'. Characters after the eighth are ignored, and a shorter value
                ' makes Substring throw. Only a field empty after TrimEnd and quote removal gives
                ' NULL.
                If cbuf(141).Equals("") Then
                    wSQL += ",CDATE = NULL"
                Else
                    ' yyyyMMdd becomes the quoted text 'yyyy/MM/dd', and it goes to the database
                    ' as a string literal.
                    wSQL += ",CDATE = '" & cbuf(141).Substring(0, 4) & "/" & cbuf(141).Substring(4, 2) & "/" & cbuf(141).Substring(6, 2) & "'"
                End If
                ' TCD, HCD and DIV are compared as unquoted numbers, already normalised by
                ' ToSqlNumber.
                wSQL += " WHERE TCD   = " & (cbuf(2).TrimEnd).Replace("""", "")   '事業所コード
                wSQL += "   AND HCD   = " & (cbuf(3).TrimEnd).Replace("""", "")   '被保険者コード
                ' DIV is the third numeric key. With TCD and HCD, plus NENDO and TUKI, it decides
                ' which existing row an UPDATE hits.
                wSQL += "   AND DIV   = " & (cbuf(4).TrimEnd).Replace("""", "")

                ' Cleaned in place like CDATE, so the INSERT reuses the same NENDO text.
                cbuf(0) = (cbuf(0).TrimEnd).Replace("""", "")
                ' With an empty NENDO the UPDATE matches only rows whose NENDO is NULL, as the
                ' INSERT stores it. The same holds for TUKI below.
                If Not cbuf(0).Equals("") Then
                    ' NENDO follows the same yyyyMMdd rule as CDATE, and a value shorter than 8
                    ' characters throws.
                    wSQL += "  AND NENDO  = '" & cbuf(0).Substring(0, 4) & "/" & cbuf(0).Substring(4, 2) & "/" & cbuf(0).Substring(6, 2) & "'"
                Else
                    ' A NULL column never equals a value in SQL, so IS NULL is needed here for an
                    ' empty NENDO to match the NULL the INSERT writes.
                    wSQL += "  AND NENDO IS NULL"
                End If
                ' TUKI is cleaned and matched exactly like NENDO: yyyyMMdd becomes 'yyyy/MM/dd',
                ' and an empty value matches IS NULL.
                cbuf(1) = (cbuf(1).TrimEnd).Replace("""", "")
                If Not cbuf(1).Equals("") Then
                    ' A TUKI shorter than 8 characters throws here, before any SQL for this row
                    ' runs.
                    wSQL += "  AND TUKI  = '" & cbuf(1).Substring(0, 4) & "/" & cbuf(1).Substring(4, 2) & "/" & cbuf(1).Substring(6, 2) & "'"
                Else
                    ' If either date key is empty, every UPDATE for that row can match only rows
                    ' stored with NULL in that column.
                    wSQL += "  AND TUKI IS NULL"
                End If

                ' Only a result above zero skips the insert. Zero or less sends this row to the
                ' INSERT below.
                Dim iresult As Long = 0
                '------------------------------------------------------------------------
                'データの更新
                '------------------------------------------------------------------------
                iresult = Database.ExecuteSql5(wSQL, -1)

                'データが更新されなかった場合、新規挿入
                If iresult <= 0 Then

                    ' This column list, the value list below and the UPDATE above must change
                    ' together and stay in the same order. CDATE, NENDO and TUKI come last even
                    ' though their fields are 141, 0 and 1.
                    wSQL = ""
                    ' 142 columns are listed: 3 keys, 105 T columns, 30 CHK columns, SEL, CDATE,
                    ' NENDO and TUKI. That is one per field 0 to 141.
                    wSQL += "INSERT INTO 高額療養( "
                    wSQL += " TCD"
                    wSQL += ",HCD"
                    wSQL += ",DIV"
                    ' T11 is the fourth column and takes field 5, the same field the UPDATE writes
                    ' to T11.
                    wSQL += ",T11"
                    wSQL += ",T12"
                    wSQL += ",T13"
                    wSQL += ",T14"
                    wSQL += ",T15"
                    wSQL += ",T16"
                    wSQL += ",T17"
                    wSQL += ",T21"
                    wSQL += ",T22"
                    wSQL += ",T23"
                    wSQL += ",T24"
                    wSQL += ",T25"
                    wSQL += ",T26"
                    wSQL += ",T27"
                    wSQL += ",T31"
                    wSQL += ",T32"
                    wSQL += ",T33"
                    wSQL += ",T34"
                    wSQL += ",T35"
                    wSQL += ",T36"
                    wSQL += ",T37"
                    wSQL += ",T41"
                    wSQL += ",T42"
                    wSQL += ",T43"
                    wSQL += ",T44"
                    wSQL += ",T45"
                    wSQL += ",T46"
                    wSQL += ",T47"
                    wSQL += ",T51"
                    wSQL += ",T52"
                    wSQL += ",T53"
                    wSQL += ",T54"
                    wSQL += ",T55"
                    wSQL += ",T56"
                    wSQL += ",T57"
                    wSQL += ",T61"
                    wSQL += ",T62"
                    wSQL += ",T63"
                    wSQL += ",T64"
                    wSQL += ",T65"
                    wSQL += ",T66"
                    wSQL += ",T67"
                    wSQL += ",T71"
                    wSQL += ",T72"
                    wSQL += ",T73"
                    wSQL += ",T74"
                    wSQL += ",T75"
                    wSQL += ",T76"
                    wSQL += ",T77"
                    wSQL += ",T81"
                    wSQL += ",T82"
                    wSQL += ",T83"
                    wSQL += ",T84"
                    wSQL += ",T85"
                    wSQL += ",T86"
                    wSQL += ",T87"
                    wSQL += ",T91"
                    wSQL += ",T92"
                    wSQL += ",T93"
                    wSQL += ",T94"
                    wSQL += ",T95"
                    wSQL += ",T96"
                    wSQL += ",T97"
                    wSQL += ",T101"
                    wSQL += ",T102"
                    wSQL += ",T103"
                    wSQL += ",T104"
                    wSQL += ",T105"
                    wSQL += ",T106"
                    wSQL += ",T107"
                    wSQL += ",T111"
                    wSQL += ",T112"
                    wSQL += ",T113"
                    wSQL += ",T114"
                    wSQL += ",T115"
                    wSQL += ",T116"
                    wSQL += ",T117"
                    wSQL += ",T121"
                    wSQL += ",T122"
                    wSQL += ",T123"
                    wSQL += ",T124"
                    wSQL += ",T125"
                    wSQL += ",T126"
                    wSQL += ",T127"
                    wSQL += ",T131"
                    wSQL += ",T132"
                    wSQL += ",T133"
                    wSQL += ",T134"
                    wSQL += ",T135"
                    wSQL += ",T136"
                    wSQL += ",T137"
                    wSQL += ",T141"
                    wSQL += ",T142"
                    wSQL += ",T143"
                    wSQL += ",T144"
                    wSQL += ",T145"
                    wSQL += ",T146"
                    wSQL += ",T147"
                    wSQL += ",T151"
                    wSQL += ",T152"
                    wSQL += ",T153"
                    wSQL += ",T154"
                    wSQL += ",T155"
                    wSQL += ",T156"
                    wSQL += ",T157"
                    ' CHK01 to CHK30 follow T157 directly, matching fields 110 to 139.
                    wSQL += ",CHK01"
                    wSQL += ",CHK02"
                    wSQL += ",CHK03"
                    wSQL += ",CHK04"
                    wSQL += ",CHK05"
                    wSQL += ",CHK06"
                    wSQL += ",CHK07"
                    wSQL += ",CHK08"
                    wSQL += ",CHK09"
                    wSQL += ",CHK10"
                    wSQL += ",CHK11"
                    wSQL += ",CHK12"
                    wSQL += ",CHK13"
                    wSQL += ",CHK14"
                    wSQL += ",CHK15"
                    wSQL += ",CHK16"
                    wSQL += ",CHK17"
                    wSQL += ",CHK18"
                    wSQL += ",CHK19"
                    wSQL += ",CHK20"
                    wSQL += ",CHK21"
                    wSQL += ",CHK22"
                    wSQL += ",CHK23"
                    wSQL += ",CHK24"
                    wSQL += ",CHK25"
                    wSQL += ",CHK26"
                    wSQL += ",CHK27"
                    wSQL += ",CHK28"
                    wSQL += ",CHK29"
                    wSQL += ",CHK30"
                    ' SEL is the 139th column (3+105+30+1) and takes field 140.
                    wSQL += ",SEL"
                    wSQL += ",CDATE"
                    wSQL += ",NENDO"
                    wSQL += ",TUKI"
                    wSQL += ") Values ("
                    ' Values follow the column list: fields 2 to 140 in order, then 141, 0 and 1.
                    wSQL += " " & (cbuf(2).TrimEnd).Replace("""", "")
                    wSQL += "," & (cbuf(3).TrimEnd).Replace("""", "")
                    wSQL += "," & (cbuf(4).TrimEnd).Replace("""", "")
                    ' Field 5 starts the 105 unquoted T values, which run through field 109 in the
                    ' same order as the T columns.
                    wSQL += "," & (cbuf(5).TrimEnd).Replace("""", "")
                    wSQL += "," & (cbuf(6).TrimEnd).Replace("""", "")
                    wSQL += "," & (cbuf(7).TrimEnd).Replace("""", "")
                    wSQL += "," & (cbuf(8).TrimEnd).Replace("""", "")
                    wSQL += "," & (cbuf(9).TrimEnd).Replace("""", "")
                    wSQL += "," & (cbuf(10).TrimEnd).Replace("""", "")
                    wSQL += "," & (cbuf(11).TrimEnd).Replace("""", "")
                    wSQL += "," & (cbuf(12).TrimEnd).Replace("""", "")
                    wSQL += "," & (cbuf(13).TrimEnd).Replace("""", "")
                    wSQL += "," & (cbuf(14).TrimEnd).Replace("""", "")
                    wSQL += "," & (cbuf(15).TrimEnd).Replace("""", "")
                    wSQL += "," & (cbuf(16).TrimEnd).Replace("""", "")
                    wSQL += "," & (cbuf(17).TrimEnd).Replace("""", "")
                    wSQL += "," & (cbuf(18).TrimEnd).Replace("""", "")
                    wSQL += "," & (cbuf(19).TrimEnd).Replace("""", "")
                    wSQL += "," & (cbuf(20).TrimEnd).Replace("""", "")
                    wSQL += "," & (cbuf(21).TrimEnd).Replace("""", "")
                    wSQL += "," & (cbuf(22).TrimEnd).Replace("""", "")
                    wSQL += "," & (cbuf(23).TrimEnd).Replace("""", "")
                    wSQL += "," & (cbuf(24).TrimEnd).Replace("""", "")
                    wSQL += "," & (cbuf(25).TrimEnd).Replace("""", "")
                    wSQL += "," & (cbuf(26).TrimEnd).Replace("""", "")
                    wSQL += "," & (cbuf(27).TrimEnd).Replace("""", "")
                    wSQL += "," & (cbuf(28).TrimEnd).Replace("""", "")
                    wSQL += "," & (cbuf(29).TrimEnd).Replace("""", "")
                    wSQL += "," & (cbuf(30).TrimEnd).Replace("""", "")
                    wSQL += "," & (cbuf(31).TrimEnd).Replace("""", "")
                    wSQL += "," & (cbuf(32).TrimEnd).Replace("""", "")
                    wSQL += "," & (cbuf(33).TrimEnd).Replace("""", "")
                    wSQL += "," & (cbuf(34).TrimEnd).Replace("""", "")
                    wSQL += "," & (cbuf(35).TrimEnd).Replace("""", "")
                    wSQL += "," & (cbuf(36).TrimEnd).Replace("""", "")
                    wSQL += "," & (cbuf(37).TrimEnd).Replace("""", "")
                    wSQL += "," & (cbuf(38).TrimEnd).Replace("""", "")
                    wSQL += "," & (cbuf(39).TrimEnd).Replace("""", "")
                    wSQL += "," & (cbuf(40).TrimEnd).Replace("""", "")
                    wSQL += "," & (cbuf(41).TrimEnd).Replace("""", "")
                    wSQL += "," & (cbuf(42).TrimEnd).Replace("""", "")
                    wSQL += "," & (cbuf(43).TrimEnd).Replace("""", "")
                    wSQL += "," & (cbuf(44).TrimEnd).Replace("""", "")
                    wSQL += "," & (cbuf(45).TrimEnd).Replace("""", "")
                    wSQL += "," & (cbuf(46).TrimEnd).Replace("""", "")
                    wSQL += "," & (cbuf(47).TrimEnd).Replace("""", "")
                    wSQL += "," & (cbuf(48).TrimEnd).Replace("""", "")
                    wSQL += "," & (cbuf(49).TrimEnd).Replace("""", "")
                    wSQL += "," & (cbuf(50).TrimEnd).Replace("""", "")
                    wSQL += "," & (cbuf(51).TrimEnd).Replace("""", "")
                    wSQL += "," & (cbuf(52).TrimEnd).Replace("""", "")
                    wSQL += "," & (cbuf(53).TrimEnd).Replace("""", "")
                    wSQL += "," & (cbuf(54).TrimEnd).Replace("""", "")
                    wSQL += "," & (cbuf(55).TrimEnd).Replace("""", "")
                    wSQL += "," & (cbuf(56).TrimEnd).Replace("""", "")
                    wSQL += "," & (cbuf(57).TrimEnd).Replace("""", "")
                    wSQL += "," & (cbuf(58).TrimEnd).Replace("""", "")
                    wSQL += "," & (cbuf(59).TrimEnd).Replace("""", "")
                    wSQL += "," & (cbuf(60).TrimEnd).Replace("""", "")
                    wSQL += "," & (cbuf(61).TrimEnd).Replace("""", "")
                    wSQL += "," & (cbuf(62).TrimEnd).Replace("""", "")
                    wSQL += "," & (cbuf(63).TrimEnd).Replace("""", "")
                    wSQL += "," & (cbuf(64).TrimEnd).Replace("""", "")
                    wSQL += "," & (cbuf(65).TrimEnd).Replace("""", "")
                    wSQL += "," & (cbuf(66).TrimEnd).Replace("""", "")
                    wSQL += "," & (cbuf(67).TrimEnd).Replace("""", "")
                    wSQL += "," & (cbuf(68).TrimEnd).Replace("""", "")
                    wSQL += "," & (cbuf(69).TrimEnd).Replace("""", "")
                    wSQL += "," & (cbuf(70).TrimEnd).Replace("""", "")
                    wSQL += "," & (cbuf(71).TrimEnd).Replace("""", "")
                    wSQL += "," & (cbuf(72).TrimEnd).Replace("""", "")
                    wSQL += "," & (cbuf(73).TrimEnd).Replace("""", "")
                    wSQL += "," & (cbuf(74).TrimEnd).Replace("""", "")
                    wSQL += "," & (cbuf(75).TrimEnd).Replace("""", "")
                    wSQL += "," & (cbuf(76).TrimEnd).Replace("""", "")
                    wSQL += "," & (cbuf(77).TrimEnd).Replace("""", "")
                    wSQL += "," & (cbuf(78).TrimEnd).Replace("""", "")
                    wSQL += "," & (cbuf(79).TrimEnd).Replace("""", "")
                    wSQL += "," & (cbuf(80).TrimEnd).Replace("""", "")
                    wSQL += "," & (cbuf(81).TrimEnd).Replace("""", "")
                    wSQL += "," & (cbuf(82).TrimEnd).Replace("""", "")
                    wSQL += "," & (cbuf(83).TrimEnd).Replace("""", "")
                    wSQL += "," & (cbuf(84).TrimEnd).Replace("""", "")
                    wSQL += "," & (cbuf(85).TrimEnd).Replace("""", "")
                    wSQL += "," & (cbuf(86).TrimEnd).Replace("""", "")
                    wSQL += "," & (cbuf(87).TrimEnd).Replace("""", "")
                    wSQL += "," & (cbuf(88).TrimEnd).Replace("""", "")
                    wSQL += "," & (cbuf(89).TrimEnd).Replace("""", "")
                    wSQL += "," & (cbuf(90).TrimEnd).Replace("""", "")
                    wSQL += "," & (cbuf(91).TrimEnd).Replace("""", "")
                    wSQL += "," & (cbuf(92).TrimEnd).Replace("""", "")
                    wSQL += "," & (cbuf(93).TrimEnd).Replace("""", "")
                    wSQL += "," & (cbuf(94).TrimEnd).Replace("""", "")
                    wSQL += "," & (cbuf(95).TrimEnd).Replace("""", "")
                    wSQL += "," & (cbuf(96).TrimEnd).Replace("""", "")
                    wSQL += "," & (cbuf(97).TrimEnd).Replace("""", "")
                    wSQL += "," & (cbuf(98).TrimEnd).Replace("""", "")
                    wSQL += "," & (cbuf(99).TrimEnd).Replace("""", "")
                    wSQL += "," & (cbuf(100).TrimEnd).Replace("""", "")
                    wSQL += "," & (cbuf(101).TrimEnd).Replace("""", "")
                    wSQL += "," & (cbuf(102).TrimEnd).Replace("""", "")
                    wSQL += "," & (cbuf(103).TrimEnd).Replace("""", "")
                    wSQL += "," & (cbuf(104).TrimEnd).Replace("""", "")
                    wSQL += "," & (cbuf(105).TrimEnd).Replace("""", "")
                    wSQL += "," & (cbuf(106).TrimEnd).Replace("""", "")
                    wSQL += "," & (cbuf(107).TrimEnd).Replace("""", "")
                    wSQL += "," & (cbuf(108).TrimEnd).Replace("""", "")
                    wSQL += "," & (cbuf(109).TrimEnd).Replace("""", "")
                    ' CHK values are quoted here exactly as in the UPDATE, so an empty field is
                    ' stored as '' rather than NULL.
                    wSQL += ",'" & (cbuf(110).TrimEnd).Replace("""", "") & "'"
                    wSQL += ",'" & (cbuf(111).TrimEnd).Replace("""", "") & "'"
                    wSQL += ",'" & (cbuf(112).TrimEnd).Replace("""", "") & "'"
                    wSQL += ",'" & (cbuf(113).TrimEnd).Replace("""", "") & "'"
                    wSQL += ",'" & (cbuf(114).TrimEnd).Replace("""", "") & "'"
                    wSQL += ",'" & (cbuf(115).TrimEnd).Replace("""", "") & "'"
                    wSQL += ",'" & (cbuf(116).TrimEnd).Replace("""", "") & "'"
                    wSQL += ",'" & (cbuf(117).TrimEnd).Replace("""", "") & "'"
                    wSQL += ",'" & (cbuf(118).TrimEnd).Replace("""", "") & "'"
                    wSQL += ",'" & (cbuf(119).TrimEnd).Replace("""", "") & "'"
                    wSQL += ",'" & (cbuf(120).TrimEnd).Replace("""", "") & "'"
                    wSQL += ",'" & (cbuf(121).TrimEnd).Replace("""", "") & "'"
                    wSQL += ",'" & (cbuf(122).TrimEnd).Replace("""", "") & "'"
                    wSQL += ",'" & (cbuf(123).TrimEnd).Replace("""", "") & "'"
                    wSQL += ",'" & (cbuf(124).TrimEnd).Replace("""", "") & "'"
                    wSQL += ",'" & (cbuf(125).TrimEnd).Replace("""", "") & "'"
                    wSQL += ",'" & (cbuf(126).TrimEnd).Replace("""", "") & "'"
                    wSQL += ",'" & (cbuf(127).TrimEnd).Replace("""", "") & "'"
                    wSQL += ",'" & (cbuf(128).TrimEnd).Replace("""", "") & "'"
                    wSQL += ",'" & (cbuf(129).TrimEnd).Replace("""", "") & "'"
                    wSQL += ",'" & (cbuf(130).TrimEnd).Replace("""", "") & "'"
                    wSQL += ",'" & (cbuf(131).TrimEnd).Replace("""", "") & "'"
                    wSQL += ",'" & (cbuf(132).TrimEnd).Replace("""", "") & "'"
                    wSQL += ",'" & (cbuf(133).TrimEnd).Replace("""", "") & "'"
                    wSQL += ",'" & (cbuf(134).TrimEnd).Replace("""", "") & "'"
                    wSQL += ",'" & (cbuf(135).TrimEnd).Replace("""", "") & "'"
                    wSQL += ",'" & (cbuf(136).TrimEnd).Replace("""", "") & "'"
                    wSQL += ",'" & (cbuf(137).TrimEnd).Replace("""", "") & "'"
                    wSQL += ",'" & (cbuf(138).TrimEnd).Replace("""", "") & "'"
                    wSQL += ",'" & (cbuf(139).TrimEnd).Replace("""", "") & "'"
                    ' SEL goes in unquoted, already re-rendered by ToSqlNumber.
                    wSQL += "," & (cbuf(140).TrimEnd).Replace("""", "")
                    ' cbuf(141) was already cleaned before the UPDATE, so this repeat leaves it
                    ' unchanged. It matters only if the UPDATE cleaning is ever removed.
                    cbuf(141) = (cbuf(141).TrimEnd).Replace("""", "")
                    If cbuf(141).Equals("") Then
                        ' An empty CDATE is stored as NULL, matching the UPDATE's CDATE = NULL.
                        wSQL += ",NULL"
                    Else
                        wSQL += ",'" & cbuf(141).Substring(0, 4) & "/" & cbuf(141).Substring(4, 2) & "/" & cbuf(141).Substring(6, 2) & "'"
                    End If
                    cbuf(0) = (cbuf(0).TrimEnd).Replace("""", "")
                    ' An empty NENDO or TUKI is stored here as NULL, the value the UPDATE matched.
                    If cbuf(0).Equals("") Then
                        wSQL += ",NULL"
                    Else
                        ' NENDO is written with the same 'yyyy/MM/dd' text the UPDATE compared
                        ' against, so a later import of the same row finds it.
                        wSQL += ",'" & cbuf(0).Substring(0, 4) & "/" & cbuf(0).Substring(4, 2) & "/" & cbuf(0).Substring(6, 2) & "'"
                    End If
                    cbuf(1) = (cbuf(1).TrimEnd).Replace("""", "")
                    If cbuf(1).Equals("") Then
                        wSQL += ",NULL"
                    Else
                        ' TUKI uses the same conversion, and a value shorter than 8 characters
                        ' throws here too.
                        wSQL += ",'" & cbuf(1).Substring(0, 4) & "/" & cbuf(1).Substring(4, 2) & "/" & cbuf(1).Substring(6, 2) & "'"
                    End If
                    ' Closes the value list. The insert's return value is not examined.
                    wSQL += ")"
                    '------------------------------------------------------------------------
                    'データの挿入
                    '------------------------------------------------------------------------
                    Database.ExecuteSql5(wSQL, -1)

                End If


            End While

            ' Closes the parser on the normal path. The Finally below calls Close again.
            tfp.Close()

            ' logCNT is 0 or more only when one or more rows were read. An empty file adds nothing
            ' and returns False.
            If logCNT >= 0 Then

                ' Adds logCNT, which is N-1 for N rows; for example, 3 rows add 2.
                CheckCount = CheckCount + logCNT
                ' Reached only when one or more rows were read and every row finished without an
                ' exception.
                ImportCsvFile3 = True

            End If

            ' Leaving through Exit Function inside the Try still runs the Finally.
            Exit Function

        Catch ex As Exception
            ' The original exception is kept as the inner one. A FormatException from ToSqlNumber
            ' or an ArgumentOutOfRangeException from a short date field therefore stays visible to
            ' callers.
            Throw New Exception("AKI007AIN " + ex.Message, ex)

        Finally
            ' Covers the exception path, closing the file that is left open when a row fails
            ' partway through.
            If tfp IsNot Nothing Then tfp.Close()
        End Try

    End Function

    ''' <summary>
    ''' Accepts only text that Decimal can parse, and returns it re-rendered so it can be spliced
    ''' into SQL as a numeric literal.
    ''' </summary>
    Private Shared Function ToSqlNumber(ByVal value As String) As String
        ' Trailing spaces and double quotes are removed first. NumberStyles.Float also allows
        ' leading and trailing white space, so " 12 " parses as 12.
        Dim s As String = value.TrimEnd().Replace("""", "")
        ' Decimal keeps up to 28 to 29 significant digits, so large amounts are not rounded the
        ' way a Double would round them.
        Dim d As Decimal
        ' NumberStyles.Float with the invariant culture allows a sign, a "." decimal point and an
        ' exponent, but no thousands separator; for example, "-1.5e2" parses to -150. Empty text,
        ' letters and values outside the Decimal range fail.
        If Not Decimal.TryParse(s, System.Globalization.NumberStyles.Float,
                                System.Globalization.CultureInfo.InvariantCulture, d) Then
            ' The message does not include the rejected text. The Catch in the caller wraps this
            ' exception with its own prefix and keeps it as the inner exception.
            Throw New FormatException("数値項目の形式が不正です")
        End If
        ' Invariant output always uses "." with no exponent or grouping, whatever the server
        ' culture. Trailing zeros given in the input are kept, so "1.50" stays "1.50".
        Return d.ToString(System.Globalization.CultureInfo.InvariantCulture)
    End Function

End Class
