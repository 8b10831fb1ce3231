' Builds and refreshes a nine-row settings-change page from the logged-in session. On a first
' request it copies the session's parameter object into page fields and locks or hides most
' per-row text boxes. It then adds select-on-focus scripts, fills the prefecture, insurer and
' fiscal-year labels, disables the per-row buttons, and loads rows through Data_Set, which reads
' an ODBC result and hands each record to Gamen_Set. A postback instead takes a pick stored in
' Session("Select") and writes it into the two named text boxes. Depending on which code column
' the pick came from, it then continues into 中CD設定, 小CD設定 or one of the 調整率設定 methods. Both paths
' depend on Session("Param") being present.
Imports System.Data.Odbc


Partial Public Class 変更設定01
    Inherits System.Web.UI.Page


    ''' <summary>
    ''' Runs on every request, first load and postback alike. The parameter copy happens before the
    ''' IsPostBack split, so code on either path sees the same prefecture, insurer, date and
    ''' division values taken from the session.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        'セッションが無い場合
        If Session("Param") Is Nothing Then
            ' The single-argument Redirect ends the response, so a request without a session never
            ' reaches the parameter copying below with _parameters unset.
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            'セッションの設定
            _parameters = Session("Param")
        End If

        'パラメタの設定
        guserid = _parameters.guserid
        ' These page fields are filled again from the session object on every request, because
        ' each request builds a new page instance and these assignments keep nothing in view
        ' state.
        prefectureNumber = _parameters.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
        insurerNumber = _parameters.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
        yearMonth = _parameters.gﾈﾝｹﾞﾂ
        fiscalYear = _parameters.gﾈﾝﾄﾞ
        _division = _parameters.gdiv
        gmenu = _parameters.gmenu
        _classification1 = _parameters.gikbn1
        _classification2 = _parameters.gikbn2
        _classification3 = _parameters.gikbn3
        _selectionKind1 = _parameters.gskbn1
        _selectionKind2 = _parameters.gskbn2
        _selectionKind3 = _parameters.gskbn3
        ' The key joins fixed-width pieces. Take a fiscal-year date in 2020, a year-month of June
        ' 2020, prefecture 13, insurer 5 and division 1: they give "2020" + "202006" + "13" +
        ' "005" + "01" = "20202020061300501", 17 characters. A prefecture above 99, an insurer
        ' above 999 or a division above 99 widens its piece, so the length is fixed only while
        ' values stay in those ranges.
        _checkKey = fiscalYear.ToString("yyyy") + yearMonth.ToString("yyyyMM") + prefectureNumber.ToString("d2") + insurerNumber.ToString("d3") + _division.ToString("d2")

        ' Everything up to the Else runs once per visit. ReadOnly, Visible and the added
        ' attributes are kept in view state afterwards as long as it is enabled, so postbacks do
        ' not repeat them.
        If Not IsPostBack Then

            戻るボタン.OnClientClick = "return confirm('データの登録がされていません。よろしいですか？');"
            '2015/11/17 削除要求（G)
            NENDO.Visible = False

            ' Row 01 shows the per-row pattern. The code, name, 区分 and 区分名 boxes and all four 調整率
            ' boxes become read-only, while 大CD01, 中CD01 and 小CD101 to 小CD401 stay editable and so
            ' are candidates for the initial focus search at the end of this branch. The 給付割合
            ' boxes and NO01 are made both read-only and not rendered.
            CD01.ReadOnly = True
            事業名01.ReadOnly = True
            該当１号２号区分01.ReadOnly = True
            該当１号２号名01.ReadOnly = True
            大区分名01.ReadOnly = True
            中区分名01.ReadOnly = True
            '2015/09/30 上限割合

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
            ' NO01 to NO09 are hidden. A control with Visible False is not
            ' rendered, yet its Text still lives in view state and stays readable on the server.
            NO01.ReadOnly = True
            NO01.Visible = False

            ' Row 02 repeats row 01's settings with the 02 suffix, and rows 03 to 05 do the same,
            ' so a change to one row's locking normally has to be repeated in each block.
            CD02.ReadOnly = True
            事業名02.ReadOnly = True
            該当１号２号区分02.ReadOnly = True
            該当１号２号名02.ReadOnly = True
            大区分名02.ReadOnly = True
            中区分名02.ReadOnly = True
            '2015/09/30 上限割合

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
            '2015/09/30 上限割合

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
            NO03.ReadOnly = True
            NO03.Visible = False

            CD04.ReadOnly = True
            事業名04.ReadOnly = True
            該当１号２号区分04.ReadOnly = True
            該当１号２号名04.ReadOnly = True
            大区分名04.ReadOnly = True
            中区分名04.ReadOnly = True
            '2015/09/30 上限割合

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
            NO04.ReadOnly = True
            NO04.Visible = False

            CD05.ReadOnly = True
            事業名05.ReadOnly = True
            該当１号２号区分05.ReadOnly = True
            該当１号２号名05.ReadOnly = True
            大区分名05.ReadOnly = True
            中区分名05.ReadOnly = True
            '2015/09/30 上限割合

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
            NO05.ReadOnly = True
            NO05.Visible = False

            '2020/04/03 ﾚﾝﾀﾙ追加対応　ADD START
            給付割合206.ReadOnly = True
            給付割合206.Visible = False
            給付割合306.ReadOnly = True
            給付割合306.Visible = False
            '2020/04/03 ﾚﾝﾀﾙ追加対応　ADD END

            CD06.ReadOnly = True
            事業名06.ReadOnly = True
            該当１号２号区分06.ReadOnly = True
            該当１号２号名06.ReadOnly = True
            大区分名06.ReadOnly = True
            中区分名06.ReadOnly = True
            '2015/09/30 上限割合

            調整率106.ReadOnly = True
            調整率206.ReadOnly = True
            調整率306.ReadOnly = True
            調整率406.ReadOnly = True
            給付割合406.ReadOnly = True
            給付割合406.Visible = False


            給付割合106.ReadOnly = True
            給付割合106.Visible = False
            ' In row 06 the 給付割合 settings are split: 206 and 306 come before the CD06 block, and
            ' 406 and 106 come after it. The end state of each box still matches rows 01 to 05.
            NO06.ReadOnly = True
            NO06.Visible = False

            '2020/04/03 ﾚﾝﾀﾙ追加対応　ADD START
            給付割合207.ReadOnly = True
            給付割合207.Visible = False
            給付割合307.ReadOnly = True
            給付割合307.Visible = False
            給付割合407.ReadOnly = True
            給付割合407.Visible = False
            給付割合107.ReadOnly = True
            給付割合107.Visible = False
            '2020/04/03 ﾚﾝﾀﾙ追加対応　ADD END

            CD07.ReadOnly = True
            事業名07.ReadOnly = True
            該当１号２号区分07.ReadOnly = True
            該当１号２号名07.ReadOnly = True
            大区分名07.ReadOnly = True
            中区分名07.ReadOnly = True
            '2015/09/30 上限割合

            調整率107.ReadOnly = True
            調整率207.ReadOnly = True
            調整率307.ReadOnly = True
            調整率407.ReadOnly = True
            ' Rows 07 to 09 set all four 給付割合 boxes before their CD block and have no 給付割合 lines
            ' after the 調整率 boxes. The resulting ReadOnly and Visible values are the same as in
            ' the earlier rows.
            NO07.ReadOnly = True
            NO07.Visible = False

            '2020/04/03 ﾚﾝﾀﾙ追加対応　ADD START
            給付割合208.ReadOnly = True
            給付割合208.Visible = False
            給付割合308.ReadOnly = True
            給付割合308.Visible = False
            給付割合408.ReadOnly = True
            給付割合408.Visible = False
            給付割合108.ReadOnly = True
            給付割合108.Visible = False
            '2020/04/03 ﾚﾝﾀﾙ追加対応　ADD END

            CD08.ReadOnly = True
            事業名08.ReadOnly = True
            該当１号２号区分08.ReadOnly = True
            該当１号２号名08.ReadOnly = True
            大区分名08.ReadOnly = True
            中区分名08.ReadOnly = True
            '2015/09/30 上限割合

            調整率108.ReadOnly = True
            調整率208.ReadOnly = True
            調整率308.ReadOnly = True
            調整率408.ReadOnly = True
            NO08.ReadOnly = True
            NO08.Visible = False

            '2020/04/03 ﾚﾝﾀﾙ追加対応　ADD START
            給付割合209.ReadOnly = True
            給付割合209.Visible = False
            給付割合309.ReadOnly = True
            給付割合309.Visible = False
            給付割合409.ReadOnly = True
            給付割合409.Visible = False
            給付割合109.ReadOnly = True
            給付割合109.Visible = False
            '2020/04/03 ﾚﾝﾀﾙ追加対応　ADD END

            CD09.ReadOnly = True
            事業名09.ReadOnly = True
            該当１号２号区分09.ReadOnly = True
            該当１号２号名09.ReadOnly = True
            大区分名09.ReadOnly = True
            中区分名09.ReadOnly = True
            '2015/09/30 上限割合

            調整率109.ReadOnly = True
            調整率209.ReadOnly = True
            調整率309.ReadOnly = True
            調整率409.ReadOnly = True
            ' NO09 closes the last of the nine rows. The focus scripts that follow cover the same
            ' controls plus the editable 大CD, 中CD and 小CD boxes.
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
            ' NO01 ends row 01 of the onfocus block. "this.select()" selects a box's whole text
            ' when it gains focus, so typing replaces the value instead of inserting into it.
            ' Every box in the row gets the attribute, read-only ones included.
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
            NO03.Attributes.Add("onfocus", "this.select();")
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
            NO04.Attributes.Add("onfocus", "this.select();")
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
            ' Row 06 adds the 給付割合 scripts in a different position from rows 01 to 05, split
            ' around the CD06 block, but the set of boxes receiving the script is unchanged.
            NO05.Attributes.Add("onfocus", "this.select();")
            '2020/04/03 ﾚﾝﾀﾙ追加対応　ADD START
            給付割合206.Attributes.Add("onfocus", "this.select();")
            給付割合306.Attributes.Add("onfocus", "this.select();")
            '2020/04/03 ﾚﾝﾀﾙ追加対応　ADD END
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
            小CD306.Attributes.Add("onfocus", "this.select();")
            調整率306.Attributes.Add("onfocus", "this.select();")
            小CD406.Attributes.Add("onfocus", "this.select();")
            調整率406.Attributes.Add("onfocus", "this.select();")
            給付割合406.Attributes.Add("onfocus", "this.select();")

            給付割合106.Attributes.Add("onfocus", "this.select();")
            NO06.Attributes.Add("onfocus", "this.select();")
            給付割合207.Attributes.Add("onfocus", "this.select();")
            給付割合307.Attributes.Add("onfocus", "this.select();")
            給付割合407.Attributes.Add("onfocus", "this.select();")
            給付割合107.Attributes.Add("onfocus", "this.select();")
            ' For rows 07 to 09, the four 給付割合 scripts are added just before the CD block,
            ' matching where their ReadOnly settings were made.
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
            NO07.Attributes.Add("onfocus", "this.select();")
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
            NO08.Attributes.Add("onfocus", "this.select();")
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

            ' "00" pads the prefecture number to two digits, so 7 becomes "07". That padded label
            ' text, not the number, is what goes into the lookup condition on the next line.
            PrefectureCodeLabel.Text = prefectureNumber.ToString("00")
            ' The condition is built as text, e.g. "TCD = 07", and passed together with the table
            ' name and the column whose value becomes the label.
            PrefectureNameLabel.Text = _common.Refer("都道府県ﾏｽﾀ", "TNM", "TCD = " & PrefectureCodeLabel.Text, "")
            ' Three-digit padding turns 5 into "005", the same width as the d3 piece of _checkKey.
            InsurerCodeLabel.Text = insurerNumber.ToString("000")
            ' Same lookup shape as the prefecture name, against the insurer table; for insurer 5
            ' the condition is "HCD = 005".
            InsurerNameLabel.Text = _common.Refer("保険者マスタ", "HNM", "HCD = " & InsurerCodeLabel.Text, "")
            ' The fiscal-year date is formatted as yyyyMMdd before conversion, and "年度" is
            ' appended to what GetWareki returns. This label was hidden above, so the visible year
            ' comes from NENDO_R.
            NENDO.Text = _common.GetWareki(fiscalYear.ToString("yyyyMMdd")) & "年度"
            ' NENDO_R converts the fiscal-year date moved five months forward: a date of
            ' 2019-04-01 is passed as "20190901". Only the date handed to GetWareki differs from
            ' NENDO.
            NENDO_R.Text = _common.GetWareki(DateAdd("m", 5, fiscalYear).ToString("yyyyMMdd")) & "年度"

            '機能面の設定
            For i As Integer = 1 To 9
                ' FindControl returns Nothing when no control has the name, and .Enabled on
                ' Nothing throws, so every name built here must exist for rows 1 to 9. For i = 3
                ' the two-digit names are "コード設定03" and "調整率設定03".
                CType(FindControl("コード設定" & i.ToString("00")), Button).Enabled = False
                CType(FindControl("調整率設定" & i.ToString("00")), Button).Enabled = False
                ' These four use a one-digit row followed by a column digit, so for i = 3 they are
                ' "調整率設定31" to "調整率設定34".
                CType(FindControl("調整率設定" & i.ToString("0") & "1"), Button).Enabled = False
                CType(FindControl("調整率設定" & i.ToString("0") & "2"), Button).Enabled = False
                CType(FindControl("調整率設定" & i.ToString("0") & "3"), Button).Enabled = False
                CType(FindControl("調整率設定" & i.ToString("0") & "4"), Button).Enabled = False
            Next

            ' Runs after the locking and button setup, so the loaded values land in boxes that
            ' already have their final ReadOnly and Visible state. A failure is reported by
            ' JMsgBox inside Data_Set, and the page still goes on to set focus.
            Call Data_Set()

            '初期フォーカス設定
            For Each c In Page.Controls
                ' The search looks only two levels deep: each top-level page control and its
                ' direct children. A text box nested further, such as inside a panel within the
                ' form, is never considered. txt is an Object here, so Visible and ReadOnly are
                ' resolved late-bound.
                For Each txt In c.Controls
                    ' The test compares the exact type name, so a control whose class derives from
                    ' TextBox does not match.
                    If txt.GetType().ToString() = "System.Web.UI.WebControls.TextBox" Then
                        ' And evaluates both sides; that works here because the type check above
                        ' already guarantees ReadOnly exists.
                        If txt.Visible = True And txt.ReadOnly = False Then
                            txt.Focus()
                            ' Exit For leaves only the inner loop. The outer loop then moves on to
                            ' the next top-level control and can call Focus again on a box found
                            ' there.
                            Exit For
                        End If
                    End If
                Next
            Next

        Else
            ' The postback path acts only when Session("Select") holds a pick. A postback from any
            ' other button leaves the boxes as view state restored them.
            If Session("Select") IsNot Nothing Then
                _selection = Session("Select")
                ' For strings, = Nothing is also true for an empty string. A pick whose first
                ' value has been cleared to "" is therefore skipped and only reaches the session
                ' clearing at the end.
                If Not _selection.gSelData1 = Nothing Then
                    ' gSelItem1 and gSelItem2 are control IDs: the first receives the code and the
                    ' second the matching name. If either ID is not found on the page, a
                    ' NullReferenceException follows.
                    CType(FindControl(_selection.gSelItem1), TextBox).Text = _selection.gSelData1
                    CType(FindControl(_selection.gSelItem2), TextBox).Text = _selection.gSelData2
                    _selection.gSelData1 = ""       '反映した選択を続く選択画面へ持ち越さない
                    '大文字の場合
                    If _selection.gSelItem1.IndexOf("大CD") >= 0 Then
                        Dim idx As Integer
                        idx = CInt(Val(_selection.gSelItem1.Replace("大CD", "")))
                        Session("Select") = Nothing
                        Call 中CD設定(idx)
                        Exit Sub
                        '中文字の場合
                    ElseIf _selection.gSelItem1.IndexOf("中CD") >= 0 Then
                        ' The 中CD branch has no Exit Sub. After 小CD設定 it falls to the 小CD checks,
                        ' which cannot match an ID containing "中CD", and then the final clearing
                        ' runs.
                        Dim idx As Integer
                        idx = CInt(Val(_selection.gSelItem1.Replace("中CD", "")))
                        Session("Select") = Nothing
                        Call 小CD設定(idx)
                    End If
                    '表側の場合
                    If _selection.gSelItem1.IndexOf("小CD1") >= 0 And _selection.gSelRen = 1 Then
                        ' Only picks with gSelRen equal to 1 cascade. A pick into column 1 of a
                        ' row, e.g. "小CD106", strips to "06" and runs 調整率設定2(6) for the next
                        ' column. A 小CD2 pick leads to 調整率設定3 and a 小CD3 pick to 調整率設定4.
                        Dim idx As Integer
                        idx = CInt(Val(_selection.gSelItem1.Replace("小CD1", "")))
                        Session("Select") = Nothing
                        Call 調整率設定2(idx)
                        Exit Sub
                    ElseIf _selection.gSelItem1.IndexOf("小CD2") >= 0 And _selection.gSelRen = 1 Then
                        ' "小CD206" does not contain "小CD1", so for rows 01 to 09 these IndexOf
                        ' tests cannot mistake one column for another.
                        Dim idx As Integer
                        idx = CInt(Val(_selection.gSelItem1.Replace("小CD2", "")))
                        Session("Select") = Nothing
                        Call 調整率設定3(idx)
                        Exit Sub
                    ElseIf _selection.gSelItem1.IndexOf("小CD3") >= 0 And _selection.gSelRen = 1 Then
                        ' There is no branch for 小CD4. Such a pick only fills its two boxes and
                        ' falls through to the clearing below.
                        Dim idx As Integer
                        idx = CInt(Val(_selection.gSelItem1.Replace("小CD3", "")))
                        Session("Select") = Nothing
                        Call 調整率設定4(idx)
                        Exit Sub
                    End If
                End If
                ' Every path that did not Exit Sub reaches this clearing: an emptied pick, the 中CD
                ' branch, a 小CD pick with another gSelRen, or a 小CD4 pick. Clearing it keeps a
                ' later unrelated postback from applying the same pick again.
                Session("Select") = Nothing
            End If
        End If

    End Sub

    ''' <summary>
    ''' Runs the statement from Sql_Select_Set and passes each record, in reader order, to
    ''' Gamen_Set. Returns True when reading finishes, including when no rows come back, and False
    ''' after any exception.
    ''' </summary>
    Private Function Data_Set() As Boolean

        Dim dbREADER As System.Data.Odbc.OdbcDataReader = Nothing
        Dim strSQL As String = ""
        Dim DBA As OdbcDatabase = New OdbcDatabase
        ' Assigning to the function name sets the return value, so the Catch path, which has no
        ' Return, yields False.
        Data_Set = False
        strSQL = Sql_Select_Set()

        Try
            ' Connect and ExecuteSql2 are inside the Try, so a connection or query failure ends in
            ' the Catch block rather than leaving the function.
            DBA.Connect("kokuho")
            dbREADER = DBA.ExecuteSql2(strSQL, -1)
            ' With no rows the loop is skipped and the controls keep what the markup gave them;
            ' the function still returns True.
            If dbREADER.HasRows Then
                ' Each row read is handed to Gamen_Set in turn, so a query returning several rows
                ' produces several calls on the same page.
                While dbREADER.Read()
                    Call Gamen_Set(dbREADER)
                End While

            End If
            ' On this path Disconnect runs before the reader is disposed, while the Catch block
            ' disposes first and disconnects after.
            DBA.Disconnect()
            dbREADER.Dispose()
            Return True
        Catch ex As Exception
            ' The error is shown through JMsgBox with "Data_Set" and ex.Message, and the exception
            ' is not rethrown.
            Call JMsgBox("Data_Set", ex.Message)
            ' dbREADER is still Nothing when Connect or ExecuteSql2 throws, hence the check before
            ' Dispose.
            If dbREADER IsNot Nothing Then dbREADER.Dispose()
            DBA.Disconnect()
        End Try

    End Function

End Class
