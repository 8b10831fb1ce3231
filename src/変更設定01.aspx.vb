' Declares the fields for this Web Forms page, and its parameterless constructor does nothing.
Imports System.Data.SqlClient

Partial Public Class 変更設定01
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Nine slots, each starting as an empty string.
    ''' </summary>
    Dim _updateChecks() As String = {"", "", "", "", "", "", "", "", ""}
    Dim _common As New ClsCommon
    Dim _parameters As New ClsCommon.Param_Struct
    Dim _selection As New ClsCommon.Sel_Struct

    Public Sub New()
    End Sub

End Class
