' Recalculates the allocation columns of HENY08002 rows for one fiscal year and prefecture, using
' the FiscalYear, PrefectureNumber and InsurerNumber members together with the _database,
' _commonHelper and Refer2 helpers that the class shares. For each selected row, the total TB from
' HENY071 is split over nine component amounts read from the row and two amounts taken from
' HENY0914. Each part's share is its portion of TA, the sum of all eleven. Shares are rounded down
' to four places and amounts to whole units. One part always takes the rounding remainder, so the
' allocated amounts add back up to TB. The results, the products of amounts with per-component
' factors, and several totals are written back at once with one UPDATE per row, keyed on PKSEQ.
Partial Public Class ClsKousinH
    ''' <summary>
    ''' gikbn1 chooses which insurers are processed: 0 means the single insurer InsurerNumber, and 1
    ''' means every insurer whose master row has SEL = 1. The method returns True once every
    ''' matching row has been updated, and it throws on any failure.
    ''' </summary>
    Public Function H07更43(ByVal gikbn1 As Integer) As Boolean
        Dim Dr As Odbc.OdbcDataReader = Nothing, sql As String
        Dim ret As Boolean = False
        Dim FD As String

        ' Reads the key columns, all nine-column blocks and the total columns. The derived blocks
        ' H404201–H404209, H404301–H404309 and H404701–H404709 are selected, but they are rebuilt
        ' below rather than read.
        sql = "select "
        sql &= " tb1.PKSEQ as tb1_PKSEQ"
        sql &= ",tb1.NENDO as tb1_NENDO"
        sql &= ",tb1.TUKI as tb1_TUKI"
        sql &= ",tb1.TCD as tb1_TCD"
        sql &= ",tb1.HCD as tb1_HCD"
        sql &= ",tb1.DIV as tb1_DIV"
        sql &= ",tb1.CHKKEY as tb1_CHKKEY"
        sql &= ",tb1.H4021 as tb1_H4021"
        sql &= ",tb1.H4022 as tb1_H4022"
        sql &= ",tb1.H4023 as tb1_H4023"
        sql &= ",tb1.H4031 as tb1_H4031"
        sql &= ",tb1.H4032 as tb1_H4032"
        sql &= ",tb1.H4033 as tb1_H4033"
        sql &= ",tb1.H404101 as tb1_H404101"
        sql &= ",tb1.H404102 as tb1_H404102"
        sql &= ",tb1.H404103 as tb1_H404103"
        sql &= ",tb1.H404104 as tb1_H404104"
        sql &= ",tb1.H404105 as tb1_H404105"
        sql &= ",tb1.H404106 as tb1_H404106"
        sql &= ",tb1.H404107 as tb1_H404107"
        sql &= ",tb1.H404108 as tb1_H404108"
        sql &= ",tb1.H404109 as tb1_H404109"
        sql &= ",tb1.H404201 as tb1_H404201"
        sql &= ",tb1.H404202 as tb1_H404202"
        sql &= ",tb1.H404203 as tb1_H404203"
        sql &= ",tb1.H404204 as tb1_H404204"
        sql &= ",tb1.H404205 as tb1_H404205"
        sql &= ",tb1.H404206 as tb1_H404206"
        sql &= ",tb1.H404207 as tb1_H404207"
        sql &= ",tb1.H404208 as tb1_H404208"
        sql &= ",tb1.H404209 as tb1_H404209"
        sql &= ",tb1.H404301 as tb1_H404301"
        sql &= ",tb1.H404302 as tb1_H404302"
        sql &= ",tb1.H404303 as tb1_H404303"
        sql &= ",tb1.H404304 as tb1_H404304"
        sql &= ",tb1.H404305 as tb1_H404305"
        sql &= ",tb1.H404306 as tb1_H404306"
        sql &= ",tb1.H404307 as tb1_H404307"
        sql &= ",tb1.H404308 as tb1_H404308"
        sql &= ",tb1.H404309 as tb1_H404309"
        sql &= ",tb1.H404401 as tb1_H404401"
        sql &= ",tb1.H404402 as tb1_H404402"
        sql &= ",tb1.H404403 as tb1_H404403"
        sql &= ",tb1.H404404 as tb1_H404404"
        sql &= ",tb1.H404405 as tb1_H404405"
        sql &= ",tb1.H404406 as tb1_H404406"
        sql &= ",tb1.H404407 as tb1_H404407"
        sql &= ",tb1.H404408 as tb1_H404408"
        sql &= ",tb1.H404409 as tb1_H404409"
        sql &= ",tb1.H404601 as tb1_H404601"
        sql &= ",tb1.H404602 as tb1_H404602"
        sql &= ",tb1.H404603 as tb1_H404603"
        sql &= ",tb1.H404604 as tb1_H404604"
        sql &= ",tb1.H404605 as tb1_H404605"
        sql &= ",tb1.H404606 as tb1_H404606"
        sql &= ",tb1.H404607 as tb1_H404607"
        sql &= ",tb1.H404608 as tb1_H404608"
        sql &= ",tb1.H404609 as tb1_H404609"
        sql &= ",tb1.H404701 as tb1_H404701"
        sql &= ",tb1.H404702 as tb1_H404702"
        sql &= ",tb1.H404703 as tb1_H404703"
        sql &= ",tb1.H404704 as tb1_H404704"
        sql &= ",tb1.H404705 as tb1_H404705"
        sql &= ",tb1.H404706 as tb1_H404706"
        sql &= ",tb1.H404707 as tb1_H404707"
        sql &= ",tb1.H404708 as tb1_H404708"
        sql &= ",tb1.H404709 as tb1_H404709"
        sql &= ",tb1.H404801 as tb1_H404801"
        sql &= ",tb1.H404802 as tb1_H404802"
        sql &= ",tb1.H404803 as tb1_H404803"
        sql &= ",tb1.H404804 as tb1_H404804"
        sql &= ",tb1.H404805 as tb1_H404805"
        sql &= ",tb1.H404806 as tb1_H404806"
        sql &= ",tb1.H404807 as tb1_H404807"
        sql &= ",tb1.H404808 as tb1_H404808"
        sql &= ",tb1.H404809 as tb1_H404809"
        sql &= ",tb1.H404901 as tb1_H404901"
        sql &= ",tb1.H404902 as tb1_H404902"
        sql &= ",tb1.H404903 as tb1_H404903"
        sql &= ",tb1.H404904 as tb1_H404904"
        sql &= ",tb1.H404905 as tb1_H404905"
        sql &= ",tb1.H404906 as tb1_H404906"
        sql &= ",tb1.H404907 as tb1_H404907"
        sql &= ",tb1.H404908 as tb1_H404908"
        sql &= ",tb1.H404909 as tb1_H404909"
        sql &= ",tb1.H4201 as tb1_H4201"
        sql &= ",tb1.H4203 as tb1_H4203"
        sql &= ",tb1.H4204 as tb1_H4204"
        sql &= ",tb1.H4207 as tb1_H4207"
        sql &= ",tb1.H4208 as tb1_H4208"
        sql &= ",tb1.H4209 as tb1_H4209"
        sql &= ",tb1.H4211 as tb1_H4211"
        sql &= ",tb1.H4213 as tb1_H4213"
        sql &= ",tb1.H4214 as tb1_H4214"
        sql &= ",tb1.H4217 as tb1_H4217"
        sql &= ",tb1.H4218 as tb1_H4218"
        sql &= ",tb1.H4219 as tb1_H4219"
        sql &= " from HENY08002 as tb1"

        ' The fiscal year is quoted, with its apostrophes doubled, while the prefecture and
        ' insurer numbers go in as bare numerals. Because both OR branches compare gikbn1 with a
        ' literal 0 or 1, any other value matches no row. The literal 001 is the number 1, so HCD
        ' is limited to 1..299.
        sql &= "  where tb1.NENDO =  '" & Replace(CStr(FiscalYear), "'", "''") & "'  and  tb1.TCD =  " & PrefectureNumber.ToString & "  and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0) or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1))  and  tb1.HCD between 001 and 299 "

        Try
            ' The reader stays open for the whole loop, and the per-row UPDATEs below run while it
            ' is still open.
            Dr = _database.ExecuteSql2(sql)

            ' With no matching rows, nothing is updated and the method still returns True.
            If Dr.HasRows Then
                While Dr.Read
                    Dim H0914_1_1 As Decimal
                    Dim H0914_1_2 As Decimal
                    Dim TA As Decimal
                    Dim TB As Decimal
                    Dim TC As Decimal
                    Dim ks1 As Decimal
                    Dim ks2 As Decimal
                    Dim ks3 As Decimal
                    Dim ks4 As Decimal
                    Dim ks5 As Decimal
                    Dim ks6 As Decimal
                    Dim ks7 As Decimal
                    Dim ks8 As Decimal
                    Dim ks9 As Decimal
                    Dim sg1 As Decimal
                    Dim sg2 As Decimal
                    Dim sg3 As Decimal
                    Dim sg4 As Decimal
                    Dim sg5 As Decimal
                    Dim sg6 As Decimal
                    Dim sg7 As Decimal
                    Dim sg8 As Decimal
                    Dim sg9 As Decimal
                    Dim sg10 As Decimal
                    Dim H0913_7 As Decimal
                    Dim H0421_1 As Decimal
                    Dim H0421_2 As Decimal
                    Dim H0421_3 As Decimal
                    Dim H0421_4 As Decimal
                    Dim H0421_5 As Decimal
                    Dim H0421_6 As Decimal
                    Dim H0421_7 As Decimal
                    Dim H0421_8 As Decimal
                    Dim H0421_9 As Decimal
                    Dim H16ge_1 As Decimal
                    Dim H16ge_2 As Decimal
                    Dim H16ge_4 As Decimal
                    Dim H16ge_5 As Decimal
                    Dim H16ge_6 As Decimal
                    Dim H16ge_7 As Decimal
                    Dim H16ge_8 As Decimal
                    Dim H16ge_9 As Decimal
                    Dim H16ge_IH1 As Decimal
                    Dim H16ge_IH2 As Decimal
                    Dim H16ge_IH3 As Decimal
                    Dim H16ge_IH4 As Decimal
                    Dim H16ge_IH5 As Decimal
                    Dim H16ge_IH6 As Decimal
                    Dim H16ge_IH7 As Decimal
                    Dim H16ge_IH8 As Decimal
                    Dim H16ge_IH9 As Decimal
                    Dim H1718_1 As Decimal
                    Dim H1718_2 As Decimal
                    Dim H1718_3 As Decimal
                    Dim H1718_4 As Decimal
                    Dim H1718_5 As Decimal
                    Dim H1718_6 As Decimal
                    Dim H1718_7 As Decimal
                    Dim H1718_8 As Decimal
                    Dim H1718_9 As Decimal
                    Dim H19a_1 As Decimal
                    Dim H19a_2 As Decimal
                    Dim H19a_3 As Decimal
                    Dim H19a_4 As Decimal
                    Dim H19a_5 As Decimal
                    Dim H19a_6 As Decimal
                    Dim H19a_7 As Decimal
                    Dim H19a_8 As Decimal
                    Dim H19a_9 As Decimal
                    Dim amt1 As Decimal
                    Dim amt2 As Decimal
                    Dim amt3 As Decimal
                    Dim amt4 As Decimal
                    Dim amt5 As Decimal
                    Dim amt6 As Decimal
                    Dim amt7 As Decimal
                    Dim amt8 As Decimal
                    Dim amt9 As Decimal
                    Dim amt10 As Decimal
                    Dim amt11 As Decimal
                    Dim adj1 As Decimal
                    Dim adj2 As Decimal
                    Dim adj3 As Decimal
                    Dim adj4 As Decimal
                    Dim adj5 As Decimal
                    Dim adj6 As Decimal
                    Dim adj7 As Decimal
                    Dim adj8 As Decimal
                    Dim adj9 As Decimal
                    Dim adjTotal As Decimal
                    Dim sup1 As Decimal
                    Dim sup2 As Decimal
                    Dim sup3 As Decimal
                    Dim sup4 As Decimal
                    Dim sup5 As Decimal
                    Dim sup6 As Decimal
                    Dim sup7 As Decimal
                    Dim sup8 As Decimal
                    Dim sup9 As Decimal
                    Dim supTotal As Decimal

                    ' The first HENY0914 amount is obtained by passing Refer2 the column
                    ' expression text, plus a where clause with this row's NENDO (quoted) and its
                    ' TCD and HCD (bare). The fourth argument is empty. The result becomes
                    ' Decimal, and the choice among all the cases below depends on whether it is
                    ' nonzero.
                    H0914_1_1 = Refer2("HENY0914", "H0011-H0014+H0071-H0074+H0171-H0174", "NENDO = '" & Dr.Item("tb1_NENDO").ToString.Replace("'", "''") & "'" & " And " & "TCD" & " = " & Dr.Item("tb1_TCD") & " And " & "HCD" & " = " & Dr.Item("tb1_HCD"), "")
                    ' The second HENY0914 amount uses the same lookup key with a different column
                    ' expression.
                    H0914_1_2 = Refer2("HENY0914", "H0031-H0034+H0051-H0054+H0091-H0094+H0111-H0114+H0161-H0164", "NENDO = '" & Dr.Item("tb1_NENDO").ToString.Replace("'", "''") & "'" & " And " & "TCD" & " = " & Dr.Item("tb1_TCD") & " And " & "HCD" & " = " & Dr.Item("tb1_HCD"), "")

                    ' The column names shift here: H404101 fills H0913_7, and H404102–H404109 fill
                    ' H0421_1..H0421_8. Together these nine are the components that get shares. A
                    ' DBNull in any of these columns fails the Decimal conversion, which sends the
                    ' method to the Catch.
                    H0913_7 = Dr.Item("tb1_H404101")
                    H0421_1 = Dr.Item("tb1_H404102")
                    H0421_2 = Dr.Item("tb1_H404103")
                    H0421_3 = Dr.Item("tb1_H404104")
                    H0421_4 = Dr.Item("tb1_H404105")
                    H0421_5 = Dr.Item("tb1_H404106")
                    H0421_6 = Dr.Item("tb1_H404107")
                    H0421_7 = Dr.Item("tb1_H404108")
                    H0421_8 = Dr.Item("tb1_H404109")
                    ' H404401–H404409 fill H0421_9 and the H16ge values, which are only written
                    ' back unchanged and summed into H4204. No H16ge_3 exists: H404403 maps to
                    ' H16ge_2 and H404404 to H16ge_4.
                    H0421_9 = Dr.Item("tb1_H404401")
                    H16ge_1 = Dr.Item("tb1_H404402")
                    H16ge_2 = Dr.Item("tb1_H404403")
                    H16ge_4 = Dr.Item("tb1_H404404")
                    H16ge_5 = Dr.Item("tb1_H404405")
                    H16ge_6 = Dr.Item("tb1_H404406")
                    H16ge_7 = Dr.Item("tb1_H404407")
                    H16ge_8 = Dr.Item("tb1_H404408")
                    H16ge_9 = Dr.Item("tb1_H404409")

                    ' H404601–H404609 are the per-component factors that the allocated amounts are
                    ' multiplied by when the sup values are formed.
                    H19a_1 = Dr.Item("tb1_H404601")
                    H19a_2 = Dr.Item("tb1_H404602")
                    H19a_3 = Dr.Item("tb1_H404603")
                    H19a_4 = Dr.Item("tb1_H404604")
                    H19a_5 = Dr.Item("tb1_H404605")
                    H19a_6 = Dr.Item("tb1_H404606")
                    H19a_7 = Dr.Item("tb1_H404607")
                    H19a_8 = Dr.Item("tb1_H404608")
                    H19a_9 = Dr.Item("tb1_H404609")

                    ' H404801–H404909 are not used in any calculation; they are written back
                    ' unchanged and summed into H4208 and H4209.
                    H16ge_IH1 = Dr.Item("tb1_H404801")
                    H16ge_IH2 = Dr.Item("tb1_H404802")
                    H16ge_IH3 = Dr.Item("tb1_H404803")
                    H16ge_IH4 = Dr.Item("tb1_H404804")
                    H16ge_IH5 = Dr.Item("tb1_H404805")
                    H16ge_IH6 = Dr.Item("tb1_H404806")
                    H16ge_IH7 = Dr.Item("tb1_H404807")
                    H16ge_IH8 = Dr.Item("tb1_H404808")
                    H16ge_IH9 = Dr.Item("tb1_H404809")
                    H1718_1 = Dr.Item("tb1_H404901")
                    H1718_2 = Dr.Item("tb1_H404902")
                    H1718_3 = Dr.Item("tb1_H404903")
                    H1718_4 = Dr.Item("tb1_H404904")
                    H1718_5 = Dr.Item("tb1_H404905")
                    H1718_6 = Dr.Item("tb1_H404906")
                    H1718_7 = Dr.Item("tb1_H404907")
                    H1718_8 = Dr.Item("tb1_H404908")
                    H1718_9 = Dr.Item("tb1_H404909")

                    ' TC is the sum of the nine component amounts and is stored as H4201.
                    TC = H0913_7 + H0421_1 + H0421_2 + H0421_3 + H0421_4 + H0421_5 + H0421_6 + H0421_7 + H0421_8

                    ' TA is the denominator for every share. When it is zero, all shares become 0
                    ' and the amounts fall back to their raw values, as handled below.
                    TA = H0914_1_1 + H0914_1_2 + TC

                    ' TB is the single amount that gets distributed. It is looked up by the same
                    ' NENDO/TCD/HCD key in HENY071.
                    TB = Refer2("HENY071", "H0314", "NENDO = '" & Dr.Item("tb1_NENDO").ToString.Replace("'", "''") & "'" & " And " & "TCD" & " = " & Dr.Item("tb1_TCD") & " And " & "HCD" & " = " & Dr.Item("tb1_HCD"), "")

                    ' Each ks is a component's portion of TA, rounded down to four places, or 0
                    ' when TA is zero so that division by zero is avoided. For example, with TA =
                    ' 3 and three components of 1, each ks is 0.3333.
                    ks1 = _commonHelper.Round(If(TA = 0, 0, H0913_7 / TA), 4, enmRoundType.ROUND_DOWN)
                    ks2 = _commonHelper.Round(If(TA = 0, 0, H0421_1 / TA), 4, enmRoundType.ROUND_DOWN)
                    ks3 = _commonHelper.Round(If(TA = 0, 0, H0421_2 / TA), 4, enmRoundType.ROUND_DOWN)
                    ks4 = _commonHelper.Round(If(TA = 0, 0, H0421_3 / TA), 4, enmRoundType.ROUND_DOWN)
                    ks5 = _commonHelper.Round(If(TA = 0, 0, H0421_4 / TA), 4, enmRoundType.ROUND_DOWN)
                    ks6 = _commonHelper.Round(If(TA = 0, 0, H0421_5 / TA), 4, enmRoundType.ROUND_DOWN)
                    ks7 = _commonHelper.Round(If(TA = 0, 0, H0421_6 / TA), 4, enmRoundType.ROUND_DOWN)
                    ks8 = _commonHelper.Round(If(TA = 0, 0, H0421_7 / TA), 4, enmRoundType.ROUND_DOWN)
                    ks9 = _commonHelper.Round(If(TA = 0, 0, H0421_8 / TA), 4, enmRoundType.ROUND_DOWN)

                    ' sg1 takes whatever the rounding left over, so that the nine shares total
                    ' exactly 1. Continuing the example, sg1 = 1 − (0.3333 + 0.3333) = 0.3334.
                    sg1 = 1 - (ks2 + ks3 + ks4 + ks5 + ks6 + ks7 + ks8 + ks9)
                    sg2 = ks2
                    sg3 = ks3
                    sg4 = ks4
                    sg5 = ks5
                    sg6 = ks6
                    sg7 = ks7
                    sg8 = ks8
                    sg9 = ks9
                    ' TA = 0 forces every share to 0. When either HENY0914 amount is nonzero, sg1
                    ' goes back to its plain rounded-down ks1, because the remainder then belongs
                    ' to sg10 and H4022. For sg2..sg9 both inner branches give the same ks value,
                    ' so only sg1 really changes here.
                    sg1 = If(TA = 0, 0, If((H0914_1_1 <> 0) Or (H0914_1_2 <> 0), ks1, sg1))
                    sg2 = If(TA = 0, 0, If((H0914_1_1 <> 0) Or (H0914_1_2 <> 0), ks2, sg2))
                    sg3 = If(TA = 0, 0, If((H0914_1_1 <> 0) Or (H0914_1_2 <> 0), ks3, sg3))
                    sg4 = If(TA = 0, 0, If((H0914_1_1 <> 0) Or (H0914_1_2 <> 0), ks4, sg4))
                    sg5 = If(TA = 0, 0, If((H0914_1_1 <> 0) Or (H0914_1_2 <> 0), ks5, sg5))
                    sg6 = If(TA = 0, 0, If((H0914_1_1 <> 0) Or (H0914_1_2 <> 0), ks6, sg6))
                    sg7 = If(TA = 0, 0, If((H0914_1_1 <> 0) Or (H0914_1_2 <> 0), ks7, sg7))
                    sg8 = If(TA = 0, 0, If((H0914_1_1 <> 0) Or (H0914_1_2 <> 0), ks8, sg8))
                    sg9 = If(TA = 0, 0, If((H0914_1_1 <> 0) Or (H0914_1_2 <> 0), ks9, sg9))

                    ' Each amount is TB times its share, rounded down to a whole unit. A share of
                    ' 0 (TA zero, or a share that rounds down to nothing) passes the raw component
                    ' amount through instead. For example, with TB = 1000 and sg1 = 0.3334, amt1 =
                    ' 333.
                    amt1 = _commonHelper.Round(If(sg1 = 0, H0913_7, TB * sg1), 0, enmRoundType.ROUND_DOWN)
                    amt2 = _commonHelper.Round(If(sg2 = 0, H0421_1, TB * sg2), 0, enmRoundType.ROUND_DOWN)
                    amt3 = _commonHelper.Round(If(sg3 = 0, H0421_2, TB * sg3), 0, enmRoundType.ROUND_DOWN)
                    amt4 = _commonHelper.Round(If(sg4 = 0, H0421_3, TB * sg4), 0, enmRoundType.ROUND_DOWN)
                    amt5 = _commonHelper.Round(If(sg5 = 0, H0421_4, TB * sg5), 0, enmRoundType.ROUND_DOWN)
                    amt6 = _commonHelper.Round(If(sg6 = 0, H0421_5, TB * sg6), 0, enmRoundType.ROUND_DOWN)
                    amt7 = _commonHelper.Round(If(sg7 = 0, H0421_6, TB * sg7), 0, enmRoundType.ROUND_DOWN)
                    amt8 = _commonHelper.Round(If(sg8 = 0, H0421_7, TB * sg8), 0, enmRoundType.ROUND_DOWN)
                    amt9 = _commonHelper.Round(If(sg9 = 0, H0421_8, TB * sg9), 0, enmRoundType.ROUND_DOWN)

                    ' adj1 absorbs the rounding remainder, so that adj1..adj9 always add up to TB
                    ' in this case. Continuing the example, adj1 = 1000 − (333 + 333) = 334.
                    adj1 = TB - (amt2 + amt3 + amt4 + amt5 + amt6 + amt7 + amt8 + amt9)
                    adj2 = amt2
                    adj3 = amt3
                    adj4 = amt4
                    adj5 = amt5
                    adj6 = amt6
                    adj7 = amt7
                    adj8 = amt8
                    adj9 = amt9
                    ' When a HENY0914 amount is present, adj1 is simply amt1 and the remainder is
                    ' handed on to amt10 or amt11. Only adj1 actually differs between the two
                    ' branches.
                    adj1 = If((H0914_1_1 <> 0) Or (H0914_1_2 <> 0), amt1, adj1)
                    adj2 = If((H0914_1_1 <> 0) Or (H0914_1_2 <> 0), amt2, adj2)
                    adj3 = If((H0914_1_1 <> 0) Or (H0914_1_2 <> 0), amt3, adj3)
                    adj4 = If((H0914_1_1 <> 0) Or (H0914_1_2 <> 0), amt4, adj4)
                    adj5 = If((H0914_1_1 <> 0) Or (H0914_1_2 <> 0), amt5, adj5)
                    adj6 = If((H0914_1_1 <> 0) Or (H0914_1_2 <> 0), amt6, adj6)
                    adj7 = If((H0914_1_1 <> 0) Or (H0914_1_2 <> 0), amt7, adj7)
                    adj8 = If((H0914_1_1 <> 0) Or (H0914_1_2 <> 0), amt8, adj8)
                    adj9 = If((H0914_1_1 <> 0) Or (H0914_1_2 <> 0), amt9, adj9)
                    ' With no HENY0914 amounts, adjTotal equals TB exactly.
                    adjTotal = adj1 + adj2 + adj3 + adj4 + adj5 + adj6 + adj7 + adj8 + adj9

                    ' Each sup is the allocated amount multiplied by its H404601–H404609 factor
                    ' and rounded down to a whole unit. supTotal goes into both H4207 and H4217.
                    sup1 = _commonHelper.Round(adj1 * H19a_1, 0, enmRoundType.ROUND_DOWN)
                    sup2 = _commonHelper.Round(adj2 * H19a_2, 0, enmRoundType.ROUND_DOWN)
                    sup3 = _commonHelper.Round(adj3 * H19a_3, 0, enmRoundType.ROUND_DOWN)
                    sup4 = _commonHelper.Round(adj4 * H19a_4, 0, enmRoundType.ROUND_DOWN)
                    sup5 = _commonHelper.Round(adj5 * H19a_5, 0, enmRoundType.ROUND_DOWN)
                    sup6 = _commonHelper.Round(adj6 * H19a_6, 0, enmRoundType.ROUND_DOWN)
                    sup7 = _commonHelper.Round(adj7 * H19a_7, 0, enmRoundType.ROUND_DOWN)
                    sup8 = _commonHelper.Round(adj8 * H19a_8, 0, enmRoundType.ROUND_DOWN)
                    sup9 = _commonHelper.Round(adj9 * H19a_9, 0, enmRoundType.ROUND_DOWN)
                    supTotal = sup1 + sup2 + sup3 + sup4 + sup5 + sup6 + sup7 + sup8 + sup9

                    ' sg10 is the second HENY0914 amount's share. When the first amount is
                    ' nonzero, sg10 is its plain portion of TA; for example, 100 / 400 = 0.25.
                    ' When the first amount is zero and the second is nonzero, sg10 is the
                    ' remainder 1 − (sg1..sg9), so the ten shares total 1. Otherwise sg10 is 0.
                    sg10 = _commonHelper.Round(If(H0914_1_1 <> 0, If(TA <> 0, H0914_1_2 / TA, 0), If(H0914_1_2 = 0, 0, 1 - (sg1 + sg2 + sg3 + sg4 + sg5 + sg6 + sg7 + sg8 + sg9))), 4, enmRoundType.ROUND_DOWN)
                    ' amt10 mirrors sg10. When the first amount is nonzero, it is TB × sg10,
                    ' rounded down, or the raw second amount when sg10 is 0. When the first amount
                    ' is zero, it is the remainder TB − adjTotal, or 0 when the second amount is
                    ' zero too.
                    amt10 = _commonHelper.Round(If(H0914_1_1 <> 0, If(sg10 = 0, H0914_1_2, TB * sg10), If(H0914_1_2 = 0, 0, TB - adjTotal)), 0, enmRoundType.ROUND_DOWN)
                    ' amt11 takes the final, unrounded remainder, so that amt10 + amt11 + adjTotal
                    ' = TB whenever the first amount is nonzero. For example, with TB = 1000,
                    ' amt10 = 250 and adjTotal = 500, amt11 = 250.
                    amt11 = If(H0914_1_1 = 0, 0, TB - amt10 - adjTotal)

                    ' One UPDATE is built per row. The key columns NENDO through CHKKEY are set to
                    ' the values just read, so in effect they stay unchanged.
                    FD = "UPDATE HENY08002 SET "

                    FD += " NENDO =  '" & Dr.Item("tb1_NENDO").ToString.Replace("'", "''") & "'"
                    FD += ",TCD =  " & Dr.Item("tb1_TCD")
                    FD += ",HCD =  " & Dr.Item("tb1_HCD")
                    FD += ",DIV =  " & Dr.Item("tb1_DIV")
                    FD += ",CHKKEY =  '" & Dr.Item("tb1_CHKKEY").ToString.Replace("'", "''") & "'"

                    FD += ",H4021 =  " & H0914_1_1
                    ' The first amount's share is the remainder after sg10 and sg1..sg9. For
                    ' example, 1 − 0.25 − 0.5 = 0.25. It is 0 whenever the first amount is zero,
                    ' which matches amt11.
                    FD += ",H4022 =  " & If(H0914_1_1 = 0, 0, 1 - sg10 - (sg1 + sg2 + sg3 + sg4 + sg5 + sg6 + sg7 + sg8 + sg9))
                    FD += ",H4023 =  " & amt11
                    FD += ",H4031 =  " & H0914_1_2
                    FD += ",H4032 =  " & sg10
                    FD += ",H4033 =  " & amt10

                    ' The nine components are written back as they were read. The blocks that
                    ' follow are the ones this method computes.
                    FD += ",H404101 =  " & H0913_7
                    FD += ",H404102 =  " & H0421_1
                    FD += ",H404103 =  " & H0421_2
                    FD += ",H404104 =  " & H0421_3
                    FD += ",H404105 =  " & H0421_4
                    FD += ",H404106 =  " & H0421_5
                    FD += ",H404107 =  " & H0421_6
                    FD += ",H404108 =  " & H0421_7
                    FD += ",H404109 =  " & H0421_8

                    ' H404201–H404209 receive the final shares, which total 1 except when TA is
                    ' zero or the HENY0914 amounts take part of the share.
                    FD += ",H404201 =  " & sg1
                    FD += ",H404202 =  " & sg2
                    FD += ",H404203 =  " & sg3
                    FD += ",H404204 =  " & sg4
                    FD += ",H404205 =  " & sg5
                    FD += ",H404206 =  " & sg6
                    FD += ",H404207 =  " & sg7
                    FD += ",H404208 =  " & sg8
                    FD += ",H404209 =  " & sg9

                    ' H404301–H404309 receive the allocated amounts, including the remainder
                    ' adjustment made to adj1.
                    FD += ",H404301 =  " & adj1
                    FD += ",H404302 =  " & adj2
                    FD += ",H404303 =  " & adj3
                    FD += ",H404304 =  " & adj4
                    FD += ",H404305 =  " & adj5
                    FD += ",H404306 =  " & adj6
                    FD += ",H404307 =  " & adj7
                    FD += ",H404308 =  " & adj8
                    FD += ",H404309 =  " & adj9

                    ' H404401–H404409 and H404601–H404609 are passed through unchanged.
                    FD += ",H404401 =  " & H0421_9
                    FD += ",H404402 =  " & H16ge_1
                    FD += ",H404403 =  " & H16ge_2
                    FD += ",H404404 =  " & H16ge_4
                    FD += ",H404405 =  " & H16ge_5
                    FD += ",H404406 =  " & H16ge_6
                    FD += ",H404407 =  " & H16ge_7
                    FD += ",H404408 =  " & H16ge_8
                    FD += ",H404409 =  " & H16ge_9
                    FD += ",H404601 =  " & H19a_1
                    FD += ",H404602 =  " & H19a_2
                    FD += ",H404603 =  " & H19a_3
                    FD += ",H404604 =  " & H19a_4
                    FD += ",H404605 =  " & H19a_5
                    FD += ",H404606 =  " & H19a_6
                    FD += ",H404607 =  " & H19a_7
                    FD += ",H404608 =  " & H19a_8
                    FD += ",H404609 =  " & H19a_9
                    ' H404701–H404709 receive the computed products of the allocated amounts and
                    ' their factors.
                    FD += ",H404701 =  " & sup1
                    FD += ",H404702 =  " & sup2
                    FD += ",H404703 =  " & sup3
                    FD += ",H404704 =  " & sup4
                    FD += ",H404705 =  " & sup5
                    FD += ",H404706 =  " & sup6
                    FD += ",H404707 =  " & sup7
                    FD += ",H404708 =  " & sup8
                    FD += ",H404709 =  " & sup9

                    FD += ",H404801 =  " & H16ge_IH1
                    FD += ",H404802 =  " & H16ge_IH2
                    FD += ",H404803 =  " & H16ge_IH3
                    FD += ",H404804 =  " & H16ge_IH4
                    FD += ",H404805 =  " & H16ge_IH5
                    FD += ",H404806 =  " & H16ge_IH6
                    FD += ",H404807 =  " & H16ge_IH7
                    FD += ",H404808 =  " & H16ge_IH8
                    FD += ",H404809 =  " & H16ge_IH9
                    FD += ",H404901 =  " & H1718_1
                    FD += ",H404902 =  " & H1718_2
                    FD += ",H404903 =  " & H1718_3
                    FD += ",H404904 =  " & H1718_4
                    FD += ",H404905 =  " & H1718_5
                    FD += ",H404906 =  " & H1718_6
                    FD += ",H404907 =  " & H1718_7
                    FD += ",H404908 =  " & H1718_8
                    FD += ",H404909 =  " & H1718_9

                    ' The totals are recomputed from this row's own values: H4201 is the component
                    ' sum and H4203 is the allocated sum.
                    FD += ",H4201 =  " & TC
                    FD += ",H4203 =  " & adjTotal
                    ' H4204, H4208 and H4209 are the sums of the nine-column blocks that were
                    ' passed through unchanged.
                    FD += ",H4204 =  " & H0421_9 + H16ge_1 + H16ge_2 + H16ge_4 + H16ge_5 + H16ge_6 + H16ge_7 + H16ge_8 + H16ge_9
                    FD += ",H4207 =  " & supTotal
                    FD += ",H4208 =  " & H16ge_IH1 + H16ge_IH2 + H16ge_IH3 + H16ge_IH4 + H16ge_IH5 + H16ge_IH6 + H16ge_IH7 + H16ge_IH8 + H16ge_IH9
                    FD += ",H4209 =  " & H1718_1 + H1718_2 + H1718_3 + H1718_4 + H1718_5 + H1718_6 + H1718_7 + H1718_8 + H1718_9
                    ' TA and TB are stored, so the share denominator and the distributed total
                    ' stay on the row.
                    FD += ",H4211 =  " & TA
                    FD += ",H4213 =  " & TB
                    ' H4214, H4218 and H4219 are written back exactly as they were read.
                    FD += ",H4214 =  " & Dr.Item("tb1_H4214")
                    ' H4217 adds the two HENY0914 allocations to supTotal. adjTotal is not part of
                    ' this sum.
                    FD += ",H4217 =  " & amt11 + amt10 + supTotal
                    FD += ",H4218 =  " & Dr.Item("tb1_H4218")
                    FD += ",H4219 =  " & Dr.Item("tb1_H4219")
                    ' PKSEQ is inserted unquoted, so exactly the row that was read is targeted.
                    FD += " where PKSEQ = " & Dr.Item("tb1_PKSEQ") & ";"
                    ' Each update runs immediately. This method opens no transaction, so rows
                    ' updated before a later failure stay updated.
                    _database.ExecuteSql(FD)

                End While
            End If
            ret = True

        Catch ex As Exception
            ' Any failure, whether in the query, in a conversion or in an update, is rethrown with
            ' the method name in front of the message and the original kept as the inner
            ' exception.
            Throw New Exception("H07更43 " & ex.Message, ex)
        Finally
            ' The reader is disposed on both success and failure. The ret result does not depend
            ' on this.
            If Dr IsNot Nothing Then Dr.Dispose()
        End Try

        ' Because every failure throws, any value that is actually returned is True.
        Return ret
    End Function

End Class
