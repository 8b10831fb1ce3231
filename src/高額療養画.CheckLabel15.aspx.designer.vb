Option Strict On
Option Explicit On


Partial Public Class 高額療養画
    Inherits System.Web.UI.Page

    '''<summary>
    '''CheckLabel15 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置從設計工具的欄位宣告至程式碼後置檔。
    '''</remarks>
    Protected WithEvents CheckLabel15 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''CheckLabel16 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置從設計工具的欄位宣告至程式碼後置檔。
    '''</remarks>
    Protected WithEvents CheckLabel16 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label161 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置從設計工具的欄位宣告至程式碼後置檔。
    '''</remarks>
    Protected WithEvents Label161 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label155 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置從設計工具的欄位宣告至程式碼後置檔。
    '''</remarks>
    Protected WithEvents Label155 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label156 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置從設計工具的欄位宣告至程式碼後置檔。
    '''</remarks>
    Protected WithEvents Label156 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label157 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置從設計工具的欄位宣告至程式碼後置檔。
    '''</remarks>
    Protected WithEvents Label157 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label158 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置從設計工具的欄位宣告至程式碼後置檔。
    '''</remarks>
    Protected WithEvents Label158 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label159 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置從設計工具的欄位宣告至程式碼後置檔。
    '''</remarks>
    Protected WithEvents Label159 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label160 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置從設計工具的欄位宣告至程式碼後置檔。
    '''</remarks>
    Protected WithEvents Label160 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''AmountBox91 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置從設計工具的欄位宣告至程式碼後置檔。
    '''</remarks>
    Protected WithEvents AmountBox91 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''AmountBox92 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置從設計工具的欄位宣告至程式碼後置檔。
    '''</remarks>
    Protected WithEvents AmountBox92 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''AmountBox94 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置從設計工具的欄位宣告至程式碼後置檔。
    '''</remarks>
    Protected WithEvents AmountBox94 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''AmountBox95 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置從設計工具的欄位宣告至程式碼後置檔。
    '''</remarks>
    Protected WithEvents AmountBox95 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''AmountBox93 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置從設計工具的欄位宣告至程式碼後置檔。
    '''</remarks>
    Protected WithEvents AmountBox93 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''AmountBox96 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置從設計工具的欄位宣告至程式碼後置檔。
    '''</remarks>
    Protected WithEvents AmountBox96 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''AmountBox97 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置從設計工具的欄位宣告至程式碼後置檔。
    '''</remarks>
    Protected WithEvents AmountBox97 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''OtherLabel1 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置從設計工具的欄位宣告至程式碼後置檔。
    '''</remarks>
    Protected WithEvents OtherLabel1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''OtherNameLabel1 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置從設計工具的欄位宣告至程式碼後置檔。
    '''</remarks>
    Protected WithEvents OtherNameLabel1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''CheckLabel17 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置從設計工具的欄位宣告至程式碼後置檔。
    '''</remarks>
    Protected WithEvents CheckLabel17 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''CheckLabel18 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置從設計工具的欄位宣告至程式碼後置檔。
    '''</remarks>
    Protected WithEvents CheckLabel18 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label181 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置從設計工具的欄位宣告至程式碼後置檔。
    '''</remarks>
    Protected WithEvents Label181 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label175 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置從設計工具的欄位宣告至程式碼後置檔。
    '''</remarks>
    Protected WithEvents Label175 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label176 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置從設計工具的欄位宣告至程式碼後置檔。
    '''</remarks>
    Protected WithEvents Label176 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label177 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置從設計工具的欄位宣告至程式碼後置檔。
    '''</remarks>
    Protected WithEvents Label177 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label178 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置從設計工具的欄位宣告至程式碼後置檔。
    '''</remarks>
    Protected WithEvents Label178 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label179 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置從設計工具的欄位宣告至程式碼後置檔。
    '''</remarks>
    Protected WithEvents Label179 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label180 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置從設計工具的欄位宣告至程式碼後置檔。
    '''</remarks>
    Protected WithEvents Label180 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''AmountBox101 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置從設計工具的欄位宣告至程式碼後置檔。
    '''</remarks>
    Protected WithEvents AmountBox101 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''AmountBox102 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置從設計工具的欄位宣告至程式碼後置檔。
    '''</remarks>
    Protected WithEvents AmountBox102 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''AmountBox104 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置從設計工具的欄位宣告至程式碼後置檔。
    '''</remarks>
    Protected WithEvents AmountBox104 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''AmountBox105 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置從設計工具的欄位宣告至程式碼後置檔。
    '''</remarks>
    Protected WithEvents AmountBox105 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''AmountBox103 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置從設計工具的欄位宣告至程式碼後置檔。
    '''</remarks>
    Protected WithEvents AmountBox103 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''AmountBox106 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置從設計工具的欄位宣告至程式碼後置檔。
    '''</remarks>
    Protected WithEvents AmountBox106 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''AmountBox107 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置從設計工具的欄位宣告至程式碼後置檔。
    '''</remarks>
    Protected WithEvents AmountBox107 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''OtherLabel2 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置從設計工具的欄位宣告至程式碼後置檔。
    '''</remarks>
    Protected WithEvents OtherLabel2 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''OtherNameLabel2 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置從設計工具的欄位宣告至程式碼後置檔。
    '''</remarks>
    Protected WithEvents OtherNameLabel2 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''CheckLabel19 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置從設計工具的欄位宣告至程式碼後置檔。
    '''</remarks>
    Protected WithEvents CheckLabel19 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''CheckLabel20 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置從設計工具的欄位宣告至程式碼後置檔。
    '''</remarks>
    Protected WithEvents CheckLabel20 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label199 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置從設計工具的欄位宣告至程式碼後置檔。
    '''</remarks>
    Protected WithEvents Label199 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label200 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置從設計工具的欄位宣告至程式碼後置檔。
    '''</remarks>
    Protected WithEvents Label200 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label194 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置從設計工具的欄位宣告至程式碼後置檔。
    '''</remarks>
    Protected WithEvents Label194 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label195 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置從設計工具的欄位宣告至程式碼後置檔。
    '''</remarks>
    Protected WithEvents Label195 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label196 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置從設計工具的欄位宣告至程式碼後置檔。
    '''</remarks>
    Protected WithEvents Label196 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label197 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置從設計工具的欄位宣告至程式碼後置檔。
    '''</remarks>
    Protected WithEvents Label197 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label198 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置從設計工具的欄位宣告至程式碼後置檔。
    '''</remarks>
    Protected WithEvents Label198 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label276 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置從設計工具的欄位宣告至程式碼後置檔。
    '''</remarks>
    Protected WithEvents Label276 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''AmountBox111 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置從設計工具的欄位宣告至程式碼後置檔。
    '''</remarks>
    Protected WithEvents AmountBox111 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''AmountBox112 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置從設計工具的欄位宣告至程式碼後置檔。
    '''</remarks>
    Protected WithEvents AmountBox112 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''AmountBox114 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置從設計工具的欄位宣告至程式碼後置檔。
    '''</remarks>
    Protected WithEvents AmountBox114 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''AmountBox115 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置從設計工具的欄位宣告至程式碼後置檔。
    '''</remarks>
    Protected WithEvents AmountBox115 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''AmountBox113 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置從設計工具的欄位宣告至程式碼後置檔。
    '''</remarks>
    Protected WithEvents AmountBox113 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''AmountBox116 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置從設計工具的欄位宣告至程式碼後置檔。
    '''</remarks>
    Protected WithEvents AmountBox116 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''AmountBox117 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置從設計工具的欄位宣告至程式碼後置檔。
    '''</remarks>
    Protected WithEvents AmountBox117 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''CheckLabel21 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置從設計工具的欄位宣告至程式碼後置檔。
    '''</remarks>
    Protected WithEvents CheckLabel21 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''CheckLabel22 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置從設計工具的欄位宣告至程式碼後置檔。
    '''</remarks>
    Protected WithEvents CheckLabel22 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label218 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置從設計工具的欄位宣告至程式碼後置檔。
    '''</remarks>
    Protected WithEvents Label218 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label212 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置從設計工具的欄位宣告至程式碼後置檔。
    '''</remarks>
    Protected WithEvents Label212 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label213 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置從設計工具的欄位宣告至程式碼後置檔。
    '''</remarks>
    Protected WithEvents Label213 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label214 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置從設計工具的欄位宣告至程式碼後置檔。
    '''</remarks>
    Protected WithEvents Label214 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label215 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置從設計工具的欄位宣告至程式碼後置檔。
    '''</remarks>
    Protected WithEvents Label215 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label216 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置從設計工具的欄位宣告至程式碼後置檔。
    '''</remarks>
    Protected WithEvents Label216 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label217 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置從設計工具的欄位宣告至程式碼後置檔。
    '''</remarks>
    Protected WithEvents Label217 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''AmountBox121 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置從設計工具的欄位宣告至程式碼後置檔。
    '''</remarks>
    Protected WithEvents AmountBox121 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''AmountBox122 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置從設計工具的欄位宣告至程式碼後置檔。
    '''</remarks>
    Protected WithEvents AmountBox122 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''AmountBox124 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置從設計工具的欄位宣告至程式碼後置檔。
    '''</remarks>
    Protected WithEvents AmountBox124 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''AmountBox125 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置從設計工具的欄位宣告至程式碼後置檔。
    '''</remarks>
    Protected WithEvents AmountBox125 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''AmountBox123 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置從設計工具的欄位宣告至程式碼後置檔。
    '''</remarks>
    Protected WithEvents AmountBox123 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''AmountBox126 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置從設計工具的欄位宣告至程式碼後置檔。
    '''</remarks>
    Protected WithEvents AmountBox126 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''AmountBox127 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置從設計工具的欄位宣告至程式碼後置檔。
    '''</remarks>
    Protected WithEvents AmountBox127 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''CheckLabel23 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置從設計工具的欄位宣告至程式碼後置檔。
    '''</remarks>
    Protected WithEvents CheckLabel23 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''CheckLabel24 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置從設計工具的欄位宣告至程式碼後置檔。
    '''</remarks>
    Protected WithEvents CheckLabel24 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label237 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置從設計工具的欄位宣告至程式碼後置檔。
    '''</remarks>
    Protected WithEvents Label237 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label236 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置從設計工具的欄位宣告至程式碼後置檔。
    '''</remarks>
    Protected WithEvents Label236 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label231 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置從設計工具的欄位宣告至程式碼後置檔。
    '''</remarks>
    Protected WithEvents Label231 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label232 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置從設計工具的欄位宣告至程式碼後置檔。
    '''</remarks>
    Protected WithEvents Label232 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label233 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置從設計工具的欄位宣告至程式碼後置檔。
    '''</remarks>
    Protected WithEvents Label233 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label234 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置從設計工具的欄位宣告至程式碼後置檔。
    '''</remarks>
    Protected WithEvents Label234 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label235 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改位置從設計工具的欄位宣告至程式碼後置檔。
    '''</remarks>
    Protected WithEvents Label235 As Global.System.Web.UI.WebControls.Label

End Class
