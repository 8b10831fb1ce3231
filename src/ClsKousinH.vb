' Recalculates derived totals and difference columns in table HENY012 over an ODBC connection held
' in _database. A caller either passes an existing connection to the constructor or calls one of
' the Open overloads before calling H0102更, and calls Close afterwards. gBack decides which
' database class Open creates and whether Close disposes it. H0102更 reads the matching HENY012
' rows and, for each row read, runs an UPDATE keyed by that row's PKSEQ. Each update combines the
' row's own amounts with values fetched through Refer2 from HENY111, HENY112 and HENY08032.
Partial Public Class ClsKousinH
    Public YearMonth As Date
    Public Division As Integer
    Public Category As Integer
    Dim _checkKey As String
    Dim _commonHelper As New ClsCommon
    ''' <summary>
    ''' Only takes effect if it is set before Open runs; Open reads it when creating the database,
    ''' and Close reads it when deciding whether to dispose.
    ''' </summary>
    Public gBack As Boolean = False
    ''' <summary>
    ''' Set True after a successful Open or when a connection is passed in, and set False after
    ''' Close.
    ''' </summary>
    Private _isConnected As Boolean = False

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' A connection passed in is used as it is, without calling Connect. Passing Nothing calls Open
    ''' at once, and because gBack is still False at that point, the new database is always an
    ''' OdbcDatabase.
    ''' </summary>
    Public Sub New(_db As OdbcDatabase)
        MyBase.New()
        If _db IsNot Nothing Then
            _database = _db
            _isConnected = True
        Else
            Open()
        End If

    End Sub

    ''' <summary>
    ''' Any Connect failure is rethrown with "Open " added in front of its message, so this returns
    ''' True or throws and never returns False.
    ''' </summary>
    Public Function Open() As Boolean
        If gBack Then
            _database = New OdbcDatabase2
        Else
            _database = New OdbcDatabase
        End If
        Dim ret As Boolean = False
        Try
            _database.Connect()
            _isConnected = True
            ret = True

        Catch ex As Exception
            Throw New Exception("Open " & ex.Message, ex)
        End Try

        Return ret
    End Function

    ''' <summary>
    ''' Same as Open, but connects with the given DSN.
    ''' </summary>
    Public Function Open(pDsn As String) As Boolean
        If gBack Then
            _database = New OdbcDatabase2
        Else
            _database = New OdbcDatabase
        End If
        Dim ret As Boolean = False
        Try
            _database.Connect(pDsn)
            _isConnected = True
            ret = True

        Catch ex As Exception
            Throw New Exception("Open " & ex.Message, ex)
        End Try

        Return ret
    End Function

    ''' <summary>
    ''' Always disconnects, but disposes only when gBack is False, so an OdbcDatabase2 is left
    ''' undisposed. Returns True or throws with "Close " added in front of the message.
    ''' </summary>
    Public Function Close() As Boolean
        Dim ret As Boolean = False
        Try
            _database.Disconnect()
            If gBack = False Then
                _database.Dispose()
            End If
            _isConnected = False
            ret = True
        Catch ex As Exception
            Throw New Exception("Close " & ex.Message, ex)
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' gikbn1 chooses which insurers are updated: 0 limits the rows to HCD = InsurerNumber, 1
    ''' limits them to rows whose 保険者マスタ entry (same TCD and HCD) has SEL = 1, and any other value
    ''' matches no row.
    ''' </summary>
    Public Function H0102更(gikbn1 As Integer) As Boolean
        Dim dr As Odbc.OdbcDataReader = Nothing
        Dim rtn As Boolean = False
        Dim strSQL As String
        strSQL = "select "
        strSQL = strSQL & " tb1.PKSEQ as tb1_PKSEQ"
        strSQL = strSQL & ",tb1.NENDO as tb1_NENDO"
        strSQL = strSQL & ",tb1.TUKI as tb1_TUKI"
        strSQL = strSQL & ",tb1.TCD as tb1_TCD"
        strSQL = strSQL & ",tb1.HCD as tb1_HCD"
        strSQL = strSQL & ",tb1.DIV as tb1_DIV"
        strSQL = strSQL & ",tb1.CHKKEY as tb1_CHKKEY"
        strSQL = strSQL & ",tb1.H0061 as tb1_H0061"
        strSQL = strSQL & ",tb1.H0063 as tb1_H0063"
        strSQL = strSQL & ",tb1.H0064 as tb1_H0064"
        strSQL = strSQL & ",tb1.H0065 as tb1_H0065"
        strSQL = strSQL & ",tb1.H0071 as tb1_H0071"
        strSQL = strSQL & ",tb1.H0072 as tb1_H0072"
        strSQL = strSQL & ",tb1.H0073 as tb1_H0073"
        strSQL = strSQL & ",tb1.H0074 as tb1_H0074"
        strSQL = strSQL & ",tb1.H0075 as tb1_H0075"
        strSQL = strSQL & ",tb1.H0081 as tb1_H0081"
        strSQL = strSQL & ",tb1.H0082 as tb1_H0082"
        strSQL = strSQL & ",tb1.H0083 as tb1_H0083"
        strSQL = strSQL & ",tb1.H0084 as tb1_H0084"
        strSQL = strSQL & ",tb1.H0085 as tb1_H0085"
        strSQL = strSQL & ",tb1.H0121 as tb1_H0121"
        strSQL = strSQL & ",tb1.H0122 as tb1_H0122"
        strSQL = strSQL & ",tb1.H0123 as tb1_H0123"
        strSQL = strSQL & ",tb1.H0124 as tb1_H0124"
        strSQL = strSQL & ",tb1.H0125 as tb1_H0125"
        strSQL = strSQL & ",tb1.H0141 as tb1_H0141"
        strSQL = strSQL & ",tb1.H0142 as tb1_H0142"
        strSQL = strSQL & ",tb1.H0143 as tb1_H0143"
        strSQL = strSQL & ",tb1.H0144 as tb1_H0144"
        strSQL = strSQL & ",tb1.H0145 as tb1_H0145"
        strSQL = strSQL & " from HENY012 as tb1"
        ' NENDO is compared as a quoted string, while TCD and HCD are compared as bare numbers.
        strSQL &= "  where tb1.NENDO =  '" & FiscalYear & "' "
        strSQL &= " and  tb1.TCD =  " & PrefectureNumber.ToString()
        ' Each branch compares gikbn1 with a literal inside the SQL, so only one branch can be
        ' true for a given call.
        strSQL &= "  and  " &
                 "((tb1.HCD =  " & InsurerNumber.ToString() & "  and   " & gikbn1.ToString() & " = 0) or " & _
                 "( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD) " & _
                  " = 1  and   " & _
                  gikbn1.ToString() & "= 1))"
        ' This range applies in both modes, so rows with an HCD outside 300 to 887 are never
        ' changed.
        strSQL &= "  and  tb1.HCD between 300 and 887 "
        Dim Update_strSQL As String
        Try
            ' The reader stays open while each row's UPDATE is sent through ExecuteSql on the same
            ' _database.
            dr = _database.ExecuteSql2(strSQL)
            If dr.HasRows = True Then
                Do While dr.Read
                    Dim H0081 As Decimal
                    Dim H0082 As Decimal
                    Dim H0083 As Decimal
                    Dim H0121 As Decimal
                    Dim H0122 As Decimal
                    Dim H0123 As Decimal
                    Dim H0141 As Decimal
                    Dim H0142 As Decimal
                    Dim H0143 As Decimal
                    Dim w1 As Decimal
                    Dim w2 As Decimal
                    Dim w3 As Decimal
                    Dim w4 As Decimal
                    Dim w5 As Decimal
                    Dim w6 As Decimal
                    H0081 = dr("tb1_H0081")
                    H0082 = dr("tb1_H0082")
                    H0083 = dr("tb1_H0083")
                    H0121 = dr("tb1_H0121")
                    H0122 = dr("tb1_H0122")
                    H0123 = dr("tb1_H0123")
                    H0141 = dr("tb1_H0141")
                    H0142 = dr("tb1_H0142")
                    H0143 = dr("tb1_H0143")
                    ' Each pair splits a signed difference into its positive part and its negative
                    ' part. For example, H0081 = 500 and H0082 = 300 give w1 = 200 and w2 = 0, and
                    ' equal values give 0 for both.
                    w1 = If(H0081 > H0082, H0081 - H0082, 0)
                    w2 = If(H0082 > H0081, H0082 - H0081, 0)
                    w3 = If(H0121 > H0122, H0121 - H0122, 0)
                    w4 = If(H0122 > H0121, H0122 - H0121, 0)
                    w5 = If(H0141 > H0142, H0141 - H0142, 0)
                    w6 = If(H0142 > H0141, H0142 - H0141, 0)
                    Update_strSQL = "UPDATE HENY012 SET "
                    ' H0061 combines, with +, the H0535 values that Refer2 returns from HENY111
                    ' and from HENY112 for this row's NENDO, TCD and HCD.
                    Update_strSQL = Update_strSQL & " H0061 =  " & (Refer2("HENY111", "H0535", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "") + Refer2("HENY112", "H0535", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), ""))
                    ' The column argument here is an expression, so the sum H5311 + H5312 is
                    ' formed inside the HENY08032 lookup.
                    Update_strSQL = Update_strSQL & ",H0063 =  " & Refer2("HENY08032", "H5311+H5312", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Update_strSQL = Update_strSQL & ",H0064 =  " & Refer2("HENY08032", "H5271+H5272", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Update_strSQL = Update_strSQL & ",H0065 =  " & Refer2("HENY111", "H0073", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    ' H0071 to H0073 add up the three groups (0081–0083, 0121–0123, 0141–0143)
                    ' column by column.
                    Update_strSQL = Update_strSQL & ",H0071 =  " & H0081 + H0141 + H0121
                    Update_strSQL = Update_strSQL & ",H0072 =  " & H0082 + H0142 + H0122
                    Update_strSQL = Update_strSQL & ",H0073 =  " & H0083 + H0143 + H0123
                    ' For example, w1 = 200, w3 = 0 and w5 = 50 give H0074 = 250.
                    Update_strSQL = Update_strSQL & ",H0074 =  " & w1 + w5 + w3
                    Update_strSQL = Update_strSQL & ",H0075 =  " & w2 + w6 + w4
                    ' Each group's own positive and negative differences are also written back to
                    ' that group's columns.
                    Update_strSQL = Update_strSQL & ",H0084 =  " & w1
                    Update_strSQL = Update_strSQL & ",H0085 =  " & w2
                    Update_strSQL = Update_strSQL & ",H0124 =  " & w3
                    Update_strSQL = Update_strSQL & ",H0125 =  " & w4
                    Update_strSQL = Update_strSQL & ",H0144 =  " & w5
                    Update_strSQL = Update_strSQL & ",H0145 =  " & w6
                    ' The update is keyed by PKSEQ, so it touches only the row just read.
                    Update_strSQL += " where PKSEQ = " & dr("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(Update_strSQL)
                Loop
            End If
            ' The result is True even when no rows matched the selection.
            rtn = True
            GoTo STP_END
        Catch ex As Exception
            ' The error is rethrown with the method name in front of its message, and nothing here
            ' rolls back the updates already run for earlier rows.
            Throw New Exception("H0102更 " & ex.Message, ex)
        Finally
            ' Runs on both the normal path and the error path, so the reader is disposed before
            ' returning or rethrowing.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try
STP_END:
        Return rtn
    End Function

End Class
