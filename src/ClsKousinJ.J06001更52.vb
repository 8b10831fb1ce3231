' Recomputes aggregate columns of JISY07002 rows in place; this part of ClsKousinJ holds one step,
' J06001更52. The method selects the rows for the current FiscalYear and PrefectureNumber, either
' for InsurerNumber alone or for every insurer flagged in 保険者マスタ. For each row it sums nine-column
' groups and adds totals that Refer2 and Refer fetch from JISY07001, JISY0813 and JISY0814. It
' then writes the results back with one UPDATE per row, keyed by PKSEQ. It depends on the shared
' _database and _common members and on FiscalYear, PrefectureNumber and InsurerNumber being set
' before the call, and it issues each UPDATE while the select reader is still open.
Partial Public Class ClsKousinJ

    '保険者別集計(J0600'16) - 1
    Public Function J06001更52(gikbn1 As Integer) As Boolean
        ' Returns True once every matched row has been updated, and also when nothing matches;
        ' failures are rethrown instead of being reported as False. gikbn1 picks the scope: 0
        ' updates only the InsurerNumber rows, and 1 updates every insurer whose 保険者マスタ SEL is 1.
        ' Any other value makes both branches of the filter false, so no row is touched.
        Dim myReader As Odbc.OdbcDataReader = Nothing
        ' Stays False until the loop has finished; it is only ever returned as True, because
        ' errors leave through the Catch.
        Dim rtn As Boolean = False

        ' Each column is aliased with a tb1_ prefix, and the reader below looks fields up by these
        ' aliases, so a column added here must be read back as tb1_ plus its name.
        Dim sql As String = "select "
        sql &= " tb1.PKSEQ as tb1_PKSEQ"
        sql &= ",tb1.NENDO as tb1_NENDO"
        sql &= ",tb1.TUKI as tb1_TUKI"
        sql &= ",tb1.TCD as tb1_TCD"
        sql &= ",tb1.HCD as tb1_HCD"
        sql &= ",tb1.DIV as tb1_DIV"
        sql &= ",tb1.CHKKEY as tb1_CHKKEY"
        sql &= ",tb1.J3021 as tb1_J3021"
        sql &= ",tb1.J3031 as tb1_J3031"
        sql &= ",tb1.J300101 as tb1_J300101"
        sql &= ",tb1.J300102 as tb1_J300102"
        sql &= ",tb1.J300103 as tb1_J300103"
        sql &= ",tb1.J300104 as tb1_J300104"
        sql &= ",tb1.J300105 as tb1_J300105"
        sql &= ",tb1.J300106 as tb1_J300106"
        sql &= ",tb1.J300107 as tb1_J300107"
        sql &= ",tb1.J300108 as tb1_J300108"
        sql &= ",tb1.J300109 as tb1_J300109"
        sql &= ",tb1.J300201 as tb1_J300201"
        sql &= ",tb1.J300202 as tb1_J300202"
        sql &= ",tb1.J300203 as tb1_J300203"
        sql &= ",tb1.J300204 as tb1_J300204"
        sql &= ",tb1.J300205 as tb1_J300205"
        sql &= ",tb1.J300206 as tb1_J300206"
        sql &= ",tb1.J300207 as tb1_J300207"
        sql &= ",tb1.J300208 as tb1_J300208"
        sql &= ",tb1.J300209 as tb1_J300209"
        sql &= ",tb1.J300301 as tb1_J300301"
        sql &= ",tb1.J300302 as tb1_J300302"
        sql &= ",tb1.J300303 as tb1_J300303"
        sql &= ",tb1.J300304 as tb1_J300304"
        sql &= ",tb1.J300305 as tb1_J300305"
        sql &= ",tb1.J300306 as tb1_J300306"
        sql &= ",tb1.J300307 as tb1_J300307"
        sql &= ",tb1.J300308 as tb1_J300308"
        sql &= ",tb1.J300309 as tb1_J300309"
        sql &= ",tb1.J300401 as tb1_J300401"
        sql &= ",tb1.J300402 as tb1_J300402"
        sql &= ",tb1.J300403 as tb1_J300403"
        sql &= ",tb1.J300404 as tb1_J300404"
        sql &= ",tb1.J300405 as tb1_J300405"
        sql &= ",tb1.J300406 as tb1_J300406"
        sql &= ",tb1.J300407 as tb1_J300407"
        sql &= ",tb1.J300408 as tb1_J300408"
        sql &= ",tb1.J300409 as tb1_J300409"
        sql &= ",tb1.J304001 as tb1_J304001"
        sql &= ",tb1.J304002 as tb1_J304002"
        sql &= ",tb1.J304003 as tb1_J304003"
        sql &= ",tb1.J304004 as tb1_J304004"
        sql &= ",tb1.J304005 as tb1_J304005"
        sql &= ",tb1.J304006 as tb1_J304006"
        sql &= ",tb1.J304007 as tb1_J304007"
        sql &= ",tb1.J304008 as tb1_J304008"
        sql &= ",tb1.J304009 as tb1_J304009"
        sql &= ",tb1.J304101 as tb1_J304101"
        sql &= ",tb1.J304102 as tb1_J304102"
        sql &= ",tb1.J304103 as tb1_J304103"
        sql &= ",tb1.J304104 as tb1_J304104"
        sql &= ",tb1.J304105 as tb1_J304105"
        sql &= ",tb1.J304106 as tb1_J304106"
        sql &= ",tb1.J304107 as tb1_J304107"
        sql &= ",tb1.J304108 as tb1_J304108"
        sql &= ",tb1.J304109 as tb1_J304109"
        sql &= ",tb1.J304201 as tb1_J304201"
        sql &= ",tb1.J304202 as tb1_J304202"
        sql &= ",tb1.J304203 as tb1_J304203"
        sql &= ",tb1.J304204 as tb1_J304204"
        sql &= ",tb1.J304205 as tb1_J304205"
        sql &= ",tb1.J304206 as tb1_J304206"
        sql &= ",tb1.J304207 as tb1_J304207"
        sql &= ",tb1.J304208 as tb1_J304208"
        sql &= ",tb1.J304209 as tb1_J304209"
        sql &= ",tb1.J304701 as tb1_J304701"
        sql &= ",tb1.J304702 as tb1_J304702"
        sql &= ",tb1.J304703 as tb1_J304703"
        sql &= ",tb1.J304704 as tb1_J304704"
        sql &= ",tb1.J304705 as tb1_J304705"
        sql &= ",tb1.J304706 as tb1_J304706"
        sql &= ",tb1.J304707 as tb1_J304707"
        sql &= ",tb1.J304708 as tb1_J304708"
        sql &= ",tb1.J304709 as tb1_J304709"
        sql &= ",tb1.J304801 as tb1_J304801"
        sql &= ",tb1.J304802 as tb1_J304802"
        sql &= ",tb1.J304803 as tb1_J304803"
        sql &= ",tb1.J304804 as tb1_J304804"
        sql &= ",tb1.J304805 as tb1_J304805"
        sql &= ",tb1.J304806 as tb1_J304806"
        sql &= ",tb1.J304807 as tb1_J304807"
        sql &= ",tb1.J304808 as tb1_J304808"
        sql &= ",tb1.J304809 as tb1_J304809"
        sql &= ",tb1.J304401 as tb1_J304401"
        sql &= ",tb1.J304402 as tb1_J304402"
        sql &= ",tb1.J304403 as tb1_J304403"
        sql &= ",tb1.J304404 as tb1_J304404"
        sql &= ",tb1.J304405 as tb1_J304405"
        sql &= ",tb1.J304406 as tb1_J304406"
        sql &= ",tb1.J304407 as tb1_J304407"
        sql &= ",tb1.J304408 as tb1_J304408"
        sql &= ",tb1.J304409 as tb1_J304409"
        sql &= ",tb1.J304501 as tb1_J304501"
        sql &= ",tb1.J304502 as tb1_J304502"
        sql &= ",tb1.J304503 as tb1_J304503"
        sql &= ",tb1.J304504 as tb1_J304504"
        sql &= ",tb1.J304505 as tb1_J304505"
        sql &= ",tb1.J304506 as tb1_J304506"
        sql &= ",tb1.J304507 as tb1_J304507"
        sql &= ",tb1.J304508 as tb1_J304508"
        sql &= ",tb1.J304509 as tb1_J304509"
        ' The J32xx and J42xx columns are selected, but only J3212, J3217, J3218, J4212, J4217 and
        ' J4218 are read back; the others are overwritten by the UPDATE.
        sql &= ",tb1.J3201 as tb1_J3201"
        sql &= ",tb1.J3202 as tb1_J3202"
        sql &= ",tb1.J3207 as tb1_J3207"
        sql &= ",tb1.J3208 as tb1_J3208"
        sql &= ",tb1.J3205 as tb1_J3205"
        sql &= ",tb1.J3211 as tb1_J3211"
        sql &= ",tb1.J3212 as tb1_J3212"
        sql &= ",tb1.J3217 as tb1_J3217"
        sql &= ",tb1.J3218 as tb1_J3218"
        sql &= ",tb1.J3215 as tb1_J3215"
        sql &= ",tb1.J3221 as tb1_J3221"
        sql &= ",tb1.J4021 as tb1_J4021"
        sql &= ",tb1.J4031 as tb1_J4031"
        sql &= ",tb1.J400101 as tb1_J400101"
        sql &= ",tb1.J400102 as tb1_J400102"
        sql &= ",tb1.J400103 as tb1_J400103"
        sql &= ",tb1.J400104 as tb1_J400104"
        sql &= ",tb1.J400105 as tb1_J400105"
        sql &= ",tb1.J400106 as tb1_J400106"
        sql &= ",tb1.J400107 as tb1_J400107"
        sql &= ",tb1.J400108 as tb1_J400108"
        sql &= ",tb1.J400109 as tb1_J400109"
        sql &= ",tb1.J400201 as tb1_J400201"
        sql &= ",tb1.J400202 as tb1_J400202"
        sql &= ",tb1.J400203 as tb1_J400203"
        sql &= ",tb1.J400204 as tb1_J400204"
        sql &= ",tb1.J400205 as tb1_J400205"
        sql &= ",tb1.J400206 as tb1_J400206"
        sql &= ",tb1.J400207 as tb1_J400207"
        sql &= ",tb1.J400208 as tb1_J400208"
        sql &= ",tb1.J400209 as tb1_J400209"
        sql &= ",tb1.J400301 as tb1_J400301"
        sql &= ",tb1.J400302 as tb1_J400302"
        sql &= ",tb1.J400303 as tb1_J400303"
        sql &= ",tb1.J400304 as tb1_J400304"
        sql &= ",tb1.J400305 as tb1_J400305"
        sql &= ",tb1.J400306 as tb1_J400306"
        sql &= ",tb1.J400307 as tb1_J400307"
        sql &= ",tb1.J400308 as tb1_J400308"
        sql &= ",tb1.J400309 as tb1_J400309"
        sql &= ",tb1.J400401 as tb1_J400401"
        sql &= ",tb1.J400402 as tb1_J400402"
        sql &= ",tb1.J400403 as tb1_J400403"
        sql &= ",tb1.J400404 as tb1_J400404"
        sql &= ",tb1.J400405 as tb1_J400405"
        sql &= ",tb1.J400406 as tb1_J400406"
        sql &= ",tb1.J400407 as tb1_J400407"
        sql &= ",tb1.J400408 as tb1_J400408"
        sql &= ",tb1.J400409 as tb1_J400409"
        sql &= ",tb1.J404001 as tb1_J404001"
        sql &= ",tb1.J404002 as tb1_J404002"
        sql &= ",tb1.J404003 as tb1_J404003"
        sql &= ",tb1.J404004 as tb1_J404004"
        sql &= ",tb1.J404005 as tb1_J404005"
        sql &= ",tb1.J404006 as tb1_J404006"
        sql &= ",tb1.J404007 as tb1_J404007"
        sql &= ",tb1.J404008 as tb1_J404008"
        sql &= ",tb1.J404009 as tb1_J404009"
        sql &= ",tb1.J404101 as tb1_J404101"
        sql &= ",tb1.J404102 as tb1_J404102"
        sql &= ",tb1.J404103 as tb1_J404103"
        sql &= ",tb1.J404104 as tb1_J404104"
        sql &= ",tb1.J404105 as tb1_J404105"
        sql &= ",tb1.J404106 as tb1_J404106"
        sql &= ",tb1.J404107 as tb1_J404107"
        sql &= ",tb1.J404108 as tb1_J404108"
        sql &= ",tb1.J404109 as tb1_J404109"
        sql &= ",tb1.J404201 as tb1_J404201"
        sql &= ",tb1.J404202 as tb1_J404202"
        sql &= ",tb1.J404203 as tb1_J404203"
        sql &= ",tb1.J404204 as tb1_J404204"
        sql &= ",tb1.J404205 as tb1_J404205"
        sql &= ",tb1.J404206 as tb1_J404206"
        sql &= ",tb1.J404207 as tb1_J404207"
        sql &= ",tb1.J404208 as tb1_J404208"
        sql &= ",tb1.J404209 as tb1_J404209"
        sql &= ",tb1.J404701 as tb1_J404701"
        sql &= ",tb1.J404702 as tb1_J404702"
        sql &= ",tb1.J404703 as tb1_J404703"
        sql &= ",tb1.J404704 as tb1_J404704"
        sql &= ",tb1.J404705 as tb1_J404705"
        sql &= ",tb1.J404706 as tb1_J404706"
        sql &= ",tb1.J404707 as tb1_J404707"
        sql &= ",tb1.J404708 as tb1_J404708"
        sql &= ",tb1.J404709 as tb1_J404709"
        sql &= ",tb1.J404801 as tb1_J404801"
        sql &= ",tb1.J404802 as tb1_J404802"
        sql &= ",tb1.J404803 as tb1_J404803"
        sql &= ",tb1.J404804 as tb1_J404804"
        sql &= ",tb1.J404805 as tb1_J404805"
        sql &= ",tb1.J404806 as tb1_J404806"
        sql &= ",tb1.J404807 as tb1_J404807"
        sql &= ",tb1.J404808 as tb1_J404808"
        sql &= ",tb1.J404809 as tb1_J404809"
        sql &= ",tb1.J404401 as tb1_J404401"
        sql &= ",tb1.J404402 as tb1_J404402"
        sql &= ",tb1.J404403 as tb1_J404403"
        sql &= ",tb1.J404404 as tb1_J404404"
        sql &= ",tb1.J404405 as tb1_J404405"
        sql &= ",tb1.J404406 as tb1_J404406"
        sql &= ",tb1.J404407 as tb1_J404407"
        sql &= ",tb1.J404408 as tb1_J404408"
        sql &= ",tb1.J404409 as tb1_J404409"
        sql &= ",tb1.J404501 as tb1_J404501"
        sql &= ",tb1.J404502 as tb1_J404502"
        sql &= ",tb1.J404503 as tb1_J404503"
        sql &= ",tb1.J404504 as tb1_J404504"
        sql &= ",tb1.J404505 as tb1_J404505"
        sql &= ",tb1.J404506 as tb1_J404506"
        sql &= ",tb1.J404507 as tb1_J404507"
        sql &= ",tb1.J404508 as tb1_J404508"
        sql &= ",tb1.J404509 as tb1_J404509"
        sql &= ",tb1.J4201 as tb1_J4201"
        sql &= ",tb1.J4202 as tb1_J4202"
        sql &= ",tb1.J4207 as tb1_J4207"
        sql &= ",tb1.J4208 as tb1_J4208"
        sql &= ",tb1.J4205 as tb1_J4205"
        sql &= ",tb1.J4211 as tb1_J4211"
        sql &= ",tb1.J4212 as tb1_J4212"
        sql &= ",tb1.J4217 as tb1_J4217"
        sql &= ",tb1.J4218 as tb1_J4218"
        sql &= ",tb1.J4215 as tb1_J4215"
        sql &= ",tb1.J4221 as tb1_J4221"
        ' Every J52xx column is recomputed below rather than read; the values written combine
        ' JISY07001 J1/J2 lookups with this row's J3/J4 data.
        sql &= ",tb1.J5211 as tb1_J5211"
        sql &= ",tb1.J5212 as tb1_J5212"
        sql &= ",tb1.J5217 as tb1_J5217"
        sql &= ",tb1.J5219 as tb1_J5219"
        sql &= ",tb1.J5215 as tb1_J5215"
        sql &= ",tb1.J5213 as tb1_J5213"
        sql &= ",tb1.J5218 as tb1_J5218"
        sql &= ",tb1.J5220 as tb1_J5220"
        ' J1191 to J4191 feed the J5191 total; J5191 itself is selected but recomputed, not read.
        sql &= ",tb1.J1191 as tb1_J1191"
        sql &= ",tb1.J2191 as tb1_J2191"
        sql &= ",tb1.J3191 as tb1_J3191"
        sql &= ",tb1.J4191 as tb1_J4191"
        sql &= ",tb1.J5191 as tb1_J5191"
        sql &= " from JISY07002 as tb1"
        ' Values are concatenated into the statement text: FiscalYear is quoted, while the
        ' prefecture code, insurer code and gikbn1 are inserted bare. With gikbn1 = 0 the first
        ' branch keeps only HCD = InsurerNumber. With gikbn1 = 1 the subquery must return SEL = 1
        ' for the row's own TCD and HCD. In both scopes only HCD 001 to 299 with DIV 00 is
        ' processed.
        sql &= "  where tb1.NENDO =  '" & FiscalYear & "'  and  tb1.TCD =  " & PrefectureNumber.ToString & "  and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0) or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1))  and  tb1.HCD between 001 and 299  and  tb1.DIV = 00 "

        Try
            ' ExecuteSql2 returns the open reader that drives the loop; it is disposed in Finally
            ' on every path.
            myReader = _database.ExecuteSql2(sql)
            ' With no rows the loop is skipped and the method still reports success.
            If myReader.HasRows() Then
                Do While myReader.Read
                    Dim n_NENDO As Date = myReader("tb1_NENDO")

                    ' These are the per-row denominators for the ratio columns J5213, J5218 and
                    ' J5220, looked up in JISY07001 by the row's own NENDO, TCD and HCD with DIV
                    ' 00. The key values are pasted back from the reader, so NENDO is quoted and
                    ' the codes are not.
                    Dim jisy07001_J0011T As Decimal = Refer2("JISY07001", "J0011", "NENDO = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD") & " And " & "DIV" & " = " & "00", "")
                    Dim jisy07001_J0015T As Decimal = Refer2("JISY07001", "J0015", "NENDO = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD") & " And " & "DIV" & " = " & "00", "")
                    Dim jisy07001_J0022T As Decimal = Refer2("JISY07001", "J0022", "NENDO = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD") & " And " & "DIV" & " = " & "00", "")
                    ' S2 and S3 are net figures that the database computes from pairs of JISY0813
                    ' columns, each first column minus its partner, summed across the pairs.
                    ' Unlike the JISY07001 lookups, these filters carry no DIV condition.
                    Dim jisy0813_S2 As Decimal = Refer2("JISY0813", "J0011-J0015+J0071-J0075+J0171-J0175", "NENDO = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD"), "")
                    Dim jisy0813_S3 As Decimal = Refer2("JISY0813", "J0031-J0035+J0051-J0055+J0091-J0095+J0111-J0115+J0161-J0165", "NENDO = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD"), "")
                    Dim t_J300101 As String = myReader("tb1_J300101")
                    Dim t_J300102 As String = myReader("tb1_J300102")
                    Dim t_J300103 As String = myReader("tb1_J300103")
                    Dim t_J300104 As String = myReader("tb1_J300104")
                    Dim t_J300105 As String = myReader("tb1_J300105")
                    Dim t_J300106 As String = myReader("tb1_J300106")
                    Dim t_J300107 As String = myReader("tb1_J300107")
                    Dim t_J300108 As String = myReader("tb1_J300108")
                    Dim t_J300109 As String = myReader("tb1_J300109")
                    ' Each J304 group holds nine columns suffixed 01 to 09. A NULL in any of them
                    ' fails the implicit Decimal conversion and surfaces through the Catch.
                    Dim n_J304101 As Decimal = myReader("tb1_J304101")
                    Dim n_J304102 As Decimal = myReader("tb1_J304102")
                    Dim n_J304103 As Decimal = myReader("tb1_J304103")
                    Dim n_J304104 As Decimal = myReader("tb1_J304104")
                    Dim n_J304105 As Decimal = myReader("tb1_J304105")
                    Dim n_J304106 As Decimal = myReader("tb1_J304106")
                    Dim n_J304107 As Decimal = myReader("tb1_J304107")
                    Dim n_J304108 As Decimal = myReader("tb1_J304108")
                    Dim n_J304109 As Decimal = myReader("tb1_J304109")
                    Dim n_J304201 As Decimal = myReader("tb1_J304201")
                    Dim n_J304202 As Decimal = myReader("tb1_J304202")
                    Dim n_J304203 As Decimal = myReader("tb1_J304203")
                    Dim n_J304204 As Decimal = myReader("tb1_J304204")
                    Dim n_J304205 As Decimal = myReader("tb1_J304205")
                    Dim n_J304206 As Decimal = myReader("tb1_J304206")
                    Dim n_J304207 As Decimal = myReader("tb1_J304207")
                    Dim n_J304208 As Decimal = myReader("tb1_J304208")
                    Dim n_J304209 As Decimal = myReader("tb1_J304209")
                    Dim n_J304701 As Decimal = myReader("tb1_J304701")
                    Dim n_J304702 As Decimal = myReader("tb1_J304702")
                    Dim n_J304703 As Decimal = myReader("tb1_J304703")
                    Dim n_J304704 As Decimal = myReader("tb1_J304704")
                    Dim n_J304705 As Decimal = myReader("tb1_J304705")
                    Dim n_J304706 As Decimal = myReader("tb1_J304706")
                    Dim n_J304707 As Decimal = myReader("tb1_J304707")
                    Dim n_J304708 As Decimal = myReader("tb1_J304708")
                    Dim n_J304709 As Decimal = myReader("tb1_J304709")
                    Dim n_J304801 As Decimal = myReader("tb1_J304801")
                    Dim n_J304802 As Decimal = myReader("tb1_J304802")
                    Dim n_J304803 As Decimal = myReader("tb1_J304803")
                    Dim n_J304804 As Decimal = myReader("tb1_J304804")
                    Dim n_J304805 As Decimal = myReader("tb1_J304805")
                    Dim n_J304806 As Decimal = myReader("tb1_J304806")
                    Dim n_J304807 As Decimal = myReader("tb1_J304807")
                    Dim n_J304808 As Decimal = myReader("tb1_J304808")
                    Dim n_J304809 As Decimal = myReader("tb1_J304809")
                    Dim n_J304401 As Decimal = myReader("tb1_J304401")
                    Dim n_J304402 As Decimal = myReader("tb1_J304402")
                    Dim n_J304403 As Decimal = myReader("tb1_J304403")
                    Dim n_J304404 As Decimal = myReader("tb1_J304404")
                    Dim n_J304405 As Decimal = myReader("tb1_J304405")
                    Dim n_J304406 As Decimal = myReader("tb1_J304406")
                    Dim n_J304407 As Decimal = myReader("tb1_J304407")
                    Dim n_J304408 As Decimal = myReader("tb1_J304408")
                    Dim n_J304409 As Decimal = myReader("tb1_J304409")
                    Dim n_J304501 As Decimal = myReader("tb1_J304501")
                    Dim n_J304502 As Decimal = myReader("tb1_J304502")
                    Dim n_J304503 As Decimal = myReader("tb1_J304503")
                    Dim n_J304504 As Decimal = myReader("tb1_J304504")
                    Dim n_J304505 As Decimal = myReader("tb1_J304505")
                    Dim n_J304506 As Decimal = myReader("tb1_J304506")
                    Dim n_J304507 As Decimal = myReader("tb1_J304507")
                    Dim n_J304508 As Decimal = myReader("tb1_J304508")
                    Dim n_J304509 As Decimal = myReader("tb1_J304509")
                    ' n_J3201 and n_J3205 are kept as locals because J3211 and J3215 build on
                    ' them; the UPDATE recomputes the same sums inline for J3201 and J3205.
                    Dim n_J3201 As Decimal = n_J304101 + n_J304102 + n_J304103 + n_J304104 + n_J304105 + n_J304106 + n_J304107 + n_J304108 + n_J304109
                    Dim n_J3205 As Decimal = n_J304501 + n_J304502 + n_J304503 + n_J304504 + n_J304505 + n_J304506 + n_J304507 + n_J304508 + n_J304509
                    ' J3211 = S2 + S3 + the J3041 group total. For example, S2 = 100, S3 = 50 and
                    ' J304101 to J304109 summing to 30 give 180. J3215 follows the same pattern
                    ' with the J3045 group.
                    Dim n_J3211 As Decimal = jisy0813_S2 + jisy0813_S3 + n_J3201
                    ' J3212, J3217 and J3218 are taken as stored on the row before this update,
                    ' not from the J3202, J3207 and J3208 sums written below. They feed the J52xx
                    ' grand totals.
                    Dim n_J3212 As Decimal = myReader("tb1_J3212")
                    Dim n_J3217 As Decimal = myReader("tb1_J3217")
                    Dim n_J3218 As Decimal = myReader("tb1_J3218")
                    Dim n_J3215 As Decimal = jisy0813_S2 + jisy0813_S3 + n_J3205
                    ' These are the same net expressions as the JISY0813 lookups, taken from
                    ' JISY0814 for the J4 block.
                    Dim jisy0814_S2 As Decimal = Refer2("JISY0814", "J0011-J0015+J0071-J0075+J0171-J0175", "NENDO = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD"), "")
                    Dim jisy0814_S3 As Decimal = Refer2("JISY0814", "J0031-J0035+J0051-J0055+J0091-J0095+J0111-J0115+J0161-J0165", "NENDO = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD"), "")
                    Dim t_J400101 As String = myReader("tb1_J400101")
                    Dim t_J400102 As String = myReader("tb1_J400102")
                    Dim t_J400103 As String = myReader("tb1_J400103")
                    Dim t_J400104 As String = myReader("tb1_J400104")
                    Dim t_J400105 As String = myReader("tb1_J400105")
                    Dim t_J400106 As String = myReader("tb1_J400106")
                    Dim t_J400107 As String = myReader("tb1_J400107")
                    Dim t_J400108 As String = myReader("tb1_J400108")
                    Dim t_J400109 As String = myReader("tb1_J400109")
                    Dim n_J404101 As Decimal = myReader("tb1_J404101")
                    Dim n_J404102 As Decimal = myReader("tb1_J404102")
                    Dim n_J404103 As Decimal = myReader("tb1_J404103")
                    Dim n_J404104 As Decimal = myReader("tb1_J404104")
                    Dim n_J404105 As Decimal = myReader("tb1_J404105")
                    Dim n_J404106 As Decimal = myReader("tb1_J404106")
                    Dim n_J404107 As Decimal = myReader("tb1_J404107")
                    Dim n_J404108 As Decimal = myReader("tb1_J404108")
                    Dim n_J404109 As Decimal = myReader("tb1_J404109")
                    Dim n_J404201 As Decimal = myReader("tb1_J404201")
                    Dim n_J404202 As Decimal = myReader("tb1_J404202")
                    Dim n_J404203 As Decimal = myReader("tb1_J404203")
                    Dim n_J404204 As Decimal = myReader("tb1_J404204")
                    Dim n_J404205 As Decimal = myReader("tb1_J404205")
                    Dim n_J404206 As Decimal = myReader("tb1_J404206")
                    Dim n_J404207 As Decimal = myReader("tb1_J404207")
                    Dim n_J404208 As Decimal = myReader("tb1_J404208")
                    Dim n_J404209 As Decimal = myReader("tb1_J404209")
                    Dim n_J404701 As Decimal = myReader("tb1_J404701")
                    Dim n_J404702 As Decimal = myReader("tb1_J404702")
                    Dim n_J404703 As Decimal = myReader("tb1_J404703")
                    Dim n_J404704 As Decimal = myReader("tb1_J404704")
                    Dim n_J404705 As Decimal = myReader("tb1_J404705")
                    Dim n_J404706 As Decimal = myReader("tb1_J404706")
                    Dim n_J404707 As Decimal = myReader("tb1_J404707")
                    Dim n_J404708 As Decimal = myReader("tb1_J404708")
                    Dim n_J404709 As Decimal = myReader("tb1_J404709")
                    Dim n_J404801 As Decimal = myReader("tb1_J404801")
                    Dim n_J404802 As Decimal = myReader("tb1_J404802")
                    Dim n_J404803 As Decimal = myReader("tb1_J404803")
                    Dim n_J404804 As Decimal = myReader("tb1_J404804")
                    Dim n_J404805 As Decimal = myReader("tb1_J404805")
                    Dim n_J404806 As Decimal = myReader("tb1_J404806")
                    Dim n_J404807 As Decimal = myReader("tb1_J404807")
                    Dim n_J404808 As Decimal = myReader("tb1_J404808")
                    Dim n_J404809 As Decimal = myReader("tb1_J404809")
                    Dim n_J404401 As Decimal = myReader("tb1_J404401")
                    Dim n_J404402 As Decimal = myReader("tb1_J404402")
                    Dim n_J404403 As Decimal = myReader("tb1_J404403")
                    Dim n_J404404 As Decimal = myReader("tb1_J404404")
                    Dim n_J404405 As Decimal = myReader("tb1_J404405")
                    Dim n_J404406 As Decimal = myReader("tb1_J404406")
                    Dim n_J404407 As Decimal = myReader("tb1_J404407")
                    Dim n_J404408 As Decimal = myReader("tb1_J404408")
                    Dim n_J404409 As Decimal = myReader("tb1_J404409")
                    Dim n_J404501 As Decimal = myReader("tb1_J404501")
                    Dim n_J404502 As Decimal = myReader("tb1_J404502")
                    Dim n_J404503 As Decimal = myReader("tb1_J404503")
                    Dim n_J404504 As Decimal = myReader("tb1_J404504")
                    Dim n_J404505 As Decimal = myReader("tb1_J404505")
                    Dim n_J404506 As Decimal = myReader("tb1_J404506")
                    Dim n_J404507 As Decimal = myReader("tb1_J404507")
                    Dim n_J404508 As Decimal = myReader("tb1_J404508")
                    Dim n_J404509 As Decimal = myReader("tb1_J404509")
                    ' The J4 block mirrors the J3 block: it forms group sums, then J4211 and J4215
                    ' add the JISY0814 S2 and S3 to them.
                    Dim n_J4201 As Decimal = n_J404101 + n_J404102 + n_J404103 + n_J404104 + n_J404105 + n_J404106 + n_J404107 + n_J404108 + n_J404109
                    Dim n_J4205 As Decimal = n_J404501 + n_J404502 + n_J404503 + n_J404504 + n_J404505 + n_J404506 + n_J404507 + n_J404508 + n_J404509
                    Dim n_J4211 As Decimal = jisy0814_S2 + jisy0814_S3 + n_J4201
                    ' As in the J3 block, these stored values are read before the update and feed
                    ' J5212, J5217 and J5219.
                    Dim n_J4212 As Decimal = myReader("tb1_J4212")
                    Dim n_J4217 As Decimal = myReader("tb1_J4217")
                    Dim n_J4218 As Decimal = myReader("tb1_J4218")
                    Dim n_J4215 As Decimal = jisy0814_S2 + jisy0814_S3 + n_J4205
                    ' These are grand totals across the four blocks: the database sums the J1 and
                    ' J2 parts from JISY07001, and the J3 and J4 parts come from this row. They
                    ' are held in locals because the ratios below divide them. J5219 is built from
                    ' the 218 columns, not from 219.
                    Dim n_J5212 As Decimal = Refer2("JISY07001", "J1212+J2212", "NENDO = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD") & " And " & "DIV" & " = " & "00", "") + n_J3212 + n_J4212
                    Dim n_J5217 As Decimal = Refer2("JISY07001", "J1217+J2217", "NENDO = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD") & " And " & "DIV" & " = " & "00", "") + n_J3217 + n_J4217
                    Dim n_J5219 As Decimal = Refer2("JISY07001", "J1218+J2218", "NENDO = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD") & " And " & "DIV" & " = " & "00", "") + n_J3218 + n_J4218
                    ' Four counts from blocks J1 to J4, which are added together into J5191.
                    Dim houkatusuke_ari As Decimal = myReader("tb1_J1191")
                    Dim houkatusuke_nasi As Decimal = myReader("tb1_J2191")
                    Dim houkatuki_ari As Decimal = myReader("tb1_J3191")
                    Dim houkatuki_nasi As Decimal = myReader("tb1_J4191")
                    ' In each assignment the + additions bind tighter than &, so every sum is
                    ' evaluated as a Decimal before it is appended to the statement as text.
                    Dim up_sql As String = "UPDATE JISY07002 SET "
                    up_sql &= " J3021 =  " & jisy0813_S2
                    up_sql &= ",J3031 =  " & jisy0813_S3
                    ' These repeat the group additions; J3202, J3207 and J3208 are computed only
                    ' here.
                    up_sql &= ",J3201 =  " & n_J304101 + n_J304102 + n_J304103 + n_J304104 + n_J304105 + n_J304106 + n_J304107 + n_J304108 + n_J304109
                    up_sql &= ",J3202 =  " & n_J304201 + n_J304202 + n_J304203 + n_J304204 + n_J304205 + n_J304206 + n_J304207 + n_J304208 + n_J304209
                    up_sql &= ",J3207 =  " & n_J304701 + n_J304702 + n_J304703 + n_J304704 + n_J304705 + n_J304706 + n_J304707 + n_J304708 + n_J304709
                    up_sql &= ",J3208 =  " & n_J304801 + n_J304802 + n_J304803 + n_J304804 + n_J304805 + n_J304806 + n_J304807 + n_J304808 + n_J304809
                    up_sql &= ",J3205 =  " & n_J304501 + n_J304502 + n_J304503 + n_J304504 + n_J304505 + n_J304506 + n_J304507 + n_J304508 + n_J304509
                    ' These equal n_J3211 and n_J3215 computed above.
                    up_sql &= ",J3211 =  " & jisy0813_S2 + jisy0813_S3 + n_J3201
                    up_sql &= ",J3215 =  " & jisy0813_S2 + jisy0813_S3 + n_J3205
                    ' J3221 is the JISY0813 sum J0063+J0123, fetched with Refer, whereas every
                    ' other lookup in this method uses Refer2.
                    up_sql &= ",J3221 =  " & Refer("JISY0813", "J0063+J0123", "NENDO = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD"), "")
                    up_sql &= ",J4021 =  " & jisy0814_S2
                    up_sql &= ",J4031 =  " & jisy0814_S3
                    up_sql &= ",J4201 =  " & n_J404101 + n_J404102 + n_J404103 + n_J404104 + n_J404105 + n_J404106 + n_J404107 + n_J404108 + n_J404109
                    up_sql &= ",J4202 =  " & n_J404201 + n_J404202 + n_J404203 + n_J404204 + n_J404205 + n_J404206 + n_J404207 + n_J404208 + n_J404209
                    up_sql &= ",J4207 =  " & n_J404701 + n_J404702 + n_J404703 + n_J404704 + n_J404705 + n_J404706 + n_J404707 + n_J404708 + n_J404709
                    up_sql &= ",J4208 =  " & n_J404801 + n_J404802 + n_J404803 + n_J404804 + n_J404805 + n_J404806 + n_J404807 + n_J404808 + n_J404809
                    up_sql &= ",J4205 =  " & n_J404501 + n_J404502 + n_J404503 + n_J404504 + n_J404505 + n_J404506 + n_J404507 + n_J404508 + n_J404509
                    up_sql &= ",J4211 =  " & jisy0814_S2 + jisy0814_S3 + n_J4201
                    up_sql &= ",J4215 =  " & jisy0814_S2 + jisy0814_S3 + n_J4205
                    ' This is the J4 counterpart of J3221, with the same J0063+J0123 sum taken
                    ' from JISY0814.
                    up_sql &= ",J4221 =  " & Refer2("JISY0814", "J0063+J0123", "NENDO = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD"), "")
                    ' J5211 and J5215 combine the JISY07001 J1/J2 sums with this row's newly
                    ' computed J3211/J4211 and J3215/J4215, so they match what this same UPDATE
                    ' writes to those columns.
                    up_sql &= ",J5211 =  " & Refer2("JISY07001", "J1211+J2211", "NENDO = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD") & " And " & "DIV" & " = " & "00", "") + n_J3211 + n_J4211
                    up_sql &= ",J5212 =  " & n_J5212
                    up_sql &= ",J5217 =  " & n_J5217
                    up_sql &= ",J5219 =  " & n_J5219
                    up_sql &= ",J5215 =  " & Refer2("JISY07001", "J1215+J2215", "NENDO = '" & myReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myReader("tb1_TCD") & " And " & "HCD" & " = " & myReader("tb1_HCD") & " And " & "DIV" & " = " & "00", "") + n_J3215 + n_J4215
                    ' If() evaluates only the chosen branch, so a zero JISY07001 denominator
                    ' writes 0 without attempting the division. Otherwise the ratio is cut to
                    ' three decimals with ROUND_DOWN: J5212 = 1000 and J0011 = 3 give 333.333.
                    up_sql &= ",J5213 =  " & If(jisy07001_J0011T = 0, 0, _common.Round(n_J5212 / jisy07001_J0011T, 3, enmRoundType.ROUND_DOWN))
                    ' The same rule applies here: J5217 is divided by J0015, or 0 is written when
                    ' J0015 is zero.
                    up_sql &= ",J5218 =  " & If(jisy07001_J0015T = 0, 0, _common.Round(n_J5217 / jisy07001_J0015T, 3, enmRoundType.ROUND_DOWN))
                    ' The same rule applies here: J5219 is divided by J0022, or 0 is written when
                    ' J0022 is zero.
                    up_sql &= ",J5220 =  " & If(jisy07001_J0022T = 0, 0, _common.Round(n_J5219 / jisy07001_J0022T, 3, enmRoundType.ROUND_DOWN))
                    ' J5191 is the plain sum of the four counts read from the row; for example, 2
                    ' + 0 + 5 + 1 = 8.
                    up_sql &= ",J5191 =  " & houkatusuke_ari + houkatusuke_nasi + houkatuki_ari + houkatuki_nasi
                    ' PKSEQ targets exactly the row just read, so each loop pass updates one row.
                    up_sql += " where PKSEQ = " & myReader("tb1_PKSEQ") & ";"

                    ' Runs once per row inside the loop. If it throws, the remaining rows are left
                    ' unchanged, and this method does not undo the rows already updated.
                    _database.ExecuteSql(up_sql)

                Loop
            End If

            ' Reached only after every selected row has been processed.
            rtn = True
            Return rtn

        Catch ex As Exception
            ' Prefixes the method name to the message and keeps the original as InnerException, so
            ' callers can tell which aggregation step failed.
            Throw New Exception("J06001更52 " & ex.Message, ex)
        Finally
            ' The reader is released whether the loop completed or threw.
            If myReader IsNot Nothing Then myReader.Dispose()
        End Try

    End Function

End Class
