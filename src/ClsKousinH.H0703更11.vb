' Rebuilds the HENY08WK work table from the HENY09F11 rows for the current FiscalYear and
' PrefectureNumber. H0703更11 first empties the table. It then reads the qualifying rows through an
' ODBC reader and writes one insert per row. Each insert's amount columns are sums fetched from
' HENY08WK2 through Refer2. Text values pass through EscapeH0703Text before being placed inside
' quoted SQL literals. _database, FiscalYear, PrefectureNumber and InsurerNumber are members of
' the partial class.
Imports System.Data.Odbc

Partial Public Class ClsKousinH
    '更新用 **************************************************
    '呼び元

    Public Function H0703更11(ByVal gikbn1 As Integer) As Boolean
        Dim drMe As OdbcDataReader = Nothing
        Dim ret As Boolean = False
        Dim sql As String
        Dim sqlselect As String

        '国の査定削除
        _database.ExecuteSql("Delete From HENY08WK")

        sql = "select "
        sql = sql & " tb1.NENDO as tb1_NENDO"
        sql = sql & ",tb1.TUKI as tb1_TUKI"
        sql = sql & ",tb1.TCD as tb1_TCD"
        sql = sql & ",tb1.HCD as tb1_HCD"
        sql = sql & ",tb1.DIV as tb1_DIV"
        sql = sql & ",tb1.CHKKEY as tb1_CHKKEY"
        sql = sql & ",tb1.H0001 as tb1_H0001"
        sql = sql & ",tb1.H0002 as tb1_H0002"
        sql = sql & ",tb1.H0003 as tb1_H0003"
        sql = sql & ",tb1.H0004 as tb1_H0004"
        sql = sql & ",tb1.H0010 as tb1_H0010"
        sql = sql & ",tb1.H0017 as tb1_H0017"
        sql = sql & " from HENY09F11 as tb1"
        ' With gikbn1 = 0 only the single insurer InsurerNumber is taken; with gikbn1 = 1 every
        ' insurer whose 保険者マスタ SEL is 1 is taken; any other value matches no row. Rows also need a
        ' non-empty H0010, HCD from 300 to 887 and DIV from 01 to 30. At least one H0011 must be
        ' nonzero: this row's, the DIV+30 row of HENY09F11, or the same-DIV or DIV+30 row of
        ' HENY101F11. For example, a row with DIV 05 also checks DIV 35.
        sql = sql & "  where" &
                    " tb1.NENDO =  '" & FiscalYear & "' " &
                    " and " & " tb1.TCD =  " & PrefectureNumber.ToString & " " &
                    " and " & " ((tb1.HCD =  " & InsurerNumber.ToString & " " & " and " & "  " & gikbn1.ToString & " = 0) or ( (select SEL from 保険者マスタ where " & " TCD = tb1.TCD " & " and " & " HCD = tb1.HCD) " & " = 1 " & " and " & "  " & gikbn1.ToString & "= 1)) " &
                    " and " & " tb1.H0010<>'' " &
                    " and " & " tb1.HCD between 300 and 887 " &
                    " and " & " tb1.DIV between 01 and 30 " &
                    " and " & " (tb1.H0011+0<>0 or ( (select H0011 from HENY09F11 where " & " NENDO = tb1.NENDO " & " and " & " TCD = tb1.TCD " & " and " & " HCD = tb1.HCD " & " and " & " DIV = tb1.DIV+30) +0<>0) or ( (select H0011 from HENY101F11 where " & " NENDO = tb1.NENDO " & " and " & " TCD = tb1.TCD " & " and " & " HCD = tb1.HCD " & " and " & " DIV = tb1.DIV) +0<>0) or ( (select H0011 from HENY101F11 where " & " NENDO = tb1.NENDO " & " and " & " TCD = tb1.TCD " & " and " & " HCD = tb1.HCD " & " and " & " DIV = tb1.DIV+30) +0<>0))" & " "

        Try
            ' The reader stays open while the loop runs its inserts, and the Finally block
            ' disposes it on success or failure.
            drMe = _database.ExecuteSql2(sql)

            If drMe.HasRows Then
                ' Each selected row is inserted at once, so HENY08WK gets exactly one row per row
                ' read.
                While drMe.Read
                    sqlselect = "insert into HENY08WK("
                    sqlselect = sqlselect & "  NENDO"
                    sqlselect = sqlselect & " ,TUKI"
                    sqlselect = sqlselect & " ,TCD"
                    sqlselect = sqlselect & " ,HCD"
                    sqlselect = sqlselect & " ,DIV"
                    sqlselect = sqlselect & " ,GYO"
                    sqlselect = sqlselect & " ,CHKKEY"
                    sqlselect = sqlselect & " ,H0001"
                    sqlselect = sqlselect & " ,H0002"
                    sqlselect = sqlselect & " ,H0003"
                    sqlselect = sqlselect & " ,H0004"
                    sqlselect = sqlselect & " ,H0040"
                    sqlselect = sqlselect & " ,H0042"
                    sqlselect = sqlselect & " ,H0043"
                    sqlselect = sqlselect & " ,H0044"
                    sqlselect = sqlselect & " ,H0045"
                    sqlselect = sqlselect & " ,H0047"
                    sqlselect = sqlselect & " ,H0048"
                    sqlselect = sqlselect & ")"
                    sqlselect = sqlselect & " values("
                    sqlselect = sqlselect & " " & "'" & EscapeH0703Text(drMe("tb1_NENDO")) & "'"
                    ' TUKI is written as null, and the source DIV fills both DIV and GYO.
                    sqlselect = sqlselect & "," & "null"
                    sqlselect = sqlselect & "," & drMe("tb1_TCD").ToString
                    sqlselect = sqlselect & "," & drMe("tb1_HCD").ToString
                    sqlselect = sqlselect & "," & "'" & EscapeH0703Text(drMe("tb1_DIV")) & "'"
                    sqlselect = sqlselect & "," & "'" & EscapeH0703Text(drMe("tb1_DIV")) & "'"
                    sqlselect = sqlselect & "," & "'" & EscapeH0703Text(drMe("tb1_CHKKEY")) & "'"
                    sqlselect = sqlselect & "," & "'" & EscapeH0703Text(drMe("tb1_H0001")) & "'"
                    sqlselect = sqlselect & "," & "'" & EscapeH0703Text(drMe("tb1_H0002")) & "'"
                    sqlselect = sqlselect & "," & "'" & EscapeH0703Text(drMe("tb1_H0003")) & "'"
                    sqlselect = sqlselect & "," & "'" & EscapeH0703Text(drMe("tb1_H0004")) & "'"
                    sqlselect = sqlselect & "," & "'" & EscapeH0703Text(drMe("tb1_H0010")) & "'"
                    ' Sums H0042 over the HENY08WK2 rows with the same year, prefecture, insurer
                    ' and H0001, and with GYO equal to this row's DIV. Adding 0 turns Refer2's
                    ' result into a number before it is appended.
                    sqlselect = sqlselect & "," & Refer2("HENY08WK2", "sum(H0042)", "NENDO = '" & EscapeH0703Text(drMe("tb1_NENDO")) & "'" & " And " & "TCD" & " = " & drMe("tb1_TCD") & " And " & "HCD" & " = " & drMe("tb1_HCD") & " And " & "H0001" & " = " & "'" & EscapeH0703Text(drMe("tb1_H0001")) & "'" & " And " & "GYO" & " = " & drMe("tb1_DIV"), "") + 0 '標登区分精算（保険）
                    ' H0043 and H0045 are always inserted as 0.
                    sqlselect = sqlselect & "," & "0" '標登区分精算（本人）
                    sqlselect = sqlselect & "," & Refer2("HENY08WK2", "sum(H0044)", "NENDO = '" & EscapeH0703Text(drMe("tb1_NENDO")) & "'" & " And " & "TCD" & " = " & drMe("tb1_TCD") & " And " & "HCD" & " = " & drMe("tb1_HCD") & " And " & "H0001" & " = " & "'" & EscapeH0703Text(drMe("tb1_H0001")) & "'" & " And " & "GYO" & " = " & drMe("tb1_DIV"), "") + 0 '標登区分改定・精算
                    sqlselect = sqlselect & "," & "0" 'エラーチェックリスト区分
                    ' H0017 is made numeric by adding 0 and then written inside quotes.
                    sqlselect = sqlselect & "," & "'" & drMe("tb1_H0017") + 0 & "'" 'Ｈウ0017表示順合計欄表示順
                    ' Uses the same HENY08WK2 filter as the H0042 sum, here summing H0048.
                    sqlselect = sqlselect & "," & Refer2("HENY08WK2", "sum(H0048)", "NENDO = '" & EscapeH0703Text(drMe("tb1_NENDO")) & "'" & " And " & "TCD" & " = " & drMe("tb1_TCD") & " And " & "HCD" & " = " & drMe("tb1_HCD") & " And " & "H0001" & " = " & "'" & EscapeH0703Text(drMe("tb1_H0001")) & "'" & " And " & "GYO" & " = " & drMe("tb1_DIV"), "") + 0 'エラーチェックリスト金額
                    sqlselect = sqlselect & ");"
                    _database.ExecuteSql(sqlselect)
                End While
            End If
            ' Reached only after every insert succeeds; any failure throws instead, so a caller
            ' gets True or an exception.
            ret = True
        Catch ex As Exception
            ' Prefixes the method name to the message and keeps the original error as the inner
            ' exception.
            Throw New Exception("H0703更11 " & ex.Message, ex)
        Finally
            If drMe IsNot Nothing Then
                drMe.Dispose()
            End If
        End Try

        Return ret

    End Function

    Private Shared Function EscapeH0703Text(ByVal value As Object) As String
        ' Concatenating an empty string converts the value to text, then each single quote is
        ' doubled, so O'Ne becomes O''Ne and stays inside its SQL literal.
        Return CStr(value & "").Replace("'", "''")
    End Function
End Class
