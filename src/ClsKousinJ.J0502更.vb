' Recomputes derived amount columns of JISY062 for one fiscal year and prefecture. It works row by
' row, from figures held in JISKT22, JISKT02 and the row itself. J0502更 selects the target rows,
' then calls Refer2 once per figure it needs, keyed on the row's NENDO, TCD and HCD. It writes the
' results back with one UPDATE per row through _database, matched on PKSEQ. FiscalYear,
' PrefectureNumber and InsurerNumber are members of the class that must be set before the call,
' because they filter the selection.
Partial Public Class ClsKousinJ
    '更新用クラス


    Public Function J0502更(gikbn1 As Integer) As Boolean
        ' Declared outside the Try so the Finally block can dispose the reader even when the query
        ' itself throws.
        Dim dr As Odbc.OdbcDataReader = Nothing
        ' The function either returns True after every selected row is updated or throws, so this
        ' False is never seen by a caller.
        J0502更 = False
        Dim strsql As String
        strsql = "select "
        strsql &= " tb1.PKSEQ as tb1_PKSEQ"
        strsql &= ",tb1.NENDO as tb1_NENDO"
        strsql &= ",tb1.TUKI as tb1_TUKI"
        strsql &= ",tb1.TCD as tb1_TCD"
        strsql &= ",tb1.HCD as tb1_HCD"
        strsql &= ",tb1.DIV as tb1_DIV"
        strsql &= ",tb1.CHKKEY as tb1_CHKKEY"
        strsql &= ",tb1.J0011 as tb1_J0011"
        strsql &= ",tb1.J0012 as tb1_J0012"
        strsql &= ",tb1.J0013 as tb1_J0013"
        strsql &= ",tb1.J0016 as tb1_J0016"
        strsql &= ",tb1.J0021 as tb1_J0021"
        strsql &= ",tb1.J0022 as tb1_J0022"
        strsql &= ",tb1.J0023 as tb1_J0023"
        strsql &= ",tb1.J0026 as tb1_J0026"
        strsql &= ",tb1.J0032 as tb1_J0032"
        strsql &= ",tb1.J0042 as tb1_J0042"
        strsql &= ",tb1.J0051 as tb1_J0051"
        strsql &= ",tb1.J0052 as tb1_J0052"
        strsql &= ",tb1.J0053 as tb1_J0053"
        strsql &= ",tb1.J0056 as tb1_J0056"
        strsql &= ",tb1.J0061 as tb1_J0061"
        strsql &= ",tb1.J0062 as tb1_J0062"
        strsql &= ",tb1.J0063 as tb1_J0063"
        strsql &= ",tb1.J0066 as tb1_J0066"
        strsql &= ",tb1.J0071 as tb1_J0071"
        strsql &= ",tb1.J0072 as tb1_J0072"
        strsql &= ",tb1.J0073 as tb1_J0073"
        strsql &= ",tb1.J0076 as tb1_J0076"
        strsql &= ",tb1.J0081 as tb1_J0081"
        strsql &= ",tb1.J0082 as tb1_J0082"
        strsql &= ",tb1.J0083 as tb1_J0083"
        strsql &= ",tb1.J0086 as tb1_J0086"
        strsql &= ",tb1.J0091 as tb1_J0091"
        strsql &= ",tb1.J0092 as tb1_J0092"
        strsql &= ",tb1.J0093 as tb1_J0093"
        strsql &= ",tb1.J0096 as tb1_J0096"
        strsql &= ",tb1.J0101 as tb1_J0101"
        strsql &= ",tb1.J0102 as tb1_J0102"
        strsql &= ",tb1.J0103 as tb1_J0103"
        strsql &= ",tb1.J0106 as tb1_J0106"
        ' Every SELECTed column is aliased with a tb1_ prefix, and the loop below reads the fields
        ' by those aliases.
        strsql &= " from JISY062 as tb1"
        strsql &= "  where"
        strsql &= " tb1.NENDO =  " & "'" & FiscalYear & "'"
        strsql &= " " & " and " & " "
        strsql &= "tb1.TCD =  " & PrefectureNumber.ToString
        strsql &= " " & " and " & " "
        ' gikbn1 picks the insurer filter: 0 keeps only rows whose HCD equals InsurerNumber, while
        ' 1 keeps rows whose HCD has SEL = 1 in 保険者マスタ for the same TCD. Any other value matches
        ' neither branch and selects no rows.
        strsql &= "((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0) or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1))"
        strsql &= " " & " and " & " "
        ' This range applies on top of either insurer branch, so an InsurerNumber outside 300 to
        ' 887 yields no rows.
        strsql &= "tb1.HCD between 300 and 887"
        strsql &= " " & " and " & " "
        strsql &= "tb1.DIV = 00 "
        Dim UPstrsql As String
        Try
            dr = _database.ExecuteSql2(strsql)
            ' With no matching rows the loop is skipped and the function still returns True.
            If (dr.HasRows() = True) Then
                Do While dr.Read = True
                    ' Each Refer2 call gets a column expression such as J0014+J0024 and a WHERE
                    ' condition built from the current row's NENDO, TCD and HCD. The lookup always
                    ' targets the same year, prefecture and insurer as the JISY062 row being
                    ' updated.
                    Dim ws0100 As Decimal = Refer2("JISKT22", "J0012", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim ws0200 As Decimal = Refer2("JISKT02", "J0061", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim ws0001_0002 As Decimal = Refer2("JISKT22", "J0014+J0024", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim ws0005_0006 As Decimal = Refer2("JISKT22", "J0017+J0027", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim ws0012_0013 As Decimal = Refer2("JISKT22", "J0052+J0072", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim ws0200_0201 As Decimal = Refer2("JISKT02", "J0071+J0091", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim ws0012_0015 As Decimal = Refer2("JISKT22", "J0054+J0074", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim ws0012_0017 As Decimal = Refer2("JISKT22", "J0057+J0077", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    ' These values come from the row as read, before the UPDATE below. J0071,
                    ' J0076, J0081, J0086, J0091, J0096, J0101 and J0106 are never rewritten, so
                    ' they act as fixed inputs.
                    Dim ws0200_0202 As Decimal = dr("tb1_J0071")
                    Dim ws0200_0203_0204 As Decimal = Refer2("JISKT02", "J0063+J0064", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim ws0200_0205 As Decimal = dr("tb1_J0076")
                    Dim ws0200_0208 As Decimal = dr("tb1_J0081")
                    Dim ws0200_0203_0209 As Decimal = Refer2("JISKT02", "J0073+J0074+J0093+J0094", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim ws0200_0209 As Decimal = dr("tb1_J0086")
                    Dim ws0200_0210 As Decimal = dr("tb1_J0091")
                    Dim ws0200_0213 As Decimal = Refer2("JISKT02", "J0065", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim ws0200_0214 As Decimal = dr("tb1_J0096")
                    Dim ws0200_0217 As Decimal = dr("tb1_J0101")
                    Dim ws0200_0218_0219 As Decimal = Refer2("JISKT02", "J0075+J0095", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim ws0200_0220 As Decimal = dr("tb1_J0106")
                    ' Example: J0091 = 100, JISKT02.J0065 = 30 and J0096 = 20 give J0093 = 50.
                    ' J0053 then becomes (J0014+J0024) minus 50.
                    Dim ws0200_0211_0214_0220 As Decimal = ws0200_0210 - ws0200_0213 - ws0200_0214
                    ' This result is stored in J0103 and is also subtracted from J0054+J0074 to
                    ' give J0063.
                    Dim ws0200_0218_0220 As Decimal = ws0200_0217 - ws0200_0218_0219 - ws0200_0220
                    UPstrsql = "UPDATE JISY062 SET "
                    UPstrsql &= " J0011 =  " & ws0100
                    UPstrsql &= ",J0012 =  " & ws0200
                    UPstrsql &= ",J0013 =  " & ws0001_0002
                    UPstrsql &= ",J0016 =  " & ws0005_0006
                    UPstrsql &= ",J0021 =  " & ws0012_0013
                    UPstrsql &= ",J0022 =  " & ws0200_0201
                    UPstrsql &= ",J0023 =  " & ws0012_0015
                    UPstrsql &= ",J0026 =  " & ws0012_0017
                    UPstrsql &= ",J0032 =  " & Refer2("JISKT02", "J0062", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    UPstrsql &= ",J0042 =  " & Refer2("JISKT02", "J0072+J0092", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    ' In VB subtraction binds tighter than &, so each difference is computed first
                    ' and then appended as a number.
                    UPstrsql &= ",J0051 =  " & ws0100 - ws0200_0210
                    UPstrsql &= ",J0052 =  " & ws0200 - ws0200_0213
                    UPstrsql &= ",J0053 =  " & ws0001_0002 - ws0200_0211_0214_0220
                    UPstrsql &= ",J0056 =  " & ws0005_0006 - ws0200_0214
                    UPstrsql &= ",J0061 =  " & ws0012_0013 - ws0200_0217
                    UPstrsql &= ",J0062 =  " & ws0200_0201 - ws0200_0218_0219
                    UPstrsql &= ",J0063 =  " & ws0012_0015 - ws0200_0218_0220
                    UPstrsql &= ",J0066 =  " & ws0012_0017 - ws0200_0220
                    UPstrsql &= ",J0072 =  " & ws0200_0203_0204
                    ' J0073 is J0071 minus JISKT02's J0063+J0064 minus J0076. For example, 500 −
                    ' 120 − 80 = 300.
                    UPstrsql &= ",J0073 =  " & ws0200_0202 - ws0200_0203_0204 - ws0200_0205
                    UPstrsql &= ",J0082 =  " & ws0200_0203_0209
                    UPstrsql &= ",J0083 =  " & ws0200_0208 - ws0200_0203_0209 - ws0200_0209
                    UPstrsql &= ",J0092 =  " & ws0200_0213
                    UPstrsql &= ",J0093 =  " & ws0200_0211_0214_0220
                    UPstrsql &= ",J0102 =  " & ws0200_0218_0219
                    UPstrsql &= ",J0103 =  " & ws0200_0218_0220
                    ' PKSEQ targets exactly the row currently held by the reader, so each selected
                    ' row receives its own recomputed values.
                    UPstrsql += " where PKSEQ = " & dr("tb1_PKSEQ") & ";"
                    ' Updates run while the reader is still open, one statement per row; a failure
                    ' here stops the loop, and rows already updated stay updated.
                    _database.ExecuteSql(UPstrsql)
                Loop
            End If
            J0502更 = True
        Catch ex As Exception
            ' The message is prefixed with the function name and the original exception is kept as
            ' InnerException for tracing.
            Throw New Exception("J0502更 " & ex.Message, ex)
        Finally
            ' The reader is disposed on both success and failure, including when ExecuteSql2 never
            ' assigned it.
            If dr IsNot Nothing Then dr.Dispose()
        End Try
    End Function
End Class
