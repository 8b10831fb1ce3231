Partial Public Class ﾁｪｯｸ表C画

    '''<summary>
    '''見出し コントロール。
    '''</summary>
    Protected WithEvents 見出し As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''STRYM コントロール。
    '''</summary>
    Protected WithEvents STRYM As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''ENDYM コントロール。
    '''</summary>
    Protected WithEvents ENDYM As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Label4 コントロール。
    '''</summary>
    Protected WithEvents Label4 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label5 コントロール。
    '''</summary>
    Protected WithEvents Label5 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''N901 コントロール。
    '''</summary>
    Protected WithEvents N901 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Text001 コントロール。
    '''</summary>
    Protected WithEvents Text001 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label8 コントロール。
    '''</summary>
    Protected WithEvents Label8 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label9 コントロール。
    '''</summary>
    Protected WithEvents Label9 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''N902 コントロール。
    '''</summary>
    Protected WithEvents N902 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''N903 コントロール。
    '''</summary>
    Protected WithEvents N903 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Label12 コントロール。
    '''</summary>
    Protected WithEvents Label12 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label13 コントロール。
    '''</summary>
    Protected WithEvents Label13 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''N907 コントロール。
    '''</summary>
    Protected WithEvents N907 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Text002 コントロール。
    '''</summary>
    Protected WithEvents Text002 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label16 コントロール。
    '''</summary>
    Protected WithEvents Label16 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''N908 コントロール。
    '''</summary>
    Protected WithEvents N908 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Label18 コントロール。
    '''</summary>
    Protected WithEvents Label18 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''N909 コントロール。
    '''</summary>
    Protected WithEvents N909 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Label20 コントロール。
    '''</summary>
    Protected WithEvents Label20 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''登録ボタン コントロール。
    '''</summary>
    Protected WithEvents 登録ボタン As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''中止 コントロール。
    '''</summary>
    Protected WithEvents 中止 As Global.System.Web.UI.WebControls.Button
End Class
