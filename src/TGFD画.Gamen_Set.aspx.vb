' Fills the page's numeric text boxes from the current row of an ODBC reader and shows each value
' with thousands separators, or "0" when the column is null. It then sets the fiscal-year label,
' blanks the 24 check labels and sets each one to "×" when a row's total does not equal the sum of
' its breakdown values. Finally it keeps the row's update-check value in the session. The order
' matters: the checks parse the text boxes filled above them, so the boxes must be set first.
' Option Strict Off lets the Object results of IIf and of the reader indexer go straight into
' String targets.
Option Strict Off
Imports System.Data.SqlClient
Imports System.Data.Odbc
Imports System.Web.UI.WebControls

Partial Public Class TGFD画
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' データセット　セット
    ''' </summary>
    ''' <param name="Rd">OdbcDataReader</param>
    Private Function Gamen_Set(ByVal Rd As System.Data.Odbc.OdbcDataReader) As Boolean

        ' Loop counter, used only to build the CHK01 to CHK24 control IDs when the check labels
        ' are cleared.
        Dim i As Integer

        ' Rd must already be on a row, meaning Read returned True, and every named column must
        ' exist, or the reader's indexer throws. IIf is an ordinary function, so both branches are
        ' evaluated and the format call runs even for a null column, but its result is discarded
        ' then. The pattern adds group separators from the current culture: 1234567 becomes
        ' "1,234,567" and 0 becomes "0". Because there are no decimal places, a fractional value
        ' such as 12.6 is shown rounded as "13".
        Item11Input.Text = IIf(Not IsDBNull(Rd("tb1_T11")), String.Format("{0:###,###,##0}", Rd("tb1_T11")), "0")
        ' The first two columns of each row group use the shorter pattern, and the third column
        ' and later ones use the longer one.
        Item12Input.Text = IIf(Not IsDBNull(Rd("tb1_T12")), String.Format("{0:###,###,##0}", Rd("tb1_T12")), "0")
        ' The longer pattern gives the same text as the shorter one. Grouping repeats by the
        ' culture's group size however many "###," blocks appear, so 1234567890 becomes
        ' "1,234,567,890" with either pattern.
        Item13Input.Text = IIf(Not IsDBNull(Rd("tb1_T13")), String.Format("{0:###,###,###,##0}", Rd("tb1_T13")), "0")
        ' Row groups 1 to 4 (T11 to T43) have only three columns each, and no balance check below
        ' reads them, so they are displayed only.
        Item21Input.Text = IIf(Not IsDBNull(Rd("tb1_T21")), String.Format("{0:###,###,##0}", Rd("tb1_T21")), "0")
        Item22Input.Text = IIf(Not IsDBNull(Rd("tb1_T22")), String.Format("{0:###,###,##0}", Rd("tb1_T22")), "0")
        Item23Input.Text = IIf(Not IsDBNull(Rd("tb1_T23")), String.Format("{0:###,###,###,##0}", Rd("tb1_T23")), "0")
        Item31Input.Text = IIf(Not IsDBNull(Rd("tb1_T31")), String.Format("{0:###,###,##0}", Rd("tb1_T31")), "0")
        Item32Input.Text = IIf(Not IsDBNull(Rd("tb1_T32")), String.Format("{0:###,###,##0}", Rd("tb1_T32")), "0")
        Item33Input.Text = IIf(Not IsDBNull(Rd("tb1_T33")), String.Format("{0:###,###,###,##0}", Rd("tb1_T33")), "0")
        Item41Input.Text = IIf(Not IsDBNull(Rd("tb1_T41")), String.Format("{0:###,###,##0}", Rd("tb1_T41")), "0")
        Item42Input.Text = IIf(Not IsDBNull(Rd("tb1_T42")), String.Format("{0:###,###,##0}", Rd("tb1_T42")), "0")
        Item43Input.Text = IIf(Not IsDBNull(Rd("tb1_T43")), String.Format("{0:###,###,###,##0}", Rd("tb1_T43")), "0")
        ' Row group 5 adds breakdown columns T54 to T58. Item57 is assigned before Item55, which
        ' makes no difference because each column is read by name. The check for this group,
        ' CHK01, compares Item53 against Item54 to Item57.
        Item51Input.Text = IIf(Not IsDBNull(Rd("tb1_T51")), String.Format("{0:###,###,##0}", Rd("tb1_T51")), "0")
        Item52Input.Text = IIf(Not IsDBNull(Rd("tb1_T52")), String.Format("{0:###,###,##0}", Rd("tb1_T52")), "0")
        Item53Input.Text = IIf(Not IsDBNull(Rd("tb1_T53")), String.Format("{0:###,###,###,##0}", Rd("tb1_T53")), "0")
        Item54Input.Text = IIf(Not IsDBNull(Rd("tb1_T54")), String.Format("{0:###,###,###,##0}", Rd("tb1_T54")), "0")
        Item57Input.Text = IIf(Not IsDBNull(Rd("tb1_T57")), String.Format("{0:###,###,###,##0}", Rd("tb1_T57")), "0")
        Item55Input.Text = IIf(Not IsDBNull(Rd("tb1_T55")), String.Format("{0:###,###,###,##0}", Rd("tb1_T55")), "0")
        Item56Input.Text = IIf(Not IsDBNull(Rd("tb1_T56")), String.Format("{0:###,###,###,##0}", Rd("tb1_T56")), "0")
        ' The x8 column of each eight-column group is displayed but takes no part in the balance
        ' checks.
        Item58Input.Text = IIf(Not IsDBNull(Rd("tb1_T58")), String.Format("{0:###,###,###,##0}", Rd("tb1_T58")), "0")
        ' The elderly group reads T61 to T68 into ElderlyInput1 to ElderlyInput8. From the fifth
        ' box onward the box numbers do not match the column numbers, so see the mapping below
        ' before changing either side.
        ElderlyInput1.Text = IIf(Not IsDBNull(Rd("tb1_T61")), String.Format("{0:###,###,##0}", Rd("tb1_T61")), "0")
        ElderlyInput2.Text = IIf(Not IsDBNull(Rd("tb1_T62")), String.Format("{0:###,###,##0}", Rd("tb1_T62")), "0")
        ElderlyInput3.Text = IIf(Not IsDBNull(Rd("tb1_T63")), String.Format("{0:###,###,###,##0}", Rd("tb1_T63")), "0")
        ElderlyInput4.Text = IIf(Not IsDBNull(Rd("tb1_T64")), String.Format("{0:###,###,###,##0}", Rd("tb1_T64")), "0")
        ' ElderlyInput5 holds T67, ElderlyInput6 holds T65, ElderlyInput7 holds T66 and
        ' ElderlyInput8 holds T68. The elderly check therefore subtracts boxes 4, 6, 7 and 5,
        ' which are columns T64, T65, T66 and T67, the same shape as every other eight-column
        ' group.
        ElderlyInput5.Text = IIf(Not IsDBNull(Rd("tb1_T67")), String.Format("{0:###,###,###,##0}", Rd("tb1_T67")), "0")
        ElderlyInput6.Text = IIf(Not IsDBNull(Rd("tb1_T65")), String.Format("{0:###,###,###,##0}", Rd("tb1_T65")), "0")
        ElderlyInput7.Text = IIf(Not IsDBNull(Rd("tb1_T66")), String.Format("{0:###,###,###,##0}", Rd("tb1_T66")), "0")
        ElderlyInput8.Text = IIf(Not IsDBNull(Rd("tb1_T68")), String.Format("{0:###,###,###,##0}", Rd("tb1_T68")), "0")
        ' Row group 7 (T71 to T78) feeds SevereCheckbox, which tests Item73 against Item74 to
        ' Item77.
        Item71Input.Text = IIf(Not IsDBNull(Rd("tb1_T71")), String.Format("{0:###,###,##0}", Rd("tb1_T71")), "0")
        Item72Input.Text = IIf(Not IsDBNull(Rd("tb1_T72")), String.Format("{0:###,###,##0}", Rd("tb1_T72")), "0")
        Item73Input.Text = IIf(Not IsDBNull(Rd("tb1_T73")), String.Format("{0:###,###,###,##0}", Rd("tb1_T73")), "0")
        Item74Input.Text = IIf(Not IsDBNull(Rd("tb1_T74")), String.Format("{0:###,###,###,##0}", Rd("tb1_T74")), "0")
        Item77Input.Text = IIf(Not IsDBNull(Rd("tb1_T77")), String.Format("{0:###,###,###,##0}", Rd("tb1_T77")), "0")
        Item75Input.Text = IIf(Not IsDBNull(Rd("tb1_T75")), String.Format("{0:###,###,###,##0}", Rd("tb1_T75")), "0")
        Item76Input.Text = IIf(Not IsDBNull(Rd("tb1_T76")), String.Format("{0:###,###,###,##0}", Rd("tb1_T76")), "0")
        Item78Input.Text = IIf(Not IsDBNull(Rd("tb1_T78")), String.Format("{0:###,###,###,##0}", Rd("tb1_T78")), "0")
        ' The infant group uses the same reordering as the elderly group: InfantInput5 holds T87,
        ' InfantInput6 holds T85 and InfantInput7 holds T86. InfantCheckbox subtracts them in the
        ' matching order.
        InfantInput1.Text = IIf(Not IsDBNull(Rd("tb1_T81")), String.Format("{0:###,###,##0}", Rd("tb1_T81")), "0")
        InfantInput2.Text = IIf(Not IsDBNull(Rd("tb1_T82")), String.Format("{0:###,###,##0}", Rd("tb1_T82")), "0")
        InfantInput3.Text = IIf(Not IsDBNull(Rd("tb1_T83")), String.Format("{0:###,###,###,##0}", Rd("tb1_T83")), "0")
        InfantInput4.Text = IIf(Not IsDBNull(Rd("tb1_T84")), String.Format("{0:###,###,###,##0}", Rd("tb1_T84")), "0")
        InfantInput5.Text = IIf(Not IsDBNull(Rd("tb1_T87")), String.Format("{0:###,###,###,##0}", Rd("tb1_T87")), "0")
        InfantInput6.Text = IIf(Not IsDBNull(Rd("tb1_T85")), String.Format("{0:###,###,###,##0}", Rd("tb1_T85")), "0")
        InfantInput7.Text = IIf(Not IsDBNull(Rd("tb1_T86")), String.Format("{0:###,###,###,##0}", Rd("tb1_T86")), "0")
        InfantInput8.Text = IIf(Not IsDBNull(Rd("tb1_T88")), String.Format("{0:###,###,###,##0}", Rd("tb1_T88")), "0")
        ' Row group 9 (T91 to T98) feeds SingleParentCheckbox.
        Item91Input.Text = IIf(Not IsDBNull(Rd("tb1_T91")), String.Format("{0:###,###,##0}", Rd("tb1_T91")), "0")
        Item92Input.Text = IIf(Not IsDBNull(Rd("tb1_T92")), String.Format("{0:###,###,##0}", Rd("tb1_T92")), "0")
        Item93Input.Text = IIf(Not IsDBNull(Rd("tb1_T93")), String.Format("{0:###,###,###,##0}", Rd("tb1_T93")), "0")
        Item94Input.Text = IIf(Not IsDBNull(Rd("tb1_T94")), String.Format("{0:###,###,###,##0}", Rd("tb1_T94")), "0")
        Item97Input.Text = IIf(Not IsDBNull(Rd("tb1_T97")), String.Format("{0:###,###,###,##0}", Rd("tb1_T97")), "0")
        Item95Input.Text = IIf(Not IsDBNull(Rd("tb1_T95")), String.Format("{0:###,###,###,##0}", Rd("tb1_T95")), "0")
        Item96Input.Text = IIf(Not IsDBNull(Rd("tb1_T96")), String.Format("{0:###,###,###,##0}", Rd("tb1_T96")), "0")
        Item98Input.Text = IIf(Not IsDBNull(Rd("tb1_T98")), String.Format("{0:###,###,###,##0}", Rd("tb1_T98")), "0")
        ' In the FatherChild group the box numbers match the column numbers, with box 7 holding
        ' T107. Only the order of assignment is shuffled, which does not affect the result.
        FatherChildInput1.Text = IIf(Not IsDBNull(Rd("tb1_T101")), String.Format("{0:###,###,##0}", Rd("tb1_T101")), "0")
        FatherChildInput2.Text = IIf(Not IsDBNull(Rd("tb1_T102")), String.Format("{0:###,###,##0}", Rd("tb1_T102")), "0")
        FatherChildInput3.Text = IIf(Not IsDBNull(Rd("tb1_T103")), String.Format("{0:###,###,###,##0}", Rd("tb1_T103")), "0")
        FatherChildInput4.Text = IIf(Not IsDBNull(Rd("tb1_T104")), String.Format("{0:###,###,###,##0}", Rd("tb1_T104")), "0")
        FatherChildInput7.Text = IIf(Not IsDBNull(Rd("tb1_T107")), String.Format("{0:###,###,###,##0}", Rd("tb1_T107")), "0")
        FatherChildInput5.Text = IIf(Not IsDBNull(Rd("tb1_T105")), String.Format("{0:###,###,###,##0}", Rd("tb1_T105")), "0")
        FatherChildInput6.Text = IIf(Not IsDBNull(Rd("tb1_T106")), String.Format("{0:###,###,###,##0}", Rd("tb1_T106")), "0")
        FatherChildInput8.Text = IIf(Not IsDBNull(Rd("tb1_T108")), String.Format("{0:###,###,###,##0}", Rd("tb1_T108")), "0")
        ' Row group 11 (T111 to T118) feeds SoloCheck.
        Item111Input.Text = IIf(Not IsDBNull(Rd("tb1_T111")), String.Format("{0:###,###,##0}", Rd("tb1_T111")), "0")
        Item112Input.Text = IIf(Not IsDBNull(Rd("tb1_T112")), String.Format("{0:###,###,##0}", Rd("tb1_T112")), "0")
        Item113Input.Text = IIf(Not IsDBNull(Rd("tb1_T113")), String.Format("{0:###,###,###,##0}", Rd("tb1_T113")), "0")
        Item114Input.Text = IIf(Not IsDBNull(Rd("tb1_T114")), String.Format("{0:###,###,###,##0}", Rd("tb1_T114")), "0")
        Item117Input.Text = IIf(Not IsDBNull(Rd("tb1_T117")), String.Format("{0:###,###,###,##0}", Rd("tb1_T117")), "0")
        Item115Input.Text = IIf(Not IsDBNull(Rd("tb1_T115")), String.Format("{0:###,###,###,##0}", Rd("tb1_T115")), "0")
        Item116Input.Text = IIf(Not IsDBNull(Rd("tb1_T116")), String.Format("{0:###,###,###,##0}", Rd("tb1_T116")), "0")
        Item118Input.Text = IIf(Not IsDBNull(Rd("tb1_T118")), String.Format("{0:###,###,###,##0}", Rd("tb1_T118")), "0")
        ' Row group 12 (T121 to T128) feeds OtherCheck.
        Item121Input.Text = IIf(Not IsDBNull(Rd("tb1_T121")), String.Format("{0:###,###,##0}", Rd("tb1_T121")), "0")
        Item122Input.Text = IIf(Not IsDBNull(Rd("tb1_T122")), String.Format("{0:###,###,##0}", Rd("tb1_T122")), "0")
        Item123Input.Text = IIf(Not IsDBNull(Rd("tb1_T123")), String.Format("{0:###,###,###,##0}", Rd("tb1_T123")), "0")
        Item124Input.Text = IIf(Not IsDBNull(Rd("tb1_T124")), String.Format("{0:###,###,###,##0}", Rd("tb1_T124")), "0")
        Item127Input.Text = IIf(Not IsDBNull(Rd("tb1_T127")), String.Format("{0:###,###,###,##0}", Rd("tb1_T127")), "0")
        Item125Input.Text = IIf(Not IsDBNull(Rd("tb1_T125")), String.Format("{0:###,###,###,##0}", Rd("tb1_T125")), "0")
        Item126Input.Text = IIf(Not IsDBNull(Rd("tb1_T126")), String.Format("{0:###,###,###,##0}", Rd("tb1_T126")), "0")
        Item128Input.Text = IIf(Not IsDBNull(Rd("tb1_T128")), String.Format("{0:###,###,###,##0}", Rd("tb1_T128")), "0")
        ' Row group 13 (T131 to T138) feeds OtherTwoCheck.
        Item131Input.Text = IIf(Not IsDBNull(Rd("tb1_T131")), String.Format("{0:###,###,##0}", Rd("tb1_T131")), "0")
        Item132Input.Text = IIf(Not IsDBNull(Rd("tb1_T132")), String.Format("{0:###,###,##0}", Rd("tb1_T132")), "0")
        Item133Input.Text = IIf(Not IsDBNull(Rd("tb1_T133")), String.Format("{0:###,###,###,##0}", Rd("tb1_T133")), "0")
        Item134Input.Text = IIf(Not IsDBNull(Rd("tb1_T134")), String.Format("{0:###,###,###,##0}", Rd("tb1_T134")), "0")
        Item137Input.Text = IIf(Not IsDBNull(Rd("tb1_T137")), String.Format("{0:###,###,###,##0}", Rd("tb1_T137")), "0")
        Item135Input.Text = IIf(Not IsDBNull(Rd("tb1_T135")), String.Format("{0:###,###,###,##0}", Rd("tb1_T135")), "0")
        Item136Input.Text = IIf(Not IsDBNull(Rd("tb1_T136")), String.Format("{0:###,###,###,##0}", Rd("tb1_T136")), "0")
        Item138Input.Text = IIf(Not IsDBNull(Rd("tb1_T138")), String.Format("{0:###,###,###,##0}", Rd("tb1_T138")), "0")
        ' Row group 14 (T141 to T148) feeds CHK10.
        Item141Input.Text = IIf(Not IsDBNull(Rd("tb1_T141")), String.Format("{0:###,###,##0}", Rd("tb1_T141")), "0")
        Item142Input.Text = IIf(Not IsDBNull(Rd("tb1_T142")), String.Format("{0:###,###,##0}", Rd("tb1_T142")), "0")
        Item143Input.Text = IIf(Not IsDBNull(Rd("tb1_T143")), String.Format("{0:###,###,###,##0}", Rd("tb1_T143")), "0")
        Item144Input.Text = IIf(Not IsDBNull(Rd("tb1_T144")), String.Format("{0:###,###,###,##0}", Rd("tb1_T144")), "0")
        Item147Input.Text = IIf(Not IsDBNull(Rd("tb1_T147")), String.Format("{0:###,###,###,##0}", Rd("tb1_T147")), "0")
        Item145Input.Text = IIf(Not IsDBNull(Rd("tb1_T145")), String.Format("{0:###,###,###,##0}", Rd("tb1_T145")), "0")
        Item146Input.Text = IIf(Not IsDBNull(Rd("tb1_T146")), String.Format("{0:###,###,###,##0}", Rd("tb1_T146")), "0")
        Item148Input.Text = IIf(Not IsDBNull(Rd("tb1_T148")), String.Format("{0:###,###,###,##0}", Rd("tb1_T148")), "0")
        ' Row group 15 (T151 to T158) feeds CHK11.
        Item151Input.Text = IIf(Not IsDBNull(Rd("tb1_T151")), String.Format("{0:###,###,##0}", Rd("tb1_T151")), "0")
        Item152Input.Text = IIf(Not IsDBNull(Rd("tb1_T152")), String.Format("{0:###,###,##0}", Rd("tb1_T152")), "0")
        Item153Input.Text = IIf(Not IsDBNull(Rd("tb1_T153")), String.Format("{0:###,###,###,##0}", Rd("tb1_T153")), "0")
        Item154Input.Text = IIf(Not IsDBNull(Rd("tb1_T154")), String.Format("{0:###,###,###,##0}", Rd("tb1_T154")), "0")
        Item157Input.Text = IIf(Not IsDBNull(Rd("tb1_T157")), String.Format("{0:###,###,###,##0}", Rd("tb1_T157")), "0")
        Item155Input.Text = IIf(Not IsDBNull(Rd("tb1_T155")), String.Format("{0:###,###,###,##0}", Rd("tb1_T155")), "0")
        Item156Input.Text = IIf(Not IsDBNull(Rd("tb1_T156")), String.Format("{0:###,###,###,##0}", Rd("tb1_T156")), "0")
        Item158Input.Text = IIf(Not IsDBNull(Rd("tb1_T158")), String.Format("{0:###,###,###,##0}", Rd("tb1_T158")), "0")
        ' Row groups 16 to 27 (T161 to T276) have six columns each, with no x7 or x8 column. Their
        ' checks, CHK12 to CHK18 and OptionLabel19 to OptionLabel23, subtract only three breakdown
        ' values from the x3 total.
        Item161Input.Text = IIf(Not IsDBNull(Rd("tb1_T161")), String.Format("{0:###,###,##0}", Rd("tb1_T161")), "0")
        Item162Input.Text = IIf(Not IsDBNull(Rd("tb1_T162")), String.Format("{0:###,###,##0}", Rd("tb1_T162")), "0")
        Item163Input.Text = IIf(Not IsDBNull(Rd("tb1_T163")), String.Format("{0:###,###,###,##0}", Rd("tb1_T163")), "0")
        Item164Input.Text = IIf(Not IsDBNull(Rd("tb1_T164")), String.Format("{0:###,###,###,##0}", Rd("tb1_T164")), "0")
        Item165Input.Text = IIf(Not IsDBNull(Rd("tb1_T165")), String.Format("{0:###,###,###,##0}", Rd("tb1_T165")), "0")
        Item166Input.Text = IIf(Not IsDBNull(Rd("tb1_T166")), String.Format("{0:###,###,###,##0}", Rd("tb1_T166")), "0")
        Item171Input.Text = IIf(Not IsDBNull(Rd("tb1_T171")), String.Format("{0:###,###,##0}", Rd("tb1_T171")), "0")
        Item172Input.Text = IIf(Not IsDBNull(Rd("tb1_T172")), String.Format("{0:###,###,##0}", Rd("tb1_T172")), "0")
        Item173Input.Text = IIf(Not IsDBNull(Rd("tb1_T173")), String.Format("{0:###,###,###,##0}", Rd("tb1_T173")), "0")
        Item174Input.Text = IIf(Not IsDBNull(Rd("tb1_T174")), String.Format("{0:###,###,###,##0}", Rd("tb1_T174")), "0")
        Item175Input.Text = IIf(Not IsDBNull(Rd("tb1_T175")), String.Format("{0:###,###,###,##0}", Rd("tb1_T175")), "0")
        Item176Input.Text = IIf(Not IsDBNull(Rd("tb1_T176")), String.Format("{0:###,###,###,##0}", Rd("tb1_T176")), "0")
        Item181Input.Text = IIf(Not IsDBNull(Rd("tb1_T181")), String.Format("{0:###,###,##0}", Rd("tb1_T181")), "0")
        Item182Input.Text = IIf(Not IsDBNull(Rd("tb1_T182")), String.Format("{0:###,###,##0}", Rd("tb1_T182")), "0")
        Item183Input.Text = IIf(Not IsDBNull(Rd("tb1_T183")), String.Format("{0:###,###,###,##0}", Rd("tb1_T183")), "0")
        Item184Input.Text = IIf(Not IsDBNull(Rd("tb1_T184")), String.Format("{0:###,###,###,##0}", Rd("tb1_T184")), "0")
        Item185Input.Text = IIf(Not IsDBNull(Rd("tb1_T185")), String.Format("{0:###,###,###,##0}", Rd("tb1_T185")), "0")
        Item186Input.Text = IIf(Not IsDBNull(Rd("tb1_T186")), String.Format("{0:###,###,###,##0}", Rd("tb1_T186")), "0")
        Item191Input.Text = IIf(Not IsDBNull(Rd("tb1_T191")), String.Format("{0:###,###,##0}", Rd("tb1_T191")), "0")
        Item192Input.Text = IIf(Not IsDBNull(Rd("tb1_T192")), String.Format("{0:###,###,##0}", Rd("tb1_T192")), "0")
        Item193Input.Text = IIf(Not IsDBNull(Rd("tb1_T193")), String.Format("{0:###,###,###,##0}", Rd("tb1_T193")), "0")
        Item194Input.Text = IIf(Not IsDBNull(Rd("tb1_T194")), String.Format("{0:###,###,###,##0}", Rd("tb1_T194")), "0")
        Item195Input.Text = IIf(Not IsDBNull(Rd("tb1_T195")), String.Format("{0:###,###,###,##0}", Rd("tb1_T195")), "0")
        Item196Input.Text = IIf(Not IsDBNull(Rd("tb1_T196")), String.Format("{0:###,###,###,##0}", Rd("tb1_T196")), "0")
        Item201Input.Text = IIf(Not IsDBNull(Rd("tb1_T201")), String.Format("{0:###,###,##0}", Rd("tb1_T201")), "0")
        Item202Input.Text = IIf(Not IsDBNull(Rd("tb1_T202")), String.Format("{0:###,###,##0}", Rd("tb1_T202")), "0")
        Item203Input.Text = IIf(Not IsDBNull(Rd("tb1_T203")), String.Format("{0:###,###,###,##0}", Rd("tb1_T203")), "0")
        Item204Input.Text = IIf(Not IsDBNull(Rd("tb1_T204")), String.Format("{0:###,###,###,##0}", Rd("tb1_T204")), "0")
        Item205Input.Text = IIf(Not IsDBNull(Rd("tb1_T205")), String.Format("{0:###,###,###,##0}", Rd("tb1_T205")), "0")
        Item206Input.Text = IIf(Not IsDBNull(Rd("tb1_T206")), String.Format("{0:###,###,###,##0}", Rd("tb1_T206")), "0")
        Item211Input.Text = IIf(Not IsDBNull(Rd("tb1_T211")), String.Format("{0:###,###,##0}", Rd("tb1_T211")), "0")
        Item212Input.Text = IIf(Not IsDBNull(Rd("tb1_T212")), String.Format("{0:###,###,##0}", Rd("tb1_T212")), "0")
        Item213Input.Text = IIf(Not IsDBNull(Rd("tb1_T213")), String.Format("{0:###,###,###,##0}", Rd("tb1_T213")), "0")
        Item214Input.Text = IIf(Not IsDBNull(Rd("tb1_T214")), String.Format("{0:###,###,###,##0}", Rd("tb1_T214")), "0")
        Item215Input.Text = IIf(Not IsDBNull(Rd("tb1_T215")), String.Format("{0:###,###,###,##0}", Rd("tb1_T215")), "0")
        Item216Input.Text = IIf(Not IsDBNull(Rd("tb1_T216")), String.Format("{0:###,###,###,##0}", Rd("tb1_T216")), "0")
        Item221Input.Text = IIf(Not IsDBNull(Rd("tb1_T221")), String.Format("{0:###,###,##0}", Rd("tb1_T221")), "0")
        Item222Input.Text = IIf(Not IsDBNull(Rd("tb1_T222")), String.Format("{0:###,###,##0}", Rd("tb1_T222")), "0")
        Item223Input.Text = IIf(Not IsDBNull(Rd("tb1_T223")), String.Format("{0:###,###,###,##0}", Rd("tb1_T223")), "0")
        Item224Input.Text = IIf(Not IsDBNull(Rd("tb1_T224")), String.Format("{0:###,###,###,##0}", Rd("tb1_T224")), "0")
        Item225Input.Text = IIf(Not IsDBNull(Rd("tb1_T225")), String.Format("{0:###,###,###,##0}", Rd("tb1_T225")), "0")
        Item226Input.Text = IIf(Not IsDBNull(Rd("tb1_T226")), String.Format("{0:###,###,###,##0}", Rd("tb1_T226")), "0")
        Item231Input.Text = IIf(Not IsDBNull(Rd("tb1_T231")), String.Format("{0:###,###,##0}", Rd("tb1_T231")), "0")
        Item232Input.Text = IIf(Not IsDBNull(Rd("tb1_T232")), String.Format("{0:###,###,##0}", Rd("tb1_T232")), "0")
        Item233Input.Text = IIf(Not IsDBNull(Rd("tb1_T233")), String.Format("{0:###,###,###,##0}", Rd("tb1_T233")), "0")
        Item234Input.Text = IIf(Not IsDBNull(Rd("tb1_T234")), String.Format("{0:###,###,###,##0}", Rd("tb1_T234")), "0")
        Item235Input.Text = IIf(Not IsDBNull(Rd("tb1_T235")), String.Format("{0:###,###,###,##0}", Rd("tb1_T235")), "0")
        Item236Input.Text = IIf(Not IsDBNull(Rd("tb1_T236")), String.Format("{0:###,###,###,##0}", Rd("tb1_T236")), "0")
        Item241Input.Text = IIf(Not IsDBNull(Rd("tb1_T241")), String.Format("{0:###,###,##0}", Rd("tb1_T241")), "0")
        Item242Input.Text = IIf(Not IsDBNull(Rd("tb1_T242")), String.Format("{0:###,###,##0}", Rd("tb1_T242")), "0")
        Item243Input.Text = IIf(Not IsDBNull(Rd("tb1_T243")), String.Format("{0:###,###,###,##0}", Rd("tb1_T243")), "0")
        Item244Input.Text = IIf(Not IsDBNull(Rd("tb1_T244")), String.Format("{0:###,###,###,##0}", Rd("tb1_T244")), "0")
        Item245Input.Text = IIf(Not IsDBNull(Rd("tb1_T245")), String.Format("{0:###,###,###,##0}", Rd("tb1_T245")), "0")
        Item246Input.Text = IIf(Not IsDBNull(Rd("tb1_T246")), String.Format("{0:###,###,###,##0}", Rd("tb1_T246")), "0")
        Item251Input.Text = IIf(Not IsDBNull(Rd("tb1_T251")), String.Format("{0:###,###,##0}", Rd("tb1_T251")), "0")
        Item252Input.Text = IIf(Not IsDBNull(Rd("tb1_T252")), String.Format("{0:###,###,##0}", Rd("tb1_T252")), "0")
        Item253Input.Text = IIf(Not IsDBNull(Rd("tb1_T253")), String.Format("{0:###,###,###,##0}", Rd("tb1_T253")), "0")
        Item254Input.Text = IIf(Not IsDBNull(Rd("tb1_T254")), String.Format("{0:###,###,###,##0}", Rd("tb1_T254")), "0")
        Item255Input.Text = IIf(Not IsDBNull(Rd("tb1_T255")), String.Format("{0:###,###,###,##0}", Rd("tb1_T255")), "0")
        Item256Input.Text = IIf(Not IsDBNull(Rd("tb1_T256")), String.Format("{0:###,###,###,##0}", Rd("tb1_T256")), "0")
        Item261Input.Text = IIf(Not IsDBNull(Rd("tb1_T261")), String.Format("{0:###,###,##0}", Rd("tb1_T261")), "0")
        Item262Input.Text = IIf(Not IsDBNull(Rd("tb1_T262")), String.Format("{0:###,###,##0}", Rd("tb1_T262")), "0")
        Item263Input.Text = IIf(Not IsDBNull(Rd("tb1_T263")), String.Format("{0:###,###,###,##0}", Rd("tb1_T263")), "0")
        Item264Input.Text = IIf(Not IsDBNull(Rd("tb1_T264")), String.Format("{0:###,###,###,##0}", Rd("tb1_T264")), "0")
        Item265Input.Text = IIf(Not IsDBNull(Rd("tb1_T265")), String.Format("{0:###,###,###,##0}", Rd("tb1_T265")), "0")
        Item266Input.Text = IIf(Not IsDBNull(Rd("tb1_T266")), String.Format("{0:###,###,###,##0}", Rd("tb1_T266")), "0")
        Item271Input.Text = IIf(Not IsDBNull(Rd("tb1_T271")), String.Format("{0:###,###,##0}", Rd("tb1_T271")), "0")
        Item272Input.Text = IIf(Not IsDBNull(Rd("tb1_T272")), String.Format("{0:###,###,##0}", Rd("tb1_T272")), "0")
        Item273Input.Text = IIf(Not IsDBNull(Rd("tb1_T273")), String.Format("{0:###,###,###,##0}", Rd("tb1_T273")), "0")
        Item274Input.Text = IIf(Not IsDBNull(Rd("tb1_T274")), String.Format("{0:###,###,###,##0}", Rd("tb1_T274")), "0")
        Item275Input.Text = IIf(Not IsDBNull(Rd("tb1_T275")), String.Format("{0:###,###,###,##0}", Rd("tb1_T275")), "0")
        Item276Input.Text = IIf(Not IsDBNull(Rd("tb1_T276")), String.Format("{0:###,###,###,##0}", Rd("tb1_T276")), "0")
        ' Row group 28 goes back to eight columns, with T287 assigned before T285, and its check
        ' CHK24 again subtracts four breakdown values.
        Item281Input.Text = IIf(Not IsDBNull(Rd("tb1_T281")), String.Format("{0:###,###,##0}", Rd("tb1_T281")), "0")
        Item282Input.Text = IIf(Not IsDBNull(Rd("tb1_T282")), String.Format("{0:###,###,##0}", Rd("tb1_T282")), "0")
        Item283Input.Text = IIf(Not IsDBNull(Rd("tb1_T283")), String.Format("{0:###,###,###,##0}", Rd("tb1_T283")), "0")
        Item284Input.Text = IIf(Not IsDBNull(Rd("tb1_T284")), String.Format("{0:###,###,###,##0}", Rd("tb1_T284")), "0")
        Item287Input.Text = IIf(Not IsDBNull(Rd("tb1_T287")), String.Format("{0:###,###,###,##0}", Rd("tb1_T287")), "0")
        Item285Input.Text = IIf(Not IsDBNull(Rd("tb1_T285")), String.Format("{0:###,###,###,##0}", Rd("tb1_T285")), "0")
        Item286Input.Text = IIf(Not IsDBNull(Rd("tb1_T286")), String.Format("{0:###,###,###,##0}", Rd("tb1_T286")), "0")
        Item288Input.Text = IIf(Not IsDBNull(Rd("tb1_T288")), String.Format("{0:###,###,###,##0}", Rd("tb1_T288")), "0")

        '年度
        NENDO.Text = _common.GetWareki(fiscalYear.ToString("yyyyMMdd")) & "年度"

        'チェックエリア初期化
        For i = 1 To 24
            ' With i from 1 to 24, the IDs are built as "CHK01" up to "CHK24" by the "00" format.
            ' Each ID must be found by the page's FindControl and must be a Label. A missing
            ' control gives Nothing and a NullReferenceException, and a control of another type
            ' fails the DirectCast. Clearing them all first means any label not set again below
            ' stays blank rather than keeping an earlier mark.
            DirectCast(Me.Page.FindControl("CHK" & i.ToString("00")), Label).Text = ""
        Next

        'チェックエリア設定
        CHK01.Text = If(Decimal.Parse(Item53Input.Text) - Decimal.Parse(Item54Input.Text) - Decimal.Parse(Item55Input.Text) - Decimal.Parse(Item56Input.Text) - Decimal.Parse(Item57Input.Text) <> 0, "×", "")
        ' Each check parses the formatted text back with Decimal.Parse. Its default Number style
        ' accepts the culture's thousands separators and a leading sign, so text such as "1,000"
        ' or "-1,500" parses. For example, a total of 1,000 with parts 600, 300, 100 and 0 leaves
        ' 0, so the label stays blank, while parts summing to 950 leave 50 and give "×". The check
        ' compares the rounded displayed values, not the raw column values.
        ElderlyCheckbox.Text = If(Decimal.Parse(ElderlyInput3.Text) - Decimal.Parse(ElderlyInput4.Text) - Decimal.Parse(ElderlyInput6.Text) - Decimal.Parse(ElderlyInput7.Text) - Decimal.Parse(ElderlyInput5.Text) <> 0, "×", "")
        SevereCheckbox.Text = If(Decimal.Parse(Item73Input.Text) - Decimal.Parse(Item74Input.Text) - Decimal.Parse(Item75Input.Text) - Decimal.Parse(Item76Input.Text) - Decimal.Parse(Item77Input.Text) <> 0, "×", "")
        InfantCheckbox.Text = If(Decimal.Parse(InfantInput3.Text) - Decimal.Parse(InfantInput4.Text) - Decimal.Parse(InfantInput6.Text) - Decimal.Parse(InfantInput7.Text) - Decimal.Parse(InfantInput5.Text) <> 0, "×", "")
        SingleParentCheckbox.Text = If(Decimal.Parse(Item93Input.Text) - Decimal.Parse(Item94Input.Text) - Decimal.Parse(Item95Input.Text) - Decimal.Parse(Item96Input.Text) - Decimal.Parse(Item97Input.Text) <> 0, "×", "")
        FatherChildCheck.Text = If(Decimal.Parse(FatherChildInput3.Text) - Decimal.Parse(FatherChildInput4.Text) - Decimal.Parse(FatherChildInput5.Text) - Decimal.Parse(FatherChildInput6.Text) - Decimal.Parse(FatherChildInput7.Text) <> 0, "×", "")
        SoloCheck.Text = If(Decimal.Parse(Item113Input.Text) - Decimal.Parse(Item114Input.Text) - Decimal.Parse(Item115Input.Text) - Decimal.Parse(Item116Input.Text) - Decimal.Parse(Item117Input.Text) <> 0, "×", "")
        OtherCheck.Text = If(Decimal.Parse(Item123Input.Text) - Decimal.Parse(Item124Input.Text) - Decimal.Parse(Item125Input.Text) - Decimal.Parse(Item126Input.Text) - Decimal.Parse(Item127Input.Text) <> 0, "×", "")
        OtherTwoCheck.Text = If(Decimal.Parse(Item133Input.Text) - Decimal.Parse(Item134Input.Text) - Decimal.Parse(Item135Input.Text) - Decimal.Parse(Item136Input.Text) - Decimal.Parse(Item137Input.Text) <> 0, "×", "")
        CHK10.Text = If(Decimal.Parse(Item143Input.Text) - Decimal.Parse(Item144Input.Text) - Decimal.Parse(Item145Input.Text) - Decimal.Parse(Item146Input.Text) - Decimal.Parse(Item147Input.Text) <> 0, "×", "")
        CHK11.Text = If(Decimal.Parse(Item153Input.Text) - Decimal.Parse(Item154Input.Text) - Decimal.Parse(Item155Input.Text) - Decimal.Parse(Item156Input.Text) - Decimal.Parse(Item157Input.Text) <> 0, "×", "")
        ' From group 16 the check has three parts. For example, Item163 = 500 with Item164 = 200,
        ' Item165 = 200 and Item166 = 50 leaves 50, so CHK12 shows "×".
        CHK12.Text = If(Decimal.Parse(Item163Input.Text) - Decimal.Parse(Item164Input.Text) - Decimal.Parse(Item165Input.Text) - Decimal.Parse(Item166Input.Text) <> 0, "×", "")
        CHK13.Text = If(Decimal.Parse(Item173Input.Text) - Decimal.Parse(Item174Input.Text) - Decimal.Parse(Item175Input.Text) - Decimal.Parse(Item176Input.Text) <> 0, "×", "")
        CHK14.Text = If(Decimal.Parse(Item183Input.Text) - Decimal.Parse(Item184Input.Text) - Decimal.Parse(Item185Input.Text) - Decimal.Parse(Item186Input.Text) <> 0, "×", "")
        CHK15.Text = If(Decimal.Parse(Item193Input.Text) - Decimal.Parse(Item194Input.Text) - Decimal.Parse(Item195Input.Text) - Decimal.Parse(Item196Input.Text) <> 0, "×", "")
        CHK16.Text = If(Decimal.Parse(Item203Input.Text) - Decimal.Parse(Item204Input.Text) - Decimal.Parse(Item205Input.Text) - Decimal.Parse(Item206Input.Text) <> 0, "×", "")
        CHK17.Text = If(Decimal.Parse(Item213Input.Text) - Decimal.Parse(Item214Input.Text) - Decimal.Parse(Item215Input.Text) - Decimal.Parse(Item216Input.Text) <> 0, "×", "")
        CHK18.Text = If(Decimal.Parse(Item223Input.Text) - Decimal.Parse(Item224Input.Text) - Decimal.Parse(Item225Input.Text) - Decimal.Parse(Item226Input.Text) <> 0, "×", "")
        ' OptionLabel19 to OptionLabel23 carry the checks for groups 23 to 27 under different
        ' field names, but follow the same three-part rule as CHK12 to CHK18.
        OptionLabel19.Text = If(Decimal.Parse(Item233Input.Text) - Decimal.Parse(Item234Input.Text) - Decimal.Parse(Item235Input.Text) - Decimal.Parse(Item236Input.Text) <> 0, "×", "")
        OptionLabel20.Text = If(Decimal.Parse(Item243Input.Text) - Decimal.Parse(Item244Input.Text) - Decimal.Parse(Item245Input.Text) - Decimal.Parse(Item246Input.Text) <> 0, "×", "")
        OptionLabel21.Text = If(Decimal.Parse(Item253Input.Text) - Decimal.Parse(Item254Input.Text) - Decimal.Parse(Item255Input.Text) - Decimal.Parse(Item256Input.Text) <> 0, "×", "")
        OptionLabel22.Text = If(Decimal.Parse(Item263Input.Text) - Decimal.Parse(Item264Input.Text) - Decimal.Parse(Item265Input.Text) - Decimal.Parse(Item266Input.Text) <> 0, "×", "")
        OptionLabel23.Text = If(Decimal.Parse(Item273Input.Text) - Decimal.Parse(Item274Input.Text) - Decimal.Parse(Item275Input.Text) - Decimal.Parse(Item276Input.Text) <> 0, "×", "")
        ' Group 28's check subtracts four breakdown values, Item284 to Item287, like groups 5 to
        ' 15, because this group has an x7 column again.
        CHK24.Text = If(Decimal.Parse(Item283Input.Text) - Decimal.Parse(Item284Input.Text) - Decimal.Parse(Item285Input.Text) - Decimal.Parse(Item286Input.Text) - Decimal.Parse(Item287Input.Text) <> 0, "×", "")


        '更新チェック用
        _updateCheck(0) = ""
        ' Slot 0 is blanked and slot 1 receives the row's tb1_UPDCHK value exactly as the reader
        ' returns it, converted only as the element type requires under Option Strict Off.
        _updateCheck(1) = Rd("tb1_UPDCHK")
        ' The whole array is stored under the session key "UpdChk", so later requests in the same
        ' session can read the update-check value captured when the row was displayed.
        Session("UpdChk") = _updateCheck

        ' The function has no path that returns False. A missing column, a failed parse, or a
        ' missing or wrongly typed check label ends it with an exception instead.
        Return True

    End Function

End Class
