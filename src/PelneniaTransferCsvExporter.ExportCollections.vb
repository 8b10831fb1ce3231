' Exports one year's rows of the 徴収金 table for one HCD value to a Shift-JIS CSV file, with one
' line per row. ExportCollections builds a SELECT statement and then reads the result in a loop.
' The select list and the loop's concatenation follow the same order, so each alias lands in a
' fixed CSV position. It queries through Database.ExecuteSql2, writes with a StreamWriter and
' updates the class counters OUTCNT and CheckCount. When no line is written the output file is
' removed, and a failure during the query or the writing is rethrown with an "AKI0020OT " prefix.
Imports System.Data.Odbc
Imports System.IO

Partial Public Class PelneniaTransferCsvExporter

    '**********************************************************************************
    '処理名：データダウンロード（徴収金のデータをCSVファイルに出力）
    '
    '関数名：Function ExportCollections
    '引数　：pPATH     :出力パス
    '**********************************************************************************
    Public Function ExportCollections(ByVal pPATH As String, ByVal g年度 As String, ByVal gHCD As Integer) As Boolean
        ' reader starts as Nothing so the Finally block can tell whether the query ever returned a
        ' reader before it tries to close one.
        Dim reader As OdbcDataReader = Nothing
        ' The whole statement is built as text in SQLSTR and sent in one call; no value is passed
        ' as a parameter.
        Dim SQLSTR As String = ""
        ' Holds one CSV line at a time and is reset to empty at the start of each row.
        Dim 出力データ As String = ""
        ' sw is created before the Try and is closed either at the end of the Try or in the
        ' Finally, depending on fileopenf.
        Dim sw As StreamWriter = Nothing
        ' fileopenf tracks whether sw still needs closing. It is set True right after the writer
        ' opens and False after the normal close, so the Finally block closes the file only on the
        ' error path and not twice.
        Dim fileopenf As Boolean = False
        ' The select list fixes the CSV column order, because the read loop reads the same tb1_
        ' aliases in the same sequence. Adding, removing or moving a column here needs the
        ' matching change in the loop.
        SQLSTR = "select "
        ' The five key columns come first (NENDO, TUKI, TCD, HCD and DIV) and are also the sort
        ' keys.
        SQLSTR += " tb1.NENDO As tb1_NENDO"
        SQLSTR += ",tb1.TUKI As tb1_TUKI"
        SQLSTR += ",tb1.TCD As tb1_TCD"
        SQLSTR += ",tb1.HCD As tb1_HCD"
        SQLSTR += ",tb1.DIV As tb1_DIV"
        ' The amount columns run in groups of six, from T11–T16 through T311–T316. That is 31
        ' groups and 186 columns before the irregular block below.
        SQLSTR += ",tb1.T11 As tb1_T11"
        SQLSTR += ",tb1.T12 As tb1_T12"
        SQLSTR += ",tb1.T13 As tb1_T13"
        SQLSTR += ",tb1.T14 As tb1_T14"
        SQLSTR += ",tb1.T15 As tb1_T15"
        SQLSTR += ",tb1.T16 As tb1_T16"
        SQLSTR += ",tb1.T21 As tb1_T21"
        SQLSTR += ",tb1.T22 As tb1_T22"
        SQLSTR += ",tb1.T23 As tb1_T23"
        SQLSTR += ",tb1.T24 As tb1_T24"
        SQLSTR += ",tb1.T25 As tb1_T25"
        SQLSTR += ",tb1.T26 As tb1_T26"
        SQLSTR += ",tb1.T31 As tb1_T31"
        SQLSTR += ",tb1.T32 As tb1_T32"
        SQLSTR += ",tb1.T33 As tb1_T33"
        SQLSTR += ",tb1.T34 As tb1_T34"
        SQLSTR += ",tb1.T35 As tb1_T35"
        SQLSTR += ",tb1.T36 As tb1_T36"
        SQLSTR += ",tb1.T41 As tb1_T41"
        SQLSTR += ",tb1.T42 As tb1_T42"
        SQLSTR += ",tb1.T43 As tb1_T43"
        SQLSTR += ",tb1.T44 As tb1_T44"
        SQLSTR += ",tb1.T45 As tb1_T45"
        SQLSTR += ",tb1.T46 As tb1_T46"
        SQLSTR += ",tb1.T51 As tb1_T51"
        SQLSTR += ",tb1.T52 As tb1_T52"
        SQLSTR += ",tb1.T53 As tb1_T53"
        SQLSTR += ",tb1.T54 As tb1_T54"
        SQLSTR += ",tb1.T55 As tb1_T55"
        SQLSTR += ",tb1.T56 As tb1_T56"
        SQLSTR += ",tb1.T61 As tb1_T61"
        SQLSTR += ",tb1.T62 As tb1_T62"
        SQLSTR += ",tb1.T63 As tb1_T63"
        SQLSTR += ",tb1.T64 As tb1_T64"
        SQLSTR += ",tb1.T65 As tb1_T65"
        SQLSTR += ",tb1.T66 As tb1_T66"
        SQLSTR += ",tb1.T71 As tb1_T71"
        SQLSTR += ",tb1.T72 As tb1_T72"
        SQLSTR += ",tb1.T73 As tb1_T73"
        SQLSTR += ",tb1.T74 As tb1_T74"
        SQLSTR += ",tb1.T75 As tb1_T75"
        SQLSTR += ",tb1.T76 As tb1_T76"
        SQLSTR += ",tb1.T81 As tb1_T81"
        SQLSTR += ",tb1.T82 As tb1_T82"
        SQLSTR += ",tb1.T83 As tb1_T83"
        SQLSTR += ",tb1.T84 As tb1_T84"
        SQLSTR += ",tb1.T85 As tb1_T85"
        SQLSTR += ",tb1.T86 As tb1_T86"
        SQLSTR += ",tb1.T91 As tb1_T91"
        SQLSTR += ",tb1.T92 As tb1_T92"
        SQLSTR += ",tb1.T93 As tb1_T93"
        SQLSTR += ",tb1.T94 As tb1_T94"
        SQLSTR += ",tb1.T95 As tb1_T95"
        SQLSTR += ",tb1.T96 As tb1_T96"
        SQLSTR += ",tb1.T101 As tb1_T101"
        SQLSTR += ",tb1.T102 As tb1_T102"
        SQLSTR += ",tb1.T103 As tb1_T103"
        SQLSTR += ",tb1.T104 As tb1_T104"
        SQLSTR += ",tb1.T105 As tb1_T105"
        SQLSTR += ",tb1.T106 As tb1_T106"
        SQLSTR += ",tb1.T111 As tb1_T111"
        SQLSTR += ",tb1.T112 As tb1_T112"
        SQLSTR += ",tb1.T113 As tb1_T113"
        SQLSTR += ",tb1.T114 As tb1_T114"
        SQLSTR += ",tb1.T115 As tb1_T115"
        SQLSTR += ",tb1.T116 As tb1_T116"
        SQLSTR += ",tb1.T121 As tb1_T121"
        SQLSTR += ",tb1.T122 As tb1_T122"
        SQLSTR += ",tb1.T123 As tb1_T123"
        SQLSTR += ",tb1.T124 As tb1_T124"
        SQLSTR += ",tb1.T125 As tb1_T125"
        SQLSTR += ",tb1.T126 As tb1_T126"
        SQLSTR += ",tb1.T131 As tb1_T131"
        SQLSTR += ",tb1.T132 As tb1_T132"
        SQLSTR += ",tb1.T133 As tb1_T133"
        SQLSTR += ",tb1.T134 As tb1_T134"
        SQLSTR += ",tb1.T135 As tb1_T135"
        SQLSTR += ",tb1.T136 As tb1_T136"
        SQLSTR += ",tb1.T141 As tb1_T141"
        SQLSTR += ",tb1.T142 As tb1_T142"
        SQLSTR += ",tb1.T143 As tb1_T143"
        SQLSTR += ",tb1.T144 As tb1_T144"
        SQLSTR += ",tb1.T145 As tb1_T145"
        SQLSTR += ",tb1.T146 As tb1_T146"
        SQLSTR += ",tb1.T151 As tb1_T151"
        SQLSTR += ",tb1.T152 As tb1_T152"
        SQLSTR += ",tb1.T153 As tb1_T153"
        SQLSTR += ",tb1.T154 As tb1_T154"
        SQLSTR += ",tb1.T155 As tb1_T155"
        SQLSTR += ",tb1.T156 As tb1_T156"
        SQLSTR += ",tb1.T161 As tb1_T161"
        SQLSTR += ",tb1.T162 As tb1_T162"
        SQLSTR += ",tb1.T163 As tb1_T163"
        SQLSTR += ",tb1.T164 As tb1_T164"
        SQLSTR += ",tb1.T165 As tb1_T165"
        SQLSTR += ",tb1.T166 As tb1_T166"
        SQLSTR += ",tb1.T171 As tb1_T171"
        SQLSTR += ",tb1.T172 As tb1_T172"
        SQLSTR += ",tb1.T173 As tb1_T173"
        SQLSTR += ",tb1.T174 As tb1_T174"
        SQLSTR += ",tb1.T175 As tb1_T175"
        SQLSTR += ",tb1.T176 As tb1_T176"
        SQLSTR += ",tb1.T181 As tb1_T181"
        SQLSTR += ",tb1.T182 As tb1_T182"
        SQLSTR += ",tb1.T183 As tb1_T183"
        SQLSTR += ",tb1.T184 As tb1_T184"
        SQLSTR += ",tb1.T185 As tb1_T185"
        SQLSTR += ",tb1.T186 As tb1_T186"
        SQLSTR += ",tb1.T191 As tb1_T191"
        SQLSTR += ",tb1.T192 As tb1_T192"
        SQLSTR += ",tb1.T193 As tb1_T193"
        SQLSTR += ",tb1.T194 As tb1_T194"
        SQLSTR += ",tb1.T195 As tb1_T195"
        SQLSTR += ",tb1.T196 As tb1_T196"
        SQLSTR += ",tb1.T201 As tb1_T201"
        SQLSTR += ",tb1.T202 As tb1_T202"
        SQLSTR += ",tb1.T203 As tb1_T203"
        SQLSTR += ",tb1.T204 As tb1_T204"
        SQLSTR += ",tb1.T205 As tb1_T205"
        SQLSTR += ",tb1.T206 As tb1_T206"
        SQLSTR += ",tb1.T211 As tb1_T211"
        SQLSTR += ",tb1.T212 As tb1_T212"
        SQLSTR += ",tb1.T213 As tb1_T213"
        SQLSTR += ",tb1.T214 As tb1_T214"
        SQLSTR += ",tb1.T215 As tb1_T215"
        SQLSTR += ",tb1.T216 As tb1_T216"
        SQLSTR += ",tb1.T221 As tb1_T221"
        SQLSTR += ",tb1.T222 As tb1_T222"
        SQLSTR += ",tb1.T223 As tb1_T223"
        SQLSTR += ",tb1.T224 As tb1_T224"
        SQLSTR += ",tb1.T225 As tb1_T225"
        SQLSTR += ",tb1.T226 As tb1_T226"
        SQLSTR += ",tb1.T231 As tb1_T231"
        SQLSTR += ",tb1.T232 As tb1_T232"
        SQLSTR += ",tb1.T233 As tb1_T233"
        SQLSTR += ",tb1.T234 As tb1_T234"
        SQLSTR += ",tb1.T235 As tb1_T235"
        SQLSTR += ",tb1.T236 As tb1_T236"
        SQLSTR += ",tb1.T241 As tb1_T241"
        SQLSTR += ",tb1.T242 As tb1_T242"
        SQLSTR += ",tb1.T243 As tb1_T243"
        SQLSTR += ",tb1.T244 As tb1_T244"
        SQLSTR += ",tb1.T245 As tb1_T245"
        SQLSTR += ",tb1.T246 As tb1_T246"
        SQLSTR += ",tb1.T251 As tb1_T251"
        SQLSTR += ",tb1.T252 As tb1_T252"
        SQLSTR += ",tb1.T253 As tb1_T253"
        SQLSTR += ",tb1.T254 As tb1_T254"
        SQLSTR += ",tb1.T255 As tb1_T255"
        SQLSTR += ",tb1.T256 As tb1_T256"
        SQLSTR += ",tb1.T261 As tb1_T261"
        SQLSTR += ",tb1.T262 As tb1_T262"
        SQLSTR += ",tb1.T263 As tb1_T263"
        SQLSTR += ",tb1.T264 As tb1_T264"
        SQLSTR += ",tb1.T265 As tb1_T265"
        SQLSTR += ",tb1.T266 As tb1_T266"
        SQLSTR += ",tb1.T271 As tb1_T271"
        SQLSTR += ",tb1.T272 As tb1_T272"
        SQLSTR += ",tb1.T273 As tb1_T273"
        SQLSTR += ",tb1.T274 As tb1_T274"
        SQLSTR += ",tb1.T275 As tb1_T275"
        SQLSTR += ",tb1.T276 As tb1_T276"
        SQLSTR += ",tb1.T281 As tb1_T281"
        SQLSTR += ",tb1.T282 As tb1_T282"
        SQLSTR += ",tb1.T283 As tb1_T283"
        SQLSTR += ",tb1.T284 As tb1_T284"
        SQLSTR += ",tb1.T285 As tb1_T285"
        SQLSTR += ",tb1.T286 As tb1_T286"
        SQLSTR += ",tb1.T291 As tb1_T291"
        SQLSTR += ",tb1.T292 As tb1_T292"
        SQLSTR += ",tb1.T293 As tb1_T293"
        SQLSTR += ",tb1.T294 As tb1_T294"
        SQLSTR += ",tb1.T295 As tb1_T295"
        SQLSTR += ",tb1.T296 As tb1_T296"
        SQLSTR += ",tb1.T301 As tb1_T301"
        SQLSTR += ",tb1.T302 As tb1_T302"
        SQLSTR += ",tb1.T303 As tb1_T303"
        SQLSTR += ",tb1.T304 As tb1_T304"
        SQLSTR += ",tb1.T305 As tb1_T305"
        SQLSTR += ",tb1.T306 As tb1_T306"
        SQLSTR += ",tb1.T311 As tb1_T311"
        SQLSTR += ",tb1.T312 As tb1_T312"
        SQLSTR += ",tb1.T313 As tb1_T313"
        SQLSTR += ",tb1.T314 As tb1_T314"
        SQLSTR += ",tb1.T315 As tb1_T315"
        SQLSTR += ",tb1.T316 As tb1_T316"
        ' After T316 the list jumps to T324 and T325 alone, then resumes full groups with
        ' T331–T346. That gives 200 T columns in all, and the output loop keeps exactly the same
        ' gap.
        SQLSTR += ",tb1.T324 As tb1_T324"
        SQLSTR += ",tb1.T325 As tb1_T325"
        SQLSTR += ",tb1.T331 As tb1_T331"
        SQLSTR += ",tb1.T332 As tb1_T332"
        SQLSTR += ",tb1.T333 As tb1_T333"
        SQLSTR += ",tb1.T334 As tb1_T334"
        SQLSTR += ",tb1.T335 As tb1_T335"
        SQLSTR += ",tb1.T336 As tb1_T336"
        SQLSTR += ",tb1.T341 As tb1_T341"
        SQLSTR += ",tb1.T342 As tb1_T342"
        SQLSTR += ",tb1.T343 As tb1_T343"
        SQLSTR += ",tb1.T344 As tb1_T344"
        SQLSTR += ",tb1.T345 As tb1_T345"
        SQLSTR += ",tb1.T346 As tb1_T346"
        ' SEL and CDATE close the list, which makes 207 selected columns and therefore 207 fields
        ' per built line.
        SQLSTR += ",tb1.SEL As tb1_SEL"
        SQLSTR += ",tb1.CDATE As tb1_CDATE"
        ' tb1 is the only table in FROM, so the unqualified names in ORDER BY resolve to its
        ' columns.
        SQLSTR += " from 徴収金 As tb1 "
        ' The year arrives as text and is placed inside a quoted literal with each single quote
        ' doubled, so a value such as O'X becomes 'O''X' and does not end the literal early. gHCD
        ' is an Integer and is appended as bare digits.
        SQLSTR += "  where tb1.NENDO='" & Replace(g年度, "'", "''") & "' AND tb1.HCD=" & gHCD
        ' Rows come out ordered by NENDO, then TUKI, TCD, HCD and DIV, so lines for the same keys
        ' sit together in the file.
        SQLSTR += " ORDER BY NENDO,TUKI,TCD,HCD,DIV"

        ' Set first so the result is False unless the Try block reaches its end. Because the Catch
        ' rethrows, a caller in practice sees either True or an exception.
        ExportCollections = False
        ' Code page 932 is the Windows Japanese Shift-JIS encoding, so text is written in that
        ' byte form rather than the StreamWriter default of UTF-8.
        Dim sjisEnc As System.Text.Encoding =
                  System.Text.Encoding.GetEncoding(932)
        ' Passing False for append overwrites any existing file at pPATH. The writer is opened
        ' outside the Try, so if it cannot be created the exception leaves the method directly: it
        ' gets no prefix, and OUTCNT and CheckCount are not touched.
        sw = New StreamWriter(pPATH, False, sjisEnc)
        ' Set immediately after the open succeeds, so any exception from here on leaves the
        ' Finally block responsible for closing the writer.
        fileopenf = True
        ' Everything from running the query to the last write is inside the Try, so errors there
        ' get the AKI0020OT prefix and still reach the cleanup in Finally.
        Try
            ' OUTCNT is reset on each call because the Finally block uses it to decide whether to
            ' delete the file and how much to add to CheckCount. A count kept from an earlier call
            ' would skew both decisions.
            OUTCNT = 0
            ' The query runs only after the file has been created, so an empty or failed result
            ' still leaves a file on disk until the Finally block decides its fate.
            reader = Database.ExecuteSql2(SQLSTR, -1)
            ' With no rows the loop is skipped and the file is closed empty. The method still
            ' returns True, but OUTCNT stays 0, so the Finally block deletes the file.
            If reader.HasRows Then
                ' Each row becomes one line. NENDO and TUKI are parsed as dates and written quoted
                ' as eight digits in yyyyMMdd form, and TCD is written as read. HCD and DIV are
                ' padded through Val and a format string, so an HCD of 7 becomes 007 and a DIV of
                ' 3 becomes 03. The 200 T columns and SEL follow unquoted, in select order. A
                ' NENDO or TUKI value that Date.Parse cannot read raises an exception, which the
                ' Catch wraps.
                While reader.Read
                    出力データ = ""
                    出力データ += """" & Date.Parse(reader("tb1_NENDO")).ToString("yyyyMMdd") & """" '年度
                    出力データ += ",""" & Date.Parse(reader("tb1_TUKI")).ToString("yyyyMMdd") & """" '月度
                    出力データ += "," & reader("tb1_TCD") '都道府県番号
                    出力データ += "," & Val(reader("tb1_HCD")).ToString("000") '保険者番号
                    出力データ += "," & Val(reader("tb1_DIV")).ToString("00") '区分コード
                    出力データ += "," & reader("tb1_T11")
                    出力データ += "," & reader("tb1_T12")
                    出力データ += "," & reader("tb1_T13")
                    出力データ += "," & reader("tb1_T14")
                    出力データ += "," & reader("tb1_T15")
                    出力データ += "," & reader("tb1_T16")
                    出力データ += "," & reader("tb1_T21")
                    出力データ += "," & reader("tb1_T22")
                    出力データ += "," & reader("tb1_T23")
                    出力データ += "," & reader("tb1_T24")
                    出力データ += "," & reader("tb1_T25")
                    出力データ += "," & reader("tb1_T26")
                    出力データ += "," & reader("tb1_T31")
                    出力データ += "," & reader("tb1_T32")
                    出力データ += "," & reader("tb1_T33")
                    出力データ += "," & reader("tb1_T34")
                    出力データ += "," & reader("tb1_T35")
                    出力データ += "," & reader("tb1_T36")
                    出力データ += "," & reader("tb1_T41")
                    出力データ += "," & reader("tb1_T42")
                    出力データ += "," & reader("tb1_T43")
                    出力データ += "," & reader("tb1_T44")
                    出力データ += "," & reader("tb1_T45")
                    出力データ += "," & reader("tb1_T46")
                    出力データ += "," & reader("tb1_T51")
                    出力データ += "," & reader("tb1_T52")
                    出力データ += "," & reader("tb1_T53")
                    出力データ += "," & reader("tb1_T54")
                    出力データ += "," & reader("tb1_T55")
                    出力データ += "," & reader("tb1_T56")
                    出力データ += "," & reader("tb1_T61")
                    出力データ += "," & reader("tb1_T62")
                    出力データ += "," & reader("tb1_T63")
                    出力データ += "," & reader("tb1_T64")
                    出力データ += "," & reader("tb1_T65")
                    出力データ += "," & reader("tb1_T66")
                    出力データ += "," & reader("tb1_T71")
                    出力データ += "," & reader("tb1_T72")
                    出力データ += "," & reader("tb1_T73")
                    出力データ += "," & reader("tb1_T74")
                    出力データ += "," & reader("tb1_T75")
                    出力データ += "," & reader("tb1_T76")
                    出力データ += "," & reader("tb1_T81")
                    出力データ += "," & reader("tb1_T82")
                    出力データ += "," & reader("tb1_T83")
                    出力データ += "," & reader("tb1_T84")
                    出力データ += "," & reader("tb1_T85")
                    出力データ += "," & reader("tb1_T86")
                    出力データ += "," & reader("tb1_T91")
                    出力データ += "," & reader("tb1_T92")
                    出力データ += "," & reader("tb1_T93")
                    出力データ += "," & reader("tb1_T94")
                    出力データ += "," & reader("tb1_T95")
                    出力データ += "," & reader("tb1_T96")
                    出力データ += "," & reader("tb1_T101")
                    出力データ += "," & reader("tb1_T102")
                    出力データ += "," & reader("tb1_T103")
                    出力データ += "," & reader("tb1_T104")
                    出力データ += "," & reader("tb1_T105")
                    出力データ += "," & reader("tb1_T106")
                    出力データ += "," & reader("tb1_T111")
                    出力データ += "," & reader("tb1_T112")
                    出力データ += "," & reader("tb1_T113")
                    出力データ += "," & reader("tb1_T114")
                    出力データ += "," & reader("tb1_T115")
                    出力データ += "," & reader("tb1_T116")
                    出力データ += "," & reader("tb1_T121")
                    出力データ += "," & reader("tb1_T122")
                    出力データ += "," & reader("tb1_T123")
                    出力データ += "," & reader("tb1_T124")
                    出力データ += "," & reader("tb1_T125")
                    出力データ += "," & reader("tb1_T126")
                    出力データ += "," & reader("tb1_T131")
                    出力データ += "," & reader("tb1_T132")
                    出力データ += "," & reader("tb1_T133")
                    出力データ += "," & reader("tb1_T134")
                    出力データ += "," & reader("tb1_T135")
                    出力データ += "," & reader("tb1_T136")
                    出力データ += "," & reader("tb1_T141")
                    出力データ += "," & reader("tb1_T142")
                    出力データ += "," & reader("tb1_T143")
                    出力データ += "," & reader("tb1_T144")
                    出力データ += "," & reader("tb1_T145")
                    出力データ += "," & reader("tb1_T146")
                    出力データ += "," & reader("tb1_T151")
                    出力データ += "," & reader("tb1_T152")
                    出力データ += "," & reader("tb1_T153")
                    出力データ += "," & reader("tb1_T154")
                    出力データ += "," & reader("tb1_T155")
                    出力データ += "," & reader("tb1_T156")
                    出力データ += "," & reader("tb1_T161")
                    出力データ += "," & reader("tb1_T162")
                    出力データ += "," & reader("tb1_T163")
                    出力データ += "," & reader("tb1_T164")
                    出力データ += "," & reader("tb1_T165")
                    出力データ += "," & reader("tb1_T166")
                    出力データ += "," & reader("tb1_T171")
                    出力データ += "," & reader("tb1_T172")
                    出力データ += "," & reader("tb1_T173")
                    出力データ += "," & reader("tb1_T174")
                    出力データ += "," & reader("tb1_T175")
                    出力データ += "," & reader("tb1_T176")
                    出力データ += "," & reader("tb1_T181")
                    出力データ += "," & reader("tb1_T182")
                    出力データ += "," & reader("tb1_T183")
                    出力データ += "," & reader("tb1_T184")
                    出力データ += "," & reader("tb1_T185")
                    出力データ += "," & reader("tb1_T186")
                    出力データ += "," & reader("tb1_T191")
                    出力データ += "," & reader("tb1_T192")
                    出力データ += "," & reader("tb1_T193")
                    出力データ += "," & reader("tb1_T194")
                    出力データ += "," & reader("tb1_T195")
                    出力データ += "," & reader("tb1_T196")
                    出力データ += "," & reader("tb1_T201")
                    出力データ += "," & reader("tb1_T202")
                    出力データ += "," & reader("tb1_T203")
                    出力データ += "," & reader("tb1_T204")
                    出力データ += "," & reader("tb1_T205")
                    出力データ += "," & reader("tb1_T206")
                    出力データ += "," & reader("tb1_T211")
                    出力データ += "," & reader("tb1_T212")
                    出力データ += "," & reader("tb1_T213")
                    出力データ += "," & reader("tb1_T214")
                    出力データ += "," & reader("tb1_T215")
                    出力データ += "," & reader("tb1_T216")
                    出力データ += "," & reader("tb1_T221")
                    出力データ += "," & reader("tb1_T222")
                    出力データ += "," & reader("tb1_T223")
                    出力データ += "," & reader("tb1_T224")
                    出力データ += "," & reader("tb1_T225")
                    出力データ += "," & reader("tb1_T226")
                    出力データ += "," & reader("tb1_T231")
                    出力データ += "," & reader("tb1_T232")
                    出力データ += "," & reader("tb1_T233")
                    出力データ += "," & reader("tb1_T234")
                    出力データ += "," & reader("tb1_T235")
                    出力データ += "," & reader("tb1_T236")
                    出力データ += "," & reader("tb1_T241")
                    出力データ += "," & reader("tb1_T242")
                    出力データ += "," & reader("tb1_T243")
                    出力データ += "," & reader("tb1_T244")
                    出力データ += "," & reader("tb1_T245")
                    出力データ += "," & reader("tb1_T246")
                    出力データ += "," & reader("tb1_T251")
                    出力データ += "," & reader("tb1_T252")
                    出力データ += "," & reader("tb1_T253")
                    出力データ += "," & reader("tb1_T254")
                    出力データ += "," & reader("tb1_T255")
                    出力データ += "," & reader("tb1_T256")
                    出力データ += "," & reader("tb1_T261")
                    出力データ += "," & reader("tb1_T262")
                    出力データ += "," & reader("tb1_T263")
                    出力データ += "," & reader("tb1_T264")
                    出力データ += "," & reader("tb1_T265")
                    出力データ += "," & reader("tb1_T266")
                    出力データ += "," & reader("tb1_T271")
                    出力データ += "," & reader("tb1_T272")
                    出力データ += "," & reader("tb1_T273")
                    出力データ += "," & reader("tb1_T274")
                    出力データ += "," & reader("tb1_T275")
                    出力データ += "," & reader("tb1_T276")
                    出力データ += "," & reader("tb1_T281")
                    出力データ += "," & reader("tb1_T282")
                    出力データ += "," & reader("tb1_T283")
                    出力データ += "," & reader("tb1_T284")
                    出力データ += "," & reader("tb1_T285")
                    出力データ += "," & reader("tb1_T286")
                    出力データ += "," & reader("tb1_T291")
                    出力データ += "," & reader("tb1_T292")
                    出力データ += "," & reader("tb1_T293")
                    出力データ += "," & reader("tb1_T294")
                    出力データ += "," & reader("tb1_T295")
                    出力データ += "," & reader("tb1_T296")
                    出力データ += "," & reader("tb1_T301")
                    出力データ += "," & reader("tb1_T302")
                    出力データ += "," & reader("tb1_T303")
                    出力データ += "," & reader("tb1_T304")
                    出力データ += "," & reader("tb1_T305")
                    出力データ += "," & reader("tb1_T306")
                    出力データ += "," & reader("tb1_T311")
                    出力データ += "," & reader("tb1_T312")
                    出力データ += "," & reader("tb1_T313")
                    出力データ += "," & reader("tb1_T314")
                    出力データ += "," & reader("tb1_T315")
                    出力データ += "," & reader("tb1_T316")
                    出力データ += "," & reader("tb1_T324")
                    出力データ += "," & reader("tb1_T325")
                    出力データ += "," & reader("tb1_T331")
                    出力データ += "," & reader("tb1_T332")
                    出力データ += "," & reader("tb1_T333")
                    出力データ += "," & reader("tb1_T334")
                    出力データ += "," & reader("tb1_T335")
                    出力データ += "," & reader("tb1_T336")
                    出力データ += "," & reader("tb1_T341")
                    出力データ += "," & reader("tb1_T342")
                    出力データ += "," & reader("tb1_T343")
                    出力データ += "," & reader("tb1_T344")
                    出力データ += "," & reader("tb1_T345")
                    出力データ += "," & reader("tb1_T346")
                    出力データ += "," & reader("tb1_SEL")
                    ' CDATE is the only column checked for DBNull. A null gives an empty last
                    ' field; otherwise it is written quoted in yyyyMMdd form like the two leading
                    ' dates.
                    If IsDBNull(reader("tb1_CDATE")) Then
                        出力データ += ","
                    Else
                        出力データ += ",""" & Date.Parse(reader("tb1_CDATE")).ToString("yyyyMMdd") & """" '最終更新日
                    End If

                    ' With a null CDATE the built line ends with a comma, and every line passes
                    ' through TrimTrailingComma before it is written.
                    sw.WriteLine(TrimTrailingComma(出力データ))
                    ' Counts only lines actually written, so a row that throws while being built
                    ' is not counted.
                    OUTCNT += 1

                End While
            End If
            ' The normal close flushes the buffered text to disk before the method reports
            ' success.
            sw.Close()
            ' Cleared only after Close returns. If Close itself throws, the flag stays True and
            ' the Finally block closes the writer.
            fileopenf = False
            ' True is set only after the close succeeds, so a failure while flushing still goes to
            ' the Catch instead.
            ExportCollections = True
        Catch oExcept As Exception
            ' The original exception is kept as InnerException and its message is prefixed with
            ' AKI0020OT. Callers can tell which export failed, and the original stack trace stays
            ' reachable.
            Throw New Exception("AKI0020OT " & oExcept.Message, oExcept)
        Finally
            ' Runs on both paths; the reader is closed first so the query's resources are released
            ' even when writing failed.
            If reader IsNot Nothing Then reader.Close()
            ' True only when an exception came after the writer opened and before the normal
            ' close. Closing here flushes whatever was written and releases the handle before the
            ' file check below.
            If fileopenf = True Then
                ' Releasing the handle lets the File.Exists and File.Delete step act on the file.
                sw.Close()
            End If
            ' Zero written lines means the file holds nothing useful, so it is deleted, including
            ' after a failure before the first line. Otherwise the lines written in this call are
            ' added to CheckCount. That also happens when an exception came after some lines,
            ' which leaves a partial file in place with its count included.
            If OUTCNT = 0 And System.IO.File.Exists(pPATH) Then
                ' Deleting here means no empty export remains at pPATH, even when the method
                ' returns True for an empty result.
                System.IO.File.Delete(pPATH)
            Else
                ' This method only adds to CheckCount and never resets it, so it totals the lines
                ' written over successive calls.
                CheckCount += OUTCNT
            End If
        End Try
    End Function

End Class
