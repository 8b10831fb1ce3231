' Adds two page-level fields and an empty constructor to the page class.
Option Strict On
Option Explicit On

Partial Public Class 高介合算画
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Nine slots, each starting as an empty string.
    ''' </summary>
    Dim _updateCheckFlags() As String = {"", "", "", "", "", "", "", "", ""}
    Dim _common As New ClsCommon

    Public Sub New()
    End Sub

End Class
