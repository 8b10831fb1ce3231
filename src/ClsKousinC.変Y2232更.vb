' Recomputes the derived columns of 様式Y22 rows for the current FiscalYear and PrefectureNumber
' with DIV 7, then writes each row back. The select joins 様式Y11, 様式Y12 and 様式Y21 on year,
' prefecture, insurer and DIV, so a 様式Y22 row without all three partners is never touched. Each
' row read from the open reader is turned into its own UPDATE keyed by the 様式Y22 PKSEQ. The method
' relies on the class's FiscalYear, PrefectureNumber, InsurerNumber, _database and _commonHelper
' members.
Option Strict Off
Option Explicit On

Imports System.Data.Odbc

Partial Public Class ClsKousinC

    ''' <summary>
    ''' Returns True when every selected row was updated, including when no rows match. Any failure
    ''' is thrown rather than reported as False.
    ''' </summary>
    Public Function 変Y2232更(ByVal gikbn1 As Integer) As Boolean

        '引数：gikbn1 = 0  保険者番号で絞り込み
        '    ：gikbn1 = 1  保険者マスタのSEL = 1 で絞り込み

        Dim dRow As OdbcDataReader = Nothing
        Dim retwk As Boolean = False
        Dim swk As String

        swk = "select "
        swk = swk & " tb1.PKSEQ as tb1_PKSEQ"
        swk = swk & ",tb2.PKSEQ as tb2_PKSEQ"
        swk = swk & ",tb3.PKSEQ as tb3_PKSEQ"
        swk = swk & ",tb4.PKSEQ as tb4_PKSEQ"
        swk = swk & ",tb1.年度 as tb1_年度"
        swk = swk & ",tb1.都道府県番号 as tb1_都道府県番号"
        swk = swk & ",tb1.保険者番号 as tb1_保険者番号"
        swk = swk & ",tb1.Y2207 as tb1_Y2207"
        swk = swk & ",tb1.Y2208 as tb1_Y2208"
        swk = swk & ",tb1.Y2209 as tb1_Y2209"
        swk = swk & ",tb1.Y2210 as tb1_Y2210"
        swk = swk & ",tb1.Y2211 as tb1_Y2211"
        swk = swk & ",tb1.Y2212 as tb1_Y2212"
        swk = swk & ",tb1.Y2216 as tb1_Y2216"
        swk = swk & ",tb1.Y2217 as tb1_Y2217"
        swk = swk & ",tb1.Y2307 as tb1_Y2307"
        swk = swk & ",tb1.Y2308 as tb1_Y2308"
        swk = swk & ",tb1.Y2309 as tb1_Y2309"
        swk = swk & ",tb1.Y2310 as tb1_Y2310"
        swk = swk & ",tb1.Y2311 as tb1_Y2311"
        swk = swk & ",tb1.Y2312 as tb1_Y2312"
        swk = swk & ",tb1.Y2316 as tb1_Y2316"
        swk = swk & ",tb1.Y2317 as tb1_Y2317"
        swk = swk & ",tb1.Y2407 as tb1_Y2407"
        swk = swk & ",tb1.Y2408 as tb1_Y2408"
        swk = swk & ",tb1.Y2409 as tb1_Y2409"
        swk = swk & ",tb1.Y2410 as tb1_Y2410"
        swk = swk & ",tb1.Y2411 as tb1_Y2411"
        swk = swk & ",tb1.Y2412 as tb1_Y2412"
        swk = swk & ",tb1.Y2416 as tb1_Y2416"
        swk = swk & ",tb1.Y2417 as tb1_Y2417"
        swk = swk & " from 様式Y22 as tb1"
        swk = swk & " inner join 様式Y11 as tb2 on tb1.年度 =  tb2.年度 and tb1.都道府県番号 =  tb2.都道府県番号 and tb1.保険者番号 =  tb2.保険者番号 and tb1.DIV =  tb2.DIV"
        swk = swk & " inner join 様式Y12 as tb3 on tb1.年度 =  tb3.年度 and tb1.都道府県番号 =  tb3.都道府県番号 and tb1.保険者番号 =  tb3.保険者番号 and tb1.DIV =  tb3.DIV"
        swk = swk & " inner join 様式Y21 as tb4 on tb1.年度 =  tb4.年度 and tb1.都道府県番号 =  tb4.都道府県番号 and tb1.保険者番号 =  tb4.保険者番号 and tb1.DIV =  tb4.DIV"
        ' FiscalYear is compared as a quoted string, while PrefectureNumber and InsurerNumber are
        ' inserted as bare numbers.
        swk = swk & "  where tb1.年度 =  '" & FiscalYear & "' "
        swk = swk & " and  tb1.都道府県番号 =  " & PrefectureNumber.ToString()
        ' These conditions repeat the join keys already given in the ON clauses, so they do not
        ' narrow the result further.
        swk = swk & " and  tb1.年度 = tb2.年度 "
        swk = swk & " and  tb1.都道府県番号 = tb2.都道府県番号 "
        swk = swk & " and  tb1.保険者番号 = tb2.保険者番号 "
        swk = swk & " and  tb1.年度 = tb3.年度 "
        swk = swk & " and  tb1.都道府県番号 = tb3.都道府県番号 "
        swk = swk & " and  tb1.保険者番号 = tb3.保険者番号 "
        swk = swk & " and  tb1.年度 = tb4.年度 "
        swk = swk & " and  tb1.都道府県番号 = tb4.都道府県番号 "
        swk = swk & " and  tb1.保険者番号 = tb4.保険者番号  "
        ' gikbn1 is written into the SQL as a literal, so the database picks the branch. With 1,
        ' the text reads "1 = 0 and …" or "1= 1 and (select SEL …) = 1", so the insurer master
        ' decides. An insurer with no master row yields NULL and is excluded. Any value other than
        ' 0 or 1 makes both branches false, so no rows are selected.
        swk = swk & " and  (( " & gikbn1.ToString() & " = 0   and  tb1.保険者番号 =  " & InsurerNumber.ToString() & ")  or  ( " & gikbn1.ToString() & "= 1  and   (select SEL from 保険者マスタ where  TCD = tb1.都道府県番号  and  HCD = tb1.保険者番号)  = 1)) "
        swk = swk & " and  tb1.DIV = 7 "
        swk = swk & " and  tb1.DIV = tb2.DIV "
        swk = swk & " and  tb1.DIV = tb3.DIV "
        swk = swk & " and  tb1.DIV = tb4.DIV"

        Try

            'SELECT
            dRow = _database.ExecuteSql2(swk)

            ' With zero rows the loop is skipped and the method still returns True.
            If dRow.HasRows = True Then

                Do While dRow.Read

                    'UPDATE
                    Dim wk_Y2207 As Decimal
                    Dim wk_Y2208 As Decimal
                    Dim wk_Y2210 As Decimal
                    Dim wk_Y2211 As Decimal
                    Dim wk_Y2212 As Decimal
                    Dim wk_Y2307 As Decimal
                    Dim wk_Y2308 As Decimal
                    Dim wk_Y2310 As Decimal
                    Dim wk_Y2311 As Decimal
                    Dim wk_Y2312 As Decimal
                    Dim wk_Y2209 As Decimal
                    Dim wk_Y2216 As Decimal
                    Dim wk_Y2217 As Decimal
                    Dim wk_Y2309 As Decimal
                    Dim wk_Y2316 As Decimal
                    Dim wk_Y2317 As Decimal

                    ' CDec on a NULL column throws. The catch then stops the loop, and rows
                    ' updated earlier stay updated.
                    wk_Y2207 = CDec(dRow("tb1_Y2207"))
                    wk_Y2208 = CDec(dRow("tb1_Y2208"))
                    wk_Y2210 = CDec(dRow("tb1_Y2210"))
                    wk_Y2211 = CDec(dRow("tb1_Y2211"))
                    wk_Y2212 = CDec(dRow("tb1_Y2212"))
                    wk_Y2307 = CDec(dRow("tb1_Y2307"))
                    wk_Y2308 = CDec(dRow("tb1_Y2308"))
                    wk_Y2310 = CDec(dRow("tb1_Y2310"))
                    wk_Y2311 = CDec(dRow("tb1_Y2311"))
                    wk_Y2312 = CDec(dRow("tb1_Y2312"))

                    ' Y2209 and Y2309 subtract items 08, 10 and 11 from item 07 in the same way.
                    wk_Y2209 = wk_Y2207 - wk_Y2208 - wk_Y2210 - wk_Y2211
                    wk_Y2216 = wk_Y2207 - wk_Y2210
                    ' Y2217 is 0.913 of Y2216, rounded down to a whole number. For example, Y2207
                    ' = 1000 and Y2210 = 100 give Y2216 = 900, then 720 + 101.7 = 821.7, which
                    ' becomes 821.
                    wk_Y2217 = _commonHelper.Round(wk_Y2216 * 8 / 10 + wk_Y2216 * 113 / 1000, 0, enmRoundType.ROUND_DOWN)
                    wk_Y2309 = wk_Y2307 - wk_Y2308 - wk_Y2310 - wk_Y2311
                    wk_Y2316 = wk_Y2307 - wk_Y2310
                    ' Unlike Y2217, Y2317 is a plain sum of Y2308 and Y2312, with no rate applied.
                    wk_Y2317 = wk_Y2308 + wk_Y2312

                    swk = "UPDATE 様式Y22 SET "
                    swk = swk & " Y2209 =  " & wk_Y2209
                    swk = swk & ",Y2216 =  " & wk_Y2216
                    swk = swk & ",Y2217 =  " & wk_Y2217
                    swk = swk & ",Y2309 =  " & wk_Y2309
                    swk = swk & ",Y2316 =  " & wk_Y2316
                    swk = swk & ",Y2317 =  " & wk_Y2317
                    ' Each Y24xx total adds the matching Y22xx and Y23xx values. For 09, 16 and 17
                    ' it uses the values just computed, not the stored ones.
                    swk = swk & ",Y2407 =  " & (wk_Y2207 + wk_Y2307)
                    swk = swk & ",Y2408 =  " & (wk_Y2208 + wk_Y2308)
                    swk = swk & ",Y2409 =  " & (wk_Y2209 + wk_Y2309)
                    swk = swk & ",Y2410 =  " & (wk_Y2210 + wk_Y2310)
                    swk = swk & ",Y2411 =  " & (wk_Y2211 + wk_Y2311)
                    swk = swk & ",Y2412 =  " & (wk_Y2212 + wk_Y2312)
                    swk = swk & ",Y2416 =  " & (wk_Y2216 + wk_Y2316)
                    swk = swk & ",Y2417 =  " & (wk_Y2217 + wk_Y2317)
                    ' Only the 様式Y22 row (tb1) is updated. The joined tables are read for
                    ' filtering only.
                    swk += " where PKSEQ = " & dRow("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(swk)

                Loop
            End If

            retwk = True

        Catch ex As Exception
            ' The original exception is wrapped with the method name prefixed, and it is kept as
            ' the inner exception.
            Throw New Exception("変Y2232更 " & ex.Message, ex)
        Finally
            ' The reader is disposed on success and on failure, after all updates have run.
            If dRow IsNot Nothing Then
                dRow.Dispose()
            End If
        End Try

        Return retwk

    End Function

End Class
