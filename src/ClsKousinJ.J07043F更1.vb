' Recalculates derived amounts in JISY08F41C for one fiscal year and prefecture. A single query
' picks the rows: either the current insurer's rows or every insurer flagged in 保険者マスタ, depending
' on gikbn1. Each row read is rewritten at once by an UPDATE keyed on PKSEQ. Per row, a unit price
' is taken from the matching JISY08F41 row and a rate from 基礎率, and several descriptive fields are
' copied from JISY08F41 unchanged. The value stored in J0019 is picked from three candidate
' calculations by the item number DIV.
Option Strict Off
Option Explicit On

Imports System.Data.Odbc

Partial Public Class ClsKousinJ
    '------<<共通変数>>----------------------------------------------------------
    '-------------------------------------------------------------------------------
    'パラメータ　 gikbn1：0=本人 1=代理人
    Public Function J07043F更1(ByVal gikbn1 As Integer) As Boolean
        ' Stays Nothing until the query runs, so the Finally block disposes it only if a reader
        ' was actually obtained.
        Dim dbReader1 As OdbcDataReader = Nothing
        Dim s As String
        Dim SQL As String = Nothing
        ' B, ZZ, G, D, F, RR, TK and HK hold the intermediate results of the per-row calculation,
        ' and Sw_Kei holds whichever of D, TK or HK is stored.
        Dim B As Decimal
        Dim D As Decimal
        Dim F As Decimal
        Dim G As Decimal
        Dim ZZ As Decimal
        Dim HK As Decimal
        Dim TK As Decimal
        Dim tUpdateNENDO As Date
        Dim RR As Decimal
        Dim UPD As Decimal
        Dim I As Decimal
        Dim K As Decimal
        Dim H As Decimal
        Dim LC As Decimal
        Dim CheckBf As Decimal
        Dim Sw_Kei As Decimal
        Dim bukuri As Decimal

        ' Stays False only until the loop completes; failures are rethrown rather than reported as
        ' False.
        J07043F更1 = False
        Try

            '２．データロード＆更新
            s = "select "
            s = s & " tb1.PKSEQ as tb1_PKSEQ"                 'PKSEQ
            s = s & ",tb1.NENDO as tb1_NENDO"                 '年度
            s = s & ",tb1.TUKI as tb1_TUKI"                   '月
            s = s & ",tb1.TCD as tb1_TCD"                     '都道府県
            s = s & ",tb1.HCD as tb1_HCD"                     '保険者
            s = s & ",tb1.DIV as tb1_DIV"                     '項目番号
            s = s & ",tb1.CHKKEY as tb1_CHKKEY"               '整合性キーコード
            s = s & ",tb1.J0001 as tb1_J0001"                 '第四表出力フラグ
            s = s & ",tb1.J0002 as tb1_J0002"                 '第四表公費番号
            s = s & ",tb1.J0003 as tb1_J0003"                 '公＿請求額
            s = s & ",tb1.J0004 as tb1_J0004"                 '公＿割合
            s = s & ",tb1.J0010 as tb1_J0010"                 '更新日
            s = s & ",tb1.J0011 as tb1_J0011"                 '医＿診療報酬点数
            s = s & ",tb1.J0012 as tb1_J0012"                 '医＿食事標準負担額
            s = s & ",tb1.J0013 as tb1_J0013"                 '保険者負担額
            s = s & ",tb1.J0014 as tb1_J0014"                 '総金額
            s = s & ",tb1.J0015 as tb1_J0015"                 '本人負担額
            s = s & ",tb1.J0016 as tb1_J0016"                 '食事標準負担額
            s = s & ",tb1.J0017 as tb1_J0017"                 '計算_単価
            s = s & ",tb1.J0018 as tb1_J0018"                 '計算_食事金額(表なし)
            s = s & ",tb1.J0019 as tb1_J0019"                 '指数表レコード(0:無 1:有)
            s = s & " from JISY08F41C as tb1"
            '基礎テーブルの条件
            s = s & "  where tb1.NENDO =  " & "'" & FiscalYear & "'"      ' tb1.NENDO
            ' FiscalYear is quoted as text, while PrefectureNumber and InsurerNumber are inserted
            ' as bare numbers.
            s = s & "  and  tb1.TCD =  " & PrefectureNumber.ToString      ' tb1.TCD
            '/*通常*/
            s = s & "  and  ((tb1.HCD =  " & InsurerNumber.ToString & " " & " and " & _
                                "  " & gikbn1.ToString & " = 0) or ( " & _
                                "(select SEL from 保険者マスタ where " & _
                                " TCD = tb1.TCD " & " and " & _
                                " HCD = tb1.HCD)" & _
                                "  = 1 " & " and " & _
                                "  " & gikbn1.ToString & "= 1))" & _
                " " & " and  tb1.HCD between 001 and 299 " '新国保ID対応 20170720

            SQL = s
            ' The OR condition is resolved in SQL by comparing the literal gikbn1 with 0 and 1.
            ' With 0, only rows for InsurerNumber match. With 1, rows of any insurer whose 保険者マスタ
            ' SEL is 1 match. The HCD range 1–299 applies in both cases.
            dbReader1 = _database.ExecuteSql2(SQL)

            ' With no matching rows nothing is updated, and the function still returns True.
            If dbReader1.HasRows = True Then
                Do While dbReader1.Read() = True

                    '基礎テーブルキー項目
                    tUpdateNENDO = dbReader1("tb1_NENDO")      '年度
                    '基礎テーブルデータ取得
                    UPD = dbReader1("tb1_J0011")                        '医＿診療報酬点数
                    I = dbReader1("tb1_J0012")                          '医＿食事療養費
                    K = dbReader1("tb1_J0014")                          '総金額
                    H = dbReader1("tb1_J0015")                          '本人負担額
                    LC = dbReader1("tb1_J0016")                         '食事標準負担額

                    ' Unit price from the JISY08F41 row with the same year, prefecture, insurer
                    ' and item number. It becomes CheckBf and is also written back to J0017.
                    CheckBf = Refer2("JISY08F41", "J0017", "NENDO = " & "'" & dbReader1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dbReader1("tb1_TCD") & " And " & "HCD" & " = " & dbReader1("tb1_HCD") & " And " & "DIV" & " = " & dbReader1("tb1_DIV"), "")
                    ' Rate from 基礎率 for this year with 区分コード 09. It scales B into G.
                    bukuri = Refer2("基礎率", "率", "年度 = " & "'" & tUpdateNENDO & "'" & " And " & "区分コード = 09", "")
                    '２．計算
                    B = String.Format("{0:###,###,###,##0}", _common.Round((UPD - K) * CheckBf, 0, enmRoundType.ROUND_DOWN))     '金額１*単価
                    ZZ = String.Format("{0:###,###,###,##0}", _common.Round(B * 8 / 10, 0, enmRoundType.ROUND_DOWN))           '×80/100
                    G = String.Format("{0:###,###,###,##0}", _common.Round(B * bukuri, 0, enmRoundType.ROUND_DOWN))            '入院医療食事療養費
                    D = ZZ + G                   '計算
                    ' Continuing the example with LC 100: 800 × 8/10 = 640, so F = 740.
                    F = String.Format("{0:###,###,###,##0}", _common.Round((UPD - K) * 8 / 10, 0, enmRoundType.ROUND_DOWN) + LC)
                    ' The guard avoids dividing by zero when UPD equals K. Otherwise RR is kept to
                    ' eight decimals; in the example 740 / 800 = 0.925, so TK = 0.925 × 8000 =
                    ' 7400.
                    RR = If(UPD - K = 0, 0, String.Format("{0:###,###,###,##0.00000000}", _common.Round(F / (UPD - K), 8, enmRoundType.ROUND_OFF)))
                    TK = String.Format("{0:###,###,###,##0}", _common.Round(RR * B, 0, enmRoundType.ROUND_DOWN))
                    ' HK scales the meal amount by the unit price; for example, I 30 × 10 = 300.
                    HK = String.Format("{0:###,###,###,##0}", _common.Round(I * CheckBf, 0, enmRoundType.ROUND_DOWN))

                    ' Item numbers 1–9 store D and 10–18 store TK. Any other DIV, including values
                    ' above 18, stores HK.
                    If (dbReader1("tb1_DIV") >= 1 And dbReader1("tb1_DIV") <= 9) Then
                        Sw_Kei = D
                    ElseIf (dbReader1("tb1_DIV") >= 10 And dbReader1("tb1_DIV") <= 18) Then
                        Sw_Kei = TK
                    Else
                        Sw_Kei = HK
                    End If
                    ''''基礎テーブル
                    SQL = "UPDATE JISY08F41C SET "
                    ' J0001–J0004 and J0010 are copied from the matching JISY08F41 row as quoted
                    ' text. Quotes are doubled so a value containing an apostrophe does not end
                    ' the literal early.
                    SQL = SQL & " J0001 =  " & "'" & (Refer("JISY08F41", "J0001", "NENDO = " & "'" & dbReader1("tb1_NENDO") & "'" & " And " & _
                                                    "TCD" & " = " & dbReader1("tb1_TCD") & " And " & _
                                                    "HCD" & " = " & dbReader1("tb1_HCD") & " And " & _
                                                    "DIV" & " = " & dbReader1("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    SQL = SQL & ",J0002 =  " & "'" & (Refer("JISY08F41", "J0002", "NENDO = " & "'" & dbReader1("tb1_NENDO") & "'" & " And " & _
                                                    "TCD" & " = " & dbReader1("tb1_TCD") & " And " & _
                                                    "HCD" & " = " & dbReader1("tb1_HCD") & " And " & _
                                                    "DIV" & " = " & dbReader1("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    SQL = SQL & ",J0003 =  " & "'" & (Refer("JISY08F41", "J0003", "NENDO = " & "'" & dbReader1("tb1_NENDO") & "'" & " And " & _
                                                    "TCD" & " = " & dbReader1("tb1_TCD") & " And " & _
                                                    "HCD" & " = " & dbReader1("tb1_HCD") & " And " & _
                                                    "DIV" & " = " & dbReader1("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    SQL = SQL & ",J0004 =  " & "'" & (Refer("JISY08F41", "J0004", "NENDO = " & "'" & dbReader1("tb1_NENDO") & "'" & " And " & _
                                                    "TCD" & " = " & dbReader1("tb1_TCD") & " And " & _
                                                    "HCD" & " = " & dbReader1("tb1_HCD") & " And " & _
                                                    "DIV" & " = " & dbReader1("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    SQL = SQL & ",J0010 =  " & "'" & (Refer("JISY08F41", "J0010", "NENDO = " & "'" & dbReader1("tb1_NENDO") & "'" & " And " & _
                                                    "TCD" & " = " & dbReader1("tb1_TCD") & " And " & _
                                                    "HCD" & " = " & dbReader1("tb1_HCD") & " And " & _
                                                    "DIV" & " = " & dbReader1("tb1_DIV"), "") & "").Replace("'", "''") & "'" '更新日
                    ' Insurer share is the score minus meal, total and personal amounts; for
                    ' example, 1000 − 30 − 200 − 50 = 720.
                    SQL = SQL & ",J0013 =  " & (UPD - I - K - H)                 '保険者負担額
                    '-----------------------↓2008.3, 2縦計------------------------------------------------------------------------------
                    SQL = SQL & ",J0017 =  " & CheckBf                           '計算_単価
                    ' J0018 keeps the pre-rate amount B, not D.
                    SQL = SQL & ",J0018 =  " & B                                 '計算_食事金額(表なし)
                    SQL = SQL & ",J0019 =  " & Sw_Kei                            '指数表レコード(0:無 1:有)
                    '-----------------------↑2008.3, 2縦計------------------------------------------------------------------------------
                    SQL = SQL & " where PKSEQ = " & dbReader1("tb1_PKSEQ") & ";"
                    ' Runs while the reader is still open, so each row is written before the next
                    ' one is read.
                    _database.ExecuteSql(SQL)

                Loop
            End If

            ' Reached only after every selected row has been updated.
            J07043F更1 = True

            Exit Function
        Catch ex As Exception
            ' Prefixes the method name to the message and keeps the original exception as the
            ' inner exception for callers.
            Throw New Exception("J07043F更1 " & ex.Message, ex)
        Finally
            ' Runs after both Exit Function and a rethrow, so the reader is disposed on every
            ' path.
            If dbReader1 IsNot Nothing Then
                dbReader1.Dispose()
            End If
        End Try

    End Function
End Class
