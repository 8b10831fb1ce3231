' Renumbers the rows of the JISY07WK work table and recalculates amounts in JISY08KF711 rows.
' J060122更ST reads JISY07WK in sorted order and writes a running counter into DIV for each TCD/HCD
' group. J070114F更1 selects JISY08KF711 rows for the current FiscalYear, PrefectureNumber and KBN
' '7114'. For each row it pulls matching values from JISY08F121 with the same NENDO, TCD, HCD and
' DIV, recomputes J0013, J0017, J0018 and J0019, and writes them back by PKSEQ. Both methods
' either return True or throw an exception prefixed with their own name.
Option Strict Off
Option Explicit On

Imports System.Data.Odbc
Partial Public Class ClsKousinJ

    '''<summary>JISY07WK によるシート行番号更新</summary>
    Public Function J060122更ST() As Boolean

        Dim dr As OdbcDataReader = Nothing
        Dim ret As Boolean = False
        Dim sql As String
        Dim updSql As String
        ' F3 and F4 hold the TCD and HCD of the previous row. Cnt starts at 0, so the first row
        ' gets DIV 1 even if its TCD and HCD are both 0.
        Dim F3 As Integer = 0
        Dim F4 As Integer = 0
        Dim Cnt As Integer = 0

        ' マスタ―読み込み(JISY07WK)
        sql = "select "
        sql = sql & " tb1.NENDO as tb1_NENDO"
        sql = sql & ",tb1.TUKI as tb1_TUKI"
        sql = sql & ",tb1.TCD as tb1_TCD"
        sql = sql & ",tb1.HCD as tb1_HCD"
        sql = sql & ",tb1.DIV as tb1_DIV"
        sql = sql & ",tb1.CHKKEY as tb1_CHKKEY"
        sql = sql & ",tb1.J0001 as tb1_J0001"
        sql = sql & ",tb1.J0002 as tb1_J0002"
        sql = sql & ",tb1.J0003 as tb1_J0003"
        sql = sql & ",tb1.J0004 as tb1_J0004"
        sql = sql & ",tb1.J0040 as tb1_J0040"
        sql = sql & ",tb1.J0041 as tb1_J0041"
        sql = sql & ",tb1.J0042 as tb1_J0042"
        sql = sql & ",tb1.J0044 as tb1_J0044"
        sql = sql & ",tb1.J0045 as tb1_J0045"
        sql = sql & ",tb1.J0341 as tb1_J0341"
        sql = sql & ",tb1.J0345 as tb1_J0345"
        sql = sql & ",tb1.J0641 as tb1_J0641"
        sql = sql & ",tb1.J0645 as tb1_J0645"
        sql = sql & ",tb1.J0041SORT as tb1_J0041SORT"

        ' Rows arrive by HCD, then J0041SORT descending, then J0001, so the counter follows that
        ' order inside each group.
        sql = sql & " from JISY07WK as tb1"

        '2015/02/10 追加
        sql = sql & " order by tb1.HCD,tb1.J0041SORT desc,tb1.J0001;"

        Try

            'SQL実行
            dr = _database.ExecuteSql2(sql)

            If dr.HasRows = True Then
                While dr.Read
                    ' A change in either TCD or HCD restarts the count. For example, rows (TCD 13,
                    ' HCD 301), (13, 301), (13, 302) receive DIV 1, 2, 1.
                    If F3 <> dr("tb1_TCD") Or F4 <> dr("tb1_HCD") Then
                        F3 = dr("tb1_TCD")
                        F4 = dr("tb1_HCD")
                        Cnt = 1
                    Else
                        Cnt = Cnt + 1
                    End If
                    updSql = "UPDATE JISY07WK SET "
                    updSql = updSql & " DIV =  " & Cnt
                    ' Each row is updated through its CHKKEY value. Apostrophes are doubled so the
                    ' key stays inside the quoted SQL literal.
                    updSql = updSql & " where CHKKEY ='" & Replace(dr("tb1_CHKKEY").ToString, "'", "''") & "';"
                    _database.ExecuteSql(updSql)
                End While
            End If

            ' ret becomes True only after every row has been read. Any failure is rethrown below,
            ' so the caller never receives False.
            ret = True

        Catch ex As Exception
            ' The original exception is kept as InnerException, and its message is prefixed with
            ' the method name.
            Throw New Exception("J060122更ST " & ex.Message, ex)
        Finally
            ' The reader is disposed on both success and failure.
            If dr IsNot Nothing Then dr.Dispose()
        End Try

        Return ret

    End Function

    '**********************************
    '''<summary>JISY08KF711 による再計算 2011/09/14</summary>
    Public Function J070114F更1(ByVal gikbn1 As Integer) As Boolean

        Dim dr As OdbcDataReader = Nothing
        Dim ret As Boolean = False
        Dim sql As String
        Dim updSql As String
        Dim w0001 As String

        ' マスター１読み込み
        sql = "select "
        sql = sql & " tb1.PKSEQ as tb1_PKSEQ"
        sql = sql & ",tb1.NENDO as tb1_NENDO"
        sql = sql & ",tb1.TUKI as tb1_TUKI"
        sql = sql & ",tb1.TCD as tb1_TCD"
        sql = sql & ",tb1.HCD as tb1_HCD"
        sql = sql & ",tb1.DIV as tb1_DIV"
        sql = sql & ",tb1.KBN as tb1_KBN"
        sql = sql & ",tb1.CHKKEY as tb1_CHKKEY"
        sql = sql & ",tb1.J0001 as tb1_J0001"
        sql = sql & ",tb1.J0002 as tb1_J0002"
        sql = sql & ",tb1.J0003 as tb1_J0003"
        sql = sql & ",tb1.J0004 as tb1_J0004"
        sql = sql & ",tb1.J0010 as tb1_J0010"
        sql = sql & ",tb1.J0011 as tb1_J0011"
        sql = sql & ",tb1.J0012 as tb1_J0012"
        sql = sql & ",tb1.J0013 as tb1_J0013"
        sql = sql & ",tb1.J0161 as tb1_J0161"
        sql = sql & ",tb1.J0014 as tb1_J0014"
        sql = sql & ",tb1.J0015 as tb1_J0015"
        sql = sql & ",tb1.J0016 as tb1_J0016"
        sql = sql & ",tb1.J0017 as tb1_J0017"
        sql = sql & ",tb1.J0018 as tb1_J0018"
        sql = sql & ",tb1.J0019 as tb1_J0019"
        sql = sql & ",tb1.入力フラグ as tb1_入力フラグ"

        sql = sql & " from JISY08KF711 as tb1"

        ' With gikbn1 = 0, only the row whose HCD equals InsurerNumber is taken. With gikbn1 = 1,
        ' every insurer whose 保険者マスタ SEL is 1 is taken. Any other gikbn1 value matches no rows.
        ' HCD must also lie in 300–887.
        sql = sql & "  where tb1.NENDO =  '" & FiscalYear & "' " _
                            & " and  tb1.TCD =  " & PrefectureNumber.ToString & " " _
                            & " and  ((tb1.HCD =  " & InsurerNumber.ToString & " " _
                            & " and   " & gikbn1.ToString & " = 0) or ( " _
                            & "(select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1 " _
                            & " and   " & gikbn1.ToString & "= 1))" _
                            & " and  tb1.HCD between 300 and 887 " _
                            & " and  tb1.KBN = '7114' "

        Try

            'SQL実行
            dr = _database.ExecuteSql2(sql)

            If dr.HasRows = True Then

                While dr.Read

                    '処理年月日 J0001
                    w0001 = Refer("JISY08F121", "J0001", "NENDO = " & "'" & dr("tb1_NENDO") & "'" & " And " & _
                                                  "TCD" & " = " & dr("tb1_TCD") & " And " & _
                                                  "HCD" & " = " & dr("tb1_HCD") & " And " & _
                                                  "DIV" & " = " & dr("tb1_DIV"), "")

                    Dim w0192 As Decimal

                    ' When no J0001 is found in JISY08F121 for this row, w0192 becomes 0 and the
                    ' amounts are recomputed. Otherwise the row's stored 入力フラグ decides. A stored 0
                    ' still means recompute, while a nonzero flag keeps the stored J0018/J0019.
                    If w0001 = "" Then
                        w0192 = 0
                    Else
                        w0192 = dr("tb1_入力フラグ")
                    End If

                    ' w0106 is used only inside the 基礎率 lookup condition, which takes the rate for
                    ' 区分コード 13 in that year as w0044.
                    Dim w0106 As Date = dr("tb1_NENDO")            '年度
                    Dim w0004 As Decimal = dr("tb1_J0011")         '標準報酬月額合計
                    Dim w0005 As Decimal = dr("tb1_J0012")         '傷病手当金（合計）
                    Dim w0007 As Decimal = dr("tb1_J0161")         '資格喪失日より翌日以降分給料（区分判定後）
                    Dim w0008 As Decimal = dr("tb1_J0014")         'J0014	２級
                    Dim w0009 As Decimal = dr("tb1_J0015")         'J0015	３級
                    Dim w0010 As Decimal = dr("tb1_J0016")         'J0016	４級
                    Dim w0044 As Decimal = Refer2("基礎率", "率", "年度 = " & "'" & w0106 & "'" & " And " & _
                                                 "区分コード" & " = " & 13, "")

                    ' w0045 is J0017 of the matching JISY08F121 row. It is the multiplier in every
                    ' recalculation below and is also written back to J0017.
                    Dim w0045 As Decimal = Refer2("JISY08F121", "J0017", "NENDO = " & "'" & dr("tb1_NENDO") & "'" & " And " & _
                                                  "TCD" & " = " & dr("tb1_TCD") & " And " & _
                                                  "HCD" & " = " & dr("tb1_HCD") & " And " & _
                                                  "DIV" & " = " & dr("tb1_DIV"), "")

                    '2015/02/20 給料反映なし
                    '１級　J0018 ＝ 標準報酬月額合計(J0011)	－	給料反映なし額(4)	
                    Dim w0047 As Decimal = If(w0192 = 0, _common.Round((w0004 - w0008) * w0045, 0, enmRoundType.ROUND_DOWN), dr("tb1_J0018"))

                    ' w0047 is floor((J0011 − J0014) × w0045). Take J0011 300000, J0014 50000,
                    ' w0045 0.5: w0047 = 125000. With J0161 10000 and w0044 0.02, w0048 = 87500 −
                    ' 5000 + 2500 = 85000. Each term is rounded down separately before adding.
                    Dim w0048 As Decimal = If(w0192 = 0,
                           _common.Round(w0047 * 7 / 10, 0, enmRoundType.ROUND_DOWN) - _common.Round((w0007) * w0045, 0, enmRoundType.ROUND_DOWN) + _common.Round(w0047 * w0044, 0, enmRoundType.ROUND_DOWN),
                                               dr("tb1_J0019"))

                    ' The ratio (floor((J0011 − J0014) × 0.7) − J0161 + J0016) / (J0011 − J0014)
                    ' is rounded to 8 places, then multiplied by w0047 and rounded down. Using the
                    ' numbers above with J0016 0: (175000 − 10000) / 250000 = 0.66, and 0.66 ×
                    ' 125000 = 82500. When J0011 equals J0014 the result is 0, which avoids
                    ' dividing by zero.
                    Dim w0049 As Decimal = If(w0192 = 0,
                                _common.Round(If(w0004 - w0008 = 0, 0, _common.Round(((_common.Round((w0004 - w0008) * 7 / 10, 0, enmRoundType.ROUND_DOWN) - w0007 + w0010) / (w0004 - w0008)), 8, enmRoundType.ROUND_OFF) * w0047), 0, enmRoundType.ROUND_DOWN),
                                                dr("tb1_J0019"))

                    ' w0050 = floor(J0012 × w0045). For example, J0012 20000 × 0.5 = 10000.
                    Dim w0050 As Decimal = If(w0192 = 0, _common.Round(w0005 * w0045, 0, enmRoundType.ROUND_DOWN), dr("tb1_J0019"))

                    ' DIV "01"–"15" stores w0048, "16"–"30" stores w0049, and any other DIV stores
                    ' w0050. When the flag kept the stored values, all three equal the old J0019,
                    ' so J0019 is unchanged.
                    Dim modJ0019 As Decimal = If(dr("tb1_DIV") >= "01" And dr("tb1_DIV") <= "15", w0048,
                                                If(dr("tb1_DIV") >= "16" And dr("tb1_DIV") <= "30", w0049, w0050))

                    updSql = "UPDATE JISY08KF711 SET "
                    ' J0001–J0004 and J0010 are copied from the JISY08F121 row that has the same
                    ' NENDO, TCD, HCD and DIV, with apostrophes doubled for the SQL literals.
                    updSql = updSql & " J0001 =  " & "'" & Replace(w0001, "'", "''") & "'"

                    updSql = updSql & ",J0002 =  " & "'" & Replace(Refer("JISY08F121", "J0002", "NENDO = " & "'" & dr("tb1_NENDO") & "'" & " And " & _
                                                  "TCD" & " = " & dr("tb1_TCD") & " And " & _
                                                  "HCD" & " = " & dr("tb1_HCD") & " And " & _
                                                  "DIV" & " = " & dr("tb1_DIV"), ""), "'", "''") & "'"

                    updSql = updSql & ",J0003 =  " & "'" & Replace(Refer("JISY08F121", "J0003", "NENDO = " & "'" & dr("tb1_NENDO") & "'" & " And " & _
                                                  "TCD" & " = " & dr("tb1_TCD") & " And " & _
                                                  "HCD" & " = " & dr("tb1_HCD") & " And " & _
                                                  "DIV" & " = " & dr("tb1_DIV"), ""), "'", "''") & "'"

                    updSql = updSql & ",J0004 =  " & "'" & Replace(Refer("JISY08F121", "J0004", "NENDO = " & "'" & dr("tb1_NENDO") & "'" & " And " & _
                                                  "TCD" & " = " & dr("tb1_TCD") & " And " & _
                                                  "HCD" & " = " & dr("tb1_HCD") & " And " & _
                                                  "DIV" & " = " & dr("tb1_DIV"), ""), "'", "''") & "'"

                    updSql = updSql & ",J0010 =  " & "'" & Replace(Refer("JISY08F121", "J0010", "NENDO = " & "'" & dr("tb1_NENDO") & "'" & " And " & _
                                                  "TCD" & " = " & dr("tb1_TCD") & " And " & _
                                                  "HCD" & " = " & dr("tb1_HCD") & " And " & _
                                                  "DIV" & " = " & dr("tb1_DIV"), ""), "'", "''") & "'"

                    ' J0013 is always recomputed, whatever the flag. For example, 300000 − 20000 −
                    ' 50000 − 30000 = 200000 for J0011, J0012, J0014 and J0015.
                    updSql = updSql & ",J0013 =  " & (w0004 - w0005 - w0008 - w0009)
                    updSql = updSql & ",J0017 =  " & w0045
                    updSql = updSql & ",J0018 =  " & w0047
                    updSql = updSql & ",J0019 =  " & modJ0019
                    ' The flag is written back. A row with no J0001 in JISY08F121 therefore ends
                    ' with 入力フラグ 0.
                    updSql = updSql & ",入力フラグ =  " & w0192

                    ' PKSEQ identifies the single row read in this iteration.
                    updSql = updSql & " where PKSEQ = " & dr("tb1_PKSEQ") & ";"

                    _database.ExecuteSql(updSql)

                End While

            End If
            ' As in J060122更ST, the method returns True or throws, and the reader is disposed in
            ' Finally.
            ret = True
        Catch ex As Exception
            Throw New Exception("J070114F更1 " & ex.Message, ex)
        Finally
            If dr IsNot Nothing Then dr.Dispose()
        End Try

        Return ret

    End Function

End Class
