Imports System.Data.Odbc

Partial Public Class ClsKousinJ


    ''' <summary>
    ''' 更新
    ''' </summary>
    Public Function J08031更(ByVal gikbn1 As Integer) As Boolean
        ' Stays False only when an exception occurs, and that exception is always rethrown.
        ' Callers therefore see either True or an exception.
        Dim tmpRtn As Boolean = False
        ' Declared before the Try so the Finally block can reach it. It stays Nothing if
        ' ExecuteSql2 throws before returning, and the Finally block then skips Dispose.
        Dim r As OdbcDataReader = Nothing

        ' Every selected column gets a tb1_ alias, and the loop reads values only through those
        ' aliases. Renaming an alias here means changing the matching r("tb1_...") lookup too, or
        ' the read fails at run time inside the Try.
        Dim strSQL As String = "select "
        strSQL &= " tb1.PKSEQ as tb1_PKSEQ"
        strSQL &= ",tb1.NENDO as tb1_NENDO"
        strSQL &= ",tb1.TUKI as tb1_TUKI"
        strSQL &= ",tb1.TCD as tb1_TCD"
        strSQL &= ",tb1.HCD as tb1_HCD"
        strSQL &= ",tb1.DIV as tb1_DIV"
        strSQL &= ",tb1.CHKKEY as tb1_CHKKEY"
        strSQL &= ",tb1.J0001 as tb1_J0001"
        ' J0011, J0012, J0015 and J0016 form the first sheet-40 block. J0011 minus J0015 is the
        ' net count, J0012 plus J0017 is the amount, and all four of J0011, J0012, J0015 and J0016
        ' go into the stored J0013 difference.
        strSQL &= ",tb1.J0011 as tb1_J0011"
        strSQL &= ",tb1.J0012 as tb1_J0012"
        strSQL &= ",tb1.J0013 as tb1_J0013"
        strSQL &= ",tb1.J0015 as tb1_J0015"
        strSQL &= ",tb1.J0016 as tb1_J0016"
        strSQL &= ",tb1.J0017 as tb1_J0017"
        strSQL &= ",tb1.J0018 as tb1_J0018"
        strSQL &= ",tb1.J0019 as tb1_J0019"
        strSQL &= ",tb1.J0021 as tb1_J0021"
        strSQL &= ",tb1.J0022 as tb1_J0022"
        strSQL &= ",tb1.J0023 as tb1_J0023"
        strSQL &= ",tb1.J0025 as tb1_J0025"
        strSQL &= ",tb1.J0026 as tb1_J0026"
        strSQL &= ",tb1.J0027 as tb1_J0027"
        strSQL &= ",tb1.J0028 as tb1_J0028"
        strSQL &= ",tb1.J0029 as tb1_J0029"
        strSQL &= ",tb1.J0031 as tb1_J0031"
        strSQL &= ",tb1.J0032 as tb1_J0032"
        strSQL &= ",tb1.J0033 as tb1_J0033"
        strSQL &= ",tb1.J0035 as tb1_J0035"
        strSQL &= ",tb1.J0036 as tb1_J0036"
        strSQL &= ",tb1.J0037 as tb1_J0037"
        strSQL &= ",tb1.J0038 as tb1_J0038"
        strSQL &= ",tb1.J0039 as tb1_J0039"
        strSQL &= ",tb1.J0041 as tb1_J0041"
        strSQL &= ",tb1.J0042 as tb1_J0042"
        strSQL &= ",tb1.J0043 as tb1_J0043"
        strSQL &= ",tb1.J0045 as tb1_J0045"
        strSQL &= ",tb1.J0046 as tb1_J0046"
        strSQL &= ",tb1.J0047 as tb1_J0047"
        strSQL &= ",tb1.J0048 as tb1_J0048"
        strSQL &= ",tb1.J0049 as tb1_J0049"
        strSQL &= ",tb1.J0051 as tb1_J0051"
        strSQL &= ",tb1.J0052 as tb1_J0052"
        strSQL &= ",tb1.J0053 as tb1_J0053"
        strSQL &= ",tb1.J0055 as tb1_J0055"
        strSQL &= ",tb1.J0056 as tb1_J0056"
        strSQL &= ",tb1.J0057 as tb1_J0057"
        strSQL &= ",tb1.J0058 as tb1_J0058"
        strSQL &= ",tb1.J0059 as tb1_J0059"
        strSQL &= ",tb1.J0061 as tb1_J0061"
        strSQL &= ",tb1.J0062 as tb1_J0062"
        strSQL &= ",tb1.J0071 as tb1_J0071"
        strSQL &= ",tb1.J0072 as tb1_J0072"
        strSQL &= ",tb1.J0073 as tb1_J0073"
        strSQL &= ",tb1.J0075 as tb1_J0075"
        strSQL &= ",tb1.J0076 as tb1_J0076"
        strSQL &= ",tb1.J0078 as tb1_J0078"
        strSQL &= ",tb1.J0079 as tb1_J0079"
        strSQL &= ",tb1.J0081 as tb1_J0081"
        strSQL &= ",tb1.J0082 as tb1_J0082"
        strSQL &= ",tb1.J0083 as tb1_J0083"
        strSQL &= ",tb1.J0085 as tb1_J0085"
        strSQL &= ",tb1.J0086 as tb1_J0086"
        strSQL &= ",tb1.J0088 as tb1_J0088"
        strSQL &= ",tb1.J0089 as tb1_J0089"
        strSQL &= ",tb1.J0091 as tb1_J0091"
        strSQL &= ",tb1.J0092 as tb1_J0092"
        strSQL &= ",tb1.J0093 as tb1_J0093"
        strSQL &= ",tb1.J0095 as tb1_J0095"
        strSQL &= ",tb1.J0096 as tb1_J0096"
        strSQL &= ",tb1.J0098 as tb1_J0098"
        strSQL &= ",tb1.J0099 as tb1_J0099"
        strSQL &= ",tb1.J0101 as tb1_J0101"
        strSQL &= ",tb1.J0102 as tb1_J0102"
        strSQL &= ",tb1.J0103 as tb1_J0103"
        strSQL &= ",tb1.J0105 as tb1_J0105"
        strSQL &= ",tb1.J0106 as tb1_J0106"
        strSQL &= ",tb1.J0108 as tb1_J0108"
        strSQL &= ",tb1.J0109 as tb1_J0109"
        strSQL &= ",tb1.J0111 as tb1_J0111"
        strSQL &= ",tb1.J0112 as tb1_J0112"
        strSQL &= ",tb1.J0113 as tb1_J0113"
        strSQL &= ",tb1.J0115 as tb1_J0115"
        strSQL &= ",tb1.J0116 as tb1_J0116"
        strSQL &= ",tb1.J0118 as tb1_J0118"
        strSQL &= ",tb1.J0119 as tb1_J0119"
        strSQL &= ",tb1.J0121 as tb1_J0121"
        strSQL &= ",tb1.J0122 as tb1_J0122"
        strSQL &= ",tb1.J0131 as tb1_J0131"
        strSQL &= ",tb1.J0132 as tb1_J0132"
        strSQL &= ",tb1.J0133 as tb1_J0133"
        strSQL &= ",tb1.J0135 as tb1_J0135"
        strSQL &= ",tb1.J0136 as tb1_J0136"
        strSQL &= ",tb1.J0137 as tb1_J0137"
        strSQL &= ",tb1.J0138 as tb1_J0138"
        strSQL &= ",tb1.J0139 as tb1_J0139"
        strSQL &= ",tb1.J0141 as tb1_J0141"
        strSQL &= ",tb1.J0142 as tb1_J0142"
        strSQL &= ",tb1.J0143 as tb1_J0143"
        strSQL &= ",tb1.J0145 as tb1_J0145"
        strSQL &= ",tb1.J0146 as tb1_J0146"
        strSQL &= ",tb1.J0147 as tb1_J0147"
        strSQL &= ",tb1.J0148 as tb1_J0148"
        strSQL &= ",tb1.J0149 as tb1_J0149"
        strSQL &= ",tb1.J0151 as tb1_J0151"
        strSQL &= ",tb1.J0152 as tb1_J0152"
        strSQL &= ",tb1.J0161 as tb1_J0161"
        strSQL &= ",tb1.J0162 as tb1_J0162"
        strSQL &= ",tb1.J0163 as tb1_J0163"
        strSQL &= ",tb1.J0165 as tb1_J0165"
        strSQL &= ",tb1.J0166 as tb1_J0166"
        strSQL &= ",tb1.J0167 as tb1_J0167"
        strSQL &= ",tb1.J0168 as tb1_J0168"
        strSQL &= ",tb1.J0169 as tb1_J0169"
        strSQL &= ",tb1.J0171 as tb1_J0171"
        strSQL &= ",tb1.J0172 as tb1_J0172"
        strSQL &= ",tb1.J0173 as tb1_J0173"
        strSQL &= ",tb1.J0175 as tb1_J0175"
        strSQL &= ",tb1.J0176 as tb1_J0176"
        strSQL &= ",tb1.J0177 as tb1_J0177"
        strSQL &= ",tb1.J0178 as tb1_J0178"
        strSQL &= ",tb1.J0179 as tb1_J0179"
        strSQL &= ",tb1.J0181 as tb1_J0181"
        strSQL &= ",tb1.J0182 as tb1_J0182"
        strSQL &= ",tb1.J0191 as tb1_J0191"
        strSQL &= ",tb1.J0192 as tb1_J0192"
        strSQL &= ",tb1.J0193 as tb1_J0193"
        ' The rows come from the same table that the loop later updates by PKSEQ. Each UPDATE is
        ' sent while this reader is still open on the select.
        strSQL &= " from JISY0913 as tb1"
        ' gikbn1 = 0 selects only InsurerNumber. gikbn1 = 1 selects every insurer of the
        ' prefecture whose 保険者マスタ.SEL is 1. Any other value matches no row. In both modes only HCD
        ' 300 to 887 is touched. If the insurer has no 保険者マスタ row, the subquery yields NULL and
        ' the row is left out.
        strSQL &= "  where tb1.NENDO =  " & "'" & FiscalYear & "' " _
                & " and " & " tb1.TCD =  " & PrefectureNumber.ToString & " " _
                & " and " & " ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0)" _
                & " or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1)) " _
                & " and " & " tb1.HCD between 300 and 887 "

        ' One Try covers the select and every per-row UPDATE. This method opens no transaction of
        ' its own, so rows updated before a failure keep their new values when the exception
        ' propagates.
        Try
            ' ExecuteSql2 returns a forward-only OdbcDataReader, so the rows are visited once, in
            ' the order the database returns them.
            r = _database.ExecuteSql2(strSQL)

            ' An empty result updates nothing and still returns True.
            If r.HasRows Then
                ' Each pass recomputes everything from the current row and its JISY09F32 lookups
                ' alone. No total is carried from one row to the next.
                Do While r.Read = True

                    '画面表示用データ取得
                    Dim tb1_NENDO As Date = r("tb1_NENDO")
                    ' Each column is converted to Decimal, so a NULL in any selected column raises
                    ' InvalidCastException and ends the run through the Catch.
                    Dim tb1_J0011 As Decimal = r("tb1_J0011")
                    ' J0012 feeds only sWK4_J0019 and the J0013 difference.
                    Dim tb1_J0012 As Decimal = r("tb1_J0012")
                    Dim tb1_J0015 As Decimal = r("tb1_J0015")
                    ' J0016 is used only in the four-term J0013 difference. It does not enter
                    ' sheet 40's J0018 or J0019.
                    Dim tb1_J0016 As Decimal = r("tb1_J0016")
                    ' J0017 is added to J0012 to give the sheet-40 amount sWK4_J0019. It is not
                    ' written back itself.
                    Dim tb1_J0017 As Decimal = r("tb1_J0017")
                    ' Values from JISY09F32 are matched on the same year, prefecture and insurer
                    ' as the current row. They are read once here because they feed both the
                    ' stored copies and the totals.
                    Dim tb1_J1508 As Decimal = Refer2("JISY09F32", "J1508", "NENDO = '" & r("tb1_NENDO") & "'" & " And " & "TCD" & " = " & r("tb1_TCD") & " And " & "HCD" & " = " & r("tb1_HCD"), "")
                    Dim tb1_J1509 As Decimal = Refer2("JISY09F32", "J1509", "NENDO = '" & r("tb1_NENDO") & "'" & " And " & "TCD" & " = " & r("tb1_TCD") & " And " & "HCD" & " = " & r("tb1_HCD"), "")
                    ' The second sheet-40 block follows the first block's column pattern. J0031
                    ' minus J0035 is the net count, and J0032 and J0036 appear only in the J0033
                    ' difference. The amount, however, comes from a rounded 70 percent of the net
                    ' count plus J0037, not from adding two columns.
                    Dim tb1_J0031 As Decimal = r("tb1_J0031")
                    Dim tb1_J0032 As Decimal = r("tb1_J0032")
                    Dim tb1_J0035 As Decimal = r("tb1_J0035")
                    Dim tb1_J0036 As Decimal = r("tb1_J0036")
                    Dim tb1_J0037 As Decimal = r("tb1_J0037")
                    Dim tb1_J2508 As Decimal = Refer2("JISY09F32", "J2508", "NENDO = '" & r("tb1_NENDO") & "'" & " And " & "TCD" & " = " & r("tb1_TCD") & " And " & "HCD" & " = " & r("tb1_HCD"), "")
                    Dim tb1_J2509 As Decimal = Refer2("JISY09F32", "J2509", "NENDO = '" & r("tb1_NENDO") & "'" & " And " & "TCD" & " = " & r("tb1_TCD") & " And " & "HCD" & " = " & r("tb1_HCD"), "")
                    ' The third sheet-40 block repeats the second block's pattern with J0051 to
                    ' J0057.
                    Dim tb1_J0051 As Decimal = r("tb1_J0051")
                    Dim tb1_J0052 As Decimal = r("tb1_J0052")
                    Dim tb1_J0055 As Decimal = r("tb1_J0055")
                    Dim tb1_J0056 As Decimal = r("tb1_J0056")
                    Dim tb1_J0057 As Decimal = r("tb1_J0057")
                    ' The first sheet-50 block has no adjustment column to read. J0071 minus J0075
                    ' is the count, J0072 is copied as the amount, and J0076 appears only in the
                    ' J0073 difference.
                    Dim tb1_J0071 As Decimal = r("tb1_J0071")
                    Dim tb1_J0072 As Decimal = r("tb1_J0072")
                    Dim tb1_J0075 As Decimal = r("tb1_J0075")
                    Dim tb1_J0076 As Decimal = r("tb1_J0076")
                    ' J3508 and J3509 are read once because they are both stored in J0088 and
                    ' J0089 and added into the sheet-50 totals J0121 and J0122.
                    Dim tb1_J3508 As Decimal = Refer2("JISY09F32", "J3508", "NENDO = '" & r("tb1_NENDO") & "'" & " And " & "TCD" & " = " & r("tb1_TCD") & " And " & "HCD" & " = " & r("tb1_HCD"), "")
                    Dim tb1_J3509 As Decimal = Refer2("JISY09F32", "J3509", "NENDO = '" & r("tb1_NENDO") & "'" & " And " & "TCD" & " = " & r("tb1_TCD") & " And " & "HCD" & " = " & r("tb1_HCD"), "")
                    Dim tb1_J0091 As Decimal = r("tb1_J0091")
                    Dim tb1_J0092 As Decimal = r("tb1_J0092")
                    Dim tb1_J0095 As Decimal = r("tb1_J0095")
                    Dim tb1_J0096 As Decimal = r("tb1_J0096")
                    ' J4508 and J4509 are likewise stored in J0108 and J0109 and added into J0121
                    ' and J0122.
                    Dim tb1_J4508 As Decimal = Refer2("JISY09F32", "J4508", "NENDO = '" & r("tb1_NENDO") & "'" & " And " & "TCD" & " = " & r("tb1_TCD") & " And " & "HCD" & " = " & r("tb1_HCD"), "")
                    Dim tb1_J4509 As Decimal = Refer2("JISY09F32", "J4509", "NENDO = '" & r("tb1_NENDO") & "'" & " And " & "TCD" & " = " & r("tb1_TCD") & " And " & "HCD" & " = " & r("tb1_HCD"), "")
                    ' The third plain sheet-50 block uses J0111 to J0116 in the same pattern as
                    ' J0071 to J0076.
                    Dim tb1_J0111 As Decimal = r("tb1_J0111")
                    Dim tb1_J0112 As Decimal = r("tb1_J0112")
                    Dim tb1_J0115 As Decimal = r("tb1_J0115")
                    Dim tb1_J0116 As Decimal = r("tb1_J0116")
                    ' This block's amount, J0139, applies both 70 percent and burituL to the net
                    ' count J0131 minus J0135.
                    Dim tb1_J0131 As Decimal = r("tb1_J0131")
                    Dim tb1_J0132 As Decimal = r("tb1_J0132")
                    Dim tb1_J0135 As Decimal = r("tb1_J0135")
                    Dim tb1_J0136 As Decimal = r("tb1_J0136")
                    ' This block mirrors the first sheet-40 block: the count is J0141 minus J0145,
                    ' and the amount J0142 plus J0147.
                    Dim tb1_J0141 As Decimal = r("tb1_J0141")
                    Dim tb1_J0142 As Decimal = r("tb1_J0142")
                    Dim tb1_J0145 As Decimal = r("tb1_J0145")
                    Dim tb1_J0146 As Decimal = r("tb1_J0146")
                    Dim tb1_J0147 As Decimal = r("tb1_J0147")
                    ' This block's amount, J0169, multiplies the net count J0161 minus J0165 by
                    ' 0.7 plus burituL in one step.
                    Dim tb1_J0161 As Decimal = r("tb1_J0161")
                    Dim tb1_J0162 As Decimal = r("tb1_J0162")
                    Dim tb1_J0165 As Decimal = r("tb1_J0165")
                    Dim tb1_J0166 As Decimal = r("tb1_J0166")
                    ' This block mirrors J0141 to J0147: the count is J0171 minus J0175, and the
                    ' amount J0172 plus J0177.
                    Dim tb1_J0171 As Decimal = r("tb1_J0171")
                    Dim tb1_J0172 As Decimal = r("tb1_J0172")
                    Dim tb1_J0175 As Decimal = r("tb1_J0175")
                    Dim tb1_J0176 As Decimal = r("tb1_J0176")
                    Dim tb1_J0177 As Decimal = r("tb1_J0177")


                    ' This is the base ratio for the row's year under 区分コード 13, rounded to 8
                    ' places. It is looked up again for each row, but it is the same for all rows
                    ' of one year. J0139 and J0169 depend on it, and it is also stored in J0001.
                    Dim burituL As Decimal = _common.Round(Refer2("基礎率", "率", "年度 = '" & tb1_NENDO & "' And 区分コード = 13", ""), 8, enmRoundType.ROUND_OFF)


                    '***** シート40 *****
                    Dim sWK4_J0018 As Decimal = tb1_J0011 - tb1_J0015
                    ' The amount adds J0017 to J0012, whereas the count at J0018 subtracts J0015.
                    ' The signs differ on purpose, so keep them apart.
                    Dim sWK4_J0019 As Decimal = tb1_J0012 + tb1_J0017
                    ' The net count of the second sheet-40 block. It is also the base that
                    ' sWK4_J0039 takes 70 percent of.
                    Dim sWK4_J0038 As Decimal = tb1_J0031 - tb1_J0035
                    ' Seventy percent of the net figure is rounded to a whole number before J0037
                    ' is added. For example, J0031 = 1000 and J0035 = 150 give J0038 = 850, so 595
                    ' plus J0037.
                    Dim sWK4_J0039 As Decimal = _common.Round(sWK4_J0038 * 7 / 10, 0, enmRoundType.ROUND_DOWN) + tb1_J0037
                    Dim sWK4_J0058 As Decimal = tb1_J0051 - tb1_J0055
                    ' Same rule as J0039. For example, J0051 = 500, J0055 = 0 and J0057 = 10 give
                    ' J0058 = 500 and J0059 = 350 + 10 = 360.
                    Dim sWK4_J0059 As Decimal = _common.Round(sWK4_J0058 * 7 / 10, 0, enmRoundType.ROUND_DOWN) + tb1_J0057
                    ' The sheet-40 total places JISY09F32's J1508 and J2508 between the three net
                    ' blocks. J0062 adds the matching J1509 and J2509 in the same way.
                    Dim sWK4_J0061 As Decimal = sWK4_J0018 + tb1_J1508 + sWK4_J0038 + tb1_J2508 + sWK4_J0058
                    ' Example: J0019 = 100, J1509 = 20, J0039 = 595, J2509 = 30 and J0059 = 360
                    ' give 1105.
                    Dim sWK4_J0062 As Decimal = sWK4_J0019 + tb1_J1509 + sWK4_J0039 + tb1_J2509 + sWK4_J0059


                    '***** シート50 *****
                    Dim sWK5_J0078 As Decimal = tb1_J0071 - tb1_J0075
                    ' On sheet 50 these three amounts copy J0072, J0092 and J0112 unchanged. No
                    ' adjustment column is added, unlike J0019.
                    Dim sWK5_J0079 As Decimal = tb1_J0072
                    ' Net counts for the second and third sheet-50 blocks, in the same way as
                    ' J0078.
                    Dim sWK5_J0098 As Decimal = tb1_J0091 - tb1_J0095
                    Dim sWK5_J0099 As Decimal = tb1_J0092
                    Dim sWK5_J0118 As Decimal = tb1_J0111 - tb1_J0115
                    Dim sWK5_J0119 As Decimal = tb1_J0112
                    ' JISY09F32's J3508 and J4508 fall between the three blocks, mirroring J0061.
                    ' J0122 uses J3509 and J4509.
                    Dim sWK5_J0121 As Decimal = sWK5_J0078 + tb1_J3508 + sWK5_J0098 + tb1_J4508 + sWK5_J0118
                    ' Changing which JISY09F32 columns are added here also changes J0192 and
                    ' J0193, because this total feeds the grand total.
                    Dim sWK5_J0122 As Decimal = sWK5_J0079 + tb1_J3509 + sWK5_J0099 + tb1_J4509 + sWK5_J0119
                    Dim sWK5_J0138 As Decimal = tb1_J0131 - tb1_J0135
                    ' The two parts are rounded down separately and then added. For example, J0138
                    ' = 15 and burituL = 0.05 give 10.5 → 10 and 0.75 → 0, so J0139 = 10.
                    Dim sWK5_J0139 As Decimal = _common.Round(sWK5_J0138 * 7 / 10, 0, enmRoundType.ROUND_DOWN) + _common.Round(sWK5_J0138 * burituL, 0, enmRoundType.ROUND_DOWN)
                    Dim sWK5_J0148 As Decimal = tb1_J0141 - tb1_J0145
                    Dim sWK5_J0149 As Decimal = tb1_J0142 + tb1_J0147
                    ' These two blocks are joined without any JISY09F32 column between them,
                    ' unlike J0061 and J0121.
                    Dim sWK5_J0151 As Decimal = sWK5_J0138 + sWK5_J0148
                    Dim sWK5_J0152 As Decimal = sWK5_J0139 + sWK5_J0149
                    Dim sWK5_J0168 As Decimal = tb1_J0161 - tb1_J0165
                    ' 0.7 is a Double literal, so the sum and the product are computed as Double,
                    ' and CDec converts the result back before the single round-down. With the
                    ' same J0168 = 15 and burituL = 0.05, 15 × 0.75 = 11.25 gives 11. One rounding
                    ' here gives a different result from J0139's two separate roundings.
                    Dim sWK5_J0169 As Decimal = _common.Round(CDec(sWK5_J0168 * (0.7 + burituL)), 0, enmRoundType.ROUND_DOWN)
                    Dim sWK5_J0178 As Decimal = tb1_J0171 - tb1_J0175
                    Dim sWK5_J0179 As Decimal = tb1_J0172 + tb1_J0177
                    ' Count and amount for the last sheet-50 pair, built the same way as J0151 and
                    ' J0152.
                    Dim sWK5_J0181 As Decimal = sWK5_J0168 + sWK5_J0178
                    Dim sWK5_J0182 As Decimal = sWK5_J0169 + sWK5_J0179

                    ' These are the grand totals across sheets 40 and 50: counts in J0191 and
                    ' amounts in J0192. J0193 is derived from both, so they must be computed
                    ' before it.
                    Dim dblWAR_J0191lj As Decimal = sWK4_J0061 + sWK5_J0121 + sWK5_J0151 + sWK5_J0181
                    ' Example: J0062 = 1105, J0122 = 500, J0152 = 760 and J0182 = 635 give J0192 =
                    ' 3000.
                    Dim dblWAR_J0192lj As Decimal = sWK4_J0062 + sWK5_J0122 + sWK5_J0152 + sWK5_J0182


                    '更新
                    Dim sSQLu As String = "UPDATE JISY0913 SET "
                    ' Numbers are inlined through ToString with the current culture. The statement
                    ' needs a culture whose decimal separator is a period.
                    sSQLu &= " J0001 =  " & burituL
                    ' In VB the & operator binds looser than -, so the four-term difference is
                    ' computed as a Decimal before it is appended. Adding parentheses around it
                    ' keeps this; mixing in + would not, because + on strings concatenates.
                    sSQLu &= ",J0013 =  " & tb1_J0011 - tb1_J0012 - tb1_J0015 - tb1_J0016
                    ' From here on, each UPDATE column gets the local variable with the same
                    ' J-number suffix. Renumbering one side without the other writes a value into
                    ' the wrong column.
                    sSQLu &= ",J0018 =  " & sWK4_J0018
                    sSQLu &= ",J0019 =  " & sWK4_J0019
                    ' J0021 to J0027 take JISY09F32's J1501 to J1506 in order, skipping J0024.
                    ' Each Refer2 call is a separate lookup with the same year, prefecture and
                    ' insurer filter. These values are not kept in locals because no total uses
                    ' them.
                    sSQLu &= ",J0021 =  " & Refer2("JISY09F32", "J1501", "NENDO = '" & r("tb1_NENDO") & "'" & " And " & "TCD" & " = " & r("tb1_TCD") & " And " & "HCD" & " = " & r("tb1_HCD"), "")
                    sSQLu &= ",J0022 =  " & Refer2("JISY09F32", "J1502", "NENDO = '" & r("tb1_NENDO") & "'" & " And " & "TCD" & " = " & r("tb1_TCD") & " And " & "HCD" & " = " & r("tb1_HCD"), "")
                    sSQLu &= ",J0023 =  " & Refer2("JISY09F32", "J1503", "NENDO = '" & r("tb1_NENDO") & "'" & " And " & "TCD" & " = " & r("tb1_TCD") & " And " & "HCD" & " = " & r("tb1_HCD"), "")
                    sSQLu &= ",J0025 =  " & Refer2("JISY09F32", "J1504", "NENDO = '" & r("tb1_NENDO") & "'" & " And " & "TCD" & " = " & r("tb1_TCD") & " And " & "HCD" & " = " & r("tb1_HCD"), "")
                    sSQLu &= ",J0026 =  " & Refer2("JISY09F32", "J1505", "NENDO = '" & r("tb1_NENDO") & "'" & " And " & "TCD" & " = " & r("tb1_TCD") & " And " & "HCD" & " = " & r("tb1_HCD"), "")
                    sSQLu &= ",J0027 =  " & Refer2("JISY09F32", "J1506", "NENDO = '" & r("tb1_NENDO") & "'" & " And " & "TCD" & " = " & r("tb1_TCD") & " And " & "HCD" & " = " & r("tb1_HCD"), "")
                    ' These store the copies of J1508 and J1509 that were read once before the
                    ' calculations, so the stored values match the ones added into J0061 and
                    ' J0062.
                    sSQLu &= ",J0028 =  " & tb1_J1508
                    sSQLu &= ",J0029 =  " & tb1_J1509
                    ' The second block's four-term difference is built the same way as J0013. The
                    ' operator-precedence note above applies here too.
                    sSQLu &= ",J0033 =  " & tb1_J0031 - tb1_J0032 - tb1_J0035 - tb1_J0036
                    sSQLu &= ",J0038 =  " & sWK4_J0038
                    sSQLu &= ",J0039 =  " & sWK4_J0039
                    ' J0041 to J0047 take J2501 to J2506, with the same skipped position as the
                    ' J0021 group.
                    sSQLu &= ",J0041 =  " & Refer2("JISY09F32", "J2501", "NENDO = '" & r("tb1_NENDO") & "'" & " And " & "TCD" & " = " & r("tb1_TCD") & " And " & "HCD" & " = " & r("tb1_HCD"), "")
                    sSQLu &= ",J0042 =  " & Refer2("JISY09F32", "J2502", "NENDO = '" & r("tb1_NENDO") & "'" & " And " & "TCD" & " = " & r("tb1_TCD") & " And " & "HCD" & " = " & r("tb1_HCD"), "")
                    sSQLu &= ",J0043 =  " & Refer2("JISY09F32", "J2503", "NENDO = '" & r("tb1_NENDO") & "'" & " And " & "TCD" & " = " & r("tb1_TCD") & " And " & "HCD" & " = " & r("tb1_HCD"), "")
                    sSQLu &= ",J0045 =  " & Refer2("JISY09F32", "J2504", "NENDO = '" & r("tb1_NENDO") & "'" & " And " & "TCD" & " = " & r("tb1_TCD") & " And " & "HCD" & " = " & r("tb1_HCD"), "")
                    sSQLu &= ",J0046 =  " & Refer2("JISY09F32", "J2505", "NENDO = '" & r("tb1_NENDO") & "'" & " And " & "TCD" & " = " & r("tb1_TCD") & " And " & "HCD" & " = " & r("tb1_HCD"), "")
                    sSQLu &= ",J0047 =  " & Refer2("JISY09F32", "J2506", "NENDO = '" & r("tb1_NENDO") & "'" & " And " & "TCD" & " = " & r("tb1_TCD") & " And " & "HCD" & " = " & r("tb1_HCD"), "")
                    ' These are the stored copies of J2508 and J2509, matching the values used in
                    ' the sheet-40 totals.
                    sSQLu &= ",J0048 =  " & tb1_J2508
                    sSQLu &= ",J0049 =  " & tb1_J2509
                    ' The third block's four-term difference, built in the same pattern as J0033.
                    sSQLu &= ",J0053 =  " & tb1_J0051 - tb1_J0052 - tb1_J0055 - tb1_J0056
                    sSQLu &= ",J0058 =  " & sWK4_J0058
                    sSQLu &= ",J0059 =  " & sWK4_J0059
                    ' The sheet-40 totals are written here. They also feed J0191 and J0192 below.
                    sSQLu &= ",J0061 =  " & sWK4_J0061
                    sSQLu &= ",J0062 =  " & sWK4_J0062
                    ' The sheet-50 four-term difference starts here and follows the same pattern
                    ' as on sheet 40.
                    sSQLu &= ",J0073 =  " & tb1_J0071 - tb1_J0072 - tb1_J0075 - tb1_J0076
                    sSQLu &= ",J0078 =  " & sWK5_J0078
                    sSQLu &= ",J0079 =  " & sWK5_J0079
                    ' Only five columns are copied in this group, J3501 to J3505 into J0081 to
                    ' J0086. There is no sixth, unlike the sheet-40 groups.
                    sSQLu &= ",J0081 =  " & Refer2("JISY09F32", "J3501", "NENDO = '" & r("tb1_NENDO") & "'" & " And " & "TCD" & " = " & r("tb1_TCD") & " And " & "HCD" & " = " & r("tb1_HCD"), "")
                    sSQLu &= ",J0082 =  " & Refer2("JISY09F32", "J3502", "NENDO = '" & r("tb1_NENDO") & "'" & " And " & "TCD" & " = " & r("tb1_TCD") & " And " & "HCD" & " = " & r("tb1_HCD"), "")
                    sSQLu &= ",J0083 =  " & Refer2("JISY09F32", "J3503", "NENDO = '" & r("tb1_NENDO") & "'" & " And " & "TCD" & " = " & r("tb1_TCD") & " And " & "HCD" & " = " & r("tb1_HCD"), "")
                    sSQLu &= ",J0085 =  " & Refer2("JISY09F32", "J3504", "NENDO = '" & r("tb1_NENDO") & "'" & " And " & "TCD" & " = " & r("tb1_TCD") & " And " & "HCD" & " = " & r("tb1_HCD"), "")
                    sSQLu &= ",J0086 =  " & Refer2("JISY09F32", "J3505", "NENDO = '" & r("tb1_NENDO") & "'" & " And " & "TCD" & " = " & r("tb1_TCD") & " And " & "HCD" & " = " & r("tb1_HCD"), "")
                    ' These are the stored copies of J3508 and J3509 used in sWK5_J0121 and
                    ' sWK5_J0122.
                    sSQLu &= ",J0088 =  " & tb1_J3508
                    sSQLu &= ",J0089 =  " & tb1_J3509
                    ' Four-term difference for the J0091 block.
                    sSQLu &= ",J0093 =  " & tb1_J0091 - tb1_J0092 - tb1_J0095 - tb1_J0096
                    sSQLu &= ",J0098 =  " & sWK5_J0098
                    sSQLu &= ",J0099 =  " & sWK5_J0099
                    ' J4501 to J4505 go to J0101 to J0106, again with five columns and the same
                    ' skip at J0104.
                    sSQLu &= ",J0101 =  " & Refer2("JISY09F32", "J4501", "NENDO = '" & r("tb1_NENDO") & "'" & " And " & "TCD" & " = " & r("tb1_TCD") & " And " & "HCD" & " = " & r("tb1_HCD"), "")
                    sSQLu &= ",J0102 =  " & Refer2("JISY09F32", "J4502", "NENDO = '" & r("tb1_NENDO") & "'" & " And " & "TCD" & " = " & r("tb1_TCD") & " And " & "HCD" & " = " & r("tb1_HCD"), "")
                    sSQLu &= ",J0103 =  " & Refer2("JISY09F32", "J4503", "NENDO = '" & r("tb1_NENDO") & "'" & " And " & "TCD" & " = " & r("tb1_TCD") & " And " & "HCD" & " = " & r("tb1_HCD"), "")
                    sSQLu &= ",J0105 =  " & Refer2("JISY09F32", "J4504", "NENDO = '" & r("tb1_NENDO") & "'" & " And " & "TCD" & " = " & r("tb1_TCD") & " And " & "HCD" & " = " & r("tb1_HCD"), "")
                    sSQLu &= ",J0106 =  " & Refer2("JISY09F32", "J4505", "NENDO = '" & r("tb1_NENDO") & "'" & " And " & "TCD" & " = " & r("tb1_TCD") & " And " & "HCD" & " = " & r("tb1_HCD"), "")
                    ' These are the stored copies of J4508 and J4509, matching the values added
                    ' into the sheet-50 totals.
                    sSQLu &= ",J0108 =  " & tb1_J4508
                    sSQLu &= ",J0109 =  " & tb1_J4509
                    ' Four-term difference for the J0111 block.
                    sSQLu &= ",J0113 =  " & tb1_J0111 - tb1_J0112 - tb1_J0115 - tb1_J0116
                    sSQLu &= ",J0118 =  " & sWK5_J0118
                    sSQLu &= ",J0119 =  " & sWK5_J0119
                    ' Totals for the first three sheet-50 blocks.
                    sSQLu &= ",J0121 =  " & sWK5_J0121
                    sSQLu &= ",J0122 =  " & sWK5_J0122
                    ' Four-term difference for the J0131 block, the one whose amount uses burituL.
                    sSQLu &= ",J0133 =  " & tb1_J0131 - tb1_J0132 - tb1_J0135 - tb1_J0136
                    sSQLu &= ",J0138 =  " & sWK5_J0138
                    sSQLu &= ",J0139 =  " & sWK5_J0139
                    ' Four-term difference for the J0141 block.
                    sSQLu &= ",J0143 =  " & tb1_J0141 - tb1_J0142 - tb1_J0145 - tb1_J0146
                    sSQLu &= ",J0148 =  " & sWK5_J0148
                    sSQLu &= ",J0149 =  " & sWK5_J0149
                    ' Pair totals of the J0131 and J0141 blocks.
                    sSQLu &= ",J0151 =  " & sWK5_J0151
                    sSQLu &= ",J0152 =  " & sWK5_J0152
                    ' Four-term difference for the J0161 block.
                    sSQLu &= ",J0163 =  " & tb1_J0161 - tb1_J0162 - tb1_J0165 - tb1_J0166
                    sSQLu &= ",J0168 =  " & sWK5_J0168
                    sSQLu &= ",J0169 =  " & sWK5_J0169
                    ' Four-term difference for the J0171 block.
                    sSQLu &= ",J0173 =  " & tb1_J0171 - tb1_J0172 - tb1_J0175 - tb1_J0176
                    sSQLu &= ",J0178 =  " & sWK5_J0178
                    sSQLu &= ",J0179 =  " & sWK5_J0179
                    ' Pair totals of the J0161 and J0171 blocks.
                    sSQLu &= ",J0181 =  " & sWK5_J0181
                    sSQLu &= ",J0182 =  " & sWK5_J0182
                    ' Grand totals stored alongside the ratio J0193, which is derived from them.
                    sSQLu &= ",J0191 =  " & dblWAR_J0191lj
                    sSQLu &= ",J0192 =  " & dblWAR_J0192lj
                    ' J0193 is the amount total divided by the count total, rounded to 8 places.
                    ' For example, 3000 / 1200 gives 2.5. A zero J0191 stores 0 instead of raising
                    ' a division error.
                    sSQLu &= ",J0193 =  " & If(dblWAR_J0191lj = 0, 0D, _common.Round(dblWAR_J0192lj / dblWAR_J0191lj, 8, enmRoundType.ROUND_OFF))
                    ' PKSEQ pins the update to the exact row that was read, so each read row
                    ' produces one UPDATE.
                    sSQLu += " where PKSEQ = " & r("tb1_PKSEQ") & ";"

                    ' The UPDATE is sent as soon as it is built, with one round trip per row. If
                    ' it throws, the loop stops and the rows still unread are left as they were.
                    _database.ExecuteSql(sSQLu)
                Loop
            End If
            ' Reached only after the loop ends without an exception, including the case where the
            ' select returned no rows.
            tmpRtn = True
        Catch ex As Exception
            ' The method name is prefixed to the message, and the original exception is kept as
            ' InnerException.
            Throw New Exception("J08031更 " & ex.Message, ex)
        Finally
            ' The reader is disposed on both the success path and the failure path.
            If r IsNot Nothing Then
                ' Disposing the reader also releases the select's result set on the connection.
                ' This runs before the rethrown exception leaves the method.
                r.Dispose()
            End If
        End Try

        Return tmpRtn
    End Function

End Class
