' Recomputes the derived columns of HENY10113 rows for the current fiscal year and prefecture,
' then writes each row back. H0903更 selects rows for one insurer or for the insurers flagged in
' 保険者マスタ. For each row it fetches companion values from HENY101F32 and a rate from 基礎率 through
' Refer2, and derives block subtotals, skipping a block where its 入力フラグ is set. It then rolls the
' subtotals into grand totals and a ratio and issues one UPDATE per row keyed by PKSEQ. It relies
' on FiscalYear, PrefectureNumber, InsurerNumber, _database, _commonHelper and Refer2 from the
' rest of the partial class. Option Strict Off lets untyped reader values be assigned straight to
' Decimal and compared with 0.
Option Strict Off
Imports System.Data.Odbc

Partial Public Class ClsKousinH


    ''' <summary>
    ''' gikbn1 chooses the row set: 0 updates only rows whose HCD equals InsurerNumber, and 1
    ''' updates every row whose insurer has SEL = 1 in 保険者マスタ. Any other value matches no row, so
    ''' the method returns True without updating anything. Errors are rethrown with the method name
    ''' prepended.
    ''' </summary>
    Public Function H0903更(gikbn1 As Integer) As Boolean

        ' Declared outside the Try so the Finally block can dispose the reader whether or not the
        ' loop fails.
        Dim dr As OdbcDataReader = Nothing

        ' Becomes True only after every selected row has had its UPDATE executed.
        Dim ret As Boolean = False

        ' Each column is aliased with a tb1_ prefix, and the loop below reads values by these
        ' aliases, so a column added or renamed here must be matched there.
        Dim sql As String = "select "
        sql += " tb1.PKSEQ as tb1_PKSEQ"
        sql += ",tb1.NENDO as tb1_NENDO"
        sql += ",tb1.TUKI as tb1_TUKI"
        sql += ",tb1.TCD as tb1_TCD"
        sql += ",tb1.HCD as tb1_HCD"
        sql += ",tb1.DIV as tb1_DIV"
        sql += ",tb1.CHKKEY as tb1_CHKKEY"
        sql += ",tb1.H0001 as tb1_H0001"
        sql += ",tb1.H0011 as tb1_H0011"
        sql += ",tb1.H0012 as tb1_H0012"
        sql += ",tb1.H0013 as tb1_H0013"
        sql += ",tb1.H0014 as tb1_H0014"
        sql += ",tb1.H0015 as tb1_H0015"
        sql += ",tb1.H0016 as tb1_H0016"
        sql += ",tb1.H0017 as tb1_H0017"
        sql += ",tb1.H0018 as tb1_H0018"
        sql += ",tb1.H0021 as tb1_H0021"
        sql += ",tb1.H0022 as tb1_H0022"
        sql += ",tb1.H0023 as tb1_H0023"
        sql += ",tb1.H0024 as tb1_H0024"
        sql += ",tb1.H0025 as tb1_H0025"
        sql += ",tb1.H0026 as tb1_H0026"
        sql += ",tb1.H0027 as tb1_H0027"
        sql += ",tb1.H0028 as tb1_H0028"
        sql += ",tb1.H0031 as tb1_H0031"
        sql += ",tb1.H0032 as tb1_H0032"
        sql += ",tb1.H0033 as tb1_H0033"
        sql += ",tb1.H0034 as tb1_H0034"
        sql += ",tb1.H0035 as tb1_H0035"
        sql += ",tb1.H0036 as tb1_H0036"
        sql += ",tb1.H0037 as tb1_H0037"
        sql += ",tb1.H0038 as tb1_H0038"
        sql += ",tb1.H0041 as tb1_H0041"
        sql += ",tb1.H0042 as tb1_H0042"
        sql += ",tb1.H0043 as tb1_H0043"
        sql += ",tb1.H0044 as tb1_H0044"
        sql += ",tb1.H0045 as tb1_H0045"
        sql += ",tb1.H0046 as tb1_H0046"
        sql += ",tb1.H0047 as tb1_H0047"
        sql += ",tb1.H0048 as tb1_H0048"
        sql += ",tb1.H0051 as tb1_H0051"
        sql += ",tb1.H0052 as tb1_H0052"
        sql += ",tb1.H0053 as tb1_H0053"
        sql += ",tb1.H0054 as tb1_H0054"
        sql += ",tb1.H0055 as tb1_H0055"
        sql += ",tb1.H0056 as tb1_H0056"
        sql += ",tb1.H0057 as tb1_H0057"
        sql += ",tb1.H0058 as tb1_H0058"
        sql += ",tb1.H0061 as tb1_H0061"
        sql += ",tb1.H0062 as tb1_H0062"
        sql += ",tb1.H0071 as tb1_H0071"
        sql += ",tb1.H0072 as tb1_H0072"
        sql += ",tb1.H0073 as tb1_H0073"
        sql += ",tb1.H0074 as tb1_H0074"
        sql += ",tb1.H0075 as tb1_H0075"
        sql += ",tb1.H0077 as tb1_H0077"
        sql += ",tb1.H0078 as tb1_H0078"
        sql += ",tb1.H0081 as tb1_H0081"
        sql += ",tb1.H0082 as tb1_H0082"
        sql += ",tb1.H0083 as tb1_H0083"
        sql += ",tb1.H0084 as tb1_H0084"
        sql += ",tb1.H0085 as tb1_H0085"
        sql += ",tb1.H0087 as tb1_H0087"
        sql += ",tb1.H0088 as tb1_H0088"
        sql += ",tb1.H0091 as tb1_H0091"
        sql += ",tb1.H0092 as tb1_H0092"
        sql += ",tb1.H0093 as tb1_H0093"
        sql += ",tb1.H0094 as tb1_H0094"
        sql += ",tb1.H0095 as tb1_H0095"
        sql += ",tb1.H0097 as tb1_H0097"
        sql += ",tb1.H0098 as tb1_H0098"
        sql += ",tb1.H0101 as tb1_H0101"
        sql += ",tb1.H0102 as tb1_H0102"
        sql += ",tb1.H0103 as tb1_H0103"
        sql += ",tb1.H0104 as tb1_H0104"
        sql += ",tb1.H0105 as tb1_H0105"
        sql += ",tb1.H0107 as tb1_H0107"
        sql += ",tb1.H0108 as tb1_H0108"
        sql += ",tb1.H0111 as tb1_H0111"
        sql += ",tb1.H0112 as tb1_H0112"
        sql += ",tb1.H0113 as tb1_H0113"
        sql += ",tb1.H0114 as tb1_H0114"
        sql += ",tb1.H0115 as tb1_H0115"
        sql += ",tb1.H0117 as tb1_H0117"
        sql += ",tb1.H0118 as tb1_H0118"
        sql += ",tb1.H0121 as tb1_H0121"
        sql += ",tb1.H0122 as tb1_H0122"
        sql += ",tb1.H0131 as tb1_H0131"
        sql += ",tb1.H0132 as tb1_H0132"
        sql += ",tb1.H0133 as tb1_H0133"
        sql += ",tb1.H0134 as tb1_H0134"
        sql += ",tb1.H0135 as tb1_H0135"
        sql += ",tb1.H0136 as tb1_H0136"
        sql += ",tb1.H0137 as tb1_H0137"
        sql += ",tb1.H0138 as tb1_H0138"
        sql += ",tb1.H0141 as tb1_H0141"
        sql += ",tb1.H0142 as tb1_H0142"
        sql += ",tb1.H0143 as tb1_H0143"
        sql += ",tb1.H0144 as tb1_H0144"
        sql += ",tb1.H0145 as tb1_H0145"
        sql += ",tb1.H0146 as tb1_H0146"
        sql += ",tb1.H0147 as tb1_H0147"
        sql += ",tb1.H0148 as tb1_H0148"
        sql += ",tb1.H0151 as tb1_H0151"
        sql += ",tb1.H0152 as tb1_H0152"
        sql += ",tb1.H0161 as tb1_H0161"
        sql += ",tb1.H0162 as tb1_H0162"
        sql += ",tb1.H0163 as tb1_H0163"
        sql += ",tb1.H0164 as tb1_H0164"
        sql += ",tb1.H0165 as tb1_H0165"
        sql += ",tb1.H0166 as tb1_H0166"
        sql += ",tb1.H0167 as tb1_H0167"
        sql += ",tb1.H0168 as tb1_H0168"
        sql += ",tb1.H0171 as tb1_H0171"
        sql += ",tb1.H0172 as tb1_H0172"
        sql += ",tb1.H0173 as tb1_H0173"
        sql += ",tb1.H0174 as tb1_H0174"
        sql += ",tb1.H0175 as tb1_H0175"
        sql += ",tb1.H0176 as tb1_H0176"
        sql += ",tb1.H0177 as tb1_H0177"
        sql += ",tb1.H0178 as tb1_H0178"
        sql += ",tb1.H0181 as tb1_H0181"
        sql += ",tb1.H0182 as tb1_H0182"
        sql += ",tb1.H0191 as tb1_H0191"
        sql += ",tb1.H0192 as tb1_H0192"
        sql += ",tb1.H0193 as tb1_H0193"
        ' 入力フラグ01 to 入力フラグ10 each guard one block below. When a flag is 0 that block's values are
        ' recalculated; otherwise the stored values of the row are kept and passed on into the
        ' totals.
        sql += ",tb1.入力フラグ01 as tb1_入力フラグ01"
        sql += ",tb1.入力フラグ02 as tb1_入力フラグ02"
        sql += ",tb1.入力フラグ03 as tb1_入力フラグ03"
        sql += ",tb1.入力フラグ04 as tb1_入力フラグ04"
        sql += ",tb1.入力フラグ05 as tb1_入力フラグ05"
        sql += ",tb1.入力フラグ06 as tb1_入力フラグ06"
        sql += ",tb1.入力フラグ07 as tb1_入力フラグ07"
        sql += ",tb1.入力フラグ08 as tb1_入力フラグ08"
        sql += ",tb1.入力フラグ09 as tb1_入力フラグ09"
        sql += ",tb1.入力フラグ10 as tb1_入力フラグ10"
        sql += " from HENY10113 as tb1"
        ' NENDO is compared as quoted text, while TCD and HCD are compared as bare numbers.
        sql += "  where tb1.NENDO =  '" & FiscalYear & "' " ' KEY項目
        sql += " and  tb1.TCD =  " & PrefectureNumber.ToString() & " " ' KEY項目
        ' The gikbn1 literal is embedded in both OR branches, so exactly one branch can be true.
        ' With gikbn1 = 1, "HCD = n and 1 = 0" fails, and the row qualifies only if its master SEL
        ' is 1.
        sql += " and  ((tb1.HCD =  " & InsurerNumber.ToString() & " "
        sql += " and   " & gikbn1.ToString() & " = 0) or ( "
        ' The scalar subquery looks up the master row with the same TCD and HCD. If no master row
        ' exists it yields NULL, which fails the "= 1" test, so that row is not selected.
        sql += "(select SEL from 保険者マスタ where " & " TCD = tb1.TCD "
        sql += " and  HCD = tb1.HCD) "
        sql += " = 1 " & " and   " & gikbn1.ToString() & "= 1))"
        ' Applies in both modes: rows with an HCD outside 300 to 887 are never updated, even when
        ' InsurerNumber or SEL would select them.
        sql += " and  tb1.HCD between 300 and 887 "

        Try

            dr = _database.ExecuteSql2(sql)

            ' With no matching rows the loop is skipped and the method still reports success.
            If dr.HasRows = True Then

                While dr.Read() = True

                    ' Values are converted directly from the reader, so a NULL in any of these
                    ' columns raises a conversion error, which the Catch below wraps.
                    Dim H0011 As Decimal = dr("tb1_H0011")
                    Dim H0012 As Decimal = dr("tb1_H0012")
                    Dim H0014 As Decimal = dr("tb1_H0014")
                    Dim H0015 As Decimal = dr("tb1_H0015")
                    Dim H0016 As Decimal = dr("tb1_H0016")
                    ' Zero placeholders; every one of them is overwritten by the calculations
                    ' further down.
                    Dim H0017 As Decimal = 0
                    Dim H0018 As Decimal = 0
                    Dim H0013 As Decimal = 0
                    Dim H1149 As Decimal = 0
                    Dim H1148 As Decimal = 0


                    ' Refer2 fetches one HENY101F32 column for the current row's NENDO, TCD and
                    ' HCD. H1148 and H1149 feed the first group totals H0061 and H0062 and are
                    ' also stored as H0027 and H0028.
                    H1148 = Refer2("HENY101F32", "H1148",
                                      "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    H1149 = Refer2("HENY101F32", "H1149",
                                     "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")

                    Dim H0031 As Decimal = dr("tb1_H0031")
                    Dim H0032 As Decimal = dr("tb1_H0032")
                    Dim H0034 As Decimal = dr("tb1_H0034")
                    Dim H0035 As Decimal = dr("tb1_H0035")
                    Dim H0036 As Decimal = dr("tb1_H0036")
                    Dim H0037 As Decimal = 0
                    Dim H0038 As Decimal = 0
                    Dim H0033 As Decimal = 0
                    Dim H2149 As Decimal = 0
                    Dim H2148 As Decimal = 0


                    ' H2148 and H2149 are added into H0061 and H0062 alongside the block 1 to 3
                    ' values, and are stored as H0047 and H0048.
                    H2148 = Refer2("HENY101F32", "H2148",
                                      "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    H2149 = Refer2("HENY101F32", "H2149",
                                     "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")

                    Dim H0051 As Decimal = dr("tb1_H0051")
                    Dim H0052 As Decimal = dr("tb1_H0052")
                    Dim H0054 As Decimal = dr("tb1_H0054")
                    Dim H0055 As Decimal = dr("tb1_H0055")
                    Dim H0056 As Decimal = dr("tb1_H0056")
                    Dim H0057 As Decimal = 0
                    Dim H0058 As Decimal = 0
                    Dim H0053 As Decimal = 0
                    Dim H0061 As Decimal = 0
                    Dim H0062 As Decimal = 0
                    Dim H0071 As Decimal = dr("tb1_H0071")
                    Dim H0072 As Decimal = dr("tb1_H0072")
                    Dim H0074 As Decimal = dr("tb1_H0074")
                    Dim H0075 As Decimal = dr("tb1_H0075")
                    Dim H0077 As Decimal = 0
                    Dim H0078 As Decimal = 0
                    Dim H0073 As Decimal = 0
                    Dim H3149 As Decimal = 0
                    Dim H3148 As Decimal = 0


                    ' H3148 and H3149 feed the second group totals H0121 and H0122 and are stored
                    ' as H0087 and H0088.
                    H3148 = Refer2("HENY101F32", "H3148",
                                      "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    H3149 = Refer2("HENY101F32", "H3149",
                                     "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")

                    Dim H0091 As Decimal = dr("tb1_H0091")
                    Dim H0092 As Decimal = dr("tb1_H0092")
                    Dim H0094 As Decimal = dr("tb1_H0094")
                    Dim H0095 As Decimal = dr("tb1_H0095")
                    Dim H0097 As Decimal = 0
                    Dim H0098 As Decimal = 0
                    Dim H0093 As Decimal = 0
                    Dim H4149 As Decimal = 0
                    Dim H4148 As Decimal = 0


                    ' H4148 and H4149 also feed H0121 and H0122 and are stored as H0107 and H0108.
                    H4148 = Refer2("HENY101F32", "H4148",
                                      "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    H4149 = Refer2("HENY101F32", "H4149",
                                     "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")

                    Dim H0111 As Decimal = dr("tb1_H0111")
                    Dim H0112 As Decimal = dr("tb1_H0112")
                    Dim H0114 As Decimal = dr("tb1_H0114")
                    Dim H0115 As Decimal = dr("tb1_H0115")
                    Dim H0117 As Decimal = 0
                    Dim H0118 As Decimal = 0
                    Dim H0113 As Decimal = 0
                    Dim H0121 As Decimal = 0
                    Dim H0122 As Decimal = 0
                    Dim H0131 As Decimal = dr("tb1_H0131")
                    Dim H0132 As Decimal = dr("tb1_H0132")
                    Dim H0134 As Decimal = dr("tb1_H0134")
                    Dim H0135 As Decimal = dr("tb1_H0135")
                    Dim H0136 As Decimal = dr("tb1_H0136")
                    Dim H0137 As Decimal = 0
                    Dim H0138 As Decimal = 0
                    Dim H0133 As Decimal = 0
                    Dim H0141 As Decimal = dr("tb1_H0141")
                    Dim H0142 As Decimal = dr("tb1_H0142")
                    Dim H0144 As Decimal = dr("tb1_H0144")
                    Dim H0145 As Decimal = dr("tb1_H0145")
                    Dim H0146 As Decimal = dr("tb1_H0146")
                    Dim H0147 As Decimal = 0
                    Dim H0148 As Decimal = 0
                    Dim H0143 As Decimal = 0
                    Dim H0151 As Decimal = 0
                    Dim H0152 As Decimal = 0
                    Dim H0161 As Decimal = dr("tb1_H0161")
                    Dim H0162 As Decimal = dr("tb1_H0162")
                    Dim H0164 As Decimal = dr("tb1_H0164")
                    Dim H0165 As Decimal = dr("tb1_H0165")
                    Dim H0166 As Decimal = dr("tb1_H0166")
                    Dim H0167 As Decimal = 0
                    Dim H0168 As Decimal = 0
                    Dim H0163 As Decimal = 0
                    Dim H0171 As Decimal = dr("tb1_H0171")
                    Dim H0172 As Decimal = dr("tb1_H0172")
                    Dim H0174 As Decimal = dr("tb1_H0174")
                    Dim H0175 As Decimal = dr("tb1_H0175")
                    Dim H0176 As Decimal = dr("tb1_H0176")
                    Dim H0177 As Decimal = 0
                    Dim H0178 As Decimal = 0
                    Dim H0181 As Decimal = 0
                    Dim H0182 As Decimal = 0
                    Dim H0173 As Decimal = 0
                    Dim H0193 As Decimal = 0
                    Dim H0192 As Decimal = 0
                    Dim H0191 As Decimal = 0

                    ' The rate is taken from 基礎率 for FiscalYear and 区分コード 05 and rounded to four
                    ' decimal places. It does not depend on the row but is looked up again for
                    ' every row. It drives H0138 and H0168 and is saved as H0001.
                    Dim 率 As Decimal = _commonHelper.Round(Refer2("基礎率", "率", "年度 = '" & FiscalYear & "' And 区分コード = 05", ""), 4, enmRoundType.ROUND_OFF)


                    ' The remainder is always recomputed, even when 入力フラグ01 is set. For example,
                    ' H0011 = 1000, H0012 = 200, H0014 = 100 and H0015 = 50 give 650. With the
                    ' flag at 0, the same inputs give H0017 = 900 and H0018 = 200 + H0016.
                    H0013 = H0011 - H0012 - H0014 - H0015
                    H0017 = If(dr("tb1_入力フラグ01") = 0, H0011 - H0014, dr("tb1_H0017"))
                    H0018 = If(dr("tb1_入力フラグ01") = 0, H0012 + H0016, dr("tb1_H0018"))

                    H0033 = H0031 - H0032 - H0034 - H0035
                    H0037 = If(dr("tb1_入力フラグ02") = 0, H0031 - H0034, dr("tb1_H0037"))
                    ' 70% of H0037 is rounded down to a whole number and H0036 is added. For
                    ' example, H0037 = 1005 gives 703.5, which becomes 703, plus H0036.
                    H0038 = If(dr("tb1_入力フラグ02") = 0,
                        _commonHelper.Round(H0037 * 7 / 10, 0, enmRoundType.ROUND_DOWN) + H0036,
                        dr("tb1_H0038"))

                    ' Block 3 repeats block 2's pattern under 入力フラグ03.
                    H0053 = H0051 - H0052 - H0054 - H0055
                    H0057 = If(dr("tb1_入力フラグ03") = 0, H0051 - H0054, dr("tb1_H0057"))
                    H0058 = If(dr("tb1_入力フラグ03") = 0,
                    _commonHelper.Round(H0057 * 7 / 10, 0, enmRoundType.ROUND_DOWN) + H0056,
                    dr("tb1_H0058"))

                    ' These sums must run after blocks 1 to 3 so that values kept under a set flag
                    ' flow into the totals as well. They mix the calculated columns with the
                    ' HENY101F32 lookups.
                    H0061 = H0017 + H1148 + H0037 + H2148 + H0057
                    H0062 = H0018 + H1149 + H0038 + H2149 + H0058

                    ' Blocks 4 to 6 have no rounding step: the second value is simply H0072, H0092
                    ' or H0112, with nothing added.
                    H0073 = H0071 - H0072 - H0074 - H0075
                    H0077 = If(dr("tb1_入力フラグ04") = 0, H0071 - H0074, dr("tb1_H0077"))
                    H0078 = If(dr("tb1_入力フラグ04") = 0, H0072, dr("tb1_H0078"))

                    H0093 = H0091 - H0092 - H0094 - H0095
                    H0097 = If(dr("tb1_入力フラグ05") = 0, H0091 - H0094, dr("tb1_H0097"))
                    H0098 = If(dr("tb1_入力フラグ05") = 0, H0092, dr("tb1_H0098"))

                    H0113 = H0111 - H0112 - H0114 - H0115
                    H0117 = If(dr("tb1_入力フラグ06") = 0, H0111 - H0114, dr("tb1_H0117"))
                    H0118 = If(dr("tb1_入力フラグ06") = 0, H0112, dr("tb1_H0118"))
                    ' Second group totals, built like H0061 and H0062 from blocks 4 to 6 and the
                    ' H3 and H4 lookups.
                    H0121 = H0077 + H3148 + H0097 + H4148 + H0117
                    H0122 = H0078 + H3149 + H0098 + H4149 + H0118

                    H0133 = H0131 - H0132 - H0134 - H0135
                    H0137 = If(dr("tb1_入力フラグ07") = 0, H0131 - H0134, dr("tb1_H0137"))
                    ' Each part is rounded down on its own before the two are added. For example,
                    ' H0137 = 1000 and a rate of 0.1234 give 700 + 123 = 823.
                    H0138 = If(dr("tb1_入力フラグ07") = 0,
                    _commonHelper.Round(H0137 * 7 / 10, 0, enmRoundType.ROUND_DOWN) + _commonHelper.Round(H0137 * 率, 0, enmRoundType.ROUND_DOWN),
                    dr("tb1_H0138"))
                    H0143 = H0141 - H0142 - H0144 - H0145
                    H0147 = If(dr("tb1_入力フラグ08") = 0, H0141 - H0144, dr("tb1_H0147"))
                    H0148 = If(dr("tb1_入力フラグ08") = 0, H0142 + H0146, dr("tb1_H0148"))
                    ' The third group totals add block 7 and block 8 only; no HENY101F32 values
                    ' are included.
                    H0151 = H0137 + H0147
                    H0152 = H0138 + H0148

                    H0163 = H0161 - H0162 - H0164 - H0165
                    H0167 = If(dr("tb1_入力フラグ09") = 0, H0161 - H0164, dr("tb1_H0167"))
                    ' Unlike H0138, this rounds once, on the combined factor. For H0167 = 15 and a
                    ' rate of 0.05, this gives 15 × 0.75 = 11.25, which becomes 11, whereas
                    ' H0138's method would give 10 + 0 = 10. Because 0.7 is a Double literal, the
                    ' product is evaluated as Double.
                    H0168 = If(dr("tb1_入力フラグ09") = 0, _commonHelper.Round(H0167 * (0.7 + 率), 0, enmRoundType.ROUND_DOWN), dr("tb1_H0168"))
                    H0173 = H0171 - H0172 - H0174 - H0175
                    H0177 = If(dr("tb1_入力フラグ10") = 0, H0171 - H0174, dr("tb1_H0177"))
                    H0178 = If(dr("tb1_入力フラグ10") = 0, H0172 + H0176, dr("tb1_H0178"))
                    ' The fourth group totals add blocks 9 and 10.
                    H0181 = H0167 + H0177
                    H0182 = H0168 + H0178
                    ' The grand totals add the four group subtotals, so every earlier override or
                    ' lookup reaches these values.
                    H0191 = H0061 + H0121 + H0151 + H0181
                    H0192 = H0062 + H0122 + H0152 + H0182
                    ' A zero denominator stores 0 instead of dividing. For example, H0192 = 823
                    ' and H0191 = 1000 give 0.823.
                    H0193 = If(H0191 = 0, 0, H0192 / H0191)

                    ' The sql variable is reused for the UPDATE. The SELECT text is no longer
                    ' needed once the reader is open.
                    sql = "UPDATE HENY10113 SET "

                    ' The rate is already rounded to four places, so this second rounding leaves
                    ' it unchanged.
                    sql += " H0001 =  " & _commonHelper.Round(率, 4, enmRoundType.ROUND_OFF)
                    sql += ",H0013 =  " & H0013
                    sql += ",H0017 =  " & H0017
                    sql += ",H0018 =  " & H0018
                    ' H0021 to H0026 are copied directly from HENY101F32 columns H1141 to H1146,
                    ' with a separate lookup for each value of each row.
                    sql += ",H0021 =  " & Refer2("HENY101F32", "H1141",
                                      "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    sql += ",H0022 =  " & Refer2("HENY101F32", "H1142",
                                      "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    sql += ",H0023 =  " & Refer2("HENY101F32", "H1143",
                                      "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    sql += ",H0024 =  " & Refer2("HENY101F32", "H1144",
                                      "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    sql += ",H0025 =  " & Refer2("HENY101F32", "H1145",
                                      "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    sql += ",H0026 =  " & Refer2("HENY101F32", "H1146",
                                      "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    sql += ",H0027 =  " & H1148
                    sql += ",H0028 =  " & H1149
                    sql += ",H0033 =  " & H0033
                    sql += ",H0037 =  " & H0037
                    sql += ",H0038 =  " & H0038
                    ' H0041 to H0046 come from H2141 to H2146 in the same way.
                    sql += ",H0041 =  " & Refer2("HENY101F32", "H2141",
                                      "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    sql += ",H0042 =  " & Refer2("HENY101F32", "H2142",
                                      "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    sql += ",H0043 =  " & Refer2("HENY101F32", "H2143",
                                      "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    sql += ",H0044 =  " & Refer2("HENY101F32", "H2144",
                                      "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    sql += ",H0045 =  " & Refer2("HENY101F32", "H2145",
                                      "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    sql += ",H0046 =  " & Refer2("HENY101F32", "H2146",
                                      "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    sql += ",H0047 =  " & H2148
                    sql += ",H0048 =  " & H2149
                    sql += ",H0053 =  " & H0053
                    sql += ",H0057 =  " & H0057
                    sql += ",H0058 =  " & H0058
                    sql += ",H0061 =  " & H0061
                    sql += ",H0062 =  " & H0062
                    sql += ",H0073 =  " & H0073
                    sql += ",H0077 =  " & H0077
                    sql += ",H0078 =  " & H0078
                    ' The third and fourth blocks copy only five lookups each, H3141 to H3145 and
                    ' H4141 to H4145, into H0081 to H0085 and H0101 to H0105.
                    sql += ",H0081 =  " & Refer2("HENY101F32", "H3141",
                                      "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    sql += ",H0082 =  " & Refer2("HENY101F32", "H3142",
                                      "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    sql += ",H0083 =  " & Refer2("HENY101F32", "H3143",
                                      "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    sql += ",H0084 =  " & Refer2("HENY101F32", "H3144",
                                      "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    sql += ",H0085 =  " & Refer2("HENY101F32", "H3145",
                                      "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    sql += ",H0087 =  " & H3148
                    sql += ",H0088 =  " & H3149
                    sql += ",H0093 =  " & H0093
                    sql += ",H0097 =  " & H0097
                    sql += ",H0098 =  " & H0098
                    sql += ",H0101 =  " & Refer2("HENY101F32", "H4141",
                                      "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    sql += ",H0102 =  " & Refer2("HENY101F32", "H4142",
                                      "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    sql += ",H0103 =  " & Refer2("HENY101F32", "H4143",
                                      "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    sql += ",H0104 =  " & Refer2("HENY101F32", "H4144",
                                      "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    sql += ",H0105 =  " & Refer2("HENY101F32", "H4145",
                                      "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    sql += ",H0107 =  " & H4148
                    sql += ",H0108 =  " & H4149
                    sql += ",H0113 =  " & H0113
                    sql += ",H0117 =  " & H0117
                    sql += ",H0118 =  " & H0118
                    sql += ",H0121 =  " & H0121
                    sql += ",H0122 =  " & H0122
                    sql += ",H0133 =  " & H0133
                    sql += ",H0137 =  " & H0137
                    sql += ",H0138 =  " & H0138
                    sql += ",H0143 =  " & H0143
                    sql += ",H0147 =  " & H0147
                    sql += ",H0148 =  " & H0148
                    sql += ",H0151 =  " & H0151
                    sql += ",H0152 =  " & H0152
                    sql += ",H0163 =  " & H0163
                    sql += ",H0167 =  " & H0167
                    ' When 入力フラグ09 is 0, H0168 is already a whole number, so this rounding changes
                    ' only a kept stored value that has a fraction.
                    sql += ",H0168 =  " & _commonHelper.Round(H0168, 0, enmRoundType.ROUND_DOWN)
                    sql += ",H0173 =  " & H0173
                    sql += ",H0177 =  " & H0177
                    sql += ",H0178 =  " & H0178
                    sql += ",H0181 =  " & H0181
                    sql += ",H0182 =  " & H0182
                    sql += ",H0191 =  " & H0191
                    sql += ",H0192 =  " & H0192
                    ' The ratio is rounded down to four places; for example, 0.82345 is stored as
                    ' 0.8234.
                    sql += ",H0193 =  " & _commonHelper.Round(H0193, 4, enmRoundType.ROUND_DOWN)

                    ' PKSEQ from the current reader row limits the UPDATE to that single record.
                    sql += " where PKSEQ = " & dr("tb1_PKSEQ") & ";"

                    ' Each row is written as soon as it is calculated, while the reader is still
                    ' positioned on it.
                    _database.ExecuteSql(sql)

                End While

            End If

            ret = True
        Catch ex As Exception
            ' The original exception is kept as InnerException, and its message is prefixed with
            ' the method name.
            Throw New Exception("H0903更 " + ex.Message, ex)
        Finally
            ' The reader is released on both the success path and the failure path.
            If dr IsNot Nothing Then dr.Dispose()
        End Try

        Return ret
    End Function


End Class
