' Rebuilds the work table JISY07WK from JISY08F41 rows for the current fiscal year and prefecture,
' and for a set of insurers chosen by gikbn1. For each selected row, it combines the row with its
' partner row at DIV+18 and with the matching JISY09F41 rows through Refer2. It then multiplies
' the two resulting counts by J0017 and inserts one work row per source row. The table is emptied
' before the read loop fills it, so a successful second call replaces the earlier contents rather
' than appending to them.
Option Strict Off
Imports System.Data.Odbc

Partial Public Class ClsKousinJ
    Public Function J06031更41(ByVal gikbn1 As Integer) As Boolean

        ' Declared outside Try so that Finally can dispose the reader, and so it stays Nothing
        ' when the query itself fails.
        Dim tb1 As OdbcDataReader = Nothing
        Dim log_flg As Boolean = False
        Dim sql As String

        ' j1_1 and j1_2 hold the per-row counts, and j_1 and j_2 hold those counts multiplied by
        ' J0017.
        Dim j1_1 As Decimal
        Dim j1_2 As Decimal
        Dim j_1 As Decimal
        Dim j_2 As Decimal

        ' This delete runs outside Try, so a failure here is thrown as is, without the
        ' function-name prefix.
        _database.ExecuteSql("Delete From JISY07WK")

        sql = "select "
        sql = sql + " tb1.NENDO as tb1_NENDO"
        sql = sql + ",tb1.TUKI as tb1_TUKI"
        sql = sql + ",tb1.TCD as tb1_TCD"
        sql = sql + ",tb1.HCD as tb1_HCD"
        sql = sql + ",tb1.DIV as tb1_DIV"
        sql = sql + ",tb1.CHKKEY as tb1_CHKKEY"
        sql = sql + ",tb1.J0001 as tb1_J0001"
        sql = sql + ",tb1.J0002 as tb1_J0002"
        sql = sql + ",tb1.J0003 as tb1_J0003"
        sql = sql + ",tb1.J0004 as tb1_J0004"
        sql = sql + ",tb1.J0010 as tb1_J0010"
        sql = sql + ",tb1.J0011 as tb1_J0011"
        sql = sql + ",tb1.J0014 as tb1_J0014"
        sql = sql + ",tb1.J0017 as tb1_J0017"
        sql = sql + " from JISY08F41 as tb1"
        ' When gikbn1 is 0, only rows with HCD equal to InsurerNumber are kept. When it is 1, rows
        ' are kept if their 保険者マスタ SEL is 1. Any other value matches neither branch and yields no
        ' rows. A row also needs a nonempty J0010, an HCD from 300 to 887 and a DIV from 1 to 18.
        ' It also needs a nonzero J0011 in itself, in its DIV+18 partner, or in either JISY09F41
        ' row; for example, DIV 5 pairs with DIV 23.
        sql = sql + "  where tb1.NENDO = " & " '" & FiscalYear & "' " _
                            & " and " _
                            & " tb1.TCD = " & " " & PrefectureNumber.ToString() & " " _
                            & " and " _
                & " ((tb1.HCD = " & " " & InsurerNumber.ToString() & " " _
                    & " and " _
                     & "  " & gikbn1.ToString() & " = 0) or ( (select SEL from 保険者マスタ where " _
                    & " TCD = tb1.TCD " _
                    & " and " _
                    & " HCD = tb1.HCD)" _
                    & "  = 1 " _
                    & " and " _
                & "  " & gikbn1.ToString() & "= 1)) " _
                                                     & " and " _
                            & " tb1.J0010<>'' " _
                                                            & " and " _
                            & " tb1.HCD between 300 and 887 " _
                    & " and " _
                             & " tb1.DIV between 01 and 18 " _
            & " and " _
            & " (tb1.J0011<>0 " _
            & " or " _
            & " ( (select J0011 from JISY08F41 where " _
            & " NENDO = tb1.NENDO " _
            & " and " _
            & " TCD = tb1.TCD " _
            & " and " _
            & " HCD = tb1.HCD " _
            & " and " _
                    & " DIV = tb1.DIV+18)" _
                    & " <>0) " _
            & " or " _
            & "  (select J0011 from JISY09F41 where " _
            & " NENDO = tb1.NENDO " _
            & " and " _
            & " TCD = tb1.TCD " _
            & " and " _
                    & " HCD = tb1.HCD " _
            & " and " _
                            & " DIV = tb1.DIV)" _
                    & " <>0 " _
            & " or " _
            & "  (select J0011 from JISY09F41 where " _
            & " NENDO = tb1.NENDO " _
            & " and " _
            & " TCD = tb1.TCD " _
            & " and " _
                    & " HCD = tb1.HCD " _
            & " and " _
                                            & " DIV = tb1.DIV+18)" _
                    & " <>0) "

        Try
            tb1 = _database.ExecuteSql2(sql)

            If tb1.HasRows = True Then
                ' Each row read produces exactly one insert. Inserts already executed stay in
                ' place if a later one fails.
                While tb1.Read
                    '②．療養費縦覧対象件数（食事分）＝②-⑥＋月遅れ当月分②－月遅れ当月分⑥
                    j1_1 = tb1("tb1_J0011") - tb1("tb1_J0014") + Refer2("JISY08F41", "J0011-J0014", _
                                                        "NENDO = " & "'" & tb1("tb1_NENDO") & "'" & " And " _
                                                      & "TCD" & " = " & tb1("tb1_TCD") & " And " _
                                                      & "HCD" & " = " & tb1("tb1_HCD") & " And " _
                                                      & "DIV" & " = " & tb1("tb1_DIV") + 18, "") + 0
                    '③－1．療養費縦覧対象日数（食事分）＝③-⑦＋月遅れ当月分③－月遅れ当月分⑦
                    j1_2 = Refer2("JISY09F41", "J0011-J0014", _
                                                        "NENDO = " & "'" & tb1("tb1_NENDO") & "'" & " And " _
                                                      & "TCD" & " = " & tb1("tb1_TCD") & " And " _
                                                      & "HCD" & " = " & tb1("tb1_HCD") & " And " _
                                                      & "DIV" & " = " & tb1("tb1_DIV"), "") + Refer2("JISY09F41", "J0011-J0014", _
                                                        "NENDO = " & "'" & tb1("tb1_NENDO") & "'" & " And " _
                                                      & "TCD" & " = " & tb1("tb1_TCD") & " And " _
                                                      & "HCD" & " = " & tb1("tb1_HCD") & " And " _
                                                      & "DIV" & " = " & tb1("tb1_DIV") + 18, "") + 0

                    ' In the j1_1 and j1_2 conditions, + binds tighter than &, so tb1_DIV + 18 is
                    ' added before concatenation; DIV 5 builds "DIV = 23". Under Option Strict
                    ' Off, the trailing + 0 forces numeric addition.
                    Dim j0017 As Decimal = tb1("tb1_J0017") + 0

                    '①食事療養本人負担額（月遅れ当月分②を含む）＝②×⑧
                    j_1 = _common.Round(j1_1 * j0017, 0, enmRoundType.ROUND_DOWN)
                    '②食事療養入院時食事療養費＝③×⑧
                    j_2 = _common.Round(j1_2 * j0017, 0, enmRoundType.ROUND_DOWN)

                    ' Columns and values are matched by position. J0010 goes to J0040, the summed
                    ' counts to J0041, a constant 0 to J0042, J0017 to J0044 and the summed
                    ' amounts to J0045, so both lists must change together.
                    sql = "insert into JISY07WK("
                    sql = sql + "  NENDO"
                    sql = sql + " ,TUKI"
                    sql = sql + " ,TCD"
                    sql = sql + " ,HCD"
                    sql = sql + " ,DIV"
                    sql = sql + " ,CHKKEY"
                    sql = sql + " ,J0001"
                    sql = sql + " ,J0002"
                    sql = sql + " ,J0003"
                    sql = sql + " ,J0004"
                    sql = sql + " ,J0040"
                    sql = sql + " ,J0041"
                    sql = sql + " ,J0042"
                    sql = sql + " ,J0044"
                    sql = sql + " ,J0045"
                    sql = sql + ")"
                    sql = sql + " values("
                    sql = sql + " '" & tb1("tb1_NENDO") & "'"
                    ' A database-null TUKI is written as an SQL null, and any other value is
                    ' written as a quoted literal.
                    sql = sql + "," & IIf(IsDBNull(tb1("tb1_TUKI")) = True, "null", "'" & tb1("tb1_TUKI") & "'")
                    ' TCD and HCD are written unquoted, as numbers.
                    sql = sql + "," _
                              & tb1("tb1_TCD").ToString()

                    sql = sql + "," _
                              & tb1("tb1_HCD").ToString()

                    sql = sql + ",'" & tb1("tb1_DIV") & "'"
                    ' Apostrophes are doubled so that the text cannot end the quoted literal
                    ' early.
                    sql = sql + ",'" & tb1("tb1_CHKKEY").ToString().Replace("'", "''") & "'"
                    sql = sql + ",'" & tb1("tb1_J0001").ToString().Replace("'", "''") & "'"
                    sql = sql + ",'" & tb1("tb1_J0002").ToString().Replace("'", "''") & "'"
                    sql = sql + ",'" & tb1("tb1_J0003").ToString().Replace("'", "''") & "'"
                    sql = sql + ",'" & tb1("tb1_J0004").ToString().Replace("'", "''") & "'"
                    sql = sql + ",'" & tb1("tb1_J0010").ToString().Replace("'", "''") & "'"


                    ' The sum is computed before concatenation; counts of 3 and 7 are written as
                    ' '10'.
                    sql = sql + ",'" & j1_1 + j1_2 & "'"
                    sql = sql + ",0"
                    sql = sql + ",'" & tb1("tb1_J0017") + 0 & "'"

                    ' This writes the combined amount for both parts, computed the same way as the
                    ' count above.
                    sql = sql + ",'" & j_1 + j_2 & "'"

                    sql = sql + ");"

                    _database.ExecuteSql(sql)

                End While

            End If

            ' Reached only when nothing threw, so the function either returns True or throws; it
            ' never returns False.
            log_flg = True

        Catch ex As Exception
            ' Adds the function name to the message and keeps the original exception as the inner
            ' exception.
            Throw New Exception("J06031更41 " + ex.Message, ex)
        Finally
            ' The reader is disposed on both the success path and the failure path.
            If tb1 IsNot Nothing Then
                tb1.Dispose()
            End If
        End Try

        Return log_flg

    End Function

End Class
