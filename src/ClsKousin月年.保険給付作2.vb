Option Strict Off
Imports System.Data.Odbc

Partial Public Class ClsKousin月年

    ''' <summary>
    ''' Overwrites the benefit amounts for one month, prefecture, insurer and DIV with benefit minus
    ''' collected. The new values replace the old ones in the same columns, so a second run for the
    ''' same key subtracts the collected amounts again. Run it only once, after both tables hold the
    ''' month's figures. It returns True when the query and all updates complete, even if no rows
    ''' matched. On any failure it throws, so callers never receive False.
    ''' </summary>
    Public Function 保険給付作2(ByVal gDIV As Integer) As Boolean

        ' Declared before Try and set to Nothing so the Finally block can test it. If ExecuteSql2
        ' throws, no reader was assigned, and the Nothing check skips Dispose. Once assigned, it
        ' holds the reader that the loop below walks row by row.
        Dim objCmd As OdbcDataReader = Nothing

        ' Given a definite starting value before Try. The only other assignment is the one after
        ' the loop.
        Dim ret As Boolean = False

        'DB動作用
        Dim SQL As String

        ' Both tables use the same column names, so every column is aliased with a tb1_ or tb2_
        ' prefix, and the reader looks values up by those aliases. The grid is T11 to T13 through
        ' T41 to T43 (three columns each), then T51 to T56 through T281 to T286 (six columns
        ' each). Adding or removing an amount column means changing the tb1 list, the tb2 list and
        ' the UPDATE list together. If they differ, the reader lookup fails by name.
        SQL = "select "
        ' Each column after this one starts with a comma, and this first one starts with a space
        ' after "select", so the pieces join into valid SQL with no trailing comma to trim. A new
        ' column added anywhere below must use the same leading-comma form. The UPDATE's where
        ' clause reads tb1_PKSEQ, so the benefit table's key must keep this exact alias.
        SQL += " tb1.PKSEQ as tb1_PKSEQ"
        SQL += ",tb2.PKSEQ as tb2_PKSEQ"
        ' The key columns come only from tb1. For TUKI, TCD, HCD and DIV, the join and the where
        ' clause force tb2's values to be equal to these, so selecting tb2's copies would add
        ' nothing.
        SQL += ",tb1.NENDO as tb1_NENDO"
        SQL += ",tb1.TUKI as tb1_TUKI"
        SQL += ",tb1.TCD as tb1_TCD"
        SQL += ",tb1.HCD as tb1_HCD"
        ' In every returned row this equals gDIV, because the where clause filters tb1.DIV on it.
        SQL += ",tb1.DIV as tb1_DIV"
        ' Amount columns are named T, then a group number, then a position within the group: T11
        ' is group 1 position 1, and T43 is group 4 position 3. Groups 1 to 4 have three positions
        ' each, so this three-wide block holds 4 × 3 = 12 columns.
        SQL += ",tb1.T11 as tb1_T11"
        SQL += ",tb1.T12 as tb1_T12"
        SQL += ",tb1.T13 as tb1_T13"
        SQL += ",tb1.T21 as tb1_T21"
        SQL += ",tb1.T22 as tb1_T22"
        SQL += ",tb1.T23 as tb1_T23"
        SQL += ",tb1.T31 as tb1_T31"
        SQL += ",tb1.T32 as tb1_T32"
        SQL += ",tb1.T33 as tb1_T33"
        ' T41 to T43 close the three-wide groups. The next line switches to six positions per
        ' group.
        SQL += ",tb1.T41 as tb1_T41"
        SQL += ",tb1.T42 as tb1_T42"
        SQL += ",tb1.T43 as tb1_T43"
        ' From group 5 on, each group has six positions, T51 through T56, and this runs through
        ' group 28. That gives 24 × 6 = 144 columns, and with the 12 above, tb1 contributes 156
        ' amount columns.
        SQL += ",tb1.T51 as tb1_T51"
        SQL += ",tb1.T52 as tb1_T52"
        SQL += ",tb1.T53 as tb1_T53"
        SQL += ",tb1.T54 as tb1_T54"
        SQL += ",tb1.T55 as tb1_T55"
        SQL += ",tb1.T56 as tb1_T56"
        SQL += ",tb1.T61 as tb1_T61"
        SQL += ",tb1.T62 as tb1_T62"
        SQL += ",tb1.T63 as tb1_T63"
        SQL += ",tb1.T64 as tb1_T64"
        SQL += ",tb1.T65 as tb1_T65"
        SQL += ",tb1.T66 as tb1_T66"
        SQL += ",tb1.T71 as tb1_T71"
        SQL += ",tb1.T72 as tb1_T72"
        SQL += ",tb1.T73 as tb1_T73"
        SQL += ",tb1.T74 as tb1_T74"
        SQL += ",tb1.T75 as tb1_T75"
        SQL += ",tb1.T76 as tb1_T76"
        SQL += ",tb1.T81 as tb1_T81"
        SQL += ",tb1.T82 as tb1_T82"
        SQL += ",tb1.T83 as tb1_T83"
        SQL += ",tb1.T84 as tb1_T84"
        SQL += ",tb1.T85 as tb1_T85"
        SQL += ",tb1.T86 as tb1_T86"
        SQL += ",tb1.T91 as tb1_T91"
        SQL += ",tb1.T92 as tb1_T92"
        SQL += ",tb1.T93 as tb1_T93"
        SQL += ",tb1.T94 as tb1_T94"
        SQL += ",tb1.T95 as tb1_T95"
        SQL += ",tb1.T96 as tb1_T96"
        ' From group 10 on, the names grow to four characters (T101 to T106 here). Since every
        ' value is fetched by its full alias, these stay distinct from the three-character names
        ' above.
        SQL += ",tb1.T101 as tb1_T101"
        SQL += ",tb1.T102 as tb1_T102"
        SQL += ",tb1.T103 as tb1_T103"
        SQL += ",tb1.T104 as tb1_T104"
        SQL += ",tb1.T105 as tb1_T105"
        SQL += ",tb1.T106 as tb1_T106"
        SQL += ",tb1.T111 as tb1_T111"
        SQL += ",tb1.T112 as tb1_T112"
        SQL += ",tb1.T113 as tb1_T113"
        SQL += ",tb1.T114 as tb1_T114"
        SQL += ",tb1.T115 as tb1_T115"
        SQL += ",tb1.T116 as tb1_T116"
        SQL += ",tb1.T121 as tb1_T121"
        SQL += ",tb1.T122 as tb1_T122"
        SQL += ",tb1.T123 as tb1_T123"
        SQL += ",tb1.T124 as tb1_T124"
        SQL += ",tb1.T125 as tb1_T125"
        SQL += ",tb1.T126 as tb1_T126"
        SQL += ",tb1.T131 as tb1_T131"
        SQL += ",tb1.T132 as tb1_T132"
        SQL += ",tb1.T133 as tb1_T133"
        SQL += ",tb1.T134 as tb1_T134"
        SQL += ",tb1.T135 as tb1_T135"
        SQL += ",tb1.T136 as tb1_T136"
        SQL += ",tb1.T141 as tb1_T141"
        SQL += ",tb1.T142 as tb1_T142"
        SQL += ",tb1.T143 as tb1_T143"
        SQL += ",tb1.T144 as tb1_T144"
        SQL += ",tb1.T145 as tb1_T145"
        SQL += ",tb1.T146 as tb1_T146"
        SQL += ",tb1.T151 as tb1_T151"
        SQL += ",tb1.T152 as tb1_T152"
        SQL += ",tb1.T153 as tb1_T153"
        SQL += ",tb1.T154 as tb1_T154"
        SQL += ",tb1.T155 as tb1_T155"
        SQL += ",tb1.T156 as tb1_T156"
        SQL += ",tb1.T161 as tb1_T161"
        SQL += ",tb1.T162 as tb1_T162"
        SQL += ",tb1.T163 as tb1_T163"
        SQL += ",tb1.T164 as tb1_T164"
        SQL += ",tb1.T165 as tb1_T165"
        SQL += ",tb1.T166 as tb1_T166"
        SQL += ",tb1.T171 as tb1_T171"
        SQL += ",tb1.T172 as tb1_T172"
        SQL += ",tb1.T173 as tb1_T173"
        SQL += ",tb1.T174 as tb1_T174"
        SQL += ",tb1.T175 as tb1_T175"
        SQL += ",tb1.T176 as tb1_T176"
        SQL += ",tb1.T181 as tb1_T181"
        SQL += ",tb1.T182 as tb1_T182"
        SQL += ",tb1.T183 as tb1_T183"
        SQL += ",tb1.T184 as tb1_T184"
        SQL += ",tb1.T185 as tb1_T185"
        SQL += ",tb1.T186 as tb1_T186"
        SQL += ",tb1.T191 as tb1_T191"
        SQL += ",tb1.T192 as tb1_T192"
        SQL += ",tb1.T193 as tb1_T193"
        SQL += ",tb1.T194 as tb1_T194"
        SQL += ",tb1.T195 as tb1_T195"
        SQL += ",tb1.T196 as tb1_T196"
        ' The order of lines in this list does not have to match the UPDATE list below, because
        ' each value is fetched from the reader by alias and not by position.
        SQL += ",tb1.T201 as tb1_T201"
        SQL += ",tb1.T202 as tb1_T202"
        SQL += ",tb1.T203 as tb1_T203"
        SQL += ",tb1.T204 as tb1_T204"
        SQL += ",tb1.T205 as tb1_T205"
        SQL += ",tb1.T206 as tb1_T206"
        SQL += ",tb1.T211 as tb1_T211"
        SQL += ",tb1.T212 as tb1_T212"
        SQL += ",tb1.T213 as tb1_T213"
        SQL += ",tb1.T214 as tb1_T214"
        SQL += ",tb1.T215 as tb1_T215"
        SQL += ",tb1.T216 as tb1_T216"
        SQL += ",tb1.T221 as tb1_T221"
        SQL += ",tb1.T222 as tb1_T222"
        SQL += ",tb1.T223 as tb1_T223"
        SQL += ",tb1.T224 as tb1_T224"
        SQL += ",tb1.T225 as tb1_T225"
        SQL += ",tb1.T226 as tb1_T226"
        SQL += ",tb1.T231 as tb1_T231"
        SQL += ",tb1.T232 as tb1_T232"
        SQL += ",tb1.T233 as tb1_T233"
        SQL += ",tb1.T234 as tb1_T234"
        SQL += ",tb1.T235 as tb1_T235"
        SQL += ",tb1.T236 as tb1_T236"
        SQL += ",tb1.T241 as tb1_T241"
        SQL += ",tb1.T242 as tb1_T242"
        SQL += ",tb1.T243 as tb1_T243"
        SQL += ",tb1.T244 as tb1_T244"
        SQL += ",tb1.T245 as tb1_T245"
        SQL += ",tb1.T246 as tb1_T246"
        SQL += ",tb1.T251 as tb1_T251"
        SQL += ",tb1.T252 as tb1_T252"
        SQL += ",tb1.T253 as tb1_T253"
        SQL += ",tb1.T254 as tb1_T254"
        SQL += ",tb1.T255 as tb1_T255"
        SQL += ",tb1.T256 as tb1_T256"
        SQL += ",tb1.T261 as tb1_T261"
        SQL += ",tb1.T262 as tb1_T262"
        SQL += ",tb1.T263 as tb1_T263"
        SQL += ",tb1.T264 as tb1_T264"
        SQL += ",tb1.T265 as tb1_T265"
        SQL += ",tb1.T266 as tb1_T266"
        SQL += ",tb1.T271 as tb1_T271"
        SQL += ",tb1.T272 as tb1_T272"
        SQL += ",tb1.T273 as tb1_T273"
        SQL += ",tb1.T274 as tb1_T274"
        SQL += ",tb1.T275 as tb1_T275"
        SQL += ",tb1.T276 as tb1_T276"
        ' This is the last group. T286 is the highest-numbered amount column, and the UPDATE list
        ' ends on the same column.
        SQL += ",tb1.T281 as tb1_T281"
        SQL += ",tb1.T282 as tb1_T282"
        SQL += ",tb1.T283 as tb1_T283"
        SQL += ",tb1.T284 as tb1_T284"
        SQL += ",tb1.T285 as tb1_T285"
        ' This ends the tb1 half of the select list: 2 PKSEQ aliases, 5 tb1 key columns and 156
        ' amounts, for 163 columns so far.
        SQL += ",tb1.T286 as tb1_T286"
        '------------
        SQL += ",tb2.T11 as tb2_T11"
        ' The tb2 half repeats the tb1 amount list with only the prefix changed, so tb2_T11 pairs
        ' with tb1_T11 in the subtraction below, and so on for each column.
        SQL += ",tb2.T12 as tb2_T12"
        SQL += ",tb2.T13 as tb2_T13"
        SQL += ",tb2.T21 as tb2_T21"
        SQL += ",tb2.T22 as tb2_T22"
        SQL += ",tb2.T23 as tb2_T23"
        SQL += ",tb2.T31 as tb2_T31"
        SQL += ",tb2.T32 as tb2_T32"
        SQL += ",tb2.T33 as tb2_T33"
        SQL += ",tb2.T41 as tb2_T41"
        SQL += ",tb2.T42 as tb2_T42"
        SQL += ",tb2.T43 as tb2_T43"
        ' As in the tb1 half, the six-wide groups start here at T51.
        SQL += ",tb2.T51 as tb2_T51"
        SQL += ",tb2.T52 as tb2_T52"
        SQL += ",tb2.T53 as tb2_T53"
        SQL += ",tb2.T54 as tb2_T54"
        SQL += ",tb2.T55 as tb2_T55"
        SQL += ",tb2.T56 as tb2_T56"
        SQL += ",tb2.T61 as tb2_T61"
        SQL += ",tb2.T62 as tb2_T62"
        SQL += ",tb2.T63 as tb2_T63"
        SQL += ",tb2.T64 as tb2_T64"
        SQL += ",tb2.T65 as tb2_T65"
        SQL += ",tb2.T66 as tb2_T66"
        SQL += ",tb2.T71 as tb2_T71"
        SQL += ",tb2.T72 as tb2_T72"
        SQL += ",tb2.T73 as tb2_T73"
        SQL += ",tb2.T74 as tb2_T74"
        SQL += ",tb2.T75 as tb2_T75"
        SQL += ",tb2.T76 as tb2_T76"
        SQL += ",tb2.T81 as tb2_T81"
        SQL += ",tb2.T82 as tb2_T82"
        SQL += ",tb2.T83 as tb2_T83"
        SQL += ",tb2.T84 as tb2_T84"
        SQL += ",tb2.T85 as tb2_T85"
        SQL += ",tb2.T86 as tb2_T86"
        SQL += ",tb2.T91 as tb2_T91"
        SQL += ",tb2.T92 as tb2_T92"
        SQL += ",tb2.T93 as tb2_T93"
        SQL += ",tb2.T94 as tb2_T94"
        SQL += ",tb2.T95 as tb2_T95"
        SQL += ",tb2.T96 as tb2_T96"
        ' From here the tb2 names use the same four-character form as T101 onward in the tb1 half.
        SQL += ",tb2.T101 as tb2_T101"
        SQL += ",tb2.T102 as tb2_T102"
        SQL += ",tb2.T103 as tb2_T103"
        SQL += ",tb2.T104 as tb2_T104"
        SQL += ",tb2.T105 as tb2_T105"
        SQL += ",tb2.T106 as tb2_T106"
        SQL += ",tb2.T111 as tb2_T111"
        SQL += ",tb2.T112 as tb2_T112"
        SQL += ",tb2.T113 as tb2_T113"
        SQL += ",tb2.T114 as tb2_T114"
        SQL += ",tb2.T115 as tb2_T115"
        SQL += ",tb2.T116 as tb2_T116"
        SQL += ",tb2.T121 as tb2_T121"
        SQL += ",tb2.T122 as tb2_T122"
        SQL += ",tb2.T123 as tb2_T123"
        SQL += ",tb2.T124 as tb2_T124"
        SQL += ",tb2.T125 as tb2_T125"
        SQL += ",tb2.T126 as tb2_T126"
        SQL += ",tb2.T131 as tb2_T131"
        SQL += ",tb2.T132 as tb2_T132"
        SQL += ",tb2.T133 as tb2_T133"
        SQL += ",tb2.T134 as tb2_T134"
        SQL += ",tb2.T135 as tb2_T135"
        SQL += ",tb2.T136 as tb2_T136"
        SQL += ",tb2.T141 as tb2_T141"
        SQL += ",tb2.T142 as tb2_T142"
        SQL += ",tb2.T143 as tb2_T143"
        SQL += ",tb2.T144 as tb2_T144"
        SQL += ",tb2.T145 as tb2_T145"
        SQL += ",tb2.T146 as tb2_T146"
        SQL += ",tb2.T151 as tb2_T151"
        SQL += ",tb2.T152 as tb2_T152"
        SQL += ",tb2.T153 as tb2_T153"
        SQL += ",tb2.T154 as tb2_T154"
        SQL += ",tb2.T155 as tb2_T155"
        SQL += ",tb2.T156 as tb2_T156"
        SQL += ",tb2.T161 as tb2_T161"
        SQL += ",tb2.T162 as tb2_T162"
        SQL += ",tb2.T163 as tb2_T163"
        SQL += ",tb2.T164 as tb2_T164"
        SQL += ",tb2.T165 as tb2_T165"
        SQL += ",tb2.T166 as tb2_T166"
        SQL += ",tb2.T171 as tb2_T171"
        SQL += ",tb2.T172 as tb2_T172"
        SQL += ",tb2.T173 as tb2_T173"
        SQL += ",tb2.T174 as tb2_T174"
        SQL += ",tb2.T175 as tb2_T175"
        SQL += ",tb2.T176 as tb2_T176"
        SQL += ",tb2.T181 as tb2_T181"
        SQL += ",tb2.T182 as tb2_T182"
        SQL += ",tb2.T183 as tb2_T183"
        SQL += ",tb2.T184 as tb2_T184"
        SQL += ",tb2.T185 as tb2_T185"
        SQL += ",tb2.T186 as tb2_T186"
        SQL += ",tb2.T191 as tb2_T191"
        SQL += ",tb2.T192 as tb2_T192"
        SQL += ",tb2.T193 as tb2_T193"
        SQL += ",tb2.T194 as tb2_T194"
        SQL += ",tb2.T195 as tb2_T195"
        SQL += ",tb2.T196 as tb2_T196"
        SQL += ",tb2.T201 as tb2_T201"
        SQL += ",tb2.T202 as tb2_T202"
        SQL += ",tb2.T203 as tb2_T203"
        SQL += ",tb2.T204 as tb2_T204"
        SQL += ",tb2.T205 as tb2_T205"
        SQL += ",tb2.T206 as tb2_T206"
        SQL += ",tb2.T211 as tb2_T211"
        SQL += ",tb2.T212 as tb2_T212"
        SQL += ",tb2.T213 as tb2_T213"
        SQL += ",tb2.T214 as tb2_T214"
        SQL += ",tb2.T215 as tb2_T215"
        SQL += ",tb2.T216 as tb2_T216"
        SQL += ",tb2.T221 as tb2_T221"
        SQL += ",tb2.T222 as tb2_T222"
        SQL += ",tb2.T223 as tb2_T223"
        SQL += ",tb2.T224 as tb2_T224"
        SQL += ",tb2.T225 as tb2_T225"
        SQL += ",tb2.T226 as tb2_T226"
        SQL += ",tb2.T231 as tb2_T231"
        SQL += ",tb2.T232 as tb2_T232"
        SQL += ",tb2.T233 as tb2_T233"
        SQL += ",tb2.T234 as tb2_T234"
        SQL += ",tb2.T235 as tb2_T235"
        SQL += ",tb2.T236 as tb2_T236"
        SQL += ",tb2.T241 as tb2_T241"
        SQL += ",tb2.T242 as tb2_T242"
        SQL += ",tb2.T243 as tb2_T243"
        SQL += ",tb2.T244 as tb2_T244"
        SQL += ",tb2.T245 as tb2_T245"
        SQL += ",tb2.T246 as tb2_T246"
        SQL += ",tb2.T251 as tb2_T251"
        SQL += ",tb2.T252 as tb2_T252"
        SQL += ",tb2.T253 as tb2_T253"
        SQL += ",tb2.T254 as tb2_T254"
        SQL += ",tb2.T255 as tb2_T255"
        SQL += ",tb2.T256 as tb2_T256"
        SQL += ",tb2.T261 as tb2_T261"
        SQL += ",tb2.T262 as tb2_T262"
        SQL += ",tb2.T263 as tb2_T263"
        SQL += ",tb2.T264 as tb2_T264"
        SQL += ",tb2.T265 as tb2_T265"
        SQL += ",tb2.T266 as tb2_T266"
        SQL += ",tb2.T271 as tb2_T271"
        SQL += ",tb2.T272 as tb2_T272"
        SQL += ",tb2.T273 as tb2_T273"
        SQL += ",tb2.T274 as tb2_T274"
        SQL += ",tb2.T275 as tb2_T275"
        SQL += ",tb2.T276 as tb2_T276"
        SQL += ",tb2.T281 as tb2_T281"
        SQL += ",tb2.T282 as tb2_T282"
        SQL += ",tb2.T283 as tb2_T283"
        SQL += ",tb2.T284 as tb2_T284"
        SQL += ",tb2.T285 as tb2_T285"
        ' After this line the select list holds 163 + 156 = 319 columns, and each result row
        ' carries one benefit row together with one matching collected row.
        SQL += ",tb2.T286 as tb2_T286"
        '-------------
        SQL += " from 保険給付 as tb1"
        ' The inner join means only benefit rows with a collected-amount row for the same month,
        ' prefecture, insurer and DIV are updated. Benefit rows with no match keep their amounts
        ' unchanged. NENDO is not a join key. If more than one 徴収金 row matches, the same tb1 row
        ' comes back once per match, and one UPDATE is issued for each.
        SQL += " inner join 徴収金 as tb2 on tb1.TUKI = tb2.TUKI and tb1.TCD = tb2.TCD and tb1.HCD = tb2.HCD and tb1.DIV = tb2.DIV"
        ' TUKI is compared as a quoted string, while TCD, HCD and DIV are compared as bare
        ' numbers. YearMonth, PrefectureCode and InsurerNumber are class members, so they must be
        ' set before this call. gDIV picks which DIV division is processed, and the join requires
        ' the collected rows to share that DIV.
        SQL += " where tb1.TUKI = '" & YearMonth & "' and tb1.TCD = " & PrefectureCode.ToString & " and tb1.HCD = " & InsurerNumber.ToString & " and tb1.DIV = " & gDIV
        ' The statement ends with a semicolon and goes to ExecuteSql2 as a single string.
        ' YearMonth, the codes and gDIV are part of the SQL text itself, not separate parameters.
        SQL += ";"

        ' One Try covers both the select and every UPDATE, so a failure at either stage is
        ' reported through the same Catch.
        Try

            ' The reader returned here is walked by the loop below, while ExecuteSql runs each
            ' UPDATE through the same _database object. The read and the writes therefore
            ' interleave, and the select has not finished when the first UPDATE is sent.
            objCmd = _database.ExecuteSql2(SQL)

            ' Declared outside the loop, and fully reassigned at the start of each pass before
            ' anything is appended.
            Dim uSql As String

            ' With no matching rows, nothing is updated and the method still reports success.
            If objCmd.HasRows = True Then
                ' Read moves to the next joined row and returns False after the last one, which
                ' ends the loop. Each pass handles exactly one pair of a benefit row and a
                ' collected row.
                Do Until objCmd.Read = False

                    ' The SET list is rebuilt from scratch for each row, since uSql holds only one
                    ' statement at a time.
                    uSql = "UPDATE 保険給付 SET "

                    ' Each column gets its benefit amount minus the matching collected amount, and
                    ' the difference is written into the SQL text as a literal. For example,
                    ' tb1_T11 = 12000 and tb2_T11 = 3000 store T11 = 9000. Nothing clamps the
                    ' result: 2000 - 3000 stores -1000. With Option Strict Off, the reader values
                    ' are Objects and the subtraction is late-bound, so the result type follows
                    ' the column types the driver returns.
                    uSql += " T11 =  " & (objCmd!tb1_T11 - objCmd!tb2_T11)
                    ' Every assignment after T11 starts with a comma, so T11 must stay first,
                    ' written without a comma, for the SET list to be valid SQL.
                    uSql += ",T12 =  " & (objCmd!tb1_T12 - objCmd!tb2_T12)
                    uSql += ",T13 =  " & (objCmd!tb1_T13 - objCmd!tb2_T13)
                    uSql += ",T21 =  " & (objCmd!tb1_T21 - objCmd!tb2_T21)
                    uSql += ",T22 =  " & (objCmd!tb1_T22 - objCmd!tb2_T22)
                    uSql += ",T23 =  " & (objCmd!tb1_T23 - objCmd!tb2_T23)
                    uSql += ",T31 =  " & (objCmd!tb1_T31 - objCmd!tb2_T31)
                    uSql += ",T32 =  " & (objCmd!tb1_T32 - objCmd!tb2_T32)
                    uSql += ",T33 =  " & (objCmd!tb1_T33 - objCmd!tb2_T33)
                    uSql += ",T41 =  " & (objCmd!tb1_T41 - objCmd!tb2_T41)
                    uSql += ",T42 =  " & (objCmd!tb1_T42 - objCmd!tb2_T42)
                    uSql += ",T43 =  " & (objCmd!tb1_T43 - objCmd!tb2_T43)
                    ' The six-wide groups begin here, in the same order as the select list. For
                    ' example, tb1_T51 = 500 and tb2_T51 = 500 store T51 = 0.
                    uSql += ",T51 =  " & (objCmd!tb1_T51 - objCmd!tb2_T51)
                    uSql += ",T52 =  " & (objCmd!tb1_T52 - objCmd!tb2_T52)
                    uSql += ",T53 =  " & (objCmd!tb1_T53 - objCmd!tb2_T53)
                    uSql += ",T54 =  " & (objCmd!tb1_T54 - objCmd!tb2_T54)
                    uSql += ",T55 =  " & (objCmd!tb1_T55 - objCmd!tb2_T55)
                    uSql += ",T56 =  " & (objCmd!tb1_T56 - objCmd!tb2_T56)
                    uSql += ",T61 =  " & (objCmd!tb1_T61 - objCmd!tb2_T61)
                    uSql += ",T62 =  " & (objCmd!tb1_T62 - objCmd!tb2_T62)
                    uSql += ",T63 =  " & (objCmd!tb1_T63 - objCmd!tb2_T63)
                    uSql += ",T64 =  " & (objCmd!tb1_T64 - objCmd!tb2_T64)
                    uSql += ",T65 =  " & (objCmd!tb1_T65 - objCmd!tb2_T65)
                    uSql += ",T66 =  " & (objCmd!tb1_T66 - objCmd!tb2_T66)
                    uSql += ",T71 =  " & (objCmd!tb1_T71 - objCmd!tb2_T71)
                    uSql += ",T72 =  " & (objCmd!tb1_T72 - objCmd!tb2_T72)
                    uSql += ",T73 =  " & (objCmd!tb1_T73 - objCmd!tb2_T73)
                    uSql += ",T74 =  " & (objCmd!tb1_T74 - objCmd!tb2_T74)
                    uSql += ",T75 =  " & (objCmd!tb1_T75 - objCmd!tb2_T75)
                    uSql += ",T76 =  " & (objCmd!tb1_T76 - objCmd!tb2_T76)
                    uSql += ",T81 =  " & (objCmd!tb1_T81 - objCmd!tb2_T81)
                    uSql += ",T82 =  " & (objCmd!tb1_T82 - objCmd!tb2_T82)
                    uSql += ",T83 =  " & (objCmd!tb1_T83 - objCmd!tb2_T83)
                    uSql += ",T84 =  " & (objCmd!tb1_T84 - objCmd!tb2_T84)
                    uSql += ",T85 =  " & (objCmd!tb1_T85 - objCmd!tb2_T85)
                    uSql += ",T86 =  " & (objCmd!tb1_T86 - objCmd!tb2_T86)
                    uSql += ",T91 =  " & (objCmd!tb1_T91 - objCmd!tb2_T91)
                    uSql += ",T92 =  " & (objCmd!tb1_T92 - objCmd!tb2_T92)
                    uSql += ",T93 =  " & (objCmd!tb1_T93 - objCmd!tb2_T93)
                    uSql += ",T94 =  " & (objCmd!tb1_T94 - objCmd!tb2_T94)
                    uSql += ",T95 =  " & (objCmd!tb1_T95 - objCmd!tb2_T95)
                    uSql += ",T96 =  " & (objCmd!tb1_T96 - objCmd!tb2_T96)
                    ' Each line reads both aliases of the same column, so tb1_T101 = 8000 and
                    ' tb2_T101 = 2500 give T101 = 5500.
                    uSql += ",T101 =  " & (objCmd!tb1_T101 - objCmd!tb2_T101)
                    uSql += ",T102 =  " & (objCmd!tb1_T102 - objCmd!tb2_T102)
                    uSql += ",T103 =  " & (objCmd!tb1_T103 - objCmd!tb2_T103)
                    uSql += ",T104 =  " & (objCmd!tb1_T104 - objCmd!tb2_T104)
                    uSql += ",T105 =  " & (objCmd!tb1_T105 - objCmd!tb2_T105)
                    uSql += ",T106 =  " & (objCmd!tb1_T106 - objCmd!tb2_T106)
                    uSql += ",T111 =  " & (objCmd!tb1_T111 - objCmd!tb2_T111)
                    uSql += ",T112 =  " & (objCmd!tb1_T112 - objCmd!tb2_T112)
                    uSql += ",T113 =  " & (objCmd!tb1_T113 - objCmd!tb2_T113)
                    uSql += ",T114 =  " & (objCmd!tb1_T114 - objCmd!tb2_T114)
                    uSql += ",T115 =  " & (objCmd!tb1_T115 - objCmd!tb2_T115)
                    uSql += ",T116 =  " & (objCmd!tb1_T116 - objCmd!tb2_T116)
                    uSql += ",T121 =  " & (objCmd!tb1_T121 - objCmd!tb2_T121)
                    uSql += ",T122 =  " & (objCmd!tb1_T122 - objCmd!tb2_T122)
                    uSql += ",T123 =  " & (objCmd!tb1_T123 - objCmd!tb2_T123)
                    uSql += ",T124 =  " & (objCmd!tb1_T124 - objCmd!tb2_T124)
                    uSql += ",T125 =  " & (objCmd!tb1_T125 - objCmd!tb2_T125)
                    uSql += ",T126 =  " & (objCmd!tb1_T126 - objCmd!tb2_T126)
                    uSql += ",T131 =  " & (objCmd!tb1_T131 - objCmd!tb2_T131)
                    uSql += ",T132 =  " & (objCmd!tb1_T132 - objCmd!tb2_T132)
                    uSql += ",T133 =  " & (objCmd!tb1_T133 - objCmd!tb2_T133)
                    uSql += ",T134 =  " & (objCmd!tb1_T134 - objCmd!tb2_T134)
                    uSql += ",T135 =  " & (objCmd!tb1_T135 - objCmd!tb2_T135)
                    uSql += ",T136 =  " & (objCmd!tb1_T136 - objCmd!tb2_T136)
                    uSql += ",T141 =  " & (objCmd!tb1_T141 - objCmd!tb2_T141)
                    uSql += ",T142 =  " & (objCmd!tb1_T142 - objCmd!tb2_T142)
                    uSql += ",T143 =  " & (objCmd!tb1_T143 - objCmd!tb2_T143)
                    uSql += ",T144 =  " & (objCmd!tb1_T144 - objCmd!tb2_T144)
                    uSql += ",T145 =  " & (objCmd!tb1_T145 - objCmd!tb2_T145)
                    uSql += ",T146 =  " & (objCmd!tb1_T146 - objCmd!tb2_T146)
                    ' The & operator turns each difference into text. The literal in the SQL is
                    ' whatever that conversion produces for the value the driver returned.
                    uSql += ",T151 =  " & (objCmd!tb1_T151 - objCmd!tb2_T151)
                    uSql += ",T152 =  " & (objCmd!tb1_T152 - objCmd!tb2_T152)
                    uSql += ",T153 =  " & (objCmd!tb1_T153 - objCmd!tb2_T153)
                    uSql += ",T154 =  " & (objCmd!tb1_T154 - objCmd!tb2_T154)
                    uSql += ",T155 =  " & (objCmd!tb1_T155 - objCmd!tb2_T155)
                    uSql += ",T156 =  " & (objCmd!tb1_T156 - objCmd!tb2_T156)
                    uSql += ",T161 =  " & (objCmd!tb1_T161 - objCmd!tb2_T161)
                    uSql += ",T162 =  " & (objCmd!tb1_T162 - objCmd!tb2_T162)
                    uSql += ",T163 =  " & (objCmd!tb1_T163 - objCmd!tb2_T163)
                    uSql += ",T164 =  " & (objCmd!tb1_T164 - objCmd!tb2_T164)
                    uSql += ",T165 =  " & (objCmd!tb1_T165 - objCmd!tb2_T165)
                    uSql += ",T166 =  " & (objCmd!tb1_T166 - objCmd!tb2_T166)
                    ' A column whose two amounts are equal is still written, as 0, and not
                    ' skipped. Every one of the 156 columns is rewritten in each UPDATE, whether
                    ' or not its value changed.
                    uSql += ",T171 =  " & (objCmd!tb1_T171 - objCmd!tb2_T171)
                    uSql += ",T172 =  " & (objCmd!tb1_T172 - objCmd!tb2_T172)
                    uSql += ",T173 =  " & (objCmd!tb1_T173 - objCmd!tb2_T173)
                    uSql += ",T174 =  " & (objCmd!tb1_T174 - objCmd!tb2_T174)
                    uSql += ",T175 =  " & (objCmd!tb1_T175 - objCmd!tb2_T175)
                    uSql += ",T176 =  " & (objCmd!tb1_T176 - objCmd!tb2_T176)
                    uSql += ",T181 =  " & (objCmd!tb1_T181 - objCmd!tb2_T181)
                    uSql += ",T182 =  " & (objCmd!tb1_T182 - objCmd!tb2_T182)
                    uSql += ",T183 =  " & (objCmd!tb1_T183 - objCmd!tb2_T183)
                    uSql += ",T184 =  " & (objCmd!tb1_T184 - objCmd!tb2_T184)
                    uSql += ",T185 =  " & (objCmd!tb1_T185 - objCmd!tb2_T185)
                    uSql += ",T186 =  " & (objCmd!tb1_T186 - objCmd!tb2_T186)
                    uSql += ",T191 =  " & (objCmd!tb1_T191 - objCmd!tb2_T191)
                    uSql += ",T192 =  " & (objCmd!tb1_T192 - objCmd!tb2_T192)
                    uSql += ",T193 =  " & (objCmd!tb1_T193 - objCmd!tb2_T193)
                    uSql += ",T194 =  " & (objCmd!tb1_T194 - objCmd!tb2_T194)
                    uSql += ",T195 =  " & (objCmd!tb1_T195 - objCmd!tb2_T195)
                    uSql += ",T196 =  " & (objCmd!tb1_T196 - objCmd!tb2_T196)
                    ' Adding a column means one line here plus one line in each half of the select
                    ' list, three lines per column, all using the same T name.
                    uSql += ",T201 =  " & (objCmd!tb1_T201 - objCmd!tb2_T201)
                    uSql += ",T202 =  " & (objCmd!tb1_T202 - objCmd!tb2_T202)
                    uSql += ",T203 =  " & (objCmd!tb1_T203 - objCmd!tb2_T203)
                    uSql += ",T204 =  " & (objCmd!tb1_T204 - objCmd!tb2_T204)
                    uSql += ",T205 =  " & (objCmd!tb1_T205 - objCmd!tb2_T205)
                    uSql += ",T206 =  " & (objCmd!tb1_T206 - objCmd!tb2_T206)
                    uSql += ",T211 =  " & (objCmd!tb1_T211 - objCmd!tb2_T211)
                    uSql += ",T212 =  " & (objCmd!tb1_T212 - objCmd!tb2_T212)
                    uSql += ",T213 =  " & (objCmd!tb1_T213 - objCmd!tb2_T213)
                    uSql += ",T214 =  " & (objCmd!tb1_T214 - objCmd!tb2_T214)
                    uSql += ",T215 =  " & (objCmd!tb1_T215 - objCmd!tb2_T215)
                    uSql += ",T216 =  " & (objCmd!tb1_T216 - objCmd!tb2_T216)
                    uSql += ",T221 =  " & (objCmd!tb1_T221 - objCmd!tb2_T221)
                    uSql += ",T222 =  " & (objCmd!tb1_T222 - objCmd!tb2_T222)
                    uSql += ",T223 =  " & (objCmd!tb1_T223 - objCmd!tb2_T223)
                    uSql += ",T224 =  " & (objCmd!tb1_T224 - objCmd!tb2_T224)
                    uSql += ",T225 =  " & (objCmd!tb1_T225 - objCmd!tb2_T225)
                    uSql += ",T226 =  " & (objCmd!tb1_T226 - objCmd!tb2_T226)
                    uSql += ",T231 =  " & (objCmd!tb1_T231 - objCmd!tb2_T231)
                    uSql += ",T232 =  " & (objCmd!tb1_T232 - objCmd!tb2_T232)
                    uSql += ",T233 =  " & (objCmd!tb1_T233 - objCmd!tb2_T233)
                    uSql += ",T234 =  " & (objCmd!tb1_T234 - objCmd!tb2_T234)
                    uSql += ",T235 =  " & (objCmd!tb1_T235 - objCmd!tb2_T235)
                    uSql += ",T236 =  " & (objCmd!tb1_T236 - objCmd!tb2_T236)
                    uSql += ",T241 =  " & (objCmd!tb1_T241 - objCmd!tb2_T241)
                    uSql += ",T242 =  " & (objCmd!tb1_T242 - objCmd!tb2_T242)
                    uSql += ",T243 =  " & (objCmd!tb1_T243 - objCmd!tb2_T243)
                    uSql += ",T244 =  " & (objCmd!tb1_T244 - objCmd!tb2_T244)
                    uSql += ",T245 =  " & (objCmd!tb1_T245 - objCmd!tb2_T245)
                    uSql += ",T246 =  " & (objCmd!tb1_T246 - objCmd!tb2_T246)
                    ' Each value comes from the current reader row, so the text built in one pass
                    ' holds only that pass's pair of rows.
                    uSql += ",T251 =  " & (objCmd!tb1_T251 - objCmd!tb2_T251)
                    uSql += ",T252 =  " & (objCmd!tb1_T252 - objCmd!tb2_T252)
                    uSql += ",T253 =  " & (objCmd!tb1_T253 - objCmd!tb2_T253)
                    uSql += ",T254 =  " & (objCmd!tb1_T254 - objCmd!tb2_T254)
                    uSql += ",T255 =  " & (objCmd!tb1_T255 - objCmd!tb2_T255)
                    uSql += ",T256 =  " & (objCmd!tb1_T256 - objCmd!tb2_T256)
                    uSql += ",T261 =  " & (objCmd!tb1_T261 - objCmd!tb2_T261)
                    uSql += ",T262 =  " & (objCmd!tb1_T262 - objCmd!tb2_T262)
                    uSql += ",T263 =  " & (objCmd!tb1_T263 - objCmd!tb2_T263)
                    uSql += ",T264 =  " & (objCmd!tb1_T264 - objCmd!tb2_T264)
                    uSql += ",T265 =  " & (objCmd!tb1_T265 - objCmd!tb2_T265)
                    uSql += ",T266 =  " & (objCmd!tb1_T266 - objCmd!tb2_T266)
                    uSql += ",T271 =  " & (objCmd!tb1_T271 - objCmd!tb2_T271)
                    uSql += ",T272 =  " & (objCmd!tb1_T272 - objCmd!tb2_T272)
                    uSql += ",T273 =  " & (objCmd!tb1_T273 - objCmd!tb2_T273)
                    uSql += ",T274 =  " & (objCmd!tb1_T274 - objCmd!tb2_T274)
                    uSql += ",T275 =  " & (objCmd!tb1_T275 - objCmd!tb2_T275)
                    uSql += ",T276 =  " & (objCmd!tb1_T276 - objCmd!tb2_T276)
                    uSql += ",T281 =  " & (objCmd!tb1_T281 - objCmd!tb2_T281)
                    uSql += ",T282 =  " & (objCmd!tb1_T282 - objCmd!tb2_T282)
                    uSql += ",T283 =  " & (objCmd!tb1_T283 - objCmd!tb2_T283)
                    uSql += ",T284 =  " & (objCmd!tb1_T284 - objCmd!tb2_T284)
                    uSql += ",T285 =  " & (objCmd!tb1_T285 - objCmd!tb2_T285)
                    ' The SET list ends here. The where clause appended next starts with a space,
                    ' which keeps the last value apart from the keyword.
                    uSql += ",T286 =  " & (objCmd!tb1_T286 - objCmd!tb2_T286)

                    ' The update is keyed on the benefit row's PKSEQ alone. 徴収金 is only read here,
                    ' so its amounts stay as they were after the run.
                    uSql += " where PKSEQ = " & objCmd!tb1_PKSEQ & ";"

                    ' One UPDATE is sent per row read, while the reader is still open. This method
                    ' opens no transaction of its own. If a later row fails, the rows already sent
                    ' are not undone here.
                    _database.ExecuteSql(uSql)

                Loop
            End If

            ' Set only after the loop finishes, so True means every matched row was sent an UPDATE
            ' without an exception.
            ret = True


        Catch ex As Exception
            ' The method name is prefixed to the message, and the original exception is kept as
            ' the inner exception so the database error is not lost.
            Throw New Exception("保険給付作2 " & ex.Message, ex)
        Finally
            ' The reader is disposed whether the loop finished or threw, so an exception in the
            ' middle of the updates does not leave it open.
            If objCmd IsNot Nothing Then
                ' Releases the reader once, on every path out of the Try. Nothing after this uses
                ' objCmd.
                objCmd.Dispose()
            End If

        End Try

        ' Return sits after End Try, and the Catch always throws, so this line is reached only
        ' when the Try block finished. By then ret has been set to True.
        Return ret

    End Function


End Class
