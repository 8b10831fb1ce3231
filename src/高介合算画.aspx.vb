' Code-behind for an ASP.NET page that edits one 高介合算 row, keyed by month (TUKI), TCD, HCD and
' division (DIV). The register button checks the screen, then runs Data_Update and Data_Set in one
' ODBC transaction, committing on success or rolling back and logging on failure. The back
' button's OnClientClick is shared state between the two handlers: an empty value marks a
' committed save. The back handler then either calls TanClass.TGSJ画 or conditionally deletes the
' row as a cancel, writes a log entry and redirects. Option Strict Off allows the implicit
' Date-to-String conversion used when yearMonth is concatenated into SQL.
Option Strict Off
Imports System.Data.Odbc

Partial Public Class 高介合算画
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' User id written into the error log and into both Log_Put entries of the back handler.
    ''' </summary>
    Private guserid As String

    '-- 変数や情報を取得
    ''' <summary>
    ''' Together with prefectureNumber, yearMonth and _division this forms the key of the 高介合算 row
    ''' (HCD, TCD, TUKI, DIV) used by both the update and the cancel delete.
    ''' </summary>
    Private insurerNumber As Integer
    ''' <summary>
    ''' Month part of the row key (TUKI); it is turned into text by implicit conversion wherever it
    ''' is concatenated into SQL, so the UPDATE and the cancel DELETE format it the same way.
    ''' </summary>
    Private yearMonth As Date
    ''' <summary>
    ''' Passed only to _common.Log_Put, never into the SQL of this page.
    ''' </summary>
    Private fiscalYear As Date     'Add 20150810
    ''' <summary>
    ''' DIV key of the row; values 0 to 5 also choose the log suffix and the 地単有無表 flag column in
    ''' the back handler.
    ''' </summary>
    Private _division As Integer
    ''' <summary>
    ''' Redirect target for the back button; an empty value sends the user to TGMENU.aspx instead.
    ''' </summary>
    Private gmenu As String

    '-- クラス

    Protected WithEvents Month As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Control naming maps onto columns: BlockNInputK fills column TNK, and BlockNCheck1/2 fill
    ''' CHK(2N-1)/CHK(2N); for example, Block3Input4 goes to T34 and Block3Check2 to CHK06.
    ''' </summary>
    Protected WithEvents Block1Input1 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Block1Input2 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Block1Input4 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Block1Input5 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Block1Input3 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Block1Input6 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Block1Input7 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Block1Check1 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Block1Check2 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Block2Input1 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Block2Input2 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Block2Input4 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Block2Input5 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Block2Input3 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Block2Input6 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Block2Input7 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Block2Check1 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Block2Check2 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Block3Input1 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Block3Input2 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Block3Input4 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Block3Input5 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Block3Input3 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Block3Input6 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Block3Input7 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Block3Check1 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Block3Check2 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Block4Input1 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Block4Input2 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Block4Input4 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Block4Input5 As Global.System.Web.UI.WebControls.TextBox

    ''' <summary>
    ''' Builds one UPDATE statement for all fifteen blocks, 7 numeric columns plus 2 check columns
    ''' each (only block 1 to 4 controls are declared here). Its WHERE clause also tests UPDCHK, so
    ''' the statement changes nothing if another save has already replaced that token.
    ''' </summary>
    Private Function Sql_Update_Set_01() As String

        Dim strReturn As String

        strReturn = "UPDATE 高介合算 SET "

        ' Decimal.Parse throws on empty or non-numeric text, so a single bad box aborts building
        ' the whole statement before any SQL runs. Parsing and ToString both use the current
        ' culture.
        strReturn = strReturn & " T11 =  " & Decimal.Parse(Block1Input1.Text).ToString()
        strReturn = strReturn & ",T12 =  " & Decimal.Parse(Block1Input2.Text).ToString()
        strReturn = strReturn & ",T14 =  " & Decimal.Parse(Block1Input4.Text).ToString()
        strReturn = strReturn & ",T15 =  " & Decimal.Parse(Block1Input5.Text).ToString()
        strReturn = strReturn & ",T13 =  " & Decimal.Parse(Block1Input3.Text).ToString()
        strReturn = strReturn & ",T16 =  " & Decimal.Parse(Block1Input6.Text).ToString()
        strReturn = strReturn & ",T17 =  " & Decimal.Parse(Block1Input7.Text).ToString()
        ' Check labels are quoted as SQL string literals after passing through
        ' _common.SanitizeSQL; numeric columns are written unquoted.
        strReturn = strReturn & ",CHK01 = '" & _common.SanitizeSQL(Block1Check1.Text) & "'"
        strReturn = strReturn & ",CHK02 = '" & _common.SanitizeSQL(Block1Check2.Text) & "'"
        strReturn = strReturn & ",T21 =  " & Decimal.Parse(Block2Input1.Text).ToString()
        strReturn = strReturn & ",T22 =  " & Decimal.Parse(Block2Input2.Text).ToString()
        strReturn = strReturn & ",T24 =  " & Decimal.Parse(Block2Input4.Text).ToString()
        strReturn = strReturn & ",T25 =  " & Decimal.Parse(Block2Input5.Text).ToString()
        strReturn = strReturn & ",T23 =  " & Decimal.Parse(Block2Input3.Text).ToString()
        strReturn = strReturn & ",T26 =  " & Decimal.Parse(Block2Input6.Text).ToString()
        strReturn = strReturn & ",T27 =  " & Decimal.Parse(Block2Input7.Text).ToString()
        strReturn = strReturn & ",CHK03 = '" & _common.SanitizeSQL(Block2Check1.Text) & "'"
        strReturn = strReturn & ",CHK04 = '" & _common.SanitizeSQL(Block2Check2.Text) & "'"
        strReturn = strReturn & ",T31 =  " & Decimal.Parse(Block3Input1.Text).ToString()
        strReturn = strReturn & ",T32 =  " & Decimal.Parse(Block3Input2.Text).ToString()
        strReturn = strReturn & ",T34 =  " & Decimal.Parse(Block3Input4.Text).ToString()
        strReturn = strReturn & ",T35 =  " & Decimal.Parse(Block3Input5.Text).ToString()
        strReturn = strReturn & ",T33 =  " & Decimal.Parse(Block3Input3.Text).ToString()
        strReturn = strReturn & ",T36 =  " & Decimal.Parse(Block3Input6.Text).ToString()
        strReturn = strReturn & ",T37 =  " & Decimal.Parse(Block3Input7.Text).ToString()
        strReturn = strReturn & ",CHK05 = '" & _common.SanitizeSQL(Block3Check1.Text) & "'"
        strReturn = strReturn & ",CHK06 = '" & _common.SanitizeSQL(Block3Check2.Text) & "'"
        strReturn = strReturn & ",T41 =  " & Decimal.Parse(Block4Input1.Text).ToString()
        strReturn = strReturn & ",T42 =  " & Decimal.Parse(Block4Input2.Text).ToString()
        strReturn = strReturn & ",T44 =  " & Decimal.Parse(Block4Input4.Text).ToString()
        strReturn = strReturn & ",T45 =  " & Decimal.Parse(Block4Input5.Text).ToString()
        strReturn = strReturn & ",T43 =  " & Decimal.Parse(Block4Input3.Text).ToString()
        strReturn = strReturn & ",T46 =  " & Decimal.Parse(Block4Input6.Text).ToString()
        strReturn = strReturn & ",T47 =  " & Decimal.Parse(Block4Input7.Text).ToString()
        strReturn = strReturn & ",CHK07 = '" & _common.SanitizeSQL(Block4Check1.Text) & "'"
        strReturn = strReturn & ",CHK08 = '" & _common.SanitizeSQL(Block4Check2.Text) & "'"
        strReturn = strReturn & ",T51 =  " & Decimal.Parse(Block5Input1.Text).ToString()
        strReturn = strReturn & ",T52 =  " & Decimal.Parse(Block5Input2.Text).ToString()
        strReturn = strReturn & ",T54 =  " & Decimal.Parse(Block5Input4.Text).ToString()
        strReturn = strReturn & ",T55 =  " & Decimal.Parse(Block5Input5.Text).ToString()
        strReturn = strReturn & ",T53 =  " & Decimal.Parse(Block5Input3.Text).ToString()
        strReturn = strReturn & ",T56 =  " & Decimal.Parse(Block5Input6.Text).ToString()
        strReturn = strReturn & ",T57 =  " & Decimal.Parse(Block5Input7.Text).ToString()
        strReturn = strReturn & ",CHK09 = '" & _common.SanitizeSQL(Block5Check1.Text) & "'"
        strReturn = strReturn & ",CHK10 = '" & _common.SanitizeSQL(Block5Check2.Text) & "'"
        strReturn = strReturn & ",T61 =  " & Decimal.Parse(Block6Input1.Text).ToString()
        strReturn = strReturn & ",T62 =  " & Decimal.Parse(Block6Input2.Text).ToString()
        strReturn = strReturn & ",T64 =  " & Decimal.Parse(Block6Input4.Text).ToString()
        strReturn = strReturn & ",T65 =  " & Decimal.Parse(Block6Input5.Text).ToString()
        strReturn = strReturn & ",T63 =  " & Decimal.Parse(Block6Input3.Text).ToString()
        strReturn = strReturn & ",T66 =  " & Decimal.Parse(Block6Input6.Text).ToString()
        strReturn = strReturn & ",T67 =  " & Decimal.Parse(Block6Input7.Text).ToString()
        strReturn = strReturn & ",CHK11 = '" & _common.SanitizeSQL(Block6Check1.Text) & "'"
        strReturn = strReturn & ",CHK12 = '" & _common.SanitizeSQL(Block6Check2.Text) & "'"
        strReturn = strReturn & ",T71 =  " & Decimal.Parse(Block7Input1.Text).ToString()
        strReturn = strReturn & ",T72 =  " & Decimal.Parse(Block7Input2.Text).ToString()
        strReturn = strReturn & ",T74 =  " & Decimal.Parse(Block7Input4.Text).ToString()
        strReturn = strReturn & ",T75 =  " & Decimal.Parse(Block7Input5.Text).ToString()
        strReturn = strReturn & ",T73 =  " & Decimal.Parse(Block7Input3.Text).ToString()
        strReturn = strReturn & ",T76 =  " & Decimal.Parse(Block7Input6.Text).ToString()
        strReturn = strReturn & ",T77 =  " & Decimal.Parse(Block7Input7.Text).ToString()
        strReturn = strReturn & ",CHK13 = '" & _common.SanitizeSQL(Block7Check1.Text) & "'"
        strReturn = strReturn & ",CHK14 = '" & _common.SanitizeSQL(Block7Check2.Text) & "'"
        strReturn = strReturn & ",T81 =  " & Decimal.Parse(Block8Input1.Text).ToString()
        strReturn = strReturn & ",T82 =  " & Decimal.Parse(Block8Input2.Text).ToString()
        strReturn = strReturn & ",T84 =  " & Decimal.Parse(Block8Input4.Text).ToString()
        strReturn = strReturn & ",T85 =  " & Decimal.Parse(Block8Input5.Text).ToString()
        strReturn = strReturn & ",T83 =  " & Decimal.Parse(Block8Input3.Text).ToString()
        strReturn = strReturn & ",T86 =  " & Decimal.Parse(Block8Input6.Text).ToString()
        strReturn = strReturn & ",T87 =  " & Decimal.Parse(Block8Input7.Text).ToString()
        strReturn = strReturn & ",CHK15 = '" & _common.SanitizeSQL(Block8Check1.Text) & "'"
        strReturn = strReturn & ",CHK16 = '" & _common.SanitizeSQL(Block8Check2.Text) & "'"
        strReturn = strReturn & ",T91 =  " & Decimal.Parse(Block9Input1.Text).ToString()
        strReturn = strReturn & ",T92 =  " & Decimal.Parse(Block9Input2.Text).ToString()
        strReturn = strReturn & ",T94 =  " & Decimal.Parse(Block9Input4.Text).ToString()
        strReturn = strReturn & ",T95 =  " & Decimal.Parse(Block9Input5.Text).ToString()
        strReturn = strReturn & ",T93 =  " & Decimal.Parse(Block9Input3.Text).ToString()
        strReturn = strReturn & ",T96 =  " & Decimal.Parse(Block9Input6.Text).ToString()
        strReturn = strReturn & ",T97 =  " & Decimal.Parse(Block9Input7.Text).ToString()
        strReturn = strReturn & ",CHK17 = '" & _common.SanitizeSQL(Block9Check1.Text) & "'"
        strReturn = strReturn & ",CHK18 = '" & _common.SanitizeSQL(Block9Check2.Text) & "'"
        ' Blocks 10, 12 and 14 list Input1 last; column order in a SET list has no effect on the
        ' result.
        strReturn = strReturn & ",T102 =  " & Decimal.Parse(Block10Input2.Text).ToString()
        strReturn = strReturn & ",T104 =  " & Decimal.Parse(Block10Input4.Text).ToString()
        strReturn = strReturn & ",T105 =  " & Decimal.Parse(Block10Input5.Text).ToString()
        strReturn = strReturn & ",T103 =  " & Decimal.Parse(Block10Input3.Text).ToString()
        strReturn = strReturn & ",T106 =  " & Decimal.Parse(Block10Input6.Text).ToString()
        strReturn = strReturn & ",T107 =  " & Decimal.Parse(Block10Input7.Text).ToString()
        strReturn = strReturn & ",T101 =  " & Decimal.Parse(Block10Input1.Text).ToString()
        strReturn = strReturn & ",CHK19 = '" & _common.SanitizeSQL(Block10Check1.Text) & "'"
        strReturn = strReturn & ",CHK20 = '" & _common.SanitizeSQL(Block10Check2.Text) & "'"
        strReturn = strReturn & ",T111 =  " & Decimal.Parse(Block11Input1.Text).ToString()
        strReturn = strReturn & ",T112 =  " & Decimal.Parse(Block11Input2.Text).ToString()
        strReturn = strReturn & ",T114 =  " & Decimal.Parse(Block11Input4.Text).ToString()
        strReturn = strReturn & ",T115 =  " & Decimal.Parse(Block11Input5.Text).ToString()
        strReturn = strReturn & ",T113 =  " & Decimal.Parse(Block11Input3.Text).ToString()
        strReturn = strReturn & ",T116 =  " & Decimal.Parse(Block11Input6.Text).ToString()
        strReturn = strReturn & ",T117 =  " & Decimal.Parse(Block11Input7.Text).ToString()
        strReturn = strReturn & ",CHK21 = '" & _common.SanitizeSQL(Block11Check1.Text) & "'"
        strReturn = strReturn & ",CHK22 = '" & _common.SanitizeSQL(Block11Check2.Text) & "'"
        strReturn = strReturn & ",T122 =  " & Decimal.Parse(Block12Input2.Text).ToString()
        strReturn = strReturn & ",T124 =  " & Decimal.Parse(Block12Input4.Text).ToString()
        strReturn = strReturn & ",T125 =  " & Decimal.Parse(Block12Input5.Text).ToString()
        strReturn = strReturn & ",T123 =  " & Decimal.Parse(Block12Input3.Text).ToString()
        strReturn = strReturn & ",T126 =  " & Decimal.Parse(Block12Input6.Text).ToString()
        strReturn = strReturn & ",T127 =  " & Decimal.Parse(Block12Input7.Text).ToString()
        strReturn = strReturn & ",T121 =  " & Decimal.Parse(Block12Input1.Text).ToString()
        strReturn = strReturn & ",CHK23 = '" & _common.SanitizeSQL(Block12Check1.Text) & "'"
        strReturn = strReturn & ",CHK24 = '" & _common.SanitizeSQL(Block12Check2.Text) & "'"
        strReturn = strReturn & ",T131 =  " & Decimal.Parse(Block13Input1.Text).ToString()
        strReturn = strReturn & ",T132 =  " & Decimal.Parse(Block13Input2.Text).ToString()
        strReturn = strReturn & ",T134 =  " & Decimal.Parse(Block13Input4.Text).ToString()
        strReturn = strReturn & ",T135 =  " & Decimal.Parse(Block13Input5.Text).ToString()
        strReturn = strReturn & ",T133 =  " & Decimal.Parse(Block13Input3.Text).ToString()
        strReturn = strReturn & ",T136 =  " & Decimal.Parse(Block13Input6.Text).ToString()
        strReturn = strReturn & ",T137 =  " & Decimal.Parse(Block13Input7.Text).ToString()
        strReturn = strReturn & ",CHK25 = '" & _common.SanitizeSQL(Block13Check1.Text) & "'"
        strReturn = strReturn & ",CHK26 = '" & _common.SanitizeSQL(Block13Check2.Text) & "'"
        strReturn = strReturn & ",T142 =  " & Decimal.Parse(Block14Input2.Text).ToString()
        strReturn = strReturn & ",T144 =  " & Decimal.Parse(Block14Input4.Text).ToString()
        strReturn = strReturn & ",T145 =  " & Decimal.Parse(Block14Input5.Text).ToString()
        strReturn = strReturn & ",T143 =  " & Decimal.Parse(Block14Input3.Text).ToString()
        strReturn = strReturn & ",T146 =  " & Decimal.Parse(Block14Input6.Text).ToString()
        strReturn = strReturn & ",T147 =  " & Decimal.Parse(Block14Input7.Text).ToString()
        strReturn = strReturn & ",T141 =  " & Decimal.Parse(Block14Input1.Text).ToString()
        strReturn = strReturn & ",CHK27 = '" & _common.SanitizeSQL(Block14Check1.Text) & "'"
        strReturn = strReturn & ",CHK28 = '" & _common.SanitizeSQL(Block14Check2.Text) & "'"
        strReturn = strReturn & ",T151 =  " & Decimal.Parse(Block15Input1.Text).ToString()
        strReturn = strReturn & ",T152 =  " & Decimal.Parse(Block15Input2.Text).ToString()
        strReturn = strReturn & ",T154 =  " & Decimal.Parse(Block15Input4.Text).ToString()
        strReturn = strReturn & ",T155 =  " & Decimal.Parse(Block15Input5.Text).ToString()
        strReturn = strReturn & ",T153 =  " & Decimal.Parse(Block15Input3.Text).ToString()
        strReturn = strReturn & ",T156 =  " & Decimal.Parse(Block15Input6.Text).ToString()
        strReturn = strReturn & ",T157 =  " & Decimal.Parse(Block15Input7.Text).ToString()
        strReturn = strReturn & ",CHK29 = '" & _common.SanitizeSQL(Block15Check1.Text) & "'"
        strReturn = strReturn & ",CHK30 = '" & _common.SanitizeSQL(Block15Check2.Text) & "'"
        ' The new token _updateCheckFlags(0) is written into UPDCHK by the same statement that
        ' requires the old token, so the token and the data change together.
        strReturn = strReturn & ",UPDCHK = '" & _updateCheckFlags(0) & "'"
        ' The four key parts here are the same ones the cancel DELETE in 戻るボタン_Click uses, so both
        ' touch the same single row.
        strReturn = strReturn & "  where" & _
                                " TUKI =  '" & yearMonth & "' " & _
                                " and  " & _
                                "TCD =  " & prefectureNumber.ToString() & " " & _
                                " and  " & _
                                "HCD =  " & insurerNumber.ToString() & " " & _
                                " and  " & _
                                "DIV =  " & _division
        ' Optimistic check: the row is updated only while its stored UPDCHK still equals
        ' _updateCheckFlags(1). A concurrent save that changed it leaves this UPDATE matching zero
        ' rows.
        strReturn = strReturn & " AND UPDCHK = '" & _updateCheckFlags(1) & "';"

        Return strReturn

    End Function

    ''' <summary>
    ''' Saves the screen in one transaction. On any exception it restores the state it changed, so
    ''' the page can be submitted again or left as a cancel.
    ''' </summary>
    Protected Sub 登録ボタン_Click(sender As Object, e As EventArgs) Handles 登録ボタン.Click

        Dim odbc As New OdbcDatabase()
        ' Upper bound 8 gives 9 elements, the same count Array.Copy moves to and from
        ' _updateCheckFlags.
        Dim updchk(8) As String
        Dim thisMethod As String = System.Reflection.MethodBase.GetCurrentMethod().Name

        ' Validation failure returns before any connection is opened or state is touched.
        If Gamen_Check() = False Then Exit Sub

        ' Snapshot taken before the transaction so the catch block can put the flags back if
        ' Data_Update or Data_Set has changed them.
        Array.Copy(_updateCheckFlags, updchk, 9)      '更新チェック
        ' Saved because the value is cleared after the update; restoring it on failure makes the
        ' back button treat the visit as unsaved again.
        Dim updclick As String = 戻るボタン.OnClientClick

        Try

            ' Data_Update and Data_Set both run inside this one transaction, so a failure in
            ' either undoes both.
            odbc.Connect("kokuho")
            odbc.BeginTransaction()

            ' The back button's client click is cleared right after the update, marking the page
            ' as saved for 戻るボタン_Click; if Data_Set then throws, the catch restores it.
            Data_Update(odbc)
            戻るボタン.OnClientClick = ""

            Data_Set(odbc)

            ' The commit happens only after both steps succeed; the success message and the focus
            ' change follow it.
            odbc.CommitTransaction()

            ShowMessageBox("データ登録", "入力したデータを登録しました。")
            戻るボタン.Focus()

        Catch ex As Exception

            ' Restores the 9 flags from the snapshot so a retry starts from the pre-save tokens.
            Array.Copy(updchk, _updateCheckFlags, 9)      '更新チェック
            ' After the restore, the first flag is blanked, and that blanked array is what gets
            ' stored in the session.
            _updateCheckFlags(0) = String.Empty
            ' Stores the restored array under "UpdChk" so it is available on the next request.
            Session("UpdChk") = _updateCheckFlags
            戻るボタン.OnClientClick = updclick

            ' Rollback runs after the page state is restored; the Finally block still disconnects
            ' even if this call throws.
            Call odbc.RollbackTransaction()
            Dim remoteAddress = System.Web.HttpContext.Current.Request.UserHostAddress
            Dim browser = Request.Browser.Browser + Request.Browser.Version
            ' The log line records client address, browser name and version, user, page name,
            ' method name, and the exception source and message.
            _common.LogWrite(String.Format(_common.ErrorLogMessageFormat, remoteAddress, browser, guserid, "高介合算画", thisMethod, ex.Source, ex.Message))
            ShowMessageBox(thisMethod, ex.Message)

        Finally
            ' Runs on both success and failure, so the connection is never left open by this
            ' handler.
            odbc.Disconnect()
        End Try

    End Sub

    ''' <summary>
    ''' Leaves the page. With a committed save it runs TanClass.TGSJ画 and logs; otherwise it logs a
    ''' cancel and may delete the row first. In both cases it redirects.
    ''' </summary>
    Protected Sub 戻るボタン_Click(sender As Object, e As EventArgs) Handles 戻るボタン.Click

        Dim s_msge As String = "入力処理　高額介護"
        Dim hyoji As String = ""
        Select Case _division
            Case 0
                s_msge += "（全体）"
                hyoji = "FLG0207"
            Case 1
                s_msge += "（一般）"
                hyoji = "FLG0217"
            Case 2
                s_msge += "（70一）"
                hyoji = "FLG0227"
            Case 3
                s_msge += "（70現）"
                hyoji = "FLG0237"
            Case 4
                s_msge += "（未就）"
                hyoji = "FLG0247"
            Case 5
                s_msge += "（前期）"
                hyoji = "FLG0257"
        End Select

        ' An empty OnClientClick means a save in this page was committed. Any
        ' other value means the user is leaving without saving.
        If Me.戻るボタン.OnClientClick = "" Then

            Dim ClassTGSJ As New TanClass

            ' Runs only after a committed save in this page, with the same month, TCD and HCD as
            ' the row that was saved.
            Call ClassTGSJ.TGSJ画(yearMonth, prefectureNumber, insurerNumber)
            Call _common.Log_Put(guserid, fiscalYear, yearMonth, InsurerName.Text, "地単月次", s_msge, "")       'Update 20150810
        Else
            Dim ODBC As New OdbcDatabase
            ' Deletes by the same four-part key that Sql_Update_Set_01 updates.
            Dim strTukiSql As String = "Delete From 高介合算 Where TUKI ='" & yearMonth & "' And TCD = " & prefectureNumber & " And HCD = " & insurerNumber & " And DIV = " & _division & ";"

            ' The delete runs only when Refer2 returns 0 for column hyoji of 地単有無表 on this month,
            ' TCD and HCD. Note that this lookup always filters DIV = 1, whatever the current
            ' _division is.
            If _common.Refer2("地単有無表", hyoji, "TUKI ='" & yearMonth & "' And TCD = " & prefectureNumber & " And HCD = " & insurerNumber & " And DIV = 1", "") = 0 Then '全体データがない
                ODBC.Connect("kokuho")
                ' This delete opens its own connection without a transaction, and it is closed and
                ' disposed straight after.
                ODBC.ExecuteSql5(strTukiSql, -1)
                ODBC.Disconnect()
                ODBC.Dispose()
            End If

            ' The cancel log is written whether or not the delete ran.
            Call _common.Log_Put(guserid, fiscalYear, yearMonth, InsurerName.Text, "地単月次", s_msge & "（キャンセル）", "")      'Update 20150810
        End If

        '前画面へリードバック
        If gmenu = "" Then
            ' Response.Redirect ends the current response, so no code after this If block runs.
            Response.Redirect("TGMENU.aspx")
        Else
            Response.Redirect(gmenu)
        End If

    End Sub

    ''' <summary>
    ''' Opens pName in a new browser window 900 by 750 at the top-left corner through a startup
    ''' script. pName and pTitle are placed inside single-quoted JavaScript strings.
    ''' </summary>
    Private Sub Window_Open(pName As String, Optional pTitle As String = "印刷画面")

        Dim rnd As New Random
        ' Next(99999) gives 0 to 99998; for example, 42 formats as "Key00042". The random key lets
        ' more than one popup be registered in a single request, because a repeated type and key
        ' pair would be ignored.
        Dim intRnd As Integer = rnd.Next(99999)
        ClientScript.RegisterStartupScript(Me.GetType(), "Key" & intRnd.ToString("00000"), "<script type='text/javascript'>window.open('" & pName & "','" & pTitle & "','scrollbars=yes,left=0,top=0,resizable=yes,width=900,height=750')</script>")

    End Sub

    ''' <summary>
    ''' Shows an alert with pMsg1 and pMsg2 on two lines.
    ''' </summary>
    Private Sub ShowMessageBox(pMsg1 As String, pMsg2 As String)

        ' Strips CR, LF and both quote characters so pMsg2 cannot break the single-quoted
        ' JavaScript literal; for example, "Can't" followed by a CR and LF and then "save" becomes
        ' "Cantsave". pMsg1 is inserted unchanged.
        pMsg2 = pMsg2.Replace(vbCr, "").Replace(vbLf, "").Replace("'", "").Replace("""", "")

        ' The key "Mess1" is fixed, and ASP.NET ignores a second block registered with the same
        ' type and key, so only the first message in a request is shown.
        ClientScript.RegisterClientScriptBlock(Me.GetType(), "Mess1", "<script type='text/javascript'>alert('" & pMsg1 & "\n" & pMsg2 & "'); </script>")

    End Sub

End Class
