' Copies selected rows of JISY08F21F for the current fiscal year and prefecture into the work
' table JISY07WK, and files each copy under the division 30 above its source. One reader query
' picks the source rows. For each row, an insert is built by string concatenation and pulls extra
' figures through Refer2 from JISY08KF721 and from the row's DIV+30 companion in JISY08F21F.
' FiscalYear, PrefectureNumber, InsurerNumber and _database are class state read here, so they
' must be set before the call.
Imports System.Data.Odbc

Partial Public Class ClsKousinJ

    ''' <summary>
    ''' gikbn1 sets the insurer scope. With 0, only rows whose HCD equals InsurerNumber qualify.
    ''' With 1, rows of any insurer whose SEL in 保険者マスタ is 1 qualify. Any other value satisfies
    ''' neither branch, so nothing is copied.
    ''' </summary>
    Public Function J060111Z更21(gikbn1 As Integer) As Boolean

        Dim dr As OdbcDataReader = Nothing

        J060111Z更21 = False

        Dim strSQL As String = "select "
        strSQL &= " tb1.NENDO as tb1_NENDO"
        strSQL &= ",tb1.TUKI as tb1_TUKI"
        strSQL &= ",tb1.TCD as tb1_TCD"
        strSQL &= ",tb1.HCD as tb1_HCD"
        strSQL &= ",tb1.DIV as tb1_DIV"
        strSQL &= ",tb1.CHKKEY as tb1_CHKKEY"
        strSQL &= ",tb1.J0001 as tb1_J0001"
        strSQL &= ",tb1.J0002 as tb1_J0002"
        strSQL &= ",tb1.J0003 as tb1_J0003"
        strSQL &= ",tb1.J0004 as tb1_J0004"
        strSQL &= ",tb1.J0010 as tb1_J0010"
        strSQL &= ",tb1.J0017 as tb1_J0017"
        strSQL &= ",tb1.J0011 as tb1_J0011"
        strSQL &= ",tb1.J0014 as tb1_J0014"
        strSQL &= " from JISY08F21F as tb1"

        ' A row qualifies only if J0010 is non-empty, HCD is from 300 to 887 and DIV is from 01 to
        ' 30. It also needs a nonzero J0011, either on the row itself or on its DIV+30 companion
        ' row; for DIV 05 the companion is DIV 35.
        strSQL &= "  where tb1.NENDO =  '" & FiscalYear & "'" _
                & "  and  tb1.TCD =  " & PrefectureNumber.ToString _
                & "  and  ((tb1.HCD =  " & InsurerNumber.ToString _
                & "  and   " & gikbn1.ToString & " = 0) or " _
                & "( (select SEL from 保険者マスタ where " _
                & " TCD = tb1.TCD " _
                & " and " _
                & " HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1))" _
                & "  and  tb1.J0010<>''" _
                & "  and  tb1.HCD between 300 and 887" _
                & "  and  tb1.DIV between 01 and 30" _
                & "  and  (tb1.J0011<>0" _
                & "  or " _
                & " ( (select J0011 from JISY08F21F where " _
                & " NENDO = tb1.NENDO" _
                & "  and  TCD = tb1.TCD" _
                & "  and  HCD = tb1.HCD" _
                & "  and  DIV = tb1.DIV+30" _
                & ") <>0)" _
                & ") "

        Try
            dr = _database.ExecuteSql2(strSQL)

            If dr.HasRows Then
                While dr.Read

                    Dim strSQL2 As String = "insert into JISY07WK("
                    strSQL2 &= "  NENDO"
                    strSQL2 &= " ,TUKI"
                    strSQL2 &= " ,TCD"
                    strSQL2 &= " ,HCD"
                    strSQL2 &= " ,DIV"
                    strSQL2 &= " ,CHKKEY"
                    strSQL2 &= " ,J0001"
                    strSQL2 &= " ,J0002"
                    strSQL2 &= " ,J0003"
                    strSQL2 &= " ,J0004"
                    strSQL2 &= " ,J0040"
                    strSQL2 &= " ,J0041"
                    strSQL2 &= " ,J0042"
                    strSQL2 &= " ,J0044"
                    strSQL2 &= " ,J0045"
                    strSQL2 &= " ,J0341"
                    strSQL2 &= " ,J0345"
                    strSQL2 &= " ,J0641"
                    strSQL2 &= " ,J0645"
                    strSQL2 &= " ,J0041SORT"
                    strSQL2 &= ")"
                    strSQL2 &= " values("

                    strSQL2 &= " " & "'" & dr("tb1_NENDO") & "'"
                    ' A null TUKI is written as the SQL literal null, and any other value is
                    ' quoted.
                    strSQL2 &= "," & IIf(IsDBNull(dr("tb1_TUKI")),
                                          "null",
                                          "'" & dr("tb1_TUKI") & "'")

                    strSQL2 &= "," & dr("tb1_TCD").ToString
                    strSQL2 &= "," & dr("tb1_HCD").ToString

                    ' The copy is stored under DIV+30, so a source DIV of 5 gives '35'. CHKKEY
                    ' keeps its first 15 characters with that new division appended. CHKKEY needs
                    ' at least 15 characters, otherwise Substring throws and the wrapped exception
                    ' below is raised.
                    strSQL2 &= "," & "'" & (dr("tb1_DIV") + 30) & "'"
                    strSQL2 &= "," & "'" & dr("tb1_CHKKEY").ToString.Substring(0, 15).Replace("'", "''") & (dr("tb1_DIV") + 30) & "'"

                    ' Single quotes inside text values are doubled so each value stays inside its
                    ' SQL string literal.
                    strSQL2 &= "," & "'" & dr("tb1_J0001").ToString.Replace("'", "''") & "'"
                    strSQL2 &= "," & "'" & dr("tb1_J0002").ToString.Replace("'", "''") & "'"
                    strSQL2 &= "," & "'" & dr("tb1_J0003").ToString.Replace("'", "''") & "'"
                    strSQL2 &= "," & "'" & dr("tb1_J0004").ToString.Replace("'", "''") & "'"

                    strSQL2 &= "," & "'" & dr("tb1_J0010").ToString.Replace("'", "''") & "'"     '40実日数	WK

                    ' J0041 combines two Refer2 lookups of J0011-J0014 in JISY08KF721 with KBN
                    ' '7211Z': one at the source DIV and one at DIV+30. This way the work row
                    ' reflects both halves of the division pair.
                    strSQL2 &= "," & Refer2("JISY08KF721", "J0011-J0014", "NENDO = '" & dr("tb1_NENDO") & "'" _
                        & " And " & "TCD" & " = " & dr("tb1_TCD") _
                        & " And " & "HCD" & " = " & dr("tb1_HCD") _
                        & " And " & "DIV" & " = " & dr("tb1_DIV") _
                        & " And " & "KBN" & " = " & "'7211Z'", "") + Refer2("JISY08KF721", "J0011-J0014", "NENDO = '" & dr("tb1_NENDO") & "'" _
                        & " And " & "TCD" & " = " & dr("tb1_TCD") _
                        & " And " & "HCD" & " = " & dr("tb1_HCD") _
                        & " And " & "DIV" & " = " & (dr("tb1_DIV") + 30) _
                        & " And " & "KBN" & " = " & "'7211Z'", "") + 0     '41延日数	WK

                    ' J0042, J0045, J0345 and J0645 are inserted as 0, while J0044 takes the
                    ' source J0017 as a quoted value.
                    strSQL2 &= ",0"
                    strSQL2 &= "," & "'" & (dr("tb1_J0017") + 0) & "'"
                    strSQL2 &= ",0"

                    ' J0341 is built the same way as J0041, but from KBN '7212Z'.
                    strSQL2 &= "," & Refer2("JISY08KF721", "J0011-J0014", "NENDO = '" & dr("tb1_NENDO") & "'" _
                        & " And " & "TCD" & " = " & dr("tb1_TCD") _
                        & " And " & "HCD" & " = " & dr("tb1_HCD") _
                        & " And " & "DIV" & " = " & dr("tb1_DIV") _
                        & " And " & "KBN" & " = " & "'7212Z'", "") + Refer2("JISY08KF721", "J0011-J0014", "NENDO = '" & dr("tb1_NENDO") & "'" _
                        & " And " & "TCD" & " = " & dr("tb1_TCD") _
                        & " And " & "HCD" & " = " & dr("tb1_HCD") _
                        & " And " & "DIV" & " = " & (dr("tb1_DIV") + 30) _
                        & " And " & "KBN" & " = " & "'7212Z'", "") + 0

                    strSQL2 &= ",0"

                    ' J0641 follows the same pattern, using KBN '7213Z'.
                    strSQL2 &= "," & Refer2("JISY08KF721", "J0011-J0014", "NENDO = '" & dr("tb1_NENDO") & "'" _
                        & " And " & "TCD" & " = " & dr("tb1_TCD") _
                        & " And " & "HCD" & " = " & dr("tb1_HCD") _
                        & " And " & "DIV" & " = " & dr("tb1_DIV") _
                        & " And " & "KBN" & " = " & "'7213Z'", "") + Refer2("JISY08KF721", "J0011-J0014", "NENDO = '" & dr("tb1_NENDO") & "'" _
                        & " And " & "TCD" & " = " & dr("tb1_TCD") _
                        & " And " & "HCD" & " = " & dr("tb1_HCD") _
                        & " And " & "DIV" & " = " & (dr("tb1_DIV") + 30) _
                        & " And " & "KBN" & " = " & "'7213Z'", "") + 0

                    strSQL2 &= ",0"

                    ' J0041SORT is this row's J0011 minus J0014, added to the same difference read
                    ' from the DIV+30 row of JISY08F21F. Arithmetic binds tighter than &, so the
                    ' whole sum is evaluated before it is appended. For example, J0011 of 10 and
                    ' J0014 of 4 give 6 before the companion's figure is added.
                    strSQL2 &= "," & dr("tb1_J0011") - dr("tb1_J0014") + Refer2("JISY08F21F", "J0011-J0014", "NENDO = '" & dr("tb1_NENDO") & "'" _
                        & " And " & "TCD" & " = " & dr("tb1_TCD") _
                        & " And " & "HCD" & " = " & dr("tb1_HCD") _
                        & " And " & "DIV" & " = " & (dr("tb1_DIV") + 30), "") + 0

                    strSQL2 &= ");"

                    ' Each insert runs immediately, one statement per source row, while the reader
                    ' is still open.
                    _database.ExecuteSql(strSQL2)
                End While
            End If

            ' Reached only after every row has been inserted. Because failures are rethrown,
            ' callers get either True or an exception, never False.
            J060111Z更21 = True

        Catch ex As Exception
            ' The new message begins with the method name and keeps the original exception as its
            ' inner exception.
            Throw New Exception("J060111Z更21 " & ex.Message, ex)
        Finally
            ' The reader is disposed whether the loop completes or throws.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try

    End Function

End Class
