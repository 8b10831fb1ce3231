Imports System.Data.Odbc
Partial Public Class ClsKousin更新

    ''' <summary>
    ''' Runs one select that joins each 附表分解F row to the 算出表C row with the same NENDO, TCD, HCD and
    ''' DIV, then writes back one UPDATE per joined row. The joined row's NO and 療食区分 choose which
    ''' 算出表C columns are used. The method returns True when the loop ends, even if there were no
    ''' rows; any error is rethrown with the method name in front, so callers get True or an
    ''' exception.
    ''' </summary>
    Public Function 実附表更新01() As Boolean
        Dim hReader As OdbcDataReader = Nothing
        Dim RtnVal As Boolean = False
        Dim SQL As String = ""
        Dim SQL2 As String = ""

        ' The 算出表C columns follow one pattern. For 療食区分 1 the name is T, then NO+1, then a digit.
        ' For any other 療食区分 it is T, then NO+21, then the same digit. The digit is 1 for F0001, 2
        ' for F0002, 4 for F0005 and 5 for F0006. For example, NO 3 reads T41 or T241 for F0001.
        SQL = "select "
        SQL += " tb1.NENDO as tb1_NENDO"
        SQL += ",tb1.TCD as tb1_TCD"
        SQL += ",tb1.HCD as tb1_HCD"
        SQL += ",tb1.DIV as tb1_DIV"
        SQL += ",tb1.NO as tb1_NO"

        SQL += ",tb1.F0001 as tb1_F0001"
        SQL += ",tb1.療食区分 as tb1_療食区分"
        SQL += ",tb1.F0002 as tb1_F0002"
        SQL += ",tb1.F0003 as tb1_F0003"
        SQL += ",tb1.F0005 as tb1_F0005"
        SQL += ",tb1.F0006 as tb1_F0006"
        SQL += ",tb2.T21 as tb2_T21"
        SQL += ",tb2.T31 as tb2_T31"
        SQL += ",tb2.T41 as tb2_T41"
        SQL += ",tb2.T51 as tb2_T51"
        SQL += ",tb2.T61 as tb2_T61"
        SQL += ",tb2.T71 as tb2_T71"
        SQL += ",tb2.T81 as tb2_T81"
        SQL += ",tb2.T91 as tb2_T91"
        SQL += ",tb2.T101 as tb2_T101"
        SQL += ",tb2.T221 as tb2_T221"
        SQL += ",tb2.T231 as tb2_T231"
        SQL += ",tb2.T241 as tb2_T241"
        SQL += ",tb2.T251 as tb2_T251"
        SQL += ",tb2.T261 as tb2_T261"
        SQL += ",tb2.T271 as tb2_T271"
        SQL += ",tb2.T281 as tb2_T281"
        SQL += ",tb2.T291 as tb2_T291"
        SQL += ",tb2.T301 as tb2_T301"
        SQL += ",tb2.T22 as tb2_T22"
        SQL += ",tb2.T32 as tb2_T32"
        SQL += ",tb2.T42 as tb2_T42"
        SQL += ",tb2.T52 as tb2_T52"
        SQL += ",tb2.T62 as tb2_T62"
        SQL += ",tb2.T72 as tb2_T72"
        SQL += ",tb2.T82 as tb2_T82"
        SQL += ",tb2.T92 as tb2_T92"
        SQL += ",tb2.T102 as tb2_T102"
        SQL += ",tb2.T222 as tb2_T222"
        SQL += ",tb2.T232 as tb2_T232"
        SQL += ",tb2.T242 as tb2_T242"
        SQL += ",tb2.T252 as tb2_T252"
        SQL += ",tb2.T262 as tb2_T262"
        SQL += ",tb2.T272 as tb2_T272"
        SQL += ",tb2.T282 as tb2_T282"
        SQL += ",tb2.T292 as tb2_T292"
        SQL += ",tb2.T302 as tb2_T302"
        SQL += ",tb2.T24 as tb2_T24"
        SQL += ",tb2.T34 as tb2_T34"
        SQL += ",tb2.T44 as tb2_T44"
        SQL += ",tb2.T54 as tb2_T54"
        SQL += ",tb2.T64 as tb2_T64"
        SQL += ",tb2.T74 as tb2_T74"
        SQL += ",tb2.T84 as tb2_T84"
        SQL += ",tb2.T94 as tb2_T94"
        SQL += ",tb2.T104 as tb2_T104"
        SQL += ",tb2.T224 as tb2_T224"
        SQL += ",tb2.T234 as tb2_T234"
        SQL += ",tb2.T244 as tb2_T244"
        SQL += ",tb2.T254 as tb2_T254"
        SQL += ",tb2.T264 as tb2_T264"
        SQL += ",tb2.T274 as tb2_T274"
        SQL += ",tb2.T284 as tb2_T284"
        SQL += ",tb2.T294 as tb2_T294"
        SQL += ",tb2.T304 as tb2_T304"
        SQL += ",tb2.T25 as tb2_T25"
        SQL += ",tb2.T35 as tb2_T35"
        SQL += ",tb2.T45 as tb2_T45"
        SQL += ",tb2.T55 as tb2_T55"
        SQL += ",tb2.T65 as tb2_T65"
        SQL += ",tb2.T75 as tb2_T75"
        SQL += ",tb2.T85 as tb2_T85"
        SQL += ",tb2.T95 as tb2_T95"
        SQL += ",tb2.T105 as tb2_T105"

        SQL += " from 附表分解F as tb1"
        ' Because this is an inner join, a 附表分解F row with no matching 算出表C row is never read, so
        ' it is never updated.
        SQL += " inner join 算出表C as tb2 on tb1.NENDO =  tb2.NENDO and tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD and tb1.DIV =  tb2.DIV"
        SQL += ";"
        Try
            hReader = _database.ExecuteSql2(SQL, -1)

            If hReader.HasRows Then
                While hReader.Read

                    ' This nested If works like a lookup on NO. For NO 1 to 9 it picks T21 through
                    ' T101. Any other NO, including 0 or 10, gives 0. For example, NO 5 reads
                    ' tb2_T61.
                    Dim iF0001_1 As Decimal = If(hReader("tb1_NO") = 1, hReader("tb2_T21"), If(hReader("tb1_NO") = 2, hReader("tb2_T31"), If(hReader("tb1_NO") = 3, hReader("tb2_T41"), If(hReader("tb1_NO") = 4, hReader("tb2_T51"), If(hReader("tb1_NO") = 5, hReader("tb2_T61"), If(hReader("tb1_NO") = 6, hReader("tb2_T71"), If(hReader("tb1_NO") = 7, hReader("tb2_T81"), If(hReader("tb1_NO") = 8, hReader("tb2_T91"), If(hReader("tb1_NO") = 9, hReader("tb2_T101"), 0)))))))))
                    ' This is the same NO lookup over the second column set, T221 to T301, which
                    ' is used when 療食区分 is not 1.
                    Dim iF0001_2 As Decimal = If(hReader("tb1_NO") = 1, hReader("tb2_T221"), If(hReader("tb1_NO") = 2, hReader("tb2_T231"), If(hReader("tb1_NO") = 3, hReader("tb2_T241"), If(hReader("tb1_NO") = 4, hReader("tb2_T251"), If(hReader("tb1_NO") = 5, hReader("tb2_T261"), If(hReader("tb1_NO") = 6, hReader("tb2_T271"), If(hReader("tb1_NO") = 7, hReader("tb2_T281"), If(hReader("tb1_NO") = 8, hReader("tb2_T291"), If(hReader("tb1_NO") = 9, hReader("tb2_T301"), 0)))))))))
                    ' Only the value 1 selects the first set. Every other 療食区分 value, not just 2,
                    ' takes the second set.
                    Dim F0001 As Decimal = If(hReader("tb1_療食区分") = 1, iF0001_1, iF0001_2)
                    Dim iF0002_1 As Decimal = If(hReader("tb1_NO") = 1, hReader("tb2_T22"), If(hReader("tb1_NO") = 2, hReader("tb2_T32"), If(hReader("tb1_NO") = 3, hReader("tb2_T42"), If(hReader("tb1_NO") = 4, hReader("tb2_T52"), If(hReader("tb1_NO") = 5, hReader("tb2_T62"), If(hReader("tb1_NO") = 6, hReader("tb2_T72"), If(hReader("tb1_NO") = 7, hReader("tb2_T82"), If(hReader("tb1_NO") = 8, hReader("tb2_T92"), If(hReader("tb1_NO") = 9, hReader("tb2_T102"), 0)))))))))
                    Dim iF0002_2 As Decimal = If(hReader("tb1_NO") = 1, hReader("tb2_T222"), If(hReader("tb1_NO") = 2, hReader("tb2_T232"), If(hReader("tb1_NO") = 3, hReader("tb2_T242"), If(hReader("tb1_NO") = 4, hReader("tb2_T252"), If(hReader("tb1_NO") = 5, hReader("tb2_T262"), If(hReader("tb1_NO") = 6, hReader("tb2_T272"), If(hReader("tb1_NO") = 7, hReader("tb2_T282"), If(hReader("tb1_NO") = 8, hReader("tb2_T292"), If(hReader("tb1_NO") = 9, hReader("tb2_T302"), 0)))))))))
                    Dim F0002 As Decimal = If(hReader("tb1_療食区分") = 1, iF0002_1, iF0002_2)
                    Dim iF0005_1 As Decimal = If(hReader("tb1_NO") = 1, hReader("tb2_T24"), If(hReader("tb1_NO") = 2, hReader("tb2_T34"), If(hReader("tb1_NO") = 3, hReader("tb2_T44"), If(hReader("tb1_NO") = 4, hReader("tb2_T54"), If(hReader("tb1_NO") = 5, hReader("tb2_T64"), If(hReader("tb1_NO") = 6, hReader("tb2_T74"), If(hReader("tb1_NO") = 7, hReader("tb2_T84"), If(hReader("tb1_NO") = 8, hReader("tb2_T94"), If(hReader("tb1_NO") = 9, hReader("tb2_T104"), 0)))))))))
                    Dim iF0005_2 As Decimal = If(hReader("tb1_NO") = 1, hReader("tb2_T224"), If(hReader("tb1_NO") = 2, hReader("tb2_T234"), If(hReader("tb1_NO") = 3, hReader("tb2_T244"), If(hReader("tb1_NO") = 4, hReader("tb2_T254"), If(hReader("tb1_NO") = 5, hReader("tb2_T264"), If(hReader("tb1_NO") = 6, hReader("tb2_T274"), If(hReader("tb1_NO") = 7, hReader("tb2_T284"), If(hReader("tb1_NO") = 8, hReader("tb2_T294"), If(hReader("tb1_NO") = 9, hReader("tb2_T304"), 0)))))))))
                    Dim F0005 As Decimal = If(hReader("tb1_療食区分") = 1, iF0005_1, iF0005_2)

                    SQL2 = "UPDATE 附表分解F SET "
                    SQL2 += " F0001 =  " & F0001
                    SQL2 += ",F0002 =  " & F0002
                    ' F0003 is the remainder after subtracting F0002 and F0005 from F0001. The "-
                    ' 0" does not change the result. For example, 1000 - 300 - 0 - 200 gives 500.
                    SQL2 += ",F0003 =  " & F0001 - F0002 - 0 - F0005
                    SQL2 += ",F0005 =  " & F0005
                    ' F0006 has only one column set, T25 to T105. When 療食区分 is not 1, or NO is
                    ' outside 1 to 9, it is written as 0.
                    SQL2 += ",F0006 =  " & If(hReader("tb1_療食区分") = 1, If(hReader("tb1_NO") = 1, hReader("tb2_T25"), If(hReader("tb1_NO") = 2, hReader("tb2_T35"), If(hReader("tb1_NO") = 3, hReader("tb2_T45"), If(hReader("tb1_NO") = 4, hReader("tb2_T55"), If(hReader("tb1_NO") = 5, hReader("tb2_T65"), If(hReader("tb1_NO") = 6, hReader("tb2_T75"), If(hReader("tb1_NO") = 7, hReader("tb2_T85"), If(hReader("tb1_NO") = 8, hReader("tb2_T95"), If(hReader("tb1_NO") = 9, hReader("tb2_T105"), 0))))))))), 0)

                    ' The WHERE clause repeats the join keys and adds NO and 療食区分 from the row
                    ' just read, so each UPDATE targets that row. The Decimal values above are
                    ' turned into SQL text with the current culture's number format.
                    SQL2 += " where NENDO = '" & hReader("tb1_NENDO") & " ' and TCD = " & hReader("tb1_TCD") & " and HCD = " & hReader("tb1_HCD") & " and DIV = " & hReader("tb1_DIV") & " and NO = " & hReader("tb1_NO") & " and 療食区分 = " & hReader("tb1_療食区分") & ";"

                    ' Each update is sent while the reader is still positioned on the same row,
                    ' and one statement is issued per joined row.
                    _database.ExecuteSql(SQL2, -1)

                End While
            End If


            ' This line is reached only if every update ran without an exception.
            RtnVal = True
        Catch ex As Exception
            Throw New Exception("実附表更新01 " & ex.Message, ex)
        Finally
            If hReader IsNot Nothing Then hReader.Dispose()
        End Try

        Return RtnVal
    End Function

    ''' <summary>
    ''' Returns the first row's value of pItem from pTable as a string. When pItem contains +, -, *
    ''' or /, it is treated as an expression: it is given the alias "item" and counted as numeric.
    ''' Otherwise the column's type from the schema decides whether a missing value becomes "0" or
    ''' "".
    ''' </summary>
    Public Function Refer(pTable As String, pItem As String, Optional pCond As String = "", Optional pDsn As String = "") As String

        Dim RtnVal As String = ""
        Dim bFunc As Boolean = False
        Dim hReader As OdbcDataReader = Nothing
        Dim SQL As String = ""
        Dim TBL As New DataTable
        Dim sKata As String
        Dim bNum As Boolean = False

        ' Any of the four operator characters makes this check succeed. So a column name that
        ' contains a hyphen is also treated as an expression and counted as numeric.
        If (pItem.IndexOf("+") >= 0) Or (pItem.IndexOf("-") >= 0) Or (pItem.IndexOf("*") >= 0) Or (pItem.IndexOf("/") >= 0) Then
            bFunc = True
            bNum = True
            pItem = pItem & " as item"
        End If

        SQL = "SELECT " & pItem & " FROM " & pTable
        If pCond <> "" Then SQL = SQL & " Where " & pCond
        SQL = SQL & ";"
        Try
            If bFunc = False Then
                ' The schema is fetched with the table name in lower case, and COLUMN_NAME is
                ' compared with the lower-cased pItem. If no column matches, bNum stays False, and
                ' a missing value becomes "".
                TBL = _database.GetSchema(pTable.ToLower)
                For i As Integer = 0 To TBL.Rows.Count - 1
                    If TBL.Rows(i)("COLUMN_NAME").ToString = pItem.ToLower Then
                        sKata = CStr(TBL.Rows(i)("TYPE_NAME"))
                        ' A type name containing char, date or time counts as text. Any other
                        ' type, such as integer or numeric, counts as a number.
                        If sKata.IndexOf("varchar", StringComparison.OrdinalIgnoreCase) >= 0 Or sKata.IndexOf("char", StringComparison.OrdinalIgnoreCase) >= 0 Or sKata.IndexOf("date", StringComparison.OrdinalIgnoreCase) >= 0 Or sKata.IndexOf("time", StringComparison.OrdinalIgnoreCase) >= 0 Or sKata.IndexOf("timestamp", StringComparison.OrdinalIgnoreCase) >= 0 Then
                            bNum = False
                        Else
                            bNum = True
                        End If
                        Exit For
                    End If
                Next
            End If
            hReader = _database.ExecuteSql2(SQL, -1)
            ' Only the first row is read, even when pCond matches several rows. An empty result
            ' gives "0" for a numeric item and "" otherwise, the same as a NULL value in GetValue.
            If hReader.HasRows Then
                hReader.Read()
                If bFunc = True Then
                    RtnVal = GetValue(hReader, "item", bNum)
                Else
                    RtnVal = GetValue(hReader, pItem, bNum)
                End If
            Else
                If bNum = True Then
                    RtnVal = "0"
                Else
                    RtnVal = ""
                End If
            End If
            hReader.Dispose()
        Catch ex As Exception
            Throw New Exception("Refer " & ex.Message, ex)
        Finally
            If hReader IsNot Nothing Then hReader.Dispose()
        End Try
        Return RtnVal
    End Function
    ''' <summary>
    ''' Returns the first column of the first row as a Decimal. The column is read by position, so
    ''' the "item" alias does not matter here. An empty result or a NULL leaves RtnVal at the
    ''' Decimal default of 0. A value that cannot convert to Decimal raises an error, which is
    ''' rethrown with "Refer2 " in front.
    ''' </summary>
    Public Function Refer2(pTable As String, pItem As String, Optional pCond As String = "", Optional pDsn As String = "") As Decimal

        Dim RtnVal As Decimal = Nothing
        Dim hReader As OdbcDataReader = Nothing
        Dim SQL As String = ""
        Dim TBL As New DataTable

        If (pItem.IndexOf("+") >= 0) Or (pItem.IndexOf("-") >= 0) Or (pItem.IndexOf("*") >= 0) Or (pItem.IndexOf("/") >= 0) Then
            pItem = pItem & " as item"
        End If

        SQL = "SELECT " & pItem & " FROM " & pTable
        If pCond <> "" Then SQL = SQL & " Where " & pCond
        SQL = SQL & ";"
        Try


            hReader = _database.ExecuteSql2(SQL, -1)
            If hReader.HasRows Then
                hReader.Read()
                If IsDBNull(hReader.Item(0)) = False Then
                    RtnVal = hReader.Item(0)
                End If
            End If

            hReader.Dispose()
        Catch ex As Exception
            Throw New Exception("Refer2 " & ex.Message, ex)
        Finally
            If hReader IsNot Nothing Then hReader.Dispose()
        End Try
        Return RtnVal
    End Function
    ''' <summary>
    ''' Sums pItem over every row that matches pCond. It uses its own OdbcDatabase connected to
    ''' "kokuho" rather than _database. That connection is closed in Finally, whether the query
    ''' succeeds or fails.
    ''' </summary>
    Public Function Refer3(pTable As String, pItem As String, Optional pCond As String = "", Optional pDsn As String = "") As Decimal

        Dim RtnVal As Decimal = Nothing
        Dim hReader As OdbcDataReader = Nothing
        Dim db As New OdbcDatabase
        Dim SQL As String = ""
        Dim TBL As New DataTable

        ' The item is wrapped in sum(), so the query always returns one row. For example, pItem
        ' "AMT" gives "SELECT sum(AMT) as item FROM ...". When no rows match, sum returns NULL,
        ' and the Else branch below turns it into 0.
        pItem = "sum(" & pItem & ") as item"

        SQL = "SELECT " & pItem & " FROM " & pTable
        If pCond <> "" Then SQL = SQL & " Where " & pCond
        SQL = SQL & ";"
        Try
            db.Connect("kokuho")


            hReader = db.ExecuteSql2(SQL, -1)
            If hReader.HasRows Then
                hReader.Read()
                If IsDBNull(hReader.Item(0)) = False Then
                    RtnVal = hReader.Item(0)
                Else
                    RtnVal = 0
                End If
            End If
        Catch ex As Exception
            Throw New Exception("Refer3 " & ex.Message, ex)
        Finally
            If hReader IsNot Nothing Then hReader.Dispose()
            db.Disconnect()
        End Try
        Return RtnVal
    End Function
    ''' <summary>
    ''' Returns the largest value of pItem among the rows that match pCond, using a separate
    ''' "kokuho" connection that is opened and closed inside the call. When max returns NULL, RtnVal
    ''' stays at the Decimal default of 0.
    ''' </summary>
    Public Function Last(pTable As String, pItem As String, Optional pCond As String = "", Optional pDsn As String = "") As Decimal

        Dim RtnVal As Decimal = Nothing
        Dim hReader As OdbcDataReader = Nothing
        Dim db As New OdbcDatabase
        Dim SQL As String = ""
        Dim TBL As New DataTable

        pItem = "max(" & pItem & ") as item"

        SQL = "SELECT " & pItem & " FROM " & pTable
        If pCond <> "" Then SQL = SQL & " Where " & pCond
        SQL = SQL & ";"
        Try
            db.Connect("kokuho")


            hReader = db.ExecuteSql2(SQL, -1)
            If hReader.HasRows Then
                hReader.Read()
                If IsDBNull(hReader.Item(0)) = False Then RtnVal = hReader.Item(0)
            End If
        Catch ex As Exception
            Throw New Exception("Refer3 " & ex.Message, ex)
        Finally
            If hReader IsNot Nothing Then hReader.Dispose()
            db.Disconnect()
        End Try
        Return RtnVal
    End Function

    ''' <summary>
    ''' pKbn 1 asks whether a row exists, and it returns True when pItem equals pData in at least
    ''' one row. Any other pKbn reverses the answer, returning True only when no such row exists.
    ''' Single quotes in pData are doubled before it is quoted as text. A non-empty pCond is added
    ''' with AND.
    ''' </summary>
    Public Function Exist(ByVal pKbn As Integer, ByVal pData As String, ByVal pTable As String, ByVal pItem As String, Optional ByVal pCond As String = "") As Boolean
        '既存データが存在するか？
        Dim RtnVal As Boolean = False
        Dim hReader As OdbcDataReader = Nothing
        Dim SQL As String = ""

        SQL = "SELECT " & pItem & " FROM " & pTable & " Where " & pItem & " = '" & Replace(pData, "'", "''") & "'"
        If Not pCond = "" Then
            SQL = SQL & " AND " & pCond
        End If
        SQL = SQL & ";"

        Try
            hReader = _database.ExecuteSql2(SQL, -1)
            If hReader.HasRows = True Then
                'データが存在した場合
                If pKbn = 1 Then
                    RtnVal = True
                Else
                    RtnVal = False
                End If
            Else
                If pKbn = 1 Then
                    RtnVal = False
                Else
                    RtnVal = True
                End If
            End If

            hReader.Dispose()
        Catch ex As Exception
            Throw New Exception("Exist " & ex.Message, ex)
        Finally
            If hReader IsNot Nothing Then hReader.Dispose()
        End Try
        Return RtnVal

    End Function

    ''' <summary>
    ''' This overload does the same as the string one, but pData is written into the SQL as a bare
    ''' number with no quotes. The pKbn rule is the same.
    ''' </summary>
    Public Function Exist(ByVal pKbn As Integer, ByVal pData As Long, ByVal pTable As String, ByVal pItem As String, Optional ByVal pCond As String = "") As Boolean
        '既存データが存在するか？
        Dim RtnVal As Boolean = False
        Dim hReader As OdbcDataReader = Nothing
        Dim SQL As String = ""

        SQL = "SELECT " & pItem & " FROM " & pTable & " Where " & pItem & " = " & pData
        If Not pCond = "" Then
            SQL = SQL & " AND " & pCond
        End If
        SQL = SQL & ";"

        Try
            hReader = _database.ExecuteSql2(SQL, -1)
            If hReader.HasRows = True Then
                'データが存在した場合
                If pKbn = 1 Then
                    RtnVal = True
                Else
                    RtnVal = False
                End If
            Else
                If pKbn = 1 Then
                    RtnVal = False
                Else
                    RtnVal = True
                End If
            End If

            hReader.Dispose()
        Catch ex As Exception
            Throw New Exception("Exist " & ex.Message, ex)
        Finally
            If hReader IsNot Nothing Then hReader.Dispose()
        End Try
        Return RtnVal

    End Function

    ''' <summary>
    ''' In this overload the Decimal pData is written into the SQL unquoted, using the current
    ''' culture's number format. The pKbn rule is the same as the other two overloads.
    ''' </summary>
    Public Function Exist(ByVal pKbn As Integer, ByVal pData As Decimal, ByVal pTable As String, ByVal pItem As String, Optional ByVal pCond As String = "") As Boolean
        '既存データが存在するか？
        Dim RtnVal As Boolean = False
        Dim hReader As OdbcDataReader = Nothing
        Dim SQL As String = ""

        SQL = "SELECT " & pItem & " FROM " & pTable & " Where " & pItem & " = " & pData
        If Not pCond = "" Then
            SQL = SQL & " AND " & pCond
        End If
        SQL = SQL & ";"

        Try
            hReader = _database.ExecuteSql2(SQL, -1)
            If hReader.HasRows = True Then
                'データが存在した場合
                If pKbn = 1 Then
                    RtnVal = True
                Else
                    RtnVal = False
                End If
            Else
                If pKbn = 1 Then
                    RtnVal = False
                Else
                    RtnVal = True
                End If
            End If

            hReader.Dispose()
        Catch ex As Exception
            Throw New Exception("Exist " & ex.Message, ex)
        Finally
            If hReader IsNot Nothing Then hReader.Dispose()
        End Try
        Return RtnVal

    End Function

    ''' <summary>
    ''' Finds the GENGO row whose SDATE to EDATE range contains pDate. The dates are compared as
    ''' strings, so pDate must use the same format as the stored dates to sort correctly. It returns
    ''' the GENGO text, a space, and the year within that era. If no row matches, it returns "".
    ''' </summary>
    Public Function GetWareki(ByVal pDate As String) As String

        Dim RtnVal As String = ""
        Dim pYear As String
        Dim hReader As OdbcDataReader = Nothing
        Dim SQL As String = ""

        SQL = "SELECT * FROM GENGO Where SDATE <= '" & Replace(pDate, "'", "''") & "' AND EDATE >= '" & Replace(pDate, "'", "''") & "';"
        Try
            hReader = _database.ExecuteSql2(SQL, -1)

            If hReader.HasRows Then
                hReader.Read()
                Dim pGengo As String = hReader.Item("GENGO")
                pYear = hReader.Item("SDATE")
                pYear = pYear.Substring(0, 4)
                ' The era year is the year of pDate minus the first four characters of SDATE, plus
                ' 1. For example, an SDATE beginning 1990 and a pDate beginning 1992 give 3. If
                ' either four-character prefix is not a number, Integer.Parse throws, and the
                ' error is rethrown with "GetWareki " in front.
                pYear = (Integer.Parse(pDate.Substring(0, 4)) - Integer.Parse(pYear) + 1)
                RtnVal = pGengo & " " & pYear

            End If
            hReader.Dispose()
        Catch ex As Exception
            Throw New Exception("GetWareki " & ex.Message, ex)
        Finally
            If hReader IsNot Nothing Then hReader.Dispose()
        End Try
        Return RtnVal

    End Function
    ''' <summary>
    ''' Finds the GENGO2 row whose SDATE to EDATE range contains pDate, compared as strings. It adds
    ''' that row's ADDNEN to the number formed by the first two characters of pDate, then joins the
    ''' sum to the rest of pDate. No match returns "".
    ''' </summary>
    Public Function GetSeireki(ByVal pDate As String) As String

        Dim RtnVal As String = ""
        Dim pAddnen As String
        Dim hReader As OdbcDataReader = Nothing
        Dim SQL As String = ""

        SQL = "SELECT * FROM GENGO2 Where SDATE <= '" & Replace(pDate, "'", "''") & "' AND EDATE >= '" & Replace(pDate, "'", "''") & "';"
        Try
            hReader = _database.ExecuteSql2(SQL, -1)

            If hReader.HasRows Then
                hReader.Read()
                pAddnen = hReader.Item("ADDNEN")
                ' The sum is not padded. For example, "12" with ADDNEN 100 gives "112", which is
                ' then followed by pDate from its third character on. A pDate shorter than two
                ' characters, or with a non-numeric start, throws, and the error is rethrown with
                ' "GetSeireki " in front.
                pAddnen = (Integer.Parse(pDate.Substring(0, 2)) + Integer.Parse(pAddnen))
                RtnVal = pAddnen & pDate.Substring(2)

            End If
            hReader.Dispose()
        Catch ex As Exception
            Throw New Exception("GetSeireki " & ex.Message, ex)
        Finally
            If hReader IsNot Nothing Then hReader.Dispose()
        End Try
        Return RtnVal

    End Function

    ''' <summary>
    ''' Deletes every GNERR row whose ERRCD equals ''. A NULL ERRCD does not satisfy "= ''", so
    ''' those rows are kept. The method returns True or rethrows with the method name in front.
    ''' </summary>
    Public Function ERRCD削() As Boolean

        Dim RtnVal As Boolean = False
        Dim SQL As String = ""


        SQL = "  Delete From GNERR as tb1 "
        SQL += " where tb1.ERRCD = '' "

        Try

            _database.ExecuteSql(SQL, -1)

            RtnVal = True
        Catch ex As Exception
            Throw New Exception("ERRCD削 " & ex.Message, ex)
        Finally

        End Try
        Return RtnVal
    End Function

    ''' <summary>
    ''' Reads one column from the reader's current row, so Read must already have returned True.
    ''' GetOrdinal throws when strName is not in the result. A NULL becomes "0" when pNum is True
    ''' and "" otherwise. Any other value is returned through ToString, so numbers and dates follow
    ''' the current culture.
    ''' </summary>
    Public Function GetValue(ByVal myReader As OdbcDataReader, ByVal strName As String, ByVal pNum As Boolean) As String

        Dim RtnVal As String = ""
        Dim iOrdinal As Integer = 0

        iOrdinal = myReader.GetOrdinal(strName)
        If myReader.IsDBNull(iOrdinal) Then
            If pNum = True Then
                RtnVal = "0"
            Else
                RtnVal = ""
            End If

        Else
            RtnVal = myReader.GetValue(iOrdinal).ToString

        End If

        Return RtnVal
    End Function

End Class
