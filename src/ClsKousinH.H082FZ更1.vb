Imports System.Data.Odbc
Partial Public Class ClsKousinH
#Region "H0 さんてい処理"
    ''' <summary>
    ''' H082FZ (一部負担金計算2)
    ''' </summary>
    Public Function H082FZ更1(gikbn1 As Integer) As Boolean
        Dim sql As String = ""
        Dim Rs1 As OdbcDataReader = Nothing
        H082FZ更1 = False
        sql = "select "
        sql += " tb1.PKSEQ as tb1_PKSEQ"
        sql += ",tb1.NENDO as tb1_NENDO"
        sql += ",tb1.TUKI as tb1_TUKI"
        sql += ",tb1.TCD as tb1_TCD"
        sql += ",tb1.HCD as tb1_HCD"
        sql += ",tb1.DIV as tb1_DIV"
        sql += ",tb1.CHKKEY as tb1_CHKKEY"
        sql += ",tb1.H0001 as tb1_H0001"
        sql += ",tb1.H0002 as tb1_H0002"
        sql += ",tb1.H0003 as tb1_H0003"
        sql += ",tb1.H0004 as tb1_H0004"
        sql += ",tb1.H0010 as tb1_H0010"
        sql += ",tb1.H0011 as tb1_H0011"
        sql += ",tb1.H0012 as tb1_H0012"
        sql += ",tb1.H0013 as tb1_H0013"
        sql += ",tb1.H0161 as tb1_H0161"
        sql += ",tb1.H0014 as tb1_H0014"
        sql += ",tb1.H0015 as tb1_H0015"
        sql += ",tb1.H0016 as tb1_H0016"
        sql += ",tb1.H0017 as tb1_H0017"
        sql += ",tb1.H0018 as tb1_H0018"
        sql += ",tb1.H0019 as tb1_H0019"
        sql += ",tb1.入力フラグ as tb1_入力フラグ"
        sql += " from HENY092F21 as tb1"
        ' gikbn1 = 0 keeps only the current insurer's rows, and gikbn1 = 1 keeps every insurer in
        ' the prefecture whose master SEL is 1; either way HCD must fall in 001–887, and NENDO
        ' must match FiscalYear's default text form.
        sql += "  where tb1.NENDO =  '" & FiscalYear & "' " _
        & " and  tb1.TCD =  " & PrefectureNumber.ToString & " " _
        & " and  ((tb1.HCD =  " & InsurerNumber.ToString & " " _
        & " and   " & gikbn1.ToString & " = 0) or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1))" _
        & " and  tb1.HCD between 001 and 887 "
        Try
            Rs1 = _database.ExecuteSql2(sql)
            If Rs1.HasRows Then
                ' Loops while Read returns True, so the loop stops after the last row.
                Do Until Rs1.Read <> True
                    Dim wﾈﾝﾄﾞ As Date = Rs1("tb1_NENDO")
                    Dim wDIV As Decimal = Rs1("tb1_DIV")
                    Dim wH0001 As String
                    If IsDBNull(Rs1("tb1_H0001")) Then
                        wH0001 = ""
                    Else
                        wH0001 = Rs1("tb1_H0001")
                    End If
                    Dim w入力フラグ As Decimal
                    ' A blank code forces the flag to 0, so such rows are always recalculated and
                    ' saved with flag 0.
                    If wH0001 = "" Then
                        w入力フラグ = 0
                    Else
                        w入力フラグ = Rs1("tb1_入力フラグ")
                    End If

                    ' These local names do not match their columns: wH0013_1 holds H0011, wH0020_1
                    ' holds H0012, wH0010_1 holds H0014, wH0011_1 holds H0015 and wH0012_1 holds
                    ' H0016.
                    Dim wH0013_1 As Decimal = Rs1("tb1_H0011")
                    Dim wH0020_1 As Decimal = Rs1("tb1_H0012")
                    Dim wH0010_1 As Decimal = Rs1("tb1_H0014")
                    Dim wH0011_1 As Decimal = Rs1("tb1_H0015")
                    Dim wH0012_1 As Decimal = Rs1("tb1_H0016")

                    ' HCD is compared as text: 001–299 takes the base rate with 区分コード 01, 300–887
                    ' takes 05, and any other code gets 0. The result is rounded to four places.
                    Dim wH0003_1 As Decimal = _commonHelper.Round(If(Rs1("tb1_HCD") >= "001" And Rs1("tb1_HCD") <= "299", Refer2("基礎率", "率", "年度 = '" & FiscalYear & "' And 区分コード = 01", ""), If(Rs1("tb1_HCD") >= "300" And Rs1("tb1_HCD") <= "887", Refer2("基礎率", "率", "年度 = '" & FiscalYear & "' And 区分コード = 05", ""), 0)), 4, enmRoundType.ROUND_OFF)
                    Dim wH0024_1 As Decimal = _commonHelper.Round(Refer2("附表事業名", "調整率", "NENDO = '" & wﾈﾝﾄﾞ & "' And 区分 = 1 And CD = '" & wH0001 & "'", ""), 4, enmRoundType.ROUND_OFF)
                    ' With flag 0, Kei is the floor of (H0011 - H0014) times the adjustment rate;
                    ' for example, 1000 × 0.85 gives 850. Otherwise the stored H0018 is kept.
                    Dim Kei As Decimal = If(w入力フラグ = 0, _commonHelper.Round((wH0013_1 - wH0010_1) * wH0024_1, 0, enmRoundType.ROUND_DOWN), Rs1("tb1_H0018"))
                    ' With Kei 850 and a base rate of 0.1, this gives 680 + 85 = 765.
                    Dim wH0005_1 As Decimal = If(w入力フラグ = 0, _commonHelper.Round((Kei * 8 / 10), 0, enmRoundType.ROUND_DOWN) + _commonHelper.Round((Kei * wH0003_1), 0, enmRoundType.ROUND_DOWN), Rs1("tb1_H0019"))
                    ' A zero H0011 - H0014 gives 0 instead of dividing. With a difference of 1000,
                    ' H0016 of 50 and Kei of 850, the ratio is (800 + 50) / 1000 = 0.85, and the
                    ' floor of 0.85 × 850 gives 722.
                    Dim wH0006_1 As Decimal = If(w入力フラグ = 0, _commonHelper.Round(If((wH0013_1 - wH0010_1) <> 0, _commonHelper.Round(((_commonHelper.Round(((wH0013_1 - wH0010_1) * 8 / 10), 0, enmRoundType.ROUND_DOWN) + wH0012_1) / (wH0013_1 - wH0010_1)), 4, enmRoundType.ROUND_DOWN) * (Kei), 0), 0, enmRoundType.ROUND_DOWN), Rs1("tb1_H0019"))
                    Dim wH0021_1 As Decimal = If(w入力フラグ = 0, _commonHelper.Round((wH0020_1 * wH0024_1), 0, enmRoundType.ROUND_DOWN), Rs1("tb1_H0019"))
                    ' DIV is compared as text: 31–60 takes the H0012-based amount, 16–30 takes the
                    ' ratio amount, and any other value takes wH0005_1.
                    Dim wH0010_2 As Decimal = If(Rs1("tb1_DIV") >= "31" And Rs1("tb1_DIV") <= "60", wH0021_1, If(Rs1("tb1_DIV") >= "16" And Rs1("tb1_DIV") <= "30", wH0006_1, wH0005_1))
                    sql = "UPDATE HENY092F21 SET "
                    sql += " H0001 =  '" & Replace(wH0001, "'", "''") & "'"
                    If wH0001 = "" Then
                        sql += ",H0002 =  ''"
                        sql += ",H0003 =  ''"
                        sql += ",H0004 =  ''"
                    Else
                        ' A non-blank code must have at least six characters, or Substring throws
                        ' and the whole run fails.
                        sql += ",H0002 =  '" & Replace(wH0001.Substring(0, 2), "'", "''") & "'"
                        sql += ",H0003 =  '" & Replace(wH0001.Substring(2, 2), "'", "''") & "'"
                        sql += ",H0004 =  '" & Replace(wH0001.Substring(4, 2), "'", "''") & "'"
                    End If
                    sql += ",H0010 =  '" & Replace(Refer("附表事業名", "中名称", "NENDO = '" & wﾈﾝﾄﾞ & "' And 区分 = 1 And CD = '" & wH0001 & "'", ""), "'", "''") & "'"
                    ' H0013 is recalculated even when the input flag keeps H0018 and H0019.
                    sql += ",H0013 =  " & (wH0013_1 - wH0020_1 - wH0010_1 - wH0011_1)
                    sql += ",H0017 =  " & _commonHelper.Round(wH0024_1, 4, enmRoundType.ROUND_OFF)
                    sql += ",H0018 =  " & _commonHelper.Round(Kei, 0, enmRoundType.ROUND_DOWN)
                    sql += ",H0019 =  " & wH0010_2
                    sql += ",入力フラグ =  " & w入力フラグ
                    ' Each row is updated by its own key while the reader is still open.
                    sql += " where PKSEQ = " & Rs1("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(sql)
                Loop
            End If
            ' True is reached only after every selected row is updated, and any failure is
            ' rethrown with the method name.
            H082FZ更1 = True
        Catch ex As Exception
            Throw New Exception("H082FZ更1 " & ex.Message, ex)
        Finally
            ' The reader is disposed on both success and failure.
            If Rs1 IsNot Nothing Then
                Rs1.Dispose()
            End If
        End Try
    End Function
#End Region
End Class
