Imports System.Data.Odbc

Partial Public Class ClsKousinJ

    '----------------------------------------------------------------------------
    ' 機能：JISNC12更新処理（J1019,J2019,J3019,J4019,J6019 の合計を更新）
    ' 引数：gikbn1 0:指定保険者,1:保険者マスタのSEL=1の保険者
    ' 戻値：True:正常終了（異常時は例外）
    '----------------------------------------------------------------------------
    Public Function JNC12更(gikbn1 As Integer) As Boolean
        ' Reader starts as Nothing so the Finally block can tell whether ExecuteSql2 ever returned
        ' a reader; if the query call itself throws, there is nothing to dispose.
        Dim Reader As OdbcDataReader = Nothing
        ' strSql holds the single SELECT built once below, while SqlString is rebuilt from scratch
        ' for each row the loop reads.
        Dim strSql As String
        Dim SqlString As String

        ' This only sets the default return value, since every path either returns True or throws,
        ' so a caller never actually receives False from this method.
        JNC12更 = False

        ' Every selected column gets a tb1_ alias, and the loop reads values only through those
        ' aliases, so renaming an alias here means changing the matching Reader key as well.
        strSql = "select "
        strSql += " tb1.PKSEQ as tb1_PKSEQ"
        strSql += ",tb1.NENDO as tb1_NENDO"
        strSql += ",tb1.TUKI as tb1_TUKI"
        strSql += ",tb1.TCD as tb1_TCD"
        strSql += ",tb1.HCD as tb1_HCD"
        strSql += ",tb1.DIV as tb1_DIV"
        strSql += ",tb1.CHKKEY as tb1_CHKKEY"
        strSql += ",tb1.J1014 as tb1_J1014"
        strSql += ",tb1.J1015 as tb1_J1015"
        strSql += ",tb1.J1016 as tb1_J1016"
        strSql += ",tb1.J1017 as tb1_J1017"
        strSql += ",tb1.J1018 as tb1_J1018"
        strSql += ",tb1.J1040 as tb1_J1040"
        strSql += ",tb1.J1041 as tb1_J1041"
        strSql += ",tb1.J1019 as tb1_J1019"
        strSql += ",tb1.J1042 as tb1_J1042"
        strSql += ",tb1.J2014 as tb1_J2014"
        strSql += ",tb1.J2015 as tb1_J2015"
        strSql += ",tb1.J2016 as tb1_J2016"
        strSql += ",tb1.J2017 as tb1_J2017"
        strSql += ",tb1.J2018 as tb1_J2018"
        strSql += ",tb1.J2040 as tb1_J2040"
        strSql += ",tb1.J2041 as tb1_J2041"
        strSql += ",tb1.J2019 as tb1_J2019"
        strSql += ",tb1.J3014 as tb1_J3014"
        strSql += ",tb1.J3015 as tb1_J3015"
        strSql += ",tb1.J3016 as tb1_J3016"
        strSql += ",tb1.J3017 as tb1_J3017"
        strSql += ",tb1.J3018 as tb1_J3018"
        strSql += ",tb1.J3040 as tb1_J3040"
        strSql += ",tb1.J3041 as tb1_J3041"
        strSql += ",tb1.J3019 as tb1_J3019"
        strSql += ",tb1.J4014 as tb1_J4014"
        strSql += ",tb1.J4015 as tb1_J4015"
        strSql += ",tb1.J4016 as tb1_J4016"
        strSql += ",tb1.J4017 as tb1_J4017"
        strSql += ",tb1.J4018 as tb1_J4018"
        strSql += ",tb1.J4040 as tb1_J4040"
        strSql += ",tb1.J4041 as tb1_J4041"
        strSql += ",tb1.J4019 as tb1_J4019"
        strSql += ",tb1.J6014 as tb1_J6014"
        strSql += ",tb1.J6015 as tb1_J6015"
        strSql += ",tb1.J6016 as tb1_J6016"
        strSql += ",tb1.J6017 as tb1_J6017"
        strSql += ",tb1.J6018 as tb1_J6018"
        strSql += ",tb1.J6040 as tb1_J6040"
        strSql += ",tb1.J6041 as tb1_J6041"
        strSql += ",tb1.J6019 as tb1_J6019"
        strSql += ",tb1.J7014 as tb1_J7014"
        ' The filter added below also limits HCD to 1 through 887 inclusive, because 001 is read
        ' as the number 1; NENDO is compared as a quoted string, while TCD and HCD are compared as
        ' numbers.
        strSql += " from JISNC12 as tb1"
        ' gikbn1 is spliced into both branches, so 0 keeps only rows for InsurerNumber and 1 keeps
        ' only insurers whose master row has SEL = 1; any other value matches nothing.
        strSql = strSql & "  where tb1.NENDO =  '" & Me.FiscalYear & "'  and  tb1.TCD =  " & Me.PrefectureNumber.ToString() &
            "  and  ((tb1.HCD =  " & Me.InsurerNumber.ToString() & "  and   " & gikbn1.ToString() & " = 0) or " &
            "( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString() & "= 1))" &
            "  and  tb1.HCD between 001 and 887 "

        ' The query, the reads and all the updates share this one Try, so a failure on any row
        ' stops the rest, and rows updated before it keep their new totals.
        Try

            ' The reader stays open for the whole loop, and each UPDATE goes through the same
            ' _database object while rows are still being read from it.
            Reader = _database.ExecuteSql2(strSql)
            ' When no row matches, the loop is skipped, no UPDATE is sent, and the method still
            ' reaches Return True.
            If Reader.HasRows Then
                While Reader.Read

                    ' CDec throws on a NULL column, so one NULL in any group ends the loop through
                    ' the Catch below.
                    Dim wk_J1014 As Decimal = CDec(Reader("tb1_J1014"))
                    ' Each of the five groups reads the same seven suffixes (014 to 018, 040,
                    ' 041), so adding a column to a total means adding it to the select list,
                    ' reading it here, and adding it to that group's sum below.
                    Dim wk_J1015 As Decimal = CDec(Reader("tb1_J1015"))
                    Dim wk_J1016 As Decimal = CDec(Reader("tb1_J1016"))
                    Dim wk_J1017 As Decimal = CDec(Reader("tb1_J1017"))
                    Dim wk_J1018 As Decimal = CDec(Reader("tb1_J1018"))
                    Dim wk_J1040 As Decimal = CDec(Reader("tb1_J1040"))
                    Dim wk_J1041 As Decimal = CDec(Reader("tb1_J1041"))

                    Dim wk_J2014 As Decimal = CDec(Reader("tb1_J2014"))
                    Dim wk_J2015 As Decimal = CDec(Reader("tb1_J2015"))
                    Dim wk_J2016 As Decimal = CDec(Reader("tb1_J2016"))
                    Dim wk_J2017 As Decimal = CDec(Reader("tb1_J2017"))
                    Dim wk_J2018 As Decimal = CDec(Reader("tb1_J2018"))
                    Dim wk_J2040 As Decimal = CDec(Reader("tb1_J2040"))
                    Dim wk_J2041 As Decimal = CDec(Reader("tb1_J2041"))

                    Dim wk_J3014 As Decimal = CDec(Reader("tb1_J3014"))
                    Dim wk_J3015 As Decimal = CDec(Reader("tb1_J3015"))
                    Dim wk_J3016 As Decimal = CDec(Reader("tb1_J3016"))
                    Dim wk_J3017 As Decimal = CDec(Reader("tb1_J3017"))
                    Dim wk_J3018 As Decimal = CDec(Reader("tb1_J3018"))
                    Dim wk_J3040 As Decimal = CDec(Reader("tb1_J3040"))
                    Dim wk_J3041 As Decimal = CDec(Reader("tb1_J3041"))

                    Dim wk_J4014 As Decimal = CDec(Reader("tb1_J4014"))
                    Dim wk_J4015 As Decimal = CDec(Reader("tb1_J4015"))
                    Dim wk_J4016 As Decimal = CDec(Reader("tb1_J4016"))
                    Dim wk_J4017 As Decimal = CDec(Reader("tb1_J4017"))
                    Dim wk_J4018 As Decimal = CDec(Reader("tb1_J4018"))
                    Dim wk_J4040 As Decimal = CDec(Reader("tb1_J4040"))
                    Dim wk_J4041 As Decimal = CDec(Reader("tb1_J4041"))

                    Dim wk_J6014 As Decimal = CDec(Reader("tb1_J6014"))
                    Dim wk_J6015 As Decimal = CDec(Reader("tb1_J6015"))
                    Dim wk_J6016 As Decimal = CDec(Reader("tb1_J6016"))
                    Dim wk_J6017 As Decimal = CDec(Reader("tb1_J6017"))
                    Dim wk_J6018 As Decimal = CDec(Reader("tb1_J6018"))
                    Dim wk_J6040 As Decimal = CDec(Reader("tb1_J6040"))
                    Dim wk_J6041 As Decimal = CDec(Reader("tb1_J6041"))

                    ' The statement is rebuilt on each pass, and each Decimal sum is turned into
                    ' text by concatenation, so the totals go into the SQL as literal values, not
                    ' as parameters.
                    SqlString = "UPDATE JISNC12 SET "
                    ' Each group total is its 014 to 018, 040 and 041 columns. For example,
                    ' 10+20+30+0+5+1+4 writes 70 to J1019.
                    SqlString = SqlString & " J1019 =  " & (wk_J1014 + wk_J1015 + wk_J1016 + wk_J1017 + wk_J1018 + wk_J1040 + wk_J1041)
                    ' The other four totals follow the same pattern with their own prefix; for
                    ' example, J2 values of 1, 2, 3, 4, 5, 6 and 7 write 28 to J2019.
                    SqlString = SqlString & ",J2019 =  " & (wk_J2014 + wk_J2015 + wk_J2016 + wk_J2017 + wk_J2018 + wk_J2040 + wk_J2041)
                    SqlString = SqlString & ",J3019 =  " & (wk_J3014 + wk_J3015 + wk_J3016 + wk_J3017 + wk_J3018 + wk_J3040 + wk_J3041)
                    SqlString = SqlString & ",J4019 =  " & (wk_J4014 + wk_J4015 + wk_J4016 + wk_J4017 + wk_J4018 + wk_J4040 + wk_J4041)
                    SqlString = SqlString & ",J6019 =  " & (wk_J6014 + wk_J6015 + wk_J6016 + wk_J6017 + wk_J6018 + wk_J6040 + wk_J6041)
                    ' PKSEQ picks out the single row that was read, so each total goes back to the
                    ' row it came from.
                    SqlString = SqlString + (" where PKSEQ = " & Reader("tb1_PKSEQ") & ";")

                    ' Every matching row gets its own UPDATE statement.
                    _database.ExecuteSql(SqlString)
                End While
            End If
            ' True is also returned when no row matched. Failures never return False; they throw.
            Return True

        Catch ex As Exception
            ' The method name is added to the message, and the original exception is kept as the
            ' inner exception.
            Throw New Exception("JNC12更 " & ex.Message, ex)
        Finally
            ' The reader is disposed on both the normal and the exception path.
            If Reader IsNot Nothing Then
                ' Disposing releases the open result set whether the loop finished, was skipped or
                ' was cut short by an exception, and the Catch above rethrows only after this
                ' block has run.
                Reader.Dispose()
            End If
        End Try

    End Function

End Class
