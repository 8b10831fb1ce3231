' Handles the back button of the 療養費 input page and holds two client-script helpers. The click
' handler turns gdiv into a log label and a flag column name. It then either logs a plain return,
' or deletes the current 秋田療養費 row when 地単有無表 has no DIV 1 registration and logs a cancel. It ends
' by redirecting to the stored menu. Window_Open and JMsgBox put JavaScript into the page output.
Partial Public Class 療養費画
    Inherits System.Web.UI.Page

    '共通

#Region " Webform"

#End Region

#Region " 戻るボタン_Click"
    Protected Sub 戻るボタン_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 戻るボタン.Click
        Dim mojix As String = "入力処理　療養費"
        Dim flg As String = ""

        Select Case gdiv
            Case 0
                mojix += "（全体）"
                flg = "FLG0204"
            Case 1
                mojix += "（一般）"
                flg = "FLG0214"
            Case 2
                mojix += "（70一）"
                flg = "FLG0224"
            Case 3
                mojix += "（70現）"
                flg = "FLG0234"
            Case 4
                mojix += "（未就）"
                flg = "FLG0244"
            Case 5
                mojix += "（前期）"
                flg = "FLG0254"
        End Select

        ' The button's client script works as a state marker. An empty OnClientClick selects this
        ' branch, and any script on it selects the after-save branch.
        If Me.戻るボタン.OnClientClick = "" Then '保存無し戻る場合

            Dim oCom As New TanClass
            ' TGSJ画 is skipped only when gdiv is 1.
            If gdiv <> 1 Then
                oCom.TGSJ画(gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ)
            End If

            Common.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, HnmLabel.Text, "地単月次", mojix, "")
        Else '保存後戻る場合
            Dim wDBA As New OdbcDatabase
            Dim wSql As String
            wSql = "Delete From 秋田療養費 Where " _
            & "TUKI ='" & gﾈﾝｹﾞﾂ & "'" _
            & " And TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ _
            & " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ _
            & " And DIV = " & gdiv & ";"

            ' Refer2 always checks DIV = 1 for the same month, prefecture and insurer, whatever
            ' the current gdiv. Only a result of 0 deletes the row. Otherwise the row stays and
            ' only the cancel log is written.
            If Common.Refer2("地単有無表", flg, "TUKI ='" & gﾈﾝｹﾞﾂ & "'" _
            & " And TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ _
            & " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ _
            & " And DIV = 1", "") = 0 Then  '共通が無登録の場合に削除

                wDBA.Connect("kokuho")
                wDBA.ExecuteSql5(wSql, -1)
                wDBA.Disconnect()
                wDBA.Dispose()
            End If
            Common.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, HnmLabel.Text, "地単月次", mojix & "（キャンセル）", "")
        End If

        ' An empty gmenu falls back to TGMENU.aspx. Response.Redirect ends the request.
        If gmenu = "" Then
            Response.Redirect("TGMENU.aspx")
        Else
            Response.Redirect(gmenu)
        End If

    End Sub
#End Region


#Region "印刷Window"
    Private Sub Window_Open(ByVal pName As String, Optional ByVal pTitle As String = "印刷画面")
        Dim rnd As New Random()
        ' The key runs from 0 to 99998 and is padded to five digits. This gives each registration
        ' its own script key, so repeated calls in one request are not dropped as duplicates,
        ' unless two draws coincide.
        Dim key As Integer = rnd.Next(99999)
        ClientScript.RegisterStartupScript(Me.GetType(), "Key" + key.ToString("00000"), _
         "<script type='text/javascript'>window.open('" + pName + "','" + pTitle + "','scrollbars=yes,left=0,top=0,resizable=yes,width=900,height=750')</script>")
    End Sub
#End Region

#Region "データセット"
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)
        'メッセージ中の改行・クォートを除去し、アラート動作とする
        pMsg2 = pMsg2.Replace(vbCr, "").Replace(vbLf, "").Replace("'", "").Replace("""", "")
        ' Because the key Mess1 is fixed, only the first JMsgBox call in a request is emitted.
        ' ClientScript ignores later registrations with the same key.
        ClientScript.RegisterClientScriptBlock(Me.GetType(), "Mess1", _
             "<script type='text/javascript'>" _
           & "alert('" & pMsg1 & "\n" & pMsg2 & "'); " _
           & "</script>")
    End Sub
#End Region

End Class
