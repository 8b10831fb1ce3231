' Backs a data-entry page that saves one row of the 高額療養 table inside a single ODBC transaction,
' and whose back button either runs follow-up processing or removes that row before redirecting.
' The row is keyed by TUKI, TCD, HCD and DIV, filled from yearMonth, prefectureNumber,
' insurerNumber and _division. The save path runs Gamen_Check, then Data_Update and Data_Set.
' Sql_Update_Set_01 builds an UPDATE that changes the row only when its stored UPDCHK matches
' _updateCheck(1). The two button handlers share state through 戻るボタン.OnClientClick: a successful
' save clears it, and the back handler reads an empty value as a completed save.
Imports System.Data.Odbc

Partial Public Class 高額療養画
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Identifies the user in the error log line and in the Log_Put records.
    ''' </summary>
    Private guserid As String
    ''' <summary>
    ''' prefectureNumber, insurerNumber, yearMonth and _division together pick one row, filling TCD,
    ''' HCD, TUKI and DIV in both the UPDATE and the DELETE.
    ''' </summary>
    Private prefectureNumber As Integer
    Private insurerNumber As Integer
    Private yearMonth As Date
    ''' <summary>
    ''' Only passed on to Log_Put.
    ''' </summary>
    Private fiscalYear As Date
    ''' <summary>
    ''' Chooses the title suffix and the 地単有無表 column in 戻るボタン_Click; a value outside 0 to 5 leaves
    ''' the base title and an empty column name.
    ''' </summary>
    Private _division As Integer
    ''' <summary>
    ''' Return address for the back button; an empty string sends the user to TGMENU.aspx instead.
    ''' </summary>
    Private gmenu As String

    Protected WithEvents MonthLabel As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Each numbered group has seven text boxes parsed as Decimal into columns Tn1 to Tn7, plus a
    ''' pair of labels whose text goes into two CHK columns.
    ''' </summary>
    Protected WithEvents Group1Value1 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Group1Value2 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Group1Value4 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Group1Value5 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Group1Value3 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Group1Value6 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Group1Value7 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents CheckBoxOne As Global.System.Web.UI.WebControls.Label
    Protected WithEvents CheckBoxTwo As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Group2Value1 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Group2Value2 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Group2Value4 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Group2Value5 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Group2Value3 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Group2Value6 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Group2Value7 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents CheckBoxThree As Global.System.Web.UI.WebControls.Label
    Protected WithEvents CheckBoxFour As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Group3Value1 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Group3Value2 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Group3Value4 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Group3Value5 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Group3Value3 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Group3Value6 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Group3Value7 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents CheckBoxFive As Global.System.Web.UI.WebControls.Label
    Protected WithEvents CheckBoxSix As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Group4Value1 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Group4Value2 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Group4Value4 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Group4Value5 As Global.System.Web.UI.WebControls.TextBox

    ''' <summary>
    ''' Builds the whole UPDATE as text. Every numeric box goes through Decimal.Parse, so empty or
    ''' non-numeric text throws FormatException before any SQL exists. The parsed value is written
    ''' back with ToString, so under a culture whose group separator is a comma, an entry of 1,000
    ''' is stored as 1000. Label texts go through _common.SanitizeSQL and are wrapped in single
    ''' quotes.
    ''' </summary>
    Private Function Sql_Update_Set_01() As String
        Sql_Update_Set_01 = "UPDATE 高額療養 SET "
        ' The order of assignments inside SET does not change what is stored, so T13 after T15
        ' here, and T101 or T141 placed last further down, give the same row.
        Sql_Update_Set_01 += " T11 =  " & Decimal.Parse(Group1Value1.Text).ToString
        Sql_Update_Set_01 += ",T12 =  " & Decimal.Parse(Group1Value2.Text).ToString
        Sql_Update_Set_01 += ",T14 =  " & Decimal.Parse(Group1Value4.Text).ToString
        Sql_Update_Set_01 += ",T15 =  " & Decimal.Parse(Group1Value5.Text).ToString
        Sql_Update_Set_01 += ",T13 =  " & Decimal.Parse(Group1Value3.Text).ToString
        Sql_Update_Set_01 += ",T16 =  " & Decimal.Parse(Group1Value6.Text).ToString
        Sql_Update_Set_01 += ",T17 =  " & Decimal.Parse(Group1Value7.Text).ToString
        Sql_Update_Set_01 += ",CHK01 = '" & _common.SanitizeSQL(CheckBoxOne.Text) & "'"
        Sql_Update_Set_01 += ",CHK02 = '" & _common.SanitizeSQL(CheckBoxTwo.Text) & "'"
        Sql_Update_Set_01 += ",T21 =  " & Decimal.Parse(Group2Value1.Text).ToString
        Sql_Update_Set_01 += ",T22 =  " & Decimal.Parse(Group2Value2.Text).ToString
        Sql_Update_Set_01 += ",T24 =  " & Decimal.Parse(Group2Value4.Text).ToString
        Sql_Update_Set_01 += ",T25 =  " & Decimal.Parse(Group2Value5.Text).ToString
        Sql_Update_Set_01 += ",T23 =  " & Decimal.Parse(Group2Value3.Text).ToString
        Sql_Update_Set_01 += ",T26 =  " & Decimal.Parse(Group2Value6.Text).ToString
        Sql_Update_Set_01 += ",T27 =  " & Decimal.Parse(Group2Value7.Text).ToString
        Sql_Update_Set_01 += ",CHK03 = '" & _common.SanitizeSQL(CheckBoxThree.Text) & "'"
        Sql_Update_Set_01 += ",CHK04 = '" & _common.SanitizeSQL(CheckBoxFour.Text) & "'"
        Sql_Update_Set_01 += ",T31 =  " & Decimal.Parse(Group3Value1.Text).ToString
        Sql_Update_Set_01 += ",T32 =  " & Decimal.Parse(Group3Value2.Text).ToString
        Sql_Update_Set_01 += ",T34 =  " & Decimal.Parse(Group3Value4.Text).ToString
        Sql_Update_Set_01 += ",T35 =  " & Decimal.Parse(Group3Value5.Text).ToString
        Sql_Update_Set_01 += ",T33 =  " & Decimal.Parse(Group3Value3.Text).ToString
        Sql_Update_Set_01 += ",T36 =  " & Decimal.Parse(Group3Value6.Text).ToString
        Sql_Update_Set_01 += ",T37 =  " & Decimal.Parse(Group3Value7.Text).ToString
        Sql_Update_Set_01 += ",CHK05 = '" & _common.SanitizeSQL(CheckBoxFive.Text) & "'"
        Sql_Update_Set_01 += ",CHK06 = '" & _common.SanitizeSQL(CheckBoxSix.Text) & "'"
        Sql_Update_Set_01 += ",T41 =  " & Decimal.Parse(Group4Value1.Text).ToString
        Sql_Update_Set_01 += ",T42 =  " & Decimal.Parse(Group4Value2.Text).ToString
        Sql_Update_Set_01 += ",T44 =  " & Decimal.Parse(Group4Value4.Text).ToString
        Sql_Update_Set_01 += ",T45 =  " & Decimal.Parse(Group4Value5.Text).ToString
        Sql_Update_Set_01 += ",T43 =  " & Decimal.Parse(Group4Value3.Text).ToString
        Sql_Update_Set_01 += ",T46 =  " & Decimal.Parse(Group4Value6.Text).ToString
        Sql_Update_Set_01 += ",T47 =  " & Decimal.Parse(Group4Value7.Text).ToString
        Sql_Update_Set_01 += ",CHK07 = '" & _common.SanitizeSQL(Group4Status1.Text) & "'"
        Sql_Update_Set_01 += ",CHK08 = '" & _common.SanitizeSQL(Group4Status2.Text) & "'"
        Sql_Update_Set_01 += ",T51 =  " & Decimal.Parse(Group5Value1.Text).ToString
        Sql_Update_Set_01 += ",T52 =  " & Decimal.Parse(Group5Value2.Text).ToString
        Sql_Update_Set_01 += ",T54 =  " & Decimal.Parse(Group5Value4.Text).ToString
        Sql_Update_Set_01 += ",T55 =  " & Decimal.Parse(Group5Value5.Text).ToString
        Sql_Update_Set_01 += ",T53 =  " & Decimal.Parse(Group5Value3.Text).ToString
        Sql_Update_Set_01 += ",T56 =  " & Decimal.Parse(Group5Value6.Text).ToString
        Sql_Update_Set_01 += ",T57 =  " & Decimal.Parse(Group5Value7.Text).ToString
        Sql_Update_Set_01 += ",CHK09 = '" & _common.SanitizeSQL(Group5Status1.Text) & "'"
        Sql_Update_Set_01 += ",CHK10 = '" & _common.SanitizeSQL(Group5Status2.Text) & "'"
        Sql_Update_Set_01 += ",T61 =  " & Decimal.Parse(Group6Value1.Text).ToString
        Sql_Update_Set_01 += ",T62 =  " & Decimal.Parse(Group6Value2.Text).ToString
        Sql_Update_Set_01 += ",T64 =  " & Decimal.Parse(Group6Value4.Text).ToString
        Sql_Update_Set_01 += ",T65 =  " & Decimal.Parse(Group6Value5.Text).ToString
        Sql_Update_Set_01 += ",T63 =  " & Decimal.Parse(Group6Value3.Text).ToString
        Sql_Update_Set_01 += ",T66 =  " & Decimal.Parse(Group6Value6.Text).ToString
        Sql_Update_Set_01 += ",T67 =  " & Decimal.Parse(Group6Value7.Text).ToString
        Sql_Update_Set_01 += ",CHK11 = '" & _common.SanitizeSQL(Group6Status1.Text) & "'"
        Sql_Update_Set_01 += ",CHK12 = '" & _common.SanitizeSQL(Group6Status2.Text) & "'"
        Sql_Update_Set_01 += ",T71 =  " & Decimal.Parse(Group7Value1.Text).ToString
        Sql_Update_Set_01 += ",T72 =  " & Decimal.Parse(Group7Value2.Text).ToString
        Sql_Update_Set_01 += ",T74 =  " & Decimal.Parse(Group7Value4.Text).ToString
        Sql_Update_Set_01 += ",T75 =  " & Decimal.Parse(Group7Value5.Text).ToString
        Sql_Update_Set_01 += ",T73 =  " & Decimal.Parse(Group7Value3.Text).ToString
        Sql_Update_Set_01 += ",T76 =  " & Decimal.Parse(Group7Value6.Text).ToString
        Sql_Update_Set_01 += ",T77 =  " & Decimal.Parse(Group7Value7.Text).ToString
        Sql_Update_Set_01 += ",CHK13 = '" & _common.SanitizeSQL(Group7Status1.Text) & "'"
        Sql_Update_Set_01 += ",CHK14 = '" & _common.SanitizeSQL(Group7Status2.Text) & "'"
        Sql_Update_Set_01 += ",T81 =  " & Decimal.Parse(Group8Value1.Text).ToString
        Sql_Update_Set_01 += ",T82 =  " & Decimal.Parse(Group8Value2.Text).ToString
        Sql_Update_Set_01 += ",T84 =  " & Decimal.Parse(Group8Value4.Text).ToString
        Sql_Update_Set_01 += ",T85 =  " & Decimal.Parse(Group8Value5.Text).ToString
        Sql_Update_Set_01 += ",T83 =  " & Decimal.Parse(Group8Value3.Text).ToString
        Sql_Update_Set_01 += ",T86 =  " & Decimal.Parse(Group8Value6.Text).ToString
        Sql_Update_Set_01 += ",T87 =  " & Decimal.Parse(Group8Value7.Text).ToString
        Sql_Update_Set_01 += ",CHK15 = '" & _common.SanitizeSQL(CheckLabel15.Text) & "'"
        Sql_Update_Set_01 += ",CHK16 = '" & _common.SanitizeSQL(CheckLabel16.Text) & "'"
        Sql_Update_Set_01 += ",T91 =  " & Decimal.Parse(AmountBox91.Text).ToString
        Sql_Update_Set_01 += ",T92 =  " & Decimal.Parse(AmountBox92.Text).ToString
        Sql_Update_Set_01 += ",T94 =  " & Decimal.Parse(AmountBox94.Text).ToString
        Sql_Update_Set_01 += ",T95 =  " & Decimal.Parse(AmountBox95.Text).ToString
        Sql_Update_Set_01 += ",T93 =  " & Decimal.Parse(AmountBox93.Text).ToString
        Sql_Update_Set_01 += ",T96 =  " & Decimal.Parse(AmountBox96.Text).ToString
        Sql_Update_Set_01 += ",T97 =  " & Decimal.Parse(AmountBox97.Text).ToString
        Sql_Update_Set_01 += ",CHK17 = '" & _common.SanitizeSQL(CheckLabel17.Text) & "'"
        Sql_Update_Set_01 += ",CHK18 = '" & _common.SanitizeSQL(CheckLabel18.Text) & "'"
        Sql_Update_Set_01 += ",T102 =  " & Decimal.Parse(AmountBox102.Text).ToString
        Sql_Update_Set_01 += ",T104 =  " & Decimal.Parse(AmountBox104.Text).ToString
        Sql_Update_Set_01 += ",T105 =  " & Decimal.Parse(AmountBox105.Text).ToString
        Sql_Update_Set_01 += ",T103 =  " & Decimal.Parse(AmountBox103.Text).ToString
        Sql_Update_Set_01 += ",T106 =  " & Decimal.Parse(AmountBox106.Text).ToString
        Sql_Update_Set_01 += ",T107 =  " & Decimal.Parse(AmountBox107.Text).ToString
        Sql_Update_Set_01 += ",T101 =  " & Decimal.Parse(AmountBox101.Text).ToString
        Sql_Update_Set_01 += ",CHK19 = '" & _common.SanitizeSQL(CheckLabel19.Text) & "'"
        Sql_Update_Set_01 += ",CHK20 = '" & _common.SanitizeSQL(CheckLabel20.Text) & "'"
        Sql_Update_Set_01 += ",T111 =  " & Decimal.Parse(AmountBox111.Text).ToString
        Sql_Update_Set_01 += ",T112 =  " & Decimal.Parse(AmountBox112.Text).ToString
        Sql_Update_Set_01 += ",T114 =  " & Decimal.Parse(AmountBox114.Text).ToString
        Sql_Update_Set_01 += ",T115 =  " & Decimal.Parse(AmountBox115.Text).ToString
        Sql_Update_Set_01 += ",T113 =  " & Decimal.Parse(AmountBox113.Text).ToString
        Sql_Update_Set_01 += ",T116 =  " & Decimal.Parse(AmountBox116.Text).ToString
        Sql_Update_Set_01 += ",T117 =  " & Decimal.Parse(AmountBox117.Text).ToString
        Sql_Update_Set_01 += ",CHK21 = '" & _common.SanitizeSQL(CheckLabel21.Text) & "'"
        Sql_Update_Set_01 += ",CHK22 = '" & _common.SanitizeSQL(CheckLabel22.Text) & "'"
        Sql_Update_Set_01 += ",T122 =  " & Decimal.Parse(AmountBox122.Text).ToString
        Sql_Update_Set_01 += ",T124 =  " & Decimal.Parse(AmountBox124.Text).ToString
        Sql_Update_Set_01 += ",T125 =  " & Decimal.Parse(AmountBox125.Text).ToString
        Sql_Update_Set_01 += ",T123 =  " & Decimal.Parse(AmountBox123.Text).ToString
        Sql_Update_Set_01 += ",T126 =  " & Decimal.Parse(AmountBox126.Text).ToString
        Sql_Update_Set_01 += ",T127 =  " & Decimal.Parse(AmountBox127.Text).ToString
        Sql_Update_Set_01 += ",T121 =  " & Decimal.Parse(AmountBox121.Text).ToString
        Sql_Update_Set_01 += ",CHK23 = '" & _common.SanitizeSQL(CheckLabel23.Text) & "'"
        Sql_Update_Set_01 += ",CHK24 = '" & _common.SanitizeSQL(CheckLabel24.Text) & "'"
        Sql_Update_Set_01 += ",T131 =  " & Decimal.Parse(Group13Value1.Text).ToString
        Sql_Update_Set_01 += ",T132 =  " & Decimal.Parse(Group13Value2.Text).ToString
        Sql_Update_Set_01 += ",T134 =  " & Decimal.Parse(Group13Value4.Text).ToString
        Sql_Update_Set_01 += ",T135 =  " & Decimal.Parse(Group13Value5.Text).ToString
        Sql_Update_Set_01 += ",T133 =  " & Decimal.Parse(Group13Value3.Text).ToString
        Sql_Update_Set_01 += ",T136 =  " & Decimal.Parse(Group13Value6.Text).ToString
        Sql_Update_Set_01 += ",T137 =  " & Decimal.Parse(Group13Value7.Text).ToString
        Sql_Update_Set_01 += ",CHK25 = '" & _common.SanitizeSQL(Group13Status1.Text) & "'"
        Sql_Update_Set_01 += ",CHK26 = '" & _common.SanitizeSQL(Group13Status2.Text) & "'"
        Sql_Update_Set_01 += ",T142 =  " & Decimal.Parse(Group14Value2.Text).ToString
        Sql_Update_Set_01 += ",T144 =  " & Decimal.Parse(Group14Value4.Text).ToString
        Sql_Update_Set_01 += ",T145 =  " & Decimal.Parse(Group14Value5.Text).ToString
        Sql_Update_Set_01 += ",T143 =  " & Decimal.Parse(Group14Value3.Text).ToString
        Sql_Update_Set_01 += ",T146 =  " & Decimal.Parse(Group14Value6.Text).ToString
        Sql_Update_Set_01 += ",T147 =  " & Decimal.Parse(Group14Value7.Text).ToString
        Sql_Update_Set_01 += ",T141 =  " & Decimal.Parse(Group14Value1.Text).ToString
        Sql_Update_Set_01 += ",CHK27 = '" & _common.SanitizeSQL(Group14Status1.Text) & "'"
        Sql_Update_Set_01 += ",CHK28 = '" & _common.SanitizeSQL(Group14Status2.Text) & "'"
        Sql_Update_Set_01 += ",T151 =  " & Decimal.Parse(Group15Value1.Text).ToString
        Sql_Update_Set_01 += ",T152 =  " & Decimal.Parse(Group15Value2.Text).ToString
        Sql_Update_Set_01 += ",T154 =  " & Decimal.Parse(Group15Value4.Text).ToString
        Sql_Update_Set_01 += ",T155 =  " & Decimal.Parse(Group15Value5.Text).ToString
        Sql_Update_Set_01 += ",T153 =  " & Decimal.Parse(Group15Value3.Text).ToString
        Sql_Update_Set_01 += ",T156 =  " & Decimal.Parse(Group15Value6.Text).ToString
        Sql_Update_Set_01 += ",T157 =  " & Decimal.Parse(Group15Value7.Text).ToString
        Sql_Update_Set_01 += ",CHK29 = '" & _common.SanitizeSQL(Group15Status1.Text) & "'"
        Sql_Update_Set_01 += ",CHK30 = '" & _common.SanitizeSQL(Group15Status2.Text) & "'"
        ' UPDCHK receives _updateCheck(0), while the WHERE clause requires the stored value to
        ' equal _updateCheck(1). If the stored value differs, the statement matches zero rows,
        ' which SQL does not treat as an error.
        Sql_Update_Set_01 += ",UPDCHK = '" & _updateCheck(0) & "'"
        ' yearMonth is a Date, so & turns it into text through VB's implicit conversion, and the
        ' TUKI literal takes that format. The numbers are joined unquoted: prefectureNumber 13,
        ' insurerNumber 5 and _division 1 give TCD = 13 and HCD = 5 and DIV = 1.
        Sql_Update_Set_01 += "  where TUKI =  '" & yearMonth & "' " _
            & " and  TCD =  " & prefectureNumber.ToString & " " _
            & " and  HCD =  " & insurerNumber.ToString & " " _
            & " and  DIV =  " & _division
        Sql_Update_Set_01 += " AND UPDCHK = '" & _updateCheck(1) & "';"
        Return Sql_Update_Set_01
    End Function

    ''' <summary>
    ''' Validates the screen, then runs Data_Update and Data_Set in one transaction; any exception
    ''' rolls both back and puts the page state back as it was before the click.
    ''' </summary>
    Protected Sub 登録ボタン_Click(sender As Object, e As EventArgs) Handles 登録ボタン.Click
        Dim dbif As New OdbcDatabase
        ' Snapshot of _updateCheck. Size 9 (indexes 0 to 8) matches the Array.Copy counts below,
        ' so _updateCheck must hold at least nine elements or the copy throws.
        Dim Save_gupdchk(8) As String
        ' Kept so the back button's client script can be put back if the save fails.
        Dim Save_OnClientClick As String = 戻るボタン.OnClientClick
        Dim MethodName As String = System.Reflection.MethodBase.GetCurrentMethod().Name '現在のメソッド名を取得する

        ' A failed Gamen_Check returns before any connection is opened.
        If Gamen_Check() = False Then
            Exit Sub            '体裁チェックＮＧの場合
        End If

        ' This copy runs outside the Try, so an exception here is neither logged nor shown by the
        ' Catch.
        Array.Copy(_updateCheck, Save_gupdchk, 9)

        Try
            dbif.Connect("kokuho")

            dbif.BeginTransaction()             'トランザクション開始

            Call Data_Update(dbif)              '更新

            戻るボタン.OnClientClick = ""
            ' Just before this, the back button's client script is cleared; an empty OnClientClick
            ' is what 戻るボタン_Click takes as a completed save. Data_Set runs in the same
            ' transaction, so if it fails the update is rolled back too.
            Call Data_Set(dbif)

            ' Reached only when both Data_Update and Data_Set returned without throwing.
            dbif.CommitTransaction()            'トランザクション終了（コミット）

            ShowMessageBox("データ登録", "入力したデータを登録しました。")
            戻るボタン.Focus()

        Catch ex As Exception
            戻るボタン.OnClientClick = Save_OnClientClick

            ' Puts the nine saved values back, discarding whatever the failed attempt left in
            ' _updateCheck. It then blanks element 0 and stores the array in Session under UpdChk,
            ' so later requests start from these values.
            Array.Copy(Save_gupdchk, _updateCheck, 9)
            _updateCheck(0) = String.Empty

            Session("UpdChk") = _updateCheck
            ' Undoes Data_Update and Data_Set together, so the table keeps its state from before
            ' the click.
            dbif.RollbackTransaction()          'トランザクション終了（ロールバック）

            Dim ipadress As String = System.Web.HttpContext.Current.Request.UserHostAddress     'クライアントＩＰアドレス取得
            Dim strBrwsVer As String = Request.Browser.Browser & Request.Browser.Version        'クライアントブラウザ名・バージョン取得

            ' Fills _common.ErrorLogMessageFormat with client address, browser name plus version,
            ' user, page name, method name, exception source and message, in that order.
            _common.LogWrite(String.Format(_common.ErrorLogMessageFormat,
                                        ipadress,
                                        strBrwsVer,
                                        guserid,
                                        "高額療養画",
                                        MethodName,
                                        ex.Source,
                                        ex.Message))

            ' The exception message reaches the user with line breaks and quotes removed by
            ' ShowMessageBox.
            ShowMessageBox(MethodName, ex.Message)
        Finally
            ' Runs on both paths, so the connection is closed whether the transaction committed or
            ' rolled back.
            dbif.Disconnect()       'データベース切断
        End Try

    End Sub


    ''' <summary>
    ''' Builds a title and a 地単有無表 column name from _division. After a successful save it calls
    ''' TGSJ画. Otherwise it deletes the row when the lookup finds nothing. Either way it logs and
    ''' then redirects.
    ''' </summary>
    Protected Sub 戻るボタン_Click(sender As Object, e As EventArgs) Handles 戻るボタン.Click
        '表題の加工
        Dim phyosubi As String = "入力処理　高額療養"
        Dim strTbl As String = ""

        Select Case _division
            Case 0
                phyosubi += "（全体）"
                strTbl = "FLG0206"
            Case 1
                phyosubi += "（一般）"
                strTbl = "FLG0216"
            Case 2
                phyosubi += "（70一）"
                strTbl = "FLG0226"
            Case 3
                phyosubi += "（70現）"
                strTbl = "FLG0236"
            Case 4
                phyosubi += "（未就）"
                strTbl = "FLG0246"
            Case 5
                phyosubi += "（前期）"
                strTbl = "FLG0256"
        End Select

        '-----------------------------------------------
        '   地単月次試算表の対象であればデータを作成
        '-----------------------------------------------
        If 戻るボタン.OnClientClick = "" Then

            Dim W1 As New TanClass

            Call W1.TGSJ画(yearMonth, prefectureNumber, insurerNumber)

            Call _common.Log_Put(guserid, fiscalYear, yearMonth, InsurerNameLabel.Text, "地単月次", phyosubi, "")

        Else
            '------------------------------------------------------------------------------------------
            '   地単月次試算表の対象でない場合 且つ その他で登録された場合は挿入されたデータを削除
            '------------------------------------------------------------------------------------------
            Dim dbif As New OdbcDatabase
            ' Targets the same TUKI, TCD, HCD and DIV row that the save updates.
            Dim DelSql As String = "Delete From 高額療養 " _
                                    & "Where TUKI ='" & yearMonth & "'" _
                                    & " And TCD = " & prefectureNumber _
                                    & " And HCD = " & insurerNumber _
                                    & " And DIV = " & _division & ";"

            ' The lookup condition always uses DIV = 1, whatever _division holds, while DelSql
            ' uses _division; the delete runs only when Refer2 returns 0.
            If _common.Refer2("地単有無表",
                            strTbl,
                            "TUKI ='" & yearMonth & "'" _
                            & " And TCD = " & prefectureNumber _
                            & " And HCD = " & insurerNumber _
                            & " And DIV = " & 1, "") = 0 Then
                '有無表に対象データが無い場合
                dbif.Connect("kokuho")
                ' Runs outside any transaction, on a connection opened for this one statement.
                dbif.ExecuteSql5(DelSql, -1)
                dbif.Disconnect()
                dbif.Dispose()
            End If

            ' Differs from the other Log_Put call only by the （キャンセル） suffix on the title.
            Call _common.Log_Put(guserid, fiscalYear, yearMonth, InsurerNameLabel.Text, "地単月次", phyosubi & "（キャンセル）", "")

        End If

        ' An empty gmenu falls back to TGMENU.aspx; otherwise the stored gmenu is used as the URL
        ' unchanged.
        If gmenu = "" Then
            Response.Redirect("TGMENU.aspx")
        Else
            Response.Redirect(gmenu)
        End If

    End Sub
    '----------------------------------------------------------------
    Private Sub Window_Open(ByVal pName As String _
                            , Optional ByVal pTitle As String = "印刷画面")
        ' Registers a startup script that opens pName in a 900 by 750 window named pTitle; the
        ' same pTitle targets the same browser window.
        Dim rndmValue As New Random
        Dim key As Integer

        ' Next(99999) yields 0 to 99998, padded to five digits, so 42 becomes Key00042. A distinct
        ' key lets several calls in one request each register a script; if two calls draw the same
        ' number, the later script is not registered.
        key = rndmValue.Next(99999)
        ClientScript.RegisterStartupScript(Me.GetType(), "Key" + key.ToString("00000"),
                                           "<script type='text/javascript'>" _
                                           & "window.open('" + pName _
                                           & "','" + pTitle _
                                           & "','" _
                                           & "scrollbars=yes,left=0,top=0,resizable=yes,width=900,height=750" _
                                           & "')" _
                                           & "</script>")
    End Sub
    '----------------------------------------------------------------
    Private Sub ShowMessageBox(ByVal pMsg1 As String _
                        , ByVal pMsg2 As String)
        ' Only pMsg2 is cleaned, because the text sits inside a single-quoted JavaScript string.
        ' CR, LF, single and double quotes are removed, so It's plus a line break plus full
        ' becomes Itsfull. pMsg1 is inserted as is.
        pMsg2 = pMsg2.Replace(vbCr, "").Replace(vbLf, "").Replace("'", "").Replace("""", "")
        ' With the fixed key Mess1, only the first message registered in a request is shown. The
        ' \n inside the literal puts pMsg1 and pMsg2 on separate lines of the alert.
        ClientScript.RegisterClientScriptBlock(Me.GetType(), "Mess1",
                                               "<script type='text/javascript'>alert('" + pMsg1 + "\n" + pMsg2 + "'); </script>")
    End Sub
End Class
