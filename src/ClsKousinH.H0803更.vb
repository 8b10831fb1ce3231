' Recalculates derived count, difference and total columns of HENY0913 rows for the class's
' FiscalYear and PrefectureNumber. Category chooses the rows. When it is 0, the query takes the
' one insurer in InsurerNumber; when it is 1, it takes every insurer whose 保険者マスタ row has SEL = 1.
' For each row, the code reads the source columns and fetches a rate and subtotals through Refer2
' calls naming 基礎率 and HENY09F32. It then builds per-section counts and grand totals and writes
' them back with one UPDATE keyed on PKSEQ. The ten 入力フラグ columns decide, section by section,
' whether a count is recomputed or the value already stored in the row is kept.
Imports System.Data.Odbc

Partial Public Class ClsKousinH

#Region "H0803更 "
    ''' <summary>
    ''' Builds one SELECT over HENY0913, then loops over the reader. While the reader is still open,
    ''' it issues a separate UPDATE through _database.ExecuteSql for each row. The function relies
    ''' on the class-level FiscalYear, PrefectureNumber, InsurerNumber, _database and _commonHelper
    ''' being set before the call.
    ''' </summary>
    Public Function H0803更(ByVal Category As Integer) As Boolean
        Dim myReader As OdbcDataReader = Nothing
        ' The result starts as False and becomes True only after the loop finishes. Every
        ' exception is rethrown by the Catch, so the shown paths either return True or throw; they
        ' never return False.
        H0803更 = False

        Dim SqlStr As String
        ' The SELECT lists many more columns than the loop reads. Each is aliased with a tb1_
        ' prefix, and the loop reads the row by those alias names, so renaming an alias means
        ' changing every myReader("tb1_...") lookup that uses it.
        SqlStr = "select "
        SqlStr &= " tb1.PKSEQ as tb1_PKSEQ"
        SqlStr &= ",tb1.NENDO as tb1_NENDO"
        SqlStr &= ",tb1.TUKI as tb1_TUKI"
        SqlStr &= ",tb1.TCD as tb1_TCD"
        SqlStr &= ",tb1.HCD as tb1_HCD"
        SqlStr &= ",tb1.DIV as tb1_DIV"
        SqlStr &= ",tb1.CHKKEY as tb1_CHKKEY"
        SqlStr &= ",tb1.H0001 as tb1_H0001"
        SqlStr &= ",tb1.H0011 as tb1_H0011"
        SqlStr &= ",tb1.H0012 as tb1_H0012"
        SqlStr &= ",tb1.H0013 as tb1_H0013"
        SqlStr &= ",tb1.H0014 as tb1_H0014"
        SqlStr &= ",tb1.H0015 as tb1_H0015"
        SqlStr &= ",tb1.H0016 as tb1_H0016"
        SqlStr &= ",tb1.H0017 as tb1_H0017"
        SqlStr &= ",tb1.H0018 as tb1_H0018"
        SqlStr &= ",tb1.H0021 as tb1_H0021"
        SqlStr &= ",tb1.H0022 as tb1_H0022"
        SqlStr &= ",tb1.H0023 as tb1_H0023"
        SqlStr &= ",tb1.H0024 as tb1_H0024"
        SqlStr &= ",tb1.H0025 as tb1_H0025"
        SqlStr &= ",tb1.H0026 as tb1_H0026"
        SqlStr &= ",tb1.H0027 as tb1_H0027"
        SqlStr &= ",tb1.H0028 as tb1_H0028"
        SqlStr &= ",tb1.H0031 as tb1_H0031"
        SqlStr &= ",tb1.H0032 as tb1_H0032"
        SqlStr &= ",tb1.H0033 as tb1_H0033"
        SqlStr &= ",tb1.H0034 as tb1_H0034"
        SqlStr &= ",tb1.H0035 as tb1_H0035"
        SqlStr &= ",tb1.H0036 as tb1_H0036"
        SqlStr &= ",tb1.H0037 as tb1_H0037"
        SqlStr &= ",tb1.H0038 as tb1_H0038"
        SqlStr &= ",tb1.H0041 as tb1_H0041"
        SqlStr &= ",tb1.H0042 as tb1_H0042"
        SqlStr &= ",tb1.H0043 as tb1_H0043"
        SqlStr &= ",tb1.H0044 as tb1_H0044"
        SqlStr &= ",tb1.H0045 as tb1_H0045"
        SqlStr &= ",tb1.H0046 as tb1_H0046"
        SqlStr &= ",tb1.H0047 as tb1_H0047"
        SqlStr &= ",tb1.H0048 as tb1_H0048"
        SqlStr &= ",tb1.H0051 as tb1_H0051"
        SqlStr &= ",tb1.H0052 as tb1_H0052"
        SqlStr &= ",tb1.H0053 as tb1_H0053"
        SqlStr &= ",tb1.H0054 as tb1_H0054"
        SqlStr &= ",tb1.H0055 as tb1_H0055"
        SqlStr &= ",tb1.H0056 as tb1_H0056"
        SqlStr &= ",tb1.H0057 as tb1_H0057"
        SqlStr &= ",tb1.H0058 as tb1_H0058"
        SqlStr &= ",tb1.H0061 as tb1_H0061"
        SqlStr &= ",tb1.H0062 as tb1_H0062"
        SqlStr &= ",tb1.H0063 as tb1_H0063"
        SqlStr &= ",tb1.H0071 as tb1_H0071"
        SqlStr &= ",tb1.H0072 as tb1_H0072"
        SqlStr &= ",tb1.H0073 as tb1_H0073"
        SqlStr &= ",tb1.H0074 as tb1_H0074"
        SqlStr &= ",tb1.H0075 as tb1_H0075"
        SqlStr &= ",tb1.H0077 as tb1_H0077"
        SqlStr &= ",tb1.H0078 as tb1_H0078"
        SqlStr &= ",tb1.H0081 as tb1_H0081"
        SqlStr &= ",tb1.H0082 as tb1_H0082"
        SqlStr &= ",tb1.H0083 as tb1_H0083"
        SqlStr &= ",tb1.H0084 as tb1_H0084"
        SqlStr &= ",tb1.H0085 as tb1_H0085"
        SqlStr &= ",tb1.H0087 as tb1_H0087"
        SqlStr &= ",tb1.H0088 as tb1_H0088"
        SqlStr &= ",tb1.H0091 as tb1_H0091"
        SqlStr &= ",tb1.H0092 as tb1_H0092"
        SqlStr &= ",tb1.H0093 as tb1_H0093"
        SqlStr &= ",tb1.H0094 as tb1_H0094"
        SqlStr &= ",tb1.H0095 as tb1_H0095"
        SqlStr &= ",tb1.H0097 as tb1_H0097"
        SqlStr &= ",tb1.H0098 as tb1_H0098"
        SqlStr &= ",tb1.H0101 as tb1_H0101"
        SqlStr &= ",tb1.H0102 as tb1_H0102"
        SqlStr &= ",tb1.H0103 as tb1_H0103"
        SqlStr &= ",tb1.H0104 as tb1_H0104"
        SqlStr &= ",tb1.H0105 as tb1_H0105"
        SqlStr &= ",tb1.H0107 as tb1_H0107"
        SqlStr &= ",tb1.H0108 as tb1_H0108"
        SqlStr &= ",tb1.H0111 as tb1_H0111"
        SqlStr &= ",tb1.H0112 as tb1_H0112"
        SqlStr &= ",tb1.H0113 as tb1_H0113"
        SqlStr &= ",tb1.H0114 as tb1_H0114"
        SqlStr &= ",tb1.H0115 as tb1_H0115"
        SqlStr &= ",tb1.H0117 as tb1_H0117"
        SqlStr &= ",tb1.H0118 as tb1_H0118"
        SqlStr &= ",tb1.H0121 as tb1_H0121"
        SqlStr &= ",tb1.H0122 as tb1_H0122"
        SqlStr &= ",tb1.H0123 as tb1_H0123"
        SqlStr &= ",tb1.H0131 as tb1_H0131"
        SqlStr &= ",tb1.H0132 as tb1_H0132"
        SqlStr &= ",tb1.H0133 as tb1_H0133"
        SqlStr &= ",tb1.H0134 as tb1_H0134"
        SqlStr &= ",tb1.H0135 as tb1_H0135"
        SqlStr &= ",tb1.H0136 as tb1_H0136"
        SqlStr &= ",tb1.H0137 as tb1_H0137"
        SqlStr &= ",tb1.H0138 as tb1_H0138"
        SqlStr &= ",tb1.H0141 as tb1_H0141"
        SqlStr &= ",tb1.H0142 as tb1_H0142"
        SqlStr &= ",tb1.H0143 as tb1_H0143"
        SqlStr &= ",tb1.H0144 as tb1_H0144"
        SqlStr &= ",tb1.H0145 as tb1_H0145"
        SqlStr &= ",tb1.H0146 as tb1_H0146"
        SqlStr &= ",tb1.H0147 as tb1_H0147"
        SqlStr &= ",tb1.H0148 as tb1_H0148"
        SqlStr &= ",tb1.H0151 as tb1_H0151"
        SqlStr &= ",tb1.H0152 as tb1_H0152"
        SqlStr &= ",tb1.H0161 as tb1_H0161"
        SqlStr &= ",tb1.H0162 as tb1_H0162"
        SqlStr &= ",tb1.H0163 as tb1_H0163"
        SqlStr &= ",tb1.H0164 as tb1_H0164"
        SqlStr &= ",tb1.H0165 as tb1_H0165"
        SqlStr &= ",tb1.H0166 as tb1_H0166"
        SqlStr &= ",tb1.H0167 as tb1_H0167"
        SqlStr &= ",tb1.H0168 as tb1_H0168"
        SqlStr &= ",tb1.H0171 as tb1_H0171"
        SqlStr &= ",tb1.H0172 as tb1_H0172"
        SqlStr &= ",tb1.H0173 as tb1_H0173"
        SqlStr &= ",tb1.H0174 as tb1_H0174"
        SqlStr &= ",tb1.H0175 as tb1_H0175"
        SqlStr &= ",tb1.H0176 as tb1_H0176"
        SqlStr &= ",tb1.H0177 as tb1_H0177"
        SqlStr &= ",tb1.H0178 as tb1_H0178"
        SqlStr &= ",tb1.H0181 as tb1_H0181"
        SqlStr &= ",tb1.H0182 as tb1_H0182"
        SqlStr &= ",tb1.H0191 as tb1_H0191"
        SqlStr &= ",tb1.H0192 as tb1_H0192"
        SqlStr &= ",tb1.H0193 as tb1_H0193"
        SqlStr &= ",tb1.入力フラグ01 as tb1_入力フラグ01"
        SqlStr &= ",tb1.入力フラグ02 as tb1_入力フラグ02"
        SqlStr &= ",tb1.入力フラグ03 as tb1_入力フラグ03"
        SqlStr &= ",tb1.入力フラグ04 as tb1_入力フラグ04"
        SqlStr &= ",tb1.入力フラグ05 as tb1_入力フラグ05"
        SqlStr &= ",tb1.入力フラグ06 as tb1_入力フラグ06"
        SqlStr &= ",tb1.入力フラグ07 as tb1_入力フラグ07"
        SqlStr &= ",tb1.入力フラグ08 as tb1_入力フラグ08"
        SqlStr &= ",tb1.入力フラグ09 as tb1_入力フラグ09"
        SqlStr &= ",tb1.入力フラグ10 as tb1_入力フラグ10"
        SqlStr &= " from HENY0913 as tb1"
        ' FiscalYear goes in as a quoted string literal, while TCD here and HCD below go in as
        ' bare numbers. A change to the column types would need the quoting here to change too.
        SqlStr &= "  where tb1.NENDO =  '" & FiscalYear & "' "
        SqlStr &= " and  tb1.TCD =  " & PrefectureNumber.ToString & " "
        ' The two OR branches test Category against literal constants inside the SQL. With
        ' Category 0, only the first branch can match, so just HCD = InsurerNumber is taken. With
        ' Category 1, only the 保険者マスタ branch can match. Any other Category value matches no rows,
        ' and the function then returns True without updating anything.
        SqlStr &= " and  ((tb1.HCD =  " & InsurerNumber.ToString & " "
        SqlStr &= " and   " & Category.ToString & " = 0)"
        ' The scalar subquery reads 保険者マスタ.SEL for the same TCD and HCD as the outer row. A row
        ' with no matching master entry makes the comparison with 1 not true, so that insurer is
        ' left out when Category is 1.
        SqlStr &= " or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD "
        SqlStr &= " and  HCD = tb1.HCD)  = 1 "
        SqlStr &= " and   " & Category.ToString & "= 1))"
        ' The numeric literals 001 and 887 are compared as the numbers 1 and 887. Whatever the
        ' Category, rows with HCD outside 1 to 887 are never selected.
        SqlStr &= " and  tb1.HCD between 001 and 887 "
        Try
            ' w_km is declared once, outside the loop, but every branch of the If below assigns it
            ' again. It therefore always holds the current row's rate and never the previous
            ' row's.
            Dim w_km As Decimal = 0
            ' ExecuteSql2 is expected to return an open OdbcDataReader. The reader is disposed in
            ' the Finally block whether or not the loop completes.
            myReader = _database.ExecuteSql2(SqlStr)
            ' When the query returns no rows, the loop is skipped and the function still returns
            ' True.
            If myReader.HasRows = True Then
                ' In VB, = binds tighter than Not, so this reads as Not (Read = False). The loop
                ' runs exactly while Read returns True.
                While Not myReader.Read = False
                    '健診機関区分を求める
                    If myReader("tb1_HCD") >= "001" And myReader("tb1_HCD") <= "299" Then
                        ' HCD from "001" to "299" takes the 基礎率 rate for 区分コード 01, and HCD from
                        ' "300" to "887" takes the rate for 区分コード 05. Any other value falls to the
                        ' Else branch with a rate of 0. The rate is filtered by the same
                        ' FiscalYear used in the SELECT.
                        w_km = Refer2("基礎率", "率", "年度 = '" & FiscalYear & "' And 区分コード = 01", "")
                    ElseIf myReader("tb1_HCD") >= "300" And myReader("tb1_HCD") <= "887" Then
                        w_km = Refer2("基礎率", "率", "年度 = '" & FiscalYear & "' And 区分コード = 05", "")
                    Else
                        ' With w_km at 0, the w_km terms in H0138 and H0168 add nothing, so those
                        ' counts use only the fixed 7/10 and 0.7 factors.
                        w_km = 0
                    End If
                    ' The rate is rounded to 4 places with ROUND_OFF before any use. The counts
                    ' that multiply by it, and H0001 itself, therefore see the rounded rate.
                    w_km = _commonHelper.Round(w_km, 4, enmRoundType.ROUND_OFF)

                    ' Each source column converts implicitly from Object to Decimal. A NULL in any
                    ' of these columns makes the conversion throw, and the Catch then wraps the
                    ' error, so no UPDATE is issued for that row.
                    Dim w_qk_小計1_門診_3HE158日 As Decimal = myReader("tb1_H0011")
                    Dim w_qk_一般検診_17 As Decimal = myReader("tb1_H0012")
                    Dim w_qk_小計1_門診_3HT158H As Decimal = myReader("tb1_H0014")
                    Dim w_qk_一般検診_22 As Decimal = myReader("tb1_H0015")
                    Dim w_qk_小計1_門診_3HE158H As Decimal = myReader("tb1_H0016")
                    ' The HENY09F32 subtotals are fetched once per row, by the row's own NENDO,
                    ' TCD and HCD. Each is reused both in the UPDATE and in the section totals.
                    ' The other HENY09F32 columns (H1141, H1143 to H1145 and their siblings) are
                    ' fetched inline while the UPDATE is built.
                    Dim w_HENY09F32_小計2_3HE158日 As Decimal = Refer2("HENY09F32", "H1142", _
                        "NENDO" & " = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & _
                        " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD"), "")
                    Dim w_HENY09F32_小計2_3HT158日 As Decimal = Refer2("HENY09F32", "H1146", _
                        "NENDO" & " = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & _
                        " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD"), "")
                    Dim w_HENY09F32_小計2_3HE158H As Decimal = Refer2("HENY09F32", "H1148", _
                        "NENDO" & " = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & _
                        " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD"), "")
                    Dim w_HENY09F32_小計2_3HT158H As Decimal = Refer2("HENY09F32", "H1149", _
                        "NENDO" & " = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & _
                        " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD"), "")
                    ' The second section follows the pattern of the first. It uses H0031 to H0036
                    ' for the source columns and H2142, H2146, H2148 and H2149 for the lookups.
                    Dim w_qk_小計1_歯科_3HE158日 As Decimal = myReader("tb1_H0031")
                    Dim w_qk_加算_歯科_3HE158日 As Decimal = myReader("tb1_H0032")
                    Dim w_qk_小計1_歯科_3HT158H As Decimal = myReader("tb1_H0034")
                    Dim w_qk_加算_歯科_3HT158H As Decimal = myReader("tb1_H0035")
                    Dim w_qk_小計1_歯科_3HE158H As Decimal = myReader("tb1_H0036")
                    Dim w_HENY09F32_小計2_3HE258日 As Decimal = Refer2("HENY09F32", "H2142", _
                        "NENDO" & " = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & _
                        " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD"), "")
                    Dim w_HENY09F32_小計2_3HT258日 As Decimal = Refer2("HENY09F32", "H2146", _
                        "NENDO" & " = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & _
                        " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD"), "")
                    Dim w_HENY09F32_小計2_3HE258H As Decimal = Refer2("HENY09F32", "H2148", _
                        "NENDO" & " = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & _
                        " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD"), "")
                    Dim w_HENY09F32_小計2_3HT258H As Decimal = Refer2("HENY09F32", "H2149", _
                        "NENDO" & " = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & _
                        " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD"), "")
                    ' Sections three and four (H0051 to H0056 and H0071 to H0075) are read here.
                    ' The H0071 group has its own HENY09F32 lookups H3142, H3148 and H3149, with
                    ' no H3146.
                    Dim w_qk_小計1_健診_3HE158日 As Decimal = myReader("tb1_H0051")
                    Dim w_qk_加算_健診_3HE158日 As Decimal = myReader("tb1_H0052")
                    Dim w_qk_小計1_健診_3HT158H As Decimal = myReader("tb1_H0054")
                    Dim w_qk_加算_健診_3HT158H As Decimal = myReader("tb1_H0055")
                    Dim w_qk_小計1_健診_3HE158H As Decimal = myReader("tb1_H0056")
                    Dim w_qk_事後重症化指導_3HE158日 As Decimal = myReader("tb1_H0071")
                    Dim w_qk_事後重症化指導_3HT158日 As Decimal = myReader("tb1_H0072")
                    Dim w_qk_小計1_事後重症化指導_3HT158H As Decimal = _
                        myReader("tb1_H0074")
                    Dim w_qk_事後重症化指導_3HE158H As Decimal = myReader("tb1_H0075")
                    Dim w_HENY09F32_小計2_3HE358日 As Decimal = Refer2("HENY09F32", "H3142", _
                        "NENDO" & " = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & _
                        " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD"), "")
                    Dim w_HENY09F32_小計2_3HE358H As Decimal = Refer2("HENY09F32", "H3148", _
                        "NENDO" & " = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & _
                        " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD"), "")
                    Dim w_HENY09F32_小計2_3HT358H As Decimal = Refer2("HENY09F32", "H3149", _
                        "NENDO" & " = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & _
                        " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD"), "")
                    Dim w_qk_小計1_総合評価_3HE458日 As Decimal = myReader("tb1_H0091")
                    Dim w_qk_加算_総合評価_3HE458日 As Decimal = myReader("tb1_H0092")
                    Dim w_qk_小計1_総合評価_3HT458H As Decimal = myReader("tb1_H0094")
                    Dim w_qk_加算_総合評価_3HT458H As Decimal = myReader("tb1_H0095")
                    ' Go by the column passed, not the variable suffix. The variable ending
                    ' 3HT458H holds H4148, and the one ending 3HE458H holds H4149. This differs
                    ' from the other sections, where 3HE…H holds the …148 column and 3HT…H holds
                    ' the …149 column.
                    Dim w_HENY09F32_小計2_3HE458日 As Decimal = Refer2("HENY09F32", "H4142", _
                        "NENDO" & " = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & _
                        " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD"), "")
                    Dim w_HENY09F32_小計2_3HT458H As Decimal = Refer2("HENY09F32", "H4148", _
                        "NENDO" & " = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & _
                        " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD"), "")
                    Dim w_HENY09F32_小計2_3HE458H As Decimal = Refer2("HENY09F32", "H4149", _
                        "NENDO" & " = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & _
                        " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD"), "")
                    ' These are the source columns for the 計画 and 実績 groups (H0111 to H0166). None
                    ' of these groups has a HENY09F32 lookup.
                    Dim w_qk_小計1_計画_健診_3HE558日 As Decimal = myReader("tb1_H0111")
                    Dim w_qk_加算_計画_健診_3HE558日 As Decimal = myReader("tb1_H0112")
                    Dim w_qk_小計1_計画_健診_3HT558H As Decimal = myReader("tb1_H0114")
                    Dim w_qk_加算_計画_健診_3HT558H As Decimal = myReader("tb1_H0115")
                    Dim w_qk_小計1_計画_面談_3HE558日 As Decimal = myReader("tb1_H0131")
                    Dim w_qk_基本_計画_面談_3HE558日 As Decimal = myReader("tb1_H0132")
                    Dim w_qk_小計1_計画_面談_3HT558H As Decimal = myReader("tb1_H0134")
                    Dim w_qk_基本_計画_面談_3HT558H As Decimal = myReader("tb1_H0135")
                    Dim w_qk_加算_計画_面談_3HT558H As Decimal = myReader("tb1_H0136")
                    Dim w_qk_小計1_実績_健診_3HE558日 As Decimal = myReader("tb1_H0141")
                    Dim w_qk_加算_実績_健診_3HE558日 As Decimal = myReader("tb1_H0142")
                    Dim w_qk_小計1_実績_健診_3HT558H As Decimal = myReader("tb1_H0144")
                    Dim w_qk_加算_実績_健診_3HT558H As Decimal = myReader("tb1_H0145")
                    Dim w_qk_小計1_実績_支援_3HE558日 As Decimal = myReader("tb1_H0146")
                    Dim w_qk_基本_実績_支援_3HE558日 As Decimal = myReader("tb1_H0161")
                    Dim w_qk_加算_実績_支援_3HE558日 As Decimal = myReader("tb1_H0162")
                    Dim w_qk_小計1_実績_支援_3HT558H As Decimal = myReader("tb1_H0164")
                    Dim w_qk_加算_実績_支援_3HT558H As Decimal = myReader("tb1_H0165")
                    Dim w_qk_支援外_3HT558H As Decimal = myReader("tb1_H0166")
                    ' These are the source columns for the 積極的支援H22_H28 group (H0171 to H0176).
                    Dim w_qk_積極的支援H22_H28_3HE1058日 As Decimal = _
                        myReader("tb1_H0171")
                    Dim w_qk_積極的支援H22_H28_3HE2058日 As Decimal = _
                        myReader("tb1_H0172")
                    Dim w_qk_小計1_積極的支援H22_H28_3HT558H As Decimal = _
                        myReader("tb1_H0174")
                    Dim w_qk_積極的支援H22_H28_3HE1058H As Decimal = _
                        myReader("tb1_H0175")
                    Dim w_qk_積極的支援H22_H28_3HE2058H As Decimal = _
                        myReader("tb1_H0176")
                    ' When 入力フラグ01 is 0, H0017 is recomputed as H0011 − H0014; for example, 120 −
                    ' 20 = 100. Otherwise the stored H0017 is returned unchanged, so the UPDATE
                    ' writes back the same value. The same rule holds for every flag-guarded count
                    ' below.
                    Dim w_件数_一般検診_3HE158日 As Decimal = If(myReader("tb1_入力フラグ01") _
                        = 0, (w_qk_小計1_門診_3HE158日 - w_qk_小計1_門診_3HT158H), myReader("tb1_H0017"))
                    ' When the flag is 0, H0018 is recomputed as H0012 + H0016; otherwise the
                    ' stored H0018 is kept.
                    Dim w_件数_一般検診_3HT158H As Decimal = If(myReader("tb1_入力フラグ01") = 0, _
                        (w_qk_一般検診_17 + w_qk_小計1_門診_3HE158H), myReader("tb1_H0018"))
                    Dim w_件数_歯科_3HE158日 As Decimal = If(myReader("tb1_入力フラグ02") = 0, _
                         (w_qk_小計1_歯科_3HE158日 - w_qk_小計1_歯科_3HT158H), myReader("tb1_H0037"))
                    ' When the flag is 0, H0038 becomes H0037's new value times 7, divided by 10,
                    ' rounded down to 0 places, plus H0036. For H0037 = 23 and H0036 = 4, that is
                    ' 161 / 10 = 16.1 passed to Round, plus 4. This depends on w_件数_歯科_3HE158日
                    ' being computed first.
                    Dim w_件数_一次健診_3HE158日 As Decimal = If(myReader("tb1_入力フラグ02") = 0, _
                        _commonHelper.Round(((w_件数_歯科_3HE158日 * 7) / 10), 0, enmRoundType.ROUND_DOWN) + w_qk_小計1_歯科_3HE158H, _
                        myReader("tb1_H0038"))
                    Dim w_件数_健診_3HE158日 As Decimal = If(myReader("tb1_入力フラグ03") = 0, _
                         (w_qk_小計1_健診_3HE158日 - w_qk_小計1_健診_3HT158H), myReader("tb1_H0057"))
                    ' This uses the same 7/10 rule as H0038, applied to the new H0057 (H0051 −
                    ' H0054) plus H0056.
                    Dim w_件数_一次健診_3HE258日 As Decimal = If(myReader("tb1_入力フラグ03") = 0, _
                        _commonHelper.Round(((w_件数_健診_3HE158日 * 7) / 10), 0, enmRoundType.ROUND_DOWN) + w_qk_小計1_健診_3HE158H, _
                        myReader("tb1_H0058"))
                    ' H0061 is the sum of H0017, H1148, H0037, H2148 and H0057. It adds the values
                    ' about to be written, so manually kept counts flow into the total.
                    Dim w_計_3HE158日 As Decimal = ((w_件数_一般検診_3HE158日 + w_HENY09F32_小計2_3HE158H) _
                         + w_件数_歯科_3HE158日 + w_HENY09F32_小計2_3HE258H + w_件数_健診_3HE158日)
                    ' H0062 is the sum of H0018, H1149, H0038, H2149 and H0058.
                    Dim w_計_3HT158H As Decimal = ((w_件数_一般検診_3HT158H + w_HENY09F32_小計2_3HT158H) _
                         + w_件数_一次健診_3HE158日 + w_HENY09F32_小計2_3HT258H + w_件数_一次健診_3HE258日)
                    ' When 入力フラグ04 is 0, H0077 is H0071 − H0074 and H0078 is H0072 copied as-is.
                    Dim w_件数_事後重症化指導_3HE158日 As Decimal = _
                        If(myReader("tb1_入力フラグ04") = 0, (w_qk_事後重症化指導_3HE158日 - _
                        w_qk_小計1_事後重症化指導_3HT158H), myReader("tb1_H0077"))
                    Dim w_件数_事後重症化指導_3HT158日 As Decimal = If(myReader("tb1_入力フラグ04") _
                         = 0, w_qk_事後重症化指導_3HT158日, myReader("tb1_H0078"))
                    Dim w_件数_総合評価_3HE458日 As Decimal = If(myReader("tb1_入力フラグ05") = 0, _
                         (w_qk_小計1_総合評価_3HE458日 - w_qk_小計1_総合評価_3HT458H), _
                        myReader("tb1_H0097"))
                    ' When 入力フラグ05 is 0, H0097 is H0091 − H0094 and H0098 is simply H0092.
                    Dim w_件数_総合評価_3HT458日 As Decimal = If(myReader("tb1_入力フラグ05") = 0, _
                        w_qk_加算_総合評価_3HE458日, _
                        myReader("tb1_H0098"))
                    ' When 入力フラグ06 is 0, H0117 is H0111 − H0114 and H0118 is H0112.
                    Dim w_件数_計画_健診_3HE558日 As Decimal = If(myReader("tb1_入力フラグ06") = 0, _
                         (w_qk_小計1_計画_健診_3HE558日 - w_qk_小計1_計画_健診_3HT558H), _
                        myReader("tb1_H0117"))
                    Dim w_件数_計画_健診_3HT558H As Decimal = If(myReader("tb1_入力フラグ06") = 0, _
                        (w_qk_加算_計画_健診_3HE558日), _
                        myReader("tb1_H0118"))
                    ' H0121 is the sum of H0077, H3148, H0097, H4148 and H0117.
                    Dim w_計_3HT458日 As Decimal = _
                        ((w_件数_事後重症化指導_3HE158日 + w_HENY09F32_小計2_3HE358H) + _
                        w_件数_総合評価_3HE458日 + w_HENY09F32_小計2_3HT458H + w_件数_計画_健診_3HE558日)
                    ' H0122 is the sum of H0078, H3149, H0098, H4149 and H0118.
                    Dim w_計_3HT458H As Decimal = _
                        ((w_件数_事後重症化指導_3HT158日 + w_HENY09F32_小計2_3HT358H) + _
                        w_件数_総合評価_3HT458日 + w_HENY09F32_小計2_3HE458H + w_件数_計画_健診_3HT558H)
                    ' When 入力フラグ07 is 0, H0137 is H0131 − H0134. H0138 below is built from that
                    ' result, so this line must come first.
                    Dim w_件数_計画_面談_3HE558日 As Decimal = If(myReader("tb1_入力フラグ07") = 0, _
                         (w_qk_小計1_計画_面談_3HE558日 - w_qk_小計1_計画_面談_3HT558H), _
                        myReader("tb1_H0137"))
                    ' H0138 is floor(H0137 × 7 / 10) + floor(H0137 × rate), with each term rounded
                    ' down separately. For H0137 = 40 and a rate of 0.1234, the terms are 28 and
                    ' Round(4.936), so splitting the rounding can give a lower total than rounding
                    ' once.
                    Dim w_件数_計画_面談_3HT558H As Decimal = If(myReader("tb1_入力フラグ07") = 0, _
                        (_commonHelper.Round(((w_件数_計画_面談_3HE558日 * 7) / 10), 0, enmRoundType.ROUND_DOWN) + _
                        _commonHelper.Round((w_件数_計画_面談_3HE558日 * w_km), 0, enmRoundType.ROUND_DOWN)), _
                        myReader("tb1_H0138"))
                    ' When 入力フラグ08 is 0, H0147 is H0141 − H0144 and H0148 is H0142 + H0146.
                    Dim w_件数_実績_支援_3HE558日 As Decimal = If(myReader("tb1_入力フラグ08") = 0, _
                        (w_qk_小計1_実績_健診_3HE558日 - w_qk_小計1_実績_健診_3HT558H), _
                        myReader("tb1_H0147"))
                    Dim w_件数_実績_支援_3HT558H As Decimal = If(myReader("tb1_入力フラグ08") = 0, _
                        (w_qk_加算_実績_健診_3HE558日 + w_qk_小計1_実績_支援_3HE558日), _
                        myReader("tb1_H0148"))
                    ' H0151 = H0137 + H0147 and H0152 = H0138 + H0148.
                    Dim w_計_3HE558日 As Decimal = (w_件数_計画_面談_3HE558日 + _
                        w_件数_実績_支援_3HE558日)
                    Dim w_計_3HT558H As Decimal = (w_件数_計画_面談_3HT558H + w_件数_実績_支援_3HT558H)
                    ' When 入力フラグ09 is 0, H0167 is H0161 − H0164.
                    Dim w_件数_積極的支援H22_H28_3HE1058日 As Decimal = _
                        If(myReader("tb1_入力フラグ09") = 0, (w_qk_基本_実績_支援_3HE558日 - _
                        w_qk_小計1_実績_支援_3HT558H), myReader("tb1_H0167"))
                    ' H0168 is H0167 × (0.7 + rate), rounded down. For H0167 = 10 and a rate of
                    ' 0.05, the product is 7.5 before rounding. The rate is the one rounded to 4
                    ' places above.
                    Dim w_件数_積極的支援H22_H28_3HE2058日 As Decimal = If(myReader("tb1_入力フラグ09") _
                        = 0, _commonHelper.Round((w_件数_積極的支援H22_H28_3HE1058日 * (0.7 _
                        + w_km)), 0, enmRoundType.ROUND_DOWN), myReader("tb1_H0168"))
                    ' When 入力フラグ10 is 0, H0177 is H0171 − H0174 and H0178 is H0172 + H0176.
                    Dim w_件数_積極的支援H22_H28_3HE3058日 As Decimal = _
                        If(myReader("tb1_入力フラグ10") = 0, (w_qk_積極的支援H22_H28_3HE1058日 - _
                        w_qk_小計1_積極的支援H22_H28_3HT558H), myReader("tb1_H0177"))
                    Dim w_件数_積極的支援H22_H28_3HE4058日 As Decimal = _
                        If(myReader("tb1_入力フラグ10") = 0, (w_qk_積極的支援H22_H28_3HE2058日 + _
                        w_qk_積極的支援H22_H28_3HE2058H), myReader("tb1_H0178"))
                    ' H0181 = H0167 + H0177 and H0182 = H0168 + H0178. These use the H0168 value
                    ' from before the extra rounding applied when it is written.
                    Dim w_計_積極的支援H22_H28_3HE5058日 As Decimal = _
                            (w_件数_積極的支援H22_H28_3HE1058日 + w_件数_積極的支援H22_H28_3HE3058日)
                    Dim w_計_積極的支援H22_H28_3HE6058H As Decimal = _
                        (w_件数_積極的支援H22_H28_3HE2058日 + w_件数_積極的支援H22_H28_3HE4058日)
                    ' The grand totals add the four section totals: H0191 = H0061 + H0121 + H0151
                    ' + H0181, and H0192 = H0062 + H0122 + H0152 + H0182.
                    Dim w_計__3HE6058日 As Decimal = (w_計_3HE158日 + _
                         w_計_3HT458日 + w_計_3HE558日 + w_計_積極的支援H22_H28_3HE5058日)
                    Dim w_計__3HE6058H As Decimal = (w_計_3HT158H + w_計_3HT458H + w_計_3HT558H + _
                         w_計_積極的支援H22_H28_3HE6058H)

                    ' SqlStr is reused for the UPDATE. The SELECT text is no longer needed once
                    ' the reader has been opened. Every value is concatenated as a literal, and
                    ' the statement targets only the current row.
                    SqlStr = "UPDATE " & "HENY0913" & " SET "

                    ' H0001 stores the rate used for this row. It is passed through the same
                    ' 4-place ROUND_OFF again.
                    SqlStr &= " H0001 = " & " " & _commonHelper.Round(w_km, 4, enmRoundType.ROUND_OFF)
                    ' H0013 = H0011 − H0012 − H0014 − H0015. For example, 100 − 10 − 20 − 5 = 65.
                    ' Every …3 difference column below (H0033 through H0173) follows this same
                    ' pattern over its own four source columns. The differences are always
                    ' recomputed, whatever the flags say.
                    SqlStr &= ",H0013 = " & " " & (w_qk_小計1_門診_3HE158日 - _
                        w_qk_一般検診_17 - w_qk_小計1_門診_3HT158H - w_qk_一般検診_22)
                    SqlStr &= ",H0017 = " & " " & w_件数_一般検診_3HE158日
                    SqlStr &= ",H0018 = " & " " & w_件数_一般検診_3HT158H
                    ' H0021 to H0028 copy the HENY09F32 columns H1141 to H1149 into the row. Each
                    ' 4x block below does the same for H2141 onward, H3141 onward and H4141
                    ' onward.
                    SqlStr &= ",H0021 = " & " " & Refer2("HENY09F32", "H1141", _
                        "NENDO" & " = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & _
                        " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD"), "")
                    SqlStr &= ",H0022 = " & " " & w_HENY09F32_小計2_3HE158日
                    SqlStr &= ",H0023 = " & " " & Refer2("HENY09F32", "H1143", _
                        "NENDO" & " = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & _
                        " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD"), "")
                    SqlStr &= ",H0024 = " & " " & Refer2("HENY09F32", "H1144", _
                        "NENDO" & " = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & _
                        " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD"), "")
                    SqlStr &= ",H0025 = " & " " & Refer2("HENY09F32", "H1145", _
                        "NENDO" & " = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & _
                        " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD"), "")
                    SqlStr &= ",H0026 = " & " " & w_HENY09F32_小計2_3HT158日
                    SqlStr &= ",H0027 = " & " " & w_HENY09F32_小計2_3HE158H
                    SqlStr &= ",H0028 = " & " " & w_HENY09F32_小計2_3HT158H
                    SqlStr &= ",H0033 = " & " " & (w_qk_小計1_歯科_3HE158日 - _
                        w_qk_加算_歯科_3HE158日 - w_qk_小計1_歯科_3HT158H - w_qk_加算_歯科_3HT158H)
                    SqlStr &= ",H0037 = " & " " & w_件数_歯科_3HE158日
                    SqlStr &= ",H0038 = " & " " & w_件数_一次健診_3HE158日
                    SqlStr &= ",H0041 = " & " " & Refer2("HENY09F32", "H2141", _
                        "NENDO" & " = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & _
                        " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD"), "")
                    SqlStr &= ",H0042 = " & " " & w_HENY09F32_小計2_3HE258日
                    SqlStr &= ",H0043 = " & " " & Refer2("HENY09F32", "H2143", _
                        "NENDO" & " = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & _
                        " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD"), "")
                    SqlStr &= ",H0044 = " & " " & Refer2("HENY09F32", "H2144", _
                        "NENDO" & " = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & _
                        " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD"), "")
                    SqlStr &= ",H0045 = " & " " & Refer2("HENY09F32", "H2145", _
                        "NENDO" & " = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & _
                        " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD"), "")
                    SqlStr &= ",H0046 = " & " " & w_HENY09F32_小計2_3HT258日
                    SqlStr &= ",H0047 = " & " " & w_HENY09F32_小計2_3HE258H
                    SqlStr &= ",H0048 = " & " " & w_HENY09F32_小計2_3HT258H
                    SqlStr &= ",H0053 = " & " " & (w_qk_小計1_健診_3HE158日 - _
                        w_qk_加算_健診_3HE158日 - w_qk_小計1_健診_3HT158H - w_qk_加算_健診_3HT158H)
                    SqlStr &= ",H0057 = " & " " & w_件数_健診_3HE158日
                    SqlStr &= ",H0058 = " & " " & w_件数_一次健診_3HE258日
                    SqlStr &= ",H0061 = " & " " & w_計_3HE158日
                    SqlStr &= ",H0062 = " & " " & w_計_3HT158H
                    ' H0063 is filled only for HCD "001" to "299": (H1142 + H1146 − H1149) +
                    ' (H2142 + H2146 − H2149). All other insurers get 0.
                    SqlStr &= ",H0063 = " & " " & If(myReader("tb1_HCD") >= "001" And _
                        myReader("tb1_HCD") <= "299", (w_HENY09F32_小計2_3HE158日 + _
                        w_HENY09F32_小計2_3HT158日 - w_HENY09F32_小計2_3HT158H) + _
                        (w_HENY09F32_小計2_3HE258日 + w_HENY09F32_小計2_3HT258日 - _
                        w_HENY09F32_小計2_3HT258H), 0)
                    ' This difference subtracts H0075 as its fourth term, where the other sections
                    ' subtract an 加算 column.
                    SqlStr &= ",H0073 = " & " " & (w_qk_事後重症化指導_3HE158日 - _
                        w_qk_事後重症化指導_3HT158日 - w_qk_小計1_事後重症化指導_3HT158H - _
                        w_qk_事後重症化指導_3HE158H)
                    SqlStr &= ",H0077 = " & " " & w_件数_事後重症化指導_3HE158日
                    SqlStr &= ",H0078 = " & " " & w_件数_事後重症化指導_3HT158日
                    SqlStr &= ",H0081 = " & " " & Refer2("HENY09F32", "H3141", _
                        "NENDO" & " = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & _
                        " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD"), "")
                    SqlStr &= ",H0082 = " & " " & w_HENY09F32_小計2_3HE358日
                    SqlStr &= ",H0083 = " & " " & Refer2("HENY09F32", "H3143", _
                        "NENDO" & " = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & _
                        " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD"), "")
                    SqlStr &= ",H0084 = " & " " & Refer2("HENY09F32", "H3144", _
                        "NENDO" & " = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & _
                        " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD"), "")
                    SqlStr &= ",H0085 = " & " " & Refer2("HENY09F32", "H3145", _
                        "NENDO" & " = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & _
                        " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD"), "")
                    SqlStr &= ",H0087 = " & " " & w_HENY09F32_小計2_3HE358H
                    SqlStr &= ",H0088 = " & " " & w_HENY09F32_小計2_3HT358H
                    SqlStr &= ",H0093 = " & " " & (w_qk_小計1_総合評価_3HE458日 - _
                        w_qk_加算_総合評価_3HE458日 - w_qk_小計1_総合評価_3HT458H - w_qk_加算_総合評価_3HT458H)
                    SqlStr &= ",H0097 = " & " " & w_件数_総合評価_3HE458日
                    SqlStr &= ",H0098 = " & " " & w_件数_総合評価_3HT458日
                    SqlStr &= ",H0101 = " & " " & Refer2("HENY09F32", "H4141", _
                        "NENDO" & " = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & _
                        " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD"), "")
                    SqlStr &= ",H0102 = " & " " & w_HENY09F32_小計2_3HE458日
                    SqlStr &= ",H0103 = " & " " & Refer2("HENY09F32", "H4143", _
                        "NENDO" & " = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & _
                        " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD"), "")
                    SqlStr &= ",H0104 = " & " " & Refer2("HENY09F32", "H4144", _
                        "NENDO" & " = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & _
                        " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD"), "")
                    SqlStr &= ",H0105 = " & " " & Refer2("HENY09F32", "H4145", _
                        "NENDO" & " = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & _
                        " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD"), "")
                    ' H0107 receives the H4148 value and H0108 receives H4149, matching the
                    ' columns the two variables were fetched from.
                    SqlStr &= ",H0107 = " & " " & w_HENY09F32_小計2_3HT458H
                    SqlStr &= ",H0108 = " & " " & w_HENY09F32_小計2_3HE458H
                    SqlStr &= ",H0113 = " & " " & (w_qk_小計1_計画_健診_3HE558日 - _
                        w_qk_加算_計画_健診_3HE558日 - w_qk_小計1_計画_健診_3HT558H - w_qk_加算_計画_健診_3HT558H)
                    SqlStr &= ",H0117 = " & " " & w_件数_計画_健診_3HE558日
                    SqlStr &= ",H0118 = " & " " & w_件数_計画_健診_3HT558H
                    SqlStr &= ",H0121 = " & " " & w_計_3HT458日
                    SqlStr &= ",H0122 = " & " " & w_計_3HT458H
                    ' H0123 is filled only for HCD "001" to "299": (H3142 − H3149) + (H4142 −
                    ' H4149). All other insurers get 0.
                    SqlStr &= ",H0123 = " & " " & If(myReader("tb1_HCD") >= "001" And _
                        myReader("tb1_HCD") <= "299", (w_HENY09F32_小計2_3HE358日 - _
                        w_HENY09F32_小計2_3HT358H) + (w_HENY09F32_小計2_3HE458日 - _
                        w_HENY09F32_小計2_3HE458H), 0)
                    ' H0133 subtracts the 基本 columns H0132 and H0135, where the other sections
                    ' subtract 加算 columns.
                    SqlStr &= ",H0133 = " & " " & (w_qk_小計1_計画_面談_3HE558日 - _
                        w_qk_基本_計画_面談_3HE558日 - w_qk_小計1_計画_面談_3HT558H - _
                        w_qk_基本_計画_面談_3HT558H)
                    SqlStr &= ",H0137 = " & " " & w_件数_計画_面談_3HE558日
                    SqlStr &= ",H0138 = " & " " & w_件数_計画_面談_3HT558H
                    SqlStr &= ",H0143 = " & " " & (w_qk_小計1_実績_健診_3HE558日 - _
                        w_qk_加算_実績_健診_3HE558日 - w_qk_小計1_実績_健診_3HT558H - _
                        w_qk_加算_実績_健診_3HT558H)
                    SqlStr &= ",H0147 = " & " " & w_件数_実績_支援_3HE558日
                    SqlStr &= ",H0148 = " & " " & w_件数_実績_支援_3HT558H
                    SqlStr &= ",H0151 = " & " " & w_計_3HE558日
                    SqlStr &= ",H0152 = " & " " & w_計_3HT558H
                    SqlStr &= ",H0163 = " & " " & (w_qk_基本_実績_支援_3HE558日 - _
                        w_qk_加算_実績_支援_3HE558日 - w_qk_小計1_実績_支援_3HT558H - _
                        w_qk_加算_実績_支援_3HT558H)
                    SqlStr &= ",H0167 = " & " " & w_件数_積極的支援H22_H28_3HE1058日
                    ' H0168 is rounded down again when written. A stored H0168 kept because
                    ' 入力フラグ09 is nonzero therefore also passes through Round. H0182 above was
                    ' summed before this rounding.
                    SqlStr &= ",H0168 = " & " " & _commonHelper.Round(w_件数_積極的支援H22_H28_3HE2058日, 0, enmRoundType.ROUND_DOWN)
                    SqlStr &= ",H0173 = " & " " & (w_qk_積極的支援H22_H28_3HE1058日 - _
                        w_qk_積極的支援H22_H28_3HE2058日 - w_qk_小計1_積極的支援H22_H28_3HT558H - _
                        w_qk_積極的支援H22_H28_3HE1058H)
                    SqlStr &= ",H0177 = " & " " & w_件数_積極的支援H22_H28_3HE3058日
                    SqlStr &= ",H0178 = " & " " & w_件数_積極的支援H22_H28_3HE4058日
                    SqlStr &= ",H0181 = " & " " & w_計_積極的支援H22_H28_3HE5058日
                    SqlStr &= ",H0182 = " & " " & w_計_積極的支援H22_H28_3HE6058H
                    ' H0191 and H0192 are written from the grand totals, and H0193 below is their
                    ' ratio.
                    SqlStr &= ",H0191 = " & " " & w_計__3HE6058日
                    SqlStr &= ",H0192 = " & " " & w_計__3HE6058H
                    ' H0193 = H0192 / H0191, rounded down to 4 places; for example, 150 / 200
                    ' gives 0.75. When H0191 is 0, the division is skipped and 0 is written.
                    SqlStr &= ",H0193 = " & " " & _commonHelper.Round(If(w_計__3HE6058日 <> 0, _
                        (w_計__3HE6058H / w_計__3HE6058日), 0), 4, enmRoundType.ROUND_DOWN)
                    ' PKSEQ, from the same reader row, limits the UPDATE to the row whose values
                    ' were just computed.
                    SqlStr += " where " & "PKSEQ = " & myReader("tb1_PKSEQ") & ";"
                    ' Each row's UPDATE runs on its own, immediately. Updates already issued for
                    ' earlier rows are not rolled back by anything shown here if a later row
                    ' fails.
                    _database.ExecuteSql(SqlStr)
                End While
            End If
            ' This is reached only after every selected row has been updated, or when no row was
            ' selected.
            H0803更 = True
        Catch ex As Exception
            ' The wrapper prefixes the method name to the message and keeps the original exception
            ' as InnerException, so callers can still reach the ODBC or conversion error.
            Throw New Exception("H0803更 " & ex.Message, ex)
        Finally
            ' The reader may still be Nothing if ExecuteSql2 threw, so it is checked before
            ' Dispose.
            If myReader IsNot Nothing Then
                myReader.Dispose()
            End If
        End Try
    End Function

#End Region
End Class
