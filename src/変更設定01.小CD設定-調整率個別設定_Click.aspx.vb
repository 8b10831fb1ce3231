Imports System.Web.UI.WebControls


Partial Public Class 変更設定01
    Inherits System.Web.UI.Page

    Private Sub 小CD設定(ByVal No As Integer)
        ' The row's 大CD and 中CD are read once with single quotes doubled, because they are spliced
        ' into every quoted 調整率 lookup condition below.
        Dim 大CD As String = CType(FindControl("大CD" & No.ToString("00")), TextBox).Text.Replace("'", "''")
        Dim 中CD As String = CType(FindControl("中CD" & No.ToString("00")), TextBox).Text.Replace("'", "''")
        Dim wSMALLCD1 As String = ""
        Dim wSMALLCD2, wSMALLCD3, wSMALLCD4 As String

        ' 給付割合 group 1 of row No maps to a 小CD code. Val turns blank or non-numeric text into 0,
        ' which matches no Case, so 小CD1 and 調整率1 keep their current text. Example: No=3 and
        ' 給付割合103 holding "8.5" gives "04", which is written to 小CD103.
        Select Case Val(CType(FindControl("給付割合1" & No.ToString("00")), TextBox).Text)   '一般分
            Case 10 : wSMALLCD1 = "01"
            Case 9.5 : wSMALLCD1 = "02"
            Case 9 : wSMALLCD1 = "03"
            Case 8.5 : wSMALLCD1 = "04"
            Case 8 : wSMALLCD1 = "05"
            Case 7.5 : wSMALLCD1 = "06"
            Case 7 : wSMALLCD1 = "07"
        End Select
        ' Both boxes are written only when a listed ratio matched. The 調整率 text comes from Refer2
        ' on 附表事業名, keyed by fiscalYear, 区分=1, the row's 大CD and 中CD, and the derived 小CD.
        If wSMALLCD1 <> "" And Val(CType(FindControl("給付割合1" & No.ToString("00")), TextBox).Text) <> 0 Then
            CType(FindControl("小CD1" & No.ToString("00")), TextBox).Text = wSMALLCD1
            CType(FindControl("調整率1" & No.ToString("00")), TextBox).Text = CType(_common.Refer2("附表事業名", "調整率", "NENDO='" & fiscalYear & "' and 区分=1 and 大CD='" & 大CD & "' and 中CD='" & 中CD & "' and 小CD='" & wSMALLCD1 & "'", ""), String)
        End If

        ' Each group clears its own code variable first, so a match in one group never leaks into
        ' the next group's check.
        wSMALLCD2 = ""

        ' Group 2 (70歳一般) maps 10 down to 8 onto codes 30 to 34. Ratios 7.5 and 7 are not listed,
        ' so they leave this group untouched.
        Select Case Val(CType(FindControl("給付割合2" & No.ToString("00")), TextBox).Text)   '70歳一般
            Case 10 : wSMALLCD2 = "30"
            Case 9.5 : wSMALLCD2 = "31"
            Case 9 : wSMALLCD2 = "32"
            Case 8.5 : wSMALLCD2 = "33"
            Case 8 : wSMALLCD2 = "34"
        End Select
        If wSMALLCD2 <> "" And Val(CType(FindControl("給付割合2" & No.ToString("00")), TextBox).Text) <> 0 Then
            CType(FindControl("小CD2" & No.ToString("00")), TextBox).Text = wSMALLCD2
            CType(FindControl("調整率2" & No.ToString("00")), TextBox).Text = CType(_common.Refer2("附表事業名", "調整率", "NENDO='" & fiscalYear & "' and 区分=1 and 大CD='" & 大CD & "' and 中CD='" & 中CD & "' and 小CD='" & wSMALLCD2 & "'", ""), String)
        End If

        wSMALLCD3 = ""

        ' Group 3 (70歳現役) maps 10 down to 7 onto codes 19 to 25, seven steps like group 1.
        Select Case Val(CType(FindControl("給付割合3" & No.ToString("00")), TextBox).Text)   '70歳現役
            Case 10 : wSMALLCD3 = "19"
            Case 9.5 : wSMALLCD3 = "20"
            Case 9 : wSMALLCD3 = "21"
            Case 8.5 : wSMALLCD3 = "22"
            Case 8 : wSMALLCD3 = "23"
            Case 7.5 : wSMALLCD3 = "24"
            Case 7 : wSMALLCD3 = "25"
        End Select
        If wSMALLCD3 <> "" And Val(CType(FindControl("給付割合3" & No.ToString("00")), TextBox).Text) <> 0 Then
            CType(FindControl("小CD3" & No.ToString("00")), TextBox).Text = wSMALLCD3
            CType(FindControl("調整率3" & No.ToString("00")), TextBox).Text = CType(_common.Refer2("附表事業名", "調整率", "NENDO='" & fiscalYear & "' and 区分=1 and 大CD='" & 大CD & "' and 中CD='" & 中CD & "' and 小CD='" & wSMALLCD3 & "'", ""), String)
        End If

        wSMALLCD4 = ""

        ' Group 4 (未就学児) maps 10 down to 8 onto codes 11 to 15. As in group 2, 7.5 and 7 are not
        ' listed.
        Select Case Val(CType(FindControl("給付割合4" & No.ToString("00")), TextBox).Text)   '未就学児
            Case 10 : wSMALLCD4 = "11"
            Case 9.5 : wSMALLCD4 = "12"
            Case 9 : wSMALLCD4 = "13"
            Case 8.5 : wSMALLCD4 = "14"
            Case 8 : wSMALLCD4 = "15"
        End Select
        If wSMALLCD4 <> "" And Val(CType(FindControl("給付割合4" & No.ToString("00")), TextBox).Text) <> 0 Then
            CType(FindControl("小CD4" & No.ToString("00")), TextBox).Text = wSMALLCD4
            CType(FindControl("調整率4" & No.ToString("00")), TextBox).Text = CType(_common.Refer2("附表事業名", "調整率", "NENDO='" & fiscalYear & "' and 区分=1 and 大CD='" & 大CD & "' and 中CD='" & 中CD & "' and 小CD='" & wSMALLCD4 & "'", ""), String)
        End If

    End Sub

    ''' <summary>
    ''' Handles the row-level buttons 01 to 09. The row number comes from the ID suffix, so 調整率設定07
    ''' becomes "07" and then 7. The handler builds a filter over group 1's code range and opens the
    ''' selection page.
    ''' </summary>
    Protected Sub 調整率設定_Click(sender As Object, e As EventArgs) Handles 調整率設定01.Click, 調整率設定02.Click, 調整率設定03.Click, 調整率設定04.Click, 調整率設定05.Click, 調整率設定06.Click, 調整率設定07.Click, 調整率設定08.Click, 調整率設定09.Click
        '調整率
        Dim wNo As Integer = CInt(Val(CType(sender, Button).ID.Replace("調整率設定", "")))
        ' 小CD is compared as text. Because the codes are two-digit strings, '01' to '10' covers
        ' the group 1 codes 01 to 07 used by 小CD設定.
        Dim wCmd As String = "NENDO='0001/01/01' or NENDO='" & fiscalYear & "' and 区分=1" _
             & " and 大CD='" & CType(FindControl("大CD" & wNo.ToString("00")), TextBox).Text.Replace("'", "''") & "'" _
             & " and 中CD='" & CType(FindControl("中CD" & wNo.ToString("00")), TextBox).Text.Replace("'", "''") & "'" _
                & " and 小CD between '01' and '10'"


        ' An insurerNumber from 1 to 299 admits 市組区分 0 or 1. Any other value, including 0 and
        ' numbers of 300 or more, admits 0 or 2.
        If insurerNumber >= 1 And insurerNumber <= 299 Then
            wCmd &= " and 市組区分 in(0|1)"
        Else
            wCmd &= " and 市組区分 in(0|2)"
        End If


        ' One string carries the table, the displayed columns, the built filter and the ordering,
        ' for the selection page to read. Its layout must stay in the form that page expects.
        _selection.gSelCmd = "附表事業名, 小CD As コード, to_char(調整率|'0.0000') As 調整率（一般分）," _
                        & wCmd & ", NENDO ASC | 調整率 ASC,調整率"
        ' Names the group 1 小CD and 調整率 boxes of row wNo, the same pair that 小CD設定 fills for that
        ' group.
        _selection.gSelItem1 = "小CD1" & wNo.ToString("00")
        _selection.gSelItem2 = "調整率1" & wNo.ToString("00")
        ' This row-level handler sets gSelRen to 1, while the per-cell handler sets it to 0.
        _selection.gSelRen = 1
        ' The selection object is placed in Session only after every field is set, because the
        ' page opened next reads it from there.
        Session("Select") = _selection

        Call Window_Open2("選択画面.aspx", "選択画面", 500, 500)

    End Sub

    ''' <summary>
    ''' Builds the group 2 (70歳一般) query for row No, limited to codes 30 to 34. gSelRen is not
    ''' assigned here, so it keeps whatever value _selection already holds.
    ''' </summary>
    Private Sub 調整率設定2(ByVal No As Integer)
        '調整率（70歳一般）
        Dim wCmd As String = "NENDO='0001/01/01' or NENDO='" & fiscalYear & "' and 区分=1" _
             & " and 大CD='" & CType(FindControl("大CD" & No.ToString("00")), TextBox).Text.Replace("'", "''") & "'" _
             & " and 中CD='" & CType(FindControl("中CD" & No.ToString("00")), TextBox).Text.Replace("'", "''") & "'" _
                & " and 小CD between '30' and '34'"

        If insurerNumber >= 1 And insurerNumber <= 299 Then
            wCmd &= " and 市組区分 in(0|1)"
        Else
            wCmd &= " and 市組区分 in(0|2)"
        End If

        _selection.gSelCmd = "附表事業名, 小CD As コード, to_char(調整率|'0.0000') As 調整率（70歳一般）," _
                        & wCmd & ", NENDO ASC | 調整率 ASC,調整率"
        _selection.gSelItem1 = "小CD2" & No.ToString("00")
        _selection.gSelItem2 = "調整率2" & No.ToString("00")
        Session("Select") = _selection

        Call Window_Open2("選択画面.aspx", "選択画面", 500, 500)

    End Sub

    ''' <summary>
    ''' Builds the group 3 (70歳現役) query for row No, limited to codes 19 to 25, with the same 市組区分
    ''' rule. gSelRen is left as it is.
    ''' </summary>
    Private Sub 調整率設定3(ByVal No As Integer)
        '調整率（70歳現役）
        Dim wCmd As String = "NENDO='0001/01/01' or NENDO='" & fiscalYear & "' and 区分=1" _
            & " and 大CD='" & CType(FindControl("大CD" & No.ToString("00")), TextBox).Text.Replace("'", "''") & "'" _
            & " and 中CD='" & CType(FindControl("中CD" & No.ToString("00")), TextBox).Text.Replace("'", "''") & "'" _
                & " and 小CD between '19' and '25'"

        If insurerNumber >= 1 And insurerNumber <= 299 Then
            wCmd &= " and 市組区分 in(0|1)"
        Else
            wCmd &= " and 市組区分 in(0|2)"
        End If

        _selection.gSelCmd = "附表事業名, 小CD As コード, to_char(調整率|'0.0000') As 調整率（70歳現役）," _
                        & wCmd & ", NENDO ASC | 調整率 ASC,調整率"
        _selection.gSelItem1 = "小CD3" & No.ToString("00")
        _selection.gSelItem2 = "調整率3" & No.ToString("00")
        Session("Select") = _selection

        Call Window_Open2("選択画面.aspx", "選択画面", 500, 500)

    End Sub

    ''' <summary>
    ''' Builds the group 4 (未就学児) query for row No, limited to codes 11 to 15. gSelRen is left
    ''' unchanged here too.
    ''' </summary>
    Private Sub 調整率設定4(ByVal No As Integer)
        '調整率（未就学児）
        Dim wCmd As String = "NENDO='0001/01/01' or NENDO='" & fiscalYear & "' and 区分=1" _
            & " and 大CD='" & CType(FindControl("大CD" & No.ToString("00")), TextBox).Text.Replace("'", "''") & "'" _
            & " and 中CD='" & CType(FindControl("中CD" & No.ToString("00")), TextBox).Text.Replace("'", "''") & "'" _
                & " and 小CD between '11' and '15'"

        If insurerNumber >= 1 And insurerNumber <= 299 Then
            wCmd &= " and 市組区分 in(0|1)"
        Else
            wCmd &= " and 市組区分 in(0|2)"
        End If


        _selection.gSelCmd = "附表事業名, 小CD As コード, to_char(調整率|'0.0000') As 調整率（未就学児）," _
                        & wCmd & ", NENDO ASC | 調整率 ASC,調整率"
        _selection.gSelItem1 = "小CD4" & No.ToString("00")
        _selection.gSelItem2 = "調整率4" & No.ToString("00")
        Session("Select") = _selection

        Call Window_Open2("選択画面.aspx", "選択画面", 500, 500)

    End Sub

    ''' <summary>
    ''' Handles the per-cell buttons. The two digits after 調整率設定 give the row (1–9) and then the
    ''' group (1–4). Example: 調整率設定73 gives row 7 and group 3, which filters on codes 19 to 25 and
    ''' targets 小CD307 and 調整率307.
    ''' </summary>
    Protected Sub 調整率個別設定_Click(sender As Object, e As EventArgs) Handles 調整率設定11.Click, 調整率設定12.Click, 調整率設定13.Click, 調整率設定14.Click,
                                                                             調整率設定21.Click, 調整率設定22.Click, 調整率設定23.Click, 調整率設定24.Click,
                                                                             調整率設定31.Click, 調整率設定32.Click, 調整率設定33.Click, 調整率設定34.Click,
                                                                             調整率設定41.Click, 調整率設定42.Click, 調整率設定43.Click, 調整率設定44.Click,
                                                                             調整率設定51.Click, 調整率設定52.Click, 調整率設定53.Click, 調整率設定54.Click,
                                                                             調整率設定61.Click, 調整率設定62.Click, 調整率設定63.Click, 調整率設定64.Click,
                                                                             調整率設定71.Click, 調整率設定72.Click, 調整率設定73.Click, 調整率設定74.Click,
                                                                             調整率設定81.Click, 調整率設定82.Click, 調整率設定83.Click, 調整率設定84.Click,
                                                                             調整率設定91.Click, 調整率設定92.Click, 調整率設定93.Click, 調整率設定94.Click
        Dim btn As Button
        btn = CType(sender, Button)

        ' Each digit is taken with Substring of length 1, so this parsing holds only for rows 1 to
        ' 9 and groups 1 to 4, as in the handled IDs.
        Dim wNo As Integer = CInt(Val(btn.ID.Replace("調整率設定", "").Substring(0, 1)))
        Dim wNo2 As Integer = CInt(Val(btn.ID.Replace("調整率設定", "").Substring(1, 1)))
        Dim wCmd As String = "NENDO='0001/01/01' or NENDO='" & fiscalYear & "' and 区分=1" _
             & " and 大CD='" & CType(FindControl("大CD" & wNo.ToString("00")), TextBox).Text.Replace("'", "''") & "'" _
             & " and 中CD='" & CType(FindControl("中CD" & wNo.ToString("00")), TextBox).Text.Replace("'", "''") & "'"
        ' These code ranges match the ones used by 調整率設定_Click and 調整率設定2 to 調整率設定4, so this
        ' handler can serve every group.
        Select Case wNo2
            Case 1 : wCmd &= " and 小CD between '01' and '10'"
            Case 2 : wCmd &= " and 小CD between '30' and '34'"
            Case 3 : wCmd &= " and 小CD between '19' and '25'"
            Case 4 : wCmd &= " and 小CD between '11' and '15'"
        End Select

        If insurerNumber >= 1 And insurerNumber <= 299 Then
            wCmd &= " and 市組区分 in(0|1)"
        Else
            wCmd &= " and 市組区分 in(0|2)"
        End If


        ' Only the column caption differs between the groups. The filter and the ordering parts
        ' are the same.
        Select Case wNo2
            Case 1 : _selection.gSelCmd = "附表事業名, 小CD As コード, to_char(調整率|'0.0000') As 調整率（一般分）," & wCmd & ", NENDO ASC | 調整率 ASC,調整率"
            Case 2 : _selection.gSelCmd = "附表事業名, 小CD As コード, to_char(調整率|'0.0000') As 調整率（70歳一般）," & wCmd & ", NENDO ASC | 調整率 ASC,調整率"
            Case 3 : _selection.gSelCmd = "附表事業名, 小CD As コード, to_char(調整率|'0.0000') As 調整率（70歳現役）," & wCmd & ", NENDO ASC | 調整率 ASC,調整率"
            Case 4 : _selection.gSelCmd = "附表事業名, 小CD As コード, to_char(調整率|'0.0000') As 調整率（未就学児）," & wCmd & ", NENDO ASC | 調整率 ASC,調整率"
        End Select

        ' The group digit is formatted with one digit and the row with two. For example, "小CD" &
        ' "3" & "07" gives 小CD307, matching the ID pattern read by 小CD設定.
        _selection.gSelItem1 = "小CD" & wNo2.ToString("0") & wNo.ToString("00")
        _selection.gSelItem2 = "調整率" & wNo2.ToString("0") & wNo.ToString("00")
        _selection.gSelRen = 0


        Session("Select") = _selection

        ' Opens the same selection page in a 500 by 500 window, just as the row-level handler
        ' does.
        Call Window_Open2("選択画面.aspx", "選択画面", 500, 500)

    End Sub

End Class
