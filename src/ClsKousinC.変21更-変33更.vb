' Recalculates derived columns of the 様式21, 様式22 and 様式33 rows for the current FiscalYear and
' PrefectureNumber. Each method builds a SELECT filtered by gikbn1 and reads the rows through a
' data reader from _database.ExecuteSql2. For each row it computes new values, sometimes pulling
' figures for the same year, prefecture and insurer from other tables through Refer and Refer2. It
' then sends one UPDATE keyed by PKSEQ through _database.ExecuteSql while the reader is still
' open. Every method also refreshes 省令8条 from 算定省令, wraps any failure in an exception prefixed
' with its own name, and otherwise returns True.
Partial Public Class ClsKousinC
    ''' <summary>
    ''' Sums matching columns of the Z02x–Z07x groups into totals, converts them to a per-thousand
    ''' figure and a percentage against totals taken from 様式X1, 様式32 and 様式3, and derives Z105 from
    ''' that percentage.
    ''' </summary>
    Public Function 変21更(ByVal gikbn1 As Integer) As Boolean
        Dim dr As System.Data.Odbc.OdbcDataReader = Nothing
        Dim bret As Boolean = False
        Dim strsql As String
        Dim strsql2 As String
        strsql = "select "
        strsql += " tb1.PKSEQ as tb1_PKSEQ"
        strsql += ",tb1.年度 as tb1_年度"
        strsql += ",tb1.都道府県番号 as tb1_都道府県番号"
        strsql += ",tb1.保険者番号 as tb1_保険者番号"
        strsql += ",tb1.Z011 as tb1_Z011"
        strsql += ",tb1.Z012 as tb1_Z012"
        strsql += ",tb1.Z013 as tb1_Z013"
        strsql += ",tb1.Z014 as tb1_Z014"
        strsql += ",tb1.Z021 as tb1_Z021"
        strsql += ",tb1.Z022 as tb1_Z022"
        strsql += ",tb1.Z023 as tb1_Z023"
        strsql += ",tb1.Z024 as tb1_Z024"
        strsql += ",tb1.Z025 as tb1_Z025"
        strsql += ",tb1.Z026 as tb1_Z026"
        strsql += ",tb1.Z031 as tb1_Z031"
        strsql += ",tb1.Z032 as tb1_Z032"
        strsql += ",tb1.Z033 as tb1_Z033"
        strsql += ",tb1.Z034 as tb1_Z034"
        strsql += ",tb1.Z035 as tb1_Z035"
        strsql += ",tb1.Z036 as tb1_Z036"
        strsql += ",tb1.Z041 as tb1_Z041"
        strsql += ",tb1.Z042 as tb1_Z042"
        strsql += ",tb1.Z043 as tb1_Z043"
        strsql += ",tb1.Z044 as tb1_Z044"
        strsql += ",tb1.Z045 as tb1_Z045"
        strsql += ",tb1.Z046 as tb1_Z046"
        strsql += ",tb1.Z051 as tb1_Z051"
        strsql += ",tb1.Z052 as tb1_Z052"
        strsql += ",tb1.Z053 as tb1_Z053"
        strsql += ",tb1.Z054 as tb1_Z054"
        strsql += ",tb1.Z055 as tb1_Z055"
        strsql += ",tb1.Z056 as tb1_Z056"
        strsql += ",tb1.Z061 as tb1_Z061"
        strsql += ",tb1.Z062 as tb1_Z062"
        strsql += ",tb1.Z063 as tb1_Z063"
        strsql += ",tb1.Z064 as tb1_Z064"
        strsql += ",tb1.Z065 as tb1_Z065"
        strsql += ",tb1.Z066 as tb1_Z066"
        strsql += ",tb1.Z071 as tb1_Z071"
        strsql += ",tb1.Z072 as tb1_Z072"
        strsql += ",tb1.Z075 as tb1_Z075"
        strsql += ",tb1.Z076 as tb1_Z076"
        strsql += ",tb1.Z081 as tb1_Z081"
        strsql += ",tb1.Z082 as tb1_Z082"
        strsql += ",tb1.Z083 as tb1_Z083"
        strsql += ",tb1.Z084 as tb1_Z084"
        strsql += ",tb1.Z085 as tb1_Z085"
        strsql += ",tb1.Z086 as tb1_Z086"
        strsql += ",tb1.Z155 as tb1_Z155"
        strsql += ",tb1.Z156 as tb1_Z156"
        strsql += ",tb1.Z091 as tb1_Z091"
        strsql += ",tb1.Z092 as tb1_Z092"
        strsql += ",tb1.Z102 as tb1_Z102"
        strsql += ",tb1.Z103A as tb1_Z103A"
        strsql += ",tb1.Z103B as tb1_Z103B"
        strsql += ",tb1.Z103 as tb1_Z103"
        strsql += ",tb1.Z104 as tb1_Z104"
        strsql += ",tb1.Z161 as tb1_Z161"
        strsql += ",tb1.Z105 as tb1_Z105"
        strsql += ",tb1.入力フラグ as tb1_入力フラグ"
        strsql += ",tb1.Z131 as tb1_Z131"
        strsql += ",tb1.Z132 as tb1_Z132"
        strsql += ",tb1.Z141 as tb1_Z141"
        strsql += ",tb1.Z142 as tb1_Z142"
        strsql += ",tb1.省令8条 as tb1_省令8条"
        strsql += " from 様式21 as tb1"
        strsql += "  where tb1.年度 =  " & "'" & FiscalYear & "' "
        strsql += " and  tb1.都道府県番号 =  " & PrefectureNumber.ToString
        ' gikbn1 is written into the SQL as a literal, so the database itself picks the branch: 0
        ' keeps only the row for InsurerNumber, 1 keeps every insurer flagged SEL = 1 in 保険者マスタ,
        ' and any other value matches nothing, so nothing is updated and the method still returns
        ' True.
        strsql += "  and  (( " & gikbn1.ToString & " = 0 "
        strsql += " and  tb1.保険者番号 =  " & InsurerNumber.ToString & ")"
        strsql += "  or  ( " & gikbn1.ToString & "= 1 "
        ' This is a correlated subquery per row; an insurer with no 保険者マスタ entry yields NULL here,
        ' which never equals 1, so that row is skipped.
        strsql += " and   (select SEL from 保険者マスタ "
        strsql += "where  TCD = tb1.都道府県番号 "
        strsql += " and  HCD = tb1.保険者番号) "
        strsql += " = 1)) "
        Try
            dr = _database.ExecuteSql2(strsql)
            If dr.HasRows = True Then
                While dr.Read = True
                    ' Year, prefecture and insurer are kept so that the Refer and Refer2 lookups
                    ' below fetch figures for exactly the same key as this row.
                    Dim 年度 As Date = dr("tb1_年度")
                    Dim TCD7 As Decimal = dr("tb1_都道府県番号")
                    Dim HCD7 As Decimal = dr("tb1_保険者番号")
                    ' These direct Decimal conversions throw if a column holds NULL, and the Catch
                    ' below turns that into a 変21更 exception.
                    Dim A021 As Decimal = dr("tb1_Z013")
                    Dim A022 As Decimal = dr("tb1_Z014")
                    Dim G025 As Decimal = dr("tb1_Z021")
                    Dim G026 As Decimal = dr("tb1_Z022")
                    Dim G027 As Decimal = dr("tb1_Z023")
                    Dim H023 As Decimal = dr("tb1_Z024")
                    Dim H024 As Decimal = dr("tb1_Z025")
                    Dim H025 As Decimal = dr("tb1_Z026")
                    Dim G037 As Decimal = dr("tb1_Z031")
                    Dim G038 As Decimal = dr("tb1_Z032")
                    Dim G039 As Decimal = dr("tb1_Z033")
                    Dim H034 As Decimal = dr("tb1_Z034")
                    Dim H035 As Decimal = dr("tb1_Z035")
                    Dim H036 As Decimal = dr("tb1_Z036")
                    Dim G049 As Decimal = dr("tb1_Z041")
                    Dim G050 As Decimal = dr("tb1_Z042")
                    Dim G051 As Decimal = dr("tb1_Z043")
                    Dim H048 As Decimal = dr("tb1_Z044")
                    Dim H049 As Decimal = dr("tb1_Z045")
                    Dim H050 As Decimal = dr("tb1_Z046")
                    Dim G061 As Decimal = dr("tb1_Z051")
                    Dim G062 As Decimal = dr("tb1_Z052")
                    Dim G063 As Decimal = dr("tb1_Z053")
                    Dim H060 As Decimal = dr("tb1_Z054")
                    Dim H061 As Decimal = dr("tb1_Z055")
                    Dim H062 As Decimal = dr("tb1_Z056")
                    Dim G073 As Decimal = dr("tb1_Z061")
                    Dim G074 As Decimal = dr("tb1_Z062")
                    Dim G075 As Decimal = dr("tb1_Z063")
                    Dim H072 As Decimal = dr("tb1_Z064")
                    Dim H073 As Decimal = dr("tb1_Z065")
                    Dim H074 As Decimal = dr("tb1_Z066")
                    Dim H077 As Decimal = dr("tb1_Z071")
                    Dim H078 As Decimal = dr("tb1_Z072")
                    Dim H081 As Decimal = dr("tb1_Z075")
                    Dim H082 As Decimal = dr("tb1_Z076")
                    Dim G093 As Decimal = dr("tb1_Z085")
                    Dim G094 As Decimal = dr("tb1_Z086")
                    Dim H094 As Decimal = dr("tb1_Z092")
                    Dim H102 As Decimal = dr("tb1_Z103B")
                    Dim 集計_点数 As Decimal = dr("tb1_Z161")
                    ' Each total adds the same position across the groups. For example, 合計_入院以外の居宅
                    ' takes the second column of each group (Z022, Z032, Z042, Z052, Z062) plus
                    ' Z072.
                    Dim 合計_入院以外の居宅 As Decimal = G026 + G038 + G050 + G062 + G074 + H078
                    Dim 合計_同一なら看護職員 As Decimal = H023 + H034 + H048 + H060 + H072
                    Dim 合計_看護職員ではない As Decimal = H025 + H036 + H050 + H062 + H074 + H082 + G094
                    ' The three totals plus Z092 are divided by 1000 and rounded down. For
                    ' example, a sum of 2,499,999 gives 2,499.999, which becomes 2,499.
                    Dim 合計_計 As Decimal = _commonHelper.Round((合計_入院以外の居宅 + 合計_同一なら看護職員 + 合計_看護職員ではない + H094) / 1000, 0, enmRoundType.ROUND_DOWN)
                    Dim 合計_同一なら看護職員B As Decimal = Me.Refer2("様式X1", "X064X", "年度 = '" & 年度 & "' And 都道府県番号 = " & TCD7 & " And 保険者番号 = " & HCD7, "")
                    ' Guarding on a zero divisor gives 0 instead of a division error. With
                    ' 様式32.A066 = 50, Z103B = 30 and 合計_同一なら看護職員B = 400, the result is 1,500 / 400
                    ' = 3.75, rounded down to 3.
                    Dim 合計_同一なら看護職員比率 As Decimal = _commonHelper.Round(If(合計_同一なら看護職員B = 0, 0D, (Me.Refer2("様式32", "A066", "年度 = '" & 年度 & "' And 都道府県番号 = " & TCD7 & " And 保険者番号 = " & HCD7, "") * H102) / 合計_同一なら看護職員B), 0, enmRoundType.ROUND_DOWN)
                    Dim 合計_同一なら看護職員合計 As Decimal = Me.Refer2("様式3", "A056", "年度 = '" & 年度 & "' And 都道府県番号 = " & TCD7 & " And 保険者番号 = " & HCD7, "") + 合計_同一なら看護職員比率 + Me.Refer2("様式32", "A094", "年度 = '" & 年度 & "' And 都道府県番号 = " & TCD7 & " And 保険者番号 = " & HCD7, "")
                    Dim 居宅等_居宅介護支援_看護介助_同一区分比率 As Decimal
                    ' A zero divisor forces the percentage to 0. Otherwise, 合計_計 = 2,499 against a
                    ' total of 60,000 gives 4.165, rounded down to 4.
                    If 合計_同一なら看護職員合計 = 0 Then
                        居宅等_居宅介護支援_看護介助_同一区分比率 = 0
                    Else
                        居宅等_居宅介護支援_看護介助_同一区分比率 = _commonHelper.Round(合計_計 / 合計_同一なら看護職員合計 * 100, 0, enmRoundType.ROUND_DOWN)
                    End If
                    ' NULL text columns become empty strings. They are written back below with
                    ' quotes doubled, so existing text is rewritten unchanged and NULLs become
                    ' empty text.
                    Dim strZ011 As String = If(IsDBNull(dr("tb1_Z011")), "", dr("tb1_Z011"))
                    Dim strZ012 As String = If(IsDBNull(dr("tb1_Z012")), "", dr("tb1_Z012"))
                    Dim strZ131 As String = If(IsDBNull(dr("tb1_Z131")), "", dr("tb1_Z131"))
                    Dim strZ141 As String = If(IsDBNull(dr("tb1_Z141")), "", dr("tb1_Z141"))
                    ' Writes the group totals to Z081–Z084, Z155 and Z156 and the derived figures
                    ' to Z102–Z105. Z103B is only read, never changed.
                    strsql2 = "UPDATE 様式21 SET "
                    strsql2 += " Z081 =  " & G025 + G037 + G049 + G061 + G073 + H077
                    strsql2 += ",Z082 =  " & 合計_入院以外の居宅
                    strsql2 += ",Z083 =  " & G027 + G039 + G051 + G063 + G075
                    strsql2 += ",Z084 =  " & 合計_同一なら看護職員
                    strsql2 += ",Z155 =  " & H024 + H035 + H049 + H061 + H073 + H081 + G093
                    strsql2 += ",Z156 =  " & 合計_看護職員ではない
                    strsql2 += ",Z102 =  " & 合計_計
                    strsql2 += ",Z103A =  " & 合計_同一なら看護職員B
                    strsql2 += ",Z103 =  " & 合計_同一なら看護職員合計
                    strsql2 += ",Z104 =  " & 居宅等_居宅介護支援_看護介助_同一区分比率
                    ' A row whose 入力フラグ is 1 keeps its stored Z105. Otherwise Z105 is non-zero
                    ' only when Z013 and Z014 are both 1 and the percentage is at least 3. In that
                    ' case it is (合計_計 − Z161) × 8/10 rounded down, so 2,499 − 1,000 gives
                    ' 1,199.2, which becomes 1,199.
                    strsql2 += ",Z105 =  " & If(dr.Item("tb1_入力フラグ") <> 1, If(A021 = 1 And A022 = 1, If(居宅等_居宅介護支援_看護介助_同一区分比率 >= 3, _commonHelper.Round((合計_計 - 集計_点数) * 8 / 10, 0, enmRoundType.ROUND_DOWN), 0), 0), dr.Item("tb1_Z105"))
                    ' 省令8条 is replaced with 算定省令.変更 for the same NENDO/TCD/HCD, with single quotes
                    ' doubled so the text stays inside the SQL literal.
                    strsql2 += ",省令8条 =  " & "'" & Replace(Me.Refer("算定省令", "変更", "NENDO = '" & 年度 & "' And TCD = " & TCD7 & " And HCD = " & HCD7, ""), "'", "''") & "'"
                    strsql2 += ",Z011 = '" & Replace(strZ011, "'", "''") & "'"
                    strsql2 += ",Z012 = '" & Replace(strZ012, "'", "''") & "'"
                    strsql2 += ",Z131 = '" & Replace(strZ131, "'", "''") & "'"
                    strsql2 += ",Z141 = '" & Replace(strZ141, "'", "''") & "'"
                    ' Each reader row produces its own statement, targeted by its PKSEQ.
                    strsql2 += " where PKSEQ = " & dr.Item("tb1_PKSEQ")
                    strsql2 += ";"
                    _database.ExecuteSql(strsql2)
                End While
            End If
            ' This is reached only after every row has been updated; because failures are
            ' rethrown, the method either returns True or throws and never returns False.
            bret = True
        Catch ex As Exception
            ' The new message starts with the method name, and the original exception is kept as
            ' InnerException.
            Throw New Exception("変21更 " + ex.Message, ex)
        Finally
            ' The reader is disposed on both the success and failure paths.
            If dr IsNot Nothing Then dr.Dispose()
        End Try
        Return bret
    End Function
    ''' <summary>
    ''' Recomputes the percentage in Z043 from Z041 and Z042, and the amount in Z051 derived from
    ''' it.
    ''' </summary>
    Public Function 変22更(ByVal gikbn1 As Integer) As Boolean
        Dim dr As System.Data.Odbc.OdbcDataReader = Nothing
        Dim bret As Boolean = False
        Dim strsql As String
        Dim strsql2 As String
        strsql = "select "
        strsql += " tb1.PKSEQ as tb1_PKSEQ"
        strsql += ",tb1.年度 as tb1_年度"
        strsql += ",tb1.都道府県番号 as tb1_都道府県番号"
        strsql += ",tb1.保険者番号 as tb1_保険者番号"
        strsql += ",tb1.Z011 as tb1_Z011"
        strsql += ",tb1.Z012 as tb1_Z012"
        strsql += ",tb1.Z041 as tb1_Z041"
        strsql += ",tb1.Z042 as tb1_Z042"
        strsql += ",tb1.Z061 as tb1_Z061"
        strsql += ",tb1.Z043 as tb1_Z043"
        strsql += ",tb1.Z051 as tb1_Z051"
        strsql += ",tb1.入力フラグ as tb1_入力フラグ"
        strsql += ",tb1.省令8条 as tb1_省令8条"
        strsql += " from 様式22 as tb1"
        strsql += "  where tb1.年度 =  " & "'" & FiscalYear & "' "
        strsql += " and  tb1.都道府県番号 =  " & PrefectureNumber.ToString
        strsql += "  and  (( " & gikbn1.ToString & " = 0 "
        strsql += " and  tb1.保険者番号 =  " & InsurerNumber.ToString & ")"
        strsql += "  or  ( " & gikbn1.ToString & "= 1 "
        strsql += " and   (select SEL from 保険者マスタ "
        strsql += "where  TCD = tb1.都道府県番号 "
        strsql += " and  HCD = tb1.保険者番号) "
        strsql += " = 1)) "
        Try
            dr = _database.ExecuteSql2(strsql)
            If dr.HasRows = True Then
                While dr.Read = True
                    Dim 年度 As Date = dr("tb1_年度")
                    Dim TCD7 As Decimal = dr("tb1_都道府県番号")
                    Dim HCD7 As Decimal = dr("tb1_保険者番号")
                    Dim E083 As Decimal = dr("tb1_Z041")
                    Dim E084 As Decimal = dr("tb1_Z042")
                    Dim H103 As Decimal = dr("tb1_Z061")
                    ' Z041 as a share of Z041 + Z042, in percent, rounded down. For example, 30
                    ' and 70 give 30. A zero sum gives 0 instead of dividing.
                    Dim E103 As Decimal = If(E083 + E084 = 0, 0, _commonHelper.Round(E083 / (E083 + E084) * 100, 0, enmRoundType.ROUND_DOWN))
                    ' Only Z011 and Z012 are text columns rewritten here, with NULLs turned into
                    ' empty strings.
                    Dim strZ011 As String = If(IsDBNull(dr("tb1_Z011")), "", dr("tb1_Z011"))
                    Dim strZ012 As String = If(IsDBNull(dr("tb1_Z012")), "", dr("tb1_Z012"))
                    strsql2 = "UPDATE 様式22 SET "
                    strsql2 += " Z043 =  " & E103
                    ' As in 変21更, a row whose 入力フラグ is 1 keeps its stored Z051. Otherwise a
                    ' percentage of 3 or more gives (Z041 − Z061) × 8/10 rounded down, so 500 and
                    ' 200 give 240; a lower percentage gives 0.
                    strsql2 += ",Z051 =  " & If(dr.Item("tb1_入力フラグ") <> 1, If(E103 >= 3, _commonHelper.Round((E083 - H103) * 8 / 10, 0, enmRoundType.ROUND_DOWN), 0), dr.Item("tb1_Z051"))
                    strsql2 += ",省令8条 =  " & "'" & Replace(Me.Refer("算定省令", "変更", "NENDO = '" & 年度 & "' And TCD = " & TCD7 & " And HCD = " & HCD7, ""), "'", "''") & "'"
                    strsql2 += ",Z011 = '" & Replace(strZ011, "'", "''") & "'"
                    strsql2 += ",Z012 = '" & Replace(strZ012, "'", "''") & "'"
                    strsql2 += " where PKSEQ = " & dr.Item("tb1_PKSEQ")
                    strsql2 += ";"
                    _database.ExecuteSql(strsql2)
                End While
            End If
            bret = True
        Catch ex As Exception
            Throw New Exception("変22更 " + ex.Message, ex)
        Finally
            If dr IsNot Nothing Then dr.Dispose()
        End Try
        Return bret
    End Function
    ''' <summary>
    ''' Derives A023 from A022 and refreshes 省令8条. No 入力フラグ check applies here, so A023 is always
    ''' overwritten.
    ''' </summary>
    Public Function 変33更(ByVal gikbn1 As Integer) As Boolean
        Dim dr As System.Data.Odbc.OdbcDataReader = Nothing
        Dim bret As Boolean = False
        Dim strsql As String
        Dim strsql2 As String
        strsql = "select "
        strsql += " tb1.PKSEQ as tb1_PKSEQ"
        strsql += ",tb1.年度 as tb1_年度"
        strsql += ",tb1.都道府県番号 as tb1_都道府県番号"
        strsql += ",tb1.保険者番号 as tb1_保険者番号"
        strsql += ",tb1.A011 as tb1_A011"
        strsql += ",tb1.A012 as tb1_A012"
        strsql += ",tb1.A021 as tb1_A021"
        strsql += ",tb1.A022 as tb1_A022"
        strsql += ",tb1.A023 as tb1_A023"
        strsql += ",tb1.省令8条 as tb1_省令8条"
        strsql += " from 様式33 as tb1"
        strsql += "  where tb1.年度 =  " & "'" & FiscalYear & "' "
        strsql += " and  tb1.都道府県番号 =  " & PrefectureNumber.ToString
        strsql += "  and  (( " & gikbn1.ToString & " = 0 "
        strsql += " and  tb1.保険者番号 =  " & InsurerNumber.ToString & ")"
        strsql += "  or  ( " & gikbn1.ToString & "= 1 "
        strsql += " and   (select SEL from 保険者マスタ "
        strsql += "where  TCD = tb1.都道府県番号 "
        strsql += " and  HCD = tb1.保険者番号) "
        strsql += " = 1)) "
        Try
            dr = _database.ExecuteSql2(strsql)
            If dr.HasRows = True Then
                While dr.Read = True
                    Dim 年度 As Date = dr("tb1_年度")
                    Dim TCD7 As Decimal = dr("tb1_都道府県番号")
                    Dim HCD7 As Decimal = dr("tb1_保険者番号")
                    ' A022 is the only input to the calculation below.
                    Dim H3302 As Decimal = dr("tb1_A022")
                    strsql2 = "UPDATE 様式33 SET "
                    ' A positive A022 is halved and divided by 1000 using the helper's ROUND_OFF
                    ' mode rather than ROUND_DOWN; for example, 4,000 gives 2. Zero or a negative
                    ' A022 stores 0.
                    strsql2 += " A023 =  " & If(H3302 > 0, _commonHelper.Round(H3302 / 2 / 1000, 0, enmRoundType.ROUND_OFF), 0)
                    strsql2 += ",省令8条 =  " & "'" & Replace(Me.Refer("算定省令", "変更", "NENDO = '" & 年度 & "' And TCD = " & TCD7 & " And HCD = " & HCD7, ""), "'", "''") & "'"
                    ' One UPDATE per row, keyed by PKSEQ.
                    strsql2 += " where PKSEQ = " & dr.Item("tb1_PKSEQ")
                    strsql2 += ";"
                    _database.ExecuteSql(strsql2)
                End While
            End If
            bret = True
        Catch ex As Exception
            Throw New Exception("変33更 " + ex.Message, ex)
        Finally
            If dr IsNot Nothing Then dr.Dispose()
        End Try
        Return bret
    End Function
End Class
