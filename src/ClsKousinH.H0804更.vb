' Recomputes the derived figures on selected HENY0914 rows and writes them back to the same rows.
' Each row is read through an ODBC reader. Its stored components are combined with figures fetched
' by Refer2 from HENY09F42 for the same NENDO, TCD and HCD, and with a rate from 基礎率. From these
' the code builds per-group KINGAKU and ZEI values, subtotals, grand totals and a ratio. One
' UPDATE keyed by PKSEQ is issued before the next row is read. The code relies on _database,
' _commonHelper, Refer2, FiscalYear, PrefectureNumber and InsurerNumber from elsewhere in the
' class.
Imports System.Data.Odbc

Partial Public Class ClsKousinH

    ''' <summary>
    ''' gikbn1 chooses which rows are selected. With 0, only the row whose HCD equals InsurerNumber
    ''' is selected. With 1, every row whose 保険者マスタ entry for the same TCD and HCD has SEL = 1 is
    ''' selected. Any other value satisfies neither branch of the WHERE clause, so no row is
    ''' selected and the function returns True without updating anything.
    ''' </summary>
    Function H0804更(ByVal gikbn1 As Integer) As Boolean

        ' Starts as Nothing so the Finally block can tell whether ExecuteSql2 actually returned a
        ' reader before it disposes it.
        Dim reader1 As OdbcDataReader = Nothing
        Dim sql As String
        ' Recomputed for every row from the HCD band. It feeds H_ZEI_BEFORE9 and H_ZEI_BEFORE11
        ' and is also written to H0001.
        Dim RPT_RATE As Decimal
        ' These locals hold one row's inputs. Every one of them is assigned inside the loop before
        ' it is used, so no value carries over from the previous row.
        Dim G1101 As Decimal
        Dim G1105 As Decimal
        Dim G1109 As Decimal
        Dim G1106 As Decimal
        Dim G1107 As Decimal
        Dim G1108 As Decimal
        Dim G1104 As Decimal
        Dim H1801 As Decimal
        Dim H1802 As Decimal
        Dim H1803 As Decimal
        Dim H1804 As Decimal
        Dim H1805 As Decimal
        Dim H1807 As Decimal
        Dim H1808 As Decimal

        Dim H0802 As Decimal
        Dim H0806 As Decimal
        Dim H0808 As Decimal
        Dim H0809 As Decimal

        Dim H0901 As Decimal
        Dim H0903 As Decimal
        Dim H0907 As Decimal
        Dim H0909 As Decimal
        Dim H0911 As Decimal
        Dim H0931 As Decimal
        Dim H0933 As Decimal
        Dim H0937 As Decimal
        Dim H0939 As Decimal
        Dim H0942 As Decimal
        Dim H0948 As Decimal
        Dim H0949 As Decimal

        Dim H1101 As Decimal
        Dim H1103 As Decimal
        Dim H1107 As Decimal
        Dim H1109 As Decimal
        Dim H1111 As Decimal
        Dim H1117 As Decimal
        Dim H1118 As Decimal

        Dim H1301 As Decimal
        Dim H1303 As Decimal
        Dim H1307 As Decimal
        Dim H1309 As Decimal

        Dim H1401 As Decimal
        Dim H1403 As Decimal
        Dim H1407 As Decimal
        Dim H1408 As Decimal
        Dim H1409 As Decimal
        Dim H1411 As Decimal
        Dim H1413 As Decimal
        Dim H1417 As Decimal
        Dim H1418 As Decimal
        Dim H1419 As Decimal

        Dim H1601 As Decimal
        Dim H1603 As Decimal
        Dim H1607 As Decimal
        Dim H1608 As Decimal
        Dim H1609 As Decimal
        Dim H1701 As Decimal
        Dim H1703 As Decimal
        Dim H1707 As Decimal
        Dim H1708 As Decimal
        Dim H1709 As Decimal

        ' One KINGAKU/ZEI pair per input group, matched to 入力フラグ01 through 入力フラグ10. The suffixes
        ' skip 3 and 4, so suffix 2 pairs with flag 02, suffix 5 with flag 03, and so on up to
        ' suffix 12 with flag 10.
        Dim H_KINGAKU_BEFORE As Decimal
        Dim H_ZEI_BEFORE As Decimal
        Dim H_KINGAKU_BEFORE2 As Decimal
        Dim H_ZEI_BEFORE2 As Decimal
        Dim H_KINGAKU_BEFORE5 As Decimal
        Dim H_ZEI_BEFORE5 As Decimal
        Dim H_KINGAKU_BEFORE6 As Decimal
        Dim H_ZEI_BEFORE6 As Decimal
        Dim H_KINGAKU_BEFORE7 As Decimal
        Dim H_ZEI_BEFORE7 As Decimal
        Dim H_KINGAKU_BEFORE8 As Decimal
        Dim H_ZEI_BEFORE8 As Decimal
        Dim H_KINGAKU_BEFORE9 As Decimal
        Dim H_ZEI_BEFORE9 As Decimal
        Dim H_KINGAKU_BEFORE10 As Decimal
        Dim H_ZEI_BEFORE10 As Decimal
        Dim H_KINGAKU_BEFORE11 As Decimal
        Dim H_ZEI_BEFORE11 As Decimal
        Dim H_KINGAKU_BEFORE12 As Decimal
        Dim H_ZEI_BEFORE12 As Decimal

        ' Odd-numbered subtotals sum the KINGAKU side and even-numbered ones sum the ZEI side.
        ' Numbers 1 through 8 cover four blocks of groups, and 9 and 10 are the grand totals over
        ' those blocks.
        Dim H_GOUKEI_BEFORE1 As Decimal
        Dim H_GOUKEI_BEFORE2 As Decimal
        Dim H_GOUKEI_BEFORE3 As Decimal
        Dim H_GOUKEI_BEFORE4 As Decimal
        Dim H_GOUKEI_BEFORE5 As Decimal
        Dim H_GOUKEI_BEFORE6 As Decimal
        Dim H_GOUKEI_BEFORE7 As Decimal
        Dim H_GOUKEI_BEFORE8 As Decimal
        Dim H_GOUKEI_BEFORE9 As Decimal
        Dim H_GOUKEI_BEFORE10 As Decimal

        ' Every failure path in the Try block rethrows, so callers see either True or an
        ' exception.
        H0804更 = False

        ' Each column is aliased with a tb1_ prefix, and the loop reads values only through these
        ' aliases. Renaming an alias therefore requires the same change in every reader1(...)
        ' lookup below.
        Dim sqlString As String = "select "

        sqlString += " tb1.PKSEQ as tb1_PKSEQ"
        sqlString += ",tb1.NENDO as tb1_NENDO"
        sqlString += ",tb1.TUKI as tb1_TUKI"
        sqlString += ",tb1.TCD as tb1_TCD"
        sqlString += ",tb1.HCD as tb1_HCD"
        sqlString += ",tb1.DIV as tb1_DIV"
        sqlString += ",tb1.CHKKEY as tb1_CHKKEY"
        sqlString += ",tb1.H0001 as tb1_H0001"
        sqlString += ",tb1.H0011 as tb1_H0011"
        sqlString += ",tb1.H0012 as tb1_H0012"
        sqlString += ",tb1.H0013 as tb1_H0013"
        sqlString += ",tb1.H0014 as tb1_H0014"
        sqlString += ",tb1.H0015 as tb1_H0015"
        sqlString += ",tb1.H0016 as tb1_H0016"
        sqlString += ",tb1.H0017 as tb1_H0017"
        sqlString += ",tb1.H0018 as tb1_H0018"
        sqlString += ",tb1.H0021 as tb1_H0021"
        sqlString += ",tb1.H0022 as tb1_H0022"
        sqlString += ",tb1.H0023 as tb1_H0023"
        sqlString += ",tb1.H0024 as tb1_H0024"
        sqlString += ",tb1.H0025 as tb1_H0025"
        sqlString += ",tb1.H0026 as tb1_H0026"
        sqlString += ",tb1.H0027 as tb1_H0027"
        sqlString += ",tb1.H0028 as tb1_H0028"
        sqlString += ",tb1.H0031 as tb1_H0031"
        sqlString += ",tb1.H0032 as tb1_H0032"
        sqlString += ",tb1.H0033 as tb1_H0033"
        sqlString += ",tb1.H0034 as tb1_H0034"
        sqlString += ",tb1.H0035 as tb1_H0035"
        sqlString += ",tb1.H0036 as tb1_H0036"
        sqlString += ",tb1.H0037 as tb1_H0037"
        sqlString += ",tb1.H0038 as tb1_H0038"
        sqlString += ",tb1.H0041 as tb1_H0041"
        sqlString += ",tb1.H0042 as tb1_H0042"
        sqlString += ",tb1.H0043 as tb1_H0043"
        sqlString += ",tb1.H0044 as tb1_H0044"
        sqlString += ",tb1.H0045 as tb1_H0045"
        sqlString += ",tb1.H0046 as tb1_H0046"
        sqlString += ",tb1.H0047 as tb1_H0047"
        sqlString += ",tb1.H0048 as tb1_H0048"
        sqlString += ",tb1.H0051 as tb1_H0051"
        sqlString += ",tb1.H0052 as tb1_H0052"
        sqlString += ",tb1.H0053 as tb1_H0053"
        sqlString += ",tb1.H0054 as tb1_H0054"
        sqlString += ",tb1.H0055 as tb1_H0055"
        sqlString += ",tb1.H0056 as tb1_H0056"
        sqlString += ",tb1.H0057 as tb1_H0057"
        sqlString += ",tb1.H0058 as tb1_H0058"
        sqlString += ",tb1.H0061 as tb1_H0061"
        sqlString += ",tb1.H0062 as tb1_H0062"
        sqlString += ",tb1.H0063 as tb1_H0063"
        sqlString += ",tb1.H0071 as tb1_H0071"
        sqlString += ",tb1.H0072 as tb1_H0072"
        sqlString += ",tb1.H0073 as tb1_H0073"
        sqlString += ",tb1.H0074 as tb1_H0074"
        sqlString += ",tb1.H0075 as tb1_H0075"
        sqlString += ",tb1.H0077 as tb1_H0077"
        sqlString += ",tb1.H0078 as tb1_H0078"
        sqlString += ",tb1.H0081 as tb1_H0081"
        sqlString += ",tb1.H0082 as tb1_H0082"
        sqlString += ",tb1.H0083 as tb1_H0083"
        sqlString += ",tb1.H0084 as tb1_H0084"
        sqlString += ",tb1.H0085 as tb1_H0085"
        sqlString += ",tb1.H0087 as tb1_H0087"
        sqlString += ",tb1.H0088 as tb1_H0088"
        sqlString += ",tb1.H0091 as tb1_H0091"
        sqlString += ",tb1.H0092 as tb1_H0092"
        sqlString += ",tb1.H0093 as tb1_H0093"
        sqlString += ",tb1.H0094 as tb1_H0094"
        sqlString += ",tb1.H0095 as tb1_H0095"
        sqlString += ",tb1.H0097 as tb1_H0097"
        sqlString += ",tb1.H0098 as tb1_H0098"
        sqlString += ",tb1.H0101 as tb1_H0101"
        sqlString += ",tb1.H0102 as tb1_H0102"
        sqlString += ",tb1.H0103 as tb1_H0103"
        sqlString += ",tb1.H0104 as tb1_H0104"
        sqlString += ",tb1.H0105 as tb1_H0105"
        sqlString += ",tb1.H0107 as tb1_H0107"
        sqlString += ",tb1.H0108 as tb1_H0108"
        sqlString += ",tb1.H0111 as tb1_H0111"
        sqlString += ",tb1.H0112 as tb1_H0112"
        sqlString += ",tb1.H0113 as tb1_H0113"
        sqlString += ",tb1.H0114 as tb1_H0114"
        sqlString += ",tb1.H0115 as tb1_H0115"
        sqlString += ",tb1.H0117 as tb1_H0117"
        sqlString += ",tb1.H0118 as tb1_H0118"
        sqlString += ",tb1.H0121 as tb1_H0121"
        sqlString += ",tb1.H0122 as tb1_H0122"
        sqlString += ",tb1.H0123 as tb1_H0123"
        sqlString += ",tb1.H0131 as tb1_H0131"
        sqlString += ",tb1.H0132 as tb1_H0132"
        sqlString += ",tb1.H0133 as tb1_H0133"
        sqlString += ",tb1.H0134 as tb1_H0134"
        sqlString += ",tb1.H0135 as tb1_H0135"
        sqlString += ",tb1.H0136 as tb1_H0136"
        sqlString += ",tb1.H0137 as tb1_H0137"
        sqlString += ",tb1.H0138 as tb1_H0138"
        sqlString += ",tb1.H0141 as tb1_H0141"
        sqlString += ",tb1.H0142 as tb1_H0142"
        sqlString += ",tb1.H0143 as tb1_H0143"
        sqlString += ",tb1.H0144 as tb1_H0144"
        sqlString += ",tb1.H0145 as tb1_H0145"
        sqlString += ",tb1.H0146 as tb1_H0146"
        sqlString += ",tb1.H0147 as tb1_H0147"
        sqlString += ",tb1.H0148 as tb1_H0148"
        sqlString += ",tb1.H0151 as tb1_H0151"
        sqlString += ",tb1.H0152 as tb1_H0152"
        sqlString += ",tb1.H0161 as tb1_H0161"
        sqlString += ",tb1.H0162 as tb1_H0162"
        sqlString += ",tb1.H0163 as tb1_H0163"
        sqlString += ",tb1.H0164 as tb1_H0164"
        sqlString += ",tb1.H0165 as tb1_H0165"
        sqlString += ",tb1.H0166 as tb1_H0166"
        sqlString += ",tb1.H0167 as tb1_H0167"
        sqlString += ",tb1.H0168 as tb1_H0168"
        sqlString += ",tb1.H0171 as tb1_H0171"
        sqlString += ",tb1.H0172 as tb1_H0172"
        sqlString += ",tb1.H0173 as tb1_H0173"
        sqlString += ",tb1.H0174 as tb1_H0174"
        sqlString += ",tb1.H0175 as tb1_H0175"
        sqlString += ",tb1.H0176 as tb1_H0176"
        sqlString += ",tb1.H0177 as tb1_H0177"
        sqlString += ",tb1.H0178 as tb1_H0178"
        sqlString += ",tb1.H0181 as tb1_H0181"
        sqlString += ",tb1.H0182 as tb1_H0182"
        sqlString += ",tb1.H0191 as tb1_H0191"
        sqlString += ",tb1.H0192 as tb1_H0192"
        sqlString += ",tb1.H0193 as tb1_H0193"
        ' 入力フラグ01 through 入力フラグ10 each decide whether one group's KINGAKU/ZEI pair is recomputed
        ' (flag 0) or kept as stored (any other value).
        sqlString += ",tb1.入力フラグ01 as tb1_入力フラグ01"
        sqlString += ",tb1.入力フラグ02 as tb1_入力フラグ02"
        sqlString += ",tb1.入力フラグ03 as tb1_入力フラグ03"
        sqlString += ",tb1.入力フラグ04 as tb1_入力フラグ04"
        sqlString += ",tb1.入力フラグ05 as tb1_入力フラグ05"
        sqlString += ",tb1.入力フラグ06 as tb1_入力フラグ06"
        sqlString += ",tb1.入力フラグ07 as tb1_入力フラグ07"
        sqlString += ",tb1.入力フラグ08 as tb1_入力フラグ08"
        sqlString += ",tb1.入力フラグ09 as tb1_入力フラグ09"
        sqlString += ",tb1.入力フラグ10 as tb1_入力フラグ10"
        sqlString += " from HENY0914 as tb1"
        ' FiscalYear is quoted as text, while PrefectureNumber, InsurerNumber and gikbn1 are
        ' inserted as bare numbers. The gikbn1 comparisons are evaluated by the database, so both
        ' modes share one statement. The final clause limits HCD to 001 through 887 in either
        ' mode.
        sqlString = sqlString & "  where tb1.NENDO =  '" & FiscalYear & "' " &
                    " and  tb1.TCD =  " & PrefectureNumber.ToString & " " &
                    " and  ((tb1.HCD =  " & InsurerNumber.ToString & " " &
                    " and   " & gikbn1.ToString & " = 0)" &
                    " or ( (select SEL from 保険者マスタ where " &
                    " TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1))" &
                    "  and  tb1.HCD between 001 and 887 "

        Try

            ' The reader stays open for the whole loop, and the UPDATE for each row is executed
            ' while it is still positioned on that row.
            reader1 = _database.ExecuteSql2(sqlString)

            ' An empty result skips the loop entirely, and the function still reports success.
            If reader1.HasRows Then
                Do While reader1.Read = True

                    ' HCD values from 001 to 299 take the 基礎率 rate with 区分コード 01, and values from
                    ' 300 to 887 take the rate with 区分コード 05. Anything outside both ranges gets 0,
                    ' which removes the rate-based parts of H_ZEI_BEFORE9 and H_ZEI_BEFORE11. The
                    ' fetched rate is rounded to four decimal places.
                    RPT_RATE = _commonHelper.Round(If(reader1("tb1_HCD") >= "001" And reader1("tb1_HCD") <= "299",
                                                      Refer2("基礎率", "率", "年度 = '" & FiscalYear & "' And 区分コード = 01", ""),
                                                      If(reader1("tb1_HCD") >= "300" And reader1("tb1_HCD") <= "887",
                                                         Refer2("基礎率", "率", "年度 = '" & FiscalYear & "' And 区分コード = 05", ""),
                                                         0D)), 4, enmRoundType.ROUND_OFF)

                    ' H0011, H0012, H0014, H0015 and H0016 are read as inputs. H0013 is skipped
                    ' because the UPDATE recomputes it from these values.
                    G1101 = reader1("tb1_H0011")
                    G1105 = reader1("tb1_H0012")
                    G1109 = reader1("tb1_H0014")
                    G1106 = reader1("tb1_H0015")
                    G1107 = reader1("tb1_H0016")
                    ' Each Refer2 call reads one column from HENY09F42 using the current row's
                    ' NENDO (quoted), TCD and HCD. The same filter text is repeated for every
                    ' lookup, including those inside the UPDATE, so a change to the key must be
                    ' made in every copy.
                    G1108 = Refer2("HENY09F42", "H1142", "NENDO = '" & reader1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader1("tb1_TCD") & " And " & "HCD" & " = " & reader1("tb1_HCD"), "")
                    G1104 = Refer2("HENY09F42", "H1146", "NENDO = '" & reader1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader1("tb1_TCD") & " And " & "HCD" & " = " & reader1("tb1_HCD"), "")
                    H1801 = Refer2("HENY09F42", "H1148", "NENDO = '" & reader1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader1("tb1_TCD") & " And " & "HCD" & " = " & reader1("tb1_HCD"), "")
                    H1802 = Refer2("HENY09F42", "H1149", "NENDO = '" & reader1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader1("tb1_TCD") & " And " & "HCD" & " = " & reader1("tb1_HCD"), "")

                    '任意継続１号
                    H1803 = reader1("tb1_H0031")
                    H1804 = reader1("tb1_H0032")
                    H1805 = reader1("tb1_H0034")
                    H1807 = reader1("tb1_H0035")
                    H1808 = reader1("tb1_H0036")

                    ' The H21xx columns of HENY09F42 supply this group's lookups in the same way
                    ' the H11xx columns supply the first group's.
                    H0802 = Refer2("HENY09F42", "H2142", "NENDO = '" & reader1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader1("tb1_TCD") & " And " & "HCD" & " = " & reader1("tb1_HCD"), "")
                    H0806 = Refer2("HENY09F42", "H2146", "NENDO = '" & reader1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader1("tb1_TCD") & " And " & "HCD" & " = " & reader1("tb1_HCD"), "")
                    H0808 = Refer2("HENY09F42", "H2148", "NENDO = '" & reader1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader1("tb1_TCD") & " And " & "HCD" & " = " & reader1("tb1_HCD"), "")
                    H0809 = Refer2("HENY09F42", "H2149", "NENDO = '" & reader1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader1("tb1_TCD") & " And " & "HCD" & " = " & reader1("tb1_HCD"), "")
                    '被用者１号
                    H0901 = reader1("tb1_H0051")
                    H0903 = reader1("tb1_H0052")
                    H0907 = reader1("tb1_H0054")
                    H0909 = reader1("tb1_H0055")
                    H0911 = reader1("tb1_H0056")
                    '被用者２号
                    H0931 = reader1("tb1_H0071")
                    H0933 = reader1("tb1_H0072")
                    H0937 = reader1("tb1_H0074")
                    H0939 = reader1("tb1_H0075")

                    ' This group and the next one fetch three lookups each (x142, x148, x149),
                    ' whereas the first two groups also fetch x146.
                    H0942 = Refer2("HENY09F42", "H3142", "NENDO = '" & reader1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader1("tb1_TCD") & " And " & "HCD" & " = " & reader1("tb1_HCD"), "")
                    H0948 = Refer2("HENY09F42", "H3148", "NENDO = '" & reader1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader1("tb1_TCD") & " And " & "HCD" & " = " & reader1("tb1_HCD"), "")
                    H0949 = Refer2("HENY09F42", "H3149", "NENDO = '" & reader1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader1("tb1_TCD") & " And " & "HCD" & " = " & reader1("tb1_HCD"), "")
                    '退職被保険者等１号
                    H1101 = reader1("tb1_H0091")
                    H1103 = reader1("tb1_H0092")
                    H1107 = reader1("tb1_H0094")
                    H1109 = reader1("tb1_H0095")

                    H1111 = Refer2("HENY09F42", "H4142", "NENDO = '" & reader1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader1("tb1_TCD") & " And " & "HCD" & " = " & reader1("tb1_HCD"), "")
                    H1117 = Refer2("HENY09F42", "H4148", "NENDO = '" & reader1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader1("tb1_TCD") & " And " & "HCD" & " = " & reader1("tb1_HCD"), "")
                    H1118 = Refer2("HENY09F42", "H4149", "NENDO = '" & reader1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader1("tb1_TCD") & " And " & "HCD" & " = " & reader1("tb1_HCD"), "")

                    ' This group has no HENY09F42 lookups, so its figures come only from HENY0914
                    ' columns H0111 through H0115.
                    H1301 = reader1("tb1_H0111")
                    H1303 = reader1("tb1_H0112")
                    H1307 = reader1("tb1_H0114")
                    H1309 = reader1("tb1_H0115")

                    ' Two groups are read here: H0131 through H0136 and H0141 through H0146. Each
                    ' is later reduced with its own input flag (07 and 08).
                    H1401 = reader1("tb1_H0131")
                    H1403 = reader1("tb1_H0132")
                    H1407 = reader1("tb1_H0134")
                    H1408 = reader1("tb1_H0135")
                    H1409 = reader1("tb1_H0136")
                    H1411 = reader1("tb1_H0141")
                    H1413 = reader1("tb1_H0142")
                    H1417 = reader1("tb1_H0144")
                    H1418 = reader1("tb1_H0145")
                    H1419 = reader1("tb1_H0146")

                    ' The same two-group layout as above, using columns H0161 through H0166 and
                    ' H0171 through H0176 with flags 09 and 10.
                    H1601 = reader1("tb1_H0161")
                    H1603 = reader1("tb1_H0162")
                    H1607 = reader1("tb1_H0164")
                    H1608 = reader1("tb1_H0165")
                    H1609 = reader1("tb1_H0166")
                    H1701 = reader1("tb1_H0171")
                    H1703 = reader1("tb1_H0172")
                    H1707 = reader1("tb1_H0174")
                    H1708 = reader1("tb1_H0175")
                    H1709 = reader1("tb1_H0176")

                    'Ａ
                    H_KINGAKU_BEFORE = If(reader1("tb1_入力フラグ01") = 0, G1101 - G1109, reader1("tb1_H0017"))
                    H_ZEI_BEFORE = If(reader1("tb1_入力フラグ01") = 0, G1105 + G1107, reader1("tb1_H0018"))
                    H_KINGAKU_BEFORE2 = If(reader1("tb1_入力フラグ02") = 0, H1803 - H1805, reader1("tb1_H0037"))
                    ' With the flag at 0, the ZEI value is 8/10 of the amount just computed,
                    ' rounded to 0 places, plus H0036. For example, H0031 = 1000 and H0034 = 200
                    ' give an amount of 800, and 800 × 8 / 10 = 640, so the result is 640 + H0036.
                    ' The amount must be assigned first because this line reads it.
                    H_ZEI_BEFORE2 = If(reader1("tb1_入力フラグ02") = 0, _commonHelper.Round(H_KINGAKU_BEFORE2 * 8 / 10, 0, enmRoundType.ROUND_DOWN) + H1808, reader1("tb1_H0038"))
                    H_KINGAKU_BEFORE5 = If(reader1("tb1_入力フラグ03") = 0, H0901 - H0907, reader1("tb1_H0057"))
                    H_ZEI_BEFORE5 = If(reader1("tb1_入力フラグ03") = 0, _commonHelper.Round(H_KINGAKU_BEFORE5 * 8 / 10, 0, enmRoundType.ROUND_DOWN) + H0911, reader1("tb1_H0058"))

                    ' The first block combines the three computed groups with H1148 and H2148 from
                    ' HENY09F42. Its ZEI counterpart uses H1149 and H2149.
                    H_GOUKEI_BEFORE1 = H_KINGAKU_BEFORE + H1801 + H_KINGAKU_BEFORE2 + H0808 + H_KINGAKU_BEFORE5
                    H_GOUKEI_BEFORE2 = H_ZEI_BEFORE + H1802 + H_ZEI_BEFORE2 + H0809 + H_ZEI_BEFORE5

                    H_KINGAKU_BEFORE6 = If(reader1("tb1_入力フラグ04") = 0, H0931 - H0937, reader1("tb1_H0077"))
                    ' Unlike the earlier groups, the ZEI values for groups 6, 7 and 8 are taken
                    ' directly from a stored column and are not derived from the amount.
                    H_ZEI_BEFORE6 = If(reader1("tb1_入力フラグ04") = 0, H0933, reader1("tb1_H0078"))
                    H_KINGAKU_BEFORE7 = If(reader1("tb1_入力フラグ05") = 0, H1101 - H1107, reader1("tb1_H0097"))
                    H_ZEI_BEFORE7 = If(reader1("tb1_入力フラグ05") = 0, H1103, reader1("tb1_H0098"))
                    H_KINGAKU_BEFORE8 = If(reader1("tb1_入力フラグ06") = 0, H1301 - H1307, reader1("tb1_H0117"))
                    H_ZEI_BEFORE8 = If(reader1("tb1_入力フラグ06") = 0, H1303, reader1("tb1_H0118"))

                    ' The second block pairs the three groups above with H3148/H4148 on the
                    ' KINGAKU side and H3149/H4149 on the ZEI side.
                    H_GOUKEI_BEFORE3 = H_KINGAKU_BEFORE6 + H0948 + H_KINGAKU_BEFORE7 + H1117 + H_KINGAKU_BEFORE8
                    H_GOUKEI_BEFORE4 = H_ZEI_BEFORE6 + H0949 + H_ZEI_BEFORE7 + H1118 + H_ZEI_BEFORE8

                    H_KINGAKU_BEFORE9 = If(reader1("tb1_入力フラグ07") = 0, H1401 - H1407, reader1("tb1_H0137"))
                    ' The 8/10 part and the RPT_RATE part are each rounded to 0 places separately
                    ' and then added. For example, with an amount of 1001 and a rate of 0.1235,
                    ' 800.8 becomes 800 and 123.6235 becomes 123, giving 923, provided ROUND_DOWN
                    ' drops the fraction.
                    H_ZEI_BEFORE9 = If(reader1("tb1_入力フラグ07") = 0, _commonHelper.Round(H_KINGAKU_BEFORE9 * 8 / 10, 0, enmRoundType.ROUND_DOWN) + _commonHelper.Round(H_KINGAKU_BEFORE9 * RPT_RATE, 0, enmRoundType.ROUND_DOWN), reader1("tb1_H0138"))
                    H_KINGAKU_BEFORE10 = If(reader1("tb1_入力フラグ08") = 0, H1411 - H1417, reader1("tb1_H0147"))
                    ' This ZEI value is the sum of H0142 and H0146 and does not depend on
                    ' RPT_RATE.
                    H_ZEI_BEFORE10 = If(reader1("tb1_入力フラグ08") = 0, H1413 + H1419, reader1("tb1_H0148"))

                    ' The third block has no HENY09F42 lookups and is just the sum of the two
                    ' groups.
                    H_GOUKEI_BEFORE5 = H_KINGAKU_BEFORE9 + H_KINGAKU_BEFORE10
                    H_GOUKEI_BEFORE6 = H_ZEI_BEFORE9 + H_ZEI_BEFORE10

                    H_KINGAKU_BEFORE11 = If(reader1("tb1_入力フラグ09") = 0, H1601 - H1607, reader1("tb1_H0167"))
                    ' Here the amount is multiplied by the combined factor 0.8 + RPT_RATE and
                    ' rounded only once. With the same 1001 and 0.1235 as above, this gives
                    ' 924.4235, which becomes 924. That is one more than the separately rounded
                    ' total, so the two groups can differ on identical inputs.
                    H_ZEI_BEFORE11 = If(reader1("tb1_入力フラグ09") = 0, _commonHelper.Round(H_KINGAKU_BEFORE11 * (0.8 + RPT_RATE), 0, enmRoundType.ROUND_DOWN), reader1("tb1_H0168"))
                    H_KINGAKU_BEFORE12 = If(reader1("tb1_入力フラグ10") = 0, H1701 - H1707, reader1("tb1_H0177"))
                    H_ZEI_BEFORE12 = If(reader1("tb1_入力フラグ10") = 0, H1703 + H1709, reader1("tb1_H0178"))

                    H_GOUKEI_BEFORE7 = H_KINGAKU_BEFORE11 + H_KINGAKU_BEFORE12
                    H_GOUKEI_BEFORE8 = H_ZEI_BEFORE11 + H_ZEI_BEFORE12

                    ' The grand totals add the four block subtotals. Every group contributes to
                    ' them whether its value was recomputed or kept as stored.
                    H_GOUKEI_BEFORE9 = H_GOUKEI_BEFORE1 + H_GOUKEI_BEFORE3 + H_GOUKEI_BEFORE5 + H_GOUKEI_BEFORE7
                    H_GOUKEI_BEFORE10 = H_GOUKEI_BEFORE2 + H_GOUKEI_BEFORE4 + H_GOUKEI_BEFORE6 + H_GOUKEI_BEFORE8

                    'UPDATEステートメント
                    sql = "UPDATE HENY0914" & " SET "

                    ' RPT_RATE was already rounded to four places, so rounding it again here
                    ' writes the same value.
                    sql += " H0001 =  " & _commonHelper.Round(RPT_RATE, 4, enmRoundType.ROUND_OFF)
                    ' Each group's x3 column holds the first input minus the second, fourth and
                    ' fifth. For example, 5000 − 800 − 1200 − 300 gives 2700.
                    sql += ",H0013 =  " & (G1101 - G1105 - G1109 - G1106)
                    sql += ",H0017 =  " & H_KINGAKU_BEFORE
                    sql += ",H0018 =  " & H_ZEI_BEFORE

                    ' These HENY09F42 values (H1141, H1143, H1144, H1145) are written straight
                    ' into the UPDATE and are not kept in locals, because no other calculation
                    ' uses them.
                    sql += ",H0021 =  " & Refer2("HENY09F42", "H1141", "NENDO = '" & reader1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader1("tb1_TCD") & " And " & "HCD" & " = " & reader1("tb1_HCD"), "")
                    sql += ",H0022 =  " & G1108
                    sql += ",H0023 =  " & Refer2("HENY09F42", "H1143", "NENDO = '" & reader1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader1("tb1_TCD") & " And " & "HCD" & " = " & reader1("tb1_HCD"), "")
                    sql += ",H0024 =  " & Refer2("HENY09F42", "H1144", "NENDO = '" & reader1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader1("tb1_TCD") & " And " & "HCD" & " = " & reader1("tb1_HCD"), "")
                    sql += ",H0025 =  " & Refer2("HENY09F42", "H1145", "NENDO = '" & reader1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader1("tb1_TCD") & " And " & "HCD" & " = " & reader1("tb1_HCD"), "")
                    sql += ",H0026 =  " & G1104
                    sql += ",H0027 =  " & H1801
                    sql += ",H0028 =  " & H1802

                    sql += ",H0033 =  " & (H1803 - H1804 - H1805 - H1807)
                    sql += ",H0037 =  " & H_KINGAKU_BEFORE2
                    sql += ",H0038 =  " & H_ZEI_BEFORE2
                    sql += ",H0041 =  " & Refer2("HENY09F42", "H2141", "NENDO = '" & reader1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader1("tb1_TCD") & " And " & "HCD" & " = " & reader1("tb1_HCD"), "")
                    sql += ",H0042 =  " & H0802
                    sql += ",H0043 =  " & Refer2("HENY09F42", "H2143", "NENDO = '" & reader1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader1("tb1_TCD") & " And " & "HCD" & " = " & reader1("tb1_HCD"), "")
                    sql += ",H0044 =  " & Refer2("HENY09F42", "H2144", "NENDO = '" & reader1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader1("tb1_TCD") & " And " & "HCD" & " = " & reader1("tb1_HCD"), "")
                    sql += ",H0045 =  " & Refer2("HENY09F42", "H2145", "NENDO = '" & reader1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader1("tb1_TCD") & " And " & "HCD" & " = " & reader1("tb1_HCD"), "")
                    sql += ",H0046 =  " & H0806
                    sql += ",H0047 =  " & H0808
                    sql += ",H0048 =  " & H0809

                    sql += ",H0053 =  " & (H0901 - H0903 - H0907 - H0909)
                    sql += ",H0057 =  " & H_KINGAKU_BEFORE5
                    sql += ",H0058 =  " & H_ZEI_BEFORE5
                    sql += ",H0061 =  " & H_GOUKEI_BEFORE1
                    sql += ",H0062 =  " & H_GOUKEI_BEFORE2
                    ' For HCD 001 through 299 this combines the first two groups' lookups: (H1142
                    ' + H1146 − H1149) + (H2142 + H2146 − H2149). Every other HCD writes 0.
                    sql += ",H0063 =  " & If(reader1("tb1_HCD") >= "001" And reader1("tb1_HCD") <= "299",
                              ((G1108 + G1104 - H1802) + (H0802 + H0806 - H0809)), 0D)

                    sql += ",H0073 =  " & (H0931 - H0933 - H0937 - H0939)
                    sql += ",H0077 =  " & H_KINGAKU_BEFORE6
                    sql += ",H0078 =  " & H_ZEI_BEFORE6
                    sql += ",H0081 =  " & Refer2("HENY09F42", "H3141", "NENDO = '" & reader1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader1("tb1_TCD") & " And " & "HCD" & " = " & reader1("tb1_HCD"), "")
                    sql += ",H0082 =  " & H0942
                    sql += ",H0083 =  " & Refer2("HENY09F42", "H3143", "NENDO = '" & reader1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader1("tb1_TCD") & " And " & "HCD" & " = " & reader1("tb1_HCD"), "")
                    sql += ",H0084 =  " & Refer2("HENY09F42", "H3144", "NENDO = '" & reader1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader1("tb1_TCD") & " And " & "HCD" & " = " & reader1("tb1_HCD"), "")
                    sql += ",H0085 =  " & Refer2("HENY09F42", "H3145", "NENDO = '" & reader1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader1("tb1_TCD") & " And " & "HCD" & " = " & reader1("tb1_HCD"), "")
                    sql += ",H0087 =  " & H0948
                    sql += ",H0088 =  " & H0949

                    sql += ",H0093 =  " & (H1101 - H1103 - H1107 - H1109)
                    sql += ",H0097 =  " & H_KINGAKU_BEFORE7
                    sql += ",H0098 =  " & H_ZEI_BEFORE7
                    sql += ",H0101 =  " & Refer2("HENY09F42", "H4141", "NENDO = '" & reader1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader1("tb1_TCD") & " And " & "HCD" & " = " & reader1("tb1_HCD"), "")
                    sql += ",H0102 =  " & H1111
                    sql += ",H0103 =  " & Refer2("HENY09F42", "H4143", "NENDO = '" & reader1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader1("tb1_TCD") & " And " & "HCD" & " = " & reader1("tb1_HCD"), "")
                    sql += ",H0104 =  " & Refer2("HENY09F42", "H4144", "NENDO = '" & reader1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader1("tb1_TCD") & " And " & "HCD" & " = " & reader1("tb1_HCD"), "")
                    sql += ",H0105 =  " & Refer2("HENY09F42", "H4145", "NENDO = '" & reader1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader1("tb1_TCD") & " And " & "HCD" & " = " & reader1("tb1_HCD"), "")
                    sql += ",H0107 =  " & H1117
                    sql += ",H0108 =  " & H1118

                    sql += ",H0113 =  " & (H1301 - H1303 - H1307 - H1309)
                    sql += ",H0117 =  " & H_KINGAKU_BEFORE8
                    sql += ",H0118 =  " & H_ZEI_BEFORE8
                    sql += ",H0121 =  " & H_GOUKEI_BEFORE3
                    sql += ",H0122 =  " & H_GOUKEI_BEFORE4
                    ' The same banding as H0063, using this block's lookups: (H3142 − H3149) +
                    ' (H4142 − H4149) for HCD 001 through 299, and 0 for any other HCD.
                    sql += ",H0123 =  " & If(reader1("tb1_HCD") >= "001" And reader1("tb1_HCD") <= "299",
                              ((H0942 - H0949) + (H1111 - H1118)), 0D)

                    ' In these groups the fifth input is subtracted in the x3 column, while the
                    ' sixth (H0136, and H0166 below) is written back with the value that was just
                    ' read.
                    sql += ",H0133 =  " & (H1401 - H1403 - H1407 - H1408)
                    sql += ",H0136 =  " & H1409
                    sql += ",H0137 =  " & H_KINGAKU_BEFORE9
                    sql += ",H0138 =  " & H_ZEI_BEFORE9

                    sql += ",H0143 =  " & (H1411 - H1413 - H1417 - H1418)
                    sql += ",H0147 =  " & H_KINGAKU_BEFORE10
                    sql += ",H0148 =  " & H_ZEI_BEFORE10
                    sql += ",H0151 =  " & H_GOUKEI_BEFORE5
                    sql += ",H0152 =  " & H_GOUKEI_BEFORE6

                    sql += ",H0163 =  " & (H1601 - H1603 - H1607 - H1608)
                    sql += ",H0166 =  " & H1609
                    sql += ",H0167 =  " & H_KINGAKU_BEFORE11
                    ' H_ZEI_BEFORE11 is rounded down to 0 places again here, whereas the matching
                    ' H_ZEI_BEFORE9 is written as it is.
                    sql += ",H0168 =  " & _commonHelper.Round(H_ZEI_BEFORE11, 0, enmRoundType.ROUND_DOWN)

                    sql += ",H0173 =  " & (H1701 - H1703 - H1707 - H1708)
                    sql += ",H0177 =  " & H_KINGAKU_BEFORE12
                    sql += ",H0178 =  " & H_ZEI_BEFORE12
                    sql += ",H0181 =  " & H_GOUKEI_BEFORE7
                    sql += ",H0182 =  " & H_GOUKEI_BEFORE8

                    sql += ",H0191 =  " & H_GOUKEI_BEFORE9
                    sql += ",H0192 =  " & H_GOUKEI_BEFORE10
                    ' This is the ratio of the ZEI grand total to the KINGAKU grand total, rounded
                    ' down to four places. For example, 923 / 10000 gives 0.0923. A zero KINGAKU
                    ' total writes 0 instead of dividing.
                    sql += ",H0193 =  " & _commonHelper.Round(If(H_GOUKEI_BEFORE9 <> 0,
                                        H_GOUKEI_BEFORE10 / H_GOUKEI_BEFORE9, 0D), 4, enmRoundType.ROUND_DOWN)

                    ' PKSEQ identifies the row just read, so each UPDATE touches exactly that row.
                    sql += " where PKSEQ = " & reader1("tb1_PKSEQ") & ";"

                    ' The UPDATE runs before the next Read, so any rows updated before a failure
                    ' have already been written when the exception is thrown.
                    _database.ExecuteSql(sql)

                Loop
            End If

            ' This is reached only after every selected row has been updated, or immediately when
            ' the selection is empty.
            H0804更 = True

        Catch ex As Exception
            ' The message is prefixed with the function name, and the original exception is kept
            ' as the inner exception.
            Throw New Exception("H0804更 " & ex.Message, ex)
        Finally
            ' Disposing here releases the reader both after the loop ends and after any exception.
            If reader1 IsNot Nothing Then
                reader1.Dispose()
            End If
        End Try

    End Function

End Class
