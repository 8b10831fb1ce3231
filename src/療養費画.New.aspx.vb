' Web page state: nine empty update-check flag strings and a ClsCommon instance.
Partial Public Class 療養費画
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Exactly nine slots, each starting as an empty string.
    ''' </summary>
    Dim _updateCheckFlags() As String = {"", "", "", "", "", "", "", "", ""}
    Dim Common As New ClsCommon

    Public Sub New()
    End Sub

End Class
