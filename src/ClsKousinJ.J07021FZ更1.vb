' Recalculates the amounts on each JISY08F21F row for the current fiscal year and prefecture and
' writes them back to the same row. The SELECT fetches the rows. For each row, the loop looks up a
' base rate in 基礎率 by insurer number range and an adjustment rate in 附表事業名 by business code. It
' then derives the amounts and issues one UPDATE keyed on PKSEQ. FiscalYear, PrefectureNumber and
' InsurerNumber are class members read only to build the filter.
Imports System.Data.Odbc

Partial Public Class ClsKousinJ

    '*******************************************************************************
    '**　名称　: ＤＢ更新処理１(医療用)
    '**　機能　: 調整率を基に金額を計算して JISY08F21F を更新する
    '**　入力　: gikbn1 0:指定保険者のみ
    '**　　　　: gikbn1 1:保険者マスタで選択(SEL = 1)された保険者
    '**　出力　: True:Success
    '*******************************************************************************

    Public Function J07021FZ更1(ByVal gikbn1 As Integer) As Boolean

        Dim dbReader As OdbcDataReader = Nothing

        Dim Sql As String
        Dim SqlUpd As String

        ' Stays False until the loop finishes; errors inside the Try are rethrown, so callers see
        ' either True or an exception.
        J07021FZ更1 = False

        Dim v_NENDO As Date                         '年度（ID2)
        Dim v_HCD As Decimal                       '保険者番号

        Dim v_J0001 As String                       '事業コード

        Dim v_J0011 As Decimal                       '医療費(一括)
        Dim v_J0012 As Decimal                       'その他(一括)
        Dim v_J0014 As Decimal                       '医療費(再掲)
        Dim v_J0015 As Decimal                       'その他(再掲)
        Dim v_J0016 As Decimal                       '返戻金(再掲)

        Sql = "select "
        Sql = Sql & " tb1.PKSEQ as tb1_PKSEQ"
        Sql = Sql & ",tb1.NENDO as tb1_NENDO"
        Sql = Sql & ",tb1.TUKI as tb1_TUKI"
        Sql = Sql & ",tb1.TCD as tb1_TCD"
        Sql = Sql & ",tb1.HCD as tb1_HCD"
        Sql = Sql & ",tb1.DIV as tb1_DIV"
        Sql = Sql & ",tb1.CHKKEY as tb1_CHKKEY"
        Sql = Sql & ",tb1.J0001 as tb1_J0001"
        Sql = Sql & ",tb1.J0002 as tb1_J0002"
        Sql = Sql & ",tb1.J0003 as tb1_J0003"
        Sql = Sql & ",tb1.J0004 as tb1_J0004"
        Sql = Sql & ",tb1.J0010 as tb1_J0010"
        Sql = Sql & ",tb1.J0011 as tb1_J0011"
        Sql = Sql & ",tb1.J0012 as tb1_J0012"
        Sql = Sql & ",tb1.J0013 as tb1_J0013"
        Sql = Sql & ",tb1.J0014 as tb1_J0014"
        Sql = Sql & ",tb1.J0015 as tb1_J0015"
        Sql = Sql & ",tb1.J0016 as tb1_J0016"
        Sql = Sql & ",tb1.J0017 as tb1_J0017"
        Sql = Sql & ",tb1.J0018 as tb1_J0018"
        Sql = Sql & ",tb1.J0019 as tb1_J0019"

        Sql = Sql & " from JISY08F21F as tb1"
        Sql = Sql & "  where tb1.NENDO =  '" & FiscalYear & "' "
        Sql = Sql & " and  tb1.TCD =  " & PrefectureNumber.ToString & " "
        Sql = Sql & " and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   "
        ' gikbn1 is written into the SQL as a literal. With 0, only the first branch can match,
        ' keeping the set InsurerNumber; with 1, only the second, keeping insurers whose 保険者マスタ
        ' row for the same TCD and HCD has SEL = 1; any other value matches no rows.
        Sql = Sql & gikbn1.ToString & " = 0) or "
        Sql = Sql & "( (select SEL from 保険者マスタ where "
        Sql = Sql & " TCD = tb1.TCD "
        Sql = Sql & " and  HCD = tb1.HCD)  = 1 "
        Sql = Sql & " and   " & gikbn1.ToString & "= 1))"
        ' Limits insurer numbers to 1 through 887, the same span the two base-rate ranges below
        ' cover.
        Sql = Sql & " and  tb1.HCD between 001 and 887 "

        Try
            dbReader = _database.ExecuteSql2(Sql)

            If dbReader.HasRows = True Then

                While dbReader.Read()

                    v_NENDO = dbReader.Item("tb1_NENDO")                                        '年度（ID2)
                    v_HCD = dbReader.Item("tb1_HCD")                                    '保険者番号
                    ' A null business code becomes an empty string, which later blanks J0002 to
                    ' J0004 and makes the 附表事業名 lookups match CD = ''.
                    If IsDBNull(dbReader.Item("tb1_J0001")) Then
                        v_J0001 = ""                                    '事業コード
                    Else
                        v_J0001 = dbReader.Item("tb1_J0001")                                    '事業コード
                    End If

                    v_J0011 = dbReader.Item("tb1_J0011")                                    '医療費(一括)
                    v_J0012 = dbReader.Item("tb1_J0012")                                    'その他(一括)
                    v_J0014 = dbReader.Item("tb1_J0014")                                    '医療費(再掲）
                    v_J0015 = dbReader.Item("tb1_J0015")                                    'その他(再掲)
                    v_J0016 = dbReader.Item("tb1_J0016")                                    '返戻金(再掲)

                    Dim v_J0017 As Decimal '基礎率

                    ' Insurer numbers 1 to 299 take the 基礎率 rate with 区分コード 09, 300 to 887 the one
                    ' with 13; any other number gets a base rate of 0.
                    If v_HCD >= 1 And v_HCD <= 299 Then
                        v_J0017 = Refer2("基礎率", "率", "年度 = '" & v_NENDO & "' And 区分コード = 09", "")
                    ElseIf v_HCD >= 300 And v_HCD <= 887 Then
                        v_J0017 = Refer2("基礎率", "率", "年度 = '" & v_NENDO & "' And 区分コード = 13", "")
                    Else
                        v_J0017 = 0
                    End If


                    Dim v_調整率 As Decimal

                    ' Single quotes in the code are doubled so the value can sit inside the SQL
                    ' string literal.
                    v_調整率 = Refer2("附表事業名", "調整率", "NENDO = '" & v_NENDO & "' And 区分 = 2 And CD = '" & Replace(v_J0001, "'", "''") & "'", "")

                    Dim v_J0018 As Decimal                          '一時金額
                    ' Each amount is rounded by _common.Round, formatted as text and converted
                    ' back to Decimal implicitly. Example: J0011 = 10000, J0014 = 2000 and rate
                    ' 0.5 give (10000 - 2000) × 0.5 = 4000.
                    v_J0018 = String.Format("{0:###,###,###,##0}", _common.Round((v_J0011 - v_J0014) * v_調整率, 0, enmRoundType.ROUND_DOWN))

                    Dim v_一時金額13 As Decimal                          '一時金額
                    ' Continuing the example, 4000 × 8 / 10 = 3200.
                    v_一時金額13 = String.Format("{0:###,###,###,##0}", _common.Round(v_J0018 * 8 / 10, 0, enmRoundType.ROUND_DOWN))

                    Dim v_一時審査支払手数料分 As Decimal                          '一時審査支払手数料分
                    ' With a base rate of 0.01, 4000 × 0.01 = 40, so v_J0019 below becomes 3200 +
                    ' 40 = 3240.
                    v_一時審査支払手数料分 = String.Format("{0:###,###,###,##0}", _common.Round(v_J0018 * v_J0017, 0, enmRoundType.ROUND_DOWN))

                    Dim v_J0019 As Decimal
                    v_J0019 = v_一時金額13 + v_一時審査支払手数料分

                    Dim v_高額金額1 As Decimal '高額金額１
                    ' J0016 is added after rounding; with J0016 = 0 the example gives 8000 × 8 /
                    ' 10 = 6400.
                    v_高額金額1 = String.Format("{0:###,###,###,##0}", _common.Round((v_J0011 - v_J0014) * 8 / 10, 0, enmRoundType.ROUND_DOWN) + v_J0016)

                    Dim v_J0020 As Decimal '単価
                    ' A zero net medical amount skips the division below, which would otherwise
                    ' divide by zero.
                    If v_J0011 - v_J0014 = 0 Then
                        v_J0020 = 0
                    Else
                        ' Kept to eight decimals; the example gives 6400 / 8000 = 0.8, and v_J0021
                        ' below is 0.8 × 4000 = 3200.
                        v_J0020 = String.Format("{0:###,###,###,##0.00000000}", _common.Round(v_高額金額1 / (v_J0011 - v_J0014), 8, enmRoundType.ROUND_OFF))

                    End If

                    Dim v_J0021 As Decimal '高額金額2
                    v_J0021 = String.Format("{0:###,###,###,##0}", _common.Round(v_J0020 * v_J0018, 0, enmRoundType.ROUND_DOWN))

                    Dim v_調整交付金額 As Decimal '調整交付金額
                    ' With J0012 = 3000 and rate 0.5 this is 1500.
                    v_調整交付金額 = String.Format("{0:###,###,###,##0}", _common.Round(v_J0012 * v_調整率, 0, enmRoundType.ROUND_DOWN))

                    Dim w_J0021 As Decimal                          '高額金額2

                    ' DIV picks which amount is written to column J0019: 1 to 15 takes v_J0019
                    ' (3240 in the example), 16 to 30 takes v_J0021 (3200), and anything else
                    ' takes the adjusted other amount (1500).
                    w_J0021 = If((dbReader.Item("tb1_DIV") >= 1 And dbReader.Item("tb1_DIV") <= 15), v_J0019, If((dbReader.Item("tb1_DIV") >= 16 And dbReader.Item("tb1_DIV") <= 30), v_J0021, v_調整交付金額))

                    '-------------------------------------------------------------------------------------
                    ' 更新
                    '-------------------------------------------------------------------------------------
                    SqlUpd = "UPDATE JISY08F21F SET "
                    SqlUpd = SqlUpd & " J0001 =  '" & Replace(v_J0001, "'", "''") & "'"

                    If v_J0001 = "" Then
                        SqlUpd = SqlUpd & ",J0002 =  ''"
                        SqlUpd = SqlUpd & ",J0003 =  ''"
                        SqlUpd = SqlUpd & ",J0004 =  ''"
                    Else
                        ' A nonempty code is split into three two-character parts, so it must be
                        ' at least six characters long or Substring throws and the call fails
                        ' through the Catch.
                        SqlUpd = SqlUpd & ",J0002 =  '" & Replace(v_J0001.Substring(0, 2), "'", "''") & "'"
                        SqlUpd = SqlUpd & ",J0003 =  '" & Replace(v_J0001.Substring(2, 2), "'", "''") & "'"
                        SqlUpd = SqlUpd & ",J0004 =  '" & Replace(v_J0001.Substring(4, 2), "'", "''") & "'"

                    End If

                    SqlUpd = SqlUpd & ",J0010 =  '" & Replace(Refer("附表事業名", "中名称", "NENDO = '" & v_NENDO & "' And 区分 = 2 And CD = '" & Replace(v_J0001, "'", "''") & "'", ""), "'", "''") & "'"
                    ' Subtraction binds tighter than &, so the difference is computed before
                    ' concatenation; the example with J0015 = 500 gives 10000 - 3000 - 2000 - 500
                    ' = 4500.
                    SqlUpd = SqlUpd & ",J0013 =  " & v_J0011 - v_J0012 - v_J0014 - v_J0015
                    ' Column J0017 receives the adjustment rate, not the base rate held in
                    ' v_J0017.
                    SqlUpd = SqlUpd & ",J0017 =  " & v_調整率
                    SqlUpd = SqlUpd & ",J0018 =  " & v_J0018
                    SqlUpd = SqlUpd & ",J0019 =  " & w_J0021

                    SqlUpd = SqlUpd & " where PKSEQ = " & dbReader.Item("tb1_PKSEQ") & ";"

                    ' One UPDATE per row, issued while the reader still holds the select open.
                    _database.ExecuteSql(SqlUpd)

                End While

            End If

            J07021FZ更1 = True

        Catch ex As Exception
            ' Keeps the original exception as the inner exception and prefixes the method name to
            ' its message.
            Throw New Exception("J07021FZ更1 " + ex.Message, ex)
        Finally
            If dbReader IsNot Nothing Then
                ' The reader is disposed whether the loop completed or threw.
                dbReader.Dispose()
            End If
        End Try

    End Function

End Class
