' Keeps per-year result tables in step with the insurer master (保険者マスタ) through the one ODBC
' connection held in the class-level db object, which Open connects and Close disconnects and
' disposes. The JISN削 functions delete a year's rows either for one insurer or for every insurer
' selected in the master. The JIS前 functions read the chosen insurers in HCD order and insert a
' row into the target table for each one that has no row yet. JS画 resets status flags in 状況F for
' the chosen insurers and then clears that year's matching log entries. Every method builds its
' SQL by string concatenation and reports failure by throwing a wrapped exception, so a returned
' value is always True.
Imports System.Data.Odbc

''' <summary>
''' Each instance creates its own ClsCommon and OdbcDatabase objects, so every instance has a
''' separate connection that is opened and closed through its own Open and Close.
''' </summary>
Public Class InsurerMasterSync
    ' -------------------------------
    ' 共通クラス
    ' -------------------------------
    Dim cm As New ClsCommon

    ' -------------------------------
    ' DBクラス
    ' -------------------------------
    Dim db As New OdbcDatabase

    ' -------------------------------
    ' DB接続Flg
    ' -------------------------------
    Dim ConFlg As Boolean = False

    ' -------------------------------
    ' DB接続
    ' -------------------------------
    Public Function Open() As Boolean

        ' rtn can only end True, because any exception from Connect is rethrown below; callers
        ' learn of failure from the exception, not from the return value.
        Dim rtn As Boolean = False

        Try
            ' -------------------------------
            ' Database接続
            ' -------------------------------
            db.Connect("kokuho")
            ' ConFlg becomes True only after Connect returns without throwing.
            ConFlg = True

            rtn = True

        Catch ex As Exception
            ' The caught exception is kept as InnerException, and its message is prefixed with
            ' "Open " so the failing step is visible.
            Throw New Exception("Open " & ex.Message, ex)
        End Try

        Return rtn
    End Function


    ' -------------------------------
    ' DB切断
    ' -------------------------------
    Public Function Close() As Boolean
        Dim rtn As Boolean = False

        Try

            ' -------------------------------
            ' Database切断
            ' -------------------------------
            db.Disconnect()
            ' Disconnect runs before Dispose, and ConFlg is cleared only if both complete without
            ' throwing.
            db.Dispose()
            ConFlg = False

            rtn = True

        Catch ex As Exception
            Throw New Exception("Close " & ex.Message, ex)
        End Try
        Return rtn
    End Function

    ' -------------------------------
    ' 実績データ更新
    ' -------------------------------
    Public Function JISN削1(ByVal gTBL As String, ByVal gNENDO As Date _
                            , ByVal gTCD As Integer, ByVal gHCD As Integer _
                            , ByVal plurl As Integer) As Boolean

        Dim rtn As Boolean = False
        Dim sSQL As String

        ' -------------------------------
        ' 保険者マスタ-1削除
        ' -------------------------------
        sSQL = " Delete From " & gTBL & " As tb1 "
        ' The USING join limits deletion to gTBL rows whose TCD and HCD pair also exists in
        ' 保険者マスタ, so rows for insurers missing from the master are never removed here.
        sSQL += " Using 保険者マスタ As tb2 "
        sSQL += " Where tb1.TCD = tb2.TCD And tb1.HCD = tb2.HCD"
        ' gNENDO is turned into text by Visual Basic's default Date-to-String conversion, so the
        ' quoted literal compared with NENDO follows the current culture's date format.
        sSQL += " And tb1.TCD = " & gTCD & " And  tb1.NENDO = '" & gNENDO & "'"

        ' plurl = 1 deletes for every insurer flagged SEL = 1 in the master, and any other value
        ' deletes for the single insurer gHCD. Example: TCD 5, plurl 2 and gHCD 12 remove only the
        ' year's rows with TCD 5 and HCD 12.
        If plurl = 1 Then
            sSQL += " and tb2.SEL = 1 "
        Else
            sSQL += " and tb1.HCD = " & gHCD
        End If

        sSQL += ";"

        Try
            db.ExecuteSql(sSQL, -1)
            rtn = True

        Catch ex As Exception
            ' The running method's name is taken through reflection, so the same line gives the
            ' right prefix in both JISN削1 and JISN削2.
            Throw New Exception(String.Format("{0} {1}", System.Reflection.MethodInfo.GetCurrentMethod().Name, ex.Message), ex)

        End Try

        ' This is reached only after the delete ran without error, so the result is always True,
        ' and a delete that matched zero rows also counts as success.
        Return rtn

    End Function

    ''' <summary>
    ''' Selects rows exactly as JISN削1 does, but removes only rows with DIV = 0 and leaves every
    ''' other DIV value for the year in place.
    ''' </summary>
    Public Function JISN削2(ByVal gTBL As String, ByVal gNENDO As Date _
                        , ByVal gTCD As Integer, ByVal gHCD As Integer _
                        , ByVal plurl As Integer) As Boolean

        Dim rtn As Boolean = False
        Dim sSQL As String

        ' -------------------------------
        ' 保険者マスタ-2削除
        ' -------------------------------
        sSQL = " Delete From " & gTBL & " As tb1 "
        sSQL += " Using 保険者マスタ As tb2 "
        sSQL += " Where tb1.TCD = tb2.TCD And tb1.HCD = tb2.HCD"
        sSQL += " And tb1.TCD = " & gTCD & " And  tb1.NENDO = '" & gNENDO & "' And  tb1.DIV = 0"

        If plurl = 1 Then
            sSQL += " and tb2.SEL = 1 "
        Else
            sSQL += " and tb1.HCD = " & gHCD
        End If

        sSQL += ";"

        Try
            db.ExecuteSql(sSQL, -1)
            rtn = True

        Catch ex As Exception
            Throw New Exception(String.Format("{0} {1}", System.Reflection.MethodInfo.GetCurrentMethod().Name, ex.Message), ex)

        End Try

        Return rtn

    End Function
    ' --------------------------
    ' 前処理（データ項目あり）
    ' --------------------------
    Public Function JIS前(ByVal gTBL As String, ByVal gNENDO As Date _
                        , ByVal gTCD As Integer, ByVal gHCD As Integer, ByVal gDIV As Integer _
                        , ByVal gSEL As Integer, ByVal gSHCD As Integer, ByVal gEHCD As Integer) As Boolean
        ' osl reads the chosen insurers and sl runs the existence check for each one; both are
        ' declared outside the Try so that Finally can close whichever is still open when an
        ' exception escapes.
        Dim osl As OdbcDataReader = Nothing
        Dim sl As OdbcDataReader = Nothing
        Dim rtn As Boolean = False
        Dim sSQL As String

        ' --------------------------
        ' 保険者マスタから該当データを取得
        ' --------------------------
        sSQL = "Select"
        sSQL += " TCD"
        sSQL += ",HCD"
        sSQL += " From 保険者マスタ"
        sSQL += " Where TCD =" & gTCD
        ' gSEL = 0 picks the single insurer gHCD, and any other value picks every insurer with SEL
        ' = 1. In both cases HCD must also lie inside gSHCD..gEHCD inclusive, so a gHCD outside
        ' that range, or gSHCD greater than gEHCD, finds no insurers; nothing is then inserted and
        ' the method still returns True.
        If gSEL = 0 Then
            sSQL += " And HCD =" & gHCD
        Else
            sSQL += " And SEL =1"
        End If
        sSQL += " And HCD Between " & gSHCD & " And " & gEHCD
        sSQL += " Order By HCD"
        sSQL += ";"


        Try
            osl = db.ExecuteSql2(sSQL, -1)

            While osl.Read
                sl = Nothing

                ' --------------------------
                ' データの有無をカウント
                ' --------------------------
                sSQL = "Select"
                sSQL += " NENDO"
                sSQL += ",TCD"
                sSQL += ",HCD"
                sSQL += " From " & gTBL
                ' The existence check matches year, insurer and DIV only, so an existing row with
                ' any TUKI value for that key stops the insert.
                sSQL += " Where NENDO ='" & gNENDO & "'"
                sSQL &= "   And TCD =" & osl("TCD")
                sSQL &= "   And HCD =" & osl("HCD")
                sSQL += "   And DIV =" & gDIV
                sSQL += ";"

                sl = db.ExecuteSql2(sSQL, -1)

                ' --------------------------
                ' IF該当データ無 then
                '     該当データ作成
                ' --------------------------
                If sl.HasRows = False Then
                    '該当データ作成
                    Dim chkKey As String
                    '更新年度の指定
                    chkKey = gNENDO.ToString("yyyy") & "000000"
                    ' CHKKEY is the four-digit year, six zeros, then TCD padded to 2 digits, HCD
                    ' to 3 and DIV to 2. Example: year 2023, TCD 5, HCD 12 and gDIV 3 give
                    ' "2023000000" & "05" & "012" & "03" = "20230000000501203" (17 characters); a
                    ' value wider than its pad width just adds digits.
                    chkKey = chkKey & Format(osl("TCD"), "00") & Format(osl("HCD"), "000") & gDIV.ToString("d2")

                    ' The new row carries the key columns with TUKI Null, SEL 0 and CDATE from the
                    ' database's now(); any column not listed here takes its column default.
                    sSQL = "Insert Into " & gTBL & " ("
                    sSQL += " NENDO"
                    sSQL += ",TUKI"
                    sSQL += ",TCD"
                    sSQL += ",HCD"
                    sSQL += ",DIV"
                    sSQL += ",CHKKEY"
                    sSQL += ",SEL"
                    sSQL += ",CDATE"
                    sSQL += ")"
                    sSQL += " Values("
                    sSQL += " '" & gNENDO & "'"
                    sSQL += ", Null"
                    sSQL &= ", " & osl("TCD")
                    sSQL &= ", " & osl("HCD")
                    sSQL += ", " & gDIV
                    sSQL += ",'" & chkKey & "'"
                    sSQL += ", 0"
                    sSQL += ", now()"
                    sSQL += ");"

                    ' Each insert is sent while osl is still being read, so an error part-way
                    ' through stops the loop, and inserts already sent are not undone by this
                    ' method.
                    db.ExecuteSql(sSQL, -1)

                End If
                'End IF
                sl.Dispose()

            End While
            'End While
            osl.Dispose()

            ' Reached only after every chosen insurer was handled, so the return is always True.
            rtn = True

        Catch ex As Exception
            ' The method name is the whole message; the database error text survives only in
            ' InnerException.
            Throw New Exception("JIS前", ex)
        Finally
            ' Covers the exception path, where the loop was left with one or both readers still
            ' open.
            If sl IsNot Nothing Then sl.Dispose()
            If osl IsNot Nothing Then osl.Dispose()
        End Try
        'End Try

        Return rtn

    End Function

    ' --------------------------
    ' 前処理（データ項目あり）
    ' --------------------------
    Public Function JIS前07(ByVal gTBL As String, ByVal gNENDO As Date _
                        , ByVal gTCD As Integer, ByVal gHCD As Integer, ByVal gDIV As Integer _
                        , ByVal gKBN As String, ByVal gSEL As Integer, ByVal gSHCD As Integer, ByVal gEHCD As Integer) As Boolean

        ' Follows the same flow as JIS前, except that KBN joins year, insurer and DIV in both the
        ' existence check and the inserted row.
        Dim osl As OdbcDataReader = Nothing
        Dim sl As OdbcDataReader = Nothing
        Dim rtn As Boolean = False
        Dim sSQL As String

        ' --------------------------
        ' 保険者マスタから該当データを取得
        ' --------------------------
        sSQL = "Select"
        sSQL += " TCD"
        sSQL += ",HCD"
        sSQL += " From 保険者マスタ"
        sSQL += " Where TCD =" & gTCD
        If gSEL = 0 Then
            sSQL += " And HCD =" & gHCD
        Else
            sSQL += " And SEL =1"
        End If
        sSQL += " And HCD Between " & gSHCD & " And " & gEHCD
        sSQL += " Order By HCD"
        sSQL += ";"

        Try
            osl = db.ExecuteSql2(sSQL, -1)

            While osl.Read
                sl = Nothing

                ' --------------------------
                ' データの有無をカウント
                ' --------------------------
                sSQL = "Select"
                sSQL += " NENDO"
                sSQL += ",TCD"
                sSQL += ",HCD"
                sSQL += " From " & gTBL
                sSQL += " Where NENDO ='" & gNENDO & "'"
                sSQL &= "   And TCD =" & osl("TCD")
                sSQL &= "   And HCD =" & osl("HCD")
                sSQL += "   And DIV =" & gDIV
                ' Single quotes in gKBN are doubled, so a value such as O'B becomes the literal
                ' 'O''B' and stays inside one SQL string.
                sSQL += "   And KBN ='" & Replace(gKBN, "'", "''") & "'"
                sSQL += ";"

                sl = db.ExecuteSql2(sSQL, -1)

                ' --------------------------
                ' IF該当データ無 then
                '     該当データ作成
                ' --------------------------
                If sl.HasRows = False Then
                    '該当データ作成
                    Dim chkKey As String
                    '更新年度の指定
                    chkKey = gNENDO.ToString("yyyy") & "000000"
                    ' Built the same way as in JIS前; KBN is not part of CHKKEY, so rows that
                    ' differ only in KBN share the same key value.
                    chkKey = chkKey & Format(osl("TCD"), "00") & Format(osl("HCD"), "000") & gDIV.ToString("d2")

                    sSQL = "Insert Into " & gTBL & " ("
                    sSQL += " NENDO"
                    sSQL += ",TUKI"
                    sSQL += ",TCD"
                    sSQL += ",HCD"
                    sSQL += ",DIV"
                    sSQL += ",KBN"
                    sSQL += ",CHKKEY"
                    sSQL += ",SEL"
                    sSQL += ",CDATE"
                    sSQL += ")"
                    sSQL += " Values("
                    sSQL += " '" & gNENDO & "'"
                    sSQL += ", Null"
                    sSQL &= ", " & osl("TCD")
                    sSQL &= ", " & osl("HCD")
                    sSQL += ", " & gDIV
                    sSQL += ",'" & Replace(gKBN, "'", "''") & "'"
                    sSQL += ",'" & chkKey & "'"
                    sSQL += ", 0"
                    sSQL += ", now()"
                    sSQL += ");"

                    db.ExecuteSql(sSQL, -1)

                End If
                'End IF
                sl.Dispose()

            End While
            'End While
            osl.Dispose()

            rtn = True

        Catch ex As Exception
            ' Only the method name is used as the message, and the cause is kept as
            ' InnerException.
            Throw New Exception("JIS前07", ex)
        Finally
            If sl IsNot Nothing Then sl.Dispose()
            If osl IsNot Nothing Then osl.Dispose()
        End Try
        'End Try

        Return rtn

    End Function

    ' --------------------------
    ' 前処理（データ項目あり）
    ' --------------------------
    Public Function JIS前08(ByVal gTBL As String, ByVal gNENDO As Date _
                    , ByVal gTCD As Integer, ByVal gHCD As Integer, ByVal gDIV As Integer _
                    , ByVal gSEL As Integer, ByVal gSHCD As Integer, ByVal gEHCD As Integer) As Boolean
        ' Follows the same flow as JIS前, plus a DIVY7 value that is worked out from gDIV for each
        ' inserted row.
        Dim osl As OdbcDataReader = Nothing
        Dim sl As OdbcDataReader = Nothing
        Dim rtn As Boolean = False
        Dim sSQL As String

        ' --------------------------
        ' 保険者マスタから該当データを取得
        ' --------------------------
        sSQL = "Select"
        sSQL += " TCD"
        sSQL += ",HCD"
        sSQL += " From 保険者マスタ"
        sSQL += " Where TCD =" & gTCD
        If gSEL = 0 Then
            sSQL += " And HCD =" & gHCD
        Else
            sSQL += " And SEL =1"
        End If
        sSQL += " And HCD Between " & gSHCD & " And " & gEHCD
        sSQL += " Order By HCD"
        sSQL += ";"


        Try
            osl = db.ExecuteSql2(sSQL, -1)

            While osl.Read
                sl = Nothing

                ' --------------------------
                ' データの有無をカウント
                ' --------------------------
                sSQL = "Select"
                sSQL += " NENDO"
                sSQL += ",TCD"
                sSQL += ",HCD"
                sSQL += " From " & gTBL
                sSQL += " Where NENDO ='" & gNENDO & "'"
                sSQL &= "   And TCD =" & osl("TCD")
                sSQL &= "   And HCD =" & osl("HCD")
                sSQL += "   And DIV =" & gDIV
                sSQL += ";"

                sl = db.ExecuteSql2(sSQL, -1)

                ' --------------------------
                ' IF該当データ無 then
                '     該当データ作成
                ' --------------------------
                If sl.HasRows = False Then
                    '該当データ作成
                    Dim chkKey As String
                    '更新年度の指定
                    chkKey = gNENDO.ToString("yyyy") & "000000"
                    chkKey = chkKey & Format(osl("TCD"), "00") & Format(osl("HCD"), "000") & gDIV.ToString("d2")

                    Dim div7 As Integer
                    ' gDIV in 1–6, 16–21, 31–36 or 46–51 maps to gDIV + 9 (for example 3 → 12, 18
                    ' → 27, 50 → 59), and every other value maps to gDIV - 6 (for example 10 → 4,
                    ' 0 → -6). div7 depends only on gDIV, so it is the same for every insurer in
                    ' the loop.
                    Select Case gDIV
                        Case 1 To 6
                            div7 = gDIV + 9
                        Case 16 To 21
                            div7 = gDIV + 9
                        Case 31 To 36
                            div7 = gDIV + 9
                        Case 46 To 51
                            div7 = gDIV + 9
                        Case Else
                            div7 = gDIV - 6
                    End Select

                    sSQL = "Insert Into " & gTBL & " ("
                    sSQL += " NENDO"
                    sSQL += ",TUKI"
                    sSQL += ",TCD"
                    sSQL += ",HCD"
                    sSQL += ",DIV"
                    sSQL += ",DIVY7"
                    sSQL += ",CHKKEY"
                    sSQL += ",SEL"
                    sSQL += ",CDATE"
                    sSQL += ")"
                    sSQL += " Values("
                    sSQL += " '" & gNENDO & "'"
                    sSQL += ", Null"
                    sSQL &= ", " & osl("TCD")
                    sSQL &= ", " & osl("HCD")
                    sSQL += ", " & gDIV
                    sSQL += ", " & div7
                    sSQL += ",'" & chkKey & "'"
                    sSQL += ", 0"
                    sSQL += ", now()"
                    sSQL += ");"

                    db.ExecuteSql(sSQL, -1)

                End If
                'End IF
                sl.Dispose()

            End While
            'End While
            osl.Dispose()

            rtn = True

        Catch ex As Exception
            Throw New Exception("JIS前08", ex)
        Finally
            If sl IsNot Nothing Then sl.Dispose()
            If osl IsNot Nothing Then osl.Dispose()
        End Try
        'End Try

        Return rtn

    End Function

    ''' <summary>
    ''' Chooses insurers with gSEL, gHCD, gSHCD and gEHCD exactly as JIS前 does, but works on the
    ''' fixed tables 状況F and log情報 instead of a table named by the caller.
    ''' </summary>
    Public Function JS画(ByVal gNENDO As Date, ByVal gTCD As Integer, ByVal gHCD As Integer, ByVal gFLG As Integer, ByVal gSEL As Integer, ByVal gSHCD As Integer, ByVal gEHCD As Integer) As Boolean

        Dim osl As OdbcDataReader = Nothing
        Dim sl As OdbcDataReader = Nothing
        Dim rtn As Boolean = False
        Dim sSQL As String

        ' --------------------------
        ' 保険者マスタから該当データを取得
        ' --------------------------
        sSQL = "Select"
        sSQL += " TCD"
        sSQL += ",HCD"
        sSQL += " From 保険者マスタ"
        sSQL += " Where TCD =" & gTCD
        If gSEL = 0 Then
            sSQL += " And HCD =" & gHCD
        Else
            sSQL += " And SEL =1"
        End If
        sSQL += " And HCD Between " & gSHCD & " And " & gEHCD
        sSQL += " Order By HCD"
        sSQL += ";"


        Try
            osl = db.ExecuteSql2(sSQL, -1)

            While osl.Read
                sl = Nothing

                ' --------------------------
                ' データの有無をカウント
                ' --------------------------
                sSQL = "Select"
                sSQL += " *"
                sSQL += " From 状況F"
                sSQL += " Where NENDO ='" & gNENDO & "'"
                sSQL &= "   And TCD =" & osl("TCD")
                sSQL &= "   And HCD =" & osl("HCD")
                ' DIV is compared here with the quoted text 'J', whereas the result tables above
                ' compare DIV with an unquoted number.
                sSQL += "   And DIV ='J'"
                sSQL += ";"

                sl = db.ExecuteSql2(sSQL, -1)

                ' --------------------------
                ' IF該当データ有 then
                '     該当データ更新
                ' --------------------------
                If sl.HasRows = True Then
                    '該当データ更新
                    sSQL = ""
                    ' 前処理F and 画面F are forced to 1, while 更新F and ﾁｪｯｸF keep an existing 1 and
                    ' otherwise take gFLG, so gFLG can set them but never clears a 1. Example: 更新F
                    ' 1, ﾁｪｯｸF 0 and gFLG 0 give 1 and 0; with gFLG 1 both become 1.
                    sSQL += " Update 状況F"
                    sSQL += " Set 前処理F  = 1"
                    sSQL += "    ,画面F    = 1"
                    sSQL += "    ,更新F    = "
                    If sl("更新F") = 1 Then
                        sSQL += "1"
                    Else
                        sSQL &= gFLG
                    End If
                    sSQL += "    ,ﾁｪｯｸF    = "
                    If sl("ﾁｪｯｸF") = 1 Then
                        sSQL += "1"
                    Else
                        sSQL &= gFLG
                    End If
                    ' Every other status flag drops to 0, and the check, print and report dates
                    ' and times become Null, whatever they held before.
                    sSQL += "    ,ﾁｪｯｸ未F  = 0"
                    sSQL += "    ,印刷F    = 0"
                    sSQL += "    ,集計F    = 0"
                    sSQL += "    ,ﾌﾛｯﾋﾟｨF  = 0"
                    sSQL += "    ,完了F    = 0"
                    sSQL += "    ,ﾁｪｯｸ日付 = Null"
                    sSQL += "    ,ﾁｪｯｸ時間 = Null"
                    sSQL += "    ,印刷日付 = Null"
                    sSQL += "    ,印刷時間 = Null"
                    sSQL += "    ,報告日付 = Null"
                    sSQL += "    ,報告時間 = Null"
                    ' The WHERE clause reuses the key values read from sl, so it targets rows with
                    ' the same key the check found; NENDO again goes through the default
                    ' Date-to-String conversion.
                    sSQL &= " Where NENDO = '" & sl("NENDO") & "'"
                    sSQL &= "   And TCD   = " & sl("TCD")
                    sSQL &= "   And HCD   = " & sl("HCD")
                    sSQL &= "   And DIV   = '" & sl("DIV") & "'"

                    db.ExecuteSql(sSQL, -1)

                End If
                'End IF
                sl.Dispose()

            End While
            'End While

            ''　ログ情報に存在する画面F制御に関わる情報を削除する
            sSQL = "Delete From log情報 Where NENDO ='" & gNENDO & "' And 業務 = '実績報告' And 動作内容 = '県への報告（成功）';"
            ' Runs once after the loop for the whole year, with no TCD or HCD filter, whether or
            ' not any 状況F row was updated; it goes through ExecuteSql5 rather than ExecuteSql.
            db.ExecuteSql5(sSQL, -1)
            osl.Dispose()

            ' Always True when reached, because every failure comes back as an exception instead.
            rtn = True

        Catch ex As Exception
            ' The message is the fixed text "HS画" with no database detail, which stays in
            ' InnerException.
            Throw New Exception("HS画", ex)

        Finally
            If sl IsNot Nothing Then sl.Dispose()
            If osl IsNot Nothing Then osl.Dispose()

        End Try
        'End Try

        Return rtn

    End Function

End Class
