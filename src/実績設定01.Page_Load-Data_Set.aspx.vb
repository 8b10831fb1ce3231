' Sets up the nine-row 実績設定01 entry page and handles values chosen on other screens. On every
' request Page_Load copies the shared parameter object from Session("Param") into page fields. On
' the first request it locks and hides row fields, adds select-on-focus, fills the header labels,
' disables the per-row buttons, and calls Data_Set. Data_Set runs one ODBC query and hands each
' row to Gamen_Set, after which the first editable text box gets focus. On a postback, a pending
' choice in Session("Select") is copied into two named text boxes and its row number is passed to
' the matching follow-up routine.
Imports System.Data.Odbc
Imports System.Web.UI.WebControls

Partial Public Class 実績設定01
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Runs on every request. Session("Param") must already be set, or the user is sent back to
    ''' login. Only the first request builds the screen; a postback only applies a pending choice
    ''' from Session("Select").
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        If Session("Param") Is Nothing Then
            ' Response.Redirect with a single argument ends the response, so the field copies
            ' below never run with an empty _parameters.
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            _parameters = Session("Param")
        End If

        ' A new page instance is created for each request, so these copies are refreshed on
        ' postbacks as well as on the first load.
        guserid = _parameters.guserid
        prefectureCode = _parameters.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
        insurerNumber = _parameters.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
        yearMonth = _parameters.gﾈﾝｹﾞﾂ
        fiscalYear = _parameters.gﾈﾝﾄﾞ

        _division = _parameters.gdiv
        gmenu = _parameters.gmenu
        _category1 = _parameters.gikbn1
        _category2 = _parameters.gikbn2
        _category3 = _parameters.gikbn3
        _subCategory1 = _parameters.gskbn1
        _subCategory2 = _parameters.gskbn2
        _subCategory3 = _parameters.gskbn3

        ' Joins five fixed-width parts into a 17-character key: 4-digit year, 6-digit year and
        ' month, then 2, 3 and 2 digits. For example, prefecture 7, insurer 12 and division 3 add
        ' "07", "012" and "03" after the ten date digits. A value too large for its width widens
        ' the key and shifts every later part.
        _checkKey = fiscalYear.ToString("yyyy") &
                  yearMonth.ToString("yyyyMM") &
                  prefectureCode.ToString("d2") &
                  insurerNumber.ToString("d3") &
                  _division.ToString("d2")

        ' Everything down to the focus loop runs only on the first request. It relies on view
        ' state to keep the ReadOnly, Visible and attribute settings on later postbacks.
        If IsPostBack = False Then
            戻るボタン.OnClientClick = "return confirm('データの登録がされていません。よろしいですか？');"
            ' In each of the nine rows, the code, name and category-name boxes and the four 調整率
            ' boxes are read-only. The four 給付割合 boxes and the NO box are also hidden. The 大CD,
            ' 中CD and 小CD boxes are not made read-only here. Rows 06 to 09 list the same settings
            ' in a different order.
            NENDO.Visible = False
            CD01.ReadOnly = True
            事業名01.ReadOnly = True
            該当１号２号区分01.ReadOnly = True
            該当１号２号名01.ReadOnly = True
            大区分名01.ReadOnly = True
            中区分名01.ReadOnly = True
            調整率101.ReadOnly = True
            調整率201.ReadOnly = True
            調整率301.ReadOnly = True
            調整率401.ReadOnly = True
            給付割合201.ReadOnly = True
            給付割合201.Visible = False
            給付割合301.ReadOnly = True
            給付割合301.Visible = False
            給付割合401.ReadOnly = True
            給付割合401.Visible = False
            給付割合101.ReadOnly = True
            給付割合101.Visible = False
            ' The NO box of each row is kept but hidden. Controls with Visible False are not
            ' rendered to the browser.
            NO01.ReadOnly = True
            NO01.Visible = False

            CD02.ReadOnly = True
            事業名02.ReadOnly = True
            該当１号２号区分02.ReadOnly = True
            該当１号２号名02.ReadOnly = True
            大区分名02.ReadOnly = True
            中区分名02.ReadOnly = True
            調整率102.ReadOnly = True
            調整率202.ReadOnly = True
            調整率302.ReadOnly = True
            調整率402.ReadOnly = True
            給付割合202.ReadOnly = True
            給付割合202.Visible = False
            給付割合302.ReadOnly = True
            給付割合302.Visible = False
            給付割合402.ReadOnly = True
            給付割合402.Visible = False
            給付割合102.ReadOnly = True
            給付割合102.Visible = False
            NO02.ReadOnly = True
            NO02.Visible = False

            CD03.ReadOnly = True
            事業名03.ReadOnly = True
            該当１号２号区分03.ReadOnly = True
            該当１号２号名03.ReadOnly = True
            大区分名03.ReadOnly = True
            中区分名03.ReadOnly = True
            調整率103.ReadOnly = True
            調整率203.ReadOnly = True
            調整率303.ReadOnly = True
            調整率403.ReadOnly = True
            給付割合203.ReadOnly = True
            給付割合203.Visible = False
            給付割合303.ReadOnly = True
            給付割合303.Visible = False
            給付割合403.ReadOnly = True
            給付割合403.Visible = False
            給付割合103.ReadOnly = True
            給付割合103.Visible = False
            No03.ReadOnly = True
            No03.Visible = False

            CD04.ReadOnly = True
            事業名04.ReadOnly = True
            該当１号２号区分04.ReadOnly = True
            該当１号２号名04.ReadOnly = True
            大区分名04.ReadOnly = True
            中区分名04.ReadOnly = True
            調整率104.ReadOnly = True
            調整率204.ReadOnly = True
            調整率304.ReadOnly = True
            調整率404.ReadOnly = True
            給付割合204.ReadOnly = True
            給付割合204.Visible = False
            給付割合304.ReadOnly = True
            給付割合304.Visible = False
            給付割合404.ReadOnly = True
            給付割合404.Visible = False
            給付割合104.ReadOnly = True
            給付割合104.Visible = False
            No04.ReadOnly = True
            No04.Visible = False

            CD05.ReadOnly = True
            事業名05.ReadOnly = True
            該当１号２号区分05.ReadOnly = True
            該当１号２号名05.ReadOnly = True
            大区分名05.ReadOnly = True
            中区分名05.ReadOnly = True
            調整率105.ReadOnly = True
            調整率205.ReadOnly = True
            調整率305.ReadOnly = True
            調整率405.ReadOnly = True
            給付割合205.ReadOnly = True
            給付割合205.Visible = False
            給付割合305.ReadOnly = True
            給付割合305.Visible = False
            給付割合405.ReadOnly = True
            給付割合405.Visible = False
            給付割合105.ReadOnly = True
            給付割合105.Visible = False
            No05.ReadOnly = True
            No05.Visible = False

            給付割合206.ReadOnly = True
            給付割合206.Visible = False
            給付割合306.ReadOnly = True
            給付割合306.Visible = False

            CD06.ReadOnly = True
            事業名06.ReadOnly = True
            該当１号２号区分06.ReadOnly = True
            該当１号２号名06.ReadOnly = True
            大区分名06.ReadOnly = True
            中区分名06.ReadOnly = True
            調整率106.ReadOnly = True
            調整率206.ReadOnly = True
            給付割合406.ReadOnly = True
            給付割合406.Visible = False

            調整率306.ReadOnly = True
            調整率406.ReadOnly = True
            給付割合106.ReadOnly = True
            給付割合106.Visible = False
            No06.ReadOnly = True
            No06.Visible = False

            給付割合207.ReadOnly = True
            給付割合207.Visible = False
            給付割合307.ReadOnly = True
            給付割合307.Visible = False
            給付割合407.ReadOnly = True
            給付割合407.Visible = False
            給付割合107.ReadOnly = True
            給付割合107.Visible = False
            CD07.ReadOnly = True
            事業名07.ReadOnly = True
            該当１号２号区分07.ReadOnly = True
            該当１号２号名07.ReadOnly = True
            大区分名07.ReadOnly = True
            中区分名07.ReadOnly = True
            調整率107.ReadOnly = True
            調整率207.ReadOnly = True
            調整率307.ReadOnly = True
            調整率407.ReadOnly = True
            No07.ReadOnly = True
            No07.Visible = False

            給付割合208.ReadOnly = True
            給付割合208.Visible = False
            給付割合308.ReadOnly = True
            給付割合308.Visible = False
            給付割合408.ReadOnly = True
            給付割合408.Visible = False
            給付割合108.ReadOnly = True
            給付割合108.Visible = False

            CD08.ReadOnly = True
            事業名08.ReadOnly = True
            該当１号２号区分08.ReadOnly = True
            該当１号２号名08.ReadOnly = True
            大区分名08.ReadOnly = True
            中区分名08.ReadOnly = True
            調整率108.ReadOnly = True
            調整率208.ReadOnly = True
            調整率308.ReadOnly = True
            調整率408.ReadOnly = True
            No08.ReadOnly = True
            No08.Visible = False

            給付割合209.ReadOnly = True
            給付割合209.Visible = False
            給付割合309.ReadOnly = True
            給付割合309.Visible = False
            給付割合409.ReadOnly = True
            給付割合409.Visible = False
            給付割合109.ReadOnly = True
            給付割合109.Visible = False

            CD09.ReadOnly = True
            事業名09.ReadOnly = True
            該当１号２号区分09.ReadOnly = True
            該当１号２号名09.ReadOnly = True
            大区分名09.ReadOnly = True
            中区分名09.ReadOnly = True
            調整率109.ReadOnly = True
            調整率209.ReadOnly = True
            調整率309.ReadOnly = True
            調整率409.ReadOnly = True
            NO09.ReadOnly = True
            NO09.Visible = False

            'フォーカス設定
            CD01.Attributes.Add("onfocus", "this.select();")
            事業名01.Attributes.Add("onfocus", "this.select();")
            該当１号２号区分01.Attributes.Add("onfocus", "this.select();")
            該当１号２号名01.Attributes.Add("onfocus", "this.select();")
            大CD01.Attributes.Add("onfocus", "this.select();")
            大区分名01.Attributes.Add("onfocus", "this.select();")
            中CD01.Attributes.Add("onfocus", "this.select();")
            中区分名01.Attributes.Add("onfocus", "this.select();")
            小CD101.Attributes.Add("onfocus", "this.select();")
            調整率101.Attributes.Add("onfocus", "this.select();")
            小CD201.Attributes.Add("onfocus", "this.select();")
            調整率201.Attributes.Add("onfocus", "this.select();")
            小CD301.Attributes.Add("onfocus", "this.select();")
            調整率301.Attributes.Add("onfocus", "this.select();")
            小CD401.Attributes.Add("onfocus", "this.select();")
            調整率401.Attributes.Add("onfocus", "this.select();")
            給付割合201.Attributes.Add("onfocus", "this.select();")
            給付割合301.Attributes.Add("onfocus", "this.select();")
            給付割合401.Attributes.Add("onfocus", "this.select();")
            給付割合101.Attributes.Add("onfocus", "this.select();")
            NO01.Attributes.Add("onfocus", "this.select();")

            CD02.Attributes.Add("onfocus", "this.select();")
            事業名02.Attributes.Add("onfocus", "this.select();")
            該当１号２号区分02.Attributes.Add("onfocus", "this.select();")
            該当１号２号名02.Attributes.Add("onfocus", "this.select();")
            大CD02.Attributes.Add("onfocus", "this.select();")
            大区分名02.Attributes.Add("onfocus", "this.select();")
            中CD02.Attributes.Add("onfocus", "this.select();")
            中区分名02.Attributes.Add("onfocus", "this.select();")
            小CD102.Attributes.Add("onfocus", "this.select();")
            調整率102.Attributes.Add("onfocus", "this.select();")
            小CD202.Attributes.Add("onfocus", "this.select();")
            調整率202.Attributes.Add("onfocus", "this.select();")
            小CD302.Attributes.Add("onfocus", "this.select();")
            調整率302.Attributes.Add("onfocus", "this.select();")
            小CD402.Attributes.Add("onfocus", "this.select();")
            調整率402.Attributes.Add("onfocus", "this.select();")
            給付割合202.Attributes.Add("onfocus", "this.select();")
            給付割合302.Attributes.Add("onfocus", "this.select();")
            給付割合402.Attributes.Add("onfocus", "this.select();")
            給付割合102.Attributes.Add("onfocus", "this.select();")
            NO02.Attributes.Add("onfocus", "this.select();")

            CD03.Attributes.Add("onfocus", "this.select();")
            事業名03.Attributes.Add("onfocus", "this.select();")
            該当１号２号区分03.Attributes.Add("onfocus", "this.select();")
            該当１号２号名03.Attributes.Add("onfocus", "this.select();")
            大CD03.Attributes.Add("onfocus", "this.select();")
            大区分名03.Attributes.Add("onfocus", "this.select();")
            中CD03.Attributes.Add("onfocus", "this.select();")
            中区分名03.Attributes.Add("onfocus", "this.select();")
            小CD103.Attributes.Add("onfocus", "this.select();")
            調整率103.Attributes.Add("onfocus", "this.select();")
            小CD203.Attributes.Add("onfocus", "this.select();")
            調整率203.Attributes.Add("onfocus", "this.select();")
            小CD303.Attributes.Add("onfocus", "this.select();")
            調整率303.Attributes.Add("onfocus", "this.select();")
            小CD403.Attributes.Add("onfocus", "this.select();")
            調整率403.Attributes.Add("onfocus", "this.select();")
            給付割合203.Attributes.Add("onfocus", "this.select();")
            給付割合303.Attributes.Add("onfocus", "this.select();")
            給付割合403.Attributes.Add("onfocus", "this.select();")
            給付割合103.Attributes.Add("onfocus", "this.select();")
            No03.Attributes.Add("onfocus", "this.select();")

            CD04.Attributes.Add("onfocus", "this.select();")
            事業名04.Attributes.Add("onfocus", "this.select();")
            該当１号２号区分04.Attributes.Add("onfocus", "this.select();")
            該当１号２号名04.Attributes.Add("onfocus", "this.select();")
            大CD04.Attributes.Add("onfocus", "this.select();")
            大区分名04.Attributes.Add("onfocus", "this.select();")
            中CD04.Attributes.Add("onfocus", "this.select();")
            中区分名04.Attributes.Add("onfocus", "this.select();")
            小CD104.Attributes.Add("onfocus", "this.select();")
            調整率104.Attributes.Add("onfocus", "this.select();")
            小CD204.Attributes.Add("onfocus", "this.select();")
            調整率204.Attributes.Add("onfocus", "this.select();")
            小CD304.Attributes.Add("onfocus", "this.select();")
            調整率304.Attributes.Add("onfocus", "this.select();")
            小CD404.Attributes.Add("onfocus", "this.select();")
            調整率404.Attributes.Add("onfocus", "this.select();")
            給付割合204.Attributes.Add("onfocus", "this.select();")
            給付割合304.Attributes.Add("onfocus", "this.select();")
            給付割合404.Attributes.Add("onfocus", "this.select();")
            給付割合104.Attributes.Add("onfocus", "this.select();")
            No04.Attributes.Add("onfocus", "this.select();")

            CD05.Attributes.Add("onfocus", "this.select();")
            事業名05.Attributes.Add("onfocus", "this.select();")
            該当１号２号区分05.Attributes.Add("onfocus", "this.select();")
            該当１号２号名05.Attributes.Add("onfocus", "this.select();")
            大CD05.Attributes.Add("onfocus", "this.select();")
            大区分名05.Attributes.Add("onfocus", "this.select();")
            中CD05.Attributes.Add("onfocus", "this.select();")
            中区分名05.Attributes.Add("onfocus", "this.select();")
            小CD105.Attributes.Add("onfocus", "this.select();")
            調整率105.Attributes.Add("onfocus", "this.select();")
            小CD205.Attributes.Add("onfocus", "this.select();")
            調整率205.Attributes.Add("onfocus", "this.select();")
            小CD305.Attributes.Add("onfocus", "this.select();")
            調整率305.Attributes.Add("onfocus", "this.select();")
            小CD405.Attributes.Add("onfocus", "this.select();")
            調整率405.Attributes.Add("onfocus", "this.select();")
            給付割合205.Attributes.Add("onfocus", "this.select();")
            給付割合305.Attributes.Add("onfocus", "this.select();")
            給付割合405.Attributes.Add("onfocus", "this.select();")
            給付割合105.Attributes.Add("onfocus", "this.select();")
            No05.Attributes.Add("onfocus", "this.select();")

            給付割合206.Attributes.Add("onfocus", "this.select();")
            給付割合306.Attributes.Add("onfocus", "this.select();")

            CD06.Attributes.Add("onfocus", "this.select();")
            事業名06.Attributes.Add("onfocus", "this.select();")
            該当１号２号区分06.Attributes.Add("onfocus", "this.select();")
            該当１号２号名06.Attributes.Add("onfocus", "this.select();")
            大CD06.Attributes.Add("onfocus", "this.select();")
            大区分名06.Attributes.Add("onfocus", "this.select();")
            中CD06.Attributes.Add("onfocus", "this.select();")
            中区分名06.Attributes.Add("onfocus", "this.select();")
            小CD106.Attributes.Add("onfocus", "this.select();")
            調整率106.Attributes.Add("onfocus", "this.select();")
            小CD206.Attributes.Add("onfocus", "this.select();")
            調整率206.Attributes.Add("onfocus", "this.select();")
            給付割合406.Attributes.Add("onfocus", "this.select();")
            小CD306.Attributes.Add("onfocus", "this.select();")
            調整率306.Attributes.Add("onfocus", "this.select();")
            小CD406.Attributes.Add("onfocus", "this.select();")
            調整率406.Attributes.Add("onfocus", "this.select();")
            給付割合106.Attributes.Add("onfocus", "this.select();")
            No06.Attributes.Add("onfocus", "this.select();")

            給付割合207.Attributes.Add("onfocus", "this.select();")
            給付割合307.Attributes.Add("onfocus", "this.select();")
            給付割合407.Attributes.Add("onfocus", "this.select();")
            給付割合107.Attributes.Add("onfocus", "this.select();")
            CD07.Attributes.Add("onfocus", "this.select();")
            事業名07.Attributes.Add("onfocus", "this.select();")
            該当１号２号区分07.Attributes.Add("onfocus", "this.select();")
            該当１号２号名07.Attributes.Add("onfocus", "this.select();")
            大CD07.Attributes.Add("onfocus", "this.select();")
            大区分名07.Attributes.Add("onfocus", "this.select();")
            中CD07.Attributes.Add("onfocus", "this.select();")
            中区分名07.Attributes.Add("onfocus", "this.select();")
            小CD107.Attributes.Add("onfocus", "this.select();")
            調整率107.Attributes.Add("onfocus", "this.select();")
            小CD207.Attributes.Add("onfocus", "this.select();")
            調整率207.Attributes.Add("onfocus", "this.select();")
            小CD307.Attributes.Add("onfocus", "this.select();")
            調整率307.Attributes.Add("onfocus", "this.select();")
            小CD407.Attributes.Add("onfocus", "this.select();")
            調整率407.Attributes.Add("onfocus", "this.select();")
            No07.Attributes.Add("onfocus", "this.select();")

            給付割合208.Attributes.Add("onfocus", "this.select();")
            給付割合308.Attributes.Add("onfocus", "this.select();")
            給付割合408.Attributes.Add("onfocus", "this.select();")
            給付割合108.Attributes.Add("onfocus", "this.select();")
            CD08.Attributes.Add("onfocus", "this.select();")
            事業名08.Attributes.Add("onfocus", "this.select();")
            該当１号２号区分08.Attributes.Add("onfocus", "this.select();")
            該当１号２号名08.Attributes.Add("onfocus", "this.select();")
            大CD08.Attributes.Add("onfocus", "this.select();")
            大区分名08.Attributes.Add("onfocus", "this.select();")
            中CD08.Attributes.Add("onfocus", "this.select();")
            中区分名08.Attributes.Add("onfocus", "this.select();")
            小CD108.Attributes.Add("onfocus", "this.select();")
            調整率108.Attributes.Add("onfocus", "this.select();")
            小CD208.Attributes.Add("onfocus", "this.select();")
            調整率208.Attributes.Add("onfocus", "this.select();")
            小CD308.Attributes.Add("onfocus", "this.select();")
            調整率308.Attributes.Add("onfocus", "this.select();")
            小CD408.Attributes.Add("onfocus", "this.select();")
            調整率408.Attributes.Add("onfocus", "this.select();")
            No08.Attributes.Add("onfocus", "this.select();")

            給付割合209.Attributes.Add("onfocus", "this.select();")
            給付割合309.Attributes.Add("onfocus", "this.select();")
            給付割合409.Attributes.Add("onfocus", "this.select();")
            給付割合109.Attributes.Add("onfocus", "this.select();")
            CD09.Attributes.Add("onfocus", "this.select();")
            事業名09.Attributes.Add("onfocus", "this.select();")
            該当１号２号区分09.Attributes.Add("onfocus", "this.select();")
            該当１号２号名09.Attributes.Add("onfocus", "this.select();")
            大CD09.Attributes.Add("onfocus", "this.select();")
            大区分名09.Attributes.Add("onfocus", "this.select();")
            中CD09.Attributes.Add("onfocus", "this.select();")
            中区分名09.Attributes.Add("onfocus", "this.select();")
            小CD109.Attributes.Add("onfocus", "this.select();")
            調整率109.Attributes.Add("onfocus", "this.select();")
            小CD209.Attributes.Add("onfocus", "this.select();")
            調整率209.Attributes.Add("onfocus", "this.select();")
            小CD309.Attributes.Add("onfocus", "this.select();")
            調整率309.Attributes.Add("onfocus", "this.select();")
            小CD409.Attributes.Add("onfocus", "this.select();")
            調整率409.Attributes.Add("onfocus", "this.select();")
            NO09.Attributes.Add("onfocus", "this.select();")

            ' The codes are zero-padded before use because the same text is placed in the Refer
            ' condition. Prefecture 5 gives "05", so the condition becomes "TCD = 05". An empty
            ' result string leaves the name label blank.
            TCD.Text = prefectureCode.ToString("00")
            TNM.Text = _commonUtilities.Refer("都道府県ﾏｽﾀ", "TNM", "TCD = " & TCD.Text, "")
            ' The insurer number is padded to three digits, for example 7 becomes "007", and used
            ' the same way against 保険者マスタ.
            HCD.Text = insurerNumber.ToString("000")
            HNM.Text = _commonUtilities.Refer("保険者マスタ", "HNM", "HCD = " & HCD.Text, "")
            ' GetWareki receives an 8-digit yyyyMMdd string, and "年度" is appended to its result.
            ' NENDO is hidden above, so only NENDO_R shows this kind of text.
            NENDO.Text = _commonUtilities.GetWareki(fiscalYear.ToString("yyyyMMdd")) & "年度"
            ' NENDO_R converts the date five months after fiscalYear. A fiscalYear in month 8 or
            ' later moves into the next calendar year before the conversion.
            NENDO_R.Text = _commonUtilities.GetWareki(DateAdd("m", 5, fiscalYear).ToString("yyyyMMdd")) & "年度"

            ' Disables six buttons for each row, 54 in all. For row 3 these are コード設定03, 調整率設定03
            ' and 調整率設定31 to 34. A missing button makes FindControl return Nothing, and setting
            ' Enabled on it throws.
            For ii01 As Integer = 1 To 9
                ' ToString("00") pads the row number, so row 1 gives コード設定01. The four buttons
                ' below use the unpadded digit followed by 1 to 4, for example 調整率設定11.
                CType(FindControl("コード設定" & ii01.ToString("00")), Button).Enabled = False
                CType(FindControl("調整率設定" & ii01.ToString("00")), Button).Enabled = False
                CType(FindControl("調整率設定" & ii01.ToString("0") & "1"), Button).Enabled = False
                CType(FindControl("調整率設定" & ii01.ToString("0") & "2"), Button).Enabled = False
                CType(FindControl("調整率設定" & ii01.ToString("0") & "3"), Button).Enabled = False
                CType(FindControl("調整率設定" & ii01.ToString("0") & "4"), Button).Enabled = False
            Next

            'データセット
            Data_Set()

            ' Searches only the page's top-level controls and their direct children. It uses late
            ' binding on Object, so ReadOnly and Focus are resolved at run time.
            For Each obj As Object In Page.Controls
                For Each obj2 As Object In obj.Controls
                    ' The exact type name is compared, so classes derived from TextBox are
                    ' skipped.
                    If obj2.GetType().ToString() = "System.Web.UI.WebControls.TextBox" Then
                        ' Only a box that is both shown and editable qualifies. Read-only boxes
                        ' and hidden 給付割合 and NO boxes are passed over.
                        If obj2.Visible = True And obj2.ReadOnly = False Then
                            obj2.Focus()
                            ' Exit For leaves only the inner loop. Each top-level container can
                            ' therefore call Focus on its first qualifying box, and the last Focus
                            ' call made decides.
                            Exit For
                        End If
                    End If
                Next
            Next

        Else
            ' Session("Select") holds a choice returned from another screen. gSelItem1 and
            ' gSelItem2 are control IDs on this page, and gSelData1 and gSelData2 are the values
            ' to write into them.
            If Not Session("Select") Is Nothing Then
                _selection = Session("Select")
                ' VB string comparison treats vbNullString and "" as equal. An empty gSelData1
                ' therefore means nothing to apply, and the session entry is just cleared at the
                ' end.
                If _selection.gSelData1 <> vbNullString Then
                    ' Both IDs must name TextBox controls on this page. Otherwise CType on Nothing
                    ' or a different control type throws.
                    CType(FindControl(_selection.gSelItem1), TextBox).Text = _selection.gSelData1
                    CType(FindControl(_selection.gSelItem2), TextBox).Text = _selection.gSelData2
                    _selection.gSelData1 = ""       '反映した選択を続く選択画面へ持ち越さない
                    ' The row number comes from what is left of the ID after the prefix is
                    ' removed. "大CD04" leaves "04", and Val gives 4. A remainder that is not
                    ' numeric gives 0.
                    If _selection.gSelItem1.IndexOf("大CD") >= 0 Then
                        Dim ix01 As Integer = Val(_selection.gSelItem1.Replace("大CD", ""))
                        ' The choice is removed before the follow-up call so the same selection is
                        ' not applied again on the next postback.
                        Session("Select") = Nothing
                        '中区分名
                        中CD設定(ix01)
                        ' Exit Sub skips the 小CD checks and the final clear, which the 大CD path
                        ' does not need.
                        Exit Sub
                    ElseIf _selection.gSelItem1.IndexOf("中CD") >= 0 Then
                        ' The 中CD path has no Exit Sub. After 小CD設定 returns, the 小CD checks below
                        ' do not match an ID containing "中CD", so control reaches the final clear.
                        Dim ix01 As Integer = Val(_selection.gSelItem1.Replace("中CD", ""))
                        Session("Select") = Nothing
                        '小区分
                        小CD設定(ix01)
                    End If

                    ' This path is taken only when gSelRen is 1. For "小CD107", removing "小CD1"
                    ' leaves "07", so 調整率設定2 gets row 7. With any other gSelRen, no follow-up runs
                    ' and the choice is simply cleared.
                    If _selection.gSelItem1.IndexOf("小CD1") >= 0 And _selection.gSelRen = 1 Then
                        Dim ix01 As Integer = Val(_selection.gSelItem1.Replace("小CD1", ""))
                        Session("Select") = Nothing
                        '調整率設定2
                        調整率設定2(ix01)
                        Exit Sub
                    ElseIf _selection.gSelItem1.IndexOf("小CD2") >= 0 And _selection.gSelRen = 1 Then
                        Dim ix01 As Integer = Val(_selection.gSelItem1.Replace("小CD2", ""))
                        Session("Select") = Nothing
                        '調整率設定3
                        調整率設定3(ix01)
                        Exit Sub
                    ElseIf _selection.gSelItem1.IndexOf("小CD3") >= 0 And _selection.gSelRen = 1 Then
                        Dim ix01 As Integer = Val(_selection.gSelItem1.Replace("小CD3", ""))
                        Session("Select") = Nothing
                        '調整率設定4
                        調整率設定4(ix01)
                        Exit Sub
                    End If

                End If
                ' Clears the choice whether or not it was applied, so a stale selection is not
                ' reused on a later postback.
                Session("Select") = Nothing
            End If
        End If

    End Sub

    ''' <summary>
    ''' Returns True only when the connection, query and every Gamen_Set call finish without an
    ''' exception. An empty result still counts as success. Page_Load ignores the return value.
    ''' </summary>
    Private Function Data_Set() As Boolean
        Dim dbReader As OdbcDataReader = Nothing
        Dim strSQL As String = ""
        Dim odbcDB As OdbcDatabase = New OdbcDatabase
        Dim sFlg As Boolean = False

        ' Sql_Select_Set is called outside the Try, so an exception thrown while building the SQL
        ' is not reported through JMsgBox.
        strSQL = Sql_Select_Set()

        Try

            ' Opens the ODBC connection named "kokuho". Both the success path and the Catch path
            ' call Disconnect.
            odbcDB.Connect("kokuho")

            ' If ExecuteSql2 returns Nothing, the HasRows call below throws and the Catch path
            ' reports it.
            dbReader = odbcDB.ExecuteSql2(strSQL, -1)

            If dbReader.HasRows Then
                ' Gamen_Set is called once for each row in the order the query returns them. Any
                ' write it makes to controls replaces the defaults set earlier in Page_Load.
                While dbReader.Read()
                    Gamen_Set(dbReader)
                End While
            End If
            ' The connection is closed before the reader is disposed, on both the success and
            ' failure paths.
            odbcDB.Disconnect()
            dbReader.Dispose()
            sFlg = True
        Catch ex As Exception
            ' The error is shown with the method name and the exception message, and the method
            ' returns False instead of passing the exception on to Page_Load.
            JMsgBox("Data_Set", ex.Message)
            ' dbReader stays Nothing if the failure happened before ExecuteSql2 returned, so it is
            ' disposed only when it was set.
            If dbReader IsNot Nothing Then dbReader.Dispose()
            odbcDB.Disconnect()
        End Try

        Return sFlg
    End Function

End Class
