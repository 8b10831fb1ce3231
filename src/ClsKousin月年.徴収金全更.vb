Imports BRINOVAN.Module1

Partial Public Class ClsKousin月年

    ''' <summary>
    ''' Refreshes every summary row (DIV = 0) for the current YearMonth, PrefectureCode and
    ''' InsurerNumber. Each summed column is set to the total of the same column over the detail
    ''' rows with DIV 1 to 4 and the same TUKI, TCD and HCD. The result is True once every matching
    ''' summary row has been written, and also when none exist. Any failure raises an exception
    ''' instead, so a caller never receives False from a failed run.
    ''' </summary>
    Public Function 徴収金全更() As Boolean
        ' Read1 starts as Nothing so that the Finally block can tell whether ExecuteSql2 returned
        ' a reader before an exception occurred.
        Dim Read1 As Odbc.OdbcDataReader = Nothing
        徴収金全更 = False
        ' SqlString1 holds the SELECT first and is then overwritten with each row's UPDATE.
        ' Reassigning it does not affect the reader, which has already been executed by then.
        Dim SqlString1 As String = ""
        ' Each column is aliased with a tb1_ prefix because the loop reads fields by those alias
        ' names, for example Read1("tb1_PKSEQ"). Renaming an alias here breaks the matching lookup
        ' below.
        SqlString1 = "select "
        ' PKSEQ is needed at the end of each loop pass, where it becomes the only condition of
        ' that row's UPDATE. Dropping it from this list makes the lookup Read1("tb1_PKSEQ") throw
        ' when the loop reaches it, not when the SELECT runs, because the reader resolves field
        ' names only when they are read.
        SqlString1 &= " tb1.PKSEQ as tb1_PKSEQ"
        ' NENDO is selected along with the key columns but plays no part in matching. Detail rows
        ' are matched on TUKI, TCD and HCD only, so rows with any NENDO value are counted if those
        ' three agree.
        SqlString1 &= ",tb1.NENDO as tb1_NENDO"
        ' Each summary row's stored TUKI, read back through this alias, is what every Refer2
        ' condition in the loop compares against. The detail rows are therefore matched to the
        ' summary row's own key rather than directly to the YearMonth property.
        SqlString1 &= ",tb1.TUKI as tb1_TUKI"
        ' TCD is read back through this alias in the same way and goes unquoted into every Refer2
        ' condition. Detail rows are therefore compared to the summary row's stored value as a
        ' number.
        SqlString1 &= ",tb1.TCD as tb1_TCD"
        ' HCD is handled like TCD. Its stored value, read back through this alias, becomes an
        ' unquoted literal in each per-column condition.
        SqlString1 &= ",tb1.HCD as tb1_HCD"
        ' Every row this query returns has DIV 0, because of the filter at the end of the where
        ' clause. The value read here is never needed to tell summary rows from detail rows.
        SqlString1 &= ",tb1.DIV as tb1_DIV"
        ' Summed columns are named T, then a group number, then a position from 1 to 6. For
        ' example, T11 is group 1 position 1, and T101 further down is group 10 position 1, not
        ' column 101. The UPDATE assigns the same names in the same order.
        SqlString1 &= ",tb1.T11 as tb1_T11"
        SqlString1 &= ",tb1.T12 as tb1_T12"
        SqlString1 &= ",tb1.T13 as tb1_T13"
        SqlString1 &= ",tb1.T14 as tb1_T14"
        SqlString1 &= ",tb1.T15 as tb1_T15"
        SqlString1 &= ",tb1.T16 as tb1_T16"
        ' Group 2 begins here, with the same six positions as group 1. Groups 1 to 31 each list
        ' all six.
        SqlString1 &= ",tb1.T21 as tb1_T21"
        SqlString1 &= ",tb1.T22 as tb1_T22"
        SqlString1 &= ",tb1.T23 as tb1_T23"
        SqlString1 &= ",tb1.T24 as tb1_T24"
        SqlString1 &= ",tb1.T25 as tb1_T25"
        SqlString1 &= ",tb1.T26 as tb1_T26"
        SqlString1 &= ",tb1.T31 as tb1_T31"
        SqlString1 &= ",tb1.T32 as tb1_T32"
        SqlString1 &= ",tb1.T33 as tb1_T33"
        SqlString1 &= ",tb1.T34 as tb1_T34"
        SqlString1 &= ",tb1.T35 as tb1_T35"
        SqlString1 &= ",tb1.T36 as tb1_T36"
        SqlString1 &= ",tb1.T41 as tb1_T41"
        SqlString1 &= ",tb1.T42 as tb1_T42"
        SqlString1 &= ",tb1.T43 as tb1_T43"
        SqlString1 &= ",tb1.T44 as tb1_T44"
        SqlString1 &= ",tb1.T45 as tb1_T45"
        SqlString1 &= ",tb1.T46 as tb1_T46"
        SqlString1 &= ",tb1.T51 as tb1_T51"
        SqlString1 &= ",tb1.T52 as tb1_T52"
        SqlString1 &= ",tb1.T53 as tb1_T53"
        SqlString1 &= ",tb1.T54 as tb1_T54"
        SqlString1 &= ",tb1.T55 as tb1_T55"
        SqlString1 &= ",tb1.T56 as tb1_T56"
        SqlString1 &= ",tb1.T61 as tb1_T61"
        SqlString1 &= ",tb1.T62 as tb1_T62"
        SqlString1 &= ",tb1.T63 as tb1_T63"
        SqlString1 &= ",tb1.T64 as tb1_T64"
        SqlString1 &= ",tb1.T65 as tb1_T65"
        SqlString1 &= ",tb1.T66 as tb1_T66"
        SqlString1 &= ",tb1.T71 as tb1_T71"
        SqlString1 &= ",tb1.T72 as tb1_T72"
        SqlString1 &= ",tb1.T73 as tb1_T73"
        SqlString1 &= ",tb1.T74 as tb1_T74"
        SqlString1 &= ",tb1.T75 as tb1_T75"
        SqlString1 &= ",tb1.T76 as tb1_T76"
        SqlString1 &= ",tb1.T81 as tb1_T81"
        SqlString1 &= ",tb1.T82 as tb1_T82"
        SqlString1 &= ",tb1.T83 as tb1_T83"
        SqlString1 &= ",tb1.T84 as tb1_T84"
        SqlString1 &= ",tb1.T85 as tb1_T85"
        SqlString1 &= ",tb1.T86 as tb1_T86"
        SqlString1 &= ",tb1.T91 as tb1_T91"
        SqlString1 &= ",tb1.T92 as tb1_T92"
        SqlString1 &= ",tb1.T93 as tb1_T93"
        SqlString1 &= ",tb1.T94 as tb1_T94"
        SqlString1 &= ",tb1.T95 as tb1_T95"
        SqlString1 &= ",tb1.T96 as tb1_T96"
        ' From group 10 onward the group number has two digits, so the names grow by one
        ' character. The last digit is still the position within the group, which is why T101
        ' follows T96 here.
        SqlString1 &= ",tb1.T101 as tb1_T101"
        SqlString1 &= ",tb1.T102 as tb1_T102"
        SqlString1 &= ",tb1.T103 as tb1_T103"
        SqlString1 &= ",tb1.T104 as tb1_T104"
        SqlString1 &= ",tb1.T105 as tb1_T105"
        SqlString1 &= ",tb1.T106 as tb1_T106"
        SqlString1 &= ",tb1.T111 as tb1_T111"
        SqlString1 &= ",tb1.T112 as tb1_T112"
        SqlString1 &= ",tb1.T113 as tb1_T113"
        SqlString1 &= ",tb1.T114 as tb1_T114"
        SqlString1 &= ",tb1.T115 as tb1_T115"
        SqlString1 &= ",tb1.T116 as tb1_T116"
        SqlString1 &= ",tb1.T121 as tb1_T121"
        SqlString1 &= ",tb1.T122 as tb1_T122"
        SqlString1 &= ",tb1.T123 as tb1_T123"
        SqlString1 &= ",tb1.T124 as tb1_T124"
        SqlString1 &= ",tb1.T125 as tb1_T125"
        SqlString1 &= ",tb1.T126 as tb1_T126"
        SqlString1 &= ",tb1.T131 as tb1_T131"
        SqlString1 &= ",tb1.T132 as tb1_T132"
        SqlString1 &= ",tb1.T133 as tb1_T133"
        SqlString1 &= ",tb1.T134 as tb1_T134"
        SqlString1 &= ",tb1.T135 as tb1_T135"
        SqlString1 &= ",tb1.T136 as tb1_T136"
        SqlString1 &= ",tb1.T141 as tb1_T141"
        SqlString1 &= ",tb1.T142 as tb1_T142"
        SqlString1 &= ",tb1.T143 as tb1_T143"
        SqlString1 &= ",tb1.T144 as tb1_T144"
        SqlString1 &= ",tb1.T145 as tb1_T145"
        SqlString1 &= ",tb1.T146 as tb1_T146"
        SqlString1 &= ",tb1.T151 as tb1_T151"
        SqlString1 &= ",tb1.T152 as tb1_T152"
        SqlString1 &= ",tb1.T153 as tb1_T153"
        SqlString1 &= ",tb1.T154 as tb1_T154"
        SqlString1 &= ",tb1.T155 as tb1_T155"
        SqlString1 &= ",tb1.T156 as tb1_T156"
        SqlString1 &= ",tb1.T161 as tb1_T161"
        SqlString1 &= ",tb1.T162 as tb1_T162"
        SqlString1 &= ",tb1.T163 as tb1_T163"
        SqlString1 &= ",tb1.T164 as tb1_T164"
        SqlString1 &= ",tb1.T165 as tb1_T165"
        SqlString1 &= ",tb1.T166 as tb1_T166"
        SqlString1 &= ",tb1.T171 as tb1_T171"
        SqlString1 &= ",tb1.T172 as tb1_T172"
        SqlString1 &= ",tb1.T173 as tb1_T173"
        SqlString1 &= ",tb1.T174 as tb1_T174"
        SqlString1 &= ",tb1.T175 as tb1_T175"
        SqlString1 &= ",tb1.T176 as tb1_T176"
        SqlString1 &= ",tb1.T181 as tb1_T181"
        SqlString1 &= ",tb1.T182 as tb1_T182"
        SqlString1 &= ",tb1.T183 as tb1_T183"
        SqlString1 &= ",tb1.T184 as tb1_T184"
        SqlString1 &= ",tb1.T185 as tb1_T185"
        SqlString1 &= ",tb1.T186 as tb1_T186"
        SqlString1 &= ",tb1.T191 as tb1_T191"
        SqlString1 &= ",tb1.T192 as tb1_T192"
        SqlString1 &= ",tb1.T193 as tb1_T193"
        SqlString1 &= ",tb1.T194 as tb1_T194"
        SqlString1 &= ",tb1.T195 as tb1_T195"
        SqlString1 &= ",tb1.T196 as tb1_T196"
        SqlString1 &= ",tb1.T201 as tb1_T201"
        SqlString1 &= ",tb1.T202 as tb1_T202"
        SqlString1 &= ",tb1.T203 as tb1_T203"
        SqlString1 &= ",tb1.T204 as tb1_T204"
        SqlString1 &= ",tb1.T205 as tb1_T205"
        SqlString1 &= ",tb1.T206 as tb1_T206"
        SqlString1 &= ",tb1.T211 as tb1_T211"
        SqlString1 &= ",tb1.T212 as tb1_T212"
        SqlString1 &= ",tb1.T213 as tb1_T213"
        SqlString1 &= ",tb1.T214 as tb1_T214"
        SqlString1 &= ",tb1.T215 as tb1_T215"
        SqlString1 &= ",tb1.T216 as tb1_T216"
        SqlString1 &= ",tb1.T221 as tb1_T221"
        SqlString1 &= ",tb1.T222 as tb1_T222"
        SqlString1 &= ",tb1.T223 as tb1_T223"
        SqlString1 &= ",tb1.T224 as tb1_T224"
        SqlString1 &= ",tb1.T225 as tb1_T225"
        SqlString1 &= ",tb1.T226 as tb1_T226"
        SqlString1 &= ",tb1.T231 as tb1_T231"
        SqlString1 &= ",tb1.T232 as tb1_T232"
        SqlString1 &= ",tb1.T233 as tb1_T233"
        SqlString1 &= ",tb1.T234 as tb1_T234"
        SqlString1 &= ",tb1.T235 as tb1_T235"
        SqlString1 &= ",tb1.T236 as tb1_T236"
        SqlString1 &= ",tb1.T241 as tb1_T241"
        SqlString1 &= ",tb1.T242 as tb1_T242"
        SqlString1 &= ",tb1.T243 as tb1_T243"
        SqlString1 &= ",tb1.T244 as tb1_T244"
        SqlString1 &= ",tb1.T245 as tb1_T245"
        SqlString1 &= ",tb1.T246 as tb1_T246"
        SqlString1 &= ",tb1.T251 as tb1_T251"
        SqlString1 &= ",tb1.T252 as tb1_T252"
        SqlString1 &= ",tb1.T253 as tb1_T253"
        SqlString1 &= ",tb1.T254 as tb1_T254"
        SqlString1 &= ",tb1.T255 as tb1_T255"
        SqlString1 &= ",tb1.T256 as tb1_T256"
        SqlString1 &= ",tb1.T261 as tb1_T261"
        SqlString1 &= ",tb1.T262 as tb1_T262"
        SqlString1 &= ",tb1.T263 as tb1_T263"
        SqlString1 &= ",tb1.T264 as tb1_T264"
        SqlString1 &= ",tb1.T265 as tb1_T265"
        SqlString1 &= ",tb1.T266 as tb1_T266"
        SqlString1 &= ",tb1.T271 as tb1_T271"
        SqlString1 &= ",tb1.T272 as tb1_T272"
        SqlString1 &= ",tb1.T273 as tb1_T273"
        SqlString1 &= ",tb1.T274 as tb1_T274"
        SqlString1 &= ",tb1.T275 as tb1_T275"
        SqlString1 &= ",tb1.T276 as tb1_T276"
        SqlString1 &= ",tb1.T281 as tb1_T281"
        SqlString1 &= ",tb1.T282 as tb1_T282"
        SqlString1 &= ",tb1.T283 as tb1_T283"
        SqlString1 &= ",tb1.T284 as tb1_T284"
        SqlString1 &= ",tb1.T285 as tb1_T285"
        SqlString1 &= ",tb1.T286 as tb1_T286"
        SqlString1 &= ",tb1.T291 as tb1_T291"
        SqlString1 &= ",tb1.T292 as tb1_T292"
        SqlString1 &= ",tb1.T293 as tb1_T293"
        SqlString1 &= ",tb1.T294 as tb1_T294"
        SqlString1 &= ",tb1.T295 as tb1_T295"
        SqlString1 &= ",tb1.T296 as tb1_T296"
        SqlString1 &= ",tb1.T301 as tb1_T301"
        SqlString1 &= ",tb1.T302 as tb1_T302"
        SqlString1 &= ",tb1.T303 as tb1_T303"
        SqlString1 &= ",tb1.T304 as tb1_T304"
        SqlString1 &= ",tb1.T305 as tb1_T305"
        SqlString1 &= ",tb1.T306 as tb1_T306"
        SqlString1 &= ",tb1.T311 as tb1_T311"
        SqlString1 &= ",tb1.T312 as tb1_T312"
        SqlString1 &= ",tb1.T313 as tb1_T313"
        SqlString1 &= ",tb1.T314 as tb1_T314"
        ' Group 31 is the last group to list all six positions before group 32.
        SqlString1 &= ",tb1.T315 as tb1_T315"
        SqlString1 &= ",tb1.T316 as tb1_T316"
        ' Group 32 lists only T324 and T325. The UPDATE touches only these two columns of that
        ' group and sets both to zero rather than to a total.
        SqlString1 &= ",tb1.T324 as tb1_T324"
        SqlString1 &= ",tb1.T325 as tb1_T325"
        ' Group 33 returns to the full set of six positions, and so does group 34 after it.
        SqlString1 &= ",tb1.T331 as tb1_T331"
        SqlString1 &= ",tb1.T332 as tb1_T332"
        SqlString1 &= ",tb1.T333 as tb1_T333"
        SqlString1 &= ",tb1.T334 as tb1_T334"
        SqlString1 &= ",tb1.T335 as tb1_T335"
        SqlString1 &= ",tb1.T336 as tb1_T336"
        SqlString1 &= ",tb1.T341 as tb1_T341"
        SqlString1 &= ",tb1.T342 as tb1_T342"
        SqlString1 &= ",tb1.T343 as tb1_T343"
        SqlString1 &= ",tb1.T344 as tb1_T344"
        SqlString1 &= ",tb1.T345 as tb1_T345"
        ' T346 closes the summed columns. The same name is the last SET item in the UPDATE.
        SqlString1 &= ",tb1.T346 as tb1_T346"
        ' SEL and CDATE are selected but never assigned by the UPDATE. A summary row therefore
        ' keeps its existing SEL and CDATE values after being refreshed.
        SqlString1 &= ",tb1.SEL as tb1_SEL"
        SqlString1 &= ",tb1.CDATE as tb1_CDATE"
        ' The alias tb1 exists only in this SELECT. The UPDATE and the Refer2 conditions name
        ' their columns without any prefix, so the alias does not carry over to them.
        SqlString1 &= " from 徴収金 as tb1"
        ' YearMonth is compared as text. Apostrophes are doubled so that the value stays inside
        ' the string literal.
        SqlString1 &= " where tb1.TUKI = '" & Replace(CStr(YearMonth), "'", "''") & "'"
        ' PrefectureCode and InsurerNumber are inserted without quotes. Their ToString text
        ' becomes a bare literal in the SQL, so TCD and HCD are compared as numbers.
        SqlString1 &= " and tb1.TCD = " & PrefectureCode.ToString
        ' HCD is compared against the same kind of bare literal as TCD. Both properties need to
        ' render as text the database accepts as a number for the filter to select the intended
        ' rows.
        SqlString1 &= " and tb1.HCD = " & InsurerNumber.ToString
        ' DIV 0 identifies the summary row. Only these rows are rewritten. Detail rows are read
        ' but never changed.
        SqlString1 &= " and tb1.DIV = " & 0
        ' The whole SELECT goes to ExecuteSql2 as one command string, terminator included. The
        ' number of DIV 0 rows it returns decides how many UPDATE statements the loop issues, from
        ' none upward.
        SqlString1 &= ";"

        ' Only the execution steps sit inside this Try. The SELECT text above is built before it.
        ' If converting YearMonth, PrefectureCode or InsurerNumber to text throws, the exception
        ' leaves the method without the 徴収金全更 prefix, and the Finally block is not reached because
        ' Read1 was never assigned.
        Try
            ' The reader stays open while Refer2 and ExecuteSql run their own statements for each
            ' row. It is disposed only in the Finally block.
            Read1 = _database.ExecuteSql2(SqlString1)
            ' If no summary row exists for the key, nothing is inserted. The method then completes
            ' with True and leaves the table unchanged.
            If Read1.HasRows Then
                ' Read returns False after the last row. The loop therefore visits each matching
                ' summary row exactly once, in the order the database returns them.
                Do Until Not Read1.Read
                    ' Plain assignment rather than &= starts a fresh statement for each summary
                    ' row. Appending here would carry the previous row's complete UPDATE text into
                    ' the new one and produce a malformed command. For example, with three summary
                    ' rows the loop sends three separate UPDATE statements, each built from
                    ' nothing.
                    SqlString1 = "UPDATE 徴収金 SET "
                    ' Each summed column costs one Refer2 round trip. Groups 1 to 31 give 31 × 6 =
                    ' 186 columns, and groups 33 and 34 give 12 more, so there are 198 queries for
                    ' each summary row before its single UPDATE runs. Every line repeats the same
                    ' condition. Any change to the key or the DIV range must be made identically
                    ' on all 198 lines, or some columns will be totalled over a different set of
                    ' rows than others.
                    SqlString1 &= " T11 =  " & Refer2("徴収金", "sum(T11)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    ' The first SET item, T11 above, has no leading comma, and every later item,
                    ' including this one, starts with a comma. A column inserted in the middle
                    ' must follow the same pattern. If T11 is ever removed, the new first item
                    ' must drop its comma.
                    SqlString1 &= ",T12 =  " & Refer2("徴収金", "sum(T12)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    ' Worked example for one column: detail rows with this key have T13 values 100
                    ' with DIV 1, 250 with DIV 3 and 999 with DIV 5. This column is then set to
                    ' 350. The DIV 5 row lies outside 1 to 4, and the summary row's own earlier
                    ' value is not counted because its DIV is 0.
                    SqlString1 &= ",T13 =  " & Refer2("徴収金", "sum(T13)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    ' The summary row never feeds its own total. Running the method twice with
                    ' unchanged detail rows therefore writes the same values both times instead of
                    ' accumulating.
                    SqlString1 &= ",T14 =  " & Refer2("徴収金", "sum(T14)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    ' Whatever text Refer2 returns is joined into the statement as is, with no
                    ' quotes around it. That text becomes the SQL value of the column literally.
                    SqlString1 &= ",T15 =  " & Refer2("徴収金", "sum(T15)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    ' Each call reads TUKI, TCD and HCD from Read1 again. The reader stays on the
                    ' same row until the next Read at the top of the loop, so all calls in one
                    ' pass see identical key values.
                    SqlString1 &= ",T16 =  " & Refer2("徴収金", "sum(T16)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    ' Each SET item names its own column, so the order of items in the statement
                    ' does not change the result. It simply mirrors the SELECT list.
                    SqlString1 &= ",T21 =  " & Refer2("徴収金", "sum(T21)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    ' The apostrophe doubling is repeated for TUKI in every condition. The value
                    ' read back from the row is placed inside a quoted literal again, just as
                    ' YearMonth was in the SELECT.
                    SqlString1 &= ",T22 =  " & Refer2("徴収金", "sum(T22)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    ' The second argument to Refer2 is the aggregate expression, and the column
                    ' inside sum() must match the column being assigned. A mismatch here would
                    ' silently give this column another column's total.
                    SqlString1 &= ",T23 =  " & Refer2("徴収金", "sum(T23)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T24 =  " & Refer2("徴収金", "sum(T24)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T25 =  " & Refer2("徴収金", "sum(T25)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T26 =  " & Refer2("徴収金", "sum(T26)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    ' Group 3 starts here. Like every full group, it contributes six Refer2 calls
                    ' to each summary row's statement.
                    SqlString1 &= ",T31 =  " & Refer2("徴収金", "sum(T31)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T32 =  " & Refer2("徴収金", "sum(T32)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T33 =  " & Refer2("徴収金", "sum(T33)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T34 =  " & Refer2("徴収金", "sum(T34)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T35 =  " & Refer2("徴収金", "sum(T35)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T36 =  " & Refer2("徴収金", "sum(T36)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    ' Summary rows and detail rows live in the same table, 徴収金, and only DIV
                    ' separates them. This is why the range DIV >= 1 And DIV <= 4 appears in each
                    ' condition rather than a different table name.
                    SqlString1 &= ",T41 =  " & Refer2("徴収金", "sum(T41)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T42 =  " & Refer2("徴収金", "sum(T42)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T43 =  " & Refer2("徴収金", "sum(T43)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T44 =  " & Refer2("徴収金", "sum(T44)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T45 =  " & Refer2("徴収金", "sum(T45)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T46 =  " & Refer2("徴収金", "sum(T46)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    ' Both ends of the DIV range are inclusive. A detail row with DIV 4 is counted
                    ' in this total, and a row with DIV 5 is not.
                    SqlString1 &= ",T51 =  " & Refer2("徴収金", "sum(T51)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T52 =  " & Refer2("徴収金", "sum(T52)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T53 =  " & Refer2("徴収金", "sum(T53)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T54 =  " & Refer2("徴収金", "sum(T54)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T55 =  " & Refer2("徴収金", "sum(T55)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T56 =  " & Refer2("徴収金", "sum(T56)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    ' Worked count: with two summary rows for the key, the method runs 1 SELECT,
                    ' then 2 × 198 = 396 Refer2 queries, then 2 UPDATE statements.
                    SqlString1 &= ",T61 =  " & Refer2("徴収金", "sum(T61)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T62 =  " & Refer2("徴収金", "sum(T62)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T63 =  " & Refer2("徴収金", "sum(T63)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T64 =  " & Refer2("徴収金", "sum(T64)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T65 =  " & Refer2("徴収金", "sum(T65)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T66 =  " & Refer2("徴収金", "sum(T66)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    ' Refer2 is called while Read1 is still positioned on the summary row. The
                    ' UPDATE for that row is sent only after every total has been gathered into
                    ' the text.
                    SqlString1 &= ",T71 =  " & Refer2("徴収金", "sum(T71)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T72 =  " & Refer2("徴収金", "sum(T72)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T73 =  " & Refer2("徴収金", "sum(T73)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T74 =  " & Refer2("徴収金", "sum(T74)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T75 =  " & Refer2("徴収金", "sum(T75)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T76 =  " & Refer2("徴収金", "sum(T76)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    ' An exception from any Refer2 call leaves SqlString1 half built. No UPDATE is
                    ' sent for that row, control passes to the Catch block, and later summary rows
                    ' are not visited.
                    SqlString1 &= ",T81 =  " & Refer2("徴収金", "sum(T81)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T82 =  " & Refer2("徴収金", "sum(T82)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T83 =  " & Refer2("徴収金", "sum(T83)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T84 =  " & Refer2("徴収金", "sum(T84)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T85 =  " & Refer2("徴収金", "sum(T85)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T86 =  " & Refer2("徴収金", "sum(T86)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    ' Group 9 is the last group with a one-digit number. The next item, T101,
                    ' belongs to group 10.
                    SqlString1 &= ",T91 =  " & Refer2("徴収金", "sum(T91)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T92 =  " & Refer2("徴収金", "sum(T92)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T93 =  " & Refer2("徴収金", "sum(T93)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T94 =  " & Refer2("徴収金", "sum(T94)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T95 =  " & Refer2("徴収金", "sum(T95)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T96 =  " & Refer2("徴収金", "sum(T96)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    ' T101 is group 10 position 1, matching the SELECT alias tb1_T101. The name
                    ' does not mean a hundred-and-first column.
                    SqlString1 &= ",T101 =  " & Refer2("徴収金", "sum(T101)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T102 =  " & Refer2("徴収金", "sum(T102)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T103 =  " & Refer2("徴収金", "sum(T103)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T104 =  " & Refer2("徴収金", "sum(T104)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T105 =  " & Refer2("徴収金", "sum(T105)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T106 =  " & Refer2("徴収金", "sum(T106)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    ' Every Refer2 call on these lines passes "" as its last argument. The calls
                    ' differ only in the column named inside sum() and in the SET target.
                    SqlString1 &= ",T111 =  " & Refer2("徴収金", "sum(T111)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T112 =  " & Refer2("徴収金", "sum(T112)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T113 =  " & Refer2("徴収金", "sum(T113)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T114 =  " & Refer2("徴収金", "sum(T114)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T115 =  " & Refer2("徴収金", "sum(T115)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T116 =  " & Refer2("徴収金", "sum(T116)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T121 =  " & Refer2("徴収金", "sum(T121)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T122 =  " & Refer2("徴収金", "sum(T122)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T123 =  " & Refer2("徴収金", "sum(T123)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T124 =  " & Refer2("徴収金", "sum(T124)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T125 =  " & Refer2("徴収金", "sum(T125)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T126 =  " & Refer2("徴収金", "sum(T126)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    ' The TCD and HCD values are joined through the & operator. The object
                    ' returned by the reader is converted to its text form before it reaches the
                    ' condition.
                    SqlString1 &= ",T131 =  " & Refer2("徴収金", "sum(T131)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T132 =  " & Refer2("徴収金", "sum(T132)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T133 =  " & Refer2("徴収金", "sum(T133)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T134 =  " & Refer2("徴収金", "sum(T134)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T135 =  " & Refer2("徴収金", "sum(T135)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T136 =  " & Refer2("徴収金", "sum(T136)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T141 =  " & Refer2("徴収金", "sum(T141)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T142 =  " & Refer2("徴収金", "sum(T142)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T143 =  " & Refer2("徴収金", "sum(T143)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T144 =  " & Refer2("徴収金", "sum(T144)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T145 =  " & Refer2("徴収金", "sum(T145)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T146 =  " & Refer2("徴収金", "sum(T146)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    ' Rows whose TUKI, TCD or HCD differ from the summary row's values are
                    ' excluded even when their DIV is within 1 to 4. This keeps each summary row's
                    ' totals separate from other keys in the same table.
                    SqlString1 &= ",T151 =  " & Refer2("徴収金", "sum(T151)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T152 =  " & Refer2("徴収金", "sum(T152)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T153 =  " & Refer2("徴収金", "sum(T153)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T154 =  " & Refer2("徴収金", "sum(T154)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T155 =  " & Refer2("徴収金", "sum(T155)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T156 =  " & Refer2("徴収金", "sum(T156)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T161 =  " & Refer2("徴収金", "sum(T161)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T162 =  " & Refer2("徴収金", "sum(T162)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T163 =  " & Refer2("徴収金", "sum(T163)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T164 =  " & Refer2("徴収金", "sum(T164)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T165 =  " & Refer2("徴収金", "sum(T165)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T166 =  " & Refer2("徴収金", "sum(T166)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    ' The same rules apply through group 31: one Refer2 query per column, the same
                    ' key, and the same DIV range.
                    SqlString1 &= ",T171 =  " & Refer2("徴収金", "sum(T171)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T172 =  " & Refer2("徴収金", "sum(T172)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T173 =  " & Refer2("徴収金", "sum(T173)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T174 =  " & Refer2("徴収金", "sum(T174)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T175 =  " & Refer2("徴収金", "sum(T175)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T176 =  " & Refer2("徴収金", "sum(T176)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T181 =  " & Refer2("徴収金", "sum(T181)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T182 =  " & Refer2("徴収金", "sum(T182)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T183 =  " & Refer2("徴収金", "sum(T183)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T184 =  " & Refer2("徴収金", "sum(T184)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T185 =  " & Refer2("徴収金", "sum(T185)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T186 =  " & Refer2("徴収金", "sum(T186)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    ' Adding a new summed column needs three matching edits: a tb1_ alias in the
                    ' SELECT if it is read, a SET item here with a leading comma, and the same
                    ' column name inside sum().
                    SqlString1 &= ",T191 =  " & Refer2("徴収金", "sum(T191)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T192 =  " & Refer2("徴収金", "sum(T192)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T193 =  " & Refer2("徴収金", "sum(T193)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T194 =  " & Refer2("徴収金", "sum(T194)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T195 =  " & Refer2("徴収金", "sum(T195)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T196 =  " & Refer2("徴収金", "sum(T196)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T201 =  " & Refer2("徴収金", "sum(T201)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T202 =  " & Refer2("徴収金", "sum(T202)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T203 =  " & Refer2("徴収金", "sum(T203)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T204 =  " & Refer2("徴収金", "sum(T204)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T205 =  " & Refer2("徴収金", "sum(T205)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T206 =  " & Refer2("徴収金", "sum(T206)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    ' Only the SET target and the sum() column change from line to line. The
                    ' condition text is built identically each time from the current row.
                    SqlString1 &= ",T211 =  " & Refer2("徴収金", "sum(T211)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T212 =  " & Refer2("徴収金", "sum(T212)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T213 =  " & Refer2("徴収金", "sum(T213)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T214 =  " & Refer2("徴収金", "sum(T214)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T215 =  " & Refer2("徴収金", "sum(T215)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T216 =  " & Refer2("徴収金", "sum(T216)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T221 =  " & Refer2("徴収金", "sum(T221)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T222 =  " & Refer2("徴収金", "sum(T222)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T223 =  " & Refer2("徴収金", "sum(T223)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T224 =  " & Refer2("徴収金", "sum(T224)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T225 =  " & Refer2("徴収金", "sum(T225)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T226 =  " & Refer2("徴収金", "sum(T226)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    ' If the key or the DIV range changes, every Refer2 line must be edited the
                    ' same way. Otherwise some columns are totalled over a different set of rows
                    ' than others.
                    SqlString1 &= ",T231 =  " & Refer2("徴収金", "sum(T231)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T232 =  " & Refer2("徴収金", "sum(T232)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T233 =  " & Refer2("徴収金", "sum(T233)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T234 =  " & Refer2("徴収金", "sum(T234)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T235 =  " & Refer2("徴収金", "sum(T235)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T236 =  " & Refer2("徴収金", "sum(T236)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T241 =  " & Refer2("徴収金", "sum(T241)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T242 =  " & Refer2("徴収金", "sum(T242)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T243 =  " & Refer2("徴収金", "sum(T243)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T244 =  " & Refer2("徴収金", "sum(T244)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T245 =  " & Refer2("徴収金", "sum(T245)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T246 =  " & Refer2("徴収金", "sum(T246)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    ' When a summary row has no detail rows at all with DIV 1 to 4, each column
                    ' still receives whatever text Refer2 returns for an aggregate over no rows.
                    SqlString1 &= ",T251 =  " & Refer2("徴収金", "sum(T251)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T252 =  " & Refer2("徴収金", "sum(T252)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T253 =  " & Refer2("徴収金", "sum(T253)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T254 =  " & Refer2("徴収金", "sum(T254)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T255 =  " & Refer2("徴収金", "sum(T255)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T256 =  " & Refer2("徴収金", "sum(T256)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T261 =  " & Refer2("徴収金", "sum(T261)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T262 =  " & Refer2("徴収金", "sum(T262)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T263 =  " & Refer2("徴収金", "sum(T263)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T264 =  " & Refer2("徴収金", "sum(T264)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T265 =  " & Refer2("徴収金", "sum(T265)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T266 =  " & Refer2("徴収金", "sum(T266)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    ' The totals for one summary row are computed column by column before anything
                    ' is written, so a single UPDATE carries all of them together.
                    SqlString1 &= ",T271 =  " & Refer2("徴収金", "sum(T271)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T272 =  " & Refer2("徴収金", "sum(T272)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T273 =  " & Refer2("徴収金", "sum(T273)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T274 =  " & Refer2("徴収金", "sum(T274)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T275 =  " & Refer2("徴収金", "sum(T275)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T276 =  " & Refer2("徴収金", "sum(T276)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T281 =  " & Refer2("徴収金", "sum(T281)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T282 =  " & Refer2("徴収金", "sum(T282)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T283 =  " & Refer2("徴収金", "sum(T283)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T284 =  " & Refer2("徴収金", "sum(T284)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T285 =  " & Refer2("徴収金", "sum(T285)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T286 =  " & Refer2("徴収金", "sum(T286)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    ' Group 29 continues the six-position pattern, with positions 1 to 6 after the
                    ' two-digit group number.
                    SqlString1 &= ",T291 =  " & Refer2("徴収金", "sum(T291)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T292 =  " & Refer2("徴収金", "sum(T292)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T293 =  " & Refer2("徴収金", "sum(T293)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T294 =  " & Refer2("徴収金", "sum(T294)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T295 =  " & Refer2("徴収金", "sum(T295)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T296 =  " & Refer2("徴収金", "sum(T296)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T301 =  " & Refer2("徴収金", "sum(T301)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T302 =  " & Refer2("徴収金", "sum(T302)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T303 =  " & Refer2("徴収金", "sum(T303)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T304 =  " & Refer2("徴収金", "sum(T304)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T305 =  " & Refer2("徴収金", "sum(T305)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T306 =  " & Refer2("徴収金", "sum(T306)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    ' Group 31 is the last full group summed before the two fixed zeros of group
                    ' 32.
                    SqlString1 &= ",T311 =  " & Refer2("徴収金", "sum(T311)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T312 =  " & Refer2("徴収金", "sum(T312)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T313 =  " & Refer2("徴収金", "sum(T313)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T314 =  " & Refer2("徴収金", "sum(T314)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T315 =  " & Refer2("徴収金", "sum(T315)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    ' T316 closes group 31. The next two items are constants rather than Refer2
                    ' totals, so they add no queries to the per-row count.
                    SqlString1 &= ",T316 =  " & Refer2("徴収金", "sum(T316)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    ' T324 and T325 are reset to 0 on every run instead of being summed. Their
                    ' detail values have no effect on the summary row.
                    SqlString1 &= ",T324 =  " & 0
                    ' The zero is joined as the text "0", giving T325 = 0 in the statement. Both
                    ' group 32 columns are written for every summary row, even when they already
                    ' hold 0.
                    SqlString1 &= ",T325 =  " & 0
                    ' Summing resumes here. Groups 33 and 34 follow the same rule as groups 1 to
                    ' 31.
                    SqlString1 &= ",T331 =  " & Refer2("徴収金", "sum(T331)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    ' T332 is position 2 of group 33 and is summed from the same detail rows as
                    ' every column in groups 1 to 31.
                    SqlString1 &= ",T332 =  " & Refer2("徴収金", "sum(T332)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T333 =  " & Refer2("徴収金", "sum(T333)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T334 =  " & Refer2("徴収金", "sum(T334)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T335 =  " & Refer2("徴収金", "sum(T335)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T336 =  " & Refer2("徴収金", "sum(T336)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    ' Group 34 starts here and gives the last six Refer2 calls of each pass.
                    SqlString1 &= ",T341 =  " & Refer2("徴収金", "sum(T341)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T342 =  " & Refer2("徴収金", "sum(T342)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T343 =  " & Refer2("徴収金", "sum(T343)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T344 =  " & Refer2("徴収金", "sum(T344)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    SqlString1 &= ",T345 =  " & Refer2("徴収金", "sum(T345)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    ' T346 is the last SET item and carries no trailing comma, so the where clause
                    ' can be appended directly after it. A column added after T346 needs its own
                    ' leading comma.
                    SqlString1 &= ",T346 =  " & Refer2("徴収金", "sum(T346)", "TUKI = '" & Replace(Read1("tb1_TUKI").ToString, "'", "''") & "' And TCD = " & Read1("tb1_TCD") & " And HCD = " & Read1("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    ' The row is targeted by PKSEQ, not by the TUKI/TCD/HCD/DIV key. If several
                    ' DIV 0 rows share a key, each is updated separately, and each gets the same
                    ' totals.
                    SqlString1 += " where PKSEQ = " & Read1("tb1_PKSEQ") & ";"

                    ' One UPDATE is issued per summary row, inside the read loop. This method
                    ' opens no transaction of its own. If a later row fails, the rows already
                    ' written in earlier iterations keep their new values as far as this code is
                    ' concerned.
                    _database.ExecuteSql(SqlString1)
                Loop

            End If

            徴収金全更 = True
        Catch ex As Exception
            ' The method name is prefixed to the message so that the failing operation can be
            ' identified. The original exception is kept as the inner exception, with its stack
            ' trace.
            Throw New Exception("徴収金全更 " & ex.Message, ex)
        Finally
            ' Runs on success and on failure. When ExecuteSql2 itself threw, Read1 is still
            ' Nothing and there is nothing to dispose.
            If Read1 IsNot Nothing Then Read1.Dispose()
        End Try
    End Function

End Class
