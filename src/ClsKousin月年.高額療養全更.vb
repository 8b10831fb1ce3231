Imports System.Data.Odbc

Partial Public Class ClsKousin月年
#Region "高額療養全更"
    ''' <summary>
    ''' Rebuilds every summary row (DIV = 0) for the current YearMonth, PrefectureCode and
    ''' InsurerNumber. It totals detail divisions 1 to 4 into T21 to T147, derives the balance
    ''' columns T11 to T17 and T151, and rewrites the reconciliation flags CHK01 to CHK30. It
    ''' returns True or throws; it never returns False.
    ''' </summary>
    Function 高額療養全更() As Boolean
        '　高額療養全更
        Dim rd As OdbcDataReader = Nothing
        Dim bRET As Boolean = False

        ' Every column is given a tb1_ alias, and the loop reads values back through rd.Item with
        ' those exact aliases, so renaming an alias here means changing the matching rd.Item call
        ' as well.
        Dim strSQL As String = "select "
        ' PKSEQ is the only column used to target the write at the end of each pass, while TUKI,
        ' TCD and HCD are used only to build the read filters for the detail sums.
        strSQL = strSQL & " tb1.PKSEQ as tb1_PKSEQ"
        ' T11 to T17 are selected, but the update replaces them with A11 to A17, which are
        ' computed fresh rather than from these stored values.
        strSQL = strSQL & ",tb1.T11 as tb1_T11"
        strSQL = strSQL & ",tb1.T12 as tb1_T12"
        strSQL = strSQL & ",tb1.T13 as tb1_T13"
        strSQL = strSQL & ",tb1.T14 as tb1_T14"
        strSQL = strSQL & ",tb1.T15 as tb1_T15"
        strSQL = strSQL & ",tb1.T16 as tb1_T16"
        strSQL = strSQL & ",tb1.T17 as tb1_T17"
        ' T21 on the summary row is read here, but the loop takes its new value from the detail
        ' sum, not from this column.
        strSQL = strSQL & ",tb1.T21 as tb1_T21"
        ' TUKI is put inside quotes in every Refer2 filter, matching the quoted comparison in the
        ' outer query, while TCD and HCD are put in bare as numbers.
        strSQL = strSQL & ",tb1.TUKI as tb1_TUKI"
        ' TCD and HCD are taken from the current row rather than from PrefectureCode and
        ' InsurerNumber. The outer filter makes the two equal, so the detail rows found belong to
        ' the same key.
        strSQL = strSQL & ",tb1.TCD as tb1_TCD"
        strSQL = strSQL & ",tb1.HCD as tb1_HCD"
        strSQL = strSQL & ",tb1.T22 as tb1_T22"
        strSQL = strSQL & ",tb1.T23 as tb1_T23"
        strSQL = strSQL & ",tb1.T24 as tb1_T24"
        strSQL = strSQL & ",tb1.T25 as tb1_T25"
        strSQL = strSQL & ",tb1.T26 as tb1_T26"
        strSQL = strSQL & ",tb1.T27 as tb1_T27"
        strSQL = strSQL & ",tb1.T31 as tb1_T31"
        strSQL = strSQL & ",tb1.T32 as tb1_T32"
        strSQL = strSQL & ",tb1.T33 as tb1_T33"
        strSQL = strSQL & ",tb1.T34 as tb1_T34"
        strSQL = strSQL & ",tb1.T35 as tb1_T35"
        strSQL = strSQL & ",tb1.T36 as tb1_T36"
        strSQL = strSQL & ",tb1.T37 as tb1_T37"
        strSQL = strSQL & ",tb1.T41 as tb1_T41"
        strSQL = strSQL & ",tb1.T42 as tb1_T42"
        strSQL = strSQL & ",tb1.T43 as tb1_T43"
        strSQL = strSQL & ",tb1.T44 as tb1_T44"
        strSQL = strSQL & ",tb1.T45 as tb1_T45"
        strSQL = strSQL & ",tb1.T46 as tb1_T46"
        strSQL = strSQL & ",tb1.T47 as tb1_T47"
        strSQL = strSQL & ",tb1.T51 as tb1_T51"
        strSQL = strSQL & ",tb1.T52 as tb1_T52"
        strSQL = strSQL & ",tb1.T53 as tb1_T53"
        strSQL = strSQL & ",tb1.T54 as tb1_T54"
        strSQL = strSQL & ",tb1.T55 as tb1_T55"
        strSQL = strSQL & ",tb1.T56 as tb1_T56"
        strSQL = strSQL & ",tb1.T57 as tb1_T57"
        strSQL = strSQL & ",tb1.T61 as tb1_T61"
        strSQL = strSQL & ",tb1.T62 as tb1_T62"
        strSQL = strSQL & ",tb1.T63 as tb1_T63"
        strSQL = strSQL & ",tb1.T64 as tb1_T64"
        strSQL = strSQL & ",tb1.T65 as tb1_T65"
        strSQL = strSQL & ",tb1.T66 as tb1_T66"
        strSQL = strSQL & ",tb1.T67 as tb1_T67"
        strSQL = strSQL & ",tb1.T71 as tb1_T71"
        strSQL = strSQL & ",tb1.T72 as tb1_T72"
        strSQL = strSQL & ",tb1.T73 as tb1_T73"
        strSQL = strSQL & ",tb1.T74 as tb1_T74"
        strSQL = strSQL & ",tb1.T75 as tb1_T75"
        strSQL = strSQL & ",tb1.T76 as tb1_T76"
        strSQL = strSQL & ",tb1.T77 as tb1_T77"
        strSQL = strSQL & ",tb1.T81 as tb1_T81"
        strSQL = strSQL & ",tb1.T82 as tb1_T82"
        strSQL = strSQL & ",tb1.T83 as tb1_T83"
        strSQL = strSQL & ",tb1.T84 as tb1_T84"
        strSQL = strSQL & ",tb1.T85 as tb1_T85"
        strSQL = strSQL & ",tb1.T86 as tb1_T86"
        strSQL = strSQL & ",tb1.T87 as tb1_T87"
        strSQL = strSQL & ",tb1.T91 as tb1_T91"
        strSQL = strSQL & ",tb1.T92 as tb1_T92"
        strSQL = strSQL & ",tb1.T93 as tb1_T93"
        strSQL = strSQL & ",tb1.T94 as tb1_T94"
        strSQL = strSQL & ",tb1.T95 as tb1_T95"
        strSQL = strSQL & ",tb1.T96 as tb1_T96"
        strSQL = strSQL & ",tb1.T97 as tb1_T97"
        strSQL = strSQL & ",tb1.T101 as tb1_T101"
        strSQL = strSQL & ",tb1.T102 as tb1_T102"
        strSQL = strSQL & ",tb1.T103 as tb1_T103"
        strSQL = strSQL & ",tb1.T104 as tb1_T104"
        strSQL = strSQL & ",tb1.T105 as tb1_T105"
        strSQL = strSQL & ",tb1.T106 as tb1_T106"
        strSQL = strSQL & ",tb1.T107 as tb1_T107"
        strSQL = strSQL & ",tb1.T111 as tb1_T111"
        strSQL = strSQL & ",tb1.T112 as tb1_T112"
        strSQL = strSQL & ",tb1.T113 as tb1_T113"
        strSQL = strSQL & ",tb1.T114 as tb1_T114"
        strSQL = strSQL & ",tb1.T115 as tb1_T115"
        strSQL = strSQL & ",tb1.T116 as tb1_T116"
        strSQL = strSQL & ",tb1.T117 as tb1_T117"
        strSQL = strSQL & ",tb1.T121 as tb1_T121"
        strSQL = strSQL & ",tb1.T122 as tb1_T122"
        strSQL = strSQL & ",tb1.T123 as tb1_T123"
        strSQL = strSQL & ",tb1.T124 as tb1_T124"
        strSQL = strSQL & ",tb1.T125 as tb1_T125"
        strSQL = strSQL & ",tb1.T126 as tb1_T126"
        strSQL = strSQL & ",tb1.T127 as tb1_T127"
        strSQL = strSQL & ",tb1.T131 as tb1_T131"
        strSQL = strSQL & ",tb1.T132 as tb1_T132"
        strSQL = strSQL & ",tb1.T133 as tb1_T133"
        strSQL = strSQL & ",tb1.T134 as tb1_T134"
        strSQL = strSQL & ",tb1.T135 as tb1_T135"
        strSQL = strSQL & ",tb1.T136 as tb1_T136"
        strSQL = strSQL & ",tb1.T137 as tb1_T137"
        strSQL = strSQL & ",tb1.T141 as tb1_T141"
        strSQL = strSQL & ",tb1.T142 as tb1_T142"
        strSQL = strSQL & ",tb1.T143 as tb1_T143"
        strSQL = strSQL & ",tb1.T144 as tb1_T144"
        strSQL = strSQL & ",tb1.T145 as tb1_T145"
        strSQL = strSQL & ",tb1.T146 as tb1_T146"
        strSQL = strSQL & ",tb1.T147 as tb1_T147"
        ' T151 is selected but then recomputed from T152 and T153 in the update, so its stored
        ' value never affects the result.
        strSQL = strSQL & ",tb1.T151 as tb1_T151"
        ' T152 to T157 are the only T columns whose stored summary values take part in the
        ' calculations. Every A value, T151, CHK29 and CHK30 depend on them.
        strSQL = strSQL & ",tb1.T152 as tb1_T152"
        strSQL = strSQL & ",tb1.T153 as tb1_T153"
        strSQL = strSQL & ",tb1.T154 as tb1_T154"
        strSQL = strSQL & ",tb1.T155 as tb1_T155"
        strSQL = strSQL & ",tb1.T156 as tb1_T156"
        strSQL = strSQL & ",tb1.T157 as tb1_T157"
        ' CHK01 to CHK30 are all overwritten in the update, so their stored values are never read
        ' by the loop.
        strSQL = strSQL & ",tb1.CHK01 as tb1_CHK01"
        strSQL = strSQL & ",tb1.CHK02 as tb1_CHK02"
        strSQL = strSQL & ",tb1.CHK03 as tb1_CHK03"
        strSQL = strSQL & ",tb1.CHK04 as tb1_CHK04"
        strSQL = strSQL & ",tb1.CHK05 as tb1_CHK05"
        strSQL = strSQL & ",tb1.CHK06 as tb1_CHK06"
        strSQL = strSQL & ",tb1.CHK07 as tb1_CHK07"
        strSQL = strSQL & ",tb1.CHK08 as tb1_CHK08"
        strSQL = strSQL & ",tb1.CHK09 as tb1_CHK09"
        strSQL = strSQL & ",tb1.CHK10 as tb1_CHK10"
        strSQL = strSQL & ",tb1.CHK11 as tb1_CHK11"
        strSQL = strSQL & ",tb1.CHK12 as tb1_CHK12"
        strSQL = strSQL & ",tb1.CHK13 as tb1_CHK13"
        strSQL = strSQL & ",tb1.CHK14 as tb1_CHK14"
        strSQL = strSQL & ",tb1.CHK15 as tb1_CHK15"
        strSQL = strSQL & ",tb1.CHK16 as tb1_CHK16"
        strSQL = strSQL & ",tb1.CHK17 as tb1_CHK17"
        strSQL = strSQL & ",tb1.CHK18 as tb1_CHK18"
        strSQL = strSQL & ",tb1.CHK19 as tb1_CHK19"
        strSQL = strSQL & ",tb1.CHK20 as tb1_CHK20"
        strSQL = strSQL & ",tb1.CHK21 as tb1_CHK21"
        strSQL = strSQL & ",tb1.CHK22 as tb1_CHK22"
        strSQL = strSQL & ",tb1.CHK23 as tb1_CHK23"
        strSQL = strSQL & ",tb1.CHK24 as tb1_CHK24"
        strSQL = strSQL & ",tb1.CHK25 as tb1_CHK25"
        strSQL = strSQL & ",tb1.CHK26 as tb1_CHK26"
        strSQL = strSQL & ",tb1.CHK27 as tb1_CHK27"
        strSQL = strSQL & ",tb1.CHK28 as tb1_CHK28"
        strSQL = strSQL & ",tb1.CHK29 as tb1_CHK29"
        strSQL = strSQL & ",tb1.CHK30 as tb1_CHK30"
        ' The alias tb1 prefixes every selected column, and the aliases in the select list depend
        ' on it.
        strSQL = strSQL & " from 高額療養 as tb1"
        ' Only summary rows (DIV = 0) are selected and rewritten. YearMonth is compared as quoted
        ' text, while the two codes are compared as unquoted numbers. If several DIV 0 rows share
        ' this key, each one receives identical totals, because the detail sums do not depend on
        ' PKSEQ.
        strSQL = strSQL & " where tb1.TUKI = '" & YearMonth & "' and tb1.TCD = " & PrefectureCode.ToString & " and tb1.HCD = " & InsurerNumber.ToString & " and tb1.DIV = 0"
        strSQL = strSQL & ";"
        ' The query, the loop and every per-row update sit inside the same Try, so an error at any
        ' stage reaches the single Catch below.
        Try
            ' str is reassigned at the start of each update, so text from the previous row's
            ' statement cannot carry into the next one.
            Dim str As String
            ' The reader stays open for the whole loop, and each rd.Item call below reads from the
            ' row that the latest Read positioned.
            rd = _database.ExecuteSql2(strSQL)
            ' When no summary row matches, nothing is written and the method still returns True.
            If rd.HasRows = True Then
                ' Each pass handles exactly one summary row from start to finish: it sums,
                ' derives, flags and updates before Read moves on to the next row.
                Do While rd.Read()
                    ' Only DIV 1 to 4 are summed. Excluding the DIV 0 row keeps the summary's
                    ' previous totals out of its own sum, so rerunning gives the same result. Rows
                    ' with any other DIV are ignored. The key is taken from the current row, which
                    ' matches the outer filter. Each column is a separate query, so every summary
                    ' row costs 91 lookups (groups 2 to 14, seven columns each).
                    Dim T21 = Refer2("高額療養", "sum(T21)", "TUKI = '" & rd.Item("tb1_TUKI") & "' And TCD = " & rd.Item("tb1_TCD") & " And HCD = " & rd.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    ' Every Refer2 call uses the same filter text, and only the summed column
                    ' changes. A change to the detail range or key therefore has to be made in all
                    ' 91 calls.
                    Dim T22 = Refer2("高額療養", "sum(T22)", "TUKI = '" & rd.Item("tb1_TUKI") & "' And TCD = " & rd.Item("tb1_TCD") & " And HCD = " & rd.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim T23 = Refer2("高額療養", "sum(T23)", "TUKI = '" & rd.Item("tb1_TUKI") & "' And TCD = " & rd.Item("tb1_TCD") & " And HCD = " & rd.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim T24 = Refer2("高額療養", "sum(T24)", "TUKI = '" & rd.Item("tb1_TUKI") & "' And TCD = " & rd.Item("tb1_TCD") & " And HCD = " & rd.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim T25 = Refer2("高額療養", "sum(T25)", "TUKI = '" & rd.Item("tb1_TUKI") & "' And TCD = " & rd.Item("tb1_TCD") & " And HCD = " & rd.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim T26 = Refer2("高額療養", "sum(T26)", "TUKI = '" & rd.Item("tb1_TUKI") & "' And TCD = " & rd.Item("tb1_TCD") & " And HCD = " & rd.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim T27 = Refer2("高額療養", "sum(T27)", "TUKI = '" & rd.Item("tb1_TUKI") & "' And TCD = " & rd.Item("tb1_TCD") & " And HCD = " & rd.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    ' Group 3, T31 to T37, feeds only CHK05 and CHK06 and its own columns on the
                    ' summary row. It takes no part in A11 to A17.
                    Dim T31 = Refer2("高額療養", "sum(T31)", "TUKI = '" & rd.Item("tb1_TUKI") & "' And TCD = " & rd.Item("tb1_TCD") & " And HCD = " & rd.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim T32 = Refer2("高額療養", "sum(T32)", "TUKI = '" & rd.Item("tb1_TUKI") & "' And TCD = " & rd.Item("tb1_TCD") & " And HCD = " & rd.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim T33 = Refer2("高額療養", "sum(T33)", "TUKI = '" & rd.Item("tb1_TUKI") & "' And TCD = " & rd.Item("tb1_TCD") & " And HCD = " & rd.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim T34 = Refer2("高額療養", "sum(T34)", "TUKI = '" & rd.Item("tb1_TUKI") & "' And TCD = " & rd.Item("tb1_TCD") & " And HCD = " & rd.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim T35 = Refer2("高額療養", "sum(T35)", "TUKI = '" & rd.Item("tb1_TUKI") & "' And TCD = " & rd.Item("tb1_TCD") & " And HCD = " & rd.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim T36 = Refer2("高額療養", "sum(T36)", "TUKI = '" & rd.Item("tb1_TUKI") & "' And TCD = " & rd.Item("tb1_TCD") & " And HCD = " & rd.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim T37 = Refer2("高額療養", "sum(T37)", "TUKI = '" & rd.Item("tb1_TUKI") & "' And TCD = " & rd.Item("tb1_TCD") & " And HCD = " & rd.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    ' Group 4, T41 to T47, is tested only by CHK07 and CHK08.
                    Dim T41 = Refer2("高額療養", "sum(T41)", "TUKI = '" & rd.Item("tb1_TUKI") & "' And TCD = " & rd.Item("tb1_TCD") & " And HCD = " & rd.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim T42 = Refer2("高額療養", "sum(T42)", "TUKI = '" & rd.Item("tb1_TUKI") & "' And TCD = " & rd.Item("tb1_TCD") & " And HCD = " & rd.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim T43 = Refer2("高額療養", "sum(T43)", "TUKI = '" & rd.Item("tb1_TUKI") & "' And TCD = " & rd.Item("tb1_TCD") & " And HCD = " & rd.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim T44 = Refer2("高額療養", "sum(T44)", "TUKI = '" & rd.Item("tb1_TUKI") & "' And TCD = " & rd.Item("tb1_TCD") & " And HCD = " & rd.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim T45 = Refer2("高額療養", "sum(T45)", "TUKI = '" & rd.Item("tb1_TUKI") & "' And TCD = " & rd.Item("tb1_TCD") & " And HCD = " & rd.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim T46 = Refer2("高額療養", "sum(T46)", "TUKI = '" & rd.Item("tb1_TUKI") & "' And TCD = " & rd.Item("tb1_TCD") & " And HCD = " & rd.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim T47 = Refer2("高額療養", "sum(T47)", "TUKI = '" & rd.Item("tb1_TUKI") & "' And TCD = " & rd.Item("tb1_TCD") & " And HCD = " & rd.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    ' Group 5, T51 to T57, is tested only by CHK09 and CHK10.
                    Dim T51 = Refer2("高額療養", "sum(T51)", "TUKI = '" & rd.Item("tb1_TUKI") & "' And TCD = " & rd.Item("tb1_TCD") & " And HCD = " & rd.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim T52 = Refer2("高額療養", "sum(T52)", "TUKI = '" & rd.Item("tb1_TUKI") & "' And TCD = " & rd.Item("tb1_TCD") & " And HCD = " & rd.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim T53 = Refer2("高額療養", "sum(T53)", "TUKI = '" & rd.Item("tb1_TUKI") & "' And TCD = " & rd.Item("tb1_TCD") & " And HCD = " & rd.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim T54 = Refer2("高額療養", "sum(T54)", "TUKI = '" & rd.Item("tb1_TUKI") & "' And TCD = " & rd.Item("tb1_TCD") & " And HCD = " & rd.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim T55 = Refer2("高額療養", "sum(T55)", "TUKI = '" & rd.Item("tb1_TUKI") & "' And TCD = " & rd.Item("tb1_TCD") & " And HCD = " & rd.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim T56 = Refer2("高額療養", "sum(T56)", "TUKI = '" & rd.Item("tb1_TUKI") & "' And TCD = " & rd.Item("tb1_TCD") & " And HCD = " & rd.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim T57 = Refer2("高額療養", "sum(T57)", "TUKI = '" & rd.Item("tb1_TUKI") & "' And TCD = " & rd.Item("tb1_TCD") & " And HCD = " & rd.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    ' Group 6, T61 to T67, is tested only by CHK11 and CHK12.
                    Dim T61 = Refer2("高額療養", "sum(T61)", "TUKI = '" & rd.Item("tb1_TUKI") & "' And TCD = " & rd.Item("tb1_TCD") & " And HCD = " & rd.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim T62 = Refer2("高額療養", "sum(T62)", "TUKI = '" & rd.Item("tb1_TUKI") & "' And TCD = " & rd.Item("tb1_TCD") & " And HCD = " & rd.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim T63 = Refer2("高額療養", "sum(T63)", "TUKI = '" & rd.Item("tb1_TUKI") & "' And TCD = " & rd.Item("tb1_TCD") & " And HCD = " & rd.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim T64 = Refer2("高額療養", "sum(T64)", "TUKI = '" & rd.Item("tb1_TUKI") & "' And TCD = " & rd.Item("tb1_TCD") & " And HCD = " & rd.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim T65 = Refer2("高額療養", "sum(T65)", "TUKI = '" & rd.Item("tb1_TUKI") & "' And TCD = " & rd.Item("tb1_TCD") & " And HCD = " & rd.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim T66 = Refer2("高額療養", "sum(T66)", "TUKI = '" & rd.Item("tb1_TUKI") & "' And TCD = " & rd.Item("tb1_TCD") & " And HCD = " & rd.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim T67 = Refer2("高額療養", "sum(T67)", "TUKI = '" & rd.Item("tb1_TUKI") & "' And TCD = " & rd.Item("tb1_TCD") & " And HCD = " & rd.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    ' Group 7, T71 to T77, is tested only by CHK13 and CHK14.
                    Dim T71 = Refer2("高額療養", "sum(T71)", "TUKI = '" & rd.Item("tb1_TUKI") & "' And TCD = " & rd.Item("tb1_TCD") & " And HCD = " & rd.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim T72 = Refer2("高額療養", "sum(T72)", "TUKI = '" & rd.Item("tb1_TUKI") & "' And TCD = " & rd.Item("tb1_TCD") & " And HCD = " & rd.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim T73 = Refer2("高額療養", "sum(T73)", "TUKI = '" & rd.Item("tb1_TUKI") & "' And TCD = " & rd.Item("tb1_TCD") & " And HCD = " & rd.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim T74 = Refer2("高額療養", "sum(T74)", "TUKI = '" & rd.Item("tb1_TUKI") & "' And TCD = " & rd.Item("tb1_TCD") & " And HCD = " & rd.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim T75 = Refer2("高額療養", "sum(T75)", "TUKI = '" & rd.Item("tb1_TUKI") & "' And TCD = " & rd.Item("tb1_TCD") & " And HCD = " & rd.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim T76 = Refer2("高額療養", "sum(T76)", "TUKI = '" & rd.Item("tb1_TUKI") & "' And TCD = " & rd.Item("tb1_TCD") & " And HCD = " & rd.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim T77 = Refer2("高額療養", "sum(T77)", "TUKI = '" & rd.Item("tb1_TUKI") & "' And TCD = " & rd.Item("tb1_TCD") & " And HCD = " & rd.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    ' Group 8, T81 to T87, is tested only by CHK15 and CHK16.
                    Dim T81 = Refer2("高額療養", "sum(T81)", "TUKI = '" & rd.Item("tb1_TUKI") & "' And TCD = " & rd.Item("tb1_TCD") & " And HCD = " & rd.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim T82 = Refer2("高額療養", "sum(T82)", "TUKI = '" & rd.Item("tb1_TUKI") & "' And TCD = " & rd.Item("tb1_TCD") & " And HCD = " & rd.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim T83 = Refer2("高額療養", "sum(T83)", "TUKI = '" & rd.Item("tb1_TUKI") & "' And TCD = " & rd.Item("tb1_TCD") & " And HCD = " & rd.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim T84 = Refer2("高額療養", "sum(T84)", "TUKI = '" & rd.Item("tb1_TUKI") & "' And TCD = " & rd.Item("tb1_TCD") & " And HCD = " & rd.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim T85 = Refer2("高額療養", "sum(T85)", "TUKI = '" & rd.Item("tb1_TUKI") & "' And TCD = " & rd.Item("tb1_TCD") & " And HCD = " & rd.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim T86 = Refer2("高額療養", "sum(T86)", "TUKI = '" & rd.Item("tb1_TUKI") & "' And TCD = " & rd.Item("tb1_TCD") & " And HCD = " & rd.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim T87 = Refer2("高額療養", "sum(T87)", "TUKI = '" & rd.Item("tb1_TUKI") & "' And TCD = " & rd.Item("tb1_TCD") & " And HCD = " & rd.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    ' Group 9, T91 to T97, is tested only by CHK17 and CHK18.
                    Dim T91 = Refer2("高額療養", "sum(T91)", "TUKI = '" & rd.Item("tb1_TUKI") & "' And TCD = " & rd.Item("tb1_TCD") & " And HCD = " & rd.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim T92 = Refer2("高額療養", "sum(T92)", "TUKI = '" & rd.Item("tb1_TUKI") & "' And TCD = " & rd.Item("tb1_TCD") & " And HCD = " & rd.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim T93 = Refer2("高額療養", "sum(T93)", "TUKI = '" & rd.Item("tb1_TUKI") & "' And TCD = " & rd.Item("tb1_TCD") & " And HCD = " & rd.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim T94 = Refer2("高額療養", "sum(T94)", "TUKI = '" & rd.Item("tb1_TUKI") & "' And TCD = " & rd.Item("tb1_TCD") & " And HCD = " & rd.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim T95 = Refer2("高額療養", "sum(T95)", "TUKI = '" & rd.Item("tb1_TUKI") & "' And TCD = " & rd.Item("tb1_TCD") & " And HCD = " & rd.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim T96 = Refer2("高額療養", "sum(T96)", "TUKI = '" & rd.Item("tb1_TUKI") & "' And TCD = " & rd.Item("tb1_TCD") & " And HCD = " & rd.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim T97 = Refer2("高額療養", "sum(T97)", "TUKI = '" & rd.Item("tb1_TUKI") & "' And TCD = " & rd.Item("tb1_TCD") & " And HCD = " & rd.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    ' Group 10, T101 to T107, is tested only by CHK19 and CHK20. Groups 2 to 10
                    ' never affect the balance columns.
                    Dim T101 = Refer2("高額療養", "sum(T101)", "TUKI = '" & rd.Item("tb1_TUKI") & "' And TCD = " & rd.Item("tb1_TCD") & " And HCD = " & rd.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim T102 = Refer2("高額療養", "sum(T102)", "TUKI = '" & rd.Item("tb1_TUKI") & "' And TCD = " & rd.Item("tb1_TCD") & " And HCD = " & rd.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim T103 = Refer2("高額療養", "sum(T103)", "TUKI = '" & rd.Item("tb1_TUKI") & "' And TCD = " & rd.Item("tb1_TCD") & " And HCD = " & rd.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim T104 = Refer2("高額療養", "sum(T104)", "TUKI = '" & rd.Item("tb1_TUKI") & "' And TCD = " & rd.Item("tb1_TCD") & " And HCD = " & rd.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim T105 = Refer2("高額療養", "sum(T105)", "TUKI = '" & rd.Item("tb1_TUKI") & "' And TCD = " & rd.Item("tb1_TCD") & " And HCD = " & rd.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim T106 = Refer2("高額療養", "sum(T106)", "TUKI = '" & rd.Item("tb1_TUKI") & "' And TCD = " & rd.Item("tb1_TCD") & " And HCD = " & rd.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim T107 = Refer2("高額療養", "sum(T107)", "TUKI = '" & rd.Item("tb1_TUKI") & "' And TCD = " & rd.Item("tb1_TCD") & " And HCD = " & rd.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    ' Groups 11 to 14 play a second role, because columns 2 to 7 of each one are
                    ' subtracted from T152 to T157 to form A12 to A17. Column 1 (T111, T121, T131,
                    ' T141), like column 1 of every group, is written back but takes part in no
                    ' balance or flag.
                    Dim T111 = Refer2("高額療養", "sum(T111)", "TUKI = '" & rd.Item("tb1_TUKI") & "' And TCD = " & rd.Item("tb1_TCD") & " And HCD = " & rd.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim T112 = Refer2("高額療養", "sum(T112)", "TUKI = '" & rd.Item("tb1_TUKI") & "' And TCD = " & rd.Item("tb1_TCD") & " And HCD = " & rd.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim T113 = Refer2("高額療養", "sum(T113)", "TUKI = '" & rd.Item("tb1_TUKI") & "' And TCD = " & rd.Item("tb1_TCD") & " And HCD = " & rd.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim T114 = Refer2("高額療養", "sum(T114)", "TUKI = '" & rd.Item("tb1_TUKI") & "' And TCD = " & rd.Item("tb1_TCD") & " And HCD = " & rd.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim T115 = Refer2("高額療養", "sum(T115)", "TUKI = '" & rd.Item("tb1_TUKI") & "' And TCD = " & rd.Item("tb1_TCD") & " And HCD = " & rd.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim T116 = Refer2("高額療養", "sum(T116)", "TUKI = '" & rd.Item("tb1_TUKI") & "' And TCD = " & rd.Item("tb1_TCD") & " And HCD = " & rd.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim T117 = Refer2("高額療養", "sum(T117)", "TUKI = '" & rd.Item("tb1_TUKI") & "' And TCD = " & rd.Item("tb1_TCD") & " And HCD = " & rd.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    ' Group 12 totals are subtracted in A12 to A17 alongside groups 11, 13 and 14,
                    ' and are tested by CHK23 and CHK24.
                    Dim T121 = Refer2("高額療養", "sum(T121)", "TUKI = '" & rd.Item("tb1_TUKI") & "' And TCD = " & rd.Item("tb1_TCD") & " And HCD = " & rd.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim T122 = Refer2("高額療養", "sum(T122)", "TUKI = '" & rd.Item("tb1_TUKI") & "' And TCD = " & rd.Item("tb1_TCD") & " And HCD = " & rd.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim T123 = Refer2("高額療養", "sum(T123)", "TUKI = '" & rd.Item("tb1_TUKI") & "' And TCD = " & rd.Item("tb1_TCD") & " And HCD = " & rd.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim T124 = Refer2("高額療養", "sum(T124)", "TUKI = '" & rd.Item("tb1_TUKI") & "' And TCD = " & rd.Item("tb1_TCD") & " And HCD = " & rd.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim T125 = Refer2("高額療養", "sum(T125)", "TUKI = '" & rd.Item("tb1_TUKI") & "' And TCD = " & rd.Item("tb1_TCD") & " And HCD = " & rd.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim T126 = Refer2("高額療養", "sum(T126)", "TUKI = '" & rd.Item("tb1_TUKI") & "' And TCD = " & rd.Item("tb1_TCD") & " And HCD = " & rd.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim T127 = Refer2("高額療養", "sum(T127)", "TUKI = '" & rd.Item("tb1_TUKI") & "' And TCD = " & rd.Item("tb1_TCD") & " And HCD = " & rd.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    ' Group 13 totals are subtracted in A12 to A17 and tested by CHK25 and CHK26.
                    Dim T131 = Refer2("高額療養", "sum(T131)", "TUKI = '" & rd.Item("tb1_TUKI") & "' And TCD = " & rd.Item("tb1_TCD") & " And HCD = " & rd.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim T132 = Refer2("高額療養", "sum(T132)", "TUKI = '" & rd.Item("tb1_TUKI") & "' And TCD = " & rd.Item("tb1_TCD") & " And HCD = " & rd.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim T133 = Refer2("高額療養", "sum(T133)", "TUKI = '" & rd.Item("tb1_TUKI") & "' And TCD = " & rd.Item("tb1_TCD") & " And HCD = " & rd.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim T134 = Refer2("高額療養", "sum(T134)", "TUKI = '" & rd.Item("tb1_TUKI") & "' And TCD = " & rd.Item("tb1_TCD") & " And HCD = " & rd.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim T135 = Refer2("高額療養", "sum(T135)", "TUKI = '" & rd.Item("tb1_TUKI") & "' And TCD = " & rd.Item("tb1_TCD") & " And HCD = " & rd.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim T136 = Refer2("高額療養", "sum(T136)", "TUKI = '" & rd.Item("tb1_TUKI") & "' And TCD = " & rd.Item("tb1_TCD") & " And HCD = " & rd.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim T137 = Refer2("高額療養", "sum(T137)", "TUKI = '" & rd.Item("tb1_TUKI") & "' And TCD = " & rd.Item("tb1_TCD") & " And HCD = " & rd.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    ' Group 14 totals are subtracted in A12 to A17 and tested by CHK27 and CHK28.
                    ' These are the last detail sums this method gathers.
                    Dim T141 = Refer2("高額療養", "sum(T141)", "TUKI = '" & rd.Item("tb1_TUKI") & "' And TCD = " & rd.Item("tb1_TCD") & " And HCD = " & rd.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim T142 = Refer2("高額療養", "sum(T142)", "TUKI = '" & rd.Item("tb1_TUKI") & "' And TCD = " & rd.Item("tb1_TCD") & " And HCD = " & rd.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim T143 = Refer2("高額療養", "sum(T143)", "TUKI = '" & rd.Item("tb1_TUKI") & "' And TCD = " & rd.Item("tb1_TCD") & " And HCD = " & rd.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim T144 = Refer2("高額療養", "sum(T144)", "TUKI = '" & rd.Item("tb1_TUKI") & "' And TCD = " & rd.Item("tb1_TCD") & " And HCD = " & rd.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim T145 = Refer2("高額療養", "sum(T145)", "TUKI = '" & rd.Item("tb1_TUKI") & "' And TCD = " & rd.Item("tb1_TCD") & " And HCD = " & rd.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim T146 = Refer2("高額療養", "sum(T146)", "TUKI = '" & rd.Item("tb1_TUKI") & "' And TCD = " & rd.Item("tb1_TCD") & " And HCD = " & rd.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim T147 = Refer2("高額療養", "sum(T147)", "TUKI = '" & rd.Item("tb1_TUKI") & "' And TCD = " & rd.Item("tb1_TCD") & " And HCD = " & rd.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")

                    ' T152 to T157 are read from the summary row itself, not summed from detail
                    ' rows. They are the base the balances are taken from. CDec cannot convert
                    ' DBNull, so a null in any of these columns stops the run and goes to the
                    ' Catch below.
                    Dim T152 As Decimal = CDec(rd.Item("tb1_T152"))
                    ' T153 feeds A13, T151 and CHK30.
                    Dim T153 As Decimal = CDec(rd.Item("tb1_T153"))
                    Dim T154 As Decimal = CDec(rd.Item("tb1_T154"))
                    ' T154 and T155 feed A14, A15 and CHK29, and T156 and T157 below feed A16, A17
                    ' and CHK30.
                    Dim T155 As Decimal = CDec(rd.Item("tb1_T155"))
                    Dim T156 As Decimal = CDec(rd.Item("tb1_T156"))
                    Dim T157 As Decimal = CDec(rd.Item("tb1_T157"))

                    ' A12 is the summary row's own T152 minus the detail totals of T112, T122,
                    ' T132 and T142. It is the part of T152 that those four groups do not account
                    ' for. Example: T152 = 1000 with detail totals 30, 50, 100 and 200 gives A12 =
                    ' 1000 - 200 - 100 - 50 - 30 = 620. A13 and A14 to A17 follow the same
                    ' pattern, each taking its own T15x column minus the matching T11x to T14x
                    ' totals.
                    Dim A12 = T152 - T142 - T132 - T122 - T112
                    ' Example: T153 = 700 with detail totals T113 = 100, T123 = 100, T133 = 60 and
                    ' T143 = 40 gives A13 = 700 - 300 = 400, which is the A13 used in the A11
                    ' example.
                    Dim A13 = T153 - T143 - T133 - T123 - T113
                    ' A11 = A12 - A13 keeps the rule that column 1 of a group is column 2 minus
                    ' column 3. Example: A12 = 620 and A13 = 400 give A11 = 220. It must be
                    ' computed after A12 and A13, never from the stored T12 and T13.
                    Dim A11 = A12 - A13
                    ' A14 to A17 are derived the same way as A12 and A13, so that CHK01 and CHK02
                    ' below can test the derived row with the same rules applied to the detail
                    ' groups.
                    Dim A14 = T154 - T144 - T134 - T124 - T114
                    ' Example: T154 = 1500 less detail totals of 600 gives A14 = 900, and T155 =
                    ' 480 less detail totals of 200 gives A15 = 280. These are the values used in
                    ' the CHK01 example.
                    Dim A15 = T155 - T145 - T135 - T125 - T115
                    Dim A16 = T156 - T146 - T136 - T126 - T116
                    ' Example: T156 = 800 less totals of 300 gives A16 = 500, and T157 = 250 less
                    ' totals of 150 gives A17 = 100. Then A16 - A17 = 400 equals A13, so CHK02 is
                    ' blank.
                    Dim A17 = T157 - T147 - T137 - T127 - T117

                    ' The totals, balances and flags of one summary row are written in a single
                    ' UPDATE, so they change together for that row.
                    str = "UPDATE 高額療養 SET "
                    ' Each number reaches the SQL as text made by Visual Basic's string conversion
                    ' of the value, which follows the current culture's number formatting.
                    str = str & " T11 =  " & A11
                    str = str & ",T12 =  " & A12
                    str = str & ",T13 =  " & A13
                    ' T14 to T17 store A14 to A17, the same values that CHK01 and CHK02 test
                    ' against A12 and A13 in this statement.
                    str = str & ",T14 =  " & A14
                    str = str & ",T15 =  " & A15
                    str = str & ",T16 =  " & A16
                    str = str & ",T17 =  " & A17
                    ' T21 to T147 on the summary row are overwritten with the detail totals, so
                    ' any value held there beforehand is replaced.
                    str = str & ",T21 =  " & T21
                    ' The SET entries follow the same order as the Refer2 lines above, one entry
                    ' per sum, so a column added there needs a matching entry here.
                    str = str & ",T22 =  " & T22
                    str = str & ",T23 =  " & T23
                    str = str & ",T24 =  " & T24
                    str = str & ",T25 =  " & T25
                    str = str & ",T26 =  " & T26
                    str = str & ",T27 =  " & T27
                    str = str & ",T31 =  " & T31
                    str = str & ",T32 =  " & T32
                    str = str & ",T33 =  " & T33
                    str = str & ",T34 =  " & T34
                    str = str & ",T35 =  " & T35
                    str = str & ",T36 =  " & T36
                    str = str & ",T37 =  " & T37
                    str = str & ",T41 =  " & T41
                    str = str & ",T42 =  " & T42
                    str = str & ",T43 =  " & T43
                    str = str & ",T44 =  " & T44
                    str = str & ",T45 =  " & T45
                    str = str & ",T46 =  " & T46
                    str = str & ",T47 =  " & T47
                    str = str & ",T51 =  " & T51
                    str = str & ",T52 =  " & T52
                    str = str & ",T53 =  " & T53
                    str = str & ",T54 =  " & T54
                    str = str & ",T55 =  " & T55
                    str = str & ",T56 =  " & T56
                    str = str & ",T57 =  " & T57
                    str = str & ",T61 =  " & T61
                    str = str & ",T62 =  " & T62
                    str = str & ",T63 =  " & T63
                    str = str & ",T64 =  " & T64
                    str = str & ",T65 =  " & T65
                    str = str & ",T66 =  " & T66
                    str = str & ",T67 =  " & T67
                    str = str & ",T71 =  " & T71
                    str = str & ",T72 =  " & T72
                    str = str & ",T73 =  " & T73
                    str = str & ",T74 =  " & T74
                    str = str & ",T75 =  " & T75
                    str = str & ",T76 =  " & T76
                    str = str & ",T77 =  " & T77
                    str = str & ",T81 =  " & T81
                    str = str & ",T82 =  " & T82
                    str = str & ",T83 =  " & T83
                    str = str & ",T84 =  " & T84
                    str = str & ",T85 =  " & T85
                    str = str & ",T86 =  " & T86
                    str = str & ",T87 =  " & T87
                    str = str & ",T91 =  " & T91
                    str = str & ",T92 =  " & T92
                    str = str & ",T93 =  " & T93
                    str = str & ",T94 =  " & T94
                    str = str & ",T95 =  " & T95
                    str = str & ",T96 =  " & T96
                    str = str & ",T97 =  " & T97
                    str = str & ",T101 =  " & T101
                    str = str & ",T102 =  " & T102
                    str = str & ",T103 =  " & T103
                    str = str & ",T104 =  " & T104
                    str = str & ",T105 =  " & T105
                    str = str & ",T106 =  " & T106
                    str = str & ",T107 =  " & T107
                    ' T111 to T147 are written back as raw detail totals, and the A values
                    ' computed from them go only into T11 to T17.
                    str = str & ",T111 =  " & T111
                    str = str & ",T112 =  " & T112
                    str = str & ",T113 =  " & T113
                    str = str & ",T114 =  " & T114
                    str = str & ",T115 =  " & T115
                    str = str & ",T116 =  " & T116
                    str = str & ",T117 =  " & T117
                    str = str & ",T121 =  " & T121
                    str = str & ",T122 =  " & T122
                    str = str & ",T123 =  " & T123
                    str = str & ",T124 =  " & T124
                    str = str & ",T125 =  " & T125
                    str = str & ",T126 =  " & T126
                    str = str & ",T127 =  " & T127
                    str = str & ",T131 =  " & T131
                    str = str & ",T132 =  " & T132
                    str = str & ",T133 =  " & T133
                    str = str & ",T134 =  " & T134
                    str = str & ",T135 =  " & T135
                    str = str & ",T136 =  " & T136
                    str = str & ",T137 =  " & T137
                    str = str & ",T141 =  " & T141
                    str = str & ",T142 =  " & T142
                    str = str & ",T143 =  " & T143
                    str = str & ",T144 =  " & T144
                    str = str & ",T145 =  " & T145
                    str = str & ",T146 =  " & T146
                    str = str & ",T147 =  " & T147

                    ' T151 comes only from the summary row's own T152 and T153, not from detail
                    ' rows. Example: 1000 - 700 = 300. T152 to T157 are not in the SET list, so
                    ' they keep the values just read, and every A value depends on them.
                    str = str & ",T151 =  " & T152 - T153
                    ' CHK01 tests the derived row: A12 must equal A14 - A15, and CHK02 likewise
                    ' tests A13 = A16 - A17. A mismatch stores "×"; a match stores an empty
                    ' string. Example: A14 = 900 and A15 = 280 give 620, which equals A12 = 620,
                    ' so the flag is blank. Every flag is rewritten on each run, so a mismatch
                    ' corrected since the last run loses its mark.
                    str = str & ",CHK01 =  '" & If(A12 - (A14 - A15) <> 0, "×", "") & "'"
                    ' Example: A13 = 400, A16 = 500 and A17 = 100 give 400 - 400 = 0, so a blank
                    ' is stored.
                    str = str & ",CHK02 =  '" & If(A13 - (A16 - A17) <> 0, "×", "") & "'"

                    ' From CHK03 to CHK28 each pair checks one group of detail totals. The first
                    ' flag tests column 2 = column 4 - column 5, and the second tests column 3 =
                    ' column 6 - column 7. Example: T22 = 500, T24 = 800, T25 = 300 reconcile, so
                    ' CHK03 is blank. The check runs on summed totals, so opposite errors in two
                    ' detail rows can cancel out and leave the flag blank.
                    str = str & ",CHK03 =  '" & If(T22 - (T24 - T25) <> 0, "×", "") & "'"
                    ' Example: T23 = 200, T26 = 350 and T27 = 100 give 200 - 250 = -50, which is
                    ' not zero, so "×" is stored.
                    str = str & ",CHK04 =  '" & If(T23 - (T26 - T27) <> 0, "×", "") & "'"

                    ' Group 3 check. Example: T32 = 90, T34 = 150 and T35 = 60 give 90 - 90 = 0,
                    ' so CHK05 is blank.
                    str = str & ",CHK05 =  '" & If(T32 - (T34 - T35) <> 0, "×", "") & "'"
                    str = str & ",CHK06 =  '" & If(T33 - (T36 - T37) <> 0, "×", "") & "'"

                    ' Group 4 check, with the same column pattern as the pair above.
                    str = str & ",CHK07 =  '" & If(T42 - (T44 - T45) <> 0, "×", "") & "'"
                    str = str & ",CHK08 =  '" & If(T43 - (T46 - T47) <> 0, "×", "") & "'"

                    ' Group 5 check. A difference of any size, even a fraction, sets "×", because
                    ' the test is only whether it is zero.
                    str = str & ",CHK09 =  '" & If(T52 - (T54 - T55) <> 0, "×", "") & "'"
                    str = str & ",CHK10 =  '" & If(T53 - (T56 - T57) <> 0, "×", "") & "'"

                    ' Group 6 check, covering columns 2 to 7 of T6x.
                    str = str & ",CHK11 =  '" & If(T62 - (T64 - T65) <> 0, "×", "") & "'"
                    str = str & ",CHK12 =  '" & If(T63 - (T66 - T67) <> 0, "×", "") & "'"

                    ' Group 7 check, covering columns 2 to 7 of T7x.
                    str = str & ",CHK13 =  '" & If(T72 - (T74 - T75) <> 0, "×", "") & "'"
                    str = str & ",CHK14 =  '" & If(T73 - (T76 - T77) <> 0, "×", "") & "'"

                    ' Group 8 check, covering columns 2 to 7 of T8x.
                    str = str & ",CHK15 =  '" & If(T82 - (T84 - T85) <> 0, "×", "") & "'"
                    str = str & ",CHK16 =  '" & If(T83 - (T86 - T87) <> 0, "×", "") & "'"

                    ' Group 9 check, covering columns 2 to 7 of T9x.
                    str = str & ",CHK17 =  '" & If(T92 - (T94 - T95) <> 0, "×", "") & "'"
                    str = str & ",CHK18 =  '" & If(T93 - (T96 - T97) <> 0, "×", "") & "'"

                    ' Group 10 check, covering columns 2 to 7 of T10x.
                    str = str & ",CHK19 =  '" & If(T102 - (T104 - T105) <> 0, "×", "") & "'"
                    str = str & ",CHK20 =  '" & If(T103 - (T106 - T107) <> 0, "×", "") & "'"

                    ' Group 11 check. Its column 2 total T112 is also one of the terms subtracted
                    ' in A12, so a mismatch here can also show up in CHK01.
                    str = str & ",CHK21 =  '" & If(T112 - (T114 - T115) <> 0, "×", "") & "'"
                    str = str & ",CHK22 =  '" & If(T113 - (T116 - T117) <> 0, "×", "") & "'"

                    ' Group 12 check, with columns 2 to 7 of T12x.
                    str = str & ",CHK23 =  '" & If(T122 - (T124 - T125) <> 0, "×", "") & "'"
                    str = str & ",CHK24 =  '" & If(T123 - (T126 - T127) <> 0, "×", "") & "'"

                    ' Group 13 check, with columns 2 to 7 of T13x.
                    str = str & ",CHK25 =  '" & If(T132 - (T134 - T135) <> 0, "×", "") & "'"
                    str = str & ",CHK26 =  '" & If(T133 - (T136 - T137) <> 0, "×", "") & "'"

                    ' Group 14 check, the last of the detail group pairs.
                    str = str & ",CHK27 =  '" & If(T142 - (T144 - T145) <> 0, "×", "") & "'"
                    str = str & ",CHK28 =  '" & If(T143 - (T146 - T147) <> 0, "×", "") & "'"

                    ' CHK29 and CHK30 apply the same rules to the summary row's own T152 to T157.
                    ' These columns are never summed from the detail rows.
                    str = str & ",CHK29 =  '" & If(T152 - (T154 - T155) <> 0, "×", "") & "'"
                    ' By algebra, A12 - (A14 - A15) equals the CHK29 difference minus the summed
                    ' CHK21, CHK23, CHK25 and CHK27 differences, and the same holds for CHK02
                    ' against CHK30 and the even-numbered flags from CHK22 to CHK28. Example: T152
                    ' = 1000, T154 = 1500, T155 = 480 give a CHK29 difference of -20 and "×". If
                    ' groups 11 to 14 together also differ by -20, CHK01 stays blank.
                    str = str & ",CHK30 =  '" & If(T153 - (T156 - T157) <> 0, "×", "") & "'"

                    ' The update is keyed by PKSEQ, so only the summary row just read is changed.
                    ' Detail rows are read but never written.
                    str += " where PKSEQ = " & rd.Item("tb1_PKSEQ") & ";"
                    ' A failure in this statement goes to the Catch and ends the loop, so summary
                    ' rows later in the reader are not processed in this call, and rows already
                    ' updated in earlier passes are not revisited by this method.
                    _database.ExecuteSql(str)

                Loop
            End If
            ' bRET is set only after every summary row has been updated. Any failure before this
            ' point goes to the Catch and is rethrown, so callers see True or an exception.
            bRET = True
        Catch ex As Exception
            ' The step name is prefixed to the message, and the original exception is kept as the
            ' inner exception so the underlying error stays reachable.
            Throw New Exception("高額療養全更 " & ex.Message, ex)
        Finally
            ' The reader is released on success and on failure alike. It can still be Nothing if
            ' the query call itself failed.
            If rd IsNot Nothing Then
                ' Disposing the reader closes it, so the result set from the select is released
                ' before the method returns or rethrows.
                rd.Dispose()
            End If
        End Try
        Return bRET
    End Function
#End Region
End Class
