' Recomputes the derived figures of the 様式AP3 rows for the current fiscal year and prefecture,
' then writes them back one row at a time. A single select picks either the one insurer in
' InsurerNumber or every insurer flagged SEL = 1 in 保険者マスタ, depending on gikbn1. For each row
' read, further inputs come from other forms through Refer2 and Refer, and each later value builds
' on earlier ones. One UPDATE keyed by PKSEQ is then issued through _database. The method returns
' True once all rows are done and rethrows any failure with its own name prefixed.
Option Strict Off
Option Explicit On

Imports System.Data.Odbc
Imports Microsoft.VisualBasic.FileIO
Imports System.Math

Partial Public Class ClsKousinC

    ''' <summary>
    ''' gikbn1 selects the scope: 0 for the single insurer in InsurerNumber, 1 for all insurers with
    ''' SEL = 1. Any other value matches no rows, and the method still returns True. Option Strict
    ''' Off lets the untyped reader values convert implicitly to Decimal and Date below.
    ''' </summary>
    Public Function 変AP3更(gikbn1 As Integer) As Boolean

        Dim dr As OdbcDataReader = Nothing
        Dim r As Boolean = False    'リターンコード

        Dim SQL As String = "select "
        SQL = SQL & " tb1.PKSEQ as tb1_PKSEQ"
        SQL = SQL & ",tb1.年度 as tb1_年度"
        SQL = SQL & ",tb1.都道府県番号 as tb1_都道府県番号"
        SQL = SQL & ",tb1.保険者番号 as tb1_保険者番号"
        SQL = SQL & ",tb1.A011 as tb1_A011"
        SQL = SQL & ",tb1.A012 as tb1_A012"
        SQL = SQL & ",tb1.A013 as tb1_A013"
        SQL = SQL & ",tb1.A014 as tb1_A014"
        SQL = SQL & ",tb1.A171 as tb1_A171"
        SQL = SQL & ",tb1.A172 as tb1_A172"
        SQL = SQL & ",tb1.A181 as tb1_A181"
        SQL = SQL & ",tb1.A182 as tb1_A182"
        SQL = SQL & ",tb1.A191 as tb1_A191"
        SQL = SQL & ",tb1.A192 as tb1_A192"
        SQL = SQL & ",tb1.A193 as tb1_A193"
        SQL = SQL & ",tb1.A194 as tb1_A194"
        SQL = SQL & ",tb1.A033 as tb1_A033"
        SQL = SQL & ",tb1.A034 as tb1_A034"
        SQL = SQL & ",tb1.A035 as tb1_A035"
        SQL = SQL & ",tb1.A195 as tb1_A195"
        SQL = SQL & ",tb1.A036 as tb1_A036"
        SQL = SQL & ",tb1.A041 as tb1_A041"
        SQL = SQL & ",tb1.A042 as tb1_A042"
        SQL = SQL & ",tb1.A043 as tb1_A043"
        SQL = SQL & ",tb1.A044 as tb1_A044"
        SQL = SQL & ",tb1.A052 as tb1_A052"
        SQL = SQL & ",tb1.A062 as tb1_A062"
        SQL = SQL & ",tb1.A072 as tb1_A072"
        SQL = SQL & ",tb1.A082 as tb1_A082"
        SQL = SQL & ",tb1.A097 as tb1_A097"
        SQL = SQL & ",tb1.A098 as tb1_A098"
        SQL = SQL & ",tb1.A107 as tb1_A107"
        SQL = SQL & ",tb1.A108 as tb1_A108"
        SQL = SQL & ",tb1.A137 as tb1_A137"
        SQL = SQL & ",tb1.A138 as tb1_A138"
        SQL = SQL & ",tb1.A142 as tb1_A142"
        SQL = SQL & ",tb1.A151 as tb1_A151"
        SQL = SQL & ",tb1.入力フラグ01 as tb1_入力フラグ01"
        SQL = SQL & ",tb1.省令8条 as tb1_省令8条"
        SQL = SQL & ",tb1.A051 as tb1_A051"
        SQL = SQL & ",tb1.A061 as tb1_A061"
        SQL = SQL & ",tb1.A071 as tb1_A071"
        SQL = SQL & ",tb1.A081 as tb1_A081"
        SQL = SQL & ",tb1.A099 as tb1_A099"
        SQL = SQL & ",tb1.A109 as tb1_A109"
        SQL = SQL & ",tb1.A139 as tb1_A139"
        SQL = SQL & ",tb1.A100 as tb1_A100"
        SQL = SQL & ",tb1.A110 as tb1_A110"
        SQL = SQL & ",tb1.A140 as tb1_A140"
        SQL = SQL & ",tb1.A101 as tb1_A101"
        SQL = SQL & ",tb1.A111 as tb1_A111"
        SQL = SQL & ",tb1.A141 as tb1_A141"
        SQL = SQL & " from 様式AP3 as tb1"
        ' Both scopes are written into one WHERE as literal comparisons of gikbn1, so the database
        ' decides which branch applies.
        SQL += " " & " where tb1.年度 =  '" & FiscalYear & "' " & _
                        " and  tb1.都道府県番号 =  " & PrefectureNumber.ToString & " " & _
                        " and  (( " & gikbn1.ToString & " = 0  and  tb1.保険者番号 =  " & InsurerNumber.ToString & ")" & _
                        " or  ( " & gikbn1.ToString & "= 1  and   (select SEL from 保険者マスタ where  TCD = tb1.都道府県番号  and  HCD = tb1.保険者番号)  = 1)) "
        Try
            dr = _database.ExecuteSql2(SQL)

            ' With no matching rows the loop is skipped and r still becomes True.
            If dr.HasRows Then
                While dr.Read
                    '変数
                    Dim v年度 As Date
                    Dim v都道府県番号, v保険者番号 As Decimal
                    Dim vA012, vA013, vA014 As Decimal       '給付コード
                    Dim vA181, vA182 As Decimal     '指標値
                    Dim vA052, vA062, vA072, vA082 As Decimal       '被保険者数 
                    Dim vA097, vA098, vA107, vA108 As Decimal       '居宅介護支援介護費の費用額
                    Dim vA137, vA138, vA099, vA109 As Decimal       '介護予防支援介護予防費の費用額
                    Dim vA139, vA100, vA110, vA140 As Decimal
                    Dim vA101, vA111, vA141 As Decimal

                    '次データへセット
                    v年度 = dr("tb1_年度")
                    v都道府県番号 = dr("tb1_都道府県番号")
                    v保険者番号 = dr("tb1_保険者番号")
                    '次データへセット
                    vA012 = dr("tb1_A012")
                    vA013 = dr("tb1_A013")
                    vA014 = dr("tb1_A014")
                    ' The two indicator values are rounded to 3 places before use, so the rates
                    ' below divide already-rounded figures.
                    vA181 = _commonHelper.Round(dr("tb1_A181"), 3, enmRoundType.ROUND_OFF)
                    vA182 = _commonHelper.Round(dr("tb1_A182"), 3, enmRoundType.ROUND_OFF)
                    vA052 = dr("tb1_A052")
                    vA062 = dr("tb1_A062")
                    vA072 = dr("tb1_A072")
                    vA082 = dr("tb1_A082")
                    vA097 = dr("tb1_A097")
                    vA098 = dr("tb1_A098")
                    vA107 = dr("tb1_A107")
                    vA108 = dr("tb1_A108")
                    vA137 = dr("tb1_A137")
                    vA138 = dr("tb1_A138")
                    vA099 = dr("tb1_A099")
                    vA109 = dr("tb1_A109")
                    vA139 = dr("tb1_A139")
                    vA100 = dr("tb1_A100")
                    vA110 = dr("tb1_A110")
                    vA140 = dr("tb1_A140")
                    vA101 = dr("tb1_A101")
                    vA111 = dr("tb1_A111")
                    vA141 = dr("tb1_A141")

                    Dim vA011 As Decimal = Refer2("様式X1", "X064X", "年度 = '" & v年度 & "' And 都道府県番号 = " & v都道府県番号 & " And 保険者番号 = " & v保険者番号, "")    '第1号保険者数(人) ＜X1_集計 64X＞  
                    ' Fixed inputs, rounded to 3 places like the indicators divided by them.
                    Dim vA171 As Decimal = _commonHelper.Round(205.571D, 3, enmRoundType.ROUND_OFF)   '全国第1号保険者数(千人)  
                    Dim vA172 As Decimal = _commonHelper.Round(211.46D, 3, enmRoundType.ROUND_OFF)   '全国第2号被保険者数(千人)  
                    ' Each rate is the row's indicator over the fixed figure, rounded to 4 places.
                    ' The zero guard prevents a Decimal divide-by-zero exception.
                    Dim vA191 As Decimal = _commonHelper.Round(If(vA171 = 0, 0, vA181 / vA171), 4, enmRoundType.ROUND_OFF)    '全国標準第1号交付率  
                    Dim vA192 As Decimal = _commonHelper.Round(If(vA172 = 0, 0, vA182 / vA172), 4, enmRoundType.ROUND_OFF)   '全国標準第2号交付率  
                    ' Ratio of 様式Y3 Y056 to 様式X1 X044 for the same year, prefecture and insurer,
                    ' or 0 when X044 is 0; e.g. 120 / 400 = 0.3.
                    Dim vA193 As Decimal = _commonHelper.Round(If(Refer2("様式X1", "X044", "年度 = '" & v年度 & "' And 都道府県番号 = " & v都道府県番号 & " And 保険者番号 = " & v保険者番号, "") = 0, 0, Refer2("様式Y3", "Y056", "年度 = '" & v年度 & "' And 都道府県番号 = " & v都道府県番号 & " And 保険者番号 = " & v保険者番号, "") / Refer2("様式X1", "X044", "年度 = '" & v年度 & "' And 都道府県番号 = " & v都道府県番号 & " And 保険者番号 = " & v保険者番号, "")), 3, enmRoundType.ROUND_OFF)  '第1号保険者の割合  
                    Dim vA194 As Decimal = _commonHelper.Round(vA172 * 1.4292346504384796 * (vA191 + vA192) / 2, 3, enmRoundType.ROUND_OFF)   '特別交付金所要見込額  
                    ' The base is the smaller of A014 and X044. Half of (A193 − A194) times that
                    ' base is truncated to whole yen; e.g. A014 = 500, X044 = 300, A193 − A194 =
                    ' 0.2 gives 0.2 × 300 / 2 = 30.
                    Dim vA033 As Decimal = If(vA014 > Refer2("様式X1", "X044", "年度 = '" & v年度 & "' And 都道府県番号 = " & v都道府県番号 & " And 保険者番号 = " & v保険者番号, ""), _commonHelper.Round(((vA193 - vA194) * Refer2("様式X1", "X044", "年度 = '" & v年度 & "' And 都道府県番号 = " & v都道府県番号 & " And 保険者番号 = " & v保険者番号, "")) / 2, 0, enmRoundType.ROUND_DOWN), _commonHelper.Round(((vA193 - vA194) * vA014) / 2, 0, enmRoundType.ROUND_DOWN))     '調整率 地域支援事業費  
                    ' Apportions 様式32 A066 by A012 over the count A011, truncated; when A011 is 0
                    ' the share is 0.
                    Dim vA011X As Decimal = If(vA011 = 0, 0, _commonHelper.Round((Refer2("様式32", "A066", "年度 = '" & v年度 & "' And 都道府県番号 = " & v都道府県番号 & " And 保険者番号 = " & v保険者番号, "") * vA012) / vA011, 0, enmRoundType.ROUND_DOWN))  '第1号保険者の負担額Ⅰ_(A) 
                    ' A038 minus A044 and A045 from 様式3, plus the share above and 様式32 A094; this
                    ' total is the denominator of the next rate.
                    Dim vA034 As Decimal = Refer2("様式3", "A038", "年度 = '" & v年度 & "' And 都道府県番号 = " & v都道府県番号 & " And 保険者番号 = " & v保険者番号, "") - Refer2("様式3", "A044", "年度 = '" & v年度 & "' And 都道府県番号 = " & v都道府県番号 & " And 保険者番号 = " & v保険者番号, "") - Refer2("様式3", "A045", "年度 = '" & v年度 & "' And 都道府県番号 = " & v都道府県番号 & " And 保険者番号 = " & v保険者番号, "") + vA011X + Refer2("様式32", "A094", "年度 = '" & v年度 & "' And 都道府県番号 = " & v都道府県番号 & " And 保険者番号 = " & v保険者番号, "")  '第1号保険者負担分_計_(A') [円] 
                    ' Percentage of A033 in A034, truncated to an integer; e.g. 30 / 1000 × 100 =
                    ' 3.
                    Dim vA035 As Decimal = If(vA034 = 0, 0, _commonHelper.Round(vA033 / vA034 * 100, 0, enmRoundType.ROUND_DOWN))      '調整率_①_(B) [円] 
                    ' Only a rate of 3 or more yields an amount: 80% of A033, truncated. With the
                    ' example above, 30 × 8 / 10 = 24; a rate of 2 gives 0.
                    Dim vA195 As Decimal = If(vA035 >= 3, _commonHelper.Round(vA033 * 8 / 10, 0, enmRoundType.ROUND_DOWN), 0)        '80％に相当する額_①'_(B') [円] 

                    ' The amount is granted only when the flag A013 equals 1.
                    Dim vA036 As Decimal = If(vA013 = 1, vA195, 0)      '調整額(交付額)_①_(C) [円]
                    ' Four counts are summed, divided by 1000 and truncated; e.g. a sum of 1,999
                    ' gives 1.
                    Dim vA041 As Decimal = _commonHelper.Round((vA052 + vA062 + vA072 + vA082) / 1000, 0, enmRoundType.ROUND_DOWN)     '被保険者総数_計_(D) [人] 
                    Dim vA042 As Decimal = Refer2("様式X1", "X024", "年度 = '" & v年度 & "' And 都道府県番号 = " & v都道府県番号 & " And 保険者番号 = " & v保険者番号, "")     '交付基準額_(E) [円] 
                    ' Takes TBL01 from the 様式AP3TBL01 band for the year whose SH to EH range, both
                    ' ends inclusive, contains A042. The result is 0 when A041 is not positive.
                    Dim vA043 As Decimal = If(vA041 > 0, Refer2("様式AP3TBL01", "TBL01", vA042 & " >= SH And " & vA042 & " <= EH And NENDO = '" & v年度 & "'", ""), 0)     '予定交付額_(F) [千円] 
                    ' Caps the scheduled amount at A041 by keeping the smaller of the two.
                    Dim vA044 As Decimal = If(vA041 >= vA043, vA043, vA041)      '予定交付額_(G) [千円] 
                    ' All fifteen cost fields are summed, divided by 1000 and truncated.
                    Dim vA142 As Decimal = _commonHelper.Round((vA097 + vA098 + vA099 + vA100 + vA101 + vA107 + vA108 _
                                                    + vA109 + vA110 + vA111 + vA137 + vA138 + vA139 + vA140 + vA141) / 1000, 0, enmRoundType.ROUND_DOWN)   '地域包括支援センター運営費計(G＋H+I)

                    ' NULL text columns become empty strings, so the UPDATE writes '' for them.
                    Dim sA051 As String = If(IsDBNull(dr("tb1_A051")), "", dr("tb1_A051"))
                    Dim sA061 As String = If(IsDBNull(dr("tb1_A061")), "", dr("tb1_A061"))
                    Dim sA071 As String = If(IsDBNull(dr("tb1_A071")), "", dr("tb1_A071"))
                    Dim sA081 As String = If(IsDBNull(dr("tb1_A081")), "", dr("tb1_A081"))

                    'クエリの組み立て
                    SQL = "UPDATE 様式AP3 SET "

                    ' SQL is reused for the UPDATE because the reader already holds the select's
                    ' results. Numeric values are appended through their default string
                    ' conversion.
                    SQL = SQL & " A011 =  " & vA011
                    SQL = SQL & ",A171 =  " & vA171
                    SQL = SQL & ",A172 =  " & vA172
                    SQL = SQL & ",A191 =  " & vA191
                    SQL = SQL & ",A192 =  " & vA192
                    SQL = SQL & ",A193 =  " & vA193
                    SQL = SQL & ",A194 =  " & vA194
                    SQL = SQL & ",A033 =  " & vA033
                    SQL = SQL & ",A034 =  " & vA034
                    SQL = SQL & ",A035 =  " & vA035
                    SQL = SQL & ",A195 =  " & vA195
                    SQL = SQL & ",A036 =  " & vA036
                    SQL = SQL & ",A041 =  " & vA041
                    SQL = SQL & ",A042 =  " & vA042
                    SQL = SQL & ",A043 =  " & vA043
                    SQL = SQL & ",A044 =  " & vA044
                    SQL = SQL & ",A142 =  " & vA142
                    ' A151 is recomputed as A036 + A044 + A142 unless 入力フラグ01 is 1, in which case
                    ' the stored value is written back unchanged.
                    SQL += ",A151 =  " & If(dr("tb1_入力フラグ01") <> 1, vA036 + vA044 + vA142, dr("tb1_A151"))

                    SQL += ",入力フラグ01 =  " & dr("tb1_入力フラグ01")

                    ' 省令8条 takes 算定省令.変更 for the same NENDO, TCD and HCD. Single quotes are
                    ' doubled here and below so the text stays inside its SQL literal.
                    SQL = SQL & ",省令8条 =  '" & Replace(Refer("算定省令", "変更", "NENDO = '" & v年度 & "' And TCD = " & v都道府県番号 & " And HCD = " & v保険者番号, ""), "'", "''") & "'"
                    SQL = SQL & ",A051 = '" & Replace(sA051, "'", "''") & "'"
                    SQL = SQL & ",A061 = '" & Replace(sA061, "'", "''") & "'"
                    SQL = SQL & ",A071 = '" & Replace(sA071, "'", "''") & "'"
                    SQL = SQL & ",A081 = '" & Replace(sA081, "'", "''") & "'"

                    ' PKSEQ from the current row limits the update to that one record.
                    SQL += " where PKSEQ = " & dr("tb1_PKSEQ") & ";"

                    ' One UPDATE is issued per row, inside the read loop.
                    _database.ExecuteSql(SQL)

                End While
            End If

            r = True

        Catch ex As Exception
            ' The method name is prefixed to the message and the original exception is kept as the
            ' inner one, so failures surface as exceptions rather than a False return.
            Throw New Exception("変AP3更 " & ex.Message, ex)
        Finally
            ' The reader is disposed whether the loop finished or threw.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try

        Return r

    End Function

End Class
