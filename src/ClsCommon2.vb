Imports System.Data.Odbc

Public Class ClsCommon2
    ''' <summary>
    ''' ODBC data source name passed to Connect by every method here that queries the database; it
    ''' must be set before calling Refer, Refer2, GetWareki, GetWarekiR, GetSeireki or GetGengou.
    ''' </summary>
    Public DataSourceName As String = ""


    ''' <summary>
    ''' Mastar参照
    ''' </summary>
    ''' <param name="pTable">Table名</param>
    ''' <param name="pItem">項目</param>
    ''' <param name="pCond">Where条件</param>
    Public Function Refer(ByVal pTable As String, ByVal pItem As String, Optional pCond As String = "") As String
        Dim wValue As String = ""
        Dim sts As Boolean = False
        Dim myReader As OdbcDataReader = Nothing
        Dim cnDB As New OdbcDatabase2
        Dim wstrSQL As String = ""
        Dim dt As New DataTable

        Dim wtyp As String
        Dim wNum As Boolean = False     '項目型
        ' Any arithmetic sign in pItem marks it as an expression, e.g. "QTY*PRICE". It becomes
        ' "QTY*PRICE as item" so the reader can find the result by the alias, the schema lookup is
        ' skipped, and an empty or NULL result gives "0". A hyphen inside a plain column name also
        ' takes this path.
        If pItem.IndexOf("+") >= 0 Or pItem.IndexOf("-") >= 0 Or pItem.IndexOf("*") >= 0 Or pItem.IndexOf("/") >= 0 Then
            sts = True
            wNum = True
            pItem = pItem & " as item"
        End If

        ' pTable, pItem and pCond go into the SQL text exactly as given, so pCond must already be
        ' a valid WHERE expression with its own quoting.
        wstrSQL = "SELECT " & pItem & " FROM " & pTable
        If pCond <> "" Then
            wstrSQL = wstrSQL & " Where " & pCond
        End If
        wstrSQL = wstrSQL & ";"

        Try
            cnDB.Connect(DataSourceName)

            If sts = False Then
                ' Schema rows are used only to decide whether a missing or NULL value is returned
                ' as "0" (numeric) or "" (text).
                dt = cnDB.GetSchema(pTable.ToLower)
                ' カラムの属性を取得
                For wc As Integer = 0 To dt.Rows.Count - 1
                    ' The match is exact against the lowercased item. If no column matches, wNum
                    ' stays False, so an empty result returns "".
                    If dt.Rows(wc)("COLUMN_NAME").ToString = pItem.ToLower Then
                        wtyp = dt.Rows(wc)("TYPE_NAME")
                        ' "char" also matches "varchar", and "date"/"time" also match "datetime"
                        ' and "timestamp". Any type name containing none of these substrings is
                        ' treated as numeric.
                        If wtyp.IndexOf("varchar", StringComparison.OrdinalIgnoreCase) >= 0 Or
                            wtyp.IndexOf("char", StringComparison.OrdinalIgnoreCase) >= 0 Or
                            wtyp.IndexOf("date", StringComparison.OrdinalIgnoreCase) >= 0 Or
                            wtyp.IndexOf("time", StringComparison.OrdinalIgnoreCase) >= 0 Or
                            wtyp.IndexOf("timestamp", StringComparison.OrdinalIgnoreCase) >= 0 Then
                            wNum = False
                        Else
                            wNum = True
                        End If
                        Exit For
                    End If
                Next
            End If

            myReader = cnDB.ExecuteSql2(wstrSQL, -1)
            ' Only the first returned row is read; any further matching rows are ignored.
            If myReader.HasRows Then
                myReader.Read()
                If sts Then
                    wValue = GetValue(myReader, "item", wNum)
                Else
                    wValue = GetValue(myReader, pItem, wNum)
                End If
            Else
                If wNum Then
                    wValue = "0"
                Else
                    wValue = ""
                End If
            End If

        Catch ex As Exception
            ' The message is prefixed with the method name, and the original exception is kept as
            ' the inner exception. Finally still disconnects and disposes the reader.
            Throw New Exception("Refer " & ex.Message, ex)
        Finally
            cnDB.Disconnect()
            If myReader IsNot Nothing Then myReader.Dispose()
        End Try

        Return wValue
    End Function

    ''' <summary>
    ''' データ取得処理
    ''' </summary>
    Public Function GetValue(ByVal myReader As OdbcDataReader, ByVal strName As String, ByVal pNum As Boolean) As String
        Dim wValue As String = ""
        Dim wOrdinal As Integer = 0

        ' GetOrdinal looks the column up by name, so strName must be the plain column name or the
        ' "item" alias set by Refer.
        wOrdinal = myReader.GetOrdinal(strName)

        ' NULL maps to "0" for numeric columns and "" otherwise, matching Refer's no-row defaults.
        ' Non-NULL values use the provider's ToString formatting.
        If myReader.IsDBNull(wOrdinal) Then
            If pNum Then
                wValue = "0"
            Else
                wValue = ""
            End If
        Else
            wValue = myReader.GetValue(wOrdinal).ToString()
        End If
        Return wValue
    End Function
    ''' <summary>
    ''' Mastar参照
    ''' </summary>
    ''' <param name="pTable">Table名</param>
    ''' <param name="pItem">項目</param>
    ''' <param name="pCond">Where条件</param>
    Public Function Refer2(ByVal pTable As String, ByVal pItem As String, Optional pCond As String = "") As Decimal
        Dim wValue As Decimal = 0
        Dim myReader As OdbcDataReader = Nothing
        Dim cnDB As New OdbcDatabase2
        Dim wstrSQL As String = ""

        ' The alias is added the same way as in Refer, but Refer2 reads the first column by
        ' position, so the alias does not affect the result.
        If pItem.IndexOf("+") >= 0 Or pItem.IndexOf("-") >= 0 Or pItem.IndexOf("*") >= 0 Or pItem.IndexOf("/") >= 0 Then
            pItem = pItem & " as item"
        End If

        wstrSQL = "SELECT " & pItem & " FROM " & pTable
        If pCond <> "" Then
            wstrSQL = wstrSQL & " Where " & pCond
        End If
        wstrSQL = wstrSQL & ";"

        Try
            cnDB.Connect(DataSourceName)

            myReader = cnDB.ExecuteSql2(wstrSQL, -1)
            If myReader.HasRows Then
                myReader.Read()
                ' NULLであれば０にする
                If Not IsDBNull(myReader.Item(0)) Then
                    ' The first column is implicitly converted to Decimal. A value that cannot
                    ' convert throws and is rethrown with the "Refer2" prefix. No rows or NULL
                    ' leaves 0.
                    wValue = myReader.Item(0)
                End If
            End If

        Catch ex As Exception
            Throw New Exception("Refer2 " & ex.Message, ex)
        Finally
            cnDB.Disconnect()
            If myReader IsNot Nothing Then myReader.Dispose()
        End Try

        Return wValue
    End Function

    Public Function GetWareki(ByVal pDate As String) As String
        Dim wValue As String = ""
        Dim wNen As String
        Dim myReader As OdbcDataReader = Nothing
        Dim cnDB As New OdbcDatabase2
        Dim wstrSQL As String = ""

        ' Finds the GENGO row whose SDATE..EDATE range contains pDate. The comparison is on
        ' strings, so pDate must use the same format as those columns. Single quotes are doubled
        ' before insertion.
        wstrSQL = "SELECT * FROM GENGO Where SDATE <= '" & Replace(pDate, "'", "''") & "' AND EDATE >= '" & Replace(pDate, "'", "''") & "';"

        Try
            cnDB.Connect(DataSourceName)

            myReader = cnDB.ExecuteSql2(wstrSQL, -1)
            If myReader.HasRows Then
                myReader.Read()
                Dim wGengo As String = myReader.Item("GENGO")

                wNen = myReader.Item("SDATE")
                wNen = wNen.Substring(0, 4)
                ' Era year = calendar year − start year of the era + 1. For example, SDATE
                ' "19890108" and pDate "20001231" give 2000 − 1989 + 1 = 12, returned as the era
                ' name, a space, then "12". The integer is implicitly converted back to a string.
                wNen = (Integer.Parse(pDate.Substring(0, 4)) - Integer.Parse(wNen) + 1)
                wValue = wGengo + " " + wNen
            End If

        Catch ex As Exception
            Throw New Exception("GetWareki " & ex.Message, ex)
        Finally
            cnDB.Disconnect()
            If myReader IsNot Nothing Then myReader.Dispose()
        End Try

        Return wValue
    End Function

    Public Function GetWarekiR(ByVal pDate As String, Optional ByVal pShort As Boolean = False) As String
        Dim wValue As String = ""
        Dim wNen As String
        Dim myReader As OdbcDataReader = Nothing
        Dim cnDB As New OdbcDatabase2
        Dim wstrSQL As String = ""

        ' Slashes and hyphens are removed first, so "2019/01/01" and "2019-01-01" both compare as
        ' "20190101" against GENGO.
        pDate = pDate.Replace("/", "").Replace("-", "")
        ' This exact date returns a fixed result without a query. With pShort it becomes "R 1".
        If pDate = "20190101" Then
            wValue = "令和 1"
            If pShort Then
                wValue = wValue.Replace("平成", "H").Replace("令和", "R")
            End If
        Else
            wstrSQL = "SELECT * FROM GENGO Where SDATE <= '" & pDate.Replace("'", "''") & "' AND EDATE >= '" & pDate.Replace("'", "''") & "';"

            Try
                cnDB.Connect(DataSourceName)

                myReader = cnDB.ExecuteSql2(wstrSQL, -1)
                If myReader.HasRows Then
                    myReader.Read()
                    Dim wGengo As String = myReader.Item("GENGO")

                    wNen = myReader.Item("SDATE")
                    wNen = wNen.Substring(0, 4)
                    wNen = (Integer.Parse(pDate.Substring(0, 4)) - Integer.Parse(wNen) + 1)
                    ' This class's Right pads the year to two characters: 5 gives " 5" and 12
                    ' gives "12". No matching row returns "".
                    wValue = wGengo + Right(" " + wNen, 2)
                    If pShort Then
                        ' pShort replaces the two era names with single-letter abbreviations; any
                        ' other era name is left unchanged.
                        wValue = wValue.Replace("平成", "H").Replace("令和", "R")
                    End If
                End If

            Catch ex As Exception
                Throw New Exception("GetWarekiR " & ex.Message, ex)
            Finally
                cnDB.Disconnect()
                If myReader IsNot Nothing Then myReader.Dispose()
            End Try
        End If

        Return wValue
    End Function

    Public Function GetSeireki(ByVal pDate As String) As String
        Dim wValue As String = ""
        Dim wSeiki As String
        Dim myReader As OdbcDataReader = Nothing
        Dim cnDB As New OdbcDatabase2
        Dim wstrSQL As String = ""

        wstrSQL = "SELECT * FROM GENGO2 Where SDATE <= '" & Replace(pDate, "'", "''") & "' AND EDATE >= '" & Replace(pDate, "'", "''") & "';"

        Try
            cnDB.Connect(DataSourceName)

            myReader = cnDB.ExecuteSql2(wstrSQL, -1)
            If myReader.HasRows Then
                myReader.Read()

                ' ADDNEN from the matching GENGO2 row is added to the first two characters of
                ' pDate, and the rest of pDate is appended. For example, pDate "010501" with
                ' ADDNEN 2018 gives 1 + 2018 = 2019, returned as "20190501".
                wSeiki = myReader.Item("ADDNEN")
                wSeiki = (Integer.Parse(pDate.Substring(0, 2)) + Integer.Parse(wSeiki))
                wValue = wSeiki + pDate.Substring(2)
            End If

        Catch ex As Exception
            Throw New Exception("GetSeireki " & ex.Message, ex)
        Finally
            cnDB.Disconnect()
            If myReader IsNot Nothing Then myReader.Dispose()
        End Try

        Return wValue
    End Function

    Public Function GetGengou(ByVal pDate As String) As String
        Dim wValue As String = ""
        Dim myReader As OdbcDataReader = Nothing
        Dim cnDB As New OdbcDatabase2
        Dim wstrSQL As String = ""

        ' Uses the same date-range lookup as GetWareki, but returns only the era name, or "" when
        ' no range contains pDate.
        wstrSQL = "SELECT * FROM GENGO Where SDATE <= '" & Replace(pDate, "'", "''") & "' AND EDATE >= '" & Replace(pDate, "'", "''") & "';"

        Try
            cnDB.Connect(DataSourceName)

            myReader = cnDB.ExecuteSql2(wstrSQL, -1)
            If myReader.HasRows Then
                myReader.Read()
                wValue = myReader.Item("GENGO")
            End If

        Catch ex As Exception
            Throw New Exception("GetGengou " & ex.Message, ex)
        Finally
            cnDB.Disconnect()
            If myReader IsNot Nothing Then myReader.Dispose()
        End Try

        Return wValue
    End Function

    Public Function LogFileOpen(ByVal FilePath As String, ByRef StrWrt As System.IO.StreamWriter) As Boolean
        Dim Cnt As Integer = 0

        ' Tries up to 10 times, 100 ms apart (about one second in total), to open the file for
        ' appending. StrWrt is set only on success, and the caller must close it.
        Do While Cnt < 10
            Try
                StrWrt = New System.IO.StreamWriter(FilePath, True, System.Text.Encoding.Default)
                Return True
            Catch ex As Exception
                System.Threading.Thread.Sleep(100)
                Cnt += 1
            End Try
        Loop

        Return False
    End Function

    Public Function LogWrite(ByVal pMess As String) As Boolean
        Dim wLogPath As String = System.Configuration.ConfigurationManager.AppSettings("LogPath")
        Dim wNow As DateTime
        Dim FName As String
        Dim strLine As String = ""
        Dim sw As System.IO.StreamWriter = Nothing

        ' A missing LogPath setting comes back as Nothing, which equals "" in VB comparison. In
        ' that case logging is skipped.
        If wLogPath = "" Then Return True
        wLogPath = wLogPath & "/"
        wNow = DateTime.Now
        ' One log file per day, named from the date, e.g. KL-20240102.log. Each line is prefixed
        ' with a seconds-resolution timestamp.
        FName = "\KL-" & wNow.ToString("yyyyMMdd") & ".log"

        strLine = wNow.ToString("yyyy/MM/dd HH:mm:ss") & " " & pMess

        ' Failing to open the file, or failing to write to it, is silently ignored. LogWrite
        ' returns True on every path.
        If LogFileOpen(wLogPath & FName, sw) = False Then Return True

        Try

            sw.WriteLine(strLine)

        Catch ex As Exception

        Finally
            sw.Close()
        End Try

        Return True
    End Function

    Public Function TaskWrite(ByVal pResult As String, ByVal pFile As String) As Boolean
        Dim blnflg As Boolean = False
        Dim swT As System.IO.StreamWriter = Nothing

        Try
            ' Append is False, so any existing file is overwritten. Text is written in Shift_JIS,
            ' the same encoding TaskRead uses.
            swT = New System.IO.StreamWriter(pFile, False, System.Text.Encoding.GetEncoding("shift_jis"))

            swT.Write(pResult)

            blnflg = True
        Catch ex As Exception
            ' The failure is recorded through LogWrite, and the method returns False.
            Call LogWrite("TaskWrite " & pFile & ":" & ex.Message)
        Finally
            If swT IsNot Nothing Then
                swT.Close()
            End If
        End Try

        Return blnflg
    End Function

    Public Function TaskRead(ByVal pFile As String) As String
        Dim blnflg As Boolean = False
        Dim strLine As String = ""
        Dim srT As System.IO.StreamReader = Nothing

        Try
            srT = New System.IO.StreamReader(pFile, System.Text.Encoding.GetEncoding("shift_jis"))
            ' blnflg is True only while the reader is open, so Finally closes it only if an
            ' exception occurred between opening and the explicit Close.
            blnflg = True
            ' Only the first line is returned. An empty file gives Nothing from ReadLine.
            strLine = srT.ReadLine()
            srT.Close()
            blnflg = False

            ' The file is deleted after reading, so each file is consumed once. A second call then
            ' finds no file and returns "".
            System.IO.File.Delete(pFile)
        Catch fileEx As System.IO.FileNotFoundException
            strLine = ""
        Catch ex As Exception
            ' Other failures, including a failed delete, are returned as text starting with "9,"
            ' followed by the message, instead of being thrown.
            strLine = "9," & ex.Message
        Finally
            If blnflg Then
                srT.Close()
            End If
        End Try

        Return strLine
    End Function

    Public Function Num(ByVal pData As String) As Decimal
        Dim wValue As Decimal = 0
        ' Full-width characters are narrowed first, so "１２３" parses as 123. Anything IsNumeric
        ' rejects returns 0.
        pData = StrConv(pData, VbStrConv.Narrow, 0)
        If IsNumeric(pData) Then
            wValue = Decimal.Parse(pData)
        End If
        Return wValue
    End Function

    ''' <summary>
    ''' Inside this class these helpers take precedence over the VB library functions of the same
    ''' names (GetWarekiR's Right call uses this one). A length longer than the string returns the
    ''' whole string.
    ''' </summary>
    Public Function Left(ByVal stTarget As String, ByVal iLength As Integer) As String

        If iLength <= stTarget.Length Then
            Return stTarget.Substring(0, iLength)
        Else
            Return stTarget
        End If

    End Function

    Public Function Mid(ByVal stTarget As String, ByVal iStart As Integer) As String

        ' iStart is 1-based, like VB Mid: Mid("ABCDE", 2) gives "BCD E" without the space, i.e.
        ' "BCDE". A start past the end gives "".
        If iStart <= stTarget.Length Then
            Return stTarget.Substring(iStart - 1)
        Else
            Return String.Empty
        End If

    End Function

    Public Function Mid(ByVal stTarget As String, ByVal iStart As Integer, ByVal iLength As Integer) As String

        If iStart <= stTarget.Length Then
            ' A length running past the end is clipped: Mid("ABCDE", 4, 5) gives "DE", while
            ' Mid("ABCDE", 2, 3) gives "BCD".
            If (iStart + iLength - 1) <= stTarget.Length Then
                Return stTarget.Substring(iStart - 1, iLength)
            Else
                Return stTarget.Substring(iStart - 1)
            End If
        Else
            Return String.Empty
        End If

    End Function

    Public Function Right(ByVal stTarget As String, ByVal iLength As Integer) As String

        ' Right("ABCDE", 2) gives "DE". A length at or beyond the string length returns the whole
        ' string.
        If iLength <= stTarget.Length Then
            Return stTarget.Substring(stTarget.Length - iLength)
        Else
            Return stTarget
        End If

    End Function

    ''' <summary>
    ''' A plain value-type bundle of parameter fields. Nothing in this class reads or writes it.
    ''' </summary>
    Public Structure Param_Struct
        Public guserid As String
        Public PrefectureCode As Integer
        Public InsurerNumber As Integer
        Public YearMonth As Date
        Public FiscalYear As Date
        Public Division As Integer
        Public KlParameter As String
        Public gmenu As String
        Public gmenu1 As String
        Public gmenu2 As String
        Public gmenu3 As String
        Public gken As String
        Public ggap As String
        Public gopt1 As String
        Public Category1 As Integer
        Public Category2 As Integer
        Public Category3 As Integer
        Public SubCategory1 As String
        Public SubCategory2 As String
        Public SubCategory3 As String
        Public Code1 As Integer
        Public Code2 As Integer
        Public Code3 As Integer
        Public Code4 As Integer
        Public Code5 As Integer

    End Structure

End Class
