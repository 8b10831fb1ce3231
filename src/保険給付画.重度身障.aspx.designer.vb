Option Strict On
Option Explicit On


Partial Public Class 保険給付画
    Inherits Global.System.Web.UI.Page

    '''<summary>
    '''重度身障 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコード ファイルから
    '''分離コードファイルに移動します。
    '''</remarks>
    Protected WithEvents 重度身障 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''重度身障名 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコード ファイルから
    '''分離コードファイルに移動します。
    '''</remarks>
    Protected WithEvents 重度身障名 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label79 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコード ファイルから
    '''分離コードファイルに移動します。
    '''</remarks>
    Protected WithEvents Label79 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label80 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコード ファイルから
    '''分離コードファイルに移動します。
    '''</remarks>
    Protected WithEvents Label80 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label81 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコード ファイルから
    '''分離コードファイルに移動します。
    '''</remarks>
    Protected WithEvents Label81 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label82 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコード ファイルから
    '''分離コードファイルに移動します。
    '''</remarks>
    Protected WithEvents Label82 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label83 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコード ファイルから
    '''分離コードファイルに移動します。
    '''</remarks>
    Protected WithEvents Label83 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label84 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコード ファイルから
    '''分離コードファイルに移動します。
    '''</remarks>
    Protected WithEvents Label84 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Row8Col1 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコード ファイルから
    '''分離コードファイルに移動します。
    '''</remarks>
    Protected WithEvents Row8Col1 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Row8Col2 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコード ファイルから
    '''分離コードファイルに移動します。
    '''</remarks>
    Protected WithEvents Row8Col2 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Row8Col3 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコード ファイルから
    '''分離コードファイルに移動します。
    '''</remarks>
    Protected WithEvents Row8Col3 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Row8Col4 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコード ファイルから
    '''分離コードファイルに移動します。
    '''</remarks>
    Protected WithEvents Row8Col4 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Row8Col5 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコード ファイルから
    '''分離コードファイルに移動します。
    '''</remarks>
    Protected WithEvents Row8Col5 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Row8Col6 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコード ファイルから
    '''分離コードファイルに移動します。
    '''</remarks>
    Protected WithEvents Row8Col6 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''乳幼児 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコード ファイルから
    '''分離コードファイルに移動します。
    '''</remarks>
    Protected WithEvents 乳幼児 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''乳幼児名 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコード ファイルから
    '''分離コードファイルに移動します。
    '''</remarks>
    Protected WithEvents 乳幼児名 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label93 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコード ファイルから
    '''分離コードファイルに移動します。
    '''</remarks>
    Protected WithEvents Label93 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label94 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコード ファイルから
    '''分離コードファイルに移動します。
    '''</remarks>
    Protected WithEvents Label94 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label95 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコード ファイルから
    '''分離コードファイルに移動します。
    '''</remarks>
    Protected WithEvents Label95 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label96 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコード ファイルから
    '''分離コードファイルに移動します。
    '''</remarks>
    Protected WithEvents Label96 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label97 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコード ファイルから
    '''分離コードファイルに移動します。
    '''</remarks>
    Protected WithEvents Label97 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label98 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコード ファイルから
    '''分離コードファイルに移動します。
    '''</remarks>
    Protected WithEvents Label98 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Row9Col1 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコード ファイルから
    '''分離コードファイルに移動します。
    '''</remarks>
    Protected WithEvents Row9Col1 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Row9Col2 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコード ファイルから
    '''分離コードファイルに移動します。
    '''</remarks>
    Protected WithEvents Row9Col2 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Row9Col3 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコード ファイルから
    '''分離コードファイルに移動します。
    '''</remarks>
    Protected WithEvents Row9Col3 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Row9Col4 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコード ファイルから
    '''分離コードファイルに移動します。
    '''</remarks>
    Protected WithEvents Row9Col4 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Row9Col5 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコード ファイルから
    '''分離コードファイルに移動します。
    '''</remarks>
    Protected WithEvents Row9Col5 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Row9Col6 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコード ファイルから
    '''分離コードファイルに移動します。
    '''</remarks>
    Protected WithEvents Row9Col6 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''母子家庭 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコード ファイルから
    '''分離コードファイルに移動します。
    '''</remarks>
    Protected WithEvents 母子家庭 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''母子家庭名 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコード ファイルから
    '''分離コードファイルに移動します。
    '''</remarks>
    Protected WithEvents 母子家庭名 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label107 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコード ファイルから
    '''分離コードファイルに移動します。
    '''</remarks>
    Protected WithEvents Label107 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label108 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコード ファイルから
    '''分離コードファイルに移動します。
    '''</remarks>
    Protected WithEvents Label108 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label109 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコード ファイルから
    '''分離コードファイルに移動します。
    '''</remarks>
    Protected WithEvents Label109 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label110 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコード ファイルから
    '''分離コードファイルに移動します。
    '''</remarks>
    Protected WithEvents Label110 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label111 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコード ファイルから
    '''分離コードファイルに移動します。
    '''</remarks>
    Protected WithEvents Label111 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label112 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコード ファイルから
    '''分離コードファイルに移動します。
    '''</remarks>
    Protected WithEvents Label112 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Row10Col1 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコード ファイルから
    '''分離コードファイルに移動します。
    '''</remarks>
    Protected WithEvents Row10Col1 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Row10Col2 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコード ファイルから
    '''分離コードファイルに移動します。
    '''</remarks>
    Protected WithEvents Row10Col2 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Row10Col3 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコード ファイルから
    '''分離コードファイルに移動します。
    '''</remarks>
    Protected WithEvents Row10Col3 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Row10Col4 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコード ファイルから
    '''分離コードファイルに移動します。
    '''</remarks>
    Protected WithEvents Row10Col4 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Row10Col5 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコード ファイルから
    '''分離コードファイルに移動します。
    '''</remarks>
    Protected WithEvents Row10Col5 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Row10Col6 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコード ファイルから
    '''分離コードファイルに移動します。
    '''</remarks>
    Protected WithEvents Row10Col6 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''父子家庭 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコード ファイルから
    '''分離コードファイルに移動します。
    '''</remarks>
    Protected WithEvents 父子家庭 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''父子家庭名 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコード ファイルから
    '''分離コードファイルに移動します。
    '''</remarks>
    Protected WithEvents 父子家庭名 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label121 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコード ファイルから
    '''分離コードファイルに移動します。
    '''</remarks>
    Protected WithEvents Label121 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label122 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコード ファイルから
    '''分離コードファイルに移動します。
    '''</remarks>
    Protected WithEvents Label122 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label123 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコード ファイルから
    '''分離コードファイルに移動します。
    '''</remarks>
    Protected WithEvents Label123 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label124 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコード ファイルから
    '''分離コードファイルに移動します。
    '''</remarks>
    Protected WithEvents Label124 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label125 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコード ファイルから
    '''分離コードファイルに移動します。
    '''</remarks>
    Protected WithEvents Label125 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label126 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコード ファイルから
    '''分離コードファイルに移動します。
    '''</remarks>
    Protected WithEvents Label126 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Row11Col1 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコード ファイルから
    '''分離コードファイルに移動します。
    '''</remarks>
    Protected WithEvents Row11Col1 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Row11Col2 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコード ファイルから
    '''分離コードファイルに移動します。
    '''</remarks>
    Protected WithEvents Row11Col2 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Row11Col3 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコード ファイルから
    '''分離コードファイルに移動します。
    '''</remarks>
    Protected WithEvents Row11Col3 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Row11Col4 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコード ファイルから
    '''分離コードファイルに移動します。
    '''</remarks>
    Protected WithEvents Row11Col4 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Row11Col5 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコード ファイルから
    '''分離コードファイルに移動します。
    '''</remarks>
    Protected WithEvents Row11Col5 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Row11Col6 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコード ファイルから
    '''分離コードファイルに移動します。
    '''</remarks>
    Protected WithEvents Row11Col6 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''単独 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコード ファイルから
    '''分離コードファイルに移動します。
    '''</remarks>
    Protected WithEvents 単独 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''単独名 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコード ファイルから
    '''分離コードファイルに移動します。
    '''</remarks>
    Protected WithEvents 単独名 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label135 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコード ファイルから
    '''分離コードファイルに移動します。
    '''</remarks>
    Protected WithEvents Label135 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label136 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコード ファイルから
    '''分離コードファイルに移動します。
    '''</remarks>
    Protected WithEvents Label136 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label137 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコード ファイルから
    '''分離コードファイルに移動します。
    '''</remarks>
    Protected WithEvents Label137 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label138 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコード ファイルから
    '''分離コードファイルに移動します。
    '''</remarks>
    Protected WithEvents Label138 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label139 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコード ファイルから
    '''分離コードファイルに移動します。
    '''</remarks>
    Protected WithEvents Label139 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label140 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコード ファイルから
    '''分離コードファイルに移動します。
    '''</remarks>
    Protected WithEvents Label140 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Row12Col1 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコード ファイルから
    '''分離コードファイルに移動します。
    '''</remarks>
    Protected WithEvents Row12Col1 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Row12Col2 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコード ファイルから
    '''分離コードファイルに移動します。
    '''</remarks>
    Protected WithEvents Row12Col2 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Row12Col3 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコード ファイルから
    '''分離コードファイルに移動します。
    '''</remarks>
    Protected WithEvents Row12Col3 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Row12Col4 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコード ファイルから
    '''分離コードファイルに移動します。
    '''</remarks>
    Protected WithEvents Row12Col4 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Row12Col5 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコード ファイルから
    '''分離コードファイルに移動します。
    '''</remarks>
    Protected WithEvents Row12Col5 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Row12Col6 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコード ファイルから
    '''分離コードファイルに移動します。
    '''</remarks>
    Protected WithEvents Row12Col6 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''その他 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコード ファイルから
    '''分離コードファイルに移動します。
    '''</remarks>
    Protected WithEvents その他 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''その他名 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコード ファイルから
    '''分離コードファイルに移動します。
    '''</remarks>
    Protected WithEvents その他名 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label149 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコード ファイルから
    '''分離コードファイルに移動します。
    '''</remarks>
    Protected WithEvents Label149 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label150 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコード ファイルから
    '''分離コードファイルに移動します。
    '''</remarks>
    Protected WithEvents Label150 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label151 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコード ファイルから
    '''分離コードファイルに移動します。
    '''</remarks>
    Protected WithEvents Label151 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label152 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコード ファイルから
    '''分離コードファイルに移動します。
    '''</remarks>
    Protected WithEvents Label152 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label153 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコード ファイルから
    '''分離コードファイルに移動します。
    '''</remarks>
    Protected WithEvents Label153 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label154 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、フィールドの宣言をコード ファイルから
    '''分離コードファイルに移動します。
    '''</remarks>
    Protected WithEvents Label154 As Global.System.Web.UI.WebControls.Label
End Class
