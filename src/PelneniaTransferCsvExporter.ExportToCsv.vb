' Reads the rows of the 秋田移送費 table that match one year value and one HCD value, and writes each
' row as one comma-separated line to the file at pPATH. Rows are sorted by NENDO, TUKI, TCD, HCD
' and DIV. They pass from Database.ExecuteSql2 through the reader loop and TrimTrailingComma to
' the writer. OUTCNT and CheckCount are shared with the rest of the class: OUTCNT is reset here
' and counts the written lines, and the Finally block either adds it to CheckCount or deletes the
' file. Any failure is rethrown with an "AKI0060OT" prefix.
Imports System.IO
Imports System.Text

Partial Public Class PelneniaTransferCsvExporter
    Public Function ExportToCsv(ByVal pPATH As String, ByVal g年度 As String, ByVal gHCD As Integer) As Boolean
        Dim Rtn As Boolean
        Dim reader As System.Data.Odbc.OdbcDataReader = Nothing
        Dim strSELECT As String = ""
        Dim strOUT As String = ""
        Dim blnOPEN As Boolean = False

        strSELECT = "select "
        strSELECT += " tb1.NENDO As tb1_NENDO"
        strSELECT += ",tb1.TUKI As tb1_TUKI"
        strSELECT += ",tb1.TCD As tb1_TCD"
        strSELECT += ",tb1.HCD As tb1_HCD"
        strSELECT += ",tb1.DIV As tb1_DIV"
        strSELECT += ",tb1.IK11 As tb1_IK11"
        strSELECT += ",tb1.IK12 As tb1_IK12"
        strSELECT += ",tb1.IK13 As tb1_IK13"
        strSELECT += ",tb1.IK14 As tb1_IK14"
        strSELECT += ",tb1.IK15 As tb1_IK15"
        strSELECT += ",tb1.IK21 As tb1_IK21"
        strSELECT += ",tb1.IK22 As tb1_IK22"
        strSELECT += ",tb1.IK23 As tb1_IK23"
        strSELECT += ",tb1.IK24 As tb1_IK24"
        strSELECT += ",tb1.IK25 As tb1_IK25"
        strSELECT += ",tb1.IK31 As tb1_IK31"
        strSELECT += ",tb1.IK32 As tb1_IK32"
        strSELECT += ",tb1.IK33 As tb1_IK33"
        strSELECT += ",tb1.IK34 As tb1_IK34"
        strSELECT += ",tb1.IK35 As tb1_IK35"
        strSELECT += ",tb1.IK41 As tb1_IK41"
        strSELECT += ",tb1.SEL As tb1_SEL"
        strSELECT += ",tb1.CDATE As tb1_CDATE"
        strSELECT += " from 秋田移送費 As tb1 "
        ' The year is placed inside quotes with each single quote doubled, so O'X becomes 'O''X'.
        ' The HCD number is appended without quotes.
        strSELECT = strSELECT & "  where tb1.NENDO='" & If(g年度 Is Nothing, g年度, g年度.Replace("'", "''")) & "' AND tb1.HCD=" & CStr(gHCD)
        strSELECT += " ORDER BY NENDO,TUKI,TCD,HCD,DIV"

        Rtn = False

        Dim enc As Encoding = Encoding.GetEncoding(932)

        ' False makes the writer replace an existing file instead of appending to it, and the file
        ' is created before the query runs.
        Dim writer As New System.IO.StreamWriter(pPATH, False, enc)
        ' blnOPEN tells the Finally block whether the writer still needs closing; it is cleared
        ' after the normal close.
        blnOPEN = True
        Try
            OUTCNT = 0
            '実行SQL取得
            reader = Database.ExecuteSql2(strSELECT, -1)
            If reader.HasRows = True Then
                While reader.Read
                    strOUT = ""
                    ' NENDO and TUKI must parse as dates; each is written quoted in yyyyMMdd form,
                    ' such as "20240401".
                    strOUT = strOUT & """" & DateTime.Parse(CStr(reader("tb1_NENDO"))).ToString("yyyyMMdd") & """"
                    strOUT = strOUT & ",""" & DateTime.Parse(CStr(reader("tb1_TUKI"))).ToString("yyyyMMdd") & """"
                    strOUT = strOUT & "," & reader("tb1_TCD")
                    ' HCD is zero-padded to three digits, so 5 becomes 005, and DIV below is
                    ' padded to two.
                    strOUT = strOUT & "," & Val(reader("tb1_HCD")).ToString("000")
                    strOUT = strOUT & "," & Val(reader("tb1_DIV")).ToString("00")
                    strOUT = strOUT & "," & reader("tb1_IK11")
                    strOUT = strOUT & "," & reader("tb1_IK12")
                    strOUT = strOUT & "," & reader("tb1_IK13")
                    strOUT = strOUT & "," & reader("tb1_IK14")
                    strOUT = strOUT & "," & reader("tb1_IK15")
                    strOUT = strOUT & "," & reader("tb1_IK21")
                    strOUT = strOUT & "," & reader("tb1_IK22")
                    strOUT = strOUT & "," & reader("tb1_IK23")
                    strOUT = strOUT & "," & reader("tb1_IK24")
                    strOUT = strOUT & "," & reader("tb1_IK25")
                    strOUT = strOUT & "," & reader("tb1_IK31")
                    strOUT = strOUT & "," & reader("tb1_IK32")
                    strOUT = strOUT & "," & reader("tb1_IK33")
                    strOUT = strOUT & "," & reader("tb1_IK34")
                    strOUT = strOUT & "," & reader("tb1_IK35")
                    strOUT = strOUT & "," & reader("tb1_IK41")
                    strOUT = strOUT & "," & reader("tb1_SEL")
                    ' A null CDATE still adds a separator, leaving an empty last field.
                    If IsDBNull(reader("tb1_CDATE")) Then
                        strOUT += ","
                    Else
                        strOUT = strOUT & ",""" & DateTime.Parse(CStr(reader("tb1_CDATE"))).ToString("yyyyMMdd") & """"
                    End If
                    writer.WriteLine(TrimTrailingComma(strOUT))
                    OUTCNT = OUTCNT + 1
                End While
            End If
            writer.Close()
            blnOPEN = False
            Rtn = True
        Catch ex As System.Exception
            ' The original exception is kept as the inner exception.
            Throw New Exception("AKI0060OT " + ex.Message, ex)
        Finally
            If reader IsNot Nothing Then
                reader.Close()
            End If
            If blnOPEN = True Then
                writer.Close()
            End If
            ' When no line was written, including a failure before the first row, the file the
            ' writer created is removed. Otherwise the written count is added to CheckCount, even
            ' after a failure partway through.
            If OUTCNT = 0 And File.Exists(pPATH) = True Then
                File.Delete(pPATH)
            Else
                CheckCount = CheckCount + OUTCNT
            End If
        End Try
        ' Rtn is True only when the loop finished and the writer closed; failures reach the caller
        ' as exceptions, not as False.
        ExportToCsv = Rtn
    End Function
End Class
