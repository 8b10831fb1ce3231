' Both functions recalculate derived columns on rows of a form table for the class's FiscalYear
' and PrefectureNumber, covering either one insurer or every insurer flagged in 保険者マスタ. Each opens
' a reader with _database.ExecuteSql2 and handles each row in turn. For a row it fetches X024 from
' 様式X1, sums the monthly inpatient amounts, divides by 1000 and rounds, looks up a bracket value,
' keeps the smaller of the two, and writes everything back with one UPDATE keyed by PKSEQ through
' _database.ExecuteSql while the reader is still open. Option Strict Off lets the Object values
' from the reader be assigned straight to Date and Decimal variables.
Option Strict Off
Imports System.Data.Odbc
Imports System.Math
Partial Public Class ClsKousinC

    '*************************************
    ' 更新処理
    Public Function 変0Q更(ByVal gikbn1 As Integer) As Boolean
        Dim dr As OdbcDataReader = Nothing
        Dim res As Boolean = False
        Dim sql As String = "select "
        sql = sql & " tb1.PKSEQ as tb1_PKSEQ" ' 連番
        sql = sql & ",tb1.年度 as tb1_年度"
        sql = sql & ",tb1.都道府県番号 as tb1_都道府県番号"
        sql = sql & ",tb1.保険者番号 as tb1_保険者番号"
        '                   *** 項目 ***
        sql = sql & ",tb1.Q011 as tb1_Q011"
        sql = sql & ",tb1.Q021 as tb1_Q021"
        sql = sql & ",tb1.Q022 as tb1_Q022"
        sql = sql & ",tb1.Q023 as tb1_Q023"
        sql = sql & ",tb1.Q032 as tb1_Q032" '(入院) ９月診療分
        sql = sql & ",tb1.Q042 as tb1_Q042" '(入院) １０月診療分
        sql = sql & ",tb1.Q052 as tb1_Q052" '(入院) １１月診療分
        sql = sql & ",tb1.Q062 as tb1_Q062" '(入院) １２月診療分
        sql = sql & ",tb1.Q072 as tb1_Q072" '(入院) １月診療分
        sql = sql & ",tb1.Q082 as tb1_Q082" '(入院) ２月診療分 
        sql = sql & ",tb1.Q092 as tb1_Q092" '(入院) ３月診療分
        sql = sql & ",tb1.Q102 as tb1_Q102"
        sql = sql & ",tb1.省令8条 as tb1_省令8条" '省令8条
        sql = sql & ",tb1.Q031 as tb1_Q031" '(入院) ４月診療分
        sql = sql & ",tb1.Q041 as tb1_Q041" '(入院) ５月診療分
        sql = sql & ",tb1.Q051 as tb1_Q051" '(入院) ６月診療分
        sql = sql & ",tb1.Q061 as tb1_Q061" '(入院) ７月診療分 
        sql = sql & ",tb1.Q071 as tb1_Q071" '(入院) ８月診療分
        sql = sql & ",tb1.Q081 as tb1_Q081"
        sql = sql & ",tb1.Q091 as tb1_Q091"
        sql = sql & ",tb1.Q101 as tb1_Q101"
        sql = sql & " from 様式Q as tb1"
        ' With gikbn1 = 0 only the row for InsurerNumber matches. With gikbn1 = 1 every row whose
        ' insurer has SEL = 1 in 保険者マスタ for the same TCD/HCD matches. Any other value makes both
        ' branches false, so nothing is updated and the function still returns True.
        sql = sql & "  where tb1.年度 =  '" & FiscalYear & "' " _
                  & " and  tb1.都道府県番号 =  " & PrefectureNumber.ToString & " " _
                  & " and  (( " & gikbn1.ToString & " = 0 " _
                  & " and  tb1.保険者番号 =  " & InsurerNumber.ToString & ")" _
                  & " or  ( " & gikbn1.ToString & "= 1 " _
                  & " and  " _
                  & " (select SEL from 保険者マスタ where " _
                  & " TCD = tb1.都道府県番号 " _
                  & " and  HCD = tb1.保険者番号) " _
                  & " = 1)) "

        Try
            dr = _database.ExecuteSql2(sql)

                If dr.HasRows = True Then
                    While dr.Read
                        ' These implicit conversions throw if a column holds DBNull. The Catch
                        ' below reports that as a failure of the whole run.
                        Dim w_年度 As Date = dr("tb1_年度")
                        Dim w_都道府県番号 As Decimal = dr("tb1_都道府県番号")
                        Dim w_保険者番号 As Decimal = dr("tb1_保険者番号")
                        Dim wq032 As Decimal = dr("tb1_Q032") '(入院) ９月診療分
                        Dim wq042 As Decimal = dr("tb1_Q042") '(入院) １０月診療分
                        Dim wq052 As Decimal = dr("tb1_Q052") '(入院) １１月診療分
                        Dim wq062 As Decimal = dr("tb1_Q062") '(入院) １２月診療分
                        Dim wq072 As Decimal = dr("tb1_Q072") '(入院) １月診療分
                        Dim wq082 As Decimal = dr("tb1_Q082") '(入院) ２月診療分 
                        Dim wq092 As Decimal = dr("tb1_Q092") '(入院) 3月診療分 
                        Dim wq102 As Decimal = dr("tb1_Q102")
                        ' X024 for the same year, prefecture and insurer becomes the new Q011. It
                        ' is also the key for the bracket lookup in W_Q022.
                        Dim W_Q011 As Decimal = Refer2("様式X1", "X024", "年度 = '" & w_年度 & "' And 都道府県番号 = " & w_都道府県番号 & " And 保険者番号 = " & w_保険者番号, "")
                        ' The eight amounts Q032 to Q102 are summed and scaled to thousands, then
                        ' rounded to zero decimals with the ROUND_OFF mode. For example, a sum of
                        ' 1,234,567 gives 1234.567 before rounding to a whole number.
                        Dim W_Q021 As Decimal = _commonHelper.Round((wq032 + wq042 + wq052 + _
                        wq062 + wq072 + wq082 + _
                        wq092 + wq102) / 1000, 0, enmRoundType.ROUND_OFF)
                        ' The bracket table is consulted only when W_Q021 is positive, and zero is
                        ' used otherwise. The matching row is the one whose inclusive SH..EH range
                        ' contains W_Q011 for the same NENDO.
                        Dim W_Q022 As Decimal = If(W_Q021 > 0, Refer2("様式QTBL01", "TBL01", CStr(W_Q011) & " >= SH And " & CStr(W_Q011) & " <= EH And NENDO = '" & w_年度 & "'", ""), Decimal.Zero)
                        ' The text columns are rewritten with their current values. NULL becomes
                        ' an empty string, and each single quote is doubled so the value fits
                        ' inside the quoted SQL literal built below.
                        Dim q031Checked As String = Replace(If(IsDBNull(dr("tb1_Q031")), "", dr("tb1_Q031")), "'", "''")
                        Dim q041Checked As String = Replace(If(IsDBNull(dr("tb1_Q041")), "", dr("tb1_Q041")), "'", "''")
                        Dim q051Checked As String = Replace(If(IsDBNull(dr("tb1_Q051")), "", dr("tb1_Q051")), "'", "''")
                        Dim q061Checked As String = Replace(If(IsDBNull(dr("tb1_Q061")), "", dr("tb1_Q061")), "'", "''")
                        Dim q071Checked As String = Replace(If(IsDBNull(dr("tb1_Q071")), "", dr("tb1_Q071")), "'", "''")
                        Dim q081Checked As String = Replace(If(IsDBNull(dr("tb1_Q081")), "", dr("tb1_Q081")), "'", "''")
                        Dim q091Checked As String = Replace(If(IsDBNull(dr("tb1_Q091")), "", dr("tb1_Q091")), "'", "''")
                        Dim q101Checked As String = Replace(If(IsDBNull(dr("tb1_Q101")), "", dr("tb1_Q101")), "'", "''")

                        sql = "UPDATE 様式Q SET "
                        sql = sql & " Q011 =  " & W_Q011 & ""
                        sql = sql & ",Q021 =  " & W_Q021 & ""
                        sql = sql & ",Q022 =  " & W_Q022 & ""
                        ' Q023 is the smaller of Q021 and Q022. For example, Q021 = 1235 and Q022
                        ' = 800 give 800. If Q021 is 0, then Q022 is 0, so Q023 is 0.
                        sql = sql & ",Q023 =  " & If(W_Q021 >= W_Q022, W_Q022, W_Q021)
                        ' 省令8条 is replaced by the 変更 value from 算定省令 for the same year and
                        ' prefecture/insurer codes. Its quotes are doubled like the text columns.
                        sql = sql & ",省令8条 =  '" & Replace(Refer("算定省令", "変更", "NENDO = '" & w_年度 & "' And TCD = " & w_都道府県番号 & " And HCD = " & w_保険者番号, ""), "'", "''") & "'" '省令8条
                        sql = sql & ",Q031 = '" & q031Checked & "'"
                        sql = sql & ",Q041 = '" & q041Checked & "'"
                        sql = sql & ",Q051 = '" & q051Checked & "'"
                        sql = sql & ",Q061 = '" & q061Checked & "'"
                        sql = sql & ",Q071 = '" & q071Checked & "'"
                        sql = sql & ",Q081 = '" & q081Checked & "'"
                        sql = sql & ",Q091 = '" & q091Checked & "'"
                        sql = sql & ",Q101 = '" & q101Checked & "'"
                        ' PKSEQ from the reader row limits the UPDATE to exactly the row being
                        ' processed.
                        sql += " where PKSEQ = " & dr("tb1_PKSEQ") & ";"

                        ' One UPDATE runs per row inside the read loop. If any row fails, the loop
                        ' stops, but rows already written keep their new values because nothing
                        ' here wraps the loop in a transaction.
                        Call _database.ExecuteSql(sql)
                    End While
                End If
                ' True is set even when no rows matched. Every failure leaves through the Catch,
                ' so a caller never sees False returned.
                res = True
        Catch ex As Exception
            ' The function name is prefixed to the message and the original exception is kept as
            ' InnerException.
            Throw New Exception("変0Q更 " & ex.Message, ex)
        Finally
            ' The reader is disposed on both the success and the failure path.
            If dr IsNot Nothing Then dr.Dispose()
        End Try
        Return res
    End Function

    ' 更新処理
    Public Function 変0U更(ByVal gikbn1 As Integer) As Boolean
        Dim dr As OdbcDataReader = Nothing
        Dim res As Boolean = False
        Dim sql As String = "select "
        sql = sql & " tb1.PKSEQ as tb1_PKSEQ" ' 連番
        sql = sql & ",tb1.年度 as tb1_年度"
        sql = sql & ",tb1.都道府県番号 as tb1_都道府県番号"
        sql = sql & ",tb1.保険者番号 as tb1_保険者番号"
        '                   *** 項目 ***
        sql = sql & ",tb1.A011 as tb1_A011"
        sql = sql & ",tb1.A021 as tb1_A021"
        sql = sql & ",tb1.A022 as tb1_A022"
        sql = sql & ",tb1.A023 as tb1_A023"
        sql = sql & ",tb1.A032 as tb1_A032" '(入院) ９月診療分
        sql = sql & ",tb1.A042 as tb1_A042" '(入院) １０月診療分
        sql = sql & ",tb1.A052 as tb1_A052" '(入院) １１月診療分
        sql = sql & ",tb1.A062 as tb1_A062" '(入院) １２月診療分
        sql = sql & ",tb1.A072 as tb1_A072" '(入院) １月診療分
        sql = sql & ",tb1.A082 as tb1_A082" '(入院) ２月診療分 
        sql = sql & ",tb1.省令8条 as tb1_省令8条" '省令8条
        sql = sql & ",tb1.A031 as tb1_A031" '(入院) ４月診療分
        sql = sql & ",tb1.A041 as tb1_A041" '(入院) ５月診療分
        sql = sql & ",tb1.A051 as tb1_A051" '(入院) ６月診療分
        sql = sql & ",tb1.A061 as tb1_A061" '(入院) ７月診療分 
        sql = sql & ",tb1.A071 as tb1_A071" '(入院) ８月診療分
        sql = sql & ",tb1.A081 as tb1_A081" '(入院) ９月診療分
        sql = sql & " from 様式U as tb1"
        ' The gikbn1 filter works as in 変0Q更: 0 selects InsurerNumber's row, 1 selects rows
        ' flagged SEL = 1, and other values select nothing.
        sql = sql & "  where tb1.年度 =  '" & FiscalYear & "' " _
                  & " and  tb1.都道府県番号 =  " & PrefectureNumber.ToString & " " _
                  & " and  (( " & gikbn1.ToString & " = 0 " _
                  & " and  tb1.保険者番号 =  " & InsurerNumber.ToString & ")" _
                  & " or  ( " & gikbn1.ToString & "= 1 " _
                  & " and  " _
                  & " (select SEL from 保険者マスタ where " _
                  & " TCD = tb1.都道府県番号 " _
                  & " and  HCD = tb1.保険者番号) " _
                  & " = 1)) "

        Try
            dr = _database.ExecuteSql2(sql)

                If dr.HasRows = True Then
                    While dr.Read
                        Dim w_年度 As Date = dr("tb1_年度")
                        Dim w_都道府県番号 As Decimal = dr("tb1_都道府県番号")
                        Dim w_保険者番号 As Decimal = dr("tb1_保険者番号")
                        Dim wa032 As Decimal = dr("tb1_A032") '(入院) ９月診療分
                        Dim wa042 As Decimal = dr("tb1_A042") '(入院) １０月診療分
                        Dim wa052 As Decimal = dr("tb1_A052") '(入院) １１月診療分
                        Dim wa062 As Decimal = dr("tb1_A062") '(入院) １２月診療分
                        Dim wa072 As Decimal = dr("tb1_A072") '(入院) １月診療分
                        Dim wa082 As Decimal = dr("tb1_A082") '(入院) ２月診療分 
                        ' The 様式X1 value is shared with 変0Q更, so both forms get the same figure in
                        ' their 011 column for a given insurer.
                        Dim W_A011 As Decimal = Refer2("様式X1", "X024", "年度 = '" & w_年度 & "' And 都道府県番号 = " & w_都道府県番号 & " And 保険者番号 = " & w_保険者番号, "")
                        ' For example, monthly amounts totalling 654,321 give 654.321 before
                        ' rounding to a whole number for A021.
                        Dim W_A021 As Decimal = _commonHelper.Round((wa032 + wa042 + wa052 + _
                            wa062 + wa072 + wa082) / 1000, 0, enmRoundType.ROUND_OFF)
                        ' A zero or negative A021 skips the range lookup and forces A022 to zero.
                        Dim W_A022 As Decimal = If(W_A021 > 0, Refer2("様式UTBL01", "TBL01", CStr(W_A011) & " >= SH And " & CStr(W_A011) & " <= EH And NENDO = '" & w_年度 & "'", ""), Decimal.Zero)
                        ' As in 変0Q更, NULL text becomes an empty string and quotes are doubled
                        ' before the value is embedded in the UPDATE.
                        Dim a031Checked As String = Replace(If(IsDBNull(dr("tb1_A031")), "", dr("tb1_A031")), "'", "''")
                        Dim a041Checked As String = Replace(If(IsDBNull(dr("tb1_A041")), "", dr("tb1_A041")), "'", "''")
                        Dim a051Checked As String = Replace(If(IsDBNull(dr("tb1_A051")), "", dr("tb1_A051")), "'", "''")
                        Dim a061Checked As String = Replace(If(IsDBNull(dr("tb1_A061")), "", dr("tb1_A061")), "'", "''")
                        Dim a071Checked As String = Replace(If(IsDBNull(dr("tb1_A071")), "", dr("tb1_A071")), "'", "''")
                        Dim a081Checked As String = Replace(If(IsDBNull(dr("tb1_A081")), "", dr("tb1_A081")), "'", "''")

                        sql = "UPDATE 様式U SET "
                        sql = sql & " A011 =  " & W_A011 & ""
                        sql = sql & ",A021 =  " & W_A021 & ""
                        sql = sql & ",A022 =  " & W_A022 & ""
                        ' A023 takes the lesser of A021 and A022. When they are equal, A022 is
                        ' chosen, which gives the same number.
                        sql = sql & ",A023 =  " & If(W_A021 >= W_A022, W_A022, W_A021)
                        sql = sql & ",省令8条 =  '" & Replace(Refer("算定省令", "変更", "NENDO = '" & w_年度 & "' And TCD = " & w_都道府県番号 & " And HCD = " & w_保険者番号, ""), "'", "''") & "'" '省令8条
                        sql = sql & ",A031 = '" & a031Checked & "'"
                        sql = sql & ",A041 = '" & a041Checked & "'"
                        sql = sql & ",A051 = '" & a051Checked & "'"
                        sql = sql & ",A061 = '" & a061Checked & "'"
                        sql = sql & ",A071 = '" & a071Checked & "'"
                        sql = sql & ",A081 = '" & a081Checked & "'"
                        ' The UPDATE targets the current reader row by PKSEQ and is issued while
                        ' the reader is still open.
                        sql += " where PKSEQ = " & dr("tb1_PKSEQ") & ";"

                        Call _database.ExecuteSql(sql)
                    End While
                End If
                ' Reaching this line means every selected row was updated, including the case
                ' where there were none.
                res = True
        Catch ex As Exception

            ' Any failure from the lookups, the conversions or an UPDATE is rethrown with the
            ' function name, so the caller can tell which form failed.
            Throw New Exception("変0U更 " & ex.Message, ex)
        Finally
            ' Disposing in Finally releases the reader even when an UPDATE inside the loop throws.
            If dr IsNot Nothing Then dr.Dispose()
        End Try
        Return res
    End Function


End Class
