' Handles the first and later loads of a Web Forms data-entry page whose working context comes
' from the session. Every request reads the Param_Struct stored under Session("Param") into page
' fields, builds the composite key _checkKey from it and picks up the optional "UpdChk" string
' array. Only on the first GET does it set up controls: it hides some labels, makes calculated
' boxes read-only, adds select-on-focus script and fills header and row captions through
' _common.Refer and Refer2. It then copies the captions of the first row block to a second block,
' calls Data_Set, and finally gives focus to the first visible, editable TextBox it finds. The
' page depends on "Param" being put into the session before any request reaches it.
Option Explicit On

Imports System.Web.UI.WebControls
Imports BRINOVAN.ClsCommon

Partial Public Class TGFD画
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Runs on every request, postbacks included. The session-to-field copying above the IsPostBack
    ''' test therefore refreshes the page fields each time, while the control setup below it runs
    ''' only once per page visit.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' A missing "Param" entry is treated as an expired session, and the user is sent back to
        ' the login page in timeout mode.
        If Session("Param") Is Nothing Then
            ' Response.Redirect with only a URL ends the response, so none of the field copying
            ' below runs when the session has no parameters.
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            ' DirectCast does no conversion. If the session object is not a Param_Struct, this
            ' line throws InvalidCastException and no redirect takes place.
            _paramState = DirectCast(Session("Param"), Param_Struct)
        End If

        ' All later code reads these page fields rather than the session. A change to "Param"
        ' during a request is only seen on the next request.
        guserid = _paramState.guserid

        prefectureCode = _paramState.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
        insurerCode = _paramState.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
        ' fiscalMonth is a Date. On first load the treatment-month caption is taken from three
        ' months before it, so a month part of 6 gives "3月診療分", and a month part of 2 wraps back
        ' into the previous year and gives "11月診療分".
        fiscalMonth = _paramState.gﾈﾝｹﾞﾂ
        fiscalYear = _paramState.gﾈﾝﾄﾞ
        ' _division also chooses the section header on first load. Values 1 to 5 each map to their
        ' own caption, and any other value leaves the header empty.
        _division = _paramState.gdiv
        gmenu = _paramState.gmenu

        ' The three category codes and the three sub-category codes are copied as they are, with
        ' no checks on their values.
        _categoryCode1 = _paramState.gikbn1
        _categoryCode2 = _paramState.gikbn2
        _categoryCode3 = _paramState.gikbn3

        _subCategory1 = _paramState.gskbn1
        _subCategory2 = _paramState.gskbn2
        _subCategory3 = _paramState.gskbn3

        ' The key is built from fixed-width pieces: the four-digit year, the yyyyMM month, then
        ' the prefecture, insurer and division codes zero-padded to 2, 3 and 2 digits. With
        ' prefecture 7, insurer 45 and division 3 the tail is "0704503", and the whole key is 17
        ' characters. "d" formats only set a minimum width, so a code wider than its pad makes the
        ' key longer.
        _checkKey = fiscalYear.ToString("yyyy") + fiscalMonth.ToString("yyyyMM") + prefectureCode.ToString("d2") + insurerCode.ToString("d3") + _division.ToString("d2")

        ' "UpdChk" is optional. When it is absent, _updateCheck keeps whatever value the field
        ' already holds, and no empty array is created.
        If Session("UpdChk") IsNot Nothing Then
            _updateCheck = CType(Session("UpdChk"), String())
        End If

        ' Everything below sets up controls once. ReadOnly, Visible, Text and Attributes of these
        ' web controls are kept in view state, so postbacks keep this setup without running it
        ' again.
        If IsPostBack = False Then


            戻るボタン.OnClientClick = "return confirm('データの登録がされていません。よろしいですか？');"
            ' NENDO and the treatment-month label still get their text further down, even though
            ' they are hidden from the user.
            NENDO.Visible = False
            MonthLabel.Visible = False
            診療月.Visible = False
            ' These boxes are locked against typing. In row 5 only 51, 52, 53 and 58 are locked.
            ' Rows 15, 26 and 28 are locked in full. Rows 16 to 25 lock only their x5 box, and row
            ' 27 locks only 275. Being read-only also keeps these boxes out of the initial-focus
            ' search at the end of this method.
            Item51Input.ReadOnly = True
            Item52Input.ReadOnly = True
            Item53Input.ReadOnly = True
            Item58Input.ReadOnly = True
            Item151Input.ReadOnly = True
            Item152Input.ReadOnly = True
            Item153Input.ReadOnly = True
            Item154Input.ReadOnly = True
            Item157Input.ReadOnly = True
            Item155Input.ReadOnly = True
            Item156Input.ReadOnly = True
            Item158Input.ReadOnly = True
            Item165Input.ReadOnly = True
            Item175Input.ReadOnly = True
            Item185Input.ReadOnly = True
            Item195Input.ReadOnly = True
            Item205Input.ReadOnly = True
            Item215Input.ReadOnly = True
            Item225Input.ReadOnly = True
            Item235Input.ReadOnly = True
            Item245Input.ReadOnly = True
            Item255Input.ReadOnly = True
            Item261Input.ReadOnly = True
            Item262Input.ReadOnly = True
            Item263Input.ReadOnly = True
            Item264Input.ReadOnly = True
            Item265Input.ReadOnly = True
            Item266Input.ReadOnly = True
            Item275Input.ReadOnly = True
            Item281Input.ReadOnly = True
            Item282Input.ReadOnly = True
            Item283Input.ReadOnly = True
            Item284Input.ReadOnly = True
            Item287Input.ReadOnly = True
            Item285Input.ReadOnly = True
            Item286Input.ReadOnly = True
            Item288Input.ReadOnly = True

            ' Each input gets a client-side onfocus handler that selects its whole content, so
            ' typing replaces the old value instead of adding to it. The blocks that follow repeat
            ' this for every row, covering the row's checkbox, its name and code labels, and its
            ' inputs.
            Item11Input.Attributes.Add("onfocus", "this.select();")
            Item12Input.Attributes.Add("onfocus", "this.select();")
            Item13Input.Attributes.Add("onfocus", "this.select();")
            Item21Input.Attributes.Add("onfocus", "this.select();")
            Item22Input.Attributes.Add("onfocus", "this.select();")
            Item23Input.Attributes.Add("onfocus", "this.select();")
            Item31Input.Attributes.Add("onfocus", "this.select();")
            Item32Input.Attributes.Add("onfocus", "this.select();")
            Item33Input.Attributes.Add("onfocus", "this.select();")
            Item41Input.Attributes.Add("onfocus", "this.select();")
            Item42Input.Attributes.Add("onfocus", "this.select();")
            Item43Input.Attributes.Add("onfocus", "this.select();")
            CHK01.Attributes.Add("onfocus", "this.select();")
            Item51Input.Attributes.Add("onfocus", "this.select();")
            Item52Input.Attributes.Add("onfocus", "this.select();")
            Item53Input.Attributes.Add("onfocus", "this.select();")
            Item54Input.Attributes.Add("onfocus", "this.select();")
            Item57Input.Attributes.Add("onfocus", "this.select();")
            Item55Input.Attributes.Add("onfocus", "this.select();")
            Item56Input.Attributes.Add("onfocus", "this.select();")
            Item58Input.Attributes.Add("onfocus", "this.select();")

            ' Rows 6 to 14 share one layout: a checkbox, a project-name label, a code label and
            ' eight inputs, with input 7 listed between 4 and 5. The order of the Attributes.Add
            ' calls does not matter.
            ElderlyCheckbox.Attributes.Add("onfocus", "this.select();")
            高齢身障名.Attributes.Add("onfocus", "this.select();")
            高齢身障.Attributes.Add("onfocus", "this.select();")
            ElderlyInput1.Attributes.Add("onfocus", "this.select();")
            ElderlyInput2.Attributes.Add("onfocus", "this.select();")
            ElderlyInput3.Attributes.Add("onfocus", "this.select();")
            ElderlyInput4.Attributes.Add("onfocus", "this.select();")
            ElderlyInput5.Attributes.Add("onfocus", "this.select();")
            ElderlyInput6.Attributes.Add("onfocus", "this.select();")
            ElderlyInput7.Attributes.Add("onfocus", "this.select();")
            ElderlyInput8.Attributes.Add("onfocus", "this.select();")

            SevereCheckbox.Attributes.Add("onfocus", "this.select();")
            重度身障名.Attributes.Add("onfocus", "this.select();")
            重度身障.Attributes.Add("onfocus", "this.select();")
            Item71Input.Attributes.Add("onfocus", "this.select();")
            Item72Input.Attributes.Add("onfocus", "this.select();")
            Item73Input.Attributes.Add("onfocus", "this.select();")
            Item74Input.Attributes.Add("onfocus", "this.select();")
            Item77Input.Attributes.Add("onfocus", "this.select();")
            Item75Input.Attributes.Add("onfocus", "this.select();")
            Item76Input.Attributes.Add("onfocus", "this.select();")
            Item78Input.Attributes.Add("onfocus", "this.select();")

            InfantCheckbox.Attributes.Add("onfocus", "this.select();")
            乳幼児名.Attributes.Add("onfocus", "this.select();")
            乳幼児.Attributes.Add("onfocus", "this.select();")
            InfantInput1.Attributes.Add("onfocus", "this.select();")
            InfantInput2.Attributes.Add("onfocus", "this.select();")
            InfantInput3.Attributes.Add("onfocus", "this.select();")
            InfantInput4.Attributes.Add("onfocus", "this.select();")
            InfantInput5.Attributes.Add("onfocus", "this.select();")
            InfantInput6.Attributes.Add("onfocus", "this.select();")
            InfantInput7.Attributes.Add("onfocus", "this.select();")
            InfantInput8.Attributes.Add("onfocus", "this.select();")

            SingleParentCheckbox.Attributes.Add("onfocus", "this.select();")
            母子家庭名.Attributes.Add("onfocus", "this.select();")
            母子家庭.Attributes.Add("onfocus", "this.select();")
            Item91Input.Attributes.Add("onfocus", "this.select();")
            Item92Input.Attributes.Add("onfocus", "this.select();")
            Item93Input.Attributes.Add("onfocus", "this.select();")
            Item94Input.Attributes.Add("onfocus", "this.select();")
            Item97Input.Attributes.Add("onfocus", "this.select();")
            Item95Input.Attributes.Add("onfocus", "this.select();")
            Item96Input.Attributes.Add("onfocus", "this.select();")
            Item98Input.Attributes.Add("onfocus", "this.select();")


            FatherChildCheck.Attributes.Add("onfocus", "this.select();")
            父子家庭名.Attributes.Add("onfocus", "this.select();")
            父子家庭.Attributes.Add("onfocus", "this.select();")
            FatherChildInput1.Attributes.Add("onfocus", "this.select();")
            FatherChildInput2.Attributes.Add("onfocus", "this.select();")
            FatherChildInput3.Attributes.Add("onfocus", "this.select();")
            FatherChildInput4.Attributes.Add("onfocus", "this.select();")
            FatherChildInput7.Attributes.Add("onfocus", "this.select();")
            FatherChildInput5.Attributes.Add("onfocus", "this.select();")
            FatherChildInput6.Attributes.Add("onfocus", "this.select();")
            FatherChildInput8.Attributes.Add("onfocus", "this.select();")

            SoloCheck.Attributes.Add("onfocus", "this.select();")
            単独名.Attributes.Add("onfocus", "this.select();")
            単独.Attributes.Add("onfocus", "this.select();")
            Item111Input.Attributes.Add("onfocus", "this.select();")
            Item112Input.Attributes.Add("onfocus", "this.select();")
            Item113Input.Attributes.Add("onfocus", "this.select();")
            Item114Input.Attributes.Add("onfocus", "this.select();")
            Item117Input.Attributes.Add("onfocus", "this.select();")
            Item115Input.Attributes.Add("onfocus", "this.select();")
            Item116Input.Attributes.Add("onfocus", "this.select();")
            Item118Input.Attributes.Add("onfocus", "this.select();")

            OtherCheck.Attributes.Add("onfocus", "this.select();")
            その他名.Attributes.Add("onfocus", "this.select();")
            その他.Attributes.Add("onfocus", "this.select();")
            Item121Input.Attributes.Add("onfocus", "this.select();")
            Item122Input.Attributes.Add("onfocus", "this.select();")
            Item123Input.Attributes.Add("onfocus", "this.select();")
            Item124Input.Attributes.Add("onfocus", "this.select();")
            Item127Input.Attributes.Add("onfocus", "this.select();")
            Item125Input.Attributes.Add("onfocus", "this.select();")
            Item126Input.Attributes.Add("onfocus", "this.select();")
            Item128Input.Attributes.Add("onfocus", "this.select();")

            ' This row and the ones before it up to row 14 get their names and codes from the
            ' 地単事業設定 lookups below. Row 11 (the general row) uses a fixed code and name instead.
            OtherTwoCheck.Attributes.Add("onfocus", "this.select();")
            OtherTwoNameCaption.Attributes.Add("onfocus", "this.select();")
            OtherTwoCaption.Attributes.Add("onfocus", "this.select();")
            Item131Input.Attributes.Add("onfocus", "this.select();")
            Item132Input.Attributes.Add("onfocus", "this.select();")
            Item133Input.Attributes.Add("onfocus", "this.select();")
            Item134Input.Attributes.Add("onfocus", "this.select();")
            Item137Input.Attributes.Add("onfocus", "this.select();")
            Item135Input.Attributes.Add("onfocus", "this.select();")
            Item136Input.Attributes.Add("onfocus", "this.select();")
            Item138Input.Attributes.Add("onfocus", "this.select();")

            CHK10.Attributes.Add("onfocus", "this.select();")
            その他２名.Attributes.Add("onfocus", "this.select();")
            その他２.Attributes.Add("onfocus", "this.select();")
            Item141Input.Attributes.Add("onfocus", "this.select();")
            Item142Input.Attributes.Add("onfocus", "this.select();")
            Item143Input.Attributes.Add("onfocus", "this.select();")
            Item144Input.Attributes.Add("onfocus", "this.select();")
            Item147Input.Attributes.Add("onfocus", "this.select();")
            Item145Input.Attributes.Add("onfocus", "this.select();")
            Item146Input.Attributes.Add("onfocus", "this.select();")
            Item148Input.Attributes.Add("onfocus", "this.select();")

            CHK11.Attributes.Add("onfocus", "this.select();")
            一般名.Attributes.Add("onfocus", "this.select();")
            一般.Attributes.Add("onfocus", "this.select();")
            Item151Input.Attributes.Add("onfocus", "this.select();")
            Item152Input.Attributes.Add("onfocus", "this.select();")
            Item153Input.Attributes.Add("onfocus", "this.select();")
            Item154Input.Attributes.Add("onfocus", "this.select();")
            Item157Input.Attributes.Add("onfocus", "this.select();")
            Item155Input.Attributes.Add("onfocus", "this.select();")
            Item156Input.Attributes.Add("onfocus", "this.select();")
            Item158Input.Attributes.Add("onfocus", "this.select();")

            CHK12.Attributes.Add("onfocus", "this.select();")
            高齢身障名_N.Attributes.Add("onfocus", "this.select();")
            高齢身障_N.Attributes.Add("onfocus", "this.select();")
            ' From row 16 on, each row has six inputs instead of eight. Its captions carry the _N
            ' suffix and are filled by copying from the matching row above, not by a lookup of
            ' their own.
            Item161Input.Attributes.Add("onfocus", "this.select();")
            Item162Input.Attributes.Add("onfocus", "this.select();")
            Item163Input.Attributes.Add("onfocus", "this.select();")
            Item164Input.Attributes.Add("onfocus", "this.select();")
            Item165Input.Attributes.Add("onfocus", "this.select();")
            Item166Input.Attributes.Add("onfocus", "this.select();")

            CHK13.Attributes.Add("onfocus", "this.select();")
            重度身障名_N.Attributes.Add("onfocus", "this.select();")
            重度身障_N.Attributes.Add("onfocus", "this.select();")
            Item171Input.Attributes.Add("onfocus", "this.select();")
            Item172Input.Attributes.Add("onfocus", "this.select();")
            Item173Input.Attributes.Add("onfocus", "this.select();")
            Item174Input.Attributes.Add("onfocus", "this.select();")
            Item175Input.Attributes.Add("onfocus", "this.select();")
            Item176Input.Attributes.Add("onfocus", "this.select();")

            CHK14.Attributes.Add("onfocus", "this.select();")
            乳幼児名_N.Attributes.Add("onfocus", "this.select();")
            乳幼児_N.Attributes.Add("onfocus", "this.select();")
            Item181Input.Attributes.Add("onfocus", "this.select();")
            Item182Input.Attributes.Add("onfocus", "this.select();")
            Item183Input.Attributes.Add("onfocus", "this.select();")
            Item184Input.Attributes.Add("onfocus", "this.select();")
            Item185Input.Attributes.Add("onfocus", "this.select();")
            Item186Input.Attributes.Add("onfocus", "this.select();")

            CHK15.Attributes.Add("onfocus", "this.select();")
            母子家庭名_N.Attributes.Add("onfocus", "this.select();")
            母子家庭_N.Attributes.Add("onfocus", "this.select();")
            Item191Input.Attributes.Add("onfocus", "this.select();")
            Item192Input.Attributes.Add("onfocus", "this.select();")
            Item193Input.Attributes.Add("onfocus", "this.select();")
            Item194Input.Attributes.Add("onfocus", "this.select();")
            Item195Input.Attributes.Add("onfocus", "this.select();")
            Item196Input.Attributes.Add("onfocus", "this.select();")


            CHK16.Attributes.Add("onfocus", "this.select();")
            父子家庭名_N.Attributes.Add("onfocus", "this.select();")
            父子家庭_N.Attributes.Add("onfocus", "this.select();")
            Item201Input.Attributes.Add("onfocus", "this.select();")
            Item202Input.Attributes.Add("onfocus", "this.select();")
            Item203Input.Attributes.Add("onfocus", "this.select();")
            Item204Input.Attributes.Add("onfocus", "this.select();")
            Item205Input.Attributes.Add("onfocus", "this.select();")
            Item206Input.Attributes.Add("onfocus", "this.select();")

            CHK17.Attributes.Add("onfocus", "this.select();")
            単独名_N.Attributes.Add("onfocus", "this.select();")
            単独_N.Attributes.Add("onfocus", "this.select();")
            Item211Input.Attributes.Add("onfocus", "this.select();")
            Item212Input.Attributes.Add("onfocus", "this.select();")
            Item213Input.Attributes.Add("onfocus", "this.select();")
            Item214Input.Attributes.Add("onfocus", "this.select();")
            Item215Input.Attributes.Add("onfocus", "this.select();")
            Item216Input.Attributes.Add("onfocus", "this.select();")

            CHK18.Attributes.Add("onfocus", "this.select();")
            その他名_N.Attributes.Add("onfocus", "this.select();")
            その他_N.Attributes.Add("onfocus", "this.select();")
            Item221Input.Attributes.Add("onfocus", "this.select();")
            Item222Input.Attributes.Add("onfocus", "this.select();")
            Item223Input.Attributes.Add("onfocus", "this.select();")
            Item224Input.Attributes.Add("onfocus", "this.select();")
            Item225Input.Attributes.Add("onfocus", "this.select();")
            Item226Input.Attributes.Add("onfocus", "this.select();")

            ' Rows 23 and 24 of this second block use the OtherPerson labels. These labels mirror
            ' the row-9 and row-10 captions of the first block.
            OptionLabel19.Attributes.Add("onfocus", "this.select();")
            OtherPersonNameLabel1.Attributes.Add("onfocus", "this.select();")
            OtherPersonLabel1.Attributes.Add("onfocus", "this.select();")
            Item231Input.Attributes.Add("onfocus", "this.select();")
            Item232Input.Attributes.Add("onfocus", "this.select();")
            Item233Input.Attributes.Add("onfocus", "this.select();")
            Item234Input.Attributes.Add("onfocus", "this.select();")
            Item235Input.Attributes.Add("onfocus", "this.select();")
            Item236Input.Attributes.Add("onfocus", "this.select();")

            OptionLabel20.Attributes.Add("onfocus", "this.select();")
            OtherPersonNameLabel2.Attributes.Add("onfocus", "this.select();")
            OtherPersonLabel2.Attributes.Add("onfocus", "this.select();")
            Item241Input.Attributes.Add("onfocus", "this.select();")
            Item242Input.Attributes.Add("onfocus", "this.select();")
            Item243Input.Attributes.Add("onfocus", "this.select();")
            Item244Input.Attributes.Add("onfocus", "this.select();")
            Item245Input.Attributes.Add("onfocus", "this.select();")
            Item246Input.Attributes.Add("onfocus", "this.select();")

            OptionLabel21.Attributes.Add("onfocus", "this.select();")
            一般名_N.Attributes.Add("onfocus", "this.select();")
            一般_N.Attributes.Add("onfocus", "this.select();")
            Item251Input.Attributes.Add("onfocus", "this.select();")
            Item252Input.Attributes.Add("onfocus", "this.select();")
            Item253Input.Attributes.Add("onfocus", "this.select();")
            Item254Input.Attributes.Add("onfocus", "this.select();")
            Item255Input.Attributes.Add("onfocus", "this.select();")
            Item256Input.Attributes.Add("onfocus", "this.select();")

            ' Rows 26 to 28 have no name or code labels, only a checkbox or option label and their
            ' inputs.
            OptionLabel22.Attributes.Add("onfocus", "this.select();")
            Item261Input.Attributes.Add("onfocus", "this.select();")
            Item262Input.Attributes.Add("onfocus", "this.select();")
            Item263Input.Attributes.Add("onfocus", "this.select();")
            Item264Input.Attributes.Add("onfocus", "this.select();")
            Item265Input.Attributes.Add("onfocus", "this.select();")
            Item266Input.Attributes.Add("onfocus", "this.select();")

            OptionLabel23.Attributes.Add("onfocus", "this.select();")
            Item271Input.Attributes.Add("onfocus", "this.select();")
            Item272Input.Attributes.Add("onfocus", "this.select();")
            Item273Input.Attributes.Add("onfocus", "this.select();")
            Item274Input.Attributes.Add("onfocus", "this.select();")
            Item275Input.Attributes.Add("onfocus", "this.select();")
            Item276Input.Attributes.Add("onfocus", "this.select();")

            ' Every input of row 28 was made read-only above. Only its checkbox and those
            ' read-only boxes get the onfocus script here.
            CHK24.Attributes.Add("onfocus", "this.select();")
            Item281Input.Attributes.Add("onfocus", "this.select();")
            Item282Input.Attributes.Add("onfocus", "this.select();")
            Item283Input.Attributes.Add("onfocus", "this.select();")
            Item284Input.Attributes.Add("onfocus", "this.select();")
            Item287Input.Attributes.Add("onfocus", "this.select();")
            Item285Input.Attributes.Add("onfocus", "this.select();")
            Item286Input.Attributes.Add("onfocus", "this.select();")
            Item288Input.Attributes.Add("onfocus", "this.select();")

            ' The fiscal-year date is shown in full even though only its year is used in
            ' _checkKey. The label is hidden in any case.
            NENDO.Text = fiscalYear.ToString("yyyy/MM/dd")
            ' The codes are zero-padded to two and three digits. The padded label text, not the
            ' raw number, is what goes into the master lookup conditions on the next lines.
            PrefectureCodeLabel.Text = prefectureCode.ToString("00")
            ' Refer receives a table name, a column name, a condition string and a final argument
            ' of "". The header name labels take its result as returned.
            TNM.Text = _common.Refer("都道府県ﾏｽﾀ", "TNM", "TCD = " & PrefectureCodeLabel.Text, "")
            InsurerCodeLabel.Text = insurerCode.ToString("000")
            HNM.Text = _common.Refer("保険者マスタ", "HNM", "HCD = " & InsurerCodeLabel.Text, "")


            診療月.Text = fiscalMonth.AddMonths(-3).ToString("M月") + "診療分"

            年月.Text = _common.GetWareki(fiscalYear.ToString("yyyyMMdd")) + "年度　：　" & _common.GetWareki(fiscalMonth.ToString("yyyyMMdd")) + "年 " + fiscalMonth.ToString("M月") + "（" + 診療月.Text + "）"


            区分.Text = If(_division = 1, "【一 般 分】", If(_division = 2, "【７０歳以上一般分】",
                                              If(_division = 3, "【７０歳以上現役並み所得者分】",
                                              If(_division = 4, "【未就学児分】", If(_division = 5, "【前期高齢者分】", "")))))

            高齢身障.Text = _common.Refer2("地単事業設定", "CD", "NO=1 and TCD=" & prefectureCode & " and HCD=" & insurerCode & " and NENDO='" & fiscalYear & "'", "").ToString("#")
            重度身障.Text = _common.Refer2("地単事業設定", "CD", "NO=2 and TCD=" & prefectureCode & " and HCD=" & insurerCode & " and NENDO='" & fiscalYear & "'", "").ToString("#")
            乳幼児.Text = _common.Refer2("地単事業設定", "CD", "NO=3 and TCD=" & prefectureCode & " and HCD=" & insurerCode & " and NENDO='" & fiscalYear & "'", "").ToString("#")
            母子家庭.Text = _common.Refer2("地単事業設定", "CD", "NO=4 and TCD=" & prefectureCode & " and HCD=" & insurerCode & " and NENDO='" & fiscalYear & "'", "").ToString("#")
            父子家庭.Text = _common.Refer2("地単事業設定", "CD", "NO=5 and TCD=" & prefectureCode & " and HCD=" & insurerCode & " and NENDO='" & fiscalYear & "'", "").ToString("#")
            単独.Text = _common.Refer2("地単事業設定", "CD", "NO=6 and TCD=" & prefectureCode & " and HCD=" & insurerCode & " and NENDO='" & fiscalYear & "'", "").ToString("#")
            その他.Text = _common.Refer2("地単事業設定", "CD", "NO=7 and TCD=" & prefectureCode & " and HCD=" & insurerCode & " and NENDO='" & fiscalYear & "'", "").ToString("#")
            ' All nine business codes come from the same settings table, with NO=1 to 9 picking
            ' the row and the condition restricted by prefecture, insurer and fiscal year. The "#"
            ' format turns a numeric zero into an empty string, so such a code shows as blank
            ' instead of "0".
            OtherTwoCaption.Text = _common.Refer2("地単事業設定", "CD", "NO=8 and TCD=" & prefectureCode & " and HCD=" & insurerCode & " and NENDO='" & fiscalYear & "'", "").ToString("#")
            その他２.Text = _common.Refer2("地単事業設定", "CD", "NO=9 and TCD=" & prefectureCode & " and HCD=" & insurerCode & " and NENDO='" & fiscalYear & "'", "").ToString("#")
            一般.Text = 25

            高齢身障名.Text = _common.Refer("地単事業設定", "事業名", "NO=1 and TCD=" & prefectureCode & " and HCD=" & insurerCode & " and NENDO='" & fiscalYear & "'", "")
            重度身障名.Text = _common.Refer("地単事業設定", "事業名", "NO=2 and TCD=" & prefectureCode & " and HCD=" & insurerCode & " and NENDO='" & fiscalYear & "'", "")
            乳幼児名.Text = _common.Refer("地単事業設定", "事業名", "NO=3 and TCD=" & prefectureCode & " and HCD=" & insurerCode & " and NENDO='" & fiscalYear & "'", "")
            母子家庭名.Text = _common.Refer("地単事業設定", "事業名", "NO=4 and TCD=" & prefectureCode & " and HCD=" & insurerCode & " and NENDO='" & fiscalYear & "'", "")
            父子家庭名.Text = _common.Refer("地単事業設定", "事業名", "NO=5 and TCD=" & prefectureCode & " and HCD=" & insurerCode & " and NENDO='" & fiscalYear & "'", "")
            単独名.Text = _common.Refer("地単事業設定", "事業名", "NO=6 and TCD=" & prefectureCode & " and HCD=" & insurerCode & " and NENDO='" & fiscalYear & "'", "")
            その他名.Text = _common.Refer("地単事業設定", "事業名", "NO=7 and TCD=" & prefectureCode & " and HCD=" & insurerCode & " and NENDO='" & fiscalYear & "'", "")
            ' The business names use the same nine NO conditions as the codes above, but go
            ' through Refer and read the 事業名 column.
            OtherTwoNameCaption.Text = _common.Refer("地単事業設定", "事業名", "NO=8 and TCD=" & prefectureCode & " and HCD=" & insurerCode & " and NENDO='" & fiscalYear & "'", "")
            その他２名.Text = _common.Refer("地単事業設定", "事業名", "NO=9 and TCD=" & prefectureCode & " and HCD=" & insurerCode & " and NENDO='" & fiscalYear & "'", "")
            一般名.Text = "一　般"

            高齢身障_N.Text = 高齢身障.Text
            重度身障_N.Text = 重度身障.Text
            乳幼児_N.Text = 乳幼児.Text
            母子家庭_N.Text = 母子家庭.Text
            父子家庭_N.Text = 父子家庭.Text
            単独_N.Text = 単独.Text
            その他_N.Text = その他.Text
            ' The second block's code labels copy the first block's text instead of querying
            ' again. Any change to how the first block is filled carries over to the second only
            ' because these copies run after it.
            OtherPersonLabel1.Text = OtherTwoCaption.Text
            OtherPersonLabel2.Text = その他２.Text
            一般_N.Text = 一般.Text

            高齢身障名_N.Text = 高齢身障名.Text
            重度身障名_N.Text = 重度身障名.Text
            乳幼児名_N.Text = 乳幼児名.Text
            母子家庭名_N.Text = 母子家庭名.Text
            父子家庭名_N.Text = 父子家庭名.Text
            単独名_N.Text = 単独名.Text
            その他名_N.Text = その他名.Text
            ' The name labels are mirrored the same way. These copies happen once, on first load,
            ' and are not redone on postback.
            OtherPersonNameLabel1.Text = OtherTwoNameCaption.Text
            OtherPersonNameLabel2.Text = その他２名.Text
            一般名_N.Text = 一般名.Text


            ' Data_Set runs after every caption and read-only flag is in place, and before the
            ' focus search. Whatever visibility or ReadOnly state it leaves behind therefore
            ' decides which box gets initial focus.
            Call Data_Set()

            ' The search looks only at the page's top-level controls and their direct children. A
            ' TextBox nested deeper, for example inside a panel within the form, is never
            ' considered.
            For Each ctl As Object In Page.Controls
                ' ctl and item are typed Object, so Controls, Visible, ReadOnly and Focus are
                ' late-bound here. This works only because Option Strict is not turned on in this
                ' file.
                For Each item As Object In ctl.Controls
                    ' The full type name is compared as a string, so only exact TextBox instances
                    ' match. Classes derived from TextBox are skipped.
                    If item.GetType().ToString = "System.Web.UI.WebControls.TextBox" Then
                        ' And evaluates both sides. That causes no harm here, since any item
                        ' reaching this line is a TextBox and has both properties.
                        If item.Visible = True And item.ReadOnly = False Then
                            item.Focus()
                            ' Exit For leaves only the inner loop. The outer loop then moves on to
                            ' the next top-level control, so a later container can also call Focus
                            ' on its first editable TextBox.
                            Exit For

                        End If
                    End If
                Next
            Next

        End If

    End Sub

End Class
