Imports System.Data.Odbc

Partial Public Class 保険給付画
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' 該当データを設定
    ''' </summary>
    ''' <param name="Rd">リーダー</param>
    ''' <returns>True</returns>
    Private Function Gamen_Set( _
                             ByVal Rd As OdbcDataReader _
                            ) As Boolean

        ' IIf is an ordinary function, so both of its branches are evaluated before it picks one.
        ' The column is read and String.Format runs even when the value is DBNull; only that
        ' result is thrown away and "0" is used.
        Me.InputRow1Col1.Text = IIf(Not IsDBNull(Rd("tb1_T11")), String.Format("{0:###,###,##0}", Rd("tb1_T11")), "0")
        ' The reader must already be on a row, meaning Read was called and returned True, before
        ' this method runs. Every Rd(name) below reads from that current row. With no current row,
        ' the first read throws before any box changes.
        Me.InputRow1Col2.Text = IIf(Not IsDBNull(Rd("tb1_T12")), String.Format("{0:###,###,##0}", Rd("tb1_T12")), "0")
        ' The longer pattern in columns 3 to 6 gives the same text as the shorter one. A custom
        ' numeric format never truncates integer digits, so 12345678901 prints in full under
        ' either pattern.
        Me.InputRow1Col3.Text = IIf(Not IsDBNull(Rd("tb1_T13")), String.Format("{0:###,###,###,##0}", Rd("tb1_T13")), "0")
        ' No format provider is passed to String.Format, so the group separator comes from the
        ' current thread's culture. Under a culture that groups with commas, 1234567 becomes
        ' "1,234,567" and 999 stays "999".
        Me.InputRow2Col1.Text = IIf(Not IsDBNull(Rd("tb1_T21")), String.Format("{0:###,###,##0}", Rd("tb1_T21")), "0")
        ' The pattern has no decimal point, so a value with a fraction is rounded to a whole
        ' number when shown. For example, 1234.4 appears as "1,234", so any fraction stored in the
        ' column does not appear in the box.
        Me.InputRow2Col2.Text = IIf(Not IsDBNull(Rd("tb1_T22")), String.Format("{0:###,###,##0}", Rd("tb1_T22")), "0")
        ' The pattern has a single section, so a negative value gets a leading minus sign and the
        ' same grouping. For example, -1500 appears as "-1,500".
        Me.InputRow2Col3.Text = IIf(Not IsDBNull(Rd("tb1_T23")), String.Format("{0:###,###,###,##0}", Rd("tb1_T23")), "0")
        ' Rd(name) looks the name up in the reader's result set. If the query did not select that
        ' name, IndexOutOfRangeException is raised here. The method then stops with the boxes
        ' above already holding the new record's values and the boxes below unchanged.
        Me.InputRow3Col1.Text = IIf(Not IsDBNull(Rd("tb1_T31")), String.Format("{0:###,###,##0}", Rd("tb1_T31")), "0")
        ' For a non-null value, the same line looks up the column by name twice: once inside
        ' IsDBNull and once as the argument passed to String.Format.
        Me.InputRow3Col2.Text = IIf(Not IsDBNull(Rd("tb1_T32")), String.Format("{0:###,###,##0}", Rd("tb1_T32")), "0")
        ' IIf returns Object, so storing its result in the String Text property depends on an
        ' implicit narrowing conversion. Visual Basic accepts that only while Option Strict is
        ' Off.
        Me.InputRow3Col3.Text = IIf(Not IsDBNull(Rd("tb1_T33")), String.Format("{0:###,###,###,##0}", Rd("tb1_T33")), "0")
        ' Row 4 reads only three columns, tb1_T41 to tb1_T43, and no tb1_T44 or later column is
        ' read for this row.
        Me.InputRow4Col1.Text = IIf(Not IsDBNull(Rd("tb1_T41")), String.Format("{0:###,###,##0}", Rd("tb1_T41")), "0")
        Me.InputRow4Col2.Text = IIf(Not IsDBNull(Rd("tb1_T42")), String.Format("{0:###,###,##0}", Rd("tb1_T42")), "0")
        Me.InputRow4Col3.Text = IIf(Not IsDBNull(Rd("tb1_T43")), String.Format("{0:###,###,###,##0}", Rd("tb1_T43")), "0")
        ' From row 5 on, every row has six columns. Columns 1 and 2 use the short pattern and
        ' columns 3 to 6 use the long one.
        Me.InputRow5Col1.Text = IIf(Not IsDBNull(Rd("tb1_T51")), String.Format("{0:###,###,##0}", Rd("tb1_T51")), "0")
        ' The numeric pattern takes effect only when the driver returns a formattable number. If a
        ' column comes back as a String, String.Format ignores the pattern and shows the text as
        ' stored, so "1234567" would appear without separators.
        Me.InputRow5Col2.Text = IIf(Not IsDBNull(Rd("tb1_T52")), String.Format("{0:###,###,##0}", Rd("tb1_T52")), "0")
        Me.InputRow5Col3.Text = IIf(Not IsDBNull(Rd("tb1_T53")), String.Format("{0:###,###,###,##0}", Rd("tb1_T53")), "0")
        Me.InputRow5Col4.Text = IIf(Not IsDBNull(Rd("tb1_T54")), String.Format("{0:###,###,###,##0}", Rd("tb1_T54")), "0")
        Me.InputRow5Col5.Text = IIf(Not IsDBNull(Rd("tb1_T55")), String.Format("{0:###,###,###,##0}", Rd("tb1_T55")), "0")
        Me.InputRow5Col6.Text = IIf(Not IsDBNull(Rd("tb1_T56")), String.Format("{0:###,###,###,##0}", Rd("tb1_T56")), "0")
        ' Each box in this method gets exactly one assignment, and each column name is read for
        ' exactly one box. Changing one line therefore changes only that box's text.
        Me.InputRow6Col1.Text = IIf(Not IsDBNull(Rd("tb1_T61")), String.Format("{0:###,###,##0}", Rd("tb1_T61")), "0")
        Me.InputRow6Col2.Text = IIf(Not IsDBNull(Rd("tb1_T62")), String.Format("{0:###,###,##0}", Rd("tb1_T62")), "0")
        ' The commas in the pattern only switch grouping on. Group sizes come from the current
        ' culture's number format, so a culture with a different group size changes where the
        ' separators fall, whichever pattern a column uses.
        Me.InputRow6Col3.Text = IIf(Not IsDBNull(Rd("tb1_T63")), String.Format("{0:###,###,###,##0}", Rd("tb1_T63")), "0")
        Me.InputRow6Col4.Text = IIf(Not IsDBNull(Rd("tb1_T64")), String.Format("{0:###,###,###,##0}", Rd("tb1_T64")), "0")
        Me.InputRow6Col5.Text = IIf(Not IsDBNull(Rd("tb1_T65")), String.Format("{0:###,###,###,##0}", Rd("tb1_T65")), "0")
        Me.InputRow6Col6.Text = IIf(Not IsDBNull(Rd("tb1_T66")), String.Format("{0:###,###,###,##0}", Rd("tb1_T66")), "0")
        Me.InputRow7Col1.Text = IIf(Not IsDBNull(Rd("tb1_T71")), String.Format("{0:###,###,##0}", Rd("tb1_T71")), "0")
        Me.InputRow7Col2.Text = IIf(Not IsDBNull(Rd("tb1_T72")), String.Format("{0:###,###,##0}", Rd("tb1_T72")), "0")
        ' The text written here contains group separators, so code that reads a box back as a
        ' number must parse with the same culture and allow thousands separators. A plain integer
        ' parse does not accept "1,234".
        Me.InputRow7Col3.Text = IIf(Not IsDBNull(Rd("tb1_T73")), String.Format("{0:###,###,###,##0}", Rd("tb1_T73")), "0")
        Me.InputRow7Col4.Text = IIf(Not IsDBNull(Rd("tb1_T74")), String.Format("{0:###,###,###,##0}", Rd("tb1_T74")), "0")
        Me.InputRow7Col5.Text = IIf(Not IsDBNull(Rd("tb1_T75")), String.Format("{0:###,###,###,##0}", Rd("tb1_T75")), "0")
        Me.InputRow7Col6.Text = IIf(Not IsDBNull(Rd("tb1_T76")), String.Format("{0:###,###,###,##0}", Rd("tb1_T76")), "0")
        ' From row 8 on, the controls are named RowNColM without the Input prefix. The column
        ' mapping still follows row N and column M.
        Me.Row8Col1.Text = IIf(Not IsDBNull(Rd("tb1_T81")), String.Format("{0:###,###,##0}", Rd("tb1_T81")), "0")
        ' Text is overwritten unconditionally, so anything already in a box before this runs is
        ' replaced by the stored value or by "0".
        Me.Row8Col2.Text = IIf(Not IsDBNull(Rd("tb1_T82")), String.Format("{0:###,###,##0}", Rd("tb1_T82")), "0")
        Me.Row8Col3.Text = IIf(Not IsDBNull(Rd("tb1_T83")), String.Format("{0:###,###,###,##0}", Rd("tb1_T83")), "0")
        Me.Row8Col4.Text = IIf(Not IsDBNull(Rd("tb1_T84")), String.Format("{0:###,###,###,##0}", Rd("tb1_T84")), "0")
        Me.Row8Col5.Text = IIf(Not IsDBNull(Rd("tb1_T85")), String.Format("{0:###,###,###,##0}", Rd("tb1_T85")), "0")
        Me.Row8Col6.Text = IIf(Not IsDBNull(Rd("tb1_T86")), String.Format("{0:###,###,###,##0}", Rd("tb1_T86")), "0")
        ' A null column and a zero column both end up as "0", one from the fallback and the other
        ' from the trailing 0 placeholder. After the fill, nothing on screen tells the two apart.
        Me.Row9Col1.Text = IIf(Not IsDBNull(Rd("tb1_T91")), String.Format("{0:###,###,##0}", Rd("tb1_T91")), "0")
        Me.Row9Col2.Text = IIf(Not IsDBNull(Rd("tb1_T92")), String.Format("{0:###,###,##0}", Rd("tb1_T92")), "0")
        Me.Row9Col3.Text = IIf(Not IsDBNull(Rd("tb1_T93")), String.Format("{0:###,###,###,##0}", Rd("tb1_T93")), "0")
        Me.Row9Col4.Text = IIf(Not IsDBNull(Rd("tb1_T94")), String.Format("{0:###,###,###,##0}", Rd("tb1_T94")), "0")
        Me.Row9Col5.Text = IIf(Not IsDBNull(Rd("tb1_T95")), String.Format("{0:###,###,###,##0}", Rd("tb1_T95")), "0")
        Me.Row9Col6.Text = IIf(Not IsDBNull(Rd("tb1_T96")), String.Format("{0:###,###,###,##0}", Rd("tb1_T96")), "0")
        ' From row 10 on, the row part takes two digits, so tb1_T101 is row 10, column 1, not row
        ' 1, column 01. This reads unambiguously only because the column part is always a single
        ' digit.
        Me.Row10Col1.Text = IIf(Not IsDBNull(Rd("tb1_T101")), String.Format("{0:###,###,##0}", Rd("tb1_T101")), "0")
        ' Grouping is not limited to the separators written out in the pattern, because it applies
        ' to the whole integer part. Under the short pattern, 1234567890 still shows as
        ' "1,234,567,890".
        Me.Row10Col2.Text = IIf(Not IsDBNull(Rd("tb1_T102")), String.Format("{0:###,###,##0}", Rd("tb1_T102")), "0")
        Me.Row10Col3.Text = IIf(Not IsDBNull(Rd("tb1_T103")), String.Format("{0:###,###,###,##0}", Rd("tb1_T103")), "0")
        Me.Row10Col4.Text = IIf(Not IsDBNull(Rd("tb1_T104")), String.Format("{0:###,###,###,##0}", Rd("tb1_T104")), "0")
        Me.Row10Col5.Text = IIf(Not IsDBNull(Rd("tb1_T105")), String.Format("{0:###,###,###,##0}", Rd("tb1_T105")), "0")
        Me.Row10Col6.Text = IIf(Not IsDBNull(Rd("tb1_T106")), String.Format("{0:###,###,###,##0}", Rd("tb1_T106")), "0")
        Me.Row11Col1.Text = IIf(Not IsDBNull(Rd("tb1_T111")), String.Format("{0:###,###,##0}", Rd("tb1_T111")), "0")
        Me.Row11Col2.Text = IIf(Not IsDBNull(Rd("tb1_T112")), String.Format("{0:###,###,##0}", Rd("tb1_T112")), "0")
        Me.Row11Col3.Text = IIf(Not IsDBNull(Rd("tb1_T113")), String.Format("{0:###,###,###,##0}", Rd("tb1_T113")), "0")
        Me.Row11Col4.Text = IIf(Not IsDBNull(Rd("tb1_T114")), String.Format("{0:###,###,###,##0}", Rd("tb1_T114")), "0")
        Me.Row11Col5.Text = IIf(Not IsDBNull(Rd("tb1_T115")), String.Format("{0:###,###,###,##0}", Rd("tb1_T115")), "0")
        Me.Row11Col6.Text = IIf(Not IsDBNull(Rd("tb1_T116")), String.Format("{0:###,###,###,##0}", Rd("tb1_T116")), "0")
        ' The leading # placeholders print nothing for missing digits, and only the final 0 forces
        ' a digit. A value of 5 therefore shows as "5", with no padding or leading separators.
        Me.Row12Col1.Text = IIf(Not IsDBNull(Rd("tb1_T121")), String.Format("{0:###,###,##0}", Rd("tb1_T121")), "0")
        Me.Row12Col2.Text = IIf(Not IsDBNull(Rd("tb1_T122")), String.Format("{0:###,###,##0}", Rd("tb1_T122")), "0")
        Me.Row12Col3.Text = IIf(Not IsDBNull(Rd("tb1_T123")), String.Format("{0:###,###,###,##0}", Rd("tb1_T123")), "0")
        Me.Row12Col4.Text = IIf(Not IsDBNull(Rd("tb1_T124")), String.Format("{0:###,###,###,##0}", Rd("tb1_T124")), "0")
        Me.Row12Col5.Text = IIf(Not IsDBNull(Rd("tb1_T125")), String.Format("{0:###,###,###,##0}", Rd("tb1_T125")), "0")
        Me.Row12Col6.Text = IIf(Not IsDBNull(Rd("tb1_T126")), String.Format("{0:###,###,###,##0}", Rd("tb1_T126")), "0")
        Me.Row13Col1.Text = IIf(Not IsDBNull(Rd("tb1_T131")), String.Format("{0:###,###,##0}", Rd("tb1_T131")), "0")
        Me.Row13Col2.Text = IIf(Not IsDBNull(Rd("tb1_T132")), String.Format("{0:###,###,##0}", Rd("tb1_T132")), "0")
        Me.Row13Col3.Text = IIf(Not IsDBNull(Rd("tb1_T133")), String.Format("{0:###,###,###,##0}", Rd("tb1_T133")), "0")
        Me.Row13Col4.Text = IIf(Not IsDBNull(Rd("tb1_T134")), String.Format("{0:###,###,###,##0}", Rd("tb1_T134")), "0")
        Me.Row13Col5.Text = IIf(Not IsDBNull(Rd("tb1_T135")), String.Format("{0:###,###,###,##0}", Rd("tb1_T135")), "0")
        Me.Row13Col6.Text = IIf(Not IsDBNull(Rd("tb1_T136")), String.Format("{0:###,###,###,##0}", Rd("tb1_T136")), "0")
        Me.Row14Col1.Text = IIf(Not IsDBNull(Rd("tb1_T141")), String.Format("{0:###,###,##0}", Rd("tb1_T141")), "0")
        Me.Row14Col2.Text = IIf(Not IsDBNull(Rd("tb1_T142")), String.Format("{0:###,###,##0}", Rd("tb1_T142")), "0")
        Me.Row14Col3.Text = IIf(Not IsDBNull(Rd("tb1_T143")), String.Format("{0:###,###,###,##0}", Rd("tb1_T143")), "0")
        Me.Row14Col4.Text = IIf(Not IsDBNull(Rd("tb1_T144")), String.Format("{0:###,###,###,##0}", Rd("tb1_T144")), "0")
        Me.Row14Col5.Text = IIf(Not IsDBNull(Rd("tb1_T145")), String.Format("{0:###,###,###,##0}", Rd("tb1_T145")), "0")
        Me.Row14Col6.Text = IIf(Not IsDBNull(Rd("tb1_T146")), String.Format("{0:###,###,###,##0}", Rd("tb1_T146")), "0")
        ' The pattern depends on the value, not on the column's numeric type. Int32, Int64,
        ' Decimal and Double columns holding 1500 all give "1,500".
        Me.Row15Col1.Text = IIf(Not IsDBNull(Rd("tb1_T151")), String.Format("{0:###,###,##0}", Rd("tb1_T151")), "0")
        Me.Row15Col2.Text = IIf(Not IsDBNull(Rd("tb1_T152")), String.Format("{0:###,###,##0}", Rd("tb1_T152")), "0")
        Me.Row15Col3.Text = IIf(Not IsDBNull(Rd("tb1_T153")), String.Format("{0:###,###,###,##0}", Rd("tb1_T153")), "0")
        Me.Row15Col4.Text = IIf(Not IsDBNull(Rd("tb1_T154")), String.Format("{0:###,###,###,##0}", Rd("tb1_T154")), "0")
        Me.Row15Col5.Text = IIf(Not IsDBNull(Rd("tb1_T155")), String.Format("{0:###,###,###,##0}", Rd("tb1_T155")), "0")
        Me.Row15Col6.Text = IIf(Not IsDBNull(Rd("tb1_T156")), String.Format("{0:###,###,###,##0}", Rd("tb1_T156")), "0")
        Me.Row16Col1.Text = IIf(Not IsDBNull(Rd("tb1_T161")), String.Format("{0:###,###,##0}", Rd("tb1_T161")), "0")
        Me.Row16Col2.Text = IIf(Not IsDBNull(Rd("tb1_T162")), String.Format("{0:###,###,##0}", Rd("tb1_T162")), "0")
        Me.Row16Col3.Text = IIf(Not IsDBNull(Rd("tb1_T163")), String.Format("{0:###,###,###,##0}", Rd("tb1_T163")), "0")
        Me.Row16Col4.Text = IIf(Not IsDBNull(Rd("tb1_T164")), String.Format("{0:###,###,###,##0}", Rd("tb1_T164")), "0")
        Me.Row16Col5.Text = IIf(Not IsDBNull(Rd("tb1_T165")), String.Format("{0:###,###,###,##0}", Rd("tb1_T165")), "0")
        Me.Row16Col6.Text = IIf(Not IsDBNull(Rd("tb1_T166")), String.Format("{0:###,###,###,##0}", Rd("tb1_T166")), "0")
        Me.Row17Col1.Text = IIf(Not IsDBNull(Rd("tb1_T171")), String.Format("{0:###,###,##0}", Rd("tb1_T171")), "0")
        Me.Row17Col2.Text = IIf(Not IsDBNull(Rd("tb1_T172")), String.Format("{0:###,###,##0}", Rd("tb1_T172")), "0")
        Me.Row17Col3.Text = IIf(Not IsDBNull(Rd("tb1_T173")), String.Format("{0:###,###,###,##0}", Rd("tb1_T173")), "0")
        Me.Row17Col4.Text = IIf(Not IsDBNull(Rd("tb1_T174")), String.Format("{0:###,###,###,##0}", Rd("tb1_T174")), "0")
        Me.Row17Col5.Text = IIf(Not IsDBNull(Rd("tb1_T175")), String.Format("{0:###,###,###,##0}", Rd("tb1_T175")), "0")
        Me.Row17Col6.Text = IIf(Not IsDBNull(Rd("tb1_T176")), String.Format("{0:###,###,###,##0}", Rd("tb1_T176")), "0")
        ' This is the last block of plain RowNColM names before the named boxes. From row 19 to
        ' column 1 of row 24, rows 19, 20, 22, 23 and the first column of row 24 write to named
        ' boxes, while row 21 does not.
        Me.Row18Col1.Text = IIf(Not IsDBNull(Rd("tb1_T181")), String.Format("{0:###,###,##0}", Rd("tb1_T181")), "0")
        Me.Row18Col2.Text = IIf(Not IsDBNull(Rd("tb1_T182")), String.Format("{0:###,###,##0}", Rd("tb1_T182")), "0")
        Me.Row18Col3.Text = IIf(Not IsDBNull(Rd("tb1_T183")), String.Format("{0:###,###,###,##0}", Rd("tb1_T183")), "0")
        Me.Row18Col4.Text = IIf(Not IsDBNull(Rd("tb1_T184")), String.Format("{0:###,###,###,##0}", Rd("tb1_T184")), "0")
        Me.Row18Col5.Text = IIf(Not IsDBNull(Rd("tb1_T185")), String.Format("{0:###,###,###,##0}", Rd("tb1_T185")), "0")
        Me.Row18Col6.Text = IIf(Not IsDBNull(Rd("tb1_T186")), String.Format("{0:###,###,###,##0}", Rd("tb1_T186")), "0")
        ' Row 19 fills the MotherHousehold boxes. Their suffixes 1 to 6 match columns tb1_T191 to
        ' tb1_T196.
        Me.MotherHouseholdTextBox1.Text = IIf(Not IsDBNull(Rd("tb1_T191")), String.Format("{0:###,###,##0}", Rd("tb1_T191")), "0")
        ' The named boxes follow the same pattern split as the numbered six-column rows. Suffixes
        ' 1 and 2 take the short pattern and suffixes 3 to 6 take the long one.
        Me.MotherHouseholdTextBox2.Text = IIf(Not IsDBNull(Rd("tb1_T192")), String.Format("{0:###,###,##0}", Rd("tb1_T192")), "0")
        Me.MotherHouseholdTextBox3.Text = IIf(Not IsDBNull(Rd("tb1_T193")), String.Format("{0:###,###,###,##0}", Rd("tb1_T193")), "0")
        Me.MotherHouseholdTextBox4.Text = IIf(Not IsDBNull(Rd("tb1_T194")), String.Format("{0:###,###,###,##0}", Rd("tb1_T194")), "0")
        Me.MotherHouseholdTextBox5.Text = IIf(Not IsDBNull(Rd("tb1_T195")), String.Format("{0:###,###,###,##0}", Rd("tb1_T195")), "0")
        Me.MotherHouseholdTextBox6.Text = IIf(Not IsDBNull(Rd("tb1_T196")), String.Format("{0:###,###,###,##0}", Rd("tb1_T196")), "0")
        ' Row 20 fills the FatherHousehold boxes, using columns tb1_T201 to tb1_T206.
        Me.FatherHouseholdTextBox1.Text = IIf(Not IsDBNull(Rd("tb1_T201")), String.Format("{0:###,###,##0}", Rd("tb1_T201")), "0")
        Me.FatherHouseholdTextBox2.Text = IIf(Not IsDBNull(Rd("tb1_T202")), String.Format("{0:###,###,##0}", Rd("tb1_T202")), "0")
        Me.FatherHouseholdTextBox3.Text = IIf(Not IsDBNull(Rd("tb1_T203")), String.Format("{0:###,###,###,##0}", Rd("tb1_T203")), "0")
        Me.FatherHouseholdTextBox4.Text = IIf(Not IsDBNull(Rd("tb1_T204")), String.Format("{0:###,###,###,##0}", Rd("tb1_T204")), "0")
        Me.FatherHouseholdTextBox5.Text = IIf(Not IsDBNull(Rd("tb1_T205")), String.Format("{0:###,###,###,##0}", Rd("tb1_T205")), "0")
        Me.FatherHouseholdTextBox6.Text = IIf(Not IsDBNull(Rd("tb1_T206")), String.Format("{0:###,###,###,##0}", Rd("tb1_T206")), "0")
        ' Row 21 sits between the Father and Other boxes but uses RowNColM names. Control names
        ' therefore do not follow one style across rows 19 to 24, and each line must be matched by
        ' its column name.
        Me.Row21Col1.Text = IIf(Not IsDBNull(Rd("tb1_T211")), String.Format("{0:###,###,##0}", Rd("tb1_T211")), "0")
        Me.Row21Col2.Text = IIf(Not IsDBNull(Rd("tb1_T212")), String.Format("{0:###,###,##0}", Rd("tb1_T212")), "0")
        Me.Row21Col3.Text = IIf(Not IsDBNull(Rd("tb1_T213")), String.Format("{0:###,###,###,##0}", Rd("tb1_T213")), "0")
        Me.Row21Col4.Text = IIf(Not IsDBNull(Rd("tb1_T214")), String.Format("{0:###,###,###,##0}", Rd("tb1_T214")), "0")
        Me.Row21Col5.Text = IIf(Not IsDBNull(Rd("tb1_T215")), String.Format("{0:###,###,###,##0}", Rd("tb1_T215")), "0")
        Me.Row21Col6.Text = IIf(Not IsDBNull(Rd("tb1_T216")), String.Format("{0:###,###,###,##0}", Rd("tb1_T216")), "0")
        ' Row 22 fills the Other boxes, using columns tb1_T221 to tb1_T226.
        Me.OtherTextBox1.Text = IIf(Not IsDBNull(Rd("tb1_T221")), String.Format("{0:###,###,##0}", Rd("tb1_T221")), "0")
        Me.OtherTextBox2.Text = IIf(Not IsDBNull(Rd("tb1_T222")), String.Format("{0:###,###,##0}", Rd("tb1_T222")), "0")
        Me.OtherTextBox3.Text = IIf(Not IsDBNull(Rd("tb1_T223")), String.Format("{0:###,###,###,##0}", Rd("tb1_T223")), "0")
        Me.OtherTextBox4.Text = IIf(Not IsDBNull(Rd("tb1_T224")), String.Format("{0:###,###,###,##0}", Rd("tb1_T224")), "0")
        Me.OtherTextBox5.Text = IIf(Not IsDBNull(Rd("tb1_T225")), String.Format("{0:###,###,###,##0}", Rd("tb1_T225")), "0")
        ' IsDBNull tests the value already fetched, so a column that exists but holds NULL never
        ' throws here. Only a column name missing from the result set, or a missing current row,
        ' makes these lines throw.
        Me.OtherTextBox6.Text = IIf(Not IsDBNull(Rd("tb1_T226")), String.Format("{0:###,###,###,##0}", Rd("tb1_T226")), "0")
        ' Row 23 fills the OtherOne boxes, using columns tb1_T231 to tb1_T236.
        Me.OtherOneTextBox1.Text = IIf(Not IsDBNull(Rd("tb1_T231")), String.Format("{0:###,###,##0}", Rd("tb1_T231")), "0")
        Me.OtherOneTextBox2.Text = IIf(Not IsDBNull(Rd("tb1_T232")), String.Format("{0:###,###,##0}", Rd("tb1_T232")), "0")
        Me.OtherOneTextBox3.Text = IIf(Not IsDBNull(Rd("tb1_T233")), String.Format("{0:###,###,###,##0}", Rd("tb1_T233")), "0")
        Me.OtherOneTextBox4.Text = IIf(Not IsDBNull(Rd("tb1_T234")), String.Format("{0:###,###,###,##0}", Rd("tb1_T234")), "0")
        Me.OtherOneTextBox5.Text = IIf(Not IsDBNull(Rd("tb1_T235")), String.Format("{0:###,###,###,##0}", Rd("tb1_T235")), "0")
        Me.OtherOneTextBox6.Text = IIf(Not IsDBNull(Rd("tb1_T236")), String.Format("{0:###,###,###,##0}", Rd("tb1_T236")), "0")
        ' Row 24 mixes naming styles. Column 1 goes to OtherTwoTextBox1, and columns 2 to 6 go to
        ' Row24Col2 to Row24Col6.
        Me.OtherTwoTextBox1.Text = IIf(Not IsDBNull(Rd("tb1_T241")), String.Format("{0:###,###,##0}", Rd("tb1_T241")), "0")
        Me.Row24Col2.Text = IIf(Not IsDBNull(Rd("tb1_T242")), String.Format("{0:###,###,##0}", Rd("tb1_T242")), "0")
        Me.Row24Col3.Text = IIf(Not IsDBNull(Rd("tb1_T243")), String.Format("{0:###,###,###,##0}", Rd("tb1_T243")), "0")
        Me.Row24Col4.Text = IIf(Not IsDBNull(Rd("tb1_T244")), String.Format("{0:###,###,###,##0}", Rd("tb1_T244")), "0")
        Me.Row24Col5.Text = IIf(Not IsDBNull(Rd("tb1_T245")), String.Format("{0:###,###,###,##0}", Rd("tb1_T245")), "0")
        Me.Row24Col6.Text = IIf(Not IsDBNull(Rd("tb1_T246")), String.Format("{0:###,###,###,##0}", Rd("tb1_T246")), "0")
        ' Rows 25 to 28 return to RowNColM names. In total the method fills 156 boxes: 4 rows of 3
        ' give 12, and 24 rows of 6 give 144.
        Me.Row25Col1.Text = IIf(Not IsDBNull(Rd("tb1_T251")), String.Format("{0:###,###,##0}", Rd("tb1_T251")), "0")
        Me.Row25Col2.Text = IIf(Not IsDBNull(Rd("tb1_T252")), String.Format("{0:###,###,##0}", Rd("tb1_T252")), "0")
        Me.Row25Col3.Text = IIf(Not IsDBNull(Rd("tb1_T253")), String.Format("{0:###,###,###,##0}", Rd("tb1_T253")), "0")
        Me.Row25Col4.Text = IIf(Not IsDBNull(Rd("tb1_T254")), String.Format("{0:###,###,###,##0}", Rd("tb1_T254")), "0")
        Me.Row25Col5.Text = IIf(Not IsDBNull(Rd("tb1_T255")), String.Format("{0:###,###,###,##0}", Rd("tb1_T255")), "0")
        Me.Row25Col6.Text = IIf(Not IsDBNull(Rd("tb1_T256")), String.Format("{0:###,###,###,##0}", Rd("tb1_T256")), "0")
        Me.Row26Col1.Text = IIf(Not IsDBNull(Rd("tb1_T261")), String.Format("{0:###,###,##0}", Rd("tb1_T261")), "0")
        Me.Row26Col2.Text = IIf(Not IsDBNull(Rd("tb1_T262")), String.Format("{0:###,###,##0}", Rd("tb1_T262")), "0")
        Me.Row26Col3.Text = IIf(Not IsDBNull(Rd("tb1_T263")), String.Format("{0:###,###,###,##0}", Rd("tb1_T263")), "0")
        Me.Row26Col4.Text = IIf(Not IsDBNull(Rd("tb1_T264")), String.Format("{0:###,###,###,##0}", Rd("tb1_T264")), "0")
        Me.Row26Col5.Text = IIf(Not IsDBNull(Rd("tb1_T265")), String.Format("{0:###,###,###,##0}", Rd("tb1_T265")), "0")
        Me.Row26Col6.Text = IIf(Not IsDBNull(Rd("tb1_T266")), String.Format("{0:###,###,###,##0}", Rd("tb1_T266")), "0")
        Me.Row27Col1.Text = IIf(Not IsDBNull(Rd("tb1_T271")), String.Format("{0:###,###,##0}", Rd("tb1_T271")), "0")
        Me.Row27Col2.Text = IIf(Not IsDBNull(Rd("tb1_T272")), String.Format("{0:###,###,##0}", Rd("tb1_T272")), "0")
        Me.Row27Col3.Text = IIf(Not IsDBNull(Rd("tb1_T273")), String.Format("{0:###,###,###,##0}", Rd("tb1_T273")), "0")
        Me.Row27Col4.Text = IIf(Not IsDBNull(Rd("tb1_T274")), String.Format("{0:###,###,###,##0}", Rd("tb1_T274")), "0")
        Me.Row27Col5.Text = IIf(Not IsDBNull(Rd("tb1_T275")), String.Format("{0:###,###,###,##0}", Rd("tb1_T275")), "0")
        Me.Row27Col6.Text = IIf(Not IsDBNull(Rd("tb1_T276")), String.Format("{0:###,###,###,##0}", Rd("tb1_T276")), "0")
        ' Row 28 holds the last numeric columns, tb1_T281 to tb1_T286. After these lines, the only
        ' column read is the update-check value.
        Me.Row28Col1.Text = IIf(Not IsDBNull(Rd("tb1_T281")), String.Format("{0:###,###,##0}", Rd("tb1_T281")), "0")
        Me.Row28Col2.Text = IIf(Not IsDBNull(Rd("tb1_T282")), String.Format("{0:###,###,##0}", Rd("tb1_T282")), "0")
        Me.Row28Col3.Text = IIf(Not IsDBNull(Rd("tb1_T283")), String.Format("{0:###,###,###,##0}", Rd("tb1_T283")), "0")
        Me.Row28Col4.Text = IIf(Not IsDBNull(Rd("tb1_T284")), String.Format("{0:###,###,###,##0}", Rd("tb1_T284")), "0")
        Me.Row28Col5.Text = IIf(Not IsDBNull(Rd("tb1_T285")), String.Format("{0:###,###,###,##0}", Rd("tb1_T285")), "0")
        ' If any box line above throws, the session keeps its earlier entry while some boxes
        ' already show the new record, so the two can be out of step. The update-check value read
        ' below also gets no IsDBNull test, so a NULL there is not turned into "0".
        Me.Row28Col6.Text = IIf(Not IsDBNull(Rd("tb1_T286")), String.Format("{0:###,###,###,##0}", Rd("tb1_T286")), "0")

        ' Slot 0 is reset to an empty string on every fill, so no value from an earlier fill stays
        ' in it.
        _updateCheck(0) = ""
        ' Slot 1 holds the record's update-check value exactly as read, with no formatting. A
        ' later save compares against this value to detect that someone else changed the record
        ' after it was shown.
        _updateCheck(1) = Rd("tb1_UPDCHK")
        ' The session entry is written only after both slots are set, so it always pairs with the
        ' record just shown. If an earlier line throws, this line is not reached and the session
        ' keeps its previous value.
        Session("UpdChk") = _updateCheck


        ' This always returns True. Any failure above surfaces as an exception, not as a False
        ' result.
        Return True

    End Function

End Class
