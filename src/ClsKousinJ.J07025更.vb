' Recalculates derived amount columns of JISY0822 for the current fiscal year and prefecture, one
' row at a time. A SELECT picks either the single insurer in InsurerNumber or every insurer
' flagged in 保険者マスタ, depending on gikbn1. For each row the input columns are read, more inputs are
' fetched through Refer2 from JISY08F22A and 基礎率, intermediate sums and rounded shares are
' derived, and one UPDATE keyed on PKSEQ writes them back. FiscalYear, PrefectureNumber,
' InsurerNumber, _database and _common are class members this method reads, so they must be set
' before the call. Option Strict Off is what lets reader values and formatted strings be assigned
' straight to Decimal variables.
Option Strict Off
Option Explicit On

Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Data.Odbc
Imports System.Web.UI

Partial Public Class ClsKousinJ
    ''' <summary>
    ''' Returns True once every selected row has been updated, and never returns False, because the
    ''' only path that skips setting blnRet rethrows. gikbn1 = 0 limits the run to InsurerNumber,
    ''' and gikbn1 = 1 limits it to insurers whose SEL is 1. Any other value makes both OR branches
    ''' false, so no row matches, nothing is updated and True is still returned.
    ''' </summary>
    Function J07025更(ByVal gikbn1 As Integer) As Boolean

        ' Declared outside the Try and started as Nothing so the Finally block can test it even
        ' when ExecuteSql2 throws before assigning it.
        Dim dbReader As OdbcDataReader = Nothing
        Dim strSQL As String
        ' Stays False until the whole loop has finished.
        Dim blnRet As Boolean = False

        ' Every column gets a tb1_ alias, and the loop reads values only through those aliases, so
        ' renaming an alias here means renaming the matching dbReader lookup as well.
        strSQL = "select "
        strSQL = strSQL & " tb1.PKSEQ as tb1_PKSEQ"              'PKSEQ
        strSQL = strSQL & ",tb1.NENDO as tb1_NENDO"              '年度
        strSQL = strSQL & ",tb1.TUKI as tb1_TUKI"              '処理月
        strSQL = strSQL & ",tb1.TCD as tb1_TCD"              '県コード
        strSQL = strSQL & ",tb1.HCD as tb1_HCD"              '保険者コード
        strSQL = strSQL & ",tb1.DIV as tb1_DIV"              '処理区分
        strSQL = strSQL & ",tb1.CHKKEY as tb1_CHKKEY"              'C H K 項目
        strSQL = strSQL & ",tb1.J0001 as tb1_J0001"
        strSQL = strSQL & ",tb1.J0011 as tb1_J0011"
        strSQL = strSQL & ",tb1.J0012 as tb1_J0012"
        strSQL = strSQL & ",tb1.J0013 as tb1_J0013"
        strSQL = strSQL & ",tb1.J0015 as tb1_J0015"
        strSQL = strSQL & ",tb1.J0016 as tb1_J0016"
        strSQL = strSQL & ",tb1.J0017 as tb1_J0017"
        strSQL = strSQL & ",tb1.J0018 as tb1_J0018"
        strSQL = strSQL & ",tb1.J0019 as tb1_J0019"
        strSQL = strSQL & ",tb1.J0021 as tb1_J0021"
        strSQL = strSQL & ",tb1.J0022 as tb1_J0022"
        strSQL = strSQL & ",tb1.J0023 as tb1_J0023"
        strSQL = strSQL & ",tb1.J0025 as tb1_J0025"
        strSQL = strSQL & ",tb1.J0026 as tb1_J0026"
        strSQL = strSQL & ",tb1.J0027 as tb1_J0027"
        strSQL = strSQL & ",tb1.J0028 as tb1_J0028"
        strSQL = strSQL & ",tb1.J0029 as tb1_J0029"
        strSQL = strSQL & ",tb1.J0031 as tb1_J0031"
        strSQL = strSQL & ",tb1.J0032 as tb1_J0032"
        strSQL = strSQL & ",tb1.J0033 as tb1_J0033"
        strSQL = strSQL & ",tb1.J0035 as tb1_J0035"
        strSQL = strSQL & ",tb1.J0036 as tb1_J0036"
        strSQL = strSQL & ",tb1.J0037 as tb1_J0037"
        strSQL = strSQL & ",tb1.J0038 as tb1_J0038"
        strSQL = strSQL & ",tb1.J0039 as tb1_J0039"
        strSQL = strSQL & ",tb1.J0041 as tb1_J0041"
        strSQL = strSQL & ",tb1.J0042 as tb1_J0042"
        strSQL = strSQL & ",tb1.J0043 as tb1_J0043"
        strSQL = strSQL & ",tb1.J0045 as tb1_J0045"
        strSQL = strSQL & ",tb1.J0046 as tb1_J0046"
        strSQL = strSQL & ",tb1.J0047 as tb1_J0047"
        strSQL = strSQL & ",tb1.J0048 as tb1_J0048"
        strSQL = strSQL & ",tb1.J0049 as tb1_J0049"
        strSQL = strSQL & ",tb1.J0051 as tb1_J0051"
        strSQL = strSQL & ",tb1.J0052 as tb1_J0052"
        strSQL = strSQL & ",tb1.J0053 as tb1_J0053"
        strSQL = strSQL & ",tb1.J0055 as tb1_J0055"
        strSQL = strSQL & ",tb1.J0056 as tb1_J0056"
        strSQL = strSQL & ",tb1.J0057 as tb1_J0057"
        strSQL = strSQL & ",tb1.J0058 as tb1_J0058"
        strSQL = strSQL & ",tb1.J0059 as tb1_J0059"
        strSQL = strSQL & ",tb1.J0061 as tb1_J0061"
        strSQL = strSQL & ",tb1.J0062 as tb1_J0062"
        strSQL = strSQL & ",tb1.J0071 as tb1_J0071"
        strSQL = strSQL & ",tb1.J0072 as tb1_J0072"
        strSQL = strSQL & ",tb1.J0073 as tb1_J0073"
        strSQL = strSQL & ",tb1.J0075 as tb1_J0075"
        strSQL = strSQL & ",tb1.J0076 as tb1_J0076"
        strSQL = strSQL & ",tb1.J0078 as tb1_J0078"
        strSQL = strSQL & ",tb1.J0079 as tb1_J0079"
        strSQL = strSQL & ",tb1.J0081 as tb1_J0081"
        strSQL = strSQL & ",tb1.J0082 as tb1_J0082"
        strSQL = strSQL & ",tb1.J0083 as tb1_J0083"
        strSQL = strSQL & ",tb1.J0085 as tb1_J0085"
        strSQL = strSQL & ",tb1.J0086 as tb1_J0086"
        strSQL = strSQL & ",tb1.J0088 as tb1_J0088"
        strSQL = strSQL & ",tb1.J0089 as tb1_J0089"
        strSQL = strSQL & ",tb1.J0091 as tb1_J0091"
        strSQL = strSQL & ",tb1.J0092 as tb1_J0092"
        strSQL = strSQL & ",tb1.J0093 as tb1_J0093"
        strSQL = strSQL & ",tb1.J0095 as tb1_J0095"
        strSQL = strSQL & ",tb1.J0096 as tb1_J0096"
        strSQL = strSQL & ",tb1.J0098 as tb1_J0098"
        strSQL = strSQL & ",tb1.J0099 as tb1_J0099"
        strSQL = strSQL & ",tb1.J0101 as tb1_J0101"
        strSQL = strSQL & ",tb1.J0102 as tb1_J0102"
        strSQL = strSQL & ",tb1.J0103 as tb1_J0103"
        strSQL = strSQL & ",tb1.J0105 as tb1_J0105"
        strSQL = strSQL & ",tb1.J0106 as tb1_J0106"
        strSQL = strSQL & ",tb1.J0108 as tb1_J0108"
        strSQL = strSQL & ",tb1.J0109 as tb1_J0109"
        strSQL = strSQL & ",tb1.J0111 as tb1_J0111"
        strSQL = strSQL & ",tb1.J0112 as tb1_J0112"
        strSQL = strSQL & ",tb1.J0113 as tb1_J0113"
        strSQL = strSQL & ",tb1.J0115 as tb1_J0115"
        strSQL = strSQL & ",tb1.J0116 as tb1_J0116"
        strSQL = strSQL & ",tb1.J0118 as tb1_J0118"
        strSQL = strSQL & ",tb1.J0119 as tb1_J0119"
        strSQL = strSQL & ",tb1.J0121 as tb1_J0121"
        strSQL = strSQL & ",tb1.J0122 as tb1_J0122"
        strSQL = strSQL & ",tb1.J0131 as tb1_J0131"
        strSQL = strSQL & ",tb1.J0132 as tb1_J0132"
        strSQL = strSQL & ",tb1.J0133 as tb1_J0133"
        strSQL = strSQL & ",tb1.J0135 as tb1_J0135"
        strSQL = strSQL & ",tb1.J0136 as tb1_J0136"
        strSQL = strSQL & ",tb1.J0137 as tb1_J0137"
        strSQL = strSQL & ",tb1.J0138 as tb1_J0138"
        strSQL = strSQL & ",tb1.J0139 as tb1_J0139"
        strSQL = strSQL & ",tb1.J0141 as tb1_J0141"
        strSQL = strSQL & ",tb1.J0142 as tb1_J0142"
        strSQL = strSQL & ",tb1.J0143 as tb1_J0143"
        strSQL = strSQL & ",tb1.J0145 as tb1_J0145"
        strSQL = strSQL & ",tb1.J0146 as tb1_J0146"
        strSQL = strSQL & ",tb1.J0147 as tb1_J0147"
        strSQL = strSQL & ",tb1.J0148 as tb1_J0148"
        strSQL = strSQL & ",tb1.J0149 as tb1_J0149"
        strSQL = strSQL & ",tb1.J0151 as tb1_J0151"
        strSQL = strSQL & ",tb1.J0152 as tb1_J0152"
        strSQL = strSQL & ",tb1.J0161 as tb1_J0161"
        strSQL = strSQL & ",tb1.J0162 as tb1_J0162"
        strSQL = strSQL & ",tb1.J0163 as tb1_J0163"
        strSQL = strSQL & ",tb1.J0165 as tb1_J0165"
        strSQL = strSQL & ",tb1.J0166 as tb1_J0166"
        strSQL = strSQL & ",tb1.J0167 as tb1_J0167"
        strSQL = strSQL & ",tb1.J0168 as tb1_J0168"
        strSQL = strSQL & ",tb1.J0169 as tb1_J0169"
        strSQL = strSQL & ",tb1.J0171 as tb1_J0171"
        strSQL = strSQL & ",tb1.J0172 as tb1_J0172"
        strSQL = strSQL & ",tb1.J0173 as tb1_J0173"
        strSQL = strSQL & ",tb1.J0175 as tb1_J0175"
        strSQL = strSQL & ",tb1.J0176 as tb1_J0176"
        strSQL = strSQL & ",tb1.J0177 as tb1_J0177"
        strSQL = strSQL & ",tb1.J0178 as tb1_J0178"
        strSQL = strSQL & ",tb1.J0179 as tb1_J0179"
        strSQL = strSQL & ",tb1.J0181 as tb1_J0181"
        strSQL = strSQL & ",tb1.J0182 as tb1_J0182"
        strSQL = strSQL & ",tb1.J0191 as tb1_J0191"
        strSQL = strSQL & ",tb1.J0192 as tb1_J0192"
        strSQL = strSQL & ",tb1.J0193 as tb1_J0193"
        ' JISY0822 is both the source of this SELECT and the target of the per-row UPDATE built
        ' inside the loop.
        strSQL = strSQL & " from JISY0822 as tb1"
        ' FiscalYear is quoted as text, while PrefectureNumber, InsurerNumber and gikbn1 are
        ' pasted in as bare numbers. Because gikbn1 is a literal, each OR branch reduces to a
        ' constant test on the database side, such as 0 = 0 with the insurer match or 1 = 1 with
        ' the SEL subquery. The literal 001 compares as the number 1, so HCD must lie in 1 to 299
        ' in either case.
        strSQL = strSQL & "  where tb1.NENDO =  '" & FiscalYear & "' " _
                        & " and  tb1.TCD =  " & PrefectureNumber.ToString & " " _
                        & " and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0) or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1)) " _
                        & " and  tb1.HCD between 001 and 299 "


        Try
            ' ExecuteSql2 returns an open reader that is disposed only in Finally, so it stays
            ' open for the whole loop, including while each UPDATE runs.
            dbReader = _database.ExecuteSql2(strSQL)
            ' With no matching rows the loop is skipped and the method still reports success.
            If dbReader.HasRows Then
                ' Read returns False after the last row, which ends the loop.
                Do Until dbReader.Read = False
                    ' NENDO becomes a Date here only to build the 基礎率 lookup below. Under Option
                    ' Strict Off the conversion happens at run time and throws if the value is not
                    ' a date.
                    Dim startday As Date = dbReader("tb1_NENDO")
                    ' Each reader value is converted to Decimal at run time. A NULL column cannot
                    ' convert, so the exception goes to the Catch below, and this row and all
                    ' later rows stay unchanged.
                    Dim r10 As Decimal = dbReader("tb1_J0011")          'R_222財政20再掲
                    Dim r11 As Decimal = dbReader("tb1_J0012")          'R_222財政21再掲
                    Dim r12 As Decimal = dbReader("tb1_J0015")          'R_222財政30再掲
                    Dim r13 As Decimal = dbReader("tb1_J0016")          'R_222財政31再掲
                    Dim r14 As Decimal = dbReader("tb1_J0017")          'R_222財政40再掲
                    ' The values marked 財政50 and 財政51 for 222, 223, 228 and 229 come from
                    ' JISY08F22A rather than JISY0822. They are matched on the current row's NENDO
                    ' (quoted), TCD and HCD, with one Refer2 call per value per row.
                    Dim r15 As Decimal = Refer2("JISY08F22A", "J1508", "NENDO = '" & dbReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dbReader("tb1_TCD") & " And " & "HCD" & " = " & dbReader("tb1_HCD") & "", "")          'R_222財政50再掲
                    Dim r16 As Decimal = Refer2("JISY08F22A", "J1509", "NENDO = '" & dbReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dbReader("tb1_TCD") & " And " & "HCD" & " = " & dbReader("tb1_HCD") & "", "")          'R_222財政51再掲
                    Dim r17 As Decimal = dbReader("tb1_J0031")          'R_223財政20再掲
                    Dim r18 As Decimal = dbReader("tb1_J0032")          'R_223財政21再掲
                    Dim r19 As Decimal = dbReader("tb1_J0035")          'R_223財政30再掲
                    Dim r1A As Decimal = dbReader("tb1_J0036")          'R_223財政31再掲
                    Dim r1B As Decimal = dbReader("tb1_J0037")          'R_223財政40再掲
                    Dim r1C As Decimal = Refer2("JISY08F22A", "J2508", "NENDO = '" & dbReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dbReader("tb1_TCD") & " And " & "HCD" & " = " & dbReader("tb1_HCD") & "", "")          'R_223財政50再掲
                    Dim r1D As Decimal = Refer2("JISY08F22A", "J2509", "NENDO = '" & dbReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dbReader("tb1_TCD") & " And " & "HCD" & " = " & dbReader("tb1_HCD") & "", "")          'R_223財政51再掲
                    Dim r1E As Decimal = dbReader("tb1_J0051")          'R_224財政20再掲
                    Dim r1F As Decimal = dbReader("tb1_J0052")          'R_224財政21再掲
                    Dim r2A As Decimal = dbReader("tb1_J0055")          'R_224財政30再掲
                    Dim r2B As Decimal = dbReader("tb1_J0056")          'R_224財政31再掲
                    Dim r2C As Decimal = dbReader("tb1_J0057")          'R_224財政40再掲
                    ' The 228, 229, 22Aa10 and 2211 groups read no 財政40 value, so their 21 figures
                    ' below are either taken as read or derived from the 20 figure, never the 21
                    ' input plus a 40 amount.
                    Dim r35 As Decimal = dbReader("tb1_J0071")          'R_228財政20再掲
                    Dim r36 As Decimal = dbReader("tb1_J0072")          'R_228財政21再掲
                    Dim r37 As Decimal = dbReader("tb1_J0075")          'R_228財政30再掲
                    Dim r38 As Decimal = dbReader("tb1_J0076")          'R_228財政31再掲
                    Dim r39 As Decimal = Refer2("JISY08F22A", "J3508", "NENDO = '" & dbReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dbReader("tb1_TCD") & " And " & "HCD" & " = " & dbReader("tb1_HCD") & "", "")          'R_228財政50再掲
                    Dim r3A As Decimal = Refer2("JISY08F22A", "J3509", "NENDO = '" & dbReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dbReader("tb1_TCD") & " And " & "HCD" & " = " & dbReader("tb1_HCD") & "", "")          'R_228財政51再掲
                    Dim r41 As Decimal = dbReader("tb1_J0091")          'R_229財政20再掲
                    Dim r42 As Decimal = dbReader("tb1_J0092")          'R_229財政21再掲
                    Dim r45 As Decimal = dbReader("tb1_J0095")          'R_229財政30再掲
                    Dim r46 As Decimal = dbReader("tb1_J0096")          'R_229財政31再掲
                    Dim r47 As Decimal = Refer2("JISY08F22A", "J4508", "NENDO = '" & dbReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dbReader("tb1_TCD") & " And " & "HCD" & " = " & dbReader("tb1_HCD") & "", "")          'R_229財政50再掲
                    Dim r48 As Decimal = Refer2("JISY08F22A", "J4509", "NENDO = '" & dbReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dbReader("tb1_TCD") & " And " & "HCD" & " = " & dbReader("tb1_HCD") & "", "")          'R_229財政51再掲
                    ' The 22Aa10 inputs read here feed only its own 10, 20 and 21 columns and the
                    ' rB0 and rB1 sums.
                    Dim r51 As Decimal = dbReader("tb1_J0111")          'R_22Aa10財政20再掲
                    Dim r52 As Decimal = dbReader("tb1_J0112")          'R_22Aa10財政21再掲
                    Dim r55 As Decimal = dbReader("tb1_J0115")          'R_22Aa10財政30再掲
                    Dim r56 As Decimal = dbReader("tb1_J0116")          'R_22Aa10財政31再掲
                    Dim r57 As Decimal = dbReader("tb1_J0131")          'R_22Ac10財政20再掲
                    Dim r58 As Decimal = dbReader("tb1_J0132")          'R_22Ac10財政21再掲
                    Dim r59 As Decimal = dbReader("tb1_J0135")          'R_22Ac10財政30再掲
                    Dim r5A As Decimal = dbReader("tb1_J0136")          'R_22Ac10財政31再掲
                    Dim r5B As Decimal = dbReader("tb1_J0141")          'R_22Ad10財政20再掲
                    Dim r5C As Decimal = dbReader("tb1_J0142")          'R_22Ad10財政21再掲
                    Dim r5D As Decimal = dbReader("tb1_J0145")          'R_22Ad10財政30再掲
                    Dim r5E As Decimal = dbReader("tb1_J0146")          'R_22Ad10財政31再掲
                    Dim r5F As Decimal = dbReader("tb1_J0147")          'R_22Ad10財政40再掲
                    ' The 2211 and 2212 inputs follow the same layout, with 2212 being the only
                    ' one of the two that reads a 40 value.
                    Dim r61 As Decimal = dbReader("tb1_J0161")          'R_2211財政20再掲
                    Dim r62 As Decimal = dbReader("tb1_J0162")          'R_2211財政21再掲
                    Dim r65 As Decimal = dbReader("tb1_J0165")          'R_2211財政30再掲
                    Dim r66 As Decimal = dbReader("tb1_J0166")          'R_2211財政31再掲
                    Dim r6B As Decimal = dbReader("tb1_J0171")          'R_2212財政20再掲
                    Dim r6C As Decimal = dbReader("tb1_J0172")          'R_2212財政21再掲
                    Dim r6F As Decimal = dbReader("tb1_J0175")          'R_2212財政30再掲
                    Dim r70 As Decimal = dbReader("tb1_J0176")          'R_2212財政31再掲
                    Dim r71 As Decimal = dbReader("tb1_J0177")          'R_2212財政40再掲
                    ' r73 is looked up once per row from 基礎率 with 区分コード 09. The key is startday
                    ' concatenated in its default Date text form, so the stored 年度 values must
                    ' match that form for the lookup to succeed. r73 is written to J0001 and feeds
                    ' the 22Ac10 and 2211 calculations.
                    Dim r73 As Decimal = Refer2("基礎率", "率", "年度 = '" & startday & "' And 区分コード = 09", "")          'R_2213基財率

                    ' Most groups follow one pattern: 20 is the first input minus the 30 input,
                    ' and 21 is the second input plus the 40 input. Example for 222: r10 = 5000,
                    ' r12 = 1000, r11 = 300 and r14 = 200 give r99 = 4000 and r9A = 500.
                    Dim r99 As Decimal = r10 - r12          'R_222財政20
                    Dim r9A As Decimal = r11 + r14          'R_222財政21
                    Dim r9C As Decimal = r17 - r19          'R_223財政20
                    ' For 223 and 224 the 21 figure ignores the 21 input. It takes nine tenths of
                    ' the 20 figure, rounds it with ROUND_DOWN at 0 places, formats it as grouped
                    ' text and adds the 40 input, and Option Strict Off converts the text back to
                    ' a number for the addition. Example: r17 = 1500 and r19 = 500 give r9C =
                    ' 1000, nine tenths is 900, and r9D = 900 + r1B.
                    Dim r9D As Decimal = String.Format("{0:###,###,###,##0}", _common.Round(r9C * 9 / 10, 0, enmRoundType.ROUND_DOWN)) + r1B    'R_223財政21
                    Dim r9E As Decimal = r1E - r2A          'R_224財政20
                    Dim r9F As Decimal = String.Format("{0:###,###,###,##0}", _common.Round(r9E * 9 / 10, 0, enmRoundType.ROUND_DOWN)) + r2C    'R_224財政21
                    ' r9G and r9H combine 222, 223 and 224 with the JISY08F22A 50 and 51 values.
                    ' They are written to J0061 and J0062 and also feed the grand totals rA2 and
                    ' rA3.
                    Dim r9G As Decimal = r99 + r15 + r9C + r1C + r9E          'R_225財収応当額及び財政２０合計（再掲欄含む)
                    Dim r9H As Decimal = r9A + r16 + r9D + r1D + r9F          'R_225財収応当額及び財政２１合計（再掲欄含む）

                    ' For 228, 229 and 22Aa10, 20 is the first input minus the 30 input, and 21 is
                    ' the second input copied unchanged.
                    Dim r9I As Decimal = r35 - r37          'R_228財政20
                    Dim r9J As Decimal = r36                'R_228財政21
                    Dim r9K As Decimal = r41 - r45          'R_229財政20
                    Dim r9L As Decimal = r42                'R_229財政21
                    Dim r9M As Decimal = r51 - r55          'R_22Aa10財政20
                    Dim r9N As Decimal = r52                'R_22Aa10財政21
                    ' rB0 and rB1 total 228, 229 and 22Aa10 together with the 50 and 51 lookups.
                    ' The UPDATE recomputes the same sums inline for J0121 and J0122 instead of
                    ' using these variables, so any change to the formula has to be made in both
                    ' places.
                    Dim rB0 As Decimal = r9I + r39 + r9K + r47 + r9M          'R_22Aa10応当額(法定内繰入を除く)財政20
                    Dim rB1 As Decimal = r9J + r3A + r9L + r48 + r9N          'R_22Aa10応当額(法定内繰入を除く)財政21
                    Dim r9O As Decimal = r57 - r59          'R_22Ac10財政20
                    ' For 22Ac10, the 21 figure r9R is built from two separately rounded parts of
                    ' r9O, not from the r58 input: nine tenths of r9O, plus r9O times the rate
                    ' r73. Example: r9O = 2000 and r73 = 0.05 give r9P = 1800, r9Q = 100 and r9R =
                    ' 1900.
                    Dim r9P As Decimal = CDec(String.Format("{0:###,###,###,##0}", _common.Round(r9O * 9 / 10, 0, enmRoundType.ROUND_DOWN)))          'R_22Ac10財政21
                    Dim r9Q As Decimal = CDec(String.Format("{0:###,###,###,##0}", _common.Round(r9O * r73, 0, enmRoundType.ROUND_DOWN)))          'R_22Ac10財政21算定基礎
                    Dim r9R As Decimal = r9P + r9Q          'R_22Ac10再計
                    ' 22Ad10 follows the usual 20 and 21 pattern. r9U and r9V then add the 22Ac10
                    ' figures to it, so they are totals of both groups.
                    Dim r9S As Decimal = r5B - r5D          'R_22Ad10財政20
                    Dim r9T As Decimal = r5C + r5F          'R_22Ad10財政21
                    Dim r9U As Decimal = r9O + r9S          'R_22Ad10財政20
                    Dim r9V As Decimal = r9R + r9T          'R_22Ad10財政21
                    Dim r9W As Decimal = r61 - r65          'R_2211財政20
                    ' For 2211 the factor 0.9 + r73 is applied and rounded once, rather than as
                    ' two rounded parts as in 22Ac10, so the two styles can give different results
                    ' when the parts carry fractions. The 0.9 literal is a Double, which makes
                    ' this product a Double before it is rounded.
                    Dim r9X As Decimal = CDec(String.Format("{0:###,###,###,##0}", _common.Round(r9W * (0.9 + r73), 0, enmRoundType.ROUND_DOWN)))          'R_2211財政21
                    Dim r9Y As Decimal = r6B - r6F          'R_2212財政20
                    Dim r9Z As Decimal = r6C + r71          'R_2212財政21
                    ' rA0 and rA1 total 2211 and 2212 for the 20 and 21 figures.
                    Dim rA0 As Decimal = r9W + r9Y          'R_2212再掲20
                    Dim rA1 As Decimal = r9X + r9Z          'R_2212再掲21

                    ' rA2 and rA3 are the grand totals of every 20 figure and every 21 figure.
                    ' J0191 and J0192 recompute the same sums inline, and J0193 divides rA3 by
                    ' rA2.
                    Dim rA2 As Decimal = r9G + rB0 + r9U + rA0
                    Dim rA3 As Decimal = r9H + rB1 + r9V + rA1

                    'UPDATE
                    strSQL = "UPDATE JISY0822 SET "
                    ' strSQL is reused for the UPDATE, and every number is appended as text
                    ' through VB's default conversion. Only derived and looked-up columns are set
                    ' and none of the input columns read above, so rerunning over unchanged inputs
                    ' writes the same values.
                    strSQL = strSQL & " J0001 =  " & r73                                                                                                                'R_2213基財率
                    ' In VB, & binds more loosely than - and +, so the whole arithmetic is
                    ' evaluated first and only its result is appended. The 10 figure subtracts the
                    ' other three inputs, for example 5000 - 300 - 1000 - 100 = 3600.
                    strSQL = strSQL & ",J0013 =  " & r10 - r11 - r12 - r13                                                                                              'R_222財政10
                    strSQL = strSQL & ",J0018 =  " & r10 - r12                                                                                                          'R_222財政20
                    strSQL = strSQL & ",J0019 =  " & r11 + r14                                                                                                          'R_222財政21
                    ' The 更正 columns for 10 through 40 are copied from JISY08F22A without any
                    ' calculation, one Refer2 call each.
                    strSQL = strSQL & ",J0021 =  " & Refer2("JISY08F22A", "J1501", "NENDO = '" & dbReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dbReader("tb1_TCD") & " And " & "HCD" & " = " & dbReader("tb1_HCD") & "", "")          'R_222財政10更正
                    strSQL = strSQL & ",J0022 =  " & Refer2("JISY08F22A", "J1502", "NENDO = '" & dbReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dbReader("tb1_TCD") & " And " & "HCD" & " = " & dbReader("tb1_HCD") & "", "")          'R_222財政20更正
                    strSQL = strSQL & ",J0023 =  " & Refer2("JISY08F22A", "J1503", "NENDO = '" & dbReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dbReader("tb1_TCD") & " And " & "HCD" & " = " & dbReader("tb1_HCD") & "", "")          'R_222財政21更正
                    strSQL = strSQL & ",J0025 =  " & Refer2("JISY08F22A", "J1504", "NENDO = '" & dbReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dbReader("tb1_TCD") & " And " & "HCD" & " = " & dbReader("tb1_HCD") & "", "")          'R_222財政30更正
                    strSQL = strSQL & ",J0026 =  " & Refer2("JISY08F22A", "J1505", "NENDO = '" & dbReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dbReader("tb1_TCD") & " And " & "HCD" & " = " & dbReader("tb1_HCD") & "", "")          'R_222財政31更正
                    strSQL = strSQL & ",J0027 =  " & Refer2("JISY08F22A", "J1506", "NENDO = '" & dbReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dbReader("tb1_TCD") & " And " & "HCD" & " = " & dbReader("tb1_HCD") & "", "")          'R_222財政40更正
                    ' The 50 and 51 更正 columns reuse the values already fetched into r15 and r16
                    ' instead of looking them up again.
                    strSQL = strSQL & ",J0028 =  " & r15                                                                                                                'R_222財政50更正
                    strSQL = strSQL & ",J0029 =  " & r16                                                                                                                'R_222財政51更正
                    strSQL = strSQL & ",J0033 =  " & r17 - r18 - r19 - r1A                                                                                              'R_223財政10
                    strSQL = strSQL & ",J0038 =  " & r17 - r19                                                                                                          'R_223財政20
                    ' J0039 takes the rounded r9D rather than the raw 21 input, while J0038
                    ' recomputes the 20 figure inline.
                    strSQL = strSQL & ",J0039 =  " & r9D                                                                                                                'R_223財政21
                    strSQL = strSQL & ",J0041 =  " & Refer2("JISY08F22A", "J2501", "NENDO = '" & dbReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dbReader("tb1_TCD") & " And " & "HCD" & " = " & dbReader("tb1_HCD") & "", "")          'R_223財政10更正
                    strSQL = strSQL & ",J0042 =  " & Refer2("JISY08F22A", "J2502", "NENDO = '" & dbReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dbReader("tb1_TCD") & " And " & "HCD" & " = " & dbReader("tb1_HCD") & "", "")          'R_223財政20更正
                    strSQL = strSQL & ",J0043 =  " & Refer2("JISY08F22A", "J2503", "NENDO = '" & dbReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dbReader("tb1_TCD") & " And " & "HCD" & " = " & dbReader("tb1_HCD") & "", "")          'R_223財政21更正
                    strSQL = strSQL & ",J0045 =  " & Refer2("JISY08F22A", "J2504", "NENDO = '" & dbReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dbReader("tb1_TCD") & " And " & "HCD" & " = " & dbReader("tb1_HCD") & "", "")          'R_223財政30更正
                    strSQL = strSQL & ",J0046 =  " & Refer2("JISY08F22A", "J2505", "NENDO = '" & dbReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dbReader("tb1_TCD") & " And " & "HCD" & " = " & dbReader("tb1_HCD") & "", "")          'R_223財政31更正
                    strSQL = strSQL & ",J0047 =  " & Refer2("JISY08F22A", "J2506", "NENDO = '" & dbReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dbReader("tb1_TCD") & " And " & "HCD" & " = " & dbReader("tb1_HCD") & "", "")          'R_223財政40更正
                    strSQL = strSQL & ",J0048 =  " & r1C                                                                                                                'R_223財政50更正
                    strSQL = strSQL & ",J0049 =  " & r1D                                                                                                                'R_223財政51更正
                    ' 224 has no 更正 columns or 50 and 51 lookups in this statement, unlike 222,
                    ' 223, 228 and 229.
                    strSQL = strSQL & ",J0053 =  " & r1E - r1F - r2A - r2B                                                                                              'R_224財政10
                    strSQL = strSQL & ",J0058 =  " & r1E - r2A                                                                                                          'R_224財政20
                    strSQL = strSQL & ",J0059 =  " & r9F                                                                                                                'R_224財政21
                    strSQL = strSQL & ",J0061 =  " & r9G                                                                                                                'R_225財収応当額及び財政２０合計（再掲欄含む)
                    strSQL = strSQL & ",J0062 =  " & r9H                                                                                                                'R_225財収応当額及び財政２１合計（再掲欄含む)
                    strSQL = strSQL & ",J0073 =  " & r35 - r36 - r37 - r38                                                                                              'R_228財政10
                    strSQL = strSQL & ",J0078 =  " & r35 - r37                                                                                                          'R_228財政20
                    ' The 21 input is stored unchanged, matching r9J.
                    strSQL = strSQL & ",J0079 =  " & r36                                                                                                                'R_228財政21
                    strSQL = strSQL & ",J0081 =  " & Refer2("JISY08F22A", "J3501", "NENDO = '" & dbReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dbReader("tb1_TCD") & " And " & "HCD" & " = " & dbReader("tb1_HCD") & "", "")          'R_228財政10更正
                    strSQL = strSQL & ",J0082 =  " & Refer2("JISY08F22A", "J3502", "NENDO = '" & dbReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dbReader("tb1_TCD") & " And " & "HCD" & " = " & dbReader("tb1_HCD") & "", "")          'R_228財政20更正
                    strSQL = strSQL & ",J0083 =  " & Refer2("JISY08F22A", "J3503", "NENDO = '" & dbReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dbReader("tb1_TCD") & " And " & "HCD" & " = " & dbReader("tb1_HCD") & "", "")          'R_228財政21更正
                    strSQL = strSQL & ",J0085 =  " & Refer2("JISY08F22A", "J3504", "NENDO = '" & dbReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dbReader("tb1_TCD") & " And " & "HCD" & " = " & dbReader("tb1_HCD") & "", "")          'R_228財政30更正
                    strSQL = strSQL & ",J0086 =  " & Refer2("JISY08F22A", "J3505", "NENDO = '" & dbReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dbReader("tb1_TCD") & " And " & "HCD" & " = " & dbReader("tb1_HCD") & "", "")          'R_228財政31更正
                    strSQL = strSQL & ",J0088 =  " & r39                                                                                                                'R_228財政50更正
                    strSQL = strSQL & ",J0089 =  " & r3A                                                                                                                'R_228財政51更正
                    ' The 229 columns mirror the 228 block, using the J45xx lookups.
                    strSQL = strSQL & ",J0093 =  " & r41 - r42 - r45 - r46                                                                                              'R_229財政10
                    strSQL = strSQL & ",J0098 =  " & r41 - r45                                                                                                          'R_229財政20
                    strSQL = strSQL & ",J0099 =  " & r42                                                                                                                'R_229財政21
                    strSQL = strSQL & ",J0101 =  " & Refer2("JISY08F22A", "J4501", "NENDO = '" & dbReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dbReader("tb1_TCD") & " And " & "HCD" & " = " & dbReader("tb1_HCD") & "", "")          'R_229財政10更正
                    strSQL = strSQL & ",J0102 =  " & Refer2("JISY08F22A", "J4502", "NENDO = '" & dbReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dbReader("tb1_TCD") & " And " & "HCD" & " = " & dbReader("tb1_HCD") & "", "")          'R_229財政20更正
                    strSQL = strSQL & ",J0103 =  " & Refer2("JISY08F22A", "J4503", "NENDO = '" & dbReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dbReader("tb1_TCD") & " And " & "HCD" & " = " & dbReader("tb1_HCD") & "", "")          'R_229財政21更正
                    strSQL = strSQL & ",J0105 =  " & Refer2("JISY08F22A", "J4504", "NENDO = '" & dbReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dbReader("tb1_TCD") & " And " & "HCD" & " = " & dbReader("tb1_HCD") & "", "")          'R_229財政30更正
                    strSQL = strSQL & ",J0106 =  " & Refer2("JISY08F22A", "J4505", "NENDO = '" & dbReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dbReader("tb1_TCD") & " And " & "HCD" & " = " & dbReader("tb1_HCD") & "", "")          'R_229財政31更正
                    strSQL = strSQL & ",J0108 =  " & r47                                                                                                                'R_229財政50更正
                    strSQL = strSQL & ",J0109 =  " & r48                                                                                                                'R_229財政51更正
                    ' 22Aa10 gets its 10, 20 and 21 columns here; its combined total with 228 and
                    ' 229 follows.
                    strSQL = strSQL & ",J0113 =  " & r51 - r52 - r55 - r56                                                                                              'R22Aa10財政10
                    strSQL = strSQL & ",J0118 =  " & r51 - r55                                                                                                          'R22Aa10財政20
                    strSQL = strSQL & ",J0119 =  " & r52                                                                                                                'R22Aa10財政21
                    strSQL = strSQL & ",J0121 =  " & r9I + r39 + r9K + r47 + r9M                                                                                        'R22Aa10応当額(法定内繰入を除く)財政20
                    strSQL = strSQL & ",J0122 =  " & r9J + r3A + r9L + r48 + r9N                                                                                        'R22Aa10応当額(法定内繰入を除く)財政21
                    strSQL = strSQL & ",J0133 =  " & r57 - r58 - r59 - r5A                                                                                              'R22Ac10財政10
                    strSQL = strSQL & ",J0138 =  " & r57 - r59                                                                                                          'R22Ac10財政20
                    ' J0139 stores the two-part 22Ac10 total r9R; neither r9P nor r9Q is written
                    ' on its own.
                    strSQL = strSQL & ",J0139 =  " & r9R                                                                                                                'R22Ac10財政21
                    strSQL = strSQL & ",J0143 =  " & r5B - r5C - r5D - r5E                                                                                              'R22Ad10財政10
                    strSQL = strSQL & ",J0148 =  " & r5B - r5D                                                                                                          'R22Ad10財政20
                    strSQL = strSQL & ",J0149 =  " & r5C + r5F                                                                                                          'R22Ad10財政21
                    ' J0151 and J0152 hold the combined 22Ac10 plus 22Ad10 figures, the same
                    ' values as r9U and r9V.
                    strSQL = strSQL & ",J0151 =  " & r9O + r9S                                                                                                          'R22Ad10応当額(法定内繰入を除く)財政20
                    strSQL = strSQL & ",J0152 =  " & r9R + r9T                                                                                                          'R22Ad10応当額(法定内繰入を除く)財政21
                    ' The 2211 10 and 20 columns use the plain pattern, and only its 21 column
                    ' uses the rate.
                    strSQL = strSQL & ",J0163 =  " & r61 - r62 - r65 - r66                                                                                              'R2211財政10
                    strSQL = strSQL & ",J0168 =  " & r61 - r65                                                                                                          'R2211財政20
                    ' J0169 gets the single-rounding 2211 result r9X.
                    strSQL = strSQL & ",J0169 =  " & r9X                                                                                                                'R2211財政21
                    ' The 2212 columns follow the usual pattern, with the 40 input r71 added to
                    ' 21.
                    strSQL = strSQL & ",J0173 =  " & r6B - r6C - r6F - r70                                                                                              'R2212財政10
                    strSQL = strSQL & ",J0178 =  " & r6B - r6F                                                                                                          'R2212財政20
                    strSQL = strSQL & ",J0179 =  " & r6C + r71                                                                                                          'R2212財政21
                    strSQL = strSQL & ",J0181 =  " & r9W + r9Y                                                                                                          'R2212応当額(法定内繰入を除く)財政20
                    strSQL = strSQL & ",J0182 =  " & r9X + r9Z                                                                                                          'R2212応当額(法定内繰入を除く)財政21
                    ' These equal rA2 and rA3, so the ratio written to J0193 agrees with the
                    ' stored totals.
                    strSQL = strSQL & ",J0191 =  " & r9G + rB0 + r9U + rA0                                                                                              '決算の財収応当額の計（新）＝20合計
                    strSQL = strSQL & ",J0192 =  " & r9H + rB1 + r9V + rA1                                                                                              '決算の財収応当額の計（新）＝21合計
                    ' Testing rA2 for zero avoids a Decimal division by zero and stores 0 instead.
                    ' Otherwise the ratio is rounded with ROUND_OFF to 8 places and formatted with
                    ' at least one integer digit and exactly 8 decimals; for example, rA3 = 900
                    ' and rA2 = 1000 give 0.90000000.
                    strSQL += ",J0193 =  " & If(rA2 = 0, 0, String.Format("{0:###########0.00000000}", _common.Round(rA3 / rA2, 8, enmRoundType.ROUND_OFF)))                                 '単価（加入者１人当たり）
                    ' PKSEQ comes from the row just read, so each UPDATE touches only that row.
                    strSQL += " where PKSEQ = " & dbReader("tb1_PKSEQ") & ";"


                    ' The UPDATE runs before the next Read, one statement per row. This method
                    ' opens no transaction itself, so rows updated before a later failure keep
                    ' their new values.
                    _database.ExecuteSql(strSQL)
                Loop
            End If
            ' Reached only when the query and every UPDATE completed without an exception,
            ' including the case of no matching rows.
            blnRet = True

        Catch ex As Exception
            ' The rethrown exception prefixes the method name to the message and keeps the
            ' original as InnerException, so the caller can tell which update routine failed.
            Throw New Exception("J07025更 " & ex.Message, ex)
        Finally
            ' dbReader is still Nothing if ExecuteSql2 failed, which is why it is checked before
            ' Dispose.
            If dbReader IsNot Nothing Then
                dbReader.Dispose()
            End If

        End Try

        ' Always True at this point, since any failure leaves through the Throw in the Catch
        ' block.
        Return blnRet

    End Function

End Class
