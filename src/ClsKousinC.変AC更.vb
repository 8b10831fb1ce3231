' Recomputes the derived columns of 様式AC rows for the current fiscal year and prefecture, either
' for one insurer or for every insurer flagged in 保険者マスタ, and writes them back one row at a time.
' 変AC更 reads the selected rows with one query. For each row it derives products, capped averages,
' thousand-unit totals and table-limited amounts, then issues one UPDATE keyed by PKSEQ.
' FiscalYear, PrefectureNumber, InsurerNumber, _database and _commonHelper must be set before the
' call. The lookups Refer and Refer2 supply the X024 total, the limit tables and 省令8条, and text
' columns are carried over with nulls turned into empty strings.
Option Explicit On
Imports System.Math
Imports Microsoft.VisualBasic.DateAndTime
Imports System.Data.Odbc

Partial Public Class ClsKousinC


#Region "変数"

#End Region

#Region "変AC更 様式ACの項目を更新"
    ''' <summary>
    ''' Returns True once every selected row has been updated; any failure is rethrown wrapped, so
    ''' False is never returned. gikbn1 picks the scope: 0 updates only the row of InsurerNumber, 1
    ''' updates every insurer whose 保険者マスタ SEL is 1, and any other value matches no rows yet still
    ''' returns True.
    ''' </summary>
    Public Function 変AC更(gikbn1 As Integer) As Boolean

        ' Declared outside the Try so the Finally block can dispose it whether or not the query
        ' succeeded.
        Dim reader As OdbcDataReader = Nothing

        Dim bRet As Boolean = False

        ' Every column is aliased with a tb1_ prefix, and the loop reads values back by those
        ' aliases, so a column added here must use the same alias form below.
        Dim sql As String = "select "
        sql = sql & " tb1.PKSEQ as tb1_PKSEQ"
        sql = sql & ",tb1.年度 as tb1_年度"
        sql = sql & ",tb1.都道府県番号 as tb1_都道府県番号"
        sql = sql & ",tb1.保険者番号 as tb1_保険者番号"
        sql = sql & ",tb1.AC011 as tb1_AC011"
        sql = sql & ",tb1.AC012 as tb1_AC012"
        sql = sql & ",tb1.AC014 as tb1_AC014"
        sql = sql & ",tb1.AC013 as tb1_AC013"
        sql = sql & ",tb1.入力フラグ as tb1_入力フラグ"
        sql = sql & ",tb1.AC022 as tb1_AC022"
        sql = sql & ",tb1.AC023 as tb1_AC023"
        sql = sql & ",tb1.AC024 as tb1_AC024"
        sql = sql & ",tb1.AC032 as tb1_AC032"
        sql = sql & ",tb1.AC033 as tb1_AC033"
        sql = sql & ",tb1.AC034 as tb1_AC034"
        sql = sql & ",tb1.AC042 as tb1_AC042"
        sql = sql & ",tb1.AC043 as tb1_AC043"
        sql = sql & ",tb1.AC044 as tb1_AC044"
        sql = sql & ",tb1.AC052 as tb1_AC052"
        sql = sql & ",tb1.AC053 as tb1_AC053"
        sql = sql & ",tb1.AC054 as tb1_AC054"
        sql = sql & ",tb1.AC062 as tb1_AC062"
        sql = sql & ",tb1.AC063 as tb1_AC063"
        sql = sql & ",tb1.AC064 as tb1_AC064"
        sql = sql & ",tb1.AC072 as tb1_AC072"
        sql = sql & ",tb1.AC073 as tb1_AC073"
        sql = sql & ",tb1.AC074 as tb1_AC074"
        sql = sql & ",tb1.AC081 as tb1_AC081"
        sql = sql & ",tb1.AC082 as tb1_AC082"
        sql = sql & ",tb1.AC083 as tb1_AC083"
        sql = sql & ",tb1.AC084 as tb1_AC084"
        sql = sql & ",tb1.AC085 as tb1_AC085"
        sql = sql & ",tb1.AC086 as tb1_AC086"
        sql = sql & ",tb1.AC092 as tb1_AC092"
        sql = sql & ",tb1.AC102 as tb1_AC102"
        sql = sql & ",tb1.AC112 as tb1_AC112"
        sql = sql & ",tb1.AC122 as tb1_AC122"
        sql = sql & ",tb1.AC131 as tb1_AC131"
        sql = sql & ",tb1.AC132 as tb1_AC132"
        sql = sql & ",tb1.AC133 as tb1_AC133"
        sql = sql & ",tb1.AC143 as tb1_AC143"
        sql = sql & ",tb1.AC153 as tb1_AC153"
        sql = sql & ",tb1.AC163 as tb1_AC163"
        sql = sql & ",tb1.AC173 as tb1_AC173"
        sql = sql & ",tb1.AC181 as tb1_AC181"
        sql = sql & ",tb1.AC182 as tb1_AC182"
        sql = sql & ",tb1.省令8条 as tb1_省令8条"
        sql = sql & ",tb1.AC021 as tb1_AC021"
        sql = sql & ",tb1.AC031 as tb1_AC031"
        sql = sql & ",tb1.AC041 as tb1_AC041"
        sql = sql & ",tb1.AC051 as tb1_AC051"
        sql = sql & ",tb1.AC061 as tb1_AC061"
        sql = sql & ",tb1.AC071 as tb1_AC071"
        sql = sql & ",tb1.AC091 as tb1_AC091"
        sql = sql & ",tb1.AC101 as tb1_AC101"
        sql = sql & ",tb1.AC111 as tb1_AC111"
        sql = sql & ",tb1.AC121 as tb1_AC121"
        sql = sql & ",tb1.AC141 as tb1_AC141"
        sql = sql & ",tb1.AC142 as tb1_AC142"
        sql = sql & ",tb1.AC151 as tb1_AC151"
        sql = sql & ",tb1.AC152 as tb1_AC152"
        sql = sql & ",tb1.AC161 as tb1_AC161"
        sql = sql & ",tb1.AC162 as tb1_AC162"
        sql = sql & ",tb1.AC171 as tb1_AC171"
        sql = sql & ",tb1.AC172 as tb1_AC172"
        sql = sql & " from 様式AC as tb1"
        ' gikbn1 is written into the SQL as a literal, so the database evaluates the scope test.
        ' With 0 the first branch matches on InsurerNumber; with 1 the subquery must return SEL =
        ' 1 for the row's prefecture and insurer. FiscalYear is quoted as text, while the
        ' prefecture and insurer numbers are inserted as bare numbers.
        sql = sql & "  where " & "tb1.年度 = " & " '" & FiscalYear & "' " & " and " & " tb1.都道府県番号 =  " & PrefectureNumber.ToString & "  and " & " (( " & gikbn1.ToString & " = 0 " & " and " & " tb1.保険者番号 =  " & InsurerNumber.ToString & ") " & " or " & " ( " & gikbn1.ToString & "= 1 " & " and " & "  (select SEL from 保険者マスタ where " & " TCD = tb1.都道府県番号 " & " and " & " HCD = tb1.保険者番号" & ") " & " = 1)) "

        Try
            reader = _database.ExecuteSql2(sql)

            ' With no matching rows the loop is skipped and the method still reports success.
            If reader.HasRows Then
                Do Until reader.Read() = False
                    '年度                
                    Dim wkNen As DateTime = reader("tb1_年度")
                    '道府県番号                
                    Dim wkTDFKCD As Decimal = reader("tb1_都道府県番号")
                    '保険者番号                
                    Dim wkHKSCD As Decimal = reader("tb1_保険者番号")
                    ' Numeric columns are converted straight to Decimal, so a null in any of them
                    ' throws and ends the run at that row. Rate columns such as AC023 are first
                    ' rounded to 3 decimals. For AC022 = 120 and AC023 = 1.25 the product computed
                    ' below gives AC024 = 150.
                    Dim wkAC022 As Decimal = reader("tb1_AC022")
                    Dim wkAC023 As Decimal = _commonHelper.Round(reader("tb1_AC023"), 3, enmRoundType.ROUND_OFF)
                    Dim wkAC032 As Decimal = reader("tb1_AC032")
                    Dim wkAC033 As Decimal = _commonHelper.Round(reader("tb1_AC033"), 3, enmRoundType.ROUND_OFF)
                    Dim wkAC042 As Decimal = reader("tb1_AC042")
                    Dim wkAC043 As Decimal = _commonHelper.Round(reader("tb1_AC043"), 3, enmRoundType.ROUND_OFF)
                    Dim wkAC052 As Decimal = reader("tb1_AC052")
                    Dim wkAC053 As Decimal = _commonHelper.Round(reader("tb1_AC053"), 3, enmRoundType.ROUND_OFF)
                    Dim wkAC062 As Decimal = reader("tb1_AC062")
                    Dim wkAC063 As Decimal = _commonHelper.Round(reader("tb1_AC063"), 3, enmRoundType.ROUND_OFF)
                    Dim wkAC072 As Decimal = reader("tb1_AC072")
                    Dim wkAC073 As Decimal = _commonHelper.Round(reader("tb1_AC073"), 3, enmRoundType.ROUND_OFF)
                    Dim wkAC092 As Decimal = reader("tb1_AC092")
                    Dim wkAC102 As Decimal = reader("tb1_AC102")
                    Dim wkAC112 As Decimal = reader("tb1_AC112")
                    Dim wkAC122 As Decimal = reader("tb1_AC122")
                    Dim wkAC143 As Decimal = reader("tb1_AC143")
                    Dim wkAC153 As Decimal = reader("tb1_AC153")
                    Dim wkAC163 As Decimal = reader("tb1_AC163")
                    Dim wkAC173 As Decimal = reader("tb1_AC173")
                    '当年度の総延べ人数を参照する                
                    Dim wkAC131 As Decimal = Me.Refer2("様式X1", "X024", "年度 = '" & wkNen & "' And 都道府県番号 = " & wkTDFKCD & " And 保険者番号 = " & wkHKSCD, "")
                    'AC024=AC022*AC023                
                    Dim wkAC024 As Decimal = _commonHelper.Round(wkAC022 * wkAC023, 0, enmRoundType.ROUND_OFF)
                    'AC034=AC032*AC033                
                    Dim wkAC034 As Decimal = _commonHelper.Round(wkAC032 * wkAC033, 0, enmRoundType.ROUND_OFF)
                    'AC044=AC042*AC043                
                    Dim wkAC044 As Decimal = _commonHelper.Round(wkAC042 * wkAC043, 0, enmRoundType.ROUND_OFF)
                    'AC054=AC052*AC053                
                    Dim wkAC054 As Decimal = _commonHelper.Round(wkAC052 * wkAC053, 0, enmRoundType.ROUND_OFF)
                    'AC064=AC062*AC063                
                    Dim wkAC064 As Decimal = _commonHelper.Round(wkAC062 * wkAC063, 0, enmRoundType.ROUND_OFF)
                    'AC074=AC072*AC073                
                    Dim wkAC074 As Decimal = _commonHelper.Round(wkAC072 * wkAC073, 0, enmRoundType.ROUND_OFF)
                    'AC081=IF(AC022+AC032+AC042>AC131,AC131,AC022+AC032+AC042)                
                    Dim wkAC081 As Decimal = If(wkAC022 + wkAC032 + wkAC042 >= wkAC131, wkAC131, wkAC022 + wkAC032 + wkAC042)
                    'AC082=IF(AC022+AC032+AC042=0,0,ROUND((AC024+AC034+AC044)/(AC022+AC032+AC042),3))                
                    Dim wkAC082 As Decimal = If(wkAC022 + wkAC032 + wkAC042 = 0, 0, If(_commonHelper.Round((wkAC024 + wkAC034 + wkAC044) / (wkAC022 + wkAC032 + wkAC042), 3, enmRoundType.ROUND_OFF) >= 30, 30, _commonHelper.Round((wkAC024 + wkAC034 + wkAC044) / (wkAC022 + wkAC032 + wkAC042), 3, enmRoundType.ROUND_OFF)))
                    'AC083=ROUND(AC081*AC082,0)                
                    Dim wkAC083 As Decimal = _commonHelper.Round(wkAC081 * wkAC082, 0, enmRoundType.ROUND_OFF)
                    'AC084=IF(AC052+AC062+AC072>AC131,AC131,AC052+AC062+AC072)                
                    Dim wkAC084 As Decimal = If(wkAC052 + wkAC062 + wkAC072 >= wkAC131, wkAC131, wkAC052 + wkAC062 + wkAC072)
                    'AC085=IF(AC052+AC062+AC072=0,0,ROUND((AC054+AC064+AC074)/(AC052+AC062+AC072),3))                
                    Dim wkAC085 As Decimal = If(wkAC052 + wkAC062 + wkAC072 = 0, 0, If(_commonHelper.Round((wkAC054 + wkAC064 + wkAC074) / (wkAC052 + wkAC062 + wkAC072), 3, enmRoundType.ROUND_OFF) >= 30, 30, _commonHelper.Round((wkAC054 + wkAC064 + wkAC074) / (wkAC052 + wkAC062 + wkAC072), 3, enmRoundType.ROUND_OFF)))
                    'AC086=ROUND(AC084*AC085,0)                
                    Dim wkAC086 As Decimal = _commonHelper.Round(wkAC084 * wkAC085, 0, enmRoundType.ROUND_OFF)
                    'AC011=ROUND((AC083+AC086)/1000,0)                
                    Dim wkAC011 As Decimal = _commonHelper.Round((wkAC083 + wkAC086) / 1000, 0, enmRoundType.ROUND_OFF)
                    'AC012=ROUND((AC092+AC102+AC112+AC122)/1000,0)                
                    Dim wkAC012 As Decimal = _commonHelper.Round((wkAC092 + wkAC102 + wkAC112 + wkAC122) / 1000, 0, enmRoundType.ROUND_OFF)
                    'AC132=IF(AC012>0,REFER(様式ACTBL01,TBL01,AC131>=SH かつ AC131<=EH かつ NENDO=AC001,""),0)                
                    Dim wkAC132 As Decimal = If(wkAC012 > 0, Me.Refer2("様式ACTBL01", "TBL01", wkAC131 & " >= SH And " & wkAC131 & " <= EH And NENDO = '" & wkNen & "'", ""), 0)
                    'AC133=AC012>=AC132 if_else AC132,AC012                
                    Dim wkAC133 As Decimal = If(wkAC012 >= wkAC132, wkAC132, wkAC012)
                    'AC014=ROUND((AC143+AC153+AC163+AC173)/1000,0)                
                    Dim wkAC014 As Decimal = _commonHelper.Round((wkAC143 + wkAC153 + wkAC163 + wkAC173) / 1000, 0, enmRoundType.ROUND_OFF)
                    'AC182=IF(AC014>0,REFER(様式ACTBL01,TBL02,AC131>=SH かつ AC131<=EH かつ NENDO=AC001,""),0)                
                    Dim wkAC182 As Decimal = If(wkAC014 > 0, Me.Refer2("様式ACTBL01", "TBL02", wkAC131 & " >= SH And " & wkAC131 & " <= EH And NENDO = '" & wkNen & "'", ""), 0)
                    'AC183=AC014>=AC182 if_else AC182,AC014                
                    Dim wkAC183 As Decimal = If(wkAC014 >= wkAC182, wkAC182, wkAC014)
                    ' Text columns are only carried over. A null becomes an empty string, and the
                    ' UPDATE below writes that string back, so these columns leave the row as
                    ' empty strings rather than nulls.
                    Dim wkAC021 As String = If(IsDBNull(reader("tb1_AC021")), "", reader("tb1_AC021"))
                    Dim wkAC031 As String = If(IsDBNull(reader("tb1_AC031")), "", reader("tb1_AC031"))
                    Dim wkAC041 As String = If(IsDBNull(reader("tb1_AC041")), "", reader("tb1_AC041"))
                    Dim wkAC051 As String = If(IsDBNull(reader("tb1_AC051")), "", reader("tb1_AC051"))
                    Dim wkAC061 As String = If(IsDBNull(reader("tb1_AC061")), "", reader("tb1_AC061"))
                    Dim wkAC071 As String = If(IsDBNull(reader("tb1_AC071")), "", reader("tb1_AC071"))
                    Dim wkAC091 As String = If(IsDBNull(reader("tb1_AC091")), "", reader("tb1_AC091"))
                    Dim wkAC101 As String = If(IsDBNull(reader("tb1_AC101")), "", reader("tb1_AC101"))
                    Dim wkAC111 As String = If(IsDBNull(reader("tb1_AC111")), "", reader("tb1_AC111"))
                    Dim wkAC121 As String = If(IsDBNull(reader("tb1_AC121")), "", reader("tb1_AC121"))
                    Dim wkAC141 As String = If(IsDBNull(reader("tb1_AC141")), "", reader("tb1_AC141"))
                    Dim wkAC142 As String = If(IsDBNull(reader("tb1_AC142")), "", reader("tb1_AC142"))
                    Dim wkAC151 As String = If(IsDBNull(reader("tb1_AC151")), "", reader("tb1_AC151"))
                    Dim wkAC152 As String = If(IsDBNull(reader("tb1_AC152")), "", reader("tb1_AC152"))
                    Dim wkAC161 As String = If(IsDBNull(reader("tb1_AC161")), "", reader("tb1_AC161"))
                    Dim wkAC162 As String = If(IsDBNull(reader("tb1_AC162")), "", reader("tb1_AC162"))
                    Dim wkAC171 As String = If(IsDBNull(reader("tb1_AC171")), "", reader("tb1_AC171"))
                    Dim wkAC172 As String = If(IsDBNull(reader("tb1_AC172")), "", reader("tb1_AC172"))

                    ' The same sql variable is reused for this row's UPDATE; the SELECT text is no
                    ' longer needed because the reader already holds its result.
                    sql = "UPDATE 様式AC SET "
                    '生温かい目でご覧下さい
                    'AC011                    
                    sql = sql & " AC011 =  " & wkAC011
                    ' AC012 and AC014 receive wkAC133 and wkAC183, each the smaller of a
                    ' thousand-unit total and its table limit. For a total of 5 and a limit of 3,
                    ' the column gets 3.
                    sql = sql & ",AC012 =  " & wkAC133
                    sql = sql & ",AC014 =  " & wkAC183
                    'AC013                    
                    sql = sql & ",AC013 =  " & If(reader("tb1_入力フラグ") <> 1, wkAC011 + wkAC133 + wkAC183, reader("tb1_AC013"))
                    sql = sql & ",AC024 =  " & wkAC024
                    sql = sql & ",AC034 =  " & wkAC034
                    sql = sql & ",AC044 =  " & wkAC044
                    sql = sql & ",AC054 =  " & wkAC054
                    sql = sql & ",AC064 =  " & wkAC064
                    sql = sql & ",AC074 =  " & wkAC074
                    ' AC081 and AC084 are head counts capped at AC131, and AC082 and AC085 are
                    ' weighted averages capped at 30. With counts 40 + 30 + 20 = 90, AC131 = 80
                    ' and products summing to 900, the results are AC081 = 80, AC082 = 900 / 90 =
                    ' 10 and AC083 = 800. Products summing to 3000 would give 33.333, which is
                    ' written as 30.
                    sql = sql & ",AC081 =  " & wkAC081
                    sql = sql & ",AC082 =  " & wkAC082
                    sql = sql & ",AC083 =  " & wkAC083
                    sql = sql & ",AC084 =  " & wkAC084
                    sql = sql & ",AC085 =  " & wkAC085
                    sql = sql & ",AC086 =  " & wkAC086
                    ' The total looked up from 様式X1 is stored as AC131 and also serves as the key
                    ' that picks the SH to EH band from 様式ACTBL01.
                    sql = sql & ",AC131 =  " & wkAC131
                    ' AC132 and AC181 receive the uncapped thousand-unit totals, and AC133 and
                    ' AC182 receive the limits found in 様式ACTBL01. When a total is 0 or less, the
                    ' lookup is skipped and the limit is 0.
                    sql = sql & ",AC132 =  " & wkAC012
                    sql = sql & ",AC133 =  " & wkAC132
                    sql = sql & ",AC181 =  " & wkAC014
                    sql = sql & ",AC182 =  " & wkAC182
                    ' 省令8条 is replaced by the 変更 value of 算定省令 for the row's year, prefecture and
                    ' insurer. Single quotes are doubled so the text stays inside the SQL literal.
                    sql = sql & ",省令8条 =  '" & Replace(Me.Refer("算定省令", "変更", "NENDO = '" & wkNen & "' And TCD = " & wkTDFKCD & " And HCD = " & wkHKSCD, ""), "'", "''") & "'"
                    ' Quotes are doubled in every carried-over text value so each one stays a
                    ' single SQL string literal.
                    sql = sql & ",AC021 = '" & wkAC021.Replace("'", "''") & "'"
                    sql = sql & ",AC031 = '" & wkAC031.Replace("'", "''") & "'"
                    sql = sql & ",AC041 = '" & wkAC041.Replace("'", "''") & "'"
                    sql = sql & ",AC051 = '" & wkAC051.Replace("'", "''") & "'"
                    sql = sql & ",AC061 = '" & wkAC061.Replace("'", "''") & "'"
                    sql = sql & ",AC071 = '" & wkAC071.Replace("'", "''") & "'"
                    sql = sql & ",AC091 = '" & wkAC091.Replace("'", "''") & "'"
                    sql = sql & ",AC101 = '" & wkAC101.Replace("'", "''") & "'"
                    sql = sql & ",AC111 = '" & wkAC111.Replace("'", "''") & "'"
                    sql = sql & ",AC121 = '" & wkAC121.Replace("'", "''") & "'"
                    sql = sql & ",AC141 = '" & wkAC141.Replace("'", "''") & "'"
                    sql = sql & ",AC142 = '" & wkAC142.Replace("'", "''") & "'"
                    sql = sql & ",AC151 = '" & wkAC151.Replace("'", "''") & "'"
                    sql = sql & ",AC152 = '" & wkAC152.Replace("'", "''") & "'"
                    sql = sql & ",AC161 = '" & wkAC161.Replace("'", "''") & "'"
                    sql = sql & ",AC162 = '" & wkAC162.Replace("'", "''") & "'"
                    sql = sql & ",AC171 = '" & wkAC171.Replace("'", "''") & "'"
                    sql = sql & ",AC172 = '" & wkAC172.Replace("'", "''") & "'"
                    ' PKSEQ from the current reader row ties this UPDATE to the row just read
                    ' rather than to the whole selection.
                    sql = sql & " where PKSEQ = " & reader("tb1_PKSEQ") & ";"
                    '生温かい目でご覧下さい
                    _database.ExecuteSql(sql)
                Loop
            End If

            ' Reached only after the loop has processed every row. Exit Try still runs the Finally
            ' block before the Return.
            bRet = True
            Exit Try
        Catch ex As Exception
            ' The message is prefixed with the method name and the original exception is kept as
            ' InnerException, so callers see both.
            Throw New Exception("変AC更 " & ex.Message, ex)
        Finally
            ' Disposes the reader on success and on failure. It stays Nothing if the query itself
            ' threw, which is why it is checked first.
            If reader IsNot Nothing Then reader.Dispose()
        End Try

        Return bRet
    End Function
#End Region

End Class
