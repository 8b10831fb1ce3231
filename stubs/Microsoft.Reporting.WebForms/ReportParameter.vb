' Stand-in for ReportViewer's ReportParameter and Warning (Microsoft.Reporting.WebForms).
Imports System.Collections.Specialized

''' <summary>
''' Unlike the ReportViewer class, this stub has no Visible property and no constructor taking a
''' visibility flag.
''' </summary>
Public Class ReportParameter
    Public Property Name As String
    Public ReadOnly Property Values As New StringCollection()

    Public Sub New()
    End Sub

    Public Sub New(name As String, value As String)
        Me.Name = name
        Values.Add(value)
    End Sub

    Public Sub New(name As String, values As String())
        Me.Name = name
        Me.Values.AddRange(values)
    End Sub
End Class

Public Class Warning
    Public Property Code As String
    Public Property Message As String
End Class
