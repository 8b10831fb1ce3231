' Recomputes and writes back the derived premium columns of JISY08F31A for the current FiscalYear
' and PrefectureNumber, limited to HCD values 1 to 299. For each selected row it pulls J0017 and
' the text columns J0001–J0004 and J0010 from the JISY08F111 row with the same NENDO, TCD, HCD and
' DIV, and a rate from 基礎率. It then computes the amounts and issues one UPDATE per row, keyed by
' PKSEQ, while the reader is still open. Any error is rethrown with the method name prefixed.
Option Strict Off
Option Explicit On

Imports System.Data.Odbc

Partial Public Class ClsKousinJ

    ''' <summary>
    ''' gikbn1 = 0 selects only InsurerNumber, and 1 selects every insurer whose 保険者マスタ SEL is 1.
    ''' Any other value matches no rows, so nothing is updated and True is still returned.
    ''' </summary>
    Public Function J07035F更1(gikbn1 As Integer) As Boolean
        Dim dr As OdbcDataReader = Nothing
        Dim flg As Boolean = False 'リターン値

        Dim sql As String = "select "
        sql = sql & " tb1.PKSEQ as tb1_PKSEQ"
        sql = sql & ",tb1.NENDO as tb1_NENDO"
        sql = sql & ",tb1.TUKI as tb1_TUKI"
        sql = sql & ",tb1.TCD as tb1_TCD"
        sql = sql & ",tb1.HCD as tb1_HCD"
        sql = sql & ",tb1.DIV as tb1_DIV"
        sql = sql & ",tb1.CHKKEY as tb1_CHKKEY"
        sql = sql & ",tb1.J0001 as tb1_J0001"
        sql = sql & ",tb1.J0002 as tb1_J0002"
        sql = sql & ",tb1.J0003 as tb1_J0003"
        sql = sql & ",tb1.J0004 as tb1_J0004"
        sql = sql & ",tb1.J0010 as tb1_J0010"
        sql = sql & ",tb1.J0011 as tb1_J0011"
        sql = sql & ",tb1.J0012 as tb1_J0012"
        sql = sql & ",tb1.J0013 as tb1_J0013"
        sql = sql & ",tb1.J0014 as tb1_J0014"
        sql = sql & ",tb1.J0015 as tb1_J0015"
        sql = sql & ",tb1.J0016 as tb1_J0016"
        sql = sql & ",tb1.J0017 as tb1_J0017"
        sql = sql & ",tb1.J0018 as tb1_J0018"
        sql = sql & ",tb1.J0019 as tb1_J0019"
        sql = sql & " from JISY08F31A as tb1"
        ' 001 and 299 are numeric literals, so the range is HCD 1 to 299 inclusive.
        sql = sql & "  where tb1.NENDO =  '" & FiscalYear & "' " _
                  & " and  tb1.TCD =  " & PrefectureNumber.ToString & " " _
                  & " and  (" _
                  & "(tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0)" _
                  & " or " _
                  & "( " _
                  & "(select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1 " _
                  & " and   " & gikbn1.ToString & "= 1)" _
                  & ") " _
                  & " and  tb1.HCD between 001 and 299 "

        Try
            dr = _database.ExecuteSql2(sql)
            If (dr.HasRows()) Then
                While dr.Read
                    Dim nendo As DateTime = dr.Item("tb1_NENDO")
                    Dim j0011 As Decimal = dr.Item("tb1_J0011")
                    Dim j0012 As Decimal = dr.Item("tb1_J0012")
                    Dim j0014 As Decimal = dr.Item("tb1_J0014")
                    Dim j0015 As Decimal = dr.Item("tb1_J0015")
                    Dim j0016 As Decimal = dr.Item("tb1_J0016")
                    ' J0017 is used as the multiplier for both the last-term and the current-term
                    ' amounts, and it is also written back unchanged.
                    Dim j0017 As Decimal = Refer2("JISY08F111", "J0017", "NENDO = '" & dr.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD") & " And " & "DIV" & " = " & dr.Item("tb1_DIV"), "")

                    ' The rate is keyed by the row's year with 区分コード 09. It scales the last-term
                    ' amount into the current-term share.
                    Dim hritu As Decimal = Refer2("基礎率", "率", "年度 = '" & nendo & "' And " & "区分コード = 09", "")

                    ' Each amount is rounded down to a whole number, formatted with separators and
                    ' then parsed back by CDec. For example, j0011=1000, j0014=200 and j0017=0.5
                    ' give 400.
                    Dim w_昨期介護分当月内保険料額 As Decimal = CDec(String.Format("{0:###,###,###,##0}", _common.Round((j0011 - j0014) * j0017, 0, enmRoundType.ROUND_DOWN)))
                    ' Continuing the example, 400*8/10 gives 320. With hritu 0.3, the next line
                    ' gives 120, so the monthly total is 440.
                    Dim w_昨期介護分過不足調整当月内保険料額 As Decimal = CDec(String.Format("{0:###,###,###,##0}", _common.Round(w_昨期介護分当月内保険料額 * 8 / 10, 0, enmRoundType.ROUND_DOWN)))
                    Dim w_今期介護分当月内保険料額 As Decimal = CDec(String.Format("{0:###,###,###,##0}", _common.Round(w_昨期介護分当月内保険料額 * hritu, 0, enmRoundType.ROUND_DOWN)))
                    Dim w_当月分介護当月内保険料額 As Decimal = w_昨期介護分過不足調整当月内保険料額 + w_今期介護分当月内保険料額
                    Dim w_累計介護分当月内保険料額 As Decimal = CDec(String.Format("{0:###,###,###,##0}", _common.Round((j0011 - j0014) * 8 / 10, 0, enmRoundType.ROUND_DOWN) + j0016))
                    ' When j0011 equals j0014 the rate is 0, which avoids dividing by zero.
                    ' Otherwise it is rounded to 8 decimals. With j0016=30: floor(800*8/10)+30 =
                    ' 670, and 670/800 = 0.8375, so the adjustment is floor(0.8375*400) = 335.
                    Dim w_変更率 As Decimal = CDec(If(j0011 - j0014 = 0, 0, String.Format("{0:###,###,###,##0.00000000}", _common.Round(w_累計介護分当月内保険料額 / (j0011 - j0014), 8, enmRoundType.ROUND_OFF))))
                    Dim w_過不足賦課額 As Decimal = CDec(String.Format("{0:###,###,###,##0}", _common.Round(w_変更率 * w_昨期介護分当月内保険料額, 0, enmRoundType.ROUND_DOWN)))

                    Dim w_今期介護分本来徴収額 As Decimal = CDec(String.Format("{0:###,###,###,##0}", _common.Round(j0012 * j0017, 0, enmRoundType.ROUND_DOWN)))

                    ' DIV 1–9 takes the monthly total and DIV 10–18 takes the adjustment amount.
                    ' Every other DIV takes j0012*j0017 rounded down.
                    Dim j0018_19 As Decimal = If(dr.Item("tb1_DIV") >= 1 And dr.Item("tb1_DIV") <= 9, w_当月分介護当月内保険料額, If(dr.Item("tb1_DIV") >= 10 And dr.Item("tb1_DIV") <= 18, w_過不足賦課額, w_今期介護分本来徴収額))

                    sql = "UPDATE JISY08F31A SET "
                    ' Looked-up text has its single quotes doubled so that it fits inside the SQL
                    ' literal.
                    sql = sql & " J0001 =  '" & (Refer("JISY08F111", "J0001", "NENDO = '" & dr.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD") & " And " & "DIV" & " = " & dr.Item("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    sql = sql & ",J0002 =  '" & (Refer("JISY08F111", "J0002", "NENDO = '" & dr.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD") & " And " & "DIV" & " = " & dr.Item("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    sql = sql & ",J0003 =  '" & (Refer("JISY08F111", "J0003", "NENDO = '" & dr.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD") & " And " & "DIV" & " = " & dr.Item("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    sql = sql & ",J0004 =  '" & (Refer("JISY08F111", "J0004", "NENDO = '" & dr.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD") & " And " & "DIV" & " = " & dr.Item("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    sql = sql & ",J0010 =  '" & (Refer("JISY08F111", "J0010", "NENDO = '" & dr.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD") & " And " & "DIV" & " = " & dr.Item("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    ' J0013 is stored as j0011 minus j0012, j0014 and j0015.
                    sql = sql & ",J0013 =  " & (j0011 - j0012 - j0014 - j0015)
                    sql = sql & ",J0017 =  " & j0017
                    ' J0018 keeps the last-term amount, while J0019 receives the amount chosen by
                    ' DIV.
                    sql = sql & ",J0018 =  " & w_昨期介護分当月内保険料額
                    sql = sql & ",J0019 =  " & j0018_19
                    sql += " where PKSEQ = " & dr.Item("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(sql)
                End While
            End If

            ' This is reached only after every row is updated. It is also reached when no rows
            ' matched.
            flg = True
        Catch ex As Exception
            Throw New Exception("J07035F更1 " & ex.Message, ex)
        Finally
            ' The reader is disposed on both success and failure.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try
        Return flg
    End Function

End Class
