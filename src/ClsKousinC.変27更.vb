' Recalculates the derived columns of 様式27 rows for the current FiscalYear and PrefectureNumber,
' and writes the results back. Each row is read through an ODBC reader. Premium, contribution and
' income figures for that row's year, prefecture and insurer are fetched from 様式Y3 and 様式X3.
' Weighted totals, ratios and amounts are then derived, and one UPDATE keyed on PKSEQ is issued
' before the next row is read. The same _database object serves the open reader (ExecuteSql2) and
' the per-row writes (ExecuteSql).
Imports Microsoft.VisualBasic
Imports System.Data.SqlClient
Imports System.Data.Sql
Imports System.Data.Odbc
Partial Public Class ClsKousinC

    ''' <summary>
    ''' gikbn1 chooses the scope: 0 limits the rows to InsurerNumber, and 1 takes every insurer
    ''' whose 保険者マスタ SEL is 1. The result stays False unless the loop finishes without an exception.
    ''' </summary>
    Public Function 変27更(ByVal gikbn1 As Integer) As Boolean
        Dim dbReader As OdbcDataReader = Nothing
        変27更 = False
        Dim sql As String

        'SQL文
        sql = "select "
        sql = sql & " tb1.PKSEQ as tb1_PKSEQ"
        sql = sql & ",tb1.年度 as tb1_年度"
        sql = sql & ",tb1.都道府県番号 as tb1_都道府県番号"
        sql = sql & ",tb1.保険者番号 as tb1_保険者番号"
        sql = sql & ",tb1.E011 as tb1_E011"
        sql = sql & ",tb1.E012 as tb1_E012"
        sql = sql & ",tb1.E013 as tb1_E013"
        sql = sql & ",tb1.E021 as tb1_E021"
        sql = sql & ",tb1.E022 as tb1_E022"
        sql = sql & ",tb1.E023 as tb1_E023"
        sql = sql & ",tb1.E031 as tb1_E031"
        sql = sql & ",tb1.E032 as tb1_E032"
        sql = sql & ",tb1.E033 as tb1_E033"
        sql = sql & ",tb1.E041 as tb1_E041"
        sql = sql & ",tb1.E042 as tb1_E042"
        sql = sql & ",tb1.E043 as tb1_E043"
        sql = sql & ",tb1.E051 as tb1_E051"
        sql = sql & ",tb1.E052 as tb1_E052"
        sql = sql & ",tb1.E053 as tb1_E053"
        sql = sql & ",tb1.E061 as tb1_E061"
        sql = sql & ",tb1.E062 as tb1_E062"
        sql = sql & ",tb1.E063 as tb1_E063"
        sql = sql & ",tb1.E071 as tb1_E071"
        sql = sql & ",tb1.E072 as tb1_E072"
        sql = sql & ",tb1.E073 as tb1_E073"
        sql = sql & ",tb1.E081 as tb1_E081"
        sql = sql & ",tb1.E082 as tb1_E082"
        sql = sql & ",tb1.E083 as tb1_E083"
        sql = sql & ",tb1.E091 as tb1_E091"
        sql = sql & ",tb1.E092 as tb1_E092"
        sql = sql & ",tb1.E093 as tb1_E093"
        sql = sql & ",tb1.E094 as tb1_E094"
        sql = sql & ",tb1.E101 as tb1_E101"
        sql = sql & ",tb1.E102 as tb1_E102"
        sql = sql & ",tb1.E103 as tb1_E103"
        sql = sql & ",tb1.E104 as tb1_E104"
        sql = sql & ",tb1.E105 as tb1_E105"
        sql = sql & ",tb1.E112 as tb1_E112"
        sql = sql & ",tb1.E112B as tb1_E112B"
        sql = sql & ",tb1.E113 as tb1_E113"
        sql = sql & ",tb1.E115 as tb1_E115"
        sql = sql & ",tb1.E114 as tb1_E114"
        sql = sql & ",tb1.E121 as tb1_E121"
        sql = sql & ",tb1.E122 as tb1_E122"
        sql = sql & ",tb1.E122B as tb1_E122B"
        sql = sql & ",tb1.E123 as tb1_E123"
        sql = sql & ",tb1.E125 as tb1_E125"
        sql = sql & ",tb1.E123B as tb1_E123B"
        sql = sql & ",tb1.E124 as tb1_E124"
        sql = sql & ",tb1.E161 as tb1_E161"
        sql = sql & ",tb1.E162 as tb1_E162"
        sql = sql & ",tb1.省令8条 as tb1_省令8条"
        sql = sql & " from 様式27 as tb1"
        ' gikbn1 is spliced into the SQL as a literal, so the test becomes "0 = 0" or "1 = 1" and
        ' enables exactly one branch. Any other value enables neither branch, so no rows are
        ' returned. The year is quoted as text, while the prefecture and insurer numbers are
        ' written as bare numbers.
        sql = sql & "  where tb1.年度 =  '" & FiscalYear & "' " & _
              " and  tb1.都道府県番号 =  " & PrefectureNumber.ToString & " " & _
              " and  (" & _
              "( " & gikbn1.ToString() & " = 0 " & _
              " and  tb1.保険者番号 =  " & InsurerNumber.ToString() & ") " & _
              " or  ( " & gikbn1.ToString() & "= 1 " & _
              " and   (select SEL from 保険者マスタ where  TCD = tb1.都道府県番号 " & _
              " and  HCD = tb1.保険者番号)  = 1)) "
        Try
            dbReader = _database.ExecuteSql2(sql)
            ' With an empty result the loop is skipped and the method still returns True.
            If dbReader.HasRows() Then
                While dbReader.Read
                    ' The year is held as a Date, and its string form is what gets concatenated
                    ' into the Refer2 and Refer filters below.
                    Dim int_年度 As Date = dbReader.Item("tb1_年度")
                    Dim int_都道府県番号 As Decimal = dbReader.Item("tb1_都道府県番号")
                    Dim int_保険者番号 As Decimal = dbReader.Item("tb1_保険者番号")
                    Dim dec_E011 As Decimal = dbReader.Item("tb1_E011")
                    Dim dec_E012 As Decimal = dbReader.Item("tb1_E012")
                    Dim dec_E013 As Decimal = dbReader.Item("tb1_E013")
                    Dim dec_E021 As Decimal = dbReader.Item("tb1_E021")
                    Dim dec_E022 As Decimal = dbReader.Item("tb1_E022")
                    Dim dec_E023 As Decimal = dbReader.Item("tb1_E023")
                    Dim dec_E031 As Decimal = dbReader.Item("tb1_E031")
                    Dim dec_E032 As Decimal = dbReader.Item("tb1_E032")
                    Dim dec_E033 As Decimal = dbReader.Item("tb1_E033")
                    Dim dec_E041 As Decimal = dbReader.Item("tb1_E041")
                    Dim dec_E042 As Decimal = dbReader.Item("tb1_E042")
                    Dim dec_E043 As Decimal = dbReader.Item("tb1_E043")
                    Dim dec_E051 As Decimal = dbReader.Item("tb1_E051")
                    Dim dec_E052 As Decimal = dbReader.Item("tb1_E052")
                    Dim dec_E053 As Decimal = dbReader.Item("tb1_E053")
                    Dim dec_E061 As Decimal = dbReader.Item("tb1_E061")
                    Dim dec_E062 As Decimal = dbReader.Item("tb1_E062")
                    Dim dec_E063 As Decimal = dbReader.Item("tb1_E063")
                    Dim dec_E102 As Decimal = dbReader.Item("tb1_E102")
                    Dim dec_E104 As Decimal = dbReader.Item("tb1_E104")
                    Dim dec_E105 As Decimal = dbReader.Item("tb1_E105")

                    ' Each of these lookups uses the same year, prefecture and insurer filter as
                    ' the row being processed, with an empty fourth argument.
                    Dim 保険料 As Decimal = Refer2("様式Y3", "Y055", "年度 = '" & int_年度 & "' And 都道府県番号 = " & int_都道府県番号 & " And 保険者番号 = " & int_保険者番号, "")
                    Dim 後期納付金 As Decimal = Refer2("様式Y3", "Y056", "年度 = '" & int_年度 & "' And 都道府県番号 = " & int_都道府県番号 & " And 保険者番号 = " & int_保険者番号, "")
                    Dim 収入総額 As Decimal = Refer2("様式X3", "X674", "年度 = '" & int_年度 & "' And 都道府県番号 = " & int_都道府県番号 & " And 保険者番号 = " & int_保険者番号, "")

                    ' Each total sums one column position across the six row groups E01 to E06:
                    ' the first column in each group, the second, or the third. The weights 100,
                    ' 70 and 120 then scale them. For example, totals of 2, 3 and 1 become 200,
                    ' 210 and 120, so 保健事業計 is 530.
                    Dim 保健事業総額 As Decimal = dec_E011 + dec_E021 + dec_E031 + dec_E041 + dec_E051 + dec_E061
                    Dim 送迎事業総額 As Decimal = dec_E012 + dec_E022 + dec_E032 + dec_E042 + dec_E052 + dec_E062
                    Dim 啓発活動総額 As Decimal = dec_E013 + dec_E023 + dec_E033 + dec_E043 + dec_E053 + dec_E063
                    Dim 保健事業係数 As Decimal = 100
                    Dim 送迎事業係数 As Decimal = 70
                    Dim 啓発活動係数 As Decimal = 120
                    Dim 保健事業総額評価後 As Decimal = 保健事業総額 * 保健事業係数
                    Dim 送迎事業総額評価後 As Decimal = 送迎事業総額 * 送迎事業係数
                    Dim 啓発活動総額評価後 As Decimal = 啓発活動総額 * 啓発活動係数
                    Dim 保健事業計 As Decimal = 保健事業総額評価後 + 送迎事業総額評価後 + 啓発活動総額評価後
                    Dim E101 As Decimal = 保健事業計
                    Dim 保険料収入額 As Decimal = 保険料 + 後期納付金
                    ' The column argument "X074-X174" is passed to Refer2 as a single string,
                    ' exactly as written.
                    Dim 拠出金 As Decimal = Refer2("様式X3", "X074-X174", "年度 = '" & int_年度 & "' And 都道府県番号 = " & int_都道府県番号 & " And 保険者番号 = " & int_保険者番号, "")
                    ' E113 is 0.41 × (後期納付金 + 拠出金 − half of 収入総額 in thousands), rounded, plus 0.41
                    ' × 保険料, rounded, and it is floored at 0. Example: with 後期納付金 1000, 拠出金 500
                    ' and 収入総額 2,000,000, half of the 2000 thousands is 1000, giving (1500 − 1000)
                    ' × 0.41 = 205. With 保険料 100, the second term is 41, so E113 = 246.
                    Dim E113 As Decimal = If(_commonHelper.Round((後期納付金 + 拠出金 - _commonHelper.Round(収入総額 / 1000, 0, enmRoundType.ROUND_OFF) / 2) * 0.41, 0, enmRoundType.ROUND_OFF) + _commonHelper.Round(保険料 * 0.41, 0, enmRoundType.ROUND_OFF) < 0, 0, _commonHelper.Round((後期納付金 + 拠出金 - _commonHelper.Round(収入総額 / 1000, 0, enmRoundType.ROUND_OFF) / 2) * 0.41, 0, enmRoundType.ROUND_OFF) + _commonHelper.Round(保険料 * 0.41, 0, enmRoundType.ROUND_OFF))
                    Dim 収入総額1000 As Decimal = _commonHelper.Round(収入総額 / 1000, 0, enmRoundType.ROUND_OFF)
                    ' E102 is scaled to thousands here for the ratio math. E103 below subtracts
                    ' the unscaled E102.
                    Dim 保健事業費E102 As Decimal = _commonHelper.Round(dec_E102 / 1000, 0, enmRoundType.ROUND_OFF)
                    ' The E113 to 保険料収入額 ratio is rounded to 5 places before it multiplies the
                    ' scaled E102. A zero 保険料収入額 yields 0 here and in E123B instead of dividing.
                    Dim 後期高齢者事業交付対象額E123 As Decimal = _commonHelper.Round(If(保険料収入額 = 0, 0, _commonHelper.Round(E113 / 保険料収入額, 5, enmRoundType.ROUND_OFF) * 保健事業費E102), 0, enmRoundType.ROUND_OFF)
                    ' E123B is rounded down to 5 places, unlike the ROUND_OFF used for E123.
                    Dim 後期高齢者事業交付対象額E123B As Decimal = If(保険料収入額 = 0, 0, _commonHelper.Round(保健事業費E102 / 保険料収入額, 5, enmRoundType.ROUND_DOWN))
                    ' This uses the unrounded 収入総額 / 1000, not 収入総額1000.
                    Dim 被保険者数E125 As Decimal = _commonHelper.Round(収入総額 / 1000 * 後期高齢者事業交付対象額E123B, 0, enmRoundType.ROUND_OFF)
                    Dim 徴収保険料相当額E122B As Decimal = _commonHelper.Round(拠出金 * 後期高齢者事業交付対象額E123B, 0, enmRoundType.ROUND_OFF)
                    ' E124 may be negative. E161 clamps it at 0, and E162 takes three quarters of
                    ' E161 with ROUND_DOWN (for example, 10 gives 7.5 and then 7).
                    Dim E124 As Decimal = 保健事業費E102 + 徴収保険料相当額E122B - 後期高齢者事業交付対象額E123 - 被保険者数E125
                    Dim E161 As Decimal = If(E124 < 0, 0, E124)


                    ' The UPDATE text is rebuilt for every row, reusing the sql variable. By this
                    ' point the SELECT has already been sent, so reusing the variable does not
                    ' affect the open reader.
                    sql = "UPDATE 様式27 SET "
                    sql = sql & " E071 =  " & 保健事業総額
                    sql = sql & ",E072 =  " & 送迎事業総額
                    sql = sql & ",E073 =  " & 啓発活動総額
                    sql = sql & ",E081 =  " & 保健事業係数
                    sql = sql & ",E082 =  " & 送迎事業係数
                    sql = sql & ",E083 =  " & 啓発活動係数
                    sql = sql & ",E091 =  " & 保健事業総額評価後
                    sql = sql & ",E092 =  " & 送迎事業総額評価後
                    sql = sql & ",E093 =  " & 啓発活動総額評価後
                    sql = sql & ",E094 =  " & 保健事業計
                    sql = sql & ",E101 =  " & E101
                    ' E103 subtracts the stored E102, E104 and E105 values as read, not their
                    ' scaled forms.
                    sql = sql & ",E103 =  " & E101 - dec_E102 - dec_E104 - dec_E105
                    sql = sql & ",E112 =  " & 保険料収入額
                    sql = sql & ",E112B =  " & 拠出金
                    sql = sql & ",E113 =  " & E113
                    sql = sql & ",E115 =  " & 収入総額1000
                    ' E114 is 保険料収入額 + 拠出金 − E113 − 収入総額 in thousands.
                    sql = sql & ",E114 =  " & 保険料収入額 + 拠出金 - E113 - 収入総額1000
                    ' E121 is E101 expressed in thousands and rounded.
                    sql = sql & ",E121 =  " & _commonHelper.Round(E101 / 1000, 0, enmRoundType.ROUND_OFF)
                    sql = sql & ",E122 =  " & 保健事業費E102
                    sql = sql & ",E122B =  " & 徴収保険料相当額E122B
                    sql = sql & ",E123 =  " & 後期高齢者事業交付対象額E123
                    sql = sql & ",E125 =  " & 被保険者数E125
                    sql = sql & ",E123B =  " & 後期高齢者事業交付対象額E123B
                    sql = sql & ",E124 =  " & E124
                    sql = sql & ",E161 =  " & E161
                    sql = sql & ",E162 =  " & _commonHelper.Round(E161 * 3 / 4, 0, enmRoundType.ROUND_DOWN)
                    ' 省令8条 comes from 算定省令 through Refer, keyed by NENDO, TCD and HCD. Single
                    ' quotes in the value are doubled so that it stays inside the SQL string
                    ' literal.
                    sql = sql & ",省令8条 =  '" & Replace(Refer("算定省令", "変更", "NENDO = '" & int_年度 & "' And TCD = " & int_都道府県番号 & " And HCD = " & int_保険者番号, ""), "'", "''") & "'"
                    ' PKSEQ is taken from the current reader row, so each UPDATE touches exactly
                    ' the row just read.
                    sql += " where PKSEQ = " & dbReader.Item("tb1_PKSEQ") & ";"
                    ' Updates are executed one by one while the reader is still open. If a later
                    ' row fails, the updates already issued for earlier rows have been sent.
                    _database.ExecuteSql(sql)
                End While
            End If
            変27更 = True
        Catch ex As Exception
            ' The method name is prefixed to the message, and the original exception is kept as
            ' the inner exception.
            Throw New Exception("変27更 " & ex.Message, ex)
        Finally
            ' The Nothing check covers a failure inside ExecuteSql2, which happens before dbReader
            ' is assigned.
            If dbReader IsNot Nothing Then
                dbReader.Dispose()
            End If
        End Try
    End Function


End Class
