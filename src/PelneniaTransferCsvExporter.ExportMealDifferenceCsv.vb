' Exports one year's rows of the 食事差額 table for a single HCD value to a Shift_JIS CSV file. The
' function builds the SQL text and runs it through Database.ExecuteSql2. It formats each row as a
' comma-separated line, writes it, and counts the rows in the class field OUTCNT. After the reader
' and the file are closed, a run that wrote no rows deletes its file, and a run that wrote rows
' adds its count to the class field CheckCount.
Imports System.Data.Odbc
Imports System.IO

Partial Public Class PelneniaTransferCsvExporter

    ''' <summary>
    ''' Returns True once every row has been written and the file closed. Failures inside the export
    ''' surface as exceptions prefixed "AKI0040OT" rather than as a False result. An existing file
    ''' at pPATH is overwritten.
    ''' </summary>
    Public Function ExportMealDifferenceCsv(ByVal pPATH As String,
                          ByVal g年度 As String,
                          ByVal gHCD As Integer) As Boolean

        Dim objDR As System.Data.Odbc.OdbcDataReader = Nothing
        Dim SQLSTR As String = ""
        Dim strCSV As String = ""
        ' True while the writer is open and the normal close has not yet run, so Finally closes
        ' the writer only when an exception skipped that close.
        Dim CSVFLG As Boolean = False

        '****************************************************************
        '食事差額テーブル(処理月分最新項目データ)
        '****************************************************************
        SQLSTR = "select "
        ' The columns are selected in the same order the CSV fields are written, so a new column
        ' has to be added in both places.
        SQLSTR += " tb1.NENDO As tb1_NENDO"
        SQLSTR += ",tb1.TUKI As tb1_TUKI"
        SQLSTR += ",tb1.TCD As tb1_TCD"
        SQLSTR += ",tb1.HCD As tb1_HCD"
        SQLSTR += ",tb1.DIV As tb1_DIV"
        SQLSTR += ",tb1.T11 As tb1_T11"
        SQLSTR += ",tb1.T12 As tb1_T12"
        SQLSTR += ",tb1.T14 As tb1_T14"
        SQLSTR += ",tb1.T15 As tb1_T15"
        SQLSTR += ",tb1.T16 As tb1_T16"
        SQLSTR += ",tb1.T21 As tb1_T21"
        SQLSTR += ",tb1.T22 As tb1_T22"
        SQLSTR += ",tb1.T24 As tb1_T24"
        SQLSTR += ",tb1.T25 As tb1_T25"
        SQLSTR += ",tb1.T26 As tb1_T26"
        SQLSTR += ",tb1.T31 As tb1_T31"
        SQLSTR += ",tb1.T32 As tb1_T32"
        SQLSTR += ",tb1.T34 As tb1_T34"
        SQLSTR += ",tb1.T35 As tb1_T35"
        SQLSTR += ",tb1.T36 As tb1_T36"
        SQLSTR += ",tb1.T41 As tb1_T41"
        SQLSTR += ",tb1.T42 As tb1_T42"
        SQLSTR += ",tb1.T44 As tb1_T44"
        SQLSTR += ",tb1.T45 As tb1_T45"
        SQLSTR += ",tb1.T46 As tb1_T46"
        SQLSTR += ",tb1.T51 As tb1_T51"
        SQLSTR += ",tb1.T52 As tb1_T52"
        SQLSTR += ",tb1.T54 As tb1_T54"
        SQLSTR += ",tb1.T55 As tb1_T55"
        SQLSTR += ",tb1.T56 As tb1_T56"
        SQLSTR += ",tb1.T61 As tb1_T61"
        SQLSTR += ",tb1.T62 As tb1_T62"
        SQLSTR += ",tb1.T64 As tb1_T64"
        SQLSTR += ",tb1.T65 As tb1_T65"
        SQLSTR += ",tb1.T66 As tb1_T66"
        SQLSTR += ",tb1.T71 As tb1_T71"
        SQLSTR += ",tb1.T72 As tb1_T72"
        SQLSTR += ",tb1.T74 As tb1_T74"
        SQLSTR += ",tb1.T75 As tb1_T75"
        SQLSTR += ",tb1.T76 As tb1_T76"
        SQLSTR += ",tb1.T81 As tb1_T81"
        SQLSTR += ",tb1.T82 As tb1_T82"
        SQLSTR += ",tb1.T84 As tb1_T84"
        SQLSTR += ",tb1.T85 As tb1_T85"
        SQLSTR += ",tb1.T86 As tb1_T86"
        SQLSTR += ",tb1.T91 As tb1_T91"
        SQLSTR += ",tb1.T92 As tb1_T92"
        SQLSTR += ",tb1.T94 As tb1_T94"
        SQLSTR += ",tb1.T95 As tb1_T95"
        SQLSTR += ",tb1.T96 As tb1_T96"
        SQLSTR += ",tb1.T101 As tb1_T101"
        SQLSTR += ",tb1.T102 As tb1_T102"
        SQLSTR += ",tb1.T104 As tb1_T104"
        SQLSTR += ",tb1.T105 As tb1_T105"
        SQLSTR += ",tb1.T106 As tb1_T106"
        SQLSTR += ",tb1.T111 As tb1_T111"
        SQLSTR += ",tb1.T112 As tb1_T112"
        SQLSTR += ",tb1.T114 As tb1_T114"
        SQLSTR += ",tb1.T115 As tb1_T115"
        SQLSTR += ",tb1.T116 As tb1_T116"
        SQLSTR += ",tb1.T121 As tb1_T121"
        SQLSTR += ",tb1.T131 As tb1_T131"
        SQLSTR += ",tb1.T141 As tb1_T141"
        SQLSTR += ",tb1.SEL As tb1_SEL"
        SQLSTR += ",tb1.CDATE As tb1_CDATE"

        SQLSTR += " from 食事差額 As tb1 "
        ' The year is embedded as a quoted literal with each single quote doubled, so O'X becomes
        ' 'O''X'. gHCD is an Integer and is appended unquoted.
        SQLSTR += "  where tb1.NENDO='" & Replace(g年度, "'", "''") & "' AND tb1.HCD=" & gHCD
        SQLSTR += " ORDER BY NENDO,TUKI,TCD,HCD,DIV"


        ExportMealDifferenceCsv = False

        ' Code page 932 is Shift_JIS. The writer is created before the Try, so a failure to open
        ' the path is not given the "AKI0040OT" prefix, and none of the cleanup in Finally runs.
        Dim sw As New StreamWriter(pPATH, False, System.Text.Encoding.GetEncoding(932))

        'オープン完了フラグ
        CSVFLG = True
        Try
            ' OUTCNT is reset here, so when Finally decides whether to delete the file it counts
            ' only this export's rows.
            OUTCNT = 0
            objDR = Database.ExecuteSql2(SQLSTR, -1)
            If objDR.HasRows Then

                While (objDR.Read)

                    strCSV = ""
                    'CSV項目設定
                    strCSV += """" & Date.Parse(objDR("tb1_NENDO")).ToString("yyyyMMdd") & """"
                    strCSV += ",""" & Date.Parse(objDR("tb1_TUKI")).ToString("yyyyMMdd") & """"
                    ' TCD, the T columns and SEL are written unquoted, exactly as the reader's
                    ' values convert to text.
                    strCSV += "," & objDR("tb1_TCD")
                    ' Val yields a Double that is zero-padded by the pattern, so HCD 5 becomes
                    ' "005" and DIV 3 becomes "03". A value with more digits than the pattern is
                    ' written in full, so 1234 stays "1234".
                    strCSV += "," & Val(objDR("tb1_HCD")).ToString("000")
                    strCSV += "," & Val(objDR("tb1_DIV")).ToString("00")
                    strCSV += "," & objDR("tb1_T11")
                    strCSV += "," & objDR("tb1_T12")
                    strCSV += "," & objDR("tb1_T14")
                    strCSV += "," & objDR("tb1_T15")
                    strCSV += "," & objDR("tb1_T16")
                    strCSV += "," & objDR("tb1_T21")
                    strCSV += "," & objDR("tb1_T22")
                    strCSV += "," & objDR("tb1_T24")
                    strCSV += "," & objDR("tb1_T25")
                    strCSV += "," & objDR("tb1_T26")
                    strCSV += "," & objDR("tb1_T31")
                    strCSV += "," & objDR("tb1_T32")
                    strCSV += "," & objDR("tb1_T34")
                    strCSV += "," & objDR("tb1_T35")
                    strCSV += "," & objDR("tb1_T36")
                    strCSV += "," & objDR("tb1_T41")
                    strCSV += "," & objDR("tb1_T42")
                    strCSV += "," & objDR("tb1_T44")
                    strCSV += "," & objDR("tb1_T45")
                    strCSV += "," & objDR("tb1_T46")
                    strCSV += "," & objDR("tb1_T51")
                    strCSV += "," & objDR("tb1_T52")
                    strCSV += "," & objDR("tb1_T54")
                    strCSV += "," & objDR("tb1_T55")
                    strCSV += "," & objDR("tb1_T56")
                    strCSV += "," & objDR("tb1_T61")
                    strCSV += "," & objDR("tb1_T62")
                    strCSV += "," & objDR("tb1_T64")
                    strCSV += "," & objDR("tb1_T65")
                    strCSV += "," & objDR("tb1_T66")
                    strCSV += "," & objDR("tb1_T71")
                    strCSV += "," & objDR("tb1_T72")
                    strCSV += "," & objDR("tb1_T74")
                    strCSV += "," & objDR("tb1_T75")
                    strCSV += "," & objDR("tb1_T76")
                    strCSV += "," & objDR("tb1_T81")
                    strCSV += "," & objDR("tb1_T82")
                    strCSV += "," & objDR("tb1_T84")
                    strCSV += "," & objDR("tb1_T85")
                    strCSV += "," & objDR("tb1_T86")
                    strCSV += "," & objDR("tb1_T91")
                    strCSV += "," & objDR("tb1_T92")
                    strCSV += "," & objDR("tb1_T94")
                    strCSV += "," & objDR("tb1_T95")
                    strCSV += "," & objDR("tb1_T96")
                    strCSV += "," & objDR("tb1_T101")
                    strCSV += "," & objDR("tb1_T102")
                    strCSV += "," & objDR("tb1_T104")
                    strCSV += "," & objDR("tb1_T105")
                    strCSV += "," & objDR("tb1_T106")
                    strCSV += "," & objDR("tb1_T111")
                    strCSV += "," & objDR("tb1_T112")
                    strCSV += "," & objDR("tb1_T114")
                    strCSV += "," & objDR("tb1_T115")
                    strCSV += "," & objDR("tb1_T116")
                    strCSV += "," & objDR("tb1_T121")
                    strCSV += "," & objDR("tb1_T131")
                    strCSV += "," & objDR("tb1_T141")
                    strCSV += "," & objDR("tb1_SEL")
                    ' A null CDATE becomes an empty field, which leaves the line ending in a bare
                    ' comma before it is passed to TrimTrailingComma.
                    If IsDBNull(objDR("tb1_CDATE")) Then
                        strCSV += ","
                    Else
                        strCSV += ",""" & Date.Parse(objDR("tb1_CDATE")).ToString("yyyyMMdd") & """"
                    End If


                    sw.WriteLine(TrimTrailingComma(strCSV))
                    OUTCNT = OUTCNT + 1
                End While

            End If

            ' Closing here flushes buffered output before the flag is cleared and success is
            ' reported.
            sw.Close()

            'オープン完了フラグを下す
            CSVFLG = False

            ExportMealDifferenceCsv = True

        Catch ex As Exception
            ' The original exception is kept as InnerException, while the prefix marks which
            ' export failed.
            Throw New Exception("AKI0040OT " & ex.Message, ex)
        Finally
            ' The reader is still Nothing if ExecuteSql2 threw before returning one.
            If objDR IsNot Nothing Then objDR.Close()
            If CSVFLG = True Then
                'ファイルクローズ
                sw.Close()
            End If
            ' When no rows were written, whether from an empty result or an early failure, the
            ' file is removed so no empty export is left behind. Otherwise the rows written are
            ' added to the running total in CheckCount.
            If OUTCNT = 0 And File.Exists(pPATH) Then
                File.Delete(pPATH)
            Else
                CheckCount = CheckCount + OUTCNT
            End If
        End Try

    End Function

End Class
