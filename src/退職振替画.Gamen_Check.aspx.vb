Imports System.Data.SqlClient
Imports System.Web.UI.WebControls

Partial Public Class 退職振替画

    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Normalizes and validates every input box on the screen, then recomputes all balances and
    ''' totals from the normalized text. It returns True only when every box held a number.
    ''' Otherwise it shows one warning, moves focus to the first failing box and returns False. The
    ''' recalculation runs in both cases, so derived boxes always match the input boxes as they now
    ''' read.
    ''' </summary>
    Private Function Gamen_Check() As Boolean

        ' The same title and message serve every failing box.
        Const sMsgTitle As String = "データチェック"
        ' Both texts are constants, so the single warning can never name the failing box or repeat
        ' its value. The only pointer the user gets to the problem is the focus move made at the
        ' very end, after every total has been recomputed.
        Const sMsg As String = "入力内容を確認して下さい。"

        ' B_Flg records that at least one box failed. It also guards the obj_Focus assignment, so
        ' only the first failing box in checking order is kept.
        Dim B_Flg As Boolean = False
        ' Stays Nothing when every box is valid. It is dereferenced only when B_Flg is True, and
        ' B_Flg is never set without this being assigned at the same time.
        Dim obj_Focus As TextBox = Nothing
        ' The result stays False unless the last line is reached; the early Exit Function on a
        ' failure relies on this.
        Gamen_Check = False


        ' Full-width digits are turned into ordinary ones before the IsNumeric test, so "１２３"
        ' becomes "123" and passes. The same convert, test, then replace-or-reformat pattern
        ' repeats for every input box below. Their order decides which failing box receives focus.
        ' Row1Input is the first of ten rows summed into ExtraInput1 to ExtraInput5.
        Row1Input1.Text = StrConv(Row1Input1.Text, VbStrConv.Narrow)
        ' An empty box is not numeric, so a blank entry is replaced by 0 and still counts as a
        ' failure that raises the warning. Text already shaped like "1,234" by an earlier run
        ' passes and is reformatted to the same text, so running this check again on every
        ' postback leaves valid boxes unchanged.
        If Not IsNumeric(Row1Input1.Text) Then
            ' The box is overwritten with 0 so that the Decimal.Parse calls below can read it; the
            ' user then sees 0 in place of what was typed. The Integer 0 becomes the string "0" on
            ' assignment.
            Row1Input1.Text = 0
            ' Once set, later failures leave obj_Focus pointing at the first one.
            If Not B_Flg Then
                ' B_Flg is set once here and never cleared for the rest of the call. A failure in
                ' any box therefore reaches the final If, even when every box checked after it
                ' passes.
                B_Flg = True
                ' The TextBox itself is stored, not its text. The later Focus call therefore
                ' reaches this control even though its content has just been replaced with 0.
                obj_Focus = Row1Input1
            End If
        Else
            ' Reformatting drops any fraction, rounding halves away from zero, and inserts group
            ' separators: 1234567.5 becomes "1,234,568" and "-1500" becomes "-1,500". Numbers
            ' wider than the pattern still show all their digits, and zero shows as "0" because of
            ' the final 0 placeholder. Every calculation further down parses this rounded text,
            ' not what was typed, so balances and totals are built from whole numbers only.
            Row1Input1.Text = String.Format("{0:###,###,###,##0}", CDec(Row1Input1.Text))
        End If

        ' Column 2 is the first amount subtracted in the row balance. A blank entry here becomes
        ' 0, so Row1Input4 then equals Row1Input1 minus Row1Input3 alone: 1,000 - 0 - 200 gives
        ' "800".
        Row1Input2.Text = StrConv(Row1Input2.Text, VbStrConv.Narrow)
        If Not IsNumeric(Row1Input2.Text) Then
            Row1Input2.Text = 0
            If Not B_Flg Then
                B_Flg = True
                obj_Focus = Row1Input2
            End If
        Else
            Row1Input2.Text = String.Format("{0:###,###,###,##0}", CDec(Row1Input2.Text))
        End If

        ' With Row1Input1 at 1,000, Row1Input2 at 300 and a full-width "２００" typed here, narrowing
        ' gives "200" and the test passes. Row1Input4 is then set to "500".
        Row1Input3.Text = StrConv(Row1Input3.Text, VbStrConv.Narrow)
        If Not IsNumeric(Row1Input3.Text) Then
            Row1Input3.Text = 0
            If Not B_Flg Then
                B_Flg = True
                obj_Focus = Row1Input3
            End If
        Else
            ' Passing the text through CDec and back through the format turns anything IsNumeric
            ' accepted into plain grouped digits. Decimal.Parse depends on that shape when it
            ' reads this box further down.
            Row1Input3.Text = String.Format("{0:###,###,###,##0}", CDec(Row1Input3.Text))
        End If

        ' Column 4 of each row is not checked here because it is derived and overwritten below.
        ' Column 5 is entered and validated like columns 1 to 3, but it takes no part in any row
        ' balance.
        Row1Input5.Text = StrConv(Row1Input5.Text, VbStrConv.Narrow)
        ' Column 5 values are only summed column-wise into ExtraInput5, Group4Input5 and
        ' Group6Input5.
        If Not IsNumeric(Row1Input5.Text) Then
            ' Writing zero here lowers ExtraInput5, and through it Group6Input5, by whatever had
            ' been typed. Row1Input4 does not change, because column 5 takes no part in the
            ' balance.
            Row1Input5.Text = 0
            If Not B_Flg Then
                B_Flg = True
                obj_Focus = Row1Input5
            End If
        Else
            Row1Input5.Text = String.Format("{0:###,###,###,##0}", CDec(Row1Input5.Text))
        End If


        ' This is the second row of the first block. A bad box here receives focus only when all
        ' four Row1Input boxes passed; otherwise obj_Focus already holds the earlier failure.
        ElderlyInput1.Text = StrConv(ElderlyInput1.Text, VbStrConv.Narrow)
        If Not IsNumeric(ElderlyInput1.Text) Then
            ElderlyInput1.Text = 0
            If Not B_Flg Then
                B_Flg = True
                obj_Focus = ElderlyInput1
            End If
        Else
            ElderlyInput1.Text = String.Format("{0:###,###,###,##0}", CDec(ElderlyInput1.Text))
        End If

        ' ElderlyInput2 and ElderlyInput3 are the two amounts taken from ElderlyInput1 to give
        ' ElderlyInput4. Each is also added into ExtraInput2 or ExtraInput3 respectively.
        ElderlyInput2.Text = StrConv(ElderlyInput2.Text, VbStrConv.Narrow)
        If Not IsNumeric(ElderlyInput2.Text) Then
            ElderlyInput2.Text = 0
            If Not B_Flg Then
                B_Flg = True
                obj_Focus = ElderlyInput2
            End If
        Else
            ElderlyInput2.Text = String.Format("{0:###,###,###,##0}", CDec(ElderlyInput2.Text))
        End If

        ' Worked case for this row: with 5,000 in ElderlyInput1, 1,200 in ElderlyInput2 and 800
        ' here, ElderlyInput4 later shows "3,000", and each of the three values is added into its
        ' own ExtraInput column total.
        ElderlyInput3.Text = StrConv(ElderlyInput3.Text, VbStrConv.Narrow)
        If Not IsNumeric(ElderlyInput3.Text) Then
            ElderlyInput3.Text = 0
            If Not B_Flg Then
                B_Flg = True
                obj_Focus = ElderlyInput3
            End If
        Else
            ElderlyInput3.Text = String.Format("{0:###,###,###,##0}", CDec(ElderlyInput3.Text))
        End If

        ElderlyInput5.Text = StrConv(ElderlyInput5.Text, VbStrConv.Narrow)
        If Not IsNumeric(ElderlyInput5.Text) Then
            ElderlyInput5.Text = 0
            If Not B_Flg Then
                B_Flg = True
                obj_Focus = ElderlyInput5
            End If
        Else
            ElderlyInput5.Text = String.Format("{0:###,###,###,##0}", CDec(ElderlyInput5.Text))
        End If


        ' This is the third first-block row. Despite the different naming style, Section3Field1 to
        ' 3 and 5 follow the same path as the Row1Input boxes: each column feeds the ExtraInput
        ' total with the same number.
        Section3Field1.Text = StrConv(Section3Field1.Text, VbStrConv.Narrow)
        If Not IsNumeric(Section3Field1.Text) Then
            Section3Field1.Text = 0
            If Not B_Flg Then
                B_Flg = True
                obj_Focus = Section3Field1
            End If
        Else
            Section3Field1.Text = String.Format("{0:###,###,###,##0}", CDec(Section3Field1.Text))
        End If

        Section3Field2.Text = StrConv(Section3Field2.Text, VbStrConv.Narrow)
        If Not IsNumeric(Section3Field2.Text) Then
            Section3Field2.Text = 0
            If Not B_Flg Then
                B_Flg = True
                obj_Focus = Section3Field2
            End If
        Else
            Section3Field2.Text = String.Format("{0:###,###,###,##0}", CDec(Section3Field2.Text))
        End If

        Section3Field3.Text = StrConv(Section3Field3.Text, VbStrConv.Narrow)
        If Not IsNumeric(Section3Field3.Text) Then
            Section3Field3.Text = 0
            If Not B_Flg Then
                B_Flg = True
                obj_Focus = Section3Field3
            End If
        Else
            Section3Field3.Text = String.Format("{0:###,###,###,##0}", CDec(Section3Field3.Text))
        End If

        Section3Field5.Text = StrConv(Section3Field5.Text, VbStrConv.Narrow)
        If Not IsNumeric(Section3Field5.Text) Then
            Section3Field5.Text = 0
            If Not B_Flg Then
                B_Flg = True
                obj_Focus = Section3Field5
            End If
        Else
            Section3Field5.Text = String.Format("{0:###,###,###,##0}", CDec(Section3Field5.Text))
        End If


        ' This row uses the InfantInput12, 22, 32, 42 and 52 names and belongs to the first block,
        ' which is summed into ExtraInput. InfantInput1 to InfantInput5 further down are a
        ' different row in the second block. Swapping the two sets of names would move amounts
        ' from one block's totals into the other's.
        InfantInput12.Text = StrConv(InfantInput12.Text, VbStrConv.Narrow)
        ' When InfantInput12 fails it becomes 0, so InfantInput42 becomes 0 minus InfantInput22
        ' minus InfantInput32. With 40 and 10 in those boxes, the balance shows "-50" on the same
        ' screen as the warning.
        If Not IsNumeric(InfantInput12.Text) Then
            InfantInput12.Text = 0
            If Not B_Flg Then
                B_Flg = True
                obj_Focus = InfantInput12
            End If
        Else
            InfantInput12.Text = String.Format("{0:###,###,###,##0}", CDec(InfantInput12.Text))
        End If

        ' InfantInput22 is column 2 of the first-block infant row and goes into ExtraInput2. Its
        ' second-block counterpart, InfantInput2, goes into Group4Input2 instead.
        InfantInput22.Text = StrConv(InfantInput22.Text, VbStrConv.Narrow)
        If Not IsNumeric(InfantInput22.Text) Then
            InfantInput22.Text = 0
            If Not B_Flg Then
                B_Flg = True
                obj_Focus = InfantInput22
            End If
        Else
            InfantInput22.Text = String.Format("{0:###,###,###,##0}", CDec(InfantInput22.Text))
        End If

        InfantInput32.Text = StrConv(InfantInput32.Text, VbStrConv.Narrow)
        If Not IsNumeric(InfantInput32.Text) Then
            InfantInput32.Text = 0
            If Not B_Flg Then
                B_Flg = True
                obj_Focus = InfantInput32
            End If
        Else
            InfantInput32.Text = String.Format("{0:###,###,###,##0}", CDec(InfantInput32.Text))
        End If

        ' InfantInput52 is the column 5 box of this first-block row and is added into ExtraInput5.
        ' InfantInput5, checked later, goes into Group4Input5 instead, and both values finally
        ' meet in Group6Input5.
        InfantInput52.Text = StrConv(InfantInput52.Text, VbStrConv.Narrow)
        If Not IsNumeric(InfantInput52.Text) Then
            InfantInput52.Text = 0
            If Not B_Flg Then
                B_Flg = True
                obj_Focus = InfantInput52
            End If
        Else
            InfantInput52.Text = String.Format("{0:###,###,###,##0}", CDec(InfantInput52.Text))
        End If


        ' This is the fifth first-block row. Its boxes can take focus only when all sixteen boxes
        ' of the four rows above passed, since the checks run strictly in the order written.
        MotherInput1.Text = StrConv(MotherInput1.Text, VbStrConv.Narrow)
        If Not IsNumeric(MotherInput1.Text) Then
            MotherInput1.Text = 0
            If Not B_Flg Then
                B_Flg = True
                obj_Focus = MotherInput1
            End If
        Else
            MotherInput1.Text = String.Format("{0:###,###,###,##0}", CDec(MotherInput1.Text))
        End If

        MotherInput2.Text = StrConv(MotherInput2.Text, VbStrConv.Narrow)
        If Not IsNumeric(MotherInput2.Text) Then
            MotherInput2.Text = 0
            If Not B_Flg Then
                B_Flg = True
                obj_Focus = MotherInput2
            End If
        Else
            MotherInput2.Text = String.Format("{0:###,###,###,##0}", CDec(MotherInput2.Text))
        End If

        MotherInput3.Text = StrConv(MotherInput3.Text, VbStrConv.Narrow)
        If Not IsNumeric(MotherInput3.Text) Then
            MotherInput3.Text = 0
            If Not B_Flg Then
                B_Flg = True
                obj_Focus = MotherInput3
            End If
        Else
            MotherInput3.Text = String.Format("{0:###,###,###,##0}", CDec(MotherInput3.Text))
        End If

        MotherInput5.Text = StrConv(MotherInput5.Text, VbStrConv.Narrow)
        If Not IsNumeric(MotherInput5.Text) Then
            MotherInput5.Text = 0
            If Not B_Flg Then
                B_Flg = True
                obj_Focus = MotherInput5
            End If
        Else
            MotherInput5.Text = String.Format("{0:###,###,###,##0}", CDec(MotherInput5.Text))
        End If


        ' This is the sixth first-block row. Separators typed in full width, as in "１，５００", are
        ' narrowed along with the digits, so the text becomes "1,500", passes the test and is
        ' written back unchanged.
        Section6Field1.Text = StrConv(Section6Field1.Text, VbStrConv.Narrow)
        If Not IsNumeric(Section6Field1.Text) Then
            Section6Field1.Text = 0
            If Not B_Flg Then
                B_Flg = True
                obj_Focus = Section6Field1
            End If
        Else
            Section6Field1.Text = String.Format("{0:###,###,###,##0}", CDec(Section6Field1.Text))
        End If

        Section6Field2.Text = StrConv(Section6Field2.Text, VbStrConv.Narrow)
        If Not IsNumeric(Section6Field2.Text) Then
            Section6Field2.Text = 0
            If Not B_Flg Then
                B_Flg = True
                obj_Focus = Section6Field2
            End If
        Else
            Section6Field2.Text = String.Format("{0:###,###,###,##0}", CDec(Section6Field2.Text))
        End If

        Section6Field3.Text = StrConv(Section6Field3.Text, VbStrConv.Narrow)
        If Not IsNumeric(Section6Field3.Text) Then
            Section6Field3.Text = 0
            If Not B_Flg Then
                B_Flg = True
                obj_Focus = Section6Field3
            End If
        Else
            Section6Field3.Text = String.Format("{0:###,###,###,##0}", CDec(Section6Field3.Text))
        End If

        Section6Field5.Text = StrConv(Section6Field5.Text, VbStrConv.Narrow)
        If Not IsNumeric(Section6Field5.Text) Then
            Section6Field5.Text = 0
            If Not B_Flg Then
                B_Flg = True
                obj_Focus = Section6Field5
            End If
        Else
            Section6Field5.Text = String.Format("{0:###,###,###,##0}", CDec(Section6Field5.Text))
        End If


        ' This is the seventh first-block row. A decimal entry such as 99.6 is stored as "100",
        ' and OtherInput4 and ExtraInput1 are then built from 100, not from the 99.6 that was
        ' typed.
        OtherInput1.Text = StrConv(OtherInput1.Text, VbStrConv.Narrow)
        If Not IsNumeric(OtherInput1.Text) Then
            OtherInput1.Text = 0
            If Not B_Flg Then
                B_Flg = True
                obj_Focus = OtherInput1
            End If
        Else
            OtherInput1.Text = String.Format("{0:###,###,###,##0}", CDec(OtherInput1.Text))
        End If

        OtherInput2.Text = StrConv(OtherInput2.Text, VbStrConv.Narrow)
        If Not IsNumeric(OtherInput2.Text) Then
            OtherInput2.Text = 0
            If Not B_Flg Then
                B_Flg = True
                obj_Focus = OtherInput2
            End If
        Else
            OtherInput2.Text = String.Format("{0:###,###,###,##0}", CDec(OtherInput2.Text))
        End If

        OtherInput3.Text = StrConv(OtherInput3.Text, VbStrConv.Narrow)
        If Not IsNumeric(OtherInput3.Text) Then
            OtherInput3.Text = 0
            If Not B_Flg Then
                B_Flg = True
                obj_Focus = OtherInput3
            End If
        Else
            OtherInput3.Text = String.Format("{0:###,###,###,##0}", CDec(OtherInput3.Text))
        End If

        OtherInput5.Text = StrConv(OtherInput5.Text, VbStrConv.Narrow)
        If Not IsNumeric(OtherInput5.Text) Then
            OtherInput5.Text = 0
            If Not B_Flg Then
                B_Flg = True
                obj_Focus = OtherInput5
            End If
        Else
            OtherInput5.Text = String.Format("{0:###,###,###,##0}", CDec(OtherInput5.Text))
        End If


        ' This is the eighth first-block row. A negative entry keeps its sign: with Other1Input1
        ' at 500, "-300" in Other1Input2 and 0 in Other1Input3, the balance subtracts the negative
        ' and Other1Input4 becomes "800".
        Other1Input1.Text = StrConv(Other1Input1.Text, VbStrConv.Narrow)
        If Not IsNumeric(Other1Input1.Text) Then
            Other1Input1.Text = 0
            If Not B_Flg Then
                B_Flg = True
                obj_Focus = Other1Input1
            End If
        Else
            Other1Input1.Text = String.Format("{0:###,###,###,##0}", CDec(Other1Input1.Text))
        End If

        Other1Input2.Text = StrConv(Other1Input2.Text, VbStrConv.Narrow)
        If Not IsNumeric(Other1Input2.Text) Then
            Other1Input2.Text = 0
            If Not B_Flg Then
                B_Flg = True
                obj_Focus = Other1Input2
            End If
        Else
            Other1Input2.Text = String.Format("{0:###,###,###,##0}", CDec(Other1Input2.Text))
        End If

        Other1Input3.Text = StrConv(Other1Input3.Text, VbStrConv.Narrow)
        If Not IsNumeric(Other1Input3.Text) Then
            Other1Input3.Text = 0
            If Not B_Flg Then
                B_Flg = True
                obj_Focus = Other1Input3
            End If
        Else
            Other1Input3.Text = String.Format("{0:###,###,###,##0}", CDec(Other1Input3.Text))
        End If

        Other1Input5.Text = StrConv(Other1Input5.Text, VbStrConv.Narrow)
        If Not IsNumeric(Other1Input5.Text) Then
            Other1Input5.Text = 0
            If Not B_Flg Then
                B_Flg = True
                obj_Focus = Other1Input5
            End If
        Else
            Other1Input5.Text = String.Format("{0:###,###,###,##0}", CDec(Other1Input5.Text))
        End If


        ' This is the ninth first-block row. Leaving all four boxes blank produces four failures,
        ' but at most Other2Input1 can take focus, and only if no earlier box failed. The row's
        ' balance then reads "0".
        Other2Input1.Text = StrConv(Other2Input1.Text, VbStrConv.Narrow)
        If Not IsNumeric(Other2Input1.Text) Then
            Other2Input1.Text = 0
            If Not B_Flg Then
                B_Flg = True
                obj_Focus = Other2Input1
            End If
        Else
            Other2Input1.Text = String.Format("{0:###,###,###,##0}", CDec(Other2Input1.Text))
        End If

        Other2Input2.Text = StrConv(Other2Input2.Text, VbStrConv.Narrow)
        If Not IsNumeric(Other2Input2.Text) Then
            Other2Input2.Text = 0
            If Not B_Flg Then
                B_Flg = True
                obj_Focus = Other2Input2
            End If
        Else
            Other2Input2.Text = String.Format("{0:###,###,###,##0}", CDec(Other2Input2.Text))
        End If

        Other2Input3.Text = StrConv(Other2Input3.Text, VbStrConv.Narrow)
        If Not IsNumeric(Other2Input3.Text) Then
            Other2Input3.Text = 0
            If Not B_Flg Then
                B_Flg = True
                obj_Focus = Other2Input3
            End If
        Else
            Other2Input3.Text = String.Format("{0:###,###,###,##0}", CDec(Other2Input3.Text))
        End If

        Other2Input5.Text = StrConv(Other2Input5.Text, VbStrConv.Narrow)
        If Not IsNumeric(Other2Input5.Text) Then
            Other2Input5.Text = 0
            If Not B_Flg Then
                B_Flg = True
                obj_Focus = Other2Input5
            End If
        Else
            Other2Input5.Text = String.Format("{0:###,###,###,##0}", CDec(Other2Input5.Text))
        End If


        ' Last of the ten first-block rows; GeneralInput4 is derived below like the other
        ' balances.
        GeneralInput1.Text = StrConv(GeneralInput1.Text, VbStrConv.Narrow)
        If Not IsNumeric(GeneralInput1.Text) Then
            GeneralInput1.Text = 0
            If Not B_Flg Then
                B_Flg = True
                obj_Focus = GeneralInput1
            End If
        Else
            GeneralInput1.Text = String.Format("{0:###,###,###,##0}", CDec(GeneralInput1.Text))
        End If

        GeneralInput2.Text = StrConv(GeneralInput2.Text, VbStrConv.Narrow)
        If Not IsNumeric(GeneralInput2.Text) Then
            GeneralInput2.Text = 0
            If Not B_Flg Then
                B_Flg = True
                obj_Focus = GeneralInput2
            End If
        Else
            GeneralInput2.Text = String.Format("{0:###,###,###,##0}", CDec(GeneralInput2.Text))
        End If

        GeneralInput3.Text = StrConv(GeneralInput3.Text, VbStrConv.Narrow)
        If Not IsNumeric(GeneralInput3.Text) Then
            GeneralInput3.Text = 0
            If Not B_Flg Then
                B_Flg = True
                obj_Focus = GeneralInput3
            End If
        Else
            GeneralInput3.Text = String.Format("{0:###,###,###,##0}", CDec(GeneralInput3.Text))
        End If

        ' GeneralInput5 is the tenth and last term of ExtraInput5. A new first-block row needs its
        ' own check block here and a term in each of ExtraInput1 to ExtraInput5; otherwise its
        ' boxes would be neither normalized nor totalled.
        GeneralInput5.Text = StrConv(GeneralInput5.Text, VbStrConv.Narrow)
        If Not IsNumeric(GeneralInput5.Text) Then
            GeneralInput5.Text = 0
            If Not B_Flg Then
                B_Flg = True
                obj_Focus = GeneralInput5
            End If
        Else
            GeneralInput5.Text = String.Format("{0:###,###,###,##0}", CDec(GeneralInput5.Text))
        End If


        ' The ten rows from LastInput through Group3Input form the second block. Their columns are
        ' summed into Group4Input1 to Group4Input5.
        LastInput1.Text = StrConv(LastInput1.Text, VbStrConv.Narrow)
        If Not IsNumeric(LastInput1.Text) Then
            ' A failure here can take focus only when all forty first-block boxes passed, because
            ' the whole first block is checked before the second.
            LastInput1.Text = 0
            If Not B_Flg Then
                B_Flg = True
                obj_Focus = LastInput1
            End If
        Else
            LastInput1.Text = String.Format("{0:###,###,###,##0}", CDec(LastInput1.Text))
        End If

        ' LastInput2 feeds Group4Input2. Like every column 2 box, it is also subtracted in its own
        ' row's balance, LastInput4.
        LastInput2.Text = StrConv(LastInput2.Text, VbStrConv.Narrow)
        If Not IsNumeric(LastInput2.Text) Then
            LastInput2.Text = 0
            If Not B_Flg Then
                B_Flg = True
                obj_Focus = LastInput2
            End If
        Else
            LastInput2.Text = String.Format("{0:###,###,###,##0}", CDec(LastInput2.Text))
        End If

        LastInput3.Text = StrConv(LastInput3.Text, VbStrConv.Narrow)
        If Not IsNumeric(LastInput3.Text) Then
            LastInput3.Text = 0
            If Not B_Flg Then
                B_Flg = True
                obj_Focus = LastInput3
            End If
        Else
            LastInput3.Text = String.Format("{0:###,###,###,##0}", CDec(LastInput3.Text))
        End If

        LastInput5.Text = StrConv(LastInput5.Text, VbStrConv.Narrow)
        If Not IsNumeric(LastInput5.Text) Then
            LastInput5.Text = 0
            If Not B_Flg Then
                B_Flg = True
                obj_Focus = LastInput5
            End If
        Else
            LastInput5.Text = String.Format("{0:###,###,###,##0}", CDec(LastInput5.Text))
        End If


        ' This is the second row of the second block. ElderlyDisabilityInput4 is later derived
        ' from these boxes, and the four checked values go into Group4Input1, 2, 3 and 5.
        ElderlyDisabilityInput1.Text = StrConv(ElderlyDisabilityInput1.Text, VbStrConv.Narrow)
        If Not IsNumeric(ElderlyDisabilityInput1.Text) Then
            ElderlyDisabilityInput1.Text = 0
            If Not B_Flg Then
                B_Flg = True
                obj_Focus = ElderlyDisabilityInput1
            End If
        Else
            ElderlyDisabilityInput1.Text = String.Format("{0:###,###,###,##0}", CDec(ElderlyDisabilityInput1.Text))
        End If

        ElderlyDisabilityInput2.Text = StrConv(ElderlyDisabilityInput2.Text, VbStrConv.Narrow)
        If Not IsNumeric(ElderlyDisabilityInput2.Text) Then
            ElderlyDisabilityInput2.Text = 0
            If Not B_Flg Then
                B_Flg = True
                obj_Focus = ElderlyDisabilityInput2
            End If
        Else
            ElderlyDisabilityInput2.Text = String.Format("{0:###,###,###,##0}", CDec(ElderlyDisabilityInput2.Text))
        End If

        ElderlyDisabilityInput3.Text = StrConv(ElderlyDisabilityInput3.Text, VbStrConv.Narrow)
        If Not IsNumeric(ElderlyDisabilityInput3.Text) Then
            ElderlyDisabilityInput3.Text = 0
            If Not B_Flg Then
                B_Flg = True
                obj_Focus = ElderlyDisabilityInput3
            End If
        Else
            ElderlyDisabilityInput3.Text = String.Format("{0:###,###,###,##0}", CDec(ElderlyDisabilityInput3.Text))
        End If

        ElderlyDisabilityInput5.Text = StrConv(ElderlyDisabilityInput5.Text, VbStrConv.Narrow)
        If Not IsNumeric(ElderlyDisabilityInput5.Text) Then
            ElderlyDisabilityInput5.Text = 0
            If Not B_Flg Then
                B_Flg = True
                obj_Focus = ElderlyDisabilityInput5
            End If
        Else
            ElderlyDisabilityInput5.Text = String.Format("{0:###,###,###,##0}", CDec(ElderlyDisabilityInput5.Text))
        End If


        ' This is the third second-block row. Its values reach Group6 only through the Group4Input
        ' totals and never touch an ExtraInput box.
        Section14Field1.Text = StrConv(Section14Field1.Text, VbStrConv.Narrow)
        If Not IsNumeric(Section14Field1.Text) Then
            Section14Field1.Text = 0
            If Not B_Flg Then
                B_Flg = True
                obj_Focus = Section14Field1
            End If
        Else
            Section14Field1.Text = String.Format("{0:###,###,###,##0}", CDec(Section14Field1.Text))
        End If

        Section14Field2.Text = StrConv(Section14Field2.Text, VbStrConv.Narrow)
        If Not IsNumeric(Section14Field2.Text) Then
            Section14Field2.Text = 0
            If Not B_Flg Then
                B_Flg = True
                obj_Focus = Section14Field2
            End If
        Else
            Section14Field2.Text = String.Format("{0:###,###,###,##0}", CDec(Section14Field2.Text))
        End If

        Section14Field3.Text = StrConv(Section14Field3.Text, VbStrConv.Narrow)
        If Not IsNumeric(Section14Field3.Text) Then
            Section14Field3.Text = 0
            If Not B_Flg Then
                B_Flg = True
                obj_Focus = Section14Field3
            End If
        Else
            Section14Field3.Text = String.Format("{0:###,###,###,##0}", CDec(Section14Field3.Text))
        End If

        Section14Field5.Text = StrConv(Section14Field5.Text, VbStrConv.Narrow)
        If Not IsNumeric(Section14Field5.Text) Then
            Section14Field5.Text = 0
            If Not B_Flg Then
                B_Flg = True
                obj_Focus = Section14Field5
            End If
        Else
            Section14Field5.Text = String.Format("{0:###,###,###,##0}", CDec(Section14Field5.Text))
        End If


        ' InfantInput1, 2, 3 and 5 belong to the second block, summed into Group4Input. They are
        ' not part of the InfantInput12 row checked earlier.
        InfantInput1.Text = StrConv(InfantInput1.Text, VbStrConv.Narrow)
        If Not IsNumeric(InfantInput1.Text) Then
            InfantInput1.Text = 0
            If Not B_Flg Then
                B_Flg = True
                obj_Focus = InfantInput1
            End If
        Else
            InfantInput1.Text = String.Format("{0:###,###,###,##0}", CDec(InfantInput1.Text))
        End If

        InfantInput2.Text = StrConv(InfantInput2.Text, VbStrConv.Narrow)
        If Not IsNumeric(InfantInput2.Text) Then
            InfantInput2.Text = 0
            If Not B_Flg Then
                B_Flg = True
                obj_Focus = InfantInput2
            End If
        Else
            InfantInput2.Text = String.Format("{0:###,###,###,##0}", CDec(InfantInput2.Text))
        End If

        InfantInput3.Text = StrConv(InfantInput3.Text, VbStrConv.Narrow)
        If Not IsNumeric(InfantInput3.Text) Then
            InfantInput3.Text = 0
            If Not B_Flg Then
                B_Flg = True
                obj_Focus = InfantInput3
            End If
        Else
            InfantInput3.Text = String.Format("{0:###,###,###,##0}", CDec(InfantInput3.Text))
        End If

        ' InfantInput5 is added into Group4Input5, while InfantInput52, checked earlier, is added
        ' into ExtraInput5. Both values end up in Group6Input5.
        InfantInput5.Text = StrConv(InfantInput5.Text, VbStrConv.Narrow)
        If Not IsNumeric(InfantInput5.Text) Then
            InfantInput5.Text = 0
            If Not B_Flg Then
                B_Flg = True
                obj_Focus = InfantInput5
            End If
        Else
            InfantInput5.Text = String.Format("{0:###,###,###,##0}", CDec(InfantInput5.Text))
        End If


        ' This is the fifth second-block row. For example, with 2,000, 500 and 500 typed in
        ' columns 1 to 3, MotherHouseholdInput4 later shows "1,000".
        MotherHouseholdInput1.Text = StrConv(MotherHouseholdInput1.Text, VbStrConv.Narrow)
        If Not IsNumeric(MotherHouseholdInput1.Text) Then
            MotherHouseholdInput1.Text = 0
            If Not B_Flg Then
                B_Flg = True
                obj_Focus = MotherHouseholdInput1
            End If
        Else
            MotherHouseholdInput1.Text = String.Format("{0:###,###,###,##0}", CDec(MotherHouseholdInput1.Text))
        End If

        MotherHouseholdInput2.Text = StrConv(MotherHouseholdInput2.Text, VbStrConv.Narrow)
        If Not IsNumeric(MotherHouseholdInput2.Text) Then
            MotherHouseholdInput2.Text = 0
            If Not B_Flg Then
                B_Flg = True
                obj_Focus = MotherHouseholdInput2
            End If
        Else
            MotherHouseholdInput2.Text = String.Format("{0:###,###,###,##0}", CDec(MotherHouseholdInput2.Text))
        End If

        MotherHouseholdInput3.Text = StrConv(MotherHouseholdInput3.Text, VbStrConv.Narrow)
        If Not IsNumeric(MotherHouseholdInput3.Text) Then
            MotherHouseholdInput3.Text = 0
            If Not B_Flg Then
                B_Flg = True
                obj_Focus = MotherHouseholdInput3
            End If
        Else
            MotherHouseholdInput3.Text = String.Format("{0:###,###,###,##0}", CDec(MotherHouseholdInput3.Text))
        End If

        MotherHouseholdInput5.Text = StrConv(MotherHouseholdInput5.Text, VbStrConv.Narrow)
        If Not IsNumeric(MotherHouseholdInput5.Text) Then
            MotherHouseholdInput5.Text = 0
            If Not B_Flg Then
                B_Flg = True
                obj_Focus = MotherHouseholdInput5
            End If
        Else
            MotherHouseholdInput5.Text = String.Format("{0:###,###,###,##0}", CDec(MotherHouseholdInput5.Text))
        End If


        ' This is the sixth second-block row. Its position in the checking order decides only
        ' which box gets focus; every total is a plain sum, so moving this block would change no
        ' computed value.
        FatherHouseholdInput1.Text = StrConv(FatherHouseholdInput1.Text, VbStrConv.Narrow)
        If Not IsNumeric(FatherHouseholdInput1.Text) Then
            FatherHouseholdInput1.Text = 0
            If Not B_Flg Then
                B_Flg = True
                obj_Focus = FatherHouseholdInput1
            End If
        Else
            FatherHouseholdInput1.Text = String.Format("{0:###,###,###,##0}", CDec(FatherHouseholdInput1.Text))
        End If

        FatherHouseholdInput2.Text = StrConv(FatherHouseholdInput2.Text, VbStrConv.Narrow)
        If Not IsNumeric(FatherHouseholdInput2.Text) Then
            FatherHouseholdInput2.Text = 0
            If Not B_Flg Then
                B_Flg = True
                obj_Focus = FatherHouseholdInput2
            End If
        Else
            FatherHouseholdInput2.Text = String.Format("{0:###,###,###,##0}", CDec(FatherHouseholdInput2.Text))
        End If

        FatherHouseholdInput3.Text = StrConv(FatherHouseholdInput3.Text, VbStrConv.Narrow)
        If Not IsNumeric(FatherHouseholdInput3.Text) Then
            FatherHouseholdInput3.Text = 0
            If Not B_Flg Then
                B_Flg = True
                obj_Focus = FatherHouseholdInput3
            End If
        Else
            FatherHouseholdInput3.Text = String.Format("{0:###,###,###,##0}", CDec(FatherHouseholdInput3.Text))
        End If

        FatherHouseholdInput5.Text = StrConv(FatherHouseholdInput5.Text, VbStrConv.Narrow)
        If Not IsNumeric(FatherHouseholdInput5.Text) Then
            FatherHouseholdInput5.Text = 0
            If Not B_Flg Then
                B_Flg = True
                obj_Focus = FatherHouseholdInput5
            End If
        Else
            FatherHouseholdInput5.Text = String.Format("{0:###,###,###,##0}", CDec(FatherHouseholdInput5.Text))
        End If


        ' This is the seventh second-block row. A box that failed on an earlier call already holds
        ' "0" and now passes, so a second call with nothing else changed returns True.
        Section18Field1.Text = StrConv(Section18Field1.Text, VbStrConv.Narrow)
        If Not IsNumeric(Section18Field1.Text) Then
            Section18Field1.Text = 0
            If Not B_Flg Then
                B_Flg = True
                obj_Focus = Section18Field1
            End If
        Else
            Section18Field1.Text = String.Format("{0:###,###,###,##0}", CDec(Section18Field1.Text))
        End If

        Section18Field2.Text = StrConv(Section18Field2.Text, VbStrConv.Narrow)
        If Not IsNumeric(Section18Field2.Text) Then
            Section18Field2.Text = 0
            If Not B_Flg Then
                B_Flg = True
                obj_Focus = Section18Field2
            End If
        Else
            Section18Field2.Text = String.Format("{0:###,###,###,##0}", CDec(Section18Field2.Text))
        End If

        Section18Field3.Text = StrConv(Section18Field3.Text, VbStrConv.Narrow)
        If Not IsNumeric(Section18Field3.Text) Then
            Section18Field3.Text = 0
            If Not B_Flg Then
                B_Flg = True
                obj_Focus = Section18Field3
            End If
        Else
            Section18Field3.Text = String.Format("{0:###,###,###,##0}", CDec(Section18Field3.Text))
        End If

        Section18Field5.Text = StrConv(Section18Field5.Text, VbStrConv.Narrow)
        If Not IsNumeric(Section18Field5.Text) Then
            Section18Field5.Text = 0
            If Not B_Flg Then
                B_Flg = True
                obj_Focus = Section18Field5
            End If
        Else
            Section18Field5.Text = String.Format("{0:###,###,###,##0}", CDec(Section18Field5.Text))
        End If


        ' This is the eighth second-block row. Group1Input is an ordinary row with its own balance
        ' in Group1Input4; the Group4Input and Group6Input boxes are the totals that include it.
        Group1Input1.Text = StrConv(Group1Input1.Text, VbStrConv.Narrow)
        If Not IsNumeric(Group1Input1.Text) Then
            Group1Input1.Text = 0
            If Not B_Flg Then
                B_Flg = True
                obj_Focus = Group1Input1
            End If
        Else
            Group1Input1.Text = String.Format("{0:###,###,###,##0}", CDec(Group1Input1.Text))
        End If

        Group1Input2.Text = StrConv(Group1Input2.Text, VbStrConv.Narrow)
        If Not IsNumeric(Group1Input2.Text) Then
            Group1Input2.Text = 0
            If Not B_Flg Then
                B_Flg = True
                obj_Focus = Group1Input2
            End If
        Else
            Group1Input2.Text = String.Format("{0:###,###,###,##0}", CDec(Group1Input2.Text))
        End If

        Group1Input3.Text = StrConv(Group1Input3.Text, VbStrConv.Narrow)
        If Not IsNumeric(Group1Input3.Text) Then
            Group1Input3.Text = 0
            If Not B_Flg Then
                B_Flg = True
                obj_Focus = Group1Input3
            End If
        Else
            Group1Input3.Text = String.Format("{0:###,###,###,##0}", CDec(Group1Input3.Text))
        End If

        Group1Input5.Text = StrConv(Group1Input5.Text, VbStrConv.Narrow)
        If Not IsNumeric(Group1Input5.Text) Then
            Group1Input5.Text = 0
            If Not B_Flg Then
                B_Flg = True
                obj_Focus = Group1Input5
            End If
        Else
            Group1Input5.Text = String.Format("{0:###,###,###,##0}", CDec(Group1Input5.Text))
        End If


        ' This is the ninth second-block row. For example, with 0, 0 and 250 in columns 1 to 3,
        ' Group2Input4 later shows "-250", and that negative balance lowers Group4Input4.
        Group2Input1.Text = StrConv(Group2Input1.Text, VbStrConv.Narrow)
        If Not IsNumeric(Group2Input1.Text) Then
            Group2Input1.Text = 0
            If Not B_Flg Then
                B_Flg = True
                obj_Focus = Group2Input1
            End If
        Else
            Group2Input1.Text = String.Format("{0:###,###,###,##0}", CDec(Group2Input1.Text))
        End If

        Group2Input2.Text = StrConv(Group2Input2.Text, VbStrConv.Narrow)
        If Not IsNumeric(Group2Input2.Text) Then
            Group2Input2.Text = 0
            If Not B_Flg Then
                B_Flg = True
                obj_Focus = Group2Input2
            End If
        Else
            Group2Input2.Text = String.Format("{0:###,###,###,##0}", CDec(Group2Input2.Text))
        End If

        Group2Input3.Text = StrConv(Group2Input3.Text, VbStrConv.Narrow)
        If Not IsNumeric(Group2Input3.Text) Then
            Group2Input3.Text = 0
            If Not B_Flg Then
                B_Flg = True
                obj_Focus = Group2Input3
            End If
        Else
            Group2Input3.Text = String.Format("{0:###,###,###,##0}", CDec(Group2Input3.Text))
        End If

        Group2Input5.Text = StrConv(Group2Input5.Text, VbStrConv.Narrow)
        If Not IsNumeric(Group2Input5.Text) Then
            Group2Input5.Text = 0
            If Not B_Flg Then
                B_Flg = True
                obj_Focus = Group2Input5
            End If
        Else
            Group2Input5.Text = String.Format("{0:###,###,###,##0}", CDec(Group2Input5.Text))
        End If


        ' Last of the ten second-block rows.
        Group3Input1.Text = StrConv(Group3Input1.Text, VbStrConv.Narrow)
        If Not IsNumeric(Group3Input1.Text) Then
            Group3Input1.Text = 0
            If Not B_Flg Then
                B_Flg = True
                obj_Focus = Group3Input1
            End If
        Else
            Group3Input1.Text = String.Format("{0:###,###,###,##0}", CDec(Group3Input1.Text))
        End If

        Group3Input2.Text = StrConv(Group3Input2.Text, VbStrConv.Narrow)
        If Not IsNumeric(Group3Input2.Text) Then
            Group3Input2.Text = 0
            If Not B_Flg Then
                B_Flg = True
                obj_Focus = Group3Input2
            End If
        Else
            Group3Input2.Text = String.Format("{0:###,###,###,##0}", CDec(Group3Input2.Text))
        End If

        Group3Input3.Text = StrConv(Group3Input3.Text, VbStrConv.Narrow)
        If Not IsNumeric(Group3Input3.Text) Then
            Group3Input3.Text = 0
            If Not B_Flg Then
                B_Flg = True
                obj_Focus = Group3Input3
            End If
        Else
            Group3Input3.Text = String.Format("{0:###,###,###,##0}", CDec(Group3Input3.Text))
        End If

        ' Group3Input5 is the tenth term of Group4Input5 and the last column 5 box of the second
        ' block.
        Group3Input5.Text = StrConv(Group3Input5.Text, VbStrConv.Narrow)
        If Not IsNumeric(Group3Input5.Text) Then
            Group3Input5.Text = 0
            If Not B_Flg Then
                B_Flg = True
                obj_Focus = Group3Input5
            End If
        Else
            Group3Input5.Text = String.Format("{0:###,###,###,##0}", CDec(Group3Input5.Text))
        End If


        ' Group5Input is a single row. Its own balance and its columns go straight into the Group6
        ' grand totals, with no block total of its own.
        Group5Input1.Text = StrConv(Group5Input1.Text, VbStrConv.Narrow)
        If Not IsNumeric(Group5Input1.Text) Then
            Group5Input1.Text = 0
            If Not B_Flg Then
                B_Flg = True
                obj_Focus = Group5Input1
            End If
        Else
            Group5Input1.Text = String.Format("{0:###,###,###,##0}", CDec(Group5Input1.Text))
        End If

        ' Group5Input2 is subtracted in Group5Input4 and is also added directly into Group6Input2,
        ' with no block total in between.
        Group5Input2.Text = StrConv(Group5Input2.Text, VbStrConv.Narrow)
        If Not IsNumeric(Group5Input2.Text) Then
            Group5Input2.Text = 0
            If Not B_Flg Then
                B_Flg = True
                obj_Focus = Group5Input2
            End If
        Else
            Group5Input2.Text = String.Format("{0:###,###,###,##0}", CDec(Group5Input2.Text))
        End If

        Group5Input3.Text = StrConv(Group5Input3.Text, VbStrConv.Narrow)
        If Not IsNumeric(Group5Input3.Text) Then
            Group5Input3.Text = 0
            If Not B_Flg Then
                B_Flg = True
                obj_Focus = Group5Input3
            End If
        Else
            Group5Input3.Text = String.Format("{0:###,###,###,##0}", CDec(Group5Input3.Text))
        End If

        ' Group5Input5 is added straight into Group6Input5 next to ExtraInput5 and Group4Input5.
        ' With 700, 400 and 100 in those three, the grand total for column 5 reads "1,200".
        Group5Input5.Text = StrConv(Group5Input5.Text, VbStrConv.Narrow)
        If Not IsNumeric(Group5Input5.Text) Then
            Group5Input5.Text = 0
            If Not B_Flg Then
                B_Flg = True
                obj_Focus = Group5Input5
            End If
        Else
            Group5Input5.Text = String.Format("{0:###,###,###,##0}", CDec(Group5Input5.Text))
        End If


        ' FooterInput takes the column 1 role of this row. There is no Section25Field1, and the
        ' balance below subtracts Section25Field2 and Section25Field3 from FooterInput.
        FooterInput.Text = StrConv(FooterInput.Text, VbStrConv.Narrow)
        ' A failing FooterInput becomes 0, and Section25Field4 then shows minus the sum of
        ' Section25Field2 and Section25Field3: for example, 0 - 30 - 20 = "-50".
        If Not IsNumeric(FooterInput.Text) Then
            FooterInput.Text = 0
            If Not B_Flg Then
                B_Flg = True
                obj_Focus = FooterInput
            End If
        Else
            FooterInput.Text = String.Format("{0:###,###,###,##0}", CDec(FooterInput.Text))
        End If

        Section25Field2.Text = StrConv(Section25Field2.Text, VbStrConv.Narrow)
        If Not IsNumeric(Section25Field2.Text) Then
            Section25Field2.Text = 0
            If Not B_Flg Then
                B_Flg = True
                obj_Focus = Section25Field2
            End If
        Else
            Section25Field2.Text = String.Format("{0:###,###,###,##0}", CDec(Section25Field2.Text))
        End If

        ' Section25Field3 is the second amount taken from FooterInput when Section25Field4 is
        ' computed.
        Section25Field3.Text = StrConv(Section25Field3.Text, VbStrConv.Narrow)
        If Not IsNumeric(Section25Field3.Text) Then
            Section25Field3.Text = 0
            If Not B_Flg Then
                B_Flg = True
                obj_Focus = Section25Field3
            End If
        Else
            Section25Field3.Text = String.Format("{0:###,###,###,##0}", CDec(Section25Field3.Text))
        End If

        Section25Field5.Text = StrConv(Section25Field5.Text, VbStrConv.Narrow)
        If Not IsNumeric(Section25Field5.Text) Then
            Section25Field5.Text = 0
            If Not B_Flg Then
                B_Flg = True
                obj_Focus = Section25Field5
            End If
        Else
            Section25Field5.Text = String.Format("{0:###,###,###,##0}", CDec(Section25Field5.Text))
        End If


        ' The Section25 and Section26 rows are validated the same way but are kept out of the
        ' Group6 grand totals.
        Section26Field1.Text = StrConv(Section26Field1.Text, VbStrConv.Narrow)
        If Not IsNumeric(Section26Field1.Text) Then
            Section26Field1.Text = 0
            If Not B_Flg Then
                B_Flg = True
                obj_Focus = Section26Field1
            End If
        Else
            Section26Field1.Text = String.Format("{0:###,###,###,##0}", CDec(Section26Field1.Text))
        End If

        ' Section26Field2 and Section26Field3 reduce only Section26Field4. That balance is the
        ' last value computed before the warning check.
        Section26Field2.Text = StrConv(Section26Field2.Text, VbStrConv.Narrow)
        If Not IsNumeric(Section26Field2.Text) Then
            Section26Field2.Text = 0
            If Not B_Flg Then
                B_Flg = True
                obj_Focus = Section26Field2
            End If
        Else
            Section26Field2.Text = String.Format("{0:###,###,###,##0}", CDec(Section26Field2.Text))
        End If

        Section26Field3.Text = StrConv(Section26Field3.Text, VbStrConv.Narrow)
        If Not IsNumeric(Section26Field3.Text) Then
            Section26Field3.Text = 0
            If Not B_Flg Then
                B_Flg = True
                obj_Focus = Section26Field3
            End If
        Else
            Section26Field3.Text = String.Format("{0:###,###,###,##0}", CDec(Section26Field3.Text))
        End If

        Section26Field5.Text = StrConv(Section26Field5.Text, VbStrConv.Narrow)
        If Not IsNumeric(Section26Field5.Text) Then
            Section26Field5.Text = 0
            If Not B_Flg Then
                B_Flg = True
                obj_Focus = Section26Field5
            End If
        Else
            Section26Field5.Text = String.Format("{0:###,###,###,##0}", CDec(Section26Field5.Text))
        End If


        '一行目
        Row1Input4.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Row1Input1.Text) - Decimal.Parse(Row1Input2.Text) - Decimal.Parse(Row1Input3.Text))
        ' This line and the Row1Input4 line above give each first-block row its balance: column 4
        ' = column 1 - column 2 - column 3. For example, 1,000 - 300 - 200 = 500, and 100 - 300 -
        ' 0 shows as "-200". The parse reads the separator-formatted text set above. This works
        ' because both String.Format and Decimal.Parse use the current culture, and it relies on
        ' every box having been normalized first.
        ElderlyInput4.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(ElderlyInput1.Text) - Decimal.Parse(ElderlyInput2.Text) - Decimal.Parse(ElderlyInput3.Text))
        ' Decimal.Parse with no style argument uses NumberStyles.Number, which accepts the group
        ' separators and leading minus sign that the format writes. Both "1,234" and "-200"
        ' therefore read back as numbers.
        Section3Field4.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Section3Field1.Text) - Decimal.Parse(Section3Field2.Text) - Decimal.Parse(Section3Field3.Text))
        ' InfantInput42 is the derived balance of the first-block infant row, separate from
        ' InfantInput4 in the second block.
        InfantInput42.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(InfantInput12.Text) - Decimal.Parse(InfantInput22.Text) - Decimal.Parse(InfantInput32.Text))
        ' Worked case for this row: MotherInput1 at 4,000, MotherInput2 at 1,500 and MotherInput3
        ' at 2,500 give "0" here. That zero still takes its place as a term in ExtraInput4.
        MotherInput4.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(MotherInput1.Text) - Decimal.Parse(MotherInput2.Text) - Decimal.Parse(MotherInput3.Text))
        ' Balances are computed only after every box has been normalized. A failing Section6Field
        ' box therefore contributes the 0 written earlier, not the text that was rejected.
        Section6Field4.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Section6Field1.Text) - Decimal.Parse(Section6Field2.Text) - Decimal.Parse(Section6Field3.Text))
        ' The subtraction runs left to right on Decimal values, so OtherInput4 is (OtherInput1 -
        ' OtherInput2) - OtherInput3. With 50, 80 and 0 it shows "-30".
        OtherInput4.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(OtherInput1.Text) - Decimal.Parse(OtherInput2.Text) - Decimal.Parse(OtherInput3.Text))
        Other1Input4.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Other1Input1.Text) - Decimal.Parse(Other1Input2.Text) - Decimal.Parse(Other1Input3.Text))
        ' Each balance line parses its three inputs again from the boxes rather than reusing
        ' values from the check blocks, so the text shown on screen is exactly what gets
        ' subtracted.
        Other2Input4.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Other2Input1.Text) - Decimal.Parse(Other2Input2.Text) - Decimal.Parse(Other2Input3.Text))
        GeneralInput4.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(GeneralInput1.Text) - Decimal.Parse(GeneralInput2.Text) - Decimal.Parse(GeneralInput3.Text))

        '二行目
        ExtraInput1.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Row1Input1.Text) + Decimal.Parse(ElderlyInput1.Text) + Decimal.Parse(Section3Field1.Text) + Decimal.Parse(InfantInput12.Text) + Decimal.Parse(MotherInput1.Text) + Decimal.Parse(Section6Field1.Text) + Decimal.Parse(OtherInput1.Text) + Decimal.Parse(Other1Input1.Text) + Decimal.Parse(Other2Input1.Text) + Decimal.Parse(GeneralInput1.Text))
        ' Column totals of the first block sum the same column over its ten rows; ExtraInput1
        ' above covers column 1. ExtraInput4 adds the balances computed just before, so these
        ' lines must stay after the balance lines. Its value always equals ExtraInput1 -
        ' ExtraInput2 - ExtraInput3: rows with balances 500 and -200 give "300".
        ExtraInput2.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Row1Input2.Text) + Decimal.Parse(ElderlyInput2.Text) + Decimal.Parse(Section3Field2.Text) + Decimal.Parse(InfantInput22.Text) + Decimal.Parse(MotherInput2.Text) + Decimal.Parse(Section6Field2.Text) + Decimal.Parse(OtherInput2.Text) + Decimal.Parse(Other1Input2.Text) + Decimal.Parse(Other2Input2.Text) + Decimal.Parse(GeneralInput2.Text))
        ' ExtraInput3 sums column 3 over the ten first-block rows, and for the infant row it uses
        ' InfantInput32 rather than InfantInput3.
        ExtraInput3.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Row1Input3.Text) + Decimal.Parse(ElderlyInput3.Text) + Decimal.Parse(Section3Field3.Text) + Decimal.Parse(InfantInput32.Text) + Decimal.Parse(MotherInput3.Text) + Decimal.Parse(Section6Field3.Text) + Decimal.Parse(OtherInput3.Text) + Decimal.Parse(Other1Input3.Text) + Decimal.Parse(Other2Input3.Text) + Decimal.Parse(GeneralInput3.Text))
        ' Every term is a whole number after reformatting, so this sum matches ExtraInput1 -
        ' ExtraInput2 - ExtraInput3 exactly. The two ways of computing it cannot drift apart
        ' through rounding.
        ExtraInput4.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Row1Input4.Text) + Decimal.Parse(ElderlyInput4.Text) + Decimal.Parse(Section3Field4.Text) + Decimal.Parse(InfantInput42.Text) + Decimal.Parse(MotherInput4.Text) + Decimal.Parse(Section6Field4.Text) + Decimal.Parse(OtherInput4.Text) + Decimal.Parse(Other1Input4.Text) + Decimal.Parse(Other2Input4.Text) + Decimal.Parse(GeneralInput4.Text))
        ' Ten amounts of up to twelve digits stay far below the Decimal limit of about 7.9 ×
        ' 10^28. They add without rounding, and the result is shown with every digit even when it
        ' is wider than the pattern.
        ExtraInput5.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Row1Input5.Text) + Decimal.Parse(ElderlyInput5.Text) + Decimal.Parse(Section3Field5.Text) + Decimal.Parse(InfantInput52.Text) + Decimal.Parse(MotherInput5.Text) + Decimal.Parse(Section6Field5.Text) + Decimal.Parse(OtherInput5.Text) + Decimal.Parse(Other1Input5.Text) + Decimal.Parse(Other2Input5.Text) + Decimal.Parse(GeneralInput5.Text))

        '三行目
        LastInput4.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(LastInput1.Text) - Decimal.Parse(LastInput2.Text) - Decimal.Parse(LastInput3.Text))
        ' Balances for the second block follow the same rule as the first: column 4 = column 1 -
        ' column 2 - column 3. LastInput4 above is the first of them. These must be computed
        ' before Group4Input4 reads them.
        ElderlyDisabilityInput4.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(ElderlyDisabilityInput1.Text) - Decimal.Parse(ElderlyDisabilityInput2.Text) - Decimal.Parse(ElderlyDisabilityInput3.Text))
        ' Second-block balances read only second-block boxes, and none of them touch an ExtraInput
        ' value. The two blocks stay separate until the Group6 lines combine them.
        Section14Field4.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Section14Field1.Text) - Decimal.Parse(Section14Field2.Text) - Decimal.Parse(Section14Field3.Text))
        ' InfantInput4 reads InfantInput1 to InfantInput3, not the 12, 22 and 32 boxes; those
        ' belong to InfantInput42 in the first block.
        InfantInput4.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(InfantInput1.Text) - Decimal.Parse(InfantInput2.Text) - Decimal.Parse(InfantInput3.Text))
        MotherHouseholdInput4.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(MotherHouseholdInput1.Text) - Decimal.Parse(MotherHouseholdInput2.Text) - Decimal.Parse(MotherHouseholdInput3.Text))
        FatherHouseholdInput4.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(FatherHouseholdInput1.Text) - Decimal.Parse(FatherHouseholdInput2.Text) - Decimal.Parse(FatherHouseholdInput3.Text))
        Section18Field4.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Section18Field1.Text) - Decimal.Parse(Section18Field2.Text) - Decimal.Parse(Section18Field3.Text))
        Group1Input4.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Group1Input1.Text) - Decimal.Parse(Group1Input2.Text) - Decimal.Parse(Group1Input3.Text))
        Group2Input4.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Group2Input1.Text) - Decimal.Parse(Group2Input2.Text) - Decimal.Parse(Group2Input3.Text))
        Group3Input4.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Group3Input1.Text) - Decimal.Parse(Group3Input2.Text) - Decimal.Parse(Group3Input3.Text))

        '四行目
        Group4Input1.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(LastInput1.Text) + Decimal.Parse(ElderlyDisabilityInput1.Text) + Decimal.Parse(Section14Field1.Text) + Decimal.Parse(InfantInput1.Text) + Decimal.Parse(MotherHouseholdInput1.Text) + Decimal.Parse(FatherHouseholdInput1.Text) + Decimal.Parse(Section18Field1.Text) + Decimal.Parse(Group1Input1.Text) + Decimal.Parse(Group2Input1.Text) + Decimal.Parse(Group3Input1.Text))
        ' Column totals of the second block; Group4Input1 above covers column 1. Group4Input4 sums
        ' the second-block balances, so it must follow the balance lines. It equals Group4Input1 -
        ' Group4Input2 - Group4Input3.
        Group4Input2.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(LastInput2.Text) + Decimal.Parse(ElderlyDisabilityInput2.Text) + Decimal.Parse(Section14Field2.Text) + Decimal.Parse(InfantInput2.Text) + Decimal.Parse(MotherHouseholdInput2.Text) + Decimal.Parse(FatherHouseholdInput2.Text) + Decimal.Parse(Section18Field2.Text) + Decimal.Parse(Group1Input2.Text) + Decimal.Parse(Group2Input2.Text) + Decimal.Parse(Group3Input2.Text))
        Group4Input3.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(LastInput3.Text) + Decimal.Parse(ElderlyDisabilityInput3.Text) + Decimal.Parse(Section14Field3.Text) + Decimal.Parse(InfantInput3.Text) + Decimal.Parse(MotherHouseholdInput3.Text) + Decimal.Parse(FatherHouseholdInput3.Text) + Decimal.Parse(Section18Field3.Text) + Decimal.Parse(Group1Input3.Text) + Decimal.Parse(Group2Input3.Text) + Decimal.Parse(Group3Input3.Text))
        ' As a check by hand: second-block balances of 1,000, -250 and 0, with all other rows at
        ' zero, give "750" here. That figure must also equal Group4Input1 - Group4Input2 -
        ' Group4Input3 as displayed.
        Group4Input4.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(LastInput4.Text) + Decimal.Parse(ElderlyDisabilityInput4.Text) + Decimal.Parse(Section14Field4.Text) + Decimal.Parse(InfantInput4.Text) + Decimal.Parse(MotherHouseholdInput4.Text) + Decimal.Parse(FatherHouseholdInput4.Text) + Decimal.Parse(Section18Field4.Text) + Decimal.Parse(Group1Input4.Text) + Decimal.Parse(Group2Input4.Text) + Decimal.Parse(Group3Input4.Text))
        Group4Input5.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(LastInput5.Text) + Decimal.Parse(ElderlyDisabilityInput5.Text) + Decimal.Parse(Section14Field5.Text) + Decimal.Parse(InfantInput5.Text) + Decimal.Parse(MotherHouseholdInput5.Text) + Decimal.Parse(FatherHouseholdInput5.Text) + Decimal.Parse(Section18Field5.Text) + Decimal.Parse(Group1Input5.Text) + Decimal.Parse(Group2Input5.Text) + Decimal.Parse(Group3Input5.Text))

        '五行目
        Group5Input4.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Group5Input1.Text) - Decimal.Parse(Group5Input2.Text) - Decimal.Parse(Group5Input3.Text))

        'R5合計欄
        Group6Input1.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(ExtraInput1.Text) + Decimal.Parse(Group4Input1.Text) + Decimal.Parse(Group5Input1.Text))
        ' The grand total per column is the first-block total plus the second-block total plus the
        ' single Group5 row; Group6Input1 above covers column 1. For example, 5,000 + 3,000 +
        ' 1,000 = 9,000. These lines need ExtraInput, Group4Input and Group5Input4 to be computed
        ' first, so they must stay below all of them.
        Group6Input2.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(ExtraInput2.Text) + Decimal.Parse(Group4Input2.Text) + Decimal.Parse(Group5Input2.Text))
        ' Group6Input3 sums the column 3 totals of both blocks and Group5Input3. With 200, 100 and
        ' 50 it reads "350".
        Group6Input3.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(ExtraInput3.Text) + Decimal.Parse(Group4Input3.Text) + Decimal.Parse(Group5Input3.Text))
        ' Group6Input4 adds ExtraInput4, Group4Input4 and Group5Input4, each of which is itself a
        ' balance. The result therefore equals Group6Input1 - Group6Input2 - Group6Input3.
        Group6Input4.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(ExtraInput4.Text) + Decimal.Parse(Group4Input4.Text) + Decimal.Parse(Group5Input4.Text))
        ' Group6Input5 is the last grand total. A row added to either block reaches it only
        ' through its term in ExtraInput5 or Group4Input5.
        Group6Input5.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(ExtraInput5.Text) + Decimal.Parse(Group4Input5.Text) + Decimal.Parse(Group5Input5.Text))

        '要加入者数の計
        Section25Field4.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(FooterInput.Text) - Decimal.Parse(Section25Field2.Text) - Decimal.Parse(Section25Field3.Text))
        ' Section25Field4 above and Section26Field4 here apply the column 4 rule each to its own
        ' row only. Neither result feeds any other total.
        Section26Field4.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Section26Field1.Text) - Decimal.Parse(Section26Field2.Text) - Decimal.Parse(Section26Field3.Text))

        ' This check comes only after all recalculation. The screen therefore shows the zeros
        ' written into bad boxes, and totals consistent with them, even when the warning follows.
        If B_Flg = True Then
            ' Only one warning is shown however many boxes failed. The message does not name a
            ' box; the focus move below points the user to the first one.
            JMsgBox(sMsgTitle, sMsg)
            ' Focus goes to the first failing box in the checking order above. obj_Focus is always
            ' set when B_Flg is True, so it is not Nothing here.
            obj_Focus.Focus()
            ' Leaves with the False set at the start; the caller sees a failed check even though
            ' every box has been rewritten.
            Exit Function
        End If
        ' Every box held a number, and the screen now shows normalized inputs and recomputed
        ' totals.
        Gamen_Check = True


    End Function

End Class
