' Rewrites the HENY09F21 rows for one fiscal year, prefecture and insurer from the 附表分解F rows
' joined to them whose DIV is 02. The method reads the join through a data reader. For each row it
' runs an UPDATE keyed on PKSEQ that copies the three code parts, their concatenation, four F
' columns and two values looked up in 附表事業名. It returns True once every row has been processed,
' and it disposes the reader in Finally whether or not an error occurs.
Partial Public Class ClsKousin更新
    Public Function 変更82F転() As Boolean
        Dim drHENY09F21 As System.Data.Odbc.OdbcDataReader = Nothing
        Dim bReturn As Boolean = False
        Dim MySQL As String = "select "
        MySQL += " tb1.PKSEQ as tb1_PKSEQ"
        MySQL += ",tb1.NENDO as tb1_NENDO"
        MySQL += ",tb1.TCD as tb1_TCD"
        MySQL += ",tb1.HCD as tb1_HCD"
        MySQL += ",tb1.H0001 as tb1_H0001"
        MySQL += ",tb1.H0002 as tb1_H0002"
        MySQL += ",tb1.H0003 as tb1_H0003"
        MySQL += ",tb1.H0004 as tb1_H0004"
        MySQL += ",tb1.H0010 as tb1_H0010"
        MySQL += ",tb1.H0011 as tb1_H0011"
        MySQL += ",tb1.H0012 as tb1_H0012"
        MySQL += ",tb1.H0013 as tb1_H0013"
        MySQL += ",tb1.H0014 as tb1_H0014"
        MySQL += ",tb1.H0015 as tb1_H0015"
        MySQL += ",tb1.H0016 as tb1_H0016"
        MySQL += ",tb1.H0017 as tb1_H0017"
        MySQL += ",tb1.H0018 as tb1_H0018"
        MySQL += ",tb1.H0019 as tb1_H0019"
        MySQL += ",tb1.H0161 as tb1_H0161"
        MySQL += ",tb2.大CD as tb2_大CD"
        MySQL += ",tb2.中CD as tb2_中CD"
        MySQL += ",tb2.小CD as tb2_小CD"
        MySQL += ",tb2.F0001 as tb2_F0001"
        MySQL += ",tb2.F0002 as tb2_F0002"
        MySQL += ",tb2.F0003 as tb2_F0003"
        MySQL += ",tb2.F0005 as tb2_F0005"
        MySQL += ",tb2.F0006 as tb2_F0006"
        MySQL += " from HENY09F21 as tb1"
        ' tb1.DIV is matched against tb2.SEQ, so each HENY09F21 row pairs with the 附表分解F rows
        ' whose SEQ equals its DIV.
        MySQL += " inner join 附表分解F as tb2 on tb1.NENDO =  tb2.NENDO and tb1.TCD =  tb2.TCD and tb1.HCD = tb2.HCD and tb1.DIV = tb2.SEQ"
        MySQL += " where tb1.NENDO = '" & FiscalYear & "' and tb1.TCD = " & PrefectureNumber.ToString() & " and tb1.HCD = " & InsurerNumber.ToString() & " and tb2.DIV = 02"
        MySQL += ";"
        Try
            drHENY09F21 = _database.ExecuteSql2(MySQL, -1)
            ' With no matching rows no update runs, and the method still returns True.
            If drHENY09F21.HasRows Then
                While drHENY09F21.Read()

                    Dim MySQL更新 As String

                    ' The year is read as a Date, and this Date's string conversion is what
                    ' appears in the lookup filters below.
                    Dim dtNENDO As Date = drHENY09F21("tb1_NENDO")
                    ' For example, 大CD "01", 中CD "02" and 小CD "03" give "010203", the CD key for
                    ' both lookups.
                    Dim strCD As String = drHENY09F21("tb2_大CD") & drHENY09F21("tb2_中CD") & drHENY09F21("tb2_小CD")

                    MySQL更新 = "UPDATE HENY09F21 SET "
                    ' Single quotes are doubled so the text stays inside its SQL literal.
                    MySQL更新 += " H0001 =  '" & Replace(drHENY09F21("tb2_大CD") & drHENY09F21("tb2_中CD") & drHENY09F21("tb2_小CD"), "'", "''") & "'"
                    MySQL更新 += ",H0002 =  '" & Replace(drHENY09F21("tb2_大CD").ToString(), "'", "''") & "'"
                    MySQL更新 += ",H0003 =  '" & Replace(drHENY09F21("tb2_中CD").ToString(), "'", "''") & "'"
                    MySQL更新 += ",H0004 =  '" & Replace(drHENY09F21("tb2_小CD").ToString(), "'", "''") & "'"
                    MySQL更新 += ",H0010 =  '" & Replace(Refer("附表事業名", "中名称", "NENDO = '" & dtNENDO & "' And 区分 = 1 And CD = '" & strCD & "'", ""), "'", "''") & "'"
                    ' The numeric F values go into the SQL unquoted.
                    MySQL更新 += ",H0011 =  " & drHENY09F21("tb2_F0001")
                    MySQL更新 += ",H0012 =  " & drHENY09F21("tb2_F0002")
                    MySQL更新 += ",H0013 =  " & drHENY09F21("tb2_F0003")
                    ' H0014 is set to 0 for every row.
                    MySQL更新 += ",H0014 =  " & 0
                    MySQL更新 += ",H0015 =  " & drHENY09F21("tb2_F0005")
                    MySQL更新 += ",H0016 =  " & drHENY09F21("tb2_F0006")
                    ' Refer2 supplies 調整率 for the same year and code, inserted as an unquoted
                    ' number.
                    MySQL更新 += ",H0017 =  " & Refer2("附表事業名", "調整率", "NENDO = '" & dtNENDO & "' And 区分 = 1 And CD = '" & strCD & "'", "")
                    MySQL更新 += " where PKSEQ = " & drHENY09F21("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(MySQL更新, -1)
                End While
            End If
            bReturn = True

        Catch ex As Exception
            ' The message gets the method name as a prefix, and the original exception is kept as
            ' the inner exception.
            Throw New Exception("変更82F転 " & ex.Message, ex)
        Finally
            If drHENY09F21 IsNot Nothing Then
                drHENY09F21.Dispose()
            End If
        End Try
        Return bReturn
    End Function
End Class
