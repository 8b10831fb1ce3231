Imports System.Web.UI.WebControls

Partial Public Class 実績設定01
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' For row No, turns each of the four 給付割合 boxes into a 小CD code and fills in the matching 小CD
    ''' and 調整率 boxes. The row number is formatted with two digits, so 3 becomes "03" and the boxes
    ''' read are 大CD03 and 中CD03. Each column k writes only to 小CDk03 and 調整率k03.
    ''' </summary>
    Private Sub 小CD設定(ByVal No As Integer)
        Dim o_code, c_code, st_code1, st_code2, st_code3, st_code4 As String
        ' Single quotes are doubled here, once, because o_code and c_code are placed inside quoted
        ' literals in all four Refer2 conditions below.
        o_code = CType(FindControl("大CD" & No.ToString("00")), TextBox).Text.Replace("'", "''")
        c_code = CType(FindControl("中CD" & No.ToString("00")), TextBox).Text.Replace("'", "''")
        st_code1 = ""
        st_code2 = ""
        st_code3 = ""
        st_code4 = ""
        ' Val reads the leading number of the text. A blank box gives 0, and a value such as 6
        ' matches no case. Either way st_code1 stays "", so the boxes for column 1 keep whatever
        ' they already held.
        Select Case Val(CType(FindControl("給付割合1" & No.ToString("00")), TextBox).Text)
            Case 10
                st_code1 = "01"
            Case 9.5
                st_code1 = "02"
            Case 9
                st_code1 = "03"
            Case 8.5
                st_code1 = "04"
            Case 8
                st_code1 = "05"
            Case 7.5
                st_code1 = "06"
            Case 7
                st_code1 = "07"
        End Select
        ' Only a ratio listed above gets this far. For example, 給付割合1 of 8.5 gives 小CD1 "04" and a
        ' lookup with 小CD='04'.
        If st_code1 <> "" And Val(CType(FindControl("給付割合1" & No.ToString("00")), TextBox).Text) <> 0 Then   '小CDが空じゃなかったら
            CType(FindControl("小CD1" & No.ToString("00")), TextBox).Text = st_code1                            '小CDを表示し
            ' The value Refer2 returns from 附表事業名 for this year, 区分=2 and the three codes replaces
            ' the 調整率 text. The same lookup is repeated for each column with that column's code.
            CType(FindControl("調整率1" & No.ToString("00")), TextBox).Text = _commonUtilities.Refer2("附表事業名", "調整率", "NENDO='" & fiscalYear & "' and 区分=2 and 大CD='" & o_code & "' and 中CD='" & c_code & "' and 小CD='" & st_code1 & "'", "")                           '調整率を表示
        End If
        ' Column 2 maps ratios 10 to 8 onto "30" to "34". It has no code for 7.5 or 7, so those
        ' leave the column untouched.
        Select Case Val(CType(FindControl("給付割合2" & No.ToString("00")), TextBox).Text)
            Case 10
                st_code2 = "30"
            Case 9.5
                st_code2 = "31"
            Case 9
                st_code2 = "32"
            Case 8.5
                st_code2 = "33"
            Case 8
                st_code2 = "34"
        End Select
        If st_code2 <> "" And Val(CType(FindControl("給付割合2" & No.ToString("00")), TextBox).Text) <> 0 Then    '小CDが空じゃなかったら
            CType(FindControl("小CD2" & No.ToString("00")), TextBox).Text = st_code2                            '小CDを表示し
            CType(FindControl("調整率2" & No.ToString("00")), TextBox).Text = _commonUtilities.Refer2("附表事業名", "調整率", "NENDO='" & fiscalYear & "' and 区分=2 and 大CD='" & o_code & "' and 中CD='" & c_code & "' and 小CD='" & st_code2 & "'", "")                           '調整率を表示
        End If
        ' Column 3 maps 10 to 7.5 onto "24" to "29" and 7 onto "23". All its codes fall in the
        ' 23–29 range that 調整率設定3 and ta_no 3 search.
        Select Case Val(CType(FindControl("給付割合3" & No.ToString("00")), TextBox).Text)
            Case 10
                st_code3 = "24"
            Case 9.5
                st_code3 = "25"
            Case 9
                st_code3 = "26"
            Case 8.5
                st_code3 = "27"
            Case 8
                st_code3 = "28"
            Case 7.5
                st_code3 = "29"
            Case 7
                st_code3 = "23"
        End Select
        If st_code3 <> "" And Val(CType(FindControl("給付割合3" & No.ToString("00")), TextBox).Text) <> 0 Then   '小CDが空じゃなかったら
            CType(FindControl("小CD3" & No.ToString("00")), TextBox).Text = st_code3                            '小CDを表示し
            CType(FindControl("調整率3" & No.ToString("00")), TextBox).Text = _commonUtilities.Refer2("附表事業名", "調整率", "NENDO='" & fiscalYear & "' and 区分=2 and 大CD='" & o_code & "' and 中CD='" & c_code & "' and 小CD='" & st_code3 & "'", "")                           '調整率を表示
        End If
        ' Column 4 maps 10 to 8 onto "11" to "15", the range used by 調整率設定4 and ta_no 4.
        Select Case Val(CType(FindControl("給付割合4" & No.ToString("00")), TextBox).Text)
            Case 10
                st_code4 = "11"
            Case 9.5
                st_code4 = "12"
            Case 9
                st_code4 = "13"
            Case 8.5
                st_code4 = "14"
            Case 8
                st_code4 = "15"
        End Select
        If st_code4 <> "" And Val(CType(FindControl("給付割合4" & No.ToString("00")), TextBox).Text) <> 0 Then   '小CDが空じゃなかったら
            CType(FindControl("小CD4" & No.ToString("00")), TextBox).Text = st_code4                            '小CDを表示し
            CType(FindControl("調整率4" & No.ToString("00")), TextBox).Text = _commonUtilities.Refer2("附表事業名", "調整率", "NENDO='" & fiscalYear & "' and 区分=2 and 大CD='" & o_code & "' and 中CD='" & c_code & "' and 小CD='" & st_code4 & "'", "")                           '調整率を表示
        End If
    End Sub

    ''' <summary>
    ''' Opens the selection page for column 1 of the row whose button was pressed. The row comes
    ''' from the button ID, so "調整率設定05" gives r_no 5, and the boxes read are 大CD05 and 中CD05.
    ''' </summary>
    Protected Sub 調整率設定_Click(sender As Object, e As EventArgs) Handles 調整率設定01.Click, 調整率設定02.Click, 調整率設定03.Click, 調整率設定04.Click, 調整率設定05.Click, 調整率設定06.Click, 調整率設定07.Click, 調整率設定08.Click, 調整率設定09.Click
        Dim r_no As Integer
        ' If an ID ever lacked digits after the prefix, Val would return 0 and the lookups would
        ' target row "00".
        r_no = Val(DirectCast(sender, Button).ID.Replace("調整率設定", ""))
        ' The search is limited to 小CD '01' to '10', the codes 小CD設定 produces for column 1.
        Dim where As String = "NENDO='0001/01/01' or NENDO='" & fiscalYear & "' and 区分=2 and 大CD='" & CType(FindControl("大CD" & r_no.ToString("00")), TextBox).Text.Replace("'", "''") & "' and 中CD='" & CType(FindControl("中CD" & r_no.ToString("00")), TextBox).Text.Replace("'", "''") & "' and 小CD between '01' and '10'"
        ' insurerNumber 1 to 299 appends "in(0|1)", and any other value appends "in(0|2)". For
        ' example, 150 takes the first branch, while 0 or 300 takes the second. The same split is
        ' repeated in every search builder below.
        If insurerNumber >= 1 And insurerNumber <= 299 Then
            where = where & " and 市組区分 in(0|1)"
        Else
            where = where & " and 市組区分 in(0|2)"
        End If

        ''↓↓2014/09/09 ADD BEGIN
        _selection.gSelCmd = "附表事業名, 小CD As コード, to_char(調整率|'0.0000') As 調整率（一般分）," & where & ", NENDO ASC | 調整率 ASC,調整率"
        ''↑↑2014/09/09 ADD END

        _selection.gSelItem1 = "小CD1" & r_no.ToString("00")                                                    'データを受け渡す項目
        ' Together with gSelItem1, this names the column-1 boxes of the same row, for example
        ' 小CD105 and 調整率105 for row 5.
        _selection.gSelItem2 = "調整率1" & r_no.ToString("00")                                                   'データを受け渡す項目
        ' This row-wide handler sets gSelRen to 1, and 調整率個別設定_Click sets it to 0. The three
        ' private builders leave it unchanged.
        _selection.gSelRen = 1
        ' Every field of _selection is assigned before it is stored, so whatever reads
        ' Session("Select") sees the values for this button.
        Session("Select") = _selection
        Window_Open2("選択画面.aspx", "選択画面", 500, 500)                                           '選択画面へジャンプ
    End Sub
    ''' <summary>
    ''' Builds the same kind of selection as the column-1 handler, but for column 2 of row No. It
    ''' searches 小CD '30' to '34' and targets 小CD2/調整率2 of that row.
    ''' </summary>
    Private Sub 調整率設定2(ByVal No As Integer)
        Dim where As String = "NENDO='0001/01/01' or NENDO='" & fiscalYear & "' and 区分=2 and 大CD='" & CType(FindControl("大CD" & No.ToString("00")), TextBox).Text.Replace("'", "''") & "' and 中CD='" & CType(FindControl("中CD" & No.ToString("00")), TextBox).Text.Replace("'", "''") & "' and 小CD between '30' and '34'"
        If insurerNumber >= 1 And insurerNumber <= 299 Then
            where = where & " and 市組区分 in(0|1)"
        Else
            where = where & " and 市組区分 in(0|2)"
        End If

        ''↓↓2014/09/09 ADD BEGIN
        _selection.gSelCmd = "附表事業名, 小CD As コード, to_char(調整率|'0.0000') As 調整率（70歳一般）," & where & ", NENDO ASC | 調整率 ASC,調整率"
        ''↑↑2014/09/09 ADD END

        _selection.gSelItem1 = "小CD2" & No.ToString("00")                                                    'データを受け渡す項目
        ' gSelRen is not assigned here, so it keeps whatever value _selection last held.
        _selection.gSelItem2 = "調整率2" & No.ToString("00")                                                   'データを受け渡す項目
        Session("Select") = _selection
        Window_Open2("選択画面.aspx", "選択画面", 500, 500)                                           '選択画面へジャンプ
    End Sub
    ''' <summary>
    ''' Column-3 variant of the builder, searching 小CD '23' to '29' and targeting 小CD3/調整率3 of row
    ''' No.
    ''' </summary>
    Private Sub 調整率設定3(ByVal No As Integer)
        Dim where As String = "NENDO='0001/01/01' or NENDO='" & fiscalYear & "' and 区分=2 and 大CD='" & CType(FindControl("大CD" & No.ToString("00")), TextBox).Text.Replace("'", "''") & "' and 中CD='" & CType(FindControl("中CD" & No.ToString("00")), TextBox).Text.Replace("'", "''") & "' and 小CD between '23' and '29'"
        If insurerNumber >= 1 And insurerNumber <= 299 Then
            where = where & " and 市組区分 in(0|1)"
        Else
            where = where & " and 市組区分 in(0|2)"
        End If

        ''↓↓2014/09/09 ADD BEGIN
        _selection.gSelCmd = "附表事業名, 小CD As コード, to_char(調整率|'0.0000') As 調整率（70歳現役）," & where & ", NENDO ASC | 調整率 ASC,調整率"
        ''↑↑2014/09/09 ADD END

        _selection.gSelItem1 = "小CD3" & No.ToString("00")                                                    'データを受け渡す項目
        ' As in 調整率設定2, gSelRen carries over from the previous use of _selection.
        _selection.gSelItem2 = "調整率3" & No.ToString("00")                                                   'データを受け渡す項目
        Session("Select") = _selection
        Window_Open2("選択画面.aspx", "選択画面", 500, 500)                                           '選択画面へジャンプ
    End Sub
    ''' <summary>
    ''' Column-4 variant of the builder, searching 小CD '11' to '15' and targeting 小CD4/調整率4 of row
    ''' No.
    ''' </summary>
    Private Sub 調整率設定4(ByVal No As Integer)
        Dim where As String = "NENDO='0001/01/01' or NENDO='" & fiscalYear & "' and 区分=2 and 大CD='" & CType(FindControl("大CD" & No.ToString("00")), TextBox).Text.Replace("'", "''") & "' and 中CD='" & CType(FindControl("中CD" & No.ToString("00")), TextBox).Text.Replace("'", "''") & "' and 小CD between '11' and '15'"
        If insurerNumber >= 1 And insurerNumber <= 299 Then
            where = where & " and 市組区分 in(0|1)"
        Else
            where = where & " and 市組区分 in(0|2)"
        End If

        ''↓↓2014/09/09 ADD BEGIN
        _selection.gSelCmd = "附表事業名, 小CD As コード, to_char(調整率|'0.0000') As 調整率（未就学児）," & where & ", NENDO ASC | 調整率 ASC,調整率"
        ''↑↑2014/09/09 ADD END

        _selection.gSelItem1 = "小CD4" & No.ToString("00")                                                    'データを受け渡す項目
        ' As in the other builders, gSelRen is left as it was.
        _selection.gSelItem2 = "調整率4" & No.ToString("00")                                                   'データを受け渡す項目
        Session("Select") = _selection
        Window_Open2("選択画面.aspx", "選択画面", 500, 500)                                           '選択画面へジャンプ
    End Sub

    ''' <summary>
    ''' Serves the per-cell buttons, whose IDs carry two digits after the prefix: the first is the
    ''' row and the second is the column. The Handles list covers rows 1 to 9 and columns 1 to 4
    ''' only.
    ''' </summary>
    Protected Sub 調整率個別設定_Click(sender As Object, e As EventArgs) Handles 調整率設定11.Click, 調整率設定12.Click, 調整率設定13.Click, 調整率設定14.Click, 調整率設定21.Click, 調整率設定22.Click, 調整率設定23.Click, 調整率設定24.Click, 調整率設定31.Click, 調整率設定32.Click, 調整率設定33.Click, 調整率設定34.Click, 調整率設定41.Click, 調整率設定42.Click, 調整率設定43.Click, 調整率設定44.Click, 調整率設定51.Click, 調整率設定52.Click, 調整率設定53.Click, 調整率設定54.Click, 調整率設定61.Click, 調整率設定62.Click, 調整率設定63.Click, 調整率設定64.Click, 調整率設定71.Click, 調整率設定72.Click, 調整率設定73.Click, 調整率設定74.Click, 調整率設定81.Click, 調整率設定82.Click, 調整率設定83.Click, 調整率設定84.Click, 調整率設定91.Click, 調整率設定92.Click, 調整率設定93.Click, 調整率設定94.Click
        ' CType fails if sender is not a Button. Every handled control is a button, so that case
        ' does not arise.
        Dim btn As Button = CType(sender, Button)      '現在選択中のボタン
        Dim s_id As Integer                            '記録種類
        Dim ta_no As Integer                           '表該当番号
        ' For "調整率設定73", the first digit gives s_id 7, which selects the 大CD07 and 中CD07 boxes.
        s_id = Val(btn.ID.Replace("調整率設定", "").Substring(0, 1))
        ' The second digit gives ta_no 3, which picks the 小CD range and the column title below.
        ta_no = Val(btn.ID.Replace("調整率設定", "").Substring(1, 1))
        Dim where As String = "NENDO='0001/01/01' or NENDO='" & fiscalYear & "' and 区分=2 and 大CD='" & CType(FindControl("大CD" & s_id.ToString("00")), TextBox).Text.Replace("'", "''") & "' and 中CD='" & CType(FindControl("中CD" & s_id.ToString("00")), TextBox).Text.Replace("'", "''") & "'"
        ' These ranges match the codes 小CD設定 writes for each column. Since ta_no is always 1 to 4,
        ' one case always applies.
        Select Case ta_no
            Case 1
                where = where & " and 小CD between '01' and '10'"
            Case 2
                where = where & " and 小CD between '30' and '34'"
            Case 3
                where = where & " and 小CD between '23' and '29'"
            Case 4
                where = where & " and 小CD between '11' and '15'"
        End Select
        If insurerNumber >= 1 And insurerNumber <= 299 Then
            where = where & " and 市組区分 in(0|1)"
        Else
            where = where & " and 市組区分 in(0|2)"
        End If

        ''↓↓2014/09/09 ADD BEGIN
        Select Case ta_no
            ' Only the column title differs between the four cases; the where text is the one
            ' built above.
            Case 1
                _selection.gSelCmd = "附表事業名, 小CD As コード, to_char(調整率|'0.0000') As 調整率（一般分）," & where & ", NENDO ASC | 調整率 ASC,調整率"
            Case 2
                _selection.gSelCmd = "附表事業名, 小CD As コード, to_char(調整率|'0.0000') As 調整率（70歳一般）," & where & ", NENDO ASC | 調整率 ASC,調整率"
            Case 3
                _selection.gSelCmd = "附表事業名, 小CD As コード, to_char(調整率|'0.0000') As 調整率（70歳現役）," & where & ", NENDO ASC | 調整率 ASC,調整率"
            Case 4
                _selection.gSelCmd = "附表事業名, 小CD As コード, to_char(調整率|'0.0000') As 調整率（未就学児）," & where & ", NENDO ASC | 調整率 ASC,調整率"
        End Select
        ''↑↑2014/09/09 ADD END

        _selection.gSelItem1 = "小CD" & ta_no.ToString("0") & s_id.ToString("00")                                                    'データを受け渡す項目
        _selection.gSelItem2 = "調整率" & ta_no.ToString("0") & s_id.ToString("00")                                                   'データを受け渡す項目
        ' Set to 0 here, in contrast to the 1 set by 調整率設定_Click.
        _selection.gSelRen = 0
        Session("Select") = _selection
        Window_Open2("選択画面.aspx", "選択画面", 500, 500)                                           '選択画面へジャンプ
    End Sub

End Class
