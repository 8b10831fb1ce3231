' Recomputes the derived columns of the 様式42 rows for one fiscal year and prefecture, either for a
' single insurer or for every insurer flagged in 保険者マスタ, and writes them back. Rows are read
' through an ODBC reader and combined with a total fetched from 様式3 through Refer2. The arithmetic
' then runs, and one UPDATE per row is issued, keyed by PKSEQ, which also stores text fetched from
' 算定省令 through Refer. FiscalYear, PrefectureNumber, InsurerNumber, _database and _commonHelper are
' shared members of the partial class. The method either returns True or throws.
Imports System.Data.Odbc

Partial Public Class ClsKousinC

#Region "計算"

#Region "['18] 様式42の更新"
    ''' <summary>
    ''' gikbn1 picks the scope. With 0, only the row of InsurerNumber is used. With 1, every insurer
    ''' whose 保険者マスタ row has SEL = 1 is used. Any other value satisfies neither branch of the where
    ''' clause, so no rows match.
    ''' </summary>
    Public Function 変42更(gikbn1 As Integer) As Boolean

        Dim rs As OdbcDataReader = Nothing

        変42更 = False
        Dim SQL As String
        SQL = "select "
        SQL = SQL & " tb1.PKSEQ as tb1_PKSEQ"
        SQL = SQL & ",tb1.年度 as tb1_年度"
        SQL = SQL & ",tb1.都道府県番号 as tb1_都道府県番号"
        SQL = SQL & ",tb1.保険者番号 as tb1_保険者番号"
        SQL = SQL & ",tb1.A1011 as tb1_A1011"
        SQL = SQL & ",tb1.A1012 as tb1_A1012"
        SQL = SQL & ",tb1.A1013 as tb1_A1013"
        SQL = SQL & ",tb1.A1014 as tb1_A1014"
        SQL = SQL & ",tb1.A1021 as tb1_A1021"
        SQL = SQL & ",tb1.A1022 as tb1_A1022"
        SQL = SQL & ",tb1.A1023 as tb1_A1023"
        SQL = SQL & ",tb1.A1024 as tb1_A1024"
        SQL = SQL & ",tb1.A1031 as tb1_A1031"
        SQL = SQL & ",tb1.A1032 as tb1_A1032"
        SQL = SQL & ",tb1.A1033 as tb1_A1033"
        SQL = SQL & ",tb1.A1034 as tb1_A1034"
        SQL = SQL & ",tb1.A1041 as tb1_A1041"
        SQL = SQL & ",tb1.A1042 as tb1_A1042"
        SQL = SQL & ",tb1.A1043 as tb1_A1043"
        SQL = SQL & ",tb1.A1044 as tb1_A1044"
        SQL = SQL & ",tb1.A1101 as tb1_A1101"
        SQL = SQL & ",tb1.A1102 as tb1_A1102"
        SQL = SQL & ",tb1.A1103 as tb1_A1103"
        SQL = SQL & ",tb1.A1104 as tb1_A1104"
        SQL = SQL & ",tb1.A1051 as tb1_A1051"
        SQL = SQL & ",tb1.A1052 as tb1_A1052"
        SQL = SQL & ",tb1.A1053 as tb1_A1053"
        SQL = SQL & ",tb1.A1054 as tb1_A1054"
        SQL = SQL & ",tb1.A1061 as tb1_A1061"
        SQL = SQL & ",tb1.A1062 as tb1_A1062"
        SQL = SQL & ",tb1.A1063 as tb1_A1063"
        SQL = SQL & ",tb1.A1064 as tb1_A1064"
        SQL = SQL & ",tb1.A1071 as tb1_A1071"
        SQL = SQL & ",tb1.A1072 as tb1_A1072"
        SQL = SQL & ",tb1.A1073 as tb1_A1073"
        SQL = SQL & ",tb1.A1074 as tb1_A1074"
        SQL = SQL & ",tb1.A1081 as tb1_A1081"
        SQL = SQL & ",tb1.A1082 as tb1_A1082"
        SQL = SQL & ",tb1.A1083 as tb1_A1083"
        SQL = SQL & ",tb1.A1084 as tb1_A1084"
        SQL = SQL & ",tb1.A1092 as tb1_A1092"
        SQL = SQL & ",tb1.A1094 as tb1_A1094"
        SQL = SQL & ",tb1.A1132 as tb1_A1132"
        SQL = SQL & ",tb1.A1134 as tb1_A1134"
        SQL = SQL & ",tb1.A1142 as tb1_A1142"
        SQL = SQL & ",tb1.A1144 as tb1_A1144"
        SQL = SQL & ",tb1.A1152 as tb1_A1152"
        SQL = SQL & ",tb1.A1154 as tb1_A1154"
        SQL = SQL & ",tb1.A1164 as tb1_A1164"
        SQL = SQL & ",tb1.A1172 as tb1_A1172"
        SQL = SQL & ",tb1.A1174 as tb1_A1174"
        SQL = SQL & ",tb1.A1182 as tb1_A1182"
        SQL = SQL & ",tb1.A1184 as tb1_A1184"
        SQL = SQL & ",tb1.A1194 as tb1_A1194"
        SQL = SQL & ",tb1.A1201 as tb1_A1201"
        SQL = SQL & ",tb1.A1202 as tb1_A1202"
        SQL = SQL & ",tb1.A1203 as tb1_A1203"
        SQL = SQL & ",tb1.省令8条 as tb1_省令8条"
        SQL = SQL & " from 様式42 as tb1"
        ' The scope test is built from literals. For gikbn1 = 0 the text becomes "(( 0 = 0 and
        ' tb1.保険者番号 = N) or ( 0= 1 and ...))", so the second branch is always false. The year is
        ' quoted as a string, while the prefecture and insurer numbers are inserted unquoted.
        SQL = SQL & "  where tb1.年度 =  '" & FiscalYear & "' " & " and " & " tb1.都道府県番号 =  " & PrefectureNumber.ToString & "  and " & " (( " & gikbn1.ToString & " = 0 " & " and " & " tb1.保険者番号 =  " & InsurerNumber.ToString & ") " & " or " & " ( " & gikbn1.ToString & "= 1 " & " and " & " " & " (select SEL from 保険者マスタ where " & " TCD = tb1.都道府県番号 " & " and " & " HCD = tb1.保険者番号) " & " = 1)) "
        Try
            rs = _database.ExecuteSql2(SQL)

            ' When no row matches, nothing is updated and the method still reports True.
            If rs.HasRows = True Then
                While rs.Read
                    ' 年度 is held as a Date and later concatenated into lookup conditions, so its
                    ' text form follows the language's Date-to-String conversion.
                    Dim 年度 As Date = rs("tb1_年度")
                    Dim 都道府県 As Decimal = rs("tb1_都道府県番号")
                    Dim 保険者 As Decimal = rs("tb1_保険者番号")
                    Dim A区分数1 As Decimal = rs("tb1_A1022")
                    Dim A給付額1 As Decimal = rs("tb1_A1024")
                    Dim A区分数2 As Decimal = rs("tb1_A1032")
                    Dim A給付額2 As Decimal = rs("tb1_A1034")
                    Dim A区分数3 As Decimal = rs("tb1_A1042")
                    Dim A給付額3 As Decimal = rs("tb1_A1044")
                    Dim A特例点数 As Decimal = rs("tb1_A1102")
                    Dim A特例給付額 As Decimal = rs("tb1_A1104")
                    Dim A再掲1区分数 As Decimal = rs("tb1_A1052")
                    Dim A再掲1給付額 As Decimal = rs("tb1_A1054")
                    Dim A再掲2区分数 As Decimal = rs("tb1_A1062")
                    Dim A再掲2給付額 As Decimal = rs("tb1_A1064")
                    Dim A再掲3区分数 As Decimal = rs("tb1_A1072")
                    Dim A再掲3給付額 As Decimal = rs("tb1_A1074")
                    Dim A再掲4区分数 As Decimal = rs("tb1_A1082")
                    Dim A再掲4給付額 As Decimal = rs("tb1_A1084")
                    Dim A総費用額 As Decimal = _commonHelper.Round(rs("tb1_A1132"), 2, enmRoundType.ROUND_OFF)
                    Dim A保険者負担額 As Decimal = _commonHelper.Round(rs("tb1_A1134"), 12, enmRoundType.ROUND_OFF)
                    Dim A総報酬額 As Decimal = rs("tb1_A1142")
                    Dim A一報酬負担限度額 As Decimal = rs("tb1_A1144")
                    Dim A一般総報酬額 As Decimal = rs("tb1_A1152")
                    Dim A一般医保負担額 As Decimal = rs("tb1_A1154")
                    Dim A第3号率 As Decimal = rs("tb1_A1201")

                    ' A048 from 様式3 for the same year, prefecture and insurer is used only as the
                    ' divisor of A定額比 below.
                    Dim A定率定額計1 As Decimal = Refer2("様式3", "A048", "年度 = '" & 年度 & "' And 都道府県番号 = " & 都道府県 &
                                                          " And 保険者番号 = " & 保険者, "")

                    ' Signs alternate across the parts. For example, counts 10, 5, 3, special 2
                    ' and restated 4, 1, 2, 1 give 10+5-3+2+4-1+2-1 = 18.
                    Dim A一般給付区分数 As Decimal = A区分数1 + A区分数2 - A区分数3 + A特例点数 + A再掲1区分数 - A再掲2区分数 + A再掲3区分数 - A再掲4区分数
                    Dim A一般国庫負担増額 As Decimal = A給付額1 + A給付額2 - A給付額3 + A特例給付額 + A再掲1給付額 - A再掲2給付額 + A再掲3給付額 - A再掲4給付額

                    ' A zero denominator yields 0 instead of a division error, and the ratio is
                    ' rounded to three places.
                    Dim A3号該当被保者比 As Decimal = _commonHelper.Round(If(A一般総報酬額 = 0, 0, A一般医保負担額 / A一般総報酬額), 3, enmRoundType.ROUND_OFF)
                    ' Worked example: 総報酬額 2, limit 100, 総費用額 1000 and 保険者負担額 50. That gives
                    ' 380000 - 100000 = 280000, then /50 = 5600, /1000 = 5.6, rounded down to 5. A
                    ' zero 保険者負担額 gives 0.
                    Dim A一般国庫負担額 As Decimal = If(A保険者負担額 = 0, 0, _commonHelper.Round(((190000 * A総報酬額 - _commonHelper.Round(A一報酬負担限度額 * A総費用額, 0, enmRoundType.ROUND_DOWN)) / A保険者負担額) / 1000, 0, enmRoundType.ROUND_DOWN))
                    Dim A一般医保負担増額 As Decimal = A一般総報酬額 - A一般国庫負担額
                    Dim A一般医保増額 As Decimal = _commonHelper.Round(A一般医保負担増額 * A3号該当被保者比, 0, enmRoundType.ROUND_OFF)
                    Dim A定額相当額 As Decimal = A一般国庫負担増額 - A一般医保増額

                    ' Example: (18 - 8) * 1000 / 40 = 250. A zero A定率定額計1 gives 0.
                    Dim A定額比 As Decimal = _commonHelper.Round(If(A定率定額計1 = 0, 0, (A一般給付区分数 - A一般国庫負担増額) * 1000 / A定率定額計1), 0, enmRoundType.ROUND_OFF)
                    SQL = "UPDATE 様式42 SET "
                    SQL = SQL & " A1092 =  " & A一般給付区分数
                    SQL = SQL & ",A1094 =  " & A一般国庫負担増額
                    SQL = SQL & ",A1164 =  " & A3号該当被保者比
                    SQL = SQL & ",A1172 =  " & A一般国庫負担額
                    SQL = SQL & ",A1174 =  " & A定額相当額
                    SQL = SQL & ",A1182 =  " & A一般医保負担増額
                    SQL = SQL & ",A1184 =  " & A一般医保増額
                    ' A1194 is forced to 0 when either source amount is zero. Otherwise it is the
                    ' count less the fixed-amount equivalent and the insurance increase.
                    If A総費用額 = 0 Or A保険者負担額 = 0 Then
                        SQL = SQL & ",A1194 =  " & 0
                    Else
                        SQL = SQL & ",A1194 =  " & (A一般給付区分数 - A定額相当額 - A一般医保負担増額)
                    End If
                    SQL = SQL & ",A1202 =  " & A定額比
                    ' A1203 divides A定額比 by the third-category rate, rounding down to two places,
                    ' and gives 0 when the rate is 0.
                    SQL = SQL & ",A1203 =  " & If(A第3号率 = 0, 0, _commonHelper.Round(A定額比 / A第3号率, 2, enmRoundType.ROUND_DOWN))
                    ' Single quotes in the looked-up text are doubled so the value stays inside
                    ' the SQL literal.
                    SQL = SQL & ",省令8条 =  " & "'" & Replace(Refer("算定省令", "変更", "NENDO = '" & 年度 & "' And TCD = " & 都道府県 & " And HCD = " & 保険者, ""), "'", "''") & "'"
                    ' PKSEQ from the current reader row targets exactly the row just read.
                    SQL += " where PKSEQ = " & rs("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(SQL)
                End While
            End If
            変42更 = True
            Exit Function
        Catch ex As Exception
            ' The original exception is kept as the inner exception, and its message is prefixed
            ' with the method name.
            Throw New Exception("変42更 " & ex.Message, ex)
        Finally
            ' The Finally block runs after both Exit Function and a rethrow, so the reader is
            ' disposed on every path.
            If rs IsNot Nothing Then
                rs.Dispose()
            End If

        End Try
    End Function
#End Region

#End Region

End Class
