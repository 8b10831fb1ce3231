' Keeps two per-year tables in step for one TCD/HCD pair: 地単有無表 (rows with DIV 2) holds existence
' flags and their count, and 地単状況F (rows with DIV 'N') holds stage flags and check and print
' timestamps. TN更新削 sets eighteen flags from the presence of 退職振替 rows and stores their count in
' TOTAL03. TNSJ作 creates the 'N' status row when it is missing. TNSJ前 turns TOTAL03 into the
' screen and update flags, and TNSJ画 resets every flag. Because TNSJ前 reads TOTAL03 and updates
' only existing 'N' rows, it relies on TN更新削 and TNSJ作 having run first; each method opens
' "kokuho" itself and closes and disposes _database in Finally.
Option Explicit On

Imports System
Imports System.Data.Odbc
Imports System.Web
Imports System.Web.UI.WebControls
Partial Public Class TanClass
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Returns True on success; any failure is rethrown, so callers never get False. gSNENDO and
    ''' gENENDO bound an inclusive range of years, and every 地単有無表 row with DIV 2 in that range for
    ''' the TCD/HCD pair is rewritten.
    ''' </summary>
    Function TN更新削(gSNENDO As Date, gENENDO As Date, gTCD As Integer, gHCD As Integer) As Boolean
        Dim STRsql As String = ""
        Dim dr1 As OdbcDataReader = Nothing
        Try
            '地単有無表
            STRsql = "select "
            STRsql = STRsql & " tb1.NENDO as tb1_NENDO"
            STRsql = STRsql & ",tb1.TCD as tb1_TCD"
            STRsql = STRsql & ",tb1.HCD as tb1_HCD"
            STRsql = STRsql & " from 地単有無表 as tb1"
            ' The dates are joined into the SQL through VB's Date-to-String conversion, so the
            ' quoted literal follows the current culture's format. BETWEEN includes both ends, and
            ' only DIV 2 rows are selected, matching the DIV 2 filter of the UPDATE below.
            STRsql = STRsql & " where tb1.NENDO between '" & gSNENDO & "' and '" & gENENDO & "' and tb1.TCD = " & gTCD & " and tb1.HCD = " & gHCD & " and tb1.DIV = 2"
            STRsql = STRsql & ";"

            _database.Connect("kokuho")         'データベースオープン

            dr1 = _database.ExecuteSql2(STRsql, -1)               'SQL実行（Reader取得）
            If dr1.HasRows Then
                Do While dr1.Read()
                    ' The count restarts for each year row, so TOTAL03 reflects only that row's
                    ' flags. It ranges from 0 to 18.
                    Dim ChkCnt As Integer = 0
                    '地単有無更新
                    STRsql = " UPDATE 地単有無表"
                    STRsql = STRsql & " SET "

                    ' Each flag FLG0301 to FLG0318 is 1 when Exist finds a 退職振替 row with this
                    ' row's NENDO, TCD and HCD and the given KBN and DIV, and 0 otherwise. The
                    ' flag number is 0301 + (KBN-1)*6 + DIV; for example KBN 3, DIV 0 gives
                    ' FLG0313.
                    STRsql = STRsql & " FLG0301 = "
                    '日別①点数表
                    If Exist(1, "退職振替", "HCD", "NENDO = '" & dr1("tb1_NENDO") & "' And TCD = " & dr1("tb1_TCD") & " And HCD = " & dr1("tb1_HCD") & " And KBN = 1 And DIV = 0") Then
                        STRsql = STRsql & "1"
                        ChkCnt += 1
                    Else
                        STRsql = STRsql & "0"
                    End If
                    STRsql = STRsql & ",FLG0302 = "
                    '実日数①点数表
                    If Exist(1, "退職振替", "HCD", "NENDO = '" & dr1("tb1_NENDO") & "' And TCD = " & dr1("tb1_TCD") & " And HCD = " & dr1("tb1_HCD") & " And KBN = 1 And DIV = 1") Then
                        STRsql = STRsql & "1"
                        ChkCnt += 1
                    Else
                        STRsql = STRsql & "0"
                    End If
                    STRsql = STRsql & ",FLG0303 = "
                    '点数①点数表
                    If Exist(1, "退職振替", "HCD", "NENDO = '" & dr1("tb1_NENDO") & "' And TCD = " & dr1("tb1_TCD") & " And HCD = " & dr1("tb1_HCD") & " And KBN = 1 And DIV = 2") Then
                        STRsql = STRsql & "1"
                        ChkCnt += 1
                    Else
                        STRsql = STRsql & "0"
                    End If
                    STRsql = STRsql & ",FLG0304 = "
                    '日別④費用額集計表
                    If Exist(1, "退職振替", "HCD", "NENDO = '" & dr1("tb1_NENDO") & "' And TCD = " & dr1("tb1_TCD") & " And HCD = " & dr1("tb1_HCD") & " And KBN = 1 And DIV = 3") Then
                        STRsql = STRsql & "1"
                        ChkCnt += 1
                    Else
                        STRsql = STRsql & "0"
                    End If
                    STRsql = STRsql & ",FLG0305 = "
                    '点数④費用額集計表
                    If Exist(1, "退職振替", "HCD", "NENDO = '" & dr1("tb1_NENDO") & "' And TCD = " & dr1("tb1_TCD") & " And HCD = " & dr1("tb1_HCD") & " And KBN = 1 And DIV = 4") Then
                        STRsql = STRsql & "1"
                        ChkCnt += 1
                    Else
                        STRsql = STRsql & "0"
                    End If
                    STRsql = STRsql & ",FLG0306 = "
                    '費用額内訳表
                    If Exist(1, "退職振替", "HCD", "NENDO = '" & dr1("tb1_NENDO") & "' And TCD = " & dr1("tb1_TCD") & " And HCD = " & dr1("tb1_HCD") & " And KBN = 1 And DIV = 5") Then
                        STRsql = STRsql & "1"
                        ChkCnt += 1
                    Else
                        STRsql = STRsql & "0"
                    End If
                    ' The ",FLGxxxx = " prefix is appended before each test, so the SET list stays
                    ' comma-separated whichever branch is taken.
                    STRsql = STRsql & ",FLG0307 = "

                    '日別②点数表
                    If Exist(1, "退職振替", "HCD", "NENDO = '" & dr1("tb1_NENDO") & "' And TCD = " & dr1("tb1_TCD") & " And HCD = " & dr1("tb1_HCD") & " And KBN = 2 And DIV = 0") Then
                        STRsql = STRsql & "1"
                        ChkCnt += 1
                    Else
                        STRsql = STRsql & "0"
                    End If
                    STRsql = STRsql & ",FLG0308 = "
                    '実日数②点数表
                    If Exist(1, "退職振替", "HCD", "NENDO = '" & dr1("tb1_NENDO") & "' And TCD = " & dr1("tb1_TCD") & " And HCD = " & dr1("tb1_HCD") & " And KBN = 2 And DIV = 1") Then
                        STRsql = STRsql & "1"
                        ChkCnt += 1
                    Else
                        STRsql = STRsql & "0"
                    End If
                    STRsql = STRsql & ",FLG0309 = "
                    '点数②点数表
                    If Exist(1, "退職振替", "HCD", "NENDO = '" & dr1("tb1_NENDO") & "' And TCD = " & dr1("tb1_TCD") & " And HCD = " & dr1("tb1_HCD") & " And KBN = 2 And DIV = 2") Then
                        STRsql = STRsql & "1"
                        ChkCnt += 1
                    Else
                        STRsql = STRsql & "0"
                    End If
                    STRsql = STRsql & ",FLG0310 = "
                    '日別⑨費用額集計表
                    If Exist(1, "退職振替", "HCD", "NENDO = '" & dr1("tb1_NENDO") & "' And TCD = " & dr1("tb1_TCD") & " And HCD = " & dr1("tb1_HCD") & " And KBN = 2 And DIV = 3") Then
                        STRsql = STRsql & "1"
                        ChkCnt += 1
                    Else
                        STRsql = STRsql & "0"
                    End If
                    STRsql = STRsql & ",FLG0311 = "
                    '点数⑨費用額集計表
                    If Exist(1, "退職振替", "HCD", "NENDO = '" & dr1("tb1_NENDO") & "' And TCD = " & dr1("tb1_TCD") & " And HCD = " & dr1("tb1_HCD") & " And KBN = 2 And DIV = 4") Then
                        STRsql = STRsql & "1"
                        ChkCnt += 1
                    Else
                        STRsql = STRsql & "0"
                    End If
                    STRsql = STRsql & ",FLG0312 = "
                    '費用額内訳表
                    If Exist(1, "退職振替", "HCD", "NENDO = '" & dr1("tb1_NENDO") & "' And TCD = " & dr1("tb1_TCD") & " And HCD = " & dr1("tb1_HCD") & " And KBN = 2 And DIV = 5") Then
                        STRsql = STRsql & "1"
                        ChkCnt += 1
                    Else
                        STRsql = STRsql & "0"
                    End If
                    ' Third group: KBN 3, with DIV 0 to 5 mapped to FLG0313 to FLG0318.
                    STRsql = STRsql & ",FLG0313 = "

                    If Exist(1, "退職振替", "HCD", "NENDO = '" & dr1("tb1_NENDO") & "' And TCD = " & dr1("tb1_TCD") & " And HCD = " & dr1("tb1_HCD") & " And KBN = 3 And DIV = 0") Then
                        STRsql = STRsql & "1"
                        ChkCnt += 1
                    Else
                        STRsql = STRsql & "0"
                    End If
                    STRsql = STRsql & ",FLG0314 = "
                    If Exist(1, "退職振替", "HCD", "NENDO = '" & dr1("tb1_NENDO") & "' And TCD = " & dr1("tb1_TCD") & " And HCD = " & dr1("tb1_HCD") & " And KBN = 3 And DIV = 1") Then
                        STRsql = STRsql & "1"
                        ChkCnt += 1
                    Else
                        STRsql = STRsql & "0"
                    End If
                    STRsql = STRsql & ",FLG0315 = "
                    If Exist(1, "退職振替", "HCD", "NENDO = '" & dr1("tb1_NENDO") & "' And TCD = " & dr1("tb1_TCD") & " And HCD = " & dr1("tb1_HCD") & " And KBN = 3 And DIV = 2") Then
                        STRsql = STRsql & "1"
                        ChkCnt += 1
                    Else
                        STRsql = STRsql & "0"
                    End If
                    STRsql = STRsql & ",FLG0316 = "
                    If Exist(1, "退職振替", "HCD", "NENDO = '" & dr1("tb1_NENDO") & "' And TCD = " & dr1("tb1_TCD") & " And HCD = " & dr1("tb1_HCD") & " And KBN = 3 And DIV = 3") Then
                        STRsql = STRsql & "1"
                        ChkCnt += 1
                    Else
                        STRsql = STRsql & "0"
                    End If
                    STRsql = STRsql & ",FLG0317 = "
                    If Exist(1, "退職振替", "HCD", "NENDO = '" & dr1("tb1_NENDO") & "' And TCD = " & dr1("tb1_TCD") & " And HCD = " & dr1("tb1_HCD") & " And KBN = 3 And DIV = 4") Then
                        STRsql = STRsql & "1"
                        ChkCnt += 1
                    Else
                        STRsql = STRsql & "0"
                    End If
                    STRsql = STRsql & ",FLG0318 = "
                    If Exist(1, "退職振替", "HCD", "NENDO = '" & dr1("tb1_NENDO") & "' And TCD = " & dr1("tb1_TCD") & " And HCD = " & dr1("tb1_HCD") & " And KBN = 3 And DIV = 5") Then
                        STRsql = STRsql & "1"
                        ChkCnt += 1
                    Else
                        STRsql = STRsql & "0"
                    End If
                    ' FLG0319 and FLG0320 are always written as 0 and never add to the count.
                    STRsql = STRsql & "   ,FLG0319 = 0"
                    STRsql = STRsql & "   ,FLG0320 = 0"
                    ' Worked example: if 退職振替 holds only (KBN 1, DIV 2) and (KBN 3, DIV 0) for
                    ' this key, then FLG0303 = 1, FLG0313 = 1, every other flag is 0, and TOTAL03
                    ' = 2. TNSJ前 later reads this value.
                    STRsql = STRsql & "   ,TOTAL03  = " & ChkCnt

                    ' The key comes from the row being read, and the NENDO value is quoted again
                    ' as text, so the update targets the same DIV 2 row that was selected.
                    STRsql = STRsql & " WHERE NENDO  ='" & dr1("tb1_NENDO") & "'"
                    STRsql = STRsql & "   AND TCD    = " & dr1("tb1_TCD")
                    STRsql = STRsql & "   AND HCD    = " & dr1("tb1_HCD")
                    STRsql = STRsql & "   AND DIV    = 2"
                    STRsql = STRsql & ";"

                    ' The update runs while dr1 is still open and reading, so all rows are handled
                    ' in a single pass.
                    _database.ExecuteSql5(STRsql, -1)
                Loop
            End If
            dr1.Dispose()
        Catch ex As Exception
            ' Wraps the error with the method name as a prefix and keeps the original as the inner
            ' exception.
            Throw New Exception("TN更新削 " & ex.Message, ex)
        Finally
            ' Runs on both the success and the error path, so the connection opened above is
            ' closed and _database disposed before the method returns or rethrows.
            _database.Disconnect()
            _database.Dispose()
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Creates the year's 'N' status row for the TCD/HCD pair only when the pair exists in 保険者マスタ
    ''' and no such row exists yet. Calling it again after the row exists inserts nothing. Returns
    ''' True or throws.
    ''' </summary>
    Function TNSJ作(gNENDO As Date, gTCD As Integer, gHCD As Integer) As Boolean
        Dim STRsql As String = ""
        Dim dr1 As OdbcDataReader = Nothing
        Try
            STRsql = "select "
            STRsql = STRsql & " tb1.TCD as tb1_TCD"
            STRsql = STRsql & ",tb1.HCD as tb1_HCD"
            STRsql = STRsql & " from 保険者マスタ as tb1"
            STRsql = STRsql & " where tb1.TCD = " & gTCD
            STRsql = STRsql & " and tb1.HCD = " & gHCD
            ' NOT EXISTS makes the insert conditional. Once a 地単状況F row with DIV 'N' exists for
            ' this year and key, the select returns nothing and the loop body never runs.
            STRsql = STRsql & " and " & " NOT EXISTS(SELECT HCD FROM 地単状況F WHERE HCD = tb1.HCD and NENDO = '" & gNENDO & "' and TCD = tb1.TCD and DIV = 'N')"
            STRsql = STRsql & ";"

            _database.Connect("kokuho")         'データベースオープン

            dr1 = _database.ExecuteSql2(STRsql, -1)               'SQL実行（Reader取得）
            If dr1.HasRows Then
                Do While dr1.Read()

                    ' The new row starts with TUKI null, all five stage flags (前処理F, 画面F, 更新F,
                    ' 印刷F, 完了F) at 0, and the check and print dates and times null.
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
                    ' NENDO is written from gNENDO through the same Date-to-text conversion that
                    ' the NOT EXISTS test uses, so the two comparisons see the same literal.
                    STRsql = STRsql & " '" & gNENDO & "'"
                    STRsql = STRsql & ",Null"
                    STRsql = STRsql & "," & dr1("tb1_TCD")
                    STRsql = STRsql & "," & dr1("tb1_HCD")
                    STRsql = STRsql & ",'N'"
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

                    _database.ExecuteSql5(STRsql, -1)

                Loop
            End If
            dr1.Dispose()
        Catch ex As Exception
            ' Same wrapping as the other methods: the method name is prefixed and the cause is
            ' kept as the inner exception.
            Throw New Exception("TNSJ作 " & ex.Message, ex)
        Finally
            _database.Disconnect()
            _database.Dispose()
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Refreshes the year's 'N' status row from the TOTAL03 count that TN更新削 stored. If the status
    ''' row does not exist, nothing is changed, and the method still returns True.
    ''' </summary>
    Function TNSJ前(gNENDO As Date, gTCD As Integer, gHCD As Integer) As Boolean
        Dim STRsql As String = ""
        Dim dr1 As OdbcDataReader = Nothing
        ' ClsCommon is used only for the Refer2 lookup of TOTAL03.
        Dim clsCom As New ClsCommon
        Try

            STRsql = " SELECT * FROM 地単状況F as t1"
            STRsql = STRsql & "  WHERE t1.NENDO ='" & gNENDO & "'"
            STRsql = STRsql & " AND t1.TCD = " & gTCD
            STRsql = STRsql & " AND t1.HCD = " & gHCD
            STRsql = STRsql & " AND DIV = 'N'"
            STRsql = STRsql & ";"

            _database.Connect("kokuho")         'データベースオープン

            dr1 = _database.ExecuteSql2(STRsql, -1)
            If dr1.HasRows Then
                Do While dr1.Read()

                    ' The lookup uses the method's parameters, not the current row's values, so
                    ' every row read gets the same count. It targets the DIV 2 row of 地単有無表, which
                    ' is the row TN更新削 writes.
                    Dim ChkCnt As Integer = Convert.ToInt32(clsCom.Refer2("地単有無表", "TOTAL03", "NENDO ='" & gNENDO & "' AND TCD = " & gTCD & " AND HCD = " & gHCD & " AND DIV = 2", ""))
                    '地単状況更新
                    STRsql = "UPDATE 地単状況F"
                    STRsql = STRsql & " SET 画面F = "
                    ' Any count above zero sets 画面F to 1, and a count of zero sets it to 0. 更新F
                    ' follows the same rule on the next lines.
                    If ChkCnt > 0 Then STRsql = STRsql & "1" Else STRsql = STRsql & "0"      '画面F
                    STRsql = STRsql & "    ,更新F = "
                    If ChkCnt > 0 Then STRsql = STRsql & "1" Else STRsql = STRsql & "0"      '更新F
                    STRsql = STRsql & "    ,印刷F = "
                    ' A finished row (完了F = 1) keeps its current 印刷F value. Otherwise 印刷F is reset
                    ' to 0.
                    If dr1("完了F") = 1 Then             '完了してれば
                        STRsql = STRsql & dr1("印刷F")   '印刷Fは今のまま
                    Else
                        STRsql = STRsql & "0"            '印刷F
                    End If
                    ' Check date and time are cleared only when no flags were found. Example: with
                    ' TOTAL03 = 2, 画面F = 1, 更新F = 1 and the check date and time are kept; with
                    ' TOTAL03 = 0, all three are reset.
                    If ChkCnt = 0 Then STRsql = STRsql & "    ,ﾁｪｯｸ日付 = Null"
                    If ChkCnt = 0 Then STRsql = STRsql & "    ,ﾁｪｯｸ時間 = Null"
                    ' Print date and time are cleared only when 完了F is 0, which pairs with
                    ' resetting 印刷F above. A finished row keeps both its print flag and its print
                    ' timestamps.
                    If dr1("完了F") = 0 Then STRsql = STRsql & "    ,印刷日付 = Null"
                    If dr1("完了F") = 0 Then STRsql = STRsql & "    ,印刷時間 = Null"

                    ' The WHERE clause rebuilds the full key from the row just read, including its
                    ' DIV value 'N', so exactly that row is updated.
                    STRsql = STRsql & " WHERE NENDO ='" & dr1("NENDO") & "'"
                    STRsql = STRsql & "   AND TCD   = " & dr1("TCD")
                    STRsql = STRsql & "   AND HCD   = " & dr1("HCD")
                    STRsql = STRsql & "   AND DIV   ='" & dr1("DIV") & "'"
                    STRsql = STRsql & ";"

                    _database.ExecuteSql5(STRsql, -1)

                Loop
            End If
            dr1.Dispose()
        Catch ex As Exception
            ' The error is wrapped with the method name, and Finally still closes and disposes
            ' _database.
            Throw New Exception("TNSJ前 " & ex.Message, ex)
        Finally
            _database.Disconnect()
            _database.Dispose()
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Unconditionally resets the year's 'N' status row: screen and update are on, print and done
    ''' are off, and all timestamps are cleared. Unlike TNSJ前, it ignores TOTAL03 and also clears
    ''' 完了F, so a finished row returns to unfinished.
    ''' </summary>
    Function TNSJ画(gNENDO As Date, gTCD As Integer, gHCD As Integer) As Boolean
        Dim STRsql As String = ""
        Dim dr1 As OdbcDataReader = Nothing
        Try
            STRsql = " SELECT * FROM 地単状況F as t1"
            STRsql = STRsql & "  WHERE t1.NENDO ='" & gNENDO & "'"
            STRsql = STRsql & " AND t1.TCD = " & gTCD
            STRsql = STRsql & " AND t1.HCD = " & gHCD
            STRsql = STRsql & " AND DIV = 'N'"
            STRsql = STRsql & ";"
            _database.Connect("kokuho")         'データベースオープン
            dr1 = _database.ExecuteSql2(STRsql, -1)
            If dr1.HasRows Then
                Do While dr1.Read()

                    '地単状況更新
                    STRsql = "UPDATE 地単状況F"
                    ' These values are fixed and do not depend on the row that was read. The
                    ' reader is used only to find the rows to update and to supply their keys.
                    STRsql = STRsql & " SET 画面F = 1"      '画面F
                    STRsql = STRsql & "    ,更新F = 1"      '更新F
                    STRsql = STRsql & "    ,印刷F = 0"      '印刷F
                    STRsql = STRsql & "    ,完了F = 0"      '完了F
                    STRsql = STRsql & "    ,ﾁｪｯｸ日付 = Null"
                    STRsql = STRsql & "    ,ﾁｪｯｸ時間 = Null"
                    STRsql = STRsql & "    ,印刷日付 = Null"
                    STRsql = STRsql & "    ,印刷時間 = Null"

                    ' The key is taken from the row being read, as in TNSJ前, so only the matching
                    ' 'N' row is affected.
                    STRsql = STRsql & " WHERE NENDO ='" & dr1("NENDO") & "'"
                    STRsql = STRsql & "   AND TCD   = " & dr1("TCD")
                    STRsql = STRsql & "   AND HCD   = " & dr1("HCD")
                    STRsql = STRsql & "   AND DIV   ='" & dr1("DIV") & "'"
                    STRsql = STRsql & ";"
                    _database.ExecuteSql5(STRsql, -1)

                Loop
            End If
            dr1.Dispose()
        Catch ex As Exception
            Throw New Exception("TNSJ画 " & ex.Message, ex)
        Finally
            ' The connection is closed and _database disposed on every exit path, so the next
            ' method opens its own connection through Connect.
            _database.Disconnect()
            _database.Dispose()
        End Try

        ' Returns True whenever the statements complete; errors reach the caller as the wrapped
        ' exception instead.
        Return True
    End Function

End Class
