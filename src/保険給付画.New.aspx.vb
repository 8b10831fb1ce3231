' Gives each instance of this partial web page a nine-slot string array and a ClsCommon object.
Option Strict Off

Imports iTextSharp.text
Imports iTextSharp.text.pdf

Partial Public Class 保険給付画
    Inherits System.Web.UI.Page

    Private _updateCheck() As String = {"", "", "", "", "", "", "", "", ""}

    Dim _common As New ClsCommon()

    Public Sub New()
    End Sub
End Class
