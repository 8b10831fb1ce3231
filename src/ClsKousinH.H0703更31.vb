' Rebuilds the HENY08WK work table for the current FiscalYear and PrefectureNumber from qualifying
' HENY09F31 rows. H0703更31 first empties HENY08WK. It then reads the matching rows through one
' reader and issues one insert per row. Each insert copies the key fields and fills H0042, H0044
' and H0048 with sums from HENY08WK2 for the same year, prefecture, insurer, H0001 and line
' number. EscapeSqlText doubles the quotes in the text values placed between quotes in those
' statements.
Option Explicit On

Partial Public Class ClsKousinH

    'H0703更31
    Public Function H0703更31(gikbn1 As Integer) As Boolean

        ' Declared outside the Try so the Finally block can dispose the reader whether the loop
        ' finishes or throws.
        Dim rs As Odbc.OdbcDataReader = Nothing
        Dim bRtn As Boolean = False
        Dim SQL As String

        ' The table is cleared before the select so each call leaves only this run's rows. This
        ' runs outside the Try, so a failure here is not wrapped with the method name.
        _database.ExecuteSql("Delete From HENY08WK")
        SQL = "select "
        SQL = SQL & " tb1.NENDO as tb1_NENDO" '年度             
        SQL = SQL & ",tb1.TUKI as tb1_TUKI" '月            
        SQL = SQL & ",tb1.TCD as tb1_TCD" '都道府県コード           
        SQL = SQL & ",tb1.HCD as tb1_HCD" '保険者コード          
        SQL = SQL & ",tb1.DIV as tb1_DIV" '種類                      
        SQL = SQL & ",tb1.CHKKEY as tb1_CHKKEY" 'チェック用キー
        SQL = SQL & ",tb1.H0001 as tb1_H0001"
        SQL = SQL & ",tb1.H0002 as tb1_H0002"
        SQL = SQL & ",tb1.H0003 as tb1_H0003"
        SQL = SQL & ",tb1.H0004 as tb1_H0004"
        SQL = SQL & ",tb1.H0010 as tb1_H0010"
        SQL = SQL & ",tb1.H0017 as tb1_H0017"

        SQL = SQL & " from HENY09F31 as tb1"
        SQL = SQL & "  where tb1.NENDO =  " & "'" & FiscalYear & "'"
        SQL = SQL & "  and  tb1.TCD =  " & PrefectureNumber.ToString
        ' gikbn1 picks the insurer scope: 0 keeps only InsurerNumber, and 1 keeps every insurer
        ' whose 保険者マスタ SEL is 1. Any other value matches no rows.
        SQL = SQL & "  and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0)"
        SQL = SQL & " or ( (select SEL from 保険者マスタ where "
        SQL = SQL & " TCD = tb1.TCD  and  HCD = tb1.HCD) " & " = 1 "
        SQL = SQL & " and   " & gikbn1.ToString & "= 1))"
        SQL = SQL & "  and  tb1.H0010<>''"
        SQL = SQL & "  and  tb1.HCD between 300 and 887"
        SQL = SQL & "  and  tb1.DIV between 01 and 18"
        ' A row qualifies if H0011 is nonzero in the row itself, in its DIV+18 partner row of
        ' HENY09F31, or in the HENY101F31 rows at DIV or DIV+18. A missing subquery row yields
        ' null, which never satisfies <>0.
        SQL = SQL & "  and  (tb1.H0011+0<>0 or ( (select H0011 from HENY09F31 where "
        SQL = SQL & " NENDO = tb1.NENDO  and "
        SQL = SQL & " TCD = tb1.TCD  and "
        SQL = SQL & " HCD = tb1.HCD  and "
        SQL = SQL & " DIV = tb1.DIV+18) +0<>0)"
        SQL = SQL & " or  ( (select H0011 from HENY101F31 where "
        SQL = SQL & " NENDO = tb1.NENDO  and "
        SQL = SQL & " TCD = tb1.TCD  and "
        SQL = SQL & " HCD = tb1.HCD  and "
        SQL = SQL & " DIV = tb1.DIV) +0<>0)"
        SQL = SQL & " or  ( (select H0011 from HENY101F31 where "
        SQL = SQL & " NENDO = tb1.NENDO  and "
        SQL = SQL & " TCD = tb1.TCD  and "
        SQL = SQL & " HCD = tb1.HCD  and "
        SQL = SQL & " DIV = tb1.DIV+18) +0<>0)) "
        Try

            rs = _database.ExecuteSql2(SQL)
            If rs.HasRows = True Then

                While (rs.Read())
                    Dim GYO As Decimal = If((rs.Item("tb1_DIV") >= 10), rs.Item("tb1_DIV") + 6, rs.Item("tb1_DIV"))
                    SQL = "insert into HENY08WK("
                    SQL = SQL & "  NENDO" & " ,TUKI" & " ,TCD" & " ,HCD" & " ,DIV" & " ,GYO" & " ,CHKKEY" & " ,H0001" & " ,H0002" & " ,H0003" & " ,H0004" & " ,H0040" & " ,H0042" & " ,H0043" & " ,H0044" & " ,H0045" & " ,H0047" & " ,H0048" & ")"
                    SQL = SQL & " values("
                    SQL = SQL & " '" & EscapeSqlText(rs.Item("tb1_NENDO")) & "'"
                    ' TUKI is stored as null, not copied from tb1_TUKI.
                    SQL = SQL & ",null"
                    SQL = SQL & "," & rs.Item("tb1_TCD").ToString
                    SQL = SQL & "," & rs.Item("tb1_HCD").ToString
                    SQL = SQL & ",'" & EscapeSqlText(rs.Item("tb1_DIV")) & "'"
                    SQL = SQL & "," & If((rs.Item("tb1_DIV") >= 10), rs.Item("tb1_DIV") + 6, rs.Item("tb1_DIV"))
                    SQL = SQL & ",'" & EscapeSqlText(rs.Item("tb1_CHKKEY")) & "'"
                    SQL = SQL & ",'" & EscapeSqlText(rs.Item("tb1_H0001")) & "'"
                    SQL = SQL & ",'" & EscapeSqlText(rs.Item("tb1_H0002")) & "'"
                    SQL = SQL & ",'" & EscapeSqlText(rs.Item("tb1_H0003")) & "'"
                    SQL = SQL & ",'" & EscapeSqlText(rs.Item("tb1_H0004")) & "'"
                    ' The H0010 value fills column H0040.
                    SQL = SQL & ",'" & EscapeSqlText(rs.Item("tb1_H0010")) & "'"
                    ' Refer2 gets an empty-string fallback, and its result has 0 added before
                    ' concatenation. GYO is compared as quoted text.
                    SQL = SQL & "," & Refer2("HENY08WK2", "sum(H0042)", "NENDO = " & "'" & EscapeSqlText(rs.Item("tb1_NENDO")) & "'" & " And " & "TCD" & " = " & rs.Item("tb1_TCD") & " And " & "HCD" & " = " & rs.Item("tb1_HCD") & " And " & "H0001" & " = " & "'" & EscapeSqlText(rs.Item("tb1_H0001")) & "'" & " And " & "GYO" & " = " & "'" & GYO & "'", "") + 0
                    ' H0043 is always written as 0, as is H0045 two lines below.
                    SQL = SQL & ",0"
                    SQL = SQL & "," & Refer2("HENY08WK2", "sum(H0044)", "NENDO = " & "'" & EscapeSqlText(rs.Item("tb1_NENDO")) & "'" & " And " & "TCD" & " = " & rs.Item("tb1_TCD") & " And " & "HCD" & " = " & rs.Item("tb1_HCD") & " And " & "H0001" & " = " & "'" & EscapeSqlText(rs.Item("tb1_H0001")) & "'" & " And " & "GYO" & " = " & "'" & GYO & "'", "") + 0
                    SQL = SQL & ",0"
                    ' H0047 takes H0017 plus 0, placed inside quotes without escaping.
                    SQL = SQL & ",'" & rs.Item("tb1_H0017") + 0 & "'"
                    SQL = SQL & "," & Refer2("HENY08WK2", "sum(H0048)", "NENDO = " & "'" & EscapeSqlText(rs.Item("tb1_NENDO")) & "'" & " And " & "TCD" & " = " & rs.Item("tb1_TCD") & " And " & "HCD" & " = " & rs.Item("tb1_HCD") & " And " & "H0001" & " = " & "'" & EscapeSqlText(rs.Item("tb1_H0001")) & "'" & " And " & "GYO" & " = " & "'" & GYO & "'", "") + 0
                    SQL = SQL & ");"
                    _database.ExecuteSql(SQL)
                End While
            End If
            ' This is reached only after every selected row is inserted. Failures leave as
            ' exceptions prefixed with the method name, so the method never returns False.
            bRtn = True
        Catch ex As Exception
            Throw New Exception("H0703更31 " + ex.Message, ex)
        Finally
            If rs IsNot Nothing Then rs.Dispose()
        End Try

        Return bRtn

    End Function

    ''' <summary>
    ''' Nothing or DBNull becomes an empty string; otherwise each single quote is doubled, so O'Neil
    ''' becomes O''Neil.
    ''' </summary>
    Private Shared Function EscapeSqlText(value As Object) As String
        If value Is Nothing OrElse IsDBNull(value) Then Return ""
        Return CStr(value).Replace("'", "''")
    End Function

End Class
