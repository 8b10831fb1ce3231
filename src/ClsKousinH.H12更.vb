' Recalculates the per-insurer summary rows of table HENY13 for one fiscal year and prefecture,
' and writes the derived amounts, counts and rates back into each row. H12更 selects the matching
' rows. For each row it reads source figures from HENY111, HENY112 and HENY08032 and adjustment
' rates from 組合調整率 through the class member Refer2. It combines them with the rounding helper in
' _commonHelper and issues one UPDATE keyed by PKSEQ. FiscalYear, PrefectureNumber, InsurerNumber
' and _database are read from the class and must hold the intended values before the call, and the
' rows are updated one at a time while the reader stays open.
Imports System.Math
Imports System.Web.UI.WebControls
Imports System.Data.Odbc
Partial Public Class ClsKousinH
    ''' <summary>
    ''' Category selects the insurer scope. 0 limits the run to the single insurer InsurerNumber,
    ''' and 1 covers every insurer flagged SEL = 1 in 保険者マスタ. Any other value matches no row, so
    ''' nothing is updated and the method still returns True. The method either returns True or
    ''' throws, because the Catch block always rethrows.
    ''' </summary>
    Public Function H12更(ByVal Category As Integer) As Boolean
        Dim dr As OdbcDataReader = Nothing
        Dim myReturnValue As Boolean = False
        ' Every selected column gets a tb1_ alias, and the loop reads values only by these alias
        ' names. A column added here must also be read as tb1_ plus its name below.
        Dim strSQL As String = "select "
        strSQL &= " " & "tb1" & "." & "PKSEQ" & " as " & "tb1_PKSEQ"
        strSQL &= "," & "tb1" & "." & "NENDO" & " as " & "tb1_NENDO"
        strSQL &= "," & "tb1" & "." & "TUKI" & " as " & "tb1_TUKI"
        strSQL &= "," & "tb1" & "." & "TCD" & " as " & "tb1_TCD"
        strSQL &= "," & "tb1" & "." & "HCD" & " as " & "tb1_HCD"
        strSQL &= "," & "tb1" & "." & "DIV" & " as " & "tb1_DIV"
        strSQL &= "," & "tb1" & "." & "CHKKEY" & " as " & "tb1_CHKKEY"
        strSQL &= "," & "tb1" & "." & "H0011" & " as " & "tb1_H0011"
        strSQL &= "," & "tb1" & "." & "H0012" & " as " & "tb1_H0012"
        strSQL &= "," & "tb1" & "." & "H0013" & " as " & "tb1_H0013"
        strSQL &= "," & "tb1" & "." & "H0021" & " as " & "tb1_H0021"
        strSQL &= "," & "tb1" & "." & "H0022" & " as " & "tb1_H0022"
        strSQL &= "," & "tb1" & "." & "H0023" & " as " & "tb1_H0023"
        strSQL &= "," & "tb1" & "." & "H0031" & " as " & "tb1_H0031"
        strSQL &= "," & "tb1" & "." & "H0032" & " as " & "tb1_H0032"
        strSQL &= "," & "tb1" & "." & "H0033" & " as " & "tb1_H0033"
        strSQL &= "," & "tb1" & "." & "H0041" & " as " & "tb1_H0041"
        strSQL &= "," & "tb1" & "." & "H0042" & " as " & "tb1_H0042"
        strSQL &= "," & "tb1" & "." & "H0051" & " as " & "tb1_H0051"
        strSQL &= "," & "tb1" & "." & "H0052" & " as " & "tb1_H0052"
        ' H0053 is the one H00xx column used purely as an input, as a rate for the outpatient
        ' figure. It is not in the UPDATE list, so the value supplied beforehand survives each
        ' run.
        strSQL &= "," & "tb1" & "." & "H0053" & " as " & "tb1_H0053"
        strSQL &= "," & "tb1" & "." & "H0054" & " as " & "tb1_H0054"
        strSQL &= "," & "tb1" & "." & "H0055" & " as " & "tb1_H0055"
        strSQL &= "," & "tb1" & "." & "H0061" & " as " & "tb1_H0061"
        strSQL &= "," & "tb1" & "." & "H0062" & " as " & "tb1_H0062"
        strSQL &= "," & "tb1" & "." & "H0064" & " as " & "tb1_H0064"
        strSQL &= "," & "tb1" & "." & "H0065" & " as " & "tb1_H0065"
        strSQL &= "," & "tb1" & "." & "H0081" & " as " & "tb1_H0081"
        strSQL &= "," & "tb1" & "." & "H0082" & " as " & "tb1_H0082"
        strSQL &= "," & "tb1" & "." & "H0091" & " as " & "tb1_H0091"
        strSQL &= "," & "tb1" & "." & "H0092" & " as " & "tb1_H0092"
        strSQL &= "," & "tb1" & "." & "H0093" & " as " & "tb1_H0093"
        strSQL &= "," & "tb1" & "." & "H0094" & " as " & "tb1_H0094"
        strSQL &= "," & "tb1" & "." & "H0095" & " as " & "tb1_H0095"
        strSQL &= "," & "tb1" & "." & "H0121" & " as " & "tb1_H0121"
        strSQL &= "," & "tb1" & "." & "H0122" & " as " & "tb1_H0122"
        strSQL &= "," & "tb1" & "." & "H0131" & " as " & "tb1_H0131"
        strSQL &= "," & "tb1" & "." & "H0132" & " as " & "tb1_H0132"
        strSQL &= "," & "tb1" & "." & "H0141" & " as " & "tb1_H0141"
        strSQL &= "," & "tb1" & "." & "H0142" & " as " & "tb1_H0142"
        strSQL &= "," & "tb1" & "." & "H0143" & " as " & "tb1_H0143"
        strSQL &= "," & "tb1" & "." & "H0144" & " as " & "tb1_H0144"
        strSQL &= "," & "tb1" & "." & "H0145" & " as " & "tb1_H0145"
        strSQL &= "," & "tb1" & "." & "H0151" & " as " & "tb1_H0151"
        strSQL &= "," & "tb1" & "." & "H0152" & " as " & "tb1_H0152"
        strSQL &= "," & "tb1" & "." & "H0171" & " as " & "tb1_H0171"
        strSQL &= "," & "tb1" & "." & "H0172" & " as " & "tb1_H0172"
        strSQL &= "," & "tb1" & "." & "H0173" & " as " & "tb1_H0173"
        strSQL &= "," & "tb1" & "." & "H0174" & " as " & "tb1_H0174"
        strSQL &= "," & "tb1" & "." & "H0175" & " as " & "tb1_H0175"
        strSQL &= "," & "tb1" & "." & "H0211" & " as " & "tb1_H0211"
        strSQL &= "," & "tb1" & "." & "H0212" & " as " & "tb1_H0212"
        strSQL &= "," & "tb1" & "." & "H0214" & " as " & "tb1_H0214"
        ' The H09xx columns act as per-row switches. When one equals 1, the paired rate stored in
        ' the row (for example H0902 with H0214) is used instead of the value from 組合調整率.
        strSQL &= "," & "tb1" & "." & "H0902" & " as " & "tb1_H0902"
        strSQL &= "," & "tb1" & "." & "H0216" & " as " & "tb1_H0216"
        strSQL &= "," & "tb1" & "." & "H0903" & " as " & "tb1_H0903"
        strSQL &= "," & "tb1" & "." & "H0904" & " as " & "tb1_H0904"
        strSQL &= "," & "tb1" & "." & "H0218" & " as " & "tb1_H0218"
        strSQL &= "," & "tb1" & "." & "H0905" & " as " & "tb1_H0905"
        strSQL &= "," & "tb1" & "." & "H0223" & " as " & "tb1_H0223"
        strSQL &= "," & "tb1" & "." & "H0901" & " as " & "tb1_H0901"
        strSQL &= "," & "tb1" & "." & "H0224" & " as " & "tb1_H0224"
        strSQL &= "," & "tb1" & "." & "H0906" & " as " & "tb1_H0906"
        strSQL &= "," & "tb1" & "." & "H0225" & " as " & "tb1_H0225"
        strSQL &= "," & "tb1" & "." & "H0907" & " as " & "tb1_H0907"
        strSQL &= "," & "tb1" & "." & "H0226" & " as " & "tb1_H0226"
        strSQL &= "," & "tb1" & "." & "H0908" & " as " & "tb1_H0908"
        strSQL &= "," & "tb1" & "." & "H0227" & " as " & "tb1_H0227"
        strSQL &= "," & "tb1" & "." & "H0909" & " as " & "tb1_H0909"
        strSQL &= "," & "tb1" & "." & "H0221" & " as " & "tb1_H0221"
        strSQL &= "," & "tb1" & "." & "H0222" & " as " & "tb1_H0222"
        strSQL &= "," & "tb1" & "." & "H0231" & " as " & "tb1_H0231"
        strSQL &= "," & "tb1" & "." & "H0232" & " as " & "tb1_H0232"
        strSQL &= " from " & "HENY13" & " as " & "tb1"
        ' In both scopes the insurer code must lie between 300 and 887, so with Category 0 an
        ' InsurerNumber outside that range selects nothing. Category is inlined as a literal, so
        ' at most one branch of the OR can be true. The scalar subquery compares the SEL of the
        ' matching 保険者マスタ row to 1.
        strSQL &= "  where " & "tb1" & "." & "NENDO" & " = " & " '" & FiscalYear & "' " _
            & " and " & " " & "tb1" & "." & "TCD" & " = " & " " & PrefectureNumber.ToString & " " _
            & " and " & " ((" & "tb1" & "." & "HCD" & " = " & " " & InsurerNumber.ToString & " " _
             & " and   " & Category.ToString & " = 0) or ( " _
             & "(select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1 " _
             & " and   " & Category.ToString & "= 1)) " _
             & " and " & " " & "tb1" & "." & "HCD" & " between " & 300 & " and " & 887 & " "
        Try
            ' The reader stays open for the whole loop while each row's UPDATE runs through
            ' _database.
            dr = _database.ExecuteSql2(strSQL)
            ' With no matching rows the loop is skipped, and the method returns True without
            ' writing anything.
            If (dr.HasRows = True) Then
                While (dr.Read() = True)
                    Dim w対象期間 As Date = dr("tb1_NENDO")
                    Dim w保険者 As Decimal = dr("tb1_HCD")
                    ' Every Refer2 call below filters on the current row's NENDO, TCD and HCD, so
                    ' each figure belongs to that insurer and year. The base amount is
                    ' HENY111.H0535 minus HENY08032.H5363 plus HENY08032.H5393; for example 1,000
                    ' - 50 + 20 gives 970.
                    Dim w合計金額 As Decimal = Refer2("HENY111", "H0535",
                                            "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "") _
                                        - Refer2("HENY08032", "H5363",
                                            "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "") _
                                        + Refer2("HENY08032", "H5393",
                                            "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")

                    ' Visit count from HENY111.H0073. It feeds the outpatient figure w外来一般公費 and
                    ' is added into H0061.
                    Dim w受診件数 As Decimal = Refer2("HENY111", "H0073",
                                            "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")

                    ' The row's own H0053 becomes a percentage rate rounded to one decimal place.
                    Dim w一般受診 As Decimal = _commonHelper.Round(dr("tb1_H0053"), 1, enmRoundType.ROUND_OFF)
                    ' Refer2 is given a product such as H5373*H5423 as the value to read. Each
                    ' product is rounded at 0 places with ROUND_DOWN before being subtracted or
                    ' added, so rounding happens per term rather than on the final sum.
                    Dim w高額合計金額 As Decimal = Refer2("HENY112", "H0535",
                                            "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "") _
                                        - _commonHelper.Round(Refer2("HENY08032", "H5373*H5423",
                                            "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), ""), 0, enmRoundType.ROUND_DOWN) _
                                        + _commonHelper.Round(Refer2("HENY08032", "H5403*H5423",
                                            "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), ""), 0, enmRoundType.ROUND_DOWN)

                    Dim w高額一般合計件数 As Decimal = Refer2("HENY08032", "H5254",
                                            "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")

                    Dim w高額薬剤合計件数 As Decimal = Refer2("HENY08032", "H5264",
                                            "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim w高額療養部分一般合計件数 As Decimal = Refer2("HENY08032", "H5294",
                                            "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")

                    ' This follows the same pattern as w高額合計金額 with four H5424 products. Those
                    ' four products are fetched again one by one further down for the 再審査 amounts,
                    ' and the two places are computed independently of each other.
                    Dim w高額合計件数 As Decimal = Refer2("HENY08032", "H5444",
                                            "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "") _
                                        - _commonHelper.Round(Refer2("HENY08032", "H5371*H5424",
                                            "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), ""), 0, enmRoundType.ROUND_DOWN) _
                                        + _commonHelper.Round(Refer2("HENY08032", "H5401*H5424",
                                            "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), ""), 0, enmRoundType.ROUND_DOWN) _
                                        - _commonHelper.Round(Refer2("HENY08032", "H5372*H5424",
                                            "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), ""), 0, enmRoundType.ROUND_DOWN) _
                                        + _commonHelper.Round(Refer2("HENY08032", "H5402*H5424",
                                            "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), ""), 0, enmRoundType.ROUND_DOWN)
                    ' If the row's H0902 is 1, the stored H0214 is used. Otherwise the rate is 定率2
                    ' from 組合調整率 for this insurer with HJKBN = 1. Either way the result is rounded
                    ' to one decimal place. H0214 is later overwritten with this rate, so a later
                    ' run with H0902 = 1 reuses whatever rate this run settled on.
                    Dim w困難度該当 As Decimal = _commonHelper.Round(If(dr("tb1_H0902") = 1, dr("tb1_H0214"), Refer2("組合調整率", "定率2",
                                    "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "HJKBN" & " = " & "1", "")), 1, enmRoundType.ROUND_OFF)
                    ' The percentage is applied to the base amount. For the TCD 13 / HCD 303 pair,
                    ' the rounded H5393*H5424 product and the negated rounded H5363*H5424 product
                    ' are first folded into the base; every other insurer uses the plain base.
                    ' Example: base 1,000 at rate 12.5 gives 1000*12.5/100 = 125, then rounded at
                    ' 0 places with ROUND_DOWN.
                    Dim w一般該当 As Decimal = _commonHelper.Round(If(dr("tb1_TCD") = 13 And dr("tb1_HCD") = 303,
                        (w合計金額 _
                        - (-_commonHelper.Round(Refer2("HENY08032", "H5363*H5424",
                        "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), ""), 0, enmRoundType.ROUND_DOWN) _
                        + _commonHelper.Round(Refer2("HENY08032", "H5393*H5424",
                        "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), ""), 0, enmRoundType.ROUND_DOWN))) _
                        * w困難度該当 / 100,
                        w合計金額 * w困難度該当 / 100), 0, enmRoundType.ROUND_DOWN)
                    ' The remaining rates use the same switch pattern: H0903/H0216/定率4 here, then
                    ' H0905/H0218/定率6 and H0906/H0223/定率7.
                    Dim w後発手数料該当 As Decimal = _commonHelper.Round(If(dr("tb1_H0903") = 1, dr("tb1_H0216"), Refer2("組合調整率", "定率4",
                                    "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "HJKBN" & " = " & "1", "")), 1, enmRoundType.ROUND_OFF)
                    Dim w長内年月日該当 As Decimal = _commonHelper.Round(If(dr("tb1_H0905") = 1, dr("tb1_H0218"), Refer2("組合調整率", "定率6",
                                    "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "HJKBN" & " = " & "1", "")), 1, enmRoundType.ROUND_OFF)
                    Dim w長内公費該当 As Decimal = _commonHelper.Round(If(dr("tb1_H0906") = 1, dr("tb1_H0223"), Refer2("組合調整率", "定率7",
                                    "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "HJKBN" & " = " & "1", "")), 1, enmRoundType.ROUND_OFF)
                    ' For TCD 13 / HCD 303 a fixed formula replaces the rates: H5252 is quartered
                    ' and rounded, then taken at 32 percent, e.g. 1,000 gives 250 and then 80.
                    ' Otherwise H5251 is scaled by the 困難度 rate and H5252 by the 長内公費 rate, and
                    ' each is rounded at 0 places before adding. The If operator evaluates only
                    ' the chosen branch, so the other branch's lookups are not run.
                    Dim w高額一般該当 As Decimal = If(dr("tb1_TCD") = 13 And dr("tb1_HCD") = 303,
                        _commonHelper.Round(_commonHelper.Round(Refer2("HENY08032", "H5252*1/4",
                        "NENDO = '" & w対象期間 & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), ""), 0, enmRoundType.ROUND_DOWN) * 32 / 100, 0, enmRoundType.ROUND_DOWN),
                        _commonHelper.Round(Refer2("HENY08032", "H5251",
                        "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "") _
                        * w困難度該当 / 100, 0, enmRoundType.ROUND_DOWN) _
                        + _commonHelper.Round(Refer2("HENY08032", "H5252",
                        "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "") _
                        * w長内公費該当 / 100, 0, enmRoundType.ROUND_DOWN))
                    ' The TCD 13 / HCD 303 pair gets zero. Otherwise H5291 and H5292 are scaled by
                    ' the same two rates as in w高額一般該当, each rounded separately.
                    Dim w再審査高額減額該当 As Decimal = _commonHelper.Round(If(dr("tb1_TCD") = 13 And dr("tb1_HCD") = 303, 0,
                        _commonHelper.Round(Refer2("HENY08032", "H5291",
                        "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "") _
                        * w困難度該当 / 100, 0, enmRoundType.ROUND_DOWN) _
                        + _commonHelper.Round(Refer2("HENY08032", "H5292",
                        "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "") _
                        * w長内公費該当 / 100, 0, enmRoundType.ROUND_DOWN)), 0, enmRoundType.ROUND_DOWN)
                    ' The rate comes from switch H0901 with stored rate H0224, or from 定率8. It
                    ' scales the 半額 adjustment in w再審査半額該当.
                    Dim w高額困難該当 As Decimal = _commonHelper.Round(If(dr("tb1_H0901") = 1, dr("tb1_H0224"), Refer2("組合調整率", "定率8",
                                    "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "HJKBN" & " = " & "1", "")), 1, enmRoundType.ROUND_OFF)

                    ' These two rounded products are the same terms used inside w高額合計件数. Here they
                    ' adjust H5441 before the 後発手数料 rate is applied.
                    Dim w再審査高額公費該当 As Decimal = _commonHelper.Round(Refer2("HENY08032", "H5371*H5424",
                        "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), ""), 0, enmRoundType.ROUND_DOWN)
                    Dim w保険者一部負担金 As Decimal = _commonHelper.Round(Refer2("HENY08032", "H5401*H5424",
                        "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), ""), 0, enmRoundType.ROUND_DOWN)
                    ' Example: H5441 = 500 with products 40 and 10 at rate 20.0 gives (500 - 40 +
                    ' 10) * 20 / 100 = 94, rounded at 0 places with ROUND_DOWN.
                    Dim w再審査支給減額該当 As Decimal = _commonHelper.Round((Refer2("HENY08032", "H5441",
                        "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "") - w再審査高額公費該当 + w保険者一部負担金) _
                        * w後発手数料該当 / 100, 0, enmRoundType.ROUND_DOWN)

                    Dim w再審査一般半額該当 As Decimal = _commonHelper.Round(Refer2("HENY08032", "H5372*H5424",
                        "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), ""), 0, enmRoundType.ROUND_DOWN)
                    Dim w再審査高額半額該当 As Decimal = _commonHelper.Round(Refer2("HENY08032", "H5402*H5424",
                        "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), ""), 0, enmRoundType.ROUND_DOWN)
                    ' The formula is (H5442 minus the rounded H5372*H5424, plus the rounded
                    ' H5402*H5424) times the 高額困難 rate.
                    Dim w再審査半額該当 As Decimal = _commonHelper.Round((Refer2("HENY08032", "H5442",
                        "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "") - w再審査一般半額該当 + w再審査高額半額該当) _
                        * w高額困難該当 / 100, 0, enmRoundType.ROUND_DOWN)
                    ' The TCD 13 / HCD 303 pair gets zero. For other insurers the two adjusted
                    ' amounts are summed and rounded again at 0 places.
                    Dim w再審査該当 As Decimal = If(dr("tb1_TCD") = 13 And dr("tb1_HCD") = 303, 0, _commonHelper.Round(w再審査支給減額該当 + w再審査半額該当, 0, enmRoundType.ROUND_DOWN))
                    ' Switches H0908/H0226/定率10 and H0909/H0227/定率11 set two further rates. The
                    ' first rate scales H5462 and the second scales H5262.
                    Dim w高額再審査1該当 As Decimal = _commonHelper.Round(If(dr("tb1_H0908") = 1, dr("tb1_H0226"), Refer2("組合調整率", "定率10",
                                    "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "HJKBN" & " = " & "1", "")), 1, enmRoundType.ROUND_OFF)
                    Dim w高額再審査2該当 As Decimal = _commonHelper.Round(If(dr("tb1_H0909") = 1, dr("tb1_H0227"), Refer2("組合調整率", "定率11",
                                    "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "HJKBN" & " = " & "1", "")), 1, enmRoundType.ROUND_OFF)

                    ' The TCD 13 / HCD 303 pair gets zero. Otherwise the value is H5261 at the
                    ' 長内年月日 rate plus H5262 at the 高額再審査2 rate. The HCD filter here is built from
                    ' w保険者, which was read from the same tb1_HCD column.
                    Dim w再審査後減額該当 As Decimal = If(dr("tb1_TCD") = 13 And dr("tb1_HCD") = 303, 0, _commonHelper.Round(Refer2("HENY08032", "H5261", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & w保険者, "") * w長内年月日該当 / 100, 0, enmRoundType.ROUND_DOWN) + _commonHelper.Round(Refer2("HENY08032", "H5262", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & w保険者, "") * w高額再審査2該当 / 100, 0, enmRoundType.ROUND_DOWN))

                    ' This value is taken unrounded and written both to H0231 and into the H0141
                    ' count total.
                    Dim w合計再審査該当 As Decimal = Refer2("HENY08032", "H5464", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim w再審査減額該当 As Decimal = _commonHelper.Round(Refer2("HENY08032", "H5462", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "") * w高額再審査1該当 / 100, 0, enmRoundType.ROUND_DOWN)
                    ' The outpatient figure is a fixed 25 percent of the visit count plus the
                    ' count at the H0053 rate, with each term rounded separately. Example: 10
                    ' visits at rate 3.0 give 2.5 and 0.3, and each is rounded at 0 places with
                    ' ROUND_DOWN before adding.
                    Dim w外来一般公費 As Decimal = _commonHelper.Round(_commonHelper.Round(w受診件数 * 25 / 100, 0, enmRoundType.ROUND_DOWN) + _commonHelper.Round(w受診件数 * w一般受診 / 100, 0, enmRoundType.ROUND_DOWN), 0, enmRoundType.ROUND_DOWN)
                    ' Several variables from here on are plain copies of another: w外来一般公外,
                    ' w一般療外入公費, w高額合計外公費 and w一部負担金公費外. So w本人 always equals w合計 and w入院外 equals
                    ' w入外, and paired columns such as H0011/H0013 receive identical values.
                    Dim w外来一般公外 As Decimal = w外来一般公費
                    ' This is a fixed 13 percent of the high-cost total amount, rounded at 0
                    ' places with ROUND_DOWN; e.g. 1,000 gives 130.
                    Dim w一般入院公費 As Decimal = _commonHelper.Round(w高額合計金額 * 13 / 100, 0, enmRoundType.ROUND_DOWN)
                    Dim w一般療入外 As Decimal = w合計金額 + w高額合計金額
                    Dim w一般療入公 As Decimal = w一般該当 + w一般入院公費
                    Dim w一般療外入公費 As Decimal = w一般療入公
                    Dim w高額合計公費 As Decimal = w高額一般該当 + w再審査後減額該当 + w再審査減額該当
                    Dim w高額合計外公費 As Decimal = w高額合計公費
                    Dim w一部負担金公費 As Decimal = w再審査高額減額該当 + w再審査該当
                    Dim w一部負担金公費外 As Decimal = w一部負担金公費
                    ' The sum of the general, 一部負担金 and 高額 amounts; H0031 later adds the
                    ' outpatient figure on top.
                    Dim w合計 As Decimal = w一般療入公 + w一部負担金公費 + w高額合計公費
                    Dim w本人 As Decimal = w一般療外入公費 + w一部負担金公費外 + w高額合計外公費
                    Dim w入外 As Decimal = w外来一般公費
                    Dim w入院外 As Decimal = w外来一般公外
                    ' The switch columns are read back so the UPDATE writes them unchanged. H0904
                    ' and H0907 are read here too, but the UPDATE sets both to 0 rather than
                    ' copying them.
                    Dim w高額困難使用 As Decimal = dr("tb1_H0901")
                    Dim w困難度該当使用 As Decimal = dr("tb1_H0902")
                    Dim w後発手数料使用 As Decimal = dr("tb1_H0903")
                    Dim w施設調整額 As Decimal = dr("tb1_H0904")
                    Dim w長内年月日使用 As Decimal = dr("tb1_H0905")
                    Dim w長内公費該当使用 As Decimal = dr("tb1_H0906")
                    Dim w被保険者隔月月数 As Decimal = dr("tb1_H0907")
                    Dim w高額再審査1使用 As Decimal = dr("tb1_H0908")
                    Dim w高額再審査2使用 As Decimal = dr("tb1_H0909")
                    Dim strSQLu As String = ""
                    ' Values are concatenated as text, so each Decimal is converted with the
                    ' current culture's number format. Columns written as a literal 0 (H0012,
                    ' H0022, H0032 and others) are reset on every run.
                    strSQLu = "UPDATE " & "HENY13" & " SET "

                    strSQLu &= " " & "H0011" & " = " & " " & w合計
                    strSQLu &= "," & "H0012" & " = " & " " & 0
                    strSQLu &= "," & "H0013" & " = " & " " & w本人
                    strSQLu &= "," & "H0021" & " = " & " " & w入外
                    strSQLu &= "," & "H0022" & " = " & " " & 0
                    strSQLu &= "," & "H0023" & " = " & " " & w入院外
                    ' H0031 adds the outpatient figure to the grand total, and H0033 does the same
                    ' with the copies, so H0033 equals H0031.
                    strSQLu &= "," & "H0031" & " = " & " " & (w合計 + w入外)
                    strSQLu &= "," & "H0032" & " = " & " " & 0
                    strSQLu &= "," & "H0033" & " = " & " " & (w本人 + w入院外)
                    strSQLu &= "," & "H0041" & " = " & " " & w合計金額
                    strSQLu &= "," & "H0042" & " = " & " " & _commonHelper.Round(w一般該当, 0, enmRoundType.ROUND_DOWN)
                    strSQLu &= "," & "H0051" & " = " & " " & w受診件数
                    strSQLu &= "," & "H0052" & " = " & " " & _commonHelper.Round(w外来一般公費, 0, enmRoundType.ROUND_DOWN)
                    strSQLu &= "," & "H0054" & " = " & " " & 0
                    strSQLu &= "," & "H0055" & " = " & " " & w外来一般公外
                    strSQLu &= "," & "H0061" & " = " & " " & (w一般療入外 + w受診件数)
                    strSQLu &= "," & "H0062" & " = " & " " & (w一般療入公 + w外来一般公費)
                    strSQLu &= "," & "H0064" & " = " & " " & 0
                    strSQLu &= "," & "H0065" & " = " & " " & (w一般療外入公費 + w外来一般公外)
                    strSQLu &= "," & "H0081" & " = " & " " & w高額合計金額
                    strSQLu &= "," & "H0082" & " = " & " " & _commonHelper.Round(w一般入院公費, 0, enmRoundType.ROUND_DOWN)
                    strSQLu &= "," & "H0091" & " = " & " " & w一般療入外
                    strSQLu &= "," & "H0092" & " = " & " " & w一般療入公
                    strSQLu &= "," & "H0093" & " = " & " " & 0
                    strSQLu &= "," & "H0094" & " = " & " " & 0
                    strSQLu &= "," & "H0095" & " = " & " " & w一般療外入公費
                    strSQLu &= "," & "H0121" & " = " & " " & w高額一般合計件数
                    strSQLu &= "," & "H0122" & " = " & " " & w高額一般該当
                    strSQLu &= "," & "H0131" & " = " & " " & w高額薬剤合計件数
                    strSQLu &= "," & "H0132" & " = " & " " & w再審査後減額該当
                    ' H0141 adds three counts: 高額一般, 高額薬剤 and the unrounded H5464 figure.
                    strSQLu &= "," & "H0141" & " = " & " " & (w高額一般合計件数 + w高額薬剤合計件数 + w合計再審査該当)
                    strSQLu &= "," & "H0142" & " = " & " " & w高額合計公費
                    strSQLu &= "," & "H0143" & " = " & " " & 0
                    strSQLu &= "," & "H0144" & " = " & " " & 0
                    strSQLu &= "," & "H0145" & " = " & " " & w高額合計外公費
                    strSQLu &= "," & "H0151" & " = " & " " & w高額療養部分一般合計件数
                    strSQLu &= "," & "H0152" & " = " & " " & _commonHelper.Round(w再審査高額減額該当, 0, enmRoundType.ROUND_DOWN)
                    strSQLu &= "," & "H0171" & " = " & " " & (w高額療養部分一般合計件数 + w高額合計件数)
                    strSQLu &= "," & "H0172" & " = " & " " & w一部負担金公費
                    strSQLu &= "," & "H0173" & " = " & " " & 0
                    strSQLu &= "," & "H0174" & " = " & " " & 0
                    strSQLu &= "," & "H0175" & " = " & " " & w一部負担金公費外
                    strSQLu &= "," & "H0211" & " = " & " " & w高額合計件数
                    strSQLu &= "," & "H0212" & " = " & " " & w再審査該当
                    ' The rates actually used are written back to their stored columns after
                    ' another one-decimal rounding. The stored columns therefore hold this run's
                    ' rate even when it came from 組合調整率.
                    strSQLu &= "," & "H0214" & " = " & " " & _commonHelper.Round(w困難度該当, 1, enmRoundType.ROUND_OFF)
                    strSQLu &= "," & "H0216" & " = " & " " & _commonHelper.Round(w後発手数料該当, 1, enmRoundType.ROUND_OFF)
                    strSQLu &= "," & "H0218" & " = " & " " & _commonHelper.Round(w長内年月日該当, 1, enmRoundType.ROUND_OFF)
                    strSQLu &= "," & "H0223" & " = " & " " & _commonHelper.Round(w長内公費該当, 1, enmRoundType.ROUND_OFF)
                    strSQLu &= "," & "H0224" & " = " & " " & _commonHelper.Round(w高額困難該当, 1, enmRoundType.ROUND_OFF)
                    strSQLu &= "," & "H0226" & " = " & " " & _commonHelper.Round(w高額再審査1該当, 1, enmRoundType.ROUND_OFF)
                    strSQLu &= "," & "H0227" & " = " & " " & _commonHelper.Round(w高額再審査2該当, 1, enmRoundType.ROUND_OFF)
                    strSQLu &= "," & "H0221" & " = " & " " & 0
                    strSQLu &= "," & "H0222" & " = " & " " & 0
                    strSQLu &= "," & "H0231" & " = " & " " & w合計再審査該当
                    strSQLu &= "," & "H0232" & " = " & " " & w再審査減額該当
                    strSQLu &= "," & "H0901" & " = " & " " & w高額困難使用
                    strSQLu &= "," & "H0902" & " = " & " " & w困難度該当使用
                    strSQLu &= "," & "H0903" & " = " & " " & w後発手数料使用
                    strSQLu &= "," & "H0904" & " = " & " " & 0
                    strSQLu &= "," & "H0905" & " = " & " " & w長内年月日使用
                    strSQLu &= "," & "H0906" & " = " & " " & w長内公費該当使用
                    strSQLu &= "," & "H0908" & " = " & " " & w高額再審査1使用
                    strSQLu &= "," & "H0907" & " = " & " " & 0
                    strSQLu &= "," & "H0909" & " = " & " " & w高額再審査2使用
                    ' One UPDATE is issued per selected row, keyed by that row's PKSEQ. A failure
                    ' on one row ends the loop, and rows already written are not revisited by this
                    ' method.
                    strSQLu += " where " & "PKSEQ" & " = " & dr("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(strSQLu)
                End While
            End If
            ' This line is reached only after every selected row has been written.
            myReturnValue = True
        Catch ex As Exception
            ' Adds the method name in front of the message and keeps the original exception as
            ' InnerException.
            Throw New Exception("H12更 " & ex.Message, ex)
        Finally
            ' dr is still Nothing when ExecuteSql2 itself throws, hence the check before Dispose.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try
        Return myReturnValue
    End Function
End Class
