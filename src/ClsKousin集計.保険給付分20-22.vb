' Splits monthly records from 保険給付 into rows of 分解ファイル, with one method for each column group:
' T20x, T21x and T22x. Each method selects the rows for the given month range, the current
' PrefectureNumber and InsurerNumber, and the given DIV. It then inserts one 分解ファイル row per source
' row, tagged with a fixed 内訳CD (20, 21 or 22) and 事業NO (5, 6 or 7). The label and 事業CD come from
' 地単事業設定 using that same 事業NO, so the two must be kept in step. All three methods share _database,
' Refer and Refer2 from the rest of the class, and each either returns True or throws.
Imports System.Data.Odbc
Partial Public Class ClsKousin集計
    ''' <summary>
    ''' Copies the T201–T206 columns into 分解ファイル as breakdown 20 with business number 5. gS_TUKI and
    ''' gE_TUKI bound the TUKI range, gDIV filters the source and is stored as 被保CD, and a non-empty
    ''' g内訳NM replaces the looked-up label.
    ''' </summary>
    Public Function 保険給付分20(ByVal gS_TUKI As String, gE_TUKI As String, ByVal gDIV As Integer, ByVal g内訳NM As String) As Boolean
        Dim dr As OdbcDataReader = Nothing
        保険給付分20 = False

        ' Columns are aliased with a tb1_ prefix because the row loop reads them by these alias
        ' names, so renaming one here means renaming its dr(...) lookup too.
        Dim sql As String = "select "
        sql = sql & " tb1.NENDO as tb1_NENDO"
        sql = sql & ",tb1.TUKI as tb1_TUKI"
        sql = sql & ",tb1.TCD as tb1_TCD"
        sql = sql & ",tb1.HCD as tb1_HCD"
        sql = sql & ",tb1.T201 as tb1_T201"
        sql = sql & ",tb1.T202 as tb1_T202"
        sql = sql & ",tb1.T203 as tb1_T203"
        sql = sql & ",tb1.T204 as tb1_T204"
        sql = sql & ",tb1.T205 as tb1_T205"
        sql = sql & ",tb1.T206 as tb1_T206"

        sql = sql & " from 保険給付 as tb1"
        ' The month bounds are quoted with embedded apostrophes doubled, so TUKI is compared as
        ' text, and between includes both ends. PrefectureNumber and InsurerNumber are class state
        ' and must be set before this call.
        sql = sql & "  where tb1.TUKI between '" & Replace(gS_TUKI, "'", "''") & "' and '" & Replace(gE_TUKI, "'", "''") & "' and tb1.TCD = " & PrefectureNumber.ToString & " and tb1.HCD = " & InsurerNumber.ToString & " and tb1.DIV = " & gDIV & ";"
        Try
            'SQL文の実行
            dr = _database.ExecuteSql2(sql, -1)
            'データが存在しているかを確認
            If dr.HasRows = True Then
                'レコードの取り出し
                While dr.Read
                    Dim s As String

                    Dim iNO As Decimal
                    ' iNO selects the 地単事業設定 row for both the label and 事業CD lookups, so it must
                    ' match the literal 事業NO written below.
                    iNO = 5

                    s = "insert into 分解ファイル("
                    s += "  NENDO"
                    s += " ,TUKI"
                    s += " ,TUKI_S"
                    s += " ,TCD"
                    s += " ,HCD"
                    s += " ,帳票CD"
                    s += " ,被保CD"
                    s += " ,内訳CD"
                    s += " ,内訳NM"
                    s += " ,事業NO"
                    s += " ,事業CD"
                    s += " ,件数"
                    s += " ,日数"
                    s += " ,費用額"
                    s += " ,保険者負担"
                    s += " ,一部負担"
                    s += " ,他法負担"
                    s += ")"
                    s += " values("
                    s += " '" & dr("tb1_NENDO") & "'"              '年度
                    s += ",'" & dr("tb1_TUKI") & "'"               '対象
                    ' TUKI_S is TUKI moved back three months by DateAdd, which needs TUKI to
                    ' convert to a date. April becomes January of the same year, and February
                    ' becomes November of the year before. The text form of the resulting Date
                    ' follows the current culture.
                    s = s & ",'" & DateAdd("m", -3, dr("tb1_TUKI")) & "'"   '対象月
                    s = s & "," & dr("tb1_TCD")      '都道府県
                    s = s & "," & dr("tb1_HCD")     '保険者
                    ' 帳票CD is fixed at 1 and 内訳CD at 20 for every row this method writes. The
                    ' sibling methods differ only in 内訳CD, 事業NO and source columns.
                    s = s & "," & 1                '帳票CD
                    s = s & "," & gDIV             '被保CD
                    s = s & "," & 20               '内訳CD
                    ' When g内訳NM is empty, the label is the fixed prefix plus 事業名 from 地単事業設定 for
                    ' this row's NENDO, TCD and HCD with NO = 5. Apostrophes in the final label
                    ' are doubled before it is quoted.
                    s = s & ",'" & Replace(If(g内訳NM <> "", g内訳NM, "入院時食事療養費分　－　" & Refer("地単事業設定", "事業名", "NO = " & iNO & " And NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")), "'", "''") & "'"    '内訳NM
                    s = s & "," & 5                '事業NO
                    ' 事業CD is inserted unquoted, so whatever Refer2 returns for the same condition
                    ' goes straight into the SQL text.
                    s = s & "," & Refer2("地単事業設定", "CD", "NO = " & iNO & " And NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")  '事業CD
                    ' The six amounts are written unquoted in the order 件数, 日数, 費用額, 保険者負担, 一部負担
                    ' and 他法負担, so T201 maps to 件数 and T206 to 他法負担.
                    s = s & "," & dr("tb1_T201")   '件数
                    s = s & "," & dr("tb1_T202")   '日数
                    s = s & "," & dr("tb1_T203")   '費用額
                    s = s & "," & dr("tb1_T204")   '保険者負担
                    s = s & "," & dr("tb1_T205")   '一部負担
                    s = s & "," & dr("tb1_T206")   '他法負担
                    s += ");"
                    ' Each insert runs while the reader is still open, one statement per source
                    ' row. With no matching rows nothing is inserted, and the method still returns
                    ' True.
                    _database.ExecuteSql(s, -1)
                End While
            End If
            保険給付分20 = True
            ' Exit Function leaves with True, and the Finally block still disposes the reader.
            Exit Function
        Catch ex As Exception
            ' Failures are rethrown with the method name prefixed and the original kept as the
            ' inner exception, so callers see either True or an exception, never False.
            Throw New Exception("保険給付分20 " & ex.Message, ex)
        Finally
            ' dr stays Nothing if ExecuteSql2 throws, which is why it is checked before Dispose.
            If dr IsNot Nothing Then dr.Dispose()
        End Try
    End Function
    ''' <summary>
    ''' Same flow as 保険給付分20, but reads T211–T216 and writes 内訳CD 21 with 事業NO 6.
    ''' </summary>
    Public Function 保険給付分21(ByVal gS_TUKI As String, gE_TUKI As String, ByVal gDIV As Integer, ByVal g内訳NM As String) As Boolean
        Dim dr As OdbcDataReader = Nothing
        保険給付分21 = False
        Dim sql As String = "select "
        sql = sql & " tb1.NENDO as tb1_NENDO"
        sql = sql & ",tb1.TUKI as tb1_TUKI"
        sql = sql & ",tb1.TCD as tb1_TCD"
        sql = sql & ",tb1.HCD as tb1_HCD"
        sql = sql & ",tb1.T211 as tb1_T211"
        sql = sql & ",tb1.T212 as tb1_T212"
        sql = sql & ",tb1.T213 as tb1_T213"
        sql = sql & ",tb1.T214 as tb1_T214"
        sql = sql & ",tb1.T215 as tb1_T215"
        sql = sql & ",tb1.T216 as tb1_T216"
        sql = sql & " from 保険給付 as tb1"
        sql = sql & "  where tb1.TUKI between '" & Replace(gS_TUKI, "'", "''") & "' and '" & Replace(gE_TUKI, "'", "''") & "' and tb1.TCD = " & PrefectureNumber.ToString & " and tb1.HCD = " & InsurerNumber.ToString & " and tb1.DIV = " & gDIV & ";"
        Try
            'SQL文の実行
            dr = _database.ExecuteSql2(sql, -1)
            'データが存在しているかを確認
            If dr.HasRows = True Then
                'レコードの取り出し
                While dr.Read
                    Dim s As String

                    Dim iNO As Decimal
                    ' NO = 6 in 地単事業設定 supplies both the label and 事業CD for breakdown 21.
                    iNO = 6

                    s = "insert into 分解ファイル("
                    s += "  NENDO"
                    s += " ,TUKI"
                    s += " ,TUKI_S"
                    s += " ,TCD"
                    s += " ,HCD"
                    s += " ,帳票CD"
                    s += " ,被保CD"
                    s += " ,内訳CD"
                    s += " ,内訳NM"
                    s += " ,事業NO"
                    s += " ,事業CD"
                    s += " ,件数"
                    s += " ,日数"
                    s += " ,費用額"
                    s += " ,保険者負担"
                    s += " ,一部負担"
                    s += " ,他法負担"
                    s += ")"
                    s += " values("
                    s += " '" & dr("tb1_NENDO") & "'"              '年度
                    s += ",'" & dr("tb1_TUKI") & "'"               '対象
                    s = s & ",'" & DateAdd("m", -3, dr("tb1_TUKI")) & "'"   '対象月
                    s = s & "," & dr("tb1_TCD")      '都道府県
                    s = s & "," & dr("tb1_HCD")     '保険者
                    s = s & "," & 1                '帳票CD
                    s = s & "," & gDIV             '被保CD
                    ' The label prefix is the same as in breakdown 20, so the two labels differ
                    ' only through the 事業名 found with iNO.
                    s = s & "," & 21               '内訳CD
                    s = s & ",'" & Replace(If(g内訳NM <> "", g内訳NM, "入院時食事療養費分　－　" & Refer("地単事業設定", "事業名", "NO = " & iNO & " And NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")), "'", "''") & "'"    '内訳NM
                    s = s & "," & 6                '事業NO
                    s = s & "," & Refer2("地単事業設定", "CD", "NO = " & iNO & " And NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")  '事業CD
                    s = s & "," & dr("tb1_T211")   '件数
                    s = s & "," & dr("tb1_T212")   '日数
                    s = s & "," & dr("tb1_T213")   '費用額
                    s = s & "," & dr("tb1_T214")   '保険者負担
                    s = s & "," & dr("tb1_T215")   '一部負担
                    ' T216 maps to 他法負担, just as T206 does in breakdown 20.
                    s = s & "," & dr("tb1_T216")   '他法負担
                    s += ");"
                    _database.ExecuteSql(s, -1)
                End While
            End If
            保険給付分21 = True
            Exit Function
        Catch ex As Exception
            Throw New Exception("保険給付分21 " & ex.Message, ex)
        Finally
            If dr IsNot Nothing Then dr.Dispose()
        End Try
    End Function
    ''' <summary>
    ''' Same flow again for T221–T226, writing 内訳CD 22 with 事業NO 7.
    ''' </summary>
    Public Function 保険給付分22(ByVal gS_TUKI As String, gE_TUKI As String, ByVal gDIV As Integer, ByVal g内訳NM As String) As Boolean
        Dim dr As OdbcDataReader = Nothing
        保険給付分22 = False
        Dim sql As String = "select "
        sql = sql & " tb1.NENDO as tb1_NENDO"
        sql = sql & ",tb1.TUKI as tb1_TUKI"
        sql = sql & ",tb1.TCD as tb1_TCD"
        sql = sql & ",tb1.HCD as tb1_HCD"
        sql = sql & ",tb1.T221 as tb1_T221"
        sql = sql & ",tb1.T222 as tb1_T222"
        sql = sql & ",tb1.T223 as tb1_T223"
        sql = sql & ",tb1.T224 as tb1_T224"
        sql = sql & ",tb1.T225 as tb1_T225"
        sql = sql & ",tb1.T226 as tb1_T226"

        sql = sql & " from 保険給付 as tb1"
        sql = sql & "  where tb1.TUKI between '" & Replace(gS_TUKI, "'", "''") & "' and '" & Replace(gE_TUKI, "'", "''") & "' and tb1.TCD = " & PrefectureNumber.ToString & " and tb1.HCD = " & InsurerNumber.ToString & " and tb1.DIV = " & gDIV & ";"
        Try
            'SQL文の実行
            dr = _database.ExecuteSql2(sql, -1)
            'データが存在しているかを確認
            If dr.HasRows = True Then
                'レコードの取り出し
                While dr.Read
                    Dim s As String

                    Dim iNO As Decimal
                    ' NO = 7 must match the literal 7 written to 事業NO below.
                    iNO = 7

                    s = "insert into 分解ファイル("
                    s += "  NENDO"
                    s += " ,TUKI"
                    s += " ,TUKI_S"
                    s += " ,TCD"
                    s += " ,HCD"
                    s += " ,帳票CD"
                    s += " ,被保CD"
                    s += " ,内訳CD"
                    s += " ,内訳NM"
                    s += " ,事業NO"
                    s += " ,事業CD"
                    s += " ,件数"
                    s += " ,日数"
                    s += " ,費用額"
                    s += " ,保険者負担"
                    s += " ,一部負担"
                    s += " ,他法負担"
                    s += ")"
                    s += " values("
                    s += " '" & dr("tb1_NENDO") & "'"              '年度
                    s += ",'" & dr("tb1_TUKI") & "'"               '対象
                    s = s & ",'" & DateAdd("m", -3, dr("tb1_TUKI")) & "'"   '対象月
                    s = s & "," & dr("tb1_TCD")      '都道府県
                    s = s & "," & dr("tb1_HCD")     '保険者
                    s = s & "," & 1                '帳票CD
                    s = s & "," & gDIV             '被保CD
                    ' 内訳CD 22 and 事業NO 7 set these rows apart from those written by the other two
                    ' methods over the same month range.
                    s = s & "," & 22               '内訳CD
                    s = s & ",'" & Replace(If(g内訳NM <> "", g内訳NM, "入院時食事療養費分　－　" & Refer("地単事業設定", "事業名", "NO = " & iNO & " And NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")), "'", "''") & "'"    '内訳NM
                    s = s & "," & 7                '事業NO
                    s = s & "," & Refer2("地単事業設定", "CD", "NO = " & iNO & " And NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")  '事業CD
                    s = s & "," & dr("tb1_T221")   '件数
                    s = s & "," & dr("tb1_T222")   '日数
                    s = s & "," & dr("tb1_T223")   '費用額
                    s = s & "," & dr("tb1_T224")   '保険者負担
                    s = s & "," & dr("tb1_T225")   '一部負担
                    s = s & "," & dr("tb1_T226")   '他法負担
                    s += ");"
                    _database.ExecuteSql(s, -1)
                End While
            End If
            保険給付分22 = True
            Exit Function
        Catch ex As Exception
            ' The prefix names this method, so a caller can tell which of the three breakdowns
            ' failed.
            Throw New Exception("保険給付分22 " & ex.Message, ex)
        Finally
            If dr IsNot Nothing Then dr.Dispose()
        End Try
    End Function
End Class
