Imports System.Data.Odbc

Partial Public Class ClsKousin月年

    '保険給付の内訳部分を作る
    Public Function 保険給付作1(ByVal gDIV As Integer) As Boolean

        ' For the current month, prefecture and insurer and the given division, this overwrites
        ' the amounts of every matching 保険給付 row with work-table figures. It either returns True
        ' or throws, so the initial False is never what a caller receives. The reader starts as
        ' Nothing so the Finally block can tell whether one was ever opened.
        Dim dr As OdbcDataReader = Nothing
        保険給付作1 = False

        ' The select text is built up piece by piece in this one string and sent in a single call
        ' to ExecuteSql2. The empty start value is replaced at once by the first assignment below,
        ' so nothing is carried over from earlier text.
        Dim strSQL As String = ""

        'SQL文作成
        strSQL = "select "
        ' Each column carries its table prefix because both tables use the same T column names.
        ' The reader is indexed by these aliases, so renaming one here means changing the matching
        ' dr(...) below.
        strSQL &= " tb1.PKSEQ as tb1_PKSEQ"
        ' Both tables have a PKSEQ column, and each comes back under its own alias so the reader
        ' can tell them apart. Using tb2_PKSEQ in place of tb1_PKSEQ would point each UPDATE at a
        ' 保険給付 row picked by the work table's numbering.
        strSQL &= ",tb2.PKSEQ as tb2_PKSEQ"
        ' Because of the join and the where clause, tb1_TUKI, tb1_TCD, tb1_HCD and tb1_DIV match
        ' the filter values in every row the reader returns. NENDO plays no part in either clause.
        strSQL &= ",tb1.NENDO as tb1_NENDO"
        strSQL &= ",tb1.TUKI as tb1_TUKI"
        strSQL &= ",tb1.TCD as tb1_TCD"
        strSQL &= ",tb1.HCD as tb1_HCD"
        strSQL &= ",tb1.DIV as tb1_DIV"
        ' Column names are T, then a group number, then one digit for the place within the group.
        ' So T101 is group 10, place 1, and T286 is group 28, place 6. Groups 1 to 4 are selected
        ' with places 1 to 3 only.
        strSQL &= ",tb1.T11 as tb1_T11"
        strSQL &= ",tb1.T12 as tb1_T12"
        strSQL &= ",tb1.T13 as tb1_T13"
        strSQL &= ",tb1.T21 as tb1_T21"
        strSQL &= ",tb1.T22 as tb1_T22"
        strSQL &= ",tb1.T23 as tb1_T23"
        strSQL &= ",tb1.T31 as tb1_T31"
        strSQL &= ",tb1.T32 as tb1_T32"
        strSQL &= ",tb1.T33 as tb1_T33"
        strSQL &= ",tb1.T41 as tb1_T41"
        strSQL &= ",tb1.T42 as tb1_T42"
        strSQL &= ",tb1.T43 as tb1_T43"
        ' From group 5 up to group 28, the last group selected, the tb1 list has six places per
        ' group.
        strSQL &= ",tb1.T51 as tb1_T51"
        strSQL &= ",tb1.T52 as tb1_T52"
        strSQL &= ",tb1.T53 as tb1_T53"
        strSQL &= ",tb1.T54 as tb1_T54"
        strSQL &= ",tb1.T55 as tb1_T55"
        strSQL &= ",tb1.T56 as tb1_T56"
        strSQL &= ",tb1.T61 as tb1_T61"
        strSQL &= ",tb1.T62 as tb1_T62"
        strSQL &= ",tb1.T63 as tb1_T63"
        strSQL &= ",tb1.T64 as tb1_T64"
        strSQL &= ",tb1.T65 as tb1_T65"
        strSQL &= ",tb1.T66 as tb1_T66"
        strSQL &= ",tb1.T71 as tb1_T71"
        strSQL &= ",tb1.T72 as tb1_T72"
        strSQL &= ",tb1.T73 as tb1_T73"
        strSQL &= ",tb1.T74 as tb1_T74"
        strSQL &= ",tb1.T75 as tb1_T75"
        strSQL &= ",tb1.T76 as tb1_T76"
        strSQL &= ",tb1.T81 as tb1_T81"
        strSQL &= ",tb1.T82 as tb1_T82"
        strSQL &= ",tb1.T83 as tb1_T83"
        strSQL &= ",tb1.T84 as tb1_T84"
        strSQL &= ",tb1.T85 as tb1_T85"
        strSQL &= ",tb1.T86 as tb1_T86"
        strSQL &= ",tb1.T91 as tb1_T91"
        strSQL &= ",tb1.T92 as tb1_T92"
        strSQL &= ",tb1.T93 as tb1_T93"
        strSQL &= ",tb1.T94 as tb1_T94"
        strSQL &= ",tb1.T95 as tb1_T95"
        strSQL &= ",tb1.T96 as tb1_T96"
        strSQL &= ",tb1.T101 as tb1_T101"
        strSQL &= ",tb1.T102 as tb1_T102"
        strSQL &= ",tb1.T103 as tb1_T103"
        strSQL &= ",tb1.T104 as tb1_T104"
        strSQL &= ",tb1.T105 as tb1_T105"
        strSQL &= ",tb1.T106 as tb1_T106"
        strSQL &= ",tb1.T111 as tb1_T111"
        strSQL &= ",tb1.T112 as tb1_T112"
        strSQL &= ",tb1.T113 as tb1_T113"
        strSQL &= ",tb1.T114 as tb1_T114"
        strSQL &= ",tb1.T115 as tb1_T115"
        strSQL &= ",tb1.T116 as tb1_T116"
        strSQL &= ",tb1.T121 as tb1_T121"
        strSQL &= ",tb1.T122 as tb1_T122"
        strSQL &= ",tb1.T123 as tb1_T123"
        strSQL &= ",tb1.T124 as tb1_T124"
        strSQL &= ",tb1.T125 as tb1_T125"
        strSQL &= ",tb1.T126 as tb1_T126"
        strSQL &= ",tb1.T131 as tb1_T131"
        strSQL &= ",tb1.T132 as tb1_T132"
        strSQL &= ",tb1.T133 as tb1_T133"
        strSQL &= ",tb1.T134 as tb1_T134"
        strSQL &= ",tb1.T135 as tb1_T135"
        strSQL &= ",tb1.T136 as tb1_T136"
        strSQL &= ",tb1.T141 as tb1_T141"
        strSQL &= ",tb1.T142 as tb1_T142"
        strSQL &= ",tb1.T143 as tb1_T143"
        strSQL &= ",tb1.T144 as tb1_T144"
        strSQL &= ",tb1.T145 as tb1_T145"
        strSQL &= ",tb1.T146 as tb1_T146"
        strSQL &= ",tb1.T151 as tb1_T151"
        strSQL &= ",tb1.T152 as tb1_T152"
        strSQL &= ",tb1.T153 as tb1_T153"
        strSQL &= ",tb1.T154 as tb1_T154"
        strSQL &= ",tb1.T155 as tb1_T155"
        strSQL &= ",tb1.T156 as tb1_T156"
        strSQL &= ",tb1.T161 as tb1_T161"
        strSQL &= ",tb1.T162 as tb1_T162"
        strSQL &= ",tb1.T163 as tb1_T163"
        strSQL &= ",tb1.T164 as tb1_T164"
        strSQL &= ",tb1.T165 as tb1_T165"
        strSQL &= ",tb1.T166 as tb1_T166"
        strSQL &= ",tb1.T171 as tb1_T171"
        strSQL &= ",tb1.T172 as tb1_T172"
        strSQL &= ",tb1.T173 as tb1_T173"
        strSQL &= ",tb1.T174 as tb1_T174"
        strSQL &= ",tb1.T175 as tb1_T175"
        strSQL &= ",tb1.T176 as tb1_T176"
        strSQL &= ",tb1.T181 as tb1_T181"
        strSQL &= ",tb1.T182 as tb1_T182"
        strSQL &= ",tb1.T183 as tb1_T183"
        strSQL &= ",tb1.T184 as tb1_T184"
        strSQL &= ",tb1.T185 as tb1_T185"
        strSQL &= ",tb1.T186 as tb1_T186"
        strSQL &= ",tb1.T191 as tb1_T191"
        strSQL &= ",tb1.T192 as tb1_T192"
        strSQL &= ",tb1.T193 as tb1_T193"
        strSQL &= ",tb1.T194 as tb1_T194"
        strSQL &= ",tb1.T195 as tb1_T195"
        strSQL &= ",tb1.T196 as tb1_T196"
        strSQL &= ",tb1.T201 as tb1_T201"
        strSQL &= ",tb1.T202 as tb1_T202"
        strSQL &= ",tb1.T203 as tb1_T203"
        strSQL &= ",tb1.T204 as tb1_T204"
        strSQL &= ",tb1.T205 as tb1_T205"
        strSQL &= ",tb1.T206 as tb1_T206"
        strSQL &= ",tb1.T211 as tb1_T211"
        strSQL &= ",tb1.T212 as tb1_T212"
        strSQL &= ",tb1.T213 as tb1_T213"
        strSQL &= ",tb1.T214 as tb1_T214"
        strSQL &= ",tb1.T215 as tb1_T215"
        strSQL &= ",tb1.T216 as tb1_T216"
        strSQL &= ",tb1.T221 as tb1_T221"
        strSQL &= ",tb1.T222 as tb1_T222"
        strSQL &= ",tb1.T223 as tb1_T223"
        strSQL &= ",tb1.T224 as tb1_T224"
        strSQL &= ",tb1.T225 as tb1_T225"
        strSQL &= ",tb1.T226 as tb1_T226"
        strSQL &= ",tb1.T231 as tb1_T231"
        strSQL &= ",tb1.T232 as tb1_T232"
        strSQL &= ",tb1.T233 as tb1_T233"
        strSQL &= ",tb1.T234 as tb1_T234"
        strSQL &= ",tb1.T235 as tb1_T235"
        strSQL &= ",tb1.T236 as tb1_T236"
        strSQL &= ",tb1.T241 as tb1_T241"
        strSQL &= ",tb1.T242 as tb1_T242"
        strSQL &= ",tb1.T243 as tb1_T243"
        strSQL &= ",tb1.T244 as tb1_T244"
        strSQL &= ",tb1.T245 as tb1_T245"
        strSQL &= ",tb1.T246 as tb1_T246"
        strSQL &= ",tb1.T251 as tb1_T251"
        strSQL &= ",tb1.T252 as tb1_T252"
        strSQL &= ",tb1.T253 as tb1_T253"
        strSQL &= ",tb1.T254 as tb1_T254"
        strSQL &= ",tb1.T255 as tb1_T255"
        strSQL &= ",tb1.T256 as tb1_T256"
        strSQL &= ",tb1.T261 as tb1_T261"
        strSQL &= ",tb1.T262 as tb1_T262"
        strSQL &= ",tb1.T263 as tb1_T263"
        strSQL &= ",tb1.T264 as tb1_T264"
        strSQL &= ",tb1.T265 as tb1_T265"
        strSQL &= ",tb1.T266 as tb1_T266"
        strSQL &= ",tb1.T271 as tb1_T271"
        strSQL &= ",tb1.T272 as tb1_T272"
        strSQL &= ",tb1.T273 as tb1_T273"
        strSQL &= ",tb1.T274 as tb1_T274"
        strSQL &= ",tb1.T275 as tb1_T275"
        strSQL &= ",tb1.T276 as tb1_T276"
        strSQL &= ",tb1.T281 as tb1_T281"
        strSQL &= ",tb1.T282 as tb1_T282"
        strSQL &= ",tb1.T283 as tb1_T283"
        strSQL &= ",tb1.T284 as tb1_T284"
        strSQL &= ",tb1.T285 as tb1_T285"
        ' Every entry after the first starts with a comma, and the first entry, tb1.PKSEQ, starts
        ' with a space. Adding or removing a column must keep this pattern, or the select text
        ' will not parse.
        strSQL &= ",tb1.T286 as tb1_T286"
        ' The UPDATE takes its new values only from these tb2 columns and finds its target row by
        ' tb1_PKSEQ.
        strSQL &= ",tb2.T11 as tb2_T11"
        strSQL &= ",tb2.T12 as tb2_T12"
        strSQL &= ",tb2.T13 as tb2_T13"
        strSQL &= ",tb2.T21 as tb2_T21"
        strSQL &= ",tb2.T22 as tb2_T22"
        strSQL &= ",tb2.T23 as tb2_T23"
        strSQL &= ",tb2.T31 as tb2_T31"
        strSQL &= ",tb2.T32 as tb2_T32"
        strSQL &= ",tb2.T33 as tb2_T33"
        strSQL &= ",tb2.T41 as tb2_T41"
        strSQL &= ",tb2.T42 as tb2_T42"
        strSQL &= ",tb2.T43 as tb2_T43"
        strSQL &= ",tb2.T51 as tb2_T51"
        strSQL &= ",tb2.T52 as tb2_T52"
        strSQL &= ",tb2.T53 as tb2_T53"
        strSQL &= ",tb2.T54 as tb2_T54"
        strSQL &= ",tb2.T55 as tb2_T55"
        ' T57 and T58, and their counterparts in the later adjusted groups, are read only from the
        ' work table. They feed the adjusted sums below and are not written back to columns of
        ' their own. Columns are read by alias, so their place in this list does not matter.
        strSQL &= ",tb2.T57 as tb2_T57"
        ' Places 7 and 8 are selected only for groups 5 to 15 and group 28. Each place 7 is used
        ' once, in the place-5 sum. Each place 8 is used twice, added to place 5 and taken from
        ' place 6.
        strSQL &= ",tb2.T58 as tb2_T58"
        strSQL &= ",tb2.T56 as tb2_T56"
        strSQL &= ",tb2.T61 as tb2_T61"
        strSQL &= ",tb2.T62 as tb2_T62"
        strSQL &= ",tb2.T63 as tb2_T63"
        strSQL &= ",tb2.T64 as tb2_T64"
        strSQL &= ",tb2.T65 as tb2_T65"
        ' Group 6 uses the same order as group 5: places 1 to 5, then 7 and 8, then 6.
        strSQL &= ",tb2.T67 as tb2_T67"
        strSQL &= ",tb2.T68 as tb2_T68"
        strSQL &= ",tb2.T66 as tb2_T66"
        strSQL &= ",tb2.T71 as tb2_T71"
        strSQL &= ",tb2.T72 as tb2_T72"
        strSQL &= ",tb2.T73 as tb2_T73"
        strSQL &= ",tb2.T74 as tb2_T74"
        strSQL &= ",tb2.T75 as tb2_T75"
        strSQL &= ",tb2.T77 as tb2_T77"
        strSQL &= ",tb2.T78 as tb2_T78"
        strSQL &= ",tb2.T76 as tb2_T76"
        strSQL &= ",tb2.T81 as tb2_T81"
        strSQL &= ",tb2.T82 as tb2_T82"
        strSQL &= ",tb2.T83 as tb2_T83"
        strSQL &= ",tb2.T84 as tb2_T84"
        strSQL &= ",tb2.T85 as tb2_T85"
        strSQL &= ",tb2.T87 as tb2_T87"
        strSQL &= ",tb2.T88 as tb2_T88"
        strSQL &= ",tb2.T86 as tb2_T86"
        strSQL &= ",tb2.T91 as tb2_T91"
        strSQL &= ",tb2.T92 as tb2_T92"
        strSQL &= ",tb2.T93 as tb2_T93"
        strSQL &= ",tb2.T94 as tb2_T94"
        strSQL &= ",tb2.T95 as tb2_T95"
        strSQL &= ",tb2.T97 as tb2_T97"
        strSQL &= ",tb2.T98 as tb2_T98"
        strSQL &= ",tb2.T96 as tb2_T96"
        strSQL &= ",tb2.T101 as tb2_T101"
        strSQL &= ",tb2.T102 as tb2_T102"
        strSQL &= ",tb2.T103 as tb2_T103"
        strSQL &= ",tb2.T104 as tb2_T104"
        strSQL &= ",tb2.T105 as tb2_T105"
        strSQL &= ",tb2.T107 as tb2_T107"
        strSQL &= ",tb2.T108 as tb2_T108"
        strSQL &= ",tb2.T106 as tb2_T106"
        strSQL &= ",tb2.T111 as tb2_T111"
        strSQL &= ",tb2.T112 as tb2_T112"
        strSQL &= ",tb2.T113 as tb2_T113"
        strSQL &= ",tb2.T114 as tb2_T114"
        strSQL &= ",tb2.T115 as tb2_T115"
        strSQL &= ",tb2.T117 as tb2_T117"
        strSQL &= ",tb2.T118 as tb2_T118"
        strSQL &= ",tb2.T116 as tb2_T116"
        strSQL &= ",tb2.T121 as tb2_T121"
        strSQL &= ",tb2.T122 as tb2_T122"
        strSQL &= ",tb2.T123 as tb2_T123"
        strSQL &= ",tb2.T124 as tb2_T124"
        strSQL &= ",tb2.T125 as tb2_T125"
        strSQL &= ",tb2.T127 as tb2_T127"
        strSQL &= ",tb2.T128 as tb2_T128"
        strSQL &= ",tb2.T126 as tb2_T126"
        strSQL &= ",tb2.T131 as tb2_T131"
        strSQL &= ",tb2.T132 as tb2_T132"
        strSQL &= ",tb2.T133 as tb2_T133"
        strSQL &= ",tb2.T134 as tb2_T134"
        strSQL &= ",tb2.T135 as tb2_T135"
        strSQL &= ",tb2.T137 as tb2_T137"
        strSQL &= ",tb2.T138 as tb2_T138"
        strSQL &= ",tb2.T136 as tb2_T136"
        strSQL &= ",tb2.T141 as tb2_T141"
        strSQL &= ",tb2.T142 as tb2_T142"
        strSQL &= ",tb2.T143 as tb2_T143"
        strSQL &= ",tb2.T144 as tb2_T144"
        strSQL &= ",tb2.T145 as tb2_T145"
        strSQL &= ",tb2.T147 as tb2_T147"
        strSQL &= ",tb2.T148 as tb2_T148"
        strSQL &= ",tb2.T146 as tb2_T146"
        strSQL &= ",tb2.T151 as tb2_T151"
        strSQL &= ",tb2.T152 as tb2_T152"
        strSQL &= ",tb2.T153 as tb2_T153"
        strSQL &= ",tb2.T154 as tb2_T154"
        strSQL &= ",tb2.T155 as tb2_T155"
        strSQL &= ",tb2.T157 as tb2_T157"
        strSQL &= ",tb2.T158 as tb2_T158"
        strSQL &= ",tb2.T156 as tb2_T156"
        strSQL &= ",tb2.T161 as tb2_T161"
        strSQL &= ",tb2.T162 as tb2_T162"
        strSQL &= ",tb2.T163 as tb2_T163"
        strSQL &= ",tb2.T164 as tb2_T164"
        strSQL &= ",tb2.T165 as tb2_T165"
        ' From group 16 through group 27, each group selects places 1 to 6 in order, the same
        ' layout as the tb1 list.
        strSQL &= ",tb2.T166 as tb2_T166"
        strSQL &= ",tb2.T171 as tb2_T171"
        strSQL &= ",tb2.T172 as tb2_T172"
        strSQL &= ",tb2.T173 as tb2_T173"
        strSQL &= ",tb2.T174 as tb2_T174"
        strSQL &= ",tb2.T175 as tb2_T175"
        strSQL &= ",tb2.T176 as tb2_T176"
        strSQL &= ",tb2.T181 as tb2_T181"
        strSQL &= ",tb2.T182 as tb2_T182"
        strSQL &= ",tb2.T183 as tb2_T183"
        strSQL &= ",tb2.T184 as tb2_T184"
        strSQL &= ",tb2.T185 as tb2_T185"
        strSQL &= ",tb2.T186 as tb2_T186"
        strSQL &= ",tb2.T191 as tb2_T191"
        strSQL &= ",tb2.T192 as tb2_T192"
        strSQL &= ",tb2.T193 as tb2_T193"
        strSQL &= ",tb2.T194 as tb2_T194"
        strSQL &= ",tb2.T195 as tb2_T195"
        strSQL &= ",tb2.T196 as tb2_T196"
        strSQL &= ",tb2.T201 as tb2_T201"
        strSQL &= ",tb2.T202 as tb2_T202"
        strSQL &= ",tb2.T203 as tb2_T203"
        strSQL &= ",tb2.T204 as tb2_T204"
        strSQL &= ",tb2.T205 as tb2_T205"
        strSQL &= ",tb2.T206 as tb2_T206"
        strSQL &= ",tb2.T211 as tb2_T211"
        strSQL &= ",tb2.T212 as tb2_T212"
        strSQL &= ",tb2.T213 as tb2_T213"
        strSQL &= ",tb2.T214 as tb2_T214"
        strSQL &= ",tb2.T215 as tb2_T215"
        strSQL &= ",tb2.T216 as tb2_T216"
        strSQL &= ",tb2.T221 as tb2_T221"
        strSQL &= ",tb2.T222 as tb2_T222"
        strSQL &= ",tb2.T223 as tb2_T223"
        strSQL &= ",tb2.T224 as tb2_T224"
        strSQL &= ",tb2.T225 as tb2_T225"
        strSQL &= ",tb2.T226 as tb2_T226"
        strSQL &= ",tb2.T231 as tb2_T231"
        strSQL &= ",tb2.T232 as tb2_T232"
        strSQL &= ",tb2.T233 as tb2_T233"
        strSQL &= ",tb2.T234 as tb2_T234"
        strSQL &= ",tb2.T235 as tb2_T235"
        strSQL &= ",tb2.T236 as tb2_T236"
        strSQL &= ",tb2.T241 as tb2_T241"
        strSQL &= ",tb2.T242 as tb2_T242"
        strSQL &= ",tb2.T243 as tb2_T243"
        strSQL &= ",tb2.T244 as tb2_T244"
        strSQL &= ",tb2.T245 as tb2_T245"
        strSQL &= ",tb2.T246 as tb2_T246"
        strSQL &= ",tb2.T251 as tb2_T251"
        strSQL &= ",tb2.T252 as tb2_T252"
        strSQL &= ",tb2.T253 as tb2_T253"
        strSQL &= ",tb2.T254 as tb2_T254"
        strSQL &= ",tb2.T255 as tb2_T255"
        strSQL &= ",tb2.T256 as tb2_T256"
        strSQL &= ",tb2.T261 as tb2_T261"
        strSQL &= ",tb2.T262 as tb2_T262"
        strSQL &= ",tb2.T263 as tb2_T263"
        strSQL &= ",tb2.T264 as tb2_T264"
        strSQL &= ",tb2.T265 as tb2_T265"
        strSQL &= ",tb2.T266 as tb2_T266"
        strSQL &= ",tb2.T271 as tb2_T271"
        strSQL &= ",tb2.T272 as tb2_T272"
        strSQL &= ",tb2.T273 as tb2_T273"
        strSQL &= ",tb2.T274 as tb2_T274"
        strSQL &= ",tb2.T275 as tb2_T275"
        strSQL &= ",tb2.T276 as tb2_T276"
        strSQL &= ",tb2.T281 as tb2_T281"
        strSQL &= ",tb2.T282 as tb2_T282"
        strSQL &= ",tb2.T283 as tb2_T283"
        strSQL &= ",tb2.T284 as tb2_T284"
        strSQL &= ",tb2.T285 as tb2_T285"
        ' After group 15, T287 and T288 are the only place-7 and place-8 columns that are
        ' selected.
        strSQL &= ",tb2.T287 as tb2_T287"
        strSQL &= ",tb2.T288 as tb2_T288"
        ' This is the last select column, so no comma follows it. The from clause, which opens
        ' with its own leading space, comes straight after.
        strSQL &= ",tb2.T286 as tb2_T286"
        ' The join pairs rows on TUKI, TCD, HCD and DIV only. Rows are therefore matched without
        ' regard to NENDO.
        strSQL &= " from 保険給付 as tb1"
        ' This is an inner join, so a 保険給付 row with no TFPDDATA row for the same month,
        ' prefecture, insurer and division is left as it is. If several work-table rows match one
        ' row, that row is updated once per match, and the last one read is the one that stays.
        strSQL &= " inner join TFPDDATA as tb2 on tb1.TUKI = tb2.TUKI and tb1.TCD = tb2.TCD and tb1.HCD = tb2.HCD and tb1.DIV = tb2.DIV"
        ' YearMonth is compared as quoted text, while the prefecture code, insurer number and
        ' division go in as bare numbers, so the values must fit these column types.
        strSQL &= " where tb1.TUKI = '" & YearMonth & "' and tb1.TCD = " & PrefectureCode.ToString & " and tb1.HCD = " & InsurerNumber.ToString & " and tb1.DIV = " & gDIV
        ' YearMonth, PrefectureCode and InsurerNumber are not parameters of this method, so they
        ' must already hold the wanted values when it is called. gDIV is the only input the caller
        ' passes in directly.
        strSQL &= ";"

        'SQL実行
        Try
            ' The reader from ExecuteSql2 is kept in dr so that Finally can dispose of it. The
            ' UPDATE statements below go through ExecuteSql on the same _database object, not
            ' through this reader.
            dr = _database.ExecuteSql2(strSQL)

            ' When nothing matches, no UPDATE is sent and the function still returns True.
            If dr.HasRows Then

                ' Each matched row gets its own UPDATE, sent while this reader is still open on
                ' the select.
                Do While dr.Read

                    'UPDATE
                    Dim strSQL6 As String = "UPDATE 保険給付 SET "
                    '資格・付加給付用まとめテーブルのワークテーブルからコピー
                    strSQL6 += " T11 =  " & dr("tb2_T11")
                    ' Groups 1 to 4 have only three columns and are copied as they are. Each value
                    ' goes into the SQL text exactly as the reader returns it, so every work-table
                    ' column used here must hold a number for the statement to parse.
                    strSQL6 += ",T12 =  " & dr("tb2_T12")
                    ' Each SET item is a column name, an equals sign with two spaces after it, and
                    ' the value with no quotes. For example, a work-table value of 7 gives ",T12 =
                    ' 7".
                    strSQL6 += ",T13 =  " & dr("tb2_T13")
                    strSQL6 += ",T21 =  " & dr("tb2_T21")
                    strSQL6 += ",T22 =  " & dr("tb2_T22")
                    strSQL6 += ",T23 =  " & dr("tb2_T23")
                    strSQL6 += ",T31 =  " & dr("tb2_T31")
                    strSQL6 += ",T32 =  " & dr("tb2_T32")
                    strSQL6 += ",T33 =  " & dr("tb2_T33")
                    ' Group 4 is the last group with three places. From group 5 on, each group
                    ' writes six places.
                    strSQL6 += ",T41 =  " & dr("tb2_T41")
                    strSQL6 += ",T42 =  " & dr("tb2_T42")
                    strSQL6 += ",T43 =  " & dr("tb2_T43")
                    ' Group 5 is the first six-place group. Places 1 to 4 are copied as they are,
                    ' and only places 5 and 6 are changed from the work-table values.
                    strSQL6 += ",T51 =  " & dr("tb2_T51")
                    strSQL6 += ",T52 =  " & dr("tb2_T52")
                    strSQL6 += ",T53 =  " & dr("tb2_T53")
                    strSQL6 += ",T54 =  " & dr("tb2_T54")
                    ' The + operators bind tighter than &, so the three work-table values are
                    ' added as numbers before the total is appended to the SQL text. Example: T55
                    ' = 100, T57 = 20, T58 = 5 gives "T55 = 125".
                    strSQL6 += ",T55 =  " & dr("tb2_T55") + dr("tb2_T57") + dr("tb2_T58")
                    ' T58 is added to column 5 above and taken out of column 6 here, so it moves
                    ' within the pair, while T57 is only added. Example: T56 = 50, T58 = 5 gives
                    ' "T56 = 45". With the figures above, the pair totals 170, which is the old
                    ' 150 plus T57.
                    strSQL6 += ",T56 =  " & dr("tb2_T56") - dr("tb2_T58")
                    ' Places 1 to 4 of group 6 are plain copies, as in group 5.
                    strSQL6 += ",T61 =  " & dr("tb2_T61")
                    strSQL6 += ",T62 =  " & dr("tb2_T62")
                    strSQL6 += ",T63 =  " & dr("tb2_T63")
                    strSQL6 += ",T64 =  " & dr("tb2_T64")
                    ' This is the same rule as the fifth group: column 5 gets columns 5, 7 and 8,
                    ' and column 6 loses column 8. It applies to groups 5 to 15 and to group 28
                    ' only.
                    strSQL6 += ",T65 =  " & dr("tb2_T65") + dr("tb2_T67") + dr("tb2_T68")
                    ' The minus also binds before &, so the difference is worked out first and
                    ' written with its sign. For example, T66 = 3 and T68 = 10 gives "T66 =  -7".
                    strSQL6 += ",T66 =  " & dr("tb2_T66") - dr("tb2_T68")
                    strSQL6 += ",T71 =  " & dr("tb2_T71")
                    strSQL6 += ",T72 =  " & dr("tb2_T72")
                    strSQL6 += ",T73 =  " & dr("tb2_T73")
                    strSQL6 += ",T74 =  " & dr("tb2_T74")
                    ' When places 7 and 8 are both 0, places 5 and 6 get exactly the work-table
                    ' values. An adjusted group with nothing in places 7 and 8 therefore acts like
                    ' a plain copy.
                    strSQL6 += ",T75 =  " & dr("tb2_T75") + dr("tb2_T77") + dr("tb2_T78")
                    ' Place 6 loses only place 8. Place 7 is never subtracted anywhere; it only
                    ' raises place 5.
                    strSQL6 += ",T76 =  " & dr("tb2_T76") - dr("tb2_T78")
                    strSQL6 += ",T81 =  " & dr("tb2_T81")
                    strSQL6 += ",T82 =  " & dr("tb2_T82")
                    strSQL6 += ",T83 =  " & dr("tb2_T83")
                    strSQL6 += ",T84 =  " & dr("tb2_T84")
                    ' Example for group 8: T85 = 40, T87 = 5, T88 = 15 gives "T85 =  60".
                    strSQL6 += ",T85 =  " & dr("tb2_T85") + dr("tb2_T87") + dr("tb2_T88")
                    ' If place 8 is larger than place 6, the result is negative. With T86 = 10 and
                    ' T88 = 15, as in the group-8 example, this gives "T86 =  -5".
                    strSQL6 += ",T86 =  " & dr("tb2_T86") - dr("tb2_T88")
                    strSQL6 += ",T91 =  " & dr("tb2_T91")
                    strSQL6 += ",T92 =  " & dr("tb2_T92")
                    strSQL6 += ",T93 =  " & dr("tb2_T93")
                    strSQL6 += ",T94 =  " & dr("tb2_T94")
                    ' The total of places 5 and 6 written back is T95 + T96 + T97, because T98 is
                    ' added on one side and taken off the other.
                    strSQL6 += ",T95 =  " & dr("tb2_T95") + dr("tb2_T97") + dr("tb2_T98")
                    strSQL6 += ",T96 =  " & dr("tb2_T96") - dr("tb2_T98")
                    strSQL6 += ",T101 =  " & dr("tb2_T101")
                    strSQL6 += ",T102 =  " & dr("tb2_T102")
                    strSQL6 += ",T103 =  " & dr("tb2_T103")
                    strSQL6 += ",T104 =  " & dr("tb2_T104")
                    ' Example for group 10: T105 = 1000, T107 = 0, T108 = 200 and T106 = 300 give
                    ' T105 = 1200 and T106 = 100. The pair's total stays 1300, since place 7 is 0.
                    strSQL6 += ",T105 =  " & dr("tb2_T105") + dr("tb2_T107") + dr("tb2_T108")
                    strSQL6 += ",T106 =  " & dr("tb2_T106") - dr("tb2_T108")
                    strSQL6 += ",T111 =  " & dr("tb2_T111")
                    strSQL6 += ",T112 =  " & dr("tb2_T112")
                    strSQL6 += ",T113 =  " & dr("tb2_T113")
                    strSQL6 += ",T114 =  " & dr("tb2_T114")
                    ' Each adjusted group reads only its own places 7 and 8. Group 11 uses T117
                    ' and T118 and nothing from group 10 or group 12.
                    strSQL6 += ",T115 =  " & dr("tb2_T115") + dr("tb2_T117") + dr("tb2_T118")
                    strSQL6 += ",T116 =  " & dr("tb2_T116") - dr("tb2_T118")
                    strSQL6 += ",T121 =  " & dr("tb2_T121")
                    strSQL6 += ",T122 =  " & dr("tb2_T122")
                    strSQL6 += ",T123 =  " & dr("tb2_T123")
                    strSQL6 += ",T124 =  " & dr("tb2_T124")
                    strSQL6 += ",T125 =  " & dr("tb2_T125") + dr("tb2_T127") + dr("tb2_T128")
                    strSQL6 += ",T126 =  " & dr("tb2_T126") - dr("tb2_T128")
                    strSQL6 += ",T131 =  " & dr("tb2_T131")
                    strSQL6 += ",T132 =  " & dr("tb2_T132")
                    strSQL6 += ",T133 =  " & dr("tb2_T133")
                    strSQL6 += ",T134 =  " & dr("tb2_T134")
                    ' Groups 13 to 15 repeat the same pattern, with the group number as the
                    ' leading digits of every name used.
                    strSQL6 += ",T135 =  " & dr("tb2_T135") + dr("tb2_T137") + dr("tb2_T138")
                    strSQL6 += ",T136 =  " & dr("tb2_T136") - dr("tb2_T138")
                    strSQL6 += ",T141 =  " & dr("tb2_T141")
                    strSQL6 += ",T142 =  " & dr("tb2_T142")
                    strSQL6 += ",T143 =  " & dr("tb2_T143")
                    strSQL6 += ",T144 =  " & dr("tb2_T144")
                    strSQL6 += ",T145 =  " & dr("tb2_T145") + dr("tb2_T147") + dr("tb2_T148")
                    strSQL6 += ",T146 =  " & dr("tb2_T146") - dr("tb2_T148")
                    strSQL6 += ",T151 =  " & dr("tb2_T151")
                    strSQL6 += ",T152 =  " & dr("tb2_T152")
                    strSQL6 += ",T153 =  " & dr("tb2_T153")
                    strSQL6 += ",T154 =  " & dr("tb2_T154")
                    ' Group 15 ends the first run of adjusted groups. The next adjustment appears
                    ' only at group 28.
                    strSQL6 += ",T155 =  " & dr("tb2_T155") + dr("tb2_T157") + dr("tb2_T158")
                    strSQL6 += ",T156 =  " & dr("tb2_T156") - dr("tb2_T158")
                    strSQL6 += ",T161 =  " & dr("tb2_T161")
                    strSQL6 += ",T162 =  " & dr("tb2_T162")
                    strSQL6 += ",T163 =  " & dr("tb2_T163")
                    strSQL6 += ",T164 =  " & dr("tb2_T164")
                    ' Groups 16 to 27 have no seventh or eighth work-table column in the select
                    ' and are copied unchanged.
                    strSQL6 += ",T165 =  " & dr("tb2_T165")
                    ' Place 6 here takes the work-table value with nothing subtracted, unlike
                    ' place 6 in groups 5 to 15, because no place 8 is read for this group.
                    strSQL6 += ",T166 =  " & dr("tb2_T166")
                    strSQL6 += ",T171 =  " & dr("tb2_T171")
                    strSQL6 += ",T172 =  " & dr("tb2_T172")
                    strSQL6 += ",T173 =  " & dr("tb2_T173")
                    strSQL6 += ",T174 =  " & dr("tb2_T174")
                    strSQL6 += ",T175 =  " & dr("tb2_T175")
                    strSQL6 += ",T176 =  " & dr("tb2_T176")
                    strSQL6 += ",T181 =  " & dr("tb2_T181")
                    strSQL6 += ",T182 =  " & dr("tb2_T182")
                    strSQL6 += ",T183 =  " & dr("tb2_T183")
                    strSQL6 += ",T184 =  " & dr("tb2_T184")
                    strSQL6 += ",T185 =  " & dr("tb2_T185")
                    strSQL6 += ",T186 =  " & dr("tb2_T186")
                    strSQL6 += ",T191 =  " & dr("tb2_T191")
                    strSQL6 += ",T192 =  " & dr("tb2_T192")
                    strSQL6 += ",T193 =  " & dr("tb2_T193")
                    strSQL6 += ",T194 =  " & dr("tb2_T194")
                    strSQL6 += ",T195 =  " & dr("tb2_T195")
                    strSQL6 += ",T196 =  " & dr("tb2_T196")
                    ' In groups 20 to 27, each SET value is the work-table value exactly as the
                    ' reader returns it.
                    strSQL6 += ",T201 =  " & dr("tb2_T201")
                    strSQL6 += ",T202 =  " & dr("tb2_T202")
                    strSQL6 += ",T203 =  " & dr("tb2_T203")
                    strSQL6 += ",T204 =  " & dr("tb2_T204")
                    strSQL6 += ",T205 =  " & dr("tb2_T205")
                    strSQL6 += ",T206 =  " & dr("tb2_T206")
                    strSQL6 += ",T211 =  " & dr("tb2_T211")
                    strSQL6 += ",T212 =  " & dr("tb2_T212")
                    strSQL6 += ",T213 =  " & dr("tb2_T213")
                    strSQL6 += ",T214 =  " & dr("tb2_T214")
                    strSQL6 += ",T215 =  " & dr("tb2_T215")
                    strSQL6 += ",T216 =  " & dr("tb2_T216")
                    strSQL6 += ",T221 =  " & dr("tb2_T221")
                    strSQL6 += ",T222 =  " & dr("tb2_T222")
                    strSQL6 += ",T223 =  " & dr("tb2_T223")
                    strSQL6 += ",T224 =  " & dr("tb2_T224")
                    strSQL6 += ",T225 =  " & dr("tb2_T225")
                    strSQL6 += ",T226 =  " & dr("tb2_T226")
                    strSQL6 += ",T231 =  " & dr("tb2_T231")
                    strSQL6 += ",T232 =  " & dr("tb2_T232")
                    strSQL6 += ",T233 =  " & dr("tb2_T233")
                    strSQL6 += ",T234 =  " & dr("tb2_T234")
                    strSQL6 += ",T235 =  " & dr("tb2_T235")
                    strSQL6 += ",T236 =  " & dr("tb2_T236")
                    strSQL6 += ",T241 =  " & dr("tb2_T241")
                    strSQL6 += ",T242 =  " & dr("tb2_T242")
                    strSQL6 += ",T243 =  " & dr("tb2_T243")
                    strSQL6 += ",T244 =  " & dr("tb2_T244")
                    strSQL6 += ",T245 =  " & dr("tb2_T245")
                    strSQL6 += ",T246 =  " & dr("tb2_T246")
                    strSQL6 += ",T251 =  " & dr("tb2_T251")
                    strSQL6 += ",T252 =  " & dr("tb2_T252")
                    strSQL6 += ",T253 =  " & dr("tb2_T253")
                    strSQL6 += ",T254 =  " & dr("tb2_T254")
                    strSQL6 += ",T255 =  " & dr("tb2_T255")
                    strSQL6 += ",T256 =  " & dr("tb2_T256")
                    strSQL6 += ",T261 =  " & dr("tb2_T261")
                    strSQL6 += ",T262 =  " & dr("tb2_T262")
                    strSQL6 += ",T263 =  " & dr("tb2_T263")
                    strSQL6 += ",T264 =  " & dr("tb2_T264")
                    strSQL6 += ",T265 =  " & dr("tb2_T265")
                    strSQL6 += ",T266 =  " & dr("tb2_T266")
                    ' Group 27 is the last plain-copy group. The group after it goes back to the
                    ' adjusted rule.
                    strSQL6 += ",T271 =  " & dr("tb2_T271")
                    strSQL6 += ",T272 =  " & dr("tb2_T272")
                    strSQL6 += ",T273 =  " & dr("tb2_T273")
                    strSQL6 += ",T274 =  " & dr("tb2_T274")
                    strSQL6 += ",T275 =  " & dr("tb2_T275")
                    strSQL6 += ",T276 =  " & dr("tb2_T276")
                    ' Places 1 to 4 of group 28 are copied like those of every other group.
                    strSQL6 += ",T281 =  " & dr("tb2_T281")
                    strSQL6 += ",T282 =  " & dr("tb2_T282")
                    strSQL6 += ",T283 =  " & dr("tb2_T283")
                    strSQL6 += ",T284 =  " & dr("tb2_T284")
                    ' Group 28 follows the same add-and-move rule as groups 5 to 15, so T287 and
                    ' T288 must stay in the select list.
                    strSQL6 += ",T285 =  " & dr("tb2_T285") + dr("tb2_T287") + dr("tb2_T288")
                    ' This is the last SET item, so the where clause that follows starts with a
                    ' space and no comma. The statement holds 156 assignments: 12 for groups 1 to
                    ' 4 and 144 for groups 5 to 28.
                    strSQL6 += ",T286 =  " & dr("tb2_T286") - dr("tb2_T288")
                    '計算書基本部分に戻る条件
                    strSQL6 += " where PKSEQ = " & dr("tb1_PKSEQ") & ";"

                    'SQL実行
                    _database.ExecuteSql(strSQL6)
                Loop
            End If

            保険給付作1 = True

        Catch ex As Exception
            ' The method name is prefixed to the message, and the original exception is kept as
            ' the inner one.
            Throw New Exception("保険給付作1 " & ex.Message, ex)
        Finally
            ' dr stays Nothing if ExecuteSql2 threw before handing back a reader.
            If dr IsNot Nothing Then
                ' Finally runs after a normal end of the loop and also after the rethrow in Catch.
                ' The reader is therefore released before an exception reaches the caller.
                dr.Dispose()
            End If
        End Try

    End Function

End Class
