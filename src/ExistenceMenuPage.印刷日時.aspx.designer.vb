Imports System.Data.OleDb
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports BRINOVAN.ClsCommon

Imports Microsoft.Reporting.WebForms
Imports System.Drawing.Printing

Partial Public Class ExistenceMenuPage
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Each WithEvents field is bound by matching its name to a control ID in the page markup.
    ''' Renaming one here without renaming it there leaves the field Nothing.
    ''' </summary>
    Protected WithEvents form1 As HtmlControls.HtmlForm
    Protected WithEvents Label1 As Label
    Protected WithEvents Label7 As Label
    Protected WithEvents Label8 As Label
    Protected WithEvents Label12 As Label
    Protected WithEvents Label6 As Label
    Protected WithEvents Label13 As Label
    Protected WithEvents Label14 As Label
    Protected WithEvents Label16 As Label
    Protected WithEvents Label17 As Label
    Protected WithEvents Label93 As Label
    Protected WithEvents Label18 As Label
    Protected WithEvents Label94 As Label
    Protected WithEvents Label19 As Label
    Protected WithEvents Label95 As Label
    Protected WithEvents Label168 As Label
    Protected WithEvents NenGetsuY As DropDownList
    Protected WithEvents NenGetsuM As DropDownList
    Protected WithEvents PrefectureCodeBox As TextBox
    Protected WithEvents TNM As TextBox
    Protected WithEvents InsurerCodeBox As TextBox
    Protected WithEvents InsurerNameBox As TextBox
    Protected WithEvents CheckDateTimeLabel As Label
    Protected WithEvents 印刷日時 As Label
    Protected WithEvents 処理1 As RadioButton
    Protected WithEvents 処理2 As RadioButton
    Protected WithEvents 処理3 As RadioButton
    Protected WithEvents 状況1 As TextBox
    Protected WithEvents 状況2 As TextBox
    Protected WithEvents 状況3 As TextBox
    Protected WithEvents 矢1 As TextBox
    Protected WithEvents 矢2 As TextBox
    ''' <summary>
    ''' Seven buttons per suffix. The suffixes are declared in the order 00, 01, 05, 02, 03, 04, not
    ''' in numeric order.
    ''' </summary>
    Protected WithEvents 徴収00 As Button
    Protected WithEvents CTableButton00 As Button
    Protected WithEvents 食事00 As Button
    Protected WithEvents 療養00 As Button
    Protected WithEvents 移送00 As Button
    Protected WithEvents 高額00 As Button
    Protected WithEvents 介護00 As Button
    Protected WithEvents 徴収01 As Button
    Protected WithEvents CTableButton01 As Button
    Protected WithEvents 食事01 As Button
    Protected WithEvents 療養01 As Button
    Protected WithEvents 移送01 As Button
    Protected WithEvents 高額01 As Button
    Protected WithEvents 介護01 As Button
    Protected WithEvents 徴収05 As Button
    Protected WithEvents CTableButton05 As Button
    Protected WithEvents 食事05 As Button
    Protected WithEvents 療養05 As Button
    Protected WithEvents 移送05 As Button
    Protected WithEvents 高額05 As Button
    Protected WithEvents 介護05 As Button
    Protected WithEvents 徴収02 As Button
    Protected WithEvents CTableButton02 As Button
    Protected WithEvents 食事02 As Button

    Protected WithEvents 月報C1プレ As Button
    Protected WithEvents 月報C3プレ As Button
    Protected WithEvents 一括処理 As Button
    Protected WithEvents 終了 As Button

    ''' <summary>
    ''' A new page instance serves every request, so these fields start empty on each postback. Any
    ''' value needed across postbacks has to be restored on each request rather than kept here.
    ''' </summary>
    Dim guserid As String

    Dim prefectureCode As Integer
    Dim insurerCode As Integer
    Dim yearMonth As Date    '月報台帳
    Dim fiscalYear As Date    '月報台帳
    Dim _division As Integer
    Dim gmenu As String

    Dim gikbn1 As Integer
    Dim gikbn2 As Integer
    Dim gikbn3 As Integer

    Dim gskbn1 As String
    Dim gskbn2 As String
    Dim gskbn3 As String

    Dim gchkkey As String


    Dim YearStart As DateTime     '対象年月
    Dim GuideYearStart As DateTime

    ''' <summary>
    ''' Inclusive code ranges. The 市 range 1 to 299 and the 組 range 300 to 887 meet with no gap or
    ''' overlap, so together they cover exactly the 全 range 1 to 887 (299 + 588 = 887 codes). Moving
    ''' one bound means moving the neighbouring bound, and EdHcd全, to keep that cover.
    ''' </summary>
    Const StHcd全 As Integer = 1
    Const EdHcd全 As Integer = 887
    Const StHcd市 As Integer = 1
    Const EdHcd市 As Integer = 299
    Const StHcd組 As Integer = 300
    Const EdHcd組 As Integer = 887

End Class
