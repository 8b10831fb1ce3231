' Recalculates derived amounts in JISY08A rows for the year in FiscalYear and the TCD in
' PrefectureNumber, and writes them back one row at a time. A single SELECT picks the rows: either
' the one HCD equal to InsurerNumber, or every HCD that 保険者マスタ flags, depending on gikbn1. For
' each row, more values come from JISY08F112 and the 基礎率 table through Refer2, keyed by that row's
' NENDO, TCD and HCD. These feed a chain of differences, truncated 80% and rate-based amounts,
' group totals and a final ratio, which an UPDATE keyed on PKSEQ then stores. The method returns
' True once the loop ends and wraps any failure in a new exception.
Option Strict Off
Option Explicit On
Imports System.Data.Odbc

Partial Public Class ClsKousinJ

    ''' <summary>
    ''' gikbn1 sets the scope. 0 keeps the row whose HCD equals InsurerNumber, and 1 keeps every HCD
    ''' whose 保険者マスタ.SEL is 1 for the same TCD. Any other value satisfies neither branch, so no row
    ''' is read and the result is still True. The function only ever ends with True or an exception,
    ''' because the Catch rethrows.
    ''' </summary>
    Public Function J07032更(ByVal gikbn1 As Integer) As Boolean

        ' Declared before Try and set to Nothing so that Finally can test and dispose it even when
        ' ExecuteSql2 throws before anything is assigned.
        Dim dataReader_tb1 As OdbcDataReader = Nothing
        J07032更 = False

        '更新用ＳＱＬ
        Dim sql As String = "select "
        ' Each column gets a tb1_ alias, and the reader is indexed by these aliases further down,
        ' so renaming an alias here means changing every matching dataReader_tb1(...) lookup.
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
        sql += ",tb1.J0063 as tb1_J0063"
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
        sql += ",tb1.J0123 as tb1_J0123"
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
        ' JISY08A is both the source of this read and the table updated row by row inside the
        ' loop.
        sql += " from JISY08A as tb1"
        sql += "  where "
        ' Values are joined straight into the text: FiscalYear is quoted as a string literal,
        ' while PrefectureNumber, InsurerNumber and gikbn1 go in unquoted through ToString.
        ' Because gikbn1 is compared with 0 or 1 inside SQL, the database decides which branch
        ' applies. The scalar subquery must yield one SEL per TCD/HCD pair. The BETWEEN keeps HCD
        ' within 1 to 887, the span that the rate lookup below covers.
        sql += "tb1.NENDO = " & " '" & FiscalYear & "' " & " and " & " tb1.TCD = " & " " & PrefectureNumber.ToString() & " " & " and " & " ((tb1.HCD = " & " " & InsurerNumber.ToString() & " " & " and " & " " & gikbn1.ToString() & " = 0) or ( (select SEL from 保険者マスタ where " & " TCD = tb1.TCD " & " and " & " HCD = tb1.HCD) " & " = 1 " & " and " & " " & gikbn1.ToString() & "= 1)) " & " and " & " tb1.HCD between 001 and 887 "


        Try

            ' ExecuteSql2 hands back an open forward-only reader. Each row's UPDATE goes through
            ' _database.ExecuteSql while this reader is still on that row.
            dataReader_tb1 = _database.ExecuteSql2(sql)

            ' With no matching rows nothing is updated, and control falls through to return True.
            If dataReader_tb1.HasRows Then
                While dataReader_tb1.Read()
                    ' NENDO is held as Date here and becomes text through VB's Date-to-String
                    ' conversion when joined into the 基礎率 lookup. The JISY08F112 lookups join the
                    ' raw reader field instead.
                    Dim w_tb1_NENDO As Date
                    w_tb1_NENDO = dataReader_tb1("tb1_NENDO")
                    ' HCD is read as Decimal so the band tests for the rate, J0063 and J0123
                    ' compare numbers.
                    Dim w_tb1_HCD As Decimal
                    w_tb1_HCD = dataReader_tb1("tb1_HCD")
                    Dim w_tb1_J0011 As Decimal
                    w_tb1_J0011 = dataReader_tb1("tb1_J0011")
                    Dim w_tb1_J0012 As Decimal
                    w_tb1_J0012 = dataReader_tb1("tb1_J0012")
                    Dim w_tb1_J0015 As Decimal
                    w_tb1_J0015 = dataReader_tb1("tb1_J0015")
                    Dim w_tb1_J0016 As Decimal
                    w_tb1_J0016 = dataReader_tb1("tb1_J0016")
                    Dim w_tb1_J0017 As Decimal
                    w_tb1_J0017 = dataReader_tb1("tb1_J0017")
                    ' Every JISY08F112 lookup passes a column name and a WHERE text built from the
                    ' current row's NENDO, TCD and HCD, with the same empty last argument. The
                    ' 15xx values fill J0021–J0029 and feed the J0061/J0062 totals and J0063.
                    Dim w1_J1502 As Decimal = Refer2("JISY08F112", "J1502", "NENDO = '" & dataReader_tb1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataReader_tb1("tb1_TCD") & " And " & "HCD" & " = " & dataReader_tb1("tb1_HCD"), "")
                    Dim w1_J1506 As Decimal = Refer2("JISY08F112", "J1506", "NENDO = '" & dataReader_tb1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataReader_tb1("tb1_TCD") & " And " & "HCD" & " = " & dataReader_tb1("tb1_HCD"), "")
                    Dim w1_J1508 As Decimal = Refer2("JISY08F112", "J1508", "NENDO = '" & dataReader_tb1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataReader_tb1("tb1_TCD") & " And " & "HCD" & " = " & dataReader_tb1("tb1_HCD"), "")
                    Dim w1_J1509 As Decimal = Refer2("JISY08F112", "J1509", "NENDO = '" & dataReader_tb1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataReader_tb1("tb1_TCD") & " And " & "HCD" & " = " & dataReader_tb1("tb1_HCD"), "")
                    Dim w_tb1_J0031 As Decimal
                    w_tb1_J0031 = dataReader_tb1("tb1_J0031")
                    Dim w_tb1_J0032 As Decimal
                    w_tb1_J0032 = dataReader_tb1("tb1_J0032")
                    Dim w_tb1_J0035 As Decimal
                    w_tb1_J0035 = dataReader_tb1("tb1_J0035")
                    Dim w_tb1_J0036 As Decimal
                    w_tb1_J0036 = dataReader_tb1("tb1_J0036")
                    Dim w_tb1_J0037 As Decimal
                    w_tb1_J0037 = dataReader_tb1("tb1_J0037")
                    ' The 25xx values fill J0041–J0049 and feed J0061/J0062 and J0063.
                    Dim w2_J2502 As Decimal = Refer2("JISY08F112", "J2502", "NENDO = '" & dataReader_tb1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataReader_tb1("tb1_TCD") & " And " & "HCD" & " = " & dataReader_tb1("tb1_HCD"), "")
                    Dim w2_J2506 As Decimal = Refer2("JISY08F112", "J2506", "NENDO = '" & dataReader_tb1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataReader_tb1("tb1_TCD") & " And " & "HCD" & " = " & dataReader_tb1("tb1_HCD"), "")
                    Dim w2_J2508 As Decimal = Refer2("JISY08F112", "J2508", "NENDO = '" & dataReader_tb1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataReader_tb1("tb1_TCD") & " And " & "HCD" & " = " & dataReader_tb1("tb1_HCD"), "")
                    Dim w2_J2509 As Decimal = Refer2("JISY08F112", "J2509", "NENDO = '" & dataReader_tb1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataReader_tb1("tb1_TCD") & " And " & "HCD" & " = " & dataReader_tb1("tb1_HCD"), "")
                    Dim w_tb1_J0051 As Decimal
                    w_tb1_J0051 = dataReader_tb1("tb1_J0051")
                    Dim w_tb1_J0052 As Decimal
                    w_tb1_J0052 = dataReader_tb1("tb1_J0052")
                    Dim w_tb1_J0055 As Decimal
                    w_tb1_J0055 = dataReader_tb1("tb1_J0055")
                    Dim w_tb1_J0056 As Decimal
                    w_tb1_J0056 = dataReader_tb1("tb1_J0056")
                    Dim w_tb1_J0057 As Decimal
                    w_tb1_J0057 = dataReader_tb1("tb1_J0057")
                    Dim w_tb1_J0071 As Decimal
                    w_tb1_J0071 = dataReader_tb1("tb1_J0071")
                    Dim w_tb1_J0072 As Decimal
                    w_tb1_J0072 = dataReader_tb1("tb1_J0072")
                    Dim w_tb1_J0075 As Decimal
                    w_tb1_J0075 = dataReader_tb1("tb1_J0075")
                    Dim w_tb1_J0076 As Decimal
                    w_tb1_J0076 = dataReader_tb1("tb1_J0076")
                    ' For the 35xx group only 3502, 3508 and 3509 are held in variables; 3501,
                    ' 3503, 3504 and 3505 are fetched inline in the UPDATE. They fill J0081–J0089
                    ' and feed J0121/J0122 and J0123.
                    Dim w3_J3502 As Decimal = Refer2("JISY08F112", "J3502", "NENDO = '" & dataReader_tb1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataReader_tb1("tb1_TCD") & " And " & "HCD" & " = " & dataReader_tb1("tb1_HCD"), "")
                    Dim w3_J3508 As Decimal = Refer2("JISY08F112", "J3508", "NENDO = '" & dataReader_tb1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataReader_tb1("tb1_TCD") & " And " & "HCD" & " = " & dataReader_tb1("tb1_HCD"), "")
                    Dim w3_J3509 As Decimal = Refer2("JISY08F112", "J3509", "NENDO = '" & dataReader_tb1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataReader_tb1("tb1_TCD") & " And " & "HCD" & " = " & dataReader_tb1("tb1_HCD"), "")
                    Dim w_tb1_J0091 As Decimal
                    w_tb1_J0091 = dataReader_tb1("tb1_J0091")
                    Dim w_tb1_J0092 As Decimal
                    w_tb1_J0092 = dataReader_tb1("tb1_J0092")
                    Dim w_tb1_J0095 As Decimal
                    w_tb1_J0095 = dataReader_tb1("tb1_J0095")
                    Dim w_tb1_J0096 As Decimal
                    w_tb1_J0096 = dataReader_tb1("tb1_J0096")
                    ' The 45xx group mirrors the 35xx group, filling J0101–J0109 and feeding
                    ' J0121/J0122 and J0123.
                    Dim w4_J4502 As Decimal = Refer2("JISY08F112", "J4502", "NENDO = '" & dataReader_tb1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataReader_tb1("tb1_TCD") & " And " & "HCD" & " = " & dataReader_tb1("tb1_HCD"), "")
                    Dim w4_J4508 As Decimal = Refer2("JISY08F112", "J4508", "NENDO = '" & dataReader_tb1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataReader_tb1("tb1_TCD") & " And " & "HCD" & " = " & dataReader_tb1("tb1_HCD"), "")
                    Dim w4_J4509 As Decimal = Refer2("JISY08F112", "J4509", "NENDO = '" & dataReader_tb1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataReader_tb1("tb1_TCD") & " And " & "HCD" & " = " & dataReader_tb1("tb1_HCD"), "")
                    Dim w_tb1_J0111 As Decimal
                    w_tb1_J0111 = dataReader_tb1("tb1_J0111")
                    Dim w_tb1_J0112 As Decimal
                    w_tb1_J0112 = dataReader_tb1("tb1_J0112")
                    Dim w_tb1_J0115 As Decimal
                    w_tb1_J0115 = dataReader_tb1("tb1_J0115")
                    Dim w_tb1_J0116 As Decimal
                    w_tb1_J0116 = dataReader_tb1("tb1_J0116")
                    Dim w_tb1_J0131 As Decimal
                    w_tb1_J0131 = dataReader_tb1("tb1_J0131")
                    Dim w_tb1_J0132 As Decimal
                    w_tb1_J0132 = dataReader_tb1("tb1_J0132")
                    Dim w_tb1_J0135 As Decimal
                    w_tb1_J0135 = dataReader_tb1("tb1_J0135")
                    Dim w_tb1_J0136 As Decimal
                    w_tb1_J0136 = dataReader_tb1("tb1_J0136")
                    Dim w_tb1_J0141 As Decimal
                    w_tb1_J0141 = dataReader_tb1("tb1_J0141")
                    Dim w_tb1_J0142 As Decimal
                    w_tb1_J0142 = dataReader_tb1("tb1_J0142")
                    Dim w_tb1_J0145 As Decimal
                    w_tb1_J0145 = dataReader_tb1("tb1_J0145")
                    Dim w_tb1_J0146 As Decimal
                    w_tb1_J0146 = dataReader_tb1("tb1_J0146")
                    Dim w_tb1_J0147 As Decimal
                    w_tb1_J0147 = dataReader_tb1("tb1_J0147")
                    Dim w_tb1_J0161 As Decimal
                    w_tb1_J0161 = dataReader_tb1("tb1_J0161")
                    Dim w_tb1_J0162 As Decimal
                    w_tb1_J0162 = dataReader_tb1("tb1_J0162")
                    Dim w_tb1_J0165 As Decimal
                    w_tb1_J0165 = dataReader_tb1("tb1_J0165")
                    Dim w_tb1_J0166 As Decimal
                    w_tb1_J0166 = dataReader_tb1("tb1_J0166")
                    Dim w_tb1_J0171 As Decimal
                    w_tb1_J0171 = dataReader_tb1("tb1_J0171")
                    Dim w_tb1_J0172 As Decimal
                    w_tb1_J0172 = dataReader_tb1("tb1_J0172")
                    Dim w_tb1_J0175 As Decimal
                    w_tb1_J0175 = dataReader_tb1("tb1_J0175")
                    Dim w_tb1_J0176 As Decimal
                    w_tb1_J0176 = dataReader_tb1("tb1_J0176")
                    Dim w_tb1_J0177 As Decimal
                    w_tb1_J0177 = dataReader_tb1("tb1_J0177")
                    ' The rate is picked by HCD band: 1–299 reads 率 where 区分コード is 09, 300–887
                    ' reads 区分コード 13, and anything else gives 0. For example, HCD 150 uses the
                    ' code 09 row for that year and HCD 450 the code 13 row. The three-argument If
                    ' evaluates only the chosen branch, so at most one Refer2 runs here per row.
                    ' The rate is stored in J0001 and used in J0139 and J0169.
                    Dim w_基礎率 As Decimal = If(w_tb1_HCD >= 1 And w_tb1_HCD <= 299,
                            Refer2("基礎率", "率", "年度 = '" & w_tb1_NENDO & "' And 区分コード = 09", ""),
                            If(w_tb1_HCD >= 300 And w_tb1_HCD <= 887,
                            Refer2("基礎率", "率", "年度 = '" & w_tb1_NENDO & "' And 区分コード = 13", ""),
                            0))
                    ' Names ending in 647更 hold recalculated values, mostly a column minus the one
                    ' four places after it. For example, J0011 500 and J0015 120 give 380, which
                    ' the UPDATE writes to J0018.
                    Dim w_J0012647更 As Decimal = w_tb1_J0011 - w_tb1_J0015 '0012
                    ' This sum is written to J0019. J0013 itself receives the four-term net built
                    ' inline in the UPDATE.
                    Dim w_J0013647更 As Decimal = w_tb1_J0012 + w_tb1_J0017 '0013
                    Dim w_J0038647更 As Decimal = w_tb1_J0031 - w_tb1_J0035 '0038
                    ' 80% of J0038′ is truncated with ROUND_DOWN, formatted with group separators,
                    ' parsed back with CDbl, and then J0037 is added; the Double result is stored
                    ' as Decimal. For example, 1234 gives 987.2, then 987, then 987 plus J0037.
                    ' The parse step relies on the current culture reading back its own group
                    ' separator.
                    Dim w_J0039647更 As Decimal = CDbl(String.Format("{0:###,###,###,##0}", _common.Round(w_J0038647更 * 8 / 10, 0, enmRoundType.ROUND_DOWN))) + CDbl(w_tb1_J0037) '0039
                    Dim w_J0058647更 As Decimal = w_tb1_J0051 - w_tb1_J0055 '0058
                    ' Same truncate-format-parse pattern as J0039, applied to J0058′ and J0057.
                    Dim w_J0059647更 As Decimal = CDbl(String.Format("{0:###,###,###,##0}", _common.Round(w_J0058647更 * 8 / 10, 0, enmRoundType.ROUND_DOWN))) + CDbl(w_tb1_J0057) '0059
                    ' Combines the recalculated differences with the looked-up 1508 and 2508. The
                    ' UPDATE rebuilds the same expression inline for J0061, so both places must
                    ' change together.
                    Dim w_J0061647更 As Decimal = w_J0012647更 + w1_J1508 + w_J0038647更 + w2_J2508 + w_J0058647更 '0061
                    Dim w_J0062647更 As Decimal = w_J0013647更 + w1_J1509 + w_J0039647更 + w2_J2509 + w_J0059647更 '0062
                    Dim w_J0078647更 As Decimal = w_tb1_J0071 - w_tb1_J0075 '0078
                    ' 0079, 0099 and 0119 take the second column as it is, with no added term,
                    ' unlike 0013, 0149 and 0179.
                    Dim w_J0079647更 As Decimal = w_tb1_J0072 '0079
                    Dim w_J0098647更 As Decimal = w_tb1_J0091 - w_tb1_J0095 '0098
                    Dim w_J0099647更 As Decimal = w_tb1_J0092 '0099
                    Dim w_J0118647更 As Decimal = w_tb1_J0111 - w_tb1_J0115 '0118
                    Dim w_J0119647更 As Decimal = w_tb1_J0112 '0119
                    ' Same structure as J0061/J0062 for the 0071, 0091 and 0111 groups, using
                    ' 3508/4508 and 3509/4509. The UPDATE again rebuilds both sums inline.
                    Dim w_J0121647更 As Decimal = w_J0078647更 + w3_J3508 + w_J0098647更 + w4_J4508 + w_J0118647更 '0121
                    Dim w_J0122647更 As Decimal = w_J0079647更 + w3_J3509 + w_J0099647更 + w4_J4509 + w_J0119647更 '0122
                    Dim w_J0138647更 As Decimal = w_tb1_J0131 - w_tb1_J0135 '0138
                    ' 80% of J0138′ is truncated on its own, converted with CDec rather than CDbl.
                    Dim w_J0139647更 As Decimal = CDec(String.Format("{0:###,###,###,##0}", _common.Round(w_J0138647更 * 8 / 10, 0, enmRoundType.ROUND_DOWN))) '0139
                    ' The rate share is truncated separately from the 80% share, so their sum can
                    ' fall below truncating the combined product. For example, J0138′ 4 at rate
                    ' 0.2 gives 3 (from 3.2) plus 0 (from 0.8), which is 3, while 4 × 1.0 would
                    ' give 4.
                    Dim w2_J2509_139 As Decimal = CDec(String.Format("{0:###,###,###,##0}", _common.Round(w_J0138647更 * w_基礎率, 0, enmRoundType.ROUND_DOWN))) '0139
                    ' Despite its name, this is the value stored in J0139 and added into J0152; it
                    ' is not the J2509 lookup.
                    Dim w2_J2509xx As Decimal = w_J0139647更 + w2_J2509_139 '0139
                    Dim w_J0148647更 As Decimal = w_tb1_J0141 - w_tb1_J0145 '0148
                    Dim w_J0149647更 As Decimal = w_tb1_J0142 + w_tb1_J0147 '0149
                    ' J0151 adds the two recalculated differences. J0152 uses the J0139 value that
                    ' includes the rate share.
                    Dim w_J0151647更 As Decimal = w_J0138647更 + w_J0148647更 '0151
                    Dim w_J0152647更 As Decimal = w2_J2509xx + w_J0149647更 '0152
                    Dim w_J0168647更 As Decimal = w_tb1_J0161 - w_tb1_J0165 '0168
                    ' Here the 80% and the rate are applied as one factor and truncated once.
                    ' Because 0.8 is a Double literal, the product is computed in Double and
                    ' converted with CDec before rounding. For example, J0168′ 4 at rate 0.2 gives
                    ' 4, compared with 3 for the split method used in J0139.
                    Dim w_J0169647更 As Decimal = CDec(String.Format("{0:###,###,###,##0}", _common.Round(CDec(w_J0168647更 * (0.8 + w_基礎率)), 0, enmRoundType.ROUND_DOWN))) '0169
                    Dim w_J0178647更 As Decimal = w_tb1_J0171 - w_tb1_J0175 '0178
                    Dim w_J0179647更 As Decimal = w_tb1_J0172 + w_tb1_J0177 '0179
                    Dim w_J0181647更 As Decimal = w_J0168647更 + w_J0178647更 '0181
                    Dim w_J0182647更 As Decimal = w_J0169647更 + w_J0179647更 '0182
                    ' Grand totals across the four group totals 0061, 0121, 0151 and 0181; they
                    ' also drive the J0193 ratio.
                    Dim w_J0191647更 As Decimal = w_J0061647更 + w_J0121647更 + w_J0151647更 + w_J0181647更 '0191
                    Dim w_J0192647更 As Decimal = w_J0062647更 + w_J0122647更 + w_J0152647更 + w_J0182647更 '0192

                    ' sql is reused because the SELECT text is no longer needed once the reader is
                    ' open. Each value is joined unquoted through its default string conversion.
                    sql = "UPDATE JISY08A SET "
                    ' J0001 receives the banded rate, which is 0 when HCD falls outside both
                    ' bands.
                    sql += " J0001 = " & " " & w_基礎率 '0001 '基礎率(1)
                    ' The net of four read columns goes into J0013, while w_J0012647更 and
                    ' w_J0013647更 go into J0018 and J0019.
                    sql += ",J0013 = " & " " & (w_tb1_J0011 - w_tb1_J0012 - w_tb1_J0015 - w_tb1_J0016) '0013
                    sql += ",J0018 = " & " " & w_J0012647更 '0012
                    sql += ",J0019 = " & " " & w_J0013647更 '0013
                    ' J1501, 1503, 1504 and 1505 are fetched only for writing, so each needs its
                    ' own Refer2 call with the same row key.
                    sql += ",J0021 = " & " " & Refer2("JISY08F112", "J1501", "NENDO = '" & dataReader_tb1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataReader_tb1("tb1_TCD") & " And " & "HCD" & " = " & dataReader_tb1("tb1_HCD"), "") '1501
                    sql += ",J0022 = " & " " & w1_J1502 '1502
                    sql += ",J0023 = " & " " & Refer2("JISY08F112", "J1503", "NENDO = '" & dataReader_tb1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataReader_tb1("tb1_TCD") & " And " & "HCD" & " = " & dataReader_tb1("tb1_HCD"), "") '1503
                    sql += ",J0025 = " & " " & Refer2("JISY08F112", "J1504", "NENDO = '" & dataReader_tb1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataReader_tb1("tb1_TCD") & " And " & "HCD" & " = " & dataReader_tb1("tb1_HCD"), "") '1504
                    sql += ",J0026 = " & " " & Refer2("JISY08F112", "J1505", "NENDO = '" & dataReader_tb1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataReader_tb1("tb1_TCD") & " And " & "HCD" & " = " & dataReader_tb1("tb1_HCD"), "") '1505
                    sql += ",J0027 = " & " " & w1_J1506 '1506
                    sql += ",J0028 = " & " " & w1_J1508 '1508
                    sql += ",J0029 = " & " " & w1_J1509 '1509
                    ' Each 00x3 column gets the same four-term net pattern as J0013, applied to
                    ' its own group.
                    sql += ",J0033 = " & " " & (w_tb1_J0031 - w_tb1_J0032 - w_tb1_J0035 - w_tb1_J0036) '0033
                    sql += ",J0038 = " & " " & w_J0038647更 '0038
                    sql += ",J0039 = " & " " & w_J0039647更 '0039
                    sql += ",J0041 = " & " " & Refer2("JISY08F112", "J2501", "NENDO = '" & dataReader_tb1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataReader_tb1("tb1_TCD") & " And " & "HCD" & " = " & dataReader_tb1("tb1_HCD"), "") '2501
                    sql += ",J0042 = " & " " & w2_J2502 '2502
                    sql += ",J0043 = " & " " & Refer2("JISY08F112", "J2503", "NENDO = '" & dataReader_tb1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataReader_tb1("tb1_TCD") & " And " & "HCD" & " = " & dataReader_tb1("tb1_HCD"), "") '2503
                    sql += ",J0045 = " & " " & Refer2("JISY08F112", "J2504", "NENDO = '" & dataReader_tb1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataReader_tb1("tb1_TCD") & " And " & "HCD" & " = " & dataReader_tb1("tb1_HCD"), "") '2504
                    sql += ",J0046 = " & " " & Refer2("JISY08F112", "J2505", "NENDO = '" & dataReader_tb1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataReader_tb1("tb1_TCD") & " And " & "HCD" & " = " & dataReader_tb1("tb1_HCD"), "") '2505
                    sql += ",J0047 = " & " " & w2_J2506 '2506
                    sql += ",J0048 = " & " " & w2_J2508 '2508
                    sql += ",J0049 = " & " " & w2_J2509 '2509
                    sql += ",J0053 = " & " " & (w_tb1_J0051 - w_tb1_J0052 - w_tb1_J0055 - w_tb1_J0056) '0053
                    sql += ",J0058 = " & " " & w_J0058647更 '0058
                    sql += ",J0059 = " & " " & w_J0059647更 '0059
                    ' Recomputed inline; it equals w_J0061647更, which also feeds J0191.
                    sql += ",J0061 = " & " " & (w_J0012647更 + w1_J1508 + w_J0038647更 + w2_J2508 + w_J0058647更) '0061
                    sql += ",J0062 = " & " " & (w_J0013647更 + w1_J1509 + w_J0039647更 + w2_J2509 + w_J0059647更) '0062
                    ' Only HCD 1–299 (the code 09 band) gets a value; other rows get 0. For
                    ' example, 1502 100, 1506 20, 1509 90, 2502 50, 2506 0 and 2509 40 give 30 +
                    ' 10 = 40.
                    sql += ",J0063 = " & " " & If(w_tb1_HCD >= 1 And w_tb1_HCD <= 299,
                        (w1_J1502 + w1_J1506 - w1_J1509) + (w2_J2502 + w2_J2506 - w2_J2509),
                        0) '0063
                    sql += ",J0073 = " & " " & (w_tb1_J0071 - w_tb1_J0072 - w_tb1_J0075 - w_tb1_J0076) '0073
                    sql += ",J0078 = " & " " & w_J0078647更 '0078
                    sql += ",J0079 = " & " " & w_J0079647更 '0079
                    sql += ",J0081 = " & " " & Refer2("JISY08F112", "J3501", "NENDO = '" & dataReader_tb1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataReader_tb1("tb1_TCD") & " And " & "HCD" & " = " & dataReader_tb1("tb1_HCD"), "") '3501
                    sql += ",J0082 = " & " " & w3_J3502 '3502
                    sql += ",J0083 = " & " " & Refer2("JISY08F112", "J3503", "NENDO = '" & dataReader_tb1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataReader_tb1("tb1_TCD") & " And " & "HCD" & " = " & dataReader_tb1("tb1_HCD"), "") '3503
                    sql += ",J0085 = " & " " & Refer2("JISY08F112", "J3504", "NENDO = '" & dataReader_tb1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataReader_tb1("tb1_TCD") & " And " & "HCD" & " = " & dataReader_tb1("tb1_HCD"), "") '3504
                    sql += ",J0086 = " & " " & Refer2("JISY08F112", "J3505", "NENDO = '" & dataReader_tb1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataReader_tb1("tb1_TCD") & " And " & "HCD" & " = " & dataReader_tb1("tb1_HCD"), "") '3505
                    sql += ",J0088 = " & " " & w3_J3508 '3508
                    sql += ",J0089 = " & " " & w3_J3509 '3509
                    sql += ",J0093 = " & " " & (w_tb1_J0091 - w_tb1_J0092 - w_tb1_J0095 - w_tb1_J0096) '0093
                    sql += ",J0098 = " & " " & w_J0098647更 '0098
                    sql += ",J0099 = " & " " & w_J0099647更 '0099
                    sql += ",J0101 = " & " " & Refer2("JISY08F112", "J4501", "NENDO = '" & dataReader_tb1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataReader_tb1("tb1_TCD") & " And " & "HCD" & " = " & dataReader_tb1("tb1_HCD"), "") '4501
                    sql += ",J0102 = " & " " & w4_J4502 '4502
                    sql += ",J0103 = " & " " & Refer2("JISY08F112", "J4503", "NENDO = '" & dataReader_tb1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataReader_tb1("tb1_TCD") & " And " & "HCD" & " = " & dataReader_tb1("tb1_HCD"), "") '4503
                    sql += ",J0105 = " & " " & Refer2("JISY08F112", "J4504", "NENDO = '" & dataReader_tb1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataReader_tb1("tb1_TCD") & " And " & "HCD" & " = " & dataReader_tb1("tb1_HCD"), "") '4504
                    sql += ",J0106 = " & " " & Refer2("JISY08F112", "J4505", "NENDO = '" & dataReader_tb1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataReader_tb1("tb1_TCD") & " And " & "HCD" & " = " & dataReader_tb1("tb1_HCD"), "") '4505
                    sql += ",J0108 = " & " " & w4_J4508 '4508
                    sql += ",J0109 = " & " " & w4_J4509 '4509
                    sql += ",J0113 = " & " " & (w_tb1_J0111 - w_tb1_J0112 - w_tb1_J0115 - w_tb1_J0116) '0113
                    sql += ",J0118 = " & " " & w_J0118647更 '0118
                    sql += ",J0119 = " & " " & w_J0119647更 '0119
                    ' Recomputed inline; it equals w_J0121647更 and w_J0122647更, which also feed
                    ' J0191/J0192.
                    sql += ",J0121 = " & " " & (w_J0078647更 + w3_J3508 + w_J0098647更 + w4_J4508 + w_J0118647更) '0121
                    sql += ",J0122 = " & " " & (w_J0079647更 + w3_J3509 + w_J0099647更 + w4_J4509 + w_J0119647更) '0122
                    ' For HCD 1–299 this is (3502 − 3509) + (4502 − 4509), with no 3506/4506 term;
                    ' other rows get 0.
                    sql += ",J0123 = " & " " & If(w_tb1_HCD >= 1 And w_tb1_HCD <= 299,
                        (w3_J3502 - w3_J3509) + (w4_J4502 - w4_J4509),
                        0) '0123
                    sql += ",J0133 = " & " " & (w_tb1_J0131 - w_tb1_J0132 - w_tb1_J0135 - w_tb1_J0136) '0133
                    sql += ",J0138 = " & " " & w_J0138647更 '0138
                    ' J0139 takes the combined 80%-plus-rate amount, not w_J0139647更 alone.
                    sql += ",J0139 = " & " " & w2_J2509xx '0139
                    sql += ",J0143 = " & " " & (w_tb1_J0141 - w_tb1_J0142 - w_tb1_J0145 - w_tb1_J0146) '0143
                    sql += ",J0148 = " & " " & w_J0148647更 '0148
                    sql += ",J0149 = " & " " & w_J0149647更 '0149
                    ' J0151/J0152 and the later group totals come from the variables above, so
                    ' they match the columns written in this same statement.
                    sql += ",J0151 = " & " " & w_J0151647更 '0151
                    sql += ",J0152 = " & " " & w_J0152647更 '0152
                    sql += ",J0163 = " & " " & (w_tb1_J0161 - w_tb1_J0162 - w_tb1_J0165 - w_tb1_J0166) '0163
                    sql += ",J0168 = " & " " & w_J0168647更 '0168
                    ' J0169 holds the single-truncation result at rate 0.8 plus 基礎率.
                    sql += ",J0169 = " & " " & w_J0169647更 '0169
                    sql += ",J0173 = " & " " & (w_tb1_J0171 - w_tb1_J0172 - w_tb1_J0175 - w_tb1_J0176) '0173
                    sql += ",J0178 = " & " " & w_J0178647更 '0178
                    sql += ",J0179 = " & " " & w_J0179647更 '0179
                    sql += ",J0181 = " & " " & w_J0181647更 '0181
                    sql += ",J0182 = " & " " & w_J0182647更 '0182
                    ' J0191/J0192 sum the four group totals worked out in this pass, not the
                    ' values stored before it.
                    sql += ",J0191 = " & " " & w_J0191647更 '0191
                    sql += ",J0192 = " & " " & w_J0192647更 '0192
                    ' The ratio J0192′/J0191′ is rounded to 8 places with ROUND_OFF and formatted
                    ' with eight decimals. A zero J0191′ writes 0 to avoid dividing by zero. For
                    ' example, 1 over 4 gives 0.25000000.
                    sql += ",J0193 = " & " " & If(w_J0191647更 = 0, 0, String.Format("{0:###########0.00000000}", _common.Round(w_J0192647更 / w_J0191647更, 8, enmRoundType.ROUND_OFF))) '0193
                    ' PKSEQ from the row just read limits the UPDATE to that row.
                    sql += " where PKSEQ = " & dataReader_tb1("tb1_PKSEQ") & ";"
                    ' Each row's UPDATE is sent as soon as it is built, before the next row is
                    ' read.
                    _database.ExecuteSql(sql)
                End While
            End If
            ' Reached after the last row, or straight away when nothing matched.
            J07032更 = True

        Catch ex As Exception
            ' The message is prefixed with the method name, and the original exception is kept as
            ' the inner exception.
            Throw New Exception("J07032更 " & ex.Message, ex)
        Finally
            ' Runs on both success and failure, so the reader is always released.
            If dataReader_tb1 IsNot Nothing Then
                dataReader_tb1.Dispose()
            End If
        End Try

    End Function
End Class
