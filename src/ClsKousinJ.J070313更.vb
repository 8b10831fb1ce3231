Imports System.Data.Odbc

Partial Public Class ClsKousinJ
    ''' <summary>
    ''' Recalculates every JISY08K7 row of kind 7313 for FiscalYear and PrefectureNumber, limited to
    ''' insurer codes 300 to 887, and rewrites each row with its own UPDATE keyed on PKSEQ. With
    ''' gikbn1 = 0 only the row of InsurerNumber is taken. With gikbn1 = 1 the run takes every
    ''' insurer whose 保険者マスタ row has SEL = 1. Any other gikbn1 value matches no rows.
    ''' </summary>
    Function J070313更(ByVal gikbn1 As Integer) As Boolean
        ' Declared before the Try and set to Nothing so the Finally block can tell whether
        ' ExecuteSql2 ever returned a reader. If the query itself fails, dr1 stays Nothing and
        ' nothing is disposed.
        Dim dr1 As OdbcDataReader = Nothing
        ' The statement is built by concatenation with values inlined. FiscalYear goes in as
        ' quoted text, while PrefectureNumber, InsurerNumber and gikbn1 go in as bare numbers.
        Dim sSql As String
        ' Stays False until the loop has finished. It is set to True only after the last matched
        ' row has been updated.
        Dim wBool As Boolean = False
        '
        sSql = "select "
        ' Every column gets a tb1_ alias, and the loop reads values back through those aliases. A
        ' renamed alias must also be renamed in the matching dr1 lookup, or the read throws and
        ' ends in the Catch.
        sSql &= " tb1.PKSEQ as tb1_PKSEQ"
        sSql &= ",tb1.NENDO as tb1_NENDO"
        sSql &= ",tb1.TUKI as tb1_TUKI"
        sSql &= ",tb1.TCD as tb1_TCD"
        sSql &= ",tb1.HCD as tb1_HCD"
        sSql &= ",tb1.DIV as tb1_DIV"
        sSql &= ",tb1.KBN as tb1_KBN"
        sSql &= ",tb1.CHKKEY as tb1_CHKKEY"

        sSql &= ",tb1.J0001 as tb1_J0001"
        sSql &= ",tb1.J0011 as tb1_J0011"
        sSql &= ",tb1.J0012 as tb1_J0012"
        sSql &= ",tb1.J0013 as tb1_J0013"
        sSql &= ",tb1.J0015 as tb1_J0015"
        sSql &= ",tb1.J0016 as tb1_J0016"
        sSql &= ",tb1.J0017 as tb1_J0017"
        sSql &= ",tb1.J0018 as tb1_J0018"
        sSql &= ",tb1.J0019 as tb1_J0019"
        sSql &= ",tb1.J0021 as tb1_J0021"
        sSql &= ",tb1.J0022 as tb1_J0022"
        sSql &= ",tb1.J0023 as tb1_J0023"
        sSql &= ",tb1.J0025 as tb1_J0025"
        sSql &= ",tb1.J0026 as tb1_J0026"
        sSql &= ",tb1.J0027 as tb1_J0027"
        sSql &= ",tb1.J0028 as tb1_J0028"
        sSql &= ",tb1.J0029 as tb1_J0029"
        sSql &= ",tb1.J0031 as tb1_J0031"
        sSql &= ",tb1.J0032 as tb1_J0032"
        sSql &= ",tb1.J0033 as tb1_J0033"
        sSql &= ",tb1.J0035 as tb1_J0035"
        sSql &= ",tb1.J0036 as tb1_J0036"
        sSql &= ",tb1.J0037 as tb1_J0037"
        sSql &= ",tb1.J0038 as tb1_J0038"
        sSql &= ",tb1.J0039 as tb1_J0039"
        sSql &= ",tb1.J0041 as tb1_J0041"
        sSql &= ",tb1.J0042 as tb1_J0042"
        sSql &= ",tb1.J0043 as tb1_J0043"
        sSql &= ",tb1.J0045 as tb1_J0045"
        sSql &= ",tb1.J0046 as tb1_J0046"
        sSql &= ",tb1.J0047 as tb1_J0047"
        sSql &= ",tb1.J0048 as tb1_J0048"
        sSql &= ",tb1.J0049 as tb1_J0049"
        sSql &= ",tb1.J0051 as tb1_J0051"
        sSql &= ",tb1.J0052 as tb1_J0052"
        sSql &= ",tb1.J0053 as tb1_J0053"
        sSql &= ",tb1.J0055 as tb1_J0055"
        sSql &= ",tb1.J0056 as tb1_J0056"
        sSql &= ",tb1.J0057 as tb1_J0057"
        sSql &= ",tb1.J0058 as tb1_J0058"
        sSql &= ",tb1.J0059 as tb1_J0059"
        sSql &= ",tb1.J0061 as tb1_J0061"
        sSql &= ",tb1.J0062 as tb1_J0062"
        sSql &= ",tb1.J0063 as tb1_J0063"
        sSql &= ",tb1.J0071 as tb1_J0071"
        sSql &= ",tb1.J0072 as tb1_J0072"
        sSql &= ",tb1.J0073 as tb1_J0073"
        sSql &= ",tb1.J0075 as tb1_J0075"
        sSql &= ",tb1.J0076 as tb1_J0076"
        sSql &= ",tb1.J0078 as tb1_J0078"
        sSql &= ",tb1.J0079 as tb1_J0079"
        sSql &= ",tb1.J0081 as tb1_J0081"
        sSql &= ",tb1.J0082 as tb1_J0082"
        sSql &= ",tb1.J0083 as tb1_J0083"
        sSql &= ",tb1.J0085 as tb1_J0085"
        sSql &= ",tb1.J0086 as tb1_J0086"
        sSql &= ",tb1.J0088 as tb1_J0088"
        sSql &= ",tb1.J0089 as tb1_J0089"
        sSql &= ",tb1.J0091 as tb1_J0091"
        sSql &= ",tb1.J0092 as tb1_J0092"
        sSql &= ",tb1.J0093 as tb1_J0093"
        sSql &= ",tb1.J0095 as tb1_J0095"
        sSql &= ",tb1.J0096 as tb1_J0096"
        sSql &= ",tb1.J0098 as tb1_J0098"
        sSql &= ",tb1.J0099 as tb1_J0099"
        sSql &= ",tb1.J0101 as tb1_J0101"
        sSql &= ",tb1.J0102 as tb1_J0102"
        sSql &= ",tb1.J0103 as tb1_J0103"
        sSql &= ",tb1.J0105 as tb1_J0105"
        sSql &= ",tb1.J0106 as tb1_J0106"
        sSql &= ",tb1.J0108 as tb1_J0108"
        sSql &= ",tb1.J0109 as tb1_J0109"
        sSql &= ",tb1.J0111 as tb1_J0111"
        sSql &= ",tb1.J0112 as tb1_J0112"
        sSql &= ",tb1.J0113 as tb1_J0113"
        sSql &= ",tb1.J0115 as tb1_J0115"
        sSql &= ",tb1.J0116 as tb1_J0116"
        sSql &= ",tb1.J0118 as tb1_J0118"
        sSql &= ",tb1.J0119 as tb1_J0119"
        sSql &= ",tb1.J0121 as tb1_J0121"
        sSql &= ",tb1.J0122 as tb1_J0122"
        sSql &= ",tb1.J0123 as tb1_J0123"
        sSql &= ",tb1.J0131 as tb1_J0131"
        sSql &= ",tb1.J0132 as tb1_J0132"
        sSql &= ",tb1.J0133 as tb1_J0133"
        sSql &= ",tb1.J0135 as tb1_J0135"
        sSql &= ",tb1.J0136 as tb1_J0136"
        sSql &= ",tb1.J0137 as tb1_J0137"
        sSql &= ",tb1.J0138 as tb1_J0138"
        sSql &= ",tb1.J0139 as tb1_J0139"
        sSql &= ",tb1.J0141 as tb1_J0141"
        sSql &= ",tb1.J0142 as tb1_J0142"
        sSql &= ",tb1.J0143 as tb1_J0143"
        sSql &= ",tb1.J0145 as tb1_J0145"
        sSql &= ",tb1.J0146 as tb1_J0146"
        sSql &= ",tb1.J0147 as tb1_J0147"
        sSql &= ",tb1.J0148 as tb1_J0148"
        sSql &= ",tb1.J0149 as tb1_J0149"
        sSql &= ",tb1.J0151 as tb1_J0151"
        sSql &= ",tb1.J0152 as tb1_J0152"
        sSql &= ",tb1.J0161 as tb1_J0161"
        sSql &= ",tb1.J0162 as tb1_J0162"
        sSql &= ",tb1.J0163 as tb1_J0163"
        sSql &= ",tb1.J0165 as tb1_J0165"
        sSql &= ",tb1.J0166 as tb1_J0166"
        sSql &= ",tb1.J0167 as tb1_J0167"
        sSql &= ",tb1.J0168 as tb1_J0168"
        sSql &= ",tb1.J0169 as tb1_J0169"
        sSql &= ",tb1.J0171 as tb1_J0171"
        sSql &= ",tb1.J0172 as tb1_J0172"
        sSql &= ",tb1.J0173 as tb1_J0173"
        sSql &= ",tb1.J0175 as tb1_J0175"
        sSql &= ",tb1.J0176 as tb1_J0176"
        sSql &= ",tb1.J0177 as tb1_J0177"
        sSql &= ",tb1.J0178 as tb1_J0178"
        sSql &= ",tb1.J0179 as tb1_J0179"
        sSql &= ",tb1.J0181 as tb1_J0181"
        sSql &= ",tb1.J0182 as tb1_J0182"
        sSql &= ",tb1.J0191 as tb1_J0191"
        sSql &= ",tb1.J0192 as tb1_J0192"
        sSql &= ",tb1.J0193 as tb1_J0193"

        ' The alias tb1 is also what the correlated subquery on 保険者マスタ refers to. It has to stay
        ' the same in both places.
        sSql &= " from JISY08K7 as tb1"
        ' NENDO is compared as quoted text built from FiscalYear's string form. Each lookup below
        ' takes the year from the row itself rather than from FiscalYear.
        sSql &= "  where tb1.NENDO = " & " '" & FiscalYear & "' "
        ' TCD is compared as a bare number, so PrefectureNumber must render as plain digits for
        ' the statement to parse.
        sSql &= " and " & " tb1.TCD = " & " " & PrefectureNumber.ToString & " "
        ' Opens the outer parenthesis of the insurer condition. Its first branch matches the
        ' single InsurerNumber and is closed by the next appended piece.
        sSql &= " and " & " (" & "(tb1.HCD = " & " " & InsurerNumber.ToString & " "
        ' The gikbn1 test is placed inside the SQL as a literal such as "0 = 0" or "1 = 1". That
        ' way one statement serves both modes, switching one branch of the OR on and the other
        ' off.
        sSql &= " and " & " " & gikbn1.ToString & " = 0)" & " or " & "( "
        ' A correlated subquery keyed by the outer row's TCD and HCD. If an insurer has no 保険者マスタ
        ' row, the subquery gives NULL, NULL = 1 is not true, and that insurer is left out in the
        ' gikbn1 = 1 mode.
        sSql &= "(select SEL from 保険者マスタ where " & " TCD = tb1.TCD " & " and " & " HCD = tb1.HCD) "
        ' The two closing parentheses end the second branch and the whole OR group. Because of
        ' that, the HCD range and KBN tests appended next apply to both modes.
        sSql &= "" & " = 1 " & " and " & " " & gikbn1.ToString & "= 1" & "))"

        ' An InsurerNumber outside 300 to 887 selects nothing even with gikbn1 = 0, and the run
        ' still returns True.
        sSql &= " and " & " tb1.HCD between 300 and 887"
        ' KBN is compared as the quoted text '7313'. This matches the string read back into KBN in
        ' the loop and reused in every JISY08KF732 filter.
        sSql &= " and " & " tb1.KBN = " & "'" & "7313" & "' "

        ' Only the query, the row loop and the updates sit inside the Try. Building the SELECT
        ' text happens before it.
        Try
            ' The reader stays open for the whole loop. The Refer2 lookups and the UPDATE
            ' statements run during that time, and the UPDATEs write to JISY08K7, the same table
            ' the reader was opened on.
            dr1 = _database.ExecuteSql2(sSql)
            ' With no matching rows nothing is written and the function still returns True.
            If dr1.HasRows Then
                ' Read moves to the next row and returns False after the last one, which ends the
                ' loop. Each pass computes and writes exactly one row.
                While dr1.Read()
                    '年度
                    Dim NENDO As Date
                    ' Assigned from the reader's Object value by implicit conversion, and a value
                    ' that cannot become a Date throws into the Catch. It is used only in the 基礎率
                    ' filter.
                    NENDO = dr1("tb1_NENDO")
                    'Ｋ区分
                    Dim KBN As String
                    ' The WHERE clause makes KBN always 7313. It is read back so the JISY08KF732
                    ' lookups carry this row's own key.
                    KBN = dr1("tb1_KBN")

                    ' A NULL in any of these columns cannot convert to Decimal and aborts the run
                    ' through the Catch.
                    Dim J0011_保険料算定保険者数 As Decimal = dr1("tb1_J0011")
                    ' These direct reads feed the first block. J0011 and J0015 give J0018, J0012
                    ' and J0017 give J0019, and J0011, J0012, J0015 and J0016 together give J0013.
                    Dim J0012_基金設立保険者数 As Decimal = dr1("tb1_J0012")
                    Dim J0015_再掲_普通の被保険者数 As Decimal = dr1("tb1_J0015")
                    Dim J0016_再掲_特定療養費適用の被保険者数 As Decimal = dr1("tb1_J0016")
                    Dim J0017_再掲_高額療養費適用の被保険者数 As Decimal = dr1("tb1_J0017")
                    ' The x8 and x9 figures of blocks J002x, J004x, J008x and J010x come from the
                    ' JISY08KF732 row with the same NENDO, TCD, HCD and KBN, not from this row.
                    ' They are read once here, so the value summed into J0061, J0062, J0121 and
                    ' J0122 is the same one written back.
                    Dim J0028_療養の給付等現金給付費金額_NAB率 As Decimal = Refer2("JISY08KF732", "J1508",
                                 "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "KBN" & " = '" & KBN & "'", "")
                    ' The filter quotes NENDO and KBN but leaves TCD and HCD bare, the same way
                    ' the main query compares them. J1509 becomes J0029, the x9 figure of block
                    ' J002x.
                    Dim J0029_療養の給付等現金給付費金額_NAB_NAB率 As Decimal = Refer2("JISY08KF732", "J1509",
                                 "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "KBN" & " = '" & KBN & "'", "")

                    ' J0031, J0035 and J0037 drive J0038 and J0039. J0032 and J0036 are used only
                    ' in the J0033 remainder.
                    Dim J0031_療養の給付等被保険者数_件数 As Decimal = dr1("tb1_J0031")
                    Dim J0032_療養の給付等被保険者数_金額_六月まで加算 As Decimal = dr1("tb1_J0032")
                    Dim J0035_療養の給付等受診件数 As Decimal = dr1("tb1_J0035")
                    Dim J0036_療養の給付等給付費等金額_六月まで加算_クレー As Decimal = dr1("tb1_J0036")
                    Dim J0037_療養の給付等給付費等金額_六月まで除く_クレー As Decimal = dr1("tb1_J0037")
                    ' J2508 and J2509 supply J0048 and J0049, the x8 and x9 figures of block
                    ' J004x. They enter J0061 and J0062 alongside the row's own J0018, J0038 and
                    ' J0058.
                    Dim J0048_行政経費拠出金_クレーム_定率_NAB As Decimal = Refer2("JISY08KF732", "J2508",
                                "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "KBN" & " = '" & KBN & "'", "")
                    Dim J0049_計定率_NAB As Decimal = Refer2("JISY08KF732", "J2509",
                                "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "KBN" & " = '" & KBN & "'", "")

                    ' J0052 and J0056 feed only the J0053 remainder. J0051, J0055 and J0057 also
                    ' shape J0058 and J0059.
                    Dim J0051_合計 As Decimal = dr1("tb1_J0051")
                    Dim J0052_被保険者数 As Decimal = dr1("tb1_J0052")
                    Dim J0055_入院_食事療養を除く_被保険者数_クレーム_定額_NAB As Decimal = dr1("tb1_J0055")
                    Dim J0056_入院_食事療養を除く_給付費_クレーム_定額_NAB As Decimal = dr1("tb1_J0056")
                    Dim J0057_療養費給付費_クレーム_定額_NAB As Decimal = dr1("tb1_J0057")

                    ' J0071 to J0076 serve block J007x. No rate and no 7/10 share is applied
                    ' anywhere in this block.
                    Dim J0071_療養の給付等被保険者数_件数 As Decimal = dr1("tb1_J0071")
                    Dim J0072_療養の給付等被保険者数_金額_六月まで加算 As Decimal = dr1("tb1_J0072")
                    Dim J0075_療養の給付等受診件数被保険者数_定額_退 As Decimal = dr1("tb1_J0075")
                    Dim J0076_療養の給付等受診件数 As Decimal = dr1("tb1_J0076")
                    ' J3508 and J3509 supply J0088 and J0089. Both are added into the second
                    ' subtotal pair, J0121 and J0122.
                    Dim J0088_療養の給付計_クレーム_定額_NAB As Decimal = Refer2("JISY08KF732", "J3508",
                                "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "KBN" & " = '" & KBN & "'", "")
                    Dim J0089_療養の給付計_クレーム_定額_NAB As Decimal = Refer2("JISY08KF732", "J3509",
                                "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "KBN" & " = '" & KBN & "'", "")

                    Dim J0091_入院_食事療養を除く_被保険者数_クレーム_定額_NAB As Decimal = dr1("tb1_J0091")
                    Dim J0092_入院_食事療養を除く_給付費_クレーム_定額_NAB As Decimal = dr1("tb1_J0092")
                    Dim J0095_審査支払手数料_クレーム_定額_NAB As Decimal = dr1("tb1_J0095")
                    Dim J0096_行政経費拠出金_クレーム_定額_NAB As Decimal = dr1("tb1_J0096")
                    ' J4508 and J4509 supply J0108 and J0109. They are also summed into J0121 and
                    ' J0122.
                    Dim J0108_療養費給付費_クレーム_定額_NAB As Decimal = Refer2("JISY08KF732", "J4508",
                                "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "KBN" & " = '" & KBN & "'", "")
                    Dim J0109_療養費給付費計_クレーム_定額_NAB As Decimal = Refer2("JISY08KF732", "J4509",
                                "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "KBN" & " = '" & KBN & "'", "")

                    Dim J0111_入院_食事療養を除く_被保険者数_クレーム_定額_NAB As Decimal = dr1("tb1_J0111")
                    Dim J0112_入院_食事療養を除く_給付費_クレーム_定額_NAB As Decimal = dr1("tb1_J0112")
                    Dim J0115_審査支払手数料_クレーム_定額_NAB As Decimal = dr1("tb1_J0115")
                    Dim J0116_行政経費拠出金_クレーム_定額_NAB As Decimal = dr1("tb1_J0116")

                    ' Block J013x inputs. J0131 minus J0135 gives J0138, and J0131, J0132, J0135
                    ' and J0136 together give the remainder J0133.
                    Dim J0131_療養の給付等受診件数_定額_退 As Decimal = dr1("tb1_J0131")
                    Dim J0132_療養の給付等被保険者数_件数_定額_退 As Decimal = dr1("tb1_J0132")
                    Dim J0135_療養の給付等受診件数被保険者数_定額_退 As Decimal = dr1("tb1_J0135")
                    Dim J0136_療養の給付等給付費_定額_退 As Decimal = dr1("tb1_J0136")
                    ' J0141 to J0147 serve block J014x. J0145 is subtracted both in J0143 and in
                    ' J0148.
                    Dim J0141_入院_食事療養を除く_被保険者数_定額_退 As Decimal = dr1("tb1_J0141")
                    Dim J0142_入院_食事療養を除く_給付費_定額_退 As Decimal = dr1("tb1_J0142")
                    Dim J0145_移送費支給費_定額_退 As Decimal = dr1("tb1_J0145")
                    Dim J0146_審査支払手数料_定額_退 As Decimal = dr1("tb1_J0146")
                    Dim J0147_行政経費拠出金_定額_退 As Decimal = dr1("tb1_J0147")

                    ' Block J016x inputs follow the J013x pattern. J0161 minus J0165 gives J0168,
                    ' and J0163 is the four-way remainder.
                    Dim J0161_療養の給付等受診件数被保険者数_ク_定額_NAB As Decimal = dr1("tb1_J0161")
                    Dim J0162_療養の給付等被保険者数_件数_ク_定額_NAB As Decimal = dr1("tb1_J0162")
                    Dim J0165_療養の給付等受診件数被保険者数_クレーム_定額_NAB As Decimal = dr1("tb1_J0165")
                    Dim J0166_療養の給付等給付費_クレーム_定額_NAB As Decimal = dr1("tb1_J0166")
                    ' As in block J014x, J0175 is subtracted both in J0173 and in J0178. J0177
                    ' enters only J0179.
                    Dim J0171_入院_食事療養を除く_被保険者数_クレーム_定額_NAB As Decimal = dr1("tb1_J0171")
                    Dim J0172_入院_食事療養を除く_給付費_クレーム_定額_NAB As Decimal = dr1("tb1_J0172")
                    Dim J0175_移送費支給費_クレーム_定額_NAB As Decimal = dr1("tb1_J0175")
                    Dim J0176_審査支払手数料_クレーム_定額_NAB As Decimal = dr1("tb1_J0176")
                    Dim J0177_行政経費拠出金_クレーム_定額_NAB As Decimal = dr1("tb1_J0177")

                    ' Every selected row has NENDO = FiscalYear, so this lookup asks for the same
                    ' rate on each row. NENDO is a Date, so the filter holds its string form under
                    ' the current culture. The rate is kept to 8 decimal places and feeds J0139
                    ' and J0169.
                    Dim J0001_NAB率 As Decimal = _common.Round(Refer2("基礎率", "率", "年度 = '" & NENDO & "' And 区分コード = 13", ""), 8, enmRoundType.ROUND_OFF)

                    Dim J0018_被保険者数_NAB率 As Decimal
                    ' Example: J0011 = 500 and J0015 = 120 give J0018 = 380. A negative result is
                    ' kept as computed, because nothing clamps it at zero.
                    J0018_被保険者数_NAB率 = J0011_保険料算定保険者数 - J0015_再掲_普通の被保険者数
                    Dim J0019_被保険者数_NAB_NAB率 As Decimal
                    ' Unlike J0018, J0019 adds rather than subtracts. Example: J0012 = 40 and
                    ' J0017 = 10 give 50.
                    J0019_被保険者数_NAB_NAB率 = J0012_基金設立保険者数 + J0017_再掲_高額療養費適用の被保険者数

                    Dim J0038_療養の給付等受診件数被保険者数_クレーム_定率_NAB As Decimal
                    ' Example: J0031 = 1,200 and J0035 = 200 give J0038 = 1,000, the value used in
                    ' the J0039 example.
                    J0038_療養の給付等受診件数被保険者数_クレーム_定率_NAB = J0031_療養の給付等被保険者数_件数 - J0035_療養の給付等受診件数
                    Dim J0039_療養の給付等給付費_クレーム_定率_NAB As Decimal
                    ' Only the 7/10 share is rounded, and J0037 is then added unrounded. Example:
                    ' J0038 = 1,000 and J0037 = 50 give 700 + 50 = 750.
                    J0039_療養の給付等給付費_クレーム_定率_NAB = _
                        _common.Round((J0038_療養の給付等受診件数被保険者数_クレーム_定率_NAB * 7) / 10, 0, enmRoundType.ROUND_DOWN) + J0037_療養の給付等給付費等金額_六月まで除く_クレー

                    Dim J0058_診療費給付費_クレーム_定額_NAB As Decimal
                    ' Mirrors J0038 for block J005x. Example: J0051 = 3,000 and J0055 = 1,000 give
                    ' J0058 = 2,000, the figure used in the J0059 example.
                    J0058_診療費給付費_クレーム_定額_NAB = J0051_合計 - J0055_入院_食事療養を除く_被保険者数_クレーム_定額_NAB
                    Dim J0059_療養の給付等給付費_クレーム_定額_NAB As Decimal
                    ' Same rule as J0039. Example: J0058 = 2,000 and J0057 = 30 give 1,400 + 30 =
                    ' 1,430.
                    J0059_療養の給付等給付費_クレーム_定額_NAB = _
                        _common.Round((J0058_診療費給付費_クレーム_定額_NAB * 7) / 10, 0, enmRoundType.ROUND_DOWN) + J0057_療養費給付費_クレーム_定額_NAB

                    Dim J0061_療養の給付等被保険者数_クレーム_定額_退 As Decimal
                    ' J0061 sums the x8 column of blocks J001x to J005x, and J0062 sums their x9
                    ' column. J0063 is always written as 0.
                    J0061_療養の給付等被保険者数_クレーム_定額_退 = J0018_被保険者数_NAB率 + J0028_療養の給付等現金給付費金額_NAB率 _
                        + J0038_療養の給付等受診件数被保険者数_クレーム_定率_NAB + J0048_行政経費拠出金_クレーム_定率_NAB + J0058_診療費給付費_クレーム_定額_NAB
                    Dim J0062_療養の給付等被保険者数_金額_六月まで加算_クレー_定額_退 As Decimal
                    J0062_療養の給付等被保険者数_金額_六月まで加算_クレー_定額_退 = J0019_被保険者数_NAB_NAB率 + J0029_療養の給付等現金給付費金額_NAB_NAB率 _
                        + J0039_療養の給付等給付費_クレーム_定率_NAB + J0049_計定率_NAB + J0059_療養の給付等給付費_クレーム_定額_NAB

                    Dim J0078_被保険者数_件数_定額_NAB_退 As Decimal
                    ' J0078 subtracts in the same way as the earlier blocks. Example: J0071 = 900
                    ' and J0075 = 100 give 800.
                    J0078_被保険者数_件数_定額_NAB_退 = J0071_療養の給付等被保険者数_件数 - J0075_療養の給付等受診件数被保険者数_定額_退
                    Dim J0079_被保険者数_金額_六月加算_定額_NAB_退 As Decimal
                    ' J0079 takes J0072 as it is, with no rounding, rate or 7/10 share, unlike
                    ' J0039 and J0059.
                    J0079_被保険者数_金額_六月加算_定額_NAB_退 = J0072_療養の給付等被保険者数_金額_六月まで加算

                    Dim J0098_合計_定額_NAB As Decimal
                    ' Blocks J009x and J011x share one shape: x8 is x1 minus x5, and x9 is x2
                    ' copied unchanged. Example: J0091 = 600 and J0095 = 50 give J0098 = 550.
                    J0098_合計_定額_NAB = J0091_入院_食事療養を除く_被保険者数_クレーム_定額_NAB - J0095_審査支払手数料_クレーム_定額_NAB
                    Dim J0099_被保険者数 As Decimal
                    J0099_被保険者数 = J0092_入院_食事療養を除く_給付費_クレーム_定額_NAB

                    Dim J0118_療養費給付費_クレーム_定額_NAB As Decimal
                    ' Same shape as J0098 and J0099, applied to block J011x.
                    J0118_療養費給付費_クレーム_定額_NAB = J0111_入院_食事療養を除く_被保険者数_クレーム_定額_NAB - J0115_審査支払手数料_クレーム_定額_NAB
                    Dim J0119_療養費給付費計_クレーム_定額_NAB As Decimal
                    J0119_療養費給付費計_クレーム_定額_NAB = J0112_入院_食事療養を除く_給付費_クレーム_定額_NAB

                    Dim J0121_入院_食事療養を除く_被保険者数_クレーム_定額_NAB As Decimal
                    ' J0121 and J0122 sum the x8 and x9 columns of blocks J007x to J011x in the
                    ' same way. J0123 is always written as 0.
                    J0121_入院_食事療養を除く_被保険者数_クレーム_定額_NAB = J0078_被保険者数_件数_定額_NAB_退 + J0088_療養の給付計_クレーム_定額_NAB _
                        + J0098_合計_定額_NAB + J0108_療養費給付費_クレーム_定額_NAB + J0118_療養費給付費_クレーム_定額_NAB
                    Dim J0122_入院_食事療養を除く_給付費_クレーム_定額_NAB As Decimal
                    J0122_入院_食事療養を除く_給付費_クレーム_定額_NAB = J0079_被保険者数_金額_六月加算_定額_NAB_退 + J0089_療養の給付計_クレーム_定額_NAB _
                        + J0099_被保険者数 + J0109_療養費給付費計_クレーム_定額_NAB + J0119_療養費給付費計_クレーム_定額_NAB

                    Dim J0138_療養の給付費等現金給付費_定額_退 As Decimal
                    ' J0138 is also added into J0151. A change here therefore moves J0151, J0191
                    ' and the unit price.
                    J0138_療養の給付費等現金給付費_定額_退 = J0131_療養の給付等受診件数_定額_退 - J0135_療養の給付等受診件数被保険者数_定額_退
                    Dim J0139_療養の給付費等現金給付費_定額_退 As Decimal
                    ' The 7/10 share and the rate share are rounded separately and then added.
                    ' Example: J0138 = 1,000 and rate 0.1 give 700 + 100 = 800. With J0138 = 1,005
                    ' the parts 703.5 and 100.5 are each rounded on their own, so the sum can
                    ' differ by one from rounding 804 once.
                    J0139_療養の給付費等現金給付費_定額_退 = _common.Round((J0138_療養の給付費等現金給付費_定額_退 * 7) / 10, 0, enmRoundType.ROUND_DOWN) _
                        + _common.Round(J0138_療養の給付費等現金給付費_定額_退 * J0001_NAB率, 0, enmRoundType.ROUND_DOWN)

                    Dim J0148_合計_定額_退 As Decimal
                    ' J0148 subtracts J0145 from J0141, while J0149 adds J0142 and J0147. J0145
                    ' thus affects only the x8 side and J0147 only the x9 side. Example: J0141 =
                    ' 300 and J0145 = 20 give 280.
                    J0148_合計_定額_退 = J0141_入院_食事療養を除く_被保険者数_定額_退 - J0145_移送費支給費_定額_退
                    Dim J0149_計 As Decimal
                    J0149_計 = J0142_入院_食事療養を除く_給付費_定額_退 + J0147_行政経費拠出金_定額_退

                    Dim J0151_療養の給付等受診件数被保険者数_六月まで除く_定額_NAB As Decimal
                    ' J0151 and J0152 combine blocks J013x and J014x. J0181 and J0182 below
                    ' combine blocks J016x and J017x.
                    J0151_療養の給付等受診件数被保険者数_六月まで除く_定額_NAB = J0138_療養の給付費等現金給付費_定額_退 + J0148_合計_定額_退
                    Dim J0152_療養の給付等給付費_六月まで除く_定額_NAB As Decimal
                    ' J0152 adds the rounded J0139. Its rounding therefore carries into J0152,
                    ' J0192 and J0193.
                    J0152_療養の給付等給付費_六月まで除く_定額_NAB = J0139_療養の給付費等現金給付費_定額_退 + J0149_計

                    Dim J0168_療養の給付等給付費_クレーム_定額_NAB As Decimal
                    ' J0168 is the base that J0169 scales by 0.7 plus the rate. It is also added
                    ' unscaled into J0181.
                    J0168_療養の給付等給付費_クレーム_定額_NAB = J0161_療養の給付等受診件数被保険者数_ク_定額_NAB - J0165_療養の給付等受診件数被保険者数_クレーム_定額_NAB
                    Dim J0169_合計_定額_退 As Decimal
                    ' Unlike J0139, the combined rate 0.7 + J0001 is applied in one multiplication
                    ' through Double and rounded once. Example: J0168 = 1,000 and rate 0.1 give
                    ' about 800 before rounding. Rewriting either formula in the other's style can
                    ' shift results by one.
                    J0169_合計_定額_退 = _common.Round(CDec(CDbl(J0168_療養の給付等給付費_クレーム_定額_NAB) * (0.7 + CDbl(J0001_NAB率))), 0, enmRoundType.ROUND_DOWN)

                    Dim J0178_合計_クレーム_定額_NAB As Decimal
                    ' Same shape as J0148 and J0149, applied to block J017x: J0171 - J0175 for x8
                    ' and J0172 + J0177 for x9.
                    J0178_合計_クレーム_定額_NAB = J0171_入院_食事療養を除く_被保険者数_クレーム_定額_NAB - J0175_移送費支給費_クレーム_定額_NAB
                    Dim J0179_計_クレーム_定額_NAB As Decimal
                    J0179_計_クレーム_定額_NAB = J0172_入院_食事療養を除く_給付費_クレーム_定額_NAB + J0177_行政経費拠出金_クレーム_定額_NAB

                    Dim J0181_退職被保険者等被保険者数合計 As Decimal
                    ' Example: J0168 = 1,000 and J0178 = 250 give J0181 = 1,250.
                    J0181_退職被保険者等被保険者数合計 = J0168_療養の給付等給付費_クレーム_定額_NAB + J0178_合計_クレーム_定額_NAB
                    Dim J0182_合計被保険者数合計 As Decimal
                    ' J0182 carries the once-rounded J0169, while J0152 carries the separately
                    ' rounded parts of J0139. The two subtotals can therefore differ in rounding
                    ' even when their inputs are equal.
                    J0182_合計被保険者数合計 = J0169_合計_定額_退 + J0179_計_クレーム_定額_NAB

                    Dim J0191_合計_計 As Decimal
                    ' The grand totals add the four subtotal pairs J0061/J0062, J0121/J0122,
                    ' J0151/J0152 and J0181/J0182. J0191 becomes the divisor and J0192 the
                    ' dividend of the unit price.
                    J0191_合計_計 = J0061_療養の給付等被保険者数_クレーム_定額_退 + J0121_入院_食事療養を除く_被保険者数_クレーム_定額_NAB _
                        + J0151_療養の給付等受診件数被保険者数_六月まで除く_定額_NAB + J0181_退職被保険者等被保険者数合計
                    Dim J0192_合計_計 As Decimal
                    ' J0192 adds the x9 subtotals in the same order J0191 adds the x8 ones.
                    ' Example: 500,000 + 400,000 + 300,000 + 300,000 gives 1,500,000, and x8
                    ' subtotals of 400,000 + 300,000 + 250,000 + 250,000 give 1,200,000, which
                    ' matches the unit price example.
                    J0192_合計_計 = J0062_療養の給付等被保険者数_金額_六月まで加算_クレー_定額_退 + J0122_入院_食事療養を除く_給付費_クレーム_定額_NAB _
                        + J0152_療養の給付等給付費_六月まで除く_定額_NAB + J0182_合計被保険者数合計

                    '（計）点数単価
                    Dim J0193_計_点数単価 As Decimal
                    ' Decimal division by zero throws. A row with no points therefore gets a unit
                    ' price of 0 instead of aborting the run.
                    If J0191_合計_計 = 0 Then
                        ' A stored J0193 of 0 can mean either that J0191 was 0 or that J0192 was
                        ' 0.
                        J0193_計_点数単価 = 0
                    Else
                        ' Unit price per point, kept to 8 decimal places. Example: J0192 =
                        ' 1,500,000 and J0191 = 1,200,000 give 1.25.
                        J0193_計_点数単価 = _common.Round(J0192_合計_計 / J0191_合計_計, 8, enmRoundType.ROUND_OFF)
                    End If

                    ' Built anew for each row, so each UPDATE carries only that row's values.
                    Dim sKousin As String

                    ' Only the columns listed below change. All others, including the inputs
                    ' J0011, J0012, J0015 and J0016, keep their stored values.
                    sKousin = "UPDATE JISY08K7 SET "
                    ' Decimal values are inlined with ToString, so the statement depends on a
                    ' current culture that writes a period as the decimal separator.
                    sKousin &= " J0001 = " & " " & J0001_NAB率.ToString & ""

                    ' Outside the JISY08KF732 blocks, each x3 column (J0013, J0033, J0053 up to
                    ' J0173) is the remainder x1 - x2 - x5 - x6. It is computed only inside the
                    ' UPDATE, and no other figure here reads it.
                    sKousin &= ",J0013 = " & " " & (J0011_保険料算定保険者数 - J0012_基金設立保険者数 - J0015_再掲_普通の被保険者数 - J0016_再掲_特定療養費適用の被保険者数).ToString & ""
                    ' J0018 and J0019 are written from the same variables that were summed into
                    ' J0061 and J0062, so the stored subtotal agrees with the stored parts.
                    sKousin &= ",J0018 = " & " " & J0018_被保険者数_NAB率.ToString & ""
                    sKousin &= ",J0019 = " & " " & J0019_被保険者数_NAB_NAB率.ToString & ""
                    ' For the JISY08KF732 blocks every column, x3 included, is copied from the
                    ' matching J15xx, J25xx, J35xx or J45xx field rather than recomputed. J1501 to
                    ' J1506 land in J0021, J0022, J0023, J0025, J0026 and J0027 in that order.
                    sKousin &= ",J0021 = " & " " & Refer2("JISY08KF732", "J1501",
                                                          "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "KBN" & " = '" & KBN & "'", "") & ""
                    sKousin &= ",J0022 = " & " " & Refer2("JISY08KF732", "J1502",
                                                          "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "KBN" & " = '" & KBN & "'", "") & ""
                    sKousin &= ",J0023 = " & " " & Refer2("JISY08KF732", "J1503",
                                                          "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "KBN" & " = '" & KBN & "'", "") & ""
                    sKousin &= ",J0025 = " & " " & Refer2("JISY08KF732", "J1504",
                                                          "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "KBN" & " = '" & KBN & "'", "") & ""
                    sKousin &= ",J0026 = " & " " & Refer2("JISY08KF732", "J1505",
                                                          "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "KBN" & " = '" & KBN & "'", "") & ""
                    ' J1506 is the last JISY08KF732 field copied directly in this block. The
                    ' block's x8 and x9 come from J1508 and J1509, which were read earlier.
                    sKousin &= ",J0027 = " & " " & Refer2("JISY08KF732", "J1506",
                                                          "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "KBN" & " = '" & KBN & "'", "") & ""
                    sKousin &= ",J0028 = " & " " & J0028_療養の給付等現金給付費金額_NAB率.ToString & ""
                    sKousin &= ",J0029 = " & " " & J0029_療養の給付等現金給付費金額_NAB_NAB率.ToString & ""

                    ' Example: J0031 = 100, J0032 = 20, J0035 = 30 and J0036 = 10 give J0033 = 40.
                    ' J0037 is not part of this remainder.
                    sKousin &= ",J0033 = " & " " & (J0031_療養の給付等被保険者数_件数 - J0032_療養の給付等被保険者数_金額_六月まで加算 - J0035_療養の給付等受診件数 - J0036_療養の給付等給付費等金額_六月まで加算_クレー).ToString & ""
                    sKousin &= ",J0038 = " & " " & J0038_療養の給付等受診件数被保険者数_クレーム_定率_NAB.ToString & ""
                    sKousin &= ",J0039 = " & " " & J0039_療養の給付等給付費_クレーム_定率_NAB.ToString & ""
                    ' J2501 to J2506 fill J0041, J0042, J0043, J0045, J0046 and J0047, following
                    ' the J15xx pattern. Each Refer2 result is concatenated in its returned string
                    ' form rather than through a Decimal ToString.
                    sKousin &= ",J0041 = " & " " & Refer2("JISY08KF732", "J2501",
                                                          "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "KBN" & " = '" & KBN & "'", "") & ""
                    sKousin &= ",J0042 = " & " " & Refer2("JISY08KF732", "J2502",
                                                          "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "KBN" & " = '" & KBN & "'", "") & ""
                    sKousin &= ",J0043 = " & " " & Refer2("JISY08KF732", "J2503",
                                                          "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "KBN" & " = '" & KBN & "'", "") & ""
                    sKousin &= ",J0045 = " & " " & Refer2("JISY08KF732", "J2504",
                                                          "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "KBN" & " = '" & KBN & "'", "") & ""
                    sKousin &= ",J0046 = " & " " & Refer2("JISY08KF732", "J2505",
                                                          "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "KBN" & " = '" & KBN & "'", "") & ""
                    sKousin &= ",J0047 = " & " " & Refer2("JISY08KF732", "J2506",
                                                          "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "KBN" & " = '" & KBN & "'", "") & ""
                    sKousin &= ",J0048 = " & " " & J0048_行政経費拠出金_クレーム_定率_NAB.ToString & ""
                    sKousin &= ",J0049 = " & " " & J0049_計定率_NAB.ToString & ""

                    ' Example: J0051 = 3,000, J0052 = 500, J0055 = 1,000 and J0056 = 400 give
                    ' J0053 = 1,100.
                    sKousin &= ",J0053 = " & " " & (J0051_合計 - J0052_被保険者数 - J0055_入院_食事療養を除く_被保険者数_クレーム_定額_NAB - J0056_入院_食事療養を除く_給付費_クレーム_定額_NAB).ToString & ""
                    sKousin &= ",J0058 = " & " " & J0058_診療費給付費_クレーム_定額_NAB.ToString & ""
                    sKousin &= ",J0059 = " & " " & J0059_療養の給付等給付費_クレーム_定額_NAB.ToString & ""
                    sKousin &= ",J0061 = " & " " & J0061_療養の給付等被保険者数_クレーム_定額_退.ToString & ""
                    sKousin &= ",J0062 = " & " " & J0062_療養の給付等被保険者数_金額_六月まで加算_クレー_定額_退.ToString & ""
                    ' The integer literal is concatenated as the text 0. Nothing in this method
                    ' computes a value for J0063.
                    sKousin &= ",J0063 = " & " " & 0

                    ' J0073 follows the remainder rule with J0071, J0072, J0075 and J0076. J0076
                    ' is read only for this remainder.
                    sKousin &= ",J0073 = " & " " & (J0071_療養の給付等被保険者数_件数 - J0072_療養の給付等被保険者数_金額_六月まで加算 - J0075_療養の給付等受診件数被保険者数_定額_退 - J0076_療養の給付等受診件数).ToString & ""
                    sKousin &= ",J0078 = " & " " & J0078_被保険者数_件数_定額_NAB_退.ToString & ""
                    sKousin &= ",J0079 = " & " " & J0079_被保険者数_金額_六月加算_定額_NAB_退.ToString & ""
                    ' J3501 to J3505 fill J0081, J0082, J0083, J0085 and J0086. Unlike the J15xx
                    ' and J25xx groups there is no sixth field, so J0087 is not set and keeps its
                    ' stored value.
                    sKousin &= ",J0081 = " & " " & Refer2("JISY08KF732", "J3501",
                                                          "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "KBN" & " = '" & KBN & "'", "") & ""
                    sKousin &= ",J0082 = " & " " & Refer2("JISY08KF732", "J3502",
                                                          "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "KBN" & " = '" & KBN & "'", "") & ""
                    sKousin &= ",J0083 = " & " " & Refer2("JISY08KF732", "J3503",
                                                          "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "KBN" & " = '" & KBN & "'", "") & ""
                    sKousin &= ",J0085 = " & " " & Refer2("JISY08KF732", "J3504",
                                                          "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "KBN" & " = '" & KBN & "'", "") & ""
                    sKousin &= ",J0086 = " & " " & Refer2("JISY08KF732", "J3505",
                                                          "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "KBN" & " = '" & KBN & "'", "") & ""
                    sKousin &= ",J0088 = " & " " & J0088_療養の給付計_クレーム_定額_NAB.ToString & ""
                    sKousin &= ",J0089 = " & " " & J0089_療養の給付計_クレーム_定額_NAB.ToString & ""

                    ' J0093 removes J0092, J0095 and J0096 from J0091. J0096 is read only for this
                    ' remainder.
                    sKousin &= ",J0093 = " & " " & (J0091_入院_食事療養を除く_被保険者数_クレーム_定額_NAB - J0092_入院_食事療養を除く_給付費_クレーム_定額_NAB - J0095_審査支払手数料_クレーム_定額_NAB - J0096_行政経費拠出金_クレーム_定額_NAB).ToString & ""
                    sKousin &= ",J0098 = " & " " & J0098_合計_定額_NAB.ToString & ""
                    sKousin &= ",J0099 = " & " " & J0099_被保険者数.ToString & ""
                    ' J4501 to J4505 fill J0101, J0102, J0103, J0105 and J0106. As with J0087,
                    ' J0107 is not set here.
                    sKousin &= ",J0101 = " & " " & Refer2("JISY08KF732", "J4501",
                                                          "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "KBN" & " = '" & KBN & "'", "") & ""
                    sKousin &= ",J0102 = " & " " & Refer2("JISY08KF732", "J4502",
                                                          "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "KBN" & " = '" & KBN & "'", "") & ""
                    sKousin &= ",J0103 = " & " " & Refer2("JISY08KF732", "J4503",
                                                          "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "KBN" & " = '" & KBN & "'", "") & ""
                    sKousin &= ",J0105 = " & " " & Refer2("JISY08KF732", "J4504",
                                                          "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "KBN" & " = '" & KBN & "'", "") & ""
                    sKousin &= ",J0106 = " & " " & Refer2("JISY08KF732", "J4505",
                                                          "NENDO = '" & dr1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr1("tb1_TCD") & " And " & "HCD" & " = " & dr1("tb1_HCD") & " And " & "KBN" & " = '" & KBN & "'", "") & ""
                    sKousin &= ",J0108 = " & " " & J0108_療養費給付費_クレーム_定額_NAB.ToString & ""
                    sKousin &= ",J0109 = " & " " & J0109_療養費給付費計_クレーム_定額_NAB.ToString & ""

                    ' J0113 removes J0112, J0115 and J0116 from J0111. J0116 is read only for this
                    ' remainder.
                    sKousin &= ",J0113 = " & " " & (J0111_入院_食事療養を除く_被保険者数_クレーム_定額_NAB - J0112_入院_食事療養を除く_給付費_クレーム_定額_NAB - J0115_審査支払手数料_クレーム_定額_NAB - J0116_行政経費拠出金_クレーム_定額_NAB).ToString & ""
                    sKousin &= ",J0118 = " & " " & J0118_療養費給付費_クレーム_定額_NAB.ToString & ""
                    sKousin &= ",J0119 = " & " " & J0119_療養費給付費計_クレーム_定額_NAB.ToString & ""
                    sKousin &= ",J0121 = " & " " & J0121_入院_食事療養を除く_被保険者数_クレーム_定額_NAB.ToString & ""
                    sKousin &= ",J0122 = " & " " & J0122_入院_食事療養を除く_給付費_クレーム_定額_NAB.ToString & ""
                    ' As with J0063, J0123 is always written as the text 0.
                    sKousin &= ",J0123 = " & " " & 0

                    ' J0133 removes J0132, J0135 and J0136 from J0131. J0132 and J0136 are read
                    ' only for this remainder.
                    sKousin &= ",J0133 = " & " " & (J0131_療養の給付等受診件数_定額_退 - J0132_療養の給付等被保険者数_件数_定額_退 - J0135_療養の給付等受診件数被保険者数_定額_退 - J0136_療養の給付等給付費_定額_退).ToString & ""
                    sKousin &= ",J0138 = " & " " & J0138_療養の給付費等現金給付費_定額_退.ToString & ""
                    sKousin &= ",J0139 = " & " " & J0139_療養の給付費等現金給付費_定額_退.ToString & ""
                    ' J0143 subtracts J0146, not J0147. J0147 goes into J0149 instead.
                    sKousin &= ",J0143 = " & " " & (J0141_入院_食事療養を除く_被保険者数_定額_退 - J0142_入院_食事療養を除く_給付費_定額_退 - J0145_移送費支給費_定額_退 - J0146_審査支払手数料_定額_退).ToString & ""
                    sKousin &= ",J0148 = " & " " & J0148_合計_定額_退.ToString & ""
                    sKousin &= ",J0149 = " & " " & J0149_計.ToString & ""
                    sKousin &= ",J0151 = " & " " & J0151_療養の給付等受診件数被保険者数_六月まで除く_定額_NAB.ToString & ""
                    sKousin &= ",J0152 = " & " " & J0152_療養の給付等給付費_六月まで除く_定額_NAB.ToString & ""

                    ' J0163 removes J0162, J0165 and J0166 from J0161. J0162 and J0166 are read
                    ' only for this remainder.
                    sKousin &= ",J0163 = " & " " & (J0161_療養の給付等受診件数被保険者数_ク_定額_NAB - J0162_療養の給付等被保険者数_件数_ク_定額_NAB - J0165_療養の給付等受診件数被保険者数_クレーム_定額_NAB - J0166_療養の給付等給付費_クレーム_定額_NAB).ToString & ""
                    sKousin &= ",J0168 = " & " " & J0168_療養の給付等給付費_クレーム_定額_NAB.ToString & ""
                    sKousin &= ",J0169 = " & " " & J0169_合計_定額_退.ToString & ""
                    ' J0173 subtracts J0176, while J0177 goes into J0179.
                    sKousin &= ",J0173 = " & " " & (J0171_入院_食事療養を除く_被保険者数_クレーム_定額_NAB - J0172_入院_食事療養を除く_給付費_クレーム_定額_NAB - J0175_移送費支給費_クレーム_定額_NAB - J0176_審査支払手数料_クレーム_定額_NAB).ToString & ""
                    sKousin &= ",J0178 = " & " " & J0178_合計_クレーム_定額_NAB.ToString & ""
                    sKousin &= ",J0179 = " & " " & J0179_計_クレーム_定額_NAB.ToString & ""

                    ' Written from the same variables already summed into J0191 and J0192, so the
                    ' stored parts and totals agree.
                    sKousin &= ",J0181 = " & " " & J0181_退職被保険者等被保険者数合計.ToString & ""
                    sKousin &= ",J0182 = " & " " & J0182_合計被保険者数合計.ToString & ""

                    ' Both totals are stored next to J0193. The unit price can therefore be
                    ' rechecked from the stored row as J0192 / J0191 rounded to 8 places, unless
                    ' J0191 is 0.
                    sKousin &= ",J0191 = " & " " & J0191_合計_計.ToString & ""
                    sKousin &= ",J0192 = " & " " & J0192_合計_計.ToString & ""

                    '（計）点数単価
                    sKousin &= ",J0193 = " & " " & J0193_計_点数単価.ToString & ""

                    ' PKSEQ identifies the row just read, so each row is rewritten only from its
                    ' own figures and lookups.
                    sKousin += " where " & "PKSEQ" & " = " & dr1("tb1_PKSEQ") & ";"
                    ' Runs this row's UPDATE before the next Read. This method opens no
                    ' transaction of its own, so rows written before a failure are not rolled back
                    ' here.
                    _database.ExecuteSql(sKousin)

                End While
            End If

            ' Reached only after every matched row has been written, or straight away when there
            ' were no rows.
            wBool = True

        Catch ex As Exception

            ' Callers see the method name in front of the original message, and the original
            ' exception is kept as InnerException. The Catch always throws, so the function only
            ' ever returns True.
            Throw New Exception("J070313更 " & ex.Message, ex)
        Finally
            ' This runs on both paths, so the reader is released even when an UPDATE fails partway
            ' through the loop.
            If dr1 IsNot Nothing Then
                ' Runs after the Catch has already built its wrapped exception, so the rethrow
                ' still carries the original error when the reader is closed.
                dr1.Dispose()
            End If
        End Try

        Return wBool
    End Function

End Class
