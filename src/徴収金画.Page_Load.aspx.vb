' Runs on every load of the 徴収金画 page. Without a "Param" object in session it sends the browser to
' the login page in timeout mode. Otherwise it copies that object's values into page fields and
' builds the gchkkey string from them. On the first request only, it prepares the grid of Cell
' TextBoxes, fills the header labels, loads codes and names for nine numbered rows of 地単事業設定 and
' mirrors them into the _N controls, and locks the whole grid when the division code is 0.
' Data_Set then runs, and a scan of the page's controls gives focus to a visible, editable
' TextBox, while postbacks only refresh the session-derived fields.
Imports System.Drawing


Partial Public Class 徴収金画
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Handles Me.Load ties this to the page's Load event, which fires before any postback event
    ''' handler of the page, so the fields set here from session are ready when those handlers run.
    ''' The work splits in two: the session copy and key build run on every request, and the control
    ''' setup runs only inside the IsPostBack guard.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Param is the only session entry this handler requires. If it is absent, nothing below
        ' can be filled, because every field copy reads from it.
        If Session("Param") Is Nothing Then
            ' Redirect with only a URL ends the current response, so execution does not fall
            ' through to the field copies, which would otherwise read from an unset _paramData.
            ' The relative path climbs one folder from this page's location.
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            ' _paramData is assigned only on this branch; every read below depends on the redirect
            ' having stopped the other branch.
            _paramData = Session("Param")
        End If

        ' These copies run on every request, postbacks included, because each request gets a new
        ' page instance whose fields start unset; later handlers read these fields, not the
        ' session object.
        guserid = _paramData.guserid
        ' The prefecture and insurer numbers are later padded with d2/00 and d3/000 formats for
        ' the key and labels, but are concatenated unpadded into the 地単事業設定 lookup filters.
        todofukenNumber = _paramData.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
        hokenshaNumber = _paramData.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
        ' yearMonth and gﾈﾝﾄﾞ are date values: later code formats them with yyyy, yyyyMM,
        ' yyyyMMdd, M月 and yyyy/MM/dd patterns and shifts yearMonth with AddMonths.
        yearMonth = _paramData.gﾈﾝｹﾞﾂ
        gﾈﾝﾄﾞ = _paramData.gﾈﾝﾄﾞ
        ' _divisionCode decides the 区分 title (codes 0 to 5; any other value yields empty text).
        ' Code 0 alone also triggers locking of every grid cell and hiding of 登録ボタン.
        _divisionCode = _paramData.gdiv
        ' This handler copies gmenu and the six gikbn/gskbn values but reads none of them.
        gmenu = _paramData.gmenu
        gikbn1 = _paramData.gikbn1
        gikbn2 = _paramData.gikbn2
        gikbn3 = _paramData.gikbn3
        gskbn1 = _paramData.gskbn1
        gskbn2 = _paramData.gskbn2
        gskbn3 = _paramData.gskbn3

        ' gchkkey joins five fixed-width parts: the four-digit year of gﾈﾝﾄﾞ, the six-digit year
        ' and month of yearMonth, then the prefecture, insurer and division numbers zero-padded to
        ' 2, 3 and 2 digits. That gives 17 characters while each number fits its width. With
        ' prefecture 7, insurer 12 and division 1, the key ends in 0701201. A number wider than
        ' its width is not cut, so the key grows and later parts shift. The key is rebuilt on
        ' every request.
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") & yearMonth.ToString("yyyyMM") & todofukenNumber.ToString("d2") & hokenshaNumber.ToString("d3") & _divisionCode.ToString("d2")

        ' UpdChk is optional. When the session holds no such entry, _updateCheckValues is left as
        ' it already stands on this page instance rather than being cleared.
        If Not Session("UpdChk") Is Nothing Then
            _updateCheckValues = Session("UpdChk")
        End If

        ' Everything inside this guard runs on the first request only. Text, ReadOnly, BackColor,
        ' Visible and added attributes are kept in view state, so postbacks reproduce them without
        ' re-running the block. Assigning Text outside the guard would overwrite posted user input
        ' on every postback. The back button first shows a browser confirm with the given message,
        ' and the false returned when the user declines cancels its postback.
        If Not IsPostBack Then
            戻るボタン.OnClientClick = "return confirm('データの登録がされていません。よろしいですか？');"

            ' NENDO, MonthLabel and 診療月 are hidden yet still filled below. 診療月's text is also
            ' reused inside the 年月 label, so it must be built even though it is not shown.
            NENDO.Visible = False
            ' A control with Visible set to False renders nothing, but its Text still lives in
            ' view state and can be read on postback.
            MonthLabel.Visible = False
            診療月.Visible = False

            ' Fixed read-only cells are those ending in 6 from Cell16 to Cell146 and those ending
            ' in 5 from Cell165 to Cell345, plus the full groups Cell51–56, Cell151–156,
            ' Cell261–266, Cell281–286 and Cell331–336. ASP.NET does not apply posted text to a
            ' read-only TextBox, so these cells keep whatever the server wrote into them.
            Cell16.ReadOnly = True
            Cell26.ReadOnly = True
            Cell36.ReadOnly = True
            Cell46.ReadOnly = True
            ' Cell51 to Cell56 are locked as a whole group, unlike the neighbouring groups where
            ' only the last cell is.
            Cell51.ReadOnly = True
            Cell52.ReadOnly = True
            Cell53.ReadOnly = True
            Cell54.ReadOnly = True
            Cell55.ReadOnly = True
            Cell56.ReadOnly = True
            Cell66.ReadOnly = True
            Cell76.ReadOnly = True
            Cell86.ReadOnly = True
            Cell96.ReadOnly = True
            Cell106.ReadOnly = True
            Cell116.ReadOnly = True
            Cell126.ReadOnly = True
            Cell136.ReadOnly = True
            Cell146.ReadOnly = True
            ' Cell151 to Cell156 are locked in full like Cell51 to Cell56. From the next group on,
            ' the locked cell in each group is the one ending in 5 instead of 6.
            Cell151.ReadOnly = True
            Cell152.ReadOnly = True
            Cell153.ReadOnly = True
            Cell154.ReadOnly = True
            Cell155.ReadOnly = True
            Cell156.ReadOnly = True
            Cell165.ReadOnly = True
            Cell175.ReadOnly = True
            Cell185.ReadOnly = True
            Cell195.ReadOnly = True
            Cell205.ReadOnly = True
            Cell215.ReadOnly = True
            Cell225.ReadOnly = True
            Cell235.ReadOnly = True
            Cell245.ReadOnly = True
            Cell255.ReadOnly = True
            ' Cell261 to Cell266 are locked in full; Cell275 after them follows the ending-in-5
            ' pattern.
            Cell261.ReadOnly = True
            Cell262.ReadOnly = True
            Cell263.ReadOnly = True
            Cell264.ReadOnly = True
            Cell265.ReadOnly = True
            Cell266.ReadOnly = True
            Cell275.ReadOnly = True

            ' Cell281 to Cell286 are locked in full. Cell345 is grouped with them here, as it is
            ' in every later list, even though its number lies past the Cell29x to Cell33x groups.
            Cell281.ReadOnly = True
            Cell282.ReadOnly = True
            Cell283.ReadOnly = True
            Cell284.ReadOnly = True
            Cell285.ReadOnly = True
            Cell286.ReadOnly = True
            Cell345.ReadOnly = True

            ' Only the cell ending in 5 is locked in the Cell29x, Cell30x and Cell31x groups.
            Cell295.ReadOnly = True
            Cell305.ReadOnly = True
            Cell315.ReadOnly = True
            ' Cell331 to Cell336 close the fixed lock list. No other cell is read-only unless
            ' division code 0 locks them all further down.
            Cell331.ReadOnly = True
            Cell332.ReadOnly = True
            Cell333.ReadOnly = True
            Cell334.ReadOnly = True
            Cell335.ReadOnly = True
            Cell336.ReadOnly = True


            ' An onfocus handler calling select() highlights the whole content of the box when it
            ' gains focus, so the next keystroke replaces the value instead of appending to it.
            ' The attribute is rendered on the input element and kept in view state, so setting it
            ' once on the first request is enough. The fixed read-only cells also receive it,
            ' which only highlights their text.
            Cell11.Attributes.Add("onfocus", "this.select();")
            Cell12.Attributes.Add("onfocus", "this.select();")
            Cell13.Attributes.Add("onfocus", "this.select();")
            Cell14.Attributes.Add("onfocus", "this.select();")
            Cell15.Attributes.Add("onfocus", "this.select();")
            Cell16.Attributes.Add("onfocus", "this.select();")
            Cell21.Attributes.Add("onfocus", "this.select();")
            Cell22.Attributes.Add("onfocus", "this.select();")
            Cell23.Attributes.Add("onfocus", "this.select();")
            Cell24.Attributes.Add("onfocus", "this.select();")
            Cell25.Attributes.Add("onfocus", "this.select();")
            Cell26.Attributes.Add("onfocus", "this.select();")
            Cell31.Attributes.Add("onfocus", "this.select();")
            Cell32.Attributes.Add("onfocus", "this.select();")
            Cell33.Attributes.Add("onfocus", "this.select();")
            Cell34.Attributes.Add("onfocus", "this.select();")
            Cell35.Attributes.Add("onfocus", "this.select();")
            Cell36.Attributes.Add("onfocus", "this.select();")

            ' Cell41 to Cell56 get the same handler, including the read-only Cell46 and the locked
            ' Cell51 to Cell56.
            Cell41.Attributes.Add("onfocus", "this.select();")
            Cell42.Attributes.Add("onfocus", "this.select();")
            Cell43.Attributes.Add("onfocus", "this.select();")
            Cell44.Attributes.Add("onfocus", "this.select();")
            Cell45.Attributes.Add("onfocus", "this.select();")
            Cell46.Attributes.Add("onfocus", "this.select();")
            Cell51.Attributes.Add("onfocus", "this.select();")
            Cell52.Attributes.Add("onfocus", "this.select();")
            Cell53.Attributes.Add("onfocus", "this.select();")
            Cell54.Attributes.Add("onfocus", "this.select();")
            Cell55.Attributes.Add("onfocus", "this.select();")
            Cell56.Attributes.Add("onfocus", "this.select();")

            高齢身障.Attributes.Add("onfocus", "this.select();")
            高齢身障名.Attributes.Add("onfocus", "this.select();")
            ' In this code, each of ten code and name box pairs, 高齢身障 through 一般, is handled just
            ' before its own six cells, Cell61 to Cell156. The pairs are filled from 地単事業設定
            ' further down.
            Cell61.Attributes.Add("onfocus", "this.select();")
            Cell62.Attributes.Add("onfocus", "this.select();")
            Cell63.Attributes.Add("onfocus", "this.select();")
            Cell64.Attributes.Add("onfocus", "this.select();")
            Cell65.Attributes.Add("onfocus", "this.select();")
            Cell66.Attributes.Add("onfocus", "this.select();")
            重度身障.Attributes.Add("onfocus", "this.select();")
            重度身障名.Attributes.Add("onfocus", "this.select();")
            Cell71.Attributes.Add("onfocus", "this.select();")
            Cell72.Attributes.Add("onfocus", "this.select();")
            Cell73.Attributes.Add("onfocus", "this.select();")
            Cell74.Attributes.Add("onfocus", "this.select();")
            Cell75.Attributes.Add("onfocus", "this.select();")
            Cell76.Attributes.Add("onfocus", "this.select();")
            乳幼児.Attributes.Add("onfocus", "this.select();")
            乳幼児名.Attributes.Add("onfocus", "this.select();")
            Cell81.Attributes.Add("onfocus", "this.select();")
            Cell82.Attributes.Add("onfocus", "this.select();")
            Cell83.Attributes.Add("onfocus", "this.select();")
            Cell84.Attributes.Add("onfocus", "this.select();")
            Cell85.Attributes.Add("onfocus", "this.select();")
            Cell86.Attributes.Add("onfocus", "this.select();")
            母子家庭.Attributes.Add("onfocus", "this.select();")
            母子家庭名.Attributes.Add("onfocus", "this.select();")
            Cell91.Attributes.Add("onfocus", "this.select();")
            Cell92.Attributes.Add("onfocus", "this.select();")
            Cell93.Attributes.Add("onfocus", "this.select();")
            Cell94.Attributes.Add("onfocus", "this.select();")
            Cell95.Attributes.Add("onfocus", "this.select();")
            Cell96.Attributes.Add("onfocus", "this.select();")
            父子家庭.Attributes.Add("onfocus", "this.select();")
            父子家庭名.Attributes.Add("onfocus", "this.select();")
            Cell101.Attributes.Add("onfocus", "this.select();")
            Cell102.Attributes.Add("onfocus", "this.select();")
            Cell103.Attributes.Add("onfocus", "this.select();")
            Cell104.Attributes.Add("onfocus", "this.select();")
            Cell105.Attributes.Add("onfocus", "this.select();")
            Cell106.Attributes.Add("onfocus", "this.select();")
            単独.Attributes.Add("onfocus", "this.select();")
            単独名.Attributes.Add("onfocus", "this.select();")
            Cell111.Attributes.Add("onfocus", "this.select();")
            Cell112.Attributes.Add("onfocus", "this.select();")
            Cell113.Attributes.Add("onfocus", "this.select();")
            Cell114.Attributes.Add("onfocus", "this.select();")
            Cell115.Attributes.Add("onfocus", "this.select();")
            Cell116.Attributes.Add("onfocus", "this.select();")
            その他.Attributes.Add("onfocus", "this.select();")
            その他名.Attributes.Add("onfocus", "this.select();")
            Cell121.Attributes.Add("onfocus", "this.select();")
            Cell122.Attributes.Add("onfocus", "this.select();")
            Cell123.Attributes.Add("onfocus", "this.select();")
            Cell124.Attributes.Add("onfocus", "this.select();")
            Cell125.Attributes.Add("onfocus", "this.select();")
            Cell126.Attributes.Add("onfocus", "this.select();")
            ' Section2Other and Section2OtherName are the pair that later receives row NO=8 of
            ' 地単事業設定; the Section3Other pair below receives NO=9.
            Section2Other.Attributes.Add("onfocus", "this.select();")
            Section2OtherName.Attributes.Add("onfocus", "this.select();")
            Cell131.Attributes.Add("onfocus", "this.select();")
            Cell132.Attributes.Add("onfocus", "this.select();")
            Cell133.Attributes.Add("onfocus", "this.select();")
            Cell134.Attributes.Add("onfocus", "this.select();")
            Cell135.Attributes.Add("onfocus", "this.select();")
            Cell136.Attributes.Add("onfocus", "this.select();")
            ' The Section3Other pair precedes Cell141 to Cell146, the last group whose final cell
            ' is read-only in the fixed set.
            Section3Other.Attributes.Add("onfocus", "this.select();")
            Section3OtherName.Attributes.Add("onfocus", "this.select();")
            Cell141.Attributes.Add("onfocus", "this.select();")
            Cell142.Attributes.Add("onfocus", "this.select();")
            Cell143.Attributes.Add("onfocus", "this.select();")
            Cell144.Attributes.Add("onfocus", "this.select();")
            Cell145.Attributes.Add("onfocus", "this.select();")
            Cell146.Attributes.Add("onfocus", "this.select();")
            一般.Attributes.Add("onfocus", "this.select();")
            一般名.Attributes.Add("onfocus", "this.select();")
            Cell151.Attributes.Add("onfocus", "this.select();")
            Cell152.Attributes.Add("onfocus", "this.select();")
            Cell153.Attributes.Add("onfocus", "this.select();")
            Cell154.Attributes.Add("onfocus", "this.select();")
            Cell155.Attributes.Add("onfocus", "this.select();")
            Cell156.Attributes.Add("onfocus", "this.select();")

            高齢身障_N.Attributes.Add("onfocus", "this.select();")
            高齢身障名_N.Attributes.Add("onfocus", "this.select();")
            ' The second block repeats the ten pairs with an _N suffix, followed by Cell161 to
            ' Cell256. Their text is copied from the first block rather than looked up again.
            Cell161.Attributes.Add("onfocus", "this.select();")
            Cell162.Attributes.Add("onfocus", "this.select();")
            Cell163.Attributes.Add("onfocus", "this.select();")
            Cell164.Attributes.Add("onfocus", "this.select();")
            Cell165.Attributes.Add("onfocus", "this.select();")
            Cell166.Attributes.Add("onfocus", "this.select();")
            重度身障_N.Attributes.Add("onfocus", "this.select();")
            重度身障名_N.Attributes.Add("onfocus", "this.select();")
            Cell171.Attributes.Add("onfocus", "this.select();")
            Cell172.Attributes.Add("onfocus", "this.select();")
            Cell173.Attributes.Add("onfocus", "this.select();")
            Cell174.Attributes.Add("onfocus", "this.select();")
            Cell175.Attributes.Add("onfocus", "this.select();")
            Cell176.Attributes.Add("onfocus", "this.select();")
            乳幼児_N.Attributes.Add("onfocus", "this.select();")
            乳幼児名_N.Attributes.Add("onfocus", "this.select();")
            Cell181.Attributes.Add("onfocus", "this.select();")
            Cell182.Attributes.Add("onfocus", "this.select();")
            Cell183.Attributes.Add("onfocus", "this.select();")
            Cell184.Attributes.Add("onfocus", "this.select();")
            Cell185.Attributes.Add("onfocus", "this.select();")
            Cell186.Attributes.Add("onfocus", "this.select();")
            母子家庭_N.Attributes.Add("onfocus", "this.select();")
            母子家庭名_N.Attributes.Add("onfocus", "this.select();")
            Cell191.Attributes.Add("onfocus", "this.select();")
            Cell192.Attributes.Add("onfocus", "this.select();")
            Cell193.Attributes.Add("onfocus", "this.select();")
            Cell194.Attributes.Add("onfocus", "this.select();")
            Cell195.Attributes.Add("onfocus", "this.select();")
            Cell196.Attributes.Add("onfocus", "this.select();")
            父子家庭_N.Attributes.Add("onfocus", "this.select();")
            父子家庭名_N.Attributes.Add("onfocus", "this.select();")
            Cell201.Attributes.Add("onfocus", "this.select();")
            Cell202.Attributes.Add("onfocus", "this.select();")
            Cell203.Attributes.Add("onfocus", "this.select();")
            Cell204.Attributes.Add("onfocus", "this.select();")
            Cell205.Attributes.Add("onfocus", "this.select();")
            Cell206.Attributes.Add("onfocus", "this.select();")
            単独_N.Attributes.Add("onfocus", "this.select();")
            単独名_N.Attributes.Add("onfocus", "this.select();")
            Cell211.Attributes.Add("onfocus", "this.select();")
            Cell212.Attributes.Add("onfocus", "this.select();")
            Cell213.Attributes.Add("onfocus", "this.select();")
            Cell214.Attributes.Add("onfocus", "this.select();")
            Cell215.Attributes.Add("onfocus", "this.select();")
            Cell216.Attributes.Add("onfocus", "this.select();")
            その他_N.Attributes.Add("onfocus", "this.select();")
            その他名_N.Attributes.Add("onfocus", "this.select();")
            Cell221.Attributes.Add("onfocus", "this.select();")
            Cell222.Attributes.Add("onfocus", "this.select();")
            Cell223.Attributes.Add("onfocus", "this.select();")
            Cell224.Attributes.Add("onfocus", "this.select();")
            Cell225.Attributes.Add("onfocus", "this.select();")
            Cell226.Attributes.Add("onfocus", "this.select();")
            ' Section1OtherLabel and Section1OtherNameLabel stand where the other rows have _N
            ' names. They later mirror the NO=8 pair from Section2Other, while Section2OtherLabel
            ' mirrors the NO=9 pair, so the number in each name is one lower than its source
            ' pair's.
            Section1OtherLabel.Attributes.Add("onfocus", "this.select();")
            Section1OtherNameLabel.Attributes.Add("onfocus", "this.select();")
            Cell231.Attributes.Add("onfocus", "this.select();")
            Cell232.Attributes.Add("onfocus", "this.select();")
            Cell233.Attributes.Add("onfocus", "this.select();")
            Cell234.Attributes.Add("onfocus", "this.select();")
            Cell235.Attributes.Add("onfocus", "this.select();")
            Cell236.Attributes.Add("onfocus", "this.select();")
            Section2OtherLabel.Attributes.Add("onfocus", "this.select();")
            Section2OtherNameLabel.Attributes.Add("onfocus", "this.select();")
            Cell241.Attributes.Add("onfocus", "this.select();")
            Cell242.Attributes.Add("onfocus", "this.select();")
            Cell243.Attributes.Add("onfocus", "this.select();")
            Cell244.Attributes.Add("onfocus", "this.select();")
            Cell245.Attributes.Add("onfocus", "this.select();")
            Cell246.Attributes.Add("onfocus", "this.select();")
            一般_N.Attributes.Add("onfocus", "this.select();")
            一般名_N.Attributes.Add("onfocus", "this.select();")
            Cell251.Attributes.Add("onfocus", "this.select();")
            Cell252.Attributes.Add("onfocus", "this.select();")
            Cell253.Attributes.Add("onfocus", "this.select();")
            Cell254.Attributes.Add("onfocus", "this.select();")
            Cell255.Attributes.Add("onfocus", "this.select();")
            Cell256.Attributes.Add("onfocus", "this.select();")

            ' The groups from Cell261 onward have no code or name box beside them here; in this
            ' handler they only get the select-on-focus handler, the fixed locks and the
            ' division-0 lock.
            Cell261.Attributes.Add("onfocus", "this.select();")
            Cell262.Attributes.Add("onfocus", "this.select();")
            Cell263.Attributes.Add("onfocus", "this.select();")
            Cell264.Attributes.Add("onfocus", "this.select();")
            Cell265.Attributes.Add("onfocus", "this.select();")
            Cell266.Attributes.Add("onfocus", "this.select();")

            Cell271.Attributes.Add("onfocus", "this.select();")
            Cell272.Attributes.Add("onfocus", "this.select();")
            Cell273.Attributes.Add("onfocus", "this.select();")
            Cell274.Attributes.Add("onfocus", "this.select();")
            Cell275.Attributes.Add("onfocus", "this.select();")
            Cell276.Attributes.Add("onfocus", "this.select();")

            ' Cell341 to Cell346 follow Cell281 to Cell286 here. The read-only list and the
            ' division-0 lock use the same order, so the two groups are always handled side by
            ' side.
            Cell281.Attributes.Add("onfocus", "this.select();")
            Cell282.Attributes.Add("onfocus", "this.select();")
            Cell283.Attributes.Add("onfocus", "this.select();")
            Cell284.Attributes.Add("onfocus", "this.select();")
            Cell285.Attributes.Add("onfocus", "this.select();")
            Cell286.Attributes.Add("onfocus", "this.select();")
            Cell341.Attributes.Add("onfocus", "this.select();")
            Cell342.Attributes.Add("onfocus", "this.select();")
            Cell343.Attributes.Add("onfocus", "this.select();")
            Cell344.Attributes.Add("onfocus", "this.select();")
            Cell345.Attributes.Add("onfocus", "this.select();")
            Cell346.Attributes.Add("onfocus", "this.select();")

            ' Cell291 to Cell316 come after the Cell34x group in every list in this handler, even
            ' though their numbers are lower.
            Cell291.Attributes.Add("onfocus", "this.select();")
            Cell292.Attributes.Add("onfocus", "this.select();")
            Cell293.Attributes.Add("onfocus", "this.select();")
            Cell294.Attributes.Add("onfocus", "this.select();")
            Cell295.Attributes.Add("onfocus", "this.select();")
            Cell296.Attributes.Add("onfocus", "this.select();")
            Cell301.Attributes.Add("onfocus", "this.select();")
            Cell302.Attributes.Add("onfocus", "this.select();")
            Cell303.Attributes.Add("onfocus", "this.select();")
            Cell304.Attributes.Add("onfocus", "this.select();")
            Cell305.Attributes.Add("onfocus", "this.select();")
            Cell306.Attributes.Add("onfocus", "this.select();")
            Cell311.Attributes.Add("onfocus", "this.select();")
            Cell312.Attributes.Add("onfocus", "this.select();")
            Cell313.Attributes.Add("onfocus", "this.select();")
            Cell314.Attributes.Add("onfocus", "this.select();")
            Cell315.Attributes.Add("onfocus", "this.select();")
            Cell316.Attributes.Add("onfocus", "this.select();")

            ' Cell331 to Cell336 are the last cells given the handler, and every cell in this
            ' group is also in the fixed read-only set.
            Cell331.Attributes.Add("onfocus", "this.select();")
            Cell332.Attributes.Add("onfocus", "this.select();")
            Cell333.Attributes.Add("onfocus", "this.select();")
            Cell334.Attributes.Add("onfocus", "this.select();")
            Cell335.Attributes.Add("onfocus", "this.select();")
            Cell336.Attributes.Add("onfocus", "this.select();")

            ' NENDO shows the full fiscal-year date in yyyy/MM/dd form even though it was hidden
            ' above, so the value is held in view state while nothing is rendered.
            NENDO.Text = gﾈﾝﾄﾞ.ToString("yyyy/MM/dd")
            ' The "00" and "000" custom formats pad with zeros: prefecture 7 shows as 07 and
            ' insurer 12 as 012, matching the d2 and d3 widths used in gchkkey.
            TodofukenNumberLabel.Text = todofukenNumber.ToString("00")
            ' The prefecture name lookup filters on the padded label text, so the filter reads TCD
            ' = 07 for prefecture 7. The 地単事業設定 lookups further down use the unpadded number
            ' instead (TCD=7).
            TNM.Text = _common.Refer("都道府県ﾏｽﾀ", "TNM", "TCD = " & TodofukenNumberLabel.Text, "")
            HokenshaNumberLabel.Text = hokenshaNumber.ToString("000")
            ' HNM is looked up the same way, using the padded insurer number. The header lines
            ' that follow build 診療月 from the month before yearMonth; a January yearMonth gives
            ' 12月, since AddMonths crosses the year. 年月 is assembled from _common.GetWareki
            ' results for gﾈﾝﾄﾞ and yearMonth plus 診療月's text, and the 区分 title is chosen by
            ' nested If operators, which evaluate only the selected branch.
            HNM.Text = _common.Refer("保険者マスタ", "HNM", "HCD = " & HokenshaNumberLabel.Text, "")

            診療月.Text = yearMonth.AddMonths(-1).ToString("M月") & "調定分"

            年月.Text = _common.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) & "年度　：　" & _common.GetWareki(yearMonth.ToString("yyyyMMdd")) & "年 " & yearMonth.ToString("M月") & "（" & 診療月.Text & "）"

            区分.Text = If(_divisionCode = 0, "【全 体 分】", _
                        If(_divisionCode = 1, "【一 般 分】", _
                        If(_divisionCode = 2, "【７０歳以上一般分】", _
                        If(_divisionCode = 3, "【７０歳以上現役並み所得者分】", _
                        If(_divisionCode = 4, "【未就学児分】", _
                        If(_divisionCode = 5, "【前期高齢者分】", "")))))) ' 2021/12/29 タイトル修正

            高齢身障.Text = _common.Refer2("地単事業設定", "CD", "NO=1 and TCD=" & todofukenNumber & " and HCD=" & hokenshaNumber & " and NENDO='" & gﾈﾝﾄﾞ & "'", "").ToString("#")
            重度身障.Text = _common.Refer2("地単事業設定", "CD", "NO=2 and TCD=" & todofukenNumber & " and HCD=" & hokenshaNumber & " and NENDO='" & gﾈﾝﾄﾞ & "'", "").ToString("#")
            乳幼児.Text = _common.Refer2("地単事業設定", "CD", "NO=3 and TCD=" & todofukenNumber & " and HCD=" & hokenshaNumber & " and NENDO='" & gﾈﾝﾄﾞ & "'", "").ToString("#")
            母子家庭.Text = _common.Refer2("地単事業設定", "CD", "NO=4 and TCD=" & todofukenNumber & " and HCD=" & hokenshaNumber & " and NENDO='" & gﾈﾝﾄﾞ & "'", "").ToString("#")
            父子家庭.Text = _common.Refer2("地単事業設定", "CD", "NO=5 and TCD=" & todofukenNumber & " and HCD=" & hokenshaNumber & " and NENDO='" & gﾈﾝﾄﾞ & "'", "").ToString("#")
            単独.Text = _common.Refer2("地単事業設定", "CD", "NO=6 and TCD=" & todofukenNumber & " and HCD=" & hokenshaNumber & " and NENDO='" & gﾈﾝﾄﾞ & "'", "").ToString("#")
            その他.Text = _common.Refer2("地単事業設定", "CD", "NO=7 and TCD=" & todofukenNumber & " and HCD=" & hokenshaNumber & " and NENDO='" & gﾈﾝﾄﾞ & "'", "").ToString("#")
            ' Each code box takes CD from 地単事業設定 for one row number NO (1 to 9, top to bottom),
            ' filtered by prefecture, insurer and fiscal year. gﾈﾝﾄﾞ is placed inside quotes in
            ' its default string conversion. On a numeric result, the "#" format prints no leading
            ' zeros and prints zero as empty text, so a zero CD leaves the box blank.
            Section2Other.Text = _common.Refer2("地単事業設定", "CD", "NO=8 and TCD=" & todofukenNumber & " and HCD=" & hokenshaNumber & " and NENDO='" & gﾈﾝﾄﾞ & "'", "").ToString("#")
            ' Section3Other takes NO=9, the last numbered row. 一般 after it is not looked up but
            ' set directly to 25, which VB's implicit conversion turns into text.
            Section3Other.Text = _common.Refer2("地単事業設定", "CD", "NO=9 and TCD=" & todofukenNumber & " and HCD=" & hokenshaNumber & " and NENDO='" & gﾈﾝﾄﾞ & "'", "").ToString("#")
            一般.Text = 25

            高齢身障名.Text = _common.Refer("地単事業設定", "事業名", "NO=1 and TCD=" & todofukenNumber & " and HCD=" & hokenshaNumber & " and NENDO='" & gﾈﾝﾄﾞ & "'", "")
            重度身障名.Text = _common.Refer("地単事業設定", "事業名", "NO=2 and TCD=" & todofukenNumber & " and HCD=" & hokenshaNumber & " and NENDO='" & gﾈﾝﾄﾞ & "'", "")
            乳幼児名.Text = _common.Refer("地単事業設定", "事業名", "NO=3 and TCD=" & todofukenNumber & " and HCD=" & hokenshaNumber & " and NENDO='" & gﾈﾝﾄﾞ & "'", "")
            母子家庭名.Text = _common.Refer("地単事業設定", "事業名", "NO=4 and TCD=" & todofukenNumber & " and HCD=" & hokenshaNumber & " and NENDO='" & gﾈﾝﾄﾞ & "'", "")
            父子家庭名.Text = _common.Refer("地単事業設定", "事業名", "NO=5 and TCD=" & todofukenNumber & " and HCD=" & hokenshaNumber & " and NENDO='" & gﾈﾝﾄﾞ & "'", "")
            単独名.Text = _common.Refer("地単事業設定", "事業名", "NO=6 and TCD=" & todofukenNumber & " and HCD=" & hokenshaNumber & " and NENDO='" & gﾈﾝﾄﾞ & "'", "")
            その他名.Text = _common.Refer("地単事業設定", "事業名", "NO=7 and TCD=" & todofukenNumber & " and HCD=" & hokenshaNumber & " and NENDO='" & gﾈﾝﾄﾞ & "'", "")
            ' Names come from the 事業名 column with the same row numbers and filter as the codes,
            ' but through Refer rather than Refer2 and with no number formatting. Each code box
            ' and name box pair therefore shares one NO value.
            Section2OtherName.Text = _common.Refer("地単事業設定", "事業名", "NO=8 and TCD=" & todofukenNumber & " and HCD=" & hokenshaNumber & " and NENDO='" & gﾈﾝﾄﾞ & "'", "")
            ' NO=9 pairs Section3OtherName with Section3Other; 一般名 after it gets fixed text
            ' instead of a lookup.
            Section3OtherName.Text = _common.Refer("地単事業設定", "事業名", "NO=9 and TCD=" & todofukenNumber & " and HCD=" & hokenshaNumber & " and NENDO='" & gﾈﾝﾄﾞ & "'", "")
            一般名.Text = "一　般"

            高齢身障_N.Text = 高齢身障.Text
            重度身障_N.Text = 重度身障.Text
            乳幼児_N.Text = 乳幼児.Text
            母子家庭_N.Text = 母子家庭.Text
            父子家庭_N.Text = 父子家庭.Text
            単独_N.Text = 単独.Text
            その他_N.Text = その他.Text
            ' The _N block copies the first block's already formatted text instead of querying
            ' again, so both blocks show the same codes. The two numbered rows change name here:
            ' Section1OtherLabel takes Section2Other's NO=8 value, and Section2OtherLabel takes
            ' Section3Other's NO=9 value.
            Section1OtherLabel.Text = Section2Other.Text
            ' Because these copies read the code boxes' text, any change to how the first block
            ' formats CD carries over to the _N block unchanged.
            Section2OtherLabel.Text = Section3Other.Text
            一般_N.Text = 一般.Text

            高齢身障名_N.Text = 高齢身障名.Text
            重度身障名_N.Text = 重度身障名.Text
            乳幼児名_N.Text = 乳幼児名.Text
            母子家庭名_N.Text = 母子家庭名.Text
            父子家庭名_N.Text = 父子家庭名.Text
            単独名_N.Text = 単独名.Text
            その他名_N.Text = その他名.Text
            ' Names are mirrored with the same shift: Section1OtherNameLabel from
            ' Section2OtherName (NO=8), and Section2OtherNameLabel from Section3OtherName (NO=9).
            Section1OtherNameLabel.Text = Section2OtherName.Text
            Section2OtherNameLabel.Text = Section3OtherName.Text
            一般名_N.Text = 一般名.Text

            ' Division code 0 makes the grid view-only: 登録ボタン is hidden, the back button's confirm
            ' script is removed so it posts back at once, and every cell is locked and recoloured.
            ' For any other code, cells outside the fixed read-only set stay editable with their
            ' default colour.
            If _divisionCode = 0 Then
                登録ボタン.Visible = False
                戻るボタン.OnClientClick = ""

                ' Each cell is made read-only and given the same background colour, parsed from
                ' the string by ColorTranslator.FromHtml. Cells already in the fixed read-only set
                ' change only in colour; only this division-0 path recolours any cell in this
                ' handler.
                Cell11.ReadOnly = True : Cell11.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell12.ReadOnly = True : Cell12.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell13.ReadOnly = True : Cell13.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell14.ReadOnly = True : Cell14.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell15.ReadOnly = True : Cell15.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell16.ReadOnly = True : Cell16.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell21.ReadOnly = True : Cell21.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell22.ReadOnly = True : Cell22.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell23.ReadOnly = True : Cell23.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell24.ReadOnly = True : Cell24.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell25.ReadOnly = True : Cell25.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell26.ReadOnly = True : Cell26.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell31.ReadOnly = True : Cell31.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell32.ReadOnly = True : Cell32.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell33.ReadOnly = True : Cell33.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell34.ReadOnly = True : Cell34.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell35.ReadOnly = True : Cell35.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell36.ReadOnly = True : Cell36.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell41.ReadOnly = True : Cell41.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell42.ReadOnly = True : Cell42.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell43.ReadOnly = True : Cell43.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell44.ReadOnly = True : Cell44.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell45.ReadOnly = True : Cell45.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell46.ReadOnly = True : Cell46.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell51.ReadOnly = True : Cell51.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell52.ReadOnly = True : Cell52.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell53.ReadOnly = True : Cell53.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell54.ReadOnly = True : Cell54.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell55.ReadOnly = True : Cell55.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell56.ReadOnly = True : Cell56.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell61.ReadOnly = True : Cell61.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell62.ReadOnly = True : Cell62.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell63.ReadOnly = True : Cell63.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell64.ReadOnly = True : Cell64.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell65.ReadOnly = True : Cell65.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell66.ReadOnly = True : Cell66.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell71.ReadOnly = True : Cell71.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell72.ReadOnly = True : Cell72.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell73.ReadOnly = True : Cell73.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell74.ReadOnly = True : Cell74.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell75.ReadOnly = True : Cell75.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell76.ReadOnly = True : Cell76.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell81.ReadOnly = True : Cell81.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell82.ReadOnly = True : Cell82.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell83.ReadOnly = True : Cell83.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell84.ReadOnly = True : Cell84.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell85.ReadOnly = True : Cell85.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell86.ReadOnly = True : Cell86.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell91.ReadOnly = True : Cell91.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell92.ReadOnly = True : Cell92.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell93.ReadOnly = True : Cell93.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell94.ReadOnly = True : Cell94.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell95.ReadOnly = True : Cell95.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell96.ReadOnly = True : Cell96.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell101.ReadOnly = True : Cell101.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell102.ReadOnly = True : Cell102.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell103.ReadOnly = True : Cell103.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell104.ReadOnly = True : Cell104.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell105.ReadOnly = True : Cell105.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell106.ReadOnly = True : Cell106.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell111.ReadOnly = True : Cell111.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell112.ReadOnly = True : Cell112.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell113.ReadOnly = True : Cell113.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell114.ReadOnly = True : Cell114.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell115.ReadOnly = True : Cell115.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell116.ReadOnly = True : Cell116.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell121.ReadOnly = True : Cell121.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell122.ReadOnly = True : Cell122.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell123.ReadOnly = True : Cell123.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell124.ReadOnly = True : Cell124.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell125.ReadOnly = True : Cell125.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell126.ReadOnly = True : Cell126.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell131.ReadOnly = True : Cell131.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell132.ReadOnly = True : Cell132.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell133.ReadOnly = True : Cell133.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell134.ReadOnly = True : Cell134.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell135.ReadOnly = True : Cell135.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell136.ReadOnly = True : Cell136.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell141.ReadOnly = True : Cell141.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell142.ReadOnly = True : Cell142.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell143.ReadOnly = True : Cell143.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell144.ReadOnly = True : Cell144.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell145.ReadOnly = True : Cell145.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell146.ReadOnly = True : Cell146.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell151.ReadOnly = True : Cell151.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell152.ReadOnly = True : Cell152.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell153.ReadOnly = True : Cell153.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell154.ReadOnly = True : Cell154.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell155.ReadOnly = True : Cell155.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell156.ReadOnly = True : Cell156.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell161.ReadOnly = True : Cell161.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell162.ReadOnly = True : Cell162.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell163.ReadOnly = True : Cell163.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell164.ReadOnly = True : Cell164.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell165.ReadOnly = True : Cell165.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell166.ReadOnly = True : Cell166.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell171.ReadOnly = True : Cell171.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell172.ReadOnly = True : Cell172.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell173.ReadOnly = True : Cell173.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell174.ReadOnly = True : Cell174.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell175.ReadOnly = True : Cell175.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell176.ReadOnly = True : Cell176.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell181.ReadOnly = True : Cell181.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell182.ReadOnly = True : Cell182.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell183.ReadOnly = True : Cell183.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell184.ReadOnly = True : Cell184.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell185.ReadOnly = True : Cell185.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell186.ReadOnly = True : Cell186.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell191.ReadOnly = True : Cell191.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell192.ReadOnly = True : Cell192.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell193.ReadOnly = True : Cell193.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell194.ReadOnly = True : Cell194.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell195.ReadOnly = True : Cell195.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell196.ReadOnly = True : Cell196.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell201.ReadOnly = True : Cell201.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell202.ReadOnly = True : Cell202.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell203.ReadOnly = True : Cell203.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell204.ReadOnly = True : Cell204.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell205.ReadOnly = True : Cell205.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell206.ReadOnly = True : Cell206.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell211.ReadOnly = True : Cell211.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell212.ReadOnly = True : Cell212.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell213.ReadOnly = True : Cell213.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell214.ReadOnly = True : Cell214.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell215.ReadOnly = True : Cell215.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell216.ReadOnly = True : Cell216.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell221.ReadOnly = True : Cell221.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell222.ReadOnly = True : Cell222.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell223.ReadOnly = True : Cell223.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell224.ReadOnly = True : Cell224.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell225.ReadOnly = True : Cell225.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell226.ReadOnly = True : Cell226.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell231.ReadOnly = True : Cell231.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell232.ReadOnly = True : Cell232.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell233.ReadOnly = True : Cell233.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell234.ReadOnly = True : Cell234.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell235.ReadOnly = True : Cell235.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell236.ReadOnly = True : Cell236.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell241.ReadOnly = True : Cell241.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell242.ReadOnly = True : Cell242.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell243.ReadOnly = True : Cell243.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell244.ReadOnly = True : Cell244.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell245.ReadOnly = True : Cell245.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell246.ReadOnly = True : Cell246.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell251.ReadOnly = True : Cell251.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell252.ReadOnly = True : Cell252.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell253.ReadOnly = True : Cell253.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell254.ReadOnly = True : Cell254.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell255.ReadOnly = True : Cell255.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell256.ReadOnly = True : Cell256.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell261.ReadOnly = True : Cell261.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell262.ReadOnly = True : Cell262.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell263.ReadOnly = True : Cell263.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell264.ReadOnly = True : Cell264.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell265.ReadOnly = True : Cell265.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell266.ReadOnly = True : Cell266.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell271.ReadOnly = True : Cell271.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell272.ReadOnly = True : Cell272.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell273.ReadOnly = True : Cell273.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell274.ReadOnly = True : Cell274.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell275.ReadOnly = True : Cell275.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell276.ReadOnly = True : Cell276.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell281.ReadOnly = True : Cell281.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell282.ReadOnly = True : Cell282.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell283.ReadOnly = True : Cell283.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell284.ReadOnly = True : Cell284.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell285.ReadOnly = True : Cell285.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell286.ReadOnly = True : Cell286.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell341.ReadOnly = True : Cell341.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell342.ReadOnly = True : Cell342.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell343.ReadOnly = True : Cell343.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell344.ReadOnly = True : Cell344.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell345.ReadOnly = True : Cell345.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell346.ReadOnly = True : Cell346.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell291.ReadOnly = True : Cell291.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell292.ReadOnly = True : Cell292.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell293.ReadOnly = True : Cell293.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell294.ReadOnly = True : Cell294.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell295.ReadOnly = True : Cell295.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell296.ReadOnly = True : Cell296.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell301.ReadOnly = True : Cell301.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell302.ReadOnly = True : Cell302.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell303.ReadOnly = True : Cell303.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell304.ReadOnly = True : Cell304.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell305.ReadOnly = True : Cell305.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell306.ReadOnly = True : Cell306.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell311.ReadOnly = True : Cell311.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell312.ReadOnly = True : Cell312.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell313.ReadOnly = True : Cell313.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell314.ReadOnly = True : Cell314.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell315.ReadOnly = True : Cell315.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell316.ReadOnly = True : Cell316.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell331.ReadOnly = True : Cell331.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell332.ReadOnly = True : Cell332.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell333.ReadOnly = True : Cell333.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell334.ReadOnly = True : Cell334.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell335.ReadOnly = True : Cell335.BackColor = ColorTranslator.FromHtml("0xFFFFC0")
                Cell336.ReadOnly = True : Cell336.BackColor = ColorTranslator.FromHtml("0xFFFFC0")

            End If

            ' Data_Set runs only on the first request. It runs after the headers, codes and lock
            ' states are in place and before the focus scan, so the scan sees the controls as
            ' Data_Set leaves them.
            Data_Set()

            ' The focus scan looks only two levels deep: the page's direct children and their
            ' direct children. A TextBox nested any deeper is not examined. ct and c hold controls
            ' as Object, so property reads on them are late bound.
            For Each ct In Page.Controls
                For Each c In ct.Controls
                    ' The type name must match exactly, so a class derived from TextBox is
                    ' skipped. AndAlso means Visible and ReadOnly are read only for TextBoxes; on
                    ' controls such as literal text, the late-bound ReadOnly read would fail,
                    ' since they have no such property.
                    If c.GetType().ToString = "System.Web.UI.WebControls.TextBox" AndAlso _
                        (c.Visible = True And c.ReadOnly = False) Then
                        ' Focus records this control so the page emits script on render to focus
                        ' it in the browser. A later Focus call on another control replaces the
                        ' earlier choice.
                        c.Focus()
                        ' Exit For leaves only the inner loop over ct's children. The outer loop
                        ' moves on to the next top-level container, and a qualifying TextBox found
                        ' there takes focus instead.
                        Exit For
                    End If
                Next
            Next

        End If

    End Sub

End Class
