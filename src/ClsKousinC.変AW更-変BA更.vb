' Recomputes derived columns on rows of three form tables (様式AW, 様式AZ, 様式BA) and writes them back,
' one UPDATE per row. Each function selects rows for FiscalYear and PrefectureNumber, then either
' the single InsurerNumber or every insurer marked SEL = 1 in 保険者マスタ. While reading, it looks up
' extra values through Refer2/Refer and issues an UPDATE keyed on PKSEQ through _database. Rows
' whose 入力フラグ is 1 keep their stored result column, and any failure is rethrown with the function
' name prepended. Option Strict Off lets the untyped reader values convert implicitly to Date,
' Decimal and String below.
Option Strict Off
Option Explicit On

Imports System.Data.Odbc

Partial Public Class ClsKousinC

    ''' <summary>
    ''' Recomputes 様式AW: the 区分 from 様式X1, the medical ratio capped by A022, the dental ratio capped
    ''' by a range table, and their sum in A012. gikbn1 = 0 limits the update to InsurerNumber, and
    ''' 1 takes every insurer selected in 保険者マスタ. Any other value makes both OR branches false, so
    ''' no row matches and the function still returns True.
    ''' </summary>
    Public Function 変AW更(ByVal gikbn1 As Integer) As Boolean
        Dim dr As Odbc.OdbcDataReader = Nothing
        Dim rtn As Boolean = False
        Dim SqlStr As String
        SqlStr = "select "
        SqlStr += " tb1.PKSEQ as tb1_PKSEQ"
        SqlStr += ",tb1.年度 as tb1_年度"
        SqlStr += ",tb1.都道府県番号 as tb1_都道府県番号"
        SqlStr += ",tb1.保険者番号 as tb1_保険者番号"
        SqlStr += ",tb1.A011 as tb1_A011"
        SqlStr += ",tb1.A012 as tb1_A012"
        SqlStr += ",tb1.入力フラグ as tb1_入力フラグ"
        SqlStr += ",tb1.A021 as tb1_A021"
        SqlStr += ",tb1.A022 as tb1_A022"
        SqlStr += ",tb1.A023 as tb1_A023"
        SqlStr += ",tb1.A071 as tb1_A071"
        SqlStr += ",tb1.A072 as tb1_A072"
        SqlStr += ",tb1.A073 as tb1_A073"
        SqlStr += ",tb1.A032 as tb1_A032"
        SqlStr += ",tb1.A042 as tb1_A042"
        SqlStr += ",tb1.A052 as tb1_A052"
        SqlStr += ",tb1.A062 as tb1_A062"
        SqlStr += ",tb1.A083 as tb1_A083"
        SqlStr += ",tb1.A093 as tb1_A093"
        SqlStr += ",tb1.A103 as tb1_A103"
        SqlStr += ",tb1.A113 as tb1_A113"
        SqlStr += ",tb1.省令8条 as tb1_省令8条"
        SqlStr += ",tb1.A031 as tb1_A031"
        SqlStr += ",tb1.A041 as tb1_A041"
        SqlStr += ",tb1.A051 as tb1_A051"
        SqlStr += ",tb1.A061 as tb1_A061"
        SqlStr += ",tb1.A081 as tb1_A081"
        SqlStr += ",tb1.A082 as tb1_A082"
        SqlStr += ",tb1.A091 as tb1_A091"
        SqlStr += ",tb1.A092 as tb1_A092"
        SqlStr += ",tb1.A101 as tb1_A101"
        SqlStr += ",tb1.A102 as tb1_A102"
        SqlStr += ",tb1.A111 as tb1_A111"
        SqlStr += ",tb1.A112 as tb1_A112"
        SqlStr += " from 様式AW as tb1"
        ' gikbn1 is written into the SQL as a literal, so the database evaluates the choice
        ' between the single-insurer branch and the master-selection branch. FiscalYear is quoted
        ' as text, while the prefecture and insurer numbers are inserted unquoted.
        SqlStr += "  where tb1.年度 =  '" & FiscalYear & "' " _
         & " and  tb1.都道府県番号 =  " & PrefectureNumber.ToString() _
           & "  and  (( " & gikbn1.ToString() & " = 0 " _
           & " and  tb1.保険者番号 =  " & InsurerNumber.ToString() & ") " _
           & " or  ( " & gikbn1.ToString() & "= 1 " _
           & " and   (select SEL from 保険者マスタ" _
           & " where  TCD = tb1.都道府県番号 " _
           & " and  HCD = tb1.保険者番号)  = 1)) "
        Try
            'SQL実行
            dr = _database.ExecuteSql2(SqlStr)
            ' With no matching rows nothing is updated and the function still returns True.
            If dr.HasRows Then

                '***************************************
                '全データを読み込む      開始
                '***************************************
                While dr.Read
                    '値表_Rltn用年度
                    Dim h_年度 As Date = dr("tb1_年度")
                    ' These keys are reused in the Refer2/Refer filters. h_年度 is a Date, so when
                    ' it is concatenated into those filters its text follows VB's
                    ' culture-dependent Date-to-String conversion.
                    Dim h_都道府県番号 As Decimal = dr("tb1_都道府県番号")
                    Dim h_保険者番号 As Decimal = dr("tb1_保険者番号")
                    ' Each numeric column is converted straight to Decimal, so a NULL here throws.
                    ' The Catch then stops the loop, and the UPDATEs already issued for earlier
                    ' rows are not undone here.
                    Dim w_A022 As Decimal = dr("tb1_A022")
                    Dim w_A032 As Decimal = dr("tb1_A032")
                    Dim w_A042 As Decimal = dr("tb1_A042")
                    Dim w_A052 As Decimal = dr("tb1_A052")
                    Dim w_A062 As Decimal = dr("tb1_A062")
                    Dim w_A083 As Decimal = dr("tb1_A083")
                    Dim w_A093 As Decimal = dr("tb1_A093")
                    Dim w_A103 As Decimal = dr("tb1_A103")
                    Dim w_A113 As Decimal = dr("tb1_A113")
                    '値表_Rltn用県併診割合区分
                    Dim wk_県併診割合区分 As Decimal = Refer2("様式X1", "X024", "年度 = '" & h_年度 & "' And 都道府県番号 = " & h_都道府県番号 & " And 保険者番号 = " & h_保険者番号, "")
                    '医科訪問指導割合
                    Dim 医科訪問指導割合計算値 As Decimal = _commonHelper.Round((w_A032 + w_A042 + w_A052 + w_A062) / 1000, 0, enmRoundType.ROUND_DOWN)
                    ' The medical ratio is the four amounts A032+A042+A052+A062 divided by 1000
                    ' and cut down to an integer, then capped at A022. For example, 1200+800+0+500
                    ' = 2500 gives 2.5, which becomes 2; with A022 = 1 the capped ratio is 1.
                    Dim 医科訪問指導割合 As Decimal = If(医科訪問指導割合計算値 >= w_A022, w_A022, 医科訪問指導割合計算値)
                    '歯科訪問指導割合
                    Dim 歯科訪問指導割合 As Decimal = _commonHelper.Round((w_A083 + w_A093 + w_A103 + w_A113) / 1000, 0, enmRoundType.ROUND_DOWN)
                    '値表_Rltn用歯科訪問指導割合
                    Dim 値表_Rltn用歯科訪問指導割合 As Decimal = If(歯科訪問指導割合 > 0, Refer2("様式AWTBL01", "TBL01", wk_県併診割合区分 & " >= SH And " & wk_県併診割合区分 & " <= EH And NENDO = '" & h_年度 & "'", ""), 0)
                    '歯科訪問指導割合上限
                    Dim 歯科訪問指導割合上限 As Decimal = If(歯科訪問指導割合 >= 値表_Rltn用歯科訪問指導割合, 値表_Rltn用歯科訪問指導割合, 歯科訪問指導割合)

                    '****************************
                    'ローカル変数    開始
                    '****************************
                    Dim a_A031 As String = If(IsDBNull(dr("tb1_A031")), "", dr("tb1_A031"))
                    ' NULL text columns become empty strings and are written back to themselves,
                    ' so the net effect on these columns is turning NULL into ''.
                    Dim a_A041 As String = If(IsDBNull(dr("tb1_A041")), "", dr("tb1_A041"))
                    Dim a_A051 As String = If(IsDBNull(dr("tb1_A051")), "", dr("tb1_A051"))
                    Dim a_A061 As String = If(IsDBNull(dr("tb1_A061")), "", dr("tb1_A061"))
                    Dim a_A081 As String = If(IsDBNull(dr("tb1_A081")), "", dr("tb1_A081"))
                    Dim a_A082 As String = If(IsDBNull(dr("tb1_A082")), "", dr("tb1_A082"))
                    Dim a_A091 As String = If(IsDBNull(dr("tb1_A091")), "", dr("tb1_A091"))
                    Dim a_A092 As String = If(IsDBNull(dr("tb1_A092")), "", dr("tb1_A092"))
                    Dim a_A101 As String = If(IsDBNull(dr("tb1_A101")), "", dr("tb1_A101"))
                    Dim a_A102 As String = If(IsDBNull(dr("tb1_A102")), "", dr("tb1_A102"))
                    Dim a_A111 As String = If(IsDBNull(dr("tb1_A111")), "", dr("tb1_A111"))
                    Dim a_A112 As String = If(IsDBNull(dr("tb1_A112")), "", dr("tb1_A112"))
                    SqlStr = "UPDATE 様式AW SET "
                    SqlStr += " A011 =  " & wk_県併診割合区分
                    ' Unless 入力フラグ is 1, A012 is the capped medical ratio plus the capped dental
                    ' ratio; otherwise the stored A012 is written back unchanged. For example,
                    ' medical 1, dental 3 and a table limit of 2 give 1 + 2 = 3.
                    SqlStr += ",A012 =  " & If(dr("tb1_入力フラグ") <> 1, 医科訪問指導割合 + 歯科訪問指導割合上限, dr("tb1_A012"))
                    SqlStr += ",A021 =  " & 医科訪問指導割合計算値
                    SqlStr += ",A023 =  " & 医科訪問指導割合
                    ' The dental ratio is A083+A093+A103+A113 over 1000, cut down to an integer.
                    ' A072 is the TBL01 value from the 様式AWTBL01 row whose SH..EH range holds the
                    ' 区分 for that year, and it is 0 without a lookup when the dental ratio is 0.
                    SqlStr += ",A071 =  " & 歯科訪問指導割合
                    SqlStr += ",A072 =  " & 値表_Rltn用歯科訪問指導割合
                    ' The stored upper limit is the smaller of the dental ratio and the table
                    ' value. For example, ratio 3 and table 2 give 2, and ratio 0 gives 0.
                    SqlStr += ",A073 =  " & 歯科訪問指導割合上限
                    ' 省令8条 is refreshed from 算定省令.変更 for the same year, prefecture and insurer.
                    ' Single quotes are doubled so the text fits inside the SQL literal.
                    SqlStr += ",省令8条 =  '" & Replace(Refer("算定省令", "変更", "NENDO = '" & h_年度 & "' And TCD = " & h_都道府県番号 & " And HCD = " & h_保険者番号, ""), "'", "''") & "'"
                    SqlStr += ",A031 = '" & Replace(a_A031, "'", "''") & "'"
                    SqlStr += ",A041 = '" & Replace(a_A041, "'", "''") & "'"
                    SqlStr += ",A051 = '" & Replace(a_A051, "'", "''") & "'"
                    SqlStr += ",A061 = '" & Replace(a_A061, "'", "''") & "'"
                    SqlStr += ",A081 = '" & Replace(a_A081, "'", "''") & "'"
                    SqlStr += ",A082 = '" & Replace(a_A082, "'", "''") & "'"
                    SqlStr += ",A091 = '" & Replace(a_A091, "'", "''") & "'"
                    SqlStr += ",A092 = '" & Replace(a_A092, "'", "''") & "'"
                    SqlStr += ",A101 = '" & Replace(a_A101, "'", "''") & "'"
                    SqlStr += ",A102 = '" & Replace(a_A102, "'", "''") & "'"
                    SqlStr += ",A111 = '" & Replace(a_A111, "'", "''") & "'"
                    SqlStr += ",A112 = '" & Replace(a_A112, "'", "''") & "'"
                    ' Each UPDATE touches only the row just read, identified by its PKSEQ.
                    SqlStr += " where PKSEQ = " & dr("tb1_PKSEQ") & ";"
                    'データを更新
                    _database.ExecuteSql(SqlStr)
                End While
            End If
            ' This is reached only after every matching row has been updated. Failures leave by
            ' the Catch instead, so the function never returns False.
            rtn = True
            Return rtn
            '****************************
            '例外が発生した時の処理  開始
            '****************************
        Catch ex As Exception
            ' The function name is prefixed to the message and the original exception is kept as
            ' the inner exception.
            Throw New Exception("変AW更 " + ex.Message, ex)
        Finally
            ' The Finally runs after the Return and after the rethrow alike, so the reader is
            ' disposed on both paths.
            If dr IsNot Nothing Then dr.Dispose()
            '****************************
            'リソースの開放    開始
            '****************************
        End Try
    End Function
    ''' <summary>
    ''' Recomputes 様式AZ with the same row selection and gikbn1 rule as 変AW更, but it has only a
    ''' medical ratio, capped by the 様式AZTBL01 range table.
    ''' </summary>
    Public Function 変AZ更(ByVal gikbn1 As Integer) As Boolean
        Dim dr As Odbc.OdbcDataReader = Nothing
        Dim rtn As Boolean = False
        Dim SqlStr As String
        SqlStr = "select "
        SqlStr += " tb1.PKSEQ as tb1_PKSEQ"
        SqlStr += ",tb1.年度 as tb1_年度"
        SqlStr += ",tb1.都道府県番号 as tb1_都道府県番号"
        SqlStr += ",tb1.保険者番号 as tb1_保険者番号"
        SqlStr += ",tb1.A011 as tb1_A011"
        SqlStr += ",tb1.A021 as tb1_A021"
        SqlStr += ",tb1.A022 as tb1_A022"
        SqlStr += ",tb1.A023 as tb1_A023"
        SqlStr += ",tb1.入力フラグ as tb1_入力フラグ"
        SqlStr += ",tb1.A033 as tb1_A033"
        SqlStr += ",tb1.A043 as tb1_A043"
        SqlStr += ",tb1.A053 as tb1_A053"
        SqlStr += ",tb1.A063 as tb1_A063"
        SqlStr += ",tb1.A073 as tb1_A073"
        SqlStr += ",tb1.A083 as tb1_A083"
        SqlStr += ",tb1.省令8条 as tb1_省令8条"
        SqlStr += ",tb1.A031 as tb1_A031"
        SqlStr += ",tb1.A032 as tb1_A032"
        SqlStr += ",tb1.A041 as tb1_A041"
        SqlStr += ",tb1.A042 as tb1_A042"
        SqlStr += ",tb1.A051 as tb1_A051"
        SqlStr += ",tb1.A052 as tb1_A052"
        SqlStr += ",tb1.A061 as tb1_A061"
        SqlStr += ",tb1.A062 as tb1_A062"
        SqlStr += ",tb1.A071 as tb1_A071"
        SqlStr += ",tb1.A072 as tb1_A072"
        SqlStr += ",tb1.A081 as tb1_A081"
        SqlStr += ",tb1.A082 as tb1_A082"
        SqlStr += " from 様式AZ as tb1"
        SqlStr += "  where tb1.年度 =  '" & FiscalYear & "' " _
         & " and  tb1.都道府県番号 =  " & PrefectureNumber.ToString() _
           & "  and  (( " & gikbn1.ToString() & " = 0 " _
           & " and  tb1.保険者番号 =  " & InsurerNumber.ToString() & ") " _
           & " or  ( " & gikbn1.ToString() & "= 1 " _
           & " and   (select SEL from 保険者マスタ" _
           & " where  TCD = tb1.都道府県番号 " _
           & " and  HCD = tb1.保険者番号)  = 1)) "
        Try
            'SQL実行
            dr = _database.ExecuteSql2(SqlStr)
            If dr.HasRows Then

                '***************************************
                '全データを読み込む      開始
                '***************************************
                While dr.Read
                    '値表_Rltn用年度
                    Dim h_年度 As Date = dr("tb1_年度")
                    Dim h_都道府県番号 As Decimal = dr("tb1_都道府県番号")
                    Dim h_保険者番号 As Decimal = dr("tb1_保険者番号")
                    ' A NULL in any of these six amounts throws during conversion and aborts the
                    ' run.
                    Dim A_A033 As Decimal = dr("tb1_A033")
                    Dim A_A043 As Decimal = dr("tb1_A043")
                    Dim A_A053 As Decimal = dr("tb1_A053")
                    Dim A_A063 As Decimal = dr("tb1_A063")
                    Dim A_A073 As Decimal = dr("tb1_A073")
                    Dim A_A083 As Decimal = dr("tb1_A083")
                    '値表_Rltn用県併診割合区分
                    Dim wk_県併診割合区分 As Decimal = Refer2("様式X1", "X024", "年度 = '" & h_年度 & "' And 都道府県番号 = " & h_都道府県番号 & " And 保険者番号 = " & h_保険者番号, "")
                    '医科訪問指導割合
                    Dim 医科訪問指導割合 As Decimal = _commonHelper.Round((A_A033 + A_A043 + A_A053 + A_A063 + A_A073 + A_A083) / 1000, 0, enmRoundType.ROUND_OFF)
                    '値表_Rltn用医科訪問指導割合
                    Dim 値表_Rltn用医科訪問指導割合 As Decimal = If(医科訪問指導割合 > 0, Refer2("様式AZTBL01", "TBL01", wk_県併診割合区分 & " >= SH And " & wk_県併診割合区分 & " <= EH And NENDO = '" & h_年度 & "'", ""), 0)

                    '****************************
                    'ローカル変数    開始
                    '****************************
                    Dim a_A031 As String = If(IsDBNull(dr("tb1_A031")), "", dr("tb1_A031"))
                    ' Unlike in 様式AW, the A0x2 columns here are treated as text and are only
                    ' rewritten, with NULL becoming ''.
                    Dim a_A032 As String = If(IsDBNull(dr("tb1_A032")), "", dr("tb1_A032"))
                    Dim a_A041 As String = If(IsDBNull(dr("tb1_A041")), "", dr("tb1_A041"))
                    Dim a_A042 As String = If(IsDBNull(dr("tb1_A042")), "", dr("tb1_A042"))
                    Dim a_A051 As String = If(IsDBNull(dr("tb1_A051")), "", dr("tb1_A051"))
                    Dim a_A052 As String = If(IsDBNull(dr("tb1_A052")), "", dr("tb1_A052"))
                    Dim a_A061 As String = If(IsDBNull(dr("tb1_A061")), "", dr("tb1_A061"))
                    Dim a_A062 As String = If(IsDBNull(dr("tb1_A062")), "", dr("tb1_A062"))
                    Dim a_A071 As String = If(IsDBNull(dr("tb1_A071")), "", dr("tb1_A071"))
                    Dim a_A072 As String = If(IsDBNull(dr("tb1_A072")), "", dr("tb1_A072"))
                    Dim a_A081 As String = If(IsDBNull(dr("tb1_A081")), "", dr("tb1_A081"))
                    Dim a_A082 As String = If(IsDBNull(dr("tb1_A082")), "", dr("tb1_A082"))
                    SqlStr = "UPDATE 様式AZ SET "
                    SqlStr += " A011 =  " & wk_県併診割合区分
                    ' A021 holds the sum A033+A043+A053+A063+A073+A083 over 1000, rounded with
                    ' ROUND_OFF rather than the ROUND_DOWN used in 変AW更. For example, a sum of
                    ' 2600 gives 2.6, which is stored as 3.
                    SqlStr += ",A021 =  " & 医科訪問指導割合
                    ' A022 comes from the 様式AZTBL01 row whose SH..EH range contains the 区分 for
                    ' that year, and it is 0 without a lookup when the ratio is 0.
                    SqlStr += ",A022 =  " & 値表_Rltn用医科訪問指導割合
                    ' Unless 入力フラグ is 1, A023 is the smaller of the ratio and the table value, for
                    ' example ratio 3 and table 2 give 2. Otherwise the stored A023 is written
                    ' back.
                    SqlStr += ",A023 =  " & If(dr("tb1_入力フラグ") <> 1, If(医科訪問指導割合 >= 値表_Rltn用医科訪問指導割合, 値表_Rltn用医科訪問指導割合, 医科訪問指導割合), dr("tb1_A023"))
                    SqlStr += ",省令8条 =  '" & Replace(Refer("算定省令", "変更", "NENDO = '" & h_年度 & "' And TCD = " & h_都道府県番号 & " And HCD = " & h_保険者番号, ""), "'", "''") & "'"
                    SqlStr += ",A031 = '" & Replace(a_A031, "'", "''") & "'"
                    SqlStr += ",A032 = '" & Replace(a_A032, "'", "''") & "'"
                    SqlStr += ",A041 = '" & Replace(a_A041, "'", "''") & "'"
                    SqlStr += ",A042 = '" & Replace(a_A042, "'", "''") & "'"
                    SqlStr += ",A051 = '" & Replace(a_A051, "'", "''") & "'"
                    SqlStr += ",A052 = '" & Replace(a_A052, "'", "''") & "'"
                    SqlStr += ",A061 = '" & Replace(a_A061, "'", "''") & "'"
                    SqlStr += ",A062 = '" & Replace(a_A062, "'", "''") & "'"
                    SqlStr += ",A071 = '" & Replace(a_A071, "'", "''") & "'"
                    SqlStr += ",A072 = '" & Replace(a_A072, "'", "''") & "'"
                    SqlStr += ",A081 = '" & Replace(a_A081, "'", "''") & "'"
                    SqlStr += ",A082 = '" & Replace(a_A082, "'", "''") & "'"
                    ' Only the row just read, matched by PKSEQ, is updated.
                    SqlStr += " where PKSEQ = " & dr("tb1_PKSEQ") & ";"
                    'データを更新
                    _database.ExecuteSql(SqlStr)
                End While
            End If
            ' True means every selected row was processed, and errors never produce False.
            rtn = True
            Return rtn
            '****************************
            '例外が発生した時の処理  開始
            '****************************
        Catch ex As Exception
            ' The error is rethrown with this function's name prefixed and the cause kept as the
            ' inner exception.
            Throw New Exception("変AZ更 " + ex.Message, ex)
        Finally
            ' The reader is released whether the loop finished or threw.
            If dr IsNot Nothing Then dr.Dispose()
            '****************************
            'リソースの開放    開始
            '****************************
        End Try
    End Function
    ''' <summary>
    ''' Recomputes 様式BA, using the same row selection and gikbn1 rule as the two functions above,
    ''' setting A022 from A021 and refreshing 省令8条.
    ''' </summary>
    Public Function 変BA更(ByVal gikbn1 As Integer) As Boolean
        Dim dr As Odbc.OdbcDataReader = Nothing
        Dim rtn As Boolean = False
        Dim SqlStr As String
        SqlStr = "select "
        SqlStr += " tb1.PKSEQ as tb1_PKSEQ"
        SqlStr += ",tb1.年度 as tb1_年度"
        SqlStr += ",tb1.都道府県番号 as tb1_都道府県番号"
        SqlStr += ",tb1.保険者番号 as tb1_保険者番号"
        SqlStr += ",tb1.A021 as tb1_A021"
        SqlStr += ",tb1.A022 as tb1_A022"
        SqlStr += ",tb1.入力フラグ as tb1_入力フラグ"
        SqlStr += ",tb1.省令8条 as tb1_省令8条"
        SqlStr += " from 様式BA as tb1"
        SqlStr += "  where tb1.年度 =  '" & FiscalYear & "' " _
         & " and  tb1.都道府県番号 =  " & PrefectureNumber.ToString() _
           & "  and  (( " & gikbn1.ToString() & " = 0 " _
           & " and  tb1.保険者番号 =  " & InsurerNumber.ToString() & ") " _
           & " or  ( " & gikbn1.ToString() & "= 1 " _
           & " and   (select SEL from 保険者マスタ" _
           & " where  TCD = tb1.都道府県番号 " _
           & " and  HCD = tb1.保険者番号)  = 1)) "
        Try
            'SQL実行
            dr = _database.ExecuteSql2(SqlStr)
            If dr.HasRows Then

                '***************************************
                '全データを読み込む      開始
                '***************************************
                While dr.Read
                    '値表_Rltn用年度
                    Dim h_年度 As Date = dr("tb1_年度")
                    Dim h_都道府県番号 As Decimal = dr("tb1_都道府県番号")
                    Dim h_保険者番号 As Decimal = dr("tb1_保険者番号")
                    ' A021 is the only amount used, and a NULL in it throws during conversion.
                    Dim A_A021 As Decimal = dr("tb1_A021")

                    SqlStr = "UPDATE 様式BA SET "
                    ' Unless 入力フラグ is 1, A022 is A021 halved, divided by 1000 and cut down to an
                    ' integer. For example, A021 = 5000 gives 2.5, which becomes 2; when the flag
                    ' is 1 the stored A022 is kept.
                    SqlStr += " A022 =  " & If(dr("tb1_入力フラグ") <> 1, _commonHelper.Round(A_A021 / 2 / 1000, 0, enmRoundType.ROUND_DOWN), dr("tb1_A022"))
                    ' As in the other two tables, 省令8条 is copied from 算定省令.変更 with single quotes
                    ' doubled.
                    SqlStr += ",省令8条 =  '" & Replace(Refer("算定省令", "変更", "NENDO = '" & h_年度 & "' And TCD = " & h_都道府県番号 & " And HCD = " & h_保険者番号, ""), "'", "''") & "'"
                    SqlStr += " where PKSEQ = " & dr("tb1_PKSEQ") & ";"
                    'データを更新
                    _database.ExecuteSql(SqlStr)
                End While
            End If
            ' Returned only after all selected rows are updated, and an exception replaces any
            ' False result.
            rtn = True
            Return rtn
            '****************************
            '例外が発生した時の処理  開始
            '****************************
        Catch ex As Exception
            ' The exception is rethrown with this function's name in front of the original
            ' message.
            Throw New Exception("変BA更 " + ex.Message, ex)
        Finally
            ' The reader is disposed in every case, including after an exception.
            If dr IsNot Nothing Then dr.Dispose()
            '****************************
            'リソースの開放    開始
            '****************************
        End Try
    End Function
End Class
