' Builds a per-insurer ranking in the work table JISY07WK in two steps. J060111更11 empties the
' table and refills it from JISY08F121 for the current FiscalYear and PrefectureNumber. For each
' row it pulls totals from JISY08KF711, combining each division DIV with its companion row at
' DIV+30. J060111更ST reads back what J060111更11 wrote, sorts it by J0041SORT and rewrites DIV as a
' 1-based rank within each TCD/HCD group. Both methods build SQL by concatenation, throw an
' exception prefixed with the method name on failure, and return True when they finish.
Option Strict Off
Imports System.Data.Odbc

Partial Public Class ClsKousinJ
    '**********************************************************************
    'FUNCTION        :作業テーブル(JISY07WK)にデータの入力（支払者別）（旧：標４）
    'VERSION         :1.0.0
    'RETURN          :TRUE:OK FALSE:NG
    '**********************************************************************
    Public Function J060111更11(ByVal gikbn1 As Integer) As Boolean
        Dim rs As OdbcDataReader = Nothing
        Dim strSQL As String
        Dim buf As String
        ' Nothing converts to False here, but success is only ever set to True, because failures
        ' leave the method by throwing rather than by returning False.
        Dim success As Boolean = Nothing

        ' The table is emptied on every call, so rows from an earlier run never mix with this one.
        ' The delete runs outside the Try, so an error here is not prefixed with the method name.
        _database.ExecuteSql("Delete From JISY07WK")

        strSQL = "select "
        strSQL = strSQL & " tb1.NENDO as tb1_NENDO"
        strSQL = strSQL & ",tb1.TUKI as tb1_TUKI"
        strSQL = strSQL & ",tb1.TCD as tb1_TCD"
        strSQL = strSQL & ",tb1.HCD as tb1_HCD"
        strSQL = strSQL & ",tb1.DIV as tb1_DIV"
        strSQL = strSQL & ",tb1.CHKKEY as tb1_CHKKEY"
        strSQL = strSQL & ",tb1.J0001 as tb1_J0001"
        strSQL = strSQL & ",tb1.J0002 as tb1_J0002"
        strSQL = strSQL & ",tb1.J0003 as tb1_J0003"
        strSQL = strSQL & ",tb1.J0004 as tb1_J0004"
        strSQL = strSQL & ",tb1.J0010 as tb1_J0010"
        strSQL = strSQL & ",tb1.J0017 as tb1_J0017"
        strSQL = strSQL & ",tb1.J0011 as tb1_J0011"
        strSQL = strSQL & ",tb1.J0014 as tb1_J0014"
        strSQL = strSQL & " from JISY08F121 as tb1"
        strSQL = strSQL & "  where tb1.NENDO =  '" & FiscalYear & "'"
        strSQL = strSQL & " " & " and " & " tb1.TCD =  " & PrefectureNumber.ToString
        strSQL = strSQL & " " & " and " & " "
        ' gikbn1 picks the mode. With 0, only rows for InsurerNumber match. With 1, rows for every
        ' insurer whose 保険者マスタ SEL is 1 match. Any other value satisfies neither branch, so no
        ' rows are selected and the work table stays empty.
        strSQL = strSQL & "("
        strSQL = strSQL & "(tb1.HCD =  " & InsurerNumber.ToString
        strSQL = strSQL & " " & " and " & "  " & gikbn1.ToString & " = 0"
        strSQL = strSQL & ")"
        strSQL = strSQL & " or ("
        strSQL = strSQL & " (select SEL from 保険者マスタ where" & " "
        strSQL = strSQL & " TCD = tb1.TCD " & " and " & " HCD = tb1.HCD)  = 1"
        strSQL = strSQL & " " & " and " & "  " & gikbn1.ToString & "= 1"
        strSQL = strSQL & "))"
        strSQL = strSQL & " " & " and " & " tb1.J0010<>''"
        ' Only base divisions 1 to 30 and insurer codes 300 to 887 are read. Companion rows at
        ' DIV+30 are reached only through subqueries and Refer2 lookups, never inserted
        ' themselves.
        strSQL = strSQL & " " & " and " & " tb1.HCD between 300 and 887"
        strSQL = strSQL & " " & " and " & " tb1.DIV between 01 and 30"
        strSQL = strSQL & " " & " and " & " "
        ' A row is kept if its own J0011 is nonzero or its companion's J0011 is nonzero. For
        ' example, a DIV 5 row with J0011 = 0 is still kept when the DIV 35 row has J0011 = 1200.
        strSQL = strSQL & "(tb1.J0011<>0"
        strSQL = strSQL & " " & " or " & " ("
        strSQL = strSQL & " (select J0011 from JISY08F121 where" & " "
        strSQL = strSQL & " NENDO = tb1.NENDO"
        strSQL = strSQL & " " & " and " & " TCD = tb1.TCD"
        strSQL = strSQL & " " & " and " & " HCD = tb1.HCD"
        strSQL = strSQL & " " & " and " & " DIV = tb1.DIV+30) <>0)) "

        Try
            rs = _database.ExecuteSql2(strSQL)

            ' With no matching rows nothing is inserted, and the method still returns True with an
            ' empty work table.
            If rs.HasRows Then
                Do Until rs.Read() = False
                    buf = "insert into JISY07WK("
                    buf = buf & "  NENDO"
                    buf = buf & " ,TUKI"
                    buf = buf & " ,TCD"
                    buf = buf & " ,HCD"
                    buf = buf & " ,DIV"
                    buf = buf & " ,CHKKEY"
                    buf = buf & " ,J0001"
                    buf = buf & " ,J0002"
                    buf = buf & " ,J0003"
                    buf = buf & " ,J0004"
                    buf = buf & " ,J0040"
                    buf = buf & " ,J0041"
                    buf = buf & " ,J0042"
                    buf = buf & " ,J0044"
                    buf = buf & " ,J0045"
                    buf = buf & " ,J0341"
                    buf = buf & " ,J0345"
                    buf = buf & " ,J0641"
                    buf = buf & " ,J0645"
                    buf = buf & " ,J0041SORT"
                    buf = buf & ")"
                    buf = buf & " values("
                    ' Text columns are written quoted. TUKI alone is checked for DBNull and
                    ' written as SQL null when absent.
                    buf += " '" & SqlText(rs!tb1_NENDO) & "'"                                ' NENDO
                    buf += "," & IIf(IsDBNull(rs!tb1_TUKI), "null", "'" & SqlText(rs!tb1_TUKI) & "'") ' TUKI
                    buf += "," & rs!tb1_TCD.ToString                               ' TCD
                    buf += "," & rs!tb1_HCD.ToString                               ' HCD
                    buf += ",'" & SqlText(rs!tb1_DIV) & "'"                                 ' DIV
                    buf += ",'" & SqlText(rs!tb1_CHKKEY) & "'"                              ' CHKKEY 
                    buf += ",'" & SqlText(rs!tb1_J0001) & "'"                               ' J0001
                    buf += ",'" & SqlText(rs!tb1_J0002) & "'"                               ' J0002
                    buf += ",'" & SqlText(rs!tb1_J0003) & "'"                               ' J0003
                    buf += ",'" & SqlText(rs!tb1_J0004) & "'"                               ' J0004
                    ' The source J0010 value lands in J0040; the query above guarantees it is not
                    ' empty.
                    buf += ",'" & SqlText(rs!tb1_J0010) & "'"                               ' J0040
                    ' J0041 is the J0011-J0014 lookup in JISY08KF711 with KBN 7111, taken at DIV
                    ' and again at DIV+30, with the two results added. For DIV 5 this reads the
                    ' rows for DIV 5 and DIV 35.
                    buf += "," & Refer2("JISY08KF711", "J0011-J0014",
                         "NENDO = '" & SqlText(rs!tb1_NENDO) & "'" & " And " &
                         "TCD" & " = " & rs!tb1_TCD & " And " &
                         "HCD" & " = " & rs!tb1_HCD & " And " &
                         "DIV" & " = " & rs!tb1_DIV & " And " &
                         "KBN" & " = " & "'7111'", "") +
                    Refer2("JISY08KF711", "J0011-J0014",
                         "NENDO = '" & SqlText(rs!tb1_NENDO) & "'" & " And " &
                         "TCD" & " = " & rs!tb1_TCD & " And " &
                         "HCD" & " = " & rs!tb1_HCD & " And " &
                         "DIV" & " = " & rs!tb1_DIV + 30 & " And " &
                         "KBN" & " = " & "'7111'", "") +
                        0
                    ' J0042, J0045, J0345 and J0645 are always written as 0 by this method.
                    buf += ",0"                                                'J0042
                    ' J0044 is copied from J0017 with 0 added before it is concatenated, and it is
                    ' written inside quotes.
                    buf += ",'" & rs!tb1_J0017 + 0 & "'"                       'J0044
                    buf += ",0"                                                'J0045
                    ' J0341 uses the same two-row lookup as J0041, but with KBN 7112.
                    buf += "," & Refer2("JISY08KF711", "J0011-J0014",
                         "NENDO = '" & SqlText(rs!tb1_NENDO) & "'" & " And " &
                         "TCD" & " = " & rs!tb1_TCD & " And " &
                         "HCD" & " = " & rs!tb1_HCD & " And " &
                         "DIV" & " = " & rs!tb1_DIV & " And " &
                         "KBN" & " = " & "'7112'", "") +
                    Refer2("JISY08KF711", "J0011-J0014",
                         "NENDO = '" & SqlText(rs!tb1_NENDO) & "'" & " And " &
                         "TCD" & " = " & rs!tb1_TCD & " And " &
                         "HCD" & " = " & rs!tb1_HCD & " And " &
                         "DIV" & " = " & rs!tb1_DIV + 30 & " And " &
                         "KBN" & " = " & "'7112'", "") +
                        0
                    buf += ",0"                                                'J0345
                    ' J0641 uses the same two-row lookup, with KBN 7113.
                    buf += "," & Refer2("JISY08KF711", "J0011-J0014",
                         "NENDO = '" & SqlText(rs!tb1_NENDO) & "'" & " And " &
                         "TCD" & " = " & rs!tb1_TCD & " And " &
                         "HCD" & " = " & rs!tb1_HCD & " And " &
                         "DIV" & " = " & rs!tb1_DIV & " And " &
                         "KBN" & " = " & "'7113'", "") +
                    Refer2("JISY08KF711", "J0011-J0014",
                         "NENDO = '" & SqlText(rs!tb1_NENDO) & "'" & " And " &
                         "TCD" & " = " & rs!tb1_TCD & " And " &
                         "HCD" & " = " & rs!tb1_HCD & " And " &
                         "DIV" & " = " & rs!tb1_DIV + 30 & " And " &
                         "KBN" & " = " & "'7113'", "") +
                        0
                    buf += ",0"                                                'J0645
                    ' J0041SORT is the row's own J0011 minus J0014, plus the companion row's
                    ' J0011-J0014 from JISY08F121. For example, 1000 - 200 + 300 gives 1100.
                    ' J060111更ST ranks rows by this value.
                    buf += "," & (rs!tb1_J0011 - rs!tb1_J0014 +
                         Refer2("JISY08F121", "J0011-J0014",
                         "NENDO = '" & SqlText(rs!tb1_NENDO) & "'" & " And " &
                         "TCD" & " = " & rs!tb1_TCD & " And " &
                         "HCD" & " = " & rs!tb1_HCD & " And " &
                         "DIV" & " = " & rs!tb1_DIV + 30, "") +
                           0)  'J0041SORT
                    buf = buf & ");"
                    ' Each source row produces exactly one insert, issued while the reader is
                    ' still being read.
                    _database.ExecuteSql(buf)
                Loop
            End If

            success = True
        Catch ex As Exception
            ' The original exception is kept as the inner exception; only the message gains the
            ' method name.
            Throw New Exception("J060111更11 " & ex.Message, ex)
        Finally
            ' The reader is disposed on both the success path and the exception path.
            If rs IsNot Nothing Then rs.Dispose()
        End Try

        Return success
    End Function
    '**********************************************************************
    'FUNCTION        :作業テーブル(JISY07WK)にデータの入力/更新（保険者単位）
    'VERSION         :1.0.0
    'RETURN          :TRUE:OK FALSE:NG
    '**********************************************************************
    Public Function J060111更ST() As Boolean
        Dim rs As OdbcDataReader = Nothing
        Dim strSQL As String
        Dim buf As String
        Dim success As Boolean = Nothing
        ' The previous-key trackers start at 0. Rows written by J060111更11 always have HCD of at
        ' least 300, so the first row read always starts a new group with cnt = 1.
        Dim old_TCD As Integer = 0
        Dim old_HCD As Integer = 0
        Dim cnt As Integer = 0

        strSQL = "select "
        strSQL = strSQL & " tb1.NENDO as tb1_NENDO"
        strSQL = strSQL & ",tb1.TUKI as tb1_TUKI"
        strSQL = strSQL & ",tb1.TCD as tb1_TCD"
        strSQL = strSQL & ",tb1.HCD as tb1_HCD"
        strSQL = strSQL & ",tb1.DIV as tb1_DIV"
        strSQL = strSQL & ",tb1.CHKKEY as tb1_CHKKEY"
        strSQL = strSQL & ",tb1.J0001 as tb1_J0001"
        strSQL = strSQL & ",tb1.J0002 as tb1_J0002"
        strSQL = strSQL & ",tb1.J0003 as tb1_J0003"
        strSQL = strSQL & ",tb1.J0004 as tb1_J0004"
        strSQL = strSQL & ",tb1.J0040 as tb1_J0040"
        strSQL = strSQL & ",tb1.J0041 as tb1_J0041"
        strSQL = strSQL & ",tb1.J0042 as tb1_J0042"
        strSQL = strSQL & ",tb1.J0044 as tb1_J0044"
        strSQL = strSQL & ",tb1.J0045 as tb1_J0045"
        strSQL = strSQL & ",tb1.J0341 as tb1_J0341"
        strSQL = strSQL & ",tb1.J0345 as tb1_J0345"
        strSQL = strSQL & ",tb1.J0641 as tb1_J0641"
        strSQL = strSQL & ",tb1.J0645 as tb1_J0645"
        strSQL = strSQL & ",tb1.J0041SORT as tb1_J0041SORT"
        strSQL = strSQL & " from JISY07WK as tb1"

        strSQL &= " order by"
        ' The sort fixes the rank: within an HCD, the highest J0041SORT comes first and ties fall
        ' back to J0001. TCD is not sorted, but J060111更11 fills the table for a single
        ' PrefectureNumber, so each HCD group stays contiguous.
        strSQL &= " tb1.HCD,tb1.J0041SORT desc,tb1.J0001;"

        Try
            rs = _database.ExecuteSql2(strSQL)

            If rs.HasRows Then
                Do Until rs.Read() = False

                    ' A change in TCD or HCD restarts the count. For example, HCD 300 rows with
                    ' J0041SORT 500, 200 and 200 get 1, 2 and 3, and the next HCD starts again at
                    ' 1.
                    If old_TCD <> rs!tb1_TCD Or old_HCD <> rs!tb1_HCD Then
                        old_TCD = rs!tb1_TCD
                        old_HCD = rs!tb1_HCD
                        cnt = 1
                    Else
                        cnt = cnt + 1
                    End If

                    buf = "UPDATE JISY07WK SET "

                    ' DIV is overwritten with the rank, so the division number copied from
                    ' JISY08F121 is no longer held in the work table afterwards.
                    buf += " DIV =  " & cnt

                    ' Rows are matched by CHKKEY alone. Every row sharing a CHKKEY receives the
                    ' same rank, so one rank per row holds only while CHKKEY is unique in
                    ' JISY07WK.
                    buf += " where CHKKEY ='" & SqlText(rs!tb1_CHKKEY) & "';"

                    _database.ExecuteSql(buf)
                Loop
            End If

            success = True
        Catch ex As Exception
            Throw New Exception("J060111更ST " & ex.Message, ex)
        Finally
            If rs IsNot Nothing Then rs.Dispose()
        End Try

        ' Reaching this line means every update ran, so the value is True.
        Return success
    End Function


End Class
