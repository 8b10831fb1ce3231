Partial Public Class 高額療養画
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Every Protected WithEvents field is bound by ID to a server control in the page markup, so a
    ''' rename has to change the markup ID too. The fields are Nothing in the constructor and are
    ''' assigned before Init, and WithEvents is what lets handlers attach with Handles clauses.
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

    ''' <summary>
    ''' The three input-category codes are Integers, while the matching type codes below are
    ''' Strings. A comparison between the two sets needs an explicit conversion, because 41 as a
    ''' number and "41" as text are different types.
    ''' </summary>
    Private _kubunCode1 As Integer               '入力区分　: (例)41
    Private _kubunCode2 As Integer               '入力区分　: (例)41
    Private _kubunCode3 As Integer               '入力区分　: (例)41
    ''' <summary>
    ''' Being Strings, these codes compare as text, so "4" and "04" are not equal, and leading zeros
    ''' or spaces change the result. Until assigned they are Nothing.
    ''' </summary>
    Private _shubetsuCode1 As String             '種別コード: (例)4
    Private _shubetsuCode2 As String             '種別コード: (例)4
    Private _shubetsuCode3 As String             '種別コード: (例)4

    ''' <summary>
    ''' Until assigned this is Nothing, which matches neither "1" nor "0". A test for one flag value
    ''' therefore does not imply the other.
    ''' </summary>
    Private _checkKey As String                  '"1"選択済 "0"未選択区分(都道府県1=0,保険者=0)

    Private _parameters As ClsCommon.Param_Struct 'パラメータ構造体 (ﾌﾟﾛｸﾞﾗﾑｺﾝﾄﾛｰﾙ) (ClsCommon)

End Class
