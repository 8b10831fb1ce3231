Imports System.Data.Odbc
Imports System.Text

''' <summary>
''' Each public method builds SQL text by concatenating its arguments and runs it on db. Every
''' method that catches an error rethrows a new Exception whose message is prefixed with the method
''' name, and keeps the original as InnerException.
''' </summary>
Public Class InsurerChangeManager
    Dim cm As New ClsCommon

    ''' <summary>
    ''' All queries in the class run through this object. The parameterized constructor and the
    ''' Database setter replace it, so several instances can work on one shared OdbcDatabase.
    ''' </summary>
    Private db As New OdbcDatabase

    ''' <summary>
    ''' Set True only after Connect returns without throwing, and set back to False only after both
    ''' Disconnect and Dispose succeed.
    ''' </summary>
    Private ConFlg As Boolean = False


    ''' <summary>
    ''' DB
    ''' </summary>
    Public Property Database() As OdbcDatabase

        Get
            Return (db)
        End Get
        Set(ByVal Value As OdbcDatabase)
            ' Swapping the object here redirects every later query, and Open and Close act on
            ' whichever instance is current when they are called.
            db = Value
        End Set
    End Property

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    Public Sub New()
    End Sub

    Public Sub New(ByVal DbIf As OdbcDatabase)

        ' The passed object is used as-is, so queries need it to be connected already or Open to
        ' be called on this instance.
        db = DbIf

    End Sub

    ''' <summary>
    ''' DB接続
    ''' </summary>
    Public Function Open() As Boolean

        ' False is never actually returned: a failing Connect goes to the Catch, which throws.
        Open = False

        Try
            ' The connection name is fixed here, so Open connects every instance to the same
            ' source however db was supplied.
            db.Connect("kokuho")
            ConFlg = True
            Open = True

        Catch exp As Exception
            ' For example, a driver error "X" surfaces as "Open X", with the driver exception kept
            ' as InnerException.
            Throw New Exception(String.Format("{0} {1}", System.Reflection.MethodBase.GetCurrentMethod().Name, exp.Message), exp)
        End Try

    End Function

    ''' <summary>
    ''' DB切断
    ''' </summary>
    Public Function Close() As Boolean

        Close = False

        Try
            ' Disconnect runs before Dispose. If either throws, ConFlg keeps its old value and the
            ' error is rethrown prefixed with "Close".
            db.Disconnect()
            db.Dispose()
            ConFlg = False
            Close = True

        Catch exp As Exception
            Throw New Exception(String.Format("{0} {1}", System.Reflection.MethodBase.GetCurrentMethod().Name, exp.Message), exp)
        End Try

    End Function

    ''' <summary>
    ''' Deletes gTBL rows for one year and prefecture that join to 保険者マスタ through 都道府県番号/保険者番号,
    ''' using the DELETE … USING form. gTBL is inserted verbatim, so it must be a bare table name.
    ''' </summary>
    Public Function HEN削(ByVal gTBL As String, ByVal gNENDO As DateTime, ByVal gTCD As Integer, ByVal gHCD As Integer, ByVal plurl As Integer) As Boolean
        HEN削 = False

        Dim strsql As String = ""

        strsql = " Delete From " & gTBL & " As tb1 "
        strsql &= " Using 保険者マスタ As tb2 "
        strsql &= " Where tb1.都道府県番号 = tb2.TCD And tb1.保険者番号 = tb2.HCD"
        ' gNENDO is turned into text by the VB default Date conversion, which drops the time part
        ' when it is midnight. The database must accept that text as a 年度 value.
        strsql = strsql & " And tb1.都道府県番号 = " & gTCD & " And  tb1.年度 = '" & gNENDO & "'"
        ' plurl = 1 widens the delete to every insurer flagged SEL = 1 in the master. Any other
        ' value limits it to the single code gHCD. For example, gTCD = 13, plurl = 0, gHCD = 5
        ' deletes only insurer 5 of prefecture 13.
        If plurl = 1 Then
            strsql &= " and tb2.SEL = 1 "
        Else
            strsql = strsql & " and tb1.保険者番号 = " & gHCD
        End If
        ' Rows whose DIV is 2, 3 or 6 always survive, whichever branch was taken above.
        strsql &= " and tb1.DIV <> 2 And tb1.DIV <> 3 And tb1.DIV <> 6"
        strsql &= ";"

        Try
            db.ExecuteSql(strsql, -1)
            HEN削 = True
        Catch exp As Exception
            Throw New Exception(String.Format("{0} {1}", System.Reflection.MethodBase.GetCurrentMethod().Name, exp.Message), exp)
        End Try


    End Function
    ''' <summary>
    ''' For each master insurer selected by gSEL and the HCD range, checks gTBL for a row of that
    ''' year, and of DIV gKbn when gKbn is not 0. When none exists, it inserts one carrying the key
    ''' columns plus table-specific defaults.
    ''' </summary>
    Public Function HEN前1(ByVal gTBL As String, ByVal gNENDO As DateTime, ByVal gTCD As Integer, ByVal gHCD As Integer, _
              ByVal gKbn As Integer, ByVal gSEL As Integer, ByVal gSHCD As Integer, ByVal gEHCD As Integer) As Boolean

        Dim wReader1 As OdbcDataReader = Nothing
        Dim wReader2 As OdbcDataReader = Nothing
        HEN前1 = False
        Dim strSql As String
        Dim strSql2 As String
        Dim sb As New Text.StringBuilder()
        strSql = "Select"
        strSql += " TCD"
        strSql += ",HCD"
        strSql += ",HNM"
        strSql += ",ADD1"
        strSql += ",ADD2"
        strSql += " From 保険者マスタ"
        strSql += " Where TCD =" & gTCD
        ' Both filters below are ANDed with the Between range. With gSEL = 0, gHCD = 7 and a range
        ' of 1 to 5, no insurer is returned and nothing is inserted.
        If gSEL = 0 Then
            strSql = strSql & " And HCD =" & gHCD
        Else
            strSql += " And SEL =1"
        End If
        strSql = strSql & " And HCD Between " & gSHCD & " And " & gEHCD
        strSql += " Order By HCD"
        strSql += ";"

        Try
            wReader1 = db.ExecuteSql2(strSql, -1)
            While wReader1.Read
                strSql2 = "Select"
                strSql2 += " 年度"
                strSql2 += ",都道府県番号"
                strSql2 += ",保険者番号"
                strSql2 += " From " & gTBL
                strSql2 = strSql2 & " Where 年度 = '" & gNENDO & "'"
                strSql2 = strSql2 & "   And 都道府県番号 = " & wReader1("TCD")
                strSql2 = strSql2 & "   And 保険者番号 = " & wReader1("HCD")
                ' gKbn = 0 makes the existence test ignore DIV. A Y-table insert below still
                ' writes DIV 0 in that case.
                If gKbn <> 0 Then
                    strSql2 = strSql2 & "   And DIV = " & gKbn
                End If
                strSql2 += ";"
                wReader2 = db.ExecuteSql2(strSql2, -1)
                ' Only missing rows are inserted, so running the method twice with the same
                ' arguments adds nothing the second time.
                If wReader2.HasRows = False Then
                    sb.Clear()
                    sb.Append(String.Format("Insert Into {0} (年度, 都道府県番号, 保険者番号", gTBL))
                    ' The column list built here and the value list built from the Values part
                    ' onward must append in the same table order. Adding a table means adding
                    ' matching branches in both halves.
                    If Not gTBL.Equals("様式Y11") And Not gTBL.Equals("様式Y21") Then
                        sb.Append(", 省令8条")
                    End If
                    ' 様式Y12 and 様式Y22 get both 省令8条 and DIV, while 様式Y11 and 様式Y21 get only DIV.
                    ' For 様式Y12 the statement becomes (年度, 都道府県番号, 保険者番号, 省令8条, DIV) Values
                    ' ('<year>', TCD, HCD, '', gKbn).
                    If gTBL.Equals("様式Y11") Or gTBL.Equals("様式Y12") Or gTBL.Equals("様式Y21") Or gTBL.Equals("様式Y22") Then
                        sb.Append(", DIV")
                    ElseIf gTBL.Equals("様式OF") Then
                        sb.Append(", F011, F013, F015, F017, O031, O032, O041, O042, O051, O052, O073, O074")
                    ElseIf gTBL.Equals("様式21") Then
                        sb.Append(", Z011, Z012, Z131, Z141")
                    ElseIf gTBL.Equals("様式22") Then
                        sb.Append(", Z011, Z012")
                    ElseIf gTBL.Equals("様式AE") Then
                        sb.Append(", A025")
                    ElseIf gTBL.Equals("様式AN") Then
                        sb.Append(", A014, A022, A032, A042, A043")
                    ElseIf gTBL.Equals("様式AS") Then
                        sb.Append(", A012")
                    ElseIf gTBL.Equals("様式AU") Then
                        sb.Append(", A022")
                    ElseIf gTBL.Equals("様式AW") Then
                        sb.Append(", A022")
                    ElseIf gTBL.Equals("様式AY") Then
                        sb.Append(", A014, A022, A032")
                    ElseIf gTBL.Equals("様式BB") Then
                        sb.Append(", A022")
                    ElseIf gTBL.Equals("様式BE") Then
                        sb.Append(", A012")
                    ElseIf gTBL.Equals("様式BG") Then
                        sb.Append(", A012")
                    End If
                    '  ValueList(INSERT)
                    sb.Append(String.Format(" ) Values ('{0}', {1}, {2}", gNENDO, wReader1("TCD"), wReader1("HCD")))
                    ' 省令8条 receives an empty quoted literal, since Format of "" gives ", ''". A
                    ' table name matching no branch gets only the key columns and this value.
                    If Not gTBL.Equals("様式Y11") And Not gTBL.Equals("様式Y21") Then
                        sb.Append(String.Format(", '{0}'", ""))
                    End If
                    If gTBL.Equals("様式Y11") Or gTBL.Equals("様式Y12") Or gTBL.Equals("様式Y21") Or gTBL.Equals("様式Y22") Then
                        sb.Append(String.Format(", {0}", gKbn))
                    ElseIf gTBL.Equals("様式OF") Then
                        ' Values map by position to the twelve 様式OF columns. Index 6 (O041) and
                        ' index 8 (O051) carry the fixed text, and the rest are empty literals.
                        sb.Append(String.Format(", {0}, {1}, {2}, {3}, {4}, {5}, {6}, {7}, {8}, {9}, {10}, {11}", "''", "''", "''", "''", "''", "''", "'その他（自庁作成・購入したもの）'", "''", "'その他（自庁作成・購入したもの）'", "''", "''", "''"))
                    ElseIf gTBL.Equals("様式21") Then
                        sb.Append(String.Format(", {0}, {1}, {2}, {3}", "''", "''", "''", "''"))
                    ElseIf gTBL.Equals("様式22") Then
                        sb.Append(String.Format(", {0}, {1}", "''", "''"))
                    ElseIf gTBL.Equals("様式AE") Then
                        ' These defaults are appended unquoted, so they reach the database as
                        ' numeric literals.
                        sb.Append(String.Format(", {0}", "702517"))
                    ElseIf gTBL.Equals("様式AN") Then
                        sb.Append(String.Format(", {0}, {1}, {2}, {3}, {4}", "9.6", "830000", "56259", "56259", "0.077690"))
                    ElseIf gTBL.Equals("様式AS") Then
                        sb.Append(String.Format(", {0}", "1.000000000000000"))
                    ElseIf gTBL.Equals("様式AU") Then
                        sb.Append(String.Format(", {0}", "2000"))
                    ElseIf gTBL.Equals("様式AW") Then
                        sb.Append(String.Format(", {0}", "2000"))
                    ElseIf gTBL.Equals("様式AY") Then
                        sb.Append(String.Format(", {0}, {1}, {2}", "2.5", "840000", "177088"))
                    ElseIf gTBL.Equals("様式BB") Then
                        sb.Append(String.Format(", {0}", "300"))
                    ElseIf gTBL.Equals("様式BE") Then
                        sb.Append(String.Format(", {0}", "1000"))
                    ElseIf gTBL.Equals("様式BG") Then
                        sb.Append(String.Format(", {0}", "1000"))
                    End If
                    sb.Append(" );")
                    db.ExecuteSql(sb.ToString(), -1)
                End If
                ' Each inner reader is released before the next master row is read. The Finally
                ' block below disposes both readers again so an exception mid-loop still releases
                ' them.
                wReader2.Dispose()
            End While
            wReader1.Dispose()
            Return True

        Catch ex As Exception
            Throw New Exception(String.Format("{0} {1}", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message), ex)

        Finally
            If wReader2 IsNot Nothing Then wReader2.Dispose()
            If wReader1 IsNot Nothing Then wReader1.Dispose()
        End Try
    End Function


    ''' <summary>
    ''' Inserts a row with DIV = gDIV for each selected insurer that has no such row yet in gTBL for
    ''' the year. It also requires the insurer's YY1nn or YY2nn column in 変様式選択表 to equal 1. Unlike
    ''' HEN前1, no HCD range is applied.
    ''' </summary>
    Public Function HEN前(ByVal gTBL As String, ByVal gNENDO As DateTime, ByVal gTCD As Integer, ByVal gHCD As Integer, _
               ByVal gSEL As Integer, ByVal gDIV As Integer, _
               ByVal gNO As Integer) As Boolean

        Dim wReader1 As OdbcDataReader = Nothing
        HEN前 = False
        Dim strSql As String 'sql発行用

        strSql = "Select"
        strSql += " TCD"
        strSql += ",HCD"
        strSql += ",DIV"
        strSql += " From 保険者マスタ"
        strSql += " Where TCD =" & gTCD
        If gSEL = 0 Then
            strSql = strSql & " And HCD =" & gHCD
        Else
            strSql += " And SEL =1"
        End If
        ' The existence test sits inside the select itself, so the loop below can insert every
        ' returned row without checking.
        strSql = strSql & " And NOT EXISTS(SELECT 保険者番号 FROM " & gTBL & " WHERE 年度 = '" & gNENDO & "' And 都道府県番号 = 保険者マスタ.TCD And 保険者番号 = 保険者マスタ.HCD And DIV = " & gDIV & ")"
        ' The column name is built from gNO padded to two digits. gNO = 3 reads YY103 for
        ' 様式Y11/様式Y12 and YY203 for any other table. If 変様式選択表 has no matching row, the subquery
        ' yields NULL, the comparison is not true, and that insurer is skipped. More than one
        ' matching row makes the database raise an error.
        If gTBL = "様式Y11" Or gTBL = "様式Y12" Then
            strSql = strSql & " And (SELECT YY1" & gNO.ToString("00") & " FROM 変様式選択表 WHERE NENDO = '" & gNENDO & "' And TCD = " & gTCD & " And HCD = 保険者マスタ.HCD) = 1"
        Else
            strSql = strSql & " And (SELECT YY2" & gNO.ToString("00") & " FROM 変様式選択表 WHERE NENDO = '" & gNENDO & "' And TCD = " & gTCD & " And HCD = 保険者マスタ.HCD) = 1"
        End If
        strSql += " Order By HCD"
        strSql += ";"


        Try
            wReader1 = db.ExecuteSql2(strSql, -1)

            While wReader1.Read
                Dim strsql2 As String = "Insert Into " & gTBL & " ("
                strsql2 += " 年度"
                strsql2 += ",都道府県番号"
                strsql2 += ",保険者番号"
                strsql2 += ",DIV"
                strsql2 += ")"
                strsql2 += " Values("
                strsql2 = strsql2 & " '" & gNENDO & "'"
                strsql2 = strsql2 & ", " & wReader1("TCD")
                strsql2 = strsql2 & ", " & wReader1("HCD")
                strsql2 = strsql2 & ", " & gDIV
                strsql2 += ");"
                db.ExecuteSql(strsql2, -1)
            End While
            wReader1.Dispose()
            Return True

        Catch ex As Exception
            Throw New Exception(String.Format("{0} {1}", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message), ex)

        Finally
            If wReader1 IsNot Nothing Then wReader1.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' For each master insurer whose 調状況Ｆ row with DIV 'O' exists, resets that row's flags and
    ''' dates to a fixed state, deciding ﾁｪｯｸＦ separately. Afterwards it removes the matching 調log情報
    ''' entries.
    ''' </summary>
    Public Function 変S画(ByVal gNENDO As DateTime, ByVal gTCD As Integer, ByVal gHCD As Integer, ByVal gFLG As Integer, ByVal gSEL As Integer, ByVal gSHCD As Integer, ByVal gEHCD As Integer) As Boolean

        Dim wReader1 As OdbcDataReader = Nothing
        Dim wReader2 As OdbcDataReader = Nothing
        変S画 = False
        Dim strSql As String 'sql発行用
        Dim strSql2 As String 'sql発行用
        Dim strSql3 As String 'sql発行用

        Dim cnt1 As Integer = 0
        Dim cnt2 As Integer = 0

        strSql = CreateSqlForHoMstSearch(gTCD, gHCD, gSEL, gSHCD, gEHCD)

        Try
            wReader1 = db.ExecuteSql2(strSql, -1)

            While wReader1.Read

                strSql2 = CreateSqlForCyouJyoukyouSearch(gNENDO, wReader1("TCD"), wReader1("HCD"))
                wReader2 = db.ExecuteSql2(strSql2, -1)

                ' cnt1 and cnt2 come from TOTAL in 決定有無表 and 様式合計 in 変様式選択表 under the same
                ' year/TCD/HCD condition. They are reassigned for every matching insurer, so no
                ' value carries over. A non-numeric result makes Convert.ToInt32 throw, which
                ' aborts the whole run.
                If wReader2.HasRows = True Then
                    '全て印刷した様式数を取得
                    cnt1 = Convert.ToInt32(cm.Refer2("決定有無表", "TOTAL", "NENDO ='" & gNENDO & "' And TCD = " & wReader1("TCD") & " And HCD = " & wReader1("HCD"), ""))
                    '対象の様式数を取得
                    cnt2 = Convert.ToInt32(cm.Refer2("変様式選択表", "様式合計", "NENDO ='" & gNENDO & "' And TCD = " & wReader1("TCD") & " And HCD = " & wReader1("HCD"), ""))
                    strSql3 = ""
                    strSql3 = strSql3 & " Update 調状況Ｆ"
                    strSql3 = strSql3 & " Set 選択Ｆ   = 1"
                    strSql3 = strSql3 & "    ,前処理Ｆ = 1"
                    strSql3 = strSql3 & "    ,画面Ｆ   = 1"
                    strSql3 = strSql3 & "    ,更新Ｆ   = 0"
                    strSql3 = strSql3 & "    ,ﾁｪｯｸＦ   = "
                    ' An existing ﾁｪｯｸＦ of 1 is kept. Otherwise gFLG is written only when 画面Ｆ is 1
                    ' and the two counts match, for example 画面Ｆ = 1, cnt1 = cnt2 = 4, gFLG = 2
                    ' gives 2. With cnt1 = 3 the result is 0.
                    If wReader2.Item("ﾁｪｯｸＦ") = 1 Then
                        strSql3 = strSql3 & "1"
                    ElseIf wReader2.Item("画面Ｆ") = 1 And cnt1 = cnt2 Then
                        strSql3 = strSql3 & gFLG
                    Else
                        strSql3 = strSql3 & "0"
                    End If
                    strSql3 = strSql3 & "    ,ﾁｪｯｸ未Ｆ = 0"
                    '印刷Ｆ 0:印刷可能/実行可能・1:印刷済み・2:印刷可能/実行待ち
                    strSql3 = strSql3 & "    ,印刷Ｆ   = 0"
                    strSql3 = strSql3 & "    ,集計Ｆ   = 0"
                    strSql3 = strSql3 & "    ,ﾌﾛｯﾋﾟｨＦ = 0"
                    strSql3 = strSql3 & "    ,完了Ｆ   = 0"
                    strSql3 = strSql3 & "    ,ﾁｪｯｸ日付 = Null"
                    strSql3 = strSql3 & "    ,ﾁｪｯｸ時間 = Null"
                    strSql3 = strSql3 & "    ,印刷日付 = Null"
                    strSql3 = strSql3 & "    ,印刷時間 = Null"
                    strSql3 = strSql3 & "    ,報告日付 = Null"
                    strSql3 = strSql3 & "    ,報告時間 = Null"
                    strSql3 = strSql3 & " Where NENDO = '" & wReader2("NENDO") & "'"
                    strSql3 = strSql3 & "   And TCD   = " & wReader2("TCD")
                    strSql3 = strSql3 & "   And HCD   = " & wReader2("HCD")
                    ' DIV is compared as quoted text, matching the 'O' used by
                    ' CreateSqlForCyouJyoukyouSearch.
                    strSql3 = strSql3 & "   And DIV   = '" & wReader2("DIV") & "'"

                    db.ExecuteSql(strSql3, -1)
                End If
                wReader2.Dispose()

            End While

            ' Runs once after the loop, even when no insurer matched, and removes the year's log
            ' entries for the given 業務 and 動作内容 values.
            strSql = "Delete From 調log情報 Where NENDO1 ='" & gNENDO & "' And 業務 = '変更決定' And 動作内容 = '県への報告（成功）'" & ";"
            db.ExecuteSql5(strSql, -1)

            wReader1.Dispose()
            Return True

        Catch ex As Exception
            Throw New Exception(String.Format("{0} {1}", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message), ex)

        Finally
            If wReader2 IsNot Nothing Then wReader2.Dispose()
            If wReader1 IsNot Nothing Then wReader1.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' iTCD and iHCD are placed unquoted, so they must hold numeric text. 変S画 passes reader values,
    ''' which VB converts to String implicitly.
    ''' </summary>
    Public Function CreateSqlForCyouJyoukyouSearch(ByVal iNENDO As DateTime, ByVal iTCD As String, ByVal iHCD As String) As String
        Dim wStrSql As String = String.Empty

        wStrSql = ""
        wStrSql &= "Select" & " *"
        wStrSql &= " From 調状況Ｆ"
        wStrSql &= " Where NENDO ='" & iNENDO & "'"
        wStrSql &= "   And TCD =" & iTCD
        wStrSql &= "   And HCD =" & iHCD
        wStrSql &= "   And DIV ='O'"
        wStrSql &= ";"

        Return wStrSql

    End Function

    ''' <summary>
    ''' Produces the same filter as the master query in HEN前1, with the HCD range always applied,
    ''' but returns only TCD and HCD.
    ''' </summary>
    Public Function CreateSqlForHoMstSearch(ByVal iTCD As String, ByVal iHCD As String, ByVal iSEL As Integer, ByVal iSHCD As Integer, ByVal iEHCD As Integer) As String

        Dim wStrSql As String = String.Empty

        wStrSql = "Select"
        wStrSql &= " TCD"
        wStrSql &= ",HCD"
        wStrSql &= " From 保険者マスタ"
        wStrSql &= " Where TCD =" & iTCD
        If iSEL = 0 Then
            wStrSql &= " And HCD =" & iHCD
        Else
            wStrSql &= " And SEL =1"
        End If
        wStrSql &= " And HCD Between " & iSHCD & " And " & iEHCD
        wStrSql &= " Order By HCD"
        wStrSql &= ";"

        Return wStrSql
    End Function
    ''' <summary>
    ''' 項目の内容を取得
    ''' </summary>
    ''' <param name="pTable"></param>
    ''' <param name="pItem"></param>
    ''' <param name="pCond"></param>
    ''' <param name="pDsn"></param>
    ''' <returns></returns>
    Private Function Refer(ByVal pTable As String, ByVal pItem As String, _
                          ByVal pCond As String, ByVal db As OdbcDatabase, _
                          Optional ByVal pDsn As String = "") As String
        ' Returns the first row's value of pItem as a string. A missing row or a NULL becomes "0"
        ' for numeric items and an empty string for text ones. The db parameter hides the class
        ' field, so the query runs on the object passed in.
        Refer = ""
        Dim WfncFlg As Boolean = False
        Dim wNumFlg As Boolean = False
        Dim WrdReader As OdbcDataReader = Nothing
        Dim strSQL As String = ""
        Dim TBL As DataTable = New DataTable
        Dim FieldName As String
        Dim TYPE_NAME As String

        ' Any + - * / marks pItem as an expression. It is aliased as item and treated as numeric,
        ' so "A+B" yields "SELECT A+B as item FROM t Where cond;".
        If pItem.IndexOf("+") >= 0 Or
           pItem.IndexOf("-") >= 0 Or
           pItem.IndexOf("*") >= 0 Or
           pItem.IndexOf("/") >= 0 Then  '// + - * / を含む場合は計算式とみなす
            WfncFlg = True
            wNumFlg = True
            pItem &= " as item"
        End If

        strSQL = "SELECT " & pItem & " FROM " & pTable

        If pCond <> "" Then strSQL &= " Where " & pCond
        strSQL &= ";"

        Try
            '// 計算以外の場合は項目属性を取得
            If WfncFlg = False Then
                ' Column names are matched in lower case against the schema table. If no column
                ' matches, wNumFlg stays False and the item is treated as text.
                TBL = db.GetSchema(pTable.ToLower)

                For cnt As Integer = 0 To TBL.Rows.Count - 1
                    FieldName = TBL.Rows(cnt).Item("COLUMN_NAME").ToString
                    If FieldName = pItem.ToLower Then
                        TYPE_NAME = TBL.Rows(cnt).Item("TYPE_NAME")
                        ' Any type name containing char, date or time counts as text. Every other
                        ' matched type counts as numeric.
                        If TYPE_NAME.IndexOf("varchar", StringComparison.OrdinalIgnoreCase) >= 0 Or
                           TYPE_NAME.IndexOf("char", StringComparison.OrdinalIgnoreCase) >= 0 Or
                           TYPE_NAME.IndexOf("date", StringComparison.OrdinalIgnoreCase) >= 0 Or
                           TYPE_NAME.IndexOf("time", StringComparison.OrdinalIgnoreCase) >= 0 Or
                           TYPE_NAME.IndexOf("timestamp", StringComparison.OrdinalIgnoreCase) >= 0 Then
                            wNumFlg = False
                            Exit For
                        Else
                            wNumFlg = True
                            Exit For
                        End If
                    End If
                Next

            End If

            WrdReader = db.ExecuteSql2(strSQL, -1)

            If Not WrdReader.HasRows Then
                If wNumFlg = True Then
                    Refer = "0"
                Else
                    Refer = ""
                End If
            Else
                ' Only the first row is read, whatever the condition matches.
                WrdReader.Read()
                If WfncFlg = True Then
                    Refer = GetValue(WrdReader, "item", wNumFlg)
                Else
                    Refer = GetValue(WrdReader, pItem, wNumFlg)
                End If
            End If

            WrdReader.Dispose()
        Catch ex As Exception
            Throw New Exception("Refer " & ex.Message, ex)
        Finally
            If WrdReader IsNot Nothing Then WrdReader.Dispose()
        End Try
    End Function


    Private Function GetValue(ByVal myReader As OdbcDataReader, ByVal strName As String, ByVal pNum As Boolean) As String
        Dim buf As String = ""
        Dim Ordinal As Integer = 0


        ' GetOrdinal throws if the name is not a result column. That is why expressions are read
        ' through the item alias.
        Ordinal = myReader.GetOrdinal(strName)
        If myReader.IsDBNull(Ordinal) = True Then
            If pNum = True Then
                buf = "0"
            Else
                buf = ""
            End If
        Else
            ' Non-null values use the default ToString of their .NET type, so number and date
            ' formatting follow that conversion.
            buf = myReader.GetValue(Ordinal).ToString
        End If
        Return buf
    End Function


End Class
