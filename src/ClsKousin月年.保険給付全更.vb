Imports System.Data.Odbc

Partial Public Class ClsKousin月年

    ''' <summary>
    ''' Recomputes every summary row (DIV = 0) for the given YearMonth, PrefectureCode and
    ''' InsurerNumber. Each of its 156 benefit columns is set to the sum of that column over the
    ''' rows with DIV from 1 to 4 that share the summary row's TUKI, TCD and HCD. It never creates a
    ''' summary row; with none present nothing is written. It either returns True or throws, so a
    ''' caller never receives False.
    ''' </summary>
    Public Function 保険給付全更() As Boolean
        ' Declared before the Try block so that the loop inside Try and the Finally block both
        ' reach the same reader. It carries only the result of the summary-row select. The
        ' per-column sums and the updates are sent through other calls, and the loop reads nothing
        ' from them through this reader. It moves forward one summary row on each Read, and that
        ' row stays current for all 156 sums and the UPDATE built from it.
        Dim WW_DR As OdbcDataReader = Nothing
        ' Lives outside Try so that the Return after End Try can read it. Its only assignment to
        ' True sits after the loop and still inside Try, so it can change only once the select and
        ' every update have returned. Any code added after the loop but before that assignment is
        ' covered by the same rule: it has to finish without an exception before the flag changes.
        Dim Reader_Flag As Boolean = False
        ' Holds the select first, then is reused for each UPDATE built inside the loop.
        Dim sqlStat As String = ""

        ' WW_DR must stay unset until ExecuteSql2 hands back a reader, because the Nothing test in
        ' Finally is how disposal is skipped when no reader was opened. Code added between here
        ' and that call should not assign WW_DR. If it did, the Finally block would try to dispose
        ' of whatever it held.
        WW_DR = Nothing
        ' The select is built as one string in a fixed order: keyword, column list, from clause,
        ' where clause, terminator. Only the first column fragment, PKSEQ, has no leading comma,
        ' so a column added ahead of it would need the comma moved. The finished text begins
        ' "select  tb1.PKSEQ as tb1_PKSEQ,tb1.NENDO as tb1_NENDO,", and SQL ignores the doubled
        ' space.
        sqlStat = "select "
                ' The loop reads this result by the aliases tb1_PKSEQ, tb1_TUKI, tb1_TCD and
                ' tb1_HCD, so renaming those aliases breaks the per-row update and its sums.
                sqlStat &= " tb1.PKSEQ as tb1_PKSEQ"
                sqlStat &= ",tb1.NENDO as tb1_NENDO"
                ' TUKI is read back from each returned row and placed in quotes in every Refer2
                ' condition. The detail rows summed are therefore those whose stored TUKI text
                ' equals the summary row's stored text, and not a reformatted copy of YearMonth.
                ' Since the outer filter already matched on YearMonth, the two agree for every row
                ' this select returns.
                sqlStat &= ",tb1.TUKI as tb1_TUKI"
                ' The TCD value from the row is joined to each Refer2 condition with &, which
                ' turns the field value into its text form. A summary row holding TCD 13 puts "TCD
                ' = 13" into every one of its 156 conditions, with no quotes, so the comparison
                ' stays numeric, just as it is in the outer where clause.
                sqlStat &= ",tb1.TCD as tb1_TCD"
                ' HCD takes the same path as TCD. For a summary row with TCD 13 and HCD 1234, the
                ' condition for T11 reads "TUKI = '<stored TUKI>' And TCD = 13 And HCD = 1234 And
                ' DIV >= 1 And DIV <= 4". The other 155 conditions for that row are the same text.
                sqlStat &= ",tb1.HCD as tb1_HCD"
                ' The where clause fixes DIV at 0, so every row this reader returns holds 0 in
                ' this field. Detail rows with DIV 1 to 4 are never returned by this select. They
                ' are reached only through the Refer2 conditions built inside the loop.
                sqlStat &= ",tb1.DIV as tb1_DIV"

                ' Column layout: groups 1 to 4 have three columns each (T11 to T43), and groups 5
                ' to 28 have six each (T51 to T286). That makes 12 + 144 = 156 columns, the same
                ' set the UPDATE below rewrites.
                sqlStat &= ",tb1.T11 as tb1_T11"
                ' The summary row's stored T values come back with this select, but the new totals
                ' are not worked out from them. Every SET value is a fresh Refer2 sum over detail
                ' rows. A stale or wrong value in the summary row therefore has no effect on the
                ' value that replaces it.
                sqlStat &= ",tb1.T12 as tb1_T12"
                sqlStat &= ",tb1.T13 as tb1_T13"
                ' Each column name packs a group number and a one-digit position within that
                ' group. T21 is group 2, position 1. Groups 1 to 4 stop at position 3, so no name
                ' such as T24 appears among them, either here or in the SET list.
                sqlStat &= ",tb1.T21 as tb1_T21"
                sqlStat &= ",tb1.T22 as tb1_T22"
                sqlStat &= ",tb1.T23 as tb1_T23"
                ' Every alias is the column name with tb1_ in front, which keeps the aliases
                ' distinct across the list. The loop reaches fields by these alias names, so each
                ' alias must stay unique for a lookup by name to return the intended field.
                sqlStat &= ",tb1.T31 as tb1_T31"
                sqlStat &= ",tb1.T32 as tb1_T32"
                sqlStat &= ",tb1.T33 as tb1_T33"
                ' Group 4 is the last three-column group and ends at T43. From the next fragment
                ' on, the layout changes to six columns per group.
                sqlStat &= ",tb1.T41 as tb1_T41"
                sqlStat &= ",tb1.T42 as tb1_T42"
                sqlStat &= ",tb1.T43 as tb1_T43"
                ' From T51 on, the position digit runs from 1 to 6. T56 is group 5, position 6,
                ' and the following T61 starts group 6.
                sqlStat &= ",tb1.T51 as tb1_T51"
                sqlStat &= ",tb1.T52 as tb1_T52"
                sqlStat &= ",tb1.T53 as tb1_T53"
                sqlStat &= ",tb1.T54 as tb1_T54"
                sqlStat &= ",tb1.T55 as tb1_T55"
                sqlStat &= ",tb1.T56 as tb1_T56"
                sqlStat &= ",tb1.T61 as tb1_T61"
                sqlStat &= ",tb1.T62 as tb1_T62"
                sqlStat &= ",tb1.T63 as tb1_T63"
                sqlStat &= ",tb1.T64 as tb1_T64"
                sqlStat &= ",tb1.T65 as tb1_T65"
                sqlStat &= ",tb1.T66 as tb1_T66"
                sqlStat &= ",tb1.T71 as tb1_T71"
                sqlStat &= ",tb1.T72 as tb1_T72"
                sqlStat &= ",tb1.T73 as tb1_T73"
                sqlStat &= ",tb1.T74 as tb1_T74"
                sqlStat &= ",tb1.T75 as tb1_T75"
                sqlStat &= ",tb1.T76 as tb1_T76"
                sqlStat &= ",tb1.T81 as tb1_T81"
                sqlStat &= ",tb1.T82 as tb1_T82"
                sqlStat &= ",tb1.T83 as tb1_T83"
                sqlStat &= ",tb1.T84 as tb1_T84"
                sqlStat &= ",tb1.T85 as tb1_T85"
                sqlStat &= ",tb1.T86 as tb1_T86"
                sqlStat &= ",tb1.T91 as tb1_T91"
                sqlStat &= ",tb1.T92 as tb1_T92"
                sqlStat &= ",tb1.T93 as tb1_T93"
                sqlStat &= ",tb1.T94 as tb1_T94"
                sqlStat &= ",tb1.T95 as tb1_T95"
                sqlStat &= ",tb1.T96 as tb1_T96"
                ' Two-digit groups follow the same scheme. The last digit is the position, and the
                ' digits between T and that last digit are the group. T101 is group 10, position
                ' 1, and T111 is group 11, position 1; neither belongs to group 1.
                sqlStat &= ",tb1.T101 as tb1_T101"
                sqlStat &= ",tb1.T102 as tb1_T102"
                sqlStat &= ",tb1.T103 as tb1_T103"
                sqlStat &= ",tb1.T104 as tb1_T104"
                sqlStat &= ",tb1.T105 as tb1_T105"
                sqlStat &= ",tb1.T106 as tb1_T106"
                sqlStat &= ",tb1.T111 as tb1_T111"
                sqlStat &= ",tb1.T112 as tb1_T112"
                sqlStat &= ",tb1.T113 as tb1_T113"
                sqlStat &= ",tb1.T114 as tb1_T114"
                sqlStat &= ",tb1.T115 as tb1_T115"
                sqlStat &= ",tb1.T116 as tb1_T116"
                sqlStat &= ",tb1.T121 as tb1_T121"
                sqlStat &= ",tb1.T122 as tb1_T122"
                sqlStat &= ",tb1.T123 as tb1_T123"
                sqlStat &= ",tb1.T124 as tb1_T124"
                sqlStat &= ",tb1.T125 as tb1_T125"
                sqlStat &= ",tb1.T126 as tb1_T126"
                sqlStat &= ",tb1.T131 as tb1_T131"
                sqlStat &= ",tb1.T132 as tb1_T132"
                sqlStat &= ",tb1.T133 as tb1_T133"
                sqlStat &= ",tb1.T134 as tb1_T134"
                sqlStat &= ",tb1.T135 as tb1_T135"
                sqlStat &= ",tb1.T136 as tb1_T136"
                sqlStat &= ",tb1.T141 as tb1_T141"
                sqlStat &= ",tb1.T142 as tb1_T142"
                sqlStat &= ",tb1.T143 as tb1_T143"
                sqlStat &= ",tb1.T144 as tb1_T144"
                sqlStat &= ",tb1.T145 as tb1_T145"
                sqlStat &= ",tb1.T146 as tb1_T146"
                sqlStat &= ",tb1.T151 as tb1_T151"
                sqlStat &= ",tb1.T152 as tb1_T152"
                sqlStat &= ",tb1.T153 as tb1_T153"
                sqlStat &= ",tb1.T154 as tb1_T154"
                sqlStat &= ",tb1.T155 as tb1_T155"
                sqlStat &= ",tb1.T156 as tb1_T156"
                sqlStat &= ",tb1.T161 as tb1_T161"
                sqlStat &= ",tb1.T162 as tb1_T162"
                sqlStat &= ",tb1.T163 as tb1_T163"
                sqlStat &= ",tb1.T164 as tb1_T164"
                sqlStat &= ",tb1.T165 as tb1_T165"
                sqlStat &= ",tb1.T166 as tb1_T166"
                sqlStat &= ",tb1.T171 as tb1_T171"
                sqlStat &= ",tb1.T172 as tb1_T172"
                sqlStat &= ",tb1.T173 as tb1_T173"
                sqlStat &= ",tb1.T174 as tb1_T174"
                sqlStat &= ",tb1.T175 as tb1_T175"
                sqlStat &= ",tb1.T176 as tb1_T176"
                sqlStat &= ",tb1.T181 as tb1_T181"
                sqlStat &= ",tb1.T182 as tb1_T182"
                sqlStat &= ",tb1.T183 as tb1_T183"
                sqlStat &= ",tb1.T184 as tb1_T184"
                sqlStat &= ",tb1.T185 as tb1_T185"
                sqlStat &= ",tb1.T186 as tb1_T186"
                sqlStat &= ",tb1.T191 as tb1_T191"
                sqlStat &= ",tb1.T192 as tb1_T192"
                sqlStat &= ",tb1.T193 as tb1_T193"
                sqlStat &= ",tb1.T194 as tb1_T194"
                sqlStat &= ",tb1.T195 as tb1_T195"
                sqlStat &= ",tb1.T196 as tb1_T196"
                sqlStat &= ",tb1.T201 as tb1_T201"
                sqlStat &= ",tb1.T202 as tb1_T202"
                sqlStat &= ",tb1.T203 as tb1_T203"
                sqlStat &= ",tb1.T204 as tb1_T204"
                sqlStat &= ",tb1.T205 as tb1_T205"
                sqlStat &= ",tb1.T206 as tb1_T206"
                sqlStat &= ",tb1.T211 as tb1_T211"
                sqlStat &= ",tb1.T212 as tb1_T212"
                sqlStat &= ",tb1.T213 as tb1_T213"
                sqlStat &= ",tb1.T214 as tb1_T214"
                sqlStat &= ",tb1.T215 as tb1_T215"
                sqlStat &= ",tb1.T216 as tb1_T216"
                ' Correctness does not depend on the order of fragments here, because the loop
                ' reaches fields by alias. The list does run parallel to the SET list, column for
                ' column, so the two can be checked against each other in order.
                sqlStat &= ",tb1.T221 as tb1_T221"
                sqlStat &= ",tb1.T222 as tb1_T222"
                sqlStat &= ",tb1.T223 as tb1_T223"
                sqlStat &= ",tb1.T224 as tb1_T224"
                sqlStat &= ",tb1.T225 as tb1_T225"
                sqlStat &= ",tb1.T226 as tb1_T226"
                sqlStat &= ",tb1.T231 as tb1_T231"
                sqlStat &= ",tb1.T232 as tb1_T232"
                sqlStat &= ",tb1.T233 as tb1_T233"
                sqlStat &= ",tb1.T234 as tb1_T234"
                sqlStat &= ",tb1.T235 as tb1_T235"
                sqlStat &= ",tb1.T236 as tb1_T236"
                sqlStat &= ",tb1.T241 as tb1_T241"
                sqlStat &= ",tb1.T242 as tb1_T242"
                sqlStat &= ",tb1.T243 as tb1_T243"
                sqlStat &= ",tb1.T244 as tb1_T244"
                sqlStat &= ",tb1.T245 as tb1_T245"
                sqlStat &= ",tb1.T246 as tb1_T246"
                sqlStat &= ",tb1.T251 as tb1_T251"
                sqlStat &= ",tb1.T252 as tb1_T252"
                sqlStat &= ",tb1.T253 as tb1_T253"
                sqlStat &= ",tb1.T254 as tb1_T254"
                sqlStat &= ",tb1.T255 as tb1_T255"
                sqlStat &= ",tb1.T256 as tb1_T256"
                sqlStat &= ",tb1.T261 as tb1_T261"
                sqlStat &= ",tb1.T262 as tb1_T262"
                sqlStat &= ",tb1.T263 as tb1_T263"
                sqlStat &= ",tb1.T264 as tb1_T264"
                sqlStat &= ",tb1.T265 as tb1_T265"
                sqlStat &= ",tb1.T266 as tb1_T266"
                sqlStat &= ",tb1.T271 as tb1_T271"
                sqlStat &= ",tb1.T272 as tb1_T272"
                sqlStat &= ",tb1.T273 as tb1_T273"
                sqlStat &= ",tb1.T274 as tb1_T274"
                sqlStat &= ",tb1.T275 as tb1_T275"
                sqlStat &= ",tb1.T276 as tb1_T276"
                sqlStat &= ",tb1.T281 as tb1_T281"
                sqlStat &= ",tb1.T282 as tb1_T282"
                sqlStat &= ",tb1.T283 as tb1_T283"
                sqlStat &= ",tb1.T284 as tb1_T284"
                sqlStat &= ",tb1.T285 as tb1_T285"
                ' T286 closes group 28 and the benefit list. Only SEL and CDATE follow it, so a
                ' new benefit column belongs before them to keep this list in the same order as
                ' the SET list in the loop.
                sqlStat &= ",tb1.T286 as tb1_T286"
                ' The UPDATE does not set SEL or CDATE, so a recalculated summary row keeps its
                ' stored values in both.
                sqlStat &= ",tb1.SEL as tb1_SEL"
                ' CDATE is the last column fragment. The fragment after it starts with a space,
                ' not a comma, and that ends the column list.
                sqlStat &= ",tb1.CDATE as tb1_CDATE"
                ' The table is aliased tb1 here, which is why every column above is written as
                ' tb1.<name>. The UPDATE and the Refer2 conditions name their columns without a
                ' qualifier, and both work against the same table 保険給付.
                sqlStat &= " from 保険給付 as tb1"
                ' YearMonth goes in as a quoted string with every single quote doubled, so it
                ' stays one literal. PrefectureCode and InsurerNumber go in unquoted, so TCD and
                ' HCD are compared as numbers. DIV = 0 limits the result to summary rows; detail
                ' rows are only read through the sums below.
                sqlStat &= " where tb1.TUKI = '" & Replace(CStr(YearMonth), "'", "''") & "' and tb1.TCD = " & PrefectureCode.ToString & " and tb1.HCD = " & InsurerNumber.ToString & " and tb1.DIV = 0"
                ' The select ends with a semicolon, as does each UPDATE built in the loop. In the
                ' where clause, a YearMonth whose text is ab'c becomes tb1.TUKI = 'ab''c', which
                ' the database reads as the four characters ab'c.
                sqlStat &= ";"

        ' The select string is built before this Try. A failure in CStr(YearMonth) or in the
        ' ToString calls therefore leaves the method without the 保険給付全更 prefix that the Catch
        ' adds. Only failures from running the select onward receive it.
        Try
            ' The reader stays open while the loop runs the Refer2 queries and the updates through
            ' _database. It is closed only in Finally.
            WW_DR = _database.ExecuteSql2(sqlStat)

            ' With no matching summary row the loop never runs, no UPDATE is sent, and the method
            ' still reports success.
            If WW_DR.HasRows Then
                ' Each pass rewrites one summary row. If several DIV = 0 rows share the same TUKI,
                ' TCD and HCD, each one gets the same sums on its own pass.
                Do While WW_DR.Read
                    '更新
                    sqlStat = "UPDATE 保険給付 SET "
                    ' Each column's total comes from its own Refer2 call, giving 156 aggregate
                    ' queries per summary row before its single UPDATE. The filter starts at DIV
                    ' 1, so the summary row's own, possibly stale, value never enters its sum;
                    ' running the method twice gives the same result. Rows with DIV outside 1 to 4
                    ' are left out. Example: detail rows DIV 1 T11 = 100, DIV 2 T11 = 250 and DIV
                    ' 4 T11 = 50, with no DIV 3 row, give a summary T11 of 400, whatever it held
                    ' before. The key values come from the summary row just read, so they match
                    ' the outer filter: TUKI quoted, TCD and HCD unquoted.
                    sqlStat &= " T11 =  " & Refer2("保険給付", "sum(T11)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    ' Every Refer2 call is evaluated while the string is built, before the UPDATE
                    ' is sent. All 156 sums therefore see the detail rows as they stand, and since
                    ' the UPDATE only changes a DIV = 0 row, no sum for a later summary row is
                    ' affected by an earlier update.
                    sqlStat &= ",T12 =  " & Refer2("保険給付", "sum(T12)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    ' Every SET item after the first starts with a comma, and the first item, T11,
                    ' starts with a space after SET. If the list is reordered, the comma-free form
                    ' has to go to whichever item comes first, or the UPDATE text will not parse.
                    sqlStat &= ",T13 =  " & Refer2("保険給付", "sum(T13)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    ' Each condition is rebuilt from three WW_DR.Item lookups. One summary row
                    ' therefore costs 3 × 156 = 468 lookups by name, and all of them read the same
                    ' current row until the next Read.
                    sqlStat &= ",T21 =  " & Refer2("保険給付", "sum(T21)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T22 =  " & Refer2("保険給付", "sum(T22)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T23 =  " & Refer2("保険給付", "sum(T23)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    ' Under standard SQL, sum skips NULL values. Detail rows DIV 1 with T31 = 30
                    ' and DIV 2 with T31 NULL give 30. Over zero matching detail rows, sum yields
                    ' NULL rather than 0, and the text that then reaches this SET item depends on
                    ' how Refer2 reports that result.
                    sqlStat &= ",T31 =  " & Refer2("保険給付", "sum(T31)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T32 =  " & Refer2("保険給付", "sum(T32)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T33 =  " & Refer2("保険給付", "sum(T33)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    ' Refer2's return value is placed after the equals sign as it is, so its text
                    ' form is what the database parses as the new value. A sum returned as 400
                    ' makes this item read ",T41 =  400".
                    sqlStat &= ",T41 =  " & Refer2("保険給付", "sum(T41)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T42 =  " & Refer2("保険給付", "sum(T42)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T43 =  " & Refer2("保険給付", "sum(T43)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    ' From group 5 on, each group has six columns. Adding or removing a column
                    ' means changing both the select list above and this list in the same way.
                    sqlStat &= ",T51 =  " & Refer2("保険給付", "sum(T51)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    ' Refer2 receives the table name, the aggregate expression, the condition text
                    ' and an empty fourth argument. From one item to the next, only the column
                    ' inside sum( ) and the name before the equals sign change. Those two must
                    ' name the same column, or one column's total is written into another.
                    sqlStat &= ",T52 =  " & Refer2("保険給付", "sum(T52)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T53 =  " & Refer2("保険給付", "sum(T53)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T54 =  " & Refer2("保険給付", "sum(T54)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T55 =  " & Refer2("保険給付", "sum(T55)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T56 =  " & Refer2("保険給付", "sum(T56)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    ' Every summary row costs 156 sum queries and one UPDATE, run one after
                    ' another. With three summary rows for the given filter, that is 3 × 156 = 468
                    ' sums and 3 updates, 471 statements in all.
                    sqlStat &= ",T61 =  " & Refer2("保険給付", "sum(T61)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T62 =  " & Refer2("保険給付", "sum(T62)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T63 =  " & Refer2("保険給付", "sum(T63)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T64 =  " & Refer2("保険給付", "sum(T64)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T65 =  " & Refer2("保険給付", "sum(T65)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T66 =  " & Refer2("保険給付", "sum(T66)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    ' Both bounds in each condition are inclusive. Rows with DIV 1 and DIV 4 are
                    ' summed together with DIV 2 and 3. A row with DIV 5 or a negative DIV never
                    ' counts toward any total.
                    sqlStat &= ",T71 =  " & Refer2("保険給付", "sum(T71)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T72 =  " & Refer2("保険給付", "sum(T72)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T73 =  " & Refer2("保険給付", "sum(T73)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T74 =  " & Refer2("保険給付", "sum(T74)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T75 =  " & Refer2("保険給付", "sum(T75)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T76 =  " & Refer2("保険給付", "sum(T76)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    ' Several detail rows with the same DIV all count toward the total. Two DIV 2
                    ' rows with T82 of 10 and 15, plus one DIV 3 row with 5, give 30.
                    sqlStat &= ",T81 =  " & Refer2("保険給付", "sum(T81)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T82 =  " & Refer2("保険給付", "sum(T82)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T83 =  " & Refer2("保険給付", "sum(T83)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T84 =  " & Refer2("保険給付", "sum(T84)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T85 =  " & Refer2("保険給付", "sum(T85)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T86 =  " & Refer2("保険給付", "sum(T86)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    ' Sum adds values as they are, including negative ones. DIV 1 T91 = 100 and
                    ' DIV 3 T91 = -40 give a summary T91 of 60.
                    sqlStat &= ",T91 =  " & Refer2("保険給付", "sum(T91)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T92 =  " & Refer2("保険給付", "sum(T92)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T93 =  " & Refer2("保険給付", "sum(T93)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T94 =  " & Refer2("保険給付", "sum(T94)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T95 =  " & Refer2("保険給付", "sum(T95)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T96 =  " & Refer2("保険給付", "sum(T96)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T101 =  " & Refer2("保険給付", "sum(T101)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T102 =  " & Refer2("保険給付", "sum(T102)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T103 =  " & Refer2("保険給付", "sum(T103)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T104 =  " & Refer2("保険給付", "sum(T104)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T105 =  " & Refer2("保険給付", "sum(T105)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T106 =  " & Refer2("保険給付", "sum(T106)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    ' The condition text is the same for all 156 items of one summary row; only
                    ' the aggregated column differs. Every column of a summary row is therefore
                    ' summed over exactly the same set of detail rows.
                    sqlStat &= ",T111 =  " & Refer2("保険給付", "sum(T111)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T112 =  " & Refer2("保険給付", "sum(T112)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T113 =  " & Refer2("保険給付", "sum(T113)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T114 =  " & Refer2("保険給付", "sum(T114)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T115 =  " & Refer2("保険給付", "sum(T115)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T116 =  " & Refer2("保険給付", "sum(T116)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T121 =  " & Refer2("保険給付", "sum(T121)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T122 =  " & Refer2("保険給付", "sum(T122)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T123 =  " & Refer2("保険給付", "sum(T123)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T124 =  " & Refer2("保険給付", "sum(T124)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T125 =  " & Refer2("保険給付", "sum(T125)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T126 =  " & Refer2("保険給付", "sum(T126)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T131 =  " & Refer2("保険給付", "sum(T131)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T132 =  " & Refer2("保険給付", "sum(T132)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T133 =  " & Refer2("保険給付", "sum(T133)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T134 =  " & Refer2("保険給付", "sum(T134)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T135 =  " & Refer2("保険給付", "sum(T135)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T136 =  " & Refer2("保険給付", "sum(T136)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T141 =  " & Refer2("保険給付", "sum(T141)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T142 =  " & Refer2("保険給付", "sum(T142)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T143 =  " & Refer2("保険給付", "sum(T143)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T144 =  " & Refer2("保険給付", "sum(T144)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T145 =  " & Refer2("保険給付", "sum(T145)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T146 =  " & Refer2("保険給付", "sum(T146)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    ' The filter does not mention PKSEQ, NENDO or SEL, so detail rows are matched
                    ' on TUKI, TCD and HCD alone. Any row with DIV 1 to 4 that shares those three
                    ' values counts, whatever else it holds.
                    sqlStat &= ",T151 =  " & Refer2("保険給付", "sum(T151)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T152 =  " & Refer2("保険給付", "sum(T152)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T153 =  " & Refer2("保険給付", "sum(T153)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T154 =  " & Refer2("保険給付", "sum(T154)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T155 =  " & Refer2("保険給付", "sum(T155)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T156 =  " & Refer2("保険給付", "sum(T156)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T161 =  " & Refer2("保険給付", "sum(T161)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T162 =  " & Refer2("保険給付", "sum(T162)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T163 =  " & Refer2("保険給付", "sum(T163)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T164 =  " & Refer2("保険給付", "sum(T164)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T165 =  " & Refer2("保険給付", "sum(T165)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T166 =  " & Refer2("保険給付", "sum(T166)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T171 =  " & Refer2("保険給付", "sum(T171)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T172 =  " & Refer2("保険給付", "sum(T172)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T173 =  " & Refer2("保険給付", "sum(T173)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T174 =  " & Refer2("保険給付", "sum(T174)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T175 =  " & Refer2("保険給付", "sum(T175)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T176 =  " & Refer2("保険給付", "sum(T176)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    ' The select has no order by, so summary rows arrive in whatever order the
                    ' database returns them. No update changes another summary row's sums, so the
                    ' order does not change the final values.
                    sqlStat &= ",T181 =  " & Refer2("保険給付", "sum(T181)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T182 =  " & Refer2("保険給付", "sum(T182)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T183 =  " & Refer2("保険給付", "sum(T183)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T184 =  " & Refer2("保険給付", "sum(T184)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T185 =  " & Refer2("保険給付", "sum(T185)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T186 =  " & Refer2("保険給付", "sum(T186)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T191 =  " & Refer2("保険給付", "sum(T191)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T192 =  " & Refer2("保険給付", "sum(T192)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T193 =  " & Refer2("保険給付", "sum(T193)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T194 =  " & Refer2("保険給付", "sum(T194)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T195 =  " & Refer2("保険給付", "sum(T195)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T196 =  " & Refer2("保険給付", "sum(T196)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    ' If Refer2 fails partway through this list, the row stops before its UPDATE
                    ' is sent, and that summary row keeps all of its old values. No partial set of
                    ' columns is written for it.
                    sqlStat &= ",T201 =  " & Refer2("保険給付", "sum(T201)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T202 =  " & Refer2("保険給付", "sum(T202)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T203 =  " & Refer2("保険給付", "sum(T203)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T204 =  " & Refer2("保険給付", "sum(T204)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T205 =  " & Refer2("保険給付", "sum(T205)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T206 =  " & Refer2("保険給付", "sum(T206)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T211 =  " & Refer2("保険給付", "sum(T211)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T212 =  " & Refer2("保険給付", "sum(T212)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T213 =  " & Refer2("保険給付", "sum(T213)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T214 =  " & Refer2("保険給付", "sum(T214)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T215 =  " & Refer2("保険給付", "sum(T215)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T216 =  " & Refer2("保険給付", "sum(T216)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T221 =  " & Refer2("保険給付", "sum(T221)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T222 =  " & Refer2("保険給付", "sum(T222)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T223 =  " & Refer2("保険給付", "sum(T223)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T224 =  " & Refer2("保険給付", "sum(T224)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T225 =  " & Refer2("保険給付", "sum(T225)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T226 =  " & Refer2("保険給付", "sum(T226)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    ' The SET list never touches DIV, TUKI, TCD, HCD or PKSEQ. The rewritten row
                    ' stays a DIV 0 summary row with the same key, and the next run selects it
                    ' again.
                    sqlStat &= ",T231 =  " & Refer2("保険給付", "sum(T231)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T232 =  " & Refer2("保険給付", "sum(T232)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T233 =  " & Refer2("保険給付", "sum(T233)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T234 =  " & Refer2("保険給付", "sum(T234)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T235 =  " & Refer2("保険給付", "sum(T235)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T236 =  " & Refer2("保険給付", "sum(T236)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T241 =  " & Refer2("保険給付", "sum(T241)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T242 =  " & Refer2("保険給付", "sum(T242)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T243 =  " & Refer2("保険給付", "sum(T243)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T244 =  " & Refer2("保険給付", "sum(T244)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T245 =  " & Refer2("保険給付", "sum(T245)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T246 =  " & Refer2("保険給付", "sum(T246)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T251 =  " & Refer2("保険給付", "sum(T251)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T252 =  " & Refer2("保険給付", "sum(T252)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T253 =  " & Refer2("保険給付", "sum(T253)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T254 =  " & Refer2("保険給付", "sum(T254)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T255 =  " & Refer2("保険給付", "sum(T255)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T256 =  " & Refer2("保険給付", "sum(T256)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    ' A summary row whose key has no detail rows is still visited. It gets an
                    ' UPDATE whose values are whatever Refer2 returns for sums over zero rows, so
                    ' its stored totals are replaced and not left alone.
                    sqlStat &= ",T261 =  " & Refer2("保険給付", "sum(T261)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T262 =  " & Refer2("保険給付", "sum(T262)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T263 =  " & Refer2("保険給付", "sum(T263)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T264 =  " & Refer2("保険給付", "sum(T264)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T265 =  " & Refer2("保険給付", "sum(T265)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T266 =  " & Refer2("保険給付", "sum(T266)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T271 =  " & Refer2("保険給付", "sum(T271)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T272 =  " & Refer2("保険給付", "sum(T272)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T273 =  " & Refer2("保険給付", "sum(T273)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T274 =  " & Refer2("保険給付", "sum(T274)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T275 =  " & Refer2("保険給付", "sum(T275)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T276 =  " & Refer2("保険給付", "sum(T276)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    ' Group 28 is the last group. T281 to T286 close the SET list and match the
                    ' last six benefit aliases of the select.
                    sqlStat &= ",T281 =  " & Refer2("保険給付", "sum(T281)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T282 =  " & Refer2("保険給付", "sum(T282)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T283 =  " & Refer2("保険給付", "sum(T283)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    sqlStat &= ",T284 =  " & Refer2("保険給付", "sum(T284)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    ' A column appended after T286 needs a leading comma like this item, its own
                    ' Refer2 sum over the same condition, and a matching alias in the select, all
                    ' placed before the where clause.
                    sqlStat &= ",T285 =  " & Refer2("保険給付", "sum(T285)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    ' This is the last SET item and has no trailing comma; the WHERE clause
                    ' follows directly after it.
                    sqlStat &= ",T286 =  " & Refer2("保険給付", "sum(T286)", "TUKI = '" & WW_DR.Item("tb1_TUKI") & "' And TCD = " & WW_DR.Item("tb1_TCD") & " And HCD = " & WW_DR.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    ' The update targets only the summary row being read, by its PKSEQ, not every
                    ' row with the same TUKI, TCD and HCD. Detail rows are never written.
                    sqlStat &= " where PKSEQ = " & WW_DR.Item("tb1_PKSEQ") & ";"
                    ' Each UPDATE is sent as soon as it is built, and this method opens no
                    ' transaction of its own. If a later summary row fails, the rows already
                    ' rewritten keep their new sums as far as this method is concerned.
                    _database.ExecuteSql(sqlStat)
                Loop
            End If
            ' Reached only after the select and every per-row UPDATE have completed without an
            ' exception.
            Reader_Flag = True
        Catch ex As Exception
            ' Prefixes the method name to the message and keeps the original as the inner
            ' exception. Because it rethrows, the False set at the start is never returned from
            ' this path.
            Throw New Exception("保険給付全更 " & ex.Message, ex)
        Finally
            ' Runs on success and on failure. WW_DR is still Nothing only when ExecuteSql2 threw
            ' before returning a reader.
            If WW_DR IsNot Nothing Then WW_DR.Dispose()
        End Try
        ' Always True here; every failure leaves through the exception above.
        Return Reader_Flag
    End Function

End Class
