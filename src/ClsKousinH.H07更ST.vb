' Numbers the DIV column of HENY08WK rows from 1 within each HCD group, ordered by H0042
' descending, then H0001 and H0047, updating each row by its CHKKEY; it returns True only after
' every row is written.
Partial Public Class ClsKousinH

    Public Function H07更ST() As Boolean
        Dim dr As Odbc.OdbcDataReader = Nothing
        Dim flg As Boolean = False
        Dim SSQL As String, wkSQL As String
        Dim w直順保存 As Integer = 0
        Dim w枝番 As Integer = 0

        SSQL = "select "
        SSQL &= " tb1.NENDO as tb1_NENDO"
        SSQL &= ",tb1.TCD as tb1_TCD"
        SSQL &= ",tb1.HCD as tb1_HCD"
        SSQL &= ",tb1.DIV as tb1_DIV"
        SSQL &= ",tb1.CHKKEY as tb1_CHKKEY"
        SSQL &= " from HENY08WK as tb1"
        SSQL &= " order by tb1.HCD,tb1.H0042 desc,tb1.H0001,tb1.H0047;"

        Try

            dr = _database.ExecuteSql2(SSQL)

            If dr.HasRows Then
                Do While dr.Read()
                    ' Relies on the HCD sort: a changed HCD restarts the count, so HCD values
                    ' 5,5,7 get DIV 1,2,1.
                    If w直順保存 <> dr("tb1_HCD") Then
                        w直順保存 = dr("tb1_HCD")
                        w枝番 = 1
                    Else
                        w枝番 = w枝番 + 1
                    End If

                    wkSQL = "UPDATE HENY08WK SET "
                    wkSQL &= " DIV =  " & w枝番

                    ' Doubling single quotes keeps a CHKKEY containing an apostrophe inside the
                    ' SQL string literal.
                    wkSQL += " where CHKKEY ='" & Replace(dr("tb1_CHKKEY").ToString(), "'", "''") & "';"

                    _database.ExecuteSql(wkSQL)
                Loop
            End If

            flg = True

        Catch ex As Exception
            ' Any failure leaves earlier rows already renumbered.
            Throw New Exception("H07更ST " & ex.Message, ex)

        Finally
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try
        Return flg
    End Function

End Class
