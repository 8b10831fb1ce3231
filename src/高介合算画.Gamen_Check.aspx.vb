Partial Public Class 高介合算画
    Inherits System.Web.UI.Page

    '******************************************************************************
    '機能：入力チェック処理
    '
    '返り： True  = 正常
    '    ： False = 異常
    '
    '機能説明：
    '
    '備考：
    '******************************************************************************
    Private Function Gamen_Check() As Boolean

        ' Set by the first box that fails the numeric test and never cleared afterwards, so later
        ' valid boxes cannot undo it. It alone decides whether the method returns False.
        Dim bFocusFlg As Boolean = False
        ' The first box that failed, in the order the boxes are checked below. It receives focus
        ' when the method returns False, and it stays Nothing only while bFocusFlg is False.
        Dim fCtl As TextBox = Nothing

        'Block2Input2(合算 課税_給与の収入金額)
        Block2Input2.Text = StrConv(Block2Input2.Text, vbNarrow)

        ' The text has already been narrowed, so full-width digits typed with a Japanese input
        ' method pass this test. An empty box is not numeric, so a blank entry is treated as an
        ' error like any other non-numeric entry.
        If IsNumeric(Block2Input2.Text) = False Then
            ' The entry is replaced by 0, which becomes the text "0" by implicit conversion. This
            ' lets every Decimal.Parse call further down read the box. The typed text is lost, and
            ' the user sees 0 in its place.
            Block2Input2.Text = 0

            ' Only the first failing box is kept for focus. Later failures are still set to 0 but
            ' do not move the focus.
            If bFocusFlg = False Then
                ' Neither local is read until the end of the method, so this first failure does
                ' not stop the checks. Every later box is still narrowed, tested and rewritten.
                bFocusFlg = True
                ' Block2Input2 is tested first, so when it fails it always ends up with the focus,
                ' however many boxes fail after it.
                fCtl = Block2Input2
            End If
        Else
            ' Rewrites the box as a whole number with group separators, for example 1234567
            ' becomes 1,234,567, -500 stays -500 and 0 stays 0. The pattern has no decimal places,
            ' so a fraction does not survive in the text. Every later step re-reads this text, so
            ' the fraction is gone from all totals as well. Decimal.Parse accepts the group
            ' separators under the same culture, which lets the sums below read these boxes back.
            Block2Input2.Text = String.Format("{0:###,###,###,##0}", CDec(Block2Input2.Text))
        End If

        'Block2Input4(合算 課税_給与の給与所得)
        Block2Input4.Text = StrConv(Block2Input4.Text, vbNarrow)

        ' Every remaining box repeats the same narrow, test, then zero-or-format steps. Within
        ' each block the order is Input2, Input4, Input5, Input3, Input6, Input7. That order,
        ' taken block by block, decides which box gets focus when several fail.
        If IsNumeric(Block2Input4.Text) = False Then
            ' With this box at 0, Block11Input4 becomes the sum of the other eight Input4 boxes.
            ' Block2Check1 then compares Block2Input2 with 0 − Block2Input5, for example 300,000
            ' against −50,000, which sets the mark.
            Block2Input4.Text = 0

            ' At this point the test is False only when Block2Input2 has already failed, so
            ' Block2Input4 becomes the focus target only when it is the first bad box.
            If bFocusFlg = False Then
                bFocusFlg = True
                fCtl = Block2Input4
            End If
        Else
            ' CDec reads the narrowed text and the pattern rounds it to a whole number, for
            ' example 1234567.6 gives "1,234,568". Text left in that form by an earlier pass
            ' passes IsNumeric again and comes out unchanged.
            Block2Input4.Text = String.Format("{0:###,###,###,##0}", CDec(Block2Input4.Text))
        End If

        'Block2Input5(合算 課税_給与の社会保険料等)
        Block2Input5.Text = StrConv(Block2Input5.Text, vbNarrow)

        ' Block2Input5 is the subtracted term in Block2Check1 and one of the nine addends of
        ' Block11Input5, so its text has to be settled here before those Decimal.Parse calls read
        ' it.
        If IsNumeric(Block2Input5.Text) = False Then
            Block2Input5.Text = 0

            If bFocusFlg = False Then
                bFocusFlg = True
                ' fCtl changes only while bFocusFlg is still False, so a later failing box can
                ' never take the focus away from an earlier one.
                fCtl = Block2Input5
            End If
        Else
            ' A negative entry keeps its sign through the pattern, for example −50000 becomes
            ' "-50,000", and Decimal.Parse reads that text back as −50,000 further down.
            Block2Input5.Text = String.Format("{0:###,###,###,##0}", CDec(Block2Input5.Text))
        End If

        'Block2Input3(合算 課税_給与の専従者給与（控除額）)
        Block2Input3.Text = StrConv(Block2Input3.Text, vbNarrow)

        ' Block2Input3 is used twice below. It is subtracted from Block2Input2 to give
        ' Block2Input1, and it is the left side of the Block2Check2 comparison.
        If IsNumeric(Block2Input3.Text) = False Then
            ' A bad entry here leaves Block2Input1 equal to Block2Input2 alone, for example
            ' 3,000,000 − 0 = 3,000,000, and adds nothing to Block11Input3.
            Block2Input3.Text = 0

            If bFocusFlg = False Then
                bFocusFlg = True
                fCtl = Block2Input3
            End If
        Else
            ' Block2Input1 and Block11Input3 are computed from this rounded text, not from what
            ' was typed, so the totals always agree with the figures the user sees.
            Block2Input3.Text = String.Format("{0:###,###,###,##0}", CDec(Block2Input3.Text))
        End If

        'Block2Input6(合算 課税_給与の雑損控除額)
        Block2Input6.Text = StrConv(Block2Input6.Text, vbNarrow)

        ' Block2Input6 and Block2Input7 form the pair whose difference Block2Check2 compares with
        ' Block2Input3. Neither of them feeds Block2Input1.
        If IsNumeric(Block2Input6.Text) = False Then
            Block2Input6.Text = 0

            If bFocusFlg = False Then
                bFocusFlg = True
                fCtl = Block2Input6
            End If
        Else
            ' The method sets no bounds on sign or size, so a negative or very large amount is
            ' kept as entered, only rounded and regrouped.
            Block2Input6.Text = String.Format("{0:###,###,###,##0}", CDec(Block2Input6.Text))
        End If

        'Block2Input7(合算 課税_給与の生命保険料の控除額)
        Block2Input7.Text = StrConv(Block2Input7.Text, vbNarrow)

        If IsNumeric(Block2Input7.Text) = False Then
            ' With Block2Input7 at 0, Block2Check2 reduces to comparing Block2Input3 with
            ' Block2Input6. A value of 500,000 in both leaves the mark blank even though the entry
            ' here was rejected.
            Block2Input7.Text = 0

            If bFocusFlg = False Then
                bFocusFlg = True
                fCtl = Block2Input7
            End If
        Else
            ' This is the last Block2 box. After it, all six Block2 entries are in the grouped
            ' whole-number form that the sums below expect.
            Block2Input7.Text = String.Format("{0:###,###,###,##0}", CDec(Block2Input7.Text))
        End If

        'Block3Input2(合算 課税_事:収入金額 )
        Block3Input2.Text = StrConv(Block3Input2.Text, vbNarrow)

        ' Block3Input2 opens the next group, so it can take the focus only when all six Block2
        ' boxes passed.
        If IsNumeric(Block3Input2.Text) = False Then
            ' A zeroed Block3Input2 makes Block3Input1 equal to 0 − Block3Input3, which is
            ' negative whenever Block3Input3 is positive, for example 0 − 200,000 = −200,000.
            Block3Input2.Text = 0

            If bFocusFlg = False Then
                bFocusFlg = True
                fCtl = Block3Input2
            End If
        Else
            ' Values longer than the pattern are not cut off. Every integer digit is kept and
            ' grouped, for example 1234567890123 becomes "1,234,567,890,123".
            Block3Input2.Text = String.Format("{0:###,###,###,##0}", CDec(Block3Input2.Text))
        End If

        'Block3Input4(合算 課税_事:所得金額)
        Block3Input4.Text = StrConv(Block3Input4.Text, vbNarrow)

        ' Block3Input4 minus Block3Input5 is the figure Block3Check1 holds Block3Input2 against,
        ' so both boxes must be numeric text before that check runs.
        If IsNumeric(Block3Input4.Text) = False Then
            Block3Input4.Text = 0

            If bFocusFlg = False Then
                bFocusFlg = True
                fCtl = Block3Input4
            End If
        Else
            Block3Input4.Text = String.Format("{0:###,###,###,##0}", CDec(Block3Input4.Text))
        End If

        'Block3Input5(合算 課税_事:社会保険料等)
        Block3Input5.Text = StrConv(Block3Input5.Text, vbNarrow)

        If IsNumeric(Block3Input5.Text) = False Then
            ' Writing 0 instead of leaving the box empty keeps Block11Input5 computable, because
            ' Decimal.Parse throws on an empty string in that sum.
            Block3Input5.Text = 0

            If bFocusFlg = False Then
                bFocusFlg = True
                fCtl = Block3Input5
            End If
        Else
            Block3Input5.Text = String.Format("{0:###,###,###,##0}", CDec(Block3Input5.Text))
        End If

        'Block3Input3(合算 課税_事::専従者給与（控除額))
        Block3Input3.Text = StrConv(Block3Input3.Text, vbNarrow)

        If IsNumeric(Block3Input3.Text) = False Then
            Block3Input3.Text = 0

            If bFocusFlg = False Then
                bFocusFlg = True
                fCtl = Block3Input3
            End If
        Else
            ' Block3Input3 reaches three places: Block3Input1, the Block11Input3 total and
            ' Block3Check2. All three read this rewritten text.
            Block3Input3.Text = String.Format("{0:###,###,###,##0}", CDec(Block3Input3.Text))
        End If

        'Block3Input6(合算 課税_事:雑損控除額)
        Block3Input6.Text = StrConv(Block3Input6.Text, vbNarrow)

        ' Besides Block3Check2, Block3Input6 feeds Block11Input6, and through it the Block15 or
        ' Block1 figure for that column, depending on _division.
        If IsNumeric(Block3Input6.Text) = False Then
            Block3Input6.Text = 0

            If bFocusFlg = False Then
                bFocusFlg = True
                fCtl = Block3Input6
            End If
        Else
            Block3Input6.Text = String.Format("{0:###,###,###,##0}", CDec(Block3Input6.Text))
        End If

        'Block3Input7(合算 課税_事:生命保険料の控除額)
        Block3Input7.Text = StrConv(Block3Input7.Text, vbNarrow)

        If IsNumeric(Block3Input7.Text) = False Then
            Block3Input7.Text = 0

            If bFocusFlg = False Then
                bFocusFlg = True
                fCtl = Block3Input7
            End If
        Else
            Block3Input7.Text = String.Format("{0:###,###,###,##0}", CDec(Block3Input7.Text))
        End If

        'Block4Input2(合算 課税_農:収入金額（販売金額）)
        Block4Input2.Text = StrConv(Block4Input2.Text, vbNarrow)

        ' The Block4 boxes follow the Block2 pattern. Their results stay in Block4Input1 and the
        ' two Block4 marks until the Block11 sums combine them with the other rows.
        If IsNumeric(Block4Input2.Text) = False Then
            ' A rejected Block4Input2 contributes nothing to Block11Input2. For example, with
            ' Block2Input2 at 3,000,000 and every other Input2 at 0, Block11Input2 is 3,000,000.
            Block4Input2.Text = 0

            If bFocusFlg = False Then
                bFocusFlg = True
                fCtl = Block4Input2
            End If
        Else
            Block4Input2.Text = String.Format("{0:###,###,###,##0}", CDec(Block4Input2.Text))
        End If

        'Block4Input4(合算 課税_農:所得金額)
        Block4Input4.Text = StrConv(Block4Input4.Text, vbNarrow)

        If IsNumeric(Block4Input4.Text) = False Then
            Block4Input4.Text = 0

            If bFocusFlg = False Then
                bFocusFlg = True
                fCtl = Block4Input4
            End If
        Else
            ' CDec here and Decimal.Parse later read the text under the same culture, so the
            ' grouped form written here is read back as the same value.
            Block4Input4.Text = String.Format("{0:###,###,###,##0}", CDec(Block4Input4.Text))
        End If

        'Block4Input5(合算 課税_農:社会保険料等)
        Block4Input5.Text = StrConv(Block4Input5.Text, vbNarrow)

        If IsNumeric(Block4Input5.Text) = False Then
            Block4Input5.Text = 0

            If bFocusFlg = False Then
                bFocusFlg = True
                fCtl = Block4Input5
            End If
        Else
            Block4Input5.Text = String.Format("{0:###,###,###,##0}", CDec(Block4Input5.Text))
        End If

        'Block4Input3(合算 課税_農:専従者給与（控除額）)
        Block4Input3.Text = StrConv(Block4Input3.Text, vbNarrow)

        If IsNumeric(Block4Input3.Text) = False Then
            ' With Block4Input3 at 0, Block4Input1 simply repeats Block4Input2, for example
            ' 1,200,000 − 0 = 1,200,000.
            Block4Input3.Text = 0

            If bFocusFlg = False Then
                bFocusFlg = True
                fCtl = Block4Input3
            End If
        Else
            Block4Input3.Text = String.Format("{0:###,###,###,##0}", CDec(Block4Input3.Text))
        End If

        'Block4Input6(合算 課税_農:雑損控除額)
        Block4Input6.Text = StrConv(Block4Input6.Text, vbNarrow)

        If IsNumeric(Block4Input6.Text) = False Then
            Block4Input6.Text = 0

            If bFocusFlg = False Then
                bFocusFlg = True
                fCtl = Block4Input6
            End If
        Else
            ' Rounding happens here, box by box, before any sum. Two entries of 0.6 each therefore
            ' become 1 and 1 and add to 2, not to 1.2 rounded.
            Block4Input6.Text = String.Format("{0:###,###,###,##0}", CDec(Block4Input6.Text))
        End If

        'Block4Input7(合算 課税_農:生命保険料の控除額)
        Block4Input7.Text = StrConv(Block4Input7.Text, vbNarrow)

        ' Block4Input7 is the last Block4 box. A failure here can take the focus only if every
        ' Block2, Block3 and earlier Block4 box passed.
        If IsNumeric(Block4Input7.Text) = False Then
            Block4Input7.Text = 0

            If bFocusFlg = False Then
                bFocusFlg = True
                fCtl = Block4Input7
            End If
        Else
            Block4Input7.Text = String.Format("{0:###,###,###,##0}", CDec(Block4Input7.Text))
        End If

        'Block5Input2(合算 課税_不:収入金額（販売金額))
        Block5Input2.Text = StrConv(Block5Input2.Text, vbNarrow)

        ' Block5's figures matter below only through Block5Input1, the Block11 column sums and the
        ' two Block5 marks.
        If IsNumeric(Block5Input2.Text) = False Then
            Block5Input2.Text = 0

            If bFocusFlg = False Then
                bFocusFlg = True
                fCtl = Block5Input2
            End If
        Else
            Block5Input2.Text = String.Format("{0:###,###,###,##0}", CDec(Block5Input2.Text))
        End If

        'Block5Input4(合算 課税_不:所得金額)
        Block5Input4.Text = StrConv(Block5Input4.Text, vbNarrow)

        If IsNumeric(Block5Input4.Text) = False Then
            Block5Input4.Text = 0

            If bFocusFlg = False Then
                bFocusFlg = True
                fCtl = Block5Input4
            End If
        Else
            ' Surrounding spaces do not cause a failure. For example, " 100 " passes the test and
            ' is rewritten as "100".
            Block5Input4.Text = String.Format("{0:###,###,###,##0}", CDec(Block5Input4.Text))
        End If

        'Block5Input5(合算 課税_不:社会保険料等)
        Block5Input5.Text = StrConv(Block5Input5.Text, vbNarrow)

        If IsNumeric(Block5Input5.Text) = False Then
            ' Block5Input5 failing does not change the focus once an earlier box failed, but the
            ' box is still zeroed and Block5Check1 then compares Block5Input2 with Block5Input4
            ' alone.
            Block5Input5.Text = 0

            If bFocusFlg = False Then
                bFocusFlg = True
                fCtl = Block5Input5
            End If
        Else
            Block5Input5.Text = String.Format("{0:###,###,###,##0}", CDec(Block5Input5.Text))
        End If

        'Block5Input3(合算 課税_不:専従者年金（控除額）)
        Block5Input3.Text = StrConv(Block5Input3.Text, vbNarrow)

        If IsNumeric(Block5Input3.Text) = False Then
            Block5Input3.Text = 0

            If bFocusFlg = False Then
                bFocusFlg = True
                fCtl = Block5Input3
            End If
        Else
            ' Block5Input1, computed further down, subtracts this formatted value, so a rounded
            ' Block5Input3 gives a whole-number Block5Input1 as well.
            Block5Input3.Text = String.Format("{0:###,###,###,##0}", CDec(Block5Input3.Text))
        End If

        'Block5Input6(合算 課税_不:雑損控除額)
        Block5Input6.Text = StrConv(Block5Input6.Text, vbNarrow)

        If IsNumeric(Block5Input6.Text) = False Then
            Block5Input6.Text = 0

            If bFocusFlg = False Then
                bFocusFlg = True
                fCtl = Block5Input6
            End If
        Else
            Block5Input6.Text = String.Format("{0:###,###,###,##0}", CDec(Block5Input6.Text))
        End If

        'Block5Input7(合算 課税_不:生命保険料の控除額)
        Block5Input7.Text = StrConv(Block5Input7.Text, vbNarrow)

        If IsNumeric(Block5Input7.Text) = False Then
            Block5Input7.Text = 0

            If bFocusFlg = False Then
                bFocusFlg = True
                ' Block5Input7 is the last box of the fourth group, so it takes the focus only
                ' when the 23 boxes checked before it all passed.
                fCtl = Block5Input7
            End If
        Else
            Block5Input7.Text = String.Format("{0:###,###,###,##0}", CDec(Block5Input7.Text))
        End If

        'Block6Input2(合算 課税_雑:収入金額)
        Block6Input2.Text = StrConv(Block6Input2.Text, vbNarrow)

        ' Block6Input2 goes through the same steps. It supplies the minuend of Block6Input1 and
        ' the left side of Block6Check1.
        If IsNumeric(Block6Input2.Text) = False Then
            Block6Input2.Text = 0

            If bFocusFlg = False Then
                bFocusFlg = True
                fCtl = Block6Input2
            End If
        Else
            ' Zero stays "0" under the pattern because of the final 0 placeholder, so a box
            ' holding 0 is never blank after this line.
            Block6Input2.Text = String.Format("{0:###,###,###,##0}", CDec(Block6Input2.Text))
        End If

        'Block6Input4(合算 課税_雑:所得金額)
        Block6Input4.Text = StrConv(Block6Input4.Text, vbNarrow)

        If IsNumeric(Block6Input4.Text) = False Then
            Block6Input4.Text = 0

            If bFocusFlg = False Then
                bFocusFlg = True
                fCtl = Block6Input4
            End If
        Else
            Block6Input4.Text = String.Format("{0:###,###,###,##0}", CDec(Block6Input4.Text))
        End If

        'Block6Input5(合算 課税_雑:社会保険料等)
        Block6Input5.Text = StrConv(Block6Input5.Text, vbNarrow)

        If IsNumeric(Block6Input5.Text) = False Then
            ' A zeroed Block6Input5 means Block6Check1 expects Block6Input2 to equal Block6Input4,
            ' for example 600,000 against 600,000 leaves the mark blank.
            Block6Input5.Text = 0

            If bFocusFlg = False Then
                bFocusFlg = True
                fCtl = Block6Input5
            End If
        Else
            Block6Input5.Text = String.Format("{0:###,###,###,##0}", CDec(Block6Input5.Text))
        End If

        'Block6Input3(合算 課税_雑:専従者給与（控除額）)
        Block6Input3.Text = StrConv(Block6Input3.Text, vbNarrow)

        If IsNumeric(Block6Input3.Text) = False Then
            Block6Input3.Text = 0

            If bFocusFlg = False Then
                bFocusFlg = True
                fCtl = Block6Input3
            End If
        Else
            ' Block6Input3 becomes one of the nine addends of Block11Input3 and is taken away from
            ' Block6Input2 to give Block6Input1.
            Block6Input3.Text = String.Format("{0:###,###,###,##0}", CDec(Block6Input3.Text))
        End If

        'Block6Input6(合算 課税_雑:雑損控除額)
        Block6Input6.Text = StrConv(Block6Input6.Text, vbNarrow)

        If IsNumeric(Block6Input6.Text) = False Then
            Block6Input6.Text = 0

            If bFocusFlg = False Then
                bFocusFlg = True
                fCtl = Block6Input6
            End If
        Else
            Block6Input6.Text = String.Format("{0:###,###,###,##0}", CDec(Block6Input6.Text))
        End If

        'Block6Input7(合算 課税_雑:生命保険料の控除額)
        Block6Input7.Text = StrConv(Block6Input7.Text, vbNarrow)

        ' The whole sequence of tests runs before any total is computed, so every box read by the
        ' sums below has already been rewritten as numeric text.
        If IsNumeric(Block6Input7.Text) = False Then
            Block6Input7.Text = 0

            If bFocusFlg = False Then
                bFocusFlg = True
                fCtl = Block6Input7
            End If
        Else
            Block6Input7.Text = String.Format("{0:###,###,###,##0}", CDec(Block6Input7.Text))
        End If

        'Block7Input2(合算 課税_営:収入金額（売上金額）)
        Block7Input2.Text = StrConv(Block7Input2.Text, vbNarrow)

        ' Block7Input2 starts the next group. It takes the focus only if all 36 boxes of blocks 2
        ' to 7 before it passed.
        If IsNumeric(Block7Input2.Text) = False Then
            Block7Input2.Text = 0

            If bFocusFlg = False Then
                bFocusFlg = True
                fCtl = Block7Input2
            End If
        Else
            ' The formatted text is written back into the same box, so the next postback starts
            ' from this grouped whole-number form rather than the raw entry.
            Block7Input2.Text = String.Format("{0:###,###,###,##0}", CDec(Block7Input2.Text))
        End If

        'Block7Input4(合算 課税_営:所得金額)
        Block7Input4.Text = StrConv(Block7Input4.Text, vbNarrow)

        If IsNumeric(Block7Input4.Text) = False Then
            Block7Input4.Text = 0

            If bFocusFlg = False Then
                bFocusFlg = True
                fCtl = Block7Input4
            End If
        Else
            Block7Input4.Text = String.Format("{0:###,###,###,##0}", CDec(Block7Input4.Text))
        End If

        'Block7Input5(合算 課税_営:社会保険料等)
        Block7Input5.Text = StrConv(Block7Input5.Text, vbNarrow)

        If IsNumeric(Block7Input5.Text) = False Then
            ' A zero here adds nothing to Block11Input5, and Block7Check1 compares Block7Input2
            ' with Block7Input4 alone.
            Block7Input5.Text = 0

            If bFocusFlg = False Then
                bFocusFlg = True
                fCtl = Block7Input5
            End If
        Else
            Block7Input5.Text = String.Format("{0:###,###,###,##0}", CDec(Block7Input5.Text))
        End If

        'Block7Input3(合算 課税_営:専従者給与)
        Block7Input3.Text = StrConv(Block7Input3.Text, vbNarrow)

        If IsNumeric(Block7Input3.Text) = False Then
            Block7Input3.Text = 0

            If bFocusFlg = False Then
                bFocusFlg = True
                fCtl = Block7Input3
            End If
        Else
            ' Block7Input3 is part of both Block7Input1 and Block11Input3, so changing it moves
            ' Block11Input1 by the same amount, for example +100,000 here lowers Block11Input1 by
            ' 100,000.
            Block7Input3.Text = String.Format("{0:###,###,###,##0}", CDec(Block7Input3.Text))
        End If

        'Block7Input6(合算 課税_営:雑損控除額)
        Block7Input6.Text = StrConv(Block7Input6.Text, vbNarrow)

        If IsNumeric(Block7Input6.Text) = False Then
            Block7Input6.Text = 0

            If bFocusFlg = False Then
                bFocusFlg = True
                fCtl = Block7Input6
            End If
        Else
            Block7Input6.Text = String.Format("{0:###,###,###,##0}", CDec(Block7Input6.Text))
        End If

        'Block7Input7(合算 課税_営:生命保険料の控除額)
        Block7Input7.Text = StrConv(Block7Input7.Text, vbNarrow)

        ' Block7Input7 feeds Block7Check2 as the amount subtracted from Block7Input6 and feeds
        ' Block11Input7 as an addend.
        If IsNumeric(Block7Input7.Text) = False Then
            Block7Input7.Text = 0

            If bFocusFlg = False Then
                bFocusFlg = True
                fCtl = Block7Input7
            End If
        Else
            Block7Input7.Text = String.Format("{0:###,###,###,##0}", CDec(Block7Input7.Text))
        End If

        'Block8Input2(合算 課税_山:収入金額（売上金額）)
        Block8Input2.Text = StrConv(Block8Input2.Text, vbNarrow)

        ' Block8 follows the same pattern. Its Input1 value is one of the nine row differences
        ' summed into Block11Input1.
        If IsNumeric(Block8Input2.Text) = False Then
            Block8Input2.Text = 0

            If bFocusFlg = False Then
                bFocusFlg = True
                fCtl = Block8Input2
            End If
        Else
            Block8Input2.Text = String.Format("{0:###,###,###,##0}", CDec(Block8Input2.Text))
        End If

        'Block8Input4(合算 課税_山:所得金額)
        Block8Input4.Text = StrConv(Block8Input4.Text, vbNarrow)

        If IsNumeric(Block8Input4.Text) = False Then
            Block8Input4.Text = 0

            If bFocusFlg = False Then
                bFocusFlg = True
                fCtl = Block8Input4
            End If
        Else
            ' Block8Input4 enters both Block8Check1 and Block11Input4, so its rounded value is
            ' what both of them see.
            Block8Input4.Text = String.Format("{0:###,###,###,##0}", CDec(Block8Input4.Text))
        End If

        'Block8Input5(合算 課税_山:社会保険料等)
        Block8Input5.Text = StrConv(Block8Input5.Text, vbNarrow)

        If IsNumeric(Block8Input5.Text) = False Then
            Block8Input5.Text = 0

            If bFocusFlg = False Then
                bFocusFlg = True
                fCtl = Block8Input5
            End If
        Else
            Block8Input5.Text = String.Format("{0:###,###,###,##0}", CDec(Block8Input5.Text))
        End If

        'Block8Input3(合算 課税_山:専従者給与（控除額）)
        Block8Input3.Text = StrConv(Block8Input3.Text, vbNarrow)

        If IsNumeric(Block8Input3.Text) = False Then
            ' A zeroed Block8Input3 makes Block8Check2 compare 0 with Block8Input6 − Block8Input7,
            ' so the mark is blank only when those two are equal.
            Block8Input3.Text = 0

            If bFocusFlg = False Then
                bFocusFlg = True
                fCtl = Block8Input3
            End If
        Else
            Block8Input3.Text = String.Format("{0:###,###,###,##0}", CDec(Block8Input3.Text))
        End If

        'Block8Input6(合算 課税_山:雑損控除額)
        Block8Input6.Text = StrConv(Block8Input6.Text, vbNarrow)

        If IsNumeric(Block8Input6.Text) = False Then
            Block8Input6.Text = 0

            If bFocusFlg = False Then
                bFocusFlg = True
                fCtl = Block8Input6
            End If
        Else
            ' The pattern keeps no decimal places, so every figure that reaches the marks is a
            ' whole number. Any mark therefore means a difference of at least 1.
            Block8Input6.Text = String.Format("{0:###,###,###,##0}", CDec(Block8Input6.Text))
        End If

        'Block8Input7(合算 課税_山:生命保険料の控除額)
        Block8Input7.Text = StrConv(Block8Input7.Text, vbNarrow)

        If IsNumeric(Block8Input7.Text) = False Then
            Block8Input7.Text = 0

            If bFocusFlg = False Then
                bFocusFlg = True
                fCtl = Block8Input7
            End If
        Else
            Block8Input7.Text = String.Format("{0:###,###,###,##0}", CDec(Block8Input7.Text))
        End If

        'Block9Input2(合算 課税_給他:収入金額（売上金額）)
        Block9Input2.Text = StrConv(Block9Input2.Text, vbNarrow)

        ' Block9Input2 begins the eighth group. Like the earlier groups, it is summed into Block11
        ' and compared in Block9Check1.
        If IsNumeric(Block9Input2.Text) = False Then
            Block9Input2.Text = 0

            If bFocusFlg = False Then
                bFocusFlg = True
                fCtl = Block9Input2
            End If
        Else
            Block9Input2.Text = String.Format("{0:###,###,###,##0}", CDec(Block9Input2.Text))
        End If

        'Block9Input4(合算 課税_給他:所得金額)
        Block9Input4.Text = StrConv(Block9Input4.Text, vbNarrow)

        If IsNumeric(Block9Input4.Text) = False Then
            Block9Input4.Text = 0

            If bFocusFlg = False Then
                bFocusFlg = True
                fCtl = Block9Input4
            End If
        Else
            ' Block9Input4 takes the same rounding as every other box, for example 999.5 is shown
            ' as "1,000".
            Block9Input4.Text = String.Format("{0:###,###,###,##0}", CDec(Block9Input4.Text))
        End If

        'Block9Input5(合算 課税_給他:社会保険料等)
        Block9Input5.Text = StrConv(Block9Input5.Text, vbNarrow)

        If IsNumeric(Block9Input5.Text) = False Then
            Block9Input5.Text = 0

            If bFocusFlg = False Then
                bFocusFlg = True
                fCtl = Block9Input5
            End If
        Else
            Block9Input5.Text = String.Format("{0:###,###,###,##0}", CDec(Block9Input5.Text))
        End If

        'Block9Input3(合算 課税_給他:専従者給与（控除額）)
        Block9Input3.Text = StrConv(Block9Input3.Text, vbNarrow)

        If IsNumeric(Block9Input3.Text) = False Then
            ' With Block9Input3 at 0, Block9Input1 equals Block9Input2 and Block11Input3 gets
            ' nothing from this row.
            Block9Input3.Text = 0

            If bFocusFlg = False Then
                bFocusFlg = True
                fCtl = Block9Input3
            End If
        Else
            Block9Input3.Text = String.Format("{0:###,###,###,##0}", CDec(Block9Input3.Text))
        End If

        'Block9Input6(合算 課税_給他:雑損控除額)
        Block9Input6.Text = StrConv(Block9Input6.Text, vbNarrow)

        If IsNumeric(Block9Input6.Text) = False Then
            Block9Input6.Text = 0

            If bFocusFlg = False Then
                bFocusFlg = True
                fCtl = Block9Input6
            End If
        Else
            ' Block9Input6 feeds only Block9Check2 and Block11Input6 directly. It does not enter
            ' any Input1 difference.
            Block9Input6.Text = String.Format("{0:###,###,###,##0}", CDec(Block9Input6.Text))
        End If

        'Block9Input7(合算 課税_給他:生命保険料の控除額)
        Block9Input7.Text = StrConv(Block9Input7.Text, vbNarrow)

        If IsNumeric(Block9Input7.Text) = False Then
            Block9Input7.Text = 0

            If bFocusFlg = False Then
                bFocusFlg = True
                fCtl = Block9Input7
            End If
        Else
            Block9Input7.Text = String.Format("{0:###,###,###,##0}", CDec(Block9Input7.Text))
        End If
        'Block10Input2(合算 課税_他:収入金額（売上金額）)
        Block10Input2.Text = StrConv(Block10Input2.Text, vbNarrow)

        ' Block10 is the last row summed into Block11, so its boxes are the final addends of each
        ' Block11 column.
        If IsNumeric(Block10Input2.Text) = False Then
            Block10Input2.Text = 0

            If bFocusFlg = False Then
                bFocusFlg = True
                fCtl = Block10Input2
            End If
        Else
            Block10Input2.Text = String.Format("{0:###,###,###,##0}", CDec(Block10Input2.Text))
        End If

        'Block10Input4(合算 課税_他:所得金額)
        Block10Input4.Text = StrConv(Block10Input4.Text, vbNarrow)

        If IsNumeric(Block10Input4.Text) = False Then
            Block10Input4.Text = 0

            If bFocusFlg = False Then
                bFocusFlg = True
                fCtl = Block10Input4
            End If
        Else
            ' Block10Input4 is the ninth addend of Block11Input4 and the first term of the
            ' difference Block10Check1 compares with Block10Input2.
            Block10Input4.Text = String.Format("{0:###,###,###,##0}", CDec(Block10Input4.Text))
        End If

        'Block10Input5(合算 課税_他:社会保険料等)
        Block10Input5.Text = StrConv(Block10Input5.Text, vbNarrow)

        If IsNumeric(Block10Input5.Text) = False Then
            Block10Input5.Text = 0

            If bFocusFlg = False Then
                bFocusFlg = True
                fCtl = Block10Input5
            End If
        Else
            Block10Input5.Text = String.Format("{0:###,###,###,##0}", CDec(Block10Input5.Text))
        End If

        'Block10Input3(合算 課税_他:専従者給与（控除額）)
        Block10Input3.Text = StrConv(Block10Input3.Text, vbNarrow)

        If IsNumeric(Block10Input3.Text) = False Then
            ' A zeroed Block10Input3 leaves Block10Input1 equal to Block10Input2, for example
            ' 400,000 − 0 = 400,000.
            Block10Input3.Text = 0

            If bFocusFlg = False Then
                bFocusFlg = True
                fCtl = Block10Input3
            End If
        Else
            Block10Input3.Text = String.Format("{0:###,###,###,##0}", CDec(Block10Input3.Text))
        End If

        'Block10Input6(合算 課税_他:雑損控除額)
        Block10Input6.Text = StrConv(Block10Input6.Text, vbNarrow)

        If IsNumeric(Block10Input6.Text) = False Then
            Block10Input6.Text = 0

            If bFocusFlg = False Then
                bFocusFlg = True
                fCtl = Block10Input6
            End If
        Else
            ' Block10Input6 reaches Block10Check2 and Block11Input6. When _division is 1, it also
            ' reaches Block15Input6 through that sum.
            Block10Input6.Text = String.Format("{0:###,###,###,##0}", CDec(Block10Input6.Text))
        End If

        'Block10Input7(合算 課税_他:生命保険料の控除額)
        Block10Input7.Text = StrConv(Block10Input7.Text, vbNarrow)

        If IsNumeric(Block10Input7.Text) = False Then
            Block10Input7.Text = 0

            If bFocusFlg = False Then
                bFocusFlg = True
                fCtl = Block10Input7
            End If
        Else
            ' After this line every box of blocks 2 to 10 has been rewritten, so all the Block11
            ' sums can read them back without a format error.
            Block10Input7.Text = String.Format("{0:###,###,###,##0}", CDec(Block10Input7.Text))
        End If

        'Block12Input2(合算 課税_先:収入金額)
        Block12Input2.Text = StrConv(Block12Input2.Text, vbNarrow)

        ' Blocks 12 to 14 are validated like the others, but they stay out of the Block11 column
        ' sums. They are added separately into the grand totals.
        If IsNumeric(Block12Input2.Text) = False Then
            ' When _division is 1, a zero here adds nothing to Block15Input2. For any other
            ' _division, Block1Input2 is solved with nothing taken away for Block12.
            Block12Input2.Text = 0

            If bFocusFlg = False Then
                bFocusFlg = True
                fCtl = Block12Input2
            End If
        Else
            Block12Input2.Text = String.Format("{0:###,###,###,##0}", CDec(Block12Input2.Text))
        End If

        'Block12Input4(合算 課税_先:所得金額)
        Block12Input4.Text = StrConv(Block12Input4.Text, vbNarrow)

        If IsNumeric(Block12Input4.Text) = False Then
            Block12Input4.Text = 0

            If bFocusFlg = False Then
                bFocusFlg = True
                fCtl = Block12Input4
            End If
        Else
            ' Block12Input4 is read only by Block12Check1 and by the Block15 or Block1 column that
            ' combines it with Blocks 1, 11, 13 and 14.
            Block12Input4.Text = String.Format("{0:###,###,###,##0}", CDec(Block12Input4.Text))
        End If

        'Block12Input5(合算 課税_先:社会保険料等)
        Block12Input5.Text = StrConv(Block12Input5.Text, vbNarrow)

        If IsNumeric(Block12Input5.Text) = False Then
            Block12Input5.Text = 0

            If bFocusFlg = False Then
                bFocusFlg = True
                fCtl = Block12Input5
            End If
        Else
            Block12Input5.Text = String.Format("{0:###,###,###,##0}", CDec(Block12Input5.Text))
        End If

        'Block12Input3(合算 課税_先:専従者給与（控除額）)
        Block12Input3.Text = StrConv(Block12Input3.Text, vbNarrow)

        If IsNumeric(Block12Input3.Text) = False Then
            ' A zeroed Block12Input3 makes Block12Input1 equal to Block12Input2, and the Block15
            ' deduction column gets nothing from Block12.
            Block12Input3.Text = 0

            If bFocusFlg = False Then
                bFocusFlg = True
                fCtl = Block12Input3
            End If
        Else
            Block12Input3.Text = String.Format("{0:###,###,###,##0}", CDec(Block12Input3.Text))
        End If

        'Block12Input6(合算 課税_先:雑損控除額)
        Block12Input6.Text = StrConv(Block12Input6.Text, vbNarrow)

        If IsNumeric(Block12Input6.Text) = False Then
            Block12Input6.Text = 0

            If bFocusFlg = False Then
                bFocusFlg = True
                fCtl = Block12Input6
            End If
        Else
            ' Block12Input6 has no Block11 role. It reaches only Block12Check2 and the grand total
            ' or the backward solve for that column.
            Block12Input6.Text = String.Format("{0:###,###,###,##0}", CDec(Block12Input6.Text))
        End If

        'Block12Input7(合算 課税_先:生命保険料の控除額)
        Block12Input7.Text = StrConv(Block12Input7.Text, vbNarrow)

        If IsNumeric(Block12Input7.Text) = False Then
            Block12Input7.Text = 0

            If bFocusFlg = False Then
                bFocusFlg = True
                fCtl = Block12Input7
            End If
        Else
            ' Block12Input7 is the last Block12 box. In the backward solve it is one of four
            ' amounts taken from Block15Input7 to leave Block1Input7.
            Block12Input7.Text = String.Format("{0:###,###,###,##0}", CDec(Block12Input7.Text))
        End If

        'Block13Input2(合算 課税_営車:収入金額)
        Block13Input2.Text = StrConv(Block13Input2.Text, vbNarrow)

        ' Block13 is handled exactly like Block12. Its figures reach the grand totals directly,
        ' without passing through Block11.
        If IsNumeric(Block13Input2.Text) = False Then
            Block13Input2.Text = 0

            If bFocusFlg = False Then
                bFocusFlg = True
                fCtl = Block13Input2
            End If
        Else
            Block13Input2.Text = String.Format("{0:###,###,###,##0}", CDec(Block13Input2.Text))
        End If

        'Block13Input4(合算 課税_営車:所得金額)
        Block13Input4.Text = StrConv(Block13Input4.Text, vbNarrow)

        If IsNumeric(Block13Input4.Text) = False Then
            Block13Input4.Text = 0

            If bFocusFlg = False Then
                bFocusFlg = True
                fCtl = Block13Input4
            End If
        Else
            ' Block13Input4 feeds Block13Check1 and the Input4 column of the grand total. When
            ' _division is not 1, it also feeds the backward solve.
            Block13Input4.Text = String.Format("{0:###,###,###,##0}", CDec(Block13Input4.Text))
        End If

        'Block13Input5(合算 課税_営車:社会保険料等)
        Block13Input5.Text = StrConv(Block13Input5.Text, vbNarrow)

        If IsNumeric(Block13Input5.Text) = False Then
            Block13Input5.Text = 0

            If bFocusFlg = False Then
                bFocusFlg = True
                fCtl = Block13Input5
            End If
        Else
            Block13Input5.Text = String.Format("{0:###,###,###,##0}", CDec(Block13Input5.Text))
        End If

        'Block13Input3(合算 課税_営車:専従者給与（控除額）)
        Block13Input3.Text = StrConv(Block13Input3.Text, vbNarrow)

        If IsNumeric(Block13Input3.Text) = False Then
            ' With Block13Input3 at 0, Block13Input1 repeats Block13Input2, and Block13Check2
            ' compares 0 with Block13Input6 − Block13Input7.
            Block13Input3.Text = 0

            If bFocusFlg = False Then
                bFocusFlg = True
                fCtl = Block13Input3
            End If
        Else
            Block13Input3.Text = String.Format("{0:###,###,###,##0}", CDec(Block13Input3.Text))
        End If

        'Block13Input6(合算 課税_営車:雑損控除額)
        Block13Input6.Text = StrConv(Block13Input6.Text, vbNarrow)

        If IsNumeric(Block13Input6.Text) = False Then
            Block13Input6.Text = 0

            If bFocusFlg = False Then
                bFocusFlg = True
                fCtl = Block13Input6
            End If
        Else
            ' Block13Input6 is rounded and grouped here like every other box, so the grand totals
            ' below add whole numbers only.
            Block13Input6.Text = String.Format("{0:###,###,###,##0}", CDec(Block13Input6.Text))
        End If

        'Block13Input7(合算 課税_営車:生命保険料の控除額)
        Block13Input7.Text = StrConv(Block13Input7.Text, vbNarrow)

        If IsNumeric(Block13Input7.Text) = False Then
            Block13Input7.Text = 0

            If bFocusFlg = False Then
                bFocusFlg = True
                fCtl = Block13Input7
            End If
        Else
            Block13Input7.Text = String.Format("{0:###,###,###,##0}", CDec(Block13Input7.Text))
        End If

        'Block14Input2(合算 課税_株:収入金額)
        Block14Input2.Text = StrConv(Block14Input2.Text, vbNarrow)

        ' Block14 is the last group before the Block15 totals. In the backward solve its column is
        ' the first amount subtracted from Block15.
        If IsNumeric(Block14Input2.Text) = False Then
            Block14Input2.Text = 0

            If bFocusFlg = False Then
                bFocusFlg = True
                fCtl = Block14Input2
            End If
        Else
            Block14Input2.Text = String.Format("{0:###,###,###,##0}", CDec(Block14Input2.Text))
        End If

        'Block14Input4(合算 課税_株:所得金額)
        Block14Input4.Text = StrConv(Block14Input4.Text, vbNarrow)

        If IsNumeric(Block14Input4.Text) = False Then
            Block14Input4.Text = 0

            If bFocusFlg = False Then
                bFocusFlg = True
                fCtl = Block14Input4
            End If
        Else
            ' Block14Input4 is read by Block14Check1 and by the Input4 column of either the
            ' forward sum or the backward solve.
            Block14Input4.Text = String.Format("{0:###,###,###,##0}", CDec(Block14Input4.Text))
        End If

        'Block14Input5(合算 課税_株:社会保険料等)
        Block14Input5.Text = StrConv(Block14Input5.Text, vbNarrow)

        If IsNumeric(Block14Input5.Text) = False Then
            Block14Input5.Text = 0

            If bFocusFlg = False Then
                bFocusFlg = True
                fCtl = Block14Input5
            End If
        Else
            Block14Input5.Text = String.Format("{0:###,###,###,##0}", CDec(Block14Input5.Text))
        End If

        'Block14Input3(合算 課税_株:専従者給与（控除額）)
        Block14Input3.Text = StrConv(Block14Input3.Text, vbNarrow)

        If IsNumeric(Block14Input3.Text) = False Then
            ' A zeroed Block14Input3 leaves Block14Input1 equal to Block14Input2, for example
            ' 250,000 − 0 = 250,000.
            Block14Input3.Text = 0

            If bFocusFlg = False Then
                bFocusFlg = True
                fCtl = Block14Input3
            End If
        Else
            Block14Input3.Text = String.Format("{0:###,###,###,##0}", CDec(Block14Input3.Text))
        End If

        'Block14Input6(合算 課税_株:雑損控除額)
        Block14Input6.Text = StrConv(Block14Input6.Text, vbNarrow)

        If IsNumeric(Block14Input6.Text) = False Then
            Block14Input6.Text = 0

            If bFocusFlg = False Then
                bFocusFlg = True
                fCtl = Block14Input6
            End If
        Else
            Block14Input6.Text = String.Format("{0:###,###,###,##0}", CDec(Block14Input6.Text))
        End If

        'Block14Input7(合算 課税_株:生命保険料の控除額)
        Block14Input7.Text = StrConv(Block14Input7.Text, vbNarrow)

        ' Block14Input7 is the last box before the Block15 group, so it takes the focus only if
        ' all 78 boxes checked earlier passed.
        If IsNumeric(Block14Input7.Text) = False Then
            Block14Input7.Text = 0

            If bFocusFlg = False Then
                bFocusFlg = True
                fCtl = Block14Input7
            End If
        Else
            ' Once Block14 is done, the only boxes still to be checked are the six Block15 inputs,
            ' which both branches of the totals step read.
            Block14Input7.Text = String.Format("{0:###,###,###,##0}", CDec(Block14Input7.Text))
        End If

        'Block15Input2(合算 所得:給与)
        Block15Input2.Text = StrConv(Block15Input2.Text, vbNarrow)

        ' No Block1 or Block11 box is checked in this method, and Block15Input1 is not checked
        ' either because it is always recomputed. The Block15 boxes are validated even though the
        ' branch below overwrites them with computed totals when _division is 1. In that case a
        ' bad entry here still takes the focus and makes the method return False.
        If IsNumeric(Block15Input2.Text) = False Then
            ' When _division is 1, this 0 is replaced a few steps later by the forward total, so
            ' the user sees a computed figure here but still gets the error message.
            Block15Input2.Text = 0

            If bFocusFlg = False Then
                bFocusFlg = True
                fCtl = Block15Input2
            End If
        Else
            Block15Input2.Text = String.Format("{0:###,###,###,##0}", CDec(Block15Input2.Text))
        End If

        'Block15Input4(合算 所得:社会保険料)
        Block15Input4.Text = StrConv(Block15Input4.Text, vbNarrow)

        If IsNumeric(Block15Input4.Text) = False Then
            ' For any other _division, a zeroed Block15Input4 gives Block1Input4 = 0 −
            ' Block14Input4 − Block13Input4 − Block12Input4 − Block11Input4, for example
            ' −1,000,000 when only Block11Input4 holds 1,000,000.
            Block15Input4.Text = 0

            If bFocusFlg = False Then
                bFocusFlg = True
                fCtl = Block15Input4
            End If
        Else
            Block15Input4.Text = String.Format("{0:###,###,###,##0}", CDec(Block15Input4.Text))
        End If

        'Block15Input5(合算 所得:雑損控除額)
        Block15Input5.Text = StrConv(Block15Input5.Text, vbNarrow)

        If IsNumeric(Block15Input5.Text) = False Then
            ' Block15Input5 feeds Block15Check1, where it is subtracted from Block15Input4, and,
            ' outside division 1, the backward solve for Block1Input5.
            Block15Input5.Text = 0

            If bFocusFlg = False Then
                bFocusFlg = True
                fCtl = Block15Input5
            End If
        Else
            Block15Input5.Text = String.Format("{0:###,###,###,##0}", CDec(Block15Input5.Text))
        End If

        'Block15Input3(合算 所得:生命保険料の控除額)
        Block15Input3.Text = StrConv(Block15Input3.Text, vbNarrow)

        If IsNumeric(Block15Input3.Text) = False Then
            ' Block15Input3 is the amount taken from Block15Input2 to give Block15Input1, so its
            ' value here decides that difference whichever branch runs.
            Block15Input3.Text = 0

            If bFocusFlg = False Then
                bFocusFlg = True
                fCtl = Block15Input3
            End If
        Else
            Block15Input3.Text = String.Format("{0:###,###,###,##0}", CDec(Block15Input3.Text))
        End If

        'Block15Input6(合算 所得:給与)
        Block15Input6.Text = StrConv(Block15Input6.Text, vbNarrow)

        If IsNumeric(Block15Input6.Text) = False Then
            ' Block15Input6 is compared through Block15Check2. Outside division 1 it is also the
            ' starting figure from which Block1Input6 is solved.
            Block15Input6.Text = 0

            If bFocusFlg = False Then
                bFocusFlg = True
                fCtl = Block15Input6
            End If
        Else
            Block15Input6.Text = String.Format("{0:###,###,###,##0}", CDec(Block15Input6.Text))
        End If

        'Block15Input7(合算 所得:所得金額)
        Block15Input7.Text = StrConv(Block15Input7.Text, vbNarrow)

        If IsNumeric(Block15Input7.Text) = False Then
            ' Block15Input7 is the last box tested, so it takes the focus only when it is the
            ' single failing box on the page.
            Block15Input7.Text = 0

            If bFocusFlg = False Then
                bFocusFlg = True
                fCtl = Block15Input7
            End If
        Else
            ' After this line, the only figures read below that this method has not rewritten are
            ' the Block1 boxes, which only the division 1 branch reads unchanged.
            Block15Input7.Text = String.Format("{0:###,###,###,##0}", CDec(Block15Input7.Text))
        End If

        '***給与*********************************************************************

        Block2Input1.Text = String.Format("{0:###,###,###,##0}", Decimal.Subtract(Decimal.Parse(Block2Input2.Text), Decimal.Parse(Block2Input3.Text)))
        ' As with Block2 above, each of blocks 2 to 10 gets Input1 = Input2 − Input3, for example
        ' 3,000,000 − 500,000 = 2,500,000. A negative result is kept and shown with a minus sign.
        ' These lines must run before Block11Input1 adds them up.
        Block3Input1.Text = String.Format("{0:###,###,###,##0}", Decimal.Subtract(Decimal.Parse(Block3Input2.Text), Decimal.Parse(Block3Input3.Text)))
        ' Block4Input1 is rebuilt on every call, so anything already in it is overwritten, for
        ' example 1,200,000 − 300,000 = "900,000".
        Block4Input1.Text = String.Format("{0:###,###,###,##0}", Decimal.Subtract(Decimal.Parse(Block4Input2.Text), Decimal.Parse(Block4Input3.Text)))
        ' Block5Input1 is taken from the formatted Input2 and Input3 text, so it is a whole number
        ' in the same grouped form.
        Block5Input1.Text = String.Format("{0:###,###,###,##0}", Decimal.Subtract(Decimal.Parse(Block5Input2.Text), Decimal.Parse(Block5Input3.Text)))
        Block6Input1.Text = String.Format("{0:###,###,###,##0}", Decimal.Subtract(Decimal.Parse(Block6Input2.Text), Decimal.Parse(Block6Input3.Text)))
        ' Decimal.Subtract gives the same result as the minus operator. The result is formatted
        ' with the same pattern so Block11Input1 can parse it again.
        Block7Input1.Text = String.Format("{0:###,###,###,##0}", Decimal.Subtract(Decimal.Parse(Block7Input2.Text), Decimal.Parse(Block7Input3.Text)))
        Block8Input1.Text = String.Format("{0:###,###,###,##0}", Decimal.Subtract(Decimal.Parse(Block8Input2.Text), Decimal.Parse(Block8Input3.Text)))
        Block9Input1.Text = String.Format("{0:###,###,###,##0}", Decimal.Subtract(Decimal.Parse(Block9Input2.Text), Decimal.Parse(Block9Input3.Text)))
        ' Block10Input1 is the last of the nine row differences. Block11Input1 on the next line
        ' needs all of them, so none of these lines may move below it.
        Block10Input1.Text = String.Format("{0:###,###,###,##0}", Decimal.Subtract(Decimal.Parse(Block10Input2.Text), Decimal.Parse(Block10Input3.Text)))

        '***所得*********************************************************************
        Block11Input1.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Block2Input1.Text) + Decimal.Parse(Block3Input1.Text) + Decimal.Parse(Block4Input1.Text) + Decimal.Parse(Block5Input1.Text) + Decimal.Parse(Block6Input1.Text) + Decimal.Parse(Block7Input1.Text) + Decimal.Parse(Block8Input1.Text) + Decimal.Parse(Block9Input1.Text) + Decimal.Parse(Block10Input1.Text))
        ' Each Block11 box is the column total of the same box in blocks 2 to 10. Block11Input1,
        ' just above, adds the Input1 results, so it always equals Block11Input2 − Block11Input3.
        ' Blocks 1 and 12 to 14 are not part of these sums. The sums are done in Decimal, so they
        ' are exact unless a result goes beyond the Decimal range, which throws.
        Block11Input2.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Block2Input2.Text) + Decimal.Parse(Block3Input2.Text) + Decimal.Parse(Block4Input2.Text) + Decimal.Parse(Block5Input2.Text) + Decimal.Parse(Block6Input2.Text) + Decimal.Parse(Block7Input2.Text) + Decimal.Parse(Block8Input2.Text) + Decimal.Parse(Block9Input2.Text) + Decimal.Parse(Block10Input2.Text))
        ' For example, 500,000 in Block2Input3 and 0 in the other eight rows gives "500,000", so
        ' Block11Input2 − Block11Input3 matches Block11Input1 above.
        Block11Input3.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Block2Input3.Text) + Decimal.Parse(Block3Input3.Text) + Decimal.Parse(Block4Input3.Text) + Decimal.Parse(Block5Input3.Text) + Decimal.Parse(Block6Input3.Text) + Decimal.Parse(Block7Input3.Text) + Decimal.Parse(Block8Input3.Text) + Decimal.Parse(Block9Input3.Text) + Decimal.Parse(Block10Input3.Text))
        ' For example, Input4 of 1,000,000 in Block2 and 400,000 in Block7, with zeros elsewhere,
        ' gives "1,400,000".
        Block11Input4.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Block2Input4.Text) + Decimal.Parse(Block3Input4.Text) + Decimal.Parse(Block4Input4.Text) + Decimal.Parse(Block5Input4.Text) + Decimal.Parse(Block6Input4.Text) + Decimal.Parse(Block7Input4.Text) + Decimal.Parse(Block8Input4.Text) + Decimal.Parse(Block9Input4.Text) + Decimal.Parse(Block10Input4.Text))
        ' Every addend here was rewritten as numeric text above, so these nine parses cannot fail
        ' on format.
        Block11Input5.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Block2Input5.Text) + Decimal.Parse(Block3Input5.Text) + Decimal.Parse(Block4Input5.Text) + Decimal.Parse(Block5Input5.Text) + Decimal.Parse(Block6Input5.Text) + Decimal.Parse(Block7Input5.Text) + Decimal.Parse(Block8Input5.Text) + Decimal.Parse(Block9Input5.Text) + Decimal.Parse(Block10Input5.Text))
        ' Block11Input6 sums the nine Input6 boxes. It later feeds Block11Check2 and the Input6
        ' column of the grand totals.
        Block11Input6.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Block2Input6.Text) + Decimal.Parse(Block3Input6.Text) + Decimal.Parse(Block4Input6.Text) + Decimal.Parse(Block5Input6.Text) + Decimal.Parse(Block6Input6.Text) + Decimal.Parse(Block7Input6.Text) + Decimal.Parse(Block8Input6.Text) + Decimal.Parse(Block9Input6.Text) + Decimal.Parse(Block10Input6.Text))
        ' Block11Input7 is the last Block11 column. Both totals branches below read Block11Input2
        ' to Block11Input7, but neither reads Block11Input1.
        Block11Input7.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Block2Input7.Text) + Decimal.Parse(Block3Input7.Text) + Decimal.Parse(Block4Input7.Text) + Decimal.Parse(Block5Input7.Text) + Decimal.Parse(Block6Input7.Text) + Decimal.Parse(Block7Input7.Text) + Decimal.Parse(Block8Input7.Text) + Decimal.Parse(Block9Input7.Text) + Decimal.Parse(Block10Input7.Text))

        '***山林、一時所得*********************************************************************
        Block12Input1.Text = String.Format("{0:###,###,###,##0}", Decimal.Subtract(Decimal.Parse(Block12Input2.Text), Decimal.Parse(Block12Input3.Text)))
        ' Blocks 12 to 14 get the same Input2 − Input3 difference. They are computed after the
        ' Block11 totals, which do not use them.
        Block13Input1.Text = String.Format("{0:###,###,###,##0}", Decimal.Subtract(Decimal.Parse(Block13Input2.Text), Decimal.Parse(Block13Input3.Text)))
        ' Block12Input1, Block13Input1 and Block14Input1 are display results only. Nothing later
        ' in this method reads them.
        Block14Input1.Text = String.Format("{0:###,###,###,##0}", Decimal.Subtract(Decimal.Parse(Block14Input2.Text), Decimal.Parse(Block14Input3.Text)))
        '***合計*********************************************************************
        If _division = 1 Then
            ' When _division is 1, the grand totals are built forward. Each Block15 box = Block1 +
            ' Block11 + Block12 + Block13 + Block14 for that column, replacing whatever was typed
            ' in Block15. Block1 boxes are not validated in this method, so they must already hold
            ' text Decimal.Parse accepts or these lines throw.
            Block15Input2.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Block1Input2.Text) + Decimal.Parse(Block11Input2.Text) + Decimal.Parse(Block12Input2.Text) + Decimal.Parse(Block13Input2.Text) + Decimal.Parse(Block14Input2.Text))
            ' For example, Block1Input3 100,000 plus Block11Input3 500,000 and zeros in Blocks 12
            ' to 14 gives Block15Input3 600,000, which Block15Input1 then subtracts from
            ' Block15Input2.
            Block15Input3.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Block1Input3.Text) + Decimal.Parse(Block11Input3.Text) + Decimal.Parse(Block12Input3.Text) + Decimal.Parse(Block13Input3.Text) + Decimal.Parse(Block14Input3.Text))
            ' Block15Input4 is rebuilt here from validated boxes and from Block1Input4, which this
            ' method never checks.
            Block15Input4.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Block1Input4.Text) + Decimal.Parse(Block11Input4.Text) + Decimal.Parse(Block12Input4.Text) + Decimal.Parse(Block13Input4.Text) + Decimal.Parse(Block14Input4.Text))
            ' The sum runs in Decimal, so the five addends combine exactly before the single
            ' formatting step.
            Block15Input5.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Block1Input5.Text) + Decimal.Parse(Block11Input5.Text) + Decimal.Parse(Block12Input5.Text) + Decimal.Parse(Block13Input5.Text) + Decimal.Parse(Block14Input5.Text))
            Block15Input6.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Block1Input6.Text) + Decimal.Parse(Block11Input6.Text) + Decimal.Parse(Block12Input6.Text) + Decimal.Parse(Block13Input6.Text) + Decimal.Parse(Block14Input6.Text))
            ' Block15Input7 is the last forward total. After this branch, Block15Check2 reads it
            ' together with Block15Input3 and Block15Input6.
            Block15Input7.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Block1Input7.Text) + Decimal.Parse(Block11Input7.Text) + Decimal.Parse(Block12Input7.Text) + Decimal.Parse(Block13Input7.Text) + Decimal.Parse(Block14Input7.Text))
        Else
            ' For any other _division, the grand totals are kept as typed and Block1 is solved
            ' backwards as Block15 − Block14 − Block13 − Block12 − Block11. For example, 5,000,000
            ' − 0 − 0 − 0 − 3,000,000 = 2,000,000. A negative result is kept and shown with a
            ' minus sign. Either branch leaves Block15 = Block1 + Block11 + Block12 + Block13 +
            ' Block14 in every column.
            Block1Input2.Text = String.Format("{0:###,###,###,##0}", Decimal.Subtract(Decimal.Subtract(Decimal.Subtract(Decimal.Subtract(Decimal.Parse(Block15Input2.Text), Decimal.Parse(Block14Input2.Text)), Decimal.Parse(Block13Input2.Text)), Decimal.Parse(Block12Input2.Text)), Decimal.Parse(Block11Input2.Text)))
            ' For example, Block15Input3 800,000 less 0, 0 and 0 for Blocks 14 to 12 and 500,000
            ' for Block11 gives Block1Input3 300,000.
            Block1Input3.Text = String.Format("{0:###,###,###,##0}", Decimal.Subtract(Decimal.Subtract(Decimal.Subtract(Decimal.Subtract(Decimal.Parse(Block15Input3.Text), Decimal.Parse(Block14Input3.Text)), Decimal.Parse(Block13Input3.Text)), Decimal.Parse(Block12Input3.Text)), Decimal.Parse(Block11Input3.Text)))
            ' Block1Input4 is overwritten here from Block15 and the other rows, so anything typed
            ' into it earlier has no effect in this branch.
            Block1Input4.Text = String.Format("{0:###,###,###,##0}", Decimal.Subtract(Decimal.Subtract(Decimal.Subtract(Decimal.Subtract(Decimal.Parse(Block15Input4.Text), Decimal.Parse(Block14Input4.Text)), Decimal.Parse(Block13Input4.Text)), Decimal.Parse(Block12Input4.Text)), Decimal.Parse(Block11Input4.Text)))
            Block1Input5.Text = String.Format("{0:###,###,###,##0}", Decimal.Subtract(Decimal.Subtract(Decimal.Subtract(Decimal.Subtract(Decimal.Parse(Block15Input5.Text), Decimal.Parse(Block14Input5.Text)), Decimal.Parse(Block13Input5.Text)), Decimal.Parse(Block12Input5.Text)), Decimal.Parse(Block11Input5.Text)))
            ' Block1Input6 is solved column by column, just like Input2 to Input5. It never mixes
            ' figures from different columns.
            Block1Input6.Text = String.Format("{0:###,###,###,##0}", Decimal.Subtract(Decimal.Subtract(Decimal.Subtract(Decimal.Subtract(Decimal.Parse(Block15Input6.Text), Decimal.Parse(Block14Input6.Text)), Decimal.Parse(Block13Input6.Text)), Decimal.Parse(Block12Input6.Text)), Decimal.Parse(Block11Input6.Text)))
            ' Block1Input7 is the last backward result. Block1Check2 reads it together with
            ' Block1Input3 and Block1Input6 just below.
            Block1Input7.Text = String.Format("{0:###,###,###,##0}", Decimal.Subtract(Decimal.Subtract(Decimal.Subtract(Decimal.Subtract(Decimal.Parse(Block15Input7.Text), Decimal.Parse(Block14Input7.Text)), Decimal.Parse(Block13Input7.Text)), Decimal.Parse(Block12Input7.Text)), Decimal.Parse(Block11Input7.Text)))
        End If

        '***差引合計金額*********************************************************************
        Block15Input1.Text = String.Format("{0:###,###,###,##0}", Decimal.Subtract(Decimal.Parse(Block15Input2.Text), Decimal.Parse(Block15Input3.Text)))
        '***合算 課税対象（A－B－J－K）*********************************************************************
        Block1Input1.Text = String.Format("{0:###,###,###,##0}", Decimal.Subtract(Decimal.Parse(Block1Input2.Text), Decimal.Parse(Block1Input3.Text)))

        '***所得（給与に必要経費がある場合）*********************************************************************
        Block1Check1.Text = If(Decimal.Subtract(Decimal.Parse(Block1Input2.Text), Decimal.Subtract(Decimal.Parse(Block1Input4.Text), Decimal.Parse(Block1Input5.Text))) <> 0, "×", "")
        ' The two differences above and all of these marks run after the totals branch, so they
        ' use the final Block1 and Block15 figures, including any Block1 values just solved
        ' backwards. The rule for every CheckN1 is "×" when Input2 differs from Input4 − Input5.
        ' The rule for every CheckN2 is "×" when Input3 differs from Input6 − Input7. For example,
        ' with Input4 1,000,000 and Input5 200,000, an Input2 of 800,000 leaves the mark blank,
        ' while 750,000 gives "×".
        Block1Check2.Text = If(Decimal.Subtract(Decimal.Parse(Block1Input3.Text), Decimal.Subtract(Decimal.Parse(Block1Input6.Text), Decimal.Parse(Block1Input7.Text))) <> 0, "×", "")

        '***合算 課税対象（A－B－J－K）*********************************************************************
        Block2Check1.Text = If(Decimal.Subtract(Decimal.Parse(Block2Input2.Text), Decimal.Subtract(Decimal.Parse(Block2Input4.Text), Decimal.Parse(Block2Input5.Text))) <> 0, "×", "")
        ' Blocks 2 to 10 are compared on their own figures as typed. A box that failed the numeric
        ' test is now 0 and is compared as 0, so it usually produces a mark as well.
        Block2Check2.Text = If(Decimal.Subtract(Decimal.Parse(Block2Input3.Text), Decimal.Subtract(Decimal.Parse(Block2Input6.Text), Decimal.Parse(Block2Input7.Text))) <> 0, "×", "")
        ' Writing "" rather than leaving the text as it was clears a mark left by an earlier run
        ' once the row reconciles.
        Block3Check1.Text = If(Decimal.Subtract(Decimal.Parse(Block3Input2.Text), Decimal.Subtract(Decimal.Parse(Block3Input4.Text), Decimal.Parse(Block3Input5.Text))) <> 0, "×", "")
        ' For example, Block3Input3 200,000 against Block3Input6 250,000 minus Block3Input7 50,000
        ' gives 200,000 − 200,000 = 0, so the mark is blank.
        Block3Check2.Text = If(Decimal.Subtract(Decimal.Parse(Block3Input3.Text), Decimal.Subtract(Decimal.Parse(Block3Input6.Text), Decimal.Parse(Block3Input7.Text))) <> 0, "×", "")
        Block4Check1.Text = If(Decimal.Subtract(Decimal.Parse(Block4Input2.Text), Decimal.Subtract(Decimal.Parse(Block4Input4.Text), Decimal.Parse(Block4Input5.Text))) <> 0, "×", "")
        Block4Check2.Text = If(Decimal.Subtract(Decimal.Parse(Block4Input3.Text), Decimal.Subtract(Decimal.Parse(Block4Input6.Text), Decimal.Parse(Block4Input7.Text))) <> 0, "×", "")
        ' The comparison is exact, so a difference of just 1 marks the row, for example 800,001
        ' against 800,000.
        Block5Check1.Text = If(Decimal.Subtract(Decimal.Parse(Block5Input2.Text), Decimal.Subtract(Decimal.Parse(Block5Input4.Text), Decimal.Parse(Block5Input5.Text))) <> 0, "×", "")
        Block5Check2.Text = If(Decimal.Subtract(Decimal.Parse(Block5Input3.Text), Decimal.Subtract(Decimal.Parse(Block5Input6.Text), Decimal.Parse(Block5Input7.Text))) <> 0, "×", "")
        Block6Check1.Text = If(Decimal.Subtract(Decimal.Parse(Block6Input2.Text), Decimal.Subtract(Decimal.Parse(Block6Input4.Text), Decimal.Parse(Block6Input5.Text))) <> 0, "×", "")
        ' The order of the mark lines does not matter, because none of them reads a mark. Each
        ' reads only the Input boxes settled above.
        Block6Check2.Text = If(Decimal.Subtract(Decimal.Parse(Block6Input3.Text), Decimal.Subtract(Decimal.Parse(Block6Input6.Text), Decimal.Parse(Block6Input7.Text))) <> 0, "×", "")
        Block7Check1.Text = If(Decimal.Subtract(Decimal.Parse(Block7Input2.Text), Decimal.Subtract(Decimal.Parse(Block7Input4.Text), Decimal.Parse(Block7Input5.Text))) <> 0, "×", "")
        Block7Check2.Text = If(Decimal.Subtract(Decimal.Parse(Block7Input3.Text), Decimal.Subtract(Decimal.Parse(Block7Input6.Text), Decimal.Parse(Block7Input7.Text))) <> 0, "×", "")
        ' A mark does not change any figure or the result of the method. It only tells the user
        ' that this row does not reconcile.
        Block8Check1.Text = If(Decimal.Subtract(Decimal.Parse(Block8Input2.Text), Decimal.Subtract(Decimal.Parse(Block8Input4.Text), Decimal.Parse(Block8Input5.Text))) <> 0, "×", "")
        Block8Check2.Text = If(Decimal.Subtract(Decimal.Parse(Block8Input3.Text), Decimal.Subtract(Decimal.Parse(Block8Input6.Text), Decimal.Parse(Block8Input7.Text))) <> 0, "×", "")
        Block9Check1.Text = If(Decimal.Subtract(Decimal.Parse(Block9Input2.Text), Decimal.Subtract(Decimal.Parse(Block9Input4.Text), Decimal.Parse(Block9Input5.Text))) <> 0, "×", "")
        ' The mark is written as the literal "×", so anything that tests these controls must
        ' compare against that exact text.
        Block9Check2.Text = If(Decimal.Subtract(Decimal.Parse(Block9Input3.Text), Decimal.Subtract(Decimal.Parse(Block9Input6.Text), Decimal.Parse(Block9Input7.Text))) <> 0, "×", "")
        Block10Check1.Text = If(Decimal.Subtract(Decimal.Parse(Block10Input2.Text), Decimal.Subtract(Decimal.Parse(Block10Input4.Text), Decimal.Parse(Block10Input5.Text))) <> 0, "×", "")
        ' Block10Check2 is the last per-row mark. Block11Check2, which follows, cannot contradict
        ' the nine row marks above it when they are all blank.
        Block10Check2.Text = If(Decimal.Subtract(Decimal.Parse(Block10Input3.Text), Decimal.Subtract(Decimal.Parse(Block10Input6.Text), Decimal.Parse(Block10Input7.Text))) <> 0, "×", "")

        '***一時所得（一時所得に必要経費がある場合の入力チェック）*********************************************************************
        Block11Check1.Text = If(Decimal.Subtract(Decimal.Parse(Block11Input2.Text), Decimal.Subtract(Decimal.Parse(Block11Input4.Text), Decimal.Parse(Block11Input5.Text))) <> 0, "×", "")
        ' Every Block11 figure is a column sum over blocks 2 to 10, and the rule is a plain
        ' difference. So this mark cannot appear when all of those rows reconcile. Rows that are
        ' off in opposite directions by the same amount cancel and leave it blank, for example one
        ' row 100 over and another 100 under.
        Block11Check2.Text = If(Decimal.Subtract(Decimal.Parse(Block11Input3.Text), Decimal.Subtract(Decimal.Parse(Block11Input6.Text), Decimal.Parse(Block11Input7.Text))) <> 0, "×", "")

        '***山林（山林に必要経費がある場合の入力チェック）*********************************************************************
        Block12Check1.Text = If(Decimal.Subtract(Decimal.Parse(Block12Input2.Text), Decimal.Subtract(Decimal.Parse(Block12Input4.Text), Decimal.Parse(Block12Input5.Text))) <> 0, "×", "")
        ' Block12Check2 compares Block12Input3 with Block12Input6 − Block12Input7, for example
        ' 100,000 against 150,000 − 50,000 leaves it blank.
        Block12Check2.Text = If(Decimal.Subtract(Decimal.Parse(Block12Input3.Text), Decimal.Subtract(Decimal.Parse(Block12Input6.Text), Decimal.Parse(Block12Input7.Text))) <> 0, "×", "")

        '***退職（退職に必要経費がある場合の入力チェック）*********************************************************************
        Block13Check1.Text = If(Decimal.Subtract(Decimal.Parse(Block13Input2.Text), Decimal.Subtract(Decimal.Parse(Block13Input4.Text), Decimal.Parse(Block13Input5.Text))) <> 0, "×", "")
        ' Block13Check2 follows the same rule, using only Block13's own figures as validated
        ' above.
        Block13Check2.Text = If(Decimal.Subtract(Decimal.Parse(Block13Input3.Text), Decimal.Subtract(Decimal.Parse(Block13Input6.Text), Decimal.Parse(Block13Input7.Text))) <> 0, "×", "")

        '***株式（株式に必要経費がある場合の入力チェック）*********************************************************************
        Block14Check1.Text = If(Decimal.Subtract(Decimal.Parse(Block14Input2.Text), Decimal.Subtract(Decimal.Parse(Block14Input4.Text), Decimal.Parse(Block14Input5.Text))) <> 0, "×", "")
        ' Block14Check2 is the last row mark before the Block15 pair. It is based only on
        ' Block14's rewritten boxes.
        Block14Check2.Text = If(Decimal.Subtract(Decimal.Parse(Block14Input3.Text), Decimal.Subtract(Decimal.Parse(Block14Input6.Text), Decimal.Parse(Block14Input7.Text))) <> 0, "×", "")

        '***合計金額（合計を求める場合）*********************************************************************
        Block15Check1.Text = If(Decimal.Subtract(Decimal.Parse(Block15Input2.Text), Decimal.Subtract(Decimal.Parse(Block15Input4.Text), Decimal.Parse(Block15Input5.Text))) <> 0, "×", "")
        ' When _division is 1, the Block15 figures are sums of Block1 and Blocks 11 to 14, so this
        ' mark follows from those rows in the same way as for Block11. Otherwise Block1 is solved
        ' backwards from Block15. When Blocks 11 to 14 reconcile, Block1 and Block15 then carry
        ' the same mismatch and are marked together.
        Block15Check2.Text = If(Decimal.Subtract(Decimal.Parse(Block15Input3.Text), Decimal.Subtract(Decimal.Parse(Block15Input6.Text), Decimal.Parse(Block15Input7.Text))) <> 0, "×", "")

        ' Only a non-numeric entry makes the method fail, and a "×" mark alone still lets it
        ' return True. Before the message is shown, every box has already been rewritten and every
        ' total recalculated, with 0 in place of each bad entry.
        If bFocusFlg = True Then
            ' The message text is the same whatever failed, so the focused box is the only pointer
            ' to the first bad entry. Other zeroed boxes can be found only by looking.
            ShowMessageBox("データチェック", "入力内容を確認して下さい。")
            ' fCtl is set whenever bFocusFlg is True, so focus goes to the first failing box in
            ' the order checked.
            fCtl.Focus()
            ' By the time False comes back, the page already shows the zeroed boxes, the fresh
            ' totals and the updated marks.
            Return False
        End If

        ' True means every checked box held a number. Any "×" marks set above stay on the page for
        ' the user to see.
        Return True

    End Function

End Class
