' Builds the HENY08WK work table from HENY09F21 rows for the current FiscalYear, PrefectureNumber
' and insurer selection, with one method for each set of DIV codes. H0703更21 empties HENY08WK and
' then fills it with DIV 01–09 and 16–24. H0703更212 adds DIV 10–15 and 25–30 without clearing the
' table, so it belongs after H0703更21 when both sets are wanted. Both methods filter by gikbn1 and
' insert one work row per qualifying source row. In that row, H0042, H0044 and H0048 are totals
' read from HENY08WK2 through Refer2.
Imports System.Data.Odbc
Imports System.Data.SqlClient  '24.11.12
Imports System.Math

Partial Public Class ClsKousinH
#Region "クラス内で使用する変数"

    '入力パラメータ
#End Region

    ''' <summary>
    ''' Copies the first DIV group into a freshly emptied HENY08WK, one insert per matching
    ''' HENY09F21 row. Failures inside the Try are rethrown, so the method returns True or throws
    ''' and never hands False back to its caller.
    ''' </summary>
    Public Function H0703更21(gikbn1 As Integer) As Boolean
        Dim reader As OdbcDataReader = Nothing
        Dim ret As Boolean = False

        ' Runs before the select and outside the Try, so the table is emptied even when no source
        ' row qualifies, and an error here reaches the caller without the method-name prefix.
        _database.ExecuteSql("Delete From HENY08WK")

        Dim sql As String = "select "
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
        sql = sql & " from HENY09F21 as tb1"
        sql = sql & "  where tb1.NENDO =  " & "'" & FiscalYear & "'"
        sql = sql & " " & " and " & " tb1.TCD =  " & PrefectureNumber.ToString
        ' gikbn1 is written into the SQL as a literal, so it chooses the branch. With 0 the test
        ' reads "0 = 0" and keeps only rows for InsurerNumber. With 1 it keeps every insurer whose
        ' 保険者マスタ SEL is 1. Any other value makes both branches false and selects nothing.
        sql = sql & " " & " and " & " ((tb1.HCD =  " & InsurerNumber.ToString & " " & " and " & "  " & gikbn1.ToString & " = 0"
        sql = sql & ") or ( " _
                & "(select SEL from 保険者マスタ where " _
                & " TCD = tb1.TCD " & " and " _
                & " HCD = tb1.HCD)" _
                & "  = 1 " & " and " _
                & "  " & gikbn1.ToString & "= 1))"
        sql = sql & " " & " and " & " tb1.H0010<>''"
        ' Both BETWEEN bounds are inclusive, so HCD 300 and HCD 887 are both kept.
        sql = sql & " " & " and " & " tb1.HCD between 300 and 887"
        ' These DIV ranges are this method's share; H0703更212 takes 10–15 and 25–30.
        sql = sql & " " & " and " & " (tb1.DIV between 01 and 09" & " " & " or " & " tb1.DIV between 16 and 24)"
        ' A row qualifies if H0011 is non-zero on the row itself, on its HENY09F21 partner with
        ' DIV+30 (for example, DIV 05 checks DIV 35), or on the HENY101F21 row with the same DIV
        ' or DIV+30. The +0 forces a numeric comparison. When a subquery finds no row it yields
        ' NULL, so that branch does not count.
        sql = sql & " " & " and " & " (tb1.H0011+0<>0 or ( " _
                & "(select H0011 from HENY09F21 where " _
                & " NENDO = tb1.NENDO " & " and " _
                & " TCD = tb1.TCD " & " and " _
                & " HCD = tb1.HCD " & " and " _
                & " DIV = tb1.DIV+30)" _
                & " +0<>0) or " _
                & " ( " _
                & "(select H0011 from HENY101F21 where " _
                & " NENDO = tb1.NENDO " & " and " _
                & " TCD = tb1.TCD " & " and " _
                & " HCD = tb1.HCD " & " and " _
                & " DIV = tb1.DIV)" _
                & " +0<>0) or " _
                & " ( " _
                & "(select H0011 from HENY101F21 where " _
                & " NENDO = tb1.NENDO " & " and " _
                & " TCD = tb1.TCD " & " and " _
                & " HCD = tb1.HCD " & " and " _
                & " DIV = tb1.DIV+30)" _
                & " +0<>0)) "
        Try
            reader = _database.ExecuteSql2(sql)

            ' With no rows the loop is skipped and HENY08WK stays empty, yet True is still
            ' returned.
            If reader.HasRows = True Then
                Do While reader.Read()
                    sql = "insert into HENY08WK("
                    sql = sql & "  NENDO"
                    sql = sql & " ,TUKI"
                    sql = sql & " ,TCD"
                    sql = sql & " ,HCD"
                    sql = sql & " ,DIV"
                    sql = sql & " ,GYO"
                    sql = sql & " ,CHKKEY"
                    sql = sql & " ,H0001"
                    sql = sql & " ,H0002"
                    sql = sql & " ,H0003"
                    sql = sql & " ,H0004"
                    sql = sql & " ,H0040"
                    sql = sql & " ,H0042"
                    sql = sql & " ,H0043"
                    sql = sql & " ,H0044"
                    sql = sql & " ,H0045"
                    sql = sql & " ,H0047"
                    sql = sql & " ,H0048"
                    sql = sql & ")"
                    sql = sql & " values("
                    sql = sql & " '" & SqlText(reader("tb1_NENDO")) & "'"
                    ' TUKI is written as NULL; the selected tb1_TUKI is not used.
                    sql = sql & ",null"
                    sql = sql & "," & reader("tb1_TCD").ToString
                    sql = sql & "," & reader("tb1_HCD").ToString
                    ' DIV is stored twice, as DIV and as GYO. The same DIV is the GYO key used in
                    ' the HENY08WK2 lookups below.
                    sql = sql & "," & "'" & SqlText(reader("tb1_DIV")) & "'"
                    sql = sql & "," & "'" & SqlText(reader("tb1_DIV")) & "'"
                    sql = sql & "," & "'" & SqlText(reader("tb1_CHKKEY")) & "'"
                    sql = sql & "," & "'" & SqlText(reader("tb1_H0001")) & "'"
                    sql = sql & "," & "'" & SqlText(reader("tb1_H0002")) & "'"
                    sql = sql & "," & "'" & SqlText(reader("tb1_H0003")) & "'"
                    sql = sql & "," & "'" & SqlText(reader("tb1_H0004")) & "'"
                    ' The H0010 value goes into the H0040 column.
                    sql = sql & "," & "'" & SqlText(reader("tb1_H0010")) & "'"
                    ' Totals H0042 over HENY08WK2 rows that share this row's year, prefecture,
                    ' insurer and H0001 and have GYO equal to DIV. Because + binds tighter than &,
                    ' the + 0 turns Refer2's result into a number before it is appended.
                    sql = sql & "," & Refer2("HENY08WK2", "sum(H0042)", "NENDO = '" & SqlText(reader("tb1_NENDO")) & "'" & " And " & "TCD" & " = " & reader("tb1_TCD") & " And " & "HCD" & " = " & reader("tb1_HCD") & " And " & "H0001" & " = " & "'" & SqlText(reader("tb1_H0001")) & "'" & " And " & "GYO" & " = " & reader("tb1_DIV"), "") + 0
                    ' H0043 and H0045 are written as zero.
                    sql = sql & "," & "0"
                    sql = sql & "," & Refer2("HENY08WK2", "sum(H0044)", "NENDO = '" & SqlText(reader("tb1_NENDO")) & "'" & " And " & "TCD" & " = " & reader("tb1_TCD") & " And " & "HCD" & " = " & reader("tb1_HCD") & " And " & "H0001" & " = " & "'" & SqlText(reader("tb1_H0001")) & "'" & " And " & "GYO" & " = " & reader("tb1_DIV"), "") + 0
                    sql = sql & "," & "0"
                    ' H0047 takes H0017, made numeric by + 0 and then quoted as text.
                    sql = sql & "," & "'" & reader("tb1_H0017") + 0 & "'"
                    sql = sql & "," & Refer2("HENY08WK2", "sum(H0048)", "NENDO = '" & SqlText(reader("tb1_NENDO")) & "'" & " And " & "TCD" & " = " & reader("tb1_TCD") & " And " & "HCD" & " = " & reader("tb1_HCD") & " And " & "H0001" & " = " & "'" & SqlText(reader("tb1_H0001")) & "'" & " And " & "GYO" & " = " & reader("tb1_DIV"), "") + 0
                    sql = sql & ");"
                    ' Each insert runs at once, one statement per source row, while the reader is
                    ' still open.
                    _database.ExecuteSql(sql)
                Loop
            End If
            ret = True
        Catch ex As Exception
            ' Adds the method name to the message and keeps the original exception as
            ' InnerException.
            Throw New Exception("H0703更21 " & ex.Message, ex)
        Finally
            ' Disposes the reader on both success and failure; it is still Nothing if ExecuteSql2
            ' threw.
            If reader IsNot Nothing Then
                reader.Dispose()
            End If
        End Try

        Return ret
    End Function

    ''' <summary>
    ''' Adds the second DIV group to HENY08WK, using the same filters, column mapping and HENY08WK2
    ''' totals as H0703更21. It does not clear the table, so rows from an earlier H0703更21 call
    ''' remain and both groups end up together.
    ''' </summary>
    Public Function H0703更212(gikbn1 As Integer) As Boolean
        Dim reader As OdbcDataReader = Nothing
        Dim ret As Boolean = False

        Dim sql As String = "select "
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
        sql = sql & " from HENY09F21 as tb1"
        sql = sql & "  where tb1.NENDO =  " & "'" & FiscalYear & "'"
        sql = sql & " " & " and " & " tb1.TCD =  " & PrefectureNumber.ToString
        sql = sql & " " & " and " & " ((tb1.HCD =  " & InsurerNumber.ToString & " " & " and " & "  " & gikbn1.ToString & " = 0"
        sql = sql & ") or ( " _
                & "(select SEL from 保険者マスタ where " _
                & " TCD = tb1.TCD " & " and " _
                & " HCD = tb1.HCD)" _
                & "  = 1 " & " and " _
                & "  " & gikbn1.ToString & "= 1))"
        sql = sql & " " & " and " & " tb1.H0010<>''"
        sql = sql & " " & " and " & " tb1.HCD between 300 and 887"
        ' These ranges are the complement of H0703更21's, so together the two methods cover DIV 01
        ' to 30.
        sql = sql & " " & " and " & " (tb1.DIV between 10 and 15" & " " & " or " & " tb1.DIV between 25 and 30)"
        ' This is the same H0011 test as H0703更21, except that the second table is HENY102F21,
        ' matched on its DIV8 column rather than DIV.
        sql = sql & " " & " and " & " (tb1.H0011+0<>0 or ( " _
                & "(select H0011 from HENY09F21 where " _
                & " NENDO = tb1.NENDO " & " and " _
                & " TCD = tb1.TCD " & " and " _
                & " HCD = tb1.HCD " & " and " _
                & " DIV = tb1.DIV+30)" _
                & " +0<>0) or " _
                & " ( " _
                & "(select H0011 from HENY102F21 where " _
                & " NENDO = tb1.NENDO " & " and " _
                & " TCD = tb1.TCD " & " and " _
                & " HCD = tb1.HCD " & " and " _
                & " DIV8 = tb1.DIV)" _
                & " +0<>0) or " _
                & " ( " _
                & "(select H0011 from HENY102F21 where " _
                & " NENDO = tb1.NENDO " & " and " _
                & " TCD = tb1.TCD " & " and " _
                & " HCD = tb1.HCD " & " and " _
                & " DIV8 = tb1.DIV+30)" _
                & " +0<>0)) "
        Try
            reader = _database.ExecuteSql2(sql)

            If reader.HasRows = True Then
                Do While reader.Read()
                    sql = "insert into HENY08WK("
                    sql = sql & "  NENDO"
                    sql = sql & " ,TUKI"
                    sql = sql & " ,TCD"
                    sql = sql & " ,HCD"
                    sql = sql & " ,DIV"
                    sql = sql & " ,GYO"
                    sql = sql & " ,CHKKEY"
                    sql = sql & " ,H0001"
                    sql = sql & " ,H0002"
                    sql = sql & " ,H0003"
                    sql = sql & " ,H0004"
                    sql = sql & " ,H0040"
                    sql = sql & " ,H0042"
                    sql = sql & " ,H0043"
                    sql = sql & " ,H0044"
                    sql = sql & " ,H0045"
                    sql = sql & " ,H0047"
                    sql = sql & " ,H0048"
                    sql = sql & ")"
                    sql = sql & " values("
                    sql = sql & " '" & SqlText(reader("tb1_NENDO")) & "'"
                    sql = sql & ",null"
                    sql = sql & "," & reader("tb1_TCD").ToString
                    sql = sql & "," & reader("tb1_HCD").ToString
                    sql = sql & "," & "'" & SqlText(reader("tb1_DIV")) & "'"
                    sql = sql & "," & "'" & SqlText(reader("tb1_DIV")) & "'"
                    sql = sql & "," & "'" & SqlText(reader("tb1_CHKKEY")) & "'"
                    sql = sql & "," & "'" & SqlText(reader("tb1_H0001")) & "'"
                    sql = sql & "," & "'" & SqlText(reader("tb1_H0002")) & "'"
                    sql = sql & "," & "'" & SqlText(reader("tb1_H0003")) & "'"
                    sql = sql & "," & "'" & SqlText(reader("tb1_H0004")) & "'"
                    sql = sql & "," & "'" & SqlText(reader("tb1_H0010")) & "'"
                    ' The totals are keyed by GYO equal to this row's DIV, as in H0703更21. A
                    ' HENY08WK2 row whose GYO falls in this method's DIV ranges feeds this method
                    ' only.
                    sql = sql & "," & Refer2("HENY08WK2", "sum(H0042)", "NENDO = '" & SqlText(reader("tb1_NENDO")) & "'" & " And " & "TCD" & " = " & reader("tb1_TCD") & " And " & "HCD" & " = " & reader("tb1_HCD") & " And " & "H0001" & " = " & "'" & SqlText(reader("tb1_H0001")) & "'" & " And " & "GYO" & " = " & reader("tb1_DIV"), "") + 0
                    sql = sql & "," & "0"
                    sql = sql & "," & Refer2("HENY08WK2", "sum(H0044)", "NENDO = '" & SqlText(reader("tb1_NENDO")) & "'" & " And " & "TCD" & " = " & reader("tb1_TCD") & " And " & "HCD" & " = " & reader("tb1_HCD") & " And " & "H0001" & " = " & "'" & SqlText(reader("tb1_H0001")) & "'" & " And " & "GYO" & " = " & reader("tb1_DIV"), "") + 0
                    sql = sql & "," & "0"
                    sql = sql & "," & "'" & reader("tb1_H0017") + 0 & "'"
                    sql = sql & "," & Refer2("HENY08WK2", "sum(H0048)", "NENDO = '" & SqlText(reader("tb1_NENDO")) & "'" & " And " & "TCD" & " = " & reader("tb1_TCD") & " And " & "HCD" & " = " & reader("tb1_HCD") & " And " & "H0001" & " = " & "'" & SqlText(reader("tb1_H0001")) & "'" & " And " & "GYO" & " = " & reader("tb1_DIV"), "") + 0
                    sql = sql & ");"
                    _database.ExecuteSql(sql)
                Loop
            End If
            ret = True
        Catch ex As Exception
            ' The prefix names this method, so a caller can tell which DIV group failed.
            Throw New Exception("H0703更212 " & ex.Message, ex)
        Finally
            If reader IsNot Nothing Then
                reader.Dispose()
            End If
        End Try

        Return ret
    End Function

End Class
