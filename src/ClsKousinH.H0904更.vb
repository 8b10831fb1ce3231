' Recomputes the derived count columns of HENY10114 for the current fiscal year and prefecture and
' writes them back row by row. One SELECT picks the rows, and the reader stays open while each row
' gets its own UPDATE through _database.ExecuteSql, keyed by PKSEQ. For each row, the values come
' from the row itself, from HENY101F42 lookups for the same NENDO/TCD/HCD, and from one rate in
' 基礎率. Per-group pairs are computed unless that group's 入力フラグ is nonzero, in which case the stored
' values are kept; they are then summed into subtotals, grand totals and a ratio. The class state
' FiscalYear, PrefectureNumber, InsurerNumber, _database and _commonHelper must be set before the
' call.
Imports System.Data.Odbc

Partial Public Class ClsKousinH


    ''' <summary>
    ''' gikbn1 chooses the row scope: 0 means the single insurer InsurerNumber, and 1 means every
    ''' insurer marked SEL = 1 in 保険者マスタ. The function returns True once the loop finishes,
    ''' including when no row matches. Any failure is rethrown, so the function never returns False.
    ''' </summary>
    Public Function H0904更(ByVal gikbn1 As Integer) As Boolean
        ' The reader starts as Nothing so that the Finally block can tell whether ExecuteSql2 ever
        ' returned one before disposing it.
        Dim odr As OdbcDataReader = Nothing

        ' Each selected column gets a tb1_ alias, and the loop reads values only by these aliases,
        ' so renaming an alias means changing the matching odr("tb1_…") reads.
        Dim strSQL As String = "select "
        strSQL += " tb1.PKSEQ as tb1_PKSEQ"
        strSQL += ",tb1.NENDO as tb1_NENDO"
        strSQL += ",tb1.TUKI as tb1_TUKI"
        strSQL += ",tb1.TCD as tb1_TCD"
        strSQL += ",tb1.HCD as tb1_HCD"
        strSQL += ",tb1.DIV as tb1_DIV"
        strSQL += ",tb1.CHKKEY as tb1_CHKKEY"
        strSQL += ",tb1.H0001 as tb1_H0001"
        strSQL += ",tb1.H0011 as tb1_H0011"
        strSQL += ",tb1.H0012 as tb1_H0012"
        strSQL += ",tb1.H0013 as tb1_H0013"
        strSQL += ",tb1.H0014 as tb1_H0014"
        strSQL += ",tb1.H0015 as tb1_H0015"
        strSQL += ",tb1.H0016 as tb1_H0016"
        strSQL += ",tb1.H0017 as tb1_H0017"
        strSQL += ",tb1.H0018 as tb1_H0018"
        strSQL += ",tb1.H0021 as tb1_H0021"
        strSQL += ",tb1.H0022 as tb1_H0022"
        strSQL += ",tb1.H0023 as tb1_H0023"
        strSQL += ",tb1.H0024 as tb1_H0024"
        strSQL += ",tb1.H0025 as tb1_H0025"
        strSQL += ",tb1.H0026 as tb1_H0026"
        strSQL += ",tb1.H0027 as tb1_H0027"
        strSQL += ",tb1.H0028 as tb1_H0028"
        strSQL += ",tb1.H0031 as tb1_H0031"
        strSQL += ",tb1.H0032 as tb1_H0032"
        strSQL += ",tb1.H0033 as tb1_H0033"
        strSQL += ",tb1.H0034 as tb1_H0034"
        strSQL += ",tb1.H0035 as tb1_H0035"
        strSQL += ",tb1.H0036 as tb1_H0036"
        strSQL += ",tb1.H0037 as tb1_H0037"
        strSQL += ",tb1.H0038 as tb1_H0038"
        strSQL += ",tb1.H0041 as tb1_H0041"
        strSQL += ",tb1.H0042 as tb1_H0042"
        strSQL += ",tb1.H0043 as tb1_H0043"
        strSQL += ",tb1.H0044 as tb1_H0044"
        strSQL += ",tb1.H0045 as tb1_H0045"
        strSQL += ",tb1.H0046 as tb1_H0046"
        strSQL += ",tb1.H0047 as tb1_H0047"
        strSQL += ",tb1.H0048 as tb1_H0048"
        strSQL += ",tb1.H0051 as tb1_H0051"
        strSQL += ",tb1.H0052 as tb1_H0052"
        strSQL += ",tb1.H0053 as tb1_H0053"
        strSQL += ",tb1.H0054 as tb1_H0054"
        strSQL += ",tb1.H0055 as tb1_H0055"
        strSQL += ",tb1.H0056 as tb1_H0056"
        strSQL += ",tb1.H0057 as tb1_H0057"
        strSQL += ",tb1.H0058 as tb1_H0058"
        strSQL += ",tb1.H0061 as tb1_H0061"
        strSQL += ",tb1.H0062 as tb1_H0062"
        strSQL += ",tb1.H0071 as tb1_H0071"
        strSQL += ",tb1.H0072 as tb1_H0072"
        strSQL += ",tb1.H0073 as tb1_H0073"
        strSQL += ",tb1.H0074 as tb1_H0074"
        strSQL += ",tb1.H0075 as tb1_H0075"
        strSQL += ",tb1.H0077 as tb1_H0077"
        strSQL += ",tb1.H0078 as tb1_H0078"
        strSQL += ",tb1.H0081 as tb1_H0081"
        strSQL += ",tb1.H0082 as tb1_H0082"
        strSQL += ",tb1.H0083 as tb1_H0083"
        strSQL += ",tb1.H0084 as tb1_H0084"
        strSQL += ",tb1.H0085 as tb1_H0085"
        strSQL += ",tb1.H0087 as tb1_H0087"
        strSQL += ",tb1.H0088 as tb1_H0088"
        strSQL += ",tb1.H0091 as tb1_H0091"
        strSQL += ",tb1.H0092 as tb1_H0092"
        strSQL += ",tb1.H0093 as tb1_H0093"
        strSQL += ",tb1.H0094 as tb1_H0094"
        strSQL += ",tb1.H0095 as tb1_H0095"
        strSQL += ",tb1.H0097 as tb1_H0097"
        strSQL += ",tb1.H0098 as tb1_H0098"
        strSQL += ",tb1.H0101 as tb1_H0101"
        strSQL += ",tb1.H0102 as tb1_H0102"
        strSQL += ",tb1.H0103 as tb1_H0103"
        strSQL += ",tb1.H0104 as tb1_H0104"
        strSQL += ",tb1.H0105 as tb1_H0105"
        strSQL += ",tb1.H0107 as tb1_H0107"
        strSQL += ",tb1.H0108 as tb1_H0108"
        strSQL += ",tb1.H0111 as tb1_H0111"
        strSQL += ",tb1.H0112 as tb1_H0112"
        strSQL += ",tb1.H0113 as tb1_H0113"
        strSQL += ",tb1.H0114 as tb1_H0114"
        strSQL += ",tb1.H0115 as tb1_H0115"
        strSQL += ",tb1.H0117 as tb1_H0117"
        strSQL += ",tb1.H0118 as tb1_H0118"
        strSQL += ",tb1.H0121 as tb1_H0121"
        strSQL += ",tb1.H0122 as tb1_H0122"
        strSQL += ",tb1.H0131 as tb1_H0131"
        strSQL += ",tb1.H0132 as tb1_H0132"
        strSQL += ",tb1.H0133 as tb1_H0133"
        strSQL += ",tb1.H0134 as tb1_H0134"
        strSQL += ",tb1.H0135 as tb1_H0135"
        strSQL += ",tb1.H0136 as tb1_H0136"
        strSQL += ",tb1.H0137 as tb1_H0137"
        strSQL += ",tb1.H0138 as tb1_H0138"
        strSQL += ",tb1.H0141 as tb1_H0141"
        strSQL += ",tb1.H0142 as tb1_H0142"
        strSQL += ",tb1.H0143 as tb1_H0143"
        strSQL += ",tb1.H0144 as tb1_H0144"
        strSQL += ",tb1.H0145 as tb1_H0145"
        strSQL += ",tb1.H0146 as tb1_H0146"
        strSQL += ",tb1.H0147 as tb1_H0147"
        strSQL += ",tb1.H0148 as tb1_H0148"
        strSQL += ",tb1.H0151 as tb1_H0151"
        strSQL += ",tb1.H0152 as tb1_H0152"
        strSQL += ",tb1.H0161 as tb1_H0161"
        strSQL += ",tb1.H0162 as tb1_H0162"
        strSQL += ",tb1.H0163 as tb1_H0163"
        strSQL += ",tb1.H0164 as tb1_H0164"
        strSQL += ",tb1.H0165 as tb1_H0165"
        strSQL += ",tb1.H0166 as tb1_H0166"
        strSQL += ",tb1.H0167 as tb1_H0167"
        strSQL += ",tb1.H0168 as tb1_H0168"
        strSQL += ",tb1.H0171 as tb1_H0171"
        strSQL += ",tb1.H0172 as tb1_H0172"
        strSQL += ",tb1.H0173 as tb1_H0173"
        strSQL += ",tb1.H0174 as tb1_H0174"
        strSQL += ",tb1.H0175 as tb1_H0175"
        strSQL += ",tb1.H0176 as tb1_H0176"
        strSQL += ",tb1.H0177 as tb1_H0177"
        strSQL += ",tb1.H0178 as tb1_H0178"
        strSQL += ",tb1.H0181 as tb1_H0181"
        strSQL += ",tb1.H0182 as tb1_H0182"
        strSQL += ",tb1.H0191 as tb1_H0191"
        strSQL += ",tb1.H0192 as tb1_H0192"
        strSQL += ",tb1.H0193 as tb1_H0193"
        strSQL += ",tb1.入力フラグ01 as tb1_入力フラグ01"
        strSQL += ",tb1.入力フラグ02 as tb1_入力フラグ02"
        strSQL += ",tb1.入力フラグ03 as tb1_入力フラグ03"
        strSQL += ",tb1.入力フラグ04 as tb1_入力フラグ04"
        strSQL += ",tb1.入力フラグ05 as tb1_入力フラグ05"
        strSQL += ",tb1.入力フラグ06 as tb1_入力フラグ06"
        strSQL += ",tb1.入力フラグ07 as tb1_入力フラグ07"
        strSQL += ",tb1.入力フラグ08 as tb1_入力フラグ08"
        strSQL += ",tb1.入力フラグ09 as tb1_入力フラグ09"
        strSQL += ",tb1.入力フラグ10 as tb1_入力フラグ10"
        strSQL += " from HENY10114 as tb1"
        ' gikbn1 is embedded as a literal so the OR picks one branch. With 0, "0 = 0" holds and
        ' only HCD = InsurerNumber rows match. With 1, only rows whose 保険者マスタ SEL is 1 match. Any
        ' other value matches nothing. FiscalYear is quoted as text, while TCD and HCD are
        ' compared as numbers. The HCD range 300–887 applies to both branches.
        strSQL += "  where tb1.NENDO =  '" & FiscalYear & "'  and  tb1.TCD =  " & PrefectureNumber.ToString() & "  and  ((tb1.HCD =  " & InsurerNumber.ToString() & "  and   " & gikbn1.ToString() & " = 0) or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString() & "= 1))  and  tb1.HCD between 300 and 887 "

        Try
            ' The reader stays open for the whole loop while the UPDATE statements run through
            ' _database.ExecuteSql.
            odr = _database.ExecuteSql2(strSQL)
            ' With no matching rows, nothing is updated and the method still returns True.
            If odr.HasRows = True Then
                Do Until odr.Read = False
                    ' Each CType to Decimal throws on a NULL column value. That ends the whole run
                    ' through the Catch, and rows already updated earlier in the loop keep their
                    ' new values.
                    Dim H0011 As Decimal = CType(odr("tb1_H0011"), Decimal) '被保険者数(分類1)前期迄の累計(被保険者数)(現指標45)
                    Dim H0012 As Decimal = CType(odr("tb1_H0012"), Decimal) '被保険者数(分類1)前期迄の累計(被扶養者数)(現指標46)
                    Dim H0014 As Decimal = CType(odr("tb1_H0014"), Decimal) '被保険者数(分類1)前期迄の累計(被保険者数75歳到達後)(新指標291)
                    Dim H0015 As Decimal = CType(odr("tb1_H0015"), Decimal) '被保険者数(分類1)前期迄の累計(被扶養者数75歳到達後)(新指標292)
                    Dim H0016 As Decimal = CType(odr("tb1_H0016"), Decimal) '被保険者数(分類1)(前期迄の累計から除外する人数(被保険者数))(新指標282)
                    ' Group 1's third pair is not stored in HENY10114 but taken from HENY101F42
                    ' columns H1148/H1149 for the same NENDO, TCD and HCD. It is both written to
                    ' H0027/H0028 and added into H0061/H0062.
                    Dim H0027_0 As Decimal = Refer2("HENY101F42", "H1148", "NENDO = '" & odr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & odr("tb1_TCD") & " And " & "HCD" & " = " & odr("tb1_HCD"), "")
                    Dim H0028_0 As Decimal = Refer2("HENY101F42", "H1149", "NENDO = '" & odr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & odr("tb1_TCD") & " And " & "HCD" & " = " & odr("tb1_HCD"), "")
                    Dim H0031 As Decimal = CType(odr("tb1_H0031"), Decimal) '被保険者数(分類2)前期迄の累計(被保険者数)(現指標47)
                    Dim H0032 As Decimal = CType(odr("tb1_H0032"), Decimal) '被保険者数(分類2)前期迄の累計(被扶養者数)(現指標48)
                    Dim H0034 As Decimal = CType(odr("tb1_H0034"), Decimal) '被保険者数(分類2)前期迄の累計(被保険者数75歳到達後)(新指標295)
                    Dim H0035 As Decimal = CType(odr("tb1_H0035"), Decimal) '被保険者数(分類2)前期迄の累計(被扶養者数75歳到達後)(新指標296)
                    Dim H0036 As Decimal = CType(odr("tb1_H0036"), Decimal) '被保険者数(分類2)(前期迄の累計から除外する人数(被保険者数))(新指標283)
                    ' Group 2's pair comes from HENY101F42 H2148/H2149 in the same way and feeds
                    ' H0047/H0048 and the H0061/H0062 sums.
                    Dim H0047_0 As Decimal = Refer2("HENY101F42", "H2148", "NENDO = '" & odr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & odr("tb1_TCD") & " And " & "HCD" & " = " & odr("tb1_HCD"), "")
                    Dim H0048_0 As Decimal = Refer2("HENY101F42", "H2149", "NENDO = '" & odr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & odr("tb1_TCD") & " And " & "HCD" & " = " & odr("tb1_HCD"), "")
                    Dim H0051 As Decimal = CType(odr("tb1_H0051"), Decimal) '被保険者数(分類3)前期迄の累計(被保険者数)(新指標49)
                    Dim H0052 As Decimal = CType(odr("tb1_H0052"), Decimal) '被保険者数(分類3)前期迄の累計(被扶養者数)(新指標50)
                    Dim H0054 As Decimal = CType(odr("tb1_H0054"), Decimal) '被保険者数(分類3)前期迄の累計(被保険者数75歳到達後)(新指標299)
                    Dim H0055 As Decimal = CType(odr("tb1_H0055"), Decimal) '被保険者数(分類3)前期迄の累計(被扶養者数75歳到達後)(新指標302)
                    Dim H0056 As Decimal = CType(odr("tb1_H0056"), Decimal) '被保険者数(分類3)(前期迄の累計から除外する人数(被保険者数))(新指標284)
                    Dim H0071 As Decimal = CType(odr("tb1_H0071"), Decimal) '被保険者数(分類4)前期迄の累計(被保険者数)(新指標53)
                    Dim H0072 As Decimal = CType(odr("tb1_H0072"), Decimal) '被保険者数(分類4)前期迄の累計(被扶養者数)(新指標54)
                    Dim H0074 As Decimal = CType(odr("tb1_H0074"), Decimal) '被保険者数(分類4)前期迄の累計(被保険者数75歳到達後)(新指標301)
                    Dim H0075 As Decimal = CType(odr("tb1_H0075"), Decimal) '被保険者数(分類4)前期迄の累計(被扶養者数75歳到達後)(新指標304)
                    ' These HENY101F42 pairs (H3148/H3149 here, H4148/H4149 below) fill
                    ' H0087/H0088 and H0107/H0108 and are added into H0121/H0122.
                    Dim H0087_0 As Decimal = Refer2("HENY101F42", "H3148", "NENDO = '" & odr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & odr("tb1_TCD") & " And " & "HCD" & " = " & odr("tb1_HCD"), "")
                    Dim H0088_0 As Decimal = Refer2("HENY101F42", "H3149", "NENDO = '" & odr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & odr("tb1_TCD") & " And " & "HCD" & " = " & odr("tb1_HCD"), "")
                    Dim H0091 As Decimal = CType(odr("tb1_H0091"), Decimal) '被保険者数(分類5)前期迄の累計(被保険者数)(新指標57)
                    Dim H0092 As Decimal = CType(odr("tb1_H0092"), Decimal) '被保険者数(分類5)前期迄の累計(被扶養者数)(新指標58)
                    Dim H0094 As Decimal = CType(odr("tb1_H0094"), Decimal) '被保険者数(分類5)前期迄の累計(被保険者数75歳到達後)(新指標306)
                    Dim H0095 As Decimal = CType(odr("tb1_H0095"), Decimal) '被保険者数(分類5)前期迄の累計(被扶養者数75歳到達後)(新指標309)
                    Dim H0107_0 As Decimal = Refer2("HENY101F42", "H4148", "NENDO = '" & odr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & odr("tb1_TCD") & " And " & "HCD" & " = " & odr("tb1_HCD"), "")
                    Dim H0108_0 As Decimal = Refer2("HENY101F42", "H4149", "NENDO = '" & odr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & odr("tb1_TCD") & " And " & "HCD" & " = " & odr("tb1_HCD"), "")
                    Dim H0111 As Decimal = CType(odr("tb1_H0111"), Decimal) '被保険者数(分類6)前期迄の累計(被保険者数)(新指標81)
                    Dim H0112 As Decimal = CType(odr("tb1_H0112"), Decimal) '被保険者数(分類6)前期迄の累計(被扶養者数)(新指標82)
                    Dim H0114 As Decimal = CType(odr("tb1_H0114"), Decimal) '被保険者数(分類6)前期迄の累計(被保険者数75歳到達後)(新指標311)
                    Dim H0115 As Decimal = CType(odr("tb1_H0115"), Decimal) '被保険者数(分類6)前期迄の累計(被扶養者数75歳到達後)(新指標314)
                    Dim H0131 As Decimal = CType(odr("tb1_H0131"), Decimal) '被保険者数(分類7)前期迄の累計(被保険者数)(新指標89)
                    Dim H0132 As Decimal = CType(odr("tb1_H0132"), Decimal) '被保険者数(分類7)前期迄の累計(被扶養者数)(新指標90)
                    Dim H0134 As Decimal = CType(odr("tb1_H0134"), Decimal) '被保険者数(分類7)前期迄の累計(被保険者数75歳到達後)(新指標316)
                    Dim H0135 As Decimal = CType(odr("tb1_H0135"), Decimal) '被保険者数(分類7)前期迄の累計(被扶養者数75歳到達後)(新指標319a)
                    Dim H0136 As Decimal = CType(odr("tb1_H0136"), Decimal) '被保険者数(分類7)(前期迄の累計から除外する人数(被保険者数))(新指標285)
                    ' Groups 14x, 16x and 17x follow the same column layout as the commented
                    ' groups above: x1 and x2 are the base counts, x4 and x5 the after-75 counts,
                    ' and x6 the exclusion count.
                    Dim H0141 As Decimal = CType(odr("tb1_H0141"), Decimal)
                    Dim H0142 As Decimal = CType(odr("tb1_H0142"), Decimal)
                    Dim H0144 As Decimal = CType(odr("tb1_H0144"), Decimal)
                    Dim H0145 As Decimal = CType(odr("tb1_H0145"), Decimal)
                    Dim H0146 As Decimal = CType(odr("tb1_H0146"), Decimal)
                    Dim H0161 As Decimal = CType(odr("tb1_H0161"), Decimal)
                    Dim H0162 As Decimal = CType(odr("tb1_H0162"), Decimal)
                    Dim H0164 As Decimal = CType(odr("tb1_H0164"), Decimal)
                    Dim H0165 As Decimal = CType(odr("tb1_H0165"), Decimal)
                    Dim H0166 As Decimal = CType(odr("tb1_H0166"), Decimal)
                    Dim H0171 As Decimal = CType(odr("tb1_H0171"), Decimal)
                    Dim H0172 As Decimal = CType(odr("tb1_H0172"), Decimal)
                    Dim H0174 As Decimal = CType(odr("tb1_H0174"), Decimal)
                    Dim H0175 As Decimal = CType(odr("tb1_H0175"), Decimal)
                    Dim H0176 As Decimal = CType(odr("tb1_H0176"), Decimal)

                    ' The rate depends only on FiscalYear and 区分コード 05, so every row gets the same
                    ' value, rounded to 4 decimals. It feeds H0001, H0138 and H0168.
                    Dim 率 As Decimal = _commonHelper.Round(Refer2("基礎率", "率", "年度 = '" & FiscalYear & "' And 区分コード = 05", ""), 4, enmRoundType.ROUND_OFF)

                    ' The pattern for each group: when its 入力フラグ is 0 the pair is recomputed,
                    ' otherwise the stored H00x7/H00x8 values are kept. Example: H0011=120 and
                    ' H0014=5 give H0017=115, and H0012=40 with H0016=3 gives H0018=43.
                    Dim H0017_0 As Decimal = CDec(If(odr("tb1_入力フラグ01") = 0, H0011 - H0014, odr("tb1_H0017")))
                    Dim H0018_0 As Decimal = CDec(If(odr("tb1_入力フラグ01") = 0, H0012 + H0016, odr("tb1_H0018")))
                    Dim H0037_0 As Decimal = CDec(If(odr("tb1_入力フラグ02") = 0, H0031 - H0034, odr("tb1_H0037")))
                    ' H0038 = floor(H0037 × 0.8) + H0036, using the H0037_0 computed just above.
                    ' Example: H0037_0=115 gives 92, plus H0036=3, for 95.
                    Dim H0038_0 As Decimal = CDec(If(odr("tb1_入力フラグ02") = 0, _commonHelper.Round(H0037_0 * 8 / 10, 0, enmRoundType.ROUND_DOWN) + H0036, odr("tb1_H0038")))
                    Dim H0057_0 As Decimal = CDec(If(odr("tb1_入力フラグ03") = 0, H0051 - H0054, odr("tb1_H0057")))
                    Dim H0058_0 As Decimal = CDec(If(odr("tb1_入力フラグ03") = 0, _commonHelper.Round(H0057_0 * 8 / 10, 0, enmRoundType.ROUND_DOWN) + H0056, odr("tb1_H0058")))
                    ' This sum takes the x7/x8 values of groups 1–5 with no flag check. Rows with
                    ' kept values therefore still have their totals recomputed from those values.
                    Dim H0061_0 As Decimal = H0017_0 + H0027_0 + H0037_0 + H0047_0 + H0057_0
                    Dim H0062_0 As Decimal = H0018_0 + H0028_0 + H0038_0 + H0048_0 + H0058_0
                    Dim H0077_0 As Decimal = CDec(If(odr("tb1_入力フラグ04") = 0, H0071 - H0074, odr("tb1_H0077")))
                    ' For groups 4–6 the second value is the base count H00x2 alone, with no
                    ' exclusion count added and no 0.8 factor.
                    Dim H0078_0 As Decimal = CDec(If(odr("tb1_入力フラグ04") = 0, H0072, odr("tb1_H0078")))
                    Dim H0097_0 As Decimal = CDec(If(odr("tb1_入力フラグ05") = 0, H0091 - H0094, odr("tb1_H0097")))
                    Dim H0098_0 As Decimal = CDec(If(odr("tb1_入力フラグ05") = 0, H0092, odr("tb1_H0098")))
                    Dim H0117_0 As Decimal = CDec(If(odr("tb1_入力フラグ06") = 0, H0111 - H0114, odr("tb1_H0117")))
                    Dim H0118_0 As Decimal = CDec(If(odr("tb1_入力フラグ06") = 0, H0112, odr("tb1_H0118")))
                    ' H0121/H0122 total groups 4–6 together with the HENY101F42 pairs for the 8x
                    ' and 10x columns.
                    Dim H0121_0 As Decimal = H0077_0 + H0087_0 + H0097_0 + H0107_0 + H0117_0
                    Dim H0122_0 As Decimal = H0078_0 + H0088_0 + H0098_0 + H0108_0 + H0118_0
                    Dim H0137_0 As Decimal = CDec(If(odr("tb1_入力フラグ07") = 0, H0131 - H0134, odr("tb1_H0137")))
                    ' Each term is floored separately. Example: H0137_0=200 and 率=0.0525 give
                    ' floor(160) + floor(10.5) = 160 + 10 = 170.
                    Dim H0138_0 As Decimal = CDec(If(odr("tb1_入力フラグ07") = 0, _commonHelper.Round(H0137_0 * 8 / 10, 0, enmRoundType.ROUND_DOWN) + _commonHelper.Round(H0137_0 * 率, 0, enmRoundType.ROUND_DOWN), odr("tb1_H0138")))
                    Dim H0147_0 As Decimal = CDec(If(odr("tb1_入力フラグ08") = 0, H0141 - H0144, odr("tb1_H0147")))
                    ' Groups 14x and 17x add the exclusion count to the dependants count, like
                    ' group 1 does.
                    Dim H0148_0 As Decimal = CDec(If(odr("tb1_入力フラグ08") = 0, H0142 + H0146, odr("tb1_H0148")))
                    ' H0151/H0152 total groups 13x and 14x only.
                    Dim H0151_0 As Decimal = H0137_0 + H0147_0
                    Dim H0152_0 As Decimal = H0138_0 + H0148_0
                    Dim H0167_0 As Decimal = CDec(If(odr("tb1_入力フラグ09") = 0, H0161 - H0164, odr("tb1_H0167")))
                    ' Unlike H0138, the factor 0.8 + 率 is applied first and floored once, so the
                    ' results can differ. Example: with x=13 and 率=0.0525, the H0138 rule gives 10
                    ' + 0 = 10, while this rule gives floor(11.0825) = 11.
                    Dim H0168_0 As Decimal = CDec(If(odr("tb1_入力フラグ09") = 0, _commonHelper.Round(CDec(H0167_0 * (0.8 + 率)), 0, enmRoundType.ROUND_DOWN), odr("tb1_H0168")))
                    Dim H0177_0 As Decimal = CDec(If(odr("tb1_入力フラグ10") = 0, H0171 - H0174, odr("tb1_H0177")))
                    Dim H0178_0 As Decimal = CDec(If(odr("tb1_入力フラグ10") = 0, H0172 + H0176, odr("tb1_H0178")))
                    ' H0181/H0182 total groups 16x and 17x.
                    Dim H0181_0 As Decimal = H0167_0 + H0177_0
                    Dim H0182_0 As Decimal = H0168_0 + H0178_0
                    ' The grand totals combine the four subtotals: groups 1–5, 4–6, 13x–14x and
                    ' 16x–17x.
                    Dim H0191_0 As Decimal = H0061_0 + H0121_0 + H0151_0 + H0181_0
                    Dim H0192_0 As Decimal = H0062_0 + H0122_0 + H0152_0 + H0182_0

                    'それぞれの固有キー(PKSEQ)を挿入してUPDATE
                    Dim strUpdSQL As String = "UPDATE HENY10114 SET "
                    ' 率 is already rounded to 4 places, so the stored H0001 equals the value used
                    ' in the calculations.
                    strUpdSQL += " H0001 =  " & _commonHelper.Round(率, 4, enmRoundType.ROUND_OFF)
                    ' Each H00x3 column is written for every row regardless of the input flags, as
                    ' x1 − x2 − x4 − x5. Example: 120 − 40 − 5 − 2 = 73.
                    strUpdSQL += ",H0013 =  " & (H0011 - H0012 - H0014 - H0015)
                    strUpdSQL += ",H0017 =  " & H0017_0
                    strUpdSQL += ",H0018 =  " & H0018_0
                    ' H0021–H0026 are copied directly from HENY101F42 H1141–H1146, one Refer2
                    ' query per column. Counting the reads above, each row makes thirty HENY101F42
                    ' lookups and one 基礎率 lookup.
                    strUpdSQL += ",H0021 =  " & Refer2("HENY101F42", "H1141", "NENDO = '" & odr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & odr("tb1_TCD") & " And " & "HCD" & " = " & odr("tb1_HCD"), "")
                    strUpdSQL += ",H0022 =  " & Refer2("HENY101F42", "H1142", "NENDO = '" & odr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & odr("tb1_TCD") & " And " & "HCD" & " = " & odr("tb1_HCD"), "")
                    strUpdSQL += ",H0023 =  " & Refer2("HENY101F42", "H1143", "NENDO = '" & odr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & odr("tb1_TCD") & " And " & "HCD" & " = " & odr("tb1_HCD"), "")
                    strUpdSQL += ",H0024 =  " & Refer2("HENY101F42", "H1144", "NENDO = '" & odr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & odr("tb1_TCD") & " And " & "HCD" & " = " & odr("tb1_HCD"), "")
                    strUpdSQL += ",H0025 =  " & Refer2("HENY101F42", "H1145", "NENDO = '" & odr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & odr("tb1_TCD") & " And " & "HCD" & " = " & odr("tb1_HCD"), "")
                    strUpdSQL += ",H0026 =  " & Refer2("HENY101F42", "H1146", "NENDO = '" & odr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & odr("tb1_TCD") & " And " & "HCD" & " = " & odr("tb1_HCD"), "")
                    strUpdSQL += ",H0027 =  " & H0027_0
                    strUpdSQL += ",H0028 =  " & H0028_0
                    strUpdSQL += ",H0033 =  " & (H0031 - H0032 - H0034 - H0035)
                    strUpdSQL += ",H0037 =  " & H0037_0
                    strUpdSQL += ",H0038 =  " & H0038_0
                    ' Group 2's copied columns H0041–H0046 map to HENY101F42 H2141–H2146.
                    strUpdSQL += ",H0041 =  " & Refer2("HENY101F42", "H2141", "NENDO = '" & odr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & odr("tb1_TCD") & " And " & "HCD" & " = " & odr("tb1_HCD"), "")
                    strUpdSQL += ",H0042 =  " & Refer2("HENY101F42", "H2142", "NENDO = '" & odr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & odr("tb1_TCD") & " And " & "HCD" & " = " & odr("tb1_HCD"), "")
                    strUpdSQL += ",H0043 =  " & Refer2("HENY101F42", "H2143", "NENDO = '" & odr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & odr("tb1_TCD") & " And " & "HCD" & " = " & odr("tb1_HCD"), "")
                    strUpdSQL += ",H0044 =  " & Refer2("HENY101F42", "H2144", "NENDO = '" & odr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & odr("tb1_TCD") & " And " & "HCD" & " = " & odr("tb1_HCD"), "")
                    strUpdSQL += ",H0045 =  " & Refer2("HENY101F42", "H2145", "NENDO = '" & odr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & odr("tb1_TCD") & " And " & "HCD" & " = " & odr("tb1_HCD"), "")
                    strUpdSQL += ",H0046 =  " & Refer2("HENY101F42", "H2146", "NENDO = '" & odr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & odr("tb1_TCD") & " And " & "HCD" & " = " & odr("tb1_HCD"), "")
                    strUpdSQL += ",H0047 =  " & H0047_0
                    strUpdSQL += ",H0048 =  " & H0048_0
                    strUpdSQL += ",H0053 =  " & (H0051 - H0052 - H0054 - H0055)
                    strUpdSQL += ",H0057 =  " & H0057_0
                    strUpdSQL += ",H0058 =  " & H0058_0
                    strUpdSQL += ",H0061 =  " & H0061_0
                    strUpdSQL += ",H0062 =  " & H0062_0
                    strUpdSQL += ",H0073 =  " & (H0071 - H0072 - H0074 - H0075)
                    strUpdSQL += ",H0077 =  " & H0077_0
                    strUpdSQL += ",H0078 =  " & H0078_0
                    ' Groups 3 and 4 copy only five columns each: H3141–H3145 to H0081–H0085 and
                    ' H4141–H4145 to H0101–H0105.
                    strUpdSQL += ",H0081 =  " & Refer2("HENY101F42", "H3141", "NENDO = '" & odr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & odr("tb1_TCD") & " And " & "HCD" & " = " & odr("tb1_HCD"), "")
                    strUpdSQL += ",H0082 =  " & Refer2("HENY101F42", "H3142", "NENDO = '" & odr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & odr("tb1_TCD") & " And " & "HCD" & " = " & odr("tb1_HCD"), "")
                    strUpdSQL += ",H0083 =  " & Refer2("HENY101F42", "H3143", "NENDO = '" & odr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & odr("tb1_TCD") & " And " & "HCD" & " = " & odr("tb1_HCD"), "")
                    strUpdSQL += ",H0084 =  " & Refer2("HENY101F42", "H3144", "NENDO = '" & odr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & odr("tb1_TCD") & " And " & "HCD" & " = " & odr("tb1_HCD"), "")
                    strUpdSQL += ",H0085 =  " & Refer2("HENY101F42", "H3145", "NENDO = '" & odr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & odr("tb1_TCD") & " And " & "HCD" & " = " & odr("tb1_HCD"), "")
                    strUpdSQL += ",H0087 =  " & H0087_0
                    strUpdSQL += ",H0088 =  " & H0088_0
                    strUpdSQL += ",H0093 =  " & (H0091 - H0092 - H0094 - H0095)
                    strUpdSQL += ",H0097 =  " & H0097_0
                    strUpdSQL += ",H0098 =  " & H0098_0
                    strUpdSQL += ",H0101 =  " & Refer2("HENY101F42", "H4141", "NENDO = '" & odr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & odr("tb1_TCD") & " And " & "HCD" & " = " & odr("tb1_HCD"), "")
                    strUpdSQL += ",H0102 =  " & Refer2("HENY101F42", "H4142", "NENDO = '" & odr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & odr("tb1_TCD") & " And " & "HCD" & " = " & odr("tb1_HCD"), "")
                    strUpdSQL += ",H0103 =  " & Refer2("HENY101F42", "H4143", "NENDO = '" & odr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & odr("tb1_TCD") & " And " & "HCD" & " = " & odr("tb1_HCD"), "")
                    strUpdSQL += ",H0104 =  " & Refer2("HENY101F42", "H4144", "NENDO = '" & odr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & odr("tb1_TCD") & " And " & "HCD" & " = " & odr("tb1_HCD"), "")
                    strUpdSQL += ",H0105 =  " & Refer2("HENY101F42", "H4145", "NENDO = '" & odr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & odr("tb1_TCD") & " And " & "HCD" & " = " & odr("tb1_HCD"), "")
                    strUpdSQL += ",H0107 =  " & H0107_0
                    strUpdSQL += ",H0108 =  " & H0108_0
                    strUpdSQL += ",H0113 =  " & (H0111 - H0112 - H0114 - H0115)
                    strUpdSQL += ",H0117 =  " & H0117_0
                    strUpdSQL += ",H0118 =  " & H0118_0
                    strUpdSQL += ",H0121 =  " & H0121_0
                    strUpdSQL += ",H0122 =  " & H0122_0
                    strUpdSQL += ",H0133 =  " & (H0131 - H0132 - H0134 - H0135)
                    ' H0136 is set to the value just read, so this assignment leaves the column as
                    ' it was. H0166 below works the same way.
                    strUpdSQL += ",H0136 =  " & H0136
                    strUpdSQL += ",H0137 =  " & H0137_0
                    strUpdSQL += ",H0138 =  " & H0138_0
                    strUpdSQL += ",H0143 =  " & (H0141 - H0142 - H0144 - H0145)
                    strUpdSQL += ",H0147 =  " & H0147_0
                    strUpdSQL += ",H0148 =  " & H0148_0
                    strUpdSQL += ",H0151 =  " & H0151_0
                    strUpdSQL += ",H0152 =  " & H0152_0
                    strUpdSQL += ",H0163 =  " & (H0161 - H0162 - H0164 - H0165)
                    strUpdSQL += ",H0166 =  " & H0166
                    strUpdSQL += ",H0167 =  " & H0167_0
                    ' On the recomputed path H0168_0 is already a whole number. This floor changes
                    ' only a stored value kept when 入力フラグ09 is nonzero, for example 170.7 becomes
                    ' 170.
                    strUpdSQL += ",H0168 =  " & _commonHelper.Round(H0168_0, 0, enmRoundType.ROUND_DOWN)
                    strUpdSQL += ",H0173 =  " & (H0171 - H0172 - H0174 - H0175)
                    strUpdSQL += ",H0177 =  " & H0177_0
                    strUpdSQL += ",H0178 =  " & H0178_0
                    strUpdSQL += ",H0181 =  " & H0181_0
                    strUpdSQL += ",H0182 =  " & H0182_0
                    strUpdSQL += ",H0191 =  " & H0191_0
                    strUpdSQL += ",H0192 =  " & H0192_0
                    ' The ratio H0192/H0191 is truncated to 4 decimals, and 0 is written when
                    ' H0191 is 0 to avoid dividing by zero. Example: 857 / 1000 gives 0.857, and 1
                    ' / 3 gives 0.3333.
                    strUpdSQL += ",H0193 =  " & _commonHelper.Round(If(H0191_0 <> 0, H0192_0 / H0191_0, 0D), 4, enmRoundType.ROUND_DOWN)
                    ' PKSEQ makes each UPDATE hit exactly the row whose values were just read.
                    strUpdSQL += " where PKSEQ = " & odr("tb1_PKSEQ") & ";"
                    ' Each row's update runs as soon as it is built. This method opens no
                    ' transaction, so rows updated before a later failure are not rolled back
                    ' here.
                    _database.ExecuteSql(strUpdSQL)
                Loop
            End If
            ' The result is set to True only after every row has been processed.
            H0904更 = True
        Catch ex As Exception
            ' The message is prefixed with the method name and the original exception is kept as
            ' InnerException, so callers can see which step failed.
            Throw New Exception("H0904更 " & ex.Message, ex)
        Finally
            ' The reader is disposed on both the success path and the failure path, and is skipped
            ' if ExecuteSql2 threw before returning one.
            If odr IsNot Nothing Then odr.Dispose()
        End Try

        ' This line is reached only after a successful run, so the value returned here is always
        ' True.
        Return H0904更
    End Function

End Class
