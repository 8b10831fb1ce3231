Option Strict On
Option Explicit On

Partial Public Class TPRINT

    '''<summary>
    '''form1 控件。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改為宣告欄位，請將設計工具欄位的宣告從
    '''設計工具檔案移到程式碼後置檔案。
    '''</remarks>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''Param 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改為宣告欄位，請將設計工具欄位的宣告從
    '''設計工具檔案移到程式碼後置檔案。
    '''</remarks>
    Protected WithEvents Param As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''lbMess 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改為宣告欄位，請將設計工具欄位的宣告從
    '''設計工具檔案移到程式碼後置檔案。
    '''</remarks>
    Protected WithEvents lbMess As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''exeMess 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改為宣告欄位，請將設計工具欄位的宣告從
    '''設計工具檔案移到程式碼後置檔案。
    '''</remarks>
    Protected WithEvents exeMess As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''ExeBtn 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改為宣告欄位，請將設計工具欄位的宣告從
    '''設計工具檔案移到程式碼後置檔案。
    '''</remarks>
    Protected WithEvents ExeBtn As Global.System.Web.UI.WebControls.Button
End Class
