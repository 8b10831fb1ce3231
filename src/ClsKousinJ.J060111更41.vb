Option Strict Off
Imports System.Data.Odbc
Partial Public Class ClsKousinJ


    ''' <summary>
    ''' 高額療養費更新１（国保）
    ''' </summary>
    Public Function J060111更41(ByVal gikbn1 As Integer) As Boolean

        Dim dr_keihi As OdbcDataReader = Nothing
        Dim ret As Boolean = False
        ' Emptying JISY07WK first means it holds only the rows this call inserts. J060111更43 joins
        ' JISY07WK to JISY07012, so this method runs before it.
        _database.ExecuteSql("Delete From JISY07WK")

        Dim SQL As String
        ' The filter keeps rows of FiscalYear and PrefectureNumber. With gikbn1 = 0 it keeps only
        ' InsurerNumber, with 1 it keeps every insurer whose SEL in 保険者マスタ is 1, and with any
        ' other value it keeps none. It also needs a non-empty J0010, HCD 300 to 887 and DIV 01 to
        ' 18. A row is kept if its own J0011 is nonzero or its partner row at DIV + 18 has a
        ' nonzero J0011. For example, DIV 5 checks DIV 23. A missing partner gives a null
        ' subquery, so the row's own J0011 decides.
        SQL = "select "
        SQL = SQL & " tb1.NENDO as tb1_NENDO"
        SQL = SQL & ",tb1.TUKI as tb1_TUKI"
        SQL = SQL & ",tb1.TCD as tb1_TCD"
        SQL = SQL & ",tb1.HCD as tb1_HCD"
        SQL = SQL & ",tb1.DIV as tb1_DIV"
        SQL = SQL & ",tb1.CHKKEY as tb1_CHKKEY"
        SQL = SQL & ",tb1.J0001 as tb1_J0001"
        SQL = SQL & ",tb1.J0002 as tb1_J0002"
        SQL = SQL & ",tb1.J0003 as tb1_J0003"
        SQL = SQL & ",tb1.J0004 as tb1_J0004"
        SQL = SQL & ",tb1.J0010 as tb1_J0010"
        SQL = SQL & ",tb1.J0017 as tb1_J0017"
        SQL = SQL & ",tb1.J0011 as tb1_J0011"
        SQL = SQL & ",tb1.J0014 as tb1_J0014"
        SQL = SQL & " from JISY08F41 as tb1"
        '保険者===> gikbn1 = 0
        '組合===> gikbn1 = 1
        SQL = SQL & "  where tb1.NENDO =  '" & FiscalYear & "'" & "  and " & " tb1.TCD =  " & PrefectureNumber.ToString & "  and " &
                    " ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0) or " &
                    "( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1 " &
                    " and   " & gikbn1.ToString & "= 1))" &
                    "  and " & " tb1.J0010<>''" &
                    "  and  tb1.HCD between 300 and 887" &
                    "  and  tb1.DIV between 01 and 18" &
                    "  and  (tb1.J0011<>0 " & " or  ( (select J0011 from JISY08F41 where  NENDO = tb1.NENDO  and  TCD = tb1.TCD  and  HCD = tb1.HCD  and  DIV = tb1.DIV+18) <>0)) "

        Try
            dr_keihi = _database.ExecuteSql2(SQL)
            If dr_keihi.HasRows Then
                While dr_keihi.Read()
                    SQL = "insert into JISY07WK("
                    SQL = SQL & "  NENDO"
                    SQL = SQL & " ,TUKI"
                    SQL = SQL & " ,TCD"
                    SQL = SQL & " ,HCD"
                    SQL = SQL & " ,DIV"
                    SQL = SQL & " ,CHKKEY"
                    SQL = SQL & " ,J0001"
                    SQL = SQL & " ,J0002"
                    SQL = SQL & " ,J0003"
                    SQL = SQL & " ,J0004"
                    SQL = SQL & " ,J0040"
                    SQL = SQL & " ,J0041"
                    SQL = SQL & " ,J0042"
                    SQL = SQL & " ,J0044"
                    SQL = SQL & " ,J0045"
                    SQL = SQL & " ,J0341"
                    SQL = SQL & " ,J0345"
                    SQL = SQL & " ,J0641"
                    SQL = SQL & " ,J0645"
                    SQL = SQL & " ,J0041SORT"
                    SQL = SQL & ")"
                    SQL = SQL & " values("

                    'キー項目
                    SQL = SQL & " " & "'" & dr_keihi.Item("tb1_NENDO") & "'"
                    ' A null TUKI is written as SQL null, and any other value is quoted.
                    SQL = SQL & "," & IIf(IsDBNull(dr_keihi.Item("tb1_TUKI")), "null", "'" & dr_keihi.Item("tb1_TUKI") & "'")
                    ' TCD and HCD go in unquoted as numbers, while DIV is quoted.
                    SQL = SQL & "," & dr_keihi.Item("tb1_TCD").ToString
                    SQL = SQL & "," & dr_keihi.Item("tb1_HCD").ToString
                    SQL = SQL & "," & "'" & dr_keihi.Item("tb1_DIV") & "'"
                    ' Single quotes are doubled so the text stays one SQL literal.
                    SQL = SQL & "," & "'" & dr_keihi.Item("tb1_CHKKEY").ToString.Replace("'", "''") & "'"

                    '情報（all）
                    SQL = SQL & "," & "'" & dr_keihi.Item("tb1_J0001").ToString.Replace("'", "''") & "'"    '保険者種別
                    SQL = SQL & "," & "'" & dr_keihi.Item("tb1_J0002").ToString.Replace("'", "''") & "'"
                    SQL = SQL & "," & "'" & dr_keihi.Item("tb1_J0003").ToString.Replace("'", "''") & "'"
                    SQL = SQL & "," & "'" & dr_keihi.Item("tb1_J0004").ToString.Replace("'", "''") & "'"

                    ' The values map to the insert columns by position, so J0010 fills J0040.
                    SQL = SQL & "," & "'" & dr_keihi.Item("tb1_J0010").ToString.Replace("'", "''") & "'"    '医療種別

                    'J0040	入院請求件数（入－食）
                    SQL = SQL & "," & (Refer2("JISY08KF741", "J0011-J0014", "NENDO = '" & dr_keihi.Item("tb1_NENDO") & "'" &
                                              " And " & "TCD" & " = " & dr_keihi.Item("tb1_TCD") &
                                              " And " & "HCD" & " = " & dr_keihi.Item("tb1_HCD") &
                                              " And " & "DIV" & " = " & dr_keihi.Item("tb1_DIV") &
                                              " And " & "KBN" & " = " & "'7411'", "") + Refer2("JISY08KF741", "J0011-J0014", "NENDO = '" & dr_keihi.Item("tb1_NENDO") & "'" &
                                              " And " & "TCD" & " = " & dr_keihi.Item("tb1_TCD") &
                                              " And " & "HCD" & " = " & dr_keihi.Item("tb1_HCD") &
                                              " And " & "DIV" & " = " & dr_keihi.Item("tb1_DIV") + 18 &
                                              " And " & "KBN" & " = " & "'7411'", "") + 0)

                    ' The sum just appended fills J0041. It adds the Refer2 results for KBN 7411
                    ' at this DIV and at DIV + 18, so DIV 5 also reads DIV 23. This 0 fills J0042.
                    SQL = SQL & ",0"

                    ' J0017 fills J0044, the rate that J060111更43 rounds to four places and
                    ' multiplies into the actual counts.
                    SQL = SQL & "," & "'" & dr_keihi.Item("tb1_J0017") + 0 & "'"

                    ' Fills J0045.
                    SQL = SQL & ",0"

                    ' Fills J0341 with the KBN 7412 results for DIV and DIV + 18 added together.
                    SQL = SQL & "," & (Refer2("JISY08KF741", "J0011-J0014", "NENDO = '" & dr_keihi.Item("tb1_NENDO") & "'" &
                                              " And " & "TCD" & " = " & dr_keihi.Item("tb1_TCD") &
                                              " And " & "HCD" & " = " & dr_keihi.Item("tb1_HCD") &
                                              " And " & "DIV" & " = " & dr_keihi.Item("tb1_DIV") &
                                              " And " & "KBN" & " = " & "'7412'", "") + Refer2("JISY08KF741", "J0011-J0014", "NENDO = '" & dr_keihi.Item("tb1_NENDO") & "'" &
                                              " And " & "TCD" & " = " & dr_keihi.Item("tb1_TCD") &
                                              " And " & "HCD" & " = " & dr_keihi.Item("tb1_HCD") &
                                              " And " & "DIV" & " = " & dr_keihi.Item("tb1_DIV") + 18 &
                                              " And " & "KBN" & " = " & "'7412'", "") + 0)

                    ' Fills J0345.
                    SQL = SQL & ",0"

                    ' Fills J0641 with the KBN 7413 results for DIV and DIV + 18 added together.
                    SQL = SQL & "," & (Refer2("JISY08KF741", "J0011-J0014", "NENDO = '" & dr_keihi.Item("tb1_NENDO") & "'" &
                                              " And " & "TCD" & " = " & dr_keihi.Item("tb1_TCD") &
                                              " And " & "HCD" & " = " & dr_keihi.Item("tb1_HCD") &
                                              " And " & "DIV" & " = " & dr_keihi.Item("tb1_DIV") &
                                              " And " & "KBN" & " = " & "'7413'", "") + Refer2("JISY08KF741", "J0011-J0014", "NENDO = '" & dr_keihi.Item("tb1_NENDO") & "'" &
                                              " And " & "TCD" & " = " & dr_keihi.Item("tb1_TCD") &
                                              " And " & "HCD" & " = " & dr_keihi.Item("tb1_HCD") &
                                              " And " & "DIV" & " = " & dr_keihi.Item("tb1_DIV") + 18 &
                                              " And " & "KBN" & " = " & "'7413'", "") + 0)

                    '調整金額
                    SQL = SQL & ",0"

                    ' Fills J0041SORT with this row's J0011 minus J0014, plus the Refer2 result
                    ' over JISY08F41 at DIV + 18 with no KBN condition. For example, 100 - 20 with
                    ' a partner result of 30 stores 110.
                    SQL = SQL & "," & (dr_keihi.Item("tb1_J0011") - dr_keihi.Item("tb1_J0014") +
                                       Refer2("JISY08F41", "J0011-J0014", "NENDO = '" & dr_keihi.Item("tb1_NENDO") & "'" &
                                              " And " & "TCD" & " = " & dr_keihi.Item("tb1_TCD") &
                                              " And " & "HCD" & " = " & dr_keihi.Item("tb1_HCD") &
                                              " And " & "DIV" & " = " & dr_keihi.Item("tb1_DIV") + 18, "") + 0)

                    SQL = SQL & ");"
                    ' Each selected row gets one INSERT, run while the reader is still open.
                    _database.ExecuteSql(SQL)
                End While
            End If
            ' This is reached only after every row is inserted, and also when no row matched.
            ret = True
        Catch ex As Exception
            ' The method name is prefixed to the message and the original error is kept as the
            ' inner exception.
            Throw New Exception("J060111更41 " & ex.Message, ex)
        Finally
            ' The reader is released on both success and failure.
            If dr_keihi IsNot Nothing Then
                dr_keihi.Dispose()
            End If
        End Try
        ' When this line is reached ret is always True, since every failure is rethrown above.
        Return ret
    End Function

End Class
