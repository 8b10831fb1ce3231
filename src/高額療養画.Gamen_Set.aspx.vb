Imports System.Data.Odbc

Partial Public Class 高額療養画
    Inherits System.Web.UI.Page

    '初期値設定
    Private Function Gamen_Set(ByVal Rd As OdbcDataReader) As Boolean

        ' Fills every field from the row the reader is currently on. The caller must already have
        ' called Read and got True, or the first column access throws. Every column named here
        ' must be in the query's select list, because asking for a missing name throws rather than
        ' giving null. Amount columns are tb1_T, then the group number, then a slot from 1 to 7,
        ' so group 13 slot 4 is tb1_T134.
        Me.Group1Value1.Text = IIf(Not IsDBNull(Rd("tb1_T11")), String.Format("{0:###,###,###,##0}", Rd("tb1_T11")), "0")
        ' Each amount goes through the custom pattern "###,###,###,##0": the # places add digit
        ' grouping and the final 0 forces at least one digit. So 1234567 shows as "1,234,567",
        ' zero shows as "0" rather than an empty string, and -1500 shows as "-1,500".
        Me.Group1Value2.Text = IIf(Not IsDBNull(Rd("tb1_T12")), String.Format("{0:###,###,###,##0}", Rd("tb1_T12")), "0")
        ' Slots 4 and 5 are filled before slot 3 here and in most groups below. Each assignment is
        ' independent, and columns are fetched by name rather than by position, so the order has
        ' no effect as long as the reader was not opened for sequential access.
        Me.Group1Value4.Text = IIf(Not IsDBNull(Rd("tb1_T14")), String.Format("{0:###,###,###,##0}", Rd("tb1_T14")), "0")
        ' IIf is an ordinary function, not a short-circuit operator, so both branches are
        ' evaluated before the choice. The format call therefore runs even when the column is
        ' null, and its result is then discarded.
        Me.Group1Value5.Text = IIf(Not IsDBNull(Rd("tb1_T15")), String.Format("{0:###,###,###,##0}", Rd("tb1_T15")), "0")
        ' The pattern has no decimal places, so a fractional value is rounded to a whole number on
        ' screen. For example, 1234.6 shows as "1,235", and the label keeps nothing of the
        ' fraction.
        Me.Group1Value3.Text = IIf(Not IsDBNull(Rd("tb1_T13")), String.Format("{0:###,###,###,##0}", Rd("tb1_T13")), "0")
        ' No format provider is passed, so the group separator comes from the current thread's
        ' culture. The same value can appear as "1,234" or "1.234" depending on the culture the
        ' request runs under.
        Me.Group1Value6.Text = IIf(Not IsDBNull(Rd("tb1_T16")), String.Format("{0:###,###,###,##0}", Rd("tb1_T16")), "0")
        Me.Group1Value7.Text = IIf(Not IsDBNull(Rd("tb1_T17")), String.Format("{0:###,###,###,##0}", Rd("tb1_T17")), "0")
        ' Marks are shown exactly as stored, with no formatting. A null mark becomes an empty
        ' label, but a null amount above shows "0", so on screen a null amount cannot be told
        ' apart from a zero amount.
        Me.CheckBoxOne.Text = IIf(Not IsDBNull(Rd("tb1_CHK01")), Rd("tb1_CHK01"), "")
        ' IIf returns Object, so the raw mark is converted to text only when it is assigned to
        ' Text, which compiles only with Option Strict Off. A numeric mark of 1 therefore shows as
        ' "1".
        Me.CheckBoxTwo.Text = IIf(Not IsDBNull(Rd("tb1_CHK02")), Rd("tb1_CHK02"), "")

        ' Group 2 repeats group 1's layout: seven amounts from tb1_T21 to tb1_T27, followed by two
        ' marks. Only the digit after tb1_T and the control names change from group to group.
        Me.Group2Value1.Text = IIf(Not IsDBNull(Rd("tb1_T21")), String.Format("{0:###,###,###,##0}", Rd("tb1_T21")), "0")
        Me.Group2Value2.Text = IIf(Not IsDBNull(Rd("tb1_T22")), String.Format("{0:###,###,###,##0}", Rd("tb1_T22")), "0")
        Me.Group2Value4.Text = IIf(Not IsDBNull(Rd("tb1_T24")), String.Format("{0:###,###,###,##0}", Rd("tb1_T24")), "0")
        Me.Group2Value5.Text = IIf(Not IsDBNull(Rd("tb1_T25")), String.Format("{0:###,###,###,##0}", Rd("tb1_T25")), "0")
        Me.Group2Value3.Text = IIf(Not IsDBNull(Rd("tb1_T23")), String.Format("{0:###,###,###,##0}", Rd("tb1_T23")), "0")
        Me.Group2Value6.Text = IIf(Not IsDBNull(Rd("tb1_T26")), String.Format("{0:###,###,###,##0}", Rd("tb1_T26")), "0")
        Me.Group2Value7.Text = IIf(Not IsDBNull(Rd("tb1_T27")), String.Format("{0:###,###,###,##0}", Rd("tb1_T27")), "0")
        ' Groups 1 to 3 send their marks to CheckBoxOne to CheckBoxSix, numbered in words in pair
        ' order, so CheckBoxThree takes tb1_CHK03. Only the Text of these controls is set here,
        ' not any checked state.
        Me.CheckBoxThree.Text = IIf(Not IsDBNull(Rd("tb1_CHK03")), Rd("tb1_CHK03"), "")
        Me.CheckBoxFour.Text = IIf(Not IsDBNull(Rd("tb1_CHK04")), Rd("tb1_CHK04"), "")

        Me.Group3Value1.Text = IIf(Not IsDBNull(Rd("tb1_T31")), String.Format("{0:###,###,###,##0}", Rd("tb1_T31")), "0")
        Me.Group3Value2.Text = IIf(Not IsDBNull(Rd("tb1_T32")), String.Format("{0:###,###,###,##0}", Rd("tb1_T32")), "0")
        Me.Group3Value4.Text = IIf(Not IsDBNull(Rd("tb1_T34")), String.Format("{0:###,###,###,##0}", Rd("tb1_T34")), "0")
        Me.Group3Value5.Text = IIf(Not IsDBNull(Rd("tb1_T35")), String.Format("{0:###,###,###,##0}", Rd("tb1_T35")), "0")
        Me.Group3Value3.Text = IIf(Not IsDBNull(Rd("tb1_T33")), String.Format("{0:###,###,###,##0}", Rd("tb1_T33")), "0")
        Me.Group3Value6.Text = IIf(Not IsDBNull(Rd("tb1_T36")), String.Format("{0:###,###,###,##0}", Rd("tb1_T36")), "0")
        Me.Group3Value7.Text = IIf(Not IsDBNull(Rd("tb1_T37")), String.Format("{0:###,###,###,##0}", Rd("tb1_T37")), "0")
        ' CheckBoxFive and CheckBoxSix end the word-numbered series with tb1_CHK05 and tb1_CHK06.
        ' From group 4 on, marks go to GroupNStatus1 and GroupNStatus2 instead.
        Me.CheckBoxFive.Text = IIf(Not IsDBNull(Rd("tb1_CHK05")), Rd("tb1_CHK05"), "")
        Me.CheckBoxSix.Text = IIf(Not IsDBNull(Rd("tb1_CHK06")), Rd("tb1_CHK06"), "")

        Me.Group4Value1.Text = IIf(Not IsDBNull(Rd("tb1_T41")), String.Format("{0:###,###,###,##0}", Rd("tb1_T41")), "0")
        Me.Group4Value2.Text = IIf(Not IsDBNull(Rd("tb1_T42")), String.Format("{0:###,###,###,##0}", Rd("tb1_T42")), "0")
        Me.Group4Value4.Text = IIf(Not IsDBNull(Rd("tb1_T44")), String.Format("{0:###,###,###,##0}", Rd("tb1_T44")), "0")
        Me.Group4Value5.Text = IIf(Not IsDBNull(Rd("tb1_T45")), String.Format("{0:###,###,###,##0}", Rd("tb1_T45")), "0")
        Me.Group4Value3.Text = IIf(Not IsDBNull(Rd("tb1_T43")), String.Format("{0:###,###,###,##0}", Rd("tb1_T43")), "0")
        Me.Group4Value6.Text = IIf(Not IsDBNull(Rd("tb1_T46")), String.Format("{0:###,###,###,##0}", Rd("tb1_T46")), "0")
        ' Group 4 keeps the GroupNValue naming for its amounts, so Group4Value7 takes tb1_T47.
        ' Only the controls used for its marks differ from groups 1 to 3.
        Me.Group4Value7.Text = IIf(Not IsDBNull(Rd("tb1_T47")), String.Format("{0:###,###,###,##0}", Rd("tb1_T47")), "0")
        ' Mark columns come in pairs: group n reads tb1_CHK(2n-1) and tb1_CHK(2n). So group 4
        ' reads CHK07 and CHK08, and group 15 reads CHK29 and CHK30.
        Me.Group4Status1.Text = IIf(Not IsDBNull(Rd("tb1_CHK07")), Rd("tb1_CHK07"), "")
        ' Status1 takes the odd column of the pair and Status2 the even one. The same split holds
        ' for groups 5 to 7 and 13 to 15.
        Me.Group4Status2.Text = IIf(Not IsDBNull(Rd("tb1_CHK08")), Rd("tb1_CHK08"), "")

        ' Group 5 reads tb1_T51 to tb1_T57. These two-digit column names last only through group
        ' 9; from group 10 on, the group number itself has two digits, so tb1_T101 means group 10
        ' slot 1, not group 1 slot 01.
        Me.Group5Value1.Text = IIf(Not IsDBNull(Rd("tb1_T51")), String.Format("{0:###,###,###,##0}", Rd("tb1_T51")), "0")
        Me.Group5Value2.Text = IIf(Not IsDBNull(Rd("tb1_T52")), String.Format("{0:###,###,###,##0}", Rd("tb1_T52")), "0")
        Me.Group5Value4.Text = IIf(Not IsDBNull(Rd("tb1_T54")), String.Format("{0:###,###,###,##0}", Rd("tb1_T54")), "0")
        Me.Group5Value5.Text = IIf(Not IsDBNull(Rd("tb1_T55")), String.Format("{0:###,###,###,##0}", Rd("tb1_T55")), "0")
        Me.Group5Value3.Text = IIf(Not IsDBNull(Rd("tb1_T53")), String.Format("{0:###,###,###,##0}", Rd("tb1_T53")), "0")
        Me.Group5Value6.Text = IIf(Not IsDBNull(Rd("tb1_T56")), String.Format("{0:###,###,###,##0}", Rd("tb1_T56")), "0")
        Me.Group5Value7.Text = IIf(Not IsDBNull(Rd("tb1_T57")), String.Format("{0:###,###,###,##0}", Rd("tb1_T57")), "0")
        Me.Group5Status1.Text = IIf(Not IsDBNull(Rd("tb1_CHK09")), Rd("tb1_CHK09"), "")
        Me.Group5Status2.Text = IIf(Not IsDBNull(Rd("tb1_CHK10")), Rd("tb1_CHK10"), "")

        ' Group 6 follows the same pattern: amounts tb1_T61 to tb1_T67 go to Group6Value1 to
        ' Group6Value7, and the pair rule gives it tb1_CHK11 and tb1_CHK12.
        Me.Group6Value1.Text = IIf(Not IsDBNull(Rd("tb1_T61")), String.Format("{0:###,###,###,##0}", Rd("tb1_T61")), "0")
        Me.Group6Value2.Text = IIf(Not IsDBNull(Rd("tb1_T62")), String.Format("{0:###,###,###,##0}", Rd("tb1_T62")), "0")
        Me.Group6Value4.Text = IIf(Not IsDBNull(Rd("tb1_T64")), String.Format("{0:###,###,###,##0}", Rd("tb1_T64")), "0")
        Me.Group6Value5.Text = IIf(Not IsDBNull(Rd("tb1_T65")), String.Format("{0:###,###,###,##0}", Rd("tb1_T65")), "0")
        Me.Group6Value3.Text = IIf(Not IsDBNull(Rd("tb1_T63")), String.Format("{0:###,###,###,##0}", Rd("tb1_T63")), "0")
        Me.Group6Value6.Text = IIf(Not IsDBNull(Rd("tb1_T66")), String.Format("{0:###,###,###,##0}", Rd("tb1_T66")), "0")
        Me.Group6Value7.Text = IIf(Not IsDBNull(Rd("tb1_T67")), String.Format("{0:###,###,###,##0}", Rd("tb1_T67")), "0")
        Me.Group6Status1.Text = IIf(Not IsDBNull(Rd("tb1_CHK11")), Rd("tb1_CHK11"), "")
        Me.Group6Status2.Text = IIf(Not IsDBNull(Rd("tb1_CHK12")), Rd("tb1_CHK12"), "")

        Me.Group7Value1.Text = IIf(Not IsDBNull(Rd("tb1_T71")), String.Format("{0:###,###,###,##0}", Rd("tb1_T71")), "0")
        Me.Group7Value2.Text = IIf(Not IsDBNull(Rd("tb1_T72")), String.Format("{0:###,###,###,##0}", Rd("tb1_T72")), "0")
        Me.Group7Value4.Text = IIf(Not IsDBNull(Rd("tb1_T74")), String.Format("{0:###,###,###,##0}", Rd("tb1_T74")), "0")
        Me.Group7Value5.Text = IIf(Not IsDBNull(Rd("tb1_T75")), String.Format("{0:###,###,###,##0}", Rd("tb1_T75")), "0")
        Me.Group7Value3.Text = IIf(Not IsDBNull(Rd("tb1_T73")), String.Format("{0:###,###,###,##0}", Rd("tb1_T73")), "0")
        Me.Group7Value6.Text = IIf(Not IsDBNull(Rd("tb1_T76")), String.Format("{0:###,###,###,##0}", Rd("tb1_T76")), "0")
        Me.Group7Value7.Text = IIf(Not IsDBNull(Rd("tb1_T77")), String.Format("{0:###,###,###,##0}", Rd("tb1_T77")), "0")
        ' Group 7 is the last group before 13 to use GroupNStatus labels. Groups 8 to 12 send
        ' their marks to CheckLabel controls named by the mark column number instead.
        Me.Group7Status1.Text = IIf(Not IsDBNull(Rd("tb1_CHK13")), Rd("tb1_CHK13"), "")
        Me.Group7Status2.Text = IIf(Not IsDBNull(Rd("tb1_CHK14")), Rd("tb1_CHK14"), "")

        Me.Group8Value1.Text = IIf(Not IsDBNull(Rd("tb1_T81")), String.Format("{0:###,###,###,##0}", Rd("tb1_T81")), "0")
        Me.Group8Value2.Text = IIf(Not IsDBNull(Rd("tb1_T82")), String.Format("{0:###,###,###,##0}", Rd("tb1_T82")), "0")
        Me.Group8Value4.Text = IIf(Not IsDBNull(Rd("tb1_T84")), String.Format("{0:###,###,###,##0}", Rd("tb1_T84")), "0")
        Me.Group8Value5.Text = IIf(Not IsDBNull(Rd("tb1_T85")), String.Format("{0:###,###,###,##0}", Rd("tb1_T85")), "0")
        Me.Group8Value3.Text = IIf(Not IsDBNull(Rd("tb1_T83")), String.Format("{0:###,###,###,##0}", Rd("tb1_T83")), "0")
        Me.Group8Value6.Text = IIf(Not IsDBNull(Rd("tb1_T86")), String.Format("{0:###,###,###,##0}", Rd("tb1_T86")), "0")
        Me.Group8Value7.Text = IIf(Not IsDBNull(Rd("tb1_T87")), String.Format("{0:###,###,###,##0}", Rd("tb1_T87")), "0")
        ' Group 8 mixes the two styles. Its amounts still go to Group8ValueN, but its marks go to
        ' CheckLabel15 and CheckLabel16, named after the column number and not the group, so
        ' tb1_CHK15 lands on CheckLabel15.
        Me.CheckLabel15.Text = IIf(Not IsDBNull(Rd("tb1_CHK15")), Rd("tb1_CHK15"), "")
        Me.CheckLabel16.Text = IIf(Not IsDBNull(Rd("tb1_CHK16")), Rd("tb1_CHK16"), "")

        ' Groups 9 to 12 fill AmountBox and CheckLabel controls instead of GroupNValue ones. Each
        ' AmountBox is named after its column number, so tb1_T103 goes to AmountBox103.
        Me.AmountBox91.Text = IIf(Not IsDBNull(Rd("tb1_T91")), String.Format("{0:###,###,###,##0}", Rd("tb1_T91")), "0")
        Me.AmountBox92.Text = IIf(Not IsDBNull(Rd("tb1_T92")), String.Format("{0:###,###,###,##0}", Rd("tb1_T92")), "0")
        Me.AmountBox94.Text = IIf(Not IsDBNull(Rd("tb1_T94")), String.Format("{0:###,###,###,##0}", Rd("tb1_T94")), "0")
        Me.AmountBox95.Text = IIf(Not IsDBNull(Rd("tb1_T95")), String.Format("{0:###,###,###,##0}", Rd("tb1_T95")), "0")
        Me.AmountBox93.Text = IIf(Not IsDBNull(Rd("tb1_T93")), String.Format("{0:###,###,###,##0}", Rd("tb1_T93")), "0")
        Me.AmountBox96.Text = IIf(Not IsDBNull(Rd("tb1_T96")), String.Format("{0:###,###,###,##0}", Rd("tb1_T96")), "0")
        ' Group 9's seven boxes run from AmountBox91 to AmountBox97. A two-digit box number means
        ' group 9, while from AmountBox101 on the first two digits are the group and the last
        ' digit is the slot.
        Me.AmountBox97.Text = IIf(Not IsDBNull(Rd("tb1_T97")), String.Format("{0:###,###,###,##0}", Rd("tb1_T97")), "0")
        Me.CheckLabel17.Text = IIf(Not IsDBNull(Rd("tb1_CHK17")), Rd("tb1_CHK17"), "")
        Me.CheckLabel18.Text = IIf(Not IsDBNull(Rd("tb1_CHK18")), Rd("tb1_CHK18"), "")

        Me.AmountBox102.Text = IIf(Not IsDBNull(Rd("tb1_T102")), String.Format("{0:###,###,###,##0}", Rd("tb1_T102")), "0")
        Me.AmountBox104.Text = IIf(Not IsDBNull(Rd("tb1_T104")), String.Format("{0:###,###,###,##0}", Rd("tb1_T104")), "0")
        Me.AmountBox105.Text = IIf(Not IsDBNull(Rd("tb1_T105")), String.Format("{0:###,###,###,##0}", Rd("tb1_T105")), "0")
        Me.AmountBox103.Text = IIf(Not IsDBNull(Rd("tb1_T103")), String.Format("{0:###,###,###,##0}", Rd("tb1_T103")), "0")
        Me.AmountBox106.Text = IIf(Not IsDBNull(Rd("tb1_T106")), String.Format("{0:###,###,###,##0}", Rd("tb1_T106")), "0")
        Me.AmountBox107.Text = IIf(Not IsDBNull(Rd("tb1_T107")), String.Format("{0:###,###,###,##0}", Rd("tb1_T107")), "0")
        ' AmountBox101, slot 1 of group 10, is filled last in its group. It is still written on
        ' every call, so each of group 10's seven slots is set exactly once.
        Me.AmountBox101.Text = IIf(Not IsDBNull(Rd("tb1_T101")), String.Format("{0:###,###,###,##0}", Rd("tb1_T101")), "0")
        Me.CheckLabel19.Text = IIf(Not IsDBNull(Rd("tb1_CHK19")), Rd("tb1_CHK19"), "")
        Me.CheckLabel20.Text = IIf(Not IsDBNull(Rd("tb1_CHK20")), Rd("tb1_CHK20"), "")

        ' Group 11 reads tb1_T111 to tb1_T117. These could be mistaken for group 1 slot 11, but no
        ' slot goes past 7, so a three-digit name always splits as a two-digit group plus one slot
        ' digit.
        Me.AmountBox111.Text = IIf(Not IsDBNull(Rd("tb1_T111")), String.Format("{0:###,###,###,##0}", Rd("tb1_T111")), "0")
        Me.AmountBox112.Text = IIf(Not IsDBNull(Rd("tb1_T112")), String.Format("{0:###,###,###,##0}", Rd("tb1_T112")), "0")
        Me.AmountBox114.Text = IIf(Not IsDBNull(Rd("tb1_T114")), String.Format("{0:###,###,###,##0}", Rd("tb1_T114")), "0")
        Me.AmountBox115.Text = IIf(Not IsDBNull(Rd("tb1_T115")), String.Format("{0:###,###,###,##0}", Rd("tb1_T115")), "0")
        Me.AmountBox113.Text = IIf(Not IsDBNull(Rd("tb1_T113")), String.Format("{0:###,###,###,##0}", Rd("tb1_T113")), "0")
        Me.AmountBox116.Text = IIf(Not IsDBNull(Rd("tb1_T116")), String.Format("{0:###,###,###,##0}", Rd("tb1_T116")), "0")
        Me.AmountBox117.Text = IIf(Not IsDBNull(Rd("tb1_T117")), String.Format("{0:###,###,###,##0}", Rd("tb1_T117")), "0")
        Me.CheckLabel21.Text = IIf(Not IsDBNull(Rd("tb1_CHK21")), Rd("tb1_CHK21"), "")
        Me.CheckLabel22.Text = IIf(Not IsDBNull(Rd("tb1_CHK22")), Rd("tb1_CHK22"), "")

        Me.AmountBox122.Text = IIf(Not IsDBNull(Rd("tb1_T122")), String.Format("{0:###,###,###,##0}", Rd("tb1_T122")), "0")
        Me.AmountBox124.Text = IIf(Not IsDBNull(Rd("tb1_T124")), String.Format("{0:###,###,###,##0}", Rd("tb1_T124")), "0")
        Me.AmountBox125.Text = IIf(Not IsDBNull(Rd("tb1_T125")), String.Format("{0:###,###,###,##0}", Rd("tb1_T125")), "0")
        Me.AmountBox123.Text = IIf(Not IsDBNull(Rd("tb1_T123")), String.Format("{0:###,###,###,##0}", Rd("tb1_T123")), "0")
        Me.AmountBox126.Text = IIf(Not IsDBNull(Rd("tb1_T126")), String.Format("{0:###,###,###,##0}", Rd("tb1_T126")), "0")
        Me.AmountBox127.Text = IIf(Not IsDBNull(Rd("tb1_T127")), String.Format("{0:###,###,###,##0}", Rd("tb1_T127")), "0")
        Me.AmountBox121.Text = IIf(Not IsDBNull(Rd("tb1_T121")), String.Format("{0:###,###,###,##0}", Rd("tb1_T121")), "0")
        ' Group 12's marks, tb1_CHK23 and tb1_CHK24, fill the last CheckLabel controls. CheckLabel
        ' numbering runs without gaps from 15 to 24 across groups 8 to 12.
        Me.CheckLabel23.Text = IIf(Not IsDBNull(Rd("tb1_CHK23")), Rd("tb1_CHK23"), "")
        Me.CheckLabel24.Text = IIf(Not IsDBNull(Rd("tb1_CHK24")), Rd("tb1_CHK24"), "")

        ' From group 13 on, the page returns to GroupNValue and GroupNStatus naming with the group
        ' number written in full, so tb1_T131 goes to Group13Value1 and tb1_CHK25 to
        ' Group13Status1.
        Me.Group13Value1.Text = IIf(Not IsDBNull(Rd("tb1_T131")), String.Format("{0:###,###,###,##0}", Rd("tb1_T131")), "0")
        Me.Group13Value2.Text = IIf(Not IsDBNull(Rd("tb1_T132")), String.Format("{0:###,###,###,##0}", Rd("tb1_T132")), "0")
        Me.Group13Value4.Text = IIf(Not IsDBNull(Rd("tb1_T134")), String.Format("{0:###,###,###,##0}", Rd("tb1_T134")), "0")
        Me.Group13Value5.Text = IIf(Not IsDBNull(Rd("tb1_T135")), String.Format("{0:###,###,###,##0}", Rd("tb1_T135")), "0")
        Me.Group13Value3.Text = IIf(Not IsDBNull(Rd("tb1_T133")), String.Format("{0:###,###,###,##0}", Rd("tb1_T133")), "0")
        Me.Group13Value6.Text = IIf(Not IsDBNull(Rd("tb1_T136")), String.Format("{0:###,###,###,##0}", Rd("tb1_T136")), "0")
        Me.Group13Value7.Text = IIf(Not IsDBNull(Rd("tb1_T137")), String.Format("{0:###,###,###,##0}", Rd("tb1_T137")), "0")
        Me.Group13Status1.Text = IIf(Not IsDBNull(Rd("tb1_CHK25")), Rd("tb1_CHK25"), "")
        Me.Group13Status2.Text = IIf(Not IsDBNull(Rd("tb1_CHK26")), Rd("tb1_CHK26"), "")

        ' Group 14 starts at slot 2 and fills slot 1 last, after slot 7. All seven slots are still
        ' covered, so no label in this group keeps text from an earlier state.
        Me.Group14Value2.Text = IIf(Not IsDBNull(Rd("tb1_T142")), String.Format("{0:###,###,###,##0}", Rd("tb1_T142")), "0")
        Me.Group14Value4.Text = IIf(Not IsDBNull(Rd("tb1_T144")), String.Format("{0:###,###,###,##0}", Rd("tb1_T144")), "0")
        Me.Group14Value5.Text = IIf(Not IsDBNull(Rd("tb1_T145")), String.Format("{0:###,###,###,##0}", Rd("tb1_T145")), "0")
        Me.Group14Value3.Text = IIf(Not IsDBNull(Rd("tb1_T143")), String.Format("{0:###,###,###,##0}", Rd("tb1_T143")), "0")
        Me.Group14Value6.Text = IIf(Not IsDBNull(Rd("tb1_T146")), String.Format("{0:###,###,###,##0}", Rd("tb1_T146")), "0")
        Me.Group14Value7.Text = IIf(Not IsDBNull(Rd("tb1_T147")), String.Format("{0:###,###,###,##0}", Rd("tb1_T147")), "0")
        Me.Group14Value1.Text = IIf(Not IsDBNull(Rd("tb1_T141")), String.Format("{0:###,###,###,##0}", Rd("tb1_T141")), "0")
        Me.Group14Status1.Text = IIf(Not IsDBNull(Rd("tb1_CHK27")), Rd("tb1_CHK27"), "")
        Me.Group14Status2.Text = IIf(Not IsDBNull(Rd("tb1_CHK28")), Rd("tb1_CHK28"), "")

        Me.Group15Value1.Text = IIf(Not IsDBNull(Rd("tb1_T151")), String.Format("{0:###,###,###,##0}", Rd("tb1_T151")), "0")
        Me.Group15Value2.Text = IIf(Not IsDBNull(Rd("tb1_T152")), String.Format("{0:###,###,###,##0}", Rd("tb1_T152")), "0")
        Me.Group15Value4.Text = IIf(Not IsDBNull(Rd("tb1_T154")), String.Format("{0:###,###,###,##0}", Rd("tb1_T154")), "0")
        Me.Group15Value5.Text = IIf(Not IsDBNull(Rd("tb1_T155")), String.Format("{0:###,###,###,##0}", Rd("tb1_T155")), "0")
        Me.Group15Value3.Text = IIf(Not IsDBNull(Rd("tb1_T153")), String.Format("{0:###,###,###,##0}", Rd("tb1_T153")), "0")
        Me.Group15Value6.Text = IIf(Not IsDBNull(Rd("tb1_T156")), String.Format("{0:###,###,###,##0}", Rd("tb1_T156")), "0")
        Me.Group15Value7.Text = IIf(Not IsDBNull(Rd("tb1_T157")), String.Format("{0:###,###,###,##0}", Rd("tb1_T157")), "0")
        Me.Group15Status1.Text = IIf(Not IsDBNull(Rd("tb1_CHK29")), Rd("tb1_CHK29"), "")
        ' tb1_CHK30 is the last mark column. Across the fifteen groups the method fills 105 amount
        ' fields and 30 mark fields, so adding a group means seven more tb1_T columns and two more
        ' tb1_CHK columns in the query.
        Me.Group15Status2.Text = IIf(Not IsDBNull(Rd("tb1_CHK30")), Rd("tb1_CHK30"), "")


        'アップデートチェック値をスタティック化
        _updateCheck(0) = ""
        ' This value is read at load time so that a later save can compare it with the row's
        ' current value and notice a change made by someone else in between.
        _updateCheck(1) = Rd("tb1_UPDCHK")
        ' The session holds only one UpdChk entry. Loading a second record in the same session
        ' replaces the value kept for the first.
        Session("UpdChk") = _updateCheck

        ' Only True is ever returned. An unread row or a missing column ends in an exception
        ' instead of a False result.
        Gamen_Set = True

    End Function

End Class
