Imports BRINOVAN

''' <summary>
''' OdbcDatabase：呼出し側が Try/Catch で受ける例外と、読み書きの往復。
''' （ODBCINI は scripts/test.sh が設定する）
''' </summary>
Public Class OdbcDatabaseTest

    <Fact>
    Public Sub 失敗したSQLは例外になり接続は次の文を受ける()
        Dim db As New OdbcDatabase
        db.Connect("kokuho", "kokuho", "kokuho", -1)
        Try
            ' ThrowsAny accepts any exception type. The select that follows, on the same
            ' connection, shows the failure did not leave the connection unusable.
            Assert.ThrowsAny(Of Exception)(Function() db.ExecuteSql("update 無いテーブル set a = 1", -1))
            Dim ds As DataSet = db.ExecuteSql3("select TNM from 都道府県ﾏｽﾀ where TCD = 5", -1)
            Assert.Equal("秋田県", ds.Tables(0).Rows(0)(0))
        Finally
            ' Disconnect runs even after a failed assertion.
            db.Disconnect()
        End Try
    End Sub

    <Fact>
    Public Sub 取り消したトランザクションは書込みを残さない()
        Dim db As New OdbcDatabase
        db.Connect()
        Try
            db.BeginTransaction()
            ' ExecuteSql5 returns the affected row count, and TCD 5 matches exactly one row.
            Assert.Equal(1, db.ExecuteSql5("update 都道府県ﾏｽﾀ set TNM = 'X' where TCD = 5", -1))
            db.RollbackTransaction()
            ' The reader is read after the rollback, so 秋田県 proves the X was discarded. Using
            ' closes it before Disconnect.
            Using dr As Odbc.OdbcDataReader = db.ExecuteSql2("select TNM from 都道府県ﾏｽﾀ where TCD = 5")
                Assert.True(dr.Read())
                Assert.Equal("秋田県", dr("TNM"))
            End Using
        Finally
            db.Disconnect()
        End Try
    End Sub

End Class
