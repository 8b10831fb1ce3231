' Prepares the entry screen from the parameter structure kept in session and sends the user to the
' login page when that structure is missing. Page_Load copies the session values into page fields
' and joins several of them into a fixed-width key on every request. Only on the first request
' does it set up the controls: read-only states, select-on-focus handlers, header and date labels,
' and the nine code and 事業名 pairs read from 地単事業設定 rows NO 1 to 9 for the current prefecture,
' insurer and fiscal year. Those codes pass through the "#" format, so a zero code shows blank.
' Division-dependent locking is then applied, Data_Set is called, and focus goes to an editable,
' visible text box.
Partial Public Class 高介合算画
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Runs on every request, postbacks included. The session check, the field copies, the key and
    ''' the UpdChk read happen each time, while control setup, lookups, Data_Set and the focus
    ''' search happen only when IsPostBack is False. On a postback the control states set on the
    ''' first request are not set again here, so they depend on view state to persist.
    ''' </summary>
    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Declared As Object so the focus search at the end can use late binding on Controls,
        ' Visible, ReadOnly and Focus; that only compiles with Option Strict Off.
        Dim ctl As Object
        ' ctl2 holds each child of a top-level control in turn and is read only in the
        ' first-request branch.
        Dim ctl2 As Object

        'セッションチェック
        If Session("Param") Is Nothing Then
            ' The one-argument Redirect ends the response, so nothing after it runs when the
            ' session value is gone, and the copies below never read a missing structure.
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            '変数へ格納
            _paramStruct = Session("Param")
        End If

        '変数へ格納
        guserid = _paramStruct.guserid
        ' These fields are refreshed from Session("Param") on every request, so a value stored
        ' there by another page is picked up on the next request.
        prefectureNumber = _paramStruct.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
        ' After this line loginPrefectureCode holds the same number as prefectureNumber; the rest
        ' of this handler reads only prefectureNumber.
        loginPrefectureCode = prefectureNumber
        insurerNumber = _paramStruct.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
        ' yearMonth goes into the key as yyyyMM and, moved back two months, into the 支給決定月 label.
        yearMonth = _paramStruct.gﾈﾝｹﾞﾂ
        ' fiscalYear is formatted into the key, the NENDO label and 年月, and is also concatenated
        ' into every 地単事業設定 condition as the NENDO value.
        fiscalYear = _paramStruct.gﾈﾝﾄﾞ
        ' _division drives everything division-specific below: the heading and warning text
        ' (values 0 to 5, anything else blank), the division-0 locking, and whether Block15 inputs
        ' 2 to 7 open (any value but 1). It also forms the last part of the key.
        _division = _paramStruct.gdiv
        gmenu = _paramStruct.gmenu


        '年齢区分（課税区分）の内容を退避
        _classification1 = _paramStruct.gikbn1
        _classification2 = _paramStruct.gikbn2
        _classification3 = _paramStruct.gikbn3

        '所得区分の内容を退避
        _subClassification1 = _paramStruct.gskbn1
        _subClassification2 = _paramStruct.gskbn2
        ' The key built next joins five fixed-width parts: fiscal year as yyyy, year-month as
        ' yyyyMM, prefecture padded to 2 digits, insurer padded to 3, and division padded to 2.
        ' For fiscal year 2023, month June 2023, prefecture 13, insurer 5 and division 2 this
        ' gives 20232023061300502, 17 characters. Each part stays at a fixed offset only while the
        ' numbers fit their widths, since d2 and d3 set a minimum width, not a maximum.
        _subClassification3 = _paramStruct.gskbn3

        'キー
        _checkKey = fiscalYear.ToString("yyyy") & yearMonth.ToString("yyyyMM") & prefectureNumber.ToString("d2") & insurerNumber.ToString("d3") & _division.ToString("d2")

        'データ更新されたらTrueとなる
        If Session("UpdChk") Is Nothing = False Then
            ' The condition reads as (Session("UpdChk") Is Nothing) = False, so the flags are
            ' copied only when the session holds a value; otherwise _updateCheckFlags keeps
            ' whatever it held before this line.
            _updateCheckFlags = Session("UpdChk")
        End If

        'ポストバックならはいらない
        If IsPostBack = True Then
            '何もしない
        Else
            '戻る時に警告メッセージ表示
            戻るボタン.OnClientClick = "return confirm('データの登録がされていません。よろしいですか？');"

            'データ処理年度、処理年月日、支給決定日対象を一旦隠す
            NENDO.Visible = False
            ' Hidden controls are not rendered, yet their Text is still set further down.
            ' 支給決定月.Text in particular is read back when 年月 is composed, so hiding that label does
            ' not stop its value from being used.
            Month.Visible = False
            支給決定月.Visible = False

            '各種項目に制御をかける
            Block1Input1.ReadOnly = True
            ' Locking starts here without changing any background. A read-only TextBox does not
            ' take in edited values on postback, so a locked field keeps only what the server puts
            ' into it.
            Block1Input2.ReadOnly = True
            Block1Input3.ReadOnly = True
            Block1Input4.ReadOnly = True
            Block1Input5.ReadOnly = True
            Block1Input6.ReadOnly = True
            Block1Input7.ReadOnly = True
            ' From here through Block14, only Input1 of each block is locked. Inputs 2 to 7 of
            ' those blocks are locked later, and only for division 0.
            Block2Input1.ReadOnly = True
            Block3Input1.ReadOnly = True
            Block4Input1.ReadOnly = True
            Block5Input1.ReadOnly = True
            Block6Input1.ReadOnly = True
            Block7Input1.ReadOnly = True
            Block8Input1.ReadOnly = True
            Block9Input1.ReadOnly = True
            Block10Input1.ReadOnly = True
            Block11Input1.ReadOnly = True
            ' Block11 is locked in full, as block 1 is, and no later step in this handler reopens
            ' either block.
            Block11Input2.ReadOnly = True
            Block11Input3.ReadOnly = True
            Block11Input4.ReadOnly = True
            Block11Input5.ReadOnly = True
            Block11Input6.ReadOnly = True
            Block11Input7.ReadOnly = True
            Block12Input1.ReadOnly = True
            Block13Input1.ReadOnly = True
            Block14Input1.ReadOnly = True
            Block15Input1.ReadOnly = True
            ' Block15 starts fully locked; the division check near the end reopens inputs 2 to 7
            ' unless the division is 1.
            Block15Input2.ReadOnly = True
            Block15Input3.ReadOnly = True
            Block15Input4.ReadOnly = True
            Block15Input5.ReadOnly = True
            Block15Input6.ReadOnly = True
            Block15Input7.ReadOnly = True

            'フォーカス設定
            Block1Input1.Attributes.Add("onfocus", "this.select();")
            ' Each onfocus handler selects the field's whole content when it gains focus, so
            ' typing replaces the value instead of appending to it. Read-only fields get the
            ' handler too. The attributes are added only on the first request.
            Block1Input2.Attributes.Add("onfocus", "this.select();")
            Block1Input4.Attributes.Add("onfocus", "this.select();")
            Block1Input5.Attributes.Add("onfocus", "this.select();")
            Block1Input3.Attributes.Add("onfocus", "this.select();")
            Block1Input6.Attributes.Add("onfocus", "this.select();")
            Block1Input7.Attributes.Add("onfocus", "this.select();")
            ' The two Check controls of each block receive the same onfocus attribute as the
            ' inputs.
            Block1Check1.Attributes.Add("onfocus", "this.select();")
            Block1Check2.Attributes.Add("onfocus", "this.select();")
            Block2Input1.Attributes.Add("onfocus", "this.select();")
            Block2Input2.Attributes.Add("onfocus", "this.select();")
            Block2Input4.Attributes.Add("onfocus", "this.select();")
            Block2Input5.Attributes.Add("onfocus", "this.select();")
            Block2Input3.Attributes.Add("onfocus", "this.select();")
            Block2Input6.Attributes.Add("onfocus", "this.select();")
            Block2Input7.Attributes.Add("onfocus", "this.select();")
            Block2Check1.Attributes.Add("onfocus", "this.select();")
            Block2Check2.Attributes.Add("onfocus", "this.select();")
            高齢身障.Attributes.Add("onfocus", "this.select();")
            高齢身障名.Attributes.Add("onfocus", "this.select();")
            ' The code and name pairs placed among the blocks, starting with 高齢身障 and 高齢身障名 just
            ' above, are the nine pairs later filled from 地単事業設定 rows NO 1 to 9.
            Block3Input1.Attributes.Add("onfocus", "this.select();")
            Block3Input2.Attributes.Add("onfocus", "this.select();")
            Block3Input4.Attributes.Add("onfocus", "this.select();")
            Block3Input5.Attributes.Add("onfocus", "this.select();")
            Block3Input3.Attributes.Add("onfocus", "this.select();")
            Block3Input6.Attributes.Add("onfocus", "this.select();")
            Block3Input7.Attributes.Add("onfocus", "this.select();")
            重度身障.Attributes.Add("onfocus", "this.select();")
            重度身障名.Attributes.Add("onfocus", "this.select();")
            Block3Check1.Attributes.Add("onfocus", "this.select();")
            Block3Check2.Attributes.Add("onfocus", "this.select();")
            Block4Input1.Attributes.Add("onfocus", "this.select();")
            Block4Input2.Attributes.Add("onfocus", "this.select();")
            Block4Input4.Attributes.Add("onfocus", "this.select();")
            Block4Input5.Attributes.Add("onfocus", "this.select();")
            Block4Input3.Attributes.Add("onfocus", "this.select();")
            Block4Input6.Attributes.Add("onfocus", "this.select();")
            Block4Input7.Attributes.Add("onfocus", "this.select();")
            Block4Check1.Attributes.Add("onfocus", "this.select();")
            Block4Check2.Attributes.Add("onfocus", "this.select();")
            乳幼児.Attributes.Add("onfocus", "this.select();")
            乳幼児名.Attributes.Add("onfocus", "this.select();")
            Block5Input1.Attributes.Add("onfocus", "this.select();")
            Block5Input2.Attributes.Add("onfocus", "this.select();")
            Block5Input4.Attributes.Add("onfocus", "this.select();")
            Block5Input5.Attributes.Add("onfocus", "this.select();")
            Block5Input3.Attributes.Add("onfocus", "this.select();")
            Block5Input6.Attributes.Add("onfocus", "this.select();")
            Block5Input7.Attributes.Add("onfocus", "this.select();")
            母子家庭.Attributes.Add("onfocus", "this.select();")
            母子家庭名.Attributes.Add("onfocus", "this.select();")
            Block5Check1.Attributes.Add("onfocus", "this.select();")
            Block5Check2.Attributes.Add("onfocus", "this.select();")
            Block6Input1.Attributes.Add("onfocus", "this.select();")
            Block6Input2.Attributes.Add("onfocus", "this.select();")
            Block6Input4.Attributes.Add("onfocus", "this.select();")
            Block6Input5.Attributes.Add("onfocus", "this.select();")
            Block6Input3.Attributes.Add("onfocus", "this.select();")
            Block6Input6.Attributes.Add("onfocus", "this.select();")
            Block6Input7.Attributes.Add("onfocus", "this.select();")
            Block6Check1.Attributes.Add("onfocus", "this.select();")
            Block6Check2.Attributes.Add("onfocus", "this.select();")
            父子家庭.Attributes.Add("onfocus", "this.select();")
            父子家庭名.Attributes.Add("onfocus", "this.select();")
            Block7Input1.Attributes.Add("onfocus", "this.select();")
            Block7Input2.Attributes.Add("onfocus", "this.select();")
            Block7Input4.Attributes.Add("onfocus", "this.select();")
            Block7Input5.Attributes.Add("onfocus", "this.select();")
            Block7Input3.Attributes.Add("onfocus", "this.select();")
            Block7Input6.Attributes.Add("onfocus", "this.select();")
            Block7Input7.Attributes.Add("onfocus", "this.select();")
            単独.Attributes.Add("onfocus", "this.select();")
            単独名.Attributes.Add("onfocus", "this.select();")
            Block7Check1.Attributes.Add("onfocus", "this.select();")
            Block7Check2.Attributes.Add("onfocus", "this.select();")
            Block8Input1.Attributes.Add("onfocus", "this.select();")
            Block8Input2.Attributes.Add("onfocus", "this.select();")
            Block8Input4.Attributes.Add("onfocus", "this.select();")
            Block8Input5.Attributes.Add("onfocus", "this.select();")
            Block8Input3.Attributes.Add("onfocus", "this.select();")
            Block8Input6.Attributes.Add("onfocus", "this.select();")
            Block8Input7.Attributes.Add("onfocus", "this.select();")
            Block8Check1.Attributes.Add("onfocus", "this.select();")
            Block8Check2.Attributes.Add("onfocus", "this.select();")
            その他.Attributes.Add("onfocus", "this.select();")
            その他名.Attributes.Add("onfocus", "this.select();")
            Block9Input1.Attributes.Add("onfocus", "this.select();")
            Block9Input2.Attributes.Add("onfocus", "this.select();")
            Block9Input4.Attributes.Add("onfocus", "this.select();")
            Block9Input5.Attributes.Add("onfocus", "this.select();")
            Block9Input3.Attributes.Add("onfocus", "this.select();")
            Block9Input6.Attributes.Add("onfocus", "this.select();")
            Block9Input7.Attributes.Add("onfocus", "this.select();")
            その他１.Attributes.Add("onfocus", "this.select();")
            その他１名.Attributes.Add("onfocus", "this.select();")
            Block9Check1.Attributes.Add("onfocus", "this.select();")
            Block9Check2.Attributes.Add("onfocus", "this.select();")
            ' Blocks 10, 12 and 14 list Input1 last; the order has no effect because each call
            ' touches a different control.
            Block10Input2.Attributes.Add("onfocus", "this.select();")
            Block10Input4.Attributes.Add("onfocus", "this.select();")
            Block10Input5.Attributes.Add("onfocus", "this.select();")
            Block10Input3.Attributes.Add("onfocus", "this.select();")
            Block10Input6.Attributes.Add("onfocus", "this.select();")
            Block10Input7.Attributes.Add("onfocus", "this.select();")
            Block10Input1.Attributes.Add("onfocus", "this.select();")
            Block10Check1.Attributes.Add("onfocus", "this.select();")
            Block10Check2.Attributes.Add("onfocus", "this.select();")
            その他２.Attributes.Add("onfocus", "this.select();")
            その他２名.Attributes.Add("onfocus", "this.select();")
            ' Block11 gets the handler although all seven of its inputs stay read-only throughout
            ' this handler.
            Block11Input1.Attributes.Add("onfocus", "this.select();")
            Block11Input2.Attributes.Add("onfocus", "this.select();")
            Block11Input4.Attributes.Add("onfocus", "this.select();")
            Block11Input5.Attributes.Add("onfocus", "this.select();")
            Block11Input3.Attributes.Add("onfocus", "this.select();")
            Block11Input6.Attributes.Add("onfocus", "this.select();")
            Block11Input7.Attributes.Add("onfocus", "this.select();")
            Block11Check1.Attributes.Add("onfocus", "this.select();")
            Block11Check2.Attributes.Add("onfocus", "this.select();")
            Block12Input2.Attributes.Add("onfocus", "this.select();")
            Block12Input4.Attributes.Add("onfocus", "this.select();")
            Block12Input5.Attributes.Add("onfocus", "this.select();")
            Block12Input3.Attributes.Add("onfocus", "this.select();")
            Block12Input6.Attributes.Add("onfocus", "this.select();")
            Block12Input7.Attributes.Add("onfocus", "this.select();")
            Block12Input1.Attributes.Add("onfocus", "this.select();")
            Block12Check1.Attributes.Add("onfocus", "this.select();")
            Block12Check2.Attributes.Add("onfocus", "this.select();")
            Block13Input1.Attributes.Add("onfocus", "this.select();")
            Block13Input2.Attributes.Add("onfocus", "this.select();")
            Block13Input4.Attributes.Add("onfocus", "this.select();")
            Block13Input5.Attributes.Add("onfocus", "this.select();")
            Block13Input3.Attributes.Add("onfocus", "this.select();")
            Block13Input6.Attributes.Add("onfocus", "this.select();")
            Block13Input7.Attributes.Add("onfocus", "this.select();")
            Block13Check1.Attributes.Add("onfocus", "this.select();")
            Block13Check2.Attributes.Add("onfocus", "this.select();")
            Block14Input2.Attributes.Add("onfocus", "this.select();")
            Block14Input4.Attributes.Add("onfocus", "this.select();")
            Block14Input5.Attributes.Add("onfocus", "this.select();")
            Block14Input3.Attributes.Add("onfocus", "this.select();")
            Block14Input6.Attributes.Add("onfocus", "this.select();")
            Block14Input7.Attributes.Add("onfocus", "this.select();")
            Block14Input1.Attributes.Add("onfocus", "this.select();")
            Block14Check1.Attributes.Add("onfocus", "this.select();")
            Block14Check2.Attributes.Add("onfocus", "this.select();")
            ' Block15Input1 stays read-only for every division; only inputs 2 to 7 are reopened
            ' later.
            Block15Input1.Attributes.Add("onfocus", "this.select();")
            Block15Input2.Attributes.Add("onfocus", "this.select();")
            Block15Input4.Attributes.Add("onfocus", "this.select();")
            Block15Input5.Attributes.Add("onfocus", "this.select();")
            Block15Input3.Attributes.Add("onfocus", "this.select();")
            Block15Input6.Attributes.Add("onfocus", "this.select();")
            Block15Input7.Attributes.Add("onfocus", "this.select();")
            Block15Check1.Attributes.Add("onfocus", "this.select();")
            Block15Check2.Attributes.Add("onfocus", "this.select();")

            '処理年度表示
            NENDO.Text = fiscalYear.ToString("yyyy/MM/dd")
            ' The "00" format pads to two digits, so prefecture 5 shows as 05 and the condition on
            ' the next line becomes TCD = 05; a three-digit number is shown in full.
            PrefectureCode.Text = prefectureNumber.ToString("00")
            ' This must follow the line above, because the condition is built from
            ' PrefectureCode.Text rather than from prefectureNumber.
            TNM.Text = _common.Refer("都道府県ﾏｽﾀ", "TNM", "TCD = " & PrefectureCode.Text, "")
            ' Same pattern with three digits: insurer 7 shows as 007, and the name lookup uses HCD
            ' = 007.
            InsurerCode.Text = insurerNumber.ToString("000")
            ' After this lookup the date labels are built. 支給決定月 takes yearMonth moved back two
            ' months, so a January 2024 yearMonth gives 11月支給決定 from November 2023. 年月 then embeds
            ' that text in parentheses after the GetWareki forms of the fiscal year and the
            ' year-month, which is why 支給決定月 is filled first.
            InsurerName.Text = _common.Refer("保険者マスタ", "HNM", "HCD = " & InsurerCode.Text, "")

            '支給決定月対象
            支給決定月.Text = yearMonth.AddMonths(-2).ToString("M月") & "支給決定"
            '処理年月日表示
            年月.Text = _common.GetWareki(fiscalYear.ToString("yyyyMMdd")) & "年度" & "　：　" _
                        & _common.GetWareki(yearMonth.ToString("yyyyMMdd")) & "年 " & yearMonth.ToString("M月") _
                        & "（" & 支給決定月.Text & "）"

            '引数によって表示する文字を変える（全体、一般、前期高齢）
            区分.Text = If(_division = 0, "【全 体 分】", _
                    If(_division = 1, "【一 般 分】", _
                        If(_division = 2, "【７０歳以上一般分】", _
                         If(_division = 3, "【７０歳以上現役並み所得者分】", _
                         If(_division = 4, "【未就学児分】", _
                          If(_division = 5, "【前期高齢者分】", ""))))))
            '区分表示
            Select Case _division
                ' Only division 0 gets a warning, which asks the user to confirm that the 全体分
                ' payment total matches the monthly report figure named in the text. The heading
                ' was already chosen by the nested If above for the same six values.
                Case 0
                    注意.Text = "注意：【全 体 分】の支払義務額の合計が月報Ｃ表（２）の「３．高額介護合算療養費の状況」における「給付額」の額と一致していることを確認すること！"
                ' Divisions 1 to 5 keep the heading chosen above and set the warning to an empty
                ' string.
                Case 1
                    注意.Text = ""
                Case 2
                    注意.Text = ""
                Case 3
                    注意.Text = ""
                Case 4
                    注意.Text = ""
                Case 5
                    注意.Text = ""
                ' Any value outside 0 to 5 blanks both labels, so the page shows no division
                ' heading and no warning.
                Case Else
                    区分.Text = ""
                    注意.Text = ""
            End Select

            '事業名表示
            高齢身障.Text = _common.Refer2("地単事業設定", "CD", "NO=1 and TCD=" & prefectureNumber & " and HCD=" & insurerNumber & " and NENDO='" & fiscalYear & "'", "").ToString("#")
            重度身障.Text = _common.Refer2("地単事業設定", "CD", "NO=2 and TCD=" & prefectureNumber & " and HCD=" & insurerNumber & " and NENDO='" & fiscalYear & "'", "").ToString("#")
            乳幼児.Text = _common.Refer2("地単事業設定", "CD", "NO=3 and TCD=" & prefectureNumber & " and HCD=" & insurerNumber & " and NENDO='" & fiscalYear & "'", "").ToString("#")
            母子家庭.Text = _common.Refer2("地単事業設定", "CD", "NO=4 and TCD=" & prefectureNumber & " and HCD=" & insurerNumber & " and NENDO='" & fiscalYear & "'", "").ToString("#")
            父子家庭.Text = _common.Refer2("地単事業設定", "CD", "NO=5 and TCD=" & prefectureNumber & " and HCD=" & insurerNumber & " and NENDO='" & fiscalYear & "'", "").ToString("#")
            単独.Text = _common.Refer2("地単事業設定", "CD", "NO=6 and TCD=" & prefectureNumber & " and HCD=" & insurerNumber & " and NENDO='" & fiscalYear & "'", "").ToString("#")
            その他.Text = _common.Refer2("地単事業設定", "CD", "NO=7 and TCD=" & prefectureNumber & " and HCD=" & insurerNumber & " and NENDO='" & fiscalYear & "'", "").ToString("#")
            その他１.Text = _common.Refer2("地単事業設定", "CD", "NO=8 and TCD=" & prefectureNumber & " and HCD=" & insurerNumber & " and NENDO='" & fiscalYear & "'", "").ToString("#")
            その他２.Text = _common.Refer2("地単事業設定", "CD", "NO=9 and TCD=" & prefectureNumber & " and HCD=" & insurerNumber & " and NENDO='" & fiscalYear & "'", "").ToString("#")

            高齢身障名.Text = _common.Refer("地単事業設定", "事業名", "NO=1 and TCD=" & prefectureNumber & " and HCD=" & insurerNumber & " and NENDO='" & fiscalYear & "'", "")
            重度身障名.Text = _common.Refer("地単事業設定", "事業名", "NO=2 and TCD=" & prefectureNumber & " and HCD=" & insurerNumber & " and NENDO='" & fiscalYear & "'", "")
            乳幼児名.Text = _common.Refer("地単事業設定", "事業名", "NO=3 and TCD=" & prefectureNumber & " and HCD=" & insurerNumber & " and NENDO='" & fiscalYear & "'", "")
            母子家庭名.Text = _common.Refer("地単事業設定", "事業名", "NO=4 and TCD=" & prefectureNumber & " and HCD=" & insurerNumber & " and NENDO='" & fiscalYear & "'", "")
            父子家庭名.Text = _common.Refer("地単事業設定", "事業名", "NO=5 and TCD=" & prefectureNumber & " and HCD=" & insurerNumber & " and NENDO='" & fiscalYear & "'", "")
            単独名.Text = _common.Refer("地単事業設定", "事業名", "NO=6 and TCD=" & prefectureNumber & " and HCD=" & insurerNumber & " and NENDO='" & fiscalYear & "'", "")
            その他名.Text = _common.Refer("地単事業設定", "事業名", "NO=7 and TCD=" & prefectureNumber & " and HCD=" & insurerNumber & " and NENDO='" & fiscalYear & "'", "")
            その他１名.Text = _common.Refer("地単事業設定", "事業名", "NO=8 and TCD=" & prefectureNumber & " and HCD=" & insurerNumber & " and NENDO='" & fiscalYear & "'", "")
            その他２名.Text = _common.Refer("地単事業設定", "事業名", "NO=9 and TCD=" & prefectureNumber & " and HCD=" & insurerNumber & " and NENDO='" & fiscalYear & "'", "")

            '全体以外なら変更できるようにする
            If _division = 0 Then
                ' Division 0 locks inputs 2 to 7 of blocks 2 to 10 and 12 to 14 and gives each the
                ' 0xFFFFC0 background. Because Input1 was locked earlier, those blocks become
                ' fully read-only in the 全体 view, while blocks 1 and 11 were already fully locked
                ' and Block15 is handled by the next If. For other divisions this handler never
                ' locks these inputs.
                Block2Input2.ReadOnly = True
                Block2Input2.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                Block2Input3.ReadOnly = True
                Block2Input3.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                Block2Input4.ReadOnly = True
                Block2Input4.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                Block2Input5.ReadOnly = True
                Block2Input5.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                Block2Input6.ReadOnly = True
                Block2Input6.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                Block2Input7.ReadOnly = True
                Block2Input7.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                Block3Input2.ReadOnly = True
                Block3Input2.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                Block3Input3.ReadOnly = True
                Block3Input3.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                Block3Input4.ReadOnly = True
                Block3Input4.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                Block3Input5.ReadOnly = True
                Block3Input5.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                Block3Input6.ReadOnly = True
                Block3Input6.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                Block3Input7.ReadOnly = True
                Block3Input7.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                Block4Input2.ReadOnly = True
                Block4Input2.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                Block4Input3.ReadOnly = True
                Block4Input3.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                Block4Input4.ReadOnly = True
                Block4Input4.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                Block4Input5.ReadOnly = True
                Block4Input5.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                Block4Input6.ReadOnly = True
                Block4Input6.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                Block4Input7.ReadOnly = True
                Block4Input7.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                Block5Input2.ReadOnly = True
                Block5Input2.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                Block5Input3.ReadOnly = True
                Block5Input3.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                Block5Input4.ReadOnly = True
                Block5Input4.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                Block5Input5.ReadOnly = True
                Block5Input5.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                Block5Input6.ReadOnly = True
                Block5Input6.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                Block5Input7.ReadOnly = True
                Block5Input7.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                Block6Input2.ReadOnly = True
                Block6Input2.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                Block6Input3.ReadOnly = True
                Block6Input3.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                Block6Input4.ReadOnly = True
                Block6Input4.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                Block6Input5.ReadOnly = True
                Block6Input5.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                Block6Input6.ReadOnly = True
                Block6Input6.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                Block6Input7.ReadOnly = True
                Block6Input7.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                Block7Input2.ReadOnly = True
                Block7Input2.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                Block7Input3.ReadOnly = True
                Block7Input3.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                Block7Input4.ReadOnly = True
                Block7Input4.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                Block7Input5.ReadOnly = True
                Block7Input5.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                Block7Input6.ReadOnly = True
                Block7Input6.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                Block7Input7.ReadOnly = True
                Block7Input7.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                Block8Input2.ReadOnly = True
                Block8Input2.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                Block8Input3.ReadOnly = True
                Block8Input3.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                Block8Input4.ReadOnly = True
                Block8Input4.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                Block8Input5.ReadOnly = True
                Block8Input5.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                Block8Input6.ReadOnly = True
                Block8Input6.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                Block8Input7.ReadOnly = True
                Block8Input7.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                Block9Input2.ReadOnly = True
                Block9Input2.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                Block9Input3.ReadOnly = True
                Block9Input3.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                Block9Input4.ReadOnly = True
                Block9Input4.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                Block9Input5.ReadOnly = True
                Block9Input5.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                Block9Input6.ReadOnly = True
                Block9Input6.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                Block9Input7.ReadOnly = True
                Block9Input7.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                Block10Input2.ReadOnly = True
                Block10Input2.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                Block10Input3.ReadOnly = True
                Block10Input3.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                Block10Input4.ReadOnly = True
                Block10Input4.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                Block10Input5.ReadOnly = True
                Block10Input5.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                Block10Input6.ReadOnly = True
                Block10Input6.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                Block10Input7.ReadOnly = True
                Block10Input7.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                Block12Input2.ReadOnly = True
                Block12Input2.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                Block12Input3.ReadOnly = True
                Block12Input3.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                Block12Input4.ReadOnly = True
                Block12Input4.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                Block12Input5.ReadOnly = True
                Block12Input5.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                Block12Input6.ReadOnly = True
                Block12Input6.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                Block12Input7.ReadOnly = True
                Block12Input7.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                Block13Input2.ReadOnly = True
                Block13Input2.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                Block13Input3.ReadOnly = True
                Block13Input3.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                Block13Input4.ReadOnly = True
                Block13Input4.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                Block13Input5.ReadOnly = True
                Block13Input5.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                Block13Input6.ReadOnly = True
                Block13Input6.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                Block13Input7.ReadOnly = True
                Block13Input7.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                Block14Input2.ReadOnly = True
                Block14Input2.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                Block14Input3.ReadOnly = True
                Block14Input3.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                Block14Input4.ReadOnly = True
                Block14Input4.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                Block14Input5.ReadOnly = True
                Block14Input5.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                Block14Input6.ReadOnly = True
                Block14Input6.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                Block14Input7.ReadOnly = True
                Block14Input7.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            End If

            ' This runs for every division except 1, including 0. In the 全体 view, Block15 inputs 2
            ' to 7 are therefore editable while most other blocks were just locked. Division 1
            ' keeps all of Block15 read-only, as set at the top.
            If _division <> 1 Then
                Block15Input2.ReadOnly = False
                ' Each reopened field also gets the 0xFFFFFF background, in the same way the
                ' fields locked above get their own background.
                Block15Input2.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFFF")
                Block15Input3.ReadOnly = False
                Block15Input3.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFFF")
                Block15Input4.ReadOnly = False
                Block15Input4.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFFF")
                Block15Input5.ReadOnly = False
                Block15Input5.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFFF")
                Block15Input6.ReadOnly = False
                Block15Input6.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFFF")
                Block15Input7.ReadOnly = False
                Block15Input7.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFFF")
            End If


            'データセット
            Data_Set()

            '先頭テキストボックスへフォーカスセット
            For Each ctl In Me.Page.Controls
                ' The search looks only two levels deep: the page's direct controls and their
                ' immediate children, so a TextBox nested in a further container is never found.
                ' It runs after Data_Set, so the ReadOnly and Visible values it tests are those
                ' left after data loading.
                For Each ctl2 In ctl.Controls
                    ' The exact type-name comparison leaves out subclasses of TextBox. AndAlso
                    ' ensures ReadOnly is read late-bound only on real TextBoxes; a control
                    ' without that member would throw.
                    If ctl2.GetType().ToString() = "System.Web.UI.WebControls.TextBox" AndAlso _
                    (ctl2.Visible = True And ctl2.ReadOnly = False) Then
                        ' Focus asks the page to put focus on this control when it renders.
                        ctl2.Focus()
                        ' Exit For leaves only the inner loop. The outer loop goes on, so a match
                        ' under a later top-level control gets a Focus call as well.
                        Exit For
                    End If
                Next
            Next
        End If
    End Sub

End Class
