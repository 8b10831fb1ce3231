' Recomputes derived columns of 様式Y22 rows for the instance's fiscal year and prefecture. One
' select joins each Y22 row to its 様式Y11, Y12 and Y21 counterparts and reads the raw Y22xx and
' Y23xx inputs. The method then issues one UPDATE per row, writing the derived Y22xx and Y23xx
' values and the Y24xx totals. The reader stays open while those updates run through the same
' _database object. Any failure is rethrown with the method name prefixed, so a normal return is
' always True.
Imports System.Data.Odbc

Partial Public Class ClsKousinC



    ''' <summary>
    ''' [様式Y22の更新]
    ''' </summary>
    ''' <param name="gikbn1">サーバー区分(0:共有,1:保険者)</param>
    Public Function 変Y212更(ByVal gikbn1 As Integer) As Boolean

        ' Declared outside the Try so the Finally block can dispose it even when the query or an
        ' update throws.
        Dim myAdapter As OdbcDataReader = Nothing
        Dim W_SQL As String
        Dim ret As Boolean = False

        W_SQL = "select "
        W_SQL += " tb1.PKSEQ as tb1_PKSEQ"
        W_SQL += ",tb2.PKSEQ as tb2_PKSEQ"
        W_SQL += ",tb3.PKSEQ as tb3_PKSEQ"
        W_SQL += ",tb4.PKSEQ as tb4_PKSEQ"
        W_SQL += ",tb1.年度 as tb1_年度"
        W_SQL += ",tb1.都道府県番号 as tb1_都道府県番号"
        W_SQL += ",tb1.保険者番号 as tb1_保険者番号"
        W_SQL += ",tb1.Y2207 as tb1_Y2207"
        W_SQL += ",tb1.Y2208 as tb1_Y2208"
        W_SQL += ",tb1.Y2209 as tb1_Y2209"
        W_SQL += ",tb1.Y2218 as tb1_Y2218"
        W_SQL += ",tb1.Y2210 as tb1_Y2210"
        W_SQL += ",tb1.Y2211 as tb1_Y2211"
        W_SQL += ",tb1.Y2212 as tb1_Y2212"
        W_SQL += ",tb1.Y2216 as tb1_Y2216"
        W_SQL += ",tb1.Y2217 as tb1_Y2217"
        W_SQL += ",tb1.Y2307 as tb1_Y2307"
        W_SQL += ",tb1.Y2308 as tb1_Y2308"
        W_SQL += ",tb1.Y2309 as tb1_Y2309"
        W_SQL += ",tb1.Y2318 as tb1_Y2318"
        W_SQL += ",tb1.Y2310 as tb1_Y2310"
        W_SQL += ",tb1.Y2311 as tb1_Y2311"
        W_SQL += ",tb1.Y2312 as tb1_Y2312"
        W_SQL += ",tb1.Y2316 as tb1_Y2316"
        W_SQL += ",tb1.Y2317 as tb1_Y2317"
        W_SQL += ",tb1.Y2407 as tb1_Y2407"
        W_SQL += ",tb1.Y2408 as tb1_Y2408"
        W_SQL += ",tb1.Y2409 as tb1_Y2409"
        W_SQL += ",tb1.Y2418 as tb1_Y2418"
        W_SQL += ",tb1.Y2410 as tb1_Y2410"
        W_SQL += ",tb1.Y2411 as tb1_Y2411"
        W_SQL += ",tb1.Y2412 as tb1_Y2412"
        W_SQL += ",tb1.Y2416 as tb1_Y2416"
        W_SQL += ",tb1.Y2417 as tb1_Y2417"
        W_SQL += " from 様式Y22 as tb1"
        W_SQL += " inner join 様式Y11 as tb2 on tb1.年度 =  tb2.年度 and tb1.都道府県番号 =  tb2.都道府県番号 and tb1.保険者番号 =  tb2.保険者番号 and tb1.DIV =  tb2.DIV"
        W_SQL += " inner join 様式Y12 as tb3 on tb1.年度 =  tb3.年度 and tb1.都道府県番号 =  tb3.都道府県番号 and tb1.保険者番号 =  tb3.保険者番号 and tb1.DIV =  tb3.DIV"
        W_SQL += " inner join 様式Y21 as tb4 on tb1.年度 =  tb4.年度 and tb1.都道府県番号 =  tb4.都道府県番号 and tb1.保険者番号 =  tb4.保険者番号 and tb1.DIV =  tb4.DIV"
        ' The inner joins drop any Y22 row that lacks a matching Y11, Y12 or Y21 row with the same
        ' year, prefecture, insurer and DIV. gikbn1 is spliced in as a literal. A value of 0
        ' limits rows to InsurerNumber, and 1 limits them to insurers whose 保険者マスタ SEL is 1. Any
        ' other value matches nothing, so no row is updated, yet True is still returned. Only DIV
        ' 1 rows are touched.
        W_SQL += " " _
            & " where tb1.年度 =  '" & FiscalYear & "' " _
            & " and  tb1.都道府県番号 =  " & PrefectureNumber.ToString() & " " _
            & " and  tb1.年度 = tb2.年度 " _
            & " and  tb1.都道府県番号 = tb2.都道府県番号 " _
            & " and  tb1.保険者番号 = tb2.保険者番号 " _
            & " and  tb1.年度 = tb3.年度 " _
            & " and  tb1.都道府県番号 = tb3.都道府県番号 " _
            & " and  tb1.保険者番号 = tb3.保険者番号 " _
            & " and  tb1.年度 = tb4.年度 " _
            & " and  tb1.都道府県番号 = tb4.都道府県番号 " _
            & " and  tb1.保険者番号 = tb4.保険者番号 " _
            & " " _
            & " and  (( " & gikbn1.ToString() & " = 0  " _
            & " and  tb1.保険者番号 =  " & InsurerNumber.ToString() & ")" _
            & "  or  ( " & gikbn1.ToString() & "= 1 " _
            & " and   (select SEL from 保険者マスタ where  TCD = tb1.都道府県番号 " _
            & " and  HCD = tb1.保険者番号)  = 1)) " _
            & " and  tb1.DIV = 1 " _
            & " and  tb1.DIV = tb2.DIV " _
            & " and  tb1.DIV = tb3.DIV " _
            & " and  tb1.DIV = tb4.DIV"

        Try
            myAdapter = _database.ExecuteSql2(W_SQL)
            ' With no rows the loop is skipped and the method still succeeds.
            If myAdapter.HasRows = True Then

                Do While myAdapter.Read = True

                    Dim tb1_Y2207 As Decimal
                    Dim tb1_Y2208 As Decimal
                    Dim tb1_Y2218 As Decimal
                    Dim tb1_Y2210 As Decimal
                    Dim tb1_Y2211 As Decimal
                    Dim tb1_Y2212 As Decimal
                    Dim tb1_Y2307 As Decimal
                    Dim tb1_Y2308 As Decimal
                    Dim tb1_Y2318 As Decimal
                    Dim tb1_Y2310 As Decimal
                    Dim tb1_Y2311 As Decimal
                    Dim tb1_Y2312 As Decimal
                    ' Each field converts implicitly from Object to Decimal. A NULL column cannot
                    ' convert, so the exception goes to the Catch and stops processing of the
                    ' remaining rows.
                    tb1_Y2207 = myAdapter("tb1_Y2207")
                    tb1_Y2208 = myAdapter("tb1_Y2208")
                    tb1_Y2218 = myAdapter("tb1_Y2218")
                    tb1_Y2210 = myAdapter("tb1_Y2210")
                    tb1_Y2211 = myAdapter("tb1_Y2211")
                    tb1_Y2212 = myAdapter("tb1_Y2212")
                    tb1_Y2307 = myAdapter("tb1_Y2307")
                    tb1_Y2308 = myAdapter("tb1_Y2308")
                    tb1_Y2318 = myAdapter("tb1_Y2318")
                    tb1_Y2310 = myAdapter("tb1_Y2310")
                    tb1_Y2311 = myAdapter("tb1_Y2311")
                    tb1_Y2312 = myAdapter("tb1_Y2312")
                    Dim ｲ As Decimal
                    Dim ｳ As Decimal
                    Dim ｴ As Decimal
                    Dim ｲ2 As Decimal
                    Dim ｳ2 As Decimal
                    Dim ｴ2 As Decimal
                    ' ｲD合計D=A-B-Fｲ-Fｳ
                    ｲ = tb1_Y2207 - tb1_Y2208 - tb1_Y2210 - tb1_Y2211

                    ' Dｳ休業1日目D=(A-Fｲ)*0.7-H+(A-Fｲ)*0.113
                    ｳ = tb1_Y2207 - tb1_Y2210
                    ｴ = _commonHelper.Round(ｳ * 7 / 10 - tb1_Y2218 + ｳ * 113 / 1000, 0, enmRoundType.ROUND_DOWN)

                    ' Dｴ任意継続D=G-I-Fｲ2-Fｳ2
                    ｲ2 = tb1_Y2307 - tb1_Y2308 - tb1_Y2310 - tb1_Y2311
                    ｳ2 = tb1_Y2307 - tb1_Y2310
                    ｴ2 = tb1_Y2308 + tb1_Y2312

                    ' ｳ is Y2207 minus Y2210. ｴ applies the 0.7 and 0.113 factors to ｳ, subtracts
                    ' Y2218, and rounds to 0 digits with ROUND_DOWN. For example, Y2207 1000,
                    ' Y2210 100 and Y2218 50 give ｳ 900, and 630 − 50 + 101.7 = 681.7 before
                    ' rounding. ｴ2 is simply Y2308 plus Y2312, with no rounding.
                    W_SQL = "UPDATE 様式Y22 SET "
                    ' ｲ is Y2207 minus Y2208, Y2210 and Y2211; for example, 1000 − 200 − 100 − 50
                    ' = 650. ｲ2 follows the same pattern with the Y23xx columns.
                    W_SQL += " Y2209 =  " & ｲ
                    W_SQL += ",Y2216 =  " & ｳ
                    W_SQL += ",Y2217 =  " & ｴ
                    W_SQL += ",Y2309 =  " & ｲ2
                    W_SQL += ",Y2316 =  " & ｳ2
                    W_SQL += ",Y2317 =  " & ｴ2
                    ' Each Y24xx column is the sum of the matching Y22xx and Y23xx values. For 09,
                    ' 16 and 17 the sum uses the freshly computed figures rather than the stored
                    ' ones, so the totals agree with the values written in this same statement.
                    W_SQL += ",Y2407 =  " & tb1_Y2207 + tb1_Y2307
                    W_SQL += ",Y2408 =  " & tb1_Y2208 + tb1_Y2308
                    W_SQL += ",Y2409 =  " & ｲ + ｲ2
                    W_SQL += ",Y2418 =  " & tb1_Y2218 + tb1_Y2318
                    W_SQL += ",Y2410 =  " & tb1_Y2210 + tb1_Y2310
                    W_SQL += ",Y2411 =  " & tb1_Y2211 + tb1_Y2311
                    W_SQL += ",Y2412 =  " & tb1_Y2212 + tb1_Y2312
                    W_SQL += ",Y2416 =  " & ｳ + ｳ2
                    W_SQL += ",Y2417 =  " & ｴ + ｴ2

                    ' The update targets the Y22 row read in this iteration by its PKSEQ; the
                    ' joined tables' keys are not used here.
                    W_SQL += " where PKSEQ = " & myAdapter("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(W_SQL)

                Loop
            End If

            ret = True
        Catch ex As Exception
            ' Wrapping keeps the original as InnerException and prefixes the method name, so the
            ' caller can tell which update step failed.
            Throw New Exception("変Y212更 " & ex.Message, ex)
        Finally
            If myAdapter IsNot Nothing Then
                myAdapter.Dispose()
            End If
        End Try
        Return ret
    End Function


End Class
