Option Strict Off
Option Explicit On

Imports System.Data.Odbc

Partial Public Class ClsKousinJ

    '=========================================================================================
    ' 処 理 名 : J060112更13
    '-----------------------------------------------------------------------------------------
    ' 機能　　 :　更正データ JISY07WK の内容を JISY07011 に転送する
    '-----------------------------------------------------------------------------------------
    ' 戻り値　 :  成功時 True
    '-----------------------------------------------------------------------------------------
    Public Function J060112更13(ByVal gikbn1 As Integer) As Boolean

        Dim dr As OdbcDataReader = Nothing    '該当データ
        Dim rtn As Boolean = False
        Dim sql As String

        sql = "select "
        sql = sql & " tb1.PKSEQ as tb1_PKSEQ"
        sql = sql & ",tb1.NENDO as tb1_NENDO"               '年度
        sql = sql & ",tb1.TUKI as tb1_TUKI"                 '月
        sql = sql & ",tb1.TCD as tb1_TCD"                   '都道府県区分
        sql = sql & ",tb1.HCD as tb1_HCD"                   '保険者区分
        sql = sql & ",tb1.DIV as tb1_DIV"                   '記録区分
        sql = sql & ",tb1.CHKKEY as tb1_CHKKEY"             'チェックキー
        sql = sql & ",tb1.J100101 as tb1_J100101"           ' 件数①　対象  ① 入院
        sql = sql & ",tb1.J100102 as tb1_J100102"           ' 件数①　対象  ② 入院外
        sql = sql & ",tb1.J100103 as tb1_J100103"           ' 件数①　対象  ③ 調剤
        sql = sql & ",tb1.J100104 as tb1_J100104"           ' 件数①　対象  ④ 歯科
        sql = sql & ",tb1.J100105 as tb1_J100105"           ' 件数①　対象  ⑤ 療養費
        sql = sql & ",tb1.J100106 as tb1_J100106"           ' 件数①　対象  ⑥ 老健（施設）
        sql = sql & ",tb1.J100107 as tb1_J100107"           ' 件数①　対象  ⑦ 食事
        sql = sql & ",tb1.J100108 as tb1_J100108"           ' 件数①　対象  ⑧ 訪問看護
        sql = sql & ",tb1.J100109 as tb1_J100109"           ' 件数①　対象  ⑨ 計
        sql = sql & ",tb1.J100201 as tb1_J100201"           ' 件数②　対象  ① 入院
        sql = sql & ",tb1.J100202 as tb1_J100202"           ' 件数②　対象  ② 入院外
        sql = sql & ",tb1.J100203 as tb1_J100203"           ' 件数②　対象  ③ 調剤
        sql = sql & ",tb1.J100204 as tb1_J100204"           ' 件数②　対象  ④ 歯科
        sql = sql & ",tb1.J100205 as tb1_J100205"           ' 件数②　対象  ⑤ 療養費
        sql = sql & ",tb1.J100206 as tb1_J100206"           ' 件数②　対象  ⑥ 老健（施設）
        sql = sql & ",tb1.J100207 as tb1_J100207"           ' 件数②　対象  ⑦ 食事
        sql = sql & ",tb1.J100208 as tb1_J100208"           ' 件数②　対象  ⑧ 訪問看護
        sql = sql & ",tb1.J100209 as tb1_J100209"           ' 件数②　対象  ⑨ 計
        sql = sql & ",tb1.J100301 as tb1_J100301"           ' 件数③　対象  ① 入院
        sql = sql & ",tb1.J100302 as tb1_J100302"           ' 件数③　対象  ② 入院外
        sql = sql & ",tb1.J100303 as tb1_J100303"           ' 件数③　対象  ③ 調剤
        sql = sql & ",tb1.J100304 as tb1_J100304"           ' 件数③　対象  ④ 歯科
        sql = sql & ",tb1.J100305 as tb1_J100305"           ' 件数③　対象  ⑤ 療養費
        sql = sql & ",tb1.J100306 as tb1_J100306"           ' 件数③　対象  ⑥ 老健（施設）
        sql = sql & ",tb1.J100307 as tb1_J100307"           ' 件数③　対象  ⑦ 食事
        sql = sql & ",tb1.J100308 as tb1_J100308"           ' 件数③　対象  ⑧ 訪問看護
        sql = sql & ",tb1.J100309 as tb1_J100309"           ' 件数③　対象  ⑨ 計
        sql = sql & ",tb1.J100401 as tb1_J100401"           ' 件数④　対象  ① 入院
        sql = sql & ",tb1.J100402 as tb1_J100402"           ' 件数④　対象  ② 入院外
        sql = sql & ",tb1.J100403 as tb1_J100403"           ' 件数④　対象  ③ 調剤
        sql = sql & ",tb1.J100404 as tb1_J100404"           ' 件数④　対象  ④ 歯科
        sql = sql & ",tb1.J100405 as tb1_J100405"           ' 件数④　対象  ⑤ 療養費
        sql = sql & ",tb1.J100406 as tb1_J100406"           ' 件数④　対象  ⑥ 老健（施設）
        sql = sql & ",tb1.J100407 as tb1_J100407"           ' 件数④　対象  ⑦ 食事
        sql = sql & ",tb1.J100408 as tb1_J100408"           ' 件数④　対象  ⑧ 訪問看護
        sql = sql & ",tb1.J100409 as tb1_J100409"           ' 件数④　対象  ⑨ 計
        sql = sql & ",tb1.J104001 as tb1_J104001"           ' 支給額　①　対象  ① 入院
        sql = sql & ",tb1.J104002 as tb1_J104002"           ' 支給額　①　対象  ② 入院外
        sql = sql & ",tb1.J104003 as tb1_J104003"           ' 支給額　①　対象  ③ 調剤
        sql = sql & ",tb1.J104004 as tb1_J104004"           ' 支給額　①　対象  ④ 歯科
        sql = sql & ",tb1.J104005 as tb1_J104005"           ' 支給額　①　対象  ⑤ 療養費
        sql = sql & ",tb1.J104006 as tb1_J104006"           ' 支給額　①　対象  ⑥ 老健（施設）
        sql = sql & ",tb1.J104007 as tb1_J104007"           ' 支給額　①　対象  ⑦ 食事
        sql = sql & ",tb1.J104008 as tb1_J104008"           ' 支給額　①　対象  ⑧ 訪問看護
        sql = sql & ",tb1.J104009 as tb1_J104009"           ' 支給額　①　対象  ⑨ 計
        sql = sql & ",tb1.J104101 as tb1_J104101"           ' 支給額　②　対象  ① 入院
        sql = sql & ",tb1.J104102 as tb1_J104102"           ' 支給額　②　対象  ② 入院外
        sql = sql & ",tb1.J104103 as tb1_J104103"           ' 支給額　②　対象  ③ 調剤
        sql = sql & ",tb1.J104104 as tb1_J104104"           ' 支給額　②　対象  ④ 歯科
        sql = sql & ",tb1.J104105 as tb1_J104105"           ' 支給額　②　対象  ⑤ 療養費
        sql = sql & ",tb1.J104106 as tb1_J104106"           ' 支給額　②　対象  ⑥ 老健（施設）
        sql = sql & ",tb1.J104107 as tb1_J104107"           ' 支給額　②　対象  ⑦ 食事
        sql = sql & ",tb1.J104108 as tb1_J104108"           ' 支給額　②　対象  ⑧ 訪問看護
        sql = sql & ",tb1.J104109 as tb1_J104109"           ' 支給額　②　対象  ⑨ 計
        sql = sql & ",tb1.J104401 as tb1_J104401"           ' 支給額　③　対象  ① 入院
        sql = sql & ",tb1.J104402 as tb1_J104402"           ' 支給額　③　対象  ② 入院外
        sql = sql & ",tb1.J104403 as tb1_J104403"           ' 支給額　③　対象  ③ 調剤
        sql = sql & ",tb1.J104404 as tb1_J104404"           ' 支給額　③　対象  ④ 歯科
        sql = sql & ",tb1.J104405 as tb1_J104405"           ' 支給額　③　対象  ⑤ 療養費
        sql = sql & ",tb1.J104406 as tb1_J104406"           ' 支給額　③　対象  ⑥ 老健（施設）
        sql = sql & ",tb1.J104407 as tb1_J104407"           ' 支給額　③　対象  ⑦ 食事
        sql = sql & ",tb1.J104408 as tb1_J104408"           ' 支給額　③　対象  ⑧ 訪問看護
        sql = sql & ",tb1.J104409 as tb1_J104409"           ' 支給額　③　対象  ⑨ 計
        sql = sql & ",tb1.J104501 as tb1_J104501"           ' 支給額　④　対象  ① 入院
        sql = sql & ",tb1.J104502 as tb1_J104502"           ' 支給額　④　対象  ② 入院外
        sql = sql & ",tb1.J104503 as tb1_J104503"           ' 支給額　④　対象  ③ 調剤
        sql = sql & ",tb1.J104504 as tb1_J104504"           ' 支給額　④　対象  ④ 歯科
        sql = sql & ",tb1.J104505 as tb1_J104505"           ' 支給額　④　対象  ⑤ 療養費
        sql = sql & ",tb1.J104506 as tb1_J104506"           ' 支給額　④　対象  ⑥ 老健（施設）
        sql = sql & ",tb1.J104507 as tb1_J104507"           ' 支給額　④　対象  ⑦ 食事
        sql = sql & ",tb1.J104508 as tb1_J104508"           ' 支給額　④　対象  ⑧ 訪問看護
        sql = sql & ",tb1.J104509 as tb1_J104509"           ' 支給額　④　対象  ⑨ 計
        sql = sql & ",tb1.J134101 as tb1_J134101"           ' 一部負担　①　対象  ① 入院
        sql = sql & ",tb1.J134102 as tb1_J134102"           ' 一部負担　①　対象  ② 入院外
        sql = sql & ",tb1.J134103 as tb1_J134103"           ' 一部負担　①　対象  ③ 調剤
        sql = sql & ",tb1.J134104 as tb1_J134104"           ' 一部負担　①　対象  ④ 歯科
        sql = sql & ",tb1.J134105 as tb1_J134105"           ' 一部負担　①　対象  ⑤ 療養費
        sql = sql & ",tb1.J134106 as tb1_J134106"           ' 一部負担　①　対象  ⑥ 老健（施設）
        sql = sql & ",tb1.J134107 as tb1_J134107"           ' 一部負担　①　対象  ⑦ 食事
        sql = sql & ",tb1.J134108 as tb1_J134108"           ' 一部負担　①　対象  ⑧ 訪問看護
        sql = sql & ",tb1.J134109 as tb1_J134109"           ' 一部負担　①　対象  ⑨ 計
        sql = sql & ",tb1.J134501 as tb1_J134501"           ' 一部負担　④　対象  ① 入院
        sql = sql & ",tb1.J134502 as tb1_J134502"           ' 一部負担　④　対象  ② 入院外
        sql = sql & ",tb1.J134503 as tb1_J134503"           ' 一部負担　④　対象  ③ 調剤
        sql = sql & ",tb1.J134504 as tb1_J134504"           ' 一部負担　④　対象  ④ 歯科
        sql = sql & ",tb1.J134505 as tb1_J134505"           ' 一部負担　④　対象  ⑤ 療養費
        sql = sql & ",tb1.J134506 as tb1_J134506"           ' 一部負担　④　対象  ⑥ 老健（施設）
        sql = sql & ",tb1.J134507 as tb1_J134507"           ' 一部負担　④　対象  ⑦ 食事
        sql = sql & ",tb1.J134508 as tb1_J134508"           ' 一部負担　④　対象  ⑧ 訪問看護
        sql = sql & ",tb1.J134509 as tb1_J134509"           ' 一部負担　④　対象  ⑨ 計
        sql = sql & ",tb1.J164101 as tb1_J164101"           ' 食事（一般）　①　対象  ① 入院
        sql = sql & ",tb1.J164102 as tb1_J164102"           ' 食事（一般）　①　対象  ② 入院外
        sql = sql & ",tb1.J164103 as tb1_J164103"           ' 食事（一般）　①　対象  ③ 調剤
        sql = sql & ",tb1.J164104 as tb1_J164104"           ' 食事（一般）　①　対象  ④ 歯科
        sql = sql & ",tb1.J164105 as tb1_J164105"           ' 食事（一般）　①　対象  ⑤ 療養費
        sql = sql & ",tb1.J164106 as tb1_J164106"           ' 食事（一般）　①　対象  ⑥ 老健（施設）
        sql = sql & ",tb1.J164107 as tb1_J164107"           ' 食事（一般）　①　対象  ⑦ 食事
        sql = sql & ",tb1.J164108 as tb1_J164108"           ' 食事（一般）　①　対象  ⑧ 訪問看護
        sql = sql & ",tb1.J164109 as tb1_J164109"           ' 食事（一般）　①　対象  ⑨ 計
        sql = sql & ",tb1.J164501 as tb1_J164501"           ' 食事（一般）　④　対象  ① 入院
        sql = sql & ",tb1.J164502 as tb1_J164502"           ' 食事（一般）　④　対象  ② 入院外
        sql = sql & ",tb1.J164503 as tb1_J164503"           ' 食事（一般）　④　対象  ③ 調剤
        sql = sql & ",tb1.J164504 as tb1_J164504"           ' 食事（一般）　④　対象  ④ 歯科
        sql = sql & ",tb1.J164505 as tb1_J164505"           ' 食事（一般）　④　対象  ⑤ 療養費
        sql = sql & ",tb1.J164506 as tb1_J164506"           ' 食事（一般）　④　対象  ⑥ 老健（施設）
        sql = sql & ",tb1.J164507 as tb1_J164507"           ' 食事（一般）　④　対象  ⑦ 食事
        sql = sql & ",tb1.J164508 as tb1_J164508"           ' 食事（一般）　④　対象  ⑧ 訪問看護
        sql = sql & ",tb1.J164509 as tb1_J164509"           ' 食事（一般）　④　対象  ⑨ 計
        sql = sql & ",tb2.DIV as tb2_DIV"                   '更正区分
        sql = sql & ",tb2.J0001 as tb2_J0001"               '更正事由
        sql = sql & ",tb2.J0002 as tb2_J0002"               '更正日時
        sql = sql & ",tb2.J0003 as tb2_J0003"               '更正者
        sql = sql & ",tb2.J0004 as tb2_J0004"               '更正者所属
        sql = sql & ",tb2.J0040 as tb2_J0040"               '番号整理表
        sql = sql & ",tb2.J0041 as tb2_J0041"               '計上（件数）
        sql = sql & ",tb2.J0044 as tb2_J0044"               '計上（金額）
        sql = sql & ",tb2.J0341 as tb2_J0341"               '支給額(入院時食事療養費)
        sql = sql & ",tb2.J0641 as tb2_J0641"               '一部負担額
        sql = sql & " from JISY07011 as tb1"
        sql = sql & " inner join JISY07WK as tb2 on tb1.NENDO =  tb2.NENDO and tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD"
        sql = sql & "  where"
        sql = sql & " tb1.NENDO =  '" & Me.FiscalYear & "'"
        sql = sql & "  and  tb1.TCD =  " & Me.PrefectureNumber.ToString()
        ' gikbn1 chooses the scope. With 0, only the insurer in InsurerNumber is matched. With 1,
        ' every insurer in the prefecture whose 保険者マスタ row has SEL = 1 is matched, and
        ' InsurerNumber is ignored. Any other value matches no rows, so the function returns True
        ' and changes nothing.
        sql = sql & "  and  ((tb1.HCD =  " & Me.InsurerNumber.ToString() & "  and   " & gikbn1.ToString() & " = 0)"
        ' 2021/12/13 実施形態フラグ(保険者マスタの検索)を追加 ---------->>>>>>>>>>>>>>>>>>>
        sql = sql & " or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD "
        ' The subquery is compared as a single value, so each TCD/HCD pair is expected to have
        ' exactly one 保険者マスタ row.
        sql = sql & " and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString() & "= 1))"
        ' 2021/12/13 実施形態フラグ(保険者マスタの検索)を追加 <<<<<<<<<<<<<<<<---------------
        sql = sql & " and  tb1.NENDO = tb2.NENDO"
        sql = sql & "  and  tb1.TCD = tb2.TCD"
        sql = sql & "  and  tb1.HCD = tb2.HCD"
        ' This is a numeric comparison, so only report rows with DIV 6 are updated.
        sql = sql & "  and  tb1.DIV = 06"
        ' The correction DIV becomes a two-digit column suffix, so values above 9 would name
        ' columns that are not in the select list.
        sql = sql & " and tb2.DIV <= 9"
        Try
            dr = _database.ExecuteSql2(sql)
            ' An empty result is not an error. rtn still becomes True.
            If dr.HasRows Then
                '--- 次レコードへ
                While dr.Read()
                    ' Under Option Strict Off these fields convert implicitly to Decimal. A NULL
                    ' in any of them throws, which ends the loop and reaches the Catch below.
                    Dim 計上件数 As Decimal = dr("tb2_J0041")
                    ' The amount is rounded once, here. The same value is stored and also used as
                    ' the multiplier in the three derived totals, so those totals always agree
                    ' with the stored amount.
                    Dim 計上金額 As Decimal = _common.Round(dr("tb2_J0044"), 4, enmRoundType.ROUND_OFF)
                    Dim 支給額 As Decimal = dr("tb2_J0341")
                    Dim 一部負担額 As Decimal = dr("tb2_J0641")
                    ' The UPDATE is rebuilt from scratch for every record, which reuses the sql
                    ' variable that held the select.
                    sql = "UPDATE JISY07011 SET "
                    ' The key columns are written back with the values just read for this row, so
                    ' they stay unchanged. Quotes in text values are doubled so the literal stays
                    ' well-formed.
                    sql = sql & " NENDO =  " & Chr(39) & Replace(dr("tb1_NENDO") & "", "'", "''") & Chr(39)
                    sql = sql & ",TCD =  " & dr("tb1_TCD")
                    sql = sql & ",HCD =  " & dr("tb1_HCD")
                    sql = sql & ",DIV =  " & dr("tb1_DIV")
                    sql = sql & ",CHKKEY =  " & Chr(39) & Replace(dr("tb1_CHKKEY") & "", "'", "''") & Chr(39)
                    Dim I As Integer
                    I = dr("tb2_DIV")
                    ' 2021/12/14 更正データと現データの記録区分マージ時項番違い対応　--------->>>>>>>>>>>>>>>>>>>>>>>>>
                    sql = sql & ",J1001" & I.ToString("d2") & "=" & Chr(39) & Replace(dr("tb2_J0001") & "", "'", "''") & Chr(39)    '更正事由
                    sql = sql & ",J1002" & I.ToString("d2") & "=" & Chr(39) & Replace(dr("tb2_J0002") & "", "'", "''") & Chr(39)    '更正日時
                    sql = sql & ",J1003" & I.ToString("d2") & "=" & Chr(39) & Replace(dr("tb2_J0003") & "", "'", "''") & Chr(39)    '更正者
                    sql = sql & ",J1004" & I.ToString("d2") & "=" & Chr(39) & Replace(dr("tb2_J0004") & "", "'", "''") & Chr(39)    '更正者所属
                    sql = sql & ",J1040" & I.ToString("d2") & "=" & Chr(39) & Replace(dr("tb2_J0040") & "", "'", "''") & Chr(39)    '番号
                    sql = sql & ",J1041" & I.ToString("d2") & "=" & 計上件数                                '計上件数
                    sql = sql & ",J1044" & I.ToString("d2") & "=" & 計上金額                                '計上金額
                    ' Benefit total = count × amount, for example 3 × 1500 = 4500, passed through
                    ' _common.Round with the arguments 0, 1.
                    sql = sql & ",J1045" & I.ToString("d2") & "=" & Me._common.Round(計上件数 * 計上金額, 0, enmRoundType.ROUND_DOWN)  '給付金額
                    sql = sql & ",J1341" & I.ToString("d2") & "=" & 支給額                                  '支給額
                    ' Uses the same unit amount as the benefit total, but multiplies the paid
                    ' amount instead of the count.
                    sql = sql & ",J1345" & I.ToString("d2") & "=" & Me._common.Round(支給額 * 計上金額, 0, enmRoundType.ROUND_DOWN)    '費用額
                    sql = sql & ",J1641" & I.ToString("d2") & "=" & 一部負担額                              '一部負担額
                    ' Uses the same unit amount, multiplied by the partial payment.
                    sql = sql & ",J1645" & I.ToString("d2") & "=" & Me._common.Round(一部負担額 * 計上金額, 0, enmRoundType.ROUND_DOWN) '一部負担額（金額）
                    ' 2021/12/14 更正データと現データの記録区分マージ時項番違い対応　<<<<<<<<<<<<<<<<<<<<<<<---------------
                    sql = sql & " where PKSEQ = " & dr("tb1_PKSEQ") & ";"
                    ' Each UPDATE runs while the reader is still open. No transaction is opened in
                    ' this method, so every statement is sent on its own.
                    _database.ExecuteSql(sql)
                End While
            End If
            ' rtn is set only after every matched record has been sent, so any exception skips
            ' this line.
            rtn = True
        Catch ex As Exception
            ' The method name is prefixed to the message and the original exception is kept as the
            ' inner exception, so callers can still inspect the cause.
            Throw New Exception("J060112更13 " & ex.Message, ex)
        Finally
            ' The reader is released on both the success path and the error path. It stays Nothing
            ' if ExecuteSql2 itself threw.
            If dr IsNot Nothing Then dr.Dispose()
        End Try

        Return rtn
    End Function

End Class
