' Recomputes derived columns for each JISY08F21D row of the current fiscal year and prefecture,
' and writes them back one row at a time by PKSEQ. gikbn1 chooses the rows: 0 takes the single
' InsurerNumber, and 1 takes every insurer whose 保険者マスタ SEL flag is 1, always within HCD 001–299.
' For each row, a code J0001 is looked up from JISY08F221 by a remapped DIV. Rates from 基礎率 and
' 附表事業名 then drive a chain of truncated amounts, and DIV picks one of them as the stored result.
' Updates run while the reader is still open, and the reader is disposed in Finally.
Imports VB = Microsoft.VisualBasic
Partial Public Class ClsKousinJ
    Public Function J07023F更1(ByVal gikbn1 As Integer) As Boolean
        Dim tb1ﾃﾞｰﾀ As Odbc.OdbcDataReader = Nothing
        Dim ret As Boolean = False
        Dim sql As String

        sql = "select "
        sql = sql + " tb1.PKSEQ as tb1_PKSEQ"
        sql = sql + ",tb1.NENDO as tb1_NENDO"
        sql = sql + ",tb1.TUKI as tb1_TUKI"
        sql = sql + ",tb1.TCD as tb1_TCD"
        sql = sql + ",tb1.HCD as tb1_HCD"
        sql = sql + ",tb1.DIV as tb1_DIV"
        sql = sql + ",tb1.CHKKEY as tb1_CHKKEY"
        sql = sql + ",tb1.J0001 as tb1_J0001"
        sql = sql + ",tb1.J0002 as tb1_J0002"
        sql = sql + ",tb1.J0003 as tb1_J0003"
        sql = sql + ",tb1.J0004 as tb1_J0004"
        sql = sql + ",tb1.J0010 as tb1_J0010"
        sql = sql + ",tb1.J0011 as tb1_J0011"
        sql = sql + ",tb1.J0012 as tb1_J0012"
        sql = sql + ",tb1.J0013 as tb1_J0013"
        sql = sql + ",tb1.J0014 as tb1_J0014"
        sql = sql + ",tb1.J0015 as tb1_J0015"
        sql = sql + ",tb1.J0016 as tb1_J0016"
        sql = sql + ",tb1.J0017 as tb1_J0017"
        sql = sql + ",tb1.J0018 as tb1_J0018"
        sql = sql + ",tb1.J0019 as tb1_J0019"
        sql = sql + " from JISY08F21D as tb1"
        sql = sql + "  where tb1.NENDO = " + " '" & FiscalYear & "'"
        sql = sql + "  and  tb1.TCD =  " + PrefectureNumber.ToString
        ' gikbn1 is written into the SQL as a literal, so the database decides which branch
        ' applies; a value other than 0 or 1 selects no rows.
        sql = sql + "  and  ((tb1.HCD =  " + InsurerNumber.ToString + "  and   " + gikbn1.ToString + " = 0)"
        sql = sql + " or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " + gikbn1.ToString + "= 1))"
        sql = sql + "  and  tb1.HCD between 001 and 299 "
        Try
            tb1ﾃﾞｰﾀ = _database.ExecuteSql2(sql)
            If tb1ﾃﾞｰﾀ.HasRows Then
                Do Until tb1ﾃﾞｰﾀ.Read = False
                    Dim 年度 As Date = tb1ﾃﾞｰﾀ("tb1_NENDO")
                    Dim DIV As Decimal = tb1ﾃﾞｰﾀ("tb1_DIV")
                    ' DIV is remapped before the JISY08F221 lookup: 1–9 stay as they are, 10–18
                    ' add 6 (10→16), 19–27 add 12 (19→31), and 28–36 add 18 (28→46). Any DIV
                    ' outside 1–36 gives J0001 = "" with no lookup.
                    Dim J0001 As String = If(DIV >= 1 And DIV <= 9 _
                    , Refer("JISY08F221", "J0001", "NENDO = '" & tb1ﾃﾞｰﾀ("tb1_NENDO") & "' And " _
                    & "TCD" & " = " & tb1ﾃﾞｰﾀ("tb1_TCD") & " And " _
                    & "HCD" & " = " & tb1ﾃﾞｰﾀ("tb1_HCD") & " And " _
                    & "DIV" & " = " & DIV, ""), _
                    If(DIV >= 10 And DIV <= 18 _
                    , Refer("JISY08F221", "J0001", "NENDO = '" & tb1ﾃﾞｰﾀ("tb1_NENDO") & "' And " _
                    & "TCD" & " = " & tb1ﾃﾞｰﾀ("tb1_TCD") & " And " _
                    & "HCD" & " = " & tb1ﾃﾞｰﾀ("tb1_HCD") & " And " _
                    & "DIV" & " = " & (DIV + 6), ""), _
                    If(DIV >= 19 And DIV <= 27 _
                    , Refer("JISY08F221", "J0001", "NENDO = '" & tb1ﾃﾞｰﾀ("tb1_NENDO") & "' And " _
                    & "TCD" & " = " & tb1ﾃﾞｰﾀ("tb1_TCD") & " And " _
                    & "HCD" & " = " & tb1ﾃﾞｰﾀ("tb1_HCD") & " And " _
                    & "DIV" & " = " & (DIV + 12), ""), _
                    If(DIV >= 28 And DIV <= 36 _
                    , Refer("JISY08F221", "J0001", "NENDO = '" & tb1ﾃﾞｰﾀ("tb1_NENDO") & "' And " _
                    & "TCD" & " = " & tb1ﾃﾞｰﾀ("tb1_TCD") & " And " _
                    & "HCD" & " = " & tb1ﾃﾞｰﾀ("tb1_HCD") & " And " _
                    & "DIV" & " = " & (DIV + 18), ""), ""))))
                    Dim J0011 As Decimal = tb1ﾃﾞｰﾀ("tb1_J0011")
                    Dim J0012 As Decimal = tb1ﾃﾞｰﾀ("tb1_J0012")
                    Dim J0014 As Decimal = tb1ﾃﾞｰﾀ("tb1_J0014")
                    Dim J0015 As Decimal = tb1ﾃﾞｰﾀ("tb1_J0015")
                    Dim J0016 As Decimal = tb1ﾃﾞｰﾀ("tb1_J0016")
                    ' 年度 is read as a Date and concatenated into the conditions, so the text
                    ' placed in these lookups follows the current culture's date format.
                    Dim J0017 As Decimal = Refer2("基礎率", "率", "年度 = '" & 年度 & "' And 区分コード = 09", "")
                    Dim J0018 As Decimal = Refer2("附表事業名", "調整率", "NENDO = '" & 年度 & "' And 区分 = 2 And CD = '" & J0001 & "'", "")
                    ' Each amount is rounded down through _common.Round, formatted with group
                    ' separators, and implicitly converted back to Decimal. For example,
                    ' J0011=1000, J0014=200 and J0018=0.5 give (800×0.5)=400.
                    Dim J0019 As Decimal = String.Format("{0:###,###,###,##0}", _common.Round((J0011 - J0014) * J0018, 0, enmRoundType.ROUND_DOWN))
                    ' J0023 is 80% of J0019, truncated, so 400 becomes 320. J0021 applies the 基礎率
                    ' rate to the same J0019.
                    Dim J0023 As Decimal = String.Format("{0:###,###,###,##0}", _common.Round(J0019 * 8 / 10, 0, enmRoundType.ROUND_DOWN))
                    Dim J0021 As Decimal = String.Format("{0:###,###,###,##0}", _common.Round(J0019 * J0017, 0, enmRoundType.ROUND_DOWN))
                    Dim J0022Full As Decimal = J0023 + J0021
                    ' J0024 is 80% of (J0011−J0014), truncated, plus J0016. With a base of 800
                    ' this is 640+J0016.
                    Dim J0024 As Decimal = String.Format("{0:###,###,###,##0}", _common.Round((J0011 - J0014) * 8 / 10, 0, enmRoundType.ROUND_DOWN) + J0016)
                    ' J0025 is the ratio J0024/(J0011−J0014), rounded to 8 decimals. A zero base
                    ' short-circuits to 0, so no division by zero occurs.
                    Dim J0025 As Decimal = If((J0011 - J0014) = 0, 0, String.Format("{0:###,###,###,##0.00000000}", _common.Round(J0024 / (J0011 - J0014), 8, enmRoundType.ROUND_OFF)))
                    Dim J0020Full As Decimal = String.Format("{0:###,###,###,##0}", _common.Round(J0025 * J0019, 0, enmRoundType.ROUND_DOWN))
                    Dim J0022Lt As Decimal = String.Format("{0:###,###,###,##0}", _common.Round(J0012 * J0018, 0, enmRoundType.ROUND_DOWN))
                    ' DIV 1–9 stores J0022Full, 10–18 stores J0020Full, and every other DIV,
                    ' including values outside 1–36, stores J0022Lt.
                    Dim Saisei As Decimal = If(tb1ﾃﾞｰﾀ("tb1_DIV") >= 1 And tb1ﾃﾞｰﾀ("tb1_DIV") <= 9, J0022Full,
                        If(tb1ﾃﾞｰﾀ("tb1_DIV") >= 10 And tb1ﾃﾞｰﾀ("tb1_DIV") <= 18, J0020Full, J0022Lt))
                    sql = "UPDATE JISY08F21D SET "
                    sql = sql + " J0001 = " & " '" & J0001.Replace("'", "''") & "'"
                    ' An empty J0001 clears J0002–J0004. Otherwise J0001 is split into three
                    ' two-character pieces, so a non-empty code shorter than six characters makes
                    ' Substring throw and aborts the whole run.
                    If J0001 = "" Then
                        sql = sql + ",J0002 = " & " ''"
                        sql = sql + ",J0003 = " & " ''"
                        sql = sql + ",J0004 = " & " ''"
                    Else
                        sql = sql + ",J0002 = " & " '" & J0001.Substring(0, 2).Replace("'", "''") & "'"
                        sql = sql + ",J0003 = " & " '" & J0001.Substring(2, 2).Replace("'", "''") & "'"
                        sql = sql + ",J0004 = " & " '" & J0001.Substring(4, 2).Replace("'", "''") & "'"
                    End If
                    sql = sql + ",J0010 = " & " '" & (Refer("附表事業名", "中名称", "NENDO = '" & 年度 & "' And " _
                    & "区分" & " = " + "2" & " And " & "CD" & " = '" & J0001.Replace("'", "''") & "'", "") & "").Replace("'", "''") & "'"
                    ' The stored columns are shifted relative to the local names: J0017 receives
                    ' the rate J0018, J0018 receives the amount J0019, and J0019 receives Saisei.
                    sql = sql + ",J0013 =  " & J0011 - J0012 - J0014 - J0015
                    sql = sql + ",J0017 =  " & J0018
                    sql = sql + ",J0018 =  " & J0019
                    sql = sql + ",J0019 =  " & Saisei
                    sql += " where PKSEQ = " & tb1ﾃﾞｰﾀ("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(sql)
                Loop
            End If
            ' This is reached only after every row is updated. Any failure is rethrown from Catch,
            ' so the function either returns True or throws, and rows updated before the failure
            ' keep their changes.
            ret = True
        Catch ex As Exception
            Throw New Exception("J07023F更1 " + ex.Message, ex)
        Finally
            If tb1ﾃﾞｰﾀ IsNot Nothing Then
                tb1ﾃﾞｰﾀ.Dispose()
            End If
        End Try
        Return ret
    End Function

End Class
