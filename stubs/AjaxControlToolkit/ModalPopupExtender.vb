' Stand-in for the AJAX Control Toolkit's ModalPopupExtender (AjaxControlToolkit), which is not to
' be had here. Server side only: the popup control (PopupControlID) is rendered hidden
' (display:none) unless Show() was called during this request, in which case it is made visible
' and laid centred over the page, the rest of the page dimmed by its shadow (BackgroundCssClass and
' DropShadow are accepted from the markup but not used).
' Clicking TargetControlID does not open the popup on the client.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Public Class ModalPopupExtender
    Inherits Control

    Private _shown As Boolean

    Public Property TargetControlID As String
    Public Property PopupControlID As String
    Public Property BackgroundCssClass As String
    Public Property OkControlID As String
    Public Property CancelControlID As String
    Public Property DropShadow As Boolean
    Public Property BehaviorID As String

    Public Sub Show()
        _shown = True
    End Sub

    Public Sub Hide()
        _shown = False
    End Sub

    Protected Overrides Sub OnPreRender(e As EventArgs)
        MyBase.OnPreRender(e)
        Dim popup As Control = FindPopup()
        If popup Is Nothing Then Return
        If _shown Then popup.Visible = True
        Dim style As CssStyleCollection = Nothing
        If TypeOf popup Is WebControl Then style = DirectCast(popup, WebControl).Style
        If TypeOf popup Is HtmlControl Then style = DirectCast(popup, HtmlControl).Style
        If style Is Nothing Then Return
        If _shown Then
            style("display") = "block"
            style("position") = "fixed"
            style("left") = "50%"
            style("top") = "50%"
            style("transform") = "translate(-50%, -50%)"
            style("z-index") = "10001"
            style("box-shadow") = "0 0 0 100vmax rgba(0,0,0,0.5)"
        Else
            style("display") = "none"
        End If
    End Sub

    ' The extender itself writes no markup.
    Protected Overrides Sub Render(writer As HtmlTextWriter)
    End Sub

    Private Function FindPopup() As Control
        If String.IsNullOrEmpty(PopupControlID) Then Return Nothing
        Dim c As Control = Nothing
        If NamingContainer IsNot Nothing Then c = NamingContainer.FindControl(PopupControlID)
        If c Is Nothing AndAlso Page IsNot Nothing Then c = Page.FindControl(PopupControlID)
        Return c
    End Function
End Class
