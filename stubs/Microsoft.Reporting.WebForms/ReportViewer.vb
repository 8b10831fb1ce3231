' Stand-in for Microsoft's ReportViewer web control (Microsoft.Reporting.WebForms.ReportViewer),
' which is not to be had here. It holds a LocalReport; the page renders that report to PDF bytes.
' The control itself renders as a plain, empty div.
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class ReportViewer
    Inherits WebControl

    Private _localReport As New LocalReport()

    Public Sub New()
        MyBase.New(HtmlTextWriterTag.Div)
    End Sub

    Public ReadOnly Property LocalReport As LocalReport
        Get
            Return _localReport
        End Get
    End Property

    ' Drops the report definition, data sources and parameters set before.
    Public Sub Reset()
        _localReport = New LocalReport()
    End Sub
End Class
