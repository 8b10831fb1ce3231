Partial Public Class ClsKousinH
    ''' <summary>
    ''' H07更23()
    ''' 被保険者数　マスタの更新です。
    ''' </summary>
    Public Function H07更23(ByVal gikbn1 As Integer) As Boolean
        ' The method either returns True or throws; a False result is never returned, because
        ' every failure is rethrown by the Catch block.
        Dim HensyuReader As Odbc.OdbcDataReader = Nothing
        Dim rtn As Boolean = False
        ' SQL is built once and run once as the row selection. SQL2 is rebuilt from scratch on
        ' every pass of the loop and carries only the UPDATE for the row currently under the
        ' reader.
        Dim SQL As String
        Dim SQL2 As String
        ' The selection is assembled piece by piece. Each column gets an alias with the tb1_
        ' prefix, and those aliases are the names the loop reads back through HensyuReader, so
        ' renaming an alias here means renaming the matching read below as well.
        SQL = "select "
        ' PKSEQ is selected so the UPDATE can address the exact row its figures were computed
        ' from. NENDO, TCD and HCD are selected because every Refer2 lookup inside the loop is
        ' filtered on those three values taken from the current row.
        SQL = SQL & " tb1.PKSEQ as tb1_PKSEQ"
        SQL = SQL & ",tb1.NENDO as tb1_NENDO"
        SQL = SQL & ",tb1.TUKI as tb1_TUKI"
        SQL = SQL & ",tb1.TCD as tb1_TCD"
        SQL = SQL & ",tb1.HCD as tb1_HCD"
        SQL = SQL & ",tb1.DIV as tb1_DIV"
        SQL = SQL & ",tb1.CHKKEY as tb1_CHKKEY"
        ' The six header figures H2021 to H2033 are selected, but the update replaces all of them
        ' with values computed in the loop. The read values themselves are not used again.
        SQL = SQL & ",tb1.H2021 as tb1_H2021"
        SQL = SQL & ",tb1.H2022 as tb1_H2022"
        SQL = SQL & ",tb1.H2023 as tb1_H2023"
        SQL = SQL & ",tb1.H2031 as tb1_H2031"
        SQL = SQL & ",tb1.H2032 as tb1_H2032"
        SQL = SQL & ",tb1.H2033 as tb1_H2033"
        ' The H2041NN counts, one per member slot 01 to 15, come first. No H2042NN group is
        ' selected, because those fifteen shares are computed in the loop and written out, never
        ' read from this row.
        SQL = SQL & ",tb1.H204101 as tb1_H204101"
        SQL = SQL & ",tb1.H204102 as tb1_H204102"
        SQL = SQL & ",tb1.H204103 as tb1_H204103"
        SQL = SQL & ",tb1.H204104 as tb1_H204104"
        SQL = SQL & ",tb1.H204105 as tb1_H204105"
        SQL = SQL & ",tb1.H204106 as tb1_H204106"
        SQL = SQL & ",tb1.H204107 as tb1_H204107"
        SQL = SQL & ",tb1.H204108 as tb1_H204108"
        SQL = SQL & ",tb1.H204109 as tb1_H204109"
        SQL = SQL & ",tb1.H204110 as tb1_H204110"
        SQL = SQL & ",tb1.H204111 as tb1_H204111"
        SQL = SQL & ",tb1.H204112 as tb1_H204112"
        SQL = SQL & ",tb1.H204113 as tb1_H204113"
        SQL = SQL & ",tb1.H204114 as tb1_H204114"
        SQL = SQL & ",tb1.H204115 as tb1_H204115"
        SQL = SQL & ",tb1.H204201 as tb1_H204201"
        SQL = SQL & ",tb1.H204202 as tb1_H204202"
        SQL = SQL & ",tb1.H204203 as tb1_H204203"
        SQL = SQL & ",tb1.H204204 as tb1_H204204"
        SQL = SQL & ",tb1.H204205 as tb1_H204205"
        SQL = SQL & ",tb1.H204206 as tb1_H204206"
        SQL = SQL & ",tb1.H204207 as tb1_H204207"
        SQL = SQL & ",tb1.H204208 as tb1_H204208"
        SQL = SQL & ",tb1.H204209 as tb1_H204209"
        SQL = SQL & ",tb1.H204210 as tb1_H204210"
        SQL = SQL & ",tb1.H204211 as tb1_H204211"
        SQL = SQL & ",tb1.H204212 as tb1_H204212"
        SQL = SQL & ",tb1.H204213 as tb1_H204213"
        SQL = SQL & ",tb1.H204214 as tb1_H204214"
        SQL = SQL & ",tb1.H204215 as tb1_H204215"
        ' The H2043NN and H2047NN groups are selected along with the rest, but the values written
        ' to those columns are recomputed in the loop. H2043NN comes from the allocation of
        ' h204100, and H2047NN from those amounts times H2046NN.
        SQL = SQL & ",tb1.H204301 as tb1_H204301"
        SQL = SQL & ",tb1.H204302 as tb1_H204302"
        SQL = SQL & ",tb1.H204303 as tb1_H204303"
        SQL = SQL & ",tb1.H204304 as tb1_H204304"
        SQL = SQL & ",tb1.H204305 as tb1_H204305"
        SQL = SQL & ",tb1.H204306 as tb1_H204306"
        SQL = SQL & ",tb1.H204307 as tb1_H204307"
        SQL = SQL & ",tb1.H204308 as tb1_H204308"
        SQL = SQL & ",tb1.H204309 as tb1_H204309"
        SQL = SQL & ",tb1.H204310 as tb1_H204310"
        SQL = SQL & ",tb1.H204311 as tb1_H204311"
        SQL = SQL & ",tb1.H204312 as tb1_H204312"
        SQL = SQL & ",tb1.H204313 as tb1_H204313"
        SQL = SQL & ",tb1.H204314 as tb1_H204314"
        SQL = SQL & ",tb1.H204315 as tb1_H204315"
        ' H2044NN is carried through unchanged. Each value is written back as read and the fifteen
        ' are summed into H2204.
        SQL = SQL & ",tb1.H204401 as tb1_H204401"
        SQL = SQL & ",tb1.H204402 as tb1_H204402"
        SQL = SQL & ",tb1.H204403 as tb1_H204403"
        SQL = SQL & ",tb1.H204404 as tb1_H204404"
        SQL = SQL & ",tb1.H204405 as tb1_H204405"
        SQL = SQL & ",tb1.H204406 as tb1_H204406"
        SQL = SQL & ",tb1.H204407 as tb1_H204407"
        SQL = SQL & ",tb1.H204408 as tb1_H204408"
        SQL = SQL & ",tb1.H204409 as tb1_H204409"
        SQL = SQL & ",tb1.H204410 as tb1_H204410"
        SQL = SQL & ",tb1.H204411 as tb1_H204411"
        SQL = SQL & ",tb1.H204412 as tb1_H204412"
        SQL = SQL & ",tb1.H204413 as tb1_H204413"
        SQL = SQL & ",tb1.H204414 as tb1_H204414"
        SQL = SQL & ",tb1.H204415 as tb1_H204415"
        ' H2046NN holds the per-slot multipliers that turn each allocated H2043NN amount into its
        ' H2047NN value.
        SQL = SQL & ",tb1.H204601 as tb1_H204601"
        SQL = SQL & ",tb1.H204602 as tb1_H204602"
        SQL = SQL & ",tb1.H204603 as tb1_H204603"
        SQL = SQL & ",tb1.H204604 as tb1_H204604"
        SQL = SQL & ",tb1.H204605 as tb1_H204605"
        SQL = SQL & ",tb1.H204606 as tb1_H204606"
        SQL = SQL & ",tb1.H204607 as tb1_H204607"
        SQL = SQL & ",tb1.H204608 as tb1_H204608"
        SQL = SQL & ",tb1.H204609 as tb1_H204609"
        SQL = SQL & ",tb1.H204610 as tb1_H204610"
        SQL = SQL & ",tb1.H204611 as tb1_H204611"
        SQL = SQL & ",tb1.H204612 as tb1_H204612"
        SQL = SQL & ",tb1.H204613 as tb1_H204613"
        SQL = SQL & ",tb1.H204614 as tb1_H204614"
        SQL = SQL & ",tb1.H204615 as tb1_H204615"
        SQL = SQL & ",tb1.H204701 as tb1_H204701"
        SQL = SQL & ",tb1.H204702 as tb1_H204702"
        SQL = SQL & ",tb1.H204703 as tb1_H204703"
        SQL = SQL & ",tb1.H204704 as tb1_H204704"
        SQL = SQL & ",tb1.H204705 as tb1_H204705"
        SQL = SQL & ",tb1.H204706 as tb1_H204706"
        SQL = SQL & ",tb1.H204707 as tb1_H204707"
        SQL = SQL & ",tb1.H204708 as tb1_H204708"
        SQL = SQL & ",tb1.H204709 as tb1_H204709"
        SQL = SQL & ",tb1.H204710 as tb1_H204710"
        SQL = SQL & ",tb1.H204711 as tb1_H204711"
        SQL = SQL & ",tb1.H204712 as tb1_H204712"
        SQL = SQL & ",tb1.H204713 as tb1_H204713"
        SQL = SQL & ",tb1.H204714 as tb1_H204714"
        SQL = SQL & ",tb1.H204715 as tb1_H204715"
        ' H2048NN and H2049NN, selected below, are also carried through unchanged. Their sums
        ' become H2208 and H2209.
        SQL = SQL & ",tb1.H204801 as tb1_H204801"
        SQL = SQL & ",tb1.H204802 as tb1_H204802"
        SQL = SQL & ",tb1.H204803 as tb1_H204803"
        SQL = SQL & ",tb1.H204804 as tb1_H204804"
        SQL = SQL & ",tb1.H204805 as tb1_H204805"
        SQL = SQL & ",tb1.H204806 as tb1_H204806"
        SQL = SQL & ",tb1.H204807 as tb1_H204807"
        SQL = SQL & ",tb1.H204808 as tb1_H204808"
        SQL = SQL & ",tb1.H204809 as tb1_H204809"
        SQL = SQL & ",tb1.H204810 as tb1_H204810"
        SQL = SQL & ",tb1.H204811 as tb1_H204811"
        SQL = SQL & ",tb1.H204812 as tb1_H204812"
        SQL = SQL & ",tb1.H204813 as tb1_H204813"
        SQL = SQL & ",tb1.H204814 as tb1_H204814"
        SQL = SQL & ",tb1.H204815 as tb1_H204815"
        SQL = SQL & ",tb1.H204901 as tb1_H204901"
        SQL = SQL & ",tb1.H204902 as tb1_H204902"
        SQL = SQL & ",tb1.H204903 as tb1_H204903"
        SQL = SQL & ",tb1.H204904 as tb1_H204904"
        SQL = SQL & ",tb1.H204905 as tb1_H204905"
        SQL = SQL & ",tb1.H204906 as tb1_H204906"
        SQL = SQL & ",tb1.H204907 as tb1_H204907"
        SQL = SQL & ",tb1.H204908 as tb1_H204908"
        SQL = SQL & ",tb1.H204909 as tb1_H204909"
        SQL = SQL & ",tb1.H204910 as tb1_H204910"
        SQL = SQL & ",tb1.H204911 as tb1_H204911"
        SQL = SQL & ",tb1.H204912 as tb1_H204912"
        SQL = SQL & ",tb1.H204913 as tb1_H204913"
        SQL = SQL & ",tb1.H204914 as tb1_H204914"
        SQL = SQL & ",tb1.H204915 as tb1_H204915"
        ' Of these row totals, only H2214, H2218 and H2219 are written back as read. H2201, H2203,
        ' H2204, H2207, H2208, H2209, H2211, H2213 and H2217 are all recalculated for the update.
        SQL = SQL & ",tb1.H2201 as tb1_H2201"
        SQL = SQL & ",tb1.H2203 as tb1_H2203"
        SQL = SQL & ",tb1.H2204 as tb1_H2204"
        SQL = SQL & ",tb1.H2207 as tb1_H2207"
        SQL = SQL & ",tb1.H2208 as tb1_H2208"
        SQL = SQL & ",tb1.H2209 as tb1_H2209"
        SQL = SQL & ",tb1.H2211 as tb1_H2211"
        SQL = SQL & ",tb1.H2213 as tb1_H2213"
        SQL = SQL & ",tb1.H2214 as tb1_H2214"
        SQL = SQL & ",tb1.H2217 as tb1_H2217"
        SQL = SQL & ",tb1.H2218 as tb1_H2218"
        SQL = SQL & ",tb1.H2219 as tb1_H2219"

        ' Unlike the member copy in H07更22, this query reads HENY08003 alone with no join. Every
        ' other figure the calculation needs is fetched per row through Refer2.
        SQL = SQL & " from HENY08003 as tb1"

        ' gikbn1 picks the scope: 0 limits the run to the single insurer InsurerNumber, and 1
        ' takes every insurer whose 保険者マスタ row has SEL = 1. Any other value matches no rows.
        ' Either way only HCD 001 to 299 in the given year and prefecture are touched.
        SQL = SQL & "  where tb1.NENDO =  '" & FiscalYear & "' " &
        " and  tb1.TCD =  " & PrefectureNumber.ToString & " " &
        " and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0) or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1))" & " " &
        " and  tb1.HCD between 001 and 299 "


        ' Everything from running the selection to the last UPDATE sits in one Try. A failure in
        ' the query, in any Refer2 lookup, in a Decimal conversion or in an update therefore ends
        ' the whole run through the same Catch.
        Try
            ' ExecuteSql2 hands back a reader that stays open for the whole loop. HensyuReader is
            ' declared before the Try, so the Finally block can still reach it and dispose it when
            ' the query or a later step throws.
            HensyuReader = _database.ExecuteSql2(SQL)

            ' An empty selection updates nothing and still returns True.
            If HensyuReader.HasRows Then
                ' Each call to Read both moves to the next row and reports whether there was one.
                ' Every selected row is therefore processed once, and the loop ends as soon as
                ' Read returns False.
                Do Until HensyuReader.Read = False

                    ' Both HENY0912 figures use the current row's NENDO, TCD and HCD. Whether
                    ' either is nonzero decides the branch taken for the ratios, the amounts,
                    ' H2022, H2023, H2032 and H2033. The values are spliced into the filter as
                    ' text, so NENDO is quoted while TCD and HCD are not.
                    Dim H0011to0014 As Decimal = Refer2("HENY0912", "H0011-H0014+H0071-H0074+H0171-H0174", "NENDO = '" & HensyuReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & HensyuReader("tb1_TCD") & " And " & "HCD" & " = " & HensyuReader("tb1_HCD"), "")
                    ' Each group is a single column expression evaluated inside HENY0912: three
                    ' paired differences for the first group and five for the second. For example,
                    ' H0031 = 700 and H0034 = 100, with every other pair equal, gives H0031to0034
                    ' = 600.
                    Dim H0031to0034 As Decimal = Refer2("HENY0912", "H0031-H0034+H0051-H0054+H0091-H0094+H0111-H0114+H0161-H0164", "NENDO = '" & HensyuReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & HensyuReader("tb1_TCD") & " And " & "HCD" & " = " & HensyuReader("tb1_HCD"), "")
                    ' Each column is converted to Decimal by VB conversion, so a NULL in any
                    ' H2041NN to H2049NN column raises an exception and aborts the run for all
                    ' remaining rows.
                    Dim H204101 As Decimal = HensyuReader("tb1_H204101")
                    ' The other H2041NN reads follow the same pattern, with the suffix NN being
                    ' the member slot 01 to 15. If H07更22 has run for the same scope, these are
                    ' the counts it copied from HENY08WK H0042 into the slot picked by DIV.
                    Dim H204102 As Decimal = HensyuReader("tb1_H204102")
                    Dim H204103 As Decimal = HensyuReader("tb1_H204103")
                    Dim H204104 As Decimal = HensyuReader("tb1_H204104")
                    Dim H204105 As Decimal = HensyuReader("tb1_H204105")
                    Dim H204106 As Decimal = HensyuReader("tb1_H204106")
                    Dim H204107 As Decimal = HensyuReader("tb1_H204107")
                    Dim H204108 As Decimal = HensyuReader("tb1_H204108")
                    Dim H204109 As Decimal = HensyuReader("tb1_H204109")
                    Dim H204110 As Decimal = HensyuReader("tb1_H204110")
                    Dim H204111 As Decimal = HensyuReader("tb1_H204111")
                    Dim H204112 As Decimal = HensyuReader("tb1_H204112")
                    Dim H204113 As Decimal = HensyuReader("tb1_H204113")
                    Dim H204114 As Decimal = HensyuReader("tb1_H204114")
                    Dim H204115 As Decimal = HensyuReader("tb1_H204115")
                    ' The H2044NN values take part in no calculation. They are read here only to
                    ' be written back unchanged and to be summed into H2204.
                    Dim H204401 As Decimal = HensyuReader("tb1_H204401")
                    Dim H204402 As Decimal = HensyuReader("tb1_H204402")
                    Dim H204403 As Decimal = HensyuReader("tb1_H204403")
                    Dim H204404 As Decimal = HensyuReader("tb1_H204404")
                    Dim H204405 As Decimal = HensyuReader("tb1_H204405")
                    Dim H204406 As Decimal = HensyuReader("tb1_H204406")
                    Dim H204407 As Decimal = HensyuReader("tb1_H204407")
                    Dim H204408 As Decimal = HensyuReader("tb1_H204408")
                    Dim H204409 As Decimal = HensyuReader("tb1_H204409")
                    Dim H204410 As Decimal = HensyuReader("tb1_H204410")
                    Dim H204411 As Decimal = HensyuReader("tb1_H204411")
                    Dim H204412 As Decimal = HensyuReader("tb1_H204412")
                    Dim H204413 As Decimal = HensyuReader("tb1_H204413")
                    Dim H204414 As Decimal = HensyuReader("tb1_H204414")
                    Dim H204415 As Decimal = HensyuReader("tb1_H204415")
                    ' The H2046NN values are the multipliers for H2047NN. If H07更22 has run for
                    ' the same scope, each slot holds what it copied from HENY08WK H0047 for that
                    ' member.
                    Dim H204601 As Decimal = HensyuReader("tb1_H204601")
                    Dim H204602 As Decimal = HensyuReader("tb1_H204602")
                    Dim H204603 As Decimal = HensyuReader("tb1_H204603")
                    Dim H204604 As Decimal = HensyuReader("tb1_H204604")
                    Dim H204605 As Decimal = HensyuReader("tb1_H204605")
                    Dim H204606 As Decimal = HensyuReader("tb1_H204606")
                    Dim H204607 As Decimal = HensyuReader("tb1_H204607")
                    Dim H204608 As Decimal = HensyuReader("tb1_H204608")
                    Dim H204609 As Decimal = HensyuReader("tb1_H204609")
                    Dim H204610 As Decimal = HensyuReader("tb1_H204610")
                    Dim H204611 As Decimal = HensyuReader("tb1_H204611")
                    Dim H204612 As Decimal = HensyuReader("tb1_H204612")
                    Dim H204613 As Decimal = HensyuReader("tb1_H204613")
                    Dim H204614 As Decimal = HensyuReader("tb1_H204614")
                    Dim H204615 As Decimal = HensyuReader("tb1_H204615")
                    ' The H2048NN values are written back as read, and their sum becomes H2208.
                    Dim H204801 As Decimal = HensyuReader("tb1_H204801")
                    Dim H204802 As Decimal = HensyuReader("tb1_H204802")
                    Dim H204803 As Decimal = HensyuReader("tb1_H204803")
                    Dim H204804 As Decimal = HensyuReader("tb1_H204804")
                    Dim H204805 As Decimal = HensyuReader("tb1_H204805")
                    Dim H204806 As Decimal = HensyuReader("tb1_H204806")
                    Dim H204807 As Decimal = HensyuReader("tb1_H204807")
                    Dim H204808 As Decimal = HensyuReader("tb1_H204808")
                    Dim H204809 As Decimal = HensyuReader("tb1_H204809")
                    Dim H204810 As Decimal = HensyuReader("tb1_H204810")
                    Dim H204811 As Decimal = HensyuReader("tb1_H204811")
                    Dim H204812 As Decimal = HensyuReader("tb1_H204812")
                    Dim H204813 As Decimal = HensyuReader("tb1_H204813")
                    Dim H204814 As Decimal = HensyuReader("tb1_H204814")
                    Dim H204815 As Decimal = HensyuReader("tb1_H204815")
                    ' The H2049NN values are written back as read, and their sum becomes H2209.
                    Dim H204901 As Decimal = HensyuReader("tb1_H204901")
                    Dim H204902 As Decimal = HensyuReader("tb1_H204902")
                    Dim H204903 As Decimal = HensyuReader("tb1_H204903")
                    Dim H204904 As Decimal = HensyuReader("tb1_H204904")
                    Dim H204905 As Decimal = HensyuReader("tb1_H204905")
                    Dim H204906 As Decimal = HensyuReader("tb1_H204906")
                    Dim H204907 As Decimal = HensyuReader("tb1_H204907")
                    Dim H204908 As Decimal = HensyuReader("tb1_H204908")
                    Dim H204909 As Decimal = HensyuReader("tb1_H204909")
                    Dim H204910 As Decimal = HensyuReader("tb1_H204910")
                    Dim H204911 As Decimal = HensyuReader("tb1_H204911")
                    Dim H204912 As Decimal = HensyuReader("tb1_H204912")
                    Dim H204913 As Decimal = HensyuReader("tb1_H204913")
                    Dim H204914 As Decimal = HensyuReader("tb1_H204914")
                    Dim H204915 As Decimal = HensyuReader("tb1_H204915")
                    ' h2037 is the total of the fifteen H2041NN counts. It feeds H2211 and is
                    ' written back as this row's H2201.
                    Dim h2037 As Decimal = H204101 + H204102 + H204103 + H204104 + H204105 + H204106 + H204107 + H204108 + H204109 + H204110 + H204111 + H204112 + H204113 + H204114 + H204115
                    ' h204100 is looked up with the same NENDO, TCD and HCD filter as the HENY0912
                    ' figures. Every nonzero ratio is applied to it, so when h204100 is 0 those
                    ' amounts come out 0, while zero-ratio slots still take their own H2041NN
                    ' counts.
                    Dim h204100 As Decimal = Refer2("HENY071", "H0184", "NENDO = '" & HensyuReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & HensyuReader("tb1_TCD") & " And " & "HCD" & " = " & HensyuReader("tb1_HCD"), "")
                    ' This value is H204201 from HENY08003A despite its variable name. Together
                    ' with H204202 to H204215 below, it is the share already held in that table,
                    ' and it is subtracted when remainders are formed.
                    Dim H0421to04212 As Decimal = Refer2("HENY08003A", "H204201", "NENDO = '" & HensyuReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & HensyuReader("tb1_TCD") & " And " & "HCD" & " = " & HensyuReader("tb1_HCD"), "")
                    ' H204202 to H204215 are read from HENY08003A, not from the reader. None is
                    ' used alone: each appears only in the combined sum of the fifteen HENY08003A
                    ' shares, which is subtracted in H20216, Value2032 and H2022.
                    Dim H204202 As Decimal = Refer2("HENY08003A", "H204202", "NENDO = '" & HensyuReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & HensyuReader("tb1_TCD") & " And " & "HCD" & " = " & HensyuReader("tb1_HCD"), "")
                    Dim H204203 As Decimal = Refer2("HENY08003A", "H204203", "NENDO = '" & HensyuReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & HensyuReader("tb1_TCD") & " And " & "HCD" & " = " & HensyuReader("tb1_HCD"), "")
                    Dim H204204 As Decimal = Refer2("HENY08003A", "H204204", "NENDO = '" & HensyuReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & HensyuReader("tb1_TCD") & " And " & "HCD" & " = " & HensyuReader("tb1_HCD"), "")
                    Dim H204205 As Decimal = Refer2("HENY08003A", "H204205", "NENDO = '" & HensyuReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & HensyuReader("tb1_TCD") & " And " & "HCD" & " = " & HensyuReader("tb1_HCD"), "")
                    Dim H204206 As Decimal = Refer2("HENY08003A", "H204206", "NENDO = '" & HensyuReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & HensyuReader("tb1_TCD") & " And " & "HCD" & " = " & HensyuReader("tb1_HCD"), "")
                    Dim H204207 As Decimal = Refer2("HENY08003A", "H204207", "NENDO = '" & HensyuReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & HensyuReader("tb1_TCD") & " And " & "HCD" & " = " & HensyuReader("tb1_HCD"), "")
                    Dim H204208 As Decimal = Refer2("HENY08003A", "H204208", "NENDO = '" & HensyuReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & HensyuReader("tb1_TCD") & " And " & "HCD" & " = " & HensyuReader("tb1_HCD"), "")
                    Dim H204209 As Decimal = Refer2("HENY08003A", "H204209", "NENDO = '" & HensyuReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & HensyuReader("tb1_TCD") & " And " & "HCD" & " = " & HensyuReader("tb1_HCD"), "")
                    Dim H204210 As Decimal = Refer2("HENY08003A", "H204210", "NENDO = '" & HensyuReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & HensyuReader("tb1_TCD") & " And " & "HCD" & " = " & HensyuReader("tb1_HCD"), "")
                    Dim H204211 As Decimal = Refer2("HENY08003A", "H204211", "NENDO = '" & HensyuReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & HensyuReader("tb1_TCD") & " And " & "HCD" & " = " & HensyuReader("tb1_HCD"), "")
                    Dim H204212 As Decimal = Refer2("HENY08003A", "H204212", "NENDO = '" & HensyuReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & HensyuReader("tb1_TCD") & " And " & "HCD" & " = " & HensyuReader("tb1_HCD"), "")
                    Dim H204213 As Decimal = Refer2("HENY08003A", "H204213", "NENDO = '" & HensyuReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & HensyuReader("tb1_TCD") & " And " & "HCD" & " = " & HensyuReader("tb1_HCD"), "")
                    Dim H204214 As Decimal = Refer2("HENY08003A", "H204214", "NENDO = '" & HensyuReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & HensyuReader("tb1_TCD") & " And " & "HCD" & " = " & HensyuReader("tb1_HCD"), "")
                    Dim H204215 As Decimal = Refer2("HENY08003A", "H204215", "NENDO = '" & HensyuReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & HensyuReader("tb1_TCD") & " And " & "HCD" & " = " & HensyuReader("tb1_HCD"), "")
                    ' These H2043NN variables also come from HENY08003A, not from this row's
                    ' tb1_H2043NN columns. Their only use is in Amount01b, where their sum is
                    ' subtracted from h204100 along with Amount02 to Amount15.
                    Dim H204301 As Decimal = Refer2("HENY08003A", "H204301", "NENDO = '" & HensyuReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & HensyuReader("tb1_TCD") & " And " & "HCD" & " = " & HensyuReader("tb1_HCD"), "")
                    Dim H204302 As Decimal = Refer2("HENY08003A", "H204302", "NENDO = '" & HensyuReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & HensyuReader("tb1_TCD") & " And " & "HCD" & " = " & HensyuReader("tb1_HCD"), "")
                    Dim H204303 As Decimal = Refer2("HENY08003A", "H204303", "NENDO = '" & HensyuReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & HensyuReader("tb1_TCD") & " And " & "HCD" & " = " & HensyuReader("tb1_HCD"), "")
                    Dim H204304 As Decimal = Refer2("HENY08003A", "H204304", "NENDO = '" & HensyuReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & HensyuReader("tb1_TCD") & " And " & "HCD" & " = " & HensyuReader("tb1_HCD"), "")
                    Dim H204305 As Decimal = Refer2("HENY08003A", "H204305", "NENDO = '" & HensyuReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & HensyuReader("tb1_TCD") & " And " & "HCD" & " = " & HensyuReader("tb1_HCD"), "")
                    Dim H204306 As Decimal = Refer2("HENY08003A", "H204306", "NENDO = '" & HensyuReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & HensyuReader("tb1_TCD") & " And " & "HCD" & " = " & HensyuReader("tb1_HCD"), "")
                    Dim H204307 As Decimal = Refer2("HENY08003A", "H204307", "NENDO = '" & HensyuReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & HensyuReader("tb1_TCD") & " And " & "HCD" & " = " & HensyuReader("tb1_HCD"), "")
                    Dim H204308 As Decimal = Refer2("HENY08003A", "H204308", "NENDO = '" & HensyuReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & HensyuReader("tb1_TCD") & " And " & "HCD" & " = " & HensyuReader("tb1_HCD"), "")
                    Dim H204309 As Decimal = Refer2("HENY08003A", "H204309", "NENDO = '" & HensyuReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & HensyuReader("tb1_TCD") & " And " & "HCD" & " = " & HensyuReader("tb1_HCD"), "")
                    Dim H204310 As Decimal = Refer2("HENY08003A", "H204310", "NENDO = '" & HensyuReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & HensyuReader("tb1_TCD") & " And " & "HCD" & " = " & HensyuReader("tb1_HCD"), "")
                    Dim H204311 As Decimal = Refer2("HENY08003A", "H204311", "NENDO = '" & HensyuReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & HensyuReader("tb1_TCD") & " And " & "HCD" & " = " & HensyuReader("tb1_HCD"), "")
                    Dim H204312 As Decimal = Refer2("HENY08003A", "H204312", "NENDO = '" & HensyuReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & HensyuReader("tb1_TCD") & " And " & "HCD" & " = " & HensyuReader("tb1_HCD"), "")
                    Dim H204313 As Decimal = Refer2("HENY08003A", "H204313", "NENDO = '" & HensyuReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & HensyuReader("tb1_TCD") & " And " & "HCD" & " = " & HensyuReader("tb1_HCD"), "")
                    Dim H204314 As Decimal = Refer2("HENY08003A", "H204314", "NENDO = '" & HensyuReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & HensyuReader("tb1_TCD") & " And " & "HCD" & " = " & HensyuReader("tb1_HCD"), "")
                    Dim H204315 As Decimal = Refer2("HENY08003A", "H204315", "NENDO = '" & HensyuReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & HensyuReader("tb1_TCD") & " And " & "HCD" & " = " & HensyuReader("tb1_HCD"), "")
                    ' Each row makes 36 Refer2 lookups with this same key filter: two on HENY0912,
                    ' one on HENY071 and 33 on HENY08003A. They all run before the row's single
                    ' UPDATE is sent.
                    Dim H2201 As Decimal = Refer2("HENY08003A", "H2201", "NENDO = '" & HensyuReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & HensyuReader("tb1_TCD") & " And " & "HCD" & " = " & HensyuReader("tb1_HCD"), "")

                    ' H2211 is the denominator for every share below. H2201 here comes from
                    ' HENY08003A, not from this row. This row's own H2201 is overwritten with
                    ' h2037 in the update.
                    Dim H2211 As Decimal = H0011to0014 + H0031to0034 + h2037 + H2201

                    ' The If guards against division by zero: a zero H2211 yields 0 instead of an
                    ' exception. Shares are rounded to 4 places before use, so everything derived
                    ' from them sees the rounded value. For example, 600 / 2,400 gives 0.25.
                    Dim Share01 As Decimal = _commonHelper.Round(If(H2211 = 0, 0, H204101 / H2211), 4, enmRoundType.ROUND_DOWN)
                    ' Share02 to Share15 use the same rule as Share01. With H2211 = 400, a count
                    ' of 100 gives 0.25. A count of 1 with H2211 = 30,000 gives 0.0000333…, which
                    ' rounds down to 0 at 4 places and then takes the zero-ratio fallbacks below.
                    Dim Share02 As Decimal = _commonHelper.Round(If(H2211 = 0, 0, H204102 / H2211), 4, enmRoundType.ROUND_DOWN)
                    Dim Share03 As Decimal = _commonHelper.Round(If(H2211 = 0, 0, H204103 / H2211), 4, enmRoundType.ROUND_DOWN)
                    Dim Share04 As Decimal = _commonHelper.Round(If(H2211 = 0, 0, H204104 / H2211), 4, enmRoundType.ROUND_DOWN)
                    Dim Share05 As Decimal = _commonHelper.Round(If(H2211 = 0, 0, H204105 / H2211), 4, enmRoundType.ROUND_DOWN)
                    Dim Share06 As Decimal = _commonHelper.Round(If(H2211 = 0, 0, H204106 / H2211), 4, enmRoundType.ROUND_DOWN)
                    Dim Share07 As Decimal = _commonHelper.Round(If(H2211 = 0, 0, H204107 / H2211), 4, enmRoundType.ROUND_DOWN)
                    Dim Share08 As Decimal = _commonHelper.Round(If(H2211 = 0, 0, H204108 / H2211), 4, enmRoundType.ROUND_DOWN)
                    Dim Share09 As Decimal = _commonHelper.Round(If(H2211 = 0, 0, H204109 / H2211), 4, enmRoundType.ROUND_DOWN)
                    Dim Share10 As Decimal = _commonHelper.Round(If(H2211 = 0, 0, H204110 / H2211), 4, enmRoundType.ROUND_DOWN)
                    Dim Share11 As Decimal = _commonHelper.Round(If(H2211 = 0, 0, H204111 / H2211), 4, enmRoundType.ROUND_DOWN)
                    Dim Share12 As Decimal = _commonHelper.Round(If(H2211 = 0, 0, H204112 / H2211), 4, enmRoundType.ROUND_DOWN)
                    Dim Share13 As Decimal = _commonHelper.Round(If(H2211 = 0, 0, H204113 / H2211), 4, enmRoundType.ROUND_DOWN)
                    Dim Share14 As Decimal = _commonHelper.Round(If(H2211 = 0, 0, H204114 / H2211), 4, enmRoundType.ROUND_DOWN)
                    Dim Share15 As Decimal = _commonHelper.Round(If(H2211 = 0, 0, H204115 / H2211), 4, enmRoundType.ROUND_DOWN)

                    ' H2203_32_33 is HENY08003A's H2203 total. It is subtracted in both Value2033
                    ' and Value2023, so those remainders set h204100 against this row's Total2203
                    ' and the total already held in HENY08003A together.
                    Dim H2203_32_33 As Decimal = Refer2("HENY08003A", "H2203", "NENDO = '" & HensyuReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & HensyuReader("tb1_TCD") & " And " & "HCD" & " = " & HensyuReader("tb1_HCD"), "")
                    ' H22047 is HENY08003A's H2207 total. Its only use is as one of the four terms
                    ' summed into H2217 in the update.
                    Dim H22047 As Decimal = Refer2("HENY08003A", "H2207", "NENDO = '" & HensyuReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & HensyuReader("tb1_TCD") & " And " & "HCD" & " = " & HensyuReader("tb1_HCD"), "")
                    ' H20216 is what is left of 1 after Share02 to Share15 and the fifteen H2042NN
                    ' shares read from HENY08003A. Because it is a remainder, the shares sum to
                    ' exactly 1 even after rounding each one to 4 places.
                    Dim H20216 As Decimal = 1 - (Share02 + Share03 + Share04 + Share05 + Share06 + Share07 + Share08 + Share09 + Share10 + Share11 + Share12 + Share13 + Share14 + Share15 + H0421to04212 + H204202 + H204203 + H204204 + H204205 + H204206 + H204207 + H204208 + H204209 + H204210 + H204211 + H204212 + H204213 + H204214 + H204215)

                    ' Worked case for the remainder: H2211 = 400, Share01 = 0.5, Share02 = 0.25,
                    ' the other shares 0, and HENY08003A shares totalling 0.25. This gives H20216
                    ' = 1 − (0.25 + 0.25) = 0.5, which Ratio204201 takes when both HENY0912 groups
                    ' are 0.
                    Dim Share02b As Decimal = Share02
                    Dim Share03b As Decimal = Share03
                    Dim Share04b As Decimal = Share04
                    Dim Share05b As Decimal = Share05
                    Dim Share06b As Decimal = Share06
                    Dim Share07b As Decimal = Share07
                    Dim Share08b As Decimal = Share08
                    Dim Share09b As Decimal = Share09
                    Dim Share10b As Decimal = Share10
                    Dim Share11b As Decimal = Share11
                    Dim Share12b As Decimal = Share12
                    Dim Share13b As Decimal = Share13
                    Dim Share14b As Decimal = Share14
                    Dim Share15b As Decimal = Share15

                    ' Only Ratio204201 changes between the two branches. When both HENY0912 groups
                    ' are 0 it takes the remainder H20216 instead of Share01. The other fourteen
                    ' ratios come out as ShareNN either way, and all fifteen are 0 when H2211 is
                    ' 0.
                    Dim Ratio204201 As Decimal = If(H2211 = 0, 0, If(H0011to0014 <> 0 Or H0031to0034 <> 0, Share01, H20216))
                    ' All fifteen ratios are written to H2042NN. They are also summed, together
                    ' with the HENY08003A shares, inside Value2032 and H2022, so changing any one
                    ' ratio shifts those leftover shares by the same amount.
                    Dim Ratio204202 As Decimal = If(H2211 = 0, 0, If(H0011to0014 <> 0 Or H0031to0034 <> 0, Share02, Share02b))
                    Dim Ratio204203 As Decimal = If(H2211 = 0, 0, If(H0011to0014 <> 0 Or H0031to0034 <> 0, Share03, Share03b))
                    Dim Ratio204204 As Decimal = If(H2211 = 0, 0, If(H0011to0014 <> 0 Or H0031to0034 <> 0, Share04, Share04b))
                    Dim Ratio204205 As Decimal = If(H2211 = 0, 0, If(H0011to0014 <> 0 Or H0031to0034 <> 0, Share05, Share05b))
                    Dim Ratio204206 As Decimal = If(H2211 = 0, 0, If(H0011to0014 <> 0 Or H0031to0034 <> 0, Share06, Share06b))
                    Dim Ratio204207 As Decimal = If(H2211 = 0, 0, If(H0011to0014 <> 0 Or H0031to0034 <> 0, Share07, Share07b))
                    Dim Ratio204208 As Decimal = If(H2211 = 0, 0, If(H0011to0014 <> 0 Or H0031to0034 <> 0, Share08, Share08b))
                    Dim Ratio204209 As Decimal = If(H2211 = 0, 0, If(H0011to0014 <> 0 Or H0031to0034 <> 0, Share09, Share09b))
                    Dim Ratio204210 As Decimal = If(H2211 = 0, 0, If(H0011to0014 <> 0 Or H0031to0034 <> 0, Share10, Share10b))
                    Dim Ratio204211 As Decimal = If(H2211 = 0, 0, If(H0011to0014 <> 0 Or H0031to0034 <> 0, Share11, Share11b))
                    Dim Ratio204212 As Decimal = If(H2211 = 0, 0, If(H0011to0014 <> 0 Or H0031to0034 <> 0, Share12, Share12b))
                    Dim Ratio204213 As Decimal = If(H2211 = 0, 0, If(H0011to0014 <> 0 Or H0031to0034 <> 0, Share13, Share13b))
                    Dim Ratio204214 As Decimal = If(H2211 = 0, 0, If(H0011to0014 <> 0 Or H0031to0034 <> 0, Share14, Share14b))
                    Dim Ratio204215 As Decimal = If(H2211 = 0, 0, If(H0011to0014 <> 0 Or H0031to0034 <> 0, Share15, Share15b))

                    ' A zero ratio does not produce a zero amount. It falls back to the stored
                    ' count H2041NN, so when H2211 is 0 every category writes its own count into
                    ' H2043NN. Otherwise, for example, 1,000,000 × 0.25 gives 250,000.
                    Dim Amount01 As Decimal = _commonHelper.Round(If(Ratio204201 = 0, H204101, h204100 * Ratio204201), 0, enmRoundType.ROUND_DOWN)
                    ' Amount02 to Amount15 use the same rule as Amount01. A ratio of 0.0025 on
                    ' h204100 = 1,000,000 gives 2,500. A ratio of 0 with H204103 = 1 gives 1,
                    ' because the fallback count is taken as is and not scaled by h204100.
                    Dim Amount02 As Decimal = _commonHelper.Round(If(Ratio204202 = 0, H204102, h204100 * Ratio204202), 0, enmRoundType.ROUND_DOWN)
                    Dim Amount03 As Decimal = _commonHelper.Round(If(Ratio204203 = 0, H204103, h204100 * Ratio204203), 0, enmRoundType.ROUND_DOWN)
                    Dim Amount04 As Decimal = _commonHelper.Round(If(Ratio204204 = 0, H204104, h204100 * Ratio204204), 0, enmRoundType.ROUND_DOWN)
                    Dim Amount05 As Decimal = _commonHelper.Round(If(Ratio204205 = 0, H204105, h204100 * Ratio204205), 0, enmRoundType.ROUND_DOWN)
                    Dim Amount06 As Decimal = _commonHelper.Round(If(Ratio204206 = 0, H204106, h204100 * Ratio204206), 0, enmRoundType.ROUND_DOWN)
                    Dim Amount07 As Decimal = _commonHelper.Round(If(Ratio204207 = 0, H204107, h204100 * Ratio204207), 0, enmRoundType.ROUND_DOWN)
                    Dim Amount08 As Decimal = _commonHelper.Round(If(Ratio204208 = 0, H204108, h204100 * Ratio204208), 0, enmRoundType.ROUND_DOWN)
                    Dim Amount09 As Decimal = _commonHelper.Round(If(Ratio204209 = 0, H204109, h204100 * Ratio204209), 0, enmRoundType.ROUND_DOWN)
                    Dim Amount10 As Decimal = _commonHelper.Round(If(Ratio204210 = 0, H204110, h204100 * Ratio204210), 0, enmRoundType.ROUND_DOWN)
                    Dim Amount11 As Decimal = _commonHelper.Round(If(Ratio204211 = 0, H204111, h204100 * Ratio204211), 0, enmRoundType.ROUND_DOWN)
                    Dim Amount12 As Decimal = _commonHelper.Round(If(Ratio204212 = 0, H204112, h204100 * Ratio204212), 0, enmRoundType.ROUND_DOWN)
                    Dim Amount13 As Decimal = _commonHelper.Round(If(Ratio204213 = 0, H204113, h204100 * Ratio204213), 0, enmRoundType.ROUND_DOWN)
                    Dim Amount14 As Decimal = _commonHelper.Round(If(Ratio204214 = 0, H204114, h204100 * Ratio204214), 0, enmRoundType.ROUND_DOWN)
                    Dim Amount15 As Decimal = _commonHelper.Round(If(Ratio204215 = 0, H204115, h204100 * Ratio204215), 0, enmRoundType.ROUND_DOWN)
                    ' Amount01b is the remainder of h204100 after the other fourteen amounts and
                    ' the fifteen H2043NN amounts held in HENY08003A. Used as Value204301, it
                    ' makes the allocated amounts reconcile to h204100 when both HENY0912 groups
                    ' are 0.
                    Dim Amount01b As Decimal = h204100 - (Amount02 + Amount03 + Amount04 + Amount05 + Amount06 + Amount07 + Amount08 + Amount09 + Amount10 + Amount11 + Amount12 + Amount13 + Amount14 + Amount15 + H204301 + H204302 + H204303 + H204304 + H204305 + H204306 + H204307 + H204308 + H204309 + H204310 + H204311 + H204312 + H204313 + H204314 + H204315)

                    ' Worked case for Amount01b: h204100 = 1,000,000, Amount02 = 250,000, the
                    ' other amounts 0, and HENY08003A amounts totalling 250,000. This gives
                    ' 1,000,000 − (250,000 + 250,000) = 500,000 for slot 01.
                    Dim Amount02b As Decimal = Amount02
                    Dim Amount03b As Decimal = Amount03
                    Dim Amount04b As Decimal = Amount04
                    Dim Amount05b As Decimal = Amount05
                    Dim Amount06b As Decimal = Amount06
                    Dim Amount07b As Decimal = Amount07
                    Dim Amount08b As Decimal = Amount08
                    Dim Amount09b As Decimal = Amount09
                    Dim Amount10b As Decimal = Amount10
                    Dim Amount11b As Decimal = Amount11
                    Dim Amount12b As Decimal = Amount12
                    Dim Amount13b As Decimal = Amount13
                    Dim Amount14b As Decimal = Amount14
                    Dim Amount15b As Decimal = Amount15

                    ' Both HENY0912 groups zero is the only case where Value204301 takes the
                    ' remainder Amount01b. The other fourteen values equal AmountNN in both
                    ' branches.
                    Dim Value204301 As Decimal = If(H0011to0014 <> 0 Or H0031to0034 <> 0, Amount01, Amount01b)
                    ' All fifteen values go three ways. They are written to H2043NN, summed into
                    ' Total2203, and multiplied by the matching H2046NN to give H2047NN, so a
                    ' change in one slot moves all three results.
                    Dim Value204302 As Decimal = If(H0011to0014 <> 0 Or H0031to0034 <> 0, Amount02, Amount02b)
                    Dim Value204303 As Decimal = If(H0011to0014 <> 0 Or H0031to0034 <> 0, Amount03, Amount03b)
                    Dim Value204304 As Decimal = If(H0011to0014 <> 0 Or H0031to0034 <> 0, Amount04, Amount04b)
                    Dim Value204305 As Decimal = If(H0011to0014 <> 0 Or H0031to0034 <> 0, Amount05, Amount05b)
                    Dim Value204306 As Decimal = If(H0011to0014 <> 0 Or H0031to0034 <> 0, Amount06, Amount06b)
                    Dim Value204307 As Decimal = If(H0011to0014 <> 0 Or H0031to0034 <> 0, Amount07, Amount07b)
                    Dim Value204308 As Decimal = If(H0011to0014 <> 0 Or H0031to0034 <> 0, Amount08, Amount08b)
                    Dim Value204309 As Decimal = If(H0011to0014 <> 0 Or H0031to0034 <> 0, Amount09, Amount09b)
                    Dim Value204310 As Decimal = If(H0011to0014 <> 0 Or H0031to0034 <> 0, Amount10, Amount10b)
                    Dim Value204311 As Decimal = If(H0011to0014 <> 0 Or H0031to0034 <> 0, Amount11, Amount11b)
                    Dim Value204312 As Decimal = If(H0011to0014 <> 0 Or H0031to0034 <> 0, Amount12, Amount12b)
                    Dim Value204313 As Decimal = If(H0011to0014 <> 0 Or H0031to0034 <> 0, Amount13, Amount13b)
                    Dim Value204314 As Decimal = If(H0011to0014 <> 0 Or H0031to0034 <> 0, Amount14, Amount14b)
                    Dim Value204315 As Decimal = If(H0011to0014 <> 0 Or H0031to0034 <> 0, Amount15, Amount15b)

                    ' Each H2047NN is the allocated H2043NN amount times H2046NN, rounded to whole
                    ' units. For example, 250,000 × 3 gives 750,000.
                    Dim Value204701 As Decimal = _commonHelper.Round(Value204301 * H204601, 0, enmRoundType.ROUND_DOWN)
                    ' Value204702 to Value204715 follow the same rule. A slot whose H2046NN is 0
                    ' writes 0 to H2047NN whatever its allocated amount.
                    Dim Value204702 As Decimal = _commonHelper.Round(Value204302 * H204602, 0, enmRoundType.ROUND_DOWN)
                    Dim Value204703 As Decimal = _commonHelper.Round(Value204303 * H204603, 0, enmRoundType.ROUND_DOWN)
                    Dim Value204704 As Decimal = _commonHelper.Round(Value204304 * H204604, 0, enmRoundType.ROUND_DOWN)
                    Dim Value204705 As Decimal = _commonHelper.Round(Value204305 * H204605, 0, enmRoundType.ROUND_DOWN)
                    Dim Value204706 As Decimal = _commonHelper.Round(Value204306 * H204606, 0, enmRoundType.ROUND_DOWN)
                    Dim Value204707 As Decimal = _commonHelper.Round(Value204307 * H204607, 0, enmRoundType.ROUND_DOWN)
                    Dim Value204708 As Decimal = _commonHelper.Round(Value204308 * H204608, 0, enmRoundType.ROUND_DOWN)
                    Dim Value204709 As Decimal = _commonHelper.Round(Value204309 * H204609, 0, enmRoundType.ROUND_DOWN)
                    Dim Value204710 As Decimal = _commonHelper.Round(Value204310 * H204610, 0, enmRoundType.ROUND_DOWN)
                    Dim Value204711 As Decimal = _commonHelper.Round(Value204311 * H204611, 0, enmRoundType.ROUND_DOWN)
                    Dim Value204712 As Decimal = _commonHelper.Round(Value204312 * H204612, 0, enmRoundType.ROUND_DOWN)
                    Dim Value204713 As Decimal = _commonHelper.Round(Value204313 * H204613, 0, enmRoundType.ROUND_DOWN)
                    Dim Value204714 As Decimal = _commonHelper.Round(Value204314 * H204614, 0, enmRoundType.ROUND_DOWN)
                    Dim Value204715 As Decimal = _commonHelper.Round(Value204315 * H204615, 0, enmRoundType.ROUND_DOWN)

                    ' The totals are sums of values that are already rounded, so H2203 and H2207
                    ' equal the column-by-column sums that are written.
                    Dim Total2203 As Decimal = Value204301 + Value204302 + Value204303 + Value204304 + Value204305 + Value204306 + Value204307 + Value204308 + Value204309 + Value204310 + Value204311 + Value204312 + Value204313 + Value204314 + Value204315
                    ' Total2207 is written to H2207 and is also one of the four terms of H2217.
                    ' For example, 750,000 in slot 01 and 250,000 × 2 = 500,000 in slot 02, with
                    ' the rest 0, gives 1,250,000.
                    Dim Total2207 As Decimal = Value204701 + Value204702 + Value204703 + Value204704 + Value204705 + Value204706 + Value204707 + Value204708 + Value204709 + Value204710 + Value204711 + Value204712 + Value204713 + Value204714 + Value204715
                    ' When H0011to0014 is nonzero, Value2032 is simply H0031to0034 / H2211 (0 if
                    ' H2211 is 0); for example 600 / 2,400 gives 0.25. Otherwise it is the share
                    ' left after the fifteen ratios and the fifteen H2042NN shares from
                    ' HENY08003A, and 0 when H0031to0034 is also 0.
                    Dim Value2032 As Decimal = _commonHelper.Round(If(H0011to0014 <> 0, If(H2211 <> 0, H0031to0034 / H2211, 0), If(H0031to0034 = 0, 0, 1 - (Ratio204201 + Ratio204202 + Ratio204203 + Ratio204204 + Ratio204205 + Ratio204206 + Ratio204207 + Ratio204208 + Ratio204209 + Ratio204210 + Ratio204211 + Ratio204212 + Ratio204213 + Ratio204214 + Ratio204215) - (H0421to04212 + H204202 + H204203 + H204204 + H204205 + H204206 + H204207 + H204208 + H204209 + H204210 + H204211 + H204212 + H204213 + H204214 + H204215))), 4, enmRoundType.ROUND_DOWN)
                    ' Value2033 needs Value2032 and Total2203 first, so these steps cannot be
                    ' reordered. Example with H0011to0014 nonzero: 1,000,000 × 0.25 gives 250,000.
                    ' If Value2032 rounded to 0, the raw H0031to0034 count is used instead.
                    Dim Value2033 As Decimal = _commonHelper.Round(If(H0011to0014 <> 0, If(Value2032 = 0, H0031to0034, h204100 * Value2032), If(H0031to0034 = 0, 0, h204100 - Total2203 - H2203_32_33)), 0, enmRoundType.ROUND_DOWN)
                    ' Value2023 is the remainder of h204100, so the three parts add back to it.
                    ' For example, 1,000,000 − 250,000 − 600,000 (Total2203) − 50,000
                    ' (H2203_32_33) gives 100,000. It is 0 when H0011to0014 is 0, and in that case
                    ' Value2033 takes the whole remainder instead.
                    Dim Value2023 As Decimal = If(H0011to0014 = 0, 0, h204100 - Value2033 - Total2203 - H2203_32_33)

                    ' Decimals are appended with the thread culture's formatting. The statement
                    ' therefore relies on a culture whose decimal separator is a period and which
                    ' uses no group separators.
                    SQL2 = "UPDATE HENY08003 SET "
                    ' The key and identity columns are set back to the values just read, so they
                    ' stay unchanged. The row is located by PKSEQ alone.
                    SQL2 += " NENDO =  '" & HensyuReader("tb1_NENDO") & "'"
                    ' TCD, HCD and DIV are numeric, so they are appended straight from the reader
                    ' without quotes, exactly as they were read.
                    SQL2 += ",TCD =  " & HensyuReader("tb1_TCD") & ""
                    SQL2 += ",HCD =  " & HensyuReader("tb1_HCD") & ""
                    SQL2 += ",DIV =  " & HensyuReader("tb1_DIV") & ""
                    ' CHKKEY is the one text value whose single quotes are doubled before it is
                    ' placed between quotes. NENDO above is inserted as read.
                    SQL2 += ",CHKKEY =  '" & HensyuReader("tb1_CHKKEY").ToString.Replace("'", "''") & "'"
                    ' H2021 stores the first HENY0912 group. Whether this figure is 0 decides
                    ' which path Value2032, Value2033, Value2023 and H2022 take.
                    SQL2 += ",H2021 =  " & H0011to0014 & ""
                    ' H2022 is the leftover share, so H2022 + H2032 + the fifteen ratios + the
                    ' fifteen HENY08003A shares add up to exactly 1. Any rounding in the 4-place
                    ' shares ends up here. It is 0 when H0011to0014 is 0.
                    SQL2 += ",H2022 =  " & If(H0011to0014 = 0, 0, 1 - Value2032 - (Ratio204201 + Ratio204202 + Ratio204203 + Ratio204204 + Ratio204205 + Ratio204206 + Ratio204207 + Ratio204208 + Ratio204209 + Ratio204210 + Ratio204211 + Ratio204212 + Ratio204213 + Ratio204214 + Ratio204215) - (H0421to04212 + H204202 + H204203 + H204204 + H204205 + H204206 + H204207 + H204208 + H204209 + H204210 + H204211 + H204212 + H204213 + H204214 + H204215)) & ""
                    ' With H0011to0014 nonzero, H2023 receives the remainder Value2023. For
                    ' example, H2032 = 0.25, ratios totalling 0.6 and HENY08003A shares totalling
                    ' 0.05 give H2022 = 1 − 0.25 − 0.6 − 0.05 = 0.1 on the line above.
                    SQL2 += ",H2023 =  " & Value2023 & ""
                    ' H2031 stores the second HENY0912 group. Together with H2021, h2037 and
                    ' HENY08003A's H2201, it makes up the H2211 denominator written further down.
                    SQL2 += ",H2031 =  " & H0031to0034 & ""
                    ' Trace with H0011to0014 = 0 and H0031to0034 = 600: ratios totalling 0.7 and
                    ' HENY08003A shares totalling 0.2 give H2032 = 0.1. With h204100 = 1,000,000,
                    ' Total2203 = 700,000 and H2203_32_33 = 200,000, H2033 becomes 100,000 and
                    ' H2023 is 0.
                    SQL2 += ",H2032 =  " & Value2032 & ""
                    SQL2 += ",H2033 =  " & Value2033 & ""
                    ' The fifteen H2041NN counts are written back unchanged, so the h2037 stored
                    ' in H2201 below remains exactly their sum.
                    SQL2 += ",H204101 =  " & H204101 & ""
                    SQL2 += ",H204102 =  " & H204102 & ""
                    SQL2 += ",H204103 =  " & H204103 & ""
                    SQL2 += ",H204104 =  " & H204104 & ""
                    SQL2 += ",H204105 =  " & H204105 & ""
                    SQL2 += ",H204106 =  " & H204106 & ""
                    SQL2 += ",H204107 =  " & H204107 & ""
                    SQL2 += ",H204108 =  " & H204108 & ""
                    SQL2 += ",H204109 =  " & H204109 & ""
                    SQL2 += ",H204110 =  " & H204110 & ""
                    SQL2 += ",H204111 =  " & H204111 & ""
                    SQL2 += ",H204112 =  " & H204112 & ""
                    SQL2 += ",H204113 =  " & H204113 & ""
                    SQL2 += ",H204114 =  " & H204114 & ""
                    SQL2 += ",H204115 =  " & H204115 & ""
                    ' H2042NN receives the 4-place ratios. In the branch where both HENY0912
                    ' groups are 0, H204201 holds the remainder H20216 rather than Share01.
                    SQL2 += ",H204201 =  " & Ratio204201 & ""
                    SQL2 += ",H204202 =  " & Ratio204202 & ""
                    SQL2 += ",H204203 =  " & Ratio204203 & ""
                    SQL2 += ",H204204 =  " & Ratio204204 & ""
                    SQL2 += ",H204205 =  " & Ratio204205 & ""
                    SQL2 += ",H204206 =  " & Ratio204206 & ""
                    SQL2 += ",H204207 =  " & Ratio204207 & ""
                    SQL2 += ",H204208 =  " & Ratio204208 & ""
                    SQL2 += ",H204209 =  " & Ratio204209 & ""
                    SQL2 += ",H204210 =  " & Ratio204210 & ""
                    SQL2 += ",H204211 =  " & Ratio204211 & ""
                    SQL2 += ",H204212 =  " & Ratio204212 & ""
                    SQL2 += ",H204213 =  " & Ratio204213 & ""
                    SQL2 += ",H204214 =  " & Ratio204214 & ""
                    SQL2 += ",H204215 =  " & Ratio204215 & ""
                    ' H2043NN receives the allocated amounts. In that same branch H204301 holds
                    ' the remainder Amount01b, and the other fourteen hold their own AmountNN.
                    SQL2 += ",H204301 =  " & Value204301 & ""
                    SQL2 += ",H204302 =  " & Value204302 & ""
                    SQL2 += ",H204303 =  " & Value204303 & ""
                    SQL2 += ",H204304 =  " & Value204304 & ""
                    SQL2 += ",H204305 =  " & Value204305 & ""
                    SQL2 += ",H204306 =  " & Value204306 & ""
                    SQL2 += ",H204307 =  " & Value204307 & ""
                    SQL2 += ",H204308 =  " & Value204308 & ""
                    SQL2 += ",H204309 =  " & Value204309 & ""
                    SQL2 += ",H204310 =  " & Value204310 & ""
                    SQL2 += ",H204311 =  " & Value204311 & ""
                    SQL2 += ",H204312 =  " & Value204312 & ""
                    SQL2 += ",H204313 =  " & Value204313 & ""
                    SQL2 += ",H204314 =  " & Value204314 & ""
                    SQL2 += ",H204315 =  " & Value204315 & ""
                    ' H2044NN is written back exactly as read. Its sum goes to H2204 below.
                    SQL2 += ",H204401 =  " & H204401 & ""
                    SQL2 += ",H204402 =  " & H204402 & ""
                    SQL2 += ",H204403 =  " & H204403 & ""
                    SQL2 += ",H204404 =  " & H204404 & ""
                    SQL2 += ",H204405 =  " & H204405 & ""
                    SQL2 += ",H204406 =  " & H204406 & ""
                    SQL2 += ",H204407 =  " & H204407 & ""
                    SQL2 += ",H204408 =  " & H204408 & ""
                    SQL2 += ",H204409 =  " & H204409 & ""
                    SQL2 += ",H204410 =  " & H204410 & ""
                    SQL2 += ",H204411 =  " & H204411 & ""
                    SQL2 += ",H204412 =  " & H204412 & ""
                    SQL2 += ",H204413 =  " & H204413 & ""
                    SQL2 += ",H204414 =  " & H204414 & ""
                    SQL2 += ",H204415 =  " & H204415 & ""
                    ' The H2046NN multipliers are written back unchanged, so the stored H2047NN
                    ' values can be checked against H2043NN × H2046NN.
                    SQL2 += ",H204601 =  " & H204601 & ""
                    SQL2 += ",H204602 =  " & H204602 & ""
                    SQL2 += ",H204603 =  " & H204603 & ""
                    SQL2 += ",H204604 =  " & H204604 & ""
                    SQL2 += ",H204605 =  " & H204605 & ""
                    SQL2 += ",H204606 =  " & H204606 & ""
                    SQL2 += ",H204607 =  " & H204607 & ""
                    SQL2 += ",H204608 =  " & H204608 & ""
                    SQL2 += ",H204609 =  " & H204609 & ""
                    SQL2 += ",H204610 =  " & H204610 & ""
                    SQL2 += ",H204611 =  " & H204611 & ""
                    SQL2 += ",H204612 =  " & H204612 & ""
                    SQL2 += ",H204613 =  " & H204613 & ""
                    SQL2 += ",H204614 =  " & H204614 & ""
                    SQL2 += ",H204615 =  " & H204615 & ""
                    ' H2047NN receives the products computed above, each rounded to whole units.
                    SQL2 += ",H204701 =  " & Value204701 & ""
                    SQL2 += ",H204702 =  " & Value204702 & ""
                    SQL2 += ",H204703 =  " & Value204703 & ""
                    SQL2 += ",H204704 =  " & Value204704 & ""
                    SQL2 += ",H204705 =  " & Value204705 & ""
                    SQL2 += ",H204706 =  " & Value204706 & ""
                    SQL2 += ",H204707 =  " & Value204707 & ""
                    SQL2 += ",H204708 =  " & Value204708 & ""
                    SQL2 += ",H204709 =  " & Value204709 & ""
                    SQL2 += ",H204710 =  " & Value204710 & ""
                    SQL2 += ",H204711 =  " & Value204711 & ""
                    SQL2 += ",H204712 =  " & Value204712 & ""
                    SQL2 += ",H204713 =  " & Value204713 & ""
                    SQL2 += ",H204714 =  " & Value204714 & ""
                    SQL2 += ",H204715 =  " & Value204715 & ""
                    ' H2048NN is written back unchanged, and its sum goes to H2208.
                    SQL2 += ",H204801 =  " & H204801 & ""
                    SQL2 += ",H204802 =  " & H204802 & ""
                    SQL2 += ",H204803 =  " & H204803 & ""
                    SQL2 += ",H204804 =  " & H204804 & ""
                    SQL2 += ",H204805 =  " & H204805 & ""
                    SQL2 += ",H204806 =  " & H204806 & ""
                    SQL2 += ",H204807 =  " & H204807 & ""
                    SQL2 += ",H204808 =  " & H204808 & ""
                    SQL2 += ",H204809 =  " & H204809 & ""
                    SQL2 += ",H204810 =  " & H204810 & ""
                    SQL2 += ",H204811 =  " & H204811 & ""
                    SQL2 += ",H204812 =  " & H204812 & ""
                    SQL2 += ",H204813 =  " & H204813 & ""
                    SQL2 += ",H204814 =  " & H204814 & ""
                    SQL2 += ",H204815 =  " & H204815 & ""
                    ' H2049NN is written back unchanged, and its sum goes to H2209.
                    SQL2 += ",H204901 =  " & H204901 & ""
                    SQL2 += ",H204902 =  " & H204902 & ""
                    SQL2 += ",H204903 =  " & H204903 & ""
                    SQL2 += ",H204904 =  " & H204904 & ""
                    SQL2 += ",H204905 =  " & H204905 & ""
                    SQL2 += ",H204906 =  " & H204906 & ""
                    SQL2 += ",H204907 =  " & H204907 & ""
                    SQL2 += ",H204908 =  " & H204908 & ""
                    SQL2 += ",H204909 =  " & H204909 & ""
                    SQL2 += ",H204910 =  " & H204910 & ""
                    SQL2 += ",H204911 =  " & H204911 & ""
                    SQL2 += ",H204912 =  " & H204912 & ""
                    SQL2 += ",H204913 =  " & H204913 & ""
                    SQL2 += ",H204914 =  " & H204914 & ""
                    SQL2 += ",H204915 =  " & H204915 & ""
                    ' H2201 is rewritten from this row's own counts, while H2211 above was built
                    ' from HENY08003A's H2201. The two sources can differ.
                    SQL2 += ",H2201 =  " & h2037 & ""
                    ' H2203 is Total2203, the sum of the fifteen H2043NN values written in this
                    ' same statement.
                    SQL2 += ",H2203 =  " & Total2203 & ""
                    ' H2204 is computed inline as the sum of the fifteen H2044NN values read from
                    ' this row.
                    SQL2 += ",H2204 =  " & (H204401 + H204402 + H204403 + H204404 + H204405 + H204406 + H204407 + H204408 + H204409 + H204410 + H204411 + H204412 + H204413 + H204414 + H204415) & ""
                    ' H2207 is Total2207, the sum of the fifteen H2047NN values written in this
                    ' same statement.
                    SQL2 += ",H2207 =  " & Total2207 & ""
                    ' H2208 is the inline sum of the fifteen H2048NN values, which are themselves
                    ' written back unchanged.
                    SQL2 += ",H2208 =  " & (H204801 + H204802 + H204803 + H204804 + H204805 + H204806 + H204807 + H204808 + H204809 + H204810 + H204811 + H204812 + H204813 + H204814 + H204815) & ""
                    ' H2209 is the inline sum of the fifteen H2049NN values, which are themselves
                    ' written back unchanged.
                    SQL2 += ",H2209 =  " & (H204901 + H204902 + H204903 + H204904 + H204905 + H204906 + H204907 + H204908 + H204909 + H204910 + H204911 + H204912 + H204913 + H204914 + H204915) & ""
                    ' The stored H2211 is the same denominator that was used for every share in
                    ' this row.
                    SQL2 += ",H2211 =  " & H2211 & ""
                    ' H2213 stores the h204100 amount read from HENY071 H0184, the base from which
                    ' all amounts in this row are allocated.
                    SQL2 += ",H2213 =  " & h204100 & ""
                    ' H2214, H2218 and H2219 are not recalculated. They are written back as they
                    ' were read.
                    SQL2 += ",H2214 =  " & HensyuReader("tb1_H2214") & ""
                    ' H2217 adds the three remainders and H2207 from HENY08003A (H22047) to this
                    ' row's Total2207.
                    SQL2 += ",H2217 =  " & (Value2023 + Value2033 + Total2207 + H22047) & ""
                    SQL2 += ",H2218 =  " & HensyuReader("tb1_H2218") & ""
                    SQL2 += ",H2219 =  " & HensyuReader("tb1_H2219") & ""

                    ' Each row is updated as soon as it has been read, while the reader is still
                    ' open. The connection used by _database must therefore allow a command to run
                    ' during an open read.
                    SQL2 += " where PKSEQ = " & HensyuReader("tb1_PKSEQ") & ";"

                    ' Each update runs before Read is called again. If it throws, the remaining
                    ' rows are neither read nor updated, and this method does not revisit the rows
                    ' already sent in earlier passes.
                    _database.ExecuteSql(SQL2)
                Loop
            End If
            ' rtn changes only here, after Read has returned False and every row has had its
            ' update sent without an exception.
            rtn = True
        Catch ex As Exception
            ' The method name is put in front of the message and the original exception is kept as
            ' the inner exception, so callers see which update step failed.
            Throw New Exception("H07更23 " & ex.Message, ex)
        Finally
            ' The reader is disposed on both success and failure, which releases it before the
            ' exception propagates.
            If HensyuReader IsNot Nothing Then
                ' Disposing closes the reader. Nothing in this block touches the connection behind
                ' _database itself.
                HensyuReader.Dispose()
            End If
        End Try
        ' This Return is reached only on the success path, because the Catch block always throws.
        Return rtn
    End Function

End Class
