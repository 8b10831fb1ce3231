' Builds the JISY07WK work table from JISY08F111, then copies its per-division figures into the
' DIV 1 row of JISY07001. J06002更31 empties JISY07WK and inserts one row for each qualifying
' JISY08F111 row with DIV 1–18, folding in the partner row at DIV+18. J06002更23 joins JISY07WK
' back to JISY07001 and issues one UPDATE per work row, choosing the target columns from that work
' row's DIV. Because 更23 reads what 更31 writes, 更31 has to run first for the copy to reflect
' current JISY08F111 data. Both methods select insurers with the shared FiscalYear,
' PrefectureNumber and InsurerNumber plus the gikbn1 switch, and both quote text through
' SqlLiteral.
Option Strict Off
Option Explicit On

Imports System.Data.Odbc

Partial Public Class ClsKousinJ

    '----------------------------------------------------------------------
    '処理名：年月データ複写 JISY07
    '
    '機能：年月データ複写 JISY07
    '
    '機能：年月データ複写 JISY07WK
    '
    '戻り値：True:成功、False:失敗
    '
    '
    '----------------------------------------------------------------------
    Public Function J06002更23(gikbn1 As Integer) As Boolean

        Dim dataReader As OdbcDataReader = Nothing
        Dim SQLcmd As String
        ' Returns True once every matched work row has been written, including when nothing
        ' matches. Failures inside the Try are rethrown with the method name prepended, so a
        ' caller never receives False.
        J06002更23 = False

        SQLcmd = "select "

        SQLcmd = SQLcmd & " tb1.PKSEQ as tb1_PKSEQ"
        SQLcmd = SQLcmd & ",tb1.NENDO as tb1_NENDO"
        SQLcmd = SQLcmd & ",tb1.TUKI as tb1_TUKI"
        SQLcmd = SQLcmd & ",tb1.TCD as tb1_TCD"
        SQLcmd = SQLcmd & ",tb1.HCD as tb1_HCD"
        SQLcmd = SQLcmd & ",tb1.DIV as tb1_DIV"
        SQLcmd = SQLcmd & ",tb1.CHKKEY as tb1_CHKKEY"

        SQLcmd = SQLcmd & ",tb1.J200101 as tb1_J200101"
        SQLcmd = SQLcmd & ",tb1.J200102 as tb1_J200102"
        SQLcmd = SQLcmd & ",tb1.J200103 as tb1_J200103"
        SQLcmd = SQLcmd & ",tb1.J200104 as tb1_J200104"
        SQLcmd = SQLcmd & ",tb1.J200105 as tb1_J200105"
        SQLcmd = SQLcmd & ",tb1.J200106 as tb1_J200106"
        SQLcmd = SQLcmd & ",tb1.J200107 as tb1_J200107"
        SQLcmd = SQLcmd & ",tb1.J200108 as tb1_J200108"
        SQLcmd = SQLcmd & ",tb1.J200109 as tb1_J200109"
        SQLcmd = SQLcmd & ",tb1.J200201 as tb1_J200201"
        SQLcmd = SQLcmd & ",tb1.J200202 as tb1_J200202"
        SQLcmd = SQLcmd & ",tb1.J200203 as tb1_J200203"
        SQLcmd = SQLcmd & ",tb1.J200204 as tb1_J200204"
        SQLcmd = SQLcmd & ",tb1.J200205 as tb1_J200205"
        SQLcmd = SQLcmd & ",tb1.J200206 as tb1_J200206"
        SQLcmd = SQLcmd & ",tb1.J200207 as tb1_J200207"
        SQLcmd = SQLcmd & ",tb1.J200208 as tb1_J200208"
        SQLcmd = SQLcmd & ",tb1.J200209 as tb1_J200209"
        SQLcmd = SQLcmd & ",tb1.J200301 as tb1_J200301"
        SQLcmd = SQLcmd & ",tb1.J200302 as tb1_J200302"
        SQLcmd = SQLcmd & ",tb1.J200303 as tb1_J200303"
        SQLcmd = SQLcmd & ",tb1.J200304 as tb1_J200304"
        SQLcmd = SQLcmd & ",tb1.J200305 as tb1_J200305"
        SQLcmd = SQLcmd & ",tb1.J200306 as tb1_J200306"
        SQLcmd = SQLcmd & ",tb1.J200307 as tb1_J200307"
        SQLcmd = SQLcmd & ",tb1.J200308 as tb1_J200308"
        SQLcmd = SQLcmd & ",tb1.J200309 as tb1_J200309"
        SQLcmd = SQLcmd & ",tb1.J200401 as tb1_J200401"
        SQLcmd = SQLcmd & ",tb1.J200402 as tb1_J200402"
        SQLcmd = SQLcmd & ",tb1.J200403 as tb1_J200403"
        SQLcmd = SQLcmd & ",tb1.J200404 as tb1_J200404"
        SQLcmd = SQLcmd & ",tb1.J200405 as tb1_J200405"
        SQLcmd = SQLcmd & ",tb1.J200406 as tb1_J200406"
        SQLcmd = SQLcmd & ",tb1.J200407 as tb1_J200407"
        SQLcmd = SQLcmd & ",tb1.J200408 as tb1_J200408"
        SQLcmd = SQLcmd & ",tb1.J200409 as tb1_J200409"
        SQLcmd = SQLcmd & ",tb1.J204001 as tb1_J204001"
        SQLcmd = SQLcmd & ",tb1.J204002 as tb1_J204002"
        SQLcmd = SQLcmd & ",tb1.J204003 as tb1_J204003"
        SQLcmd = SQLcmd & ",tb1.J204004 as tb1_J204004"
        SQLcmd = SQLcmd & ",tb1.J204005 as tb1_J204005"
        SQLcmd = SQLcmd & ",tb1.J204006 as tb1_J204006"
        SQLcmd = SQLcmd & ",tb1.J204007 as tb1_J204007"
        SQLcmd = SQLcmd & ",tb1.J204008 as tb1_J204008"
        SQLcmd = SQLcmd & ",tb1.J204009 as tb1_J204009"
        SQLcmd = SQLcmd & ",tb1.J204101 as tb1_J204101"
        SQLcmd = SQLcmd & ",tb1.J204102 as tb1_J204102"
        SQLcmd = SQLcmd & ",tb1.J204103 as tb1_J204103"
        SQLcmd = SQLcmd & ",tb1.J204104 as tb1_J204104"
        SQLcmd = SQLcmd & ",tb1.J204105 as tb1_J204105"
        SQLcmd = SQLcmd & ",tb1.J204106 as tb1_J204106"
        SQLcmd = SQLcmd & ",tb1.J204107 as tb1_J204107"
        SQLcmd = SQLcmd & ",tb1.J204108 as tb1_J204108"
        SQLcmd = SQLcmd & ",tb1.J204109 as tb1_J204109"
        SQLcmd = SQLcmd & ",tb1.J204201 as tb1_J204201"
        SQLcmd = SQLcmd & ",tb1.J204202 as tb1_J204202"
        SQLcmd = SQLcmd & ",tb1.J204203 as tb1_J204203"
        SQLcmd = SQLcmd & ",tb1.J204204 as tb1_J204204"
        SQLcmd = SQLcmd & ",tb1.J204205 as tb1_J204205"
        SQLcmd = SQLcmd & ",tb1.J204206 as tb1_J204206"
        SQLcmd = SQLcmd & ",tb1.J204207 as tb1_J204207"
        SQLcmd = SQLcmd & ",tb1.J204208 as tb1_J204208"
        SQLcmd = SQLcmd & ",tb1.J204209 as tb1_J204209"
        SQLcmd = SQLcmd & ",tb1.J204401 as tb1_J204401"
        SQLcmd = SQLcmd & ",tb1.J204402 as tb1_J204402"
        SQLcmd = SQLcmd & ",tb1.J204403 as tb1_J204403"
        SQLcmd = SQLcmd & ",tb1.J204404 as tb1_J204404"
        SQLcmd = SQLcmd & ",tb1.J204405 as tb1_J204405"
        SQLcmd = SQLcmd & ",tb1.J204406 as tb1_J204406"
        SQLcmd = SQLcmd & ",tb1.J204407 as tb1_J204407"
        SQLcmd = SQLcmd & ",tb1.J204408 as tb1_J204408"
        SQLcmd = SQLcmd & ",tb1.J204409 as tb1_J204409"
        SQLcmd = SQLcmd & ",tb1.J204501 as tb1_J204501"
        SQLcmd = SQLcmd & ",tb1.J204502 as tb1_J204502"
        SQLcmd = SQLcmd & ",tb1.J204503 as tb1_J204503"
        SQLcmd = SQLcmd & ",tb1.J204504 as tb1_J204504"
        SQLcmd = SQLcmd & ",tb1.J204505 as tb1_J204505"
        SQLcmd = SQLcmd & ",tb1.J204506 as tb1_J204506"
        SQLcmd = SQLcmd & ",tb1.J204507 as tb1_J204507"
        SQLcmd = SQLcmd & ",tb1.J204508 as tb1_J204508"
        SQLcmd = SQLcmd & ",tb1.J204509 as tb1_J204509"
        SQLcmd = SQLcmd & ",tb1.J204701 as tb1_J204701"
        SQLcmd = SQLcmd & ",tb1.J204702 as tb1_J204702"
        SQLcmd = SQLcmd & ",tb1.J204703 as tb1_J204703"
        SQLcmd = SQLcmd & ",tb1.J204704 as tb1_J204704"
        SQLcmd = SQLcmd & ",tb1.J204705 as tb1_J204705"
        SQLcmd = SQLcmd & ",tb1.J204706 as tb1_J204706"
        SQLcmd = SQLcmd & ",tb1.J204707 as tb1_J204707"
        SQLcmd = SQLcmd & ",tb1.J204708 as tb1_J204708"
        SQLcmd = SQLcmd & ",tb1.J204709 as tb1_J204709"
        SQLcmd = SQLcmd & ",tb1.J204801 as tb1_J204801"
        SQLcmd = SQLcmd & ",tb1.J204802 as tb1_J204802"
        SQLcmd = SQLcmd & ",tb1.J204803 as tb1_J204803"
        SQLcmd = SQLcmd & ",tb1.J204804 as tb1_J204804"
        SQLcmd = SQLcmd & ",tb1.J204805 as tb1_J204805"
        SQLcmd = SQLcmd & ",tb1.J204806 as tb1_J204806"
        SQLcmd = SQLcmd & ",tb1.J204807 as tb1_J204807"
        SQLcmd = SQLcmd & ",tb1.J204808 as tb1_J204808"
        SQLcmd = SQLcmd & ",tb1.J204809 as tb1_J204809"
        SQLcmd = SQLcmd & ",tb2.DIV as tb2_DIV"
        SQLcmd = SQLcmd & ",tb2.J0001 as tb2_J0001"
        SQLcmd = SQLcmd & ",tb2.J0002 as tb2_J0002"
        SQLcmd = SQLcmd & ",tb2.J0003 as tb2_J0003"
        SQLcmd = SQLcmd & ",tb2.J0004 as tb2_J0004"
        SQLcmd = SQLcmd & ",tb2.J0040 as tb2_J0040"
        SQLcmd = SQLcmd & ",tb2.J0041 as tb2_J0041"
        SQLcmd = SQLcmd & ",tb2.J0044 as tb2_J0044"

        SQLcmd = SQLcmd & " from JISY07001 as tb1"
        ' The inner join keeps only JISY07001 rows that have work rows for the same year,
        ' prefecture and insurer. Insurers with nothing in JISY07WK are left untouched.
        SQLcmd = SQLcmd & " inner join JISY07WK as tb2 on tb1.NENDO =  tb2.NENDO and tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD"

        ' gikbn1 is spliced into the SQL as a literal. With 0, the clause becomes "0 = 0" on the
        ' InsurerNumber branch, so only that insurer matches. With 1, the second branch is taken,
        ' so every insurer whose 保険者マスタ SEL is 1 matches. Any other value satisfies neither branch
        ' and selects nothing. Only the JISY07001 row with DIV 1 is targeted, and work rows are
        ' limited to DIV 9 or below.
        SQLcmd = SQLcmd & " " &
            " where tb1.NENDO =  '" & FiscalYear & "' " &
             " and  tb1.TCD =  " & PrefectureNumber.ToString & " " &
             " and  ((tb1.HCD =  " & InsurerNumber.ToString & " " & " and   " & gikbn1.ToString & " = 0) " &
             "or ( (select SEL from 保険者マスタ where " & " TCD = tb1.TCD " & " and " & " HCD = tb1.HCD) " & " = 1 " & " and   " & gikbn1.ToString & "= 1))" &
             " and  tb1.NENDO = tb2.NENDO " &
             " and  tb1.TCD = tb2.TCD " &
             " and  tb1.HCD = tb2.HCD " &
             " and  tb1.DIV = 01 " &
             " and  tb2.DIV <= 9"

        Try

            ' ExecuteSql2 returns a reader that stays open while the per-row UPDATEs run through
            ' ExecuteSql; the Finally block disposes it.
            dataReader = _database.ExecuteSql2(SQLcmd)
            ' With no matching rows the loop is skipped and the method still reports success.
            If (dataReader.HasRows) Then
                Dim tb2_DIV As Integer
                Do While dataReader.Read

                    Dim SQL1 As String

                    ' The work row's DIV becomes a two-digit column suffix. For example, DIV 3
                    ' gives "03", so this row writes J200103, J200203 and the like. The tb2.DIV <=
                    ' 9 filter keeps suffixes within the 01–09 range listed in the select.
                    tb2_DIV = dataReader("tb2_DIV")
                    SQL1 = "UPDATE JISY07001 SET "
                    SQL1 = SQL1 & " J2001" & tb2_DIV.ToString("d2") & "='" + SqlLiteral(dataReader("tb2_J0001")) + "'"
                    SQL1 = SQL1 & ",J2002" & tb2_DIV.ToString("d2") & "='" + SqlLiteral(dataReader("tb2_J0002")) + "'"
                    SQL1 = SQL1 & ",J2003" & tb2_DIV.ToString("d2") & "='" + SqlLiteral(dataReader("tb2_J0003")) + "'"
                    SQL1 = SQL1 & ",J2004" & tb2_DIV.ToString("d2") & "='" + SqlLiteral(dataReader("tb2_J0004")) + "'"

                    SQL1 = SQL1 & ",J2040" & tb2_DIV.ToString("d2") & "='" + SqlLiteral(dataReader("tb2_J0040")) + "'"
                    ' J2041 and J2044 take the reader values unquoted, as numbers, unlike the text
                    ' columns above.
                    SQL1 = SQL1 & ",J2041" & tb2_DIV.ToString("d2") & "=" & dataReader("tb2_J0041")
                    ' J2045 below is derived from the work row rather than copied: J0041 times
                    ' J0044, rounded to zero decimals in ROUND_DOWN mode and printed as plain
                    ' digits. For example, 1100 × 3 gives 3300.
                    SQL1 = SQL1 & ",J2044" & tb2_DIV.ToString("d2") & "=" & dataReader("tb2_J0044")

                    '実施価格
                    SQL1 = SQL1 & ",J2045" & tb2_DIV.ToString("d2") & "=" & String.Format("{0:###########0}", _common.Round(dataReader("tb2_J0041") * dataReader("tb2_J0044"), 0, enmRoundType.ROUND_DOWN))

                    ' PKSEQ pins each UPDATE to the single JISY07001 row this result row came
                    ' from. Several work rows for one insurer therefore all write into that same
                    ' row, each under its own suffix.
                    SQL1 = SQL1 & " where PKSEQ = " & dataReader("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(SQL1)

                Loop
            End If
            J06002更23 = True

        Catch ex As Exception
            ' The original exception is kept as the inner exception, so the database error stays
            ' available to the caller.
            Throw New Exception("J06002更23" & " " & ex.Message, ex)
        Finally
            If dataReader IsNot Nothing Then
                dataReader.Dispose()
            End If
        End Try

    End Function
    '----------------------------------------------------------------------
    '処理名：年月データ複写
    '
    '機能：年月データ複写 JISY08
    '
    '機能：年月データ複写 JISY07WK
    '
    '戻り値：True:成功、False:失敗
    '
    '
    '----------------------------------------------------------------------
    Public Function J06002更31(gikbn1 As Integer) As Boolean

        Dim dataReader As OdbcDataReader = Nothing
        Dim SQLcmd As String
        ' The JISY07WK delete below runs before the Try. It therefore happens even if the select
        ' later fails, and its own errors reach the caller without the method-name prefix. Each
        ' call rebuilds the work table from scratch.
        J06002更31 = False

        '削除
        _database.ExecuteSql("Delete From JISY07WK")

        SQLcmd = "select "

        SQLcmd = SQLcmd & " tb1.NENDO as tb1_NENDO"
        SQLcmd = SQLcmd & ",tb1.TUKI as tb1_TUKI"
        SQLcmd = SQLcmd & ",tb1.TCD as tb1_TCD"
        SQLcmd = SQLcmd & ",tb1.HCD as tb1_HCD"
        SQLcmd = SQLcmd & ",tb1.DIV as tb1_DIV"
        SQLcmd = SQLcmd & ",tb1.CHKKEY as tb1_CHKKEY"
        SQLcmd = SQLcmd & ",tb1.J0001 as tb1_J0001"
        SQLcmd = SQLcmd & ",tb1.J0002 as tb1_J0002"
        SQLcmd = SQLcmd & ",tb1.J0003 as tb1_J0003"
        SQLcmd = SQLcmd & ",tb1.J0004 as tb1_J0004"
        SQLcmd = SQLcmd & ",tb1.J0010 as tb1_J0010"
        SQLcmd = SQLcmd & ",tb1.J0011 as tb1_J0011"
        SQLcmd = SQLcmd & ",tb1.J0014 as tb1_J0014"
        SQLcmd = SQLcmd & ",tb1.J0017 as tb1_J0017"
        SQLcmd = SQLcmd & " from JISY08F111 as tb1"

        ' The gikbn1 switch works as in J06002更23. Rows also need a non-empty J0010, HCD 1–299 and
        ' DIV 1–18. A row is kept when its own J0011 is nonzero or the J0011 of its partner row at
        ' DIV+18 is nonzero. For example, DIV 4 with J0011 = 0 is still copied when DIV 22 holds
        ' 500.
        SQLcmd = SQLcmd & " " &
            " where tb1.NENDO =  '" & FiscalYear & "' " &
             " and  tb1.TCD =  " & PrefectureNumber.ToString & " " &
             " and  ((tb1.HCD =  " & InsurerNumber.ToString & " " & " and   " & gikbn1.ToString & " = 0) " &
             "or ( (select SEL from 保険者マスタ where " & " TCD = tb1.TCD " & " and " & " HCD = tb1.HCD) " & " = 1 " & " and   " & gikbn1.ToString & "= 1)) " &
             " and  tb1.J0010<>'' " &
             " and  tb1.HCD between 001 and 299 " &
             " and  tb1.DIV between 01 and 18 " &
             " and  (tb1.J0011<>0 " &
             " or  ( (select J0011 from JISY08F111 where " & " NENDO = tb1.NENDO " & " and  TCD = tb1.TCD " & " and  HCD = tb1.HCD " & " and  DIV = tb1.DIV+18) <>0)) "

        Try

            dataReader = _database.ExecuteSql2(SQLcmd)
            If (dataReader.HasRows) Then
                Do While dataReader.Read
                    Dim SQL1 As String
                    ' Each selected row becomes exactly one JISY07WK insert; nothing is aggregated
                    ' here except the partner-row figure added to J0041.
                    SQL1 = "insert into JISY07WK("
                    SQL1 = SQL1 & "  NENDO"
                    SQL1 = SQL1 & " ,TUKI"
                    SQL1 = SQL1 & " ,TCD"
                    SQL1 = SQL1 & " ,HCD"
                    SQL1 = SQL1 & " ,DIV"
                    SQL1 = SQL1 & " ,CHKKEY"
                    SQL1 = SQL1 & " ,J0001"
                    SQL1 = SQL1 & " ,J0002"
                    SQL1 = SQL1 & " ,J0003"
                    SQL1 = SQL1 & " ,J0004"
                    SQL1 = SQL1 & " ,J0040"
                    SQL1 = SQL1 & " ,J0041"
                    SQL1 = SQL1 & " ,J0042"
                    SQL1 = SQL1 & " ,J0044"
                    SQL1 = SQL1 & " ,J0045"
                    SQL1 = SQL1 & ")"
                    SQL1 = SQL1 & " values("
                    SQL1 = SQL1 & " '" + SqlLiteral(dataReader("tb1_NENDO")) + "'"
                    ' A null TUKI is written as SQL null instead of a quoted empty string.
                    SQL1 = SQL1 & "," & If(IsDBNull(dataReader("tb1_TUKI")), "null", "'" & SqlLiteral(dataReader("tb1_TUKI")) & "'")
                    ' TCD, HCD and DIV go in unquoted as numbers.
                    SQL1 = SQL1 & "," & dataReader("tb1_TCD").ToString
                    SQL1 = SQL1 & "," & dataReader("tb1_HCD").ToString
                    SQL1 = SQL1 & "," & dataReader("tb1_DIV").ToString
                    SQL1 = SQL1 & ",'" + SqlLiteral(dataReader("tb1_CHKKEY")) + "'"

                    SQL1 = SQL1 & ",'" + SqlLiteral(dataReader("tb1_J0001")) + "'"
                    SQL1 = SQL1 & ",'" + SqlLiteral(dataReader("tb1_J0002")) + "'"
                    SQL1 = SQL1 & ",'" + SqlLiteral(dataReader("tb1_J0003")) + "'"
                    SQL1 = SQL1 & ",'" + SqlLiteral(dataReader("tb1_J0004")) + "'"

                    ' JISY08F111's J0010 lands in JISY07WK's J0040, which J06002更23 later writes
                    ' to J2040NN.
                    SQL1 = SQL1 & ",'" + SqlLiteral(dataReader("tb1_J0010")) + "'"

                    ' J0041 is this row's J0011 minus J0014, plus the same difference from the
                    ' partner row found through Refer2. Because + binds tighter than &, the
                    ' partner key is computed as DIV+18; DIV 5 produces "DIV = 23". For example,
                    ' J0011 1000, J0014 200 and a partner difference of 300 give 1100.
                    SQL1 = SQL1 & "," & (dataReader("tb1_J0011") - dataReader("tb1_J0014") + Refer2("JISY08F111", "J0011-J0014", "NENDO" & " = " & "'" & SqlLiteral(dataReader("tb1_NENDO")) & "'" & " And " & "TCD" & " = " & dataReader("tb1_TCD") & " And " & "HCD" & " = " & dataReader("tb1_HCD") & " And " & "DIV" & " = " & dataReader("tb1_DIV") + 18, "")).ToString

                    '自己負担金
                    SQL1 = SQL1 & ",0"
                    ' J0017 becomes J0044, the multiplier J06002更23 applies to J0041.
                    SQL1 = SQL1 & "," & dataReader("tb1_J0017").ToString
                    ' J0045 is stored as 0. J06002更23 computes J2045 from J0041 and J0044 instead
                    ' of reading this column.
                    SQL1 = SQL1 & ",0"
                    SQL1 = SQL1 & ");"

                    ' The insert runs while the select reader is still open on the same database
                    ' object.
                    _database.ExecuteSql(SQL1)

                Loop
            End If
            J06002更31 = True

        Catch ex As Exception
            Throw New Exception("J06002更31" & " " & ex.Message, ex)
        Finally
            If dataReader IsNot Nothing Then
                dataReader.Dispose()
            End If
        End Try

    End Function

    '文字列値のシングルクォートを二重化する
    Private Shared Function SqlLiteral(value As Object) As Object
        ' Only strings are altered: each single quote is doubled, so a'b becomes a''b and stays
        ' one SQL literal. Other values, DBNull included, are returned as they are.
        If TypeOf value Is String Then
            Return DirectCast(value, String).Replace("'", "''")
        End If
        Return value
    End Function

End Class
