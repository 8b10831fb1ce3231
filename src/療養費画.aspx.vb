' Declares the server controls and per-request state for an ASP.NET Web Forms page whose class is
' split across partial files. Each control is a Protected WithEvents field, which the page
' framework fills with the markup element whose ID matches the field name, so event handlers can
' attach through Handles clauses. The controls form a header of labels and a text box grid of five
' rows and five columns, with a block of labels before each row and after the last. The private
' fields below hold a user ID, numeric and date values, a transition mode, operation and
' calculation categories, and a duplicate-check keyword. Web Forms creates a new page instance for
' each request, so these fields start at their defaults every time unless the request sets them.
Partial Public Class 療養費画
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Binding works by matching names, so renaming any of these fields without changing the
    ''' control ID in the markup leaves the field Nothing at run time.
    ''' </summary>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm
    ''' <summary>
    ''' WithEvents lets a method declared with Handles ButtonDefault.Click subscribe to this button,
    ''' and the subscription moves with the field each time the framework assigns it.
    ''' </summary>
    Protected WithEvents ButtonDefault As Global.System.Web.UI.WebControls.Button
    Protected WithEvents Label2 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents NENDO As Global.System.Web.UI.WebControls.Label
    Protected WithEvents MonthLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 支給決定月 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 年月 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 区分 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 確認1 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label3 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 支給決定月1 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label8 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label9 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label10 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label11 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label12 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label13 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label16 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label17 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label18 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label19 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label20 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label22 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' The grid fields are named KeyRowNColMBox, with N and M each running from 1 to 5, giving
    ''' twenty-five boxes in all, so code can rebuild a name from its row and column numbers.
    ''' </summary>
    Protected WithEvents KeyRow1Col1Box As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KeyRow1Col2Box As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KeyRow1Col3Box As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KeyRow1Col4Box As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KeyRow1Col5Box As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Six labels sit between consecutive grid rows, and five follow the last row.
    ''' </summary>
    Protected WithEvents Label28 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label29 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label30 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label31 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label32 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label33 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents KeyRow2Col1Box As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KeyRow2Col2Box As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KeyRow2Col3Box As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KeyRow2Col4Box As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KeyRow2Col5Box As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label39 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label40 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label41 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label42 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label43 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label44 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents KeyRow3Col1Box As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KeyRow3Col2Box As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KeyRow3Col3Box As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KeyRow3Col4Box As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KeyRow3Col5Box As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label50 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label51 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label52 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label53 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label54 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label55 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents KeyRow4Col1Box As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KeyRow4Col2Box As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KeyRow4Col3Box As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KeyRow4Col4Box As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KeyRow4Col5Box As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label61 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label62 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label63 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label64 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label65 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label66 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents KeyRow5Col1Box As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KeyRow5Col2Box As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KeyRow5Col3Box As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KeyRow5Col4Box As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents KeyRow5Col5Box As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label72 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label73 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label74 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label75 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label76 As Global.System.Web.UI.WebControls.Label

    ''ユーザーID
    Private guserid As String

    ''' <summary>
    ''' Dim at class level makes a field Private. These Integer fields start at 0 on each request
    ''' until the page assigns them.
    ''' </summary>
    Dim gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer
    Dim gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer
    ''' <summary>
    ''' Date fields default to Date.MinValue, so a check against that value tells whether one has
    ''' been set during the current request.
    ''' </summary>
    Dim gﾈﾝｹﾞﾂ As Date
    Dim gﾈﾝﾄﾞ As Date

    ''//遷移モード：0=DEFAULT,1=表示,2=更新時
    Private gdiv As Integer
    ''' <summary>
    ''' gmenu starts as Nothing, not an empty string, so string members called on it before
    ''' assignment throw NullReferenceException. gdiv, declared just above, starts at 0, which its
    ''' own comment calls the default mode.
    ''' </summary>
    Private gmenu As String      '//操作メニュー

    ''' <summary>
    ''' Each calculation category is held twice, as Integer here and as String below. They are
    ''' separate fields, so assigning one leaves its counterpart unchanged.
    ''' </summary>
    Dim gikbn1 As Integer       '//計算区分１
    Dim gikbn2 As Integer       '//計算区分２
    Dim gikbn3 As Integer       '//計算区分３

    Dim gskbn1 As String     '//計算区分１
    Dim gskbn2 As String     '//計算区分２
    Dim gskbn3 As String     '//計算区分３

    ''' <summary>
    ''' Like the other String fields, gchkkey starts as Nothing on each request.
    ''' </summary>
    Dim gchkkey As String                        '//重複チェック用キーワード

    ''' <summary>
    ''' Private because it is declared with Dim. Like the other fields, it is not carried over
    ''' between requests by this declaration alone.
    ''' </summary>
    Dim _paramStruct As ClsCommon.Param_Struct

End Class
