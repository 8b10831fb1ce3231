' Recalculates the adjustment and levy figures in HENY09F21 for the current fiscal year and
' prefecture, and writes them back row by row. A select pulls each matching row. The loop derives
' the adjustment rate, the adjustment amount and a levy amount from the row's totals and from the
' 基礎率 and 附表事業名 tables. It then issues one UPDATE per row, keyed on PKSEQ. The method returns True
' once every row is processed, and any failure comes out as an exception prefixed with the method
' name.
Option Strict Off
Imports System.Data.Odbc
Partial Public Class ClsKousinH

    '更新1
    Public Function H082F更1(ByVal gikbn1 As Integer) As Boolean
        Dim reader1 As OdbcDataReader = Nothing
        Dim Sql As String

        Sql = "select "
        Sql = Sql & " tb1.PKSEQ as tb1_PKSEQ"
        Sql = Sql & ",tb1.NENDO as tb1_NENDO"
        Sql = Sql & ",tb1.TUKI as tb1_TUKI"
        Sql = Sql & ",tb1.TCD as tb1_TCD"
        Sql = Sql & ",tb1.HCD as tb1_HCD"
        Sql = Sql & ",tb1.DIV as tb1_DIV"
        Sql = Sql & ",tb1.CHKKEY as tb1_CHKKEY"
        Sql = Sql & ",tb1.H0001 as tb1_H0001"        'H0001 内容/中名称
        Sql = Sql & ",tb1.H0002 as tb1_H0002"        'H0002 大コード
        Sql = Sql & ",tb1.H0003 as tb1_H0003"        'H0003 中コード
        Sql = Sql & ",tb1.H0004 as tb1_H0004"        'H0004 小コード
        Sql = Sql & ",tb1.H0010 as tb1_H0010"        'H0010 大名称
        Sql = Sql & ",tb1.H0011 as tb1_H0011"        'H0011 総額委託支払額
        Sql = Sql & ",tb1.H0012 as tb1_H0012"        'H0012 審査支払手数料
        Sql = Sql & ",tb1.H0013 as tb1_H0013"        'H0013 保険事業費
        Sql = Sql & ",tb1.H0161 as tb1_H0161"        'H0161 基礎額（0.6%納付金）
        Sql = Sql & ",tb1.H0014 as tb1_H0014"        'H0014 高齢者医療確保交付金
        Sql = Sql & ",tb1.H0015 as tb1_H0015"        'H0015 前期高齢者納付金等
        Sql = Sql & ",tb1.H0016 as tb1_H0016"        'H0016 老人医療費拠出金
        Sql = Sql & ",tb1.H0017 as tb1_H0017"        'H0017 調整率
        Sql = Sql & ",tb1.H0018 as tb1_H0018"        'H0018 調整額
        Sql = Sql & ",tb1.H0019 as tb1_H0019"        'H0019 納付金算定額
        Sql = Sql & " from HENY09F21 as tb1"

        ' When gikbn1 is 0, only the current insurer's rows match. When it is 1, rows of every
        ' insurer flagged SEL = 1 in 保険者マスタ match instead. Any other value matches nothing. Both
        ' cases are limited to HCD 001 through 887.
        Sql = Sql & "  where tb1.NENDO =  '" & FiscalYear & "' " _
            & " and  tb1.TCD =  " & PrefectureNumber.ToString _
            & "  and  ((tb1.HCD =  " & InsurerNumber.ToString _
            & "  and   " & gikbn1.ToString & " = 0)" _
            & " or ( (select SEL from 保険者マスタ where " _
            & " TCD = tb1.TCD " _
            & " and  HCD = tb1.HCD)  = 1 " _
            & " and   " & gikbn1.ToString & "= 1))" _
            & "  and  tb1.HCD between 001 and 887 "

        Try
            reader1 = _database.ExecuteSql2(Sql)
            If reader1.HasRows Then
                Do While reader1.Read()
                    '年度
                    Dim wNENDO As Date = reader1("tb1_NENDO")
                    Dim div As Decimal = reader1("tb1_DIV")
                    Dim naiyoadd As String
                    'H0001 内容/中名称
                    If IsDBNull(reader1("tb1_H0001")) Then
                        naiyoadd = ""
                    Else
                        naiyoadd = reader1("tb1_H0001")
                    End If
                    ' Quotes are doubled so the code can be embedded in the SQL literals below.
                    Dim naiyoaddSql As String = naiyoadd.Replace("'", "''")

                    'H0011 総額委託支払額
                    Dim Hh0011 As Decimal = reader1("tb1_H0011")
                    Dim Hh0012 As Decimal = reader1("tb1_H0012")
                    Dim Hh0014 As Decimal = reader1("tb1_H0014")
                    Dim Hh0015 As Decimal = reader1("tb1_H0015")
                    Dim Hh0016 As Decimal = reader1("tb1_H0016")
                    '追加 2017/02/24
                    Dim Hh0100 As Decimal = _commonHelper.Round(If(reader1("tb1_HCD") >= "001" And reader1("tb1_HCD") <= "299", _
                                                        Refer2("基礎率", "率", "年度 = '" & FiscalYear & "' And 区分コード = 01", ""), _
                                                        If(reader1("tb1_HCD") >= "300" And reader1("tb1_HCD") <= "887", _
                                                            Refer2("基礎率", "率", "年度 = '" & FiscalYear & "' And 区分コード = 05", ""), 0)), 4, enmRoundType.ROUND_OFF)
                    Dim Hh0017 As Decimal = _commonHelper.Round(Refer2("附表事業名", "調整率", "NENDO = '" & wNENDO & "' And 区分 = 1 And CD = '" & naiyoaddSql & "'", ""), 4, enmRoundType.ROUND_OFF)
                    ' The adjustment amount is (H0011 − H0014) × rate, truncated. For example,
                    ' 1000 − 200 with a rate of 0.5 gives 400.
                    Dim Hh0018 As Decimal = _commonHelper.Round((Hh0011 - Hh0014) * Hh0017, 0, enmRoundType.ROUND_DOWN)


                    ' This is 80% of the adjustment amount plus amount × base rate, each
                    ' truncated. With 400 and a rate of 0.05, it gives 320 + 20 = 340.
                    Dim Hh0161 As Decimal = _commonHelper.Round((Hh0018 * 8 / 10), 0, enmRoundType.ROUND_DOWN) + _commonHelper.Round(Hh0018 * Hh0100, 0, enmRoundType.ROUND_DOWN)
                    ' The ratio (truncated 80% of the base + H0016) / base is truncated to 4
                    ' places and then multiplied by the adjustment amount. A zero base yields 0
                    ' instead of dividing. With a base of 800 and H0016 of 160, the ratio is (640
                    ' + 160) / 800 = 1.0000.
                    Dim Hh0161x As Decimal = _commonHelper.Round(If(Not (Hh0011 - Hh0014) = 0, _commonHelper.Round((_commonHelper.Round((Hh0011 - Hh0014) * 8 / 10, 0, enmRoundType.ROUND_DOWN) + Hh0016) / (Hh0011 - Hh0014), 4, enmRoundType.ROUND_DOWN) * Hh0018, 0), 0, enmRoundType.ROUND_DOWN)

                    Dim Hh0019 As Decimal = _commonHelper.Round(Hh0012 * Hh0017, 0, enmRoundType.ROUND_DOWN)

                    ' DIV selects the stored levy: 31–60 takes Hh0019, 16–30 takes Hh0161x, and
                    ' every other value takes Hh0161.
                    Dim Hh0019x As Decimal = If(reader1("tb1_DIV") >= "31" And reader1("tb1_DIV") <= "60", Hh0019, If(reader1("tb1_DIV") >= "16" And reader1("tb1_DIV") <= "30", Hh0161x, Hh0161))


                    '更新（納付金内訳表（附表７の２より））
                    Sql = "UPDATE HENY09F21 SET "
                    Sql = Sql & " H0001 =  '" & naiyoaddSql & "'"

                    If naiyoadd = "" Then
                        Sql = Sql & ",H0002 =  ''"
                        Sql = Sql & ",H0003 =  ''"
                        Sql = Sql & ",H0004 =  ''"
                    Else
                        ' A non-empty H0001 is split into three 2-character codes. A value shorter
                        ' than six characters makes Substring throw, which ends the whole run
                        ' through the Catch.
                        Sql = Sql & ",H0002 =  '" & naiyoadd.Substring(0, 2).Replace("'", "''") & "'"
                        Sql = Sql & ",H0003 =  '" & naiyoadd.Substring(2, 2).Replace("'", "''") & "'"
                        Sql = Sql & ",H0004 =  '" & naiyoadd.Substring(4, 2).Replace("'", "''") & "'"
                    End If

                    Sql = Sql & ",H0010 =  '" & (Refer("附表事業名", "中名称", "NENDO = '" & wNENDO & "' And 区分 = 1 And CD = '" & naiyoaddSql & "'", "") & "").Replace("'", "''") & "'"
                    ' H0013 is the remainder of the total after review fees and both levies are
                    ' subtracted.
                    Sql = Sql & ",H0013 =  " & (Hh0011 - Hh0012 - Hh0014 - Hh0015)
                    Sql = Sql & ",H0017 =  " & _commonHelper.Round(Hh0017, 4, enmRoundType.ROUND_OFF)
                    Sql = Sql & ",H0018 =  " & _commonHelper.Round(Hh0018, 0, enmRoundType.ROUND_DOWN)
                    Sql = Sql & ",H0019 =  " & Hh0019x

                    ' PKSEQ targets exactly the row just read, so each row is updated
                    ' independently.
                    Sql += " where PKSEQ = " & reader1("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(Sql)

                Loop
            End If

            ' This point is reached only after every selected row has been updated. The Finally
            ' block still runs after Exit Function.
            H082F更1 = True
            Exit Function
        Catch ex As Exception
            ' The original exception is kept as the inner exception, so callers can see which step
            ' failed.
            Throw New Exception("H082F更1 " & ex.Message, ex)
        Finally
            ' The reader is released on both success and failure.
            If reader1 IsNot Nothing Then
                reader1.Dispose()
            End If

        End Try

    End Function

End Class
