' Recomputes the derived columns of each JISY08K7 row with KBN '7414' for the current FiscalYear
' and PrefectureNumber, limited by the gikbn1 switch either to one insurer or to the insurers
' whose 保険者マスタ SEL is 1. For each row read, it fetches companion figures from JISY08KF742 on the
' same NENDO/TCD/HCD/KBN key and one rate from 基礎率. It then derives per-block differences and
' subtotals and writes them back with a single UPDATE keyed by PKSEQ. The blocks are summed in
' stages: the block subtotals feed J0061, J0121, J0151 and J0181, and these feed the grand totals
' J0191 and J0192 and their ratio J0193. Each row is computed only from its own values and
' lookups, so rows never depend on one another.
Option Explicit On
Imports System.Data.Odbc
Partial Public Class ClsKousinJ
    ''' <summary>
    ''' Returns True once every selected row has been updated, and also when no row matches. Any
    ''' failure is rethrown wrapped, so False is never returned. gikbn1 = 0 selects only HCD =
    ''' InsurerNumber, gikbn1 = 1 selects the HCDs flagged SEL = 1, and any other value matches no
    ''' row at all.
    ''' </summary>
    Public Function J070414更(ByVal gikbn1 As Integer) As Boolean
        ' Declared outside the Try so that the Finally block can dispose it even when the query or
        ' an update throws.
        Dim IO_R As OdbcDataReader = Nothing
        Dim ret As Boolean = False

        Dim SQLSTRING As String

        ' The column list is wider than what the loop reads. Every value used below is fetched
        ' through its tb1_ alias, so a column renamed here must also be renamed in the matching
        ' IO_R.Item call.
        SQLSTRING = "select "
        SQLSTRING += " tb1.PKSEQ as tb1_PKSEQ"
        SQLSTRING += ",tb1.NENDO as tb1_NENDO"
        SQLSTRING += ",tb1.TUKI as tb1_TUKI"
        SQLSTRING += ",tb1.TCD as tb1_TCD"
        SQLSTRING += ",tb1.HCD as tb1_HCD"
        SQLSTRING += ",tb1.DIV as tb1_DIV"
        SQLSTRING += ",tb1.KBN as tb1_KBN"
        SQLSTRING += ",tb1.CHKKEY as tb1_CHKKEY"
        SQLSTRING += ",tb1.J0001 as tb1_J0001"
        SQLSTRING += ",tb1.J0011 as tb1_J0011"
        SQLSTRING += ",tb1.J0012 as tb1_J0012"
        SQLSTRING += ",tb1.J0013 as tb1_J0013"
        SQLSTRING += ",tb1.J0015 as tb1_J0015"
        SQLSTRING += ",tb1.J0016 as tb1_J0016"
        SQLSTRING += ",tb1.J0017 as tb1_J0017"
        SQLSTRING += ",tb1.J0018 as tb1_J0018"
        SQLSTRING += ",tb1.J0019 as tb1_J0019"
        SQLSTRING += ",tb1.J0021 as tb1_J0021"
        SQLSTRING += ",tb1.J0022 as tb1_J0022"
        SQLSTRING += ",tb1.J0023 as tb1_J0023"
        SQLSTRING += ",tb1.J0025 as tb1_J0025"
        SQLSTRING += ",tb1.J0026 as tb1_J0026"
        SQLSTRING += ",tb1.J0027 as tb1_J0027"
        SQLSTRING += ",tb1.J0028 as tb1_J0028"
        SQLSTRING += ",tb1.J0029 as tb1_J0029"
        SQLSTRING += ",tb1.J0031 as tb1_J0031"
        SQLSTRING += ",tb1.J0032 as tb1_J0032"
        SQLSTRING += ",tb1.J0033 as tb1_J0033"
        SQLSTRING += ",tb1.J0035 as tb1_J0035"
        SQLSTRING += ",tb1.J0036 as tb1_J0036"
        SQLSTRING += ",tb1.J0037 as tb1_J0037"
        SQLSTRING += ",tb1.J0038 as tb1_J0038"
        SQLSTRING += ",tb1.J0039 as tb1_J0039"
        SQLSTRING += ",tb1.J0041 as tb1_J0041"
        SQLSTRING += ",tb1.J0042 as tb1_J0042"
        SQLSTRING += ",tb1.J0043 as tb1_J0043"
        SQLSTRING += ",tb1.J0045 as tb1_J0045"
        SQLSTRING += ",tb1.J0046 as tb1_J0046"
        SQLSTRING += ",tb1.J0047 as tb1_J0047"
        SQLSTRING += ",tb1.J0048 as tb1_J0048"
        SQLSTRING += ",tb1.J0049 as tb1_J0049"
        SQLSTRING += ",tb1.J0051 as tb1_J0051"
        SQLSTRING += ",tb1.J0052 as tb1_J0052"
        SQLSTRING += ",tb1.J0053 as tb1_J0053"
        SQLSTRING += ",tb1.J0055 as tb1_J0055"
        SQLSTRING += ",tb1.J0056 as tb1_J0056"
        SQLSTRING += ",tb1.J0057 as tb1_J0057"
        SQLSTRING += ",tb1.J0058 as tb1_J0058"
        SQLSTRING += ",tb1.J0059 as tb1_J0059"
        SQLSTRING += ",tb1.J0061 as tb1_J0061"
        SQLSTRING += ",tb1.J0062 as tb1_J0062"
        SQLSTRING += ",tb1.J0063 as tb1_J0063"
        SQLSTRING += ",tb1.J0071 as tb1_J0071"
        SQLSTRING += ",tb1.J0072 as tb1_J0072"
        SQLSTRING += ",tb1.J0073 as tb1_J0073"
        SQLSTRING += ",tb1.J0075 as tb1_J0075"
        SQLSTRING += ",tb1.J0076 as tb1_J0076"
        SQLSTRING += ",tb1.J0078 as tb1_J0078"
        SQLSTRING += ",tb1.J0079 as tb1_J0079"
        SQLSTRING += ",tb1.J0081 as tb1_J0081"
        SQLSTRING += ",tb1.J0082 as tb1_J0082"
        SQLSTRING += ",tb1.J0083 as tb1_J0083"
        SQLSTRING += ",tb1.J0085 as tb1_J0085"
        SQLSTRING += ",tb1.J0086 as tb1_J0086"
        SQLSTRING += ",tb1.J0088 as tb1_J0088"
        SQLSTRING += ",tb1.J0089 as tb1_J0089"
        SQLSTRING += ",tb1.J0091 as tb1_J0091"
        SQLSTRING += ",tb1.J0092 as tb1_J0092"
        SQLSTRING += ",tb1.J0093 as tb1_J0093"
        SQLSTRING += ",tb1.J0095 as tb1_J0095"
        SQLSTRING += ",tb1.J0096 as tb1_J0096"
        SQLSTRING += ",tb1.J0098 as tb1_J0098"
        SQLSTRING += ",tb1.J0099 as tb1_J0099"
        SQLSTRING += ",tb1.J0101 as tb1_J0101"
        SQLSTRING += ",tb1.J0102 as tb1_J0102"
        SQLSTRING += ",tb1.J0103 as tb1_J0103"
        SQLSTRING += ",tb1.J0105 as tb1_J0105"
        SQLSTRING += ",tb1.J0106 as tb1_J0106"
        SQLSTRING += ",tb1.J0108 as tb1_J0108"
        SQLSTRING += ",tb1.J0109 as tb1_J0109"
        SQLSTRING += ",tb1.J0111 as tb1_J0111"
        SQLSTRING += ",tb1.J0112 as tb1_J0112"
        SQLSTRING += ",tb1.J0113 as tb1_J0113"
        SQLSTRING += ",tb1.J0115 as tb1_J0115"
        SQLSTRING += ",tb1.J0116 as tb1_J0116"
        SQLSTRING += ",tb1.J0118 as tb1_J0118"
        SQLSTRING += ",tb1.J0119 as tb1_J0119"
        SQLSTRING += ",tb1.J0121 as tb1_J0121"
        SQLSTRING += ",tb1.J0122 as tb1_J0122"
        SQLSTRING += ",tb1.J0123 as tb1_J0123"
        SQLSTRING += ",tb1.J0131 as tb1_J0131"
        SQLSTRING += ",tb1.J0132 as tb1_J0132"
        SQLSTRING += ",tb1.J0133 as tb1_J0133"
        SQLSTRING += ",tb1.J0135 as tb1_J0135"
        SQLSTRING += ",tb1.J0136 as tb1_J0136"
        SQLSTRING += ",tb1.J0137 as tb1_J0137"
        SQLSTRING += ",tb1.J0138 as tb1_J0138"
        SQLSTRING += ",tb1.J0139 as tb1_J0139"
        SQLSTRING += ",tb1.J0141 as tb1_J0141"
        SQLSTRING += ",tb1.J0142 as tb1_J0142"
        SQLSTRING += ",tb1.J0143 as tb1_J0143"
        SQLSTRING += ",tb1.J0145 as tb1_J0145"
        SQLSTRING += ",tb1.J0146 as tb1_J0146"
        SQLSTRING += ",tb1.J0147 as tb1_J0147"
        SQLSTRING += ",tb1.J0148 as tb1_J0148"
        SQLSTRING += ",tb1.J0149 as tb1_J0149"
        SQLSTRING += ",tb1.J0151 as tb1_J0151"
        SQLSTRING += ",tb1.J0152 as tb1_J0152"
        SQLSTRING += ",tb1.J0161 as tb1_J0161"
        SQLSTRING += ",tb1.J0162 as tb1_J0162"
        SQLSTRING += ",tb1.J0163 as tb1_J0163"
        SQLSTRING += ",tb1.J0165 as tb1_J0165"
        SQLSTRING += ",tb1.J0166 as tb1_J0166"
        SQLSTRING += ",tb1.J0167 as tb1_J0167"
        SQLSTRING += ",tb1.J0168 as tb1_J0168"
        SQLSTRING += ",tb1.J0169 as tb1_J0169"
        SQLSTRING += ",tb1.J0171 as tb1_J0171"
        SQLSTRING += ",tb1.J0172 as tb1_J0172"
        SQLSTRING += ",tb1.J0173 as tb1_J0173"
        SQLSTRING += ",tb1.J0175 as tb1_J0175"
        SQLSTRING += ",tb1.J0176 as tb1_J0176"
        SQLSTRING += ",tb1.J0177 as tb1_J0177"
        SQLSTRING += ",tb1.J0178 as tb1_J0178"
        SQLSTRING += ",tb1.J0179 as tb1_J0179"
        SQLSTRING += ",tb1.J0181 as tb1_J0181"
        SQLSTRING += ",tb1.J0182 as tb1_J0182"
        SQLSTRING += ",tb1.J0191 as tb1_J0191"
        SQLSTRING += ",tb1.J0192 as tb1_J0192"
        SQLSTRING += ",tb1.J0193 as tb1_J0193"
        ' The subquery below reads 保険者マスタ without an alias and matches its TCD and HCD against the
        ' outer tb1 row.
        SQLSTRING += " from JISY08K7 as tb1"
        ' gikbn1 is spliced in as a literal and compared with 0 and with 1, so at most one OR
        ' branch can hold per call. For example, gikbn1 = 1 turns the first branch into "1 = 0"
        ' and leaves only the SEL test. The subquery must yield at most one row per TCD/HCD for
        ' the comparison to be valid SQL. The HCD range 300 to 887 and KBN '7414' apply in both
        ' branches.
        SQLSTRING += "  where tb1.NENDO =  '" & FiscalYear & "' " _
                        & " and  tb1.TCD =  " & PrefectureNumber.ToString & " " _
                        & " and  ((tb1.HCD =  " & InsurerNumber.ToString & " " _
                        & " and   " & gikbn1.ToString & " = 0)" _
                        & " or ( (select SEL from 保険者マスタ where " _
                        & " TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1" _
                        & "  and   " & gikbn1.ToString & "= 1))" _
                        & "  and  tb1.HCD between 300 and 887 " _
                        & " and  tb1.KBN = '7414' "

        Try
            IO_R = _database.ExecuteSql2(SQLSTRING)

            ' HasRows guards only the loop. With no rows the method still falls through to ret =
            ' True.
            If IO_R.HasRows Then
                While IO_R.Read
                    ' NENDO is converted to Date only for the 基礎率 lookup. The JISY08KF742 lookups
                    ' reuse the raw reader value.
                    Dim wk_Nendo As Date = CDate(IO_R.Item("tb1_NENDO"))
                    Dim wk_KBN As String = IO_R.Item("tb1_KBN")
                    ' These are implicit conversions from reader values. A NULL in any of these
                    ' columns makes the conversion to Decimal throw, and the Catch below wraps
                    ' that exception.
                    Dim wk_J0011 As Decimal = IO_R.Item("tb1_J0011")
                    Dim wk_J0012 As Decimal = IO_R.Item("tb1_J0012")
                    Dim wk_J0015 As Decimal = IO_R.Item("tb1_J0015")
                    Dim wk_J0016 As Decimal = IO_R.Item("tb1_J0016")
                    Dim wk_J0017 As Decimal = IO_R.Item("tb1_J0017")
                    ' The F/G pairs come from columns 08 and 09 of each JISY08KF742 block (J15xx,
                    ' J25xx, J35xx, J45xx), matched on the current row's NENDO, TCD, HCD and KBN.
                    ' They are written to J0028/J0029, J0048/J0049, J0088/J0089 and J0108/J0109
                    ' and also enter the block totals.
                    Dim wk_J0001F As Decimal = Refer2("JISY08KF742", "J1508", "NENDO = '" & IO_R.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & IO_R.Item("tb1_TCD") & " And " & "HCD" & " = " & IO_R.Item("tb1_HCD") & " And " & "KBN" & " = '" & wk_KBN & "'", "")
                    Dim wk_J0001G As Decimal = Refer2("JISY08KF742", "J1509", "NENDO = '" & IO_R.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & IO_R.Item("tb1_TCD") & " And " & "HCD" & " = " & IO_R.Item("tb1_HCD") & " And " & "KBN" & " = '" & wk_KBN & "'", "")
                    Dim wk_J0031 As Decimal = IO_R.Item("tb1_J0031")
                    Dim wk_J0032 As Decimal = IO_R.Item("tb1_J0032")
                    Dim wk_J0035 As Decimal = IO_R.Item("tb1_J0035")
                    Dim wk_J0036 As Decimal = IO_R.Item("tb1_J0036")
                    Dim wk_J0037 As Decimal = IO_R.Item("tb1_J0037")
                    Dim wk_J0048F As Decimal = Refer2("JISY08KF742", "J2508", "NENDO = '" & IO_R.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & IO_R.Item("tb1_TCD") & " And " & "HCD" & " = " & IO_R.Item("tb1_HCD") & " And " & "KBN" & " = '" & wk_KBN & "'", "")
                    Dim wk_J0048G As Decimal = Refer2("JISY08KF742", "J2509", "NENDO = '" & IO_R.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & IO_R.Item("tb1_TCD") & " And " & "HCD" & " = " & IO_R.Item("tb1_HCD") & " And " & "KBN" & " = '" & wk_KBN & "'", "")
                    Dim wk_J0051 As Decimal = IO_R.Item("tb1_J0051")
                    Dim wk_J0052 As Decimal = IO_R.Item("tb1_J0052")
                    Dim wk_J0055 As Decimal = IO_R.Item("tb1_J0055")
                    Dim wk_J0056 As Decimal = IO_R.Item("tb1_J0056")
                    Dim wk_J0057 As Decimal = IO_R.Item("tb1_J0057")
                    Dim wk_J0071 As Decimal = IO_R.Item("tb1_J0071")
                    Dim wk_J0072 As Decimal = IO_R.Item("tb1_J0072")
                    Dim wk_J0075 As Decimal = IO_R.Item("tb1_J0075")
                    Dim wk_J0076 As Decimal = IO_R.Item("tb1_J0076")
                    Dim wk_J0088F As Decimal = Refer2("JISY08KF742", "J3508", "NENDO = '" & IO_R.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & IO_R.Item("tb1_TCD") & " And " & "HCD" & " = " & IO_R.Item("tb1_HCD") & " And " & "KBN" & " = '" & wk_KBN & "'", "")
                    Dim wk_J0088G As Decimal = Refer2("JISY08KF742", "J3509", "NENDO = '" & IO_R.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & IO_R.Item("tb1_TCD") & " And " & "HCD" & " = " & IO_R.Item("tb1_HCD") & " And " & "KBN" & " = '" & wk_KBN & "'", "")
                    Dim wk_J0091 As Decimal = IO_R.Item("tb1_J0091")
                    Dim wk_J0092 As Decimal = IO_R.Item("tb1_J0092")
                    Dim wk_J0095 As Decimal = IO_R.Item("tb1_J0095")
                    Dim wk_J0096 As Decimal = IO_R.Item("tb1_J0096")
                    Dim wk_J0108F As Decimal = Refer2("JISY08KF742", "J4508", "NENDO = '" & IO_R.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & IO_R.Item("tb1_TCD") & " And " & "HCD" & " = " & IO_R.Item("tb1_HCD") & " And " & "KBN" & " = '" & wk_KBN & "'", "")
                    Dim wk_J0108G As Decimal = Refer2("JISY08KF742", "J4509", "NENDO = '" & IO_R.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & IO_R.Item("tb1_TCD") & " And " & "HCD" & " = " & IO_R.Item("tb1_HCD") & " And " & "KBN" & " = '" & wk_KBN & "'", "")
                    Dim wk_J0111 As Decimal = IO_R.Item("tb1_J0111")
                    Dim wk_J0112 As Decimal = IO_R.Item("tb1_J0112")
                    Dim wk_J0115 As Decimal = IO_R.Item("tb1_J0115")
                    Dim wk_J0116 As Decimal = IO_R.Item("tb1_J0116")
                    Dim wk_J0131 As Decimal = IO_R.Item("tb1_J0131")
                    Dim wk_J0132 As Decimal = IO_R.Item("tb1_J0132")
                    Dim wk_J0135 As Decimal = IO_R.Item("tb1_J0135")
                    Dim wk_J0136 As Decimal = IO_R.Item("tb1_J0136")
                    Dim wk_J0141 As Decimal = IO_R.Item("tb1_J0141")
                    Dim wk_J0142 As Decimal = IO_R.Item("tb1_J0142")
                    Dim wk_J0145 As Decimal = IO_R.Item("tb1_J0145")
                    Dim wk_J0146 As Decimal = IO_R.Item("tb1_J0146")
                    Dim wk_J0147 As Decimal = IO_R.Item("tb1_J0147")
                    Dim wk_J0161 As Decimal = IO_R.Item("tb1_J0161")
                    Dim wk_J0162 As Decimal = IO_R.Item("tb1_J0162")
                    Dim wk_J0165 As Decimal = IO_R.Item("tb1_J0165")
                    Dim wk_J0166 As Decimal = IO_R.Item("tb1_J0166")
                    Dim wk_J0171 As Decimal = IO_R.Item("tb1_J0171")
                    Dim wk_J0172 As Decimal = IO_R.Item("tb1_J0172")
                    Dim wk_J0175 As Decimal = IO_R.Item("tb1_J0175")
                    Dim wk_J0176 As Decimal = IO_R.Item("tb1_J0176")
                    Dim wk_J0177 As Decimal = IO_R.Item("tb1_J0177")

                    ' One rate is looked up per row, by the row's year and 区分コード 13. It is written
                    ' to J0001 and scales the J0139 and J0169 results.
                    Dim wk_率 As Decimal = Refer2("基礎率", "率", "年度 = '" & wk_Nendo & "' And 区分コード = 13", "")

                    ' The wk_ names do not always match the column they end up in. wk_J0021,
                    ' wk_J0022, wk_J0041 and wk_J0042 are written to J0038, J0039, J0058 and
                    ' J0059, while the columns J0021, J0022, J0041 and J0042 are refilled from
                    ' JISY08KF742.
                    Dim wk_J0018 As Decimal = wk_J0011 - wk_J0015

                    ' The second value of the first block adds J0017 to J0012 with no scaling,
                    ' unlike the 8/10 pattern used for wk_J0022 and wk_J0042.
                    Dim wk_J0019 As Decimal = wk_J0012 + wk_J0017

                    Dim wk_J0021 As Decimal = wk_J0031 - wk_J0035

                    ' Takes 8/10 of the difference, rounds it to 0 digits with ROUND_DOWN, then
                    ' adds J0037. For example, J0031 = 1500 and J0035 = 500 give wk_J0021 = 1000,
                    ' and the result is 800 + J0037.
                    Dim wk_J0022 As Decimal = _common.Round(wk_J0021 * 8 / 10, 0, enmRoundType.ROUND_DOWN) + wk_J0037

                    Dim wk_J0041 As Decimal = wk_J0051 - wk_J0055

                    ' Same pattern as wk_J0022 for the J0051 block, with J0057 as the addend.
                    Dim wk_J0042 As Decimal = _common.Round(wk_J0041 * 8 / 10, 0, enmRoundType.ROUND_DOWN) + wk_J0057

                    ' In terms of the written columns, J0061 = J0018 + J0028 + J0038 + J0048 +
                    ' J0058, and J0062 below is the same sum over J0019, J0029, J0039, J0049 and
                    ' J0059.
                    Dim wk_J0061 As Decimal = wk_J0018 + wk_J0001F + wk_J0021 + wk_J0048F + wk_J0041

                    Dim wk_J0062 As Decimal = wk_J0019 + wk_J0001G + wk_J0022 + wk_J0048G + wk_J0042

                    ' In the three blocks that follow, the second value is a plain copy of J0072,
                    ' J0092 or J0112, with no scaling or addend.
                    Dim wk_J0078 As Decimal = wk_J0071 - wk_J0075

                    Dim wk_J0079 As Decimal = wk_J0072

                    Dim wk_J0098 As Decimal = wk_J0091 - wk_J0095

                    Dim wk_J0099 As Decimal = wk_J0092

                    Dim wk_J0118 As Decimal = wk_J0111 - wk_J0115

                    Dim wk_J0119 As Decimal = wk_J0112

                    ' J0121 and J0122 follow the J0061/J0062 pattern over J0078, J0088, J0098,
                    ' J0108, J0118 and over J0079 through J0119.
                    Dim wk_J0121 As Decimal = wk_J0078 + wk_J0088F + wk_J0098 + wk_J0108F + wk_J0118

                    Dim wk_J0122 As Decimal = wk_J0079 + wk_J0088G + wk_J0099 + wk_J0108G + wk_J0119

                    Dim wk_J0138 As Decimal = wk_J0131 - wk_J0135

                    ' Rounds the 8/10 part and the rate part separately, whereas J0169 rounds the
                    ' combined factor once, so when fractions are present the two formulas are not
                    ' interchangeable. With wk_J0138 = 1000 and a rate of 0.05, both parts are
                    ' exact: 800 + 50 = 850.
                    Dim wk_J0139 As Decimal = _common.Round(wk_J0138 * 8 / 10, 0, enmRoundType.ROUND_DOWN) + _common.Round(wk_J0138 * wk_率, 0, enmRoundType.ROUND_DOWN)

                    Dim wk_J0148 As Decimal = wk_J0141 - wk_J0145

                    ' Same pattern as J0019: J0147 is added to J0142 unscaled.
                    Dim wk_J0149 As Decimal = wk_J0142 + wk_J0147

                    ' J0151 and J0152 combine the 0138 and 0148 blocks. J0181 and J0182 below do
                    ' the same for the 0168 and 0178 blocks.
                    Dim wk_J0151 As Decimal = wk_J0138 + wk_J0148

                    Dim wk_J0152 As Decimal = wk_J0139 + wk_J0149

                    Dim wk_J0168 As Decimal = wk_J0161 - wk_J0165

                    ' 0.8 + wk_率 applies both parts as one factor. For example, wk_J0168 = 1000
                    ' with a rate of 0.05 gives 1000 × 0.85 = 850 before rounding.
                    Dim wk_J0169 As Decimal = _common.Round(wk_J0168 * (0.8 + wk_率), 0, enmRoundType.ROUND_DOWN)

                    Dim wk_J0178 As Decimal = wk_J0171 - wk_J0175

                    ' Same pattern again: J0177 is added to J0172 unscaled.
                    Dim wk_J0179 As Decimal = wk_J0172 + wk_J0177

                    Dim wk_J0181 As Decimal = wk_J0168 + wk_J0178

                    Dim wk_J0182 As Decimal = wk_J0169 + wk_J0179

                    ' The grand totals add the four subtotal pairs. J0191 is also the divisor for
                    ' J0193.
                    Dim wk_J0191 As Decimal = wk_J0061 + wk_J0121 + wk_J0151 + wk_J0181

                    Dim wk_J0192 As Decimal = wk_J0062 + wk_J0122 + wk_J0152 + wk_J0182


                    ' SQLSTRING is reused and rebuilt for each row, since the SELECT has already
                    ' been executed. None of the columns read as inputs is among those written
                    ' here, so rerunning over unchanged source and lookup data rewrites the same
                    ' values.
                    SQLSTRING = "UPDATE JISY08K7 SET "
                    SQLSTRING += " J0001 =  " & wk_率
                    ' & binds more loosely than -, so the whole subtraction is done before
                    ' concatenation. For example, 100 - 10 - 20 - 5 writes 65. The J0033, J0053
                    ' and later "3" columns use the same four-term form.
                    SQLSTRING += ",J0013 =  " & wk_J0011 - wk_J0012 - wk_J0015 - wk_J0016
                    SQLSTRING += ",J0018 =  " & wk_J0018
                    SQLSTRING += ",J0019 =  " & wk_J0019
                    ' J0021 to J0027 (skipping J0024) are copied straight from J1501 to J1506 of
                    ' the matching JISY08KF742 row, with one lookup each.
                    SQLSTRING += ",J0021 =  " & Refer2("JISY08KF742", "J1501", "NENDO = '" & IO_R.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & IO_R.Item("tb1_TCD") & " And " & "HCD" & " = " & IO_R.Item("tb1_HCD") & " And " & "KBN" & " = '" & wk_KBN & "'", "")
                    SQLSTRING += ",J0022 =  " & Refer2("JISY08KF742", "J1502", "NENDO = '" & IO_R.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & IO_R.Item("tb1_TCD") & " And " & "HCD" & " = " & IO_R.Item("tb1_HCD") & " And " & "KBN" & " = '" & wk_KBN & "'", "")
                    SQLSTRING += ",J0023 =  " & Refer2("JISY08KF742", "J1503", "NENDO = '" & IO_R.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & IO_R.Item("tb1_TCD") & " And " & "HCD" & " = " & IO_R.Item("tb1_HCD") & " And " & "KBN" & " = '" & wk_KBN & "'", "")
                    SQLSTRING += ",J0025 =  " & Refer2("JISY08KF742", "J1504", "NENDO = '" & IO_R.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & IO_R.Item("tb1_TCD") & " And " & "HCD" & " = " & IO_R.Item("tb1_HCD") & " And " & "KBN" & " = '" & wk_KBN & "'", "")
                    SQLSTRING += ",J0026 =  " & Refer2("JISY08KF742", "J1505", "NENDO = '" & IO_R.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & IO_R.Item("tb1_TCD") & " And " & "HCD" & " = " & IO_R.Item("tb1_HCD") & " And " & "KBN" & " = '" & wk_KBN & "'", "")
                    SQLSTRING += ",J0027 =  " & Refer2("JISY08KF742", "J1506", "NENDO = '" & IO_R.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & IO_R.Item("tb1_TCD") & " And " & "HCD" & " = " & IO_R.Item("tb1_HCD") & " And " & "KBN" & " = '" & wk_KBN & "'", "")
                    SQLSTRING += ",J0028 =  " & wk_J0001F
                    SQLSTRING += ",J0029 =  " & wk_J0001G
                    SQLSTRING += ",J0033 =  " & wk_J0031 - wk_J0032 - wk_J0035 - wk_J0036
                    SQLSTRING += ",J0038 =  " & wk_J0021
                    SQLSTRING += ",J0039 =  " & wk_J0022
                    ' J0041 to J0047 (skipping J0044) come from J2501 to J2506 in the same way.
                    SQLSTRING += ",J0041 =  " & Refer2("JISY08KF742", "J2501", "NENDO = '" & IO_R.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & IO_R.Item("tb1_TCD") & " And " & "HCD" & " = " & IO_R.Item("tb1_HCD") & " And " & "KBN" & " = '" & wk_KBN & "'", "")
                    SQLSTRING += ",J0042 =  " & Refer2("JISY08KF742", "J2502", "NENDO = '" & IO_R.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & IO_R.Item("tb1_TCD") & " And " & "HCD" & " = " & IO_R.Item("tb1_HCD") & " And " & "KBN" & " = '" & wk_KBN & "'", "")
                    SQLSTRING += ",J0043 =  " & Refer2("JISY08KF742", "J2503", "NENDO = '" & IO_R.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & IO_R.Item("tb1_TCD") & " And " & "HCD" & " = " & IO_R.Item("tb1_HCD") & " And " & "KBN" & " = '" & wk_KBN & "'", "")
                    SQLSTRING += ",J0045 =  " & Refer2("JISY08KF742", "J2504", "NENDO = '" & IO_R.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & IO_R.Item("tb1_TCD") & " And " & "HCD" & " = " & IO_R.Item("tb1_HCD") & " And " & "KBN" & " = '" & wk_KBN & "'", "")
                    SQLSTRING += ",J0046 =  " & Refer2("JISY08KF742", "J2505", "NENDO = '" & IO_R.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & IO_R.Item("tb1_TCD") & " And " & "HCD" & " = " & IO_R.Item("tb1_HCD") & " And " & "KBN" & " = '" & wk_KBN & "'", "")
                    SQLSTRING += ",J0047 =  " & Refer2("JISY08KF742", "J2506", "NENDO = '" & IO_R.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & IO_R.Item("tb1_TCD") & " And " & "HCD" & " = " & IO_R.Item("tb1_HCD") & " And " & "KBN" & " = '" & wk_KBN & "'", "")
                    SQLSTRING += ",J0048 =  " & wk_J0048F
                    SQLSTRING += ",J0049 =  " & wk_J0048G
                    SQLSTRING += ",J0053 =  " & wk_J0051 - wk_J0052 - wk_J0055 - wk_J0056
                    SQLSTRING += ",J0058 =  " & wk_J0041
                    SQLSTRING += ",J0059 =  " & wk_J0042
                    SQLSTRING += ",J0061 =  " & wk_J0061
                    SQLSTRING += ",J0062 =  " & wk_J0062
                    ' J0063 and J0123 are reset to 0 on every update.
                    SQLSTRING += ",J0063 =  " & 0
                    SQLSTRING += ",J0073 =  " & wk_J0071 - wk_J0072 - wk_J0075 - wk_J0076
                    SQLSTRING += ",J0078 =  " & wk_J0078
                    SQLSTRING += ",J0079 =  " & wk_J0079
                    ' J0081 to J0086 come from J3501 to J3505 only. This block has no 06 column.
                    SQLSTRING += ",J0081 =  " & Refer2("JISY08KF742", "J3501", "NENDO = '" & IO_R.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & IO_R.Item("tb1_TCD") & " And " & "HCD" & " = " & IO_R.Item("tb1_HCD") & " And " & "KBN" & " = '" & wk_KBN & "'", "")
                    SQLSTRING += ",J0082 =  " & Refer2("JISY08KF742", "J3502", "NENDO = '" & IO_R.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & IO_R.Item("tb1_TCD") & " And " & "HCD" & " = " & IO_R.Item("tb1_HCD") & " And " & "KBN" & " = '" & wk_KBN & "'", "")
                    SQLSTRING += ",J0083 =  " & Refer2("JISY08KF742", "J3503", "NENDO = '" & IO_R.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & IO_R.Item("tb1_TCD") & " And " & "HCD" & " = " & IO_R.Item("tb1_HCD") & " And " & "KBN" & " = '" & wk_KBN & "'", "")
                    SQLSTRING += ",J0085 =  " & Refer2("JISY08KF742", "J3504", "NENDO = '" & IO_R.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & IO_R.Item("tb1_TCD") & " And " & "HCD" & " = " & IO_R.Item("tb1_HCD") & " And " & "KBN" & " = '" & wk_KBN & "'", "")
                    SQLSTRING += ",J0086 =  " & Refer2("JISY08KF742", "J3505", "NENDO = '" & IO_R.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & IO_R.Item("tb1_TCD") & " And " & "HCD" & " = " & IO_R.Item("tb1_HCD") & " And " & "KBN" & " = '" & wk_KBN & "'", "")
                    SQLSTRING += ",J0088 =  " & wk_J0088F
                    SQLSTRING += ",J0089 =  " & wk_J0088G
                    SQLSTRING += ",J0093 =  " & wk_J0091 - wk_J0092 - wk_J0095 - wk_J0096
                    SQLSTRING += ",J0098 =  " & wk_J0098
                    SQLSTRING += ",J0099 =  " & wk_J0099
                    ' J0101 to J0106 come from J4501 to J4505, matching the layout of the J35xx
                    ' block.
                    SQLSTRING += ",J0101 =  " & Refer2("JISY08KF742", "J4501", "NENDO = '" & IO_R.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & IO_R.Item("tb1_TCD") & " And " & "HCD" & " = " & IO_R.Item("tb1_HCD") & " And " & "KBN" & " = '" & wk_KBN & "'", "")
                    SQLSTRING += ",J0102 =  " & Refer2("JISY08KF742", "J4502", "NENDO = '" & IO_R.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & IO_R.Item("tb1_TCD") & " And " & "HCD" & " = " & IO_R.Item("tb1_HCD") & " And " & "KBN" & " = '" & wk_KBN & "'", "")
                    SQLSTRING += ",J0103 =  " & Refer2("JISY08KF742", "J4503", "NENDO = '" & IO_R.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & IO_R.Item("tb1_TCD") & " And " & "HCD" & " = " & IO_R.Item("tb1_HCD") & " And " & "KBN" & " = '" & wk_KBN & "'", "")
                    SQLSTRING += ",J0105 =  " & Refer2("JISY08KF742", "J4504", "NENDO = '" & IO_R.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & IO_R.Item("tb1_TCD") & " And " & "HCD" & " = " & IO_R.Item("tb1_HCD") & " And " & "KBN" & " = '" & wk_KBN & "'", "")
                    SQLSTRING += ",J0106 =  " & Refer2("JISY08KF742", "J4505", "NENDO = '" & IO_R.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & IO_R.Item("tb1_TCD") & " And " & "HCD" & " = " & IO_R.Item("tb1_HCD") & " And " & "KBN" & " = '" & wk_KBN & "'", "")
                    SQLSTRING += ",J0108 =  " & wk_J0108F
                    SQLSTRING += ",J0109 =  " & wk_J0108G
                    SQLSTRING += ",J0113 =  " & wk_J0111 - wk_J0112 - wk_J0115 - wk_J0116
                    SQLSTRING += ",J0118 =  " & wk_J0118
                    SQLSTRING += ",J0119 =  " & wk_J0119
                    SQLSTRING += ",J0121 =  " & wk_J0121
                    SQLSTRING += ",J0122 =  " & wk_J0122
                    SQLSTRING += ",J0123 =  " & 0
                    SQLSTRING += ",J0133 =  " & wk_J0131 - wk_J0132 - wk_J0135 - wk_J0136
                    SQLSTRING += ",J0138 =  " & wk_J0138
                    SQLSTRING += ",J0139 =  " & wk_J0139
                    SQLSTRING += ",J0143 =  " & wk_J0141 - wk_J0142 - wk_J0145 - wk_J0146
                    SQLSTRING += ",J0148 =  " & wk_J0148
                    SQLSTRING += ",J0149 =  " & wk_J0149
                    SQLSTRING += ",J0151 =  " & wk_J0151
                    SQLSTRING += ",J0152 =  " & wk_J0152
                    SQLSTRING += ",J0163 =  " & wk_J0161 - wk_J0162 - wk_J0165 - wk_J0166
                    SQLSTRING += ",J0168 =  " & wk_J0168
                    SQLSTRING += ",J0169 =  " & wk_J0169
                    SQLSTRING += ",J0173 =  " & wk_J0171 - wk_J0172 - wk_J0175 - wk_J0176
                    SQLSTRING += ",J0178 =  " & wk_J0178
                    SQLSTRING += ",J0179 =  " & wk_J0179
                    SQLSTRING += ",J0181 =  " & wk_J0181
                    SQLSTRING += ",J0182 =  " & wk_J0182
                    SQLSTRING += ",J0191 =  " & wk_J0191
                    SQLSTRING += ",J0192 =  " & wk_J0192
                    ' The ratio is taken to 8 decimals with ROUND_OFF, and a zero J0191 writes 0
                    ' instead of dividing. For example, J0192 = 850 and J0191 = 1000 write 0.85.
                    SQLSTRING += ",J0193 =  " & If(wk_J0191 = 0, 0, _common.Round(wk_J0192 / wk_J0191, 8, enmRoundType.ROUND_OFF))

                    ' PKSEQ is the only key, so each UPDATE touches only the row just read.
                    SQLSTRING += " where PKSEQ = " & IO_R.Item("tb1_PKSEQ") & ";"
                    ' Runs once per row before the reader advances. An exception here ends the
                    ' loop, and later rows are not processed.
                    _database.ExecuteSql(SQLSTRING)

                End While
            End If

            ' Reached only after every matched row was updated, or when none matched.
            ret = True

        Catch ex As Exception
            ' Prefixes the method name to the message and keeps the original exception as
            ' InnerException.
            Throw New Exception("J070414更 " & ex.Message, ex)
        Finally
            ' Runs on success and on failure alike, so the reader is disposed even when an UPDATE
            ' throws mid-loop.
            If IO_R IsNot Nothing Then
                IO_R.Dispose()
            End If
        End Try

        Return ret
    End Function

End Class
