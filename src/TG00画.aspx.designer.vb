Option Strict On
Option Explicit On


Partial Public Class TG00画

    '''<summary>
    '''form1 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言をコード ファイルから Web フォーム マークアップ ファイル内の宣言コントロールの宣言に移動します。
    '''</remarks>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''Label1 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言をコード ファイルから Web フォーム マークアップ ファイル内の宣言コントロールの宣言に移動します。
    '''</remarks>
    Protected WithEvents Label1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label6 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言をコード ファイルから Web フォーム マークアップ ファイル内の宣言コントロールの宣言に移動します。
    '''</remarks>
    Protected WithEvents Label6 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label7 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言をコード ファイルから Web フォーム マークアップ ファイル内の宣言コントロールの宣言に移動します。
    '''</remarks>
    Protected WithEvents Label7 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label10 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言をコード ファイルから Web フォーム マークアップ ファイル内の宣言コントロールの宣言に移動します。
    '''</remarks>
    Protected WithEvents Label10 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label11 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言をコード ファイルから Web フォーム マークアップ ファイル内の宣言コントロールの宣言に移動します。
    '''</remarks>
    Protected WithEvents Label11 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label13 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言をコード ファイルから Web フォーム マークアップ ファイル内の宣言コントロールの宣言に移動します。
    '''</remarks>
    Protected WithEvents Label13 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''NenGetsuY コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言をコード ファイルから Web フォーム マークアップ ファイル内の宣言コントロールの宣言に移動します。
    '''</remarks>
    Protected WithEvents NenGetsuY As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''NenGetsuM コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言をコード ファイルから Web フォーム マークアップ ファイル内の宣言コントロールの宣言に移動します。
    '''</remarks>
    Protected WithEvents NenGetsuM As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''PrefectureCodeBox コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言をコード ファイルから Web フォーム マークアップ ファイル内の宣言コントロールの宣言に移動します。
    '''</remarks>
    Protected WithEvents PrefectureCodeBox As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''PrefectureNameBox コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言をコード ファイルから Web フォーム マークアップ ファイル内の宣言コントロールの宣言に移動します。
    '''</remarks>
    Protected WithEvents PrefectureNameBox As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''InsurerCodeBox コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言をコード ファイルから Web フォーム マークアップ ファイル内の宣言コントロールの宣言に移動します。
    '''</remarks>
    Protected WithEvents InsurerCodeBox As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''InsurerNameBox コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言をコード ファイルから Web フォーム マークアップ ファイル内の宣言コントロールの宣言に移動します。
    '''</remarks>
    Protected WithEvents InsurerNameBox As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''処理1 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言をコード ファイルから Web フォーム マークアップ ファイル内の宣言コントロールの宣言に移動します。
    '''</remarks>
    Protected WithEvents 処理1 As Global.System.Web.UI.WebControls.RadioButton

    '''<summary>
    '''処理2 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言をコード ファイルから Web フォーム マークアップ ファイル内の宣言コントロールの宣言に移動します。
    '''</remarks>
    Protected WithEvents 処理2 As Global.System.Web.UI.WebControls.RadioButton

    '''<summary>
    '''一般 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言をコード ファイルから Web フォーム マークアップ ファイル内の宣言コントロールの宣言に移動します。
    '''</remarks>
    Protected WithEvents 一般 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''前期 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言をコード ファイルから Web フォーム マークアップ ファイル内の宣言コントロールの宣言に移動します。
    '''</remarks>
    Protected WithEvents 前期 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''一70 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言をコード ファイルから Web フォーム マークアップ ファイル内の宣言コントロールの宣言に移動します。
    '''</remarks>
    Protected WithEvents 一70 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''現70 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言をコード ファイルから Web フォーム マークアップ ファイル内の宣言コントロールの宣言に移動します。
    '''</remarks>
    Protected WithEvents 現70 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''未就 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言をコード ファイルから Web フォーム マークアップ ファイル内の宣言コントロールの宣言に移動します。
    '''</remarks>
    Protected WithEvents 未就 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''有無01 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言をコード ファイルから Web フォーム マークアップ ファイル内の宣言コントロールの宣言に移動します。
    '''</remarks>
    Protected WithEvents 有無01 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''有無05 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言をコード ファイルから Web フォーム マークアップ ファイル内の宣言コントロールの宣言に移動します。
    '''</remarks>
    Protected WithEvents 有無05 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''有無02 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言をコード ファイルから Web フォーム マークアップ ファイル内の宣言コントロールの宣言に移動します。
    '''</remarks>
    Protected WithEvents 有無02 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''有無03 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言をコード ファイルから Web フォーム マークアップ ファイル内の宣言コントロールの宣言に移動します。
    '''</remarks>
    Protected WithEvents 有無03 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''有無04 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言をコード ファイルから Web フォーム マークアップ ファイル内の宣言コントロールの宣言に移動します。
    '''</remarks>
    Protected WithEvents 有無04 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''SelectCheckBox1 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言をコード ファイルから Web フォーム マークアップ ファイル内の宣言コントロールの宣言に移動します。
    '''</remarks>
    Protected WithEvents SelectCheckBox1 As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''SelectCheckBox2 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言をコード ファイルから Web フォーム マークアップ ファイル内の宣言コントロールの宣言に移動します。
    '''</remarks>
    Protected WithEvents SelectCheckBox2 As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''SelectCheckBox3 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言をコード ファイルから Web フォーム マークアップ ファイル内の宣言コントロールの宣言に移動します。
    '''</remarks>
    Protected WithEvents SelectCheckBox3 As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''SelectCheckBox4 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言をコード ファイルから Web フォーム マークアップ ファイル内の宣言コントロールの宣言に移動します。
    '''</remarks>
    Protected WithEvents SelectCheckBox4 As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''SelectCheckBox5 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言をコード ファイルから Web フォーム マークアップ ファイル内の宣言コントロールの宣言に移動します。
    '''</remarks>
    Protected WithEvents SelectCheckBox5 As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''ヘルプ コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言をコード ファイルから Web フォーム マークアップ ファイル内の宣言コントロールの宣言に移動します。
    '''</remarks>
    Protected WithEvents ヘルプ As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''データ入出力 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言をコード ファイルから Web フォーム マークアップ ファイル内の宣言コントロールの宣言に移動します。
    '''</remarks>
    Protected WithEvents データ入出力 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''一括処理 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言をコード ファイルから Web フォーム マークアップ ファイル内の宣言コントロールの宣言に移動します。
    '''</remarks>
    Protected WithEvents 一括処理 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''終了 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されました。
    '''変更するには、宣言をコード ファイルから Web フォーム マークアップ ファイル内の宣言コントロールの宣言に移動します。
    '''</remarks>
    Protected WithEvents 終了 As Global.System.Web.UI.WebControls.Button
End Class
