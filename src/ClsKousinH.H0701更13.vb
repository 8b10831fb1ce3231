' Recalculates and rewrites per-row apportionment figures in HENY08011 for the current FiscalYear
' and PrefectureNumber, either for the single InsurerNumber or for every insurer whose 保険者マスタ SEL
' is 1, with insurer codes limited to 300–887. For each selected row it pulls two totals from
' HENY091 and one amount from HENY071 through Refer2. It turns the row's nine category values into
' ratios truncated to four places, spreads the HENY071 amount over the categories, and multiplies
' by the row's nine counts. All results go back to the same row in one UPDATE keyed by PKSEQ. The
' reader stays open while each UPDATE runs through _database.
Option Strict Off
Option Explicit On

Partial Public Class ClsKousinH

    '-------------------------------------------------------------------------------
    ' 機能      : H0701更13処理
    '
    ' 返り値    : True  --> 処理成功    False --> 処理失敗
    ' 機能説明  : H0701更13処理を行う
    '-------------------------------------------------------------------------------
    Public Function H0701更13(gikbn1 As Integer) As Boolean

        ' Starts as Nothing so the Finally block can tell whether ExecuteSql2 returned a reader
        ' before any failure.
        Dim dataReader As Odbc.OdbcDataReader = Nothing
        Dim execSql As String

        ' The result becomes True only after every row has been processed. Any exception is
        ' rethrown, so callers get either True or an exception.
        H0701更13 = False

        ' Each column is aliased with a tb1_ prefix, and the loop reads values by those aliases,
        ' so an alias changed here must also be changed where the reader is indexed.
        execSql = "select "
        execSql = execSql & " tb1.PKSEQ as tb1_PKSEQ"
        execSql = execSql & ",tb1.NENDO as tb1_NENDO"
        execSql = execSql & ",tb1.TUKI as tb1_TUKI"
        execSql = execSql & ",tb1.TCD as tb1_TCD"
        execSql = execSql & ",tb1.HCD as tb1_HCD"
        execSql = execSql & ",tb1.DIV as tb1_DIV"
        execSql = execSql & ",tb1.CHKKEY as tb1_CHKKEY"
        execSql = execSql & ",tb1.H1021 as tb1_H1021"
        execSql = execSql & ",tb1.H1022 as tb1_H1022"
        execSql = execSql & ",tb1.H1023 as tb1_H1023"
        execSql = execSql & ",tb1.H1031 as tb1_H1031"
        execSql = execSql & ",tb1.H1032 as tb1_H1032"
        execSql = execSql & ",tb1.H1033 as tb1_H1033"
        execSql = execSql & ",tb1.H104101 as tb1_H104101"
        execSql = execSql & ",tb1.H104102 as tb1_H104102"
        execSql = execSql & ",tb1.H104103 as tb1_H104103"
        execSql = execSql & ",tb1.H104104 as tb1_H104104"
        execSql = execSql & ",tb1.H104105 as tb1_H104105"
        execSql = execSql & ",tb1.H104106 as tb1_H104106"
        execSql = execSql & ",tb1.H104107 as tb1_H104107"
        execSql = execSql & ",tb1.H104108 as tb1_H104108"
        execSql = execSql & ",tb1.H104109 as tb1_H104109"
        execSql = execSql & ",tb1.H104201 as tb1_H104201"
        execSql = execSql & ",tb1.H104202 as tb1_H104202"
        execSql = execSql & ",tb1.H104203 as tb1_H104203"
        execSql = execSql & ",tb1.H104204 as tb1_H104204"
        execSql = execSql & ",tb1.H104205 as tb1_H104205"
        execSql = execSql & ",tb1.H104206 as tb1_H104206"
        execSql = execSql & ",tb1.H104207 as tb1_H104207"
        execSql = execSql & ",tb1.H104208 as tb1_H104208"
        execSql = execSql & ",tb1.H104209 as tb1_H104209"
        execSql = execSql & ",tb1.H104301 as tb1_H104301"
        execSql = execSql & ",tb1.H104302 as tb1_H104302"
        execSql = execSql & ",tb1.H104303 as tb1_H104303"
        execSql = execSql & ",tb1.H104304 as tb1_H104304"
        execSql = execSql & ",tb1.H104305 as tb1_H104305"
        execSql = execSql & ",tb1.H104306 as tb1_H104306"
        execSql = execSql & ",tb1.H104307 as tb1_H104307"
        execSql = execSql & ",tb1.H104308 as tb1_H104308"
        execSql = execSql & ",tb1.H104309 as tb1_H104309"
        execSql = execSql & ",tb1.H104601 as tb1_H104601"
        execSql = execSql & ",tb1.H104602 as tb1_H104602"
        execSql = execSql & ",tb1.H104603 as tb1_H104603"
        execSql = execSql & ",tb1.H104604 as tb1_H104604"
        execSql = execSql & ",tb1.H104605 as tb1_H104605"
        execSql = execSql & ",tb1.H104606 as tb1_H104606"
        execSql = execSql & ",tb1.H104607 as tb1_H104607"
        execSql = execSql & ",tb1.H104608 as tb1_H104608"
        execSql = execSql & ",tb1.H104609 as tb1_H104609"
        execSql = execSql & ",tb1.H104701 as tb1_H104701"
        execSql = execSql & ",tb1.H104702 as tb1_H104702"
        execSql = execSql & ",tb1.H104703 as tb1_H104703"
        execSql = execSql & ",tb1.H104704 as tb1_H104704"
        execSql = execSql & ",tb1.H104705 as tb1_H104705"
        execSql = execSql & ",tb1.H104706 as tb1_H104706"
        execSql = execSql & ",tb1.H104707 as tb1_H104707"
        execSql = execSql & ",tb1.H104708 as tb1_H104708"
        execSql = execSql & ",tb1.H104709 as tb1_H104709"
        execSql = execSql & ",tb1.H1171 as tb1_H1171"
        execSql = execSql & ",tb1.H1173 as tb1_H1173"
        execSql = execSql & ",tb1.H1177 as tb1_H1177"
        execSql = execSql & ",tb1.H1181 as tb1_H1181"
        execSql = execSql & ",tb1.H1183 as tb1_H1183"
        execSql = execSql & ",tb1.H1187 as tb1_H1187"
        execSql = execSql & " from HENY08011 as tb1"
        ' When gikbn1 is 0, only the row for InsurerNumber matches. When it is 1, every insurer
        ' whose 保険者マスタ SEL equals 1 matches. Any other gikbn1 value matches nothing. In every mode
        ' HCD must also lie in 300–887. All values are concatenated straight into the SQL text.
        execSql = execSql & "  where tb1.NENDO =  '" & FiscalYear & "' " & _
                            " and  tb1.TCD =  " & PrefectureNumber.ToString & " " & _
                            " and  ((tb1.HCD =  " & InsurerNumber.ToString & " " & _
                            " and   " & gikbn1.ToString & " = 0)" & _
                            " or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1" & _
                            " and   " & gikbn1.ToString & "= 1))" & _
                            " and  tb1.HCD between 300 and 887 "

        Try
            ' The reader is used row by row below and is disposed in Finally.
            dataReader = _database.ExecuteSql2(execSql)

            ' With no matching rows nothing is updated, and the method still returns True.
            If dataReader.HasRows Then

                Dim updateSql As String

                ' Each row is computed only from its own columns and its own Refer2 lookups, then
                ' updated before the next row is read.
                While dataReader.Read

                    'H0701更13を求める
                    Dim H0011来年度 As Decimal = Refer2("HENY091", "H0011-H0014+H0071-H0074+H0171-H0174", "NENDO = '" & dataReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataReader("tb1_TCD") & " And " & "HCD" & " = " & dataReader("tb1_HCD"), "")
                    ' This total and H0011来年度 are each sums of signed column differences from
                    ' HENY091 for the row's NENDO, TCD and HCD. A nonzero value in either one
                    ' switches every later choice to the direct ratios and amounts.
                    Dim H0031来年度 As Decimal = Refer2("HENY091", "H0031-H0034+H0051-H0054+H0091-H0094+H0111-H0114+H0161-H0164", "NENDO = '" & dataReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataReader("tb1_TCD") & " And " & "HCD" & " = " & dataReader("tb1_HCD"), "")
                    ' These nine category values are converted implicitly to Decimal under Option
                    ' Strict Off. A DBNull value fails the conversion and ends in the Catch block.
                    Dim H104101 As Decimal = dataReader("tb1_H104101")
                    Dim H104102 As Decimal = dataReader("tb1_H104102")
                    Dim H104103 As Decimal = dataReader("tb1_H104103")
                    Dim H104104 As Decimal = dataReader("tb1_H104104")
                    Dim H104105 As Decimal = dataReader("tb1_H104105")
                    Dim H104106 As Decimal = dataReader("tb1_H104106")
                    Dim H104107 As Decimal = dataReader("tb1_H104107")
                    Dim H104108 As Decimal = dataReader("tb1_H104108")
                    Dim H104109 As Decimal = dataReader("tb1_H104109")
                    ' The category total is written to H1171 and also forms part of the ratio
                    ' denominator below.
                    Dim H1041合計 As Decimal = H104101 + H104102 + H104103 + H104104 + H104105 + H104106 + H104107 + H104108 + H104109
                    ' These nine values are per-category multipliers used only to produce the 年間
                    ' figures.
                    Dim H104601 As Decimal = dataReader("tb1_H104601")
                    Dim H104602 As Decimal = dataReader("tb1_H104602")
                    Dim H104603 As Decimal = dataReader("tb1_H104603")
                    Dim H104604 As Decimal = dataReader("tb1_H104604")
                    Dim H104605 As Decimal = dataReader("tb1_H104605")
                    Dim H104606 As Decimal = dataReader("tb1_H104606")
                    Dim H104607 As Decimal = dataReader("tb1_H104607")
                    Dim H104608 As Decimal = dataReader("tb1_H104608")
                    Dim H104609 As Decimal = dataReader("tb1_H104609")
                    ' This is the common denominator for every ratio. Example: H0011=100, H0031=50
                    ' and category total 850 give 1000.
                    Dim H1171来年度 As Decimal = H0011来年度 + H0031来年度 + H1041合計
                    ' This HENY071 amount is the quantity spread across the categories and the two
                    ' H118 figures.
                    Dim H0074今年度 As Decimal = Refer2("HENY071", "H0074", "NENDO = '" & dataReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dataReader("tb1_TCD") & " And " & "HCD" & " = " & dataReader("tb1_HCD"), "")

                    ' Each ratio is the category value over the denominator, truncated to four
                    ' decimals, and it is 0 when the denominator is 0. Example: 333/1000 gives
                    ' 0.333, and 1/3 gives 0.3333.
                    Dim H1042来年度割合 As Decimal = _commonHelper.Round(If(H1171来年度 = 0, 0, H104101 / H1171来年度), 4, enmRoundType.ROUND_DOWN)
                    Dim H1043来年度割合 As Decimal = _commonHelper.Round(If(H1171来年度 = 0, 0, H104102 / H1171来年度), 4, enmRoundType.ROUND_DOWN)
                    Dim H1044来年度割合 As Decimal = _commonHelper.Round(If(H1171来年度 = 0, 0, H104103 / H1171来年度), 4, enmRoundType.ROUND_DOWN)
                    Dim H1045来年度割合 As Decimal = _commonHelper.Round(If(H1171来年度 = 0, 0, H104104 / H1171来年度), 4, enmRoundType.ROUND_DOWN)
                    Dim H1046来年度割合 As Decimal = _commonHelper.Round(If(H1171来年度 = 0, 0, H104105 / H1171来年度), 4, enmRoundType.ROUND_DOWN)
                    Dim H1047来年度割合 As Decimal = _commonHelper.Round(If(H1171来年度 = 0, 0, H104106 / H1171来年度), 4, enmRoundType.ROUND_DOWN)
                    Dim H1048来年度割合 As Decimal = _commonHelper.Round(If(H1171来年度 = 0, 0, H104107 / H1171来年度), 4, enmRoundType.ROUND_DOWN)
                    Dim H1049来年度割合 As Decimal = _commonHelper.Round(If(H1171来年度 = 0, 0, H104108 / H1171来年度), 4, enmRoundType.ROUND_DOWN)
                    Dim H104Z来年度割合 As Decimal = _commonHelper.Round(If(H1171来年度 = 0, 0, H104109 / H1171来年度), 4, enmRoundType.ROUND_DOWN)
                    ' The first category takes 1 minus the other eight truncated ratios, so this
                    ' set always sums to exactly 1. Example: if the others sum to 0.6666, it gets
                    ' 0.3334 rather than a truncated 0.3333.
                    Dim H1042来年度 As Decimal = 1 - (H1043来年度割合 + H1044来年度割合 + H1045来年度割合 + H1046来年度割合 + H1047来年度割合 + H1048来年度割合 + H1049来年度割合 + H104Z来年度割合)
                    Dim H1043来年度 As Decimal = H1043来年度割合
                    Dim H1044来年度 As Decimal = H1044来年度割合
                    Dim H1045来年度 As Decimal = H1045来年度割合
                    Dim H1046来年度 As Decimal = H1046来年度割合
                    Dim H1047来年度 As Decimal = H1047来年度割合
                    Dim H1048来年度 As Decimal = H1048来年度割合
                    Dim H1049来年度 As Decimal = H1049来年度割合
                    Dim H104Z来年度 As Decimal = H104Z来年度割合

                    ' A zero denominator forces 0. If H0011 or H0031 is nonzero, the plain
                    ' truncated ratios are kept and the leftover share goes to H1022/H1032.
                    ' Otherwise the set that sums to 1 is used. The two choices differ only for
                    ' the first category, because the other eight 来年度 values copy their 割合 values.
                    Dim H1042来年度再calc As Decimal = If(H1171来年度 = 0, 0, If(H0011来年度 <> 0 Or H0031来年度 <> 0, H1042来年度割合, H1042来年度))
                    Dim H1043来年度再calc As Decimal = If(H1171来年度 = 0, 0, If(H0011来年度 <> 0 Or H0031来年度 <> 0, H1043来年度割合, H1043来年度))
                    Dim H1044来年度再calc As Decimal = If(H1171来年度 = 0, 0, If(H0011来年度 <> 0 Or H0031来年度 <> 0, H1044来年度割合, H1044来年度))
                    Dim H1045来年度再calc As Decimal = If(H1171来年度 = 0, 0, If(H0011来年度 <> 0 Or H0031来年度 <> 0, H1045来年度割合, H1045来年度))
                    Dim H1046来年度再calc As Decimal = If(H1171来年度 = 0, 0, If(H0011来年度 <> 0 Or H0031来年度 <> 0, H1046来年度割合, H1046来年度))
                    Dim H1047来年度再calc As Decimal = If(H1171来年度 = 0, 0, If(H0011来年度 <> 0 Or H0031来年度 <> 0, H1047来年度割合, H1047来年度))
                    Dim H1048来年度再calc As Decimal = If(H1171来年度 = 0, 0, If(H0011来年度 <> 0 Or H0031来年度 <> 0, H1048来年度割合, H1048来年度))
                    Dim H1049来年度再calc As Decimal = If(H1171来年度 = 0, 0, If(H0011来年度 <> 0 Or H0031来年度 <> 0, H1049来年度割合, H1049来年度))
                    Dim H104Z来年度再calc As Decimal = If(H1171来年度 = 0, 0, If(H0011来年度 <> 0 Or H0031来年度 <> 0, H104Z来年度割合, H104Z来年度))

                    ' Each amount is the ratio times the HENY071 amount, truncated to an integer.
                    ' A zero ratio falls back to the row's own category value instead. Example:
                    ' 0.3334 × 10000 gives 3334.
                    Dim H1042再calc As Decimal = _commonHelper.Round(If(H1042来年度再calc = 0, H104101, H0074今年度 * H1042来年度再calc), 0, enmRoundType.ROUND_DOWN)
                    Dim H1043再calc As Decimal = _commonHelper.Round(If(H1043来年度再calc = 0, H104102, H0074今年度 * H1043来年度再calc), 0, enmRoundType.ROUND_DOWN)
                    Dim H1044再calc As Decimal = _commonHelper.Round(If(H1044来年度再calc = 0, H104103, H0074今年度 * H1044来年度再calc), 0, enmRoundType.ROUND_DOWN)
                    Dim H1045再calc As Decimal = _commonHelper.Round(If(H1045来年度再calc = 0, H104104, H0074今年度 * H1045来年度再calc), 0, enmRoundType.ROUND_DOWN)
                    Dim H1046再calc As Decimal = _commonHelper.Round(If(H1046来年度再calc = 0, H104105, H0074今年度 * H1046来年度再calc), 0, enmRoundType.ROUND_DOWN)
                    Dim H1047再calc As Decimal = _commonHelper.Round(If(H1047来年度再calc = 0, H104106, H0074今年度 * H1047来年度再calc), 0, enmRoundType.ROUND_DOWN)
                    Dim H1048再calc As Decimal = _commonHelper.Round(If(H1048来年度再calc = 0, H104107, H0074今年度 * H1048来年度再calc), 0, enmRoundType.ROUND_DOWN)
                    Dim H1049再calc As Decimal = _commonHelper.Round(If(H1049来年度再calc = 0, H104108, H0074今年度 * H1049来年度再calc), 0, enmRoundType.ROUND_DOWN)
                    Dim H104Z再calc As Decimal = _commonHelper.Round(If(H104Z来年度再calc = 0, H104109, H0074今年度 * H104Z来年度再calc), 0, enmRoundType.ROUND_DOWN)

                    ' The first category takes whatever is left of the HENY071 amount after the
                    ' other eight, so these nine always sum to it exactly.
                    Dim H1042従前再calc As Decimal = H0074今年度 - (H1043再calc + H1044再calc + H1045再calc + H1046再calc + H1047再calc + H1048再calc + H1049再calc + H104Z再calc)    'いわゆる引算
                    Dim H1043従前再calc As Decimal = H1043再calc
                    Dim H1044従前再calc As Decimal = H1044再calc
                    Dim H1045従前再calc As Decimal = H1045再calc
                    Dim H1046従前再calc As Decimal = H1046再calc
                    Dim H1047従前再calc As Decimal = H1047再calc
                    Dim H1048従前再calc As Decimal = H1048再calc
                    Dim H1049従前再calc As Decimal = H1049再calc
                    Dim H104Z従前再calc As Decimal = H104Z再calc

                    ' The same switch as for the ratios applies here. With H0011 or H0031 nonzero
                    ' the directly computed amounts are used, otherwise the set that sums exactly.
                    ' Only the first category can differ.
                    Dim H1042再calc補正 As Decimal = If(H0011来年度 <> 0 Or H0031来年度 <> 0, H1042再calc, H1042従前再calc)
                    Dim H1043再calc補正 As Decimal = If(H0011来年度 <> 0 Or H0031来年度 <> 0, H1043再calc, H1043従前再calc)
                    Dim H1044再calc補正 As Decimal = If(H0011来年度 <> 0 Or H0031来年度 <> 0, H1044再calc, H1044従前再calc)
                    Dim H1045再calc補正 As Decimal = If(H0011来年度 <> 0 Or H0031来年度 <> 0, H1045再calc, H1045従前再calc)
                    Dim H1046再calc補正 As Decimal = If(H0011来年度 <> 0 Or H0031来年度 <> 0, H1046再calc, H1046従前再calc)
                    Dim H1047再calc補正 As Decimal = If(H0011来年度 <> 0 Or H0031来年度 <> 0, H1047再calc, H1047従前再calc)
                    Dim H1048再calc補正 As Decimal = If(H0011来年度 <> 0 Or H0031来年度 <> 0, H1048再calc, H1048従前再calc)
                    Dim H1049再calc補正 As Decimal = If(H0011来年度 <> 0 Or H0031来年度 <> 0, H1049再calc, H1049従前再calc)
                    Dim H104Z再calc補正 As Decimal = If(H0011来年度 <> 0 Or H0031来年度 <> 0, H104Z再calc, H104Z従前再calc)

                    'あてはめる年間件数は、以下のとおり
                    Dim H1042年間  As Decimal = _commonHelper.Round(H1042再calc補正 * H104601, 0, enmRoundType.ROUND_DOWN)
                    ' Like the first category's 年間 value, each one is its chosen amount times its
                    ' matching H10460x value, truncated to an integer.
                    Dim H1043年間  As Decimal = _commonHelper.Round(H1043再calc補正 * H104602, 0, enmRoundType.ROUND_DOWN)
                    Dim H1044年間  As Decimal = _commonHelper.Round(H1044再calc補正 * H104603, 0, enmRoundType.ROUND_DOWN)
                    Dim H1045年間  As Decimal = _commonHelper.Round(H1045再calc補正 * H104604, 0, enmRoundType.ROUND_DOWN)
                    Dim H1046年間  As Decimal = _commonHelper.Round(H1046再calc補正 * H104605, 0, enmRoundType.ROUND_DOWN)
                    Dim H1047年間  As Decimal = _commonHelper.Round(H1047再calc補正 * H104606, 0, enmRoundType.ROUND_DOWN)
                    Dim H1048年間  As Decimal = _commonHelper.Round(H1048再calc補正 * H104607, 0, enmRoundType.ROUND_DOWN)
                    Dim H1049年間  As Decimal = _commonHelper.Round(H1049再calc補正 * H104608, 0, enmRoundType.ROUND_DOWN)
                    Dim H104Z年間  As Decimal = _commonHelper.Round(H104Z再calc補正 * H104609, 0, enmRoundType.ROUND_DOWN)
                    ' This adds the nine chosen amounts, not the 年間 values. It is stored as H1173
                    ' and subtracted from the HENY071 amount below.
                    Dim H118_1年間計算結果  As Decimal = H1042再calc補正 + H1043再calc補正 + H1044再calc補正 + H1045再calc補正 + H1046再calc補正 + H1047再calc補正 + H1048再calc補正 + H1049再calc補正 + H104Z再calc補正
                    Dim H118_7合計  As Decimal = H1042年間 + H1043年間 + H1044年間 + H1045年間 + H1046年間 + H1047年間 + H1048年間 + H1049年間 + H104Z年間
                    ' With H0011 nonzero, the share is H0031/denominator, or 0 when the
                    ' denominator is 0. With H0011 zero, it is 0 if H0031 is zero, otherwise 1
                    ' minus the chosen ratios. Example: H0011=0, H0031=50, ratios summing to
                    ' 0.9499 give 0.0501.
                    Dim H118_3割合  As Decimal = _commonHelper.Round(If(H0011来年度 <> 0, If(H1171来年度 <> 0, H0031来年度 / H1171来年度, 0), If(H0031来年度 = 0, 0, 1 - (H1042来年度再calc + H1043来年度再calc + H1044来年度再calc + H1045来年度再calc + H1046来年度再calc + H1047来年度再calc + H1048来年度再calc + H1049来年度再calc + H104Z来年度再calc))), 4, enmRoundType.ROUND_DOWN)
                    ' With H0011 nonzero, the value is the HENY071 amount times the share, or raw
                    ' H0031 when the share is 0. With H0011 zero, it is the remainder after the
                    ' nine amounts, or 0 when H0031 is also zero. The result is truncated to an
                    ' integer.
                    Dim H118_1実数来年度  As Decimal = _commonHelper.Round(If(H0011来年度 <> 0, If(H118_3割合 = 0, H0031来年度, H0074今年度 * H118_3割合), If(H0031来年度 = 0, 0, H0074今年度 - H118_1年間計算結果)), 0, enmRoundType.ROUND_DOWN)
                    ' When H0011 is nonzero, this remainder makes itself, H118_1実数来年度 and the nine
                    ' amounts add up to exactly the HENY071 amount.
                    Dim H118_7実数来年度  As Decimal = If(H0011来年度 = 0, 0, H0074今年度 - H118_1実数来年度 - H118_1年間計算結果)

                    ' The key columns are written back with the values just read, and CHKKEY has
                    ' its single quotes doubled. Numeric values are appended through VB's default
                    ' string conversion.
                    updateSql = "UPDATE HENY08011 SET "
                    updateSql += " NENDO =  '" & dataReader("tb1_NENDO") & "'"
                    updateSql += ",TCD =  " & dataReader("tb1_TCD")
                    updateSql += ",HCD =  " & dataReader("tb1_HCD")
                    updateSql += ",DIV =  " & dataReader("tb1_DIV")
                    updateSql += ",CHKKEY =  '" & dataReader("tb1_CHKKEY").ToString.Replace("'", "''") & "'"
                    updateSql += ",H1021 =  " & H0011来年度
                    ' When H0011 is nonzero, this stores the share left after H1032 and the chosen
                    ' ratios. Example: share 0.05 and ratios summing to 0.85 give 0.10. Otherwise
                    ' it stores 0.
                    updateSql += ",H1022 =  " & If(H0011来年度 = 0, 0, (1 - H118_3割合) - (H1042来年度再calc + H1043来年度再calc + H1044来年度再calc + H1045来年度再calc + H1046来年度再calc + H1047来年度再calc + H1048来年度再calc + H1049来年度再calc + H104Z来年度再calc))
                    updateSql += ",H1023 =  " & H118_7実数来年度
                    updateSql += ",H1031 =  " & H0031来年度
                    updateSql += ",H1032 =  " & H118_3割合
                    updateSql += ",H1033 =  " & H118_1実数来年度
                    ' The category values and their multipliers are rewritten unchanged, while the
                    ' 0x, 3x and 7x column groups receive the chosen ratios, amounts and 年間
                    ' values.
                    updateSql += ",H104101 =  " & H104101
                    updateSql += ",H104102 =  " & H104102
                    updateSql += ",H104103 =  " & H104103
                    updateSql += ",H104104 =  " & H104104
                    updateSql += ",H104105 =  " & H104105
                    updateSql += ",H104106 =  " & H104106
                    updateSql += ",H104107 =  " & H104107
                    updateSql += ",H104108 =  " & H104108
                    updateSql += ",H104109 =  " & H104109
                    updateSql += ",H104201 =  " & H1042来年度再calc
                    updateSql += ",H104202 =  " & H1043来年度再calc
                    updateSql += ",H104203 =  " & H1044来年度再calc
                    updateSql += ",H104204 =  " & H1045来年度再calc
                    updateSql += ",H104205 =  " & H1046来年度再calc
                    updateSql += ",H104206 =  " & H1047来年度再calc
                    updateSql += ",H104207 =  " & H1048来年度再calc
                    updateSql += ",H104208 =  " & H1049来年度再calc
                    updateSql += ",H104209 =  " & H104Z来年度再calc
                    updateSql += ",H104301 =  " & H1042再calc補正
                    updateSql += ",H104302 =  " & H1043再calc補正
                    updateSql += ",H104303 =  " & H1044再calc補正
                    updateSql += ",H104304 =  " & H1045再calc補正
                    updateSql += ",H104305 =  " & H1046再calc補正
                    updateSql += ",H104306 =  " & H1047再calc補正
                    updateSql += ",H104307 =  " & H1048再calc補正
                    updateSql += ",H104308 =  " & H1049再calc補正
                    updateSql += ",H104309 =  " & H104Z再calc補正
                    updateSql += ",H104601 =  " & H104601
                    updateSql += ",H104602 =  " & H104602
                    updateSql += ",H104603 =  " & H104603
                    updateSql += ",H104604 =  " & H104604
                    updateSql += ",H104605 =  " & H104605
                    updateSql += ",H104606 =  " & H104606
                    updateSql += ",H104607 =  " & H104607
                    updateSql += ",H104608 =  " & H104608
                    updateSql += ",H104609 =  " & H104609
                    updateSql += ",H104701 =  " & H1042年間
                    updateSql += ",H104702 =  " & H1043年間
                    updateSql += ",H104703 =  " & H1044年間
                    updateSql += ",H104704 =  " & H1045年間
                    updateSql += ",H104705 =  " & H1046年間
                    updateSql += ",H104706 =  " & H1047年間
                    updateSql += ",H104707 =  " & H1048年間
                    updateSql += ",H104708 =  " & H1049年間
                    updateSql += ",H104709 =  " & H104Z年間
                    ' H1171 receives the category total only, while H1181 receives the full
                    ' denominator including H0011 and H0031.
                    updateSql += ",H1171 =  " & H1041合計
                    updateSql += ",H1173 =  " & H118_1年間計算結果
                    updateSql += ",H1177 =  " & H118_7合計
                    updateSql += ",H1181 =  " & H1171来年度
                    updateSql += ",H1183 =  " & H0074今年度
                    ' Because + binds tighter than &, the three values are added before being
                    ' appended to the SQL text.
                    updateSql += ",H1187 =  " & H118_7実数来年度 + H118_1実数来年度 + H118_7合計

                    ' PKSEQ picks out exactly the row that was read, so the rewritten key columns
                    ' do not affect which row is matched.
                    updateSql += " where PKSEQ = " & dataReader("tb1_PKSEQ") & ";"

                    ' Each row's UPDATE runs at once, while the select reader is still positioned
                    ' on that row.
                    _database.ExecuteSql(updateSql)

                End While

            End If

            ' This is reached after the loop finishes, including when no rows matched.
            H0701更13 = True

        Catch ex As Exception
            ' The method name is prefixed to the message and the original exception is kept as the
            ' inner exception.
            Throw New Exception("H0701更13 " & ex.Message, ex)
        Finally
            ' The reader is disposed on success and on failure, but only if ExecuteSql2 returned
            ' one.
            If dataReader IsNot Nothing Then
                dataReader.Dispose()
            End If
        End Try

    End Function

End Class
