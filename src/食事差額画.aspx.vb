' Shows and saves one row of the 食事差額 table on an ASP.NET page; the row is chosen by month (TUKI),
' prefecture code (TCD), insurer code (HCD) and division (DIV), all taken from the session
' parameter block. The first request reads the row through Sql_Select_Set and Data_Set, and
' Gamen_Set puts its values into the text boxes. The register button runs Gamen_Check to validate
' input and recompute derived cells, then runs Data_Update and Data_Set inside one transaction.
' Saves use optimistic locking: gupdchk, kept in Session("UpdChk") between requests, holds the
' UPDCHK token last read from the row and the new token being written. The back button reads
' 戻るボタン.OnClientClick as a saved/unsaved flag to decide whether to log completion or delete the
' unsaved row.
Imports System.Data.Odbc

Public Class 食事差額画
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' User id copied from the session parameters; it goes into every error-log line and into the
    ''' Log_Put audit calls.
    ''' </summary>
    Dim guserid As String

    'パラメーター()
    Dim gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer            '都道府県番号
    Dim gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer                '保険者番号
    Dim gﾈﾝｹﾞﾂ As Date                     '年月
    Dim gﾈﾝﾄﾞ As Date                     '年度
    Dim gdiv As Integer                     '区分
    Dim gmenu As String                     '呼び出し元都名
    Dim gikbn1 As Integer                   'パラメータ１（１号被保険者選択区分）０：全体　１：一般　２：退職
    Dim gikbn2 As Integer                   'パラメータ２（２年月選択区分）０：本年度を含む全て　１：翌年度４　２：翌年度８　３：翌年度３　…	１２：五ヶ月遅れ
    Dim gikbn3 As Integer                   'パラメータ３（２年月選択区分）０：本年度を含む全て　１：指定３
    Dim gskbn1 As String                    'パラメータ年月１（終了又は後期高齢のみの最初の年月）
    Dim gskbn2 As String                    'パラメータ年月２（３月遅れの年月　全て）
    Dim gskbn3 As String                    'パラメータ年月３（１２月遅れの年月　本年度を含む全て）
    ''' <summary>
    ''' Composite key built in Page_Load from the fiscal year, month, prefecture, insurer and
    ''' division.
    ''' </summary>
    Dim gchkkey As String

    ''' <summary>
    ''' Nine-slot optimistic-lock array shared with Session("UpdChk"). In the shown code only slot 0
    ''' (the token being written) and slot 1 (the token last read from the row) are touched;
    ''' 登録ボタン_Click copies all nine slots to snapshot and restore them.
    ''' </summary>
    Dim gupdchk() As String = {"", "", "", "", "", "", "", "", ""}
    ''' <summary>
    ''' Shared helper that supplies master lookups (Refer, Refer2), Japanese era formatting
    ''' (GetWareki) and the two logging routines used throughout the page.
    ''' </summary>
    Dim cm As New ClsCommon 'クラスのインスタンス
    ''' <summary>
    ''' Parameter block handed over through Session("Param") by the calling screen; Page_Load copies
    ''' its fields into the page fields on every request.
    ''' </summary>
    Dim pm As ClsCommon.Param_Struct
    ''' <summary>
    ''' Runs on every request, because a new page instance is created each time and the fields must
    ''' be refilled from the session. Screen setup, the master lookups and the first data load
    ''' happen only on the initial GET.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' With no parameter block there is no key to work on, so the user is sent back to the
        ' login page. Response.Redirect(url) ends the response, so the rest of this handler does
        ' not run.
        If Session("Param") Is Nothing Then
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            Me.pm = Session("Param")
        End If
        '-----値の設定------
        '引渡し情報
        Me.guserid = Me.pm.guserid
        ' Key values used by every SQL statement on the page; they are refilled on each postback
        ' because page fields do not survive between requests.
        Me.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = Me.pm.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
        Me.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = Me.pm.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
        Me.gﾈﾝｹﾞﾂ = Me.pm.gﾈﾝｹﾞﾂ
        Me.gﾈﾝﾄﾞ = Me.pm.gﾈﾝﾄﾞ
        Me.gdiv = Me.pm.gdiv
        Me.gmenu = Me.pm.gmenu
        Me.gikbn1 = Me.pm.gikbn1
        Me.gikbn2 = Me.pm.gikbn2
        Me.gikbn3 = Me.pm.gikbn3
        Me.gskbn1 = Me.pm.gskbn1
        Me.gskbn2 = Me.pm.gskbn2
        Me.gskbn3 = Me.pm.gskbn3
        ' Concatenates fixed-width parts: the fiscal year as 4 digits, the month as yyyyMM, the
        ' prefecture padded to 2 digits, the insurer to 3 and the division to 2. For example
        ' prefecture 13, insurer 5 and division 1 contribute "13", "005" and "01" after the year
        ' and month digits.
        Me.gchkkey = Me.gﾈﾝﾄﾞ.ToString("yyyy") & Me.gﾈﾝｹﾞﾂ.ToString("yyyyMM") & Me.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") & Me.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & Me.gdiv.ToString("d2")
        ' Restores the lock tokens saved by Gamen_Set or Data_Update on an earlier request;
        ' without this, a register postback would put an empty expected token into the UPDATE's
        ' WHERE clause.
        If Session("UpdChk") IsNot Nothing Then
            gupdchk = CType(Session("UpdChk"), String())
        End If
        ' First request only. On postbacks the controls keep their text and OnClientClick through
        ' view state. The confirm script placed on the back button also acts as an "unsaved" flag:
        ' 戻るボタン_Click treats an empty OnClientClick as "nothing left to discard".
        If Not IsPostBack Then
            戻るボタン.OnClientClick = "return confirm('データの登録がされていません。よろしいですか？');"
            ' These labels are hidden but still used: 支給決定月 is filled below and built into the 年月
            ' heading.
            NENDO.Visible = False
            TukiLabel.Visible = False
            支給決定月.Visible = False
            ' The fifth-column cells (T15 to T105), the column totals (T111 to T116) and T141 are
            ' computed by Gamen_Check, so the user cannot type into them.
            T15.ReadOnly = True
            T25.ReadOnly = True
            T35.ReadOnly = True
            T45.ReadOnly = True
            T55.ReadOnly = True
            T65.ReadOnly = True
            T75.ReadOnly = True
            T85.ReadOnly = True
            T95.ReadOnly = True
            T105.ReadOnly = True
            T111.ReadOnly = True
            T112.ReadOnly = True
            T114.ReadOnly = True
            T115.ReadOnly = True
            T116.ReadOnly = True
            T141.ReadOnly = True
            ' Client-side select-all on focus, so typing replaces the whole value instead of being
            ' added to the formatted number.
            T11.Attributes.Add("onfocus", "this.select();")
            T12.Attributes.Add("onfocus", "this.select();")
            T14.Attributes.Add("onfocus", "this.select();")
            T15.Attributes.Add("onfocus", "this.select();")
            T16.Attributes.Add("onfocus", "this.select();")
            高齢身障.Attributes.Add("onfocus", "this.select();")
            高齢身障名.Attributes.Add("onfocus", "this.select();")
            T21.Attributes.Add("onfocus", "this.select();")
            T22.Attributes.Add("onfocus", "this.select();")
            T24.Attributes.Add("onfocus", "this.select();")
            T25.Attributes.Add("onfocus", "this.select();")
            T26.Attributes.Add("onfocus", "this.select();")
            重度身障.Attributes.Add("onfocus", "this.select();")
            重度身障名.Attributes.Add("onfocus", "this.select();")
            T31.Attributes.Add("onfocus", "this.select();")
            T32.Attributes.Add("onfocus", "this.select();")
            T34.Attributes.Add("onfocus", "this.select();")
            T35.Attributes.Add("onfocus", "this.select();")
            T36.Attributes.Add("onfocus", "this.select();")
            乳幼児.Attributes.Add("onfocus", "this.select();")
            乳幼児名.Attributes.Add("onfocus", "this.select();")
            T41.Attributes.Add("onfocus", "this.select();")
            T42.Attributes.Add("onfocus", "this.select();")
            T44.Attributes.Add("onfocus", "this.select();")
            T45.Attributes.Add("onfocus", "this.select();")
            T46.Attributes.Add("onfocus", "this.select();")
            母子家庭名.Attributes.Add("onfocus", "this.select();")
            母子家庭.Attributes.Add("onfocus", "this.select();")
            T51.Attributes.Add("onfocus", "this.select();")
            T52.Attributes.Add("onfocus", "this.select();")
            T54.Attributes.Add("onfocus", "this.select();")
            T55.Attributes.Add("onfocus", "this.select();")
            T56.Attributes.Add("onfocus", "this.select();")
            父子家庭.Attributes.Add("onfocus", "this.select();")
            父子家庭名.Attributes.Add("onfocus", "this.select();")
            T61.Attributes.Add("onfocus", "this.select();")
            T62.Attributes.Add("onfocus", "this.select();")
            T64.Attributes.Add("onfocus", "this.select();")
            T65.Attributes.Add("onfocus", "this.select();")
            T66.Attributes.Add("onfocus", "this.select();")
            単独.Attributes.Add("onfocus", "this.select();")
            単独名.Attributes.Add("onfocus", "this.select();")
            T71.Attributes.Add("onfocus", "this.select();")
            T72.Attributes.Add("onfocus", "this.select();")
            T74.Attributes.Add("onfocus", "this.select();")
            T75.Attributes.Add("onfocus", "this.select();")
            T76.Attributes.Add("onfocus", "this.select();")
            その他名.Attributes.Add("onfocus", "this.select();")
            その他.Attributes.Add("onfocus", "this.select();")
            T81.Attributes.Add("onfocus", "this.select();")
            T82.Attributes.Add("onfocus", "this.select();")
            T84.Attributes.Add("onfocus", "this.select();")
            T85.Attributes.Add("onfocus", "this.select();")
            T86.Attributes.Add("onfocus", "this.select();")
            Sonota1Label.Attributes.Add("onfocus", "this.select();")
            Sonota1NameLabel.Attributes.Add("onfocus", "this.select();")
            T91.Attributes.Add("onfocus", "this.select();")
            T92.Attributes.Add("onfocus", "this.select();")
            T94.Attributes.Add("onfocus", "this.select();")
            T95.Attributes.Add("onfocus", "this.select();")
            T96.Attributes.Add("onfocus", "this.select();")
            Sonota2Label.Attributes.Add("onfocus", "this.select();")
            Sonota2NameLabel.Attributes.Add("onfocus", "this.select();")
            T101.Attributes.Add("onfocus", "this.select();")
            T102.Attributes.Add("onfocus", "this.select();")
            T104.Attributes.Add("onfocus", "this.select();")
            T105.Attributes.Add("onfocus", "this.select();")
            T106.Attributes.Add("onfocus", "this.select();")
            一般名.Attributes.Add("onfocus", "this.select();")
            一般.Attributes.Add("onfocus", "this.select();")
            T111.Attributes.Add("onfocus", "this.select();")
            T112.Attributes.Add("onfocus", "this.select();")
            T114.Attributes.Add("onfocus", "this.select();")
            T115.Attributes.Add("onfocus", "this.select();")
            T116.Attributes.Add("onfocus", "this.select();")
            T121.Attributes.Add("onfocus", "this.select();")
            T131.Attributes.Add("onfocus", "this.select();")
            T141.Attributes.Add("onfocus", "this.select();")

            ' Fiscal-year date put in a hidden label.
            NENDO.Text = gﾈﾝﾄﾞ.ToString("yyyy/MM/dd")
            ' The zero-padded code is displayed and is also reused as the numeric key in the
            ' lookup condition on the next line, for example "TCD = 05".
            TcdLabel.Text = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("00")
            TnmLabel.Text = cm.Refer("都道府県ﾏｽﾀ", "TNM", "TCD = " & TcdLabel.Text, "")
            HcdLabel.Text = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("000")
            ' Insurer name lookup, built the same way as the prefecture lookup above.
            HnmLabel.Text = cm.Refer("保険者マスタ", "HNM", "HCD = " & HcdLabel.Text, "")
            支給決定月.Text = gﾈﾝｹﾞﾂ.AddMonths(-2).ToString("M月") + "支給決定"
            年月.Text = cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) & "年度　：　" & cm.GetWareki(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd")) & "年 " & gﾈﾝｹﾞﾂ.ToString("M月") & "（" & 支給決定月.Text & "）"
            区分.Text = If(gdiv = 0, "【全 体 分】", If(gdiv = 1, "【一 般 分】", If(gdiv = 2, "【７０歳以上一般分】", If(gdiv = 3, "【７０歳以上現役並み所得者分】", If(gdiv = 4, "【未就学児分】", If(gdiv = 5, "【前期高齢者分】", ""))))))
            減免月.Text = cm.GetWareki(gﾈﾝｹﾞﾂ.AddMonths(-3).ToString("yyyyMMdd")) & gﾈﾝｹﾞﾂ.AddMonths(-3).ToString("年 M月") & "診療における減免額　　" & 区分.Text

            高齢身障.Text = CDec(cm.Refer2("地単事業設定", "CD", "NO=1 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", "")).ToString("#")
            重度身障.Text = CDec(cm.Refer2("地単事業設定", "CD", "NO=2 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", "")).ToString("#")
            乳幼児.Text = CDec(cm.Refer2("地単事業設定", "CD", "NO=3 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", "")).ToString("#")
            母子家庭.Text = CDec(cm.Refer2("地単事業設定", "CD", "NO=4 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", "")).ToString("#")
            父子家庭.Text = CDec(cm.Refer2("地単事業設定", "CD", "NO=5 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", "")).ToString("#")
            単独.Text = CDec(cm.Refer2("地単事業設定", "CD", "NO=6 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", "")).ToString("#")
            その他.Text = CDec(cm.Refer2("地単事業設定", "CD", "NO=7 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", "")).ToString("#")
            ' Like the NO=1 to 7 lines above, reads the CD of 地単事業設定 entry NO=8 for this
            ' prefecture, insurer and fiscal year. CDec converts it, and the "#" format prints a
            ' zero as an empty string, so an entry whose code is 0 shows as blank.
            Sonota1Label.Text = CDec(cm.Refer2("地単事業設定", "CD", "NO=8 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", "")).ToString("#")
            ' Same lookup for entry NO=9.
            Sonota2Label.Text = CDec(cm.Refer2("地単事業設定", "CD", "NO=9 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", "")).ToString("#")

            一般.Text = 25
            高齢身障名.Text = cm.Refer("地単事業設定", "事業名", "NO=1 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", "")
            重度身障名.Text = cm.Refer("地単事業設定", "事業名", "NO=2 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", "")
            乳幼児名.Text = cm.Refer("地単事業設定", "事業名", "NO=3 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", "")
            母子家庭名.Text = cm.Refer("地単事業設定", "事業名", "NO=4 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", "")
            父子家庭名.Text = cm.Refer("地単事業設定", "事業名", "NO=5 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", "")
            単独名.Text = cm.Refer("地単事業設定", "事業名", "NO=6 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", "")
            その他名.Text = cm.Refer("地単事業設定", "事業名", "NO=7 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", "")
            ' Program names for entries NO=1 to 9 come from the same 地単事業設定 rows as the codes
            ' above; this line covers NO=8.
            Sonota1NameLabel.Text = cm.Refer("地単事業設定", "事業名", "NO=8 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", "")
            ' Name for entry NO=9.
            Sonota2NameLabel.Text = cm.Refer("地単事業設定", "事業名", "NO=9 and TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and NENDO='" & gﾈﾝﾄﾞ & "'", "")

            一般名.Text = "一　般"

            ' Division 0 (全体) is view-only. The register button is hidden, the confirm text is
            ' cleared so 戻るボタン_Click takes the "saved" path and never deletes, and every input box
            ' is made read-only and given the same background colour.
            If gdiv = 0 Then
                '全体分
                登録ボタン.Visible = False
                戻るボタン.OnClientClick = ""
                T11.ReadOnly = True
                ' Each read-only box in this block gets the same colour string, so the whole grid
                ' looks uniformly locked.
                T11.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                T12.ReadOnly = True
                T12.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                T14.ReadOnly = True
                T14.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                T15.ReadOnly = True
                T15.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                T16.ReadOnly = True
                T16.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                T21.ReadOnly = True
                T21.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                T22.ReadOnly = True
                T22.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                T24.ReadOnly = True
                T24.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                T25.ReadOnly = True
                T25.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                T26.ReadOnly = True
                T26.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                T31.ReadOnly = True
                T31.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                T32.ReadOnly = True
                T32.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                T34.ReadOnly = True
                T34.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                T35.ReadOnly = True
                T35.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                T36.ReadOnly = True
                T36.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                T41.ReadOnly = True
                T41.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                T42.ReadOnly = True
                T42.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                T44.ReadOnly = True
                T44.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                T45.ReadOnly = True
                T45.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                T46.ReadOnly = True
                T46.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                T51.ReadOnly = True
                T51.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                T52.ReadOnly = True
                T52.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                T54.ReadOnly = True
                T54.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                T55.ReadOnly = True
                T55.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                T56.ReadOnly = True
                T56.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                T61.ReadOnly = True
                T61.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                T62.ReadOnly = True
                T62.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                T64.ReadOnly = True
                T64.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                T65.ReadOnly = True
                T65.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                T66.ReadOnly = True
                T66.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                T71.ReadOnly = True
                T71.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                T72.ReadOnly = True
                T72.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                T74.ReadOnly = True
                T74.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                T75.ReadOnly = True
                T75.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                T76.ReadOnly = True
                T76.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                T81.ReadOnly = True
                T81.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                T82.ReadOnly = True
                T82.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                T84.ReadOnly = True
                T84.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                T85.ReadOnly = True
                T85.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                T86.ReadOnly = True
                T86.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                T91.ReadOnly = True
                T91.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                T92.ReadOnly = True
                T92.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                T94.ReadOnly = True
                T94.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                T95.ReadOnly = True
                T95.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                T96.ReadOnly = True
                T96.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                T101.ReadOnly = True
                T101.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                T102.ReadOnly = True
                T102.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                T104.ReadOnly = True
                T104.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                T105.ReadOnly = True
                T105.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                T106.ReadOnly = True
                T106.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                T111.ReadOnly = True
                T111.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                T112.ReadOnly = True
                T112.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                T114.ReadOnly = True
                T114.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                T115.ReadOnly = True
                T115.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                T116.ReadOnly = True
                T116.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                T121.ReadOnly = True
                T121.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                T131.ReadOnly = True
                T131.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
                T141.ReadOnly = True
                T141.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            End If
            ' Loads the stored row after the box setup, so the values it writes are not
            ' overwritten by the default texts set above.
            Call Data_Set()
            ' Puts the cursor in the first visible, editable text box, searching only two levels
            ' deep in the control tree. Exit For leaves only the inner loop, so the outer loop
            ' goes on to the next top-level control and may call Focus again.
            For Each cont As Object In Page.Controls
                For Each cont2 As Object In cont.Controls
                    ' Compares the exact runtime type name, so subclasses of TextBox do not match.
                    If cont2.GetType().ToString() = "System.Web.UI.WebControls.TextBox" Then
                        ' The late-bound access to cont2 relies on Option Strict being off; the VB
                        ' And operator evaluates both operands.
                        If cont2.Visible = True And cont2.ReadOnly = False Then
                            cont2.Focus()
                            Exit For
                        End If
                    End If
                Next cont2
            Next cont

        End If


    End Sub
    ''' <summary>
    ''' Load used on the first request: it opens its own "kokuho" connection, runs the select from
    ''' Sql_Select_Set and passes the first row to Gamen_Set. With no matching row the boxes keep
    ''' their current texts and the lock tokens are not refreshed. Errors are shown as a browser
    ''' alert rather than thrown, and the function then returns its initial False.
    ''' </summary>
    Private Function Data_Set() As Boolean
        Dim rs As OdbcDataReader = Nothing
        Dim strSQL As String = ""
        Dim dbcIf As OdbcDatabase = New OdbcDatabase
        Data_Set = False
        'SQL文のセット
        strSQL = Sql_Select_Set()
        ' The Return True inside Try still runs the Finally block, so the connection is closed on
        ' both paths.
        Try
            '接続
            dbcIf.Connect("kokuho")
            '取得データセット処理
            rs = dbcIf.ExecuteSql2(strSQL, -1)
            '取得件数が０件の場合、
            If rs.HasRows Then
                '該当データあり
                rs.Read()
                '画面にセット
                Call Gamen_Set(rs)
            End If
            '切断
            Return True
        Catch ex As Exception
            ' The message is sent to the browser and the page still renders with whatever the
            ' boxes already hold.
            Call JMsgBox("Data_Set", ex.Message)
        Finally
            ' The connection is closed before the reader is disposed; both run whether the load
            ' succeeded or failed.
            dbcIf.Disconnect()
            If rs IsNot Nothing Then rs.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Reload variant used inside 登録ボタン_Click's transaction. It reuses the caller's connection, so
    ''' it neither connects nor disconnects. It logs and rethrows on error, so the caller rolls back
    ''' the update as well.
    ''' </summary>
    Private Function Data_Set(ByVal db As OdbcDatabase) As Boolean
        Dim rs As OdbcDataReader = Nothing
        Dim strSQL As String = ""
        ' The current method name goes into the error-log line so failures can be located.
        Dim strFun As String = System.Reflection.MethodBase.GetCurrentMethod.Name
        Data_Set = False
        'SQL文のセット
        strSQL = Sql_Select_Set()
        Try
            '取得データセット処理
            rs = db.ExecuteSql2(strSQL, -1)
            '取得件数が０件の場合、
            If rs.HasRows Then
                '該当データあり
                rs.Read()
                '画面にセット
                Call Gamen_Set(rs)
            End If
            ' The reader must be closed before the caller commits on the same connection.
            rs.Dispose()
            Return True
        Catch ex As Exception
            ' Client address and browser name and version are added to the error-log format
            ' together with the user, screen and method.
            Dim strIP As String = System.Web.HttpContext.Current.Request.UserHostAddress
            Dim sBrowser As String = Me.Request.Browser.Browser & Me.Request.Browser.Version
            Call cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, strIP, sBrowser, guserid, "食事差額画", strFun, ex.Source, ex.Message))
            If rs IsNot Nothing Then rs.Dispose()
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Writes the box values back under optimistic locking. It creates a new token, updates the row
    ''' only when its UPDCHK still equals the token read earlier (gupdchk(1)), and on success makes
    ''' the new token the expected one. Any failure is logged and rethrown to 登録ボタン_Click, which
    ''' rolls back.
    ''' </summary>
    Private Function Data_Update(ByVal db As OdbcDatabase) As Boolean
        Dim strSQL As String = ""
        Data_Update = False
        Dim strFun As String = System.Reflection.MethodBase.GetCurrentMethod.Name
        Dim dt As DateTime = Date.Now
        ' The fixed "yyyy/MM/dd HH:mm:ss" part is 19 characters, and the millisecond digits are
        ' added with no padding.
        gupdchk(0) = dt.ToString("yyyy/MM/dd HH:mm:ss") & dt.Millisecond
        ' Keeps 20 characters: the timestamp plus the first millisecond digit. For example 123 ms
        ' leaves "1" and 7 ms leaves "7". At least one digit is always appended, so Substring
        ' cannot run past the end.
        gupdchk(0) = gupdchk(0).Substring(0, 20)
        Try
            'SQL文のセット
            strSQL = Sql_Update_Set_01()
            ' The returned count is the number of rows changed. Zero means the key did not match
            ' or UPDCHK no longer equals the token this page read, because another session saved
            ' first.
            Dim rtn As Integer = db.ExecuteSql5(strSQL, -1)
            If rtn = 0 Then
                ' The thrown message reaches the user through the caller's catch block and
                ' JMsgBox.
                Throw New Exception("他のユーザが処理しました。メニューに戻ってください。")
            Else
                ' The token just written becomes the expected value, and it is stored in the
                ' session so a later save from this page can still match the row.
                gupdchk(1) = gupdchk(0)
                Session("UpdChk") = gupdchk
            End If
            Data_Update = True
        Catch ex As Exception
            Dim strIP As String = System.Web.HttpContext.Current.Request.UserHostAddress
            Dim sBrowser As String = Me.Request.Browser.Browser & Me.Request.Browser.Version
            Call cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, strIP, sBrowser, guserid, "食事差額画", strFun, ex.Source, ex.Message))
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Builds the select for the single row at the page's key. Every column gets a "tb1_" alias,
    ''' which is the name Gamen_Set reads, so a column added here must be read there under the same
    ''' alias. UPDCHK is fetched so that it can serve as the lock token.
    ''' </summary>
    Private Function Sql_Select_Set() As String
        Dim strSELECT As String = ""
        '主表示
        strSELECT = "select "
        strSELECT += " tb1.TUKI as tb1_TUKI"
        strSELECT += ",tb1.NENDO as tb1_NENDO"
        strSELECT += ",tb1.TCD as tb1_TCD"
        strSELECT += ",tb1.HCD as tb1_HCD"
        strSELECT += ",tb1.T11 as tb1_T11"
        strSELECT += ",tb1.T12 as tb1_T12"
        strSELECT += ",tb1.T14 as tb1_T14"
        strSELECT += ",tb1.T16 as tb1_T16"
        strSELECT += ",tb1.T21 as tb1_T21"
        strSELECT += ",tb1.T22 as tb1_T22"
        strSELECT += ",tb1.T24 as tb1_T24"
        strSELECT += ",tb1.T26 as tb1_T26"
        strSELECT += ",tb1.T31 as tb1_T31"
        strSELECT += ",tb1.T32 as tb1_T32"
        strSELECT += ",tb1.T34 as tb1_T34"
        strSELECT += ",tb1.T36 as tb1_T36"
        strSELECT += ",tb1.T41 as tb1_T41"
        strSELECT += ",tb1.T42 as tb1_T42"
        strSELECT += ",tb1.T44 as tb1_T44"
        strSELECT += ",tb1.T46 as tb1_T46"
        strSELECT += ",tb1.T51 as tb1_T51"
        strSELECT += ",tb1.T52 as tb1_T52"
        strSELECT += ",tb1.T54 as tb1_T54"
        strSELECT += ",tb1.T56 as tb1_T56"
        strSELECT += ",tb1.T61 as tb1_T61"
        strSELECT += ",tb1.T62 as tb1_T62"
        strSELECT += ",tb1.T64 as tb1_T64"
        strSELECT += ",tb1.T66 as tb1_T66"
        strSELECT += ",tb1.T71 as tb1_T71"
        strSELECT += ",tb1.T72 as tb1_T72"
        strSELECT += ",tb1.T74 as tb1_T74"
        strSELECT += ",tb1.T76 as tb1_T76"
        strSELECT += ",tb1.T81 as tb1_T81"
        strSELECT += ",tb1.T82 as tb1_T82"
        strSELECT += ",tb1.T84 as tb1_T84"
        strSELECT += ",tb1.T86 as tb1_T86"
        strSELECT += ",tb1.T91 as tb1_T91"
        strSELECT += ",tb1.T92 as tb1_T92"
        strSELECT += ",tb1.T94 as tb1_T94"
        strSELECT += ",tb1.T96 as tb1_T96"
        strSELECT += ",tb1.T101 as tb1_T101"
        strSELECT += ",tb1.T102 as tb1_T102"
        strSELECT += ",tb1.T104 as tb1_T104"
        strSELECT += ",tb1.T106 as tb1_T106"
        strSELECT += ",tb1.T121 as tb1_T121"
        strSELECT += ",tb1.T131 as tb1_T131"
        strSELECT += ",tb1.T15 as tb1_T15"
        strSELECT += ",tb1.T25 as tb1_T25"
        strSELECT += ",tb1.T35 as tb1_T35"
        strSELECT += ",tb1.T45 as tb1_T45"
        strSELECT += ",tb1.T55 as tb1_T55"
        strSELECT += ",tb1.T65 as tb1_T65"
        strSELECT += ",tb1.T75 as tb1_T75"
        strSELECT += ",tb1.T85 as tb1_T85"
        strSELECT += ",tb1.T95 as tb1_T95"
        strSELECT += ",tb1.T105 as tb1_T105"
        strSELECT += ",tb1.T111 as tb1_T111"
        strSELECT += ",tb1.T112 as tb1_T112"
        strSELECT += ",tb1.T114 as tb1_T114"
        strSELECT += ",tb1.T115 as tb1_T115"
        strSELECT += ",tb1.T116 as tb1_T116"
        strSELECT += ",tb1.T141 as tb1_T141"
        strSELECT += ",tb1.UPDCHK as tb1_UPDCHK"
        strSELECT += " from 食事差額 as tb1"
        ' gﾈﾝｹﾞﾂ is a Date, so concatenation uses VB's default date-to-string conversion. The
        ' UPDATE and DELETE statements build TUKI the same way, so all three address the same row.
        strSELECT += "  where tb1.TUKI =  '" & gﾈﾝｹﾞﾂ & "' " _
       & " and  tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString() & " " _
       & " and  tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString() & " " _
       & " and  tb1.DIV =  " & gdiv
        strSELECT += ";"
        Return strSELECT
    End Function

    ''' <summary>
    ''' Copies the reader's current row into the boxes. A NULL column shows as "0", and other values
    ''' are grouped by thousands: 1234567 becomes "1,234,567", 0 becomes "0" and -1234 becomes
    ''' "-1,234". Afterwards it records the row's UPDCHK as the expected token and clears the
    ''' pending token. The caller must already have called Read on the reader.
    ''' </summary>
    Private Function Gamen_Set(ByVal Rd As OdbcDataReader) As Boolean
        '値の設定
        T11.Text = IIf(IsDBNull(Rd("tb1_T11")) = False, String.Format("{0:###,###,##0}", Rd("tb1_T11")), "0")
        T12.Text = IIf(IsDBNull(Rd("tb1_T12")) = False, String.Format("{0:###,###,##0}", Rd("tb1_T12")), "0")
        T14.Text = IIf(IsDBNull(Rd("tb1_T14")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_T14")), "0")
        T15.Text = IIf(IsDBNull(Rd("tb1_T15")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_T15")), "0")
        T16.Text = IIf(IsDBNull(Rd("tb1_T16")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_T16")), "0")
        T21.Text = IIf(IsDBNull(Rd("tb1_T21")) = False, String.Format("{0:###,###,##0}", Rd("tb1_T21")), "0")
        T22.Text = IIf(IsDBNull(Rd("tb1_T22")) = False, String.Format("{0:###,###,##0}", Rd("tb1_T22")), "0")
        T24.Text = IIf(IsDBNull(Rd("tb1_T24")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_T24")), "0")
        T25.Text = IIf(IsDBNull(Rd("tb1_T25")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_T25")), "0")
        T26.Text = IIf(IsDBNull(Rd("tb1_T26")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_T26")), "0")
        T31.Text = IIf(IsDBNull(Rd("tb1_T31")) = False, String.Format("{0:###,###,##0}", Rd("tb1_T31")), "0")
        T32.Text = IIf(IsDBNull(Rd("tb1_T32")) = False, String.Format("{0:###,###,##0}", Rd("tb1_T32")), "0")
        T34.Text = IIf(IsDBNull(Rd("tb1_T34")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_T34")), "0")
        T35.Text = IIf(IsDBNull(Rd("tb1_T35")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_T35")), "0")
        T36.Text = IIf(IsDBNull(Rd("tb1_T36")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_T36")), "0")
        T41.Text = IIf(IsDBNull(Rd("tb1_T41")) = False, String.Format("{0:###,###,##0}", Rd("tb1_T41")), "0")
        T42.Text = IIf(IsDBNull(Rd("tb1_T42")) = False, String.Format("{0:###,###,##0}", Rd("tb1_T42")), "0")
        T44.Text = IIf(IsDBNull(Rd("tb1_T44")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_T44")), "0")
        T45.Text = IIf(IsDBNull(Rd("tb1_T45")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_T45")), "0")
        T46.Text = IIf(IsDBNull(Rd("tb1_T46")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_T46")), "0")
        T51.Text = IIf(IsDBNull(Rd("tb1_T51")) = False, String.Format("{0:###,###,##0}", Rd("tb1_T51")), "0")
        T52.Text = IIf(IsDBNull(Rd("tb1_T52")) = False, String.Format("{0:###,###,##0}", Rd("tb1_T52")), "0")
        T54.Text = IIf(IsDBNull(Rd("tb1_T54")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_T54")), "0")
        T55.Text = IIf(IsDBNull(Rd("tb1_T55")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_T55")), "0")
        T56.Text = IIf(IsDBNull(Rd("tb1_T56")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_T56")), "0")
        T61.Text = IIf(IsDBNull(Rd("tb1_T61")) = False, String.Format("{0:###,###,##0}", Rd("tb1_T61")), "0")
        T62.Text = IIf(IsDBNull(Rd("tb1_T62")) = False, String.Format("{0:###,###,##0}", Rd("tb1_T62")), "0")
        T64.Text = IIf(IsDBNull(Rd("tb1_T64")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_T64")), "0")
        T65.Text = IIf(IsDBNull(Rd("tb1_T65")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_T65")), "0")
        T66.Text = IIf(IsDBNull(Rd("tb1_T66")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_T66")), "0")
        T71.Text = IIf(IsDBNull(Rd("tb1_T71")) = False, String.Format("{0:###,###,##0}", Rd("tb1_T71")), "0")
        T72.Text = IIf(IsDBNull(Rd("tb1_T72")) = False, String.Format("{0:###,###,##0}", Rd("tb1_T72")), "0")
        T74.Text = IIf(IsDBNull(Rd("tb1_T74")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_T74")), "0")
        T75.Text = IIf(IsDBNull(Rd("tb1_T75")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_T75")), "0")
        T76.Text = IIf(IsDBNull(Rd("tb1_T76")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_T76")), "0")
        T81.Text = IIf(IsDBNull(Rd("tb1_T81")) = False, String.Format("{0:###,###,##0}", Rd("tb1_T81")), "0")
        T82.Text = IIf(IsDBNull(Rd("tb1_T82")) = False, String.Format("{0:###,###,##0}", Rd("tb1_T82")), "0")
        T84.Text = IIf(IsDBNull(Rd("tb1_T84")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_T84")), "0")
        T85.Text = IIf(IsDBNull(Rd("tb1_T85")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_T85")), "0")
        T86.Text = IIf(IsDBNull(Rd("tb1_T86")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_T86")), "0")
        T91.Text = IIf(IsDBNull(Rd("tb1_T91")) = False, String.Format("{0:###,###,##0}", Rd("tb1_T91")), "0")
        T92.Text = IIf(IsDBNull(Rd("tb1_T92")) = False, String.Format("{0:###,###,##0}", Rd("tb1_T92")), "0")
        T94.Text = IIf(IsDBNull(Rd("tb1_T94")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_T94")), "0")
        T95.Text = IIf(IsDBNull(Rd("tb1_T95")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_T95")), "0")
        T96.Text = IIf(IsDBNull(Rd("tb1_T96")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_T96")), "0")
        T101.Text = IIf(IsDBNull(Rd("tb1_T101")) = False, String.Format("{0:###,###,##0}", Rd("tb1_T101")), "0")
        T102.Text = IIf(IsDBNull(Rd("tb1_T102")) = False, String.Format("{0:###,###,##0}", Rd("tb1_T102")), "0")
        T104.Text = IIf(IsDBNull(Rd("tb1_T104")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_T104")), "0")
        T105.Text = IIf(IsDBNull(Rd("tb1_T105")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_T105")), "0")
        T106.Text = IIf(IsDBNull(Rd("tb1_T106")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_T106")), "0")
        T111.Text = IIf(IsDBNull(Rd("tb1_T111")) = False, String.Format("{0:###,###,##0}", Rd("tb1_T111")), "0")
        T112.Text = IIf(IsDBNull(Rd("tb1_T112")) = False, String.Format("{0:###,###,##0}", Rd("tb1_T112")), "0")
        T114.Text = IIf(IsDBNull(Rd("tb1_T114")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_T114")), "0")
        T115.Text = IIf(IsDBNull(Rd("tb1_T115")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_T115")), "0")
        T116.Text = IIf(IsDBNull(Rd("tb1_T116")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_T116")), "0")
        T121.Text = IIf(IsDBNull(Rd("tb1_T121")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_T121")), "0")
        T131.Text = IIf(IsDBNull(Rd("tb1_T131")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_T131")), "0")
        T141.Text = IIf(IsDBNull(Rd("tb1_T141")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_T141")), "0")

        ' The pending token is cleared so that only a new Data_Update sets it again.
        gupdchk(0) = ""
        ' This token is what Sql_Update_Set_01 requires UPDCHK to still equal.
        gupdchk(1) = Rd("tb1_UPDCHK")
        ' Saved to the session because gupdchk is rebuilt from its initializer on every new
        ' request.
        Session("UpdChk") = gupdchk
        Gamen_Set = True
    End Function
    ''' <summary>
    ''' Validates and normalizes every user-entered box, then recomputes all derived cells. Each
    ''' input is converted to half-width (so full-width digits typed with a Japanese IME become
    ''' plain digits), tested with IsNumeric and then reformatted with thousands separators. A box
    ''' that fails is reset to 0, and the first one that fails receives focus. Returns True only
    ''' when every box was numeric; the derived cells are recomputed either way, using 0 for
    ''' rejected boxes.
    ''' </summary>
    Private Function Gamen_Check() As Boolean
        Dim ret As Boolean = False
        ' Holds the first box that failed; it is set only when ret becomes True, so it is not
        ' Nothing when the final Focus call runs.
        Dim errobj As System.Web.UI.WebControls.TextBox = Nothing
        '数字チェック
        '' T11
        T11.Text = StrConv(T11.Text, VbStrConv.Narrow, 0)
        ' IsNumeric accepts the comma-grouped text this page writes itself, so values that were
        ' already formatted pass again on the next submit.
        If Not IsNumeric(T11.Text) Then
            T11.Text = 0
            ' Only the first failing box is remembered; later failures are still reset to 0 but do
            ' not move the focus target.
            If ret = False Then
                ret = True
                errobj = T11       'Set Error Focus
            End If
        Else
            ' The pattern has no decimal places, so a fractional entry is rounded: "1234.6"
            ' becomes "1,235".
            T11.Text = String.Format("{0:###,###,##0}", CDec(T11.Text))
        End If
        '数字チェック
        '' T12
        T12.Text = StrConv(T12.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(T12.Text) Then
            T12.Text = 0
            If ret = False Then
                ret = True
                errobj = T12       'Set Error Focus
            End If
        Else
            T12.Text = String.Format("{0:###,###,##0}", CDec(T12.Text))
        End If
        '数字チェック
        '' T14
        T14.Text = StrConv(T14.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(T14.Text) Then
            T14.Text = 0
            If ret = False Then
                ret = True
                errobj = T14       'Set Error Focus
            End If
        Else
            T14.Text = String.Format("{0:###,###,###,##0}", CDec(T14.Text))
        End If
        '数字チェック
        '' T16
        T16.Text = StrConv(T16.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(T16.Text) Then
            T16.Text = 0
            If ret = False Then
                ret = True
                errobj = T16       'Set Error Focus
            End If
        Else
            T16.Text = String.Format("{0:###,###,###,##0}", CDec(T16.Text))
        End If
        '数字チェック
        '' T21
        T21.Text = StrConv(T21.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(T21.Text) Then
            T21.Text = 0
            If ret = False Then
                ret = True
                errobj = T21       'Set Error Focus
            End If
        Else
            T21.Text = String.Format("{0:###,###,##0}", CDec(T21.Text))
        End If
        '数字チェック
        '' T22
        T22.Text = StrConv(T22.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(T22.Text) Then
            T22.Text = 0
            If ret = False Then
                ret = True
                errobj = T22       'Set Error Focus
            End If
        Else
            T22.Text = String.Format("{0:###,###,##0}", CDec(T22.Text))
        End If
        '数字チェック
        '' T24
        T24.Text = StrConv(T24.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(T24.Text) Then
            T24.Text = 0
            If ret = False Then
                ret = True
                errobj = T24       'Set Error Focus
            End If
        Else
            T24.Text = String.Format("{0:###,###,###,##0}", CDec(T24.Text))
        End If
        '数字チェック
        '' T26
        T26.Text = StrConv(T26.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(T26.Text) Then
            T26.Text = 0
            If ret = False Then
                ret = True
                errobj = T26       'Set Error Focus
            End If
        Else
            T26.Text = String.Format("{0:###,###,###,##0}", CDec(T26.Text))
        End If
        '数字チェック
        '' T31
        T31.Text = StrConv(T31.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(T31.Text) Then
            T31.Text = 0
            If ret = False Then
                ret = True
                errobj = T31       'Set Error Focus
            End If
        Else
            T31.Text = String.Format("{0:###,###,##0}", CDec(T31.Text))
        End If
        '数字チェック
        '' T32
        T32.Text = StrConv(T32.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(T32.Text) Then
            T32.Text = 0
            If ret = False Then
                ret = True
                errobj = T32       'Set Error Focus
            End If
        Else
            T32.Text = String.Format("{0:###,###,##0}", CDec(T32.Text))
        End If
        '数字チェック
        '' T34
        T34.Text = StrConv(T34.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(T34.Text) Then
            T34.Text = 0
            If ret = False Then
                ret = True
                errobj = T34       'Set Error Focus
            End If
        Else
            T34.Text = String.Format("{0:###,###,###,##0}", CDec(T34.Text))
        End If
        '数字チェック
        '' T36
        T36.Text = StrConv(T36.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(T36.Text) Then
            T36.Text = 0
            If ret = False Then
                ret = True
                errobj = T36       'Set Error Focus
            End If
        Else
            T36.Text = String.Format("{0:###,###,###,##0}", CDec(T36.Text))
        End If
        '数字チェック
        '' T41
        T41.Text = StrConv(T41.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(T41.Text) Then
            T41.Text = 0
            If ret = False Then
                ret = True
                errobj = T41       'Set Error Focus
            End If
        Else
            T41.Text = String.Format("{0:###,###,##0}", CDec(T41.Text))
        End If
        '数字チェック
        '' T42
        T42.Text = StrConv(T42.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(T42.Text) Then
            T42.Text = 0
            If ret = False Then
                ret = True
                errobj = T42       'Set Error Focus
            End If
        Else
            T42.Text = String.Format("{0:###,###,##0}", CDec(T42.Text))
        End If
        '数字チェック
        '' T44
        T44.Text = StrConv(T44.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(T44.Text) Then
            T44.Text = 0
            If ret = False Then
                ret = True
                errobj = T44       'Set Error Focus
            End If
        Else
            T44.Text = String.Format("{0:###,###,###,##0}", CDec(T44.Text))
        End If
        '数字チェック
        '' T46
        T46.Text = StrConv(T46.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(T46.Text) Then
            T46.Text = 0
            If ret = False Then
                ret = True
                errobj = T46       'Set Error Focus
            End If
        Else
            T46.Text = String.Format("{0:###,###,###,##0}", CDec(T46.Text))
        End If
        '数字チェック
        '' T51
        T51.Text = StrConv(T51.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(T51.Text) Then
            T51.Text = 0
            If ret = False Then
                ret = True
                errobj = T51       'Set Error Focus
            End If
        Else
            T51.Text = String.Format("{0:###,###,##0}", CDec(T51.Text))
        End If
        '数字チェック
        '' T52
        T52.Text = StrConv(T52.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(T52.Text) Then
            T52.Text = 0
            If ret = False Then
                ret = True
                errobj = T52       'Set Error Focus
            End If
        Else
            T52.Text = String.Format("{0:###,###,##0}", CDec(T52.Text))
        End If
        '数字チェック
        '' T54
        T54.Text = StrConv(T54.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(T54.Text) Then
            T54.Text = 0
            If ret = False Then
                ret = True
                errobj = T54       'Set Error Focus
            End If
        Else
            T54.Text = String.Format("{0:###,###,###,##0}", CDec(T54.Text))
        End If
        '数字チェック
        '' T56
        T56.Text = StrConv(T56.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(T56.Text) Then
            T56.Text = 0
            If ret = False Then
                ret = True
                errobj = T56       'Set Error Focus
            End If
        Else
            T56.Text = String.Format("{0:###,###,###,##0}", CDec(T56.Text))
        End If
        '数字チェック
        '' T61
        T61.Text = StrConv(T61.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(T61.Text) Then
            T61.Text = 0
            If ret = False Then
                ret = True
                errobj = T61       'Set Error Focus
            End If
        Else
            T61.Text = String.Format("{0:###,###,##0}", CDec(T61.Text))
        End If
        '数字チェック
        '' T62
        T62.Text = StrConv(T62.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(T62.Text) Then
            T62.Text = 0
            If ret = False Then
                ret = True
                errobj = T62       'Set Error Focus
            End If
        Else
            T62.Text = String.Format("{0:###,###,##0}", CDec(T62.Text))
        End If
        '数字チェック
        '' T64
        T64.Text = StrConv(T64.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(T64.Text) Then
            T64.Text = 0
            If ret = False Then
                ret = True
                errobj = T64       'Set Error Focus
            End If
        Else
            T64.Text = String.Format("{0:###,###,###,##0}", CDec(T64.Text))
        End If
        '数字チェック
        '' T66
        T66.Text = StrConv(T66.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(T66.Text) Then
            T66.Text = 0
            If ret = False Then
                ret = True
                errobj = T66       'Set Error Focus
            End If
        Else
            T66.Text = String.Format("{0:###,###,###,##0}", CDec(T66.Text))
        End If
        '数字チェック
        '' T71
        T71.Text = StrConv(T71.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(T71.Text) Then
            T71.Text = 0
            If ret = False Then
                ret = True
                errobj = T71       'Set Error Focus
            End If
        Else
            T71.Text = String.Format("{0:###,###,##0}", CDec(T71.Text))
        End If
        '数字チェック
        '' T72
        T72.Text = StrConv(T72.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(T72.Text) Then
            T72.Text = 0
            If ret = False Then
                ret = True
                errobj = T72       'Set Error Focus
            End If
        Else
            T72.Text = String.Format("{0:###,###,##0}", CDec(T72.Text))
        End If
        '数字チェック
        '' T74
        T74.Text = StrConv(T74.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(T74.Text) Then
            T74.Text = 0
            If ret = False Then
                ret = True
                errobj = T74       'Set Error Focus
            End If
        Else
            T74.Text = String.Format("{0:###,###,###,##0}", CDec(T74.Text))
        End If
        '数字チェック
        '' T76
        T76.Text = StrConv(T76.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(T76.Text) Then
            T76.Text = 0
            If ret = False Then
                ret = True
                errobj = T76       'Set Error Focus
            End If
        Else
            T76.Text = String.Format("{0:###,###,###,##0}", CDec(T76.Text))
        End If
        '数字チェック
        '' T81
        T81.Text = StrConv(T81.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(T81.Text) Then
            T81.Text = 0
            If ret = False Then
                ret = True
                errobj = T81       'Set Error Focus
            End If
        Else
            T81.Text = String.Format("{0:###,###,##0}", CDec(T81.Text))
        End If
        '数字チェック
        '' T82
        T82.Text = StrConv(T82.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(T82.Text) Then
            T82.Text = 0
            If ret = False Then
                ret = True
                errobj = T82       'Set Error Focus
            End If
        Else
            T82.Text = String.Format("{0:###,###,##0}", CDec(T82.Text))
        End If
        '数字チェック
        '' T84
        T84.Text = StrConv(T84.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(T84.Text) Then
            T84.Text = 0
            If ret = False Then
                ret = True
                errobj = T84       'Set Error Focus
            End If
        Else
            T84.Text = String.Format("{0:###,###,###,##0}", CDec(T84.Text))
        End If
        '数字チェック
        '' T86
        T86.Text = StrConv(T86.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(T86.Text) Then
            T86.Text = 0
            If ret = False Then
                ret = True
                errobj = T86       'Set Error Focus
            End If
        Else
            T86.Text = String.Format("{0:###,###,###,##0}", CDec(T86.Text))
        End If
        '数字チェック
        '' T91
        T91.Text = StrConv(T91.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(T91.Text) Then
            T91.Text = 0
            If ret = False Then
                ret = True
                errobj = T91       'Set Error Focus
            End If
        Else
            T91.Text = String.Format("{0:###,###,##0}", CDec(T91.Text))
        End If
        '数字チェック
        '' T92
        T92.Text = StrConv(T92.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(T92.Text) Then
            T92.Text = 0
            If ret = False Then
                ret = True
                errobj = T92       'Set Error Focus
            End If
        Else
            T92.Text = String.Format("{0:###,###,##0}", CDec(T92.Text))
        End If
        '数字チェック
        '' T94
        T94.Text = StrConv(T94.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(T94.Text) Then
            T94.Text = 0
            If ret = False Then
                ret = True
                errobj = T94       'Set Error Focus
            End If
        Else
            T94.Text = String.Format("{0:###,###,###,##0}", CDec(T94.Text))
        End If
        '数字チェック
        '' T96
        T96.Text = StrConv(T96.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(T96.Text) Then
            T96.Text = 0
            If ret = False Then
                ret = True
                errobj = T96       'Set Error Focus
            End If
        Else
            T96.Text = String.Format("{0:###,###,###,##0}", CDec(T96.Text))
        End If
        '数字チェック
        '' T101
        T101.Text = StrConv(T101.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(T101.Text) Then
            T101.Text = 0
            If ret = False Then
                ret = True
                errobj = T101       'Set Error Focus
            End If
        Else
            T101.Text = String.Format("{0:###,###,##0}", CDec(T101.Text))
        End If
        '数字チェック
        '' T102
        T102.Text = StrConv(T102.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(T102.Text) Then
            T102.Text = 0
            If ret = False Then
                ret = True
                errobj = T102       'Set Error Focus
            End If
        Else
            T102.Text = String.Format("{0:###,###,##0}", CDec(T102.Text))
        End If
        '数字チェック
        '' T104
        T104.Text = StrConv(T104.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(T104.Text) Then
            T104.Text = 0
            If ret = False Then
                ret = True
                errobj = T104       'Set Error Focus
            End If
        Else
            T104.Text = String.Format("{0:###,###,###,##0}", CDec(T104.Text))
        End If
        '数字チェック
        '' T106
        T106.Text = StrConv(T106.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(T106.Text) Then
            T106.Text = 0
            If ret = False Then
                ret = True
                errobj = T106       'Set Error Focus
            End If
        Else
            T106.Text = String.Format("{0:###,###,###,##0}", CDec(T106.Text))
        End If
        '数字チェック
        '' T121
        T121.Text = StrConv(T121.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(T121.Text) Then
            T121.Text = 0
            If ret = False Then
                ret = True
                errobj = T121       'Set Error Focus
            End If
        Else
            T121.Text = String.Format("{0:###,###,###,##0}", CDec(T121.Text))
        End If
        '数字チェック
        '' T131
        T131.Text = StrConv(T131.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(T131.Text) Then
            T131.Text = 0
            If ret = False Then
                ret = True
                errobj = T131       'Set Error Focus
            End If
        Else
            T131.Text = String.Format("{0:###,###,###,##0}", CDec(T131.Text))
        End If
        ' Each fifth column is the negated fourth column minus the sixth. For example T14 "1,000"
        ' and T16 "200" give -1,000 - 200 = "-1,200". Decimal.Parse with its default number style
        ' accepts the thousands separators added above.
        T15.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(T14.Text) * (-1) - Decimal.Parse(T16.Text))
        T25.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(T24.Text) * (-1) - Decimal.Parse(T26.Text))
        T35.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(T34.Text) * (-1) - Decimal.Parse(T36.Text))
        T45.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(T44.Text) * (-1) - Decimal.Parse(T46.Text))
        T55.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(T54.Text) * (-1) - Decimal.Parse(T56.Text))
        T65.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(T64.Text) * (-1) - Decimal.Parse(T66.Text))
        T75.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(T74.Text) * (-1) - Decimal.Parse(T76.Text))
        T85.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(T84.Text) * (-1) - Decimal.Parse(T86.Text))
        T95.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(T94.Text) * (-1) - Decimal.Parse(T96.Text))
        T105.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(T104.Text) * (-1) - Decimal.Parse(T106.Text))
        ' Row 11 holds column totals over rows 1 to 10: T111 adds the first columns, T112 the
        ' second, T114 the fourth, T115 the fifth and T116 the sixth. T115 must come after the
        ' fifth-column lines above or it would add stale values.
        T111.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(T11.Text) + Decimal.Parse(T21.Text) + Decimal.Parse(T31.Text) + Decimal.Parse(T41.Text) + Decimal.Parse(T51.Text) + Decimal.Parse(T61.Text) + Decimal.Parse(T71.Text) + Decimal.Parse(T81.Text) + Decimal.Parse(T91.Text) + Decimal.Parse(T101.Text))
        T112.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(T12.Text) + Decimal.Parse(T22.Text) + Decimal.Parse(T32.Text) + Decimal.Parse(T42.Text) + Decimal.Parse(T52.Text) + Decimal.Parse(T62.Text) + Decimal.Parse(T72.Text) + Decimal.Parse(T82.Text) + Decimal.Parse(T92.Text) + Decimal.Parse(T102.Text))
        T114.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(T14.Text) + Decimal.Parse(T24.Text) + Decimal.Parse(T34.Text) + Decimal.Parse(T44.Text) + Decimal.Parse(T54.Text) + Decimal.Parse(T64.Text) + Decimal.Parse(T74.Text) + Decimal.Parse(T84.Text) + Decimal.Parse(T94.Text) + Decimal.Parse(T104.Text))
        T115.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(T15.Text) + Decimal.Parse(T25.Text) + Decimal.Parse(T35.Text) + Decimal.Parse(T45.Text) + Decimal.Parse(T55.Text) + Decimal.Parse(T65.Text) + Decimal.Parse(T75.Text) + Decimal.Parse(T85.Text) + Decimal.Parse(T95.Text) + Decimal.Parse(T105.Text))
        T116.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(T16.Text) + Decimal.Parse(T26.Text) + Decimal.Parse(T36.Text) + Decimal.Parse(T46.Text) + Decimal.Parse(T56.Text) + Decimal.Parse(T66.Text) + Decimal.Parse(T76.Text) + Decimal.Parse(T86.Text) + Decimal.Parse(T96.Text) + Decimal.Parse(T106.Text))
        ' T141 is T121 plus T131; for example "3,000" and "500" give "3,500".
        T141.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(T121.Text) + Decimal.Parse(T131.Text))
        ' The single alert and the focus on the first bad box happen after all boxes have been
        ' normalized, so the user sees every correction at once.
        If ret = True Then
            Call JMsgBox("データチェック", "入力内容を確認して下さい。")
            errobj.Focus()
            Gamen_Check = False
        Else
            Gamen_Check = True
        End If

    End Function

    ''' <summary>
    ''' Builds the UPDATE for the page's row from the current box texts. Each text is parsed back to
    ''' Decimal and written without grouping, so "1,234" is stored as 1234. The statement sets
    ''' UPDCHK to the new token and matches only while UPDCHK equals the token read earlier;
    ''' Gamen_Check must have run first so that every text parses.
    ''' </summary>
    Private Function Sql_Update_Set_01() As String
        Dim strSql As String = ""

        '更新 更新日付
        strSql = "UPDATE 食事差額 SET "

        strSql += " T11 =  " & Decimal.Parse(T11.Text).ToString()

        strSql += ",T12 =  " & Decimal.Parse(T12.Text).ToString()

        strSql += ",T14 =  " & Decimal.Parse(T14.Text).ToString()

        strSql += ",T15 =  " & Decimal.Parse(T15.Text).ToString()

        strSql += ",T16 =  " & Decimal.Parse(T16.Text).ToString()

        strSql += ",T21 =  " & Decimal.Parse(T21.Text).ToString()

        strSql += ",T22 =  " & Decimal.Parse(T22.Text).ToString()

        strSql += ",T24 =  " & Decimal.Parse(T24.Text).ToString()

        strSql += ",T25 =  " & Decimal.Parse(T25.Text).ToString()

        strSql += ",T26 =  " & Decimal.Parse(T26.Text).ToString()

        strSql += ",T31 =  " & Decimal.Parse(T31.Text).ToString()

        strSql += ",T32 =  " & Decimal.Parse(T32.Text).ToString()

        strSql += ",T34 =  " & Decimal.Parse(T34.Text).ToString()

        strSql += ",T35 =  " & Decimal.Parse(T35.Text).ToString()

        strSql += ",T36 =  " & Decimal.Parse(T36.Text).ToString()

        strSql += ",T41 =  " & Decimal.Parse(T41.Text).ToString()

        strSql += ",T42 =  " & Decimal.Parse(T42.Text).ToString()

        strSql += ",T44 =  " & Decimal.Parse(T44.Text).ToString()

        strSql += ",T45 =  " & Decimal.Parse(T45.Text).ToString()

        strSql += ",T46 =  " & Decimal.Parse(T46.Text).ToString()

        strSql += ",T51 =  " & Decimal.Parse(T51.Text).ToString()

        strSql += ",T52 =  " & Decimal.Parse(T52.Text).ToString()

        strSql += ",T54 =  " & Decimal.Parse(T54.Text).ToString()

        strSql += ",T55 =  " & Decimal.Parse(T55.Text).ToString()

        strSql += ",T56 =  " & Decimal.Parse(T56.Text).ToString()

        strSql += ",T61 =  " & Decimal.Parse(T61.Text).ToString()

        strSql += ",T62 =  " & Decimal.Parse(T62.Text).ToString()

        strSql += ",T64 =  " & Decimal.Parse(T64.Text).ToString()

        strSql += ",T65 =  " & Decimal.Parse(T65.Text).ToString()

        strSql += ",T66 =  " & Decimal.Parse(T66.Text).ToString()

        strSql += ",T71 =  " & Decimal.Parse(T71.Text).ToString()

        strSql += ",T72 =  " & Decimal.Parse(T72.Text).ToString()

        strSql += ",T74 =  " & Decimal.Parse(T74.Text).ToString()

        strSql += ",T75 =  " & Decimal.Parse(T75.Text).ToString()

        strSql += ",T76 =  " & Decimal.Parse(T76.Text).ToString()

        strSql += ",T81 =  " & Decimal.Parse(T81.Text).ToString()

        strSql += ",T82 =  " & Decimal.Parse(T82.Text).ToString()

        strSql += ",T84 =  " & Decimal.Parse(T84.Text).ToString()

        strSql += ",T85 =  " & Decimal.Parse(T85.Text).ToString()

        strSql += ",T86 =  " & Decimal.Parse(T86.Text).ToString()

        strSql += ",T91 =  " & Decimal.Parse(T91.Text).ToString()

        strSql += ",T92 =  " & Decimal.Parse(T92.Text).ToString()

        strSql += ",T94 =  " & Decimal.Parse(T94.Text).ToString()

        strSql += ",T95 =  " & Decimal.Parse(T95.Text).ToString()

        strSql += ",T96 =  " & Decimal.Parse(T96.Text).ToString()

        strSql += ",T101 =  " & Decimal.Parse(T101.Text).ToString()

        strSql += ",T102 =  " & Decimal.Parse(T102.Text).ToString()

        strSql += ",T104 =  " & Decimal.Parse(T104.Text).ToString()

        strSql += ",T105 =  " & Decimal.Parse(T105.Text).ToString()

        strSql += ",T106 =  " & Decimal.Parse(T106.Text).ToString()

        strSql += ",T111 =  " & Decimal.Parse(T111.Text).ToString()

        strSql += ",T112 =  " & Decimal.Parse(T112.Text).ToString()

        strSql += ",T114 =  " & Decimal.Parse(T114.Text).ToString()

        strSql += ",T115 =  " & Decimal.Parse(T115.Text).ToString()

        strSql += ",T116 =  " & Decimal.Parse(T116.Text).ToString()

        strSql += ",T121 =  " & Decimal.Parse(T121.Text).ToString()

        strSql += ",T131 =  " & Decimal.Parse(T131.Text).ToString()

        strSql += ",T141 =  " & Decimal.Parse(T141.Text).ToString()

        ' The new token from Data_Update, so a later save by another session will fail its own
        ' token check.
        strSql += ",UPDCHK = '" & gupdchk(0) & "'"  '更新チェック用

        strSql += "  where TUKI =  '" & gﾈﾝｹﾞﾂ & "' " _
                   & " and  TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString() & " " _
                   & " and  HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString() & " " _
                   & " and  DIV =  " & gdiv
        ' Optimistic lock condition: when another save has changed UPDCHK since this page read the
        ' row, no row matches and Data_Update reports the conflict.
        strSql += " AND UPDCHK = '" & gupdchk(1) & "';"  '更新チェック用

        Return strSql
    End Function

    ''' <summary>
    ''' Register flow: validate, then in one transaction update the row and reload it so the boxes
    ''' and the expected token come from the stored data, then commit. On any failure the token
    ''' array and the back button's confirm text are restored to their state before the click, and
    ''' the transaction is rolled back.
    ''' </summary>
    Protected Sub 登録ボタン_Click(ByVal sender As Object, ByVal e As EventArgs) Handles 登録ボタン.Click
        Dim db As New OdbcDatabase
        ' Nine elements (0 to 8), matching the nine-slot gupdchk and the copy count of 9 below.
        Dim gupdtmp(8) As String
        Dim strFun As String = System.Reflection.MethodBase.GetCurrentMethod.Name

        'データチェック
        If Gamen_Check() = True Then
            ' Snapshot taken because Data_Update overwrites the tokens and the session before the
            ' transaction is known to succeed.
            Array.Copy(gupdchk, gupdtmp, 9)
            ' Saved so the "unsaved" confirm can be put back if the save fails.
            Dim clicktmp As String = 戻るボタン.OnClientClick
            Try
                db.Connect("kokuho")
                db.BeginTransaction()
                ' Emptying the back button's confirm right after the update marks the data as
                ' saved, which 戻るボタン_Click then treats as nothing to discard.
                Data_Update(db)
                戻るボタン.OnClientClick = ""
                ' The reload reads back through the same connection and transaction, and Gamen_Set
                ' stores the row's new UPDCHK as the expected token.
                Data_Set(db)
                ' The commit comes only after the reload, so a failure while reading back also
                ' undoes the update.
                db.CommitTransaction()
                Call JMsgBox("データ登録", "入力したデータを登録しました。")
                戻るボタン.Focus()
            Catch ex As Exception
                ' Restores the tokens read before the click. Otherwise the session would keep the
                ' token from the rolled-back update and every later save would fail the lock
                ' check.
                Array.Copy(gupdtmp, gupdchk, 9)
                ' No token is pending after a failed save.
                gupdchk(0) = String.Empty
                Session("UpdChk") = gupdchk
                戻るボタン.OnClientClick = clicktmp
                ' Undoes the UPDATE so the stored row and the restored expected token match again.
                db.RollbackTransaction()
                Dim strIP As String = System.Web.HttpContext.Current.Request.UserHostAddress
                Dim sBrowser As String = Me.Request.Browser.Browser & Me.Request.Browser.Version
                Call cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, strIP, sBrowser, guserid, "食事差額画", strFun, ex.Source, ex.Message))
                Call JMsgBox(strFun, ex.Message)
            Finally
                ' Runs on both paths, after the commit or the rollback.
                db.Disconnect()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Leaves the screen. The division picks the log title suffix and the 地単有無表 flag column. If the
    ''' data was saved, or the screen is the view-only 全体 division, TGSJ画 is called for divisions
    ''' other than 0 and completion is logged. Otherwise the row may be deleted and a cancellation
    ''' is logged. Finally the user returns to the calling menu.
    ''' </summary>
    Protected Sub 戻るボタン_Click(ByVal sender As Object, ByVal e As EventArgs) Handles 戻るボタン.Click
        Dim strTitle As String = "入力処理　食事差額"
        Dim strTable As String = ""

        '呼び元へフラグ更新
        Select Case gdiv
            ' A division outside 0 to 5 leaves the title without a suffix and strTable empty.
            Case 0    '全体
                strTitle &= "（全体）"
                strTable = "FLG0203"
            Case 1    '一般
                strTitle &= "（一般）"
                strTable = "FLG0213"
            Case 2    ''７０歳以上一般分
                strTitle &= "（70一）"
                strTable = "FLG0223"
            Case 3    '70現
                strTitle &= "（70現）"
                strTable = "FLG0233"
            Case 4    '40未就
                strTitle &= "（未就）"
                strTable = "FLG0243"
            Case 5    '前期
                strTitle &= "（前期）"
                strTable = "FLG0253"
        End Select
        ' An empty confirm means either a successful save on this screen or the view-only division
        ' 0; the browser confirm has already run before this postback when the text was not empty.
        If Me.戻るボタン.OnClientClick = "" Then
            Dim tang As New TanClass
            ' Division 0 only logs; the other divisions first call TGSJ画 with the month,
            ' prefecture and insurer.
            If gdiv <> 0 Then
                Call tang.TGSJ画(gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ)
            End If
            Call cm.Log_Put(Me.guserid, Me.gﾈﾝﾄﾞ, Me.gﾈﾝｹﾞﾂ, HnmLabel.Text, "地単月次", strTitle, "")
        Else
            Dim dbKoumu As OdbcDatabase = New OdbcDatabase
            ' Delete statement for the current key, built the same way as the select and update
            ' conditions.
            Dim strSql As String = "Delete From 食事差額 Where TUKI ='" & gﾈﾝｹﾞﾂ & "' And TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And DIV = " & gdiv & ";"
            ' Reads this division's flag column from 地単有無表 for the month, prefecture and insurer;
            ' the DIV condition is fixed at 1 whatever the page's division.
            Dim dTmp As Decimal = cm.Refer2("地単有無表", strTable, "TUKI ='" & gﾈﾝｹﾞﾂ & "'" & " And TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And DIV = 1", "")
            ' The row is deleted only when that flag is 0.
            If dTmp = 0 Then
                dbKoumu.Connect("kokuho")
                dbKoumu.ExecuteSql5(strSql, -1)
                dbKoumu.Disconnect()
                dbKoumu.Dispose()
            End If
            ' The cancellation is logged whether or not the row was deleted.
            Call cm.Log_Put(Me.guserid, Me.gﾈﾝﾄﾞ, Me.gﾈﾝｹﾞﾂ, HnmLabel.Text, "地単月次", strTitle & "（キャンセル）", "")
        End If
        ' With no caller recorded in the parameters, the user goes to TGMENU.aspx.
        If gmenu = "" Then
            Response.Redirect("TGMENU.aspx")
        Else
            Response.Redirect(gmenu)
        End If
    End Sub
    ''' <summary>
    ''' Queues a script that opens pName in a 900 by 750 popup. The random number from 0 to 99998
    ''' makes the registration key vary, so several pop-ups registered in one response are less
    ''' likely to share a key and be dropped.
    ''' </summary>
    Private Sub Window_Open(ByVal pName As String, Optional ByVal pTitle As String = "印刷画面")
        Dim iRnd As Integer = New Random().Next(99999)
        Page.ClientScript.RegisterStartupScript(Me.GetType(), "Key" & iRnd.ToString("00000"), _
                                               "<script type='text/javascript'>" & _
                                               "window.open('" & pName & "','" & pTitle & "','scrollbars=yes,left=0,top=0,resizable=yes,width=900,height=750')" & _
                                               "</script>")
    End Sub
    ''' <summary>
    ''' Queues a browser alert showing the title, a line break and the message. Line breaks and both
    ''' quote characters are removed from the message so they cannot end the JavaScript string
    ''' literal. The fixed key "Mess1" means only the first alert registered in a response is
    ''' emitted; later calls in the same request are ignored.
    ''' </summary>
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)
        pMsg2 = pMsg2.Replace(vbCr, "").Replace(vbLf, "").Replace("'", "").Replace("""", "")
        ClientScript.RegisterClientScriptBlock(Me.GetType(), "Mess1", "<script type='text/javascript'>alert('" & pMsg1 & "\n" & pMsg2 & "'); </script>")
    End Sub
End Class
