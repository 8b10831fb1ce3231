' Declares the controls and per-request state of an ASP.NET Web Forms page: a form, a button, many
' labels, and text boxes arranged in name families that differ only by numeric suffixes. It holds
' no logic of its own. Because the class is Partial, every field here is visible to any other part
' of the same class. Control fields are filled in by the page framework from the markup, and the
' plain fields below start empty on each request.
Imports System.Data.Odbc
Imports System.Data.SqlClient
Imports System.Drawing
Imports Microsoft

Partial Public Class 基本設定
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Each control field is declared WithEvents so that handler methods can attach to its events
    ''' with a Handles clause. ASP.NET assigns a field only when its name matches the ID of a server
    ''' control in the markup, so renaming either one alone leaves the field Nothing.
    ''' </summary>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm
    Protected WithEvents ButtonDefault As Global.System.Web.UI.WebControls.Button
    Protected WithEvents Label1 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents NENDO As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label3 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label4 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label5 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label6 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label7 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label8 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Text boxes carry their values as strings in Text. Any numeric use has to parse them, and a
    ''' blank or non-numeric entry has to be dealt with before arithmetic.
    ''' </summary>
    Protected WithEvents 一般被保険者数 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents 地単給付割合 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label11 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label12 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label13 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label14 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label15 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label16 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label17 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label18 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label19 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label20 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label21 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label22 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label23 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label24 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label25 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label26 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label27 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label28 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label29 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label30 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label31 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label32 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label33 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label34 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label35 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label36 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label37 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' From here the text boxes come in families that share a base name and end in a two-digit
    ''' suffix, 01 or 02. Some families also carry a digit from 1 to 5 before the suffix, for
    ''' example 被保険者数W101 through 被保険者数W501. Any code that reaches these controls by building their
    ''' names as strings must reproduce this exact pattern.
    ''' </summary>
    Protected WithEvents 被保険者数W501 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents 被保険者数W401 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents 被保険者数W301 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents 被保険者数W201 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents 被保険者数W101 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents CD01 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents 事業名01 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents 地単被保険者数101 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents 給付割合101 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents 給付割合1SAV01 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents 地単被保険者数201 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents 給付割合201 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents 給付割合3SAV01 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents 地単被保険者数301 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents 給付割合4SAV01 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents 給付割合301 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents 給付割合5SAV01 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents 地単被保険者数401 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents 給付割合401 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents 地単被保険者数501 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents 給付割合501 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents 被保数横計01 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents 現物償還区分01 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents 現物償還区分名01 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents 該当１号２号区分01 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents 該当１号２号名01 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents NO01 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents 被保険者数W302 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents 被保険者数W202 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents 被保険者数W502 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents 被保険者数W402 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents 被保険者数W102 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents CD02 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents 事業名02 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents 地単被保険者数102 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents 給付割合102 As Global.System.Web.UI.WebControls.TextBox

    ''' <summary>
    ''' A new page instance is created for every request, postbacks included. Fields declared with
    ''' Dim therefore start at their defaults each time (Nothing, 0 or DateTime.MinValue) and keep
    ''' nothing between requests unless they are set again.
    ''' </summary>
    Dim guserid As String
    ''' <summary>
    ''' Because the type is Integer, leading zeros are dropped: an input of "07" is stored as 7.
    ''' Showing or comparing it as two digits needs padding, for example 7.ToString("00") gives
    ''' "07".
    ''' </summary>
    Dim prefectureNumber As Integer           'グローバル変数（道府県保険者番号右詰2桁 )
    ''' <summary>
    ''' As an Integer, this value also loses any leading zeros, and it cannot hold a number above
    ''' 2,147,483,647.
    ''' </summary>
    Dim insurerNumber As Integer              '保険者番号
    ''' <summary>
    ''' Until assigned, both DateTime fields hold DateTime.MinValue. A comparison made before
    ''' assignment is therefore true for any earlier-than check against a real date.
    ''' </summary>
    Dim yearMonth As DateTime
    Dim fiscalYear As DateTime
    Dim _division As Integer
    Dim gmenu As String
    ''' <summary>
    ''' The three Integer codes default to 0, so 0 cannot be told apart from a code that was never
    ''' set.
    ''' </summary>
    Dim _classificationCode1 As Integer
    Dim _classificationCode2 As Integer
    Dim _classificationCode3 As Integer
    ''' <summary>
    ''' These String fields, like _checkKey, default to Nothing rather than "". VB string
    ''' concatenation and comparison with "" treat Nothing as empty, but calling a member such as
    ''' Length on them throws.
    ''' </summary>
    Dim _selectionCode1 As String
    Dim _selectionCode2 As String
    Dim _selectionCode3 As String
    Dim _checkKey As String

#Region "Private 被保険者数(Decimal)"
    ''' <summary>
    ''' ====================================
    ''' 被保険者数(Decimal)配列
    ''' </summary>
    ''' <remarks></remarks>
#End Region
End Class
