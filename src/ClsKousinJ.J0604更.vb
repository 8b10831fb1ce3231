' Recomputes derived figures in JISY07041 for one fiscal year and prefecture, one row at a time.
' The SELECT takes either the single configured insurer or, depending on gikbn1, every insurer
' whose master row is flagged, limited to HCD codes 300 through 887. For each row it computes
' ratios truncated to 12 decimal places, then splits base amounts by those ratios into integer
' portions and remainders. It writes the ratios, portions and totals back with one UPDATE per row
' keyed on PKSEQ. The function returns True when every row is done, and any failure is rethrown
' with the method name prefixed.
Option Strict Off
Imports System.Data.Odbc

Partial Public Class ClsKousinJ

    ' 【事務組合】J0604更新処理
    ' 効率指数・成長指数(JISY07041)
    Public Function J0604更(gikbn1 As Integer) As Boolean

        Dim dataReader1 As OdbcDataReader = Nothing
        ' The result stays False only until the loop finishes; a failure leaves by the rethrow in
        ' the Catch block, not by returning this value.
        J0604更 = False
        ' SQL文
        Dim sSQL As String = "select "

        ' Every column is aliased with a tb1_ prefix, and the reader below looks values up by
        ' these aliases, so renaming an alias here means changing the matching dataReader1 lookup
        ' too.
        sSQL = sSQL & " tb1.PKSEQ as tb1_PKSEQ"
        sSQL = sSQL & ",tb1.NENDO as tb1_NENDO"
        sSQL = sSQL & ",tb1.TUKI as tb1_TUKI"
        sSQL = sSQL & ",tb1.TCD as tb1_TCD"
        sSQL = sSQL & ",tb1.HCD as tb1_HCD"
        sSQL = sSQL & ",tb1.DIV as tb1_DIV"
        sSQL = sSQL & ",tb1.CHKKEY as tb1_CHKKEY"
        sSQL = sSQL & ",tb1.J5251 as tb1_J5251"
        sSQL = sSQL & ",tb1.J5252 as tb1_J5252"
        sSQL = sSQL & ",tb1.J5253 as tb1_J5253"
        sSQL = sSQL & ",tb1.J5291 as tb1_J5291"
        sSQL = sSQL & ",tb1.J5292 as tb1_J5292"
        sSQL = sSQL & ",tb1.J5293 as tb1_J5293"
        sSQL = sSQL & ",tb1.J5331 as tb1_J5331"
        sSQL = sSQL & ",tb1.J5332 as tb1_J5332"
        sSQL = sSQL & ",tb1.J5333 as tb1_J5333"
        sSQL = sSQL & ",tb1.J5441 as tb1_J5441"
        sSQL = sSQL & ",tb1.J5442 as tb1_J5442"
        sSQL = sSQL & ",tb1.J5443 as tb1_J5443"
        sSQL = sSQL & ",tb1.J5222 as tb1_J5222"
        sSQL = sSQL & ",tb1.J5232 as tb1_J5232"
        sSQL = sSQL & ",tb1.J5242 as tb1_J5242"
        sSQL = sSQL & ",tb1.J5301 as tb1_J5301"
        sSQL = sSQL & ",tb1.J5302 as tb1_J5302"
        sSQL = sSQL & ",tb1.J5303 as tb1_J5303"
        sSQL = sSQL & ",tb1.J5451 as tb1_J5451"
        sSQL = sSQL & ",tb1.J5452 as tb1_J5452"
        sSQL = sSQL & ",tb1.J5453 as tb1_J5453"
        sSQL = sSQL & ",tb1.J5321 as tb1_J5321"
        sSQL = sSQL & ",tb1.J5322 as tb1_J5322"
        sSQL = sSQL & ",tb1.J5323 as tb1_J5323"
        sSQL = sSQL & ",tb1.J5261 as tb1_J5261"
        sSQL = sSQL & ",tb1.J5262 as tb1_J5262"
        sSQL = sSQL & ",tb1.J5263 as tb1_J5263"
        sSQL = sSQL & ",tb1.J5471 as tb1_J5471"
        sSQL = sSQL & ",tb1.J5472 as tb1_J5472"
        sSQL = sSQL & ",tb1.J5473 as tb1_J5473"
        sSQL = sSQL & ",tb1.J5482 as tb1_J5482"
        sSQL = sSQL & ",tb1.J5483 as tb1_J5483"
        sSQL = sSQL & ",tb1.J5281 as tb1_J5281"
        sSQL = sSQL & ",tb1.J5282 as tb1_J5282"
        sSQL = sSQL & ",tb1.J5283 as tb1_J5283"
        sSQL = sSQL & ",tb1.J5371 as tb1_J5371"
        sSQL = sSQL & ",tb1.J5372 as tb1_J5372"
        sSQL = sSQL & ",tb1.J5373 as tb1_J5373"
        sSQL = sSQL & ",tb1.J5381 as tb1_J5381"
        sSQL = sSQL & ",tb1.J5382 as tb1_J5382"
        sSQL = sSQL & ",tb1.J5383 as tb1_J5383"
        sSQL = sSQL & ",tb1.J5391 as tb1_J5391"
        sSQL = sSQL & ",tb1.J5392 as tb1_J5392"
        sSQL = sSQL & ",tb1.J5393 as tb1_J5393"
        sSQL = sSQL & ",tb1.J5401 as tb1_J5401"
        sSQL = sSQL & ",tb1.J5402 as tb1_J5402"
        sSQL = sSQL & ",tb1.J5403 as tb1_J5403"
        sSQL = sSQL & ",tb1.J5411 as tb1_J5411"
        sSQL = sSQL & ",tb1.J5412 as tb1_J5412"
        sSQL = sSQL & ",tb1.J5413 as tb1_J5413"
        sSQL = sSQL & ",tb1.J5421 as tb1_J5421"
        sSQL = sSQL & ",tb1.J5422 as tb1_J5422"
        sSQL = sSQL & ",tb1.J5423 as tb1_J5423"
        sSQL = sSQL & ",tb1.J5431 as tb1_J5431"
        sSQL = sSQL & ",tb1.J5432 as tb1_J5432"
        sSQL = sSQL & ",tb1.J5433 as tb1_J5433"
        sSQL = sSQL & ",tb1.J5434 as tb1_J5434"

        ' Only JISY07041 is read; the later UPDATE writes back to this same table, matching rows
        ' by PKSEQ.
        sSQL = sSQL & " from JISY07041 as tb1"

        sSQL = sSQL & "  where tb1.NENDO = " & " '" & FiscalYear & "'" & " " '指定により連結は編集とする
        ' NENDO is compared as a quoted string, while TCD here and HCD below are inserted as bare
        ' numeric literals.
        sSQL = sSQL & " and " & " tb1.TCD = " & " " & PrefectureNumber.ToString & " "
        ' gikbn1 is written into the SQL as a literal, so it acts as a switch: 0 keeps only rows
        ' for InsurerNumber, and 1 keeps every row whose insurer has SEL = 1 in 保険者マスタ. Any other
        ' value matches neither branch and selects no rows.
        sSQL = sSQL & " and " & " " & "(" & "(tb1.HCD = " & " " & InsurerNumber.ToString & " " & " and " & "  " & gikbn1.ToString & " " & "= 0" & ")"
        ' The subquery looks up SEL for each candidate row by its own TCD and HCD, so each insurer
        ' is filtered against its own master entry.
        sSQL = sSQL & " or " & "(" & " (select SEL from 保険者マスタ where " & " TCD = tb1.TCD " & " and " & " HCD = tb1.HCD" & ")  = 1 " & " and " & "  " & gikbn1.ToString & "= 1" & ")" & ")"

        ' BETWEEN is inclusive, so HCD 300 and HCD 887 are both processed.
        sSQL = sSQL & "  and  tb1.HCD between 300 and 887 "


        Try
            dataReader1 = _database.ExecuteSql2(sSQL)      ' SQL実行

            ' With no matching rows the loop is skipped and the function still reports success.
            If dataReader1.HasRows Then             'データが取得できたとき

                While dataReader1.Read              ' 行取得

                    ' 更新先変数に取得項目をセット
                    Dim J5251 As Decimal = dataReader1("tb1_J5251")
                    ' Option Strict Off lets these Object values convert to Decimal implicitly; a
                    ' NULL column cannot convert, and that exception is rethrown by the Catch
                    ' block.
                    Dim J5252 As Decimal = dataReader1("tb1_J5252")
                    Dim J5291 As Decimal = dataReader1("tb1_J5291")
                    Dim J5292 As Decimal = dataReader1("tb1_J5292")
                    Dim J5331 As Decimal = dataReader1("tb1_J5331")
                    Dim J5332 As Decimal = dataReader1("tb1_J5332")
                    Dim J5441 As Decimal = dataReader1("tb1_J5441")
                    Dim J5442 As Decimal = dataReader1("tb1_J5442")
                    Dim J5242 As Decimal = dataReader1("tb1_J5242")
                    Dim J5321 As Decimal = dataReader1("tb1_J5321")
                    Dim J5322 As Decimal = dataReader1("tb1_J5322")
                    Dim J5281 As Decimal = dataReader1("tb1_J5281")
                    Dim J5282 As Decimal = dataReader1("tb1_J5282")
                    Dim J5391 As Decimal = dataReader1("tb1_J5391")
                    Dim J5392 As Decimal = dataReader1("tb1_J5392")
                    Dim J5421 As Decimal = dataReader1("tb1_J5421")
                    Dim J5422 As Decimal = dataReader1("tb1_J5422")
                    Dim J5431 As Decimal = dataReader1("tb1_J5431")
                    Dim J5432 As Decimal = dataReader1("tb1_J5432")

                    ' 計算項目の算出
                    Dim J5253 As Decimal = If(J5251 = 0, 0, _common.Round(J5252 / J5251, 12, enmRoundType.ROUND_DOWN))
                    ' Each ratio is 0 when its denominator is 0, otherwise it is truncated to 12
                    ' places; for example, J5292 = 2 and J5291 = 3 give 0.666666666666.
                    Dim J5293 As Decimal = If(J5291 = 0, 0, _common.Round(J5292 / J5291, 12, enmRoundType.ROUND_DOWN))
                    Dim J5333 As Decimal = If(J5331 = 0, 0, _common.Round(J5332 / J5331, 12, enmRoundType.ROUND_DOWN))
                    Dim J5443 As Decimal = If(J5441 = 0, 0, _common.Round(J5442 / J5441, 12, enmRoundType.ROUND_DOWN))
                    ' The amount is scaled by the ratio and rounded down to an integer; with J5242
                    ' = 1000 and J5253 = 0.666666666666 this gives 666, and J5222 is later written
                    ' as the remainder 334.
                    Dim J5232 As Decimal = _common.Round(J5242 * J5253, 0, enmRoundType.ROUND_DOWN)
                    ' Each split keeps its parts summing to the base: J5451 is the rounded-down
                    ' share and J5301 takes the rest of J5321, so J5451 + J5301 = J5321.
                    Dim J5451 As Decimal = _common.Round(J5321 * J5333, 0, enmRoundType.ROUND_DOWN)
                    Dim J5301 As Decimal = J5321 - J5451
                    Dim J5452 As Decimal = _common.Round(J5322 * J5333, 0, enmRoundType.ROUND_DOWN)
                    Dim J5302 As Decimal = J5322 - J5452
                    Dim J5471 As Decimal = _common.Round(J5281 * J5293, 0, enmRoundType.ROUND_DOWN)
                    ' This is three quarters of the scaled amount, rounded down; for J5282 = 1000
                    ' and J5293 = 0.5 it gives 375, J5262 becomes 500 - 375 = 125, and J5263
                    ' becomes 1000 - 375 - 125 = 500.
                    Dim J5472 As Decimal = _common.Round(J5282 * J5293 * 3 / 4, 0, enmRoundType.ROUND_DOWN)
                    Dim J5261 As Decimal = J5281 - J5471
                    Dim J5262 As Decimal = _common.Round(J5282 * J5293, 0, enmRoundType.ROUND_DOWN) - J5472
                    Dim J5263 As Decimal = J5282 - J5472 - J5262
                    ' The same J5443 ratio splits all four amounts J5391, J5392, J5421 and J5422,
                    ' each into a rounded-down share and its remainder.
                    Dim J5381 As Decimal = _common.Round(J5391 * J5443, 0, enmRoundType.ROUND_DOWN)
                    Dim J5371 As Decimal = J5391 - J5381
                    Dim J5382 As Decimal = _common.Round(J5392 * J5443, 0, enmRoundType.ROUND_DOWN)
                    Dim J5372 As Decimal = J5392 - J5382
                    Dim J5411 As Decimal = _common.Round(J5421 * J5443, 0, enmRoundType.ROUND_DOWN)
                    Dim J5401 As Decimal = J5421 - J5411
                    Dim J5412 As Decimal = _common.Round(J5422 * J5443, 0, enmRoundType.ROUND_DOWN)
                    Dim J5402 As Decimal = J5422 - J5412
                    ' This is the first amount's share of the two combined, with 0 when both sum
                    ' to 0; J5431 = 1 and J5432 = 3 give 0.25, and J5434 is later written as 0.75.
                    Dim J5433 As Decimal = If(J5431 + J5432 = 0, 0, _common.Round(J5431 / (J5431 + J5432), 12, enmRoundType.ROUND_DOWN))

                    ' Decimal values are concatenated straight into the SET list, so each
                    ' assignment carries the number as text in the statement.
                    sSQL = "UPDATE JISY07041 SET " '効率指数・成長指数
                    sSQL = sSQL & " J5253 =  " & J5253
                    sSQL = sSQL & ",J5293 =  " & J5293
                    sSQL = sSQL & ",J5333 =  " & J5333
                    sSQL = sSQL & ",J5443 =  " & J5443
                    sSQL = sSQL & ",J5222 =  " & J5242 - J5232
                    sSQL = sSQL & ",J5232 =  " & J5232
                    sSQL = sSQL & ",J5301 =  " & J5301
                    sSQL = sSQL & ",J5302 =  " & J5302
                    ' Total columns are not computed in advance but formed inline as the sum of
                    ' their two parts.
                    sSQL = sSQL & ",J5303 =  " & J5301 + J5302
                    sSQL = sSQL & ",J5451 =  " & J5451
                    sSQL = sSQL & ",J5452 =  " & J5452
                    sSQL = sSQL & ",J5453 =  " & J5451 + J5452
                    sSQL = sSQL & ",J5323 =  " & J5321 + J5322
                    sSQL = sSQL & ",J5261 =  " & J5261
                    sSQL = sSQL & ",J5262 =  " & J5263
                    sSQL = sSQL & ",J5263 =  " & J5261 + J5263
                    sSQL = sSQL & ",J5471 =  " & J5471
                    sSQL = sSQL & ",J5472 =  " & J5472
                    sSQL = sSQL & ",J5473 =  " & J5471 + J5472
                    sSQL = sSQL & ",J5482 =  " & J5262
                    sSQL = sSQL & ",J5483 =  " & J5262
                    sSQL = sSQL & ",J5283 =  " & J5281 + J5282
                    sSQL = sSQL & ",J5371 =  " & J5371
                    sSQL = sSQL & ",J5372 =  " & J5372
                    sSQL = sSQL & ",J5373 =  " & J5371 + J5372
                    sSQL = sSQL & ",J5381 =  " & J5381
                    sSQL = sSQL & ",J5382 =  " & J5382
                    sSQL = sSQL & ",J5383 =  " & J5381 + J5382
                    sSQL = sSQL & ",J5393 =  " & J5391 + J5392
                    sSQL = sSQL & ",J5401 =  " & J5401
                    sSQL = sSQL & ",J5402 =  " & J5402
                    sSQL = sSQL & ",J5403 =  " & J5401 + J5402
                    sSQL = sSQL & ",J5411 =  " & J5411
                    sSQL = sSQL & ",J5412 =  " & J5412
                    sSQL = sSQL & ",J5413 =  " & J5411 + J5412
                    sSQL = sSQL & ",J5423 =  " & J5421 + J5422
                    sSQL = sSQL & ",J5433 =  " & J5433
                    ' The second share is written as the complement of J5433, so the pair always
                    ' adds to 1.
                    sSQL = sSQL & ",J5434 =  " & 1 - J5433
                    ' PKSEQ from the row currently under the reader identifies the single row to
                    ' update.
                    sSQL = sSQL + (" where PKSEQ = " & dataReader1("tb1_PKSEQ") & ";")

                    ' Each row is written by its own statement while the reader is still open on
                    ' the result set.
                    _database.ExecuteSql(sSQL)     ' SQL実行

                End While

            End If

            ' Success is reported only after every selected row has had its UPDATE executed.
            J0604更 = True
            ' Exiting here still runs the Finally block, so the reader is disposed on success as
            ' well as on failure.
            Exit Function

        Catch ex As Exception
            ' 再スロー
            Throw New System.Exception("J0604更 " & ex.Message, ex)

        Finally
            ' The check covers the case where ExecuteSql2 throws before the reader is assigned.
            If dataReader1 IsNot Nothing Then
                dataReader1.Dispose()
            End If
        End Try

    End Function

End Class
