' Recalculates and rewrites HENY01 rows for FiscalYear and PrefectureNumber, either for
' InsurerNumber alone or for every insurer flagged SEL = 1 in 保険者マスタ, depending on gikbn1. H01更1
' reads the matching rows through one reader and, for each row, fetches three values from HENY12
' and four from HENY11 and HENY08002 through Refer2, all keyed on that row's NENDO, TCD and HCD.
' It splits three value pairs into gains and losses, sums them into totals and clears many other
' columns. It writes everything back with one UPDATE per row, keyed by PKSEQ.
Partial Public Class ClsKousinH

#Region "保険者にて更新"
#Region "H01更1"
    ''' <summary>
    ''' H01更1
    ''' </summary>
    Public Function H01更1(ByVal gikbn1 As Integer) As Boolean
        Dim OdrData As Odbc.OdbcDataReader = Nothing
        ' Set to True only after every row has been written; since any failure is rethrown, a
        ' normal return always gives True.
        Dim blnRtn As Boolean = False

        ' Each column is aliased with a tb1_ prefix, and the loop below reads the row through
        ' those aliases, for example tb1_H0092.
        Dim SQLTxt As String = "select "
        SQLTxt += " tb1.PKSEQ as tb1_PKSEQ"
        SQLTxt += ",tb1.NENDO as tb1_NENDO"
        SQLTxt += ",tb1.TUKI as tb1_TUKI"
        SQLTxt += ",tb1.TCD as tb1_TCD"
        SQLTxt += ",tb1.HCD as tb1_HCD"
        SQLTxt += ",tb1.DIV as tb1_DIV"
        SQLTxt += ",tb1.CHKKEY as tb1_CHKKEY"
        SQLTxt += ",tb1.H0012 as tb1_H0012"
        SQLTxt += ",tb1.H0021 as tb1_H0021"
        SQLTxt += ",tb1.H0022 as tb1_H0022"
        SQLTxt += ",tb1.H0031 as tb1_H0031"
        SQLTxt += ",tb1.H0038 as tb1_H0038"
        SQLTxt += ",tb1.H0039 as tb1_H0039"
        SQLTxt += ",tb1.H0040 as tb1_H0040"
        SQLTxt += ",tb1.H0041 as tb1_H0041"
        SQLTxt += ",tb1.H0042 as tb1_H0042"
        SQLTxt += ",tb1.H0043 as tb1_H0043"
        SQLTxt += ",tb1.H0044 as tb1_H0044"
        SQLTxt += ",tb1.H0051 as tb1_H0051"
        SQLTxt += ",tb1.H0052 as tb1_H0052"
        SQLTxt += ",tb1.H0053 as tb1_H0053"
        SQLTxt += ",tb1.H0061 as tb1_H0061"
        SQLTxt += ",tb1.H0062 as tb1_H0062"
        SQLTxt += ",tb1.H0063 as tb1_H0063"
        SQLTxt += ",tb1.H0064 as tb1_H0064"
        SQLTxt += ",tb1.H0065 as tb1_H0065"
        SQLTxt += ",tb1.H0071 as tb1_H0071"
        SQLTxt += ",tb1.H0073 as tb1_H0073"
        SQLTxt += ",tb1.H0074 as tb1_H0074"
        SQLTxt += ",tb1.H0075 as tb1_H0075"
        SQLTxt += ",tb1.H0081 as tb1_H0081"
        SQLTxt += ",tb1.H0082 as tb1_H0082"
        SQLTxt += ",tb1.H0083 as tb1_H0083"
        SQLTxt += ",tb1.H0084 as tb1_H0084"
        SQLTxt += ",tb1.H0085 as tb1_H0085"
        SQLTxt += ",tb1.H0091 as tb1_H0091"
        SQLTxt += ",tb1.H0092 as tb1_H0092"
        SQLTxt += ",tb1.H0093 as tb1_H0093"
        SQLTxt += ",tb1.H0094 as tb1_H0094"
        SQLTxt += ",tb1.H0095 as tb1_H0095"
        SQLTxt += ",tb1.H0101_A as tb1_H0101_A"
        SQLTxt += ",tb1.H0111 as tb1_H0111"
        SQLTxt += ",tb1.H0121 as tb1_H0121"
        SQLTxt += ",tb1.H0122 as tb1_H0122"
        SQLTxt += ",tb1.H0123 as tb1_H0123"
        SQLTxt += ",tb1.H0124 as tb1_H0124"
        SQLTxt += ",tb1.H0125 as tb1_H0125"
        SQLTxt += ",tb1.H0131 as tb1_H0131"
        SQLTxt += ",tb1.H0132 as tb1_H0132"
        SQLTxt += ",tb1.H0133 as tb1_H0133"
        SQLTxt += ",tb1.H0134 as tb1_H0134"
        SQLTxt += ",tb1.H0135 as tb1_H0135"
        SQLTxt += ",tb1.H0136 as tb1_H0136"
        SQLTxt += ",tb1.H0137 as tb1_H0137"
        SQLTxt += ",tb1.H0138 as tb1_H0138"
        SQLTxt += ",tb1.H0139 as tb1_H0139"
        SQLTxt += ",tb1.H0141 as tb1_H0141"
        SQLTxt += ",tb1.H0142 as tb1_H0142"
        SQLTxt += ",tb1.H0143 as tb1_H0143"
        SQLTxt += ",tb1.H0144 as tb1_H0144"
        SQLTxt += ",tb1.H0145 as tb1_H0145"
        SQLTxt += ",tb1.H0160 as tb1_H0160"
        SQLTxt += ",tb1.H0309 as tb1_H0309"
        SQLTxt += " from HENY01 as tb1"

        ' gikbn1 picks the insurer filter: 0 keeps only rows whose HCD equals InsurerNumber, 1
        ' keeps rows whose insurer has SEL = 1 in 保険者マスタ for the same TCD and HCD, and any other
        ' value matches no row, so nothing is updated. In every case HCD must lie between 1 and
        ' 299, since 001 is a numeric literal.
        SQLTxt += "  where tb1.NENDO =  '" & FiscalYear & "' " &
                    " and  tb1.TCD =  " & PrefectureNumber.ToString & " " &
                    " and  ((tb1.HCD =  " & InsurerNumber.ToString & " " &
                    " and   " & gikbn1.ToString & " = 0)" & " or ( " &
                    "(select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD) " &
                    " = 1 " & " and  " & " " & gikbn1.ToString & "= 1))" &
                    " and  tb1.HCD between 001 and 299 "

        Try
            OdrData = _database.ExecuteSql2(SQLTxt)

            ' With no matching rows the loop is skipped and the method still returns True.
            If OdrData.HasRows = True Then

                Do While OdrData.Read = True
                    ' curHP, calAVWP and calAVHP come from HENY12 via Refer2, filtered by this
                    ' row's NENDO (quoted), TCD and HCD; the other six inputs come from the
                    ' current HENY01 row.
                    Dim curHP As Decimal = Refer2("HENY12", "H0062", "NENDO = '" & OdrData("tb1_NENDO") & "'" & " And " & _
                                     "TCD" & " = " & OdrData("tb1_TCD") & " And " & _
                                     "HCD" & " = " & OdrData("tb1_HCD"), "")

                    ' CDec throws on a DBNull column, which ends the whole run through the Catch
                    ' below.
                    Dim preAVMP As Decimal = CDec(OdrData("tb1_H0092"))
                    Dim pre8MP As Decimal = CDec(OdrData("tb1_H0093"))

                    Dim calAVWP As Decimal = Refer2("HENY12", "H0132", "NENDO = '" & OdrData("tb1_NENDO") & "'" & " And " & _
                                   "TCD" & " = " & OdrData("tb1_TCD") & " And " & _
                                   "HCD" & " = " & OdrData("tb1_HCD"), "")
                    Dim cal8WP As Decimal = CDec(OdrData("tb1_H0122"))
                    Dim cIchibiWP As Decimal = CDec(OdrData("tb1_H0123"))

                    Dim calAVHP As Decimal = Refer2("HENY12", "H0152", "NENDO = '" & OdrData("tb1_NENDO") & "'" & " And " & _
                                   "TCD" & " = " & OdrData("tb1_TCD") & " And " & _
                                   "HCD" & " = " & OdrData("tb1_HCD"), "")
                    Dim aIchibiHP As Decimal = CDec(OdrData("tb1_H0142"))
                    Dim cIchibiHP As Decimal = CDec(OdrData("tb1_H0143"))

                    ' Each pair splits a difference into a gain and a loss, so at most one of the
                    ' two is non-zero and equal values give zero for both. For example, curHP 120
                    ' and preAVMP 100 give gain01 = 20 and loss01 = 0.
                    Dim gain01 As Decimal = If(curHP > preAVMP, curHP - preAVMP, 0)
                    Dim loss01 As Decimal = If(preAVMP > curHP, preAVMP - curHP, 0)
                    Dim gain02 As Decimal = If(calAVWP > cal8WP, calAVWP - cal8WP, 0)
                    Dim loss02 As Decimal = If(cal8WP > calAVWP, cal8WP - calAVWP, 0)
                    Dim gain03 As Decimal = If(calAVHP > aIchibiHP, calAVHP - aIchibiHP, 0)
                    Dim loss03 As Decimal = If(aIchibiHP > calAVHP, aIchibiHP - calAVHP, 0)

                    ' Columns not listed in this SET, such as H0092, H0093, H0122, H0123, H0142
                    ' and H0143, keep their stored values.
                    SQLTxt = "UPDATE HENY01" & " SET "
                    SQLTxt += " H0012 =  " & 0
                    SQLTxt += ",H0021 =  " & 0
                    SQLTxt += ",H0022 =  " & 0
                    SQLTxt += ",H0031 =  " & 0
                    SQLTxt += ",H0038 =  " & 0
                    ' H0039, H0041, H0132 and H0135 are cleared to an empty string, while the
                    ' other cleared columns get 0.
                    SQLTxt += ",H0039 =  ''"
                    SQLTxt += ",H0040 =  " & 0
                    SQLTxt += ",H0041 =  ''"
                    SQLTxt += ",H0042 =  " & 0
                    SQLTxt += ",H0043 =  " & 0
                    SQLTxt += ",H0044 =  " & 0
                    SQLTxt += ",H0051 =  " & 0
                    SQLTxt += ",H0052 =  " & 0
                    SQLTxt += ",H0053 =  " & 0
                    SQLTxt += ",H0061 =  " & 0
                    SQLTxt += ",H0062 =  " & 0
                    SQLTxt += ",H0063 =  " & 0
                    SQLTxt += ",H0064 =  " & 0
                    SQLTxt += ",H0065 =  " & 0
                    ' H0071, H0073, H0074 and H0075 each copy one value from HENY11 or HENY08002
                    ' for the same NENDO, TCD and HCD, appended to the SQL as Refer2 returns it.
                    SQLTxt += ",H0071 =  " & Refer2("HENY11", "H0535", "NENDO = '" & OdrData("tb1_NENDO") & "'" & " And " & _
                                    "TCD" & " = " & OdrData("tb1_TCD") & " And " & _
                                    "HCD" & " = " & OdrData("tb1_HCD"), "")
                    SQLTxt += ",H0073 =  " & Refer2("HENY08002", "H5244", "NENDO = '" & OdrData("tb1_NENDO") & "'" & " And " & _
                                    "TCD" & " = " & OdrData("tb1_TCD") & " And " & _
                                    "HCD" & " = " & OdrData("tb1_HCD"), "")
                    SQLTxt += ",H0074 =  " & Refer2("HENY08002", "H5214", "NENDO = '" & OdrData("tb1_NENDO") & "'" & " And " & _
                                    "TCD" & " = " & OdrData("tb1_TCD") & " And " & _
                                    "HCD" & " = " & OdrData("tb1_HCD"), "")
                    SQLTxt += ",H0075 =  " & Refer2("HENY11", "H0073", "NENDO = '" & OdrData("tb1_NENDO") & "'" & " And " & _
                                    "TCD" & " = " & OdrData("tb1_TCD") & " And " & _
                                    "HCD" & " = " & OdrData("tb1_HCD"), "")

                    ' Arithmetic + binds tighter than &, so each total is summed before being
                    ' appended. H0081 adds the three new values, H0082 the three values they were
                    ' compared with, and H0083 the three second stored values; for example curHP
                    ' 120, calAVHP 50 and calAVWP 30 give H0081 = 200.
                    SQLTxt += ",H0081 =  " & curHP + calAVHP + calAVWP
                    SQLTxt += ",H0082 =  " & preAVMP + aIchibiHP + cal8WP
                    SQLTxt += ",H0083 =  " & pre8MP + cIchibiHP + cIchibiWP
                    ' H0084 and H0085 total the gains and the losses; with gain01 20, gain02 0 and
                    ' gain03 5, H0084 is 25 and H0085 is 0.
                    SQLTxt += ",H0084 =  " & gain01 + gain03 + gain02
                    SQLTxt += ",H0085 =  " & loss01 + loss03 + loss02
                    ' Each group stores its new value with its gain and loss: H0091, H0094 and
                    ' H0095 for curHP, H0121, H0124 and H0125 for calAVWP, and H0141, H0144 and
                    ' H0145 for calAVHP.
                    SQLTxt += ",H0091 =  " & curHP
                    SQLTxt += ",H0094 =  " & gain01
                    SQLTxt += ",H0095 =  " & loss01
                    SQLTxt += ",H0101_A =  " & 0
                    SQLTxt += ",H0111 =  " & 0
                    SQLTxt += ",H0121 =  " & calAVWP
                    SQLTxt += ",H0124 =  " & gain02
                    SQLTxt += ",H0125 =  " & loss02
                    SQLTxt += ",H0131 =  " & 0
                    SQLTxt += ",H0132 =  ''"
                    SQLTxt += ",H0133 =  " & 0
                    SQLTxt += ",H0134 =  " & 0
                    SQLTxt += ",H0135 =  ''"
                    SQLTxt += ",H0136 =  " & 0
                    SQLTxt += ",H0137 =  " & 0
                    SQLTxt += ",H0138 =  " & 0
                    SQLTxt += ",H0139 =  " & 0
                    SQLTxt += ",H0141 =  " & calAVHP
                    SQLTxt += ",H0144 =  " & gain03
                    SQLTxt += ",H0145 =  " & loss03
                    SQLTxt += ",H0160 =  " & 0
                    ' H0309 is '1' when curHP is below the stored H0093 value, for example curHP
                    ' 90 against pre8MP 100, and '0' otherwise, including when the two are equal.
                    SQLTxt += ",H0309 =  " & "'" & If(curHP < pre8MP, "1", "0") & "'"

                    ' PKSEQ limits the UPDATE to the row just read.
                    SQLTxt += " where PKSEQ = " & OdrData("tb1_PKSEQ") & ";"

                    ' Each row is written with its own statement before the next Read.
                    _database.ExecuteSql(SQLTxt)
                Loop

            End If
            blnRtn = True

        Catch ex As Exception
            ' Any failure in the query, a conversion or an UPDATE is rethrown with the method name
            ' prefixed and the original kept as InnerException, so the method never returns False.
            Throw New Exception("H01更1 " & ex.Message, ex)
        Finally
            ' OdrData is still Nothing if ExecuteSql2 failed, hence the check; disposing here
            ' closes the reader on both success and failure.
            If OdrData IsNot Nothing Then
                OdrData.Dispose()
            End If

        End Try

        Return blnRtn
    End Function


#End Region


#End Region

End Class
