' Rebuilds the JISY07WK work table for form 3-1 from the JISY08F31 rows of the current fiscal
' year, prefecture and insurer selection. The method empties the work table, reads the qualifying
' source rows, and inserts one work row per source row. Each row holds copied key columns plus
' amounts that join each DIV with its companion row at DIV+18. Those amounts come from Refer2
' lookups on JISY08KF731 and JISY08F31. FiscalYear, PrefectureNumber, InsurerNumber and _database
' are shared class state and must be set before the call.
Partial Public Class ClsKousinJ
    '更新処理

#Region "更新（様式３−１）"

    ''' <summary>
    ''' gikbn1 chooses the insurer scope: 0 keeps only InsurerNumber, 1 keeps every insurer whose
    ''' SEL is 1 in 保険者マスタ. It returns True whenever it returns normally, because any failure is
    ''' rethrown.
    ''' </summary>
    Function J060112更31(ByVal gikbn1 As Integer) As Boolean

        Dim Reader As Odbc.OdbcDataReader = Nothing
        Dim PRC_Bl As Boolean = False
        ' This runs before the Try, so the work table is emptied even when the select later fails
        ' or finds no rows.
        _database.ExecuteSql("Delete From JISY07WK")    '条件消去

        Dim sql As String
        sql = "select "
        sql = sql & " tb1.NENDO as tb1_NENDO"
        sql = sql & ",tb1.TUKI as tb1_TUKI"
        sql = sql & ",tb1.TCD as tb1_TCD"
        sql = sql & ",tb1.HCD as tb1_HCD"
        sql = sql & ",tb1.DIV as tb1_DIV"
        sql = sql & ",tb1.CHKKEY as tb1_CHKKEY"
        sql = sql & ",tb1.J0001 as tb1_J0001"
        sql = sql & ",tb1.J0002 as tb1_J0002"
        sql = sql & ",tb1.J0003 as tb1_J0003"
        sql = sql & ",tb1.J0004 as tb1_J0004"
        sql = sql & ",tb1.J0010 as tb1_J0010"
        sql = sql & ",tb1.J0017 as tb1_J0017"
        sql = sql & ",tb1.J0011 as tb1_J0011"
        sql = sql & ",tb1.J0014 as tb1_J0014"
        sql = sql & " from JISY08F31 as tb1"
        sql = sql & "  where tb1.NENDO =  '" & FiscalYear & "' "
        sql = sql & " and  tb1.TCD =  " & PrefectureNumber.ToString & " "
        sql = sql & " and  ((tb1.HCD =  " & InsurerNumber.ToString & " "
        ' gikbn1 is written into the SQL as a literal, so exactly one branch of the OR can be true
        ' for 0 or 1. Any other value matches neither branch and selects nothing.
        sql = sql & " and   " & gikbn1.ToString & " = 0) or ( "
        sql = sql & "(select SEL from 保険者マスタ where "
        sql = sql & " TCD = tb1.TCD "
        sql = sql & " and  HCD = tb1.HCD)  = 1 "
        sql = sql & " and   " & gikbn1.ToString & "= 1))"
        sql = sql & " and  tb1.J0010<>''"
        ' Only insurer numbers 300–887 and divisions 1–18 are read. Divisions 19–36 are reached
        ' only through the DIV+18 lookups below.
        sql = sql & " and  tb1.HCD between 300 and 887"
        sql = sql & " and  tb1.DIV between 01 and 18"
'add start 20140328
        '高齢者関連の処理を修正
        sql = sql & " and  (tb1.J0011<>0 or"
        sql = sql & "  ("
        sql = sql & "(select J0011 from JISY08F31 where "
        sql = sql & "  NENDO = tb1.NENDO "
        sql = sql & " and  TCD = tb1.TCD "
        sql = sql & " and  HCD = tb1.HCD"
        sql = sql & " and  DIV = tb1.DIV+18) "
        sql = sql & " <>0)) "
'add end 20140328
        Dim sqlstr As String

        Try
            'SQLの実行
            Reader = _database.ExecuteSql2(sql)
            ' With no rows the loop is skipped, the work table stays empty, and the method still
            ' returns True.
            If Reader.HasRows = True Then
                While Reader.Read = True
                    ' The value list below must stay in the same order as this column list (20
                    ' entries). Counting them, J0010 lands in J0040 and the final computed sum
                    ' lands in J0041SORT.
                    sqlstr = "insert into JISY07WK("
                    sqlstr = sqlstr & "  NENDO"        '年度
                    sqlstr = sqlstr & " ,TUKI"         '月
                    sqlstr = sqlstr & " ,TCD"          '都道府県番号
                    sqlstr = sqlstr & " ,HCD"          '保険者番号
                    sqlstr = sqlstr & " ,DIV"          '区分
                    sqlstr = sqlstr & " ,CHKKEY"       'チェックキー
                    sqlstr = sqlstr & " ,J0001"        'チェックキー１
                    sqlstr = sqlstr & " ,J0002"        'チェックキー２
                    sqlstr = sqlstr & " ,J0003"        'チェックキー３
                    sqlstr = sqlstr & " ,J0004"        'チェックキー４
                    sqlstr = sqlstr & " ,J0040"        '1-1.被保険者数(本人)
                    sqlstr = sqlstr & " ,J0041"        '1-2.被保険者数(家族)
                    sqlstr = sqlstr & " ,J0042"        '2-1.総医療費(本人)
                    sqlstr = sqlstr & " ,J0044"        '3-1.一般分調整点数額(本人)
                    sqlstr = sqlstr & " ,J0045"        '3-2.一般分調整点数額(家族)
                    sqlstr = sqlstr & " ,J0341"        '4-2.高額医療費(家族)
                    sqlstr = sqlstr & " ,J0345"        '7-2.支払対象見直し点数(家族)
                    sqlstr = sqlstr & " ,J0641"        '特例調整後(本人)
                    sqlstr = sqlstr & " ,J0645"        '特例調整後(家族)
                    sqlstr = sqlstr & " ,J0041SORT"        'ソート用(家族)
                    sqlstr = sqlstr & ")"
                    sqlstr = sqlstr & " values("
                    sqlstr = sqlstr & " '" & Reader("tb1_NENDO") & "'"
                    ' IIf evaluates both branches, but only the chosen one is used. A DBNull month
                    ' becomes SQL null and any other month is quoted.
                    sqlstr = sqlstr & "," & IIf(IsDBNull(Reader("tb1_TUKI")),
                        "null", "'" & Reader("tb1_TUKI") & "'")
                    sqlstr = sqlstr & "," & Reader("tb1_TCD").ToString
                    sqlstr = sqlstr & "," & Reader("tb1_HCD").ToString
                    sqlstr = sqlstr & ",'" & Reader("tb1_DIV") & "'"
                    ' Doubling single quotes keeps text values containing an apostrophe from
                    ' ending the SQL literal early.
                    sqlstr = sqlstr & ",'" & Reader("tb1_CHKKEY").ToString.Replace("'", "''") & "'"
                    sqlstr = sqlstr & ",'" & Reader("tb1_J0001").ToString.Replace("'", "''") & "'"
                    sqlstr = sqlstr & ",'" & Reader("tb1_J0002").ToString.Replace("'", "''") & "'"
                    sqlstr = sqlstr & ",'" & Reader("tb1_J0003").ToString.Replace("'", "''") & "'"
                    sqlstr = sqlstr & ",'" & Reader("tb1_J0004").ToString.Replace("'", "''") & "'"
                    ' J0010 goes into J0040, the insured count for the main person.
                    sqlstr = sqlstr & ",'" & Reader("tb1_J0010").ToString.Replace("'", "''") & "'"

'add start 20140328
                    '高齢者関連の処理を修正（J31.0117参照時にDIV+18参照が必要）
                    sqlstr = sqlstr & "," & Refer2("JISY08KF731", "J0011-J0014", _
                        "NENDO = '" & Reader("tb1_NENDO") & "'" & _
                        " And " & _
                        "TCD" & " = " & Reader("tb1_TCD") & " And " & _
                        "HCD" & " = " & Reader("tb1_HCD") & " And " & _
                        "DIV" & " = " & Reader("tb1_DIV") & " And " & _
                        "KBN" & " = " & "'7314'", "") + _
                        Refer2("JISY08KF731", "J0011-J0014", _
                        "NENDO = '" & Reader("tb1_NENDO") & "'" & _
                        " And " & _
                        "TCD" & " = " & Reader("tb1_TCD") & " And " & _
                        "HCD" & " = " & Reader("tb1_HCD") & " And " & _
                        "DIV" & " = " & Reader("tb1_DIV") + 18 & " And " & _
                        "KBN" & " = " & "'7314'", "")
'add end 20140328
                    sqlstr = sqlstr & ",0"
                    ' Adding 0 turns the late-bound J0017 value into a number before it is quoted
                    ' for J0044. J0042 before it and J0045 after it are written as fixed zeros.
                    sqlstr = sqlstr & ",'" & Reader("tb1_J0017") + 0 & "'"
                    sqlstr = sqlstr & ",0"

'add start 20140328
                    '高齢者関連の処理を修正（J31.0117参照時にDIV+18参照が必要）
                    sqlstr = sqlstr & "," & Refer2("JISY08KF731", "J0011-J0014", _
                        "NENDO = '" & Reader("tb1_NENDO") & "'" & _
                        " And " & _
                        "TCD" & " = " & Reader("tb1_TCD") & " And " & _
                        "HCD" & " = " & Reader("tb1_HCD") & " And " & _
                        "DIV" & " = " & Reader("tb1_DIV") & " And " & _
                        "KBN" & " = " & "'7315'", "") + _
                        Refer2("JISY08KF731", "J0011-J0014", _
                        "NENDO = '" & Reader("tb1_NENDO") & "'" & _
                        " And " & _
                        "TCD" & " = " & Reader("tb1_TCD") & " And " & _
                        "HCD" & " = " & Reader("tb1_HCD") & " And " & _
                        "DIV" & " = " & Reader("tb1_DIV") + 18 & " And " & _
                        "KBN" & " = " & "'7315'", "")
'add end 20140328
                    sqlstr = sqlstr & ",0"

'add start 20140328
                    '高齢者関連の処理を修正（J31.0117参照時にDIV+18参照が必要）
                    sqlstr = sqlstr & "," & Refer2("JISY08KF731", "J0011-J0014", _
                        "NENDO = '" & Reader("tb1_NENDO") & "'" & _
                        " And " & _
                        "TCD" & " = " & Reader("tb1_TCD") & " And " & _
                        "HCD" & " = " & Reader("tb1_HCD") & " And " & _
                        "DIV" & " = " & Reader("tb1_DIV") & " And " & _
                        "KBN" & " = " & "'7316'", "") + _
                        Refer2("JISY08KF731", "J0011-J0014", _
                        "NENDO = '" & Reader("tb1_NENDO") & "'" & _
                        " And " & _
                        "TCD" & " = " & Reader("tb1_TCD") & " And " & _
                        "HCD" & " = " & Reader("tb1_HCD") & " And " & _
                        "DIV" & " = " & Reader("tb1_DIV") + 18 & " And " & _
                        "KBN" & " = " & "'7316'", "")
'add end 20140328
                    sqlstr = sqlstr & ",0"
                    ' Arithmetic binds tighter than &, so the whole sum is computed before it is
                    ' appended. For example, J0011=100, J0014=30 and a DIV+18 row with
                    ' J0011−J0014=20 give 90 for J0041SORT. In each lookup here, Reader("tb1_DIV")
                    ' + 18 is also evaluated before concatenation, so DIV 5 queries DIV 23.
                    sqlstr = sqlstr & "," & Reader("tb1_J0011") - Reader("tb1_J0014") + Refer2("JISY08F31", "J0011-J0014", _
                        "NENDO = '" & Reader("tb1_NENDO") & "'" & _
                        " And " & _
                        "TCD" & " = " & Reader("tb1_TCD") & " And " & _
                        "HCD" & " = " & Reader("tb1_HCD") & " And " & _
                        "DIV" & " = " & Reader("tb1_DIV") + 18, "") + 0
                    ' Each insert is sent separately while the reader is still open, so rows
                    ' already inserted stay in place if a later row fails.
                    sqlstr = sqlstr & ");"
                    'SQL文の実行
                    _database.ExecuteSql(sqlstr)
                End While
            End If
            PRC_Bl = True
        Catch oExcept As Exception
            ' The method name is prefixed to the message and the original exception is kept as
            ' InnerException, so callers still see the root cause.
            Throw New Exception("J060112更31" & " " & oExcept.Message, oExcept)
        Finally
            ' The reader is disposed on both success and failure. It stays Nothing only if
            ' ExecuteSql2 threw before returning.
            If Reader IsNot Nothing Then
                Reader.Dispose()
            End If
        End Try
        ' PRC_Bl is set to True only after every row has been inserted.
        Return PRC_Bl
    End Function
#End Region '更新（様式３−１）

End Class
