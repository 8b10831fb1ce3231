' Recomputes the amount columns of each selected HENY102F21 row and writes them back to that row.
' One query picks rows for the fiscal year, prefecture and insurer scope. For each row, DIV is
' mapped to a partner division DIV5 and a flag KAI, which choose whether partner values come from
' HENY09F21 or HENY092F21. Those values, plus a rate from 基礎率, feed the amounts, and each row is
' saved by its own UPDATE keyed on PKSEQ.
Option Explicit On

Imports System.Data.Odbc
Partial Public Class ClsKousinH


    '-------------------------------------------------------------------------------
    '　機能：H092FZ更1データ更新
    '　引数：
    '　戻値：True-正常、False-エラー
    '-------------------------------------------------------------------------------
    Public Function H092FZ更1(ByVal gikbn1 As Integer) As Boolean

        Dim myReader2 As OdbcDataReader = Nothing
        ' The result becomes True only after every selected row is updated. Any exception leaves
        ' through the rethrow in Catch, so callers get True or an exception.
        H092FZ更1 = False

        'STEP1 更新処理
        Dim SQLcmd As String = "select "
        '------- SELECT Fields -------
        SQLcmd += " tb1.PKSEQ as tb1_PKSEQ"
        SQLcmd += ",tb1.NENDO as tb1_NENDO"
        SQLcmd += ",tb1.TUKI as tb1_TUKI"
        SQLcmd += ",tb1.TCD as tb1_TCD"
        SQLcmd += ",tb1.HCD as tb1_HCD"
        SQLcmd += ",tb1.DIV as tb1_DIV"
        SQLcmd += ",tb1.DIV8 as tb1_DIV8"
        SQLcmd += ",tb1.CHKKEY as tb1_CHKKEY"
        SQLcmd += ",tb1.H0001 as tb1_H0001"
        SQLcmd += ",tb1.H0002 as tb1_H0002"
        SQLcmd += ",tb1.H0003 as tb1_H0003"
        SQLcmd += ",tb1.H0004 as tb1_H0004"
        SQLcmd += ",tb1.H0010 as tb1_H0010"
        SQLcmd += ",tb1.H0011 as tb1_H0011"
        SQLcmd += ",tb1.H0012 as tb1_H0012"
        SQLcmd += ",tb1.H0013 as tb1_H0013"
        SQLcmd += ",tb1.H0014 as tb1_H0014"
        SQLcmd += ",tb1.H0015 as tb1_H0015"
        SQLcmd += ",tb1.H0016 as tb1_H0016"
        SQLcmd += ",tb1.H0017 as tb1_H0017"
        SQLcmd += ",tb1.H0018 as tb1_H0018"
        SQLcmd += ",tb1.H0019 as tb1_H0019"
        SQLcmd += ",tb1.入力フラグ as tb1_入力フラグ"
        '------- FROM Tables -------
        SQLcmd += " from HENY102F21 as tb1"
        ' gikbn1 is pasted into the SQL, so the database picks the branch. With 0, only
        ' InsurerNumber's rows match. With 1, only insurers whose 保険者マスタ row for the same TCD and
        ' HCD has SEL = 1 match. Any other value matches nothing. The HCD range 300–887 applies in
        ' every case.
        SQLcmd += "  where tb1.NENDO =  " & "'" & FiscalYear & "'" & " " _
               & " and  tb1.TCD =  " & PrefectureNumber.ToString _
               & "  and  " _
               & "((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0)" _
               & " or ( (select SEL from 保険者マスタ where " _
               & " TCD = tb1.TCD " _
               & " and " _
               & " HCD = tb1.HCD) " _
               & " = 1 " _
               & " and   " & gikbn1.ToString & "= 1)) " _
               & " and  tb1.HCD between 300 and 887 "

        Try
            myReader2 = _database.ExecuteSql2(SQLcmd)
            If myReader2.HasRows Then

                Do While myReader2.Read
                    'DIV
                    Dim wk_DIV As Decimal = myReader2.Item("tb1_DIV")

                    'DIV5
                    Dim wk_DIV5 As Decimal
                    ' DIV in 1–6, 16–21, 31–36 or 46–51 adds 9, and any other DIV subtracts 6. For
                    ' example, a DIV of 3 gives DIV5 12, and a DIV of 10 gives DIV5 4.
                    wk_DIV5 = CDec(If(CBool((myReader2.Item("tb1_DIV") >= "1" And myReader2.Item("tb1_DIV") <= "6") _
                                 Or (myReader2.Item("tb1_DIV") >= "16" And myReader2.Item("tb1_DIV") <= "21") _
                                 Or (myReader2.Item("tb1_DIV") >= "31" And myReader2.Item("tb1_DIV") <= "36") _
                                 Or (myReader2.Item("tb1_DIV") >= "46" And myReader2.Item("tb1_DIV") <= "51")),
                                 myReader2.Item("tb1_DIV") + 9,
                                 myReader2.Item("tb1_DIV") - 6))

                    'KAI
                    Dim wk_KAI As Decimal
                    ' KAI tests the same four ranges: 0 inside them, 1 outside. So DIV 3 reads
                    ' from HENY09F21 and DIV 10 from HENY092F21 in every partner lookup below.
                    wk_KAI = New Decimal(If(CBool((myReader2.Item("tb1_DIV") >= "1" And myReader2.Item("tb1_DIV") <= "6") _
                                 Or (myReader2.Item("tb1_DIV") >= "16" And myReader2.Item("tb1_DIV") <= "21") _
                                 Or (myReader2.Item("tb1_DIV") >= "31" And myReader2.Item("tb1_DIV") <= "36") _
                                 Or (myReader2.Item("tb1_DIV") >= "46" And myReader2.Item("tb1_DIV") <= "51")),
                                 0,
                                 1))

                    Dim wk入力フラグ As String
                    If wk_KAI = 0 Then
                        ' The partner row is found by NENDO, TCD, HCD and DIV = DIV5. Its H0001 is
                        ' written back as H0001 and also acts as a presence test on the next step.
                        wk入力フラグ = Refer("HENY09F21", "H0001", "NENDO = '" & myReader2.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader2.Item("tb1_TCD") & " And " & "HCD" & " = " & myReader2.Item("tb1_HCD") & " And " & "DIV" & " = " & wk_DIV5, "")
                    Else
                        wk入力フラグ = Refer("HENY092F21", "H0001", "NENDO = '" & myReader2.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader2.Item("tb1_TCD") & " And " & "HCD" & " = " & myReader2.Item("tb1_HCD") & " And " & "DIV" & " = " & wk_DIV5, "")
                    End If
                    '入力フラグ　未入力
                    Dim wk_入力フラグ As Decimal
                    ' An empty H0001 forces the flag to 0, so the amounts below are computed.
                    ' Otherwise the row's stored 入力フラグ is kept, and a nonzero flag makes every
                    ' amount reuse the stored H0018 or H0019.
                    If wk入力フラグ = "" Then wk_入力フラグ = 0 Else wk_入力フラグ = myReader2.Item("tb1_入力フラグ")

                    '取得
                    Dim wk_標準負担額 As Decimal = myReader2.Item("tb1_H0011")
                    Dim wk_一部負担金 As Decimal = myReader2.Item("tb1_H0012")
                    Dim w32特別療養費 As Decimal = myReader2.Item("tb1_H0014")
                    Dim wk_食事療養費 As Decimal = myReader2.Item("tb1_H0015")
                    Dim wk_生活療養費 As Decimal = myReader2.Item("tb1_H0016")

                    '現金給付率
                    Dim w19現金給付率 As Decimal = _commonHelper.Round(If(wk_KAI = 0, Refer2("HENY09F21", "H0017", "NENDO = '" & myReader2.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader2.Item("tb1_TCD") & " And " & "HCD" & " = " & myReader2.Item("tb1_HCD") & " And " & "DIV" & " = " & wk_DIV5, ""),
                                                Refer2("HENY092F21", "H0017", "NENDO = '" & myReader2.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader2.Item("tb1_TCD") & " And " & "HCD" & " = " & myReader2.Item("tb1_HCD") & " And " & "DIV" & " = " & wk_DIV5, "")), 4, enmRoundType.ROUND_OFF)

                    '計算用率
                    Dim w計算用率 As Decimal = _commonHelper.Round(Refer2("基礎率", "率", "年度 = '" & FiscalYear & "' And 区分コード = 05", ""), 4, enmRoundType.ROUND_OFF)
                    ' With flag 0, the cash rate is the partner's H0017 rounded to 4 places. 計算用率
                    ' is the 基礎率 rate for FiscalYear with 区分コード 05, the same for every row.
                    ' Example: H0011 10000, H0014 2000 and rate 0.7 give H0018 5600. 付加金額 takes
                    ' rounddown(8000 × 8/10) = 6400, adds H0016 300, divides by 8000 for 0.8375,
                    ' then multiplies by 5600, giving 4690. A zero base skips the division and
                    ' gives 0.
                    Dim w20現金給費用額 As Decimal = CDec(If(wk_入力フラグ = 0, _commonHelper.Round((wk_標準負担額 - w32特別療養費) * w19現金給付率, 0, enmRoundType.ROUND_DOWN), myReader2.Item("tb1_H0018")))

                    'w21付加金額
                    Dim w21付加金額 As Decimal = CDec(If(wk_入力フラグ = 0,
                          _commonHelper.Round(If((wk_標準負担額 - w32特別療養費) <> 0, (_commonHelper.Round((((_commonHelper.Round((wk_標準負担額 - w32特別療養費) * 8 / 10, 0, enmRoundType.ROUND_DOWN) + wk_生活療養費) / (wk_標準負担額 - w32特別療養費))), 4, enmRoundType.ROUND_DOWN) * w20現金給費用額), 0), 0, enmRoundType.ROUND_DOWN),
                          myReader2.Item("tb1_H0019")))

                    '一部負担金額
                    Dim w一部負担金額 As Decimal = CDec(If(wk_入力フラグ = 0,
                          _commonHelper.Round(wk_一部負担金 * w19現金給付率, 0, enmRoundType.ROUND_DOWN),
                          myReader2.Item("tb1_H0019")))

                    '総計
                    Dim w総計2 As Decimal = CDec(If(wk_入力フラグ = 0,
                          _commonHelper.Round(w20現金給費用額 * 8 / 10, 0, enmRoundType.ROUND_DOWN) + _commonHelper.Round(w20現金給費用額 * w計算用率, 0, enmRoundType.ROUND_DOWN),
                          myReader2.Item("tb1_H0019")))

                    'H0019 区分別
                    Dim w更新H0019 As Decimal = If(CBool(myReader2.Item("tb1_DIV") >= "31" And myReader2.Item("tb1_DIV") <= "60"), w一部負担金額,
                          If(CBool(myReader2.Item("tb1_DIV") >= "16" And myReader2.Item("tb1_DIV") <= "30"), w21付加金額, w総計2))

                    '更新
                    SQLcmd = "UPDATE HENY102F21 SET "
                    ' H0019 depends on DIV. DIV 31–60 gets 一部負担金額, which is H0012 × cash rate,
                    ' rounded down. DIV 16–30 gets 付加金額. Any other DIV gets rounddown(H0018 ×
                    ' 8/10) + rounddown(H0018 × 計算用率); with 5600 and 0.1 that is 4480 + 560 =
                    ' 5040.
                    SQLcmd += " DIV8 =  " & wk_DIV5
                    SQLcmd += ",H0001 =  " & "'" & wk入力フラグ & "'"

                    ' H0002, H0003, H0004 and H0010 come from the partner table chosen by KAI.
                    ' Single quotes are doubled so each value stays inside its SQL literal.
                    SQLcmd += ",H0002 =  " & "'" & Replace(If(wk_KAI = 0, Refer("HENY09F21", "H0002", "NENDO = '" & myReader2.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader2.Item("tb1_TCD") & " And " & "HCD" & " = " & myReader2.Item("tb1_HCD") & " And " & "DIV" & " = " & wk_DIV5, ""),
                                                      Refer("HENY092F21", "H0002", "NENDO = '" & myReader2.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader2.Item("tb1_TCD") & " And " & "HCD" & " = " & myReader2.Item("tb1_HCD") & " And " & "DIV" & " = " & wk_DIV5, "")), "'", "''") & "'"

                    SQLcmd += ",H0003 =  " & "'" & Replace(If(wk_KAI = 0, Refer("HENY09F21", "H0003", "NENDO = '" & myReader2.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader2.Item("tb1_TCD") & " And " & "HCD" & " = " & myReader2.Item("tb1_HCD") & " And " & "DIV" & " = " & wk_DIV5, ""),
                                                      Refer("HENY092F21", "H0003", "NENDO = '" & myReader2.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader2.Item("tb1_TCD") & " And " & "HCD" & " = " & myReader2.Item("tb1_HCD") & " And " & "DIV" & " = " & wk_DIV5, "")), "'", "''") & "'"

                    SQLcmd += ",H0004 =  " & "'" & Replace(If(wk_KAI = 0, Refer("HENY09F21", "H0004", "NENDO = '" & myReader2.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader2.Item("tb1_TCD") & " And " & "HCD" & " = " & myReader2.Item("tb1_HCD") & " And " & "DIV" & " = " & wk_DIV5, ""),
                                                      Refer("HENY092F21", "H0004", "NENDO = '" & myReader2.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader2.Item("tb1_TCD") & " And " & "HCD" & " = " & myReader2.Item("tb1_HCD") & " And " & "DIV" & " = " & wk_DIV5, "")), "'", "''") & "'"

                    ' After H0010, H0013 gets this row's H0011 − H0012 − H0014 − H0015, for
                    ' example 10000 − 1500 − 2000 − 500 = 6000.
                    SQLcmd += ",H0010 =  " & "'" & Replace(If(wk_KAI = 0, Refer("HENY09F21", "H0010", "NENDO = '" & myReader2.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader2.Item("tb1_TCD") & " And " & "HCD" & " = " & myReader2.Item("tb1_HCD") & " And " & "DIV" & " = " & wk_DIV5, ""),
                                                      Refer("HENY092F21", "H0010", "NENDO = '" & myReader2.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader2.Item("tb1_TCD") & " And " & "HCD" & " = " & myReader2.Item("tb1_HCD") & " And " & "DIV" & " = " & wk_DIV5, "")), "'", "''") & "'"

                    'H0013  =  普通収入額
                    SQLcmd += ",H0013 =  " & wk_標準負担額 - wk_一部負担金 - w32特別療養費 - wk_食事療養費

                    ' The rate is rounded the same way as in the calculations. H0018 is rounded
                    ' down to a whole number, and that also applies to a stored value passed
                    ' through.
                    SQLcmd += ",H0017 =  " & _commonHelper.Round(w19現金給付率, 4, enmRoundType.ROUND_OFF)
                    SQLcmd += ",H0018 =  " & _commonHelper.Round(w20現金給費用額, 0, enmRoundType.ROUND_DOWN)
                    SQLcmd += ",H0019 =  " & w更新H0019
                    ' Rows whose partner H0001 was empty are saved with 入力フラグ 0.
                    SQLcmd += ",入力フラグ =  " & wk_入力フラグ

                    SQLcmd += " where PKSEQ = " & myReader2.Item("tb1_PKSEQ") & ";"

                    ' Each UPDATE runs at once inside the read loop, while myReader2 is still
                    ' open.
                    _database.ExecuteSql(SQLcmd)

                Loop
            End If

            H092FZ更1 = True

        Catch ex As Exception
            ' The function name is prefixed to the message, and the original exception is kept as
            ' the inner exception.
            Throw New Exception("H092FZ更1 " & ex.Message, ex)
        Finally
            ' The reader is disposed after both success and failure.
            If myReader2 IsNot Nothing Then myReader2.Dispose()
        End Try

    End Function

End Class
