Imports System.Data.Odbc

Partial Public Class TanClass
    Inherits System.Web.UI.Page

    Public Function TNSJ更(gNENDO As Date, gTCD As Integer, gHCD As Integer) As Boolean
        Dim sql As String = ""
        Dim dr As OdbcDataReader = Nothing

        '地単状況F
        Try
            sql = " SELECT * FROM 地単状況F as t1"
            sql &= "  WHERE t1.NENDO =" & "'" & gNENDO & "'" & " AND t1.TCD = " & gTCD & " AND t1.HCD = " & gHCD & " AND DIV = 'N'"
            sql &= ";"

            _database.Connect("kokuho")
            dr = _database.ExecuteSql2(sql, -1)
            If dr.HasRows = True Then
                While dr.Read
                    ' 地単状況Fデータの更新
                    sql = "UPDATE 地単状況F"
                    sql &= " SET 完了F = 1"
                    sql &= "    ,ﾁｪｯｸ日付 = " & "'" & Date.Today & "'"
                    sql &= "    ,ﾁｪｯｸ時間 = " & "'" & Date.Now.ToLongTimeString & "'"
                    sql &= " WHERE NENDO =" & "'" & dr("NENDO") & "'"
                    sql &= "   AND TCD   = " & dr("TCD")
                    sql &= "   AND HCD   = " & dr("HCD")
                    sql &= "   AND DIV   =" & "'" & dr("DIV") & "'"
                    sql &= ";"
                    _database.ExecuteSql5(sql, -1)

                End While
            End If

            dr.Dispose()
        Catch ex As Exception
            ' The error is rethrown with the method name in front and the original kept as the
            ' inner exception, so callers never see a False result from this method.
            Throw New Exception("TNSJ更 " + ex.Message, ex)
        Finally
            ' Runs on both success and failure, so the shared _database is disconnected after
            ' every call, whoever opened it.
            _database.Disconnect()
            _database.Dispose()
        End Try
        ' True is returned after any completed run, including when no row matched and nothing was
        ' written.
        Return True
    End Function
    ''' <summary>
    ''' Same steps as TNSJ更, but it sets 印刷F to 1 and stamps the print pair 印刷日付 and 印刷時間 instead of
    ''' the check columns, leaving 完了F as it is.
    ''' </summary>
    Public Function TNSJ印(gNENDO As Date, gTCD As Integer, gHCD As Integer) As Boolean
        Dim sql As String = ""
        Dim dr As OdbcDataReader = Nothing

        '地単状況F
        Try
            sql = " SELECT * FROM 地単状況F as t1"
            ' gNENDO is a Date and is turned into text by VB's implicit conversion before it is
            ' quoted into the filter.
            sql &= "  WHERE t1.NENDO =" & "'" & gNENDO & "'" & " AND t1.TCD = " & gTCD & " AND t1.HCD = " & gHCD & " AND DIV = 'N'"
            sql &= ";"

            _database.Connect("kokuho")
            dr = _database.ExecuteSql2(sql, -1)
            If dr.HasRows = True Then
                While dr.Read
                    ' 地単状況Fデータのを更新
                    sql = "UPDATE 地単状況F"
                    ' Today's date and the current time go into two separate columns, each written
                    ' as quoted text.
                    sql &= " SET 印刷F = 1"
                    sql &= "    ,印刷日付 = " & "'" & Date.Today & "'"
                    sql &= "    ,印刷時間 = " & "'" & Date.Now.ToLongTimeString & "'"
                    sql &= " WHERE NENDO =" & "'" & dr("NENDO") & "'"
                    sql &= "   AND TCD   = " & dr("TCD")
                    sql &= "   AND HCD   = " & dr("HCD")
                    sql &= "   AND DIV   =" & "'" & dr("DIV") & "'"
                    sql &= ";"
                    ' Each update runs while dr is still open on the same _database connection,
                    ' one statement for each row read.
                    _database.ExecuteSql5(sql, -1)

                End While
            End If

            dr.Dispose()
        Catch ex As Exception
            Throw New Exception("TNSJ印 " + ex.Message, ex)
        Finally
            _database.Disconnect()
            _database.Dispose()
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Resets DIV 'N' rows of 地単状況F for every year from gSNENDO to gENENDO, both ends included by
    ''' BETWEEN. It clears the print and check marks set by TNSJ印 and TNSJ更 and sets 画面F and 更新F
    ''' from the matching 地単有無表 row.
    ''' </summary>
    Public Function TNSJ削(gSNENDO As Date, gENENDO As Date, gTCD As Integer, gHCD As Integer) As Boolean
        Dim sql As String = ""
        Dim dr As OdbcDataReader = Nothing
        Dim cm As New ClsCommon

        '地単状況F
        Try
            sql = " SELECT * FROM 地単状況F as t1"
            sql &= "  WHERE t1.NENDO BETWEEN " & "'" & gSNENDO & "'" & " AND " & "'" & gENENDO & "'" & " AND t1.TCD = " & gTCD & " AND t1.HCD = " & gHCD & " AND DIV = 'N'"
            sql &= ";"

            _database.Connect("kokuho")
            dr = _database.ExecuteSql2(sql, -1)
            If dr.HasRows = True Then
                While dr.Read
                    ' The lookup uses the NENDO of the row being read but the gTCD and gHCD
                    ' parameters, and it targets the DIV = 2 row of 地単有無表, whose TOTAL03 is the
                    ' flag count that TN更新 writes.
                    Dim ktcnt = Convert.ToInt32(cm.Refer2("地単有無表", "TOTAL03", "NENDO ='" & dr("NENDO") & "' AND TCD = " & gTCD & " AND HCD = " & gHCD & " AND DIV = 2", ""))
                    ' 地単状況Fデータのを更新
                    sql = "UPDATE 地単状況F"
                    ' 画面F and 更新F always take the same value. For example, a TOTAL03 of 3 gives 1
                    ' for both, and a TOTAL03 of 0 gives 0 for both.
                    sql &= " SET 画面F = "
                    If ktcnt > 0 Then
                        sql &= "1"
                    Else
                        sql &= "0"
                    End If
                    sql &= "    ,更新F = "
                    If ktcnt > 0 Then
                        sql &= "1"
                    Else
                        sql &= "0"
                    End If
                    ' The print and completion flags and all four date and time stamps are
                    ' cleared, so the row reads as neither printed nor checked until TNSJ印 or
                    ' TNSJ更 runs again.
                    sql &= "    ,印刷F = 0"
                    sql &= "    ,完了F = 0"
                    sql &= "    ,ﾁｪｯｸ日付 = Null"
                    sql &= "    ,ﾁｪｯｸ時間 = Null"
                    sql &= "    ,印刷日付 = Null"
                    sql &= "    ,印刷時間 = Null"
                    ' The key comes from the row just read rather than from the parameters, so
                    ' each year in the range updates only its own row.
                    sql &= " WHERE NENDO =" & "'" & dr("NENDO") & "'"
                    sql &= "   AND TCD   = " & dr("TCD")
                    sql &= "   AND HCD   = " & dr("HCD")
                    sql &= "   AND DIV   =" & "'" & dr("DIV") & "'"
                    sql &= ";"
                    _database.ExecuteSql5(sql, -1)

                End While
            End If

            dr.Dispose()
        Catch ex As Exception
            Throw New Exception("TNSJ削 " + ex.Message, ex)
        Finally
            _database.Disconnect()
            _database.Dispose()
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Runs the SELECT and reports whether it returns rows when pKbn is 1, and the opposite for any
    ''' other pKbn. For example, pKbn 0 with no matching rows gives True. pData is the column list
    ''' and pCond is the WHERE text, both used as given, and an empty pCond selects from the whole
    ''' table.
    ''' </summary>
    Public Function Exist(pKbn As Integer, pTable As String, pData As String, Optional pCond As String = "") As Boolean
        Exist = False
        Dim sql As String = ""

        sql = "SELECT " & pData & " FROM " & pTable
        If pCond <> "" Then
            sql = sql & " WHERE " & pCond
        End If

        sql = sql & ";"

        Dim dr As OdbcDataReader
        Try
            ' No Connect is made here, so the query runs on _database in whatever state the caller
            ' left it. TN更新 calls this method between its own Connect and Disconnect.
            dr = _database.ExecuteSql2(sql, -1)

            If dr.HasRows = True Then
                If pKbn = 1 Then
                    Exist = True
                Else
                    Exist = False
                End If
            Else
                If pKbn = 1 Then
                    Exist = False
                Else
                    Exist = True
                End If
            End If
            dr.Dispose()

        Catch ex As Exception
            Throw New Exception("Exist " + ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Same check as the other overload, but it runs on the connection passed in as Db instead of
    ''' the shared _database.
    ''' </summary>
    Public Function Exist(Db As OdbcDatabase, pKbn As Integer, pTable As String, pData As String, Optional pCond As String = "") As Boolean
        Exist = False
        Dim sql As String = ""

        sql = "SELECT " & pData & " FROM " & pTable
        If pCond <> "" Then
            sql = sql & " WHERE " & pCond
        End If

        sql = sql & ";"

        Dim dr As OdbcDataReader
        Try
            dr = Db.ExecuteSql2(sql, -1)

            If dr.HasRows = True Then
                If pKbn = 1 Then
                    Exist = True
                Else
                    Exist = False
                End If
            Else
                If pKbn = 1 Then
                    Exist = False
                Else
                    Exist = True
                End If
            End If
            dr.Dispose()

        Catch ex As Exception
            Throw New Exception("Exist " + ex.Message, ex)
        End Try
    End Function
    ''' <summary>
    ''' Parses pDate and optionally shifts it by KAZU units, returning a Date.
    ''' </summary>
    Public Function HIdukeWA(pDate As String, KAZU As String, pYM As String) As Date
        ' 和暦で日にち取得
        Dim ymd As String = pDate

        Try
            ' Nothing returned from a Date function becomes the default Date, year 1 at midnight,
            ' so callers cannot tell an empty input from that value.
            If pDate = "" Then
                ' 日にちが空白なら空白を返す
                Return Nothing
            End If

            ' Only an 8-character value is split into year, month and day with slashes, so
            ' "12345678" becomes "1234/56/78". Other lengths go to DateTime.Parse unchanged.
            If Len(pDate) = 8 Then
                ' 日にちが 8バイトならフォーマット変更
                pDate = Mid(pDate, 1, 4) & "/" & Mid(pDate, 5, 2) & "/" & Mid(pDate, 7, 2)
            End If
            ' 日にち変換
            Dim dt As DateTime = DateTime.Parse(pDate)

            ' pYM chooses the unit: "Y" for years, "M" for months and "D" for days. Any other
            ' value leaves the date unshifted. KAZU is text converted to a whole number, so "D"
            ' with "-1" moves back one day.
            If pYM = "Y" Then
                dt = dt.AddYears(KAZU)
            End If

            If pYM = "M" Then
                dt = dt.AddMonths(KAZU)
            End If

            If pYM = "D" Then
                dt = dt.AddDays(CInt(KAZU))
            End If

            ' 戻り値設定
            ymd = dt.ToString
            ' The value makes a round trip through ToString and CDate, so it is formatted and
            ' parsed again under the current culture.
            Return CDate(ymd)
        Catch ex As Exception
            Throw New Exception("HizukeWa" + ex.Message, ex)
        Finally
        End Try

    End Function
    ''' <summary>
    ''' Finds the GENGO row whose SDATE to EDATE range contains pDate and returns its name with the
    ''' year counted within that range. It opens its own db2 connection, so the state of _database
    ''' is not touched.
    ''' </summary>
    Public Function GetWareki(pDate As String) As String

        ' 日付の変換
        Dim retWareki As String = ""
        Dim wWareki As String = ""
        Dim wSeireki As String
        Dim dr As OdbcDataReader = Nothing
        Dim db2 As New OdbcDatabase
        Dim sql2 As String = ""

        ' Single quotes in pDate are doubled, and both bounds are inclusive, so a pDate equal to
        ' SDATE or EDATE still matches.
        sql2 = "Select * FROM GENGO Where SDATE <= '" & Replace(pDate, "'", "''") & "' AND EDATE >= '" & Replace(pDate, "'", "''") & "';"

        Try
            db2.Connect("kokuho")
            dr = db2.ExecuteSql2(sql2, -1)

            If dr.HasRows = True Then
                dr.Read()
                wWareki = dr("GENGO")
                wSeireki = dr("SDATE")
                wSeireki = wSeireki.Substring(0, 4)
                ' The year is the first four characters of pDate minus the first four of SDATE,
                ' plus one. A pDate in SDATE's own year gives 1, and one four years later gives 5.
                wSeireki = CStr(Integer.Parse(pDate.Substring(0, 4)) - Integer.Parse(wSeireki) + 1)
                ' The result starts with two spaces and has one space between the name and the
                ' year. With no matching row, the result stays empty.
                retWareki = "  " & wWareki & " " & wSeireki
            End If

            db2.Disconnect()

            dr.Dispose()
        Catch ex As Exception

        Finally
            ' Runs in every case, so db2 is disposed even when Connect or the query fails.
            db2.Dispose()
        End Try

        Return retWareki
    End Function

    ''' <summary>
    ''' 和暦に年月編集を行う関数
    ''' </summary>
    ''' <param name="pDate">変換する日付</param>
    Public Function GetWarekiYM(pDate As String) As String

        ' 日付の変換
        Dim retWareki As String = ""
        Dim wWareki As String = ""
        Dim wSeireki As String
        Dim dr As OdbcDataReader = Nothing
        Dim sql As String = ""

        ' Uses the same range lookup as GetWareki, with doubled quotes and inclusive bounds.
        sql = "Select * FROM GENGO Where SDATE <= '" & Replace(pDate, "'", "''") & "' AND EDATE >= '" & Replace(pDate, "'", "''") & "';"

        Try
            ' Unlike GetWareki, this method uses _database without calling Connect, so the caller
            ' must already have it connected.
            dr = _database.ExecuteSql2(sql, -1)

            If dr.HasRows = True Then
                dr.Read()
                wWareki = dr("GENGO")
                wSeireki = dr("SDATE")
                wSeireki = wSeireki.Substring(0, 4)
                wSeireki = CStr(Integer.Parse(pDate.Substring(0, 4)) - Integer.Parse(wSeireki) + 1)
                ' The two characters at positions 5 and 6 of pDate are appended with no separator,
                ' so pDate needs at least 7 characters. An era year of 5 followed by "03" ends the
                ' result in "503".
                retWareki = "  " & wWareki & " " & wSeireki & pDate.Substring(5, 2)
            End If
        Catch ex As Exception
            ' Unlike GetWareki, a failure here is rethrown, with "GetWareki" in front of the
            ' message.
            Throw New Exception("GetWareki" + ex.Message, ex)
        Finally
            ' The reader is disposed whether or not the query succeeded, but only if it was
            ' created.
            If dr IsNot Nothing Then dr.Dispose()
        End Try

        Return retWareki
    End Function

End Class
