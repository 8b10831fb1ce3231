Imports System.Data.Odbc

Partial Public Class ClsKousinH

    ''' <summary>
    ''' 総括票計_MAIN2(保険者年間解析表計算)
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function H07更5(ByVal gikbn1 As Integer) As Boolean
        ' MainDr is declared outside the Try and starts as Nothing, so the Finally block disposes
        ' it only when ExecuteSql2 actually returned a reader.
        Dim MainDr As OdbcDataReader = Nothing
        ' Stays False until every selected row has had its UPDATE run without an exception.
        Dim H07更5Return As Boolean = False 'return値

        ' sql holds the single select for the whole run. Updsql is rebuilt from scratch for each
        ' row that is read.
        Dim sql As String = ""
        Dim Updsql As String = ""

        ' Every selected column gets a tb1_ alias, and the loop reads values by those alias names,
        ' so renaming an alias here means changing the matching MainDr(...) lookup as well.
        sql = "select "
        sql += " tb1.PKSEQ as tb1_PKSEQ"
        sql += ",tb1.NENDO as tb1_NENDO"
        sql += ",tb1.TUKI as tb1_TUKI"
        sql += ",tb1.TCD as tb1_TCD"
        sql += ",tb1.HCD as tb1_HCD"
        sql += ",tb1.DIV as tb1_DIV"
        sql += ",tb1.CHKKEY as tb1_CHKKEY"
        sql += ",tb1.H0020 as tb1_H0020"
        sql += ",tb1.H0023 as tb1_H0023"
        sql += ",tb1.H3211 as tb1_H3211"
        sql += ",tb1.H3213 as tb1_H3213"
        sql += ",tb1.H3214 as tb1_H3214"
        sql += ",tb1.H3217 as tb1_H3217"
        sql += ",tb1.H3218 as tb1_H3218"
        sql += ",tb1.H3219 as tb1_H3219"
        sql += ",tb1.H4211 as tb1_H4211"
        sql += ",tb1.H4213 as tb1_H4213"
        sql += ",tb1.H4214 as tb1_H4214"
        sql += ",tb1.H4217 as tb1_H4217"
        sql += ",tb1.H4218 as tb1_H4218"
        sql += ",tb1.H4219 as tb1_H4219"
        sql += ",tb1.H4301 as tb1_H4301"
        sql += ",tb1.H4303 as tb1_H4303"
        sql += ",tb1.H4304 as tb1_H4304"
        sql += ",tb1.H4305 as tb1_H4305"
        sql += ",tb1.H4307 as tb1_H4307"
        sql += ",tb1.H4308 as tb1_H4308"
        sql += ",tb1.H4309 as tb1_H4309"
        sql += ",tb1.H4310 as tb1_H4310"
        sql += ",tb1.H4311 as tb1_H4311"

        ' These five columns are overwritten in the UPDATE with values looked up in HENY071, not
        ' computed from this row.
        sql += ",tb1.H1191 as tb1_H1191"
        sql += ",tb1.H2191 as tb1_H2191"
        sql += ",tb1.H3191 as tb1_H3191"
        sql += ",tb1.H4191 as tb1_H4191"
        sql += ",tb1.H5191 as tb1_H5191"

        ' The loop adds these columns in pairs and writes the sums into H5214, H5244, H5293,
        ' H5303, H5313 and H5323 of the same row.
        sql += ",tb1.H5211 as tb1_H5211"
        sql += ",tb1.H5214 as tb1_H5214"
        sql += ",tb1.H5241 as tb1_H5241"
        sql += ",tb1.H5244 as tb1_H5244"
        sql += ",tb1.H5252 as tb1_H5252"
        sql += ",tb1.H5272 as tb1_H5272"
        sql += ",tb1.H5291 as tb1_H5291"
        sql += ",tb1.H5292 as tb1_H5292"
        sql += ",tb1.H5293 as tb1_H5293"
        sql += ",tb1.H5301 as tb1_H5301"
        sql += ",tb1.H5302 as tb1_H5302"
        sql += ",tb1.H5303 as tb1_H5303"
        sql += ",tb1.H5311 as tb1_H5311"
        sql += ",tb1.H5312 as tb1_H5312"
        sql += ",tb1.H5313 as tb1_H5313"
        sql += ",tb1.H5321 as tb1_H5321"
        sql += ",tb1.H5322 as tb1_H5322"
        sql += ",tb1.H5323 as tb1_H5323"

        ' When gikbn1 is 0, only the current insurer's row is taken. When it is 1, every insurer
        ' in the prefecture whose master SEL is 1 is taken. Any other value matches no row. 001
        ' and 299 are unquoted numeric literals, so the leading zeros do not change the range.
        sql += " from HENY08002 as tb1"

        '再集計ﾎﾞﾀﾝの0:通常(該当のみ)(gikbn1=0)、1:「未集計」のみ(gikbn1=1)
        sql += "  where tb1.NENDO =  '" & FiscalYear & "'  and  tb1.TCD =  " & PrefectureNumber.ToString() & "  and  ((tb1.HCD =  " & InsurerNumber.ToString() & "  and   " & gikbn1.ToString() & " = 0) or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString() & "= 1))  and  tb1.HCD between 001 and 299 "

        ' The select, every lookup and every UPDATE run inside this Try. A failure on any row
        ' stops the loop, and rows already updated keep their new values.
        Try
            '総括票表計用データの抽出
            MainDr = _database.ExecuteSql2(sql)

            ' With no matching rows nothing is updated and the function still returns True.
            If MainDr.HasRows = True Then
                ' Each pass handles one HENY08002 row. Every lookup below filters on that row's
                ' NENDO, TCD and HCD, so rows sharing that key get the same HENY08001, HENY08003
                ' and HENY071 values.
                Do While MainDr.Read()

                    '月数を取得
                    Dim HM0012 As Decimal = Refer2("HENY08001", "H0012", "NENDO = '" & MainDr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & MainDr("tb1_TCD") & " And " & "HCD" & " = " & MainDr("tb1_HCD"), "")
                    ' HM0012 and HM0016 come from HENY08001 with the same filter and are the
                    ' divisors of H4305 and H4309. The filter quotes NENDO and places TCD and HCD
                    ' as bare numbers.
                    Dim HM0016 As Decimal = Refer2("HENY08001", "H0016", "NENDO = '" & MainDr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & MainDr("tb1_TCD") & " And " & "HCD" & " = " & MainDr("tb1_HCD"), "")
                    ' Unlike H0012 and H0016, the divisor for H4311 comes from the selected
                    ' HENY08002 row itself rather than from HENY08001.
                    Dim HM0023 As Decimal = MainDr("tb1_H0023")

                    '鍼のデータの取得
                    Dim K1211 As Decimal = Refer2("HENY08001", "H1211", "NENDO = '" & MainDr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & MainDr("tb1_TCD") & " And " & "HCD" & " = " & MainDr("tb1_HCD"), "")
                    ' The 鍼 figures for 1213 to 1219 use the same HENY08001 filter as the month
                    ' counts, so all of them describe the same year, prefecture and insurer.
                    Dim K1213 As Decimal = Refer2("HENY08001", "H1213", "NENDO = '" & MainDr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & MainDr("tb1_TCD") & " And " & "HCD" & " = " & MainDr("tb1_HCD"), "")
                    Dim K1214 As Decimal = Refer2("HENY08001", "H1214", "NENDO = '" & MainDr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & MainDr("tb1_TCD") & " And " & "HCD" & " = " & MainDr("tb1_HCD"), "")
                    Dim K1217 As Decimal = Refer2("HENY08001", "H1217", "NENDO = '" & MainDr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & MainDr("tb1_TCD") & " And " & "HCD" & " = " & MainDr("tb1_HCD"), "")
                    Dim K1218 As Decimal = Refer2("HENY08001", "H1218", "NENDO = '" & MainDr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & MainDr("tb1_TCD") & " And " & "HCD" & " = " & MainDr("tb1_HCD"), "")
                    Dim K1219 As Decimal = Refer2("HENY08001", "H1219", "NENDO = '" & MainDr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & MainDr("tb1_TCD") & " And " & "HCD" & " = " & MainDr("tb1_HCD"), "")

                    '灸のデータの取得
                    Dim K2211 As Decimal = Refer2("HENY08003", "H2211", "NENDO = '" & MainDr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & MainDr("tb1_TCD") & " And " & "HCD" & " = " & MainDr("tb1_HCD"), "")
                    ' The 灸 figures use the identical filter against HENY08003. Their H22xx
                    ' columns lie outside the H2001 to H2049 columns that H07更CL3 rewrites in that
                    ' table.
                    Dim K2213 As Decimal = Refer2("HENY08003", "H2213", "NENDO = '" & MainDr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & MainDr("tb1_TCD") & " And " & "HCD" & " = " & MainDr("tb1_HCD"), "")
                    Dim K2214 As Decimal = Refer2("HENY08003", "H2214", "NENDO = '" & MainDr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & MainDr("tb1_TCD") & " And " & "HCD" & " = " & MainDr("tb1_HCD"), "")
                    Dim K2217 As Decimal = Refer2("HENY08003", "H2217", "NENDO = '" & MainDr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & MainDr("tb1_TCD") & " And " & "HCD" & " = " & MainDr("tb1_HCD"), "")
                    Dim K2218 As Decimal = Refer2("HENY08003", "H2218", "NENDO = '" & MainDr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & MainDr("tb1_TCD") & " And " & "HCD" & " = " & MainDr("tb1_HCD"), "")
                    Dim K2219 As Decimal = Refer2("HENY08003", "H2219", "NENDO = '" & MainDr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & MainDr("tb1_TCD") & " And " & "HCD" & " = " & MainDr("tb1_HCD"), "")

                    '柔のデータの取得
                    Dim K3211 As Decimal = MainDr("tb1_H3211")
                    ' The 柔 and 居宅 figures come straight from the current row. Converting a NULL
                    ' column to Decimal raises an exception, which the Catch rethrows with the
                    ' method-name prefix.
                    Dim K3213 As Decimal = MainDr("tb1_H3213")
                    Dim K3214 As Decimal = MainDr("tb1_H3214")
                    Dim K3217 As Decimal = MainDr("tb1_H3217")
                    Dim K3218 As Decimal = MainDr("tb1_H3218")
                    Dim K3219 As Decimal = MainDr("tb1_H3219")

                    '総括票（居宅）のデータの取得
                    Dim K4211 As Decimal = MainDr("tb1_H4211")
                    Dim K4213 As Decimal = MainDr("tb1_H4213")
                    Dim K4214 As Decimal = MainDr("tb1_H4214")
                    Dim K4217 As Decimal = MainDr("tb1_H4217")
                    Dim K4218 As Decimal = MainDr("tb1_H4218")
                    Dim K4219 As Decimal = MainDr("tb1_H4219")

                    'H1191～H4191
                    Dim K1191kei As Decimal = Refer2("HENY071", "H0351", "NENDO = '" & MainDr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & MainDr("tb1_TCD") & " And " & "HCD" & " = " & MainDr("tb1_HCD"), "")
                    ' HENY071 columns H0351 to H0354 supply H1191 to H4191 one to one, and their
                    ' sum becomes H5191.
                    Dim K2191kei As Decimal = Refer2("HENY071", "H0352", "NENDO = '" & MainDr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & MainDr("tb1_TCD") & " And " & "HCD" & " = " & MainDr("tb1_HCD"), "")
                    Dim K3191kei As Decimal = Refer2("HENY071", "H0353", "NENDO = '" & MainDr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & MainDr("tb1_TCD") & " And " & "HCD" & " = " & MainDr("tb1_HCD"), "")
                    Dim K4191kei As Decimal = Refer2("HENY071", "H0354", "NENDO = '" & MainDr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & MainDr("tb1_TCD") & " And " & "HCD" & " = " & MainDr("tb1_HCD"), "")

                    '総数の合計用のデータを取得
                    Dim H5211Data As Decimal = MainDr("tb1_H5211")
                    ' These twelve values feed only the six pair sums written at the end of the
                    ' UPDATE.
                    Dim H5241Data As Decimal = MainDr("tb1_H5241")
                    Dim H5252Data As Decimal = MainDr("tb1_H5252")
                    Dim H5272Data As Decimal = MainDr("tb1_H5272")
                    Dim H5291Data As Decimal = MainDr("tb1_H5291")
                    Dim H5292Data As Decimal = MainDr("tb1_H5292")
                    Dim H5301Data As Decimal = MainDr("tb1_H5301")
                    Dim H5302Data As Decimal = MainDr("tb1_H5302")
                    Dim H5311Data As Decimal = MainDr("tb1_H5311")
                    Dim H5312Data As Decimal = MainDr("tb1_H5312")
                    Dim H5321Data As Decimal = MainDr("tb1_H5321")
                    Dim H5322Data As Decimal = MainDr("tb1_H5322")

                    '小計値
                    Dim K4304 As Decimal = K1214 + K2214 + K3214 + K4214
                    Dim K4308 As Decimal = K1218 + K2218 + K3218 + K4218
                    Dim K4310 As Decimal = K1219 + K2219 + K3219 + K4219

                    ' The SET list is built in a fixed order: 43xx totals and ratios, then the 191
                    ' columns, then the pair sums, then the WHERE clause.
                    Updsql = "UPDATE HENY08002 SET "

                    ' The & operator binds looser than +, so the four values are summed as Decimal
                    ' first and only the total is appended to the SQL text.
                    Updsql += " H4301 =  " & K1211 + K2211 + K3211 + K4211
                    Updsql += ",H4303 =  " & K1213 + K2213 + K3213 + K4213
                    ' H4304 stores the raw subtotal, and H4305 divides that same variable, so the
                    ' two columns always come from one figure.
                    Updsql += ",H4304 =  " & K4304
                    ' A month count of zero writes 0 instead of dividing by zero; the same guard
                    ' applies to H4309 and H4311.
                    Updsql += ",H4305 =  " & _commonHelper.Round(If(HM0012 = 0, 0, K4304 / HM0012), 3, enmRoundType.ROUND_DOWN)
                    Updsql += ",H4307 =  " & K1217 + K2217 + K3217 + K4217
                    Updsql += ",H4308 =  " & K4308
                    ' Worked case: K4308 100 and HM0016 12 give 100 / 12 = 8.3333…, which Round
                    ' receives with 3 digits and ROUND_DOWN. With HM0016 at 0, Round is handed 0.
                    Updsql += ",H4309 =  " & _commonHelper.Round(If(HM0016 = 0, 0, K4308 / HM0016), 3, enmRoundType.ROUND_DOWN)
                    Updsql += ",H4310 =  " & K4310
                    ' HM0023 is the row's own H0023, read before the UPDATE is built, so H4311
                    ' divides by a value taken from the row being updated.
                    Updsql += ",H4311 =  " & _commonHelper.Round(If(HM0023 = 0, 0, K4310 / HM0023), 3, enmRoundType.ROUND_DOWN)

                    ' The four HENY071 values are written unchanged into H1191 to H4191.
                    Updsql += ",H1191 =  " & K1191kei
                    Updsql += ",H2191 =  " & K2191kei
                    Updsql += ",H3191 =  " & K3191kei
                    Updsql += ",H4191 =  " & K4191kei
                    ' Example: 1, 2, 3 and 4 read from H0351 to H0354 give H5191 = 10.
                    Updsql += ",H5191 =  " & K1191kei + K2191kei + K3191kei + K4191kei

                    ' Each total adds two columns read from the same row; H5214 pairs H5211 with
                    ' H5272.
                    Updsql += ",H5214 =  " & H5211Data + H5272Data
                    ' Example: H5241 5 and H5252 7 give H5244 = 12.
                    Updsql += ",H5244 =  " & H5241Data + H5252Data
                    Updsql += ",H5293 =  " & H5291Data + H5292Data
                    Updsql += ",H5303 =  " & H5301Data + H5302Data
                    Updsql += ",H5313 =  " & H5311Data + H5312Data
                    Updsql += ",H5323 =  " & H5321Data + H5322Data

                    ' PKSEQ is concatenated without quotes, so it goes into the WHERE clause as a
                    ' number and the statement targets only the row just read.
                    Updsql += " where PKSEQ = " & MainDr("tb1_PKSEQ") & ";"

                    ' Each row gets its own UPDATE, run while MainDr is still reading the same
                    ' table.
                    _database.ExecuteSql(Updsql)
                Loop

            End If

            ' Reached only once Read has returned False, after the last UPDATE finished without an
            ' exception.
            H07更5Return = True

        Catch e As Exception
            ' The function never returns False: it returns True after the loop or rethrows here,
            ' prefixing the message with "H07更5 " and keeping the original exception as the inner
            ' one.
            Throw New Exception("H07更5 " & e.Message, e)
        Finally
            ' The reader is disposed whether the loop finished or an exception was thrown.
            If MainDr IsNot Nothing Then
                ' Dispose closes the reader before the method returns or the wrapped exception
                ' propagates.
                MainDr.Dispose()
            End If
        End Try

        ' At this point the flag is True, because any failure has already left through the Throw.
        Return H07更5Return

    End Function


End Class
