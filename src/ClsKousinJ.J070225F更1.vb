' Recalculates JISY08KF721 rows for the current FiscalYear and PrefectureNumber, limited to KBN
' '7225' and HCD 300–887. When gikbn1 is 0 only InsurerNumber is selected; when it is 1 every
' insurer whose 保険者マスタ SEL is 1 is selected. For each row, values matching NENDO, TCD, HCD and DIV
' are looked up in JISY08F21C, and a rate is looked up in 基礎率. From these it computes an
' adjustment amount and a burden amount and writes them back to the same row by PKSEQ. Updates are
' issued through _database while the select reader is still open.
Option Explicit On
Option Strict Off

Imports BRINOVAN.strSETM
Imports BRINOVAN.ClsGlobal
Imports System.Data.Odbc

Partial Public Class ClsKousinJ
    ''' <summary>
    ''' 国保　ＪＩＳＹ０８Ｋ－Ｆ－７２２５　他更新処理
    ''' </summary>
    Function J070225F更1(ByVal gikbn1 As Integer) As Boolean

        ' Starts as Nothing so the Finally block can test it even when ExecuteSql2 throws.
        Dim dataReader As OdbcDataReader = Nothing
        ' Set True only after every row is processed; every failure path throws instead, so the
        ' function never returns False.
        Dim flag As Boolean = False
        Dim wSql As String

        '   対象レコード取得
        wSql = "select "
        wSql = wSql & " tb1.PKSEQ as tb1_PKSEQ"
        wSql = wSql & ",tb1.NENDO as tb1_NENDO"
        wSql = wSql & ",tb1.TUKI as tb1_TUKI"
        wSql = wSql & ",tb1.TCD as tb1_TCD"
        wSql = wSql & ",tb1.HCD as tb1_HCD"
        wSql = wSql & ",tb1.DIV as tb1_DIV"
        wSql = wSql & ",tb1.KBN as tb1_KBN"
        wSql = wSql & ",tb1.CHKKEY as tb1_CHKKEY"
        wSql = wSql & ",tb1.J0001 as tb1_J0001"
        wSql = wSql & ",tb1.J0002 as tb1_J0002"
        wSql = wSql & ",tb1.J0003 as tb1_J0003"
        wSql = wSql & ",tb1.J0004 as tb1_J0004"
        wSql = wSql & ",tb1.J0010 as tb1_J0010"
        wSql = wSql & ",tb1.J0011 as tb1_J0011"
        wSql = wSql & ",tb1.J0012 as tb1_J0012"
        wSql = wSql & ",tb1.J0013 as tb1_J0013"
        wSql = wSql & ",tb1.J0014 as tb1_J0014"     '1:入院食事回数
        wSql = wSql & ",tb1.J0015 as tb1_J0015"     '2:入院外食事回数
        wSql = wSql & ",tb1.J0016 as tb1_J0016"     '3:食事負担額
        wSql = wSql & ",tb1.J0017 as tb1_J0017"     '1/2公費(保険)適用判定
        wSql = wSql & ",tb1.J0018 as tb1_J0018"     '食事療養費調整額
        wSql = wSql & ",tb1.J0019 as tb1_J0019"     '1/2公費判定
        wSql = wSql & " from JISY08KF721 as tb1"
        ' Any gikbn1 other than 0 or 1 fails both OR branches and matches no rows.
        wSql = wSql & "  where tb1.NENDO =  '" & FiscalYear & "' " _
                    & " and  tb1.TCD =  " & PrefectureNumber.ToString _
                    & "  and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0) or" _
                    & " ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)" _
                    & "  = 1  and   " & gikbn1.ToString & "= 1))" _
                    & "  and  tb1.HCD between 300 and 887" _
                    & "  and  tb1.KBN = '7225' "

        Try
            ''UPGRADE_WARNING: オブジェクト db の既定のメンバーを解決できませんでした。 詳細については、'ms-help://MS.VSCC.v100/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"' をクリックしてください。
            dataReader = _database.ExecuteSql2(wSql)
            ' An empty result skips the loop and still returns True.
            If dataReader.HasRows Then
                While dataReader.Read()
                    Dim N_Nendo As Date
                    Dim N_J0017 As Decimal
                    Dim N_J0011 As Decimal
                    Dim N_J0012 As Decimal
                    Dim N_J0014 As Decimal
                    Dim N_J0015 As Decimal
                    Dim N_J0016 As Decimal

                    Dim N_率 As Decimal
                    Dim N_調整額 As Decimal
                    Dim N_負担額 As Decimal
                    Dim N_負担額10 As Decimal
                    Dim N_負担額18 As Decimal
                    Dim N_負担額oth As Decimal

                    Dim updateSql As String

                    N_Nendo = dataReader("tb1_NENDO")
                    N_J0011 = dataReader("tb1_J0011")
                    N_J0012 = dataReader("tb1_J0012")
                    N_J0014 = dataReader("tb1_J0014")
                    N_J0015 = dataReader("tb1_J0015")
                    N_J0016 = dataReader("tb1_J0016")
                    ' N_J0017 is both a multiplier below and the value written back to J0017, so
                    ' the row ends up holding the factor its amounts were computed with.
                    N_J0017 = Refer2("JISY08F21C", "J0017", "NENDO = '" & dataReader("tb1_NENDO") _
                               & "'" & " And " & "TCD" & " = " & dataReader("tb1_TCD") _
                               & " And " & "HCD" & " = " & dataReader("tb1_HCD") _
                               & " And " & "DIV" & " = " & dataReader("tb1_DIV"), "")
                    ' Adjustment is (J0011 − J0014) × J0017 rounded down to a whole number; e.g.
                    ' J0011 = 1000, J0014 = 200, J0017 = 0.5 gives 400.
                    N_調整額 = _common.Round((N_J0011 - N_J0014) * N_J0017, 0, enmRoundType.ROUND_DOWN)
                    ' The rate comes from 基礎率 for this row's year with 区分コード 13 and is used only
                    ' in the DIV 01–09 formula.
                    N_率 = Refer2("基礎率", "率", "年度 = '" & N_Nendo & "'" & " And " & "区分コード" & " = " & "13", "")
                    ' Nine tenths of the adjustment plus adjustment × rate, each rounded down
                    ' separately; e.g. 400 with rate 0.1 gives 360 + 40 = 400.
                    N_負担額10 = _common.Round(N_調整額 * 9 / 10, 0, enmRoundType.ROUND_DOWN) _
                               + _common.Round(N_調整額 * N_率, 0, enmRoundType.ROUND_DOWN)

                    ' Ratio (rounded-down nine tenths of (J0011 − J0014) plus J0016) ÷ (J0011 −
                    ' J0014), kept to 8 decimals, times the adjustment and rounded down. It is 0
                    ' when J0011 equals J0014, which avoids dividing by zero. E.g. difference 800
                    ' and J0016 = 80 gives (720 + 80) / 800 = 1, so 400 × 1 = 400.
                    N_負担額18 = _common.Round(If(N_J0011 - N_J0014 = 0, 0, _
                               _common.Round((_common.Round((N_J0011 - N_J0014) * 9 / 10, 0, enmRoundType.ROUND_DOWN) + N_J0016) / (N_J0011 - N_J0014), 8, enmRoundType.ROUND_OFF) * N_調整額), 0, enmRoundType.ROUND_DOWN)
                    ' For DIV outside both ranges, the burden is J0012 × J0017 rounded down.
                    N_負担額oth = _common.Round((N_J0012 * N_J0017), 0, enmRoundType.ROUND_DOWN)

                    ' DIV is compared as text, so the ranges work for two-digit zero-padded codes:
                    ' '05' picks N_負担額10, '12' picks N_負担額18, and '20' picks N_負担額oth.
                    N_負担額 = If(dataReader("tb1_DIV") >= "01" And dataReader("tb1_DIV") <= "09", N_負担額10, _
                                If(dataReader("tb1_DIV") >= "10" And dataReader("tb1_DIV") <= "18", N_負担額18, _
                                N_負担額oth))

                    updateSql = "UPDATE JISY08KF721 SET "
                    ' J0001–J0004 and J0010 are copied from the matching JISY08F21C row. Appending
                    ' "" makes the lookup result a string, and doubling single quotes keeps the
                    ' value a valid quoted SQL literal.
                    updateSql = updateSql & " J0001 = " & " '" & _
                       (Refer("JISY08F21C", "J0001", "NENDO = '" & dataReader("tb1_NENDO") _
                               & "'" & " And " & "TCD" & " = " & dataReader("tb1_TCD") _
                               & " And " & "HCD" & " = " & dataReader("tb1_HCD") _
                               & " And " & "DIV" & " = " & dataReader("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    updateSql = updateSql & ",J0002 = " & " '" & _
                       (Refer("JISY08F21C", "J0002", "NENDO = '" & dataReader("tb1_NENDO") _
                               & "'" & " And " & "TCD" & " = " & dataReader("tb1_TCD") _
                               & " And " & "HCD" & " = " & dataReader("tb1_HCD") _
                               & " And " & "DIV" & " = " & dataReader("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    updateSql = updateSql & ",J0003 = " & " '" & _
                       (Refer("JISY08F21C", "J0003", "NENDO = '" & dataReader("tb1_NENDO") _
                               & "'" & " And " & "TCD" & " = " & dataReader("tb1_TCD") _
                               & " And " & "HCD" & " = " & dataReader("tb1_HCD") _
                               & " And " & "DIV" & " = " & dataReader("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    updateSql = updateSql & ",J0004 = " & " '" & _
                       (Refer("JISY08F21C", "J0004", "NENDO = '" & dataReader("tb1_NENDO") _
                               & "'" & " And " & "TCD" & " = " & dataReader("tb1_TCD") _
                               & " And " & "HCD" & " = " & dataReader("tb1_HCD") _
                               & " And " & "DIV" & " = " & dataReader("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    updateSql = updateSql & ",J0010 = " & " '" & _
                       (Refer("JISY08F21C", "J0010", "NENDO = '" & dataReader("tb1_NENDO") _
                               & "'" & " And " & "TCD" & " = " & dataReader("tb1_TCD") _
                               & " And " & "HCD" & " = " & dataReader("tb1_HCD") _
                               & " And " & "DIV" & " = " & dataReader("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    ' J0013 is J0011 − J0012 − J0014 − J0015; e.g. 1000 − 100 − 200 − 50 = 650.
                    updateSql = updateSql & ",J0013 = " & " " & N_J0011 - N_J0012 - N_J0014 - N_J0015
                    updateSql = updateSql & ",J0017 = " & " " & N_J0017
                    updateSql = updateSql & ",J0018 = " & " " & N_調整額
                    updateSql = updateSql & ",J0019 = " & " " & N_負担額


                    ' PKSEQ ties the update to exactly the row just read.
                    updateSql += " where PKSEQ = " & dataReader("tb1_PKSEQ") & ";"
                    ''UPGRADE_WARNING: オブジェクト db の既定のメンバーを解決できませんでした。 詳細については、'ms-help://MS.VSCC.v100/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"' をクリックしてください。
                    _database.ExecuteSql(updateSql)
                End While
            End If
            flag = True
            Return flag

        Catch ex As Exception
            ' Prefixes the method name to the message and keeps the original exception as the
            ' inner exception.
            Throw New Exception("J070225F更1 " + ex.Message, ex)
        Finally
            ' Disposes the reader on both the success and failure paths.
            If dataReader IsNot Nothing Then
                dataReader.Dispose()
            End If
        End Try
    End Function
End Class
