Partial Public Class TanClass
    Inherits System.Web.UI.Page

    ' *************************************************************
    '*　機能：地単有無表　月次レコード作成（DIV = 1）
    '*　引数：１）年月
    '*　　　：２）地単コード
    '*　　　：３）保険者コード
    '*　戻値：０）正常：True  , 異常：例外
    '*　備考：保険者マスタにあり、その月の DIV = 1 行がまだ無いときだけ作成する
    '*************************************************************
    Public Function TG作成(gTUKI As Date, gTCD As Integer, gHCD As Integer) As Boolean
        ' Passes "TUKI", the month, both codes and 1 to 有無表作成 and does nothing else, so the
        ' creation rules live there. True is the only value returned, because any failure leaves
        ' through the Catch.
        Try
            有無表作成("TUKI", gTUKI, gTCD, gHCD, 1)
        Catch ex As Exception
            ' Prefixing the method name and keeping ex as the inner exception shows which step
            ' failed without losing the original details. Every method below follows the same
            ' pattern.
            Throw New Exception("TG作成 " & ex.Message, ex)
        End Try
        Return True
    End Function

    ' *************************************************************
    '*　機能：地単状況F　月次レコード作成（DIV = 'G'）
    '*　備考：保険者マスタにあり、その月の DIV 'G' 行がまだ無いときだけ作成する
    '*************************************************************
    Public Function TGSJ作(gTUKI As Date, gTCD As Integer, gHCD As Integer) As Boolean
        Dim STRsql As String = ""
        Dim dr1 As OdbcDataReader = Nothing
        Try
            ' The select returns the matching 保険者マスタ row only when no DIV 'G' row exists yet for
            ' that month. An existing row or an unknown TCD/HCD pair therefore gives no rows and
            ' no insert, and a second call for the same month inserts nothing.
            STRsql = "select "
            STRsql = STRsql & " tb1.TCD as tb1_TCD"
            STRsql = STRsql & ",tb1.HCD as tb1_HCD"
            STRsql = STRsql & " from 保険者マスタ as tb1"
            STRsql = STRsql & " where tb1.TCD = ?"
            STRsql = STRsql & " and tb1.HCD = ?"
            ' ODBC placeholders bind by position: the two outer ? take gTCD and gHCD, and the ?
            ' inside NOT EXISTS takes gTUKI. That is why the ExecuteSql2 arguments run TCD, HCD,
            ' then month, and moving this clause before the outer conditions would need that order
            ' changed too.
            STRsql = STRsql & " and " & " NOT EXISTS(SELECT HCD FROM 地単状況F WHERE HCD = tb1.HCD and TUKI = ? and TCD = tb1.TCD and DIV = 'G')"
            STRsql = STRsql & ";"

            _database.Connect("kokuho")         'データベースオープン

            dr1 = _database.ExecuteSql2(STRsql, -1, gTCD, gHCD, gTUKI)               'SQL実行（Reader取得）
            If dr1.HasRows Then
                Do While dr1.Read()

                    STRsql = "INSERT INTO 地単状況F"
                    STRsql = STRsql & "  ("
                    STRsql = STRsql & "   NENDO"
                    STRsql = STRsql & "  ,TUKI"
                    STRsql = STRsql & "  ,TCD"
                    STRsql = STRsql & "  ,HCD"
                    STRsql = STRsql & "  ,DIV"
                    STRsql = STRsql & "  ,前処理F"
                    STRsql = STRsql & "  ,画面F"
                    STRsql = STRsql & "  ,更新F"
                    STRsql = STRsql & "  ,印刷F"
                    STRsql = STRsql & "  ,完了F"
                    STRsql = STRsql & "  ,ﾁｪｯｸ日付"
                    STRsql = STRsql & "  ,ﾁｪｯｸ時間"
                    STRsql = STRsql & "  ,印刷日付"
                    STRsql = STRsql & "  ,印刷時間"
                    STRsql = STRsql & ") Values ("
                    ' 月次の行は NENDO を Null とし、TUKI と DIV 'G' で探す
                    STRsql = STRsql & " Null"
                    ' The three ? take the month, then TCD and HCD from the master row just read,
                    ' matching the argument order of the ExecuteSql call below.
                    STRsql = STRsql & ",?"
                    STRsql = STRsql & ",?"
                    STRsql = STRsql & ",?"
                    STRsql = STRsql & ",'G'"
                    ' All five process flags start at 0 and the four check and print date/time
                    ' columns start Null. TGSJ前, TGSJ画, TGSJ印 and TGSJ削 later set them on this
                    ' row.
                    STRsql = STRsql & ",0"
                    STRsql = STRsql & ",0"
                    STRsql = STRsql & ",0"
                    STRsql = STRsql & ",0"
                    STRsql = STRsql & ",0"
                    STRsql = STRsql & ",Null"
                    STRsql = STRsql & ",Null"
                    STRsql = STRsql & ",Null"
                    STRsql = STRsql & ",Null"
                    STRsql = STRsql & ")"
                    STRsql = STRsql & ";"

                    _database.ExecuteSql(STRsql, -1, gTUKI, dr1("tb1_TCD"), dr1("tb1_HCD"))

                Loop
            End If
            dr1.Dispose()
        Catch ex As Exception
            Throw New Exception("TGSJ作 " & ex.Message, ex)
        Finally
            ' Runs on success and on error, so each method opens its own connection with Connect
            ' and always closes it here rather than sharing one across calls.
            _database.Disconnect()
            _database.Dispose()
        End Try
        Return True
    End Function

    ' *************************************************************
    '*　機能：地単状況F（DIV 'G'）を地単有無表の TOTAL02 に合わせる
    '*　備考：TOTAL02 > 0 なら画面F・更新F = 1、0 なら 0
    '*************************************************************
    Public Function TGSJ前(gTUKI As Date, gTCD As Integer, gHCD As Integer) As Boolean
        Dim STRsql As String = ""
        Dim dr1 As OdbcDataReader = Nothing
        Dim clsCom As New ClsCommon
        Try

            ' Only DIV 'G' rows for the given month, TCD and HCD are read. If none exist, nothing
            ' is updated and True is still returned.
            STRsql = " SELECT * FROM 地単状況F as t1"
            STRsql = STRsql & "  WHERE t1.TUKI = ?"
            STRsql = STRsql & " AND t1.TCD = ?"
            STRsql = STRsql & " AND t1.HCD = ?"
            STRsql = STRsql & " AND DIV = 'G'"
            STRsql = STRsql & ";"

            _database.Connect("kokuho")         'データベースオープン

            dr1 = _database.ExecuteSql2(STRsql, -1, gTUKI, gTCD, gHCD)
            If dr1.HasRows Then
                Do While dr1.Read()

                    ' TOTAL02 は TG更新 が書いた件数
                    Dim ChkCnt As Integer = Convert.ToInt32(clsCom.Refer2("地単有無表", "TOTAL02", "TUKI ='" & gTUKI & "' AND TCD = " & gTCD & " AND HCD = " & gHCD & " AND DIV = 1", ""))
                    '地単状況更新
                    STRsql = "UPDATE 地単状況F"
                    ' 画面F and 更新F are written as literals from ChkCnt, so only 印刷F needs a
                    ' parameter. Example: TOTAL02 = 3 gives 画面F = 1 and 更新F = 1, while TOTAL02 = 0
                    ' gives 0 for both and also clears ﾁｪｯｸ日付 and ﾁｪｯｸ時間.
                    STRsql = STRsql & " SET 画面F = "
                    If ChkCnt > 0 Then STRsql = STRsql & "1" Else STRsql = STRsql & "0"      '画面F
                    STRsql = STRsql & "    ,更新F = "
                    If ChkCnt > 0 Then STRsql = STRsql & "1" Else STRsql = STRsql & "0"      '更新F
                    STRsql = STRsql & "    ,印刷F = ?"
                    ' 印刷F is kept only when the row is complete; otherwise it drops to 0. Example:
                    ' 完了F = 0 with 印刷F = 1 writes 印刷F = 0 and clears 印刷日付 and 印刷時間, while 完了F = 1
                    ' leaves all three print values as they are.
                    Dim w印刷F As Object = 0             '印刷F
                    If dr1("完了F") = 1 Then             '完了してれば
                        w印刷F = dr1("印刷F")            '印刷Fは今のまま
                    End If
                    ' Each optional clause starts with a comma and follows the 印刷F assignment,
                    ' which is always present, so any combination of them still forms a valid SET
                    ' list.
                    If ChkCnt = 0 Then STRsql = STRsql & "    ,ﾁｪｯｸ日付 = Null"
                    If ChkCnt = 0 Then STRsql = STRsql & "    ,ﾁｪｯｸ時間 = Null"
                    If dr1("完了F") = 0 Then STRsql = STRsql & "    ,印刷日付 = Null"
                    If dr1("完了F") = 0 Then STRsql = STRsql & "    ,印刷時間 = Null"

                    STRsql = STRsql & " WHERE TUKI = ?"
                    STRsql = STRsql & "   AND TCD   = ?"
                    STRsql = STRsql & "   AND HCD   = ?"
                    STRsql = STRsql & "   AND DIV   = ?"
                    STRsql = STRsql & ";"

                    ' w印刷F comes first because its ? precedes the four WHERE placeholders. The key
                    ' values are those of the row just read.
                    _database.ExecuteSql(STRsql, -1, w印刷F, dr1("TUKI"), dr1("TCD"), dr1("HCD"), dr1("DIV"))

                Loop
            End If
            dr1.Dispose()
        Catch ex As Exception
            Throw New Exception("TGSJ前 " & ex.Message, ex)
        Finally
            _database.Disconnect()
            _database.Dispose()
        End Try
        Return True
    End Function

    ' *************************************************************
    '*　機能：地単状況F（DIV 'G'）を画面入力済みに戻す
    '*　備考：画面F・更新F = 1、印刷F・完了F = 0、日付時間はクリア
    '*************************************************************
    Public Function TGSJ画(gTUKI As Date, gTCD As Integer, gHCD As Integer) As Boolean
        Dim STRsql As String = ""
        Dim dr1 As OdbcDataReader = Nothing
        Try
            STRsql = " SELECT * FROM 地単状況F as t1"
            STRsql = STRsql & "  WHERE t1.TUKI = ?"
            STRsql = STRsql & " AND t1.TCD = ?"
            STRsql = STRsql & " AND t1.HCD = ?"
            STRsql = STRsql & " AND DIV = 'G'"
            STRsql = STRsql & ";"
            _database.Connect("kokuho")         'データベースオープン
            dr1 = _database.ExecuteSql2(STRsql, -1, gTUKI, gTCD, gHCD)
            If dr1.HasRows Then
                Do While dr1.Read()

                    '地単状況更新
                    STRsql = "UPDATE 地単状況F"
                    ' Unlike TGSJ前, TOTAL02 is not consulted here, so the flags are forced on
                    ' whatever the counts are.
                    STRsql = STRsql & " SET 画面F = 1"      '画面F
                    STRsql = STRsql & "    ,更新F = 1"      '更新F
                    STRsql = STRsql & "    ,印刷F = 0"      '印刷F
                    STRsql = STRsql & "    ,完了F = 0"      '完了F
                    STRsql = STRsql & "    ,ﾁｪｯｸ日付 = Null"
                    STRsql = STRsql & "    ,ﾁｪｯｸ時間 = Null"
                    STRsql = STRsql & "    ,印刷日付 = Null"
                    STRsql = STRsql & "    ,印刷時間 = Null"

                    STRsql = STRsql & " WHERE TUKI = ?"
                    STRsql = STRsql & "   AND TCD   = ?"
                    STRsql = STRsql & "   AND HCD   = ?"
                    STRsql = STRsql & "   AND DIV   = ?"
                    STRsql = STRsql & ";"
                    ' The WHERE values come from the row read, and the select already fixed DIV =
                    ' 'G', so only that row is reset.
                    _database.ExecuteSql(STRsql, -1, dr1("TUKI"), dr1("TCD"), dr1("HCD"), dr1("DIV"))

                Loop
            End If
            dr1.Dispose()
        Catch ex As Exception
            Throw New Exception("TGSJ画 " & ex.Message, ex)
        Finally
            _database.Disconnect()
            _database.Dispose()
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Marks each DIV 'G' row for the month, TCD and HCD as printed, stamping today's date and the
    ''' current time. 画面F, 更新F and 完了F are left unchanged, and if no row exists nothing is written
    ''' and True is still returned.
    ''' </summary>
    Public Function TGSJ印(gTUKI As Date, gTCD As Integer, gHCD As Integer) As Boolean
        Dim sql As String = ""
        Dim dr As OdbcDataReader = Nothing

        '地単状況F
        Try
            sql = " SELECT * FROM 地単状況F as t1"
            sql &= "  WHERE t1.TUKI = ?" & " AND t1.TCD = ?" & " AND t1.HCD = ?" & " AND DIV = 'G'"
            sql &= ";"

            _database.Connect("kokuho")
            dr = _database.ExecuteSql2(sql, -1, gTUKI, gTCD, gHCD)
            If dr.HasRows = True Then
                While dr.Read
                    ' 地単状況Fデータのを更新
                    sql = "UPDATE 地単状況F"
                    sql &= " SET 印刷F = 1"
                    sql &= "    ,印刷日付 = ?"
                    sql &= "    ,印刷時間 = ?"
                    sql &= " WHERE TUKI = ?"
                    sql &= "   AND TCD   = ?"
                    sql &= "   AND HCD   = ?"
                    sql &= "   AND DIV   = ?"
                    sql &= ";"
                    ' Date.Today carries a midnight time part, so the time of day is stored
                    ' separately in 印刷時間 as the string from ToLongTimeString, whose format follows
                    ' the current culture.
                    _database.ExecuteSql(sql, -1, Date.Today, Date.Now.ToLongTimeString, dr("TUKI"), dr("TCD"), dr("HCD"), dr("DIV"))

                End While
            End If

            dr.Dispose()
        Catch ex As Exception
            Throw New Exception("TGSJ印 " + ex.Message, ex)
        Finally
            _database.Disconnect()
            _database.Dispose()
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Resets every DIV 'G' row whose month falls between gSTUKI and gETUKI. 画面F and 更新F follow
    ''' that month's TOTAL02 as in TGSJ前, but 印刷F and 完了F always go to 0 and all four date/time
    ''' columns are cleared, whatever 完了F was.
    ''' </summary>
    Public Function TGSJ削(gSTUKI As Date, gETUKI As Date, gTCD As Integer, gHCD As Integer) As Boolean
        Dim sql As String = ""
        Dim dr As OdbcDataReader = Nothing
        Dim cm As New ClsCommon

        '地単状況F
        Try
            sql = " SELECT * FROM 地単状況F as t1"
            ' BETWEEN includes both ends, so rows whose TUKI equals gSTUKI or gETUKI are reset
            ' too. When gSTUKI is later than gETUKI, no row matches and nothing changes.
            sql &= "  WHERE t1.TUKI BETWEEN ?" & " AND ?" & " AND t1.TCD = ?" & " AND t1.HCD = ?" & " AND DIV = 'G'"
            sql &= ";"

            _database.Connect("kokuho")
            dr = _database.ExecuteSql2(sql, -1, gSTUKI, gETUKI, gTCD, gHCD)
            If dr.HasRows = True Then
                While dr.Read
                    ' TOTAL02 is looked up with the TUKI of the row read, not a fixed month, so
                    ' each month in the range gets its own count. Example: in a three-month range
                    ' where only the second month has TOTAL02 = 2, 画面F and 更新F become 1 for that
                    ' month and 0 for the other two.
                    Dim ktcnt = Convert.ToInt32(cm.Refer2("地単有無表", "TOTAL02", "TUKI ='" & dr("TUKI") & "' AND TCD = " & gTCD & " AND HCD = " & gHCD & " AND DIV = 1", ""))
                    ' 地単状況Fデータのを更新
                    sql = "UPDATE 地単状況F"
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
                    sql &= "    ,印刷F = 0"
                    sql &= "    ,完了F = 0"
                    sql &= "    ,ﾁｪｯｸ日付 = Null"
                    sql &= "    ,ﾁｪｯｸ時間 = Null"
                    sql &= "    ,印刷日付 = Null"
                    sql &= "    ,印刷時間 = Null"
                    sql &= " WHERE TUKI = ?"
                    sql &= "   AND TCD   = ?"
                    sql &= "   AND HCD   = ?"
                    sql &= "   AND DIV   = ?"
                    sql &= ";"
                    _database.ExecuteSql(sql, -1, dr("TUKI"), dr("TCD"), dr("HCD"), dr("DIV"))

                End While
            End If

            dr.Dispose()
        Catch ex As Exception
            Throw New Exception("TGSJ削 " + ex.Message, ex)
        Finally
            _database.Disconnect()
            _database.Dispose()
        End Try
        Return True
    End Function

End Class
