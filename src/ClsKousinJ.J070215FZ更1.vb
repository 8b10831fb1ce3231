' Recomputes and writes back derived amounts for each JISY08KF721 row of kind 7215Z in the current
' fiscal year and prefecture. J070215FZ更1 reads the matching rows and looks up values in
' JISY08F21F that share the row's NENDO, TCD, HCD and DIV. It also takes a rate from 基礎率, then
' issues one UPDATE per row keyed by PKSEQ. FiscalYear, PrefectureNumber and InsurerNumber feed
' the filter, so they must be set before the call.
Option Explicit On

Imports System.Data.Odbc

Partial Public Class ClsKousinJ

    Public Function J070215FZ更1(ByVal gikbn1 As Integer) As Boolean

        Dim dr As OdbcDataReader = Nothing

        Dim sql As String
        Dim sqlup As String

        J070215FZ更1 = False

        sql = "select "
        sql += " tb1.PKSEQ as tb1_PKSEQ" '読込順序
        sql += ",tb1.NENDO as tb1_NENDO" '年度
        sql += ",tb1.TUKI as tb1_TUKI" '月
        sql += ",tb1.TCD as tb1_TCD" '都道府県コード
        sql += ",tb1.HCD as tb1_HCD" '保険者コード
        sql += ",tb1.DIV as tb1_DIV" '行番号
        sql += ",tb1.KBN as tb1_KBN" '行識別情報
        sql += ",tb1.CHKKEY as tb1_CHKKEY" 'チェック用キー項目
        sql += ",tb1.J0001 as tb1_J0001" '１人当たり医療費(1)
        sql += ",tb1.J0002 as tb1_J0002" '１人当たり査定点数(2)
        sql += ",tb1.J0003 as tb1_J0003" '１人当たり再審査返戻点数(3)
        sql += ",tb1.J0004 as tb1_J0004" '１人当たり再審査査定点数(4)
        sql += ",tb1.J0010 as tb1_J0010" 'うち食事生活(10)
        sql += ",tb1.J0011 as tb1_J0011" '請求点数(11)
        sql += ",tb1.J0012 as tb1_J0012" '返戻点数(12)
        sql += ",tb1.J0013 as tb1_J0013" '査定点数(13)
        sql += ",tb1.J0014 as tb1_J0014" '再請求点数(14)
        sql += ",tb1.J0015 as tb1_J0015" '返戻点数(再・査)(15)
        sql += ",tb1.J0016 as tb1_J0016" '査定点数(再・査)(16)
        sql += ",tb1.J0017 as tb1_J0017" '費用額(17)
        sql += ",tb1.J0018 as tb1_J0018" '給付費(18)
        sql += ",tb1.J0019 as tb1_J0019" '一部負担(19)
        sql += " from JISY08KF721 as tb1"
        ' With gikbn1 = 0 only the row for InsurerNumber matches; with 1, every insurer whose
        ' 保険者マスタ SEL is 1 matches. Any other gikbn1 makes both OR branches false, so no rows are
        ' read. The HCD range 300–887 and KBN '7215Z' apply in both cases.
        sql += "  where tb1.NENDO =  '" & FiscalYear & "'  and  tb1.TCD =  " & PrefectureNumber.ToString & "  and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0) or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1))  and  tb1.HCD between 300 and 887  and  tb1.KBN = '7215Z' "

        Try
            dr = _database.ExecuteSql2(sql)

            If dr.HasRows Then
                While dr.Read

                    Dim wNyugaku As Date
                    Dim w1_J0011 As Decimal '請求点数'
                    Dim w1_J0012 As Decimal '返戻点数'
                    Dim w1_J0014 As Decimal '再請求点数'
                    Dim w1_J0015 As Decimal '返戻点数(再・査)'
                    Dim w1_J0016 As Decimal '査定点数(再・査)'
                    Dim w1_J0017 As Decimal '費用額
                    Dim w1_J0018 As Decimal '給付費'
                    Dim wTouki As Decimal
                    Dim wJ0019_01_15 As Decimal
                    Dim wJ0019_16_30 As Decimal
                    Dim wJ0019_Other As Decimal
                    Dim w1_J0019 As Decimal '一部負担'

                    ' Holds NENDO, which is used only as the 年度 key for the 基礎率 lookup below.
                    wNyugaku = dr("tb1_NENDO")

                    w1_J0011 = dr("tb1_J0011") '請求点数(11)
                    w1_J0012 = dr("tb1_J0012") '返戻点数(12)
                    w1_J0014 = dr("tb1_J0014") '再請求点数(14)
                    w1_J0015 = dr("tb1_J0015") '返戻点数(再・査)(15)
                    w1_J0016 = dr("tb1_J0016") '査定点数(再・査)(16)

                    '費用額(17)
                    w1_J0017 = Refer2("JISY08F21F", "J0017", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "DIV" & " = " & dr("tb1_DIV"), "")

                    '給付費(18)
                    w1_J0018 = _common.Round((w1_J0011 - w1_J0014) * w1_J0017, 0, enmRoundType.ROUND_DOWN)

                    ' Rate for 区分コード 13 of the row's year; only the DIV 01–15 formula uses it.
                    wTouki = Refer2("基礎率", "率", "年度 = '" & wNyugaku & "' And 区分コード = 13", "")

                    ' All three candidates are computed for every row, and the DIV check picks
                    ' one. Example: J0018 1200 and rate 0.1 give 960 + 120 = 1080.
                    wJ0019_01_15 = _common.Round(w1_J0018 * 8 / 10, 0, enmRoundType.ROUND_DOWN) + _common.Round(w1_J0018 * wTouki, 0, enmRoundType.ROUND_DOWN)
                    ' Example: J0011 − J0014 = 800, so 640 + J0016 40 = 680, and 680 / 800 = 0.85
                    ' (rounded to 8 places) × 1200 = 1020. A zero difference yields 0 instead of
                    ' dividing.
                    wJ0019_16_30 = _common.Round(If(w1_J0011 - w1_J0014 = 0, 0, _common.Round((_common.Round((w1_J0011 - w1_J0014) * 8 / 10, 0, enmRoundType.ROUND_DOWN) + w1_J0016) / (w1_J0011 - w1_J0014), 8, enmRoundType.ROUND_OFF) * w1_J0018), 0, enmRoundType.ROUND_DOWN)
                    ' Example: J0012 50 × J0017 1.5 = 75, rounded down.
                    wJ0019_Other = _common.Round(w1_J0012 * w1_J0017, 0, enmRoundType.ROUND_DOWN)

                    ' DIV is compared with the two-digit strings "01"–"15" and "16"–"30"; anything
                    ' outside both ranges takes the other formula.
                    If dr("tb1_DIV") >= "01" And dr("tb1_DIV") <= "15" Then
                        w1_J0019 = wJ0019_01_15
                    ElseIf dr("tb1_DIV") >= "16" And dr("tb1_DIV") <= "30" Then
                        w1_J0019 = wJ0019_16_30
                    Else
                        'その他全て
                        w1_J0019 = wJ0019_Other
                    End If

                    sqlup = "UPDATE JISY08KF721 SET "
                    ' J0001–J0004 and J0010 are copied from the matching JISY08F21F row as quoted
                    ' text. Appending "" turns a Nothing result into an empty string, and single
                    ' quotes are doubled so the literal stays valid.
                    sqlup += " J0001 =  '" & (Refer("JISY08F21F", "J0001", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "DIV" & " = " & dr("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    sqlup += ",J0002 =  '" & (Refer("JISY08F21F", "J0002", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "DIV" & " = " & dr("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    sqlup += ",J0003 =  '" & (Refer("JISY08F21F", "J0003", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "DIV" & " = " & dr("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    sqlup += ",J0004 =  '" & (Refer("JISY08F21F", "J0004", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "DIV" & " = " & dr("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    sqlup += ",J0010 =  '" & (Refer("JISY08F21F", "J0010", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "DIV" & " = " & dr("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    ' Subtraction binds tighter than &, so the number is formed first, for example
                    ' 1000 − 50 − 200 − 30 = 720.
                    sqlup += ",J0013 =  " & w1_J0011 - w1_J0012 - w1_J0014 - w1_J0015
                    sqlup += ",J0017 =  " & w1_J0017
                    sqlup += ",J0018 =  " & w1_J0018
                    sqlup += ",J0019 =  " & w1_J0019

                    ' Each row is updated through its own PKSEQ while the reader is still open.
                    sqlup += " where PKSEQ = " & dr("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(sqlup)
                End While
            End If

            ' Reached only after every row is processed, including when no rows matched.
            J070215FZ更1 = True

        Catch ex As System.Exception
            ' Prefixes the method name and keeps the original exception as the inner exception.
            Throw New Exception("J070215FZ更1 " & ex.Message, ex)
        Finally
            ' Closes the reader on both success and failure.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try

    End Function

End Class
