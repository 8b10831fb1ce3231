' Recalculates grant amounts in the aggregate table JISY08F211 for one fiscal year and prefecture,
' then writes them back one row at a time. Each selected row supplies the head counts, JISY08F111
' supplies the per-person grant and several text columns for the same year, prefecture, insurer
' and DIV, and 基礎率 supplies a rate. The UPDATE for each row is issued while the reader over the
' selection is still open. Option Strict Off lets the reader's Object values convert implicitly to
' Decimal and Date and take part in string comparisons.
Option Strict Off
Imports System.Data.Odbc
Imports System.Math


Partial Public Class ClsKousinJ

    '*─────────────────────────────────────*
    '* 名称 : J08032F更1 
    '* 機能 : 保健事業共通情報画面（集計ファイル）
    '* 引数 : gikbn1    - 施設区分
    '* 戻値 : True - 終了
    '*      : False - 取消し
    '*─────────────────────────────────────*
    Public Function J08032F更1(ByVal gikbn1 As Integer) As Boolean
        ' Starting at Nothing lets the Finally block tell whether the query ever returned a
        ' reader.
        Dim readcmd As OdbcDataReader = Nothing
        Dim sSql As String
        Dim kensin As Decimal
        ' This becomes True only after every row has been processed. A failure is rethrown
        ' instead, so a normal return always yields True.
        Dim Judge As Boolean = False

        sSql = "select "
        sSql += " tb1.PKSEQ as tb1_PKSEQ"
        sSql += ",tb1.NENDO as tb1_NENDO"
        sSql += ",tb1.TUKI as tb1_TUKI"
        sSql += ",tb1.TCD as tb1_TCD"
        sSql += ",tb1.HCD as tb1_HCD"
        sSql += ",tb1.DIV as tb1_DIV"
        sSql += ",tb1.CHKKEY as tb1_CHKKEY"
        sSql += ",tb1.J0001 as tb1_J0001"
        sSql += ",tb1.J0002 as tb1_J0002"
        sSql += ",tb1.J0003 as tb1_J0003"
        sSql += ",tb1.J0004 as tb1_J0004"
        sSql += ",tb1.J0010 as tb1_J0010"
        sSql += ",tb1.J0011 as tb1_J0011"
        sSql += ",tb1.J0012 as tb1_J0012"
        sSql += ",tb1.J0013 as tb1_J0013"
        sSql += ",tb1.J0014 as tb1_J0014"
        sSql += ",tb1.J0015 as tb1_J0015"
        sSql += ",tb1.J0016 as tb1_J0016"
        sSql += ",tb1.J0017 as tb1_J0017"
        sSql += ",tb1.J0018 as tb1_J0018"
        sSql += ",tb1.J0019 as tb1_J0019"
        sSql += " from JISY08F211 as tb1"

        ' With gikbn1 = 0 only the current InsurerNumber is selected. With 1, every insurer whose
        ' SEL in 保険者マスタ is 1 is selected. Any other value matches no rows. In both cases HCD must
        ' lie between 300 and 887.
        sSql += "  where tb1.NENDO =  '" & FiscalYear & "'"
        sSql += "  and  tb1.TCD =  " & PrefectureNumber.ToString()
        sSql += "  and  ((tb1.HCD =  " & InsurerNumber.ToString()
        sSql += "  and   " & gikbn1.ToString() & " = 0) or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD " _
                & " and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString() & "= 1))  and  tb1.HCD between 300 and 887 "

        Try
            readcmd = _database.ExecuteSql2(sSql)

            If readcmd.HasRows Then
                While readcmd.Read


                    '***  計算対象フィールド取得  ******************************************************
                    '--- 集計ヘッドより年度を取得
                    '年度
                    Dim w_NENDO As Date
                    w_NENDO = readcmd("tb1_NENDO")
                    '保険者負担額
                    Dim j0011 As Decimal
                    j0011 = readcmd("tb1_J0011")
                    '制度単位取得金額
                    Dim j0012 As Decimal
                    j0012 = readcmd("tb1_J0012")
                    '-20(35～39歳）被保険者数
                    Dim j0014 As Decimal
                    j0014 = readcmd("tb1_J0014")
                    '-40(75歳～)被保険者数
                    Dim j0015 As Decimal
                    j0015 = readcmd("tb1_J0015")
                    '-特定健康診査交付金計算用被保険者数
                    Dim j0016 As Decimal
                    j0016 = readcmd("tb1_J0016")

                    '被保険者1人あたり交付金
                    Dim j0017 As Decimal
                    ' The per-person grant for this row's year, prefecture, insurer and DIV is
                    ' rounded to 4 decimals.
                    j0017 = _common.Round(Me.Refer2("JISY08F111", "J0017", "NENDO =" & " '" & readcmd("tb1_NENDO") & "'" & " And " & "TCD" & " = " & readcmd("tb1_TCD") & " And " & "HCD" & " = " & readcmd("tb1_HCD") & " And " & "DIV" & " = " & readcmd("tb1_DIV"), ""), 4, enmRoundType.ROUND_OFF)
                    '交付金基礎額
                    Dim j0018 As Decimal
                    ' The base amount is (J0011 − J0014) × J0017, truncated. For example, 1000 and
                    ' 100 with a grant of 2.5 give 900 × 2.5 = 2250.
                    j0018 = _common.Round((j0011 - j0014) * j0017, 0, enmRoundType.ROUND_DOWN)
                    '交付金加算額
                    Dim j0019 As Decimal
                    ' The guard on a zero difference avoids dividing by zero. Continuing the
                    ' example with J0016 = 50: floor(900 × 0.8) = 720, plus 50 gives 770, and 770
                    ' / 900 = 0.85555556 at 8 decimals. Multiplying by 2250 and truncating gives
                    ' 1925.
                    j0019 = If((j0011 - j0014) = 0, 0, _common.Round(_common.Round((_common.Round((j0011 - j0014) * 8 / 10, 0, enmRoundType.ROUND_DOWN) + j0016) / (j0011 - j0014), 8, enmRoundType.ROUND_OFF) * j0018, 0, enmRoundType.ROUND_DOWN))
                    '交付金合計額
                    Dim j0022 As Decimal
                    ' The total uses J0012 directly rather than the difference of counts.
                    j0022 = _common.Round(j0012 * j0017, 0, enmRoundType.ROUND_DOWN)
                    '２次健診判定交付金額
                    Dim j0032 As Decimal

                    ' The rate for division code 13 is looked up by the row's year, rounded to 8
                    ' decimals. The Date is converted to text when it is placed inside the quotes.
                    kensin = _common.Round(Me.Refer2("基礎率", "率", "年度 = '" & w_NENDO & "'" & " And " & "区分コード = 13", ""), 8, enmRoundType.ROUND_OFF)

                    ' The result is 80% of the base truncated, plus the base times the rate
                    ' truncated. With a base of 2250 this is 1800 + floor(2250 × rate).
                    j0032 = _common.Round((j0018 * 8 / 10), 0, enmRoundType.ROUND_DOWN) + _common.Round(j0018 * kensin, 0, enmRoundType.ROUND_DOWN)
                    ' DIV is compared as text. "01" to "09" picks j0032, "10" to "18" picks j0019,
                    ' and anything else picks j0022.
                    Dim j0021 As Decimal = If((readcmd("tb1_DIV") >= "01" And readcmd("tb1_DIV") <= "09"), j0032, (If((readcmd("tb1_DIV") >= "10" And readcmd("tb1_DIV") <= "18"), j0019, j0022)))

                    '****  メインテーブル更新処理  ******************************************************
                    sSql = "UPDATE JISY08F211 SET "
                    ' Single quotes in the copied text are doubled so the value stays inside its
                    ' SQL literal.
                    sSql += " J0001 =  " & "'" & Replace(Me.Refer("JISY08F111", "J0001", "NENDO =" & " '" & readcmd("tb1_NENDO") & "'" & " And " & "TCD" & " = " & readcmd("tb1_TCD") & " And " & "HCD" & " = " & readcmd("tb1_HCD") & " And " & "DIV" & " = " & readcmd("tb1_DIV"), ""), "'", "''") & "'"
                    sSql += ",J0002 =  " & "'" & Replace(Me.Refer("JISY08F111", "J0002", "NENDO =" & " '" & readcmd("tb1_NENDO") & "'" & " And " & "TCD" & " = " & readcmd("tb1_TCD") & " And " & "HCD" & " = " & readcmd("tb1_HCD") & " And " & "DIV" & " = " & readcmd("tb1_DIV"), ""), "'", "''") & "'"
                    sSql += ",J0003 =  " & "'" & Replace(Me.Refer("JISY08F111", "J0003", "NENDO =" & " '" & readcmd("tb1_NENDO") & "'" & " And " & "TCD" & " = " & readcmd("tb1_TCD") & " And " & "HCD" & " = " & readcmd("tb1_HCD") & " And " & "DIV" & " = " & readcmd("tb1_DIV"), ""), "'", "''") & "'"
                    sSql += ",J0004 =  " & "'" & Replace(Me.Refer("JISY08F111", "J0004", "NENDO =" & " '" & readcmd("tb1_NENDO") & "'" & " And " & "TCD" & " = " & readcmd("tb1_TCD") & " And " & "HCD" & " = " & readcmd("tb1_HCD") & " And " & "DIV" & " = " & readcmd("tb1_DIV"), ""), "'", "''") & "'"
                    sSql += ",J0010 =  " & "'" & Replace(Me.Refer("JISY08F111", "J0010", "NENDO =" & " '" & readcmd("tb1_NENDO") & "'" & " And " & "TCD" & " = " & readcmd("tb1_TCD") & " And " & "HCD" & " = " & readcmd("tb1_HCD") & " And " & "DIV" & " = " & readcmd("tb1_DIV"), ""), "'", "''") & "'"
                    '-10被扶養者以外加入世帯者割合
                    sSql += ",J0013 =  " & (j0011 - j0012 - j0014 - j0015)
                    '被保険者1人あたり交付金
                    sSql += ",J0017 =  " & j0017
                    '交付金基礎額
                    sSql += ",J0018 =  " & j0018
                    '交付金加算額
                    sSql += ",J0019 =  " & j0021
                    ' The row is addressed by its PKSEQ. J0013 is stored as J0011 − J0012 − J0014
                    ' − J0015, and J0019 receives the DIV-selected amount j0021.
                    sSql += " where PKSEQ = " & readcmd("tb1_PKSEQ") & ";"


                    _database.ExecuteSql(sSql)

                End While
            End If
            Judge = True
        Catch ex As Exception
            ' The method name is prefixed to the message, and the original exception is kept as
            ' the inner one.
            Throw New Exception("J08032F更1 " & ex.Message, ex)
        Finally
            ' The reader is released whether the loop finished or threw.
            If readcmd IsNot Nothing Then
                readcmd.Dispose()
            End If

        End Try
        Return Judge

    End Function

End Class
