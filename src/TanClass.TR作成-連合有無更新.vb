Partial Public Class TanClass
    Inherits System.Web.UI.Page

    ' *************************************************************
    '*　機能：地単有無表　連合会レコード作成（DIV = 0）
    '*　引数：１）年月
    '*　　　：２）地単コード
    '*　　　：３）保険者コード
    '*　戻値：０）正常：True  , 異常：例外
    '*　備考：保険者マスタにあり、その月の DIV = 0 行がまだ無いときだけ作成する
    '*************************************************************
    Public Function TR作成(gTUKI As Date, gTCD As Integer, gHCD As Integer) As Boolean
        ' Failures from 有無表作成 are rethrown with this method's name prefixed and the original as
        ' inner exception, so callers get True or an exception, never False.
        Try
            有無表作成("TUKI", gTUKI, gTCD, gHCD, 0)
        Catch ex As Exception
            Throw New Exception("TR作成 " & ex.Message, ex)
        End Try
        Return True
    End Function

    ' *************************************************************
    '*　機能：地単有無表　年次レコード作成（DIV = 2）
    '*　引数：１）年度
    '*　　　：２）地単コード
    '*　　　：３）保険者コード
    '*　戻値：０）正常：True  , 異常：例外
    '*　備考：保険者マスタにあり、その年度の DIV = 2 行がまだ無いときだけ作成する
    '*************************************************************
    Public Function TN作成(gNENDO As Date, gTCD As Integer, gHCD As Integer) As Boolean
        ' The same helper is keyed on NENDO with DIV 2, which creates the yearly row whose FLG03
        ' flags and TOTAL03 TN更新削 later recomputes.
        Try
            有無表作成("NENDO", gNENDO, gTCD, gHCD, 2)
        Catch ex As Exception
            Throw New Exception("TN作成 " & ex.Message, ex)
        End Try
        Return True
    End Function

    ' 地単有無表の1行（フラグ・総数 0）を作成する。pKey は "TUKI"（月次・連合会）か "NENDO"（年次）で、
    ' もう一方の列は Null のまま。
    Private Sub 有無表作成(pKey As String, pDate As Date, gTCD As Integer, gHCD As Integer, pDIV As Integer)
        Dim STRsql As String = ""
        Dim dr1 As OdbcDataReader = Nothing
        Try
            STRsql = "select "
            STRsql = STRsql & " tb1.TCD as tb1_TCD"
            STRsql = STRsql & ",tb1.HCD as tb1_HCD"
            STRsql = STRsql & " from 保険者マスタ as tb1"
            STRsql = STRsql & " where tb1.TCD = ?"
            STRsql = STRsql & " and tb1.HCD = ?"
            ' pKey is joined into the SQL as text and names the column compared with the date, so
            ' it must be a real column of 地単有無表, such as "TUKI" or "NENDO"; values go through ?
            ' markers instead.
            STRsql = STRsql & " and " & " NOT EXISTS(SELECT HCD FROM 地単有無表 WHERE HCD = tb1.HCD and " & pKey & " = ? and TCD = tb1.TCD and DIV = ?)"
            STRsql = STRsql & ";"

            _database.Connect("kokuho")         'データベースオープン

            ' ODBC ? markers are positional, so the arguments follow the text order: TCD and HCD
            ' for the master filter, then the date and DIV inside NOT EXISTS. Reordering the SQL
            ' means reordering these.
            dr1 = _database.ExecuteSql2(STRsql, -1, gTCD, gHCD, pDate, pDIV)               'SQL実行（Reader取得）
            If dr1.HasRows Then
                Do While dr1.Read()
                    STRsql = "INSERT INTO 地単有無表"
                    STRsql = STRsql & "  ("
                    STRsql = STRsql & "   " & pKey
                    STRsql = STRsql & "  ,TCD"
                    STRsql = STRsql & "  ,HCD"
                    STRsql = STRsql & "  ,DIV"
                    ' The column list has 10 FLG01, 60 FLG02 and 20 FLG03 flags plus three totals,
                    ' which is 93 columns after the four key columns.
                    For i As Integer = 1 To 10
                        STRsql = STRsql & "  ,FLG01" & i.ToString("00")
                    Next
                    For i As Integer = 1 To 60
                        STRsql = STRsql & "  ,FLG02" & i.ToString("00")
                    Next
                    For i As Integer = 1 To 20
                        STRsql = STRsql & "  ,FLG03" & i.ToString("00")
                    Next
                    STRsql = STRsql & "  ,TOTAL01"
                    STRsql = STRsql & "  ,TOTAL02"
                    STRsql = STRsql & "  ,TOTAL03"
                    STRsql = STRsql & ") Values ("
                    STRsql = STRsql & " ?"
                    STRsql = STRsql & ",?"
                    STRsql = STRsql & ",?"
                    STRsql = STRsql & ",?"
                    ' フラグと総数は 0 で作成し、更新処理（TR更新・TG更新・TN更新）で設定する
                    For i As Integer = 1 To 93
                        STRsql = STRsql & ",0"
                    Next
                    STRsql = STRsql & ")"
                    STRsql = STRsql & ";"

                    ' The four ? markers take the date for the pKey column, then TCD and HCD from
                    ' the master row just read, then DIV.
                    _database.ExecuteSql(STRsql, -1, pDate, dr1("tb1_TCD"), dr1("tb1_HCD"), pDIV)
                Loop
            End If
            dr1.Dispose()
        Finally
            _database.Disconnect()
            _database.Dispose()
        End Try
    End Sub

    ' *************************************************************
    '*　機能：地単有無表　連合会フラグ更新（DIV = 0）
    '*　引数：１）年月
    '*　　　：２）地単コード
    '*　　　：３）保険者コード
    '*　戻値：０）正常：True  , 異常：例外
    '*　備考：FLG0101～FLG0105 は TFPDDATA の DIV 1（一般）、2（70一）、3（70現）、4（未就）、5（前期）の有無
    '*************************************************************
    Public Function TR更新(gTUKI As Date, gTCD As Integer, gHCD As Integer) As Boolean
        ' The same month is passed as both start and end, so the inclusive BETWEEN in 連合有無更新
        ' covers exactly one TUKI.
        Try
            連合有無更新(gTUKI, gTUKI, gTCD, gHCD)
        Catch ex As Exception
            Throw New Exception("TR更新 " & ex.Message, ex)
        End Try
        Return True
    End Function

    ' *************************************************************
    '*　機能：地単有無表　連合会フラグ更新（DIV = 0、年月の範囲）
    '*　備考：削除処理の後、範囲内の DIV = 0 行のフラグを付け直す
    '*************************************************************
    Public Function TR更新削(gSTUKI As Date, gETUKI As Date, gTCD As Integer, gHCD As Integer) As Boolean
        Try
            連合有無更新(gSTUKI, gETUKI, gTCD, gHCD)
        Catch ex As Exception
            Throw New Exception("TR更新削 " & ex.Message, ex)
        End Try
        Return True
    End Function

    ' 年月 pSTUKI ～ pETUKI（1か月なら同じ年月）の DIV = 0 行
    Private Sub 連合有無更新(pSTUKI As Date, pETUKI As Date, gTCD As Integer, gHCD As Integer)
        Dim sql As String = ""
        Dim dbReader As OdbcDataReader = Nothing
        Try
            sql = "select "
            sql += " tb1.TUKI as tb1_TUKI"
            sql += ",tb1.TCD as tb1_TCD"
            sql += ",tb1.HCD as tb1_HCD"
            sql += " from 地単有無表 as tb1"
            ' BETWEEN includes both ends, and only DIV 0 rows are selected, so year rows (DIV 2)
            ' are never touched here.
            sql += " where tb1.TUKI between ? and ? and tb1.TCD = ? and tb1.HCD = ? and tb1.DIV = 0"
            sql += ";"

            _database.Connect("kokuho")

            dbReader = _database.ExecuteSql2(sql, -1, pSTUKI, pETUKI, gTCD, gHCD)
            If dbReader.HasRows Then
                Do While dbReader.Read()
                    ' The count restarts for each row, so TOTAL01 counts only that month's flags.
                    Dim iTotal01 As Integer = 0
                    sql = " UPDATE 地単有無表"
                    sql += " SET "
                    ' FLG01nn（nn = 1～5）は TFPDDATA の DIV = nn の行があれば 1
                    For wDIV As Integer = 1 To 5
                        ' A comma goes before every assignment except the first, or the SET list
                        ' becomes invalid.
                        If wDIV > 1 Then sql += ","
                        sql += "FLG01" & wDIV.ToString("00") & " = "
                        ' This condition is built as text, so TUKI goes through VB's
                        ' Date-to-string conversion under the current culture, while the UPDATE
                        ' below binds it as a parameter.
                        If Exist(1, "TFPDDATA", "HCD", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = " & wDIV) = True Then
                            sql += "1"
                            iTotal01 = iTotal01 + 1
                        Else
                            sql += "0"
                        End If
                    Next
                    ' FLG0106 to FLG0110 are always reset to 0 and never counted, so TOTAL01
                    ' ranges from 0 to 5.
                    sql += ",FLG0106 = 0"
                    sql += ",FLG0107 = 0"
                    sql += ",FLG0108 = 0"
                    sql += ",FLG0109 = 0"
                    sql += ",FLG0110 = 0"
                    sql += "   ,TOTAL01  = ?"
                    sql &= " WHERE TUKI  = ?"
                    sql &= "   AND TCD   = ?"
                    sql &= "   AND HCD   = ?"
                    sql += "   AND DIV   = 0"
                    sql += ";"

                    ' The arguments match the ? markers in order: TOTAL01 in SET, then TUKI, TCD
                    ' and HCD in WHERE, which identify the row just read.
                    _database.ExecuteSql(sql, -1, iTotal01, dbReader("tb1_TUKI"), dbReader("tb1_TCD"), dbReader("tb1_HCD"))
                Loop
            End If
            dbReader.Dispose()
        Finally
            _database.Disconnect()
            _database.Dispose()
        End Try
    End Sub

End Class
