' Recalculates benefit figures for rows of JISY08KF731 that match the current FiscalYear,
' PrefectureNumber, an insurer filter chosen by gikbn1, an HCD range of 300 to 887 and KBN '7323'.
' The SELECT result is read row by row. Each row gets its average benefit rate and label fields
' through Refer2 and Refer against JISY08F111, using the same NENDO, TCD, HCD and DIV. It then
' derives J0018 and J0019 and writes them back with one UPDATE keyed on PKSEQ. The reader stays
' open while each UPDATE runs through _database.ExecuteSql.
Imports System.Data.Odbc

Partial Public Class ClsKousinJ

    '保険者コード
    '年度

    Public Function J070323F更1(gikbn1 As Integer) As Boolean
        ' Starts as Nothing so the Finally block can tell whether a reader was ever opened.
        Dim objDr As OdbcDataReader = Nothing
        ' Becomes True only after every row is processed. A failure is rethrown rather than
        ' returned, so callers never receive False from a caught error.
        J070323F更1 = False

        ' FiscalYear is concatenated in quotes as text, while PrefectureNumber, InsurerNumber and
        ' gikbn1 go in unquoted as numbers.
        Dim sql As String
        'データ抽出Select作成
        sql = "select "
        'フィールド作成
        sql = sql & " tb1.PKSEQ as tb1_PKSEQ"    'PKSEQ
        sql = sql & ",tb1.NENDO as tb1_NENDO"    '年度
        sql = sql & ",tb1.TUKI as tb1_TUKI"      '月
        sql = sql & ",tb1.TCD as tb1_TCD"        '健保組合等コード
        sql = sql & ",tb1.HCD as tb1_HCD"        '保険者コード
        sql = sql & ",tb1.DIV as tb1_DIV"        'JS 'UT 各JS
        sql = sql & ",tb1.KBN as tb1_KBN"        '7323
        sql = sql & ",tb1.CHKKEY as tb1_CHKKEY"  'チェックキー
        sql = sql & ",tb1.J0001 as tb1_J0001"    '項目名01
        sql = sql & ",tb1.J0002 as tb1_J0002"    '項目名02
        sql = sql & ",tb1.J0003 as tb1_J0003"    '項目名03
        sql = sql & ",tb1.J0004 as tb1_J0004"    '項目名04
        sql = sql & ",tb1.J0010 as tb1_J0010"    '負担額鉛筆
        sql = sql & ",tb1.J0011 as tb1_J0011"    '00.総医療費(保険審査分)
        sql = sql & ",tb1.J0012 as tb1_J0012"    '01.療養費
        sql = sql & ",tb1.J0013 as tb1_J0013"    '02.おおよそ
        sql = sql & ",tb1.J0014 as tb1_J0014"    '03.うち一部負担金
        sql = sql & ",tb1.J0015 as tb1_J0015"    '04.高額療養費
        sql = sql & ",tb1.J0016 as tb1_J0016"    '05.被保険者一部負担還付金
        sql = sql & ",tb1.J0017 as tb1_J0017"    '06.平均給付率
        sql = sql & ",tb1.J0018 as tb1_J0018"    '07.保険者負担額
        sql = sql & ",tb1.J0019 as tb1_J0019"    '08.退職者給付拠出金
        'テーブル・シノニム名
        sql = sql & " from JISY08KF731 as tb1"
        'WHERE条件
        '年度
        sql = sql & "  where tb1.NENDO = " & " '" & FiscalYear & "' "
        '　分岐条件
        '　　画面で選択された事業所CD
        sql = sql & " and " & " tb1.TCD =  " & PrefectureNumber.ToString
        ' gikbn1 = 0 keeps only rows whose HCD equals InsurerNumber. gikbn1 = 1 keeps rows whose
        ' insurer-master SEL for the same TCD and HCD is 1. Any other value satisfies neither
        ' branch, so no rows are selected.
        sql = sql & "  and " & " ((tb1.HCD =  " & InsurerNumber.ToString() & "  and" & "   " & gikbn1.ToString & " = 0)" _
                                & " or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD " _
                                        & " and  HCD = tb1.HCD)" _
                                        & " " & " = 1 " _
                                & " and " & "  " & gikbn1.ToString & "= 1))"
        '保険者
        sql = sql & "  and  tb1.HCD between 300 and 887 "
        '対象データ区分コード
        sql = sql & " and  tb1.KBN = " & "'7323' "

        Try
            ' The reader remains open across the loop while _database.ExecuteSql runs an UPDATE
            ' for each row.
            objDr = _database.ExecuteSql2(sql)
            If objDr.HasRows Then
                While objDr.Read
                    'UPDATE、INSERT文
                    Dim strUpdate As String
                    '月報年度格納
                    Dim DBNENDO As Date = objDr("tb1_NENDO")
                    'その他金額
                    Dim Dec7323J0011 As Decimal = objDr("tb1_J0011")
                    Dim Dec7323J0012 As Decimal = objDr("tb1_J0012")
                    ' J0011 − J0014 is the base for both J0018 and the DIV 10–18 amount. For
                    ' example, J0011 = 100000 and J0014 = 30000 give 70000. With a rate J0017 of
                    ' 0.7, that yields J0018 = 49000 after rounding down.
                    Dim Dec7323J0014 As Decimal = objDr("tb1_J0014")
                    Dim Dec7323J0015 As Decimal = objDr("tb1_J0015")
                    Dim Dec7323J0016 As Decimal = objDr("tb1_J0016")
                    '--------------------------------------------------------
                    '計算部
                    '--------------------------------------------------------
                    '平均給付率_J070323F()
                    Dim Dec7323J0017 As Decimal = _common.Round(Refer2("JISY08F111", "J0017", "NENDO = '" & objDr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & objDr("tb1_TCD") & " And " & "HCD" & " = " & objDr("tb1_HCD") & " And " & "DIV" & " = " & objDr("tb1_DIV"), ""), 4, enmRoundType.ROUND_OFF)

                    '療養の給付等に要する費用の額（除く食事療養標準負担額及び生活療養標準負担額 - （総医療費（保険審査分）- 療養の給付等に要する費用の額）＋食事 療養標準負担額及び生活療養標準負担額
                    '獲得額_J070323F()
                    Dim Dec7323J0018 As Decimal = _common.Round(((Dec7323J0011 - Dec7323J0014) * Dec7323J0017), 0, enmRoundType.ROUND_DOWN)

                    '01.退職者健康保険との調整額(療養給付費関係)
                    'その他変化額_J070323F()
                    Dim Dec7323J0013 As Decimal = If(Dec7323J0011 - Dec7323J0014 = 0, 0, _common.Round(_common.Round((_common.Round(((Dec7323J0011 - Dec7323J0014) * 8 / 10), 0, enmRoundType.ROUND_DOWN) + Dec7323J0016) / (Dec7323J0011 - Dec7323J0014), 8, enmRoundType.ROUND_OFF) * Dec7323J0018, 0, enmRoundType.ROUND_DOWN))

                    ' The J0013 amount above returns 0 when the base is zero, which avoids
                    ' dividing by zero. Otherwise it takes (floor(base × 0.8) + J0016) / base,
                    ' rounds it to 8 places, multiplies by J0018 and floors the result. For
                    ' example, (56000 + 2000) / 70000 = 0.82857143, and 0.82857143 × 49000 =
                    ' 40600.00007, which floors to 40600.
                    Dim Dec7323J0019 As Decimal
                    '08.退職者給付拠出金
                    Dim Dec7323J0500 As Decimal = _common.Round(Dec7323J0012 * Dec7323J0017, 0, enmRoundType.ROUND_DOWN)
                    ' DecA is the rate stored in 基礎率 for this row's year under 区分コード 13, rounded
                    ' to 8 places.
                    Dim DecA As Decimal = _common.Round(Refer2("基礎率", "率", "年度 = '" & DBNENDO & "' And 区分コード = 13", ""), 8, enmRoundType.ROUND_OFF)
                    ' Example: J0018 = 1000 and DecA = 0.05 give floor(800) + floor(50) = 850.
                    Dim DecB As Decimal = _common.Round((Dec7323J0018 * 8 / 10), 0, enmRoundType.ROUND_DOWN) + _common.Round(Dec7323J0018 * DecA, 0, enmRoundType.ROUND_DOWN)

                    ' DIV is compared as text. "01" to "09" take DecB, and "10" to "18" take the
                    ' J0013-style amount. Every other DIV takes J0012 × J0017 floored; for
                    ' example, 20000 × 0.7 gives 14000.
                    If objDr("tb1_DIV") >= "01" And objDr("tb1_DIV") <= "09" Then
                        Dec7323J0019 = DecB
                    ElseIf objDr("tb1_DIV") >= "10" And objDr("tb1_DIV") <= "18" Then
                        ' Dec7323J0013 is used only here. The J0013 column itself is written
                        ' separately as J0011 − J0012 − J0014 − J0015.
                        Dec7323J0019 = Dec7323J0013
                    Else
                        Dec7323J0019 = Dec7323J0500
                    End If

                    '--------------------------------------------------------
                    '実行部
                    '--------------------------------------------------------
                    '更新処理の作成
                    strUpdate = "UPDATE JISY08KF731 SET "
                    '項目名01
                    strUpdate = strUpdate & " J0001 =  '" _
                                          & Replace(Refer("JISY08F111", "J0001", "NENDO = '" & objDr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & objDr("tb1_TCD") & " And " & "HCD" & " = " & objDr("tb1_HCD") & " And " & "DIV" & " = " & objDr("tb1_DIV"), ""), "'", "''") & "'"
                    '項目名02
                    strUpdate = strUpdate & ",J0002 =  '" _
                                          & Replace(Refer("JISY08F111", "J0002", "NENDO = '" & objDr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & objDr("tb1_TCD") & " And " & "HCD" & " = " & objDr("tb1_HCD") & " And " & "DIV" & " = " & objDr("tb1_DIV"), ""), "'", "''") & "'"
                    '項目名03
                    strUpdate = strUpdate & ",J0003 =  '" _
                                          & Replace(Refer("JISY08F111", "J0003", "NENDO = '" & objDr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & objDr("tb1_TCD") & " And " & "HCD" & " = " & objDr("tb1_HCD") & " And " & "DIV" & " = " & objDr("tb1_DIV"), ""), "'", "''") & "'"
                    '項目名04
                    strUpdate = strUpdate & ",J0004 =  '" _
                                          & Replace(Refer("JISY08F111", "J0004", "NENDO = '" & objDr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & objDr("tb1_TCD") & " And " & "HCD" & " = " & objDr("tb1_HCD") & " And " & "DIV" & " = " & objDr("tb1_DIV"), ""), "'", "''") & "'"
                    '負担額鉛筆
                    strUpdate = strUpdate & ",J0010 =  '" _
                                          & Replace(Refer("JISY08F111", "J0010", "NENDO = '" & objDr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & objDr("tb1_TCD") & " And " & "HCD" & " = " & objDr("tb1_HCD") & " And " & "DIV" & " = " & objDr("tb1_DIV"), ""), "'", "''") & "'"
                    '負担金額
                    strUpdate = strUpdate & ",J0013 =  " & ((Dec7323J0011 - Dec7323J0012) - Dec7323J0014) - Dec7323J0015
                    '平均給付率
                    strUpdate = strUpdate & ",J0017 =  " & Dec7323J0017
                    '療養の給付等に要する費用の額（除く食事療養標準負担額及び生活療養標準負担額 - （総医療費（保険審査分）- 療養の給付等に要する費用の額）＋食事 療養標準負担額及び生活療養標準負担額
                    strUpdate = strUpdate & ",J0018 =  " & Dec7323J0018
                    '08.退職者給付拠出金
                    strUpdate = strUpdate & ",J0019 =  " & Dec7323J0019
                    'WHERE句
                    strUpdate += " where PKSEQ = " & objDr("tb1_PKSEQ") & ";"
                    'SQL実行
                    _database.ExecuteSql(strUpdate)
                End While
            End If
            '終了処理
            J070323F更1 = True
        Catch ex As Exception
            ' Adds the function name to the message and keeps the original exception as the inner
            ' exception.
            Throw New Exception("J070323F更1 " & ex.Message, ex)
        Finally
            ' Runs on both success and failure, so the reader is released even if an UPDATE throws
            ' partway through the loop.
            If objDr IsNot Nothing Then
                objDr.Dispose() 'ハンドル開放
            End If
        End Try

    End Function
End Class
