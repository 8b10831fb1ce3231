Option Strict On

Partial Public Class 徴収金画
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' ASP.NET assigns each of these fields the server control in the page markup whose ID matches
    ''' the field name. If a field is renamed without the control's ID changing too, the field stays
    ''' Nothing at run time. They are Protected rather than Private because the page class generated
    ''' from the markup inherits from this class and assigns them from there.
    ''' </summary>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm
    ''' <summary>
    ''' WithEvents lets a handler bind to this button's Click through a Handles clause. Removing
    ''' WithEvents from a field that a Handles clause names is a compile error.
    ''' </summary>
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
    Protected WithEvents Label13 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label16 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Text boxes are named Cell, then the row number, then a single column digit from 1 to 6.
    ''' Because the column is always the last digit, Cell153 is row 15, column 3, and Cell264 is row
    ''' 26, column 4.
    ''' </summary>
    Protected WithEvents Cell11 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Cell12 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Cell13 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Cell14 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Cell15 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Cell16 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label23 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label24 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label25 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label26 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label27 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label28 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label29 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Cell21 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Cell22 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Cell23 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Cell24 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Cell25 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Cell26 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label36 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label37 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label38 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label39 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label40 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label41 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label42 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Cell31 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Cell32 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Cell33 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Cell34 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Cell35 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Cell36 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label49 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label50 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label51 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label52 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label53 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label54 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label55 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Cell41 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Cell42 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Cell43 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Cell44 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Cell45 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Cell46 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label62 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label63 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label64 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label65 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label66 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label67 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label68 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Cell51 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Cell52 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Cell53 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Cell54 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Cell55 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Cell56 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label75 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label76 As Global.System.Web.UI.WebControls.Label

    ''' <summary>
    ''' The page object is created new for every request, post backs included. These Private fields
    ''' therefore start empty each time and must be set again on every request before any handler
    ''' reads them. Nothing stored in them carries over from one request to the next.
    ''' </summary>
    Private guserid As String
    ''' <summary>
    ''' Integer fields start at 0 until assigned. A zero prefecture or insurer number cannot be told
    ''' apart from one that was never loaded.
    ''' </summary>
    Private todofukenNumber As Integer
    Private hokenshaNumber As Integer
    ''' <summary>
    ''' Date fields start at Date.MinValue until assigned. Under Option Strict On, a String taken
    ''' from a label or text box must be converted explicitly before it can be stored in a Date
    ''' field, or the code does not compile.
    ''' </summary>
    Private yearMonth As Date
    Private gﾈﾝﾄﾞ As Date
    Private _divisionCode As Integer
    Private gmenu As String
    ''' <summary>
    ''' Integer fields start at 0 until assigned. Under Option Strict On, text from a control needs
    ''' an explicit conversion before it can be stored in these fields.
    ''' </summary>
    Private gikbn1 As Integer
    Private gikbn2 As Integer
    Private gikbn3 As Integer
    ''' <summary>
    ''' String fields start as Nothing, not as an empty string. Calling a method such as Trim or
    ''' reading Length on one that was never assigned throws NullReferenceException, while comparing
    ''' it with the = operator treats Nothing as equal to an empty string.
    ''' </summary>
    Private gskbn1 As String
    Private gskbn2 As String
    Private gskbn3 As String
    Private gchkkey As String

    Private _paramData As ClsCommon.Param_Struct

End Class
