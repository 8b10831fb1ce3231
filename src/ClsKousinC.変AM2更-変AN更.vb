' Two update routines recompute derived columns of the 様式AM2 and 様式AN tables and write them back,
' one row at a time. Each builds a SELECT limited to FiscalYear and PrefectureNumber, and then to
' either the single InsurerNumber (gikbn1 = 0) or every insurer whose 保険者マスタ SEL is 1 (gikbn1 =
' 1). It walks the rows with the OdbcDataReader from _database.ExecuteSql2 and derives the new
' values with _commonHelper.Round. For each row it issues an UPDATE through _database.ExecuteSql
' before the next Read, and it also refreshes 省令8条 from Refer. Both return True when done, rewrap
' any exception with the method name and dispose the reader in Finally.
Imports System.Data.Odbc
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports iTextSharp
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Partial Public Class ClsKousinC

    '''--------------------------------------------------------------------------------
    '''<summary>
    '''  様式AM2更新処理
    '''</summary>
    '''--------------------------------------------------------------------------------
    Public Function 変AM2更(ByVal gikbn1 As Integer) As Boolean

        ' WE_ variables hold columns of the current row plus ratios computed from them. WT_
        ' variables hold the differences written to A301–A312, and WS variables hold the partial
        ' amounts summed into A464 and A466. Every one is reassigned on each row before it is
        ' used, so nothing carries over between rows.
        Dim WE_A101 As Decimal
        Dim WE_A102 As Decimal
        Dim WE_A201 As Decimal
        Dim WE_A202 As Decimal
        Dim WE_A203 As Decimal
        Dim WE_A204 As Decimal
        Dim WE_A205 As Decimal
        Dim WE_A206 As Decimal
        Dim WE_A207 As Decimal
        Dim WE_A208 As Decimal
        Dim WE_A209 As Decimal
        Dim WE_A210 As Decimal
        Dim WE_A211 As Decimal
        Dim WE_A212 As Decimal
        Dim WE_A404 As Decimal
        Dim WE_A405 As Decimal
        Dim WE_A406 As Decimal
        Dim WE_A407 As Decimal
        Dim WE_A414 As Decimal
        Dim WE_A415 As Decimal
        Dim WE_A416 As Decimal
        Dim WE_A417 As Decimal
        Dim WE_A435 As Decimal
        Dim WE_A437 As Decimal
        Dim WE_A444 As Decimal
        Dim WE_A445 As Decimal
        Dim WE_A446 As Decimal
        Dim WE_A447 As Decimal
        Dim WT_A101 As Decimal
        Dim WT_A102 As Decimal
        Dim WT_A103 As Decimal
        Dim WT_A201 As Decimal
        Dim WT_A202 As Decimal
        Dim WT_A203 As Decimal
        Dim WT_A204 As Decimal
        Dim WT_A205 As Decimal
        Dim WT_A206 As Decimal
        Dim WT_A207 As Decimal
        Dim WT_A208 As Decimal
        Dim WT_A301 As Decimal
        Dim WS301 As Decimal
        Dim WS302 As Decimal
        Dim WS304 As Decimal
        Dim WS306 As Decimal
        Dim WE_A424 As Decimal
        Dim WE_A425 As Decimal
        Dim WE_A426 As Decimal
        Dim WE_A427 As Decimal
        Dim WE_A434 As Decimal
        Dim WE_A436 As Decimal
        Dim WE_A454 As Decimal
        Dim WE_A455 As Decimal
        Dim WE_A456 As Decimal
        Dim WE_A457 As Decimal
        Dim WE_A464 As Decimal
        Dim WE_A466 As Decimal

        Dim myReader As OdbcDataReader = Nothing
        Dim ret As Boolean = False

        Dim sSql As String = ""
        sSql = "select "
        sSql &= " tb1.PKSEQ as tb1_PKSEQ"
        sSql &= ",tb1.年度 as tb1_年度"
        sSql &= ",tb1.都道府県番号 as tb1_都道府県番号"
        sSql &= ",tb1.保険者番号 as tb1_保険者番号"
        sSql &= ",tb1.A101 as tb1_A101"
        sSql &= ",tb1.A102 as tb1_A102"
        sSql &= ",tb1.A201 as tb1_A201"
        sSql &= ",tb1.A202 as tb1_A202"
        sSql &= ",tb1.A203 as tb1_A203"
        sSql &= ",tb1.A204 as tb1_A204"
        sSql &= ",tb1.A205 as tb1_A205"
        sSql &= ",tb1.A206 as tb1_A206"
        sSql &= ",tb1.A207 as tb1_A207"
        sSql &= ",tb1.A208 as tb1_A208"
        sSql &= ",tb1.A209 as tb1_A209"
        sSql &= ",tb1.A210 as tb1_A210"
        sSql &= ",tb1.A211 as tb1_A211"
        sSql &= ",tb1.A212 as tb1_A212"
        sSql &= ",tb1.A301 as tb1_A301"
        sSql &= ",tb1.A302 as tb1_A302"
        sSql &= ",tb1.A303 as tb1_A303"
        sSql &= ",tb1.A304 as tb1_A304"
        sSql &= ",tb1.A305 as tb1_A305"
        sSql &= ",tb1.A306 as tb1_A306"
        sSql &= ",tb1.A307 as tb1_A307"
        sSql &= ",tb1.A308 as tb1_A308"
        sSql &= ",tb1.A309 as tb1_A309"
        sSql &= ",tb1.A310 as tb1_A310"
        sSql &= ",tb1.A311 as tb1_A311"
        sSql &= ",tb1.A312 as tb1_A312"
        sSql &= ",tb1.A404 as tb1_A404"
        sSql &= ",tb1.A405 as tb1_A405"
        sSql &= ",tb1.A406 as tb1_A406"
        sSql &= ",tb1.A407 as tb1_A407"
        sSql &= ",tb1.A414 as tb1_A414"
        sSql &= ",tb1.A415 as tb1_A415"
        sSql &= ",tb1.A416 as tb1_A416"
        sSql &= ",tb1.A417 as tb1_A417"
        sSql &= ",tb1.A424 as tb1_A424"
        sSql &= ",tb1.A425 as tb1_A425"
        sSql &= ",tb1.A426 as tb1_A426"
        sSql &= ",tb1.A427 as tb1_A427"
        sSql &= ",tb1.A434 as tb1_A434"
        sSql &= ",tb1.A435 as tb1_A435"
        sSql &= ",tb1.A436 as tb1_A436"
        sSql &= ",tb1.A437 as tb1_A437"
        sSql &= ",tb1.A444 as tb1_A444"
        sSql &= ",tb1.A445 as tb1_A445"
        sSql &= ",tb1.A446 as tb1_A446"
        sSql &= ",tb1.A447 as tb1_A447"
        sSql &= ",tb1.A454 as tb1_A454"
        sSql &= ",tb1.A455 as tb1_A455"
        sSql &= ",tb1.A456 as tb1_A456"
        sSql &= ",tb1.A457 as tb1_A457"
        sSql &= ",tb1.A464 as tb1_A464"
        sSql &= ",tb1.A466 as tb1_A466"
        sSql &= ",tb1.A601 as tb1_A601"
        sSql &= ",tb1.入力フラグ as tb1_入力フラグ"
        sSql &= ",tb1.省令8条 as tb1_省令8条"
        sSql &= " from 様式AM2 as tb1"
        ' The year is compared as a quoted literal, while the prefecture number is compared
        ' unquoted as a number.
        sSql &= "  where tb1.年度 =  '" & FiscalYear & "'"
        sSql &= "  and  tb1.都道府県番号 =  " & PrefectureNumber.ToString
        ' gikbn1 is placed into both branches as a literal, so only 0 or 1 can select rows; any
        ' other value makes both branches false, no rows come back, and the method still returns
        ' True. With 1, a row whose insurer has no 保険者マスタ entry gets a NULL subquery result and is
        ' excluded.
        sSql &= "  and  (( " & gikbn1.ToString & " = 0  and  tb1.保険者番号 =  " & InsurerNumber.ToString & ")  or  ( " & gikbn1.ToString & "= 1  and   (select SEL from 保険者マスタ where  TCD = tb1.都道府県番号  and  HCD = tb1.保険者番号)  = 1)) "
        Try
            myReader = _database.ExecuteSql2(sSql)
            ' An empty result skips the loop, and nothing is updated.
            If myReader.HasRows Then

                Do Until myReader.Read() = False

                    ' Year, prefecture and insurer are kept for the Refer condition below. A NULL
                    ' in any column converted here fails the conversion, and the Catch rewraps
                    ' that failure.
                    Dim DR_年度 As Date = myReader("tb1_年度")
                    Dim DR_都道府県番号 As Decimal = myReader("tb1_都道府県番号")
                    Dim DR_保険者番号 As Decimal = myReader("tb1_保険者番号")
                    WE_A101 = myReader("tb1_A101")
                    WE_A102 = myReader("tb1_A102")
                    WE_A201 = myReader("tb1_A201")
                    WE_A202 = myReader("tb1_A202")
                    WE_A203 = myReader("tb1_A203")
                    WE_A204 = myReader("tb1_A204")
                    WE_A205 = myReader("tb1_A205")
                    WE_A206 = myReader("tb1_A206")
                    WE_A207 = myReader("tb1_A207")
                    WE_A208 = myReader("tb1_A208")
                    WE_A209 = myReader("tb1_A209")
                    WE_A210 = myReader("tb1_A210")
                    WE_A211 = myReader("tb1_A211")
                    WE_A212 = myReader("tb1_A212")
                    WE_A404 = myReader("tb1_A404")
                    WE_A405 = myReader("tb1_A405")
                    WE_A406 = myReader("tb1_A406")
                    WE_A407 = myReader("tb1_A407")
                    WE_A414 = myReader("tb1_A414")
                    WE_A415 = myReader("tb1_A415")
                    WE_A416 = myReader("tb1_A416")
                    WE_A417 = myReader("tb1_A417")
                    WE_A435 = myReader("tb1_A435")
                    WE_A437 = myReader("tb1_A437")
                    WE_A444 = myReader("tb1_A444")
                    WE_A445 = myReader("tb1_A445")
                    WE_A446 = myReader("tb1_A446")
                    WE_A447 = myReader("tb1_A447")

                    ' The first three differences subtract A101 from A201–A203, and the other nine
                    ' subtract A102 from A204–A212. They are written to A301–A312 in that order,
                    ' for example A201 = 500 and A101 = 450 give A301 = 50.
                    WT_A101 = WE_A201 - WE_A101
                    WT_A102 = WE_A202 - WE_A101
                    WT_A103 = WE_A203 - WE_A101
                    WT_A201 = WE_A204 - WE_A102
                    WT_A202 = WE_A205 - WE_A102
                    WT_A203 = WE_A206 - WE_A102
                    WT_A204 = WE_A207 - WE_A102
                    WT_A205 = WE_A208 - WE_A102
                    WT_A206 = WE_A209 - WE_A102
                    WT_A207 = WE_A210 - WE_A102
                    WT_A208 = WE_A211 - WE_A102
                    WT_A301 = WE_A212 - WE_A102

                    ' Each ratio is rounded to 0 decimals in ROUND_OFF mode, and a zero divisor
                    ' yields 0 instead of a division error; for example A414 = 12340 and A404 = 10
                    ' give A424 = 1234.
                    WE_A424 = _commonHelper.Round(If(WE_A404 = 0, 0, WE_A414 / WE_A404), 0, enmRoundType.ROUND_OFF)
                    WE_A425 = _commonHelper.Round(If(WE_A405 = 0, 0, WE_A415 / WE_A405), 0, enmRoundType.ROUND_OFF)
                    WE_A426 = _commonHelper.Round(If(WE_A406 = 0, 0, WE_A416 / WE_A406), 0, enmRoundType.ROUND_OFF)
                    WE_A427 = _commonHelper.Round(If(WE_A407 = 0, 0, WE_A417 / WE_A407), 0, enmRoundType.ROUND_OFF)

                    ' A434 and A436 are not read from the row but copied from A101 and A102, the
                    ' same bases used in the differences above. A435 and A437 come from the row.
                    WE_A434 = WE_A101
                    WE_A436 = WE_A102
                    WE_A454 = _commonHelper.Round(If(WE_A434 = 0, 0, WE_A444 / WE_A434), 0, enmRoundType.ROUND_OFF)
                    WE_A455 = _commonHelper.Round(If(WE_A435 = 0, 0, WE_A445 / WE_A435), 0, enmRoundType.ROUND_OFF)
                    WE_A456 = _commonHelper.Round(If(WE_A436 = 0, 0, WE_A446 / WE_A436), 0, enmRoundType.ROUND_OFF)
                    WE_A457 = _commonHelper.Round(If(WE_A437 = 0, 0, WE_A447 / WE_A437), 0, enmRoundType.ROUND_OFF)

                    ' WS301 = (sum of the first three differences) × (A424 − A454) / 12 / 1000,
                    ' rounded. Example: a sum of 120 and a gap of 500 give 120 × 500 / 12 / 1000 =
                    ' 5.
                    WS301 = _commonHelper.Round(((WT_A101 + WT_A102 + WT_A103) * (WE_A424 - WE_A454) * 1 / 12) / 1000, 0, enmRoundType.ROUND_OFF)
                    ' The same sum is scaled by A405/A404 and multiplied by the gap A425 − A455,
                    ' and A404 = 0 gives 0. Example: 120 × 0.5 × 400 / 12 / 1000 = 2.
                    WS302 = _commonHelper.Round(If(WE_A404 = 0, 0, ((WT_A101 + WT_A102 + WT_A103) * WE_A405 / WE_A404 * (WE_A425 - WE_A455) * 1 / 12) / 1000), 0, enmRoundType.ROUND_OFF)
                    ' A464 is WS301 + WS302 only when the sum of the three differences is zero or
                    ' more, and 0 otherwise. With the figures above it is 7; a sum of −10 makes it
                    ' 0.
                    WE_A464 = _commonHelper.Round(If(WT_A101 + WT_A102 + WT_A103 >= 0, WS301 + WS302, 0), 0, enmRoundType.ROUND_OFF)
                    ' WS304 and WS306 mirror WS301 and WS302 for the nine A102-based differences,
                    ' using A426 − A456 and the A407/A406 scale; A466 is floored the same way on
                    ' that nine-term sum.
                    WS304 = _commonHelper.Round(((WT_A201 + WT_A202 + WT_A203 + WT_A204 + WT_A205 + WT_A206 + WT_A207 + WT_A208 + WT_A301) * (WE_A426 - WE_A456) * 1 / 12) / 1000, 0, enmRoundType.ROUND_OFF)
                    WS306 = _commonHelper.Round(If(WE_A406 = 0, 0, ((WT_A201 + WT_A202 + WT_A203 + WT_A204 + WT_A205 + WT_A206 + WT_A207 + WT_A208 + WT_A301) * WE_A407 / WE_A406 * (WE_A427 - WE_A457) * 1 / 12) / 1000), 0, enmRoundType.ROUND_OFF)
                    WE_A466 = _commonHelper.Round(If(WT_A201 + WT_A202 + WT_A203 + WT_A204 + WT_A205 + WT_A206 + WT_A207 + WT_A208 + WT_A301 >= 0, WS304 + WS306, 0), 0, enmRoundType.ROUND_OFF)

                    'UPDATEする

                    sSql = "UPDATE 様式AM2 SET "
                    ' Computed values are concatenated straight into the statement text, so their
                    ' string form is what the database receives.
                    sSql = sSql & " A301 =  " & WT_A101
                    sSql = sSql & ",A302 =  " & WT_A102
                    sSql = sSql & ",A303 =  " & WT_A103
                    sSql = sSql & ",A304 =  " & WT_A201
                    sSql = sSql & ",A305 =  " & WT_A202
                    sSql = sSql & ",A306 =  " & WT_A203
                    sSql = sSql & ",A307 =  " & WT_A204
                    sSql = sSql & ",A308 =  " & WT_A205
                    sSql = sSql & ",A309 =  " & WT_A206
                    sSql = sSql & ",A310 =  " & WT_A207
                    sSql = sSql & ",A311 =  " & WT_A208
                    sSql = sSql & ",A312 =  " & WT_A301
                    sSql = sSql & ",A424 =  " & WE_A424
                    sSql = sSql & ",A425 =  " & WE_A425
                    sSql = sSql & ",A426 =  " & WE_A426
                    sSql = sSql & ",A427 =  " & WE_A427
                    sSql = sSql & ",A434 =  " & WE_A434
                    sSql = sSql & ",A436 =  " & WE_A436
                    sSql = sSql & ",A454 =  " & WE_A454
                    sSql = sSql & ",A455 =  " & WE_A455
                    sSql = sSql & ",A456 =  " & WE_A456
                    sSql = sSql & ",A457 =  " & WE_A457
                    sSql = sSql & ",A464 =  " & WE_A464
                    sSql = sSql & ",A466 =  " & WE_A466
                    ' A601 is recomputed only when 入力フラグ is not 1, as A464 + A466 with negatives
                    ' replaced by 0. When the flag is 1, the stored A601 is written back
                    ' unchanged, so that value survives the update.
                    sSql += ",A601 =  " & If(myReader("tb1_入力フラグ") <> 1, If(WE_A464 + WE_A466 >= 0, WE_A464 + WE_A466, 0), myReader("tb1_A601"))
                    ' 省令8条 takes the value Refer returns for 算定省令/変更 under a condition built from
                    ' this row's year, prefecture and insurer. Single quotes in that value are
                    ' doubled so it stays inside the SQL string literal.
                    sSql = sSql & ",省令8条 =  '" & Replace(Refer("算定省令", "変更", "NENDO = '" & DR_年度 & "' And TCD = " & DR_都道府県番号 & " And HCD = " & DR_保険者番号, ""), "'", "''") & "'"
                    ' The row is targeted by its PKSEQ, one UPDATE per row, issued while the
                    ' reader is still positioned on it.
                    sSql += " where PKSEQ = " & myReader("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(sSql)
                Loop
            End If
            ' False is never returned; a failure leaves only through the Catch as an exception.
            ret = True
            Return (ret)
        Catch ex As Exception
            ' The method name is prefixed to the message, and the original exception is kept as
            ' the inner exception.
            Throw New Exception("変AM2更 " + ex.Message, ex)
        Finally
            ' The reader is disposed whether the loop finished or threw.
            If myReader IsNot Nothing Then
                myReader.Dispose()
            End If
        End Try
    End Function

    '''--------------------------------------------------------------------------------
    '''<summary>
    '''  様式AN更新処理
    '''</summary>
    '''--------------------------------------------------------------------------------
    Public Function 変AN更(ByVal gikbn1 As Integer) As Boolean

        ' WE_A013 is the text form of W_A013, which is stored as a quoted string with 13 decimals.
        Dim WE_A011 As Decimal
        Dim WE_A012 As Decimal
        Dim WE_A013 As String
        Dim WE_A014 As Decimal
        Dim WE_A021 As Decimal
        Dim WE_A022 As Decimal
        Dim WE_A032 As Decimal
        Dim WE_A042 As Decimal
        Dim WE_A043 As Decimal
        Dim W_A013 As Decimal
        Dim WT_A031 As Decimal
        Dim WT_A034 As Decimal
        Dim WT_A041 As Decimal
        Dim WT_A044 As Decimal

        Dim myReader As OdbcDataReader = Nothing
        Dim ret As Boolean = False

        Dim sSql As String = ""
        sSql = "select "
        sSql &= " tb1.PKSEQ as tb1_PKSEQ"
        sSql &= ",tb1.年度 as tb1_年度"
        sSql &= ",tb1.都道府県番号 as tb1_都道府県番号"
        sSql &= ",tb1.保険者番号 as tb1_保険者番号"
        sSql &= ",tb1.A011 as tb1_A011"
        sSql &= ",tb1.A012 as tb1_A012"
        sSql &= ",tb1.A013 as tb1_A013"
        sSql &= ",tb1.A014 as tb1_A014"
        sSql &= ",tb1.A021 as tb1_A021"
        sSql &= ",tb1.A022 as tb1_A022"
        sSql &= ",tb1.A031 as tb1_A031"
        sSql &= ",tb1.A032 as tb1_A032"
        sSql &= ",tb1.A034 as tb1_A034"
        sSql &= ",tb1.A041 as tb1_A041"
        sSql &= ",tb1.A042 as tb1_A042"
        sSql &= ",tb1.A043 as tb1_A043"
        sSql &= ",tb1.A044 as tb1_A044"
        sSql &= ",tb1.A033 as tb1_A033"
        sSql &= ",tb1.入力フラグ as tb1_入力フラグ"
        sSql &= ",tb1.省令8条 as tb1_省令8条"
        sSql &= " from 様式AN as tb1"
        sSql &= "  where tb1.年度 =  '" & FiscalYear & "'"
        sSql &= "  and  tb1.都道府県番号 =  " & PrefectureNumber.ToString
        ' The insurer filter works exactly as in 変AM2更: 0 selects one insurer, 1 selects every one
        ' with SEL = 1, and other values select nothing.
        sSql &= "  and  (( " & gikbn1.ToString & " = 0  and  tb1.保険者番号 =  " & InsurerNumber.ToString & ")  or  ( " & gikbn1.ToString & "= 1  and   (select SEL from 保険者マスタ where  TCD = tb1.都道府県番号  and  HCD = tb1.保険者番号)  = 1)) "
        Try
            myReader = _database.ExecuteSql2(sSql)
            If myReader.HasRows Then

                Do Until myReader.Read() = False

                    Dim DR_年度 As Date = myReader("tb1_年度")
                    Dim DR_都道府県番号 As Decimal = myReader("tb1_都道府県番号")
                    Dim DR_保険者番号 As Decimal = myReader("tb1_保険者番号")
                    WE_A011 = myReader("tb1_A011")
                    WE_A012 = myReader("tb1_A012")
                    ' A014 is rounded to 1 decimal before it is compared with the ratio.
                    WE_A014 = _commonHelper.Round(myReader("tb1_A014"), 1, enmRoundType.ROUND_OFF)
                    WE_A021 = myReader("tb1_A021")
                    WE_A022 = myReader("tb1_A022")
                    WE_A032 = myReader("tb1_A032")
                    WE_A042 = myReader("tb1_A042")
                    ' A043 is rounded to 10 decimals before it enters the A044 product.
                    WE_A043 = _commonHelper.Round(myReader("tb1_A043"), 10, enmRoundType.ROUND_OFF)

                    ' W_A013 is A012 as a percentage of A011, rounded to 13 decimals, and A011 = 0
                    ' gives 0; for example A012 = 30 and A011 = 200 give 15, stored as
                    ' "15.0000000000000".
                    W_A013 = If(WE_A011 = 0, _commonHelper.Round(0, 13, enmRoundType.ROUND_OFF), _commonHelper.Round(WE_A012 * 100 / WE_A011, 13, enmRoundType.ROUND_OFF))
                    WE_A013 = W_A013.ToString("0.0000000000000")

                    ' A031 is the part of A012 above the A014 percentage of A011: (W_A013 − A014)
                    ' × A011 / 100, rounded to an integer. It is 0 when the ratio does not exceed
                    ' A014, so 15 against 10 with A011 = 200 gives 10.
                    WT_A031 = _commonHelper.Round(If(WE_A011 = 0, 0, If(W_A013 > WE_A014, (W_A013 - WE_A014) * WE_A011 / 100, 0)), 0, enmRoundType.ROUND_OFF)

                    ' A034 applies only when the ratio exceeds A014 and A021 < A022, giving A031 ×
                    ' A032 / 1000, so A032 = 2000 gives 20. Otherwise it is 0.
                    WT_A034 = _commonHelper.Round(If(W_A013 > WE_A014 And WE_A021 < WE_A022, WT_A031 * WE_A032 / 1000, 0), 0, enmRoundType.ROUND_OFF)

                    ' A041 is A012 reduced by the excess when the ratio exceeds A014; 30 − 10
                    ' gives 20.
                    WT_A041 = If(W_A013 <= WE_A014, WE_A012, WE_A012 - WT_A031)

                    ' When A034 is 0, the full A012 is used even if the ratio exceeded A014;
                    ' otherwise A041 is used. Example: 20 × A042 5 × A043 100 / 1000 = 10.
                    WT_A044 = _commonHelper.Round(If(WT_A034 = 0, (WE_A012 * WE_A042 * WE_A043) / 1000, (WT_A041 * WE_A042 * WE_A043) / 1000), 0, enmRoundType.ROUND_OFF)

                    'UPDATEする
                    sSql = "UPDATE 様式AN SET "
                    sSql = sSql & " A013 =  '" & WE_A013 & "'"
                    sSql = sSql & ",A031 =  " & WT_A031
                    sSql = sSql & ",A034 =  " & WT_A034
                    sSql = sSql & ",A041 =  " & WT_A041
                    sSql = sSql & ",A044 =  " & WT_A044
                    ' A033 is A034 + A044 unless 入力フラグ is 1, in which case the stored A033 is
                    ' kept. Unlike A601, this total has no floor at 0.
                    sSql += ",A033 =  " & If(myReader("tb1_入力フラグ") <> 1, WT_A034 + WT_A044, myReader("tb1_A033"))
                    ' 省令8条 is refreshed from Refer just as in 変AM2更, with single quotes doubled.
                    sSql = sSql & ",省令8条 =  '" & Replace(Refer("算定省令", "変更", "NENDO = '" & DR_年度 & "' And TCD = " & DR_都道府県番号 & " And HCD = " & DR_保険者番号, ""), "'", "''") & "'"
                    sSql += " where PKSEQ = " & myReader("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(sSql)
                Loop

            End If
            ' Reaching here means every selected row was updated, including the case of none.
            ret = True
            Return (ret)
        Catch ex As Exception
            Throw New Exception("変AN更 " + ex.Message, ex)
        Finally
            If myReader IsNot Nothing Then
                myReader.Dispose()
            End If
        End Try
    End Function

End Class
