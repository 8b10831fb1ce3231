' Adds a 食事差額 row for one insurer, month and DIV, but only if that row is not already there. A
' select on 保険者マスタ, keyed by PrefectureCode and InsurerNumber, uses NOT EXISTS to drop insurers
' that already have the row. Each row that comes back gets an insert with SEL 0 and today's date.
' Set YearMonth before calling.
Imports System.Data.Odbc

Partial Public Class ClsKousin月年
    ''' <summary>
    ''' Joined into both statements in its string form, so that form is what gets matched against
    ''' TUKI.
    ''' </summary>
    Public YearMonth As Date
    Public Function 食事差額前(gDIV As Integer) As Boolean
        Dim oReader As OdbcDataReader = Nothing
        食事差額前 = False
        Dim sSQL As String
        Dim sSQLc As String
        sSQL = "select "
        sSQL += " tb1.TCD as tb1_TCD"
        sSQL += ",tb1.HCD as tb1_HCD"
        sSQL += " from 保険者マスタ as tb1"
        sSQL += " where tb1.TCD = " & PrefectureCode & " and tb1.HCD = " & InsurerNumber
        ' Because of NOT EXISTS, a second call for the same month and DIV inserts nothing.
        sSQL += " and NOT EXISTS(select TUKI from 食事差額 where TUKI = '" & YearMonth & "'"
        sSQL += " and TCD = tb1.TCD and HCD = tb1.HCD and DIV = " & gDIV & ")"
        sSQL += ";"
        Try
            oReader = _database.ExecuteSql2(sSQL)
            ' With no rows returned, the function still returns True.
            If oReader.HasRows Then
                While oReader.Read = True
                    sSQLc = "insert into 食事差額("
                    sSQLc += "  NENDO"
                    sSQLc += " ,TUKI"
                    sSQLc += " ,TCD"
                    sSQLc += " ,HCD"
                    sSQLc += " ,DIV"
                    sSQLc += " ,SEL"
                    sSQLc += " ,CDATE"
                    sSQLc += ")"
                    sSQLc += " values("
                    sSQLc += " '" & FiscalYear & "'"
                    sSQLc += ",'" & YearMonth & "'"
                    sSQLc += "," & oReader("tb1_TCD")
                    sSQLc += "," & oReader("tb1_HCD")
                    sSQLc += "," & gDIV
                    sSQLc += "," & 0
                    sSQLc += ",'" & Now.ToString("yyyy/MM/dd") & "'"
                    sSQLc += ");"
                    Call _database.ExecuteSql(sSQLc)
                End While
            End If
            食事差額前 = True
        Catch ex As Exception
            ' The new exception's message starts with the method name and keeps the first error as
            ' its inner exception.
            Throw New Exception("食事差額前 " & ex.Message, ex)
        Finally
            ' The reader is disposed even when the Catch block rethrows.
            If oReader IsNot Nothing Then oReader.Dispose()
        End Try
    End Function
End Class
