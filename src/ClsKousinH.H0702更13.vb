' Recalculates the derived ratio and amount columns of each selected HENY08021 row and writes them
' back to that row. A select for one fiscal year and prefecture is built, with an insurer filter
' switched by gikbn1. For each row read, totals for the same NENDO, TCD and HCD are fetched from
' HENY1011 and HENY072 through Refer2. Ratios are cut to 4 decimals and amounts to whole units,
' then one UPDATE keyed on PKSEQ is sent per row while the reader is still open. Any exception is
' rethrown with the method name in front, and the reader is disposed in Finally.
Option Explicit On
Imports System.Data.Odbc

Partial Public Class ClsKousinH

    '*-----------------------------------------------------------------------------------------------
    '* 機能      : 抽出･設定
    '*-----------------------------------------------------------------------------------------------
    Public Function H0702更13(ByVal gikbn1 As Integer) As Boolean

        ' Starts as Nothing so the Finally block can tell whether the query ever returned a reader
        ' before disposing it.
        Dim rs As OdbcDataReader = Nothing

        H0702更13 = False

        Dim gSQL As String
        ' Each column gets a tb1_ alias, and the reader is indexed by these aliases below, so
        ' renaming an alias means changing the matching rs(...) lookups too.
        gSQL = "select "
        gSQL = gSQL & " tb1.PKSEQ as tb1_PKSEQ"
        gSQL = gSQL & ",tb1.NENDO as tb1_NENDO"
        gSQL = gSQL & ",tb1.TUKI as tb1_TUKI"
        gSQL = gSQL & ",tb1.TCD as tb1_TCD"
        gSQL = gSQL & ",tb1.HCD as tb1_HCD"
        gSQL = gSQL & ",tb1.DIV as tb1_DIV"
        gSQL = gSQL & ",tb1.CHKKEY as tb1_CHKKEY"
        gSQL = gSQL & ",tb1.H1021 as tb1_H1021"
        gSQL = gSQL & ",tb1.H1022 as tb1_H1022"
        gSQL = gSQL & ",tb1.H1023 as tb1_H1023"
        gSQL = gSQL & ",tb1.H1031 as tb1_H1031"
        gSQL = gSQL & ",tb1.H1032 as tb1_H1032"
        gSQL = gSQL & ",tb1.H1033 as tb1_H1033"
        gSQL = gSQL & ",tb1.H104101 as tb1_H104101"
        gSQL = gSQL & ",tb1.H104102 as tb1_H104102"
        gSQL = gSQL & ",tb1.H104103 as tb1_H104103"
        gSQL = gSQL & ",tb1.H104104 as tb1_H104104"
        gSQL = gSQL & ",tb1.H104105 as tb1_H104105"
        gSQL = gSQL & ",tb1.H104106 as tb1_H104106"
        gSQL = gSQL & ",tb1.H104107 as tb1_H104107"
        gSQL = gSQL & ",tb1.H104108 as tb1_H104108"
        gSQL = gSQL & ",tb1.H104109 as tb1_H104109"
        gSQL = gSQL & ",tb1.H104201 as tb1_H104201"
        gSQL = gSQL & ",tb1.H104202 as tb1_H104202"
        gSQL = gSQL & ",tb1.H104203 as tb1_H104203"
        gSQL = gSQL & ",tb1.H104204 as tb1_H104204"
        gSQL = gSQL & ",tb1.H104205 as tb1_H104205"
        gSQL = gSQL & ",tb1.H104206 as tb1_H104206"
        gSQL = gSQL & ",tb1.H104207 as tb1_H104207"
        gSQL = gSQL & ",tb1.H104208 as tb1_H104208"
        gSQL = gSQL & ",tb1.H104209 as tb1_H104209"
        gSQL = gSQL & ",tb1.H104301 as tb1_H104301"
        gSQL = gSQL & ",tb1.H104302 as tb1_H104302"
        gSQL = gSQL & ",tb1.H104303 as tb1_H104303"
        gSQL = gSQL & ",tb1.H104304 as tb1_H104304"
        gSQL = gSQL & ",tb1.H104305 as tb1_H104305"
        gSQL = gSQL & ",tb1.H104306 as tb1_H104306"
        gSQL = gSQL & ",tb1.H104307 as tb1_H104307"
        gSQL = gSQL & ",tb1.H104308 as tb1_H104308"
        gSQL = gSQL & ",tb1.H104309 as tb1_H104309"
        gSQL = gSQL & ",tb1.H104601 as tb1_H104601"
        gSQL = gSQL & ",tb1.H104602 as tb1_H104602"
        gSQL = gSQL & ",tb1.H104603 as tb1_H104603"
        gSQL = gSQL & ",tb1.H104604 as tb1_H104604"
        gSQL = gSQL & ",tb1.H104605 as tb1_H104605"
        gSQL = gSQL & ",tb1.H104606 as tb1_H104606"
        gSQL = gSQL & ",tb1.H104607 as tb1_H104607"
        gSQL = gSQL & ",tb1.H104608 as tb1_H104608"
        gSQL = gSQL & ",tb1.H104609 as tb1_H104609"
        gSQL = gSQL & ",tb1.H104701 as tb1_H104701"
        gSQL = gSQL & ",tb1.H104702 as tb1_H104702"
        gSQL = gSQL & ",tb1.H104703 as tb1_H104703"
        gSQL = gSQL & ",tb1.H104704 as tb1_H104704"
        gSQL = gSQL & ",tb1.H104705 as tb1_H104705"
        gSQL = gSQL & ",tb1.H104706 as tb1_H104706"
        gSQL = gSQL & ",tb1.H104707 as tb1_H104707"
        gSQL = gSQL & ",tb1.H104708 as tb1_H104708"
        gSQL = gSQL & ",tb1.H104709 as tb1_H104709"
        gSQL = gSQL & ",tb1.H1171 as tb1_H1171"
        gSQL = gSQL & ",tb1.H1173 as tb1_H1173"
        gSQL = gSQL & ",tb1.H1177 as tb1_H1177"
        gSQL = gSQL & ",tb1.H1181 as tb1_H1181"
        gSQL = gSQL & ",tb1.H1183 as tb1_H1183"
        gSQL = gSQL & ",tb1.H1187 as tb1_H1187"
        gSQL = gSQL & " from HENY08021 as tb1"
        ' gikbn1 is pasted in as a literal, so each branch becomes a constant test. With 0, "0 =
        ' 0" holds and only rows of InsurerNumber match. With 1, "1= 1" holds and rows of any
        ' insurer whose 保険者マスタ SEL is 1 match. Any other value makes both branches false and
        ' selects nothing. Either way HCD must also lie between 300 and 887, both ends included.
        gSQL = gSQL & "  where tb1.NENDO = " & " " & "'" & FiscalYear & "'" & " " & " and " & " tb1.TCD = " & " " & PrefectureNumber.ToString & " " & " and " _
                    & " (" & "(tb1.HCD = " & " " & InsurerNumber.ToString & " " & " and " & "  " & gikbn1.ToString & " " & "= 0)" & " or " _
                            & "( (select SEL from 保険者マスタ where " & " TCD = tb1.TCD " & " and " & " HCD = tb1.HCD) " & " = 1 " _
                            & " and " & "  " & gikbn1.ToString & "= 1)" & ") " _
                            & " and " & " tb1.HCD between 300 and 887 "

        Try
            Dim x As String

            'UPGRADE_WARNING: オブジェクト db.ExecuteSql2() のデフォルト プロパティを解決できませんでした。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"' をクリックしてください。
            rs = _database.ExecuteSql2(gSQL)

            ' With no matching rows nothing is updated, and the function still reaches the True
            ' result.
            If rs.HasRows Then

                Do Until rs.Read() = False

                    Dim H0011_0014_計_ウチ介護_計 As Decimal
                    ' Refer2 gets the table, an expression of column differences and a condition
                    ' on the current row's NENDO, TCD and HCD. Whether this total or the next one
                    ' is non-zero decides, further down, between the proportional path and the
                    ' remainder path.
                    H0011_0014_計_ウチ介護_計 = Refer2("HENY1011", "H0011-H0014+H0071-H0074+H0171-H0174",
                                    "NENDO = " & "'" & rs("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rs("tb1_TCD") & " And " & "HCD" & " = " & rs("tb1_HCD"), "")
                    Dim H0031_0034_計_ウチ長寿_計 As Decimal
                    H0031_0034_計_ウチ長寿_計 = Refer2("HENY1011", "H0031-H0034+H0051-H0054+H0091-H0094+H0111-H0114+H0161-H0164",
                                    "NENDO = " & "'" & rs("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rs("tb1_TCD") & " And " & "HCD" & " = " & rs("tb1_HCD"), "")

                    ' The nine H1041xx counts are the numerators of the shares below. A DBNull in
                    ' any of them cannot be converted to Decimal, so it throws and aborts the
                    ' whole run through the Catch.
                    Dim H104101新_被保険者数_基金合計 As Decimal = rs("tb1_H104101")
                    Dim H104102新_被保険者数_介護医療分 As Decimal = rs("tb1_H104102")
                    Dim H104103新_被保険者数_後期高齢 As Decimal = rs("tb1_H104103")
                    Dim H104104新_被保険者数_退職者医療 As Decimal = rs("tb1_H104104")
                    Dim H104105新_被保険者数_一般拠出金その他 As Decimal = rs("tb1_H104105")
                    Dim H104106新_被保険者数_旧老人患者 As Decimal = rs("tb1_H104106")
                    Dim H104107新_被保険者数_老人保健1_5 As Decimal = rs("tb1_H104107")
                    Dim H104108新_被保険者数_退職者給付 As Decimal = rs("tb1_H104108")
                    Dim H104109新_被保険者数_保険給付その他 As Decimal = rs("tb1_H104109")
                    ' The nine H1046xx values are written back unchanged and are used only as
                    ' multipliers for the H1047xx products.
                    Dim H104601新_歳出_一般拠出金 As Decimal = rs("tb1_H104601")
                    Dim H104602新_歳出_負担額_保険給付 As Decimal = rs("tb1_H104602")
                    Dim H104603新_歳出_負担額_事業費納付金 As Decimal = rs("tb1_H104603")
                    Dim H104604新_歳出_負担額_準備金積立額 As Decimal = rs("tb1_H104604")
                    Dim H104605新_歳出_交付金収入額_移送費等 As Decimal = rs("tb1_H104605")
                    Dim H104606新_歳出_交付金収入額_財政安定化事業 As Decimal = rs("tb1_H104606")
                    Dim H104607新_歳出_単県高額医療費負担金_県繰入金等 As Decimal = rs("tb1_H104607")
                    Dim H104608新_歳出_単県高額医療費負担金_事業主拠出 As Decimal = rs("tb1_H104608")
                    Dim H104609新_歳出_単県高額医療費負担金_その他 As Decimal = rs("tb1_H104609")
                    Dim H1171_新_被保険者数_計 As Decimal = H104101新_被保険者数_基金合計 + H104102新_被保険者数_介護医療分 + H104103新_被保険者数_後期高齢 + H104104新_被保険者数_退職者医療 + H104105新_被保険者数_一般拠出金その他 + H104106新_被保険者数_旧老人患者 + H104107新_被保険者数_老人保健1_5 + H104108新_被保険者数_退職者給付 + H104109新_被保険者数_保険給付その他
                    ' Common denominator for every share below: the two HENY1011 totals plus the
                    ' sum of the nine counts.
                    Dim H1181_新_歳出_計 As Decimal = H0011_0014_計_ウチ介護_計 + H0031_0034_計_ウチ長寿_計 + H1171_新_被保険者数_計
                    ' This HENY072 value (its H0074 column) is the amount split across the nine
                    ' items, and it is stored in H1183.
                    Dim H0072_新_歳出_介護納付金_医療分 As Decimal = Refer2("HENY072", "H0074",
                                    "NENDO = " & "'" & rs("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rs("tb1_TCD") & " And " & "HCD" & " = " & rs("tb1_HCD"), "")

                    ' Each share is count / H1181, truncated to 4 decimals, or 0 when H1181 is 0
                    ' to avoid dividing by zero. Example: 250 / 1000 gives 0.25, while 1 / 3 gives
                    ' 0.3333, not 0.3334.
                    Dim 退職者医療分 As Decimal = _commonHelper.Round(If(H1181_新_歳出_計 = 0, 0, H104101新_被保険者数_基金合計 / H1181_新_歳出_計), 4, enmRoundType.ROUND_DOWN)
                    Dim 後期高齢者支援金分 As Decimal = _commonHelper.Round(If(H1181_新_歳出_計 = 0, 0, H104102新_被保険者数_介護医療分 / H1181_新_歳出_計), 4, enmRoundType.ROUND_DOWN)
                    Dim 一般拠出金分 As Decimal = _commonHelper.Round(If(H1181_新_歳出_計 = 0, 0, H104103新_被保険者数_後期高齢 / H1181_新_歳出_計), 4, enmRoundType.ROUND_DOWN)
                    Dim 老人保健拠出金分 As Decimal = _commonHelper.Round(If(H1181_新_歳出_計 = 0, 0, H104104新_被保険者数_退職者医療 / H1181_新_歳出_計), 4, enmRoundType.ROUND_DOWN)
                    Dim 事務費拠出金分 As Decimal = _commonHelper.Round(If(H1181_新_歳出_計 = 0, 0, H104105新_被保険者数_一般拠出金その他 / H1181_新_歳出_計), 4, enmRoundType.ROUND_DOWN)
                    Dim 旧老人医療費分 As Decimal = _commonHelper.Round(If(H1181_新_歳出_計 = 0, 0, H104106新_被保険者数_旧老人患者 / H1181_新_歳出_計), 4, enmRoundType.ROUND_DOWN)
                    Dim 退職者給付分 As Decimal = _commonHelper.Round(If(H1181_新_歳出_計 = 0, 0, H104107新_被保険者数_老人保健1_5 / H1181_新_歳出_計), 4, enmRoundType.ROUND_DOWN)
                    Dim 退対拠出金分 As Decimal = _commonHelper.Round(If(H1181_新_歳出_計 = 0, 0, H104108新_被保険者数_退職者給付 / H1181_新_歳出_計), 4, enmRoundType.ROUND_DOWN)
                    Dim 特定健康診査等負担金分 As Decimal = _commonHelper.Round(If(H1181_新_歳出_計 = 0, 0, H104109新_被保険者数_保険給付その他 / H1181_新_歳出_計), 4, enmRoundType.ROUND_DOWN)

                    ' Takes the first share as what is left after the other eight, so the nine
                    ' shares add up to exactly 1 despite truncation. Example: if the eight sum to
                    ' 0.6666, this is 0.3334.
                    Dim 前期高齢者納付金等_保険者数分_計 As Decimal = 1 - (後期高齢者支援金分 + 一般拠出金分 + 老人保健拠出金分 + 事務費拠出金分 + 旧老人医療費分 + 退職者給付分 + 退対拠出金分 + 特定健康診査等負担金分)
                    ' These 計 copies equal the raw shares. The two paths chosen below therefore
                    ' differ only for the first item, which takes either its own share or the
                    ' remainder.
                    Dim 後期高齢者支援金分計 As Decimal = 後期高齢者支援金分
                    Dim 一般拠出金分計 As Decimal = 一般拠出金分
                    Dim 老人保健拠出金分計 As Decimal = 老人保健拠出金分
                    Dim 事務費拠出金分計 As Decimal = 事務費拠出金分
                    Dim 旧老人医療費分計 As Decimal = 旧老人医療費分
                    Dim 退職者給付分計 As Decimal = 退職者給付分
                    Dim 退対拠出金分計 As Decimal = 退対拠出金分
                    Dim 特定健康診査等負担金分計 As Decimal = 特定健康診査等負担金分

                    ' When H1181 is 0 every share is 0. When either HENY1011 total is non-zero
                    ' each item keeps its own truncated share. Otherwise the first item takes the
                    ' remainder from above.
                    Dim 退職者医療分_計 As Decimal = If(H1181_新_歳出_計 = 0, 0, If(H0011_0014_計_ウチ介護_計 <> 0 Or H0031_0034_計_ウチ長寿_計 <> 0, 退職者医療分, 前期高齢者納付金等_保険者数分_計))
                    Dim 後期高齢者支援金分_計 As Decimal = If(H1181_新_歳出_計 = 0, 0, If(H0011_0014_計_ウチ介護_計 <> 0 Or H0031_0034_計_ウチ長寿_計 <> 0, 後期高齢者支援金分, 後期高齢者支援金分計))
                    Dim 一般拠出金分_計 As Decimal = If(H1181_新_歳出_計 = 0, 0, If(H0011_0014_計_ウチ介護_計 <> 0 Or H0031_0034_計_ウチ長寿_計 <> 0, 一般拠出金分, 一般拠出金分計))
                    Dim 老人保健拠出金分_計 As Decimal = If(H1181_新_歳出_計 = 0, 0, If(H0011_0014_計_ウチ介護_計 <> 0 Or H0031_0034_計_ウチ長寿_計 <> 0, 老人保健拠出金分, 老人保健拠出金分計))
                    Dim 事務費拠出金分_計 As Decimal = If(H1181_新_歳出_計 = 0, 0, If(H0011_0014_計_ウチ介護_計 <> 0 Or H0031_0034_計_ウチ長寿_計 <> 0, 事務費拠出金分, 事務費拠出金分計))
                    Dim 旧老人医療費分_計 As Decimal = If(H1181_新_歳出_計 = 0, 0, If(H0011_0014_計_ウチ介護_計 <> 0 Or H0031_0034_計_ウチ長寿_計 <> 0, 旧老人医療費分, 旧老人医療費分計))
                    Dim 退職者給付分_計 As Decimal = If(H1181_新_歳出_計 = 0, 0, If(H0011_0014_計_ウチ介護_計 <> 0 Or H0031_0034_計_ウチ長寿_計 <> 0, 退職者給付分, 退職者給付分計))
                    Dim 退対拠出金分_計 As Decimal = If(H1181_新_歳出_計 = 0, 0, If(H0011_0014_計_ウチ介護_計 <> 0 Or H0031_0034_計_ウチ長寿_計 <> 0, 退対拠出金分, 退対拠出金分計))
                    Dim 特定健康診査等負担金分_計 As Decimal = If(H1181_新_歳出_計 = 0, 0, If(H0011_0014_計_ウチ介護_計 <> 0 Or H0031_0034_計_ウチ長寿_計 <> 0, 特定健康診査等負担金分, 特定健康診査等負担金分計))

                    ' A zero share makes the raw count itself the amount, not a product. Otherwise
                    ' the amount is H0072 × share, truncated to whole units. Example: 1,000,000 ×
                    ' 0.3333 gives 333,300.
                    Dim 補助金額_退職者医療分 As Decimal = _commonHelper.Round(If(退職者医療分_計 = 0, H104101新_被保険者数_基金合計, H0072_新_歳出_介護納付金_医療分 * 退職者医療分_計), 0, enmRoundType.ROUND_DOWN)
                    Dim 補助金額_後期高齢者支援金分 As Decimal = _commonHelper.Round(If(後期高齢者支援金分_計 = 0, H104102新_被保険者数_介護医療分, H0072_新_歳出_介護納付金_医療分 * 後期高齢者支援金分_計), 0, enmRoundType.ROUND_DOWN)
                    Dim 補助金額_一般拠出金分 As Decimal = _commonHelper.Round(If(一般拠出金分_計 = 0, H104103新_被保険者数_後期高齢, H0072_新_歳出_介護納付金_医療分 * 一般拠出金分_計), 0, enmRoundType.ROUND_DOWN)
                    Dim 補助金額_老人保健拠出金分 As Decimal = _commonHelper.Round(If(老人保健拠出金分_計 = 0, H104104新_被保険者数_退職者医療, H0072_新_歳出_介護納付金_医療分 * 老人保健拠出金分_計), 0, enmRoundType.ROUND_DOWN)
                    Dim 補助金額_事務費拠出金分 As Decimal = _commonHelper.Round(If(事務費拠出金分_計 = 0, H104105新_被保険者数_一般拠出金その他, H0072_新_歳出_介護納付金_医療分 * 事務費拠出金分_計), 0, enmRoundType.ROUND_DOWN)
                    Dim 補助金額_旧老人医療費分 As Decimal = _commonHelper.Round(If(旧老人医療費分_計 = 0, H104106新_被保険者数_旧老人患者, H0072_新_歳出_介護納付金_医療分 * 旧老人医療費分_計), 0, enmRoundType.ROUND_DOWN)
                    Dim 補助金額_退職者給付分 As Decimal = _commonHelper.Round(If(退職者給付分_計 = 0, H104107新_被保険者数_老人保健1_5, H0072_新_歳出_介護納付金_医療分 * 退職者給付分_計), 0, enmRoundType.ROUND_DOWN)
                    Dim 補助金額_退対拠出金分 As Decimal = _commonHelper.Round(If(退対拠出金分_計 = 0, H104108新_被保険者数_退職者給付, H0072_新_歳出_介護納付金_医療分 * 退対拠出金分_計), 0, enmRoundType.ROUND_DOWN)
                    Dim 補助金額_特定健康診査等負担金分 As Decimal = _commonHelper.Round(If(特定健康診査等負担金分_計 = 0, H104109新_被保険者数_保険給付その他, H0072_新_歳出_介護納付金_医療分 * 特定健康診査等負担金分_計), 0, enmRoundType.ROUND_DOWN)

                    ' H0072 minus the other eight amounts, so in the remainder path the nine
                    ' amounts add up to H0072 exactly. Example: 1,000,000 − 666,600 gives 333,400.
                    Dim 補助金額_退職者医療分_残額 As Decimal = H0072_新_歳出_介護納付金_医療分 - (補助金額_後期高齢者支援金分 + 補助金額_一般拠出金分 + 補助金額_老人保健拠出金分 + 補助金額_事務費拠出金分 + 補助金額_旧老人医療費分 + 補助金額_退職者給付分 + 補助金額_退対拠出金分 + 補助金額_特定健康診査等負担金分)
                    Dim 補助金額_後期高齢者支援金分計 As Decimal = 補助金額_後期高齢者支援金分
                    Dim 補助金額_一般拠出金分計 As Decimal = 補助金額_一般拠出金分
                    Dim 補助金額_老人保健拠出金分計 As Decimal = 補助金額_老人保健拠出金分
                    Dim 補助金額_事務費拠出金分計 As Decimal = 補助金額_事務費拠出金分
                    Dim 補助金額_旧老人医療費分計 As Decimal = 補助金額_旧老人医療費分
                    Dim 補助金額_退職者給付分計 As Decimal = 補助金額_退職者給付分
                    Dim 補助金額_退対拠出金分計 As Decimal = 補助金額_退対拠出金分
                    Dim 補助金額_特定健康診査等負担金分計 As Decimal = 補助金額_特定健康診査等負担金分

                    ' Same choice as for the shares: either total non-zero keeps the computed
                    ' amount, otherwise the first item takes the remaining amount. The other eight
                    ' are identical on both paths.
                    Dim H104301新_補助金額_退職者医療分 As Decimal = If(H0011_0014_計_ウチ介護_計 <> 0 Or H0031_0034_計_ウチ長寿_計 <> 0, 補助金額_退職者医療分, 補助金額_退職者医療分_残額)
                    Dim H104302新_補助金額_後期高齢者支援金分 As Decimal = If(H0011_0014_計_ウチ介護_計 <> 0 Or H0031_0034_計_ウチ長寿_計 <> 0, 補助金額_後期高齢者支援金分, 補助金額_後期高齢者支援金分計)
                    Dim H104303新_補助金額_一般拠出金分 As Decimal = If(H0011_0014_計_ウチ介護_計 <> 0 Or H0031_0034_計_ウチ長寿_計 <> 0, 補助金額_一般拠出金分, 補助金額_一般拠出金分計)
                    Dim H104304新_補助金額_老人保健拠出金分 As Decimal = If(H0011_0014_計_ウチ介護_計 <> 0 Or H0031_0034_計_ウチ長寿_計 <> 0, 補助金額_老人保健拠出金分, 補助金額_老人保健拠出金分計)
                    Dim H104305新_補助金額_事務費拠出金分 As Decimal = If(H0011_0014_計_ウチ介護_計 <> 0 Or H0031_0034_計_ウチ長寿_計 <> 0, 補助金額_事務費拠出金分, 補助金額_事務費拠出金分計)
                    Dim H104306新_補助金額_旧老人医療費分 As Decimal = If(H0011_0014_計_ウチ介護_計 <> 0 Or H0031_0034_計_ウチ長寿_計 <> 0, 補助金額_旧老人医療費分, 補助金額_旧老人医療費分計)
                    Dim H104307新_補助金額_退職者給付分 As Decimal = If(H0011_0014_計_ウチ介護_計 <> 0 Or H0031_0034_計_ウチ長寿_計 <> 0, 補助金額_退職者給付分, 補助金額_退職者給付分計)
                    Dim H104308新_補助金額_退対拠出金分 As Decimal = If(H0011_0014_計_ウチ介護_計 <> 0 Or H0031_0034_計_ウチ長寿_計 <> 0, 補助金額_退対拠出金分, 補助金額_退対拠出金分計)
                    Dim H104309新_補助金額_特定健康診査等負担金分 As Decimal = If(H0011_0014_計_ウチ介護_計 <> 0 Or H0031_0034_計_ウチ長寿_計 <> 0, 補助金額_特定健康診査等負担金分, 補助金額_特定健康診査等負担金分計)

                    ' Pairs each H1043xx amount with the H1046xx value of the same position (01
                    ' with 01 through 09 with 09), multiplies them and truncates to whole units.
                    Dim H104701新_歳出_負担額_一般拠出金_保険給付 As Decimal = _commonHelper.Round(H104301新_補助金額_退職者医療分 * H104601新_歳出_一般拠出金, 0, enmRoundType.ROUND_DOWN)
                    Dim H104702新_歳出_負担額_一般拠出金_事業費納付金 As Decimal = _commonHelper.Round(H104302新_補助金額_後期高齢者支援金分 * H104602新_歳出_負担額_保険給付, 0, enmRoundType.ROUND_DOWN)
                    Dim H104703新_歳出_負担額_一般拠出金_準備金積立額 As Decimal = _commonHelper.Round(H104303新_補助金額_一般拠出金分 * H104603新_歳出_負担額_事業費納付金, 0, enmRoundType.ROUND_DOWN)
                    Dim H104704新_歳出_負担額_一般拠出金_その他 As Decimal = _commonHelper.Round(H104304新_補助金額_老人保健拠出金分 * H104604新_歳出_負担額_準備金積立額, 0, enmRoundType.ROUND_DOWN)
                    Dim H104705新_歳出_交付金等_一般拠出金_移送費等 As Decimal = _commonHelper.Round(H104305新_補助金額_事務費拠出金分 * H104605新_歳出_交付金収入額_移送費等, 0, enmRoundType.ROUND_DOWN)
                    Dim H104706新_歳出_交付金等_一般拠出金_財政安定化事業 As Decimal = _commonHelper.Round(H104306新_補助金額_旧老人医療費分 * H104606新_歳出_交付金収入額_財政安定化事業, 0, enmRoundType.ROUND_DOWN)
                    Dim H104707新_歳出_負担額_単県高額医療費負担金_県繰入金等 As Decimal = _commonHelper.Round(H104307新_補助金額_退職者給付分 * H104607新_歳出_単県高額医療費負担金_県繰入金等, 0, enmRoundType.ROUND_DOWN)
                    Dim H104708新_歳出_負担額_単県高額医療費負担金_事業主拠出 As Decimal = _commonHelper.Round(H104308新_補助金額_退対拠出金分 * H104608新_歳出_単県高額医療費負担金_事業主拠出, 0, enmRoundType.ROUND_DOWN)
                    Dim H104709新_歳出_負担額_単県高額医療費負担金_その他 As Decimal = _commonHelper.Round(H104309新_補助金額_特定健康診査等負担金分 * H104609新_歳出_単県高額医療費負担金_その他, 0, enmRoundType.ROUND_DOWN)

                    ' Three cases. If the H0011 total is non-zero, the ratio is the H0031 total /
                    ' H1181, or 0 when H1181 is 0. Otherwise it is 0 when the H0031 total is 0.
                    ' Otherwise it is 1 minus the sum of the nine chosen shares. The result is
                    ' truncated to 4 decimals. Example: H0031 total 300 with H1181 1000 gives 0.3.
                    Dim H1032_新_被保険者数_介護医療分_年間率 As Decimal = _commonHelper.Round(If(H0011_0014_計_ウチ介護_計 <> 0, If(H1181_新_歳出_計 <> 0, H0031_0034_計_ウチ長寿_計 / H1181_新_歳出_計, 0), If(H0031_0034_計_ウチ長寿_計 = 0, 0, 1 - (退職者医療分_計 + 後期高齢者支援金分_計 + 一般拠出金分_計 + 老人保健拠出金分_計 + 事務費拠出金分_計 + 旧老人医療費分_計 + 退職者給付分_計 + 退対拠出金分_計 + 特定健康診査等負担金分_計))), 4, enmRoundType.ROUND_DOWN)
                    Dim H1177_新_歳出_計_保険給付 As Decimal = H104701新_歳出_負担額_一般拠出金_保険給付 + H104702新_歳出_負担額_一般拠出金_事業費納付金 + H104703新_歳出_負担額_一般拠出金_準備金積立額 + H104704新_歳出_負担額_一般拠出金_その他 + H104705新_歳出_交付金等_一般拠出金_移送費等 + H104706新_歳出_交付金等_一般拠出金_財政安定化事業 + H104707新_歳出_負担額_単県高額医療費負担金_県繰入金等 + H104708新_歳出_負担額_単県高額医療費負担金_事業主拠出 + H104709新_歳出_負担額_単県高額医療費負担金_その他
                    Dim H1173_新_歳出_計_その他 As Decimal = H104301新_補助金額_退職者医療分 + H104302新_補助金額_後期高齢者支援金分 + H104303新_補助金額_一般拠出金分 + H104304新_補助金額_老人保健拠出金分 + H104305新_補助金額_事務費拠出金分 + H104306新_補助金額_旧老人医療費分 + H104307新_補助金額_退職者給付分 + H104308新_補助金額_退対拠出金分 + H104309新_補助金額_特定健康診査等負担金分
                    ' If the H0011 total is non-zero, this is H0072 × H1032, except that a zero
                    ' ratio falls back to the raw H0031 total. If the H0011 total is 0, it is 0
                    ' when the H0031 total is 0, otherwise H0072 minus the nine amounts. The
                    ' result is truncated to whole units.
                    Dim H1033_新_被保険者数_介護医療分_その他_計 As Decimal = _commonHelper.Round(If(H0011_0014_計_ウチ介護_計 <> 0, If(H1032_新_被保険者数_介護医療分_年間率 = 0, H0031_0034_計_ウチ長寿_計, H0072_新_歳出_介護納付金_医療分 * H1032_新_被保険者数_介護医療分_年間率), If(H0031_0034_計_ウチ長寿_計 = 0, 0, H0072_新_歳出_介護納付金_医療分 - H1173_新_歳出_計_その他)), 0, enmRoundType.ROUND_DOWN)
                    ' Takes what remains of H0072 after H1033 and the nine amounts, so these three
                    ' parts add up to H0072 whenever the H0011 total is non-zero.
                    Dim H1023_新_被保険者数_基金合計_その他_計 As Decimal = If(H0011_0014_計_ウチ介護_計 = 0, 0, H0072_新_歳出_介護納付金_医療分 - H1033_新_被保険者数_介護医療分_その他_計 - H1173_新_歳出_計_その他)

                    ' NENDO, TCD, HCD and DIV are set to the values just read, so they stay as
                    ' they were. The row is found by PKSEQ alone.
                    x = "UPDATE HENY08021 SET "
                    x += " NENDO =  " & "'" & rs("tb1_NENDO") & "'"
                    x += ",TCD =  " & rs("tb1_TCD")
                    x += ",HCD =  " & rs("tb1_HCD")
                    x += ",DIV =  " & rs("tb1_DIV")
                    ' Single quotes inside CHKKEY are doubled so the value stays one SQL string
                    ' literal.
                    x += ",CHKKEY =  " & "'" & rs("tb1_CHKKEY").ToString.Replace("'", "''") & "'"
                    x += ",H1021 =  " & H0011_0014_計_ウチ介護_計
                    ' One minus H1032 and the nine shares, or 0 when the H0011 total is 0.
                    ' Example: H1032 0.3 and shares summing 0.5 give 0.2.
                    x += ",H1022 =  " & If(H0011_0014_計_ウチ介護_計 = 0, 0, 1 - H1032_新_被保険者数_介護医療分_年間率 - (退職者医療分_計 + 後期高齢者支援金分_計 + 一般拠出金分_計 + 老人保健拠出金分_計 + 事務費拠出金分_計 + 旧老人医療費分_計 + 退職者給付分_計 + 退対拠出金分_計 + 特定健康診査等負担金分_計))
                    x += ",H1023 =  " & H1023_新_被保険者数_基金合計_その他_計
                    x += ",H1031 =  " & H0031_0034_計_ウチ長寿_計
                    x += ",H1032 =  " & H1032_新_被保険者数_介護医療分_年間率
                    x += ",H1033 =  " & H1033_新_被保険者数_介護医療分_その他_計
                    x += ",H104101 =  " & H104101新_被保険者数_基金合計
                    x += ",H104102 =  " & H104102新_被保険者数_介護医療分
                    x += ",H104103 =  " & H104103新_被保険者数_後期高齢
                    x += ",H104104 =  " & H104104新_被保険者数_退職者医療
                    x += ",H104105 =  " & H104105新_被保険者数_一般拠出金その他
                    x += ",H104106 =  " & H104106新_被保険者数_旧老人患者
                    x += ",H104107 =  " & H104107新_被保険者数_老人保健1_5
                    x += ",H104108 =  " & H104108新_被保険者数_退職者給付
                    x += ",H104109 =  " & H104109新_被保険者数_保険給付その他
                    x += ",H104201 =  " & 退職者医療分_計
                    x += ",H104202 =  " & 後期高齢者支援金分_計
                    x += ",H104203 =  " & 一般拠出金分_計
                    x += ",H104204 =  " & 老人保健拠出金分_計
                    x += ",H104205 =  " & 事務費拠出金分_計
                    x += ",H104206 =  " & 旧老人医療費分_計
                    x += ",H104207 =  " & 退職者給付分_計
                    x += ",H104208 =  " & 退対拠出金分_計
                    x += ",H104209 =  " & 特定健康診査等負担金分_計
                    x += ",H104301 =  " & H104301新_補助金額_退職者医療分
                    x += ",H104302 =  " & H104302新_補助金額_後期高齢者支援金分
                    x += ",H104303 =  " & H104303新_補助金額_一般拠出金分
                    x += ",H104304 =  " & H104304新_補助金額_老人保健拠出金分
                    x += ",H104305 =  " & H104305新_補助金額_事務費拠出金分
                    x += ",H104306 =  " & H104306新_補助金額_旧老人医療費分
                    x += ",H104307 =  " & H104307新_補助金額_退職者給付分
                    x += ",H104308 =  " & H104308新_補助金額_退対拠出金分
                    x += ",H104309 =  " & H104309新_補助金額_特定健康診査等負担金分
                    x += ",H104601 =  " & H104601新_歳出_一般拠出金
                    x += ",H104602 =  " & H104602新_歳出_負担額_保険給付
                    x += ",H104603 =  " & H104603新_歳出_負担額_事業費納付金
                    x += ",H104604 =  " & H104604新_歳出_負担額_準備金積立額
                    x += ",H104605 =  " & H104605新_歳出_交付金収入額_移送費等
                    x += ",H104606 =  " & H104606新_歳出_交付金収入額_財政安定化事業
                    x += ",H104607 =  " & H104607新_歳出_単県高額医療費負担金_県繰入金等
                    x += ",H104608 =  " & H104608新_歳出_単県高額医療費負担金_事業主拠出
                    x += ",H104609 =  " & H104609新_歳出_単県高額医療費負担金_その他
                    x += ",H104701 =  " & H104701新_歳出_負担額_一般拠出金_保険給付
                    x += ",H104702 =  " & H104702新_歳出_負担額_一般拠出金_事業費納付金
                    x += ",H104703 =  " & H104703新_歳出_負担額_一般拠出金_準備金積立額
                    x += ",H104704 =  " & H104704新_歳出_負担額_一般拠出金_その他
                    x += ",H104705 =  " & H104705新_歳出_交付金等_一般拠出金_移送費等
                    x += ",H104706 =  " & H104706新_歳出_交付金等_一般拠出金_財政安定化事業
                    x += ",H104707 =  " & H104707新_歳出_負担額_単県高額医療費負担金_県繰入金等
                    x += ",H104708 =  " & H104708新_歳出_負担額_単県高額医療費負担金_事業主拠出
                    x += ",H104709 =  " & H104709新_歳出_負担額_単県高額医療費負担金_その他
                    x += ",H1171 =  " & H1171_新_被保険者数_計
                    x += ",H1173 =  " & H1173_新_歳出_計_その他
                    x += ",H1177 =  " & H1177_新_歳出_計_保険給付
                    x += ",H1181 =  " & H1181_新_歳出_計
                    x += ",H1183 =  " & H0072_新_歳出_介護納付金_医療分
                    ' Adds the two remainder parts to the sum of the nine products.
                    x += ",H1187 =  " & H1023_新_被保険者数_基金合計_その他_計 + H1033_新_被保険者数_介護医療分_その他_計 + H1177_新_歳出_計_保険給付
                    x += " where PKSEQ = " & rs("tb1_PKSEQ") & ";"

                    'UPGRADE_WARNING: オブジェクト db.ExecuteSql() のデフォルト プロパティを解決できませんでした。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"' をクリックしてください。
                    _database.ExecuteSql(x)
                Loop
            End If

            ' Reached only after every selected row has had its UPDATE executed.
            H0702更13 = True

        Catch ex As Exception
            ' Puts the method name in front of the message and keeps the original as the inner
            ' exception. UPDATEs already sent for earlier rows are not undone by this method.
            Throw New Exception("H0702更13 " & ex.Message, ex)

        Finally
            ' Runs on both success and failure, so the reader is released even when a row update
            ' throws.
            If rs IsNot Nothing Then rs.Dispose()

        End Try

    End Function

End Class
