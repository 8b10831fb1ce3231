' Recomputes monthly figures in each matching JISY09F31 row and writes them back. It selects rows
' for the current FiscalYear, PrefectureNumber and HCD range 300 to 887, derives amounts from the
' row, the matching JISY08F31 row and a 基礎率 rate, then updates the row by PKSEQ. Reading and
' updating share one loop, with one UPDATE sent per row while the reader is still open.
Imports System.Math

Imports System.Data.Odbc


Partial Public Class ClsKousinJ

#Region "月次事業更新"
    ''' <summary>
    ''' gikbn1 selects the insurer filter: 0 keeps only InsurerNumber, 1 keeps every insurer whose
    ''' 保険者マスタ SEL is 1, and any other value matches no row.
    ''' </summary>
    Public Function J08031F更1(gikbn1 As Integer) As Boolean
        ' Starts as Nothing so the Finally block can tell whether a reader was ever opened.
        Dim dr As OdbcDataReader = Nothing   '//Execute SQL文
        Dim bln As Boolean = False
        ' These locals are overwritten for each row read, so nothing carries from one row to the
        ' next.
        Dim auf_NENDO As Date
        Dim auf_J0011 As Decimal
        Dim auf_J0012 As Decimal
        Dim auf_J0014 As Decimal
        Dim auf_J0015 As Decimal
        Dim auf_J0016 As Decimal
        Dim auf_J0017 As Decimal
        Dim auf_J0018 As Decimal
        Dim auf_J0019 As Decimal
        Dim auf_J0020 As Decimal
        Dim auf_J0021 As Decimal
        Dim auf_J0022 As Decimal
        Dim auf_J0023 As Decimal

        ' Every column gets a tb1_ alias, and the reads in the loop use those alias names.
        Dim sql As String = "select "
        sql += " tb1.PKSEQ as tb1_PKSEQ"         'PKSEQ
        sql += ",tb1.NENDO as tb1_NENDO"         '年度
        sql += ",tb1.TUKI as tb1_TUKI"           '月
        sql += ",tb1.TCD as tb1_TCD"             '都道府県コード
        sql += ",tb1.HCD as tb1_HCD"             '保険者コード
        sql += ",tb1.DIV as tb1_DIV"             '階層コード
        sql += ",tb1.CHKKEY as tb1_CHKKEY"       'チェックキー
        sql += ",tb1.J0001 as tb1_J0001"         '予防給付
        sql += ",tb1.J0002 as tb1_J0002"         '予防給付率
        sql += ",tb1.J0003 as tb1_J0003"         '総合事業
        sql += ",tb1.J0004 as tb1_J0004"         '総合事業率
        sql += ",tb1.J0010 as tb1_J0010"         '地域支援事業（計）
        sql += ",tb1.J0011 as tb1_J0011"         '介護予防支援費見込み額
        sql += ",tb1.J0012 as tb1_J0012"         '初回加算
        sql += ",tb1.J0013 as tb1_J0013"         '残額
        sql += ",tb1.J0014 as tb1_J0014"         '国集計依頼分
        sql += ",tb1.J0015 as tb1_J0015"         '前月支払
        sql += ",tb1.J0016 as tb1_J0016"         '返還金等
        sql += ",tb1.J0017 as tb1_J0017"         '地域支援事業費　負担割合
        sql += ",tb1.J0018 as tb1_J0018"         '介護予防支援費に対する地域支援事業費
        sql += ",tb1.J0019 as tb1_J0019"         '保険料充当

        sql += " from JISY09F31 as tb1"

        'SQL文追加
        sql += "  where tb1.NENDO =  '" & FiscalYear & "'" & _
             "  and  tb1.TCD =  " & PrefectureNumber.ToString & _
             "  and  ((tb1.HCD =  " & InsurerNumber.ToString() & "  and   " & gikbn1.ToString() & " = 0)" &
             " or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString() & "= 1))" &
             "  and  tb1.HCD between 300 and 887 "

        Try
            'Executeメソッドによってクエリを実行します。
            dr = _database.ExecuteSql2(sql)

            ' With no rows, nothing is updated and the function still returns True.
            If dr.HasRows = True Then
                While dr.Read()
                    auf_NENDO = dr("tb1_NENDO")
                    auf_J0011 = dr("tb1_J0011")

                    auf_J0012 = dr("tb1_J0012")

                    auf_J0014 = dr("tb1_J0014")

                    auf_J0015 = dr("tb1_J0015")

                    auf_J0016 = dr("tb1_J0016")

                    ' J0017 is taken from the JISY08F31 row with the same NENDO, TCD, HCD and DIV,
                    ' rounded to 4 decimals.
                    auf_J0017 = _common.Round(Refer2("JISY08F31", "J0017", "NENDO = '" & dr("tb1_NENDO") & "'" &
                                                " And " & "TCD" & " = " & dr("tb1_TCD") &
                                                " And " & "HCD" & " = " & dr("tb1_HCD") &
                                                " And " & "DIV" & " = " & dr("tb1_DIV"), ""), 4, enmRoundType.ROUND_OFF)
                    ' Example: J0011 = 1000, J0014 = 200 and J0017 = 0.5 give J0018 = floor(800 *
                    ' 0.5) = 400.
                    auf_J0018 = _common.Round((auf_J0011 - auf_J0014) * auf_J0017, 0, enmRoundType.ROUND_DOWN)
                    ' The zero check avoids dividing by zero. Continuing the example with J0016 =
                    ' 40: floor(800 * 7 / 10) = 560, (560 + 40) / 800 = 0.75, and 0.75 * 400 gives
                    ' J0019 = 300.
                    auf_J0019 = If((auf_J0011 - auf_J0014) = 0, 0,
                                  _common.Round(
                                  _common.Round(((_common.Round((auf_J0011 - auf_J0014) * 7 / 10, 0, enmRoundType.ROUND_DOWN) + auf_J0016) / (auf_J0011 - auf_J0014)), 8, enmRoundType.ROUND_OFF) * auf_J0018, 0, enmRoundType.ROUND_DOWN))
                    auf_J0020 = _common.Round(auf_J0012 * auf_J0017, 0, enmRoundType.ROUND_DOWN)

                    ' The rate is read for the row's year and 区分コード 13, then rounded to 8
                    ' decimals.
                    auf_J0021 = _common.Round(Refer2("基礎率", "率", "年度 = '" & auf_NENDO & "' And 区分コード = 13", ""), 8, enmRoundType.ROUND_OFF)
                    ' With J0018 = 400 and a rate of 0.125, this gives floor(280) + floor(50) =
                    ' 330.
                    auf_J0022 = _common.Round(auf_J0018 * 7 / 10, 0, enmRoundType.ROUND_DOWN) + _common.Round(auf_J0018 * auf_J0021, 0, enmRoundType.ROUND_DOWN)
                    ' DIV is compared as text: "05" picks J0022, "12" picks J0019, and anything
                    ' else, such as "20", picks J0020.
                    auf_J0023 = If(dr("tb1_DIV") >= "01" And dr("tb1_DIV") <= "09", auf_J0022, If(dr("tb1_DIV") >= "10" And dr("tb1_DIV") <= "18", auf_J0019, auf_J0020))


                    sql = "UPDATE JISY09F31 SET "
                    ' Copied values are turned into text and their quotes doubled so they stay
                    ' inside the SQL string literal.
                    sql += " J0001 =  '" & (Refer("JISY08F31", "J0001", "NENDO = '" & dr("tb1_NENDO") & "'" &
                                                " And " & "TCD" & " = " & dr("tb1_TCD") &
                                                " And " & "HCD" & " = " & dr("tb1_HCD") &
                                                " And " & "DIV" & " = " & dr("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    sql += ",J0002 =  '" & (Refer("JISY08F31", "J0002", "NENDO = '" & dr("tb1_NENDO") & "'" &
                                            " And " & "TCD" & " = " & dr("tb1_TCD") &
                                            " And " & "HCD" & " = " & dr("tb1_HCD") &
                                            " And " & "DIV" & " = " & dr("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    sql += ",J0003 =  '" & (Refer("JISY08F31", "J0003", "NENDO = '" & dr("tb1_NENDO") & "'" &
                                            " And " & "TCD" & " = " & dr("tb1_TCD") &
                                            " And " & "HCD" & " = " & dr("tb1_HCD") &
                                            " And " & "DIV" & " = " & dr("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    sql += ",J0004 =  '" & (Refer("JISY08F31", "J0004", "NENDO = '" & dr("tb1_NENDO") & "'" &
                                            " And " & "TCD" & " = " & dr("tb1_TCD") &
                                            " And " & "HCD" & " = " & dr("tb1_HCD") &
                                            " And " & "DIV" & " = " & dr("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    sql += ",J0010 =  '" & (Refer("JISY08F31", "J0010", "NENDO = '" & dr("tb1_NENDO") & "'" &
                                            " And " & "TCD" & " = " & dr("tb1_TCD") &
                                            " And " & "HCD" & " = " & dr("tb1_HCD") &
                                            " And " & "DIV" & " = " & dr("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    ' J0013 is rebuilt from the values read: J0011 minus J0012, J0014 and J0015.
                    sql += ",J0013 =  " & auf_J0011 - auf_J0012 - auf_J0014 - auf_J0015 & ""
                    sql += ",J0017 =  " & auf_J0017 & ""
                    sql += ",J0018 =  " & auf_J0018 & ""
                    ' J0019 receives the DIV-selected amount J0023, not the auf_J0019 figure.
                    sql += ",J0019 =  " & auf_J0023 & ""
                    ' Keying on PKSEQ limits each UPDATE to the row just read.
                    sql += " where PKSEQ = " & dr("tb1_PKSEQ") & ";"

                    _database.ExecuteSql(sql)

                End While
            End If

            ' Reached only when no exception occurred, so a returned value is always True.
            bln = True

        Catch ex As Exception
            ' The method name is added to the message, and the original exception is kept as the
            ' inner exception.
            Throw New Exception("J08031F更1 " & ex.Message, ex)
        Finally
            ' Runs on success and on failure, so an open reader is always released.
            If dr IsNot Nothing Then dr.Dispose()
        End Try
        Return bln
    End Function
#End Region

End Class
