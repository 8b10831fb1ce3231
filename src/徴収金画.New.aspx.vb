' Gives each instance of this partial page class a nine-element string array and a ClsCommon
' object.
Imports System.Data.SqlClient
Imports BRINOVAN.ClsCommon

Partial Public Class 徴収金画
    Inherits System.Web.UI.Page

#Region "変数定義"
    Dim _updateCheckValues As String() = {"", "", "", "", "", "", "", "", ""}
    Dim _common As New ClsCommon  'ｸﾗｽ呼出し
#End Region

    Public Sub New()
    End Sub

End Class
