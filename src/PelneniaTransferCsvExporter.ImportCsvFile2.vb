Imports System.IO
Imports System.Data.Odbc
Imports System.Data.SqlClient
Imports System.Text
Imports Microsoft.VisualBasic.FileIO
Imports System.Math

Partial Public Class PelneniaTransferCsvExporter

#Region "共通変数"


#End Region

    ''' <summary>
    ''' Reads the CSV one row at a time and upserts each row into 秋田移送費. Each row is first tried as
    ''' an UPDATE keyed on TCD, HCD, DIV, NENDO and TUKI, and becomes an INSERT when ExecuteSql5
    ''' returns zero or less. Returns True only when one or more rows were read, and a missing file
    ''' returns False without an exception.
    ''' </summary>
    Public Function ImportCsvFile2(ByVal gFILE As String) As Boolean
        ImportCsvFile2 = False
        Dim CsvReader As TextFieldParser = Nothing
        Try
            ' The existence check sits inside the Try, so on this exit CsvReader is still Nothing
            ' and the Finally skips it.
            If System.IO.File.Exists(gFILE) = False Then
                ImportCsvFile2 = False
                Exit Function
            End If

            ' Starts at -1, so after N rows it holds N-1, and an empty file leaves it at -1.
            Dim CSVCNT As Integer = -1

            ' Shift-JISで取り込む
            Dim enc = System.Text.Encoding.GetEncoding(932)
            ' Opened inside the Try, so the Finally below closes it even when a row fails partway
            ' through the file.
            CsvReader = New TextFieldParser(gFILE, enc)

            Dim SQL As String = ""

            ' Fields are split on commas only. A line ReadFields cannot parse raises
            ' MalformedLineException, which ends the whole import through the Catch, and rows
            ' already written stay written.
            CsvReader.TextFieldType = FieldType.Delimited
            CsvReader.SetDelimiters(",")

            While Not (CsvReader.EndOfData)
                Dim currentRow As String() = CsvReader.ReadFields()
                ' SqlCSV(500) gives 501 slots, of which 0 to 499 are filled and 0 to 22 are read:
                ' 0 NENDO, 1 TUKI, 2 TCD, 3 HCD, 4 DIV, 5 to 20 IK11 to IK41, 21 SEL, 22 CDATE.
                Dim SqlCSV(500) As String
                For I = 0 To 499
                    If I <= currentRow.Length - 1 Then
                        ' Commas, apostrophes and semicolons are removed before the value is
                        ' placed in SQL text, so a quoted "1,200" becomes "1200" before the number
                        ' check.
                        SqlCSV(I) = currentRow(I).Replace(",", "").Replace("'", "").Replace(";", "")
                    Else
                        SqlCSV(I) = ""
                    End If
                    ' Only the amounts and SEL (5 to 21) default to 0. An empty key field 2 to 4
                    ' reaches ToSqlNumber and throws FormatException, which stops the import.
                    If I >= 5 And I <= 21 And SqlCSV(I) = "" Then
                        SqlCSV(I) = "0"
                    End If
                    ' Defaulting has to come first because ToSqlNumber rejects an empty string.
                    ' The keys are normalised too, so "007" is compared as 7.
                    If I >= 2 And I <= 21 Then SqlCSV(I) = ToSqlNumber(SqlCSV(I))
                Next I
                ' Counted for every row, whichever of the update or insert paths it takes.
                CSVCNT = CSVCNT + 1
                SQL = ""
                SQL += "UPDATE 秋田移送費 SET "
                ' Fields 5 to 19 map to IKgk at field 5+5*(g-1)+(k-1); for example, IK23 reads
                ' 5+5+2 = 12, and IK41 reads field 20. These numbers go in unquoted.
                SQL += " IK11 = " & SqlCSV(5).TrimEnd().Replace("""", "")
                SQL += ",IK12 = " & SqlCSV(6).TrimEnd().Replace("""", "")
                SQL += ",IK13 = " & SqlCSV(7).TrimEnd().Replace("""", "")
                SQL += ",IK14 = " & SqlCSV(8).TrimEnd().Replace("""", "")
                SQL += ",IK15 = " & SqlCSV(9).TrimEnd().Replace("""", "")
                SQL += ",IK21 = " & SqlCSV(10).TrimEnd().Replace("""", "")
                SQL += ",IK22 = " & SqlCSV(11).TrimEnd().Replace("""", "")
                SQL += ",IK23 = " & SqlCSV(12).TrimEnd().Replace("""", "")
                SQL += ",IK24 = " & SqlCSV(13).TrimEnd().Replace("""", "")
                SQL += ",IK25 = " & SqlCSV(14).TrimEnd().Replace("""", "")
                SQL += ",IK31 = " & SqlCSV(15).TrimEnd().Replace("""", "")
                SQL += ",IK32 = " & SqlCSV(16).TrimEnd().Replace("""", "")
                SQL += ",IK33 = " & SqlCSV(17).TrimEnd().Replace("""", "")
                SQL += ",IK34 = " & SqlCSV(18).TrimEnd().Replace("""", "")
                SQL += ",IK35 = " & SqlCSV(19).TrimEnd().Replace("""", "")
                SQL += ",IK41 = " & SqlCSV(20).TrimEnd().Replace("""", "")
                SQL += ",SEL  = " & SqlCSV(21).TrimEnd().Replace("""", "")
                ' CDATE must be empty or at least 8 characters in yyyyMMdd form, written as
                ' 'yyyy/MM/dd'. A shorter value makes Substring throw ArgumentOutOfRangeException.
                SqlCSV(22) = SqlCSV(22).TrimEnd().Replace("""", "")
                If SqlCSV(22).Equals("") Then
                    SQL += ",CDATE = NULL"
                Else
                    SQL += ",CDATE = '" & SqlCSV(22).Substring(0, 4) & "/" &
                SqlCSV(22).Substring(4, 2) & "/" &
                SqlCSV(22).Substring(6, 2) & "'"
                End If
                ' TCD, HCD and DIV are compared as unquoted numbers already re-rendered by
                ' ToSqlNumber.
                SQL += " WHERE TCD   = " & SqlCSV(2).TrimEnd().Replace("""", "")
                SQL += "   AND HCD   = " & SqlCSV(3).TrimEnd().Replace("""", "")
                SQL += "   AND DIV   = " & SqlCSV(4).TrimEnd().Replace("""", "")
                SqlCSV(0) = SqlCSV(0).TrimEnd().Replace("""", "")
                ' With an empty NENDO the UPDATE matches only rows whose NENDO is NULL, which is
                ' how the INSERT below stores it. TUKI follows the same rule.
                If Not SqlCSV(0).Equals("") Then
                    SQL += "  AND NENDO  = '" & SqlCSV(0).Substring(0, 4) & "/" &
                        SqlCSV(0).Substring(4, 2) & "/" &
                        SqlCSV(0).Substring(6, 2) & "'"
                Else
                    SQL += "  AND NENDO IS NULL"
                End If
                SqlCSV(1) = SqlCSV(1).TrimEnd().Replace("""", "")
                If Not SqlCSV(1).Equals("") Then
                    SQL += "  AND TUKI  = '" & SqlCSV(1).Substring(0, 4) & "/" &
                        SqlCSV(1).Substring(4, 2) & "/" &
                        SqlCSV(1).Substring(6, 2) & "'"
                Else
                    SQL += "  AND TUKI IS NULL"
                End If
                ' Only a result above zero skips the insert.
                If Me.Database.ExecuteSql5(SQL, -1) <= 0 Then
                    SQL = ""
                    ' The column list, the value list and the UPDATE must change together. CDATE,
                    ' NENDO and TUKI come last here even though they are fields 22, 0 and 1.
                    SQL += "INSERT INTO 秋田移送費( "
                    SQL += " TCD"
                    SQL += ",HCD"
                    SQL += ",DIV"
                    SQL += ",IK11"
                    SQL += ",IK12"
                    SQL += ",IK13"
                    SQL += ",IK14"
                    SQL += ",IK15"
                    SQL += ",IK21"
                    SQL += ",IK22"
                    SQL += ",IK23"
                    SQL += ",IK24"
                    SQL += ",IK25"
                    SQL += ",IK31"
                    SQL += ",IK32"
                    SQL += ",IK33"
                    SQL += ",IK34"
                    SQL += ",IK35"
                    SQL += ",IK41"
                    SQL += ",SEL"
                    SQL += ",CDATE"
                    SQL += ",NENDO"
                    SQL += ",TUKI"
                    SQL += ") Values ("
                    ' Values follow the column list: fields 2 to 21 in order, then 22, 0 and 1,
                    ' which makes 23 values for 23 columns.
                    SQL += " " & SqlCSV(2).TrimEnd().Replace("""", "")
                    SQL += "," & SqlCSV(3).TrimEnd().Replace("""", "")
                    SQL += "," & SqlCSV(4).TrimEnd().Replace("""", "")
                    SQL += "," & SqlCSV(5).TrimEnd().Replace("""", "")
                    SQL += "," & SqlCSV(6).TrimEnd().Replace("""", "")
                    SQL += "," & SqlCSV(7).TrimEnd().Replace("""", "")
                    SQL += "," & SqlCSV(8).TrimEnd().Replace("""", "")
                    SQL += "," & SqlCSV(9).TrimEnd().Replace("""", "")
                    SQL += "," & SqlCSV(10).TrimEnd().Replace("""", "")
                    SQL += "," & SqlCSV(11).TrimEnd().Replace("""", "")
                    SQL += "," & SqlCSV(12).TrimEnd().Replace("""", "")
                    SQL += "," & SqlCSV(13).TrimEnd().Replace("""", "")
                    SQL += "," & SqlCSV(14).TrimEnd().Replace("""", "")
                    SQL += "," & SqlCSV(15).TrimEnd().Replace("""", "")
                    SQL += "," & SqlCSV(16).TrimEnd().Replace("""", "")
                    SQL += "," & SqlCSV(17).TrimEnd().Replace("""", "")
                    SQL += "," & SqlCSV(18).TrimEnd().Replace("""", "")
                    SQL += "," & SqlCSV(19).TrimEnd().Replace("""", "")
                    SQL += "," & SqlCSV(20).TrimEnd().Replace("""", "")
                    SQL += "," & SqlCSV(21).TrimEnd().Replace("""", "")
                    SqlCSV(22) = SqlCSV(22).TrimEnd().Replace("""", "")
                    If SqlCSV(22).Equals("") Then
                        SQL += ",NULL"
                    Else
                        SQL += ",'" & SqlCSV(22).Substring(0, 4) & "/" &
                    SqlCSV(22).Substring(4, 2) & "/" & SqlCSV(22).Substring(6, 2) & "'"
                    End If
                    SqlCSV(0) = SqlCSV(0).TrimEnd().Replace("""", "")
                    If SqlCSV(0).Equals("") Then
                        SQL += ",NULL"
                    Else
                        SQL += ",'" & SqlCSV(0).Substring(0, 4) & "/" &
                    SqlCSV(0).Substring(4, 2) & "/" & SqlCSV(0).Substring(6, 2) & "'"
                    End If
                    SqlCSV(1) = SqlCSV(1).TrimEnd().Replace("""", "")
                    If SqlCSV(1).Trim.Equals("") Then
                        SQL += ",NULL"
                    Else
                        SQL += ",'" & SqlCSV(1).Substring(0, 4) & "/" &
                    SqlCSV(1).Substring(4, 2) & "/" & SqlCSV(1).Substring(6, 2) & "'"
                    End If
                    SQL += ")"
                    ' The insert's return value is not examined.
                    Me.Database.ExecuteSql5(SQL, -1)
                End If
            End While
            CsvReader.Close()
            ' An empty file leaves CSVCNT at -1, adds nothing and returns False.
            If CSVCNT >= 0 Then
                ' Adds N-1 for N rows; for example, 3 rows add 2.
                CheckCount = CheckCount + CSVCNT
                ImportCsvFile2 = True
            End If
            Exit Function

        Catch ex As Exception
            ' Prefixes the message with AKI0060IN and keeps the original exception as the inner
            ' one, so a FormatException or ArgumentOutOfRangeException stays visible to callers.
            Throw New Exception("AKI0060IN " & ex.Message, ex)
        Finally
            If CsvReader IsNot Nothing Then CsvReader.Close()
        End Try

    End Function

End Class
