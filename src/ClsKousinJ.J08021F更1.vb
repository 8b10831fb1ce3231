' Recomputes figures in JISY09F21 for the current FiscalYear and PrefectureNumber, limited to HCD
' 300 to 887. gikbn1 = 0 selects only InsurerNumber's rows, and gikbn1 = 1 selects every HCD whose
' 保険者マスタ row has SEL = 1. For each row read, it looks up values in JISY08F221 and 基礎率, derives
' J0013, J0017, J0018 and J0019, and copies five text columns. Each row is written back by its own
' UPDATE keyed on PKSEQ while the reader is still open.
Imports System.Data.Odbc

Partial Public Class ClsKousinJ
    Public Function J08021F更1(gikbn1 As Integer) As Boolean
        Dim dbR As OdbcDataReader = Nothing
        Dim ret As Boolean = False
        Dim Sql As String = ""
        Dim SqlU As String
        Sql = "select "
        Sql += " tb1.PKSEQ as tb1_PKSEQ"
        Sql += ",tb1.NENDO as tb1_NENDO"
        Sql += ",tb1.TUKI as tb1_TUKI"
        Sql += ",tb1.TCD as tb1_TCD"
        Sql += ",tb1.HCD as tb1_HCD"
        Sql += ",tb1.DIV as tb1_DIV"
        Sql += ",tb1.CHKKEY as tb1_CHKKEY"
        Sql += ",tb1.J0001 as tb1_J0001"
        Sql += ",tb1.J0002 as tb1_J0002"
        Sql += ",tb1.J0003 as tb1_J0003"
        Sql += ",tb1.J0004 as tb1_J0004"
        Sql += ",tb1.J0010 as tb1_J0010"
        Sql += ",tb1.J0011 as tb1_J0011"
        Sql += ",tb1.J0012 as tb1_J0012"
        Sql += ",tb1.J0013 as tb1_J0013"
        Sql += ",tb1.J0014 as tb1_J0014"
        Sql += ",tb1.J0015 as tb1_J0015"
        Sql += ",tb1.J0016 as tb1_J0016"
        Sql += ",tb1.J0017 as tb1_J0017"
        Sql += ",tb1.J0018 as tb1_J0018"
        Sql += ",tb1.J0019 as tb1_J0019"
        Sql += " from JISY09F21 as tb1"
        ' gikbn1 is spliced into both OR branches, so any value other than 0 or 1 matches no row
        ' and the method just returns True.
        Sql += "  where tb1.NENDO =  '" & FiscalYear & "' " _
        & " and  tb1.TCD =  " & PrefectureNumber.ToString & " " _
        & " and  ((tb1.HCD =  " & InsurerNumber.ToString & " " _
        & " and   " & gikbn1.ToString & " = 0)" _
        & " or ( (select SEL from 保険者マスタ where " _
        & " TCD = tb1.TCD " _
        & " and  HCD = tb1.HCD)  = 1 " _
        & " and   " & gikbn1.ToString & "= 1))" _
        & " and  tb1.HCD between 300 and 887 "
        Try
            dbR = _database.ExecuteSql2(Sql)
            If dbR.HasRows Then
                ' Reads until Read returns False, so each selected row is updated exactly once.
                Do Until dbR.Read <> True
                    Dim wNENDO As Date = dbR("tb1_NENDO")
                    Dim w人数 As Decimal = dbR("tb1_J0011")
                    Dim w検体数 As Decimal = dbR("tb1_J0012")
                    Dim w要精検est As Decimal = dbR("tb1_J0014")

                    Dim w見込み数est As Decimal = dbR("tb1_J0015")
                    Dim w精検人数est As Decimal = dbR("tb1_J0016")
                    ' The rate is taken from the JISY08F221 row with the same NENDO, TCD, HCD and
                    ' DIV and rounded to 4 places. It is written back as J0017 and feeds the three
                    ' rates below.
                    Dim w率est As Decimal = _common.Round(Refer2("JISY08F221", "J0017", _
                    "NENDO = '" & dbR("tb1_NENDO") & "'" _
    & " And " & "TCD" & " = " & dbR("tb1_TCD") _
    & " And " & "HCD" & " = " & dbR("tb1_HCD") _
    & " And " & "DIV" & " = " & dbR("tb1_DIV"), ""), 4, enmRoundType.ROUND_OFF)
                    Dim w率est再計算 As Decimal
                    '率est再計算=ROUND(AB10*(M10-Q10),0)'要精検数を再計算
                    w率est再計算 = _common.Round((w人数 - w要精検est) * w率est, 0, enmRoundType.ROUND_DOWN)
                    ' The zero check prevents division by zero. Example: (90 × 8 / 10 truncated to
                    ' 72, plus 精検人数est 18) / 90 = 1, times 11 gives 11.
                    Dim w精検人数est再計 As Decimal = If((w人数 - w要精検est) = 0, 0, _common.Round(_common.Round((_common.Round((w人数 - w要精検est) * 8 / 10, 0, enmRoundType.ROUND_DOWN) + w精検人数est) / (w人数 - w要精検est), 8, enmRoundType.ROUND_OFF) * w率est再計算, 0, enmRoundType.ROUND_DOWN))

                    ' Example: 検体数 50 × 0.1234 = 6.17, truncated to 6.
                    Dim w修正率 As Decimal = _common.Round(w検体数 * w率est, 0, enmRoundType.ROUND_DOWN)

                    Dim w基礎率est As Decimal = _common.Round(Refer2("基礎率", "率",
                    "年度 = '" & wNENDO & "'" &
                    " And 区分コード = 13", ""), 8, enmRoundType.ROUND_OFF)

                    ' Each part is truncated separately. Example: 11 × 8 / 10 = 8.8 → 8, and 11 ×
                    ' 基礎率 0.5 = 5.5 → 5, total 13.
                    Dim w計画精検est As Decimal = _common.Round(w率est再計算 * 8 / 10, 0, enmRoundType.ROUND_DOWN) + _common.Round(w率est再計算 * w基礎率est, 0, enmRoundType.ROUND_DOWN)

                    Dim wJ0019 As Decimal
                    ' DIV is compared as text, so the ranges hold for two-digit codes. "01"–"15"
                    ' takes the planned figure, "16"–"30" the recomputed one, and anything else
                    ' 修正率.
                    wJ0019 = If(dbR("tb1_DIV") >= "01" And dbR("tb1_DIV") <= "15", w計画精検est,
                     If((dbR("tb1_DIV") >= "16" And dbR("tb1_DIV") <= "30"), w精検人数est再計, w修正率))

                    SqlU = "UPDATE JISY09F21 SET "
                    ' Each text value is passed through QuoteLiteralText so embedded single quotes
                    ' don't end the SQL literal.
                    SqlU += " J0001 = " _
                    & " '" & QuoteLiteralText(Refer("JISY08F221", "J0001", _
                    "NENDO = '" & dbR("tb1_NENDO") & "'" _
                    & " And " & "TCD" & " = " & dbR("tb1_TCD") _
                    & " And " & "HCD" & " = " & dbR("tb1_HCD") _
                    & " And " & "DIV" & " = " & dbR("tb1_DIV"), "")) & "'"
                    SqlU += ",J0002 = " _
                    & " '" & QuoteLiteralText(Refer("JISY08F221", "J0002", _
                    "NENDO = '" & dbR("tb1_NENDO") & "'" _
                    & " And " & "TCD" & " = " & dbR("tb1_TCD") _
                    & " And " & "HCD" & " = " & dbR("tb1_HCD") _
                    & " And " & "DIV" & " = " & dbR("tb1_DIV"), "")) & "'"
                    SqlU += ",J0003 = " _
                    & " '" & QuoteLiteralText(Refer("JISY08F221", "J0003", _
                    "NENDO = '" & dbR("tb1_NENDO") & "'" _
                    & " And " & "TCD" & " = " & dbR("tb1_TCD") _
                    & " And " & "HCD" & " = " & dbR("tb1_HCD") _
                    & " And " & "DIV" & " = " & dbR("tb1_DIV"), "")) & "'"
                    SqlU += ",J0004 = " _
                    & " '" & QuoteLiteralText(Refer("JISY08F221", "J0004", _
                    "NENDO = '" & dbR("tb1_NENDO") & "'" _
                    & " And " & "TCD" & " = " & dbR("tb1_TCD") _
                    & " And " & "HCD" & " = " & dbR("tb1_HCD") _
                    & " And " & "DIV" & " = " & dbR("tb1_DIV"), "")) & "'"
                    SqlU += ",J0010 = " _
                    & " '" & QuoteLiteralText(Refer("JISY08F221", "J0010", _
                    "NENDO = '" & dbR("tb1_NENDO") & "'" _
                    & " And " & "TCD" & " = " & dbR("tb1_TCD") _
                    & " And " & "HCD" & " = " & dbR("tb1_HCD") _
                    & " And " & "DIV" & " = " & dbR("tb1_DIV"), "")) & "'"
                    ' Example: 100 − 50 − 10 − 5 = 35.
                    SqlU += ",J0013 = " _
                    & " " & (w人数 - w検体数 - w要精検est - w見込み数est)
                    SqlU += ",J0017 = " _
                    & " " & (w率est)
                    SqlU += ",J0018 = " _
                    & " " & (w率est再計算)
                    SqlU += ",J0019 = " _
                    & " " & (wJ0019)
                    SqlU += " where PKSEQ = " & dbR("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(SqlU)
                Loop
            End If
            ' Exceptions are rethrown, so the method either returns True or throws.
            ret = True
        Catch ex As Exception
            ' The method name is prefixed, and the original exception is kept as the inner
            ' exception.
            Throw New Exception("J08021F更1 " + ex.Message, ex)
        Finally
            If dbR IsNot Nothing Then
                dbR.Dispose()
            End If
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' Doubles each single quote so the value can sit inside a quoted SQL literal.
    ''' </summary>
    Private Shared Function QuoteLiteralText(value As Object) As String
        Return Convert.ToString(value).Replace("'", "''")
    End Function
End Class
