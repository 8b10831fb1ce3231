' Recalculates the derived columns of 様式AL rows for the current fiscal year and prefecture, either
' for one insurer or for every insurer flagged in 保険者マスタ. 変AL更 reads the rows with an ODBC data
' reader and pulls more inputs for each row from 様式Y3, 様式X3 and 様式X1 through Refer2, and from 算定省令
' through Refer. It computes the totals and ratios in memory and writes them back with one UPDATE
' per row, keyed by PKSEQ. FiscalYear, PrefectureNumber, InsurerNumber, _database and
' _commonHelper are shared with the rest of the partial class.
Imports System.Data.Odbc
Imports System.Web
Imports Microsoft.Reporting.WebForms

Partial Public Class ClsKousinC
    '会計年度（yyyy）

    '****************************************
    '様式AL（毎年度　市町村）
    '****************************************
    Function 変AL更(gikbn1 As Integer) As Boolean
        ' The function returns True once the loop has finished, including when no row matches. Any
        ' failure is rethrown rather than turned into False, so False never reaches the caller.
        Dim dt As OdbcDataReader = Nothing
        Dim ret As Boolean = False
        ' Each selected column gets a tb1_ alias, and the loop reads values by those aliases, so
        ' renaming a column here means renaming its dt(...) lookup too.
        Dim strSQL As String = "select "
        strSQL += " tb1.PKSEQ as tb1_PKSEQ"
        strSQL += ",tb1.年度 as tb1_年度"
        strSQL += ",tb1.都道府県番号 as tb1_都道府県番号"
        strSQL += ",tb1.保険者番号 as tb1_保険者番号"
        strSQL += ",tb1.A011 as tb1_A011"
        strSQL += ",tb1.A012 as tb1_A012"
        strSQL += ",tb1.A013 as tb1_A013"
        strSQL += ",tb1.A014 as tb1_A014"
        strSQL += ",tb1.A015 as tb1_A015"
        strSQL += ",tb1.A021 as tb1_A021"
        strSQL += ",tb1.A022 as tb1_A022"
        strSQL += ",tb1.A023 as tb1_A023"
        strSQL += ",tb1.A024 as tb1_A024"
        strSQL += ",tb1.A025 as tb1_A025"
        strSQL += ",tb1.A032 as tb1_A032"
        strSQL += ",tb1.A034 as tb1_A034"
        strSQL += ",tb1.A035 as tb1_A035"
        strSQL += ",tb1.A041 as tb1_A041"
        strSQL += ",tb1.A042 as tb1_A042"
        strSQL += ",tb1.A043 as tb1_A043"
        strSQL += ",tb1.A044 as tb1_A044"
        strSQL += ",tb1.A045 as tb1_A045"
        strSQL += ",tb1.A052 as tb1_A052"
        strSQL += ",tb1.A052B as tb1_A052B"
        strSQL += ",tb1.A053 as tb1_A053"
        strSQL += ",tb1.A058 as tb1_A058"
        strSQL += ",tb1.A054 as tb1_A054"
        strSQL += ",tb1.A061 as tb1_A061"
        strSQL += ",tb1.A062 as tb1_A062"
        strSQL += ",tb1.A062B as tb1_A062B"
        strSQL += ",tb1.A063 as tb1_A063"
        strSQL += ",tb1.A068 as tb1_A068"
        strSQL += ",tb1.A064 as tb1_A064"
        strSQL += ",tb1.A065 as tb1_A065"
        strSQL += ",tb1.A066 as tb1_A066"
        strSQL += ",tb1.A067 as tb1_A067"
        strSQL += ",tb1.A101 as tb1_A101"
        strSQL += ",tb1.A102 as tb1_A102"
        strSQL += ",tb1.A103 as tb1_A103"
        strSQL += ",tb1.A105 as tb1_A105"
        strSQL += ",tb1.A106 as tb1_A106"
        strSQL += ",tb1.A104 as tb1_A104"
        strSQL += ",tb1.省令8条 as tb1_省令8条"
        strSQL += " from 様式AL as tb1"
        ' gikbn1 sets the scope inside the SQL. 0 limits rows to InsurerNumber, and 1 takes every
        ' insurer in the prefecture whose 保険者マスタ row has SEL = 1. Any other value matches no row,
        ' and the function still returns True.
        strSQL += "  where tb1.年度 =  '" & FiscalYear & "' " _
        & " and  tb1.都道府県番号 =  " & PrefectureNumber.ToString & " " _
        & " and  (( " & gikbn1.ToString & " = 0 " _
         & " and  tb1.保険者番号 =  " & InsurerNumber.ToString & ")" _
         & " or  ( " & gikbn1.ToString & "= 1 " _
         & " and   (select SEL from 保険者マスタ where  TCD = tb1.都道府県番号 " _
         & " and  HCD = tb1.保険者番号)  = 1)) "
        Try
            dt = _database.ExecuteSql2(strSQL)
            If dt.HasRows Then
                Do While dt.Read
                    ' The row's year, prefecture and insurer make up every Refer2 filter below, so
                    ' each lookup matches the row being updated.
                    Dim wk年度 As DateTime = dt("tb1_年度")
                    Dim wk都道府県番号 As Decimal = dt("tb1_都道府県番号")
                    Dim wk保険者番号 As Decimal = dt("tb1_保険者番号")
                    Dim wkA011 As Decimal = dt("tb1_A011")
                    Dim wkA012 As Decimal = dt("tb1_A012")
                    Dim wkA014 As Decimal = dt("tb1_A014")
                    Dim wkA015 As Decimal = dt("tb1_A015")
                    Dim wkA021 As Decimal = dt("tb1_A021")
                    Dim wkA022 As Decimal = dt("tb1_A022")
                    Dim wkA024 As Decimal = dt("tb1_A024")
                    Dim wkA025 As Decimal = dt("tb1_A025")
                    Dim wkA032 As Decimal = dt("tb1_A032")
                    Dim wkA034 As Decimal = dt("tb1_A034")
                    Dim wkA035 As Decimal = dt("tb1_A035")
                    Dim wkA065 As Decimal = dt("tb1_A065")
                    Dim wkA105 As Decimal = dt("tb1_A105")
                    Dim wk分子 As Decimal = Refer2("様式Y3", "Y055", "年度 = '" & wk年度 & "' And 都道府県番号 = " & wk都道府県番号 & " And 保険者番号 = " & wk保険者番号, "")
                    Dim wk分母 As Decimal = Refer2("様式Y3", "Y056", "年度 = '" & wk年度 & "' And 都道府県番号 = " & wk都道府県番号 & " And 保険者番号 = " & wk保険者番号, "")
                    Dim wkX674 As Decimal = Refer2("様式X3", "X674", "年度 = '" & wk年度 & "' And 都道府県番号 = " & wk都道府県番号 & " And 保険者番号 = " & wk保険者番号, "")
                    ' A013 and A023 are each the group's first item minus items 2, 4 and 5. A043
                    ' below adds the two together.
                    Dim wkA13 As Decimal = wkA011 - wkA012 - wkA014 - wkA015
                    Dim wkA23 As Decimal = wkA021 - wkA022 - wkA024 - wkA025
                    Dim wkA041 As Decimal = wkA011 + wkA021
                    Dim wkA052 As Decimal = wk分子 + wk分母
                    Dim wkA052B As Decimal = Refer2("様式X3", "X074-X174", "年度 = '" & wk年度 & "' And 都道府県番号 = " & wk都道府県番号 & " And 保険者番号 = " & wk保険者番号, "")
                    ' A053 is 0.41 times (分母 + A052B minus half of X674 in thousands) plus 0.41
                    ' times 分子, each part rounded to whole units, and it is floored at 0. Example:
                    ' 分子 1000, 分母 2000, A052B 500 and X674 4000 give 4/2 = 2, then 2498 × 0.41 =
                    ' 1024.18 → 1024, plus 410, so A053 = 1434.
                    Dim wkA053 As Decimal = If(_commonHelper.Round((wk分母 + wkA052B - (_commonHelper.Round(wkX674 / 1000, 0, enmRoundType.ROUND_OFF) / 2)) * 0.41, 0, enmRoundType.ROUND_OFF) + _commonHelper.Round(wk分子 * 0.41, 0, enmRoundType.ROUND_OFF) < 0, 0, (_commonHelper.Round((wk分母 + wkA052B - (_commonHelper.Round(wkX674 / 1000, 0, enmRoundType.ROUND_OFF) / 2)) * 0.41, 0, enmRoundType.ROUND_OFF) + _commonHelper.Round(wk分子 * 0.41, 0, enmRoundType.ROUND_OFF)))
                    Dim wkA058 As Decimal = _commonHelper.Round(wkX674 / 1000, 0, enmRoundType.ROUND_OFF)
                    ' Continuing the example, A052 = 3000 and A058 = 4, so A054 = 3000 + 500 -
                    ' 1434 - 4 = 2062. A054 may go negative; only A102 is clamped.
                    Dim wkA054 As Decimal = wkA052 + wkA052B - wkA053 - wkA058
                    ' A062 works in thousands and rounds the A012+A022 sum and A032 separately
                    ' before adding them.
                    Dim wkA062 As Decimal = _commonHelper.Round((wkA012 + wkA022) / 1000, 0, enmRoundType.ROUND_OFF) + _commonHelper.Round(wkA032 / 1000, 0, enmRoundType.ROUND_OFF)
                    ' A063 takes the share A053/A052, kept to five places, of A062. A zero A052
                    ' gives 0 here and in A066 instead of a division error.
                    Dim wkA063 As Decimal = _commonHelper.Round(If(wkA052 = 0, 0, _commonHelper.Round(wkA053 / wkA052, 5, enmRoundType.ROUND_OFF) * wkA062), 0, enmRoundType.ROUND_OFF)
                    Dim wkA066 As Decimal = If(wkA052 = 0, 0, _commonHelper.Round(wkA062 / wkA052, 5, enmRoundType.ROUND_DOWN))
                    Dim wkA06B As Decimal = _commonHelper.Round(wkA052B * wkA066, 0, enmRoundType.ROUND_OFF)
                    ' A067 is A065 / X044 truncated to five places, or 0 when X044 is 0. X044 is
                    ' looked up twice, once for the test and once for the division.
                    Dim wkA067 As Decimal = If(Refer2("様式X1", "X044", "年度 = '" & wk年度 & "' And 都道府県番号 = " & wk都道府県番号 & " And 保険者番号 = " & wk保険者番号, "") = 0, 0, _commonHelper.Round(wkA065 / Refer2("様式X1", "X044", "年度 = '" & wk年度 & "' And 都道府県番号 = " & wk都道府県番号 & " And 保険者番号 = " & wk保険者番号, ""), 5, enmRoundType.ROUND_DOWN))
                    Dim wkA068 As Decimal = _commonHelper.Round(wkX674 / 1000 * wkA067, 0, enmRoundType.ROUND_OFF)
                    ' wkA06A is stored in column A064 and wkA06B in A062B, so variable names do
                    ' not match columns one for one.
                    Dim wkA06A As Decimal = wkA062 + wkA06B - wkA063 - wkA068
                    Dim wkA101 As Decimal = If(wkA06A < 0, 0, wkA06A)
                    Dim wkA102 As Decimal = If(wkA054 < 0, 0, wkA054)
                    Dim wkA106_wk As Decimal = _commonHelper.Round(wkA105 / 1000, 0, enmRoundType.ROUND_OFF)

                    Dim strSQLu As String = "UPDATE 様式AL SET "
                    strSQLu += " A013 =  " & wkA13
                    strSQLu += ",A023 =  " & wkA23
                    strSQLu += ",A041 =  " & wkA041
                    ' A042, A044 and A045 are written as sums of the matching items of the three
                    ' groups, with no variables of their own.
                    strSQLu += ",A042 =  " & (wkA012 + wkA022 + wkA032)
                    strSQLu += ",A043 =  " & (wkA13 + wkA23)
                    strSQLu += ",A044 =  " & (wkA014 + wkA024 + wkA034)
                    strSQLu += ",A045 =  " & (wkA015 + wkA025 + wkA035)
                    strSQLu += ",A052 =  " & wkA052
                    strSQLu += ",A052B =  " & wkA052B
                    strSQLu += ",A053 =  " & wkA053
                    strSQLu += ",A058 =  " & wkA058
                    strSQLu += ",A054 =  " & wkA054
                    ' A061 is A041 divided by 1000 without rounding, unlike the other
                    ' thousand-unit columns.
                    strSQLu += ",A061 =  " & wkA041 / 1000
                    strSQLu += ",A062 =  " & wkA062
                    strSQLu += ",A062B =  " & wkA06B
                    strSQLu += ",A063 =  " & wkA063
                    strSQLu += ",A068 =  " & wkA068
                    strSQLu += ",A064 =  " & wkA06A
                    strSQLu += ",A066 =  " & wkA066
                    strSQLu += ",A067 =  " & wkA067
                    strSQLu += ",A101 =  " & wkA101
                    strSQLu += ",A102 =  " & wkA102
                    ' A103 is A101 as a whole percent of A102, truncated. For example, 1500 over
                    ' 2062 gives 72.7, which is stored as 72; when A102 is 0 it is 0.
                    strSQLu += ",A103 =  " & If(wkA102 = 0, 0, _commonHelper.Round((wkA101 / wkA102 * 100), 0, enmRoundType.ROUND_DOWN))
                    strSQLu += ",A106 =  " & wkA106_wk
                    ' A104 is A064 minus A105 in thousands, never below 0.
                    strSQLu += ",A104 =  " & If(wkA06A - wkA106_wk > 0, wkA06A - wkA106_wk, 0)
                    ' Single quotes in the 変更 text from 算定省令 are doubled so the value stays inside
                    ' the quoted SQL literal.
                    strSQLu += ",省令8条 =  '" & Replace(Refer("算定省令", "変更", "NENDO = '" & wk年度 & "' And TCD = " & wk都道府県番号 & " And HCD = " & wk保険者番号, ""), "'", "''") & "'"
                    strSQLu += " where PKSEQ = " & dt("tb1_PKSEQ") & ";"
                    ' Each row is updated while the reader is still open, one UPDATE per row.
                    _database.ExecuteSql(strSQLu)
                Loop
            End If
            ret = True
        Catch ex As Exception
            ' The message gets the function name as a prefix, and the original exception is kept
            ' as the inner exception.
            Throw New Exception("変AL更 " & ex.Message, ex)
        Finally
            ' The reader is disposed whether the loop finishes or throws.
            If dt IsNot Nothing Then
                dt.Dispose()
            End If
        End Try
        Return ret
    End Function
End Class
