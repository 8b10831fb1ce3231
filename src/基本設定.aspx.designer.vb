Partial Public Class 基本設定
    Inherits System.Web.UI.Page

    '''<summary>
    '''給付割合1SAV02 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから分離コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 給付割合1SAV02 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''地単被保険者数202 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから分離コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 地単被保険者数202 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''給付割合202 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから分離コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 給付割合202 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''給付割合3SAV02 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから分離コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 給付割合3SAV02 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''地単被保険者数302 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから分離コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 地単被保険者数302 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''給付割合4SAV02 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから分離コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 給付割合4SAV02 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''給付割合302 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから分離コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 給付割合302 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''給付割合5SAV02 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから分離コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 給付割合5SAV02 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''地単被保険者数402 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから分離コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 地単被保険者数402 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''給付割合402 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから分離コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 給付割合402 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''地単被保険者数502 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから分離コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 地単被保険者数502 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''給付割合502 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから分離コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 給付割合502 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''被保数横計02 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから分離コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 被保数横計02 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''現物償還区分02 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから分離コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 現物償還区分02 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''現物償還区分名02 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから分離コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 現物償還区分名02 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''該当１号２号区分02 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから分離コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 該当１号２号区分02 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''該当１号２号名02 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから分離コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 該当１号２号名02 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''NO02 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから分離コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents NO02 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''被保険者数W103 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから分離コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 被保険者数W103 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''被保険者数W203 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから分離コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 被保険者数W203 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''被保険者数W503 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから分離コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 被保険者数W503 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''被保険者数W303 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから分離コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 被保険者数W303 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''被保険者数W403 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから分離コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 被保険者数W403 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''CD03 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから分離コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents CD03 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''事業名03 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから分離コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 事業名03 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''地単被保険者数103 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから分離コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 地単被保険者数103 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''給付割合103 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから分離コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 給付割合103 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''給付割合1SAV03 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから分離コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 給付割合1SAV03 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''地単被保険者数203 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから分離コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 地単被保険者数203 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''給付割合203 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから分離コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 給付割合203 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''給付割合3SAV03 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから分離コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 給付割合3SAV03 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''地単被保険者数303 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから分離コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 地単被保険者数303 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''給付割合4SAV03 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから分離コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 給付割合4SAV03 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''給付割合303 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから分離コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 給付割合303 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''給付割合5SAV03 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから分離コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 給付割合5SAV03 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''地単被保険者数403 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから分離コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 地単被保険者数403 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''給付割合403 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから分離コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 給付割合403 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''地単被保険者数503 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから分離コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 地単被保険者数503 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''給付割合503 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから分離コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 給付割合503 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''被保数横計03 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから分離コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 被保数横計03 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''現物償還区分03 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから分離コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 現物償還区分03 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''現物償還区分名03 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから分離コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 現物償還区分名03 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''該当１号２号区分03 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから分離コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 該当１号２号区分03 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''該当１号２号名03 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから分離コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 該当１号２号名03 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''NO03 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから分離コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents NO03 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''被保険者数W304 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから分離コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 被保険者数W304 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''被保険者数W404 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから分離コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 被保険者数W404 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''被保険者数W504 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから分離コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 被保険者数W504 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''被保険者数W104 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから分離コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 被保険者数W104 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''被保険者数W204 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから分離コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 被保険者数W204 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''CD04 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから分離コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents CD04 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''事業名04 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから分離コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 事業名04 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''地単被保険者数104 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから分離コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 地単被保険者数104 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''給付割合104 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから分離コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 給付割合104 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''給付割合1SAV04 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから分離コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 給付割合1SAV04 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''地単被保険者数204 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから分離コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 地単被保険者数204 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''給付割合204 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから分離コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 給付割合204 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''給付割合3SAV04 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから分離コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 給付割合3SAV04 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''地単被保険者数304 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから分離コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 地単被保険者数304 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''給付割合4SAV04 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから分離コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 給付割合4SAV04 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''給付割合304 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから分離コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 給付割合304 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''給付割合5SAV04 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから分離コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 給付割合5SAV04 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''地単被保険者数404 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから分離コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 地単被保険者数404 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''給付割合404 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから分離コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 給付割合404 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''地単被保険者数504 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから分離コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 地単被保険者数504 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''給付割合504 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから分離コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 給付割合504 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''被保数横計04 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから分離コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 被保数横計04 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''現物償還区分04 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから分離コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 現物償還区分04 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''現物償還区分名04 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから分離コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 現物償還区分名04 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''該当１号２号区分04 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから分離コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 該当１号２号区分04 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''該当１号２号名04 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから分離コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 該当１号２号名04 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''NO04 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから分離コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents NO04 As Global.System.Web.UI.WebControls.TextBox

End Class
