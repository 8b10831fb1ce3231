Imports System.Data.SqlClient
Imports BRINOVAN.Log

Partial Public Class 高介合算画
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Each control field must stay Protected and named exactly as the control's ID in the markup.
    ''' The class compiled from the .aspx derives from this one and assigns these fields by that
    ''' name. A renamed or Private field stays Nothing at run time. WithEvents is what lets a
    ''' Handles clause elsewhere in this partial class attach to the control, so removing it breaks
    ''' any such handler.
    ''' </summary>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm
    Protected WithEvents ButtonDefault As Global.System.Web.UI.WebControls.Button
    Protected WithEvents Label1 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents NENDO As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 支給決定月 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 年月 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 区分 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 注意 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label4 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label6 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label7 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label69 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label8 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label9 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label10 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label11 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label12 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label13 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label14 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label15 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label87 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label27 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label28 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label29 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label30 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label31 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label32 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label33 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Blocks 2 to 10 each declare a category label with a matching name label. Block 1 and blocks
    ''' 11 to 15 declare no such pair, so no code in this class can set a category caption for those
    ''' rows.
    ''' </summary>
    Protected WithEvents 高齢身障 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 高齢身障名 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label45 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label46 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label47 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label48 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label49 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label50 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label51 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 重度身障 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents 重度身障名 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label62 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label63 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label64 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label65 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label66 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label67 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label68 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents TNM As Global.System.Web.UI.WebControls.Label

    ''' <summary>
    ''' This Integer is separate from the PrefectureCode label. The label holds display text, and
    ''' setting one does not change the other.
    ''' </summary>
    Dim prefectureNumber As Integer
    ''' <summary>
    ''' In VB.NET a single As clause applies to every name in the list, so all three are Integer and
    ''' all start at 0.
    ''' </summary>
    Dim _classification1, _classification2, _classification3 As Integer
    ''' <summary>
    ''' All three are String and start as Nothing. Visual Basic string comparison and concatenation
    ''' treat Nothing as an empty string, but calling a member on it throws.
    ''' </summary>
    Dim _subClassification1, _subClassification2, _subClassification3 As String
    Dim _checkKey As String
    Dim _paramStruct As ClsCommon.Param_Struct

End Class
