' Recalculates the billing-statement figures stored in HENY0912 for one fiscal year and
' prefecture, and writes them back row by row. H0802更 selects either the current insurer's row or
' the rows of every insurer flagged in 保険者マスタ. For each row it looks up 率 in 基礎率, sums 30
' aggregate columns across HENY09F22 and HENY092F22 for the row's own NENDO, TCD and HCD, and
' derives request amounts and totals. It then issues one UPDATE keyed by PKSEQ. Ten input flags on
' each row decide, pair by pair, whether an amount is recomputed or its stored value is kept and
' written back. Option Strict Off lets reader values be compared and turned into Decimal by late
' binding.
Option Strict Off
Option Explicit On

Imports System.Data.Odbc
Imports Microsoft.VisualBasic.DateAndTime

Partial Public Class ClsKousinH
    '根拠法別請求書（歯科）の更新（H0802更）
    Public Function H0802更(ByVal gikbn1 As Integer) As Boolean
        ' The reader stays open for the whole loop, so each row's UPDATE is issued while this
        ' result set is still being read; the Finally block disposes it whether the loop completes
        ' or throws.
        Dim RuijikeijyoReader As OdbcDataReader = Nothing
        ' Every column gets a tb1_ alias and the loop reads values only through those aliases, so
        ' renaming or dropping a column here means changing each matching RuijikeijyoReader key
        ' below; otherwise the lookup fails at run time and the whole method throws.
        Dim SelSql As String = "select "
        ' PKSEQ is read back only to build the WHERE clause of the UPDATE, which ties each set of
        ' computed values to exactly the row it was read from.
        SelSql = SelSql & " tb1.PKSEQ as tb1_PKSEQ"          'PKSEQ
        ' The row's own NENDO, TCD and HCD, not the class-level filter values, form the key of
        ' every HENY09F22 and HENY092F22 lookup in the loop; NENDO is quoted in those conditions
        ' while TCD and HCD are inserted bare.
        SelSql = SelSql & ",tb1.NENDO as tb1_NENDO"          '年度
        SelSql = SelSql & ",tb1.TUKI as tb1_TUKI"            '月
        SelSql = SelSql & ",tb1.TCD as tb1_TCD"              '都道府県番号
        SelSql = SelSql & ",tb1.HCD as tb1_HCD"              '保険者番号
        SelSql = SelSql & ",tb1.DIV as tb1_DIV"              '区分（１：国保,1:後期,3:国保組合,8:高一、７：国保管内、９：後期管内）
        SelSql = SelSql & ",tb1.CHKKEY as tb1_CHKKEY"        'サイン
        SelSql = SelSql & ",tb1.H0001 as tb1_H0001"          '給付率
        ' H0011 to H0016 feed the first block, which input flag 01 governs; its stored H0017 and
        ' H0018 come into play only when that flag is nonzero.
        SelSql = SelSql & ",tb1.H0011 as tb1_H0011"          '給付費合計
        SelSql = SelSql & ",tb1.H0012 as tb1_H0012"          '一部負担金等対象額
        SelSql = SelSql & ",tb1.H0013 as tb1_H0013"          '給付対象額
        SelSql = SelSql & ",tb1.H0014 as tb1_H0014"          '高額療養費
        SelSql = SelSql & ",tb1.H0015 as tb1_H0015"          '高額介護合算療養費
        SelSql = SelSql & ",tb1.H0016 as tb1_H0016"          '食事療養標準負担額
        SelSql = SelSql & ",tb1.H0017 as tb1_H0017"          '請求額（療養の給付等）
        SelSql = SelSql & ",tb1.H0018 as tb1_H0018"          '請求額（食事療養標準負担額）
        SelSql = SelSql & ",tb1.H0021 as tb1_H0021"          '件数外来
        SelSql = SelSql & ",tb1.H0022 as tb1_H0022"          '日数外来
        SelSql = SelSql & ",tb1.H0023 as tb1_H0023"          '療養給付費等（旧）
        SelSql = SelSql & ",tb1.H0024 as tb1_H0024"          '療養給付費等（新）
        SelSql = SelSql & ",tb1.H0025 as tb1_H0025"          '特別療養費(本人特例)
        SelSql = SelSql & ",tb1.H0026 as tb1_H0026"          '特別療養費(7割給付)
        SelSql = SelSql & ",tb1.H0027 as tb1_H0027"          '減額兼第三者
        SelSql = SelSql & ",tb1.H0028 as tb1_H0028"          '高額療養費
        ' H0031 to H0036 feed the second block under input flag 02, whose stored H0037 and H0038
        ' are kept only when that flag is nonzero.
        SelSql = SelSql & ",tb1.H0031 as tb1_H0031"          '給付費合計
        SelSql = SelSql & ",tb1.H0032 as tb1_H0032"          '一部負担金等対象額
        SelSql = SelSql & ",tb1.H0033 as tb1_H0033"          '給付対象額
        SelSql = SelSql & ",tb1.H0034 as tb1_H0034"          '高額療養費
        SelSql = SelSql & ",tb1.H0035 as tb1_H0035"          '高額介護合算療養費
        SelSql = SelSql & ",tb1.H0036 as tb1_H0036"          '食事療養標準負担額
        SelSql = SelSql & ",tb1.H0037 as tb1_H0037"          '請求額（療養の給付等）
        SelSql = SelSql & ",tb1.H0038 as tb1_H0038"          '請求額（食事療養標準負担額）
        SelSql = SelSql & ",tb1.H0041 as tb1_H0041"          '件数外来
        SelSql = SelSql & ",tb1.H0042 as tb1_H0042"          '日数外来
        SelSql = SelSql & ",tb1.H0043 as tb1_H0043"          '療養給付費等（旧）
        SelSql = SelSql & ",tb1.H0044 as tb1_H0044"          '療養給付費等（新）
        SelSql = SelSql & ",tb1.H0045 as tb1_H0045"          '特別療養費(本人特例)
        SelSql = SelSql & ",tb1.H0046 as tb1_H0046"          '特別療養費(7割給付)
        SelSql = SelSql & ",tb1.H0047 as tb1_H0047"          '減額兼第三者
        SelSql = SelSql & ",tb1.H0048 as tb1_H0048"          '高額療養費
        ' H0051 to H0056 feed the third block under input flag 03; H0061 to H0063 are outputs
        ' only, overwritten from the block totals.
        SelSql = SelSql & ",tb1.H0051 as tb1_H0051"          '給付費合計
        SelSql = SelSql & ",tb1.H0052 as tb1_H0052"          '一部負担金等対象額
        SelSql = SelSql & ",tb1.H0053 as tb1_H0053"          '給付対象額
        SelSql = SelSql & ",tb1.H0054 as tb1_H0054"          '高額療養費
        SelSql = SelSql & ",tb1.H0055 as tb1_H0055"          '高額介護合算療養費
        SelSql = SelSql & ",tb1.H0056 as tb1_H0056"          '食事療養標準負担額
        SelSql = SelSql & ",tb1.H0057 as tb1_H0057"          '請求額（療養の給付等）
        SelSql = SelSql & ",tb1.H0058 as tb1_H0058"          '請求額（食事療養標準負担額）
        SelSql = SelSql & ",tb1.H0061 as tb1_H0061"          '件数外来
        SelSql = SelSql & ",tb1.H0062 as tb1_H0062"          '日数外来
        SelSql = SelSql & ",tb1.H0063 as tb1_H0063"          '療養給付費等（旧）
        ' H0071 to H0075 feed the block under input flag 04; H0081 to H0088 are then overwritten
        ' from the H35xx aggregate codes.
        SelSql = SelSql & ",tb1.H0071 as tb1_H0071"          '給付費合計
        SelSql = SelSql & ",tb1.H0072 as tb1_H0072"          '一部負担金等対象額
        SelSql = SelSql & ",tb1.H0073 as tb1_H0073"          '給付対象額
        SelSql = SelSql & ",tb1.H0074 as tb1_H0074"          '高額療養費
        SelSql = SelSql & ",tb1.H0075 as tb1_H0075"          '高額介護合算療養費
        SelSql = SelSql & ",tb1.H0077 as tb1_H0077"          '請求額（療養の給付等）
        SelSql = SelSql & ",tb1.H0078 as tb1_H0078"          '請求額（食事療養標準負担額）
        SelSql = SelSql & ",tb1.H0081 as tb1_H0081"          '件数外来
        SelSql = SelSql & ",tb1.H0082 as tb1_H0082"          '日数外来
        SelSql = SelSql & ",tb1.H0083 as tb1_H0083"          '療養給付費等（旧）
        SelSql = SelSql & ",tb1.H0084 as tb1_H0084"          '療養給付費等（新）
        SelSql = SelSql & ",tb1.H0085 as tb1_H0085"          '特別療養費（本人特例)
        SelSql = SelSql & ",tb1.H0087 as tb1_H0087"          '減額兼第三者
        SelSql = SelSql & ",tb1.H0088 as tb1_H0088"          '高額療養費
        ' H0091 to H0095 feed the block under input flag 05; H0101 to H0108 are then overwritten
        ' from the H45xx aggregate codes.
        SelSql = SelSql & ",tb1.H0091 as tb1_H0091"          '給付費合計
        SelSql = SelSql & ",tb1.H0092 as tb1_H0092"          '一部負担金等対象額
        SelSql = SelSql & ",tb1.H0093 as tb1_H0093"          '給付対象額
        SelSql = SelSql & ",tb1.H0094 as tb1_H0094"          '高額療養費
        SelSql = SelSql & ",tb1.H0095 as tb1_H0095"          '高額介護合算療養費
        SelSql = SelSql & ",tb1.H0097 as tb1_H0097"          '請求額（療養の給付等）
        SelSql = SelSql & ",tb1.H0098 as tb1_H0098"          '請求額（食事療養標準負担額）
        SelSql = SelSql & ",tb1.H0101 as tb1_H0101"          '件数外来
        SelSql = SelSql & ",tb1.H0102 as tb1_H0102"          '日数外来
        SelSql = SelSql & ",tb1.H0103 as tb1_H0103"          '療養給付費等（旧）
        SelSql = SelSql & ",tb1.H0104 as tb1_H0104"          '療養給付費等（新）
        SelSql = SelSql & ",tb1.H0105 as tb1_H0105"          '特別療養費（本人特例）
        SelSql = SelSql & ",tb1.H0107 as tb1_H0107"          '減額兼第三者
        SelSql = SelSql & ",tb1.H0108 as tb1_H0108"          '高額療養費
        ' H0111 to H0115 feed the block under input flag 06; H0121 to H0123 are outputs only,
        ' rebuilt from the new-side totals.
        SelSql = SelSql & ",tb1.H0111 as tb1_H0111"          '給付費合計
        SelSql = SelSql & ",tb1.H0112 as tb1_H0112"          '一部負担金等対象額
        SelSql = SelSql & ",tb1.H0113 as tb1_H0113"          '給付対象額
        SelSql = SelSql & ",tb1.H0114 as tb1_H0114"          '高額療養費
        SelSql = SelSql & ",tb1.H0115 as tb1_H0115"          '高額介護合算療養費
        SelSql = SelSql & ",tb1.H0117 as tb1_H0117"          '請求額（療養の給付等）
        SelSql = SelSql & ",tb1.H0118 as tb1_H0118"          '請求額（食事療養標準負担額）
        SelSql = SelSql & ",tb1.H0121 as tb1_H0121"          '件数外来
        SelSql = SelSql & ",tb1.H0122 as tb1_H0122"          '日数外来
        SelSql = SelSql & ",tb1.H0123 as tb1_H0123"          '療養給付費等（旧）
        ' H0131 to H0136 feed the block under input flag 07, the first amount in which 率 takes
        ' part.
        SelSql = SelSql & ",tb1.H0131 as tb1_H0131"          '給付費合計
        SelSql = SelSql & ",tb1.H0132 as tb1_H0132"          '一部負担金等対象額
        SelSql = SelSql & ",tb1.H0133 as tb1_H0133"          '給付対象額
        SelSql = SelSql & ",tb1.H0134 as tb1_H0134"          '高額療養費
        SelSql = SelSql & ",tb1.H0135 as tb1_H0135"          '高額介護合算療養費
        SelSql = SelSql & ",tb1.H0136 as tb1_H0136"          '公費負担医療に関する費用
        SelSql = SelSql & ",tb1.H0137 as tb1_H0137"          '請求額（療養の給付等）
        SelSql = SelSql & ",tb1.H0138 as tb1_H0138"          '請求額（食事療養標準負担額）
        ' H0141 to H0146 are inputs to the amounts under input flag 08; H0143, H0147 and H0148 are
        ' rewritten from them.
        SelSql = SelSql & ",tb1.H0141 as tb1_H0141"          '公費負担対象額件数
        SelSql = SelSql & ",tb1.H0142 as tb1_H0142"          '公費負担対象額日数
        SelSql = SelSql & ",tb1.H0143 as tb1_H0143"          '公費負担対象額(給付費等)
        SelSql = SelSql & ",tb1.H0144 as tb1_H0144"          '高額療養費
        SelSql = SelSql & ",tb1.H0145 as tb1_H0145"          '高額介護合算療養費
        SelSql = SelSql & ",tb1.H0146 as tb1_H0146"          '公費負担医療に関する費用
        SelSql = SelSql & ",tb1.H0147 as tb1_H0147"          '請求額（療養の給付等）
        SelSql = SelSql & ",tb1.H0148 as tb1_H0148"          '請求額（食事療養標準負担額）
        SelSql = SelSql & ",tb1.H0151 as tb1_H0151"          '給付費合計
        SelSql = SelSql & ",tb1.H0152 as tb1_H0152"          '一部負担金等対象額
        ' H0161 to H0166 are inputs to the amounts under input flag 09, whose second amount also
        ' uses 率.
        SelSql = SelSql & ",tb1.H0161 as tb1_H0161"          '給付費合計
        SelSql = SelSql & ",tb1.H0162 as tb1_H0162"          '一部負担金等対象額
        SelSql = SelSql & ",tb1.H0163 as tb1_H0163"          '給付対象額
        SelSql = SelSql & ",tb1.H0164 as tb1_H0164"          '高額療養費
        SelSql = SelSql & ",tb1.H0165 as tb1_H0165"          '高額介護合算療養費
        SelSql = SelSql & ",tb1.H0166 as tb1_H0166"          '公費負担医療に関する費用
        SelSql = SelSql & ",tb1.H0167 as tb1_H0167"          '請求額（療養の給付等）
        SelSql = SelSql & ",tb1.H0168 as tb1_H0168"          '請求額（食事療養標準負担額）
        ' H0171 to H0176 are inputs to the amounts under input flag 10; H0181 and H0182 are
        ' outputs only.
        SelSql = SelSql & ",tb1.H0171 as tb1_H0171"          '給付費合計
        SelSql = SelSql & ",tb1.H0172 as tb1_H0172"          '一部負担金等対象額
        SelSql = SelSql & ",tb1.H0173 as tb1_H0173"          '給付対象額
        SelSql = SelSql & ",tb1.H0174 as tb1_H0174"          '高額療養費
        SelSql = SelSql & ",tb1.H0175 as tb1_H0175"          '高額介護合算療養費
        SelSql = SelSql & ",tb1.H0176 as tb1_H0176"          '公費負担医療に関する費用
        SelSql = SelSql & ",tb1.H0177 as tb1_H0177"          '請求額（療養の給付等）
        SelSql = SelSql & ",tb1.H0178 as tb1_H0178"          '請求額（食事療養標準負担額）
        ' H0181, H0182 and H0191 to H0193 are always overwritten by the totals built in the loop.
        SelSql = SelSql & ",tb1.H0181 as tb1_H0181"          '件数合計
        SelSql = SelSql & ",tb1.H0182 as tb1_H0182"          '公費負担医療に関する費用
        SelSql = SelSql & ",tb1.H0191 as tb1_H0191"          '請求額合計
        SelSql = SelSql & ",tb1.H0192 as tb1_H0192"          '決定点数
        SelSql = SelSql & ",tb1.H0193 as tb1_H0193"          '決定率
        ' Each flag guards one pair of request amounts: 0 means recompute from the row's figures,
        ' and any other value means write back the amount already stored (flag 01 for H0017/H0018
        ' through flag 10 for H0177/H0178).
        SelSql = SelSql & ",tb1.入力フラグ01 as tb1_入力フラグ01"
        SelSql = SelSql & ",tb1.入力フラグ02 as tb1_入力フラグ02"
        SelSql = SelSql & ",tb1.入力フラグ03 as tb1_入力フラグ03"
        SelSql = SelSql & ",tb1.入力フラグ04 as tb1_入力フラグ04"
        SelSql = SelSql & ",tb1.入力フラグ05 as tb1_入力フラグ05"
        SelSql = SelSql & ",tb1.入力フラグ06 as tb1_入力フラグ06"
        SelSql = SelSql & ",tb1.入力フラグ07 as tb1_入力フラグ07"
        SelSql = SelSql & ",tb1.入力フラグ08 as tb1_入力フラグ08"
        SelSql = SelSql & ",tb1.入力フラグ09 as tb1_入力フラグ09"
        SelSql = SelSql & ",tb1.入力フラグ10 as tb1_入力フラグ10"
        ' The tb1 alias is needed because the subquery in the WHERE clause refers to tb1.TCD and
        ' tb1.HCD of the outer row.
        SelSql = SelSql & " from HENY0912 as tb1"
        ' gikbn1 is pasted in as a literal, so the database evaluates "0 = 0" or "1 = 1". With 0
        ' only the row of InsurerNumber qualifies; with 1 every insurer whose 保険者マスタ.SEL is 1
        ' qualifies; any other value matches no row. The subquery must return at most one SEL per
        ' TCD and HCD for the comparison to work. The BETWEEN bounds are numeric literals, so HCD
        ' is limited to 1 through 887.
        SelSql = SelSql & "  where tb1.NENDO =  '" & FiscalYear & "' " &
            " and " & " tb1.TCD =  " & PrefectureNumber.ToString & " " &
            " and " & " ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0) or " &
                     "( (select SEL from 保険者マスタ where " & " TCD = tb1.TCD  and  HCD = tb1.HCD)" & "  = 1  and   " & gikbn1.ToString & "= 1)) " &
            " and  tb1.HCD between 001 and 887 "

        ' A failure in the SELECT, a Refer2 lookup, a conversion or an UPDATE lands in the Catch
        ' below. Rows updated before the failure keep their new values, because no rollback is
        ' issued here.
        Try
            ' Reassigned from scratch at the start of each row's statement, so nothing carries
            ' over from the previous row.
            Dim UpSql As String
            RuijikeijyoReader = _database.ExecuteSql2(SelSql)
            ' When nothing matches, for example when gikbn1 is neither 0 nor 1, the loop is
            ' skipped and the method still returns True without changing any row.
            If RuijikeijyoReader.HasRows Then
                ' Each pass makes up to 61 Refer2 lookups and one UPDATE: one lookup for 率, and 30
                ' aggregate codes each read from both HENY09F22 and HENY092F22. Run time therefore
                ' grows directly with the number of selected insurers.
                Do While RuijikeijyoReader.Read


                    ' HCD from 001 to 299 takes 率 from 基礎率 with 区分コード 01, and HCD from 300 to 887
                    ' takes it with 区分コード 05; any other HCD gives 0. Because If() evaluates only
                    ' the chosen branch, at most one lookup runs. The result is rounded to 4
                    ' decimal places before it multiplies any amount.
                    Dim 率 As Decimal = _commonHelper.Round(If(RuijikeijyoReader("tb1_HCD") >= "001" And RuijikeijyoReader("tb1_HCD") <= "299", _
                                                    Refer2("基礎率", "率", "年度 = " & "'" & FiscalYear & "'" & _
                                                                                                 " And 区分コード = 01", _
                                                           ""), _
                                               If((RuijikeijyoReader("tb1_HCD") >= "300" And RuijikeijyoReader("tb1_HCD") <= "887"), _
                                                    Refer2("基礎率", "率", "年度 = " & "'" & FiscalYear & "'" & _
                                                                                                 " And 区分コード = 05", _
                                                           ""), 0)), 4, enmRoundType.ROUND_OFF)
                    ' Under Option Strict Off each reader value is converted to Decimal
                    ' implicitly. A NULL column arrives as DBNull, whose conversion throws, so a
                    ' single NULL in any of these fields aborts the run at this row.
                    Dim 給付費1_旧 As Decimal = RuijikeijyoReader("tb1_H0011") '給付費合計
                    Dim 一部負担金等対象額_旧 As Decimal = RuijikeijyoReader("tb1_H0012") '一部負担金等対象額
                    Dim 食事療養_旧 As Decimal = RuijikeijyoReader("tb1_H0014") '食事療養標準負担額
                    Dim 生活療養_旧 As Decimal = RuijikeijyoReader("tb1_H0015") '生活療養標準負担額
                    Dim 一部負担金等_旧 As Decimal = RuijikeijyoReader("tb1_H0016") '一部負担金等

                    ' Each aggregate value is the sum of the same column in HENY09F22 and
                    ' HENY092F22 for this row's NENDO, TCD and HCD; this pattern repeats for all
                    ' 30 codes. H1502 is written to H0022 and also counted in H0063.
                    Dim 高額療養費外 As Decimal = Refer2("HENY09F22", "H1502", _
                                                       "NENDO = " & "'" & RuijikeijyoReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RuijikeijyoReader("tb1_TCD") & " And " & "HCD" & " = " & RuijikeijyoReader("tb1_HCD"), "") + _
                                                Refer2("HENY092F22", "H1502", _
                                                        "NENDO = " & "'" & RuijikeijyoReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RuijikeijyoReader("tb1_TCD") & " And " & "HCD" & " = " & RuijikeijyoReader("tb1_HCD"), "")
                    ' H1506 goes to H0026 and into the H0063 count; H1508 goes to H0027 and into
                    ' 計1; H1509 goes to H0028, into 計2 and is subtracted in the H0063 count.
                    Dim 食事療養高額 As Decimal = Refer2("HENY09F22", "H1506", _
                                                       "NENDO = " & "'" & RuijikeijyoReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RuijikeijyoReader("tb1_TCD") & " And " & "HCD" & " = " & RuijikeijyoReader("tb1_HCD"), "") + _
                                                Refer2("HENY092F22", "H1506", _
                                                        "NENDO = " & "'" & RuijikeijyoReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RuijikeijyoReader("tb1_TCD") & " And " & "HCD" & " = " & RuijikeijyoReader("tb1_HCD"), "")
                    Dim 生活療養高額 As Decimal = Refer2("HENY09F22", "H1508", _
                                                       "NENDO = " & "'" & RuijikeijyoReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RuijikeijyoReader("tb1_TCD") & " And " & "HCD" & " = " & RuijikeijyoReader("tb1_HCD"), "") + _
                                                Refer2("HENY092F22", "H1508", _
                                                        "NENDO = " & "'" & RuijikeijyoReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RuijikeijyoReader("tb1_TCD") & " And " & "HCD" & " = " & RuijikeijyoReader("tb1_HCD"), "")
                    Dim 食事生活及び一括高額療養費 As Decimal = Refer2("HENY09F22", "H1509", _
                                                       "NENDO = " & "'" & RuijikeijyoReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RuijikeijyoReader("tb1_TCD") & " And " & "HCD" & " = " & RuijikeijyoReader("tb1_HCD"), "") + _
                                                Refer2("HENY092F22", "H1509", _
                                                        "NENDO = " & "'" & RuijikeijyoReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RuijikeijyoReader("tb1_TCD") & " And " & "HCD" & " = " & RuijikeijyoReader("tb1_HCD"), "")

                    ' The second block mirrors the first one column group later: H0031 to H0036
                    ' give the benefit total and deductions used for H0033 and for the flag 02
                    ' amounts.
                    Dim 給付費2_旧 As Decimal = RuijikeijyoReader("tb1_H0031") '給付費合計
                    Dim 一部負担金等対象額_食事療養旧 As Decimal = RuijikeijyoReader("tb1_H0032") '一部負担金等対象額
                    Dim 食事療養_食事療養旧 As Decimal = RuijikeijyoReader("tb1_H0034") '食事療養標準負担額
                    Dim 生活療養_食事療養旧 As Decimal = RuijikeijyoReader("tb1_H0035") '生活療養標準負担額
                    Dim 一部負担金外_食事療養旧 As Decimal = RuijikeijyoReader("tb1_H0036") '一部負担金等
                    ' H2502 goes to H0042 and into the H0063 count, H2506 to H0046 and into H0063,
                    ' H2508 to H0047 and into 計1, and H2509 to H0048, into 計2 and subtracted in
                    ' H0063.
                    Dim 高額療養費外_食事療養旧 As Decimal = Refer2("HENY09F22", "H2502", _
                                                       "NENDO = " & "'" & RuijikeijyoReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RuijikeijyoReader("tb1_TCD") & " And " & "HCD" & " = " & RuijikeijyoReader("tb1_HCD"), "") + _
                                                Refer2("HENY092F22", "H2502", _
                                                      "NENDO = " & "'" & RuijikeijyoReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RuijikeijyoReader("tb1_TCD") & " And " & "HCD" & " = " & RuijikeijyoReader("tb1_HCD"), "")
                    Dim 食事療養高額_食事療養旧 As Decimal = Refer2("HENY09F22", "H2506", _
                                                       "NENDO = " & "'" & RuijikeijyoReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RuijikeijyoReader("tb1_TCD") & " And " & "HCD" & " = " & RuijikeijyoReader("tb1_HCD"), "") + _
                                                Refer2("HENY092F22", "H2506", _
                                                        "NENDO = " & "'" & RuijikeijyoReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RuijikeijyoReader("tb1_TCD") & " And " & "HCD" & " = " & RuijikeijyoReader("tb1_HCD"), "")
                    Dim 生活療養高額_食事療養旧 As Decimal = Refer2("HENY09F22", "H2508", _
                                                       "NENDO = " & "'" & RuijikeijyoReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RuijikeijyoReader("tb1_TCD") & " And " & "HCD" & " = " & RuijikeijyoReader("tb1_HCD"), "") + _
                                                Refer2("HENY092F22", "H2508", _
                                                       "NENDO = " & "'" & RuijikeijyoReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RuijikeijyoReader("tb1_TCD") & " And " & "HCD" & " = " & RuijikeijyoReader("tb1_HCD"), "")
                    Dim 食事生活_食事療養旧 As Decimal = Refer2("HENY09F22", "H2509", _
                                                       "NENDO = " & "'" & RuijikeijyoReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RuijikeijyoReader("tb1_TCD") & " And " & "HCD" & " = " & RuijikeijyoReader("tb1_HCD"), "") + _
                                                Refer2("HENY092F22", "H2509", _
                                                        "NENDO = " & "'" & RuijikeijyoReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RuijikeijyoReader("tb1_TCD") & " And " & "HCD" & " = " & RuijikeijyoReader("tb1_HCD"), "")

                    ' H0054 and H0055 are read into two variables, and both are subtracted when
                    ' H0053 is rebuilt.
                    Dim 給付費3_旧 As Decimal = RuijikeijyoReader("tb1_H0051") '給付費合計
                    Dim 一部負担金等対象額_生活療養旧 As Decimal = RuijikeijyoReader("tb1_H0052") '一部負担金等対象額
                    Dim 生活療養_生活療養旧 As Decimal = RuijikeijyoReader("tb1_H0054") '生活療養標準負担額
                    Dim 生活療養_生活療養 As Decimal = RuijikeijyoReader("tb1_H0055") '生活療養標準負担額
                    Dim 一部負担金等_生活療養旧 As Decimal = RuijikeijyoReader("tb1_H0056") '一部負担金等

                    ' These four values feed only H0073 and the flag 04 amounts.
                    Dim 給付費4 As Decimal = RuijikeijyoReader("tb1_H0071") '給付費合計
                    Dim 一部負担金等対象額4 As Decimal = RuijikeijyoReader("tb1_H0072") '一部負担金等対象額
                    Dim 食事療養4 As Decimal = RuijikeijyoReader("tb1_H0074")
                    Dim 生活療養4 As Decimal = RuijikeijyoReader("tb1_H0075")

                    ' H3502 goes to H0082 and into the H0123 count, H3508 to H0087 and into 計1_新,
                    ' and H3509 to H0088, into 計2_新 and subtracted in H0123.
                    Dim 高額療養費外_生活療養旧 As Decimal = Refer2("HENY09F22", "H3502", _
                                                       "NENDO = " & "'" & RuijikeijyoReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RuijikeijyoReader("tb1_TCD") & " And " & "HCD" & " = " & RuijikeijyoReader("tb1_HCD"), "") + _
                                                Refer2("HENY092F22", "H3502", _
                                                        "NENDO = " & "'" & RuijikeijyoReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RuijikeijyoReader("tb1_TCD") & " And " & "HCD" & " = " & RuijikeijyoReader("tb1_HCD"), "")
                    Dim 食事療養_生活療養旧 As Decimal = Refer2("HENY09F22", "H3508", _
                                                       "NENDO = " & "'" & RuijikeijyoReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RuijikeijyoReader("tb1_TCD") & " And " & "HCD" & " = " & RuijikeijyoReader("tb1_HCD"), "") + _
                                                Refer2("HENY092F22", "H3508", _
                                                        "NENDO = " & "'" & RuijikeijyoReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RuijikeijyoReader("tb1_TCD") & " And " & "HCD" & " = " & RuijikeijyoReader("tb1_HCD"), "")
                    Dim 食事生活_生活療養旧 As Decimal = Refer2("HENY09F22", "H3509", _
                                                       "NENDO = " & "'" & RuijikeijyoReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RuijikeijyoReader("tb1_TCD") & " And " & "HCD" & " = " & RuijikeijyoReader("tb1_HCD"), "") + _
                                                Refer2("HENY092F22", "H3509", _
                                                        "NENDO = " & "'" & RuijikeijyoReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RuijikeijyoReader("tb1_TCD") & " And " & "HCD" & " = " & RuijikeijyoReader("tb1_HCD"), "")

                    ' H0091 to H0095 feed H0093 and the flag 05 amounts.
                    Dim 給付費1_新 As Decimal = RuijikeijyoReader("tb1_H0091") '給付費合計
                    Dim 一部負担金等対象外_新 As Decimal = RuijikeijyoReader("tb1_H0092") '一部負担金等対象額
                    Dim 食事療養_新 As Decimal = RuijikeijyoReader("tb1_H0094") '食事療養標準負担額
                    Dim 生活療養_新 As Decimal = RuijikeijyoReader("tb1_H0095") '生活療養標準負担額

                    ' H4502 goes to H0102 and into the H0123 count, H4508 to H0107 and into 計1_新,
                    ' and H4509 to H0108, into 計2_新 and subtracted in H0123.
                    Dim 高額療養費外_新 As Decimal = Refer2("HENY09F22", "H4502", _
                                                       "NENDO = " & "'" & RuijikeijyoReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RuijikeijyoReader("tb1_TCD") & " And " & "HCD" & " = " & RuijikeijyoReader("tb1_HCD"), "") + _
                                                Refer2("HENY092F22", "H4502", _
                                                        "NENDO = " & "'" & RuijikeijyoReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RuijikeijyoReader("tb1_TCD") & " And " & "HCD" & " = " & RuijikeijyoReader("tb1_HCD"), "")
                    Dim 食事療養高額_新 As Decimal = Refer2("HENY09F22", "H4508", _
                                                       "NENDO = " & "'" & RuijikeijyoReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RuijikeijyoReader("tb1_TCD") & " And " & "HCD" & " = " & RuijikeijyoReader("tb1_HCD"), "") + _
                                                Refer2("HENY092F22", "H4508", _
                                                        "NENDO = " & "'" & RuijikeijyoReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RuijikeijyoReader("tb1_TCD") & " And " & "HCD" & " = " & RuijikeijyoReader("tb1_HCD"), "")
                    Dim 生活療養高額_新 As Decimal = Refer2("HENY09F22", "H4509", _
                                                       "NENDO = " & "'" & RuijikeijyoReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RuijikeijyoReader("tb1_TCD") & " And " & "HCD" & " = " & RuijikeijyoReader("tb1_HCD"), "") + _
                                                Refer2("HENY092F22", "H4509", _
                                                        "NENDO = " & "'" & RuijikeijyoReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RuijikeijyoReader("tb1_TCD") & " And " & "HCD" & " = " & RuijikeijyoReader("tb1_HCD"), "")

                    ' H0111 to H0115 feed H0113 and the flag 06 amounts.
                    Dim 給付費2_新 As Decimal = RuijikeijyoReader("tb1_H0111") '給付費合計
                    Dim 一部負担金等対象外_食事療養新 As Decimal = RuijikeijyoReader("tb1_H0112") '一部負担金等対象額
                    Dim 食事療養_食事療養新 As Decimal = RuijikeijyoReader("tb1_H0114") '食事療養標準負担額
                    Dim 生活療養_食事療養新 As Decimal = RuijikeijyoReader("tb1_H0115") '生活療養標準負担額

                    ' H0131 to H0135 feed H0133 and the flag 07 amounts, while H0136 is written
                    ' back unchanged.
                    Dim 給付費3_新 As Decimal = RuijikeijyoReader("tb1_H0131") '給付費合計
                    Dim 一部負担金等対象外_生活療養新 As Decimal = RuijikeijyoReader("tb1_H0132") '一部負担金等対象額
                    Dim 食事療養_生活療養新 As Decimal = RuijikeijyoReader("tb1_H0134") '食事療養標準負担額
                    Dim 生活療養_生活療養新 As Decimal = RuijikeijyoReader("tb1_H0135") '生活療養標準負担額
                    Dim 公費負担医療_生活療養新 As Decimal = RuijikeijyoReader("tb1_H0136") '公費負担医療に関する費用

                    ' These H014x values feed H0143 and the flag 08 amounts (公费2_請求額1/2), not the
                    ' flag 07 ones, so the group number in a variable name is one behind the
                    ' amount it feeds.
                    Dim 公費1_給付費 As Decimal = RuijikeijyoReader("tb1_H0141") '件数外来
                    Dim 公費1_一部負担対象 As Decimal = RuijikeijyoReader("tb1_H0142") '日数外来
                    Dim 公費1_一部負担生保 As Decimal = RuijikeijyoReader("tb1_H0144") '公費負担額
                    Dim 公費1_一部負担食事 As Decimal = RuijikeijyoReader("tb1_H0145") '対象額（食事）
                    Dim 公費1_一部負担生活 As Decimal = RuijikeijyoReader("tb1_H0146") '対象額（生活）

                    ' These H016x values feed H0163, H0166 and the flag 09 amounts (公費3_請求額1/2).
                    Dim 公費2_給付費 As Decimal = RuijikeijyoReader("tb1_H0161") '件数外来
                    Dim 公費2_一部負担対象 As Decimal = RuijikeijyoReader("tb1_H0162") '日数外来
                    Dim 公費2_一部負担生保 As Decimal = RuijikeijyoReader("tb1_H0164") '公費負担額
                    Dim 公費2_一部負担食事 As Decimal = RuijikeijyoReader("tb1_H0165") '対象額（食事）
                    Dim 公費2_一部負担生活 As Decimal = RuijikeijyoReader("tb1_H0166") '対象額（生活）

                    ' These H017x values feed H0173 and the flag 10 amounts (公費_療養の給付等1/2).
                    Dim 公費3_給付費 As Decimal = RuijikeijyoReader("tb1_H0171") '件数外来
                    Dim 公費3_一部負担対象 As Decimal = RuijikeijyoReader("tb1_H0172") '日数外来
                    Dim 公費3_一部負担生保 As Decimal = RuijikeijyoReader("tb1_H0174") '公費負担額
                    Dim 公費3_一部負担食事 As Decimal = RuijikeijyoReader("tb1_H0175") '対象額（食事）
                    Dim 公費3_一部負担生活 As Decimal = RuijikeijyoReader("tb1_H0176") '対象額（生活）

                    ' With flag 01 at 0, the first amount is H0011 minus H0014; for example 100000
                    ' − 3000 = 97000. Any other flag value keeps the stored H0017, which is then
                    ' written back unchanged.
                    Dim 請求額1_療養の給付等 As Decimal = If(RuijikeijyoReader("tb1_入力フラグ01") = 0, 給付費1_旧 - 食事療養_旧, RuijikeijyoReader("tb1_H0017"))
                    ' With flag 01 at 0 this is H0012 plus H0016; otherwise the stored H0018 is
                    ' kept.
                    Dim 請求額2_療養の給付等 As Decimal = If(RuijikeijyoReader("tb1_入力フラグ01") = 0, 一部負担金等対象額_旧 + 一部負担金等_旧, RuijikeijyoReader("tb1_H0018"))

                    ' This must be computed before the next line, which takes 80% of it. When flag
                    ' 02 is nonzero, both amounts come from the stored H0037 and H0038 instead.
                    Dim 請求額1_食事療養標準負担額 As Decimal = If(RuijikeijyoReader("tb1_入力フラグ02") = 0, 給付費2_旧 - 食事療養_食事療養旧, RuijikeijyoReader("tb1_H0037"))
                    ' The amount is multiplied by 8/10 and rounded to 0 digits with ROUND_DOWN,
                    ' and H0036 is added to the result; for example 12347 × 8 / 10 = 9877.6 before
                    ' rounding.
                    Dim 請求額2_食事療養標準負担額 As Decimal = If(RuijikeijyoReader("tb1_入力フラグ02") = 0, _commonHelper.Round(請求額1_食事療養標準負担額 * 8 / 10, 0, enmRoundType.ROUND_DOWN) + 一部負担金外_食事療養旧, RuijikeijyoReader("tb1_H0038"))

                    ' Same pattern as flag 02, for the H005x block under flag 03: H0051 minus
                    ' H0054, with 80% of that, rounded, plus H0056 for the second amount.
                    Dim 請求額1_生活療養標準負担額 As Decimal = If(RuijikeijyoReader("tb1_入力フラグ03") = 0, 給付費3_旧 - 生活療養_生活療養旧, RuijikeijyoReader("tb1_H0057"))
                    Dim 請求額2_生活療養標準負担額 As Decimal = If(RuijikeijyoReader("tb1_入力フラグ03") = 0, _commonHelper.Round(請求額1_生活療養標準負担額 * 8 / 10, 0, enmRoundType.ROUND_DOWN) + 一部負担金等_生活療養旧, RuijikeijyoReader("tb1_H0058"))

                    ' 計1 is written to H0061 and is one of the four parts of 件数. It mixes the
                    ' three first amounts with the H1508 and H2508 aggregates.
                    Dim 計1 As Decimal = 請求額1_療養の給付等 + 生活療養高額 + 請求額1_食事療養標準負担額 + 生活療養高額_食事療養旧 + 請求額1_生活療養標準負担額

                    ' 計2 is written to H0062 and feeds 点数, combining the three second amounts with
                    ' the H1509 and H2509 aggregates.
                    Dim 計2 As Decimal = 請求額2_療養の給付等 + 食事生活及び一括高額療養費 + 請求額2_食事療養標準負担額 + 食事生活_食事療養旧 + 請求額2_生活療養標準負担額

                    ' With flag 04 at 0, the second amount is simply H0072 with nothing added,
                    ' unlike the older blocks.
                    Dim 請求額1_新 As Decimal = If(RuijikeijyoReader("tb1_入力フラグ04") = 0, 給付費4 - 食事療養4, RuijikeijyoReader("tb1_H0077"))
                    Dim 請求額2_新 As Decimal = If(RuijikeijyoReader("tb1_入力フラグ04") = 0, 一部負担金等対象額4, RuijikeijyoReader("tb1_H0078"))

                    ' Flag 05 governs this pair and flag 06 the next one; each falls back to its
                    ' own stored H009x or H011x columns.
                    Dim 請求額1_公費_新 As Decimal = If(RuijikeijyoReader("tb1_入力フラグ05") = 0, 給付費1_新 - 食事療養_新, RuijikeijyoReader("tb1_H0097"))
                    Dim 請求額2_公費_新 As Decimal = If(RuijikeijyoReader("tb1_入力フラグ05") = 0, 一部負担金等対象外_新, RuijikeijyoReader("tb1_H0098"))
                    Dim 請求額1_入院時_新 As Decimal = If(RuijikeijyoReader("tb1_入力フラグ06") = 0, 給付費2_新 - 食事療養_食事療養新, RuijikeijyoReader("tb1_H0117"))
                    Dim 請求額2_入院時_新 As Decimal = If(RuijikeijyoReader("tb1_入力フラグ06") = 0, 一部負担金等対象外_食事療養新, RuijikeijyoReader("tb1_H0118"))

                    ' 計1_新 is written to H0121 and added into 件数, mixing the three new-side first
                    ' amounts with the H3508 and H4508 aggregates.
                    Dim 計1_新 As Decimal = 請求額1_新 + 食事療養_生活療養旧 + 請求額1_公費_新 + 食事療養高額_新 + 請求額1_入院時_新
                    ' 計2_新 is written to H0122 and added into 点数, using the H3509 and H4509
                    ' aggregates.
                    Dim 計2_新 As Decimal = 請求額2_新 + 食事生活_生活療養旧 + 請求額2_公費_新 + 生活療養高額_新 + 請求額2_入院時_新

                    ' With flag 07 at 0, the first amount is H0131 minus H0134; otherwise the
                    ' stored H0137 and H0138 are both kept.
                    Dim 公費1_請求額1 As Decimal = If(RuijikeijyoReader("tb1_入力フラグ07") = 0, 給付費3_新 - 食事療養_生活療養新, RuijikeijyoReader("tb1_H0137"))
                    ' The 80% share and the 率 share are rounded down separately and then added.
                    ' This can come out one below rounding amount × (0.8 + 率) once: 1006 with 率
                    ' 0.15 gives 804.8 → 804 plus 150.9 → 150, which is 954, while 1006 × 0.95 =
                    ' 955.7 → 955.
                    Dim 公費1_請求額2 As Decimal = If(RuijikeijyoReader("tb1_入力フラグ07") = 0, _commonHelper.Round(公費1_請求額1 * 8 / 10, 0, enmRoundType.ROUND_DOWN) + _commonHelper.Round(公費1_請求額1 * 率, 0, enmRoundType.ROUND_DOWN), RuijikeijyoReader("tb1_H0138"))

                    ' With flag 08 at 0, the first amount is H0141 minus H0144 and the second is
                    ' H0142 plus H0146.
                    Dim 公費2_請求額1 As Decimal = If(RuijikeijyoReader("tb1_入力フラグ08") = 0, 公費1_給付費 - 公費1_一部負担生保, RuijikeijyoReader("tb1_H0147"))
                    Dim 公費2_請求額2 As Decimal = If(RuijikeijyoReader("tb1_入力フラグ08") = 0, 公費1_一部負担対象 + 公費1_一部負担生活, RuijikeijyoReader("tb1_H0148"))

                    ' These sums are written to H0151 and H0152 and counted once more in 件数 and
                    ' 点数.
                    Dim 公費_計1 As Decimal = 公費1_請求額1 + 公費2_請求額1
                    Dim 公費_計2 As Decimal = 公費1_請求額2 + 公費2_請求額2

                    ' With flag 09 at 0, the first amount is H0161 minus H0164.
                    Dim 公費3_請求額1 As Decimal = If(RuijikeijyoReader("tb1_入力フラグ09") = 0, 公費2_給付費 - 公費2_一部負担生保, RuijikeijyoReader("tb1_H0167"))
                    ' The factor is built in Double because 0.8 is a Double literal; for example
                    ' 10000 × (0.8 + 0.1) = 9000. When flag 09 is nonzero, the stored H0168 is
                    ' used here and is rounded down again before it is written.
                    Dim 公費3_請求額2 As Decimal = If(RuijikeijyoReader("tb1_入力フラグ09") = 0, _commonHelper.Round(公費3_請求額1 * (0.8 + 率), 0, enmRoundType.ROUND_DOWN), RuijikeijyoReader("tb1_H0168"))

                    ' With flag 10 at 0, the pair is H0171 minus H0174 and H0172 plus H0176;
                    ' otherwise the stored H0177 and H0178 are kept.
                    Dim 公費_療養の給付等1 As Decimal = If(RuijikeijyoReader("tb1_入力フラグ10") = 0, 公費3_給付費 - 公費3_一部負担生保, RuijikeijyoReader("tb1_H0177"))
                    Dim 公費_療養の給付等2 As Decimal = If(RuijikeijyoReader("tb1_入力フラグ10") = 0, 公費3_一部負担対象 + 公費3_一部負担生活, RuijikeijyoReader("tb1_H0178"))

                    ' These two sums go to H0181 and H0182 and are the last parts of 件数 and 点数.
                    Dim 公費_食事1 As Decimal = 公費3_請求額1 + 公費_療養の給付等1
                    Dim 公費_食事2 As Decimal = 公費3_請求額2 + 公費_療養の給付等2

                    ' 件数 adds the four first-amount totals and is written to H0191. 点数 adds the
                    ' matching second-amount totals and goes to H0192; together they give the
                    ' H0193 ratio.
                    Dim 件数 As Decimal = 計1 + 計1_新 + 公費_計1 + 公費_食事1
                    Dim 点数 As Decimal = 計2 + 計2_新 + 公費_計2 + 公費_食事2

                    ' Each SET value is appended as plain text from a Decimal or a Refer2 sum, and
                    ' only the columns named here change. Everything else selected for the row
                    ' stays as it is.
                    UpSql = "UPDATE HENY0912 SET "
                    ' 率 already carries 4 decimal places, so this rounding writes the same value
                    ' that was used in the calculations.
                    UpSql = UpSql & " H0001 =  " & _commonHelper.Round(率, 4, enmRoundType.ROUND_OFF) '給付率
                    ' H0013 is H0011 minus H0012, H0014 and H0015; for example 100000 − 20000 −
                    ' 3000 − 0 = 77000. H0016 is not part of this subtraction.
                    UpSql = UpSql & ",H0013 =  " & 給付費1_旧 - 一部負担金等対象額_旧 - 食事療養_旧 - 生活療養_旧 '給付対象額
                    ' When flag 01 is nonzero, these two assignments write back the stored H0017
                    ' and H0018 unchanged.
                    UpSql = UpSql & ",H0017 =  " & 請求額1_療養の給付等 '請求額（療養の給付等）
                    UpSql = UpSql & ",H0018 =  " & 請求額2_療養の給付等 '請求額（療養の給付等）
                    ' H0021 receives the H1501 aggregate summed over both tables; it is used
                    ' nowhere else.
                    UpSql = UpSql & ",H0021 =  " & Refer2("HENY09F22", "H1501", _
                              "NENDO = " & "'" & RuijikeijyoReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RuijikeijyoReader("tb1_TCD") & " And " & "HCD" & " = " & RuijikeijyoReader("tb1_HCD"), "") + _
                       Refer2("HENY092F22", "H1501", _
                             "NENDO = " & "'" & RuijikeijyoReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RuijikeijyoReader("tb1_TCD") & " And " & "HCD" & " = " & RuijikeijyoReader("tb1_HCD"), "") '件数外来
                    ' The H1502 sum already computed for the H0063 count is reused here, so both
                    ' places see the same value.
                    UpSql = UpSql & ",H0022 =  " & 高額療養費外 '日数外来
                    ' H0023 to H0025 take the H1503, H1504 and H1505 sums directly, each from a
                    ' fresh pair of lookups.
                    UpSql = UpSql & ",H0023 =  " & Refer2("HENY09F22", "H1503", _
                              "NENDO = " & "'" & RuijikeijyoReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RuijikeijyoReader("tb1_TCD") & " And " & "HCD" & " = " & RuijikeijyoReader("tb1_HCD"), "") + _
                       Refer2("HENY092F22", "H1503", _
                              "NENDO = " & "'" & RuijikeijyoReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RuijikeijyoReader("tb1_TCD") & " And " & "HCD" & " = " & RuijikeijyoReader("tb1_HCD"), "") '療養給付費等（旧）
                    UpSql = UpSql & ",H0024 =  " & Refer2("HENY09F22", "H1504", _
                              "NENDO = " & "'" & RuijikeijyoReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RuijikeijyoReader("tb1_TCD") & " And " & "HCD" & " = " & RuijikeijyoReader("tb1_HCD"), "") + _
                       Refer2("HENY092F22", "H1504", _
                              "NENDO = " & "'" & RuijikeijyoReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RuijikeijyoReader("tb1_TCD") & " And " & "HCD" & " = " & RuijikeijyoReader("tb1_HCD"), "") '療養給付費等（新）
                    UpSql = UpSql & ",H0025 =  " & Refer2("HENY09F22", "H1505", _
                              "NENDO = " & "'" & RuijikeijyoReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RuijikeijyoReader("tb1_TCD") & " And " & "HCD" & " = " & RuijikeijyoReader("tb1_HCD"), "") + _
                       Refer2("HENY092F22", "H1505", _
                              "NENDO = " & "'" & RuijikeijyoReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RuijikeijyoReader("tb1_TCD") & " And " & "HCD" & " = " & RuijikeijyoReader("tb1_HCD"), "") '特別療養費(本人特例)
                    ' H0026 to H0028 reuse the H1506, H1508 and H1509 sums that also feed 計1, 計2
                    ' and the H0063 count.
                    UpSql = UpSql & ",H0026 =  " & 食事療養高額
                    UpSql = UpSql & ",H0027 =  " & 生活療養高額 '高額
                    UpSql = UpSql & ",H0028 =  " & 食事生活及び一括高額療養費 '高額

                    ' H0033 subtracts H0032, H0034 and H0035 from H0031; H0036 is left out of it
                    ' and goes only into the flag 02 second amount.
                    UpSql = UpSql & ",H0033 =  " & 給付費2_旧 - 一部負担金等対象額_食事療養旧 - 食事療養_食事療養旧 - 生活療養_食事療養旧 '給付対象額
                    UpSql = UpSql & ",H0037 =  " & 請求額1_食事療養標準負担額 '請求額（療養の給付等）
                    UpSql = UpSql & ",H0038 =  " & 請求額2_食事療養標準負担額 '請求額（療養の給付等）
                    ' H0041 and H0043 to H0045 take the H2501 and H2503 to H2505 sums, following
                    ' the same layout as H0021 to H0025.
                    UpSql = UpSql & ",H0041 =  " & Refer2("HENY09F22", "H2501", _
                              "NENDO = " & "'" & RuijikeijyoReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RuijikeijyoReader("tb1_TCD") & " And " & "HCD" & " = " & RuijikeijyoReader("tb1_HCD"), "") + _
                       Refer2("HENY092F22", "H2501", _
                              "NENDO = " & "'" & RuijikeijyoReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RuijikeijyoReader("tb1_TCD") & " And " & "HCD" & " = " & RuijikeijyoReader("tb1_HCD"), "") '件数外来
                    UpSql = UpSql & ",H0042 =  " & 高額療養費外_食事療養旧 '日数外来
                    UpSql = UpSql & ",H0043 =  " & Refer2("HENY09F22", "H2503", _
                              "NENDO = " & "'" & RuijikeijyoReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RuijikeijyoReader("tb1_TCD") & " And " & "HCD" & " = " & RuijikeijyoReader("tb1_HCD"), "") + _
                       Refer2("HENY092F22", "H2503", _
                              "NENDO = " & "'" & RuijikeijyoReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RuijikeijyoReader("tb1_TCD") & " And " & "HCD" & " = " & RuijikeijyoReader("tb1_HCD"), "") '療養給付費等（旧）
                    UpSql = UpSql & ",H0044 =  " & Refer2("HENY09F22", "H2504", _
                              "NENDO = " & "'" & RuijikeijyoReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RuijikeijyoReader("tb1_TCD") & " And " & "HCD" & " = " & RuijikeijyoReader("tb1_HCD"), "") + _
                       Refer2("HENY092F22", "H2504", _
                              "NENDO = " & "'" & RuijikeijyoReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RuijikeijyoReader("tb1_TCD") & " And " & "HCD" & " = " & RuijikeijyoReader("tb1_HCD"), "") '療養給付費等（新）
                    UpSql = UpSql & ",H0045 =  " & Refer2("HENY09F22", "H2505", _
                              "NENDO = " & "'" & RuijikeijyoReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RuijikeijyoReader("tb1_TCD") & " And " & "HCD" & " = " & RuijikeijyoReader("tb1_HCD"), "") + _
                       Refer2("HENY092F22", "H2505", _
                              "NENDO = " & "'" & RuijikeijyoReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RuijikeijyoReader("tb1_TCD") & " And " & "HCD" & " = " & RuijikeijyoReader("tb1_HCD"), "") '特別療養費(本人特例)
                    ' H0046 to H0048 reuse the H2506, H2508 and H2509 sums.
                    UpSql = UpSql & ",H0046 =  " & 食事療養高額_食事療養旧
                    UpSql = UpSql & ",H0047 =  " & 生活療養高額_食事療養旧
                    UpSql = UpSql & ",H0048 =  " & 食事生活_食事療養旧 '高額

                    ' Both H0054 and H0055 are taken away from H0051, along with H0052.
                    UpSql = UpSql & ",H0053 =  " & 給付費3_旧 - 一部負担金等対象額_生活療養旧 - 生活療養_生活療養旧 - 生活療養_生活療養 '給付対象額
                    UpSql = UpSql & ",H0057 =  " & 請求額1_生活療養標準負担額 '請求額（療養の給付等）
                    UpSql = UpSql & ",H0058 =  " & 請求額2_生活療養標準負担額 '請求額（療養の給付等）
                    UpSql = UpSql & ",H0061 =  " & 計1 '件数外来
                    ' The H0063 count that follows applies only to HCD 001 to 299 and is 0
                    ' otherwise. It is (H1502 + H1506 − H1509) + (H2502 + H2506 − H2509); for
                    ' example 10 + 2 − 1 + 5 + 1 − 0 = 17.
                    UpSql = UpSql & ",H0062 =  " & 計2 '件数外来

                    '食事，生活件数の算定
                    UpSql = UpSql & ",H0063 =  " & If(RuijikeijyoReader("tb1_HCD") >= "001" And RuijikeijyoReader("tb1_HCD") <= "299", _
                                            高額療養費外 + 食事療養高額 - 食事生活及び一括高額療養費 + _
                                            (高額療養費外_食事療養旧 + 食事療養高額_食事療養旧 - 食事生活_食事療養旧), 0)

                    ' H0073 subtracts H0072, H0074 and H0075 from H0071.
                    UpSql = UpSql & ",H0073 =  " & 給付費4 - 一部負担金等対象額4 - 食事療養4 - 生活療養4 '給付対象額
                    UpSql = UpSql & ",H0077 =  " & 請求額1_新 '請求額（療養の給付等）
                    UpSql = UpSql & ",H0078 =  " & 請求額2_新 '請求額（療養の給付等）
                    ' H0081 and H0083 to H0085 take the H3501 and H3503 to H3505 sums, in the same
                    ' layout as the older blocks.
                    UpSql = UpSql & ",H0081 =  " & Refer2("HENY09F22", "H3501", _
                              "NENDO = " & "'" & RuijikeijyoReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RuijikeijyoReader("tb1_TCD") & " And " & "HCD" & " = " & RuijikeijyoReader("tb1_HCD"), "") + _
                       Refer2("HENY092F22", "H3501", _
                              "NENDO = " & "'" & RuijikeijyoReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RuijikeijyoReader("tb1_TCD") & " And " & "HCD" & " = " & RuijikeijyoReader("tb1_HCD"), "") '件数外来
                    ' H0082 reuses the H3502 sum that is also part of the H0123 count.
                    UpSql = UpSql & ",H0082 =  " & 高額療養費外_生活療養旧 '日数外来
                    UpSql = UpSql & ",H0083 =  " & Refer2("HENY09F22", "H3503", _
                              "NENDO = " & "'" & RuijikeijyoReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RuijikeijyoReader("tb1_TCD") & " And " & "HCD" & " = " & RuijikeijyoReader("tb1_HCD"), "") + _
                       Refer2("HENY092F22", "H3503", _
                              "NENDO = " & "'" & RuijikeijyoReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RuijikeijyoReader("tb1_TCD") & " And " & "HCD" & " = " & RuijikeijyoReader("tb1_HCD"), "") '療養給付費等（旧）
                    UpSql = UpSql & ",H0084 =  " & Refer2("HENY09F22", "H3504", _
                              "NENDO = " & "'" & RuijikeijyoReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RuijikeijyoReader("tb1_TCD") & " And " & "HCD" & " = " & RuijikeijyoReader("tb1_HCD"), "") + _
                       Refer2("HENY092F22", "H3504", _
                              "NENDO = " & "'" & RuijikeijyoReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RuijikeijyoReader("tb1_TCD") & " And " & "HCD" & " = " & RuijikeijyoReader("tb1_HCD"), "") '療養給付費等（新）
                    UpSql = UpSql & ",H0085 =  " & Refer2("HENY09F22", "H3505", _
                              "NENDO = " & "'" & RuijikeijyoReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RuijikeijyoReader("tb1_TCD") & " And " & "HCD" & " = " & RuijikeijyoReader("tb1_HCD"), "") + _
                       Refer2("HENY092F22", "H3505", _
                              "NENDO = " & "'" & RuijikeijyoReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RuijikeijyoReader("tb1_TCD") & " And " & "HCD" & " = " & RuijikeijyoReader("tb1_HCD"), "") '特別療養費(本人特例)
                    ' H0087 takes the H3508 sum and H0088 the H3509 sum; both are also used in
                    ' 計1_新 and 計2_新.
                    UpSql = UpSql & ",H0087 =  " & 食事療養_生活療養旧
                    UpSql = UpSql & ",H0088 =  " & 食事生活_生活療養旧
                    ' H0093 subtracts H0092, H0094 and H0095 from H0091.
                    UpSql = UpSql & ",H0093 =  " & 給付費1_新 - 一部負担金等対象外_新 - 食事療養_新 - 生活療養_新 '給付対象額
                    UpSql = UpSql & ",H0097 =  " & 請求額1_公費_新 '請求額（療養の給付等）
                    UpSql = UpSql & ",H0098 =  " & 請求額2_公費_新 '請求額（療養の給付等）
                    ' H0101 and H0103 to H0105 take the H4501 and H4503 to H4505 sums.
                    UpSql = UpSql & ",H0101 =  " & Refer2("HENY09F22", "H4501", _
                              "NENDO = " & "'" & RuijikeijyoReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RuijikeijyoReader("tb1_TCD") & " And " & "HCD" & " = " & RuijikeijyoReader("tb1_HCD"), "") + _
                       Refer2("HENY092F22", "H4501", _
                              "NENDO = " & "'" & RuijikeijyoReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RuijikeijyoReader("tb1_TCD") & " And " & "HCD" & " = " & RuijikeijyoReader("tb1_HCD"), "") '件数外来
                    ' H0102 reuses the H4502 sum that also feeds the H0123 count.
                    UpSql = UpSql & ",H0102 =  " & 高額療養費外_新 '日数外来
                    UpSql = UpSql & ",H0103 =  " & Refer2("HENY09F22", "H4503", _
                              "NENDO = " & "'" & RuijikeijyoReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RuijikeijyoReader("tb1_TCD") & " And " & "HCD" & " = " & RuijikeijyoReader("tb1_HCD"), "") + _
                       Refer2("HENY092F22", "H4503", _
                              "NENDO = " & "'" & RuijikeijyoReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RuijikeijyoReader("tb1_TCD") & " And " & "HCD" & " = " & RuijikeijyoReader("tb1_HCD"), "") '療養給付費等（旧）
                    UpSql = UpSql & ",H0104 =  " & Refer2("HENY09F22", "H4504", _
                              "NENDO = " & "'" & RuijikeijyoReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RuijikeijyoReader("tb1_TCD") & " And " & "HCD" & " = " & RuijikeijyoReader("tb1_HCD"), "") + _
                       Refer2("HENY092F22", "H4504", _
                              "NENDO = " & "'" & RuijikeijyoReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RuijikeijyoReader("tb1_TCD") & " And " & "HCD" & " = " & RuijikeijyoReader("tb1_HCD"), "") '療養給付費等（新）
                    UpSql = UpSql & ",H0105 =  " & Refer2("HENY09F22", "H4505", _
                              "NENDO = " & "'" & RuijikeijyoReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RuijikeijyoReader("tb1_TCD") & " And " & "HCD" & " = " & RuijikeijyoReader("tb1_HCD"), "") + _
                       Refer2("HENY092F22", "H4505", _
                              "NENDO = " & "'" & RuijikeijyoReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RuijikeijyoReader("tb1_TCD") & " And " & "HCD" & " = " & RuijikeijyoReader("tb1_HCD"), "") '特別療養費(本人特例)
                    ' H0107 and H0108 reuse the H4508 and H4509 sums from the new-side totals.
                    UpSql = UpSql & ",H0107 =  " & 食事療養高額_新
                    UpSql = UpSql & ",H0108 =  " & 生活療養高額_新
                    ' H0113 subtracts H0112, H0114 and H0115 from H0111.
                    UpSql = UpSql & ",H0113 =  " & 給付費2_新 - 一部負担金等対象外_食事療養新 - 食事療養_食事療養新 - 生活療養_食事療養新 '給付対象額
                    UpSql = UpSql & ",H0117 =  " & 請求額1_入院時_新 '請求額（療養の給付等）
                    UpSql = UpSql & ",H0118 =  " & 請求額2_入院時_新 '請求額（療養の給付等）
                    UpSql = UpSql & ",H0121 =  " & 計1_新
                    ' The H0123 count that follows applies only to HCD 001 to 299 and is 0
                    ' otherwise. It is (H3502 − H3509) + (H4502 − H4509); for example 8 − 2 + 6 −
                    ' 1 = 11.
                    UpSql = UpSql & ",H0122 =  " & 計2_新

                    '食事，生活件数更正の算定
                    UpSql = UpSql & ",H0123 =  " & If(RuijikeijyoReader("tb1_HCD") >= "001" And RuijikeijyoReader("tb1_HCD") <= "299", _
                                            高額療養費外_生活療養旧 - 食事生活_生活療養旧 + (高額療養費外_新 - 生活療養高額_新), 0)

                    ' H0133 subtracts H0132, H0134 and H0135 from H0131, and H0136 is written back
                    ' as it was read.
                    UpSql = UpSql & ",H0133 =  " & 給付費3_新 - 一部負担金等対象外_生活療養新 - 食事療養_生活療養新 - 生活療養_生活療養新 '給付対象額
                    UpSql = UpSql & ",H0136 =  " & 公費負担医療_生活療養新
                    ' These are the flag 07 pair, either recomputed with 率 or kept from storage.
                    UpSql = UpSql & ",H0137 =  " & 公費1_請求額1 '請求額(給付費等)
                    UpSql = UpSql & ",H0138 =  " & 公費1_請求額2 '請求額（食事等）
                    ' H0143 subtracts H0142, H0144 and H0145 from H0141; H0146 is not part of it.
                    UpSql = UpSql & ",H0143 =  " & 公費1_給付費 - 公費1_一部負担対象 - 公費1_一部負担生保 - 公費1_一部負担食事 '給付対象額
                    UpSql = UpSql & ",H0147 =  " & 公費2_請求額1 '請求額（給付費等）
                    UpSql = UpSql & ",H0148 =  " & 公費2_請求額2 '請求額（食事等）
                    ' H0151 and H0152 are written from 公費_計1 and 公費_計2, the sums of the flag 07
                    ' and flag 08 amounts.
                    UpSql = UpSql & ",H0151 =  " & 公費_計1 '計件数
                    UpSql = UpSql & ",H0152 =  " & 公費_計2 '計件数
                    ' H0163 is rebuilt the same way from the H016x inputs, and H0166 is written
                    ' back as read.
                    UpSql = UpSql & ",H0163 =  " & 公費2_給付費 - 公費2_一部負担対象 - 公費2_一部負担生保 - 公費2_一部負担食事 '給付対象額
                    UpSql = UpSql & ",H0166 =  " & 公費2_一部負担生活
                    UpSql = UpSql & ",H0167 =  " & 公費3_請求額1
                    ' The extra ROUND_DOWN covers the stored H0168 kept when flag 09 is nonzero; a
                    ' freshly computed value is already whole.
                    UpSql = UpSql & ",H0168 =  " & _commonHelper.Round(公費3_請求額2, 0, enmRoundType.ROUND_DOWN) '請求額（食事等）
                    ' H0173 follows the same subtraction pattern, using the H017x inputs.
                    UpSql = UpSql & ",H0173 =  " & 公費3_給付費 - 公費3_一部負担対象 - 公費3_一部負担生保 - 公費3_一部負担食事 '給付対象額
                    UpSql = UpSql & ",H0177 =  " & 公費_療養の給付等1 '請求額（給付費等）
                    UpSql = UpSql & ",H0178 =  " & 公費_療養の給付等2 '請求額（食事等）

                    ' H0181 and H0182 take the combined flag 09 and flag 10 amounts.
                    UpSql = UpSql & ",H0181 =  " & 公費_食事1 '計件数
                    UpSql = UpSql & ",H0182 =  " & 公費_食事2 '計点数

                    ' H0191 and H0192 receive 件数 and 点数, which are the sums of all four section
                    ' totals.
                    UpSql = UpSql & ",H0191 =  " & 件数 '請求額合計
                    UpSql = UpSql & ",H0192 =  " & 点数 '決定点数
                    ' The ratio is 点数 / 件数 rounded down to 4 digits, for example 2000 / 3000 =
                    ' 0.66666… → 0.6666. When 件数 is 0 it writes 0 instead of dividing.
                    UpSql = UpSql & ",H0193 =  " & _commonHelper.Round(If(件数 <> 0, 点数 / 件数, 0), 4, enmRoundType.ROUND_DOWN) '決定率

                    ' The WHERE clause on PKSEQ limits each statement to the single row just read.
                    UpSql += " where PKSEQ = " & RuijikeijyoReader("tb1_PKSEQ") & ";"
                    ' Each row is written as soon as it is computed, so rows processed before a
                    ' failure stay updated.
                    _database.ExecuteSql(UpSql)
                Loop
            End If
            ' Set only after every row has been processed. Failures throw instead, so the caller
            ' sees either True or an exception.
            H0802更 = True
        Catch ex As Exception
            ' The method name is prefixed to the message and the original exception is kept as the
            ' inner exception.
            Throw New Exception("H0802更 " & ex.Message, ex)
        Finally
            ' The reader is still Nothing when the SELECT itself failed, so it is disposed only if
            ' it was opened.
            If RuijikeijyoReader IsNot Nothing Then
                RuijikeijyoReader.Dispose()
            End If
        End Try
    End Function

End Class
