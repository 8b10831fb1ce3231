' Rewrites rows of JISY08F31 from their matching 附表分解F breakdown rows for the class's current
' FiscalYear, PrefectureNumber and InsurerNumber. One reader query pairs each target row with its
' source row, and each pair then gets its own UPDATE keyed by PKSEQ. Codes and numeric fields are
' copied across, while two more values come from 附表事業名 through Refer and Refer2. Failures are
' rethrown with the method name prefixed.
Option Explicit On

Imports System.Data.Odbc

Partial Public Class ClsKousin更新

    Public Function 実更73F転() As Boolean
        Dim rtn As Boolean = False

        Dim rs As OdbcDataReader = Nothing

        Dim sSQL As String
        ' The join pairs rows on year, TCD and HCD, plus tb1.DIV matching tb2.SEQ, so each target
        ' row meets its own breakdown line.
        sSQL = "select " &
            " tb1.PKSEQ as tb1_PKSEQ" &
            ",tb1.NENDO as tb1_NENDO" &
            ",tb1.TCD as tb1_TCD" &
            ",tb1.HCD as tb1_HCD" &
            ",tb1.J0001 as tb1_J0001" &
            ",tb1.J0002 as tb1_J0002" &
            ",tb1.J0003 as tb1_J0003" &
            ",tb1.J0004 as tb1_J0004" &
            ",tb1.J0010 as tb1_J0010" &
            ",tb1.J0011 as tb1_J0011" &
            ",tb1.J0012 as tb1_J0012" &
            ",tb1.J0013 as tb1_J0013" &
            ",tb1.J0014 as tb1_J0014" &
            ",tb1.J0015 as tb1_J0015" &
            ",tb1.J0016 as tb1_J0016" &
            ",tb1.J0017 as tb1_J0017" &
            ",tb1.J0018 as tb1_J0018" &
            ",tb1.J0019 as tb1_J0019" &
            ",tb2.大CD as tb2_大CD" &
            ",tb2.中CD as tb2_中CD" &
            ",tb2.小CD as tb2_小CD" &
            ",tb2.F0001 as tb2_F0001" &
            ",tb2.F0002 as tb2_F0002" &
            ",tb2.F0003 as tb2_F0003" &
            ",tb2.F0005 as tb2_F0005" &
            ",tb2.F0006 as tb2_F0006" &
            " from JISY08F31 as tb1" &
            " inner join 附表分解F as tb2 on tb1.NENDO =  tb2.NENDO and tb1.TCD =  tb2.TCD and tb1.HCD = tb2.HCD and tb1.DIV = tb2.SEQ"
        sSQL += " where tb1.NENDO = '" & FiscalYear & "' and tb1.TCD = " & PrefectureNumber.ToString & " and tb1.HCD = " & InsurerNumber.ToString & " and tb2.DIV = 03"
        sSQL += ";"

        Try
            rs = _database.ExecuteSql2(sSQL, -1)

            If rs.HasRows Then
                Do While rs.Read
                    Dim updSQL73旧 As String

                    Dim sDay As Date = rs.Item("tb1_NENDO")
                    ' The lookup key joins the three codes; for example 大 "01", 中 "02" and 小 "03"
                    ' give "010203".
                    Dim sCD As String = rs.Item("tb2_大CD") & rs.Item("tb2_中CD") & rs.Item("tb2_小CD")
                    updSQL73旧 = "UPDATE JISY08F31 SET "
                    ' Text values have single quotes doubled so they stay inside their SQL string
                    ' literals.
                    updSQL73旧 += " J0001 =  '" & Replace(rs.Item("tb2_大CD") & rs.Item("tb2_中CD") & rs.Item("tb2_小CD"), "'", "''") & "'"
                    updSQL73旧 += ",J0002 =  '" & Replace(rs.Item("tb2_大CD").ToString(), "'", "''") & "'"
                    updSQL73旧 += ",J0003 =  '" & Replace(rs.Item("tb2_中CD").ToString(), "'", "''") & "'"
                    updSQL73旧 += ",J0004 =  '" & Replace(rs.Item("tb2_小CD").ToString(), "'", "''") & "'"
                    updSQL73旧 += ",J0010 =  '" & Replace(Refer("附表事業名", "中名称", "NENDO = '" & CStr(sDay) & "' And 区分 = 2 And CD = '" & sCD & "'", ""), "'", "''") & "'"

                    ' These fields are added without quotes, so they go into the SQL as bare
                    ' numeric literals.
                    updSQL73旧 += ",J0011 =  " & rs.Item("tb2_F0001")
                    updSQL73旧 += ",J0012 =  " & rs.Item("tb2_F0002")
                    updSQL73旧 += ",J0013 =  " & rs.Item("tb2_F0003")
                    updSQL73旧 += ",J0014 =  " & 0
                    updSQL73旧 += ",J0015 =  " & rs.Item("tb2_F0005")
                    updSQL73旧 += ",J0016 =  " & rs.Item("tb2_F0006")
                    updSQL73旧 += ",J0017 =  " & Refer2("附表事業名", "調整率", "NENDO = '" & CStr(sDay) & "' And 区分 = 2 And CD = '" & sCD & "'", "")
                    ' PKSEQ limits each UPDATE to the single row that was just read.
                    updSQL73旧 += " where PKSEQ = " & rs.Item("tb1_PKSEQ") & ";"

                    _database.ExecuteSql(updSQL73旧, -1)
                Loop
            End If

            ' This is also reached when no rows match, so an empty selection still returns True.
            rtn = True

        Catch ex As Exception
            ' The original exception is kept as the inner exception.
            Throw New Exception("実更73F転 " & ex.Message, ex)
        Finally
            ' The reader is disposed whether the loop completes or throws.
            If rs IsNot Nothing Then rs.Dispose()
        End Try

        Return rtn
    End Function
End Class
