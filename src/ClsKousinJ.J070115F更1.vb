' Recalculates the adjustment figures on JISY08KF711 rows with KBN '7115' for the current fiscal
' year and prefecture, and writes each row back as it is read. gikbn1 picks the insurer set: 0
' takes only InsurerNumber, and 1 takes every insurer whose 保険者マスタ SEL is 1, always within HCD
' 300–887. For each row, text fields and the head count come from the JISY08F121 row with the same
' NENDO, TCD, HCD and DIV, and a rate comes from 基礎率 with 区分コード 13. When the input flag is 0 the
' figures are computed; otherwise the stored J0018/J0019 values are kept.
Imports System.Data.Odbc
Partial Public Class ClsKousinJ

    '保険者変数

    '************************************************************************************************
    '　関数名　: (PUBLIC)J070115F更1 共済分(7115)・健保、協会、組合、日雇分(7116)　更新朝1・午後0
    '------------------------------------------------------------------------------------------------
    '　引数　:  gikbn1 => 0:午後 1:朝
    '　戻り値:  True  --> 成功
    '　　　　:  False --> 失敗
    '************************************************************************************************
    Public Function J070115F更1(gikbn1 As Integer) As Boolean
        Dim returnFlag As Boolean
        Dim Rs As OdbcDataReader = Nothing
        Dim sql As String
        Dim sqlup As String

        Dim ﾁｪｯｸｷ_ﾊﾝﾃｲ As String

        Dim 入力フラグ As Decimal

        Dim 年度 As Date
        Dim 定時 As Decimal
        Dim 随時 As Decimal
        Dim 食事回数 As Decimal

        Dim 単価 As Decimal
        Dim 予備1 As Decimal
        Dim 予備2 As Decimal
        Dim 基礎率 As Decimal

        Dim 調整対象人数 As Decimal
        Dim 調整対象点数 As Decimal
        Dim 調整対象額 As Decimal
        Dim 保健事業実施対象額 As Decimal
        Dim 助成交付調整対象額 As Decimal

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
        sql = sql & "  where tb1.NENDO = " & " '" & FiscalYear & "'"
        sql = sql & " " & " and " & " "
        sql = sql & "tb1.TCD = " & " " & PrefectureNumber.ToString
        sql = sql & " " & " and " & " "
        ' gikbn1 is written into the SQL as a literal, so only one side of the OR can match. For
        ' example, with gikbn1 = 1 the first branch reads "1 = 0" and is false, so rows are chosen
        ' by the master's SEL flag instead of by HCD.
        sql = sql & "((tb1.HCD = " & " " & InsurerNumber.ToString & " " & " and " & "  " & gikbn1.ToString & " = 0) or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1 " & " and " & "  " & gikbn1.ToString & "= 1))"
        sql = sql & " " & " and " & " "
        sql = sql & "tb1.HCD between 300 and 887"
        sql = sql & " " & " and " & " "
        sql = sql & "tb1.KBN = " & "'7115' "
        Try
            Rs = _database.ExecuteSql2(sql)
            If Rs.HasRows Then
                While Rs.Read
                    ﾁｪｯｸｷ_ﾊﾝﾃｲ = Refer("JISY08F121", "J0001", "NENDO = " & "'" & Rs("tb1_NENDO") & "'" & " And " & "TCD" & " = " & Rs("tb1_TCD") & " And " & "HCD" & " = " & Rs("tb1_HCD") & " And " & "DIV" & " = " & Rs("tb1_DIV"), "")
                    ' An empty J0001 from JISY08F121 (no matching row, or a blank value) forces
                    ' the flag to 0, so every figure is recalculated instead of taken from the
                    ' row.
                    If ﾁｪｯｸｷ_ﾊﾝﾃｲ = "" Then
                        入力フラグ = 0
                    Else
                        入力フラグ = Rs("tb1_入力フラグ")
                    End If

                    年度 = Rs("tb1_NENDO")
                    定時 = Rs("tb1_J0011")
                    随時 = Rs("tb1_J0012")
                    食事回数 = Rs("tb1_J0161")
                    単価 = Rs("tb1_J0014")
                    予備1 = Rs("tb1_J0015")
                    予備2 = Rs("tb1_J0016")
                    基礎率 = Refer2("基礎率", "率", "年度 = " & "'" & 年度 & "'" & " And 区分コード = " & "13", "")

                    調整対象人数 = Refer2("JISY08F121", "J0017", "NENDO = " & "'" & Rs("tb1_NENDO") & "'" & " And " & "TCD" & " = " & Rs("tb1_TCD") & " And " & "HCD" & " = " & Rs("tb1_HCD") & " And " & "DIV" & " = " & Rs("tb1_DIV"), "")

                    ' Points are (定時 − 単価) × head count, truncated. For example, 定時 500, 単価 200
                    ' and 3 people give 900.
                    If 入力フラグ = 0 Then
                        調整対象点数 = _common.Round((定時 - 単価) * 調整対象人数, 0, enmRoundType.ROUND_DOWN)
                    Else
                        調整対象点数 = Rs("tb1_J0018")
                    End If
                    ' Example: with 900 points, 食事回数 10, 3 people and 基礎率 0.1, the amount is
                    ' floor(630) − floor(30) + floor(90) = 690.
                    If 入力フラグ = 0 Then
                        調整対象額 = _common.Round((調整対象点数 * 7) / 10, 0, enmRoundType.ROUND_DOWN) - _common.Round(食事回数 * 調整対象人数, 0, enmRoundType.ROUND_DOWN) + _common.Round(調整対象点数 * 基礎率, 0, enmRoundType.ROUND_DOWN)
                    Else
                        調整対象額 = Rs("tb1_J0019")
                    End If

                    ' A zero 定時 − 単価 yields 0, which avoids dividing by zero. Otherwise a
                    ' per-point ratio is rounded to 8 places and then multiplied by the points.
                    ' Example: for a difference of 300 with 食事回数 10 and 予備2 0, the ratio is (210 −
                    ' 10) / 300 = 0.66666667, and × 900 truncates to 600.
                    If 入力フラグ = 0 Then
                        '20150430 不具合_1134 基礎率計算しないように修正
                        保健事業実施対象額 = _common.Round(If(定時 - 単価 = 0, 0D, _common.Round((_common.Round(((定時 - 単価) * 7) / 10, 0, enmRoundType.ROUND_DOWN) - 食事回数 + 予備2) / (定時 - 単価), 8, enmRoundType.ROUND_OFF) * 調整対象点数), 0, enmRoundType.ROUND_DOWN)
                    Else
                        保健事業実施対象額 = Rs("tb1_J0019")
                    End If

                    If 入力フラグ = 0 Then
                        助成交付調整対象額 = _common.Round(随時 * 調整対象人数, 0, enmRoundType.ROUND_DOWN)
                    Else
                        助成交付調整対象額 = Rs("tb1_J0019")
                    End If
                    Dim 点数額 As Decimal
                    ' DIV is compared as text. 01–15 stores the adjustment amount, 16–30 stores
                    ' the health-program amount, and anything else stores the subsidy amount. When
                    ' the flag is nonzero, all three values came from J0019, so J0019 stays
                    ' unchanged.
                    If Rs("tb1_DIV") >= "01" And Rs("tb1_DIV") <= "15" Then
                        点数額 = 調整対象額
                    ElseIf Rs("tb1_DIV") >= "16" And Rs("tb1_DIV") <= "30" Then
                        点数額 = 保健事業実施対象額
                    Else
                        点数額 = 助成交付調整対象額
                    End If

                    ' Text columns have quotes doubled before they are embedded. J0013 is always
                    ' recomputed as 定時 − 随時 − 単価 − 予備1, whatever the flag is. The numeric values
                    ' are concatenated with their default string formatting.
                    sqlup = "UPDATE JISY08KF711 SET "
                    sqlup = sqlup & " J0001 = " & " '" & Replace(ﾁｪｯｸｷ_ﾊﾝﾃｲ, "'", "''") & "'"
                    sqlup = sqlup & ",J0002 = " & " '" & Replace(Refer("JISY08F121", "J0002", "NENDO = " & "'" & Rs("tb1_NENDO") & "'" & " And " & "TCD" & " = " & Rs("tb1_TCD") & " And " & "HCD" & " = " & Rs("tb1_HCD") & " And " & "DIV" & " = " & Rs("tb1_DIV"), ""), "'", "''") & "'"
                    sqlup = sqlup & ",J0003 = " & " '" & Replace(Refer("JISY08F121", "J0003", "NENDO = " & "'" & Rs("tb1_NENDO") & "'" & " And " & "TCD" & " = " & Rs("tb1_TCD") & " And " & "HCD" & " = " & Rs("tb1_HCD") & " And " & "DIV" & " = " & Rs("tb1_DIV"), ""), "'", "''") & "'"
                    sqlup = sqlup & ",J0004 = " & " '" & Replace(Refer("JISY08F121", "J0004", "NENDO = " & "'" & Rs("tb1_NENDO") & "'" & " And " & "TCD" & " = " & Rs("tb1_TCD") & " And " & "HCD" & " = " & Rs("tb1_HCD") & " And " & "DIV" & " = " & Rs("tb1_DIV"), ""), "'", "''") & "'"
                    sqlup = sqlup & ",J0010 = " & " '" & Replace(Refer("JISY08F121", "J0010", "NENDO = " & "'" & Rs("tb1_NENDO") & "'" & " And " & "TCD" & " = " & Rs("tb1_TCD") & " And " & "HCD" & " = " & Rs("tb1_HCD") & " And " & "DIV" & " = " & Rs("tb1_DIV"), ""), "'", "''") & "'"
                    sqlup = sqlup & ",J0013 = " & " " & ((定時 - 随時 - 単価) - 予備1)
                    sqlup = sqlup & ",J0017 = " & " " & 調整対象人数
                    sqlup = sqlup & ",J0018 = " & " " & 調整対象点数
                    sqlup = sqlup & ",J0019 = " & " " & 点数額
                    sqlup = sqlup & ",入力フラグ = " & " " & 入力フラグ
                    ' PKSEQ limits the update to the row just read. The update runs while the
                    ' reader is still open, one statement per row.
                    sqlup += " where PKSEQ = " & Rs("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(sqlup)
                End While
            End If
            ' This is reached only when every row has been processed. Any error is rethrown with
            ' the function name prefixed, so a failure reaches the caller as an exception rather
            ' than as a False result.
            returnFlag = True
        Catch ex As Exception
            Throw New Exception("J070115F更1 " & ex.Message, ex)
        Finally
            ' The reader is disposed on both success and failure, after all updates have run.
            If Rs IsNot Nothing Then
                Rs.Dispose()
            End If
        End Try
        Return returnFlag
    End Function


End Class
