' Recomputes the derived columns of 連動基礎表1 and provides small calculators that return a value
' without writing anything. 連01更 selects rows for FiscalYear and PrefectureNumber, either for
' InsurerNumber alone or for every insurer flagged SEL = 1 in 保険者マスタ. For each row it derives the
' C columns, the twelve-group sums and their monthly averages, looks up 省令8条 text, and writes the
' row back by PKSEQ. The remaining functions take plain Decimal inputs: one picks between two rate
' lookups in 様式X4TBL02, and the Remark1 and Remark3 families map a code or compute a truncated
' amount chosen by a case code. Everything relies on class state set elsewhere: FiscalYear,
' PrefectureNumber, InsurerNumber, _database and _commonHelper.
Option Strict Off
Imports System.Data.Odbc
Partial Public Class ClsKousinC

    ''' <summary>
    ''' gikbn1 = 0 limits the run to one insurer, and gikbn1 = 1 covers all insurers selected in
    ''' 保険者マスタ. Any other value matches no rows, so nothing is updated and True is still returned.
    ''' The function either returns True or throws a wrapped exception.
    ''' </summary>
    Public Function 連01更(ByVal gikbn1 As Integer) As Boolean
        ' Starts as Nothing so the Finally block disposes the reader only if ExecuteSql2 actually
        ' produced one.
        Dim rs As OdbcDataReader = Nothing
        連01更 = False
        ' The column list covers every group column plus PKSEQ and the keys; the loop reads the
        ' source columns by these tb1_ aliases.
        Dim SQLSTR As String = "select "
        SQLSTR = SQLSTR & " tb1.PKSEQ as tb1_PKSEQ"
        SQLSTR = SQLSTR & ",tb1.年度 as tb1_年度"
        SQLSTR = SQLSTR & ",tb1.都道府県番号 as tb1_都道府県番号"
        SQLSTR = SQLSTR & ",tb1.保険者番号 as tb1_保険者番号"
        SQLSTR = SQLSTR & ",tb1.R011 as tb1_R011"
        SQLSTR = SQLSTR & ",tb1.R012 as tb1_R012"
        SQLSTR = SQLSTR & ",tb1.R014 as tb1_R014"
        SQLSTR = SQLSTR & ",tb1.R014B as tb1_R014B"
        SQLSTR = SQLSTR & ",tb1.R014C as tb1_R014C"
        SQLSTR = SQLSTR & ",tb1.R014A as tb1_R014A"
        SQLSTR = SQLSTR & ",tb1.R021 as tb1_R021"
        SQLSTR = SQLSTR & ",tb1.R022 as tb1_R022"
        SQLSTR = SQLSTR & ",tb1.R024 as tb1_R024"
        SQLSTR = SQLSTR & ",tb1.R024B as tb1_R024B"
        SQLSTR = SQLSTR & ",tb1.R024C as tb1_R024C"
        SQLSTR = SQLSTR & ",tb1.R024A as tb1_R024A"
        SQLSTR = SQLSTR & ",tb1.R031 as tb1_R031"
        SQLSTR = SQLSTR & ",tb1.R032 as tb1_R032"
        SQLSTR = SQLSTR & ",tb1.R034 as tb1_R034"
        SQLSTR = SQLSTR & ",tb1.R034B as tb1_R034B"
        SQLSTR = SQLSTR & ",tb1.R034C as tb1_R034C"
        SQLSTR = SQLSTR & ",tb1.R034A as tb1_R034A"
        SQLSTR = SQLSTR & ",tb1.R041 as tb1_R041"
        SQLSTR = SQLSTR & ",tb1.R042 as tb1_R042"
        SQLSTR = SQLSTR & ",tb1.R044 as tb1_R044"
        SQLSTR = SQLSTR & ",tb1.R044B as tb1_R044B"
        SQLSTR = SQLSTR & ",tb1.R044C as tb1_R044C"
        SQLSTR = SQLSTR & ",tb1.R044A as tb1_R044A"
        SQLSTR = SQLSTR & ",tb1.R051 as tb1_R051"
        SQLSTR = SQLSTR & ",tb1.R052 as tb1_R052"
        SQLSTR = SQLSTR & ",tb1.R054 as tb1_R054"
        SQLSTR = SQLSTR & ",tb1.R054B as tb1_R054B"
        SQLSTR = SQLSTR & ",tb1.R054C as tb1_R054C"
        SQLSTR = SQLSTR & ",tb1.R054A as tb1_R054A"
        SQLSTR = SQLSTR & ",tb1.R061 as tb1_R061"
        SQLSTR = SQLSTR & ",tb1.R062 as tb1_R062"
        SQLSTR = SQLSTR & ",tb1.R064 as tb1_R064"
        SQLSTR = SQLSTR & ",tb1.R064B as tb1_R064B"
        SQLSTR = SQLSTR & ",tb1.R064C as tb1_R064C"
        SQLSTR = SQLSTR & ",tb1.R064A as tb1_R064A"
        SQLSTR = SQLSTR & ",tb1.R071 as tb1_R071"
        SQLSTR = SQLSTR & ",tb1.R072 as tb1_R072"
        SQLSTR = SQLSTR & ",tb1.R074 as tb1_R074"
        SQLSTR = SQLSTR & ",tb1.R074B as tb1_R074B"
        SQLSTR = SQLSTR & ",tb1.R074C as tb1_R074C"
        SQLSTR = SQLSTR & ",tb1.R074A as tb1_R074A"
        SQLSTR = SQLSTR & ",tb1.R081 as tb1_R081"
        SQLSTR = SQLSTR & ",tb1.R082 as tb1_R082"
        SQLSTR = SQLSTR & ",tb1.R084 as tb1_R084"
        SQLSTR = SQLSTR & ",tb1.R084B as tb1_R084B"
        SQLSTR = SQLSTR & ",tb1.R084C as tb1_R084C"
        SQLSTR = SQLSTR & ",tb1.R084A as tb1_R084A"
        SQLSTR = SQLSTR & ",tb1.R091 as tb1_R091"
        SQLSTR = SQLSTR & ",tb1.R092 as tb1_R092"
        SQLSTR = SQLSTR & ",tb1.R094 as tb1_R094"
        SQLSTR = SQLSTR & ",tb1.R094B as tb1_R094B"
        SQLSTR = SQLSTR & ",tb1.R094C as tb1_R094C"
        SQLSTR = SQLSTR & ",tb1.R094A as tb1_R094A"
        SQLSTR = SQLSTR & ",tb1.R101 as tb1_R101"
        SQLSTR = SQLSTR & ",tb1.R102 as tb1_R102"
        SQLSTR = SQLSTR & ",tb1.R104 as tb1_R104"
        SQLSTR = SQLSTR & ",tb1.R104B as tb1_R104B"
        SQLSTR = SQLSTR & ",tb1.R104C as tb1_R104C"
        SQLSTR = SQLSTR & ",tb1.R104A as tb1_R104A"
        SQLSTR = SQLSTR & ",tb1.R111 as tb1_R111"
        SQLSTR = SQLSTR & ",tb1.R112 as tb1_R112"
        SQLSTR = SQLSTR & ",tb1.R114 as tb1_R114"
        SQLSTR = SQLSTR & ",tb1.R114B as tb1_R114B"
        SQLSTR = SQLSTR & ",tb1.R114C as tb1_R114C"
        SQLSTR = SQLSTR & ",tb1.R114A as tb1_R114A"
        SQLSTR = SQLSTR & ",tb1.R121 as tb1_R121"
        SQLSTR = SQLSTR & ",tb1.R122 as tb1_R122"
        SQLSTR = SQLSTR & ",tb1.R124 as tb1_R124"
        SQLSTR = SQLSTR & ",tb1.R124B as tb1_R124B"
        SQLSTR = SQLSTR & ",tb1.R124C as tb1_R124C"
        SQLSTR = SQLSTR & ",tb1.R124A as tb1_R124A"
        SQLSTR = SQLSTR & ",tb1.R131 as tb1_R131"
        SQLSTR = SQLSTR & ",tb1.R132 as tb1_R132"
        SQLSTR = SQLSTR & ",tb1.R134 as tb1_R134"
        SQLSTR = SQLSTR & ",tb1.R134B as tb1_R134B"
        SQLSTR = SQLSTR & ",tb1.R134C as tb1_R134C"
        SQLSTR = SQLSTR & ",tb1.R134A as tb1_R134A"
        SQLSTR = SQLSTR & ",tb1.R141 as tb1_R141"
        SQLSTR = SQLSTR & ",tb1.R142 as tb1_R142"
        SQLSTR = SQLSTR & ",tb1.R144 as tb1_R144"
        SQLSTR = SQLSTR & ",tb1.R144B as tb1_R144B"
        SQLSTR = SQLSTR & ",tb1.R144C as tb1_R144C"
        SQLSTR = SQLSTR & ",tb1.R144A as tb1_R144A"
        SQLSTR = SQLSTR & ",tb1.省令8条 as tb1_省令8条"
        SQLSTR = SQLSTR & " from 連動基礎表1 as tb1"


        ' gikbn1 is embedded as a literal, so the database itself evaluates "0 = 0" or "1 = 1" to
        ' choose which OR branch applies. The SEL subquery is compared as a scalar, so 保険者マスタ must
        ' hold at most one row per TCD/HCD pair.
        SQLSTR = SQLSTR & "  where tb1.年度 =  '" & FiscalYear & "' " _
                         & " and  tb1.都道府県番号 =  " & PrefectureNumber.ToString() & " " _
                         & " and  (( " & gikbn1.ToString & " = 0 " _
                         & " and  tb1.保険者番号 =  " & InsurerNumber.ToString() & ")" _
                         & " or  ( " & gikbn1.ToString() & "= 1 " _
                         & " and   (select SEL from 保険者マスタ where " _
                         & " TCD = tb1.都道府県番号 " _
                         & " and  HCD = tb1.保険者番号)  = 1)) "
        ' Rebuilt from scratch for each row, starting at the UPDATE keyword.
        Dim SQLSTR1 As String
        Try
            ' The reader stays open while each row's UPDATE runs through _database.ExecuteSql
            ' inside the loop.
            rs = _database.ExecuteSql2(SQLSTR)
            ' An empty result skips the loop entirely and still counts as success.
            If rs.HasRows = True Then
                ' Processes one row per pass and stops when Read returns False.
                Do Until rs.Read() <> True
                    ' With Option Strict Off each field converts implicitly. A DBNull in any
                    ' column read here throws InvalidCastException, which the Catch wraps.
                    Dim w連01_年度 As Date = rs("tb1_年度")
                    Dim w連01_都道府県番号 As Decimal = rs("tb1_都道府県番号")
                    Dim w連01_保険者番号 As Decimal = rs("tb1_保険者番号")
                    ' The twelve groups R01x..R12x share one layout: suffix 1 is A, 2 is B, 4 is
                    ' the total (合計), 4B is 指定 and 4A is the A total. Only these source columns
                    ' are read.
                    Dim w連01_R011 As Decimal = rs("tb1_R011") '２Ａ
                    Dim w連01_R012 As Decimal = rs("tb1_R012") '２Ｂ
                    Dim w連01_R014 As Decimal = rs("tb1_R014") '３合計
                    Dim w連01_R014B As Decimal = rs("tb1_R014B") '３指定
                    Dim w連01_R014A As Decimal = rs("tb1_R014A") '３Ａ
                    Dim w連01_R021 As Decimal = rs("tb1_R021") '４Ａ
                    Dim w連01_R022 As Decimal = rs("tb1_R022") '４Ｂ
                    Dim w連01_R024 As Decimal = rs("tb1_R024") '５合計
                    Dim w連01_R024B As Decimal = rs("tb1_R024B") '５指定
                    Dim w連01_R024A As Decimal = rs("tb1_R024A") '５Ａ
                    Dim w連01_R031 As Decimal = rs("tb1_R031") '６Ａ
                    Dim w連01_R032 As Decimal = rs("tb1_R032") '６Ｂ
                    Dim w連01_R034 As Decimal = rs("tb1_R034") '７合計
                    Dim w連01_R034B As Decimal = rs("tb1_R034B") '７指定
                    Dim w連01_R034A As Decimal = rs("tb1_R034A") '７Ａ
                    Dim w連01_R041 As Decimal = rs("tb1_R041") '８Ａ
                    Dim w連01_R042 As Decimal = rs("tb1_R042") '８Ｂ
                    Dim w連01_R044 As Decimal = rs("tb1_R044") '９合計
                    Dim w連01_R044B As Decimal = rs("tb1_R044B") '９指定
                    Dim w連01_R044A As Decimal = rs("tb1_R044A") '９Ａ
                    Dim w連01_R051 As Decimal = rs("tb1_R051") '１０Ａ
                    Dim w連01_R052 As Decimal = rs("tb1_R052") '１０Ｂ
                    Dim w連01_R054 As Decimal = rs("tb1_R054") '１１合計
                    Dim w連01_R054B As Decimal = rs("tb1_R054B") '１１指定
                    Dim w連01_R054A As Decimal = rs("tb1_R054A") '１１Ａ
                    Dim w連01_R061 As Decimal = rs("tb1_R061") '１２Ａ
                    Dim w連01_R062 As Decimal = rs("tb1_R062") '１２Ｂ
                    Dim w連01_R064 As Decimal = rs("tb1_R064") '１３合計
                    Dim w連01_R064B As Decimal = rs("tb1_R064B") '１３指定
                    Dim w連01_R064A As Decimal = rs("tb1_R064A") '１３Ａ
                    Dim w連01_R071 As Decimal = rs("tb1_R071") '１４Ａ
                    Dim w連01_R072 As Decimal = rs("tb1_R072") '１４Ｂ
                    Dim w連01_R074 As Decimal = rs("tb1_R074") '１５合計
                    Dim w連01_R074B As Decimal = rs("tb1_R074B") '１５指定
                    Dim w連01_R074A As Decimal = rs("tb1_R074A") '１５Ａ
                    Dim w連01_R081 As Decimal = rs("tb1_R081") '１６Ａ
                    Dim w連01_R082 As Decimal = rs("tb1_R082") '１６Ｂ
                    Dim w連01_R084 As Decimal = rs("tb1_R084") '１７合計
                    Dim w連01_R084B As Decimal = rs("tb1_R084B") '１７指定
                    Dim w連01_R084A As Decimal = rs("tb1_R084A") '１７Ａ
                    Dim w連01_R091 As Decimal = rs("tb1_R091") '１８Ａ
                    Dim w連01_R092 As Decimal = rs("tb1_R092") '１８Ｂ
                    Dim w連01_R094 As Decimal = rs("tb1_R094") '１９合計
                    Dim w連01_R094B As Decimal = rs("tb1_R094B") '１９指定
                    Dim w連01_R094A As Decimal = rs("tb1_R094A") '１９Ａ
                    Dim w連01_R101 As Decimal = rs("tb1_R101") '２０Ａ
                    Dim w連01_R102 As Decimal = rs("tb1_R102") '２０Ｂ
                    Dim w連01_R104 As Decimal = rs("tb1_R104") '２１合計
                    Dim w連01_R104B As Decimal = rs("tb1_R104B") '２１指定
                    Dim w連01_R104A As Decimal = rs("tb1_R104A") '２１Ａ
                    Dim w連01_R111 As Decimal = rs("tb1_R111") '２２Ａ
                    Dim w連01_R112 As Decimal = rs("tb1_R112") '２２Ｂ
                    Dim w連01_R114 As Decimal = rs("tb1_R114") '２３合計
                    Dim w連01_R114B As Decimal = rs("tb1_R114B") '２３指定
                    Dim w連01_R114A As Decimal = rs("tb1_R114A") '２３Ａ
                    Dim w連01_R121 As Decimal = rs("tb1_R121") '２４Ａ
                    Dim w連01_R122 As Decimal = rs("tb1_R122") '２４Ｂ
                    Dim w連01_R124 As Decimal = rs("tb1_R124") '２５合計
                    Dim w連01_R124B As Decimal = rs("tb1_R124B") '２５指定
                    Dim w連01_R124A As Decimal = rs("tb1_R124A") '２５Ａ
                    '３Ｃの算出
                    Dim w連01_R014C As Decimal = w連01_R014 - w連01_R014B '３合計-指定
                    '５Ｃの算出
                    Dim w連01_R024C As Decimal = w連01_R024 - w連01_R024B '５合計-指定
                    '７Ｃの算出
                    Dim w連01_R034C As Decimal = w連01_R034 - w連01_R034B '７合計-指定
                    '９Ｃの算出
                    Dim w連01_R044C As Decimal = w連01_R044 - w連01_R044B '９合計-指定
                    '１１Ｃの算出
                    Dim w連01_R054C As Decimal = w連01_R054 - w連01_R054B '１１合計-指定
                    '１３Ｃの算出
                    Dim w連01_R064C As Decimal = w連01_R064 - w連01_R064B '１３合計-指定
                    '１５Ｃの算出
                    Dim w連01_R074C As Decimal = w連01_R074 - w連01_R074B '１５合計-指定
                    '１７Ｃの算出
                    Dim w連01_R084C As Decimal = w連01_R084 - w連01_R084B '１７合計-指定
                    '１９Ｃの算出
                    Dim w連01_R094C As Decimal = w連01_R094 - w連01_R094B '１９合計-指定
                    '２１Ｃの算出
                    Dim w連01_R104C As Decimal = w連01_R104 - w連01_R104B '２１合計-指定
                    '２３Ｃの算出
                    Dim w連01_R114C As Decimal = w連01_R114 - w連01_R114B '２３合計-指定
                    '２５Ｃの算出
                    Dim w連01_R124C As Decimal = w連01_R124 - w連01_R124B '２５合計-指定

                    '２６Ａの算出
                    Dim w連01_R131 As Decimal = w連01_R011 + w連01_R021 + w連01_R031 +
                             w連01_R041 + w連01_R051 + w連01_R061 + w連01_R071 +
                             w連01_R081 + w連01_R091 + w連01_R101 + w連01_R111 + w連01_R121

                    '２６Ｂの算出
                    Dim w連01_R132 As Decimal = w連01_R012 + w連01_R022 + w連01_R032 +
                                w連01_R042 + w連01_R052 + w連01_R062 + w連01_R072 +
                                w連01_R082 + w連01_R092 + w連01_R102 + w連01_R112 + w連01_R122

                    '２６合計の算出
                    Dim w連01_R134 As Decimal = w連01_R014 + w連01_R024 + w連01_R034 +
                                w連01_R044 + w連01_R054 + w連01_R064 + w連01_R074 +
                                w連01_R084 + w連01_R094 + w連01_R104 + w連01_R114 + w連01_R124

                    '２６指定の算出
                    Dim w連01_R134B As Decimal = w連01_R014B + w連01_R024B + w連01_R034B +
                                w連01_R044B + w連01_R054B + w連01_R064B + w連01_R074B +
                                w連01_R084B + w連01_R094B + w連01_R104B + w連01_R114B + w連01_R124B

                    '２６Ｃの算出
                    Dim w連01_R134C As Decimal = w連01_R014C + w連01_R024C + w連01_R034C +
                                w連01_R044C + w連01_R054C + w連01_R064C + w連01_R074C +
                                w連01_R084C + w連01_R094C + w連01_R104C + w連01_R114C + w連01_R124C

                    '２６Ａの算出
                    Dim w連01_R134A As Decimal = w連01_R014A + w連01_R024A + w連01_R034A +
                                w連01_R044A + w連01_R054A + w連01_R064A + w連01_R074A +
                                w連01_R084A + w連01_R094A + w連01_R104A + w連01_R114A + w連01_R124A

                    '月平均２６Ａの算出
                    Dim w連01_R141 As Decimal = w連01_R131 / 12
                    '月平均２６Ｂの算出
                    Dim w連01_R142 As Decimal = w連01_R132 / 12
                    '月平均２６合計の算出
                    Dim w連01_R144 As Decimal = w連01_R134 / 12
                    '月平均２６指定の算出
                    Dim w連01_R144B As Decimal = w連01_R134B / 12
                    '月平均２６Ｃの算出
                    Dim w連01_R144C As Decimal = w連01_R134C / 12
                    '月平均２６Ａの算出
                    Dim w連01_R144A As Decimal = w連01_R134A / 12

                    ' Only derived columns are written, and each derives solely from source
                    ' columns, so rerunning over the same data rewrites identical values.
                    SQLSTR1 = "UPDATE 連動基礎表1 SET "

                    ' Each C column is total minus 指定. For example, R014 = 500 and R014B = 120
                    ' give R014C = 380. When 指定 exceeds the total, the result is negative and is
                    ' written with its minus sign.
                    SQLSTR1 += " R014C =  " & w連01_R014C

                    SQLSTR1 += ",R024C =  " & w連01_R024C

                    SQLSTR1 += ",R034C =  " & w連01_R034C

                    SQLSTR1 += ",R044C =  " & w連01_R044C

                    SQLSTR1 += ",R054C =  " & w連01_R054C

                    SQLSTR1 += ",R064C =  " & w連01_R064C

                    SQLSTR1 += ",R074C =  " & w連01_R074C

                    SQLSTR1 += ",R084C =  " & w連01_R084C

                    SQLSTR1 += ",R094C =  " & w連01_R094C

                    SQLSTR1 += ",R104C =  " & w連01_R104C

                    SQLSTR1 += ",R114C =  " & w連01_R114C

                    SQLSTR1 += ",R124C =  " & w連01_R124C

                    ' R131, R132, R134, R134B and R134A are plain sums of the matching column over
                    ' the twelve groups. R134C sums the twelve C values, so it equals R134 −
                    ' R134B.
                    SQLSTR1 += ",R131 =  " & w連01_R131

                    SQLSTR1 += ",R132 =  " & w連01_R132

                    SQLSTR1 += ",R134 =  " & w連01_R134

                    SQLSTR1 += ",R134B =  " & w連01_R134B

                    SQLSTR1 += ",R134C =  " & w連01_R134C

                    SQLSTR1 += ",R134A =  " & w連01_R134A

                    ' The R14x values are the annual sums divided by 12 as Decimal, then rounded
                    ' to 0 places with ROUND_OFF. For example, R131 = 1000 gives 83.33… and is
                    ' stored as a whole number. The R13x sums themselves are stored unrounded.
                    SQLSTR1 += ",R141 =  " & _commonHelper.Round(w連01_R141, 0, enmRoundType.ROUND_OFF)

                    SQLSTR1 += ",R142 =  " & _commonHelper.Round(w連01_R142, 0, enmRoundType.ROUND_OFF)

                    SQLSTR1 += ",R144 =  " & _commonHelper.Round(w連01_R144, 0, enmRoundType.ROUND_OFF)

                    SQLSTR1 += ",R144B =  " & _commonHelper.Round(w連01_R144B, 0, enmRoundType.ROUND_OFF)

                    SQLSTR1 += ",R144C =  " & _commonHelper.Round(w連01_R144C, 0, enmRoundType.ROUND_OFF)

                    SQLSTR1 += ",R144A =  " & _commonHelper.Round(w連01_R144A, 0, enmRoundType.ROUND_OFF)

                    ' Refer fetches 変更 from 算定省令 for the row's own year, prefecture and insurer.
                    ' The Date 年度 is turned into text by string concatenation to build the NENDO
                    ' condition.
                    Dim w省令8条 As String = Refer("算定省令", "変更", "NENDO = '" & w連01_年度 & "' And TCD = " & w連01_都道府県番号 & " And HCD = " & w連01_保険者番号, "")
                    ' Single quotes in the looked-up text are doubled so that the value stays a
                    ' valid SQL string literal.
                    SQLSTR1 += ",省令8条 =  '" & Replace(w省令8条, "'", "''") & "'"

                    ' PKSEQ from the current reader row picks exactly the row whose values were
                    ' just derived.
                    SQLSTR1 += " where PKSEQ = " & rs("tb1_PKSEQ") & ";"
                    ' Each row is committed by its own statement with no enclosing transaction
                    ' here. A failure part-way leaves the earlier rows already updated.
                    _database.ExecuteSql(SQLSTR1)
                Loop
            End If
            連01更 = True
            ' Reached only after every selected row has been written.
            Exit Function
        Catch ex As Exception
            ' Prefixes the method name and keeps the original exception as the inner exception for
            ' diagnosis.
            Throw New Exception("連01更 " & ex.Message, ex)
        Finally
            ' Runs on both success and failure, so the reader is released even when an UPDATE
            ' throws.
            If rs IsNot Nothing Then
                rs.Dispose()
            End If
        End Try
        ' Not reached, because the Try block exits or throws first.
        Exit Function
    End Function

    ''' <summary>
    ''' Returns a rate from column TBL01 of 様式X4TBL02 for FiscalYear. A row matches when gX1_044
    ''' lies within 保険者KEY1..KEY2 and the ratio lies within 割合KEY1..KEY2.
    ''' </summary>
    Public Function 変02更_減額率計算(ByVal gA054 As Decimal, ByVal gA057 As Decimal, ByVal gX1_044 As Decimal) As Decimal
        ' The first lookup uses gA054 as the ratio.
        Dim 加算率 As Decimal = Refer2("様式X4TBL02", "TBL01", gX1_044 & "  >=   保険者KEY1 And " & gX1_044 & "  <=   保険者KEY2 And " & gA054 & "  >=   割合KEY1 And " & gA054 & "  <=   割合KEY2 And NENDO  =  '" & FiscalYear & "'", "")
        ' The second lookup uses gA057 as the ratio.
        Dim 減額率 As Decimal = Refer2("様式X4TBL02", "TBL01", gX1_044 & "  >=   保険者KEY1 And " & gX1_044 & "  <=   保険者KEY2 And " & gA057 & "  >=   割合KEY1 And " & gA057 & "  <=   割合KEY2 And NENDO  =  '" & FiscalYear & "'", "")
        ' IIf evaluates both lookups on every call. When gA054 > gA057, the gA054 rate is
        ' returned; otherwise, including equality, the gA057 rate is returned. For example, gA054
        ' = 0.3 and gA057 = 0.5 return the rate found for 0.5.
        Return IIf(gA054 > gA057, 加算率, 減額率)
    End Function

    ''' <summary>
    ''' When gY0102 ≤ 1, codes 1 and 2 become 2 and codes 3 and 4 become 4. Every other case returns
    ''' gY0302 unchanged.
    ''' </summary>
    Public Function CalcY112Remark1(ByVal gY0102 As Decimal, ByVal gY0302 As Decimal) As Decimal
        If gY0102 <= 1 Then
            ' Decimal matching is exact, so a value such as 1.5 matches no case and falls through
            ' to the final Return.
            Select Case gY0302
                Case 1, 2
                    Return 2
                Case 3, 4
                    Return 4
            End Select

        End If
        Return gY0302
    End Function

    ''' <summary>
    ''' Chooses a formula by gY0304 and truncates the result to an integer with ROUND_DOWN. gY0307
    ''' and gY0310 matter only in case 3, and gY0314 and gY0318 feed cases 1 through 4.
    ''' </summary>
    Public Function CalcY112Remark3(ByVal gY0304 As Decimal, ByVal gY0307 As Decimal, ByVal gY0310 As Decimal, ByVal gY0312 As Decimal, ByVal gY0314 As Decimal, ByVal gY0316 As Decimal, ByVal gY0318 As Decimal) As Decimal
        Select Case gY0304
            Case 1
                ' For example, gY0316 = 1000, gY0318 = 50 and gY0314 = 2 give 700 − 100 + 113 =
                ' 713.
                Return _commonHelper.Round(gY0316 * 7 / 10 - gY0318 * gY0314 + gY0316 * 113 / 1000, 0, enmRoundType.ROUND_DOWN)
            Case 2
                ' Unlike case 1, gY0318 is subtracted without the gY0314 factor, and gY0312 is
                ' added in place of the 113/1000 term.
                Return _commonHelper.Round(gY0316 * 7 / 10 - gY0318 + gY0312, 0, enmRoundType.ROUND_DOWN)
            Case 3
                ' k3 is the divisor of the ratio used below.
                Dim k3 = gY0307 - gY0310
                ' A zero difference would make the Decimal division throw DivideByZeroException,
                ' so the result is 0 instead.
                If k3 = 0 Then
                    Return 0
                End If
                ' The ratio (k3·0.7 + gY0312)/k3 is rounded to 11 places before multiplying. For
                ' example, k3 = 100, gY0312 = 10 and gY0316 = 1000 give 0.8 × 1000 = 800, minus
                ' gY0318·gY0314.
                Return _commonHelper.Round(gY0316 * _commonHelper.Round((k3 * 7 / 10 + gY0312) / k3, 11, enmRoundType.ROUND_OFF) - gY0318 * gY0314, 0, enmRoundType.ROUND_DOWN)
            Case 4
                ' Uses the same formula as case 2.
                Return _commonHelper.Round(gY0316 * 7 / 10 - gY0318 + gY0312, 0, enmRoundType.ROUND_DOWN)
            Case Else
                ' Any code outside 1–4 yields 0.
                Return 0
        End Select
    End Function

    ''' <summary>
    ''' Gives the same result as CalcY112Remark1 for every input. The explicit Case Else only makes
    ''' the pass-through visible.
    ''' </summary>
    Public Function CalcY121Remark1(ByVal gY0102 As Decimal, ByVal gY0302 As Decimal) As Decimal
        If gY0102 <= 1 Then
            Select Case gY0302
                Case 1, 2
                    Return 2
                Case 3, 4
                    Return 4
                Case Else
                    Return gY0302
            End Select
        End If
        Return gY0302
    End Function

    ''' <summary>
    ''' Follows the Y112 pattern with a 9/10 factor and no gY0318 or gY0314 deduction. The result is
    ''' truncated with ROUND_DOWN, and unknown codes give 0.
    ''' </summary>
    Public Function CalcY121Remark3(ByVal gY0304 As Decimal, ByVal gY0307 As Decimal, ByVal gY0310 As Decimal, ByVal gY0312 As Decimal, ByVal gY0316 As Decimal) As Decimal
        Select Case gY0304
            Case 1
                ' For example, gY0316 = 1000 gives 900 + 113 = 1013.
                Return _commonHelper.Round(gY0316 * 9 / 10 + gY0316 * 113 / 1000, 0, enmRoundType.ROUND_DOWN)
            Case 2
                ' For example, gY0316 = 1000 and gY0312 = 25 give 925.
                Return _commonHelper.Round(gY0316 * 9 / 10 + gY0312, 0, enmRoundType.ROUND_DOWN)
            Case 3
                ' k5 is the divisor for the case-3 ratio.
                Dim k5 = gY0307 - gY0310
                ' This guard avoids a Decimal division by zero when gY0307 equals gY0310.
                If k5 = 0 Then
                    Return 0
                End If
                ' For example, k5 = 100 and gY0312 = 10 give (90 + 10)/100 = 1.0, so gY0316 = 1000
                ' yields 1000.
                Return _commonHelper.Round(gY0316 * _commonHelper.Round((k5 * 9 / 10 + gY0312) / k5, 11, enmRoundType.ROUND_OFF), 0, enmRoundType.ROUND_DOWN)
            Case 4
                ' Uses the same formula as case 2.
                Return _commonHelper.Round(gY0316 * 9 / 10 + gY0312, 0, enmRoundType.ROUND_DOWN)
            Case Else
                Return 0
        End Select
    End Function

    ''' <summary>
    ''' Its code matches CalcY121Remark1 line for line, so both return the same value for any input.
    ''' </summary>
    Public Function CalcY122Remark1(ByVal gY0102 As Decimal, ByVal gY0302 As Decimal) As Decimal
        If gY0102 <= 1 Then
            Select Case gY0302
                Case 1, 2
                    Return 2
                Case 3, 4
                    Return 4
                Case Else
                    Return gY0302
            End Select
        End If
        Return gY0302
    End Function

    ''' <summary>
    ''' Its code matches CalcY121Remark3 line for line, including the k5 = 0 guard and the 11-place
    ''' rounding of the ratio.
    ''' </summary>
    Public Function CalcY122Remark3(ByVal gY0304 As Decimal, ByVal gY0307 As Decimal, ByVal gY0310 As Decimal, ByVal gY0312 As Decimal, ByVal gY0316 As Decimal) As Decimal
        Select Case gY0304
            Case 1
                Return _commonHelper.Round(gY0316 * 9 / 10 + gY0316 * 113 / 1000, 0, enmRoundType.ROUND_DOWN)
            Case 2
                Return _commonHelper.Round(gY0316 * 9 / 10 + gY0312, 0, enmRoundType.ROUND_DOWN)
            Case 3
                ' This is the same divisor as in CalcY121Remark3, guarded against zero just below.
                Dim k5 = gY0307 - gY0310
                If k5 = 0 Then
                    Return 0
                End If
                ' For example, k5 = 50 and gY0312 = 5 give (45 + 5)/50 = 1.0, so gY0316 = 200
                ' yields 200.
                Return _commonHelper.Round(gY0316 * _commonHelper.Round((k5 * 9 / 10 + gY0312) / k5, 11, enmRoundType.ROUND_OFF), 0, enmRoundType.ROUND_DOWN)
            Case 4
                Return _commonHelper.Round(gY0316 * 9 / 10 + gY0312, 0, enmRoundType.ROUND_DOWN)
            Case Else
                Return 0
        End Select
    End Function

    ''' <summary>
    ''' Uses the same code mapping as the other Remark1 functions. When gY0102 ≤ 1, 1 or 2 becomes 2
    ''' and 3 or 4 becomes 4. Any other gY0102, or any other code, returns gY0302 unchanged.
    ''' </summary>
    Public Function CalcY1231Remark1(ByVal gY0102 As Decimal, ByVal gY0302 As Decimal) As Decimal
        If gY0102 <= 1 Then
            Select Case gY0302
                Case 1, 2
                    Return 2
                Case 3, 4
                    Return 4
                Case Else
                    Return gY0302
            End Select
        End If
        Return gY0302
    End Function

End Class
