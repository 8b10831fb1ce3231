' Copies one indexed group of columns from two source tables into the work table HENY08WK2, one
' insert per source row. Both methods build the same select, changing only the source table, and
' tag the copied rows with a different DIV value. gIDX picks which numbered column set is read,
' and gikbn1 picks whether a single insurer is copied or every insurer whose SEL is 1 in 保険者マスタ.
' The filter also uses FiscalYear, PrefectureNumber and InsurerNumber from the rest of the class,
' so those must be set before either method is called.
Option Strict Off
Imports System.Data.Odbc
Partial Public Class ClsKousinH

    ''' <summary>
    ''' Reads the matching rows of HENY08012 and inserts each into HENY08WK2 with DIV 01. It returns
    ''' True once the copy ends, including when no row matches; any failure is rethrown, so False is
    ''' never returned.
    ''' </summary>
    Public Function H0703更40A(ByVal gikbn1 As Integer, ByVal gIDX As Integer) As Boolean

        Dim RS1 As OdbcDataReader = Nothing

        Dim blnH0703更40A As Boolean = False
        Dim strSQL As String = "select "
        strSQL &= " tb1.NENDO as tb1_NENDO"
        strSQL &= ",tb1.TUKI as tb1_TUKI"
        strSQL &= ",tb1.TCD as tb1_TCD"
        strSQL &= ",tb1.HCD as tb1_HCD"
        ' gIDX becomes a two-digit suffix added to each column name, so gIDX = 3 reads HGYO403,
        ' H400103 and so on. The aliases stay fixed, so the insert below does not depend on gIDX.
        strSQL &= ",tb1.HGYO4" & gIDX.ToString("d2") & " as tb1_HGYO4"
        strSQL &= ",tb1.CHKKEY as tb1_CHKKEY"
        strSQL &= ",tb1.H4001" & gIDX.ToString("d2") & " as tb1_H4001"
        strSQL &= ",tb1.H4002" & gIDX.ToString("d2") & " as tb1_H4002"
        strSQL &= ",tb1.H4003" & gIDX.ToString("d2") & " as tb1_H4003"
        strSQL &= ",tb1.H4004" & gIDX.ToString("d2") & " as tb1_H4004"
        strSQL &= ",tb1.H4040" & gIDX.ToString("d2") & " as tb1_H4040"
        strSQL &= ",tb1.H4041" & gIDX.ToString("d2") & " as tb1_H4041"
        strSQL &= ",tb1.H4043" & gIDX.ToString("d2") & " as tb1_H4043"
        strSQL &= ",tb1.H4047" & gIDX.ToString("d2") & " as tb1_H4047"
        strSQL &= " from HENY08012 as tb1"
        ' gikbn1 is written into the SQL as a literal. With 0, only the row for InsurerNumber
        ' matches. With 1, every insurer flagged SEL = 1 in 保険者マスタ for the same TCD matches. Any
        ' other value makes both branches false, so nothing is copied. Rows with an empty H4001xx,
        ' or with HCD outside 300 to 887, are skipped.
        strSQL &= "  where tb1.NENDO =  '" & FiscalYear & "'" & _
            "  and  tb1.TCD =  " & PrefectureNumber.ToString() & _
            "  and  ((tb1.HCD =  " & InsurerNumber.ToString() & "  and   " & gikbn1.ToString & " = 0) or " & _
            "( (select SEL from 保険者マスタ where  TCD = tb1.TCD " & _
            " and  HCD = tb1.HCD)  = 1 " & " and   " & gikbn1.ToString & " = 1))" & _
            "  and  tb1.H4001" & gIDX.ToString("00") & " <> ''" & _
            " And tb1.HCD between 300 And 887 "

        Try

            ' The reader stays open while the loop runs, and each row's insert goes through
            ' ExecuteSql as a separate statement.
            RS1 = _database.ExecuteSql2(strSQL)
            Dim strSQL2 As String
            If RS1.HasRows() Then
                ' Read returns False after the last row, which ends the loop. The HasRows check
                ' means an empty result skips straight to success.
                Do Until RS1.Read = False

                    strSQL2 = "insert into HENY08WK2("
                    strSQL2 &= "  NENDO"
                    strSQL2 &= " ,TUKI"
                    strSQL2 &= " ,TCD"
                    strSQL2 &= " ,HCD"
                    strSQL2 &= " ,DIV"
                    strSQL2 &= " ,GYO"
                    strSQL2 &= " ,CHKKEY"

                    strSQL2 &= " ,H0001"
                    strSQL2 &= " ,H0002"
                    strSQL2 &= " ,H0003"
                    strSQL2 &= " ,H0004"
                    strSQL2 &= " ,H0040"
                    strSQL2 &= " ,H0042"
                    strSQL2 &= " ,H0044"
                    strSQL2 &= " ,H0048"
                    strSQL2 &= ")"
                    strSQL2 &= " values("
                    strSQL2 += " '" & SqlText(RS1("tb1_NENDO")) & "'"
                    ' TUKI is read by the select but written as null here.
                    strSQL2 &= ",null"
                    strSQL2 &= "," & RS1("tb1_TCD").ToString()
                    strSQL2 &= "," & RS1("tb1_HCD").ToString()
                    ' DIV 01 marks rows that came from HENY08012. H0703更40B writes 02 instead, so
                    ' the two sources can be told apart in HENY08WK2.
                    strSQL2 &= ",01"
                    ' The indexed HGYO4xx value is stored in GYO, so each copied row keeps its
                    ' line from the chosen column set.
                    strSQL2 += ",'" & SqlText(RS1("tb1_HGYO4")) & "'"
                    strSQL2 += ",'" & SqlText(RS1("tb1_CHKKEY")) & "'"
                    strSQL2 += ",'" & SqlText(RS1("tb1_H4001")) & "'"
                    strSQL2 += ",'" & SqlText(RS1("tb1_H4002")) & "'"
                    strSQL2 += ",'" & SqlText(RS1("tb1_H4003")) & "'"
                    strSQL2 += ",'" & SqlText(RS1("tb1_H4004")) & "'"
                    ' Target columns do not share the source suffixes: H4040 goes to H0040, H4041
                    ' to H0042, H4043 to H0044 and H4047 to H0048. The order of the value list
                    ' must match the column list above.
                    strSQL2 += ",'" & SqlText(RS1("tb1_H4040")) & "'"
                    strSQL2 += ",'" & SqlText(RS1("tb1_H4041")) & "'"
                    strSQL2 += ",'" & SqlText(RS1("tb1_H4043")) & "'"
                    strSQL2 += ",'" & SqlText(RS1("tb1_H4047")) & "'"
                    strSQL2 &= ");"
                    _database.ExecuteSql(strSQL2)
                Loop

            End If
            blnH0703更40A = True
        Catch ex As Exception
            ' The method name is put in front of the message, and the original exception is kept
            ' as InnerException.
            Throw New Exception("H0703更40A " & ex.Message, ex)
        Finally
            ' Disposing in Finally closes the reader whether the copy finished or threw.
            If RS1 IsNot Nothing Then RS1.Dispose()
        End Try

        Return blnH0703更40A
    End Function

    ''' <summary>
    ''' Does the same copy as H0703更40A, but reads HENY08022 and writes DIV 02. Changes to the
    ''' column list or the filter usually need to be made in both methods.
    ''' </summary>
    Public Function H0703更40B(ByVal gikbn1 As Integer, ByVal gIDX As Integer) As Boolean

        Dim RS1 As OdbcDataReader = Nothing

        Dim blnH0703更40B As Boolean = False
        Dim strSQL As String = "select "
        strSQL &= " tb1.NENDO as tb1_NENDO"
        strSQL &= ",tb1.TUKI as tb1_TUKI"
        strSQL &= ",tb1.TCD as tb1_TCD"
        strSQL &= ",tb1.HCD as tb1_HCD"
        strSQL &= ",tb1.HGYO4" & gIDX.ToString("d2") & " as tb1_HGYO4"
        strSQL &= ",tb1.CHKKEY as tb1_CHKKEY"
        strSQL &= ",tb1.H4001" & gIDX.ToString("d2") & " as tb1_H4001"
        strSQL &= ",tb1.H4002" & gIDX.ToString("d2") & " as tb1_H4002"
        strSQL &= ",tb1.H4003" & gIDX.ToString("d2") & " as tb1_H4003"
        strSQL &= ",tb1.H4004" & gIDX.ToString("d2") & " as tb1_H4004"
        strSQL &= ",tb1.H4040" & gIDX.ToString("d2") & " as tb1_H4040"
        strSQL &= ",tb1.H4041" & gIDX.ToString("d2") & " as tb1_H4041"
        strSQL &= ",tb1.H4043" & gIDX.ToString("d2") & " as tb1_H4043"
        strSQL &= ",tb1.H4047" & gIDX.ToString("d2") & " as tb1_H4047"
        ' This source table is the only difference in the select between the two methods.
        strSQL &= " from HENY08022 as tb1"
        strSQL &= "  where tb1.NENDO =  '" & FiscalYear & "'" & _
            "  and  tb1.TCD =  " & PrefectureNumber.ToString() & _
            "  and  ((tb1.HCD =  " & InsurerNumber.ToString() & "  and   " & gikbn1.ToString & " = 0) or " & _
            "( (select SEL from 保険者マスタ where  TCD = tb1.TCD " & _
            " and  HCD = tb1.HCD)  = 1 " & " and   " & gikbn1.ToString & " = 1))" & _
            "  and  tb1.H4001" & gIDX.ToString("00") & " <> ''" & _
            " And tb1.HCD between 300 And 887 "

        Try

            RS1 = _database.ExecuteSql2(strSQL)
            Dim strSQL2 As String
            If RS1.HasRows() Then
                Do Until RS1.Read = False

                    strSQL2 = "insert into HENY08WK2("
                    strSQL2 &= "  NENDO"
                    strSQL2 &= " ,TUKI"
                    strSQL2 &= " ,TCD"
                    strSQL2 &= " ,HCD"
                    strSQL2 &= " ,DIV"
                    strSQL2 &= " ,GYO"
                    strSQL2 &= " ,CHKKEY"

                    strSQL2 &= " ,H0001"
                    strSQL2 &= " ,H0002"
                    strSQL2 &= " ,H0003"
                    strSQL2 &= " ,H0004"
                    strSQL2 &= " ,H0040"
                    strSQL2 &= " ,H0042"
                    strSQL2 &= " ,H0044"
                    strSQL2 &= " ,H0048"
                    strSQL2 &= ")"
                    strSQL2 &= " values("
                    strSQL2 += " '" & SqlText(RS1("tb1_NENDO")) & "'"
                    strSQL2 &= ",null"
                    strSQL2 &= "," & RS1("tb1_TCD").ToString()
                    strSQL2 &= "," & RS1("tb1_HCD").ToString()
                    ' DIV 02 marks rows that came from HENY08022.
                    strSQL2 &= ",02"
                    strSQL2 += ",'" & SqlText(RS1("tb1_HGYO4")) & "'"
                    strSQL2 += ",'" & SqlText(RS1("tb1_CHKKEY")) & "'"
                    strSQL2 += ",'" & SqlText(RS1("tb1_H4001")) & "'"
                    strSQL2 += ",'" & SqlText(RS1("tb1_H4002")) & "'"
                    strSQL2 += ",'" & SqlText(RS1("tb1_H4003")) & "'"
                    strSQL2 += ",'" & SqlText(RS1("tb1_H4004")) & "'"
                    strSQL2 += ",'" & SqlText(RS1("tb1_H4040")) & "'"
                    strSQL2 += ",'" & SqlText(RS1("tb1_H4041")) & "'"
                    strSQL2 += ",'" & SqlText(RS1("tb1_H4043")) & "'"
                    strSQL2 += ",'" & SqlText(RS1("tb1_H4047")) & "'"
                    strSQL2 &= ");"
                    _database.ExecuteSql(strSQL2)
                Loop

            End If
            ' This is reached only after every row has been inserted. An insert that throws leaves
            ' the earlier rows in HENY08WK2.
            blnH0703更40B = True
        Catch ex As Exception
            Throw New Exception("H0703更40B " & ex.Message, ex)
        Finally
            If RS1 IsNot Nothing Then RS1.Dispose()
        End Try

        Return blnH0703更40B
    End Function

End Class
