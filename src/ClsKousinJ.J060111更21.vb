Imports System.Data.Odbc

Partial Public Class ClsKousinJ

#Region "事業所別合計データ更新"
    ''' <summary>
    ''' Rebuilds the JISY07WK work table from JISY08F221 rows for FiscalYear and PrefectureNumber.
    ''' It first deletes every work row, then inserts one work row per matching source row for
    ''' divisions 01 to 30. It adds figures from JISY08KF721 and from each row's partner row at
    ''' DIV+30 through Refer2. J060111更13 and J060111更23 read J0041, J0044, J0341 and J0641 from
    ''' these work rows, joined on NENDO, TCD and HCD. Failures are rethrown with the method name,
    ''' so it never returns False.
    ''' </summary>
    Public Function J060111更21(ByVal gikbn1 As Integer) As Boolean
        Dim myReader As OdbcDataReader = Nothing
        J060111更21 = False

        'Work削除
        _database.ExecuteSql("Delete From JISY07WK")

        Dim sql As String

        sql = "select "
        sql &= " tb1.NENDO as tb1_NENDO"
        sql &= ",tb1.TUKI as tb1_TUKI"
        sql &= ",tb1.TCD as tb1_TCD"
        sql &= ",tb1.HCD as tb1_HCD"
        sql &= ",tb1.DIV as tb1_DIV"
        sql &= ",tb1.CHKKEY as tb1_CHKKEY"
        sql &= ",tb1.J0001 as tb1_J0001"
        sql &= ",tb1.J0002 as tb1_J0002"
        sql &= ",tb1.J0003 as tb1_J0003"
        sql &= ",tb1.J0004 as tb1_J0004"
        sql &= ",tb1.J0010 as tb1_J0010"
        sql &= ",tb1.J0017 as tb1_J0017"
        sql &= ",tb1.J0011 as tb1_J0011"
        sql &= ",tb1.J0014 as tb1_J0014"
        sql &= " from JISY08F221 as tb1"

        sql &= "  where tb1.NENDO = " & " '" & FiscalYear & "' "
        sql &= " " & " and " & " tb1.TCD = " & PrefectureNumber.ToString & " "
        ' gikbn1 0 keeps only InsurerNumber, and 1 keeps every insurer whose SEL is 1. Any other
        ' value matches no row.
        sql &= " " & " and " & " ((tb1.HCD = " & InsurerNumber.ToString & " and  " & gikbn1.ToString & " = 0) or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and  " & gikbn1.ToString & "= 1))"
        sql &= " " & " and " & " tb1.J0010<>''"
        '更生，更労廃止
        sql &= " " & " and " & " tb1.HCD between 300 and 887"
        ' Only divisions 01 to 30 are read as rows. Their partner rows at DIV+30 (31 to 60) are
        ' reached through the subquery and the Refer2 calls below.
        sql &= " " & " and " & " tb1.DIV between 01 and 30"
        ' A row passes if its own J0011 or its DIV+30 partner's J0011 is nonzero. When no partner
        ' row exists, the subquery yields NULL, the comparison is not true, and only the row's own
        ' J0011 counts.
        sql = sql & " " & " and " & " (tb1.J0011<>0 " & " or " _
& " ( (select J0011 from JISY08F221 where  NENDO = tb1.NENDO  and  TCD = tb1.TCD  and  HCD = tb1.HCD  and  DIV = tb1.DIV+30) <>0)) "
        ' The delete runs before this Try, so a failure there is not prefixed with the method
        ' name. It also empties the whole work table, not only this year and scope.
        Try
            myReader = _database.ExecuteSql2(sql)
            If myReader.HasRows Then
                Do While myReader.Read
                    Dim SQL1 As String
                    SQL1 = "insert into JISY07WK("
                    SQL1 &= "  NENDO"
                    SQL1 &= " ,TUKI"
                    SQL1 &= " ,TCD"
                    SQL1 &= " ,HCD"
                    SQL1 &= " ,DIV"
                    SQL1 &= " ,CHKKEY"
                    SQL1 &= " ,J0001"
                    SQL1 &= " ,J0002"
                    SQL1 &= " ,J0003"
                    SQL1 &= " ,J0004"
                    SQL1 &= " ,J0040"
                    SQL1 &= " ,J0041"
                    SQL1 &= " ,J0042"
                    SQL1 &= " ,J0044"
                    SQL1 &= " ,J0045"
                    SQL1 &= " ,J0341"
                    SQL1 &= " ,J0345"
                    SQL1 &= " ,J0641"
                    SQL1 &= " ,J0645"
                    SQL1 &= " ,J0041SORT"
                    SQL1 &= ")"
                    SQL1 &= " values("
                    SQL1 &= " '" & myReader("tb1_NENDO") & "'"
                    ' A NULL TUKI is written as SQL null rather than as a quoted empty string.
                    SQL1 &= "," & IIf(IsDBNull(myReader("tb1_TUKI")), "null", "'" & myReader("tb1_TUKI") & "'")
                    SQL1 &= "," & myReader("tb1_TCD").ToString
                    SQL1 &= "," & myReader("tb1_HCD").ToString
                    SQL1 &= ",'" & myReader("tb1_DIV") & "'"
                    SQL1 &= ",'" & myReader("tb1_CHKKEY").ToString.Replace("'", "''") & "'"
                    SQL1 &= ",'" & myReader("tb1_J0001").ToString.Replace("'", "''") & "'"
                    SQL1 &= ",'" & myReader("tb1_J0002").ToString.Replace("'", "''") & "'"
                    SQL1 &= ",'" & myReader("tb1_J0003").ToString.Replace("'", "''") & "'"
                    SQL1 &= ",'" & myReader("tb1_J0004").ToString.Replace("'", "''") & "'"
                    SQL1 &= ",'" & myReader("tb1_J0010").ToString.Replace("'", "''") & "'"
                    '退職者医療交付金
                    SQL1 &= "," & (Refer2("JISY08KF721", "J0011-J0014", "NENDO = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD") & " And " & "DIV" & " = " & myReader("tb1_DIV") & " And " & "KBN" & " = " & "'7211'", "") + Refer2("JISY08KF721", "J0011-J0014", "NENDO = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD") & " And " & "DIV" & " = " & myReader("tb1_DIV") + 30 & " And " & "KBN" & " = " & "'7211'", "") + 0)
                    ' J0042, J0045, J0345 and J0645 are always inserted as 0.
                    SQL1 &= ",0"
                    ' J0044 takes J0017 unrounded. The readers round it to 4 places.
                    SQL1 &= ",'" & myReader("tb1_J0017") + 0 & "'"
                    SQL1 &= ",0"
                    ' The same paired sum with KBN '7212' fills J0341.
                    SQL1 &= "," & (Refer2("JISY08KF721", "J0011-J0014", "NENDO = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD") & " And " & "DIV" & " = " & myReader("tb1_DIV") & " And " & "KBN" & " = " & "'7212'", "") + Refer2("JISY08KF721", "J0011-J0014", "NENDO = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD") & " And " & "DIV" & " = " & myReader("tb1_DIV") + 30 & " And " & "KBN" & " = " & "'7212'", "") + 0)
                    SQL1 &= ",0"
                    ' The same paired sum with KBN '7213' fills J0641.
                    SQL1 &= "," & (Refer2("JISY08KF721", "J0011-J0014", "NENDO = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD") & " And " & "DIV" & " = " & myReader("tb1_DIV") & " And " & "KBN" & " = " & "'7213'", "") + Refer2("JISY08KF721", "J0011-J0014", "NENDO = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD") & " And " & "DIV" & " = " & myReader("tb1_DIV") + 30 & " And " & "KBN" & " = " & "'7213'", "") + 0)
                    SQL1 &= ",0"
                    ' J0041SORT is this row's J0011 minus J0014, plus the same difference from its
                    ' DIV+30 row in JISY08F221. For example, 1000 - 200 + 50 gives 850.
                    SQL1 &= "," & myReader("tb1_J0011") - myReader("tb1_J0014") + Refer2("JISY08F221", "J0011-J0014", "NENDO = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD") & " And " & "DIV" & " = " & myReader("tb1_DIV") + 30, "") + 0
                    SQL1 &= ");"
                    ' Each insert runs while the reader is still open. Rows inserted before a
                    ' failure are not undone by this method.
                    _database.ExecuteSql(SQL1)
                Loop
            End If
            J060111更21 = True
        Catch ex As Exception
            Throw New Exception("J060111更21 " & ex.Message, ex)
        Finally
            If myReader IsNot Nothing Then
                myReader.Dispose()
            End If
        End Try
    End Function
#End Region

End Class
