Option Explicit On

Imports System.Data.Odbc

Partial Public Class ClsKousin月年

    ''' <summary>
    ''' Recalculates every summary row (DIV = 0) of 高介合算 for this instance's YearMonth,
    ''' PrefectureCode and InsurerNumber. T21 to T147 are replaced by totals of the breakdown
    ''' rows. T11 to T17 and T151 are derived, and CHK01 to CHK30 are rewritten. The result is
    ''' True when the loop finishes; any failure is rethrown from the Catch, so a caller never
    ''' receives False. Finding no summary rows is not an error: nothing is written and the
    ''' result is still True.
    ''' </summary>
    Public Function 高介合算全更() As Boolean

        ' The reader is declared before the Try and starts as Nothing so that the Finally block
        ' can test it on every path. It stays open through the whole loop, while Refer2 and
        ' ExecuteSql issue further commands for each row it returns.
        Dim reader As OdbcDataReader = Nothing

        高介合算全更 = False

        ' Reads only the summary rows. The breakdown rows are reached later through Refer2,
        ' one column total at a time, keyed on the TUKI, TCD and HCD read here.
        Dim strSQL As String = "select "
        ' Each column gets a tb1_ alias, and the loop looks values up by that alias text, so
        ' renaming an alias here means renaming the matching reader lookup as well. PKSEQ is the
        ' only value used to target the UPDATE, so it must identify exactly the summary row being
        ' read.
        strSQL += " tb1.PKSEQ as tb1_PKSEQ"
        ' T11 to T17 are recomputed from group-15 inputs and breakdown totals and then
        ' overwritten, so the values stored in them before the run have no effect on what is
        ' written.
        strSQL += ",tb1.T11 as tb1_T11"
        strSQL += ",tb1.T12 as tb1_T12"
        strSQL += ",tb1.T13 as tb1_T13"
        strSQL += ",tb1.T14 as tb1_T14"
        strSQL += ",tb1.T15 as tb1_T15"
        strSQL += ",tb1.T16 as tb1_T16"
        strSQL += ",tb1.T17 as tb1_T17"
        ' The columns follow a Tgp pattern: g is a group from 1 to 15 and p a position from 1 to
        ' 7. Every stored T21 to T147 value is replaced outright by a fresh breakdown total, never
        ' adjusted.
        strSQL += ",tb1.T21 as tb1_T21"
        ' TUKI, TCD and HCD are read back from each summary row and pasted into every Refer2
        ' condition. The WHERE clause below has already tied them to YearMonth, PrefectureCode and
        ' InsurerNumber.
        strSQL += ",tb1.TUKI as tb1_TUKI"
        strSQL += ",tb1.TCD as tb1_TCD"
        strSQL += ",tb1.HCD as tb1_HCD"
        ' T22 and T23 are the figures the group-2 checks test. CHK03 sets position 2 against
        ' position 4 minus position 5, and CHK04 sets position 3 against position 6 minus position
        ' 7.
        strSQL += ",tb1.T22 as tb1_T22"
        strSQL += ",tb1.T23 as tb1_T23"
        strSQL += ",tb1.T24 as tb1_T24"
        strSQL += ",tb1.T25 as tb1_T25"
        strSQL += ",tb1.T26 as tb1_T26"
        strSQL += ",tb1.T27 as tb1_T27"
        strSQL += ",tb1.T31 as tb1_T31"
        strSQL += ",tb1.T32 as tb1_T32"
        strSQL += ",tb1.T33 as tb1_T33"
        strSQL += ",tb1.T34 as tb1_T34"
        strSQL += ",tb1.T35 as tb1_T35"
        strSQL += ",tb1.T36 as tb1_T36"
        strSQL += ",tb1.T37 as tb1_T37"
        strSQL += ",tb1.T41 as tb1_T41"
        strSQL += ",tb1.T42 as tb1_T42"
        strSQL += ",tb1.T43 as tb1_T43"
        strSQL += ",tb1.T44 as tb1_T44"
        strSQL += ",tb1.T45 as tb1_T45"
        strSQL += ",tb1.T46 as tb1_T46"
        strSQL += ",tb1.T47 as tb1_T47"
        strSQL += ",tb1.T51 as tb1_T51"
        strSQL += ",tb1.T52 as tb1_T52"
        strSQL += ",tb1.T53 as tb1_T53"
        strSQL += ",tb1.T54 as tb1_T54"
        strSQL += ",tb1.T55 as tb1_T55"
        strSQL += ",tb1.T56 as tb1_T56"
        strSQL += ",tb1.T57 as tb1_T57"
        ' Groups 2 to 14 all follow the same path of sum, write back and check. They differ only
        ' in the flag pair they feed, which for group 7 here is CHK11 and CHK12.
        strSQL += ",tb1.T61 as tb1_T61"
        strSQL += ",tb1.T62 as tb1_T62"
        strSQL += ",tb1.T63 as tb1_T63"
        strSQL += ",tb1.T64 as tb1_T64"
        strSQL += ",tb1.T65 as tb1_T65"
        strSQL += ",tb1.T66 as tb1_T66"
        strSQL += ",tb1.T67 as tb1_T67"
        strSQL += ",tb1.T71 as tb1_T71"
        strSQL += ",tb1.T72 as tb1_T72"
        strSQL += ",tb1.T73 as tb1_T73"
        strSQL += ",tb1.T74 as tb1_T74"
        strSQL += ",tb1.T75 as tb1_T75"
        strSQL += ",tb1.T76 as tb1_T76"
        strSQL += ",tb1.T77 as tb1_T77"
        strSQL += ",tb1.T81 as tb1_T81"
        strSQL += ",tb1.T82 as tb1_T82"
        strSQL += ",tb1.T83 as tb1_T83"
        strSQL += ",tb1.T84 as tb1_T84"
        strSQL += ",tb1.T85 as tb1_T85"
        strSQL += ",tb1.T86 as tb1_T86"
        strSQL += ",tb1.T87 as tb1_T87"
        strSQL += ",tb1.T91 as tb1_T91"
        strSQL += ",tb1.T92 as tb1_T92"
        strSQL += ",tb1.T93 as tb1_T93"
        strSQL += ",tb1.T94 as tb1_T94"
        strSQL += ",tb1.T95 as tb1_T95"
        strSQL += ",tb1.T96 as tb1_T96"
        strSQL += ",tb1.T97 as tb1_T97"
        strSQL += ",tb1.T101 as tb1_T101"
        strSQL += ",tb1.T102 as tb1_T102"
        strSQL += ",tb1.T103 as tb1_T103"
        strSQL += ",tb1.T104 as tb1_T104"
        strSQL += ",tb1.T105 as tb1_T105"
        strSQL += ",tb1.T106 as tb1_T106"
        strSQL += ",tb1.T107 as tb1_T107"
        ' Group 11, together with groups 12 to 14, is subtracted from group 15 to form T12 to T17.
        ' A change in these breakdown rows therefore moves both their own totals and the derived
        ' remainders.
        strSQL += ",tb1.T111 as tb1_T111"
        strSQL += ",tb1.T112 as tb1_T112"
        strSQL += ",tb1.T113 as tb1_T113"
        strSQL += ",tb1.T114 as tb1_T114"
        strSQL += ",tb1.T115 as tb1_T115"
        strSQL += ",tb1.T116 as tb1_T116"
        strSQL += ",tb1.T117 as tb1_T117"
        ' Group 12 positions 2 to 7 are also subtracted into T12 to T17, and they are checked
        ' within the group by CHK23 and CHK24.
        strSQL += ",tb1.T121 as tb1_T121"
        strSQL += ",tb1.T122 as tb1_T122"
        strSQL += ",tb1.T123 as tb1_T123"
        strSQL += ",tb1.T124 as tb1_T124"
        strSQL += ",tb1.T125 as tb1_T125"
        strSQL += ",tb1.T126 as tb1_T126"
        strSQL += ",tb1.T127 as tb1_T127"
        strSQL += ",tb1.T131 as tb1_T131"
        strSQL += ",tb1.T132 as tb1_T132"
        strSQL += ",tb1.T133 as tb1_T133"
        strSQL += ",tb1.T134 as tb1_T134"
        strSQL += ",tb1.T135 as tb1_T135"
        strSQL += ",tb1.T136 as tb1_T136"
        strSQL += ",tb1.T137 as tb1_T137"
        strSQL += ",tb1.T141 as tb1_T141"
        strSQL += ",tb1.T142 as tb1_T142"
        strSQL += ",tb1.T143 as tb1_T143"
        strSQL += ",tb1.T144 as tb1_T144"
        strSQL += ",tb1.T145 as tb1_T145"
        strSQL += ",tb1.T146 as tb1_T146"
        strSQL += ",tb1.T147 as tb1_T147"
        ' Group 15 is the only block whose positions come from the summary row itself. T151 is
        ' overwritten from T152 and T153, while T152 to T157 are read with CType and left as
        ' stored.
        strSQL += ",tb1.T151 as tb1_T151"
        ' T152 is read with CType inside the loop. A NULL here stops the whole run, so this column
        ' must hold a number on every summary row the filter matches.
        strSQL += ",tb1.T152 as tb1_T152"
        strSQL += ",tb1.T153 as tb1_T153"
        strSQL += ",tb1.T154 as tb1_T154"
        strSQL += ",tb1.T155 as tb1_T155"
        strSQL += ",tb1.T156 as tb1_T156"
        strSQL += ",tb1.T157 as tb1_T157"
        ' The stored contents of the thirty flags do not influence anything the method computes.
        ' Each flag is rebuilt from the new figures, so an old mark never survives a run by
        ' itself.
        strSQL += ",tb1.CHK01 as tb1_CHK01"
        strSQL += ",tb1.CHK02 as tb1_CHK02"
        strSQL += ",tb1.CHK03 as tb1_CHK03"
        strSQL += ",tb1.CHK04 as tb1_CHK04"
        strSQL += ",tb1.CHK05 as tb1_CHK05"
        strSQL += ",tb1.CHK06 as tb1_CHK06"
        strSQL += ",tb1.CHK07 as tb1_CHK07"
        strSQL += ",tb1.CHK08 as tb1_CHK08"
        strSQL += ",tb1.CHK09 as tb1_CHK09"
        strSQL += ",tb1.CHK10 as tb1_CHK10"
        strSQL += ",tb1.CHK11 as tb1_CHK11"
        strSQL += ",tb1.CHK12 as tb1_CHK12"
        strSQL += ",tb1.CHK13 as tb1_CHK13"
        strSQL += ",tb1.CHK14 as tb1_CHK14"
        strSQL += ",tb1.CHK15 as tb1_CHK15"
        strSQL += ",tb1.CHK16 as tb1_CHK16"
        strSQL += ",tb1.CHK17 as tb1_CHK17"
        strSQL += ",tb1.CHK18 as tb1_CHK18"
        strSQL += ",tb1.CHK19 as tb1_CHK19"
        strSQL += ",tb1.CHK20 as tb1_CHK20"
        strSQL += ",tb1.CHK21 as tb1_CHK21"
        strSQL += ",tb1.CHK22 as tb1_CHK22"
        strSQL += ",tb1.CHK23 as tb1_CHK23"
        strSQL += ",tb1.CHK24 as tb1_CHK24"
        strSQL += ",tb1.CHK25 as tb1_CHK25"
        strSQL += ",tb1.CHK26 as tb1_CHK26"
        strSQL += ",tb1.CHK27 as tb1_CHK27"
        strSQL += ",tb1.CHK28 as tb1_CHK28"
        strSQL += ",tb1.CHK29 as tb1_CHK29"
        strSQL += ",tb1.CHK30 as tb1_CHK30"
        ' The alias tb1 is what the column prefixes above refer to. The UPDATE inside the loop
        ' names the table without an alias.
        strSQL += " from 高介合算 as tb1"
        ' YearMonth is quoted with any embedded single quote doubled. PrefectureCode and
        ' InsurerNumber are inserted as bare numbers, so TCD and HCD are compared numerically.
        ' DIV = 0 selects only the summary rows. Rows with DIV 1 to 4 are read for their
        ' totals and never updated by this method.
        strSQL += " where tb1.TUKI = '" & Replace(CStr(Me.YearMonth), "'", "''") & "' and tb1.TCD = " & Me.PrefectureCode.ToString() & " and tb1.HCD = " & Me.InsurerNumber.ToString() & " and tb1.DIV = 0"
        ' The statement is closed with a semicolon. The UPDATE built inside the loop ends with the
        ' same terminator.
        strSQL += ";"

        ' Everything from the query to the last UPDATE sits inside this block. An exception from
        ' ExecuteSql2, Refer2, a conversion, a Decimal overflow or ExecuteSql therefore reaches
        ' the Catch and ends the run at that row.
        Try
            ' ExecuteSql2 returns a forward-only OdbcDataReader over the summary rows. It is
            ' consumed row by row in the loop and released only in Finally.
            reader = _database.ExecuteSql2(strSQL)

            ' An empty result skips the loop and falls through to setting the result to True. The
            ' return value therefore does not tell a caller whether any row was updated.
            If reader.HasRows = True Then

                ' Each summary row is recalculated and written before the next one is read.
                ' This method opens no transaction of its own, so a failure partway through
                ' leaves the rows already written in their new state unless the caller's
                ' database handling undoes them.
                While reader.Read()

                    ' Breakdown rows are matched on this summary row's own TUKI, TCD and HCD
                    ' and on DIV 1 through 4. DIV 0 is left out so a summary row's previously
                    ' stored totals never feed back into themselves. Because of that, running
                    ' the method twice on unchanged breakdown rows writes the same figures.
                    ' Each column is a separate aggregate query: 13 groups of 7 columns means
                    ' 91 queries per summary row.
                    Dim decT21 As Decimal = Me.Refer2("高介合算", "sum(T21)", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    ' The Refer2 calls differ only in the column named inside sum(); the table and
                    ' the condition string are built the same way in each. A change to the
                    ' matching rule must be made identically in all 91 calls, or the totals will
                    ' come from different row sets.
                    Dim decT22 As Decimal = Me.Refer2("高介合算", "sum(T22)", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim decT23 As Decimal = Me.Refer2("高介合算", "sum(T23)", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim decT24 As Decimal = Me.Refer2("高介合算", "sum(T24)", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim decT25 As Decimal = Me.Refer2("高介合算", "sum(T25)", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim decT26 As Decimal = Me.Refer2("高介合算", "sum(T26)", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim decT27 As Decimal = Me.Refer2("高介合算", "sum(T27)", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    ' Group 3 totals, like those of groups 4 to 10 that follow, are written back
                    ' and checked only against each other within their group. None of them enters
                    ' T11 to T17.
                    Dim decT31 As Decimal = Me.Refer2("高介合算", "sum(T31)", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim decT32 As Decimal = Me.Refer2("高介合算", "sum(T32)", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim decT33 As Decimal = Me.Refer2("高介合算", "sum(T33)", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim decT34 As Decimal = Me.Refer2("高介合算", "sum(T34)", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim decT35 As Decimal = Me.Refer2("高介合算", "sum(T35)", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim decT36 As Decimal = Me.Refer2("高介合算", "sum(T36)", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim decT37 As Decimal = Me.Refer2("高介合算", "sum(T37)", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    ' Position 1 of a group, such as T41 here, is summed and written back but
                    ' takes part in no check flag. Only positions 2 to 7 are compared.
                    Dim decT41 As Decimal = Me.Refer2("高介合算", "sum(T41)", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim decT42 As Decimal = Me.Refer2("高介合算", "sum(T42)", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim decT43 As Decimal = Me.Refer2("高介合算", "sum(T43)", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim decT44 As Decimal = Me.Refer2("高介合算", "sum(T44)", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim decT45 As Decimal = Me.Refer2("高介合算", "sum(T45)", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim decT46 As Decimal = Me.Refer2("高介合算", "sum(T46)", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim decT47 As Decimal = Me.Refer2("高介合算", "sum(T47)", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim decT51 As Decimal = Me.Refer2("高介合算", "sum(T51)", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim decT52 As Decimal = Me.Refer2("高介合算", "sum(T52)", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim decT53 As Decimal = Me.Refer2("高介合算", "sum(T53)", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim decT54 As Decimal = Me.Refer2("高介合算", "sum(T54)", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim decT55 As Decimal = Me.Refer2("高介合算", "sum(T55)", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim decT56 As Decimal = Me.Refer2("高介合算", "sum(T56)", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim decT57 As Decimal = Me.Refer2("高介合算", "sum(T57)", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    ' These group-7 totals feed CHK11, which compares T62 with T64 minus T65, and
                    ' CHK12, which compares T63 with T66 minus T67.
                    Dim decT61 As Decimal = Me.Refer2("高介合算", "sum(T61)", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim decT62 As Decimal = Me.Refer2("高介合算", "sum(T62)", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim decT63 As Decimal = Me.Refer2("高介合算", "sum(T63)", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim decT64 As Decimal = Me.Refer2("高介合算", "sum(T64)", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim decT65 As Decimal = Me.Refer2("高介合算", "sum(T65)", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim decT66 As Decimal = Me.Refer2("高介合算", "sum(T66)", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim decT67 As Decimal = Me.Refer2("高介合算", "sum(T67)", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim decT71 As Decimal = Me.Refer2("高介合算", "sum(T71)", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim decT72 As Decimal = Me.Refer2("高介合算", "sum(T72)", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim decT73 As Decimal = Me.Refer2("高介合算", "sum(T73)", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim decT74 As Decimal = Me.Refer2("高介合算", "sum(T74)", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim decT75 As Decimal = Me.Refer2("高介合算", "sum(T75)", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim decT76 As Decimal = Me.Refer2("高介合算", "sum(T76)", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim decT77 As Decimal = Me.Refer2("高介合算", "sum(T77)", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim decT81 As Decimal = Me.Refer2("高介合算", "sum(T81)", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim decT82 As Decimal = Me.Refer2("高介合算", "sum(T82)", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim decT83 As Decimal = Me.Refer2("高介合算", "sum(T83)", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim decT84 As Decimal = Me.Refer2("高介合算", "sum(T84)", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim decT85 As Decimal = Me.Refer2("高介合算", "sum(T85)", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim decT86 As Decimal = Me.Refer2("高介合算", "sum(T86)", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim decT87 As Decimal = Me.Refer2("高介合算", "sum(T87)", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim decT91 As Decimal = Me.Refer2("高介合算", "sum(T91)", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim decT92 As Decimal = Me.Refer2("高介合算", "sum(T92)", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim decT93 As Decimal = Me.Refer2("高介合算", "sum(T93)", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim decT94 As Decimal = Me.Refer2("高介合算", "sum(T94)", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim decT95 As Decimal = Me.Refer2("高介合算", "sum(T95)", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim decT96 As Decimal = Me.Refer2("高介合算", "sum(T96)", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim decT97 As Decimal = Me.Refer2("高介合算", "sum(T97)", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    ' Group 10 is the last block that feeds only its own two flags, CHK19 and
                    ' CHK20. From group 11 on, the totals also enter the remainders T12 to T17.
                    Dim decT101 As Decimal = Me.Refer2("高介合算", "sum(T101)", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim decT102 As Decimal = Me.Refer2("高介合算", "sum(T102)", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim decT103 As Decimal = Me.Refer2("高介合算", "sum(T103)", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim decT104 As Decimal = Me.Refer2("高介合算", "sum(T104)", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim decT105 As Decimal = Me.Refer2("高介合算", "sum(T105)", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim decT106 As Decimal = Me.Refer2("高介合算", "sum(T106)", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim decT107 As Decimal = Me.Refer2("高介合算", "sum(T107)", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    ' Groups 11 to 14 are used twice: they are written back as totals, and they
                    ' are subtracted from the group-15 inputs. Each of these sums must therefore
                    ' be fetched before the remainders are computed.
                    Dim decT111 As Decimal = Me.Refer2("高介合算", "sum(T111)", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim decT112 As Decimal = Me.Refer2("高介合算", "sum(T112)", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim decT113 As Decimal = Me.Refer2("高介合算", "sum(T113)", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim decT114 As Decimal = Me.Refer2("高介合算", "sum(T114)", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim decT115 As Decimal = Me.Refer2("高介合算", "sum(T115)", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim decT116 As Decimal = Me.Refer2("高介合算", "sum(T116)", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim decT117 As Decimal = Me.Refer2("高介合算", "sum(T117)", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim decT121 As Decimal = Me.Refer2("高介合算", "sum(T121)", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim decT122 As Decimal = Me.Refer2("高介合算", "sum(T122)", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim decT123 As Decimal = Me.Refer2("高介合算", "sum(T123)", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim decT124 As Decimal = Me.Refer2("高介合算", "sum(T124)", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim decT125 As Decimal = Me.Refer2("高介合算", "sum(T125)", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim decT126 As Decimal = Me.Refer2("高介合算", "sum(T126)", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim decT127 As Decimal = Me.Refer2("高介合算", "sum(T127)", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim decT131 As Decimal = Me.Refer2("高介合算", "sum(T131)", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim decT132 As Decimal = Me.Refer2("高介合算", "sum(T132)", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim decT133 As Decimal = Me.Refer2("高介合算", "sum(T133)", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim decT134 As Decimal = Me.Refer2("高介合算", "sum(T134)", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim decT135 As Decimal = Me.Refer2("高介合算", "sum(T135)", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim decT136 As Decimal = Me.Refer2("高介合算", "sum(T136)", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim decT137 As Decimal = Me.Refer2("高介合算", "sum(T137)", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    ' Group 14 is the last breakdown block. There is no Refer2 call for group 15,
                    ' whose figures come from the summary row instead.
                    Dim decT141 As Decimal = Me.Refer2("高介合算", "sum(T141)", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim decT142 As Decimal = Me.Refer2("高介合算", "sum(T142)", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim decT143 As Decimal = Me.Refer2("高介合算", "sum(T143)", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim decT144 As Decimal = Me.Refer2("高介合算", "sum(T144)", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim decT145 As Decimal = Me.Refer2("高介合算", "sum(T145)", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim decT146 As Decimal = Me.Refer2("高介合算", "sum(T146)", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    ' After this call all 91 totals are held in locals. Nothing is written until
                    ' every total and remainder for this summary row exists, so a failed Refer2
                    ' leaves the row untouched.
                    Dim decT147 As Decimal = Me.Refer2("高介合算", "sum(T147)", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")

                    ' T152 to T157 are taken from the summary row itself, not summed from
                    ' breakdown rows, and the UPDATE below never writes them. They are the
                    ' fixed inputs the remainders are derived from. A NULL in any of them
                    ' makes CType throw, because DBNull cannot convert to Decimal, and the
                    ' whole run ends through the Catch.
                    Dim decT152 As Decimal = CType(reader("tb1_T152"), Decimal)
                    ' Each value is converted separately, so the first NULL among T152 to T157
                    ' stops the run before any remainder or UPDATE for this row is built. Rows
                    ' processed earlier in the loop stay as already written.
                    Dim decT153 As Decimal = CType(reader("tb1_T153"), Decimal)
                    Dim decT154 As Decimal = CType(reader("tb1_T154"), Decimal)
                    Dim decT155 As Decimal = CType(reader("tb1_T155"), Decimal)
                    Dim decT156 As Decimal = CType(reader("tb1_T156"), Decimal)
                    ' T156 and T157 each enter two places: T16 and T17 respectively, and the CHK30
                    ' comparison on the stored row.
                    Dim decT157 As Decimal = CType(reader("tb1_T157"), Decimal)

                    ' Each of T12 to T17 is this summary row's own group-15 figure less the
                    ' breakdown totals of groups 11 through 14 in the same position. Groups 2
                    ' through 10 do not enter these remainders. Example: T152 = 1000, T142 =
                    ' 100, T132 = 200, T122 = 50, T112 = 150 gives T12 = 500. All the Refer2
                    ' totals above must be fetched before this point.
                    Dim decT12 As Decimal = decT152 - decT142 - decT132 - decT122 - decT112
                    ' Worked numbers: T153 = 800, T143 = 100, T133 = 50, T123 = 0 and T113 = 350
                    ' give T13 = 300. A negative result is written as it is, because nothing
                    ' clamps it at zero.
                    Dim decT13 As Decimal = decT153 - decT143 - decT133 - decT123 - decT113
                    ' T11 is the difference of the two derived remainders and must stay after
                    ' them. For example, T12 = 500 and T13 = 300 give T11 = 200.
                    Dim decT11 As Decimal = decT12 - decT13
                    ' T14 takes position 4 from groups 11 to 15. For example, T154 = 1300, T144 =
                    ' 100, T134 = 200, T124 = 50 and T114 = 150 give T14 = 800.
                    Dim decT14 As Decimal = decT154 - decT144 - decT134 - decT124 - decT114
                    ' For example, T155 = 300 with all four position-5 totals at 0 gives T15 =
                    ' 300. With T12 = 500 and T14 = 800 from the earlier examples, CHK01 compares
                    ' 500 with 800 minus 300 and stays empty.
                    Dim decT15 As Decimal = decT155 - decT145 - decT135 - decT125 - decT115
                    ' T16 and T17 feed CHK02 in the same way that T14 and T15 feed CHK01.
                    Dim decT16 As Decimal = decT156 - decT146 - decT136 - decT126 - decT116
                    ' The subtractions use Decimal arithmetic. A result outside the Decimal range
                    ' raises an OverflowException that the Catch wraps; any result within range is
                    ' exact.
                    Dim decT17 As Decimal = decT157 - decT147 - decT137 - decT127 - decT117

                    ' Overwrites every summed and derived column of this summary row plus all
                    ' check flags. T152 to T157 are not in the list and keep their stored
                    ' values.
                    strSQL = "UPDATE 高介合算 SET "
                    ' Each value is appended with the & operator, which turns the Decimal into its
                    ' default string form. The SET list starts with the derived T11 to T17 and
                    ' then lists the group totals in the order they were fetched.
                    strSQL += " T11 =  " & decT11
                    strSQL += ",T12 =  " & decT12
                    strSQL += ",T13 =  " & decT13
                    strSQL += ",T14 =  " & decT14
                    strSQL += ",T15 =  " & decT15
                    strSQL += ",T16 =  " & decT16
                    strSQL += ",T17 =  " & decT17
                    ' From T21 onward each column receives exactly the total summed for the same
                    ' column name. The summary row thus mirrors the breakdown rows' sums position
                    ' by position.
                    strSQL += ",T21 =  " & decT21
                    strSQL += ",T22 =  " & decT22
                    strSQL += ",T23 =  " & decT23
                    strSQL += ",T24 =  " & decT24
                    strSQL += ",T25 =  " & decT25
                    strSQL += ",T26 =  " & decT26
                    strSQL += ",T27 =  " & decT27
                    strSQL += ",T31 =  " & decT31
                    strSQL += ",T32 =  " & decT32
                    strSQL += ",T33 =  " & decT33
                    strSQL += ",T34 =  " & decT34
                    strSQL += ",T35 =  " & decT35
                    strSQL += ",T36 =  " & decT36
                    strSQL += ",T37 =  " & decT37
                    strSQL += ",T41 =  " & decT41
                    strSQL += ",T42 =  " & decT42
                    strSQL += ",T43 =  " & decT43
                    strSQL += ",T44 =  " & decT44
                    strSQL += ",T45 =  " & decT45
                    strSQL += ",T46 =  " & decT46
                    strSQL += ",T47 =  " & decT47
                    strSQL += ",T51 =  " & decT51
                    strSQL += ",T52 =  " & decT52
                    strSQL += ",T53 =  " & decT53
                    strSQL += ",T54 =  " & decT54
                    strSQL += ",T55 =  " & decT55
                    strSQL += ",T56 =  " & decT56
                    strSQL += ",T57 =  " & decT57
                    strSQL += ",T61 =  " & decT61
                    strSQL += ",T62 =  " & decT62
                    strSQL += ",T63 =  " & decT63
                    strSQL += ",T64 =  " & decT64
                    strSQL += ",T65 =  " & decT65
                    strSQL += ",T66 =  " & decT66
                    strSQL += ",T67 =  " & decT67
                    strSQL += ",T71 =  " & decT71
                    strSQL += ",T72 =  " & decT72
                    strSQL += ",T73 =  " & decT73
                    strSQL += ",T74 =  " & decT74
                    strSQL += ",T75 =  " & decT75
                    strSQL += ",T76 =  " & decT76
                    strSQL += ",T77 =  " & decT77
                    strSQL += ",T81 =  " & decT81
                    strSQL += ",T82 =  " & decT82
                    strSQL += ",T83 =  " & decT83
                    strSQL += ",T84 =  " & decT84
                    strSQL += ",T85 =  " & decT85
                    strSQL += ",T86 =  " & decT86
                    strSQL += ",T87 =  " & decT87
                    strSQL += ",T91 =  " & decT91
                    strSQL += ",T92 =  " & decT92
                    strSQL += ",T93 =  " & decT93
                    strSQL += ",T94 =  " & decT94
                    strSQL += ",T95 =  " & decT95
                    strSQL += ",T96 =  " & decT96
                    strSQL += ",T97 =  " & decT97
                    strSQL += ",T101 =  " & decT101
                    strSQL += ",T102 =  " & decT102
                    strSQL += ",T103 =  " & decT103
                    strSQL += ",T104 =  " & decT104
                    strSQL += ",T105 =  " & decT105
                    strSQL += ",T106 =  " & decT106
                    strSQL += ",T107 =  " & decT107
                    ' Group 11 totals are written here as well as subtracted into T12 to T17. The
                    ' written totals and the remainders therefore always come from the same
                    ' fetched values.
                    strSQL += ",T111 =  " & decT111
                    strSQL += ",T112 =  " & decT112
                    strSQL += ",T113 =  " & decT113
                    strSQL += ",T114 =  " & decT114
                    strSQL += ",T115 =  " & decT115
                    strSQL += ",T116 =  " & decT116
                    strSQL += ",T117 =  " & decT117
                    strSQL += ",T121 =  " & decT121
                    strSQL += ",T122 =  " & decT122
                    strSQL += ",T123 =  " & decT123
                    strSQL += ",T124 =  " & decT124
                    strSQL += ",T125 =  " & decT125
                    strSQL += ",T126 =  " & decT126
                    strSQL += ",T127 =  " & decT127
                    strSQL += ",T131 =  " & decT131
                    strSQL += ",T132 =  " & decT132
                    strSQL += ",T133 =  " & decT133
                    strSQL += ",T134 =  " & decT134
                    strSQL += ",T135 =  " & decT135
                    strSQL += ",T136 =  " & decT136
                    strSQL += ",T137 =  " & decT137
                    strSQL += ",T141 =  " & decT141
                    strSQL += ",T142 =  " & decT142
                    strSQL += ",T143 =  " & decT143
                    strSQL += ",T144 =  " & decT144
                    strSQL += ",T145 =  " & decT145
                    strSQL += ",T146 =  " & decT146
                    ' T147 closes the totals. The next assignment, T151, is the only group-15
                    ' column this UPDATE writes.
                    strSQL += ",T147 =  " & decT147
                    ' T151 comes from this row's own T152 and T153, not from a breakdown
                    ' total, the same way T11 comes from T12 and T13. For example, 1000 and
                    ' 400 give 600.
                    strSQL += ",T151 =  " & (decT152 - decT153)
                    ' Each flag gets "×" when its figure pair does not reconcile and an empty
                    ' string when it does. All thirty flags are rewritten on every run, so a
                    ' pair that now reconciles loses its mark. CHK(2n-1) tests group n as Tn2
                    ' = Tn4 - Tn5, and CHK(2n) tests Tn3 = Tn6 - Tn7. For example, T22 = 100,
                    ' T24 = 150, T25 = 50 leaves 0 and CHK03 is empty; with T25 = 40 the
                    ' residue is 10 and CHK03 gets "×". CHK01 and CHK02 are not independent.
                    ' T12, T14 and T15 each subtract the same group 11 to 14 totals, so
                    ' CHK01's residue equals CHK29's residue minus the residues of CHK21,
                    ' CHK23, CHK25 and CHK27. CHK02 likewise equals CHK30 minus CHK22, CHK24,
                    ' CHK26 and CHK28.
                    strSQL += ",CHK01 =  '" & If(decT12 - (decT14 - decT15) <> 0, "×", "") & "'"
                    ' CHK02 uses the derived remainders. T13 = 300, T16 = 500 and T17 = 200 leave
                    ' 0, so the flag is empty; T17 = 150 leaves 50 and writes "×".
                    strSQL += ",CHK02 =  '" & If(decT13 - (decT16 - decT17) <> 0, "×", "") & "'"
                    ' The comparison is exact Decimal arithmetic, so any residue, even 0.01, sets
                    ' the flag; there is no tolerance band. When all three figures of a pair are
                    ' 0, the residue is 0 and the flag is empty.
                    strSQL += ",CHK03 =  '" & If(decT22 - (decT24 - decT25) <> 0, "×", "") & "'"
                    strSQL += ",CHK04 =  '" & If(decT23 - (decT26 - decT27) <> 0, "×", "") & "'"
                    strSQL += ",CHK05 =  '" & If(decT32 - (decT34 - decT35) <> 0, "×", "") & "'"
                    strSQL += ",CHK06 =  '" & If(decT33 - (decT36 - decT37) <> 0, "×", "") & "'"
                    strSQL += ",CHK07 =  '" & If(decT42 - (decT44 - decT45) <> 0, "×", "") & "'"
                    strSQL += ",CHK08 =  '" & If(decT43 - (decT46 - decT47) <> 0, "×", "") & "'"
                    strSQL += ",CHK09 =  '" & If(decT52 - (decT54 - decT55) <> 0, "×", "") & "'"
                    strSQL += ",CHK10 =  '" & If(decT53 - (decT56 - decT57) <> 0, "×", "") & "'"
                    strSQL += ",CHK11 =  '" & If(decT62 - (decT64 - decT65) <> 0, "×", "") & "'"
                    strSQL += ",CHK12 =  '" & If(decT63 - (decT66 - decT67) <> 0, "×", "") & "'"
                    strSQL += ",CHK13 =  '" & If(decT72 - (decT74 - decT75) <> 0, "×", "") & "'"
                    strSQL += ",CHK14 =  '" & If(decT73 - (decT76 - decT77) <> 0, "×", "") & "'"
                    strSQL += ",CHK15 =  '" & If(decT82 - (decT84 - decT85) <> 0, "×", "") & "'"
                    strSQL += ",CHK16 =  '" & If(decT83 - (decT86 - decT87) <> 0, "×", "") & "'"
                    strSQL += ",CHK17 =  '" & If(decT92 - (decT94 - decT95) <> 0, "×", "") & "'"
                    strSQL += ",CHK18 =  '" & If(decT93 - (decT96 - decT97) <> 0, "×", "") & "'"
                    strSQL += ",CHK19 =  '" & If(decT102 - (decT104 - decT105) <> 0, "×", "") & "'"
                    strSQL += ",CHK20 =  '" & If(decT103 - (decT106 - decT107) <> 0, "×", "") & "'"
                    ' CHK21 to CHK28 check groups 11 to 14, the same totals that are subtracted
                    ' into T12 to T17. That shared input is what ties their residues to CHK01 and
                    ' CHK02.
                    strSQL += ",CHK21 =  '" & If(decT112 - (decT114 - decT115) <> 0, "×", "") & "'"
                    strSQL += ",CHK22 =  '" & If(decT113 - (decT116 - decT117) <> 0, "×", "") & "'"
                    strSQL += ",CHK23 =  '" & If(decT122 - (decT124 - decT125) <> 0, "×", "") & "'"
                    strSQL += ",CHK24 =  '" & If(decT123 - (decT126 - decT127) <> 0, "×", "") & "'"
                    ' CHK25 reuses T132, T134 and T135, the group-13 totals already subtracted
                    ' into T12, T14 and T15.
                    strSQL += ",CHK25 =  '" & If(decT132 - (decT134 - decT135) <> 0, "×", "") & "'"
                    strSQL += ",CHK26 =  '" & If(decT133 - (decT136 - decT137) <> 0, "×", "") & "'"
                    strSQL += ",CHK27 =  '" & If(decT142 - (decT144 - decT145) <> 0, "×", "") & "'"
                    strSQL += ",CHK28 =  '" & If(decT143 - (decT146 - decT147) <> 0, "×", "") & "'"
                    ' CHK29 and CHK30 use only the stored T152 to T157, which this method never
                    ' writes. Their result depends on nothing the run computes from breakdown
                    ' rows.
                    strSQL += ",CHK29 =  '" & If(decT152 - (decT154 - decT155) <> 0, "×", "") & "'"
                    ' After the last flag the SET list is complete. The WHERE clause appended next
                    ' limits it to the current reader row.
                    strSQL += ",CHK30 =  '" & If(decT153 - (decT156 - decT157) <> 0, "×", "") & "'"
                    ' The UPDATE is keyed by PKSEQ, so each summary row is written on its own.
                    ' If several summary rows share TUKI, TCD and HCD, each of them receives
                    ' the same breakdown totals.
                    strSQL += " where PKSEQ = " & reader("tb1_PKSEQ") & ";"

                    ' The UPDATE runs before the reader advances to the next row, so a later
                    ' failure in the loop does not undo it. The number of rows affected is not
                    ' inspected.
                    _database.ExecuteSql(strSQL)

                End While

            End If

            高介合算全更 = True

        Catch ex As Exception
            ' Prefixes the method name to the message and keeps the original exception as
            ' InnerException.
            Throw New Exception("高介合算全更 " & ex.Message, ex)
        Finally
            ' Runs on every path. The reader is still Nothing when ExecuteSql2 throws before
            ' returning, which is why it is declared outside the Try and checked here.
            If reader IsNot Nothing Then
                ' Disposing the reader closes it both after a normal finish and when the Catch
                ' rethrows, so the open result set does not outlive the call.
                reader.Dispose()
            End If
        End Try

    End Function

End Class
