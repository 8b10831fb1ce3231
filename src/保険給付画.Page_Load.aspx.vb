' Handles page load for a web form that shows a text-box grid for one prefecture, insurer, month
' and division. It needs a parameter structure in Session("Param"); without one the user is sent
' to the login page in timeout mode. On every request it copies that structure into page fields,
' builds a composite key and picks up an optional Session("UpdChk") value. On the first request
' only, it locks the grid, adds select-on-focus handlers and fills the header labels and row
' captions from master lookups through _common. It then mirrors the captions into a second _N set,
' calls Data_Set and moves focus to the first editable text box it finds.
Imports System.Data
Imports System.Data.SqlClient
Imports BRINOVAN.ClsCommon
Imports BRINOVAN.ClsCom
Imports System.Web.UI
Partial Public Class 保険給付画
    Inherits System.Web.UI.Page


    ''' <summary>
    ''' The code above the IsPostBack test runs on every request, postbacks included, so the page
    ''' fields are refreshed each time. Control setup runs once, and view state carries ReadOnly,
    ''' Attributes and Text across later postbacks.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Response.Redirect with one argument ends the response, so nothing below runs while
        ' _paramStruct is still Nothing.
        If Session("Param") Is Nothing Then
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            ' The session object is assigned as it is, so it must carry every field read below
            ' (guserid, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝｹﾞﾂ, gﾈﾝﾄﾞ, gdiv, gmenu, gikbn1-3,
            ' gskbn1-3).
            _paramStruct = Session("Param")
        End If

        '引き数セット
        guserid = _paramStruct.guserid
        ' These five values feed _checkKey and every lookup filter in the first-request block.
        ' yearMonth and fiscalYear are formatted as dates and the other three as integers, so
        ' changing their types breaks those format strings.
        prefectureNumber = _paramStruct.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
        insurerNumber = _paramStruct.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
        yearMonth = _paramStruct.gﾈﾝｹﾞﾂ
        fiscalYear = _paramStruct.gﾈﾝﾄﾞ
        _division = _paramStruct.gdiv
        gmenu = _paramStruct.gmenu
        ' The three ikbn and three skbn values are only copied into fields here and are not read
        ' anywhere else in this method.
        _category1 = _paramStruct.gikbn1
        _category2 = _paramStruct.gikbn2
        _category3 = _paramStruct.gikbn3
        _subCategory1 = _paramStruct.gskbn1
        _subCategory2 = _paramStruct.gskbn2
        _subCategory3 = _paramStruct.gskbn3

        ' Fixed-width key of 4+6+2+3+2 = 17 characters. For example, fiscal year 2023, yearMonth
        ' June 2023, prefecture 7, insurer 5 and division 1 give "2023" & "202306" & "07" & "005"
        ' & "01" = "20232023060700501". Values wider than their pad (prefecture 100, say) lengthen
        ' the key.
        _checkKey = fiscalYear.ToString("yyyy") & yearMonth.ToString("yyyyMM") & prefectureNumber.ToString("d2") & insurerNumber.ToString("d3") & _division.ToString("d2")
        ' _updateCheck is overwritten only when the session holds a value; otherwise it keeps
        ' whatever it already had.
        If Not Session("UpdChk") Is Nothing Then
            _updateCheck = Session("UpdChk")
        End If

        ' Setup is skipped on postback so user edits and values restored from view state are not
        ' overwritten by fresh lookups.
        If Not IsPostBack Then
            戻るボタン.OnClientClick = "return confirm('データの登録がされていません。よろしいですか？');"
            ' These three are hidden but still filled below, and 年月 embeds 診療月.Text, so they must
            ' not be removed.
            NENDO.Visible = False : MonthLabel.Visible = False : 診療月.Visible = False
            ' Rows 1-4 have three cells and rows 5-28 have six. All of them are made read-only on
            ' first load, and because ReadOnly persists in view state, any later editability
            ' change has to be made after this block or in an event handler.
            InputRow1Col1.ReadOnly = True : InputRow1Col2.ReadOnly = True : InputRow1Col3.ReadOnly = True : InputRow2Col1.ReadOnly = True : InputRow2Col2.ReadOnly = True : InputRow2Col3.ReadOnly = True
            InputRow3Col1.ReadOnly = True : InputRow3Col2.ReadOnly = True : InputRow3Col3.ReadOnly = True : InputRow4Col1.ReadOnly = True : InputRow4Col2.ReadOnly = True : InputRow4Col3.ReadOnly = True
            InputRow5Col1.ReadOnly = True : InputRow5Col2.ReadOnly = True : InputRow5Col3.ReadOnly = True : InputRow5Col4.ReadOnly = True : InputRow5Col5.ReadOnly = True : InputRow5Col6.ReadOnly = True
            InputRow6Col1.ReadOnly = True : InputRow6Col2.ReadOnly = True : InputRow6Col3.ReadOnly = True : InputRow6Col4.ReadOnly = True : InputRow6Col5.ReadOnly = True : InputRow6Col6.ReadOnly = True
            InputRow7Col1.ReadOnly = True : InputRow7Col2.ReadOnly = True : InputRow7Col3.ReadOnly = True : InputRow7Col4.ReadOnly = True : InputRow7Col5.ReadOnly = True : InputRow7Col6.ReadOnly = True
            ' From row 8 the cell names change pattern: rows 19, 20, 22 and 23 use the
            ' MotherHousehold, FatherHousehold, Other and OtherOne names, and row 24 starts with
            ' OtherTwoTextBox1. A new row has to be added both here and in the onfocus list below.
            Row8Col1.ReadOnly = True : Row8Col2.ReadOnly = True : Row8Col3.ReadOnly = True : Row8Col4.ReadOnly = True : Row8Col5.ReadOnly = True : Row8Col6.ReadOnly = True
            Row9Col1.ReadOnly = True : Row9Col2.ReadOnly = True : Row9Col3.ReadOnly = True : Row9Col4.ReadOnly = True : Row9Col5.ReadOnly = True : Row9Col6.ReadOnly = True
            Row10Col1.ReadOnly = True : Row10Col2.ReadOnly = True : Row10Col3.ReadOnly = True : Row10Col4.ReadOnly = True : Row10Col5.ReadOnly = True : Row10Col6.ReadOnly = True
            Row11Col1.ReadOnly = True : Row11Col2.ReadOnly = True : Row11Col3.ReadOnly = True : Row11Col4.ReadOnly = True : Row11Col5.ReadOnly = True : Row11Col6.ReadOnly = True
            Row12Col1.ReadOnly = True : Row12Col2.ReadOnly = True : Row12Col3.ReadOnly = True : Row12Col4.ReadOnly = True : Row12Col5.ReadOnly = True : Row12Col6.ReadOnly = True
            Row13Col1.ReadOnly = True : Row13Col2.ReadOnly = True : Row13Col3.ReadOnly = True : Row13Col4.ReadOnly = True : Row13Col5.ReadOnly = True : Row13Col6.ReadOnly = True
            Row14Col1.ReadOnly = True : Row14Col2.ReadOnly = True : Row14Col3.ReadOnly = True : Row14Col4.ReadOnly = True : Row14Col5.ReadOnly = True : Row14Col6.ReadOnly = True
            Row15Col1.ReadOnly = True : Row15Col2.ReadOnly = True : Row15Col3.ReadOnly = True : Row15Col4.ReadOnly = True : Row15Col5.ReadOnly = True : Row15Col6.ReadOnly = True
            Row16Col1.ReadOnly = True : Row16Col2.ReadOnly = True : Row16Col3.ReadOnly = True : Row16Col4.ReadOnly = True : Row16Col5.ReadOnly = True : Row16Col6.ReadOnly = True
            Row17Col1.ReadOnly = True : Row17Col2.ReadOnly = True : Row17Col3.ReadOnly = True : Row17Col4.ReadOnly = True : Row17Col5.ReadOnly = True : Row17Col6.ReadOnly = True
            Row18Col1.ReadOnly = True : Row18Col2.ReadOnly = True : Row18Col3.ReadOnly = True : Row18Col4.ReadOnly = True : Row18Col5.ReadOnly = True : Row18Col6.ReadOnly = True
            MotherHouseholdTextBox1.ReadOnly = True : MotherHouseholdTextBox2.ReadOnly = True : MotherHouseholdTextBox3.ReadOnly = True : MotherHouseholdTextBox4.ReadOnly = True : MotherHouseholdTextBox5.ReadOnly = True : MotherHouseholdTextBox6.ReadOnly = True
            FatherHouseholdTextBox1.ReadOnly = True : FatherHouseholdTextBox2.ReadOnly = True : FatherHouseholdTextBox3.ReadOnly = True : FatherHouseholdTextBox4.ReadOnly = True : FatherHouseholdTextBox5.ReadOnly = True : FatherHouseholdTextBox6.ReadOnly = True
            Row21Col1.ReadOnly = True : Row21Col2.ReadOnly = True : Row21Col3.ReadOnly = True : Row21Col4.ReadOnly = True : Row21Col5.ReadOnly = True : Row21Col6.ReadOnly = True
            OtherTextBox1.ReadOnly = True : OtherTextBox2.ReadOnly = True : OtherTextBox3.ReadOnly = True : OtherTextBox4.ReadOnly = True : OtherTextBox5.ReadOnly = True : OtherTextBox6.ReadOnly = True
            OtherOneTextBox1.ReadOnly = True : OtherOneTextBox2.ReadOnly = True : OtherOneTextBox3.ReadOnly = True : OtherOneTextBox4.ReadOnly = True : OtherOneTextBox5.ReadOnly = True : OtherOneTextBox6.ReadOnly = True
            OtherTwoTextBox1.ReadOnly = True : Row24Col2.ReadOnly = True : Row24Col3.ReadOnly = True : Row24Col4.ReadOnly = True : Row24Col5.ReadOnly = True : Row24Col6.ReadOnly = True
            Row25Col1.ReadOnly = True : Row25Col2.ReadOnly = True : Row25Col3.ReadOnly = True : Row25Col4.ReadOnly = True : Row25Col5.ReadOnly = True : Row25Col6.ReadOnly = True
            Row26Col1.ReadOnly = True : Row26Col2.ReadOnly = True : Row26Col3.ReadOnly = True : Row26Col4.ReadOnly = True : Row26Col5.ReadOnly = True : Row26Col6.ReadOnly = True
            Row27Col1.ReadOnly = True : Row27Col2.ReadOnly = True : Row27Col3.ReadOnly = True : Row27Col4.ReadOnly = True : Row27Col5.ReadOnly = True : Row27Col6.ReadOnly = True
            Row28Col1.ReadOnly = True : Row28Col2.ReadOnly = True : Row28Col3.ReadOnly = True : Row28Col4.ReadOnly = True : Row28Col5.ReadOnly = True : Row28Col6.ReadOnly = True

            ' Setting onfocus to this.select() highlights a box's whole content when it gains
            ' focus, so typing replaces the value. The attribute is added once and survives
            ' postbacks through view state.
            InputRow1Col1.Attributes.Add("onfocus", "this.select();") : InputRow1Col2.Attributes.Add("onfocus", "this.select();") : InputRow1Col3.Attributes.Add("onfocus", "this.select();")
            InputRow2Col1.Attributes.Add("onfocus", "this.select();") : InputRow2Col2.Attributes.Add("onfocus", "this.select();") : InputRow2Col3.Attributes.Add("onfocus", "this.select();")
            InputRow3Col1.Attributes.Add("onfocus", "this.select();") : InputRow3Col2.Attributes.Add("onfocus", "this.select();") : InputRow3Col3.Attributes.Add("onfocus", "this.select();")
            InputRow4Col1.Attributes.Add("onfocus", "this.select();") : InputRow4Col2.Attributes.Add("onfocus", "this.select();") : InputRow4Col3.Attributes.Add("onfocus", "this.select();")
            InputRow5Col1.Attributes.Add("onfocus", "this.select();") : InputRow5Col2.Attributes.Add("onfocus", "this.select();") : InputRow5Col3.Attributes.Add("onfocus", "this.select();")
            InputRow5Col4.Attributes.Add("onfocus", "this.select();") : InputRow5Col5.Attributes.Add("onfocus", "this.select();") : InputRow5Col6.Attributes.Add("onfocus", "this.select();")
            InputRow6Col1.Attributes.Add("onfocus", "this.select();") : InputRow6Col2.Attributes.Add("onfocus", "this.select();") : InputRow6Col3.Attributes.Add("onfocus", "this.select();")
            InputRow6Col4.Attributes.Add("onfocus", "this.select();") : InputRow6Col5.Attributes.Add("onfocus", "this.select();") : InputRow6Col6.Attributes.Add("onfocus", "this.select();")
            高齢身障.Attributes.Add("onfocus", "this.select();") : 高齢身障名.Attributes.Add("onfocus", "this.select();")
            InputRow7Col1.Attributes.Add("onfocus", "this.select();") : InputRow7Col2.Attributes.Add("onfocus", "this.select();") : InputRow7Col3.Attributes.Add("onfocus", "this.select();")
            InputRow7Col4.Attributes.Add("onfocus", "this.select();") : InputRow7Col5.Attributes.Add("onfocus", "this.select();") : InputRow7Col6.Attributes.Add("onfocus", "this.select();")
            重度身障.Attributes.Add("onfocus", "this.select();") : 重度身障名.Attributes.Add("onfocus", "this.select();")
            Row8Col1.Attributes.Add("onfocus", "this.select();") : Row8Col2.Attributes.Add("onfocus", "this.select();") : Row8Col3.Attributes.Add("onfocus", "this.select();")
            Row8Col4.Attributes.Add("onfocus", "this.select();") : Row8Col5.Attributes.Add("onfocus", "this.select();") : Row8Col6.Attributes.Add("onfocus", "this.select();")
            乳幼児.Attributes.Add("onfocus", "this.select();") : 乳幼児名.Attributes.Add("onfocus", "this.select();")
            Row9Col1.Attributes.Add("onfocus", "this.select();") : Row9Col2.Attributes.Add("onfocus", "this.select();") : Row9Col3.Attributes.Add("onfocus", "this.select();")
            Row9Col4.Attributes.Add("onfocus", "this.select();") : Row9Col5.Attributes.Add("onfocus", "this.select();") : Row9Col6.Attributes.Add("onfocus", "this.select();")
            母子家庭.Attributes.Add("onfocus", "this.select();") : 母子家庭名.Attributes.Add("onfocus", "this.select();")
            Row10Col1.Attributes.Add("onfocus", "this.select();") : Row10Col2.Attributes.Add("onfocus", "this.select();") : Row10Col3.Attributes.Add("onfocus", "this.select();")
            Row10Col4.Attributes.Add("onfocus", "this.select();") : Row10Col5.Attributes.Add("onfocus", "this.select();") : Row10Col6.Attributes.Add("onfocus", "this.select();")
            父子家庭.Attributes.Add("onfocus", "this.select();") : 父子家庭名.Attributes.Add("onfocus", "this.select();")
            Row11Col1.Attributes.Add("onfocus", "this.select();") : Row11Col2.Attributes.Add("onfocus", "this.select();") : Row11Col3.Attributes.Add("onfocus", "this.select();")
            Row11Col4.Attributes.Add("onfocus", "this.select();") : Row11Col5.Attributes.Add("onfocus", "this.select();") : Row11Col6.Attributes.Add("onfocus", "this.select();")
            単独.Attributes.Add("onfocus", "this.select();") : 単独名.Attributes.Add("onfocus", "this.select();")
            Row12Col1.Attributes.Add("onfocus", "this.select();") : Row12Col2.Attributes.Add("onfocus", "this.select();") : Row12Col3.Attributes.Add("onfocus", "this.select();")
            Row12Col4.Attributes.Add("onfocus", "this.select();") : Row12Col5.Attributes.Add("onfocus", "this.select();") : Row12Col6.Attributes.Add("onfocus", "this.select();")
            その他.Attributes.Add("onfocus", "this.select();") : その他名.Attributes.Add("onfocus", "this.select();")
            Row13Col1.Attributes.Add("onfocus", "this.select();") : Row13Col2.Attributes.Add("onfocus", "this.select();") : Row13Col3.Attributes.Add("onfocus", "this.select();")
            Row13Col4.Attributes.Add("onfocus", "this.select();") : Row13Col5.Attributes.Add("onfocus", "this.select();") : Row13Col6.Attributes.Add("onfocus", "this.select();")
            その他１.Attributes.Add("onfocus", "this.select();") : その他１名.Attributes.Add("onfocus", "this.select();")
            Row14Col1.Attributes.Add("onfocus", "this.select();") : Row14Col2.Attributes.Add("onfocus", "this.select();") : Row14Col3.Attributes.Add("onfocus", "this.select();")
            Row14Col4.Attributes.Add("onfocus", "this.select();") : Row14Col5.Attributes.Add("onfocus", "this.select();") : Row14Col6.Attributes.Add("onfocus", "this.select();")
            その他２.Attributes.Add("onfocus", "this.select();") : その他２名.Attributes.Add("onfocus", "this.select();")
            ' Rows 6-15 are followed by the first ten code/name pairs, and rows 16-25 by the _N
            ' pairs in the same order.
            Row15Col1.Attributes.Add("onfocus", "this.select();") : Row15Col2.Attributes.Add("onfocus", "this.select();") : Row15Col3.Attributes.Add("onfocus", "this.select();")
            Row15Col4.Attributes.Add("onfocus", "this.select();") : Row15Col5.Attributes.Add("onfocus", "this.select();") : Row15Col6.Attributes.Add("onfocus", "this.select();")
            一般.Attributes.Add("onfocus", "this.select();") : 一般名.Attributes.Add("onfocus", "this.select();")
            Row16Col1.Attributes.Add("onfocus", "this.select();") : Row16Col2.Attributes.Add("onfocus", "this.select();") : Row16Col3.Attributes.Add("onfocus", "this.select();")
            Row16Col4.Attributes.Add("onfocus", "this.select();") : Row16Col5.Attributes.Add("onfocus", "this.select();") : Row16Col6.Attributes.Add("onfocus", "this.select();")
            高齢身障_N.Attributes.Add("onfocus", "this.select();") : 高齢身障名_N.Attributes.Add("onfocus", "this.select();")
            Row17Col1.Attributes.Add("onfocus", "this.select();") : Row17Col2.Attributes.Add("onfocus", "this.select();") : Row17Col3.Attributes.Add("onfocus", "this.select();")
            Row17Col4.Attributes.Add("onfocus", "this.select();") : Row17Col5.Attributes.Add("onfocus", "this.select();") : Row17Col6.Attributes.Add("onfocus", "this.select();")
            重度身障_N.Attributes.Add("onfocus", "this.select();") : 重度身障名_N.Attributes.Add("onfocus", "this.select();")
            Row18Col1.Attributes.Add("onfocus", "this.select();") : Row18Col2.Attributes.Add("onfocus", "this.select();") : Row18Col3.Attributes.Add("onfocus", "this.select();")
            Row18Col4.Attributes.Add("onfocus", "this.select();") : Row18Col5.Attributes.Add("onfocus", "this.select();") : Row18Col6.Attributes.Add("onfocus", "this.select();")
            乳幼児_N.Attributes.Add("onfocus", "this.select();") : 乳幼児名_N.Attributes.Add("onfocus", "this.select();")
            MotherHouseholdTextBox1.Attributes.Add("onfocus", "this.select();") : MotherHouseholdTextBox2.Attributes.Add("onfocus", "this.select();") : MotherHouseholdTextBox3.Attributes.Add("onfocus", "this.select();")
            MotherHouseholdTextBox4.Attributes.Add("onfocus", "this.select();") : MotherHouseholdTextBox5.Attributes.Add("onfocus", "this.select();") : MotherHouseholdTextBox6.Attributes.Add("onfocus", "this.select();")
            母子家庭_N.Attributes.Add("onfocus", "this.select();") : 母子家庭名_N.Attributes.Add("onfocus", "this.select();")
            FatherHouseholdTextBox1.Attributes.Add("onfocus", "this.select();") : FatherHouseholdTextBox2.Attributes.Add("onfocus", "this.select();") : FatherHouseholdTextBox3.Attributes.Add("onfocus", "this.select();")
            FatherHouseholdTextBox4.Attributes.Add("onfocus", "this.select();") : FatherHouseholdTextBox5.Attributes.Add("onfocus", "this.select();") : FatherHouseholdTextBox6.Attributes.Add("onfocus", "this.select();")
            父子家庭_N.Attributes.Add("onfocus", "this.select();") : 父子家庭名_N.Attributes.Add("onfocus", "this.select();")
            Row21Col1.Attributes.Add("onfocus", "this.select();") : Row21Col2.Attributes.Add("onfocus", "this.select();") : Row21Col3.Attributes.Add("onfocus", "this.select();")
            Row21Col4.Attributes.Add("onfocus", "this.select();") : Row21Col5.Attributes.Add("onfocus", "this.select();") : Row21Col6.Attributes.Add("onfocus", "this.select();")
            単独_N.Attributes.Add("onfocus", "this.select();") : 単独名_N.Attributes.Add("onfocus", "this.select();")
            OtherTextBox1.Attributes.Add("onfocus", "this.select();") : OtherTextBox2.Attributes.Add("onfocus", "this.select();") : OtherTextBox3.Attributes.Add("onfocus", "this.select();")
            OtherTextBox4.Attributes.Add("onfocus", "this.select();") : OtherTextBox5.Attributes.Add("onfocus", "this.select();") : OtherTextBox6.Attributes.Add("onfocus", "this.select();")
            その他_N.Attributes.Add("onfocus", "this.select();") : その他名_N.Attributes.Add("onfocus", "this.select();")
            OtherOneTextBox1.Attributes.Add("onfocus", "this.select();") : OtherOneTextBox2.Attributes.Add("onfocus", "this.select();") : OtherOneTextBox3.Attributes.Add("onfocus", "this.select();")
            OtherOneTextBox4.Attributes.Add("onfocus", "this.select();") : OtherOneTextBox5.Attributes.Add("onfocus", "this.select();") : OtherOneTextBox6.Attributes.Add("onfocus", "this.select();")
            ' OtherOneCountLabel and OtherOneNameLabel take the place of an _N pair for the
            ' OtherOne row and are filled the same way at the copy steps below.
            OtherOneCountLabel.Attributes.Add("onfocus", "this.select();") : OtherOneNameLabel.Attributes.Add("onfocus", "this.select();")
            OtherTwoTextBox1.Attributes.Add("onfocus", "this.select();") : Row24Col2.Attributes.Add("onfocus", "this.select();") : Row24Col3.Attributes.Add("onfocus", "this.select();")
            Row24Col4.Attributes.Add("onfocus", "this.select();") : Row24Col5.Attributes.Add("onfocus", "this.select();") : Row24Col6.Attributes.Add("onfocus", "this.select();")
            OtherTwoN.Attributes.Add("onfocus", "this.select();") : OtherTwoNameN.Attributes.Add("onfocus", "this.select();")
            Row25Col1.Attributes.Add("onfocus", "this.select();") : Row25Col2.Attributes.Add("onfocus", "this.select();") : Row25Col3.Attributes.Add("onfocus", "this.select();")
            Row25Col4.Attributes.Add("onfocus", "this.select();") : Row25Col5.Attributes.Add("onfocus", "this.select();") : Row25Col6.Attributes.Add("onfocus", "this.select();")
            一般_N.Attributes.Add("onfocus", "this.select();") : 一般名_N.Attributes.Add("onfocus", "this.select();")
            Row26Col1.Attributes.Add("onfocus", "this.select();") : Row26Col2.Attributes.Add("onfocus", "this.select();") : Row26Col3.Attributes.Add("onfocus", "this.select();")
            Row26Col4.Attributes.Add("onfocus", "this.select();") : Row26Col5.Attributes.Add("onfocus", "this.select();") : Row26Col6.Attributes.Add("onfocus", "this.select();")
            ' Rows 26-28 have no code/name pair after them.
            Row27Col1.Attributes.Add("onfocus", "this.select();") : Row27Col2.Attributes.Add("onfocus", "this.select();") : Row27Col3.Attributes.Add("onfocus", "this.select();")
            Row27Col4.Attributes.Add("onfocus", "this.select();") : Row27Col5.Attributes.Add("onfocus", "this.select();") : Row27Col6.Attributes.Add("onfocus", "this.select();")
            Row28Col1.Attributes.Add("onfocus", "this.select();") : Row28Col2.Attributes.Add("onfocus", "this.select();") : Row28Col3.Attributes.Add("onfocus", "this.select();")
            Row28Col4.Attributes.Add("onfocus", "this.select();") : Row28Col5.Attributes.Add("onfocus", "this.select();") : Row28Col6.Attributes.Add("onfocus", "this.select();")


            ' NENDO shows fiscalYear as yyyy/MM/dd, but the control is hidden.
            NENDO.Text = fiscalYear.ToString("yyyy/MM/dd")
            ' The "00" format pads to two digits, so 7 becomes "07"; values of 100 or more print
            ' in full.
            PrefectureCodeLabel.Text = prefectureNumber.ToString("00")
            ' The filter is built from the label text set on the line before, so that line must
            ' stay first. The lookup reads TNM from 都道府県ﾏｽﾀ for that TCD.
            TypeNameLabel.Text = _common.Refer("都道府県ﾏｽﾀ", "TNM", "TCD = " & PrefectureCodeLabel.Text, "")
            ' The "000" format pads to three digits, so 5 becomes "005".
            HeadCodeLabel.Text = insurerNumber.ToString("000")
            ' After this lookup, 診療月 takes the month three back from yearMonth, so January gives
            ' "10月診療分". 区分 maps _division 0-5 to fixed captions and any other value to an empty
            ' string.
            HeadNameLabel.Text = _common.Refer("保険者マスタ", "HNM", "HCD = " & HeadCodeLabel.Text, "")

            診療月.Text = yearMonth.AddMonths(-3).ToString("M月") & "診療分"
            年月.Text = _common.GetWareki(fiscalYear.ToString("yyyyMMdd")) & "年度　：　" & _common.GetWareki(yearMonth.ToString("yyyyMMdd")) & "年 " & yearMonth.ToString("M月") & "（" & 診療月.Text & "）"
            区分.Text = If(_division = 0, "【全 体 分】", If(_division = 1, "【一 般 分】", If(_division = 2, "【７０歳以上一般分】", If(_division = 3, "【７０歳以上現役並み所得者分】", If(_division = 4, "【未就学児分】", If(_division = 5, "【前期高齢者分】", ""))))))

            高齢身障.Text = _common.Refer2("地単事業設定", "CD", "NO=1 and TCD=" & prefectureNumber & " and HCD=" & insurerNumber & " and NENDO='" & fiscalYear & "'", "").ToString("#")
            重度身障.Text = _common.Refer2("地単事業設定", "CD", "NO=2 and TCD=" & prefectureNumber & " and HCD=" & insurerNumber & " and NENDO='" & fiscalYear & "'", "").ToString("#")
            乳幼児.Text = _common.Refer2("地単事業設定", "CD", "NO=3 and TCD=" & prefectureNumber & " and HCD=" & insurerNumber & " and NENDO='" & fiscalYear & "'", "").ToString("#")
            母子家庭.Text = _common.Refer2("地単事業設定", "CD", "NO=4 and TCD=" & prefectureNumber & " and HCD=" & insurerNumber & " and NENDO='" & fiscalYear & "'", "").ToString("#")
            父子家庭.Text = _common.Refer2("地単事業設定", "CD", "NO=5 and TCD=" & prefectureNumber & " and HCD=" & insurerNumber & " and NENDO='" & fiscalYear & "'", "").ToString("#")
            単独.Text = _common.Refer2("地単事業設定", "CD", "NO=6 and TCD=" & prefectureNumber & " and HCD=" & insurerNumber & " and NENDO='" & fiscalYear & "'", "").ToString("#")
            その他.Text = _common.Refer2("地単事業設定", "CD", "NO=7 and TCD=" & prefectureNumber & " and HCD=" & insurerNumber & " and NENDO='" & fiscalYear & "'", "").ToString("#")
            その他１.Text = _common.Refer2("地単事業設定", "CD", "NO=8 and TCD=" & prefectureNumber & " and HCD=" & insurerNumber & " and NENDO='" & fiscalYear & "'", "").ToString("#")
            その他２.Text = _common.Refer2("地単事業設定", "CD", "NO=9 and TCD=" & prefectureNumber & " and HCD=" & insurerNumber & " and NENDO='" & fiscalYear & "'", "").ToString("#")
            一般.Text = 25

            高齢身障名.Text = _common.Refer("地単事業設定", "事業名", "NO=1 and TCD=" & prefectureNumber & " and HCD=" & insurerNumber & " and NENDO='" & fiscalYear & "'", "")
            重度身障名.Text = _common.Refer("地単事業設定", "事業名", "NO=2 and TCD=" & prefectureNumber & " and HCD=" & insurerNumber & " and NENDO='" & fiscalYear & "'", "")
            乳幼児名.Text = _common.Refer("地単事業設定", "事業名", "NO=3 and TCD=" & prefectureNumber & " and HCD=" & insurerNumber & " and NENDO='" & fiscalYear & "'", "")
            母子家庭名.Text = _common.Refer("地単事業設定", "事業名", "NO=4 and TCD=" & prefectureNumber & " and HCD=" & insurerNumber & " and NENDO='" & fiscalYear & "'", "")
            父子家庭名.Text = _common.Refer("地単事業設定", "事業名", "NO=5 and TCD=" & prefectureNumber & " and HCD=" & insurerNumber & " and NENDO='" & fiscalYear & "'", "")
            単独名.Text = _common.Refer("地単事業設定", "事業名", "NO=6 and TCD=" & prefectureNumber & " and HCD=" & insurerNumber & " and NENDO='" & fiscalYear & "'", "")
            その他名.Text = _common.Refer("地単事業設定", "事業名", "NO=7 and TCD=" & prefectureNumber & " and HCD=" & insurerNumber & " and NENDO='" & fiscalYear & "'", "")
            その他１名.Text = _common.Refer("地単事業設定", "事業名", "NO=8 and TCD=" & prefectureNumber & " and HCD=" & insurerNumber & " and NENDO='" & fiscalYear & "'", "")
            その他２名.Text = _common.Refer("地単事業設定", "事業名", "NO=9 and TCD=" & prefectureNumber & " and HCD=" & insurerNumber & " and NENDO='" & fiscalYear & "'", "")
            一般名.Text = "一　般"

            高齢身障_N.Text = 高齢身障.Text
            重度身障_N.Text = 重度身障.Text
            乳幼児_N.Text = 乳幼児.Text
            母子家庭_N.Text = 母子家庭.Text
            父子家庭_N.Text = 父子家庭.Text
            単独_N.Text = 単独.Text
            その他_N.Text = その他.Text
            ' The Refer2 and Refer calls above read one 地単事業設定 row per NO from 1 to 9 for this
            ' TCD, HCD and NENDO. In those filters fiscalYear is concatenated with its default
            ' string form, which follows the current culture. 一般 is fixed at 25 and never looked
            ' up. The _N set copies the first set instead of querying again, so both blocks always
            ' show the same codes, and OtherOneCountLabel stands in for その他１_N.
            OtherOneCountLabel.Text = その他１.Text
            ' OtherTwoN stands in for その他２_N and takes the same code as その他２.
            OtherTwoN.Text = その他２.Text
            一般_N.Text = 一般.Text

            高齢身障名_N.Text = 高齢身障名.Text
            重度身障名_N.Text = 重度身障名.Text
            乳幼児名_N.Text = 乳幼児名.Text
            母子家庭名_N.Text = 母子家庭名.Text
            父子家庭名_N.Text = 父子家庭名.Text
            単独名_N.Text = 単独名.Text
            その他名_N.Text = その他名.Text
            ' Names are mirrored the same way, so a change to a first-block name lookup carries
            ' over to its _N twin.
            OtherOneNameLabel.Text = その他１名.Text
            ' OtherTwoNameN takes the name looked up for NO=9, and 一般名_N below gets the fixed text
            ' of 一般名.
            OtherTwoNameN.Text = その他２名.Text
            一般名_N.Text = 一般名.Text

            登録ボタン.Visible = False : 戻るボタン.OnClientClick = ""
            ' Just before this call, 登録ボタン is hidden and the back button's confirm prompt set
            ' earlier is cleared, so the first response has no confirm unless Data_Set sets one
            ' again. Data_Set runs only after every label and caption has been filled.
            Data_Set() '画面へ移送

            ' Searches only Page.Controls and one level below them. ctl and ctl2 are untyped, so
            ' ReadOnly and Focus are resolved at run time.
            For Each ctl In Page.Controls
                For Each ctl2 In ctl.Controls
                    ' The exact type-name match skips any subclass of TextBox. Because AndAlso
                    ' short-circuits, ReadOnly is read only on real TextBoxes, so the grid cells
                    ' made read-only above are passed over.
                    If ctl2.GetType.ToString = "System.Web.UI.WebControls.TextBox" AndAlso (ctl2.Visible = True And ctl2.ReadOnly = False) Then
                        ' Exit For leaves only the inner loop, so the outer loop goes on to the
                        ' next top-level control, and a later match there calls Focus again. The
                        ' page keeps the last control passed to Focus.
                        ctl2.Focus() : Exit For
                    End If
                Next
            Next

        End If
    End Sub


End Class
