' Recomputes, for each selected HENY08002 row of the current fiscal year and prefecture, a set of
' shares and amounts and writes them back to that same row. H07更33 first selects the rows. It then
' pulls two base values from HENY0913 and a total from HENY071 through Refer2. It splits that
' total across the H3021 and H3031 parts and nine H3041 slots by rounded-down ratios, and issues
' one UPDATE per row keyed by PKSEQ. It reads the members FiscalYear, PrefectureNumber,
' InsurerNumber, _database and _commonHelper, so these must be set before the call. Truncation
' remainders are pushed into one designated part, so the parts add back to the divided total.
Partial Public Class ClsKousinH
    ''' <summary>
    ''' Category 0 processes only the row for InsurerNumber, and Category 1 processes every insurer
    ''' whose 保険者マスタ SEL is 1. Any other value matches no rows, so nothing is updated and True is
    ''' still returned.
    ''' </summary>
    Function H07更33(ByVal Category As Integer) As Boolean
        Dim reader As Odbc.OdbcDataReader = Nothing
        ' rtn stays False only on the path that throws, so a caller receives either True or an
        ' exception, never False.
        Dim rtn As Boolean = False

        ' Selects the row key, the identifying columns and the stored H3 values under tb1_
        ' aliases. The reader fields are looked up by those aliases. Several selected columns,
        ' such as H3021, H3031 and the H3042 and H3043 groups, are recomputed below rather than
        ' taken from the row.
        Dim SQL As String = "select "
        SQL += " tb1.PKSEQ as tb1_PKSEQ"
        SQL += ",tb1.NENDO as tb1_NENDO"
        SQL += ",tb1.TUKI as tb1_TUKI"
        SQL += ",tb1.TCD as tb1_TCD"
        SQL += ",tb1.HCD as tb1_HCD"
        SQL += ",tb1.DIV as tb1_DIV"
        SQL += ",tb1.CHKKEY as tb1_CHKKEY"
        SQL += ",tb1.H3021 as tb1_H3021"
        SQL += ",tb1.H3022 as tb1_H3022"
        SQL += ",tb1.H3023 as tb1_H3023"
        SQL += ",tb1.H3031 as tb1_H3031"
        SQL += ",tb1.H3032 as tb1_H3032"
        SQL += ",tb1.H3033 as tb1_H3033"
        SQL += ",tb1.H304101 as tb1_H304101"
        SQL += ",tb1.H304102 as tb1_H304102"
        SQL += ",tb1.H304103 as tb1_H304103"
        SQL += ",tb1.H304104 as tb1_H304104"
        SQL += ",tb1.H304105 as tb1_H304105"
        SQL += ",tb1.H304106 as tb1_H304106"
        SQL += ",tb1.H304107 as tb1_H304107"
        SQL += ",tb1.H304108 as tb1_H304108"
        SQL += ",tb1.H304109 as tb1_H304109"
        SQL += ",tb1.H304201 as tb1_H304201"
        SQL += ",tb1.H304202 as tb1_H304202"
        SQL += ",tb1.H304203 as tb1_H304203"
        SQL += ",tb1.H304204 as tb1_H304204"
        SQL += ",tb1.H304205 as tb1_H304205"
        SQL += ",tb1.H304206 as tb1_H304206"
        SQL += ",tb1.H304207 as tb1_H304207"
        SQL += ",tb1.H304208 as tb1_H304208"
        SQL += ",tb1.H304209 as tb1_H304209"
        SQL += ",tb1.H304301 as tb1_H304301"
        SQL += ",tb1.H304302 as tb1_H304302"
        SQL += ",tb1.H304303 as tb1_H304303"
        SQL += ",tb1.H304304 as tb1_H304304"
        SQL += ",tb1.H304305 as tb1_H304305"
        SQL += ",tb1.H304306 as tb1_H304306"
        SQL += ",tb1.H304307 as tb1_H304307"
        SQL += ",tb1.H304308 as tb1_H304308"
        SQL += ",tb1.H304309 as tb1_H304309"
        SQL += ",tb1.H304401 as tb1_H304401"
        SQL += ",tb1.H304402 as tb1_H304402"
        SQL += ",tb1.H304403 as tb1_H304403"
        SQL += ",tb1.H304404 as tb1_H304404"
        SQL += ",tb1.H304405 as tb1_H304405"
        SQL += ",tb1.H304406 as tb1_H304406"
        SQL += ",tb1.H304407 as tb1_H304407"
        SQL += ",tb1.H304408 as tb1_H304408"
        SQL += ",tb1.H304409 as tb1_H304409"
        SQL += ",tb1.H304601 as tb1_H304601"
        SQL += ",tb1.H304602 as tb1_H304602"
        SQL += ",tb1.H304603 as tb1_H304603"
        SQL += ",tb1.H304604 as tb1_H304604"
        SQL += ",tb1.H304605 as tb1_H304605"
        SQL += ",tb1.H304606 as tb1_H304606"
        SQL += ",tb1.H304607 as tb1_H304607"
        SQL += ",tb1.H304608 as tb1_H304608"
        SQL += ",tb1.H304609 as tb1_H304609"
        SQL += ",tb1.H304701 as tb1_H304701"
        SQL += ",tb1.H304702 as tb1_H304702"
        SQL += ",tb1.H304703 as tb1_H304703"
        SQL += ",tb1.H304704 as tb1_H304704"
        SQL += ",tb1.H304705 as tb1_H304705"
        SQL += ",tb1.H304706 as tb1_H304706"
        SQL += ",tb1.H304707 as tb1_H304707"
        SQL += ",tb1.H304708 as tb1_H304708"
        SQL += ",tb1.H304709 as tb1_H304709"
        SQL += ",tb1.H304801 as tb1_H304801"
        SQL += ",tb1.H304802 as tb1_H304802"
        SQL += ",tb1.H304803 as tb1_H304803"
        SQL += ",tb1.H304804 as tb1_H304804"
        SQL += ",tb1.H304805 as tb1_H304805"
        SQL += ",tb1.H304806 as tb1_H304806"
        SQL += ",tb1.H304807 as tb1_H304807"
        SQL += ",tb1.H304808 as tb1_H304808"
        SQL += ",tb1.H304809 as tb1_H304809"
        SQL += ",tb1.H304901 as tb1_H304901"
        SQL += ",tb1.H304902 as tb1_H304902"
        SQL += ",tb1.H304903 as tb1_H304903"
        SQL += ",tb1.H304904 as tb1_H304904"
        SQL += ",tb1.H304905 as tb1_H304905"
        SQL += ",tb1.H304906 as tb1_H304906"
        SQL += ",tb1.H304907 as tb1_H304907"
        SQL += ",tb1.H304908 as tb1_H304908"
        SQL += ",tb1.H304909 as tb1_H304909"
        SQL += ",tb1.H3201 as tb1_H3201"
        SQL += ",tb1.H3203 as tb1_H3203"
        SQL += ",tb1.H3204 as tb1_H3204"
        SQL += ",tb1.H3207 as tb1_H3207"
        SQL += ",tb1.H3208 as tb1_H3208"
        SQL += ",tb1.H3209 as tb1_H3209"
        SQL += ",tb1.H3211 as tb1_H3211"
        SQL += ",tb1.H3213 as tb1_H3213"
        SQL += ",tb1.H3214 as tb1_H3214"
        SQL += ",tb1.H3217 as tb1_H3217"
        SQL += ",tb1.H3218 as tb1_H3218"
        SQL += ",tb1.H3219 as tb1_H3219"
        SQL += " from HENY08002 as tb1"
        ' Inside the quoted literal, FiscalYear has each single quote doubled. PrefectureNumber
        ' and InsurerNumber are inserted unquoted as numbers.
        SQL += "  where tb1.NENDO =  '" & Replace(CStr(FiscalYear), "'", "''") & "' "
        SQL += " and  tb1.TCD =  " & PrefectureNumber.ToString() & " "
        ' The Category test runs inside the SQL. The first branch needs Category = 0 and the given
        ' insurer. The second needs Category = 1 and the scalar subquery on 保険者マスタ for the same
        ' TCD and HCD to return SEL = 1.
        SQL += " and  ((tb1.HCD =  " & InsurerNumber.ToString() & "  and   " & Category.ToString() & " = 0) or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & Category.ToString() & "= 1)) "
        ' Limits HCD to 1 through 299; the leading zeros in the literals do not matter for a
        ' numeric comparison.
        SQL += " and  tb1.HCD between 001 and 299 "
        Try
            ' ExecuteSql2 returns a reader that this method disposes in Finally.
            reader = _database.ExecuteSql2(SQL)
            If reader.HasRows Then
                Do While reader.Read()
                    ' H3021 comes from Refer2 on HENY0913 with this column expression, restricted
                    ' to this row's NENDO, TCD and HCD. NENDO is quote-escaped, while TCD and HCD
                    ' are inserted as read. The result is converted to Decimal.
                    Dim w_H3021 As Decimal = Refer2("HENY0913", "H0011-H0014+H0071-H0074+H0171-H0174", "NENDO = '" & Replace(reader("tb1_NENDO").ToString(), "'", "''") & "'" & " And " & "TCD" & " = " & reader("tb1_TCD") & " And " & "HCD" & " = " & reader("tb1_HCD"), "")
                    ' H3031 is fetched the same way with another expression. Together with H3021,
                    ' it decides further down which part absorbs the rounding remainders.
                    Dim w_H3031 As Decimal = Refer2("HENY0913", "H0031-H0034+H0051-H0054+H0091-H0094+H0111-H0114+H0161-H0164", "NENDO = '" & Replace(reader("tb1_NENDO").ToString(), "'", "''") & "'" & " And " & "TCD" & " = " & reader("tb1_TCD") & " And " & "HCD" & " = " & reader("tb1_HCD"), "")

                    ' Implicit Decimal conversion of the reader fields, so a NULL column makes the
                    ' conversion throw and the Catch below wraps it. The H3044, H3046, H3048 and
                    ' H3049 groups are only used in products and sums or written back as read.
                    Dim w_H304101 As Decimal = reader("tb1_H304101")
                    Dim w_H304102 As Decimal = reader("tb1_H304102")
                    Dim w_H304103 As Decimal = reader("tb1_H304103")
                    Dim w_H304104 As Decimal = reader("tb1_H304104")
                    Dim w_H304105 As Decimal = reader("tb1_H304105")
                    Dim w_H304106 As Decimal = reader("tb1_H304106")
                    Dim w_H304107 As Decimal = reader("tb1_H304107")
                    Dim w_H304108 As Decimal = reader("tb1_H304108")
                    Dim w_H304109 As Decimal = reader("tb1_H304109")
                    Dim w_H304401 As Decimal = reader("tb1_H304401")
                    Dim w_H304402 As Decimal = reader("tb1_H304402")
                    Dim w_H304403 As Decimal = reader("tb1_H304403")
                    Dim w_H304404 As Decimal = reader("tb1_H304404")
                    Dim w_H304405 As Decimal = reader("tb1_H304405")
                    Dim w_H304406 As Decimal = reader("tb1_H304406")
                    Dim w_H304407 As Decimal = reader("tb1_H304407")
                    Dim w_H304408 As Decimal = reader("tb1_H304408")
                    Dim w_H304409 As Decimal = reader("tb1_H304409")
                    Dim w_H304601 As Decimal = reader("tb1_H304601")
                    Dim w_H304602 As Decimal = reader("tb1_H304602")
                    Dim w_H304603 As Decimal = reader("tb1_H304603")
                    Dim w_H304604 As Decimal = reader("tb1_H304604")
                    Dim w_H304605 As Decimal = reader("tb1_H304605")
                    Dim w_H304606 As Decimal = reader("tb1_H304606")
                    Dim w_H304607 As Decimal = reader("tb1_H304607")
                    Dim w_H304608 As Decimal = reader("tb1_H304608")
                    Dim w_H304609 As Decimal = reader("tb1_H304609")
                    Dim w_H304801 As Decimal = reader("tb1_H304801")
                    Dim w_H304802 As Decimal = reader("tb1_H304802")
                    Dim w_H304803 As Decimal = reader("tb1_H304803")
                    Dim w_H304804 As Decimal = reader("tb1_H304804")
                    Dim w_H304805 As Decimal = reader("tb1_H304805")
                    Dim w_H304806 As Decimal = reader("tb1_H304806")
                    Dim w_H304807 As Decimal = reader("tb1_H304807")
                    Dim w_H304808 As Decimal = reader("tb1_H304808")
                    Dim w_H304809 As Decimal = reader("tb1_H304809")
                    Dim w_H304901 As Decimal = reader("tb1_H304901")
                    Dim w_H304902 As Decimal = reader("tb1_H304902")
                    Dim w_H304903 As Decimal = reader("tb1_H304903")
                    Dim w_H304904 As Decimal = reader("tb1_H304904")
                    Dim w_H304905 As Decimal = reader("tb1_H304905")
                    Dim w_H304906 As Decimal = reader("tb1_H304906")
                    Dim w_H304907 As Decimal = reader("tb1_H304907")
                    Dim w_H304908 As Decimal = reader("tb1_H304908")
                    Dim w_H304909 As Decimal = reader("tb1_H304909")

                    ' H3201 is the sum of the nine H3041 slots, and H3211 below is the grand base.
                    ' For example, H3021 = 50, H3031 = 30 and slots totalling 20 give H3211 = 100.
                    Dim w_H3201 As Decimal = w_H304101 + w_H304102 + w_H304103 + w_H304104 + w_H304105 + w_H304106 + w_H304107 + w_H304108 + w_H304109
                    Dim w_H3211 As Decimal = w_H3021 + w_H3031 + w_H3201
                    ' H3213 is the amount divided across all parts. It is taken from column H0284
                    ' of HENY071 for the same year, prefecture and insurer.
                    Dim w_H3213 As Decimal = Refer2("HENY071", "H0284", "NENDO = '" & Replace(reader("tb1_NENDO").ToString(), "'", "''") & "'" & " And " & "TCD" & " = " & reader("tb1_TCD") & " And " & "HCD" & " = " & reader("tb1_HCD"), "")

                    ' Each slot's share of H3211 is rounded down to 4 decimal places. A zero H3211
                    ' gives every share 0 instead of dividing by zero. Example: a slot of 20 in
                    ' H3211 = 100 gives 0.2, and three equal slots of 1 in H3211 = 3 give 0.3333
                    ' each.
                    Dim w_Ratio1 As Decimal = _commonHelper.Round(If(w_H3211 = 0, 0, w_H304101 / w_H3211), 4, enmRoundType.ROUND_DOWN)
                    Dim w_Ratio2 As Decimal = _commonHelper.Round(If(w_H3211 = 0, 0, w_H304102 / w_H3211), 4, enmRoundType.ROUND_DOWN)
                    Dim w_Ratio3 As Decimal = _commonHelper.Round(If(w_H3211 = 0, 0, w_H304103 / w_H3211), 4, enmRoundType.ROUND_DOWN)
                    Dim w_Ratio4 As Decimal = _commonHelper.Round(If(w_H3211 = 0, 0, w_H304104 / w_H3211), 4, enmRoundType.ROUND_DOWN)
                    Dim w_Ratio5 As Decimal = _commonHelper.Round(If(w_H3211 = 0, 0, w_H304105 / w_H3211), 4, enmRoundType.ROUND_DOWN)
                    Dim w_Ratio6 As Decimal = _commonHelper.Round(If(w_H3211 = 0, 0, w_H304106 / w_H3211), 4, enmRoundType.ROUND_DOWN)
                    Dim w_Ratio7 As Decimal = _commonHelper.Round(If(w_H3211 = 0, 0, w_H304107 / w_H3211), 4, enmRoundType.ROUND_DOWN)
                    Dim w_Ratio8 As Decimal = _commonHelper.Round(If(w_H3211 = 0, 0, w_H304108 / w_H3211), 4, enmRoundType.ROUND_DOWN)
                    Dim w_Ratio9 As Decimal = _commonHelper.Round(If(w_H3211 = 0, 0, w_H304109 / w_H3211), 4, enmRoundType.ROUND_DOWN)

                    ' The Alt set moves the truncation remainder into slot 1, so the nine shares
                    ' add up to exactly 1. With three shares of 0.3333, slot 1 becomes 1 − 0.6666
                    ' = 0.3334, while slots 2 to 9 are unchanged.
                    Dim w_RatioAlt1 As Decimal = 1 - (w_Ratio2 + w_Ratio3 + w_Ratio4 + w_Ratio5 + w_Ratio6 + w_Ratio7 + w_Ratio8 + w_Ratio9)
                    Dim w_RatioAlt2 As Decimal = w_Ratio2
                    Dim w_RatioAlt3 As Decimal = w_Ratio3
                    Dim w_RatioAlt4 As Decimal = w_Ratio4
                    Dim w_RatioAlt5 As Decimal = w_Ratio5
                    Dim w_RatioAlt6 As Decimal = w_Ratio6
                    Dim w_RatioAlt7 As Decimal = w_Ratio7
                    Dim w_RatioAlt8 As Decimal = w_Ratio8
                    Dim w_RatioAlt9 As Decimal = w_Ratio9

                    ' H3042 holds the final shares. When H3021 or H3031 is non-zero, the plain
                    ' shares are kept because the remainder goes to H3022 or H3032 instead. Only
                    ' when both are zero does slot 1 take the remainder. A zero H3211 forces every
                    ' share to 0.
                    Dim w_H304201 As Decimal = If(w_H3211 = 0, 0, If(w_H3021 <> 0 Or w_H3031 <> 0, w_Ratio1, w_RatioAlt1))
                    Dim w_H304202 As Decimal = If(w_H3211 = 0, 0, If(w_H3021 <> 0 Or w_H3031 <> 0, w_Ratio2, w_RatioAlt2))
                    Dim w_H304203 As Decimal = If(w_H3211 = 0, 0, If(w_H3021 <> 0 Or w_H3031 <> 0, w_Ratio3, w_RatioAlt3))
                    Dim w_H304204 As Decimal = If(w_H3211 = 0, 0, If(w_H3021 <> 0 Or w_H3031 <> 0, w_Ratio4, w_RatioAlt4))
                    Dim w_H304205 As Decimal = If(w_H3211 = 0, 0, If(w_H3021 <> 0 Or w_H3031 <> 0, w_Ratio5, w_RatioAlt5))
                    Dim w_H304206 As Decimal = If(w_H3211 = 0, 0, If(w_H3021 <> 0 Or w_H3031 <> 0, w_Ratio6, w_RatioAlt6))
                    Dim w_H304207 As Decimal = If(w_H3211 = 0, 0, If(w_H3021 <> 0 Or w_H3031 <> 0, w_Ratio7, w_RatioAlt7))
                    Dim w_H304208 As Decimal = If(w_H3211 = 0, 0, If(w_H3021 <> 0 Or w_H3031 <> 0, w_Ratio8, w_RatioAlt8))
                    Dim w_H304209 As Decimal = If(w_H3211 = 0, 0, If(w_H3021 <> 0 Or w_H3031 <> 0, w_Ratio9, w_RatioAlt9))

                    ' Each slot's amount is H3213 times its share, rounded down to a whole number;
                    ' a slot whose share is 0 keeps its own H3041 value instead. Example: H3213 =
                    ' 1000 and a share of 0.3333 give 333.
                    Dim w_Amount1 As Decimal = _commonHelper.Round(If(w_H304201 = 0, w_H304101, w_H3213 * w_H304201), 0, enmRoundType.ROUND_DOWN)
                    Dim w_Amount2 As Decimal = _commonHelper.Round(If(w_H304202 = 0, w_H304102, w_H3213 * w_H304202), 0, enmRoundType.ROUND_DOWN)
                    Dim w_Amount3 As Decimal = _commonHelper.Round(If(w_H304203 = 0, w_H304103, w_H3213 * w_H304203), 0, enmRoundType.ROUND_DOWN)
                    Dim w_Amount4 As Decimal = _commonHelper.Round(If(w_H304204 = 0, w_H304104, w_H3213 * w_H304204), 0, enmRoundType.ROUND_DOWN)
                    Dim w_Amount5 As Decimal = _commonHelper.Round(If(w_H304205 = 0, w_H304105, w_H3213 * w_H304205), 0, enmRoundType.ROUND_DOWN)
                    Dim w_Amount6 As Decimal = _commonHelper.Round(If(w_H304206 = 0, w_H304106, w_H3213 * w_H304206), 0, enmRoundType.ROUND_DOWN)
                    Dim w_Amount7 As Decimal = _commonHelper.Round(If(w_H304207 = 0, w_H304107, w_H3213 * w_H304207), 0, enmRoundType.ROUND_DOWN)
                    Dim w_Amount8 As Decimal = _commonHelper.Round(If(w_H304208 = 0, w_H304108, w_H3213 * w_H304208), 0, enmRoundType.ROUND_DOWN)
                    Dim w_Amount9 As Decimal = _commonHelper.Round(If(w_H304209 = 0, w_H304109, w_H3213 * w_H304209), 0, enmRoundType.ROUND_DOWN)

                    ' As with the shares, slot 1 can instead take what H3213 leaves after slots 2
                    ' to 9, so the nine amounts add to H3213. In the three-slot example this is
                    ' 1000 − (333 + 333) = 334.
                    Dim w_AmountAlt1 As Decimal = w_H3213 - (w_Amount2 + w_Amount3 + w_Amount4 + w_Amount5 + w_Amount6 + w_Amount7 + w_Amount8 + w_Amount9)
                    Dim w_AmountAlt2 As Decimal = w_Amount2
                    Dim w_AmountAlt3 As Decimal = w_Amount3
                    Dim w_AmountAlt4 As Decimal = w_Amount4
                    Dim w_AmountAlt5 As Decimal = w_Amount5
                    Dim w_AmountAlt6 As Decimal = w_Amount6
                    Dim w_AmountAlt7 As Decimal = w_Amount7
                    Dim w_AmountAlt8 As Decimal = w_Amount8
                    Dim w_AmountAlt9 As Decimal = w_Amount9

                    ' H3043 chooses the same way as H3042. It takes the plain amounts when H3021
                    ' or H3031 is non-zero, since H3023 or H3033 then carries the remainder, and
                    ' the Alt amounts otherwise.
                    Dim w_H304301 As Decimal = If(w_H3021 <> 0 Or w_H3031 <> 0, w_Amount1, w_AmountAlt1)
                    Dim w_H304302 As Decimal = If(w_H3021 <> 0 Or w_H3031 <> 0, w_Amount2, w_AmountAlt2)
                    Dim w_H304303 As Decimal = If(w_H3021 <> 0 Or w_H3031 <> 0, w_Amount3, w_AmountAlt3)
                    Dim w_H304304 As Decimal = If(w_H3021 <> 0 Or w_H3031 <> 0, w_Amount4, w_AmountAlt4)
                    Dim w_H304305 As Decimal = If(w_H3021 <> 0 Or w_H3031 <> 0, w_Amount5, w_AmountAlt5)
                    Dim w_H304306 As Decimal = If(w_H3021 <> 0 Or w_H3031 <> 0, w_Amount6, w_AmountAlt6)
                    Dim w_H304307 As Decimal = If(w_H3021 <> 0 Or w_H3031 <> 0, w_Amount7, w_AmountAlt7)
                    Dim w_H304308 As Decimal = If(w_H3021 <> 0 Or w_H3031 <> 0, w_Amount8, w_AmountAlt8)
                    Dim w_H304309 As Decimal = If(w_H3021 <> 0 Or w_H3031 <> 0, w_Amount9, w_AmountAlt9)

                    ' H3203 is the total handed to the nine slots. H3033 and H3023 are derived
                    ' from it below, so it must be computed first.
                    Dim w_H3203 As Decimal = w_H304301 + w_H304302 + w_H304303 + w_H304304 + w_H304305 + w_H304306 + w_H304307 + w_H304308 + w_H304309

                    ' Each slot's amount times its H3046 value from the row is rounded down to a
                    ' whole number; for example, 333 × 0.5 gives 166. H3207 sums the nine results.
                    Dim w_H304701 As Decimal = _commonHelper.Round(w_H304301 * w_H304601, 0, enmRoundType.ROUND_DOWN)
                    Dim w_H304702 As Decimal = _commonHelper.Round(w_H304302 * w_H304602, 0, enmRoundType.ROUND_DOWN)
                    Dim w_H304703 As Decimal = _commonHelper.Round(w_H304303 * w_H304603, 0, enmRoundType.ROUND_DOWN)
                    Dim w_H304704 As Decimal = _commonHelper.Round(w_H304304 * w_H304604, 0, enmRoundType.ROUND_DOWN)
                    Dim w_H304705 As Decimal = _commonHelper.Round(w_H304305 * w_H304605, 0, enmRoundType.ROUND_DOWN)
                    Dim w_H304706 As Decimal = _commonHelper.Round(w_H304306 * w_H304606, 0, enmRoundType.ROUND_DOWN)
                    Dim w_H304707 As Decimal = _commonHelper.Round(w_H304307 * w_H304607, 0, enmRoundType.ROUND_DOWN)
                    Dim w_H304708 As Decimal = _commonHelper.Round(w_H304308 * w_H304608, 0, enmRoundType.ROUND_DOWN)
                    Dim w_H304709 As Decimal = _commonHelper.Round(w_H304309 * w_H304609, 0, enmRoundType.ROUND_DOWN)

                    Dim w_H3207 As Decimal = w_H304701 + w_H304702 + w_H304703 + w_H304704 + w_H304705 + w_H304706 + w_H304707 + w_H304708 + w_H304709

                    ' H3032 is the share of the H3031 part. With H3021 non-zero, it is H3031 /
                    ' H3211 rounded down to 4 places (0.3 for 30 of 100). With H3021 zero, it is 0
                    ' when H3031 is also zero; otherwise it is 1 minus the nine shares, so the
                    ' H3031 part absorbs the rounding.
                    Dim w_H3032 As Decimal = _commonHelper.Round(If(w_H3021 <> 0, If(w_H3211 <> 0, w_H3031 / w_H3211, 0), If(w_H3031 = 0, 0, 1 - (w_H304201 + w_H304202 + w_H304203 + w_H304204 + w_H304205 + w_H304206 + w_H304207 + w_H304208 + w_H304209))), 4, enmRoundType.ROUND_DOWN)
                    ' H3033 follows the same split. With H3021 non-zero, it is H3213 × H3032
                    ' rounded down (999 × 0.3 = 299), or the raw H3031 when H3032 is 0. With H3021
                    ' zero, it is 0, or H3213 minus H3203 when H3031 is non-zero.
                    Dim w_H3033 As Decimal = _commonHelper.Round(If(w_H3021 <> 0, If(w_H3032 = 0, w_H3031, w_H3213 * w_H3032), If(w_H3031 = 0, 0, w_H3213 - w_H3203)), 0, enmRoundType.ROUND_DOWN)
                    ' When H3021 is non-zero, its amount is whatever remains: 999 − 299 − 199 =
                    ' 501 when slot 1 got 199 of 999 × 0.2. H3023, H3033 and H3203 therefore add
                    ' back to H3213.
                    Dim w_H3023 As Decimal = If(w_H3021 = 0, 0, w_H3213 - w_H3033 - w_H3203)

                    ' The UPDATE writes the identifying columns back with the values just read, so
                    ' they keep their values. Decimal results are concatenated into the statement
                    ' text directly.
                    Dim updSql As String = "UPDATE HENY08002 SET "
                    updSql += " NENDO =  '" & Replace(reader("tb1_NENDO").ToString(), "'", "''") & "'"
                    updSql += ",TCD =  " & reader("tb1_TCD")
                    updSql += ",HCD =  " & reader("tb1_HCD")
                    updSql += ",DIV =  " & reader("tb1_DIV")
                    updSql += ",CHKKEY =  '" & Replace(reader("tb1_CHKKEY").ToString(), "'", "''") & "'"
                    updSql &= ",H3021 =  " & w_H3021
                    ' H3022 is the remaining share for the H3021 part, 1 − H3032 − the nine
                    ' shares. That gives 1 − 0.3 − 0.2 = 0.5 in the example, and 0 when H3021 is
                    ' zero.
                    updSql &= ",H3022 =  " & If(w_H3021 = 0, 0, 1 - w_H3032 - (w_H304201 + w_H304202 + w_H304203 + w_H304204 + w_H304205 + w_H304206 + w_H304207 + w_H304208 + w_H304209))
                    updSql &= ",H3023 =  " & w_H3023
                    updSql &= ",H3031 =  " & w_H3031
                    updSql &= ",H3032 =  " & w_H3032
                    updSql &= ",H3033 =  " & w_H3033
                    updSql &= ",H304101 =  " & w_H304101
                    updSql &= ",H304102 =  " & w_H304102
                    updSql &= ",H304103 =  " & w_H304103
                    updSql &= ",H304104 =  " & w_H304104
                    updSql &= ",H304105 =  " & w_H304105
                    updSql &= ",H304106 =  " & w_H304106
                    updSql &= ",H304107 =  " & w_H304107
                    updSql &= ",H304108 =  " & w_H304108
                    updSql &= ",H304109 =  " & w_H304109
                    updSql &= ",H304201 =  " & w_H304201
                    updSql &= ",H304202 =  " & w_H304202
                    updSql &= ",H304203 =  " & w_H304203
                    updSql &= ",H304204 =  " & w_H304204
                    updSql &= ",H304205 =  " & w_H304205
                    updSql &= ",H304206 =  " & w_H304206
                    updSql &= ",H304207 =  " & w_H304207
                    updSql &= ",H304208 =  " & w_H304208
                    updSql &= ",H304209 =  " & w_H304209
                    updSql &= ",H304301 =  " & w_H304301
                    updSql &= ",H304302 =  " & w_H304302
                    updSql &= ",H304303 =  " & w_H304303
                    updSql &= ",H304304 =  " & w_H304304
                    updSql &= ",H304305 =  " & w_H304305
                    updSql &= ",H304306 =  " & w_H304306
                    updSql &= ",H304307 =  " & w_H304307
                    updSql &= ",H304308 =  " & w_H304308
                    updSql &= ",H304309 =  " & w_H304309
                    updSql &= ",H304401 =  " & w_H304401
                    updSql &= ",H304402 =  " & w_H304402
                    updSql &= ",H304403 =  " & w_H304403
                    updSql &= ",H304404 =  " & w_H304404
                    updSql &= ",H304405 =  " & w_H304405
                    updSql &= ",H304406 =  " & w_H304406
                    updSql &= ",H304407 =  " & w_H304407
                    updSql &= ",H304408 =  " & w_H304408
                    updSql &= ",H304409 =  " & w_H304409
                    updSql &= ",H304601 =  " & w_H304601
                    updSql &= ",H304602 =  " & w_H304602
                    updSql &= ",H304603 =  " & w_H304603
                    updSql &= ",H304604 =  " & w_H304604
                    updSql &= ",H304605 =  " & w_H304605
                    updSql &= ",H304606 =  " & w_H304606
                    updSql &= ",H304607 =  " & w_H304607
                    updSql &= ",H304608 =  " & w_H304608
                    updSql &= ",H304609 =  " & w_H304609
                    updSql &= ",H304701 =  " & w_H304701
                    updSql &= ",H304702 =  " & w_H304702
                    updSql &= ",H304703 =  " & w_H304703
                    updSql &= ",H304704 =  " & w_H304704
                    updSql &= ",H304705 =  " & w_H304705
                    updSql &= ",H304706 =  " & w_H304706
                    updSql &= ",H304707 =  " & w_H304707
                    updSql &= ",H304708 =  " & w_H304708
                    updSql &= ",H304709 =  " & w_H304709
                    updSql &= ",H304801 =  " & w_H304801
                    updSql &= ",H304802 =  " & w_H304802
                    updSql &= ",H304803 =  " & w_H304803
                    updSql &= ",H304804 =  " & w_H304804
                    updSql &= ",H304805 =  " & w_H304805
                    updSql &= ",H304806 =  " & w_H304806
                    updSql &= ",H304807 =  " & w_H304807
                    updSql &= ",H304808 =  " & w_H304808
                    updSql &= ",H304809 =  " & w_H304809
                    updSql &= ",H304901 =  " & w_H304901
                    updSql &= ",H304902 =  " & w_H304902
                    updSql &= ",H304903 =  " & w_H304903
                    updSql &= ",H304904 =  " & w_H304904
                    updSql &= ",H304905 =  " & w_H304905
                    updSql &= ",H304906 =  " & w_H304906
                    updSql &= ",H304907 =  " & w_H304907
                    updSql &= ",H304908 =  " & w_H304908
                    updSql &= ",H304909 =  " & w_H304909
                    updSql &= ",H3201 =  " & w_H3201
                    updSql &= ",H3203 =  " & w_H3203
                    ' H3204, H3208 and H3209 are stored as sums of their nine slot values read
                    ' from the row. Those slot values are themselves written back unchanged.
                    updSql &= ",H3204 =  " & (w_H304401 + w_H304402 + w_H304403 + w_H304404 + w_H304405 + w_H304406 + w_H304407 + w_H304408 + w_H304409)
                    updSql &= ",H3207 =  " & w_H3207
                    updSql &= ",H3208 =  " & (w_H304801 + w_H304802 + w_H304803 + w_H304804 + w_H304805 + w_H304806 + w_H304807 + w_H304808 + w_H304809)
                    updSql &= ",H3209 =  " & (w_H304901 + w_H304902 + w_H304903 + w_H304904 + w_H304905 + w_H304906 + w_H304907 + w_H304908 + w_H304909)
                    updSql &= ",H3211 =  " & w_H3211
                    updSql &= ",H3213 =  " & w_H3213
                    ' H3214, H3218 and H3219 are copied back from the row as read.
                    updSql += ",H3214 =  " & reader("tb1_H3214")
                    ' H3217 is the H3021 part's amount plus the H3031 part's amount plus the
                    ' weighted slot total H3207.
                    updSql &= ",H3217 =  " & (w_H3023 + w_H3033 + w_H3207)
                    updSql += ",H3218 =  " & reader("tb1_H3218")
                    updSql += ",H3219 =  " & reader("tb1_H3219")
                    ' PKSEQ comes from the row being read, so the UPDATE targets the row with that
                    ' PKSEQ, the one these values were computed for.
                    updSql += " where PKSEQ = " & reader("tb1_PKSEQ") & ";"
                    ' Runs the UPDATE while the reader is still open on the select, before the
                    ' next row is read. This method itself issues no rollback if a later row
                    ' fails.
                    _database.ExecuteSql(updSql)
                Loop
            End If
            ' Reached only after every selected row has been updated, or at once when nothing
            ' matched.
            rtn = True
        Catch ex As Exception
            ' Rethrows any failure with the method name prefixed to the message and the original
            ' kept as the inner exception; Finally still disposes the reader.
            Throw New Exception("H07更33 " & ex.Message, ex)
        Finally
            If reader IsNot Nothing Then
                reader.Dispose()
            End If
        End Try
        Return rtn
    End Function
End Class
