' Fills this page's year box and a grid of 130 amount text boxes from the current row of an ODBC
' data reader, then records that row's update-check value in session state. The reader must
' already be positioned on a row by a successful Read; this routine never advances it. The grid
' columns follow one naming scheme: tb1_T, then a group number from 1 to 26, then a slot digit
' from 1 to 5. Each group's five slots fill five text boxes in slot order. Every amount passes
' through the same null-or-format expression, so the grid shows "0" for a null amount and never
' shows blank.
Imports System.Data.Odbc
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Public Class 退職振替画
    Inherits System.Web.UI.Page

    '*** 画面項目セット処理 ***
    Private Function Gamen_Set(Rd As OdbcDataReader) As Boolean

        ' The year is copied raw, with no number format, so a value such as 2024 shows without a
        ' separator, and a null year shows an empty box rather than "0". IIf returns Object, so
        ' the assignment relies on implicit conversion to String.
        NENDO.Text = IIf(Not IsDBNull(Rd("tb1_NENDO")), Rd("tb1_NENDO"), "")      '年度

        ' IIf is an ordinary function, so both branches are evaluated before the test is applied,
        ' and the column is read twice even for nulls. That is harmless because String.Format
        ' gives an empty string for DBNull rather than throwing. The pattern "###,###,###,##0"
        ' groups digits in threes and forces at least one digit. For example, 1234567 becomes
        ' "1,234,567", 0 becomes "0", and -1500 becomes "-1,500". The separator comes from the
        ' current culture. A missing column name makes the indexer throw instead of returning
        ' null.
        Row1Input1.Text = IIf(Not IsDBNull(Rd("tb1_T11")), String.Format("{0:###,###,###,##0}", Rd("tb1_T11")), "0")
        ' Slots 2 to 5 of group 1 follow the same rule. A fractional amount loses its decimals
        ' because the pattern has no decimal part, and it is rounded. For example, 1234.56 shows
        ' as "1,235" and 999.4 shows as "999".
        Row1Input2.Text = IIf(Not IsDBNull(Rd("tb1_T12")), String.Format("{0:###,###,###,##0}", Rd("tb1_T12")), "0")
        Row1Input3.Text = IIf(Not IsDBNull(Rd("tb1_T13")), String.Format("{0:###,###,###,##0}", Rd("tb1_T13")), "0")
        Row1Input4.Text = IIf(Not IsDBNull(Rd("tb1_T14")), String.Format("{0:###,###,###,##0}", Rd("tb1_T14")), "0")
        Row1Input5.Text = IIf(Not IsDBNull(Rd("tb1_T15")), String.Format("{0:###,###,###,##0}", Rd("tb1_T15")), "0")

        ' Group 2 fills the Elderly boxes. The tens digit of the column number picks the group and
        ' the units digit picks the box. For example, tb1_T23 goes to ElderlyInput3.
        ElderlyInput1.Text = IIf(Not IsDBNull(Rd("tb1_T21")), String.Format("{0:###,###,###,##0}", Rd("tb1_T21")), "0")
        ElderlyInput2.Text = IIf(Not IsDBNull(Rd("tb1_T22")), String.Format("{0:###,###,###,##0}", Rd("tb1_T22")), "0")
        ElderlyInput3.Text = IIf(Not IsDBNull(Rd("tb1_T23")), String.Format("{0:###,###,###,##0}", Rd("tb1_T23")), "0")
        ElderlyInput4.Text = IIf(Not IsDBNull(Rd("tb1_T24")), String.Format("{0:###,###,###,##0}", Rd("tb1_T24")), "0")
        ElderlyInput5.Text = IIf(Not IsDBNull(Rd("tb1_T25")), String.Format("{0:###,###,###,##0}", Rd("tb1_T25")), "0")

        ' Group 3 feeds the Section3 fields. A value needing more than the nine grouped places
        ' still formats fully. For example, 12345678901 becomes "12,345,678,901".
        Section3Field1.Text = IIf(Not IsDBNull(Rd("tb1_T31")), String.Format("{0:###,###,###,##0}", Rd("tb1_T31")), "0")
        Section3Field2.Text = IIf(Not IsDBNull(Rd("tb1_T32")), String.Format("{0:###,###,###,##0}", Rd("tb1_T32")), "0")
        Section3Field3.Text = IIf(Not IsDBNull(Rd("tb1_T33")), String.Format("{0:###,###,###,##0}", Rd("tb1_T33")), "0")
        Section3Field4.Text = IIf(Not IsDBNull(Rd("tb1_T34")), String.Format("{0:###,###,###,##0}", Rd("tb1_T34")), "0")
        Section3Field5.Text = IIf(Not IsDBNull(Rd("tb1_T35")), String.Format("{0:###,###,###,##0}", Rd("tb1_T35")), "0")

        ' Group 4 feeds boxes suffixed "2", such as InfantInput12, which are separate controls
        ' from the InfantInput1 to InfantInput5 set filled by group 15. Editing one set does not
        ' touch the other.
        InfantInput12.Text = IIf(Not IsDBNull(Rd("tb1_T41")), String.Format("{0:###,###,###,##0}", Rd("tb1_T41")), "0")
        InfantInput22.Text = IIf(Not IsDBNull(Rd("tb1_T42")), String.Format("{0:###,###,###,##0}", Rd("tb1_T42")), "0")
        InfantInput32.Text = IIf(Not IsDBNull(Rd("tb1_T43")), String.Format("{0:###,###,###,##0}", Rd("tb1_T43")), "0")
        InfantInput42.Text = IIf(Not IsDBNull(Rd("tb1_T44")), String.Format("{0:###,###,###,##0}", Rd("tb1_T44")), "0")
        InfantInput52.Text = IIf(Not IsDBNull(Rd("tb1_T45")), String.Format("{0:###,###,###,##0}", Rd("tb1_T45")), "0")

        ' Group 5 fills the Mother boxes in slot order. The "0" fallback here is a plain string,
        ' so a null and a stored zero both display as "0" and look the same.
        MotherInput1.Text = IIf(Not IsDBNull(Rd("tb1_T51")), String.Format("{0:###,###,###,##0}", Rd("tb1_T51")), "0")
        MotherInput2.Text = IIf(Not IsDBNull(Rd("tb1_T52")), String.Format("{0:###,###,###,##0}", Rd("tb1_T52")), "0")
        MotherInput3.Text = IIf(Not IsDBNull(Rd("tb1_T53")), String.Format("{0:###,###,###,##0}", Rd("tb1_T53")), "0")
        MotherInput4.Text = IIf(Not IsDBNull(Rd("tb1_T54")), String.Format("{0:###,###,###,##0}", Rd("tb1_T54")), "0")
        MotherInput5.Text = IIf(Not IsDBNull(Rd("tb1_T55")), String.Format("{0:###,###,###,##0}", Rd("tb1_T55")), "0")

        ' Group 6 feeds the Section6 fields, using the same null and format handling as above.
        Section6Field1.Text = IIf(Not IsDBNull(Rd("tb1_T61")), String.Format("{0:###,###,###,##0}", Rd("tb1_T61")), "0")
        Section6Field2.Text = IIf(Not IsDBNull(Rd("tb1_T62")), String.Format("{0:###,###,###,##0}", Rd("tb1_T62")), "0")
        Section6Field3.Text = IIf(Not IsDBNull(Rd("tb1_T63")), String.Format("{0:###,###,###,##0}", Rd("tb1_T63")), "0")
        Section6Field4.Text = IIf(Not IsDBNull(Rd("tb1_T64")), String.Format("{0:###,###,###,##0}", Rd("tb1_T64")), "0")
        Section6Field5.Text = IIf(Not IsDBNull(Rd("tb1_T65")), String.Format("{0:###,###,###,##0}", Rd("tb1_T65")), "0")

        ' Group 7 fills the Other boxes. Groups 8 and 9 use the prefixes Other1 and Other2, so the
        ' suffix number does not match the group number.
        OtherInput1.Text = IIf(Not IsDBNull(Rd("tb1_T71")), String.Format("{0:###,###,###,##0}", Rd("tb1_T71")), "0")
        OtherInput2.Text = IIf(Not IsDBNull(Rd("tb1_T72")), String.Format("{0:###,###,###,##0}", Rd("tb1_T72")), "0")
        OtherInput3.Text = IIf(Not IsDBNull(Rd("tb1_T73")), String.Format("{0:###,###,###,##0}", Rd("tb1_T73")), "0")
        OtherInput4.Text = IIf(Not IsDBNull(Rd("tb1_T74")), String.Format("{0:###,###,###,##0}", Rd("tb1_T74")), "0")
        OtherInput5.Text = IIf(Not IsDBNull(Rd("tb1_T75")), String.Format("{0:###,###,###,##0}", Rd("tb1_T75")), "0")

        ' Group 8 fills Other1Input1 to Other1Input5, matching columns tb1_T81 to tb1_T85.
        Other1Input1.Text = IIf(Not IsDBNull(Rd("tb1_T81")), String.Format("{0:###,###,###,##0}", Rd("tb1_T81")), "0")
        Other1Input2.Text = IIf(Not IsDBNull(Rd("tb1_T82")), String.Format("{0:###,###,###,##0}", Rd("tb1_T82")), "0")
        Other1Input3.Text = IIf(Not IsDBNull(Rd("tb1_T83")), String.Format("{0:###,###,###,##0}", Rd("tb1_T83")), "0")
        Other1Input4.Text = IIf(Not IsDBNull(Rd("tb1_T84")), String.Format("{0:###,###,###,##0}", Rd("tb1_T84")), "0")
        Other1Input5.Text = IIf(Not IsDBNull(Rd("tb1_T85")), String.Format("{0:###,###,###,##0}", Rd("tb1_T85")), "0")

        ' Group 9 fills Other2Input1 to Other2Input5, matching columns tb1_T91 to tb1_T95.
        Other2Input1.Text = IIf(Not IsDBNull(Rd("tb1_T91")), String.Format("{0:###,###,###,##0}", Rd("tb1_T91")), "0")
        Other2Input2.Text = IIf(Not IsDBNull(Rd("tb1_T92")), String.Format("{0:###,###,###,##0}", Rd("tb1_T92")), "0")
        Other2Input3.Text = IIf(Not IsDBNull(Rd("tb1_T93")), String.Format("{0:###,###,###,##0}", Rd("tb1_T93")), "0")
        Other2Input4.Text = IIf(Not IsDBNull(Rd("tb1_T94")), String.Format("{0:###,###,###,##0}", Rd("tb1_T94")), "0")
        Other2Input5.Text = IIf(Not IsDBNull(Rd("tb1_T95")), String.Format("{0:###,###,###,##0}", Rd("tb1_T95")), "0")

        ' From group 10 onward the group number has two digits, so the column names grow to three
        ' digits. For example, tb1_T101 is group 10, slot 1, not group 1, slot 01.
        GeneralInput1.Text = IIf(Not IsDBNull(Rd("tb1_T101")), String.Format("{0:###,###,###,##0}", Rd("tb1_T101")), "0")
        GeneralInput2.Text = IIf(Not IsDBNull(Rd("tb1_T102")), String.Format("{0:###,###,###,##0}", Rd("tb1_T102")), "0")
        GeneralInput3.Text = IIf(Not IsDBNull(Rd("tb1_T103")), String.Format("{0:###,###,###,##0}", Rd("tb1_T103")), "0")
        GeneralInput4.Text = IIf(Not IsDBNull(Rd("tb1_T104")), String.Format("{0:###,###,###,##0}", Rd("tb1_T104")), "0")
        GeneralInput5.Text = IIf(Not IsDBNull(Rd("tb1_T105")), String.Format("{0:###,###,###,##0}", Rd("tb1_T105")), "0")

        ' Group 11 fills the Extra boxes, following the same three-digit column scheme.
        ExtraInput1.Text = IIf(Not IsDBNull(Rd("tb1_T111")), String.Format("{0:###,###,###,##0}", Rd("tb1_T111")), "0")
        ExtraInput2.Text = IIf(Not IsDBNull(Rd("tb1_T112")), String.Format("{0:###,###,###,##0}", Rd("tb1_T112")), "0")
        ExtraInput3.Text = IIf(Not IsDBNull(Rd("tb1_T113")), String.Format("{0:###,###,###,##0}", Rd("tb1_T113")), "0")
        ExtraInput4.Text = IIf(Not IsDBNull(Rd("tb1_T114")), String.Format("{0:###,###,###,##0}", Rd("tb1_T114")), "0")
        ExtraInput5.Text = IIf(Not IsDBNull(Rd("tb1_T115")), String.Format("{0:###,###,###,##0}", Rd("tb1_T115")), "0")

        ' Group 12 fills the Last boxes despite their name, and further groups follow up to 26.
        LastInput1.Text = IIf(Not IsDBNull(Rd("tb1_T121")), String.Format("{0:###,###,###,##0}", Rd("tb1_T121")), "0")
        LastInput2.Text = IIf(Not IsDBNull(Rd("tb1_T122")), String.Format("{0:###,###,###,##0}", Rd("tb1_T122")), "0")
        LastInput3.Text = IIf(Not IsDBNull(Rd("tb1_T123")), String.Format("{0:###,###,###,##0}", Rd("tb1_T123")), "0")
        LastInput4.Text = IIf(Not IsDBNull(Rd("tb1_T124")), String.Format("{0:###,###,###,##0}", Rd("tb1_T124")), "0")
        LastInput5.Text = IIf(Not IsDBNull(Rd("tb1_T125")), String.Format("{0:###,###,###,##0}", Rd("tb1_T125")), "0")

        ' Group 13 fills the ElderlyDisability boxes, with columns tb1_T131 to tb1_T135.
        ElderlyDisabilityInput1.Text = IIf(Not IsDBNull(Rd("tb1_T131")), String.Format("{0:###,###,###,##0}", Rd("tb1_T131")), "0")
        ElderlyDisabilityInput2.Text = IIf(Not IsDBNull(Rd("tb1_T132")), String.Format("{0:###,###,###,##0}", Rd("tb1_T132")), "0")
        ElderlyDisabilityInput3.Text = IIf(Not IsDBNull(Rd("tb1_T133")), String.Format("{0:###,###,###,##0}", Rd("tb1_T133")), "0")
        ElderlyDisabilityInput4.Text = IIf(Not IsDBNull(Rd("tb1_T134")), String.Format("{0:###,###,###,##0}", Rd("tb1_T134")), "0")
        ElderlyDisabilityInput5.Text = IIf(Not IsDBNull(Rd("tb1_T135")), String.Format("{0:###,###,###,##0}", Rd("tb1_T135")), "0")

        ' Group 14 feeds the Section14 fields.
        Section14Field1.Text = IIf(Not IsDBNull(Rd("tb1_T141")), String.Format("{0:###,###,###,##0}", Rd("tb1_T141")), "0")
        Section14Field2.Text = IIf(Not IsDBNull(Rd("tb1_T142")), String.Format("{0:###,###,###,##0}", Rd("tb1_T142")), "0")
        Section14Field3.Text = IIf(Not IsDBNull(Rd("tb1_T143")), String.Format("{0:###,###,###,##0}", Rd("tb1_T143")), "0")
        Section14Field4.Text = IIf(Not IsDBNull(Rd("tb1_T144")), String.Format("{0:###,###,###,##0}", Rd("tb1_T144")), "0")
        Section14Field5.Text = IIf(Not IsDBNull(Rd("tb1_T145")), String.Format("{0:###,###,###,##0}", Rd("tb1_T145")), "0")

        ' Group 15 feeds InfantInput1 to InfantInput5. Do not confuse these with the
        ' InfantInput12-style boxes filled from group 4.
        InfantInput1.Text = IIf(Not IsDBNull(Rd("tb1_T151")), String.Format("{0:###,###,###,##0}", Rd("tb1_T151")), "0")
        InfantInput2.Text = IIf(Not IsDBNull(Rd("tb1_T152")), String.Format("{0:###,###,###,##0}", Rd("tb1_T152")), "0")
        InfantInput3.Text = IIf(Not IsDBNull(Rd("tb1_T153")), String.Format("{0:###,###,###,##0}", Rd("tb1_T153")), "0")
        InfantInput4.Text = IIf(Not IsDBNull(Rd("tb1_T154")), String.Format("{0:###,###,###,##0}", Rd("tb1_T154")), "0")
        InfantInput5.Text = IIf(Not IsDBNull(Rd("tb1_T155")), String.Format("{0:###,###,###,##0}", Rd("tb1_T155")), "0")

        ' Group 16 fills the MotherHousehold boxes, with columns tb1_T161 to tb1_T165.
        MotherHouseholdInput1.Text = IIf(Not IsDBNull(Rd("tb1_T161")), String.Format("{0:###,###,###,##0}", Rd("tb1_T161")), "0")
        MotherHouseholdInput2.Text = IIf(Not IsDBNull(Rd("tb1_T162")), String.Format("{0:###,###,###,##0}", Rd("tb1_T162")), "0")
        MotherHouseholdInput3.Text = IIf(Not IsDBNull(Rd("tb1_T163")), String.Format("{0:###,###,###,##0}", Rd("tb1_T163")), "0")
        MotherHouseholdInput4.Text = IIf(Not IsDBNull(Rd("tb1_T164")), String.Format("{0:###,###,###,##0}", Rd("tb1_T164")), "0")
        MotherHouseholdInput5.Text = IIf(Not IsDBNull(Rd("tb1_T165")), String.Format("{0:###,###,###,##0}", Rd("tb1_T165")), "0")

        ' Group 17 fills the FatherHousehold boxes, with columns tb1_T171 to tb1_T175.
        FatherHouseholdInput1.Text = IIf(Not IsDBNull(Rd("tb1_T171")), String.Format("{0:###,###,###,##0}", Rd("tb1_T171")), "0")
        FatherHouseholdInput2.Text = IIf(Not IsDBNull(Rd("tb1_T172")), String.Format("{0:###,###,###,##0}", Rd("tb1_T172")), "0")
        FatherHouseholdInput3.Text = IIf(Not IsDBNull(Rd("tb1_T173")), String.Format("{0:###,###,###,##0}", Rd("tb1_T173")), "0")
        FatherHouseholdInput4.Text = IIf(Not IsDBNull(Rd("tb1_T174")), String.Format("{0:###,###,###,##0}", Rd("tb1_T174")), "0")
        FatherHouseholdInput5.Text = IIf(Not IsDBNull(Rd("tb1_T175")), String.Format("{0:###,###,###,##0}", Rd("tb1_T175")), "0")

        ' Group 18 feeds the Section18 fields.
        Section18Field1.Text = IIf(Not IsDBNull(Rd("tb1_T181")), String.Format("{0:###,###,###,##0}", Rd("tb1_T181")), "0")
        Section18Field2.Text = IIf(Not IsDBNull(Rd("tb1_T182")), String.Format("{0:###,###,###,##0}", Rd("tb1_T182")), "0")
        Section18Field3.Text = IIf(Not IsDBNull(Rd("tb1_T183")), String.Format("{0:###,###,###,##0}", Rd("tb1_T183")), "0")
        Section18Field4.Text = IIf(Not IsDBNull(Rd("tb1_T184")), String.Format("{0:###,###,###,##0}", Rd("tb1_T184")), "0")
        Section18Field5.Text = IIf(Not IsDBNull(Rd("tb1_T185")), String.Format("{0:###,###,###,##0}", Rd("tb1_T185")), "0")

        ' Groups 19 to 24 use the Group1 to Group6 prefixes, so the prefix number is the group
        ' number minus 18. For example, tb1_T215 is group 21, slot 5, and goes to Group3Input5.
        Group1Input1.Text = IIf(Not IsDBNull(Rd("tb1_T191")), String.Format("{0:###,###,###,##0}", Rd("tb1_T191")), "0")
        Group1Input2.Text = IIf(Not IsDBNull(Rd("tb1_T192")), String.Format("{0:###,###,###,##0}", Rd("tb1_T192")), "0")
        Group1Input3.Text = IIf(Not IsDBNull(Rd("tb1_T193")), String.Format("{0:###,###,###,##0}", Rd("tb1_T193")), "0")
        Group1Input4.Text = IIf(Not IsDBNull(Rd("tb1_T194")), String.Format("{0:###,###,###,##0}", Rd("tb1_T194")), "0")
        Group1Input5.Text = IIf(Not IsDBNull(Rd("tb1_T195")), String.Format("{0:###,###,###,##0}", Rd("tb1_T195")), "0")

        ' Group 20 maps to the Group2 boxes.
        Group2Input1.Text = IIf(Not IsDBNull(Rd("tb1_T201")), String.Format("{0:###,###,###,##0}", Rd("tb1_T201")), "0")
        Group2Input2.Text = IIf(Not IsDBNull(Rd("tb1_T202")), String.Format("{0:###,###,###,##0}", Rd("tb1_T202")), "0")
        Group2Input3.Text = IIf(Not IsDBNull(Rd("tb1_T203")), String.Format("{0:###,###,###,##0}", Rd("tb1_T203")), "0")
        Group2Input4.Text = IIf(Not IsDBNull(Rd("tb1_T204")), String.Format("{0:###,###,###,##0}", Rd("tb1_T204")), "0")
        Group2Input5.Text = IIf(Not IsDBNull(Rd("tb1_T205")), String.Format("{0:###,###,###,##0}", Rd("tb1_T205")), "0")

        ' Group 21 maps to the Group3 boxes.
        Group3Input1.Text = IIf(Not IsDBNull(Rd("tb1_T211")), String.Format("{0:###,###,###,##0}", Rd("tb1_T211")), "0")
        Group3Input2.Text = IIf(Not IsDBNull(Rd("tb1_T212")), String.Format("{0:###,###,###,##0}", Rd("tb1_T212")), "0")
        Group3Input3.Text = IIf(Not IsDBNull(Rd("tb1_T213")), String.Format("{0:###,###,###,##0}", Rd("tb1_T213")), "0")
        Group3Input4.Text = IIf(Not IsDBNull(Rd("tb1_T214")), String.Format("{0:###,###,###,##0}", Rd("tb1_T214")), "0")
        Group3Input5.Text = IIf(Not IsDBNull(Rd("tb1_T215")), String.Format("{0:###,###,###,##0}", Rd("tb1_T215")), "0")

        ' Group 22 maps to the Group4 boxes.
        Group4Input1.Text = IIf(Not IsDBNull(Rd("tb1_T221")), String.Format("{0:###,###,###,##0}", Rd("tb1_T221")), "0")
        Group4Input2.Text = IIf(Not IsDBNull(Rd("tb1_T222")), String.Format("{0:###,###,###,##0}", Rd("tb1_T222")), "0")
        Group4Input3.Text = IIf(Not IsDBNull(Rd("tb1_T223")), String.Format("{0:###,###,###,##0}", Rd("tb1_T223")), "0")
        Group4Input4.Text = IIf(Not IsDBNull(Rd("tb1_T224")), String.Format("{0:###,###,###,##0}", Rd("tb1_T224")), "0")
        Group4Input5.Text = IIf(Not IsDBNull(Rd("tb1_T225")), String.Format("{0:###,###,###,##0}", Rd("tb1_T225")), "0")

        ' Group 23 maps to the Group5 boxes.
        Group5Input1.Text = IIf(Not IsDBNull(Rd("tb1_T231")), String.Format("{0:###,###,###,##0}", Rd("tb1_T231")), "0")
        Group5Input2.Text = IIf(Not IsDBNull(Rd("tb1_T232")), String.Format("{0:###,###,###,##0}", Rd("tb1_T232")), "0")
        Group5Input3.Text = IIf(Not IsDBNull(Rd("tb1_T233")), String.Format("{0:###,###,###,##0}", Rd("tb1_T233")), "0")
        Group5Input4.Text = IIf(Not IsDBNull(Rd("tb1_T234")), String.Format("{0:###,###,###,##0}", Rd("tb1_T234")), "0")
        Group5Input5.Text = IIf(Not IsDBNull(Rd("tb1_T235")), String.Format("{0:###,###,###,##0}", Rd("tb1_T235")), "0")

        ' Group 24 maps to the Group6 boxes.
        Group6Input1.Text = IIf(Not IsDBNull(Rd("tb1_T241")), String.Format("{0:###,###,###,##0}", Rd("tb1_T241")), "0")
        Group6Input2.Text = IIf(Not IsDBNull(Rd("tb1_T242")), String.Format("{0:###,###,###,##0}", Rd("tb1_T242")), "0")
        Group6Input3.Text = IIf(Not IsDBNull(Rd("tb1_T243")), String.Format("{0:###,###,###,##0}", Rd("tb1_T243")), "0")
        Group6Input4.Text = IIf(Not IsDBNull(Rd("tb1_T244")), String.Format("{0:###,###,###,##0}", Rd("tb1_T244")), "0")
        Group6Input5.Text = IIf(Not IsDBNull(Rd("tb1_T245")), String.Format("{0:###,###,###,##0}", Rd("tb1_T245")), "0")

        ' Slot 1 of group 25 goes to a box named FooterInput, while slots 2 to 5 go to the
        ' Section25 fields. Renaming either control must keep this column pairing.
        FooterInput.Text = IIf(Not IsDBNull(Rd("tb1_T251")), String.Format("{0:###,###,###,##0}", Rd("tb1_T251")), "0")
        Section25Field2.Text = IIf(Not IsDBNull(Rd("tb1_T252")), String.Format("{0:###,###,###,##0}", Rd("tb1_T252")), "0")
        Section25Field3.Text = IIf(Not IsDBNull(Rd("tb1_T253")), String.Format("{0:###,###,###,##0}", Rd("tb1_T253")), "0")
        Section25Field4.Text = IIf(Not IsDBNull(Rd("tb1_T254")), String.Format("{0:###,###,###,##0}", Rd("tb1_T254")), "0")
        Section25Field5.Text = IIf(Not IsDBNull(Rd("tb1_T255")), String.Format("{0:###,###,###,##0}", Rd("tb1_T255")), "0")

        ' Group 26 is the last group read, and it feeds the Section26 fields.
        Section26Field1.Text = IIf(Not IsDBNull(Rd("tb1_T261")), String.Format("{0:###,###,###,##0}", Rd("tb1_T261")), "0")
        Section26Field2.Text = IIf(Not IsDBNull(Rd("tb1_T262")), String.Format("{0:###,###,###,##0}", Rd("tb1_T262")), "0")
        Section26Field3.Text = IIf(Not IsDBNull(Rd("tb1_T263")), String.Format("{0:###,###,###,##0}", Rd("tb1_T263")), "0")
        Section26Field4.Text = IIf(Not IsDBNull(Rd("tb1_T264")), String.Format("{0:###,###,###,##0}", Rd("tb1_T264")), "0")
        Section26Field5.Text = IIf(Not IsDBNull(Rd("tb1_T265")), String.Format("{0:###,###,###,##0}", Rd("tb1_T265")), "0")

        '更新チェック用 画面変更前データを保持
        _updateCheckFlags(0) = ""
        ' Slot 0 is blanked and slot 1 takes the row's update-check value directly. Unlike the
        ' display fields, there is no DBNull test or formatting here, so a null is passed through
        ' as whatever the array's element type accepts.
        _updateCheckFlags(1) = Rd("tb1_UPDCHK")

        '更新チェック用 セッション領域に保存
        Session("UpdChk") = _updateCheckFlags

        ' Every path that reaches this point returns True. A missing column or a failed conversion
        ' surfaces as an exception instead of a False result.
        Return True

    End Function

End Class
