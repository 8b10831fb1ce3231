Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Public Class TGFD画
    Inherits System.Web.UI.Page

#Region "チェック処理 Gamen_Check"
    ''' <summary>チェック処理</summary>
    Private Function Gamen_Check() As Boolean
        ' Normalizes and checks every numeric text box on the page and writes the result back into
        ' each box. Returns True only when every box held a number. On False, a message has been
        ' shown and the focus moved to the first bad box. Every box is processed on every call,
        ' even after the first error, so the boxes are rewritten whether the result is True or
        ' False. A caller that stops the save on False still shows the rewritten texts when the
        ' page renders again.
        Dim ret As Boolean = False
        ' Set by the first box that fails and never cleared, so it stays True for the rest of the
        ' method once any box fails.
        Dim errFlg As Boolean = False
        ' Holds the first failing box only. It is Nothing exactly when errFlg is False, which lets
        ' the final block call Focus on it without a null check.
        Dim errControl As TextBox = Nothing

        ' Narrowing has to come before Decimal.TryParse and Decimal.Parse, because both read
        ' only ASCII digits. Full-width input such as "１２３４" must become "1234" first. Full-width
        ' signs, commas and periods are narrowed as well, so "－１，０００" becomes "-1,000". The
        ' narrowed text is written back even when the check below fails, though the reset then
        ' replaces it.
        Item11Input.Text = StrConv(Item11Input.Text, VbStrConv.Narrow)
        ' An empty box fails this test, because Decimal.TryParse of an empty string is False. A box
        ' left blank is treated as an error, reset to 0 and can take the focus, just like text with
        ' letters in it. Text that already has group separators, such as "1,234" from an earlier
        ' pass, passes here. Leading and trailing spaces around the digits are accepted. The test
        ' takes what CDec below can convert (signs, separators, "￥", exponents) and refuses a
        ' number too large for a Decimal, such as "1e30", so that it never throws.
        If Not Decimal.TryParse(Item11Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            ' The bad entry is thrown away and replaced with "0" (the Integer is converted to its
            ' string). "0" passes this same check on the next call. So pressing save again without
            ' editing gets through with zero for this box. The reset is what the user sees as the
            ' correction, not an empty box to fill in.
            Item11Input.Text = 0
            ' Only the first failing box in this method's sequence is recorded. Later failures are
            ' still reset to 0 but do not move the focus. The sequence is the order of the blocks
            ' in this method, not the numbers in the control names.
            If errFlg = False Then
                ' Setting the flag is what turns the result to False. The reset to 0 above does
                ' not do that on its own, so a box reset without this step would change its text
                ' and still let the save go ahead.
                errFlg = True
                ' Item11Input is first in the sequence. When it fails, it always takes the focus,
                ' whatever fails after it.
                errControl = Item11Input
            End If
        Else
            ' Reformats with group separators and no decimal places. For example, "1234567"
            ' becomes "1,234,567" and "-5000" becomes "-5,000". "0" stays "0", because the final 0
            ' placeholder keeps a lone zero from turning into an empty string. Any fractional part
            ' is rounded off, so "12.6" is shown as "13". Only whether the text is a Decimal is
            ' tested; sign and size are not limited further. Decimal.Parse accepts the separators
            ' this format writes, so running the check again on its own output gives the same
            ' text.
            Item11Input.Text = String.Format("{0:###,###,##0}", CDec(Item11Input.Text))
        End If
        ' Each block below repeats the steps above for one box: narrow, test, then reset or
        ' reformat. A box added to the page is only checked if it gets its own block here. Its
        ' place among the blocks decides whether it gets the focus when several boxes fail.
        Item12Input.Text = StrConv(Item12Input.Text, VbStrConv.Narrow)
        ' Item12Input is second in the sequence, so it takes the focus only when Item11Input
        ' passed. For example, Item11 "500" with Item12 "x" leaves Item11 as "500" and Item12 as
        ' "0", with the focus on Item12.
        If Not Decimal.TryParse(Item12Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item12Input.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = Item12Input
            End If
        Else
            ' The shorter pattern: "１２３４５" is narrowed to "12345" and then shown as "12,345".
            Item12Input.Text = String.Format("{0:###,###,##0}", CDec(Item12Input.Text))
        End If
        ' Each box is narrowed just before its own test, so it is judged on its half-width text.
        ' "４２" and "42" therefore give the same result.
        Item13Input.Text = StrConv(Item13Input.Text, VbStrConv.Narrow)
        If Not Decimal.TryParse(Item13Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item13Input.Text = 0
            If errFlg = False Then
                errFlg = True
                ' This assignment runs only if Item11 and Item12 both passed. If either failed,
                ' Item13 is still reset to 0 but is not remembered for the focus.
                errControl = Item13Input
            End If
        Else
            ' This box uses the longer pattern. A custom format does not cap the number of integer
            ' digits, and it groups by the culture's group size, not by where the commas sit in
            ' the pattern. So "###,###,###,##0" and "###,###,##0" give the same text for any
            ' value: 1234567890 is "1,234,567,890" under either. Choosing one pattern or the other
            ' does not change what is shown or saved.
            Item13Input.Text = String.Format("{0:###,###,###,##0}", CDec(Item13Input.Text))
        End If
        ' The Item2x boxes come after the three Item1x boxes. A bad entry in any Item1x box
        ' therefore wins the focus over any Item2x box.
        Item21Input.Text = StrConv(Item21Input.Text, VbStrConv.Narrow)
        ' Spaces around the digits pass this test. " 300 " parses, and the formatting below writes
        ' it back as "300" with no spaces.
        If Not Decimal.TryParse(Item21Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item21Input.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = Item21Input
            End If
        Else
            ' A value with a fraction is rounded to a whole number. "999.7" becomes 999.7 and is
            ' written back as "1,000", which carries into a new digit group.
            Item21Input.Text = String.Format("{0:###,###,##0}", CDec(Item21Input.Text))
        End If
        Item22Input.Text = StrConv(Item22Input.Text, VbStrConv.Narrow)
        ' Letters anywhere in the text make the test fail. "12a" is not taken as 12; the whole
        ' entry is replaced by "0".
        If Not Decimal.TryParse(Item22Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item22Input.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = Item22Input
            End If
        Else
            ' Only the text is rewritten. The Decimal that CDec produces is used for formatting
            ' and is not kept anywhere else in this method.
            Item22Input.Text = String.Format("{0:###,###,##0}", CDec(Item22Input.Text))
        End If
        Item23Input.Text = StrConv(Item23Input.Text, VbStrConv.Narrow)
        ' A number too large for a Decimal fails here. Twenty-nine nines is above the Decimal
        ' maximum, so it is reset to "0" rather than formatted.
        If Not Decimal.TryParse(Item23Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item23Input.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = Item23Input
            End If
        Else
            ' "1,234,567" from an earlier pass parses back to 1234567 and is written again as
            ' "1,234,567", so repeated checks leave valid text unchanged.
            Item23Input.Text = String.Format("{0:###,###,###,##0}", CDec(Item23Input.Text))
        End If
        ' The Item3x boxes start here, fourth group of the sequence after Item1x and Item2x.
        Item31Input.Text = StrConv(Item31Input.Text, VbStrConv.Narrow)
        If Not Decimal.TryParse(Item31Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item31Input.Text = 0
            If errFlg = False Then
                ' The flag check stops a later failure from replacing the box recorded first. If
                ' Item31 fails after Item22 has failed, the focus stays on Item22.
                errFlg = True
                errControl = Item31Input
            End If
        Else
            ' A negative entry is kept as it is. "-250" passes and is shown as "-250", because the
            ' sign is not limited.
            Item31Input.Text = String.Format("{0:###,###,##0}", CDec(Item31Input.Text))
        End If
        Item32Input.Text = StrConv(Item32Input.Text, VbStrConv.Narrow)
        ' An empty Item32 box fails like any other bad entry and becomes "0". A user who clears a
        ' box therefore sees 0 after the check, not a blank.
        If Not Decimal.TryParse(Item32Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item32Input.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = Item32Input
            End If
        Else
            ' "0" written by an earlier reset passes on this call and stays "0", because the final
            ' placeholder keeps the single digit.
            Item32Input.Text = String.Format("{0:###,###,##0}", CDec(Item32Input.Text))
        End If
        Item33Input.Text = StrConv(Item33Input.Text, VbStrConv.Narrow)
        ' Exponent text is accepted. "1.5e3" parses as 1500, and the formatting below shows it as
        ' "1,500".
        If Not Decimal.TryParse(Item33Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item33Input.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = Item33Input
            End If
        Else
            ' The longer pattern. A value of 1234567890 is shown as "1,234,567,890", the same text
            ' the shorter pattern would give.
            Item33Input.Text = String.Format("{0:###,###,###,##0}", CDec(Item33Input.Text))
        End If
        ' The Item4x boxes end the run of three-box groups. From here on, groups run to more boxes
        ' and some of them out of numeric order.
        Item41Input.Text = StrConv(Item41Input.Text, VbStrConv.Narrow)
        If Not Decimal.TryParse(Item41Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item41Input.Text = 0
            If errFlg = False Then
                errFlg = True
                ' Only the first failing box is stored, so a second bad box in this group leaves
                ' errControl pointing at the earlier one.
                errControl = Item41Input
            End If
        Else
            ' "４，０００" is narrowed to "4,000", parses with its separator, and is written back
            ' unchanged as "4,000".
            Item41Input.Text = String.Format("{0:###,###,##0}", CDec(Item41Input.Text))
        End If
        Item42Input.Text = StrConv(Item42Input.Text, VbStrConv.Narrow)
        ' A full-width entry with letters, such as "１２ａ", still fails after narrowing, because
        ' narrowing changes only the width of characters and not which ones they are.
        If Not Decimal.TryParse(Item42Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item42Input.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = Item42Input
            End If
        Else
            ' The rounding is to the nearest whole number. "0.4" becomes "0" and "0.6" becomes
            ' "1".
            Item42Input.Text = String.Format("{0:###,###,##0}", CDec(Item42Input.Text))
        End If
        Item43Input.Text = StrConv(Item43Input.Text, VbStrConv.Narrow)
        ' Item43Input is the last box before the 54 to 57 group. If it is the only bad box, it
        ' receives the focus even though it sits late in the sequence.
        If Not Decimal.TryParse(Item43Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item43Input.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = Item43Input
            End If
        Else
            ' The formatted text replaces whatever separators the user typed. "1234,5" parses only
            ' if the culture accepts that grouping, and if it parses it is rewritten with standard
            ' three-digit groups.
            Item43Input.Text = String.Format("{0:###,###,###,##0}", CDec(Item43Input.Text))
        End If
        ' Item54 to Item57 are checked in the order 54, 57, 55, 56. The same 4, 7, 5, 6 order
        ' recurs in the Item7x, Item9x, Item11x to Item14x and FatherChild groups. When two of
        ' these boxes fail, the one earlier in this sequence gets the focus, even if its number is
        ' higher.
        Item54Input.Text = StrConv(Item54Input.Text, VbStrConv.Narrow)
        ' Item54Input is the first of its group, so it is checked before Item55 to Item57 even
        ' though they come after it on the page.
        If Not Decimal.TryParse(Item54Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item54Input.Text = 0
            If errFlg = False Then
                errFlg = True
                ' Because Item54 is checked first in its group, a failure here takes the focus
                ' over any failure in Item55, Item56 or Item57.
                errControl = Item54Input
            End If
        Else
            ' For example, "54000" is shown as "54,000". Only the text changes; the value itself
            ' stays as typed, apart from rounding.
            Item54Input.Text = String.Format("{0:###,###,###,##0}", CDec(Item54Input.Text))
        End If
        Item57Input.Text = StrConv(Item57Input.Text, VbStrConv.Narrow)
        ' Item57 is checked second in its group. When Item57 and Item55 both fail, the focus goes
        ' to Item57.
        If Not Decimal.TryParse(Item57Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item57Input.Text = 0
            If errFlg = False Then
                errFlg = True
                ' This runs only when every box before it in the sequence passed. Those are Item11
                ' to Item43 and Item54.
                errControl = Item57Input
            End If
        Else
            Item57Input.Text = String.Format("{0:###,###,###,##0}", CDec(Item57Input.Text))
        End If
        ' Item55 is checked after Item57, so it can take the focus only when Item57 passed.
        Item55Input.Text = StrConv(Item55Input.Text, VbStrConv.Narrow)
        If Not Decimal.TryParse(Item55Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item55Input.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = Item55Input
            End If
        Else
            ' "-1,000" narrowed from "－１，０００" parses to -1000 and is written back as "-1,000",
            ' matching what was typed.
            Item55Input.Text = String.Format("{0:###,###,###,##0}", CDec(Item55Input.Text))
        End If
        Item56Input.Text = StrConv(Item56Input.Text, VbStrConv.Narrow)
        ' Item56 is the last of the 54 to 57 group. If both Item56 and any Elderly box fail,
        ' Item56 still wins the focus.
        If Not Decimal.TryParse(Item56Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item56Input.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = Item56Input
            End If
        Else
            ' Rewriting happens even when an earlier box failed. Item56 is formatted here no
            ' matter what the Item1x to Item5x boxes held.
            Item56Input.Text = String.Format("{0:###,###,###,##0}", CDec(Item56Input.Text))
        End If
        ' The Elderly boxes are checked in plain order, 1 to 8. Boxes 1 and 2 use the shorter
        ' pattern and 3 to 8 the longer one, which gives the same output.
        ElderlyInput1.Text = StrConv(ElderlyInput1.Text, VbStrConv.Narrow)
        ' ElderlyInput1 comes after the whole 54 to 57 group. When it fails along with any box in
        ' that group, the focus stays on the earlier box.
        If Not Decimal.TryParse(ElderlyInput1.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            ElderlyInput1.Text = 0
            If errFlg = False Then
                errFlg = True
                ' The eight Elderly boxes are checked in number order. The lowest-numbered bad one
                ' takes the focus, unless an earlier group already failed.
                errControl = ElderlyInput1
            End If
        Else
            ' "１００" is narrowed to "100". It is below one thousand, so no separator is added and
            ' the result is "100".
            ElderlyInput1.Text = String.Format("{0:###,###,##0}", CDec(ElderlyInput1.Text))
        End If
        ElderlyInput2.Text = StrConv(ElderlyInput2.Text, VbStrConv.Narrow)
        If Not Decimal.TryParse(ElderlyInput2.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            ElderlyInput2.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = ElderlyInput2
            End If
        Else
            ' The shorter pattern, as for ElderlyInput1. An entry of 2500000 is shown as
            ' "2,500,000".
            ElderlyInput2.Text = String.Format("{0:###,###,##0}", CDec(ElderlyInput2.Text))
        End If
        ElderlyInput3.Text = StrConv(ElderlyInput3.Text, VbStrConv.Narrow)
        ' ElderlyInput3 is the first Elderly box to use the longer pattern. The output is the same
        ' as with the shorter one, so the switch here changes nothing that is shown.
        If Not Decimal.TryParse(ElderlyInput3.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            ElderlyInput3.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = ElderlyInput3
            End If
        Else
            ' For example, "３３３３" becomes "3,333": it is narrowed first, then grouped in threes
            ' from the right.
            ElderlyInput3.Text = String.Format("{0:###,###,###,##0}", CDec(ElderlyInput3.Text))
        End If
        ElderlyInput4.Text = StrConv(ElderlyInput4.Text, VbStrConv.Narrow)
        ' A value typed with a currency sign, such as "￥800", passes, and the sign is dropped when
        ' the text is formatted as "800".
        If Not Decimal.TryParse(ElderlyInput4.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            ElderlyInput4.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = ElderlyInput4
            End If
        Else
            ' Formatting does not keep trailing zeros after a decimal point. "40.00" is rewritten
            ' as "40".
            ElderlyInput4.Text = String.Format("{0:###,###,###,##0}", CDec(ElderlyInput4.Text))
        End If
        ElderlyInput5.Text = StrConv(ElderlyInput5.Text, VbStrConv.Narrow)
        ' The flag check keeps the first recorded box. Once any earlier box has failed,
        ' ElderlyInput5 can only be reset, never focused.
        If Not Decimal.TryParse(ElderlyInput5.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            ElderlyInput5.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = ElderlyInput5
            End If
        Else
            ' The Text property is both read and written here, so the box's new text is what the
            ' next round trip posts back.
            ElderlyInput5.Text = String.Format("{0:###,###,###,##0}", CDec(ElderlyInput5.Text))
        End If
        ElderlyInput6.Text = StrConv(ElderlyInput6.Text, VbStrConv.Narrow)
        ' Text that parses only as a fraction, such as ".5", passes, and the formatting below
        ' rounds it to a whole number.
        If Not Decimal.TryParse(ElderlyInput6.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            ElderlyInput6.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = ElderlyInput6
            End If
        Else
            ' "0.49" becomes "0" and "0.51" becomes "1". Rounding to the nearest whole number
            ' happens only in the display text.
            ElderlyInput6.Text = String.Format("{0:###,###,###,##0}", CDec(ElderlyInput6.Text))
        End If
        ElderlyInput7.Text = StrConv(ElderlyInput7.Text, VbStrConv.Narrow)
        ' ElderlyInput7 comes before ElderlyInput8. Unlike the FatherChild boxes, the Elderly
        ' order matches their numbers.
        If Not Decimal.TryParse(ElderlyInput7.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            ElderlyInput7.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = ElderlyInput7
            End If
        Else
            ' Large values keep every digit: 123456789012 is shown as "123,456,789,012".
            ElderlyInput7.Text = String.Format("{0:###,###,###,##0}", CDec(ElderlyInput7.Text))
        End If
        ElderlyInput8.Text = StrConv(ElderlyInput8.Text, VbStrConv.Narrow)
        ' ElderlyInput8 is the last Elderly box. When it fails, the focus goes to it only if every
        ' box before it passed.
        If Not Decimal.TryParse(ElderlyInput8.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            ElderlyInput8.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = ElderlyInput8
            End If
        Else
            ' After this box the sequence moves to the Item7x group, which runs 1, 2, 3, 4, 7, 5,
            ' 6, 8.
            ElderlyInput8.Text = String.Format("{0:###,###,###,##0}", CDec(ElderlyInput8.Text))
        End If
        Item71Input.Text = StrConv(Item71Input.Text, VbStrConv.Narrow)
        ' Item71 starts the Item7x group. It is checked before Item72 to Item78, so it wins the
        ' focus among them.
        If Not Decimal.TryParse(Item71Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item71Input.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = Item71Input
            End If
        Else
            ' The shorter pattern is used for Item71 and Item72, and the longer one for Item73 to
            ' Item78. Both give the same text.
            Item71Input.Text = String.Format("{0:###,###,##0}", CDec(Item71Input.Text))
        End If
        Item72Input.Text = StrConv(Item72Input.Text, VbStrConv.Narrow)
        ' A minus sign after the digits, such as "50-", is accepted by the Any style, so the entry
        ' parses as -50.
        If Not Decimal.TryParse(Item72Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item72Input.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = Item72Input
            End If
        Else
            ' For example, "７２０００" is narrowed to "72000" and shown as "72,000".
            Item72Input.Text = String.Format("{0:###,###,##0}", CDec(Item72Input.Text))
        End If
        Item73Input.Text = StrConv(Item73Input.Text, VbStrConv.Narrow)
        ' Item73 is third in its group. A failure in Item71 or Item72 takes the focus before it.
        If Not Decimal.TryParse(Item73Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item73Input.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = Item73Input
            End If
        Else
            ' "1e2" parses as 100 and is written back as "100", so exponent notation does not
            ' survive the rewrite.
            Item73Input.Text = String.Format("{0:###,###,###,##0}", CDec(Item73Input.Text))
        End If
        Item74Input.Text = StrConv(Item74Input.Text, VbStrConv.Narrow)
        ' Item74 is checked just before Item77, matching the 4, 7, 5, 6 order of the Item5x boxes.
        If Not Decimal.TryParse(Item74Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item74Input.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = Item74Input
            End If
        Else
            ' Whole numbers are not changed apart from grouping: "7400" becomes "7,400".
            Item74Input.Text = String.Format("{0:###,###,###,##0}", CDec(Item74Input.Text))
        End If
        Item77Input.Text = StrConv(Item77Input.Text, VbStrConv.Narrow)
        ' Item77 is checked fifth in its group, ahead of Item75 and Item76. When all three fail,
        ' Item77 takes the focus.
        If Not Decimal.TryParse(Item77Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item77Input.Text = 0
            If errFlg = False Then
                errFlg = True
                ' Once recorded, Item77 stays the focus target for this call, even if Item75 or
                ' Item76 fails right after it.
                errControl = Item77Input
            End If
        Else
            Item77Input.Text = String.Format("{0:###,###,###,##0}", CDec(Item77Input.Text))
        End If
        ' Item75 follows Item77, so it can take the focus only when Item71 to Item74 and Item77
        ' all passed.
        Item75Input.Text = StrConv(Item75Input.Text, VbStrConv.Narrow)
        If Not Decimal.TryParse(Item75Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item75Input.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = Item75Input
            End If
        Else
            ' "7,5,0,0" parses only if the culture allows separators in those places. If it
            ' parses, it is rewritten as "7,500".
            Item75Input.Text = String.Format("{0:###,###,###,##0}", CDec(Item75Input.Text))
        End If
        Item76Input.Text = StrConv(Item76Input.Text, VbStrConv.Narrow)
        ' Item76 is checked after Item75 and before Item78, so the last two boxes of the group
        ' keep their number order.
        If Not Decimal.TryParse(Item76Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item76Input.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = Item76Input
            End If
        Else
            ' The formatted text holds only digits, separators and an optional leading minus. No
            ' currency sign or decimal point remains.
            Item76Input.Text = String.Format("{0:###,###,###,##0}", CDec(Item76Input.Text))
        End If
        Item78Input.Text = StrConv(Item78Input.Text, VbStrConv.Narrow)
        ' Item78 is last in its group. Under Item78 the sequence moves on to the Infant boxes.
        If Not Decimal.TryParse(Item78Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item78Input.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = Item78Input
            End If
        Else
            ' For example, "８" is narrowed to "8" and shown as "8". No separator appears below one
            ' thousand.
            Item78Input.Text = String.Format("{0:###,###,###,##0}", CDec(Item78Input.Text))
        End If
        ' The Infant boxes also run 1 to 8 in plain order, unlike the FatherChild boxes further
        ' down, where 7 is checked before 5.
        InfantInput1.Text = StrConv(InfantInput1.Text, VbStrConv.Narrow)
        ' InfantInput1 starts a group of eight checked in plain number order. Failures earlier in
        ' the sequence still win the focus.
        If Not Decimal.TryParse(InfantInput1.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            InfantInput1.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = InfantInput1
            End If
        Else
            ' The shorter pattern is used for Infant boxes 1 and 2. "3000" becomes "3,000".
            InfantInput1.Text = String.Format("{0:###,###,##0}", CDec(InfantInput1.Text))
        End If
        InfantInput2.Text = StrConv(InfantInput2.Text, VbStrConv.Narrow)
        ' Entering two numbers in one box, such as "1 2", fails. The space between the digits is
        ' not allowed, so the box becomes "0".
        If Not Decimal.TryParse(InfantInput2.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            InfantInput2.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = InfantInput2
            End If
        Else
            ' Formatting ignores what was typed apart from the value. "00045" is shown as "45",
            ' with the leading zeros dropped.
            InfantInput2.Text = String.Format("{0:###,###,##0}", CDec(InfantInput2.Text))
        End If
        InfantInput3.Text = StrConv(InfantInput3.Text, VbStrConv.Narrow)
        ' InfantInput3 is third. If InfantInput1 or InfantInput2 already failed, this box is reset
        ' but not focused.
        If Not Decimal.TryParse(InfantInput3.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            InfantInput3.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = InfantInput3
            End If
        Else
            ' The longer pattern gives the same text: 1000000 is shown as "1,000,000".
            InfantInput3.Text = String.Format("{0:###,###,###,##0}", CDec(InfantInput3.Text))
        End If
        InfantInput4.Text = StrConv(InfantInput4.Text, VbStrConv.Narrow)
        ' A lone minus sign "-" has no digits and fails, so it is reset to "0".
        If Not Decimal.TryParse(InfantInput4.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            InfantInput4.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = InfantInput4
            End If
        Else
            ' "-0" parses as zero and is written back as "0", so the sign does not survive on
            ' zero.
            InfantInput4.Text = String.Format("{0:###,###,###,##0}", CDec(InfantInput4.Text))
        End If
        InfantInput5.Text = StrConv(InfantInput5.Text, VbStrConv.Narrow)
        ' InfantInput5 is checked after InfantInput4 and before InfantInput6, in number order.
        If Not Decimal.TryParse(InfantInput5.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            InfantInput5.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = InfantInput5
            End If
        Else
            ' For example, "５５，５５５" is narrowed to "55,555" and written back unchanged.
            InfantInput5.Text = String.Format("{0:###,###,###,##0}", CDec(InfantInput5.Text))
        End If
        InfantInput6.Text = StrConv(InfantInput6.Text, VbStrConv.Narrow)
        ' When several Infant boxes fail, all of them show "0", but only the lowest-numbered one
        ' gets the focus.
        If Not Decimal.TryParse(InfantInput6.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            InfantInput6.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = InfantInput6
            End If
        Else
            ' The rewrite always runs on a passing box. A box holding its saved value, such as
            ' "6,000", is formatted again to the same text.
            InfantInput6.Text = String.Format("{0:###,###,###,##0}", CDec(InfantInput6.Text))
        End If
        InfantInput7.Text = StrConv(InfantInput7.Text, VbStrConv.Narrow)
        ' InfantInput7 comes before InfantInput8 here. The FatherChild group later checks its box
        ' 7 before box 5.
        If Not Decimal.TryParse(InfantInput7.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            InfantInput7.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = InfantInput7
            End If
        Else
            ' "7.7" rounds to 8 and is shown as "8".
            InfantInput7.Text = String.Format("{0:###,###,###,##0}", CDec(InfantInput7.Text))
        End If
        InfantInput8.Text = StrConv(InfantInput8.Text, VbStrConv.Narrow)
        ' InfantInput8 is the last Infant box. The Item9x group follows, in the same 4, 7, 5, 6
        ' order as Item7x.
        If Not Decimal.TryParse(InfantInput8.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            InfantInput8.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = InfantInput8
            End If
        Else
            ' A value of 80000 is shown as "80,000".
            InfantInput8.Text = String.Format("{0:###,###,###,##0}", CDec(InfantInput8.Text))
        End If
        Item91Input.Text = StrConv(Item91Input.Text, VbStrConv.Narrow)
        ' Item91 starts the Item9x group, so it takes the focus over the rest of its group.
        If Not Decimal.TryParse(Item91Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item91Input.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = Item91Input
            End If
        Else
            ' For example, "９１００" is narrowed to "9100" and shown as "9,100".
            Item91Input.Text = String.Format("{0:###,###,##0}", CDec(Item91Input.Text))
        End If
        Item92Input.Text = StrConv(Item92Input.Text, VbStrConv.Narrow)
        ' A decimal comma in a culture that uses periods does not become a decimal point. In such
        ' a culture, "1,5" is read with the comma as a group separator.
        If Not Decimal.TryParse(Item92Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item92Input.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = Item92Input
            End If
        Else
            ' Item92 uses the shorter pattern, like Item91. The two patterns give the same output.
            Item92Input.Text = String.Format("{0:###,###,##0}", CDec(Item92Input.Text))
        End If
        Item93Input.Text = StrConv(Item93Input.Text, VbStrConv.Narrow)
        ' Item93 is third in the Item9x group. Earlier failures in the group or the sequence keep
        ' the focus.
        If Not Decimal.TryParse(Item93Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item93Input.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = Item93Input
            End If
        Else
            ' "93.5" rounds to a whole number before it is shown, so the fractional part is not
            ' kept in the text.
            Item93Input.Text = String.Format("{0:###,###,###,##0}", CDec(Item93Input.Text))
        End If
        Item94Input.Text = StrConv(Item94Input.Text, VbStrConv.Narrow)
        ' Item94 comes just before Item97 in the sequence.
        If Not Decimal.TryParse(Item94Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item94Input.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = Item94Input
            End If
        Else
            ' For example, "９４０００００" is narrowed to "9400000" and shown as "9,400,000".
            Item94Input.Text = String.Format("{0:###,###,###,##0}", CDec(Item94Input.Text))
        End If
        Item97Input.Text = StrConv(Item97Input.Text, VbStrConv.Narrow)
        ' Item97 is checked before Item95 and Item96. When any of them fail together, Item97 takes
        ' the focus.
        If Not Decimal.TryParse(Item97Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item97Input.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = Item97Input
            End If
        Else
            ' A value of 97 stays "97". Nothing is added below one thousand.
            Item97Input.Text = String.Format("{0:###,###,###,##0}", CDec(Item97Input.Text))
        End If
        Item95Input.Text = StrConv(Item95Input.Text, VbStrConv.Narrow)
        ' Item95 can take the focus only when Item91 to Item94 and Item97 passed, and so did every
        ' box before this group.
        If Not Decimal.TryParse(Item95Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item95Input.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = Item95Input
            End If
        Else
            ' "-95000" is shown as "-95,000". The minus stays in front of the grouped digits.
            Item95Input.Text = String.Format("{0:###,###,###,##0}", CDec(Item95Input.Text))
        End If
        Item96Input.Text = StrConv(Item96Input.Text, VbStrConv.Narrow)
        ' Item96 is checked after Item95, and before Item98, the last box of the group.
        If Not Decimal.TryParse(Item96Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item96Input.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = Item96Input
            End If
        Else
            ' The rounding can reach zero: "0.3" is shown as "0".
            Item96Input.Text = String.Format("{0:###,###,###,##0}", CDec(Item96Input.Text))
        End If
        Item98Input.Text = StrConv(Item98Input.Text, VbStrConv.Narrow)
        ' Item98 is the last box of the Item9x group. After it the sequence moves to FatherChild.
        If Not Decimal.TryParse(Item98Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item98Input.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = Item98Input
            End If
        Else
            ' For example, "９８７６５" is narrowed to "98765" and shown as "98,765".
            Item98Input.Text = String.Format("{0:###,###,###,##0}", CDec(Item98Input.Text))
        End If
        ' FatherChild boxes are checked 1, 2, 3, 4, 7, 5, 6, 8, so box 7 wins the focus over boxes
        ' 5 and 6 when they all fail.
        FatherChildInput1.Text = StrConv(FatherChildInput1.Text, VbStrConv.Narrow)
        ' FatherChildInput1 is first in its group. It is still checked after every Item9x box.
        If Not Decimal.TryParse(FatherChildInput1.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            FatherChildInput1.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = FatherChildInput1
            End If
        Else
            ' The shorter pattern, as for box 2: "1000" becomes "1,000".
            FatherChildInput1.Text = String.Format("{0:###,###,##0}", CDec(FatherChildInput1.Text))
        End If
        FatherChildInput2.Text = StrConv(FatherChildInput2.Text, VbStrConv.Narrow)
        ' Any letter, such as "2k", fails the test, and the box is reset to "0".
        If Not Decimal.TryParse(FatherChildInput2.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            FatherChildInput2.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = FatherChildInput2
            End If
        Else
            ' "2,000,000" parses with its separators and is written back in the same form.
            FatherChildInput2.Text = String.Format("{0:###,###,##0}", CDec(FatherChildInput2.Text))
        End If
        FatherChildInput3.Text = StrConv(FatherChildInput3.Text, VbStrConv.Narrow)
        ' FatherChildInput3 is checked third, after boxes 1 and 2.
        If Not Decimal.TryParse(FatherChildInput3.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            FatherChildInput3.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = FatherChildInput3
            End If
        Else
            ' The longer pattern gives the same text: 3300 becomes "3,300".
            FatherChildInput3.Text = String.Format("{0:###,###,###,##0}", CDec(FatherChildInput3.Text))
        End If
        FatherChildInput4.Text = StrConv(FatherChildInput4.Text, VbStrConv.Narrow)
        ' FatherChildInput4 comes just before box 7 in this group's order.
        If Not Decimal.TryParse(FatherChildInput4.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            FatherChildInput4.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = FatherChildInput4
            End If
        Else
            ' "４４．４" is narrowed to "44.4", which rounds to 44 and is shown as "44".
            FatherChildInput4.Text = String.Format("{0:###,###,###,##0}", CDec(FatherChildInput4.Text))
        End If
        FatherChildInput7.Text = StrConv(FatherChildInput7.Text, VbStrConv.Narrow)
        ' FatherChildInput7 is checked here, ahead of boxes 5 and 6. Putting a box in this
        ' position decides the focus order, not its number.
        If Not Decimal.TryParse(FatherChildInput7.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            FatherChildInput7.Text = 0
            If errFlg = False Then
                errFlg = True
                ' Box 7 is recorded here only if every box before it in the sequence passed,
                ' including FatherChild 1 to 4.
                errControl = FatherChildInput7
            End If
        Else
            ' For example, 70000 is shown as "70,000".
            FatherChildInput7.Text = String.Format("{0:###,###,###,##0}", CDec(FatherChildInput7.Text))
        End If
        FatherChildInput5.Text = StrConv(FatherChildInput5.Text, VbStrConv.Narrow)
        ' FatherChildInput5 is checked after box 7. It takes the focus only when box 7 passed.
        If Not Decimal.TryParse(FatherChildInput5.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            FatherChildInput5.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = FatherChildInput5
            End If
        Else
            ' "-5.5" rounds to a whole number before it is shown, so the fraction does not stay in
            ' the text.
            FatherChildInput5.Text = String.Format("{0:###,###,###,##0}", CDec(FatherChildInput5.Text))
        End If
        FatherChildInput6.Text = StrConv(FatherChildInput6.Text, VbStrConv.Narrow)
        ' FatherChildInput6 comes after box 5, so the two keep their number order between
        ' themselves.
        If Not Decimal.TryParse(FatherChildInput6.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            FatherChildInput6.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = FatherChildInput6
            End If
        Else
            ' A value of 600 stays "600", with no separator.
            FatherChildInput6.Text = String.Format("{0:###,###,###,##0}", CDec(FatherChildInput6.Text))
        End If
        FatherChildInput8.Text = StrConv(FatherChildInput8.Text, VbStrConv.Narrow)
        ' FatherChildInput8 is last in its group, as in the Item7x and Item9x groups.
        If Not Decimal.TryParse(FatherChildInput8.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            FatherChildInput8.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = FatherChildInput8
            End If
        Else
            ' For example, "８８８８８８" is narrowed to "888888" and shown as "888,888".
            FatherChildInput8.Text = String.Format("{0:###,###,###,##0}", CDec(FatherChildInput8.Text))
        End If
        Item111Input.Text = StrConv(Item111Input.Text, VbStrConv.Narrow)
        ' Item111 starts the Item11x group, which follows the 1, 2, 3, 4, 7, 5, 6, 8 order.
        If Not Decimal.TryParse(Item111Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item111Input.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = Item111Input
            End If
        Else
            ' "111000" is shown as "111,000".
            Item111Input.Text = String.Format("{0:###,###,##0}", CDec(Item111Input.Text))
        End If
        Item112Input.Text = StrConv(Item112Input.Text, VbStrConv.Narrow)
        ' Item112 takes the focus only when every box up to and including Item111 passed.
        If Not Decimal.TryParse(Item112Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item112Input.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = Item112Input
            End If
        Else
            ' The shorter pattern is used for Item111 and Item112, as for the first two boxes of
            ' the other eight-box groups.
            Item112Input.Text = String.Format("{0:###,###,##0}", CDec(Item112Input.Text))
        End If
        Item113Input.Text = StrConv(Item113Input.Text, VbStrConv.Narrow)
        ' Item113 is third in its group. A blank Item113 is reset to "0" like any other bad entry.
        If Not Decimal.TryParse(Item113Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item113Input.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = Item113Input
            End If
        Else
            ' "1.13e4" parses as 11300 and is written back as "11,300".
            Item113Input.Text = String.Format("{0:###,###,###,##0}", CDec(Item113Input.Text))
        End If
        Item114Input.Text = StrConv(Item114Input.Text, VbStrConv.Narrow)
        ' Item114 is checked just before Item117.
        If Not Decimal.TryParse(Item114Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item114Input.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = Item114Input
            End If
        Else
            ' For example, "１１４" is narrowed to "114" and left without a separator.
            Item114Input.Text = String.Format("{0:###,###,###,##0}", CDec(Item114Input.Text))
        End If
        Item117Input.Text = StrConv(Item117Input.Text, VbStrConv.Narrow)
        ' Item117 is checked before Item115 and Item116, so it takes the focus when they fail
        ' together.
        If Not Decimal.TryParse(Item117Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item117Input.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = Item117Input
            End If
        Else
            ' "-117000" is shown as "-117,000".
            Item117Input.Text = String.Format("{0:###,###,###,##0}", CDec(Item117Input.Text))
        End If
        Item115Input.Text = StrConv(Item115Input.Text, VbStrConv.Narrow)
        ' Item115 follows Item117 and takes the focus only when Item117 passed.
        If Not Decimal.TryParse(Item115Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item115Input.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = Item115Input
            End If
        Else
            ' A value of 115.49 rounds down and is shown as "115".
            Item115Input.Text = String.Format("{0:###,###,###,##0}", CDec(Item115Input.Text))
        End If
        Item116Input.Text = StrConv(Item116Input.Text, VbStrConv.Narrow)
        ' Item116 is checked after Item115.
        If Not Decimal.TryParse(Item116Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item116Input.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = Item116Input
            End If
        Else
            ' For example, "1160000" is shown as "1,160,000".
            Item116Input.Text = String.Format("{0:###,###,###,##0}", CDec(Item116Input.Text))
        End If
        Item118Input.Text = StrConv(Item118Input.Text, VbStrConv.Narrow)
        ' Item118 is last in the Item11x group. The Item12x group that follows uses the same
        ' order.
        If Not Decimal.TryParse(Item118Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item118Input.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = Item118Input
            End If
        Else
            ' "１１８，０００" is narrowed to "118,000" and written back unchanged.
            Item118Input.Text = String.Format("{0:###,###,###,##0}", CDec(Item118Input.Text))
        End If
        Item121Input.Text = StrConv(Item121Input.Text, VbStrConv.Narrow)
        ' Item121 starts the Item12x group. A failure here loses the focus to any failure earlier
        ' in the sequence.
        If Not Decimal.TryParse(Item121Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item121Input.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = Item121Input
            End If
        Else
            ' For example, 12100 is shown as "12,100".
            Item121Input.Text = String.Format("{0:###,###,##0}", CDec(Item121Input.Text))
        End If
        Item122Input.Text = StrConv(Item122Input.Text, VbStrConv.Narrow)
        ' Item122 is second in its group and can take the focus only when Item121 passed.
        If Not Decimal.TryParse(Item122Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item122Input.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = Item122Input
            End If
        Else
            ' A value of 0.5 or more rounds up to the next whole number, so "122.5" is not shown
            ' as "122.5".
            Item122Input.Text = String.Format("{0:###,###,##0}", CDec(Item122Input.Text))
        End If
        Item123Input.Text = StrConv(Item123Input.Text, VbStrConv.Narrow)
        ' Item123 is checked third in its group.
        If Not Decimal.TryParse(Item123Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item123Input.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = Item123Input
            End If
        Else
            ' "123456" is shown as "123,456".
            Item123Input.Text = String.Format("{0:###,###,###,##0}", CDec(Item123Input.Text))
        End If
        Item124Input.Text = StrConv(Item124Input.Text, VbStrConv.Narrow)
        ' Item124 comes just before Item127.
        If Not Decimal.TryParse(Item124Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item124Input.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = Item124Input
            End If
        Else
            ' For example, "－１２４" is narrowed to "-124" and shown as "-124".
            Item124Input.Text = String.Format("{0:###,###,###,##0}", CDec(Item124Input.Text))
        End If
        Item127Input.Text = StrConv(Item127Input.Text, VbStrConv.Narrow)
        ' Item127 is checked ahead of Item125 and Item126, following the 4, 7, 5, 6 order.
        If Not Decimal.TryParse(Item127Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item127Input.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = Item127Input
            End If
        Else
            ' A value of 1270000 is shown as "1,270,000".
            Item127Input.Text = String.Format("{0:###,###,###,##0}", CDec(Item127Input.Text))
        End If
        Item125Input.Text = StrConv(Item125Input.Text, VbStrConv.Narrow)
        ' Item125 takes the focus only when Item127 and every earlier box passed.
        If Not Decimal.TryParse(Item125Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item125Input.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = Item125Input
            End If
        Else
            ' "125.0" parses as 125 and is written as "125", so the decimal part is dropped.
            Item125Input.Text = String.Format("{0:###,###,###,##0}", CDec(Item125Input.Text))
        End If
        Item126Input.Text = StrConv(Item126Input.Text, VbStrConv.Narrow)
        ' Item126 is checked after Item125.
        If Not Decimal.TryParse(Item126Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item126Input.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = Item126Input
            End If
        Else
            ' For example, "１２６００" is narrowed to "12600" and shown as "12,600".
            Item126Input.Text = String.Format("{0:###,###,###,##0}", CDec(Item126Input.Text))
        End If
        Item128Input.Text = StrConv(Item128Input.Text, VbStrConv.Narrow)
        ' Item128 is the last box of the Item12x group.
        If Not Decimal.TryParse(Item128Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item128Input.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = Item128Input
            End If
        Else
            ' A value of 128 stays "128".
            Item128Input.Text = String.Format("{0:###,###,###,##0}", CDec(Item128Input.Text))
        End If
        Item131Input.Text = StrConv(Item131Input.Text, VbStrConv.Narrow)
        ' Item131 starts the Item13x group, which keeps the same 1, 2, 3, 4, 7, 5, 6, 8 order.
        If Not Decimal.TryParse(Item131Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item131Input.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = Item131Input
            End If
        Else
            ' For example, 131000 is shown as "131,000".
            Item131Input.Text = String.Format("{0:###,###,##0}", CDec(Item131Input.Text))
        End If
        Item132Input.Text = StrConv(Item132Input.Text, VbStrConv.Narrow)
        ' Item132 is checked second in its group.
        If Not Decimal.TryParse(Item132Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item132Input.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = Item132Input
            End If
        Else
            ' The shorter pattern, as for Item131.
            Item132Input.Text = String.Format("{0:###,###,##0}", CDec(Item132Input.Text))
        End If
        Item133Input.Text = StrConv(Item133Input.Text, VbStrConv.Narrow)
        ' Item133 is checked third. Any letter in its text resets it to "0".
        If Not Decimal.TryParse(Item133Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item133Input.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = Item133Input
            End If
        Else
            ' "133.3" rounds to 133 and is shown as "133".
            Item133Input.Text = String.Format("{0:###,###,###,##0}", CDec(Item133Input.Text))
        End If
        Item134Input.Text = StrConv(Item134Input.Text, VbStrConv.Narrow)
        ' Item134 comes just before Item137.
        If Not Decimal.TryParse(Item134Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item134Input.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = Item134Input
            End If
        Else
            ' For example, "１３４０００" is narrowed to "134000" and shown as "134,000".
            Item134Input.Text = String.Format("{0:###,###,###,##0}", CDec(Item134Input.Text))
        End If
        Item137Input.Text = StrConv(Item137Input.Text, VbStrConv.Narrow)
        ' Item137 is checked before Item135 and Item136, so it takes the focus when they fail
        ' together.
        If Not Decimal.TryParse(Item137Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item137Input.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = Item137Input
            End If
        Else
            ' "-1370" is shown as "-1,370".
            Item137Input.Text = String.Format("{0:###,###,###,##0}", CDec(Item137Input.Text))
        End If
        Item135Input.Text = StrConv(Item135Input.Text, VbStrConv.Narrow)
        ' Item135 takes the focus only when Item137 passed.
        If Not Decimal.TryParse(Item135Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item135Input.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = Item135Input
            End If
        Else
            ' For example, 13500000 is shown as "13,500,000".
            Item135Input.Text = String.Format("{0:###,###,###,##0}", CDec(Item135Input.Text))
        End If
        Item136Input.Text = StrConv(Item136Input.Text, VbStrConv.Narrow)
        ' Item136 is checked after Item135.
        If Not Decimal.TryParse(Item136Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item136Input.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = Item136Input
            End If
        Else
            ' "１３６" is narrowed to "136" and left without a separator.
            Item136Input.Text = String.Format("{0:###,###,###,##0}", CDec(Item136Input.Text))
        End If
        Item138Input.Text = StrConv(Item138Input.Text, VbStrConv.Narrow)
        ' Item138 is the last box of the Item13x group.
        If Not Decimal.TryParse(Item138Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item138Input.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = Item138Input
            End If
        Else
            ' A value of 138000.9 rounds up and is shown as "138,001".
            Item138Input.Text = String.Format("{0:###,###,###,##0}", CDec(Item138Input.Text))
        End If
        Item141Input.Text = StrConv(Item141Input.Text, VbStrConv.Narrow)
        ' Item141 starts the Item14x group. It is the last group that uses the 4, 7, 5, 6 order.
        If Not Decimal.TryParse(Item141Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item141Input.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = Item141Input
            End If
        Else
            ' For example, 14100 is shown as "14,100".
            Item141Input.Text = String.Format("{0:###,###,##0}", CDec(Item141Input.Text))
        End If
        Item142Input.Text = StrConv(Item142Input.Text, VbStrConv.Narrow)
        ' Item142 is checked second in its group.
        If Not Decimal.TryParse(Item142Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item142Input.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = Item142Input
            End If
        Else
            ' The shorter pattern is used for Item141 and Item142.
            Item142Input.Text = String.Format("{0:###,###,##0}", CDec(Item142Input.Text))
        End If
        Item143Input.Text = StrConv(Item143Input.Text, VbStrConv.Narrow)
        ' Item143 is checked third.
        If Not Decimal.TryParse(Item143Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item143Input.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = Item143Input
            End If
        Else
            ' "1.43e5" parses as 143000 and is written back as "143,000".
            Item143Input.Text = String.Format("{0:###,###,###,##0}", CDec(Item143Input.Text))
        End If
        Item144Input.Text = StrConv(Item144Input.Text, VbStrConv.Narrow)
        ' Item144 comes just before Item147.
        If Not Decimal.TryParse(Item144Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item144Input.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = Item144Input
            End If
        Else
            ' For example, "１４４" is narrowed to "144".
            Item144Input.Text = String.Format("{0:###,###,###,##0}", CDec(Item144Input.Text))
        End If
        Item147Input.Text = StrConv(Item147Input.Text, VbStrConv.Narrow)
        ' Item147 is checked before Item145 and Item146.
        If Not Decimal.TryParse(Item147Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item147Input.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = Item147Input
            End If
        Else
            ' "-147000" is shown as "-147,000".
            Item147Input.Text = String.Format("{0:###,###,###,##0}", CDec(Item147Input.Text))
        End If
        Item145Input.Text = StrConv(Item145Input.Text, VbStrConv.Narrow)
        ' Item145 takes the focus only when Item147 and every earlier box passed.
        If Not Decimal.TryParse(Item145Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item145Input.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = Item145Input
            End If
        Else
            ' For example, 145 stays "145".
            Item145Input.Text = String.Format("{0:###,###,###,##0}", CDec(Item145Input.Text))
        End If
        Item146Input.Text = StrConv(Item146Input.Text, VbStrConv.Narrow)
        ' Item146 is checked after Item145.
        If Not Decimal.TryParse(Item146Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item146Input.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = Item146Input
            End If
        Else
            ' "１，４６０" is narrowed to "1,460" and written back unchanged.
            Item146Input.Text = String.Format("{0:###,###,###,##0}", CDec(Item146Input.Text))
        End If
        Item148Input.Text = StrConv(Item148Input.Text, VbStrConv.Narrow)
        ' Item148 is the last box of the Item14x group and of the eight-box groups.
        If Not Decimal.TryParse(Item148Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item148Input.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = Item148Input
            End If
        Else
            ' A value of 1480000 is shown as "1,480,000".
            Item148Input.Text = String.Format("{0:###,###,###,##0}", CDec(Item148Input.Text))
        End If
        ' From Item161 on, each group has five boxes ending with the sixth (1, 2, 3, 4, 6),
        ' checked in numeric order. The first two of each group use the shorter pattern.
        Item161Input.Text = StrConv(Item161Input.Text, VbStrConv.Narrow)
        ' Item161 starts the five-box groups. Boxes numbered 5 are not checked in any of these
        ' groups.
        If Not Decimal.TryParse(Item161Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item161Input.Text = 0
            If errFlg = False Then
                errFlg = True
                ' Item161 is recorded only if no box from Item11 to Item148 failed first.
                errControl = Item161Input
            End If
        Else
            ' For example, "１６１００" is narrowed to "16100" and shown as "16,100".
            Item161Input.Text = String.Format("{0:###,###,##0}", CDec(Item161Input.Text))
        End If
        Item162Input.Text = StrConv(Item162Input.Text, VbStrConv.Narrow)
        ' Item162 is second in its group.
        If Not Decimal.TryParse(Item162Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item162Input.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = Item162Input
            End If
        Else
            ' The shorter pattern, as for Item161.
            Item162Input.Text = String.Format("{0:###,###,##0}", CDec(Item162Input.Text))
        End If
        Item163Input.Text = StrConv(Item163Input.Text, VbStrConv.Narrow)
        ' Item163 is third in its group.
        If Not Decimal.TryParse(Item163Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item163Input.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = Item163Input
            End If
        Else
            ' "163.5" rounds to a whole number before it is shown.
            Item163Input.Text = String.Format("{0:###,###,###,##0}", CDec(Item163Input.Text))
        End If
        Item164Input.Text = StrConv(Item164Input.Text, VbStrConv.Narrow)
        ' Item164 is checked just before Item166.
        If Not Decimal.TryParse(Item164Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item164Input.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = Item164Input
            End If
        Else
            ' For example, 164000 is shown as "164,000".
            Item164Input.Text = String.Format("{0:###,###,###,##0}", CDec(Item164Input.Text))
        End If
        Item166Input.Text = StrConv(Item166Input.Text, VbStrConv.Narrow)
        ' Item166 is last in the Item16x group and comes straight after Item164.
        If Not Decimal.TryParse(Item166Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item166Input.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = Item166Input
            End If
        Else
            ' "-166" is shown as "-166".
            Item166Input.Text = String.Format("{0:###,###,###,##0}", CDec(Item166Input.Text))
        End If
        Item171Input.Text = StrConv(Item171Input.Text, VbStrConv.Narrow)
        ' Item171 starts the Item17x group, in the same 1, 2, 3, 4, 6 order.
        If Not Decimal.TryParse(Item171Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item171Input.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = Item171Input
            End If
        Else
            ' For example, 17100 is shown as "17,100".
            Item171Input.Text = String.Format("{0:###,###,##0}", CDec(Item171Input.Text))
        End If
        Item172Input.Text = StrConv(Item172Input.Text, VbStrConv.Narrow)
        ' Item172 can take the focus only when every box before it passed.
        If Not Decimal.TryParse(Item172Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item172Input.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = Item172Input
            End If
        Else
            ' The shorter pattern, as for Item171.
            Item172Input.Text = String.Format("{0:###,###,##0}", CDec(Item172Input.Text))
        End If
        Item173Input.Text = StrConv(Item173Input.Text, VbStrConv.Narrow)
        ' Item173 is third in its group.
        If Not Decimal.TryParse(Item173Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item173Input.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = Item173Input
            End If
        Else
            ' "１７３" is narrowed to "173".
            Item173Input.Text = String.Format("{0:###,###,###,##0}", CDec(Item173Input.Text))
        End If
        Item174Input.Text = StrConv(Item174Input.Text, VbStrConv.Narrow)
        ' Item174 comes just before Item176.
        If Not Decimal.TryParse(Item174Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item174Input.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = Item174Input
            End If
        Else
            ' For example, 1740000 is shown as "1,740,000".
            Item174Input.Text = String.Format("{0:###,###,###,##0}", CDec(Item174Input.Text))
        End If
        Item176Input.Text = StrConv(Item176Input.Text, VbStrConv.Narrow)
        ' Item176 is last in the Item17x group.
        If Not Decimal.TryParse(Item176Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item176Input.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = Item176Input
            End If
        Else
            ' "176.2" rounds down and is shown as "176".
            Item176Input.Text = String.Format("{0:###,###,###,##0}", CDec(Item176Input.Text))
        End If
        Item181Input.Text = StrConv(Item181Input.Text, VbStrConv.Narrow)
        ' Item181 starts the Item18x group.
        If Not Decimal.TryParse(Item181Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item181Input.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = Item181Input
            End If
        Else
            ' For example, "１８１０００" is narrowed to "181000" and shown as "181,000".
            Item181Input.Text = String.Format("{0:###,###,##0}", CDec(Item181Input.Text))
        End If
        Item182Input.Text = StrConv(Item182Input.Text, VbStrConv.Narrow)
        ' Item182 is second in its group.
        If Not Decimal.TryParse(Item182Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item182Input.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = Item182Input
            End If
        Else
            ' The shorter pattern, as for Item181.
            Item182Input.Text = String.Format("{0:###,###,##0}", CDec(Item182Input.Text))
        End If
        Item183Input.Text = StrConv(Item183Input.Text, VbStrConv.Narrow)
        ' Item183 is checked third.
        If Not Decimal.TryParse(Item183Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item183Input.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = Item183Input
            End If
        Else
            ' A value of 18300 is shown as "18,300".
            Item183Input.Text = String.Format("{0:###,###,###,##0}", CDec(Item183Input.Text))
        End If
        Item184Input.Text = StrConv(Item184Input.Text, VbStrConv.Narrow)
        ' Item184 comes just before Item186.
        If Not Decimal.TryParse(Item184Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item184Input.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = Item184Input
            End If
        Else
            ' "-18400" is shown as "-18,400".
            Item184Input.Text = String.Format("{0:###,###,###,##0}", CDec(Item184Input.Text))
        End If
        Item186Input.Text = StrConv(Item186Input.Text, VbStrConv.Narrow)
        ' Item186 is last in the Item18x group.
        If Not Decimal.TryParse(Item186Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item186Input.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = Item186Input
            End If
        Else
            ' For example, 186 stays "186".
            Item186Input.Text = String.Format("{0:###,###,###,##0}", CDec(Item186Input.Text))
        End If
        Item191Input.Text = StrConv(Item191Input.Text, VbStrConv.Narrow)
        ' Item191 starts the Item19x group.
        If Not Decimal.TryParse(Item191Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item191Input.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = Item191Input
            End If
        Else
            ' "1.91e4" parses as 19100 and is written back as "19,100".
            Item191Input.Text = String.Format("{0:###,###,##0}", CDec(Item191Input.Text))
        End If
        Item192Input.Text = StrConv(Item192Input.Text, VbStrConv.Narrow)
        ' Item192 is second in its group.
        If Not Decimal.TryParse(Item192Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item192Input.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = Item192Input
            End If
        Else
            ' The shorter pattern, as for Item191.
            Item192Input.Text = String.Format("{0:###,###,##0}", CDec(Item192Input.Text))
        End If
        Item193Input.Text = StrConv(Item193Input.Text, VbStrConv.Narrow)
        ' Item193 is checked third.
        If Not Decimal.TryParse(Item193Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item193Input.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = Item193Input
            End If
        Else
            ' For example, "１９３００" is narrowed to "19300" and shown as "19,300".
            Item193Input.Text = String.Format("{0:###,###,###,##0}", CDec(Item193Input.Text))
        End If
        Item194Input.Text = StrConv(Item194Input.Text, VbStrConv.Narrow)
        ' Item194 comes just before Item196.
        If Not Decimal.TryParse(Item194Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item194Input.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = Item194Input
            End If
        Else
            ' A value of 194.7 rounds up and is shown as "195".
            Item194Input.Text = String.Format("{0:###,###,###,##0}", CDec(Item194Input.Text))
        End If
        Item196Input.Text = StrConv(Item196Input.Text, VbStrConv.Narrow)
        ' Item196 is last in the Item19x group.
        If Not Decimal.TryParse(Item196Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item196Input.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = Item196Input
            End If
        Else
            ' For example, 1960000 is shown as "1,960,000".
            Item196Input.Text = String.Format("{0:###,###,###,##0}", CDec(Item196Input.Text))
        End If
        Item201Input.Text = StrConv(Item201Input.Text, VbStrConv.Narrow)
        ' Item201 starts the Item20x group.
        If Not Decimal.TryParse(Item201Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item201Input.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = Item201Input
            End If
        Else
            ' "２０１" is narrowed to "201".
            Item201Input.Text = String.Format("{0:###,###,##0}", CDec(Item201Input.Text))
        End If
        Item202Input.Text = StrConv(Item202Input.Text, VbStrConv.Narrow)
        ' Item202 is second in its group.
        If Not Decimal.TryParse(Item202Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item202Input.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = Item202Input
            End If
        Else
            ' The shorter pattern, as for Item201.
            Item202Input.Text = String.Format("{0:###,###,##0}", CDec(Item202Input.Text))
        End If
        Item203Input.Text = StrConv(Item203Input.Text, VbStrConv.Narrow)
        ' Item203 is checked third.
        If Not Decimal.TryParse(Item203Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item203Input.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = Item203Input
            End If
        Else
            ' For example, 203000 is shown as "203,000".
            Item203Input.Text = String.Format("{0:###,###,###,##0}", CDec(Item203Input.Text))
        End If
        Item204Input.Text = StrConv(Item204Input.Text, VbStrConv.Narrow)
        ' Item204 comes just before Item206.
        If Not Decimal.TryParse(Item204Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item204Input.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = Item204Input
            End If
        Else
            ' "-204" is shown as "-204".
            Item204Input.Text = String.Format("{0:###,###,###,##0}", CDec(Item204Input.Text))
        End If
        Item206Input.Text = StrConv(Item206Input.Text, VbStrConv.Narrow)
        ' Item206 is last in the Item20x group.
        If Not Decimal.TryParse(Item206Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item206Input.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = Item206Input
            End If
        Else
            ' For example, "２０，６００" is narrowed to "20,600" and written back unchanged.
            Item206Input.Text = String.Format("{0:###,###,###,##0}", CDec(Item206Input.Text))
        End If
        Item211Input.Text = StrConv(Item211Input.Text, VbStrConv.Narrow)
        ' Item211 starts the Item21x group.
        If Not Decimal.TryParse(Item211Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item211Input.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = Item211Input
            End If
        Else
            ' A value of 21100 is shown as "21,100".
            Item211Input.Text = String.Format("{0:###,###,##0}", CDec(Item211Input.Text))
        End If
        Item212Input.Text = StrConv(Item212Input.Text, VbStrConv.Narrow)
        ' Item212 is second in its group.
        If Not Decimal.TryParse(Item212Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item212Input.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = Item212Input
            End If
        Else
            ' The shorter pattern, as for Item211.
            Item212Input.Text = String.Format("{0:###,###,##0}", CDec(Item212Input.Text))
        End If
        Item213Input.Text = StrConv(Item213Input.Text, VbStrConv.Narrow)
        ' Item213 is checked third.
        If Not Decimal.TryParse(Item213Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item213Input.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = Item213Input
            End If
        Else
            ' "213.9" rounds up and is shown as "214".
            Item213Input.Text = String.Format("{0:###,###,###,##0}", CDec(Item213Input.Text))
        End If
        Item214Input.Text = StrConv(Item214Input.Text, VbStrConv.Narrow)
        ' Item214 comes just before Item216.
        If Not Decimal.TryParse(Item214Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item214Input.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = Item214Input
            End If
        Else
            ' For example, 2140000 is shown as "2,140,000".
            Item214Input.Text = String.Format("{0:###,###,###,##0}", CDec(Item214Input.Text))
        End If
        Item216Input.Text = StrConv(Item216Input.Text, VbStrConv.Narrow)
        ' Item216 is last in the Item21x group.
        If Not Decimal.TryParse(Item216Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item216Input.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = Item216Input
            End If
        Else
            ' "２１６" is narrowed to "216".
            Item216Input.Text = String.Format("{0:###,###,###,##0}", CDec(Item216Input.Text))
        End If
        Item221Input.Text = StrConv(Item221Input.Text, VbStrConv.Narrow)
        ' Item221 starts the Item22x group.
        If Not Decimal.TryParse(Item221Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item221Input.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = Item221Input
            End If
        Else
            ' For example, 22100 is shown as "22,100".
            Item221Input.Text = String.Format("{0:###,###,##0}", CDec(Item221Input.Text))
        End If
        Item222Input.Text = StrConv(Item222Input.Text, VbStrConv.Narrow)
        ' Item222 is second in its group.
        If Not Decimal.TryParse(Item222Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item222Input.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = Item222Input
            End If
        Else
            ' The shorter pattern, as for Item221.
            Item222Input.Text = String.Format("{0:###,###,##0}", CDec(Item222Input.Text))
        End If
        Item223Input.Text = StrConv(Item223Input.Text, VbStrConv.Narrow)
        ' Item223 is checked third.
        If Not Decimal.TryParse(Item223Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item223Input.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = Item223Input
            End If
        Else
            ' "-22300" is shown as "-22,300".
            Item223Input.Text = String.Format("{0:###,###,###,##0}", CDec(Item223Input.Text))
        End If
        Item224Input.Text = StrConv(Item224Input.Text, VbStrConv.Narrow)
        ' Item224 comes just before Item226.
        If Not Decimal.TryParse(Item224Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item224Input.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = Item224Input
            End If
        Else
            ' For example, "２２４０００" is narrowed to "224000" and shown as "224,000".
            Item224Input.Text = String.Format("{0:###,###,###,##0}", CDec(Item224Input.Text))
        End If
        Item226Input.Text = StrConv(Item226Input.Text, VbStrConv.Narrow)
        ' Item226 is last in the Item22x group.
        If Not Decimal.TryParse(Item226Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item226Input.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = Item226Input
            End If
        Else
            ' A value of 226 stays "226".
            Item226Input.Text = String.Format("{0:###,###,###,##0}", CDec(Item226Input.Text))
        End If
        Item231Input.Text = StrConv(Item231Input.Text, VbStrConv.Narrow)
        ' Item231 starts the Item23x group.
        If Not Decimal.TryParse(Item231Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item231Input.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = Item231Input
            End If
        Else
            ' For example, 23100 is shown as "23,100".
            Item231Input.Text = String.Format("{0:###,###,##0}", CDec(Item231Input.Text))
        End If
        Item232Input.Text = StrConv(Item232Input.Text, VbStrConv.Narrow)
        ' Item232 is second in its group.
        If Not Decimal.TryParse(Item232Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item232Input.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = Item232Input
            End If
        Else
            ' The shorter pattern, as for Item231.
            Item232Input.Text = String.Format("{0:###,###,##0}", CDec(Item232Input.Text))
        End If
        Item233Input.Text = StrConv(Item233Input.Text, VbStrConv.Narrow)
        ' Item233 is checked third.
        If Not Decimal.TryParse(Item233Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item233Input.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = Item233Input
            End If
        Else
            ' "2.33e3" parses as 2330 and is written back as "2,330".
            Item233Input.Text = String.Format("{0:###,###,###,##0}", CDec(Item233Input.Text))
        End If
        Item234Input.Text = StrConv(Item234Input.Text, VbStrConv.Narrow)
        ' Item234 comes just before Item236.
        If Not Decimal.TryParse(Item234Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item234Input.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = Item234Input
            End If
        Else
            ' For example, 234000 is shown as "234,000".
            Item234Input.Text = String.Format("{0:###,###,###,##0}", CDec(Item234Input.Text))
        End If
        Item236Input.Text = StrConv(Item236Input.Text, VbStrConv.Narrow)
        ' Item236 is last in the Item23x group.
        If Not Decimal.TryParse(Item236Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item236Input.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = Item236Input
            End If
        Else
            ' "２３６" is narrowed to "236".
            Item236Input.Text = String.Format("{0:###,###,###,##0}", CDec(Item236Input.Text))
        End If
        Item241Input.Text = StrConv(Item241Input.Text, VbStrConv.Narrow)
        ' Item241 starts the Item24x group.
        If Not Decimal.TryParse(Item241Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item241Input.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = Item241Input
            End If
        Else
            ' For example, 24100 is shown as "24,100".
            Item241Input.Text = String.Format("{0:###,###,##0}", CDec(Item241Input.Text))
        End If
        Item242Input.Text = StrConv(Item242Input.Text, VbStrConv.Narrow)
        ' Item242 is second in its group.
        If Not Decimal.TryParse(Item242Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item242Input.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = Item242Input
            End If
        Else
            ' The shorter pattern, as for Item241.
            Item242Input.Text = String.Format("{0:###,###,##0}", CDec(Item242Input.Text))
        End If
        Item243Input.Text = StrConv(Item243Input.Text, VbStrConv.Narrow)
        ' Item243 is checked third.
        If Not Decimal.TryParse(Item243Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item243Input.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = Item243Input
            End If
        Else
            ' "243.4" rounds down and is shown as "243".
            Item243Input.Text = String.Format("{0:###,###,###,##0}", CDec(Item243Input.Text))
        End If
        Item244Input.Text = StrConv(Item244Input.Text, VbStrConv.Narrow)
        ' Item244 comes just before Item246.
        If Not Decimal.TryParse(Item244Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item244Input.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = Item244Input
            End If
        Else
            ' For example, 2440000 is shown as "2,440,000".
            Item244Input.Text = String.Format("{0:###,###,###,##0}", CDec(Item244Input.Text))
        End If
        Item246Input.Text = StrConv(Item246Input.Text, VbStrConv.Narrow)
        ' Item246 is last in the Item24x group.
        If Not Decimal.TryParse(Item246Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item246Input.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = Item246Input
            End If
        Else
            ' "-246" is shown as "-246".
            Item246Input.Text = String.Format("{0:###,###,###,##0}", CDec(Item246Input.Text))
        End If
        Item251Input.Text = StrConv(Item251Input.Text, VbStrConv.Narrow)
        ' Item251 starts the Item25x group.
        If Not Decimal.TryParse(Item251Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item251Input.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = Item251Input
            End If
        Else
            ' For example, "２５１００" is narrowed to "25100" and shown as "25,100".
            Item251Input.Text = String.Format("{0:###,###,##0}", CDec(Item251Input.Text))
        End If
        Item252Input.Text = StrConv(Item252Input.Text, VbStrConv.Narrow)
        ' Item252 is second in its group.
        If Not Decimal.TryParse(Item252Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item252Input.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = Item252Input
            End If
        Else
            ' The shorter pattern, as for Item251.
            Item252Input.Text = String.Format("{0:###,###,##0}", CDec(Item252Input.Text))
        End If
        Item253Input.Text = StrConv(Item253Input.Text, VbStrConv.Narrow)
        ' Item253 is checked third.
        If Not Decimal.TryParse(Item253Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item253Input.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = Item253Input
            End If
        Else
            ' For example, 253000 is shown as "253,000".
            Item253Input.Text = String.Format("{0:###,###,###,##0}", CDec(Item253Input.Text))
        End If
        Item254Input.Text = StrConv(Item254Input.Text, VbStrConv.Narrow)
        ' Item254 comes just before Item256.
        If Not Decimal.TryParse(Item254Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item254Input.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = Item254Input
            End If
        Else
            ' "２５４" is narrowed to "254".
            Item254Input.Text = String.Format("{0:###,###,###,##0}", CDec(Item254Input.Text))
        End If
        Item256Input.Text = StrConv(Item256Input.Text, VbStrConv.Narrow)
        ' Item256 is last in the Item25x group. The sequence then moves straight to the Item27x
        ' group, and no Item26x box is checked.
        If Not Decimal.TryParse(Item256Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item256Input.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = Item256Input
            End If
        Else
            ' For example, 25600 is shown as "25,600".
            Item256Input.Text = String.Format("{0:###,###,###,##0}", CDec(Item256Input.Text))
        End If
        Item271Input.Text = StrConv(Item271Input.Text, VbStrConv.Narrow)
        ' Item271 starts the final group. When any box before it failed, nothing in this group can
        ' take the focus.
        If Not Decimal.TryParse(Item271Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item271Input.Text = 0
            If errFlg = False Then
                errFlg = True
                ' Item271 is recorded only when every earlier box in the whole sequence passed.
                errControl = Item271Input
            End If
        Else
            ' For example, 27100 is shown as "27,100".
            Item271Input.Text = String.Format("{0:###,###,##0}", CDec(Item271Input.Text))
        End If
        Item272Input.Text = StrConv(Item272Input.Text, VbStrConv.Narrow)
        ' Item272 is second in the final group.
        If Not Decimal.TryParse(Item272Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item272Input.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = Item272Input
            End If
        Else
            ' The shorter pattern, as for Item271.
            Item272Input.Text = String.Format("{0:###,###,##0}", CDec(Item272Input.Text))
        End If
        Item273Input.Text = StrConv(Item273Input.Text, VbStrConv.Narrow)
        ' Item273 is checked third.
        If Not Decimal.TryParse(Item273Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item273Input.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = Item273Input
            End If
        Else
            ' "273.5" rounds to a whole number before it is shown.
            Item273Input.Text = String.Format("{0:###,###,###,##0}", CDec(Item273Input.Text))
        End If
        Item274Input.Text = StrConv(Item274Input.Text, VbStrConv.Narrow)
        ' Item274 comes just before Item276.
        If Not Decimal.TryParse(Item274Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item274Input.Text = 0
            If errFlg = False Then
                errFlg = True
                errControl = Item274Input
            End If
        Else
            ' For example, "２７４０００" is narrowed to "274000" and shown as "274,000".
            Item274Input.Text = String.Format("{0:###,###,###,##0}", CDec(Item274Input.Text))
        End If
        Item276Input.Text = StrConv(Item276Input.Text, VbStrConv.Narrow)
        ' Item276 is the last box checked. A failure here takes the focus only when it is the sole
        ' bad box on the page.
        If Not Decimal.TryParse(Item276Input.Text, Globalization.NumberStyles.Any, Nothing, Nothing) Then
            Item276Input.Text = 0
            If errFlg = False Then
                errFlg = True
                ' When this is the only failure, errControl ends up pointing at the last box in
                ' the sequence.
                errControl = Item276Input
            End If
        Else
            ' For example, 2760000 is shown as "2,760,000". After this rewrite every box has been
            ' handled, and the method moves on to the result.
            Item276Input.Text = String.Format("{0:###,###,###,##0}", CDec(Item276Input.Text))
        End If
        ' Reached only after every box has been narrowed and then reformatted or reset. The
        ' message therefore always appears over a page whose bad boxes already show 0.
        If errFlg = True Then
            ' One message covers any number of bad boxes and does not name the box that failed.
            ' The focus below is the only pointer the user gets to where the problem is.
            ShowMessageBox("データチェック", "入力内容を確認して下さい。")
            ' errControl is always set in the same step as errFlg, so it is not Nothing here.
            ' Focus on a server control takes effect in the browser when this response renders the
            ' page. Moving the focus call after a redirect or an early end of the response would
            ' lose it.
            errControl.Focus()
            ' False tells the caller not to save, but the boxes have still been changed, including
            ' the resets to 0.
            ret = False
        Else
            ' True means every box now holds formatted text with group separators, not plain
            ' digits. Code that reads Text after this call gets values like "1,234", not "1234".
            ret = True
        End If
        ' Always the opposite of errFlg.
        Return ret
    End Function
#End Region

End Class
