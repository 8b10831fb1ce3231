Option Strict On
Option Explicit On


Partial Public Class 基本設定
    Inherits System.Web.UI.Page

    '''<summary>
    '''給付割合407 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルからコード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 給付割合407 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''地単被保険者数507 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 地単被保険者数507 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''給付割合507 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 給付割合507 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''被保数横計07 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 被保数横計07 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''現物償還区分07 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 現物償還区分07 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''現物償還区分名07 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 現物償還区分名07 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''該当１号２号区分07 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 該当１号２号区分07 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''該当１号２号名07 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 該当１号２号名07 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''NO07 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents NO07 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''被保険者数W208 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 被保険者数W208 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''被保険者数W108 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 被保険者数W108 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''被保険者数W508 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 被保険者数W508 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''被保険者数W408 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 被保険者数W408 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''被保険者数W308 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 被保険者数W308 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''CD08 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents CD08 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''事業名08 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 事業名08 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''地単被保険者数108 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 地単被保険者数108 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''給付割合108 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 給付割合108 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''給付割合1SAV08 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 給付割合1SAV08 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''地単被保険者数208 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 地単被保険者数208 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''給付割合208 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 給付割合208 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''給付割合3SAV08 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 給付割合3SAV08 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''地単被保険者数308 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 地単被保険者数308 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''給付割合4SAV08 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 給付割合4SAV08 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''給付割合308 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 給付割合308 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''給付割合5SAV08 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 給付割合5SAV08 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''地単被保険者数408 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 地単被保険者数408 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''給付割合408 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 給付割合408 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''地単被保険者数508 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 地単被保険者数508 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''給付割合508 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 給付割合508 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''被保数横計08 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 被保数横計08 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''現物償還区分08 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 現物償還区分08 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''現物償還区分名08 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 現物償還区分名08 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''該当１号２号区分08 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 該当１号２号区分08 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''該当１号２号名08 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 該当１号２号名08 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''NO08 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents NO08 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''被保険者数W409 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 被保険者数W409 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''被保険者数W509 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 被保険者数W509 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''被保険者数W109 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 被保険者数W109 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''被保険者数W209 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 被保険者数W209 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''被保険者数W309 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 被保険者数W309 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''CD09 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents CD09 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''事業名09 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 事業名09 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''地単被保険者数109 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 地単被保険者数109 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''給付割合109 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 給付割合109 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''給付割合1SAV09 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 給付割合1SAV09 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''地単被保険者数209 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 地単被保険者数209 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''給付割合209 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 給付割合209 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''給付割合3SAV09 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 給付割合3SAV09 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''地単被保険者数309 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 地単被保険者数309 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''給付割合4SAV09 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 給付割合4SAV09 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''給付割合309 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 給付割合309 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''給付割合5SAV09 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 給付割合5SAV09 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''地単被保険者数409 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 地単被保険者数409 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''給付割合409 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 給付割合409 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''地単被保険者数509 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 地単被保険者数509 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''給付割合509 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 給付割合509 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''被保数横計09 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 被保数横計09 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''現物償還区分09 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 現物償還区分09 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''現物償還区分名09 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 現物償還区分名09 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''該当１号２号区分09 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 該当１号２号区分09 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''該当１号２号名09 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 該当１号２号名09 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''NO09 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents NO09 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Label281 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label281 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''被保数縦計1 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 被保数縦計1 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''被保数縦計2 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 被保数縦計2 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''被保数縦計3 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 被保数縦計3 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''被保数縦計4 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 被保数縦計4 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''被保数縦計5 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 被保数縦計5 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''被保数合計 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents 被保数合計 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Label288 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label288 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label289 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから コード ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label289 As Global.System.Web.UI.WebControls.Label
End Class
