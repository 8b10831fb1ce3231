Partial Public Class 削除MENU

    '''<summary>
    '''form1 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    '''コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''Label1 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    '''コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label2 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    '''コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label2 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label5 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    '''コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label5 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label6 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    '''コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label6 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label10 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    '''コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label10 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label11 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    '''コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label11 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''NENDO コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    '''コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents NENDO As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''TUKI コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    '''コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents TUKI As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''TCD コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    '''コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents TCD As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''TNM コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    '''コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents TNM As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''HCD コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    '''コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents HCD As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''HNM コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    '''コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents HNM As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''ヘルプ コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    '''コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents ヘルプ As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''月全選択ボタン コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    '''コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents 月全選択ボタン As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Label15 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    '''コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label15 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''連合会電算リスト コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    '''コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents 連合会電算リスト As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Text11 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    '''コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Text11 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''CHK_01 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    '''コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents CHK_01 As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''CHK_11 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    '''コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents CHK_11 As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''徴収金等整理簿分 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    '''コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents 徴収金等整理簿分 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Text12 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    '''コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Text12 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''CHK_02 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    '''コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents CHK_02 As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''CHK_12 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    '''コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents CHK_12 As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''月全解除ボタン コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    '''コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents 月全解除ボタン As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''保険給付状況 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    '''コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents 保険給付状況 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Text13 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    '''コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Text13 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''CHK_03 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    '''コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents CHK_03 As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''CHK_13 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    '''コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents CHK_13 As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''食事療養差額支給 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    '''コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents 食事療養差額支給 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Text14 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    '''コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Text14 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''CHK_04 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    '''コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents CHK_04 As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''CHK_14 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    '''コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents CHK_14 As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''療養費 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    '''コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents 療養費 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Text15 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    '''コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Text15 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''CHK_05 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    '''コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents CHK_05 As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''CHK_15 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    '''コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents CHK_15 As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''移送費 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    '''コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents 移送費 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Text16 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    '''コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Text16 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''CHK_06 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    '''コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents CHK_06 As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''CHK_16 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    '''コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents CHK_16 As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''高額療養費 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    '''コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents 高額療養費 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Text17 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    '''コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Text17 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''CHK_07 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    '''コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents CHK_07 As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''CHK_17 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    '''コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents CHK_17 As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''高額介護合算 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    '''コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents 高額介護合算 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Text18 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    '''コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Text18 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''CHK_08 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    '''コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents CHK_08 As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''CHK_18 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    '''コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents CHK_18 As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''Text09 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    '''コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Text09 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Text19 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    '''コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Text19 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''CHK_09 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    '''コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents CHK_09 As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''CHK_19 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    '''コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents CHK_19 As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''Text10 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    '''コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Text10 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Text20 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    '''コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Text20 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''CHK_10 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    '''コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents CHK_10 As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''CHK_20 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    '''コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents CHK_20 As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''Label57 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    '''コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label57 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label58 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    '''コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label58 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label59 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    '''コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label59 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''SYM コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    '''コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents SYM As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Label61 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    '''コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label61 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''EYM コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    '''コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents EYM As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Label63 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    '''コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label63 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''SYY コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    '''コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents SYY As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Label65 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    '''コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label65 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''EYY コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    '''コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents EYY As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Label67 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    '''コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label67 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label68 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    '''コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents Label68 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''地単月報データ削除処理の実行 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    '''コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents 地単月報データ削除処理の実行 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''終了 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をデザイナー ファイルから
    '''コード ビハインド ファイルに移動します。
    '''</remarks>
    Protected WithEvents 終了 As Global.System.Web.UI.WebControls.Button
End Class
