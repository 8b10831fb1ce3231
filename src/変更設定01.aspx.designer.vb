Partial Public Class 変更設定01
    Inherits System.Web.UI.Page

    '''<summary>
    '''大区分名06 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナーファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 大区分名06 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''中CD06 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナーファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 中CD06 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''中区分名06 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナーファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 中区分名06 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''調整率設定06 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナーファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 調整率設定06 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''小CD106 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナーファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 小CD106 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''調整率106 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナーファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 調整率106 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''小CD206 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナーファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 小CD206 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''調整率206 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナーファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 調整率206 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''小CD306 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナーファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 小CD306 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''調整率306 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナーファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 調整率306 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''小CD406 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナーファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 小CD406 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''調整率406 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナーファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 調整率406 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''給付割合406 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナーファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 給付割合406 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''給付割合106 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナーファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 給付割合106 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''NO06 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナーファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents NO06 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''給付割合207 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナーファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 給付割合207 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''給付割合307 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナーファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 給付割合307 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''給付割合407 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナーファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 給付割合407 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''給付割合107 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナーファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 給付割合107 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''CD07 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナーファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents CD07 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''事業名07 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナーファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 事業名07 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''該当１号２号区分07 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナーファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 該当１号２号区分07 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''該当１号２号名07 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナーファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 該当１号２号名07 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''コード設定07 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナーファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents コード設定07 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''大CD07 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナーファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 大CD07 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''大区分名07 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナーファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 大区分名07 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''中CD07 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナーファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 中CD07 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''中区分名07 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナーファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 中区分名07 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''調整率設定07 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナーファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 調整率設定07 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''小CD107 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナーファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 小CD107 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''調整率107 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナーファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 調整率107 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''小CD207 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナーファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 小CD207 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''調整率207 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナーファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 調整率207 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''小CD307 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナーファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 小CD307 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''調整率307 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナーファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 調整率307 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''小CD407 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナーファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 小CD407 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''調整率407 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナーファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 調整率407 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''NO07 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナーファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents NO07 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''給付割合208 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナーファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 給付割合208 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''給付割合308 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナーファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 給付割合308 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''給付割合408 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナーファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 給付割合408 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''給付割合108 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナーファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 給付割合108 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''CD08 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナーファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents CD08 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''事業名08 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナーファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 事業名08 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''該当１号２号区分08 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナーファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 該当１号２号区分08 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''該当１号２号名08 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナーファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 該当１号２号名08 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''コード設定08 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナーファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents コード設定08 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''大CD08 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナーファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 大CD08 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''大区分名08 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナーファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 大区分名08 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''中CD08 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナーファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 中CD08 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''中区分名08 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナーファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 中区分名08 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''調整率設定08 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナーファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 調整率設定08 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''小CD108 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナーファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 小CD108 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''調整率108 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナーファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 調整率108 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''小CD208 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナーファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 小CD208 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''調整率208 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナーファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 調整率208 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''小CD308 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナーファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 小CD308 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''調整率308 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナーファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 調整率308 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''小CD408 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナーファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 小CD408 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''調整率408 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナーファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 調整率408 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''NO08 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナーファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents NO08 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''給付割合209 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナーファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 給付割合209 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''給付割合309 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナーファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 給付割合309 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''給付割合409 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナーファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 給付割合409 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''給付割合109 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナーファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 給付割合109 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''CD09 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナーファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents CD09 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''事業名09 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナーファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 事業名09 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''該当１号２号区分09 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナーファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 該当１号２号区分09 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''該当１号２号名09 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナーファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 該当１号２号名09 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''コード設定09 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナーファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents コード設定09 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''大CD09 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナーファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 大CD09 As Global.System.Web.UI.WebControls.TextBox

End Class
