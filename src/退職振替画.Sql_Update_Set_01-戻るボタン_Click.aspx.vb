' Saves and cancels one 退職振替 record keyed by NENDO, TCD, HCD, KBN and DIV. Sql_Update_Set_01 turns
' 130 text boxes into an UPDATE that also swaps the UPDCHK stamp. 登録ボタン_Click runs Data_Update,
' the ClsKousin月年 steps and Data_Set inside one ODBC transaction. On any exception it rolls back
' and restores _updateCheckFlags and the back button's OnClientClick. 戻るボタン_Click reads that
' OnClientClick: when it is empty, which the register path leaves after Data_Update succeeds, it
' logs and leaves; otherwise it may delete the record before redirecting.
Imports System.Data.Odbc
Partial Public Class 退職振替画
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Each value goes through Decimal.Parse, so a blank or non-numeric box throws FormatException
    ''' before any SQL text is returned. Under a culture with comma grouping and the default Number
    ''' style, " 1,200.50 " parses to 1200.50 and is written as 1200.50. The 26 groups of five boxes
    ''' map in order to columns T11–T15 through T261–T265.
    ''' </summary>
    Private Function Sql_Update_Set_01() As String
        Dim Sql As String = "UPDATE 退職振替 SET "
        Sql += " T11 =  " & Decimal.Parse(Row1Input1.Text).ToString
        Sql += ",T12 =  " & Decimal.Parse(Row1Input2.Text).ToString
        Sql += ",T13 =  " & Decimal.Parse(Row1Input3.Text).ToString
        Sql += ",T14 =  " & Decimal.Parse(Row1Input4.Text).ToString
        Sql += ",T15 =  " & Decimal.Parse(Row1Input5.Text).ToString
        Sql += ",T21 =  " & Decimal.Parse(ElderlyInput1.Text).ToString
        Sql += ",T22 =  " & Decimal.Parse(ElderlyInput2.Text).ToString
        Sql += ",T23 =  " & Decimal.Parse(ElderlyInput3.Text).ToString
        Sql += ",T24 =  " & Decimal.Parse(ElderlyInput4.Text).ToString
        Sql += ",T25 =  " & Decimal.Parse(ElderlyInput5.Text).ToString
        Sql += ",T31 =  " & Decimal.Parse(Section3Field1.Text).ToString
        Sql += ",T32 =  " & Decimal.Parse(Section3Field2.Text).ToString
        Sql += ",T33 =  " & Decimal.Parse(Section3Field3.Text).ToString
        Sql += ",T34 =  " & Decimal.Parse(Section3Field4.Text).ToString
        Sql += ",T35 =  " & Decimal.Parse(Section3Field5.Text).ToString
        ' The T4x columns read InfantInput12 to InfantInput52, while T151–T155 below read
        ' InfantInput1 to InfantInput5.
        Sql += ",T41 =  " & Decimal.Parse(InfantInput12.Text).ToString
        Sql += ",T42 =  " & Decimal.Parse(InfantInput22.Text).ToString
        Sql += ",T43 =  " & Decimal.Parse(InfantInput32.Text).ToString
        Sql += ",T44 =  " & Decimal.Parse(InfantInput42.Text).ToString
        Sql += ",T45 =  " & Decimal.Parse(InfantInput52.Text).ToString
        Sql += ",T51 =  " & Decimal.Parse(MotherInput1.Text).ToString
        Sql += ",T52 =  " & Decimal.Parse(MotherInput2.Text).ToString
        Sql += ",T53 =  " & Decimal.Parse(MotherInput3.Text).ToString
        Sql += ",T54 =  " & Decimal.Parse(MotherInput4.Text).ToString
        Sql += ",T55 =  " & Decimal.Parse(MotherInput5.Text).ToString
        Sql += ",T61 =  " & Decimal.Parse(Section6Field1.Text).ToString
        Sql += ",T62 =  " & Decimal.Parse(Section6Field2.Text).ToString
        Sql += ",T63 =  " & Decimal.Parse(Section6Field3.Text).ToString
        Sql += ",T64 =  " & Decimal.Parse(Section6Field4.Text).ToString
        Sql += ",T65 =  " & Decimal.Parse(Section6Field5.Text).ToString
        Sql += ",T71 =  " & Decimal.Parse(OtherInput1.Text).ToString
        Sql += ",T72 =  " & Decimal.Parse(OtherInput2.Text).ToString
        Sql += ",T73 =  " & Decimal.Parse(OtherInput3.Text).ToString
        Sql += ",T74 =  " & Decimal.Parse(OtherInput4.Text).ToString
        Sql += ",T75 =  " & Decimal.Parse(OtherInput5.Text).ToString
        Sql += ",T81 =  " & Decimal.Parse(Other1Input1.Text).ToString
        Sql += ",T82 =  " & Decimal.Parse(Other1Input2.Text).ToString
        Sql += ",T83 =  " & Decimal.Parse(Other1Input3.Text).ToString
        Sql += ",T84 =  " & Decimal.Parse(Other1Input4.Text).ToString
        Sql += ",T85 =  " & Decimal.Parse(Other1Input5.Text).ToString
        Sql += ",T91 =  " & Decimal.Parse(Other2Input1.Text).ToString
        Sql += ",T92 =  " & Decimal.Parse(Other2Input2.Text).ToString
        Sql += ",T93 =  " & Decimal.Parse(Other2Input3.Text).ToString
        Sql += ",T94 =  " & Decimal.Parse(Other2Input4.Text).ToString
        Sql += ",T95 =  " & Decimal.Parse(Other2Input5.Text).ToString
        Sql += ",T101 =  " & Decimal.Parse(GeneralInput1.Text).ToString
        Sql += ",T102 =  " & Decimal.Parse(GeneralInput2.Text).ToString
        Sql += ",T103 =  " & Decimal.Parse(GeneralInput3.Text).ToString
        Sql += ",T104 =  " & Decimal.Parse(GeneralInput4.Text).ToString
        Sql += ",T105 =  " & Decimal.Parse(GeneralInput5.Text).ToString
        Sql += ",T111 =  " & Decimal.Parse(ExtraInput1.Text).ToString
        Sql += ",T112 =  " & Decimal.Parse(ExtraInput2.Text).ToString
        Sql += ",T113 =  " & Decimal.Parse(ExtraInput3.Text).ToString
        Sql += ",T114 =  " & Decimal.Parse(ExtraInput4.Text).ToString
        Sql += ",T115 =  " & Decimal.Parse(ExtraInput5.Text).ToString
        Sql += ",T121 =  " & Decimal.Parse(LastInput1.Text).ToString
        Sql += ",T122 =  " & Decimal.Parse(LastInput2.Text).ToString
        Sql += ",T123 =  " & Decimal.Parse(LastInput3.Text).ToString
        Sql += ",T124 =  " & Decimal.Parse(LastInput4.Text).ToString
        Sql += ",T125 =  " & Decimal.Parse(LastInput5.Text).ToString
        Sql += ",T131 =  " & Decimal.Parse(ElderlyDisabilityInput1.Text).ToString
        Sql += ",T132 =  " & Decimal.Parse(ElderlyDisabilityInput2.Text).ToString
        Sql += ",T133 =  " & Decimal.Parse(ElderlyDisabilityInput3.Text).ToString
        Sql += ",T134 =  " & Decimal.Parse(ElderlyDisabilityInput4.Text).ToString
        Sql += ",T135 =  " & Decimal.Parse(ElderlyDisabilityInput5.Text).ToString
        Sql += ",T141 =  " & Decimal.Parse(Section14Field1.Text).ToString
        Sql += ",T142 =  " & Decimal.Parse(Section14Field2.Text).ToString
        Sql += ",T143 =  " & Decimal.Parse(Section14Field3.Text).ToString
        Sql += ",T144 =  " & Decimal.Parse(Section14Field4.Text).ToString
        Sql += ",T145 =  " & Decimal.Parse(Section14Field5.Text).ToString
        Sql += ",T151 =  " & Decimal.Parse(InfantInput1.Text).ToString
        Sql += ",T152 =  " & Decimal.Parse(InfantInput2.Text).ToString
        Sql += ",T153 =  " & Decimal.Parse(InfantInput3.Text).ToString
        Sql += ",T154 =  " & Decimal.Parse(InfantInput4.Text).ToString
        Sql += ",T155 =  " & Decimal.Parse(InfantInput5.Text).ToString
        Sql += ",T161 =  " & Decimal.Parse(MotherHouseholdInput1.Text).ToString
        Sql += ",T162 =  " & Decimal.Parse(MotherHouseholdInput2.Text).ToString
        Sql += ",T163 =  " & Decimal.Parse(MotherHouseholdInput3.Text).ToString
        Sql += ",T164 =  " & Decimal.Parse(MotherHouseholdInput4.Text).ToString
        Sql += ",T165 =  " & Decimal.Parse(MotherHouseholdInput5.Text).ToString
        Sql += ",T171 =  " & Decimal.Parse(FatherHouseholdInput1.Text).ToString
        Sql += ",T172 =  " & Decimal.Parse(FatherHouseholdInput2.Text).ToString
        Sql += ",T173 =  " & Decimal.Parse(FatherHouseholdInput3.Text).ToString
        Sql += ",T174 =  " & Decimal.Parse(FatherHouseholdInput4.Text).ToString
        Sql += ",T175 =  " & Decimal.Parse(FatherHouseholdInput5.Text).ToString
        Sql += ",T181 =  " & Decimal.Parse(Section18Field1.Text).ToString
        Sql += ",T182 =  " & Decimal.Parse(Section18Field2.Text).ToString
        Sql += ",T183 =  " & Decimal.Parse(Section18Field3.Text).ToString
        Sql += ",T184 =  " & Decimal.Parse(Section18Field4.Text).ToString
        Sql += ",T185 =  " & Decimal.Parse(Section18Field5.Text).ToString
        Sql += ",T191 =  " & Decimal.Parse(Group1Input1.Text).ToString
        Sql += ",T192 =  " & Decimal.Parse(Group1Input2.Text).ToString
        Sql += ",T193 =  " & Decimal.Parse(Group1Input3.Text).ToString
        Sql += ",T194 =  " & Decimal.Parse(Group1Input4.Text).ToString
        Sql += ",T195 =  " & Decimal.Parse(Group1Input5.Text).ToString
        Sql += ",T201 =  " & Decimal.Parse(Group2Input1.Text).ToString
        Sql += ",T202 =  " & Decimal.Parse(Group2Input2.Text).ToString
        Sql += ",T203 =  " & Decimal.Parse(Group2Input3.Text).ToString
        Sql += ",T204 =  " & Decimal.Parse(Group2Input4.Text).ToString
        Sql += ",T205 =  " & Decimal.Parse(Group2Input5.Text).ToString
        Sql += ",T211 =  " & Decimal.Parse(Group3Input1.Text).ToString
        Sql += ",T212 =  " & Decimal.Parse(Group3Input2.Text).ToString
        Sql += ",T213 =  " & Decimal.Parse(Group3Input3.Text).ToString
        Sql += ",T214 =  " & Decimal.Parse(Group3Input4.Text).ToString
        Sql += ",T215 =  " & Decimal.Parse(Group3Input5.Text).ToString
        Sql += ",T221 =  " & Decimal.Parse(Group4Input1.Text).ToString
        Sql += ",T222 =  " & Decimal.Parse(Group4Input2.Text).ToString
        Sql += ",T223 =  " & Decimal.Parse(Group4Input3.Text).ToString
        Sql += ",T224 =  " & Decimal.Parse(Group4Input4.Text).ToString
        Sql += ",T225 =  " & Decimal.Parse(Group4Input5.Text).ToString
        Sql += ",T231 =  " & Decimal.Parse(Group5Input1.Text).ToString
        Sql += ",T232 =  " & Decimal.Parse(Group5Input2.Text).ToString
        Sql += ",T233 =  " & Decimal.Parse(Group5Input3.Text).ToString
        Sql += ",T234 =  " & Decimal.Parse(Group5Input4.Text).ToString
        Sql += ",T235 =  " & Decimal.Parse(Group5Input5.Text).ToString
        Sql += ",T241 =  " & Decimal.Parse(Group6Input1.Text).ToString
        Sql += ",T242 =  " & Decimal.Parse(Group6Input2.Text).ToString
        Sql += ",T243 =  " & Decimal.Parse(Group6Input3.Text).ToString
        Sql += ",T244 =  " & Decimal.Parse(Group6Input4.Text).ToString
        Sql += ",T245 =  " & Decimal.Parse(Group6Input5.Text).ToString
        ' T251 reads FooterInput, while T252–T255 read Section25Field2 to Section25Field5.
        Sql += ",T251 =  " & Decimal.Parse(FooterInput.Text).ToString
        Sql += ",T252 =  " & Decimal.Parse(Section25Field2.Text).ToString
        Sql += ",T253 =  " & Decimal.Parse(Section25Field3.Text).ToString
        Sql += ",T254 =  " & Decimal.Parse(Section25Field4.Text).ToString
        Sql += ",T255 =  " & Decimal.Parse(Section25Field5.Text).ToString
        Sql += ",T261 =  " & Decimal.Parse(Section26Field1.Text).ToString
        Sql += ",T262 =  " & Decimal.Parse(Section26Field2.Text).ToString
        Sql += ",T263 =  " & Decimal.Parse(Section26Field3.Text).ToString
        Sql += ",T264 =  " & Decimal.Parse(Section26Field4.Text).ToString
        Sql += ",T265 =  " & Decimal.Parse(Section26Field5.Text).ToString
        ' Element 0 of _updateCheckFlags becomes the new stamp; the WHERE clause below matches the
        ' old stamp held in element 1.
        Sql += ",UPDCHK = '" & _updateCheckFlags(0) & "'"

        ' NENDO is compared as a quoted string; TCD, HCD, KBN and DIV are compared as bare
        ' numbers.
        Sql += " where NENDO =  " & "'" & fiscalYear & "'"
        Sql += "  and  TCD =  " & prefectureNumber.ToString
        Sql += "  and  HCD =  " & hokenshaNumber.ToString
        Sql += "  and  KBN =  " & _categoryCode1
        Sql += "  and  DIV =  " & _division
        ' Because UPDCHK must still equal element 1, the statement changes no row once another
        ' save has replaced the stored stamp.
        Sql += " AND UPDCHK = '" & _updateCheckFlags(1) & "';"
        Return Sql
    End Function

    ''' <summary>
    ''' Does nothing unless Gamen_Check returns True. All database steps share one transaction on
    ''' the kokuho connection, so a failure in any of them undoes the earlier ones.
    ''' </summary>
    Protected Sub 登録ボタン_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles 登録ボタン.Click

        Dim OdbcDb As New OdbcDatabase
        ' Nine slots, indexes 0 to 8, to match the nine elements copied below; _updateCheckFlags
        ' must hold at least nine or Array.Copy throws.
        Dim wupdchk(8) As String
        Dim Methodname As String

        'ログ用
        Methodname = System.Reflection.MethodBase.GetCurrentMethod().Name
        If Gamen_Check() = True Then
            ' The snapshot is taken before any update so the catch block can put the flags back as
            ' they were.
            Array.Copy(_updateCheckFlags, wupdchk, 9)
            ' Kept so the catch block can restore the back button's client script after it is
            ' cleared.
            Dim wclick As String = 戻るボタン.OnClientClick
            Try
                OdbcDb.Connect("kokuho")
                OdbcDb.BeginTransaction()

                Data_Update(OdbcDb)
                戻るボタン.OnClientClick = ""
                Dim Ksk As New ClsKousin月年(OdbcDb)
                Ksk.FiscalYear = fiscalYear
                Ksk.PrefectureCode = prefectureNumber
                Ksk.InsurerNumber = hokenshaNumber
                ' For KBN 1 or 2 with DIV 1–4, the order is that KBN with DIV 0, then KBN 3 with
                ' this DIV, then KBN 3 with DIV 0. Example: KBN 2, DIV 3 runs 退職振替前(2,0),
                ' 退職振全更(2), 退職振替前(3,3), 退職振03更(3), 退職振替前(3,0), 退職振03更(0).
                If (_categoryCode1 = 1 Or _categoryCode1 = 2) And (_division = 1 Or _division = 2 Or _division = 3 Or _division = 4) Then
                    Ksk.退職振替前(_categoryCode1, 0)
                    Ksk.退職振全更(_categoryCode1)
                    Ksk.退職振替前(3, _division)
                    Ksk.退職振03更(_division)
                    Ksk.退職振替前(3, 0)
                    Ksk.退職振03更(0)
                End If
                ' DIV 5 runs only the KBN 3, DIV 5 pair; KBN 3 or DIV 0 reach neither block.
                If (_categoryCode1 = 1 Or _categoryCode1 = 2) And (_division = 5) Then
                    Ksk.退職振替前(3, _division)
                    Ksk.退職振03更(_division)
                End If
                ' Runs before the commit, so its work is rolled back with the rest if it throws.
                Data_Set(OdbcDb)

                OdbcDb.CommitTransaction()
                JMsgBox("データ登録", "入力したデータを登録しました。")
                戻るボタン.Focus()
            Catch ex As Exception
                ' Restores the snapshot, then blanks element 0 and stores the array in
                ' Session("UpdChk").
                Array.Copy(wupdchk, _updateCheckFlags, 9)
                _updateCheckFlags(0) = String.Empty

                Session("UpdChk") = Me._updateCheckFlags
                戻るボタン.OnClientClick = wclick

                ' Undoes Data_Update, the ClsKousin月年 steps and Data_Set together.
                OdbcDb.RollbackTransaction()

                Dim UserHostAddress As String = System.Web.HttpContext.Current.Request.UserHostAddress
                Dim Browser As String = Me.Request.Browser.Browser + Me.Request.Browser.Version
                ' The log line carries client address, browser name plus version, user id, page
                ' and method name, and the exception's source and message.
                _common.LogWrite(String.Format(_common.ErrorLogMessageFormat, UserHostAddress, Browser, guserid, "退職振替画", Methodname, ex.Source, ex.Message))

                ' Shows the raw exception message; JMsgBox strips line breaks and quotes from it.
                JMsgBox(Methodname, ex.Message)
            Finally
                ' Runs on success and failure alike, after the commit or the rollback.
                OdbcDb.Disconnect()
            End Try
        End If
    End Sub


    ''' <summary>
    ''' Builds a log label, then either logs a finished entry or cancels the entry, and finally
    ''' redirects to gmenu or TGMENU.aspx.
    ''' </summary>
    Protected Sub 戻るボタン_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles 戻るボタン.Click
        Dim gyomu1 As String = "入力処理"
        Dim UpdName As String = ""

        ' UpdName follows KBN and DIV as FLG03nn with nn = (KBN − 1) × 6 + DIV + 1, so KBN 2, DIV
        ' 3 gives FLG0310. Values outside these cases leave UpdName empty.
        Select Case _categoryCode1
            Case 1
                gyomu1 = gyomu1 & "　退職振替"
                Select Case _division
                    Case 0
                        UpdName = "FLG0301"
                    Case 1
                        UpdName = "FLG0302"
                    Case 2
                        UpdName = "FLG0303"
                    Case 3
                        UpdName = "FLG0304"
                    Case 4
                        UpdName = "FLG0305"
                    Case 5
                        UpdName = "FLG0306"
                End Select
            Case 2
                gyomu1 = gyomu1 & "　徴収金"
                Select Case _division
                    Case 0
                        UpdName = "FLG0307"
                    Case 1
                        UpdName = "FLG0308"
                    Case 2
                        UpdName = "FLG0309"
                    Case 3
                        UpdName = "FLG0310"
                    Case 4
                        UpdName = "FLG0311"
                    Case 5
                        UpdName = "FLG0312"
                End Select
            Case 3
                gyomu1 = gyomu1 & "　退職-徴収"
                Select Case _division
                    Case 0
                        UpdName = "FLG0313"
                    Case 1
                        UpdName = "FLG0314"
                    Case 2
                        UpdName = "FLG0315"
                    Case 3
                        UpdName = "FLG0316"
                    Case 4
                        UpdName = "FLG0317"
                    Case 5
                        UpdName = "FLG0318"
                End Select
        End Select
        ' The division label is appended whatever KBN is, so an unmatched KBN yields 入力処理 plus
        ' this label only.
        Select Case _division
            Case 0
                gyomu1 = gyomu1 & "（全体）"
            Case 1
                gyomu1 = gyomu1 & "（一般）"
            Case 2
                gyomu1 = gyomu1 & "（70一）"
            Case 3
                gyomu1 = gyomu1 & "（70現）"
            Case 4
                gyomu1 = gyomu1 & "（未就）"
            Case 5
                gyomu1 = gyomu1 & "（前期）"
        End Select
        ' An empty OnClientClick is the state 登録ボタン_Click leaves after Data_Update succeeds.
        If 戻るボタン.OnClientClick = "" Then
            Dim tanc As New TanClass
            ' TNSJ画 runs only for KBN 1 or 2 with a non-zero DIV.
            If (_categoryCode1 = 1 Or _categoryCode1 = 2) And _division <> 0 Then
                tanc.TNSJ画(fiscalYear, prefectureNumber, hokenshaNumber)
            End If
            Call _common.Log_Put(guserid, fiscalYear, fiscalYear, HolderNameLabel.Text, "地単年次", gyomu1, "")
        Else
            Dim OdbcDb As New OdbcDatabase
            Dim Sql As String

            ' Uses the same key as the UPDATE in Sql_Update_Set_01, without the UPDCHK check.
            Sql = "Delete From 退職振替 Where NENDO =" & "'" & fiscalYear & "'"
            Sql += " And TCD = " & prefectureNumber
            Sql += " And HCD = " & hokenshaNumber
            Sql += " And KBN = " & _categoryCode1
            Sql += " And DIV = " & _division & ";"

            ' The row is deleted only when _common.Refer2 returns 0 for column UpdName of 地単有無表.
            ' Its filter uses a fixed DIV = 2, not _division.
            If _common.Refer2("地単有無表", UpdName, "NENDO =" & "'" & fiscalYear & "'" & " And TCD = " & prefectureNumber & " And HCD = " & hokenshaNumber & " And DIV = 2", "") = 0 Then
                OdbcDb.Connect("kokuho")
                OdbcDb.ExecuteSql5(Sql, -1)
                OdbcDb.Disconnect()
                OdbcDb.Dispose()
            End If

            ' Logged as cancelled whether or not the delete ran.
            Call _common.Log_Put(guserid, fiscalYear, fiscalYear, HolderNameLabel.Text, "地単年次", gyomu1 + "（キャンセル）", "")

        End If

        ' An empty gmenu falls back to TGMENU.aspx.
        If gmenu = "" Then

            Response.Redirect("TGMENU.aspx")

        Else

            Response.Redirect(gmenu)

        End If
    End Sub

    ''' <summary>
    ''' The random key runs from 0 to 99998 and is padded to five digits, so 42 gives Key00042; this
    ''' lets several windows be registered in one request, and a repeated key would be dropped.
    ''' pTitle is passed as window.open's window name, so a second call with the same name reuses
    ''' that window.
    ''' </summary>
    Private Sub Window_Open(ByVal pName As String, Optional ByVal pTitle As String = "印刷画面")
        Dim wNo As Integer

        wNo = New System.Random().Next(99999)
        ClientScript.RegisterStartupScript(Me.GetType(), "Key" & wNo.ToString("00000"), "<script type='text/javascript'>window.open('" & pName & "','" & pTitle & "','scrollbars=yes,left=0,top=0,resizable=yes,width=900,height=750')</script>")
    End Sub

    ''' <summary>
    ''' pMsg2 loses CR, LF, single and double quotes so it stays inside the single-quoted JavaScript
    ''' literal; pMsg1 is inserted unchanged. Every call uses the key Mess1, and ClientScript keeps
    ''' only the first block per type and key, so later messages in the same request are not shown.
    ''' </summary>
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)

        pMsg2 = pMsg2.Replace(Chr(13), "").Replace(Chr(10), "").Replace("'", "").Replace(Chr(34), "")
        ClientScript.RegisterClientScriptBlock(Me.GetType(), "Mess1", "<script type='text/javascript'>alert('" & pMsg1 & "\n" & pMsg2 & "'); </script>")
    End Sub

End Class
