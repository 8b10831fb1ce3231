' Recalculates the derived columns of 様式Y22 rows for the current fiscal year and prefecture. It
' runs one query that keeps only DIV 2 rows with matching 様式Y11, 様式Y12 and 様式Y21 rows on the same
' year, prefecture, insurer and DIV. For each row it reads the base values, computes subtotals and
' combined totals, and writes them back with a separate UPDATE keyed on the row's PKSEQ while the
' reader is still open. It relies on the class members FiscalYear, PrefectureNumber,
' InsurerNumber, _database and _commonHelper.
Option Explicit On
Imports System.Data.Odbc

Partial Public Class ClsKousinC


#Region "［業務ロジック］様式変更Y222"
    ''' <summary>
    ''' [業務ロジック]様式変更Y222
    ''' </summary>
    ''' <returns>boolean</returns>
    Public Function 変Y222更(ByVal gikbn1 As Integer) As Boolean
        ' Starts as Nothing so the Finally block disposes it only when ExecuteSql2 actually
        ' returned a reader.
        Dim reader As OdbcDataReader = Nothing
        ' Any failure is rethrown, so the method either returns True or throws.
        Dim myHantei As Boolean = False
        Dim sqlstr As String = "select "
        sqlstr += " tb1.PKSEQ as tb1_PKSEQ"
        sqlstr += ",tb2.PKSEQ as tb2_PKSEQ"
        sqlstr += ",tb3.PKSEQ as tb3_PKSEQ"
        sqlstr += ",tb4.PKSEQ as tb4_PKSEQ"
        sqlstr += ",tb1.年度 as tb1_年度"
        sqlstr += ",tb1.都道府県番号 as tb1_都道府県番号"
        sqlstr += ",tb1.保険者番号 as tb1_保険者番号"
        sqlstr += ",tb1.Y2207 as tb1_Y2207"
        sqlstr += ",tb1.Y2208 as tb1_Y2208"
        sqlstr += ",tb1.Y2209 as tb1_Y2209"
        sqlstr += ",tb1.Y2210 as tb1_Y2210"
        sqlstr += ",tb1.Y2211 as tb1_Y2211"
        sqlstr += ",tb1.Y2212 as tb1_Y2212"
        sqlstr += ",tb1.Y2216 as tb1_Y2216"
        sqlstr += ",tb1.Y2217 as tb1_Y2217"
        sqlstr += ",tb1.Y2307 as tb1_Y2307"
        sqlstr += ",tb1.Y2308 as tb1_Y2308"
        sqlstr += ",tb1.Y2309 as tb1_Y2309"
        sqlstr += ",tb1.Y2310 as tb1_Y2310"
        sqlstr += ",tb1.Y2311 as tb1_Y2311"
        sqlstr += ",tb1.Y2312 as tb1_Y2312"
        sqlstr += ",tb1.Y2316 as tb1_Y2316"
        sqlstr += ",tb1.Y2317 as tb1_Y2317"
        sqlstr += ",tb1.Y2407 as tb1_Y2407"
        sqlstr += ",tb1.Y2408 as tb1_Y2408"
        sqlstr += ",tb1.Y2409 as tb1_Y2409"
        sqlstr += ",tb1.Y2410 as tb1_Y2410"
        sqlstr += ",tb1.Y2411 as tb1_Y2411"
        sqlstr += ",tb1.Y2412 as tb1_Y2412"
        sqlstr += ",tb1.Y2416 as tb1_Y2416"
        sqlstr += ",tb1.Y2417 as tb1_Y2417"
        sqlstr += " from 様式Y22 as tb1"
        sqlstr += " inner join 様式Y11 as tb2 on tb1.年度 =  tb2.年度 and tb1.都道府県番号 =  tb2.都道府県番号 and tb1.保険者番号 =  tb2.保険者番号 and tb1.DIV =  tb2.DIV"
        sqlstr += " inner join 様式Y12 as tb3 on tb1.年度 =  tb3.年度 and tb1.都道府県番号 =  tb3.都道府県番号 and tb1.保険者番号 =  tb3.保険者番号 and tb1.DIV =  tb3.DIV"
        sqlstr += " inner join 様式Y21 as tb4 on tb1.年度 =  tb4.年度 and tb1.都道府県番号 =  tb4.都道府県番号 and tb1.保険者番号 =  tb4.保険者番号 and tb1.DIV =  tb4.DIV"
        sqlstr += "  where tb1.年度 =  '" & FiscalYear & "' "
        sqlstr += " and  tb1.都道府県番号 =  " + PrefectureNumber.ToString + ""
        sqlstr += " and  tb1.年度 = tb2.年度 "
        sqlstr += " and  tb1.都道府県番号 = tb2.都道府県番号 "
        sqlstr += " and  tb1.保険者番号 = tb2.保険者番号 "
        sqlstr += " and  tb1.年度 = tb3.年度 "
        sqlstr += " and  tb1.都道府県番号 = tb3.都道府県番号 "
        sqlstr += " and  tb1.保険者番号 = tb3.保険者番号 "
        sqlstr += " and  tb1.年度 = tb4.年度 "
        sqlstr += " and  tb1.都道府県番号 = tb4.都道府県番号 "
        sqlstr += " and  tb1.保険者番号 = tb4.保険者番号  "
        ' A gikbn1 of 0 limits the rows to the current InsurerNumber, and 1 takes every insurer
        ' whose 保険者マスタ SEL is 1. Any other value matches no rows, so nothing is updated but True
        ' is still returned.
        sqlstr += " and  (( " + gikbn1.ToString + " = 0   and  tb1.保険者番号 =  " + InsurerNumber.ToString + ")"
        sqlstr += "  or  ( " + gikbn1.ToString + "= 1  and  "
        sqlstr += " (select SEL from 保険者マスタ where  TCD = tb1.都道府県番号"
        sqlstr += "  and  HCD = tb1.保険者番号) "
        sqlstr += " = 1))  and  tb1.DIV = 2  and  tb1.DIV = tb2.DIV  and  tb1.DIV = tb3.DIV  and  tb1.DIV = tb4.DIV"
        Try
            reader = _database.ExecuteSql2(sqlstr)
            If reader.HasRows Then
                Do While reader.Read
                    ' Each value is converted implicitly to Decimal, so a NULL column throws here
                    ' and surfaces as the wrapped exception.
                    Dim tb1_Y2207 As Decimal = reader.Item("tb1_Y2207")
                    Dim tb1_Y2208 As Decimal = reader.Item("tb1_Y2208")
                    Dim tb1_Y2210 As Decimal = reader.Item("tb1_Y2210")
                    Dim tb1_Y2211 As Decimal = reader.Item("tb1_Y2211")
                    Dim tb1_Y2212 As Decimal = reader.Item("tb1_Y2212")
                    Dim tb1_Y2307 As Decimal = reader.Item("tb1_Y2307")
                    Dim tb1_Y2308 As Decimal = reader.Item("tb1_Y2308")
                    Dim tb1_Y2310 As Decimal = reader.Item("tb1_Y2310")
                    Dim tb1_Y2311 As Decimal = reader.Item("tb1_Y2311")
                    Dim tb1_Y2312 As Decimal = reader.Item("tb1_Y2312")
                    '追加
                    Dim Y2209 As Decimal = tb1_Y2207 - tb1_Y2208 - tb1_Y2210 - tb1_Y2211
                    Dim Y2216 As Decimal = tb1_Y2207 - tb1_Y2210
                    ' This is 0.9 plus 0.113 of Y2216, rounded with ROUND_DOWN to 0 places. For
                    ' example, Y2216 = 900 gives 810 + 101.7 = 911.7 before rounding.
                    Dim Y2217 As Decimal = _commonHelper.Round((Y2216 * 9 / 10) + (Y2216 * 113 / 1000), 0, enmRoundType.ROUND_DOWN)
                    Dim Y2309 As Decimal = tb1_Y2307 - tb1_Y2308 - tb1_Y2310 - tb1_Y2311
                    Dim Y2316 As Decimal = tb1_Y2307 - tb1_Y2310
                    ' Unlike Y2217, this is a plain sum of 08 and 12 with no rounding.
                    Dim Y2317 As Decimal = tb1_Y2308 + tb1_Y2312
                    '更新
                    sqlstr = "UPDATE 様式Y22 SET "
                    sqlstr += " Y2209 =  " & Y2209
                    sqlstr += ",Y2216 =  " & Y2216
                    sqlstr += ",Y2217 =  " & Y2217
                    sqlstr += ",Y2309 =  " & Y2309
                    sqlstr += ",Y2316 =  " & Y2316
                    sqlstr += ",Y2317 =  " & Y2317
                    ' Each Y24 column is the Y22 value plus its Y23 counterpart. The 09, 16 and 17
                    ' totals use the values just computed rather than the ones stored in the row.
                    sqlstr += ",Y2407 =  " & tb1_Y2207 + tb1_Y2307
                    sqlstr += ",Y2408 =  " & tb1_Y2208 + tb1_Y2308
                    sqlstr += ",Y2409 =  " & Y2209 + Y2309
                    sqlstr += ",Y2410 =  " & tb1_Y2210 + tb1_Y2310
                    sqlstr += ",Y2411 =  " & tb1_Y2211 + tb1_Y2311
                    sqlstr += ",Y2412 =  " & tb1_Y2212 + tb1_Y2312
                    sqlstr += ",Y2416 =  " & Y2216 + Y2316
                    sqlstr += ",Y2417 =  " & Y2217 + Y2317
                    ' The update is keyed on tb1's PKSEQ. If the joins return a tb1 row more than
                    ' once, it is rewritten each time with the same values.
                    sqlstr += " where PKSEQ = " & reader.Item("tb1_PKSEQ") & ";"
                    ' This runs while the reader is still open, so _database must allow a second
                    ' command alongside the open reader.
                    _database.ExecuteSql(sqlstr)
                Loop
            End If
            myHantei = True
        Catch ex As Exception
            ' The original exception is kept as the inner exception, and the method name is
            ' prefixed to the message.
            Throw New Exception("変Y222更 " & ex.Message, ex)
        Finally
            ' The reader is disposed on both success and failure.
            If reader IsNot Nothing Then reader.Dispose()
        End Try
        Return (myHantei)
    End Function
#End Region


End Class
