' Produces PDF output for a web page by rendering RDLC reports with LocalReport and by merging
' existing PDF files into one with iTextSharp. Open must run first, because it reads the PdfPath
' and PdfUrl settings and connects the ODBC database under DataSourceName, and Close disconnects
' it. Each output method writes a new file under PdfPath. On success it publishes the disk path in
' gPdfFile and the web address in gPdfFileUrl, both built from the same file name. Failures are
' rethrown as a new exception whose message starts with the method name and which wraps the
' original error.
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports System.IO
Imports System.IO.Directory
Imports System.Configuration
Imports System.Web
Imports System.Web.Hosting
Imports System.Data
Imports System.Data.Odbc
Imports Microsoft.Reporting.WebForms

Partial Public Class ClsTPrint
    Inherits System.Web.UI.Page

    Public PrefectureNumber As Integer
    Public InsurerNumber As Integer
    Public YearMonth As DateTime
    Public FiscalYear As DateTime
    Public Division As Integer
    Public ClassCode1 As Integer
    Public ClassCode2 As Integer
    Public ClassCode3 As Integer
    Public ClassText1 As String
    Public ClassText2 As String
    Public ClassText3 As String
    Public gPdfFile As String
    Public gPdfFileUrl As String
    ''' <summary>
    ''' The report name is appended directly to this value, so it must end with a path separator.
    ''' </summary>
    Public gCurrentDir As String
    Public DataSourceName As String               'dsn
    Private CheckKey As String
    Private _common As New ClsCommon2        'ClsCommon2クラス　先頭
    Private _database As New OdbcDatabase2         'OdbcDatabase2クラス  先頭
    Private _isConnected As Boolean = False   'DB接続フラグ
    Private PdfPath As String
    Private PdfUrl As String


    Public Function Open() As Boolean
        Dim rc As Boolean = False
        Try
            ' If Open is skipped these stay Nothing, and the output paths collapse to "/" followed
            ' by the file name.
            PdfPath = ConfigurationManager.AppSettings("PdfPath")
            PdfUrl = ConfigurationManager.AppSettings("PdfUrl")
            _database.Connect(DataSourceName)
            _common.DataSourceName = DataSourceName
            _isConnected = True
            rc = True
        Catch ex As Exception
            Throw New Exception("Open " & ex.Message, ex)
        End Try
        Return rc
    End Function

    Public Function Close() As Boolean
        Dim rc As Boolean = False
        Try
            _database.Disconnect()
            _isConnected = False
            rc = True
        Catch ex As Exception
            Throw New Exception("Close " & ex.Message, ex)
        End Try
        Return rc
    End Function

    Public Function Pdf_Add(ByVal pPdf() As String) As Boolean
        Dim rc As Boolean = False
        Dim pdfDoc As Document = Nothing
        Dim writer As PdfCopy = Nothing
        Dim pFileNm As String
        ' The "Pdfg" prefix sets merged files apart from the "Pdf" files of the report methods.
        ' For example, InsurerNumber 7 gives "Pdfg007" followed by the timestamp digits, while
        ' 1234 stays "1234" because d3 only pads and never truncates.
        pFileNm = "Pdfg" & InsurerNumber.ToString("d3") & DateTime.Now.ToString("yyyyMMddhhmmssfff") & ".pdf"

        Try
            For i As Integer = 0 To pPdf.Count - 1

                ' The document and writer are created only on the first pass, so the pages of
                ' every input land in one output file in array order.
                If i = 0 Then
                    gPdfFile = ""
                    gPdfFileUrl = ""
                    pdfDoc = New Document
                    writer = New PdfCopy(pdfDoc, New System.IO.FileStream(PdfPath & "/" & pFileNm, FileMode.Create))
                    pdfDoc.Open()
                    pdfDoc.AddKeywords("Keywords")
                    pdfDoc.AddAuthor("Author")
                    pdfDoc.AddTitle("Title")
                    pdfDoc.AddCreator("Creator")
                    pdfDoc.AddSubject("Subject")
                    pdfDoc.AddProducer()
                End If

                Dim reader As New PdfReader(pPdf(i))
                ' PdfReader numbers pages from 1, so the loop runs through NumberOfPages
                ' inclusive.
                For n As Integer = 1 To reader.NumberOfPages
                    writer.AddPage(writer.GetImportedPage(reader, n))
                Next

                If Not IsNothing(reader.AcroForm) Then
                    writer.CopyAcroForm(reader)
                End If
                ' The reader is closed first so that it no longer holds the source file when the
                ' file is deleted.
                reader.Close()
                reader = Nothing

                ' Each input is removed as soon as its pages are copied. If a later file fails,
                ' the earlier inputs are already gone.
                File.Delete(pPdf(i))
            Next

            gPdfFile = PdfPath & "/" & pFileNm
            gPdfFileUrl = PdfUrl & "/" & pFileNm
            rc = True

        Catch ex As Exception
            Throw New Exception("Pdf_Add " & ex.Message, ex)

        Finally
            ' This cleanup runs on success and on failure, so the output stream is released either
            ' way.
            If Not IsNothing(writer) Then
                writer.Close()
            End If
            If Not IsNothing(pdfDoc) Then
                pdfDoc.Close()
            End If
        End Try
        Return rc
    End Function

    '***************************************************************************
    ' 機能      : レポート(.rdlc)をPDFに出力
    ' 返り値    : True=成功、False=失敗
    '***************************************************************************
    Public Function PrintExec(ByVal pFormat As String, ByVal pSql As String) As Boolean
        Dim rc As Boolean = False
        Dim ds As New DataSet("DataSet1")
        Dim dataSource As New ReportDataSource


        ' The results are cleared up front, so a call that returns False or throws leaves no path
        ' from an earlier run.
        gPdfFile = ""
        gPdfFileUrl = ""
        Try
            '抽出データをDataSetに格納
            ds = _database.ExecuteSql3(pSql, -1)
            ' With no rows, the method returns False without rendering anything or creating a
            ' file.
            If ds.Tables(0).Rows.Count = 0 Then
                ds.Dispose()
                Return rc
            End If

            Dim rpt As New LocalReport()
            'レポートファイルパス
            rpt.ReportPath = gCurrentDir & pFormat & ".rdlc"
            'DataSetをReportDataSorceに設定
            dataSource.Name = "DataSet1"
            dataSource.Value = ds.Tables(0)
            rpt.DataSources.Add(dataSource)

            'レポートを再作成する
            rpt.Refresh()
            '出力するファイル形式
            Dim renderFormat As String = "PDF"
            Dim bytes As Byte()
            'レポートの出力(Renderメソッド）
            bytes = rpt.Render(renderFormat)
            '出力するファイルの名前
            Dim pFileNm As String
            pFileNm = "Pdf" & InsurerNumber.ToString("d3") & DateTime.Now.ToString("yyyyMMddhhmmssfff") & ".pdf"

            'PDFファイルを書き込む
            Dim fs As New FileStream(PdfPath & "/" & pFileNm, FileMode.Create)
            ' The whole rendered PDF is held in memory and written in a single call.
            fs.Write(bytes, 0, bytes.Length)
            'ファイルの書き込みを閉じる
            fs.Close()
            fs.Dispose()

            gPdfFile = PdfPath & "/" & pFileNm
            gPdfFileUrl = PdfUrl & "/" & pFileNm
            rc = True


        Catch ex As Exception
            ' Only the method name goes into the message here, and the underlying cause stays in
            ' the inner exception.
            Throw New Exception("PrintExec", ex)
        Finally
            dataSource = Nothing
            ds.Dispose()
        End Try

        Return rc

    End Function
    ''' <summary>
    ''' Unlike PrintExec, this method does not touch the database. The report gets its data only
    ''' from pParams, so it never returns False and either succeeds or throws.
    ''' </summary>
    Public Function PrintExec2(ByVal pFormat As String, ByVal pParams As List(Of ReportParameter)) As Boolean
        Dim rc As Boolean = False


        gPdfFile = ""
        gPdfFileUrl = ""
        Try

            Dim rpt As New LocalReport()
            'レポートファイルパス
            rpt.ReportPath = gCurrentDir & pFormat & ".rdlc"

            'パラメータを設定する
            rpt.SetParameters(pParams)
            'レポートを再作成する
            rpt.Refresh()
            '出力するファイル形式
            Dim renderFormat As String = "PDF"
            Dim bytes As Byte()
            'レポートの出力(Renderメソッド）
            bytes = rpt.Render(renderFormat)
            '出力するファイルの名前
            Dim pFileNm As String
            ' The file name uses the same "Pdf" prefix and timestamp scheme as PrintExec, so the
            ' two methods' files cannot be told apart by name.
            pFileNm = "Pdf" & InsurerNumber.ToString("d3") & DateTime.Now.ToString("yyyyMMddhhmmssfff") & ".pdf"

            'PDFファイルを書き込む
            Dim fs As New FileStream(PdfPath & "/" & pFileNm, FileMode.Create)
            fs.Write(bytes, 0, bytes.Length)
            'ファイルの書き込みを閉じる
            fs.Close()
            fs.Dispose()

            gPdfFile = PdfPath & "/" & pFileNm
            gPdfFileUrl = PdfUrl & "/" & pFileNm
            rc = True


        Catch ex As Exception
            Throw New Exception("PrintExec2", ex)
        Finally

        End Try

        Return rc

    End Function


End Class
