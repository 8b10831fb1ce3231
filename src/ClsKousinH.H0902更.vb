' Recalculates the derived columns of HENY10112 rows selected by fiscal year, prefecture number
' and insurer code, then writes the results back one row at a time. Each selected row is read
' through an ODBC reader. Extra amounts are pulled from HENY101F22 and HENY102F22 with Refer2, and
' a rate comes from the 基礎率 table. Subtotals and grand totals are computed, and each row's values
' are saved with an UPDATE keyed on PKSEQ. The reader stays open for the whole loop, so each
' UPDATE runs while rows of the same table are still being read.
Imports System.Data.Odbc

Partial Public Class ClsKousinH
    ''' <summary>
    ''' gikbn1 selects the row set. With 0, only rows whose HCD equals InsurerNumber are used. With
    ''' 1, rows are used for every HCD whose 保険者マスタ entry has SEL = 1. Any other value matches
    ''' neither branch, so no rows are read and the method still returns True. The result is True
    ''' after all rows are processed; on any failure an exception is thrown instead of returning
    ''' False.
    ''' </summary>
    Public Function H0902更(ByVal gikbn1 As Integer) As Boolean

        ' Starts as Nothing so the Finally block can tell whether ExecuteSql2 ever returned a
        ' reader before disposing it.
        Dim OdbcDr As OdbcDataReader = Nothing
        Dim LSQL As String
        Dim USQL As String
        ' The result stays False until the loop ends. Because the Catch block rethrows, the caller
        ' sees either True or an exception, never False.
        H0902更 = False

        ' Every column is aliased with a tb1_ prefix, and the loop reads fields only by these
        ' alias names. Renaming a column here means changing every OdbcDr("tb1_...") lookup below
        ' to match.
        LSQL = "select "

        LSQL += " tb1.PKSEQ as tb1_PKSEQ"
        LSQL += ",tb1.NENDO as tb1_NENDO"
        LSQL += ",tb1.TUKI as tb1_TUKI"
        LSQL += ",tb1.TCD as tb1_TCD"
        LSQL += ",tb1.HCD as tb1_HCD"
        LSQL += ",tb1.DIV as tb1_DIV"
        LSQL += ",tb1.CHKKEY as tb1_CHKKEY"
        LSQL += ",tb1.H0001 as tb1_H0001"
        LSQL += ",tb1.H0011 as tb1_H0011"
        LSQL += ",tb1.H0012 as tb1_H0012"
        LSQL += ",tb1.H0013 as tb1_H0013"
        LSQL += ",tb1.H0014 as tb1_H0014"
        LSQL += ",tb1.H0015 as tb1_H0015"
        LSQL += ",tb1.H0016 as tb1_H0016"
        LSQL += ",tb1.H0017 as tb1_H0017"
        LSQL += ",tb1.H0018 as tb1_H0018"
        LSQL += ",tb1.H0021 as tb1_H0021"
        LSQL += ",tb1.H0022 as tb1_H0022"
        LSQL += ",tb1.H0023 as tb1_H0023"
        LSQL += ",tb1.H0024 as tb1_H0024"
        LSQL += ",tb1.H0025 as tb1_H0025"
        LSQL += ",tb1.H0026 as tb1_H0026"
        LSQL += ",tb1.H0027 as tb1_H0027"
        LSQL += ",tb1.H0028 as tb1_H0028"
        LSQL += ",tb1.H0031 as tb1_H0031"
        LSQL += ",tb1.H0032 as tb1_H0032"
        LSQL += ",tb1.H0033 as tb1_H0033"
        LSQL += ",tb1.H0034 as tb1_H0034"
        LSQL += ",tb1.H0035 as tb1_H0035"
        LSQL += ",tb1.H0036 as tb1_H0036"
        LSQL += ",tb1.H0037 as tb1_H0037"
        LSQL += ",tb1.H0038 as tb1_H0038"
        LSQL += ",tb1.H0041 as tb1_H0041"
        LSQL += ",tb1.H0042 as tb1_H0042"
        LSQL += ",tb1.H0043 as tb1_H0043"
        LSQL += ",tb1.H0044 as tb1_H0044"
        LSQL += ",tb1.H0045 as tb1_H0045"
        LSQL += ",tb1.H0046 as tb1_H0046"
        LSQL += ",tb1.H0047 as tb1_H0047"
        LSQL += ",tb1.H0048 as tb1_H0048"
        LSQL += ",tb1.H0051 as tb1_H0051"
        LSQL += ",tb1.H0052 as tb1_H0052"
        LSQL += ",tb1.H0053 as tb1_H0053"
        LSQL += ",tb1.H0054 as tb1_H0054"
        LSQL += ",tb1.H0055 as tb1_H0055"
        LSQL += ",tb1.H0056 as tb1_H0056"
        LSQL += ",tb1.H0057 as tb1_H0057"
        LSQL += ",tb1.H0058 as tb1_H0058"
        LSQL += ",tb1.H0061 as tb1_H0061"
        LSQL += ",tb1.H0062 as tb1_H0062"
        LSQL += ",tb1.H0071 as tb1_H0071"
        LSQL += ",tb1.H0072 as tb1_H0072"
        LSQL += ",tb1.H0073 as tb1_H0073"
        LSQL += ",tb1.H0074 as tb1_H0074"
        LSQL += ",tb1.H0075 as tb1_H0075"
        LSQL += ",tb1.H0077 as tb1_H0077"
        LSQL += ",tb1.H0078 as tb1_H0078"
        LSQL += ",tb1.H0081 as tb1_H0081"
        LSQL += ",tb1.H0082 as tb1_H0082"
        LSQL += ",tb1.H0083 as tb1_H0083"
        LSQL += ",tb1.H0084 as tb1_H0084"
        LSQL += ",tb1.H0085 as tb1_H0085"
        LSQL += ",tb1.H0087 as tb1_H0087"
        LSQL += ",tb1.H0088 as tb1_H0088"
        LSQL += ",tb1.H0091 as tb1_H0091"
        LSQL += ",tb1.H0092 as tb1_H0092"
        LSQL += ",tb1.H0093 as tb1_H0093"
        LSQL += ",tb1.H0094 as tb1_H0094"
        LSQL += ",tb1.H0095 as tb1_H0095"
        LSQL += ",tb1.H0097 as tb1_H0097"
        LSQL += ",tb1.H0098 as tb1_H0098"
        LSQL += ",tb1.H0101 as tb1_H0101"
        LSQL += ",tb1.H0102 as tb1_H0102"
        LSQL += ",tb1.H0103 as tb1_H0103"
        LSQL += ",tb1.H0104 as tb1_H0104"
        LSQL += ",tb1.H0105 as tb1_H0105"
        LSQL += ",tb1.H0107 as tb1_H0107"
        LSQL += ",tb1.H0108 as tb1_H0108"
        LSQL += ",tb1.H0111 as tb1_H0111"
        LSQL += ",tb1.H0112 as tb1_H0112"
        LSQL += ",tb1.H0113 as tb1_H0113"
        LSQL += ",tb1.H0114 as tb1_H0114"
        LSQL += ",tb1.H0115 as tb1_H0115"
        LSQL += ",tb1.H0117 as tb1_H0117"
        LSQL += ",tb1.H0118 as tb1_H0118"
        LSQL += ",tb1.H0121 as tb1_H0121"
        LSQL += ",tb1.H0122 as tb1_H0122"
        LSQL += ",tb1.H0131 as tb1_H0131"
        LSQL += ",tb1.H0132 as tb1_H0132"
        LSQL += ",tb1.H0133 as tb1_H0133"
        LSQL += ",tb1.H0134 as tb1_H0134"
        LSQL += ",tb1.H0135 as tb1_H0135"
        LSQL += ",tb1.H0136 as tb1_H0136"
        LSQL += ",tb1.H0137 as tb1_H0137"
        LSQL += ",tb1.H0138 as tb1_H0138"
        LSQL += ",tb1.H0141 as tb1_H0141"
        LSQL += ",tb1.H0142 as tb1_H0142"
        LSQL += ",tb1.H0143 as tb1_H0143"
        LSQL += ",tb1.H0144 as tb1_H0144"
        LSQL += ",tb1.H0145 as tb1_H0145"
        LSQL += ",tb1.H0146 as tb1_H0146"
        LSQL += ",tb1.H0147 as tb1_H0147"
        LSQL += ",tb1.H0148 as tb1_H0148"
        LSQL += ",tb1.H0151 as tb1_H0151"
        LSQL += ",tb1.H0152 as tb1_H0152"
        LSQL += ",tb1.H0161 as tb1_H0161"
        LSQL += ",tb1.H0162 as tb1_H0162"
        LSQL += ",tb1.H0163 as tb1_H0163"
        LSQL += ",tb1.H0164 as tb1_H0164"
        LSQL += ",tb1.H0165 as tb1_H0165"
        LSQL += ",tb1.H0166 as tb1_H0166"
        LSQL += ",tb1.H0167 as tb1_H0167"
        LSQL += ",tb1.H0168 as tb1_H0168"
        LSQL += ",tb1.H0171 as tb1_H0171"
        LSQL += ",tb1.H0172 as tb1_H0172"
        LSQL += ",tb1.H0173 as tb1_H0173"
        LSQL += ",tb1.H0174 as tb1_H0174"
        LSQL += ",tb1.H0175 as tb1_H0175"
        LSQL += ",tb1.H0176 as tb1_H0176"
        LSQL += ",tb1.H0177 as tb1_H0177"
        LSQL += ",tb1.H0178 as tb1_H0178"
        LSQL += ",tb1.H0181 as tb1_H0181"
        LSQL += ",tb1.H0182 as tb1_H0182"
        LSQL += ",tb1.H0191 as tb1_H0191"
        LSQL += ",tb1.H0192 as tb1_H0192"
        LSQL += ",tb1.H0193 as tb1_H0193"
        ' The ten input flags each control one pair of result columns. A flag of 0 means the pair
        ' is recalculated. Any other value means the stored values are kept and used in the
        ' totals.
        LSQL += ",tb1.入力フラグ01 as tb1_入力フラグ01"
        LSQL += ",tb1.入力フラグ02 as tb1_入力フラグ02"
        LSQL += ",tb1.入力フラグ03 as tb1_入力フラグ03"
        LSQL += ",tb1.入力フラグ04 as tb1_入力フラグ04"
        LSQL += ",tb1.入力フラグ05 as tb1_入力フラグ05"
        LSQL += ",tb1.入力フラグ06 as tb1_入力フラグ06"
        LSQL += ",tb1.入力フラグ07 as tb1_入力フラグ07"
        LSQL += ",tb1.入力フラグ08 as tb1_入力フラグ08"
        LSQL += ",tb1.入力フラグ09 as tb1_入力フラグ09"
        LSQL += ",tb1.入力フラグ10 as tb1_入力フラグ10"

        ' NENDO is compared as a quoted string, while TCD and HCD are compared as bare numbers.
        ' gikbn1 is placed into the SQL as a literal, so "0 = 0" or "1 = 1" switches between the
        ' single-insurer branch and the 保険者マスタ SEL = 1 branch. Both branches are further limited
        ' to HCD values from 300 to 887 inclusive.
        LSQL += " from HENY10112 as tb1"
        LSQL += "  where tb1.NENDO =  '" & FiscalYear & "' " & _
        " and  tb1.TCD =  " & PrefectureNumber.ToString & " " & _
        " and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0) " & _
        "or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1 " & _
        " and   " & gikbn1.ToString & "= 1))  and  tb1.HCD between 300 and 887 "
        Try

            ' The reader returned here is used for the rest of the method, and the per-row UPDATEs
            ' go through the same _database object.
            OdbcDr = _database.ExecuteSql2(LSQL)
            ' With no matching rows, the loop is skipped and the method still reports success.
            If OdbcDr.HasRows Then

                ' Read advances one row per pass, and the loop ends when Read returns False, so
                ' each selected row is updated exactly once.
                Do Until OdbcDr.Read = False

                    ' These columns are assigned straight into Decimal. A DBNull in any of them
                    ' fails the conversion, which ends the whole run through the Catch block.
                    Dim val0011 As Decimal = OdbcDr("tb1_H0011")
                    Dim val0012 As Decimal = OdbcDr("tb1_H0012")
                    Dim val0014 As Decimal = OdbcDr("tb1_H0014")
                    Dim val0015 As Decimal = OdbcDr("tb1_H0015")
                    Dim val0016 As Decimal = OdbcDr("tb1_H0016")
                    ' Combines column H1148 from HENY101F22 and from HENY102F22 for the same
                    ' NENDO, TCD and HCD as the current row. The H1149 line below does the same
                    ' for H1149. These two values feed group 1 of the totals and are also stored
                    ' as H0027 and H0028.
                    Dim ref1148 As Decimal = Refer2("HENY101F22", "H1148", "NENDO = '" & OdbcDr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdbcDr("tb1_TCD") & " And " & "HCD" & " = " & OdbcDr("tb1_HCD"), "") + Refer2("HENY102F22", "H1148", "NENDO = '" & OdbcDr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdbcDr("tb1_TCD") & " And " & "HCD" & " = " & OdbcDr("tb1_HCD"), "")
                    Dim ref1149 As Decimal = Refer2("HENY101F22", "H1149", "NENDO = '" & OdbcDr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdbcDr("tb1_TCD") & " And " & "HCD" & " = " & OdbcDr("tb1_HCD"), "") + Refer2("HENY102F22", "H1149", "NENDO = '" & OdbcDr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdbcDr("tb1_TCD") & " And " & "HCD" & " = " & OdbcDr("tb1_HCD"), "")
                    Dim val0031 As Decimal = OdbcDr("tb1_H0031")
                    Dim val0032 As Decimal = OdbcDr("tb1_H0032")
                    Dim val0034 As Decimal = OdbcDr("tb1_H0034")
                    Dim val0035 As Decimal = OdbcDr("tb1_H0035")
                    Dim val0036 As Decimal = OdbcDr("tb1_H0036")
                    ' Same two-table lookup for H2148 and H2149. These feed the group 2 part of
                    ' the totals and are stored as H0047 and H0048.
                    Dim ref2148 As Decimal = Refer2("HENY101F22", "H2148", "NENDO = '" & OdbcDr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdbcDr("tb1_TCD") & " And " & "HCD" & " = " & OdbcDr("tb1_HCD"), "") + Refer2("HENY102F22", "H2148", "NENDO = '" & OdbcDr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdbcDr("tb1_TCD") & " And " & "HCD" & " = " & OdbcDr("tb1_HCD"), "")
                    Dim ref2149 As Decimal = Refer2("HENY101F22", "H2149", "NENDO = '" & OdbcDr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdbcDr("tb1_TCD") & " And " & "HCD" & " = " & OdbcDr("tb1_HCD"), "") + Refer2("HENY102F22", "H2149", "NENDO = '" & OdbcDr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdbcDr("tb1_TCD") & " And " & "HCD" & " = " & OdbcDr("tb1_HCD"), "")
                    Dim val0051 As Decimal = OdbcDr("tb1_H0051")
                    Dim val0052 As Decimal = OdbcDr("tb1_H0052")
                    Dim val0054 As Decimal = OdbcDr("tb1_H0054")
                    Dim val0055 As Decimal = OdbcDr("tb1_H0055")
                    Dim val0056 As Decimal = OdbcDr("tb1_H0056")
                    Dim val0071 As Decimal = OdbcDr("tb1_H0071")
                    Dim val0072 As Decimal = OdbcDr("tb1_H0072")
                    Dim val0074 As Decimal = OdbcDr("tb1_H0074")
                    Dim val0075 As Decimal = OdbcDr("tb1_H0075")
                    ' Same lookup for H3148 and H3149, used in the second set of totals
                    ' (calc0121/calc0122) and stored as H0087 and H0088.
                    Dim ref3148 As Decimal = Refer2("HENY101F22", "H3148", "NENDO = '" & OdbcDr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdbcDr("tb1_TCD") & " And " & "HCD" & " = " & OdbcDr("tb1_HCD"), "") + Refer2("HENY102F22", "H3148", "NENDO = '" & OdbcDr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdbcDr("tb1_TCD") & " And " & "HCD" & " = " & OdbcDr("tb1_HCD"), "")
                    Dim ref3149 As Decimal = Refer2("HENY101F22", "H3149", "NENDO = '" & OdbcDr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdbcDr("tb1_TCD") & " And " & "HCD" & " = " & OdbcDr("tb1_HCD"), "") + Refer2("HENY102F22", "H3149", "NENDO = '" & OdbcDr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdbcDr("tb1_TCD") & " And " & "HCD" & " = " & OdbcDr("tb1_HCD"), "")
                    Dim val0091 As Decimal = OdbcDr("tb1_H0091")
                    Dim val0092 As Decimal = OdbcDr("tb1_H0092")
                    Dim val0094 As Decimal = OdbcDr("tb1_H0094")
                    Dim val0095 As Decimal = OdbcDr("tb1_H0095")
                    ' Same lookup for H4148 and H4149, also used in calc0121/calc0122 and stored
                    ' as H0107 and H0108.
                    Dim ref4148 As Decimal = Refer2("HENY101F22", "H4148", "NENDO = '" & OdbcDr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdbcDr("tb1_TCD") & " And " & "HCD" & " = " & OdbcDr("tb1_HCD"), "") + Refer2("HENY102F22", "H4148", "NENDO = '" & OdbcDr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdbcDr("tb1_TCD") & " And " & "HCD" & " = " & OdbcDr("tb1_HCD"), "")
                    Dim ref4149 As Decimal = Refer2("HENY101F22", "H4149", "NENDO = '" & OdbcDr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdbcDr("tb1_TCD") & " And " & "HCD" & " = " & OdbcDr("tb1_HCD"), "") + Refer2("HENY102F22", "H4149", "NENDO = '" & OdbcDr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdbcDr("tb1_TCD") & " And " & "HCD" & " = " & OdbcDr("tb1_HCD"), "")
                    Dim val0111 As Decimal = OdbcDr("tb1_H0111")
                    Dim val0112 As Decimal = OdbcDr("tb1_H0112")
                    Dim val0114 As Decimal = OdbcDr("tb1_H0114")
                    Dim val0115 As Decimal = OdbcDr("tb1_H0115")
                    Dim val0131 As Decimal = OdbcDr("tb1_H0131")
                    Dim val0132 As Decimal = OdbcDr("tb1_H0132")
                    Dim val0134 As Decimal = OdbcDr("tb1_H0134")
                    Dim val0135 As Decimal = OdbcDr("tb1_H0135")
                    Dim val0136 As Decimal = OdbcDr("tb1_H0136")
                    Dim val0141 As Decimal = OdbcDr("tb1_H0141")
                    Dim val0142 As Decimal = OdbcDr("tb1_H0142")
                    Dim val0144 As Decimal = OdbcDr("tb1_H0144")
                    Dim val0145 As Decimal = OdbcDr("tb1_H0145")
                    Dim val0146 As Decimal = OdbcDr("tb1_H0146")
                    Dim val0161 As Decimal = OdbcDr("tb1_H0161")
                    Dim val0162 As Decimal = OdbcDr("tb1_H0162")
                    Dim val0164 As Decimal = OdbcDr("tb1_H0164")
                    Dim val0165 As Decimal = OdbcDr("tb1_H0165")
                    Dim val0166 As Decimal = OdbcDr("tb1_H0166")
                    Dim val0171 As Decimal = OdbcDr("tb1_H0171")
                    Dim val0172 As Decimal = OdbcDr("tb1_H0172")
                    Dim val0174 As Decimal = OdbcDr("tb1_H0174")
                    Dim val0175 As Decimal = OdbcDr("tb1_H0175")
                    Dim val0176 As Decimal = OdbcDr("tb1_H0176")
                    ' The rate depends only on FiscalYear and 区分コード 05, so every row gets the same
                    ' value. It is rounded to 4 decimals before use. It is used by the flag 07 and
                    ' flag 09 calculations and is stored as H0001.
                    Dim 基礎率 As Decimal = _commonHelper.Round(Refer2("基礎率", "率", "年度 = '" & FiscalYear & "'" & " And " & "区分コード" & " = 05", ""), 4, enmRoundType.ROUND_OFF)
                    ' Each pair below follows one pattern. When the flag is 0, the value is
                    ' computed from the current inputs. Otherwise, the stored column is kept
                    ' as-is. Example: with flag 01 = 0, H0011 = 1000 and H0014 = 200, calc0017
                    ' becomes 800.
                    Dim calc0017 As Decimal = If(OdbcDr("tb1_入力フラグ01") = 0, val0011 - val0014, OdbcDr("tb1_H0017"))
                    ' Under flag 01 = 0, H0018 is H0012 plus H0016. Example: 300 + 50 gives 350.
                    Dim calc0018 As Decimal = If(OdbcDr("tb1_入力フラグ01") = 0, val0012 + val0016, OdbcDr("tb1_H0018"))
                    Dim calc0037 As Decimal = If(OdbcDr("tb1_入力フラグ02") = 0, val0031 - val0034, OdbcDr("tb1_H0037"))
                    ' Takes 80% of calc0037, rounded down to a whole number, and adds H0036.
                    ' Example: calc0037 = 1234 gives 987.2, which becomes 987, plus H0036. Because
                    ' calc0037 is used here, a manually kept H0037 does not affect this line; that
                    ' only happens when flag 02 is 0, in which case both values are recomputed.
                    Dim calc0038 As Decimal = If(OdbcDr("tb1_入力フラグ02") = 0, _commonHelper.Round(calc0037 * 8 / 10, 0, enmRoundType.ROUND_DOWN) + val0036, OdbcDr("tb1_H0038"))
                    Dim calc0057 As Decimal = If(OdbcDr("tb1_入力フラグ03") = 0, val0051 - val0054, OdbcDr("tb1_H0057"))
                    ' Same 80%-plus-addend rule as calc0038, applied to flag 03's group.
                    Dim calc0058 As Decimal = If(OdbcDr("tb1_入力フラグ03") = 0, _commonHelper.Round(calc0057 * 8 / 10, 0, enmRoundType.ROUND_DOWN) + val0056, OdbcDr("tb1_H0058"))
                    ' The first set of totals combines the recalculated or kept amounts of flags
                    ' 01 to 03 with the group 1 and group 2 lookup values. Flag 03's group has no
                    ' lookup term. Using the calc values means manually kept figures flow into the
                    ' totals.
                    Dim calc0061 As Decimal = calc0017 + ref1148 + calc0037 + ref2148 + calc0057
                    Dim calc0062 As Decimal = calc0018 + ref1149 + calc0038 + ref2149 + calc0058
                    ' For flags 04 to 06, the second value of each pair is just the H00x2 input.
                    ' No 80% rule and no addend are applied.
                    Dim calc0077 As Decimal = If(OdbcDr("tb1_入力フラグ04") = 0, val0071 - val0074, OdbcDr("tb1_H0077"))
                    Dim calc0078 As Decimal = If(OdbcDr("tb1_入力フラグ04") = 0, val0072, OdbcDr("tb1_H0078"))
                    Dim calc0097 As Decimal = If(OdbcDr("tb1_入力フラグ05") = 0, val0091 - val0094, OdbcDr("tb1_H0097"))
                    Dim calc0098 As Decimal = If(OdbcDr("tb1_入力フラグ05") = 0, val0092, OdbcDr("tb1_H0098"))
                    Dim calc0117 As Decimal = If(OdbcDr("tb1_入力フラグ06") = 0, val0111 - val0114, OdbcDr("tb1_H0117"))
                    Dim calc0118 As Decimal = If(OdbcDr("tb1_入力フラグ06") = 0, val0112, OdbcDr("tb1_H0118"))
                    ' The second set of totals mirrors calc0061/calc0062 for flags 04 to 06,
                    ' adding the group 3 and group 4 lookup values.
                    Dim calc0121 As Decimal = calc0077 + ref3148 + calc0097 + ref4148 + calc0117
                    Dim calc0122 As Decimal = calc0078 + ref3149 + calc0098 + ref4149 + calc0118
                    Dim calc0137 As Decimal = If(OdbcDr("tb1_入力フラグ07") = 0, val0131 - val0134, OdbcDr("tb1_H0137"))
                    ' Rounds the 80% share and the rate share separately, then adds them. Example:
                    ' calc0137 = 1000 and 基礎率 = 0.1234 give 800 + 123 = 923.
                    Dim calc0138 As Decimal = If(OdbcDr("tb1_入力フラグ07") = 0, _commonHelper.Round(calc0137 * 8 / 10, 0, enmRoundType.ROUND_DOWN) + _commonHelper.Round(calc0137 * 基礎率, 0, enmRoundType.ROUND_DOWN), OdbcDr("tb1_H0138"))
                    ' Flag 08's pair uses the same plain form as flag 01: a difference, and a sum
                    ' of H0142 and H0146.
                    Dim calc0147 As Decimal = If(OdbcDr("tb1_入力フラグ08") = 0, val0141 - val0144, OdbcDr("tb1_H0147"))
                    Dim calc0148 As Decimal = If(OdbcDr("tb1_入力フラグ08") = 0, val0142 + val0146, OdbcDr("tb1_H0148"))
                    ' Subtotal of flags 07 and 08 only; these groups have no lookup terms.
                    Dim calc0151 As Decimal = calc0137 + calc0147
                    Dim calc0152 As Decimal = calc0138 + calc0148
                    Dim calc0167 As Decimal = If(OdbcDr("tb1_入力フラグ09") = 0, val0161 - val0164, OdbcDr("tb1_H0167"))
                    ' Unlike calc0138, this rounds once after multiplying by 0.8 plus the rate, so
                    ' results can differ by one. Example: for 7 with rate 0.1234, the split form
                    ' gives 5 + 0 = 5, while this form gives floor(6.4638) = 6. The 0.8 literal is
                    ' a Double, so this product is computed in Double arithmetic.
                    Dim calc0168 As Decimal = If(OdbcDr("tb1_入力フラグ09") = 0, _commonHelper.Round(calc0167 * (0.8 + 基礎率), 0, enmRoundType.ROUND_DOWN), OdbcDr("tb1_H0168"))
                    ' Flag 10's pair uses the plain difference-and-sum form, like flags 01 and 08.
                    Dim calc0177 As Decimal = If(OdbcDr("tb1_入力フラグ10") = 0, val0171 - val0174, OdbcDr("tb1_H0177"))
                    Dim calc0178 As Decimal = If(OdbcDr("tb1_入力フラグ10") = 0, val0172 + val0176, OdbcDr("tb1_H0178"))
                    ' Subtotal of flags 09 and 10, in the same way calc0151 covers flags 07 and
                    ' 08.
                    Dim calc0181 As Decimal = calc0167 + calc0177
                    Dim calc0182 As Decimal = calc0168 + calc0178
                    ' Grand totals add the four subtotal pairs. calc0191/calc0192 then also give
                    ' the ratio stored as H0193.
                    Dim calc0191 As Decimal = calc0061 + calc0121 + calc0151 + calc0181
                    Dim calc0192 As Decimal = calc0062 + calc0122 + calc0152 + calc0182

                    ' The SET list is built by concatenating values. Every column written here is
                    ' derived from values read or looked up for the current row.
                    USQL = "UPDATE HENY10112 SET "
                    ' 基礎率 was already rounded to 4 decimals, so this second rounding leaves it
                    ' unchanged.
                    USQL = USQL & " H0001 =  " & _commonHelper.Round(基礎率, 4, enmRoundType.ROUND_OFF)
                    ' In VB, & binds more loosely than arithmetic, so the whole subtraction is
                    ' done first and its result is appended. Example: 1000 - 300 - 200 - 100 gives
                    ' H0013 = 400. The same holds for every "a - b - c - d" line below.
                    USQL = USQL & ",H0013 =  " & val0011 - val0012 - val0014 - val0015
                    USQL = USQL & ",H0017 =  " & calc0017
                    USQL = USQL & ",H0018 =  " & calc0018
                    ' H0021 to H0026 copy H1141 to H1146, each combining the HENY101F22 and
                    ' HENY102F22 values for the row's NENDO, TCD and HCD. The + binds tighter than
                    ' &, so the two lookups are combined before being appended.
                    USQL = USQL & ",H0021 =  " & Refer2("HENY101F22", "H1141", "NENDO = '" & OdbcDr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdbcDr("tb1_TCD") & " And " & "HCD" & " = " & OdbcDr("tb1_HCD"), "") + Refer2("HENY102F22", "H1141", "NENDO = '" & OdbcDr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdbcDr("tb1_TCD") & " And " & "HCD" & " = " & OdbcDr("tb1_HCD"), "")
                    USQL = USQL & ",H0022 =  " & Refer2("HENY101F22", "H1142", "NENDO = '" & OdbcDr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdbcDr("tb1_TCD") & " And " & "HCD" & " = " & OdbcDr("tb1_HCD"), "") + Refer2("HENY102F22", "H1142", "NENDO = '" & OdbcDr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdbcDr("tb1_TCD") & " And " & "HCD" & " = " & OdbcDr("tb1_HCD"), "")
                    USQL = USQL & ",H0023 =  " & Refer2("HENY101F22", "H1143", "NENDO = '" & OdbcDr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdbcDr("tb1_TCD") & " And " & "HCD" & " = " & OdbcDr("tb1_HCD"), "") + Refer2("HENY102F22", "H1143", "NENDO = '" & OdbcDr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdbcDr("tb1_TCD") & " And " & "HCD" & " = " & OdbcDr("tb1_HCD"), "")
                    USQL = USQL & ",H0024 =  " & Refer2("HENY101F22", "H1144", "NENDO = '" & OdbcDr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdbcDr("tb1_TCD") & " And " & "HCD" & " = " & OdbcDr("tb1_HCD"), "") + Refer2("HENY102F22", "H1144", "NENDO = '" & OdbcDr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdbcDr("tb1_TCD") & " And " & "HCD" & " = " & OdbcDr("tb1_HCD"), "")
                    USQL = USQL & ",H0025 =  " & Refer2("HENY101F22", "H1145", "NENDO = '" & OdbcDr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdbcDr("tb1_TCD") & " And " & "HCD" & " = " & OdbcDr("tb1_HCD"), "") + Refer2("HENY102F22", "H1145", "NENDO = '" & OdbcDr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdbcDr("tb1_TCD") & " And " & "HCD" & " = " & OdbcDr("tb1_HCD"), "")
                    USQL = USQL & ",H0026 =  " & Refer2("HENY101F22", "H1146", "NENDO = '" & OdbcDr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdbcDr("tb1_TCD") & " And " & "HCD" & " = " & OdbcDr("tb1_HCD"), "") + Refer2("HENY102F22", "H1146", "NENDO = '" & OdbcDr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdbcDr("tb1_TCD") & " And " & "HCD" & " = " & OdbcDr("tb1_HCD"), "")
                    ' Writing the same ref values that went into calc0061/calc0062 keeps the
                    ' stored H0027/H0028 consistent with the stored totals.
                    USQL = USQL & ",H0027 =  " & ref1148
                    USQL = USQL & ",H0028 =  " & ref1149
                    ' Group 2 repeats group 1's layout: a four-way difference, the flag 02 pair,
                    ' H0041 to H0046 from H2141 to H2146, and the ref values.
                    USQL = USQL & ",H0033 =  " & val0031 - val0032 - val0034 - val0035
                    USQL = USQL & ",H0037 =  " & calc0037
                    USQL = USQL & ",H0038 =  " & calc0038
                    USQL = USQL & ",H0041 =  " & Refer2("HENY101F22", "H2141", "NENDO = '" & OdbcDr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdbcDr("tb1_TCD") & " And " & "HCD" & " = " & OdbcDr("tb1_HCD"), "") + Refer2("HENY102F22", "H2141", "NENDO = '" & OdbcDr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdbcDr("tb1_TCD") & " And " & "HCD" & " = " & OdbcDr("tb1_HCD"), "")
                    USQL = USQL & ",H0042 =  " & Refer2("HENY101F22", "H2142", "NENDO = '" & OdbcDr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdbcDr("tb1_TCD") & " And " & "HCD" & " = " & OdbcDr("tb1_HCD"), "") + Refer2("HENY102F22", "H2142", "NENDO = '" & OdbcDr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdbcDr("tb1_TCD") & " And " & "HCD" & " = " & OdbcDr("tb1_HCD"), "")
                    USQL = USQL & ",H0043 =  " & Refer2("HENY101F22", "H2143", "NENDO = '" & OdbcDr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdbcDr("tb1_TCD") & " And " & "HCD" & " = " & OdbcDr("tb1_HCD"), "") + Refer2("HENY102F22", "H2143", "NENDO = '" & OdbcDr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdbcDr("tb1_TCD") & " And " & "HCD" & " = " & OdbcDr("tb1_HCD"), "")
                    USQL = USQL & ",H0044 =  " & Refer2("HENY101F22", "H2144", "NENDO = '" & OdbcDr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdbcDr("tb1_TCD") & " And " & "HCD" & " = " & OdbcDr("tb1_HCD"), "") + Refer2("HENY102F22", "H2144", "NENDO = '" & OdbcDr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdbcDr("tb1_TCD") & " And " & "HCD" & " = " & OdbcDr("tb1_HCD"), "")
                    USQL = USQL & ",H0045 =  " & Refer2("HENY101F22", "H2145", "NENDO = '" & OdbcDr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdbcDr("tb1_TCD") & " And " & "HCD" & " = " & OdbcDr("tb1_HCD"), "") + Refer2("HENY102F22", "H2145", "NENDO = '" & OdbcDr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdbcDr("tb1_TCD") & " And " & "HCD" & " = " & OdbcDr("tb1_HCD"), "")
                    USQL = USQL & ",H0046 =  " & Refer2("HENY101F22", "H2146", "NENDO = '" & OdbcDr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdbcDr("tb1_TCD") & " And " & "HCD" & " = " & OdbcDr("tb1_HCD"), "") + Refer2("HENY102F22", "H2146", "NENDO = '" & OdbcDr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdbcDr("tb1_TCD") & " And " & "HCD" & " = " & OdbcDr("tb1_HCD"), "")
                    USQL = USQL & ",H0047 =  " & ref2148
                    USQL = USQL & ",H0048 =  " & ref2149
                    ' Flag 03's group stores only its difference and its pair; it has no lookup
                    ' columns.
                    USQL = USQL & ",H0053 =  " & val0051 - val0052 - val0054 - val0055
                    USQL = USQL & ",H0057 =  " & calc0057
                    USQL = USQL & ",H0058 =  " & calc0058
                    ' Stored right after its parts, H0061/H0062 always equal the sum of the values
                    ' written in this same statement.
                    USQL = USQL & ",H0061 =  " & calc0061
                    USQL = USQL & ",H0062 =  " & calc0062
                    ' Flags 04 to 06 follow the same layout, with lookup columns H0081 to H0085
                    ' and H0101 to H0105 filled from the H3 and H4 series.
                    USQL = USQL & ",H0073 =  " & val0071 - val0072 - val0074 - val0075
                    USQL = USQL & ",H0077 =  " & calc0077
                    USQL = USQL & ",H0078 =  " & calc0078
                    USQL = USQL & ",H0081 =  " & Refer2("HENY101F22", "H3141", "NENDO = '" & OdbcDr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdbcDr("tb1_TCD") & " And " & "HCD" & " = " & OdbcDr("tb1_HCD"), "") + Refer2("HENY102F22", "H3141", "NENDO = '" & OdbcDr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdbcDr("tb1_TCD") & " And " & "HCD" & " = " & OdbcDr("tb1_HCD"), "")
                    USQL = USQL & ",H0082 =  " & Refer2("HENY101F22", "H3142", "NENDO = '" & OdbcDr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdbcDr("tb1_TCD") & " And " & "HCD" & " = " & OdbcDr("tb1_HCD"), "") + Refer2("HENY102F22", "H3142", "NENDO = '" & OdbcDr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdbcDr("tb1_TCD") & " And " & "HCD" & " = " & OdbcDr("tb1_HCD"), "")
                    USQL = USQL & ",H0083 =  " & Refer2("HENY101F22", "H3143", "NENDO = '" & OdbcDr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdbcDr("tb1_TCD") & " And " & "HCD" & " = " & OdbcDr("tb1_HCD"), "") + Refer2("HENY102F22", "H3143", "NENDO = '" & OdbcDr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdbcDr("tb1_TCD") & " And " & "HCD" & " = " & OdbcDr("tb1_HCD"), "")
                    USQL = USQL & ",H0084 =  " & Refer2("HENY101F22", "H3144", "NENDO = '" & OdbcDr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdbcDr("tb1_TCD") & " And " & "HCD" & " = " & OdbcDr("tb1_HCD"), "") + Refer2("HENY102F22", "H3144", "NENDO = '" & OdbcDr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdbcDr("tb1_TCD") & " And " & "HCD" & " = " & OdbcDr("tb1_HCD"), "")
                    USQL = USQL & ",H0085 =  " & Refer2("HENY101F22", "H3145", "NENDO = '" & OdbcDr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdbcDr("tb1_TCD") & " And " & "HCD" & " = " & OdbcDr("tb1_HCD"), "") + Refer2("HENY102F22", "H3145", "NENDO = '" & OdbcDr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdbcDr("tb1_TCD") & " And " & "HCD" & " = " & OdbcDr("tb1_HCD"), "")
                    USQL = USQL & ",H0087 =  " & ref3148
                    USQL = USQL & ",H0088 =  " & ref3149
                    USQL = USQL & ",H0093 =  " & val0091 - val0092 - val0094 - val0095
                    USQL = USQL & ",H0097 =  " & calc0097
                    USQL = USQL & ",H0098 =  " & calc0098
                    USQL = USQL & ",H0101 =  " & Refer2("HENY101F22", "H4141", "NENDO = '" & OdbcDr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdbcDr("tb1_TCD") & " And " & "HCD" & " = " & OdbcDr("tb1_HCD"), "") + Refer2("HENY102F22", "H4141", "NENDO = '" & OdbcDr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdbcDr("tb1_TCD") & " And " & "HCD" & " = " & OdbcDr("tb1_HCD"), "")
                    USQL = USQL & ",H0102 =  " & Refer2("HENY101F22", "H4142", "NENDO = '" & OdbcDr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdbcDr("tb1_TCD") & " And " & "HCD" & " = " & OdbcDr("tb1_HCD"), "") + Refer2("HENY102F22", "H4142", "NENDO = '" & OdbcDr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdbcDr("tb1_TCD") & " And " & "HCD" & " = " & OdbcDr("tb1_HCD"), "")
                    USQL = USQL & ",H0103 =  " & Refer2("HENY101F22", "H4143", "NENDO = '" & OdbcDr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdbcDr("tb1_TCD") & " And " & "HCD" & " = " & OdbcDr("tb1_HCD"), "") + Refer2("HENY102F22", "H4143", "NENDO = '" & OdbcDr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdbcDr("tb1_TCD") & " And " & "HCD" & " = " & OdbcDr("tb1_HCD"), "")
                    USQL = USQL & ",H0104 =  " & Refer2("HENY101F22", "H4144", "NENDO = '" & OdbcDr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdbcDr("tb1_TCD") & " And " & "HCD" & " = " & OdbcDr("tb1_HCD"), "") + Refer2("HENY102F22", "H4144", "NENDO = '" & OdbcDr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdbcDr("tb1_TCD") & " And " & "HCD" & " = " & OdbcDr("tb1_HCD"), "")
                    USQL = USQL & ",H0105 =  " & Refer2("HENY101F22", "H4145", "NENDO = '" & OdbcDr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdbcDr("tb1_TCD") & " And " & "HCD" & " = " & OdbcDr("tb1_HCD"), "") + Refer2("HENY102F22", "H4145", "NENDO = '" & OdbcDr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdbcDr("tb1_TCD") & " And " & "HCD" & " = " & OdbcDr("tb1_HCD"), "")
                    USQL = USQL & ",H0107 =  " & ref4148
                    USQL = USQL & ",H0108 =  " & ref4149
                    USQL = USQL & ",H0113 =  " & val0111 - val0112 - val0114 - val0115
                    USQL = USQL & ",H0117 =  " & calc0117
                    USQL = USQL & ",H0118 =  " & calc0118
                    USQL = USQL & ",H0121 =  " & calc0121
                    USQL = USQL & ",H0122 =  " & calc0122
                    USQL = USQL & ",H0133 =  " & val0131 - val0132 - val0134 - val0135
                    ' H0136 is written back with the value just read, so it is not changed by this
                    ' method.
                    USQL = USQL & ",H0136 =  " & val0136
                    USQL = USQL & ",H0137 =  " & calc0137
                    USQL = USQL & ",H0138 =  " & calc0138
                    USQL = USQL & ",H0143 =  " & val0141 - val0142 - val0144 - val0145
                    USQL = USQL & ",H0147 =  " & calc0147
                    USQL = USQL & ",H0148 =  " & calc0148
                    USQL = USQL & ",H0151 =  " & calc0151
                    USQL = USQL & ",H0152 =  " & calc0152
                    USQL = USQL & ",H0163 =  " & val0161 - val0162 - val0164 - val0165
                    ' H0166 likewise is written back unchanged, matching H0136.
                    USQL = USQL & ",H0166 =  " & val0166
                    USQL = USQL & ",H0167 =  " & calc0167
                    ' When flag 09 is 0, calc0168 is already a whole number and this rounding does
                    ' nothing. When the stored H0168 is kept, this line rounds it down to a whole
                    ' number before saving.
                    USQL = USQL & ",H0168 =  " & _commonHelper.Round(calc0168, 0, enmRoundType.ROUND_DOWN)
                    USQL = USQL & ",H0173 =  " & val0171 - val0172 - val0174 - val0175
                    USQL = USQL & ",H0177 =  " & calc0177
                    USQL = USQL & ",H0178 =  " & calc0178
                    USQL = USQL & ",H0181 =  " & calc0181
                    USQL = USQL & ",H0182 =  " & calc0182
                    USQL = USQL & ",H0191 =  " & calc0191
                    USQL = USQL & ",H0192 =  " & calc0192
                    ' Ratio of the grand totals to 4 decimals, rounded down. Example: 1234 / 5000
                    ' gives 0.2468. VB's If operator evaluates only the chosen branch, so a zero
                    ' calc0191 stores 0 instead of dividing by zero.
                    USQL = USQL & ",H0193 =  " & _commonHelper.Round(If(calc0191 <> 0, calc0192 / calc0191, 0), 4, enmRoundType.ROUND_DOWN)
                    ' PKSEQ from the same reader row ties each UPDATE to exactly the row whose
                    ' values were read.
                    USQL += " where PKSEQ = " & OdbcDr("tb1_PKSEQ") & ";"

                    ' Each row is saved immediately, and no transaction appears here. If a later
                    ' row fails, rows already processed keep their new values.
                    _database.ExecuteSql(USQL)

                Loop

            End If

            H0902更 = True

        Catch ex As Exception
            ' Prefixes the message with the method name and keeps the original exception as
            ' InnerException, so the failing step can still be traced.
            Throw New Exception("H0902更 " & ex.Message, ex)
        Finally
            ' Runs on both success and failure, so the reader is released even when a lookup or
            ' UPDATE throws partway through.
            If OdbcDr IsNot Nothing Then
                OdbcDr.Dispose()
            End If
        End Try

    End Function

End Class
