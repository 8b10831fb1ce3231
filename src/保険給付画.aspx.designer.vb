Option Explicit On

Imports System.Web
Imports System.Web.UI

Partial Public Class 保険給付画
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' ASP.NET fills each Protected WithEvents field when it builds the control tree. It uses the
    ''' control whose ID in the .aspx markup matches the field name, so the field is still Nothing
    ''' in the constructor. If a field is renamed but the ID in markup is not, the build still
    ''' succeeds and the field stays Nothing at run time.
    ''' </summary>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm
    Protected WithEvents ButtonDefault As Global.System.Web.UI.WebControls.Button
    Protected WithEvents Label1 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents NENDO As Global.System.Web.UI.WebControls.Label
    Protected WithEvents MonthLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 診療月 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 年月 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 区分 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label5 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label6 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label7 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label8 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label9 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label10 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label11 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label12 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' The first rows take three inputs each, Col1 to Col3. These IDs begin with "InputRow", while
    ''' the rows from Row8 on begin with "Row", so code that builds IDs for FindControl has to use
    ''' both prefixes.
    ''' </summary>
    Protected WithEvents InputRow1Col1 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents InputRow1Col2 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents InputRow1Col3 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label18 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label19 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label20 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label21 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents InputRow2Col1 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents InputRow2Col2 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents InputRow2Col3 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label25 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label26 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label27 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label28 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents InputRow3Col1 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents InputRow3Col2 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents InputRow3Col3 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label32 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label33 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label34 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label35 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents InputRow4Col1 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents InputRow4Col2 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents InputRow4Col3 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label39 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label40 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label41 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label42 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Col4 to Col6 start at InputRow5. A loop that expects six columns in every row gets Nothing
    ''' from FindControl for Col4 and later in the earlier rows.
    ''' </summary>
    Protected WithEvents InputRow5Col1 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents InputRow5Col2 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents InputRow5Col3 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents InputRow5Col4 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents InputRow5Col5 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents InputRow5Col6 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label49 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label50 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label51 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label52 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label53 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label54 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label55 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents InputRow6Col1 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents InputRow6Col2 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents InputRow6Col3 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents InputRow6Col4 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents InputRow6Col5 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents InputRow6Col6 As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' The order of these declarations does not set the layout, because only the markup decides
    ''' where each label and box renders. This sequence cannot show which row a label heads.
    ''' </summary>
    Protected WithEvents 高齢身障 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 高齢身障名 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label64 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label65 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label66 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label67 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label68 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label69 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label70 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents InputRow7Col1 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents InputRow7Col2 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents InputRow7Col3 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents InputRow7Col4 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents InputRow7Col5 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents InputRow7Col6 As Global.System.Web.UI.WebControls.TextBox

    '共通宣言
    '///// 各種変数 /////
    Private guserid As String               'ユーザーID
    ''' <summary>
    ''' These fields belong to a single Page instance, and ASP.NET creates a new instance for every
    ''' request, postbacks included. A value set while the page is first shown is gone when 登録ボタン
    ''' posts back, unless it was stored outside the instance, for example in ViewState or Session,
    ''' and read again. Until they are set, the Integer fields hold 0.
    ''' </summary>
    Private prefectureNumber As Integer            '登録された委託者の番号
    Private insurerNumber As Integer              '登録された保険者の番号

    ''' <summary>
    ''' Both Date fields start at Date.MinValue, January 1 of year 1, which equals Nothing in VB.
    ''' Comparing with Nothing therefore separates "never set" from a real treatment month.
    ''' </summary>
    Private yearMonth As Date                  '診療年月
    Private fiscalYear As Date                   '診療年度
    Private _division As Integer                 '表用
    Private gmenu As String
    ''' <summary>
    ''' _category1 to _category3 hold 0 until they are assigned, so 0 cannot also be used as a real
    ''' category value without losing the "unset" case.
    ''' </summary>
    Private _category1 As Integer
    Private _category2 As Integer
    Private _category3 As Integer
    ''' <summary>
    ''' _subCategory1 to _subCategory3 start as Nothing, not as an empty string.
    ''' String.IsNullOrEmpty treats both the same, but calling .Length or .Trim on Nothing throws
    ''' NullReferenceException.
    ''' </summary>
    Private _subCategory1 As String
    Private _subCategory2 As String
    Private _subCategory3 As String

    Private _checkKey As String               'チェックキー

    Dim _paramStruct As ClsCommon.Param_Struct

End Class
