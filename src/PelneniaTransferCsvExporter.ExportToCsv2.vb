' Exports the 退職振替 rows for one year value and one HCD code to a CSV file at pPATH, encoded in
' code page 932 (Japanese Shift_JIS), one line per row. The method builds a SELECT string with
' both filter values inlined, reads the result through the ODBC data reader returned by
' Database.ExecuteSql2, and formats each row as 137 comma-separated fields before writing it.
' OUTCNT is reset at the start and counts the lines written. In the Finally block the file is
' deleted when that count is zero; otherwise the count is added to CheckCount. Callers get True on
' a completed export, and any failure inside the read loop is rethrown with an AKI0110OT prefix.
Imports System.IO
Imports System.Text
Imports System.Data.SqlClient
Imports System.Web.HttpContext
Imports BRINOVAN.DBNtn
Partial Public Class PelneniaTransferCsvExporter
    '-------------------------------------------------------------------------------
    '退職振替
    '-------------------------------------------------------------------------------
    ''' <summary>
    ''' ExportToCsv2 退職振替
    ''' </summary>
    ''' <param name="pPATH"></param>
    ''' <param name="g年度"></param>
    ''' <param name="gHCD"></param>
    ''' <returns></returns>
    Public Function ExportToCsv2(ByVal pPATH As String,
                              ByVal g年度 As String,
                              ByVal gHCD As Integer) As Boolean

        ' Starts as Nothing so the Finally block can tell whether ExecuteSql2 ever returned a
        ' reader before it tries to close one.
        Dim odr As System.Data.Odbc.OdbcDataReader = Nothing

        ' The query text is built up column by column below; the aliases given here are the names
        ' the read loop looks up, so a renamed alias must be changed in both places.
        Dim SqlSTRING As String = ""
        ' Holds one CSV line at a time and is cleared at the top of every loop pass.
        Dim IOSTRING As String = ""
        ' True only while the StreamWriter is open and has not been closed by the normal path, so
        ' Finally closes it exactly once on an exception.
        Dim IsMakeOpen As Boolean = False

        ' The 130 numbered T columns come in 26 groups of five (T11 to T15, T21 to T25, up to T261
        ' to T265), which matches the comments 1 to 130 and gives the CSV its 130 middle fields.
        SqlSTRING = "select "
        '年度
        SqlSTRING += " tb1.NENDO As tb1_NENDO"
        '所属コード
        SqlSTRING += ",tb1.TCD As tb1_TCD"
        '払込先区分
        SqlSTRING += ",tb1.HCD As tb1_HCD"
        'データ区分
        SqlSTRING += ",tb1.KBN As tb1_KBN"
        '行
        SqlSTRING += ",tb1.DIV As tb1_DIV"
        '１
        SqlSTRING += ",tb1.T11 As tb1_T11"
        '２
        SqlSTRING += ",tb1.T12 As tb1_T12"
        '３
        SqlSTRING += ",tb1.T13 As tb1_T13"
        '４
        SqlSTRING += ",tb1.T14 As tb1_T14"
        '５
        SqlSTRING += ",tb1.T15 As tb1_T15"
        '６
        SqlSTRING += ",tb1.T21 As tb1_T21"
        '７
        SqlSTRING += ",tb1.T22 As tb1_T22"
        '８
        SqlSTRING += ",tb1.T23 As tb1_T23"
        '９
        SqlSTRING += ",tb1.T24 As tb1_T24"
        '１０
        SqlSTRING += ",tb1.T25 As tb1_T25"
        '１１
        SqlSTRING += ",tb1.T31 As tb1_T31"
        '１２
        SqlSTRING += ",tb1.T32 As tb1_T32"
        '１３
        SqlSTRING += ",tb1.T33 As tb1_T33"
        '１４
        SqlSTRING += ",tb1.T34 As tb1_T34"
        '１５
        SqlSTRING += ",tb1.T35 As tb1_T35"
        '１６
        SqlSTRING += ",tb1.T41 As tb1_T41"
        '１７
        SqlSTRING += ",tb1.T42 As tb1_T42"
        '１８
        SqlSTRING += ",tb1.T43 As tb1_T43"
        '１９
        SqlSTRING += ",tb1.T44 As tb1_T44"
        '２０
        SqlSTRING += ",tb1.T45 As tb1_T45"
        '２１
        SqlSTRING += ",tb1.T51 As tb1_T51"
        '２２
        SqlSTRING += ",tb1.T52 As tb1_T52"
        '２３
        SqlSTRING += ",tb1.T53 As tb1_T53"
        '２４
        SqlSTRING += ",tb1.T54 As tb1_T54"
        '２５
        SqlSTRING += ",tb1.T55 As tb1_T55"
        '２６
        SqlSTRING += ",tb1.T61 As tb1_T61"
        '２７
        SqlSTRING += ",tb1.T62 As tb1_T62"
        '２８
        SqlSTRING += ",tb1.T63 As tb1_T63"
        '２９
        SqlSTRING += ",tb1.T64 As tb1_T64"
        '３０
        SqlSTRING += ",tb1.T65 As tb1_T65"
        '３１
        SqlSTRING += ",tb1.T71 As tb1_T71"
        '３２
        SqlSTRING += ",tb1.T72 As tb1_T72"
        '３３
        SqlSTRING += ",tb1.T73 As tb1_T73"
        '３４
        SqlSTRING += ",tb1.T74 As tb1_T74"
        '３５
        SqlSTRING += ",tb1.T75 As tb1_T75"
        '３６
        SqlSTRING += ",tb1.T81 As tb1_T81"
        '３７
        SqlSTRING += ",tb1.T82 As tb1_T82"
        '３８
        SqlSTRING += ",tb1.T83 As tb1_T83"
        '３９
        SqlSTRING += ",tb1.T84 As tb1_T84"
        '４０
        SqlSTRING += ",tb1.T85 As tb1_T85"
        '４１
        SqlSTRING += ",tb1.T91 As tb1_T91"
        '４２
        SqlSTRING += ",tb1.T92 As tb1_T92"
        '４３
        SqlSTRING += ",tb1.T93 As tb1_T93"
        '４４
        SqlSTRING += ",tb1.T94 As tb1_T94"
        '４５
        SqlSTRING += ",tb1.T95 As tb1_T95"
        '４６
        SqlSTRING += ",tb1.T101 As tb1_T101"
        '４７
        SqlSTRING += ",tb1.T102 As tb1_T102"
        '４８
        SqlSTRING += ",tb1.T103 As tb1_T103"
        '４９
        SqlSTRING += ",tb1.T104 As tb1_T104"
        '５０
        SqlSTRING += ",tb1.T105 As tb1_T105"
        '５１
        SqlSTRING += ",tb1.T111 As tb1_T111"
        '５２
        SqlSTRING += ",tb1.T112 As tb1_T112"
        '５３
        SqlSTRING += ",tb1.T113 As tb1_T113"
        '５４
        SqlSTRING += ",tb1.T114 As tb1_T114"
        '５５
        SqlSTRING += ",tb1.T115 As tb1_T115"
        '５６
        SqlSTRING += ",tb1.T121 As tb1_T121"
        '５７
        SqlSTRING += ",tb1.T122 As tb1_T122"
        '５８
        SqlSTRING += ",tb1.T123 As tb1_T123"
        '５９
        SqlSTRING += ",tb1.T124 As tb1_T124"
        '６０
        SqlSTRING += ",tb1.T125 As tb1_T125"
        '６１
        SqlSTRING += ",tb1.T131 As tb1_T131"
        '６２
        SqlSTRING += ",tb1.T132 As tb1_T132"
        '６３
        SqlSTRING += ",tb1.T133 As tb1_T133"
        '６４
        SqlSTRING += ",tb1.T134 As tb1_T134"
        '６５
        SqlSTRING += ",tb1.T135 As tb1_T135"
        '６６
        SqlSTRING += ",tb1.T141 As tb1_T141"
        '６７
        SqlSTRING += ",tb1.T142 As tb1_T142"
        '６８
        SqlSTRING += ",tb1.T143 As tb1_T143"
        '６９
        SqlSTRING += ",tb1.T144 As tb1_T144"
        '７０
        SqlSTRING += ",tb1.T145 As tb1_T145"
        '７１
        SqlSTRING += ",tb1.T151 As tb1_T151"
        '７２
        SqlSTRING += ",tb1.T152 As tb1_T152"
        '７３
        SqlSTRING += ",tb1.T153 As tb1_T153"
        '７４
        SqlSTRING += ",tb1.T154 As tb1_T154"
        '７５
        SqlSTRING += ",tb1.T155 As tb1_T155"
        '７６
        SqlSTRING += ",tb1.T161 As tb1_T161"
        '７７
        SqlSTRING += ",tb1.T162 As tb1_T162"
        '７８
        SqlSTRING += ",tb1.T163 As tb1_T163"
        '７９
        SqlSTRING += ",tb1.T164 As tb1_T164"
        '８０
        SqlSTRING += ",tb1.T165 As tb1_T165"
        '８１
        SqlSTRING += ",tb1.T171 As tb1_T171"
        '８２
        SqlSTRING += ",tb1.T172 As tb1_T172"
        '８３
        SqlSTRING += ",tb1.T173 As tb1_T173"
        '８４
        SqlSTRING += ",tb1.T174 As tb1_T174"
        '８５
        SqlSTRING += ",tb1.T175 As tb1_T175"
        '８６
        SqlSTRING += ",tb1.T181 As tb1_T181"
        '８７
        SqlSTRING += ",tb1.T182 As tb1_T182"
        '８８
        SqlSTRING += ",tb1.T183 As tb1_T183"
        '８９
        SqlSTRING += ",tb1.T184 As tb1_T184"
        '９０
        SqlSTRING += ",tb1.T185 As tb1_T185"
        '９１
        SqlSTRING += ",tb1.T191 As tb1_T191"
        '９２
        SqlSTRING += ",tb1.T192 As tb1_T192"
        '９３
        SqlSTRING += ",tb1.T193 As tb1_T193"
        '９４
        SqlSTRING += ",tb1.T194 As tb1_T194"
        '９５
        SqlSTRING += ",tb1.T195 As tb1_T195"
        '９６
        SqlSTRING += ",tb1.T201 As tb1_T201"
        '９７
        SqlSTRING += ",tb1.T202 As tb1_T202"
        '９８
        SqlSTRING += ",tb1.T203 As tb1_T203"
        '９９
        SqlSTRING += ",tb1.T204 As tb1_T204"
        '１００
        SqlSTRING += ",tb1.T205 As tb1_T205"
        '１０１
        SqlSTRING += ",tb1.T211 As tb1_T211"
        '１０２
        SqlSTRING += ",tb1.T212 As tb1_T212"
        '１０３
        SqlSTRING += ",tb1.T213 As tb1_T213"
        '１０４
        SqlSTRING += ",tb1.T214 As tb1_T214"
        '１０５
        SqlSTRING += ",tb1.T215 As tb1_T215"
        '１０６
        SqlSTRING += ",tb1.T221 As tb1_T221"
        '１０７
        SqlSTRING += ",tb1.T222 As tb1_T222"
        '１０８
        SqlSTRING += ",tb1.T223 As tb1_T223"
        '１０９
        SqlSTRING += ",tb1.T224 As tb1_T224"
        '１１０
        SqlSTRING += ",tb1.T225 As tb1_T225"
        '１１１
        SqlSTRING += ",tb1.T231 As tb1_T231"
        '１１２
        SqlSTRING += ",tb1.T232 As tb1_T232"
        '１１３
        SqlSTRING += ",tb1.T233 As tb1_T233"
        '１１４
        SqlSTRING += ",tb1.T234 As tb1_T234"
        '１１５
        SqlSTRING += ",tb1.T235 As tb1_T235"
        '１１６
        SqlSTRING += ",tb1.T241 As tb1_T241"
        '１１７
        SqlSTRING += ",tb1.T242 As tb1_T242"
        '１１８
        SqlSTRING += ",tb1.T243 As tb1_T243"
        '１１９
        SqlSTRING += ",tb1.T244 As tb1_T244"
        '１２０
        SqlSTRING += ",tb1.T245 As tb1_T245"
        '１２１
        SqlSTRING += ",tb1.T251 As tb1_T251"
        '１２２
        SqlSTRING += ",tb1.T252 As tb1_T252"
        '１２３
        SqlSTRING += ",tb1.T253 As tb1_T253"
        '１２４
        SqlSTRING += ",tb1.T254 As tb1_T254"
        '１２５
        SqlSTRING += ",tb1.T255 As tb1_T255"
        '１２６
        SqlSTRING += ",tb1.T261 As tb1_T261"
        '１２７
        SqlSTRING += ",tb1.T262 As tb1_T262"
        '１２８
        SqlSTRING += ",tb1.T263 As tb1_T263"
        '１２９
        SqlSTRING += ",tb1.T264 As tb1_T264"
        '１３０
        SqlSTRING += ",tb1.T265 As tb1_T265"
        '選択
        SqlSTRING += ",tb1.SEL As tb1_SEL"
        '作成日時
        SqlSTRING += ",tb1.CDATE As tb1_CDATE"
        ' The table alias tb1 is what every column above is qualified with.
        SqlSTRING += " from 退職振替 As tb1 "
        ' The year is inlined as a quoted string with each single quote doubled, so a value such
        ' as ab'c becomes 'ab''c'; gHCD is an Integer, so it is concatenated without quotes.
        SqlSTRING += "  where tb1.NENDO='" & Replace(g年度, "'", "''") & "' AND tb1.HCD=" & gHCD
        ' Rows are written in this order, so the CSV is grouped by year, then TCD, HCD, KBN and
        ' DIV.
        SqlSTRING += " ORDER BY NENDO,TCD,HCD,KBN,DIV"
        ' The result stays False until the whole read loop has finished and the writer has been
        ' closed.
        ExportToCsv2 = False

        'CSV書込みファイルオープン
        Dim enc As System.Text.Encoding
        ' Code page 932 fixes the byte encoding of every line, including the Japanese text that
        ' may appear in any column.
        enc = System.Text.Encoding.GetEncoding(932)
        ' Passing False overwrites any existing file at pPATH. The writer is opened before the
        ' Try, so if the path cannot be opened the exception leaves the method directly, without
        ' the AKI0110OT prefix and without running the Finally cleanup.
        Dim IOFILE As New StreamWriter(pPATH, False, enc)

        ' Set right after the open succeeds so the Finally block knows the writer still needs
        ' closing.
        IsMakeOpen = True
        Try
            ' OUTCNT is not declared in this method; it is reset here so that the zero-row check
            ' and the CheckCount total in Finally count only this export.
            OUTCNT = 0
            ' The -1 argument is passed through to ExecuteSql2 unchanged; the returned reader is
            ' forward-only and is read once, row by row.
            odr = Database.ExecuteSql2(SqlSTRING, -1)
            ' With no rows the loop is skipped, OUTCNT stays 0, and the file that was just created
            ' is deleted in Finally even though the method still returns True.
            If odr.HasRows Then
                While odr.Read
                    ' Reset each pass so fields from the previous row never leak into the next
                    ' line.
                    IOSTRING = ""
                    ' NENDO is parsed as a date and written as eight digits, four for the year,
                    ' then two each for month and day, inside double quotes. A NENDO value that
                    ' Date.Parse cannot read raises an exception that reaches the Catch.
                    IOSTRING += """" & Date.Parse(odr("tb1_NENDO")).ToString("yyyyMMdd") & """"
                    ' TCD is written exactly as returned, with no quoting or padding.
                    IOSTRING += "," & odr("tb1_TCD")
                    ' HCD is zero-padded to three digits, so a code of 7 is written as 007 and a
                    ' code of 12 as 012.
                    IOSTRING += "," & Val(odr("tb1_HCD")).ToString("000")
                    ' KBN is written as returned, unpadded.
                    IOSTRING += "," & odr("tb1_KBN")
                    ' DIV is padded to two digits, so 3 becomes 03; a value of 100 or more keeps
                    ' all its digits.
                    IOSTRING += "," & Val(odr("tb1_DIV")).ToString("00")
                    ' The 130 T values follow in the same order as the SELECT list and are written
                    ' as returned, with no quotes or padding.
                    IOSTRING += "," & odr("tb1_T11")
                    IOSTRING += "," & odr("tb1_T12")
                    IOSTRING += "," & odr("tb1_T13")
                    IOSTRING += "," & odr("tb1_T14")
                    IOSTRING += "," & odr("tb1_T15")
                    IOSTRING += "," & odr("tb1_T21")
                    IOSTRING += "," & odr("tb1_T22")
                    IOSTRING += "," & odr("tb1_T23")
                    IOSTRING += "," & odr("tb1_T24")
                    IOSTRING += "," & odr("tb1_T25")
                    IOSTRING += "," & odr("tb1_T31")
                    IOSTRING += "," & odr("tb1_T32")
                    IOSTRING += "," & odr("tb1_T33")
                    IOSTRING += "," & odr("tb1_T34")
                    IOSTRING += "," & odr("tb1_T35")
                    IOSTRING += "," & odr("tb1_T41")
                    IOSTRING += "," & odr("tb1_T42")
                    IOSTRING += "," & odr("tb1_T43")
                    IOSTRING += "," & odr("tb1_T44")
                    IOSTRING += "," & odr("tb1_T45")
                    IOSTRING += "," & odr("tb1_T51")
                    IOSTRING += "," & odr("tb1_T52")
                    IOSTRING += "," & odr("tb1_T53")
                    IOSTRING += "," & odr("tb1_T54")
                    IOSTRING += "," & odr("tb1_T55")
                    IOSTRING += "," & odr("tb1_T61")
                    IOSTRING += "," & odr("tb1_T62")
                    IOSTRING += "," & odr("tb1_T63")
                    IOSTRING += "," & odr("tb1_T64")
                    IOSTRING += "," & odr("tb1_T65")
                    IOSTRING += "," & odr("tb1_T71")
                    IOSTRING += "," & odr("tb1_T72")
                    IOSTRING += "," & odr("tb1_T73")
                    IOSTRING += "," & odr("tb1_T74")
                    IOSTRING += "," & odr("tb1_T75")
                    IOSTRING += "," & odr("tb1_T81")
                    IOSTRING += "," & odr("tb1_T82")
                    IOSTRING += "," & odr("tb1_T83")
                    IOSTRING += "," & odr("tb1_T84")
                    IOSTRING += "," & odr("tb1_T85")
                    IOSTRING += "," & odr("tb1_T91")
                    IOSTRING += "," & odr("tb1_T92")
                    IOSTRING += "," & odr("tb1_T93")
                    IOSTRING += "," & odr("tb1_T94")
                    IOSTRING += "," & odr("tb1_T95")
                    IOSTRING += "," & odr("tb1_T101")
                    IOSTRING += "," & odr("tb1_T102")
                    IOSTRING += "," & odr("tb1_T103")
                    IOSTRING += "," & odr("tb1_T104")
                    IOSTRING += "," & odr("tb1_T105")
                    IOSTRING += "," & odr("tb1_T111")
                    IOSTRING += "," & odr("tb1_T112")
                    IOSTRING += "," & odr("tb1_T113")
                    IOSTRING += "," & odr("tb1_T114")
                    IOSTRING += "," & odr("tb1_T115")
                    IOSTRING += "," & odr("tb1_T121")
                    IOSTRING += "," & odr("tb1_T122")
                    IOSTRING += "," & odr("tb1_T123")
                    IOSTRING += "," & odr("tb1_T124")
                    IOSTRING += "," & odr("tb1_T125")
                    IOSTRING += "," & odr("tb1_T131")
                    IOSTRING += "," & odr("tb1_T132")
                    IOSTRING += "," & odr("tb1_T133")
                    IOSTRING += "," & odr("tb1_T134")
                    IOSTRING += "," & odr("tb1_T135")
                    IOSTRING += "," & odr("tb1_T141")
                    IOSTRING += "," & odr("tb1_T142")
                    IOSTRING += "," & odr("tb1_T143")
                    IOSTRING += "," & odr("tb1_T144")
                    IOSTRING += "," & odr("tb1_T145")
                    IOSTRING += "," & odr("tb1_T151")
                    IOSTRING += "," & odr("tb1_T152")
                    IOSTRING += "," & odr("tb1_T153")
                    IOSTRING += "," & odr("tb1_T154")
                    IOSTRING += "," & odr("tb1_T155")
                    IOSTRING += "," & odr("tb1_T161")
                    IOSTRING += "," & odr("tb1_T162")
                    IOSTRING += "," & odr("tb1_T163")
                    IOSTRING += "," & odr("tb1_T164")
                    IOSTRING += "," & odr("tb1_T165")
                    IOSTRING += "," & odr("tb1_T171")
                    IOSTRING += "," & odr("tb1_T172")
                    IOSTRING += "," & odr("tb1_T173")
                    IOSTRING += "," & odr("tb1_T174")
                    IOSTRING += "," & odr("tb1_T175")
                    IOSTRING += "," & odr("tb1_T181")
                    IOSTRING += "," & odr("tb1_T182")
                    IOSTRING += "," & odr("tb1_T183")
                    IOSTRING += "," & odr("tb1_T184")
                    IOSTRING += "," & odr("tb1_T185")
                    IOSTRING += "," & odr("tb1_T191")
                    IOSTRING += "," & odr("tb1_T192")
                    IOSTRING += "," & odr("tb1_T193")
                    IOSTRING += "," & odr("tb1_T194")
                    IOSTRING += "," & odr("tb1_T195")
                    IOSTRING += "," & odr("tb1_T201")
                    IOSTRING += "," & odr("tb1_T202")
                    IOSTRING += "," & odr("tb1_T203")
                    IOSTRING += "," & odr("tb1_T204")
                    IOSTRING += "," & odr("tb1_T205")
                    IOSTRING += "," & odr("tb1_T211")
                    IOSTRING += "," & odr("tb1_T212")
                    IOSTRING += "," & odr("tb1_T213")
                    IOSTRING += "," & odr("tb1_T214")
                    IOSTRING += "," & odr("tb1_T215")
                    IOSTRING += "," & odr("tb1_T221")
                    IOSTRING += "," & odr("tb1_T222")
                    IOSTRING += "," & odr("tb1_T223")
                    IOSTRING += "," & odr("tb1_T224")
                    IOSTRING += "," & odr("tb1_T225")
                    IOSTRING += "," & odr("tb1_T231")
                    IOSTRING += "," & odr("tb1_T232")
                    IOSTRING += "," & odr("tb1_T233")
                    IOSTRING += "," & odr("tb1_T234")
                    IOSTRING += "," & odr("tb1_T235")
                    IOSTRING += "," & odr("tb1_T241")
                    IOSTRING += "," & odr("tb1_T242")
                    IOSTRING += "," & odr("tb1_T243")
                    IOSTRING += "," & odr("tb1_T244")
                    IOSTRING += "," & odr("tb1_T245")
                    IOSTRING += "," & odr("tb1_T251")
                    IOSTRING += "," & odr("tb1_T252")
                    IOSTRING += "," & odr("tb1_T253")
                    IOSTRING += "," & odr("tb1_T254")
                    IOSTRING += "," & odr("tb1_T255")
                    IOSTRING += "," & odr("tb1_T261")
                    IOSTRING += "," & odr("tb1_T262")
                    IOSTRING += "," & odr("tb1_T263")
                    IOSTRING += "," & odr("tb1_T264")
                    IOSTRING += "," & odr("tb1_T265")
                    ' SEL is the field after the last T value and is written as returned.
                    IOSTRING += "," & odr("tb1_SEL")
                    ' CDATE is the last field, so a null value leaves the line ending with a bare
                    ' comma before it is passed to TrimTrailingComma.
                    If IsDBNull(odr("tb1_CDATE")) Then
                        IOSTRING += ","
                    Else
                        ' A non-null CDATE is written like NENDO: eight digits for year, month and
                        ' day, inside double quotes.
                        IOSTRING += ",""" & Date.Parse(odr("tb1_CDATE")).ToString("yyyyMMdd") & """"
                    End If
                    '書込み
                    IOFILE.WriteLine(TrimTrailingComma(IOSTRING))
                    ' The counter goes up only after WriteLine returns, so it equals the number of
                    ' lines actually handed to the writer.
                    OUTCNT += 1
                End While
            End If
            ' Closing here flushes the buffered text to disk before the method reports success.
            IOFILE.Close()
            ' Cleared so the Finally block does not close the writer a second time.
            IsMakeOpen = False
            ' True means every row was read and the file was closed; it does not mean any rows
            ' were written.
            ExportToCsv2 = True
        Catch ex As Exception
            ' The original exception is kept as the inner exception, and its message is prefixed
            ' with AKI0110OT so callers can tell which export failed.
            Throw New Exception("AKI0110OT " & ex.Message, ex)
        Finally
            ' Runs on both paths, so the reader is released whether the loop completed or threw.
            If odr IsNot Nothing Then odr.Close()
            ' Only on the exception path is the writer still open here, and it is closed before
            ' any delete is attempted.
            If IsMakeOpen Then IOFILE.Close()
            ' Both conditions are checked before deleting, so an export with no rows leaves no
            ' file behind. If an exception occurs after some lines were written, OUTCNT is above
            ' zero, so the partly written file is kept.
            If OUTCNT = 0 And File.Exists(pPATH) Then
                'データが一件も無ければ作成したCSVファイルを削除
                System.IO.File.Delete(pPATH)
            Else
                ' CheckCount is not reset in this method, so repeated exports add their line
                ' counts to the same running total.
                CheckCount += OUTCNT
            End If
        End Try

    End Function
End Class
