' Stand-in for ReportViewer's ReportDataSource and its collection (Microsoft.Reporting.WebForms):
' a named data set handed to a LocalReport. Value is a DataTable or a DataView.
Imports System.Collections.ObjectModel

Public Class ReportDataSource
    Public Property Name As String
    Public Property Value As Object

    Public Sub New()
    End Sub

    Public Sub New(name As String, value As Object)
        Me.Name = name
        Me.Value = value
    End Sub
End Class

Public Class ReportDataSourceCollection
    Inherits Collection(Of ReportDataSource)
End Class
