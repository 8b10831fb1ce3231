' Copies selected rows from two source tables into the work table HENY08WK2, with one insert for
' each row read. H0703更30A reads HENY08012 and tags its copies with DIV 01. H0703更30B reads
' HENY08022 and tags them with DIV 02; apart from that, the two use the same query and column
' mapping. Both use the class members FiscalYear, PrefectureNumber, InsurerNumber and _database,
' and pick one two-digit column group by gIDX.
Imports System.Data.Odbc
Imports System.Web.Hosting.HostingEnvironment
Imports System.Math

Partial Public Class ClsKousinH

    ''' <summary>
    ''' Reads the gIDX column group of HENY08012 for the current year and prefecture and writes each
    ''' matching row to HENY08WK2 as DIV 01. It either returns True or throws, never returns False,
    ''' because every failure is rethrown before r is returned.
    ''' </summary>
    Public Function H0703更30A(ByVal gikbn1 As Integer, ByVal gIDX As Integer) As Boolean
        Dim dr As OdbcDataReader = Nothing
        Dim r As Boolean = False
        Dim sql As String
        Dim sql2 As String

        sql = "select "
        sql += " tb1.NENDO as tb1_NENDO"
        sql += ",tb1.TUKI as tb1_TUKI"
        sql += ",tb1.TCD as tb1_TCD"
        sql += ",tb1.HCD as tb1_HCD"
        ' ToString("d2") pads to at least two digits, so gIDX 5 selects HGYO305 and H300105 and
        ' gIDX 12 selects HGYO312; a value of 100 or more gives three digits and so a different
        ' column name.
        sql += ",tb1.HGYO3" + gIDX.ToString("d2") + " as tb1_HGYO3"
        sql += ",tb1.CHKKEY as tb1_CHKKEY"
        sql += ",tb1.H3001" + gIDX.ToString("d2") + " as tb1_H3001"
        sql += ",tb1.H3002" + gIDX.ToString("d2") + " as tb1_H3002"
        sql += ",tb1.H3003" + gIDX.ToString("d2") + " as tb1_H3003"
        sql += ",tb1.H3004" + gIDX.ToString("d2") + " as tb1_H3004"
        sql += ",tb1.H3040" + gIDX.ToString("d2") + " as tb1_H3040"
        sql += ",tb1.H3041" + gIDX.ToString("d2") + " as tb1_H3041"
        sql += ",tb1.H3043" + gIDX.ToString("d2") + " as tb1_H3043"
        sql += ",tb1.H3047" + gIDX.ToString("d2") + " as tb1_H3047"
        sql += " from HENY08012 as tb1"
        ' gikbn1 sets the insurer scope: 0 keeps only rows whose HCD equals InsurerNumber, 1 keeps
        ' every insurer whose 保険者マスタ row has SEL = 1, and any other value matches no row. Rows
        ' also need a non-empty H3001 column for the group and an HCD from 300 to 887 inclusive.
        ' FiscalYear is compared as a quoted string, while TCD and HCD are compared as numbers.
        sql += "  where tb1.NENDO = " & " '" & FiscalYear & "' " _
            & " and  tb1.TCD =  " & PrefectureNumber.ToString() _
            & "  and  ((tb1.HCD =  " & InsurerNumber.ToString() & "  and   " & gikbn1.ToString() & " = 0) " _
            & "or ( (select SEL from 保険者マスタ where " & " TCD = tb1.TCD " & " and " & " HCD = tb1.HCD) " & " = 1" & "  and   " & gikbn1.ToString() & " = 1)" & ")" _
            & "  and  tb1.H3001" + gIDX.ToString("00") + " <> ''" _
            & " And tb1.HCD between 300 And 887 "

        Try
            dr = _database.ExecuteSql2(sql)
            If dr.HasRows Then
                Do While dr.Read()

                    ' Columns are renamed on insert: H3001 to H3004 go to H0001 to H0004, while
                    ' H3040, H3041, H3043 and H3047 go to H0040, H0042, H0044 and H0048.
                    sql2 = "insert into HENY08WK2("
                    sql2 += "  NENDO"
                    sql2 += " ,TUKI"
                    sql2 += " ,TCD"
                    sql2 += " ,HCD"
                    sql2 += " ,DIV"
                    sql2 += " ,GYO"
                    sql2 += " ,CHKKEY"
                    sql2 += " ,H0001"
                    sql2 += " ,H0002"
                    sql2 += " ,H0003"
                    sql2 += " ,H0004"
                    sql2 += " ,H0040"
                    sql2 += " ,H0042"
                    sql2 += " ,H0044"
                    sql2 += " ,H0048"
                    sql2 += ")"
                    sql2 += " values("
                    ' Text values are wrapped in quotes with embedded single quotes doubled, so a
                    ' value ab'c is written as 'ab''c'.
                    sql2 += " '" & dr("tb1_NENDO").ToString().Replace("'", "''") & "'"
                    ' TUKI is always written as null, whatever the month in the source row.
                    sql2 += ",null"
                    ' TCD and HCD are appended without quotes, so they go in as numeric literals.
                    sql2 += "," & dr("tb1_TCD").ToString
                    sql2 += "," & dr("tb1_HCD").ToString
                    ' The unquoted 01 marks these rows as coming from HENY08012.
                    sql2 += ",01"
                    sql2 += ",'" & dr("tb1_HGYO3").ToString().Replace("'", "''") & "'"
                    sql2 += ",'" & dr("tb1_CHKKEY").ToString().Replace("'", "''") & "'"
                    sql2 += ",'" & dr("tb1_H3001").ToString().Replace("'", "''") & "'"
                    sql2 += ",'" & dr("tb1_H3002").ToString().Replace("'", "''") & "'"
                    sql2 += ",'" & dr("tb1_H3003").ToString().Replace("'", "''") & "'"
                    sql2 += ",'" & dr("tb1_H3004").ToString().Replace("'", "''") & "'"
                    sql2 += ",'" & dr("tb1_H3040").ToString().Replace("'", "''") & "'"
                    sql2 += ",'" & dr("tb1_H3041").ToString().Replace("'", "''") & "'"
                    sql2 += ",'" & dr("tb1_H3043").ToString().Replace("'", "''") & "'"
                    sql2 += ",'" & dr("tb1_H3047").ToString().Replace("'", "''") & "'"
                    sql2 += ");"

                    ' Each row's insert runs at once, while the reader is still open on the
                    ' select.
                    _database.ExecuteSql(sql2)

                Loop
            End If

            ' Reached only after every read row was inserted; an empty result set also gives True.
            r = True

        Catch ex As Exception
            ' A failure in the select, a read or an insert is rethrown with the method name
            ' prepended, and the original is kept as the inner exception.
            Throw New Exception("H0703更30A " + ex.Message, ex)
        Finally
            ' The reader is disposed whether the loop finishes or throws; dr stays Nothing if
            ' ExecuteSql2 itself failed.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try

        Return r
    End Function

    ''' <summary>
    ''' Performs the same selection and copy as H0703更30A, but reads HENY08022 and tags the copied
    ''' rows with DIV 02, so the two sources stay distinct in HENY08WK2.
    ''' </summary>
    Public Function H0703更30B(ByVal gikbn1 As Integer, ByVal gIDX As Integer) As Boolean
        Dim dr As OdbcDataReader = Nothing
        Dim r As Boolean = False
        Dim sql As String
        Dim sql2 As String

        sql = "select "
        sql += " tb1.NENDO as tb1_NENDO"
        sql += ",tb1.TUKI as tb1_TUKI"
        sql += ",tb1.TCD as tb1_TCD"
        sql += ",tb1.HCD as tb1_HCD"
        sql += ",tb1.HGYO3" + gIDX.ToString("d2") + " as tb1_HGYO3"
        sql += ",tb1.CHKKEY as tb1_CHKKEY"
        sql += ",tb1.H3001" + gIDX.ToString("d2") + " as tb1_H3001"
        sql += ",tb1.H3002" + gIDX.ToString("d2") + " as tb1_H3002"
        sql += ",tb1.H3003" + gIDX.ToString("d2") + " as tb1_H3003"
        sql += ",tb1.H3004" + gIDX.ToString("d2") + " as tb1_H3004"
        sql += ",tb1.H3040" + gIDX.ToString("d2") + " as tb1_H3040"
        sql += ",tb1.H3041" + gIDX.ToString("d2") + " as tb1_H3041"
        sql += ",tb1.H3043" + gIDX.ToString("d2") + " as tb1_H3043"
        sql += ",tb1.H3047" + gIDX.ToString("d2") + " as tb1_H3047"
        sql += " from HENY08022 as tb1"
        ' The filter matches H0703更30A's, so with the same gikbn1 and gIDX both methods cover the
        ' same insurers and column group.
        sql += "  where tb1.NENDO = " & " '" & FiscalYear & "' " _
            & " and  tb1.TCD =  " & PrefectureNumber.ToString() _
            & "  and  ((tb1.HCD =  " & InsurerNumber.ToString() & "  and   " & gikbn1.ToString() & " = 0) " _
            & "or ( (select SEL from 保険者マスタ where " & " TCD = tb1.TCD " & " and " & " HCD = tb1.HCD) " & " = 1" & "  and   " & gikbn1.ToString() & " = 1)" & ")" _
            & "  and  tb1.H3001" + gIDX.ToString("00") + " <> ''" _
            & " And tb1.HCD between 300 And 887 "

        Try
            dr = _database.ExecuteSql2(sql)

            If dr.HasRows Then
                Do While dr.Read()

                    sql2 = "insert into HENY08WK2("
                    sql2 += "  NENDO"
                    sql2 += " ,TUKI"
                    sql2 += " ,TCD"
                    sql2 += " ,HCD"
                    sql2 += " ,DIV"
                    sql2 += " ,GYO"
                    sql2 += " ,CHKKEY"
                    sql2 += " ,H0001"
                    sql2 += " ,H0002"
                    sql2 += " ,H0003"
                    sql2 += " ,H0004"
                    sql2 += " ,H0040"
                    sql2 += " ,H0042"
                    sql2 += " ,H0044"
                    sql2 += " ,H0048"
                    sql2 += ")"
                    sql2 += " values("
                    sql2 += " '" & dr("tb1_NENDO").ToString().Replace("'", "''") & "'"
                    sql2 += ",null"
                    sql2 += "," & dr("tb1_TCD").ToString
                    sql2 += "," & dr("tb1_HCD").ToString
                    ' 02 separates rows from HENY08022 from the DIV 01 rows that H0703更30A writes.
                    sql2 += ",02"
                    sql2 += ",'" & dr("tb1_HGYO3").ToString().Replace("'", "''") & "'"
                    sql2 += ",'" & dr("tb1_CHKKEY").ToString().Replace("'", "''") & "'"
                    sql2 += ",'" & dr("tb1_H3001").ToString().Replace("'", "''") & "'"
                    sql2 += ",'" & dr("tb1_H3002").ToString().Replace("'", "''") & "'"
                    sql2 += ",'" & dr("tb1_H3003").ToString().Replace("'", "''") & "'"
                    sql2 += ",'" & dr("tb1_H3004").ToString().Replace("'", "''") & "'"
                    sql2 += ",'" & dr("tb1_H3040").ToString().Replace("'", "''") & "'"
                    sql2 += ",'" & dr("tb1_H3041").ToString().Replace("'", "''") & "'"
                    sql2 += ",'" & dr("tb1_H3043").ToString().Replace("'", "''") & "'"
                    sql2 += ",'" & dr("tb1_H3047").ToString().Replace("'", "''") & "'"
                    sql2 += ");"

                    _database.ExecuteSql(sql2)

                Loop
            End If

            r = True

        Catch ex As Exception
            Throw New Exception("H0703更30B " + ex.Message, ex)
        Finally
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try

        Return r
    End Function

End Class
