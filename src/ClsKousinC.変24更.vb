' Recalculates the derived columns of 様式24 rows for one fiscal year and prefecture and writes them
' back one row at a time. 変24更 selects the matching rows and reads the entered amounts from each.
' It pulls further figures from 様式X1, 様式X3 and 様式Y3 through Refer2 and a text value from 算定省令
' through Refer, then issues one UPDATE per row keyed on PKSEQ. It uses the class members
' FiscalYear, PrefectureNumber, InsurerNumber, _database and _commonHelper.
Imports System.Data.Odbc

Partial Public Class ClsKousinC

#Disable Warning BC42105 ' この関数はすべてのコード パスで値を返すとは限りません
#Disable Warning BC42105 ' この関数はすべてのコード パスで値を返すとは限りません
    '
    '   様式24 の内容を更新
    Public Function 変24更(ByVal gikbn1 As Integer) As Boolean
#Enable Warning BC42105 ' 関数がすべてのコード パスで値を返さない場合に発生します
#Enable Warning BC42105 ' 関数がすべてのコード パスで値を返さない場合に発生します
        '
        Dim dr As OdbcDataReader = Nothing
        ' This is True whenever the method returns normally, because every failure leaves through
        ' the rethrow in the Catch block.
        Dim flgOK As Boolean = False
        Dim sql As String
        Dim sqlU As String
        '
        sql = "select "
        ' Each column gets a tb1_ alias, and the reader below fetches values by these alias names,
        ' so an alias and its dr(...) lookup must change together.
        sql = sql + " tb1.PKSEQ as tb1_PKSEQ"
        sql = sql + ",tb1.年度 as tb1_年度"
        sql = sql + ",tb1.都道府県番号 as tb1_都道府県番号"
        sql = sql + ",tb1.保険者番号 as tb1_保険者番号"
        sql = sql + ",tb1.C011 as tb1_C011"
        sql = sql + ",tb1.C012 as tb1_C012"
        sql = sql + ",tb1.C013 as tb1_C013"
        sql = sql + ",tb1.C014 as tb1_C014"
        sql = sql + ",tb1.C015 as tb1_C015"
        sql = sql + ",tb1.C021 as tb1_C021"
        sql = sql + ",tb1.C022 as tb1_C022"
        sql = sql + ",tb1.C023 as tb1_C023"
        sql = sql + ",tb1.C024 as tb1_C024"
        sql = sql + ",tb1.C025 as tb1_C025"
        sql = sql + ",tb1.C032 as tb1_C032"
        sql = sql + ",tb1.C034 as tb1_C034"
        sql = sql + ",tb1.C035 as tb1_C035"
        sql = sql + ",tb1.C041 as tb1_C041"
        sql = sql + ",tb1.C042 as tb1_C042"
        sql = sql + ",tb1.C043 as tb1_C043"
        sql = sql + ",tb1.C044 as tb1_C044"
        sql = sql + ",tb1.C045 as tb1_C045"
        sql = sql + ",tb1.C052 as tb1_C052"
        sql = sql + ",tb1.C052B as tb1_C052B"
        sql = sql + ",tb1.C053 as tb1_C053"
        sql = sql + ",tb1.C058 as tb1_C058"
        sql = sql + ",tb1.C054 as tb1_C054"
        sql = sql + ",tb1.C055 as tb1_C055"
        sql = sql + ",tb1.C061 as tb1_C061"
        sql = sql + ",tb1.C062 as tb1_C062"
        sql = sql + ",tb1.C062B as tb1_C062B"
        sql = sql + ",tb1.C063 as tb1_C063"
        sql = sql + ",tb1.C068 as tb1_C068"
        sql = sql + ",tb1.C064 as tb1_C064"
        sql = sql + ",tb1.C065 as tb1_C065"
        sql = sql + ",tb1.C066 as tb1_C066"
        sql = sql + ",tb1.C067 as tb1_C067"
        sql = sql + ",tb1.C101 as tb1_C101"
        sql = sql + ",tb1.C102 as tb1_C102"
        sql = sql + ",tb1.C103 as tb1_C103"
        sql = sql + ",tb1.C107 as tb1_C107"
        sql = sql + ",tb1.C104 as tb1_C104"
        sql = sql + ",tb1.C108 as tb1_C108"
        sql = sql + ",tb1.C105 as tb1_C105"
        sql = sql + ",tb1.C109 as tb1_C109"
        sql = sql + ",tb1.C110 as tb1_C110"
        sql = sql + ",tb1.C106 as tb1_C106"
        sql = sql + ",tb1.C111 as tb1_C111"
        sql = sql + ",tb1.省令8条 as tb1_省令8条"
        sql = sql + " from 様式24 as tb1"
        '
        sql = sql + "  where tb1.年度 =  '" & FiscalYear & "' " _
            & " and  tb1.都道府県番号 =  " & PrefectureNumber.ToString() & " " _
            & " and  (( " & (gikbn1.ToString) & " = 0" _
            & "  and  tb1.保険者番号 =  " & InsurerNumber.ToString() & ")" _
            & "  or  ( " & (gikbn1.ToString) & "= 1" _
            & "  and   (select SEL from 保険者マスタ where  TCD = tb1.都道府県番号  and  HCD = tb1.保険者番号)  = 1))" _
            & " "
        '
        '   変更日以降の場合に、最新の省令８条を取得する
        Try
            ' gikbn1 is written into the WHERE clause as a literal, so the database compares 0 = 0
            ' or 1 = 1 itself. With 0, only InsurerNumber's row is chosen. With 1, every insurer
            ' whose 保険者マスタ SEL is 1 is chosen. Any other value matches no rows, and the method
            ' still returns True.
            dr = _database.ExecuteSql2(sql)
            If dr.HasRows = True Then
                Do While dr.Read 'データセットからレコードを読込む
                    Dim 年度 As Date
                    Dim 都道府県番号 As Decimal
                    Dim 保険者番号 As Decimal
                    Dim C011 As Decimal
                    Dim C012 As Decimal
                    Dim C014 As Decimal
                    Dim C015 As Decimal
                    Dim C021 As Decimal
                    Dim C022 As Decimal
                    Dim C024 As Decimal
                    Dim C025 As Decimal
                    Dim C032 As Decimal
                    Dim C034 As Decimal
                    Dim C035 As Decimal
                    Dim C055 As Decimal
                    Dim C065 As Decimal
                    Dim C111 As Decimal
                    Dim 高齢受給者 As Decimal
                    Dim 総患者 As Decimal
                    Dim X674 As Decimal
                    Dim C013 As Decimal
                    Dim C023 As Decimal
                    Dim C041 As Decimal
                    Dim C052A As Decimal
                    Dim C052B As Decimal
                    Dim C053 As Decimal
                    Dim C058 As Decimal
                    Dim C054 As Decimal
                    Dim C062 As Decimal
                    Dim C063 As Decimal
                    Dim C066 As Decimal
                    Dim C062B As Decimal
                    Dim C067 As Decimal
                    Dim C068 As Decimal
                    Dim C064 As Decimal
                    Dim C101 As Decimal
                    Dim C102 As Decimal
                    Dim C103 As Decimal
                    Dim C104 As Decimal
                    Dim C107 As Decimal
                    Dim C108 As Decimal
                    Dim C105 As Decimal
                    Dim C109 As Decimal
                    Dim C110 As Decimal

                    年度 = CType(dr("tb1_年度"), Date)
                    都道府県番号 = dr("tb1_都道府県番号")
                    保険者番号 = dr("tb1_保険者番号")
                    ' These are implicit conversions from Object to Decimal, so a NULL column
                    ' (DBNull) throws InvalidCastException, which the Catch block wraps.
                    C011 = dr("tb1_C011")
                    C012 = dr("tb1_C012")
                    C014 = dr("tb1_C014")
                    C015 = dr("tb1_C015")
                    C021 = dr("tb1_C021")
                    C022 = dr("tb1_C022")
                    C024 = dr("tb1_C024")
                    C025 = dr("tb1_C025")
                    C032 = dr("tb1_C032")
                    C034 = dr("tb1_C034")
                    C035 = dr("tb1_C035")
                    C055 = dr("tb1_C055")
                    C065 = dr("tb1_C065")
                    '
                    C111 = _commonHelper.Round(0.8D, 2, enmRoundType.ROUND_OFF)
                    高齢受給者 = Refer2("様式Y3", "Y055", "年度 = '" & 年度 & "' And 都道府県番号 = " & 都道府県番号 & " And 保険者番号 = " & 保険者番号, "")
                    総患者 = Refer2("様式Y3", "Y056", "年度 = '" & 年度 & "' And 都道府県番号 = " & 都道府県番号 & " And 保険者番号 = " & 保険者番号, "")
                    ' The lookups build their conditions from 年度, which the & operator turns into
                    ' text in the current culture's date format.
                    X674 = Refer2("様式X3", "X674", "年度 = '" & 年度 & "' And 都道府県番号 = " & 都道府県番号 & " And 保険者番号 = " & 保険者番号, "")
                    ' This is the residual after the three deductions. For example, C011=1000,
                    ' C012=200, C014=100 and C015=50 give C013=650.
                    C013 = C011 - C012 - C014 - C015
                    C023 = C021 - C022 - C024 - C025
                    C041 = C011 + C021
                    C052A = 高齢受給者 + 総患者
                    ' The expression X074-X174 is passed to Refer2 as its column argument, exactly
                    ' as written.
                    C052B = Refer2("様式X3", "X074-X174", "年度 = '" & 年度 & "' And 都道府県番号 = " & 都道府県番号 & " And 保険者番号 = " & 保険者番号, "")
                    ' The sum of two rounded parts is clamped at zero. For example, 総患者=100,
                    ' C052B=20 and X674=10000 give a round(10)/2=5 deduction, so 115*0.41=47.15
                    ' becomes 47. 高齢受給者=40 gives 16.4, which becomes 16, so C053=63.
                    C053 = If(_commonHelper.Round((総患者 + C052B - _commonHelper.Round(X674 / 1000, 0, enmRoundType.ROUND_OFF) / 2) * 0.41, 0, enmRoundType.ROUND_OFF) + _commonHelper.Round(高齢受給者 * 0.41, 0, enmRoundType.ROUND_OFF) < 0, 0, _commonHelper.Round((総患者 + C052B - _commonHelper.Round(X674 / 1000, 0, enmRoundType.ROUND_OFF) / 2) * 0.41, 0, enmRoundType.ROUND_OFF) + _commonHelper.Round(高齢受給者 * 0.41, 0, enmRoundType.ROUND_OFF))
                    ' This is the same rounded thousands figure that C053 halves, computed again
                    ' on its own.
                    C058 = _commonHelper.Round(X674 / 1000, 0, enmRoundType.ROUND_OFF)
                    C054 = C052A + C052B - C053 - C058
                    ' Each part is converted to thousands and rounded separately before adding.
                    ' For example, 12400 and 3300 give 12 + 3 = 15.
                    C062 = _commonHelper.Round((C012 + C022) / 1000, 0, enmRoundType.ROUND_OFF) + _commonHelper.Round(C032 / 1000, 0, enmRoundType.ROUND_OFF)
                    ' The ratio is rounded to five places before it is multiplied. For example,
                    ' C053=63 and C052A=150 give 0.42, and 0.42*15=6.3 becomes 6. A zero C052A
                    ' yields 0, which avoids a division by zero.
                    C063 = If(C052A = 0, 0, _commonHelper.Round(_commonHelper.Round(C053 / C052A, 5, enmRoundType.ROUND_OFF) * C062, 0, enmRoundType.ROUND_OFF))
                    C066 = If(C052A = 0, 0, _commonHelper.Round(C062 / C052A, 5, enmRoundType.ROUND_DOWN))
                    C062B = _commonHelper.Round(C052B * C066, 0, enmRoundType.ROUND_OFF)
                    ' X044 is looked up twice, once for the zero check and once as the divisor.
                    ' When it is zero, C067 is 0.
                    C067 = If(Refer2("様式X1", "X044", "年度 = '" & 年度 & "' And 都道府県番号 = " & 都道府県番号 & " And 保険者番号 = " & 保険者番号, "") = 0, 0, _commonHelper.Round((C055 + C065) / Refer2("様式X1", "X044", "年度 = '" & 年度 & "' And 都道府県番号 = " & 都道府県番号 & " And 保険者番号 = " & 保険者番号, ""), 5, enmRoundType.ROUND_DOWN))
                    C068 = _commonHelper.Round(X674 / 1000 * C067, 0, enmRoundType.ROUND_OFF)
                    ' C064 can go negative. C101 and C102 below clamp the two totals at zero
                    ' before the ratio is taken.
                    C064 = C062 + C062B - C063 - C068
                    C101 = If(C064 < 0, 0, C064)
                    C102 = If(C054 < 0, 0, C054)
                    ' The ratio is truncated to five places. It is 0 when C102 is 0.
                    C103 = If(C102 <> 0, _commonHelper.Round(C101 / C102, 5, enmRoundType.ROUND_DOWN), 0)
                    ' C104 is the part of the ratio above 0.15, and C107 is the part between 0.14
                    ' and 0.15. For example, C103=0.2 gives C104=0.05 and C107=0.2-0.14-0.05=0.01.
                    ' C103=0.145 gives C104=0 and C107=0.005.
                    C104 = _commonHelper.Round(If(C103 < 0.15, 0, C103 - 0.15), 5, enmRoundType.ROUND_OFF)
                    C107 = _commonHelper.Round(If(C103 < 0.14, 0, C103 - 0.14 - C104), 5, enmRoundType.ROUND_OFF)
                    ' The two ratio bands are turned back into amounts by multiplying with C102
                    ' and truncating. C109 and C110 then take 0.8 of each, and their sum is
                    ' written to C106.
                    C108 = _commonHelper.Round(C102 * C107, 0, enmRoundType.ROUND_DOWN)
                    C105 = _commonHelper.Round(C102 * C104, 0, enmRoundType.ROUND_DOWN)
                    C109 = _commonHelper.Round(C108 * C111, 0, enmRoundType.ROUND_DOWN)
                    C110 = _commonHelper.Round(C105 * 0.8, 0, enmRoundType.ROUND_DOWN)

                    ' Each computed value is embedded as a literal in one UPDATE per row. C042 to
                    ' C045, C061 and C106 are computed inline here and never held in variables.
                    sqlU = "UPDATE 様式24 SET "
                    sqlU = sqlU & " C013 =  " & C013 & ""
                    sqlU = sqlU & ",C023 =  " & C023 & ""
                    sqlU = sqlU & ",C041 =  " & C041 & ""
                    sqlU = sqlU & ",C042 =  " & (C012 + C022 + C032) & ""
                    sqlU = sqlU & ",C043 =  " & (C013 + C023) & ""
                    sqlU = sqlU & ",C044 =  " & (C014 + C024 + C034) & ""
                    sqlU = sqlU & ",C045 =  " & (C015 + C025 + C035) & ""
                    sqlU = sqlU & ",C052 =  " & C052A & ""
                    sqlU = sqlU & ",C052B =  " & C052B & ""
                    sqlU = sqlU & ",C053 =  " & C053 & ""
                    sqlU = sqlU & ",C058 =  " & C058 & ""
                    sqlU = sqlU & ",C054 =  " & C054 & ""
                    ' C061 is C041 in thousands, rounded to zero places.
                    sqlU = sqlU & ",C061 =  " & _commonHelper.Round(C041 / 1000, 0, enmRoundType.ROUND_OFF) & ""
                    sqlU = sqlU & ",C062 =  " & C062 & ""
                    sqlU = sqlU & ",C062B =  " & C062B & ""
                    sqlU = sqlU & ",C063 =  " & C063 & ""
                    sqlU = sqlU & ",C068 =  " & C068 & ""
                    sqlU = sqlU & ",C064 =  " & C064 & ""
                    sqlU = sqlU & ",C066 =  " & C066 & ""
                    sqlU = sqlU & ",C067 =  " & C067 & ""
                    sqlU = sqlU & ",C101 =  " & C101 & ""
                    sqlU = sqlU & ",C102 =  " & C102 & ""
                    sqlU = sqlU & ",C103 =  " & C103 & ""
                    sqlU = sqlU & ",C107 =  " & C107 & ""
                    sqlU = sqlU & ",C104 =  " & C104 & ""
                    sqlU = sqlU & ",C108 =  " & C108 & ""
                    sqlU = sqlU & ",C105 =  " & C105 & ""
                    sqlU = sqlU & ",C109 =  " & C109 & ""
                    sqlU = sqlU & ",C110 =  " & C110 & ""
                    sqlU = sqlU & ",C111 =  " & C111 & ""
                    sqlU = sqlU & ",C106 =  " & (C109 + C110) & ""
                    ' The text from 算定省令 has its single quotes doubled, so it stays inside the
                    ' quoted SQL literal.
                    sqlU = sqlU & ",省令8条 =  '" & Replace(Refer("算定省令", "変更", "NENDO = '" & 年度 & "' And TCD = " & 都道府県番号 & " And HCD = " & 保険者番号, ""), "'", "''") & "'"
                    ' PKSEQ from the current reader row limits the UPDATE to exactly the row just
                    ' read.
                    sqlU += " where PKSEQ = " & dr("tb1_PKSEQ") & ";"
                    ' Each update runs while the reader from the select is still open and
                    ' positioned on the current row.
                    Call _database.ExecuteSql(sqlU)
                Loop
            End If
            flgOK = True
        Catch ex As Exception
            ' The method name is prefixed to the message, and the original exception is kept as
            ' InnerException.
            Throw New Exception("変24更 " & ex.Message, ex)
        Finally
            ' The reader is disposed on both paths. dr stays Nothing if ExecuteSql2 throws, and
            ' this check guards against that.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try
        Return flgOK
    End Function
End Class
