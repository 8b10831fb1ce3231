' Web page partial class holding nine empty strings and a ClsCommon instance.
Imports System.Web.UI.WebControls
Imports BRINOVAN.ClsCommon

Partial Public Class 高額療養画
    Inherits System.Web.UI.Page

    Dim _updateCheck() As String = {"", "", "", "", "", "", "", "", ""}
    Dim _common As New ClsCommon

    Public Sub New()
    End Sub

End Class
