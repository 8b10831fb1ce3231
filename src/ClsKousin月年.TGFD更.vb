Option Strict Off
Option Explicit On
Imports System.Data.Odbc

Partial Public Class ClsKousin月年

    '========================================================
    '月集計更新 TFPDDATA
    '========================================================
    Public Function TGFD更(ByVal gDIV As Integer) As Boolean
        ' Recalculates the derived columns of every TFPDDATA record that matches YearMonth,
        ' PrefectureCode, InsurerNumber and the given gDIV, then writes each record back by PKSEQ.
        ' Entered figures are only read; only the columns named in the UPDATE are overwritten.
        Dim dbReader As OdbcDataReader = Nothing
        ' Stays False only when an exception escapes, and that path rethrows. So whenever the
        ' method returns, it returns True, and callers learn of failure only through the
        ' exception.
        Dim sw As Boolean = False
        Dim sqlstr As String

        ' The query text is built step by step. Every column gets a tb1_ alias, and the loop reads
        ' each value back through that alias, so renaming a column means changing both the select
        ' item and the matching dbReader lookup.
        sqlstr = "select "
        ' PKSEQ enters no calculation. It is read only to aim each UPDATE at the record it came
        ' from.
        sqlstr = sqlstr & " tb1.PKSEQ as tb1_PKSEQ"
        sqlstr = sqlstr & ",tb1.T11 as tb1_T11"
        sqlstr = sqlstr & ",tb1.T12 as tb1_T12"
        sqlstr = sqlstr & ",tb1.T13 as tb1_T13"
        sqlstr = sqlstr & ",tb1.T21 as tb1_T21"
        sqlstr = sqlstr & ",tb1.T22 as tb1_T22"
        sqlstr = sqlstr & ",tb1.T23 as tb1_T23"
        sqlstr = sqlstr & ",tb1.T31 as tb1_T31"
        sqlstr = sqlstr & ",tb1.T32 as tb1_T32"
        sqlstr = sqlstr & ",tb1.T33 as tb1_T33"
        ' Rows T1x to T4x supply three figures each, at positions 1 to 3, and the loop adds them
        ' into T51 to T53.
        sqlstr = sqlstr & ",tb1.T41 as tb1_T41"
        sqlstr = sqlstr & ",tb1.T42 as tb1_T42"
        sqlstr = sqlstr & ",tb1.T43 as tb1_T43"
        ' T51 to T58 form the first eight-figure row. The rows T6x to T14x that follow have the
        ' same eight positions and are subtracted from it position by position to give T151 to
        ' T158.
        sqlstr = sqlstr & ",tb1.T51 as tb1_T51"
        sqlstr = sqlstr & ",tb1.T52 as tb1_T52"
        sqlstr = sqlstr & ",tb1.T53 as tb1_T53"
        sqlstr = sqlstr & ",tb1.T54 as tb1_T54"
        sqlstr = sqlstr & ",tb1.T55 as tb1_T55"
        sqlstr = sqlstr & ",tb1.T56 as tb1_T56"
        sqlstr = sqlstr & ",tb1.T57 as tb1_T57"
        sqlstr = sqlstr & ",tb1.T58 as tb1_T58"
        sqlstr = sqlstr & ",tb1.T61 as tb1_T61"
        sqlstr = sqlstr & ",tb1.T62 as tb1_T62"
        sqlstr = sqlstr & ",tb1.T63 as tb1_T63"
        sqlstr = sqlstr & ",tb1.T64 as tb1_T64"
        sqlstr = sqlstr & ",tb1.T65 as tb1_T65"
        sqlstr = sqlstr & ",tb1.T66 as tb1_T66"
        sqlstr = sqlstr & ",tb1.T67 as tb1_T67"
        sqlstr = sqlstr & ",tb1.T68 as tb1_T68"
        sqlstr = sqlstr & ",tb1.T71 as tb1_T71"
        sqlstr = sqlstr & ",tb1.T72 as tb1_T72"
        sqlstr = sqlstr & ",tb1.T73 as tb1_T73"
        sqlstr = sqlstr & ",tb1.T74 as tb1_T74"
        sqlstr = sqlstr & ",tb1.T75 as tb1_T75"
        sqlstr = sqlstr & ",tb1.T76 as tb1_T76"
        sqlstr = sqlstr & ",tb1.T77 as tb1_T77"
        sqlstr = sqlstr & ",tb1.T78 as tb1_T78"
        sqlstr = sqlstr & ",tb1.T81 as tb1_T81"
        sqlstr = sqlstr & ",tb1.T82 as tb1_T82"
        sqlstr = sqlstr & ",tb1.T83 as tb1_T83"
        sqlstr = sqlstr & ",tb1.T84 as tb1_T84"
        sqlstr = sqlstr & ",tb1.T85 as tb1_T85"
        sqlstr = sqlstr & ",tb1.T86 as tb1_T86"
        sqlstr = sqlstr & ",tb1.T87 as tb1_T87"
        sqlstr = sqlstr & ",tb1.T88 as tb1_T88"
        sqlstr = sqlstr & ",tb1.T91 as tb1_T91"
        sqlstr = sqlstr & ",tb1.T92 as tb1_T92"
        sqlstr = sqlstr & ",tb1.T93 as tb1_T93"
        sqlstr = sqlstr & ",tb1.T94 as tb1_T94"
        sqlstr = sqlstr & ",tb1.T95 as tb1_T95"
        sqlstr = sqlstr & ",tb1.T96 as tb1_T96"
        sqlstr = sqlstr & ",tb1.T97 as tb1_T97"
        sqlstr = sqlstr & ",tb1.T98 as tb1_T98"
        sqlstr = sqlstr & ",tb1.T101 as tb1_T101"
        sqlstr = sqlstr & ",tb1.T102 as tb1_T102"
        sqlstr = sqlstr & ",tb1.T103 as tb1_T103"
        sqlstr = sqlstr & ",tb1.T104 as tb1_T104"
        sqlstr = sqlstr & ",tb1.T105 as tb1_T105"
        sqlstr = sqlstr & ",tb1.T106 as tb1_T106"
        sqlstr = sqlstr & ",tb1.T107 as tb1_T107"
        sqlstr = sqlstr & ",tb1.T108 as tb1_T108"
        sqlstr = sqlstr & ",tb1.T111 as tb1_T111"
        sqlstr = sqlstr & ",tb1.T112 as tb1_T112"
        sqlstr = sqlstr & ",tb1.T113 as tb1_T113"
        sqlstr = sqlstr & ",tb1.T114 as tb1_T114"
        sqlstr = sqlstr & ",tb1.T115 as tb1_T115"
        sqlstr = sqlstr & ",tb1.T116 as tb1_T116"
        sqlstr = sqlstr & ",tb1.T117 as tb1_T117"
        sqlstr = sqlstr & ",tb1.T118 as tb1_T118"
        sqlstr = sqlstr & ",tb1.T121 as tb1_T121"
        sqlstr = sqlstr & ",tb1.T122 as tb1_T122"
        sqlstr = sqlstr & ",tb1.T123 as tb1_T123"
        sqlstr = sqlstr & ",tb1.T124 as tb1_T124"
        sqlstr = sqlstr & ",tb1.T125 as tb1_T125"
        sqlstr = sqlstr & ",tb1.T126 as tb1_T126"
        sqlstr = sqlstr & ",tb1.T127 as tb1_T127"
        sqlstr = sqlstr & ",tb1.T128 as tb1_T128"
        sqlstr = sqlstr & ",tb1.T131 as tb1_T131"
        sqlstr = sqlstr & ",tb1.T132 as tb1_T132"
        sqlstr = sqlstr & ",tb1.T133 as tb1_T133"
        sqlstr = sqlstr & ",tb1.T134 as tb1_T134"
        sqlstr = sqlstr & ",tb1.T135 as tb1_T135"
        sqlstr = sqlstr & ",tb1.T136 as tb1_T136"
        sqlstr = sqlstr & ",tb1.T137 as tb1_T137"
        sqlstr = sqlstr & ",tb1.T138 as tb1_T138"
        sqlstr = sqlstr & ",tb1.T141 as tb1_T141"
        sqlstr = sqlstr & ",tb1.T142 as tb1_T142"
        sqlstr = sqlstr & ",tb1.T143 as tb1_T143"
        sqlstr = sqlstr & ",tb1.T144 as tb1_T144"
        sqlstr = sqlstr & ",tb1.T145 as tb1_T145"
        sqlstr = sqlstr & ",tb1.T146 as tb1_T146"
        sqlstr = sqlstr & ",tb1.T147 as tb1_T147"
        sqlstr = sqlstr & ",tb1.T148 as tb1_T148"
        sqlstr = sqlstr & ",tb1.T151 as tb1_T151"
        sqlstr = sqlstr & ",tb1.T152 as tb1_T152"
        sqlstr = sqlstr & ",tb1.T153 as tb1_T153"
        sqlstr = sqlstr & ",tb1.T154 as tb1_T154"
        sqlstr = sqlstr & ",tb1.T155 as tb1_T155"
        sqlstr = sqlstr & ",tb1.T156 as tb1_T156"
        sqlstr = sqlstr & ",tb1.T157 as tb1_T157"
        sqlstr = sqlstr & ",tb1.T158 as tb1_T158"
        ' From T161 the groups hold six figures, x1 to x6, instead of eight. The balance rule uses
        ' positions 3, 4 and 6 of each of the ten groups T16x to T25x.
        sqlstr = sqlstr & ",tb1.T161 as tb1_T161"
        sqlstr = sqlstr & ",tb1.T162 as tb1_T162"
        sqlstr = sqlstr & ",tb1.T163 as tb1_T163"
        sqlstr = sqlstr & ",tb1.T164 as tb1_T164"
        sqlstr = sqlstr & ",tb1.T165 as tb1_T165"
        sqlstr = sqlstr & ",tb1.T166 as tb1_T166"
        sqlstr = sqlstr & ",tb1.T171 as tb1_T171"
        sqlstr = sqlstr & ",tb1.T172 as tb1_T172"
        sqlstr = sqlstr & ",tb1.T173 as tb1_T173"
        sqlstr = sqlstr & ",tb1.T174 as tb1_T174"
        sqlstr = sqlstr & ",tb1.T175 as tb1_T175"
        sqlstr = sqlstr & ",tb1.T176 as tb1_T176"
        sqlstr = sqlstr & ",tb1.T181 as tb1_T181"
        sqlstr = sqlstr & ",tb1.T182 as tb1_T182"
        sqlstr = sqlstr & ",tb1.T183 as tb1_T183"
        sqlstr = sqlstr & ",tb1.T184 as tb1_T184"
        sqlstr = sqlstr & ",tb1.T185 as tb1_T185"
        sqlstr = sqlstr & ",tb1.T186 as tb1_T186"
        sqlstr = sqlstr & ",tb1.T191 as tb1_T191"
        sqlstr = sqlstr & ",tb1.T192 as tb1_T192"
        sqlstr = sqlstr & ",tb1.T193 as tb1_T193"
        sqlstr = sqlstr & ",tb1.T194 as tb1_T194"
        sqlstr = sqlstr & ",tb1.T195 as tb1_T195"
        sqlstr = sqlstr & ",tb1.T196 as tb1_T196"
        sqlstr = sqlstr & ",tb1.T201 as tb1_T201"
        sqlstr = sqlstr & ",tb1.T202 as tb1_T202"
        sqlstr = sqlstr & ",tb1.T203 as tb1_T203"
        sqlstr = sqlstr & ",tb1.T204 as tb1_T204"
        sqlstr = sqlstr & ",tb1.T205 as tb1_T205"
        sqlstr = sqlstr & ",tb1.T206 as tb1_T206"
        sqlstr = sqlstr & ",tb1.T211 as tb1_T211"
        sqlstr = sqlstr & ",tb1.T212 as tb1_T212"
        sqlstr = sqlstr & ",tb1.T213 as tb1_T213"
        sqlstr = sqlstr & ",tb1.T214 as tb1_T214"
        sqlstr = sqlstr & ",tb1.T215 as tb1_T215"
        sqlstr = sqlstr & ",tb1.T216 as tb1_T216"
        sqlstr = sqlstr & ",tb1.T221 as tb1_T221"
        sqlstr = sqlstr & ",tb1.T222 as tb1_T222"
        sqlstr = sqlstr & ",tb1.T223 as tb1_T223"
        sqlstr = sqlstr & ",tb1.T224 as tb1_T224"
        sqlstr = sqlstr & ",tb1.T225 as tb1_T225"
        sqlstr = sqlstr & ",tb1.T226 as tb1_T226"
        sqlstr = sqlstr & ",tb1.T231 as tb1_T231"
        sqlstr = sqlstr & ",tb1.T232 as tb1_T232"
        sqlstr = sqlstr & ",tb1.T233 as tb1_T233"
        sqlstr = sqlstr & ",tb1.T234 as tb1_T234"
        sqlstr = sqlstr & ",tb1.T235 as tb1_T235"
        sqlstr = sqlstr & ",tb1.T236 as tb1_T236"
        sqlstr = sqlstr & ",tb1.T241 as tb1_T241"
        sqlstr = sqlstr & ",tb1.T242 as tb1_T242"
        sqlstr = sqlstr & ",tb1.T243 as tb1_T243"
        sqlstr = sqlstr & ",tb1.T244 as tb1_T244"
        sqlstr = sqlstr & ",tb1.T245 as tb1_T245"
        sqlstr = sqlstr & ",tb1.T246 as tb1_T246"
        sqlstr = sqlstr & ",tb1.T251 as tb1_T251"
        sqlstr = sqlstr & ",tb1.T252 as tb1_T252"
        sqlstr = sqlstr & ",tb1.T253 as tb1_T253"
        sqlstr = sqlstr & ",tb1.T254 as tb1_T254"
        sqlstr = sqlstr & ",tb1.T255 as tb1_T255"
        sqlstr = sqlstr & ",tb1.T256 as tb1_T256"
        ' T261 to T266 receive the totals over the ten groups above. T271 to T276 are a separate
        ' six-figure group that feeds only T275 and the grand totals T281 to T286.
        sqlstr = sqlstr & ",tb1.T261 as tb1_T261"
        sqlstr = sqlstr & ",tb1.T262 as tb1_T262"
        sqlstr = sqlstr & ",tb1.T263 as tb1_T263"
        sqlstr = sqlstr & ",tb1.T264 as tb1_T264"
        sqlstr = sqlstr & ",tb1.T265 as tb1_T265"
        sqlstr = sqlstr & ",tb1.T266 as tb1_T266"
        sqlstr = sqlstr & ",tb1.T271 as tb1_T271"
        sqlstr = sqlstr & ",tb1.T272 as tb1_T272"
        sqlstr = sqlstr & ",tb1.T273 as tb1_T273"
        sqlstr = sqlstr & ",tb1.T274 as tb1_T274"
        sqlstr = sqlstr & ",tb1.T275 as tb1_T275"
        sqlstr = sqlstr & ",tb1.T276 as tb1_T276"
        ' T281 to T288 are the eight grand totals, written at the end of each UPDATE.
        sqlstr = sqlstr & ",tb1.T281 as tb1_T281"
        sqlstr = sqlstr & ",tb1.T282 as tb1_T282"
        sqlstr = sqlstr & ",tb1.T283 as tb1_T283"
        sqlstr = sqlstr & ",tb1.T284 as tb1_T284"
        sqlstr = sqlstr & ",tb1.T285 as tb1_T285"
        sqlstr = sqlstr & ",tb1.T286 as tb1_T286"
        sqlstr = sqlstr & ",tb1.T287 as tb1_T287"
        sqlstr = sqlstr & ",tb1.T288 as tb1_T288"
        ' The UPDATE below names TFPDDATA without the tb1 alias, which exists only in this SELECT.
        sqlstr = sqlstr & " from TFPDDATA as tb1"
        ' Doubling single quotes keeps the month value inside its string literal. The other three
        ' keys go into the text unquoted, so they must be numeric for the statement to parse.
        sqlstr = sqlstr & " where tb1.TUKI = '" & Replace(CStr(YearMonth), "'", "''") & "' and tb1.TCD = " & PrefectureCode & " and tb1.HCD = " & InsurerNumber & " and tb1.DIV = " & gDIV
        sqlstr = sqlstr & ";"

        ' A single Try covers the read and every UPDATE. The first record that fails stops the
        ' loop, and the records after it keep their old derived values.
        Try

            ' The reader stays open for the whole loop below and is released only in the Finally
            ' block.
            dbReader = _database.ExecuteSql2(sqlstr) 'データリード
            ' If no record matches, nothing is written and the method still returns True.
            If dbReader.HasRows Then
                ' Declared once outside the loop. Each iteration restarts it with a plain
                ' assignment, so no text from the previous record carries over.
                Dim sqlstr2 As String
                ' Each record is recalculated and updated on its own. This method opens no
                ' transaction of its own around the loop.
                While dbReader.Read = True
                    ' With Option Strict Off, each value is converted implicitly to Decimal. A
                    ' NULL column arrives as DBNull, which does not convert, so a single empty
                    ' figure makes the whole call throw.
                    Dim T11 As Decimal = dbReader("tb1_T11")
                    Dim T12 As Decimal = dbReader("tb1_T12")
                    Dim T13 As Decimal = dbReader("tb1_T13")
                    Dim T21 As Decimal = dbReader("tb1_T21")
                    Dim T22 As Decimal = dbReader("tb1_T22")
                    Dim T23 As Decimal = dbReader("tb1_T23")
                    Dim T31 As Decimal = dbReader("tb1_T31")
                    Dim T32 As Decimal = dbReader("tb1_T32")
                    Dim T33 As Decimal = dbReader("tb1_T33")
                    Dim T41 As Decimal = dbReader("tb1_T41")
                    Dim T42 As Decimal = dbReader("tb1_T42")
                    Dim T43 As Decimal = dbReader("tb1_T43")
                    ' T54 to T57 feed T154 to T157, T284 to T286 and T287 directly. In that row
                    ' only T58 is recalculated.
                    Dim T54 As Decimal = dbReader("tb1_T54")
                    Dim T55 As Decimal = dbReader("tb1_T55")
                    Dim T56 As Decimal = dbReader("tb1_T56")
                    Dim T57 As Decimal = dbReader("tb1_T57")
                    Dim T61 As Decimal = dbReader("tb1_T61")
                    Dim T62 As Decimal = dbReader("tb1_T62")
                    Dim T63 As Decimal = dbReader("tb1_T63")
                    Dim T64 As Decimal = dbReader("tb1_T64")
                    Dim T65 As Decimal = dbReader("tb1_T65")
                    Dim T66 As Decimal = dbReader("tb1_T66")
                    Dim T67 As Decimal = dbReader("tb1_T67")
                    Dim T68 As Decimal = dbReader("tb1_T68")
                    Dim T71 As Decimal = dbReader("tb1_T71")
                    Dim T72 As Decimal = dbReader("tb1_T72")
                    Dim T73 As Decimal = dbReader("tb1_T73")
                    Dim T74 As Decimal = dbReader("tb1_T74")
                    Dim T75 As Decimal = dbReader("tb1_T75")
                    Dim T76 As Decimal = dbReader("tb1_T76")
                    Dim T77 As Decimal = dbReader("tb1_T77")
                    Dim T78 As Decimal = dbReader("tb1_T78")
                    Dim T81 As Decimal = dbReader("tb1_T81")
                    Dim T82 As Decimal = dbReader("tb1_T82")
                    Dim T83 As Decimal = dbReader("tb1_T83")
                    Dim T84 As Decimal = dbReader("tb1_T84")
                    Dim T85 As Decimal = dbReader("tb1_T85")
                    Dim T86 As Decimal = dbReader("tb1_T86")
                    Dim T87 As Decimal = dbReader("tb1_T87")
                    Dim T88 As Decimal = dbReader("tb1_T88")
                    Dim T91 As Decimal = dbReader("tb1_T91")
                    Dim T92 As Decimal = dbReader("tb1_T92")
                    Dim T93 As Decimal = dbReader("tb1_T93")
                    Dim T94 As Decimal = dbReader("tb1_T94")
                    Dim T95 As Decimal = dbReader("tb1_T95")
                    Dim T96 As Decimal = dbReader("tb1_T96")
                    Dim T97 As Decimal = dbReader("tb1_T97")
                    Dim T98 As Decimal = dbReader("tb1_T98")
                    Dim T101 As Decimal = dbReader("tb1_T101")
                    Dim T102 As Decimal = dbReader("tb1_T102")
                    Dim T103 As Decimal = dbReader("tb1_T103")
                    Dim T104 As Decimal = dbReader("tb1_T104")
                    Dim T105 As Decimal = dbReader("tb1_T105")
                    Dim T106 As Decimal = dbReader("tb1_T106")
                    Dim T107 As Decimal = dbReader("tb1_T107")
                    Dim T108 As Decimal = dbReader("tb1_T108")
                    Dim T111 As Decimal = dbReader("tb1_T111")
                    Dim T112 As Decimal = dbReader("tb1_T112")
                    Dim T113 As Decimal = dbReader("tb1_T113")
                    Dim T114 As Decimal = dbReader("tb1_T114")
                    Dim T115 As Decimal = dbReader("tb1_T115")
                    Dim T116 As Decimal = dbReader("tb1_T116")
                    Dim T117 As Decimal = dbReader("tb1_T117")
                    Dim T118 As Decimal = dbReader("tb1_T118")
                    Dim T121 As Decimal = dbReader("tb1_T121")
                    Dim T122 As Decimal = dbReader("tb1_T122")
                    Dim T123 As Decimal = dbReader("tb1_T123")
                    Dim T124 As Decimal = dbReader("tb1_T124")
                    Dim T125 As Decimal = dbReader("tb1_T125")
                    Dim T126 As Decimal = dbReader("tb1_T126")
                    Dim T127 As Decimal = dbReader("tb1_T127")
                    Dim T128 As Decimal = dbReader("tb1_T128")
                    Dim T131 As Decimal = dbReader("tb1_T131")
                    Dim T132 As Decimal = dbReader("tb1_T132")
                    Dim T133 As Decimal = dbReader("tb1_T133")
                    Dim T134 As Decimal = dbReader("tb1_T134")
                    Dim T135 As Decimal = dbReader("tb1_T135")
                    Dim T136 As Decimal = dbReader("tb1_T136")
                    Dim T137 As Decimal = dbReader("tb1_T137")
                    Dim T138 As Decimal = dbReader("tb1_T138")
                    Dim T141 As Decimal = dbReader("tb1_T141")
                    Dim T142 As Decimal = dbReader("tb1_T142")
                    Dim T143 As Decimal = dbReader("tb1_T143")
                    Dim T144 As Decimal = dbReader("tb1_T144")
                    Dim T145 As Decimal = dbReader("tb1_T145")
                    Dim T146 As Decimal = dbReader("tb1_T146")
                    Dim T147 As Decimal = dbReader("tb1_T147")
                    Dim T148 As Decimal = dbReader("tb1_T148")
                    ' T165 is not read because it is one of the balances derived below. The same
                    ' holds for T175 through T255 and for T275, and T261 to T266 are not read at
                    ' all.
                    Dim T161 As Decimal = dbReader("tb1_T161")
                    Dim T162 As Decimal = dbReader("tb1_T162")
                    Dim T163 As Decimal = dbReader("tb1_T163")
                    Dim T164 As Decimal = dbReader("tb1_T164")
                    Dim T166 As Decimal = dbReader("tb1_T166")
                    Dim T171 As Decimal = dbReader("tb1_T171")
                    Dim T172 As Decimal = dbReader("tb1_T172")
                    Dim T173 As Decimal = dbReader("tb1_T173")
                    Dim T174 As Decimal = dbReader("tb1_T174")
                    Dim T176 As Decimal = dbReader("tb1_T176")
                    Dim T181 As Decimal = dbReader("tb1_T181")
                    Dim T182 As Decimal = dbReader("tb1_T182")
                    Dim T183 As Decimal = dbReader("tb1_T183")
                    Dim T184 As Decimal = dbReader("tb1_T184")
                    Dim T186 As Decimal = dbReader("tb1_T186")
                    Dim T191 As Decimal = dbReader("tb1_T191")
                    Dim T192 As Decimal = dbReader("tb1_T192")
                    Dim T193 As Decimal = dbReader("tb1_T193")
                    Dim T194 As Decimal = dbReader("tb1_T194")
                    Dim T196 As Decimal = dbReader("tb1_T196")
                    Dim T201 As Decimal = dbReader("tb1_T201")
                    Dim T202 As Decimal = dbReader("tb1_T202")
                    Dim T203 As Decimal = dbReader("tb1_T203")
                    Dim T204 As Decimal = dbReader("tb1_T204")
                    Dim T206 As Decimal = dbReader("tb1_T206")
                    Dim T211 As Decimal = dbReader("tb1_T211")
                    Dim T212 As Decimal = dbReader("tb1_T212")
                    Dim T213 As Decimal = dbReader("tb1_T213")
                    Dim T214 As Decimal = dbReader("tb1_T214")
                    Dim T216 As Decimal = dbReader("tb1_T216")
                    Dim T221 As Decimal = dbReader("tb1_T221")
                    Dim T222 As Decimal = dbReader("tb1_T222")
                    Dim T223 As Decimal = dbReader("tb1_T223")
                    Dim T224 As Decimal = dbReader("tb1_T224")
                    Dim T226 As Decimal = dbReader("tb1_T226")
                    Dim T231 As Decimal = dbReader("tb1_T231")
                    Dim T232 As Decimal = dbReader("tb1_T232")
                    Dim T233 As Decimal = dbReader("tb1_T233")
                    Dim T234 As Decimal = dbReader("tb1_T234")
                    Dim T236 As Decimal = dbReader("tb1_T236")
                    Dim T241 As Decimal = dbReader("tb1_T241")
                    Dim T242 As Decimal = dbReader("tb1_T242")
                    Dim T243 As Decimal = dbReader("tb1_T243")
                    Dim T244 As Decimal = dbReader("tb1_T244")
                    Dim T246 As Decimal = dbReader("tb1_T246")
                    Dim T251 As Decimal = dbReader("tb1_T251")
                    Dim T252 As Decimal = dbReader("tb1_T252")
                    Dim T253 As Decimal = dbReader("tb1_T253")
                    Dim T254 As Decimal = dbReader("tb1_T254")
                    Dim T256 As Decimal = dbReader("tb1_T256")
                    ' T271 and T272 go only into T281 and T282. T273, T274 and T276 enter T275 and
                    ' the grand totals.
                    Dim T271 As Decimal = dbReader("tb1_T271")
                    Dim T272 As Decimal = dbReader("tb1_T272")
                    Dim T273 As Decimal = dbReader("tb1_T273")
                    Dim T274 As Decimal = dbReader("tb1_T274")
                    Dim T276 As Decimal = dbReader("tb1_T276")
                    ' These columns are derived here rather than read, so whatever they currently
                    ' hold is ignored and replaced.
                    Dim T51 As Decimal
                    ' Each of these is assigned exactly once below, before any use, so the zero a
                    ' Decimal starts with is never what gets written.
                    Dim T52 As Decimal
                    Dim T53 As Decimal
                    Dim T58 As Decimal
                    Dim T165 As Decimal
                    Dim T175 As Decimal
                    Dim T185 As Decimal
                    Dim T195 As Decimal
                    Dim T205 As Decimal
                    Dim T215 As Decimal
                    Dim T225 As Decimal
                    Dim T235 As Decimal
                    Dim T245 As Decimal
                    Dim T255 As Decimal
                    Dim T263 As Decimal
                    Dim T264 As Decimal
                    Dim T265 As Decimal
                    Dim T266 As Decimal
                    Dim T275 As Decimal
                    ' For example, T11=10, T21=20, T31=5 and T41=1 give T51=36. T54 to T57 are not
                    ' derived and are used as entered.
                    T51 = T11 + T21 + T31 + T41
                    ' Second-position figures: for example T12=3, T22=4, T32=0 and T42=1 give
                    ' T52=8.
                    T52 = T12 + T22 + T32 + T42
                    ' Third-position figures: for example T13=100, T23=50, T33=0 and T43=10 give
                    ' T53=160.
                    T53 = T13 + T23 + T33 + T43
                    ' T58 must exist before T158 and T288 use it below.
                    T58 = T68 + T78 + T88 + T98 + T108 + T118 + T128 + T138 + T148
                    ' Each balance is the third figure less the fourth and sixth. For example,
                    ' T163=100, T164=30 and T166=20 give T165=50. All ten must be set before T265
                    ' sums them.
                    T165 = T163 - T164 - T166
                    ' T175 to T255 repeat the T165 rule for each following group, each using its
                    ' own positions 3, 4 and 6.
                    T175 = T173 - T174 - T176
                    T185 = T183 - T184 - T186
                    T195 = T193 - T194 - T196
                    T205 = T203 - T204 - T206
                    T215 = T213 - T214 - T216
                    T225 = T223 - T224 - T226
                    T235 = T233 - T234 - T236
                    T245 = T243 - T244 - T246
                    T255 = T253 - T254 - T256
                    ' These four are kept in variables because the grand totals T283 to T286 reuse
                    ' them. T261 and T262 are only written, so they are summed inline in the
                    ' UPDATE.
                    T263 = T163 + T173 + T183 + T193 + T203 + T213 + T223 + T233 + T243 + T253
                    T264 = T164 + T174 + T184 + T194 + T204 + T214 + T224 + T234 + T244 + T254
                    ' Each balance is position 3 less positions 4 and 6, so T265 always equals
                    ' T263 - T264 - T266. For example T263=500, T264=120 and T266=80 give
                    ' T265=300.
                    T265 = T165 + T175 + T185 + T195 + T205 + T215 + T225 + T235 + T245 + T255
                    T266 = T166 + T176 + T186 + T196 + T206 + T216 + T226 + T236 + T246 + T256
                    ' Same balance rule as T165. It must be set before T285 adds it.
                    T275 = T273 - T274 - T276
                    ' Decimals appended with & are formatted with the current culture. The
                    ' statement is therefore valid SQL only under a culture whose decimal
                    ' separator is a period.
                    sqlstr2 = "UPDATE TFPDDATA SET "
                    ' Only the first SET item has no leading comma. If another item is moved to
                    ' the front, its comma must be removed and one added to the old first item.
                    sqlstr2 = sqlstr2 & " T51 =  " & T51
                    sqlstr2 = sqlstr2 & ",T52 =  " & T52
                    sqlstr2 = sqlstr2 & ",T53 =  " & T53
                    sqlstr2 = sqlstr2 & ",T58 =  " & T58
                    ' Each of T151 to T158 takes the matching T5x figure and subtracts the
                    ' same-position figure from T6x through T14x. For example, T51=36 with those
                    ' nine summing to 30 gives T151=6. A negative result is written as is, with no
                    ' clipping to zero.
                    sqlstr2 = sqlstr2 & ",T151 =  " & (T51 - T61 - T71 - T81 - T91 - T101 - T111 - T121 - T131 - T141)
                    ' T151 uses the freshly derived T51, so it reflects changes to T11, T21, T31
                    ' or T41 as well as to T61 through T141.
                    sqlstr2 = sqlstr2 & ",T152 =  " & (T52 - T62 - T72 - T82 - T92 - T102 - T112 - T122 - T132 - T142)
                    sqlstr2 = sqlstr2 & ",T153 =  " & (T53 - T63 - T73 - T83 - T93 - T103 - T113 - T123 - T133 - T143)
                    ' From T154 on, the first term is an entered figure rather than a derived one.
                    sqlstr2 = sqlstr2 & ",T154 =  " & (T54 - T64 - T74 - T84 - T94 - T104 - T114 - T124 - T134 - T144)
                    sqlstr2 = sqlstr2 & ",T155 =  " & (T55 - T65 - T75 - T85 - T95 - T105 - T115 - T125 - T135 - T145)
                    sqlstr2 = sqlstr2 & ",T156 =  " & (T56 - T66 - T76 - T86 - T96 - T106 - T116 - T126 - T136 - T146)
                    sqlstr2 = sqlstr2 & ",T157 =  " & (T57 - T67 - T77 - T87 - T97 - T107 - T117 - T127 - T137 - T147)
                    ' T58 is itself the sum of T68 to T148, so this expression evaluates to 0 for
                    ' every record.
                    sqlstr2 = sqlstr2 & ",T158 =  " & (T58 - T68 - T78 - T88 - T98 - T108 - T118 - T128 - T138 - T148)
                    ' These write the balances computed above, not the values read from the
                    ' record.
                    sqlstr2 = sqlstr2 & ",T165 =  " & T165
                    ' A balance is negative when positions 4 and 6 exceed position 3. For example
                    ' T173=10, T174=8 and T176=5 give T175=-3, and the text becomes T175 =  -3.
                    sqlstr2 = sqlstr2 & ",T175 =  " & T175
                    sqlstr2 = sqlstr2 & ",T185 =  " & T185
                    sqlstr2 = sqlstr2 & ",T195 =  " & T195
                    sqlstr2 = sqlstr2 & ",T205 =  " & T205
                    sqlstr2 = sqlstr2 & ",T215 =  " & T215
                    sqlstr2 = sqlstr2 & ",T225 =  " & T225
                    sqlstr2 = sqlstr2 & ",T235 =  " & T235
                    sqlstr2 = sqlstr2 & ",T245 =  " & T245
                    sqlstr2 = sqlstr2 & ",T255 =  " & T255
                    ' These sum the first and second figures across the ten groups T16x to T25x.
                    sqlstr2 = sqlstr2 & ",T261 =  " & (T161 + T171 + T181 + T191 + T201 + T211 + T221 + T231 + T241 + T251)
                    ' T262 sums the second figures. For example, ten groups each holding 2 give
                    ' T262=20.
                    sqlstr2 = sqlstr2 & ",T262 =  " & (T162 + T172 + T182 + T192 + T202 + T212 + T222 + T232 + T242 + T252)
                    ' T263 to T266 come from the same variables that feed T283 to T286 below, so
                    ' within one UPDATE the written totals and those inside the grand totals
                    ' agree.
                    sqlstr2 = sqlstr2 & ",T263 =  " & T263
                    sqlstr2 = sqlstr2 & ",T264 =  " & T264
                    sqlstr2 = sqlstr2 & ",T265 =  " & T265
                    sqlstr2 = sqlstr2 & ",T266 =  " & T266
                    ' T275 stands apart from T265, which covers only the groups T16x to T25x.
                    sqlstr2 = sqlstr2 & ",T275 =  " & T275
                    ' T281 and T282 add T27x to T5x. T283 to T286 also add the group totals T263
                    ' to T266. For example, T53=40, T263=100 and T273=5 give T283=145.
                    sqlstr2 = sqlstr2 & ",T281 =  " & (T51 + T271)
                    ' Unlike T283 to T286, these two include no group total, and T261 and T262
                    ' enter no T28x figure.
                    sqlstr2 = sqlstr2 & ",T282 =  " & (T52 + T272)
                    sqlstr2 = sqlstr2 & ",T283 =  " & (T53 + T263 + T273)
                    sqlstr2 = sqlstr2 & ",T284 =  " & (T54 + T264 + T274)
                    ' T285 adds the balances T265 and T275, so a negative balance lowers it. For
                    ' example T55=50, T265=-3 and T275=2 give T285=49.
                    sqlstr2 = sqlstr2 & ",T285 =  " & (T55 + T265 + T275)
                    sqlstr2 = sqlstr2 & ",T286 =  " & (T56 + T266 + T276)
                    ' T287 and T288 copy T57 and T58 unchanged.
                    sqlstr2 = sqlstr2 & ",T287 =  " & T57
                    ' Because T58 is the position-8 sum, T288 ends up equal to T68 + T78 + T88 +
                    ' T98 + T108 + T118 + T128 + T138 + T148.
                    sqlstr2 = sqlstr2 & ",T288 =  " & T58
                    ' PKSEQ comes from the row just read, so each UPDATE touches only that record,
                    ' even when several records share the same key values in the select.
                    sqlstr2 = sqlstr2 & " where PKSEQ = " & dbReader("tb1_PKSEQ") & ";"
                    ' The UPDATE is sent before the next Read, while the reader is still open.
                    _database.ExecuteSql(sqlstr2)
                End While
            End If

            ' Reached only when every matching record has been updated, or when none matched.
            sw = True
        Catch e As Exception
            ' Prefixes the method name to the message and keeps the original exception as
            ' InnerException. Records updated before the failure are not reverted by this method.
            Throw New Exception("TGFD更 " & e.Message, e)
        Finally
            ' Runs on both success and failure, so the reader is released even when an UPDATE
            ' throws mid-loop.
            If dbReader IsNot Nothing Then
                ' Dispose runs only when ExecuteSql2 returned a reader. If the query itself threw,
                ' dbReader is still Nothing.
                dbReader.Dispose()
            End If
        End Try
        Return sw
    End Function

End Class
