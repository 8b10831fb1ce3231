' Recomputes the 7224 check rows of JISY08KF721 for the current FiscalYear and PrefectureNumber,
' limited to HCD 300–887. When gikbn1 is 0 it takes only InsurerNumber's rows; when it is 1 it
' takes rows of every insurer whose 保険者マスタ SEL is 1. For each row it pulls a rate and text columns
' from JISY08F21C by the same NENDO/TCD/HCD/DIV, and a base rate from 基礎率 with 区分コード 13. It then
' derives J0013, J0018 and a DIV-dependent J0019 and updates the row by PKSEQ. Any failure is
' rethrown with the method name prefixed.
Partial Public Class ClsKousinJ

    '--------------------------------------------------------------------------------
    '　機能：過誤調整(縮小用)

    '　引數：gikbn1   自己、包括委託区分

    '　戻値：True-成功、False-失敗
    '--------------------------------------------------------------------------------
    Public Function J070224F更1(gikbn1 As Integer) As Boolean

        ' Declared outside Try so Finally can dispose the reader even when the query itself fails.
        Dim r As System.Data.Odbc.OdbcDataReader = Nothing
        Dim ret As Boolean = False
        Dim strSQL As String = ""

        strSQL = "select "
        strSQL += " tb1.PKSEQ as tb1_PKSEQ"   'PKSEQ
        strSQL += ",tb1.NENDO as tb1_NENDO"   '年度
        strSQL += ",tb1.TUKI as tb1_TUKI"   '月
        strSQL += ",tb1.TCD as tb1_TCD"   '都道府県番号
        strSQL += ",tb1.HCD as tb1_HCD"   '保険者番号
        strSQL += ",tb1.DIV as tb1_DIV"   '種別コード
        strSQL += ",tb1.KBN as tb1_KBN"   '項目チェックキー
        strSQL += ",tb1.CHKKEY as tb1_CHKKEY"   'ﾁｪｯｸキー
        strSQL += ",tb1.J0001 as tb1_J0001"   '14_低所得者割合_
        strSQL += ",tb1.J0002 as tb1_J0002"   '62_低所得者割合見直し前_
        strSQL += ",tb1.J0003 as tb1_J0003"   '15_総数_
        strSQL += ",tb1.J0004 as tb1_J0004"   '16_２号被保険者ｽｺｱ_
        strSQL += ",tb1.J0010 as tb1_J0010"   '17_１号相当所得_
        strSQL += ",tb1.J0011 as tb1_J0011"   '18i_所得段階第１～Ⅲ段階総数_
        strSQL += ",tb1.J0012 as tb1_J0012"   '18ｒ_所得段階第１～Ⅲ段階強化対象_
        strSQL += ",tb1.J0013 as tb1_J0013"   '18_所得段階第１～Ⅲ段階対象者数_
        strSQL += ",tb1.J0014 as tb1_J0014"   '19i_特養所得段階第１～Ⅲ段階総数_
        strSQL += ",tb1.J0015 as tb1_J0015"   '19ｒ_特養所得段階第１～Ⅲ段階強化対象_
        strSQL += ",tb1.J0016 as tb1_J0016"   '19_特養所得段階第１～Ⅲ段階対象者数_
        strSQL += ",tb1.J0017 as tb1_J0017"   '率_１号相当所得_
        strSQL += ",tb1.J0018 as tb1_J0018"
        strSQL += ",tb1.J0019 as tb1_J0019"
        strSQL += " from JISY08KF721 as tb1"

        strSQL += "  where tb1.NENDO =  '" & FiscalYear & "' "

        strSQL += " and " & " tb1.TCD =  " & PrefectureNumber.ToString & " "

        ' gikbn1 is written into the SQL as a literal, so the database picks the branch; a value
        ' other than 0 or 1 matches no rows, and the method still returns True.
        strSQL += " and " & " (" _
               & "(tb1.HCD =  " & InsurerNumber.ToString & "  and " _
               & "  " & gikbn1.ToString & " = 0" _
               & ") or ( " _
               & "(select SEL from 保険者マスタ where  TCD = tb1.TCD " _
               & " and " & " HCD = tb1.HCD" _
               & ")" _
               & "  = 1 " _
               & " and " & "  " & gikbn1.ToString & "= 1)) "

        ' This range applies to both branches above.
        strSQL += " and " & " tb1.HCD between 300 and 887 "

        strSQL += " and " & " tb1.KBN = '7224' "

        Try

            r = _database.ExecuteSql2(strSQL)

            If r.HasRows Then

                Dim updsql As String

                While r.Read
                    ' These casts throw on a NULL column, which surfaces as the wrapped exception
                    ' below.
                    Dim w_年度 As Date = (CType(r("tb1_NENDO"), Date))   '年度
                    Dim w_総数_J0011 As Decimal = (CType(r("tb1_J0011"), Decimal))   '総数_当月
                    Dim w_強化対象_J0012 As Decimal = (CType(r("tb1_J0012"), Decimal))   '強化対象_当月
                    Dim w_強化対象_J0014 As Decimal = (CType(r("tb1_J0014"), Decimal))   '総数_特養
                    Dim w_強化対象_J0015 As Decimal = (CType(r("tb1_J0015"), Decimal))   '強化対象_特養
                    Dim w_対象者_J0016 As Decimal = (CType(r("tb1_J0016"), Decimal))   '対象者数_特養
                    ' Keyed on the current row's NENDO, TCD, HCD and DIV.
                    Dim w_率_J0017 As Decimal = Refer2("JISY08F21C", "J0017", "NENDO = '" & r("tb1_NENDO") & "'" & " And " & "TCD" & " = " & r("tb1_TCD") & " And " & "HCD" & " = " & r("tb1_HCD") & " And " & "DIV" & " = " & r("tb1_DIV"), "")   '率_１号相当所得

                    ' Base is J0011 minus J0014, times the rate, rounded down, e.g. (1000 − 200) ×
                    ' 0.35 = 280.
                    Dim J0018 As Decimal = _common.Round((w_総数_J0011 - w_強化対象_J0014) * w_率_J0017, 0, enmRoundType.ROUND_DOWN)
                    Dim w_率_J0018 As Decimal = Refer2("基礎率", "率", "年度 = '" & w_年度 & "' And 区分コード = 13", "")
                    ' Nine tenths of J0018 plus J0018 times the 基礎率 rate, each rounded down
                    ' separately, e.g. 252 + 28 = 280 for J0018 280 and rate 0.1.
                    Dim J0019_1 As Decimal = _common.Round(J0018 * 9 / 10, 0, enmRoundType.ROUND_DOWN) + _common.Round(J0018 * w_率_J0018, 0, enmRoundType.ROUND_DOWN)
                    ' A zero base gives 0, which avoids dividing by zero; otherwise ratio =
                    ' (floor(base × 9/10) + J0016 column) / base, kept to 8 decimals, times J0018,
                    ' rounded down, e.g. (720 + 50) / 800 = 0.9625 × 280 = 269.5 → 269.
                    Dim J0020 As Decimal = _common.Round(If((w_総数_J0011 - w_強化対象_J0014) = 0, 0, _common.Round(((_common.Round((w_総数_J0011 - w_強化対象_J0014) * 9 / 10, 0, enmRoundType.ROUND_DOWN) + w_対象者_J0016) / (w_総数_J0011 - w_強化対象_J0014)), 8, enmRoundType.ROUND_OFF) * J0018), 0, enmRoundType.ROUND_DOWN)
                    ' Used as J0019 when DIV is outside "01"–"18"; DIV "01"–"09" takes J0019_1 and
                    ' "10"–"18" takes J0020, compared as strings.
                    Dim J0016 As Decimal = _common.Round(w_強化対象_J0015 * w_率_J0017, 0, enmRoundType.ROUND_DOWN)

                    'リターンする値の代入
                    Dim J0019 = If((r("tb1_DIV") >= "01" And r("tb1_DIV") <= "09"), J0019_1,
                                      If((r("tb1_DIV") >= "10" And r("tb1_DIV") <= "18"), J0020, J0016))


                    updsql = "UPDATE JISY08KF721 SET "

                    ' Text values copied from JISY08F21C, with single quotes doubled so the SQL
                    ' literal stays intact.
                    updsql += " J0001 =  '" & (Refer("JISY08F21C", "J0001", "NENDO = '" & r("tb1_NENDO") & "'" & " And " & "TCD" & " = " & r("tb1_TCD") & " And " & "HCD" & " = " & r("tb1_HCD") & " And " & "DIV" & " = " & r("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    updsql += ",J0002 =  '" & (Refer("JISY08F21C", "J0002", "NENDO = '" & r("tb1_NENDO") & "'" & " And " & "TCD" & " = " & r("tb1_TCD") & " And " & "HCD" & " = " & r("tb1_HCD") & " And " & "DIV" & " = " & r("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    updsql += ",J0003 =  '" & (Refer("JISY08F21C", "J0003", "NENDO = '" & r("tb1_NENDO") & "'" & " And " & "TCD" & " = " & r("tb1_TCD") & " And " & "HCD" & " = " & r("tb1_HCD") & " And " & "DIV" & " = " & r("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    updsql += ",J0004 =  '" & (Refer("JISY08F21C", "J0004", "NENDO = '" & r("tb1_NENDO") & "'" & " And " & "TCD" & " = " & r("tb1_TCD") & " And " & "HCD" & " = " & r("tb1_HCD") & " And " & "DIV" & " = " & r("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    updsql += ",J0010 =  '" & (Refer("JISY08F21C", "J0010", "NENDO = '" & r("tb1_NENDO") & "'" & " And " & "TCD" & " = " & r("tb1_TCD") & " And " & "HCD" & " = " & r("tb1_HCD") & " And " & "DIV" & " = " & r("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    ' J0013 is J0011 minus the J0012, J0014 and J0015 columns, e.g. 1000 − 100 −
                    ' 200 − 50 = 650.
                    updsql += ",J0013 =  " & w_総数_J0011 - w_強化対象_J0012 - w_強化対象_J0014 - w_強化対象_J0015
                    updsql += ",J0017 =  " & w_率_J0017
                    updsql += ",J0018 =  " & J0018
                    updsql += ",J0019 =  " & J0019

                    ' Each row is updated only by its own PKSEQ.
                    updsql += " where PKSEQ = " & r("tb1_PKSEQ") & ";"

                    ' Runs once per row inside the read loop, while the reader is still open.
                    _database.ExecuteSql(updsql)

                End While

            End If

            ' Also reached when no rows matched.
            ret = True
        Catch ex As Exception
            ' The original exception is kept as the inner exception, so this method never returns
            ' False.
            Throw New Exception("J070224F更1 " & ex.Message, ex)
        Finally
            If r IsNot Nothing Then r.Dispose()
        End Try

        Return ret

    End Function

End Class
