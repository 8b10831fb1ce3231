' Recomputes derived amount and share columns of HENY12公 for one fiscal year and prefecture. For
' each matching row with HCD 999, it reads source amounts through Refer2 from HENY11公 and
' HENY08002公, keyed by that row's NENDO, TCD and HCD. Each amount gets a 32% or 40% share, rounded
' down to whole units, and the amounts, shares and totals are written back to the same row by
' PKSEQ. Any failure is rethrown with the method name prefixed, and the reader is disposed in
' every case.
Imports System.Data.Odbc

Partial Public Class ClsKousinH
    ''' -----------------------------------------------------------------------
    ''' <summary>
    ''' H11公集2 データ更新
    ''' </summary>
    ''' <returns>True:更新完了</returns>
    ''' -----------------------------------------------------------------------
    Public Function H11公集2() As Boolean
        Dim dr As OdbcDataReader = Nothing
        Dim RtnFlg As Boolean = False
        Dim NewSqlStr As String

        Dim Sql As String
        Sql = "select "
        Sql &= " tb1.PKSEQ as tb1_PKSEQ"
        Sql &= ",tb1.NENDO as tb1_NENDO"
        Sql &= ",tb1.TUKI as tb1_TUKI"
        Sql &= ",tb1.TCD as tb1_TCD"
        Sql &= ",tb1.HCD as tb1_HCD"
        Sql &= ",tb1.DIV as tb1_DIV"
        Sql &= ",tb1.CHKKEY as tb1_CHKKEY"
        Sql &= ",tb1.H0011 as tb1_H0011"
        Sql &= ",tb1.H0021 as tb1_H0021"
        Sql &= ",tb1.H0031 as tb1_H0031"
        Sql &= ",tb1.H0041 as tb1_H0041"
        Sql &= ",tb1.H0042 as tb1_H0042"
        Sql &= ",tb1.H0051 as tb1_H0051"
        Sql &= ",tb1.H0052 as tb1_H0052"
        Sql &= ",tb1.H0061 as tb1_H0061"
        Sql &= ",tb1.H0062 as tb1_H0062"
        Sql &= ",tb1.H0091 as tb1_H0091"
        Sql &= ",tb1.H0092 as tb1_H0092"
        Sql &= ",tb1.H0121 as tb1_H0121"
        Sql &= ",tb1.H0122 as tb1_H0122"
        Sql &= ",tb1.H0131 as tb1_H0131"
        Sql &= ",tb1.H0132 as tb1_H0132"
        Sql &= ",tb1.H0141 as tb1_H0141"
        Sql &= ",tb1.H0142 as tb1_H0142"
        Sql &= ",tb1.H0151 as tb1_H0151"
        Sql &= ",tb1.H0152 as tb1_H0152"
        Sql &= ",tb1.H0171 as tb1_H0171"
        Sql &= ",tb1.H0172 as tb1_H0172"
        Sql &= ",tb1.H0301 as tb1_H0301"
        Sql &= ",tb1.H0302 as tb1_H0302"
        Sql &= ",tb1.SEL as tb1_SEL"
        Sql &= ",tb1.CDATE as tb1_CDATE"
        Sql &= " from HENY12公 as tb1"
        ' NENDO is compared as a quoted string, while TCD and HCD are compared as bare numbers.
        Sql &= "  where tb1.NENDO =  '" & FiscalYear & "' "
        Sql &= " and  tb1.TCD =  " & PrefectureNumber.ToString() & ""
        Sql &= " and  tb1.HCD = 999 "

        Try
            dr = _database.ExecuteSql2(Sql)
            ' If no rows match, no update is issued and the function still returns True.
            If dr.HasRows = True Then
                While dr.Read()
                    ' The base amount combines five lookups: H0535 minus H5303, plus H5313, minus
                    ' H5293, minus H0082. All five use the current row's NENDO, TCD and HCD.
                    Dim baseAmount As Decimal = Refer2("HENY11公", "H0535", "NENDO = " & "'" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "") _
                        - Refer2("HENY08002公", "H5303", "NENDO = " & "'" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "") _
                        + Refer2("HENY08002公", "H5313", "NENDO = " & "'" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "") _
                        - Refer2("HENY08002公", "H5293", "NENDO = " & "'" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "") _
                        - Refer2("HENY11公", "H0082", "NENDO = " & "'" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim h0073Amount As Decimal = Refer2("HENY11公", "H0073", "NENDO = " & "'" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim h5211Amount As Decimal = Refer2("HENY08002公", "H5211", "NENDO = " & "'" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim h5272Amount As Decimal = Refer2("HENY08002公", "H5272", "NENDO = " & "'" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    ' The column argument here is the text H5241-H5321, and it is passed to Refer2
                    ' as given. The same pattern appears on the next line.
                    Dim h5241Amount As Decimal = Refer2("HENY08002公", "H5241-H5321", "NENDO = " & "'" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim h5252Amount As Decimal = Refer2("HENY08002公", "H5252-H5322", "NENDO = " & "'" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim h0561Amount As Decimal = Refer2("HENY11公", "H0561", "NENDO = " & "'" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")

                    ' Each share is taken from its own amount and rounded down to 0 decimals. For
                    ' example, 1001 × 32 / 100 = 320.32, which becomes 320.
                    Dim baseShare As Decimal = _commonHelper.Round(baseAmount * 32 / 100, 0, enmRoundType.ROUND_DOWN)
                    ' This is the only amount given a 40% rate. For example, 1001 × 40 / 100 =
                    ' 400.4, which becomes 400.
                    Dim h0073Share As Decimal = _commonHelper.Round(h0073Amount * 40 / 100, 0, enmRoundType.ROUND_DOWN)
                    Dim h5211Share As Decimal = _commonHelper.Round(h5211Amount * 32 / 100, 0, enmRoundType.ROUND_DOWN)
                    Dim h5272Share As Decimal = _commonHelper.Round(h5272Amount * 32 / 100, 0, enmRoundType.ROUND_DOWN)
                    ' The subtotals add shares that were already rounded, so they can be smaller
                    ' than the share of the summed amount. For example, amounts 3 and 3 each give
                    ' a share of 0 (0.96 rounded down), so the subtotal is 0. The share of the
                    ' total 6 would be 1, since 1.92 rounds down to 1.
                    Dim shareSumA As Decimal = h5211Share + h5272Share
                    Dim h5241Share As Decimal = _commonHelper.Round(h5241Amount * 32 / 100, 0, enmRoundType.ROUND_DOWN)
                    Dim h5252Share As Decimal = _commonHelper.Round(h5252Amount * 32 / 100, 0, enmRoundType.ROUND_DOWN)
                    Dim shareSumB As Decimal = h5241Share + h5252Share
                    ' share32Total gathers every 32% share except the H0561 share, which is
                    ' written only to H0302.
                    Dim share32Total As Decimal = baseShare + shareSumB + shareSumA
                    Dim share40Total As Decimal = h0073Share

                    NewSqlStr = "UPDATE HENY12公 SET "
                    NewSqlStr &= " H0011 =  " & share32Total
                    NewSqlStr &= ",H0021 =  " & share40Total
                    ' In VB, + binds tighter than &, so the two totals are added before being
                    ' appended to the SQL text. The same holds for the other summed columns.
                    NewSqlStr &= ",H0031 =  " & share32Total + share40Total
                    NewSqlStr &= ",H0041 =  " & baseAmount
                    NewSqlStr &= ",H0042 =  " & baseShare
                    NewSqlStr &= ",H0051 =  " & h0073Amount
                    NewSqlStr &= ",H0052 =  " & h0073Share
                    NewSqlStr &= ",H0061 =  " & baseAmount + h0073Amount
                    NewSqlStr &= ",H0062 =  " & baseShare + h0073Share
                    NewSqlStr &= ",H0091 =  " & h5211Amount
                    NewSqlStr &= ",H0092 =  " & h5211Share
                    NewSqlStr &= ",H0121 =  " & h5272Amount
                    NewSqlStr &= ",H0122 =  " & h5272Share
                    NewSqlStr &= ",H0131 =  " & h5211Amount + h5272Amount
                    ' H0132 receives the sum of the two rounded shares, not a share of the H0131
                    ' total.
                    NewSqlStr &= ",H0132 =  " & shareSumA
                    NewSqlStr &= ",H0141 =  " & h5241Amount
                    NewSqlStr &= ",H0142 =  " & h5241Share
                    NewSqlStr &= ",H0151 =  " & h5241Amount + h5252Amount
                    NewSqlStr &= ",H0152 =  " & shareSumB
                    NewSqlStr &= ",H0171 =  " & h5252Amount
                    NewSqlStr &= ",H0172 =  " & h5252Share
                    NewSqlStr &= ",H0301 =  " & h0561Amount
                    ' This share is computed inline and added to no total.
                    NewSqlStr &= ",H0302 =  " & _commonHelper.Round(h0561Amount * 32 / 100, 0, enmRoundType.ROUND_DOWN)
                    ' Each update targets only the row being read, through its PKSEQ. One
                    ' statement is executed per row while the reader is still open.
                    NewSqlStr += " where PKSEQ = " & dr("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(NewSqlStr)
                End While
            End If
            RtnFlg = True
        Catch ex As Exception
            ' The original exception is kept as InnerException, so callers see which update
            ' routine failed.
            Throw New Exception("H11公集2 " & ex.Message, ex)
        Finally
            ' dr stays Nothing if ExecuteSql2 throws, so it is checked before disposal.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try
        ' The function returns True only when every row was processed without an exception.
        ' Otherwise it throws, so a False result is never returned.
        H11公集2 = RtnFlg
    End Function

End Class
