' Recomputes stored amounts in HENY09F11 rows for the current FiscalYear and PrefectureNumber,
' then writes each row back. When gikbn1 is 0 it covers only InsurerNumber; when it is 1 it covers
' every insurer whose 保険者マスタ SEL is 1, in both cases only HCD 001 to 887. Each row's 附表率 comes
' from 附表事業名 by its H0001 code, and its 給付率 comes from 基礎率 by HCD range. These feed H0018 and one
' of three H0019 formulas chosen by DIV. Updates run through _database.ExecuteSql while the reader
' is still open.
Imports System.Data.Odbc
Partial Public Class ClsKousinH

    '//附加保険料率再計算:被保険者数("附表" 62～66行目)
    Public Function H081F更1(ByVal gikbn1 As Integer) As Boolean
        ' Declared outside Try so that Finally can dispose it even when the query or an update
        ' throws.
        Dim dr As OdbcDataReader = Nothing          ''//追加
        H081F更1 = False

        Dim SQL As String = "select "
        SQL &= " tb1.PKSEQ as tb1_PKSEQ"
        SQL &= ",tb1.NENDO as tb1_NENDO"
        SQL &= ",tb1.TUKI as tb1_TUKI"
        SQL &= ",tb1.TCD as tb1_TCD"
        SQL &= ",tb1.HCD as tb1_HCD"
        SQL &= ",tb1.DIV as tb1_DIV"
        SQL &= ",tb1.CHKKEY as tb1_CHKKEY"
        SQL &= ",tb1.H0001 as tb1_H0001"
        SQL &= ",tb1.H0002 as tb1_H0002"
        SQL &= ",tb1.H0003 as tb1_H0003"
        SQL &= ",tb1.H0004 as tb1_H0004"
        SQL &= ",tb1.H0010 as tb1_H0010"
        SQL &= ",tb1.H0011 as tb1_H0011"
        SQL &= ",tb1.H0012 as tb1_H0012"
        SQL &= ",tb1.H0013 as tb1_H0013"
        SQL &= ",tb1.H0161 as tb1_H0161"
        SQL &= ",tb1.H0014 as tb1_H0014"
        SQL &= ",tb1.H0015 as tb1_H0015"
        SQL &= ",tb1.H0016 as tb1_H0016"
        SQL &= ",tb1.H0017 as tb1_H0017"
        SQL &= ",tb1.H0018 as tb1_H0018"
        SQL &= ",tb1.H0019 as tb1_H0019"
        SQL &= ",tb1.入力フラグ as tb1_入力フラグ"
        SQL &= " from HENY09F11 as tb1"
        SQL &= "  where tb1.NENDO =  '" & FiscalYear & "'  and  tb1.TCD =  " & PrefectureNumber.ToString & "  and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0) or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1))  and  tb1.HCD between 001 and 887 "

        Try
            ' Any value of gikbn1 other than 0 or 1 makes both branches of the where clause false,
            ' so no rows are read and the method still returns True.
            dr = _database.ExecuteSql2(SQL)
            With dr
                If .HasRows Then
                    While dr.Read
                        Dim tb1_NENDO As Date = dr("tb1_NENDO")
                        Dim tb1_DIV As Decimal = dr("tb1_DIV")
                        Dim tb1_H0001 As String = If(IsDBNull(dr("tb1_H0001")), "", dr("tb1_H0001"))
                        Dim sqlH0001 As String = tb1_H0001.Replace("'", "''")
                        ' An empty H0001 forces 入力フラグ to 0, so such rows are always recomputed and
                        ' saved with a flag of 0.
                        Dim tb1_入力フラグ As Decimal = If(tb1_H0001 = "", 0, dr("tb1_入力フラグ"))
                        Dim tb1_H0011 As Decimal = dr("tb1_H0011")
                        Dim tb1_H0012 As Decimal = dr("tb1_H0012")
                        Dim tb1_H0161 As Decimal = dr("tb1_H0161")
                        Dim tb1_H0014 As Decimal = dr("tb1_H0014")
                        Dim tb1_H0015 As Decimal = dr("tb1_H0015")
                        Dim tb1_H0016 As Decimal = dr("tb1_H0016")

                        ' HCD 001-299 uses 区分コード 01, and 300-887 uses 05. Any other HCD gives 0;
                        ' the rate is rounded to 4 places.
                        Dim 給付率 As Decimal = _commonHelper.Round(If((dr("tb1_HCD") >= "001" And dr("tb1_HCD") <= "299"), Refer2("基礎率", "率", "年度 = '" & FiscalYear & "' And 区分コード = 01", ""), If((dr("tb1_HCD") >= "300" And dr("tb1_HCD") <= "887"), Refer2("基礎率", "率", "年度 = '" & FiscalYear & "' And 区分コード = 05", ""), 0)), 4, enmRoundType.ROUND_OFF)

                        Dim 附表率 As Decimal = _commonHelper.Round(Refer2("附表事業名", "調整率", "NENDO = '" & tb1_NENDO & "' And 区分 = 1 And CD = '" & sqlH0001 & "'", ""), 4, enmRoundType.ROUND_OFF)
                        ' A nonzero 入力フラグ keeps the stored H0018. For example, H0011 1000, H0014
                        ' 200 and 附表率 0.1234 give 800 × 0.1234 = 98.72, rounded down to 98.
                        Dim rtH0018 As Decimal = If(tb1_入力フラグ = 0, _commonHelper.Round((tb1_H0011 - tb1_H0014) * 附表率, 0, enmRoundType.ROUND_DOWN), dr("tb1_H0018"))
                        ' Continuing the example with H0161 50 and 給付率 0.3, this gives floor(68.6)
                        ' - floor(6.17) + floor(29.4) = 68 - 6 + 29 = 91.
                        Dim rtH0019 As Decimal = If(tb1_入力フラグ = 0, _commonHelper.Round((rtH0018 * 7 / 10), 0, enmRoundType.ROUND_DOWN) - _commonHelper.Round(tb1_H0161 * 附表率, 0, enmRoundType.ROUND_DOWN) + _commonHelper.Round(rtH0018 * 給付率, 0, enmRoundType.ROUND_DOWN), dr("tb1_H0019"))

                        ' The ratio is truncated to 4 places before it is applied. With H0016 30,
                        ' (560 - 50 + 30) / 800 = 0.675, and 0.675 × 98 = 66.15, which rounds down
                        ' to 66. A zero difference gives 0 and avoids a division by zero.
                        Dim rtH0019_30 As Decimal = If(tb1_入力フラグ = 0,
                           _commonHelper.Round(If(tb1_H0011 - tb1_H0014 <> 0, _commonHelper.Round((_commonHelper.Round((tb1_H0011 - tb1_H0014) * 7 / 10, 0, enmRoundType.ROUND_DOWN) - tb1_H0161 + tb1_H0016) / (tb1_H0011 - tb1_H0014), 4, enmRoundType.ROUND_DOWN) * rtH0018, 0), 0, enmRoundType.ROUND_DOWN), dr("tb1_H0019"))

                        Dim rtH0019_But As Decimal = If(tb1_入力フラグ = 0, _commonHelper.Round(tb1_H0012 * 附表率, 0, enmRoundType.ROUND_DOWN), dr("tb1_H0019"))
                        ' DIV 31-60 takes the H0012-based amount and DIV 16-30 takes the ratio
                        ' amount; any other DIV takes rtH0019.
                        Dim 調整後金額 As Decimal = If((dr("tb1_DIV") >= "31" And dr("tb1_DIV") <= "60"), rtH0019_But, If((dr("tb1_DIV") >= "16" And dr("tb1_DIV") <= "30"), rtH0019_30, rtH0019))

                        SQL = "UPDATE HENY09F11 SET "

                        SQL &= " H0001 = " & " '" & sqlH0001 & "'"
                        ' H0002 to H0004 hold the two-character slices of H0001 at offsets 0, 2
                        ' and 4. An empty code blanks all three.
                        If tb1_H0001 = "" Then
                            SQL &= ",H0002 = " & " ''"
                            SQL &= ",H0003 = " & " ''"
                            SQL &= ",H0004 = " & " ''"
                        Else
                            SQL &= ",H0002 = " & " '" & tb1_H0001.Substring(0, 2).Replace("'", "''") & "'"
                            SQL &= ",H0003 = " & " '" & tb1_H0001.Substring(2, 2).Replace("'", "''") & "'"
                            SQL &= ",H0004 = " & " '" & tb1_H0001.Substring(4, 2).Replace("'", "''") & "'"
                        End If
                        SQL &= ",H0010 = " & " '" & Replace(Refer("附表事業名", "中名称", "NENDO = '" & tb1_NENDO & "' And 区分 = 1 And CD = '" & sqlH0001 & "'", ""), "'", "''") & "'"
                        ' H0013 is derived again on every run from the four stored counts, so it
                        ' always matches them.
                        SQL &= ",H0013 = " & " " & tb1_H0011 - tb1_H0012 - tb1_H0014 - tb1_H0015
                        SQL &= ",H0017 = " & " " & _commonHelper.Round(附表率, 4, enmRoundType.ROUND_OFF)
                        SQL &= ",H0018 = " & " " & _commonHelper.Round(rtH0018, 0, enmRoundType.ROUND_DOWN)
                        SQL &= ",H0019 = " & " " & 調整後金額
                        SQL &= ",入力フラグ = " & " " & tb1_入力フラグ
                        ' PKSEQ pins the update to the row just read.
                        SQL += " where PKSEQ = " & dr("tb1_PKSEQ") & ";"

                        _database.ExecuteSql(SQL)
                    End While
                End If
            End With

            H081F更1 = True
            Exit Function
        Catch ex As Exception
            ' The method name is added to the message, and the original exception is kept as the
            ' inner exception.
            Throw New Exception("H081F更1 " & ex.Message, ex)
        Finally          ''//追加
            If dr IsNot Nothing Then
                dr.Dispose   ''//追加
            End If
        End Try
    End Function

End Class
