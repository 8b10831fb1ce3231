' Recalculates allocation ratios and allocated amounts for each HENY08021 row of the fiscal year
' and prefecture held by the class, for one insurer or for every insurer flagged in 保険者マスタ. For
' each selected row, it pulls figures through Refer2 from HENY10112, HENY072 and HENY08021A and
' combines them with the row's own H20410x and H20460x values. It then writes the results back
' with one UPDATE per row, keyed by PKSEQ. The UPDATEs run while the select reader is still open.
' Any failure is rethrown with the method name prepended.
Imports System.Data.Odbc

Partial Public Class ClsKousinH

    ''' <summary>
    ''' gikbn1 picks the row set: 0 limits the update to InsurerNumber, 1 covers every insurer whose
    ''' master row has SEL = 1, and any other value matches no row. The result is True on every
    ''' normal return, because the Catch block always rethrows.
    ''' </summary>
    Public Function H0702更23(ByVal gikbn1 As Integer) As Boolean

        ' The reader is created inside the Try, but the Finally block disposes it, so it must
        ' start as Nothing for the null check there to work.
        Dim dbReader As OdbcDataReader = Nothing 'DataReader宣言

        ' Set to True only after every selected row has been updated.
        Dim flag As Boolean = False

        Dim strSQL As String = ""

        'SQL文の設定
        strSQL = "select "
        ' Every column gets a "tb1_" alias, and the loop reads values by those aliases, so a
        ' column renamed here must also be renamed in the dbReader(...) lookups below.
        strSQL = strSQL & " tb1.PKSEQ as tb1_PKSEQ"
        strSQL = strSQL & ",tb1.NENDO as tb1_NENDO"
        strSQL = strSQL & ",tb1.TUKI as tb1_TUKI"
        strSQL = strSQL & ",tb1.TCD as tb1_TCD"
        strSQL = strSQL & ",tb1.HCD as tb1_HCD"
        strSQL = strSQL & ",tb1.DIV as tb1_DIV"
        strSQL = strSQL & ",tb1.CHKKEY as tb1_CHKKEY"
        strSQL = strSQL & ",tb1.H2021 as tb1_H2021"
        strSQL = strSQL & ",tb1.H2022 as tb1_H2022"
        strSQL = strSQL & ",tb1.H2023 as tb1_H2023"
        strSQL = strSQL & ",tb1.H2031 as tb1_H2031"
        strSQL = strSQL & ",tb1.H2032 as tb1_H2032"
        strSQL = strSQL & ",tb1.H2033 as tb1_H2033"
        strSQL = strSQL & ",tb1.H204101 as tb1_H204101"
        strSQL = strSQL & ",tb1.H204102 as tb1_H204102"
        strSQL = strSQL & ",tb1.H204103 as tb1_H204103"
        strSQL = strSQL & ",tb1.H204104 as tb1_H204104"
        strSQL = strSQL & ",tb1.H204105 as tb1_H204105"
        strSQL = strSQL & ",tb1.H204106 as tb1_H204106"
        strSQL = strSQL & ",tb1.H204107 as tb1_H204107"
        strSQL = strSQL & ",tb1.H204108 as tb1_H204108"
        strSQL = strSQL & ",tb1.H204109 as tb1_H204109"
        strSQL = strSQL & ",tb1.H204201 as tb1_H204201"
        strSQL = strSQL & ",tb1.H204202 as tb1_H204202"
        strSQL = strSQL & ",tb1.H204203 as tb1_H204203"
        strSQL = strSQL & ",tb1.H204204 as tb1_H204204"
        strSQL = strSQL & ",tb1.H204205 as tb1_H204205"
        strSQL = strSQL & ",tb1.H204206 as tb1_H204206"
        strSQL = strSQL & ",tb1.H204207 as tb1_H204207"
        strSQL = strSQL & ",tb1.H204208 as tb1_H204208"
        strSQL = strSQL & ",tb1.H204209 as tb1_H204209"
        strSQL = strSQL & ",tb1.H204301 as tb1_H204301"
        strSQL = strSQL & ",tb1.H204302 as tb1_H204302"
        strSQL = strSQL & ",tb1.H204303 as tb1_H204303"
        strSQL = strSQL & ",tb1.H204304 as tb1_H204304"
        strSQL = strSQL & ",tb1.H204305 as tb1_H204305"
        strSQL = strSQL & ",tb1.H204306 as tb1_H204306"
        strSQL = strSQL & ",tb1.H204307 as tb1_H204307"
        strSQL = strSQL & ",tb1.H204308 as tb1_H204308"
        strSQL = strSQL & ",tb1.H204309 as tb1_H204309"
        strSQL = strSQL & ",tb1.H204601 as tb1_H204601"
        strSQL = strSQL & ",tb1.H204602 as tb1_H204602"
        strSQL = strSQL & ",tb1.H204603 as tb1_H204603"
        strSQL = strSQL & ",tb1.H204604 as tb1_H204604"
        strSQL = strSQL & ",tb1.H204605 as tb1_H204605"
        strSQL = strSQL & ",tb1.H204606 as tb1_H204606"
        strSQL = strSQL & ",tb1.H204607 as tb1_H204607"
        strSQL = strSQL & ",tb1.H204608 as tb1_H204608"
        strSQL = strSQL & ",tb1.H204609 as tb1_H204609"
        strSQL = strSQL & ",tb1.H204701 as tb1_H204701"
        strSQL = strSQL & ",tb1.H204702 as tb1_H204702"
        strSQL = strSQL & ",tb1.H204703 as tb1_H204703"
        strSQL = strSQL & ",tb1.H204704 as tb1_H204704"
        strSQL = strSQL & ",tb1.H204705 as tb1_H204705"
        strSQL = strSQL & ",tb1.H204706 as tb1_H204706"
        strSQL = strSQL & ",tb1.H204707 as tb1_H204707"
        strSQL = strSQL & ",tb1.H204708 as tb1_H204708"
        strSQL = strSQL & ",tb1.H204709 as tb1_H204709"
        ' Of the H21xx columns, only these six are selected; the loop does not read them back from
        ' the reader but recomputes them or takes them from HENY08021A.
        strSQL = strSQL & ",tb1.H2171 as tb1_H2171"

        strSQL = strSQL & ",tb1.H2173 as tb1_H2173"

        strSQL = strSQL & ",tb1.H2177 as tb1_H2177"

        strSQL = strSQL & ",tb1.H2181 as tb1_H2181"
        strSQL = strSQL & ",tb1.H2183 as tb1_H2183"
        strSQL = strSQL & ",tb1.H2187 as tb1_H2187"

        ' FiscalYear is compared as a quoted string, while PrefectureNumber and InsurerNumber are
        ' inserted as bare numbers.
        strSQL = strSQL & " from HENY08021 as tb1"
        strSQL = strSQL & "  where tb1.NENDO =  '" & FiscalYear & "' "
        strSQL = strSQL & " and  tb1.TCD =  " & PrefectureNumber.ToString + " "
        strSQL = strSQL & " and  ((tb1.HCD =  " & InsurerNumber.ToString + " "
        ' gikbn1 is embedded as a literal, so the condition "n = 0" is a constant true or false
        ' that switches the first branch on or off.
        strSQL = strSQL & " and   " & gikbn1.ToString & " = 0)"
        ' The second branch keeps a row only when the matching 保険者マスタ row has SEL = 1 and gikbn1
        ' is 1. If no master row exists, the subquery yields NULL, and the comparison does not
        ' keep the row.
        strSQL = strSQL & " or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD) "
        strSQL = strSQL & " = 1  and   " & gikbn1.ToString & "= 1)) "
        ' This range applies to both branches, so with gikbn1 = 0 an InsurerNumber outside 300–887
        ' selects nothing and the method still returns True.
        strSQL = strSQL & " and  tb1.HCD between 300 and 887 "

        Try

            'SQL文の実行
            dbReader = _database.ExecuteSql2(strSQL)

            ' With no matching rows, nothing is updated, and the method still succeeds.
            If dbReader.HasRows Then
                While dbReader.Read
                    '計算対象
                    'UPDATE分の計算対象
                    Dim wkHP As Decimal = Refer2("HENY10112", "H0011-H0014+H0071-H0074+H0171-H0174", "NENDO = '" & dbReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dbReader("tb1_TCD") & " And " & "HCD" & " = " & dbReader("tb1_HCD"), "")
                    ' wkHP and wkHQ are each the result of one arithmetic expression over
                    ' HENY10112 columns for the same NENDO/TCD/HCD. Whether either one is nonzero
                    ' decides, further down, between freshly computed ratios and carried-over or
                    ' remainder values.
                    Dim wkHQ As Decimal = Refer2("HENY10112", "H0031-H0034+H0051-H0054+H0091-H0094+H0111-H0114+H0161-H0164", "NENDO = '" & dbReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dbReader("tb1_TCD") & " And " & "HCD" & " = " & dbReader("tb1_HCD"), "")

                    ' wkHR–wkHZ are the row's own H204101–H204109 amounts. They become the
                    ' numerators of the new ratios and are written back unchanged.
                    Dim wkHR As Decimal = dbReader("tb1_H204101") '食費（朝）
                    Dim wkHS As Decimal = dbReader("tb1_H204102") '食費（昼）
                    Dim wkHT As Decimal = dbReader("tb1_H204103") '食費（夕）
                    Dim wkHU As Decimal = dbReader("tb1_H204104") '介護老人保健施設
                    Dim wkHV As Decimal = dbReader("tb1_H204105") '介護療養施設
                    Dim wkHW As Decimal = dbReader("tb1_H204106") '認知症対応型老人共同生活援助
                    Dim wkHX As Decimal = dbReader("tb1_H204107") '居宅療養管理指導
                    Dim wkHY As Decimal = dbReader("tb1_H204108") '通所リハ（介護療養施設分を除く）
                    Dim wkHZ As Decimal = dbReader("tb1_H204109") '短期入所療養（介護療養施設分を除く）
                    ' wkIA–wkII (H204601–H204609) are also written back unchanged. Each one
                    ' multiplies the matching allocated amount to produce H204701–H204709.
                    Dim wkIA As Decimal = dbReader("tb1_H204601") '食費（朝)
                    Dim wkIB As Decimal = dbReader("tb1_H204602") '食費（昼)
                    Dim wkIC As Decimal = dbReader("tb1_H204603") '食費（夕)
                    Dim wkID As Decimal = dbReader("tb1_H204604") '介護老人保健施設
                    Dim wkIE As Decimal = dbReader("tb1_H204605") '介護療養施設
                    Dim wkIF As Decimal = dbReader("tb1_H204606") '認知症対応型共同生活介護
                    Dim wkIG As Decimal = dbReader("tb1_H204607") '特定施設入居者生活介護
                    Dim wkIH As Decimal = dbReader("tb1_H204608") '福祉用具貸与
                    Dim wkII As Decimal = dbReader("tb1_H204609") '居宅療養管理指導
                    ' Sum of the nine H2041xx amounts; stored as H2171 and included in the ratio
                    ' denominator wkJG.
                    Dim wkIJ As Decimal = wkHR + wkHS + wkHT + wkHU + wkHV + wkHW + wkHX + wkHY + wkHZ '食費等の費用
                    ' wkIK is the total that is split by the ratios; it is stored as H2183.
                    Dim wkIK As Decimal = Refer2("HENY072", "H0184", "NENDO = '" & dbReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dbReader("tb1_TCD") & " And " & "HCD" & " = " & dbReader("tb1_HCD"), "")
                    ' wkIL–wkIT are the H204201–H204209 ratios held in HENY08021A for the same
                    ' key; they are subtracted as a block in every remainder-ratio calculation.
                    Dim wkIL As Decimal = Refer2("HENY08021A", "H204201", "NENDO = '" & dbReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dbReader("tb1_TCD") & " And " & "HCD" & " = " & dbReader("tb1_HCD"), "")
                    Dim wkIM As Decimal = Refer2("HENY08021A", "H204202", "NENDO = '" & dbReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dbReader("tb1_TCD") & " And " & "HCD" & " = " & dbReader("tb1_HCD"), "")
                    Dim wkIN As Decimal = Refer2("HENY08021A", "H204203", "NENDO = '" & dbReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dbReader("tb1_TCD") & " And " & "HCD" & " = " & dbReader("tb1_HCD"), "")
                    Dim wkIO As Decimal = Refer2("HENY08021A", "H204204", "NENDO = '" & dbReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dbReader("tb1_TCD") & " And " & "HCD" & " = " & dbReader("tb1_HCD"), "")
                    Dim wkIP As Decimal = Refer2("HENY08021A", "H204205", "NENDO = '" & dbReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dbReader("tb1_TCD") & " And " & "HCD" & " = " & dbReader("tb1_HCD"), "")
                    Dim wkIQ As Decimal = Refer2("HENY08021A", "H204206", "NENDO = '" & dbReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dbReader("tb1_TCD") & " And " & "HCD" & " = " & dbReader("tb1_HCD"), "")
                    Dim wkIR As Decimal = Refer2("HENY08021A", "H204207", "NENDO = '" & dbReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dbReader("tb1_TCD") & " And " & "HCD" & " = " & dbReader("tb1_HCD"), "")
                    Dim wkIS As Decimal = Refer2("HENY08021A", "H204208", "NENDO = '" & dbReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dbReader("tb1_TCD") & " And " & "HCD" & " = " & dbReader("tb1_HCD"), "")
                    Dim wkIT As Decimal = Refer2("HENY08021A", "H204209", "NENDO = '" & dbReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dbReader("tb1_TCD") & " And " & "HCD" & " = " & dbReader("tb1_HCD"), "")
                    ' wkIU–wkJC are the H204301–H204309 amounts from HENY08021A; they are
                    ' subtracted as a block when the first allocated amount is taken as a
                    ' remainder (wkAU).
                    Dim wkIU As Decimal = Refer2("HENY08021A", "H204301", "NENDO = '" & dbReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dbReader("tb1_TCD") & " And " & "HCD" & " = " & dbReader("tb1_HCD"), "")
                    Dim wkIV As Decimal = Refer2("HENY08021A", "H204302", "NENDO = '" & dbReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dbReader("tb1_TCD") & " And " & "HCD" & " = " & dbReader("tb1_HCD"), "")
                    Dim wkIW As Decimal = Refer2("HENY08021A", "H204303", "NENDO = '" & dbReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dbReader("tb1_TCD") & " And " & "HCD" & " = " & dbReader("tb1_HCD"), "")
                    Dim wkIX As Decimal = Refer2("HENY08021A", "H204304", "NENDO = '" & dbReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dbReader("tb1_TCD") & " And " & "HCD" & " = " & dbReader("tb1_HCD"), "")
                    Dim wkIY As Decimal = Refer2("HENY08021A", "H204305", "NENDO = '" & dbReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dbReader("tb1_TCD") & " And " & "HCD" & " = " & dbReader("tb1_HCD"), "")
                    Dim wkIZ As Decimal = Refer2("HENY08021A", "H204306", "NENDO = '" & dbReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dbReader("tb1_TCD") & " And " & "HCD" & " = " & dbReader("tb1_HCD"), "")
                    Dim wkJA As Decimal = Refer2("HENY08021A", "H204307", "NENDO = '" & dbReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dbReader("tb1_TCD") & " And " & "HCD" & " = " & dbReader("tb1_HCD"), "")
                    Dim wkJB As Decimal = Refer2("HENY08021A", "H204308", "NENDO = '" & dbReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dbReader("tb1_TCD") & " And " & "HCD" & " = " & dbReader("tb1_HCD"), "")
                    Dim wkJC As Decimal = Refer2("HENY08021A", "H204309", "NENDO = '" & dbReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dbReader("tb1_TCD") & " And " & "HCD" & " = " & dbReader("tb1_HCD"), "")
                    ' wkJD adds to the denominator wkJG, wkJE is subtracted in the H2033/H2023
                    ' remainders, and wkJF is added into H2187.
                    Dim wkJD As Decimal = Refer2("HENY08021A", "H2171", "NENDO = '" & dbReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dbReader("tb1_TCD") & " And " & "HCD" & " = " & dbReader("tb1_HCD"), "")
                    Dim wkJE As Decimal = Refer2("HENY08021A", "H2173", "NENDO = '" & dbReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dbReader("tb1_TCD") & " And " & "HCD" & " = " & dbReader("tb1_HCD"), "")
                    Dim wkJF As Decimal = Refer2("HENY08021A", "H2177", "NENDO = '" & dbReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dbReader("tb1_TCD") & " And " & "HCD" & " = " & dbReader("tb1_HCD"), "")
                    ' Denominator for every new ratio, stored as H2181. Example: HP = 100, HQ = 0,
                    ' HR = 50, HS = 30, other H2041xx = 0, JD = 20 gives wkJG = 100 + 0 + 80 + 20
                    ' = 200.
                    Dim wkJG As Decimal = wkHP + wkHQ + wkIJ + wkJD 'U２７食費等の費用・人数配分額の計
                    '新しい割合
                    Dim wkP4101 As Decimal = _commonHelper.Round(If(wkJG = 0, 0, wkHR / wkJG), 4, enmRoundType.ROUND_DOWN) '食費（朝）
                    Dim wkP4102 As Decimal = _commonHelper.Round(If(wkJG = 0, 0, wkHS / wkJG), 4, enmRoundType.ROUND_DOWN) '食費（昼）
                    Dim wkP4103 As Decimal = _commonHelper.Round(If(wkJG = 0, 0, wkHT / wkJG), 4, enmRoundType.ROUND_DOWN) '食費（夕）
                    Dim wkP4104 As Decimal = _commonHelper.Round(If(wkJG = 0, 0, wkHU / wkJG), 4, enmRoundType.ROUND_DOWN) '介護老人保健施設
                    Dim wkP4105 As Decimal = _commonHelper.Round(If(wkJG = 0, 0, wkHV / wkJG), 4, enmRoundType.ROUND_DOWN) '介護療養施設
                    Dim wkP4106 As Decimal = _commonHelper.Round(If(wkJG = 0, 0, wkHW / wkJG), 4, enmRoundType.ROUND_DOWN)
                    Dim wkP4107 As Decimal = _commonHelper.Round(If(wkJG = 0, 0, wkHX / wkJG), 4, enmRoundType.ROUND_DOWN)
                    Dim wkP4108 As Decimal = _commonHelper.Round(If(wkJG = 0, 0, wkHY / wkJG), 4, enmRoundType.ROUND_DOWN)
                    Dim wkP4109 As Decimal = _commonHelper.Round(If(wkJG = 0, 0, wkHZ / wkJG), 4, enmRoundType.ROUND_DOWN)

                    ' The remainder ratio for the first column leaves out wkP4101 and subtracts
                    ' the other eight new ratios plus the HENY08021A ratios, so any truncation
                    ' loss lands in the first column. Example: wkJG = 3, HR = HS = HT = 1,
                    ' wkIL–wkIT = 0 gives 1 - (0.3333 + 0.3333) = 0.3334.
                    Dim wkAK As Decimal = 1 - (wkP4102 + wkP4103 + wkP4104 + wkP4105 + wkP4106 + wkP4107 + wkP4108 + wkP4109 + wkIL + wkIM + wkIN + wkIO + wkIP + wkIQ + wkIR + wkIS + wkIT)

                    ' These copies equal the new ratios, so for columns 2–9 both branches of the
                    ' selections below give the same value.
                    Dim wkP4202 As Decimal = wkP4102
                    Dim wkP4203 As Decimal = wkP4103
                    Dim wkP4204 As Decimal = wkP4104
                    Dim wkP4205 As Decimal = wkP4105
                    Dim wkP4206 As Decimal = wkP4106
                    Dim wkP4207 As Decimal = wkP4107
                    Dim wkP4208 As Decimal = wkP4108
                    Dim wkP4209 As Decimal = wkP4109

                    '実績だしている場合は必ず割合を更新する
                    Dim wkZ4201 As Decimal = If(wkJG = 0, 0, If(wkHP <> 0 Or wkHQ <> 0, wkP4101, wkAK))
                    ' For each column: 0 when wkJG is 0, otherwise the new ratio when HP or HQ is
                    ' nonzero. Only wkZ4201 (the previous line) really switches, taking the
                    ' remainder wkAK when HP and HQ are both 0. These become H204201–H204209.
                    Dim wkAA4202 As Decimal = If(wkJG = 0, 0, If(wkHP <> 0 Or wkHQ <> 0, wkP4102, wkP4202))
                    Dim wkAB4203 As Decimal = If(wkJG = 0, 0, If(wkHP <> 0 Or wkHQ <> 0, wkP4103, wkP4203))
                    Dim wkAC4204 As Decimal = If(wkJG = 0, 0, If(wkHP <> 0 Or wkHQ <> 0, wkP4104, wkP4204))
                    Dim wkAD4205 As Decimal = If(wkJG = 0, 0, If(wkHP <> 0 Or wkHQ <> 0, wkP4105, wkP4205))
                    Dim wkAE4206 As Decimal = If(wkJG = 0, 0, If(wkHP <> 0 Or wkHQ <> 0, wkP4106, wkP4206))
                    Dim wkAF4207 As Decimal = If(wkJG = 0, 0, If(wkHP <> 0 Or wkHQ <> 0, wkP4107, wkP4207))
                    Dim wkAG4208 As Decimal = If(wkJG = 0, 0, If(wkHP <> 0 Or wkHQ <> 0, wkP4108, wkP4208))
                    Dim wkAH4209 As Decimal = If(wkJG = 0, 0, If(wkHP <> 0 Or wkHQ <> 0, wkP4109, wkP4209))
                    ' An amount is wkIK times its ratio, truncated to a whole number, but a zero
                    ' ratio keeps the row's original H2041xx amount instead. Example: wkIK = 1000
                    ' with ratios 0.25 and 0.15 gives 250 and 150.
                    Dim wkP4101_1 As Decimal = _commonHelper.Round(If(wkZ4201 = 0, wkHR, wkIK * wkZ4201), 0, enmRoundType.ROUND_DOWN) '食費（朝)
                    Dim wkP4102_1 As Decimal = _commonHelper.Round(If(wkAA4202 = 0, wkHS, wkIK * wkAA4202), 0, enmRoundType.ROUND_DOWN) '食費（昼)
                    Dim wkP4103_1 As Decimal = _commonHelper.Round(If(wkAB4203 = 0, wkHT, wkIK * wkAB4203), 0, enmRoundType.ROUND_DOWN) '食費（夕)
                    Dim wkP4104_1 As Decimal = _commonHelper.Round(If(wkAC4204 = 0, wkHU, wkIK * wkAC4204), 0, enmRoundType.ROUND_DOWN) '介護老人保健施設
                    Dim wkP4105_1 As Decimal = _commonHelper.Round(If(wkAD4205 = 0, wkHV, wkIK * wkAD4205), 0, enmRoundType.ROUND_DOWN) '介護療養施設
                    Dim wkP4106_1 As Decimal = _commonHelper.Round(If(wkAE4206 = 0, wkHW, wkIK * wkAE4206), 0, enmRoundType.ROUND_DOWN)
                    Dim wkP4107_1 As Decimal = _commonHelper.Round(If(wkAF4207 = 0, wkHX, wkIK * wkAF4207), 0, enmRoundType.ROUND_DOWN)
                    Dim wkP4108_1 As Decimal = _commonHelper.Round(If(wkAG4208 = 0, wkHY, wkIK * wkAG4208), 0, enmRoundType.ROUND_DOWN)
                    Dim wkP4109_1 As Decimal = _commonHelper.Round(If(wkAH4209 = 0, wkHZ, wkIK * wkAH4209), 0, enmRoundType.ROUND_DOWN)

                    ' Remainder amount for the first column. It mirrors wkAK, using amounts in
                    ' place of ratios and the HENY08021A H2043xx amounts wkIU–wkJC.
                    Dim wkAU As Decimal = wkIK - (wkP4102_1 + wkP4103_1 + wkP4104_1 + wkP4105_1 + wkP4106_1 + wkP4107_1 + wkP4108_1 + wkP4109_1 + wkIU + wkIV + wkIW + wkIX + wkIY + wkIZ + wkJA + wkJB + wkJC)

                    ' As with wkP4202–wkP4209, these copies make both branches below identical for
                    ' columns 2–9.
                    Dim wkAZ4302 As Decimal = wkP4102_1
                    Dim wkBA4303 As Decimal = wkP4103_1
                    Dim wkBB4304 As Decimal = wkP4104_1
                    Dim wkBC4305 As Decimal = wkP4105_1
                    Dim wkBD4306 As Decimal = wkP4106_1
                    Dim wkBE4307 As Decimal = wkP4107_1
                    Dim wkBF4308 As Decimal = wkP4108_1
                    Dim wkBG4309 As Decimal = wkP4109_1

                    ' When HP and HQ are both 0, the first amount becomes the remainder wkAU;
                    ' otherwise it is the computed wkP4101_1. These nine values are stored as
                    ' H204301–H204309.
                    Dim wkY4301 As Decimal = If(wkHP <> 0 Or wkHQ <> 0, wkP4101_1, wkAU)
                    Dim wkAZ4302_1 As Decimal = If(wkHP <> 0 Or wkHQ <> 0, wkP4102_1, wkAZ4302)
                    Dim wkBA4303_1 As Decimal = If(wkHP <> 0 Or wkHQ <> 0, wkP4103_1, wkBA4303)
                    Dim wkBB4304_1 As Decimal = If(wkHP <> 0 Or wkHQ <> 0, wkP4104_1, wkBB4304)
                    Dim wkBC4305_1 As Decimal = If(wkHP <> 0 Or wkHQ <> 0, wkP4105_1, wkBC4305)
                    Dim wkBD4306_1 As Decimal = If(wkHP <> 0 Or wkHQ <> 0, wkP4106_1, wkBD4306)
                    Dim wkBE4307_1 As Decimal = If(wkHP <> 0 Or wkHQ <> 0, wkP4107_1, wkBE4307)
                    Dim wkBF4308_1 As Decimal = If(wkHP <> 0 Or wkHQ <> 0, wkP4108_1, wkBF4308)
                    Dim wkBG4309_1 As Decimal = If(wkHP <> 0 Or wkHQ <> 0, wkP4109_1, wkBG4309)
                    ' Each amount times its H2046xx multiplier, truncated to an integer. These are
                    ' stored as H204701–H204709, and their sum wkAJYm goes to H2177.
                    Dim wkAJ4601 As Decimal = _commonHelper.Round(wkY4301 * wkIA, 0, enmRoundType.ROUND_DOWN) '食費（朝）
                    Dim wkAK4602 As Decimal = _commonHelper.Round(wkAZ4302_1 * wkIB, 0, enmRoundType.ROUND_DOWN) '食費（昼）
                    Dim wkAL4603 As Decimal = _commonHelper.Round(wkBA4303_1 * wkIC, 0, enmRoundType.ROUND_DOWN) '食費（夕）
                    Dim wkAM4604 As Decimal = _commonHelper.Round(wkBB4304_1 * wkID, 0, enmRoundType.ROUND_DOWN) '介護老人保健施設
                    Dim wkAN4605 As Decimal = _commonHelper.Round(wkBC4305_1 * wkIE, 0, enmRoundType.ROUND_DOWN) '介護療養施設
                    Dim wkAO4606 As Decimal = _commonHelper.Round(wkBD4306_1 * wkIF, 0, enmRoundType.ROUND_DOWN) '認知症対応型共同生活介護
                    Dim wkAP4607 As Decimal = _commonHelper.Round(wkBE4307_1 * wkIG, 0, enmRoundType.ROUND_DOWN) '特定施設入居者生活介護
                    Dim wkAQ4608 As Decimal = _commonHelper.Round(wkBF4308_1 * wkIH, 0, enmRoundType.ROUND_DOWN) '福祉用具貸与
                    Dim wkAR4609 As Decimal = _commonHelper.Round(wkBG4309_1 * wkII, 0, enmRoundType.ROUND_DOWN) '居宅療養管理指導
                    ' Total of the nine allocated amounts, stored as H2173 and subtracted in the
                    ' H2033/H2023 calculations.
                    Dim wkY4701 As Decimal = wkY4301 + wkAZ4302_1 + wkBA4303_1 + wkBB4304_1 + wkBC4305_1 + wkBD4306_1 + wkBE4307_1 + wkBF4308_1 + wkBG4309_1
                    Dim wkAJYm As Decimal = wkAJ4601 + wkAK4602 + wkAL4603 + wkAM4604 + wkAN4605 + wkAO4606 + wkAP4607 + wkAQ4608 + wkAR4609
                    ' Ratio for H2032. With HP nonzero it is HQ / wkJG. With HP 0 it is 0 when HQ
                    ' is 0, otherwise 1 minus all new and HENY08021A ratios. It is truncated to 4
                    ' decimals. Example: HP = 100, HQ = 0 gives 0.
                    Dim wkZ22171 As Decimal = _commonHelper.Round(If(wkHP <> 0, If(wkJG <> 0, wkHQ / wkJG, 0), If(wkHQ = 0, 0, 1 - (wkZ4201 + wkAA4202 + wkAB4203 + wkAC4204 + wkAD4205 + wkAE4206 + wkAF4207 + wkAG4208 + wkAH4209) - (wkIL + wkIM + wkIN + wkIO + wkIP + wkIQ + wkIR + wkIS + wkIT))), 4, enmRoundType.ROUND_DOWN)
                    ' Amount for H2033. With HP nonzero it is wkIK × wkZ22171, or HQ itself when
                    ' that ratio is 0. With HP 0 it is 0 when HQ is 0, otherwise wkIK minus
                    ' allocated amounts and wkJE. It is truncated to an integer.
                    Dim wkZ22172 As Decimal = _commonHelper.Round(If(wkHP <> 0, If(wkZ22171 = 0, wkHQ, wkIK * wkZ22171), If(wkHQ = 0, 0, wkIK - wkY4701 - wkJE)), 0, enmRoundType.ROUND_DOWN)
                    ' Remainder for H2023; it is not rounded because all its terms are already
                    ' integers or stored values. Example: wkIK = 1000, wkZ22172 = 0, wkY4701 =
                    ' 400, wkJE = 100 gives 500. It is 0 whenever HP is 0.
                    Dim wkZ22173 As Decimal = If(wkHP = 0, 0, wkIK - wkZ22172 - wkY4701 - wkJE)

                    'UPDATE文の設定
                    'HENY08021
                    strSQL = "UPDATE HENY08021 SET "
                    ' The key columns are set back to the values just read, so the UPDATE leaves
                    ' them as they were.
                    strSQL += " NENDO =  '" & dbReader("tb1_NENDO") & "'"
                    strSQL += ",TCD =  " & dbReader("tb1_TCD")
                    strSQL += ",HCD =  " & dbReader("tb1_HCD")
                    strSQL += ",DIV =  " & dbReader("tb1_DIV")
                    ' Single quotes in CHKKEY are doubled so the value stays one SQL string
                    ' literal.
                    strSQL += ",CHKKEY =  '" & dbReader("tb1_CHKKEY").ToString.Replace("'", "''") & "'"
                    strSQL = strSQL & ",H2021 =  " & wkHP
                    ' Ratio left for H2022 after H2032 and all new and HENY08021A ratios. Example:
                    ' 1 - 0 - 0.40 - 0.10 = 0.5. It is 0 when HP is 0, matching H2023.
                    strSQL = strSQL & ",H2022 =  " & If(wkHP = 0, 0, 1 - wkZ22171 - (wkZ4201 + wkAA4202 + wkAB4203 + wkAC4204 + wkAD4205 + wkAE4206 + wkAF4207 + wkAG4208 + wkAH4209) - (wkIL + wkIM + wkIN + wkIO + wkIP + wkIQ + wkIR + wkIS + wkIT))
                    strSQL = strSQL & ",H2023 =  " & wkZ22173

                    strSQL = strSQL & ",H2031 =  " & wkHQ
                    strSQL = strSQL & ",H2032 =  " & wkZ22171
                    strSQL = strSQL & ",H2033 =  " & wkZ22172

                    ' The H2041xx and H2046xx columns are written back with the values read from
                    ' this row.
                    strSQL = strSQL & ",H204101 =  " & wkHR
                    strSQL = strSQL & ",H204102 =  " & wkHS
                    strSQL = strSQL & ",H204103 =  " & wkHT
                    strSQL = strSQL & ",H204104 =  " & wkHU
                    strSQL = strSQL & ",H204105 =  " & wkHV
                    strSQL = strSQL & ",H204106 =  " & wkHW
                    strSQL = strSQL & ",H204107 =  " & wkHX
                    strSQL = strSQL & ",H204108 =  " & wkHY
                    strSQL = strSQL & ",H204109 =  " & wkHZ

                    ' New ratios, each 0 when wkJG is 0.
                    strSQL = strSQL & ",H204201 =  " & wkZ4201
                    strSQL = strSQL & ",H204202 =  " & wkAA4202
                    strSQL = strSQL & ",H204203 =  " & wkAB4203
                    strSQL = strSQL & ",H204204 =  " & wkAC4204
                    strSQL = strSQL & ",H204205 =  " & wkAD4205
                    strSQL = strSQL & ",H204206 =  " & wkAE4206
                    strSQL = strSQL & ",H204207 =  " & wkAF4207
                    strSQL = strSQL & ",H204208 =  " & wkAG4208
                    strSQL = strSQL & ",H204209 =  " & wkAH4209


                    ' Allocated amounts; the first is the remainder wkAU when HP and HQ are both
                    ' 0.
                    strSQL = strSQL & ",H204301 =  " & wkY4301
                    strSQL = strSQL & ",H204302 =  " & wkAZ4302_1
                    strSQL = strSQL & ",H204303 =  " & wkBA4303_1
                    strSQL = strSQL & ",H204304 =  " & wkBB4304_1
                    strSQL = strSQL & ",H204305 =  " & wkBC4305_1
                    strSQL = strSQL & ",H204306 =  " & wkBD4306_1
                    strSQL = strSQL & ",H204307 =  " & wkBE4307_1
                    strSQL = strSQL & ",H204308 =  " & wkBF4308_1
                    strSQL = strSQL & ",H204309 =  " & wkBG4309_1


                    strSQL = strSQL & ",H204601 =  " & wkIA
                    strSQL = strSQL & ",H204602 =  " & wkIB
                    strSQL = strSQL & ",H204603 =  " & wkIC
                    strSQL = strSQL & ",H204604 =  " & wkID
                    strSQL = strSQL & ",H204605 =  " & wkIE
                    strSQL = strSQL & ",H204606 =  " & wkIF
                    strSQL = strSQL & ",H204607 =  " & wkIG
                    strSQL = strSQL & ",H204608 =  " & wkIH
                    strSQL = strSQL & ",H204609 =  " & wkII

                    ' Products of each allocated amount and its H2046xx multiplier.
                    strSQL = strSQL & ",H204701 =  " & wkAJ4601
                    strSQL = strSQL & ",H204702 =  " & wkAK4602
                    strSQL = strSQL & ",H204703 =  " & wkAL4603
                    strSQL = strSQL & ",H204704 =  " & wkAM4604
                    strSQL = strSQL & ",H204705 =  " & wkAN4605
                    strSQL = strSQL & ",H204706 =  " & wkAO4606
                    strSQL = strSQL & ",H204707 =  " & wkAP4607
                    strSQL = strSQL & ",H204708 =  " & wkAQ4608
                    strSQL = strSQL & ",H204709 =  " & wkAR4609
                    ' H2171 is this row's own H2041xx total, while the HENY08021A H2171 value
                    ' (wkJD) only feeds wkJG.
                    strSQL = strSQL & ",H2171 =  " & wkIJ
                    strSQL = strSQL & ",H2173 =  " & wkY4701

                    strSQL = strSQL & ",H2177 =  " & wkAJYm
                    ' H2181 stores the denominator, and H2183 stores the total that the ratios
                    ' split.
                    strSQL = strSQL & ",H2181 =  " & wkJG
                    strSQL = strSQL & ",H2183 =  " & wkIK
                    ' Sum of the H2023 and H2033 amounts, the multiplied total wkAJYm and the
                    ' HENY08021A H2177 value wkJF.
                    strSQL = strSQL & ",H2187 =  " & wkZ22173 + wkZ22172 + wkAJYm + wkJF
                    ' PKSEQ alone identifies the row, so each reader row updates exactly the row
                    ' it came from.
                    strSQL += " where PKSEQ = " & dbReader("tb1_PKSEQ") & ";"
                    ' Runs once per reader row, so a failure leaves the rows before it already
                    ' updated.
                    _database.ExecuteSql(strSQL)

                End While
            End If

            '正常
            flag = True

        Catch ex As Exception
            ' Prepends the method name to the message and keeps the original exception as the
            ' inner exception.
            Throw New Exception("H0702更23 " + ex.Message, ex)
        Finally
            ' Runs on success and on failure, so the reader is released even when an UPDATE throws
            ' partway through the loop.
            If dbReader IsNot Nothing Then
                dbReader.Dispose()  'DataReaderの破棄
            End If
        End Try

        ' Reached only when no exception occurred, so this is always True.
        Return flag

    End Function

End Class
