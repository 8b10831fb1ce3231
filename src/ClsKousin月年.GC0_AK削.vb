' Empties five tables by sending one batched SQL string of delete statements through
' _database.ExecuteSql, returning True on success.
Imports System.Web

Partial Public Class ClsKousin月年

    Public Function GC0_AK削() As Boolean
        GC0_AK削 = False
        Try
            Dim SqlCmd = "delete from GETUC0_AK;"
            SqlCmd += "delete from GETUC02_AK;"
            SqlCmd += "delete from GETUC03_AK;"
            SqlCmd += "delete from GETUC04_AK;"
            SqlCmd += "delete from GETUC05_AK;"
            _database.ExecuteSql(SqlCmd)
            GC0_AK削 = True
            Exit Function

        Catch ex As Exception
            ' Any failure is rethrown with the original as the inner exception, so the function
            ' never returns False.
            Throw New Exception("GC0削 " & ex.Message, ex)
        Finally
        End Try
    End Function


End Class
