' Recalculates the derived columns of JISY081 rows for FiscalYear and PrefectureNumber, and either
' for InsurerNumber alone or for every HCD flagged SEL = 1 in 保険者マスタ, depending on the argument.
' Each selected row is read once, its stored input columns are combined with per-row values
' fetched from JISY08F122 through Refer2 and with a rate from 基礎率 chosen by the HCD band, and the
' results are written back by PKSEQ in one UPDATE per row. The ten 入力フラグ columns decide, group by
' group, whether result columns are recalculated or their stored values are kept and carried into
' the totals. The reader over the selected rows stays open while each UPDATE runs, so every row's
' update is issued before the next row is read.
Option Explicit On
Partial Public Class ClsKousinJ
    ''' <summary>
    ''' gikbn1 picks the scope: 0 matches only rows whose HCD equals InsurerNumber, and 1 matches
    ''' every HCD whose 保険者マスタ row has SEL = 1. Any other value satisfies neither branch of the
    ''' filter, so no row is selected and the method finishes with True. The result is True on
    ''' completion; on any error the method throws instead of returning.
    ''' </summary>
    Public Function J07011更(ByVal gikbn1 As Integer) As Boolean

        ' Stays False only on the path that throws, so callers see either True or an exception.
        Dim rtn As Boolean = False
        Dim sql As String
        ' Starts as Nothing so the Finally block can test it even when ExecuteSql2 throws before
        ' assigning it.
        Dim dr As Odbc.OdbcDataReader = Nothing

        ' Every column is selected under a tb1_ alias, and the loop reads values by these aliases,
        ' so renaming an alias means changing the matching dr(...) lookup as well.
        sql = "select "
        sql = sql & " tb1.PKSEQ as tb1_PKSEQ"
        sql = sql & ",tb1.NENDO as tb1_NENDO"
        sql = sql & ",tb1.TUKI as tb1_TUKI"
        sql = sql & ",tb1.TCD as tb1_TCD"
        sql = sql & ",tb1.HCD as tb1_HCD"
        sql = sql & ",tb1.DIV as tb1_DIV"
        sql = sql & ",tb1.CHKKEY as tb1_CHKKEY"
        sql = sql & ",tb1.J0001 as tb1_J0001"
        sql = sql & ",tb1.J0011 as tb1_J0011"
        sql = sql & ",tb1.J0012 as tb1_J0012"
        sql = sql & ",tb1.J0013 as tb1_J0013"
        sql = sql & ",tb1.J0014 as tb1_J0014"
        sql = sql & ",tb1.J0015 as tb1_J0015"
        sql = sql & ",tb1.J0016 as tb1_J0016"
        sql = sql & ",tb1.J0017 as tb1_J0017"
        sql = sql & ",tb1.J0018 as tb1_J0018"
        sql = sql & ",tb1.J0019 as tb1_J0019"
        sql = sql & ",tb1.J0021 as tb1_J0021"
        sql = sql & ",tb1.J0022 as tb1_J0022"
        sql = sql & ",tb1.J0023 as tb1_J0023"
        sql = sql & ",tb1.J0024 as tb1_J0024"
        sql = sql & ",tb1.J0025 as tb1_J0025"
        sql = sql & ",tb1.J0026 as tb1_J0026"
        sql = sql & ",tb1.J0027 as tb1_J0027"
        sql = sql & ",tb1.J0028 as tb1_J0028"
        sql = sql & ",tb1.J0029 as tb1_J0029"
        sql = sql & ",tb1.J0031 as tb1_J0031"
        sql = sql & ",tb1.J0032 as tb1_J0032"
        sql = sql & ",tb1.J0033 as tb1_J0033"
        sql = sql & ",tb1.J0034 as tb1_J0034"
        sql = sql & ",tb1.J0035 as tb1_J0035"
        sql = sql & ",tb1.J0036 as tb1_J0036"
        sql = sql & ",tb1.J0037 as tb1_J0037"
        sql = sql & ",tb1.J0038 as tb1_J0038"
        sql = sql & ",tb1.J0039 as tb1_J0039"
        sql = sql & ",tb1.J0041 as tb1_J0041"
        sql = sql & ",tb1.J0042 as tb1_J0042"
        sql = sql & ",tb1.J0043 as tb1_J0043"
        sql = sql & ",tb1.J0044 as tb1_J0044"
        sql = sql & ",tb1.J0045 as tb1_J0045"
        sql = sql & ",tb1.J0046 as tb1_J0046"
        sql = sql & ",tb1.J0047 as tb1_J0047"
        sql = sql & ",tb1.J0048 as tb1_J0048"
        sql = sql & ",tb1.J0049 as tb1_J0049"
        sql = sql & ",tb1.J0051 as tb1_J0051"
        sql = sql & ",tb1.J0052 as tb1_J0052"
        sql = sql & ",tb1.J0053 as tb1_J0053"
        sql = sql & ",tb1.J0054 as tb1_J0054"
        sql = sql & ",tb1.J0055 as tb1_J0055"
        sql = sql & ",tb1.J0056 as tb1_J0056"
        sql = sql & ",tb1.J0057 as tb1_J0057"
        sql = sql & ",tb1.J0058 as tb1_J0058"
        sql = sql & ",tb1.J0059 as tb1_J0059"
        sql = sql & ",tb1.J0061 as tb1_J0061"
        sql = sql & ",tb1.J0062 as tb1_J0062"
        sql = sql & ",tb1.J0063 as tb1_J0063"
        sql = sql & ",tb1.J0071 as tb1_J0071"
        sql = sql & ",tb1.J0072 as tb1_J0072"
        sql = sql & ",tb1.J0073 as tb1_J0073"
        sql = sql & ",tb1.J0075 as tb1_J0075"
        sql = sql & ",tb1.J0076 as tb1_J0076"
        sql = sql & ",tb1.J0078 as tb1_J0078"
        sql = sql & ",tb1.J0079 as tb1_J0079"
        sql = sql & ",tb1.J0081 as tb1_J0081"
        sql = sql & ",tb1.J0082 as tb1_J0082"
        sql = sql & ",tb1.J0083 as tb1_J0083"
        sql = sql & ",tb1.J0085 as tb1_J0085"
        sql = sql & ",tb1.J0086 as tb1_J0086"
        sql = sql & ",tb1.J0088 as tb1_J0088"
        sql = sql & ",tb1.J0089 as tb1_J0089"
        sql = sql & ",tb1.J0091 as tb1_J0091"
        sql = sql & ",tb1.J0092 as tb1_J0092"
        sql = sql & ",tb1.J0093 as tb1_J0093"
        sql = sql & ",tb1.J0095 as tb1_J0095"
        sql = sql & ",tb1.J0096 as tb1_J0096"
        sql = sql & ",tb1.J0098 as tb1_J0098"
        sql = sql & ",tb1.J0099 as tb1_J0099"
        sql = sql & ",tb1.J0101 as tb1_J0101"
        sql = sql & ",tb1.J0102 as tb1_J0102"
        sql = sql & ",tb1.J0103 as tb1_J0103"
        sql = sql & ",tb1.J0105 as tb1_J0105"
        sql = sql & ",tb1.J0106 as tb1_J0106"
        sql = sql & ",tb1.J0108 as tb1_J0108"
        sql = sql & ",tb1.J0109 as tb1_J0109"
        sql = sql & ",tb1.J0111 as tb1_J0111"
        sql = sql & ",tb1.J0112 as tb1_J0112"
        sql = sql & ",tb1.J0113 as tb1_J0113"
        sql = sql & ",tb1.J0115 as tb1_J0115"
        sql = sql & ",tb1.J0116 as tb1_J0116"
        sql = sql & ",tb1.J0118 as tb1_J0118"
        sql = sql & ",tb1.J0119 as tb1_J0119"
        sql = sql & ",tb1.J0121 as tb1_J0121"
        sql = sql & ",tb1.J0122 as tb1_J0122"
        sql = sql & ",tb1.J0123 as tb1_J0123"
        sql = sql & ",tb1.J0131 as tb1_J0131"
        sql = sql & ",tb1.J0132 as tb1_J0132"
        sql = sql & ",tb1.J0133 as tb1_J0133"
        sql = sql & ",tb1.J0134 as tb1_J0134"
        sql = sql & ",tb1.J0135 as tb1_J0135"
        sql = sql & ",tb1.J0136 as tb1_J0136"
        sql = sql & ",tb1.J0137 as tb1_J0137"
        sql = sql & ",tb1.J0138 as tb1_J0138"
        sql = sql & ",tb1.J0139 as tb1_J0139"
        sql = sql & ",tb1.J0141 as tb1_J0141"
        sql = sql & ",tb1.J0142 as tb1_J0142"
        sql = sql & ",tb1.J0143 as tb1_J0143"
        sql = sql & ",tb1.J0144 as tb1_J0144"
        sql = sql & ",tb1.J0145 as tb1_J0145"
        sql = sql & ",tb1.J0146 as tb1_J0146"
        sql = sql & ",tb1.J0147 as tb1_J0147"
        sql = sql & ",tb1.J0148 as tb1_J0148"
        sql = sql & ",tb1.J0149 as tb1_J0149"
        sql = sql & ",tb1.J0151 as tb1_J0151"
        sql = sql & ",tb1.J0152 as tb1_J0152"
        sql = sql & ",tb1.J0161 as tb1_J0161"
        sql = sql & ",tb1.J0162 as tb1_J0162"
        sql = sql & ",tb1.J0163 as tb1_J0163"
        sql = sql & ",tb1.J0165 as tb1_J0165"
        sql = sql & ",tb1.J0166 as tb1_J0166"
        sql = sql & ",tb1.J0167 as tb1_J0167"
        sql = sql & ",tb1.J0168 as tb1_J0168"
        sql = sql & ",tb1.J0169 as tb1_J0169"
        sql = sql & ",tb1.J0171 as tb1_J0171"
        sql = sql & ",tb1.J0172 as tb1_J0172"
        sql = sql & ",tb1.J0173 as tb1_J0173"
        sql = sql & ",tb1.J0175 as tb1_J0175"
        sql = sql & ",tb1.J0176 as tb1_J0176"
        sql = sql & ",tb1.J0177 as tb1_J0177"
        sql = sql & ",tb1.J0178 as tb1_J0178"
        sql = sql & ",tb1.J0179 as tb1_J0179"
        sql = sql & ",tb1.J0181 as tb1_J0181"
        sql = sql & ",tb1.J0182 as tb1_J0182"
        sql = sql & ",tb1.J0191 as tb1_J0191"
        sql = sql & ",tb1.J0192 as tb1_J0192"
        sql = sql & ",tb1.J0193 as tb1_J0193"
        ' 入力フラグ01 to 入力フラグ10 each govern one group of result columns: 0 means the group is
        ' recalculated from its inputs, and any other value keeps the stored J values for that
        ' group.
        sql = sql & ",tb1.入力フラグ01 as tb1_入力フラグ01"
        sql = sql & ",tb1.入力フラグ02 as tb1_入力フラグ02"
        sql = sql & ",tb1.入力フラグ03 as tb1_入力フラグ03"
        sql = sql & ",tb1.入力フラグ04 as tb1_入力フラグ04"
        sql = sql & ",tb1.入力フラグ05 as tb1_入力フラグ05"
        sql = sql & ",tb1.入力フラグ06 as tb1_入力フラグ06"
        sql = sql & ",tb1.入力フラグ07 as tb1_入力フラグ07"
        sql = sql & ",tb1.入力フラグ08 as tb1_入力フラグ08"
        sql = sql & ",tb1.入力フラグ09 as tb1_入力フラグ09"
        sql = sql & ",tb1.入力フラグ10 as tb1_入力フラグ10"
        ' Only JISY081 is read here; the related tables are reached through the subquery below and
        ' through Refer2 inside the loop.
        sql = sql & " from JISY081 as tb1"
        ' Values are concatenated straight into the text: FiscalYear is quoted as a string, while
        ' PrefectureNumber, InsurerNumber and gikbn1 are inserted as bare numbers. gikbn1 appears
        ' as a literal on both sides of the OR, so with 0 the second branch becomes "0= 1" and
        ' only HCD = InsurerNumber can match, and with 1 only the SEL test can match. The SEL
        ' subquery is used as a single value, so it expects one 保険者マスタ row per TCD and HCD. The
        ' literals 001 and 887 are plain numbers, which limits HCD to the range 1 to 887.
        sql = sql & "  where tb1.NENDO =  " & "'" & FiscalYear & "'" & " " & " and " & " tb1.TCD =  " & PrefectureNumber.ToString & " " & " and " & " ((tb1.HCD =  " & InsurerNumber.ToString & " " & " and " & "  " & gikbn1.ToString & " = 0)" & " or " & "( (select SEL from 保険者マスタ where " & " TCD = tb1.TCD " & " and " & " HCD = tb1.HCD) " & " = 1 " & " and " & "  " & gikbn1.ToString & "= 1))" & " and " & " tb1.HCD between 001 and 887 "
        Try
            ' The reader returned here stays open for the whole loop, and the per-row updates go
            ' through _database.ExecuteSql while it is still being read.
            dr = _database.ExecuteSql2(sql)
            ' With no matching rows the loop is skipped and the method still reaches rtn = True.
            If dr.HasRows Then
                Do While dr.Read()
                    ' NENDO is held as a Date only to build the 基礎率 condition below, where it is
                    ' turned back into text by concatenation; the JISY08F122 lookups use the raw
                    ' column value instead.
                    Dim wk1年度 As Date = dr("tb1_NENDO")
                    ' HCD decides the band: 1 to 299 and 300 to 887 pick different 基礎率 rows, and
                    ' only the first band gets non-zero J0063 and J0123.
                    Dim wk1施設コード As Decimal = dr("tb1_HCD")
                    ' The J00x1, J00x2, J00x4 to J00x7 inputs are read as Decimal, so all later
                    ' sums and differences stay in Decimal arithmetic.
                    Dim wkJ0011 As Decimal = dr("tb1_J0011")
                    Dim wkJ0012 As Decimal = dr("tb1_J0012")
                    Dim wkJ0015 As Decimal = dr("tb1_J0015")
                    Dim wkJ0016 As Decimal = dr("tb1_J0016")
                    Dim wkJ0017 As Decimal = dr("tb1_J0017")
                    ' Each Refer2 call reads one J column of JISY08F122 for the same NENDO, TCD
                    ' and HCD as the current row, and the result is converted to Decimal on
                    ' assignment. The 08 and 09 values feed the J0061 and J0062 totals, while 02,
                    ' 06 and 09 also feed J0063; all four are written back to J0022 and J0027 to
                    ' J0029.
                    Dim wkJ1502人時当たり報酬 As Decimal = Refer2("JISY08F122", "J1502", "NENDO" & " = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim wkJ1506人時当たり報酬 As Decimal = Refer2("JISY08F122", "J1506", "NENDO" & " = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim wkJ1508人時当たり報酬 As Decimal = Refer2("JISY08F122", "J1508", "NENDO" & " = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim wkJ1509人時当たり報酬 As Decimal = Refer2("JISY08F122", "J1509", "NENDO" & " = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim wkJ0031 As Decimal = dr("tb1_J0031")
                    Dim wkJ0032 As Decimal = dr("tb1_J0032")
                    Dim wkJ0034 As Decimal = dr("tb1_J0034")
                    Dim wkJ0035 As Decimal = dr("tb1_J0035")
                    Dim wkJ0036 As Decimal = dr("tb1_J0036")
                    Dim wkJ0037 As Decimal = dr("tb1_J0037")
                    ' The J25xx values mirror the J15xx ones for the second group: they are
                    ' written to J0042 and J0047 to J0049 and enter J0061, J0062 and J0063 the
                    ' same way.
                    Dim wkJ2502人時当たり報酬 As Decimal = Refer2("JISY08F122", "J2502", "NENDO" & " = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim wkJ2506人時当たり報酬 As Decimal = Refer2("JISY08F122", "J2506", "NENDO" & " = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim wkJ2508人時当たり報酬 As Decimal = Refer2("JISY08F122", "J2508", "NENDO" & " = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim wkJ2509人時当たり報酬 As Decimal = Refer2("JISY08F122", "J2509", "NENDO" & " = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim wkJ0051 As Decimal = dr("tb1_J0051")
                    Dim wkJ0052 As Decimal = dr("tb1_J0052")
                    Dim wkJ0054 As Decimal = dr("tb1_J0054")
                    Dim wkJ0055 As Decimal = dr("tb1_J0055")
                    Dim wkJ0056 As Decimal = dr("tb1_J0056")
                    Dim wkJ0057 As Decimal = dr("tb1_J0057")
                    Dim wkJ0071 As Decimal = dr("tb1_J0071")
                    Dim wkJ0072 As Decimal = dr("tb1_J0072")
                    Dim wkJ0075 As Decimal = dr("tb1_J0075")
                    Dim wkJ0076 As Decimal = dr("tb1_J0076")
                    ' For J35xx and J45xx only the 02, 08 and 09 values are read, since J0123
                    ' combines 02 and 09, and the 08 and 09 values enter J0121 and J0122.
                    Dim wkJ3502人時当たり報酬 As Decimal = Refer2("JISY08F122", "J3502", "NENDO" & " = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim wkJ3508人時当たり報酬 As Decimal = Refer2("JISY08F122", "J3508", "NENDO" & " = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim wkJ3509人時当たり報酬 As Decimal = Refer2("JISY08F122", "J3509", "NENDO" & " = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim wkJ0091 As Decimal = dr("tb1_J0091")
                    Dim wkJ0092 As Decimal = dr("tb1_J0092")
                    Dim wkJ0095 As Decimal = dr("tb1_J0095")
                    Dim wkJ0096 As Decimal = dr("tb1_J0096")
                    Dim wkJ4502人時当たり報酬 As Decimal = Refer2("JISY08F122", "J4502", "NENDO" & " = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim wkJ4508人時当たり報酬 As Decimal = Refer2("JISY08F122", "J4508", "NENDO" & " = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim wkJ4509人時当たり報酬 As Decimal = Refer2("JISY08F122", "J4509", "NENDO" & " = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    ' Groups 06 to 10 follow below; the J0131 to J0177 inputs feed the group 07 to
                    ' 10 results and the J0151 and J0181 subtotals.
                    Dim wkJ0111 As Decimal = dr("tb1_J0111")
                    Dim wkJ0112 As Decimal = dr("tb1_J0112")
                    Dim wkJ0115 As Decimal = dr("tb1_J0115")
                    Dim wkJ0116 As Decimal = dr("tb1_J0116")
                    Dim wkJ0131 As Decimal = dr("tb1_J0131")
                    Dim wkJ0132 As Decimal = dr("tb1_J0132")
                    Dim wkJ0134 As Decimal = dr("tb1_J0134")
                    Dim wkJ0135 As Decimal = dr("tb1_J0135")
                    Dim wkJ0136 As Decimal = dr("tb1_J0136")
                    Dim wkJ0141 As Decimal = dr("tb1_J0141")
                    Dim wkJ0142 As Decimal = dr("tb1_J0142")
                    Dim wkJ0145 As Decimal = dr("tb1_J0145")
                    Dim wkJ0146 As Decimal = dr("tb1_J0146")
                    Dim wkJ0147 As Decimal = dr("tb1_J0147")
                    Dim wkJ0161 As Decimal = dr("tb1_J0161")
                    Dim wkJ0162 As Decimal = dr("tb1_J0162")
                    Dim wkJ0165 As Decimal = dr("tb1_J0165")
                    Dim wkJ0166 As Decimal = dr("tb1_J0166")
                    Dim wkJ0171 As Decimal = dr("tb1_J0171")
                    Dim wkJ0172 As Decimal = dr("tb1_J0172")
                    Dim wkJ0175 As Decimal = dr("tb1_J0175")
                    Dim wkJ0176 As Decimal = dr("tb1_J0176")
                    Dim wkJ0177 As Decimal = dr("tb1_J0177")
                    ' Picks the rate by HCD band: 1 to 299 reads 基礎率.率 with 区分コード 09, and 300 to
                    ' 887 reads it with 区分コード 13; anything else yields 0. For example, HCD 150
                    ' uses code 09 and HCD 450 uses code 13. The If operator evaluates only the
                    ' chosen branch, so at most one 基礎率 lookup runs per row. The rate is stored in
                    ' J0001 and used by J0139 and J0169.
                    Dim wkJ1501 As Decimal = If(1 <= wk1施設コード _
                                                      And 299 >= wk1施設コード,
                                           Refer2("基礎率",
                                                  "率",
                                                  "年度 = '" & wk1年度 & "'" _
                                                  & " And " _
                                                  & "区分コード = 09",
                                                  ""), If(300 <= wk1施設コード _
                                                                       And 887 >= wk1施設コード,
                                                                           Refer2("基礎率",
                                                                                   "率",
                                                                                   "年度 = '" & wk1年度 & "'" _
                                                                                   & " And " _
                                                                                   & "区分コード = 13",
                                                                                   ""), 0))

                    ' Group 01 with flag 0: J0018 = J0011 - J0015, for example 1200 - 200 = 1000;
                    ' with any other flag the stored J0018 is kept.
                    Dim wkJ0018 As Decimal = If(dr("tb1_入力フラグ01") = 0,
                                                wkJ0011 - wkJ0015,
                                                dr("tb1_J0018"))

                    ' J0019 = J0012 + J0017 with flag 0. It shares 入力フラグ01 with J0018, so both are
                    ' recalculated or both are kept together.
                    Dim wkJ0019 As Decimal = If(dr("tb1_入力フラグ01") = 0,
                                                wkJ0012 + wkJ0017,
                                                dr("tb1_J0019"))

                    ' Group 02 uses the same difference on its own inputs: J0038 = J0031 - J0035
                    ' when 入力フラグ02 is 0.
                    Dim wkJ0038 As Decimal = If(dr("tb1_入力フラグ02") = 0,
                                                wkJ0031 - wkJ0035,
                                                dr("tb1_J0038"))

                    ' J0039 builds on the J0038 just computed: J0038 * 7 / 10 rounded to 0 digits
                    ' with ROUND_DOWN, minus J0034, plus J0037. For example, J0038 = 853 gives
                    ' 597.1 before rounding. The division stays in Decimal because both operands
                    ' of / are Decimal after the multiplication.
                    Dim wkJ0039 As Decimal = If(dr("tb1_入力フラグ02") = 0,
                                                _common.Round(wkJ0038 * 7 / 10, 0, enmRoundType.ROUND_DOWN) - wkJ0034 + wkJ0037,
                                                dr("tb1_J0039"))

                    ' Group 03 repeats the group 02 pattern on J0051 to J0057 under 入力フラグ03.
                    Dim wkJ0058 As Decimal = If(dr("tb1_入力フラグ03") = 0,
                                                wkJ0051 - wkJ0055,
                                                dr("tb1_J0058"))

                    ' The same 7 / 10 rule as J0039 is applied, on J0058, J0054 and J0057.
                    Dim wkJ0059 As Decimal = If(dr("tb1_入力フラグ03") = 0,
                                                _common.Round(wkJ0058 * 7 / 10, 0, enmRoundType.ROUND_DOWN) - wkJ0054 + wkJ0057,
                                                dr("tb1_J0059"))

                    ' J0061 sums the 08 results of groups 01 to 03 with J1508 and J2508 from
                    ' JISY08F122. A group whose flag is set contributes its stored value, because
                    ' the wk variables already hold it.
                    Dim wkJ0061 As Decimal = wkJ0018 +
                                             wkJ1508人時当たり報酬 +
                                             wkJ0038 +
                                             wkJ2508人時当たり報酬 +
                                             wkJ0058
                    ' J0062 is the matching total of the 09 results with J1509 and J2509.
                    Dim wkJ0062 As Decimal = wkJ0019 +
                                             wkJ1509人時当たり報酬 +
                                             wkJ0039 +
                                             wkJ2509人時当たり報酬 +
                                             wkJ0059
                    ' Groups 04 to 06 keep the same difference rule for J00x8, but J00x9 below
                    ' simply copies J00x2 and has no rounding step.
                    Dim wkJ0078 As Decimal = If(dr("tb1_入力フラグ04") = 0,
                                                wkJ0071 - wkJ0075,
                                                dr("tb1_J0078"))

                    ' With 入力フラグ04 = 0, J0079 takes J0072 unchanged.
                    Dim wkJ0079 As Decimal = If(dr("tb1_入力フラグ04") = 0,
                                                wkJ0072,
                                                dr("tb1_J0079"))

                    ' Group 05: J0098 = J0091 - J0095 when 入力フラグ05 is 0.
                    Dim wkJ0098 As Decimal = If(dr("tb1_入力フラグ05") = 0,
                                                wkJ0091 - wkJ0095,
                                                dr("tb1_J0098"))

                    Dim wkJ0099 As Decimal = If(dr("tb1_入力フラグ05") = 0,
                                                wkJ0092,
                                                dr("tb1_J0099"))

                    ' Group 06: J0118 = J0111 - J0115 when 入力フラグ06 is 0.
                    Dim wkJ0118 As Decimal = If(dr("tb1_入力フラグ06") = 0,
                                                wkJ0111 - wkJ0115,
                                                dr("tb1_J0118"))

                    Dim wkJ0119 As Decimal = If(dr("tb1_入力フラグ06") = 0,
                                                wkJ0112,
                                                dr("tb1_J0119"))

                    ' J0121 totals the 08 results of groups 04 to 06 with J3508 and J4508, in the
                    ' same layout as J0061.
                    Dim wkJ0121 As Decimal = wkJ0078 +
                                             wkJ3508人時当たり報酬 +
                                             wkJ0098 +
                                             wkJ4508人時当たり報酬 +
                                             wkJ0118
                    ' J0122 is the matching 09 total with J3509 and J4509.
                    Dim wkJ0122 As Decimal = wkJ0079 +
                                             wkJ3509人時当たり報酬 +
                                             wkJ0099 +
                                             wkJ4509人時当たり報酬 +
                                             wkJ0119
                    ' Group 07: J0138 = J0131 - J0135 when 入力フラグ07 is 0.
                    Dim wkJ0138 As Decimal = If(dr("tb1_入力フラグ07") = 0,
                                                wkJ0131 - wkJ0135,
                                                dr("tb1_J0138"))

                    ' Computed on every row but used only when 入力フラグ07 is 0; it is J0138 * 7 / 10
                    ' rounded with ROUND_DOWN.
                    Dim wkJ877用 As Decimal = _common.Round(wkJ0138 * 7 / 10, 0, enmRoundType.ROUND_DOWN)
                    ' J0138 multiplied by the band rate J1501, rounded to 0 digits with
                    ' ROUND_DOWN.
                    Dim wkJ1501x0_7 As Decimal = _common.Round(wkJ0138 * wkJ1501, 0, enmRoundType.ROUND_DOWN)
                    ' With flag 0, J0139 = wkJ877用 - J0134 + wkJ1501x0_7. For example, J0138 =
                    ' 1000, J1501 = 0.05 and J0134 = 30 give 700 - 30 + 50 = 720.
                    Dim wkJ0139 As Decimal = If(dr("tb1_入力フラグ07") = 0,
                                                wkJ877用 - wkJ0134 + wkJ1501x0_7,
                                                dr("tb1_J0139"))

                    ' Group 08 follows the group 01 pattern: J0148 = J0141 - J0145 when 入力フラグ08 is
                    ' 0.
                    Dim wkJ0148 As Decimal = If(dr("tb1_入力フラグ08") = 0,
                                                wkJ0141 - wkJ0145,
                                                dr("tb1_J0148"))

                    ' J0149 = J0142 + J0147 with flag 0.
                    Dim wkJ0149 As Decimal = If(dr("tb1_入力フラグ08") = 0,
                                                wkJ0142 + wkJ0147,
                                                dr("tb1_J0149"))

                    ' J0151 and J0152 are the group 07 and 08 subtotals; they take the stored or
                    ' recalculated values, whichever each flag chose.
                    Dim wkJ0151 As Decimal = wkJ0138 +
                                             wkJ0148
                    Dim wkJ0152 As Decimal = wkJ0139 +
                                             wkJ0149
                    ' Group 09: J0168 = J0161 - J0165 when 入力フラグ09 is 0.
                    Dim wkJ0168 As Decimal = If(dr("tb1_入力フラグ09") = 0,
                                                wkJ0161 - wkJ0165,
                                                dr("tb1_J0168"))
                    ' With flag 0, J0169 = J0168 * (0.7 + J1501) rounded with ROUND_DOWN. For
                    ' example, J0168 = 1000 and J1501 = 0.05 give a factor of 0.75, so about 750
                    ' before rounding.
                    Dim wkJ0169 As Decimal = If(dr("tb1_入力フラグ09") = 0,
                                                _common.Round(wkJ0168 * (0.7 + wkJ1501), 0, enmRoundType.ROUND_DOWN),
                                                dr("tb1_J0169"))

                    ' Group 10 follows the group 01 pattern on J0171 to J0177 under 入力フラグ10.
                    Dim wkJ0178 As Decimal = If(dr("tb1_入力フラグ10") = 0,
                                                wkJ0171 - wkJ0175,
                                                dr("tb1_J0178"))

                    Dim wkJ0179 As Decimal = If(dr("tb1_入力フラグ10") = 0,
                                                wkJ0172 + wkJ0177,
                                                dr("tb1_J0179"))

                    ' J0181 and J0182 are the group 09 and 10 subtotals.
                    Dim wkJ0181 As Decimal = wkJ0168 +
                                             wkJ0178
                    Dim wkJ0182 As Decimal = wkJ0169 +
                                             wkJ0179
                    ' J0191 is the grand total of the four 08-side subtotals J0061, J0121, J0151
                    ' and J0181.
                    Dim wkJ0191 As Decimal = wkJ0061 +
                                             wkJ0121 +
                                             wkJ0151 +
                                             wkJ0181

                    ' J0192 is the grand total of the matching 09-side subtotals; the two totals
                    ' give the ratio J0193.
                    Dim wkJ0192 As Decimal = wkJ0062 +
                                             wkJ0122 +
                                             wkJ0152 +
                                             wkJ0182

                    ' One UPDATE per row is built from scratch, reusing sql after the select has
                    ' run; every value is appended as text through implicit conversion.
                    sql = "UPDATE JISY081 SET "
                    ' J0001 is refreshed from 基礎率 on every row, whatever the input flags say.
                    sql = sql & " J0001 =  " & wkJ1501
                    ' & binds more loosely than -, so the whole difference is computed before it
                    ' is appended. J0013 = J0011 - J0012 - J0015 - J0016 is written regardless of
                    ' 入力フラグ01; for example 1200 - 300 - 200 - 50 = 650. J0033, J0053, J0073,
                    ' J0093, J0113, J0133, J0143, J0163 and J0173 follow the same rule.
                    sql = sql & ",J0013 =  " & wkJ0011 - wkJ0012 - wkJ0015 - wkJ0016
                    sql = sql & ",J0018 =  " & wkJ0018
                    sql = sql & ",J0019 =  " & wkJ0019
                    ' J0021, J0023, J0025 and J0026 are copied straight from JISY08F122's J1501,
                    ' J1503, J1504 and J1505. Each of these Refer2 calls is a separate lookup with
                    ' the same row condition.
                    sql = sql & ",J0021 =  " & Refer2("JISY08F122",
                                                    "J1501",
                                                    "NENDO" & " = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"),
                                                    "")
                    ' J0022 and J0027 to J0029 reuse the values fetched at the top of the loop
                    ' instead of looking them up again.
                    sql = sql & ",J0022 =  " & wkJ1502人時当たり報酬
                    sql = sql & ",J0023 =  " & Refer2("JISY08F122",
                                                    "J1503",
                                                    "NENDO" & " = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"),
                                                    "")
                    ' J0024 comes from JISY08F122.J1311, not from a J15xx column.
                    sql = sql & ",J0024 =  " & Refer2("JISY08F122",
                                                       "J1311",
                                                       "NENDO" & " = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"),
                                                       "")
                    sql = sql & ",J0025 =  " & Refer2("JISY08F122",
                                                       "J1504",
                                                       "NENDO" & " = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"),
                                                       "")
                    sql = sql & ",J0026 =  " & Refer2("JISY08F122",
                                                       "J1505",
                                                       "NENDO" & " = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"),
                                                       "")
                    sql = sql & ",J0027 =  " & wkJ1506人時当たり報酬
                    sql = sql & ",J0028 =  " & wkJ1508人時当たり報酬
                    sql = sql & ",J0029 =  " & wkJ1509人時当たり報酬
                    ' Group 02's difference is unconditional, like J0013.
                    sql = sql & ",J0033 =  " & wkJ0031 - wkJ0032 - wkJ0035 - wkJ0036
                    sql = sql & ",J0038 =  " & wkJ0038
                    sql = sql & ",J0039 =  " & wkJ0039
                    ' The J25xx values go to J0041 to J0049 in the same layout as J15xx; J0044
                    ' comes from J2311.
                    sql = sql & ",J0041 =  " & Refer2("JISY08F122",
                                                       "J2501",
                                                       "NENDO" & " = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"),
                                                       "")
                    sql = sql & ",J0042 =  " & wkJ2502人時当たり報酬
                    sql = sql & ",J0043 =  " & Refer2("JISY08F122",
                                                       "J2503",
                                                       "NENDO" & " = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"),
                                                       "")
                    sql = sql & ",J0044 =  " & Refer2("JISY08F122",
                                                       "J2311",
                                                       "NENDO" & " = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"),
                                                       "")
                    sql = sql & ",J0045 =  " & Refer2("JISY08F122",
                                                       "J2504",
                                                       "NENDO" & " = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"),
                                                       "")
                    sql = sql & ",J0046 =  " & Refer2("JISY08F122",
                                                       "J2505",
                                                       "NENDO" & " = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"),
                                                       "")
                    sql = sql & ",J0047 =  " & wkJ2506人時当たり報酬
                    sql = sql & ",J0048 =  " & wkJ2508人時当たり報酬
                    sql = sql & ",J0049 =  " & wkJ2509人時当たり報酬
                    sql = sql & ",J0053 =  " & wkJ0051 - wkJ0052 - wkJ0055 - wkJ0056
                    sql = sql & ",J0058 =  " & wkJ0058
                    sql = sql & ",J0059 =  " & wkJ0059
                    ' The written value is the same sum as wkJ0061, recomputed from the same
                    ' operands; J0062 below matches wkJ0062 the same way.
                    sql = sql & ",J0061 =  " & wkJ0018 + wkJ1508人時当たり報酬 + wkJ0038 + wkJ2508人時当たり報酬 + wkJ0058
                    sql = sql & ",J0062 =  " & wkJ0019 + wkJ1509人時当たり報酬 + wkJ0039 + wkJ2509人時当たり報酬 + wkJ0059
                    ' J0063 is filled only for HCD 1 to 299, and rows in 300 to 887 get 0. For
                    ' example, J1502 = 100, J1506 = 20, J1509 = 30, J2502 = 80, J2506 = 10 and
                    ' J2509 = 25 give 90 + 65 = 155.
                    sql = sql & ",J0063 =  " & If(1 <= wk1施設コード _
                                                      And 299 >= wk1施設コード,
                                           wkJ1502人時当たり報酬 + wkJ1506人時当たり報酬 - wkJ1509人時当たり報酬 + (wkJ2502人時当たり報酬 + wkJ2506人時当たり報酬 - wkJ2509人時当たり報酬), 0)
                    sql = sql & ",J0073 =  " & wkJ0071 - wkJ0072 - wkJ0075 - wkJ0076
                    sql = sql & ",J0078 =  " & wkJ0078
                    sql = sql & ",J0079 =  " & wkJ0079
                    ' The J35xx and J45xx values fill J0081 to J0089 and J0101 to J0109 by the
                    ' same copy pattern, with no J1311-style column in these groups.
                    sql = sql & ",J0081 =  " & Refer2("JISY08F122",
                                                       "J3501",
                                                       "NENDO" & " = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"),
                                                       "")
                    sql = sql & ",J0082 =  " & wkJ3502人時当たり報酬
                    sql = sql & ",J0083 =  " & Refer2("JISY08F122",
                                                       "J3503",
                                                       "NENDO" & " = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"),
                                                       "")
                    sql = sql & ",J0085 =  " & Refer2("JISY08F122",
                                                       "J3504",
                                                       "NENDO" & " = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"),
                                                       "")
                    sql = sql & ",J0086 =  " & Refer2("JISY08F122",
                                                       "J3505",
                                                       "NENDO" & " = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"),
                                                       "")
                    sql = sql & ",J0088 =  " & wkJ3508人時当たり報酬
                    sql = sql & ",J0089 =  " & wkJ3509人時当たり報酬
                    sql = sql & ",J0093 =  " & wkJ0091 - wkJ0092 - wkJ0095 - wkJ0096
                    sql = sql & ",J0098 =  " & wkJ0098
                    sql = sql & ",J0099 =  " & wkJ0099
                    sql = sql & ",J0101 =  " & Refer2("JISY08F122",
                                                       "J4501",
                                                       "NENDO" & " = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"),
                                                       "")
                    sql = sql & ",J0102 =  " & wkJ4502人時当たり報酬
                    sql = sql & ",J0103 =  " & Refer2("JISY08F122",
                                                       "J4503",
                                                       "NENDO" & " = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"),
                                                       "")
                    sql = sql & ",J0105 =  " & Refer2("JISY08F122",
                                                       "J4504",
                                                       "NENDO" & " = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"),
                                                       "")
                    sql = sql & ",J0106 =  " & Refer2("JISY08F122",
                                                       "J4505",
                                                       "NENDO" & " = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"),
                                                       "")
                    sql = sql & ",J0108 =  " & wkJ4508人時当たり報酬
                    sql = sql & ",J0109 =  " & wkJ4509人時当たり報酬
                    sql = sql & ",J0113 =  " & wkJ0111 - wkJ0112 - wkJ0115 - wkJ0116
                    sql = sql & ",J0118 =  " & wkJ0118
                    sql = sql & ",J0119 =  " & wkJ0119
                    ' These totals repeat wkJ0121 and wkJ0122.
                    sql = sql & ",J0121 =  " & wkJ0078 + wkJ3508人時当たり報酬 + wkJ0098 + wkJ4508人時当たり報酬 + wkJ0118
                    sql = sql & ",J0122 =  " & wkJ0079 + wkJ3509人時当たり報酬 + wkJ0099 + wkJ4509人時当たり報酬 + wkJ0119
                    ' J0123 applies only to HCD 1 to 299: (J3502 - J3509) + (J4502 - J4509). For
                    ' example, 100 - 30 + 80 - 20 = 130; rows in the other band get 0.
                    sql = sql & ",J0123 =  " & If(1 <= wk1施設コード _
                                                      And 299 >= wk1施設コード,
                                           wkJ3502人時当たり報酬 - wkJ3509人時当たり報酬 + (wkJ4502人時当たり報酬 - wkJ4509人時当たり報酬), 0)
                    sql = sql & ",J0133 =  " & wkJ0131 - wkJ0132 - wkJ0135 - wkJ0136
                    sql = sql & ",J0138 =  " & wkJ0138
                    sql = sql & ",J0139 =  " & wkJ0139
                    sql = sql & ",J0143 =  " & wkJ0141 - wkJ0142 - wkJ0145 - wkJ0146
                    sql = sql & ",J0148 =  " & wkJ0148
                    sql = sql & ",J0149 =  " & wkJ0149
                    ' J0151, J0152, J0181 and J0182 repeat the subtotals computed above.
                    sql = sql & ",J0151 =  " & wkJ0138 + wkJ0148
                    sql = sql & ",J0152 =  " & wkJ0139 + wkJ0149
                    sql = sql & ",J0163 =  " & wkJ0161 - wkJ0162 - wkJ0165 - wkJ0166
                    sql = sql & ",J0168 =  " & wkJ0168
                    sql = sql & ",J0169 =  " & wkJ0169
                    sql = sql & ",J0173 =  " & wkJ0171 - wkJ0172 - wkJ0175 - wkJ0176
                    sql = sql & ",J0178 =  " & wkJ0178
                    sql = sql & ",J0179 =  " & wkJ0179
                    sql = sql & ",J0181 =  " & wkJ0168 + wkJ0178
                    sql = sql & ",J0182 =  " & wkJ0169 + wkJ0179
                    ' J0191 and J0192 repeat the grand totals; J0193 below depends on them.
                    sql = sql & ",J0191 =  " & wkJ0061 + wkJ0121 + wkJ0151 + wkJ0181
                    sql = sql & ",J0192 =  " & wkJ0062 + wkJ0122 + wkJ0152 + wkJ0182

                    ' The 0 guard keeps J0191 = 0 from being used as a divisor. Otherwise J0193 =
                    ' J0192 / J0191 rounded to 8 digits with ROUND_OFF; for example, 300 / 900
                    ' yields 0.33333333.
                    sql = sql & ",J0193 =  " & If(0 = wkJ0191,
                                                 0,
                                                 _common.Round(wkJ0192 / wkJ0191, 8, enmRoundType.ROUND_OFF))

                    ' PKSEQ from the current reader row targets exactly the row that was read.
                    sql = sql & " where PKSEQ = " & dr("tb1_PKSEQ") & ";"
                    ' The method opens no transaction itself; each UPDATE is issued as soon as it
                    ' is built, before the next row is read.
                    _database.ExecuteSql(sql)
                Loop
            End If

            ' Reached after every selected row has been updated, or at once when none matched.
            rtn = True

        Catch ex As Exception
            ' The method name is prefixed to the message and the original exception is kept as
            ' InnerException, so rtn is never returned as False.
            Throw New Exception("J07011更 " & ex.Message, ex)
        Finally
            ' The reader is disposed on every outcome, including an update that throws partway
            ' through the loop.
            If dr IsNot Nothing Then dr.Dispose()
        End Try

        Return rtn

    End Function

End Class
