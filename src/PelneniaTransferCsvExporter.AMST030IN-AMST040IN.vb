Imports System.Runtime.InteropServices
Imports System.Data.Odbc
Imports System.Text

Partial Public Class PelneniaTransferCsvExporter

    ''' <summary>
    ''' Reads a code page 932 CSV and upserts each record into 地単事業設定. It first tries an UPDATE
    ''' keyed on the first four fields, and runs an INSERT only when that UPDATE reports no row
    ''' changed. Field positions 0 to 53 follow the same order as the lines AMST030OT writes, so a
    ''' file it exports can be read back here. A missing file returns False with no exception. Any
    ''' other failure is rethrown, and records already written stay in the table.
    ''' </summary>
    Public Function AMST030IN(ByVal gFILE As String) As Boolean
        Dim WW As String
        Dim CNT As Integer
        Dim ioFile As String()
        Dim bufCOL As String()
        AMST030IN = False
        Dim textFieldParser As FileIO.TextFieldParser = Nothing
        Try
            ' A missing file leaves CheckCount untouched and returns False rather than throwing.
            If System.IO.File.Exists(gFILE) = False Then
                AMST030IN = False
                Exit Function
            End If
            ' CNT starts at -1 and rises once per record, so a file of 3 records adds 2 to
            ' CheckCount and returns True. A file with no records leaves CNT at -1 and returns
            ' False.
            CNT = -1

            'データ処理
            textFieldParser =
                New Microsoft.VisualBasic.FileIO.TextFieldParser(gFILE, System.Text.Encoding.GetEncoding(932))
            WW = ""

            '区切り文字の指定
            textFieldParser.TextFieldType = FileIO.FieldType.Delimited
            ' With Delimited and a comma, TextFieldParser splits each line and, by default, keeps
            ' a double-quoted field together even when it contains commas.
            textFieldParser.SetDelimiters(",")
            '全てのデータを読み込む
            Do While textFieldParser.EndOfData = False
                ioFile = textFieldParser.ReadFields()
                bufCOL = Nothing
                ' ReDim makes indexes 0 to 500, and the loop below fills 0 to 499. Every index
                ' read later (up to 53) then holds a string even when the line has fewer fields,
                ' for example when trailing empty fields are left off. Index 500 stays Nothing.
                ReDim bufCOL(500)

                For ff As Integer = 0 To 499
                    If ff <= ioFile.Length - 1 Then
                        ' Commas, single quotes and semicolons are removed from every field before
                        ' any SQL is built. Single quotes are dropped, not doubled, so A'B is
                        ' stored as AB.
                        bufCOL(ff) =
                            ioFile(ff).Replace(",", "").Replace("'", "").Replace(";", "")
                    Else
                        bufCOL(ff) = ""
                    End If
                Next
                ' The counter rises before any SQL runs, so a record that then throws is counted
                ' in CNT but never reaches CheckCount, because the exception skips the addition.
                CNT += 1

                '更新
                WW = ""
                WW &= "UPDATE 地単事業設定 SET "
                ' Val reads the leading number and gives 0 for empty or non-numeric text, so "
                ' 12x" gives 12 and "" gives 0. The result is appended unquoted.
                WW &= " CD               = " & Val(bufCOL(4).TrimEnd.Replace("""", ""))
                WW &= ",事業名           = '" & bufCOL(5).TrimEnd.Replace("""", "") & "'"
                ' These columns go through ToSqlNumber rather than Val, and the same choice is
                ' repeated in the INSERT below. A change to one column's conversion must be made
                ' in both statements.
                WW &= ",一般被保険者数   = " & ToSqlNumber(bufCOL(6).TrimEnd.Replace("""", ""))
                WW &= ",地単被保険者数01 = " & Val(bufCOL(7).TrimEnd.Replace("""", ""))
                WW &= ",地単被保険者数02 = " & Val(bufCOL(8).TrimEnd.Replace("""", ""))
                WW &= ",地単被保険者数03 = " & Val(bufCOL(9).TrimEnd.Replace("""", ""))
                WW &= ",地単被保険者数04 = " & Val(bufCOL(10).TrimEnd.Replace("""", ""))
                WW &= ",地単被保険者数05 = " & Val(bufCOL(11).TrimEnd.Replace("""", ""))
                WW &= ",地単被保険者数06 = " & Val(bufCOL(12).TrimEnd.Replace("""", ""))
                WW &= ",地単被保険者数07 = " & Val(bufCOL(13).TrimEnd.Replace("""", ""))
                WW &= ",地単被保険者数08 = " & Val(bufCOL(14).TrimEnd.Replace("""", ""))
                WW &= ",地単被保険者数09 = " & Val(bufCOL(15).TrimEnd.Replace("""", ""))
                WW &= ",地単被保険者数10 = " & Val(bufCOL(16).TrimEnd.Replace("""", ""))
                WW &= ",地単給付割合 = " & ToSqlNumber(bufCOL(17).TrimEnd.Replace("""", ""))
                ' Code columns are appended inside single quotes as text, so an empty field is
                ' stored as an empty string rather than null.
                WW &= ",変更申請_大CD= '" & bufCOL(18).TrimEnd.Replace("""", "") & "'"
                WW &= ",変更申請_中CD = '" & bufCOL(19).TrimEnd.Replace("""", "") & "'"
                WW &= ",変更申請_小CD01 = '" & bufCOL(20).TrimEnd.Replace("""", "") & "'"
                WW &= ",変更申請_小CD02 = '" & bufCOL(21).TrimEnd.Replace("""", "") & "'"
                WW &= ",変更申請_小CD03 = '" & bufCOL(22).TrimEnd.Replace("""", "") & "'"
                WW &= ",変更申請_小CD04 = '" & bufCOL(23).TrimEnd.Replace("""", "") & "'"
                WW &= ",変更申請_小CD05 = '" & bufCOL(24).TrimEnd.Replace("""", "") & "'"
                WW &= ",変更申請_小CD06 = '" & bufCOL(25).TrimEnd.Replace("""", "") & "'"
                WW &= ",変更申請_小CD07 = '" & bufCOL(26).TrimEnd.Replace("""", "") & "'"
                WW &= ",変更申請_小CD08 = '" & bufCOL(27).TrimEnd.Replace("""", "") & "'"
                WW &= ",変更申請_小CD09 = '" & bufCOL(28).TrimEnd.Replace("""", "") & "'"
                WW &= ",変更申請_小CD10 = '" & bufCOL(29).TrimEnd.Replace("""", "") & "'"
                WW &= ",実績報告_大CD = '" & bufCOL(30).TrimEnd.Replace("""", "") & "'"
                WW &= ",実績報告_中CD = '" & bufCOL(31).TrimEnd.Replace("""", "") & "'"
                WW &= ",実績報告_小CD01 = '" & bufCOL(32).TrimEnd.Replace("""", "") & "'"
                WW &= ",実績報告_小CD02 = '" & bufCOL(33).TrimEnd.Replace("""", "") & "'"
                WW &= ",実績報告_小CD03 = '" & bufCOL(34).TrimEnd.Replace("""", "") & "'"
                WW &= ",実績報告_小CD04 = '" & bufCOL(35).TrimEnd.Replace("""", "") & "'"
                WW &= ",実績報告_小CD05 = '" & bufCOL(36).TrimEnd.Replace("""", "") & "'"
                WW &= ",実績報告_小CD06 = '" & bufCOL(37).TrimEnd.Replace("""", "") & "'"
                WW &= ",実績報告_小CD07 = '" & bufCOL(38).TrimEnd.Replace("""", "") & "'"
                WW &= ",実績報告_小CD08 = '" & bufCOL(39).TrimEnd.Replace("""", "") & "'"
                WW &= ",実績報告_小CD09 = '" & bufCOL(40).TrimEnd.Replace("""", "") & "'"
                WW &= ",実績報告_小CD10 = '" & bufCOL(41).TrimEnd.Replace("""", "") & "'"
                ' Fields 42 to 53 are numeric and go through Val, so any missing trailing field
                ' becomes 0 in both the UPDATE and the INSERT.
                WW &= ",現物償還区分 = " & Val(bufCOL(42).TrimEnd.Replace("""", ""))
                WW &= ",該当１号２号区分 = " & Val(bufCOL(43).TrimEnd.Replace("""", ""))
                WW &= ",給付割合01 = " & Val(bufCOL(44).TrimEnd.Replace("""", ""))
                WW &= ",給付割合02 = " & Val(bufCOL(45).TrimEnd.Replace("""", ""))
                WW &= ",給付割合03 = " & Val(bufCOL(46).TrimEnd.Replace("""", ""))
                WW &= ",給付割合04 = " & Val(bufCOL(47).TrimEnd.Replace("""", ""))
                WW &= ",給付割合05 = " & Val(bufCOL(48).TrimEnd.Replace("""", ""))
                WW &= ",給付割合06 = " & Val(bufCOL(49).TrimEnd.Replace("""", ""))
                WW &= ",給付割合07 = " & Val(bufCOL(50).TrimEnd.Replace("""", ""))
                WW &= ",給付割合08 = " & Val(bufCOL(51).TrimEnd.Replace("""", ""))
                WW &= ",給付割合09 = " & Val(bufCOL(52).TrimEnd.Replace("""", ""))
                WW &= ",給付割合10 = " & Val(bufCOL(53).TrimEnd.Replace("""", ""))
                ' The key is TCD, HCD, NENDO and NO from fields 0 to 3. The INSERT uses the same
                ' four values, so a record either updates the row with that key or adds one.
                WW &= " WHERE TCD   = " & ToSqlNumber(bufCOL(0).TrimEnd.Replace("""", ""))
                WW &= "   AND HCD   = " & ToSqlNumber(bufCOL(1).TrimEnd.Replace("""", ""))
                ' Field 2 must hold at least eight characters. It is cut into 4, 2 and 2
                ' characters joined by slashes, so 12345678 becomes '1234/56/78'. Shorter text
                ' throws from Substring and ends the import at that record.
                bufCOL(2) = bufCOL(2).TrimEnd.Replace("""", "")
                WW &= "   AND NENDO = '" & bufCOL(2).Substring(0, 4) _
                    & "/" & bufCOL(2).Substring(4, 2) & "/" & bufCOL(2).Substring(6, 2) & "'"
                WW &= "   AND NO    = " & ToSqlNumber(bufCOL(3).TrimEnd.Replace("""", ""))

                ' A result of zero or less from ExecuteSql5 is treated as no row matched. The
                ' INSERT column list and value list below must stay in the same order, one value
                ' per column.
                If Database.ExecuteSql5(WW, -1) <= 0 Then
                    '追加
                    WW = ""
                    WW &= "INSERT INTO 地単事業設定( "
                    WW &= " TCD"                    'TC-CODE
                    WW &= ",HCD"
                    WW &= ",NENDO"                  '年度
                    WW &= ",NO"
                    WW &= ",CD"
                    WW &= ",事業名"
                    WW &= ",一般被保険者数"
                    WW &= ",地単被保険者数01"
                    WW &= ",地単被保険者数02"
                    WW &= ",地単被保険者数03"
                    WW &= ",地単被保険者数04"
                    WW &= ",地単被保険者数05"
                    WW &= ",地単被保険者数06"
                    WW &= ",地単被保険者数07"
                    WW &= ",地単被保険者数08"
                    WW &= ",地単被保険者数09"
                    WW &= ",地単被保険者数10"
                    WW &= ",地単給付割合"
                    WW &= ",変更申請_大CD"
                    WW &= ",変更申請_中CD"
                    WW &= ",変更申請_小CD01"
                    WW &= ",変更申請_小CD02"
                    WW &= ",変更申請_小CD03"
                    WW &= ",変更申請_小CD04"
                    WW &= ",変更申請_小CD05"
                    WW &= ",変更申請_小CD06"
                    WW &= ",変更申請_小CD07"
                    WW &= ",変更申請_小CD08"
                    WW &= ",変更申請_小CD09"
                    WW &= ",変更申請_小CD10"
                    WW &= ",実績報告_大CD"
                    WW &= ",実績報告_中CD"
                    WW &= ",実績報告_小CD01"
                    WW &= ",実績報告_小CD02"
                    WW &= ",実績報告_小CD03"
                    WW &= ",実績報告_小CD04"
                    WW &= ",実績報告_小CD05"
                    WW &= ",実績報告_小CD06"
                    WW &= ",実績報告_小CD07"
                    WW &= ",実績報告_小CD08"
                    WW &= ",実績報告_小CD09"
                    WW &= ",実績報告_小CD10"
                    WW &= ",現物償還区分"
                    WW &= ",該当１号２号区分"
                    WW &= ",給付割合01"
                    WW &= ",給付割合02"
                    WW &= ",給付割合03"
                    WW &= ",給付割合04"
                    WW &= ",給付割合05"
                    WW &= ",給付割合06"
                    WW &= ",給付割合07"
                    WW &= ",給付割合08"
                    WW &= ",給付割合09"
                    WW &= ",給付割合10"
                    WW &= ") Values ("
                    ' Values come in the same order as the column list above: the four key fields
                    ' first, then fields 4 to 53.
                    WW &= " " & ToSqlNumber(bufCOL(0).TrimEnd.Replace("""", ""))
                    WW &= "," & ToSqlNumber(bufCOL(1).TrimEnd.Replace("""", ""))
                    ' Field 2 was already stripped before the UPDATE, so repeating the cleanup
                    ' here changes nothing.
                    bufCOL(2) = bufCOL(2).TrimEnd.Replace("""", "")
                    WW &= ",'" & bufCOL(2).Substring(0, 4) _
                        & "/" & bufCOL(2).Substring(4, 2) & "/" & bufCOL(2).Substring(6, 2) & "'"
                    WW &= "," & ToSqlNumber(bufCOL(3).TrimEnd.Replace("""", ""))
                    WW &= "," & Val(bufCOL(4).TrimEnd.Replace("""", "")) 'CD
                    WW &= ",'" & bufCOL(5).TrimEnd.Replace("""", "") & "'" '事業名
                    WW &= "," & ToSqlNumber(bufCOL(6).TrimEnd.Replace("""", "")) '一般被保険者数
                    WW &= "," & Val(bufCOL(7).TrimEnd.Replace("""", "")) '地単被保険者数01
                    WW &= "," & Val(bufCOL(8).TrimEnd.Replace("""", "")) '地単被保険者数02
                    WW &= "," & Val(bufCOL(9).TrimEnd.Replace("""", "")) '地単被保険者数03
                    WW &= "," & Val(bufCOL(10).TrimEnd.Replace("""", "")) '地単被保険者数04
                    WW &= "," & Val(bufCOL(11).TrimEnd.Replace("""", "")) '地単被保険者数05
                    WW &= "," & Val(bufCOL(12).TrimEnd.Replace("""", "")) '地単被保険者数06
                    WW &= "," & Val(bufCOL(13).TrimEnd.Replace("""", "")) '地単被保険者数07
                    WW &= "," & Val(bufCOL(14).TrimEnd.Replace("""", "")) '地単被保険者数08
                    WW &= "," & Val(bufCOL(15).TrimEnd.Replace("""", "")) '地単被保険者数09
                    WW &= "," & Val(bufCOL(16).TrimEnd.Replace("""", "")) '地単被保険者数10
                    WW &= "," & ToSqlNumber(bufCOL(17).TrimEnd.Replace("""", "")) '地単給付割合
                    WW &= ",'" & bufCOL(18).TrimEnd.Replace("""", "") & "'" '変更申請_大CD
                    WW &= ",'" & bufCOL(19).TrimEnd.Replace("""", "") & "'" '変更申請_中CD
                    WW &= ",'" & bufCOL(20).TrimEnd.Replace("""", "") & "'" '変更申請_小CD01
                    WW &= ",'" & bufCOL(21).TrimEnd.Replace("""", "") & "'" '変更申請_小CD02
                    WW &= ",'" & bufCOL(22).TrimEnd.Replace("""", "") & "'" '変更申請_小CD03
                    WW &= ",'" & bufCOL(23).TrimEnd.Replace("""", "") & "'" '変更申請_小CD04
                    WW &= ",'" & bufCOL(24).TrimEnd.Replace("""", "") & "'" '変更申請_小CD05
                    WW &= ",'" & bufCOL(25).TrimEnd.Replace("""", "") & "'" '変更申請_小CD06
                    WW &= ",'" & bufCOL(26).TrimEnd.Replace("""", "") & "'" '変更申請_小CD07
                    WW &= ",'" & bufCOL(27).TrimEnd.Replace("""", "") & "'" '変更申請_小CD08
                    WW &= ",'" & bufCOL(28).TrimEnd.Replace("""", "") & "'" '変更申請_小CD09
                    WW &= ",'" & bufCOL(29).TrimEnd.Replace("""", "") & "'" '変更申請_小CD10
                    WW &= ",'" & bufCOL(30).TrimEnd.Replace("""", "") & "'" '実績報告_大CD
                    WW &= ",'" & bufCOL(31).TrimEnd.Replace("""", "") & "'" '実績報告_中CD
                    WW &= ",'" & bufCOL(32).TrimEnd.Replace("""", "") & "'" '実績報告_小CD01
                    WW &= ",'" & bufCOL(33).TrimEnd.Replace("""", "") & "'" '実績報告_小CD02
                    WW &= ",'" & bufCOL(34).TrimEnd.Replace("""", "") & "'" '実績報告_小CD03
                    WW &= ",'" & bufCOL(35).TrimEnd.Replace("""", "") & "'" '実績報告_小CD04
                    WW &= ",'" & bufCOL(36).TrimEnd.Replace("""", "") & "'" '実績報告_小CD05
                    WW &= ",'" & bufCOL(37).TrimEnd.Replace("""", "") & "'" '実績報告_小CD06
                    WW &= ",'" & bufCOL(38).TrimEnd.Replace("""", "") & "'" '実績報告_小CD07
                    WW &= ",'" & bufCOL(39).TrimEnd.Replace("""", "") & "'" '実績報告_小CD08
                    WW &= ",'" & bufCOL(40).TrimEnd.Replace("""", "") & "'" '実績報告_小CD09
                    WW &= ",'" & bufCOL(41).TrimEnd.Replace("""", "") & "'" '実績報告_小CD10
                    WW &= "," & Val(bufCOL(42).TrimEnd.Replace("""", "")) '現物償還区分
                    WW &= "," & Val(bufCOL(43).TrimEnd.Replace("""", "")) '該当１号２号区分
                    WW &= "," & Val(bufCOL(44).TrimEnd.Replace("""", "")) '給付割合01
                    WW &= "," & Val(bufCOL(45).TrimEnd.Replace("""", "")) '給付割合02
                    WW &= "," & Val(bufCOL(46).TrimEnd.Replace("""", "")) '給付割合03
                    WW &= "," & Val(bufCOL(47).TrimEnd.Replace("""", "")) '給付割合04
                    WW &= "," & Val(bufCOL(48).TrimEnd.Replace("""", "")) '給付割合05
                    WW &= "," & Val(bufCOL(49).TrimEnd.Replace("""", "")) '給付割合06
                    WW &= "," & Val(bufCOL(50).TrimEnd.Replace("""", "")) '給付割合07
                    WW &= "," & Val(bufCOL(51).TrimEnd.Replace("""", "")) '給付割合08
                    WW &= "," & Val(bufCOL(52).TrimEnd.Replace("""", "")) '給付割合09
                    WW &= "," & Val(bufCOL(53).TrimEnd.Replace("""", "")) '給付割合10
                    WW &= ")"
                    ' The INSERT result is not checked, so a failure shows up only if ExecuteSql5
                    ' throws.
                    Database.ExecuteSql5(WW, -1)
                End If

            Loop
            'ファイルクローズ
            textFieldParser.Close()

            '取込件数加算
            If CNT >= 0 Then
                ' CheckCount is the same counter that AMST030OT and AMST040OT add their written
                ' row counts to, so imports and exports share one running total.
                CheckCount += CNT
                AMST030IN = True
            End If

        Catch ex As Exception
            ' Wrapping keeps the original exception as the inner one and puts the method name
            ' before its message.
            Throw New Exception("AMST030IN " & ex.Message, ex)
        Finally
            ' This closes the parser on the error path too; on success it has already been closed
            ' above and is closed again here.
            If textFieldParser IsNot Nothing Then textFieldParser.Close()
        End Try

    End Function

    ''' <summary>
    ''' Follows the same flow as AMST030IN against 地単事業名. It is keyed on TCD, HCD and NO from fields
    ''' 0 to 2, with no year, and it sets only CD from field 3 and 事業名 from field 4. These positions
    ''' match the five fields AMST040OT writes.
    ''' </summary>
    Public Function AMST040IN(ByVal gFILE As String) As Boolean
        Dim WW As String
        Dim CNT As Integer
        Dim ioFile As String()
        Dim bufCOL As String()
        AMST040IN = False
        Dim textFieldParser As FileIO.TextFieldParser = Nothing
        Try
            If System.IO.File.Exists(gFILE) = False Then
                AMST040IN = False
                Exit Function
            End If

            ' As in AMST030IN, the final CheckCount addition is one less than the number of
            ' records read, and an empty file returns False.
            CNT = -1

            'データ処理
            textFieldParser =
                New Microsoft.VisualBasic.FileIO.TextFieldParser(gFILE, System.Text.Encoding.GetEncoding(932))
            WW = ""

            '区切り文字の指定
            textFieldParser.TextFieldType = FileIO.FieldType.Delimited
            textFieldParser.SetDelimiters(",")
            '全てのデータを読み込む
            Do While textFieldParser.EndOfData = False
                ioFile = textFieldParser.ReadFields()
                bufCOL = Nothing
                ' Padding to 500 entries means a line holding only the three key fields still
                ' produces CD 0 and an empty 事業名.
                ReDim bufCOL(500)

                For ff As Integer = 0 To 499
                    If ff <= ioFile.Length - 1 Then
                        ' The same stripping applies here: single quotes, commas and semicolons
                        ' are removed, so a name written by AMST040OT with a quote or comma comes
                        ' back without it.
                        bufCOL(ff) =
                            ioFile(ff).Replace(",", "").Replace("'", "").Replace(";", "")
                    Else
                        bufCOL(ff) = ""
                    End If
                Next
                CNT += 1

                '更新
                WW = ""
                WW &= "UPDATE 地単事業名 SET "
                WW &= " CD     = " & Val(bufCOL(3).TrimEnd.Replace("""", ""))
                WW &= ",事業名 = '" & bufCOL(4).TrimEnd.Replace("""", "") & "'"
                ' There is no NENDO condition, so each TCD, HCD and NO combination holds one row
                ' regardless of year.
                WW &= " WHERE TCD   = " & ToSqlNumber(bufCOL(0).TrimEnd.Replace("""", ""))
                WW &= "   AND HCD   = " & ToSqlNumber(bufCOL(1).TrimEnd.Replace("""", ""))
                WW &= "   AND NO    = " & ToSqlNumber(bufCOL(2).TrimEnd.Replace("""", ""))
                ' A result of zero or less from ExecuteSql5 triggers the INSERT with the same key
                ' values used in the WHERE clause.
                If Database.ExecuteSql5(WW, -1) <= 0 Then
                    '追加
                    WW = ""
                    WW &= "INSERT INTO 地単事業名( "
                    WW &= " TCD"                    'TC-CODE
                    WW &= ",HCD"
                    WW &= ",NO"
                    WW &= ",CD"
                    WW &= ",事業名"
                    WW &= ") Values ("
                    WW &= " " & ToSqlNumber(bufCOL(0).TrimEnd.Replace("""", ""))
                    WW &= "," & ToSqlNumber(bufCOL(1).TrimEnd.Replace("""", ""))
                    WW &= "," & ToSqlNumber(bufCOL(2).TrimEnd.Replace("""", ""))
                    WW &= "," & Val(bufCOL(3).TrimEnd.Replace("""", "")) 'CD
                    WW &= ",'" & bufCOL(4).TrimEnd.Replace("""", "") & "'" '事業名
                    WW &= ")"
                    ' As in AMST030IN, the INSERT result is ignored.
                    Database.ExecuteSql5(WW, -1)
                End If

            Loop
            'ファイルクローズ
            textFieldParser.Close()

            '取込件数加算
            If CNT >= 0 Then
                ' The count goes into the shared CheckCount only when at least one record was
                ' read.
                CheckCount += CNT
                AMST040IN = True
            End If

        Catch ex As Exception
            ' The original exception is kept as the inner one, with the method name before its
            ' message.
            Throw New Exception("AMST040IN " & ex.Message, ex)
        Finally
            ' This closes the parser on every path. Rows already written before a failure are not
            ' rolled back here.
            If textFieldParser IsNot Nothing Then textFieldParser.Close()
        End Try

    End Function

End Class
