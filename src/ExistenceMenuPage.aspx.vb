' Holds an ASP.NET page's fields, which are created anew with each page instance; the constructor
' does nothing.
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Public Class ExistenceMenuPage
    Inherits System.Web.UI.Page

    Dim gupdchk() As String = {"", "", "", "", "", "", "", "", ""}
    ''' <summary>
    ''' VB array bounds are upper indexes, so this array has 100 elements (0 to 99) and the next has
    ''' 11.
    ''' </summary>
    Dim g有無f2(99) As Integer
    Dim g状況f(10) As Integer

    Dim _common As New ClsCommon
    Dim Parameters As New ClsCommon.Param_Struct
    Dim tan As New TanClass
    Dim _monthlyUpdater As New ClsKousin月年
    Dim MenuState As New ClsCommon.MenuF
    Dim StartYear As Integer = 0
    Dim EndYear As Integer = 0
    Dim GuideYear As Integer = 0
    Dim Psel As New ClsCommon.PriSel_Struct

    Public Sub New()
    End Sub
End Class
