Imports BRINOVAN.KLCASE
Imports System.Web
Imports System.Math
Partial Public Class ClsKousinJ

    ''' <summary>
    ''' Recomputes the derived, total and ratio columns of JISY083 for FiscalYear and
    ''' PrefectureNumber. gikbn1 chooses between one insurer (0) and all insurers marked SEL = 1
    ''' (1).
    ''' </summary>
    Function J07016更(ByVal gikbn1 As Integer) As Boolean
        ' The reader starts as Nothing so the Finally block can tell whether ExecuteSql2 ever
        ' returned one. If the SELECT itself fails, there is nothing to dispose and only the
        ' wrapped exception leaves the method.
        Dim dRitHddpSnzk As Odbc.OdbcDataReader = Nothing
        ' Switched to True only after the read loop has finished. The Return at the end reads it
        ' after Finally has run, so on success the reader is already disposed when the caller sees
        ' True.
        Dim bRet As Boolean = False
        ' Every selected column is aliased as tb1_<name>, and the loop reads values back only
        ' through those alias strings. Renaming or removing an alias here means changing each
        ' matching Item call below, or that call throws at run time.
        Dim strSql As String = "select "
        ' PKSEQ is the only column used in the UPDATE's WHERE clause, so it must stay in this list
        ' for any row to be written.
        strSql += " tb1.PKSEQ as tb1_PKSEQ"
        ' NENDO is read twice: once converted with CDate into ﾈ for the 基礎率 lookup, and once as
        ' raw reader text for every JISY08F12B lookup key.
        strSql += ",tb1.NENDO as tb1_NENDO"
        strSql += ",tb1.TUKI as tb1_TUKI"
        ' TCD and HCD from each row go, unquoted, into the JISY08F12B lookup conditions, so they
        ' must print as plain numbers.
        strSql += ",tb1.TCD as tb1_TCD"
        strSql += ",tb1.HCD as tb1_HCD"
        strSql += ",tb1.DIV as tb1_DIV"
        strSql += ",tb1.CHKKEY as tb1_CHKKEY"
        ' The stored J0001 is not read back as an input. Each row takes its rate from 基礎率 instead
        ' and writes that rate over J0001 in the UPDATE.
        strSql += ",tb1.J0001 as tb1_J0001"
        strSql += ",tb1.J0011 as tb1_J0011"
        strSql += ",tb1.J0012 as tb1_J0012"
        strSql += ",tb1.J0013 as tb1_J0013"
        strSql += ",tb1.J0014 as tb1_J0014"
        strSql += ",tb1.J0015 as tb1_J0015"
        strSql += ",tb1.J0016 as tb1_J0016"
        strSql += ",tb1.J0017 as tb1_J0017"
        strSql += ",tb1.J0018 as tb1_J0018"
        ' J0018 and J0019 are read only when 入力フラグ01 is nonzero. In that case they supply J0011_f
        ' and J0015_f in place of the derived figures.
        strSql += ",tb1.J0019 as tb1_J0019"
        strSql += ",tb1.J0021 as tb1_J0021"
        strSql += ",tb1.J0022 as tb1_J0022"
        strSql += ",tb1.J0023 as tb1_J0023"
        strSql += ",tb1.J0024 as tb1_J0024"
        strSql += ",tb1.J0025 as tb1_J0025"
        strSql += ",tb1.J0026 as tb1_J0026"
        strSql += ",tb1.J0027 as tb1_J0027"
        strSql += ",tb1.J0028 as tb1_J0028"
        strSql += ",tb1.J0029 as tb1_J0029"
        strSql += ",tb1.J0031 as tb1_J0031"
        strSql += ",tb1.J0032 as tb1_J0032"
        strSql += ",tb1.J0033 as tb1_J0033"
        strSql += ",tb1.J0034 as tb1_J0034"
        strSql += ",tb1.J0035 as tb1_J0035"
        strSql += ",tb1.J0036 as tb1_J0036"
        strSql += ",tb1.J0037 as tb1_J0037"
        strSql += ",tb1.J0038 as tb1_J0038"
        strSql += ",tb1.J0039 as tb1_J0039"
        strSql += ",tb1.J0041 as tb1_J0041"
        strSql += ",tb1.J0042 as tb1_J0042"
        strSql += ",tb1.J0043 as tb1_J0043"
        strSql += ",tb1.J0044 as tb1_J0044"
        strSql += ",tb1.J0045 as tb1_J0045"
        strSql += ",tb1.J0046 as tb1_J0046"
        strSql += ",tb1.J0047 as tb1_J0047"
        strSql += ",tb1.J0048 as tb1_J0048"
        strSql += ",tb1.J0049 as tb1_J0049"
        strSql += ",tb1.J0051 as tb1_J0051"
        strSql += ",tb1.J0052 as tb1_J0052"
        strSql += ",tb1.J0053 as tb1_J0053"
        strSql += ",tb1.J0054 as tb1_J0054"
        strSql += ",tb1.J0055 as tb1_J0055"
        strSql += ",tb1.J0056 as tb1_J0056"
        strSql += ",tb1.J0057 as tb1_J0057"
        strSql += ",tb1.J0058 as tb1_J0058"
        strSql += ",tb1.J0059 as tb1_J0059"
        strSql += ",tb1.J0061 as tb1_J0061"
        strSql += ",tb1.J0062 as tb1_J0062"
        strSql += ",tb1.J0071 as tb1_J0071"
        strSql += ",tb1.J0072 as tb1_J0072"
        strSql += ",tb1.J0073 as tb1_J0073"
        strSql += ",tb1.J0075 as tb1_J0075"
        strSql += ",tb1.J0076 as tb1_J0076"
        strSql += ",tb1.J0078 as tb1_J0078"
        strSql += ",tb1.J0079 as tb1_J0079"
        strSql += ",tb1.J0081 as tb1_J0081"
        strSql += ",tb1.J0082 as tb1_J0082"
        strSql += ",tb1.J0083 as tb1_J0083"
        strSql += ",tb1.J0085 as tb1_J0085"
        strSql += ",tb1.J0086 as tb1_J0086"
        strSql += ",tb1.J0088 as tb1_J0088"
        strSql += ",tb1.J0089 as tb1_J0089"
        strSql += ",tb1.J0091 as tb1_J0091"
        strSql += ",tb1.J0092 as tb1_J0092"
        strSql += ",tb1.J0093 as tb1_J0093"
        strSql += ",tb1.J0095 as tb1_J0095"
        strSql += ",tb1.J0096 as tb1_J0096"
        strSql += ",tb1.J0098 as tb1_J0098"
        strSql += ",tb1.J0099 as tb1_J0099"
        strSql += ",tb1.J0101 as tb1_J0101"
        strSql += ",tb1.J0102 as tb1_J0102"
        strSql += ",tb1.J0103 as tb1_J0103"
        strSql += ",tb1.J0105 as tb1_J0105"
        strSql += ",tb1.J0106 as tb1_J0106"
        strSql += ",tb1.J0108 as tb1_J0108"
        strSql += ",tb1.J0109 as tb1_J0109"
        strSql += ",tb1.J0111 as tb1_J0111"
        strSql += ",tb1.J0112 as tb1_J0112"
        strSql += ",tb1.J0113 as tb1_J0113"
        strSql += ",tb1.J0115 as tb1_J0115"
        strSql += ",tb1.J0116 as tb1_J0116"
        strSql += ",tb1.J0118 as tb1_J0118"
        strSql += ",tb1.J0119 as tb1_J0119"
        strSql += ",tb1.J0121 as tb1_J0121"
        strSql += ",tb1.J0122 as tb1_J0122"
        strSql += ",tb1.J0131 as tb1_J0131"
        strSql += ",tb1.J0132 as tb1_J0132"
        strSql += ",tb1.J0133 as tb1_J0133"
        strSql += ",tb1.J0134 as tb1_J0134"
        strSql += ",tb1.J0135 as tb1_J0135"
        strSql += ",tb1.J0136 as tb1_J0136"
        strSql += ",tb1.J0137 as tb1_J0137"
        strSql += ",tb1.J0138 as tb1_J0138"
        strSql += ",tb1.J0139 as tb1_J0139"
        strSql += ",tb1.J0141 as tb1_J0141"
        strSql += ",tb1.J0142 as tb1_J0142"
        strSql += ",tb1.J0143 as tb1_J0143"
        strSql += ",tb1.J0144 as tb1_J0144"
        strSql += ",tb1.J0145 as tb1_J0145"
        strSql += ",tb1.J0146 as tb1_J0146"
        strSql += ",tb1.J0147 as tb1_J0147"
        strSql += ",tb1.J0148 as tb1_J0148"
        strSql += ",tb1.J0149 as tb1_J0149"
        strSql += ",tb1.J0151 as tb1_J0151"
        strSql += ",tb1.J0152 as tb1_J0152"
        strSql += ",tb1.J0161 as tb1_J0161"
        strSql += ",tb1.J0162 as tb1_J0162"
        strSql += ",tb1.J0163 as tb1_J0163"
        strSql += ",tb1.J0165 as tb1_J0165"
        strSql += ",tb1.J0166 as tb1_J0166"
        strSql += ",tb1.J0167 as tb1_J0167"
        strSql += ",tb1.J0168 as tb1_J0168"
        strSql += ",tb1.J0169 as tb1_J0169"
        strSql += ",tb1.J0171 as tb1_J0171"
        strSql += ",tb1.J0172 as tb1_J0172"
        strSql += ",tb1.J0173 as tb1_J0173"
        strSql += ",tb1.J0175 as tb1_J0175"
        strSql += ",tb1.J0176 as tb1_J0176"
        strSql += ",tb1.J0177 as tb1_J0177"
        strSql += ",tb1.J0178 as tb1_J0178"
        strSql += ",tb1.J0179 as tb1_J0179"
        strSql += ",tb1.J0181 as tb1_J0181"
        strSql += ",tb1.J0182 as tb1_J0182"
        strSql += ",tb1.J0191 as tb1_J0191"
        strSql += ",tb1.J0192 as tb1_J0192"
        strSql += ",tb1.J0193 as tb1_J0193"
        ' Each of the ten flags controls one section's pair of _f values, and both values of the
        ' pair are tested against the same flag. Zero means derive; any other value means reuse
        ' the stored pair.
        strSql += ",tb1.入力フラグ01 as tb1_入力フラグ01"
        strSql += ",tb1.入力フラグ02 as tb1_入力フラグ02"
        strSql += ",tb1.入力フラグ03 as tb1_入力フラグ03"
        strSql += ",tb1.入力フラグ04 as tb1_入力フラグ04"
        strSql += ",tb1.入力フラグ05 as tb1_入力フラグ05"
        strSql += ",tb1.入力フラグ06 as tb1_入力フラグ06"
        strSql += ",tb1.入力フラグ07 as tb1_入力フラグ07"
        strSql += ",tb1.入力フラグ08 as tb1_入力フラグ08"
        strSql += ",tb1.入力フラグ09 as tb1_入力フラグ09"
        strSql += ",tb1.入力フラグ10 as tb1_入力フラグ10"
        ' The same table is read here and updated row by row inside the loop, so each UPDATE can
        ' only touch a row this SELECT has already returned.
        strSql += " from JISY083 as tb1"
        ' FiscalYear is wrapped in quotes and compared as text. PrefectureNumber on the next line
        ' is spliced in unquoted as a number.
        strSql += "  where tb1.NENDO =  '" & FiscalYear & "' "
        strSql += " and  tb1.TCD =  " & PrefectureNumber.ToString & " "
        ' gikbn1 is spliced into the SQL as a literal, so the database evaluates "0 = 0" or "1 =
        ' 1". A value of 0 selects only InsurerNumber's rows, 1 selects every insurer whose 保険者マスタ
        ' SEL is 1, and any other value matches no rows. Both modes keep HCD within 1 to 299,
        ' since 001 is read as the number 1.
        strSql += " and  ((tb1.HCD =  " & InsurerNumber.ToString & " "
        ' In mode 0 this HCD test, together with the TCD filter above, limits the run to one
        ' insurer of one prefecture for the year.
        strSql += " and   " & gikbn1.ToString & " = 0)"
        ' The correlated subquery looks up SEL for each candidate row by its own TCD and HCD.
        ' Under standard SQL an insurer with no 保険者マスタ row yields NULL here, so the comparison is
        ' not true and that row is skipped in mode 1.
        strSql += " or ( (select SEL from 保険者マスタ where " & " TCD = tb1.TCD " & " and " & " HCD = tb1.HCD)  = 1 " & " and   " & gikbn1.ToString & "= 1))  and  tb1.HCD between 001 and 299 "
        ' The Try covers both the SELECT and every per-row lookup and UPDATE, so a failure at any
        ' point goes through the same Catch and Finally.
        Try


            ' The UPDATEs below are sent through _database.ExecuteSql for each row while this
            ' reader is still open.
            dRitHddpSnzk = _database.ExecuteSql2(strSql)
            ' An empty selection leaves the table untouched and still returns True.
            If dRitHddpSnzk.HasRows = True Then
                ' Each pass reads one JISY083 row, derives its values and sends one UPDATE. strSql
                ' is rebuilt from scratch for every row, and nothing computed for one row is used
                ' for another.
                While dRitHddpSnzk.Read

                    '読込項目
                    Dim ﾈ As Date = CDate(dRitHddpSnzk.Item("tb1_NENDO"))
                    ' Each column is converted from Object to Decimal on assignment. A NULL in any
                    ' of them throws, which ends the whole run through the Catch below.
                    Dim J0011 As Decimal = dRitHddpSnzk.Item("tb1_J0011")
                    ' The first section uses J0011 to J0017. J0011 and J0015 form the derived
                    ' base, J0012 and J0017 the second value, and J0011, J0012, J0015 and J0016
                    ' the stored difference J0013.
                    Dim J0012 As Decimal = dRitHddpSnzk.Item("tb1_J0012")
                    Dim J0015 As Decimal = dRitHddpSnzk.Item("tb1_J0015")
                    Dim J0016 As Decimal = dRitHddpSnzk.Item("tb1_J0016")
                    Dim J0017 As Decimal = dRitHddpSnzk.Item("tb1_J0017")
                    ' The JISY08F12B row is matched on the current row's NENDO, TCD and HCD, and
                    ' each column is looked up separately.
                    Dim J1508 As Decimal = Refer2("JISY08F12B", "J1508", _
                                    "NENDO = '" & dRitHddpSnzk.Item("tb1_NENDO") & "'" & " And " & _
                                    "TCD" & " = " & dRitHddpSnzk.Item("tb1_TCD") & " And " & _
                                    "HCD" & " = " & dRitHddpSnzk.Item("tb1_HCD"), _
                                    "")
                    ' Each lookup condition is built by concatenating the row's raw NENDO
                    ' (quoted), TCD and HCD (both unquoted), matching the way the main query
                    ' filtered these columns. The value Refer2 returns is converted to Decimal on
                    ' assignment.
                    Dim J1509 As Decimal = Refer2("JISY08F12B", "J1509", _
                                    "NENDO = '" & dRitHddpSnzk.Item("tb1_NENDO") & "'" & " And " & _
                                    "TCD" & " = " & dRitHddpSnzk.Item("tb1_TCD") & " And " & _
                                    "HCD" & " = " & dRitHddpSnzk.Item("tb1_HCD"), _
                                    "")
                    ' The 3x section uses J0035_f = J0031 - J0035, then J0036_f from J0035_f,
                    ' J0034 and J0037, and J0033 from J0031, J0032, J0035 and J0036.
                    Dim J0031 As Decimal = dRitHddpSnzk.Item("tb1_J0031")
                    Dim J0032 As Decimal = dRitHddpSnzk.Item("tb1_J0032")
                    Dim J0034 As Decimal = dRitHddpSnzk.Item("tb1_J0034")
                    Dim J0035 As Decimal = dRitHddpSnzk.Item("tb1_J0035")
                    Dim J0036 As Decimal = dRitHddpSnzk.Item("tb1_J0036")
                    Dim J0037 As Decimal = dRitHddpSnzk.Item("tb1_J0037")
                    Dim J2508 As Decimal = Refer2("JISY08F12B", "J2508", _
                                    "NENDO = '" & dRitHddpSnzk.Item("tb1_NENDO") & "'" & " And " & _
                                    "TCD" & " = " & dRitHddpSnzk.Item("tb1_TCD") & " And " & _
                                    "HCD" & " = " & dRitHddpSnzk.Item("tb1_HCD"), _
                                    "")
                    ' J2508 and J2509 pair with J1508 and J1509. The ..08 values go into the J0061
                    ' total and the ..09 values into the J0062 total.
                    Dim J2509 As Decimal = Refer2("JISY08F12B", "J2509", _
                                    "NENDO = '" & dRitHddpSnzk.Item("tb1_NENDO") & "'" & " And " & _
                                    "TCD" & " = " & dRitHddpSnzk.Item("tb1_TCD") & " And " & _
                                    "HCD" & " = " & dRitHddpSnzk.Item("tb1_HCD"), _
                                    "")
                    ' The 5x section mirrors 3x exactly, with J0051 to J0057 in the same
                    ' positions.
                    Dim J0051 As Decimal = dRitHddpSnzk.Item("tb1_J0051")
                    Dim J0052 As Decimal = dRitHddpSnzk.Item("tb1_J0052")
                    Dim J0054 As Decimal = dRitHddpSnzk.Item("tb1_J0054")
                    Dim J0055 As Decimal = dRitHddpSnzk.Item("tb1_J0055")
                    Dim J0056 As Decimal = dRitHddpSnzk.Item("tb1_J0056")
                    Dim J0057 As Decimal = dRitHddpSnzk.Item("tb1_J0057")
                    ' The 7x section derives only J0075_f = J0071 - J0075. J0072 is carried
                    ' through unchanged, and J0073 uses J0071, J0072, J0075 and J0076.
                    Dim J0071 As Decimal = dRitHddpSnzk.Item("tb1_J0071")
                    Dim J0072 As Decimal = dRitHddpSnzk.Item("tb1_J0072")
                    Dim J0075 As Decimal = dRitHddpSnzk.Item("tb1_J0075")
                    Dim J0076 As Decimal = dRitHddpSnzk.Item("tb1_J0076")
                    Dim J3508 As Decimal = Refer2("JISY08F12B", "J3508", _
                                    "NENDO = '" & dRitHddpSnzk.Item("tb1_NENDO") & "'" & " And " & _
                                    "TCD" & " = " & dRitHddpSnzk.Item("tb1_TCD") & " And " & _
                                    "HCD" & " = " & dRitHddpSnzk.Item("tb1_HCD"), _
                                    "")
                    ' J3508 and J3509 join J4508 and J4509 in the second group of totals, J0121
                    ' and J0122, rather than J0061 and J0062.
                    Dim J3509 As Decimal = Refer2("JISY08F12B", "J3509", _
                                    "NENDO = '" & dRitHddpSnzk.Item("tb1_NENDO") & "'" & " And " & _
                                    "TCD" & " = " & dRitHddpSnzk.Item("tb1_TCD") & " And " & _
                                    "HCD" & " = " & dRitHddpSnzk.Item("tb1_HCD"), _
                                    "")
                    ' The 9x section has the same shape as 7x: a derived base from J0091 - J0095
                    ' and J0092 carried through.
                    Dim J0091 As Decimal = dRitHddpSnzk.Item("tb1_J0091")
                    Dim J0092 As Decimal = dRitHddpSnzk.Item("tb1_J0092")
                    Dim J0095 As Decimal = dRitHddpSnzk.Item("tb1_J0095")
                    Dim J0096 As Decimal = dRitHddpSnzk.Item("tb1_J0096")
                    Dim J4508 As Decimal = Refer2("JISY08F12B", "J4508", _
                                    "NENDO = '" & dRitHddpSnzk.Item("tb1_NENDO") & "'" & " And " & _
                                    "TCD" & " = " & dRitHddpSnzk.Item("tb1_TCD") & " And " & _
                                    "HCD" & " = " & dRitHddpSnzk.Item("tb1_HCD"), _
                                    "")
                    ' These are the last JISY08F12B lookups needed for the totals. The remaining
                    ' lookups are made inline while the UPDATE text is built.
                    Dim J4509 As Decimal = Refer2("JISY08F12B", "J4509", _
                                    "NENDO = '" & dRitHddpSnzk.Item("tb1_NENDO") & "'" & " And " & _
                                    "TCD" & " = " & dRitHddpSnzk.Item("tb1_TCD") & " And " & _
                                    "HCD" & " = " & dRitHddpSnzk.Item("tb1_HCD"), _
                                    "")
                    ' The 11x section again follows the 7x shape, using J0111, J0112, J0115 and
                    ' J0116.
                    Dim J0111 As Decimal = dRitHddpSnzk.Item("tb1_J0111")
                    Dim J0112 As Decimal = dRitHddpSnzk.Item("tb1_J0112")
                    Dim J0115 As Decimal = dRitHddpSnzk.Item("tb1_J0115")
                    Dim J0116 As Decimal = dRitHddpSnzk.Item("tb1_J0116")
                    ' The 13x section is the only one whose second value uses the base rate J0001,
                    ' added to a rounded 70% share of the chosen base.
                    Dim J0131 As Decimal = dRitHddpSnzk.Item("tb1_J0131")
                    Dim J0132 As Decimal = dRitHddpSnzk.Item("tb1_J0132")
                    Dim J0134 As Decimal = dRitHddpSnzk.Item("tb1_J0134")
                    Dim J0135 As Decimal = dRitHddpSnzk.Item("tb1_J0135")
                    Dim J0136 As Decimal = dRitHddpSnzk.Item("tb1_J0136")
                    ' The 14x section pairs a derived base, J0141 - J0145, with J0142 + J0147.
                    ' This is the same layout as the first section.
                    Dim J0141 As Decimal = dRitHddpSnzk.Item("tb1_J0141")
                    Dim J0142 As Decimal = dRitHddpSnzk.Item("tb1_J0142")
                    Dim J0145 As Decimal = dRitHddpSnzk.Item("tb1_J0145")
                    Dim J0146 As Decimal = dRitHddpSnzk.Item("tb1_J0146")
                    Dim J0147 As Decimal = dRitHddpSnzk.Item("tb1_J0147")
                    ' In the 16x section, J0162 is an input only to the raw difference J0163. The
                    ' value written to J0169 is recomputed from J0163_f and the rate.
                    Dim J0161 As Decimal = dRitHddpSnzk.Item("tb1_J0161")
                    Dim J0162 As Decimal = dRitHddpSnzk.Item("tb1_J0162")
                    Dim J0165 As Decimal = dRitHddpSnzk.Item("tb1_J0165")
                    Dim J0166 As Decimal = dRitHddpSnzk.Item("tb1_J0166")
                    ' The 17x section uses J0171 - J0175 and J0172 + J0177, the same pattern as
                    ' 14x.
                    Dim J0171 As Decimal = dRitHddpSnzk.Item("tb1_J0171")
                    Dim J0172 As Decimal = dRitHddpSnzk.Item("tb1_J0172")
                    Dim J0175 As Decimal = dRitHddpSnzk.Item("tb1_J0175")
                    Dim J0176 As Decimal = dRitHddpSnzk.Item("tb1_J0176")
                    Dim J0177 As Decimal = dRitHddpSnzk.Item("tb1_J0177")

                    '読込項目（基礎率　ほか）
                    Dim J0001 As Decimal = Refer2("基礎率", "率", "年度 = '" & ﾈ & "' And " & "区分コード = 09", "")
                    ' VB does not reset a Dim without an initializer on each loop pass. Both
                    ' branches of every flag test below assign its _f variable, though, so no
                    ' value from a previous row can leak into this one.
                    Dim J0011_f As Decimal
                    Dim J0015_f As Decimal
                    ' When 入力フラグ01 is 0, both section values are derived from the row. Any other
                    ' value takes the figures already stored in J0018/J0019. Those same columns
                    ' are rewritten below with whichever value was chosen, so an override survives
                    ' repeated runs, and clearing the flag lets the derived value overwrite it.
                    If dRitHddpSnzk.Item("tb1_入力フラグ01") = 0 Then
                        ' With J0011 = 1000 and J0015 = 150, J0011_f is 850. That value goes to
                        ' J0018, into J0061_f, and through J0191_f into the ratio.
                        J0011_f = J0011 - J0015
                    Else
                        J0011_f = dRitHddpSnzk.Item("tb1_J0018") 'J0018 Sp①支給額 
                    End If
                    If dRitHddpSnzk.Item("tb1_入力フラグ01") = 0 Then
                        ' With J0012 = 300 and J0017 = 20, J0015_f is 320. It is stored in J0019
                        ' and added into J0062_f.
                        J0015_f = J0012 + J0017
                    Else
                        J0015_f = dRitHddpSnzk.Item("tb1_J0019") 'J0019 Sp①控除額 
                    End If
                    ' Flag 02 governs J0035_f and J0036_f together. If the two values were split
                    ' across different flags, the stored base and the share built on it could
                    ' drift apart.
                    Dim J0035_f As Decimal
                    Dim J0036_f As Decimal
                    If dRitHddpSnzk.Item("tb1_入力フラグ02") = 0 Then
                        ' With J0031 = 1005 and J0035 = 0, J0035_f is 1005, which is the input to
                        ' the 704 example in the rounding comment below.
                        J0035_f = J0031 - J0035

                    Else
                        ' J0038 is the column the UPDATE later fills with J0035_f. With the flag
                        ' set, the value stored by the last run, or typed in, is reused as is.
                        J0035_f = dRitHddpSnzk.Item("tb1_J0038")
                    End If
                    If dRitHddpSnzk.Item("tb1_入力フラグ02") = 0 Then
                        ' The 70% share is rounded before J0034 is subtracted and J0037 added. For
                        ' example, 1005 gives 703.5, kept as 704 (half away from zero), and the
                        ' result is 704 - J0034 + J0037. J0036_f must follow J0035_f because it is
                        ' built from the chosen base, including an override from J0038.
                        J0036_f = Round((J0035_f * 7) / 10, 0, MidpointRounding.AwayFromZero)
                        ' Continuing the example, J0034 = 100 turns 704 into 604.
                        J0036_f = J0036_f - J0034
                        ' J0037 = 10 then gives 614, which is written to J0039 and added into
                        ' J0062_f.
                        J0036_f = J0036_f + J0037
                    Else
                        ' Taking J0039 whole means J0034 and J0037 have no effect on this row
                        ' while flag 02 is set.
                        J0036_f = dRitHddpSnzk.Item("tb1_J0039")

                    End If
                    Dim J0055_f As Decimal
                    Dim J0056_f As Decimal
                    If dRitHddpSnzk.Item("tb1_入力フラグ03") = 0 Then
                        ' For example, J0051 = 999 and J0055 = 0 give 999. The 70% step below
                        ' turns that into 699.3, kept as 699.
                        J0055_f = J0051 - J0055
                    Else
                        J0055_f = dRitHddpSnzk.Item("tb1_J0058")
                    End If
                    ' Same pattern as flag 02, with J0058/J0059 as the stored override slots. As
                    ' there, the flag covers both values together.
                    If dRitHddpSnzk.Item("tb1_入力フラグ03") = 0 Then
                        ' The rounding mode matches the 3x section, so the same base yields the
                        ' same share in both sections.
                        J0056_f = Round((J0055_f * 7) / 10, 0, MidpointRounding.AwayFromZero)
                        J0056_f = J0056_f - J0054
                        J0056_f = J0056_f + J0057
                    Else
                        J0056_f = dRitHddpSnzk.Item("tb1_J0059")
                    End If
                    ' The three derived sections are combined with J1508/J2508 and J1509/J2509
                    ' from JISY08F12B. Those same lookups are written to J0028/J0029 and
                    ' J0048/J0049, so the stored parts add up to J0061/J0062.
                    Dim J0061_f As Decimal = J0011_f + J1508 + J0035_f + J2508 + J0055_f
                    ' For example, J0015_f 320, J1509 5, J0036_f 614, J2509 7 and J0056_f 400 sum
                    ' to 1346 for J0062_f.
                    Dim J0062_f As Decimal = J0015_f + J1509 + J0036_f + J2509 + J0056_f
                    Dim J0072_f As Decimal
                    Dim J0075_f As Decimal
                    ' Flag 04 takes J0075/J0072 from J0078/J0079. When the flag is clear, J0072
                    ' passes through unchanged rather than being derived. Flags 05 and 06 follow
                    ' the same pattern with J0098/J0099 and J0118/J0119.
                    If dRitHddpSnzk.Item("tb1_入力フラグ04") = 0 Then
                        ' With J0071 = 800 and J0075 = 50, J0075_f is 750. It is stored in J0078
                        ' and added into J0121_f.
                        J0075_f = J0071 - J0075
                    Else
                        J0075_f = dRitHddpSnzk.Item("tb1_J0078")
                    End If
                    If dRitHddpSnzk.Item("tb1_入力フラグ04") = 0 Then
                        ' When the flag is clear, J0079 therefore ends up as a copy of J0072.
                        J0072_f = J0072
                    Else
                        J0072_f = dRitHddpSnzk.Item("tb1_J0079")
                    End If
                    Dim J0092_f As Decimal
                    Dim J0095_f As Decimal
                    If dRitHddpSnzk.Item("tb1_入力フラグ05") = 0 Then
                        ' Same as the 7x section: the difference is written to J0098 and summed
                        ' into J0121_f.
                        J0095_f = J0091 - J0095
                    Else
                        J0095_f = dRitHddpSnzk.Item("tb1_J0098")
                    End If
                    If dRitHddpSnzk.Item("tb1_入力フラグ05") = 0 Then
                        ' As in 7x, with the flag clear J0092 is copied unchanged into J0099 and
                        ' J0122_f.
                        J0092_f = J0092
                    Else
                        J0092_f = dRitHddpSnzk.Item("tb1_J0099")
                    End If
                    Dim J0112_f As Decimal
                    Dim J0115_f As Decimal
                    If dRitHddpSnzk.Item("tb1_入力フラグ06") = 0 Then
                        ' The last of the three derived bases that make up J0121_f.
                        J0115_f = J0111 - J0115
                    Else
                        J0115_f = dRitHddpSnzk.Item("tb1_J0118")
                    End If
                    If dRitHddpSnzk.Item("tb1_入力フラグ06") = 0 Then
                        ' J0112 is passed through to J0119 and J0122_f when flag 06 is clear.
                        J0112_f = J0112
                    Else
                        J0112_f = dRitHddpSnzk.Item("tb1_J0119")
                    End If
                    ' Same shape as J0061/J0062, adding J3508/J4508 and J3509/J4509. These are
                    ' also stored in J0088/J0089 and J0108/J0109.
                    Dim J0121_f As Decimal = J0075_f + J3508 + J0095_f + J4508 + J0115_f
                    ' For example, J0072_f 200, J3509 3, J0092_f 150, J4509 4 and J0112_f 100 give
                    ' 457.
                    Dim J0122_f As Decimal = J0072_f + J3509 + J0092_f + J4509 + J0112_f
                    Dim J0133_f As Decimal
                    ' An override from J0138 replaces only the base. J0139 is taken whole from the
                    ' row under the same flag, so the stored pair is used together.
                    If dRitHddpSnzk.Item("tb1_入力フラグ07") = 0 Then
                        ' With J0131 = 1000 and J0135 = 0, J0133_f is 1000, the figure used in the
                        ' rate example below.
                        J0133_f = J0131 - J0135
                    Else
                        J0133_f = dRitHddpSnzk.Item("tb1_J0138")
                    End If
                    ' J0134_f and J0137_f are computed even when 入力フラグ07 is set, but they reach
                    ' the table only through J0139_f in the flag-0 branch. With J0133_f of 1000
                    ' and a base rate of 0.1, they are 700 and 100, so J0139_f = 700 - J0134 +
                    ' 100.
                    Dim J0134_f As Decimal = Round((J0133_f * 7) / 10, 0, MidpointRounding.AwayFromZero)
                    ' J0001 comes from 基礎率 for the year of ﾈ with 区分コード 09, and ﾈ is turned into
                    ' text by VB's Date-to-String conversion for that condition. The product is
                    ' rounded half away from zero, so 1005 × 0.15 = 150.75 becomes 151.
                    Dim J0137_f As Decimal = Round(J0133_f * J0001, 0, MidpointRounding.AwayFromZero)
                    Dim J0139_f As Decimal
                    If dRitHddpSnzk.Item("tb1_入力フラグ07") = 0 Then
                        ' The raw J0134 is subtracted from the rounded share. For example, 700 -
                        ' 50 gives 650.
                        J0139_f = J0134_f - J0134
                        ' Adding the rate share of 100 gives 750, which is written to J0139 and
                        ' added into J0152_f.
                        J0139_f = J0139_f + J0137_f
                    Else
                        ' With the flag set, J0139 is kept exactly as stored, so the current rate
                        ' has no effect on this row.
                        J0139_f = dRitHddpSnzk.Item("tb1_J0139")
                    End If
                    Dim J0142_f As Decimal
                    Dim J0143_f As Decimal
                    If dRitHddpSnzk.Item("tb1_入力フラグ08") = 0 Then
                        ' With J0141 = 600 and J0145 = 20, J0143_f is 580. It is stored in J0148
                        ' and added into J0151_f.
                        J0143_f = J0141 - J0145
                    Else
                        J0143_f = dRitHddpSnzk.Item("tb1_J0148")
                    End If
                    If dRitHddpSnzk.Item("tb1_入力フラグ08") = 0 Then
                        ' With J0142 = 400 and J0147 = 30, J0142_f is 430. It is written to J0149.
                        J0142_f = J0142 + J0147
                    Else
                        J0142_f = dRitHddpSnzk.Item("tb1_J0149")
                    End If
                    ' Both section totals are built from the values chosen after the flag checks,
                    ' so an override in 13x or 14x flows into J0151/J0152 and then into
                    ' J0191/J0192.
                    Dim J0151_f As Decimal = J0133_f + J0143_f
                    ' Using the examples above, 750 + 430 gives 1180 for J0152_f.
                    Dim J0152_f As Decimal = J0139_f + J0142_f
                    Dim J0162_f As Decimal
                    Dim J0163_f As Decimal
                    If dRitHddpSnzk.Item("tb1_入力フラグ09") = 0 Then
                        ' The derived base is written to J0168, summed into J0181_f and used by
                        ' the combined-rate product below.
                        J0163_f = J0161 - J0165
                    Else
                        J0163_f = dRitHddpSnzk.Item("tb1_J0168")
                    End If
                    If dRitHddpSnzk.Item("tb1_入力フラグ09") = 0 Then
                        ' 0.7 is a Double literal, so this product is computed in Double and
                        ' converted to Decimal on assignment. The combined rate is also rounded
                        ' only once. The 13x section rounds the 70% share and the base-rate share
                        ' separately, so the two can differ by one. With 1005 and a rate of 0.15,
                        ' the 13x way gives 704 + 151 = 855 (before J0134 is taken off), while
                        ' this line gives Round(854.25) = 854.
                        J0162_f = J0163_f * (0.7 + J0001)
                        ' The rounding happens after the conversion to Decimal, with the same
                        ' half-away-from-zero mode as the other amounts. For example, 854.5 would
                        ' become 855.
                        J0162_f = Round(J0162_f, 0, MidpointRounding.AwayFromZero)
                    Else
                        ' With the flag set, the stored J0169 replaces the combined-rate result
                        ' entirely.
                        J0162_f = dRitHddpSnzk.Item("tb1_J0169")
                    End If
                    Dim J0171_f As Decimal
                    Dim J0172_f As Decimal
                    If dRitHddpSnzk.Item("tb1_入力フラグ10") = 0 Then
                        ' With J0171 = 300 and J0175 = 0, J0171_f is 300. It is stored in J0178
                        ' and added into J0181_f.
                        J0171_f = J0171 - J0175
                    Else
                        J0171_f = dRitHddpSnzk.Item("tb1_J0178")
                    End If
                    If dRitHddpSnzk.Item("tb1_入力フラグ10") = 0 Then
                        ' J0172 + J0177 is written to J0179 and added into J0182_f.
                        J0172_f = J0172 + J0177
                    Else
                        J0172_f = dRitHddpSnzk.Item("tb1_J0179")
                    End If
                    ' J0162_f is the rounded combined-rate amount, and J0172_f is the flag-10
                    ' choice.
                    Dim J0181_f As Decimal = J0163_f + J0171_f
                    ' For example, J0162_f 854 and J0172_f 100 give 954 for J0182_f.
                    Dim J0182_f As Decimal = J0162_f + J0172_f

                    ' These grand totals depend on every override choice above, so they must stay
                    ' after all section computations.
                    Dim J0191_f As Decimal = J0061_f + J0121_f + J0151_f + J0181_f
                    ' For example, J0062_f 1346, J0122_f 457, J0152_f 1180 and J0182_f 954 sum to
                    ' 3937. That figure is the numerator of the J0193 ratio.
                    Dim J0192_f As Decimal = J0062_f + J0122_f + J0152_f + J0182_f
                    ' The variable that held the SELECT is reused here. The reader was opened from
                    ' that earlier text, so overwriting it does not affect the rows still to be
                    ' read.
                    strSql = "UPDATE JISY083 SET "
                    ' Writing the looked-up rate back keeps J0001 equal to the rate this run used
                    ' in J0137_f and J0162_f.
                    strSql += " J0001 =  " & J0001 '基礎率
                    ' This and the other difference columns (J0033, J0053, J0073, J0093, J0113,
                    ' J0133, J0143, J0163, J0173) use the raw row values, not the override
                    ' results, so setting a flag does not change them.
                    strSql += ",J0013 =  " & (J0011 - J0012 - J0015 - J0016)
                    ' J0018 and J0019 receive the chosen values, whether derived or overridden.
                    ' This is what lets a flagged row keep its figures on the next run.
                    strSql += ",J0018 =  " & J0011_f
                    strSql += ",J0019 =  " & J0015_f
                    ' J0021–J0027 are copied straight from JISY08F12B for the same NENDO/TCD/HCD,
                    ' and J0024 takes J1311 rather than a J150x column. J0041–J0047, J0081–J0086
                    ' and J0101–J0106 follow the same pattern: J0044 comes from J2311, and
                    ' J0084/J0104 are not written.
                    strSql += ",J0021 =  " & Refer2("JISY08F12B", "J1501", _
                                                    "NENDO = '" & dRitHddpSnzk.Item("tb1_NENDO") & "'" & " And " & _
                                                    "TCD" & " = " & dRitHddpSnzk.Item("tb1_TCD") & " And " & _
                                                    "HCD" & " = " & dRitHddpSnzk.Item("tb1_HCD"), _
                                                    "")
                    strSql += ",J0022 =  " & Refer2("JISY08F12B", "J1502", _
                                                    "NENDO = '" & dRitHddpSnzk.Item("tb1_NENDO") & "'" & " And " & _
                                                    "TCD" & " = " & dRitHddpSnzk.Item("tb1_TCD") & " And " & _
                                                    "HCD" & " = " & dRitHddpSnzk.Item("tb1_HCD"), _
                                                    "")
                    strSql += ",J0023 =  " & Refer2("JISY08F12B", "J1503", _
                                                    "NENDO = '" & dRitHddpSnzk.Item("tb1_NENDO") & "'" & " And " & _
                                                    "TCD" & " = " & dRitHddpSnzk.Item("tb1_TCD") & " And " & _
                                                    "HCD" & " = " & dRitHddpSnzk.Item("tb1_HCD"), _
                                                    "")
                    strSql += ",J0024 =  " & Refer2("JISY08F12B", "J1311", _
                                                    "NENDO = '" & dRitHddpSnzk.Item("tb1_NENDO") & "'" & " And " & _
                                                    "TCD" & " = " & dRitHddpSnzk.Item("tb1_TCD") & " And " & _
                                                    "HCD" & " = " & dRitHddpSnzk.Item("tb1_HCD"), _
                                                    "")
                    strSql += ",J0025 =  " & Refer2("JISY08F12B", "J1504", _
                                                    "NENDO = '" & dRitHddpSnzk.Item("tb1_NENDO") & "'" & " And " & _
                                                    "TCD" & " = " & dRitHddpSnzk.Item("tb1_TCD") & " And " & _
                                                    "HCD" & " = " & dRitHddpSnzk.Item("tb1_HCD"), _
                                                    "")
                    strSql += ",J0026 =  " & Refer2("JISY08F12B", "J1505", _
                                                    "NENDO = '" & dRitHddpSnzk.Item("tb1_NENDO") & "'" & " And " & _
                                                    "TCD" & " = " & dRitHddpSnzk.Item("tb1_TCD") & " And " & _
                                                    "HCD" & " = " & dRitHddpSnzk.Item("tb1_HCD"), _
                                                    "")
                    strSql += ",J0027 =  " & Refer2("JISY08F12B", "J1506", _
                                                    "NENDO = '" & dRitHddpSnzk.Item("tb1_NENDO") & "'" & " And " & _
                                                    "TCD" & " = " & dRitHddpSnzk.Item("tb1_TCD") & " And " & _
                                                    "HCD" & " = " & dRitHddpSnzk.Item("tb1_HCD"), _
                                                    "")
                    strSql += ",J0028 =  " & J1508
                    strSql += ",J0029 =  " & J1509
                    ' For example, J0031 1005, J0032 50, J0035 0 and J0036 600 give 355. Like the
                    ' other difference columns, it is not used in any total.
                    strSql += ",J0033 =  " & (J0031 - J0032 - J0035 - J0036)
                    strSql += ",J0038 =  " & J0035_f
                    ' J0039 gets the value built from J0034 and J0037, or the stored value when
                    ' flag 02 is set.
                    strSql += ",J0039 =  " & J0036_f
                    strSql += ",J0041 =  " & Refer2("JISY08F12B", "J2501", _
                                                    "NENDO = '" & dRitHddpSnzk.Item("tb1_NENDO") & "'" & " And " & _
                                                    "TCD" & " = " & dRitHddpSnzk.Item("tb1_TCD") & " And " & _
                                                    "HCD" & " = " & dRitHddpSnzk.Item("tb1_HCD"), _
                                                    "")
                    strSql += ",J0042 =  " & Refer2("JISY08F12B", "J2502", _
                                                    "NENDO = '" & dRitHddpSnzk.Item("tb1_NENDO") & "'" & " And " & _
                                                    "TCD" & " = " & dRitHddpSnzk.Item("tb1_TCD") & " And " & _
                                                    "HCD" & " = " & dRitHddpSnzk.Item("tb1_HCD"), _
                                                    "")
                    strSql += ",J0043 =  " & Refer2("JISY08F12B", "J2503", _
                                                    "NENDO = '" & dRitHddpSnzk.Item("tb1_NENDO") & "'" & " And " & _
                                                    "TCD" & " = " & dRitHddpSnzk.Item("tb1_TCD") & " And " & _
                                                    "HCD" & " = " & dRitHddpSnzk.Item("tb1_HCD"), _
                                                    "")
                    strSql += ",J0044 =  " & Refer2("JISY08F12B", "J2311", _
                                                    "NENDO = '" & dRitHddpSnzk.Item("tb1_NENDO") & "'" & " And " & _
                                                    "TCD" & " = " & dRitHddpSnzk.Item("tb1_TCD") & " And " & _
                                                    "HCD" & " = " & dRitHddpSnzk.Item("tb1_HCD"), _
                                                    "")
                    strSql += ",J0045 =  " & Refer2("JISY08F12B", "J2504", _
                                                    "NENDO = '" & dRitHddpSnzk.Item("tb1_NENDO") & "'" & " And " & _
                                                    "TCD" & " = " & dRitHddpSnzk.Item("tb1_TCD") & " And " & _
                                                    "HCD" & " = " & dRitHddpSnzk.Item("tb1_HCD"), _
                                                    "")
                    strSql += ",J0046 =  " & Refer2("JISY08F12B", "J2505", _
                                                    "NENDO = '" & dRitHddpSnzk.Item("tb1_NENDO") & "'" & " And " & _
                                                    "TCD" & " = " & dRitHddpSnzk.Item("tb1_TCD") & " And " & _
                                                    "HCD" & " = " & dRitHddpSnzk.Item("tb1_HCD"), _
                                                    "")
                    strSql += ",J0047 =  " & Refer2("JISY08F12B", "J2506", _
                                                    "NENDO = '" & dRitHddpSnzk.Item("tb1_NENDO") & "'" & " And " & _
                                                    "TCD" & " = " & dRitHddpSnzk.Item("tb1_TCD") & " And " & _
                                                    "HCD" & " = " & dRitHddpSnzk.Item("tb1_HCD"), _
                                                    "")
                    strSql += ",J0048 =  " & J2508
                    strSql += ",J0049 =  " & J2509
                    ' The 5x difference takes the same four-term form as J0033, from the row's raw
                    ' columns.
                    strSql += ",J0053 =  " & (J0051 - J0052 - J0055 - J0056)
                    strSql += ",J0058 =  " & J0055_f
                    strSql += ",J0059 =  " & J0056_f
                    ' These two totals use the J1508/J2508 and J1509/J2509 values fetched before
                    ' the UPDATE, the same values written to J0028/J0029 and J0048/J0049.
                    strSql += ",J0061 =  " & J0061_f
                    strSql += ",J0062 =  " & J0062_f
                    strSql += ",J0073 =  " & (J0071 - J0072 - J0075 - J0076)
                    strSql += ",J0078 =  " & J0075_f
                    ' With flag 04 clear, this writes J0072 back unchanged. With it set, the
                    ' stored J0079 is rewritten with its own value.
                    strSql += ",J0079 =  " & J0072_f
                    strSql += ",J0081 =  " & Refer2("JISY08F12B", "J3501", _
                                                    "NENDO = '" & dRitHddpSnzk.Item("tb1_NENDO") & "'" & " And " & _
                                                    "TCD" & " = " & dRitHddpSnzk.Item("tb1_TCD") & " And " & _
                                                    "HCD" & " = " & dRitHddpSnzk.Item("tb1_HCD"), _
                                                    "")
                    strSql += ",J0082 =  " & Refer2("JISY08F12B", "J3502", _
                                                    "NENDO = '" & dRitHddpSnzk.Item("tb1_NENDO") & "'" & " And " & _
                                                    "TCD" & " = " & dRitHddpSnzk.Item("tb1_TCD") & " And " & _
                                                    "HCD" & " = " & dRitHddpSnzk.Item("tb1_HCD"), _
                                                    "")
                    strSql += ",J0083 =  " & Refer2("JISY08F12B", "J3503", _
                                                    "NENDO = '" & dRitHddpSnzk.Item("tb1_NENDO") & "'" & " And " & _
                                                    "TCD" & " = " & dRitHddpSnzk.Item("tb1_TCD") & " And " & _
                                                    "HCD" & " = " & dRitHddpSnzk.Item("tb1_HCD"), _
                                                    "")
                    strSql += ",J0085 =  " & Refer2("JISY08F12B", "J3504", _
                                                    "NENDO = '" & dRitHddpSnzk.Item("tb1_NENDO") & "'" & " And " & _
                                                    "TCD" & " = " & dRitHddpSnzk.Item("tb1_TCD") & " And " & _
                                                    "HCD" & " = " & dRitHddpSnzk.Item("tb1_HCD"), _
                                                    "")
                    strSql += ",J0086 =  " & Refer2("JISY08F12B", "J3505", _
                                                    "NENDO = '" & dRitHddpSnzk.Item("tb1_NENDO") & "'" & " And " & _
                                                    "TCD" & " = " & dRitHddpSnzk.Item("tb1_TCD") & " And " & _
                                                    "HCD" & " = " & dRitHddpSnzk.Item("tb1_HCD"), _
                                                    "")
                    strSql += ",J0088 =  " & J3508
                    strSql += ",J0089 =  " & J3509
                    strSql += ",J0093 =  " & (J0091 - J0092 - J0095 - J0096)
                    strSql += ",J0098 =  " & J0095_f
                    ' With flag 05 clear, J0099 mirrors J0092. With it set, the stored value is
                    ' written back unchanged.
                    strSql += ",J0099 =  " & J0092_f
                    strSql += ",J0101 =  " & Refer2("JISY08F12B", "J4501", _
                                                    "NENDO = '" & dRitHddpSnzk.Item("tb1_NENDO") & "'" & " And " & _
                                                    "TCD" & " = " & dRitHddpSnzk.Item("tb1_TCD") & " And " & _
                                                    "HCD" & " = " & dRitHddpSnzk.Item("tb1_HCD"), _
                                                    "")
                    strSql += ",J0102 =  " & Refer2("JISY08F12B", "J4502", _
                                                    "NENDO = '" & dRitHddpSnzk.Item("tb1_NENDO") & "'" & " And " & _
                                                    "TCD" & " = " & dRitHddpSnzk.Item("tb1_TCD") & " And " & _
                                                    "HCD" & " = " & dRitHddpSnzk.Item("tb1_HCD"), _
                                                    "")
                    strSql += ",J0103 =  " & Refer2("JISY08F12B", "J4503", _
                                                    "NENDO = '" & dRitHddpSnzk.Item("tb1_NENDO") & "'" & " And " & _
                                                    "TCD" & " = " & dRitHddpSnzk.Item("tb1_TCD") & " And " & _
                                                    "HCD" & " = " & dRitHddpSnzk.Item("tb1_HCD"), _
                                                    "")
                    strSql += ",J0105 =  " & Refer2("JISY08F12B", "J4504", _
                                                    "NENDO = '" & dRitHddpSnzk.Item("tb1_NENDO") & "'" & " And " & _
                                                    "TCD" & " = " & dRitHddpSnzk.Item("tb1_TCD") & " And " & _
                                                    "HCD" & " = " & dRitHddpSnzk.Item("tb1_HCD"), _
                                                    "")
                    strSql += ",J0106 =  " & Refer2("JISY08F12B", "J4505", _
                                                    "NENDO = '" & dRitHddpSnzk.Item("tb1_NENDO") & "'" & " And " & _
                                                    "TCD" & " = " & dRitHddpSnzk.Item("tb1_TCD") & " And " & _
                                                    "HCD" & " = " & dRitHddpSnzk.Item("tb1_HCD"), _
                                                    "")
                    strSql += ",J0108 =  " & J4508
                    strSql += ",J0109 =  " & J4509
                    strSql += ",J0113 =  " & (J0111 - J0112 - J0115 - J0116)
                    strSql += ",J0118 =  " & J0115_f
                    ' With flag 06 clear, J0119 mirrors J0112. With it set, the stored value is
                    ' written back unchanged.
                    strSql += ",J0119 =  " & J0112_f
                    strSql += ",J0121 =  " & J0121_f
                    strSql += ",J0122 =  " & J0122_f
                    ' The raw 13x difference is written here, while the derived base goes to
                    ' J0138, not to J0133.
                    strSql += ",J0133 =  " & (J0131 - J0132 - J0135 - J0136)
                    strSql += ",J0138 =  " & J0133_f
                    ' J0139 carries either the rate-based figure from this run or, when flag 07 is
                    ' set, its own stored value.
                    strSql += ",J0139 =  " & J0139_f
                    strSql += ",J0143 =  " & (J0141 - J0142 - J0145 - J0146)
                    strSql += ",J0148 =  " & J0143_f
                    strSql += ",J0149 =  " & J0142_f
                    ' J0151 and J0152 feed the grand totals J0191 and J0192 written below.
                    strSql += ",J0151 =  " & J0151_f
                    strSql += ",J0152 =  " & J0152_f
                    ' J0162 is read from the row for this difference, while J0169 below receives
                    ' the recomputed combined-rate amount.
                    strSql += ",J0163 =  " & (J0161 - J0162 - J0165 - J0166)
                    strSql += ",J0168 =  " & J0163_f
                    strSql += ",J0169 =  " & J0162_f
                    strSql += ",J0173 =  " & (J0171 - J0172 - J0175 - J0176)
                    strSql += ",J0178 =  " & J0171_f
                    strSql += ",J0179 =  " & J0172_f
                    ' J0181 and J0182 are the last section totals added into J0191 and J0192.
                    strSql += ",J0181 =  " & J0181_f
                    strSql += ",J0182 =  " & J0182_f
                    ' + binds tighter than &, so the four totals are summed before being appended.
                    ' This repeats the expressions of J0191_f and J0192_f, and they must stay
                    ' identical because J0193 is computed from the _f variables, not from these
                    ' written values.
                    strSql += ",J0191 =  " & J0061_f + J0121_f + J0151_f + J0181_f
                    strSql += ",J0192 =  " & J0062_f + J0122_f + J0152_f + J0182_f
                    ' A zero J0191 total writes 0 instead of dividing. Otherwise the ratio keeps 8
                    ' places with banker's rounding: 2/3 is stored as 0.66666667 and 0.123456785
                    ' as 0.12345678. The amounts above use half-away-from-zero instead.
                    strSql += ",J0193 =  " & If(J0191_f = 0, 0, Round(J0192_f / J0191_f, 8, MidpointRounding.ToEven))
                    ' The PKSEQ value of the current reader row limits each UPDATE to exactly that
                    ' row. The semicolon ends the single statement.
                    strSql += " where PKSEQ = " & dRitHddpSnzk.Item("tb1_PKSEQ") & ";"

                    ' One UPDATE is issued per row, keyed by PKSEQ. This method issues no
                    ' rollback, so rows updated before a failure keep their new values.
                    _database.ExecuteSql(strSql)
                End While
            End If
            ' Reached only after every selected row has been read and updated without an
            ' exception.
            bRet = True
        Catch ex As Exception
            ' The method name is prefixed to the message and the original is kept as
            ' InnerException. Because every failure rethrows, the function either returns True or
            ' throws.
            Throw New Exception("J07016更 " & ex.Message, ex)
        Finally
            ' The reader is disposed on both the success and the failure paths.
            If dRitHddpSnzk IsNot Nothing Then
                ' The reader is disposed here whether the loop finished or broke off partway
                ' through the rows.
                dRitHddpSnzk.Dispose()
            End If
        End Try
        ' Because the Catch always rethrows, this line only ever returns the True set after the
        ' loop.
        Return bRet
    End Function
End Class
