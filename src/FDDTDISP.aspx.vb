' Shows every row of the SRTWK table in tblData1, 頁行数 rows at a time, with previous and next
' buttons and an exit button. On the first GET, and again on each paging click, Tbl_Set adds the
' header row and Gamen_Set reads the query result from start to end. Gamen_Set adds only the rows
' that fall in the current page, and saves the total row count in ViewState("全行数"). The page index
' lives in ViewState through the 頁 property, and 次頁 needs the count saved by the previous render
' to decide whether to advance. Every request first copies the session's Param_Struct into the g
' fields.
Imports System.Data.Odbc
Imports System.Web
''' <summary>
''' Lists the SRTWK rows in tblData1, 頁行数 rows a page (前頁/次頁). A Param_Struct must be in
''' Session("Param"), or the page sends the user to the login page.
''' </summary>
Public Class FDDTDISP
    Inherits System.Web.UI.Page

    '共通クラス牽引
    Private cm As New ClsCommon()
    ''' <summary>
    ''' Page_Load replaces this with the struct held in Session("Param"), so the New value only
    ''' stands until then.
    ''' </summary>
    Private pm As New ClsCommon.Param_Struct

#Region "共通項目"
    Private guserid As String
    Private gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer
    Private gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer
    Private gﾈﾝｹﾞﾂ As Date
    Private gﾈﾝﾄﾞ As Date
    Private gdiv As Integer
    Private gmenu As String
    Private gikbn1 As Integer
    Private gikbn2 As Integer
    Private gikbn3 As Integer
    Private gskbn1 As String
    Private gskbn2 As String
    Private gskbn3 As String
    Private gchkkey As String                 'データ更新チェック用
    Private gupdchk() As String = {"", "", "", "", "", "", "", "", ""}
#End Region

    '１頁に示す行数
    Private Const 頁行数 As Integer = 20

    '示している頁（0 から）
    Private Property 頁() As Integer
        Get
            ' On the first request nothing is stored yet, so the first page (0) is shown.
            Return If(ViewState("頁") Is Nothing, 0, CInt(ViewState("頁")))
        End Get
        Set(ByVal value As Integer)
            ' Kept in ViewState so the index survives postbacks; a fresh GET starts again at page
            ' 0.
            ViewState("頁") = value
        End Set
    End Property

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Response.Redirect with one argument ends the response, so the copying below does not run
        ' without a session.
        If Session("Param") Is Nothing Then
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            pm = CType(Session("Param"), ClsCommon.Param_Struct)
        End If
        'ログインID取得
        guserid = pm.guserid
        ' These are copied on every request, postbacks included, so click handlers such as 終了 can
        ' read gmenu.
        gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = pm.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
        gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = pm.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
        gﾈﾝｹﾞﾂ = pm.gﾈﾝｹﾞﾂ
        gﾈﾝﾄﾞ = pm.gﾈﾝﾄﾞ
        gdiv = pm.gdiv
        gmenu = pm.gmenu
        gikbn1 = pm.gikbn1
        gikbn2 = pm.gikbn2
        gikbn3 = pm.gikbn3
        gskbn1 = pm.gskbn1
        gskbn2 = pm.gskbn2
        gskbn3 = pm.gskbn3

        ' Rows added in code are not restored from ViewState, so after a postback the table is
        ' rebuilt only by the paging handlers.
        If Not IsPostBack Then
            Tbl_Set()
            Gamen_Set()
            ' Looks two levels deep (page children and their children) for a visible, editable
            ' TextBox and focuses it. Members are reached by late binding on Object. Exit For
            ' leaves only the inner loop, so a later container can call Focus again.
            For Each Ctl As Object In Me.Page.Controls
                For Each Ctl2 As Object In Ctl.Controls
                    If Ctl2.GetType().ToString() = "System.Web.UI.WebControls.TextBox" Then

                        If Ctl2.Visible = True And Ctl2.ReadOnly = False Then
                            Ctl2.Focus()
                            Exit For
                        End If
                    End If

                Next
            Next
        End If
    End Sub
    ''' <summary>
    ''' Builds the header row with five columns, matching the five cells Gamen_Set adds per data
    ''' row. It must run before Gamen_Set so the header is the first row of tblData1.
    ''' </summary>
    Private Sub Tbl_Set()
        Dim objRow As System.Web.UI.WebControls.TableRow
        Dim objCell As System.Web.UI.WebControls.TableCell

        objRow = New System.Web.UI.WebControls.TableRow

        objRow.Style.Add("height", "60px")
        Me.tblData1.Rows.Add(objRow)

        objCell = New System.Web.UI.WebControls.TableCell
        objCell.Text = "ＦＤ年度"
        objCell.Style.Add("border-style", "ridge")
        objCell.Style.Add("text-align", "center")
        objCell.Style.Add("background-color", "#B0C4DE")
        objCell.Style.Add("width", "102px")
        objRow.Cells.Add(objCell)

        objCell = New System.Web.UI.WebControls.TableCell
        objCell.Text = "ＦＤ年月"
        objCell.Style.Add("border-style", "ridge")
        objCell.Style.Add("text-align", "center")
        objCell.Style.Add("background-color", "#B0C4DE")
        objCell.Style.Add("width", "122px")
        objRow.Cells.Add(objCell)

        objCell = New System.Web.UI.WebControls.TableCell
        objCell.Text = "保険者名"
        objCell.Style.Add("border-style", "ridge")
        objCell.Style.Add("text-align", "center")
        objCell.Style.Add("background-color", "#B0C4DE")
        objCell.Style.Add("width", "152px")
        objRow.Cells.Add(objCell)

        objCell = New System.Web.UI.WebControls.TableCell
        objCell.Text = "月/年"
        objCell.Style.Add("border-style", "ridge")
        objCell.Style.Add("text-align", "center")
        objCell.Style.Add("background-color", "#B0C4DE")
        objCell.Style.Add("width", "62px")
        objRow.Cells.Add(objCell)

        objCell = New System.Web.UI.WebControls.TableCell
        objCell.Text = "表"
        objCell.Style.Add("border-style", "ridge")
        objCell.Style.Add("text-align", "center")
        objCell.Style.Add("background-color", "#B0C4DE")
        objCell.Style.Add("width", "42px")
        objRow.Cells.Add(objCell)
    End Sub

    ''' <summary>
    ''' Opens the "kokuho" data source and reads every row of the query. A running count 行 decides
    ''' which rows become table rows, and the reader and connection are released in Finally whatever
    ''' happens.
    ''' </summary>
    Private Function Gamen_Set() As Boolean
        Dim objReader As OdbcDataReader = Nothing
        Dim sSql As String = ""
        Dim odbc1 As New OdbcDatabase
        Dim objRow As System.Web.UI.WebControls.TableRow
        Dim objCell As System.Web.UI.WebControls.TableCell
        Dim 行 As Integer = 0

        Gamen_Set = False

        Dim strMethodName = System.Reflection.MethodBase.GetCurrentMethod().Name

        sSql = Sql_Select_Set()

        Try

            '---------------------------------------------------------------
            ' データベースへ接続
            '---------------------------------------------------------------
            odbc1.Connect("kokuho")                  'データソース

            '---------------------------------------------------------------
            ' レコード取得
            '---------------------------------------------------------------
            objReader = odbc1.ExecuteSql2(sSql, -1)
            ' With no rows the loop is skipped and 全行数 becomes 0, which keeps 次頁 from advancing.
            If objReader.HasRows = True Then                            'あり
                Do While objReader.Read = True
                    '示す頁の行だけ表に加える
                    行 += 1
                    ' Rows outside the page are still read so 行 ends at the full count. Example:
                    ' 頁=2, 頁行数=20 keeps rows 41 to 60, because 行 must be above 40 and at most 60.
                    If 行 <= 頁 * 頁行数 OrElse 行 > (頁 + 1) * 頁行数 Then Continue Do
                    objRow = New System.Web.UI.WebControls.TableRow
                    objRow.Style.Add("height", "30px")                  'TR
                    Me.tblData1.Rows.Add(objRow)

                    objCell = New System.Web.UI.WebControls.TableCell
                    objCell.Text = If(Not IsDBNull(objReader("年度")), objReader("年度"), "")
                    objCell.Style.Add("border-style", "ridge")
                    objCell.Style.Add("text-align", "left")
                    objCell.Style.Add("background-color", "#F0F8FF")
                    objRow.Cells.Add(objCell)

                    objCell = New System.Web.UI.WebControls.TableCell
                    objCell.Text = If(Not IsDBNull(objReader("年月")), objReader("年月"), "")
                    objCell.Style.Add("border-style", "ridge")
                    objCell.Style.Add("text-align", "left")
                    objCell.Style.Add("background-color", "#F0F8FF")
                    objRow.Cells.Add(objCell)

                    objCell = New System.Web.UI.WebControls.TableCell
                    ' Each shown row triggers one lookup of HNM in 保険者マスタ, with a condition built
                    ' from the row's TCD and HCD.
                    objCell.Text = cm.Refer("保険者マスタ", "HNM", "TCD=" & objReader("TCD") & " and HCD=" & objReader("HCD"), "")
                    objCell.Style.Add("border-style", "ridge")
                    objCell.Style.Add("text-align", "left")
                    objCell.Style.Add("background-color", "#F0F8FF")
                    objRow.Cells.Add(objCell)

                    objCell = New System.Web.UI.WebControls.TableCell
                    objCell.Text = If(Not IsDBNull(objReader("YMKIND")),
                       If(objReader("YMKIND") = 1, "月　報",
                       If(objReader("YMKIND") = 2, "年　報", "区分無")), "")
                    objCell.Style.Add("border-style", "ridge")
                    objCell.Style.Add("text-align", "left")
                    objCell.Style.Add("background-color", "#F0F8FF")
                    objRow.Cells.Add(objCell)

                    objCell = New System.Web.UI.WebControls.TableCell
                    objCell.Text = If(Not IsDBNull(objReader("KIND")), objReader("KIND"), "")
                    objCell.Style.Add("border-style", "ridge")
                    objCell.Style.Add("text-align", "left")
                    objCell.Style.Add("background-color", "#F0F8FF")
                    objRow.Cells.Add(objCell)
                Loop
            End If
            ' Runs only when reading finishes without an exception. It records the number of rows
            ' read, not the number shown.
            ViewState("全行数") = 行
        Catch ex As Exception
            ' Logs the client address, browser, user and method with the exception, then rethrows
            ' it to the page.
            Dim strUserHostAddress As String = HttpContext.Current.Request.UserHostAddress
            Dim strBrowserName As String = Request.Browser.Browser & Request.Browser.Version
            cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, strUserHostAddress, strBrowserName, guserid, "FDDTDISP", strMethodName, ex.Source, ex.Message))

            Throw ex
        Finally
            If objReader IsNot Nothing Then
                objReader.Close()
            End If
            odbc1.Disconnect()
        End Try

    End Function

    ''' <summary>
    ''' Selects all columns and rows of SRTWK with no condition. Which rows land on which page
    ''' depends on the order the database returns them.
    ''' </summary>
    Private Function Sql_Select_Set() As String

        Dim sSql As String = ""

        sSql = "select * "
        sSql = sSql & " from SRTWK"


        Sql_Select_Set = sSql
    End Function

    Private Function Sql_Back_Set() As String
        Sql_Back_Set = ""
    End Function

    Private Function BackKey_Set() As Boolean
        Dim ObjOdbcDbIf As New OdbcDatabase

        BackKey_Set = True

        Call Sql_Back_Set()


    End Function

    ''' <summary>
    ''' Connects to "kokuho" and runs pSql through ExecuteSql5. It returns True when the statement
    ''' completes; on an exception it logs and rethrows instead of returning.
    ''' </summary>
    Private Function Data_Update(ByVal pSql As String) As Boolean
        '----------------------------------------------------------------
        'SQLの実行
        '引数  :   SQL文
        '戻り値 : True   更新成功    False  更新失敗
        '----------------------------------------------------------------
        Dim odbc1 As New OdbcDatabase

        Data_Update = False

        Dim strMethodName = System.Reflection.MethodBase.GetCurrentMethod().Name

        Try

            '---------------------------------------------------------------
            ' データベースへ接続
            '---------------------------------------------------------------
            odbc1.Connect("kokuho")                  'データソース

            '---------------------------------------------------------------
            ' insert,updateの実行
            '---------------------------------------------------------------
            odbc1.ExecuteSql5(pSql, -1)


            '---------------------------------------------------------------
            ' データベース切断
            '---------------------------------------------------------------
            odbc1.Disconnect()

            Data_Update = True

        Catch ex As Exception
            '例外が発生した時の処理
            Dim strUserHostAddress As String = HttpContext.Current.Request.UserHostAddress
            Dim strBrowserName As String = Request.Browser.Browser & Request.Browser.Version
            cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, strUserHostAddress, strBrowserName, guserid, "FDDTDISP", strMethodName, ex.Source, ex.Message))

            Throw ex

        Finally
            odbc1.Disconnect()
        End Try
    End Function

    Protected Sub 終了_Click(sender As Object, e As EventArgs) Handles 終了.Click
        ' An empty gmenu sends the user to TG00画.aspx; otherwise it goes back to the menu page
        ' held in the session parameters.
        Response.Redirect(If(gmenu = "", "TG00画.aspx", gmenu))
    End Sub

    Protected Sub 前頁_Click(sender As Object, e As EventArgs) Handles 前頁.Click
        ' Stops at 0, so pressing 前頁 on the first page just redraws it.
        If 頁 > 0 Then 頁 -= 1
        ' The header and rows are rebuilt here because Page_Load does not recreate them on
        ' postback.
        Tbl_Set()
        Gamen_Set()
    End Sub

    Protected Sub 次頁_Click(sender As Object, e As EventArgs) Handles 次頁.Click
        ' Example: with 全行数=45, from 頁=1 the test 40<45 moves to page 2 (rows 41 to 45). From 頁=2
        ' the test 60<45 fails, so the page stays. A missing count converts to 0 and blocks
        ' advancing.
        If (頁 + 1) * 頁行数 < CInt(ViewState("全行数")) Then 頁 += 1
        Tbl_Set()
        ' Running the query again also refreshes 全行数 for the next click.
        Gamen_Set()
    End Sub

    ''' <summary>
    ''' Opens pName in a new browser window through a startup script, with pTitle as the window
    ''' name. The random key from 0 to 99998, padded to five digits, lets several calls in one
    ''' request register separate scripts, since a repeated key is ignored.
    ''' </summary>
    Private Sub Window_Open(ByVal pName As String, Optional ByVal pTitle As String = "印刷画面")
        Dim Key As Random = New Random
        Dim Val As Integer = Key.Next(99999)

        ClientScript.RegisterStartupScript(Me.GetType(),
           "Key" & Val.ToString("00000"),
           "<script type='text/javascript'>" &
           "window.open('" & pName & "','" & pTitle & "','scrollbars=yes,left=0,top=0,resizable=yes,width=900,height=750')" &
           "</script>")
    End Sub

    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)
        ' Removing CR, LF and both quote marks keeps pMsg2 from ending the JavaScript string
        ' literal.
        pMsg2 = pMsg2.Replace(vbCr, "").Replace(vbLf, "").Replace("'", "").Replace("""", "")
        ' The fixed key "Mess1" means only the first JMsgBox call in a request registers its
        ' alert.
        ClientScript.RegisterClientScriptBlock(Me.GetType(), "Mess1", "<script type='text/javascript'>alert('" + pMsg1 + "\n" + pMsg2 + "'); </script>")
    End Sub

End Class
