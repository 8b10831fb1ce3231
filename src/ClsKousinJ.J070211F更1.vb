' Recalculates the derived figures of the JISY08KF721 rows with KBN '7211' for the current fiscal
' year and prefecture, then writes them back row by row. J070211F更1 selects the matching rows,
' reads source values from JISY08F221 and a rate from 基礎率, and computes counts and amounts from
' them. It then issues one UPDATE per row, keyed by PKSEQ. The reader stays open while those
' updates run. Any failure is rethrown with the method name prefixed.
Partial Public Class ClsKousinJ


#Region "J070211F更1 事業概況報告集計票（J０７０）"
    ''' <summary>
    ''' 'J070211F更1()
    ''' </summary>
    ''' <history>
    ''' 2016/03/08 作成
    ''' </history>
    Public Function J070211F更1(ByVal gikbn1 As Integer) As Boolean
        Dim r As System.Data.Odbc.OdbcDataReader = Nothing
        Dim ret As Boolean = False   '2013/11/25 標準修正
        Dim SQL As String = "select "
        SQL += " tb1.PKSEQ as tb1_PKSEQ"
        SQL += ",tb1.NENDO as tb1_NENDO"
        SQL += ",tb1.TUKI as tb1_TUKI"
        SQL += ",tb1.TCD as tb1_TCD"
        SQL += ",tb1.HCD as tb1_HCD"
        SQL += ",tb1.DIV as tb1_DIV"
        SQL += ",tb1.KBN as tb1_KBN"
        SQL += ",tb1.CHKKEY as tb1_CHKKEY"
        SQL += ",tb1.J0001 as tb1_J0001"
        SQL += ",tb1.J0002 as tb1_J0002"
        SQL += ",tb1.J0003 as tb1_J0003"
        SQL += ",tb1.J0004 as tb1_J0004"
        SQL += ",tb1.J0010 as tb1_J0010"
        SQL += ",tb1.J0011 as tb1_J0011"
        SQL += ",tb1.J0012 as tb1_J0012"
        SQL += ",tb1.J0013 as tb1_J0013"
        SQL += ",tb1.J0014 as tb1_J0014"
        SQL += ",tb1.J0015 as tb1_J0015"
        SQL += ",tb1.J0016 as tb1_J0016"
        SQL += ",tb1.J0017 as tb1_J0017"
        SQL += ",tb1.J0018 as tb1_J0018"
        SQL += ",tb1.J0019 as tb1_J0019"
        SQL += " from JISY08KF721 as tb1"
        ' Rows need KBN '7211' and an HCD from 300 to 887. With gikbn1 = 0 only the row for
        ' InsurerNumber matches. With gikbn1 = 1 the match is every insurer whose 保険者マスタ SEL is 1.
        ' Any other gikbn1 value matches nothing.
        SQL &= " " & " where tb1.NENDO = " & " '" & FiscalYear & "'" & " " & " and " & " tb1.TCD =  " & PrefectureNumber.ToString & " " & " and " & " ((tb1.HCD =  " & InsurerNumber.ToString() & "  and   " & gikbn1.ToString() & " = 0) or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString() & "= 1)) " & " and " & " tb1.HCD between 300 and 887 " & " and " & " tb1.KBN = '7211' "
        Try
            r = _database.ExecuteSql2(SQL)

            ' If there are no rows, nothing is updated and the method still returns True.
            If r.HasRows Then
                While r.Read
                    Dim nendo As Date = CDate(r("tb1_NENDO"))                         'キー
                    Dim j0011 As Decimal = CDec(r("tb1_J0011"))      '区分べつ認定審査件数
                    Dim j0012 As Decimal = CDec(r("tb1_J0012"))      '未処理件数
                    Dim j0014 As Decimal = CDec(r("tb1_J0014"))      '決定　審査件数
                    Dim j0015 As Decimal = CDec(r("tb1_J0015"))      '決定　処理件数
                    Dim j0016 As Decimal = CDec(r("tb1_J0016"))      '処理件数　歳出（前年度）

                    ' The unit value comes from the JISY08F221 row with the same NENDO/TCD/HCD/DIV
                    ' key and is rounded to 4 decimals.
                    Dim J0017 As Decimal = _common.Round(Refer2("JISY08F221", "J0017",
                         "NENDO = '" & r("tb1_NENDO") & "'" & " And " & "TCD" & " = " & r("tb1_TCD") & " And " & "HCD" & " = " & r("tb1_HCD") & " And " & "DIV" & " = " & r("tb1_DIV"), ""), 4, enmRoundType.ROUND_OFF)
                    ' Example: j0011=100, j0014=20 and J0017=0.5 give floor(80×0.5)=40.
                    Dim j0018 As Decimal = _common.Round((j0011 - j0014) * J0017, 0, enmRoundType.ROUND_DOWN)
                    ' Continuing the example with j0016=10: floor(80×8/10)=64, then
                    ' (64+10)/80=0.925, then floor(0.925×40)=37. The zero check avoids dividing by
                    ' zero when j0011 equals j0014.
                    Dim j0019 As Decimal = If(j0011 - j0014 = 0, 0, _common.Round(_common.Round((_common.Round((j0011 - j0014) * 8 / 10, 0, enmRoundType.ROUND_DOWN) + j0016) / (j0011 - j0014), 8, enmRoundType.ROUND_OFF) * j0018, 0, enmRoundType.ROUND_DOWN))
                    Dim tmp_J0020 As Decimal = _common.Round(j0012 * J0017, 0, enmRoundType.ROUND_DOWN)

                    Dim rate As Decimal = _common.Round(Refer2("基礎率", "率", "年度 = '" & nendo & "' And 区分コード = " & "13", ""), 8, enmRoundType.ROUND_OFF)

                    ' With j0018=40 this is floor(32) plus floor(40×rate), and each part is
                    ' truncated separately.
                    Dim j0019_2 As Decimal = _common.Round(j0018 * 8 / 10, 0, enmRoundType.ROUND_DOWN) + _common.Round(j0018 * rate, 0, enmRoundType.ROUND_DOWN)

                    ' DIV is compared as text. "01"–"15" take j0019_2, "16"–"30" take j0019, and
                    ' every other code takes tmp_J0020.
                    Dim chksel As Decimal = If(r("tb1_DIV") >= "01" And r("tb1_DIV") <= "15", j0019_2, If(r("tb1_DIV") >= "16" And r("tb1_DIV") <= "30", j0019, tmp_J0020))

                    Dim sql1 As String
                    sql1 = "UPDATE JISY08KF721 SET "
                    ' Copies text columns J0001–J0010 from JISY08F221. Single quotes are doubled
                    ' so each value stays one SQL string literal.
                    sql1 &= " " & "J0001 =  " & "'" & Replace(Refer("JISY08F221", "J0001", "NENDO = '" & r("tb1_NENDO") & "'" & " And " & "TCD" & " = " & r("tb1_TCD") & " And " & "HCD" & " = " & r("tb1_HCD") & " And " & "DIV" & " = " & r("tb1_DIV"), ""), "'", "''") & "'"
                    sql1 &= "," & "J0002 =  " & "'" & Replace(Refer("JISY08F221", "J0002", "NENDO = '" & r("tb1_NENDO") & "'" & " And " & "TCD" & " = " & r("tb1_TCD") & " And " & "HCD" & " = " & r("tb1_HCD") & " And " & "DIV" & " = " & r("tb1_DIV"), ""), "'", "''") & "'"
                    sql1 &= "," & "J0003 =  " & "'" & Replace(Refer("JISY08F221", "J0003", "NENDO = '" & r("tb1_NENDO") & "'" & " And " & "TCD" & " = " & r("tb1_TCD") & " And " & "HCD" & " = " & r("tb1_HCD") & " And " & "DIV" & " = " & r("tb1_DIV"), ""), "'", "''") & "'"
                    sql1 &= "," & "J0004 =  " & "'" & Replace(Refer("JISY08F221", "J0004", "NENDO = '" & r("tb1_NENDO") & "'" & " And " & "TCD" & " = " & r("tb1_TCD") & " And " & "HCD" & " = " & r("tb1_HCD") & " And " & "DIV" & " = " & r("tb1_DIV"), ""), "'", "''") & "'"
                    sql1 &= "," & "J0010 =  " & "'" & Replace(Refer("JISY08F221", "J0010", "NENDO = '" & r("tb1_NENDO") & "'" & " And " & "TCD" & " = " & r("tb1_TCD") & " And " & "HCD" & " = " & r("tb1_HCD") & " And " & "DIV" & " = " & r("tb1_DIV"), ""), "'", "''") & "'"
                    ' Example: 100−5−20−30 gives 45.
                    sql1 &= "," & "J0013 =  " & j0011 - j0012 - j0014 - j0015      '未処理件数
                    sql1 &= "," & "J0017 =  " & J0017
                    sql1 &= "," & "J0018 =  " & j0018
                    sql1 &= "," & "J0019 =  " & chksel
                    ' Updates only the row just read, identified by its PKSEQ.
                    sql1 += " where PKSEQ = " & r("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(sql1)
                End While
            End If
            ' Reached only after every row's update succeeds. On failure the catch rethrows, so
            ' the method returns True or throws.
            ret = True   '2013/11/25 標準修正
        Catch ex As Exception
            Throw New Exception("J070211F更1 " & ex.Message, ex)
        Finally
            ' Runs on both success and error, so the reader is always released.
            If r IsNot Nothing Then r.Dispose()
        End Try

        Return ret
    End Function
#End Region

End Class
