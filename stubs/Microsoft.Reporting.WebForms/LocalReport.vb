' Stand-in for ReportViewer's LocalReport (Microsoft.Reporting.WebForms.LocalReport).
' No .rdlc is read: Render("PDF") writes a plain PDF from what the caller handed in, namely the
' report's name (file name of ReportPath), its parameters, and each data source's rows as text
' lines under a header of column names, in a Japanese TrueType font (IPA Gothic).
Imports System.Data
Imports System.IO
Imports iTextSharp.text
Imports iTextSharp.text.pdf

Public Class LocalReport
    Private ReadOnly _parameters As New List(Of ReportParameter)

    Public Property ReportPath As String
    Public ReadOnly Property DataSources As New ReportDataSourceCollection()

    Public Sub SetParameters(parameter As ReportParameter)
        _parameters.RemoveAll(Function(p) p.Name = parameter.Name)
        _parameters.Add(parameter)
    End Sub

    Public Sub SetParameters(parameters As IEnumerable(Of ReportParameter))
        For Each p In parameters
            SetParameters(p)
        Next
    End Sub

    ' Nothing is cached between renders, so there is nothing to rebuild.
    Public Sub Refresh()
    End Sub

    Public Function Render(format As String) As Byte()
        Return Render(format, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
    End Function

    Public Function Render(format As String, deviceInfo As String, ByRef mimeType As String, ByRef encoding As String,
                           ByRef fileNameExtension As String, ByRef streams As String(), ByRef warnings As Warning()) As Byte()
        ' Only PDF is rendered here; any other format throws NotSupportedException, unlike the
        ' ReportViewer LocalReport, which also renders formats such as Excel, Word and Image.
        If Not String.Equals(format, "PDF", StringComparison.OrdinalIgnoreCase) Then
            Throw New NotSupportedException("Render format not supported: " & format)
        End If
        mimeType = "application/pdf"
        encoding = Nothing
        fileNameExtension = "pdf"
        streams = New String() {}
        warnings = New Warning() {}
        Return RenderPdf()
    End Function

    Private Function RenderPdf() As Byte()
        Dim bf As BaseFont = BaseFont.CreateFont(FontPath(), BaseFont.IDENTITY_H, BaseFont.EMBEDDED)
        Dim titleFont As New Font(bf, 14)
        Dim textFont As New Font(bf, 9)
        Dim ms As New MemoryStream()
        Dim doc As New Document(PageSize.A4.Rotate(), 36, 36, 36, 36)
        PdfWriter.GetInstance(doc, ms)
        doc.Open()
        doc.Add(New Paragraph(ReportName(), titleFont))
        For Each p In _parameters
            Dim vals(p.Values.Count - 1) As String
            p.Values.CopyTo(vals, 0)
            doc.Add(New Paragraph(p.Name & " = " & String.Join(", ", vals), textFont))
        Next
        For Each source In DataSources
            Dim table As DataTable = AsTable(source.Value)
            If table Is Nothing Then Continue For
            Dim cells(table.Columns.Count - 1) As String
            For i = 0 To table.Columns.Count - 1
                cells(i) = table.Columns(i).ColumnName
            Next
            doc.Add(New Paragraph(" ", textFont))
            doc.Add(New Paragraph(String.Join(" ", cells), textFont))
            For Each row As DataRow In table.Rows
                For i = 0 To table.Columns.Count - 1
                    cells(i) = Convert.ToString(row(i))
                Next
                doc.Add(New Paragraph(String.Join(" ", cells), textFont))
            Next
        Next
        doc.Close()
        Return ms.ToArray()
    End Function

    Private Function ReportName() As String
        If String.IsNullOrEmpty(ReportPath) Then Return ""
        Return Path.GetFileNameWithoutExtension(ReportPath.Replace("\"c, "/"c))
    End Function

    Private Shared Function AsTable(value As Object) As DataTable
        If value Is Nothing Then Return Nothing
        If TypeOf value Is DataTable Then Return DirectCast(value, DataTable)
        If TypeOf value Is DataView Then Return DirectCast(value, DataView).ToTable()
        ' Only DataTable and DataView values are read; any other value throws here, unlike the
        ' ReportViewer LocalReport, which also takes enumerable collections of objects as a data
        ' source.
        Throw New NotSupportedException("Report data source value not supported: " & value.GetType().FullName)
    End Function

    Private Shared Function FontPath() As String
        For Each f In {"/usr/share/fonts/opentype/ipafont-gothic/ipag.ttf", "/usr/share/fonts/truetype/fonts-japanese-gothic.ttf"}
            If File.Exists(f) Then Return f
        Next
        Throw New FileNotFoundException("Japanese font not found (install fonts-ipafont-gothic)")
    End Function
End Class
