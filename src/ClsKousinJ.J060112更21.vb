' Rebuilds the JISY07WK work table from claim rows in JISY08F221 for the current FiscalYear and
' PrefectureNumber. The table is emptied first. One SELECT picks the qualifying rows. Then, for
' each row, one INSERT is built. It copies the key columns and fills the point columns by
' combining values from the row itself with values from its companion row whose DIV is 30 higher,
' read from JISY08KF721 and JISY08F221 through Refer2. EscapeSqlText doubles quotes in every text
' value placed inside a quoted literal.
Option Strict Off
Option Explicit On

Imports System.Data.Odbc

Partial Public Class ClsKousinJ

    ''' <summary>
    ''' 療養費（海外）ワークを作成します。
    ''' </summary>
    ''' <returns>True=正常、False=エラー</returns>
    ''' <remarks></remarks>
    Public Function J060112更21(ByVal gikbn1 As Integer) As Boolean

        ' A caller never sees this False. A failure inside the Try is rethrown, and normal
        ' completion sets True.
        J060112更21 = False

        '----------------------------------------
        '療養費（海外）ワーク(JISY07WK)クリア

        _database.ExecuteSql("Delete From JISY07WK")

        ' Starts as Nothing so that Finally can tell whether a reader was ever opened before it
        ' disposes of it.
        Dim dr1 As OdbcDataReader = Nothing

        '----------------------------------------
        ' 抽出条件（請求データ）
        '   JISY08F221(請求データ)
        Dim SQLCMD As String
        ' The tb1_ aliases are the names the insert loop reads back from the reader.
        SQLCMD = "select "
        SQLCMD = SQLCMD & " tb1.NENDO as tb1_NENDO"
        SQLCMD = SQLCMD & ",tb1.TUKI as tb1_TUKI"
        SQLCMD = SQLCMD & ",tb1.TCD as tb1_TCD"
        SQLCMD = SQLCMD & ",tb1.HCD as tb1_HCD"
        SQLCMD = SQLCMD & ",tb1.DIV as tb1_DIV"
        SQLCMD = SQLCMD & ",tb1.CHKKEY as tb1_CHKKEY"
        SQLCMD = SQLCMD & ",tb1.J0001 as tb1_J0001"
        SQLCMD = SQLCMD & ",tb1.J0002 as tb1_J0002"
        SQLCMD = SQLCMD & ",tb1.J0003 as tb1_J0003"
        SQLCMD = SQLCMD & ",tb1.J0004 as tb1_J0004"
        SQLCMD = SQLCMD & ",tb1.J0010 as tb1_J0010"
        SQLCMD = SQLCMD & ",tb1.J0017 as tb1_J0017"   '割引
        SQLCMD = SQLCMD & ",tb1.J0011 as tb1_J0011"   '決定点数
        SQLCMD = SQLCMD & ",tb1.J0014 as tb1_J0014"   '返戻点数

        SQLCMD = SQLCMD & " from JISY08F221 as tb1"
        SQLCMD = SQLCMD & "  where tb1.NENDO =  '" & FiscalYear & "'"
        SQLCMD = SQLCMD & "  and  tb1.TCD =  " & PrefectureNumber.ToString

        '保険者指定
        SQLCMD = SQLCMD & "  and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & (gikbn1.ToString) & " = 0) or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & (gikbn1.ToString) & "= 1))"

        '摘要→空白を除く
        SQLCMD = SQLCMD & "  and  tb1.J0010<>''"

        ' Together with the insurer filter above, gikbn1 = 0 keeps only InsurerNumber, and gikbn1
        ' = 1 keeps every insurer whose master SEL is 1. Both limits are inclusive, so 300 and 887
        ' qualify.
        SQLCMD = SQLCMD & "  and  tb1.HCD between 300 and 887"

        ' Only DIV 1 to 30 is selected, because each selected row looks up its partner at DIV +
        ' 30. For example, DIV 5 pairs with 35.
        SQLCMD = SQLCMD & "  and  tb1.DIV between 01 and 30"

        '----------------------------------------
        '点数あるものを採用

        SQLCMD = SQLCMD & "  and  (tb1.J0011<>0  or  ( (select J0011 from JISY08F221 where  NENDO = tb1.NENDO  and  TCD = tb1.TCD "
        ' If the DIV + 30 row is missing, the subquery gives NULL, and NULL <> 0 is not true. The
        ' row then qualifies only if its own J0011 is nonzero.
        SQLCMD = SQLCMD & " and  HCD = tb1.HCD  and  DIV = tb1.DIV+30) <>0)) "

        Try
            dr1 = _database.ExecuteSql2(SQLCMD)

            Dim SQLCMD_INS As String
            ' With no rows, the work table stays empty and the function still returns True.
            If dr1.HasRows = True Then

                Do Until dr1.Read = False
                    '----------------------------------------
                    ' 療養費（海外）ワークに出力
                    SQLCMD_INS = "insert into JISY07WK("
                    ' These 20 columns must stay in the same order as the 20 values appended
                    ' below.
                    SQLCMD_INS = SQLCMD_INS & "  NENDO"
                    SQLCMD_INS = SQLCMD_INS & " ,TUKI"
                    SQLCMD_INS = SQLCMD_INS & " ,TCD"
                    SQLCMD_INS = SQLCMD_INS & " ,HCD"
                    SQLCMD_INS = SQLCMD_INS & " ,DIV"
                    SQLCMD_INS = SQLCMD_INS & " ,CHKKEY"
                    SQLCMD_INS = SQLCMD_INS & " ,J0001"
                    SQLCMD_INS = SQLCMD_INS & " ,J0002"
                    SQLCMD_INS = SQLCMD_INS & " ,J0003"
                    SQLCMD_INS = SQLCMD_INS & " ,J0004"
                    SQLCMD_INS = SQLCMD_INS & " ,J0040"
                    SQLCMD_INS = SQLCMD_INS & " ,J0041"
                    SQLCMD_INS = SQLCMD_INS & " ,J0042"
                    SQLCMD_INS = SQLCMD_INS & " ,J0044"
                    SQLCMD_INS = SQLCMD_INS & " ,J0045"
                    SQLCMD_INS = SQLCMD_INS & " ,J0341"
                    SQLCMD_INS = SQLCMD_INS & " ,J0345"
                    SQLCMD_INS = SQLCMD_INS & " ,J0641"
                    SQLCMD_INS = SQLCMD_INS & " ,J0645"
                    SQLCMD_INS = SQLCMD_INS & " ,J0041SORT"
                    SQLCMD_INS = SQLCMD_INS & ")"
                    SQLCMD_INS = SQLCMD_INS & " values("
                    SQLCMD_INS = SQLCMD_INS & " '" & EscapeSqlText(dr1("tb1_NENDO")) & "'"
                    ' Only TUKI becomes a SQL null. The other text columns go through
                    ' EscapeSqlText, which turns a DBNull into an empty quoted string.
                    SQLCMD_INS = SQLCMD_INS & "," & IIf(IsDBNull(dr1("tb1_TUKI")), "null", "'" & EscapeSqlText(dr1("tb1_TUKI")) & "'")
                    SQLCMD_INS = SQLCMD_INS & "," & dr1("tb1_TCD").ToString
                    SQLCMD_INS = SQLCMD_INS & "," & dr1("tb1_HCD").ToString
                    SQLCMD_INS = SQLCMD_INS & "," & "'" & EscapeSqlText(dr1("tb1_DIV")) & "'"
                    SQLCMD_INS = SQLCMD_INS & "," & "'" & EscapeSqlText(dr1("tb1_CHKKEY")) & "'"
                    SQLCMD_INS = SQLCMD_INS & "," & "'" & EscapeSqlText(dr1("tb1_J0001")) & "'"
                    SQLCMD_INS = SQLCMD_INS & "," & "'" & EscapeSqlText(dr1("tb1_J0002")) & "'"
                    SQLCMD_INS = SQLCMD_INS & "," & "'" & EscapeSqlText(dr1("tb1_J0003")) & "'"
                    SQLCMD_INS = SQLCMD_INS & "," & "'" & EscapeSqlText(dr1("tb1_J0004")) & "'"
                    ' This goes into J0040 and is escaped the same way EscapeSqlText escapes
                    ' values.
                    SQLCMD_INS = SQLCMD_INS & "," & "'" & dr1("tb1_J0010").ToString.Replace("'", "''") & "'"

                    ' J0041 adds the Refer2 results for KBN '7214' at this DIV and at DIV + 30
                    ' from JISY08KF721.
                    SQLCMD_INS = SQLCMD_INS & "," & Refer2("JISY08KF721", "J0011-J0014", "NENDO = '" & EscapeSqlText(dr1("tb1_NENDO")) & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "DIV" & " = " & dr1("tb1_DIV") & " And " & "KBN" & " = " & "'7214'", "") + Refer2("JISY08KF721", "J0011-J0014", "NENDO = '" & EscapeSqlText(dr1("tb1_NENDO")) & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "DIV" & " = " & (dr1("tb1_DIV") + 30) & " And " & "KBN" & " = " & "'7214'", "") + 0
                    ' J0042, J0045, J0345 and J0645 are always written as 0.
                    SQLCMD_INS = SQLCMD_INS & ",0"

                    '割引
                    SQLCMD_INS = SQLCMD_INS & "," & "'" & dr1("tb1_J0017") + 0 & "'"
                    SQLCMD_INS = SQLCMD_INS & ",0"

                    ' J0341 uses the same DIV and DIV + 30 pair with KBN '7215'.
                    SQLCMD_INS = SQLCMD_INS & "," & Refer2("JISY08KF721", "J0011-J0014", "NENDO = '" & EscapeSqlText(dr1("tb1_NENDO")) & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "DIV" & " = " & dr1("tb1_DIV") & " And " & "KBN" & " = " & "'7215'", "") + Refer2("JISY08KF721", "J0011-J0014", "NENDO = '" & EscapeSqlText(dr1("tb1_NENDO")) & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "DIV" & " = " & (dr1("tb1_DIV") + 30) & " And " & "KBN" & " = " & "'7215'", "") + 0
                    SQLCMD_INS = SQLCMD_INS & ",0"

                    ' J0641 uses the same pair with KBN '7216'.
                    SQLCMD_INS = SQLCMD_INS & "," & Refer2("JISY08KF721", "J0011-J0014", "NENDO = '" & EscapeSqlText(dr1("tb1_NENDO")) & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "DIV" & " = " & dr1("tb1_DIV") & " And " & "KBN" & " = " & "'7216'", "") + Refer2("JISY08KF721", "J0011-J0014", "NENDO = '" & EscapeSqlText(dr1("tb1_NENDO")) & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "DIV" & " = " & (dr1("tb1_DIV") + 30) & " And " & "KBN" & " = " & "'7216'", "") + 0
                    SQLCMD_INS = SQLCMD_INS & ",0"

                    ' J0041SORT is this row's J0011 − J0014 plus the companion row's J0011-J0014,
                    ' read from JISY08F221 rather than JISY08KF721. For example, 500 − 100 + 50
                    ' gives 450.
                    SQLCMD_INS = SQLCMD_INS & "," & dr1("tb1_J0011") - dr1("tb1_J0014") + Refer2("JISY08F221", "J0011-J0014", "NENDO = '" & EscapeSqlText(dr1("tb1_NENDO")) & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "DIV" & " = " & (dr1("tb1_DIV") + 30), "") + 0
                    SQLCMD_INS = SQLCMD_INS & ");"
                    _database.ExecuteSql(SQLCMD_INS)
                Loop

            End If

            J060112更21 = True

        Catch ex As Exception
            ' The exception is rethrown with the function name prefixed and the original kept as
            ' the inner exception.
            Throw New Exception("J060112更21 " & ex.Message, ex)
        Finally
            ' Runs on success and on failure, so the reader is always released.
            If dr1 IsNot Nothing Then dr1.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Prefixing "" makes &amp; convert any object to a string. Doubling single quotes lets the
    ''' value sit inside a quoted SQL literal, so a'b becomes a''b.
    ''' </summary>
    Private Shared Function EscapeSqlText(ByVal value As Object) As String
        Return ("" & value).Replace("'", "''")
    End Function

End Class
