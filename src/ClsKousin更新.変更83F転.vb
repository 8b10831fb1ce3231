Partial Public Class ClsKousin更新

    Public Function 変更83F転() As Boolean
        Dim dr As Odbc.OdbcDataReader = Nothing
        Const errMsg = "変更83F転"
        Dim rtn As Boolean = False
        Dim sql As String = "select "
        sql += " tb1.PKSEQ as tb1_PKSEQ"
        sql += ",tb1.NENDO as tb1_NENDO"
        sql += ",tb1.TCD as tb1_TCD"
        sql += ",tb1.HCD as tb1_HCD"
        sql += ",tb1.H0001 as tb1_H0001"
        sql += ",tb1.H0002 as tb1_H0002"
        sql += ",tb1.H0003 as tb1_H0003"
        sql += ",tb1.H0004 as tb1_H0004"
        sql += ",tb1.H0010 as tb1_H0010"
        sql += ",tb1.H0011 as tb1_H0011"
        sql += ",tb1.H0012 as tb1_H0012"
        sql += ",tb1.H0013 as tb1_H0013"
        sql += ",tb1.H0014 as tb1_H0014"
        sql += ",tb1.H0015 as tb1_H0015"
        sql += ",tb1.H0016 as tb1_H0016"
        sql += ",tb1.H0017 as tb1_H0017"
        sql += ",tb1.H0018 as tb1_H0018"
        sql += ",tb1.H0019 as tb1_H0019"

        sql += ",tb2.大CD as tb2_大CD"
        sql += ",tb2.中CD as tb2_中CD"
        sql += ",tb2.小CD as tb2_小CD"
        sql += ",tb2.F0001 as tb2_F0001"
        sql += ",tb2.F0002 as tb2_F0002"
        sql += ",tb2.F0003 as tb2_F0003"
        sql += ",tb2.F0005 as tb2_F0005"
        sql += ",tb2.F0006 as tb2_F0006"

        sql += " from HENY09F31 as tb1"
        ' Each HENY09F31 row is paired with the 附表分解F rows of the same year, prefecture and
        ' insurer whose SEQ equals its DIV. If several such rows exist, the same PKSEQ is updated
        ' once per row and the last one read wins.
        sql += " inner join 附表分解F as tb2 on tb1.NENDO =  tb2.NENDO and tb1.TCD =  tb2.TCD and tb1.HCD = tb2.HCD and tb1.DIV = tb2.SEQ"
        sql += " where tb1.NENDO = '" & FiscalYear & "' and tb1.TCD = " & PrefectureNumber.ToString & " and tb1.HCD = " & InsurerNumber.ToString & " and tb2.DIV = 03"
        sql += ";"

        Try
            dr = _database.ExecuteSql2(sql, -1)
            If dr.HasRows Then
                While dr.Read
                    Dim sql2 As String

                    ' 年度 is typed Date, so when it is joined into the filters below it is
                    ' formatted by Visual Basic's date-to-text conversion rather than copied as
                    ' read.
                    Dim 年度 As Date = dr("tb1_NENDO")
                    ' This key is the three codes joined, for example 大CD "01", 中CD "02" and 小CD
                    ' "03" give "010203". It is the CD filter for 附表事業名 and also the value stored
                    ' in H0001.
                    Dim 大中小CD As String = dr("tb2_大CD") & dr("tb2_中CD") & dr("tb2_小CD")

                    sql2 = "UPDATE HENY09F31 SET "
                    sql2 += " H0001 =  '" & Replace(dr("tb2_大CD") & dr("tb2_中CD") & dr("tb2_小CD"), "'", "''") & "'"
                    sql2 += ",H0002 =  '" & Replace(dr("tb2_大CD").ToString(), "'", "''") & "'"
                    sql2 += ",H0003 =  '" & Replace(dr("tb2_中CD").ToString(), "'", "''") & "'"
                    sql2 += ",H0004 =  '" & Replace(dr("tb2_小CD").ToString(), "'", "''") & "'"

                    ' H0010 takes 中名称 from 附表事業名 where 区分 = 1. The result goes through
                    ' Convert.ToString and has its quotes doubled before being wrapped as text.
                    sql2 += ",H0010 =  '" & Convert.ToString(Refer("附表事業名", "中名称", "NENDO = '" & 年度 & "' And 区分 = 1 And CD = '" & 大中小CD & "'", "")).Replace("'", "''") & "'"
                    sql2 += ",H0011 =  " & dr("tb2_F0001") 'H0011 = 実施予定箇所数
                    sql2 += ",H0012 =  " & dr("tb2_F0002") 'H0012 = 事業期間
                    sql2 += ",H0013 =  " & dr("tb2_F0003") 'H0013 = 事業量
                    ' H0014 is reset to the literal 0 on every run, whatever 附表分解F holds.
                    sql2 += ",H0014 =  " & 0
                    sql2 += ",H0015 =  " & dr("tb2_F0005") 'H0015 = 事業費
                    sql2 += ",H0016 =  " & dr("tb2_F0006") 'H0016 = 単位
                    ' H0017 uses the same 附表事業名 filter as H0010 but is written unquoted, like the
                    ' F columns above.
                    sql2 += ",H0017 =  " & Refer2("附表事業名", "調整率", "NENDO = '" & 年度 & "' And 区分 = 1 And CD = '" & 大中小CD & "'", "") 'H0017 = 調整率

                    sql2 += " where PKSEQ = " & dr("tb1_PKSEQ") & ";"

                    ' Each UPDATE runs as soon as it is built, while the reader is still open. If
                    ' a later row fails, nothing in this method rolls back rows already written.
                    _database.ExecuteSql(sql2, -1)

                End While
            End If
            ' This is reached after every joined row is processed, including when there are none.
            ' A failure leaves through the exception instead.
            rtn = True
        Catch ex As Exception
            Throw New Exception(errMsg & " " & ex.Message, ex)
        Finally
            If dr IsNot Nothing Then dr.Dispose()
        End Try
        Return rtn
    End Function

End Class
