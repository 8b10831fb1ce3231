Imports System.Web.UI.WebControls

Partial Public Class 徴収金画
    Inherits System.Web.UI.Page

    '****************************************
    ' 機能：画面項目チェック呼び出しプロシージャ
    '****************************************
    Private Function Gamen_Check() As Boolean

        ' Normalises and checks every amount box on the page, then recomputes all derived cells
        ' from the cleaned text. A box that fails the check is overwritten with 0 rather than left
        ' as typed, so every later Decimal.Parse can succeed. The function then returns False and
        ' focuses the first such box. A blank box also fails Decimal.TryParse, so empty fields are
        ' reset to 0 and raise the message. The check takes what CDec can convert (signs,
        ' separators, "￥", exponents) and refuses a number too large for a Decimal, such as "1e30".
        Dim Changed_Flg As Boolean = False
        ' objTB is read only when Changed_Flg is True. Both are set in the same branch of each
        ' check, so the focus call at the end never sees Nothing.
        Dim objTB As TextBox = Nothing

        '課税事業：金額
        Cell11.Text = StrConv(Cell11.Text, VbStrConv.Narrow)
        ' Narrowing first lets full-width input pass, e.g. "１，２３４" becomes "1,234", which
        ' Decimal.TryParse accepts. Row 1x: Cell11 is summed into Cell51 and Cell12 into Cell52.
        ' Cell13, Cell14 and Cell15 give Cell16 and are summed into Cell53, Cell54 and Cell55.
        If Not Decimal.TryParse(Cell11.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            ' Assigning the Integer 0 writes the text "0" through implicit conversion. Every later
            ' Decimal.Parse of this cell depends on the box holding parseable text once its block
            ' has run.
            Cell11.Text = 0
            ' Only the first failing box, in the order these blocks run, is kept for focus. Later
            ' failures are still reset to 0 but do not move it.
            If Not Changed_Flg Then
                ' Changed_Flg is a local that starts False on every call, so a box reset on an
                ' earlier post back does not count again. A reset writes "0", which passes
                ' Decimal.TryParse, so posting the page again without edits returns True. For
                ' example, a blank Cell11 gives False with "0" left in the box on one call. On the
                ' next call "0" passes, is written back as "0", and nothing is flagged.
                Changed_Flg = True
                ' Cell11 is the first box checked, so when it fails it takes the focus whatever
                ' fails after it. Its value reaches Cell51 and, through Cell51, Cell151, Cell281
                ' and Cell331. After a reset, all four count this box as 0.
                objTB = Cell11
            End If
        Else
            ' The pattern has no decimal places, so a fraction is rounded in the stored text, e.g.
            ' 1234.6 shows as "1,235", and the totals below parse that rounded text. The leading #
            ' only add grouping and never cap the digit count: 1234567 gives "1,234,567" and 0
            ' gives "0".
            Cell11.Text = String.Format("{0:###,###,##0}", CDec(Cell11.Text))
        End If

        ' The narrowed text is never left in the box as it stands. It is replaced either by "0"
        ' below or by the formatted number, so the width conversion only affects what
        ' Decimal.TryParse and CDec read. For example "１２，０００" becomes "12,000", passes, and is
        ' written back as "12,000".
        Cell12.Text = StrConv(Cell12.Text, VbStrConv.Narrow)
        ' The provider argument is Nothing, so Decimal.TryParse uses the separators and currency
        ' symbol of the current thread culture. The result argument is also Nothing, so the parsed
        ' value is dropped, and CDec converts the text again in the Else branch. NumberStyles.Any
        ' also admits a decimal point, a leading or trailing sign and surrounding white space, so
        ' " -1,500 " passes and is written back as "-1,500".
        If Not Decimal.TryParse(Cell12.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            ' Cell12 feeds Cell52, which feeds Cell152 and Cell282, and Cell282 in turn feeds
            ' Cell332. With Cell22, Cell32 and Cell42 at 10,000 each and Cell12 reset here, Cell52
            ' comes out as 30,000. The reset box simply adds nothing to the sum.
            Cell12.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                ' Cell12 is kept for focus only when Cell11 passed, because a failing Cell11 has
                ' already set Changed_Flg. The same holds for every later box: it is focused only
                ' if every box checked before it passed.
                objTB = Cell12
            End If
        Else
            ' The grouped text checks and parses again on a later post back. Decimal.TryParse and
            ' Decimal.Parse both accept group separators under the current culture, so
            ' re-running this check leaves an already formatted value unchanged.
            Cell12.Text = String.Format("{0:###,###,##0}", CDec(Cell12.Text))
        End If

        ' Cell13 feeds Cell16 (Cell13 − Cell14 − Cell15) and Cell53 (the column 3 sum of rows 1x
        ' to 4x). Through those two it reaches Cell56, Cell153, Cell156, Cell283, Cell286, Cell333
        ' and Cell336, so a change to this box moves all of those totals as well.
        Cell13.Text = StrConv(Cell13.Text, VbStrConv.Narrow)
        If Not Decimal.TryParse(Cell13.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            ' A reset here leaves Cell16 equal to minus Cell14 minus Cell15. For example, Cell14
            ' 300,000 and Cell15 0 give Cell16 "-300,000", and that negative value is carried into
            ' Cell56 and every total built on it.
            Cell13.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell13
            End If
        Else
            ' This wider pattern prints the same text as "###,###,##0" for any value, e.g.
            ' 12345678901 is "12,345,678,901" under both. The count of # neither limits nor pads
            ' the output.
            Cell13.Text = String.Format("{0:###,###,###,##0}", CDec(Cell13.Text))
        End If

        ' Cell14 enters Cell16 with a minus sign and Cell54 with a plus sign. Raising Cell14 by
        ' 1,000 therefore lowers Cell16, Cell56, Cell156, Cell286 and Cell336 by 1,000. It also
        ' raises Cell54, Cell154, Cell284 and Cell334 by 1,000.
        Cell14.Text = StrConv(Cell14.Text, VbStrConv.Narrow)
        If Not Decimal.TryParse(Cell14.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Cell14.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell14
            End If
        Else
            ' A negative entry keeps its sign through formatting, e.g. -5000 becomes "-5,000". The
            ' derived cells below can also come out negative in the same form.
            Cell14.Text = String.Format("{0:###,###,###,##0}", CDec(Cell14.Text))
        End If

        ' Cell15 is subtracted in Cell16 and added in Cell55, which feeds Cell155 and Cell285, and
        ' Cell285 then feeds Cell335. For example, Cell13 800,000, Cell14 600,000 and Cell15
        ' 50,000 give Cell16 "150,000" and add 50,000 to Cell55.
        Cell15.Text = StrConv(Cell15.Text, VbStrConv.Narrow)
        If Not Decimal.TryParse(Cell15.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Cell15.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell15
            End If
        Else
            Cell15.Text = String.Format("{0:###,###,###,##0}", CDec(Cell15.Text))
        End If


        'その他：金額
        Cell21.Text = StrConv(Cell21.Text, VbStrConv.Narrow)
        ' Row 2x: Cell21 is summed into Cell51 and Cell22 into Cell52. Cell23, Cell24 and Cell25
        ' give Cell26 = Cell23 − Cell24 − Cell25 and are summed into Cell53, Cell54 and Cell55.
        If Not Decimal.TryParse(Cell21.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            ' Row 2x is checked cell by cell in the same way as row 1x, so an invalid Cell21
            ' counts as 0 in Cell51 just as an invalid Cell11 would. Focus moves here only if all
            ' five boxes of row 1x passed.
            Cell21.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell21
            End If
        Else
            ' Cell51 sums column 1 of rows 1x to 4x. For example, Cell11 1,000,000, Cell21
            ' 250,000, Cell31 0 and Cell41 5,000 give "1,255,000" in Cell51. That value is then
            ' the starting value of both Cell151 and Cell281.
            Cell21.Text = String.Format("{0:###,###,##0}", CDec(Cell21.Text))
        End If

        Cell22.Text = StrConv(Cell22.Text, VbStrConv.Narrow)
        If Not Decimal.TryParse(Cell22.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            ' Cell22 reaches only Cell52 and the totals built on it: Cell152, Cell282 and Cell332.
            ' It takes no part in the row 2x difference, because Cell26 is built from columns 3 to
            ' 5 alone.
            Cell22.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell22
            End If
        Else
            Cell22.Text = String.Format("{0:###,###,##0}", CDec(Cell22.Text))
        End If

        Cell23.Text = StrConv(Cell23.Text, VbStrConv.Narrow)
        ' When Cell23 is reset, Cell26 becomes minus Cell24 minus Cell25. For example, Cell24
        ' 120,000 and Cell25 0 give Cell26 "-120,000", which then lowers Cell56 by that amount.
        If Not Decimal.TryParse(Cell23.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Cell23.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell23
            End If
        Else
            Cell23.Text = String.Format("{0:###,###,###,##0}", CDec(Cell23.Text))
        End If

        Cell24.Text = StrConv(Cell24.Text, VbStrConv.Narrow)
        ' A typical row 2x entry is Cell23 400,000, Cell24 350,000 and Cell25 20,000. That gives
        ' Cell26 "30,000" and adds 400,000 to Cell53, 350,000 to Cell54 and 20,000 to Cell55.
        If Not Decimal.TryParse(Cell24.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Cell24.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell24
            End If
        Else
            Cell24.Text = String.Format("{0:###,###,###,##0}", CDec(Cell24.Text))
        End If

        Cell25.Text = StrConv(Cell25.Text, VbStrConv.Narrow)
        ' Cell25 is the last entered box of row 2x. Once it has passed or been reset, all three
        ' operands of Cell26 hold text that Decimal.Parse accepts in the calculation section.
        If Not Decimal.TryParse(Cell25.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Cell25.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell25
            End If
        Else
            Cell25.Text = String.Format("{0:###,###,###,##0}", CDec(Cell25.Text))
        End If

        '非課税事業：金額
        Cell31.Text = StrConv(Cell31.Text, VbStrConv.Narrow)
        ' Row 3x: Cell31 is summed into Cell51 and Cell32 into Cell52. Cell33, Cell34 and Cell35
        ' give Cell36 and are summed into Cell53, Cell54 and Cell55.
        If Not Decimal.TryParse(Cell31.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            ' If Cell23 and Cell31 both fail, both are set to "0", but the focus stays on Cell23
            ' because it is checked first. The user is sent back to the earlier box even though
            ' the later one was cleared as well.
            Cell31.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell31
            End If
        Else
            Cell31.Text = String.Format("{0:###,###,##0}", CDec(Cell31.Text))
        End If

        Cell32.Text = StrConv(Cell32.Text, VbStrConv.Narrow)
        If Not Decimal.TryParse(Cell32.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Cell32.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell32
            End If
        Else
            Cell32.Text = String.Format("{0:###,###,##0}", CDec(Cell32.Text))
        End If

        Cell33.Text = StrConv(Cell33.Text, VbStrConv.Narrow)
        ' Row 3x gives Cell36 = Cell33 − Cell34 − Cell35. For example, 90,000 − 60,000 − 0 =
        ' 30,000, which is added into Cell56, while Cell33 itself is added into Cell53.
        If Not Decimal.TryParse(Cell33.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Cell33.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell33
            End If
        Else
            Cell33.Text = String.Format("{0:###,###,###,##0}", CDec(Cell33.Text))
        End If

        Cell34.Text = StrConv(Cell34.Text, VbStrConv.Narrow)
        If Not Decimal.TryParse(Cell34.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Cell34.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell34
            End If
        Else
            Cell34.Text = String.Format("{0:###,###,###,##0}", CDec(Cell34.Text))
        End If

        Cell35.Text = StrConv(Cell35.Text, VbStrConv.Narrow)
        If Not Decimal.TryParse(Cell35.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Cell35.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell35
            End If
        Else
            Cell35.Text = String.Format("{0:###,###,###,##0}", CDec(Cell35.Text))
        End If

        '社会福祉その他：金額
        Cell41.Text = StrConv(Cell41.Text, VbStrConv.Narrow)
        ' Row 4x: Cell41 is summed into Cell51 and Cell42 into Cell52. Cell43, Cell44 and Cell45
        ' give Cell46 and are summed into Cell53, Cell54 and Cell55.
        If Not Decimal.TryParse(Cell41.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            ' Cell41 is the last column 1 box summed into Cell51. After its check, all four
            ' operands of Cell51 (Cell11, Cell21, Cell31 and Cell41) hold cleaned text, which the
            ' Cell51 line needs before it can parse them.
            Cell41.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell41
            End If
        Else
            Cell41.Text = String.Format("{0:###,###,##0}", CDec(Cell41.Text))
        End If

        Cell42.Text = StrConv(Cell42.Text, VbStrConv.Narrow)
        If Not Decimal.TryParse(Cell42.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Cell42.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell42
            End If
        Else
            Cell42.Text = String.Format("{0:###,###,##0}", CDec(Cell42.Text))
        End If

        Cell43.Text = StrConv(Cell43.Text, VbStrConv.Narrow)
        ' Cell43 feeds Cell46 and Cell53. Cell56 then sums Cell16, Cell26, Cell36 and Cell46, for
        ' example 150,000 + 30,000 + 30,000 + 10,000 = 220,000. Cell56 is the starting value of
        ' Cell156 and one of the three addends of Cell286.
        If Not Decimal.TryParse(Cell43.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Cell43.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell43
            End If
        Else
            Cell43.Text = String.Format("{0:###,###,###,##0}", CDec(Cell43.Text))
        End If

        Cell44.Text = StrConv(Cell44.Text, VbStrConv.Narrow)
        If Not Decimal.TryParse(Cell44.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Cell44.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell44
            End If
        Else
            Cell44.Text = String.Format("{0:###,###,###,##0}", CDec(Cell44.Text))
        End If

        Cell45.Text = StrConv(Cell45.Text, VbStrConv.Narrow)
        If Not Decimal.TryParse(Cell45.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Cell45.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell45
            End If
        Else
            Cell45.Text = String.Format("{0:###,###,###,##0}", CDec(Cell45.Text))
        End If

        '社会福祉特養：金額
        Cell61.Text = StrConv(Cell61.Text, VbStrConv.Narrow)
        ' Row 6x: Cell61 is subtracted in Cell151 and Cell62 in Cell152. Cell63, Cell64 and Cell65
        ' give Cell66 = Cell63 − Cell64 − Cell65 and are each subtracted in Cell153, Cell154 and
        ' Cell155. Cell66 is subtracted in Cell156.
        If Not Decimal.TryParse(Cell61.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            ' Row 6x values are subtracted, so a reset here raises Cell151 compared with any real
            ' amount typed. Rows 6x to 14x feed only Cell151 to Cell156, and no other cell in this
            ' function reads those six totals.
            Cell61.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell61
            End If
        Else
            Cell61.Text = String.Format("{0:###,###,##0}", CDec(Cell61.Text))
        End If

        Cell62.Text = StrConv(Cell62.Text, VbStrConv.Narrow)
        If Not Decimal.TryParse(Cell62.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Cell62.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell62
            End If
        Else
            Cell62.Text = String.Format("{0:###,###,##0}", CDec(Cell62.Text))
        End If

        ' Row 6x gives Cell66 = Cell63 − Cell64 − Cell65. For example, 300,000 − 200,000 − 10,000
        ' = 90,000. Cell63 is also subtracted directly from Cell53 in Cell153.
        Cell63.Text = StrConv(Cell63.Text, VbStrConv.Narrow)
        If Not Decimal.TryParse(Cell63.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Cell63.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell63
            End If
        Else
            Cell63.Text = String.Format("{0:###,###,###,##0}", CDec(Cell63.Text))
        End If

        Cell64.Text = StrConv(Cell64.Text, VbStrConv.Narrow)
        If Not Decimal.TryParse(Cell64.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Cell64.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell64
            End If
        Else
            Cell64.Text = String.Format("{0:###,###,###,##0}", CDec(Cell64.Text))
        End If

        Cell65.Text = StrConv(Cell65.Text, VbStrConv.Narrow)
        If Not Decimal.TryParse(Cell65.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Cell65.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell65
            End If
        Else
            Cell65.Text = String.Format("{0:###,###,###,##0}", CDec(Cell65.Text))
        End If

        '社会福祉その他（自己負担）：金額
        Cell71.Text = StrConv(Cell71.Text, VbStrConv.Narrow)
        ' Row 7x: the same flow as row 6x, with Cell76 as the derived column and the values
        ' subtracted in Cell151 to Cell156.
        If Not Decimal.TryParse(Cell71.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            ' A failing Cell71 takes focus only if every box in rows 1x to 4x and row 6x passed,
            ' since those blocks run before this one.
            Cell71.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell71
            End If
        Else
            Cell71.Text = String.Format("{0:###,###,##0}", CDec(Cell71.Text))
        End If

        Cell72.Text = StrConv(Cell72.Text, VbStrConv.Narrow)
        If Not Decimal.TryParse(Cell72.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Cell72.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell72
            End If
        Else
            Cell72.Text = String.Format("{0:###,###,##0}", CDec(Cell72.Text))
        End If

        Cell73.Text = StrConv(Cell73.Text, VbStrConv.Narrow)
        If Not Decimal.TryParse(Cell73.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Cell73.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell73
            End If
        Else
            Cell73.Text = String.Format("{0:###,###,###,##0}", CDec(Cell73.Text))
        End If

        Cell74.Text = StrConv(Cell74.Text, VbStrConv.Narrow)
        If Not Decimal.TryParse(Cell74.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Cell74.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell74
            End If
        Else
            Cell74.Text = String.Format("{0:###,###,###,##0}", CDec(Cell74.Text))
        End If

        Cell75.Text = StrConv(Cell75.Text, VbStrConv.Narrow)
        If Not Decimal.TryParse(Cell75.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Cell75.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell75
            End If
        Else
            Cell75.Text = String.Format("{0:###,###,###,##0}", CDec(Cell75.Text))
        End If

        '零細保険料（自己負担）：金額
        Cell81.Text = StrConv(Cell81.Text, VbStrConv.Narrow)
        ' Row 8x: the same flow as row 6x, with Cell86 as the derived column.
        If Not Decimal.TryParse(Cell81.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            ' Row 8x can change only the six cells Cell151 to Cell156, through its five entered
            ' boxes and its derived Cell86. Resetting any of them therefore leaves Cell281 to
            ' Cell286 and Cell331 to Cell336 unchanged.
            Cell81.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell81
            End If
        Else
            Cell81.Text = String.Format("{0:###,###,##0}", CDec(Cell81.Text))
        End If

        Cell82.Text = StrConv(Cell82.Text, VbStrConv.Narrow)
        If Not Decimal.TryParse(Cell82.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Cell82.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell82
            End If
        Else
            Cell82.Text = String.Format("{0:###,###,##0}", CDec(Cell82.Text))
        End If

        Cell83.Text = StrConv(Cell83.Text, VbStrConv.Narrow)
        If Not Decimal.TryParse(Cell83.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Cell83.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell83
            End If
        Else
            Cell83.Text = String.Format("{0:###,###,###,##0}", CDec(Cell83.Text))
        End If

        Cell84.Text = StrConv(Cell84.Text, VbStrConv.Narrow)
        If Not Decimal.TryParse(Cell84.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Cell84.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell84
            End If
        Else
            Cell84.Text = String.Format("{0:###,###,###,##0}", CDec(Cell84.Text))
        End If

        Cell85.Text = StrConv(Cell85.Text, VbStrConv.Narrow)
        If Not Decimal.TryParse(Cell85.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Cell85.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell85
            End If
        Else
            Cell85.Text = String.Format("{0:###,###,###,##0}", CDec(Cell85.Text))
        End If

        '介護保険第２号被保険者に係るもの：金額
        Cell91.Text = StrConv(Cell91.Text, VbStrConv.Narrow)
        ' Row 9x: the same flow as row 6x, with Cell96 as the derived column.
        If Not Decimal.TryParse(Cell91.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            ' Cell153 starts from Cell53 and subtracts column 3 of rows 6x to 14x. For example,
            ' Cell53 1,200,000, Cell63 300,000, Cell93 100,000 and the rest 0 give "800,000".
            Cell91.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell91
            End If
        Else
            Cell91.Text = String.Format("{0:###,###,##0}", CDec(Cell91.Text))
        End If

        Cell92.Text = StrConv(Cell92.Text, VbStrConv.Narrow)
        If Not Decimal.TryParse(Cell92.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Cell92.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell92
            End If
        Else
            Cell92.Text = String.Format("{0:###,###,##0}", CDec(Cell92.Text))
        End If

        Cell93.Text = StrConv(Cell93.Text, VbStrConv.Narrow)
        If Not Decimal.TryParse(Cell93.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Cell93.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell93
            End If
        Else
            Cell93.Text = String.Format("{0:###,###,###,##0}", CDec(Cell93.Text))
        End If

        Cell94.Text = StrConv(Cell94.Text, VbStrConv.Narrow)
        If Not Decimal.TryParse(Cell94.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Cell94.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell94
            End If
        Else
            Cell94.Text = String.Format("{0:###,###,###,##0}", CDec(Cell94.Text))
        End If

        Cell95.Text = StrConv(Cell95.Text, VbStrConv.Narrow)
        If Not Decimal.TryParse(Cell95.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Cell95.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell95
            End If
        Else
            Cell95.Text = String.Format("{0:###,###,###,##0}", CDec(Cell95.Text))
        End If

        '船員保険：金額
        Cell101.Text = StrConv(Cell101.Text, VbStrConv.Narrow)
        ' Row 10x: the same flow as row 6x, with Cell106 as the derived column.
        If Not Decimal.TryParse(Cell101.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            ' Cell156 subtracts only derived values. For example, Cell56 220,000, Cell66 90,000,
            ' Cell106 20,000 and the rest 0 give "110,000". Changing Cell103 to Cell105 therefore
            ' reaches Cell156 only through Cell106.
            Cell101.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell101
            End If
        Else
            Cell101.Text = String.Format("{0:###,###,##0}", CDec(Cell101.Text))
        End If

        Cell102.Text = StrConv(Cell102.Text, VbStrConv.Narrow)
        If Not Decimal.TryParse(Cell102.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Cell102.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell102
            End If
        Else
            Cell102.Text = String.Format("{0:###,###,##0}", CDec(Cell102.Text))
        End If

        Cell103.Text = StrConv(Cell103.Text, VbStrConv.Narrow)
        If Not Decimal.TryParse(Cell103.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Cell103.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell103
            End If
        Else
            Cell103.Text = String.Format("{0:###,###,###,##0}", CDec(Cell103.Text))
        End If

        Cell104.Text = StrConv(Cell104.Text, VbStrConv.Narrow)
        If Not Decimal.TryParse(Cell104.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Cell104.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell104
            End If
        Else
            Cell104.Text = String.Format("{0:###,###,###,##0}", CDec(Cell104.Text))
        End If

        Cell105.Text = StrConv(Cell105.Text, VbStrConv.Narrow)
        If Not Decimal.TryParse(Cell105.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Cell105.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell105
            End If
        Else
            Cell105.Text = String.Format("{0:###,###,###,##0}", CDec(Cell105.Text))
        End If

        '換地給付金：金額
        Cell111.Text = StrConv(Cell111.Text, VbStrConv.Narrow)
        ' Row 11x: the same flow as row 6x, with Cell116 as the derived column.
        If Not Decimal.TryParse(Cell111.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            ' Cell154 starts from Cell54 and subtracts column 4 of rows 6x to 14x. For example,
            ' Cell54 900,000, Cell64 200,000, Cell114 50,000 and the rest 0 give "650,000".
            Cell111.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell111
            End If
        Else
            Cell111.Text = String.Format("{0:###,###,##0}", CDec(Cell111.Text))
        End If

        Cell112.Text = StrConv(Cell112.Text, VbStrConv.Narrow)
        If Not Decimal.TryParse(Cell112.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Cell112.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell112
            End If
        Else
            Cell112.Text = String.Format("{0:###,###,##0}", CDec(Cell112.Text))
        End If

        Cell113.Text = StrConv(Cell113.Text, VbStrConv.Narrow)
        If Not Decimal.TryParse(Cell113.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Cell113.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell113
            End If
        Else
            Cell113.Text = String.Format("{0:###,###,###,##0}", CDec(Cell113.Text))
        End If

        Cell114.Text = StrConv(Cell114.Text, VbStrConv.Narrow)
        If Not Decimal.TryParse(Cell114.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Cell114.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell114
            End If
        Else
            Cell114.Text = String.Format("{0:###,###,###,##0}", CDec(Cell114.Text))
        End If

        Cell115.Text = StrConv(Cell115.Text, VbStrConv.Narrow)
        If Not Decimal.TryParse(Cell115.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Cell115.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell115
            End If
        Else
            Cell115.Text = String.Format("{0:###,###,###,##0}", CDec(Cell115.Text))
        End If

        '換地清算金(20%)：金額
        Cell121.Text = StrConv(Cell121.Text, VbStrConv.Narrow)
        ' Row 12x: the same flow as row 6x, with Cell126 as the derived column.
        If Not Decimal.TryParse(Cell121.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            ' Cell152 works on column 2. For example, Cell52 500,000, Cell62 100,000, Cell122
            ' 40,000 and the rest 0 give "360,000". A result below zero appears with a leading
            ' "-".
            Cell121.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell121
            End If
        Else
            Cell121.Text = String.Format("{0:###,###,##0}", CDec(Cell121.Text))
        End If

        Cell122.Text = StrConv(Cell122.Text, VbStrConv.Narrow)
        If Not Decimal.TryParse(Cell122.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Cell122.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell122
            End If
        Else
            Cell122.Text = String.Format("{0:###,###,##0}", CDec(Cell122.Text))
        End If

        Cell123.Text = StrConv(Cell123.Text, VbStrConv.Narrow)
        If Not Decimal.TryParse(Cell123.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Cell123.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell123
            End If
        Else
            Cell123.Text = String.Format("{0:###,###,###,##0}", CDec(Cell123.Text))
        End If

        Cell124.Text = StrConv(Cell124.Text, VbStrConv.Narrow)
        If Not Decimal.TryParse(Cell124.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Cell124.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell124
            End If
        Else
            Cell124.Text = String.Format("{0:###,###,###,##0}", CDec(Cell124.Text))
        End If

        Cell125.Text = StrConv(Cell125.Text, VbStrConv.Narrow)
        If Not Decimal.TryParse(Cell125.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Cell125.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell125
            End If
        Else
            Cell125.Text = String.Format("{0:###,###,###,##0}", CDec(Cell125.Text))
        End If

        'その他：金額
        Cell131.Text = StrConv(Cell131.Text, VbStrConv.Narrow)
        ' Row 13x: the same flow as row 6x, with Cell136 as the derived column.
        If Not Decimal.TryParse(Cell131.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            ' In check order, row 13x comes after rows 1x to 12x. A bad entry here is focused only
            ' when none of the earlier row blocks reset a box.
            Cell131.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell131
            End If
        Else
            Cell131.Text = String.Format("{0:###,###,##0}", CDec(Cell131.Text))
        End If

        Cell132.Text = StrConv(Cell132.Text, VbStrConv.Narrow)
        If Not Decimal.TryParse(Cell132.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Cell132.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell132
            End If
        Else
            Cell132.Text = String.Format("{0:###,###,##0}", CDec(Cell132.Text))
        End If

        Cell133.Text = StrConv(Cell133.Text, VbStrConv.Narrow)
        If Not Decimal.TryParse(Cell133.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Cell133.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell133
            End If
        Else
            Cell133.Text = String.Format("{0:###,###,###,##0}", CDec(Cell133.Text))
        End If

        Cell134.Text = StrConv(Cell134.Text, VbStrConv.Narrow)
        If Not Decimal.TryParse(Cell134.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Cell134.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell134
            End If
        Else
            Cell134.Text = String.Format("{0:###,###,###,##0}", CDec(Cell134.Text))
        End If

        Cell135.Text = StrConv(Cell135.Text, VbStrConv.Narrow)
        If Not Decimal.TryParse(Cell135.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Cell135.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell135
            End If
        Else
            Cell135.Text = String.Format("{0:###,###,###,##0}", CDec(Cell135.Text))
        End If

        'その他：金額
        Cell141.Text = StrConv(Cell141.Text, VbStrConv.Narrow)
        ' Row 14x: the last row subtracted in Cell151 to Cell156; Cell146 is its derived column.
        If Not Decimal.TryParse(Cell141.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            ' Cell155 starts from Cell55 and subtracts column 5 of rows 6x to 14x. For example,
            ' Cell55 70,000, Cell65 10,000, Cell145 5,000 and the rest 0 give "55,000".
            Cell141.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell141
            End If
        Else
            Cell141.Text = String.Format("{0:###,###,##0}", CDec(Cell141.Text))
        End If

        Cell142.Text = StrConv(Cell142.Text, VbStrConv.Narrow)
        If Not Decimal.TryParse(Cell142.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Cell142.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell142
            End If
        Else
            Cell142.Text = String.Format("{0:###,###,##0}", CDec(Cell142.Text))
        End If

        Cell143.Text = StrConv(Cell143.Text, VbStrConv.Narrow)
        If Not Decimal.TryParse(Cell143.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Cell143.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell143
            End If
        Else
            Cell143.Text = String.Format("{0:###,###,###,##0}", CDec(Cell143.Text))
        End If

        Cell144.Text = StrConv(Cell144.Text, VbStrConv.Narrow)
        If Not Decimal.TryParse(Cell144.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Cell144.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell144
            End If
        Else
            Cell144.Text = String.Format("{0:###,###,###,##0}", CDec(Cell144.Text))
        End If

        Cell145.Text = StrConv(Cell145.Text, VbStrConv.Narrow)
        If Not Decimal.TryParse(Cell145.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Cell145.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell145
            End If
        Else
            Cell145.Text = String.Format("{0:###,###,###,##0}", CDec(Cell145.Text))
        End If

        '（独）都市再生機構：金額
        Cell161.Text = StrConv(Cell161.Text, VbStrConv.Narrow)
        ' Row 16x: Cell161 is summed into Cell261 and Cell162 into Cell262. Cell163, Cell164 and
        ' Cell166 are entered and give Cell165 = Cell163 − Cell164 − Cell166. Cell163, Cell164,
        ' Cell165 and Cell166 are summed into Cell263 to Cell266.
        If Not Decimal.TryParse(Cell161.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            ' Column 1 of rows 16x to 25x is summed only into Cell261, and column 2 only into
            ' Cell262. No other cell here reads Cell261 or Cell262, so Cell281 takes Cell51 and
            ' Cell271 but not Cell261. A reset in Cell161 or Cell162 changes nothing beyond those
            ' two totals.
            Cell161.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell161
            End If
        Else
            Cell161.Text = String.Format("{0:###,###,##0}", CDec(Cell161.Text))
        End If

        Cell162.Text = StrConv(Cell162.Text, VbStrConv.Narrow)
        If Not Decimal.TryParse(Cell162.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Cell162.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell162
            End If
        Else
            Cell162.Text = String.Format("{0:###,###,##0}", CDec(Cell162.Text))
        End If

        ' Cell163 feeds Cell165 and Cell263, and Cell263 is added into Cell283. For example,
        ' Cell163 500,000, Cell183 100,000 and the rest 0 give Cell263 600,000. With Cell53
        ' 1,200,000 and Cell273 40,000, Cell283 is then 1,840,000.
        Cell163.Text = StrConv(Cell163.Text, VbStrConv.Narrow)
        If Not Decimal.TryParse(Cell163.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Cell163.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell163
            End If
        Else
            Cell163.Text = String.Format("{0:###,###,###,##0}", CDec(Cell163.Text))
        End If

        Cell164.Text = StrConv(Cell164.Text, VbStrConv.Narrow)
        If Not Decimal.TryParse(Cell164.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Cell164.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell164
            End If
        Else
            Cell164.Text = String.Format("{0:###,###,###,##0}", CDec(Cell164.Text))
        End If

        ' Cell166 is an entry box, while Cell165 is derived. Column 6 is entered and column 5
        ' derived in rows 16x to 25x, 27x and 29x to 34x. This is the reverse of rows 1x to 14x,
        ' where column 6 is derived.
        Cell166.Text = StrConv(Cell166.Text, VbStrConv.Narrow)
        ' If Cell166 fails, Cell165 becomes Cell163 − Cell164, for example 500,000 − 300,000 =
        ' 200,000, and Cell266 counts this box as 0. A valid Cell166 is subtracted in Cell165 and
        ' added in Cell266, so it pulls the two totals in opposite directions.
        If Not Decimal.TryParse(Cell166.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Cell166.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell166
            End If
        Else
            Cell166.Text = String.Format("{0:###,###,###,##0}", CDec(Cell166.Text))
        End If

        '（独）都市再生機構(都市再生)：金額
        Cell171.Text = StrConv(Cell171.Text, VbStrConv.Narrow)
        ' Row 17x: the same flow as row 16x, with Cell175 derived and all six columns feeding
        ' Cell261 to Cell266.
        If Not Decimal.TryParse(Cell171.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Cell171.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell171
            End If
        Else
            Cell171.Text = String.Format("{0:###,###,##0}", CDec(Cell171.Text))
        End If

        Cell172.Text = StrConv(Cell172.Text, VbStrConv.Narrow)
        If Not Decimal.TryParse(Cell172.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Cell172.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell172
            End If
        Else
            Cell172.Text = String.Format("{0:###,###,##0}", CDec(Cell172.Text))
        End If

        Cell173.Text = StrConv(Cell173.Text, VbStrConv.Narrow)
        If Not Decimal.TryParse(Cell173.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Cell173.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell173
            End If
        Else
            Cell173.Text = String.Format("{0:###,###,###,##0}", CDec(Cell173.Text))
        End If

        Cell174.Text = StrConv(Cell174.Text, VbStrConv.Narrow)
        If Not Decimal.TryParse(Cell174.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Cell174.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell174
            End If
        Else
            Cell174.Text = String.Format("{0:###,###,###,##0}", CDec(Cell174.Text))
        End If

        ' Cell176 enters Cell175 with a minus sign and Cell266 with a plus sign. Raising it by
        ' 5,000 therefore lowers Cell175, Cell265, Cell285 and Cell335 by 5,000. It also raises
        ' Cell266, Cell286 and Cell336 by 5,000.
        Cell176.Text = StrConv(Cell176.Text, VbStrConv.Narrow)
        If Not Decimal.TryParse(Cell176.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Cell176.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell176
            End If
        Else
            Cell176.Text = String.Format("{0:###,###,###,##0}", CDec(Cell176.Text))
        End If

        '駐留軍等再配分資金貸付金元利金等納付金（年金分）：金額
        Cell181.Text = StrConv(Cell181.Text, VbStrConv.Narrow)
        ' Row 18x: the same flow as row 16x, with Cell185 derived.
        If Not Decimal.TryParse(Cell181.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            ' Row 18x is checked in the same five steps as row 16x: columns 1 to 4, then column 6.
            ' Column 5 is never checked here because the calculation section always overwrites it.
            Cell181.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell181
            End If
        Else
            Cell181.Text = String.Format("{0:###,###,##0}", CDec(Cell181.Text))
        End If

        Cell182.Text = StrConv(Cell182.Text, VbStrConv.Narrow)
        If Not Decimal.TryParse(Cell182.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Cell182.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell182
            End If
        Else
            Cell182.Text = String.Format("{0:###,###,##0}", CDec(Cell182.Text))
        End If

        Cell183.Text = StrConv(Cell183.Text, VbStrConv.Narrow)
        If Not Decimal.TryParse(Cell183.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Cell183.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell183
            End If
        Else
            Cell183.Text = String.Format("{0:###,###,###,##0}", CDec(Cell183.Text))
        End If

        Cell184.Text = StrConv(Cell184.Text, VbStrConv.Narrow)
        If Not Decimal.TryParse(Cell184.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Cell184.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell184
            End If
        Else
            Cell184.Text = String.Format("{0:###,###,###,##0}", CDec(Cell184.Text))
        End If

        Cell186.Text = StrConv(Cell186.Text, VbStrConv.Narrow)
        If Not Decimal.TryParse(Cell186.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Cell186.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell186
            End If
        Else
            Cell186.Text = String.Format("{0:###,###,###,##0}", CDec(Cell186.Text))
        End If

        '元利償還金：金額
        Cell191.Text = StrConv(Cell191.Text, VbStrConv.Narrow)
        ' Row 19x: the same flow as row 16x, with Cell195 derived.
        If Not Decimal.TryParse(Cell191.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            ' Row 19x column 3 and column 4 values enter Cell263 and Cell264 directly, as well as
            ' Cell195 through the difference. Each therefore reaches Cell283 or Cell284 by two
            ' routes, once as an addend and once inside Cell265.
            Cell191.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell191
            End If
        Else
            Cell191.Text = String.Format("{0:###,###,##0}", CDec(Cell191.Text))
        End If

        Cell192.Text = StrConv(Cell192.Text, VbStrConv.Narrow)
        If Not Decimal.TryParse(Cell192.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Cell192.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell192
            End If
        Else
            Cell192.Text = String.Format("{0:###,###,##0}", CDec(Cell192.Text))
        End If

        Cell193.Text = StrConv(Cell193.Text, VbStrConv.Narrow)
        If Not Decimal.TryParse(Cell193.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Cell193.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell193
            End If
        Else
            Cell193.Text = String.Format("{0:###,###,###,##0}", CDec(Cell193.Text))
        End If

        Cell194.Text = StrConv(Cell194.Text, VbStrConv.Narrow)
        If Not Decimal.TryParse(Cell194.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Cell194.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell194
            End If
        Else
            Cell194.Text = String.Format("{0:###,###,###,##0}", CDec(Cell194.Text))
        End If

        Cell196.Text = StrConv(Cell196.Text, VbStrConv.Narrow)
        If Not Decimal.TryParse(Cell196.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Cell196.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell196
            End If
        Else
            Cell196.Text = String.Format("{0:###,###,###,##0}", CDec(Cell196.Text))
        End If

        '児童手当拠出金：金額
        Cell201.Text = StrConv(Cell201.Text, VbStrConv.Narrow)
        ' Row 20x: the same flow as row 16x, with Cell205 derived.
        If Not Decimal.TryParse(Cell201.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            ' Cell264 sums column 4 of rows 16x to 25x. For example, Cell164 300,000, Cell214
            ' 25,000 and the rest 0 give 325,000. Cell284 then adds Cell54 and Cell274 to that.
            Cell201.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell201
            End If
        Else
            Cell201.Text = String.Format("{0:###,###,##0}", CDec(Cell201.Text))
        End If

        Cell202.Text = StrConv(Cell202.Text, VbStrConv.Narrow)
        If Not Decimal.TryParse(Cell202.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Cell202.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell202
            End If
        Else
            Cell202.Text = String.Format("{0:###,###,##0}", CDec(Cell202.Text))
        End If

        Cell203.Text = StrConv(Cell203.Text, VbStrConv.Narrow)
        If Not Decimal.TryParse(Cell203.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Cell203.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell203
            End If
        Else
            Cell203.Text = String.Format("{0:###,###,###,##0}", CDec(Cell203.Text))
        End If

        Cell204.Text = StrConv(Cell204.Text, VbStrConv.Narrow)
        If Not Decimal.TryParse(Cell204.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Cell204.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell204
            End If
        Else
            Cell204.Text = String.Format("{0:###,###,###,##0}", CDec(Cell204.Text))
        End If

        Cell206.Text = StrConv(Cell206.Text, VbStrConv.Narrow)
        If Not Decimal.TryParse(Cell206.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Cell206.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell206
            End If
        Else
            Cell206.Text = String.Format("{0:###,###,###,##0}", CDec(Cell206.Text))
        End If

        'その他（自己負担）：金額
        Cell211.Text = StrConv(Cell211.Text, VbStrConv.Narrow)
        ' Row 21x: the same flow as row 16x, with Cell215 derived.
        If Not Decimal.TryParse(Cell211.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            ' Cell265 sums the derived column 5 of rows 16x to 25x. For example, Cell165 180,000,
            ' Cell175 20,000 and the rest 0 give 200,000. Cell285 then adds Cell55 and Cell275,
            ' for instance 70,000 + 200,000 + 5,000 = 275,000.
            Cell211.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell211
            End If
        Else
            Cell211.Text = String.Format("{0:###,###,##0}", CDec(Cell211.Text))
        End If

        Cell212.Text = StrConv(Cell212.Text, VbStrConv.Narrow)
        If Not Decimal.TryParse(Cell212.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Cell212.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell212
            End If
        Else
            Cell212.Text = String.Format("{0:###,###,##0}", CDec(Cell212.Text))
        End If

        Cell213.Text = StrConv(Cell213.Text, VbStrConv.Narrow)
        If Not Decimal.TryParse(Cell213.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Cell213.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell213
            End If
        Else
            Cell213.Text = String.Format("{0:###,###,###,##0}", CDec(Cell213.Text))
        End If

        Cell214.Text = StrConv(Cell214.Text, VbStrConv.Narrow)
        If Not Decimal.TryParse(Cell214.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Cell214.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell214
            End If
        Else
            Cell214.Text = String.Format("{0:###,###,###,##0}", CDec(Cell214.Text))
        End If

        Cell216.Text = StrConv(Cell216.Text, VbStrConv.Narrow)
        If Not Decimal.TryParse(Cell216.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Cell216.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell216
            End If
        Else
            Cell216.Text = String.Format("{0:###,###,###,##0}", CDec(Cell216.Text))
        End If

        '産業廃棄物処理基金（徴収金）(中小機構)：金額
        Cell221.Text = StrConv(Cell221.Text, VbStrConv.Narrow)
        ' Row 22x: the same flow as row 16x, with Cell225 derived.
        If Not Decimal.TryParse(Cell221.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            ' Cell266 sums the entered column 6 of rows 16x to 25x. For example, Cell166 20,000,
            ' Cell236 3,000 and the rest 0 give 23,000, which Cell286 adds to Cell56 and Cell276.
            Cell221.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell221
            End If
        Else
            Cell221.Text = String.Format("{0:###,###,##0}", CDec(Cell221.Text))
        End If

        Cell222.Text = StrConv(Cell222.Text, VbStrConv.Narrow)
        If Not Decimal.TryParse(Cell222.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Cell222.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell222
            End If
        Else
            Cell222.Text = String.Format("{0:###,###,##0}", CDec(Cell222.Text))
        End If

        Cell223.Text = StrConv(Cell223.Text, VbStrConv.Narrow)
        If Not Decimal.TryParse(Cell223.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Cell223.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell223
            End If
        Else
            Cell223.Text = String.Format("{0:###,###,###,##0}", CDec(Cell223.Text))
        End If

        Cell224.Text = StrConv(Cell224.Text, VbStrConv.Narrow)
        If Not Decimal.TryParse(Cell224.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Cell224.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell224
            End If
        Else
            Cell224.Text = String.Format("{0:###,###,###,##0}", CDec(Cell224.Text))
        End If

        Cell226.Text = StrConv(Cell226.Text, VbStrConv.Narrow)
        If Not Decimal.TryParse(Cell226.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Cell226.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell226
            End If
        Else
            Cell226.Text = String.Format("{0:###,###,###,##0}", CDec(Cell226.Text))
        End If

        '産業廃棄物処理基金（事業負担金）(中小機構)：金額
        Cell231.Text = StrConv(Cell231.Text, VbStrConv.Narrow)
        ' Row 23x: the same flow as row 16x, with Cell235 derived.
        If Not Decimal.TryParse(Cell231.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            ' Rows 22x to 25x follow row 16x cell for cell. Their derived Cell225, Cell235,
            ' Cell245 and Cell255 are computed before Cell265 in the calculation section.
            Cell231.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell231
            End If
        Else
            Cell231.Text = String.Format("{0:###,###,##0}", CDec(Cell231.Text))
        End If

        Cell232.Text = StrConv(Cell232.Text, VbStrConv.Narrow)
        If Not Decimal.TryParse(Cell232.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Cell232.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell232
            End If
        Else
            Cell232.Text = String.Format("{0:###,###,##0}", CDec(Cell232.Text))
        End If

        Cell233.Text = StrConv(Cell233.Text, VbStrConv.Narrow)
        If Not Decimal.TryParse(Cell233.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Cell233.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell233
            End If
        Else
            Cell233.Text = String.Format("{0:###,###,###,##0}", CDec(Cell233.Text))
        End If

        Cell234.Text = StrConv(Cell234.Text, VbStrConv.Narrow)
        If Not Decimal.TryParse(Cell234.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Cell234.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell234
            End If
        Else
            Cell234.Text = String.Format("{0:###,###,###,##0}", CDec(Cell234.Text))
        End If

        Cell236.Text = StrConv(Cell236.Text, VbStrConv.Narrow)
        If Not Decimal.TryParse(Cell236.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Cell236.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell236
            End If
        Else
            Cell236.Text = String.Format("{0:###,###,###,##0}", CDec(Cell236.Text))
        End If

        '産業廃棄物処理基金（利子）(中小機構)：金額
        Cell241.Text = StrConv(Cell241.Text, VbStrConv.Narrow)
        ' Row 24x: the same flow as row 16x, with Cell245 derived.
        If Not Decimal.TryParse(Cell241.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            ' A failing box in row 24x gets focus only if every earlier row, from 1x through 23x,
            ' passed.
            Cell241.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell241
            End If
        Else
            Cell241.Text = String.Format("{0:###,###,##0}", CDec(Cell241.Text))
        End If

        Cell242.Text = StrConv(Cell242.Text, VbStrConv.Narrow)
        If Not Decimal.TryParse(Cell242.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Cell242.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell242
            End If
        Else
            Cell242.Text = String.Format("{0:###,###,##0}", CDec(Cell242.Text))
        End If

        Cell243.Text = StrConv(Cell243.Text, VbStrConv.Narrow)
        If Not Decimal.TryParse(Cell243.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Cell243.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell243
            End If
        Else
            Cell243.Text = String.Format("{0:###,###,###,##0}", CDec(Cell243.Text))
        End If

        Cell244.Text = StrConv(Cell244.Text, VbStrConv.Narrow)
        If Not Decimal.TryParse(Cell244.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Cell244.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell244
            End If
        Else
            Cell244.Text = String.Format("{0:###,###,###,##0}", CDec(Cell244.Text))
        End If

        Cell246.Text = StrConv(Cell246.Text, VbStrConv.Narrow)
        If Not Decimal.TryParse(Cell246.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Cell246.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell246
            End If
        Else
            Cell246.Text = String.Format("{0:###,###,###,##0}", CDec(Cell246.Text))
        End If

        '産業廃棄物処理基金（借入金(中小機構)）：金額
        Cell251.Text = StrConv(Cell251.Text, VbStrConv.Narrow)
        ' Row 25x: the last row summed into Cell261 to Cell266; Cell255 is its derived column.
        If Not Decimal.TryParse(Cell251.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            ' Cell251 to Cell256 are the last addends of Cell261 to Cell266. After this row's
            ' checks, every operand those six sums read is parseable.
            Cell251.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell251
            End If
        Else
            Cell251.Text = String.Format("{0:###,###,##0}", CDec(Cell251.Text))
        End If

        Cell252.Text = StrConv(Cell252.Text, VbStrConv.Narrow)
        If Not Decimal.TryParse(Cell252.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Cell252.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell252
            End If
        Else
            Cell252.Text = String.Format("{0:###,###,##0}", CDec(Cell252.Text))
        End If

        Cell253.Text = StrConv(Cell253.Text, VbStrConv.Narrow)
        If Not Decimal.TryParse(Cell253.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Cell253.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell253
            End If
        Else
            Cell253.Text = String.Format("{0:###,###,###,##0}", CDec(Cell253.Text))
        End If

        Cell254.Text = StrConv(Cell254.Text, VbStrConv.Narrow)
        If Not Decimal.TryParse(Cell254.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Cell254.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell254
            End If
        Else
            Cell254.Text = String.Format("{0:###,###,###,##0}", CDec(Cell254.Text))
        End If

        Cell256.Text = StrConv(Cell256.Text, VbStrConv.Narrow)
        If Not Decimal.TryParse(Cell256.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Cell256.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell256
            End If
        Else
            Cell256.Text = String.Format("{0:###,###,###,##0}", CDec(Cell256.Text))
        End If

        '犯罪被害者補償拠出金：金額
        Cell271.Text = StrConv(Cell271.Text, VbStrConv.Narrow)
        ' Row 27x: Cell271 is added into Cell281 and Cell272 into Cell282. Cell273, Cell274 and
        ' Cell276 give Cell275 and are added into Cell283, Cell284 and Cell286. Cell275 is added
        ' into Cell285.
        If Not Decimal.TryParse(Cell271.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            ' Cell271 is added to Cell51 in Cell281, and Cell272 to Cell52 in Cell282. For
            ' example, Cell51 1,255,000 and Cell271 40,000 give Cell281 1,295,000, the starting
            ' value of Cell331.
            Cell271.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell271
            End If
        Else
            Cell271.Text = String.Format("{0:###,###,##0}", CDec(Cell271.Text))
        End If

        Cell272.Text = StrConv(Cell272.Text, VbStrConv.Narrow)
        If Not Decimal.TryParse(Cell272.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Cell272.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell272
            End If
        Else
            Cell272.Text = String.Format("{0:###,###,##0}", CDec(Cell272.Text))
        End If

        Cell273.Text = StrConv(Cell273.Text, VbStrConv.Narrow)
        If Not Decimal.TryParse(Cell273.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Cell273.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell273
            End If
        Else
            Cell273.Text = String.Format("{0:###,###,###,##0}", CDec(Cell273.Text))
        End If

        Cell274.Text = StrConv(Cell274.Text, VbStrConv.Narrow)
        If Not Decimal.TryParse(Cell274.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Cell274.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell274
            End If
        Else
            Cell274.Text = String.Format("{0:###,###,###,##0}", CDec(Cell274.Text))
        End If

        ' Cell276 is subtracted in Cell275 and added in Cell286. For example, Cell273 60,000,
        ' Cell274 50,000 and Cell276 5,000 give Cell275 5,000. Cell286 then takes the 5,000 from
        ' Cell276 directly.
        Cell276.Text = StrConv(Cell276.Text, VbStrConv.Narrow)
        If Not Decimal.TryParse(Cell276.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Cell276.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell276
            End If
        Else
            Cell276.Text = String.Format("{0:###,###,###,##0}", CDec(Cell276.Text))
        End If

        '国民年金保険料：金額
        Cell341.Text = StrConv(Cell341.Text, VbStrConv.Narrow)
        ' Row 34x is checked before rows 29x, 30x and 31x. A bad entry here therefore takes focus
        ' ahead of bad entries in those rows. Cell341 to Cell344 are subtracted in Cell331 to
        ' Cell334. Cell346 gives Cell345 with Cell343 and Cell344 and is subtracted in Cell336.
        ' Cell345 is subtracted in Cell335.
        If Not Decimal.TryParse(Cell341.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            ' Cell341 to Cell344 are subtracted last in Cell331 to Cell334. For example, Cell281
            ' 1,295,000, Cell291 10,000, Cell341 30,000 and the other operands 0 give Cell331
            ' "1,255,000".
            Cell341.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell341
            End If
        Else
            Cell341.Text = String.Format("{0:###,###,##0}", CDec(Cell341.Text))
        End If

        Cell342.Text = StrConv(Cell342.Text, VbStrConv.Narrow)
        If Not Decimal.TryParse(Cell342.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Cell342.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell342
            End If
        Else
            Cell342.Text = String.Format("{0:###,###,##0}", CDec(Cell342.Text))
        End If

        Cell343.Text = StrConv(Cell343.Text, VbStrConv.Narrow)
        If Not Decimal.TryParse(Cell343.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Cell343.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell343
            End If
        Else
            Cell343.Text = String.Format("{0:###,###,###,##0}", CDec(Cell343.Text))
        End If

        Cell344.Text = StrConv(Cell344.Text, VbStrConv.Narrow)
        If Not Decimal.TryParse(Cell344.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Cell344.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell344
            End If
        Else
            Cell344.Text = String.Format("{0:###,###,###,##0}", CDec(Cell344.Text))
        End If

        ' Cell346 is subtracted in Cell345 and in Cell336. For example, Cell343 100,000, Cell344
        ' 80,000 and Cell346 5,000 give Cell345 15,000, which Cell335 subtracts from Cell285.
        Cell346.Text = StrConv(Cell346.Text, VbStrConv.Narrow)
        If Not Decimal.TryParse(Cell346.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Cell346.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell346
            End If
        Else
            Cell346.Text = String.Format("{0:###,###,###,##0}", CDec(Cell346.Text))
        End If

        '特別徴収遅延金：金額
        Cell291.Text = StrConv(Cell291.Text, VbStrConv.Narrow)
        ' Row 29x: Cell291 to Cell294 are subtracted in Cell331 to Cell334. Cell293, Cell294 and
        ' Cell296 give Cell295, which is subtracted in Cell335. Cell296 is subtracted in Cell336.
        If Not Decimal.TryParse(Cell291.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            ' Row 29x values are subtracted from the Cell281 to Cell286 totals. For example,
            ' Cell282 500,000, Cell292 20,000 and Cell302, Cell312 and Cell342 at 0 give Cell332
            ' "480,000".
            Cell291.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell291
            End If
        Else
            Cell291.Text = String.Format("{0:###,###,##0}", CDec(Cell291.Text))
        End If

        Cell292.Text = StrConv(Cell292.Text, VbStrConv.Narrow)
        If Not Decimal.TryParse(Cell292.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Cell292.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell292
            End If
        Else
            Cell292.Text = String.Format("{0:###,###,##0}", CDec(Cell292.Text))
        End If

        Cell293.Text = StrConv(Cell293.Text, VbStrConv.Narrow)
        If Not Decimal.TryParse(Cell293.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Cell293.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell293
            End If
        Else
            Cell293.Text = String.Format("{0:###,###,###,##0}", CDec(Cell293.Text))
        End If

        Cell294.Text = StrConv(Cell294.Text, VbStrConv.Narrow)
        If Not Decimal.TryParse(Cell294.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Cell294.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell294
            End If
        Else
            Cell294.Text = String.Format("{0:###,###,###,##0}", CDec(Cell294.Text))
        End If

        ' Cell296 lowers Cell295 and is subtracted in Cell336. For example, Cell293 40,000,
        ' Cell294 30,000 and Cell296 2,000 give Cell295 8,000.
        Cell296.Text = StrConv(Cell296.Text, VbStrConv.Narrow)
        If Not Decimal.TryParse(Cell296.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Cell296.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell296
            End If
        Else
            Cell296.Text = String.Format("{0:###,###,###,##0}", CDec(Cell296.Text))
        End If

        '特別徴収金再差押に係る延滞金：金額
        Cell301.Text = StrConv(Cell301.Text, VbStrConv.Narrow)
        ' Row 30x: the same flow as row 29x, with Cell305 derived and subtracted in Cell335.
        If Not Decimal.TryParse(Cell301.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            ' Row 30x feeds Cell331 to Cell336 with a minus sign, like rows 29x, 31x and 34x. For
            ' example, Cell283 1,840,000, Cell293 40,000, Cell343 100,000 and Cell303 and Cell313
            ' at 0 give Cell333 "1,700,000".
            Cell301.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell301
            End If
        Else
            Cell301.Text = String.Format("{0:###,###,##0}", CDec(Cell301.Text))
        End If

        Cell302.Text = StrConv(Cell302.Text, VbStrConv.Narrow)
        If Not Decimal.TryParse(Cell302.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Cell302.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell302
            End If
        Else
            Cell302.Text = String.Format("{0:###,###,##0}", CDec(Cell302.Text))
        End If

        Cell303.Text = StrConv(Cell303.Text, VbStrConv.Narrow)
        If Not Decimal.TryParse(Cell303.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Cell303.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell303
            End If
        Else
            Cell303.Text = String.Format("{0:###,###,###,##0}", CDec(Cell303.Text))
        End If

        Cell304.Text = StrConv(Cell304.Text, VbStrConv.Narrow)
        If Not Decimal.TryParse(Cell304.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Cell304.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell304
            End If
        Else
            Cell304.Text = String.Format("{0:###,###,###,##0}", CDec(Cell304.Text))
        End If

        Cell306.Text = StrConv(Cell306.Text, VbStrConv.Narrow)
        If Not Decimal.TryParse(Cell306.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Cell306.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell306
            End If
        Else
            Cell306.Text = String.Format("{0:###,###,###,##0}", CDec(Cell306.Text))
        End If

        '加算金：金額
        Cell311.Text = StrConv(Cell311.Text, VbStrConv.Narrow)
        ' Row 31x: the same flow as row 29x, with Cell315 derived and subtracted in Cell335.
        If Not Decimal.TryParse(Cell311.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            ' Row 31x is the last row checked. Cell335 starts from Cell285 and subtracts Cell295,
            ' Cell305, Cell315 and Cell345. For example, 275,000 − 8,000 − 0 − 0 − 15,000 =
            ' 252,000.
            Cell311.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell311
            End If
        Else
            Cell311.Text = String.Format("{0:###,###,##0}", CDec(Cell311.Text))
        End If

        Cell312.Text = StrConv(Cell312.Text, VbStrConv.Narrow)
        If Not Decimal.TryParse(Cell312.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Cell312.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell312
            End If
        Else
            Cell312.Text = String.Format("{0:###,###,##0}", CDec(Cell312.Text))
        End If

        Cell313.Text = StrConv(Cell313.Text, VbStrConv.Narrow)
        If Not Decimal.TryParse(Cell313.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Cell313.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell313
            End If
        Else
            Cell313.Text = String.Format("{0:###,###,###,##0}", CDec(Cell313.Text))
        End If

        Cell314.Text = StrConv(Cell314.Text, VbStrConv.Narrow)
        If Not Decimal.TryParse(Cell314.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Cell314.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell314
            End If
        Else
            Cell314.Text = String.Format("{0:###,###,###,##0}", CDec(Cell314.Text))
        End If

        ' Cell316 is the last box checked. Cell336 starts from Cell286 and subtracts Cell296,
        ' Cell306, Cell316 and Cell346. For example, Cell286 248,000, Cell296 2,000 and Cell346
        ' 5,000, with the rest 0, give 241,000.
        Cell316.Text = StrConv(Cell316.Text, VbStrConv.Narrow)
        If Not Decimal.TryParse(Cell316.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Cell316.Text = 0
            If Not Changed_Flg Then
                Changed_Flg = True
                objTB = Cell316
            End If
        Else
            ' The calculation section below calls Decimal.Parse without a style, which accepts a
            ' sign, group separators and a decimal point. That parse depends on every entry box
            ' having passed through a block above, so a new entry box needs its own block placed
            ' before the section.
            Cell316.Text = String.Format("{0:###,###,###,##0}", CDec(Cell316.Text))
        End If

        'EDIT AREA

        '現年度課税分：控除額
        Cell16.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Cell13.Text) - Decimal.Parse(Cell14.Text) - Decimal.Parse(Cell15.Text))

        '滞納繰越分：控除額
        Cell26.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Cell23.Text) - Decimal.Parse(Cell24.Text) - Decimal.Parse(Cell25.Text))

        '加算金：控除額
        Cell36.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Cell33.Text) - Decimal.Parse(Cell34.Text) - Decimal.Parse(Cell35.Text))

        '延滞金：控除額
        Cell46.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Cell43.Text) - Decimal.Parse(Cell44.Text) - Decimal.Parse(Cell45.Text))

        '本税("課税事業"＋"その他")：所定納期までの納付額
        Cell51.Text = String.Format("{0:###,###,##0}", Decimal.Parse(Cell11.Text) + Decimal.Parse(Cell21.Text) + Decimal.Parse(Cell31.Text) + Decimal.Parse(Cell41.Text))

        '本税("課税事業"＋"その他")：差引超過額
        Cell52.Text = String.Format("{0:###,###,##0}", Decimal.Parse(Cell12.Text) + Decimal.Parse(Cell22.Text) + Decimal.Parse(Cell32.Text) + Decimal.Parse(Cell42.Text))

        '現年度課税分：調定額
        Cell53.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Cell13.Text) + Decimal.Parse(Cell23.Text) + Decimal.Parse(Cell33.Text) + Decimal.Parse(Cell43.Text))

        '現年度課税分：収入済額
        Cell54.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Cell14.Text) + Decimal.Parse(Cell24.Text) + Decimal.Parse(Cell34.Text) + Decimal.Parse(Cell44.Text))

        '現年度課税分：控除額
        Cell55.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Cell15.Text) + Decimal.Parse(Cell25.Text) + Decimal.Parse(Cell35.Text) + Decimal.Parse(Cell45.Text))

        '現年度課税分：不納欠損額
        Cell56.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Cell16.Text) + Decimal.Parse(Cell26.Text) + Decimal.Parse(Cell36.Text) + Decimal.Parse(Cell46.Text))

        '介護保険第２号被保険者に係るもの：収入済額
        Cell66.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Cell63.Text) - Decimal.Parse(Cell64.Text) - Decimal.Parse(Cell65.Text))

        '船員保険：収入済額
        Cell76.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Cell73.Text) - Decimal.Parse(Cell74.Text) - Decimal.Parse(Cell75.Text))

        '換地給付金：収入済額
        Cell86.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Cell83.Text) - Decimal.Parse(Cell84.Text) - Decimal.Parse(Cell85.Text))

        '換地清算金(20%)：収入済額
        Cell96.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Cell93.Text) - Decimal.Parse(Cell94.Text) - Decimal.Parse(Cell95.Text))

        'その他：収入済額
        Cell106.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Cell103.Text) - Decimal.Parse(Cell104.Text) - Decimal.Parse(Cell105.Text))

        'その他：収入済額
        Cell116.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Cell113.Text) - Decimal.Parse(Cell114.Text) - Decimal.Parse(Cell115.Text))

        '（独）都市再生機構：収入済額
        Cell126.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Cell123.Text) - Decimal.Parse(Cell124.Text) - Decimal.Parse(Cell125.Text))

        '（独）都市再生機構(都市再生)：収入済額
        Cell136.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Cell133.Text) - Decimal.Parse(Cell134.Text) - Decimal.Parse(Cell135.Text))

        '駐留軍等再配分資金貸付金元利金等納付金（年金分）：収入済額
        Cell146.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Cell143.Text) - Decimal.Parse(Cell144.Text) - Decimal.Parse(Cell145.Text))

        ' Cell151 is Cell51 minus column 1 of rows 6x to 14x. Cell51 must already be recomputed
        ' above. For example, Cell51 1,000,000, Cell61 200,000, Cell71 50,000 and the rest 0 give
        ' 750,000. A result below zero is shown with a leading "-".
        Cell151.Text = String.Format("{0:###,###,##0}", Decimal.Parse(Cell51.Text) - Decimal.Parse(Cell61.Text) - Decimal.Parse(Cell71.Text) - Decimal.Parse(Cell81.Text) - Decimal.Parse(Cell91.Text) - Decimal.Parse(Cell101.Text) - Decimal.Parse(Cell111.Text) - Decimal.Parse(Cell121.Text) - Decimal.Parse(Cell131.Text) - Decimal.Parse(Cell141.Text))

        ' Column 2 works the same way, starting from Cell52 and subtracting the entered Cell62 to
        ' Cell142.
        Cell152.Text = String.Format("{0:###,###,##0}", Decimal.Parse(Cell52.Text) - Decimal.Parse(Cell62.Text) - Decimal.Parse(Cell72.Text) - Decimal.Parse(Cell82.Text) - Decimal.Parse(Cell92.Text) - Decimal.Parse(Cell102.Text) - Decimal.Parse(Cell112.Text) - Decimal.Parse(Cell122.Text) - Decimal.Parse(Cell132.Text) - Decimal.Parse(Cell142.Text))

        ' Column 3 works the same way, starting from Cell53, the sum of Cell13, Cell23, Cell33 and
        ' Cell43, and subtracting the entered Cell63 to Cell143.
        Cell153.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Cell53.Text) - Decimal.Parse(Cell63.Text) - Decimal.Parse(Cell73.Text) - Decimal.Parse(Cell83.Text) - Decimal.Parse(Cell93.Text) - Decimal.Parse(Cell103.Text) - Decimal.Parse(Cell113.Text) - Decimal.Parse(Cell123.Text) - Decimal.Parse(Cell133.Text) - Decimal.Parse(Cell143.Text))

        ' Column 4 starts from Cell54 and subtracts the entered Cell64 to Cell144.
        Cell154.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Cell54.Text) - Decimal.Parse(Cell64.Text) - Decimal.Parse(Cell74.Text) - Decimal.Parse(Cell84.Text) - Decimal.Parse(Cell94.Text) - Decimal.Parse(Cell104.Text) - Decimal.Parse(Cell114.Text) - Decimal.Parse(Cell124.Text) - Decimal.Parse(Cell134.Text) - Decimal.Parse(Cell144.Text))

        ' Column 5 starts from Cell55 and subtracts the entered Cell65 to Cell145.
        Cell155.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Cell55.Text) - Decimal.Parse(Cell65.Text) - Decimal.Parse(Cell75.Text) - Decimal.Parse(Cell85.Text) - Decimal.Parse(Cell95.Text) - Decimal.Parse(Cell105.Text) - Decimal.Parse(Cell115.Text) - Decimal.Parse(Cell125.Text) - Decimal.Parse(Cell135.Text) - Decimal.Parse(Cell145.Text))

        ' Every operand here is itself derived. Cell56 sums Cell16 to Cell46, and Cell66 to
        ' Cell146 are differences computed above. This line must stay after all of them, or it
        ' reads values left over from the previous post.
        Cell156.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Cell56.Text) - Decimal.Parse(Cell66.Text) - Decimal.Parse(Cell76.Text) - Decimal.Parse(Cell86.Text) - Decimal.Parse(Cell96.Text) - Decimal.Parse(Cell106.Text) - Decimal.Parse(Cell116.Text) - Decimal.Parse(Cell126.Text) - Decimal.Parse(Cell136.Text) - Decimal.Parse(Cell146.Text))

        ' Cell165 = Cell163 − Cell164 − Cell166, e.g. 500,000 − 300,000 − 20,000 = 180,000. It is
        ' summed into Cell265, so it must be set before that line.
        Cell165.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Cell163.Text) - Decimal.Parse(Cell164.Text) - Decimal.Parse(Cell166.Text))

        ' Cell175 is summed into Cell265 and must be set before it.
        Cell175.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Cell173.Text) - Decimal.Parse(Cell174.Text) - Decimal.Parse(Cell176.Text))

        ' Cell185 is summed into Cell265 and must be set before it.
        Cell185.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Cell183.Text) - Decimal.Parse(Cell184.Text) - Decimal.Parse(Cell186.Text))

        ' Cell195 is summed into Cell265 and must be set before it.
        Cell195.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Cell193.Text) - Decimal.Parse(Cell194.Text) - Decimal.Parse(Cell196.Text))

        '児童手当拠出金：収入済額
        Cell205.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Cell203.Text) - Decimal.Parse(Cell204.Text) - Decimal.Parse(Cell206.Text))

        ' Cell215, like Cell205 and Cell225 to Cell255, is summed into Cell265. Keep all of these
        ' difference lines above that sum.
        Cell215.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Cell213.Text) - Decimal.Parse(Cell214.Text) - Decimal.Parse(Cell216.Text))

        '産業廃棄物処理基金（徴収金）(中小機構)：収入済額
        Cell225.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Cell223.Text) - Decimal.Parse(Cell224.Text) - Decimal.Parse(Cell226.Text))

        '産業廃棄物処理基金（事業負担金）(中小機構)：収入済額
        Cell235.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Cell233.Text) - Decimal.Parse(Cell234.Text) - Decimal.Parse(Cell236.Text))

        '産業廃棄物処理基金（利子）(中小機構)：収入済額
        Cell245.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Cell243.Text) - Decimal.Parse(Cell244.Text) - Decimal.Parse(Cell246.Text))

        '産業廃棄物処理基金（借入金(中小機構)）：収入済額
        Cell255.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Cell253.Text) - Decimal.Parse(Cell254.Text) - Decimal.Parse(Cell256.Text))

        '本税("社会福祉"+"議員年金"+"国民健康保健"+"介護保険第２号?"+"船員保険"+"換地給付"+"換地清算"+"その他"+"（独）?" )：所定納期までの納付額
        Cell261.Text = String.Format("{0:###,###,##0}", Decimal.Parse(Cell161.Text) + Decimal.Parse(Cell171.Text) + Decimal.Parse(Cell181.Text) + Decimal.Parse(Cell191.Text) + Decimal.Parse(Cell201.Text) + Decimal.Parse(Cell211.Text) + Decimal.Parse(Cell221.Text) + Decimal.Parse(Cell231.Text) + Decimal.Parse(Cell241.Text) + Decimal.Parse(Cell251.Text))

        '本税("社会福祉"+"議員年金"+"国民健康保健"+"介護保険第２号?"+"船員保険"+"換地給付"+"換地清算"+"その他"+"（独）?" )：差引超過額
        Cell262.Text = String.Format("{0:###,###,##0}", Decimal.Parse(Cell162.Text) + Decimal.Parse(Cell172.Text) + Decimal.Parse(Cell182.Text) + Decimal.Parse(Cell192.Text) + Decimal.Parse(Cell202.Text) + Decimal.Parse(Cell212.Text) + Decimal.Parse(Cell222.Text) + Decimal.Parse(Cell232.Text) + Decimal.Parse(Cell242.Text) + Decimal.Parse(Cell252.Text))

        '社会福祉の特養の現年度課税分：調定額
        Cell263.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Cell163.Text) + Decimal.Parse(Cell173.Text) + Decimal.Parse(Cell183.Text) + Decimal.Parse(Cell193.Text) + Decimal.Parse(Cell203.Text) + Decimal.Parse(Cell213.Text) + Decimal.Parse(Cell223.Text) + Decimal.Parse(Cell233.Text) + Decimal.Parse(Cell243.Text) + Decimal.Parse(Cell253.Text))

        '現年度課税分：収入済額
        Cell264.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Cell164.Text) + Decimal.Parse(Cell174.Text) + Decimal.Parse(Cell184.Text) + Decimal.Parse(Cell194.Text) + Decimal.Parse(Cell204.Text) + Decimal.Parse(Cell214.Text) + Decimal.Parse(Cell224.Text) + Decimal.Parse(Cell234.Text) + Decimal.Parse(Cell244.Text) + Decimal.Parse(Cell254.Text))

        '現年度課税分：控除額
        Cell265.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Cell165.Text) + Decimal.Parse(Cell175.Text) + Decimal.Parse(Cell185.Text) + Decimal.Parse(Cell195.Text) + Decimal.Parse(Cell205.Text) + Decimal.Parse(Cell215.Text) + Decimal.Parse(Cell225.Text) + Decimal.Parse(Cell235.Text) + Decimal.Parse(Cell245.Text) + Decimal.Parse(Cell255.Text))

        '現年度課税分：不納欠損額
        Cell266.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Cell166.Text) + Decimal.Parse(Cell176.Text) + Decimal.Parse(Cell186.Text) + Decimal.Parse(Cell196.Text) + Decimal.Parse(Cell206.Text) + Decimal.Parse(Cell216.Text) + Decimal.Parse(Cell226.Text) + Decimal.Parse(Cell236.Text) + Decimal.Parse(Cell246.Text) + Decimal.Parse(Cell256.Text))

        '犯罪被害者補償拠出金：収入済額
        Cell275.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Cell273.Text) - Decimal.Parse(Cell274.Text) - Decimal.Parse(Cell276.Text))

        '雑款("現年度課税分"+"駐留軍等再配分資金貸付金元利金等納付金"+"加入者負担金収入")：所定納期までの納付額
        Cell281.Text = String.Format("{0:###,###,##0}", Decimal.Parse(Cell51.Text) + Decimal.Parse(Cell271.Text))

        '雑款("現年度課税分"+"駐留軍等再配分資金貸付金元利金等納付金"+"加入者負担金収入")：差引超過額
        Cell282.Text = String.Format("{0:###,###,##0}", Decimal.Parse(Cell52.Text) + Decimal.Parse(Cell272.Text))

        '雑款("現年度課税分"+"駐留軍等再配分資金貸付金元利金等納付金"+"加入者負担金収入")：調定額
        Cell283.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Cell53.Text) + Decimal.Parse(Cell263.Text) + Decimal.Parse(Cell273.Text))

        '雑款("現年度課税分"+"駐留軍等再配分資金貸付金元利金等納付金"+"加入者負担金収入")：収入済額
        Cell284.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Cell54.Text) + Decimal.Parse(Cell264.Text) + Decimal.Parse(Cell274.Text))

        '雑款("現年度課税分"+"駐留軍等再配分資金貸付金元利金等納付金"+"加入者負担金収入")：控除額
        Cell285.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Cell55.Text) + Decimal.Parse(Cell265.Text) + Decimal.Parse(Cell275.Text))

        '雑款("現年度課税分"+"駐留軍等再配分資金貸付金元利金等納付金"+"加入者負担金収入")：不納欠損額
        Cell286.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Cell56.Text) + Decimal.Parse(Cell266.Text) + Decimal.Parse(Cell276.Text))

        '国民年金保険料：収入済額
        Cell345.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Cell343.Text) - Decimal.Parse(Cell344.Text) - Decimal.Parse(Cell346.Text))

        '特別徴収遅延金：収入済額
        Cell295.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Cell293.Text) - Decimal.Parse(Cell294.Text) - Decimal.Parse(Cell296.Text))

        '特別徴収金再差押に係る延滞金：収入済額
        Cell305.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Cell303.Text) - Decimal.Parse(Cell304.Text) - Decimal.Parse(Cell306.Text))

        '加算金：収入済額
        Cell315.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Cell313.Text) - Decimal.Parse(Cell314.Text) - Decimal.Parse(Cell316.Text))

        '雑入：所定納期までの納付額
        Cell331.Text = String.Format("{0:###,###,##0}", Decimal.Parse(Cell281.Text) - Decimal.Parse(Cell291.Text) - Decimal.Parse(Cell301.Text) - Decimal.Parse(Cell311.Text) - Decimal.Parse(Cell341.Text))

        '雑入：差引超過額
        Cell332.Text = String.Format("{0:###,###,##0}", Decimal.Parse(Cell282.Text) - Decimal.Parse(Cell292.Text) - Decimal.Parse(Cell302.Text) - Decimal.Parse(Cell312.Text) - Decimal.Parse(Cell342.Text))

        '雑入：調定額
        Cell333.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Cell283.Text) - Decimal.Parse(Cell293.Text) - Decimal.Parse(Cell303.Text) - Decimal.Parse(Cell313.Text) - Decimal.Parse(Cell343.Text))

        '雑入：収入済額
        Cell334.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Cell284.Text) - Decimal.Parse(Cell294.Text) - Decimal.Parse(Cell304.Text) - Decimal.Parse(Cell314.Text) - Decimal.Parse(Cell344.Text))

        '雑入：控除額
        Cell335.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Cell285.Text) - Decimal.Parse(Cell295.Text) - Decimal.Parse(Cell305.Text) - Decimal.Parse(Cell315.Text) - Decimal.Parse(Cell345.Text))

        '雑入：不納欠損額
        Cell336.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Cell286.Text) - Decimal.Parse(Cell296.Text) - Decimal.Parse(Cell306.Text) - Decimal.Parse(Cell316.Text) - Decimal.Parse(Cell346.Text))

        ' All derived cells are refreshed even when a box was reset. In that case the page shows
        ' totals that count each invalid box as 0.
        If Changed_Flg Then
            ' The title and text passed to JMsgBox are fixed and name no box, so the Focus call
            ' below is the only pointer to the box that was reset first.
            JMsgBox("データチェック", "入力内容を確認して下さい。")
            ' objTB holds the first box reset to 0 in check order, not the first box on screen. It
            ' is not Nothing here because it is set in the same branch as Changed_Flg.
            objTB.Focus()
            ' On False the reset boxes and the refreshed totals stay on the page for the user to
            ' correct.
            Gamen_Check = False
        Else
            ' True only when every checked box passed Decimal.TryParse. By this point every box holds
            ' grouped whole-number text and every derived cell has been recomputed.
            Gamen_Check = True
        End If

    End Function

End Class
