' Writes the rows of the 保険給付 table for one NENDO value and one HCD to a Shift-JIS comma-separated
' text file, one line per row, in NENDO, TUKI, TCD, HCD, DIV order. The single method builds the
' SELECT text, opens the output file, reads rows through Database.ExecuteSql2 and formats each row
' into a line. Each line passes through TrimTrailingComma before it is written. Written lines are
' counted in OUTCNT, which this method resets. At the end, a file with no lines is deleted;
' otherwise the count is added to the running total CheckCount. Option Strict Off lets the Object
' values from the reader go straight into Date.Parse, Val and string concatenation without
' explicit casts.
Option Strict Off
Imports System.Data.SqlClient
Imports System.Data.Odbc

Partial Public Class PelneniaTransferCsvExporter


    ''' <summary>
    ''' 保険給付(TEXT出力)
    ''' </summary>
    ''' <param name="pPATH">PATH</param>
    ''' <returns>True:該当データあり False:該当データなし</returns>
    Public Function ExportBenefitRecords(ByVal pPATH As String, g年度 As String, gHCD As Integer) As Boolean

        ' The reader is declared outside the Try block so the Finally block can close it on every
        ' path, including when the query itself throws.
        Dim OdrRD As OdbcDataReader = Nothing
        Dim SQLtxt As String = ""
        Dim oTxt As String = ""
        Dim BlnFILE As Boolean = False

        ' The column list is fixed and positional: every column selected here is written back out
        ' in the same order in the row loop. A new column must be added in both places at the same
        ' position, or the output fields shift.
        SQLtxt = "select "
        SQLtxt &= " tb1.NENDO As tb1_NENDO"
        SQLtxt &= ",tb1.TUKI As tb1_TUKI"
        SQLtxt &= ",tb1.TCD As tb1_TCD"
        SQLtxt &= ",tb1.HCD As tb1_HCD"
        SQLtxt &= ",tb1.DIV As tb1_DIV"
        ' The T columns form 28 groups of six (T11–T16 up to T281–T286), which is 168 value
        ' columns between the five key columns and SEL/CDATE.
        SQLtxt &= ",tb1.T11 As tb1_T11"
        SQLtxt &= ",tb1.T12 As tb1_T12"
        SQLtxt &= ",tb1.T13 As tb1_T13"
        SQLtxt &= ",tb1.T14 As tb1_T14"
        SQLtxt &= ",tb1.T15 As tb1_T15"
        SQLtxt &= ",tb1.T16 As tb1_T16"
        SQLtxt &= ",tb1.T21 As tb1_T21"
        SQLtxt &= ",tb1.T22 As tb1_T22"
        SQLtxt &= ",tb1.T23 As tb1_T23"
        SQLtxt &= ",tb1.T24 As tb1_T24"
        SQLtxt &= ",tb1.T25 As tb1_T25"
        SQLtxt &= ",tb1.T26 As tb1_T26"
        SQLtxt &= ",tb1.T31 As tb1_T31"
        SQLtxt &= ",tb1.T32 As tb1_T32"
        SQLtxt &= ",tb1.T33 As tb1_T33"
        SQLtxt &= ",tb1.T34 As tb1_T34"
        SQLtxt &= ",tb1.T35 As tb1_T35"
        SQLtxt &= ",tb1.T36 As tb1_T36"
        SQLtxt &= ",tb1.T41 As tb1_T41"
        SQLtxt &= ",tb1.T42 As tb1_T42"
        SQLtxt &= ",tb1.T43 As tb1_T43"
        SQLtxt &= ",tb1.T44 As tb1_T44"
        SQLtxt &= ",tb1.T45 As tb1_T45"
        SQLtxt &= ",tb1.T46 As tb1_T46"
        SQLtxt &= ",tb1.T51 As tb1_T51"
        SQLtxt &= ",tb1.T52 As tb1_T52"
        SQLtxt &= ",tb1.T53 As tb1_T53"
        SQLtxt &= ",tb1.T54 As tb1_T54"
        SQLtxt &= ",tb1.T55 As tb1_T55"
        SQLtxt &= ",tb1.T56 As tb1_T56"
        SQLtxt &= ",tb1.T61 As tb1_T61"
        SQLtxt &= ",tb1.T62 As tb1_T62"
        SQLtxt &= ",tb1.T63 As tb1_T63"
        SQLtxt &= ",tb1.T64 As tb1_T64"
        SQLtxt &= ",tb1.T65 As tb1_T65"
        SQLtxt &= ",tb1.T66 As tb1_T66"
        SQLtxt &= ",tb1.T71 As tb1_T71"
        SQLtxt &= ",tb1.T72 As tb1_T72"
        SQLtxt &= ",tb1.T73 As tb1_T73"
        SQLtxt &= ",tb1.T74 As tb1_T74"
        SQLtxt &= ",tb1.T75 As tb1_T75"
        SQLtxt &= ",tb1.T76 As tb1_T76"
        SQLtxt &= ",tb1.T81 As tb1_T81"
        SQLtxt &= ",tb1.T82 As tb1_T82"
        SQLtxt &= ",tb1.T83 As tb1_T83"
        SQLtxt &= ",tb1.T84 As tb1_T84"
        SQLtxt &= ",tb1.T85 As tb1_T85"
        SQLtxt &= ",tb1.T86 As tb1_T86"
        SQLtxt &= ",tb1.T91 As tb1_T91"
        SQLtxt &= ",tb1.T92 As tb1_T92"
        SQLtxt &= ",tb1.T93 As tb1_T93"
        SQLtxt &= ",tb1.T94 As tb1_T94"
        SQLtxt &= ",tb1.T95 As tb1_T95"
        SQLtxt &= ",tb1.T96 As tb1_T96"
        SQLtxt &= ",tb1.T101 As tb1_T101"
        SQLtxt &= ",tb1.T102 As tb1_T102"
        SQLtxt &= ",tb1.T103 As tb1_T103"
        SQLtxt &= ",tb1.T104 As tb1_T104"
        SQLtxt &= ",tb1.T105 As tb1_T105"
        SQLtxt &= ",tb1.T106 As tb1_T106"
        SQLtxt &= ",tb1.T111 As tb1_T111"
        SQLtxt &= ",tb1.T112 As tb1_T112"
        SQLtxt &= ",tb1.T113 As tb1_T113"
        SQLtxt &= ",tb1.T114 As tb1_T114"
        SQLtxt &= ",tb1.T115 As tb1_T115"
        SQLtxt &= ",tb1.T116 As tb1_T116"
        SQLtxt &= ",tb1.T121 As tb1_T121"
        SQLtxt &= ",tb1.T122 As tb1_T122"
        SQLtxt &= ",tb1.T123 As tb1_T123"
        SQLtxt &= ",tb1.T124 As tb1_T124"
        SQLtxt &= ",tb1.T125 As tb1_T125"
        SQLtxt &= ",tb1.T126 As tb1_T126"
        SQLtxt &= ",tb1.T131 As tb1_T131"
        SQLtxt &= ",tb1.T132 As tb1_T132"
        SQLtxt &= ",tb1.T133 As tb1_T133"
        SQLtxt &= ",tb1.T134 As tb1_T134"
        SQLtxt &= ",tb1.T135 As tb1_T135"
        SQLtxt &= ",tb1.T136 As tb1_T136"
        SQLtxt &= ",tb1.T141 As tb1_T141"
        SQLtxt &= ",tb1.T142 As tb1_T142"
        SQLtxt &= ",tb1.T143 As tb1_T143"
        SQLtxt &= ",tb1.T144 As tb1_T144"
        SQLtxt &= ",tb1.T145 As tb1_T145"
        SQLtxt &= ",tb1.T146 As tb1_T146"
        SQLtxt &= ",tb1.T151 As tb1_T151"
        SQLtxt &= ",tb1.T152 As tb1_T152"
        SQLtxt &= ",tb1.T153 As tb1_T153"
        SQLtxt &= ",tb1.T154 As tb1_T154"
        SQLtxt &= ",tb1.T155 As tb1_T155"
        SQLtxt &= ",tb1.T156 As tb1_T156"
        SQLtxt &= ",tb1.T161 As tb1_T161"
        SQLtxt &= ",tb1.T162 As tb1_T162"
        SQLtxt &= ",tb1.T163 As tb1_T163"
        SQLtxt &= ",tb1.T164 As tb1_T164"
        SQLtxt &= ",tb1.T165 As tb1_T165"
        SQLtxt &= ",tb1.T166 As tb1_T166"
        SQLtxt &= ",tb1.T171 As tb1_T171"
        SQLtxt &= ",tb1.T172 As tb1_T172"
        SQLtxt &= ",tb1.T173 As tb1_T173"
        SQLtxt &= ",tb1.T174 As tb1_T174"
        SQLtxt &= ",tb1.T175 As tb1_T175"
        SQLtxt &= ",tb1.T176 As tb1_T176"
        SQLtxt &= ",tb1.T181 As tb1_T181"
        SQLtxt &= ",tb1.T182 As tb1_T182"
        SQLtxt &= ",tb1.T183 As tb1_T183"
        SQLtxt &= ",tb1.T184 As tb1_T184"
        SQLtxt &= ",tb1.T185 As tb1_T185"
        SQLtxt &= ",tb1.T186 As tb1_T186"
        SQLtxt &= ",tb1.T191 As tb1_T191"
        SQLtxt &= ",tb1.T192 As tb1_T192"
        SQLtxt &= ",tb1.T193 As tb1_T193"
        SQLtxt &= ",tb1.T194 As tb1_T194"
        SQLtxt &= ",tb1.T195 As tb1_T195"
        SQLtxt &= ",tb1.T196 As tb1_T196"
        SQLtxt &= ",tb1.T201 As tb1_T201"
        SQLtxt &= ",tb1.T202 As tb1_T202"
        SQLtxt &= ",tb1.T203 As tb1_T203"
        SQLtxt &= ",tb1.T204 As tb1_T204"
        SQLtxt &= ",tb1.T205 As tb1_T205"
        SQLtxt &= ",tb1.T206 As tb1_T206"
        SQLtxt &= ",tb1.T211 As tb1_T211"
        SQLtxt &= ",tb1.T212 As tb1_T212"
        SQLtxt &= ",tb1.T213 As tb1_T213"
        SQLtxt &= ",tb1.T214 As tb1_T214"
        SQLtxt &= ",tb1.T215 As tb1_T215"
        SQLtxt &= ",tb1.T216 As tb1_T216"
        SQLtxt &= ",tb1.T221 As tb1_T221"
        SQLtxt &= ",tb1.T222 As tb1_T222"
        SQLtxt &= ",tb1.T223 As tb1_T223"
        SQLtxt &= ",tb1.T224 As tb1_T224"
        SQLtxt &= ",tb1.T225 As tb1_T225"
        SQLtxt &= ",tb1.T226 As tb1_T226"
        SQLtxt &= ",tb1.T231 As tb1_T231"
        SQLtxt &= ",tb1.T232 As tb1_T232"
        SQLtxt &= ",tb1.T233 As tb1_T233"
        SQLtxt &= ",tb1.T234 As tb1_T234"
        SQLtxt &= ",tb1.T235 As tb1_T235"
        SQLtxt &= ",tb1.T236 As tb1_T236"
        SQLtxt &= ",tb1.T241 As tb1_T241"
        SQLtxt &= ",tb1.T242 As tb1_T242"
        SQLtxt &= ",tb1.T243 As tb1_T243"
        SQLtxt &= ",tb1.T244 As tb1_T244"
        SQLtxt &= ",tb1.T245 As tb1_T245"
        SQLtxt &= ",tb1.T246 As tb1_T246"
        SQLtxt &= ",tb1.T251 As tb1_T251"
        SQLtxt &= ",tb1.T252 As tb1_T252"
        SQLtxt &= ",tb1.T253 As tb1_T253"
        SQLtxt &= ",tb1.T254 As tb1_T254"
        SQLtxt &= ",tb1.T255 As tb1_T255"
        SQLtxt &= ",tb1.T256 As tb1_T256"
        SQLtxt &= ",tb1.T261 As tb1_T261"
        SQLtxt &= ",tb1.T262 As tb1_T262"
        SQLtxt &= ",tb1.T263 As tb1_T263"
        SQLtxt &= ",tb1.T264 As tb1_T264"
        SQLtxt &= ",tb1.T265 As tb1_T265"
        SQLtxt &= ",tb1.T266 As tb1_T266"
        SQLtxt &= ",tb1.T271 As tb1_T271"
        SQLtxt &= ",tb1.T272 As tb1_T272"
        SQLtxt &= ",tb1.T273 As tb1_T273"
        SQLtxt &= ",tb1.T274 As tb1_T274"
        SQLtxt &= ",tb1.T275 As tb1_T275"
        SQLtxt &= ",tb1.T276 As tb1_T276"
        SQLtxt &= ",tb1.T281 As tb1_T281"
        SQLtxt &= ",tb1.T282 As tb1_T282"
        SQLtxt &= ",tb1.T283 As tb1_T283"
        SQLtxt &= ",tb1.T284 As tb1_T284"
        SQLtxt &= ",tb1.T285 As tb1_T285"
        SQLtxt &= ",tb1.T286 As tb1_T286"
        SQLtxt &= ",tb1.SEL As tb1_SEL"
        SQLtxt &= ",tb1.CDATE As tb1_CDATE"
        ' Each column gets a tb1_ alias, and the loop reads values by these alias names rather
        ' than by position.
        SQLtxt &= " from 保険給付 As tb1 "
        ' Single quotes in the year text are doubled so the value stays inside the SQL literal;
        ' for example O'X becomes 'O''X'. gHCD is an Integer, so it is concatenated directly; a
        ' value of 7 gives "AND tb1.HCD=7".
        SQLtxt &= "  where tb1.NENDO='" & Replace(g年度, "'", "''") & "' AND tb1.HCD=" & gHCD
        ' This ordering fixes the line order in the file.
        SQLtxt &= " ORDER BY NENDO,TUKI,TCD,HCD,DIV"

        ' The default result is False, which stays in place until the success path sets True
        ' further down.
        ExportBenefitRecords = False

        ' On .NET Core and later, GetEncoding(932) only works if a code-pages encoding provider
        ' has been registered; on .NET Framework it is built in.
        Dim enc As System.Text.Encoding = System.Text.Encoding.GetEncoding(932) 'Shift-JIS
        ' The False argument overwrites any existing file at pPATH. The writer is opened before
        ' the Try block, so an error here (a bad path or a locked file) propagates as is: it gets
        ' no AKI0030OT prefix and skips the cleanup in Finally.
        Dim wf As New System.IO.StreamWriter(pPATH, False, enc)
        ' BlnFILE records that wf still needs closing. The success path clears it after its own
        ' Close, so Finally closes the writer only when an exception interrupted the normal flow.
        BlnFILE = True

        Try

            'データエリア出力
            OUTCNT = 0
            ' OUTCNT is reset just before the query so that the Finally block's zero test counts
            ' only this call's lines. The returned reader is consumed forward-only in the loop
            ' below.
            OdrRD = Database.ExecuteSql2(SQLtxt, -1)

            ' With no matching rows the loop is skipped and OUTCNT stays 0. Finally then deletes
            ' the file, so an empty export leaves no file behind.
            If OdrRD.HasRows Then
                While OdrRD.Read()
                    ' oTxt is rebuilt from scratch for each row; nothing carries over between
                    ' lines.
                    oTxt = ""
                    ' NENDO and TUKI are converted to text and parsed as dates, then written as
                    ' quoted yyyyMMdd. Unlike CDATE, they have no null check, so a null or
                    ' unparsable value throws, and the whole export fails with the AKI0030OT
                    ' message.
                    oTxt &= """" & Date.Parse(OdrRD("tb1_NENDO")).ToString("yyyyMMdd") & """"
                    oTxt &= ",""" & Date.Parse(OdrRD("tb1_TUKI")).ToString("yyyyMMdd") & """"
                    ' TCD is written in its default string form, unquoted and unpadded.
                    oTxt &= "," & OdrRD("tb1_TCD")
                    ' Val turns the value into a Double and the "000" format pads it to at least
                    ' three digits: 7 becomes "007", while 1234 stays "1234" because the format
                    ' does not truncate.
                    oTxt &= "," & Val(OdrRD("tb1_HCD")).ToString("000")
                    ' The "00" format pads DIV to two digits: 3 becomes "03" and 12 stays "12".
                    oTxt &= "," & Val(OdrRD("tb1_DIV")).ToString("00")
                    ' The 168 T values are appended unquoted in their default string form, in the
                    ' same group-then-position order as the SELECT list. A full line therefore has
                    ' 5 key fields, 168 T fields, SEL and CDATE, for 175 fields in all.
                    oTxt &= "," & OdrRD("tb1_T11")
                    oTxt &= "," & OdrRD("tb1_T12")
                    oTxt &= "," & OdrRD("tb1_T13")
                    oTxt &= "," & OdrRD("tb1_T14")
                    oTxt &= "," & OdrRD("tb1_T15")
                    oTxt &= "," & OdrRD("tb1_T16")
                    oTxt &= "," & OdrRD("tb1_T21")
                    oTxt &= "," & OdrRD("tb1_T22")
                    oTxt &= "," & OdrRD("tb1_T23")
                    oTxt &= "," & OdrRD("tb1_T24")
                    oTxt &= "," & OdrRD("tb1_T25")
                    oTxt &= "," & OdrRD("tb1_T26")
                    oTxt &= "," & OdrRD("tb1_T31")
                    oTxt &= "," & OdrRD("tb1_T32")
                    oTxt &= "," & OdrRD("tb1_T33")
                    oTxt &= "," & OdrRD("tb1_T34")
                    oTxt &= "," & OdrRD("tb1_T35")
                    oTxt &= "," & OdrRD("tb1_T36")
                    oTxt &= "," & OdrRD("tb1_T41")
                    oTxt &= "," & OdrRD("tb1_T42")
                    oTxt &= "," & OdrRD("tb1_T43")
                    oTxt &= "," & OdrRD("tb1_T44")
                    oTxt &= "," & OdrRD("tb1_T45")
                    oTxt &= "," & OdrRD("tb1_T46")
                    oTxt &= "," & OdrRD("tb1_T51")
                    oTxt &= "," & OdrRD("tb1_T52")
                    oTxt &= "," & OdrRD("tb1_T53")
                    oTxt &= "," & OdrRD("tb1_T54")
                    oTxt &= "," & OdrRD("tb1_T55")
                    oTxt &= "," & OdrRD("tb1_T56")
                    oTxt &= "," & OdrRD("tb1_T61")
                    oTxt &= "," & OdrRD("tb1_T62")
                    oTxt &= "," & OdrRD("tb1_T63")
                    oTxt &= "," & OdrRD("tb1_T64")
                    oTxt &= "," & OdrRD("tb1_T65")
                    oTxt &= "," & OdrRD("tb1_T66")
                    oTxt &= "," & OdrRD("tb1_T71")
                    oTxt &= "," & OdrRD("tb1_T72")
                    oTxt &= "," & OdrRD("tb1_T73")
                    oTxt &= "," & OdrRD("tb1_T74")
                    oTxt &= "," & OdrRD("tb1_T75")
                    oTxt &= "," & OdrRD("tb1_T76")
                    oTxt &= "," & OdrRD("tb1_T81")
                    oTxt &= "," & OdrRD("tb1_T82")
                    oTxt &= "," & OdrRD("tb1_T83")
                    oTxt &= "," & OdrRD("tb1_T84")
                    oTxt &= "," & OdrRD("tb1_T85")
                    oTxt &= "," & OdrRD("tb1_T86")
                    oTxt &= "," & OdrRD("tb1_T91")
                    oTxt &= "," & OdrRD("tb1_T92")
                    oTxt &= "," & OdrRD("tb1_T93")
                    oTxt &= "," & OdrRD("tb1_T94")
                    oTxt &= "," & OdrRD("tb1_T95")
                    oTxt &= "," & OdrRD("tb1_T96")
                    oTxt &= "," & OdrRD("tb1_T101")
                    oTxt &= "," & OdrRD("tb1_T102")
                    oTxt &= "," & OdrRD("tb1_T103")
                    oTxt &= "," & OdrRD("tb1_T104")
                    oTxt &= "," & OdrRD("tb1_T105")
                    oTxt &= "," & OdrRD("tb1_T106")
                    oTxt &= "," & OdrRD("tb1_T111")
                    oTxt &= "," & OdrRD("tb1_T112")
                    oTxt &= "," & OdrRD("tb1_T113")
                    oTxt &= "," & OdrRD("tb1_T114")
                    oTxt &= "," & OdrRD("tb1_T115")
                    oTxt &= "," & OdrRD("tb1_T116")
                    oTxt &= "," & OdrRD("tb1_T121")
                    oTxt &= "," & OdrRD("tb1_T122")
                    oTxt &= "," & OdrRD("tb1_T123")
                    oTxt &= "," & OdrRD("tb1_T124")
                    oTxt &= "," & OdrRD("tb1_T125")
                    oTxt &= "," & OdrRD("tb1_T126")
                    oTxt &= "," & OdrRD("tb1_T131")
                    oTxt &= "," & OdrRD("tb1_T132")
                    oTxt &= "," & OdrRD("tb1_T133")
                    oTxt &= "," & OdrRD("tb1_T134")
                    oTxt &= "," & OdrRD("tb1_T135")
                    oTxt &= "," & OdrRD("tb1_T136")
                    oTxt &= "," & OdrRD("tb1_T141")
                    oTxt &= "," & OdrRD("tb1_T142")
                    oTxt &= "," & OdrRD("tb1_T143")
                    oTxt &= "," & OdrRD("tb1_T144")
                    oTxt &= "," & OdrRD("tb1_T145")
                    oTxt &= "," & OdrRD("tb1_T146")
                    oTxt &= "," & OdrRD("tb1_T151")
                    oTxt &= "," & OdrRD("tb1_T152")
                    oTxt &= "," & OdrRD("tb1_T153")
                    oTxt &= "," & OdrRD("tb1_T154")
                    oTxt &= "," & OdrRD("tb1_T155")
                    oTxt &= "," & OdrRD("tb1_T156")
                    oTxt &= "," & OdrRD("tb1_T161")
                    oTxt &= "," & OdrRD("tb1_T162")
                    oTxt &= "," & OdrRD("tb1_T163")
                    oTxt &= "," & OdrRD("tb1_T164")
                    oTxt &= "," & OdrRD("tb1_T165")
                    oTxt &= "," & OdrRD("tb1_T166")
                    oTxt &= "," & OdrRD("tb1_T171")
                    oTxt &= "," & OdrRD("tb1_T172")
                    oTxt &= "," & OdrRD("tb1_T173")
                    oTxt &= "," & OdrRD("tb1_T174")
                    oTxt &= "," & OdrRD("tb1_T175")
                    oTxt &= "," & OdrRD("tb1_T176")
                    oTxt &= "," & OdrRD("tb1_T181")
                    oTxt &= "," & OdrRD("tb1_T182")
                    oTxt &= "," & OdrRD("tb1_T183")
                    oTxt &= "," & OdrRD("tb1_T184")
                    oTxt &= "," & OdrRD("tb1_T185")
                    oTxt &= "," & OdrRD("tb1_T186")
                    oTxt &= "," & OdrRD("tb1_T191")
                    oTxt &= "," & OdrRD("tb1_T192")
                    oTxt &= "," & OdrRD("tb1_T193")
                    oTxt &= "," & OdrRD("tb1_T194")
                    oTxt &= "," & OdrRD("tb1_T195")
                    oTxt &= "," & OdrRD("tb1_T196")
                    oTxt &= "," & OdrRD("tb1_T201")
                    oTxt &= "," & OdrRD("tb1_T202")
                    oTxt &= "," & OdrRD("tb1_T203")
                    oTxt &= "," & OdrRD("tb1_T204")
                    oTxt &= "," & OdrRD("tb1_T205")
                    oTxt &= "," & OdrRD("tb1_T206")
                    oTxt &= "," & OdrRD("tb1_T211")
                    oTxt &= "," & OdrRD("tb1_T212")
                    oTxt &= "," & OdrRD("tb1_T213")
                    oTxt &= "," & OdrRD("tb1_T214")
                    oTxt &= "," & OdrRD("tb1_T215")
                    oTxt &= "," & OdrRD("tb1_T216")
                    oTxt &= "," & OdrRD("tb1_T221")
                    oTxt &= "," & OdrRD("tb1_T222")
                    oTxt &= "," & OdrRD("tb1_T223")
                    oTxt &= "," & OdrRD("tb1_T224")
                    oTxt &= "," & OdrRD("tb1_T225")
                    oTxt &= "," & OdrRD("tb1_T226")
                    oTxt &= "," & OdrRD("tb1_T231")
                    oTxt &= "," & OdrRD("tb1_T232")
                    oTxt &= "," & OdrRD("tb1_T233")
                    oTxt &= "," & OdrRD("tb1_T234")
                    oTxt &= "," & OdrRD("tb1_T235")
                    oTxt &= "," & OdrRD("tb1_T236")
                    oTxt &= "," & OdrRD("tb1_T241")
                    oTxt &= "," & OdrRD("tb1_T242")
                    oTxt &= "," & OdrRD("tb1_T243")
                    oTxt &= "," & OdrRD("tb1_T244")
                    oTxt &= "," & OdrRD("tb1_T245")
                    oTxt &= "," & OdrRD("tb1_T246")
                    oTxt &= "," & OdrRD("tb1_T251")
                    oTxt &= "," & OdrRD("tb1_T252")
                    oTxt &= "," & OdrRD("tb1_T253")
                    oTxt &= "," & OdrRD("tb1_T254")
                    oTxt &= "," & OdrRD("tb1_T255")
                    oTxt &= "," & OdrRD("tb1_T256")
                    oTxt &= "," & OdrRD("tb1_T261")
                    oTxt &= "," & OdrRD("tb1_T262")
                    oTxt &= "," & OdrRD("tb1_T263")
                    oTxt &= "," & OdrRD("tb1_T264")
                    oTxt &= "," & OdrRD("tb1_T265")
                    oTxt &= "," & OdrRD("tb1_T266")
                    oTxt &= "," & OdrRD("tb1_T271")
                    oTxt &= "," & OdrRD("tb1_T272")
                    oTxt &= "," & OdrRD("tb1_T273")
                    oTxt &= "," & OdrRD("tb1_T274")
                    oTxt &= "," & OdrRD("tb1_T275")
                    oTxt &= "," & OdrRD("tb1_T276")
                    oTxt &= "," & OdrRD("tb1_T281")
                    oTxt &= "," & OdrRD("tb1_T282")
                    oTxt &= "," & OdrRD("tb1_T283")
                    oTxt &= "," & OdrRD("tb1_T284")
                    oTxt &= "," & OdrRD("tb1_T285")
                    oTxt &= "," & OdrRD("tb1_T286")
                    ' SEL is appended raw and unquoted, like the T columns.
                    oTxt &= "," & OdrRD("tb1_SEL")
                    ' CDATE is the only column with an explicit null check. A null value yields an
                    ' empty field (just the separator comma), so with a null CDATE the line built
                    ' so far ends in a comma.
                    If IsDBNull(OdrRD("tb1_CDATE")) Then
                        oTxt &= ","
                    Else
                        ' A non-null CDATE gets the same quoted yyyyMMdd treatment as NENDO and
                        ' TUKI.
                        oTxt &= ",""" & Date.Parse(OdrRD("tb1_CDATE")).ToString("yyyyMMdd") & """"
                    End If

                    ' The finished line goes through TrimTrailingComma before WriteLine. OUTCNT is
                    ' incremented only after the write, so it counts lines actually handed to the
                    ' writer.
                    wf.WriteLine(TrimTrailingComma(oTxt))
                    OUTCNT = OUTCNT + 1
                End While
            End If

            ' Closing here, before the result is set, flushes buffered output to disk. Clearing
            ' BlnFILE right after stops Finally from closing the writer a second time.
            wf.Close()
            BlnFILE = False

            ' The method reaches True after the loop finishes, whatever the number of rows,
            ' including zero. Exit Function still runs the Finally block before control returns.
            ExportBenefitRecords = True
            Exit Function
        Catch ex As Exception
            ' The original exception is kept as InnerException and its message gets the AKI0030OT
            ' prefix, so callers can tell which export failed. Finally still runs before the new
            ' exception leaves the method.
            Throw New Exception("AKI0030OT " & ex.Message, ex)
        Finally
            ' The reader is closed on success and failure alike. It is Nothing only when
            ' ExecuteSql2 threw before returning one.
            If OdrRD IsNot Nothing Then OdrRD.Close()
            ' True here means an exception struck between opening the file and the normal Close,
            ' so the partly written file must still be released.
            If BlnFILE Then
                wf.Close()
            End If
            ' This test runs on the failure path too, and depends only on OUTCNT at that moment.
            ' If nothing was written, the file is removed. If some lines were written before an
            ' exception, the file is kept and those lines are counted.
            If OUTCNT = 0 And System.IO.File.Exists(pPATH) Then

                ' The writer has already been closed above. The delete therefore happens after the
                ' file handle is released, and the order of these Finally steps matters.
                System.IO.File.Delete(pPATH)
            Else
                ' CheckCount is never reset in this method, so it accumulates the written-line
                ' counts of every call that produced output.
                CheckCount = CheckCount + OUTCNT
            End If
        End Try

    End Function

End Class
