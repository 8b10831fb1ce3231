' Recalculates derived amounts, rates and totals on rows of JISY0824 and writes them back one row
' at a time. A single query selects the rows for the fiscal year, prefecture and insurer scope
' held by the class. For each row it adds lookups from JISY08F42A and a rate from 基礎率 via Refer2,
' then computes differences, rounded shares and block totals. It finishes each row by sending an
' UPDATE keyed on PKSEQ through _database. Errors are rethrown with the function name as a prefix,
' and the reader is disposed on every path.
Option Explicit On

Imports System.Data.Odbc

Partial Public Class ClsKousinJ
    ''' <summary>
    ''' gikbn1 picks the row scope inside the SQL itself: 0 keeps only rows whose HCD equals
    ''' InsurerNumber, and 1 keeps every HCD whose 保険者マスタ SEL is 1. Any other value satisfies
    ''' neither branch, so no rows are selected and the function still returns True. The function
    ''' does not report failure by returning False; failures come out as exceptions.
    ''' </summary>
    Function J07045更(ByVal gikbn1 As Integer) As Boolean
        ' Declared outside the Try so the Finally block can dispose the reader even when the query
        ' or an update throws.
        Dim oReader As OdbcDataReader = Nothing
        ' Only set to True after the loop completes; since the Catch always rethrows, the Return
        ' is reached only in that case.
        Dim retValue As Boolean = False

        Dim sql As String = ""
        ' Every selected column gets a tb1_ alias, and the loop reads values by alias name, so
        ' renaming an alias here breaks the matching oReader("tb1_...") lookup below.
        sql = "select "
        sql += " tb1.PKSEQ as tb1_PKSEQ"
        sql += ",tb1.NENDO as tb1_NENDO"
        sql += ",tb1.TUKI as tb1_TUKI"
        sql += ",tb1.TCD as tb1_TCD"
        sql += ",tb1.HCD as tb1_HCD"
        sql += ",tb1.DIV as tb1_DIV"
        sql += ",tb1.CHKKEY as tb1_CHKKEY"
        sql += ",tb1.J0001 as tb1_J0001"
        sql += ",tb1.J0011 as tb1_J0011"
        sql += ",tb1.J0012 as tb1_J0012"
        sql += ",tb1.J0013 as tb1_J0013"
        sql += ",tb1.J0015 as tb1_J0015"
        sql += ",tb1.J0016 as tb1_J0016"
        sql += ",tb1.J0017 as tb1_J0017"
        sql += ",tb1.J0018 as tb1_J0018"
        sql += ",tb1.J0019 as tb1_J0019"
        sql += ",tb1.J0021 as tb1_J0021"
        sql += ",tb1.J0022 as tb1_J0022"
        sql += ",tb1.J0023 as tb1_J0023"
        sql += ",tb1.J0025 as tb1_J0025"
        sql += ",tb1.J0026 as tb1_J0026"
        sql += ",tb1.J0027 as tb1_J0027"
        sql += ",tb1.J0028 as tb1_J0028"
        sql += ",tb1.J0029 as tb1_J0029"
        sql += ",tb1.J0031 as tb1_J0031"
        sql += ",tb1.J0032 as tb1_J0032"
        sql += ",tb1.J0033 as tb1_J0033"
        sql += ",tb1.J0035 as tb1_J0035"
        sql += ",tb1.J0036 as tb1_J0036"
        sql += ",tb1.J0037 as tb1_J0037"
        sql += ",tb1.J0038 as tb1_J0038"
        sql += ",tb1.J0039 as tb1_J0039"
        sql += ",tb1.J0041 as tb1_J0041"
        sql += ",tb1.J0042 as tb1_J0042"
        sql += ",tb1.J0043 as tb1_J0043"
        sql += ",tb1.J0045 as tb1_J0045"
        sql += ",tb1.J0046 as tb1_J0046"
        sql += ",tb1.J0047 as tb1_J0047"
        sql += ",tb1.J0048 as tb1_J0048"
        sql += ",tb1.J0049 as tb1_J0049"
        sql += ",tb1.J0051 as tb1_J0051"
        sql += ",tb1.J0052 as tb1_J0052"
        sql += ",tb1.J0053 as tb1_J0053"
        sql += ",tb1.J0055 as tb1_J0055"
        sql += ",tb1.J0056 as tb1_J0056"
        sql += ",tb1.J0057 as tb1_J0057"
        sql += ",tb1.J0058 as tb1_J0058"
        sql += ",tb1.J0059 as tb1_J0059"
        sql += ",tb1.J0061 as tb1_J0061"
        sql += ",tb1.J0062 as tb1_J0062"
        sql += ",tb1.J0071 as tb1_J0071"
        sql += ",tb1.J0072 as tb1_J0072"
        sql += ",tb1.J0073 as tb1_J0073"
        sql += ",tb1.J0075 as tb1_J0075"
        sql += ",tb1.J0076 as tb1_J0076"
        sql += ",tb1.J0078 as tb1_J0078"
        sql += ",tb1.J0079 as tb1_J0079"
        sql += ",tb1.J0081 as tb1_J0081"
        sql += ",tb1.J0082 as tb1_J0082"
        sql += ",tb1.J0083 as tb1_J0083"
        sql += ",tb1.J0085 as tb1_J0085"
        sql += ",tb1.J0086 as tb1_J0086"
        sql += ",tb1.J0088 as tb1_J0088"
        sql += ",tb1.J0089 as tb1_J0089"
        sql += ",tb1.J0091 as tb1_J0091"
        sql += ",tb1.J0092 as tb1_J0092"
        sql += ",tb1.J0093 as tb1_J0093"
        sql += ",tb1.J0095 as tb1_J0095"
        sql += ",tb1.J0096 as tb1_J0096"
        sql += ",tb1.J0098 as tb1_J0098"
        sql += ",tb1.J0099 as tb1_J0099"
        sql += ",tb1.J0101 as tb1_J0101"
        sql += ",tb1.J0102 as tb1_J0102"
        sql += ",tb1.J0103 as tb1_J0103"
        sql += ",tb1.J0105 as tb1_J0105"
        sql += ",tb1.J0106 as tb1_J0106"
        sql += ",tb1.J0108 as tb1_J0108"
        sql += ",tb1.J0109 as tb1_J0109"
        sql += ",tb1.J0111 as tb1_J0111"
        sql += ",tb1.J0112 as tb1_J0112"
        sql += ",tb1.J0113 as tb1_J0113"
        sql += ",tb1.J0115 as tb1_J0115"
        sql += ",tb1.J0116 as tb1_J0116"
        sql += ",tb1.J0118 as tb1_J0118"
        sql += ",tb1.J0119 as tb1_J0119"
        sql += ",tb1.J0121 as tb1_J0121"
        sql += ",tb1.J0122 as tb1_J0122"
        sql += ",tb1.J0131 as tb1_J0131"
        sql += ",tb1.J0132 as tb1_J0132"
        sql += ",tb1.J0133 as tb1_J0133"
        sql += ",tb1.J0135 as tb1_J0135"
        sql += ",tb1.J0136 as tb1_J0136"
        sql += ",tb1.J0137 as tb1_J0137"
        sql += ",tb1.J0138 as tb1_J0138"
        sql += ",tb1.J0139 as tb1_J0139"
        sql += ",tb1.J0141 as tb1_J0141"
        sql += ",tb1.J0142 as tb1_J0142"
        sql += ",tb1.J0143 as tb1_J0143"
        sql += ",tb1.J0145 as tb1_J0145"
        sql += ",tb1.J0146 as tb1_J0146"
        sql += ",tb1.J0147 as tb1_J0147"
        sql += ",tb1.J0148 as tb1_J0148"
        sql += ",tb1.J0149 as tb1_J0149"
        sql += ",tb1.J0151 as tb1_J0151"
        sql += ",tb1.J0152 as tb1_J0152"
        sql += ",tb1.J0161 as tb1_J0161"
        sql += ",tb1.J0162 as tb1_J0162"
        sql += ",tb1.J0163 as tb1_J0163"
        sql += ",tb1.J0165 as tb1_J0165"
        sql += ",tb1.J0166 as tb1_J0166"
        sql += ",tb1.J0167 as tb1_J0167"
        sql += ",tb1.J0168 as tb1_J0168"
        sql += ",tb1.J0169 as tb1_J0169"
        sql += ",tb1.J0171 as tb1_J0171"
        sql += ",tb1.J0172 as tb1_J0172"
        sql += ",tb1.J0173 as tb1_J0173"
        sql += ",tb1.J0175 as tb1_J0175"
        sql += ",tb1.J0176 as tb1_J0176"
        sql += ",tb1.J0177 as tb1_J0177"
        sql += ",tb1.J0178 as tb1_J0178"
        sql += ",tb1.J0179 as tb1_J0179"
        sql += ",tb1.J0181 as tb1_J0181"
        sql += ",tb1.J0182 as tb1_J0182"
        sql += ",tb1.J0191 as tb1_J0191"
        sql += ",tb1.J0192 as tb1_J0192"
        sql += ",tb1.J0193 as tb1_J0193"

        sql += " from JISY0824 as tb1"
        ' The year is quoted as text, while TCD and HCD go in as numbers. gikbn1 is pasted in as a
        ' literal so the database decides the branch: with gikbn1 = 1 the clause becomes "(HCD = n
        ' and 1 = 0) or (SEL = 1 and 1 = 1)", leaving only the 保険者マスタ test. The subquery must
        ' return at most one row per TCD/HCD pair. The HCD range 1 to 299 applies in both modes.
        sql += "  where tb1.NENDO =  '" & FiscalYear & "' " & " and  tb1.TCD =  " & PrefectureNumber.ToString() & " " & " and  ((tb1.HCD =  " & InsurerNumber.ToString() & " " & " and   " & gikbn1.ToString() & " = 0) or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString() & "= 1))" & "  and  tb1.HCD between 001 and 299 "
        Try
            ' The UPDATE statements inside the loop are sent through _database while this reader
            ' is still open and positioned on the current row.
            oReader = _database.ExecuteSql2(sql)
            ' An empty result skips the loop entirely and the function still returns True.
            If oReader.HasRows = True Then
                While oReader.Read
                    ' Each column is converted implicitly to Date or Decimal, so a NULL in any of
                    ' these columns throws on conversion and ends up in the Catch below.
                    Dim tb1_NENDO As Date = oReader("tb1_NENDO")
                    Dim tb1_J0011 As Decimal = oReader("tb1_J0011")
                    Dim tb1_J0012 As Decimal = oReader("tb1_J0012")
                    Dim tb1_J0015 As Decimal = oReader("tb1_J0015")
                    Dim tb1_J0016 As Decimal = oReader("tb1_J0016")
                    Dim tb1_J0017 As Decimal = oReader("tb1_J0017")
                    ' The six JISY08F42A lookups here and below use the same key as the current
                    ' row (its NENDO, TCD and HCD). They are kept in locals because they feed both
                    ' the UPDATE and the block totals J0061/J0062 and J0121/J0122.
                    Dim tb1_J0508 As Decimal = Refer2("JISY08F42A", "J1508", "NENDO = '" & oReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & oReader("tb1_TCD") & " And " & "HCD" & " = " & oReader("tb1_HCD"), "")
                    Dim tb1_J0509 As Decimal = Refer2("JISY08F42A", "J1509", "NENDO = '" & oReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & oReader("tb1_TCD") & " And " & "HCD" & " = " & oReader("tb1_HCD"), "")
                    Dim tb1_J0031 As Decimal = oReader("tb1_J0031")
                    Dim tb1_J0032 As Decimal = oReader("tb1_J0032")
                    Dim tb1_J0035 As Decimal = oReader("tb1_J0035")
                    Dim tb1_J0036 As Decimal = oReader("tb1_J0036")
                    Dim tb1_J0037 As Decimal = oReader("tb1_J0037")
                    Dim tb1_J2508 As Decimal = Refer2("JISY08F42A", "J2508", "NENDO = '" & oReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & oReader("tb1_TCD") & " And " & "HCD" & " = " & oReader("tb1_HCD"), "")
                    Dim tb1_J2509 As Decimal = Refer2("JISY08F42A", "J2509", "NENDO = '" & oReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & oReader("tb1_TCD") & " And " & "HCD" & " = " & oReader("tb1_HCD"), "")
                    Dim tb1_J0051 As Decimal = oReader("tb1_J0051")
                    Dim tb1_J0052 As Decimal = oReader("tb1_J0052")
                    Dim tb1_J0055 As Decimal = oReader("tb1_J0055")
                    Dim tb1_J0056 As Decimal = oReader("tb1_J0056")
                    Dim tb1_J0057 As Decimal = oReader("tb1_J0057")
                    Dim tb1_J0071 As Decimal = oReader("tb1_J0071")
                    Dim tb1_J0072 As Decimal = oReader("tb1_J0072")
                    Dim tb1_J0075 As Decimal = oReader("tb1_J0075")
                    Dim tb1_J0076 As Decimal = oReader("tb1_J0076")
                    Dim tb1_J3508 As Decimal = Refer2("JISY08F42A", "J3508", "NENDO = '" & oReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & oReader("tb1_TCD") & " And " & "HCD" & " = " & oReader("tb1_HCD"), "")
                    Dim tb1_J3509 As Decimal = Refer2("JISY08F42A", "J3509", "NENDO = '" & oReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & oReader("tb1_TCD") & " And " & "HCD" & " = " & oReader("tb1_HCD"), "")
                    Dim tb1_J0091 As Decimal = oReader("tb1_J0091")
                    Dim tb1_J0092 As Decimal = oReader("tb1_J0092")
                    Dim tb1_J0095 As Decimal = oReader("tb1_J0095")
                    Dim tb1_J0096 As Decimal = oReader("tb1_J0096")
                    Dim tb1_J4508 As Decimal = Refer2("JISY08F42A", "J4508", "NENDO = '" & oReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & oReader("tb1_TCD") & " And " & "HCD" & " = " & oReader("tb1_HCD"), "")
                    Dim tb1_J4509 As Decimal = Refer2("JISY08F42A", "J4509", "NENDO = '" & oReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & oReader("tb1_TCD") & " And " & "HCD" & " = " & oReader("tb1_HCD"), "")
                    Dim tb1_J0111 As Decimal = oReader("tb1_J0111")
                    Dim tb1_J0112 As Decimal = oReader("tb1_J0112")
                    Dim tb1_J0115 As Decimal = oReader("tb1_J0115")
                    Dim tb1_J0116 As Decimal = oReader("tb1_J0116")
                    Dim tb1_J0131 As Decimal = oReader("tb1_J0131")
                    Dim tb1_J0132 As Decimal = oReader("tb1_J0132")
                    Dim tb1_J0135 As Decimal = oReader("tb1_J0135")
                    Dim tb1_J0136 As Decimal = oReader("tb1_J0136")
                    Dim tb1_J0141 As Decimal = oReader("tb1_J0141")
                    Dim tb1_J0142 As Decimal = oReader("tb1_J0142")
                    Dim tb1_J0145 As Decimal = oReader("tb1_J0145")
                    Dim tb1_J0146 As Decimal = oReader("tb1_J0146")
                    Dim tb1_J0147 As Decimal = oReader("tb1_J0147")
                    Dim tb1_J0161 As Decimal = oReader("tb1_J0161")
                    Dim tb1_J0162 As Decimal = oReader("tb1_J0162")
                    Dim tb1_J0165 As Decimal = oReader("tb1_J0165")
                    Dim tb1_J0166 As Decimal = oReader("tb1_J0166")
                    Dim tb1_J0171 As Decimal = oReader("tb1_J0171")
                    Dim tb1_J0172 As Decimal = oReader("tb1_J0172")
                    Dim tb1_J0175 As Decimal = oReader("tb1_J0175")
                    Dim tb1_J0176 As Decimal = oReader("tb1_J0176")
                    Dim tb1_J0177 As Decimal = oReader("tb1_J0177")
                    ' Rate read from 基礎率 for this row's year with 区分コード 09. It is stored in J0001
                    ' and added to the 8/10 share in the J0139 and J0169 calculations.
                    Dim ritu As Decimal = Refer2("基礎率", "率", "年度 = '" & tb1_NENDO & "' And 区分コード = 09", "")

                    ' The local tb1_J0013 (J0011 minus J0015) only feeds J0061. The J0013 column
                    ' is written with a four-term formula, and this two-term difference is what
                    ' goes into J0018. The same split applies to J0033/J0038, J0053/J0058,
                    ' J0073/J0078, J0093/J0098 and J0113/J0118.
                    Dim tb1_J0013 As Decimal = tb1_J0011 - tb1_J0015
                    Dim tb1_J0019 As Decimal = tb1_J0012 + tb1_J0017
                    Dim tb1_J0033 As Decimal = tb1_J0031 - tb1_J0035
                    ' 8/10 of the difference is rounded to 0 places with ROUND_DOWN and formatted
                    ' with group separators; the + then converts that string back to a number
                    ' before J0037 is added. Example: J0031 = 1000 and J0035 = 123 give 877; 877 ×
                    ' 8 / 10 = 701.6, which becomes 701, plus J0037.
                    Dim tb1_J0039 As Decimal = String.Format("{0:###,###,###,##0}", _common.Round(tb1_J0033 * 8 / 10, 0, enmRoundType.ROUND_DOWN)) + tb1_J0037
                    Dim tb1_J0053 As Decimal = tb1_J0051 - tb1_J0055
                    Dim tb1_J0059 As Decimal = String.Format("{0:###,###,###,##0}", _common.Round(tb1_J0053 * 8 / 10, 0, enmRoundType.ROUND_DOWN)) + tb1_J0057
                    ' Block totals for the first three groups. They must follow the lines above
                    ' because they use those locals and the J1508/J2508 and J1509/J2509 lookups.
                    Dim tb1_J0061 As Decimal = tb1_J0013 + tb1_J0508 + tb1_J0033 + tb1_J2508 + tb1_J0053
                    Dim tb1_J0062 As Decimal = tb1_J0019 + tb1_J0509 + tb1_J0039 + tb1_J2509 + tb1_J0059
                    Dim tb1_J0073 As Decimal = tb1_J0071 - tb1_J0075
                    ' Unlike J0039 and J0059, the groups J0079, J0099 and J0119 take their figure
                    ' straight from J0072, J0092 and J0112, with no 8/10 share and no added term.
                    Dim tb1_J0079 As Decimal = tb1_J0072
                    Dim tb1_J0093 As Decimal = tb1_J0091 - tb1_J0095
                    Dim tb1_J0099 As Decimal = tb1_J0092
                    Dim tb1_J0113 As Decimal = tb1_J0111 - tb1_J0115
                    Dim tb1_J0119 As Decimal = tb1_J0112
                    ' Second block total, built like J0061/J0062 but using the J3508/J4508 and
                    ' J3509/J4509 lookups.
                    Dim tb1_J0121 As Decimal = tb1_J0073 + tb1_J3508 + tb1_J0093 + tb1_J4508 + tb1_J0113
                    Dim tb1_J0122 As Decimal = tb1_J0079 + tb1_J3509 + tb1_J0099 + tb1_J4509 + tb1_J0119

                    Dim tb1_J0133 As Decimal = tb1_J0131 - tb1_J0135
                    ' J0139 is the sum of two parts, each rounded down on its own. Example: J0133
                    ' = 877 and ritu = 0.05 give 701 (from 701.6) plus 43 (from 43.85), so 744.
                    ' Rounding the combined rate once, as J0169 does, would give 745 (from
                    ' 745.45).
                    Dim tb1_J0139q As Decimal = String.Format("{0:###,###,###,##0}", _common.Round(tb1_J0133 * 8 / 10, 0, enmRoundType.ROUND_DOWN))
                    Dim tb1_J0139z As Decimal = String.Format("{0:###,###,###,##0}", _common.Round(tb1_J0133 * ritu, 0, enmRoundType.ROUND_DOWN))
                    Dim tb1_J0139 As Decimal = tb1_J0139q + tb1_J0139z
                    Dim tb1_J0143 As Decimal = tb1_J0141 - tb1_J0145
                    ' J0149 adds J0147 to J0142 with no share applied; J0151 and J0152 then total
                    ' this group with the J0133 group.
                    Dim tb1_J0149 As Decimal = tb1_J0142 + tb1_J0147
                    Dim tb1_J0151 As Decimal = tb1_J0133 + tb1_J0143
                    Dim tb1_J0152 As Decimal = tb1_J0139 + tb1_J0149

                    Dim tb1_J0163 As Decimal = tb1_J0161 - tb1_J0165
                    ' Here the combined rate is applied in one step, with a single rounding. 0.8
                    ' is a Double literal, so the rate sum and the product are computed in Double
                    ' rather than Decimal before rounding.
                    Dim tb1_J0169 As Decimal = String.Format("{0:###,###,###,##0}", _common.Round(tb1_J0163 * (0.8 + ritu), 0, enmRoundType.ROUND_DOWN))
                    Dim tb1_J0173 As Decimal = tb1_J0171 - tb1_J0175
                    Dim tb1_J0179 As Decimal = tb1_J0172 + tb1_J0177
                    Dim tb1_J0181 As Decimal = tb1_J0163 + tb1_J0173
                    Dim tb1_J0182 As Decimal = tb1_J0169 + tb1_J0179
                    ' Grand totals over the four block totals. They feed J0191/J0192 and the ratio
                    ' J0193.
                    Dim tb1_J0191 As Decimal = tb1_J0061 + tb1_J0121 + tb1_J0151 + tb1_J0181
                    Dim tb1_J0192 As Decimal = tb1_J0062 + tb1_J0122 + tb1_J0152 + tb1_J0182

                    ' A new statement replaces the select text held in sql. Every value below is
                    ' concatenated into the text, so each one appears in its string form.
                    sql = "UPDATE JISY0824 " & "SET "
                    ' Stores the rate used for this row so the row records what J0139 and J0169
                    ' were computed with.
                    sql += " J0001 =  " & ritu
                    ' Each group writes three columns: J0013 gets the first value minus three
                    ' others, J0018 gets the first value minus one other, and J0019 gets the
                    ' adjusted figure computed above.
                    sql += ",J0013 =  " & (tb1_J0011 - tb1_J0012 - tb1_J0015 - tb1_J0016)
                    sql += ",J0018 =  " & (tb1_J0011 - tb1_J0015)
                    sql += ",J0019 =  " & tb1_J0019
                    ' Columns J0021 to J0027 are copied from lookups J1501 to J1506, one Refer2
                    ' call each, all with the same key. J0024 is not in the list, so J1504 lands
                    ' in J0025.
                    sql += ",J0021 =  " & Refer2("JISY08F42A", "J1501", "NENDO = '" & oReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & oReader("tb1_TCD") & " And " & "HCD" & " = " & oReader("tb1_HCD"), "")
                    sql += ",J0022 =  " & Refer2("JISY08F42A", "J1502", "NENDO = '" & oReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & oReader("tb1_TCD") & " And " & "HCD" & " = " & oReader("tb1_HCD"), "")
                    sql += ",J0023 =  " & Refer2("JISY08F42A", "J1503", "NENDO = '" & oReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & oReader("tb1_TCD") & " And " & "HCD" & " = " & oReader("tb1_HCD"), "")
                    sql += ",J0025 =  " & Refer2("JISY08F42A", "J1504", "NENDO = '" & oReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & oReader("tb1_TCD") & " And " & "HCD" & " = " & oReader("tb1_HCD"), "")
                    sql += ",J0026 =  " & Refer2("JISY08F42A", "J1505", "NENDO = '" & oReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & oReader("tb1_TCD") & " And " & "HCD" & " = " & oReader("tb1_HCD"), "")
                    sql += ",J0027 =  " & Refer2("JISY08F42A", "J1506", "NENDO = '" & oReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & oReader("tb1_TCD") & " And " & "HCD" & " = " & oReader("tb1_HCD"), "")
                    ' J0028 and J0029 reuse the lookup values fetched earlier rather than calling
                    ' Refer2 again, so they match what went into J0061/J0062.
                    sql += ",J0028 =  " & tb1_J0508
                    sql += ",J0029 =  " & tb1_J0509
                    sql += ",J0033 =  " & (tb1_J0031 - tb1_J0032 - tb1_J0035 - tb1_J0036)
                    sql += ",J0038 =  " & (tb1_J0031 - tb1_J0035)
                    sql += ",J0039 =  " & tb1_J0039
                    ' Second group, with the same pattern: J2501 to J2506 go into J0041 to J0047,
                    ' skipping J0044.
                    sql += ",J0041 =  " & Refer2("JISY08F42A", "J2501", "NENDO = '" & oReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & oReader("tb1_TCD") & " And " & "HCD" & " = " & oReader("tb1_HCD"), "")
                    sql += ",J0042 =  " & Refer2("JISY08F42A", "J2502", "NENDO = '" & oReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & oReader("tb1_TCD") & " And " & "HCD" & " = " & oReader("tb1_HCD"), "")
                    sql += ",J0043 =  " & Refer2("JISY08F42A", "J2503", "NENDO = '" & oReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & oReader("tb1_TCD") & " And " & "HCD" & " = " & oReader("tb1_HCD"), "")
                    sql += ",J0045 =  " & Refer2("JISY08F42A", "J2504", "NENDO = '" & oReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & oReader("tb1_TCD") & " And " & "HCD" & " = " & oReader("tb1_HCD"), "")
                    sql += ",J0046 =  " & Refer2("JISY08F42A", "J2505", "NENDO = '" & oReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & oReader("tb1_TCD") & " And " & "HCD" & " = " & oReader("tb1_HCD"), "")
                    sql += ",J0047 =  " & Refer2("JISY08F42A", "J2506", "NENDO = '" & oReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & oReader("tb1_TCD") & " And " & "HCD" & " = " & oReader("tb1_HCD"), "")
                    sql += ",J0048 =  " & tb1_J2508
                    sql += ",J0049 =  " & tb1_J2509
                    sql += ",J0053 =  " & (tb1_J0051 - tb1_J0052 - tb1_J0055 - tb1_J0056)
                    sql += ",J0058 =  " & (tb1_J0051 - tb1_J0055)
                    sql += ",J0059 =  " & tb1_J0059
                    sql += ",J0061 =  " & tb1_J0061
                    sql += ",J0062 =  " & tb1_J0062
                    sql += ",J0073 =  " & (tb1_J0071 - tb1_J0072 - tb1_J0075 - tb1_J0076)
                    sql += ",J0078 =  " & (tb1_J0071 - tb1_J0075)
                    sql += ",J0079 =  " & tb1_J0079
                    ' Third group: only five lookups, J3501 to J3505 into J0081 to J0086, skipping
                    ' J0084. No J0087 is written here.
                    sql += ",J0081 =  " & Refer2("JISY08F42A", "J3501", "NENDO = '" & oReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & oReader("tb1_TCD") & " And " & "HCD" & " = " & oReader("tb1_HCD"), "")
                    sql += ",J0082 =  " & Refer2("JISY08F42A", "J3502", "NENDO = '" & oReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & oReader("tb1_TCD") & " And " & "HCD" & " = " & oReader("tb1_HCD"), "")
                    sql += ",J0083 =  " & Refer2("JISY08F42A", "J3503", "NENDO = '" & oReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & oReader("tb1_TCD") & " And " & "HCD" & " = " & oReader("tb1_HCD"), "")
                    sql += ",J0085 =  " & Refer2("JISY08F42A", "J3504", "NENDO = '" & oReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & oReader("tb1_TCD") & " And " & "HCD" & " = " & oReader("tb1_HCD"), "")
                    sql += ",J0086 =  " & Refer2("JISY08F42A", "J3505", "NENDO = '" & oReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & oReader("tb1_TCD") & " And " & "HCD" & " = " & oReader("tb1_HCD"), "")
                    sql += ",J0088 =  " & tb1_J3508
                    sql += ",J0089 =  " & tb1_J3509
                    sql += ",J0093 =  " & (tb1_J0091 - tb1_J0092 - tb1_J0095 - tb1_J0096)
                    sql += ",J0098 =  " & (tb1_J0091 - tb1_J0095)
                    sql += ",J0099 =  " & tb1_J0099
                    ' Fourth group, with the same five-lookup pattern: J4501 to J4505 into J0101
                    ' to J0106.
                    sql += ",J0101 =  " & Refer2("JISY08F42A", "J4501", "NENDO = '" & oReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & oReader("tb1_TCD") & " And " & "HCD" & " = " & oReader("tb1_HCD"), "")
                    sql += ",J0102 =  " & Refer2("JISY08F42A", "J4502", "NENDO = '" & oReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & oReader("tb1_TCD") & " And " & "HCD" & " = " & oReader("tb1_HCD"), "")
                    sql += ",J0103 =  " & Refer2("JISY08F42A", "J4503", "NENDO = '" & oReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & oReader("tb1_TCD") & " And " & "HCD" & " = " & oReader("tb1_HCD"), "")
                    sql += ",J0105 =  " & Refer2("JISY08F42A", "J4504", "NENDO = '" & oReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & oReader("tb1_TCD") & " And " & "HCD" & " = " & oReader("tb1_HCD"), "")
                    sql += ",J0106 =  " & Refer2("JISY08F42A", "J4505", "NENDO = '" & oReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & oReader("tb1_TCD") & " And " & "HCD" & " = " & oReader("tb1_HCD"), "")
                    sql += ",J0108 =  " & tb1_J4508
                    sql += ",J0109 =  " & tb1_J4509
                    sql += ",J0113 =  " & (tb1_J0111 - tb1_J0112 - tb1_J0115 - tb1_J0116)
                    sql += ",J0118 =  " & (tb1_J0111 - tb1_J0115)
                    sql += ",J0119 =  " & tb1_J0119
                    sql += ",J0121 =  " & tb1_J0121
                    sql += ",J0122 =  " & tb1_J0122

                    ' The J0133 and J0143 columns get the four-term differences, while J0151 is
                    ' built from the two-term locals. The written J0133 can therefore differ from
                    ' the amount summed into J0151.
                    sql += ",J0133 =  " & (tb1_J0131 - tb1_J0132 - tb1_J0135 - tb1_J0136)
                    sql += ",J0138 =  " & (tb1_J0131 - tb1_J0135)
                    sql += ",J0139 =  " & tb1_J0139
                    sql += ",J0143 =  " & (tb1_J0141 - tb1_J0142 - tb1_J0145 - tb1_J0146)
                    sql += ",J0148 =  " & (tb1_J0141 - tb1_J0145)
                    sql += ",J0149 =  " & tb1_J0149
                    sql += ",J0151 =  " & tb1_J0151
                    sql += ",J0152 =  " & tb1_J0152

                    ' Same layout for the J0163/J0173 pair. J0169 carries the single-rounding
                    ' combined-rate figure.
                    sql += ",J0163 =  " & (tb1_J0161 - tb1_J0162 - tb1_J0165 - tb1_J0166)
                    sql += ",J0168 =  " & (tb1_J0161 - tb1_J0165)
                    sql += ",J0169 =  " & tb1_J0169
                    sql += ",J0173 =  " & (tb1_J0171 - tb1_J0172 - tb1_J0175 - tb1_J0176)
                    sql += ",J0178 =  " & (tb1_J0171 - tb1_J0175)
                    sql += ",J0179 =  " & tb1_J0179
                    sql += ",J0181 =  " & tb1_J0181
                    sql += ",J0182 =  " & tb1_J0182

                    ' Grand totals written alongside the per-block totals they are summed from.
                    sql += ",J0191 =  " & tb1_J0191
                    sql += ",J0192 =  " & tb1_J0192
                    ' When J0191 is zero, 0 is written instead of dividing. Otherwise the ratio is
                    ' rounded to 8 places with ROUND_OFF and formatted with no grouping and
                    ' exactly 8 decimals. Example: 745 / 877 = 0.849486887… gives 0.84948689.
                    sql += ",J0193 =  " & If(tb1_J0191 = 0, 0, String.Format("{0:###########0.00000000}", _common.Round(tb1_J0192 / tb1_J0191, 8, enmRoundType.ROUND_OFF)))

                    ' Keyed on the primary key of the row just read, so each UPDATE touches only
                    ' that row.
                    sql += " where PKSEQ = " & oReader("tb1_PKSEQ") & ";"

                    ' Each row is written as soon as its values are computed. If a later row
                    ' throws, the loop stops and the rows already sent keep their new values.
                    _database.ExecuteSql(sql)
                End While
            End If

            ' Reached only after every selected row has been updated, or when there were no rows.
            retValue = True
        Catch ex As Exception
            ' Keeps the original exception as InnerException and prefixes the function name so the
            ' caller can tell which calculation failed.
            Throw New Exception("J07045更 " & ex.Message, ex)
        Finally
            ' Runs on both success and failure, closing the reader even when the Catch rethrows.
            If oReader IsNot Nothing Then oReader.Dispose()
        End Try
        Return retValue
    End Function

End Class
