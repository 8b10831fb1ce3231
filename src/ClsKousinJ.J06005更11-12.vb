' Two batch steps of ClsKousinJ, each of which reads a scoped set of rows through
' _database.ExecuteSql2 and then sends one SQL statement per row through _database.ExecuteSql.
' J06005更11 empties the work table JISY07WK and refills it from JISY08F11A. For each row it copies
' key and status columns and derives a combined rate from that row and its companion row, whose
' DIV is 30 higher. J06005更12 sets a fixed block of columns on every matching JISY07001A row to
' empty strings or zeros, addressing each row by PKSEQ. Both methods narrow their selection with
' the same condition, built from FiscalYear, PrefectureNumber, InsurerNumber and the gikbn1
' argument, so they act on the same fiscal year, prefecture and insurer set. Each returns True
' once its loop has finished; a failure inside its Try is rethrown with the method name in front,
' and the reader is disposed either way.
Option Strict Off
Option Explicit On

Imports System.Data.Odbc
Partial Public Class ClsKousinJ


    '================================================================================
    '処理名　：「受診資格者ﾃﾞｰﾀ更新」４−１．生成フラグ更新  T38←40
    '
    '修正履歴：2019/03/15
    '================================================================================
    Public Function J06005更11(gikbn1 As Integer) As Boolean

        ' Starts as Nothing so that the Finally block can tell whether ExecuteSql2 ever returned a
        ' reader before an error occurred.
        Dim Rs As OdbcDataReader = Nothing

        Dim strSQL As String
        Dim strSQL2 As String

        ' Becomes True only after every selected row has been inserted into the work table.
        Dim result As Boolean = False

        ' Empties the whole work table before anything is selected, so each call rebuilds JISY07WK
        ' from scratch. If a later step fails, the table keeps only the rows inserted up to that
        ' point. This statement runs before the Try, so an error here reaches the caller without
        ' the method-name prefix.
        _database.ExecuteSql("Delete From JISY07WK")

        ' Each column is aliased with a tb1_ prefix, and the insert loop reads values back by
        ' these aliases. Renaming an alias therefore means changing the matching Rs(...) lookup as
        ' well.
        strSQL = "select "
        strSQL = strSQL & " tb1.NENDO as tb1_NENDO"        '年度
        strSQL = strSQL & ",tb1.TUKI as tb1_TUKI"            '出力順
        strSQL = strSQL & ",tb1.TCD as tb1_TCD"            '当初賦課者
        strSQL = strSQL & ",tb1.HCD as tb1_HCD"            '保険者
        strSQL = strSQL & ",tb1.DIV as tb1_DIV"              '取得区分
        strSQL = strSQL & ",tb1.CHKKEY as tb1_CHKKEY"      'チェックキー
        strSQL = strSQL & ",tb1.J0001 as tb1_J0001"        '経過措置非該当区分
        strSQL = strSQL & ",tb1.J0002 as tb1_J0002"        '減免区分
        strSQL = strSQL & ",tb1.J0003 as tb1_J0003"        '国保納付率適用区分
        strSQL = strSQL & ",tb1.J0004 as tb1_J0004"        '家族との併用区分
        strSQL = strSQL & ",tb1.J0010 as tb1_J0010"        '老人対象者区分
        strSQL = strSQL & ",tb1.J0011 as tb1_J0011"        '保険給付率（本則）
        strSQL = strSQL & ",tb1.J0014 as tb1_J0014"        '保険給付率（本則）R2減免
        strSQL = strSQL & ",tb1.J0017 as tb1_J0017"        '一部負担金減免額
        strSQL = strSQL & " from JISY08F11A as tb1"
        strSQL2 = ""

        ' FiscalYear is compared as a quoted string literal, while the prefecture number is
        ' compared with TCD as an unquoted number.
        strSQL2 = strSQL2 & " " & " where tb1.NENDO =  '" & FiscalYear & "'"
        strSQL2 = strSQL2 & " " & " and " & " tb1.TCD =  " & PrefectureNumber.ToString()
        ' gikbn1 is written into the SQL as a literal, so the database sees either "0 = 0" or "1 =
        ' 0" and picks one branch. With gikbn1 = 0, only rows whose HCD equals InsurerNumber
        ' match. With gikbn1 = 1, rows of every insurer match whose 保険者マスタ row for the same TCD
        ' and HCD has SEL = 1. Any other value matches neither branch and selects nothing.
        strSQL2 = strSQL2 & " " & " and " & " ((tb1.HCD =  " & InsurerNumber.ToString() & "  and  "
        strSQL2 = strSQL2 & " " & gikbn1.ToString & " = 0" & ") or "
        strSQL2 = strSQL2 & "( " & "(select SEL from 保険者マスタ where " & " TCD = tb1.TCD "
        strSQL2 = strSQL2 & " and " & " HCD = tb1.HCD" & ")" & "  = 1  and  "
        strSQL2 = strSQL2 & " " & gikbn1.ToString & "= 1))"

        ' Rows with an empty J0010 are skipped; the value that passes this test is what gets
        ' copied into J0040 below.
        strSQL2 = strSQL2 & " " & " and " & " tb1.J0010<>''"
        ' The literals 001 and 01 are read as numbers, so the ranges are HCD 1 to 299 and DIV 1 to
        ' 30. Because DIV stays within 1 to 30, the companion rows at DIV+30 (31 to 60) are never
        ' selected in their own right.
        strSQL2 = strSQL2 & " " & " and " & " tb1.HCD between 001 and 299"
        strSQL2 = strSQL2 & " " & " and " & " tb1.DIV between 01 and 30"

        ' A row qualifies when its own J0011 is nonzero, or when its companion row (same NENDO,
        ' TCD and HCD, with DIV+30) has a nonzero J0011. For example, a DIV 5 row with J0011 = 0
        ' is kept if the DIV 35 row has J0011 = 70. If there is no companion row, the subquery
        ' yields NULL, the comparison is not true, and the row needs its own nonzero J0011.
        strSQL2 = strSQL2 & " " & " and " & " (tb1.J0011<>0"

        strSQL2 = strSQL2 & " " & " or " & " ( (select J0011 from JISY08F11A"
        strSQL2 = strSQL2 & " where " & " NENDO = tb1.NENDO "
        strSQL2 = strSQL2 & " and " & " TCD = tb1.TCD "
        strSQL2 = strSQL2 & " and " & " HCD = tb1.HCD "
        strSQL2 = strSQL2 & " and " & " DIV = tb1.DIV+30)"
        strSQL2 = strSQL2 & " <>0)) "
        strSQL = strSQL & strSQL2

        Try

            ' The returned OdbcDataReader is read forward once by the loop below and closed in the
            ' Finally block.
            Rs = _database.ExecuteSql2(strSQL)

            ' When no rows match, nothing is inserted and the method still returns True, which
            ' leaves the work table empty.
            If Rs.HasRows() Then
                While Rs.Read()
                    ' A separate INSERT is built and run for each row. The column list below must
                    ' stay in the same order as the values appended after "values(".
                    strSQL = "insert into JISY07WK("
                    strSQL = strSQL & "  NENDO"                        '年度
                    strSQL = strSQL & " ,TUKI"                            '出力順
                    strSQL = strSQL & " ,TCD"                      '当初賦課者
                    strSQL = strSQL & " ,HCD"                      '保険者
                    strSQL = strSQL & " ,DIV"                        '取得区分
                    strSQL = strSQL & " ,CHKKEY"                        'チェックキー
                    strSQL = strSQL & " ,J0001"                               '経過措置非該当区分
                    strSQL = strSQL & " ,J0002"                               '減免区分
                    strSQL = strSQL & " ,J0003"                               '国保納付率適用区分
                    strSQL = strSQL & " ,J0004"                               '家族合併制度区分
                    strSQL = strSQL & " ,J0040"                               '保険給付率適用区分
                    strSQL = strSQL & " ,J0041"                               '保険給付率（当初）
                    strSQL = strSQL & " ,J0042"                               '保険給付率（本則）
                    strSQL = strSQL & " ,J0044"                               '一部負担金減免額（当初）
                    strSQL = strSQL & " ,J0045"                               '一部負担金減免額（本則）

                    strSQL = strSQL & ")"
                    strSQL = strSQL & " values("

                    ' NENDO is written as a quoted string. TUKI becomes the SQL keyword null when
                    ' the reader holds DBNull, and otherwise a quoted string.
                    strSQL = strSQL + (" '" + Rs("tb1_NENDO") + "'")  '年度
                    strSQL = strSQL & "," & IIf(IsDBNull(Rs("tb1_TUKI")), "null", "'" & Rs("tb1_TUKI") & "'")

                    ' TCD, HCD and DIV are written without quotes, as numeric literals.
                    strSQL = strSQL & "," & Rs("tb1_TCD").ToString                    '当初賦課者
                    strSQL = strSQL & "," & Rs("tb1_HCD").ToString                    '保険者
                    strSQL = strSQL & "," & Rs("tb1_DIV").ToString                    '取得区分

                    ' Single quotes in text values are doubled so the literal stays intact; for
                    ' example, O'K becomes 'O''K'.
                    strSQL = strSQL + (",'" + Rs("tb1_CHKKEY").ToString.Replace("'", "''") + "'")  'チェックキー
                    strSQL = strSQL + (",'" + Rs("tb1_J0001").ToString.Replace("'", "''") + "'")  '経過措置非該当区分
                    strSQL = strSQL + (",'" + Rs("tb1_J0002").ToString.Replace("'", "''") + "'")  '減免区分
                    strSQL = strSQL + (",'" + Rs("tb1_J0003").ToString.Replace("'", "''") + "'")  '国保納付率適用区分
                    strSQL = strSQL + (",'" + Rs("tb1_J0004").ToString.Replace("'", "''") + "'")  '家族合併制度区分

                    ' The J0010 value read from the source row is what is stored in the work
                    ' table's J0040 column.
                    strSQL = strSQL + (",'" + Rs("tb1_J0010").ToString.Replace("'", "''") + "'")  '保険給付率区分
                    ' J0041 is this row's J0011 minus its J0014, plus whatever Refer2 returns for
                    ' the expression J0011-J0014 on the companion row that matches NENDO, TCD and
                    ' HCD with DIV+30. Under late binding, + binds tighter than &, so the
                    ' condition receives the sum; a DIV of 5 produces "DIV = 35". For example,
                    ' J0011 = 80, J0014 = 10 and a Refer2 result of 20 give 90.
                    strSQL = strSQL & "," & (Rs("tb1_J0011") - Rs("tb1_J0014") + Refer2("JISY08F11A", "J0011-J0014", "NENDO = '" & Rs("tb1_NENDO") & "'" & " And " & "TCD" & " = " & Rs("tb1_TCD") & " And " & "HCD" & " = " & Rs("tb1_HCD") & " And " & "DIV" & " = " & Rs("tb1_DIV") + 30, "")).ToString  '保険給付率（当初）
                    ' J0042 and J0045 are always inserted as 0, while J0044 receives the row's
                    ' J0017 unchanged.
                    strSQL = strSQL & ",0"                '保険給付率（本則）

                    strSQL = strSQL & "," & Rs("tb1_J0017").ToString   '一部負担金減免額（当初）
                    strSQL = strSQL & ",0"                '一部負担金減免額（本則）

                    strSQL = strSQL & ");"

                    _database.ExecuteSql(strSQL)
                End While
            End If

            ' Reached only after the loop has inserted every row without an exception.
            result = True

        Catch ex As Exception
            ' The new message starts with the method name, and the original exception is kept as
            ' InnerException, so its stack and type are not lost.
            Throw New Exception("J06005更11" & " " & ex.Message, ex)
        Finally
            ' Runs on both success and failure, so the reader is released even when an INSERT
            ' throws partway through the loop.
            If Rs IsNot Nothing Then Rs.Dispose()
        End Try

        Return result

    End Function


    '================================================================================
    '処理名　：「受診資格者ﾃﾞｰﾀ更新」４−２．老人対象者区分クリア
    '
    '修正履歴：2019/03/15
    '================================================================================
    Public Function J06005更12(gikbn1 As Integer) As Boolean

        ' Starts as Nothing so that the Finally block can skip disposal when ExecuteSql2 fails
        ' before returning a reader.
        Dim Rs As OdbcDataReader = Nothing

        Dim strSQL As String
        Dim strSQL2 As String

        ' Becomes True only after every matching row has been updated.
        Dim result As Boolean = False

        ' PKSEQ is selected alongside the other columns because the UPDATE below locates each row
        ' by that value.
        strSQL = "select "
        strSQL = strSQL & " tb1.PKSEQ as tb1_PKSEQ"        'シーケンス
        strSQL = strSQL & ",tb1.NENDO as tb1_NENDO"        '年度
        strSQL = strSQL & ",tb1.TUKI as tb1_TUKI"            '出力順
        strSQL = strSQL & ",tb1.TCD as tb1_TCD"            '当初賦課者
        strSQL = strSQL & ",tb1.HCD as tb1_HCD"            '保険者
        strSQL = strSQL & ",tb1.DIV as tb1_DIV"              '取得区分
        strSQL = strSQL & ",tb1.CHKKEY as tb1_CHKKEY"      'チェックキー
        strSQL = strSQL & ",tb1.J100101 as tb1_J100101"        '医療保険開始日
        strSQL = strSQL & ",tb1.J100102 as tb1_J100102"        '医療保険開始事由
        strSQL = strSQL & ",tb1.J100103 as tb1_J100103"        '医療保険喪失日
        strSQL = strSQL & ",tb1.J100104 as tb1_J100104"        '医療保険喪失事由
        strSQL = strSQL & ",tb1.J100105 as tb1_J100105"        '後期高齢者被保険者番号
        strSQL = strSQL & ",tb1.J100106 as tb1_J100106"        '資格取得日
        strSQL = strSQL & ",tb1.J100107 as tb1_J100107"        '資格取得事由
        strSQL = strSQL & ",tb1.J100108 as tb1_J100108"        '資格喪失日
        strSQL = strSQL & ",tb1.J100109 as tb1_J100109"        '資格喪失事由
        strSQL = strSQL & ",tb1.J100110 as tb1_J100110"        '老人対象者区分
        strSQL = strSQL & ",tb1.J100111 as tb1_J100111"        '老人対象者事由
        strSQL = strSQL & ",tb1.J100112 as tb1_J100112"        '老人対象者区分日
        strSQL = strSQL & ",tb1.J100113 as tb1_J100113"        '老人対象者要因日
        strSQL = strSQL & ",tb1.J100114 as tb1_J100114"        '老人対象者要因区分日付
        strSQL = strSQL & ",tb1.J100115 as tb1_J100115"        '老人対象者要因基準日
        strSQL = strSQL & ",tb1.J100201 as tb1_J100201"        '国保加入日
        strSQL = strSQL & ",tb1.J100202 as tb1_J100202"        '国保加入事由
        strSQL = strSQL & ",tb1.J100203 as tb1_J100203"        '国保喪失日
        strSQL = strSQL & ",tb1.J100204 as tb1_J100204"        '国保喪失事由
        strSQL = strSQL & ",tb1.J100205 as tb1_J100205"        '国保資格日
        strSQL = strSQL & ",tb1.J100206 as tb1_J100206"        '国保資格事由
        strSQL = strSQL & ",tb1.J100207 as tb1_J100207"        '国保資格喪失日
        strSQL = strSQL & ",tb1.J100208 as tb1_J100208"        '国保資格喪失事由
        strSQL = strSQL & ",tb1.J100209 as tb1_J100209"        '老人対象者区分
        strSQL = strSQL & ",tb1.J100210 as tb1_J100210"        '老人対象者事由
        strSQL = strSQL & ",tb1.J100211 as tb1_J100211"        '老人対象者区分日
        strSQL = strSQL & ",tb1.J100212 as tb1_J100212"        '老人対象者要区分認定日
        strSQL = strSQL & ",tb1.J100213 as tb1_J100213"        '老人対象者要区分認定ビットマップ
        strSQL = strSQL & ",tb1.J100214 as tb1_J100214"        '老人対象者日付該当
        strSQL = strSQL & ",tb1.J100215 as tb1_J100215"        '老人対象者要区分認定基準日
        strSQL = strSQL & ",tb1.J100301 as tb1_J100301"        '社保加入日
        strSQL = strSQL & ",tb1.J100302 as tb1_J100302"        '社保加入事由
        strSQL = strSQL & ",tb1.J100303 as tb1_J100303"        '社保喪失日
        strSQL = strSQL & ",tb1.J100304 as tb1_J100304"        '社保喪失事由
        strSQL = strSQL & ",tb1.J100305 as tb1_J100305"        '社保資格取得日
        strSQL = strSQL & ",tb1.J100306 as tb1_J100306"        '社保資格取得事由
        strSQL = strSQL & ",tb1.J100307 as tb1_J100307"        '社保資格喪失日
        strSQL = strSQL & ",tb1.J100308 as tb1_J100308"        '社保資格喪失事由
        strSQL = strSQL & ",tb1.J100309 as tb1_J100309"        '老人対象者区分
        strSQL = strSQL & ",tb1.J100310 as tb1_J100310"        '老人対象者事由
        strSQL = strSQL & ",tb1.J100311 as tb1_J100311"        '老人対象者区分日
        strSQL = strSQL & ",tb1.J100312 as tb1_J100312"        '老人対象者要区分認定日
        strSQL = strSQL & ",tb1.J100313 as tb1_J100313"        '老人対象者要区分認定ビットマップ
        strSQL = strSQL & ",tb1.J100314 as tb1_J100314"        '老人対象者要区分認定基準当否
        strSQL = strSQL & ",tb1.J100315 as tb1_J100315"        '老人対象者日付要区分認定基準当否
        strSQL = strSQL & ",tb1.J100401 as tb1_J100401"        '生保開始日
        strSQL = strSQL & ",tb1.J100402 as tb1_J100402"        '生保開始事由
        strSQL = strSQL & ",tb1.J100403 as tb1_J100403"        '生保停止日
        strSQL = strSQL & ",tb1.J100404 as tb1_J100404"        '生保終了日
        strSQL = strSQL & ",tb1.J100405 as tb1_J100405"        '生保資格日
        strSQL = strSQL & ",tb1.J100406 as tb1_J100406"        '生保資格事由
        strSQL = strSQL & ",tb1.J100407 as tb1_J100407"        '生保資格喪失日
        strSQL = strSQL & ",tb1.J100408 as tb1_J100408"        '生保資格喪失事由
        strSQL = strSQL & ",tb1.J100409 as tb1_J100409"        '老人対象者区分
        strSQL = strSQL & ",tb1.J100410 as tb1_J100410"        '老人対象者事由
        strSQL = strSQL & ",tb1.J100411 as tb1_J100411"        '老人対象者区分日
        strSQL = strSQL & ",tb1.J100412 as tb1_J100412"        '老人対象者要区分認定日
        strSQL = strSQL & ",tb1.J100413 as tb1_J100413"        '老人対象者要区分認定ビットマップ
        strSQL = strSQL & ",tb1.J100414 as tb1_J100414"        '老人対象者日付該当
        strSQL = strSQL & ",tb1.J100415 as tb1_J100415"        '老人対象者要区分認定基準日
        strSQL = strSQL & ",tb1.J104001 as tb1_J104001"        '老人保健加入日
        strSQL = strSQL & ",tb1.J104002 as tb1_J104002"        '老人保健加入事由
        strSQL = strSQL & ",tb1.J104003 as tb1_J104003"        '老人保健喪失日
        strSQL = strSQL & ",tb1.J104004 as tb1_J104004"        '老人保健喪失事由
        strSQL = strSQL & ",tb1.J104005 as tb1_J104005"        '資格取得日
        strSQL = strSQL & ",tb1.J104006 as tb1_J104006"        '資格取得事由
        strSQL = strSQL & ",tb1.J104007 as tb1_J104007"        '資格喪失日
        strSQL = strSQL & ",tb1.J104008 as tb1_J104008"        '資格喪失事由
        strSQL = strSQL & ",tb1.J104009 as tb1_J104009"        '老人対象者区分
        strSQL = strSQL & ",tb1.J104010 as tb1_J104010"        '老人対象者事由
        strSQL = strSQL & ",tb1.J104011 as tb1_J104011"        '老人対象者区分日
        strSQL = strSQL & ",tb1.J104012 as tb1_J104012"        '老人対象者要区分認定日
        strSQL = strSQL & ",tb1.J104013 as tb1_J104013"        '老人対象者要区分認定ビットマップ
        strSQL = strSQL & ",tb1.J104014 as tb1_J104014"        '老人対象者要区分認定基準当否
        strSQL = strSQL & ",tb1.J104015 as tb1_J104015"        '老人対象者日付要区分認定基準当否
        strSQL = strSQL & ",tb1.J104101 as tb1_J104101"        '後期情報資格取得日
        strSQL = strSQL & ",tb1.J104102 as tb1_J104102"        '後期情報資格取得データ種別
        strSQL = strSQL & ",tb1.J104103 as tb1_J104103"        '後期情報資格喪失日
        strSQL = strSQL & ",tb1.J104104 as tb1_J104104"        '後期情報資格喪失データ種別
        strSQL = strSQL & ",tb1.J104105 as tb1_J104105"        '後期情報資格要件事実発生日
        strSQL = strSQL & ",tb1.J104106 as tb1_J104106"        '後期情報資格要件事実事由
        strSQL = strSQL & ",tb1.J104107 as tb1_J104107"        '後期情報所得要件事実発生日
        strSQL = strSQL & ",tb1.J104108 as tb1_J104108"        '後期情報所得要件事実異動事由
        strSQL = strSQL & ",tb1.J104109 as tb1_J104109"        '後期情報住所地特例要件事実発生日
        strSQL = strSQL & ",tb1.J104110 as tb1_J104110"        '後期情報住所地特例要件事実異動事由
        strSQL = strSQL & ",tb1.J104111 as tb1_J104111"        '後期情報町併合要件事実発生日
        strSQL = strSQL & ",tb1.J104112 as tb1_J104112"        '後期情報町併合要件事実異動事由
        strSQL = strSQL & ",tb1.J104113 as tb1_J104113"        '後期情報被保険者証記号番号
        strSQL = strSQL & ",tb1.J104114 as tb1_J104114"        '後期情報資格確認書記号番号
        strSQL = strSQL & ",tb1.J104115 as tb1_J104115"        '後期情報基準収入申請
        strSQL = strSQL & ",tb1.J104401 as tb1_J104401"        '公費負担開始日
        strSQL = strSQL & ",tb1.J104402 as tb1_J104402"        '公費負担開始事由
        strSQL = strSQL & ",tb1.J104403 as tb1_J104403"        '公費負担終了日
        strSQL = strSQL & ",tb1.J104404 as tb1_J104404"        '公費負担終了事由
        strSQL = strSQL & ",tb1.J104405 as tb1_J104405"        '公費負担資格日
        strSQL = strSQL & ",tb1.J104406 as tb1_J104406"        '公費負担資格事由
        strSQL = strSQL & ",tb1.J104407 as tb1_J104407"        '公費負担資格喪失日
        strSQL = strSQL & ",tb1.J104408 as tb1_J104408"        '公費負担資格喪失事由
        strSQL = strSQL & ",tb1.J104409 as tb1_J104409"        '老人対象者区分
        strSQL = strSQL & ",tb1.J104410 as tb1_J104410"        '老人対象者事由
        strSQL = strSQL & ",tb1.J104411 as tb1_J104411"        '老人対象者区分日
        strSQL = strSQL & ",tb1.J104412 as tb1_J104412"        '老人対象者要区分認定日
        strSQL = strSQL & ",tb1.J104413 as tb1_J104413"        '老人対象者要区分認定ビットマップ
        strSQL = strSQL & ",tb1.J104414 as tb1_J104414"        '老人対象者日付該当
        strSQL = strSQL & ",tb1.J104415 as tb1_J104415"        '老人対象者要区分認定基準日
        strSQL = strSQL & ",tb1.J104501 as tb1_J104501"        '失効者資格取得日
        strSQL = strSQL & ",tb1.J104502 as tb1_J104502"        '失効者資格取得事由
        strSQL = strSQL & ",tb1.J104503 as tb1_J104503"        '失効者資格喪失日
        strSQL = strSQL & ",tb1.J104504 as tb1_J104504"        '失効者資格喪失事由
        strSQL = strSQL & ",tb1.J104505 as tb1_J104505"        '失効者資格失効日
        strSQL = strSQL & ",tb1.J104506 as tb1_J104506"        '失効者資格失効事由
        strSQL = strSQL & ",tb1.J104507 as tb1_J104507"        '失効者事実取得日
        strSQL = strSQL & ",tb1.J104508 as tb1_J104508"        '失効者事実取得事由
        strSQL = strSQL & ",tb1.J104509 as tb1_J104509"        '失効者事実喪失日
        strSQL = strSQL & ",tb1.J104510 as tb1_J104510"        '失効者事実喪失事由
        strSQL = strSQL & ",tb1.J104511 as tb1_J104511"        '失効者事実失効日
        strSQL = strSQL & ",tb1.J104512 as tb1_J104512"        '失効者事実失効事由
        strSQL = strSQL & ",tb1.J104513 as tb1_J104513"        '失効者老人対象者区分
        strSQL = strSQL & ",tb1.J104514 as tb1_J104514"        '失効者老人対象者区分日
        strSQL = strSQL & ",tb1.J104515 as tb1_J104515"        '失効者老人対象事実区分日
        strSQL = strSQL & " from JISY07001A as tb1"
        strSQL2 = ""

        ' Uses the same year, prefecture and gikbn1 insurer condition as J06005更11, but without
        ' its HCD, DIV, J0010 or J0011 filters. Every JISY07001A row in that scope is therefore
        ' cleared, whatever its division or rate. A gikbn1 other than 0 or 1 again selects
        ' nothing.
        strSQL2 = strSQL2 & " " & " where tb1.NENDO =  '" & FiscalYear & "'"
        strSQL2 = strSQL2 & " " & " and " & " tb1.TCD =  " & PrefectureNumber.ToString()
        strSQL2 = strSQL2 & " " & " and " & " ((tb1.HCD =  " & InsurerNumber.ToString() & "  and  "
        strSQL2 = strSQL2 & " " & gikbn1.ToString & " = 0" & ") or "
        strSQL2 = strSQL2 & "( " & "(select SEL from 保険者マスタ where " & " TCD = tb1.TCD "
        strSQL2 = strSQL2 & " and " & " HCD = tb1.HCD" & ")" & "  = 1  and  "
        strSQL2 = strSQL2 & " " & gikbn1.ToString & "= 1)) "


        strSQL = strSQL & strSQL2

        Try

            ' Opens the reader over the scoped rows; the loop reads it forward once.
            Rs = _database.ExecuteSql2(strSQL)

            ' With no matching rows, nothing is updated and the method still returns True.
            If Rs.HasRows() Then
                While Rs.Read()

                    ' One UPDATE is issued per selected row. The J1001xx, J1002xx, J1003xx,
                    ' J1004xx and J1040xx groups (15 columns each, 75 in all) are set to an empty
                    ' string.
                    strSQL = "UPDATE JISY07001A SET "
                    strSQL = strSQL & " J100101 = ''"
                    strSQL = strSQL & ",J100102 = ''"
                    strSQL = strSQL & ",J100103 = ''"
                    strSQL = strSQL & ",J100104 = ''"

                    strSQL = strSQL & ",J100105 = ''"        '後期高齢者被保険者番号

                    strSQL = strSQL & ",J100106 = ''"
                    strSQL = strSQL & ",J100107 = ''"
                    strSQL = strSQL & ",J100108 = ''"
                    strSQL = strSQL & ",J100109 = ''"
                    strSQL = strSQL & ",J100110 = ''"
                    strSQL = strSQL & ",J100111 = ''"
                    strSQL = strSQL & ",J100112 = ''"
                    strSQL = strSQL & ",J100113 = ''"
                    strSQL = strSQL & ",J100114 = ''"
                    strSQL = strSQL & ",J100115 = ''"
                    strSQL = strSQL & ",J100201 = ''"
                    strSQL = strSQL & ",J100202 = ''"
                    strSQL = strSQL & ",J100203 = ''"
                    strSQL = strSQL & ",J100204 = ''"
                    strSQL = strSQL & ",J100205 = ''"
                    strSQL = strSQL & ",J100206 = ''"
                    strSQL = strSQL & ",J100207 = ''"
                    strSQL = strSQL & ",J100208 = ''"
                    strSQL = strSQL & ",J100209 = ''"
                    strSQL = strSQL & ",J100210 = ''"
                    strSQL = strSQL & ",J100211 = ''"
                    strSQL = strSQL & ",J100212 = ''"
                    strSQL = strSQL & ",J100213 = ''"
                    strSQL = strSQL & ",J100214 = ''"
                    strSQL = strSQL & ",J100215 = ''"
                    strSQL = strSQL & ",J100301 = ''"
                    strSQL = strSQL & ",J100302 = ''"
                    strSQL = strSQL & ",J100303 = ''"
                    strSQL = strSQL & ",J100304 = ''"
                    strSQL = strSQL & ",J100305 = ''"
                    strSQL = strSQL & ",J100306 = ''"
                    strSQL = strSQL & ",J100307 = ''"
                    strSQL = strSQL & ",J100308 = ''"
                    strSQL = strSQL & ",J100309 = ''"
                    strSQL = strSQL & ",J100310 = ''"
                    strSQL = strSQL & ",J100311 = ''"
                    strSQL = strSQL & ",J100312 = ''"
                    strSQL = strSQL & ",J100313 = ''"
                    strSQL = strSQL & ",J100314 = ''"
                    strSQL = strSQL & ",J100315 = ''"
                    strSQL = strSQL & ",J100401 = ''"
                    strSQL = strSQL & ",J100402 = ''"
                    strSQL = strSQL & ",J100403 = ''"
                    strSQL = strSQL & ",J100404 = ''"
                    strSQL = strSQL & ",J100405 = ''"
                    strSQL = strSQL & ",J100406 = ''"
                    strSQL = strSQL & ",J100407 = ''"
                    strSQL = strSQL & ",J100408 = ''"
                    strSQL = strSQL & ",J100409 = ''"
                    strSQL = strSQL & ",J100410 = ''"
                    strSQL = strSQL & ",J100411 = ''"
                    strSQL = strSQL & ",J100412 = ''"
                    strSQL = strSQL & ",J100413 = ''"
                    strSQL = strSQL & ",J100414 = ''"
                    strSQL = strSQL & ",J100415 = ''"
                    strSQL = strSQL & ",J104001 = ''"
                    strSQL = strSQL & ",J104002 = ''"
                    strSQL = strSQL & ",J104003 = ''"
                    strSQL = strSQL & ",J104004 = ''"
                    strSQL = strSQL & ",J104005 = ''"
                    strSQL = strSQL & ",J104006 = ''"
                    strSQL = strSQL & ",J104007 = ''"
                    strSQL = strSQL & ",J104008 = ''"
                    strSQL = strSQL & ",J104009 = ''"
                    strSQL = strSQL & ",J104010 = ''"
                    strSQL = strSQL & ",J104011 = ''"
                    strSQL = strSQL & ",J104012 = ''"
                    strSQL = strSQL & ",J104013 = ''"
                    strSQL = strSQL & ",J104014 = ''"
                    strSQL = strSQL & ",J104015 = ''"
                    ' From here, the J1041xx, J1044xx and J1045xx groups (15 columns each, 45 in
                    ' all) are set to the numeric literal 0 rather than an empty string; "& 0"
                    ' appends the digit 0 to the SQL text.
                    strSQL = strSQL & ",J104101 =  " & 0
                    strSQL = strSQL & ",J104102 =  " & 0
                    strSQL = strSQL & ",J104103 =  " & 0
                    strSQL = strSQL & ",J104104 =  " & 0
                    strSQL = strSQL & ",J104105 =  " & 0
                    strSQL = strSQL & ",J104106 =  " & 0
                    strSQL = strSQL & ",J104107 =  " & 0
                    strSQL = strSQL & ",J104108 =  " & 0
                    strSQL = strSQL & ",J104109 =  " & 0
                    strSQL = strSQL & ",J104110 =  " & 0
                    strSQL = strSQL & ",J104111 =  " & 0
                    strSQL = strSQL & ",J104112 =  " & 0
                    strSQL = strSQL & ",J104113 =  " & 0
                    strSQL = strSQL & ",J104114 =  " & 0
                    strSQL = strSQL & ",J104115 =  " & 0
                    strSQL = strSQL & ",J104401 =  " & 0
                    strSQL = strSQL & ",J104402 =  " & 0
                    strSQL = strSQL & ",J104403 =  " & 0
                    strSQL = strSQL & ",J104404 =  " & 0
                    strSQL = strSQL & ",J104405 =  " & 0
                    strSQL = strSQL & ",J104406 =  " & 0
                    strSQL = strSQL & ",J104407 =  " & 0
                    strSQL = strSQL & ",J104408 =  " & 0
                    strSQL = strSQL & ",J104409 =  " & 0
                    strSQL = strSQL & ",J104410 =  " & 0
                    strSQL = strSQL & ",J104411 =  " & 0
                    strSQL = strSQL & ",J104412 =  " & 0
                    strSQL = strSQL & ",J104413 =  " & 0
                    strSQL = strSQL & ",J104414 =  " & 0
                    strSQL = strSQL & ",J104415 =  " & 0
                    strSQL = strSQL & ",J104501 =  " & 0
                    strSQL = strSQL & ",J104502 =  " & 0
                    strSQL = strSQL & ",J104503 =  " & 0
                    strSQL = strSQL & ",J104504 =  " & 0
                    strSQL = strSQL & ",J104505 =  " & 0
                    strSQL = strSQL & ",J104506 =  " & 0
                    strSQL = strSQL & ",J104507 =  " & 0
                    strSQL = strSQL & ",J104508 =  " & 0
                    strSQL = strSQL & ",J104509 =  " & 0
                    strSQL = strSQL & ",J104510 =  " & 0
                    strSQL = strSQL & ",J104511 =  " & 0
                    strSQL = strSQL & ",J104512 =  " & 0
                    strSQL = strSQL & ",J104513 =  " & 0
                    strSQL = strSQL & ",J104514 =  " & 0
                    strSQL = strSQL & ",J104515 =  " & 0
                    ' PKSEQ is appended without quotes as a number, so each statement changes only
                    ' the rows whose PKSEQ equals the value just read.
                    strSQL = strSQL & " where PKSEQ = " & Rs("tb1_PKSEQ") & ";"

                    ' Each UPDATE runs as soon as it is built, so an error on one row leaves the
                    ' rows before it already cleared.
                    _database.ExecuteSql(strSQL)

                End While
            End If


            ' Reached only after every selected row has been updated without an exception.
            result = True

        Catch ex As Exception
            ' The new message starts with the method name, and the original error is kept as
            ' InnerException.
            Throw New Exception("J06005更12" & " " & ex.Message, ex)
        Finally
            ' Releases the reader on both success and failure, including when an UPDATE throws
            ' mid-loop.
            If Rs IsNot Nothing Then Rs.Dispose()
        End Try

        Return result

    End Function

End Class
