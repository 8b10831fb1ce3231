Option Strict Off

Partial Public Class 高額療養画
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' データチェック処理
    ''' </summary>
    Private Function Gamen_Check() As Boolean

        ' Set to True on the first entry that is not numeric and never cleared, so one bad box
        ' anywhere makes the method return False. Only this flag decides the result; the "×" marks
        ' set further down never change it.
        Dim fs As Boolean = False
        ' Holds the first box that failed, in the order the boxes are checked below, and is not
        ' replaced by later failures. Within each row that order is Value2, 4, 5, 3, 6, 7, not the
        ' column order, so focus may land on a box that is not the leftmost bad one in its row.
        Dim ff As TextBox = Nothing

        '加入者負担額入力
        Group2Value2.Text = StrConv(Group2Value2.Text, vbNarrow)
        ' StrConv with vbNarrow has already turned full-width digits, commas and signs into
        ' half-width ones, so "１２３" is tested as "123". Decimal.TryParse returns False for an
        ' empty string, so a blank box counts as an error, is set to zero and raises the message
        ' the same way as text does. It takes what CDec can convert (signs, separators, "￥",
        ' exponents) and refuses a number too large for a Decimal, such as "1e30".
        If Decimal.TryParse(Group2Value2.Text, Globalization.NumberStyles.Any, Nothing, Nothing) = False Then
            ' Integer 0 is written to a String property, which compiles only because Option Strict
            ' is Off; the box then holds "0". That text is not run through the format below, but
            ' Decimal.Parse reads it the same as a formatted zero.
            Group2Value2.Text = 0
            ' The colon puts both assignments inside the single-line If, so they run together and
            ' only while fs is still False. On any later failure the test is False and neither
            ' variable changes. fs and ff therefore move from their starting values exactly once,
            ' on the first box that fails.
            If fs = False Then fs = True : ff = Group2Value2
        Else
            ' Every later calculation parses this formatted text back with Decimal.Parse, not the
            ' original entry. "1234567" becomes "1,234,567", zero stays "0", and a negative entry
            ' keeps its sign, as in "-5,000". The pattern has no decimal places, so fractions are
            ' rounded away here and every total below works in whole units. For example, 12.5 is
            ' stored as "13". String.Format and Decimal.Parse both use the current culture, so the
            ' group separator written here is the one accepted when the text is read back.
            Group2Value2.Text = String.Format("{0:###,###,###,##0}", CDec(Group2Value2.Text))
        End If
        ' Each block repeats the same three steps for one box: narrow, test, then zero or
        ' reformat. A new input box needs its own block before the calculations, or its raw text
        ' reaches Decimal.Parse unchecked.
        Group2Value4.Text = StrConv(Group2Value4.Text, vbNarrow)
        ' Nothing is passed as the fourth argument, which would receive the parsed value, so that
        ' number is discarded and the Else branch converts the same text again with CDec. Nothing
        ' as the provider means the current culture's number format is used. That is the same
        ' culture the Decimal.Parse calls further down read with.
        If Decimal.TryParse(Group2Value4.Text, Globalization.NumberStyles.Any, Nothing, Nothing) = False Then
            ' After a failed test the box holds 0 instead of what the user typed, so the rejected
            ' entry is no longer visible. Only the message and the focus point the user back to
            ' this box.
            Group2Value4.Text = 0
            If fs = False Then fs = True : ff = Group2Value4
        Else
            ' Surplus integer digits go in front of the first placeholder, so the pattern keeps
            ' every digit beyond its twelve placeholders. The commas apply the culture's group
            ' sizes, not their literal positions, so 1234567890123 becomes "1,234,567,890,123".
            ' This step also drops any "￥", exponent or other mark that NumberStyles.Any accepted.
            ' That matters because the Decimal.Parse calls below use the default number style and
            ' would reject such text.
            Group2Value4.Text = String.Format("{0:###,###,###,##0}", CDec(Group2Value4.Text))
        End If
        Group2Value5.Text = StrConv(Group2Value5.Text, vbNarrow)
        If Decimal.TryParse(Group2Value5.Text, Globalization.NumberStyles.Any, Nothing, Nothing) = False Then
            Group2Value5.Text = 0
            If fs = False Then fs = True : ff = Group2Value5
        Else
            Group2Value5.Text = String.Format("{0:###,###,###,##0}", CDec(Group2Value5.Text))
        End If
        ' Group2Value3 is checked after Value4 and Value5, although the difference below uses it
        ' first. The numbers are unaffected, because no difference or total is computed until
        ' every block has run. The order only decides which box gets focus when several boxes in
        ' this row fail.
        Group2Value3.Text = StrConv(Group2Value3.Text, vbNarrow)
        If Decimal.TryParse(Group2Value3.Text, Globalization.NumberStyles.Any, Nothing, Nothing) = False Then
            Group2Value3.Text = 0
            If fs = False Then fs = True : ff = Group2Value3
        Else
            Group2Value3.Text = String.Format("{0:###,###,###,##0}", CDec(Group2Value3.Text))
        End If
        Group2Value6.Text = StrConv(Group2Value6.Text, vbNarrow)
        If Decimal.TryParse(Group2Value6.Text, Globalization.NumberStyles.Any, Nothing, Nothing) = False Then
            Group2Value6.Text = 0
            If fs = False Then fs = True : ff = Group2Value6
        Else
            Group2Value6.Text = String.Format("{0:###,###,###,##0}", CDec(Group2Value6.Text))
        End If
        Group2Value7.Text = StrConv(Group2Value7.Text, vbNarrow)
        ' NumberStyles.Any allows leading and trailing white space, including a full-width space
        ' once StrConv has narrowed it. So " 500 " passes and is stored as "500", while a box
        ' holding only spaces fails and is reset to 0.
        If Decimal.TryParse(Group2Value7.Text, Globalization.NumberStyles.Any, Nothing, Nothing) = False Then
            Group2Value7.Text = 0
            If fs = False Then fs = True : ff = Group2Value7
        Else
            Group2Value7.Text = String.Format("{0:###,###,###,##0}", CDec(Group2Value7.Text))
        End If

        ' The Group2 to Group8 rows, AmountBox92 to 97 and AmountBox102 to 107 are the nine rows
        ' summed into AmountBox111 to 117 below. Adding a row means adding it to all seven total
        ' expressions and to its own difference and check lines.
        Group3Value2.Text = StrConv(Group3Value2.Text, vbNarrow)
        ' The checks carry on after a failure instead of returning, so one pass resets every bad
        ' box on the page. If Group2Value4 and Group3Value2 both hold text, both become 0, and
        ' focus still goes to Group2Value4 because it failed first.
        If Decimal.TryParse(Group3Value2.Text, Globalization.NumberStyles.Any, Nothing, Nothing) = False Then
            Group3Value2.Text = 0
            If fs = False Then fs = True : ff = Group3Value2
        Else
            Group3Value2.Text = String.Format("{0:###,###,###,##0}", CDec(Group3Value2.Text))
        End If
        Group3Value4.Text = StrConv(Group3Value4.Text, vbNarrow)
        If Decimal.TryParse(Group3Value4.Text, Globalization.NumberStyles.Any, Nothing, Nothing) = False Then
            Group3Value4.Text = 0
            If fs = False Then fs = True : ff = Group3Value4
        Else
            Group3Value4.Text = String.Format("{0:###,###,###,##0}", CDec(Group3Value4.Text))
        End If
        Group3Value5.Text = StrConv(Group3Value5.Text, vbNarrow)
        If Decimal.TryParse(Group3Value5.Text, Globalization.NumberStyles.Any, Nothing, Nothing) = False Then
            Group3Value5.Text = 0
            If fs = False Then fs = True : ff = Group3Value5
        Else
            Group3Value5.Text = String.Format("{0:###,###,###,##0}", CDec(Group3Value5.Text))
        End If
        Group3Value3.Text = StrConv(Group3Value3.Text, vbNarrow)
        If Decimal.TryParse(Group3Value3.Text, Globalization.NumberStyles.Any, Nothing, Nothing) = False Then
            Group3Value3.Text = 0
            If fs = False Then fs = True : ff = Group3Value3
        Else
            Group3Value3.Text = String.Format("{0:###,###,###,##0}", CDec(Group3Value3.Text))
        End If
        Group3Value6.Text = StrConv(Group3Value6.Text, vbNarrow)
        If Decimal.TryParse(Group3Value6.Text, Globalization.NumberStyles.Any, Nothing, Nothing) = False Then
            Group3Value6.Text = 0
            If fs = False Then fs = True : ff = Group3Value6
        Else
            Group3Value6.Text = String.Format("{0:###,###,###,##0}", CDec(Group3Value6.Text))
        End If
        Group3Value7.Text = StrConv(Group3Value7.Text, vbNarrow)
        If Decimal.TryParse(Group3Value7.Text, Globalization.NumberStyles.Any, Nothing, Nothing) = False Then
            Group3Value7.Text = 0
            If fs = False Then fs = True : ff = Group3Value7
        Else
            Group3Value7.Text = String.Format("{0:###,###,###,##0}", CDec(Group3Value7.Text))
        End If

        ' Rows are checked from Group2 down to Group8, then the AmountBox9x and AmountBox10x rows,
        ' then AmountBox12x, Group13, Group14 and Group15. A failure in an earlier row therefore
        ' always takes the focus ahead of a failure in a later one.
        Group4Value2.Text = StrConv(Group4Value2.Text, vbNarrow)
        If Decimal.TryParse(Group4Value2.Text, Globalization.NumberStyles.Any, Nothing, Nothing) = False Then
            Group4Value2.Text = 0
            If fs = False Then fs = True : ff = Group4Value2
        Else
            Group4Value2.Text = String.Format("{0:###,###,###,##0}", CDec(Group4Value2.Text))
        End If
        Group4Value4.Text = StrConv(Group4Value4.Text, vbNarrow)
        If Decimal.TryParse(Group4Value4.Text, Globalization.NumberStyles.Any, Nothing, Nothing) = False Then
            Group4Value4.Text = 0
            If fs = False Then fs = True : ff = Group4Value4
        Else
            Group4Value4.Text = String.Format("{0:###,###,###,##0}", CDec(Group4Value4.Text))
        End If
        Group4Value5.Text = StrConv(Group4Value5.Text, vbNarrow)
        If Decimal.TryParse(Group4Value5.Text, Globalization.NumberStyles.Any, Nothing, Nothing) = False Then
            Group4Value5.Text = 0
            If fs = False Then fs = True : ff = Group4Value5
        Else
            Group4Value5.Text = String.Format("{0:###,###,###,##0}", CDec(Group4Value5.Text))
        End If
        Group4Value3.Text = StrConv(Group4Value3.Text, vbNarrow)
        If Decimal.TryParse(Group4Value3.Text, Globalization.NumberStyles.Any, Nothing, Nothing) = False Then
            Group4Value3.Text = 0
            If fs = False Then fs = True : ff = Group4Value3
        Else
            Group4Value3.Text = String.Format("{0:###,###,###,##0}", CDec(Group4Value3.Text))
        End If
        Group4Value6.Text = StrConv(Group4Value6.Text, vbNarrow)
        If Decimal.TryParse(Group4Value6.Text, Globalization.NumberStyles.Any, Nothing, Nothing) = False Then
            Group4Value6.Text = 0
            If fs = False Then fs = True : ff = Group4Value6
        Else
            Group4Value6.Text = String.Format("{0:###,###,###,##0}", CDec(Group4Value6.Text))
        End If
        Group4Value7.Text = StrConv(Group4Value7.Text, vbNarrow)
        If Decimal.TryParse(Group4Value7.Text, Globalization.NumberStyles.Any, Nothing, Nothing) = False Then
            Group4Value7.Text = 0
            If fs = False Then fs = True : ff = Group4Value7
        Else
            Group4Value7.Text = String.Format("{0:###,###,###,##0}", CDec(Group4Value7.Text))
        End If

        Group5Value2.Text = StrConv(Group5Value2.Text, vbNarrow)
        If Decimal.TryParse(Group5Value2.Text, Globalization.NumberStyles.Any, Nothing, Nothing) = False Then
            Group5Value2.Text = 0
            If fs = False Then fs = True : ff = Group5Value2
        Else
            Group5Value2.Text = String.Format("{0:###,###,###,##0}", CDec(Group5Value2.Text))
        End If
        Group5Value4.Text = StrConv(Group5Value4.Text, vbNarrow)
        If Decimal.TryParse(Group5Value4.Text, Globalization.NumberStyles.Any, Nothing, Nothing) = False Then
            Group5Value4.Text = 0
            If fs = False Then fs = True : ff = Group5Value4
        Else
            Group5Value4.Text = String.Format("{0:###,###,###,##0}", CDec(Group5Value4.Text))
        End If
        Group5Value5.Text = StrConv(Group5Value5.Text, vbNarrow)
        If Decimal.TryParse(Group5Value5.Text, Globalization.NumberStyles.Any, Nothing, Nothing) = False Then
            Group5Value5.Text = 0
            If fs = False Then fs = True : ff = Group5Value5
        Else
            Group5Value5.Text = String.Format("{0:###,###,###,##0}", CDec(Group5Value5.Text))
        End If
        Group5Value3.Text = StrConv(Group5Value3.Text, vbNarrow)
        If Decimal.TryParse(Group5Value3.Text, Globalization.NumberStyles.Any, Nothing, Nothing) = False Then
            Group5Value3.Text = 0
            If fs = False Then fs = True : ff = Group5Value3
        Else
            Group5Value3.Text = String.Format("{0:###,###,###,##0}", CDec(Group5Value3.Text))
        End If
        Group5Value6.Text = StrConv(Group5Value6.Text, vbNarrow)
        If Decimal.TryParse(Group5Value6.Text, Globalization.NumberStyles.Any, Nothing, Nothing) = False Then
            Group5Value6.Text = 0
            If fs = False Then fs = True : ff = Group5Value6
        Else
            Group5Value6.Text = String.Format("{0:###,###,###,##0}", CDec(Group5Value6.Text))
        End If
        Group5Value7.Text = StrConv(Group5Value7.Text, vbNarrow)
        If Decimal.TryParse(Group5Value7.Text, Globalization.NumberStyles.Any, Nothing, Nothing) = False Then
            Group5Value7.Text = 0
            If fs = False Then fs = True : ff = Group5Value7
        Else
            Group5Value7.Text = String.Format("{0:###,###,###,##0}", CDec(Group5Value7.Text))
        End If

        ' Each column 2 box, such as Group6Value2, feeds three results below: its row difference
        ' Group6Value1, the column total AmountBox112 and the row mark Group6Status1. A box reset
        ' to 0 here enters all three as 0.
        Group6Value2.Text = StrConv(Group6Value2.Text, vbNarrow)
        If Decimal.TryParse(Group6Value2.Text, Globalization.NumberStyles.Any, Nothing, Nothing) = False Then
            Group6Value2.Text = 0
            If fs = False Then fs = True : ff = Group6Value2
        Else
            Group6Value2.Text = String.Format("{0:###,###,###,##0}", CDec(Group6Value2.Text))
        End If
        Group6Value4.Text = StrConv(Group6Value4.Text, vbNarrow)
        If Decimal.TryParse(Group6Value4.Text, Globalization.NumberStyles.Any, Nothing, Nothing) = False Then
            Group6Value4.Text = 0
            If fs = False Then fs = True : ff = Group6Value4
        Else
            Group6Value4.Text = String.Format("{0:###,###,###,##0}", CDec(Group6Value4.Text))
        End If
        Group6Value5.Text = StrConv(Group6Value5.Text, vbNarrow)
        If Decimal.TryParse(Group6Value5.Text, Globalization.NumberStyles.Any, Nothing, Nothing) = False Then
            Group6Value5.Text = 0
            If fs = False Then fs = True : ff = Group6Value5
        Else
            Group6Value5.Text = String.Format("{0:###,###,###,##0}", CDec(Group6Value5.Text))
        End If
        Group6Value3.Text = StrConv(Group6Value3.Text, vbNarrow)
        If Decimal.TryParse(Group6Value3.Text, Globalization.NumberStyles.Any, Nothing, Nothing) = False Then
            Group6Value3.Text = 0
            If fs = False Then fs = True : ff = Group6Value3
        Else
            Group6Value3.Text = String.Format("{0:###,###,###,##0}", CDec(Group6Value3.Text))
        End If
        Group6Value6.Text = StrConv(Group6Value6.Text, vbNarrow)
        If Decimal.TryParse(Group6Value6.Text, Globalization.NumberStyles.Any, Nothing, Nothing) = False Then
            Group6Value6.Text = 0
            If fs = False Then fs = True : ff = Group6Value6
        Else
            Group6Value6.Text = String.Format("{0:###,###,###,##0}", CDec(Group6Value6.Text))
        End If
        Group6Value7.Text = StrConv(Group6Value7.Text, vbNarrow)
        If Decimal.TryParse(Group6Value7.Text, Globalization.NumberStyles.Any, Nothing, Nothing) = False Then
            Group6Value7.Text = 0
            If fs = False Then fs = True : ff = Group6Value7
        Else
            Group6Value7.Text = String.Format("{0:###,###,###,##0}", CDec(Group6Value7.Text))
        End If

        Group7Value2.Text = StrConv(Group7Value2.Text, vbNarrow)
        If Decimal.TryParse(Group7Value2.Text, Globalization.NumberStyles.Any, Nothing, Nothing) = False Then
            Group7Value2.Text = 0
            If fs = False Then fs = True : ff = Group7Value2
        Else
            Group7Value2.Text = String.Format("{0:###,###,###,##0}", CDec(Group7Value2.Text))
        End If
        Group7Value4.Text = StrConv(Group7Value4.Text, vbNarrow)
        If Decimal.TryParse(Group7Value4.Text, Globalization.NumberStyles.Any, Nothing, Nothing) = False Then
            Group7Value4.Text = 0
            If fs = False Then fs = True : ff = Group7Value4
        Else
            Group7Value4.Text = String.Format("{0:###,###,###,##0}", CDec(Group7Value4.Text))
        End If
        Group7Value5.Text = StrConv(Group7Value5.Text, vbNarrow)
        If Decimal.TryParse(Group7Value5.Text, Globalization.NumberStyles.Any, Nothing, Nothing) = False Then
            Group7Value5.Text = 0
            If fs = False Then fs = True : ff = Group7Value5
        Else
            Group7Value5.Text = String.Format("{0:###,###,###,##0}", CDec(Group7Value5.Text))
        End If
        ' Each column 3 box, such as Group7Value3, is subtracted in its row difference, added into
        ' AmountBox113 and compared with column 6 minus column 7 for the Group7Status2 mark.
        Group7Value3.Text = StrConv(Group7Value3.Text, vbNarrow)
        If Decimal.TryParse(Group7Value3.Text, Globalization.NumberStyles.Any, Nothing, Nothing) = False Then
            Group7Value3.Text = 0
            If fs = False Then fs = True : ff = Group7Value3
        Else
            Group7Value3.Text = String.Format("{0:###,###,###,##0}", CDec(Group7Value3.Text))
        End If
        Group7Value6.Text = StrConv(Group7Value6.Text, vbNarrow)
        If Decimal.TryParse(Group7Value6.Text, Globalization.NumberStyles.Any, Nothing, Nothing) = False Then
            Group7Value6.Text = 0
            If fs = False Then fs = True : ff = Group7Value6
        Else
            Group7Value6.Text = String.Format("{0:###,###,###,##0}", CDec(Group7Value6.Text))
        End If
        Group7Value7.Text = StrConv(Group7Value7.Text, vbNarrow)
        If Decimal.TryParse(Group7Value7.Text, Globalization.NumberStyles.Any, Nothing, Nothing) = False Then
            Group7Value7.Text = 0
            If fs = False Then fs = True : ff = Group7Value7
        Else
            Group7Value7.Text = String.Format("{0:###,###,###,##0}", CDec(Group7Value7.Text))
        End If

        Group8Value2.Text = StrConv(Group8Value2.Text, vbNarrow)
        If Decimal.TryParse(Group8Value2.Text, Globalization.NumberStyles.Any, Nothing, Nothing) = False Then
            Group8Value2.Text = 0
            If fs = False Then fs = True : ff = Group8Value2
        Else
            Group8Value2.Text = String.Format("{0:###,###,###,##0}", CDec(Group8Value2.Text))
        End If
        Group8Value4.Text = StrConv(Group8Value4.Text, vbNarrow)
        If Decimal.TryParse(Group8Value4.Text, Globalization.NumberStyles.Any, Nothing, Nothing) = False Then
            Group8Value4.Text = 0
            If fs = False Then fs = True : ff = Group8Value4
        Else
            Group8Value4.Text = String.Format("{0:###,###,###,##0}", CDec(Group8Value4.Text))
        End If
        Group8Value5.Text = StrConv(Group8Value5.Text, vbNarrow)
        If Decimal.TryParse(Group8Value5.Text, Globalization.NumberStyles.Any, Nothing, Nothing) = False Then
            Group8Value5.Text = 0
            If fs = False Then fs = True : ff = Group8Value5
        Else
            Group8Value5.Text = String.Format("{0:###,###,###,##0}", CDec(Group8Value5.Text))
        End If
        Group8Value3.Text = StrConv(Group8Value3.Text, vbNarrow)
        If Decimal.TryParse(Group8Value3.Text, Globalization.NumberStyles.Any, Nothing, Nothing) = False Then
            Group8Value3.Text = 0
            If fs = False Then fs = True : ff = Group8Value3
        Else
            Group8Value3.Text = String.Format("{0:###,###,###,##0}", CDec(Group8Value3.Text))
        End If
        Group8Value6.Text = StrConv(Group8Value6.Text, vbNarrow)
        If Decimal.TryParse(Group8Value6.Text, Globalization.NumberStyles.Any, Nothing, Nothing) = False Then
            Group8Value6.Text = 0
            If fs = False Then fs = True : ff = Group8Value6
        Else
            Group8Value6.Text = String.Format("{0:###,###,###,##0}", CDec(Group8Value6.Text))
        End If
        Group8Value7.Text = StrConv(Group8Value7.Text, vbNarrow)
        If Decimal.TryParse(Group8Value7.Text, Globalization.NumberStyles.Any, Nothing, Nothing) = False Then
            Group8Value7.Text = 0
            If fs = False Then fs = True : ff = Group8Value7
        Else
            Group8Value7.Text = String.Format("{0:###,###,###,##0}", CDec(Group8Value7.Text))
        End If

        ' AmountBox9x and AmountBox10x follow the same column numbering as the Group rows. The
        ' last digit 2 to 7 matches Value2 to Value7, and 1 is the derived difference.
        AmountBox92.Text = StrConv(AmountBox92.Text, vbNarrow)
        If Decimal.TryParse(AmountBox92.Text, Globalization.NumberStyles.Any, Nothing, Nothing) = False Then
            AmountBox92.Text = 0
            If fs = False Then fs = True : ff = AmountBox92
        Else
            AmountBox92.Text = String.Format("{0:###,###,###,##0}", CDec(AmountBox92.Text))
        End If
        AmountBox94.Text = StrConv(AmountBox94.Text, vbNarrow)
        If Decimal.TryParse(AmountBox94.Text, Globalization.NumberStyles.Any, Nothing, Nothing) = False Then
            AmountBox94.Text = 0
            If fs = False Then fs = True : ff = AmountBox94
        Else
            AmountBox94.Text = String.Format("{0:###,###,###,##0}", CDec(AmountBox94.Text))
        End If
        AmountBox95.Text = StrConv(AmountBox95.Text, vbNarrow)
        If Decimal.TryParse(AmountBox95.Text, Globalization.NumberStyles.Any, Nothing, Nothing) = False Then
            AmountBox95.Text = 0
            If fs = False Then fs = True : ff = AmountBox95
        Else
            AmountBox95.Text = String.Format("{0:###,###,###,##0}", CDec(AmountBox95.Text))
        End If
        AmountBox93.Text = StrConv(AmountBox93.Text, vbNarrow)
        If Decimal.TryParse(AmountBox93.Text, Globalization.NumberStyles.Any, Nothing, Nothing) = False Then
            AmountBox93.Text = 0
            If fs = False Then fs = True : ff = AmountBox93
        Else
            AmountBox93.Text = String.Format("{0:###,###,###,##0}", CDec(AmountBox93.Text))
        End If
        AmountBox96.Text = StrConv(AmountBox96.Text, vbNarrow)
        If Decimal.TryParse(AmountBox96.Text, Globalization.NumberStyles.Any, Nothing, Nothing) = False Then
            AmountBox96.Text = 0
            If fs = False Then fs = True : ff = AmountBox96
        Else
            AmountBox96.Text = String.Format("{0:###,###,###,##0}", CDec(AmountBox96.Text))
        End If
        AmountBox97.Text = StrConv(AmountBox97.Text, vbNarrow)
        If Decimal.TryParse(AmountBox97.Text, Globalization.NumberStyles.Any, Nothing, Nothing) = False Then
            AmountBox97.Text = 0
            If fs = False Then fs = True : ff = AmountBox97
        Else
            AmountBox97.Text = String.Format("{0:###,###,###,##0}", CDec(AmountBox97.Text))
        End If

        AmountBox102.Text = StrConv(AmountBox102.Text, vbNarrow)
        If Decimal.TryParse(AmountBox102.Text, Globalization.NumberStyles.Any, Nothing, Nothing) = False Then
            AmountBox102.Text = 0
            If fs = False Then fs = True : ff = AmountBox102
        Else
            AmountBox102.Text = String.Format("{0:###,###,###,##0}", CDec(AmountBox102.Text))
        End If
        AmountBox104.Text = StrConv(AmountBox104.Text, vbNarrow)
        If Decimal.TryParse(AmountBox104.Text, Globalization.NumberStyles.Any, Nothing, Nothing) = False Then
            AmountBox104.Text = 0
            If fs = False Then fs = True : ff = AmountBox104
        Else
            AmountBox104.Text = String.Format("{0:###,###,###,##0}", CDec(AmountBox104.Text))
        End If
        AmountBox105.Text = StrConv(AmountBox105.Text, vbNarrow)
        If Decimal.TryParse(AmountBox105.Text, Globalization.NumberStyles.Any, Nothing, Nothing) = False Then
            AmountBox105.Text = 0
            If fs = False Then fs = True : ff = AmountBox105
        Else
            AmountBox105.Text = String.Format("{0:###,###,###,##0}", CDec(AmountBox105.Text))
        End If
        AmountBox103.Text = StrConv(AmountBox103.Text, vbNarrow)
        If Decimal.TryParse(AmountBox103.Text, Globalization.NumberStyles.Any, Nothing, Nothing) = False Then
            AmountBox103.Text = 0
            If fs = False Then fs = True : ff = AmountBox103
        Else
            AmountBox103.Text = String.Format("{0:###,###,###,##0}", CDec(AmountBox103.Text))
        End If
        AmountBox106.Text = StrConv(AmountBox106.Text, vbNarrow)
        If Decimal.TryParse(AmountBox106.Text, Globalization.NumberStyles.Any, Nothing, Nothing) = False Then
            AmountBox106.Text = 0
            If fs = False Then fs = True : ff = AmountBox106
        Else
            AmountBox106.Text = String.Format("{0:###,###,###,##0}", CDec(AmountBox106.Text))
        End If
        AmountBox107.Text = StrConv(AmountBox107.Text, vbNarrow)
        If Decimal.TryParse(AmountBox107.Text, Globalization.NumberStyles.Any, Nothing, Nothing) = False Then
            AmountBox107.Text = 0
            If fs = False Then fs = True : ff = AmountBox107
        Else
            AmountBox107.Text = String.Format("{0:###,###,###,##0}", CDec(AmountBox107.Text))
        End If

        '現物給付外来-訪問看護療養費入力
        AmountBox122.Text = StrConv(AmountBox122.Text, vbNarrow)
        ' AmountBox122 to 127 and the Group13 and Group14 rows are not part of AmountBox111 to
        ' 117. They are added separately into the Group15 row when _division is 1.
        If Decimal.TryParse(AmountBox122.Text, Globalization.NumberStyles.Any, Nothing, Nothing) = False Then
            ' A zero written here also flows into AmountBox121 and into whichever Group15 or
            ' Group1 formula runs for column 2. AmountBox122 is added in one branch of the
            ' _division test and subtracted in the other.
            AmountBox122.Text = 0
            If fs = False Then fs = True : ff = AmountBox122
        Else
            AmountBox122.Text = String.Format("{0:###,###,###,##0}", CDec(AmountBox122.Text))
        End If
        AmountBox124.Text = StrConv(AmountBox124.Text, vbNarrow)
        If Decimal.TryParse(AmountBox124.Text, Globalization.NumberStyles.Any, Nothing, Nothing) = False Then
            AmountBox124.Text = 0
            If fs = False Then fs = True : ff = AmountBox124
        Else
            AmountBox124.Text = String.Format("{0:###,###,###,##0}", CDec(AmountBox124.Text))
        End If
        AmountBox125.Text = StrConv(AmountBox125.Text, vbNarrow)
        If Decimal.TryParse(AmountBox125.Text, Globalization.NumberStyles.Any, Nothing, Nothing) = False Then
            AmountBox125.Text = 0
            If fs = False Then fs = True : ff = AmountBox125
        Else
            AmountBox125.Text = String.Format("{0:###,###,###,##0}", CDec(AmountBox125.Text))
        End If
        AmountBox123.Text = StrConv(AmountBox123.Text, vbNarrow)
        If Decimal.TryParse(AmountBox123.Text, Globalization.NumberStyles.Any, Nothing, Nothing) = False Then
            AmountBox123.Text = 0
            If fs = False Then fs = True : ff = AmountBox123
        Else
            AmountBox123.Text = String.Format("{0:###,###,###,##0}", CDec(AmountBox123.Text))
        End If
        AmountBox126.Text = StrConv(AmountBox126.Text, vbNarrow)
        If Decimal.TryParse(AmountBox126.Text, Globalization.NumberStyles.Any, Nothing, Nothing) = False Then
            AmountBox126.Text = 0
            If fs = False Then fs = True : ff = AmountBox126
        Else
            AmountBox126.Text = String.Format("{0:###,###,###,##0}", CDec(AmountBox126.Text))
        End If
        AmountBox127.Text = StrConv(AmountBox127.Text, vbNarrow)
        If Decimal.TryParse(AmountBox127.Text, Globalization.NumberStyles.Any, Nothing, Nothing) = False Then
            AmountBox127.Text = 0
            If fs = False Then fs = True : ff = AmountBox127
        Else
            AmountBox127.Text = String.Format("{0:###,###,###,##0}", CDec(AmountBox127.Text))
        End If

        ' The Group13 and Group14 rows meet the rest of the form only in the _division branch.
        ' Each column is added into Group15 when _division is 1 and subtracted to give Group1
        ' otherwise.
        Group13Value2.Text = StrConv(Group13Value2.Text, vbNarrow)
        If Decimal.TryParse(Group13Value2.Text, Globalization.NumberStyles.Any, Nothing, Nothing) = False Then
            Group13Value2.Text = 0
            If fs = False Then fs = True : ff = Group13Value2
        Else
            Group13Value2.Text = String.Format("{0:###,###,###,##0}", CDec(Group13Value2.Text))
        End If
        Group13Value4.Text = StrConv(Group13Value4.Text, vbNarrow)
        If Decimal.TryParse(Group13Value4.Text, Globalization.NumberStyles.Any, Nothing, Nothing) = False Then
            Group13Value4.Text = 0
            If fs = False Then fs = True : ff = Group13Value4
        Else
            Group13Value4.Text = String.Format("{0:###,###,###,##0}", CDec(Group13Value4.Text))
        End If
        Group13Value5.Text = StrConv(Group13Value5.Text, vbNarrow)
        If Decimal.TryParse(Group13Value5.Text, Globalization.NumberStyles.Any, Nothing, Nothing) = False Then
            Group13Value5.Text = 0
            If fs = False Then fs = True : ff = Group13Value5
        Else
            Group13Value5.Text = String.Format("{0:###,###,###,##0}", CDec(Group13Value5.Text))
        End If
        Group13Value3.Text = StrConv(Group13Value3.Text, vbNarrow)
        If Decimal.TryParse(Group13Value3.Text, Globalization.NumberStyles.Any, Nothing, Nothing) = False Then
            Group13Value3.Text = 0
            If fs = False Then fs = True : ff = Group13Value3
        Else
            Group13Value3.Text = String.Format("{0:###,###,###,##0}", CDec(Group13Value3.Text))
        End If
        Group13Value6.Text = StrConv(Group13Value6.Text, vbNarrow)
        If Decimal.TryParse(Group13Value6.Text, Globalization.NumberStyles.Any, Nothing, Nothing) = False Then
            Group13Value6.Text = 0
            If fs = False Then fs = True : ff = Group13Value6
        Else
            Group13Value6.Text = String.Format("{0:###,###,###,##0}", CDec(Group13Value6.Text))
        End If
        Group13Value7.Text = StrConv(Group13Value7.Text, vbNarrow)
        If Decimal.TryParse(Group13Value7.Text, Globalization.NumberStyles.Any, Nothing, Nothing) = False Then
            Group13Value7.Text = 0
            If fs = False Then fs = True : ff = Group13Value7
        Else
            Group13Value7.Text = String.Format("{0:###,###,###,##0}", CDec(Group13Value7.Text))
        End If

        Group14Value2.Text = StrConv(Group14Value2.Text, vbNarrow)
        If Decimal.TryParse(Group14Value2.Text, Globalization.NumberStyles.Any, Nothing, Nothing) = False Then
            Group14Value2.Text = 0
            If fs = False Then fs = True : ff = Group14Value2
        Else
            Group14Value2.Text = String.Format("{0:###,###,###,##0}", CDec(Group14Value2.Text))
        End If
        Group14Value4.Text = StrConv(Group14Value4.Text, vbNarrow)
        If Decimal.TryParse(Group14Value4.Text, Globalization.NumberStyles.Any, Nothing, Nothing) = False Then
            Group14Value4.Text = 0
            If fs = False Then fs = True : ff = Group14Value4
        Else
            Group14Value4.Text = String.Format("{0:###,###,###,##0}", CDec(Group14Value4.Text))
        End If
        Group14Value5.Text = StrConv(Group14Value5.Text, vbNarrow)
        If Decimal.TryParse(Group14Value5.Text, Globalization.NumberStyles.Any, Nothing, Nothing) = False Then
            Group14Value5.Text = 0
            If fs = False Then fs = True : ff = Group14Value5
        Else
            Group14Value5.Text = String.Format("{0:###,###,###,##0}", CDec(Group14Value5.Text))
        End If
        Group14Value3.Text = StrConv(Group14Value3.Text, vbNarrow)
        If Decimal.TryParse(Group14Value3.Text, Globalization.NumberStyles.Any, Nothing, Nothing) = False Then
            Group14Value3.Text = 0
            If fs = False Then fs = True : ff = Group14Value3
        Else
            Group14Value3.Text = String.Format("{0:###,###,###,##0}", CDec(Group14Value3.Text))
        End If
        Group14Value6.Text = StrConv(Group14Value6.Text, vbNarrow)
        If Decimal.TryParse(Group14Value6.Text, Globalization.NumberStyles.Any, Nothing, Nothing) = False Then
            Group14Value6.Text = 0
            If fs = False Then fs = True : ff = Group14Value6
        Else
            Group14Value6.Text = String.Format("{0:###,###,###,##0}", CDec(Group14Value6.Text))
        End If
        Group14Value7.Text = StrConv(Group14Value7.Text, vbNarrow)
        If Decimal.TryParse(Group14Value7.Text, Globalization.NumberStyles.Any, Nothing, Nothing) = False Then
            Group14Value7.Text = 0
            If fs = False Then fs = True : ff = Group14Value7
        Else
            Group14Value7.Text = String.Format("{0:###,###,###,##0}", CDec(Group14Value7.Text))
        End If

        '高額療養費支給額
        Group15Value2.Text = StrConv(Group15Value2.Text, vbNarrow)
        ' The Group15 boxes are validated like the others, so a non-numeric entry here still sets
        ' the flag and takes focus. When _division is 1, Value2 to Value7 of this row are then
        ' overwritten by computed sums.
        If Decimal.TryParse(Group15Value2.Text, Globalization.NumberStyles.Any, Nothing, Nothing) = False Then
            ' When _division is 1, this 0 is later overwritten by the computed sum. The box can
            ' then show a valid figure while fs is still True, so the message still appears and
            ' focus may land on a box whose rejected entry has vanished.
            Group15Value2.Text = 0
            If fs = False Then fs = True : ff = Group15Value2
        Else
            Group15Value2.Text = String.Format("{0:###,###,###,##0}", CDec(Group15Value2.Text))
        End If
        Group15Value4.Text = StrConv(Group15Value4.Text, vbNarrow)
        If Decimal.TryParse(Group15Value4.Text, Globalization.NumberStyles.Any, Nothing, Nothing) = False Then
            Group15Value4.Text = 0
            If fs = False Then fs = True : ff = Group15Value4
        Else
            Group15Value4.Text = String.Format("{0:###,###,###,##0}", CDec(Group15Value4.Text))
        End If
        Group15Value5.Text = StrConv(Group15Value5.Text, vbNarrow)
        If Decimal.TryParse(Group15Value5.Text, Globalization.NumberStyles.Any, Nothing, Nothing) = False Then
            Group15Value5.Text = 0
            If fs = False Then fs = True : ff = Group15Value5
        Else
            Group15Value5.Text = String.Format("{0:###,###,###,##0}", CDec(Group15Value5.Text))
        End If
        Group15Value3.Text = StrConv(Group15Value3.Text, vbNarrow)
        If Decimal.TryParse(Group15Value3.Text, Globalization.NumberStyles.Any, Nothing, Nothing) = False Then
            Group15Value3.Text = 0
            If fs = False Then fs = True : ff = Group15Value3
        Else
            Group15Value3.Text = String.Format("{0:###,###,###,##0}", CDec(Group15Value3.Text))
        End If
        Group15Value6.Text = StrConv(Group15Value6.Text, vbNarrow)
        If Decimal.TryParse(Group15Value6.Text, Globalization.NumberStyles.Any, Nothing, Nothing) = False Then
            Group15Value6.Text = 0
            If fs = False Then fs = True : ff = Group15Value6
        Else
            Group15Value6.Text = String.Format("{0:###,###,###,##0}", CDec(Group15Value6.Text))
        End If
        ' When _division is not 1, the Group15 entries stay as typed, after narrowing and
        ' formatting, and drive the Group1 row. A Group15 box reset to 0 makes its Group1 value
        ' the negative sum of the other parts. For example, Group14Value7 10,000, Group13Value7 0,
        ' AmountBox127 5,000 and AmountBox117 60,000 give Group1Value7 "-75,000".
        Group15Value7.Text = StrConv(Group15Value7.Text, vbNarrow)
        If Decimal.TryParse(Group15Value7.Text, Globalization.NumberStyles.Any, Nothing, Nothing) = False Then
            Group15Value7.Text = 0
            If fs = False Then fs = True : ff = Group15Value7
        Else
            Group15Value7.Text = String.Format("{0:###,###,###,##0}", CDec(Group15Value7.Text))
        End If

        '限度額適用認定証提示により支給額を計算する額
        Group2Value1.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Group2Value2.Text) - Decimal.Parse(Group2Value3.Text))
        ' Each row's column 1 is column 2 minus column 3 and is never read from user input. For
        ' example, 80,000 in Value2 and 30,000 in Value3 give "50,000". If Value3 is larger, the
        ' result is negative, such as "-5,000".
        Group3Value1.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Group3Value2.Text) - Decimal.Parse(Group3Value3.Text))
        ' Decimal.Parse without a style or provider uses the default number style and the current
        ' culture. That accepts the grouped, possibly signed text written above, such as "-5,000",
        ' and throws a FormatException on text carrying a currency sign or exponent. This is why
        ' every operand here must have gone through the formatting step first.
        Group4Value1.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Group4Value2.Text) - Decimal.Parse(Group4Value3.Text))
        ' A column 3 that was reset to 0 makes column 1 equal column 2. For example, 60,000 in
        ' Group5Value2 with Group5Value3 reset gives Group5Value1 "60,000".
        Group5Value1.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Group5Value2.Text) - Decimal.Parse(Group5Value3.Text))
        Group6Value1.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Group6Value2.Text) - Decimal.Parse(Group6Value3.Text))
        Group7Value1.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Group7Value2.Text) - Decimal.Parse(Group7Value3.Text))
        Group8Value1.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Group8Value2.Text) - Decimal.Parse(Group8Value3.Text))
        ' These two lines depend on AmountBox92/93 and 102/103 having been normalized above. This
        ' file never reads AmountBox91 and 101 as input, only as results.
        AmountBox91.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(AmountBox92.Text) - Decimal.Parse(AmountBox93.Text))
        ' After formatting, both operands are whole numbers, so the difference is exact and the
        ' pattern only adds grouping. Equal figures such as 45,000 and 45,000 give "0", because
        ' the last placeholder always writes a digit.
        AmountBox101.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(AmountBox102.Text) - Decimal.Parse(AmountBox103.Text))
        '計
        AmountBox111.Text = String.Format("{0:###,###,###,##0}", _
            Decimal.Parse(Group2Value1.Text) + Decimal.Parse(Group3Value1.Text) + _
            Decimal.Parse(Group4Value1.Text) + Decimal.Parse(Group5Value1.Text) + _
            Decimal.Parse(Group6Value1.Text) + Decimal.Parse(Group7Value1.Text) + _
            Decimal.Parse(Group8Value1.Text) + Decimal.Parse(AmountBox91.Text) + Decimal.Parse(AmountBox101.Text))
        ' The column totals must be computed before the _division branch, because both sides of
        ' that branch read AmountBox112 to 117. AmountBox111 sums the nine row differences. Since
        ' each difference is column 2 minus column 3, it equals AmountBox112 minus AmountBox113.
        ' For example, totals of 500,000 and 200,000 give 300,000.
        AmountBox112.Text = String.Format("{0:###,###,###,##0}", _
            Decimal.Parse(Group2Value2.Text) + Decimal.Parse(Group3Value2.Text) + _
            Decimal.Parse(Group4Value2.Text) + Decimal.Parse(Group5Value2.Text) + _
            Decimal.Parse(Group6Value2.Text) + Decimal.Parse(Group7Value2.Text) + _
            Decimal.Parse(Group8Value2.Text) + Decimal.Parse(AmountBox92.Text) + Decimal.Parse(AmountBox102.Text))
        ' The column 3 total adds the same nine rows in the same order as AmountBox112. For
        ' example, Group2Value3 30,000, Group3Value3 20,000 and zero in the other seven rows give
        ' "50,000".
        AmountBox113.Text = String.Format("{0:###,###,###,##0}", _
            Decimal.Parse(Group2Value3.Text) + Decimal.Parse(Group3Value3.Text) + _
            Decimal.Parse(Group4Value3.Text) + Decimal.Parse(Group5Value3.Text) + _
            Decimal.Parse(Group6Value3.Text) + Decimal.Parse(Group7Value3.Text) + _
            Decimal.Parse(Group8Value3.Text) + Decimal.Parse(AmountBox93.Text) + Decimal.Parse(AmountBox103.Text))
        ' Nine values that each passed TryParse can still add up to more than Decimal.MaxValue.
        ' The addition then throws an OverflowException, and nothing in this method catches it, so
        ' the method ends with the exception instead of a result.
        AmountBox114.Text = String.Format("{0:###,###,###,##0}", _
            Decimal.Parse(Group2Value4.Text) + Decimal.Parse(Group3Value4.Text) + _
            Decimal.Parse(Group4Value4.Text) + Decimal.Parse(Group5Value4.Text) + _
            Decimal.Parse(Group6Value4.Text) + Decimal.Parse(Group7Value4.Text) + _
            Decimal.Parse(Group8Value4.Text) + Decimal.Parse(AmountBox94.Text) + Decimal.Parse(AmountBox104.Text))
        AmountBox115.Text = String.Format("{0:###,###,###,##0}", _
            Decimal.Parse(Group2Value5.Text) + Decimal.Parse(Group3Value5.Text) + _
            Decimal.Parse(Group4Value5.Text) + Decimal.Parse(Group5Value5.Text) + _
            Decimal.Parse(Group6Value5.Text) + Decimal.Parse(Group7Value5.Text) + _
            Decimal.Parse(Group8Value5.Text) + Decimal.Parse(AmountBox95.Text) + Decimal.Parse(AmountBox105.Text))
        AmountBox116.Text = String.Format("{0:###,###,###,##0}", _
            Decimal.Parse(Group2Value6.Text) + Decimal.Parse(Group3Value6.Text) + _
            Decimal.Parse(Group4Value6.Text) + Decimal.Parse(Group5Value6.Text) + _
            Decimal.Parse(Group6Value6.Text) + Decimal.Parse(Group7Value6.Text) + _
            Decimal.Parse(Group8Value6.Text) + Decimal.Parse(AmountBox96.Text) + Decimal.Parse(AmountBox106.Text))
        ' AmountBox112 to 117 are read back with Decimal.Parse by CheckLabel21 and 22 and by the
        ' Group15 or Group1 formulas. Their formatted text, not the raw sums, is what those lines
        ' see.
        AmountBox117.Text = String.Format("{0:###,###,###,##0}", _
            Decimal.Parse(Group2Value7.Text) + Decimal.Parse(Group3Value7.Text) + _
            Decimal.Parse(Group4Value7.Text) + Decimal.Parse(Group5Value7.Text) + _
            Decimal.Parse(Group6Value7.Text) + Decimal.Parse(Group7Value7.Text) + _
            Decimal.Parse(Group8Value7.Text) + Decimal.Parse(AmountBox97.Text) + Decimal.Parse(AmountBox107.Text))

        '入院外来療養費
        AmountBox121.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(AmountBox122.Text) - Decimal.Parse(AmountBox123.Text))
        ' Group13Value1 and Group14Value1 are derived the same way as the rows above, but they do
        ' not go into AmountBox111. Their columns 2 to 7 reach the Group15 row only through the
        ' _division branch.
        Group13Value1.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Group13Value2.Text) - Decimal.Parse(Group13Value3.Text))
        ' Group14Value1, like Group13Value1 and AmountBox121, is only written for display. Nothing
        ' later in this method reads it back.
        Group14Value1.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Group14Value2.Text) - Decimal.Parse(Group14Value3.Text))

        '他県に所在する医療機関へ受診された場合（自分）
        If _division = 1 Then
            ' When _division is 1, the Group15 row is built up from its parts: Group1, the row
            ' totals, AmountBox12x, Group13 and Group14, column by column. Group1Value2 to Value7
            ' are not normalized in this method, so they must already hold text that Decimal.Parse
            ' accepts. For example, Group1 100,000 plus totals 300,000, AmountBox122 20,000,
            ' Group13 0 and Group14 10,000 give "430,000".
            Group15Value2.Text = String.Format("{0:###,###,###,##0}", _
                Decimal.Parse(Group1Value2.Text) + Decimal.Parse(AmountBox112.Text) + Decimal.Parse(AmountBox122.Text) + Decimal.Parse(Group13Value2.Text) + Decimal.Parse(Group14Value2.Text))
            ' Column 3 of Group15 adds each source's column 3. For example, Group1Value3 50,000,
            ' AmountBox113 200,000, AmountBox123 10,000 and zero in Group13 and Group14 give
            ' "260,000". That sum is then subtracted from Group15Value2 to give Group15Value1.
            Group15Value3.Text = String.Format("{0:###,###,###,##0}", _
                Decimal.Parse(Group1Value3.Text) + Decimal.Parse(AmountBox113.Text) + Decimal.Parse(AmountBox123.Text) + Decimal.Parse(Group13Value3.Text) + Decimal.Parse(Group14Value3.Text))
            ' Columns 4 to 7 are summed independently of columns 2 and 3. Only the Group15Status
            ' marks show whether the sums still satisfy column 2 = column 4 − column 5 and column
            ' 3 = column 6 − column 7.
            Group15Value4.Text = String.Format("{0:###,###,###,##0}", _
                Decimal.Parse(Group1Value4.Text) + Decimal.Parse(AmountBox114.Text) + Decimal.Parse(AmountBox124.Text) + Decimal.Parse(Group13Value4.Text) + Decimal.Parse(Group14Value4.Text))
            Group15Value5.Text = String.Format("{0:###,###,###,##0}", _
                Decimal.Parse(Group1Value5.Text) + Decimal.Parse(AmountBox115.Text) + Decimal.Parse(AmountBox125.Text) + Decimal.Parse(Group13Value5.Text) + Decimal.Parse(Group14Value5.Text))
            Group15Value6.Text = String.Format("{0:###,###,###,##0}", _
                Decimal.Parse(Group1Value6.Text) + Decimal.Parse(AmountBox116.Text) + Decimal.Parse(AmountBox126.Text) + Decimal.Parse(Group13Value6.Text) + Decimal.Parse(Group14Value6.Text))
            ' Every operand except the Group1 text is already a whole number. If a Group1 box
            ' holds a fraction, the sum carries it and the format pattern rounds it to a whole
            ' number.
            Group15Value7.Text = String.Format("{0:###,###,###,##0}", _
                Decimal.Parse(Group1Value7.Text) + Decimal.Parse(AmountBox117.Text) + Decimal.Parse(AmountBox127.Text) + Decimal.Parse(Group13Value7.Text) + Decimal.Parse(Group14Value7.Text))
        Else
            '自己負担額等計（世帯単位）
            Group1Value2.Text = String.Format("{0:###,###,###,##0}", _
                Decimal.Parse(Group15Value2.Text) - Decimal.Parse(Group14Value2.Text) - Decimal.Parse(Group13Value2.Text) - Decimal.Parse(AmountBox122.Text) - Decimal.Parse(AmountBox112.Text))
            ' This is the inverse of the sum in the other branch: Group1 is what remains of
            ' Group15 after the same four parts are removed. With the numbers above, 430,000 −
            ' 10,000 − 0 − 20,000 − 300,000 gives 100,000. Group1 can become negative if the parts
            ' exceed the Group15 entry.
            Group1Value3.Text = String.Format("{0:###,###,###,##0}", _
                Decimal.Parse(Group15Value3.Text) - Decimal.Parse(Group14Value3.Text) - Decimal.Parse(Group13Value3.Text) - Decimal.Parse(AmountBox123.Text) - Decimal.Parse(AmountBox113.Text))
            ' In this branch every Group1 box is overwritten whatever it held, so only Group15 and
            ' its parts decide the Group1 row. For example, Group15Value4 150,000, Group14Value4
            ' 0, Group13Value4 0, AmountBox124 20,000 and AmountBox114 100,000 give Group1Value4
            ' "30,000".
            Group1Value4.Text = String.Format("{0:###,###,###,##0}", _
                Decimal.Parse(Group15Value4.Text) - Decimal.Parse(Group14Value4.Text) - Decimal.Parse(Group13Value4.Text) - Decimal.Parse(AmountBox124.Text) - Decimal.Parse(AmountBox114.Text))
            Group1Value5.Text = String.Format("{0:###,###,###,##0}", _
                Decimal.Parse(Group15Value5.Text) - Decimal.Parse(Group14Value5.Text) - Decimal.Parse(Group13Value5.Text) - Decimal.Parse(AmountBox125.Text) - Decimal.Parse(AmountBox115.Text))
            Group1Value6.Text = String.Format("{0:###,###,###,##0}", _
                Decimal.Parse(Group15Value6.Text) - Decimal.Parse(Group14Value6.Text) - Decimal.Parse(Group13Value6.Text) - Decimal.Parse(AmountBox126.Text) - Decimal.Parse(AmountBox116.Text))
            ' Whichever branch ran, each of columns 2 to 7 now satisfies Group15 = Group1 + the
            ' AmountBox11x total + AmountBox12x + Group13 + Group14 for whole-number values. The
            ' column 1 lines and the marks below are computed on that basis.
            Group1Value7.Text = String.Format("{0:###,###,###,##0}", _
                Decimal.Parse(Group15Value7.Text) - Decimal.Parse(Group14Value7.Text) - Decimal.Parse(Group13Value7.Text) - Decimal.Parse(AmountBox127.Text) - Decimal.Parse(AmountBox117.Text))
        End If

        '限度額適用認定証提示により支給額を計算する額_合計
        Group15Value1.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Group15Value2.Text) - Decimal.Parse(Group15Value3.Text))
        '現物給付外来-訪問看護療養費_合計
        Group1Value1.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Group1Value2.Text) - Decimal.Parse(Group1Value3.Text))


        '保険者出力用備考欄　エラーチェック
        '世帯合算 新No1と区分、No4,5
        CheckBoxOne.Text = If((Decimal.Parse(Group1Value2.Text) - _
            (Decimal.Parse(Group1Value4.Text) - Decimal.Parse(Group1Value5.Text))) <> Decimal.Zero, "×", "")
        ' A row gets "×" when column 2 is not equal to column 4 minus column 5, and when column 3
        ' is not equal to column 6 minus column 7. For example, with 100,000 in column 4 and
        ' 20,000 in column 5, a column 2 of 80,000 leaves the mark blank, while 70,000 shows "×".
        ' An empty string clears any earlier mark on each run.
        CheckBoxTwo.Text = If((Decimal.Parse(Group1Value3.Text) - _
            (Decimal.Parse(Group1Value6.Text) - Decimal.Parse(Group1Value7.Text))) <> Decimal.Zero, "×", "")

        '合算は自己負担額等以外=0。 
        CheckBoxThree.Text = If((Decimal.Parse(Group2Value2.Text) - _
            (Decimal.Parse(Group2Value4.Text) - Decimal.Parse(Group2Value5.Text))) <> Decimal.Zero, "×", "")
        ' These comparisons run on the values after normalization, so a box that was replaced by
        ' zero is compared as 0. That can add "×" marks next to the box that actually caused the
        ' message.
        CheckBoxFour.Text = If((Decimal.Parse(Group2Value3.Text) - _
            (Decimal.Parse(Group2Value6.Text) - Decimal.Parse(Group2Value7.Text))) <> Decimal.Zero, "×", "")
        ' The marks come in pairs, one pair per row. The first of each pair tests column 2 against
        ' column 4 minus column 5, and the second tests column 3 against column 6 minus column 7.
        ' The names change from CheckBoxOne to Six for Group1 to Group3, to GroupNStatus1 and 2
        ' for Group4 to Group7 and for Group13 to Group15, and to CheckLabel15 to 24 for the
        ' Group8, AmountBox and total rows.
        CheckBoxFive.Text = If((Decimal.Parse(Group3Value2.Text) - _
            (Decimal.Parse(Group3Value4.Text) - Decimal.Parse(Group3Value5.Text))) <> Decimal.Zero, "×", "")
        CheckBoxSix.Text = If((Decimal.Parse(Group3Value3.Text) - _
            (Decimal.Parse(Group3Value6.Text) - Decimal.Parse(Group3Value7.Text))) <> Decimal.Zero, "×", "")
        ' The comparison is exact, so a difference of 1 already shows "×". Rounding in the
        ' formatting step can cause this. For example, 100,000.4 and 20,000 in columns 4 and 5
        ' become 100,000 and 20,000, while 80,000.6 in column 2 becomes 80,001, so the mark is
        ' set.
        Group4Status1.Text = If((Decimal.Parse(Group4Value2.Text) - _
            (Decimal.Parse(Group4Value4.Text) - Decimal.Parse(Group4Value5.Text))) <> Decimal.Zero, "×", "")
        Group4Status2.Text = If((Decimal.Parse(Group4Value3.Text) - _
            (Decimal.Parse(Group4Value6.Text) - Decimal.Parse(Group4Value7.Text))) <> Decimal.Zero, "×", "")
        ' A reset box usually trips its own row's mark. For example, with 100,000 and 20,000 in
        ' columns 4 and 5 and column 2 reset to 0, the test is 0 − 80,000, which is not zero, so
        ' "×" appears.
        Group5Status1.Text = If((Decimal.Parse(Group5Value2.Text) - _
            (Decimal.Parse(Group5Value4.Text) - Decimal.Parse(Group5Value5.Text))) <> Decimal.Zero, "×", "")
        Group5Status2.Text = If((Decimal.Parse(Group5Value3.Text) - _
            (Decimal.Parse(Group5Value6.Text) - Decimal.Parse(Group5Value7.Text))) <> Decimal.Zero, "×", "")
        Group6Status1.Text = If((Decimal.Parse(Group6Value2.Text) - _
            (Decimal.Parse(Group6Value4.Text) - Decimal.Parse(Group6Value5.Text))) <> Decimal.Zero, "×", "")
        Group6Status2.Text = If((Decimal.Parse(Group6Value3.Text) - _
            (Decimal.Parse(Group6Value6.Text) - Decimal.Parse(Group6Value7.Text))) <> Decimal.Zero, "×", "")
        Group7Status1.Text = If((Decimal.Parse(Group7Value2.Text) - _
            (Decimal.Parse(Group7Value4.Text) - Decimal.Parse(Group7Value5.Text))) <> Decimal.Zero, "×", "")
        Group7Status2.Text = If((Decimal.Parse(Group7Value3.Text) - _
            (Decimal.Parse(Group7Value6.Text) - Decimal.Parse(Group7Value7.Text))) <> Decimal.Zero, "×", "")
        CheckLabel15.Text = If((Decimal.Parse(Group8Value2.Text) - _
            (Decimal.Parse(Group8Value4.Text) - Decimal.Parse(Group8Value5.Text))) <> Decimal.Zero, "×", "")
        CheckLabel16.Text = If((Decimal.Parse(Group8Value3.Text) - _
            (Decimal.Parse(Group8Value6.Text) - Decimal.Parse(Group8Value7.Text))) <> Decimal.Zero, "×", "")
        CheckLabel17.Text = If((Decimal.Parse(AmountBox92.Text) - _
            (Decimal.Parse(AmountBox94.Text) - Decimal.Parse(AmountBox95.Text))) <> Decimal.Zero, "×", "")
        CheckLabel18.Text = If((Decimal.Parse(AmountBox93.Text) - _
            (Decimal.Parse(AmountBox96.Text) - Decimal.Parse(AmountBox97.Text))) <> Decimal.Zero, "×", "")
        CheckLabel19.Text = If((Decimal.Parse(AmountBox102.Text) - _
            (Decimal.Parse(AmountBox104.Text) - Decimal.Parse(AmountBox105.Text))) <> Decimal.Zero, "×", "")
        CheckLabel20.Text = If((Decimal.Parse(AmountBox103.Text) - _
            (Decimal.Parse(AmountBox106.Text) - Decimal.Parse(AmountBox107.Text))) <> Decimal.Zero, "×", "")

        ' This checks the totals by the same rule as each row. Because the totals are sums, row
        ' errors of opposite sign can cancel. For example, one row 1,000 too high and another
        ' 1,000 too low leave this mark blank while both rows show "×".
        CheckLabel21.Text = If((Decimal.Parse(AmountBox112.Text) - _
            (Decimal.Parse(AmountBox114.Text) - Decimal.Parse(AmountBox115.Text))) <> Decimal.Zero, "×", "")
        ' The totals are sums of the same values, so if all nine column 3 checks above pass, this
        ' one passes as well. The converse does not hold.
        CheckLabel22.Text = If((Decimal.Parse(AmountBox113.Text) - _
            (Decimal.Parse(AmountBox116.Text) - Decimal.Parse(AmountBox117.Text))) <> Decimal.Zero, "×", "")
        ' AmountBox122 to 127 form one row, tested here for column 2 and by CheckLabel24 for
        ' column 3. AmountBox121 takes part in neither test.
        CheckLabel23.Text = If((Decimal.Parse(AmountBox122.Text) - _
            (Decimal.Parse(AmountBox124.Text) - Decimal.Parse(AmountBox125.Text))) <> Decimal.Zero, "×", "")
        CheckLabel24.Text = If((Decimal.Parse(AmountBox123.Text) - _
            (Decimal.Parse(AmountBox126.Text) - Decimal.Parse(AmountBox127.Text))) <> Decimal.Zero, "×", "")
        ' Group13 and Group14 have their own marks even though they are not part of the totals. A
        ' mismatch in them shows here and can also carry into the Group15 marks through the sums
        ' or differences above.
        Group13Status1.Text = If((Decimal.Parse(Group13Value2.Text) - _
            (Decimal.Parse(Group13Value4.Text) - Decimal.Parse(Group13Value5.Text))) <> Decimal.Zero, "×", "")
        Group13Status2.Text = If((Decimal.Parse(Group13Value3.Text) - _
            (Decimal.Parse(Group13Value6.Text) - Decimal.Parse(Group13Value7.Text))) <> Decimal.Zero, "×", "")
        Group14Status1.Text = If((Decimal.Parse(Group14Value2.Text) - _
            (Decimal.Parse(Group14Value4.Text) - Decimal.Parse(Group14Value5.Text))) <> Decimal.Zero, "×", "")
        Group14Status2.Text = If((Decimal.Parse(Group14Value3.Text) - _
            (Decimal.Parse(Group14Value6.Text) - Decimal.Parse(Group14Value7.Text))) <> Decimal.Zero, "×", "")
        ' When _division is 1, the Group15 values checked here are the sums computed above, so
        ' this mark reflects how the component rows agree, not what the user typed into Group15.
        Group15Status1.Text = If((Decimal.Parse(Group15Value2.Text) - _
            (Decimal.Parse(Group15Value4.Text) - Decimal.Parse(Group15Value5.Text))) <> Decimal.Zero, "×", "")
        ' The rule is linear, so when _division is 1 the Group15 column 3 test passes whenever the
        ' Group1, AmountBox11x total, AmountBox12x, Group13 and Group14 column 3 tests all pass. A
        ' "×" here then means at least one of CheckBoxTwo, CheckLabel22, CheckLabel24,
        ' Group13Status2 or Group14Status2 also shows "×".
        Group15Status2.Text = If((Decimal.Parse(Group15Value3.Text) - _
            (Decimal.Parse(Group15Value6.Text) - Decimal.Parse(Group15Value7.Text))) <> Decimal.Zero, "×", "")

        ' The result depends only on whether some entry had to be replaced by zero. Mismatch marks
        ' alone still return True, and all derived boxes are recalculated in either case.
        If fs = True Then
            ' The message is shown once however many boxes were reset, and it does not say how
            ' many or which. By this point every derived box and mark has already been updated.
            ShowMessageBox("データチェック", "入力内容を確認して下さい。")
            ' ff is always set whenever fs is True, because both are assigned in the same
            ' statement.
            ff.Focus()
            ' Assigning to the function name sets the return value. Execution continues to End
            ' Function, and no other value is assigned after this.
            Gamen_Check = False
        Else
            ' True means only that every checked box parsed as a number. Any number of "×" marks
            ' may still be set, and the caller gets no signal about them from this result.
            Gamen_Check = True
        End If
    End Function
End Class
