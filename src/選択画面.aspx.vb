' Shows a pop-up selection list. Page_Load takes the Sel_Struct from Session("Select"),
' Sql_Select_Set turns its gSelCmd into a SELECT, and GridSet binds the result to GridView1.
' Picking a row writes two cell texts into the struct and puts it back in the session. It then
' submits the opener's form1 and closes the pop-up.
Imports System.Data

Partial Public Class 選択画面
    Inherits System.Web.UI.Page

    Protected pTitle As String
    ''' <summary>
    ''' Used with default values when the session holds no Sel_Struct.
    ''' </summary>
    Private sl As ClsCommon.Sel_Struct = New ClsCommon.Sel_Struct

    Private Table1 As New DataTable
    Dim sName As String

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Session("Select") IsNot Nothing Then
            sl = CType(Session("Select"), ClsCommon.Sel_Struct)
        End If

        ' Runs on every load, postbacks included, so the grid is rebuilt before the selection
        ' event handler reads it.
        GridSet()

    End Sub

    Private Function GridSet() As Boolean

        Dim Db As System.Data.Odbc.OdbcConnection = Nothing
        Dim OdbcDb As OdbcDatabase = New OdbcDatabase
        Dim Cmd As System.Data.Odbc.OdbcCommand = Nothing
        Dim Adp As System.Data.Odbc.OdbcDataAdapter = Nothing
        Dim wSql1 As String = ""
        Dim IODidx As Boolean = False
        Dim wCnt As Integer

        wSql1 = Sql_Select_Set()
        If wSql1 = "" Then
            Return IODidx
        End If
        Call Table1.Clear()
        GridView1.DataSource = Nothing
        Call GridView1.Columns.Clear()

        Try
            Db = OdbcDb.Connect2("kokuho")
            Cmd = Db.CreateCommand
            Adp = New System.Data.Odbc.OdbcDataAdapter(Cmd)
            Cmd.CommandText = wSql1
            ' Fill returns the number of rows added; zero rows bring a message, but the empty grid
            ' is still bound.
            wCnt = Adp.Fill(Table1)

            GridView1.DataSource = Table1
            Call GridView1.DataBind()

            If wCnt = 0 Then
                JMsgBox("選択処理", "対象データが存在しません。")
            End If


        Catch ex As Exception
            JMsgBox("選択処理", ex.Message)
        Finally
            If Adp IsNot Nothing Then Adp.Dispose()
            If Db IsNot Nothing Then Db.Close()
        End Try
        Return IODidx
    End Function


    Private Function Sql_Select_Set() As String
        Dim Sql As String = ""
        Dim sSel() As String = sl.gSelCmd.Split(","c)

        ' gSelCmd must split into exactly six comma-separated parts: table, two columns, WHERE,
        ' ORDER BY, title. Inside a part, | becomes a comma and & becomes ||. For example,
        ' T,CD,NM1&NM2,K = 1,CD|NM1,x gives select CD,NM1||NM2 FROM T WHERE K = 1 ORDER BY CD,NM1.
        If sSel.Count <> 6 Then
            Call JMsgBox("選択画面", "パラメータエラー")
            Return Sql
        End If
        sSel(0) = sSel(0).Replace("|", ",").Replace("&", "||")
        sSel(1) = sSel(1).Replace("|", ",").Replace("&", "||")
        sSel(2) = sSel(2).Replace("|", ",").Replace("&", "||")
        sSel(3) = sSel(3).Replace("|", ",").Replace("&", "||")
        sSel(4) = sSel(4).Replace("|", ",").Replace("&", "||")

        Sql = "select " & sSel(1) & "," & sSel(2) & " FROM " & sSel(0)
        If sSel(3) <> "" Then Sql = Sql & " WHERE " & sSel(3)
        If sSel(4) <> "" Then Sql = Sql & " ORDER BY " & sSel(4)
        If sSel(5) <> "" Then pTitle = sSel(5)

        Return Sql
    End Function

    Protected Sub GridView1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles GridView1.SelectedIndexChanged
        Dim idx As Integer

        ' GridView renders empty cells as &nbsp;, so it is removed to give back an empty value.
        sl.gSelData1 = GridView1.SelectedRow.Cells(1).Text.Replace("&nbsp;", "")
        ' A non-zero gSelNo2 picks the cell once and is then reset. An index past the last cell
        ' falls back to 2, so four cells with gSelNo2 = 5 give cell 2.
        idx = 2
        If sl.gSelNo2 <> 0 Then
            idx = sl.gSelNo2
            sl.gSelNo2 = 0
        End If
        If GridView1.SelectedRow.Cells.Count - 1 < idx Then idx = 2
        sl.gSelData2 = GridView1.SelectedRow.Cells(idx).Text.Replace("&nbsp;", "")

        Session("Select") = sl


        Dim sMsg As String = ""

        sMsg = "<script type='text/javascript'>"
        ' Submitting the opener's form1 makes that page post back after Session("Select") has been
        ' updated.
        sMsg += "window.opener.form1.submit();"

        sMsg += "window.close();"

        sMsg += "</script>"

        ClientScript.RegisterStartupScript(Me.GetType(), "Rtn", sMsg)

    End Sub

    ''' <summary>
    ''' Writes the alert straight into the response with Response.Write; pMsg2 has line breaks and
    ''' quotes removed first.
    ''' </summary>
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)
        pMsg2 = pMsg2.Replace(Chr(13), "").Replace(Chr(10), "").Replace("'", "").Replace(Chr(34), "")
        Dim Jmsg As String = "<script language=javascript>"
        Jmsg += "alert('" & pMsg1 & "\n" & pMsg2 & "');"
        Jmsg += "</script>"
        Response.Write(Jmsg)
    End Sub

End Class
