' Refreshes the summary columns of JISK042B rows for the current FiscalYear and PrefectureNumber
' from matching rows in JISY012 and JISY21. A single select picks the target rows. For each row,
' Refer2 lookups keyed by that row's NENDO, TCD and HCD supply the values. One UPDATE per row then
' writes them back, addressed by PKSEQ. The shared _database object runs both the select and the
' updates.
Option Explicit On

Partial Public Class ClsKousinJ

    ''' <summary>
    ''' gikbn1 picks the scope: 0 limits the run to InsurerNumber, 1 covers every insurer whose
    ''' 保険者マスタ SEL is 1. The function returns True on completion and otherwise throws.
    ''' </summary>
    Public Function JK45B更(ByVal gikbn1 As Integer) As Boolean
        Dim tb1 As Odbc.OdbcDataReader
        tb1 = Nothing
        JK45B更 = False
        Dim strSQL As String
        Dim danin As Decimal
        Dim jiritueijyu As Decimal
        Dim kazeijyu As Decimal
        Dim hiyouiryou As Decimal
        Dim strSQL2 As String
        strSQL = "select "
        strSQL &= " tb1.PKSEQ as tb1_PKSEQ"
        strSQL &= ",tb1.NENDO as tb1_NENDO"
        strSQL &= ",tb1.TUKI as tb1_TUKI"
        strSQL &= ",tb1.TCD as tb1_TCD"
        strSQL &= ",tb1.HCD as tb1_HCD"
        strSQL &= ",tb1.DIV as tb1_DIV"
        strSQL &= ",tb1.CHKKEY as tb1_CHKKEY"
        strSQL &= ",tb1.J0011 as tb1_J0011"
        strSQL &= ",tb1.J0012 as tb1_J0012"
        strSQL &= ",tb1.J0021 as tb1_J0021"
        strSQL &= ",tb1.J0022 as tb1_J0022"
        strSQL &= ",tb1.J0031 as tb1_J0031"
        strSQL &= ",tb1.J0032 as tb1_J0032"
        strSQL &= ",tb1.J0041 as tb1_J0041"
        strSQL &= ",tb1.J0042 as tb1_J0042"
        strSQL &= ",tb1.J0051 as tb1_J0051"
        strSQL &= ",tb1.J0052 as tb1_J0052"
        strSQL &= ",tb1.J0061 as tb1_J0061"
        strSQL &= ",tb1.J0062 as tb1_J0062"
        strSQL &= ",tb1.J0071 as tb1_J0071"
        strSQL &= ",tb1.J0072 as tb1_J0072"
        strSQL &= ",tb1.J0091 as tb1_J0091"
        strSQL &= ",tb1.J0092 as tb1_J0092"
        strSQL &= ",tb1.SEL as tb1_SEL"
        strSQL &= ",tb1.CDATE as tb1_CDATE"
        strSQL &= " from JISK042B as tb1"
        ' gikbn1 is compared as a literal inside the SQL, so the OR selects one branch. With
        ' gikbn1 = 1, the clause becomes "1 = 1" and only the SEL test matters. Any value other
        ' than 0 or 1 matches no rows. HCD is always restricted to 300–887.
        strSQL &= "  where tb1.NENDO =  '" & FiscalYear & "' " & " and " & " tb1.TCD =  " & PrefectureNumber.ToString & "  and " & " ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0) or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD " & " and " & " HCD = tb1.HCD)  = 1 " & " and   " & gikbn1.ToString & "= 1)) " & " and " & " tb1.HCD between 300 and 887 "
        Try
            tb1 = _database.ExecuteSql2(strSQL)
            If tb1.HasRows Then
                While tb1.Read
                    ' The column argument is the expression J0061+J0065, so danin is a sum. It is
                    ' written to both J0011 and J0031.
                    danin = Refer2("JISY012", "J0061+J0065", "NENDO = '" & tb1.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & tb1.Item("tb1_TCD") & " And " & "HCD" & " = " & tb1.Item("tb1_HCD"), "")
                    ' Each Refer2 call repeats the same NENDO/TCD/HCD filter built from the
                    ' current reader row. NENDO is quoted, while TCD and HCD are inserted
                    ' unquoted.
                    jiritueijyu = Refer2("JISY012", "J0062", "NENDO = '" & tb1.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & tb1.Item("tb1_TCD") & " And " & "HCD" & " = " & tb1.Item("tb1_HCD"), "")
                    kazeijyu = Refer2("JISY012", "J0064", "NENDO = '" & tb1.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & tb1.Item("tb1_TCD") & " And " & "HCD" & " = " & tb1.Item("tb1_HCD"), "")
                    hiyouiryou = Refer2("JISY012", "J0063", "NENDO = '" & tb1.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & tb1.Item("tb1_TCD") & " And " & "HCD" & " = " & tb1.Item("tb1_HCD"), "")
                    strSQL2 = "UPDATE JISK042B SET "
                    strSQL2 &= " J0011 =  " & danin
                    strSQL2 &= ",J0012 =  " & Refer2("JISY012", "J0081", "NENDO = '" & tb1.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & tb1.Item("tb1_TCD") & " And " & "HCD" & " = " & tb1.Item("tb1_HCD"), "")
                    strSQL2 &= ",J0021 =  " & jiritueijyu
                    strSQL2 &= ",J0022 =  " & Refer2("JISY012", "J0091", "NENDO = '" & tb1.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & tb1.Item("tb1_TCD") & " And " & "HCD" & " = " & tb1.Item("tb1_HCD"), "")
                    strSQL2 &= ",J0031 =  " & danin
                    ' JISY21 values are scaled by 1000 before storing. For example, a J0051 of 12
                    ' is written to J0032 as 12000.
                    strSQL2 &= ",J0032 =  " & Refer2("JISY21", "J0051", "NENDO = '" & tb1.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & tb1.Item("tb1_TCD") & " And " & "HCD" & " = " & tb1.Item("tb1_HCD"), "") * 1000
                    strSQL2 &= ",J0041 =  " & jiritueijyu
                    strSQL2 &= ",J0042 =  " & Refer2("JISY21", "J0052", "NENDO = '" & tb1.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & tb1.Item("tb1_TCD") & " And " & "HCD" & " = " & tb1.Item("tb1_HCD"), "") * 1000
                    strSQL2 &= ",J0051 =  " & kazeijyu
                    strSQL2 &= ",J0052 =  " & Refer2("JISY012", "J0121", "NENDO = '" & tb1.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & tb1.Item("tb1_TCD") & " And " & "HCD" & " = " & tb1.Item("tb1_HCD"), "")
                    ' J0061 is not assigned, so its existing value is kept. J0062 takes the scaled
                    ' JISY21.J0053.
                    strSQL2 &= ",J0062 =  " & Refer2("JISY21", "J0053", "NENDO = '" & tb1.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & tb1.Item("tb1_TCD") & " And " & "HCD" & " = " & tb1.Item("tb1_HCD"), "") * 1000
                    strSQL2 &= ",J0071 =  " & hiyouiryou
                    strSQL2 &= ",J0072 =  " & Refer2("JISY012", "J0141", "NENDO = '" & tb1.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & tb1.Item("tb1_TCD") & " And " & "HCD" & " = " & tb1.Item("tb1_HCD"), "")
                    strSQL2 &= ",J0092 =  " & Refer2("JISY21", "J0054", "NENDO = '" & tb1.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & tb1.Item("tb1_TCD") & " And " & "HCD" & " = " & tb1.Item("tb1_HCD"), "") * 1000
                    ' PKSEQ addresses exactly the row just read. Each row's update is sent as its
                    ' own statement, one per loop pass.
                    strSQL2 += " where PKSEQ = " & tb1.Item("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(strSQL2)
                End While
            End If
            ' This is reached even when the select returned no rows, so an empty selection still
            ' reports success.
            JK45B更 = True
        Catch ex As Exception
            ' The function name is prefixed to the message, and the original exception is kept as
            ' the inner exception for callers.
            Throw New Exception("JK45B更 " & ex.Message, ex)
        Finally
            ' The reader is released on both the success and failure paths. The Nothing check
            ' covers a failure inside ExecuteSql2 before any reader was assigned.
            If tb1 IsNot Nothing Then
                tb1.Dispose()
            End If
        End Try
    End Function
End Class
