Partial Public Class 退職振替画
    Inherits System.Web.UI.Page

    '''<summary>
    '''form1 control.
    '''</summary>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''ButtonDefault control.
    '''</summary>
    Protected WithEvents ButtonDefault As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''見出し control.
    '''</summary>
    Protected WithEvents 見出し As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''NENDO control.
    '''</summary>
    Protected WithEvents NENDO As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''診療月1 control.
    '''</summary>
    Protected WithEvents 診療月1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''診療月2 control.
    '''</summary>
    Protected WithEvents 診療月2 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''年 control.
    '''</summary>
    Protected WithEvents 年 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''出力区分 control.
    '''</summary>
    Protected WithEvents 出力区分 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''区分 control.
    '''</summary>
    Protected WithEvents 区分 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label5 control.
    '''</summary>
    Protected WithEvents Label5 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label7 control.
    '''</summary>
    Protected WithEvents Label7 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label8 control.
    '''</summary>
    Protected WithEvents Label8 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label12 control.
    '''</summary>
    Protected WithEvents Label12 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label13 control.
    '''</summary>
    Protected WithEvents Label13 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label14 control.
    '''</summary>
    Protected WithEvents Label14 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label15 control.
    '''</summary>
    Protected WithEvents Label15 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label1 control.
    '''</summary>
    Protected WithEvents Label1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label2 control.
    '''</summary>
    Protected WithEvents Label2 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Row1Input1 control.
    '''</summary>
    Protected WithEvents Row1Input1 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Row1Input2 control.
    '''</summary>
    Protected WithEvents Row1Input2 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Row1Input3 control.
    '''</summary>
    Protected WithEvents Row1Input3 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Row1Input4 control.
    '''</summary>
    Protected WithEvents Row1Input4 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Row1Input5 control.
    '''</summary>
    Protected WithEvents Row1Input5 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''高齢身障 control.
    '''</summary>
    Protected WithEvents 高齢身障 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''高齢身障名 control.
    '''</summary>
    Protected WithEvents 高齢身障名 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label25 control.
    '''</summary>
    Protected WithEvents Label25 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label26 control.
    '''</summary>
    Protected WithEvents Label26 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label27 control.
    '''</summary>
    Protected WithEvents Label27 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label28 control.
    '''</summary>
    Protected WithEvents Label28 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label29 control.
    '''</summary>
    Protected WithEvents Label29 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''ElderlyInput1 control.
    '''</summary>
    Protected WithEvents ElderlyInput1 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''ElderlyInput2 control.
    '''</summary>
    Protected WithEvents ElderlyInput2 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''ElderlyInput3 control.
    '''</summary>
    Protected WithEvents ElderlyInput3 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''ElderlyInput4 control.
    '''</summary>
    Protected WithEvents ElderlyInput4 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''ElderlyInput5 control.
    '''</summary>
    Protected WithEvents ElderlyInput5 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''重度身障 control.
    '''</summary>
    Protected WithEvents 重度身障 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''重度身障名 control.
    '''</summary>
    Protected WithEvents 重度身障名 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label37 control.
    '''</summary>
    Protected WithEvents Label37 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label38 control.
    '''</summary>
    Protected WithEvents Label38 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label39 control.
    '''</summary>
    Protected WithEvents Label39 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label40 control.
    '''</summary>
    Protected WithEvents Label40 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label41 control.
    '''</summary>
    Protected WithEvents Label41 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Section3Field1 control.
    '''</summary>
    Protected WithEvents Section3Field1 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Section3Field2 control.
    '''</summary>
    Protected WithEvents Section3Field2 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Section3Field3 control.
    '''</summary>
    Protected WithEvents Section3Field3 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Section3Field4 control.
    '''</summary>
    Protected WithEvents Section3Field4 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Section3Field5 control.
    '''</summary>
    Protected WithEvents Section3Field5 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''乳幼児 control.
    '''</summary>
    Protected WithEvents 乳幼児 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''乳幼児名 control.
    '''</summary>
    Protected WithEvents 乳幼児名 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label49 control.
    '''</summary>
    Protected WithEvents Label49 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label50 control.
    '''</summary>
    Protected WithEvents Label50 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label51 control.
    '''</summary>
    Protected WithEvents Label51 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label52 control.
    '''</summary>
    Protected WithEvents Label52 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label53 control.
    '''</summary>
    Protected WithEvents Label53 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label54 control.
    '''</summary>
    Protected WithEvents Label54 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''InfantInput12 control.
    '''</summary>
    Protected WithEvents InfantInput12 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''InfantInput22 control.
    '''</summary>
    Protected WithEvents InfantInput22 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''InfantInput32 control.
    '''</summary>
    Protected WithEvents InfantInput32 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''InfantInput42 control.
    '''</summary>
    Protected WithEvents InfantInput42 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''InfantInput52 control.
    '''</summary>
    Protected WithEvents InfantInput52 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''母子家庭 control.
    '''</summary>
    Protected WithEvents 母子家庭 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''母子家庭名 control.
    '''</summary>
    Protected WithEvents 母子家庭名 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label62 control.
    '''</summary>
    Protected WithEvents Label62 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label63 control.
    '''</summary>
    Protected WithEvents Label63 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label64 control.
    '''</summary>
    Protected WithEvents Label64 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label65 control.
    '''</summary>
    Protected WithEvents Label65 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label66 control.
    '''</summary>
    Protected WithEvents Label66 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''MotherInput1 control.
    '''</summary>
    Protected WithEvents MotherInput1 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''MotherInput2 control.
    '''</summary>
    Protected WithEvents MotherInput2 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''MotherInput3 control.
    '''</summary>
    Protected WithEvents MotherInput3 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''MotherInput4 control.
    '''</summary>
    Protected WithEvents MotherInput4 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''MotherInput5 control.
    '''</summary>
    Protected WithEvents MotherInput5 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''父子家庭 control.
    '''</summary>
    Protected WithEvents 父子家庭 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''父子家庭名 control.
    '''</summary>
    Protected WithEvents 父子家庭名 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label74 control.
    '''</summary>
    Protected WithEvents Label74 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label75 control.
    '''</summary>
    Protected WithEvents Label75 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label76 control.
    '''</summary>
    Protected WithEvents Label76 As Global.System.Web.UI.WebControls.Label

    ''' <summary>
    ''' Nine entries, all starting empty, so valid indexes are 0 through 8 and anything outside that
    ''' range throws IndexOutOfRangeException. ASP.NET builds a new page object for every request,
    ''' postbacks included, so the array is empty again each time. A flag set during one request is
    ''' gone by the next unless it is stored elsewhere, such as in ViewState or Session. Dim at
    ''' class level makes the field Private to this page.
    ''' </summary>
    Dim _updateCheckFlags() As String = {"", "", "", "", "", "", "", "", ""}

    '共通クラス
    Dim _common As New ClsCommon 'クラスのインスタンス作成
    ''' <summary>
    ''' This field is created along with the page, so it also starts fresh on every request and its
    ''' values do not carry over between postbacks. Because the field is Private, only code in this
    ''' partial class can reach it.
    ''' </summary>
    Dim _paramStruct As New ClsCommon.Param_Struct  'パラメータの構造体
End Class
