' Builds a ranked work table in JISY07WK in two passes that share that table. J060122更21 empties
' JISY07WK, selects qualifying JISY08F21C rows for the current fiscal year and prefecture, and
' inserts one work row for each. In that insert, J0041, J0341 and J0641 come from Refer2 lookups
' on JISY08KF721, and J0041SORT comes from J0011 minus J0014 of the row plus that of its DIV+18
' partner. J060112更ST then reads JISY07WK by HCD in descending J0041SORT order and rewrites DIV as
' a running 1, 2, 3 rank within each TCD/HCD group, matching rows by CHKKEY. Both methods rethrow
' any error prefixed with the method name.
Imports System.Data.Odbc

Partial Public Class ClsKousinJ

#Region "J060112更ST"
    '   機能：J060112更ST
    '   引数：なし
    '   戻値：True:正常 False:異常
    Function J060112更ST() As Boolean

        Dim reader As OdbcDataReader = Nothing
        Dim rtn As Boolean = False

        Dim sSql As String
        Dim sSql2 As String

        ' Last seen TCD/HCD and the rank within that group; starting at 0 makes the first row open
        ' a new group unless both its TCD and HCD are 0.
        Dim wTCD As Integer = 0
        Dim wHCD As Integer = 0
        Dim wDIV As Integer = 0

        sSql = "select "

        sSql += " tb1.NENDO as tb1_NENDO"
        sSql += ",tb1.TUKI as tb1_TUKI"

        sSql += ",tb1.TCD as tb1_TCD"
        sSql += ",tb1.HCD as tb1_HCD"
        sSql += ",tb1.DIV as tb1_DIV"

        sSql += ",tb1.CHKKEY as tb1_CHKKEY"

        sSql += ",tb1.J0001 as tb1_J0001"
        sSql += ",tb1.J0002 as tb1_J0002"
        sSql += ",tb1.J0003 as tb1_J0003"
        sSql += ",tb1.J0004 as tb1_J0004"
        sSql += ",tb1.J0040 as tb1_J0040"
        sSql += ",tb1.J0041 as tb1_J0041"
        sSql += ",tb1.J0042 as tb1_J0042"
        sSql += ",tb1.J0044 as tb1_J0044"

        sSql += ",tb1.J0045 as tb1_J0045"

        sSql += ",tb1.J0341 as tb1_J0341"
        sSql += ",tb1.J0345 as tb1_J0345"
        sSql += ",tb1.J0641 as tb1_J0641"
        sSql += ",tb1.J0645 as tb1_J0645"

        sSql += ",tb1.J0041SORT as tb1_J0041SORT"

        sSql += " from JISY07WK as tb1"

        ' The order decides the rank: within one HCD the row with the largest J0041SORT comes
        ' first, and ties fall back to J0001.
        sSql += " order by tb1.HCD,tb1.J0041SORT desc,tb1.J0001;"

        Try

            reader = _database.ExecuteSql2(sSql)

            If reader.HasRows Then

                While reader.Read

                    ' A change in either TCD or HCD restarts numbering at 1; otherwise the rank
                    ' grows by one. Example: three rows for HCD 301 followed by one for 302 get
                    ' DIV 1, 2, 3 and 1.
                    If wTCD <> reader("tb1_TCD") Or
                        wHCD <> reader("tb1_HCD") Then

                        wTCD = reader("tb1_TCD")
                        wHCD = reader("tb1_HCD")
                        wDIV = 1

                    Else
                        wDIV += 1
                    End If

                    sSql2 = "UPDATE JISY07WK SET "
                    sSql2 += " DIV =  " & wDIV
                    ' Single quotes in CHKKEY are doubled so the literal stays closed; all rows
                    ' sharing a CHKKEY receive each update, so the last such row read decides
                    ' their DIV.
                    sSql2 += " where CHKKEY ='" & Replace(reader("tb1_CHKKEY") & "", "'", "''") & "';"

                    _database.ExecuteSql(sSql2)

                End While

            End If

            ' Reached only when every update ran; errors go to the catch and are rethrown, so the
            ' method either returns True or throws.
            rtn = True

        Catch ex As Exception
            Throw New Exception("J060112更ST " & ex.Message, ex)
        Finally
            If reader IsNot Nothing Then reader.Dispose()
        End Try

        Return rtn

    End Function
#End Region

#Region "J060122更21"
    '   機能：J060122更21
    '   引数：なし
    '   戻値：True:正常 False:異常
    Function J060122更21(ByVal gikbn1 As Integer) As Boolean

        Dim reader As OdbcDataReader = Nothing
        Dim rtn As Boolean = False
        Dim sSql As String
        Dim sSql2 As String

        ' The work table is cleared before the select, so each call leaves only the rows of this
        ' run, and an empty result leaves it empty.
        _database.ExecuteSql("Delete From JISY07WK")

        sSql = "select "

        sSql += " tb1.NENDO as tb1_NENDO"
        sSql += ",tb1.TUKI as tb1_TUKI"

        sSql += ",tb1.TCD as tb1_TCD"
        sSql += ",tb1.HCD as tb1_HCD"
        sSql += ",tb1.DIV as tb1_DIV"

        sSql += ",tb1.CHKKEY as tb1_CHKKEY"

        sSql += ",tb1.J0001 as tb1_J0001"
        sSql += ",tb1.J0002 as tb1_J0002"
        sSql += ",tb1.J0003 as tb1_J0003"
        sSql += ",tb1.J0004 as tb1_J0004"
        sSql += ",tb1.J0010 as tb1_J0010"
        sSql += ",tb1.J0017 as tb1_J0017"

        sSql += ",tb1.J0011 as tb1_J0011"
        sSql += ",tb1.J0014 as tb1_J0014"

        sSql += " from JISY08F21C as tb1"

        sSql += "  where tb1.NENDO =  '" & FiscalYear & "'"

        sSql += "  and  tb1.TCD =  " & PrefectureNumber.ToString
        ' gikbn1 chooses the insurer filter: 0 keeps only HCD equal to InsurerNumber, 1 keeps each
        ' HCD whose 保険者マスタ row for the same TCD has SEL = 1; any other value matches no row, so
        ' nothing is inserted and True is still returned.
        sSql += "  and  ((tb1.HCD =  " & InsurerNumber.ToString
        sSql += "  and   " & gikbn1.ToString & " = 0) or"
        sSql += " ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1 "
        sSql += " and   " & gikbn1.ToString & "= 1))"
        sSql += "  and  tb1.J0010<>''"
        sSql += "  and  tb1.HCD between 300 and 887"
        sSql += "  and  tb1.DIV between 01 and 18"

        ' A row with DIV 1 to 18 qualifies when its own J0011 is nonzero or the row with DIV+18
        ' for the same year, TCD and HCD has a nonzero J0011; for DIV 5 that partner is DIV 23.
        sSql += "  and  (tb1.J0011<>0 "
        sSql += " or  ( (select J0011 from JISY08F21C where "
        sSql += " NENDO = tb1.NENDO "
        sSql += " and  TCD = tb1.TCD "
        sSql += " and  HCD = tb1.HCD "
        sSql += " and  DIV = tb1.DIV+18) <>0)"

        sSql += ") "

        Try

            reader = _database.ExecuteSql2(sSql)

            If reader.HasRows Then

                While reader.Read

                    sSql2 = "insert into JISY07WK("
                    sSql2 += "  NENDO"
                    sSql2 += " ,TUKI"

                    sSql2 += " ,TCD"
                    sSql2 += " ,HCD"
                    sSql2 += " ,DIV"

                    sSql2 += " ,CHKKEY"

                    sSql2 += " ,J0001"
                    sSql2 += " ,J0002"
                    sSql2 += " ,J0003"
                    sSql2 += " ,J0004"
                    sSql2 += " ,J0040"
                    sSql2 += " ,J0041"
                    sSql2 += " ,J0042"
                    sSql2 += " ,J0044"

                    sSql2 += " ,J0045"

                    sSql2 += " ,J0341"
                    sSql2 += " ,J0345"
                    sSql2 += " ,J0641"
                    sSql2 += " ,J0645"

                    sSql2 += " ,J0041SORT"

                    sSql2 += ")"
                    sSql2 += " values("
                    sSql2 += " '" & reader("tb1_NENDO") & "'"

                    ' A null TUKI is written as SQL null; any other value is quoted.
                    sSql2 += "," & IIf(IsDBNull(reader("tb1_TUKI")), "null", "'" & reader("tb1_TUKI") & "'")
                    sSql2 += "," & reader("tb1_TCD").ToString
                    sSql2 += "," & reader("tb1_HCD").ToString

                    sSql2 += ",'" & reader("tb1_DIV") & "'"

                    sSql2 += ",'" & Replace(reader("tb1_CHKKEY") & "", "'", "''") & "'"

                    sSql2 += ",'" & Replace(reader("tb1_J0001") & "", "'", "''") & "'"
                    sSql2 += ",'" & Replace(reader("tb1_J0002") & "", "'", "''") & "'"
                    sSql2 += ",'" & Replace(reader("tb1_J0003") & "", "'", "''") & "'"
                    sSql2 += ",'" & Replace(reader("tb1_J0004") & "", "'", "''") & "'"
                    ' J0010 is stored in J0040, the eleventh listed column; the values that follow
                    ' line up in order with J0041 through J0041SORT.
                    sSql2 += ",'" & Replace(reader("tb1_J0010") & "", "'", "''") & "'"

                    '◆療養の給付
                    sSql2 += "," & Refer2("JISY08KF721", "J0011-J0014",
                    "NENDO = " & "'" & reader("tb1_NENDO") & "'" & " And " &
                    "TCD" & " = " & reader("tb1_TCD") & " And " &
                    "HCD" & " = " & reader("tb1_HCD") & " And " &
                    "DIV" & " = " & reader("tb1_DIV") & " And " &
                    "KBN" & " = " & "'7224'", "") +
                    Refer2("JISY08KF721", "J0011-J0014",
                    "NENDO = " & "'" & reader("tb1_NENDO") & "'" & " And " &
                    "TCD" & " = " & reader("tb1_TCD") & " And " &
                    "HCD" & " = " & reader("tb1_HCD") & " And " &
                    "DIV" & " = " & reader("tb1_DIV") + 18 & " And " &
                    "KBN" & " = " & "'7224'", "") + 0

                    ' J0042 gets 0. The value before it, stored in J0041, sums Refer2 over
                    ' JISY08KF721 with KBN '7224' for this DIV and for DIV+18. Since + binds
                    ' tighter than &, the DIV value plus 18 is added as a number before it is
                    ' joined into the text, so DIV 5 gives "DIV = 23".
                    sSql2 += ",0"
                    '◆入院時食事療養費
                    sSql2 += ",'" & reader("tb1_J0017") + 0 & "'"

                    ' J0045 gets 0; J0044 before it holds J0017 plus 0, added before concatenation
                    ' and written quoted.
                    sSql2 += ",0"
                    '◆入院時生活療養費
                    sSql2 += "," & Refer2("JISY08KF721", "J0011-J0014",
                    "NENDO = " & "'" & reader("tb1_NENDO") & "'" & " And " &
                    "TCD" & " = " & reader("tb1_TCD") & " And " &
                    "HCD" & " = " & reader("tb1_HCD") & " And " &
                    "DIV" & " = " & reader("tb1_DIV") & " And " &
                    "KBN" & " = " & "'7225'", "") +
                    Refer2("JISY08KF721", "J0011-J0014",
                    "NENDO = " & "'" & reader("tb1_NENDO") & "'" & " And " &
                    "TCD" & " = " & reader("tb1_TCD") & " And " &
                    "HCD" & " = " & reader("tb1_HCD") & " And " &
                    "DIV" & " = " & reader("tb1_DIV") + 18 & " And " &
                    "KBN" & " = " & "'7225'", "") + 0

                    ' J0345 gets 0; J0341 before it is the same DIV plus DIV+18 sum over
                    ' JISY08KF721, with KBN '7225'.
                    sSql2 += ",0"

                    '◆訪問看護療養費
                    sSql2 += "," & Refer2("JISY08KF721", "J0011-J0014",
                    "NENDO = " & "'" & reader("tb1_NENDO") & "'" & " And " &
                    "TCD" & " = " & reader("tb1_TCD") & " And " &
                    "HCD" & " = " & reader("tb1_HCD") & " And " &
                    "DIV" & " = " & reader("tb1_DIV") & " And " &
                    "KBN" & " = " & "'7226'", "") +
                    Refer2("JISY08KF721", "J0011-J0014",
                    "NENDO = " & "'" & reader("tb1_NENDO") & "'" & " And " &
                    "TCD" & " = " & reader("tb1_TCD") & " And " &
                    "HCD" & " = " & reader("tb1_HCD") & " And " &
                    "DIV" & " = " & reader("tb1_DIV") + 18 & " And " &
                    "KBN" & " = " & "'7226'", "") + 0

                    ' J0645 gets 0; J0641 before it uses the same lookup with KBN '7226'.
                    sSql2 += ",0"

                    '◆療養の給付、入院時食事療養費、訪問看護療養費
                    sSql2 += "," & (reader("tb1_J0011") - reader("tb1_J0014") +
                                    Refer2("JISY08F21C", "J0011-J0014",
                    "NENDO = " & "'" & reader("tb1_NENDO") & "'" & " And " &
                    "TCD" & " = " & reader("tb1_TCD") & " And " &
                    "HCD" & " = " & reader("tb1_HCD") & " And " &
                    "DIV" & " = " & reader("tb1_DIV") + 18, "") + 0)

                    ' Closes the values list. J0041SORT, just added, is J0011 minus J0014 of this
                    ' row plus Refer2 of J0011-J0014 on the DIV+18 row of JISY08F21C itself, and
                    ' it is the key J060112更ST ranks by.
                    sSql2 += ");"

                    _database.ExecuteSql(sSql2)

                End While

            End If

            ' As in J060112更ST, a failure throws instead of returning False.
            rtn = True

        Catch ex As Exception
            Throw New Exception("J060122更21 " & ex.Message, ex)
        Finally
            If reader IsNot Nothing Then reader.Dispose()
        End Try

        Return rtn

    End Function
#End Region

End Class
