' Rebuilds the work table JISY07WK from JISY08F41 for one fiscal year and prefecture, picking
' either the current insurer or every insurer flagged SEL = 1 in 保険者マスタ, depending on gikbn1. Each
' matching row's key columns are copied, and its count columns are filled by adding Refer2 lookups
' for the row's DIV and for DIV+18. The table is emptied first, so a repeat call replaces earlier
' contents. The reader is disposed in Finally, and any failure is rethrown with the method name
' prefixed.
Imports System.Data.Odbc

Partial Public Class ClsKousinJ

    ''' <summary>
    ''' 全体設定の計算
    ''' </summary>
    Public Function J060112更41(ByVal gikbn1 As Integer) As Boolean

        ' Starts as Nothing so the Finally block can tell whether a reader was ever opened.
        Dim dr08 As OdbcDataReader = Nothing
        ' Only set to True after the loop ends; an exception is rethrown instead, so a False
        ' result is never returned.
        Dim result As Boolean = False

        '①受診者数記録
        'データクリア
        _database.ExecuteSql("Delete From JISY07WK")
        ' In the filter, gikbn1 = 0 keeps only InsurerNumber's rows and gikbn1 = 1 keeps every HCD
        ' whose master SEL is 1; any other value matches nothing. Rows also need HCD 300–887, DIV
        ' 01–18 and a non-empty J0010. Either their own J0011 or the J0011 of the paired row at
        ' DIV+18 must be nonzero. For example, a DIV 5 row with J0011 = 0 is still kept when the
        ' DIV 23 row has J0011 = 3.
        Dim strSql_kis As String = Nothing
        strSql_kis = "select "
        strSql_kis &= " tb1.NENDO as tb1_NENDO"
        strSql_kis &= ",tb1.TUKI as tb1_TUKI"
        strSql_kis &= ",tb1.TCD as tb1_TCD"
        strSql_kis &= ",tb1.HCD as tb1_HCD"
        strSql_kis &= ",tb1.DIV as tb1_DIV"
        strSql_kis &= ",tb1.CHKKEY as tb1_CHKKEY"
        strSql_kis &= ",tb1.J0001 as tb1_J0001"
        strSql_kis &= ",tb1.J0002 as tb1_J0002"
        strSql_kis &= ",tb1.J0003 as tb1_J0003"
        strSql_kis &= ",tb1.J0004 as tb1_J0004"
        strSql_kis &= ",tb1.J0010 as tb1_J0010"
        strSql_kis &= ",tb1.J0017 as tb1_J0017"
        strSql_kis &= ",tb1.J0011 as tb1_J0011"
        strSql_kis &= ",tb1.J0014 as tb1_J0014"
        strSql_kis &= " from JISY08F41 as tb1"
        strSql_kis &= "  where tb1.NENDO =  '" & FiscalYear & "' " _
                & " and  tb1.TCD =  " & PrefectureNumber.ToString() _
                & "  and  ((tb1.HCD =  " & InsurerNumber.ToString() & "  and   " & gikbn1.ToString() & " = 0)" _
                & " or (" _
                & " (select SEL from 保険者マスタ where " _
                & " TCD = tb1.TCD  and " _
                & " HCD = tb1.HCD) " _
                & " = 1  and   " & gikbn1.ToString() & "= 1))" _
                & "  and  tb1.J0010<>''  and  tb1.HCD between 300 and 887  and  tb1.DIV between 01 and 18 " _
                & " and  (tb1.J0011<>0  or " _
                & " ( " _
                & "(select J0011 from JISY08F41 where " _
                & " NENDO = tb1.NENDO  and" _
                & "  TCD = tb1.TCD  and" _
                & "  HCD = tb1.HCD  and" _
                & "  DIV = tb1.DIV+18" _
                & ") <>0" _
                & ")" _
                & ") "

        Try

            dr08 = _database.ExecuteSql2(strSql_kis)

            If dr08.HasRows Then

                Do While dr08.Read

                    Dim strInsSql As String = Nothing
                    strInsSql = "insert into JISY07WK("
                    strInsSql &= "  NENDO"
                    strInsSql &= " ,TUKI"
                    strInsSql &= " ,TCD"
                    strInsSql &= " ,HCD"
                    strInsSql &= " ,DIV"
                    strInsSql &= " ,CHKKEY"
                    strInsSql &= " ,J0001"
                    strInsSql &= " ,J0002"
                    strInsSql &= " ,J0003"
                    strInsSql &= " ,J0004"
                    strInsSql &= " ,J0040"
                    strInsSql &= " ,J0041"
                    strInsSql &= " ,J0042"
                    strInsSql &= " ,J0044"
                    strInsSql &= " ,J0045"
                    strInsSql &= " ,J0341"
                    strInsSql &= " ,J0345"
                    strInsSql &= " ,J0641"
                    strInsSql &= " ,J0645"
                    strInsSql &= " ,J0041SORT"
                    strInsSql &= ")"
                    strInsSql &= " values("
                    strInsSql &= " '" & dr08("tb1_NENDO") & "'"
                    ' A null TUKI is written as SQL null; otherwise the value is quoted.
                    strInsSql &= "," & IIf(IsDBNull(dr08("tb1_TUKI")), "null", "'" & dr08("tb1_TUKI") & "'")
                    strInsSql &= "," & dr08("tb1_TCD").ToString()
                    strInsSql &= "," & dr08("tb1_HCD").ToString()
                    strInsSql &= ",'" & dr08("tb1_DIV") & "'"
                    ' Single quotes in text values are doubled so they stay inside the SQL string
                    ' literal.
                    strInsSql &= ",'" & dr08("tb1_CHKKEY").ToString().Replace("'", "''") & "'"
                    strInsSql &= ",'" & dr08("tb1_J0001").ToString().Replace("'", "''") & "'"
                    strInsSql &= ",'" & dr08("tb1_J0002").ToString().Replace("'", "''") & "'"
                    strInsSql &= ",'" & dr08("tb1_J0003").ToString().Replace("'", "''") & "'"
                    strInsSql &= ",'" & dr08("tb1_J0004").ToString().Replace("'", "''") & "'"
                    strInsSql &= ",'" & dr08("tb1_J0010").ToString().Replace("'", "''") & "'"
                    ' J0041 adds the Refer2 "J0011-J0014" values from JISY08KF741 with KBN '7414'
                    ' for this DIV and for DIV+18; a DIV 3 row sums the DIV 3 and DIV 21 entries.
                    strInsSql &= "," & Refer2("JISY08KF741", "J0011-J0014", "NENDO = '" & dr08("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr08("tb1_TCD") & " And " & "HCD" & " = " & dr08("tb1_HCD") & " And " & "DIV" & " = " & dr08("tb1_DIV") & " And " & "KBN" & " = " & "'7414'", "") + Refer2("JISY08KF741", "J0011-J0014", "NENDO = '" & dr08("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr08("tb1_TCD") & " And " & "HCD" & " = " & dr08("tb1_HCD") & " And " & "DIV" & " = " & (dr08("tb1_DIV") + 18) & " And " & "KBN" & " = " & "'7414'", "") + 0
                    ' J0042, and likewise J0045, J0345 and J0645 below, are always written as 0.
                    strInsSql &= ",0"
                    ' J0044 takes J0017 and writes it quoted.
                    strInsSql &= ",'" & dr08("tb1_J0017") + 0 & "'"
                    strInsSql &= ",0"
                    ' J0341 is built the same way as J0041, but for KBN '7415'.
                    strInsSql &= "," & Refer2("JISY08KF741", "J0011-J0014", "NENDO = '" & dr08("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr08("tb1_TCD") & " And " & "HCD" & " = " & dr08("tb1_HCD") & " And " & "DIV" & " = " & dr08("tb1_DIV") & " And " & "KBN" & " = " & "'7415'", "") + Refer2("JISY08KF741", "J0011-J0014", "NENDO = '" & dr08("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr08("tb1_TCD") & " And " & "HCD" & " = " & dr08("tb1_HCD") & " And " & "DIV" & " = " & (dr08("tb1_DIV") + 18) & " And " & "KBN" & " = " & "'7415'", "") + 0
                    strInsSql &= ",0"
                    ' J0641 is built the same way, for KBN '7416'.
                    strInsSql &= "," & Refer2("JISY08KF741", "J0011-J0014", "NENDO = '" & dr08("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr08("tb1_TCD") & " And " & "HCD" & " = " & dr08("tb1_HCD") & " And " & "DIV" & " = " & dr08("tb1_DIV") & " And " & "KBN" & " = " & "'7416'", "") + Refer2("JISY08KF741", "J0011-J0014", "NENDO = '" & dr08("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr08("tb1_TCD") & " And " & "HCD" & " = " & dr08("tb1_HCD") & " And " & "DIV" & " = " & (dr08("tb1_DIV") + 18) & " And " & "KBN" & " = " & "'7416'", "") + 0
                    strInsSql &= ",0"
                    ' J0041SORT is this row's J0011 minus J0014, plus the same difference read
                    ' from the JISY08F41 row at DIV+18. For example, 10 − 2 plus a paired
                    ' difference of 4 gives 12.
                    strInsSql &= "," & dr08("tb1_J0011") - dr08("tb1_J0014") + Refer2("JISY08F41", "J0011-J0014", "NENDO = '" & dr08("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr08("tb1_TCD") & " And " & "HCD" & " = " & dr08("tb1_HCD") & " And " & "DIV" & " = " & (dr08("tb1_DIV") + 18), "") + 0
                    strInsSql &= ");"

                    ' Each row is inserted on its own while the reader is still open.
                    _database.ExecuteSql(strInsSql)

                Loop

            End If

            ' Also reached when no rows matched, leaving JISY07WK empty.
            result = True

        Catch ex As Exception
            ' Keeps the original exception as InnerException.
            Throw New Exception("J060112更41 " & ex.Message, ex)
        Finally
            ' Runs on both success and failure, so the reader is always released.
            If dr08 IsNot Nothing Then
                dr08.Dispose()
            End If
        End Try

        Return result

    End Function

End Class
