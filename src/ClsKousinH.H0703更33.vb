Option Explicit On
Imports System.Web.UI.WebControls
Imports System.Web.UI

Imports BRINOVAN.Const_Renamed
Imports System.Data.Odbc

Partial Public Class ClsKousinH
    ''' <summary>
    ''' Rebuilds the figures of each selected HENY08032 row and writes them back with one UPDATE per
    ''' row, addressed by PKSEQ. Four columns become sums from HENY08012 and HENY08022, the
    ''' seven-item groups are rewritten, and the subtotals and three grand totals are recomputed. It
    ''' returns True when it completes, and any failure is rethrown, so callers must catch an
    ''' exception rather than test for False.
    ''' </summary>
    Function H0703更33(ByVal gikbn1 As Integer) As Boolean
        Dim rs As OdbcDataReader = Nothing
        ' rtn stays False until every row is processed, and because the Catch rethrows, the Return
        ' below is reached only with True.
        Dim rtn As Boolean = False
        Dim sSql As String
        ' The select reads PKSEQ to address each update, the key columns to write back, the four
        ' source-report figures, the seven items of each item group and the stored totals.
        sSql = "select "
        sSql = sSql & " tb1.PKSEQ as tb1_PKSEQ"
        sSql = sSql & ",tb1.NENDO as tb1_NENDO"
        sSql = sSql & ",tb1.TUKI as tb1_TUKI"
        sSql = sSql & ",tb1.TCD as tb1_TCD"
        sSql = sSql & ",tb1.HCD as tb1_HCD"
        sSql = sSql & ",tb1.DIV as tb1_DIV"
        sSql = sSql & ",tb1.CHKKEY as tb1_CHKKEY"
        sSql = sSql & ",tb1.H3021 as tb1_H3021"
        sSql = sSql & ",tb1.H3023 as tb1_H3023"
        sSql = sSql & ",tb1.H3031 as tb1_H3031"
        sSql = sSql & ",tb1.H3033 as tb1_H3033"
        sSql = sSql & ",tb1.H304101 as tb1_H304101"
        sSql = sSql & ",tb1.H304102 as tb1_H304102"
        sSql = sSql & ",tb1.H304103 as tb1_H304103"
        sSql = sSql & ",tb1.H304104 as tb1_H304104"
        sSql = sSql & ",tb1.H304105 as tb1_H304105"
        sSql = sSql & ",tb1.H304106 as tb1_H304106"
        sSql = sSql & ",tb1.H304107 as tb1_H304107"
        sSql = sSql & ",tb1.H304301 as tb1_H304301"
        sSql = sSql & ",tb1.H304302 as tb1_H304302"
        sSql = sSql & ",tb1.H304303 as tb1_H304303"
        sSql = sSql & ",tb1.H304304 as tb1_H304304"
        sSql = sSql & ",tb1.H304305 as tb1_H304305"
        sSql = sSql & ",tb1.H304306 as tb1_H304306"
        sSql = sSql & ",tb1.H304307 as tb1_H304307"
        sSql = sSql & ",tb1.H304401 as tb1_H304401"
        sSql = sSql & ",tb1.H304402 as tb1_H304402"
        sSql = sSql & ",tb1.H304403 as tb1_H304403"
        sSql = sSql & ",tb1.H304404 as tb1_H304404"
        sSql = sSql & ",tb1.H304405 as tb1_H304405"
        sSql = sSql & ",tb1.H304406 as tb1_H304406"
        sSql = sSql & ",tb1.H304407 as tb1_H304407"
        sSql = sSql & ",tb1.H304601 as tb1_H304601"
        sSql = sSql & ",tb1.H304602 as tb1_H304602"
        sSql = sSql & ",tb1.H304603 as tb1_H304603"
        sSql = sSql & ",tb1.H304604 as tb1_H304604"
        sSql = sSql & ",tb1.H304605 as tb1_H304605"
        sSql = sSql & ",tb1.H304606 as tb1_H304606"
        sSql = sSql & ",tb1.H304607 as tb1_H304607"
        sSql = sSql & ",tb1.H304701 as tb1_H304701"
        sSql = sSql & ",tb1.H304702 as tb1_H304702"
        sSql = sSql & ",tb1.H304703 as tb1_H304703"
        sSql = sSql & ",tb1.H304704 as tb1_H304704"
        sSql = sSql & ",tb1.H304705 as tb1_H304705"
        sSql = sSql & ",tb1.H304706 as tb1_H304706"
        sSql = sSql & ",tb1.H304707 as tb1_H304707"
        sSql = sSql & ",tb1.H304801 as tb1_H304801"
        sSql = sSql & ",tb1.H304802 as tb1_H304802"
        sSql = sSql & ",tb1.H304803 as tb1_H304803"
        sSql = sSql & ",tb1.H304804 as tb1_H304804"
        sSql = sSql & ",tb1.H304805 as tb1_H304805"
        sSql = sSql & ",tb1.H304806 as tb1_H304806"
        sSql = sSql & ",tb1.H304807 as tb1_H304807"
        sSql = sSql & ",tb1.H304901 as tb1_H304901"
        sSql = sSql & ",tb1.H304902 as tb1_H304902"
        sSql = sSql & ",tb1.H304903 as tb1_H304903"
        sSql = sSql & ",tb1.H304904 as tb1_H304904"
        sSql = sSql & ",tb1.H304905 as tb1_H304905"
        sSql = sSql & ",tb1.H304906 as tb1_H304906"
        sSql = sSql & ",tb1.H304907 as tb1_H304907"
        sSql = sSql & ",tb1.H3171 as tb1_H3171"
        sSql = sSql & ",tb1.H3173 as tb1_H3173"
        sSql = sSql & ",tb1.H3174 as tb1_H3174"
        sSql = sSql & ",tb1.H3177 as tb1_H3177"
        sSql = sSql & ",tb1.H3178 as tb1_H3178"
        sSql = sSql & ",tb1.H3179 as tb1_H3179"
        sSql = sSql & ",tb1.H3181 as tb1_H3181"
        sSql = sSql & ",tb1.H3183 as tb1_H3183"
        sSql = sSql & ",tb1.H3184 as tb1_H3184"
        sSql = sSql & ",tb1.H3187 as tb1_H3187"
        sSql = sSql & ",tb1.H3188 as tb1_H3188"
        sSql = sSql & ",tb1.H3189 as tb1_H3189"
        sSql = sSql & " from HENY08032 as tb1"
        ' The fiscal year is compared as quoted text, while the prefecture number goes in unquoted
        ' as a number.
        sSql = sSql & "  where tb1.NENDO =  '" & FiscalYear & "' "
        sSql = sSql & " and  tb1.TCD =  " & PrefectureNumber.ToString()
        ''20140610 kokuho kensu sel 0 torikonde time out 対応 start -------------->>>
        sSql = sSql & "  and  ((tb1.HCD =  " & InsurerNumber.ToString()
        ' gikbn1 sets the scope. 0 keeps only InsurerNumber's row, and 1 keeps every insurer whose
        ' 保険者マスタ row has SEL = 1. Any other value matches nothing, so the loop never runs and the
        ' function still returns True. The HCD range 300 to 887 added after this applies in both
        ' modes, so an InsurerNumber outside it updates nothing.
        sSql = sSql & "  and   " & gikbn1.ToString() & " = 0) "
        ' An insurer with no master row makes this subquery NULL, which never equals 1, so in mode
        ' 1 that insurer is left out.
        sSql = sSql & "or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString() & "= 1))"
        ''20140610 kokuho kensu sel 0 tori konde time out 対応 end<<<--------------

        sSql = sSql & "  and  tb1.HCD between 300 and 887 "
        Try
            ' ExecuteSql2 hands back an open reader, and the Finally block disposes it whether the
            ' loop finishes or throws.
            rs = _database.ExecuteSql2(sSql)

            ' When nothing matched, the loop is skipped and the function still returns True.
            If rs.HasRows Then
                ' Read moves one row forward on each pass and returns False after the last row,
                ' which ends the loop.
                While rs.Read
                    ' Each of these four figures is the sum of the same column in HENY08012 and
                    ' HENY08022 for the row's year, prefecture and insurer, fetched through
                    ' Refer2. The stored values are replaced, not added to. Example: 12 in
                    ' HENY08012 and 8 in HENY08022 give H3021 = 20.
                    Dim tH3021 As Decimal = Refer2("HENY08012", "H3021", "NENDO = '" & rs("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rs("tb1_TCD") & " And " & "HCD" & " = " & rs("tb1_HCD"), "") + Refer2("HENY08022", "H3021", "NENDO = '" & rs("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rs("tb1_TCD") & " And " & "HCD" & " = " & rs("tb1_HCD"), "")
                    Dim tH3023 As Decimal = Refer2("HENY08012", "H3023", "NENDO = '" & rs("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rs("tb1_TCD") & " And " & "HCD" & " = " & rs("tb1_HCD"), "") + Refer2("HENY08022", "H3023", "NENDO = '" & rs("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rs("tb1_TCD") & " And " & "HCD" & " = " & rs("tb1_HCD"), "")
                    Dim tH3031 As Decimal = Refer2("HENY08012", "H3031", "NENDO = '" & rs("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rs("tb1_TCD") & " And " & "HCD" & " = " & rs("tb1_HCD"), "") + Refer2("HENY08022", "H3031", "NENDO = '" & rs("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rs("tb1_TCD") & " And " & "HCD" & " = " & rs("tb1_HCD"), "")
                    Dim tH3033 As Decimal = Refer2("HENY08012", "H3033", "NENDO = '" & rs("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rs("tb1_TCD") & " And " & "HCD" & " = " & rs("tb1_HCD"), "") + Refer2("HENY08022", "H3033", "NENDO = '" & rs("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rs("tb1_TCD") & " And " & "HCD" & " = " & rs("tb1_HCD"), "")
                    ' CDec throws on a NULL column, so one empty item in any converted group stops
                    ' the run at this row through the Catch block.
                    Dim t304101 As Decimal = CDec(rs("tb1_H304101"))
                    Dim t304102 As Decimal = CDec(rs("tb1_H304102"))
                    Dim t304103 As Decimal = CDec(rs("tb1_H304103"))
                    Dim t304104 As Decimal = CDec(rs("tb1_H304104"))
                    Dim t304105 As Decimal = CDec(rs("tb1_H304105"))
                    Dim t304106 As Decimal = CDec(rs("tb1_H304106"))
                    Dim t304107 As Decimal = CDec(rs("tb1_H304107"))

                    Dim t304301 As Decimal = CDec(rs("tb1_H304301"))
                    Dim t304302 As Decimal = CDec(rs("tb1_H304302"))
                    Dim t304303 As Decimal = CDec(rs("tb1_H304303"))
                    Dim t304304 As Decimal = CDec(rs("tb1_H304304"))
                    Dim t304305 As Decimal = CDec(rs("tb1_H304305"))
                    Dim t304306 As Decimal = CDec(rs("tb1_H304306"))
                    Dim t304307 As Decimal = CDec(rs("tb1_H304307"))

                    Dim t304401 As Decimal = CDec(rs("tb1_H304401"))
                    Dim t304402 As Decimal = CDec(rs("tb1_H304402"))
                    Dim t304403 As Decimal = CDec(rs("tb1_H304403"))
                    Dim t304404 As Decimal = CDec(rs("tb1_H304404"))
                    Dim t304405 As Decimal = CDec(rs("tb1_H304405"))
                    Dim t304406 As Decimal = CDec(rs("tb1_H304406"))
                    Dim t304407 As Decimal = CDec(rs("tb1_H304407"))

                    Dim t304701 As Decimal = CDec(rs("tb1_H304701"))
                    Dim t304702 As Decimal = CDec(rs("tb1_H304702"))
                    Dim t304703 As Decimal = CDec(rs("tb1_H304703"))
                    Dim t304704 As Decimal = CDec(rs("tb1_H304704"))
                    Dim t304705 As Decimal = CDec(rs("tb1_H304705"))
                    Dim t304706 As Decimal = CDec(rs("tb1_H304706"))
                    Dim t304707 As Decimal = CDec(rs("tb1_H304707"))

                    Dim t304801 As Decimal = CDec(rs("tb1_H304801"))
                    Dim t304802 As Decimal = CDec(rs("tb1_H304802"))
                    Dim t304803 As Decimal = CDec(rs("tb1_H304803"))
                    Dim t304804 As Decimal = CDec(rs("tb1_H304804"))
                    Dim t304805 As Decimal = CDec(rs("tb1_H304805"))
                    Dim t304806 As Decimal = CDec(rs("tb1_H304806"))
                    Dim t304807 As Decimal = CDec(rs("tb1_H304807"))

                    Dim t304901 As Decimal = CDec(rs("tb1_H304901"))
                    Dim t304902 As Decimal = CDec(rs("tb1_H304902"))
                    Dim t304903 As Decimal = CDec(rs("tb1_H304903"))
                    Dim t304904 As Decimal = CDec(rs("tb1_H304904"))
                    Dim t304905 As Decimal = CDec(rs("tb1_H304905"))
                    Dim t304906 As Decimal = CDec(rs("tb1_H304906"))
                    Dim t304907 As Decimal = CDec(rs("tb1_H304907"))

                    ' Each subtotal is the plain sum of its seven items, so items holding 1 to 7
                    ' give t3171 = 28. These three are kept in variables because the grand totals
                    ' H3181, H3183 and H3187 reuse them.
                    Dim t3171 As Decimal = t304101 + t304102 + t304103 + t304104 + t304105 + t304106 + t304107
                    Dim t3173 As Decimal = t304301 + t304302 + t304303 + t304304 + t304305 + t304306 + t304307
                    Dim t3177 As Decimal = t304701 + t304702 + t304703 + t304704 + t304705 + t304706 + t304707

                    ' sSql is rebuilt on every pass, since the select text is no longer needed
                    ' once the reader is open.
                    sSql = "UPDATE HENY08032 SET "
                    ' The key columns are set to the values just read, so the row keeps its year,
                    ' prefecture, insurer, DIV and CHKKEY and only the figures change. Only CHKKEY
                    ' has its single quotes doubled.
                    sSql = sSql & " NENDO =  '" & rs("tb1_NENDO") & "'"
                    sSql = sSql & ",TCD =  " & rs("tb1_TCD")
                    sSql = sSql & ",HCD =  " & rs("tb1_HCD")
                    sSql = sSql & ",DIV =  " & rs("tb1_DIV")
                    sSql = sSql & ",CHKKEY =  '" & rs("tb1_CHKKEY").ToString.Replace("'", "''") & "'"
                    sSql = sSql & ",H3021 =  " & tH3021.ToString
                    sSql = sSql & ",H3023 =  " & tH3023.ToString
                    sSql = sSql & ",H3031 =  " & tH3031.ToString
                    sSql = sSql & ",H3033 =  " & tH3033.ToString
                    sSql = sSql & ",H304101 =  " & t304101.ToString
                    sSql = sSql & ",H304102 =  " & t304102.ToString
                    sSql = sSql & ",H304103 =  " & t304103.ToString
                    sSql = sSql & ",H304104 =  " & t304104.ToString
                    sSql = sSql & ",H304105 =  " & t304105.ToString
                    sSql = sSql & ",H304106 =  " & t304106.ToString
                    sSql = sSql & ",H304107 =  " & t304107.ToString
                    sSql = sSql & ",H304301 =  " & t304301.ToString
                    sSql = sSql & ",H304302 =  " & t304302.ToString
                    sSql = sSql & ",H304303 =  " & t304303.ToString
                    sSql = sSql & ",H304304 =  " & t304304.ToString
                    sSql = sSql & ",H304305 =  " & t304305.ToString
                    sSql = sSql & ",H304306 =  " & t304306.ToString
                    sSql = sSql & ",H304307 =  " & t304307.ToString
                    sSql = sSql & ",H304401 =  " & t304401.ToString
                    sSql = sSql & ",H304402 =  " & t304402.ToString
                    sSql = sSql & ",H304403 =  " & t304403.ToString
                    sSql = sSql & ",H304404 =  " & t304404.ToString
                    sSql = sSql & ",H304405 =  " & t304405.ToString
                    sSql = sSql & ",H304406 =  " & t304406.ToString
                    sSql = sSql & ",H304407 =  " & t304407.ToString
                    ' The H3046xx items are written back exactly as read, without CDec, and no
                    ' subtotal or grand total uses them.
                    sSql = sSql & ",H304601 =  " & rs("tb1_H304601")
                    sSql = sSql & ",H304602 =  " & rs("tb1_H304602")
                    sSql = sSql & ",H304603 =  " & rs("tb1_H304603")
                    sSql = sSql & ",H304604 =  " & rs("tb1_H304604")
                    sSql = sSql & ",H304605 =  " & rs("tb1_H304605")
                    sSql = sSql & ",H304606 =  " & rs("tb1_H304606")
                    sSql = sSql & ",H304607 =  " & rs("tb1_H304607")
                    sSql = sSql & ",H304701 =  " & t304701.ToString
                    sSql = sSql & ",H304702 =  " & t304702.ToString
                    sSql = sSql & ",H304703 =  " & t304703.ToString
                    sSql = sSql & ",H304704 =  " & t304704.ToString
                    sSql = sSql & ",H304705 =  " & t304705.ToString
                    sSql = sSql & ",H304706 =  " & t304706.ToString
                    sSql = sSql & ",H304707 =  " & t304707.ToString
                    sSql = sSql & ",H304801 =  " & t304801.ToString
                    sSql = sSql & ",H304802 =  " & t304802.ToString
                    sSql = sSql & ",H304803 =  " & t304803.ToString
                    sSql = sSql & ",H304804 =  " & t304804.ToString
                    sSql = sSql & ",H304805 =  " & t304805.ToString
                    sSql = sSql & ",H304806 =  " & t304806.ToString
                    sSql = sSql & ",H304807 =  " & t304807.ToString
                    sSql = sSql & ",H304901 =  " & t304901.ToString
                    sSql = sSql & ",H304902 =  " & t304902.ToString
                    sSql = sSql & ",H304903 =  " & t304903.ToString
                    sSql = sSql & ",H304904 =  " & t304904.ToString
                    sSql = sSql & ",H304905 =  " & t304905.ToString
                    sSql = sSql & ",H304906 =  " & t304906.ToString
                    sSql = sSql & ",H304907 =  " & t304907.ToString
                    sSql = sSql & ",H3171 =  " & t3171.ToString
                    sSql = sSql & ",H3173 =  " & t3173.ToString
                    ' H3174, H3178 and H3179 are summed inline from their seven items but not
                    ' kept, since no grand total below uses them.
                    sSql = sSql & ",H3174 =  " & (t304401 + t304402 + t304403 + t304404 + t304405 + t304406 + t304407).ToString
                    sSql = sSql & ",H3177 =  " & t3177.ToString
                    sSql = sSql & ",H3178 =  " & (t304801 + t304802 + t304803 + t304804 + t304805 + t304806 + t304807).ToString
                    sSql = sSql & ",H3179 =  " & (t304901 + t304902 + t304903 + t304904 + t304905 + t304906 + t304907).ToString
                    ' Each grand total adds two source-report sums and one subtotal, with no
                    ' further table lookup. Example: tH3021 20, tH3031 10 and t3171 28 give H3181
                    ' = 58.
                    sSql = sSql & ",H3181 =  " & (tH3021 + tH3031 + t3171).ToString
                    sSql = sSql & ",H3183 =  " & (tH3023 + tH3033 + t3173).ToString
                    ' H3184, H3188 and H3189 keep their stored values. Unlike H3174, H3178 and
                    ' H3179, they are not rebuilt from items.
                    sSql = sSql & ",H3184 =  " & rs("tb1_H3184")
                    ' H3187 uses tH3023 and tH3033, the same two figures that go into H3183, with
                    ' t3177 in place of t3173.
                    sSql = sSql & ",H3187 =  " & (tH3023 + tH3033 + t3177).ToString
                    sSql = sSql & ",H3188 =  " & rs("tb1_H3188")
                    sSql = sSql & ",H3189 =  " & rs("tb1_H3189")
                    ' PKSEQ alone picks the row being rewritten, and the key columns set above are
                    ' not part of the condition.
                    sSql = sSql & " where PKSEQ = " & rs("tb1_PKSEQ") & ";"
                    ' One UPDATE runs per row. If it throws, the loop ends and the remaining rows
                    ' are not processed.
                    Call _database.ExecuteSql(sSql)
                End While
            End If
            rtn = True
        Catch ex As Exception
            ' The method name is prefixed to the message, and the original exception is kept as
            ' InnerException.
            Throw New Exception("H0703更33 " & ex.Message, ex)
        Finally
            ' This runs on success and failure alike, so the reader is released even when an
            ' UPDATE throws mid-loop.
            If rs IsNot Nothing Then
                rs.Dispose()
            End If
        End Try

        ' This is reached only with rtn True, because every failure leaves through the rethrow.
        Return rtn
    End Function

End Class
