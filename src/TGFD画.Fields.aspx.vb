Imports System.Data.SqlClient
Imports Microsoft.ReportingServices.RdlExpressions.ExpressionHostObjectModel
Imports System.Globalization.CultureInfo
Imports System.Web.UI.WebControls
Imports BRINOVAN.DATAUPD

Partial Public Class TGFD画
    Inherits System.Web.UI.Page

#Region "メンバー定義"

    'Common関数クラス定義 
    Dim _common As New ClsCommon

    'パラメータ格納構造体定義

    ''' <summary>
    ''' Nine change-tracking slots, valid indexes 0 to 8; an index of 9 or more throws
    ''' IndexOutOfRangeException, so the literal must grow if a slot is added.
    ''' </summary>
    Dim _updateCheck() As String = {"", "", "", "", "", "", "", "", ""}

#End Region


End Class
