' Recomputes, for each selected row of HENY08022, how a 施術スス amount is split among a スス share, a
' 按分 share and seven categories, then writes the results back to that same row. The method reads
' the row's seven category counts and seven HEN factors, and fetches three more totals from
' HENY10114 and HENY072 through Refer2. From these it derives rates truncated to four decimals and
' whole-number amounts, then issues one UPDATE per row keyed by PKSEQ. It depends on the class's
' FiscalYear, PrefectureNumber, InsurerNumber, _database and _commonHelper members, so those must
' be set before it is called.
Partial Public Class ClsKousinH
    ''' <summary>
    ''' (H07-1/2)更43：
    ''' </summary>
    ''' <returns></returns>
    Public Function H0702更43(ByVal gikbn1 As Integer) As Boolean
        Dim sql As String
        ' Declared outside the Try so the Finally block can dispose it; it stays Nothing if the
        ' query throws before returning a reader.
        Dim dr As Odbc.OdbcDataReader = Nothing
        ' ススUP and 按分UP are per-row totals from HENY10114; whether either is non-zero decides,
        ' further down, between the plain rates and amounts and their adjusted forms.
        Dim ススUP As Decimal
        Dim 按分UP As Decimal
        Dim 措置入院UP As Decimal
        Dim 短期入所UP As Decimal
        Dim 高額給付UP As Decimal
        Dim 訪問看護UP As Decimal
        Dim 救護施設UP As Decimal
        Dim 入院外UP As Decimal
        Dim 施術UP As Decimal
        ' HEN factors read from H404601 to H404607; each multiplies the matching 配分額 and is
        ' written back unchanged.
        Dim 措置入院HEN As Decimal
        Dim 短期入所HEN As Decimal
        Dim 高額給付HEN As Decimal
        Dim 訪問看護HEN As Decimal
        Dim 救護施設HEN As Decimal
        Dim 入院外HEN As Decimal
        Dim 施術HEN As Decimal
        ' 総人数UP sums the seven category counts; 計UP adds ススUP and 按分UP to it and is the divisor
        ' for every rate, so a zero 計UP forces all seven rates to 0.
        Dim 総人数UP As Decimal
        Dim 計UP As Decimal
        ' 施術ススUP, read from H0314 of HENY072, is the whole amount that the スス, 按分 and category
        ' shares divide between them.
        Dim 施術ススUP As Decimal
        ' Each rate is the category count divided by 計UP, truncated to four decimals: 1/3 becomes
        ' 0.3333, so the seven rates can sum to less than their exact share.
        Dim 措置入院率 As Decimal
        Dim 短期入所率 As Decimal
        Dim 高額給付率 As Decimal
        Dim 訪問看護率 As Decimal
        Dim 救護施設率 As Decimal
        Dim 入院外率 As Decimal
        Dim 施術率 As Decimal
        ' Only the 措置入院 adjusted rate differs from its plain rate: it is 1 minus the other six, so
        ' the seven adjusted rates sum to exactly 1; with counts 1, 1, 1 and nothing else, each
        ' rate is 0.3333 and 措置入院 becomes 0.3334.
        Dim 措置入院調整率 As Decimal
        Dim 短期入所調整率 As Decimal
        Dim 高額給付調整率 As Decimal
        Dim 訪問看護調整率 As Decimal
        Dim 救護施設調整率 As Decimal
        Dim 入院外調整率 As Decimal
        Dim 施術調整率 As Decimal
        ' 比率 is 0 when 計UP is 0, the plain rate when ススUP or 按分UP is non-zero (the truncation
        ' leftover then goes to those shares), and otherwise the adjusted rate.
        Dim 措置入院比率 As Decimal
        Dim 短期入所比率 As Decimal
        Dim 高額給付比率 As Decimal
        Dim 訪問看護比率 As Decimal
        Dim 救護施設比率 As Decimal
        Dim 入院外比率 As Decimal
        Dim 施術比率 As Decimal
        ' Each 額 is 施術ススUP times its 比率, truncated to a whole number; when the 比率 is 0, the
        ' category count itself is taken unchanged instead.
        Dim 措置入院額 As Decimal
        Dim 短期入所額 As Decimal
        Dim 高額給付額 As Decimal
        Dim 訪問看護額 As Decimal
        Dim 救護施設額 As Decimal
        Dim 入院外額 As Decimal
        Dim 施術額 As Decimal
        ' The 措置入院 adjusted amount is 施術ススUP minus the other six amounts, so the seven adjusted
        ' amounts sum to 施術ススUP exactly: with 施術ススUP 1000 and 比率 0.3334, 0.3333, 0.3333, the
        ' amounts are 333, 333 and 333, and the adjusted one becomes 334.
        Dim 措置入院調整額 As Decimal
        Dim 短期入所調整額 As Decimal
        Dim 高額給付調整額 As Decimal
        Dim 訪問看護調整額 As Decimal
        Dim 救護施設調整額 As Decimal
        Dim 入院外調整額 As Decimal
        Dim 施術調整額 As Decimal
        ' 配分額 follow the same switch as 比率: plain amounts when ススUP or 按分UP is non-zero, adjusted
        ' ones otherwise; 配分額計 is their sum.
        Dim 措置入院配分額 As Decimal
        Dim 短期入所配分額 As Decimal
        Dim 高額給付配分額 As Decimal
        Dim 訪問看護配分額 As Decimal
        Dim 救護施設配分額 As Decimal
        Dim 入院外配分額 As Decimal
        Dim 施術配分額 As Decimal
        Dim 配分額計 As Decimal
        ' Each HEN額 is its 配分額 times its HEN factor, truncated to a whole number.
        Dim 措置入院HEN額 As Decimal
        Dim 短期入所HEN額 As Decimal
        Dim 高額給付HEN額 As Decimal
        Dim 訪問看護HEN額 As Decimal
        Dim 救護施設HEN額 As Decimal
        Dim 入院外HEN額 As Decimal
        Dim 施術HEN額 As Decimal
        Dim HEN額計 As Decimal
        ' When ススUP is non-zero, 按分率 is 按分UP divided by 計UP. When ススUP is 0 and 按分UP is not, it is
        ' 1 minus the seven 比率, taking up the truncation leftover. Otherwise it is 0. In every
        ' case it is truncated to four decimals.
        Dim 按分率 As Decimal
        ' 按分額 mirrors that. When ススUP is non-zero, it is 施術ススUP times 按分率, or 按分UP itself if the
        ' rate is 0. Otherwise it is the remainder 施術ススUP minus 配分額計 when 按分UP is non-zero, and 0
        ' when it is not.
        Dim 按分額 As Decimal
        ' スス額 is what 施術ススUP leaves after 按分額 and 配分額計, so it absorbs the rounding remainder.
        ' Example: ススUP 100, 按分UP 50, counts 30 and 20 give 計UP 200 and rates 0.15 and 0.1; with
        ' 施術ススUP 10001 the amounts are 1500 and 1000, 按分額 is 2500, and スス額 is 5001.
        Dim スス額 As Decimal
        Dim StrSQL As String

        ' A failure never returns False, because the Catch rethrows; False stands only until the
        ' loop finishes.
        H0702更43 = False
        ' Selects every column that the UPDATE below rewrites, plus PKSEQ to key it.
        sql = "select "
        sql = sql & " tb1.PKSEQ as tb1_PKSEQ"
        sql = sql & ",tb1.NENDO as tb1_NENDO"
        sql = sql & ",tb1.TUKI as tb1_TUKI"
        sql = sql & ",tb1.TCD as tb1_TCD"
        sql = sql & ",tb1.HCD as tb1_HCD"
        sql = sql & ",tb1.DIV as tb1_DIV"
        sql = sql & ",tb1.CHKKEY as tb1_CHKKEY"
        sql = sql & ",tb1.H4021 as tb1_H4021"
        sql = sql & ",tb1.H4022 as tb1_H4022"
        sql = sql & ",tb1.H4023 as tb1_H4023"
        sql = sql & ",tb1.H4031 as tb1_H4031"
        sql = sql & ",tb1.H4032 as tb1_H4032"
        sql = sql & ",tb1.H4033 as tb1_H4033"
        sql = sql & ",tb1.H404101 as tb1_H404101"
        sql = sql & ",tb1.H404102 as tb1_H404102"
        sql = sql & ",tb1.H404103 as tb1_H404103"
        sql = sql & ",tb1.H404104 as tb1_H404104"
        sql = sql & ",tb1.H404105 as tb1_H404105"
        sql = sql & ",tb1.H404106 as tb1_H404106"
        sql = sql & ",tb1.H404107 as tb1_H404107"
        sql = sql & ",tb1.H404201 as tb1_H404201"
        sql = sql & ",tb1.H404202 as tb1_H404202"
        sql = sql & ",tb1.H404203 as tb1_H404203"
        sql = sql & ",tb1.H404204 as tb1_H404204"
        sql = sql & ",tb1.H404205 as tb1_H404205"
        sql = sql & ",tb1.H404206 as tb1_H404206"
        sql = sql & ",tb1.H404207 as tb1_H404207"
        sql = sql & ",tb1.H404301 as tb1_H404301"
        sql = sql & ",tb1.H404302 as tb1_H404302"
        sql = sql & ",tb1.H404303 as tb1_H404303"
        sql = sql & ",tb1.H404304 as tb1_H404304"
        sql = sql & ",tb1.H404305 as tb1_H404305"
        sql = sql & ",tb1.H404306 as tb1_H404306"
        sql = sql & ",tb1.H404307 as tb1_H404307"
        sql = sql & ",tb1.H404601 as tb1_H404601"
        sql = sql & ",tb1.H404602 as tb1_H404602"
        sql = sql & ",tb1.H404603 as tb1_H404603"
        sql = sql & ",tb1.H404604 as tb1_H404604"
        sql = sql & ",tb1.H404605 as tb1_H404605"
        sql = sql & ",tb1.H404606 as tb1_H404606"
        sql = sql & ",tb1.H404607 as tb1_H404607"
        sql = sql & ",tb1.H404701 as tb1_H404701"
        sql = sql & ",tb1.H404702 as tb1_H404702"
        sql = sql & ",tb1.H404703 as tb1_H404703"
        sql = sql & ",tb1.H404704 as tb1_H404704"
        sql = sql & ",tb1.H404705 as tb1_H404705"
        sql = sql & ",tb1.H404706 as tb1_H404706"
        sql = sql & ",tb1.H404707 as tb1_H404707"
        sql = sql & ",tb1.H4171 as tb1_H4171"
        sql = sql & ",tb1.H4173 as tb1_H4173"
        sql = sql & ",tb1.H4177 as tb1_H4177"
        sql = sql & ",tb1.H4181 as tb1_H4181"
        sql = sql & ",tb1.H4183 as tb1_H4183"
        sql = sql & ",tb1.H4187 as tb1_H4187"
        sql = sql & " from HENY08022 as tb1"
        ' gikbn1 chooses the scope: 0 limits rows to InsurerNumber, while 1 takes every HCD whose
        ' 保険者マスタ row for the same TCD has SEL = 1; any other value matches no row. In both cases
        ' HCD must also lie between 300 and 887.
        sql = sql & "  where " &
            "tb1.NENDO =  '" & FiscalYear & "'" _
            & "  and  tb1.TCD =  " & PrefectureNumber.ToString & "" _
            & "  and  ((tb1.HCD =  " & InsurerNumber.ToString & "" _
            & "  and   " & gikbn1.ToString & " = 0)" _
            & " or (" _
            & " (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1 " _
            & " and   " & gikbn1.ToString & "= 1))" _
            & " " _
            & " and  tb1.HCD between 300 and 887 "

        Try
            ' The reader stays open through the loop, so each UPDATE below runs while the reader
            ' is still positioned on its row.
            dr = _database.ExecuteSql2(sql)
            If dr.HasRows = True Then
                ' Rows are handled independently; every working variable is reassigned on each
                ' pass before it is used.
                Do Until dr.Read = False
                    ススUP = Refer2("HENY10114",
                                   "H0011-H0014+H0071-H0074+H0171-H0174",
                                   "NENDO = '" & dr("tb1_NENDO") & "'" _
                                   & " And " & "TCD" & " = " & dr("tb1_TCD") _
                                   & " And " & "HCD" & " = " & dr("tb1_HCD") _
                                   ,
                                   ""
                                   )
                    按分UP = Refer2("HENY10114",
                                   "H0031-H0034+H0051-H0054+H0091-H0094+H0111-H0114+H0161-H0164",
                                   "NENDO = '" & dr("tb1_NENDO") & "'" _
                                   & " And " & "TCD" & " = " & dr("tb1_TCD") _
                                   & " And " & "HCD" & " = " & dr("tb1_HCD") _
                                   ,
                                   ""
                                   )
                    措置入院UP = CDec(dr("tb1_H404101"))
                    短期入所UP = CDec(dr("tb1_H404102"))
                    高額給付UP = CDec(dr("tb1_H404103"))
                    訪問看護UP = CDec(dr("tb1_H404104"))
                    救護施設UP = CDec(dr("tb1_H404105"))
                    入院外UP = CDec(dr("tb1_H404106"))
                    施術UP = CDec(dr("tb1_H404107"))
                    措置入院HEN = CDec(dr("tb1_H404601"))
                    短期入所HEN = CDec(dr("tb1_H404602"))
                    高額給付HEN = CDec(dr("tb1_H404603"))
                    訪問看護HEN = CDec(dr("tb1_H404604"))
                    救護施設HEN = CDec(dr("tb1_H404605"))
                    入院外HEN = CDec(dr("tb1_H404606"))
                    施術HEN = CDec(dr("tb1_H404607"))

                    総人数UP = 措置入院UP + 短期入所UP + 高額給付UP + 訪問看護UP + 救護施設UP + 入院外UP + 施術UP

                    計UP = ススUP + 按分UP + 総人数UP

                    施術ススUP = Refer2("HENY072",
                                   "H0314",
                                   "NENDO = '" & dr("tb1_NENDO") & "'" _
                                   & " And " & "TCD" & " = " & dr("tb1_TCD") _
                                   & " And " & "HCD" & " = " & dr("tb1_HCD") _
                                   ,
                                   ""
                                   )

                    措置入院率 = _commonHelper.Round(If(計UP = 0, 0, 措置入院UP / 計UP), 4, enmRoundType.ROUND_DOWN)
                    短期入所率 = _commonHelper.Round(If(計UP = 0, 0, 短期入所UP / 計UP), 4, enmRoundType.ROUND_DOWN)
                    高額給付率 = _commonHelper.Round(If(計UP = 0, 0, 高額給付UP / 計UP), 4, enmRoundType.ROUND_DOWN)
                    訪問看護率 = _commonHelper.Round(If(計UP = 0, 0, 訪問看護UP / 計UP), 4, enmRoundType.ROUND_DOWN)
                    救護施設率 = _commonHelper.Round(If(計UP = 0, 0, 救護施設UP / 計UP), 4, enmRoundType.ROUND_DOWN)
                    入院外率 = _commonHelper.Round(If(計UP = 0, 0, 入院外UP / 計UP), 4, enmRoundType.ROUND_DOWN)
                    施術率 = _commonHelper.Round(If(計UP = 0, 0, 施術UP / 計UP), 4, enmRoundType.ROUND_DOWN)
                    措置入院調整率 = 1 - (短期入所率 + 高額給付率 + 訪問看護率 + 救護施設率 + 入院外率 + 施術率)
                    短期入所調整率 = 短期入所率
                    高額給付調整率 = 高額給付率
                    訪問看護調整率 = 訪問看護率
                    救護施設調整率 = 救護施設率
                    入院外調整率 = 入院外率
                    施術調整率 = 施術率
                    措置入院比率 = If(計UP = 0, 0,
                                     If(ススUP <> 0 Or 按分UP <> 0,
                                         措置入院率,
                                         措置入院調整率
                                     ))
                    短期入所比率 = If(計UP = 0, 0,
                                     If(ススUP <> 0 Or 按分UP <> 0,
                                         短期入所率,
                                         短期入所調整率
                                     ))
                    高額給付比率 = If(計UP = 0, 0,
                                     If(ススUP <> 0 Or 按分UP <> 0,
                                         高額給付率,
                                         高額給付調整率
                                     ))
                    訪問看護比率 = If(計UP = 0, 0,
                                     If(ススUP <> 0 Or 按分UP <> 0,
                                         訪問看護率,
                                         訪問看護調整率
                                     ))
                    救護施設比率 = If(計UP = 0, 0,
                                     If(ススUP <> 0 Or 按分UP <> 0,
                                         救護施設率,
                                         救護施設調整率
                                     ))
                    入院外比率 = If(計UP = 0, 0,
                                     If(ススUP <> 0 Or 按分UP <> 0,
                                         入院外率,
                                         入院外調整率
                                     ))
                    施術比率 = If(計UP = 0, 0,
                                     If(ススUP <> 0 Or 按分UP <> 0,
                                         施術率,
                                         施術調整率
                                     ))

                    措置入院額 = _commonHelper.Round(If(措置入院比率 = 0, 措置入院UP, 施術ススUP * 措置入院比率), 0, enmRoundType.ROUND_DOWN)
                    短期入所額 = _commonHelper.Round(If(短期入所比率 = 0, 短期入所UP, 施術ススUP * 短期入所比率), 0, enmRoundType.ROUND_DOWN)
                    高額給付額 = _commonHelper.Round(If(高額給付比率 = 0, 高額給付UP, 施術ススUP * 高額給付比率), 0, enmRoundType.ROUND_DOWN)
                    訪問看護額 = _commonHelper.Round(If(訪問看護比率 = 0, 訪問看護UP, 施術ススUP * 訪問看護比率), 0, enmRoundType.ROUND_DOWN)
                    救護施設額 = _commonHelper.Round(If(救護施設比率 = 0, 救護施設UP, 施術ススUP * 救護施設比率), 0, enmRoundType.ROUND_DOWN)
                    入院外額 = _commonHelper.Round(If(入院外比率 = 0, 入院外UP, 施術ススUP * 入院外比率), 0, enmRoundType.ROUND_DOWN)
                    施術額 = _commonHelper.Round(If(施術比率 = 0, 施術UP, 施術ススUP * 施術比率), 0, enmRoundType.ROUND_DOWN)
                    措置入院調整額 = 施術ススUP - (短期入所額 + 高額給付額 + 訪問看護額 + 救護施設額 + 入院外額 + 施術額)
                    短期入所調整額 = 短期入所額
                    高額給付調整額 = 高額給付額
                    訪問看護調整額 = 訪問看護額
                    救護施設調整額 = 救護施設額
                    入院外調整額 = 入院外額
                    施術調整額 = 施術額
                    措置入院配分額 = If(ススUP <> 0 Or 按分UP <> 0, 措置入院額, 措置入院調整額)
                    短期入所配分額 = If(ススUP <> 0 Or 按分UP <> 0, 短期入所額, 短期入所調整額)
                    高額給付配分額 = If(ススUP <> 0 Or 按分UP <> 0, 高額給付額, 高額給付調整額)
                    訪問看護配分額 = If(ススUP <> 0 Or 按分UP <> 0, 訪問看護額, 訪問看護調整額)
                    救護施設配分額 = If(ススUP <> 0 Or 按分UP <> 0, 救護施設額, 救護施設調整額)
                    入院外配分額 = If(ススUP <> 0 Or 按分UP <> 0, 入院外額, 入院外調整額)
                    施術配分額 = If(ススUP <> 0 Or 按分UP <> 0, 施術額, 施術調整額)
                    配分額計 = 措置入院配分額 + 短期入所配分額 + 高額給付配分額 + 訪問看護配分額 + 救護施設配分額 + 入院外配分額 + 施術配分額

                    措置入院HEN額 = _commonHelper.Round(措置入院配分額 * 措置入院HEN, 0, enmRoundType.ROUND_DOWN)
                    短期入所HEN額 = _commonHelper.Round(短期入所配分額 * 短期入所HEN, 0, enmRoundType.ROUND_DOWN)
                    高額給付HEN額 = _commonHelper.Round(高額給付配分額 * 高額給付HEN, 0, enmRoundType.ROUND_DOWN)
                    訪問看護HEN額 = _commonHelper.Round(訪問看護配分額 * 訪問看護HEN, 0, enmRoundType.ROUND_DOWN)
                    救護施設HEN額 = _commonHelper.Round(救護施設配分額 * 救護施設HEN, 0, enmRoundType.ROUND_DOWN)
                    入院外HEN額 = _commonHelper.Round(入院外配分額 * 入院外HEN, 0, enmRoundType.ROUND_DOWN)
                    施術HEN額 = _commonHelper.Round(施術配分額 * 施術HEN, 0, enmRoundType.ROUND_DOWN)
                    ' HEN額計 goes to H4177 and also, together with スス額 and 按分額, into the H4187
                    ' total.
                    HEN額計 = 措置入院HEN額 + 短期入所HEN額 + 高額給付HEN額 + 訪問看護HEN額 + 救護施設HEN額 + 入院外HEN額 + 施術HEN額

                    按分率 = _commonHelper.Round(If(ススUP <> 0,
                                                   If(計UP <> 0, 按分UP / 計UP, 0),
                                                   If(按分UP = 0, 0, 1 - (措置入院比率 + 短期入所比率 + 高額給付比率 + 訪問看護比率 + 救護施設比率 + 入院外比率 + 施術比率))
                                                   ), 4, enmRoundType.ROUND_DOWN)
                    按分額 = _commonHelper.Round(If(ススUP <> 0,
                                                   If(按分率 = 0, 按分UP, 施術ススUP * 按分率),
                                                   If(按分UP = 0, 0, 施術ススUP - 配分額計)
                                                   ), 0, enmRoundType.ROUND_DOWN)
                    スス額 = If(ススUP = 0, 0, 施術ススUP - 按分額 - 配分額計)

                    ' NENDO, TCD, HCD, DIV and CHKKEY are written back with the values just read,
                    ' so they keep their values; CHKKEY has its single quotes doubled for the SQL
                    ' literal.
                    StrSQL = "UPDATE HENY08022 SET "
                    StrSQL += " NENDO =  '" & dr("tb1_NENDO") & "'"
                    StrSQL += ",TCD =  " & dr("tb1_TCD")
                    StrSQL += ",HCD =  " & dr("tb1_HCD")
                    StrSQL += ",DIV =  " & dr("tb1_DIV")
                    StrSQL += ",CHKKEY =  '" & dr("tb1_CHKKEY").ToString.Replace("'", "''") & "'"
                    StrSQL += ",H4021 =  " & ススUP
                    ' H4022 is the スス share of the rates: 1 minus 按分率 minus the seven 比率, or 0
                    ' when ススUP is 0; in the example above it is 1 − 0.25 − 0.25 = 0.5.
                    StrSQL += ",H4022 =  " & If(ススUP = 0, 0, 1 - 按分率 - (措置入院比率 + 短期入所比率 + 高額給付比率 + 訪問看護比率 + 救護施設比率 + 入院外比率 + 施術比率))
                    StrSQL += ",H4023 =  " & スス額
                    StrSQL += ",H4031 =  " & 按分UP
                    StrSQL += ",H4032 =  " & 按分率
                    StrSQL += ",H4033 =  " & 按分額
                    ' Category counts and HEN factors are written back as read; only the derived
                    ' columns take new values.
                    StrSQL += ",H404101 =  " & 措置入院UP
                    StrSQL += ",H404102 =  " & 短期入所UP
                    StrSQL += ",H404103 =  " & 高額給付UP
                    StrSQL += ",H404104 =  " & 訪問看護UP
                    StrSQL += ",H404105 =  " & 救護施設UP
                    StrSQL += ",H404106 =  " & 入院外UP
                    StrSQL += ",H404107 =  " & 施術UP
                    StrSQL += ",H404201 =  " & 措置入院比率
                    StrSQL += ",H404202 =  " & 短期入所比率
                    StrSQL += ",H404203 =  " & 高額給付比率
                    StrSQL += ",H404204 =  " & 訪問看護比率
                    StrSQL += ",H404205 =  " & 救護施設比率
                    StrSQL += ",H404206 =  " & 入院外比率
                    StrSQL += ",H404207 =  " & 施術比率
                    StrSQL += ",H404301 =  " & 措置入院配分額
                    StrSQL += ",H404302 =  " & 短期入所配分額
                    StrSQL += ",H404303 =  " & 高額給付配分額
                    StrSQL += ",H404304 =  " & 訪問看護配分額
                    StrSQL += ",H404305 =  " & 救護施設配分額
                    StrSQL += ",H404306 =  " & 入院外配分額
                    StrSQL += ",H404307 =  " & 施術配分額
                    StrSQL += ",H404601 =  " & 措置入院HEN
                    StrSQL += ",H404602 =  " & 短期入所HEN
                    StrSQL += ",H404603 =  " & 高額給付HEN
                    StrSQL += ",H404604 =  " & 訪問看護HEN
                    StrSQL += ",H404605 =  " & 救護施設HEN
                    StrSQL += ",H404606 =  " & 入院外HEN
                    StrSQL += ",H404607 =  " & 施術HEN
                    StrSQL += ",H404701 =  " & 措置入院HEN額
                    StrSQL += ",H404702 =  " & 短期入所HEN額
                    StrSQL += ",H404703 =  " & 高額給付HEN額
                    StrSQL += ",H404704 =  " & 訪問看護HEN額
                    StrSQL += ",H404705 =  " & 救護施設HEN額
                    StrSQL += ",H404706 =  " & 入院外HEN額
                    StrSQL += ",H404707 =  " & 施術HEN額
                    StrSQL += ",H4171 =  " & 総人数UP
                    StrSQL += ",H4173 =  " & 配分額計
                    StrSQL += ",H4177 =  " & HEN額計
                    StrSQL += ",H4181 =  " & 計UP
                    StrSQL += ",H4183 =  " & 施術ススUP
                    ' This total weights the category part by the HEN factors, while スス額 and 按分額
                    ' enter unweighted.
                    StrSQL += ",H4187 =  " & (スス額 + 按分額 + HEN額計)
                    ' PKSEQ alone identifies the row to update.
                    StrSQL += " where PKSEQ = " & dr("tb1_PKSEQ") & ";"

                    ' Each row's statement runs as soon as that row is computed; if one fails the
                    ' loop stops, and this method does nothing to undo rows already updated.
                    _database.ExecuteSql(StrSQL)
                Loop
            End If

            ' Reached once every selected row has been updated, or when no row matched.
            H0702更43 = True
            Exit Function

        Catch ex As System.Exception
            ' Prefixes the method name to the message and keeps the original exception as the
            ' inner exception.
            Throw New Exception("H0702更43 " & ex.Message, ex)
        Finally
            ' Runs on success, after Exit Function and on error alike, releasing the reader.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try
    End Function

End Class
