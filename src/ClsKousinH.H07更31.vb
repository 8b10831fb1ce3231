Partial Public Class ClsKousinH

#Region "H07更31 範囲固定獲得"
    ''' <summary>
    ''' Rebuilds the HENY08WK work table from HENY09F31 for FiscalYear, PrefectureNumber and the
    ''' insurers that gikbn1 selects, with one inserted row per selected source row. H07更32 joins
    ''' HENY08WK to HENY08002, so this method must run first for that update to see current data. It
    ''' returns True when the loop finishes, including when nothing matches.
    ''' </summary>
    Function H07更31(gikbn1 As Integer) As Boolean

        Dim reader As Odbc.OdbcDataReader = Nothing
        Dim flg_status As Boolean = False
        Dim sql_txt As String
        Dim insSql As String
        ' The delete runs before the Try on every call, so the work table is left empty when no
        ' row matches or the select fails. An error here does not get the method name prefix.
        _database.ExecuteSql("Delete From HENY08WK")

        '事業所情報取得
        sql_txt = "select "
        sql_txt = sql_txt & " tb1.NENDO as tb1_NENDO"
        sql_txt = sql_txt & ",tb1.TUKI as tb1_TUKI"
        sql_txt = sql_txt & ",tb1.TCD as tb1_TCD"
        sql_txt = sql_txt & ",tb1.HCD as tb1_HCD"
        sql_txt = sql_txt & ",tb1.DIV as tb1_DIV"
        sql_txt = sql_txt & ",tb1.CHKKEY as tb1_CHKKEY"
        sql_txt = sql_txt & ",tb1.H0001 as tb1_H0001"
        sql_txt = sql_txt & ",tb1.H0002 as tb1_H0002"
        sql_txt = sql_txt & ",tb1.H0003 as tb1_H0003"
        sql_txt = sql_txt & ",tb1.H0004 as tb1_H0004"
        sql_txt = sql_txt & ",tb1.H0010 as tb1_H0010"
        sql_txt = sql_txt & ",tb1.H0011 as tb1_H0011"
        sql_txt = sql_txt & ",tb1.H0014 as tb1_H0014"
        sql_txt = sql_txt & ",tb1.H0017 as tb1_H0017"
        sql_txt = sql_txt & " from HENY09F31 as tb1"
        sql_txt = sql_txt & "  where tb1.NENDO =  '" & FiscalYear & "' "
        sql_txt = sql_txt & " and  tb1.TCD =  " & PrefectureNumber.ToString & " "
        ' A gikbn1 of 0 keeps only InsurerNumber, 1 keeps every insurer whose SEL in 保険者マスタ is 1,
        ' and any other value matches no rows.
        sql_txt = sql_txt & " and  ((tb1.HCD =  " & InsurerNumber.ToString & " "
        sql_txt = sql_txt & " and   " & gikbn1.ToString & " = 0)"
        sql_txt = sql_txt & " or (" _
                          & " (select SEL from 保険者マスタ where " _
                          & " TCD = tb1.TCD " _
                          & " and  HCD = tb1.HCD)" _
                          & " " _
                          & " = 1" _
                          & "  and  " _
                          & " " & gikbn1.ToString & "= 1))"
        ' Rows with an empty H0010 are skipped; that value becomes H0040 in the work row.
        sql_txt = sql_txt & "  and  tb1.H0010<>''"
        ' HCD and DIV are compared as numbers, so the leading zeros do nothing: HCD runs from 1 to
        ' 299 and DIV from 1 to 18.
        sql_txt = sql_txt & "  and  tb1.HCD between 001 and 299 "
        sql_txt = sql_txt & " and  tb1.DIV between 01 and 18 "
        ' A row is kept when its own H0011 is nonzero, or when the row 18 divisions higher for the
        ' same year, prefecture and insurer has a nonzero H0011; for DIV 3 that partner is DIV 21.
        ' With no partner row, the subquery gives NULL and that half of the test is not true.
        sql_txt = sql_txt & " and  (tb1.H0011<>0"
        sql_txt = sql_txt & " or (" _
                              & " (select H0011 from HENY09F31 where " _
                              & " NENDO = tb1.NENDO" _
                              & "  and  TCD = tb1.TCD" _
                              & "  and  HCD = tb1.HCD" _
                              & "  and  DIV = tb1.DIV+18)" _
                              & ""
        sql_txt = sql_txt & " <>0)) "

        Try
            reader = _database.ExecuteSql2(sql_txt)
            If reader.HasRows Then
                While reader.Read

                    insSql = "insert into HENY08WK("
                    insSql = insSql & "  NENDO"
                    insSql = insSql & " ,TUKI"
                    insSql = insSql & " ,TCD"
                    insSql = insSql & " ,HCD"
                    insSql = insSql & " ,DIV"
                    insSql = insSql & " ,CHKKEY"
                    insSql = insSql & " ,H0001"
                    insSql = insSql & " ,H0002"
                    insSql = insSql & " ,H0003"
                    insSql = insSql & " ,H0004"
                    insSql = insSql & " ,H0040"
                    insSql = insSql & " ,H0042"
                    insSql = insSql & " ,H0043"
                    insSql = insSql & " ,H0044"
                    insSql = insSql & " ,H0045"
                    insSql = insSql & " ,H0047"
                    insSql = insSql & " ,H0048"
                    insSql = insSql & ")"
                    insSql = insSql & " values("
                    ' The values must follow the column list above in order: H0010 fills H0040,
                    ' the computed difference fills H0042, and H0017 fills H0047.
                    insSql = insSql + (" '" & reader("tb1_NENDO") & "'")
                    ' TUKI is written as null whatever the source row holds.
                    insSql = insSql & "," & "null"
                    insSql = insSql & "," + reader("tb1_TCD").ToString
                    insSql = insSql & "," + reader("tb1_HCD").ToString
                    insSql = insSql + (",'" & reader("tb1_DIV") & "'")
                    ' Text values have each single quote doubled before they are wrapped in
                    ' quotes.
                    insSql = insSql + (",'" & reader("tb1_CHKKEY").ToString.Replace("'", "''") & "'")
                    insSql = insSql + (",'" & reader("tb1_H0001").ToString.Replace("'", "''") & "'")
                    insSql = insSql + (",'" & reader("tb1_H0002").ToString.Replace("'", "''") & "'")
                    insSql = insSql + (",'" & reader("tb1_H0003").ToString.Replace("'", "''") & "'")
                    insSql = insSql + (",'" & reader("tb1_H0004").ToString.Replace("'", "''") & "'")
                    insSql = insSql + (",'" & reader("tb1_H0010").ToString.Replace("'", "''") & "'")
                    ' H0042 is this row's H0011 minus H0014, plus the same difference from the
                    ' DIV+18 row read through Refer2. The + binds before &, so DIV 3 builds the
                    ' condition DIV = 21. For example, 500 - 100 + (200 - 50) gives 550.
                    insSql = insSql + ("," & (reader("tb1_H0011") - reader("tb1_H0014") + Refer2("HENY09F31",
                                            "H0011-H0014", "NENDO = " & "'" & reader("tb1_NENDO") & "'" & " And " _
                                                 & "TCD" & " = " & reader("tb1_TCD") & " And " _
                                                 & "HCD" & " = " & reader("tb1_HCD") & " And " _
                                                 & "DIV" & " = " & reader("tb1_DIV") + 18, "") + 0))
                    insSql = insSql & ",0"
                    insSql = insSql & ",0"
                    insSql = insSql & ",0"
                    insSql = insSql + (",'" & reader("tb1_H0017") + 0 & "'")
                    insSql = insSql & ",0"
                    insSql = insSql & ");"
                    ' Each insert runs while the reader is still open. A failing insert leaves the
                    ' loop through the Catch, and the rows inserted before it stay in the work
                    ' table.
                    _database.ExecuteSql(insSql)

                End While

            End If

            flg_status = True


            Return flg_status
        Catch ex As Exception
            Throw New Exception("H07更31 " & ex.Message, ex)
        Finally
            If reader IsNot Nothing Then
                reader.Dispose()
            End If
        End Try
        '処理結果返し

    End Function
#End Region

End Class
