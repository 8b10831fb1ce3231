' Exports the TFPDDATA rows for one NENDO and one HCD to a Shift_JIS CSV file at pPATH, one line
' per row, and counts the lines written. AKI0010OT builds a select whose column list follows the
' order of the CSV fields and runs it through Database.ExecuteSql2. It writes each row as it is
' read, reformatting the date and code columns and copying the rest unchanged. It shares the class
' fields OUTCNT and CheckCount: OUTCNT is reset here and counts written lines, and at the end it
' is added to CheckCount, unless nothing was written, in which case the file is deleted instead.
Imports System.IO
Imports System.Text

Partial Public Class PelneniaTransferCsvExporter

    ''' <summary>
    ''' FPD出力(処理ID:AKI0010OT)
    ''' </summary>
    Public Function AKI0010OT(ByVal pPATH As String, ByVal g年度 As String, gHCD As Integer) As Boolean
        ' Default result; every later path either reaches the True assignment or throws, so
        ' callers see True or an exception.
        AKI0010OT = False
        ' Kept outside the Try so the Finally block can close the reader whether or not the query
        ' or a row conversion failed.
        Dim dBWK11 As System.Data.Odbc.OdbcDataReader = Nothing
        Dim wSql As String = ""
        Dim wRecord As String = ""
        ' Tracks whether objFile still needs closing; it is cleared after the normal close so the
        ' Finally block does not close the writer a second time.
        Dim wOpened As Boolean = False
        ' The select lists 5 key columns, 180 T columns, SEL and CDATE, which is 187 in all. The T
        ' columns come in numbered groups: groups 1 to 4 have three each (T11 to T13 and so on),
        ' groups 5 to 15 have eight each, groups 16 to 27 have six each, and group 28 has eight.
        ' That gives 12 + 88 + 72 + 8 = 180.
        wSql = "select "
        ' Each column gets a tb1_ alias, and the row loop reads fields by that alias. Adding or
        ' renaming a column therefore needs the same change here and in the loop, at the same
        ' position, to keep the CSV field order.
        wSql &= " tb1.NENDO As tb1_NENDO"
        wSql &= ",tb1.TUKI As tb1_TUKI"
        wSql &= ",tb1.TCD As tb1_TCD"
        wSql &= ",tb1.HCD As tb1_HCD"
        wSql &= ",tb1.DIV As tb1_DIV"
        wSql &= ",tb1.T11 As tb1_T11"
        wSql &= ",tb1.T12 As tb1_T12"
        wSql &= ",tb1.T13 As tb1_T13"
        wSql &= ",tb1.T21 As tb1_T21"
        wSql &= ",tb1.T22 As tb1_T22"
        wSql &= ",tb1.T23 As tb1_T23"
        wSql &= ",tb1.T31 As tb1_T31"
        wSql &= ",tb1.T32 As tb1_T32"
        wSql &= ",tb1.T33 As tb1_T33"
        wSql &= ",tb1.T41 As tb1_T41"
        wSql &= ",tb1.T42 As tb1_T42"
        wSql &= ",tb1.T43 As tb1_T43"
        wSql &= ",tb1.T51 As tb1_T51"
        wSql &= ",tb1.T52 As tb1_T52"
        wSql &= ",tb1.T53 As tb1_T53"
        wSql &= ",tb1.T54 As tb1_T54"
        wSql &= ",tb1.T55 As tb1_T55"
        wSql &= ",tb1.T56 As tb1_T56"
        wSql &= ",tb1.T57 As tb1_T57"
        wSql &= ",tb1.T58 As tb1_T58"
        wSql &= ",tb1.T61 As tb1_T61"
        wSql &= ",tb1.T62 As tb1_T62"
        wSql &= ",tb1.T63 As tb1_T63"
        wSql &= ",tb1.T64 As tb1_T64"
        wSql &= ",tb1.T65 As tb1_T65"
        wSql &= ",tb1.T66 As tb1_T66"
        wSql &= ",tb1.T67 As tb1_T67"
        wSql &= ",tb1.T68 As tb1_T68"
        wSql &= ",tb1.T71 As tb1_T71"
        wSql &= ",tb1.T72 As tb1_T72"
        wSql &= ",tb1.T73 As tb1_T73"
        wSql &= ",tb1.T74 As tb1_T74"
        wSql &= ",tb1.T75 As tb1_T75"
        wSql &= ",tb1.T76 As tb1_T76"
        wSql &= ",tb1.T77 As tb1_T77"
        wSql &= ",tb1.T78 As tb1_T78"
        wSql &= ",tb1.T81 As tb1_T81"
        wSql &= ",tb1.T82 As tb1_T82"
        wSql &= ",tb1.T83 As tb1_T83"
        wSql &= ",tb1.T84 As tb1_T84"
        wSql &= ",tb1.T85 As tb1_T85"
        wSql &= ",tb1.T86 As tb1_T86"
        wSql &= ",tb1.T87 As tb1_T87"
        wSql &= ",tb1.T88 As tb1_T88"
        wSql &= ",tb1.T91 As tb1_T91"
        wSql &= ",tb1.T92 As tb1_T92"
        wSql &= ",tb1.T93 As tb1_T93"
        wSql &= ",tb1.T94 As tb1_T94"
        wSql &= ",tb1.T95 As tb1_T95"
        wSql &= ",tb1.T96 As tb1_T96"
        wSql &= ",tb1.T97 As tb1_T97"
        wSql &= ",tb1.T98 As tb1_T98"
        wSql &= ",tb1.T101 As tb1_T101"
        wSql &= ",tb1.T102 As tb1_T102"
        wSql &= ",tb1.T103 As tb1_T103"
        wSql &= ",tb1.T104 As tb1_T104"
        wSql &= ",tb1.T105 As tb1_T105"
        wSql &= ",tb1.T106 As tb1_T106"
        wSql &= ",tb1.T107 As tb1_T107"
        wSql &= ",tb1.T108 As tb1_T108"
        wSql &= ",tb1.T111 As tb1_T111"
        wSql &= ",tb1.T112 As tb1_T112"
        wSql &= ",tb1.T113 As tb1_T113"
        wSql &= ",tb1.T114 As tb1_T114"
        wSql &= ",tb1.T115 As tb1_T115"
        wSql &= ",tb1.T116 As tb1_T116"
        wSql &= ",tb1.T117 As tb1_T117"
        wSql &= ",tb1.T118 As tb1_T118"
        wSql &= ",tb1.T121 As tb1_T121"
        wSql &= ",tb1.T122 As tb1_T122"
        wSql &= ",tb1.T123 As tb1_T123"
        wSql &= ",tb1.T124 As tb1_T124"
        wSql &= ",tb1.T125 As tb1_T125"
        wSql &= ",tb1.T126 As tb1_T126"
        wSql &= ",tb1.T127 As tb1_T127"
        wSql &= ",tb1.T128 As tb1_T128"
        wSql &= ",tb1.T131 As tb1_T131"
        wSql &= ",tb1.T132 As tb1_T132"
        wSql &= ",tb1.T133 As tb1_T133"
        wSql &= ",tb1.T134 As tb1_T134"
        wSql &= ",tb1.T135 As tb1_T135"
        wSql &= ",tb1.T136 As tb1_T136"
        wSql &= ",tb1.T137 As tb1_T137"
        wSql &= ",tb1.T138 As tb1_T138"
        wSql &= ",tb1.T141 As tb1_T141"
        wSql &= ",tb1.T142 As tb1_T142"
        wSql &= ",tb1.T143 As tb1_T143"
        wSql &= ",tb1.T144 As tb1_T144"
        wSql &= ",tb1.T145 As tb1_T145"
        wSql &= ",tb1.T146 As tb1_T146"
        wSql &= ",tb1.T147 As tb1_T147"
        wSql &= ",tb1.T148 As tb1_T148"
        wSql &= ",tb1.T151 As tb1_T151"
        wSql &= ",tb1.T152 As tb1_T152"
        wSql &= ",tb1.T153 As tb1_T153"
        wSql &= ",tb1.T154 As tb1_T154"
        wSql &= ",tb1.T155 As tb1_T155"
        wSql &= ",tb1.T156 As tb1_T156"
        wSql &= ",tb1.T157 As tb1_T157"
        wSql &= ",tb1.T158 As tb1_T158"
        wSql &= ",tb1.T161 As tb1_T161"
        wSql &= ",tb1.T162 As tb1_T162"
        wSql &= ",tb1.T163 As tb1_T163"
        wSql &= ",tb1.T164 As tb1_T164"
        wSql &= ",tb1.T165 As tb1_T165"
        wSql &= ",tb1.T166 As tb1_T166"
        wSql &= ",tb1.T171 As tb1_T171"
        wSql &= ",tb1.T172 As tb1_T172"
        wSql &= ",tb1.T173 As tb1_T173"
        wSql &= ",tb1.T174 As tb1_T174"
        wSql &= ",tb1.T175 As tb1_T175"
        wSql &= ",tb1.T176 As tb1_T176"
        wSql &= ",tb1.T181 As tb1_T181"
        wSql &= ",tb1.T182 As tb1_T182"
        wSql &= ",tb1.T183 As tb1_T183"
        wSql &= ",tb1.T184 As tb1_T184"
        wSql &= ",tb1.T185 As tb1_T185"
        wSql &= ",tb1.T186 As tb1_T186"
        wSql &= ",tb1.T191 As tb1_T191"
        wSql &= ",tb1.T192 As tb1_T192"
        wSql &= ",tb1.T193 As tb1_T193"
        wSql &= ",tb1.T194 As tb1_T194"
        wSql &= ",tb1.T195 As tb1_T195"
        wSql &= ",tb1.T196 As tb1_T196"
        wSql &= ",tb1.T201 As tb1_T201"
        wSql &= ",tb1.T202 As tb1_T202"
        wSql &= ",tb1.T203 As tb1_T203"
        wSql &= ",tb1.T204 As tb1_T204"
        wSql &= ",tb1.T205 As tb1_T205"
        wSql &= ",tb1.T206 As tb1_T206"
        wSql &= ",tb1.T211 As tb1_T211"
        wSql &= ",tb1.T212 As tb1_T212"
        wSql &= ",tb1.T213 As tb1_T213"
        wSql &= ",tb1.T214 As tb1_T214"
        wSql &= ",tb1.T215 As tb1_T215"
        wSql &= ",tb1.T216 As tb1_T216"
        wSql &= ",tb1.T221 As tb1_T221"
        wSql &= ",tb1.T222 As tb1_T222"
        wSql &= ",tb1.T223 As tb1_T223"
        wSql &= ",tb1.T224 As tb1_T224"
        wSql &= ",tb1.T225 As tb1_T225"
        wSql &= ",tb1.T226 As tb1_T226"
        wSql &= ",tb1.T231 As tb1_T231"
        wSql &= ",tb1.T232 As tb1_T232"
        wSql &= ",tb1.T233 As tb1_T233"
        wSql &= ",tb1.T234 As tb1_T234"
        wSql &= ",tb1.T235 As tb1_T235"
        wSql &= ",tb1.T236 As tb1_T236"
        wSql &= ",tb1.T241 As tb1_T241"
        wSql &= ",tb1.T242 As tb1_T242"
        wSql &= ",tb1.T243 As tb1_T243"
        wSql &= ",tb1.T244 As tb1_T244"
        wSql &= ",tb1.T245 As tb1_T245"
        wSql &= ",tb1.T246 As tb1_T246"
        wSql &= ",tb1.T251 As tb1_T251"
        wSql &= ",tb1.T252 As tb1_T252"
        wSql &= ",tb1.T253 As tb1_T253"
        wSql &= ",tb1.T254 As tb1_T254"
        wSql &= ",tb1.T255 As tb1_T255"
        wSql &= ",tb1.T256 As tb1_T256"
        wSql &= ",tb1.T261 As tb1_T261"
        wSql &= ",tb1.T262 As tb1_T262"
        wSql &= ",tb1.T263 As tb1_T263"
        wSql &= ",tb1.T264 As tb1_T264"
        wSql &= ",tb1.T265 As tb1_T265"
        wSql &= ",tb1.T266 As tb1_T266"
        wSql &= ",tb1.T271 As tb1_T271"
        wSql &= ",tb1.T272 As tb1_T272"
        wSql &= ",tb1.T273 As tb1_T273"
        wSql &= ",tb1.T274 As tb1_T274"
        wSql &= ",tb1.T275 As tb1_T275"
        wSql &= ",tb1.T276 As tb1_T276"
        wSql &= ",tb1.T281 As tb1_T281"
        wSql &= ",tb1.T282 As tb1_T282"
        wSql &= ",tb1.T283 As tb1_T283"
        wSql &= ",tb1.T284 As tb1_T284"
        wSql &= ",tb1.T285 As tb1_T285"
        wSql &= ",tb1.T286 As tb1_T286"
        wSql &= ",tb1.T287 As tb1_T287"
        wSql &= ",tb1.T288 As tb1_T288"
        ' SEL and CDATE close the column list and are written last, after T288.
        wSql &= ",tb1.SEL As tb1_SEL"
        wSql &= ",tb1.CDATE As tb1_CDATE"
        wSql &= " from TFPDDATA As tb1 "
        ' The year is put inside single quotes with each apostrophe doubled, so a quote in g年度
        ' stays part of the literal. gHCD is an Integer, so its text can only be digits and an
        ' optional minus sign.
        wSql &= "  where tb1.NENDO='" & Replace(g年度, "'", "''") & "' AND tb1.HCD=" & gHCD
        ' Rows come out sorted by the five key columns, so the CSV lines follow the same order.
        wSql &= " ORDER BY NENDO,TUKI,TCD,HCD,DIV"
        'CSVファイルオープン
        Dim wEnc As Encoding = System.Text.Encoding.GetEncoding(932) ' Shift_JIS
        ' Append is False, so an existing file at pPATH is overwritten. The writer is created
        ' before the Try, so a failure here does not get the AKI0010OT prefix, and the Finally
        ' block does not run for it.
        Dim objFile As New StreamWriter(pPATH, False, wEnc)
        wOpened = True
        Try
            ' OUTCNT is a class field. It is reset at the start of each export, because the
            ' Finally block uses it to decide whether to delete the file and how much to add to
            ' CheckCount.
            OUTCNT = 0
            ' The reader returned here is closed in the Finally block, on success and on error
            ' alike.
            dBWK11 = Database.ExecuteSql2(wSql, -1)
            ' With no matching rows the loop is skipped and the empty file is closed. OUTCNT stays
            ' 0, so the Finally block then deletes the file.
            If dBWK11.HasRows Then
                While dBWK11.Read
                    ' Each row's line is rebuilt from an empty string. Every field after the first
                    ' is prefixed with a comma, so the fields stay in select order.
                    wRecord = ""
                    ' NENDO is read as text and parsed as a date, then written in double quotes as
                    ' eight digits. For example, "2023/04/01" becomes "20230401". A value
                    ' DateTime.Parse cannot read throws and ends the export through the Catch
                    ' block.
                    wRecord &= """" & DateTime.Parse(CStr(dBWK11("tb1_NENDO"))).ToString("yyyyMMdd") & """"
                    ' TUKI gets the same date parsing and quoting as NENDO, so it also has to hold
                    ' a full date that parses, not a bare month number.
                    wRecord &= ",""" & DateTime.Parse(CStr(dBWK11("tb1_TUKI"))).ToString("yyyyMMdd") & """"
                    ' TCD is copied as it comes back from the reader, with no quoting or padding.
                    wRecord &= "," & dBWK11("tb1_TCD")
                    ' HCD is run through Val and zero-padded to three digits, so 7 is written as
                    ' 007. Values above 999 keep all their digits.
                    wRecord &= "," & Val(dBWK11("tb1_HCD")).ToString("000")
                    ' DIV is padded to two digits the same way, so 3 becomes 03.
                    wRecord &= "," & Val(dBWK11("tb1_DIV")).ToString("00")
                    ' The T columns are appended unquoted, in the same sequence as the select. A
                    ' value holding a comma would therefore split into extra CSV fields.
                    wRecord &= "," & dBWK11("tb1_T11")
                    wRecord &= "," & dBWK11("tb1_T12")
                    wRecord &= "," & dBWK11("tb1_T13")
                    wRecord &= "," & dBWK11("tb1_T21")
                    wRecord &= "," & dBWK11("tb1_T22")
                    wRecord &= "," & dBWK11("tb1_T23")
                    wRecord &= "," & dBWK11("tb1_T31")
                    wRecord &= "," & dBWK11("tb1_T32")
                    wRecord &= "," & dBWK11("tb1_T33")
                    wRecord &= "," & dBWK11("tb1_T41")
                    wRecord &= "," & dBWK11("tb1_T42")
                    wRecord &= "," & dBWK11("tb1_T43")
                    wRecord &= "," & dBWK11("tb1_T51")
                    wRecord &= "," & dBWK11("tb1_T52")
                    wRecord &= "," & dBWK11("tb1_T53")
                    wRecord &= "," & dBWK11("tb1_T54")
                    wRecord &= "," & dBWK11("tb1_T55")
                    wRecord &= "," & dBWK11("tb1_T56")
                    wRecord &= "," & dBWK11("tb1_T57")
                    wRecord &= "," & dBWK11("tb1_T58")
                    wRecord &= "," & dBWK11("tb1_T61")
                    wRecord &= "," & dBWK11("tb1_T62")
                    wRecord &= "," & dBWK11("tb1_T63")
                    wRecord &= "," & dBWK11("tb1_T64")
                    wRecord &= "," & dBWK11("tb1_T65")
                    wRecord &= "," & dBWK11("tb1_T66")
                    wRecord &= "," & dBWK11("tb1_T67")
                    wRecord &= "," & dBWK11("tb1_T68")
                    wRecord &= "," & dBWK11("tb1_T71")
                    wRecord &= "," & dBWK11("tb1_T72")
                    wRecord &= "," & dBWK11("tb1_T73")
                    wRecord &= "," & dBWK11("tb1_T74")
                    wRecord &= "," & dBWK11("tb1_T75")
                    wRecord &= "," & dBWK11("tb1_T76")
                    wRecord &= "," & dBWK11("tb1_T77")
                    wRecord &= "," & dBWK11("tb1_T78")
                    wRecord &= "," & dBWK11("tb1_T81")
                    wRecord &= "," & dBWK11("tb1_T82")
                    wRecord &= "," & dBWK11("tb1_T83")
                    wRecord &= "," & dBWK11("tb1_T84")
                    wRecord &= "," & dBWK11("tb1_T85")
                    wRecord &= "," & dBWK11("tb1_T86")
                    wRecord &= "," & dBWK11("tb1_T87")
                    wRecord &= "," & dBWK11("tb1_T88")
                    wRecord &= "," & dBWK11("tb1_T91")
                    wRecord &= "," & dBWK11("tb1_T92")
                    wRecord &= "," & dBWK11("tb1_T93")
                    wRecord &= "," & dBWK11("tb1_T94")
                    wRecord &= "," & dBWK11("tb1_T95")
                    wRecord &= "," & dBWK11("tb1_T96")
                    wRecord &= "," & dBWK11("tb1_T97")
                    wRecord &= "," & dBWK11("tb1_T98")
                    wRecord &= "," & dBWK11("tb1_T101")
                    wRecord &= "," & dBWK11("tb1_T102")
                    wRecord &= "," & dBWK11("tb1_T103")
                    wRecord &= "," & dBWK11("tb1_T104")
                    wRecord &= "," & dBWK11("tb1_T105")
                    wRecord &= "," & dBWK11("tb1_T106")
                    wRecord &= "," & dBWK11("tb1_T107")
                    wRecord &= "," & dBWK11("tb1_T108")
                    wRecord &= "," & dBWK11("tb1_T111")
                    wRecord &= "," & dBWK11("tb1_T112")
                    wRecord &= "," & dBWK11("tb1_T113")
                    wRecord &= "," & dBWK11("tb1_T114")
                    wRecord &= "," & dBWK11("tb1_T115")
                    wRecord &= "," & dBWK11("tb1_T116")
                    wRecord &= "," & dBWK11("tb1_T117")
                    wRecord &= "," & dBWK11("tb1_T118")
                    wRecord &= "," & dBWK11("tb1_T121")
                    wRecord &= "," & dBWK11("tb1_T122")
                    wRecord &= "," & dBWK11("tb1_T123")
                    wRecord &= "," & dBWK11("tb1_T124")
                    wRecord &= "," & dBWK11("tb1_T125")
                    wRecord &= "," & dBWK11("tb1_T126")
                    wRecord &= "," & dBWK11("tb1_T127")
                    wRecord &= "," & dBWK11("tb1_T128")
                    wRecord &= "," & dBWK11("tb1_T131")
                    wRecord &= "," & dBWK11("tb1_T132")
                    wRecord &= "," & dBWK11("tb1_T133")
                    wRecord &= "," & dBWK11("tb1_T134")
                    wRecord &= "," & dBWK11("tb1_T135")
                    wRecord &= "," & dBWK11("tb1_T136")
                    wRecord &= "," & dBWK11("tb1_T137")
                    wRecord &= "," & dBWK11("tb1_T138")
                    wRecord &= "," & dBWK11("tb1_T141")
                    wRecord &= "," & dBWK11("tb1_T142")
                    wRecord &= "," & dBWK11("tb1_T143")
                    wRecord &= "," & dBWK11("tb1_T144")
                    wRecord &= "," & dBWK11("tb1_T145")
                    wRecord &= "," & dBWK11("tb1_T146")
                    wRecord &= "," & dBWK11("tb1_T147")
                    wRecord &= "," & dBWK11("tb1_T148")
                    wRecord &= "," & dBWK11("tb1_T151")
                    wRecord &= "," & dBWK11("tb1_T152")
                    wRecord &= "," & dBWK11("tb1_T153")
                    wRecord &= "," & dBWK11("tb1_T154")
                    wRecord &= "," & dBWK11("tb1_T155")
                    wRecord &= "," & dBWK11("tb1_T156")
                    wRecord &= "," & dBWK11("tb1_T157")
                    wRecord &= "," & dBWK11("tb1_T158")
                    wRecord &= "," & dBWK11("tb1_T161")
                    wRecord &= "," & dBWK11("tb1_T162")
                    wRecord &= "," & dBWK11("tb1_T163")
                    wRecord &= "," & dBWK11("tb1_T164")
                    wRecord &= "," & dBWK11("tb1_T165")
                    wRecord &= "," & dBWK11("tb1_T166")
                    wRecord &= "," & dBWK11("tb1_T171")
                    wRecord &= "," & dBWK11("tb1_T172")
                    wRecord &= "," & dBWK11("tb1_T173")
                    wRecord &= "," & dBWK11("tb1_T174")
                    wRecord &= "," & dBWK11("tb1_T175")
                    wRecord &= "," & dBWK11("tb1_T176")
                    wRecord &= "," & dBWK11("tb1_T181")
                    wRecord &= "," & dBWK11("tb1_T182")
                    wRecord &= "," & dBWK11("tb1_T183")
                    wRecord &= "," & dBWK11("tb1_T184")
                    wRecord &= "," & dBWK11("tb1_T185")
                    wRecord &= "," & dBWK11("tb1_T186")
                    wRecord &= "," & dBWK11("tb1_T191")
                    wRecord &= "," & dBWK11("tb1_T192")
                    wRecord &= "," & dBWK11("tb1_T193")
                    wRecord &= "," & dBWK11("tb1_T194")
                    wRecord &= "," & dBWK11("tb1_T195")
                    wRecord &= "," & dBWK11("tb1_T196")
                    wRecord &= "," & dBWK11("tb1_T201")
                    wRecord &= "," & dBWK11("tb1_T202")
                    wRecord &= "," & dBWK11("tb1_T203")
                    wRecord &= "," & dBWK11("tb1_T204")
                    wRecord &= "," & dBWK11("tb1_T205")
                    wRecord &= "," & dBWK11("tb1_T206")
                    wRecord &= "," & dBWK11("tb1_T211")
                    wRecord &= "," & dBWK11("tb1_T212")
                    wRecord &= "," & dBWK11("tb1_T213")
                    wRecord &= "," & dBWK11("tb1_T214")
                    wRecord &= "," & dBWK11("tb1_T215")
                    wRecord &= "," & dBWK11("tb1_T216")
                    wRecord &= "," & dBWK11("tb1_T221")
                    wRecord &= "," & dBWK11("tb1_T222")
                    wRecord &= "," & dBWK11("tb1_T223")
                    wRecord &= "," & dBWK11("tb1_T224")
                    wRecord &= "," & dBWK11("tb1_T225")
                    wRecord &= "," & dBWK11("tb1_T226")
                    wRecord &= "," & dBWK11("tb1_T231")
                    wRecord &= "," & dBWK11("tb1_T232")
                    wRecord &= "," & dBWK11("tb1_T233")
                    wRecord &= "," & dBWK11("tb1_T234")
                    wRecord &= "," & dBWK11("tb1_T235")
                    wRecord &= "," & dBWK11("tb1_T236")
                    wRecord &= "," & dBWK11("tb1_T241")
                    wRecord &= "," & dBWK11("tb1_T242")
                    wRecord &= "," & dBWK11("tb1_T243")
                    wRecord &= "," & dBWK11("tb1_T244")
                    wRecord &= "," & dBWK11("tb1_T245")
                    wRecord &= "," & dBWK11("tb1_T246")
                    wRecord &= "," & dBWK11("tb1_T251")
                    wRecord &= "," & dBWK11("tb1_T252")
                    wRecord &= "," & dBWK11("tb1_T253")
                    wRecord &= "," & dBWK11("tb1_T254")
                    wRecord &= "," & dBWK11("tb1_T255")
                    wRecord &= "," & dBWK11("tb1_T256")
                    wRecord &= "," & dBWK11("tb1_T261")
                    wRecord &= "," & dBWK11("tb1_T262")
                    wRecord &= "," & dBWK11("tb1_T263")
                    wRecord &= "," & dBWK11("tb1_T264")
                    wRecord &= "," & dBWK11("tb1_T265")
                    wRecord &= "," & dBWK11("tb1_T266")
                    wRecord &= "," & dBWK11("tb1_T271")
                    wRecord &= "," & dBWK11("tb1_T272")
                    wRecord &= "," & dBWK11("tb1_T273")
                    wRecord &= "," & dBWK11("tb1_T274")
                    wRecord &= "," & dBWK11("tb1_T275")
                    wRecord &= "," & dBWK11("tb1_T276")
                    wRecord &= "," & dBWK11("tb1_T281")
                    wRecord &= "," & dBWK11("tb1_T282")
                    wRecord &= "," & dBWK11("tb1_T283")
                    wRecord &= "," & dBWK11("tb1_T284")
                    wRecord &= "," & dBWK11("tb1_T285")
                    wRecord &= "," & dBWK11("tb1_T286")
                    wRecord &= "," & dBWK11("tb1_T287")
                    wRecord &= "," & dBWK11("tb1_T288")
                    ' SEL is written unquoted, like the T columns.
                    wRecord &= "," & dBWK11("tb1_SEL")
                    ' A null CDATE leaves an empty last field, and the line then ends with a bare
                    ' comma.
                    If IsDBNull(dBWK11("tb1_CDATE")) Then
                        wRecord &= ","
                    Else
                        ' A non-null CDATE is parsed and written as a quoted yyyyMMdd date, in the
                        ' same way as NENDO and TUKI.
                        wRecord &= ",""" & DateTime.Parse(CStr(dBWK11("tb1_CDATE"))).ToString("yyyyMMdd") & """"
                    End If
                    ' The finished line, which may end with a comma after a null CDATE, is passed
                    ' through TrimTrailingComma before it is written.
                    objFile.WriteLine(TrimTrailingComma(wRecord))
                    ' OUTCNT goes up only after a line is written. If a later row fails, it still
                    ' holds the number of lines already in the file.
                    OUTCNT += 1
                End While
            End If
            ' A normal close flushes the writer, so the file holds every line before the function
            ' reports success.
            objFile.Close()
            ' Cleared right after the normal close, so the Finally block knows the writer is
            ' already closed.
            wOpened = False
            ' Only reached when every row was written and the file was closed without error.
            AKI0010OT = True
        Catch ex As Exception
            ' The exception is rethrown with the method name added to its message and the original
            ' kept as InnerException. The Finally block still runs first, closing the reader and
            ' the writer.
            Throw New Exception("AKI0010OT " & ex.Message, ex)
        Finally
            ' Closing the reader here covers both the normal path and a query or conversion
            ' failure partway through the rows.
            If dBWK11 IsNot Nothing Then dBWK11.Close()
            ' wOpened is still True only if an exception came before the normal close. The writer
            ' is closed here so the file is not left locked.
            If wOpened Then
                objFile.Close()
            End If
            ' Runs on success and after an exception alike. If no line was written, the file is
            ' removed so no empty CSV is left behind. If a failure came after some lines were
            ' written, the partial file is kept.
            If OUTCNT = 0 And File.Exists(pPATH) Then
                File.Delete(pPATH)
            Else
                ' Adds this export's line count to the running CheckCount field. This also happens
                ' after a failure partway through, using the lines that did reach the file.
                CheckCount += OUTCNT
            End If
        End Try
    End Function

End Class
