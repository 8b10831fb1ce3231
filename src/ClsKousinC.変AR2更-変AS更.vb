' Recomputes derived columns of the 様式AR2 and 様式AS tables for the current FiscalYear and
' PrefectureNumber, one UPDATE per row. Each method selects rows with an ODBC reader from
' _database.ExecuteSql2, then, while that reader is still open, builds and runs an UPDATE keyed on
' PKSEQ through _database.ExecuteSql. The new values come from the row's own columns plus lookups
' through Refer and Refer2. Both methods either return True after the whole loop or throw an
' exception prefixed with their own name, and the reader is disposed on every path.
Partial Public Class ClsKousinC

#Region "変AR2更"
    ''' <summary>
    ''' gikbn1 selects the rows: 0 means only InsurerNumber, and 1 means every insurer whose 保険者マスタ
    ''' SEL is 1. Any other value matches no rows, so nothing is updated but True is still returned.
    ''' </summary>
    Public Function 変AR2更(gikbn1 As Integer) As Boolean									'ver.4.0.0 ADD
        Dim dr As Odbc.OdbcDataReader = Nothing                             'ver.4.0.0 ADD
        Dim flgSnyu As Boolean = False                                      'ver.4.0.0 ADD
        Dim strSQL As String = ""                                           'ver.4.0.0 ADD
        ' Columns are aliased with a tb1_ prefix, and every dr(...) read below must use that
        ' prefixed alias, not the raw column name.
        strSQL = "select "
        strSQL = strSQL + " tb1.PKSEQ as tb1_PKSEQ"
        strSQL = strSQL + ",tb1.年度 as tb1_年度"
        strSQL = strSQL + ",tb1.都道府県番号 as tb1_都道府県番号"
        strSQL = strSQL + ",tb1.保険者番号 as tb1_保険者番号"
        strSQL = strSQL + ",tb1.A011 as tb1_A011"
        strSQL = strSQL + ",tb1.A012 as tb1_A012"
        strSQL = strSQL + ",tb1.入力フラグ as tb1_入力フラグ"
        strSQL = strSQL + ",tb1.A021 as tb1_A021"
        strSQL = strSQL + ",tb1.A022 as tb1_A022"
        strSQL = strSQL + ",tb1.A023 as tb1_A023"
        strSQL = strSQL + ",tb1.A024 as tb1_A024"
        strSQL = strSQL + ",tb1.A025 as tb1_A025"
        strSQL = strSQL + ",tb1.A026 as tb1_A026"
        strSQL = strSQL + ",tb1.A031 as tb1_A031"
        strSQL = strSQL + ",tb1.A032 as tb1_A032"
        strSQL = strSQL + ",tb1.A033 as tb1_A033"
        strSQL = strSQL + ",tb1.A034 as tb1_A034"
        strSQL = strSQL + ",tb1.A035 as tb1_A035"
        strSQL = strSQL + ",tb1.A036 as tb1_A036"
        strSQL = strSQL + ",tb1.A037 as tb1_A037"
        strSQL = strSQL + ",tb1.A038 as tb1_A038"
        strSQL = strSQL + ",tb1.A039 as tb1_A039"
        strSQL = strSQL + ",tb1.A042 as tb1_A042"
        strSQL = strSQL + ",tb1.A052 as tb1_A052"
        strSQL = strSQL + ",tb1.A062 as tb1_A062"
        strSQL = strSQL + ",tb1.A072 as tb1_A072"
        strSQL = strSQL + ",tb1.A082 as tb1_A082"
        strSQL = strSQL + ",tb1.A092 as tb1_A092"
        strSQL = strSQL + ",tb1.A102 as tb1_A102"
        strSQL = strSQL + ",tb1.A112 as tb1_A112"
        strSQL = strSQL + ",tb1.A122 as tb1_A122"
        strSQL = strSQL + ",tb1.A132 as tb1_A132"
        strSQL = strSQL + ",tb1.A142 as tb1_A142"
        strSQL = strSQL + ",tb1.A152 as tb1_A152"
        strSQL = strSQL + ",tb1.A162 as tb1_A162"
        strSQL = strSQL + ",tb1.A172 as tb1_A172"
        strSQL = strSQL + ",tb1.A182 as tb1_A182"
        strSQL = strSQL + ",tb1.A192 as tb1_A192"
        strSQL = strSQL + ",tb1.A202 as tb1_A202"
        strSQL = strSQL + ",tb1.A212 as tb1_A212"
        strSQL = strSQL + ",tb1.A222 as tb1_A222"
        strSQL = strSQL + ",tb1.A232 as tb1_A232"
        strSQL = strSQL + ",tb1.省令8条 as tb1_省令8条"
        'NO055 ----mt4.1 107人数通しへ--< 2021/4> -------経過措置通し変更----
        strSQL = strSQL + ",tb1.A041 as tb1_A041"
        strSQL = strSQL + ",tb1.A051 as tb1_A051"
        strSQL = strSQL + ",tb1.A061 as tb1_A061"
        strSQL = strSQL + ",tb1.A071 as tb1_A071"
        strSQL = strSQL + ",tb1.A081 as tb1_A081"
        strSQL = strSQL + ",tb1.A091 as tb1_A091"
        strSQL = strSQL + ",tb1.A101 as tb1_A101"
        strSQL = strSQL + ",tb1.A111 as tb1_A111"
        strSQL = strSQL + ",tb1.A121 as tb1_A121"
        strSQL = strSQL + ",tb1.A131 as tb1_A131"
        strSQL = strSQL + ",tb1.A141 as tb1_A141"
        strSQL = strSQL + ",tb1.A151 as tb1_A151"
        strSQL = strSQL + ",tb1.A161 as tb1_A161"
        strSQL = strSQL + ",tb1.A171 as tb1_A171"
        strSQL = strSQL + ",tb1.A181 as tb1_A181"
        strSQL = strSQL + ",tb1.A191 as tb1_A191"
        strSQL = strSQL + ",tb1.A201 as tb1_A201"
        strSQL = strSQL + ",tb1.A211 as tb1_A211"
        strSQL = strSQL + ",tb1.A221 as tb1_A221"
        strSQL = strSQL + ",tb1.A231 as tb1_A231"
        'NO055 ----mt4.1------>
        strSQL = strSQL + " from 様式AR2 as tb1"
        ' FiscalYear is compared as a quoted literal, while PrefectureNumber and InsurerNumber are
        ' compared unquoted as numbers.
        strSQL = strSQL + "  where tb1.年度 =  '" & FiscalYear & "' " ''2019追加 件数が多いため
        strSQL = strSQL + " and  tb1.都道府県番号 =  " + PrefectureNumber.ToString + " "
        ' gikbn1 is embedded as a literal, so the database itself decides which branch of the OR
        ' applies. The SEL subquery is scalar, so more than one 保険者マスタ row for the same TCD and
        ' HCD would make the statement fail.
        strSQL = strSQL + " and  (( " + gikbn1.ToString + " = 0  and  tb1.保険者番号 =  " + InsurerNumber.ToString + ") "
        strSQL = strSQL + " or  ( " + gikbn1.ToString + "= 1  and  "
        strSQL = strSQL + " (select SEL from 保険者マスタ where " 'ver.4.3.0 MOD
        strSQL = strSQL + " TCD = tb1.都道府県番号 "
        strSQL = strSQL + " and  HCD = tb1.保険者番号) " 'ver.4.3.0 MOD
        strSQL = strSQL + " = 1)) "
        Try                                                 'ver.4.0.0 ADD

            ' The reader stays open for the whole loop, and each row's UPDATE runs before the next
            ' Read.
            dr = _database.ExecuteSql2(strSQL)
            If dr.HasRows Then
                ' These strings carry the A041 to A231 text columns from the read to the rewrite.
                ' They are reassigned on every row, so no value leaks from one row into the next.
                Dim a41_n As String                        'NO055 ----mt4.1 107人数通しへ--< 2021/4> -------経過措置通し変更
                Dim a51_n As String                        'NO055
                Dim a61_n As String                        'NO055
                Dim a71_n As String                        'NO055
                Dim a81_n As String                        'NO055
                Dim a91_n As String                        'NO055
                Dim a101_n As String                        'NO055
                Dim a111_n As String                        'NO055
                Dim a121_n As String                        'NO055
                Dim a131_n As String                        'NO055
                Dim a141_n As String                        'NO055
                Dim a151_n As String                        'NO055
                Dim a161_n As String                        'NO055
                Dim a171_n As String                        'NO055
                Dim a181_n As String                        'NO055
                Dim a191_n As String                        'NO055
                Dim a201_n As String                        'NO055
                Dim a211_n As String                        'NO055
                Dim a221_n As String                        'NO055
                Dim a231_n As String                        'NO055  'NO055 ----mt4.1------>
                While dr.Read
                    ' These casts have no DBNull guard, so a null 年度, 都道府県番号, 保険者番号 or A0x2 value
                    ' throws here and the exception is rewrapped by the Catch below.
                    Dim 年度 As Date = dr("tb1_年度")
                    Dim 都道府県番号 As Decimal = dr("tb1_都道府県番号")
                    Dim 保険者番号 As Decimal = dr("tb1_保険者番号")
                    Dim A042 As Decimal = dr("tb1_A042")
                    Dim A052 As Decimal = dr("tb1_A052")
                    Dim A062 As Decimal = dr("tb1_A062")
                    Dim A072 As Decimal = dr("tb1_A072")
                    Dim A082 As Decimal = dr("tb1_A082")
                    Dim A092 As Decimal = dr("tb1_A092")
                    Dim A102 As Decimal = dr("tb1_A102")
                    Dim A112 As Decimal = dr("tb1_A112")
                    Dim A122 As Decimal = dr("tb1_A122")
                    Dim A132 As Decimal = dr("tb1_A132")
                    Dim A142 As Decimal = dr("tb1_A142")
                    Dim A152 As Decimal = dr("tb1_A152")
                    Dim A162 As Decimal = dr("tb1_A162")
                    Dim A172 As Decimal = dr("tb1_A172")
                    Dim A182 As Decimal = dr("tb1_A182")
                    Dim A192 As Decimal = dr("tb1_A192")
                    Dim A202 As Decimal = dr("tb1_A202")
                    Dim A212 As Decimal = dr("tb1_A212")
                    Dim A222 As Decimal = dr("tb1_A222")
                    Dim A232 As Decimal = dr("tb1_A232")

                    Dim st As Decimal
                    ' st is looked up in 様式X1.X024 for the same 年度, 都道府県番号 and 保険者番号. It is later
                    ' written to A011 and is the key that picks a band in 様式AR2TBL01.
                    st = Refer2("様式X1", "X024", "年度 = '" & 年度 & "' And 都道府県番号 = " & 都道府県番号 & " And 保険者番号 = " & 保険者番号, "")  'ver.5.1.1 高優先度改修 81  受給時期マスタ参照
                    '20150710　追加ここから
                    Dim A031 As Decimal                                 '20150709修正ここから
                    ' The first group totals four source columns, divides by 1000 and rounds to a
                    ' whole number with ROUND_OFF. For example, 1500 + 2400 + 0 + 100 = 4000 gives
                    ' 4. The result is written to column A021, not A031.
                    A031 = A042 + A052 + A062 + A072
                    A031 = _commonHelper.Round(A031 / 1000, 0, enmRoundType.ROUND_OFF)
                    Dim KyufuS As Decimal
                    ' The cap is looked up only for a positive total. A zero or negative total
                    ' gets a cap of 0 without touching the band table.
                    If A031 > 0 Then
                        ' The band is the 様式AR2TBL01 row for this NENDO whose inclusive SH to EH
                        ' range contains st. TBL01 gives the cap for this group, and the other
                        ' groups read TBL02 to TBL05 with the same condition.
                        KyufuS = Refer2("様式AR2TBL01", "TBL01", st & " >= SH And " & st & " <= EH And NENDO = '" & 年度 & "'", "")                                'ver.5.1.1 高優先度改修 82  人数マスタ参照
                    Else
                        KyufuS = 0
                    End If
                    Dim Kyufu_Snintei As Decimal
                    ' The capped value is the smaller of the total and its cap. A total of 4 with
                    ' a cap of 3 gives 3, and a total of 2 gives 2. A negative total passes
                    ' through unchanged, because its cap is 0.
                    If A031 >= KyufuS Then
                        Kyufu_Snintei = KyufuS
                    Else
                        Kyufu_Snintei = A031
                    End If
                    Dim A032 As Decimal
                    ' The same total, cap and minimum pattern repeats for this group over A082 to
                    ' A112, using TBL02.
                    A032 = A082 + A092 + A102 + A112
                    A032 = _commonHelper.Round(A032 / 1000, 0, enmRoundType.ROUND_OFF)
                    Dim ChousonS As Decimal
                    If A032 > 0 Then
                        ChousonS = Refer2("様式AR2TBL01", "TBL02", st & " >= SH And " & st & " <= EH And NENDO = '" & 年度 & "'", "")                                'ver.5.1.1 高優先度改修 83  人数マスタ参照
                    Else
                        ChousonS = 0
                    End If
                    Dim Chouson_Snintei As Decimal
                    If A032 >= ChousonS Then
                        Chouson_Snintei = ChousonS
                    Else
                        Chouson_Snintei = A032
                    End If
                    Dim A033 As Decimal
                    ' This group sums A122 to A152, with its cap from TBL03. The computed A033 is
                    ' written to column A031.
                    A033 = A122 + A132 + A142 + A152
                    A033 = _commonHelper.Round(A033 / 1000, 0, enmRoundType.ROUND_OFF)
                    Dim KangoS As Decimal
                    If A033 > 0 Then
                        KangoS = Refer2("様式AR2TBL01", "TBL03", st & " >= SH And " & st & " <= EH And NENDO = '" & 年度 & "'", "")                               'ver.5.1.1 高優先度改修 84  人数マスタ参照
                    Else
                        KangoS = 0
                    End If
                    Dim Kango_Snintei As Decimal
                    If A033 >= KangoS Then
                        Kango_Snintei = KangoS
                    Else
                        Kango_Snintei = A033
                    End If
                    Dim A034 As Decimal
                    ' This group sums A162 to A192, with its cap from TBL04.
                    A034 = A162 + A172 + A182 + A192
                    A034 = _commonHelper.Round(A034 / 1000, 0, enmRoundType.ROUND_OFF)
                    Dim KaigoS As Decimal
                    If A034 > 0 Then
                        KaigoS = Refer2("様式AR2TBL01", "TBL04", st & " >= SH And " & st & " <= EH And NENDO = '" & 年度 & "'", "")                              'ver.5.1.1 高優先度改修 85  人数マスタ参照
                    Else
                        KaigoS = 0
                    End If
                    Dim Kaigo_Snintei As Decimal
                    If A034 >= KaigoS Then
                        Kaigo_Snintei = KaigoS
                    Else
                        Kaigo_Snintei = A034
                    End If
                    Dim A035 As Decimal
                    ' The last group sums A202 to A232, with its cap from TBL05. Its three results
                    ' fill columns A037 to A039.
                    A035 = A202 + A212 + A222 + A232
                    A035 = _commonHelper.Round(A035 / 1000, 0, enmRoundType.ROUND_OFF)
                    Dim SyuyubiS As Decimal
                    If A035 > 0 Then
                        SyuyubiS = Refer2("様式AR2TBL01", "TBL05", st & " >= SH And " & st & " <= EH And NENDO = '" & 年度 & "'", "")                             'ver.5.1.1 高優先度改修 86  人数マスタ参照
                    Else
                        SyuyubiS = 0
                    End If
                    Dim Syuyubi_Snintei As Decimal
                    If A035 >= SyuyubiS Then
                        Syuyubi_Snintei = SyuyubiS
                    Else
                        Syuyubi_Snintei = A035
                    End If
                    '20150710　追加ここまで
                    '--------NO055 107人数通しへ-- 経過措置通し変更--- --4.1.0<2020/12>
                    a41_n = If(IsDBNull(dr("tb1_A041")), "", dr("tb1_A041"))
                    a51_n = If(IsDBNull(dr("tb1_A051")), "", dr("tb1_A051"))
                    a61_n = If(IsDBNull(dr("tb1_A061")), "", dr("tb1_A061"))
                    a71_n = If(IsDBNull(dr("tb1_A071")), "", dr("tb1_A071"))
                    a81_n = If(IsDBNull(dr("tb1_A081")), "", dr("tb1_A081"))
                    a91_n = If(IsDBNull(dr("tb1_A091")), "", dr("tb1_A091"))
                    a101_n = If(IsDBNull(dr("tb1_A101")), "", dr("tb1_A101"))
                    a111_n = If(IsDBNull(dr("tb1_A111")), "", dr("tb1_A111"))
                    a121_n = If(IsDBNull(dr("tb1_A121")), "", dr("tb1_A121"))
                    a131_n = If(IsDBNull(dr("tb1_A131")), "", dr("tb1_A131"))
                    a141_n = If(IsDBNull(dr("tb1_A141")), "", dr("tb1_A141"))
                    a151_n = If(IsDBNull(dr("tb1_A151")), "", dr("tb1_A151"))
                    a161_n = If(IsDBNull(dr("tb1_A161")), "", dr("tb1_A161"))
                    a171_n = If(IsDBNull(dr("tb1_A171")), "", dr("tb1_A171"))
                    a181_n = If(IsDBNull(dr("tb1_A181")), "", dr("tb1_A181"))
                    a191_n = If(IsDBNull(dr("tb1_A191")), "", dr("tb1_A191"))
                    a201_n = If(IsDBNull(dr("tb1_A201")), "", dr("tb1_A201"))
                    a211_n = If(IsDBNull(dr("tb1_A211")), "", dr("tb1_A211"))
                    a221_n = If(IsDBNull(dr("tb1_A221")), "", dr("tb1_A221"))
                    a231_n = If(IsDBNull(dr("tb1_A231")), "", dr("tb1_A231"))
                    ' ------<mt4.1> -----------------
                    Dim sqlUpdate As String					'ver.4.0.0 ADD
                    ' The SET list uses target names that differ from the local variables. Columns
                    ' A021 to A039 receive five triples of total, cap and capped value, in group
                    ' order.
                    sqlUpdate = "UPDATE 様式AR2 SET "       'ver.4.0.0 ADD
                    sqlUpdate = sqlUpdate + " A011 =  " & st
                    ' A012 is recomputed as the sum of the five capped values, for example 3 + 2 +
                    ' 0 + 1 + 4 = 10, unless 入力フラグ is 1. In that case the stored A012 is written
                    ' back unchanged.
                    sqlUpdate = sqlUpdate + ("," & "A012 =  " & If(dr("tb1_入力フラグ") <> 1, Kyufu_Snintei + Chouson_Snintei + Kango_Snintei + Kaigo_Snintei + Syuyubi_Snintei, dr("tb1_A012")))
                    sqlUpdate = sqlUpdate + "," & "A021 =  " & A031
                    sqlUpdate = sqlUpdate + "," & "A022 =  " & KyufuS                             '20150710　追加ここから
                    sqlUpdate = sqlUpdate + "," & "A023 =  " & Kyufu_Snintei
                    sqlUpdate = sqlUpdate + "," & "A024 =  " & A032
                    sqlUpdate = sqlUpdate + "," & "A025 =  " & ChousonS
                    sqlUpdate = sqlUpdate + "," & "A026 =  " & Chouson_Snintei
                    sqlUpdate = sqlUpdate + "," & "A031 =  " & A033
                    sqlUpdate = sqlUpdate + "," & "A032 =  " & KangoS
                    sqlUpdate = sqlUpdate + "," & "A033 =  " & Kango_Snintei
                    sqlUpdate = sqlUpdate + "," & "A034 =  " & A034
                    sqlUpdate = sqlUpdate + "," & "A035 =  " & KaigoS
                    sqlUpdate = sqlUpdate + "," & "A036 =  " & Kaigo_Snintei
                    sqlUpdate = sqlUpdate + "," & "A037 =  " & A035
                    sqlUpdate = sqlUpdate + "," & "A038 =  " & SyuyubiS
                    sqlUpdate = sqlUpdate + "," & "A039 =  " & Syuyubi_Snintei		'20150710　追加ここまで
                    ' 省令8条 is replaced by the 算定省令.変更 value for the row's NENDO, TCD and HCD, with
                    ' single quotes doubled so the text stays inside the SQL literal.
                    sqlUpdate = sqlUpdate + ",省令8条 =  '" & Replace(Refer("算定省令", "変更", "NENDO = '" & 年度 & "' And TCD = " & 都道府県番号 & " And HCD = " & 保険者番号, ""), "'", "''") & "'"            'ver.4.0.0 ADD
                    '20150710　注記子に設定
                    sqlUpdate = sqlUpdate + ",A041 = '" & Replace(a41_n, "'", "''") & "'"    'NO055 ----mt4.1------>
                    sqlUpdate = sqlUpdate + ",A051 = '" & Replace(a51_n, "'", "''") & "'"    'NO055
                    sqlUpdate = sqlUpdate + ",A061 = '" & Replace(a61_n, "'", "''") & "'"    'NO055
                    sqlUpdate = sqlUpdate + ",A071 = '" & Replace(a71_n, "'", "''") & "'"    'NO055
                    sqlUpdate = sqlUpdate + ",A081 = '" & Replace(a81_n, "'", "''") & "'"    'NO055
                    sqlUpdate = sqlUpdate + ",A091 = '" & Replace(a91_n, "'", "''") & "'"    'NO055
                    sqlUpdate = sqlUpdate + ",A101 = '" & Replace(a101_n, "'", "''") & "'"    'NO055
                    sqlUpdate = sqlUpdate + ",A111 = '" & Replace(a111_n, "'", "''") & "'"    'NO055
                    sqlUpdate = sqlUpdate + ",A121 = '" & Replace(a121_n, "'", "''") & "'"    'NO055
                    sqlUpdate = sqlUpdate + ",A131 = '" & Replace(a131_n, "'", "''") & "'"    'NO055
                    sqlUpdate = sqlUpdate + ",A141 = '" & Replace(a141_n, "'", "''") & "'"    'NO055
                    sqlUpdate = sqlUpdate + ",A151 = '" & Replace(a151_n, "'", "''") & "'"    'NO055
                    sqlUpdate = sqlUpdate + ",A161 = '" & Replace(a161_n, "'", "''") & "'"    'NO055
                    sqlUpdate = sqlUpdate + ",A171 = '" & Replace(a171_n, "'", "''") & "'"    'NO055
                    sqlUpdate = sqlUpdate + ",A181 = '" & Replace(a181_n, "'", "''") & "'"    'NO055
                    sqlUpdate = sqlUpdate + ",A191 = '" & Replace(a191_n, "'", "''") & "'"    'NO055
                    sqlUpdate = sqlUpdate + ",A201 = '" & Replace(a201_n, "'", "''") & "'"    'NO055
                    sqlUpdate = sqlUpdate + ",A211 = '" & Replace(a211_n, "'", "''") & "'"    'NO055
                    sqlUpdate = sqlUpdate + ",A221 = '" & Replace(a221_n, "'", "''") & "'"    'NO055
                    sqlUpdate = sqlUpdate + ",A231 = '" & Replace(a231_n, "'", "''") & "'"    'NO055  'NO055 ----mt4.1------>
                    ' PKSEQ limits each UPDATE to the row currently under the reader.
                    sqlUpdate = sqlUpdate + (" where PKSEQ = " & dr("tb1_PKSEQ") & ";")                                                             'ver.4.0.0 ADD
                    _database.ExecuteSql(sqlUpdate)
                End While
            End If
            ' This flag is set only after every row has been updated. A failure skips it and
            ' throws, so in practice the method returns True or raises an exception.
            flgSnyu = True                                                      'ver.4.0.0 ADD
        Catch ex As Exception
            ' The message is prefixed with the method name, and the original exception is kept as
            ' InnerException.
            Throw New Exception("変AR2更 " & ex.Message, ex)
        Finally
            ' The reader is released whether the loop finished or threw, and it can still be
            ' Nothing if ExecuteSql2 itself failed.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try                                                                 'ver.4.0.0 ADD
        Return flgSnyu
    End Function
#End Region
#Region "変AS更"
    ''' <summary>
    ''' This method uses the same gikbn1 row selection and the same loop shape as 変AR2更, but over
    ''' 様式AS. It derives A015 from A032 and A012 instead of looking up bands.
    ''' </summary>
    Public Function 変AS更(gikbn1 As Integer) As Boolean									'ver.4.0.0 ADD
        Dim dr As Odbc.OdbcDataReader = Nothing                             'ver.4.0.0 ADD
        Dim flgSnyu As Boolean = False                                      'ver.4.0.0 ADD
        Dim strSQL As String = ""                                           'ver.4.0.0 ADD
        strSQL = "select "
        ' Several selected columns are never read below. Only PKSEQ, the key columns, A012, A015,
        ' 入力フラグ, A032 and A034 feed the UPDATE.
        strSQL = strSQL + " tb1.PKSEQ as tb1_PKSEQ"
        strSQL = strSQL + ",tb1.年度 as tb1_年度"
        strSQL = strSQL + ",tb1.都道府県番号 as tb1_都道府県番号"
        strSQL = strSQL + ",tb1.保険者番号 as tb1_保険者番号"
        strSQL = strSQL + ",tb1.A011 as tb1_A011"
        strSQL = strSQL + ",tb1.A012 as tb1_A012"
        strSQL = strSQL + ",tb1.A015 as tb1_A015"
        strSQL = strSQL + ",tb1.入力フラグ as tb1_入力フラグ"
        strSQL = strSQL + ",tb1.A021 as tb1_A021"
        strSQL = strSQL + ",tb1.A032 as tb1_A032"
        strSQL = strSQL + ",tb1.A033 as tb1_A033"
        strSQL = strSQL + ",tb1.省令8条 as tb1_省令8条"
        strSQL = strSQL + ",tb1.A034 as tb1_A034"
        strSQL = strSQL + " from 様式AS as tb1"
        ' This WHERE clause matches the one in 変AR2更 field for field, so both methods touch the
        ' same insurers for a given gikbn1.
        strSQL = strSQL + "  where tb1.年度 =  '" & FiscalYear & "' " ''2019追加 件数が多いため
        strSQL = strSQL + " and  tb1.都道府県番号 =  " + PrefectureNumber.ToString + " "
        strSQL = strSQL + " and  (( " + gikbn1.ToString + " = 0  and  tb1.保険者番号 =  " + InsurerNumber.ToString + ") "
        strSQL = strSQL + " or  ( " + gikbn1.ToString + "= 1  and  "
        strSQL = strSQL + " (select SEL from 保険者マスタ where "    'ver.4.3.0 MOD
        strSQL = strSQL + " TCD = tb1.都道府県番号 "
        strSQL = strSQL + " and  HCD = tb1.保険者番号) "              'ver.4.3.0 MOD
        strSQL = strSQL + " = 1)) "
        Try                                                 'ver.4.0.0 ADD

            dr = _database.ExecuteSql2(strSQL)
            If dr.HasRows Then

                While dr.Read
                    Dim 年度 As Date = dr("tb1_年度")
                    Dim 都道府県番号 As Decimal = dr("tb1_都道府県番号")
                    Dim 保険者番号 As Decimal = dr("tb1_保険者番号")
                    ' A012 is rounded to 15 decimals with ROUND_OFF and held as a String. It is
                    ' converted back to a number implicitly in the multiplication below.
                    Dim A012 As String = _commonHelper.Round(dr("tb1_A012"), 15, enmRoundType.ROUND_OFF)
                    Dim A032 As Decimal = dr("tb1_A032")
                    ' A015 is A032 × A012 × 8 / 10, rounded down to a whole number. For example,
                    ' 1000 × 0.333 × 8 / 10 = 266.4 gives 266, and 1000 × 0.25 × 8 / 10 gives
                    ' exactly 200.
                    Dim A015 As Decimal = _commonHelper.Round(A032 * A012 * 8 / 10, 0, enmRoundType.ROUND_DOWN)
                    Dim a34_n As String                '注２
                    ' A DBNull A034 becomes an empty string before it is rewritten.
                    a34_n = If(IsDBNull(dr("tb1_A034")), "", dr("tb1_A034"))
                    Dim sqlUpdate As String					'ver.4.0.0 ADD
                    sqlUpdate = "UPDATE 様式AS SET "       'ver.4.0.0 ADD
                    ' A011 always receives the computed A015, whether or not 入力フラグ is 1.
                    sqlUpdate = sqlUpdate + " A011 =  " & A015
                    ' A012 is written back as its 15-decimal rounded text inside quotes, so the
                    ' stored value is normalised to that precision.
                    sqlUpdate = sqlUpdate + "," & "A012 =  '" & _commonHelper.Round(dr("tb1_A012"), 15, enmRoundType.ROUND_OFF) & "'"
                    ' The A015 column gets the computed value unless 入力フラグ is 1, in which case the
                    ' stored A015 is kept.
                    sqlUpdate = sqlUpdate + ("," & "A015 =  " & If(dr("tb1_入力フラグ") <> 1, A015, dr("tb1_A015")))
                    ' A021 receives a copy of A032 as read from this row.
                    sqlUpdate = sqlUpdate + "," & "A021 =  " & A032
                    ' This is the same 算定省令.変更 lookup and quote doubling as in 変AR2更.
                    sqlUpdate = sqlUpdate + ",省令8条 =  '" & Replace(Refer("算定省令", "変更", "NENDO = '" & 年度 & "' And TCD = " & 都道府県番号 & " And HCD = " & 保険者番号, ""), "'", "''") & "'"            'ver.4.0.0 ADD
                    ' A034 is rewritten with its own value, with NULL turned into an empty string.
                    sqlUpdate = sqlUpdate + ",A034 = '" & Replace(a34_n, "'", "''") & "'"         '注２
                    sqlUpdate = sqlUpdate + (" where PKSEQ = " & dr("tb1_PKSEQ") & ";")                                                             'ver.4.0.0 ADD
                    ' Each row is updated immediately while the reader still holds the remaining
                    ' rows.
                    _database.ExecuteSql(sqlUpdate)
                End While
            End If
            ' This is reached only when every row has been updated without an exception.
            flgSnyu = True                                                      'ver.4.0.0 ADD
        Catch ex As Exception
            ' The method name is prefixed to the message, and the cause is preserved as
            ' InnerException.
            Throw New Exception("変AS更 " & ex.Message, ex)
        Finally
            ' The reader is disposed on success and on failure alike.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try                                                                 'ver.4.0.0 ADD
        Return flgSnyu
    End Function
#End Region
End Class
