' Wraps an OdbcDatabase with a connection flag and a few batch routines that work from 保険者マスタ
' rows. Open, or assigning through DatabaseInterface, must come first so the held database can run
' the routines' SQL. The routines build SQL text by concatenation and run it through ExecuteSql,
' ExecuteSql2 and ExecuteSql5. HEN前 and HEN前09 add missing rows to a caller-named table for each
' selected insurer, HEN削 deletes such rows, and HS画 resets flags in 状況F. Every routine either
' returns True or rethrows the failure wrapped, so a False result is never returned.
Imports System.Data.Odbc
Imports System.Reflection

Public Class DatabaseGateway
    Private cm As ClsCommon
    Private db As OdbcDatabase
    ''' <summary>
    ''' Reported by IsDbConnected; Open and the DatabaseInterface setter set it, Close clears it,
    ''' and IsDbConnected can overwrite it, so it records only what the gateway was told, not a live
    ''' connection check.
    ''' </summary>
    Private ConFlg As Boolean
    Public Sub New()
        cm = New ClsCommon
        db = New OdbcDatabase
        ConFlg = False
    End Sub
    Public Property DatabaseInterface() As OdbcDatabase
        Get
            Return db
        End Get
        Set(ByVal Value As OdbcDatabase)
            db = Value
            ' Assigning a database marks the gateway connected without calling Open, so the
            ' assigned object is expected to be connected already.
            ConFlg = True
        End Set
    End Property
    Public Property IsDbConnected() As Boolean
        Get
            Return ConFlg
        End Get
        Set(ByVal Value As Boolean)
            ConFlg = Value
        End Set
    End Property
    Public Function Open() As Boolean
        Open = False
        Try
            ' ConFlg is set only after Connect returns, so a failed connect leaves the flag
            ' unchanged.
            db.Connect("kokuho")
            ConFlg = True
            Open = True
        Catch ex As Exception
            ' The original exception is kept as InnerException; the new message is prefixed with
            ' "Open ".
            Throw New Exception("Open " & ex.Message, ex)
        End Try
    End Function
    Public Function Close() As Boolean
        Close = False
        Try
            ' Disconnect runs before Dispose; if either throws, ConFlg stays as it was and the
            ' error is rethrown prefixed with "Close ".
            db.Disconnect()
            db.Dispose()
            ConFlg = False
            Close = True
        Catch ex As Exception
            Throw New Exception("Close " & ex.Message, ex)
        End Try
    End Function
    '------------------------
    ' 情報ファイルを削除する
    '------------------------
    Public Function HEN削(ByVal gTBL As String, _
                        ByVal gNENDO As Date, _
                        ByVal gTCD As Integer, _
                        ByVal gHCD As Integer, _
                        ByVal plurl As Integer) As Boolean
        HEN削 = False
        Dim SqlStr As String = ""
        ' Deletes gTBL rows for the given TCD and NENDO that join to a 保険者マスタ row on TCD and HCD,
        ' with the Using clause supplying that join. gNENDO is inserted through the default
        ' Date-to-String conversion, so its text follows the current culture.
        SqlStr = " Delete From " + gTBL + " As tb1 "
        SqlStr += " Using 保険者マスタ As tb2 "
        SqlStr += " Where tb1.TCD = tb2.TCD And tb1.HCD = tb2.HCD"
        SqlStr += " And tb1.TCD = " & gTCD & " And " & " tb1.NENDO = '" & gNENDO & "'"
        ' With plurl 1, the delete covers every insurer of the TCD whose master row has SEL 1, and
        ' gHCD is ignored; any other value limits it to the single HCD gHCD.
        If plurl = 1 Then
            SqlStr += " and tb2.SEL = 1 "
        Else
            SqlStr += " and tb1.HCD = " & gHCD
        End If
        SqlStr += ";"
        Try
            db.ExecuteSql(SqlStr, -1)
            HEN削 = True
        Catch ex As Exception
            ' Wrapped messages start with the method name, here HEN削, followed by the original
            ' message.
            Throw New Exception(String.Format("{0} {1}", MethodBase.GetCurrentMethod().Name, ex.Message), ex)
        End Try
    End Function
    Public Function HEN前(ByVal gTBL As String, _
                        ByVal gNENDO As Date, _
                        ByVal gTCD As Integer, _
                        ByVal gHCD As Integer, _
                        ByVal gDIV As Integer, _
                        ByVal gSEL As Integer, _
                        ByVal gSHCD As Integer, _
                        ByVal gEHCD As Integer) As Boolean
        Dim readDr As OdbcDataReader = Nothing
        Dim readDr2 As OdbcDataReader = Nothing
        HEN前 = False
        Dim SelSql As String = ""
        SelSql = "Select"
        SelSql += " TCD"
        SelSql += ",HCD"
        SelSql += " From 保険者マスタ"
        ' With gSEL 0 the candidate is only gHCD, otherwise every master row with SEL 1. Both
        ' cases are also limited to HCD in gSHCD..gEHCD inclusive. For example, gSEL 0, gHCD 7 and
        ' range 10..20 return no rows, so nothing is inserted.
        SelSql += " Where TCD =" & gTCD
        If gSEL = 0 Then
            SelSql += " And HCD =" & gHCD
        Else
            SelSql += " And SEL =1"
        End If
        SelSql += " And HCD Between " & gSHCD & " And " & gEHCD
        SelSql += " Order By HCD"
        SelSql += ";"
        Dim ChkSql As String = ""
        Dim chkKey As String = ""
        Dim InsSql As String = ""
        Try
            ' Each master row drives a second query while readDr stays open; readDr2 is disposed
            ' at the end of every pass, so one inner reader is live at a time.
            readDr = db.ExecuteSql2(SelSql, -1)
            Do Until readDr.Read = False
                ChkSql = "Select"
                ChkSql += " NENDO"
                ChkSql += ",TCD"
                ChkSql += ",HCD"
                ChkSql += " From " & gTBL
                ChkSql += " Where NENDO ='" & gNENDO & "'"
                ChkSql &= "   And TCD =" & readDr("TCD")
                ChkSql &= "   And HCD =" & readDr("HCD")
                ChkSql += "   And DIV =" & gDIV
                ChkSql += ";"
                readDr2 = db.ExecuteSql2(ChkSql, -1)
                ' Inserts only when no row exists yet for this NENDO, TCD, HCD and DIV, so
                ' rerunning adds nothing for keys already present.
                If Not readDr2.HasRows Then
                    ' The key is the four-digit year, "000000", TCD in two digits, HCD in three
                    ' and DIV in two. For example, TCD 5, HCD 12 and DIV 3 give the year followed
                    ' by "0000000501203".
                    chkKey = gNENDO.ToString("yyyy") & "000000" & _
                        Format(readDr("TCD"), "00") & _
                        Format(readDr("HCD"), "000") & _
                        gDIV.ToString("d2")
                    InsSql = "Insert Into " & gTBL & " ("
                    InsSql += " NENDO"
                    InsSql += ",TUKI"
                    InsSql += ",TCD"
                    InsSql += ",HCD"
                    InsSql += ",DIV"
                    InsSql += ",CHKKEY"
                    InsSql += ",SEL"
                    InsSql += ",CDATE"
                    InsSql += ")"
                    InsSql += " Values("
                    InsSql += " '" & gNENDO & "'"
                    ' TUKI is left Null, SEL starts at 0 and CDATE takes the database's now().
                    InsSql += ", Null"
                    InsSql &= ", " & readDr("TCD")
                    InsSql &= ", " & readDr("HCD")
                    InsSql += ", " & gDIV
                    InsSql += ",'" & chkKey & "'"
                    InsSql += ", 0"
                    InsSql += ", now()"
                    InsSql += ");"
                    db.ExecuteSql(InsSql, -1)
                End If
                readDr2.Dispose()
            Loop
            readDr.Dispose()
            HEN前 = True
        Catch ex As Exception
            Throw New Exception(String.Format("{0} {1}", MethodBase.GetCurrentMethod().Name, ex.Message), ex)
        Finally
            ' Disposing again here covers an exception thrown mid-loop; on the normal path both
            ' readers were already disposed above.
            If readDr2 IsNot Nothing Then readDr2.Dispose()
            If readDr IsNot Nothing Then readDr.Dispose()
        End Try
    End Function
    ''' <summary>
    ''' Same selection, existence check and insert as HEN前, but each new row also stores a DIV8
    ''' value derived from gDIV.
    ''' </summary>
    Public Function HEN前09(ByVal gTBL As String, _
                        ByVal gNENDO As Date, _
                        ByVal gTCD As Integer, _
                        ByVal gHCD As Integer, _
                        ByVal gDIV As Integer, _
                        ByVal gSEL As Integer, _
                        ByVal gSHCD As Integer, _
                        ByVal gEHCD As Integer) As Boolean
        Dim readDr As OdbcDataReader = Nothing
        Dim readDr2 As OdbcDataReader = Nothing
        HEN前09 = False
        Dim SelSql As String = ""
        SelSql = "Select"
        SelSql += " TCD"
        SelSql += ",HCD"
        SelSql += " From 保険者マスタ"
        SelSql += " Where TCD =" & gTCD
        If gSEL = 0 Then
            SelSql += " And HCD =" & gHCD
        Else
            SelSql += " And SEL =1"
        End If
        SelSql += " And HCD Between " & gSHCD & " And " & gEHCD
        SelSql += " Order By HCD"
        SelSql += ";"
        Dim ChkSql As String = ""
        Dim chkKey As String = ""
        Dim DIV8 As Integer = 0
        Dim InsSql As String = ""
        Try
            readDr = db.ExecuteSql2(SelSql, -1)
            Do Until readDr.Read = False
                ChkSql = "Select"
                ChkSql += " NENDO"
                ChkSql += ",TCD"
                ChkSql += ",HCD"
                ChkSql += " From " & gTBL
                ChkSql += " Where NENDO ='" & gNENDO & "'"
                ChkSql &= "   And TCD =" & readDr("TCD")
                ChkSql &= "   And HCD =" & readDr("HCD")
                ChkSql += "   And DIV =" & gDIV
                ChkSql += ";"
                readDr2 = db.ExecuteSql2(ChkSql, -1)
                If Not readDr2.HasRows Then
                    chkKey = gNENDO.ToString("yyyy") & "000000" & _
                        Format(readDr("TCD"), "00") & _
                        Format(readDr("HCD"), "000") & _
                        gDIV.ToString("d2")
                    ' If gDIV is in 1–6, 16–21, 31–36 or 46–51, DIV8 is gDIV + 9; any other value,
                    ' including 0 or negatives, gives gDIV − 6. For example, gDIV 3 gives 12, gDIV
                    ' 10 gives 4 and gDIV 7 gives 1.
                    Select Case gDIV
                        Case 1 To 6, 16 To 21, 31 To 36, 46 To 51
                            DIV8 = gDIV + 9
                        Case Else
                            DIV8 = gDIV - 6
                    End Select
                    InsSql = "Insert Into " & gTBL & " ("
                    InsSql += " NENDO"
                    InsSql += ",TUKI"
                    InsSql += ",TCD"
                    InsSql += ",HCD"
                    InsSql += ",DIV"
                    InsSql += ",DIV8"
                    InsSql += ",CHKKEY"
                    InsSql += ",SEL"
                    InsSql += ",CDATE"
                    InsSql += ")"
                    InsSql += " Values("
                    InsSql += " '" & gNENDO & "'"
                    InsSql += ", Null"
                    InsSql &= ", " & readDr("TCD")
                    InsSql &= ", " & readDr("HCD")
                    InsSql += ", " & gDIV
                    InsSql += ", " & DIV8
                    InsSql += ",'" & chkKey & "'"
                    InsSql += ", 0"
                    InsSql += ", now()"
                    InsSql += ");"
                    db.ExecuteSql(InsSql, -1)
                End If
                readDr2.Dispose()
            Loop
            readDr.Dispose()
            HEN前09 = True
        Catch ex As Exception
            Throw New Exception(String.Format("{0} {1}", MethodBase.GetCurrentMethod().Name, ex.Message), ex)
        Finally
            If readDr2 IsNot Nothing Then readDr2.Dispose()
            If readDr IsNot Nothing Then readDr.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' For each candidate insurer chosen as in HEN前, resets the 状況F row with DIV 'H' for gNENDO,
    ''' then clears matching success entries from log情報.
    ''' </summary>
    Public Function HS画(ByVal gNENDO As Date, _
                        ByVal gTCD As Integer, _
                        ByVal gHCD As Integer, _
                        ByVal gFLG As Integer, _
                        ByVal gSEL As Integer, _
                        ByVal gSHCD As Integer, _
                        ByVal gEHCD As Integer) As Boolean
        Dim readDr As OdbcDataReader = Nothing
        Dim readDr2 As OdbcDataReader = Nothing
        HS画 = False
        Dim SelSql As String = ""
        SelSql = "Select"
        SelSql += " TCD"
        SelSql += ",HCD"
        SelSql += " From 保険者マスタ"
        SelSql += " Where TCD =" & gTCD
        If gSEL = 0 Then
            SelSql += " And HCD =" & gHCD
        Else
            SelSql += " And SEL =1"
        End If
        SelSql += " And HCD Between " & gSHCD & " And " & gEHCD
        SelSql += " Order By HCD"
        SelSql += ";"
        Dim ChkSql As String = ""
        Dim InsSql As String = ""
        Try
            readDr = db.ExecuteSql2(SelSql, -1)
            Do Until readDr.Read = False
                ChkSql = "Select"
                ChkSql += " *"
                ChkSql += " From 状況F"
                ChkSql += " Where NENDO ='" & gNENDO & "'"
                ChkSql &= "   And TCD =" & readDr("TCD")
                ChkSql &= "   And HCD =" & readDr("HCD")
                ChkSql += "   And DIV ='H'"
                ChkSql += ";"
                readDr2 = db.ExecuteSql2(ChkSql, -1)
                ' Insurers without a 状況F row are skipped; this routine only updates and never
                ' inserts.
                If readDr2.HasRows Then
                    InsSql = ""
                    InsSql += " Update 状況F"
                    InsSql += " Set 前処理F  = 1"
                    InsSql += "    ,画面F    = 1"
                    InsSql += "    ,更新F    = "
                    ' 更新F and ﾁｪｯｸF stay 1 when the reader holds 1; otherwise they take gFLG. For
                    ' example, gFLG 0 with 更新F 1 and ﾁｪｯｸF 0 writes 更新F 1 and ﾁｪｯｸF 0.
                    If readDr2("更新F") = 1 Then
                        InsSql += "1"
                    Else
                        InsSql &= gFLG
                    End If

                    InsSql += "    ,ﾁｪｯｸF    = "
                    If readDr2("ﾁｪｯｸF") = 1 Then
                        InsSql += "1"
                    Else
                        InsSql &= gFLG
                    End If
                    ' Every later-stage flag drops to 0 and the related date and time columns
                    ' become Null.
                    InsSql += "    ,ﾁｪｯｸ未F  = 0"
                    InsSql += "    ,印刷F    = 0"
                    InsSql += "    ,集計F    = 0"
                    InsSql += "    ,ﾌﾛｯﾋﾟｨF  = 0"
                    InsSql += "    ,完了F    = 0"
                    InsSql += "    ,ﾁｪｯｸ日付 = Null"
                    InsSql += "    ,ﾁｪｯｸ時間 = Null"
                    InsSql += "    ,印刷日付 = Null"
                    InsSql += "    ,印刷時間 = Null"
                    InsSql += "    ,報告日付 = Null"
                    InsSql += "    ,報告時間 = Null"
                    ' The WHERE keys are taken from the 状況F reader, not from the master row.
                    InsSql &= " Where NENDO = '" & readDr2("NENDO") & "'"
                    InsSql &= "   And TCD   = " & readDr2("TCD")
                    InsSql &= "   And HCD   = " & readDr2("HCD")
                    InsSql &= "   And DIV   = '" & readDr2("DIV") & "'"
                    db.ExecuteSql(InsSql, -1)
                End If
                readDr2.Dispose()
            Loop

            ' Runs once after the loop, however many rows were updated. It filters only on NENDO,
            ' 業務 and 動作内容, so matching log entries for every TCD and HCD are removed.
            InsSql = "Delete From log情報 Where NENDO ='" & gNENDO & "' And 業務 = '変更申請' And 動作内容 = '県への報告（成功）';"
            db.ExecuteSql5(InsSql, -1)

            readDr.Dispose()
            HS画 = True
        Catch ex As Exception
            ' Unlike the other routines, the wrapper's message is just the method name; the cause
            ' is only in InnerException.
            Throw New Exception("HS画", ex)
        Finally
            If readDr2 IsNot Nothing Then readDr2.Dispose()
            If readDr IsNot Nothing Then readDr.Dispose()
        End Try
    End Function

End Class
