' Exports two tables of local-program data to CSV files, one method per table, each row becoming
' one comma-separated line written in code page 932. Both methods follow the same sequence: build
' a SELECT, open the output file, read rows through Database.ExecuteSql2, format and write each
' row, then close everything in Finally. They share the class-level counters OUTCNT and
' CheckCount: OUTCNT is reset at the start of each export and counts its rows, and is then added
' to CheckCount. A file that ends up with zero rows is deleted rather than left empty.
Partial Public Class PelneniaTransferCsvExporter
#Region "１．ＣＳＶファイル出力処理"
    Public Function AMST030OT(ByVal pPATH As String, _
                              ByVal g年度 As String, _
                              ByVal gHCD As Integer) As Boolean

        Dim SQLcmd As String = ""
        Dim WK_OUT As String = ""
        Dim FILE_OPEN As Boolean = False

        SQLcmd = "select "
        SQLcmd &= " tb1.TCD As tb1_TCD"
        SQLcmd &= ",tb1.HCD As tb1_HCD"
        SQLcmd &= ",tb1.NENDO As tb1_NENDO"
        SQLcmd &= ",tb1.NO As tb1_NO"
        SQLcmd &= ",tb1.CD As tb1_CD"
        SQLcmd &= ",tb1.事業名 As tb1_事業名"
        SQLcmd &= ",tb1.一般被保険者数 As tb1_一般被保険者数"

        SQLcmd &= ",tb1.地単被保険者数01 As tb1_地単被保険者数01"
        SQLcmd &= ",tb1.地単被保険者数02 As tb1_地単被保険者数02"
        SQLcmd &= ",tb1.地単被保険者数03 As tb1_地単被保険者数03"
        SQLcmd &= ",tb1.地単被保険者数04 As tb1_地単被保険者数04"
        SQLcmd &= ",tb1.地単被保険者数05 As tb1_地単被保険者数05"
        SQLcmd &= ",tb1.地単被保険者数06 As tb1_地単被保険者数06"
        SQLcmd &= ",tb1.地単被保険者数07 As tb1_地単被保険者数07"
        SQLcmd &= ",tb1.地単被保険者数08 As tb1_地単被保険者数08"
        SQLcmd &= ",tb1.地単被保険者数09 As tb1_地単被保険者数09"
        SQLcmd &= ",tb1.地単被保険者数10 As tb1_地単被保険者数10"

        SQLcmd &= ",tb1.地単給付割合 As tb1_地単給付割合"

        SQLcmd &= ",tb1.変更申請_大CD As tb1_変更申請_大CD"
        SQLcmd &= ",tb1.変更申請_中CD As tb1_変更申請_中CD"
        SQLcmd &= ",tb1.変更申請_小CD01 As tb1_変更申請_小CD01"
        SQLcmd &= ",tb1.変更申請_小CD02 As tb1_変更申請_小CD02"
        SQLcmd &= ",tb1.変更申請_小CD03 As tb1_変更申請_小CD03"
        SQLcmd &= ",tb1.変更申請_小CD04 As tb1_変更申請_小CD04"
        SQLcmd &= ",tb1.変更申請_小CD05 As tb1_変更申請_小CD05"
        SQLcmd &= ",tb1.変更申請_小CD06 As tb1_変更申請_小CD06"
        SQLcmd &= ",tb1.変更申請_小CD07 As tb1_変更申請_小CD07"
        SQLcmd &= ",tb1.変更申請_小CD08 As tb1_変更申請_小CD08"
        SQLcmd &= ",tb1.変更申請_小CD09 As tb1_変更申請_小CD09"
        SQLcmd &= ",tb1.変更申請_小CD10 As tb1_変更申請_小CD10"
        SQLcmd &= ",tb1.実績報告_大CD As tb1_実績報告_大CD"
        SQLcmd &= ",tb1.実績報告_中CD As tb1_実績報告_中CD"
        SQLcmd &= ",tb1.実績報告_小CD01 As tb1_実績報告_小CD01"
        SQLcmd &= ",tb1.実績報告_小CD02 As tb1_実績報告_小CD02"
        SQLcmd &= ",tb1.実績報告_小CD03 As tb1_実績報告_小CD03"
        SQLcmd &= ",tb1.実績報告_小CD04 As tb1_実績報告_小CD04"
        SQLcmd &= ",tb1.実績報告_小CD05 As tb1_実績報告_小CD05"
        SQLcmd &= ",tb1.実績報告_小CD06 As tb1_実績報告_小CD06"
        SQLcmd &= ",tb1.実績報告_小CD07 As tb1_実績報告_小CD07"
        SQLcmd &= ",tb1.実績報告_小CD08 As tb1_実績報告_小CD08"
        SQLcmd &= ",tb1.実績報告_小CD09 As tb1_実績報告_小CD09"
        SQLcmd &= ",tb1.実績報告_小CD10 As tb1_実績報告_小CD10"
        SQLcmd &= ",tb1.現物償還区分 As tb1_現物償還区分"
        SQLcmd &= ",tb1.該当１号２号区分 As tb1_該当１号２号区分"

        SQLcmd &= ",tb1.給付割合01 As tb1_給付割合01"
        SQLcmd &= ",tb1.給付割合02 As tb1_給付割合02"
        SQLcmd &= ",tb1.給付割合03 As tb1_給付割合03"
        SQLcmd &= ",tb1.給付割合04 As tb1_給付割合04"
        SQLcmd &= ",tb1.給付割合05 As tb1_給付割合05"
        SQLcmd &= ",tb1.給付割合06 As tb1_給付割合06"
        SQLcmd &= ",tb1.給付割合07 As tb1_給付割合07"
        SQLcmd &= ",tb1.給付割合08 As tb1_給付割合08"
        SQLcmd &= ",tb1.給付割合09 As tb1_給付割合09"
        SQLcmd &= ",tb1.給付割合10 As tb1_給付割合10"
        SQLcmd &= " from 地単事業設定 As tb1 "
        ' The year is embedded as a quoted literal with single quotes doubled; HCD is an Integer
        ' and is concatenated unquoted. Rows come back sorted so the file order is stable across
        ' runs.
        SQLcmd &= "  where tb1.NENDO='" & Replace(g年度, "'", "''") & "' AND tb1.HCD=" & gHCD
        SQLcmd &= " ORDER BY TCD,HCD,NENDO,NO"

        ' The result stays False unless the Try block reaches its end; any failure surfaces as an
        ' exception, not as a False return.
        AMST030OT = False

        Dim enc As System.Text.Encoding = System.Text.Encoding.GetEncoding(932)
        ' Passing False overwrites an existing file. This runs before Try, so if the path cannot
        ' be opened the exception escapes unwrapped and the Finally cleanup does not run.
        Dim FILE_STREAM As New System.IO.StreamWriter(pPATH, False, enc)
        FILE_OPEN = True
        Dim DR1 As System.Data.Odbc.OdbcDataReader = Nothing
        Try
            ' OUTCNT is reset first so the Finally block judges only this export's rows.
            OUTCNT = 0
            DR1 = Database.ExecuteSql2(SQLcmd, -1)
            If DR1.HasRows Then
                Do While DR1.Read()
                    WK_OUT = ""
                    WK_OUT &= "" & DR1("tb1_TCD")
                    ' HCD is zero-padded to three digits, e.g. 7 becomes "007".
                    WK_OUT &= "," & Val(DR1("tb1_HCD")).ToString("000")
                    ' NENDO must parse as a date; it is written quoted as yyyyMMdd, e.g.
                    ' "2023/04/01" becomes "20230401". A value that cannot be parsed throws and
                    ' ends the export through Catch.
                    WK_OUT &= ",""" & DateTime.Parse(CStr(DR1("tb1_NENDO"))).ToString("yyyyMMdd") & """"
                    ' NO is padded to two digits, e.g. 3 becomes "03".
                    WK_OUT &= "," & Val(DR1("tb1_NO")).ToString("00")

                    WK_OUT &= "," & DR1("tb1_CD")
                    ' A null and an empty name are treated alike, giving an empty unquoted field;
                    ' any other name is wrapped in double quotes.
                    If IsDBNull(DR1("tb1_事業名")) Then
                        WK_OUT &= ","
                    ElseIf DR1("tb1_事業名").Equals("") Then
                        WK_OUT &= ","
                    Else
                        WK_OUT &= ",""" & DR1("tb1_事業名") & """"
                    End If

                    WK_OUT &= "," & DR1("tb1_一般被保険者数")

                    ' The ten numbered columns are read by building the alias from the loop index,
                    ' so 1 reads tb1_地単被保険者数01. A null or empty count is written as 0, which keeps
                    ' the field count fixed.
                    For i As Integer = 1 To 10
                        If IsDBNull(DR1("tb1_地単被保険者数" & i.ToString("00"))) Then
                            WK_OUT &= ",0"
                        ElseIf DR1("tb1_地単被保険者数" & i.ToString("00")).Equals("") Then
                            WK_OUT &= ",0"
                        Else
                            WK_OUT &= "," & DR1("tb1_地単被保険者数" & i.ToString("00"))
                        End If
                    Next

                    ' The ratio always gets three integer and three decimal digits, e.g. 0.9
                    ' becomes "000.900".
                    WK_OUT &= "," & Val(DR1("tb1_地単給付割合")).ToString("000.000")

                    If IsDBNull(DR1("tb1_変更申請_大CD")) Then
                        WK_OUT &= ","
                    ElseIf DR1("tb1_変更申請_大CD").Equals("") Then
                        WK_OUT &= ","
                    Else
                        WK_OUT &= ",""" & DR1("tb1_変更申請_大CD") & """"
                    End If
                    If IsDBNull(DR1("tb1_変更申請_中CD")) Then
                        WK_OUT &= ","
                    ElseIf DR1("tb1_変更申請_中CD").Equals("") Then
                        WK_OUT &= ","
                    Else
                        WK_OUT &= ",""" & DR1("tb1_変更申請_中CD") & """"
                    End If
                    ' These ten codes follow the same rule as the name: an empty field when null
                    ' or empty, otherwise a quoted value.
                    For i As Integer = 1 To 10
                        If IsDBNull(DR1("tb1_変更申請_小CD" & i.ToString("00"))) Then
                            WK_OUT &= ","
                        ElseIf DR1("tb1_変更申請_小CD" & i.ToString("00")).Equals("") Then
                            WK_OUT &= ","
                        Else
                            WK_OUT &= ",""" & DR1("tb1_変更申請_小CD" & i.ToString("00")) & """"
                        End If
                    Next

                    If IsDBNull(DR1("tb1_実績報告_大CD")) Then
                        WK_OUT &= ","
                    ElseIf DR1("tb1_実績報告_大CD").Equals("") Then
                        WK_OUT &= ","
                    Else
                        WK_OUT &= ",""" & DR1("tb1_実績報告_大CD") & """"
                    End If
                    If IsDBNull(DR1("tb1_実績報告_中CD")) Then
                        WK_OUT &= ","
                    ElseIf DR1("tb1_実績報告_中CD").Equals("") Then
                        WK_OUT &= ","
                    Else
                        WK_OUT &= ",""" & DR1("tb1_実績報告_中CD") & """"
                    End If
                    For i As Integer = 1 To 10
                        If IsDBNull(DR1("tb1_実績報告_小CD" & i.ToString("00"))) Then
                            WK_OUT &= ","
                        ElseIf DR1("tb1_実績報告_小CD" & i.ToString("00")).Equals("") Then
                            WK_OUT &= ","
                        Else
                            WK_OUT &= ",""" & DR1("tb1_実績報告_小CD" & i.ToString("00")) & """"
                        End If
                    Next

                    WK_OUT &= "," & DR1("tb1_現物償還区分")
                    WK_OUT &= "," & DR1("tb1_該当１号２号区分")

                    ' Each benefit ratio is formatted as "00.0", e.g. 7 becomes "07.0". Null or
                    ' empty values get the same shape as a literal "00.0".
                    For i As Integer = 1 To 10
                        If IsDBNull(DR1("tb1_給付割合" & i.ToString("00"))) Then
                            WK_OUT &= ",00.0"
                        ElseIf DR1("tb1_給付割合" & i.ToString("00")).Equals("") Then
                            WK_OUT &= ",00.0"
                        Else
                            WK_OUT &= "," & Val(DR1("tb1_給付割合" & i.ToString("00"))).ToString("00.0")
                        End If
                    Next

                    ' The assembled line is passed through TrimTrailingComma before it is written.
                    FILE_STREAM.WriteLine(TrimTrailingComma(WK_OUT))

                    OUTCNT += 1
                Loop
            End If
            ' The writer is closed on the success path and FILE_OPEN is cleared, so Finally does
            ' not close it a second time.
            FILE_STREAM.Close()

            FILE_OPEN = False
            AMST030OT = True
        Catch ex As Exception
            ' The method name is prefixed to the message and the original exception is kept as the
            ' inner exception.
            Throw New Exception("AMST030OT " & ex.Message, ex)
        Finally
            ' Finally runs on success and on failure. It closes the reader, and it closes the
            ' writer only if the success path has not already done so.
            If DR1 IsNot Nothing Then DR1.Close()
            If FILE_OPEN = True Then
                FILE_STREAM.Close()
            End If
            ' An export with no rows deletes its file. If rows were written before a failure, the
            ' partial file stays and its count is still added to CheckCount.
            If OUTCNT = 0 And System.IO.File.Exists(pPATH) Then
                System.IO.File.Delete(pPATH)
            Else
                CheckCount += OUTCNT
            End If
        End Try
    End Function
    ''' <summary>
    ''' Uses the same open, read, write and cleanup sequence as AMST030OT, applied to 地単事業名. It
    ''' filters only by HCD and writes five fields per row, with no year column.
    ''' </summary>
    Public Function AMST040OT(ByVal pPATH As String, _
                              ByVal gHCD As Integer) As Boolean

        Dim SQLcmd As String = ""
        Dim WK_OUT As String = ""
        Dim FILE_OPEN As Boolean = False

        SQLcmd = "select "
        SQLcmd &= " tb1.TCD As tb1_TCD"
        SQLcmd &= ",tb1.HCD As tb1_HCD"
        SQLcmd &= ",tb1.NO As tb1_NO"
        SQLcmd &= ",tb1.CD As tb1_CD"
        SQLcmd &= ",tb1.事業名 As tb1_事業名"
        SQLcmd &= " from 地単事業名 As tb1 "
        ' HCD is an Integer concatenated directly. Rows are sorted by TCD, HCD and NO.
        SQLcmd &= "  where tb1.HCD=" & gHCD
        SQLcmd &= " ORDER BY TCD,HCD,NO"

        AMST040OT = False

        Dim enc As System.Text.Encoding = System.Text.Encoding.GetEncoding(932)
        ' The file is overwritten, not appended to. An open failure here escapes before Try, just
        ' as in AMST030OT.
        Dim FILE_STREAM As New System.IO.StreamWriter(pPATH, False, enc)
        FILE_OPEN = True
        Dim DR1 As System.Data.Odbc.OdbcDataReader = Nothing
        Try
            OUTCNT = 0
            DR1 = Database.ExecuteSql2(SQLcmd, -1)
            If DR1.HasRows Then
                Do While DR1.Read()
                    WK_OUT = ""
                    WK_OUT &= "" & DR1("tb1_TCD")
                    ' HCD is padded to three digits and NO to two, matching the AMST030OT layout
                    ' apart from the missing NENDO field.
                    WK_OUT &= "," & Val(DR1("tb1_HCD")).ToString("000")
                    WK_OUT &= "," & Val(DR1("tb1_NO")).ToString("00")

                    WK_OUT &= "," & DR1("tb1_CD")
                    ' A null or empty name gives an empty field; any other name is quoted.
                    If IsDBNull(DR1("tb1_事業名")) Then
                        WK_OUT &= ","
                    ElseIf DR1("tb1_事業名").Equals("") Then
                        WK_OUT &= ","
                    Else
                        WK_OUT &= ",""" & DR1("tb1_事業名") & """"
                    End If

                    FILE_STREAM.WriteLine(TrimTrailingComma(WK_OUT))

                    OUTCNT += 1
                Loop
            End If
            FILE_STREAM.Close()

            FILE_OPEN = False
            AMST040OT = True
        Catch ex As Exception
            Throw New Exception("AMST040OT " & ex.Message, ex)
        Finally
            ' Cleanup matches AMST030OT: a zero-row export deletes its file, otherwise the row
            ' count is added to CheckCount.
            If DR1 IsNot Nothing Then DR1.Close()
            If FILE_OPEN = True Then
                FILE_STREAM.Close()
            End If
            If OUTCNT = 0 And System.IO.File.Exists(pPATH) Then
                System.IO.File.Delete(pPATH)
            Else
                CheckCount += OUTCNT
            End If
        End Try
    End Function
#End Region
End Class
