' Copies selected rows of HENY092F21 into the work table HENY08WK, moving each row to the line
' DIV+30. H0703Z更212 first runs one select. It then inserts one HENY08WK row per row read, and
' each insert fills three columns from sums already in HENY08WK2. FiscalYear, PrefectureNumber,
' InsurerNumber and _database are class members shared with the rest of ClsKousinH.
Imports System.Data.Odbc

Partial Public Class ClsKousinH
    Function H0703Z更212(gikbn1 As Integer) As Boolean
        Dim Reader As OdbcDataReader = Nothing
        ' Stays False until every row has been inserted, and on any error the function throws
        ' instead of returning.
        H0703Z更212 = False
        Dim SQLSTM As String
        SQLSTM = "select "
        SQLSTM += " tb1.NENDO as tb1_NENDO"
        SQLSTM += ",tb1.TUKI as tb1_TUKI"
        SQLSTM += ",tb1.TCD as tb1_TCD"
        SQLSTM += ",tb1.HCD as tb1_HCD"
        SQLSTM += ",tb1.DIV as tb1_DIV"
        SQLSTM += ",tb1.CHKKEY as tb1_CHKKEY"
        SQLSTM += ",tb1.H0001 as tb1_H0001"
        SQLSTM += ",tb1.H0002 as tb1_H0002"
        SQLSTM += ",tb1.H0003 as tb1_H0003"
        SQLSTM += ",tb1.H0004 as tb1_H0004"
        SQLSTM += ",tb1.H0010 as tb1_H0010"
        SQLSTM += ",tb1.H0017 as tb1_H0017"
        SQLSTM += " from HENY092F21 as tb1"
        ' A gikbn1 of 0 keeps only the InsurerNumber row, and 1 keeps the insurers whose 保険者マスタ
        ' SEL is 1. Any other value matches neither branch, so no rows come back. A row with H0011
        ' of 0 is still kept when the row at DIV+30 has a nonzero H0011.
        SQLSTM += "  where tb1.NENDO =  '" & FiscalYear & "'" _
            & "  and  tb1.TCD =  " & PrefectureNumber.ToString _
            & "  and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0)" _
            & " or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1))" _
            & "  and  tb1.H0010<>''" _
            & "  and  tb1.HCD between 300 and 887" _
            & "  and  (tb1.DIV between 04 and 15  or  tb1.DIV between 19 and 30)" _
            & "  and  (tb1.H0011+0<>0 or ( (select H0011 from HENY092F21 where  NENDO = tb1.NENDO  and  TCD = tb1.TCD  and  HCD = tb1.HCD  and  DIV = tb1.DIV+30) +0<>0)) "

        Try

            Reader = _database.ExecuteSql2(SQLSTM)
            Dim uSQLSTM As String
            ' When no rows match, nothing is inserted, yet the function still returns True.
            If Reader.HasRows = True Then
                Do While Reader.Read

                    uSQLSTM = "insert into HENY08WK("
                    uSQLSTM += "  NENDO"
                    uSQLSTM += " ,TUKI"
                    uSQLSTM += " ,TCD"
                    uSQLSTM += " ,HCD"
                    uSQLSTM += " ,DIV"
                    uSQLSTM += " ,GYO"
                    uSQLSTM += " ,CHKKEY"
                    uSQLSTM += " ,H0001"
                    uSQLSTM += " ,H0002"
                    uSQLSTM += " ,H0003"
                    uSQLSTM += " ,H0004"
                    uSQLSTM += " ,H0040"
                    uSQLSTM += " ,H0042"
                    uSQLSTM += " ,H0043"
                    uSQLSTM += " ,H0044"
                    uSQLSTM += " ,H0045"
                    uSQLSTM += " ,H0047"
                    uSQLSTM += " ,H0048"
                    uSQLSTM += ")"
                    uSQLSTM += " values("
                    uSQLSTM += " '" & Reader("tb1_NENDO") & "'"
                    ' TUKI is always written as null, and tb1_TUKI is read but never used.
                    uSQLSTM += "," & "null"
                    uSQLSTM += "," & Reader("tb1_TCD").ToString
                    uSQLSTM += "," & Reader("tb1_HCD").ToString
                    ' Both DIV and GYO get DIV+30, so a DIV of 4 is written as '34' and a DIV of
                    ' 19 as '49'.
                    uSQLSTM += "," & "'" & Reader("tb1_DIV") + 30 & "'"
                    uSQLSTM += "," & "'" & Reader("tb1_DIV") + 30 & "'"
                    ' CHKKEY is built from the first 15 characters plus DIV+30. A key of
                    ' "ABCDEFGHIJKLMNOPQ" with DIV 4 becomes "ABCDEFGHIJKLMNO34". A key shorter
                    ' than 15 characters makes Substring throw.
                    uSQLSTM += "," & "'" & Replace(Reader("tb1_CHKKEY").ToString.Substring(0, 15), "'", "''") & Reader("tb1_DIV") + 30 & "'"
                    uSQLSTM += "," & "'" & Replace(Reader("tb1_H0001") & "", "'", "''") & "'"
                    uSQLSTM += "," & "'" & Replace(Reader("tb1_H0002") & "", "'", "''") & "'"
                    uSQLSTM += "," & "'" & Replace(Reader("tb1_H0003") & "", "'", "''") & "'"
                    uSQLSTM += "," & "'" & Replace(Reader("tb1_H0004") & "", "'", "''") & "'"
                    ' The H0010 text goes into H0040.
                    uSQLSTM += "," & "'" & Replace(Reader("tb1_H0010") & "", "'", "''") & "'"
                    ' H0042 is the HENY08WK2 sum of H0042 for the same year, TCD, HCD and H0001,
                    ' with GYO equal to DIV+30. H0044 and H0048 below use the same filter.
                    uSQLSTM += "," & Refer2("HENY08WK2", "sum(H0042)", "NENDO = '" & Reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & Reader("tb1_TCD") & " And " & "HCD" & " = " & Reader("tb1_HCD") & " And " & "H0001" & " = " & "'" & Replace(Reader("tb1_H0001") & "", "'", "''") & "'" & " And " & "GYO" & " = " & Reader("tb1_DIV") + 30, "") + 0
                    uSQLSTM += "," & "0"
                    uSQLSTM += "," & Refer2("HENY08WK2", "sum(H0044)", "NENDO = '" & Reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & Reader("tb1_TCD") & " And " & "HCD" & " = " & Reader("tb1_HCD") & " And " & "H0001" & " = " & "'" & Replace(Reader("tb1_H0001") & "", "'", "''") & "'" & " And " & "GYO" & " = " & Reader("tb1_DIV") + 30, "") + 0
                    uSQLSTM += "," & "0"
                    ' H0047 takes H0017 plus 0, written inside quotes.
                    uSQLSTM += "," & "'" & Reader("tb1_H0017") + 0 & "'"
                    uSQLSTM += "," & Refer2("HENY08WK2", "sum(H0048)", "NENDO = '" & Reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & Reader("tb1_TCD") & " And " & "HCD" & " = " & Reader("tb1_HCD") & " And " & "H0001" & " = " & "'" & Replace(Reader("tb1_H0001") & "", "'", "''") & "'" & " And " & "GYO" & " = " & Reader("tb1_DIV") + 30, "") + 0
                    uSQLSTM += ");"

                    ' Each row is inserted on its own, so rows inserted before a failure are not
                    ' undone here.
                    _database.ExecuteSql(uSQLSTM)

                Loop

            End If

            H0703Z更212 = True

            Exit Function

        Catch ex As Exception
            ' The function name is put in front of the message, and the original exception is kept
            ' as the inner exception.
            Throw New Exception("H0703Z更212 " & ex.Message, ex)
        Finally
            ' The reader is disposed on success, after Exit Function, and on error.
            If Reader IsNot Nothing Then
                Reader.Dispose()
            End If

        End Try
    End Function

End Class
