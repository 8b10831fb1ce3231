Option Strict On
Option Explicit On


Partial Public Class 高介合算画
    Inherits System.Web.UI.Page

    '''<summary>
    '''Block8Check1 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer.vb ファイルから コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Block8Check1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Block8Check2 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer.vb ファイルから コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Block8Check2 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label161 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer.vb ファイルから コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label161 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label155 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer.vb ファイルから コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label155 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label156 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer.vb ファイルから コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label156 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label157 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer.vb ファイルから コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label157 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label158 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer.vb ファイルから コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label158 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label159 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer.vb ファイルから コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label159 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label160 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer.vb ファイルから コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label160 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Block9Input1 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer.vb ファイルから コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Block9Input1 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Block9Input2 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer.vb ファイルから コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Block9Input2 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Block9Input4 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer.vb ファイルから コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Block9Input4 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Block9Input5 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer.vb ファイルから コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Block9Input5 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Block9Input3 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer.vb ファイルから コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Block9Input3 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Block9Input6 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer.vb ファイルから コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Block9Input6 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Block9Input7 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer.vb ファイルから コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Block9Input7 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''その他１ コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer.vb ファイルから コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents その他１ As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''その他１名 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer.vb ファイルから コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents その他１名 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Block9Check1 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer.vb ファイルから コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Block9Check1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Block9Check2 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer.vb ファイルから コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Block9Check2 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label181 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer.vb ファイルから コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label181 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label175 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer.vb ファイルから コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label175 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label176 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer.vb ファイルから コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label176 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label177 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer.vb ファイルから コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label177 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label178 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer.vb ファイルから コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label178 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label179 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer.vb ファイルから コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label179 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label180 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer.vb ファイルから コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label180 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Block10Input1 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer.vb ファイルから コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Block10Input1 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Block10Input2 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer.vb ファイルから コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Block10Input2 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Block10Input4 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer.vb ファイルから コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Block10Input4 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Block10Input5 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer.vb ファイルから コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Block10Input5 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Block10Input3 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer.vb ファイルから コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Block10Input3 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Block10Input6 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer.vb ファイルから コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Block10Input6 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Block10Input7 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer.vb ファイルから コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Block10Input7 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''その他２ コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer.vb ファイルから コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents その他２ As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''その他２名 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer.vb ファイルから コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents その他２名 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Block10Check1 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer.vb ファイルから コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Block10Check1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Block10Check2 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer.vb ファイルから コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Block10Check2 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label199 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer.vb ファイルから コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label199 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label200 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer.vb ファイルから コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label200 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label194 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer.vb ファイルから コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label194 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label195 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer.vb ファイルから コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label195 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label196 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer.vb ファイルから コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label196 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label197 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer.vb ファイルから コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label197 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label198 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer.vb ファイルから コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label198 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label276 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer.vb ファイルから コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label276 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Block11Input1 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer.vb ファイルから コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Block11Input1 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Block11Input2 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer.vb ファイルから コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Block11Input2 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Block11Input4 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer.vb ファイルから コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Block11Input4 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Block11Input5 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer.vb ファイルから コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Block11Input5 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Block11Input3 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer.vb ファイルから コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Block11Input3 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Block11Input6 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer.vb ファイルから コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Block11Input6 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Block11Input7 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer.vb ファイルから コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Block11Input7 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Block11Check1 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer.vb ファイルから コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Block11Check1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Block11Check2 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer.vb ファイルから コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Block11Check2 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label218 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer.vb ファイルから コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label218 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label212 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer.vb ファイルから コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label212 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label213 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer.vb ファイルから コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label213 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label214 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer.vb ファイルから コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label214 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label215 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer.vb ファイルから コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label215 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label216 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer.vb ファイルから コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label216 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label217 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer.vb ファイルから コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label217 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Block12Input1 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer.vb ファイルから コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Block12Input1 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Block12Input2 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer.vb ファイルから コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Block12Input2 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Block12Input4 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer.vb ファイルから コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Block12Input4 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Block12Input5 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer.vb ファイルから コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Block12Input5 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Block12Input3 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer.vb ファイルから コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Block12Input3 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Block12Input6 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer.vb ファイルから コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Block12Input6 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Block12Input7 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer.vb ファイルから コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Block12Input7 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Block12Check1 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer.vb ファイルから コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Block12Check1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Block12Check2 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer.vb ファイルから コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Block12Check2 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label237 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer.vb ファイルから コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label237 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label236 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer.vb ファイルから コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label236 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label231 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer.vb ファイルから コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label231 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label232 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer.vb ファイルから コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label232 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label233 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer.vb ファイルから コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label233 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label234 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer.vb ファイルから コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label234 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label235 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言を Designer.vb ファイルから コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label235 As Global.System.Web.UI.WebControls.Label

End Class
