' Recalculates derived columns of 様式AT and 様式AU rows for the current FiscalYear and
' PrefectureNumber, one row at a time. Each method selects the rows of one insurer (gikbn1 = 0) or
' of every insurer whose 保険者マスタ SEL is 1 (gikbn1 = 1). For each row it totals two groups of
' amounts in thousands, caps each total by a value looked up through Refer2 in a per-year bracket
' table, and writes the results back with one UPDATE per PKSEQ. 変AT更 fetches A011 from 様式X1 and
' writes A011 and A022 itself, while 変AU更 reuses the A011 and A022 already stored on its rows, so
' its results depend on whatever those columns hold when it runs.
Option Explicit On
Imports System.Data.Odbc

Partial Public Class ClsKousinC

    ''' <summary>
    ''' Returns True once every selected row has been updated. Any failure is rethrown wrapped, so
    ''' False is never actually returned.
    ''' </summary>
    Public Function 変AT更(ByVal gikbn1 As Integer) As Boolean
        Dim dr As OdbcDataReader = Nothing
        Dim i As Boolean = False
        Dim SQL As String
        SQL = "select "
        SQL = SQL & " tb1.PKSEQ as tb1_PKSEQ"
        SQL = SQL & ",tb1.年度 as tb1_年度"
        SQL = SQL & ",tb1.都道府県番号 as tb1_都道府県番号"
        SQL = SQL & ",tb1.保険者番号 as tb1_保険者番号"
        SQL = SQL & ",tb1.A011 as tb1_A011"
        SQL = SQL & ",tb1.A012 as tb1_A012"
        SQL = SQL & ",tb1.入力フラグ as tb1_入力フラグ"
        SQL = SQL & ",tb1.A021 as tb1_A021"
        SQL = SQL & ",tb1.A022 as tb1_A022"
        SQL = SQL & ",tb1.A023 as tb1_A023"
        SQL = SQL & ",tb1.A071 as tb1_A071"
        SQL = SQL & ",tb1.A072 as tb1_A072"
        SQL = SQL & ",tb1.A073 as tb1_A073"
        SQL = SQL & ",tb1.A032 as tb1_A032"
        SQL = SQL & ",tb1.A042 as tb1_A042"
        SQL = SQL & ",tb1.A052 as tb1_A052"
        SQL = SQL & ",tb1.A062 as tb1_A062"
        SQL = SQL & ",tb1.A082 as tb1_A082"
        SQL = SQL & ",tb1.A092 as tb1_A092"
        SQL = SQL & ",tb1.A102 as tb1_A102"
        SQL = SQL & ",tb1.A112 as tb1_A112"
        SQL = SQL & ",tb1.省令8条 as tb1_省令8条"
        SQL = SQL & ",tb1.A031 as tb1_A031"
        SQL = SQL & ",tb1.A041 as tb1_A041"
        SQL = SQL & ",tb1.A051 as tb1_A051"
        SQL = SQL & ",tb1.A061 as tb1_A061"
        SQL = SQL & ",tb1.A081 as tb1_A081"
        SQL = SQL & ",tb1.A091 as tb1_A091"
        SQL = SQL & ",tb1.A101 as tb1_A101"
        SQL = SQL & ",tb1.A111 as tb1_A111"
        SQL = SQL & " from 様式AT as tb1"
        SQL = SQL & "  where tb1.年度 =  '" & FiscalYear & "' "
        SQL = SQL & " and  tb1.都道府県番号 =  " & PrefectureNumber.ToString()
        ' gikbn1 is inlined as a literal, so the engine evaluates "0 = 0" or "1 = 1" to pick a
        ' branch. Any other value makes both branches false, and the method then updates nothing
        ' yet still returns True.
        SQL = SQL & "  and  (( " & gikbn1.ToString() & " = 0  and  tb1.保険者番号 =  " & InsurerNumber.ToString() & ")  or  ( " & gikbn1.ToString() & "= 1  and  "
        ' With gikbn1 = 1 the insurer number is ignored. A row qualifies only when the 保険者マスタ
        ' entry matching its prefecture (TCD) and insurer (HCD) has SEL = 1.
        SQL = SQL & " (select SEL from 保険者マスタ where  TCD = tb1.都道府県番号  and  HCD = tb1.保険者番号)  = 1)) "

        Try
            dr = _database.ExecuteSql2(SQL)
            If dr.HasRows Then
                Do Until dr.Read = False
                    ' These columns are converted straight to DateTime or Decimal, so a NULL in
                    ' any of them aborts the whole run through the Catch. Only the text columns
                    ' further down are guarded against NULL.
                    Dim x1_年度 As DateTime = dr("tb1_年度")
                    Dim x1_都道府県番号 As Decimal = dr("tb1_都道府県番号")
                    Dim x1_保険者番号 As Decimal = dr("tb1_保険者番号")
                    Dim y1_A032 As Decimal = dr("tb1_A032")
                    Dim y1_A042 As Decimal = dr("tb1_A042")
                    Dim y1_A052 As Decimal = dr("tb1_A052")
                    Dim y1_A062 As Decimal = dr("tb1_A062")
                    Dim y1_A082 As Decimal = dr("tb1_A082")
                    Dim y1_A092 As Decimal = dr("tb1_A092")
                    Dim y1_A102 As Decimal = dr("tb1_A102")
                    Dim y1_A112 As Decimal = dr("tb1_A112")
                    ' gA024 is X024 from the 様式X1 row with the same year, prefecture and insurer.
                    ' It is written to A011 and also selects the bracket row in 様式ATTBL01.
                    Dim gA024 As Decimal = Refer2("様式X1", "X024", "年度 = '" & x1_年度 & "' And 都道府県番号 = " & x1_都道府県番号 & " And 保険者番号 = " & x1_保険者番号, "")
                    ' Sums the four amounts, scales the sum to thousands and rounds it to a whole
                    ' number with _commonHelper.Round. For example, 1500 + 500 + 0 + 0 = 2000
                    ' gives 2.
                    Dim w_A21 As Decimal = _commonHelper.Round((y1_A032 + y1_A042 + y1_A052 + y1_A062) / 1000, 0, enmRoundType.ROUND_OFF)
                    ' The table lookup is skipped when the total is zero or less, which leaves the
                    ' cap at 0. Otherwise TBL01 comes from the row whose SH..EH range contains
                    ' gA024 for the same year.
                    Dim w_A22 As Decimal = If(w_A21 > 0, Refer2("様式ATTBL01", "TBL01", gA024 & " >= SH And " & gA024 & " <= EH And NENDO = '" & x1_年度 & "'", ""), 0)
                    ' Keeps the smaller of total and cap: a total of 2 with a cap of 5 gives 2,
                    ' and a total of 7 with a cap of 5 gives 5.
                    Dim w_A23 As Decimal = If(w_A21 >= w_A22, w_A22, w_A21)
                    ' Repeats the same steps for the second group of four amounts, capped by TBL02
                    ' of the same bracket row.
                    Dim w_A71 As Decimal = _commonHelper.Round((y1_A082 + y1_A092 + y1_A102 + y1_A112) / 1000, 0, enmRoundType.ROUND_OFF)
                    Dim w_A72 As Decimal = If(w_A71 > 0, Refer2("様式ATTBL01", "TBL02", gA024 & " >= SH And " & gA024 & " <= EH And NENDO = '" & x1_年度 & "'", ""), 0)
                    Dim w_A73 As Decimal = If(w_A71 >= w_A72, w_A72, w_A71)
                    ' NULL text columns become empty strings. They are read here only to be
                    ' written back unchanged apart from quote escaping.
                    Dim y1_A031 As String = If((IsDBNull(dr("tb1_A031")) = True), "", dr("tb1_A031"))
                    Dim y1_A041 As String = If((IsDBNull(dr("tb1_A041")) = True), "", dr("tb1_A041"))
                    Dim y1_A051 As String = If((IsDBNull(dr("tb1_A051")) = True), "", dr("tb1_A051"))
                    Dim y1_A061 As String = If((IsDBNull(dr("tb1_A061")) = True), "", dr("tb1_A061"))
                    Dim y1_A081 As String = If((IsDBNull(dr("tb1_A081")) = True), "", dr("tb1_A081"))
                    Dim y1_A091 As String = If((IsDBNull(dr("tb1_A091")) = True), "", dr("tb1_A091"))
                    Dim y1_A101 As String = If((IsDBNull(dr("tb1_A101")) = True), "", dr("tb1_A101"))
                    Dim y1_A111 As String = If((IsDBNull(dr("tb1_A111")) = True), "", dr("tb1_A111"))
                    SQL = "UPDATE 様式AT SET "
                    SQL += " A011 =  " & gA024
                    ' When 入力フラグ is 1, the stored A012 is written back as is. Otherwise A012
                    ' becomes the sum of the two capped values, for example 2 + 3 = 5.
                    SQL += "," & "A012 =  " & If(dr("tb1_入力フラグ") <> 1, (w_A23 + w_A73), dr("tb1_A012"))
                    SQL += "," & "A021 =  " & w_A21
                    SQL += "," & "A022 =  " & w_A22
                    SQL += "," & "A023 =  " & w_A23
                    SQL += "," & "A071 =  " & w_A71
                    SQL += "," & "A072 =  " & w_A72
                    SQL += "," & "A073 =  " & w_A73
                    ' 省令8条 is refreshed from the 変更 column of 算定省令 for the row's year and keys,
                    ' with quotes doubled as for the text fields.
                    SQL += "," & "省令8条 =  '" & Replace(Refer("算定省令", "変更", "NENDO = '" & x1_年度 & "' And TCD = " & x1_都道府県番号 & " And HCD = " & x1_保険者番号, ""), "'", "''") & "'"
                    ' Doubling each single quote keeps the value inside one SQL literal, so a'b is
                    ' sent as 'a''b'.
                    SQL += "," & "A031 = '" & Replace(y1_A031, "'", "''") & "'"
                    SQL += "," & "A041 = '" & Replace(y1_A041, "'", "''") & "'"
                    SQL += "," & "A051 = '" & Replace(y1_A051, "'", "''") & "'"
                    SQL += "," & "A061 = '" & Replace(y1_A061, "'", "''") & "'"
                    SQL += "," & "A081 = '" & Replace(y1_A081, "'", "''") & "'"
                    SQL += "," & "A091 = '" & Replace(y1_A091, "'", "''") & "'"
                    SQL += "," & "A101 = '" & Replace(y1_A101, "'", "''") & "'"
                    SQL += "," & "A111 = '" & Replace(y1_A111, "'", "''") & "'"
                    ' PKSEQ ties the UPDATE to the row the reader currently holds, so one
                    ' statement is issued per row.
                    SQL += " where PKSEQ = " & dr("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(SQL)
                Loop
            End If
            i = True
            Exit Try
        Catch ex As Exception
            ' Adds the method name in front of the message and keeps the original exception as
            ' InnerException, so callers can tell which form failed.
            Throw New Exception("変AT更 " & ex.Message, ex)
        Finally
            ' Runs on both success and failure, disposing the reader opened by ExecuteSql2.
            If dr IsNot Nothing Then dr.Dispose()
        End Try
        Return i
    End Function

    '******************** 更新(AU) start*************************************************************
    Public Function 変AU更(ByVal gikbn1 As Integer) As Boolean
        Dim dr As OdbcDataReader = Nothing
        Dim i As Boolean = False
        Dim SQL As String
        SQL = "select "
        SQL = SQL & " tb1.PKSEQ as tb1_PKSEQ"
        SQL = SQL & ",tb1.年度 as tb1_年度"
        SQL = SQL & ",tb1.都道府県番号 as tb1_都道府県番号"
        SQL = SQL & ",tb1.保険者番号 as tb1_保険者番号"
        SQL = SQL & ",tb1.A011 as tb1_A011"
        SQL = SQL & ",tb1.A012 as tb1_A012"
        SQL = SQL & ",tb1.入力フラグ as tb1_入力フラグ"
        SQL = SQL & ",tb1.A021 as tb1_A021"
        SQL = SQL & ",tb1.A022 as tb1_A022"
        SQL = SQL & ",tb1.A023 as tb1_A023"
        SQL = SQL & ",tb1.A071 as tb1_A071"
        SQL = SQL & ",tb1.A072 as tb1_A072"
        SQL = SQL & ",tb1.A073 as tb1_A073"
        SQL = SQL & ",tb1.A032 as tb1_A032"
        SQL = SQL & ",tb1.A042 as tb1_A042"
        SQL = SQL & ",tb1.A052 as tb1_A052"
        SQL = SQL & ",tb1.A062 as tb1_A062"
        SQL = SQL & ",tb1.A082 as tb1_A082"
        SQL = SQL & ",tb1.A092 as tb1_A092"
        SQL = SQL & ",tb1.A102 as tb1_A102"
        SQL = SQL & ",tb1.A112 as tb1_A112"
        SQL = SQL & ",tb1.省令8条 as tb1_省令8条"
        SQL = SQL & ",tb1.A031 as tb1_A031"
        SQL = SQL & ",tb1.A041 as tb1_A041"
        SQL = SQL & ",tb1.A051 as tb1_A051"
        SQL = SQL & ",tb1.A061 as tb1_A061"
        SQL = SQL & ",tb1.A081 as tb1_A081"
        SQL = SQL & ",tb1.A091 as tb1_A091"
        SQL = SQL & ",tb1.A101 as tb1_A101"
        SQL = SQL & ",tb1.A111 as tb1_A111"
        SQL = SQL & " from 様式AU as tb1"
        SQL = SQL & "  where tb1.年度 =  '" & FiscalYear & "' "
        SQL = SQL & " and  tb1.都道府県番号 =  " & PrefectureNumber.ToString()
        SQL = SQL & "  and  (( " & gikbn1.ToString() & " = 0  and  tb1.保険者番号 =  " & InsurerNumber.ToString() & ")  or  ( " & gikbn1.ToString() & "= 1  and  "
        SQL = SQL & " (select SEL from 保険者マスタ where  TCD = tb1.都道府県番号  and  HCD = tb1.保険者番号)  = 1)) "

        Try
            dr = _database.ExecuteSql2(SQL)
            If dr.HasRows Then
                Do Until dr.Read = False
                    Dim x1_年度 As DateTime = dr("tb1_年度")
                    Dim x1_都道府県番号 As Decimal = dr("tb1_都道府県番号")
                    Dim x1_保険者番号 As Decimal = dr("tb1_保険者番号")
                    ' The stored A011 plays the role gA024 plays in 変AT更: it picks the bracket row
                    ' in 様式AUTBL01.
                    Dim y1_A011 As Decimal = dr("tb1_A011")
                    Dim y1_A022 As Decimal = dr("tb1_A022")
                    Dim y1_A032 As Decimal = dr("tb1_A032")
                    Dim y1_A042 As Decimal = dr("tb1_A042")
                    Dim y1_A052 As Decimal = dr("tb1_A052")
                    Dim y1_A062 As Decimal = dr("tb1_A062")
                    Dim y1_A082 As Decimal = dr("tb1_A082")
                    Dim y1_A092 As Decimal = dr("tb1_A092")
                    Dim y1_A102 As Decimal = dr("tb1_A102")
                    Dim y1_A112 As Decimal = dr("tb1_A112")
                    Dim w_A21 As Decimal = _commonHelper.Round((y1_A032 + y1_A042 + y1_A052 + y1_A062) / 1000, 0, enmRoundType.ROUND_OFF)
                    ' The first cap is the stored A022, with no table lookup and no check that the
                    ' total is positive. For example, a total of 4 against a stored 3 gives 3.
                    Dim w_A23 As Decimal = If(w_A21 >= y1_A022, y1_A022, w_A21)
                    Dim w_A71 As Decimal = _commonHelper.Round((y1_A082 + y1_A092 + y1_A102 + y1_A112) / 1000, 0, enmRoundType.ROUND_OFF)
                    ' Only the second group uses the bracket table here, and it reads column TBL01
                    ' of 様式AUTBL01.
                    Dim w_A72 As Decimal = If(w_A71 > 0, Refer2("様式AUTBL01", "TBL01", y1_A011 & " >= SH And " & y1_A011 & " <= EH And NENDO = '" & x1_年度 & "'", ""), 0)
                    Dim w_A73 As Decimal = If(w_A71 >= w_A72, w_A72, w_A71)
                    Dim y1_A031 As String = If((IsDBNull(dr("tb1_A031")) = True), "", dr("tb1_A031"))
                    Dim y1_A041 As String = If((IsDBNull(dr("tb1_A041")) = True), "", dr("tb1_A041"))
                    Dim y1_A051 As String = If((IsDBNull(dr("tb1_A051")) = True), "", dr("tb1_A051"))
                    Dim y1_A061 As String = If((IsDBNull(dr("tb1_A061")) = True), "", dr("tb1_A061"))
                    Dim y1_A081 As String = If((IsDBNull(dr("tb1_A081")) = True), "", dr("tb1_A081"))
                    Dim y1_A091 As String = If((IsDBNull(dr("tb1_A091")) = True), "", dr("tb1_A091"))
                    Dim y1_A101 As String = If((IsDBNull(dr("tb1_A101")) = True), "", dr("tb1_A101"))
                    Dim y1_A111 As String = If((IsDBNull(dr("tb1_A111")) = True), "", dr("tb1_A111"))
                    SQL = "UPDATE 様式AU SET "
                    ' Follows the same 入力フラグ rule as 変AT更. The SET list starts at A012 because
                    ' A011 and A022 are left untouched.
                    SQL += " A012 =  " & If(dr("tb1_入力フラグ") <> 1, (w_A23 + w_A73), dr("tb1_A012"))
                    SQL += "," & "A021 =  " & w_A21
                    SQL += "," & "A023 =  " & w_A23
                    SQL += "," & "A071 =  " & w_A71
                    SQL += "," & "A072 =  " & w_A72
                    SQL += "," & "A073 =  " & w_A73
                    SQL += "," & "省令8条 =  '" & Replace(Refer("算定省令", "変更", "NENDO = '" & x1_年度 & "' And TCD = " & x1_都道府県番号 & " And HCD = " & x1_保険者番号, ""), "'", "''") & "'"
                    SQL += "," & "A031 = '" & Replace(y1_A031, "'", "''") & "'"
                    SQL += "," & "A041 = '" & Replace(y1_A041, "'", "''") & "'"
                    SQL += "," & "A051 = '" & Replace(y1_A051, "'", "''") & "'"
                    SQL += "," & "A061 = '" & Replace(y1_A061, "'", "''") & "'"
                    SQL += "," & "A081 = '" & Replace(y1_A081, "'", "''") & "'"
                    SQL += "," & "A091 = '" & Replace(y1_A091, "'", "''") & "'"
                    SQL += "," & "A101 = '" & Replace(y1_A101, "'", "''") & "'"
                    SQL += "," & "A111 = '" & Replace(y1_A111, "'", "''") & "'"
                    SQL += " where PKSEQ = " & dr("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(SQL)
                Loop
            End If
            i = True
            Exit Try
        Catch ex As Exception
            ' Wraps the failure the same way as 変AT更, but with this method's name as the prefix.
            Throw New Exception("変AU更 " & ex.Message, ex)
        Finally
            If dr IsNot Nothing Then dr.Dispose()
        End Try
        Return i
    End Function
End Class
