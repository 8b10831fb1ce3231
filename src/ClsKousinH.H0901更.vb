' Recalculates the derived amounts on HENY1011 and writes them back, one row at a time, for every
' row that the selection picks out for the current FiscalYear and PrefectureNumber. Each row is
' read through an OdbcDataReader. Stored amounts and figures looked up in HENY101F12 through
' Refer2 are combined into partial sums and totals, and then one UPDATE keyed by PKSEQ is executed
' for that row. A rate from 基礎率 feeds several formulas. Option Strict Off is what lets the Object
' values from dr.Item be assigned straight to Decimal variables.
Option Strict Off
Imports System.Data.Odbc

Partial Public Class ClsKousinH

    '全部の基礎数値を更新する
    Public Function H0901更(gikbn1 As Integer) As Boolean
        ' Starts as Nothing so that Finally can tell whether ExecuteSql2 returned a reader before
        ' anything failed.
        Dim dr As OdbcDataReader = Nothing

        ' Set to True only after the whole loop finishes. Every failure is rethrown from Catch, so
        ' whenever the function returns, it returns True, including when no rows match.
        Dim fl_ret As Boolean = False
        ' First holds the SELECT. Each loop pass then overwrites it with that row's UPDATE,
        ' because the SELECT text is no longer needed once the reader is open.
        Dim sql As String
        ' Every column is aliased with a tb1_ prefix, and the dr.Item lookups below depend on
        ' these exact aliases.
        sql = "select "
        ' PKSEQ becomes the WHERE target of each UPDATE. NENDO, TCD and HCD make up the key for
        ' every Refer2 lookup into HENY101F12.
        sql = sql & " tb1.PKSEQ as tb1_PKSEQ"
        sql = sql & ",tb1.NENDO as tb1_NENDO"
        sql = sql & ",tb1.TUKI as tb1_TUKI"
        sql = sql & ",tb1.TCD as tb1_TCD"
        sql = sql & ",tb1.HCD as tb1_HCD"
        sql = sql & ",tb1.DIV as tb1_DIV"
        sql = sql & ",tb1.CHKKEY as tb1_CHKKEY"
        sql = sql & ",tb1.H0001 as tb1_H0001"
        sql = sql & ",tb1.H0011 as tb1_H0011"
        sql = sql & ",tb1.H0012 as tb1_H0012"
        sql = sql & ",tb1.H0013 as tb1_H0013"
        sql = sql & ",tb1.H0014 as tb1_H0014"
        sql = sql & ",tb1.H0015 as tb1_H0015"
        sql = sql & ",tb1.H0016 as tb1_H0016"
        sql = sql & ",tb1.H0017 as tb1_H0017"
        sql = sql & ",tb1.H0018 as tb1_H0018"
        sql = sql & ",tb1.H0019 as tb1_H0019"
        sql = sql & ",tb1.H0021 as tb1_H0021"
        sql = sql & ",tb1.H0022 as tb1_H0022"
        sql = sql & ",tb1.H0023 as tb1_H0023"
        sql = sql & ",tb1.H0024 as tb1_H0024"
        sql = sql & ",tb1.H0025 as tb1_H0025"
        sql = sql & ",tb1.H0026 as tb1_H0026"
        sql = sql & ",tb1.H0027 as tb1_H0027"
        sql = sql & ",tb1.H0028 as tb1_H0028"
        sql = sql & ",tb1.H0029 as tb1_H0029"
        sql = sql & ",tb1.H0031 as tb1_H0031"
        sql = sql & ",tb1.H0032 as tb1_H0032"
        sql = sql & ",tb1.H0033 as tb1_H0033"
        sql = sql & ",tb1.H0034 as tb1_H0034"
        sql = sql & ",tb1.H0035 as tb1_H0035"
        sql = sql & ",tb1.H0036 as tb1_H0036"
        sql = sql & ",tb1.H0037 as tb1_H0037"
        sql = sql & ",tb1.H0038 as tb1_H0038"
        sql = sql & ",tb1.H0039 as tb1_H0039"
        sql = sql & ",tb1.H0041 as tb1_H0041"
        sql = sql & ",tb1.H0042 as tb1_H0042"
        sql = sql & ",tb1.H0043 as tb1_H0043"
        sql = sql & ",tb1.H0044 as tb1_H0044"
        sql = sql & ",tb1.H0045 as tb1_H0045"
        sql = sql & ",tb1.H0046 as tb1_H0046"
        sql = sql & ",tb1.H0047 as tb1_H0047"
        sql = sql & ",tb1.H0048 as tb1_H0048"
        sql = sql & ",tb1.H0049 as tb1_H0049"
        sql = sql & ",tb1.H0051 as tb1_H0051"
        sql = sql & ",tb1.H0052 as tb1_H0052"
        sql = sql & ",tb1.H0053 as tb1_H0053"
        sql = sql & ",tb1.H0054 as tb1_H0054"
        sql = sql & ",tb1.H0055 as tb1_H0055"
        sql = sql & ",tb1.H0056 as tb1_H0056"
        sql = sql & ",tb1.H0057 as tb1_H0057"
        sql = sql & ",tb1.H0058 as tb1_H0058"
        sql = sql & ",tb1.H0059 as tb1_H0059"
        sql = sql & ",tb1.H0061 as tb1_H0061"
        sql = sql & ",tb1.H0062 as tb1_H0062"
        sql = sql & ",tb1.H0071 as tb1_H0071"
        sql = sql & ",tb1.H0072 as tb1_H0072"
        sql = sql & ",tb1.H0073 as tb1_H0073"
        sql = sql & ",tb1.H0074 as tb1_H0074"
        sql = sql & ",tb1.H0075 as tb1_H0075"
        sql = sql & ",tb1.H0077 as tb1_H0077"
        sql = sql & ",tb1.H0078 as tb1_H0078"
        sql = sql & ",tb1.H0081 as tb1_H0081"
        sql = sql & ",tb1.H0082 as tb1_H0082"
        sql = sql & ",tb1.H0083 as tb1_H0083"
        sql = sql & ",tb1.H0084 as tb1_H0084"
        sql = sql & ",tb1.H0085 as tb1_H0085"
        sql = sql & ",tb1.H0087 as tb1_H0087"
        sql = sql & ",tb1.H0088 as tb1_H0088"
        sql = sql & ",tb1.H0091 as tb1_H0091"
        sql = sql & ",tb1.H0092 as tb1_H0092"
        sql = sql & ",tb1.H0093 as tb1_H0093"
        sql = sql & ",tb1.H0094 as tb1_H0094"
        sql = sql & ",tb1.H0095 as tb1_H0095"
        sql = sql & ",tb1.H0097 as tb1_H0097"
        sql = sql & ",tb1.H0098 as tb1_H0098"
        sql = sql & ",tb1.H0101 as tb1_H0101"
        sql = sql & ",tb1.H0102 as tb1_H0102"
        sql = sql & ",tb1.H0103 as tb1_H0103"
        sql = sql & ",tb1.H0104 as tb1_H0104"
        sql = sql & ",tb1.H0105 as tb1_H0105"
        sql = sql & ",tb1.H0107 as tb1_H0107"
        sql = sql & ",tb1.H0108 as tb1_H0108"
        sql = sql & ",tb1.H0111 as tb1_H0111"
        sql = sql & ",tb1.H0112 as tb1_H0112"
        sql = sql & ",tb1.H0113 as tb1_H0113"
        sql = sql & ",tb1.H0114 as tb1_H0114"
        sql = sql & ",tb1.H0115 as tb1_H0115"
        sql = sql & ",tb1.H0117 as tb1_H0117"
        sql = sql & ",tb1.H0118 as tb1_H0118"
        sql = sql & ",tb1.H0121 as tb1_H0121"
        sql = sql & ",tb1.H0122 as tb1_H0122"
        sql = sql & ",tb1.H0131 as tb1_H0131"
        sql = sql & ",tb1.H0132 as tb1_H0132"
        sql = sql & ",tb1.H0133 as tb1_H0133"
        sql = sql & ",tb1.H0134 as tb1_H0134"
        sql = sql & ",tb1.H0135 as tb1_H0135"
        sql = sql & ",tb1.H0136 as tb1_H0136"
        sql = sql & ",tb1.H0137 as tb1_H0137"
        sql = sql & ",tb1.H0138 as tb1_H0138"
        sql = sql & ",tb1.H0139 as tb1_H0139"
        sql = sql & ",tb1.H0141 as tb1_H0141"
        sql = sql & ",tb1.H0142 as tb1_H0142"
        sql = sql & ",tb1.H0143 as tb1_H0143"
        sql = sql & ",tb1.H0144 as tb1_H0144"
        sql = sql & ",tb1.H0145 as tb1_H0145"
        sql = sql & ",tb1.H0146 as tb1_H0146"
        sql = sql & ",tb1.H0147 as tb1_H0147"
        sql = sql & ",tb1.H0148 as tb1_H0148"
        sql = sql & ",tb1.H0149 as tb1_H0149"
        sql = sql & ",tb1.H0151 as tb1_H0151"
        sql = sql & ",tb1.H0152 as tb1_H0152"
        sql = sql & ",tb1.H0161 as tb1_H0161"
        sql = sql & ",tb1.H0162 as tb1_H0162"
        sql = sql & ",tb1.H0163 as tb1_H0163"
        sql = sql & ",tb1.H0164 as tb1_H0164"
        sql = sql & ",tb1.H0165 as tb1_H0165"
        sql = sql & ",tb1.H0166 as tb1_H0166"
        sql = sql & ",tb1.H0167 as tb1_H0167"
        sql = sql & ",tb1.H0168 as tb1_H0168"
        sql = sql & ",tb1.H0171 as tb1_H0171"
        sql = sql & ",tb1.H0172 as tb1_H0172"
        sql = sql & ",tb1.H0173 as tb1_H0173"
        sql = sql & ",tb1.H0174 as tb1_H0174"
        sql = sql & ",tb1.H0175 as tb1_H0175"
        sql = sql & ",tb1.H0176 as tb1_H0176"
        sql = sql & ",tb1.H0177 as tb1_H0177"
        sql = sql & ",tb1.H0178 as tb1_H0178"
        sql = sql & ",tb1.H0181 as tb1_H0181"
        sql = sql & ",tb1.H0182 as tb1_H0182"
        sql = sql & ",tb1.H0191 as tb1_H0191"
        sql = sql & ",tb1.H0192 as tb1_H0192"
        sql = sql & ",tb1.H0193 as tb1_H0193"
        ' Each of the ten input flags guards one pair of derived columns. A value of 0 means the
        ' pair is recalculated, and any other value keeps the figure already stored in the row.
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
        sql = sql & " from HENY1011 as tb1"

        ' gikbn1 is pasted into the SQL as a literal, so the database evaluates the mode test.
        ' With 0, only the row for InsurerNumber qualifies. With 1, every HCD whose 保険者マスタ SEL is
        ' 1 qualifies. Any other value satisfies neither branch, so nothing is selected. A missing
        ' master row makes the subquery NULL, which excludes that HCD. The 300–887 range applies
        ' in both modes, so in mode 0 an InsurerNumber of 900 yields no rows.
        sql = sql & "  where tb1.NENDO =  '" & FiscalYear & "'" &
            "  and  tb1.TCD =  " & PrefectureNumber.ToString() &
            "  and  ((tb1.HCD =  " & InsurerNumber.ToString() & "  and   " & gikbn1.ToString() & " = 0)" &
            " or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  " &
            "and   " & gikbn1.ToString() & "= 1))" &
            "  and  tb1.HCD between 300 and 887 "

        Try
            ' The whole selection is read forward-only. Each row's UPDATE runs while this reader
            ' is still open.
            dr = _database.ExecuteSql2(sql)
            ' With no matching rows the loop is skipped, nothing is written, and the method still
            ' reports True.
            If dr.HasRows Then
                Do While dr.Read
                    '計算に必要な数値を参照する
                    Dim d1_H0011 As Decimal = dr.Item("tb1_H0011") '保険事業以外の保険者分の医療給付にかかった費用の額（給付Ａ）
                    ' Every dr.Item value is converted implicitly from Object to Decimal. A NULL
                    ' column would fail that conversion and end up in the Catch below, which stops
                    ' the remaining rows.
                    Dim d1_H0012 As Decimal = dr.Item("tb1_H0012") '被保険者が一部負担金として支払った額（給付Ｂ）
                    Dim d1_H0014 As Decimal = dr.Item("tb1_H0014") '本人一部負担金（10割額）
                    Dim d1_H0015 As Decimal = dr.Item("tb1_H0015") '基本健診(10割額）
                    Dim d1_H0016 As Decimal = dr.Item("tb1_H0016") '歯科健診(10割額）
                    Dim d1_H0019 As Decimal = dr.Item("tb1_H0019") '特別健診(10割額）
                    ' Each Refer2 call is a separate lookup in HENY101F12, filtered by this row's
                    ' NENDO (quoted) and its TCD and HCD (unquoted). The H1148 and H1149 values
                    ' fetched here serve twice: once as written columns and once inside the s1 and
                    ' s2 sums.
                    Dim d1_H1148 As Decimal = Refer2("HENY101F12", "H1148", "NENDO = '" & dr.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD"), "") '高額医療費共同事業拠出金（再掲）
                    Dim d1_H1149 As Decimal = Refer2("HENY101F12", "H1149", "NENDO = '" & dr.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD"), "") '高額医療費共同事業拠出金（再掲）
                    Dim d2_H0031 As Decimal = dr.Item("tb1_H0031") '保険事業以外の保険者分の医療給付にかかった費用の額（給付Ａ）
                    Dim d2_H0032 As Decimal = dr.Item("tb1_H0032") '被保険者が一部負担金として支払った額（給付Ｂ）
                    Dim d2_H0034 As Decimal = dr.Item("tb1_H0034") '本人一部負担金（10割額）
                    Dim d2_H0035 As Decimal = dr.Item("tb1_H0035") '基本健診(10割額）
                    Dim d2_H0036 As Decimal = dr.Item("tb1_H0036") '歯科健診(10割額）
                    Dim d2_H0039 As Decimal = dr.Item("tb1_H0039") '特別健診(10割額）
                    Dim d2_H2148 As Decimal = Refer2("HENY101F12", "H2148", "NENDO = '" & dr.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD"), "") '高額医療費共同事業拠出金（再掲）
                    Dim d2_H2149 As Decimal = Refer2("HENY101F12", "H2149", "NENDO = '" & dr.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD"), "") '高額医療費共同事業拠出金（再掲）
                    ' Block 3 spans two column groups, H005x and H007x. The first group joins the
                    ' s1/s2 sums and the second joins the s3/s4 sums.
                    Dim d3_H0051 As Decimal = dr.Item("tb1_H0051") '保険事業以外の保険者分の医療給付にかかった費用の額（給付Ａ）
                    Dim d3_H0052 As Decimal = dr.Item("tb1_H0052") '被保険者が一部負担金として支払った額（給付Ｂ）
                    Dim d3_H0054 As Decimal = dr.Item("tb1_H0054") '本人一部負担金（10割額）
                    Dim d3_H0055 As Decimal = dr.Item("tb1_H0055") '基本健診(10割額）
                    Dim d3_H0056 As Decimal = dr.Item("tb1_H0056") '歯科健診(10割額）
                    Dim d3_H0059 As Decimal = dr.Item("tb1_H0059") '特別健診(10割額）
                    Dim d3_H0071 As Decimal = dr.Item("tb1_H0071") '保険事業以外の保険者分の医療給付にかかった費用の額（給付Ａ）
                    Dim d3_H0072 As Decimal = dr.Item("tb1_H0072") '被保険者が一部負担金として支払った額（給付Ｂ）
                    Dim d3_H0074 As Decimal = dr.Item("tb1_H0074") '本人一部負担金（10割額）
                    Dim d3_H0075 As Decimal = dr.Item("tb1_H0075") '基本健診(10割額）
                    Dim d3_H3148 As Decimal = Refer2("HENY101F12", "H3148", "NENDO = '" & dr.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD"), "") '高額医療費共同事業拠出金（再掲）
                    Dim d3_H3149 As Decimal = Refer2("HENY101F12", "H3149", "NENDO = '" & dr.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD"), "") '高額医療費共同事業拠出金（再掲）
                    Dim d4_H0091 As Decimal = dr.Item("tb1_H0091") '保険事業以外の保険者分の医療給付にかかった費用の額（給付Ａ）
                    Dim d4_H0092 As Decimal = dr.Item("tb1_H0092") '被保険者が一部負担金として支払った額（給付Ｂ）
                    Dim d4_H0094 As Decimal = dr.Item("tb1_H0094") '本人一部負担金（10割額）
                    Dim d4_H0095 As Decimal = dr.Item("tb1_H0095") '基本健診(10割額）
                    Dim d4_H4148 As Decimal = Refer2("HENY101F12", "H4148", "NENDO = '" & dr.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD"), "") '高額医療費共同事業拠出金（再掲）
                    Dim d4_H4149 As Decimal = Refer2("HENY101F12", "H4149", "NENDO = '" & dr.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD"), "") '高額医療費共同事業拠出金（再掲）
                    Dim d5_H0111 As Decimal = dr.Item("tb1_H0111") '保険事業以外の保険者分の医療給付にかかった費用の額（給付Ａ）
                    Dim d5_H0112 As Decimal = dr.Item("tb1_H0112") '被保険者が一部負担金として支払った額（給付Ｂ）
                    Dim d5_H0114 As Decimal = dr.Item("tb1_H0114") '本人一部負担金（10割額）
                    Dim d5_H0115 As Decimal = dr.Item("tb1_H0115") '基本健診(10割額）
                    Dim d6_H0131 As Decimal = dr.Item("tb1_H0131") '保険事業以外の保険者分の医療給付にかかった費用の額（給付Ａ）
                    Dim d6_H0132 As Decimal = dr.Item("tb1_H0132") '被保険者が一部負担金として支払った額（給付Ｂ）
                    Dim d6_H0134 As Decimal = dr.Item("tb1_H0134") '本人一部負担金（10割額）
                    Dim d6_H0135 As Decimal = dr.Item("tb1_H0135") '基本健診(10割額）
                    Dim d6_H0136 As Decimal = dr.Item("tb1_H0136") '歯科健診(10割額）
                    Dim d6_H0139 As Decimal = dr.Item("tb1_H0139") '特別健診(10割額）
                    Dim d7_H0141 As Decimal = dr.Item("tb1_H0141") '保険事業以外の保険者分の医療給付にかかった費用の額（給付Ａ）
                    Dim d7_H0142 As Decimal = dr.Item("tb1_H0142") '被保険者が一部負担金として支払った額（給付Ｂ）
                    Dim d7_H0144 As Decimal = dr.Item("tb1_H0144") '本人一部負担金（10割額）
                    Dim d7_H0145 As Decimal = dr.Item("tb1_H0145") '基本健診(10割額）
                    Dim d7_H0146 As Decimal = dr.Item("tb1_H0146") '歯科健診(10割額）
                    Dim d7_H0149 As Decimal = dr.Item("tb1_H0149") '特別健診(10割額）
                    Dim d8_H0161 As Decimal = dr.Item("tb1_H0161") '保険事業以外の保険者分の医療給付にかかった費用の額（給付Ａ）
                    Dim d8_H0162 As Decimal = dr.Item("tb1_H0162") '被保険者が一部負担金として支払った額（給付Ｂ）
                    Dim d8_H0164 As Decimal = dr.Item("tb1_H0164") '本人一部負担金（10割額）
                    Dim d8_H0165 As Decimal = dr.Item("tb1_H0165") '基本健診(10割額）
                    Dim d8_H0166 As Decimal = dr.Item("tb1_H0166") '歯科健診(10割額）
                    Dim d9_H0171 As Decimal = dr.Item("tb1_H0171") '保険事業以外の保険者分の医療給付にかかった費用の額（給付Ａ）
                    Dim d9_H0172 As Decimal = dr.Item("tb1_H0172") '被保険者が一部負担金として支払った額（給付Ｂ）
                    Dim d9_H0174 As Decimal = dr.Item("tb1_H0174") '本人一部負担金（10割額）
                    Dim d9_H0175 As Decimal = dr.Item("tb1_H0175") '基本健診(10割額）
                    Dim d9_H0176 As Decimal = dr.Item("tb1_H0176") '歯科健診(10割額）
                    '計算過程の数値を再計算する
                    Dim 率 As Decimal = _commonHelper.Round(Refer2("基礎率", "率", "年度 = '" & FiscalYear & "' And 区分コード = " & "05", ""), 4, enmRoundType.ROUND_OFF)
                    ' Example with flag 01 = 0, H0011 = 1000 and H0014 = 200: H0017 becomes 800.
                    ' With a nonzero flag the stored H0017 is kept untouched.
                    Dim d1_H0017 As Decimal = If(dr.Item("tb1_入力フラグ01") = 0, d1_H0011 - d1_H0014, dr.Item("tb1_H0017")) '基本健診（５割額）
                    Dim d1_H0018 As Decimal = If(dr.Item("tb1_入力フラグ01") = 0, d1_H0012 + d1_H0016, dr.Item("tb1_H0018")) '歯科健診（５割額）
                    Dim d2_H0037 As Decimal = If(dr.Item("tb1_入力フラグ02") = 0, d2_H0031 - d2_H0034, dr.Item("tb1_H0037")) '基本健診（４割額）
                    ' Example with flag 02 = 0, H0037 = 800, H0039 = 50 and H0036 = 30:
                    ' floor(800*7/10) = 560, and 560 - 50 + 30 = 540. Because H0037 is computed on
                    ' the line above, reordering these two lines would break the formula.
                    Dim d2_H0038 As Decimal = If(dr.Item("tb1_入力フラグ02") = 0, _commonHelper.Round(d2_H0037 * 7 / 10, 0, enmRoundType.ROUND_DOWN) - d2_H0039 + d2_H0036, dr.Item("tb1_H0038")) '歯科健診（４割額）
                    Dim d3_H0057 As Decimal = If(dr.Item("tb1_入力フラグ03") = 0, d3_H0051 - d3_H0054, dr.Item("tb1_H0057")) '基本健診（４割額）
                    Dim d3_H0058 As Decimal = If(dr.Item("tb1_入力フラグ03") = 0, _commonHelper.Round(d3_H0057 * 7 / 10, 0, enmRoundType.ROUND_DOWN) - d3_H0059 + d3_H0056, dr.Item("tb1_H0058")) '歯科健診（４割額）
                    ' The s1 sum draws on blocks 1, 2 and the first half of block 3 together with
                    ' the two H1148/H2148 lookups, and it uses the same values that are written to
                    ' H0017, H0027, H0037, H0047 and H0057. Those columns therefore stay
                    ' consistent with H0061.
                    Dim s1_高額合算1 As Decimal = d1_H0017 + d1_H1148 + d2_H0037 + d2_H2148 + d3_H0057 '高額合算1（５月診療）
                    Dim s2_高額合算1 As Decimal = d1_H0018 + d1_H1149 + d2_H0038 + d2_H2149 + d3_H0058 '高額合算1（６月診療）
                    ' In this block and in blocks 4 and 5, the second column of the pair is a
                    ' straight copy of the x2 amount, with no health-check term added.
                    Dim d3_H0077 As Decimal = If(dr.Item("tb1_入力フラグ04") = 0, d3_H0071 - d3_H0074, dr.Item("tb1_H0077")) '基本健診（４割額）
                    Dim d3_H0078 As Decimal = If(dr.Item("tb1_入力フラグ04") = 0, d3_H0072, dr.Item("tb1_H0078")) '歯科健診（４割額）
                    Dim d4_H0097 As Decimal = If(dr.Item("tb1_入力フラグ05") = 0, d4_H0091 - d4_H0094, dr.Item("tb1_H0097")) '基本健診（４割額）
                    Dim d4_H0098 As Decimal = If(dr.Item("tb1_入力フラグ05") = 0, d4_H0092, dr.Item("tb1_H0098")) '歯科健診（４割額）
                    Dim d5_H0117 As Decimal = If(dr.Item("tb1_入力フラグ06") = 0, d5_H0111 - d5_H0114, dr.Item("tb1_H0117")) '基本健診（４割額）
                    Dim d5_H0118 As Decimal = If(dr.Item("tb1_入力フラグ06") = 0, d5_H0112, dr.Item("tb1_H0118")) '歯科健診（４割額）
                    ' The s3 sum draws on the second half of block 3, block 4 with its H3148/H4148
                    ' lookups, and block 5.
                    Dim s3_高額合算1 As Decimal = d3_H0077 + d3_H3148 + d4_H0097 + d4_H4148 + d5_H0117 '高額合算1（７月診療）
                    Dim s4_高額合算1 As Decimal = d3_H0078 + d3_H3149 + d4_H0098 + d4_H4149 + d5_H0118 '高額合算1（８月診療）
                    Dim d6_H0137 As Decimal = If(dr.Item("tb1_入力フラグ07") = 0, d6_H0131 - d6_H0134, dr.Item("tb1_H0137")) '基本健診（４割額）
                    ' Example with H0137 = 1000, H0139 = 50 and 率 = 0.0500: 700 - 50 +
                    ' floor(1000*0.05) = 700. Each product is truncated separately before the
                    ' terms are combined.
                    Dim d6_H0138 As Decimal = If(dr.Item("tb1_入力フラグ07") = 0, _commonHelper.Round(d6_H0137 * 7 / 10, 0, enmRoundType.ROUND_DOWN) - d6_H0139 + _commonHelper.Round(d6_H0137 * 率, 0, enmRoundType.ROUND_DOWN), dr.Item("tb1_H0138")) '歯科健診（４割額）
                    Dim d7_H0147 As Decimal = If(dr.Item("tb1_入力フラグ08") = 0, d7_H0141 - d7_H0144, dr.Item("tb1_H0147")) '基本健診（４割額）
                    Dim d7_H0148 As Decimal = If(dr.Item("tb1_入力フラグ08") = 0, d7_H0142 + d7_H0146, dr.Item("tb1_H0148")) '歯科健診（４割額）
                    ' Blocks 6 and 7 form the second group of sums and have no HENY101F12 terms.
                    Dim s5_高額合算2 As Decimal = d6_H0137 + d7_H0147 '高額合算2（10月診療）
                    Dim s6_高額合算2 As Decimal = d6_H0138 + d7_H0148 '高額合算2（11月診療）
                    Dim d8_H0167 As Decimal = If(dr.Item("tb1_入力フラグ09") = 0, d8_H0161 - d8_H0164, dr.Item("tb1_H0167")) '基本健診（４割額）
                    ' Here 0.7 is a Double literal, so the factor and the product are computed as
                    ' Double before rounding down, unlike the /10 formulas. Example: H0167 = 1000
                    ' and 率 = 0.0500 give floor(1000*0.75) = 750.
                    Dim d8_H0168 As Decimal = If(dr.Item("tb1_入力フラグ09") = 0, _commonHelper.Round(d8_H0167 * (0.7 + 率), 0, enmRoundType.ROUND_DOWN), dr.Item("tb1_H0168")) '歯科健診（４割額）
                    Dim d9_H0177 As Decimal = If(dr.Item("tb1_入力フラグ10") = 0, d9_H0171 - d9_H0174, dr.Item("tb1_H0177")) '基本健診（４割額）
                    Dim d9_H0178 As Decimal = If(dr.Item("tb1_入力フラグ10") = 0, d9_H0172 + d9_H0176, dr.Item("tb1_H0178")) '歯科健診（４割額）
                    ' Blocks 8 and 9 form the third group, built the same way as the second.
                    Dim s7_高額加算3 As Decimal = d8_H0167 + d9_H0177 '高額加算3（12月診療）
                    Dim s8_高額加算3 As Decimal = d8_H0168 + d9_H0178 '高額加算3（1月診療）
                    '保険者計（５月合計～高額３月計）
                    Dim 五割額A As Decimal = s1_高額合算1 + s3_高額合算1 + s5_高額合算2 + s7_高額加算3
                    ' The odd-numbered sums (s1, s3, s5, s7) total into the first grand total, and
                    ' the even-numbered sums total into the second. The two totals give H0191 and
                    ' H0192 and the ratio written to H0193.
                    Dim 四割額A As Decimal = s2_高額合算1 + s4_高額合算1 + s6_高額合算2 + s8_高額加算3

                    'PGでの更新項目を出力する
                    sql = "UPDATE HENY1011 SET "

                    '' <!--１－１（１）新規加入-->
                    sql = sql & " H0001 =  " & _commonHelper.Round(率, 4, enmRoundType.ROUND_OFF).ToString() '医療費適正化取り組み係数
                    ' Example: H0011 = 1000, H0012 = 300, H0014 = 200 and H0015 = 100 give H0013 =
                    ' 400. This difference is always recalculated and is not guarded by an input
                    ' flag.
                    sql = sql & ",H0013 =  " & (d1_H0011 - d1_H0012 - d1_H0014 - d1_H0015).ToString()
                    sql = sql & ",H0017 =  " & d1_H0017.ToString()
                    sql = sql & ",H0018 =  " & d1_H0018.ToString()
                    sql = sql & ",H0019 =  " & d1_H0019.ToString() '特別健診(10割額）
                    ' These columns are refreshed from HENY101F12 on every run, whatever the input
                    ' flags hold, because each value is fetched again here rather than taken from
                    ' the variables above.
                    sql = sql & ",H0021 =  " & Refer2("HENY101F12", "H1141", "NENDO = '" & dr.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD"), "").ToString() '保険給付
                    sql = sql & ",H0022 =  " & Refer2("HENY101F12", "H1142", "NENDO = '" & dr.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD"), "").ToString() '不正利得（返納金）
                    sql = sql & ",H0023 =  " & Refer2("HENY101F12", "H1143", "NENDO = '" & dr.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD"), "").ToString() '損害賠償金
                    sql = sql & ",H0024 =  " & Refer2("HENY101F12", "H1144", "NENDO = '" & dr.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD"), "").ToString() '保険事業とのみなし計算額（調整額）
                    sql = sql & ",H0025 =  " & Refer2("HENY101F12", "H1145", "NENDO = '" & dr.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD"), "").ToString() '退職被保険者等所事業主負担額
                    sql = sql & ",H0026 =  " & Refer2("HENY101F12", "H1146", "NENDO = '" & dr.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD"), "").ToString() '高額療養費
                    ' Writes the same values already added into s1/s2, so H0027 and H0028 agree
                    ' with what H0061 and H0062 contain.
                    sql = sql & ",H0027 =  " & d1_H1148.ToString() '高額医療費共同事業拠出金（再掲）
                    sql = sql & ",H0028 =  " & d1_H1149.ToString() '高額医療費共同事業拠出金（再掲）
                    sql = sql & ",H0029 =  " & Refer2("HENY101F12", "H1291", "NENDO = '" & dr.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD"), "").ToString() '返納金がある場合⇔その他会計・分野に保健事業として整理
                    '' <!--１－２（１）新規加入-->
                    sql = sql & ",H0033 =  " & (d2_H0031 - d2_H0032 - d2_H0034 - d2_H0035).ToString()
                    sql = sql & ",H0037 =  " & d2_H0037.ToString()
                    sql = sql & ",H0038 =  " & d2_H0038.ToString()
                    sql = sql & ",H0041 =  " & Refer2("HENY101F12", "H2141", "NENDO = '" & dr.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD"), "").ToString() '保険給付
                    sql = sql & ",H0042 =  " & Refer2("HENY101F12", "H2142", "NENDO = '" & dr.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD"), "").ToString() '不正利得（返納金）
                    sql = sql & ",H0043 =  " & Refer2("HENY101F12", "H2143", "NENDO = '" & dr.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD"), "").ToString() '損害賠償金
                    sql = sql & ",H0044 =  " & Refer2("HENY101F12", "H2144", "NENDO = '" & dr.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD"), "").ToString() '保険事業とのみなし計算額（調整額）
                    sql = sql & ",H0045 =  " & Refer2("HENY101F12", "H2145", "NENDO = '" & dr.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD"), "").ToString() '退職被保険者等所事業主負担額
                    sql = sql & ",H0046 =  " & Refer2("HENY101F12", "H2146", "NENDO = '" & dr.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD"), "").ToString() '高額療養費
                    sql = sql & ",H0047 =  " & d2_H2148.ToString() '高額医療費共同事業拠出金（再掲）
                    sql = sql & ",H0048 =  " & d2_H2149.ToString() '高額医療費共同事業拠出金（再掲）
                    sql = sql & ",H0049 =  " & Refer2("HENY101F12", "H2291", "NENDO = '" & dr.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD"), "").ToString() '返納金がある場合⇔その他会計・分野に保健事業として整理
                    '' <!--１－３（１）新規加入-->
                    sql = sql & ",H0053 =  " & (d3_H0051 - d3_H0052 - d3_H0054 - d3_H0055).ToString()
                    sql = sql & ",H0057 =  " & d3_H0057.ToString()
                    sql = sql & ",H0058 =  " & d3_H0058.ToString()
                    ' Stored from the variables rather than recomputed in SQL, so H0061 reflects
                    ' any manually kept flag values that went into the sum.
                    sql = sql & ",H0061 =  " & s1_高額合算1.ToString() 'H0017 + H1148 + H0037 + H2148 + H0057
                    sql = sql & ",H0062 =  " & s2_高額合算1.ToString() 'H0018 + H1149 + H0038 + H2149 + H0058
                    sql = sql & ",H0073 =  " & (d3_H0071 - d3_H0072 - d3_H0074 - d3_H0075).ToString()
                    sql = sql & ",H0077 =  " & d3_H0077.ToString()
                    sql = sql & ",H0078 =  " & d3_H0078.ToString()
                    ' Block 3 takes its transfers from the H31xx columns and block 4 takes them
                    ' from H41xx, following the same row key.
                    sql = sql & ",H0081 =  " & Refer2("HENY101F12", "H3141", "NENDO = '" & dr.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD"), "").ToString() '保険給付
                    sql = sql & ",H0082 =  " & Refer2("HENY101F12", "H3142", "NENDO = '" & dr.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD"), "").ToString() '不正利得（返納金）
                    sql = sql & ",H0083 =  " & Refer2("HENY101F12", "H3143", "NENDO = '" & dr.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD"), "").ToString() '損害賠償金
                    sql = sql & ",H0084 =  " & Refer2("HENY101F12", "H3144", "NENDO = '" & dr.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD"), "").ToString() '保険事業とのみなし計算額（調整額）
                    sql = sql & ",H0085 =  " & Refer2("HENY101F12", "H3145", "NENDO = '" & dr.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD"), "").ToString() '退職被保険者等所事業主負担額
                    sql = sql & ",H0087 =  " & d3_H3148.ToString() '高額医療費共同事業拠出金（再掲）
                    sql = sql & ",H0088 =  " & d3_H3149.ToString() '高額医療費共同事業拠出金（再掲）
                    sql = sql & ",H0093 =  " & (d4_H0091 - d4_H0092 - d4_H0094 - d4_H0095).ToString()
                    sql = sql & ",H0097 =  " & d4_H0097.ToString()
                    sql = sql & ",H0098 =  " & d4_H0098.ToString()
                    sql = sql & ",H0101 =  " & Refer2("HENY101F12", "H4141", "NENDO = '" & dr.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD"), "").ToString() '保険給付
                    sql = sql & ",H0102 =  " & Refer2("HENY101F12", "H4142", "NENDO = '" & dr.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD"), "").ToString() '不正利得（返納金）
                    sql = sql & ",H0103 =  " & Refer2("HENY101F12", "H4143", "NENDO = '" & dr.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD"), "").ToString() '損害賠償金
                    sql = sql & ",H0104 =  " & Refer2("HENY101F12", "H4144", "NENDO = '" & dr.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD"), "").ToString() '保険事業とのみなし計算額（調整額）
                    sql = sql & ",H0105 =  " & Refer2("HENY101F12", "H4145", "NENDO = '" & dr.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD"), "").ToString() '退職被保険者等所事業主負担額
                    sql = sql & ",H0107 =  " & d4_H4148.ToString() '高額医療費共同事業拠出金（再掲）
                    sql = sql & ",H0108 =  " & d4_H4149.ToString() '高額医療費共同事業拠出金（再掲）
                    ' Block 5 receives no HENY101F12 transfers. Its amounts reach the totals only
                    ' through s3 and s4.
                    sql = sql & ",H0113 =  " & (d5_H0111 - d5_H0112 - d5_H0114 - d5_H0115).ToString()
                    sql = sql & ",H0117 =  " & d5_H0117.ToString()
                    sql = sql & ",H0118 =  " & d5_H0118.ToString()
                    sql = sql & ",H0121 =  " & s3_高額合算1.ToString() 'H0077 + H3148 + H0097 + H4148 + H0117
                    sql = sql & ",H0122 =  " & s4_高額合算1.ToString() 'H0078 + H3149 + H0098 + H4149 + H0118
                    ' H0136 is written back unchanged, in the same way as H0019, H0149 and H0166.
                    sql = sql & ",H0133 =  " & (d6_H0131 - d6_H0132 - d6_H0134 - d6_H0135).ToString()
                    sql = sql & ",H0136 =  " & d6_H0136.ToString()
                    sql = sql & ",H0137 =  " & d6_H0137.ToString()
                    sql = sql & ",H0138 =  " & d6_H0138.ToString()
                    sql = sql & ",H0143 =  " & (d7_H0141 - d7_H0142 - d7_H0144 - d7_H0145).ToString()
                    sql = sql & ",H0147 =  " & d7_H0147.ToString()
                    sql = sql & ",H0148 =  " & d7_H0148.ToString()
                    sql = sql & ",H0149 =  " & d7_H0149.ToString() '特別健診(10割額）
                    sql = sql & ",H0151 =  " & s5_高額合算2.ToString() 'H0137 + H0147
                    sql = sql & ",H0152 =  " & s6_高額合算2.ToString() 'H0138 + H0148
                    sql = sql & ",H0163 =  " & (d8_H0161 - d8_H0162 - d8_H0164 - d8_H0165).ToString()
                    sql = sql & ",H0166 =  " & d8_H0166.ToString()
                    sql = sql & ",H0167 =  " & d8_H0167.ToString()
                    ' Rounding again leaves a recalculated value unchanged, but it truncates a
                    ' manually kept H0168 that has a fraction.
                    sql = sql & ",H0168 =  " & _commonHelper.Round(d8_H0168, 0, enmRoundType.ROUND_DOWN).ToString() 'H0167 * (0.7 + H0001)
                    sql = sql & ",H0173 =  " & (d9_H0171 - d9_H0172 - d9_H0174 - d9_H0175).ToString()
                    sql = sql & ",H0177 =  " & d9_H0177.ToString()
                    sql = sql & ",H0178 =  " & d9_H0178.ToString()
                    sql = sql & ",H0181 =  " & s7_高額加算3.ToString() 'H0167 + H0177
                    sql = sql & ",H0182 =  " & s8_高額加算3.ToString() 'H0168 + H0178
                    ' The UPDATE also records the grand totals, so any later reader sees H0191,
                    ' H0192 and H0193 that match the per-group columns written in this same
                    ' statement.
                    sql = sql & ",H0191 =  " & 五割額A.ToString() '五割額計
                    sql = sql & ",H0192 =  " & 四割額A.ToString() '四割額計
                    ' Example: 四割額A = 3000 and 五割額A = 8000 give 0.375, stored as 0.3750. When 五割額A
                    ' is 0, the ratio is 0 instead of a division error.
                    sql = sql & ",H0193 =  " & _commonHelper.Round(If(五割額A <> 0, 四割額A / 五割額A, 0D), 4, enmRoundType.ROUND_DOWN).ToString() '加入率

                    ' PKSEQ comes from the current reader row, so each statement touches exactly
                    ' the row whose values built it.
                    sql += " where PKSEQ = " & dr.Item("tb1_PKSEQ") & ";"
                    ' Each row is written by its own statement as soon as it is built. No rollback
                    ' is done here, so rows updated before a failure keep their new values.
                    _database.ExecuteSql(sql)

                Loop
            End If
            ' Reached only after every selected row has been updated, or when none were selected.
            fl_ret = True
        Catch ex As Exception
            ' Prefixes the method name to the message and keeps the original exception as
            ' InnerException, so callers can see which step failed.
            Throw New Exception("H0901更 " & ex.Message, ex)
        Finally
            ' Runs on both the normal and the exception path, so the reader is released even when
            ' an UPDATE or a conversion throws.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try
        ' Because failures leave through the rethrow above, this value is True whenever it is
        ' reached.
        Return fl_ret
    End Function

End Class
