' Copies breakdown data from 附表分解F onto the matching JISY08F121 rows for the current FiscalYear,
' PrefectureNumber and InsurerNumber. 実更71F転 reads the joined rows once through an ODBC reader.
' For each row it issues a separate UPDATE keyed by PKSEQ, filling code, amount and name columns.
' The name and 調整率 are looked up in 附表事業名 through Refer and Refer2. It returns True only when the
' loop finishes without error; any failure is rethrown with the function name prefixed, and the
' reader is disposed in Finally.
Partial Public Class ClsKousin更新

    '-----------------------------------------------------------------
    '
    '      実更71F転
    '
    '-----------------------------------------------------------------
    Public Function 実更71F転() As Boolean

        ' rs starts as Nothing so the Finally block can tell whether ExecuteSql2 ever returned a
        ' reader.
        Dim rs As Odbc.OdbcDataReader = Nothing
        実更71F転 = False

        'データの取得
        Dim sqlcmd As String = "select "
        ' Columns are aliased with tb1_ and tb2_ prefixes so the reader can fetch them by distinct
        ' names, since both tables share names such as NENDO, TCD and HCD.
        sqlcmd &= " tb1.PKSEQ as tb1_PKSEQ"
        sqlcmd &= ",tb1.NENDO as tb1_NENDO"
        sqlcmd &= ",tb1.TCD as tb1_TCD"
        sqlcmd &= ",tb1.HCD as tb1_HCD"
        sqlcmd &= ",tb1.J0001 as tb1_J0001"
        sqlcmd &= ",tb1.J0002 as tb1_J0002"
        sqlcmd &= ",tb1.J0003 as tb1_J0003"
        sqlcmd &= ",tb1.J0004 as tb1_J0004"
        sqlcmd &= ",tb1.J0010 as tb1_J0010"
        sqlcmd &= ",tb1.J0011 as tb1_J0011"
        sqlcmd &= ",tb1.J0012 as tb1_J0012"
        sqlcmd &= ",tb1.J0013 as tb1_J0013"
        sqlcmd &= ",tb1.J0014 as tb1_J0014"
        sqlcmd &= ",tb1.J0015 as tb1_J0015"
        sqlcmd &= ",tb1.J0016 as tb1_J0016"
        sqlcmd &= ",tb1.J0017 as tb1_J0017"
        sqlcmd &= ",tb1.J0018 as tb1_J0018"
        sqlcmd &= ",tb1.J0019 as tb1_J0019"
        sqlcmd &= ",tb1.J0161 as tb1_J0161"

        sqlcmd &= ",tb2.大CD as tb2_大CD"
        sqlcmd &= ",tb2.中CD as tb2_中CD"
        sqlcmd &= ",tb2.小CD as tb2_小CD"
        sqlcmd &= ",tb2.F0001 as tb2_F0001"
        sqlcmd &= ",tb2.F0002 as tb2_F0002"
        sqlcmd &= ",tb2.F0003 as tb2_F0003"
        sqlcmd &= ",tb2.F0005 as tb2_F0005"
        sqlcmd &= ",tb2.F0006 as tb2_F0006"

        sqlcmd &= " from JISY08F121 as tb1"
        ' A JISY08F121 row pairs with the 附表分解F row of the same year, prefecture and insurer whose
        ' SEQ equals its DIV, so a row without such a match is never updated.
        sqlcmd &= " inner join 附表分解F as tb2 on tb1.NENDO =  tb2.NENDO and tb1.TCD =  tb2.TCD and tb1.HCD = tb2.HCD and tb1.DIV = tb2.SEQ"
        ' Only 附表分解F rows with DIV 1 are used; the year is quoted as text, while the prefecture
        ' and insurer numbers are embedded unquoted.
        sqlcmd &= " where tb1.NENDO = '" & FiscalYear & "' and tb1.TCD = " & PrefectureNumber.ToString & " and tb1.HCD = " & InsurerNumber.ToString & " and tb2.DIV = 01"

        sqlcmd &= ";"

        Try
            rs = _database.ExecuteSql2(sqlcmd, -1)
            If rs.HasRows() Then
                Do While rs.Read()

                    Dim sub_ﾈﾝﾄﾞ As Date = rs("tb1_NENDO")
                    ' The three code parts are joined into one business code, e.g. 大CD "01", 中CD
                    ' "02" and 小CD "3" give "01023" for J0001.
                    Dim sub_事業CD As String = rs("tb2_大CD") & rs("tb2_中CD") & rs("tb2_小CD")
                    ' Single quotes are doubled so the code can sit inside a quoted SQL literal.
                    Dim sub_事業CDSql As String = Replace(sub_事業CD, "'", "''")

                    '更新's
                    Dim MyUpdateSQL As String = "UPDATE JISY08F121 SET "
                    MyUpdateSQL += " J0001 =  '" & sub_事業CDSql & "'"

                    MyUpdateSQL += ",J0002 =  '" & Replace(rs("tb2_大CD").ToString(), "'", "''") & "'"
                    MyUpdateSQL += ",J0003 =  '" & Replace(rs("tb2_中CD").ToString(), "'", "''") & "'"
                    MyUpdateSQL += ",J0004 =  '" & Replace(rs("tb2_小CD").ToString(), "'", "''") & "'"
                    ' The name comes from the 区分 2 row of 附表事業名 for the same year and joined code;
                    ' the year is the Date read from NENDO, turned into text by concatenation.
                    MyUpdateSQL += ",J0010 =  '" & Replace(Refer("附表事業名", "中名称", "NENDO = '" & sub_ﾈﾝﾄﾞ & "' And 区分 = 2 And CD = '" & sub_事業CDSql & "'", ""), "'", "''") & "'"
                    ' These amounts are inserted unquoted, exactly as the reader returns them.
                    MyUpdateSQL += ",J0011 =  " & rs("tb2_F0001")
                    MyUpdateSQL += ",J0012 =  " & rs("tb2_F0002")
                    MyUpdateSQL += ",J0013 =  " & rs("tb2_F0003")
                    ' J0014 and J0161 are set to zero on every update.
                    MyUpdateSQL += ",J0014 =  " & 0
                    MyUpdateSQL += ",J0015 =  " & rs("tb2_F0005")
                    MyUpdateSQL += ",J0016 =  " & rs("tb2_F0006")
                    ' Refer2's result is inserted without quotes, so it lands in SQL as a numeric
                    ' value.
                    MyUpdateSQL += ",J0017 =  " & Refer2("附表事業名", "調整率", "NENDO = '" & sub_ﾈﾝﾄﾞ & "' And 区分 = 2 And CD = '" & sub_事業CDSql & "'", "")
                    MyUpdateSQL += ",J0161 =  " & 0

                    ' PKSEQ from the joined row selects the JISY08F121 row that was just read.
                    MyUpdateSQL += " where PKSEQ = " & rs("tb1_PKSEQ") & ";"

                    Call _database.ExecuteSql(MyUpdateSQL, -1)

                Loop
            End If
            実更71F転 = True
        Catch ex As Exception
            ' The original exception is kept as InnerException, and the message is prefixed so
            ' callers can see which step failed.
            Throw New Exception("実更71F転 " & ex.Message, ex)
        Finally
            If rs IsNot Nothing Then rs.Dispose()
        End Try

    End Function
End Class
