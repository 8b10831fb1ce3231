' Prepares a Web Forms data-entry page that holds nine numbered rows of text boxes (suffixes 01 to
' 09) plus column and grand totals. On every request Page_Load restores the parameter structure
' from session state, or sends the user to the login page with a timeout flag when it is gone,
' then copies its values into page fields, builds a composite check key and picks up the
' update-check keys from session. Only on the first, non-postback request does it lock and hide
' helper boxes, add select-on-focus script and confirm dialogs, fill the header labels, call
' Data_Set and move focus to the first editable text box. The order matters: the parameter fields
' must be filled before the key and labels are built from them, and Data_Set runs before the focus
' search so that search sees the state Data_Set leaves behind.
Imports System.Web.UI
Imports BRINOVAN.ClsCommon
Imports System.ComponentModel

Partial Public Class 基本設定
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Runs through Handles Me.Load on every request, both the first GET and each postback. Only
    ''' the part inside the IsPostBack check is limited to the first request; everything above it
    ''' repeats on every round trip.
    ''' </summary>
    Protected Sub Page_Load(sender As Object, e As System.EventArgs) Handles Me.Load


        ' Both loop variables are declared As Object, so the focus loop at the end uses late
        ' binding. That lets it read ReadOnly and call Focus on an item typed only as Object. The
        ' base Control type has no ReadOnly member, so typing these variables as Control would
        ' stop that loop from compiling.
        Dim item, itm As Object


        ' Session("Param") is the only source of the page parameters. If the session has expired
        ' or the page is opened without going through the previous screen, there is nothing to
        ' restore, and the user must log in again.
        If Session("Param") Is Nothing Then
            ' Response.Redirect with a single argument ends the current response, so the field
            ' copies below never run with a missing parameter structure. The query string flags
            ' the redirect as a timeout for the login page.
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            ' The session value comes back as Object and is assigned straight to the structure
            ' field. A value of any other type stored under this key would fail here at run time
            ' rather than later in the method.
            _parameterStruct = Session("Param")
        End If

        ' These copies run on every request, postbacks included, so the fields always match the
        ' current session even if another page changed Session("Param") in the meantime. Code
        ' elsewhere in the class should read these fields, not the session.
        guserid = _parameterStruct.guserid
        prefectureNumber = _parameterStruct.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
        insurerNumber = _parameterStruct.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
        yearMonth = _parameterStruct.gﾈﾝｹﾞﾂ
        fiscalYear = _parameterStruct.gﾈﾝﾄﾞ
        ' The division, classification codes and selection codes are copied one by one under
        ' plainer names. A new member added to the parameter structure is not visible to this page
        ' until it is copied here too.
        _division = _parameterStruct.gdiv
        gmenu = _parameterStruct.gmenu
        _classificationCode1 = _parameterStruct.gikbn1
        _classificationCode2 = _parameterStruct.gikbn2
        _classificationCode3 = _parameterStruct.gikbn3
        _selectionCode1 = _parameterStruct.gskbn1
        _selectionCode2 = _parameterStruct.gskbn2
        _selectionCode3 = _parameterStruct.gskbn3

        ' Builds a fixed-width key from five parameters: a four-digit year, a six-digit year and
        ' month, the prefecture number padded to two digits, the insurer number padded to three
        ' and the division padded to two. For example, prefecture 5, insurer 12 and division 1 add
        ' "05", "012" and "01", so the key ends in "0501201" and has 17 characters in all. The
        ' formats "d2" and "d3" give minimum widths, so a larger number makes the key longer
        ' rather than cutting it short.
        _checkKey = fiscalYear.ToString("yyyy") + yearMonth.ToString("yyyyMM") + prefectureNumber.ToString("d2") + insurerNumber.ToString("d3") + _division.ToString("d2")

        '更新チェック用（前画面から）
        If Session("UpdChk") IsNot Nothing Then
            ' The update-check keys are replaced only when the previous screen left them in
            ' session. When the entry is absent, _updateCheckKeys keeps whatever value it already
            ' holds and is not cleared.
            _updateCheckKeys = Session("UpdChk")
        End If

        ' Everything from here to the end of the If runs only on the first request. ReadOnly,
        ' Visible and added Attributes on web controls are kept in view state, so these settings
        ' survive postbacks without being set again, as long as view state stays enabled for the
        ' controls.
        If IsPostBack = False Then

            戻るボタン.OnClientClick = "return confirm('データの登録がされていません。よろしいですか？');"
            前年転記.OnClientClick = "return confirm('前年度の内容を全て転記しますが、よろしいですか？');"
            地単給付割合.ReadOnly = True
            被保険者数W501.ReadOnly = True
            被保険者数W501.Visible = False
            被保険者数W401.ReadOnly = True
            被保険者数W401.Visible = False
            被保険者数W301.ReadOnly = True
            被保険者数W301.Visible = False
            被保険者数W201.ReadOnly = True
            被保険者数W201.Visible = False
            被保険者数W101.ReadOnly = True
            被保険者数W101.Visible = False

            給付割合1SAV01.ReadOnly = True
            給付割合1SAV01.Visible = False
            給付割合3SAV01.ReadOnly = True
            給付割合3SAV01.Visible = False
            給付割合4SAV01.ReadOnly = True
            給付割合4SAV01.Visible = False
            給付割合5SAV01.ReadOnly = True
            給付割合5SAV01.Visible = False

            被保数横計01.ReadOnly = True
            現物償還区分名01.ReadOnly = True
            該当１号２号区分01.ReadOnly = True
            該当１号２号名01.ReadOnly = True
            ' Each row ends with the same pattern, so NO01 is made read-only and then hidden. A
            ' control with Visible set to False is not rendered to the browser at all, and its
            ' value only travels between requests through view state.
            NO01.ReadOnly = True
            ' The W boxes, the SAV boxes and this one share that treatment in every row: they are
            ' never drawn in the page, but server code can still read and write them. The four SAV
            ' boxes exist for rate numbers 1, 3, 4 and 5 in each row.
            NO01.Visible = False
            '-----------------------------------------------

            被保険者数W302.ReadOnly = True
            被保険者数W302.Visible = False
            被保険者数W202.ReadOnly = True
            被保険者数W202.Visible = False
            被保険者数W502.ReadOnly = True
            被保険者数W502.Visible = False
            被保険者数W402.ReadOnly = True
            被保険者数W402.Visible = False
            被保険者数W102.ReadOnly = True
            被保険者数W102.Visible = False

            給付割合1SAV02.ReadOnly = True
            給付割合1SAV02.Visible = False
            給付割合3SAV02.ReadOnly = True
            給付割合3SAV02.Visible = False
            給付割合4SAV02.ReadOnly = True
            給付割合4SAV02.Visible = False
            給付割合5SAV02.ReadOnly = True
            給付割合5SAV02.Visible = False
            被保数横計02.ReadOnly = True
            現物償還区分名02.ReadOnly = True
            該当１号２号区分02.ReadOnly = True
            該当１号２号名02.ReadOnly = True
            ' Row 02 repeats the row 01 settings with the 02 suffix. Any change to one row's
            ' controls has to be copied to all nine rows, because no loop produces them.
            NO02.ReadOnly = True
            NO02.Visible = False

            '-----------------------------------------------

            被保険者数W103.ReadOnly = True
            被保険者数W103.Visible = False
            被保険者数W203.ReadOnly = True
            被保険者数W203.Visible = False
            被保険者数W503.ReadOnly = True
            被保険者数W503.Visible = False
            被保険者数W303.ReadOnly = True
            被保険者数W303.Visible = False
            被保険者数W403.ReadOnly = True
            被保険者数W403.Visible = False

            給付割合1SAV03.ReadOnly = True
            給付割合1SAV03.Visible = False
            給付割合3SAV03.ReadOnly = True
            給付割合3SAV03.Visible = False
            給付割合4SAV03.ReadOnly = True
            給付割合4SAV03.Visible = False
            給付割合5SAV03.ReadOnly = True
            給付割合5SAV03.Visible = False
            被保数横計03.ReadOnly = True
            現物償還区分名03.ReadOnly = True
            該当１号２号区分03.ReadOnly = True
            該当１号２号名03.ReadOnly = True
            ' In row 03 the W boxes are listed in a different order than in row 01. Each statement
            ' is independent, so the order has no effect.
            NO03.ReadOnly = True
            NO03.Visible = False

            '-----------------------------------------------

            被保険者数W304.ReadOnly = True
            被保険者数W304.Visible = False
            被保険者数W404.ReadOnly = True
            被保険者数W404.Visible = False
            被保険者数W504.ReadOnly = True
            被保険者数W504.Visible = False
            被保険者数W104.ReadOnly = True
            被保険者数W104.Visible = False
            被保険者数W204.ReadOnly = True
            被保険者数W204.Visible = False

            給付割合1SAV04.ReadOnly = True
            給付割合1SAV04.Visible = False
            給付割合3SAV04.ReadOnly = True
            給付割合3SAV04.Visible = False
            給付割合4SAV04.ReadOnly = True
            給付割合4SAV04.Visible = False
            給付割合5SAV04.ReadOnly = True
            給付割合5SAV04.Visible = False
            被保数横計04.ReadOnly = True
            現物償還区分名04.ReadOnly = True
            該当１号２号区分04.ReadOnly = True
            該当１号２号名04.ReadOnly = True
            ' Row 04 follows the same pattern. The horizontal total, the two name boxes and the
            ' category box stay visible but read-only. ASP.NET does not take posted values for a
            ' read-only TextBox, so text that client script writes into these boxes is not seen by
            ' the server on postback.
            NO04.ReadOnly = True
            NO04.Visible = False


            '-----------------------------------------------

            被保険者数W505.ReadOnly = True
            被保険者数W505.Visible = False
            被保険者数W305.ReadOnly = True
            被保険者数W305.Visible = False
            被保険者数W105.ReadOnly = True
            被保険者数W105.Visible = False
            被保険者数W205.ReadOnly = True
            被保険者数W205.Visible = False
            被保険者数W405.ReadOnly = True
            被保険者数W405.Visible = False

            給付割合1SAV05.ReadOnly = True
            給付割合1SAV05.Visible = False
            給付割合3SAV05.ReadOnly = True
            給付割合3SAV05.Visible = False
            給付割合4SAV05.ReadOnly = True
            給付割合4SAV05.Visible = False
            給付割合5SAV05.ReadOnly = True
            給付割合5SAV05.Visible = False
            被保数横計05.ReadOnly = True
            現物償還区分名05.ReadOnly = True
            該当１号２号区分05.ReadOnly = True
            該当１号２号名05.ReadOnly = True
            ' Row 05 follows the same pattern. The only editable boxes left in a row are the code,
            ' the name, the five pairs of count and rate boxes, and 現物償還区分.
            NO05.ReadOnly = True
            NO05.Visible = False


            '-----------------------------------------------

            被保険者数W206.ReadOnly = True
            被保険者数W206.Visible = False
            被保険者数W106.ReadOnly = True
            被保険者数W106.Visible = False
            被保険者数W406.ReadOnly = True
            被保険者数W406.Visible = False
            被保険者数W306.ReadOnly = True
            被保険者数W306.Visible = False
            被保険者数W506.ReadOnly = True
            被保険者数W506.Visible = False

            給付割合1SAV06.ReadOnly = True
            給付割合1SAV06.Visible = False
            給付割合3SAV06.ReadOnly = True
            給付割合3SAV06.Visible = False
            給付割合4SAV06.ReadOnly = True
            給付割合4SAV06.Visible = False
            給付割合5SAV06.ReadOnly = True
            給付割合5SAV06.Visible = False
            被保数横計06.ReadOnly = True
            現物償還区分名06.ReadOnly = True
            該当１号２号区分06.ReadOnly = True
            該当１号２号名06.ReadOnly = True
            ' Row 06 follows the same pattern. After row 09, the five column totals and the grand
            ' total are also made read-only, so they are filled from code rather than by the user.
            NO06.ReadOnly = True
            NO06.Visible = False

            '-----------------------------------------------

            被保険者数W507.ReadOnly = True
            被保険者数W507.Visible = False
            被保険者数W207.ReadOnly = True
            被保険者数W207.Visible = False
            被保険者数W107.ReadOnly = True
            被保険者数W107.Visible = False
            被保険者数W407.ReadOnly = True
            被保険者数W407.Visible = False
            被保険者数W307.ReadOnly = True
            被保険者数W307.Visible = False

            給付割合1SAV07.ReadOnly = True
            給付割合1SAV07.Visible = False
            給付割合3SAV07.ReadOnly = True
            給付割合3SAV07.Visible = False
            給付割合4SAV07.ReadOnly = True
            給付割合4SAV07.Visible = False
            給付割合5SAV07.ReadOnly = True
            給付割合5SAV07.Visible = False
            被保数横計07.ReadOnly = True
            現物償還区分名07.ReadOnly = True
            該当１号２号区分07.ReadOnly = True
            該当１号２号名07.ReadOnly = True
            ' Row 07 follows the same pattern. If you add a new helper column to the rows, it has
            ' to be added here and in each of the other eight blocks.
            NO07.ReadOnly = True
            NO07.Visible = False

            '-----------------------------------------------

            被保険者数W208.ReadOnly = True
            被保険者数W208.Visible = False
            被保険者数W108.ReadOnly = True
            被保険者数W108.Visible = False
            被保険者数W508.ReadOnly = True
            被保険者数W508.Visible = False
            被保険者数W408.ReadOnly = True
            被保険者数W408.Visible = False
            被保険者数W308.ReadOnly = True
            被保険者数W308.Visible = False

            給付割合1SAV08.ReadOnly = True
            給付割合1SAV08.Visible = False
            給付割合3SAV08.ReadOnly = True
            給付割合3SAV08.Visible = False
            給付割合4SAV08.ReadOnly = True
            給付割合4SAV08.Visible = False
            給付割合5SAV08.ReadOnly = True
            給付割合5SAV08.Visible = False
            被保数横計08.ReadOnly = True
            現物償還区分名08.ReadOnly = True
            該当１号２号区分08.ReadOnly = True
            該当１号２号名08.ReadOnly = True
            ' Row 08 follows the same pattern as the rows above it.
            NO08.ReadOnly = True
            NO08.Visible = False

            '-----------------------------------------------

            被保険者数W409.ReadOnly = True
            被保険者数W409.Visible = False
            被保険者数W509.ReadOnly = True
            被保険者数W509.Visible = False
            被保険者数W109.ReadOnly = True
            被保険者数W109.Visible = False
            被保険者数W209.ReadOnly = True
            被保険者数W209.Visible = False
            被保険者数W309.ReadOnly = True
            被保険者数W309.Visible = False

            給付割合1SAV09.ReadOnly = True
            給付割合1SAV09.Visible = False
            給付割合3SAV09.ReadOnly = True
            給付割合3SAV09.Visible = False
            給付割合4SAV09.ReadOnly = True
            給付割合4SAV09.Visible = False
            給付割合5SAV09.ReadOnly = True
            給付割合5SAV09.Visible = False
            被保数横計09.ReadOnly = True
            現物償還区分名09.ReadOnly = True
            該当１号２号区分09.ReadOnly = True
            該当１号２号名09.ReadOnly = True
            ' Row 09 is the last row. No row with a higher suffix is set up by this method.
            NO09.ReadOnly = True
            NO09.Visible = False

            被保数縦計2.ReadOnly = True
            被保数縦計3.ReadOnly = True
            被保数縦計4.ReadOnly = True
            被保数縦計5.ReadOnly = True
            被保数合計.ReadOnly = True
            被保数縦計1.ReadOnly = True
            '-----------------------------------------------

            一般被保険者数.Attributes.Add("onfocus", "this.select();")
            地単給付割合.Attributes.Add("onfocus", "this.select();")

            被保険者数W501.Attributes.Add("onfocus", "this.select();")
            被保険者数W401.Attributes.Add("onfocus", "this.select();")
            被保険者数W301.Attributes.Add("onfocus", "this.select();")
            被保険者数W201.Attributes.Add("onfocus", "this.select();")
            被保険者数W101.Attributes.Add("onfocus", "this.select();")

            ' From here on, each box gets an onfocus handler that selects its whole text, so
            ' typing replaces the current value instead of adding to it. Hidden boxes get the
            ' handler as well, but it only reaches the browser if code later makes them visible.
            CD01.Attributes.Add("onfocus", "this.select();")
            事業名01.Attributes.Add("onfocus", "this.select();")

            '給付１
            地単被保険者数101.Attributes.Add("onfocus", "this.select();")
            給付割合101.Attributes.Add("onfocus", "this.select();")

            給付割合1SAV01.Attributes.Add("onfocus", "this.select();")

            '給付２
            地単被保険者数201.Attributes.Add("onfocus", "this.select();")
            給付割合201.Attributes.Add("onfocus", "this.select();")

            '給付３
            給付割合3SAV01.Attributes.Add("onfocus", "this.select();")
            地単被保険者数301.Attributes.Add("onfocus", "this.select();")
            給付割合4SAV01.Attributes.Add("onfocus", "this.select();")
            給付割合301.Attributes.Add("onfocus", "this.select();")

            '給付４
            給付割合5SAV01.Attributes.Add("onfocus", "this.select();")
            地単被保険者数401.Attributes.Add("onfocus", "this.select();")
            給付割合401.Attributes.Add("onfocus", "this.select();")

            '給付５
            地単被保険者数501.Attributes.Add("onfocus", "this.select();")
            給付割合501.Attributes.Add("onfocus", "this.select();")
            被保数横計01.Attributes.Add("onfocus", "this.select();")
            現物償還区分01.Attributes.Add("onfocus", "this.select();")
            現物償還区分名01.Attributes.Add("onfocus", "this.select();")
            該当１号２号区分01.Attributes.Add("onfocus", "this.select();")
            該当１号２号名01.Attributes.Add("onfocus", "this.select();")
            ' The row 01 handler list also covers the read-only boxes. Selecting their text on
            ' focus does not make them editable.
            NO01.Attributes.Add("onfocus", "this.select();")

            '-----------------------------------------------

            被保険者数W302.Attributes.Add("onfocus", "this.select();")
            被保険者数W202.Attributes.Add("onfocus", "this.select();")
            被保険者数W502.Attributes.Add("onfocus", "this.select();")
            被保険者数W402.Attributes.Add("onfocus", "this.select();")
            被保険者数W102.Attributes.Add("onfocus", "this.select();")

            ' Row 02 gets the same set of handlers as row 01. The grouping comments mark the five
            ' count and rate pairs.
            CD02.Attributes.Add("onfocus", "this.select();")
            事業名02.Attributes.Add("onfocus", "this.select();")

            '給付１
            地単被保険者数102.Attributes.Add("onfocus", "this.select();")
            給付割合102.Attributes.Add("onfocus", "this.select();")

            給付割合1SAV02.Attributes.Add("onfocus", "this.select();")

            '給付２
            地単被保険者数202.Attributes.Add("onfocus", "this.select();")
            給付割合202.Attributes.Add("onfocus", "this.select();")

            '給付３
            給付割合3SAV02.Attributes.Add("onfocus", "this.select();")
            地単被保険者数302.Attributes.Add("onfocus", "this.select();")
            給付割合4SAV02.Attributes.Add("onfocus", "this.select();")
            給付割合302.Attributes.Add("onfocus", "this.select();")

            '給付４
            給付割合5SAV02.Attributes.Add("onfocus", "this.select();")
            地単被保険者数402.Attributes.Add("onfocus", "this.select();")
            給付割合402.Attributes.Add("onfocus", "this.select();")

            '給付５
            地単被保険者数502.Attributes.Add("onfocus", "this.select();")
            給付割合502.Attributes.Add("onfocus", "this.select();")

            被保数横計02.Attributes.Add("onfocus", "this.select();")
            現物償還区分02.Attributes.Add("onfocus", "this.select();")
            現物償還区分名02.Attributes.Add("onfocus", "this.select();")
            該当１号２号区分02.Attributes.Add("onfocus", "this.select();")
            該当１号２号名02.Attributes.Add("onfocus", "this.select();")
            ' This is the last handler for row 02. Like row 01, it includes the hidden box, which
            ' has no effect in the browser while that box is not rendered.
            NO02.Attributes.Add("onfocus", "this.select();")

            '-----------------------------------------------

            被保険者数W103.Attributes.Add("onfocus", "this.select();")
            被保険者数W203.Attributes.Add("onfocus", "this.select();")
            被保険者数W503.Attributes.Add("onfocus", "this.select();")
            被保険者数W303.Attributes.Add("onfocus", "this.select();")
            被保険者数W403.Attributes.Add("onfocus", "this.select();")

            ' Row 03 handlers follow the same pattern as row 01.
            CD03.Attributes.Add("onfocus", "this.select();")
            事業名03.Attributes.Add("onfocus", "this.select();")

            '給付１
            地単被保険者数103.Attributes.Add("onfocus", "this.select();")
            給付割合103.Attributes.Add("onfocus", "this.select();")

            給付割合1SAV03.Attributes.Add("onfocus", "this.select();")

            '給付２
            地単被保険者数203.Attributes.Add("onfocus", "this.select();")
            給付割合203.Attributes.Add("onfocus", "this.select();")

            '給付３
            給付割合3SAV03.Attributes.Add("onfocus", "this.select();")
            地単被保険者数303.Attributes.Add("onfocus", "this.select();")
            給付割合4SAV03.Attributes.Add("onfocus", "this.select();")
            給付割合303.Attributes.Add("onfocus", "this.select();")

            '給付４
            給付割合5SAV03.Attributes.Add("onfocus", "this.select();")
            地単被保険者数403.Attributes.Add("onfocus", "this.select();")
            給付割合403.Attributes.Add("onfocus", "this.select();")

            '給付５
            地単被保険者数503.Attributes.Add("onfocus", "this.select();")
            給付割合503.Attributes.Add("onfocus", "this.select();")

            被保数横計03.Attributes.Add("onfocus", "this.select();")
            現物償還区分03.Attributes.Add("onfocus", "this.select();")
            現物償還区分名03.Attributes.Add("onfocus", "this.select();")
            該当１号２号区分03.Attributes.Add("onfocus", "this.select();")
            該当１号２号名03.Attributes.Add("onfocus", "this.select();")
            ' End of row 03. Every box set to ReadOnly or hidden above also appears in this list,
            ' so the handler is present if that state changes later.
            NO03.Attributes.Add("onfocus", "this.select();")

            '-----------------------------------------------

            被保険者数W304.Attributes.Add("onfocus", "this.select();")
            被保険者数W404.Attributes.Add("onfocus", "this.select();")
            被保険者数W504.Attributes.Add("onfocus", "this.select();")
            被保険者数W104.Attributes.Add("onfocus", "this.select();")
            被保険者数W204.Attributes.Add("onfocus", "this.select();")

            ' Row 04 handlers follow the same pattern.
            CD04.Attributes.Add("onfocus", "this.select();")
            事業名04.Attributes.Add("onfocus", "this.select();")

            '給付１
            地単被保険者数104.Attributes.Add("onfocus", "this.select();")
            給付割合104.Attributes.Add("onfocus", "this.select();")

            給付割合1SAV04.Attributes.Add("onfocus", "this.select();")

            '給付２
            地単被保険者数204.Attributes.Add("onfocus", "this.select();")
            給付割合204.Attributes.Add("onfocus", "this.select();")

            '給付３
            給付割合3SAV04.Attributes.Add("onfocus", "this.select();")
            地単被保険者数304.Attributes.Add("onfocus", "this.select();")
            給付割合4SAV04.Attributes.Add("onfocus", "this.select();")
            給付割合304.Attributes.Add("onfocus", "this.select();")

            '給付４
            給付割合5SAV04.Attributes.Add("onfocus", "this.select();")
            地単被保険者数404.Attributes.Add("onfocus", "this.select();")
            給付割合404.Attributes.Add("onfocus", "this.select();")

            '給付５
            地単被保険者数504.Attributes.Add("onfocus", "this.select();")
            給付割合504.Attributes.Add("onfocus", "this.select();")

            被保数横計04.Attributes.Add("onfocus", "this.select();")
            現物償還区分04.Attributes.Add("onfocus", "this.select();")
            現物償還区分名04.Attributes.Add("onfocus", "this.select();")
            該当１号２号区分04.Attributes.Add("onfocus", "this.select();")
            該当１号２号名04.Attributes.Add("onfocus", "this.select();")
            ' End of row 04 handlers.
            NO04.Attributes.Add("onfocus", "this.select();")

            '-----------------------------------------------

            被保険者数W505.Attributes.Add("onfocus", "this.select();")
            被保険者数W305.Attributes.Add("onfocus", "this.select();")
            被保険者数W105.Attributes.Add("onfocus", "this.select();")
            被保険者数W205.Attributes.Add("onfocus", "this.select();")
            被保険者数W405.Attributes.Add("onfocus", "this.select();")

            ' Row 05 handlers follow the same pattern.
            CD05.Attributes.Add("onfocus", "this.select();")
            事業名05.Attributes.Add("onfocus", "this.select();")

            '給付１
            地単被保険者数105.Attributes.Add("onfocus", "this.select();")
            給付割合105.Attributes.Add("onfocus", "this.select();")

            給付割合1SAV05.Attributes.Add("onfocus", "this.select();")

            '給付２
            地単被保険者数205.Attributes.Add("onfocus", "this.select();")
            給付割合205.Attributes.Add("onfocus", "this.select();")

            '給付３
            給付割合3SAV05.Attributes.Add("onfocus", "this.select();")
            地単被保険者数305.Attributes.Add("onfocus", "this.select();")
            給付割合4SAV05.Attributes.Add("onfocus", "this.select();")
            給付割合305.Attributes.Add("onfocus", "this.select();")

            '給付４
            給付割合5SAV05.Attributes.Add("onfocus", "this.select();")
            地単被保険者数405.Attributes.Add("onfocus", "this.select();")
            給付割合405.Attributes.Add("onfocus", "this.select();")

            '給付５
            地単被保険者数505.Attributes.Add("onfocus", "this.select();")
            給付割合505.Attributes.Add("onfocus", "this.select();")

            被保数横計05.Attributes.Add("onfocus", "this.select();")
            現物償還区分05.Attributes.Add("onfocus", "this.select();")
            現物償還区分名05.Attributes.Add("onfocus", "this.select();")
            該当１号２号区分05.Attributes.Add("onfocus", "this.select();")
            該当１号２号名05.Attributes.Add("onfocus", "this.select();")
            ' End of row 05 handlers.
            NO05.Attributes.Add("onfocus", "this.select();")

            '-----------------------------------------------

            被保険者数W206.Attributes.Add("onfocus", "this.select();")
            被保険者数W106.Attributes.Add("onfocus", "this.select();")
            被保険者数W406.Attributes.Add("onfocus", "this.select();")
            被保険者数W306.Attributes.Add("onfocus", "this.select();")
            被保険者数W506.Attributes.Add("onfocus", "this.select();")

            ' Row 06 handlers follow the same pattern.
            CD06.Attributes.Add("onfocus", "this.select();")
            事業名06.Attributes.Add("onfocus", "this.select();")

            '給付１
            地単被保険者数106.Attributes.Add("onfocus", "this.select();")
            給付割合106.Attributes.Add("onfocus", "this.select();")

            給付割合1SAV06.Attributes.Add("onfocus", "this.select();")

            '給付２
            地単被保険者数206.Attributes.Add("onfocus", "this.select();")
            給付割合206.Attributes.Add("onfocus", "this.select();")

            '給付３
            給付割合3SAV06.Attributes.Add("onfocus", "this.select();")
            地単被保険者数306.Attributes.Add("onfocus", "this.select();")
            給付割合4SAV06.Attributes.Add("onfocus", "this.select();")
            給付割合306.Attributes.Add("onfocus", "this.select();")

            '給付４
            給付割合5SAV06.Attributes.Add("onfocus", "this.select();")
            地単被保険者数406.Attributes.Add("onfocus", "this.select();")
            給付割合406.Attributes.Add("onfocus", "this.select();")

            '給付５
            地単被保険者数506.Attributes.Add("onfocus", "this.select();")
            給付割合506.Attributes.Add("onfocus", "this.select();")
            被保数横計06.Attributes.Add("onfocus", "this.select();")
            現物償還区分06.Attributes.Add("onfocus", "this.select();")
            現物償還区分名06.Attributes.Add("onfocus", "this.select();")
            該当１号２号区分06.Attributes.Add("onfocus", "this.select();")
            該当１号２号名06.Attributes.Add("onfocus", "this.select();")
            ' End of row 06 handlers.
            NO06.Attributes.Add("onfocus", "this.select();")

            '-----------------------------------------------

            被保険者数W507.Attributes.Add("onfocus", "this.select();")
            被保険者数W207.Attributes.Add("onfocus", "this.select();")
            被保険者数W107.Attributes.Add("onfocus", "this.select();")
            被保険者数W407.Attributes.Add("onfocus", "this.select();")
            被保険者数W307.Attributes.Add("onfocus", "this.select();")

            ' Row 07 handlers follow the same pattern.
            CD07.Attributes.Add("onfocus", "this.select();")
            事業名07.Attributes.Add("onfocus", "this.select();")

            '給付１
            地単被保険者数107.Attributes.Add("onfocus", "this.select();")
            給付割合107.Attributes.Add("onfocus", "this.select();")

            給付割合1SAV07.Attributes.Add("onfocus", "this.select();")

            '給付２
            地単被保険者数207.Attributes.Add("onfocus", "this.select();")
            給付割合207.Attributes.Add("onfocus", "this.select();")

            '給付３
            給付割合3SAV07.Attributes.Add("onfocus", "this.select();")
            地単被保険者数307.Attributes.Add("onfocus", "this.select();")
            給付割合4SAV07.Attributes.Add("onfocus", "this.select();")
            給付割合307.Attributes.Add("onfocus", "this.select();")

            '給付４
            給付割合5SAV07.Attributes.Add("onfocus", "this.select();")
            地単被保険者数407.Attributes.Add("onfocus", "this.select();")
            給付割合407.Attributes.Add("onfocus", "this.select();")

            '給付５
            地単被保険者数507.Attributes.Add("onfocus", "this.select();")
            給付割合507.Attributes.Add("onfocus", "this.select();")
            被保数横計07.Attributes.Add("onfocus", "this.select();")
            現物償還区分07.Attributes.Add("onfocus", "this.select();")
            現物償還区分名07.Attributes.Add("onfocus", "this.select();")
            該当１号２号区分07.Attributes.Add("onfocus", "this.select();")
            該当１号２号名07.Attributes.Add("onfocus", "this.select();")
            ' End of row 07 handlers.
            NO07.Attributes.Add("onfocus", "this.select();")

            '-----------------------------------------------

            被保険者数W208.Attributes.Add("onfocus", "this.select();")
            被保険者数W108.Attributes.Add("onfocus", "this.select();")
            被保険者数W508.Attributes.Add("onfocus", "this.select();")
            被保険者数W408.Attributes.Add("onfocus", "this.select();")
            被保険者数W308.Attributes.Add("onfocus", "this.select();")

            ' Row 08 handlers follow the same pattern.
            CD08.Attributes.Add("onfocus", "this.select();")
            事業名08.Attributes.Add("onfocus", "this.select();")

            '給付１
            地単被保険者数108.Attributes.Add("onfocus", "this.select();")
            給付割合108.Attributes.Add("onfocus", "this.select();")

            給付割合1SAV08.Attributes.Add("onfocus", "this.select();")

            '給付２
            地単被保険者数208.Attributes.Add("onfocus", "this.select();")
            給付割合208.Attributes.Add("onfocus", "this.select();")

            '給付３
            給付割合3SAV08.Attributes.Add("onfocus", "this.select();")
            地単被保険者数308.Attributes.Add("onfocus", "this.select();")
            給付割合4SAV08.Attributes.Add("onfocus", "this.select();")
            給付割合308.Attributes.Add("onfocus", "this.select();")

            '給付４
            給付割合5SAV08.Attributes.Add("onfocus", "this.select();")
            地単被保険者数408.Attributes.Add("onfocus", "this.select();")
            給付割合408.Attributes.Add("onfocus", "this.select();")

            '給付５
            地単被保険者数508.Attributes.Add("onfocus", "this.select();")
            給付割合508.Attributes.Add("onfocus", "this.select();")
            被保数横計08.Attributes.Add("onfocus", "this.select();")
            現物償還区分08.Attributes.Add("onfocus", "this.select();")
            現物償還区分名08.Attributes.Add("onfocus", "this.select();")
            該当１号２号区分08.Attributes.Add("onfocus", "this.select();")
            該当１号２号名08.Attributes.Add("onfocus", "this.select();")
            ' End of row 08 handlers.
            NO08.Attributes.Add("onfocus", "this.select();")

            '-----------------------------------------------

            被保険者数W409.Attributes.Add("onfocus", "this.select();")
            被保険者数W509.Attributes.Add("onfocus", "this.select();")
            被保険者数W109.Attributes.Add("onfocus", "this.select();")
            被保険者数W209.Attributes.Add("onfocus", "this.select();")
            被保険者数W309.Attributes.Add("onfocus", "this.select();")

            ' Row 09 handlers follow the same pattern. After this row, the four column totals from
            ' 2 to 5, the grand total and column total 1 get the same handler.
            CD09.Attributes.Add("onfocus", "this.select();")
            事業名09.Attributes.Add("onfocus", "this.select();")

            '給付１
            地単被保険者数109.Attributes.Add("onfocus", "this.select();")
            給付割合109.Attributes.Add("onfocus", "this.select();")

            給付割合1SAV09.Attributes.Add("onfocus", "this.select();")

            '給付２
            地単被保険者数209.Attributes.Add("onfocus", "this.select();")
            給付割合209.Attributes.Add("onfocus", "this.select();")

            '給付３
            給付割合3SAV09.Attributes.Add("onfocus", "this.select();")
            地単被保険者数309.Attributes.Add("onfocus", "this.select();")
            給付割合4SAV09.Attributes.Add("onfocus", "this.select();")
            給付割合309.Attributes.Add("onfocus", "this.select();")

            '給付４
            給付割合5SAV09.Attributes.Add("onfocus", "this.select();")
            地単被保険者数409.Attributes.Add("onfocus", "this.select();")
            給付割合409.Attributes.Add("onfocus", "this.select();")

            '給付５
            地単被保険者数509.Attributes.Add("onfocus", "this.select();")
            給付割合509.Attributes.Add("onfocus", "this.select();")
            被保数横計09.Attributes.Add("onfocus", "this.select();")
            現物償還区分09.Attributes.Add("onfocus", "this.select();")
            現物償還区分名09.Attributes.Add("onfocus", "this.select();")
            該当１号２号区分09.Attributes.Add("onfocus", "this.select();")
            該当１号２号名09.Attributes.Add("onfocus", "this.select();")
            ' This is the last per-row handler. The header line that follows builds the year label
            ' by passing the fiscal year to _common.GetWareki as an eight-digit yyyyMMdd string
            ' and adding the 年度 suffix to the result.
            NO09.Attributes.Add("onfocus", "this.select();")
            '-----------------------------------------------
            被保数縦計2.Attributes.Add("onfocus", "this.select();")
            被保数縦計3.Attributes.Add("onfocus", "this.select();")
            被保数縦計4.Attributes.Add("onfocus", "this.select();")
            被保数縦計5.Attributes.Add("onfocus", "this.select();")

            '-----------------------------------------------
            被保数合計.Attributes.Add("onfocus", "this.select();")
            被保数縦計1.Attributes.Add("onfocus", "this.select();")
            '-----------------------------------------------

            NENDO.Text = _common.GetWareki(fiscalYear.ToString("yyyyMMdd")) + "年度"
            ' The format "00" pads the prefecture number to at least two digits, for example 5
            ' becomes "05". The same padded text is used in the condition on the next line.
            PrefectureCode.Text = prefectureNumber.ToString("00")
            ' The condition string is built by joining the displayed code to "TCD = ", with no
            ' quoting. What _common.Refer returns for that condition is shown as the prefecture
            ' name.
            TNM.Text = _common.Refer("都道府県ﾏｽﾀ", "TNM", "TCD = " + PrefectureCode.Text, "")

            ' The format "000" pads the insurer number to at least three digits, for example 12
            ' becomes "012". This text appears on screen and is also used in the condition on the
            ' next line.
            InsurerCode.Text = insurerNumber.ToString("000")
            ' This works the same way as the prefecture lookup, using the padded insurer code
            ' joined to "HCD = ". The returned text is shown as the insurer name.
            HNM.Text = _common.Refer("保険者マスタ", "HNM", "HCD = " + InsurerCode.Text, "")


            ' Data_Set is called after all controls are configured and the header labels are
            ' filled, and before focus is chosen. Any Visible or ReadOnly change it makes
            ' therefore affects which box receives focus below.
            Data_Set()

            ' The search walks only two levels: the page's top-level controls and their direct
            ' children. A text box nested deeper, such as inside a panel or table cell, is never
            ' considered.
            For Each item In Me.Page.Controls
                ' The children are visited in control-tree order, which follows the markup order.
                ' So in each container, the first qualifying text box in the markup is the one
                ' picked.
                For Each itm In item.Controls
                    ' This compares the exact full type name, so a class derived from TextBox does
                    ' not match. Checking the type first also ensures ReadOnly is only read on an
                    ' object that has it.
                    If itm.GetType.ToString = "System.Web.UI.WebControls.TextBox" Then
                        ' The non-short-circuit And evaluates both sides. That is harmless here
                        ' because the item is already known to be a TextBox, and it skips boxes
                        ' hidden or locked earlier in this method or by Data_Set.
                        If itm.Visible = True And itm.ReadOnly = False Then
                            ' Focus records this control as the one the page should focus when
                            ' rendered in the browser.
                            itm.Focus()
                            ' Exit For leaves only the inner loop. The outer loop then moves on to
                            ' the next top-level control and searches its children in the same
                            ' way.
                            Exit For
                        End If
                    End If
                Next
            Next
        End If

    End Sub
End Class
