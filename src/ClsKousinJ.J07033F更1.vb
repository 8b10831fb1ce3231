' Recalculates derived amounts for JISY08F31C rows in the current fiscal year and prefecture and
' writes them back. J07033F更1 selects the rows, then for each one reads its amounts and looks up a
' factor J0017 from the matching JISY08F31 row and a rate from 基礎率. It computes J0013, J0018 and
' J0019 and issues one UPDATE per row, keyed by PKSEQ, which also copies J0001 to J0004 and J0010
' from JISY08F31. It relies on the class's FiscalYear, PrefectureNumber, InsurerNumber, _database,
' _common, Refer and Refer2.
Imports System.Data.Odbc

Partial Public Class ClsKousinJ

    '**************************
    '**  Ｊ０７０３３()        '
    '**************************
    Public Function J07033F更1(ByVal gikbn1 As Integer) As Boolean
        Dim dr As OdbcDataReader = Nothing
        Dim bRet As Boolean = False
        Dim sql As String
        Dim usql As String
        '
        sql = "select "
        sql += " tb1.PKSEQ as tb1_PKSEQ"       'PKSEQ
        sql += ",tb1.NENDO as tb1_NENDO"       'NENDO
        sql += ",tb1.TUKI as tb1_TUKI"         'TUKI
        sql += ",tb1.TCD as tb1_TCD"           'TCD
        sql += ",tb1.HCD as tb1_HCD"           'HCD
        sql += ",tb1.DIV as tb1_DIV"           'DIV
        sql += ",tb1.CHKKEY as tb1_CHKKEY"     'CHKKEY
        sql += ",tb1.J0001 as tb1_J0001"       'J0001
        sql += ",tb1.J0002 as tb1_J0002"       'J0002
        sql += ",tb1.J0003 as tb1_J0003"       'J0003
        sql += ",tb1.J0004 as tb1_J0004"       'J0004
        sql += ",tb1.J0010 as tb1_J0010"       'J0010
        sql += ",tb1.J0011 as tb1_J0011"       'J0011
        sql += ",tb1.J0012 as tb1_J0012"       'J0012
        sql += ",tb1.J0013 as tb1_J0013"       'J0013
        sql += ",tb1.J0014 as tb1_J0014"       'J0014
        sql += ",tb1.J0015 as tb1_J0015"       'J0015
        sql += ",tb1.J0016 as tb1_J0016"       'J0016
        sql += ",tb1.J0017 as tb1_J0017"       'J0017
        sql += ",tb1.J0018 as tb1_J0018"       'J0018
        sql += ",tb1.J0019 as tb1_J0019"       'J0019
        sql += " from JISY08F31C as tb1"
        ' With gikbn1 = 0 only InsurerNumber's rows match; with gikbn1 = 1 every insurer whose
        ' 保険者マスタ SEL is 1 matches; any other value selects no rows. HCD is limited to 1 through
        ' 299.
        sql += "  where tb1.NENDO =  '" & FiscalYear & "'  and  tb1.TCD =  " & PrefectureNumber.ToString & "  and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0) or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1))  and  tb1.HCD between 001 and 299 "
        Dim w_kenposhiharai As Decimal 'J0011
        Dim w_kintohoken_netgaku As Decimal 'J0012
        Dim w_daisan_netgaku As Decimal 'J0014
        Dim w_sonota As Decimal 'J0015
        Dim w_hasseigaku As Decimal 'J0016
        Dim gJ0017 As Decimal 'J0017
        Dim gJ0018 As Decimal
        Dim w_kougakugaku_ As Decimal

        Try
            dr = _database.ExecuteSql2(sql)
            If dr.HasRows Then
                Do Until dr.Read = False
                    Dim gJ0008年度 As Date
                    ' The row's NENDO is held as a Date and reused as the year in the 基礎率 lookup.
                    gJ0008年度 = dr("tb1_NENDO")
                    w_kenposhiharai = dr("tb1_J0011")
                    w_kintohoken_netgaku = dr("tb1_J0012")
                    w_daisan_netgaku = dr("tb1_J0014")
                    w_sonota = dr("tb1_J0015")
                    w_hasseigaku = dr("tb1_J0016")
                    ' Factor for this row, taken from the JISY08F31 row with the same NENDO, TCD,
                    ' HCD and DIV.
                    gJ0017 = Refer2("JISY08F31", "J0017", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "DIV" & " = " & dr("tb1_DIV"), "")
                    ' Rate for the row's year under 区分コード 09, added on top of the 7/10 share
                    ' below.
                    gJ0018 = Refer2("基礎率", "率", "年度 = '" & gJ0008年度 & "' " & "And" & " 区分コード = 09", "")
                    ' Base is J0011 minus J0014, times J0017, rounded with ROUND_DOWN to whole
                    ' units. For example, J0011 = 1000, J0014 = 200 and J0017 = 0.5 give 400.
                    w_kougakugaku_ = CDec(String.Format("{0:###,###,###,##0}", _common.Round((w_kenposhiharai - w_daisan_netgaku) * gJ0017, 0, enmRoundType.ROUND_DOWN)))
                    '計算式10分の7
                    Dim 計算式10分の7 As Decimal = CDec(String.Format("{0:###,###,###,##0}", _common.Round(w_kougakugaku_ * 7 / 10, 0, enmRoundType.ROUND_DOWN)))
                    ' With 400 and a rate of 0.1, the 7/10 share is 280 and this part is 40, so
                    ' 計算式合計 is 320.
                    Dim 計算式率 As Decimal = CDec(String.Format("{0:###,###,###,##0}", _common.Round(w_kougakugaku_ * gJ0018, 0, enmRoundType.ROUND_DOWN)))
                    Dim 計算式合計 As Decimal = 計算式10分の7 + 計算式率
                    ' Seven tenths of (J0011 - J0014), rounded down, plus J0016; the format then
                    ' fixes the sum to whole units. For example, 800 * 7 / 10 + 40 = 600.
                    Dim sk As Decimal = CDec(String.Format("{0:###,###,###,##0}", _common.Round((w_kenposhiharai - w_daisan_netgaku) * 7 / 10, 0, enmRoundType.ROUND_DOWN) + w_hasseigaku))
                    Dim ichininatariatari As Decimal
                    ' Guards the division below; a zero base gives a ratio of 0, so kx also
                    ' becomes 0.
                    If (w_kenposhiharai - w_daisan_netgaku) = 0 Then
                        ichininatariatari = 0
                    Else
                        ' Ratio kept to 8 decimals. For example, 600 / 800 = 0.75, so kx = 0.75 *
                        ' 400 = 300.
                        ichininatariatari = CDec(String.Format("{0:###,###,###,##0.00000000}", _common.Round(sk / (w_kenposhiharai - w_daisan_netgaku), 8, enmRoundType.ROUND_OFF)))
                    End If
                    Dim kx As Decimal = CDec(String.Format("{0:###,###,###,##0}", _common.Round(ichininatariatari * w_kougakugaku_, 0, enmRoundType.ROUND_DOWN)))
                    Dim kintogaku As Decimal = CDec(String.Format("{0:###,###,###,##0}", _common.Round(w_kintohoken_netgaku * gJ0017, 0, enmRoundType.ROUND_DOWN)))
                    ' DIV 1 to 9 takes 計算式合計, DIV 10 to 18 takes kx, and any other DIV, including
                    ' 0, takes kintogaku.
                    Dim w_j0019 As Decimal = If(dr("tb1_DIV") >= 1 And dr("tb1_DIV") <= 9, 計算式合計, If(dr("tb1_DIV") >= 10 And dr("tb1_DIV") <= 18, kx, kintogaku))

                    usql = "UPDATE JISY08F31C SET "
                    ' Copies the text column from the matching JISY08F31 row, doubling single
                    ' quotes so the value stays a valid SQL literal.
                    usql = usql & " J0001 =  " & "'" & Replace(Refer("JISY08F31", "J0001", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "DIV" & " = " & dr("tb1_DIV"), ""), "'", "''") & "'"
                    usql = usql & ",J0002 =  " & "'" & Replace(Refer("JISY08F31", "J0002", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "DIV" & " = " & dr("tb1_DIV"), ""), "'", "''") & "'"
                    usql = usql & ",J0003 =  " & "'" & Replace(Refer("JISY08F31", "J0003", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "DIV" & " = " & dr("tb1_DIV"), ""), "'", "''") & "'"
                    usql = usql & ",J0004 =  " & "'" & Replace(Refer("JISY08F31", "J0004", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "DIV" & " = " & dr("tb1_DIV"), ""), "'", "''") & "'"
                    usql = usql & ",J0010 =  " & "'" & Replace(Refer("JISY08F31", "J0010", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "DIV" & " = " & dr("tb1_DIV"), ""), "'", "''") & "'"
                    ' J0013 is J0011 minus J0012, J0014 and J0015 from the selected row.
                    usql = usql & ",J0013 =  " & (w_kenposhiharai - w_kintohoken_netgaku - w_daisan_netgaku - w_sonota)
                    usql = usql & ",J0017 =  " & gJ0017
                    usql = usql & ",J0018 =  " & w_kougakugaku_
                    usql = usql & ",J0019 =  " & w_j0019
                    usql += " where PKSEQ = " & dr("tb1_PKSEQ") & ";"
                    ' Runs one UPDATE per row, issued while the reader is still open.
                    _database.ExecuteSql(usql)
                Loop
            End If
            bRet = True

        Catch ex As Exception
            ' Prefixes the method name to the message and keeps the original exception as the
            ' inner exception.
            Throw New Exception("J07033F更1 " & ex.Message, ex)
        Finally
            ' Closes the reader whether the loop finished or threw.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try
        Return bRet
    End Function
End Class
