' Rebuilds the work table HENY08WK from HENY09F41 rows for the current fiscal year and prefecture,
' then adds totals taken from HENY08WK2. The method clears the table, reads the qualifying source
' rows with one query, and inserts one HENY08WK row per source row. Each insert maps the source
' DIV to a row number and uses that number to sum three columns from HENY08WK2. Any failure is
' rethrown with the method name as a prefix.
Imports System
Imports System.Data.Odbc
Imports System.Runtime.InteropServices.Marshal

Partial Public Class ClsKousinH

    '高医療-41 
    Function H0703更41(gikbn1 As Integer) As Boolean

        ' The reader stays open across the whole insert loop and is disposed in Finally, whether
        ' the run succeeds or fails.
        Dim RS As OdbcDataReader = Nothing
        Dim strSQL As String
        Dim strSQL2 As String
        ' The row number derived from DIV, used only as the GYO filter in the HENY08WK2 sums.
        Dim tmp_DIV As Decimal

        H0703更41 = False

        ' Runs before the Try, so the table is emptied even if the query below fails, and every
        ' call starts from an empty table.
        _database.ExecuteSql("Delete From HENY08WK")

        strSQL = "select "
        strSQL = strSQL & " tb1.NENDO as tb1_NENDO"
        strSQL = strSQL & ",tb1.TUKI as tb1_TUKI"
        strSQL = strSQL & ",tb1.TCD as tb1_TCD"
        strSQL = strSQL & ",tb1.HCD as tb1_HCD"
        strSQL = strSQL & ",tb1.DIV as tb1_DIV"
        strSQL = strSQL & ",tb1.CHKKEY as tb1_CHKKEY"
        strSQL = strSQL & ",tb1.H0001 as tb1_H0001"
        strSQL = strSQL & ",tb1.H0002 as tb1_H0002"
        strSQL = strSQL & ",tb1.H0003 as tb1_H0003"
        strSQL = strSQL & ",tb1.H0004 as tb1_H0004"
        strSQL = strSQL & ",tb1.H0010 as tb1_H0010"
        strSQL = strSQL & ",tb1.H0017 as tb1_H0017"
        strSQL = strSQL & " from HENY09F41 as tb1"
        ' With gikbn1 = 0 only InsurerNumber is read; with gikbn1 = 1 every insurer whose SEL in
        ' 保険者マスタ is 1 is read; any other value matches nothing. A row also needs a non-empty
        ' H0010, HCD 300–887 and DIV 1–18. At least one H0011 must be non-zero: on the row itself,
        ' on its DIV+18 partner in HENY09F41, or on the DIV and DIV+18 rows in HENY101F41. For
        ' example, DIV 5 also checks DIV 23.
        strSQL = strSQL & "  where tb1.NENDO =  '" & FiscalYear & "' " _
                        & " and  tb1.TCD =  " & PrefectureNumber.ToString & " " _
                        & " and  ((tb1.HCD =  " & InsurerNumber.ToString & " " _
                        & " and   " & gikbn1.ToString & " = 0) or ( (select SEL from 保険者マスタ where " _
                        & " TCD = tb1.TCD " _
                        & " and  HCD = tb1.HCD) " _
                        & " = 1 " _
                        & " and   " & gikbn1.ToString & "= 1)) " _
                        & " and  tb1.H0010<>'' " _
                        & " and  tb1.HCD between 300 and 887 " _
                        & " and  tb1.DIV between 01 and 18 " _
                        & " and  (tb1.H0011+0<>0 or ( (select H0011 from HENY09F41 where " _
                        & " NENDO = tb1.NENDO " _
                        & " and  TCD = tb1.TCD " _
                        & " and  HCD = tb1.HCD " _
                        & " and  DIV = tb1.DIV+18) +0<>0) or " _
                        & " ( (select H0011 from HENY101F41 where " _
                        & " NENDO = tb1.NENDO " _
                        & " and  TCD = tb1.TCD " _
                        & " and  HCD = tb1.HCD " _
                        & " and  DIV = tb1.DIV) +0<>0) or " _
                        & " ( (select H0011 from HENY101F41 where " _
                        & " NENDO = tb1.NENDO " _
                        & " and  TCD = tb1.TCD " _
                        & " and  HCD = tb1.HCD " _
                        & " and  DIV = tb1.DIV+18) +0<>0)) "


        Try

            RS = _database.ExecuteSql2(strSQL)

            ' If no row qualifies, HENY08WK stays empty and the method still returns True.
            If RS.HasRows Then
                Do Until RS.Read() = False
                    ' DIV 1–9 keeps its value; DIV 10–18 moves up by 6. For example, 9 stays 9, 10
                    ' becomes 16 and 18 becomes 24, so rows 10–15 are never produced.
                    tmp_DIV = If(RS("tb1_DIV") >= 10, RS("tb1_DIV") + 6, RS("tb1_DIV"))
                    strSQL2 = "insert into HENY08WK("
                    strSQL2 = strSQL2 & "  NENDO"
                    strSQL2 = strSQL2 & " ,TUKI"
                    strSQL2 = strSQL2 & " ,TCD"
                    strSQL2 = strSQL2 & " ,HCD"
                    strSQL2 = strSQL2 & " ,DIV"
                    strSQL2 = strSQL2 & " ,GYO"
                    strSQL2 = strSQL2 & " ,CHKKEY"
                    strSQL2 = strSQL2 & " ,H0001"
                    strSQL2 = strSQL2 & " ,H0002"
                    strSQL2 = strSQL2 & " ,H0003"
                    strSQL2 = strSQL2 & " ,H0004"
                    strSQL2 = strSQL2 & " ,H0040"
                    strSQL2 = strSQL2 & " ,H0042"
                    strSQL2 = strSQL2 & " ,H0043"
                    strSQL2 = strSQL2 & " ,H0044"
                    strSQL2 = strSQL2 & " ,H0045"
                    strSQL2 = strSQL2 & " ,H0047"
                    strSQL2 = strSQL2 & " ,H0048"
                    strSQL2 = strSQL2 & ")"
                    strSQL2 = strSQL2 & " values("
                    strSQL2 = strSQL2 & " '" & SqlText(RS("tb1_NENDO")) & "'"
                    ' TUKI is always written as null.
                    strSQL2 = strSQL2 & ",null"
                    strSQL2 = strSQL2 & "," & RS("tb1_TCD").ToString & ""
                    strSQL2 = strSQL2 & "," & RS("tb1_HCD").ToString & ""
                    strSQL2 = strSQL2 & ",'" & RS("tb1_DIV") & "'"
                    ' GYO uses the same mapping as tmp_DIV, so the inserted row number matches the
                    ' GYO used in the sums below.
                    strSQL2 = strSQL2 & "," & If(RS("tb1_DIV") >= 10, RS("tb1_DIV") + 6, RS("tb1_DIV"))
                    strSQL2 = strSQL2 & ",'" & SqlText(RS("tb1_CHKKEY")) & "'"
                    strSQL2 = strSQL2 & ",'" & SqlText(RS("tb1_H0001")) & "'"
                    strSQL2 = strSQL2 & ",'" & SqlText(RS("tb1_H0002")) & "'"
                    strSQL2 = strSQL2 & ",'" & SqlText(RS("tb1_H0003")) & "'"
                    strSQL2 = strSQL2 & ",'" & SqlText(RS("tb1_H0004")) & "'"
                    strSQL2 = strSQL2 & ",'" & SqlText(RS("tb1_H0010")) & "'"
                    ' H0042 is the sum of H0042 over HENY08WK2 rows with the same NENDO, TCD, HCD
                    ' and H0001 and with GYO equal to the mapped row number. H0044 and H0048
                    ' follow the same pattern.
                    strSQL2 = strSQL2 & "," & Refer2("HENY08WK2", "sum(H0042)", "NENDO = '" & SqlText(RS("tb1_NENDO")) & "'" _
                                                    & " And " & "TCD" & " = " & RS("tb1_TCD") _
                                                    & " And " & "HCD" & " = " & RS("tb1_HCD") _
                                                    & " And " & "H0001" & " = " & "'" & SqlText(RS("tb1_H0001")) & "'" _
                                                    & " And " & "GYO" & " = " & "'" & tmp_DIV & "'", "") + 0
                    ' H0043 is a constant zero, and so is H0045 below.
                    strSQL2 = strSQL2 & ",0"
                    strSQL2 = strSQL2 & "," & Refer2("HENY08WK2", "sum(H0044)", "NENDO = '" & SqlText(RS("tb1_NENDO")) & "'" _
                                                    & " And " & "TCD" & " = " & RS("tb1_TCD") _
                                                    & " And " & "HCD" & " = " & RS("tb1_HCD") _
                                                    & " And " & "H0001" & " = " & "'" & SqlText(RS("tb1_H0001")) & "'" _
                                                    & " And " & "GYO" & " = " & "'" & tmp_DIV & "'", "") + 0
                    strSQL2 = strSQL2 & ",0"
                    ' H0047 is H0017 with 0 added, written as a quoted value.
                    strSQL2 = strSQL2 & ",'" & RS("tb1_H0017") + 0 & "'"
                    strSQL2 = strSQL2 & "," & Refer2("HENY08WK2", "sum(H0048)", "NENDO = '" & SqlText(RS("tb1_NENDO")) & "'" _
                                                    & " And " & "TCD" & " = " & RS("tb1_TCD") _
                                                    & " And " & "HCD" & " = " & RS("tb1_HCD") _
                                                    & " And " & "H0001" & " = " & "'" & SqlText(RS("tb1_H0001")) & "'" _
                                                    & " And " & "GYO" & " = " & "'" & tmp_DIV & "'", "") + 0
                    strSQL2 = strSQL2 & ");"
                    ' Each row is inserted with its own statement while the reader is still open.
                    _database.ExecuteSql(strSQL2)
                Loop
            End If

            ' Set only after every qualifying row has been inserted.
            H0703更41 = True

        Catch ex As Exception
            ' Keeps the original exception as the inner exception and adds the method name to the
            ' message.
            Throw New Exception("H0703更41 " & ex.Message, ex)
        Finally
            ' リソース解放
            If RS IsNot Nothing Then RS.Dispose()
        End Try

    End Function

End Class
