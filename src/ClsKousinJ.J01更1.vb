' Recalculates the summary columns of each matching JISY01 row for the current fiscal year and
' prefecture, and writes them back one row at a time. The method reads the candidate rows, looks
' up each row's figures in JISY11, JISY10 and JISY07001C through Refer2 and Refer, then builds and
' runs one UPDATE keyed on PKSEQ. The method depends on the shared FiscalYear, PrefectureNumber
' and InsurerNumber members and on the _database object, which serves both the read and the
' per-row updates.
Imports System.Data.Odbc

Partial Public Class ClsKousinJ
    ''' <summary>
    ''' gikbn1 picks the row scope: 0 keeps only the row for InsurerNumber, 1 keeps every insurer
    ''' whose 保険者マスタ SEL is 1. Any other value matches no rows, so nothing is updated and the method
    ''' still returns True.
    ''' </summary>
    Public Function J01更1(ByVal gikbn1 As Integer) As Boolean
        Dim jReader As OdbcDataReader = Nothing
        J01更1 = False

        ' Every selected column gets a tb1_ prefix. The loop only reads tb1_PKSEQ, tb1_NENDO,
        ' tb1_TCD, tb1_HCD and the four kept columns J0082, J0092, J0122 and J0142.
        Dim sqlKanren As String = "select "
        sqlKanren = sqlKanren & " tb1.PKSEQ as tb1_PKSEQ"
        sqlKanren = sqlKanren & ",tb1.NENDO as tb1_NENDO"
        sqlKanren = sqlKanren & ",tb1.TUKI as tb1_TUKI"
        sqlKanren = sqlKanren & ",tb1.TCD as tb1_TCD"
        sqlKanren = sqlKanren & ",tb1.HCD as tb1_HCD"
        sqlKanren = sqlKanren & ",tb1.DIV as tb1_DIV"
        sqlKanren = sqlKanren & ",tb1.CHKKEY as tb1_CHKKEY"
        sqlKanren = sqlKanren & ",tb1.J0021 as tb1_J0021"
        sqlKanren = sqlKanren & ",tb1.J0031 as tb1_J0031"
        sqlKanren = sqlKanren & ",tb1.J0022 as tb1_J0022"
        sqlKanren = sqlKanren & ",tb1.J0032_A as tb1_J0032_A"
        sqlKanren = sqlKanren & ",tb1.J0023_A as tb1_J0023_A"
        sqlKanren = sqlKanren & ",tb1.J0024 as tb1_J0024"
        sqlKanren = sqlKanren & ",tb1.J0033_A as tb1_J0033_A"
        sqlKanren = sqlKanren & ",tb1.J0034 as tb1_J0034"
        sqlKanren = sqlKanren & ",tb1.J0035_A as tb1_J0035_A"
        sqlKanren = sqlKanren & ",tb1.J0036_A as tb1_J0036_A"
        sqlKanren = sqlKanren & ",tb1.J0101 as tb1_J0101"
        sqlKanren = sqlKanren & ",tb1.J0111 as tb1_J0111"
        sqlKanren = sqlKanren & ",tb1.J0131 as tb1_J0131"
        sqlKanren = sqlKanren & ",tb1.J0134 as tb1_J0134"
        sqlKanren = sqlKanren & ",tb1.J0132 as tb1_J0132"
        sqlKanren = sqlKanren & ",tb1.J0133 as tb1_J0133"
        sqlKanren = sqlKanren & ",tb1.J0136 as tb1_J0136"
        sqlKanren = sqlKanren & ",tb1.J0137 as tb1_J0137"
        sqlKanren = sqlKanren & ",tb1.J0138 as tb1_J0138"
        sqlKanren = sqlKanren & ",tb1.J0139 as tb1_J0139"
        sqlKanren = sqlKanren & ",tb1.J0041_A as tb1_J0041_A"
        sqlKanren = sqlKanren & ",tb1.J0042_A as tb1_J0042_A"
        sqlKanren = sqlKanren & ",tb1.J0043 as tb1_J0043"
        sqlKanren = sqlKanren & ",tb1.J0051 as tb1_J0051"
        sqlKanren = sqlKanren & ",tb1.J0052 as tb1_J0052"
        sqlKanren = sqlKanren & ",tb1.J0053 as tb1_J0053"
        sqlKanren = sqlKanren & ",tb1.J0054 as tb1_J0054"
        sqlKanren = sqlKanren & ",tb1.J0061 as tb1_J0061"
        sqlKanren = sqlKanren & ",tb1.J0062 as tb1_J0062"
        sqlKanren = sqlKanren & ",tb1.J0063 as tb1_J0063"
        sqlKanren = sqlKanren & ",tb1.J0064 as tb1_J0064"
        sqlKanren = sqlKanren & ",tb1.J0065 as tb1_J0065"
        sqlKanren = sqlKanren & ",tb1.J0071 as tb1_J0071"
        sqlKanren = sqlKanren & ",tb1.J0072 as tb1_J0072"
        sqlKanren = sqlKanren & ",tb1.J0073 as tb1_J0073"
        sqlKanren = sqlKanren & ",tb1.J0074 as tb1_J0074"
        sqlKanren = sqlKanren & ",tb1.J0081 as tb1_J0081"
        sqlKanren = sqlKanren & ",tb1.J0082 as tb1_J0082"
        sqlKanren = sqlKanren & ",tb1.J0083 as tb1_J0083"
        sqlKanren = sqlKanren & ",tb1.J0084 as tb1_J0084"
        sqlKanren = sqlKanren & ",tb1.J0091 as tb1_J0091"
        sqlKanren = sqlKanren & ",tb1.J0092 as tb1_J0092"
        sqlKanren = sqlKanren & ",tb1.J0093 as tb1_J0093"
        sqlKanren = sqlKanren & ",tb1.J0094 as tb1_J0094"
        sqlKanren = sqlKanren & ",tb1.J0121 as tb1_J0121"
        sqlKanren = sqlKanren & ",tb1.J0122 as tb1_J0122"
        sqlKanren = sqlKanren & ",tb1.J0123 as tb1_J0123"
        sqlKanren = sqlKanren & ",tb1.J0124 as tb1_J0124"
        sqlKanren = sqlKanren & ",tb1.J0141 as tb1_J0141"
        sqlKanren = sqlKanren & ",tb1.J0142 as tb1_J0142"
        sqlKanren = sqlKanren & ",tb1.J0143 as tb1_J0143"
        sqlKanren = sqlKanren & ",tb1.J0144 as tb1_J0144"
        sqlKanren = sqlKanren & ",tb1.J0160 as tb1_J0160"
        sqlKanren = sqlKanren & ",tb1.J0901 as tb1_J0901"
        sqlKanren = sqlKanren & " from JISY01 as tb1"
        ' FiscalYear is compared as a quoted string, while TCD, HCD and gikbn1 are spliced in as
        ' bare numbers. The insurer-master check is a scalar subquery matched on the row's own TCD
        ' and HCD. HCD is limited to 1 through 299 inclusive.
        sqlKanren = sqlKanren & "  where tb1.NENDO = " & " '" & FiscalYear & "' " & " and " & " tb1.TCD = " & " " & PrefectureNumber.ToString & " " & " and " & " ((tb1.HCD = " & " " & InsurerNumber.ToString & " " & " and " & "  " & gikbn1.ToString & " = " & "0) or ( (select SEL from 保険者マスタ where " & " TCD = tb1.TCD " & " and " & " HCD = tb1.HCD) " & " = 1 " & " and " & "  " & gikbn1.ToString & "= 1))" & " and " & " tb1.HCD between 001 and 299 "
        Try
            jReader = _database.ExecuteSql2(sqlKanren)
            ' An empty result skips the loop and falls through to Return True, so "no matching
            ' rows" is not treated as a failure.
            If jReader.HasRows Then
                While jReader.Read
                    ' These four JISY11 lookups share the row's NENDO, TCD and HCD filter. The
                    ' first passes the expression J0062-J0081 instead of a single column. Each
                    ' result is assigned to a Decimal.
                    Dim JS07_4_1 As Decimal = Refer2("JISY11", "J0062-J0081", "NENDO = '" & jReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & jReader("tb1_TCD") & " And " & "HCD" & " = " & jReader("tb1_HCD"), "")
                    ' J0082, J0092, J0122 and J0142 come from the row itself and are never in the
                    ' SET list, so they survive the update and serve as the fixed second side of
                    ' each comparison.
                    Dim JS08_1 As Decimal = CDec(jReader("tb1_J0082"))
                    Dim JS09_2 As Decimal = Refer2("JISY11", "J0112", "NENDO = '" & jReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & jReader("tb1_TCD") & " And " & "HCD" & " = " & jReader("tb1_HCD"), "")
                    Dim JS09_3 As Decimal = CDec(jReader("tb1_J0092"))
                    Dim JS13_2 As Decimal = Refer2("JISY11", "J0132", "NENDO = '" & jReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & jReader("tb1_TCD") & " And " & "HCD" & " = " & jReader("tb1_HCD"), "")
                    Dim JS13_3 As Decimal = CDec(jReader("tb1_J0122"))
                    Dim JS17_2 As Decimal = Refer2("JISY11", "J0172", "NENDO = '" & jReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & jReader("tb1_TCD") & " And " & "HCD" & " = " & jReader("tb1_HCD"), "")
                    Dim JS17_3 As Decimal = CDec(jReader("tb1_J0142"))

                    ' These are the two grand totals, one over the JISY11-derived side and one
                    ' over the row's own side. They are compared below to fill J0073 and J0074.
                    Dim J0084_170166_2 As Decimal = JS07_4_1 + JS09_2 + JS17_2 + JS13_2
                    Dim J0094_170166_3 As Decimal = JS08_1 + JS09_3 + JS17_3 + JS13_3

                    ' The UPDATE clears most input columns to 0, or to an empty string for
                    ' J0023_A, J0033_A and J0132, before the derived values are set.
                    sqlKanren = "UPDATE JISY01 SET "
                    sqlKanren = sqlKanren & " J0021 =  " & 0
                    sqlKanren = sqlKanren & ",J0031 =  " & 0
                    sqlKanren = sqlKanren & ",J0022 =  " & 0
                    sqlKanren = sqlKanren & ",J0032_A =  " & 0
                    sqlKanren = sqlKanren & ",J0023_A =  " & "''"
                    sqlKanren = sqlKanren & ",J0024 =  " & 0
                    sqlKanren = sqlKanren & ",J0033_A =  " & "''"
                    sqlKanren = sqlKanren & ",J0034 =  " & 0
                    sqlKanren = sqlKanren & ",J0035_A =  " & 0
                    sqlKanren = sqlKanren & ",J0036_A =  " & 0
                    sqlKanren = sqlKanren & ",J0101 =  " & 0
                    sqlKanren = sqlKanren & ",J0111 =  " & 0
                    sqlKanren = sqlKanren & ",J0131 =  " & 0
                    sqlKanren = sqlKanren & ",J0134 =  " & 0
                    sqlKanren = sqlKanren & ",J0132 =  " & "''"
                    sqlKanren = sqlKanren & ",J0133 =  " & 0
                    sqlKanren = sqlKanren & ",J0136 =  " & 0
                    sqlKanren = sqlKanren & ",J0137 =  " & 0
                    sqlKanren = sqlKanren & ",J0138 =  " & 0
                    sqlKanren = sqlKanren & ",J0139 =  " & 0
                    sqlKanren = sqlKanren & ",J0041_A =  " & 0
                    sqlKanren = sqlKanren & ",J0042_A =  " & 0
                    sqlKanren = sqlKanren & ",J0043 =  " & 0
                    sqlKanren = sqlKanren & ",J0051 =  " & 0
                    sqlKanren = sqlKanren & ",J0052 =  " & 0
                    sqlKanren = sqlKanren & ",J0053 =  " & 0
                    sqlKanren = sqlKanren & ",J0054 =  " & 0
                    ' J0061 adds J0533 from JISY10 for DIV 00 (read with Refer2) to J0533 for DIV
                    ' 01 (read with Refer). CDbl makes the + a numeric sum rather than a string
                    ' join.
                    sqlKanren = sqlKanren & ",J0061 =  " & CDbl(Refer2("JISY10", "J0533", "NENDO = '" & jReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & jReader("tb1_TCD") & " And " & "HCD" & " = " & jReader("tb1_HCD") & " And " & "DIV" & " = " & "00", "")) + CDbl(Refer("JISY10", "J0533", "NENDO = '" & jReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & jReader("tb1_TCD") & " And " & "HCD" & " = " & jReader("tb1_HCD") & " And " & "DIV" & " = " & "01", ""))
                    ' J0062 to J0064 copy JISY07001C values for the same NENDO, TCD and HCD. J0063
                    ' uses the expression J5264-J5333.
                    sqlKanren = sqlKanren & ",J0062 =  " & Refer2("JISY07001C", "J5225", "NENDO = '" & jReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & jReader("tb1_TCD") & " And " & "HCD" & " = " & jReader("tb1_HCD"), "")
                    sqlKanren = sqlKanren & ",J0063 =  " & Refer2("JISY07001C", "J5264-J5333", "NENDO = '" & jReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & jReader("tb1_TCD") & " And " & "HCD" & " = " & jReader("tb1_HCD"), "")
                    sqlKanren = sqlKanren & ",J0064 =  " & Refer2("JISY07001C", "J5214", "NENDO = '" & jReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & jReader("tb1_TCD") & " And " & "HCD" & " = " & jReader("tb1_HCD"), "")
                    ' J0065 uses the same two-part DIV 00 and DIV 01 sum as J0061, but over
                    ' JISY10's J0071.
                    sqlKanren = sqlKanren & ",J0065 =  " & CDbl(Refer2("JISY10", "J0071", "NENDO = '" & jReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & jReader("tb1_TCD") & " And " & "HCD" & " = " & jReader("tb1_HCD") & " And " & "DIV" & " = " & "00", "")) + CDbl(Refer("JISY10", "J0071", "NENDO = '" & jReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & jReader("tb1_TCD") & " And " & "HCD" & " = " & jReader("tb1_HCD") & " And " & "DIV" & " = " & "01", ""))
                    ' In VB, + binds tighter than &, so the four values are summed before being
                    ' appended. The result equals J0084_170166_2, and the next line likewise
                    ' equals J0094_170166_3.
                    sqlKanren = sqlKanren & ",J0071 =  " & JS07_4_1 + JS09_2 + JS17_2 + JS13_2
                    sqlKanren = sqlKanren & ",J0072 =  " & JS08_1 + JS09_3 + JS17_3 + JS13_3
                    ' J0073 and J0074 split the gap between the totals by direction, so at most
                    ' one is nonzero. For example, totals of 500 and 320 give J0073 = 180 and
                    ' J0074 = 0. Equal totals give 0 for both.
                    sqlKanren = sqlKanren & ",J0073 =  " & If(J0084_170166_2 > J0094_170166_3, J0084_170166_2 - J0094_170166_3, 0)
                    sqlKanren = sqlKanren & ",J0074 =  " & If(J0094_170166_3 > J0084_170166_2, J0094_170166_3 - J0084_170166_2, 0)
                    ' Each of the four pairs follows the same pattern: the JISY11 value is stored
                    ' as is, and its excess over the kept row value, or the reverse, goes into the
                    ' next two columns. For example, JS07_4_1 = 90 and JS08_1 = 120 give J0083 = 0
                    ' and J0084 = 30.
                    sqlKanren = sqlKanren & ",J0081 =  " & JS07_4_1
                    sqlKanren = sqlKanren & ",J0083 =  " & If(JS07_4_1 > JS08_1, JS07_4_1 - JS08_1, 0)
                    sqlKanren = sqlKanren & ",J0084 =  " & If(JS08_1 > JS07_4_1, JS08_1 - JS07_4_1, 0)
                    sqlKanren = sqlKanren & ",J0091 =  " & JS09_2
                    sqlKanren = sqlKanren & ",J0093 =  " & If(JS09_2 > JS09_3, JS09_2 - JS09_3, 0)
                    sqlKanren = sqlKanren & ",J0094 =  " & If(JS09_3 > JS09_2, JS09_3 - JS09_2, 0)
                    sqlKanren = sqlKanren & ",J0121 =  " & JS13_2
                    sqlKanren = sqlKanren & ",J0123 =  " & If(JS13_2 > JS13_3, JS13_2 - JS13_3, 0)
                    sqlKanren = sqlKanren & ",J0124 =  " & If(JS13_3 > JS13_2, JS13_3 - JS13_2, 0)
                    sqlKanren = sqlKanren & ",J0141 =  " & JS17_2
                    sqlKanren = sqlKanren & ",J0143 =  " & If(JS17_2 > JS17_3, JS17_2 - JS17_3, 0)
                    sqlKanren = sqlKanren & ",J0144 =  " & If(JS17_3 > JS17_2, JS17_3 - JS17_2, 0)
                    sqlKanren = sqlKanren & ",J0160 =  " & 0
                    sqlKanren = sqlKanren & ",J0901 =  " & 0
                    ' PKSEQ from the current reader row targets exactly the record just read. The
                    ' trailing semicolon ends the statement text.
                    sqlKanren += " where PKSEQ = " & jReader("tb1_PKSEQ") & ";"
                    ' The update runs while the reader is still open on the same JISY01 query.
                    ' Each row is therefore written before the next one is read.
                    _database.ExecuteSql(sqlKanren)
                End While
            End If
            ' True is returned only after every matched row has been updated. Any failure leaves
            ' the Try through the Catch instead.
            Return (True)
        Catch ex As Exception
            ' The message is prefixed with the method name, and the original exception is kept as
            ' the inner exception. A failing row can leave earlier rows already updated.
            Throw New Exception("J01更1 " & ex.Message, ex)
        Finally
            ' The reader is disposed on both success and failure. The Nothing check covers a
            ' failure in ExecuteSql2 before a reader was assigned.
            If jReader IsNot Nothing Then jReader.Dispose()
        End Try
    End Function
End Class
