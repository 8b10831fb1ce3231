Option Strict On
Option Explicit On


Partial Public Class 療養費画
    Inherits System.Web.UI.Page

    '''<summary>
    '''Label77 控制項.
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將宣告移至設計工具檔案。
    '''</remarks>
    Protected WithEvents Label77 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''RK61 控制項.
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將宣告移至設計工具檔案。
    '''</remarks>
    Protected WithEvents RK61 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''RK62 控制項.
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將宣告移至設計工具檔案。
    '''</remarks>
    Protected WithEvents RK62 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''RK63 控制項.
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將宣告移至設計工具檔案。
    '''</remarks>
    Protected WithEvents RK63 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''RK64 控制項.
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將宣告移至設計工具檔案。
    '''</remarks>
    Protected WithEvents RK64 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''RK65 控制項.
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將宣告移至設計工具檔案。
    '''</remarks>
    Protected WithEvents RK65 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Label83 控制項.
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將宣告移至設計工具檔案。
    '''</remarks>
    Protected WithEvents Label83 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label84 控制項.
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將宣告移至設計工具檔案。
    '''</remarks>
    Protected WithEvents Label84 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label85 控制項.
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將宣告移至設計工具檔案。
    '''</remarks>
    Protected WithEvents Label85 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label86 控制項.
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將宣告移至設計工具檔案。
    '''</remarks>
    Protected WithEvents Label86 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label87 控制項.
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將宣告移至設計工具檔案。
    '''</remarks>
    Protected WithEvents Label87 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label88 控制項.
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將宣告移至設計工具檔案。
    '''</remarks>
    Protected WithEvents Label88 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''RK71 控制項.
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將宣告移至設計工具檔案。
    '''</remarks>
    Protected WithEvents RK71 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''RK72 控制項.
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將宣告移至設計工具檔案。
    '''</remarks>
    Protected WithEvents RK72 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''RK73 控制項.
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將宣告移至設計工具檔案。
    '''</remarks>
    Protected WithEvents RK73 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''RK74 控制項.
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將宣告移至設計工具檔案。
    '''</remarks>
    Protected WithEvents RK74 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''RK75 控制項.
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將宣告移至設計工具檔案。
    '''</remarks>
    Protected WithEvents RK75 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Label94 控制項.
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將宣告移至設計工具檔案。
    '''</remarks>
    Protected WithEvents Label94 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''支給決定月2 控制項.
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將宣告移至設計工具檔案。
    '''</remarks>
    Protected WithEvents 支給決定月2 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label96 控制項.
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將宣告移至設計工具檔案。
    '''</remarks>
    Protected WithEvents Label96 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label97 控制項.
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將宣告移至設計工具檔案。
    '''</remarks>
    Protected WithEvents Label97 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label98 控制項.
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將宣告移至設計工具檔案。
    '''</remarks>
    Protected WithEvents Label98 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label99 控制項.
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將宣告移至設計工具檔案。
    '''</remarks>
    Protected WithEvents Label99 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label100 控制項.
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將宣告移至設計工具檔案。
    '''</remarks>
    Protected WithEvents Label100 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label101 控制項.
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將宣告移至設計工具檔案。
    '''</remarks>
    Protected WithEvents Label101 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label102 控制項.
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將宣告移至設計工具檔案。
    '''</remarks>
    Protected WithEvents Label102 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label103 控制項.
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將宣告移至設計工具檔案。
    '''</remarks>
    Protected WithEvents Label103 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label104 控制項.
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將宣告移至設計工具檔案。
    '''</remarks>
    Protected WithEvents Label104 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label105 控制項.
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將宣告移至設計工具檔案。
    '''</remarks>
    Protected WithEvents Label105 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label106 控制項.
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將宣告移至設計工具檔案。
    '''</remarks>
    Protected WithEvents Label106 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label107 控制項.
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將宣告移至設計工具檔案。
    '''</remarks>
    Protected WithEvents Label107 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''RK111 控制項.
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將宣告移至設計工具檔案。
    '''</remarks>
    Protected WithEvents RK111 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''RK112 控制項.
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將宣告移至設計工具檔案。
    '''</remarks>
    Protected WithEvents RK112 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''RK113 控制項.
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將宣告移至設計工具檔案。
    '''</remarks>
    Protected WithEvents RK113 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''RK114 控制項.
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將宣告移至設計工具檔案。
    '''</remarks>
    Protected WithEvents RK114 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''RK115 控制項.
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將宣告移至設計工具檔案。
    '''</remarks>
    Protected WithEvents RK115 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Label113 控制項.
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將宣告移至設計工具檔案。
    '''</remarks>
    Protected WithEvents Label113 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label114 控制項.
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將宣告移至設計工具檔案。
    '''</remarks>
    Protected WithEvents Label114 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label115 控制項.
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將宣告移至設計工具檔案。
    '''</remarks>
    Protected WithEvents Label115 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label116 控制項.
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將宣告移至設計工具檔案。
    '''</remarks>
    Protected WithEvents Label116 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label117 控制項.
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將宣告移至設計工具檔案。
    '''</remarks>
    Protected WithEvents Label117 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label118 控制項.
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將宣告移至設計工具檔案。
    '''</remarks>
    Protected WithEvents Label118 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''RK121 控制項.
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將宣告移至設計工具檔案。
    '''</remarks>
    Protected WithEvents RK121 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''RK122 控制項.
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將宣告移至設計工具檔案。
    '''</remarks>
    Protected WithEvents RK122 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''RK123 控制項.
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將宣告移至設計工具檔案。
    '''</remarks>
    Protected WithEvents RK123 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''RK124 控制項.
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將宣告移至設計工具檔案。
    '''</remarks>
    Protected WithEvents RK124 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''RK125 控制項.
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將宣告移至設計工具檔案。
    '''</remarks>
    Protected WithEvents RK125 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Label124 控制項.
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將宣告移至設計工具檔案。
    '''</remarks>
    Protected WithEvents Label124 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label125 控制項.
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將宣告移至設計工具檔案。
    '''</remarks>
    Protected WithEvents Label125 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label126 控制項.
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將宣告移至設計工具檔案。
    '''</remarks>
    Protected WithEvents Label126 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label127 控制項.
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將宣告移至設計工具檔案。
    '''</remarks>
    Protected WithEvents Label127 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label128 控制項.
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將宣告移至設計工具檔案。
    '''</remarks>
    Protected WithEvents Label128 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label129 控制項.
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將宣告移至設計工具檔案。
    '''</remarks>
    Protected WithEvents Label129 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''RK131 控制項.
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將宣告移至設計工具檔案。
    '''</remarks>
    Protected WithEvents RK131 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''RK132 控制項.
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將宣告移至設計工具檔案。
    '''</remarks>
    Protected WithEvents RK132 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''RK133 控制項.
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將宣告移至設計工具檔案。
    '''</remarks>
    Protected WithEvents RK133 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''RK134 控制項.
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將宣告移至設計工具檔案。
    '''</remarks>
    Protected WithEvents RK134 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''RK135 控制項.
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將宣告移至設計工具檔案。
    '''</remarks>
    Protected WithEvents RK135 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Label135 控制項.
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將宣告移至設計工具檔案。
    '''</remarks>
    Protected WithEvents Label135 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label136 控制項.
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將宣告移至設計工具檔案。
    '''</remarks>
    Protected WithEvents Label136 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label137 控制項.
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將宣告移至設計工具檔案。
    '''</remarks>
    Protected WithEvents Label137 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label138 控制項.
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將宣告移至設計工具檔案。
    '''</remarks>
    Protected WithEvents Label138 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label139 控制項.
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將宣告移至設計工具檔案。
    '''</remarks>
    Protected WithEvents Label139 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label140 控制項.
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將宣告移至設計工具檔案。
    '''</remarks>
    Protected WithEvents Label140 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''RK141 控制項.
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將宣告移至設計工具檔案。
    '''</remarks>
    Protected WithEvents RK141 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''RK142 控制項.
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將宣告移至設計工具檔案。
    '''</remarks>
    Protected WithEvents RK142 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''RK143 控制項.
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將宣告移至設計工具檔案。
    '''</remarks>
    Protected WithEvents RK143 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''RK144 控制項.
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將宣告移至設計工具檔案。
    '''</remarks>
    Protected WithEvents RK144 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''RK145 控制項.
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將宣告移至設計工具檔案。
    '''</remarks>
    Protected WithEvents RK145 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Label146 控制項.
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將宣告移至設計工具檔案。
    '''</remarks>
    Protected WithEvents Label146 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label147 控制項.
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將宣告移至設計工具檔案。
    '''</remarks>
    Protected WithEvents Label147 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label148 控制項.
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將宣告移至設計工具檔案。
    '''</remarks>
    Protected WithEvents Label148 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label149 控制項.
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將宣告移至設計工具檔案。
    '''</remarks>
    Protected WithEvents Label149 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label150 控制項.
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將宣告移至設計工具檔案。
    '''</remarks>
    Protected WithEvents Label150 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label151 控制項.
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將宣告移至設計工具檔案。
    '''</remarks>
    Protected WithEvents Label151 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''RK151 控制項.
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將宣告移至設計工具檔案。
    '''</remarks>
    Protected WithEvents RK151 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''RK152 控制項.
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將宣告移至設計工具檔案。
    '''</remarks>
    Protected WithEvents RK152 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''RK153 控制項.
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將宣告移至設計工具檔案。
    '''</remarks>
    Protected WithEvents RK153 As Global.System.Web.UI.WebControls.TextBox

End Class
