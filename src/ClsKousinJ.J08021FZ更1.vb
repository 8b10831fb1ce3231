' Recalculates rate-based amounts in JISY09F21B for one fiscal year, prefecture and insurer
' selection, and writes them back. Rows are read one at a time. Each row's DIV is mapped to a
' partner DIV and to one of two source tables, JISY08F221 or JISY08F21F, which supply a rate and
' four text columns. That rate, the row's own J0011, J0012, J0014, J0015 and J0016 amounts, and a
' 基礎率 rate are combined into J0013 and J0017 to J0019. The results are written back with one
' UPDATE per row, keyed on PKSEQ, while the read cursor is still open.
Option Strict Off
Imports System.Data.Odbc
Partial Public Class ClsKousinJ

    ''' <summary>
    ''' The gikbn1 argument chooses which insurers are processed. The function returns True once
    ''' every selected row has been updated; any failure is rethrown as an exception, so False is
    ''' never returned to the caller.
    ''' </summary>
    Public Function J08021FZ更1(ByVal gikbn1 As Integer) As Boolean
        Dim dbReader As OdbcDataReader = Nothing

        J08021FZ更1 = False
        Dim strsql As String
        strsql = "select "
        strsql = strsql & " tb1.PKSEQ" & " as tb1_PKSEQ"
        strsql = strsql & ",tb1.NENDO" & " as tb1_NENDO"
        strsql = strsql & ",tb1.TUKI" & " as tb1_TUKI"
        strsql = strsql & ",tb1.TCD" & " as tb1_TCD"
        strsql = strsql & ",tb1.HCD" & " as tb1_HCD"
        strsql = strsql & ",tb1.DIV" & " as tb1_DIV"
        strsql = strsql & ",tb1.DIVY7" & " as tb1_DIVY7"
        strsql = strsql & ",tb1.CHKKEY" & " as tb1_CHKKEY"
        strsql = strsql & ",tb1.J0001" & " as tb1_J0001"
        strsql = strsql & ",tb1.J0002" & " as tb1_J0002"
        strsql = strsql & ",tb1.J0003" & " as tb1_J0003"
        strsql = strsql & ",tb1.J0004" & " as tb1_J0004"
        strsql = strsql & ",tb1.J0010" & " as tb1_J0010"
        strsql = strsql & ",tb1.J0011" & " as tb1_J0011"
        strsql = strsql & ",tb1.J0012" & " as tb1_J0012"
        strsql = strsql & ",tb1.J0013" & " as tb1_J0013"
        strsql = strsql & ",tb1.J0014" & " as tb1_J0014"
        strsql = strsql & ",tb1.J0015" & " as tb1_J0015"
        strsql = strsql & ",tb1.J0016" & " as tb1_J0016"
        strsql = strsql & ",tb1.J0017" & " as tb1_J0017"
        strsql = strsql & ",tb1.J0018" & " as tb1_J0018"
        strsql = strsql & ",tb1.J0019" & " as tb1_J0019"
        strsql = strsql & " from JISY09F21B as tb1"
        strsql = strsql & "  where tb1.NENDO = " & " '" & FiscalYear & "'"
        strsql = strsql & " " & " and " & " tb1.TCD = " & " " & PrefectureNumber.ToString
        strsql = strsql & " " & " and " & " ((" & "tb1.HCD = " & " " & InsurerNumber.ToString
        ' gikbn1 is embedded as a literal, so the SQL itself evaluates "0 = 0" or "1 = 1" to pick
        ' a branch. With 0, only InsurerNumber's rows match. With 1, every insurer whose 保険者マスタ
        ' SEL is 1 matches. Any other value matches nothing, so the loop is skipped and the
        ' function returns True.
        strsql = strsql & " " & " and " & "  " & gikbn1.ToString & " = 0" & ") or ("
        strsql = strsql & " (select SEL from 保険者マスタ where" _
                        & "  TCD = tb1.TCD" _
                        & "  and  HCD = tb1.HCD)  = 1" _
                        & " " & " and " & "  " & gikbn1.ToString & "= 1))"

        ' This HCD range applies to both branches of the insurer condition above.
        strsql = strsql & " " & " and " & " tb1.HCD between 300 and 887 "


        Try

            ' The reader stays open until Finally, and the per-row updates below run while it is
            ' still being read.
            dbReader = _database.ExecuteSql2(strsql)

            If dbReader.HasRows = True Then
                Do While dbReader.Read = True 'データ無くなるまで

                    ' NENDO is converted to a date only for the 基礎率 lookup, where it is
                    ' concatenated back into text.
                    Dim y10_nendo = CDate(dbReader.Item("tb1_NENDO"))

                    Dim y10_div As Decimal = dbReader.Item("tb1_DIV")

                    ' The partner DIV is DIV + 9 in the bands 1–6, 16–21, 31–36 and 46–51, and DIV
                    ' − 6 otherwise. For example, DIV 3 gives 12, DIV 10 gives 4 and DIV 25 gives
                    ' 19. It is used as the DIV key in every source-table lookup and is stored as
                    ' DIVY7.
                    Dim wdiv02 As Decimal = If((dbReader.Item("tb1_DIV") >= "1" And dbReader.Item("tb1_DIV") <= "6") _
                Or (dbReader.Item("tb1_DIV") >= "16" And dbReader.Item("tb1_DIV") <= "21") _
                Or (dbReader.Item("tb1_DIV") >= "31" And dbReader.Item("tb1_DIV") <= "36") _
                Or (dbReader.Item("tb1_DIV") >= "46" And dbReader.Item("tb1_DIV") <= "51"), dbReader.Item("tb1_DIV") + 9, dbReader.Item("tb1_DIV") - 6)

                    ' This uses the same bands as the partner DIV, so the two must change
                    ' together. A value of 0 reads from JISY08F221 and a value of 1 reads from
                    ' JISY08F21F.
                    Dim wdiv As Decimal = If((dbReader.Item("tb1_DIV") >= "1" And dbReader.Item("tb1_DIV") <= "6") _
                Or (dbReader.Item("tb1_DIV") >= "16" And dbReader.Item("tb1_DIV") <= "21") _
                Or (dbReader.Item("tb1_DIV") >= "31" And dbReader.Item("tb1_DIV") <= "36") _
                Or (dbReader.Item("tb1_DIV") >= "46" And dbReader.Item("tb1_DIV") <= "51"), 0, 1)


                    Dim j0011_sougaku As Decimal = dbReader.Item("tb1_J0011")
                    Dim j0012_kyufu_kanou As Decimal = dbReader.Item("tb1_J0012")
                    Dim j0014_ikai_fusanntei As Decimal = dbReader.Item("tb1_J0014")
                    Dim j0015_ikai_senntei As Decimal = dbReader.Item("tb1_J0015")
                    Dim j0016_tousei_words As Decimal = dbReader.Item("tb1_J0016")
                    ' The rate is the J0017 of the partner row (same NENDO, TCD and HCD, with DIV
                    ' equal to the partner DIV) in the chosen source table, rounded to 4 decimals.
                    Dim j0017_tousei As Decimal = _common.Round(If(wdiv = 0, Refer2("JISY08F221", "J0017", "NENDO = '" & dbReader.Item("tb1_NENDO") _
                                                & "' And " _
                                                & "TCD" & " = " & dbReader.Item("tb1_TCD") _
                                                & " And " _
                                                & "HCD" & " = " & dbReader.Item("tb1_HCD") _
                                                & " And " _
                                                & "DIV" & " = " & wdiv02, "") _
                                                , Refer2("JISY08F21F", "J0017", "NENDO = '" & dbReader.Item("tb1_NENDO") _
                                                & "' And " _
                                                & "TCD" & " = " & dbReader.Item("tb1_TCD") _
                                                & " And " _
                                                & "HCD" & " = " & dbReader.Item("tb1_HCD") _
                                                & " And " _
                                                & "DIV" & " = " & wdiv02, "") _
                                                        ), 4, enmRoundType.ROUND_OFF)                        '統制率/小数４
                    ' The base is J0011 minus J0014, multiplied by the rate and truncated. For
                    ' example, 1000 − 200 = 800, and 800 × 0.1234 = 98.72, which becomes 98.
                    Dim j0018_tousei_suuryou As Decimal = _common.Round((j0011_sougaku - j0014_ikai_fusanntei) * j0017_tousei, 0, enmRoundType.ROUND_DOWN)
                    ' A zero base gives 0, which avoids dividing by zero. Otherwise the ratio
                    ' (truncated 80% of the base + J0016) / base is rounded to 8 decimals and
                    ' applied to the amount above. For example, a base of 800 with J0016 of 40
                    ' gives (640 + 40) / 800 = 0.85, and 0.85 × 98 = 83.3, which becomes 83.
                    Dim j0018_tousei_suuryou02 As Decimal = If(j0011_sougaku - j0014_ikai_fusanntei = 0, 0,
                       _common.Round(_common.Round((_common.Round(((j0011_sougaku - j0014_ikai_fusanntei) * 8) / 10, 0, enmRoundType.ROUND_DOWN) + j0016_tousei_words) / (j0011_sougaku - j0014_ikai_fusanntei), 8, enmRoundType.ROUND_OFF) * j0018_tousei_suuryou, 0, enmRoundType.ROUND_DOWN))


                    ' J0012 times the rate, truncated. This value only feeds J0019; the J0013
                    ' column is written with a different formula below.
                    Dim j0013_sonota As Decimal = _common.Round(j0012_kyufu_kanou * j0017_tousei, 0, enmRoundType.ROUND_DOWN)
                    ' The 基礎率 rate for 区分コード 13 in the row's year, rounded to 8 decimals.
                    Dim j0018_shourai_sonota As Decimal = _common.Round(Refer2("基礎率", "率", "年度 = '" & y10_nendo & "'" _
                                                & " And " _
                                                & "区分コード = 13", "") _
                                                , 8, enmRoundType.ROUND_OFF)


                    ' This is the truncated 80% of the rate amount plus the truncated product of
                    ' that amount and the 基礎率 rate. For example, with 98 and a rate of 0.05: 78.4
                    ' becomes 78, 4.9 becomes 4, and the total is 82.
                    Dim j0018_sonota As Decimal = _common.Round((j0018_tousei_suuryou * 8) / 10, 0, enmRoundType.ROUND_DOWN) _
                                    + _common.Round(j0018_tousei_suuryou * j0018_shourai_sonota, 0, enmRoundType.ROUND_DOWN)

                    ' DIV 01–15 takes the value just above, DIV 16–30 takes the ratio-scaled
                    ' amount, and any other DIV takes the J0012-based amount.
                    Dim j0019_value As Decimal = If(dbReader.Item("tb1_DIV") >= "01" And dbReader.Item("tb1_DIV") <= "15", j0018_sonota,
                                                    If(dbReader.Item("tb1_DIV") >= "16" And dbReader.Item("tb1_DIV") <= "30", j0018_tousei_suuryou02, j0013_sonota))

                    Dim stQ1 As String
                    stQ1 = "UPDATE JISY09F21B SET "

                    ' DIVY7 records which partner DIV the copied values came from.
                    stQ1 = stQ1 & " DIVY7" & " =  " & wdiv02

                    ' J0001 to J0004 and J0010 are copied as text from the same source row used
                    ' for the rate. Single quotes in the copied text are doubled so the value
                    ' stays inside its SQL string literal.
                    stQ1 = stQ1 & ",J0001" & " =  " _
                    & "'" & Replace(If(wdiv = 0, Refer("JISY08F221", "J0001", "NENDO = '" & dbReader.Item("tb1_NENDO") _
                    & "' And " _
                    & "TCD" & " = " & dbReader.Item("tb1_TCD") _
                    & " And " _
                    & "HCD" & " = " & dbReader.Item("tb1_HCD") _
                    & " And " _
                    & "DIV" & " = " & wdiv02, "") _
                    , Refer("JISY08F21F", "J0001", "NENDO = '" & dbReader.Item("tb1_NENDO") _
                    & "' And " _
                    & "TCD" & " = " & dbReader.Item("tb1_TCD") _
                    & " And " _
                    & "HCD" & " = " & dbReader.Item("tb1_HCD") _
                    & " And " _
                    & "DIV" & " = " & wdiv02, "")), "'", "''")                           '事業区分のオウム返し
                    stQ1 = stQ1 & "'"
                    stQ1 = stQ1 & ",J0002" & " =  " _
                    & "'" & Replace(If(wdiv = 0, Refer("JISY08F221", "J0002", "NENDO = '" & dbReader.Item("tb1_NENDO") _
                    & "' And " _
                    & "TCD" & " = " & dbReader.Item("tb1_TCD") _
                    & " And " _
                    & "HCD" & " = " & dbReader.Item("tb1_HCD") _
                    & " And " _
                    & "DIV" & " = " & wdiv02, "") _
                    , Refer("JISY08F21F", "J0002", "NENDO = '" & dbReader.Item("tb1_NENDO") _
                    & "' And " _
                    & "TCD" & " = " & dbReader.Item("tb1_TCD") _
                    & " And " _
                    & "HCD" & " = " & dbReader.Item("tb1_HCD") _
                    & " And " _
                    & "DIV" & " = " & wdiv02, "")), "'", "''")                           '項目のオウム返し
                    stQ1 = stQ1 & "'"
                    stQ1 = stQ1 & ",J0003" & " =  " _
                    & "'" & Replace(If(wdiv = 0, Refer("JISY08F221", "J0003", "NENDO = '" & dbReader.Item("tb1_NENDO") _
                    & "' And " _
                    & "TCD" & " = " & dbReader.Item("tb1_TCD") _
                    & " And " _
                    & "HCD" & " = " & dbReader.Item("tb1_HCD") _
                    & " And " _
                    & "DIV" & " = " & wdiv02, "") _
                    , Refer("JISY08F21F", "J0003", "NENDO = '" & dbReader.Item("tb1_NENDO") _
                    & "' And " _
                    & "TCD" & " = " & dbReader.Item("tb1_TCD") _
                    & " And " _
                    & "HCD" & " = " & dbReader.Item("tb1_HCD") _
                    & " And " _
                    & "DIV" & " = " & wdiv02, "")), "'", "''")                           '事業区分のオウム返し
                    stQ1 = stQ1 & "'"
                    stQ1 = stQ1 & ",J0004" & " =  " _
                    & "'" & Replace(If(wdiv = 0, Refer("JISY08F221", "J0004", "NENDO = '" & dbReader.Item("tb1_NENDO") _
                    & "' And " _
                    & "TCD" & " = " & dbReader.Item("tb1_TCD") _
                    & " And " _
                    & "HCD" & " = " & dbReader.Item("tb1_HCD") _
                    & " And " _
                    & "DIV" & " = " & wdiv02, "") _
                    , Refer("JISY08F21F", "J0004", "NENDO = '" & dbReader.Item("tb1_NENDO") _
                    & "' And " _
                    & "TCD" & " = " & dbReader.Item("tb1_TCD") _
                    & " And " _
                    & "HCD" & " = " & dbReader.Item("tb1_HCD") _
                    & " And " _
                    & "DIV" & " = " & wdiv02, "")), "'", "''")                           '事業区分のオウム返し
                    stQ1 = stQ1 & "'"
                    stQ1 = stQ1 & ",J0010" & " =  " _
                    & "'" & Replace(If(wdiv = 0, Refer("JISY08F221", "J0010", "NENDO = '" & dbReader.Item("tb1_NENDO") _
                    & "' And " _
                    & "TCD" & " = " & dbReader.Item("tb1_TCD") _
                    & " And " _
                    & "HCD" & " = " & dbReader.Item("tb1_HCD") _
                    & " And " _
                    & "DIV" & " = " & wdiv02, "") _
                    , Refer("JISY08F21F", "J0010", "NENDO = '" & dbReader.Item("tb1_NENDO") _
                    & "' And " _
                    & "TCD" & " = " & dbReader.Item("tb1_TCD") _
                    & " And " _
                    & "HCD" & " = " & dbReader.Item("tb1_HCD") _
                    & " And " _
                    & "DIV" & " = " & wdiv02, "")), "'", "''")                           '事業区分のオウム返し
                    stQ1 = stQ1 & "'"
                    ' J0013 is overwritten with J0011 − J0012 − J0014 − J0015 from the values read
                    ' for this row.
                    stQ1 = stQ1 & ",J0013" & " =  " & j0011_sougaku - j0012_kyufu_kanou - j0014_ikai_fusanntei - j0015_ikai_senntei
                    stQ1 = stQ1 & ",J0017" & " =  " & j0017_tousei
                    stQ1 = stQ1 & ",J0018" & " =  " & j0018_tousei_suuryou
                    stQ1 = stQ1 & ",J0019" & " =  " & j0019_value


                    ' PKSEQ targets exactly the row just read, so each row is updated once per
                    ' run.
                    stQ1 = stQ1 + " where PKSEQ = " & dbReader.Item("tb1_PKSEQ") & ";"
                    ' Each statement runs on its own as soon as it is built. A failure part-way
                    ' through leaves the rows already processed in their updated state.
                    _database.ExecuteSql(stQ1)

                Loop
            End If
            J08021FZ更1 = True
        Catch ex As Exception
            ' The method name is prefixed to the message, and the original exception is kept as
            ' the inner exception.
            Throw New Exception("J08021FZ更1 " & ex.Message, ex)
        Finally
            ' The reader is released whether the loop finished or threw.
            If dbReader IsNot Nothing Then dbReader.Dispose()
        End Try

    End Function
End Class
