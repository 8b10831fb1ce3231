' Copies selected rows of two source tables into the work table JISY07WK, with one insert for each
' matching source row. J06011更21 empties JISY07WK and then copies rows from JISY08F221. J06011Z更21
' copies rows from JISY08F21F without clearing, so its rows are added to whatever the work table
' already holds. Both methods filter on FiscalYear, PrefectureNumber, and either InsurerNumber or
' the SEL flag of 保険者マスタ, and both fold each row with DIV 1 to 30 together with its partner row at
' DIV + 30. Because the two methods share the work table, calling J06011更21 after J06011Z更21
' discards what J06011Z更21 wrote.
Option Strict Off
Option Explicit On

Partial Public Class ClsKousinJ

    ''' <summary>
    ''' Returns True once every matching row is copied; any failure in the query or an insert is
    ''' rethrown, so the shown paths never return False.
    ''' </summary>
    Public Function J06011更21(ByVal gikbn1 As Integer) As Boolean
        Dim dr As Odbc.OdbcDataReader = Nothing
        Dim bRet As Boolean = False

        ' Runs outside the Try, so a failing delete propagates unwrapped, without the method name
        ' prefix.
        _database.ExecuteSql("Delete From JISY07WK")


        Dim sql As String = "select "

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
        sql &= ",tb1.J0011 as tb1_J0011"
        sql &= ",tb1.J0014 as tb1_J0014"
        sql &= ",tb1.J0017 as tb1_J0017"
        sql &= " from JISY08F221 as tb1"

        ' gikbn1 is inlined as a literal: 0 selects only rows of InsurerNumber, 1 selects every
        ' insurer whose 保険者マスタ SEL is 1, and any other value matches no insurer. Rows need a
        ' non-empty J0010, HCD 300 to 887 and DIV 1 to 30. A row is kept when either its own J0011
        ' or the J0011 of its partner row at DIV + 30 is non-zero; for example, DIV 5 with J0011 0
        ' survives if DIV 35 has J0011 12.
        sql &= "  where tb1.NENDO =  '" & FiscalYear & "'" & _
          "  and  tb1.TCD =  " & PrefectureNumber.ToString & "  and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0) " & _
           "or ( (select SEL from 保険者マスタ " & _
           "where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1))  and  tb1.J0010<>''  and  tb1.HCD between 300 and 887  and  tb1.DIV between 01 and 30 " & _
           " and  (tb1.J0011<>0  or  ( (select J0011 from JISY08F221 where  NENDO = tb1.NENDO  and  TCD = tb1.TCD  and  HCD = tb1.HCD " & _
           " and  DIV = tb1.DIV+30) <>0)) "

        Try
            dr = _database.ExecuteSql2(sql)

            If dr.HasRows = True Then

                While dr.Read()
                    Dim sqlInsert As String = "insert into JISY07WK("
                    sqlInsert &= "  NENDO"
                    sqlInsert &= " ,TUKI"
                    sqlInsert &= " ,TCD"
                    sqlInsert &= " ,HCD"
                    sqlInsert &= " ,DIV"
                    sqlInsert &= " ,CHKKEY"
                    sqlInsert &= " ,J0001"
                    sqlInsert &= " ,J0002"
                    sqlInsert &= " ,J0003"
                    sqlInsert &= " ,J0004"
                    sqlInsert &= " ,J0040"
                    sqlInsert &= " ,J0041"
                    sqlInsert &= " ,J0042"
                    sqlInsert &= " ,J0044"
                    sqlInsert &= " ,J0045"
                    sqlInsert &= ")"

                    sqlInsert &= " values("

                    sqlInsert &= " '" & SqlText(dr("tb1_NENDO")) & "'"

                    ' TUKI may be null in the source and is then written as SQL null rather than
                    ' as quoted text.
                    sqlInsert &= "," & IIf(IsDBNull(dr("tb1_TUKI")), "null", "'" & SqlText(dr("tb1_TUKI")) & "'")

                    sqlInsert &= "," & dr("tb1_TCD").ToString
                    sqlInsert &= "," & dr("tb1_HCD").ToString

                    sqlInsert &= ",'" & SqlText(dr("tb1_DIV")) & "'"

                    sqlInsert &= ",'" & SqlText(dr("tb1_CHKKEY")) & "'"


                    sqlInsert &= ",'" & SqlText(dr("tb1_J0001")) & "'"
                    sqlInsert &= ",'" & SqlText(dr("tb1_J0002")) & "'"
                    sqlInsert &= ",'" & SqlText(dr("tb1_J0003")) & "'"
                    sqlInsert &= ",'" & SqlText(dr("tb1_J0004")) & "'"
                    ' J0010 is stored into J0040, following the column order of the insert list.
                    sqlInsert &= ",'" & SqlText(dr("tb1_J0010")) & "'"

                    ' J0041 takes this row's J0011 minus J0014 and adds the same difference, read
                    ' by Refer2, from the partner row at DIV + 30. Because + binds tighter than &,
                    ' DIV 5 yields the condition DIV = 35. Example: J0011 100 and J0014 20 here,
                    ' with 50 and 10 on the partner, gives 120.
                    sqlInsert &= "," & (dr("tb1_J0011") - dr("tb1_J0014") + Refer2("JISY08F221", "J0011-J0014", "NENDO = '" & SqlText(dr("tb1_NENDO")) & "'" & _
                    " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "DIV" & " = " & dr("tb1_DIV") + 30, "") + 0)

                    ' J0042 here and J0045 below are always written as 0.
                    sqlInsert &= ",0"
                    ' Adding 0 forces J0017 through numeric conversion before it is quoted into
                    ' J0044.
                    sqlInsert &= ",'" & dr("tb1_J0017") + 0 & "'"
                    sqlInsert &= ",0"

                    sqlInsert &= ");"

                    _database.ExecuteSql(sqlInsert)

                End While
            End If

            ' Reached only when the query and every insert have succeeded.
            bRet = True
        Catch ex As Exception
            ' Prefixes the method name to the message and keeps the original exception as
            ' InnerException.
            Throw New Exception("J06011更21 " & ex.Message, ex)
        Finally
            ' Closes the reader on both success and failure.
            If dr IsNot Nothing Then dr.Dispose()
        End Try

        Return bRet

    End Function

    ''' <summary>
    ''' Uses the same selection as J06011更21 but over JISY08F21F, and appends to JISY07WK without
    ''' deleting first; rows are written under the partner division DIV + 30.
    ''' </summary>
    Public Function J06011Z更21(ByVal gikbn1 As Integer) As Boolean
        Dim dr As Odbc.OdbcDataReader = Nothing
        Dim bRet As Boolean = False


        Dim sql As String = "select "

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
        sql &= ",tb1.J0011 as tb1_J0011"
        sql &= ",tb1.J0014 as tb1_J0014"
        sql &= ",tb1.J0017 as tb1_J0017"
        sql &= " from JISY08F21F as tb1"

        sql &= "  where tb1.NENDO =  '" & FiscalYear & "'" & _
          "  and  tb1.TCD =  " & PrefectureNumber.ToString & "  and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0) " & _
           "or ( (select SEL from 保険者マスタ " & _
           "where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1))  and  tb1.J0010<>''  and  tb1.HCD between 300 and 887  and  tb1.DIV between 01 and 30 " & _
           " and  (tb1.J0011<>0  or  ( (select J0011 from JISY08F21F where  NENDO = tb1.NENDO  and  TCD = tb1.TCD  and  HCD = tb1.HCD " & _
           " and  DIV = tb1.DIV+30) <>0)) "

        Try
            dr = _database.ExecuteSql2(sql)

            If dr.HasRows = True Then

                While dr.Read()
                    Dim sqlInsert As String = "insert into JISY07WK("
                    sqlInsert &= "  NENDO"
                    sqlInsert &= " ,TUKI"
                    sqlInsert &= " ,TCD"
                    sqlInsert &= " ,HCD"
                    sqlInsert &= " ,DIV"
                    sqlInsert &= " ,CHKKEY"
                    sqlInsert &= " ,J0001"
                    sqlInsert &= " ,J0002"
                    sqlInsert &= " ,J0003"
                    sqlInsert &= " ,J0004"
                    sqlInsert &= " ,J0040"
                    sqlInsert &= " ,J0041"
                    sqlInsert &= " ,J0042"
                    sqlInsert &= " ,J0044"
                    sqlInsert &= " ,J0045"
                    sqlInsert &= ")"

                    sqlInsert &= " values("

                    sqlInsert &= " '" & SqlText(dr("tb1_NENDO")) & "'"

                    sqlInsert &= "," & IIf(IsDBNull(dr("tb1_TUKI")), "null", "'" & SqlText(dr("tb1_TUKI")) & "'")

                    sqlInsert &= "," & dr("tb1_TCD").ToString
                    sqlInsert &= "," & dr("tb1_HCD").ToString

                    ' DIV 5 is stored as '35'.
                    sqlInsert &= ",'" & dr("tb1_DIV") + 30 & "'"

                    ' CHKKEY keeps only its first 15 characters, followed by the new division, so
                    ' DIV 5 makes it end in 35. A CHKKEY shorter than 15 characters makes
                    ' Substring throw, and the Catch wraps that exception.
                    sqlInsert &= ",'" & SqlText(dr("tb1_CHKKEY").ToString.Substring(0, 15) & dr("tb1_DIV") + 30) & "'"


                    sqlInsert &= ",'" & SqlText(dr("tb1_J0001")) & "'"
                    sqlInsert &= ",'" & SqlText(dr("tb1_J0002")) & "'"
                    sqlInsert &= ",'" & SqlText(dr("tb1_J0003")) & "'"
                    sqlInsert &= ",'" & SqlText(dr("tb1_J0004")) & "'"
                    sqlInsert &= ",'" & SqlText(dr("tb1_J0010")) & "'"

                    ' J0041 is computed exactly as in J06011更21, with the partner lookup made
                    ' against JISY08F21F.
                    sqlInsert &= "," & (dr("tb1_J0011") - dr("tb1_J0014") + Refer2("JISY08F21F", "J0011-J0014", "NENDO = '" & SqlText(dr("tb1_NENDO")) & "'" & _
                    " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "DIV" & " = " & dr("tb1_DIV") + 30, "") + 0)

                    sqlInsert &= ",0"
                    sqlInsert &= ",'" & dr("tb1_J0017") + 0 & "'"
                    sqlInsert &= ",0"

                    sqlInsert &= ");"

                    _database.ExecuteSql(sqlInsert)

                End While
            End If

            bRet = True
        Catch ex As Exception
            ' Wraps the failure with this method's name so callers can tell which copy failed.
            Throw New Exception("J06011Z更21 " & ex.Message, ex)
        Finally
            If dr IsNot Nothing Then dr.Dispose()
        End Try

        Return bRet

    End Function


End Class
