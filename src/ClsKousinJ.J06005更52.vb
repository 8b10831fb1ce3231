' Recomputes derived totals in table JISY07002A for one fiscal year and prefecture. J06005更52
' first selects the target rows, either for a single insurer or for every insurer flagged in
' 保険者マスタ. For each row it pulls figures from JISY0823, JISY0824 and JISY07001A through Refer2 and
' sums column groups of the row itself. The results are written back with one UPDATE per row,
' keyed on PKSEQ, while the reader is still being iterated. FiscalYear, PrefectureNumber and
' InsurerNumber are read when the row filter is built, so they need to hold the intended values
' before the call.
Imports System.Data.Odbc

Partial Public Class ClsKousinJ

#Region "Partial J"

#Region "J06005更52"
    ''' <summary>
    ''' Returns True once every selected row has been updated, including when no row matches; a
    ''' failure is rethrown, never returned as False. gikbn1 picks the row set: 0 means only the row
    ''' for InsurerNumber, and 1 means every HCD whose 保険者マスタ entry has SEL = 1. Any other value
    ''' satisfies neither branch of the filter, so nothing is updated and True is still returned.
    ''' </summary>
    Public Function J06005更52(ByVal gikbn1 As Integer) As Boolean

        ' Declared outside the Try so the Finally block can dispose it even when the query or one
        ' of the row updates throws.
        Dim dr As OdbcDataReader = Nothing
        Dim result As Boolean = False

        ''SQL文の設定
        Dim SqlState As String = "select "
        ' Every selected column gets a tb1_ alias, and the loop reads values only through these
        ' aliases, so a column renamed here must also be renamed in the matching dr.Item call.
        SqlState += " tb1.PKSEQ as tb1_PKSEQ"                       'PKSEQ
        SqlState += ",tb1.NENDO as tb1_NENDO"                       '年度
        SqlState += ",tb1.TUKI as tb1_TUKI"
        SqlState += ",tb1.TCD as tb1_TCD"
        SqlState += ",tb1.HCD as tb1_HCD"
        SqlState += ",tb1.DIV as tb1_DIV"
        SqlState += ",tb1.CHKKEY as tb1_CHKKEY"
        SqlState += ",tb1.J3021 as tb1_J3021"                       'J3021
        SqlState += ",tb1.J3031 as tb1_J3031"                       'J3031
        SqlState += ",tb1.J300101 as tb1_J300101"
        SqlState += ",tb1.J300102 as tb1_J300102"
        SqlState += ",tb1.J300103 as tb1_J300103"
        SqlState += ",tb1.J300104 as tb1_J300104"
        SqlState += ",tb1.J300105 as tb1_J300105"
        SqlState += ",tb1.J300106 as tb1_J300106"
        SqlState += ",tb1.J300107 as tb1_J300107"
        SqlState += ",tb1.J300108 as tb1_J300108"
        SqlState += ",tb1.J300109 as tb1_J300109"
        SqlState += ",tb1.J300201 as tb1_J300201"
        SqlState += ",tb1.J300202 as tb1_J300202"
        SqlState += ",tb1.J300203 as tb1_J300203"
        SqlState += ",tb1.J300204 as tb1_J300204"
        SqlState += ",tb1.J300205 as tb1_J300205"
        SqlState += ",tb1.J300206 as tb1_J300206"
        SqlState += ",tb1.J300207 as tb1_J300207"
        SqlState += ",tb1.J300208 as tb1_J300208"
        SqlState += ",tb1.J300209 as tb1_J300209"
        SqlState += ",tb1.J300301 as tb1_J300301"
        SqlState += ",tb1.J300302 as tb1_J300302"
        SqlState += ",tb1.J300303 as tb1_J300303"
        SqlState += ",tb1.J300304 as tb1_J300304"
        SqlState += ",tb1.J300305 as tb1_J300305"
        SqlState += ",tb1.J300306 as tb1_J300306"
        SqlState += ",tb1.J300307 as tb1_J300307"
        SqlState += ",tb1.J300308 as tb1_J300308"
        SqlState += ",tb1.J300309 as tb1_J300309"
        SqlState += ",tb1.J300401 as tb1_J300401"
        SqlState += ",tb1.J300402 as tb1_J300402"
        SqlState += ",tb1.J300403 as tb1_J300403"
        SqlState += ",tb1.J300404 as tb1_J300404"
        SqlState += ",tb1.J300405 as tb1_J300405"
        SqlState += ",tb1.J300406 as tb1_J300406"
        SqlState += ",tb1.J300407 as tb1_J300407"
        SqlState += ",tb1.J300408 as tb1_J300408"
        SqlState += ",tb1.J300409 as tb1_J300409"
        SqlState += ",tb1.J304001 as tb1_J304001"
        SqlState += ",tb1.J304002 as tb1_J304002"
        SqlState += ",tb1.J304003 as tb1_J304003"
        SqlState += ",tb1.J304004 as tb1_J304004"
        SqlState += ",tb1.J304005 as tb1_J304005"
        SqlState += ",tb1.J304006 as tb1_J304006"
        SqlState += ",tb1.J304007 as tb1_J304007"
        SqlState += ",tb1.J304008 as tb1_J304008"
        SqlState += ",tb1.J304009 as tb1_J304009"
        SqlState += ",tb1.J304101 as tb1_J304101"
        SqlState += ",tb1.J304102 as tb1_J304102"
        SqlState += ",tb1.J304103 as tb1_J304103"
        SqlState += ",tb1.J304104 as tb1_J304104"
        SqlState += ",tb1.J304105 as tb1_J304105"
        SqlState += ",tb1.J304106 as tb1_J304106"
        SqlState += ",tb1.J304107 as tb1_J304107"
        SqlState += ",tb1.J304108 as tb1_J304108"
        SqlState += ",tb1.J304109 as tb1_J304109"
        SqlState += ",tb1.J304401 as tb1_J304401"
        SqlState += ",tb1.J304402 as tb1_J304402"
        SqlState += ",tb1.J304403 as tb1_J304403"
        SqlState += ",tb1.J304404 as tb1_J304404"
        SqlState += ",tb1.J304405 as tb1_J304405"
        SqlState += ",tb1.J304406 as tb1_J304406"
        SqlState += ",tb1.J304407 as tb1_J304407"
        SqlState += ",tb1.J304408 as tb1_J304408"
        SqlState += ",tb1.J304409 as tb1_J304409"
        SqlState += ",tb1.J304501 as tb1_J304501"
        SqlState += ",tb1.J304502 as tb1_J304502"
        SqlState += ",tb1.J304503 as tb1_J304503"
        SqlState += ",tb1.J304504 as tb1_J304504"
        SqlState += ",tb1.J304505 as tb1_J304505"
        SqlState += ",tb1.J304506 as tb1_J304506"
        SqlState += ",tb1.J304507 as tb1_J304507"
        SqlState += ",tb1.J304508 as tb1_J304508"
        SqlState += ",tb1.J304509 as tb1_J304509"
        SqlState += ",tb1.J3201 as tb1_J3201"                       'J3201
        SqlState += ",tb1.J3205 as tb1_J3205"                       'J3205
        SqlState += ",tb1.J3211 as tb1_J3211"                       'J3211
        SqlState += ",tb1.J3215 as tb1_J3215"                       'J3215
        SqlState += ",tb1.J4021 as tb1_J4021"                       'J4021
        SqlState += ",tb1.J4031 as tb1_J4031"                       'J4031
        SqlState += ",tb1.J400101 as tb1_J400101"
        SqlState += ",tb1.J400102 as tb1_J400102"
        SqlState += ",tb1.J400103 as tb1_J400103"
        SqlState += ",tb1.J400104 as tb1_J400104"
        SqlState += ",tb1.J400105 as tb1_J400105"
        SqlState += ",tb1.J400106 as tb1_J400106"
        SqlState += ",tb1.J400107 as tb1_J400107"
        SqlState += ",tb1.J400108 as tb1_J400108"
        SqlState += ",tb1.J400109 as tb1_J400109"
        SqlState += ",tb1.J400201 as tb1_J400201"
        SqlState += ",tb1.J400202 as tb1_J400202"
        SqlState += ",tb1.J400203 as tb1_J400203"
        SqlState += ",tb1.J400204 as tb1_J400204"
        SqlState += ",tb1.J400205 as tb1_J400205"
        SqlState += ",tb1.J400206 as tb1_J400206"
        SqlState += ",tb1.J400207 as tb1_J400207"
        SqlState += ",tb1.J400208 as tb1_J400208"
        SqlState += ",tb1.J400209 as tb1_J400209"
        SqlState += ",tb1.J400301 as tb1_J400301"
        SqlState += ",tb1.J400302 as tb1_J400302"
        SqlState += ",tb1.J400303 as tb1_J400303"
        SqlState += ",tb1.J400304 as tb1_J400304"
        SqlState += ",tb1.J400305 as tb1_J400305"
        SqlState += ",tb1.J400306 as tb1_J400306"
        SqlState += ",tb1.J400307 as tb1_J400307"
        SqlState += ",tb1.J400308 as tb1_J400308"
        SqlState += ",tb1.J400309 as tb1_J400309"
        SqlState += ",tb1.J400401 as tb1_J400401"
        SqlState += ",tb1.J400402 as tb1_J400402"
        SqlState += ",tb1.J400403 as tb1_J400403"
        SqlState += ",tb1.J400404 as tb1_J400404"
        SqlState += ",tb1.J400405 as tb1_J400405"
        SqlState += ",tb1.J400406 as tb1_J400406"
        SqlState += ",tb1.J400407 as tb1_J400407"
        SqlState += ",tb1.J400408 as tb1_J400408"
        SqlState += ",tb1.J400409 as tb1_J400409"
        SqlState += ",tb1.J404001 as tb1_J404001"
        SqlState += ",tb1.J404002 as tb1_J404002"
        SqlState += ",tb1.J404003 as tb1_J404003"
        SqlState += ",tb1.J404004 as tb1_J404004"
        SqlState += ",tb1.J404005 as tb1_J404005"
        SqlState += ",tb1.J404006 as tb1_J404006"
        SqlState += ",tb1.J404007 as tb1_J404007"
        SqlState += ",tb1.J404008 as tb1_J404008"
        SqlState += ",tb1.J404009 as tb1_J404009"
        SqlState += ",tb1.J404101 as tb1_J404101"
        SqlState += ",tb1.J404102 as tb1_J404102"
        SqlState += ",tb1.J404103 as tb1_J404103"
        SqlState += ",tb1.J404104 as tb1_J404104"
        SqlState += ",tb1.J404105 as tb1_J404105"
        SqlState += ",tb1.J404106 as tb1_J404106"
        SqlState += ",tb1.J404107 as tb1_J404107"
        SqlState += ",tb1.J404108 as tb1_J404108"
        SqlState += ",tb1.J404109 as tb1_J404109"
        SqlState += ",tb1.J404401 as tb1_J404401"
        SqlState += ",tb1.J404402 as tb1_J404402"
        SqlState += ",tb1.J404403 as tb1_J404403"
        SqlState += ",tb1.J404404 as tb1_J404404"
        SqlState += ",tb1.J404405 as tb1_J404405"
        SqlState += ",tb1.J404406 as tb1_J404406"
        SqlState += ",tb1.J404407 as tb1_J404407"
        SqlState += ",tb1.J404408 as tb1_J404408"
        SqlState += ",tb1.J404409 as tb1_J404409"
        SqlState += ",tb1.J404501 as tb1_J404501"
        SqlState += ",tb1.J404502 as tb1_J404502"
        SqlState += ",tb1.J404503 as tb1_J404503"
        SqlState += ",tb1.J404504 as tb1_J404504"
        SqlState += ",tb1.J404505 as tb1_J404505"
        SqlState += ",tb1.J404506 as tb1_J404506"
        SqlState += ",tb1.J404507 as tb1_J404507"
        SqlState += ",tb1.J404508 as tb1_J404508"
        SqlState += ",tb1.J404509 as tb1_J404509"
        SqlState += ",tb1.J4201 as tb1_J4201"                       'J4201
        SqlState += ",tb1.J4205 as tb1_J4205"                       'J4205
        SqlState += ",tb1.J4211 as tb1_J4211"                       'J4211
        SqlState += ",tb1.J4215 as tb1_J4215"                       'J4215
        SqlState += ",tb1.J5211 as tb1_J5211"                       'J5211
        SqlState += ",tb1.J5215 as tb1_J5215"                       'J5215
        SqlState += ",tb1.J1191 as tb1_J1191"                       'J1191
        SqlState += ",tb1.J2191 as tb1_J2191"                       'J2191
        SqlState += ",tb1.J3191 as tb1_J3191"                       'J3191
        SqlState += ",tb1.J4191 as tb1_J4191"                       'J4191
        SqlState += ",tb1.J5191 as tb1_J5191"                       'J5191
        ' The alias tb1 lets the correlated subquery in the filter refer to the outer row's TCD
        ' and HCD.
        SqlState += " from JISY07002A as tb1"
        ' The filter is built as literal text: FiscalYear is quoted as a string, while
        ' PrefectureNumber, InsurerNumber and gikbn1 are inserted as bare numbers. With gikbn1 = 0
        ' the text reads "(tb1.HCD = <InsurerNumber> and 0 = 0) or (... and 0= 1)", so only the
        ' first branch can hold; with gikbn1 = 1 only the subquery branch can. An HCD with no
        ' 保険者マスタ row gives a NULL subquery result, which never equals 1, so that row is left out.
        ' The range 001 to 299 is numeric, meaning HCD 1 through 299 inclusive, and it applies in
        ' both modes.
        SqlState += "  where tb1.NENDO =  '" & FiscalYear & "' " _
                 & " and  tb1.TCD =  " & PrefectureNumber.ToString & " " _
                 & " and  ((tb1.HCD =  " & InsurerNumber.ToString & " " _
                 & " and   " & gikbn1.ToString() & " = 0) or " _
                 & "( (select SEL from 保険者マスタ where  TCD = tb1.TCD " _
                 & " and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString() & "= 1))" _
                 & " and  tb1.HCD between 001 and 299 "

        Try
            ' The reader returned by ExecuteSql2 stays open for the whole loop, and the per-row
            ' UPDATEs below go through _database while it is still positioned on a row.
            dr = _database.ExecuteSql2(SqlState)

            ' With no matching rows the loop is skipped and the method goes straight to returning
            ' True.
            If dr.HasRows Then

                ' Advances one row per pass and ends when Read reports that no row is left.
                Do Until dr.Read = False
                    ' For each row, the lookups that follow pass the row's own NENDO, TCD and HCD
                    ' to Refer2 as its condition. wﾍｲA01 and wﾍｲA02 take signed sums of column
                    ' pairs from JISY0823. ｲA01 and ｲA02 further down apply the same two
                    ' expressions to JISY0824.
                    Dim wNENDO As Date = dr.Item("tb1_NENDO")

                    '65歳未満 前期高齢者
                    Dim wﾍｲA01 As Decimal = Refer2("JISY0823", "J0011-J0015+J0071-J0075" _
                                                                     & "+J0171-J0175" _
                                                                     , "NENDO = '" & dr.Item("tb1_NENDO") & "'" _
                                                                     & " And " & "TCD" & " = " & dr.Item("tb1_TCD") _
                                                                     & " And " & "HCD" & " = " & dr.Item("tb1_HCD"), "")
                    '改正　2015/06/17
                    Dim wﾍｲA02 As Decimal = Refer2("JISY0823", "J0031-J0035+J0051-J0055" _
                                                                     & "+J0091-J0095+J0111-J0115" _
                                                                     & "+J0161-J0165" _
                                                                     , "NENDO = '" & dr.Item("tb1_NENDO") & "'" _
                                                                     & " And " & "TCD" & " = " & dr.Item("tb1_TCD") _
                                                                     & " And " & "HCD" & " = " & dr.Item("tb1_HCD"), "")
                    Dim wJ300109 As String = dr.Item("tb1_J300101")
                    Dim wJ300209 As String = dr.Item("tb1_J300102")
                    Dim wJ300309 As String = dr.Item("tb1_J300103")
                    Dim wJ300409 As String = dr.Item("tb1_J300104")
                    Dim wJ304009 As String = dr.Item("tb1_J300105")
                    Dim wJ304109 As String = dr.Item("tb1_J300106")
                    Dim wJ304409 As String = dr.Item("tb1_J300107")
                    Dim wJ304509 As String = dr.Item("tb1_J300108")
                    Dim wJ300109_1234_S As String = dr.Item("tb1_J300109")

                    ' Each read converts the column value directly to Decimal. A NULL in any
                    ' column read in this loop therefore raises an exception, which the Catch
                    ' wraps, and processing stops at this row.
                    Dim ﾍｲA03ﾊﾟ01 As Decimal = dr.Item("tb1_J304101")
                    Dim ﾍｲA03ﾊﾟ02 As Decimal = dr.Item("tb1_J304102")
                    Dim ﾍｲA03ﾊﾟ03 As Decimal = dr.Item("tb1_J304103")
                    Dim ﾍｲA03ﾊﾟ04 As Decimal = dr.Item("tb1_J304104")
                    Dim ﾍｲA03ﾊﾟ05 As Decimal = dr.Item("tb1_J304105")
                    Dim ﾍｲA03ﾊﾟ06 As Decimal = dr.Item("tb1_J304106")
                    Dim ﾍｲA03ﾊﾟ07 As Decimal = dr.Item("tb1_J304107")
                    Dim ﾍｲA03ﾊﾟ08 As Decimal = dr.Item("tb1_J304108")
                    Dim ﾍｲA03ﾊﾟ09 As Decimal = dr.Item("tb1_J304109")

                    Dim ﾍｲA05_01 As Decimal = dr.Item("tb1_J304401")
                    Dim ﾍｲA05_02 As Decimal = dr.Item("tb1_J304402")
                    Dim ﾍｲA05_03 As Decimal = dr.Item("tb1_J304403")
                    Dim ﾍｲA05_04 As Decimal = dr.Item("tb1_J304404")
                    Dim ﾍｲA05_05 As Decimal = dr.Item("tb1_J304405")
                    Dim ﾍｲA05_06 As Decimal = dr.Item("tb1_J304406")
                    Dim ﾍｲA05_07 As Decimal = dr.Item("tb1_J304407")
                    Dim ﾍｲA05_08 As Decimal = dr.Item("tb1_J304408")
                    Dim ﾍｲA05_09 As Decimal = dr.Item("tb1_J304409")
                    Dim ﾍｲA06_01 As Decimal = dr.Item("tb1_J304501")
                    Dim ﾍｲA06_02 As Decimal = dr.Item("tb1_J304502")
                    Dim ﾍｲA06_03 As Decimal = dr.Item("tb1_J304503")
                    Dim ﾍｲA06_04 As Decimal = dr.Item("tb1_J304504")
                    Dim ﾍｲA06_05 As Decimal = dr.Item("tb1_J304505")
                    Dim ﾍｲA06_06 As Decimal = dr.Item("tb1_J304506")
                    Dim ﾍｲA06_07 As Decimal = dr.Item("tb1_J304507")
                    Dim ﾍｲA06_08 As Decimal = dr.Item("tb1_J304508")
                    Dim ﾍｲA06_09 As Decimal = dr.Item("tb1_J304509")
                    ' ﾍｲA03合計 totals the nine J3041xx columns of the row, and ﾍｲA06合計 on the next
                    ' line totals the nine J3045xx columns.
                    Dim ﾍｲA03合計 As Decimal = ﾍｲA03ﾊﾟ01 + ﾍｲA03ﾊﾟ02 + ﾍｲA03ﾊﾟ03 + ﾍｲA03ﾊﾟ04 + ﾍｲA03ﾊﾟ05 + ﾍｲA03ﾊﾟ06 + ﾍｲA03ﾊﾟ07 + ﾍｲA03ﾊﾟ08 + ﾍｲA03ﾊﾟ09
                    Dim ﾍｲA06合計 As Decimal = ﾍｲA06_01 + ﾍｲA06_02 + ﾍｲA06_03 + ﾍｲA06_04 + ﾍｲA06_05 + ﾍｲA06_06 + ﾍｲA06_07 + ﾍｲA06_08 + ﾍｲA06_09
                    ' Both combined figures add the two JISY0823 lookups to a column-group total.
                    ' For example, with wﾍｲA01 = 10, wﾍｲA02 = 5, ﾍｲA03合計 = 20 and ﾍｲA06合計 = 7,
                    ' ﾍｲA07受診額 is 35 and ﾍｲA08数量計 is 22.
                    Dim ﾍｲA07受診額 As Decimal = wﾍｲA01 + wﾍｲA02 + ﾍｲA03合計
                    Dim ﾍｲA08数量計 As Decimal = wﾍｲA01 + wﾍｲA02 + ﾍｲA06合計
                    '65歳未満 退職被保険者
                    Dim ｲA01 As Decimal = Refer2("JISY0824", "J0011-J0015+J0071-J0075" _
                                                                     & "+J0171-J0175" _
                                                                     , "NENDO = '" & dr.Item("tb1_NENDO") & "'" _
                                                                     & " And " & "TCD" & " = " & dr.Item("tb1_TCD") _
                                                                     & " And " & "HCD" & " = " & dr.Item("tb1_HCD"), "")
                    '改正　2015/06/17
                    Dim ｲA02 As Decimal = Refer2("JISY0824", "J0031-J0035+J0051-J0055+J0091-J0095+J0111-J0115+J0161-J0165" _
                                                                     , "NENDO = '" & dr.Item("tb1_NENDO") & "'" _
                                                                     & " And " & "TCD" & " = " & dr.Item("tb1_TCD") _
                                                                     & " And " & "HCD" & " = " & dr.Item("tb1_HCD"), "")
                    Dim wJ400109_12 As String = dr.Item("tb1_J400101")
                    Dim wJ400209_314 As String = dr.Item("tb1_J400102")
                    Dim wJ400309_567 As String = dr.Item("tb1_J400103")
                    Dim wJ400409_891 As String = dr.Item("tb1_J400104")
                    Dim wJ404009_23 As String = dr.Item("tb1_J400105")
                    Dim wJ404109_4 As String = dr.Item("tb1_J400106")
                    Dim wJ404409_56 As String = dr.Item("tb1_J400107")
                    Dim wJ404509_78 As String = dr.Item("tb1_J400108")

                    Dim wJ400109_9 As String = dr.Item("tb1_J400109")

                    ' The J404xxx reads repeat the 3000-series logic for the JISY0824 group: ｲA03
                    ' parts come from J4041xx and ｲA06 parts come from J4045xx.
                    Dim ｲA03ﾊﾟ01 As Decimal = dr.Item("tb1_J404101")
                    Dim ｲA03ﾊﾟ02 As Decimal = dr.Item("tb1_J404102")
                    Dim ｲA03ﾊﾟ03 As Decimal = dr.Item("tb1_J404103")
                    Dim ｲA03ﾊﾟ04 As Decimal = dr.Item("tb1_J404104")
                    Dim ｲA03ﾊﾟ05 As Decimal = dr.Item("tb1_J404105")
                    Dim ｲA03ﾊﾟ06 As Decimal = dr.Item("tb1_J404106")
                    Dim ｲA03ﾊﾟ07 As Decimal = dr.Item("tb1_J404107")
                    Dim ｲA03ﾊﾟ08 As Decimal = dr.Item("tb1_J404108")
                    Dim ｲA03ﾊﾟ09 As Decimal = dr.Item("tb1_J404109")

                    Dim ｲA05_01 As Decimal = dr.Item("tb1_J404401")
                    Dim ｲA05_02 As Decimal = dr.Item("tb1_J404402")
                    Dim ｲA05_03 As Decimal = dr.Item("tb1_J404403")
                    Dim ｲA05_04 As Decimal = dr.Item("tb1_J404404")
                    Dim ｲA05_05 As Decimal = dr.Item("tb1_J404405")
                    Dim ｲA05_06 As Decimal = dr.Item("tb1_J404406")
                    Dim ｲA05_07 As Decimal = dr.Item("tb1_J404407")
                    Dim ｲA05_08 As Decimal = dr.Item("tb1_J404408")
                    Dim ｲA05_09 As Decimal = dr.Item("tb1_J404409")
                    Dim ｲA06_01 As Decimal = dr.Item("tb1_J404501")
                    Dim ｲA06_02 As Decimal = dr.Item("tb1_J404502")
                    Dim ｲA06_03 As Decimal = dr.Item("tb1_J404503")
                    Dim ｲA06_04 As Decimal = dr.Item("tb1_J404504")
                    Dim ｲA06_05 As Decimal = dr.Item("tb1_J404505")
                    Dim ｲA06_06 As Decimal = dr.Item("tb1_J404506")
                    Dim ｲA06_07 As Decimal = dr.Item("tb1_J404507")
                    Dim ｲA06_08 As Decimal = dr.Item("tb1_J404508")
                    Dim ｲA06_09 As Decimal = dr.Item("tb1_J404509")
                    ' Summed the same way as the 3000 block. For example, ｲA01 = 4, ｲA02 = 1,
                    ' ｲA03合計 = 9 and ｲA06合計 = 3 give ｲA07受診額 = 14 and ｲA08数量計 = 8.
                    Dim ｲA03合計 As Decimal = ｲA03ﾊﾟ01 + ｲA03ﾊﾟ02 + ｲA03ﾊﾟ03 + ｲA03ﾊﾟ04 + ｲA03ﾊﾟ05 + ｲA03ﾊﾟ06 + ｲA03ﾊﾟ07 + ｲA03ﾊﾟ08 + ｲA03ﾊﾟ09
                    Dim ｲA06合計 As Decimal = ｲA06_01 + ｲA06_02 + ｲA06_03 + ｲA06_04 + ｲA06_05 + ｲA06_06 + ｲA06_07 + ｲA06_08 + ｲA06_09
                    Dim ｲA07受診額 As Decimal = ｲA01 + ｲA02 + ｲA03合計
                    Dim ｲA08数量計 As Decimal = ｲA01 + ｲA02 + ｲA06合計
                    ' The four J*191 values come from the current row itself, not from Refer2, and
                    ' are used only to build J5191.
                    Dim wJ1191 As Decimal = dr.Item("tb1_J1191")
                    Dim wJ2191 As Decimal = dr.Item("tb1_J2191")
                    Dim wJ3191 As Decimal = dr.Item("tb1_J3191")
                    Dim wJ4191 As Decimal = dr.Item("tb1_J4191")

                    ' SqlState is reused for the update. The SELECT text is no longer needed once
                    ' the reader is open, so each pass overwrites it with a fresh UPDATE for the
                    ' current row.
                    SqlState = "UPDATE JISY07002A SET "

                    '65歳未満 前期高齢者
                    SqlState += " J3021 =  " & wﾍｲA01
                    SqlState += ",J3031 =  " & wﾍｲA02
                    ' In VB, + binds tighter than &, so the nine parts are summed before the
                    ' result is appended. J3201 therefore receives the same value as ﾍｲA03合計, and
                    ' J3205 on the next line receives ﾍｲA06合計.
                    SqlState += ",J3201 =  " & ﾍｲA03ﾊﾟ01 + ﾍｲA03ﾊﾟ02 + ﾍｲA03ﾊﾟ03 + ﾍｲA03ﾊﾟ04 + ﾍｲA03ﾊﾟ05 + ﾍｲA03ﾊﾟ06 + ﾍｲA03ﾊﾟ07 + ﾍｲA03ﾊﾟ08 + ﾍｲA03ﾊﾟ09
                    SqlState += ",J3205 =  " & ﾍｲA06_01 + ﾍｲA06_02 + ﾍｲA06_03 + ﾍｲA06_04 + ﾍｲA06_05 + ﾍｲA06_06 + ﾍｲA06_07 + ﾍｲA06_08 + ﾍｲA06_09
                    ' J3211 and J3215 hold the combined figures computed earlier, so they agree
                    ' with the J3021, J3031, J3201 and J3205 values written in the same statement.
                    SqlState += ",J3211 =  " & ﾍｲA07受診額
                    SqlState += ",J3215 =  " & ﾍｲA08数量計

                    '65歳未満 退職被保険者
                    SqlState += ",J4021 =  " & ｲA01
                    SqlState += ",J4031 =  " & ｲA02
                    ' As in the 3000 block, the sums are evaluated before concatenation, so J4201
                    ' equals ｲA03合計 and J4205 equals ｲA06合計.
                    SqlState += ",J4201 =  " & ｲA03ﾊﾟ01 + ｲA03ﾊﾟ02 + ｲA03ﾊﾟ03 + ｲA03ﾊﾟ04 + ｲA03ﾊﾟ05 + ｲA03ﾊﾟ06 + ｲA03ﾊﾟ07 + ｲA03ﾊﾟ08 + ｲA03ﾊﾟ09
                    SqlState += ",J4205 =  " & ｲA06_01 + ｲA06_02 + ｲA06_03 + ｲA06_04 + ｲA06_05 + ｲA06_06 + ｲA06_07 + ｲA06_08 + ｲA06_09
                    ' J4211 and J4215 take ｲA07受診額 and ｲA08数量計, which stay consistent with J4021,
                    ' J4031, J4201 and J4205 in this same update.
                    SqlState += ",J4211 =  " & ｲA07受診額
                    SqlState += ",J4215 =  " & ｲA08数量計

                    '65歳未満（合計）

                    SqlState += ",J5211 =  " & Refer2("JISY07001A", "J1211+J2211", "NENDO = '" & dr.Item("tb1_NENDO") & "'" _
                                                                        & " And " & "TCD" & " = " & dr.Item("tb1_TCD") _
                                                                        & " And " & "HCD" & " = " & dr.Item("tb1_HCD"), "") _
                                      + ﾍｲA07受診額 + ｲA07受診額
                    ' Like J5211 just above it, J5215 adds the JISY07001A lookup for the same
                    ' year, prefecture and HCD to this row's two combined figures. Because + binds
                    ' tighter than &, the total is formed before it is appended. For example, a
                    ' lookup of J1215+J2215 = 100 with ﾍｲA08数量計 = 22 and ｲA08数量計 = 8 writes 130.
                    SqlState += ",J5215 =  " & Refer2("JISY07001A", "J1215+J2215", "NENDO = '" & dr.Item("tb1_NENDO") & "'" _
                                                                        & " And " & "TCD" & " = " & dr.Item("tb1_TCD") _
                                                                        & " And " & "HCD" & " = " & dr.Item("tb1_HCD"), "") _
                     + ﾍｲA08数量計 + ｲA08数量計
                    ' J5191 is the plain sum of the row's four J*191 columns; for example, 1, 2, 3
                    ' and 4 store 10.
                    SqlState += ",J5191 =  " & wJ1191 + wJ2191 + wJ3191 + wJ4191
                    ' Keying on PKSEQ limits the update to the row just read; no other row in the
                    ' selection is touched by this statement.
                    SqlState += " where PKSEQ = " & dr.Item("tb1_PKSEQ") & ";"
                    ' Each row's UPDATE runs at once inside the loop, through a separate
                    ' ExecuteSql call, before the reader moves to the next row.
                    _database.ExecuteSql(SqlState)
                Loop
            End If

            ' Reached after the loop ends or when no rows matched.
            result = True
            Return result

        Catch ex As Exception
            ' Puts the method name in front of the message and keeps the original exception as
            ' InnerException, so callers see which routine failed and why.
            Throw New Exception("J06005更52 " & ex.Message, ex)
        Finally
            ' Runs on both the Return path and the exception path, so the reader is disposed in
            ' every case.
            If dr IsNot Nothing Then dr.Dispose()
        End Try

    End Function

#End Region

#End Region

End Class
