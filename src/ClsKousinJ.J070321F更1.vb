' Recalculates the fiscal-year totals for the KBN '7321' rows of JISY08KF731 and writes the
' results back to each row. Rows are chosen by fiscal year and prefecture, with HCD between 300
' and 887. gikbn1 picks the insurer filter. For each row, J0001–J0004 and J0010 are copied from
' the JISY08F111 row with the same NENDO, TCD, HCD and DIV. J0013 and J0017–J0019 are computed,
' and one UPDATE per row is issued, keyed by PKSEQ.
Option Explicit On

Imports System.Data.SqlClient
Imports System.Data.Odbc

Partial Public Class ClsKousinJ

    '事業年度情報


    ''' <summary>
    ''' 事業年度集計－Ｊデータ更新処理
    ''' </summary>
    Public Function J070321F更1(ByVal gikbn1 As Integer) As Boolean

        ' Starts as Nothing so the Finally block can tell whether a reader was opened before
        ' disposing it.
        Dim dBReader As OdbcDataReader = Nothing      'DBReaderオブジェクト
        ' Result flag. It becomes True only after every row has been updated without an exception.
        Dim jimin As Boolean = False

        Dim sSQL As String                              'SQL文
        Dim sUPDATE As String                           'UPDATE文

        '読込キーに年度,都道府県,保険者,区分（KBN）をセット
        sSQL = "select " &
               " tb1.PKSEQ as tb1_PKSEQ" &
               ",tb1.NENDO as tb1_NENDO" &
               ",tb1.TUKI as tb1_TUKI" &
               ",tb1.TCD as tb1_TCD" &
               ",tb1.HCD as tb1_HCD" &
               ",tb1.DIV as tb1_DIV" &
               ",tb1.KBN as tb1_KBN" &
               ",tb1.CHKKEY as tb1_CHKKEY" &
               ",tb1.J0001 as tb1_J0001" &
               ",tb1.J0002 as tb1_J0002" &
               ",tb1.J0003 as tb1_J0003" &
               ",tb1.J0004 as tb1_J0004" &
               ",tb1.J0010 as tb1_J0010" &
               ",tb1.J0011 as tb1_J0011" &
               ",tb1.J0012 as tb1_J0012" &
               ",tb1.J0013 as tb1_J0013" &
               ",tb1.J0014 as tb1_J0014" &
               ",tb1.J0015 as tb1_J0015" &
               ",tb1.J0016 as tb1_J0016" &
               ",tb1.J0017 as tb1_J0017" &
               ",tb1.J0018 as tb1_J0018" &
               ",tb1.J0019 as tb1_J0019" &
               " from JISY08KF731 as tb1" &
               "  where tb1.NENDO = " & " '" & Me.FiscalYear & "' " &
               " and " &
               " tb1.TCD =  " & Me.PrefectureNumber.ToString & " " &
               " and " & _
               " ((tb1.HCD =  " & Me.InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0)" & _
               " or ( (select SEL from 保険者マスタ where " & _
               " TCD = tb1.TCD " & _
               " and  HCD = tb1.HCD)" & _
                 "  = 1  and   " & gikbn1.ToString & "= 1))" & _
               " " &
               " and " &
               " tb1.HCD between 300 and 887 " &
               " and " &
               " tb1.KBN = '7321' "

        ' The HCD filter keeps only the configured insurer when gikbn1 is 0, or every insurer
        ' whose 保険者マスタ SEL is 1 when gikbn1 is 1. Any other value matches no row.
        Try

            '読込キーに該当するデータをSELECT
            dBReader = _database.ExecuteSql2(sSQL)

            ' When no row matches, nothing is updated but the function still returns True.
            If dBReader.HasRows Then
                While dBReader.Read

                    'ＤＢデータを変数に格納
                    Dim tb1_NENDO As Date = dBReader("tb1_NENDO")
                    Dim tb1_J0011 As Decimal = dBReader("tb1_J0011")
                    Dim tb1_J0012 As Decimal = dBReader("tb1_J0012")
                    Dim tb1_J0014 As Decimal = dBReader("tb1_J0014")
                    Dim tb1_J0015 As Decimal = dBReader("tb1_J0015")
                    Dim tb1_J0016 As Decimal = dBReader("tb1_J0016")
                    ' The J0017 rate comes from the matching JISY08F111 row and is rounded to 4
                    ' decimals. The same rate is stored back as J0017 and used for J0018 and
                    ' J0020.
                    Dim wk_J0017 As Decimal = _common.Round(Refer2("JISY08F111", "J0017", "NENDO = " & "'" & dBReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dBReader("tb1_TCD") & " And " & "HCD" & " = " & dBReader("tb1_HCD") & " And " & "DIV" & " = " & dBReader("tb1_DIV"), ""), 4, enmRoundType.ROUND_OFF)
                    ' Example: J0011 1000, J0014 200 and rate 0.1234 give 800 × 0.1234 = 98.72,
                    ' rounded down to 98.
                    Dim wk_J0018 As Decimal = _common.Round(((tb1_J0011 - tb1_J0014) * wk_J0017), 0, enmRoundType.ROUND_DOWN)
                    ' The zero check avoids dividing by zero. Continuing the example with J0016
                    ' 160: floor(800×8/10) = 640, plus 160 is 800, divided by 800 is 1, times 98
                    ' gives 98.
                    Dim wk_J0019 As Decimal = If((tb1_J0011 - tb1_J0014) = 0, 0, _common.Round(_common.Round(((_common.Round((((tb1_J0011 - tb1_J0014) * 8) / 10), 0, enmRoundType.ROUND_DOWN) + tb1_J0016) / (tb1_J0011 - tb1_J0014)), 8, enmRoundType.ROUND_OFF) * wk_J0018, 0, enmRoundType.ROUND_DOWN))
                    Dim wk_J0020 As Decimal = _common.Round((tb1_J0012 * wk_J0017), 0, enmRoundType.ROUND_DOWN)
                    ' Rate from 基礎率 for the row's year with 区分コード 13, rounded to 8 decimals.
                    Dim kijunkinitem As Decimal = _common.Round(Refer2("基礎率", "率", "年度 = '" & tb1_NENDO & "' And 区分コード = 13", ""), 8, enmRoundType.ROUND_OFF)
                    ' Adds 8/10 of J0018 and J0018 times the 基礎率 rate, each rounded down
                    ' separately. With J0018 98 the first part is floor(78.4) = 78.
                    Dim wk_J0021 As Decimal = _common.Round(((wk_J0018 * 8) / 10), 0, enmRoundType.ROUND_DOWN) + _common.Round(wk_J0018 * kijunkinitem, 0, enmRoundType.ROUND_DOWN)
                    ' DIV 01–09 takes wk_J0021, DIV 10–18 takes wk_J0019, and any other DIV takes
                    ' wk_J0020 (J0012 times the rate, rounded down).
                    Dim wk_J0022 As Decimal = If((dBReader("tb1_DIV") >= "01" And dBReader("tb1_DIV") <= "09"), wk_J0021, If((dBReader("tb1_DIV") >= "10" And dBReader("tb1_DIV") <= "18"), wk_J0019, wk_J0020))

                    'テーブル更新
                    sUPDATE = "UPDATE JISY08KF731 SET "
                    ' Text values are wrapped in quotes with embedded single quotes doubled. A
                    ' missing source value is written as an empty string.
                    sUPDATE &= " J0001 = " & " '" & (Refer("JISY08F111", "J0001", "NENDO = " & "'" & dBReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dBReader("tb1_TCD") & " And " & "HCD" & " = " & dBReader("tb1_HCD") & " And " & "DIV" & " = " & dBReader("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    sUPDATE &= ",J0002 = " & " '" & (Refer("JISY08F111", "J0002", "NENDO = " & "'" & dBReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dBReader("tb1_TCD") & " And " & "HCD" & " = " & dBReader("tb1_HCD") & " And " & "DIV" & " = " & dBReader("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    sUPDATE &= ",J0003 = " & " '" & (Refer("JISY08F111", "J0003", "NENDO = " & "'" & dBReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dBReader("tb1_TCD") & " And " & "HCD" & " = " & dBReader("tb1_HCD") & " And " & "DIV" & " = " & dBReader("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    sUPDATE &= ",J0004 = " & " '" & (Refer("JISY08F111", "J0004", "NENDO = " & "'" & dBReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dBReader("tb1_TCD") & " And " & "HCD" & " = " & dBReader("tb1_HCD") & " And " & "DIV" & " = " & dBReader("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    sUPDATE &= ",J0010 = " & " '" & (Refer("JISY08F111", "J0010", "NENDO = " & "'" & dBReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dBReader("tb1_TCD") & " And " & "HCD" & " = " & dBReader("tb1_HCD") & " And " & "DIV" & " = " & dBReader("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    ' Example: J0011 1000, J0012 100, J0014 200 and J0015 50 give J0013 650.
                    sUPDATE &= ",J0013 = " & " " & CStr(tb1_J0011 - tb1_J0012 - tb1_J0014 - tb1_J0015)
                    sUPDATE &= ",J0017 = " & " " & CStr(wk_J0017)
                    sUPDATE &= ",J0018 = " & " " & CStr(wk_J0018)
                    ' J0019 is written from the DIV-selected wk_J0022, not from wk_J0019.
                    sUPDATE &= ",J0019 = " & " " & CStr(wk_J0022)

                    'UPDATE文のWHERE部分を作成
                    sUPDATE += " where PKSEQ = " & dBReader("tb1_PKSEQ") & ";"

                    'UPDATE文実行
                    _database.ExecuteSql(sUPDATE)


                End While
            End If
            jimin = True

        Catch ex As Exception
            ' Rewraps any failure with the method name prefixed and keeps the original as the
            ' inner exception.
            Throw New Exception("J070321F更1 " & ex.Message, ex)

        Finally
            ' Runs on both success and failure, so the reader is released either way.
            If dBReader IsNot Nothing Then dBReader.Dispose()

        End Try

        Return jimin

    End Function


End Class
