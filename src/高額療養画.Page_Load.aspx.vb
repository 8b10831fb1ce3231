' Builds the first view of a data-entry page for one prefecture, insurer, month and division,
' using parameters taken from the session. It sends the user to the login page with a timeout flag
' when those parameters are absent. Every request copies the parameters into page fields and
' rebuilds a composite check key, but the rest of the setup runs only on the first request. That
' setup locks input columns, adds select-on-focus to the inputs, and fills header labels and nine
' code/name pairs from lookups keyed by prefecture, insurer and fiscal year. The division then
' decides which further columns are locked or reopened before Data_Set fills the values and focus
' moves to the first editable text box.
Imports System.Drawing

Partial Public Class 高額療養画
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Runs on every request, postbacks included, so the parameter fields below are refreshed each
    ''' time, while the control setup is confined to the first request further down.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Without the session parameter object nothing on this page can be keyed, so the user is
        ' redirected. The single-argument Response.Redirect ends the current request, so the field
        ' copies below run only when the session value exists.
        If Session("Param") Is Nothing Then
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            ' The session holds a ClsCommon.Param_Struct, and the page works on its own copy of
            ' the values read from it from here on.
            _parameters = CType(Session("Param"), ClsCommon.Param_Struct)
        End If

        ' Page instance fields do not survive between requests, so each value is copied out of the
        ' session structure on every load, not only on the first one.
        guserid = _parameters.guserid
        prefectureNumber = _parameters.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
        insurerNumber = _parameters.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
        yearMonth = _parameters.gﾈﾝｹﾞﾂ
        fiscalYear = _parameters.gﾈﾝﾄﾞ
        _division = _parameters.gdiv
        gmenu = _parameters.gmenu
        ' The three gikbn and three gskbn values are carried over unchanged and are not used
        ' anywhere else in this method.
        _kubunCode1 = _parameters.gikbn1
        _kubunCode2 = _parameters.gikbn2
        _kubunCode3 = _parameters.gikbn3
        _shubetsuCode1 = _parameters.gskbn1
        _shubetsuCode2 = _parameters.gskbn2
        _shubetsuCode3 = _parameters.gskbn3
        ' The key joins fixed-width parts: four digits of the fiscal year, six digits of year and
        ' month, then the prefecture padded to two digits, the insurer to three and the division
        ' to two. For example, prefecture 5, insurer 12 and division 3 add "05", "012" and "03",
        ' giving a 17-character key. Values wider than the padding are not cut, so a three-digit
        ' prefecture would lengthen the key.
        _checkKey = fiscalYear.ToString("yyyy") & yearMonth.ToString("yyyyMM") & prefectureNumber.ToString("d2") & insurerNumber.ToString("d3") & _division.ToString("d2")

        ' The update-check array is replaced only when the session holds one; otherwise the field
        ' keeps the value it already had.
        If Session("UpdChk") IsNot Nothing Then
            _updateCheck = CType(Session("UpdChk"), String())
        End If

        ' Everything below configures controls and loads data once. On postbacks the control
        ' properties and attributes set here are carried over by view state, and the loaded values
        ' are not overwritten.
        If Not IsPostBack Then
            ' The click handler returns the result of confirm(), so choosing cancel returns false
            ' and stops the back button from posting back.
            Me.戻るボタン.OnClientClick = "return confirm('データの登録がされていません。よろしいですか？');"

            ' These three labels are hidden but still receive text further down; the text of 支給決定月
            ' is reused inside 年月, so it must be filled even though it is never shown.
            NENDO.Visible = False
            MonthLabel.Visible = False
            支給決定月.Visible = False

            ' Column 1 of every group is locked here. Groups 1, 11 (AmountBox111 to 117) and 15
            ' are locked in all seven columns, although Group15 columns 2 to 7 are reopened below
            ' for every division except 1.
            Group1Value1.ReadOnly = True
            Group1Value2.ReadOnly = True
            Group1Value3.ReadOnly = True
            Group1Value4.ReadOnly = True
            Group1Value5.ReadOnly = True
            Group1Value6.ReadOnly = True
            Group1Value7.ReadOnly = True
            Group2Value1.ReadOnly = True
            Group3Value1.ReadOnly = True
            Group4Value1.ReadOnly = True
            Group5Value1.ReadOnly = True
            Group6Value1.ReadOnly = True
            Group7Value1.ReadOnly = True
            Group8Value1.ReadOnly = True
            AmountBox91.ReadOnly = True
            AmountBox101.ReadOnly = True
            AmountBox111.ReadOnly = True
            AmountBox112.ReadOnly = True
            AmountBox113.ReadOnly = True
            AmountBox114.ReadOnly = True
            AmountBox115.ReadOnly = True
            AmountBox116.ReadOnly = True
            AmountBox117.ReadOnly = True
            AmountBox121.ReadOnly = True
            Group13Value1.ReadOnly = True
            Group14Value1.ReadOnly = True
            Group15Value1.ReadOnly = True
            Group15Value2.ReadOnly = True
            Group15Value3.ReadOnly = True
            Group15Value4.ReadOnly = True
            Group15Value5.ReadOnly = True
            Group15Value6.ReadOnly = True
            Group15Value7.ReadOnly = True

            ' The onfocus handler selects the box's current text when it gains focus, so typed
            ' input replaces the value rather than adding to it. It is attached to read-only boxes
            ' as well.
            Me.Group1Value1.Attributes.Add("onfocus", "this.select();")
            Me.Group1Value2.Attributes.Add("onfocus", "this.select();")
            Me.Group1Value4.Attributes.Add("onfocus", "this.select();")
            Me.Group1Value5.Attributes.Add("onfocus", "this.select();")
            Me.Group1Value3.Attributes.Add("onfocus", "this.select();")
            Me.Group1Value6.Attributes.Add("onfocus", "this.select();")
            Me.Group1Value7.Attributes.Add("onfocus", "this.select();")
            Me.CheckBoxOne.Attributes.Add("onfocus", "this.select();")
            Me.CheckBoxTwo.Attributes.Add("onfocus", "this.select();")

            Me.Group2Value1.Attributes.Add("onfocus", "this.select();")
            Me.Group2Value2.Attributes.Add("onfocus", "this.select();")
            Me.Group2Value4.Attributes.Add("onfocus", "this.select();")
            Me.Group2Value5.Attributes.Add("onfocus", "this.select();")
            Me.Group2Value3.Attributes.Add("onfocus", "this.select();")
            Me.Group2Value6.Attributes.Add("onfocus", "this.select();")
            Me.Group2Value7.Attributes.Add("onfocus", "this.select();")
            Me.CheckBoxThree.Attributes.Add("onfocus", "this.select();")
            Me.CheckBoxFour.Attributes.Add("onfocus", "this.select();")
            Me.高齢身障.Attributes.Add("onfocus", "this.select();")
            Me.高齢身障名.Attributes.Add("onfocus", "this.select();")

            Me.Group3Value1.Attributes.Add("onfocus", "this.select();")
            Me.Group3Value2.Attributes.Add("onfocus", "this.select();")
            Me.Group3Value4.Attributes.Add("onfocus", "this.select();")
            Me.Group3Value5.Attributes.Add("onfocus", "this.select();")
            Me.Group3Value3.Attributes.Add("onfocus", "this.select();")
            Me.Group3Value6.Attributes.Add("onfocus", "this.select();")
            Me.Group3Value7.Attributes.Add("onfocus", "this.select();")
            Me.重度身障.Attributes.Add("onfocus", "this.select();")
            Me.重度身障名.Attributes.Add("onfocus", "this.select();")
            Me.CheckBoxFive.Attributes.Add("onfocus", "this.select();")
            Me.CheckBoxSix.Attributes.Add("onfocus", "this.select();")

            Me.Group4Value1.Attributes.Add("onfocus", "this.select();")
            Me.Group4Value2.Attributes.Add("onfocus", "this.select();")
            Me.Group4Value4.Attributes.Add("onfocus", "this.select();")
            Me.Group4Value5.Attributes.Add("onfocus", "this.select();")
            Me.Group4Value3.Attributes.Add("onfocus", "this.select();")
            Me.Group4Value6.Attributes.Add("onfocus", "this.select();")
            Me.Group4Value7.Attributes.Add("onfocus", "this.select();")
            Me.Group4Status1.Attributes.Add("onfocus", "this.select();")
            Me.Group4Status2.Attributes.Add("onfocus", "this.select();")
            Me.乳幼児.Attributes.Add("onfocus", "this.select();")
            Me.乳幼児名.Attributes.Add("onfocus", "this.select();")

            Me.Group5Value1.Attributes.Add("onfocus", "this.select();")
            Me.Group5Value2.Attributes.Add("onfocus", "this.select();")
            Me.Group5Value4.Attributes.Add("onfocus", "this.select();")
            Me.Group5Value5.Attributes.Add("onfocus", "this.select();")
            Me.Group5Value3.Attributes.Add("onfocus", "this.select();")
            Me.Group5Value6.Attributes.Add("onfocus", "this.select();")
            Me.Group5Value7.Attributes.Add("onfocus", "this.select();")
            Me.母子家庭.Attributes.Add("onfocus", "this.select();")
            Me.母子家庭名.Attributes.Add("onfocus", "this.select();")
            Me.Group5Status1.Attributes.Add("onfocus", "this.select();")
            Me.Group5Status2.Attributes.Add("onfocus", "this.select();")

            Me.Group6Value1.Attributes.Add("onfocus", "this.select();")
            Me.Group6Value2.Attributes.Add("onfocus", "this.select();")
            Me.Group6Value4.Attributes.Add("onfocus", "this.select();")
            Me.Group6Value5.Attributes.Add("onfocus", "this.select();")
            Me.Group6Value3.Attributes.Add("onfocus", "this.select();")
            Me.Group6Value6.Attributes.Add("onfocus", "this.select();")
            Me.Group6Value7.Attributes.Add("onfocus", "this.select();")
            Me.Group6Status1.Attributes.Add("onfocus", "this.select();")
            Me.Group6Status2.Attributes.Add("onfocus", "this.select();")
            Me.父子家庭.Attributes.Add("onfocus", "this.select();")
            Me.父子家庭名.Attributes.Add("onfocus", "this.select();")

            Me.Group7Value1.Attributes.Add("onfocus", "this.select();")
            Me.Group7Value2.Attributes.Add("onfocus", "this.select();")
            Me.Group7Value4.Attributes.Add("onfocus", "this.select();")
            Me.Group7Value5.Attributes.Add("onfocus", "this.select();")
            Me.Group7Value3.Attributes.Add("onfocus", "this.select();")
            Me.Group7Value6.Attributes.Add("onfocus", "this.select();")
            Me.Group7Value7.Attributes.Add("onfocus", "this.select();")
            Me.単独.Attributes.Add("onfocus", "this.select();")
            Me.単独名.Attributes.Add("onfocus", "this.select();")
            Me.Group7Status1.Attributes.Add("onfocus", "this.select();")
            Me.Group7Status2.Attributes.Add("onfocus", "this.select();")

            Me.Group8Value1.Attributes.Add("onfocus", "this.select();")
            Me.Group8Value2.Attributes.Add("onfocus", "this.select();")
            Me.Group8Value4.Attributes.Add("onfocus", "this.select();")
            Me.Group8Value5.Attributes.Add("onfocus", "this.select();")
            Me.Group8Value3.Attributes.Add("onfocus", "this.select();")
            Me.Group8Value6.Attributes.Add("onfocus", "this.select();")
            Me.Group8Value7.Attributes.Add("onfocus", "this.select();")
            Me.CheckLabel15.Attributes.Add("onfocus", "this.select();")
            Me.CheckLabel16.Attributes.Add("onfocus", "this.select();")
            Me.その他.Attributes.Add("onfocus", "this.select();")
            Me.その他名.Attributes.Add("onfocus", "this.select();")

            ' The AmountBox9x, 10x, 11x and 12x boxes follow the same seven-column layout as the
            ' GroupN ValueN boxes, and the last two digits of each name give the group and the
            ' column.
            Me.AmountBox91.Attributes.Add("onfocus", "this.select();")
            Me.AmountBox92.Attributes.Add("onfocus", "this.select();")
            Me.AmountBox94.Attributes.Add("onfocus", "this.select();")
            Me.AmountBox95.Attributes.Add("onfocus", "this.select();")
            Me.AmountBox93.Attributes.Add("onfocus", "this.select();")
            Me.AmountBox96.Attributes.Add("onfocus", "this.select();")
            Me.AmountBox97.Attributes.Add("onfocus", "this.select();")
            Me.OtherLabel1.Attributes.Add("onfocus", "this.select();")
            Me.OtherNameLabel1.Attributes.Add("onfocus", "this.select();")
            Me.CheckLabel17.Attributes.Add("onfocus", "this.select();")
            Me.CheckLabel18.Attributes.Add("onfocus", "this.select();")

            Me.AmountBox102.Attributes.Add("onfocus", "this.select();")
            Me.AmountBox104.Attributes.Add("onfocus", "this.select();")
            Me.AmountBox105.Attributes.Add("onfocus", "this.select();")
            Me.AmountBox103.Attributes.Add("onfocus", "this.select();")
            Me.AmountBox106.Attributes.Add("onfocus", "this.select();")
            Me.AmountBox107.Attributes.Add("onfocus", "this.select();")
            Me.AmountBox101.Attributes.Add("onfocus", "this.select();")
            Me.CheckLabel19.Attributes.Add("onfocus", "this.select();")
            Me.CheckLabel20.Attributes.Add("onfocus", "this.select();")
            Me.OtherLabel2.Attributes.Add("onfocus", "this.select();")
            Me.OtherNameLabel2.Attributes.Add("onfocus", "this.select();")

            Me.AmountBox111.Attributes.Add("onfocus", "this.select();")
            Me.AmountBox112.Attributes.Add("onfocus", "this.select();")
            Me.AmountBox114.Attributes.Add("onfocus", "this.select();")
            Me.AmountBox115.Attributes.Add("onfocus", "this.select();")
            Me.AmountBox113.Attributes.Add("onfocus", "this.select();")
            Me.AmountBox116.Attributes.Add("onfocus", "this.select();")
            Me.AmountBox117.Attributes.Add("onfocus", "this.select();")
            Me.CheckLabel21.Attributes.Add("onfocus", "this.select();")
            Me.CheckLabel22.Attributes.Add("onfocus", "this.select();")

            Me.AmountBox122.Attributes.Add("onfocus", "this.select();")
            Me.AmountBox124.Attributes.Add("onfocus", "this.select();")
            Me.AmountBox125.Attributes.Add("onfocus", "this.select();")
            Me.AmountBox123.Attributes.Add("onfocus", "this.select();")
            Me.AmountBox126.Attributes.Add("onfocus", "this.select();")
            Me.AmountBox127.Attributes.Add("onfocus", "this.select();")
            Me.AmountBox121.Attributes.Add("onfocus", "this.select();")
            Me.CheckLabel23.Attributes.Add("onfocus", "this.select();")
            Me.CheckLabel24.Attributes.Add("onfocus", "this.select();")

            Me.Group13Value1.Attributes.Add("onfocus", "this.select();")
            Me.Group13Value2.Attributes.Add("onfocus", "this.select();")
            Me.Group13Value4.Attributes.Add("onfocus", "this.select();")
            Me.Group13Value5.Attributes.Add("onfocus", "this.select();")
            Me.Group13Value3.Attributes.Add("onfocus", "this.select();")
            Me.Group13Value6.Attributes.Add("onfocus", "this.select();")
            Me.Group13Value7.Attributes.Add("onfocus", "this.select();")
            Me.Group13Status1.Attributes.Add("onfocus", "this.select();")
            Me.Group13Status2.Attributes.Add("onfocus", "this.select();")

            Me.Group14Value2.Attributes.Add("onfocus", "this.select();")
            Me.Group14Value4.Attributes.Add("onfocus", "this.select();")
            Me.Group14Value5.Attributes.Add("onfocus", "this.select();")
            Me.Group14Value3.Attributes.Add("onfocus", "this.select();")
            Me.Group14Value6.Attributes.Add("onfocus", "this.select();")
            Me.Group14Value7.Attributes.Add("onfocus", "this.select();")
            Me.Group14Value1.Attributes.Add("onfocus", "this.select();")
            Me.Group14Status1.Attributes.Add("onfocus", "this.select();")
            Me.Group14Status2.Attributes.Add("onfocus", "this.select();")

            Me.Group15Value1.Attributes.Add("onfocus", "this.select();")
            Me.Group15Value2.Attributes.Add("onfocus", "this.select();")
            Me.Group15Value4.Attributes.Add("onfocus", "this.select();")
            Me.Group15Value5.Attributes.Add("onfocus", "this.select();")
            Me.Group15Value3.Attributes.Add("onfocus", "this.select();")
            Me.Group15Value6.Attributes.Add("onfocus", "this.select();")
            Me.Group15Value7.Attributes.Add("onfocus", "this.select();")
            Me.Group15Status1.Attributes.Add("onfocus", "this.select();")
            Me.Group15Status2.Attributes.Add("onfocus", "this.select();")

            ' NENDO shows the full fiscal-year date even though it is hidden, while the visible 年月
            ' label below carries the era-style form built by GetWareki.
            NENDO.Text = fiscalYear.ToString("yyyy/MM/dd")
            ' The padded text, not the raw number, goes into the master-table filter, so
            ' prefecture 5 produces the condition "TCD = 05".
            PrefectureCode.Text = prefectureNumber.ToString("00")
            TNM.Text = _common.Refer("都道府県ﾏｽﾀ", "TNM", "TCD = " & PrefectureCode.Text, "")
            InsurerCode.Text = insurerNumber.ToString("000")
            ' The insurer name is looked up the same way, by its three-digit padded code. The next
            ' lines set the payment-decision month to two months before yearMonth: month 3 gives
            ' "1月支給決定", and month 2 wraps to "12月支給決定" of the previous year. The visible 年月 label
            ' combines the era fiscal year, the era year and month, and that text. The division
            ' label maps 0 to 5 to fixed headings and anything else to empty text.
            InsurerNameLabel.Text = _common.Refer("保険者マスタ", "HNM", "HCD = " & InsurerCode.Text, "")
            支給決定月.Text = yearMonth.AddMonths(-2).ToString("M月") & "支給決定"
            年月.Text = _common.GetWareki(fiscalYear.ToString("yyyyMMdd")) & "年度　：　" & _common.GetWareki(yearMonth.ToString("yyyyMMdd")) & "年 " & yearMonth.ToString("M月") & "（" & 支給決定月.Text & "）"
            区分.Text = If(_division = 0, "【全 体 分】", If(_division = 1, "【一 般 分】", If(_division = 2, "【７０歳以上一般分】", If(_division = 3, "【７０歳以上現役並み所得者分】", If(_division = 4, "【未就学児分】", If(_division = 5, "【前期高齢者分】", ""))))))

            ' Each division from 0 to 5 except 1 gets a notice that cites its own breakdown of the
            ' monthly report. Division 1 gets an empty notice. Any other value clears both the
            ' heading and the notice; the heading is already empty from the If chain above, so
            ' that clearing matches it.
            Select Case _division
                Case 0
                    注意.Text = "注意：" & 区分.Text & "の支払義務額の合計が月報Ｃ表（２）の「２．高額療養費の状況」における「総数（または再掲）・高額療養費」の「合計」欄の額と一致していることを確認すること！"
                Case 1
                    注意.Text = ""
                Case 2
                    注意.Text = "注意：" & 区分.Text & "の支払義務額の合計が月報Ｃ表（２）の「２．高額療養費の状況」における「総数（または再掲　７０歳以上一般分）・高額療養費」の「合計」欄の額と一致していることを確認すること！"
                Case 3
                    注意.Text = "注意：" & 区分.Text & "の支払義務額の合計が月報Ｃ表（２）の「２．高額療養費の状況」における「総数（または再掲　７０歳以上現役並み所得者分）・高額療養費」の「合計」欄の額と一致していることを確認すること！"
                Case 4
                    注意.Text = "注意：" & 区分.Text & "の支払義務額の合計が月報Ｃ表（２）の「２．高額療養費の状況」における「総数（または再掲　未就学児分）・高額療養費」の「合計」欄の額と一致していることを確認すること！"
                Case 5
                    注意.Text = "注意：" & 区分.Text & "の支払義務額の合計が月報Ｃ表（２）の「２．高額療養費の状況」における「総数（または再掲　前期高齢者分）・高額療養費」の「合計」欄の額と一致していることを確認すること！"
                Case Else
                    区分.Text = ""
                    注意.Text = ""
            End Select

            高齢身障.Text = _common.Refer2("地単事業設定", "CD", "NO=1 and TCD=" & prefectureNumber & " and HCD=" & insurerNumber & " and NENDO='" & fiscalYear & "'", "").ToString("#")
            重度身障.Text = _common.Refer2("地単事業設定", "CD", "NO=2 and TCD=" & prefectureNumber & " and HCD=" & insurerNumber & " and NENDO='" & fiscalYear & "'", "").ToString("#")
            乳幼児.Text = _common.Refer2("地単事業設定", "CD", "NO=3 and TCD=" & prefectureNumber & " and HCD=" & insurerNumber & " and NENDO='" & fiscalYear & "'", "").ToString("#")
            母子家庭.Text = _common.Refer2("地単事業設定", "CD", "NO=4 and TCD=" & prefectureNumber & " and HCD=" & insurerNumber & " and NENDO='" & fiscalYear & "'", "").ToString("#")
            父子家庭.Text = _common.Refer2("地単事業設定", "CD", "NO=5 and TCD=" & prefectureNumber & " and HCD=" & insurerNumber & " and NENDO='" & fiscalYear & "'", "").ToString("#")
            単独.Text = _common.Refer2("地単事業設定", "CD", "NO=6 and TCD=" & prefectureNumber & " and HCD=" & insurerNumber & " and NENDO='" & fiscalYear & "'", "").ToString("#")
            その他.Text = _common.Refer2("地単事業設定", "CD", "NO=7 and TCD=" & prefectureNumber & " and HCD=" & insurerNumber & " and NENDO='" & fiscalYear & "'", "").ToString("#")
            ' The rows of 地単事業設定 are selected by NO from 1 to 9, together with prefecture, insurer
            ' and fiscal year; the NO=8 and NO=9 codes fill OtherLabel1 and OtherLabel2. The "#"
            ' format writes a numeric zero as empty text, so if Refer2 yields 0 for a row, its
            ' code box stays blank instead of showing "0".
            OtherLabel1.Text = _common.Refer2("地単事業設定", "CD", "NO=8 and TCD=" & prefectureNumber & " and HCD=" & insurerNumber & " and NENDO='" & fiscalYear & "'", "").ToString("#")
            OtherLabel2.Text = _common.Refer2("地単事業設定", "CD", "NO=9 and TCD=" & prefectureNumber & " and HCD=" & insurerNumber & " and NENDO='" & fiscalYear & "'", "").ToString("#")
            高齢身障名.Text = _common.Refer("地単事業設定", "事業名", "NO=1 and TCD=" & prefectureNumber & " and HCD=" & insurerNumber & " and NENDO='" & fiscalYear & "'", "")
            重度身障名.Text = _common.Refer("地単事業設定", "事業名", "NO=2 and TCD=" & prefectureNumber & " and HCD=" & insurerNumber & " and NENDO='" & fiscalYear & "'", "")
            乳幼児名.Text = _common.Refer("地単事業設定", "事業名", "NO=3 and TCD=" & prefectureNumber & " and HCD=" & insurerNumber & " and NENDO='" & fiscalYear & "'", "")
            母子家庭名.Text = _common.Refer("地単事業設定", "事業名", "NO=4 and TCD=" & prefectureNumber & " and HCD=" & insurerNumber & " and NENDO='" & fiscalYear & "'", "")
            父子家庭名.Text = _common.Refer("地単事業設定", "事業名", "NO=5 and TCD=" & prefectureNumber & " and HCD=" & insurerNumber & " and NENDO='" & fiscalYear & "'", "")
            単独名.Text = _common.Refer("地単事業設定", "事業名", "NO=6 and TCD=" & prefectureNumber & " and HCD=" & insurerNumber & " and NENDO='" & fiscalYear & "'", "")
            その他名.Text = _common.Refer("地単事業設定", "事業名", "NO=7 and TCD=" & prefectureNumber & " and HCD=" & insurerNumber & " and NENDO='" & fiscalYear & "'", "")
            ' The name lookups use the same NO keys as the code lookups above, so each code box
            ' and its name box describe the same row: NO=8 pairs OtherLabel1 with OtherNameLabel1,
            ' and NO=9 pairs OtherLabel2 with OtherNameLabel2.
            OtherNameLabel1.Text = _common.Refer("地単事業設定", "事業名", "NO=8 and TCD=" & prefectureNumber & " and HCD=" & insurerNumber & " and NENDO='" & fiscalYear & "'", "")
            OtherNameLabel2.Text = _common.Refer("地単事業設定", "事業名", "NO=9 and TCD=" & prefectureNumber & " and HCD=" & insurerNumber & " and NENDO='" & fiscalYear & "'", "")

            ' For the whole-population division (0), columns 2 to 7 of groups 2 to 10 and 12 to 14
            ' become read-only and shaded. Group 1 and group 11 are not touched here and stay as
            ' set earlier, while Group15 is handled by the next block, which division 0 also
            ' enters.
            If _division = 0 Then
                Group2Value2.ReadOnly = True
                ' Locked boxes get the 0xFFFFC0 background, which sets them apart from the
                ' 0xFFFFFF background used below when boxes are reopened for editing.
                Group2Value2.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Group2Value3.ReadOnly = True
                Group2Value3.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Group2Value4.ReadOnly = True
                Group2Value4.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Group2Value5.ReadOnly = True
                Group2Value5.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Group2Value6.ReadOnly = True
                Group2Value6.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Group2Value7.ReadOnly = True
                Group2Value7.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Group3Value2.ReadOnly = True
                Group3Value2.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Group3Value3.ReadOnly = True
                Group3Value3.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Group3Value4.ReadOnly = True
                Group3Value4.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Group3Value5.ReadOnly = True
                Group3Value5.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Group3Value6.ReadOnly = True
                Group3Value6.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Group3Value7.ReadOnly = True
                Group3Value7.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Group4Value2.ReadOnly = True
                Group4Value2.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Group4Value3.ReadOnly = True
                Group4Value3.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Group4Value4.ReadOnly = True
                Group4Value4.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Group4Value5.ReadOnly = True
                Group4Value5.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Group4Value6.ReadOnly = True
                Group4Value6.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Group4Value7.ReadOnly = True
                Group4Value7.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Group5Value2.ReadOnly = True
                Group5Value2.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Group5Value3.ReadOnly = True
                Group5Value3.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Group5Value4.ReadOnly = True
                Group5Value4.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Group5Value5.ReadOnly = True
                Group5Value5.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Group5Value6.ReadOnly = True
                Group5Value6.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Group5Value7.ReadOnly = True
                Group5Value7.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Group6Value2.ReadOnly = True
                Group6Value2.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Group6Value3.ReadOnly = True
                Group6Value3.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Group6Value4.ReadOnly = True
                Group6Value4.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Group6Value5.ReadOnly = True
                Group6Value5.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Group6Value6.ReadOnly = True
                Group6Value6.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Group6Value7.ReadOnly = True
                Group6Value7.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Group7Value2.ReadOnly = True
                Group7Value2.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Group7Value3.ReadOnly = True
                Group7Value3.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Group7Value4.ReadOnly = True
                Group7Value4.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Group7Value5.ReadOnly = True
                Group7Value5.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Group7Value6.ReadOnly = True
                Group7Value6.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Group7Value7.ReadOnly = True
                Group7Value7.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Group8Value2.ReadOnly = True
                Group8Value2.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Group8Value3.ReadOnly = True
                Group8Value3.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Group8Value4.ReadOnly = True
                Group8Value4.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Group8Value5.ReadOnly = True
                Group8Value5.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Group8Value6.ReadOnly = True
                Group8Value6.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Group8Value7.ReadOnly = True
                Group8Value7.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                ' The same lock covers AmountBox92 to 97, 102 to 107 and 122 to 127. AmountBox112
                ' to 117 are left out of this block because they were already locked in the
                ' first-request setup.
                AmountBox92.ReadOnly = True
                AmountBox92.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                AmountBox93.ReadOnly = True
                AmountBox93.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                AmountBox94.ReadOnly = True
                AmountBox94.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                AmountBox95.ReadOnly = True
                AmountBox95.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                AmountBox96.ReadOnly = True
                AmountBox96.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                AmountBox97.ReadOnly = True
                AmountBox97.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                AmountBox102.ReadOnly = True
                AmountBox102.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                AmountBox103.ReadOnly = True
                AmountBox103.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                AmountBox104.ReadOnly = True
                AmountBox104.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                AmountBox105.ReadOnly = True
                AmountBox105.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                AmountBox106.ReadOnly = True
                AmountBox106.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                AmountBox107.ReadOnly = True
                AmountBox107.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                AmountBox122.ReadOnly = True
                AmountBox122.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                AmountBox123.ReadOnly = True
                AmountBox123.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                AmountBox124.ReadOnly = True
                AmountBox124.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                AmountBox125.ReadOnly = True
                AmountBox125.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                AmountBox126.ReadOnly = True
                AmountBox126.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                AmountBox127.ReadOnly = True
                AmountBox127.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Group13Value2.ReadOnly = True
                Group13Value2.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Group13Value3.ReadOnly = True
                Group13Value3.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Group13Value4.ReadOnly = True
                Group13Value4.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Group13Value5.ReadOnly = True
                Group13Value5.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Group13Value6.ReadOnly = True
                Group13Value6.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Group13Value7.ReadOnly = True
                Group13Value7.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Group14Value2.ReadOnly = True
                Group14Value2.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Group14Value3.ReadOnly = True
                Group14Value3.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Group14Value4.ReadOnly = True
                Group14Value4.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Group14Value5.ReadOnly = True
                Group14Value5.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Group14Value6.ReadOnly = True
                Group14Value6.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Group14Value7.ReadOnly = True
                Group14Value7.BackColor = ColorTranslator.FromHtml("0xFFFFC0")

            End If

            ' For every division except 1, Group15 columns 2 to 7 are unlocked and given the
            ' 0xFFFFFF background. Group15Value1 stays read-only, and with division 1 all seven
            ' Group15 columns remain read-only from the earlier setup.
            If _division <> 1 Then
                Group15Value2.ReadOnly = False
                Group15Value2.BackColor = ColorTranslator.FromHtml("0xFFFFFF")
                Group15Value3.ReadOnly = False
                Group15Value3.BackColor = ColorTranslator.FromHtml("0xFFFFFF")
                Group15Value4.ReadOnly = False
                Group15Value4.BackColor = ColorTranslator.FromHtml("0xFFFFFF")
                Group15Value5.ReadOnly = False
                Group15Value5.BackColor = ColorTranslator.FromHtml("0xFFFFFF")
                Group15Value6.ReadOnly = False
                Group15Value6.BackColor = ColorTranslator.FromHtml("0xFFFFFF")
                Group15Value7.ReadOnly = False
                Group15Value7.BackColor = ColorTranslator.FromHtml("0xFFFFFF")
            End If

            ' Data_Set is called only on the first request and only after the labels, the lookup
            ' codes and names, and the read-only states for the current division are all in place.
            Call Data_Set()

            ' Searches the page's top-level controls and their direct children, not deeper levels,
            ' for a text box to receive initial focus. Because the loop variables are typed as
            ' Object, the Visible, ReadOnly and Focus calls are resolved at run time.
            For Each ctlPage As Object In Page.Controls
                For Each ctl As Object In ctlPage.Controls
                    ' The exact type-name comparison admits only plain TextBox controls, not
                    ' subclasses. That guarantees the late-bound ReadOnly property exists before
                    ' it is read on the next line.
                    If ctl.GetType().ToString() = "System.Web.UI.WebControls.TextBox" Then
                        ' With the non-short-circuit And both properties are read, which is
                        ' harmless here because every control reaching this line is a TextBox; a
                        ' visible box made read-only above is skipped, so focus never lands on a
                        ' locked column.
                        If ctl.Visible = True And ctl.ReadOnly = False Then
                            ctl.Focus()
                            Exit For
                        End If
                    End If
                Next
            Next
        End If
    End Sub
End Class
