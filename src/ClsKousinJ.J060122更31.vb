' Rebuilds the JISY07WK work table from JISY08F111 rows for the current FiscalYear and
' PrefectureNumber. The work table is emptied first, then one select picks the qualifying rows,
' and each row is copied in with its own insert. Each row with DIV from 1 to 18 is paired with the
' row whose DIV is 18 higher. The JISY08KF731 figures for KBN 7324, 7325 and 7326 are looked up
' through Refer2 at both DIVs and combined into one column each.
Option Strict Off
Option Explicit On

Imports System.Data.Odbc

Partial Public Class ClsKousinJ

#Region "■ JISY08 ■"
    ''' <summary>
    ''' gikbn1 sets the scope. 0 takes only the rows for InsurerNumber, 1 takes every insurer
    ''' flagged SEL = 1 in 保険者マスタ, and any other value matches no row. The function returns True
    ''' whenever it returns, since every exception is rethrown.
    ''' </summary>
    Public Function J060122更31(ByVal gikbn1 As Integer) As Boolean

        Dim result As Boolean = False
        Dim dr As OdbcDataReader = Nothing

        ' Runs outside the Try, so a failure here propagates without the method-name prefix; the
        ' later rows are always written into an emptied table.
        Call _database.ExecuteSql("Delete From JISY07WK")

        Dim sqlSTR As String = "select "
        sqlSTR &= " tb1.NENDO as tb1_NENDO"
        sqlSTR &= ",tb1.TUKI as tb1_TUKI"
        sqlSTR &= ",tb1.TCD as tb1_TCD"
        sqlSTR &= ",tb1.HCD as tb1_HCD"
        sqlSTR &= ",tb1.DIV as tb1_DIV"
        sqlSTR &= ",tb1.CHKKEY as tb1_CHKKEY"
        sqlSTR &= ",tb1.J0001 as tb1_J0001"
        sqlSTR &= ",tb1.J0002 as tb1_J0002"
        sqlSTR &= ",tb1.J0003 as tb1_J0003"
        sqlSTR &= ",tb1.J0004 as tb1_J0004"
        sqlSTR &= ",tb1.J0010 as tb1_J0010"
        sqlSTR &= ",tb1.J0017 as tb1_J0017"
        sqlSTR &= ",tb1.J0011 as tb1_J0011"
        sqlSTR &= ",tb1.J0014 as tb1_J0014"

        sqlSTR &= " from JISY08F111 as tb1"
        sqlSTR &= "  where tb1.NENDO = " & " '" & FiscalYear & "' "
        sqlSTR &= " and " & " tb1.TCD = " & " " & PrefectureNumber.ToString() & " "
        sqlSTR &= " and " & " ((" & "tb1.HCD = " & " " & InsurerNumber.ToString() & " "
        ' gikbn1 is spliced in as a literal, so the SQL itself picks the branch. With gikbn1 = 1,
        ' the first branch reads "1 = 0" and is false, while the second reads "1= 1" and is true.
        sqlSTR &= " and   " & gikbn1.ToString() & " = 0)"
        sqlSTR &= " or ( (select SEL from 保険者マスタ where " & " TCD = tb1.TCD "
        sqlSTR &= " and " & " HCD = tb1.HCD)" & "  = 1 "
        sqlSTR &= " and   " & gikbn1.ToString() & "= 1)) "
        sqlSTR &= " and " & " tb1.J0010<>'' "
        sqlSTR &= " and " & " tb1.HCD between 300 and 887 "
        sqlSTR &= " and  tb1.DIV between 01 and 18 "
        sqlSTR &= " and  (tb1.J0011<>0 "
        sqlSTR &= " or  ( (select J0011 from JISY08F111 where "
        sqlSTR &= " NENDO = tb1.NENDO "
        sqlSTR &= " and " & " TCD = tb1.TCD "
        sqlSTR &= " and " & " HCD = tb1.HCD "
        ' The inner select reads J0011 of the partner row at DIV+18, so DIV 5 pairs with 23. If
        ' that row is missing, the subquery yields null, the <> test is not true, and only the
        ' row's own J0011 decides.
        sqlSTR &= " and " & " DIV = tb1.DIV+18)" & " <>0)) "

        Try
            dr = _database.ExecuteSql2(sqlSTR)

            If dr.HasRows = True Then
                Do While dr.Read = True

                    Dim Ssqlstr As String
                    Ssqlstr = "insert into JISY07WK("
                    Ssqlstr &= "  NENDO"
                    Ssqlstr &= " ,TUKI"
                    Ssqlstr &= " ,TCD"
                    Ssqlstr &= " ,HCD"
                    Ssqlstr &= " ,DIV"
                    Ssqlstr &= " ,CHKKEY"
                    Ssqlstr &= " ,J0001"
                    Ssqlstr &= " ,J0002"
                    Ssqlstr &= " ,J0003"
                    Ssqlstr &= " ,J0004"
                    Ssqlstr &= " ,J0040"
                    Ssqlstr &= " ,J0041"
                    Ssqlstr &= " ,J0042"
                    Ssqlstr &= " ,J0044"
                    Ssqlstr &= " ,J0045"
                    Ssqlstr &= " ,J0341"
                    Ssqlstr &= " ,J0345"
                    Ssqlstr &= " ,J0641"
                    Ssqlstr &= " ,J0645"
                    Ssqlstr &= " ,J0041SORT"
                    Ssqlstr &= ")"
                    Ssqlstr &= " values("

                    Ssqlstr += " '" & dr("tb1_NENDO") & "'"
                    ' A null TUKI is written as SQL null instead of a quoted value.
                    Ssqlstr += "," & IIf(IsDBNull(dr("tb1_TUKI")), "null", "'" & dr("tb1_TUKI") & "'")
                    Ssqlstr &= "," & dr("tb1_TCD").ToString()
                    Ssqlstr &= "," & dr("tb1_HCD").ToString()
                    Ssqlstr += ",'" & dr("tb1_DIV") & "'"
                    ' Single quotes in text columns are doubled, so a value such as O'x stays
                    ' inside its literal.
                    Ssqlstr += ",'" & dr("tb1_CHKKEY").ToString().Replace("'", "''") & "'"
                    Ssqlstr += ",'" & dr("tb1_J0001").ToString().Replace("'", "''") & "'"
                    Ssqlstr += ",'" & dr("tb1_J0002").ToString().Replace("'", "''") & "'"
                    Ssqlstr += ",'" & dr("tb1_J0003").ToString().Replace("'", "''") & "'"
                    Ssqlstr += ",'" & dr("tb1_J0004").ToString().Replace("'", "''") & "'"

                    Ssqlstr += ",'" & dr("tb1_J0010").ToString().Replace("'", "''") & "'"
                    ' J0041 gets the KBN '7324' figure at this DIV combined with the one at
                    ' DIV+18. Because + binds tighter than &, "DIV = " & dr("tb1_DIV") + 18 yields
                    ' DIV = 23 for DIV 5.
                    Ssqlstr &= "," & (Refer2("JISY08KF731", "J0011-J0014", "NENDO = '" & dr("tb1_NENDO") & "'" &
                                                  " And " & "TCD" & " = " & dr("tb1_TCD") &
                                                  " And " & "HCD" & " = " & dr("tb1_HCD") &
                                                  " And " & "DIV" & " = " & dr("tb1_DIV") &
                                                  " And " & "KBN" & " = " & "'7324'", "") _
                                      + Refer2("JISY08KF731", "J0011-J0014", "NENDO = '" & dr("tb1_NENDO") & "'" &
                                                  " And " & "TCD" & " = " & dr("tb1_TCD") &
                                                  " And " & "HCD" & " = " & dr("tb1_HCD") &
                                                  " And " & "DIV" & " = " & dr("tb1_DIV") + 18 &
                                                  " And " & "KBN" & " = " & "'7324'", "") + 0)
                    ' The zero columns here and below fill J0042, J0045, J0345 and J0645 in turn.
                    ' Their positions must stay in step with the column list above.
                    Ssqlstr &= ",0"
                    ' J0044 takes J0017, with + 0 applied before the concatenation, and writes it
                    ' as a quoted literal.
                    Ssqlstr += ",'" & dr("tb1_J0017") + 0 & "'"

                    Ssqlstr &= ",0"
                    ' J0341 repeats the paired lookup for KBN '7325'.
                    Ssqlstr &= "," & (Refer2("JISY08KF731", "J0011-J0014", "NENDO = '" & dr("tb1_NENDO") & "'" &
                                                  " And " & "TCD" & " = " & dr("tb1_TCD") &
                                                  " And " & "HCD" & " = " & dr("tb1_HCD") &
                                                  " And " & "DIV" & " = " & dr("tb1_DIV") &
                                                  " And " & "KBN" & " = " & "'7325'", "") _
                                      + Refer2("JISY08KF731", "J0011-J0014", "NENDO = '" & dr("tb1_NENDO") & "'" &
                                                  " And " & "TCD" & " = " & dr("tb1_TCD") &
                                                  " And " & "HCD" & " = " & dr("tb1_HCD") &
                                                  " And " & "DIV" & " = " & dr("tb1_DIV") + 18 &
                                                  " And " & "KBN" & " = " & "'7325'", "") + 0)
                    Ssqlstr &= ",0"
                    ' J0641 repeats the paired lookup for KBN '7326'.
                    Ssqlstr &= "," & (Refer2("JISY08KF731", "J0011-J0014", "NENDO = '" & dr("tb1_NENDO") & "'" &
                                                  " And " & "TCD" & " = " & dr("tb1_TCD") &
                                                  " And " & "HCD" & " = " & dr("tb1_HCD") &
                                                  " And " & "DIV" & " = " & dr("tb1_DIV") &
                                                  " And " & "KBN" & " = " & "'7326'", "") _
                                      + Refer2("JISY08KF731", "J0011-J0014", "NENDO = '" & dr("tb1_NENDO") & "'" &
                                                  " And " & "TCD" & " = " & dr("tb1_TCD") &
                                                  " And " & "HCD" & " = " & dr("tb1_HCD") &
                                                  " And " & "DIV" & " = " & dr("tb1_DIV") + 18 &
                                                  " And " & "KBN" & " = " & "'7326'", "") + 0)
                    Ssqlstr &= ",0"
                    ' J0041SORT is this row's J0011 minus J0014, plus the partner row's
                    ' J0011-J0014 from JISY08F111 at DIV+18. The arithmetic runs before the
                    ' leading "," is attached, because & has the lowest precedence. For example,
                    ' 100 − 20 + 30 gives ",110".
                    Ssqlstr += "," & dr("tb1_J0011") - dr("tb1_J0014") + Refer2("JISY08F111", "J0011-J0014", "NENDO = '" & dr("tb1_NENDO") & "'" &
                                                   " And " & "TCD" & " = " & dr("tb1_TCD") &
                                                   " And " & "HCD" & " = " & dr("tb1_HCD") &
                                                   " And " & "DIV" & " = " & dr("tb1_DIV") + 18, "") + 0

                    Ssqlstr &= ");"
                    ' Each row is inserted while the reader is still open, with one statement per
                    ' row.
                    Call _database.ExecuteSql(Ssqlstr)
                Loop
            End If

            ' Reached only after every selected row is inserted. An empty selection still counts
            ' as success and leaves JISY07WK empty.
            result = True
        Catch ex As Exception
            ' Prefixes the method name to the message and keeps the original as the inner
            ' exception. Callers see failure as an exception, never as False.
            Throw New Exception("J060122更31 " & ex.Message, ex)
        Finally
            ' Disposes the reader whether the loop finished or threw.
            If dr IsNot Nothing Then dr.Dispose()
        End Try

        Return result

    End Function
#End Region

End Class
