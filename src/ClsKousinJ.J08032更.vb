' Recalculates derived amounts for the JISY08B rows of one fiscal year and prefecture, then writes
' each row's results back to that row with its own UPDATE. J08032更 first selects the rows, limited
' to one insurer or to insurers flagged in 保険者マスタ depending on gikbn1. For each row it reads the
' raw amounts, fetches more amounts from JISY08F212 and a rate from 基礎率 through Refer2, and
' computes the subtotals in memory. It then builds an UPDATE keyed by PKSEQ. FiscalYear,
' PrefectureNumber, InsurerNumber, _database and _common are members of the class that must be set
' before the call.
Partial Public Class ClsKousinJ
    '*******************************************************************************
    '予定
    Public Function J08032更(gikbn1 As Integer) As Boolean
        ' Declared outside the Try so the Finally block can dispose the reader even when the query
        ' or a row update throws.
        Dim dr As Odbc.OdbcDataReader = Nothing
        ' Becomes True only after every selected row has been updated; a failure surfaces as an
        ' exception rather than as a False return.
        Dim ret As Boolean = False
        Dim strs1 As String

        ' Each selected column gets a tb1_ alias, and the loop below reads values by these alias
        ' names, so renaming an alias here means renaming the matching dr(...) lookup.
        strs1 = "select "
        strs1 = strs1 & " tb1.PKSEQ as tb1_PKSEQ"
        strs1 = strs1 & ",tb1.NENDO as tb1_NENDO"
        strs1 = strs1 & ",tb1.TUKI as tb1_TUKI"
        strs1 = strs1 & ",tb1.TCD as tb1_TCD"
        strs1 = strs1 & ",tb1.HCD as tb1_HCD"
        strs1 = strs1 & ",tb1.DIV as tb1_DIV"
        strs1 = strs1 & ",tb1.CHKKEY as tb1_CHKKEY"
        strs1 = strs1 & ",tb1.J0001 as tb1_J0001"
        strs1 = strs1 & ",tb1.J0011 as tb1_J0011"
        strs1 = strs1 & ",tb1.J0012 as tb1_J0012"
        strs1 = strs1 & ",tb1.J0013 as tb1_J0013"
        strs1 = strs1 & ",tb1.J0015 as tb1_J0015"
        strs1 = strs1 & ",tb1.J0016 as tb1_J0016"
        strs1 = strs1 & ",tb1.J0017 as tb1_J0017"
        strs1 = strs1 & ",tb1.J0018 as tb1_J0018"
        strs1 = strs1 & ",tb1.J0019 as tb1_J0019"
        strs1 = strs1 & ",tb1.J0021 as tb1_J0021"
        strs1 = strs1 & ",tb1.J0022 as tb1_J0022"
        strs1 = strs1 & ",tb1.J0023 as tb1_J0023"
        strs1 = strs1 & ",tb1.J0025 as tb1_J0025"
        strs1 = strs1 & ",tb1.J0026 as tb1_J0026"
        strs1 = strs1 & ",tb1.J0027 as tb1_J0027"
        strs1 = strs1 & ",tb1.J0028 as tb1_J0028"
        strs1 = strs1 & ",tb1.J0029 as tb1_J0029"
        strs1 = strs1 & ",tb1.J0031 as tb1_J0031"
        strs1 = strs1 & ",tb1.J0032 as tb1_J0032"
        strs1 = strs1 & ",tb1.J0033 as tb1_J0033"
        strs1 = strs1 & ",tb1.J0035 as tb1_J0035"
        strs1 = strs1 & ",tb1.J0036 as tb1_J0036"
        strs1 = strs1 & ",tb1.J0037 as tb1_J0037"
        strs1 = strs1 & ",tb1.J0038 as tb1_J0038"
        strs1 = strs1 & ",tb1.J0039 as tb1_J0039"
        strs1 = strs1 & ",tb1.J0041 as tb1_J0041"
        strs1 = strs1 & ",tb1.J0042 as tb1_J0042"
        strs1 = strs1 & ",tb1.J0043 as tb1_J0043"
        strs1 = strs1 & ",tb1.J0045 as tb1_J0045"
        strs1 = strs1 & ",tb1.J0046 as tb1_J0046"
        strs1 = strs1 & ",tb1.J0047 as tb1_J0047"
        strs1 = strs1 & ",tb1.J0048 as tb1_J0048"
        strs1 = strs1 & ",tb1.J0049 as tb1_J0049"
        strs1 = strs1 & ",tb1.J0051 as tb1_J0051"
        strs1 = strs1 & ",tb1.J0052 as tb1_J0052"
        strs1 = strs1 & ",tb1.J0053 as tb1_J0053"
        strs1 = strs1 & ",tb1.J0055 as tb1_J0055"
        strs1 = strs1 & ",tb1.J0056 as tb1_J0056"
        strs1 = strs1 & ",tb1.J0057 as tb1_J0057"
        strs1 = strs1 & ",tb1.J0058 as tb1_J0058"
        strs1 = strs1 & ",tb1.J0059 as tb1_J0059"
        strs1 = strs1 & ",tb1.J0061 as tb1_J0061"
        strs1 = strs1 & ",tb1.J0062 as tb1_J0062"
        strs1 = strs1 & ",tb1.J0071 as tb1_J0071"
        strs1 = strs1 & ",tb1.J0072 as tb1_J0072"
        strs1 = strs1 & ",tb1.J0073 as tb1_J0073"
        strs1 = strs1 & ",tb1.J0075 as tb1_J0075"
        strs1 = strs1 & ",tb1.J0076 as tb1_J0076"
        strs1 = strs1 & ",tb1.J0078 as tb1_J0078"
        strs1 = strs1 & ",tb1.J0079 as tb1_J0079"
        strs1 = strs1 & ",tb1.J0081 as tb1_J0081"
        strs1 = strs1 & ",tb1.J0082 as tb1_J0082"
        strs1 = strs1 & ",tb1.J0083 as tb1_J0083"
        strs1 = strs1 & ",tb1.J0085 as tb1_J0085"
        strs1 = strs1 & ",tb1.J0086 as tb1_J0086"
        strs1 = strs1 & ",tb1.J0088 as tb1_J0088"
        strs1 = strs1 & ",tb1.J0089 as tb1_J0089"
        strs1 = strs1 & ",tb1.J0091 as tb1_J0091"
        strs1 = strs1 & ",tb1.J0092 as tb1_J0092"
        strs1 = strs1 & ",tb1.J0093 as tb1_J0093"
        strs1 = strs1 & ",tb1.J0095 as tb1_J0095"
        strs1 = strs1 & ",tb1.J0096 as tb1_J0096"
        strs1 = strs1 & ",tb1.J0098 as tb1_J0098"
        strs1 = strs1 & ",tb1.J0099 as tb1_J0099"
        strs1 = strs1 & ",tb1.J0101 as tb1_J0101"
        strs1 = strs1 & ",tb1.J0102 as tb1_J0102"
        strs1 = strs1 & ",tb1.J0103 as tb1_J0103"
        strs1 = strs1 & ",tb1.J0105 as tb1_J0105"
        strs1 = strs1 & ",tb1.J0106 as tb1_J0106"
        strs1 = strs1 & ",tb1.J0108 as tb1_J0108"
        strs1 = strs1 & ",tb1.J0109 as tb1_J0109"
        strs1 = strs1 & ",tb1.J0111 as tb1_J0111"
        strs1 = strs1 & ",tb1.J0112 as tb1_J0112"
        strs1 = strs1 & ",tb1.J0113 as tb1_J0113"
        strs1 = strs1 & ",tb1.J0115 as tb1_J0115"
        strs1 = strs1 & ",tb1.J0116 as tb1_J0116"
        strs1 = strs1 & ",tb1.J0118 as tb1_J0118"
        strs1 = strs1 & ",tb1.J0119 as tb1_J0119"
        strs1 = strs1 & ",tb1.J0121 as tb1_J0121"
        strs1 = strs1 & ",tb1.J0122 as tb1_J0122"
        strs1 = strs1 & ",tb1.J0131 as tb1_J0131"
        strs1 = strs1 & ",tb1.J0132 as tb1_J0132"
        strs1 = strs1 & ",tb1.J0133 as tb1_J0133"
        strs1 = strs1 & ",tb1.J0135 as tb1_J0135"
        strs1 = strs1 & ",tb1.J0136 as tb1_J0136"
        strs1 = strs1 & ",tb1.J0137 as tb1_J0137"
        strs1 = strs1 & ",tb1.J0138 as tb1_J0138"
        strs1 = strs1 & ",tb1.J0139 as tb1_J0139"
        strs1 = strs1 & ",tb1.J0141 as tb1_J0141"
        strs1 = strs1 & ",tb1.J0142 as tb1_J0142"
        strs1 = strs1 & ",tb1.J0143 as tb1_J0143"
        strs1 = strs1 & ",tb1.J0145 as tb1_J0145"
        strs1 = strs1 & ",tb1.J0146 as tb1_J0146"
        strs1 = strs1 & ",tb1.J0147 as tb1_J0147"
        strs1 = strs1 & ",tb1.J0148 as tb1_J0148"
        strs1 = strs1 & ",tb1.J0149 as tb1_J0149"
        strs1 = strs1 & ",tb1.J0151 as tb1_J0151"
        strs1 = strs1 & ",tb1.J0152 as tb1_J0152"
        strs1 = strs1 & ",tb1.J0161 as tb1_J0161"
        strs1 = strs1 & ",tb1.J0162 as tb1_J0162"
        strs1 = strs1 & ",tb1.J0163 as tb1_J0163"
        strs1 = strs1 & ",tb1.J0165 as tb1_J0165"
        strs1 = strs1 & ",tb1.J0166 as tb1_J0166"
        strs1 = strs1 & ",tb1.J0167 as tb1_J0167"
        strs1 = strs1 & ",tb1.J0168 as tb1_J0168"
        strs1 = strs1 & ",tb1.J0169 as tb1_J0169"
        strs1 = strs1 & ",tb1.J0171 as tb1_J0171"
        strs1 = strs1 & ",tb1.J0172 as tb1_J0172"
        strs1 = strs1 & ",tb1.J0173 as tb1_J0173"
        strs1 = strs1 & ",tb1.J0175 as tb1_J0175"
        strs1 = strs1 & ",tb1.J0176 as tb1_J0176"
        strs1 = strs1 & ",tb1.J0177 as tb1_J0177"
        strs1 = strs1 & ",tb1.J0178 as tb1_J0178"
        strs1 = strs1 & ",tb1.J0179 as tb1_J0179"
        strs1 = strs1 & ",tb1.J0181 as tb1_J0181"
        strs1 = strs1 & ",tb1.J0182 as tb1_J0182"
        strs1 = strs1 & ",tb1.J0191 as tb1_J0191"
        strs1 = strs1 & ",tb1.J0192 as tb1_J0192"
        strs1 = strs1 & ",tb1.J0193 as tb1_J0193"
        strs1 = strs1 & " from JISY08B as tb1"
        ' FiscalYear is compared as quoted text, while PrefectureNumber and InsurerNumber are
        ' inserted as bare numbers.
        strs1 = strs1 & "  where tb1.NENDO =  '" & FiscalYear & "' "
        strs1 = strs1 & " and  tb1.TCD =  " & PrefectureNumber.ToString() & " "
        strs1 = strs1 & " and  ((tb1.HCD =  " & InsurerNumber.ToString() & " "
        ' gikbn1 picks the row set inside SQL. With 0, only rows whose HCD equals InsurerNumber
        ' match. With 1, only rows whose insurer has SEL = 1 in 保険者マスタ for the same TCD and HCD
        ' match. With any other value, both branches are false and no rows are selected.
        strs1 = strs1 & " and   " & gikbn1.ToString() & " = 0) or ( (select SEL from 保険者マスタ"
        ' When 保険者マスタ has no row for the TCD/HCD pair, the scalar subquery yields NULL, the
        ' comparison is not true, and the row is left out in mode 1.
        strs1 = strs1 & " where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString() & "= 1))"
        ' The HCD range applies in both modes, so in mode 0 an InsurerNumber outside 300 to 887
        ' selects nothing.
        strs1 = strs1 & " and  tb1.HCD between 300 and 887 "
        Try
            dr = _database.ExecuteSql2(strs1)
            ' With no matching rows the loop is skipped and the method still returns True without
            ' writing anything.
            If dr.HasRows Then
                Do While dr.Read
                    ' The reader returns Object values that are implicitly converted to the
                    ' declared types. A NULL in any of these columns makes the conversion throw,
                    ' and the Catch below reports it.
                    Dim tb1_NENDO As Date = dr("tb1_NENDO")
                    Dim tb1_J0011 As Decimal = dr("tb1_J0011")
                    Dim tb1_J0012 As Decimal = dr("tb1_J0012")
                    Dim tb1_J0015 As Decimal = dr("tb1_J0015")
                    Dim tb1_J0016 As Decimal = dr("tb1_J0016")
                    Dim tb1_J0017 As Decimal = dr("tb1_J0017")
                    ' Each JISY08F212 lookup is a separate Refer2 call, keyed by the current row's
                    ' NENDO, TCD and HCD taken straight from the reader. Every row therefore
                    ' issues several extra queries, and the result is converted to Decimal.
                    Dim tb1_J1508 As Decimal = Refer2("JISY08F212", "J1508", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim tb1_J1509 As Decimal = Refer2("JISY08F212", "J1509", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim tb1_J0031 As Decimal = dr("tb1_J0031")
                    Dim tb1_J0032 As Decimal = dr("tb1_J0032")
                    Dim tb1_J0035 As Decimal = dr("tb1_J0035")
                    Dim tb1_J0036 As Decimal = dr("tb1_J0036")
                    Dim tb1_J0037 As Decimal = dr("tb1_J0037")
                    Dim tb1_J2508 As Decimal = Refer2("JISY08F212", "J2508", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim tb1_J2509 As Decimal = Refer2("JISY08F212", "J2509", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim tb1_J0051 As Decimal = dr("tb1_J0051")
                    Dim tb1_J0052 As Decimal = dr("tb1_J0052")
                    Dim tb1_J0055 As Decimal = dr("tb1_J0055")
                    Dim tb1_J0056 As Decimal = dr("tb1_J0056")
                    Dim tb1_J0057 As Decimal = dr("tb1_J0057")
                    Dim tb1_J0071 As Decimal = dr("tb1_J0071")
                    Dim tb1_J0072 As Decimal = dr("tb1_J0072")
                    Dim tb1_J0075 As Decimal = dr("tb1_J0075")
                    Dim tb1_J0076 As Decimal = dr("tb1_J0076")
                    Dim tb1_J3508 As Decimal = Refer2("JISY08F212", "J3508", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim tb1_J3509 As Decimal = Refer2("JISY08F212", "J3509", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim tb1_J0091 As Decimal = dr("tb1_J0091")
                    Dim tb1_J0092 As Decimal = dr("tb1_J0092")
                    Dim tb1_J0095 As Decimal = dr("tb1_J0095")
                    Dim tb1_J0096 As Decimal = dr("tb1_J0096")
                    Dim tb1_J4508 As Decimal = Refer2("JISY08F212", "J4508", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim tb1_J4509 As Decimal = Refer2("JISY08F212", "J4509", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim tb1_J0111 As Decimal = dr("tb1_J0111")
                    Dim tb1_J0112 As Decimal = dr("tb1_J0112")
                    Dim tb1_J0115 As Decimal = dr("tb1_J0115")
                    Dim tb1_J0116 As Decimal = dr("tb1_J0116")
                    Dim tb1_J0131 As Decimal = dr("tb1_J0131")
                    Dim tb1_J0132 As Decimal = dr("tb1_J0132")
                    Dim tb1_J0135 As Decimal = dr("tb1_J0135")
                    Dim tb1_J0136 As Decimal = dr("tb1_J0136")
                    Dim tb1_J0141 As Decimal = dr("tb1_J0141")
                    Dim tb1_J0142 As Decimal = dr("tb1_J0142")
                    Dim tb1_J0145 As Decimal = dr("tb1_J0145")
                    Dim tb1_J0146 As Decimal = dr("tb1_J0146")
                    Dim tb1_J0147 As Decimal = dr("tb1_J0147")
                    Dim tb1_J0161 As Decimal = dr("tb1_J0161")
                    Dim tb1_J0162 As Decimal = dr("tb1_J0162")
                    Dim tb1_J0165 As Decimal = dr("tb1_J0165")
                    Dim tb1_J0166 As Decimal = dr("tb1_J0166")
                    Dim tb1_J0171 As Decimal = dr("tb1_J0171")
                    Dim tb1_J0172 As Decimal = dr("tb1_J0172")
                    Dim tb1_J0175 As Decimal = dr("tb1_J0175")
                    Dim tb1_J0176 As Decimal = dr("tb1_J0176")
                    Dim tb1_J0177 As Decimal = dr("tb1_J0177")
                    ' The rate comes from 基礎率 for this row's year with 区分コード = 13 and is rounded
                    ' to 8 places in ROUND_OFF mode. Here the year text is the string form of the
                    ' Date local, not the raw reader value used in the JISY08F212 conditions. The
                    ' rate feeds J2510 and J3512 and is stored in J0001.
                    Dim 調整済み率_控除前診療報酬 As Decimal = _common.Round(Refer2("基礎率", "率", "年度 = '" & tb1_NENDO & "' And 区分コード = 13", ""), 8, enmRoundType.ROUND_OFF)
                    ' The tb1_J... locals in this block are computed values, not reads. Several of
                    ' them are written to columns with different numbers in the UPDATE below, so
                    ' the local name does not always match the target column.
                    Dim tb1_J0018 As Decimal = tb1_J0011 - tb1_J0015 '64
                    Dim tb1_J0019 As Decimal = tb1_J0012 + tb1_J0017 '65
                    Dim tb1_J0038 As Decimal = tb1_J0031 - tb1_J0035 '69
                    ' 80 percent of the difference is cut to a whole number in ROUND_DOWN mode
                    ' before J0037 is added. For example, J0038 = 1003 and J0037 = 5 give 802.4,
                    ' cut to 802, plus 5, which is 807.
                    Dim tb1_J3510 As Decimal = (_common.Round(tb1_J0038 * 8 / 10, 0, enmRoundType.ROUND_DOWN)) + tb1_J0037 '70 ．．．
                    Dim tb1_J0058 As Decimal = tb1_J0051 - tb1_J0055 '72
                    Dim tb1_J3511 As Decimal = (_common.Round(tb1_J0058 * 8 / 10, 0, enmRoundType.ROUND_DOWN)) + tb1_J0057 '73 ．．．
                    ' Both this total and the next mix values from JISY08B with the JISY08F212
                    ' amounts fetched above, so they depend on those lookups matching this row's
                    ' keys.
                    Dim tb1_J0061 As Decimal = tb1_J0018 + tb1_J1508 + tb1_J0038 + tb1_J2508 + tb1_J0058 '66+1508+69+2508+72
                    Dim tb1_J0062 As Decimal = tb1_J0019 + tb1_J1509 + tb1_J3510 + tb1_J2509 + tb1_J3511 '67+1509+70+2509+73
                    Dim tb1_J0078 As Decimal = tb1_J0071 - tb1_J0075 '79
                    Dim tb1_J0079 As Decimal = tb1_J0072 '80
                    Dim tb1_J0098 As Decimal = tb1_J0091 - tb1_J0095 '83
                    Dim tb1_J0099 As Decimal = tb1_J0092 '84
                    Dim tb1_J0118 As Decimal = tb1_J0111 - tb1_J0115 '87
                    Dim tb1_J0119 As Decimal = tb1_J0112 '88
                    Dim tb1_J0121 As Decimal = tb1_J0078 + tb1_J3508 + tb1_J0098 + tb1_J4508 + tb1_J0118 '79+3508+83+4508+87
                    Dim tb1_J0122 As Decimal = tb1_J0079 + tb1_J3509 + tb1_J0099 + tb1_J4509 + tb1_J0119 '80+3509+84+4509+88
                    Dim tb1_J0138 As Decimal = tb1_J0131 - tb1_J0135 '89
                    ' The 80 percent part and the rate part are each cut to a whole number
                    ' separately and then added. For example, J0138 = 1000 and a rate of 0.05 give
                    ' 800 + 50 = 850.
                    Dim tb1_J2510 As Decimal = _common.Round(tb1_J0138 * 8 / 10, 0, enmRoundType.ROUND_DOWN) + _common.Round(tb1_J0138 * 調整済み率_控除前診療報酬, 0, enmRoundType.ROUND_DOWN) '90 ．．．
                    Dim tb1_J0143 As Decimal = tb1_J0141 - tb1_J0145 '92
                    Dim tb1_J2511 As Decimal = tb1_J0142 + tb1_J0147 '93 ．．．
                    Dim tb1_J0148 As Decimal = tb1_J0138 + tb1_J0143 '89+92
                    Dim tb1_J0149 As Decimal = tb1_J2510 + tb1_J2511 '90+93
                    Dim tb1_J0163 As Decimal = tb1_J0161 - tb1_J0165 '94
                    ' Unlike J2510, the rate is added to 0.8 before a single cut, so the results
                    ' can differ. For example, J0163 = 9 with a rate of 0.1 gives 8 here but 7
                    ' with J2510's separate cuts. 0.8 is a Double literal, so this product is
                    ' evaluated in Double rather than Decimal.
                    Dim tb1_J3512 As Decimal = _common.Round(tb1_J0163 * (0.8 + 調整済み率_控除前診療報酬), 0, enmRoundType.ROUND_DOWN) '95 ．．．
                    Dim tb1_J0173 As Decimal = tb1_J0171 - tb1_J0175 '97
                    Dim tb1_J3513 As Decimal = tb1_J0172 + tb1_J0177 '98 ．．．
                    Dim tb1_J0168 As Decimal = tb1_J0163 + tb1_J0173 '94+97
                    Dim tb1_J0169 As Decimal = tb1_J3512 + tb1_J3513 '95+98

                    ' The grand totals combine the four subtotal pairs above. J0193 further down
                    ' is derived from these two values.
                    Dim tb1_J0191 As Decimal = tb1_J0061 + tb1_J0121 + tb1_J0148 + tb1_J0168 '66+75+89+94+97
                    Dim tb1_J0192 As Decimal = tb1_J0062 + tb1_J0122 + tb1_J0149 + tb1_J0169 '67+76+90+95+98
                    Dim straq As String
                    straq = "UPDATE JISY08B SET "
                    ' Decimal values are turned into SQL text by string conversion under the
                    ' current culture. The statement relies on that text being a valid numeric
                    ' literal for the database.
                    straq = straq & " J0001 =  " & 調整済み率_控除前診療報酬
                    ' In VB, subtraction binds tighter than &, so the four-term difference is
                    ' computed before it is appended. For example, 100, 10, 20 and 5 give 65.
                    straq = straq & ",J0013 =  " & tb1_J0011 - tb1_J0012 - tb1_J0015 - tb1_J0016
                    straq = straq & ",J0018 =  " & tb1_J0018
                    straq = straq & ",J0019 =  " & tb1_J0019
                    ' J1501 to J1503 go to J0021 to J0023, and J1504 to J1506 go to J0025 to
                    ' J0027. These values are fetched only for writing and take part in no
                    ' calculation.
                    straq = straq & ",J0021 =  " & Refer2("JISY08F212", "J1501", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    straq = straq & ",J0022 =  " & Refer2("JISY08F212", "J1502", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    straq = straq & ",J0023 =  " & Refer2("JISY08F212", "J1503", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    straq = straq & ",J0025 =  " & Refer2("JISY08F212", "J1504", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    straq = straq & ",J0026 =  " & Refer2("JISY08F212", "J1505", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    straq = straq & ",J0027 =  " & Refer2("JISY08F212", "J1506", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    ' J0028 and J0029 store the same JISY08F212 values that were already added
                    ' into J0061 and J0062, so the stored parts and the stored total stay
                    ' consistent.
                    straq = straq & ",J0028 =  " & tb1_J1508
                    straq = straq & ",J0029 =  " & tb1_J1509
                    straq = straq & ",J0033 =  " & tb1_J0031 - tb1_J0032 - tb1_J0035 - tb1_J0036
                    straq = straq & ",J0038 =  " & tb1_J0038
                    straq = straq & ",J0039 =  " & tb1_J3510
                    straq = straq & ",J0041 =  " & Refer2("JISY08F212", "J2501", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    straq = straq & ",J0042 =  " & Refer2("JISY08F212", "J2502", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    straq = straq & ",J0043 =  " & Refer2("JISY08F212", "J2503", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    straq = straq & ",J0045 =  " & Refer2("JISY08F212", "J2504", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    straq = straq & ",J0046 =  " & Refer2("JISY08F212", "J2505", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    straq = straq & ",J0047 =  " & Refer2("JISY08F212", "J2506", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    straq = straq & ",J0048 =  " & tb1_J2508
                    straq = straq & ",J0049 =  " & tb1_J2509
                    straq = straq & ",J0053 =  " & tb1_J0051 - tb1_J0052 - tb1_J0055 - tb1_J0056
                    straq = straq & ",J0058 =  " & tb1_J0058
                    straq = straq & ",J0059 =  " & tb1_J3511
                    straq = straq & ",J0061 =  " & tb1_J0061
                    straq = straq & ",J0062 =  " & tb1_J0062
                    straq = straq & ",J0073 =  " & tb1_J0071 - tb1_J0072 - tb1_J0075 - tb1_J0076
                    straq = straq & ",J0078 =  " & tb1_J0078
                    straq = straq & ",J0079 =  " & tb1_J0079
                    straq = straq & ",J0081 =  " & Refer2("JISY08F212", "J3501", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    straq = straq & ",J0082 =  " & Refer2("JISY08F212", "J3502", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    straq = straq & ",J0083 =  " & Refer2("JISY08F212", "J3503", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    straq = straq & ",J0085 =  " & Refer2("JISY08F212", "J3504", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    straq = straq & ",J0086 =  " & Refer2("JISY08F212", "J3505", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    straq = straq & ",J0088 =  " & tb1_J3508
                    straq = straq & ",J0089 =  " & tb1_J3509
                    straq = straq & ",J0093 =  " & tb1_J0091 - tb1_J0092 - tb1_J0095 - tb1_J0096
                    straq = straq & ",J0098 =  " & tb1_J0098
                    straq = straq & ",J0099 =  " & tb1_J0099
                    straq = straq & ",J0101 =  " & Refer2("JISY08F212", "J4501", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    straq = straq & ",J0102 =  " & Refer2("JISY08F212", "J4502", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    straq = straq & ",J0103 =  " & Refer2("JISY08F212", "J4503", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    straq = straq & ",J0105 =  " & Refer2("JISY08F212", "J4504", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    straq = straq & ",J0106 =  " & Refer2("JISY08F212", "J4505", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    straq = straq & ",J0108 =  " & tb1_J4508
                    straq = straq & ",J0109 =  " & tb1_J4509
                    straq = straq & ",J0113 =  " & tb1_J0111 - tb1_J0112 - tb1_J0115 - tb1_J0116
                    straq = straq & ",J0118 =  " & tb1_J0118
                    straq = straq & ",J0119 =  " & tb1_J0119
                    straq = straq & ",J0121 =  " & tb1_J0121
                    straq = straq & ",J0122 =  " & tb1_J0122
                    straq = straq & ",J0133 =  " & tb1_J0131 - tb1_J0132 - tb1_J0135 - tb1_J0136
                    straq = straq & ",J0138 =  " & tb1_J0138
                    straq = straq & ",J0139 =  " & tb1_J2510
                    straq = straq & ",J0143 =  " & tb1_J0141 - tb1_J0142 - tb1_J0145 - tb1_J0146
                    ' From here on, several columns take locals with other numbers: J0148 gets
                    ' tb1_J0143, J0149 gets tb1_J2511, J0151 gets tb1_J0148, and J0152 gets
                    ' tb1_J0149. The J0168 to J0182 assignments follow the same shifted pattern.
                    straq = straq & ",J0148 =  " & tb1_J0143
                    straq = straq & ",J0149 =  " & tb1_J2511
                    straq = straq & ",J0151 =  " & tb1_J0148
                    straq = straq & ",J0152 =  " & tb1_J0149
                    straq = straq & ",J0163 =  " & tb1_J0161 - tb1_J0162 - tb1_J0165 - tb1_J0166
                    straq = straq & ",J0168 =  " & tb1_J0163
                    straq = straq & ",J0169 =  " & tb1_J3512
                    straq = straq & ",J0173 =  " & tb1_J0171 - tb1_J0172 - tb1_J0175 - tb1_J0176
                    straq = straq & ",J0178 =  " & tb1_J0173
                    straq = straq & ",J0179 =  " & tb1_J3513
                    straq = straq & ",J0181 =  " & tb1_J0168
                    straq = straq & ",J0182 =  " & tb1_J0169

                    straq = straq & ",J0191 =  " & tb1_J0191
                    straq = straq & ",J0192 =  " & tb1_J0192
                    ' The ratio is written as 0 when J0191 is zero, which avoids a division by
                    ' zero. Otherwise it is rounded to 8 places. For example, 805 / 1000 is stored
                    ' as 0.805.
                    straq = straq & ",J0193 =  " & If(tb1_J0191 = 0, 0, _common.Round(tb1_J0192 / tb1_J0191, 8, enmRoundType.ROUND_OFF))

                    ' PKSEQ comes from the row being read, so each UPDATE touches exactly the row
                    ' just processed.
                    straq += " where PKSEQ = " & dr("tb1_PKSEQ") & ";"
                    ' The update runs while the reader is still open on the same query. Each row
                    ' is written before the next is read, so rows updated before a failure stay
                    ' updated.
                    _database.ExecuteSql(straq)
                Loop
            End If
            ret = True
        Catch ex As Exception
            ' The method name is prefixed to the message and the original exception is kept as the
            ' inner exception, so the caller sees which routine failed.
            Throw New Exception("J08032更 " & ex.Message, ex)
        Finally
            ' The reader is disposed on both the success path and the exception path.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try
        ' This is reached only when no exception was thrown, so in practice the method returns
        ' True.
        Return ret
    End Function

End Class
