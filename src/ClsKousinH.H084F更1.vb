' Recomputes adjustment-rate amounts on HENY09F41 rows and writes them back one row at a time.
' H084F更1 selects rows for the current fiscal year and prefecture. For each row it looks up a base
' rate in 基礎率, and an adjustment rate and a name in 附表事業名 keyed by the row's H0001 code. When the
' row's input flag is 0 it derives H0018, H0019, H0020 and a benefit amount from the stored
' amounts; otherwise it reuses the stored values. It picks the billed amount by DIV range and
' issues an UPDATE keyed by PKSEQ while the reader is still open.
Imports System.Data.Odbc

Partial Public Class ClsKousinH

    '****************************************************************
    '*　@機能：　@H084F更1　@　@　@　@更# 調整率
    '****************************************************************
    Public Function H084F更1(ByVal gikbn1 As Integer) As Boolean

        Dim dr1 As OdbcDataReader = Nothing
        H084F更1 = False
        '問合せ文の実行
        Dim sql As String = "select "

        sql &= " tb1.PKSEQ as tb1_PKSEQ"
        sql &= ",tb1.NENDO as tb1_NENDO"
        sql &= ",tb1.TUKI as tb1_TUKI"
        sql &= ",tb1.TCD as tb1_TCD"
        sql &= ",tb1.HCD as tb1_HCD"
        sql &= ",tb1.DIV as tb1_DIV"
        sql &= ",tb1.CHKKEY as tb1_CHKKEY"
        sql &= ",tb1.H0001 as tb1_H0001"
        sql &= ",tb1.H0002 as tb1_H0002"
        sql &= ",tb1.H0003 as tb1_H0003"
        sql &= ",tb1.H0004 as tb1_H0004"
        sql &= ",tb1.H0010 as tb1_H0010"
        sql &= ",tb1.H0011 as tb1_H0011"
        sql &= ",tb1.H0012 as tb1_H0012"
        sql &= ",tb1.H0013 as tb1_H0013"
        sql &= ",tb1.H0014 as tb1_H0014"
        sql &= ",tb1.H0015 as tb1_H0015"
        sql &= ",tb1.H0016 as tb1_H0016"
        sql &= ",tb1.H0017 as tb1_H0017"
        sql &= ",tb1.H0018 as tb1_H0018"
        sql &= ",tb1.H0019 as tb1_H0019"
        sql &= ",tb1.入力フラグ as tb1_入力フラグ"
        sql &= " from HENY09F41 as tb1"
        ' With gikbn1 = 0 only the current insurer's rows match; with 1, rows of every insurer
        ' whose 保険者マスタ SEL is 1 match; any other value matches nothing. HCD is further limited to
        ' 001–887.
        sql &= "  where tb1.NENDO =  '" & FiscalYear & "' " _
                & " and  tb1.TCD =  " & PrefectureNumber.ToString & " " _
                & " and " _
                & " (" _
                & "(tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0)" _
                & " or " _
                & "( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1))" _
                & "  and  tb1.HCD between 001 and 887 "


        Try
            dr1 = _database.ExecuteSql2(sql)
            If dr1.HasRows Then
                While dr1.Read
                    Dim lv_tb1_ﾈﾝﾄﾞ As Date = dr1.Item("tb1_NENDO")
                    Dim lv_tb1_DIV As Decimal = dr1.Item("tb1_DIV")
                    Dim lv_tb1_H0001 As String
                    If IsDBNull(dr1.Item("tb1_H0001")) Then
                        lv_tb1_H0001 = ""
                    Else
                        lv_tb1_H0001 = dr1.Item("tb1_H0001")
                    End If

                    Dim lv_tb1_入力フラグ As Decimal
                    ' An empty H0001 forces the input flag to 0, so such rows are always
                    ' recalculated and written back with flag 0.
                    If lv_tb1_H0001 = "" Then
                        lv_tb1_入力フラグ = 0
                    Else
                        lv_tb1_入力フラグ = dr1.Item("tb1_入力フラグ")
                    End If

                    Dim lv_tb1_H0011 As Decimal = dr1.Item("tb1_H0011") '保険者負担額
                    Dim lv_tb1_H0012 As Decimal = dr1.Item("tb1_H0012") '事務費
                    Dim lv_tb1_H0014 As Decimal = dr1.Item("tb1_H0014") '保険者還付額
                    Dim lv_tb1_H0015 As Decimal = dr1.Item("tb1_H0015") '調整額
                    Dim lv_tb1_H0016 As Decimal = dr1.Item("tb1_H0016") '還付事務費

                    ' The base rate uses 区分コード 01 for HCD 001–299 and 05 for 300–887, falls to 0
                    ' otherwise, and is rounded to four places.
                    Dim lv_率 As Decimal = _commonHelper.Round(If(dr1.Item("tb1_HCD") >= "001" And dr1.Item("tb1_HCD") <= "299", _
                                                   Refer2("基礎率", "率", "年度 = '" & FiscalYear & "' And 区分コード = 01", ""), _
                                           If(dr1.Item("tb1_HCD") >= "300" And dr1.Item("tb1_HCD") <= "887", Refer2("基礎率", "率", "年度 = '" & FiscalYear & "' And 区分コード = 05", ""), 0)), 4, enmRoundType.ROUND_OFF)


                    ' With flag 0, H0018 = floor((H0011 − H0014) × 調整率) and H0019 = floor(H0018 ×
                    ' 0.8) + floor(H0018 × 率). Example: H0011 10000, H0014 2000, 調整率 0.5 and 率
                    ' 0.1234 give H0018 4000 and H0019 3200 + 493 = 3693.
                    Dim lv_調整率 As Decimal = _commonHelper.Round(Refer2("附表事業名", "調整率", "NENDO = '" & lv_tb1_ﾈﾝﾄﾞ _
                                                    & "' And 区分 = 1 And CD = '" & lv_tb1_H0001.Replace("'", "''") & "'", ""), 4, enmRoundType.ROUND_OFF)
                    '==> H0018
                    Dim lv_H0018 As Decimal = If(lv_tb1_入力フラグ = 0, _commonHelper.Round(((lv_tb1_H0011 - lv_tb1_H0014) * lv_調整率), 0, enmRoundType.ROUND_DOWN), dr1.Item("tb1_H0018"))
                    '==> H0019
                    Dim lv_H0019 As Decimal = If(lv_tb1_入力フラグ = 0, _commonHelper.Round(lv_H0018 * 8 / 10, 0, enmRoundType.ROUND_DOWN) + _commonHelper.Round(lv_H0018 * lv_率, 0, enmRoundType.ROUND_DOWN), dr1.Item("tb1_H0019"))
                    '==> H0020
                    Dim lv_H0020 As Decimal = If(lv_tb1_入力フラグ = 0, _
                                                  _commonHelper.Round(If((lv_tb1_H0011 - lv_tb1_H0014) <> 0, _
                                                      _commonHelper.Round((_commonHelper.Round((lv_tb1_H0011 - lv_tb1_H0014) * 8 / 10, 0, enmRoundType.ROUND_DOWN) + lv_tb1_H0016) / (lv_tb1_H0011 - lv_tb1_H0014), 4, enmRoundType.ROUND_DOWN) * lv_H0018, 0), 0, enmRoundType.ROUND_DOWN),
                                                                 dr1.Item("tb1_H0019"))
                    '給付費
                    Dim lv_給付費 As Decimal = If(lv_tb1_入力フラグ = 0, _commonHelper.Round(lv_tb1_H0012 * lv_調整率, 0, enmRoundType.ROUND_DOWN), dr1.Item("tb1_H0019"))
                    ' H0020 scales H0018 by (floor(0.8 × difference) + H0016) / difference,
                    ' truncated to four places. With H0016 600 in the example above, 7000 / 8000 =
                    ' 0.875 gives 3500, and a zero difference gives 0. DIV 19–36 bills the benefit
                    ' amount floor(H0012 × 調整率), DIV 10–18 bills H0020, and anything else bills
                    ' H0019.
                    Dim lv_請求額 As Decimal = If(dr1.Item("tb1_DIV") >= "19" And dr1.Item("tb1_DIV") <= "36", lv_給付費, If(dr1.Item("tb1_DIV") >= "10" And dr1.Item("tb1_DIV") <= "18", lv_H0020, lv_H0019))


                    '更新
                    sql = "UPDATE HENY09F41 SET "

                    sql &= " H0001 =  '" & lv_tb1_H0001.Replace("'", "''") & "'"
                    If lv_tb1_H0001 = "" Then
                        sql &= ",H0002 =  ''"
                        sql &= ",H0003 =  ''"
                        sql &= ",H0004 =  ''"
                    Else
                        ' H0002–H0004 hold the three two-character pieces of H0001. A non-empty
                        ' code shorter than six characters makes Substring throw, which ends the
                        ' run through the Catch below.
                        sql &= ",H0002 =  '" & lv_tb1_H0001.Substring(0, 2).Replace("'", "''") & "'"
                        sql &= ",H0003 =  '" & lv_tb1_H0001.Substring(2, 2).Replace("'", "''") & "'"
                        sql &= ",H0004 =  '" & lv_tb1_H0001.Substring(4, 2).Replace("'", "''") & "'"

                    End If
                    ' The 中名称 found with the same key as 調整率 is escaped before it is embedded in
                    ' the literal.
                    sql &= ",H0010 =  '" & Replace(Refer("附表事業名", "中名称", "NENDO = '" & lv_tb1_ﾈﾝﾄﾞ _
                                                    & "' And 区分 = 1 And CD = '" & lv_tb1_H0001.Replace("'", "''") & "'", ""), "'", "''") & "'"

                    '1=保険者負担額（集計額）
                    '2=事務費
                    '3=保険者負担還付額
                    '4=調整額
                    '5=還付事務費
                    '6=併給調整額
                    '7=合計
                    sql &= ",H0013 =  " & lv_tb1_H0011 - lv_tb1_H0012 - lv_tb1_H0014 - lv_tb1_H0015
                    ' H0013 above is net of H0012, H0014 and H0015. H0017 records the rate
                    ' actually used, and H0019 receives the DIV-selected billed amount rather than
                    ' the computed H0019.
                    sql &= ",H0017 =  " & _commonHelper.Round(lv_調整率, 4, enmRoundType.ROUND_OFF)
                    sql &= ",H0018 =  " & _commonHelper.Round(lv_H0018, 0, enmRoundType.ROUND_DOWN)
                    sql &= ",H0019 =  " & lv_請求額
                    sql &= ",入力フラグ =  " & lv_tb1_入力フラグ


                    ' 更新条件
                    sql += " where PKSEQ = " & dr1.Item("tb1_PKSEQ") & ";"

                    ' Each UPDATE is issued immediately, one statement per row, while dr1 is still
                    ' open on the same table.
                    _database.ExecuteSql(sql)

                End While
            End If
            ' The result becomes True after the loop, including when no row matched; failures
            ' surface as exceptions, not as False.
            H084F更1 = True
        Catch ex As Exception
            ' Prefixes the method name to the message and keeps the original exception as the
            ' inner one.
            Throw New Exception("H084F更1 " + ex.Message, ex)
        Finally
            If dr1 IsNot Nothing Then
                dr1.Dispose()
            End If
        End Try
    End Function

End Class
