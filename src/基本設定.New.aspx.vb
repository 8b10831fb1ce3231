' Holds per-request page state for 基本設定: a ClsCommon helper, its parameter structure, and
' fixed-size key and decimal arrays.
Imports System.Data.SqlClient
Imports System.Web.UI.WebControls
Imports iTextSharp.text
Imports iTextSharp.text.pdf

Partial Public Class 基本設定
    Inherits System.Web.UI.Page

    Public Sub New()
    End Sub

    Dim _updateCheckKeys() As String = {"", "", "", "", "", "", "", "", ""}
    Dim _common As New ClsCommon
    Dim _parameterStruct As New ClsCommon.Param_Struct '共通クラスにデータを渡す時に使用
    ''' <summary>
    ''' The bound 4 gives five elements, indices 0 through 4, each starting at zero.
    ''' </summary>
    Dim 被保険者数(4) As Decimal

End Class
