Option Strict Off
Imports System.Data.Odbc
Partial Public Class ClsKousin月年
    '****************************************
    '*  食事差額
    '****************************************
    Public Function 食事差額全更() As Boolean
        ' Rebuilds every summary row (DIV = 0) of 食事差額 for YearMonth, PrefectureCode and
        ' InsurerNumber from that key's detail rows (DIV 1 to 4). When the method returns, it
        ' always returns True. Any failure is rethrown with the method name prefixed and the
        ' original exception kept as the inner exception. If no summary row matches, nothing is
        ' written and True is still returned.
        Dim dr1 As OdbcDataReader = Nothing
        ' rtn is set to True only as the last statement inside the Try, and the Catch always
        ' throws, so the value given back to a caller comes only from the normal path.
        Dim rtn As Boolean = False

        ' Only the summary rows are read here. The detail figures are fetched separately, one
        ' column at a time, inside the loop.
        Dim strSQL As String = "select "
        ' PKSEQ is what the UPDATE uses to pick the row. TUKI, TCD and HCD are read back so each
        ' detail filter can copy the key straight from the summary row.
        strSQL &= " tb1.PKSEQ as tb1_PKSEQ"
        ' The column list follows a fixed pattern. For each group n from 1 to 10 it has Tn1, Tn2,
        ' Tn4, Tn5 and Tn6, with no Tn3 anywhere.
        strSQL &= ",tb1.T11 as tb1_T11"
        strSQL &= ",tb1.TUKI as tb1_TUKI"
        strSQL &= ",tb1.TCD as tb1_TCD"
        strSQL &= ",tb1.HCD as tb1_HCD"
        strSQL &= ",tb1.T12 as tb1_T12"
        strSQL &= ",tb1.T14 as tb1_T14"
        strSQL &= ",tb1.T15 as tb1_T15"
        strSQL &= ",tb1.T16 as tb1_T16"
        strSQL &= ",tb1.T21 as tb1_T21"
        strSQL &= ",tb1.T22 as tb1_T22"
        strSQL &= ",tb1.T24 as tb1_T24"
        strSQL &= ",tb1.T25 as tb1_T25"
        strSQL &= ",tb1.T26 as tb1_T26"
        strSQL &= ",tb1.T31 as tb1_T31"
        strSQL &= ",tb1.T32 as tb1_T32"
        strSQL &= ",tb1.T34 as tb1_T34"
        strSQL &= ",tb1.T35 as tb1_T35"
        strSQL &= ",tb1.T36 as tb1_T36"
        strSQL &= ",tb1.T41 as tb1_T41"
        strSQL &= ",tb1.T42 as tb1_T42"
        strSQL &= ",tb1.T44 as tb1_T44"
        strSQL &= ",tb1.T45 as tb1_T45"
        strSQL &= ",tb1.T46 as tb1_T46"
        strSQL &= ",tb1.T51 as tb1_T51"
        strSQL &= ",tb1.T52 as tb1_T52"
        strSQL &= ",tb1.T54 as tb1_T54"
        strSQL &= ",tb1.T55 as tb1_T55"
        strSQL &= ",tb1.T56 as tb1_T56"
        strSQL &= ",tb1.T61 as tb1_T61"
        strSQL &= ",tb1.T62 as tb1_T62"
        strSQL &= ",tb1.T64 as tb1_T64"
        strSQL &= ",tb1.T65 as tb1_T65"
        strSQL &= ",tb1.T66 as tb1_T66"
        strSQL &= ",tb1.T71 as tb1_T71"
        strSQL &= ",tb1.T72 as tb1_T72"
        strSQL &= ",tb1.T74 as tb1_T74"
        strSQL &= ",tb1.T75 as tb1_T75"
        strSQL &= ",tb1.T76 as tb1_T76"
        strSQL &= ",tb1.T81 as tb1_T81"
        strSQL &= ",tb1.T82 as tb1_T82"
        strSQL &= ",tb1.T84 as tb1_T84"
        strSQL &= ",tb1.T85 as tb1_T85"
        strSQL &= ",tb1.T86 as tb1_T86"
        strSQL &= ",tb1.T91 as tb1_T91"
        strSQL &= ",tb1.T92 as tb1_T92"
        strSQL &= ",tb1.T94 as tb1_T94"
        strSQL &= ",tb1.T95 as tb1_T95"
        strSQL &= ",tb1.T96 as tb1_T96"
        strSQL &= ",tb1.T101 as tb1_T101"
        strSQL &= ",tb1.T102 as tb1_T102"
        strSQL &= ",tb1.T104 as tb1_T104"
        strSQL &= ",tb1.T105 as tb1_T105"
        strSQL &= ",tb1.T106 as tb1_T106"
        ' T111 to T116 use the same five suffixes as the groups. They are the grand-total columns
        ' that the UPDATE fills from the fresh sums rather than from a detail SUM.
        strSQL &= ",tb1.T111 as tb1_T111"
        strSQL &= ",tb1.T112 as tb1_T112"
        strSQL &= ",tb1.T114 as tb1_T114"
        strSQL &= ",tb1.T115 as tb1_T115"
        strSQL &= ",tb1.T116 as tb1_T116"
        ' T121 and T131 stand apart from the ten groups, and T141 is filled from those two.
        strSQL &= ",tb1.T121 as tb1_T121"
        strSQL &= ",tb1.T131 as tb1_T131"
        strSQL &= ",tb1.T141 as tb1_T141"
        ' Each column gets the tb1_ alias prefix, and the dr1.Item lookups in the loop depend on
        ' it. Renaming an alias here without changing those lookups would make them fail at run
        ' time.
        strSQL &= " from 食事差額 as tb1"
        ' DIV = 0 picks the summary row. YearMonth is quoted as text, while the two codes are
        ' inserted as bare numbers.
        strSQL &= " where tb1.TUKI = '" & YearMonth & "' and tb1.TCD = " & PrefectureCode.ToString & " and tb1.HCD = " & InsurerNumber.ToString & " and tb1.DIV = 0"
        ' The trailing semicolon is sent to the driver as part of the statement text. The UPDATE
        ' below ends the same way.
        strSQL &= ";"

        ' One Try covers the select, every Refer2 call and every UPDATE. A failure anywhere ends
        ' the whole run through the same Catch and Finally.
        Try
            ' The reader stays open for the whole loop, while Refer2 and ExecuteSql run further
            ' statements on each pass.
            dr1 = _database.ExecuteSql2(strSQL)
            ' When HasRows is False, the loop is skipped entirely and control falls through to rtn
            ' = True. A missing summary row is therefore not treated as an error.
            If dr1.HasRows Then
                ' If more than one summary row matches, each one gets the same totals, because the
                ' detail filter below uses only TUKI, TCD and HCD.
                Do While dr1.Read
                    ' Each detail sum uses the summary row's own TUKI, TCD and HCD, restricted to
                    ' DIV 1 to 4. The summary row has DIV 0, so it is never part of its own sum.
                    ' Running this again gives the same figures instead of adding the old totals
                    ' in.
                    Dim vT11 As Decimal = Refer2("食事差額", "sum(T11)", "TUKI = '" & dr1.Item("tb1_TUKI") & "' And TCD = " & dr1.Item("tb1_TCD") & " And HCD = " & dr1.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    ' dr1.Item returns Object, and the & operator turns it into text. The key goes
                    ' into the filter exactly as the reader returns it, with TUKI in quotes and
                    ' TCD and HCD without.
                    Dim vT12 As Decimal = Refer2("食事差額", "sum(T12)", "TUKI = '" & dr1.Item("tb1_TUKI") & "' And TCD = " & dr1.Item("tb1_TCD") & " And HCD = " & dr1.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")

                    ' The group skips suffix 3 here just as it does in the SELECT, the SET list
                    ' and the totals. A new suffix would have to be added in all four places.
                    Dim vT14 As Decimal = Refer2("食事差額", "sum(T14)", "TUKI = '" & dr1.Item("tb1_TUKI") & "' And TCD = " & dr1.Item("tb1_TCD") & " And HCD = " & dr1.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim vT15 As Decimal = Refer2("食事差額", "sum(T15)", "TUKI = '" & dr1.Item("tb1_TUKI") & "' And TCD = " & dr1.Item("tb1_TCD") & " And HCD = " & dr1.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    ' vT16 is used twice: once as T16's own value and once as the first term of
                    ' T116's total.
                    Dim vT16 As Decimal = Refer2("食事差額", "sum(T16)", "TUKI = '" & dr1.Item("tb1_TUKI") & "' And TCD = " & dr1.Item("tb1_TCD") & " And HCD = " & dr1.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")

                    ' Group 2 repeats group 1's five calls. Each call rebuilds the same filter
                    ' string from the current reader row, so every sum in one pass uses one key.
                    Dim vT21 As Decimal = Refer2("食事差額", "sum(T21)", "TUKI = '" & dr1.Item("tb1_TUKI") & "' And TCD = " & dr1.Item("tb1_TCD") & " And HCD = " & dr1.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim vT22 As Decimal = Refer2("食事差額", "sum(T22)", "TUKI = '" & dr1.Item("tb1_TUKI") & "' And TCD = " & dr1.Item("tb1_TCD") & " And HCD = " & dr1.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    ' Per summary row this section makes 52 Refer2 calls, 5 for each of the 10
                    ' groups plus T121 and T131. With the UPDATE that comes to 53 statements per
                    ' row on top of the initial select.
                    Dim vT24 As Decimal = Refer2("食事差額", "sum(T24)", "TUKI = '" & dr1.Item("tb1_TUKI") & "' And TCD = " & dr1.Item("tb1_TCD") & " And HCD = " & dr1.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim vT25 As Decimal = Refer2("食事差額", "sum(T25)", "TUKI = '" & dr1.Item("tb1_TUKI") & "' And TCD = " & dr1.Item("tb1_TCD") & " And HCD = " & dr1.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim vT26 As Decimal = Refer2("食事差額", "sum(T26)", "TUKI = '" & dr1.Item("tb1_TUKI") & "' And TCD = " & dr1.Item("tb1_TCD") & " And HCD = " & dr1.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")

                    ' Group 3's values become the third term of each grand total. vT31 goes into
                    ' T111 and vT36 into T116.
                    Dim vT31 As Decimal = Refer2("食事差額", "sum(T31)", "TUKI = '" & dr1.Item("tb1_TUKI") & "' And TCD = " & dr1.Item("tb1_TCD") & " And HCD = " & dr1.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim vT32 As Decimal = Refer2("食事差額", "sum(T32)", "TUKI = '" & dr1.Item("tb1_TUKI") & "' And TCD = " & dr1.Item("tb1_TCD") & " And HCD = " & dr1.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim vT34 As Decimal = Refer2("食事差額", "sum(T34)", "TUKI = '" & dr1.Item("tb1_TUKI") & "' And TCD = " & dr1.Item("tb1_TCD") & " And HCD = " & dr1.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim vT35 As Decimal = Refer2("食事差額", "sum(T35)", "TUKI = '" & dr1.Item("tb1_TUKI") & "' And TCD = " & dr1.Item("tb1_TCD") & " And HCD = " & dr1.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim vT36 As Decimal = Refer2("食事差額", "sum(T36)", "TUKI = '" & dr1.Item("tb1_TUKI") & "' And TCD = " & dr1.Item("tb1_TCD") & " And HCD = " & dr1.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")

                    ' Group 4 follows the same pattern. Each call is a separate round trip, so a
                    ' slow detail table costs 52 times per summary row.
                    Dim vT41 As Decimal = Refer2("食事差額", "sum(T41)", "TUKI = '" & dr1.Item("tb1_TUKI") & "' And TCD = " & dr1.Item("tb1_TCD") & " And HCD = " & dr1.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim vT42 As Decimal = Refer2("食事差額", "sum(T42)", "TUKI = '" & dr1.Item("tb1_TUKI") & "' And TCD = " & dr1.Item("tb1_TCD") & " And HCD = " & dr1.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim vT44 As Decimal = Refer2("食事差額", "sum(T44)", "TUKI = '" & dr1.Item("tb1_TUKI") & "' And TCD = " & dr1.Item("tb1_TCD") & " And HCD = " & dr1.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim vT45 As Decimal = Refer2("食事差額", "sum(T45)", "TUKI = '" & dr1.Item("tb1_TUKI") & "' And TCD = " & dr1.Item("tb1_TCD") & " And HCD = " & dr1.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim vT46 As Decimal = Refer2("食事差額", "sum(T46)", "TUKI = '" & dr1.Item("tb1_TUKI") & "' And TCD = " & dr1.Item("tb1_TCD") & " And HCD = " & dr1.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")

                    ' The suffix alone decides where a value ends up in the totals. vT54, for
                    ' example, goes only into T114.
                    Dim vT51 As Decimal = Refer2("食事差額", "sum(T51)", "TUKI = '" & dr1.Item("tb1_TUKI") & "' And TCD = " & dr1.Item("tb1_TCD") & " And HCD = " & dr1.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim vT52 As Decimal = Refer2("食事差額", "sum(T52)", "TUKI = '" & dr1.Item("tb1_TUKI") & "' And TCD = " & dr1.Item("tb1_TCD") & " And HCD = " & dr1.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim vT54 As Decimal = Refer2("食事差額", "sum(T54)", "TUKI = '" & dr1.Item("tb1_TUKI") & "' And TCD = " & dr1.Item("tb1_TCD") & " And HCD = " & dr1.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim vT55 As Decimal = Refer2("食事差額", "sum(T55)", "TUKI = '" & dr1.Item("tb1_TUKI") & "' And TCD = " & dr1.Item("tb1_TCD") & " And HCD = " & dr1.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim vT56 As Decimal = Refer2("食事差額", "sum(T56)", "TUKI = '" & dr1.Item("tb1_TUKI") & "' And TCD = " & dr1.Item("tb1_TCD") & " And HCD = " & dr1.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")

                    ' Group 6 sums are taken over detail DIV values 1 to 4 only. A detail row with
                    ' any other DIV value is left out of every figure written here.
                    Dim vT61 As Decimal = Refer2("食事差額", "sum(T61)", "TUKI = '" & dr1.Item("tb1_TUKI") & "' And TCD = " & dr1.Item("tb1_TCD") & " And HCD = " & dr1.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim vT62 As Decimal = Refer2("食事差額", "sum(T62)", "TUKI = '" & dr1.Item("tb1_TUKI") & "' And TCD = " & dr1.Item("tb1_TCD") & " And HCD = " & dr1.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim vT64 As Decimal = Refer2("食事差額", "sum(T64)", "TUKI = '" & dr1.Item("tb1_TUKI") & "' And TCD = " & dr1.Item("tb1_TCD") & " And HCD = " & dr1.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim vT65 As Decimal = Refer2("食事差額", "sum(T65)", "TUKI = '" & dr1.Item("tb1_TUKI") & "' And TCD = " & dr1.Item("tb1_TCD") & " And HCD = " & dr1.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim vT66 As Decimal = Refer2("食事差額", "sum(T66)", "TUKI = '" & dr1.Item("tb1_TUKI") & "' And TCD = " & dr1.Item("tb1_TCD") & " And HCD = " & dr1.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")

                    ' Group 7's values take seventh place in each grand-total expression. The
                    ' order of terms there does not change the result.
                    Dim vT71 As Decimal = Refer2("食事差額", "sum(T71)", "TUKI = '" & dr1.Item("tb1_TUKI") & "' And TCD = " & dr1.Item("tb1_TCD") & " And HCD = " & dr1.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim vT72 As Decimal = Refer2("食事差額", "sum(T72)", "TUKI = '" & dr1.Item("tb1_TUKI") & "' And TCD = " & dr1.Item("tb1_TCD") & " And HCD = " & dr1.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim vT74 As Decimal = Refer2("食事差額", "sum(T74)", "TUKI = '" & dr1.Item("tb1_TUKI") & "' And TCD = " & dr1.Item("tb1_TCD") & " And HCD = " & dr1.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim vT75 As Decimal = Refer2("食事差額", "sum(T75)", "TUKI = '" & dr1.Item("tb1_TUKI") & "' And TCD = " & dr1.Item("tb1_TCD") & " And HCD = " & dr1.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim vT76 As Decimal = Refer2("食事差額", "sum(T76)", "TUKI = '" & dr1.Item("tb1_TUKI") & "' And TCD = " & dr1.Item("tb1_TCD") & " And HCD = " & dr1.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")

                    ' Worked example for T114: vT14 = 10, vT84 = 5 and the other eight at 0 give
                    ' T114 = 15.
                    Dim vT81 As Decimal = Refer2("食事差額", "sum(T81)", "TUKI = '" & dr1.Item("tb1_TUKI") & "' And TCD = " & dr1.Item("tb1_TCD") & " And HCD = " & dr1.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim vT82 As Decimal = Refer2("食事差額", "sum(T82)", "TUKI = '" & dr1.Item("tb1_TUKI") & "' And TCD = " & dr1.Item("tb1_TCD") & " And HCD = " & dr1.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim vT84 As Decimal = Refer2("食事差額", "sum(T84)", "TUKI = '" & dr1.Item("tb1_TUKI") & "' And TCD = " & dr1.Item("tb1_TCD") & " And HCD = " & dr1.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim vT85 As Decimal = Refer2("食事差額", "sum(T85)", "TUKI = '" & dr1.Item("tb1_TUKI") & "' And TCD = " & dr1.Item("tb1_TCD") & " And HCD = " & dr1.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim vT86 As Decimal = Refer2("食事差額", "sum(T86)", "TUKI = '" & dr1.Item("tb1_TUKI") & "' And TCD = " & dr1.Item("tb1_TCD") & " And HCD = " & dr1.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")

                    ' Group 9 uses two-digit names, and its partner in the totals is group 10's
                    ' three-digit names.
                    Dim vT91 As Decimal = Refer2("食事差額", "sum(T91)", "TUKI = '" & dr1.Item("tb1_TUKI") & "' And TCD = " & dr1.Item("tb1_TCD") & " And HCD = " & dr1.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim vT92 As Decimal = Refer2("食事差額", "sum(T92)", "TUKI = '" & dr1.Item("tb1_TUKI") & "' And TCD = " & dr1.Item("tb1_TCD") & " And HCD = " & dr1.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim vT94 As Decimal = Refer2("食事差額", "sum(T94)", "TUKI = '" & dr1.Item("tb1_TUKI") & "' And TCD = " & dr1.Item("tb1_TCD") & " And HCD = " & dr1.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim vT95 As Decimal = Refer2("食事差額", "sum(T95)", "TUKI = '" & dr1.Item("tb1_TUKI") & "' And TCD = " & dr1.Item("tb1_TCD") & " And HCD = " & dr1.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim vT96 As Decimal = Refer2("食事差額", "sum(T96)", "TUKI = '" & dr1.Item("tb1_TUKI") & "' And TCD = " & dr1.Item("tb1_TCD") & " And HCD = " & dr1.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")

                    ' T101 to T106 have three digits but still follow the suffix rule. T101 is
                    ' added into T111 together with T11, and T106 into T116.
                    Dim vT101 As Decimal = Refer2("食事差額", "sum(T101)", "TUKI = '" & dr1.Item("tb1_TUKI") & "' And TCD = " & dr1.Item("tb1_TCD") & " And HCD = " & dr1.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim vT102 As Decimal = Refer2("食事差額", "sum(T102)", "TUKI = '" & dr1.Item("tb1_TUKI") & "' And TCD = " & dr1.Item("tb1_TCD") & " And HCD = " & dr1.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim vT104 As Decimal = Refer2("食事差額", "sum(T104)", "TUKI = '" & dr1.Item("tb1_TUKI") & "' And TCD = " & dr1.Item("tb1_TCD") & " And HCD = " & dr1.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim vT105 As Decimal = Refer2("食事差額", "sum(T105)", "TUKI = '" & dr1.Item("tb1_TUKI") & "' And TCD = " & dr1.Item("tb1_TCD") & " And HCD = " & dr1.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    Dim vT106 As Decimal = Refer2("食事差額", "sum(T106)", "TUKI = '" & dr1.Item("tb1_TUKI") & "' And TCD = " & dr1.Item("tb1_TCD") & " And HCD = " & dr1.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")

                    ' Only T121 and T131 are summed from the detail rows here. T111 to T116 and
                    ' T141 are derived from the fresh sums below.
                    Dim vT121 As Decimal = Refer2("食事差額", "sum(T121)", "TUKI = '" & dr1.Item("tb1_TUKI") & "' And TCD = " & dr1.Item("tb1_TCD") & " And HCD = " & dr1.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")
                    ' vT131 is also the second term of T141, so a change in how it is summed moves
                    ' T141 as well.
                    Dim vT131 As Decimal = Refer2("食事差額", "sum(T131)", "TUKI = '" & dr1.Item("tb1_TUKI") & "' And TCD = " & dr1.Item("tb1_TCD") & " And HCD = " & dr1.Item("tb1_HCD") & " And DIV >= 1 And DIV <= 4", "")

                    ' Every sum is taken before this UPDATE is built, so the summary row is
                    ' written in one statement with figures that agree with each other.
                    strSQL = "UPDATE 食事差額 SET "
                    ' The SET list keeps the same column order as the SELECT list. That makes a
                    ' missing or extra column easier to spot when the two are compared.
                    strSQL &= " T11 =  " & vT11
                    strSQL &= ",T12 =  " & vT12
                    strSQL &= ",T14 =  " & vT14
                    strSQL &= ",T15 =  " & vT15
                    strSQL &= ",T16 =  " & vT16
                    ' Each Decimal is turned into text by the & operator at this point, and that
                    ' text is the literal the database receives.
                    strSQL &= ",T21 =  " & vT21
                    strSQL &= ",T22 =  " & vT22
                    strSQL &= ",T24 =  " & vT24
                    strSQL &= ",T25 =  " & vT25
                    strSQL &= ",T26 =  " & vT26
                    strSQL &= ",T31 =  " & vT31
                    strSQL &= ",T32 =  " & vT32
                    strSQL &= ",T34 =  " & vT34
                    strSQL &= ",T35 =  " & vT35
                    strSQL &= ",T36 =  " & vT36
                    strSQL &= ",T41 =  " & vT41
                    strSQL &= ",T42 =  " & vT42
                    strSQL &= ",T44 =  " & vT44
                    strSQL &= ",T45 =  " & vT45
                    strSQL &= ",T46 =  " & vT46
                    strSQL &= ",T51 =  " & vT51
                    strSQL &= ",T52 =  " & vT52
                    strSQL &= ",T54 =  " & vT54
                    strSQL &= ",T55 =  " & vT55
                    strSQL &= ",T56 =  " & vT56
                    strSQL &= ",T61 =  " & vT61
                    strSQL &= ",T62 =  " & vT62
                    strSQL &= ",T64 =  " & vT64
                    strSQL &= ",T65 =  " & vT65
                    strSQL &= ",T66 =  " & vT66
                    ' These assignments copy the group sums unchanged. Only T111 to T116 and T141
                    ' are computed values.
                    strSQL &= ",T71 =  " & vT71
                    strSQL &= ",T72 =  " & vT72
                    strSQL &= ",T74 =  " & vT74
                    strSQL &= ",T75 =  " & vT75
                    strSQL &= ",T76 =  " & vT76
                    strSQL &= ",T81 =  " & vT81
                    strSQL &= ",T82 =  " & vT82
                    strSQL &= ",T84 =  " & vT84
                    strSQL &= ",T85 =  " & vT85
                    strSQL &= ",T86 =  " & vT86
                    strSQL &= ",T91 =  " & vT91
                    strSQL &= ",T92 =  " & vT92
                    strSQL &= ",T94 =  " & vT94
                    strSQL &= ",T95 =  " & vT95
                    strSQL &= ",T96 =  " & vT96
                    ' Group 10's assignments are the last per-group columns. The derived totals
                    ' follow.
                    strSQL &= ",T101 =  " & vT101
                    strSQL &= ",T102 =  " & vT102
                    strSQL &= ",T104 =  " & vT104
                    strSQL &= ",T105 =  " & vT105
                    ' T106 is the last group column before the totals. The comma prefix on every
                    ' later line depends on T11 having been the first item, written without a
                    ' comma.
                    strSQL &= ",T106 =  " & vT106
                    ' Each grand total adds the column with the same last digit across the ten
                    ' groups T1x to T10x. It uses the fresh sums, not the values stored in the
                    ' row. For example, vT11 = 100, vT21 = 250 and the other eight at 0 give T111
                    ' = 350.
                    strSQL &= ",T111 =  " & vT11 + vT21 + vT31 + vT41 + vT51 + vT61 + vT71 + vT81 + vT91 + vT101
                    ' T112 adds T12, T22 and so on through T102. For example, vT42 = 7 and vT102 =
                    ' 3, with the others at 0, give T112 = 10.
                    strSQL &= ",T112 =  " & vT12 + vT22 + vT32 + vT42 + vT52 + vT62 + vT72 + vT82 + vT92 + vT102
                    ' T114 takes the suffix-4 column of every group, and T115 and T116 do the same
                    ' for suffixes 5 and 6.
                    strSQL &= ",T114 =  " & vT14 + vT24 + vT34 + vT44 + vT54 + vT64 + vT74 + vT84 + vT94 + vT104
                    strSQL &= ",T115 =  " & vT15 + vT25 + vT35 + vT45 + vT55 + vT65 + vT75 + vT85 + vT95 + vT105
                    strSQL &= ",T116 =  " & vT16 + vT26 + vT36 + vT46 + vT56 + vT66 + vT76 + vT86 + vT96 + vT106
                    ' T121 and T131 are written exactly as summed from the details, with no
                    ' adjustment.
                    strSQL &= ",T121 =  " & vT121
                    strSQL &= ",T131 =  " & vT131
                    ' T141 is the sum of the two figures above, e.g. vT121 = 50 and vT131 = 30
                    ' give 80.
                    strSQL &= ",T141 =  " & vT121 + vT131

                    ' PKSEQ limits the write to the one summary row being read, so detail rows are
                    ' never changed here.
                    strSQL &= " where PKSEQ = " & dr1.Item("tb1_PKSEQ") & ";"
                    ' The UPDATE runs once for each summary row, before dr1.Read moves on. Its
                    ' result is not checked, so an UPDATE that matches no row is not noticed.
                    _database.ExecuteSql(strSQL)
                Loop
            End If
            ' Reached only after every matching summary row has been updated. If an update throws
            ' partway, rows updated earlier in the loop stay written.
            rtn = True
        Catch ex As Exception
            ' Callers now catch a plain Exception whatever the original type was. The original
            ' exception type and stack stay available through InnerException.
            Throw New Exception("食事差額全更 " & ex.Message, ex)
        Finally
            ' The reader is disposed on both the normal and the exception path.
            If dr1 IsNot Nothing Then
                ' dr1 is still Nothing only when ExecuteSql2 threw before assigning it, and this
                ' check keeps the Finally from failing in that case.
                dr1.Dispose()
            End If
        End Try
        ' This Return is reached only after the Finally has run on the normal path, because the
        ' exception path leaves through the rethrow.
        Return rtn
    End Function
End Class
