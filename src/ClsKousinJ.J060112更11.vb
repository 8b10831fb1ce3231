' Rebuilds the JISY07WK work table from JISY08F121 for the current fiscal year, prefecture and
' insurer scope. Each qualifying JISY08F121 row becomes one JISY07WK row. The row's key and text
' columns are copied across, and its J00xx figures are filled from Refer2 lookups in JISY08KF711
' and JISY08F121. Every lookup reads both the row's DIV and the companion DIV+30. The FiscalYear,
' PrefectureNumber and InsurerNumber members must be set before the call, since they are spliced
' into the SQL.
Partial Public Class ClsKousinJ

    ''' <summary>
    ''' gikbn1 selects the insurer scope: 0 keeps only InsurerNumber, and 1 keeps every insurer
    ''' whose 保険者マスタ SEL is 1. Any other value matches no rows, so the work table is left empty. The
    ''' function returns True or throws, because the Catch block rethrows.
    ''' </summary>
    Function J060112更11(ByVal gikbn1 As Integer) As Boolean
        Dim reader As Odbc.OdbcDataReader = Nothing
        Dim ret As Boolean = False
        Dim sql As String
        Dim sql2 As String

        ' Clears the whole work table before refilling it. This runs outside the Try, so a failure
        ' here is not prefixed with the method name.
        _database.ExecuteSql("Delete From JISY07WK")

        sql = "select "
        sql += " tb1.NENDO as tb1_NENDO"
        sql += ",tb1.TUKI as tb1_TUKI"
        sql += ",tb1.TCD as tb1_TCD"
        sql += ",tb1.HCD as tb1_HCD"
        sql += ",tb1.DIV as tb1_DIV"
        sql += ",tb1.CHKKEY as tb1_CHKKEY"
        sql += ",tb1.J0001 as tb1_J0001"
        sql += ",tb1.J0002 as tb1_J0002"
        sql += ",tb1.J0003 as tb1_J0003"
        sql += ",tb1.J0004 as tb1_J0004"
        sql += ",tb1.J0010 as tb1_J0010"
        sql += ",tb1.J0017 as tb1_J0017"
        sql += ",tb1.J0011 as tb1_J0011"
        sql += ",tb1.J0014 as tb1_J0014"
        sql += " from JISY08F121 as tb1"
        ' Keeps rows in HCD 300–887 and DIV 1–30 with a non-empty J0010. A row must also have a
        ' nonzero J0011 either on itself or on its DIV+30 partner. For example, DIV 5 qualifies
        ' through its own J0011 or through the J0011 of DIV 35.
        sql += "  where tb1.NENDO =  '" + FiscalYear + "' " _
            & " and  tb1.TCD =  " + PrefectureNumber.ToString + " " _
            & " and  ((tb1.HCD =  " + InsurerNumber.ToString + " " _
            & " and   " + gikbn1.ToString + " = 0) " _
            & "or ( " _
            & "(select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1 " _
            & " and   " + gikbn1.ToString + "= 1)) " _
            & " and  tb1.J0010<>'' " _
            & " and  tb1.HCD between 300 and 887 " _
            & " and  tb1.DIV between 01 and 30 " _
            & " and  (tb1.J0011<>0 " _
            & " or  ( " _
            & "(select J0011 from JISY08F121 where  NENDO = tb1.NENDO  and  TCD = tb1.TCD  and  HCD = tb1.HCD  and  DIV = tb1.DIV+30) <>0)) "


        Try

            reader = CType(_database.ExecuteSql2(sql), Odbc.OdbcDataReader)

            If reader.HasRows Then
                ' Issues one INSERT per source row with no enclosing transaction shown. A failure
                ' partway through leaves the rows already inserted in JISY07WK.
                Do While reader.Read()
                    sql2 = "insert into JISY07WK("
                    sql2 += "  NENDO"
                    sql2 += " ,TUKI"
                    sql2 += " ,TCD"
                    sql2 += " ,HCD"
                    sql2 += " ,DIV"
                    sql2 += " ,CHKKEY"
                    sql2 += " ,J0001"
                    sql2 += " ,J0002"
                    sql2 += " ,J0003"
                    sql2 += " ,J0004"
                    sql2 += " ,J0040"
                    sql2 += " ,J0041"
                    sql2 += " ,J0042"
                    sql2 += " ,J0044"
                    sql2 += " ,J0045"
                    sql2 += " ,J0341"
                    sql2 += " ,J0345"
                    sql2 += " ,J0641"
                    sql2 += " ,J0645"
                    sql2 += " ,J0041SORT"
                    sql2 += ")"
                    sql2 += " values("
                    sql2 += " '" & reader("tb1_NENDO") & "'"
                    ' A null TUKI is written as SQL null rather than as an empty quoted string.
                    ' The text columns below have their single quotes doubled so the literal stays
                    ' well formed.
                    sql2 += "," & (IIf(IsDBNull(reader("tb1_TUKI")), "null", "'" & reader("tb1_TUKI") & "'"))
                    sql2 += "," + reader("tb1_TCD").ToString
                    sql2 += "," + reader("tb1_HCD").ToString
                    sql2 += ",'" & reader("tb1_DIV") & "'"
                    sql2 += ",'" & reader("tb1_CHKKEY").ToString.Replace("'", "''") & "'"
                    sql2 += ",'" & reader("tb1_J0001").ToString().Replace("'", "''") & "'"
                    sql2 += ",'" & reader("tb1_J0002").ToString().Replace("'", "''") & "'"
                    sql2 += ",'" & reader("tb1_J0003").ToString().Replace("'", "''") & "'"
                    sql2 += ",'" & reader("tb1_J0004").ToString().Replace("'", "''") & "'"
                    sql2 += ",'" & reader("tb1_J0010").ToString().Replace("'", "''") & "'"
                    ' J0041 combines, with +, the Refer2 results for KBN '7114' at DIV and at
                    ' DIV+30. For DIV 5, that means the rows with DIV 5 and DIV 35. The empty last
                    ' argument is passed on each Refer2 call.
                    sql2 += "," & (Refer2("JISY08KF711", "J0011-J0014", "NENDO = '" & reader("tb1_NENDO") & "'" _
                                          & " And " & "TCD" & " = " & reader("tb1_TCD") & " And " & "HCD" & " = " & reader("tb1_HCD") & " And " & "DIV" & " = " & reader("tb1_DIV") & " And " & "KBN" & " = " & "'7114'", "") _
                                    + Refer2("JISY08KF711", "J0011-J0014", "NENDO = '" & reader("tb1_NENDO") & "'" _
                                          & " And " & "TCD" & " = " & reader("tb1_TCD") & " And " & "HCD" & " = " & reader("tb1_HCD") & " And " & "DIV" & " = " & (reader("tb1_DIV") + 30) & " And " & "KBN" & " = " & "'7114'", "") _
                                    + 0)
                    ' J0042 is always written as 0, as are J0045, J0345 and J0645 below.
                    sql2 += ",0"
                    ' J0044 takes this row's J0017 unchanged, quoted as text.
                    sql2 += ",'" & (reader("tb1_J0017") + 0) & "'"
                    sql2 += ",0"
                    ' J0341 follows the same DIV and DIV+30 pattern as J0041, using KBN '7115'.
                    sql2 += "," & (Refer2("JISY08KF711", "J0011-J0014", "NENDO = '" & reader("tb1_NENDO") & "'" _
                                          & " And " & "TCD" & " = " & reader("tb1_TCD") & " And " & "HCD" & " = " & reader("tb1_HCD") & " And " & "DIV" & " = " & reader("tb1_DIV") & " And " & "KBN" & " = " & "'7115'", "") _
                                    + Refer2("JISY08KF711", "J0011-J0014", "NENDO = '" & reader("tb1_NENDO") & "'" _
                                          & " And " & "TCD" & " = " & reader("tb1_TCD") & " And " & "HCD" & " = " & reader("tb1_HCD") & " And " & "DIV" & " = " & (reader("tb1_DIV") + 30) & " And " & "KBN" & " = " & "'7115'", "") _
                                    + 0)
                    sql2 += ",0"
                    ' J0641 follows the same pattern again with KBN '7116'.
                    sql2 += "," & (Refer2("JISY08KF711", "J0011-J0014", "NENDO = '" & reader("tb1_NENDO") & "'" _
                                          & " And " & "TCD" & " = " & reader("tb1_TCD") & " And " & "HCD" & " = " & reader("tb1_HCD") & " And " & "DIV" & " = " & reader("tb1_DIV") & " And " & "KBN" & " = " & "'7116'", "") _
                                    + Refer2("JISY08KF711", "J0011-J0014", "NENDO = '" & reader("tb1_NENDO") & "'" _
                                          & " And " & "TCD" & " = " & reader("tb1_TCD") & " And " & "HCD" & " = " & reader("tb1_HCD") & " And " & "DIV" & " = " & (reader("tb1_DIV") + 30) & " And " & "KBN" & " = " & "'7116'", "") _
                                    + 0)
                    sql2 += ",0"
                    ' J0041SORT is this row's J0011 minus J0014, plus the Refer2 result of
                    ' J0011-J0014 on the DIV+30 row of JISY08F121 itself.
                    sql2 += "," & (reader("tb1_J0011") - reader("tb1_J0014") + Refer2("JISY08F121", "J0011-J0014", "NENDO = '" & reader("tb1_NENDO") & "'" _
                                     & " And " & "TCD" & " = " & reader("tb1_TCD") & " And " & "HCD" & " = " & reader("tb1_HCD") & " And " & "DIV" & " = " & (reader("tb1_DIV") + 30), "") + 0)
                    sql2 += ");"

                    _database.ExecuteSql(sql2)
                Loop
            End If
            ' Reached only after every selected row has been inserted.
            ret = True


        Catch ex As Exception
            ' Wraps any failure with the method name and keeps the original as the inner
            ' exception.
            Throw New Exception("J060112更11 " + ex.Message, ex)
        Finally
            ' Closes the reader whether the loop finished or threw.
            If reader IsNot Nothing Then reader.Dispose()
        End Try

        Return ret
    End Function

End Class
