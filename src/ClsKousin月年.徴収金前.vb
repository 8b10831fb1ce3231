' For the one insurer given by PrefectureCode and InsurerNumber, makes sure a 徴収金 row exists for
' YearMonth and the given DIV. It first reads the insurer from 保険者マスタ, but only if no such row
' exists yet. It then inserts one with FiscalYear, SEL 0 and today's date.
Partial Public Class ClsKousin月年

    Public Function 徴収金前(ByVal gDIV As Integer) As Boolean
        Dim dr As Odbc.OdbcDataReader = Nothing
        Dim ret As Boolean = Nothing

        Dim strSQL As String
        strSQL = "select "
        strSQL &= " tb1.TCD as tb1_TCD"
        strSQL &= ",tb1.HCD as tb1_HCD"
        strSQL &= " from 保険者マスタ as tb1"
        strSQL &= " where tb1.TCD = " & PrefectureCode & " and tb1.HCD = " & InsurerNumber
        ' NOT EXISTS returns the master row only while no matching 徴収金 row exists, so a rerun adds
        ' no duplicate; an insurer missing from 保険者マスタ gets nothing inserted.
        strSQL &= " and NOT EXISTS(select TUKI from 徴収金 where TUKI = '" & YearMonth & "' and TCD = tb1.TCD and HCD = tb1.HCD and DIV = " & gDIV & ")"
        strSQL &= ";"

        Try
            dr = _database.ExecuteSql2(strSQL)
            If dr.HasRows Then
                Do While dr.Read()
                    Dim insertSql As String
                    insertSql = "insert into 徴収金("
                    insertSql &= "  NENDO"
                    insertSql &= " ,TUKI"
                    insertSql &= " ,TCD"
                    insertSql &= " ,HCD"
                    insertSql &= " ,DIV"
                    insertSql &= " ,SEL"
                    insertSql &= " ,CDATE"
                    insertSql &= ")"
                    insertSql &= " values("
                    insertSql &= " '" & FiscalYear & "'"
                    insertSql &= ",'" & YearMonth & "'"
                    ' TCD and HCD come from the selected master row and are written unquoted, as
                    ' numbers.
                    insertSql &= "," & dr("tb1_TCD")
                    insertSql &= "," & dr("tb1_HCD")
                    insertSql &= "," & gDIV
                    insertSql &= "," & 0
                    insertSql &= ",'" & Now.ToString("yyyy/MM/dd") & "'"
                    insertSql &= ");"
                    _database.ExecuteSql(insertSql)
                Loop
            End If
            ' The result is True or an exception; False is never returned.
            ret = True
        Catch ex As Exception
            ' The message is prefixed with the method name, and the original is kept as the inner
            ' exception.
            Throw New Exception("徴収金前 " & ex.Message, ex)
        Finally
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try

        Return ret
    End Function
End Class
