' Prepares a data-entry page on every request. It reads the session parameter object, or sends the
' user to the login page when that object is absent. It then copies the prefecture, insurer, date,
' division and category values into page fields and builds a fixed-width key from them. On the
' first request only, it sets which inputs are read-only, makes each input select its contents on
' focus, and fills code, name and caption fields from lookups through _common, mirroring the first
' block's codes and names into the _N fields. When the output category is 3 or the division is 0,
' every input becomes display-only. Data_Set then runs, and focus goes to the first editable text
' box found two levels below the page.
Imports System.Drawing

Partial Public Class 退職振替画
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Handles every request. The session check, field copies, key and UpdChk read above the
    ''' IsPostBack test run on postbacks too, so page fields are refreshed each time. The control
    ''' setup inside the test runs only when the page is first displayed.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        'セッションタイムアウトの確認
        If Session("Param") Is Nothing Then
            ' Response.Redirect with only a URL ends the current response. For a timed-out
            ' session, the copies below therefore never run against a missing parameter object.
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            ' Every value the page works with comes from this session object, so it must already
            ' be stored in Session("Param") before the page is requested.
            _paramStruct = Session("Param")
        End If

        ' These copies happen on each request, including postbacks, so any change to the session
        ' object between requests is picked up here and not by the first-load block alone.
        guserid = _paramStruct.guserid
        prefectureNumber = _paramStruct.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
        hokenshaNumber = _paramStruct.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
        ' yearMonth and fiscalYear are used as dates: they are formatted with yyyyMM and yyyy
        ' patterns and shifted with AddYears further down.
        yearMonth = _paramStruct.gﾈﾝｹﾞﾂ
        fiscalYear = _paramStruct.gﾈﾝﾄﾞ
        ' _division feeds the key as two digits, picks the 区分 caption for values 0 to 5, and at 0
        ' switches the page to display-only.
        _division = _paramStruct.gdiv
        gmenu = _paramStruct.gmenu
        ' Only _categoryCode1 is read in this handler. It chooses the 出力区分 caption for values 1 to
        ' 3 and makes the page display-only at 3. The other category and sub-category codes are
        ' only stored.
        _categoryCode1 = _paramStruct.gikbn1
        _categoryCode2 = _paramStruct.gikbn2
        _categoryCode3 = _paramStruct.gikbn3
        _subCategoryCode1 = _paramStruct.gskbn1
        _subCategoryCode2 = _paramStruct.gskbn2
        _subCategoryCode3 = _paramStruct.gskbn3

        'キーの設定
        _checkKey = fiscalYear.ToString("yyyy") & yearMonth.ToString("yyyyMM") & prefectureNumber.ToString("d2") & hokenshaNumber.ToString("d3") & _division.ToString("d2")

        'アップされている場合
        If Session("UpdChk") IsNot Nothing Then _updateCheckFlags = Session("UpdChk")

        ' Above, _checkKey joins yyyy of fiscalYear, yyyyMM of yearMonth, the prefecture as d2,
        ' the insurer as d3 and the division as d2. That gives 17 characters while each number
        ' fits its width; for example, prefecture 5, insurer 12 and division 1 append "05", "012"
        ' and "01" after the ten date digits, and a wider number lengthens the key.
        ' _updateCheckFlags is replaced from Session("UpdChk") only when that entry exists.
        ' Everything inside this If runs on the first request only; settings made here carry over
        ' to postbacks through view state.
        If IsPostBack = False Then

            戻るボタン.OnClientClick = "return confirm('データの登録がされていません。よろしいですか？');"
            ' These three controls are hidden but still filled below. The 診療月1 and 診療月2 texts are
            ' reused to build the visible 年 caption, so hiding them does not remove their values.
            NENDO.Visible = False
            診療月1.Visible = False
            診療月2.Visible = False

            ' Column-4 inputs and every field of the Extra, Group4 and Group6 rows are read-only
            ' in every mode. The display-only branch further down adds the remaining inputs and a
            ' background color.
            Row1Input4.ReadOnly = True
            ElderlyInput4.ReadOnly = True
            Section3Field4.ReadOnly = True
            InfantInput42.ReadOnly = True
            MotherInput4.ReadOnly = True
            Section6Field4.ReadOnly = True
            OtherInput4.ReadOnly = True
            Other1Input4.ReadOnly = True
            Other2Input4.ReadOnly = True
            GeneralInput4.ReadOnly = True
            ExtraInput1.ReadOnly = True
            ExtraInput2.ReadOnly = True
            ExtraInput3.ReadOnly = True
            ExtraInput4.ReadOnly = True
            ExtraInput5.ReadOnly = True
            LastInput4.ReadOnly = True
            ElderlyDisabilityInput4.ReadOnly = True
            Section14Field4.ReadOnly = True
            InfantInput4.ReadOnly = True
            MotherHouseholdInput4.ReadOnly = True
            FatherHouseholdInput4.ReadOnly = True
            Section18Field4.ReadOnly = True
            Group1Input4.ReadOnly = True
            Group2Input4.ReadOnly = True
            Group3Input4.ReadOnly = True
            Group4Input1.ReadOnly = True
            Group4Input2.ReadOnly = True
            Group4Input3.ReadOnly = True
            Group4Input4.ReadOnly = True
            Group4Input5.ReadOnly = True
            Group5Input4.ReadOnly = True
            Group6Input1.ReadOnly = True
            Group6Input2.ReadOnly = True
            Group6Input3.ReadOnly = True
            Group6Input4.ReadOnly = True
            Group6Input5.ReadOnly = True
            Section25Field4.ReadOnly = True
            Section26Field4.ReadOnly = True

            ' Each input, including read-only ones and the code and name fields, selects its whole
            ' content when focused, so typing replaces the old value and read-only text is easy to
            ' copy. The attribute is added once and kept in view state.
            Row1Input1.Attributes.Add("onfocus", "this.select();")
            Row1Input2.Attributes.Add("onfocus", "this.select();")
            Row1Input3.Attributes.Add("onfocus", "this.select();")
            Row1Input4.Attributes.Add("onfocus", "this.select();")
            Row1Input5.Attributes.Add("onfocus", "this.select();")
            高齢身障.Attributes.Add("onfocus", "this.select();")
            高齢身障名.Attributes.Add("onfocus", "this.select();")
            ElderlyInput1.Attributes.Add("onfocus", "this.select();")
            ElderlyInput2.Attributes.Add("onfocus", "this.select();")
            ElderlyInput3.Attributes.Add("onfocus", "this.select();")
            ElderlyInput4.Attributes.Add("onfocus", "this.select();")
            ElderlyInput5.Attributes.Add("onfocus", "this.select();")
            重度身障.Attributes.Add("onfocus", "this.select();")
            重度身障名.Attributes.Add("onfocus", "this.select();")
            Section3Field1.Attributes.Add("onfocus", "this.select();")
            Section3Field2.Attributes.Add("onfocus", "this.select();")
            Section3Field3.Attributes.Add("onfocus", "this.select();")
            Section3Field4.Attributes.Add("onfocus", "this.select();")
            Section3Field5.Attributes.Add("onfocus", "this.select();")
            乳幼児.Attributes.Add("onfocus", "this.select();")
            乳幼児名.Attributes.Add("onfocus", "this.select();")
            InfantInput12.Attributes.Add("onfocus", "this.select();")
            InfantInput22.Attributes.Add("onfocus", "this.select();")
            InfantInput32.Attributes.Add("onfocus", "this.select();")
            InfantInput42.Attributes.Add("onfocus", "this.select();")
            InfantInput52.Attributes.Add("onfocus", "this.select();")
            母子家庭.Attributes.Add("onfocus", "this.select();")
            母子家庭名.Attributes.Add("onfocus", "this.select();")
            MotherInput1.Attributes.Add("onfocus", "this.select();")
            MotherInput2.Attributes.Add("onfocus", "this.select();")
            MotherInput3.Attributes.Add("onfocus", "this.select();")
            MotherInput4.Attributes.Add("onfocus", "this.select();")
            MotherInput5.Attributes.Add("onfocus", "this.select();")
            父子家庭.Attributes.Add("onfocus", "this.select();")
            父子家庭名.Attributes.Add("onfocus", "this.select();")
            Section6Field1.Attributes.Add("onfocus", "this.select();")
            Section6Field2.Attributes.Add("onfocus", "this.select();")
            Section6Field3.Attributes.Add("onfocus", "this.select();")
            Section6Field4.Attributes.Add("onfocus", "this.select();")
            Section6Field5.Attributes.Add("onfocus", "this.select();")
            単独.Attributes.Add("onfocus", "this.select();")
            単独名.Attributes.Add("onfocus", "this.select();")
            OtherInput1.Attributes.Add("onfocus", "this.select();")
            OtherInput2.Attributes.Add("onfocus", "this.select();")
            OtherInput3.Attributes.Add("onfocus", "this.select();")
            OtherInput4.Attributes.Add("onfocus", "this.select();")
            OtherInput5.Attributes.Add("onfocus", "this.select();")
            その他.Attributes.Add("onfocus", "this.select();")
            その他名.Attributes.Add("onfocus", "this.select();")
            Other1Input1.Attributes.Add("onfocus", "this.select();")
            Other1Input2.Attributes.Add("onfocus", "this.select();")
            Other1Input3.Attributes.Add("onfocus", "this.select();")
            Other1Input4.Attributes.Add("onfocus", "this.select();")
            Other1Input5.Attributes.Add("onfocus", "this.select();")
            ' Other1Label and Other1NameLabel are text inputs despite their names. They receive
            ' the slot 8 code and name below and are later copied into Group1OtherNumber and
            ' Group1OtherName.
            Other1Label.Attributes.Add("onfocus", "this.select();")
            Other1NameLabel.Attributes.Add("onfocus", "this.select();")
            Other2Input1.Attributes.Add("onfocus", "this.select();")
            Other2Input2.Attributes.Add("onfocus", "this.select();")
            Other2Input3.Attributes.Add("onfocus", "this.select();")
            Other2Input4.Attributes.Add("onfocus", "this.select();")
            Other2Input5.Attributes.Add("onfocus", "this.select();")
            ' Other2Label and Other2NameLabel hold slot 9 the same way and feed Group2OtherNumber
            ' and Group2OtherName.
            Other2Label.Attributes.Add("onfocus", "this.select();")
            Other2NameLabel.Attributes.Add("onfocus", "this.select();")
            GeneralInput1.Attributes.Add("onfocus", "this.select();")
            GeneralInput2.Attributes.Add("onfocus", "this.select();")
            GeneralInput3.Attributes.Add("onfocus", "this.select();")
            GeneralInput4.Attributes.Add("onfocus", "this.select();")
            GeneralInput5.Attributes.Add("onfocus", "this.select();")
            一般.Attributes.Add("onfocus", "this.select();")
            一般名.Attributes.Add("onfocus", "this.select();")
            ' The Extra row is fully read-only from the earlier block, so the select-on-focus
            ' attribute only eases selecting its text.
            ExtraInput1.Attributes.Add("onfocus", "this.select();")
            ExtraInput2.Attributes.Add("onfocus", "this.select();")
            ExtraInput3.Attributes.Add("onfocus", "this.select();")
            ExtraInput4.Attributes.Add("onfocus", "this.select();")
            ExtraInput5.Attributes.Add("onfocus", "this.select();")
            LastInput1.Attributes.Add("onfocus", "this.select();")
            LastInput2.Attributes.Add("onfocus", "this.select();")
            LastInput3.Attributes.Add("onfocus", "this.select();")
            LastInput4.Attributes.Add("onfocus", "this.select();")
            LastInput5.Attributes.Add("onfocus", "this.select();")
            高齢身障_N.Attributes.Add("onfocus", "this.select();")
            高齢身障名_N.Attributes.Add("onfocus", "this.select();")
            ' From here the second half of the form repeats the first: each row is preceded by an
            ' _N code and name pair that mirrors a first-half pair.
            ElderlyDisabilityInput1.Attributes.Add("onfocus", "this.select();")
            ElderlyDisabilityInput2.Attributes.Add("onfocus", "this.select();")
            ElderlyDisabilityInput3.Attributes.Add("onfocus", "this.select();")
            ElderlyDisabilityInput4.Attributes.Add("onfocus", "this.select();")
            ElderlyDisabilityInput5.Attributes.Add("onfocus", "this.select();")
            重度身障_N.Attributes.Add("onfocus", "this.select();")
            重度身障名_N.Attributes.Add("onfocus", "this.select();")
            Section14Field1.Attributes.Add("onfocus", "this.select();")
            Section14Field2.Attributes.Add("onfocus", "this.select();")
            Section14Field3.Attributes.Add("onfocus", "this.select();")
            Section14Field4.Attributes.Add("onfocus", "this.select();")
            Section14Field5.Attributes.Add("onfocus", "this.select();")
            乳幼児_N.Attributes.Add("onfocus", "this.select();")
            乳幼児名_N.Attributes.Add("onfocus", "this.select();")
            InfantInput1.Attributes.Add("onfocus", "this.select();")
            InfantInput2.Attributes.Add("onfocus", "this.select();")
            InfantInput3.Attributes.Add("onfocus", "this.select();")
            InfantInput4.Attributes.Add("onfocus", "this.select();")
            InfantInput5.Attributes.Add("onfocus", "this.select();")
            母子家庭_N.Attributes.Add("onfocus", "this.select();")
            母子家庭名_N.Attributes.Add("onfocus", "this.select();")
            MotherHouseholdInput1.Attributes.Add("onfocus", "this.select();")
            MotherHouseholdInput2.Attributes.Add("onfocus", "this.select();")
            MotherHouseholdInput3.Attributes.Add("onfocus", "this.select();")
            MotherHouseholdInput4.Attributes.Add("onfocus", "this.select();")
            MotherHouseholdInput5.Attributes.Add("onfocus", "this.select();")
            父子家庭_N.Attributes.Add("onfocus", "this.select();")
            父子家庭名_N.Attributes.Add("onfocus", "this.select();")
            FatherHouseholdInput1.Attributes.Add("onfocus", "this.select();")
            FatherHouseholdInput2.Attributes.Add("onfocus", "this.select();")
            FatherHouseholdInput3.Attributes.Add("onfocus", "this.select();")
            FatherHouseholdInput4.Attributes.Add("onfocus", "this.select();")
            FatherHouseholdInput5.Attributes.Add("onfocus", "this.select();")
            単独_N.Attributes.Add("onfocus", "this.select();")
            単独名_N.Attributes.Add("onfocus", "this.select();")
            Section18Field1.Attributes.Add("onfocus", "this.select();")
            Section18Field2.Attributes.Add("onfocus", "this.select();")
            Section18Field3.Attributes.Add("onfocus", "this.select();")
            Section18Field4.Attributes.Add("onfocus", "this.select();")
            Section18Field5.Attributes.Add("onfocus", "this.select();")
            その他_N.Attributes.Add("onfocus", "this.select();")
            その他名_N.Attributes.Add("onfocus", "this.select();")
            Group1Input1.Attributes.Add("onfocus", "this.select();")
            Group1Input2.Attributes.Add("onfocus", "this.select();")
            Group1Input3.Attributes.Add("onfocus", "this.select();")
            Group1Input4.Attributes.Add("onfocus", "this.select();")
            Group1Input5.Attributes.Add("onfocus", "this.select();")
            ' Group1OtherNumber and Group1OtherName play the role of an _N pair for slot 8, and
            ' Group2OtherNumber and Group2OtherName do so for slot 9.
            Group1OtherNumber.Attributes.Add("onfocus", "this.select();")
            Group1OtherName.Attributes.Add("onfocus", "this.select();")
            Group2Input1.Attributes.Add("onfocus", "this.select();")
            Group2Input2.Attributes.Add("onfocus", "this.select();")
            Group2Input3.Attributes.Add("onfocus", "this.select();")
            Group2Input4.Attributes.Add("onfocus", "this.select();")
            Group2Input5.Attributes.Add("onfocus", "this.select();")
            Group2OtherNumber.Attributes.Add("onfocus", "this.select();")
            Group2OtherName.Attributes.Add("onfocus", "this.select();")
            Group3Input1.Attributes.Add("onfocus", "this.select();")
            Group3Input2.Attributes.Add("onfocus", "this.select();")
            Group3Input3.Attributes.Add("onfocus", "this.select();")
            Group3Input4.Attributes.Add("onfocus", "this.select();")
            Group3Input5.Attributes.Add("onfocus", "this.select();")
            一般_N.Attributes.Add("onfocus", "this.select();")
            一般名_N.Attributes.Add("onfocus", "this.select();")
            Group4Input1.Attributes.Add("onfocus", "this.select();")
            Group4Input2.Attributes.Add("onfocus", "this.select();")
            Group4Input3.Attributes.Add("onfocus", "this.select();")
            Group4Input4.Attributes.Add("onfocus", "this.select();")
            Group4Input5.Attributes.Add("onfocus", "this.select();")
            Group5Input1.Attributes.Add("onfocus", "this.select();")
            Group5Input2.Attributes.Add("onfocus", "this.select();")
            Group5Input3.Attributes.Add("onfocus", "this.select();")
            Group5Input4.Attributes.Add("onfocus", "this.select();")
            Group5Input5.Attributes.Add("onfocus", "this.select();")
            Group6Input1.Attributes.Add("onfocus", "this.select();")
            Group6Input2.Attributes.Add("onfocus", "this.select();")
            Group6Input3.Attributes.Add("onfocus", "this.select();")
            Group6Input4.Attributes.Add("onfocus", "this.select();")
            Group6Input5.Attributes.Add("onfocus", "this.select();")
            ' FooterInput and Section25Field2 to Field5 get the same treatment as the other
            ' inputs; Section25 has no Field1 among these controls.
            FooterInput.Attributes.Add("onfocus", "this.select();")
            Section25Field2.Attributes.Add("onfocus", "this.select();")
            Section25Field3.Attributes.Add("onfocus", "this.select();")
            Section25Field4.Attributes.Add("onfocus", "this.select();")
            Section25Field5.Attributes.Add("onfocus", "this.select();")
            Section26Field1.Attributes.Add("onfocus", "this.select();")
            Section26Field2.Attributes.Add("onfocus", "this.select();")
            Section26Field3.Attributes.Add("onfocus", "this.select();")
            Section26Field4.Attributes.Add("onfocus", "this.select();")
            Section26Field5.Attributes.Add("onfocus", "this.select();")

            ' NENDO keeps the fiscal year as a yyyy/MM/dd string even though the control is
            ' hidden.
            NENDO.Text = fiscalYear.ToString("yyyy/MM/dd")
            ' The "00" format pads the prefecture, so 5 becomes "05". The name lookup's condition
            ' is built from this label text, so it reads "TCD = 05".
            TodofukenCodeLabel.Text = prefectureNumber.ToString("00")
            TransferNameLabel.Text = _common.Refer("都道府県ﾏｽﾀ", "TNM", "TCD = " & TodofukenCodeLabel.Text, "")
            ' The "000" format pads the insurer the same way, so 12 becomes "012".
            HokenshaCodeLabel.Text = hokenshaNumber.ToString("000")
            ' The insurer name is looked up from 保険者マスタ with the padded code in the condition. The
            ' statements that follow build captions. The heading wraps the text returned by
            ' _common.GetWareki for the fiscal year. 診療月1 uses December of the year before the
            ' fiscal year and 診療月2 uses February of the fiscal year; in formats like "yyyy1201"
            ' only yyyy is replaced and the other digits are copied as they stand. 年 joins the
            ' two. 出力区分 maps _categoryCode1 values 1 to 3 and 区分 maps _division values 0 to 5 to
            ' fixed captions; any other value leaves the caption empty.
            HolderNameLabel.Text = _common.Refer("保険者マスタ", "HNM", "HCD = " & HokenshaCodeLabel.Text, "")
            見出し.Text = "退　職　被　保　険　者　振　替　整　理　簿　　（" & _common.GetWareki(fiscalYear.ToString("yyyyMMdd")) & "年度）"
            診療月1.Text = _common.GetWareki(fiscalYear.AddYears(-1).ToString("yyyy1201")) & "年12月"
            診療月2.Text = _common.GetWareki(fiscalYear.ToString("yyyy0201")) & "年2月"
            年.Text = "（振替整理簿に記載された " & 診療月1.Text & _
                " ～ " & 診療月2.Text & " 診療分にかかる分）"
            出力区分.Text = If(_categoryCode1 = 1, "１．退　職　振　替　分", If(_categoryCode1 = 2, "２．徴　収　金　等",
                If(_categoryCode1 = 3, "３．退職振替分－徴収金等", "")))
            区分.Text = If(_division = 0, "【全 体 分】", If(_division = 1, "【一 般 分】",
                               If(_division = 2, "【７０歳以上一般分】",
                               If(_division = 3, "【７０歳以上現役並み所得者分】",
                               If(_division = 4, "【未就学児分】", If(_division = 5, "【前期高齢者分】", ""))))))

            高齢身障.Text = _common.Refer2("地単事業設定", "CD", "NO=1 and TCD=" & prefectureNumber & " and HCD=" & hokenshaNumber & " and NENDO='" & fiscalYear & "'", "").ToString("#")
            重度身障.Text = _common.Refer2("地単事業設定", "CD", "NO=2 and TCD=" & prefectureNumber & " and HCD=" & hokenshaNumber & " and NENDO='" & fiscalYear & "'", "").ToString("#")
            乳幼児.Text = _common.Refer2("地単事業設定", "CD", "NO=3 and TCD=" & prefectureNumber & " and HCD=" & hokenshaNumber & " and NENDO='" & fiscalYear & "'", "").ToString("#")
            母子家庭.Text = _common.Refer2("地単事業設定", "CD", "NO=4 and TCD=" & prefectureNumber & " and HCD=" & hokenshaNumber & " and NENDO='" & fiscalYear & "'", "").ToString("#")
            父子家庭.Text = _common.Refer2("地単事業設定", "CD", "NO=5 and TCD=" & prefectureNumber & " and HCD=" & hokenshaNumber & " and NENDO='" & fiscalYear & "'", "").ToString("#")
            単独.Text = _common.Refer2("地単事業設定", "CD", "NO=6 and TCD=" & prefectureNumber & " and HCD=" & hokenshaNumber & " and NENDO='" & fiscalYear & "'", "").ToString("#")
            その他.Text = _common.Refer2("地単事業設定", "CD", "NO=7 and TCD=" & prefectureNumber & " and HCD=" & hokenshaNumber & " and NENDO='" & fiscalYear & "'", "").ToString("#")
            ' Slots NO=1 to NO=9 of 地単事業設定, matched on prefecture, insurer and fiscal year, each
            ' fill one code field; this line is slot 8. 一般 is not looked up but set to 25, which
            ' becomes the text "25" through implicit conversion. For a numeric result, the "#"
            ' format prints nothing for zero, so a slot whose code is 0 shows an empty field and a
            ' code of 7 shows "7". fiscalYear enters the quoted NENDO condition through the
            ' default Date-to-String conversion, not through a yyyy pattern.
            Other1Label.Text = _common.Refer2("地単事業設定", "CD", "NO=8 and TCD=" & prefectureNumber & " and HCD=" & hokenshaNumber & " and NENDO='" & fiscalYear & "'", "").ToString("#")
            ' Slot 9 fills Other2Label with the same condition apart from NO.
            Other2Label.Text = _common.Refer2("地単事業設定", "CD", "NO=9 and TCD=" & prefectureNumber & " and HCD=" & hokenshaNumber & " and NENDO='" & fiscalYear & "'", "").ToString("#")
            一般.Text = 25

            高齢身障名.Text = _common.Refer("地単事業設定", "事業名", "NO=1 and TCD=" & prefectureNumber & " and HCD=" & hokenshaNumber & " and NENDO='" & fiscalYear & "'", "")
            重度身障名.Text = _common.Refer("地単事業設定", "事業名", "NO=2 and TCD=" & prefectureNumber & " and HCD=" & hokenshaNumber & " and NENDO='" & fiscalYear & "'", "")
            乳幼児名.Text = _common.Refer("地単事業設定", "事業名", "NO=3 and TCD=" & prefectureNumber & " and HCD=" & hokenshaNumber & " and NENDO='" & fiscalYear & "'", "")
            母子家庭名.Text = _common.Refer("地単事業設定", "事業名", "NO=4 and TCD=" & prefectureNumber & " and HCD=" & hokenshaNumber & " and NENDO='" & fiscalYear & "'", "")
            父子家庭名.Text = _common.Refer("地単事業設定", "事業名", "NO=5 and TCD=" & prefectureNumber & " and HCD=" & hokenshaNumber & " and NENDO='" & fiscalYear & "'", "")
            単独名.Text = _common.Refer("地単事業設定", "事業名", "NO=6 and TCD=" & prefectureNumber & " and HCD=" & hokenshaNumber & " and NENDO='" & fiscalYear & "'", "")
            その他名.Text = _common.Refer("地単事業設定", "事業名", "NO=7 and TCD=" & prefectureNumber & " and HCD=" & hokenshaNumber & " and NENDO='" & fiscalYear & "'", "")
            ' Names use the same conditions as the codes but read column 事業名 through Refer, with
            ' no numeric formatting. 一般名 gets a fixed caption in place of a lookup.
            Other1NameLabel.Text = _common.Refer("地単事業設定", "事業名", "NO=8 and TCD=" & prefectureNumber & " and HCD=" & hokenshaNumber & " and NENDO='" & fiscalYear & "'", "")
            Other2NameLabel.Text = _common.Refer("地単事業設定", "事業名", "NO=9 and TCD=" & prefectureNumber & " and HCD=" & hokenshaNumber & " and NENDO='" & fiscalYear & "'", "")
            一般名.Text = "一　般"

            高齢身障_N.Text = 高齢身障.Text
            重度身障_N.Text = 重度身障.Text
            乳幼児_N.Text = 乳幼児.Text
            母子家庭_N.Text = 母子家庭.Text
            父子家庭_N.Text = 父子家庭.Text
            単独_N.Text = 単独.Text
            その他_N.Text = その他.Text
            ' The _N code fields copy the first half's code fields rather than repeating the
            ' lookups, so both halves show the same slots. Slot 8 goes to Group1OtherNumber and
            ' slot 9 to Group2OtherNumber, and 一般_N also receives "25".
            Group1OtherNumber.Text = Other1Label.Text
            Group2OtherNumber.Text = Other2Label.Text
            一般_N.Text = 一般.Text

            高齢身障名_N.Text = 高齢身障名.Text
            重度身障名_N.Text = 重度身障名.Text
            乳幼児名_N.Text = 乳幼児名.Text
            母子家庭名_N.Text = 母子家庭名.Text
            父子家庭名_N.Text = 父子家庭名.Text
            単独名_N.Text = 単独名.Text
            その他名_N.Text = その他名.Text
            ' Names are mirrored the same way: slot 8's name goes to Group1OtherName and slot 9's
            ' to Group2OtherName.
            Group1OtherName.Text = Other1NameLabel.Text
            Group2OtherName.Text = Other2NameLabel.Text
            一般名_N.Text = 一般名.Text

            ' The page becomes display-only when the output category is 3 or the division is 0.
            ' For example, division 0 with category 1 is display-only, and category 3 with
            ' division 2 is as well. The register button is hidden and the back button's
            ' confirmation is cleared, since nothing can be entered. Or evaluates both
            ' comparisons, which only read fields.
            If _categoryCode1 = 3 Or _division = 0 Then  '徴収金等の場合はFalse
                登録ボタン.Visible = False
                戻るボタン.OnClientClick = ""
                ' Each input gets the same pair: ReadOnly, then a background color from
                ' ColorTranslator.FromHtml, so locked fields look different from editable ones.
                Row1Input1.ReadOnly = True
                Row1Input1.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Row1Input2.ReadOnly = True
                Row1Input2.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Row1Input3.ReadOnly = True
                Row1Input3.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Row1Input4.ReadOnly = True
                Row1Input4.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Row1Input5.ReadOnly = True
                Row1Input5.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                ElderlyInput1.ReadOnly = True
                ElderlyInput1.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                ElderlyInput2.ReadOnly = True
                ElderlyInput2.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                ElderlyInput3.ReadOnly = True
                ElderlyInput3.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                ElderlyInput4.ReadOnly = True
                ElderlyInput4.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                ElderlyInput5.ReadOnly = True
                ElderlyInput5.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Section3Field1.ReadOnly = True
                Section3Field1.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Section3Field2.ReadOnly = True
                Section3Field2.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Section3Field3.ReadOnly = True
                Section3Field3.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                ' Section3Field4 was already read-only from the first block, so here only its
                ' background color changes; the same holds for every column-4 input in this list.
                Section3Field4.ReadOnly = True
                Section3Field4.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Section3Field5.ReadOnly = True
                Section3Field5.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                InfantInput12.ReadOnly = True
                InfantInput12.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                InfantInput22.ReadOnly = True
                InfantInput22.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                InfantInput32.ReadOnly = True
                InfantInput32.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                InfantInput42.ReadOnly = True
                InfantInput42.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                InfantInput52.ReadOnly = True
                InfantInput52.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                MotherInput1.ReadOnly = True
                MotherInput1.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                MotherInput2.ReadOnly = True
                MotherInput2.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                MotherInput3.ReadOnly = True
                MotherInput3.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                MotherInput4.ReadOnly = True
                MotherInput4.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                MotherInput5.ReadOnly = True
                MotherInput5.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Section6Field1.ReadOnly = True
                Section6Field1.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Section6Field2.ReadOnly = True
                Section6Field2.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Section6Field3.ReadOnly = True
                Section6Field3.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Section6Field4.ReadOnly = True
                Section6Field4.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Section6Field5.ReadOnly = True
                Section6Field5.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                OtherInput1.ReadOnly = True
                OtherInput1.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                OtherInput2.ReadOnly = True
                OtherInput2.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                OtherInput3.ReadOnly = True
                OtherInput3.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                OtherInput4.ReadOnly = True
                OtherInput4.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                OtherInput5.ReadOnly = True
                OtherInput5.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Other1Input1.ReadOnly = True
                Other1Input1.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Other1Input2.ReadOnly = True
                Other1Input2.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Other1Input3.ReadOnly = True
                Other1Input3.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Other1Input4.ReadOnly = True
                Other1Input4.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Other1Input5.ReadOnly = True
                Other1Input5.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Other2Input1.ReadOnly = True
                Other2Input1.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Other2Input2.ReadOnly = True
                Other2Input2.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Other2Input3.ReadOnly = True
                Other2Input3.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Other2Input4.ReadOnly = True
                Other2Input4.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Other2Input5.ReadOnly = True
                Other2Input5.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                GeneralInput1.ReadOnly = True
                GeneralInput1.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                GeneralInput2.ReadOnly = True
                GeneralInput2.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                GeneralInput3.ReadOnly = True
                GeneralInput3.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                GeneralInput4.ReadOnly = True
                GeneralInput4.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                GeneralInput5.ReadOnly = True
                GeneralInput5.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                ' The Extra row was read-only in every mode already, so in this branch it only
                ' gains the background color.
                ExtraInput1.ReadOnly = True
                ExtraInput1.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                ExtraInput2.ReadOnly = True
                ExtraInput2.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                ExtraInput3.ReadOnly = True
                ExtraInput3.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                ExtraInput4.ReadOnly = True
                ExtraInput4.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                ExtraInput5.ReadOnly = True
                ExtraInput5.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                LastInput1.ReadOnly = True
                LastInput1.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                LastInput2.ReadOnly = True
                LastInput2.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                LastInput3.ReadOnly = True
                LastInput3.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                LastInput4.ReadOnly = True
                LastInput4.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                LastInput5.ReadOnly = True
                LastInput5.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                ' The second half's inputs follow in the same order as their select-on-focus setup
                ' above.
                ElderlyDisabilityInput1.ReadOnly = True
                ElderlyDisabilityInput1.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                ElderlyDisabilityInput2.ReadOnly = True
                ElderlyDisabilityInput2.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                ElderlyDisabilityInput3.ReadOnly = True
                ElderlyDisabilityInput3.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                ElderlyDisabilityInput4.ReadOnly = True
                ElderlyDisabilityInput4.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                ElderlyDisabilityInput5.ReadOnly = True
                ElderlyDisabilityInput5.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Section14Field1.ReadOnly = True
                Section14Field1.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Section14Field2.ReadOnly = True
                Section14Field2.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Section14Field3.ReadOnly = True
                Section14Field3.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Section14Field4.ReadOnly = True
                Section14Field4.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Section14Field5.ReadOnly = True
                Section14Field5.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                InfantInput1.ReadOnly = True
                InfantInput1.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                InfantInput2.ReadOnly = True
                InfantInput2.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                InfantInput3.ReadOnly = True
                InfantInput3.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                InfantInput4.ReadOnly = True
                InfantInput4.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                InfantInput5.ReadOnly = True
                InfantInput5.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                MotherHouseholdInput1.ReadOnly = True
                MotherHouseholdInput1.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                MotherHouseholdInput2.ReadOnly = True
                MotherHouseholdInput2.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                MotherHouseholdInput3.ReadOnly = True
                MotherHouseholdInput3.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                MotherHouseholdInput4.ReadOnly = True
                MotherHouseholdInput4.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                MotherHouseholdInput5.ReadOnly = True
                MotherHouseholdInput5.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                FatherHouseholdInput1.ReadOnly = True
                FatherHouseholdInput1.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                FatherHouseholdInput2.ReadOnly = True
                FatherHouseholdInput2.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                FatherHouseholdInput3.ReadOnly = True
                FatherHouseholdInput3.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                FatherHouseholdInput4.ReadOnly = True
                FatherHouseholdInput4.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                FatherHouseholdInput5.ReadOnly = True
                FatherHouseholdInput5.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Section18Field1.ReadOnly = True
                Section18Field1.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Section18Field2.ReadOnly = True
                Section18Field2.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Section18Field3.ReadOnly = True
                Section18Field3.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Section18Field4.ReadOnly = True
                Section18Field4.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Section18Field5.ReadOnly = True
                Section18Field5.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Group1Input1.ReadOnly = True
                Group1Input1.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Group1Input2.ReadOnly = True
                Group1Input2.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Group1Input3.ReadOnly = True
                Group1Input3.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Group1Input4.ReadOnly = True
                Group1Input4.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Group1Input5.ReadOnly = True
                Group1Input5.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Group2Input1.ReadOnly = True
                Group2Input1.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Group2Input2.ReadOnly = True
                Group2Input2.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Group2Input3.ReadOnly = True
                Group2Input3.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Group2Input4.ReadOnly = True
                Group2Input4.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Group2Input5.ReadOnly = True
                Group2Input5.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Group3Input1.ReadOnly = True
                Group3Input1.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Group3Input2.ReadOnly = True
                Group3Input2.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Group3Input3.ReadOnly = True
                Group3Input3.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Group3Input4.ReadOnly = True
                Group3Input4.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Group3Input5.ReadOnly = True
                Group3Input5.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                ' Group4 inputs were read-only from the start, so this pair adds only the color,
                ' as for Group6 below.
                Group4Input1.ReadOnly = True
                Group4Input1.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Group4Input2.ReadOnly = True
                Group4Input2.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Group4Input3.ReadOnly = True
                Group4Input3.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Group4Input4.ReadOnly = True
                Group4Input4.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Group4Input5.ReadOnly = True
                Group4Input5.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Group5Input1.ReadOnly = True
                Group5Input1.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Group5Input2.ReadOnly = True
                Group5Input2.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Group5Input3.ReadOnly = True
                Group5Input3.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Group5Input4.ReadOnly = True
                Group5Input4.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Group5Input5.ReadOnly = True
                Group5Input5.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Group6Input1.ReadOnly = True
                Group6Input1.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Group6Input2.ReadOnly = True
                Group6Input2.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Group6Input3.ReadOnly = True
                Group6Input3.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Group6Input4.ReadOnly = True
                Group6Input4.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Group6Input5.ReadOnly = True
                Group6Input5.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                ' FooterInput and the Section25 and Section26 fields close the list. After this
                ' branch, no input in the lists above is editable.
                FooterInput.ReadOnly = True
                FooterInput.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Section25Field2.ReadOnly = True
                Section25Field2.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Section25Field3.ReadOnly = True
                Section25Field3.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Section25Field4.ReadOnly = True
                Section25Field4.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Section25Field5.ReadOnly = True
                Section25Field5.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Section26Field1.ReadOnly = True
                Section26Field1.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Section26Field2.ReadOnly = True
                Section26Field2.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Section26Field3.ReadOnly = True
                Section26Field3.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Section26Field4.ReadOnly = True
                Section26Field4.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Section26Field5.ReadOnly = True
                Section26Field5.BackColor = ColorTranslator.FromHtml("0xFFFFC0")

            End If


            ' Data_Set runs only on the first request. It comes after the codes, names, captions
            ' and read-only states are set and before the focus search below.
            Data_Set()

            ' Visits the page's top-level controls and their direct children only. Text boxes
            ' nested deeper, such as inside a panel or table within a child, are never considered.
            ' In display-only mode no candidate qualifies, so no focus is set.
            For Each ctl In Page.Controls
                For Each child In ctl.Controls
                    ' The type test compares the exact type name, so classes derived from TextBox
                    ' are skipped. AndAlso keeps the late-bound Visible and ReadOnly reads away
                    ' from controls that are not text boxes. Inside the parentheses, And evaluates
                    ' both properties.
                    If child.GetType().ToString = "System.Web.UI.WebControls.TextBox" AndAlso (child.Visible = True And child.ReadOnly = False) Then
                        child.Focus()
                        ' Exit For leaves only the inner loop. The outer loop moves on to the next
                        ' top-level control, and a qualifying text box there would call Focus
                        ' again.
                        Exit For
                    End If
                Next
            Next

        End If

    End Sub


End Class
