Option Strict On
Option Explicit On


Partial Public Class 基本設定
    Inherits Global.System.Web.UI.Page

    '''<summary>
    '''被保険者数W505 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 被保険者数W505 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''被保険者数W305 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 被保険者数W305 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''被保険者数W105 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 被保険者数W105 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''被保険者数W205 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 被保険者数W205 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''被保険者数W405 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 被保険者数W405 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''CD05 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents CD05 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''事業名05 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 事業名05 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''地単被保険者数105 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 地単被保険者数105 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''給付割合105 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 給付割合105 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''給付割合1SAV05 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 給付割合1SAV05 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''地単被保険者数205 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 地単被保険者数205 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''給付割合205 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 給付割合205 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''給付割合3SAV05 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 給付割合3SAV05 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''地単被保険者数305 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 地単被保険者数305 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''給付割合4SAV05 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 給付割合4SAV05 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''給付割合305 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 給付割合305 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''給付割合5SAV05 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 給付割合5SAV05 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''地単被保険者数405 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 地単被保険者数405 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''給付割合405 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 給付割合405 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''地単被保険者数505 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 地単被保険者数505 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''給付割合505 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 給付割合505 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''被保数横計05 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 被保数横計05 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''現物償還区分05 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 現物償還区分05 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''現物償還区分名05 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 現物償還区分名05 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''該当１号２号区分05 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 該当１号２号区分05 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''該当１号２号名05 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 該当１号２号名05 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''NO05 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents NO05 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''被保険者数W206 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 被保険者数W206 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''被保険者数W106 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 被保険者数W106 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''被保険者数W406 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 被保険者数W406 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''被保険者数W306 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 被保険者数W306 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''被保険者数W506 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 被保険者数W506 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''CD06 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents CD06 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''事業名06 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 事業名06 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''地単被保険者数106 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 地単被保険者数106 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''給付割合106 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 給付割合106 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''給付割合1SAV06 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 給付割合1SAV06 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''地単被保険者数206 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 地単被保険者数206 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''給付割合206 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 給付割合206 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''給付割合3SAV06 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 給付割合3SAV06 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''地単被保険者数306 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 地単被保険者数306 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''給付割合4SAV06 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 給付割合4SAV06 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''給付割合306 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 給付割合306 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''給付割合5SAV06 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 給付割合5SAV06 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''地単被保険者数406 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 地単被保険者数406 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''給付割合406 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 給付割合406 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''地単被保険者数506 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 地単被保険者数506 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''給付割合506 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 給付割合506 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''被保数横計06 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 被保数横計06 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''現物償還区分06 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 現物償還区分06 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''現物償還区分名06 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 現物償還区分名06 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''該当１号２号区分06 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 該当１号２号区分06 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''該当１号２号名06 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 該当１号２号名06 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''NO06 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents NO06 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''被保険者数W507 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 被保険者数W507 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''被保険者数W207 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 被保険者数W207 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''被保険者数W107 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 被保険者数W107 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''被保険者数W407 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 被保険者数W407 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''被保険者数W307 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 被保険者数W307 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''CD07 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents CD07 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''事業名07 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 事業名07 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''地単被保険者数107 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 地単被保険者数107 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''給付割合107 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 給付割合107 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''給付割合1SAV07 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 給付割合1SAV07 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''地単被保険者数207 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 地単被保険者数207 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''給付割合207 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 給付割合207 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''給付割合3SAV07 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 給付割合3SAV07 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''地単被保険者数307 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 地単被保険者数307 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''給付割合4SAV07 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 給付割合4SAV07 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''給付割合307 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 給付割合307 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''給付割合5SAV07 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 給付割合5SAV07 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''地単被保険者数407 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから code-behind ファイルに移動します。
    '''</remarks>
    Protected WithEvents 地単被保険者数407 As Global.System.Web.UI.WebControls.TextBox

End Class
