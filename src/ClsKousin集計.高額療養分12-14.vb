Imports System.Data.Odbc
Partial Public Class ClsKousin集計

    ''' <summary>
    ''' Selects the 高額療養 rows for the month range, the instance's prefecture and insurer, and the
    ''' given DIV. Each row read becomes one 分解ファイル row: its T121, T122 and T123 go into 支払義務, 支払済
    ''' and 徴収金, under 帳票CD 5 and 内訳CD 12. The method either returns True or throws. When no rows
    ''' match, it inserts nothing and still returns True.
    ''' </summary>
    Public Function 高額療養分12(ByVal gS_TUKI As String, ByVal gE_TUKI As String, gDIV As Integer, ByVal g内訳NM As String) As Boolean
        Dim myMakeReader As OdbcDataReader = Nothing
        Dim RET As Boolean = False
        Dim SQL As String = ""

        SQL = "select "
        SQL += " tb1.NENDO as tb1_NENDO"
        SQL += ",tb1.TUKI as tb1_TUKI"
        SQL += ",tb1.TCD as tb1_TCD"
        SQL += ",tb1.HCD as tb1_HCD"
        SQL += ",tb1.T121 as tb1_T121"
        SQL += ",tb1.T122 as tb1_T122"
        SQL += ",tb1.T123 as tb1_T123"
        SQL += " from 高額療養 as tb1"

        ' Single quotes in both month bounds are doubled so that they stay inside the SQL
        ' literals. BETWEEN includes both ends, so rows for gS_TUKI and for gE_TUKI are both
        ' picked up.
        SQL += "  where tb1.TUKI between '" + Replace(gS_TUKI, "'", "''") + "' and '" + Replace(gE_TUKI, "'", "''") + "'"
        ' PrefectureNumber and InsurerNumber are class-level values rather than parameters, so
        ' every row read belongs to the prefecture and insurer the instance is currently set to.
        SQL += " and tb1.TCD = " + PrefectureNumber.ToString
        SQL += " and tb1.HCD = " + InsurerNumber.ToString
        ' gDIV filters here and is later written as 被保CD. Each inserted row's 被保CD therefore
        ' equals the DIV of the row it came from.
        SQL += " and tb1.DIV = " & gDIV & ";"
        Try
            ' The inserts further down go through the same _database object while this reader is
            ' still open and being read.
            myMakeReader = _database.ExecuteSql2(SQL, -1)
            If myMakeReader.HasRows Then
                While (myMakeReader.Read)
                    Dim myInsSql As String = "insert into 分解ファイル("
                    myInsSql += "  NENDO"           '年度
                    myInsSql += " ,TUKI"            '月
                    myInsSql += " ,TUKI_S"          '計上月
                    myInsSql += " ,TCD"             '都道府番号
                    myInsSql += " ,HCD"             '保険者番号
                    myInsSql += " ,帳票CD"          'KEY
                    myInsSql += " ,被保CD"          'KEY
                    myInsSql += " ,内訳CD"          'KEY
                    myInsSql += " ,内訳NM"          'KEY
                    myInsSql += " ,事業NO"          'KEY
                    myInsSql += " ,事業CD"          'KEY
                    myInsSql += " ,支払義務"
                    myInsSql += " ,支払済"
                    myInsSql += " ,徴収金"
                    myInsSql += ")"
                    myInsSql += " values("
                    myInsSql &= " '" & myMakeReader("tb1_NENDO") & "'"   '年度
                    myInsSql &= ",'" & myMakeReader("tb1_TUKI") & "'"    '月
                    '計上月
                    myInsSql += ",'" & DateAdd("m", -2, myMakeReader("tb1_TUKI")) & "'"
                    myInsSql &= "," & myMakeReader("tb1_TCD")     '都道府番号
                    myInsSql &= "," & myMakeReader("tb1_HCD")     '保険者番号
                    ' 帳票CD 5 is shared with the 13 and 14 methods. Those differ from this one only
                    ' in 内訳CD, the source columns and the default 内訳NM.
                    myInsSql += "," & 5       '帳票CD
                    myInsSql += "," & gDIV       '被保CD
                    myInsSql += "," & 12      '内訳CD
                    myInsSql += ",'" & If(g内訳NM <> "", Replace(g内訳NM, "'", "''"), "療　養　費") & "'"       '内訳ＮＭ
                    myInsSql += "," & 0      '事業NO
                    myInsSql += "," & 0       '事業CD
                    ' The three amounts are written unquoted in the order of the column list
                    ' above, so their positions must keep matching 支払義務, 支払済 and 徴収金.
                    myInsSql &= "," & myMakeReader("tb1_T121")
                    myInsSql &= "," & myMakeReader("tb1_T122")
                    myInsSql &= "," & myMakeReader("tb1_T123")
                    myInsSql += ");"

                    ' Each row is inserted by its own call as soon as it is read, so the number of
                    ' inserts equals the number of rows the select returns.
                    _database.ExecuteSql(myInsSql, -1)
                End While
            End If
            RET = True
        Catch ex As Exception
            ' The original exception is kept as InnerException, and the method name is prefixed to
            ' the message so callers can tell which breakdown failed.
            Throw New Exception("高額療養分12 " + ex.Message, ex)
        Finally
            ' The Finally block disposes the reader whether the loop finished or threw, because
            ' the reader is declared outside the Try.
            If myMakeReader IsNot Nothing Then
                myMakeReader.Dispose()
            End If
        End Try
        Return RET
    End Function
    Public Function 高額療養分13(ByVal gS_TUKI As String, ByVal gE_TUKI As String, gDIV As Integer, ByVal g内訳NM As String) As Boolean
        Dim myMakeReader As OdbcDataReader = Nothing
        Dim RET As Boolean = False
        Dim SQL As String = ""

        SQL = "select "
        SQL += " tb1.NENDO as tb1_NENDO"
        SQL += ",tb1.TUKI as tb1_TUKI"
        SQL += ",tb1.TCD as tb1_TCD"
        SQL += ",tb1.HCD as tb1_HCD"
        SQL += ",tb1.T131 as tb1_T131"
        SQL += ",tb1.T132 as tb1_T132"
        SQL += ",tb1.T133 as tb1_T133"
        SQL += " from 高額療養 as tb1"

        SQL += "  where tb1.TUKI between '" + Replace(gS_TUKI, "'", "''") + "' and '" + Replace(gE_TUKI, "'", "''") + "'"
        SQL += " and tb1.TCD = " + PrefectureNumber.ToString
        SQL += " and tb1.HCD = " + InsurerNumber.ToString
        SQL += " and tb1.DIV = " & gDIV & ";"
        Try
            myMakeReader = _database.ExecuteSql2(SQL, -1)
            If myMakeReader.HasRows Then
                While (myMakeReader.Read)
                    Dim myInsSql As String = "insert into 分解ファイル("
                    myInsSql += "  NENDO"           '年度
                    myInsSql += " ,TUKI"            '月
                    myInsSql += " ,TUKI_S"          '計上月
                    myInsSql += " ,TCD"             '都道府番号
                    myInsSql += " ,HCD"             '保険者番号
                    myInsSql += " ,帳票CD"          'KEY
                    myInsSql += " ,被保CD"          'KEY
                    myInsSql += " ,内訳CD"          'KEY
                    myInsSql += " ,内訳NM"          'KEY
                    myInsSql += " ,事業NO"          'KEY
                    myInsSql += " ,事業CD"          'KEY
                    myInsSql += " ,支払義務"
                    myInsSql += " ,支払済"
                    myInsSql += " ,徴収金"
                    myInsSql += ")"
                    myInsSql += " values("
                    myInsSql &= " '" & myMakeReader("tb1_NENDO") & "'"   '年度
                    myInsSql &= ",'" & myMakeReader("tb1_TUKI") & "'"    '月
                    '計上月
                    myInsSql += ",'" & DateAdd("m", -2, myMakeReader("tb1_TUKI")) & "'"
                    myInsSql &= "," & myMakeReader("tb1_TCD")     '都道府番号
                    myInsSql &= "," & myMakeReader("tb1_HCD")     '保険者番号
                    myInsSql += "," & 5       '帳票CD
                    myInsSql += "," & gDIV       '被保CD
                    ' 内訳CD 13 is what separates these rows from the 12 and 14 rows inserted under
                    ' the same 帳票CD 5 and 被保CD.
                    myInsSql += "," & 13      '内訳CD
                    myInsSql += ",'" & If(g内訳NM <> "", Replace(g内訳NM, "'", "''"), "移　送　費") & "'"       '内訳ＮＭ
                    myInsSql += "," & 0      '事業NO
                    myInsSql += "," & 0       '事業CD
                    myInsSql &= "," & myMakeReader("tb1_T131")
                    myInsSql &= "," & myMakeReader("tb1_T132")
                    myInsSql &= "," & myMakeReader("tb1_T133")
                    myInsSql += ");"

                    _database.ExecuteSql(myInsSql, -1)
                End While
            End If
            RET = True
        Catch ex As Exception
            Throw New Exception("高額療養分13 " + ex.Message, ex)
        Finally
            If myMakeReader IsNot Nothing Then
                myMakeReader.Dispose()
            End If
        End Try
        Return RET
    End Function
    ''' <summary>
    ''' Same flow as 高額療養分12, but it reads T141, T142 and T143, writes 内訳CD 14 and defaults 内訳NM to
    ''' "訪問看護療養費".
    ''' </summary>
    Public Function 高額療養分14(ByVal gS_TUKI As String, ByVal gE_TUKI As String, gDIV As Integer, ByVal g内訳NM As String) As Boolean
        Dim myMakeReader As OdbcDataReader = Nothing
        Dim RET As Boolean = False
        Dim SQL As String = ""

        SQL = "select "
        SQL += " tb1.NENDO as tb1_NENDO"
        SQL += ",tb1.TUKI as tb1_TUKI"
        SQL += ",tb1.TCD as tb1_TCD"
        SQL += ",tb1.HCD as tb1_HCD"
        SQL += ",tb1.T141 as tb1_T141"
        SQL += ",tb1.T142 as tb1_T142"
        SQL += ",tb1.T143 as tb1_T143"
        SQL += " from 高額療養 as tb1"

        SQL += "  where tb1.TUKI between '" + Replace(gS_TUKI, "'", "''") + "' and '" + Replace(gE_TUKI, "'", "''") + "'"
        SQL += " and tb1.TCD = " + PrefectureNumber.ToString
        SQL += " and tb1.HCD = " + InsurerNumber.ToString
        SQL += " and tb1.DIV = " & gDIV & ";"
        Try
            myMakeReader = _database.ExecuteSql2(SQL, -1)
            If myMakeReader.HasRows Then
                While (myMakeReader.Read)
                    Dim myInsSql As String = "insert into 分解ファイル("
                    myInsSql += "  NENDO"           '年度
                    myInsSql += " ,TUKI"            '月
                    myInsSql += " ,TUKI_S"          '計上月
                    myInsSql += " ,TCD"             '都道府番号
                    myInsSql += " ,HCD"             '保険者番号
                    myInsSql += " ,帳票CD"          'KEY
                    myInsSql += " ,被保CD"          'KEY
                    myInsSql += " ,内訳CD"          'KEY
                    myInsSql += " ,内訳NM"          'KEY
                    myInsSql += " ,事業NO"          'KEY
                    myInsSql += " ,事業CD"          'KEY
                    myInsSql += " ,支払義務"
                    myInsSql += " ,支払済"
                    myInsSql += " ,徴収金"
                    myInsSql += ")"
                    myInsSql += " values("
                    myInsSql &= " '" & myMakeReader("tb1_NENDO") & "'"   '年度
                    myInsSql &= ",'" & myMakeReader("tb1_TUKI") & "'"    '月
                    '計上月
                    myInsSql += ",'" & DateAdd("m", -2, myMakeReader("tb1_TUKI")) & "'"
                    myInsSql &= "," & myMakeReader("tb1_TCD")     '都道府番号
                    myInsSql &= "," & myMakeReader("tb1_HCD")     '保険者番号
                    myInsSql += "," & 5       '帳票CD
                    myInsSql += "," & gDIV       '被保CD
                    ' 内訳CD 14 keys these rows apart from the other two breakdowns written by this
                    ' file.
                    myInsSql += "," & 14      '内訳CD
                    myInsSql += ",'" & If(g内訳NM <> "", Replace(g内訳NM, "'", "''"), "訪問看護療養費") & "'"       '内訳ＮＭ
                    myInsSql += "," & 0      '事業NO
                    myInsSql += "," & 0       '事業CD
                    myInsSql &= "," & myMakeReader("tb1_T141")
                    myInsSql &= "," & myMakeReader("tb1_T142")
                    myInsSql &= "," & myMakeReader("tb1_T143")
                    myInsSql += ");"

                    _database.ExecuteSql(myInsSql, -1)
                End While
            End If
            RET = True
        Catch ex As Exception
            Throw New Exception("高額療養分14 " + ex.Message, ex)
        Finally
            If myMakeReader IsNot Nothing Then
                myMakeReader.Dispose()
            End If
        End Try
        Return RET
    End Function
    ''' <summary>
    ''' Runs SELECT pItem FROM pTable, with pCond as the WHERE clause when it is given, and returns
    ''' the first row's value as text. The decision about numeric versus text decides what an empty
    ''' result becomes: "0" for numbers, "" for text.
    ''' </summary>
    Public Function Refer(ByVal pTable As String, ByVal pItem As String, Optional ByVal pCond As String = "", Optional ByVal pDsn As String = "") As String
        Refer = ""
        Dim 計算項目 As Boolean = False
        Dim myMakeReader As OdbcDataReader = Nothing
        Dim SQL As String = ""
        Dim myMtbl As New DataTable
        Dim 項目型 As String
        Dim 数値型 As Boolean = False

        ' Any of + - * / in pItem marks it as an expression. For example, "T121+T122" becomes
        ' "T121+T122 as item", is assumed numeric, and is read back through the alias. A column
        ' name that contains a hyphen is also treated this way.
        If pItem.IndexOf("+") >= 0 _
                    Or pItem.IndexOf("-") >= 0 _
                    Or pItem.IndexOf("*") >= 0 _
                    Or pItem.IndexOf("/") >= 0 Then
            計算項目 = True
            数値型 = True
            pItem = pItem + " as item"
        End If
        SQL = "SELECT " & pItem & " FROM " & pTable
        If pCond <> "" Then
            SQL &= " Where " & pCond
        End If
        SQL &= ";"
        Try
            If Not 計算項目 Then
                ' Plain columns are typed from the schema of the lower-cased table name. Only the
                ' first row whose COLUMN_NAME equals the lower-cased pItem is used. If none
                ' matches, 数値型 stays False, so missing values come back as "".
                myMtbl = _database.GetSchema(pTable.ToLower)
                For i As Integer = 0 To myMtbl.Rows.Count - 1
                    If myMtbl.Rows(i).Item("COLUMN_NAME").ToString = pItem.ToLower Then
                        項目型 = CStr(myMtbl.Rows(i).Item("TYPE_NAME"))
                        ' Any type name containing char, date or time counts as text. Every other
                        ' type, such as integer or numeric, counts as numeric and yields "0"
                        ' instead of "" for nulls and empty results.
                        If 項目型.IndexOf("varchar", StringComparison.OrdinalIgnoreCase) >= 0 _
                           Or 項目型.IndexOf("char", StringComparison.OrdinalIgnoreCase) >= 0 _
                           Or 項目型.IndexOf("date", StringComparison.OrdinalIgnoreCase) >= 0 _
                           Or 項目型.IndexOf("time", StringComparison.OrdinalIgnoreCase) >= 0 _
                           Or 項目型.IndexOf("timestamp", StringComparison.OrdinalIgnoreCase) >= 0 Then
                            数値型 = False
                        Else
                            数値型 = True
                        End If
                        Exit For
                    End If
                Next
            End If

            myMakeReader = _database.ExecuteSql2(SQL, -1)
            ' Only the first row is read; any further rows the condition matches are ignored.
            If myMakeReader.HasRows Then
                myMakeReader.Read()
                If 計算項目 Then
                    ' GetValue applies the same null mapping to a row that exists but holds
                    ' DBNull, so callers see "0" or "" in both the no-row case and the null case.
                    Refer = GetValue(myMakeReader, "item", 数値型)
                Else
                    Refer = GetValue(myMakeReader, pItem, 数値型)
                End If
            Else
                If 数値型 = True Then
                    Refer = "0"
                Else
                    Refer = ""
                End If
            End If
            myMakeReader.Dispose()
        Catch ex As Exception
            Throw New Exception("Refer " + ex.Message, ex)
        End Try

    End Function
    ''' <summary>
    ''' Same query shape as Refer, but it returns column 0 of the first row as a Decimal. No rows or
    ''' a DBNull value give 0. Text that CDec cannot convert throws, and the exception is rethrown
    ''' with a "Refer2" prefix.
    ''' </summary>
    Public Function Refer2(ByVal pTable As String, ByVal pItem As String, Optional ByVal pCond As String = "", Optional ByVal pDsn As String = "") As Decimal
        Refer2 = 0
        Dim myMakeReader As OdbcDataReader = Nothing
        Dim SQL As String = ""
        Dim myMtbl As New DataTable

        If pItem.IndexOf("+") >= 0 _
                    Or pItem.IndexOf("-") >= 0 _
                    Or pItem.IndexOf("*") >= 0 _
                    Or pItem.IndexOf("/") >= 0 Then
            ' The alias only keeps the expression's column named. The value is read by ordinal 0,
            ' so the result is the same either way.
            pItem = pItem + " as item"
        End If
        SQL = "SELECT " & pItem & " FROM " & pTable
        If pCond <> "" Then
            SQL &= " Where " & pCond
        End If
        SQL &= ";"
        Try
            myMakeReader = _database.ExecuteSql2(SQL, -1)
            If myMakeReader.HasRows Then
                myMakeReader.Read()
                If Not IsDBNull(myMakeReader(0)) Then Refer2 = CDec(myMakeReader(0))
            End If
            myMakeReader.Dispose()
        Catch ex As Exception
            Throw New Exception("Refer2 " + ex.Message, ex)
        End Try
    End Function
    ''' <summary>
    ''' Sums pItem over the rows that match pCond, using its own OdbcDatabase connected to "kokuho"
    ''' instead of the shared _database. SUM over zero rows returns one NULL row, which is turned
    ''' into 0 here.
    ''' </summary>
    Public Function Refer3(ByVal pTable As String, ByVal pItem As String, Optional ByVal pCond As String = "", Optional ByVal pDsn As String = "") As Decimal
        Refer3 = 0
        Dim myMakeReader As OdbcDataReader = Nothing
        Dim db As New OdbcDatabase
        Dim SQL As String = ""
        Dim myMtbl As New DataTable

        ' For example, pItem "T121" becomes "sum(T121) as item", so the caller passes a bare
        ' column or expression without any aggregate.
        pItem = "sum(" + pItem + ") as item"
        SQL = "SELECT " & pItem & " FROM " & pTable
        If pCond <> "" Then
            SQL &= " Where " & pCond
        End If
        SQL &= ";"
        Try
            ' A connection is opened on every call and closed in Finally, so repeated calls each
            ' pay the connect cost.
            db.Connect("kokuho")
            myMakeReader = db.ExecuteSql2(SQL, -1)
            If myMakeReader.HasRows Then
                myMakeReader.Read()
                If Not IsDBNull(myMakeReader(0)) Then
                    Refer3 = CDec(myMakeReader(0))
                Else
                    Refer3 = 0
                End If
            End If
        Catch ex As Exception
            Throw New Exception("Refer3 " + ex.Message, ex)
        Finally
            If myMakeReader IsNot Nothing Then
                myMakeReader.Dispose()
            End If
            db.Disconnect()
        End Try
    End Function
    ''' <summary>
    ''' Returns the largest value of pItem among the matching rows as a Decimal, using its own
    ''' "kokuho" connection like Refer3. When there are no rows, or only nulls, MAX yields NULL and
    ''' the result stays 0.
    ''' </summary>
    Public Function Last(ByVal pTable As String, ByVal pItem As String, Optional ByVal pCond As String = "", Optional ByVal pDsn As String = "") As Decimal
        Last = 0
        Dim myMakeReader As OdbcDataReader = Nothing
        Dim db As New OdbcDatabase
        Dim SQL As String = ""
        Dim myMtbl As New DataTable

        pItem = "max(" + pItem + ") as item"
        SQL = "SELECT " & pItem & " FROM " & pTable
        If pCond <> "" Then
            SQL &= " Where " & pCond
        End If
        SQL &= ";"
        Try
            db.Connect("kokuho")
            myMakeReader = db.ExecuteSql2(SQL, -1)
            If myMakeReader.HasRows Then
                myMakeReader.Read()
                If Not IsDBNull(myMakeReader(0)) Then
                    Last = CDec(myMakeReader(0))
                End If
            End If
        Catch ex As Exception
            Throw New Exception("Refer3 " + ex.Message, ex)
        Finally
            If myMakeReader IsNot Nothing Then
                myMakeReader.Dispose()
            End If
            db.Disconnect()
        End Try
    End Function

    ''' <summary>
    ''' Checks whether any row of pTable has pItem equal to the quoted text pData, with pCond added
    ''' using AND. When pKbn is 1, the result is True if a row exists. For any other pKbn, the
    ''' result is True if no row exists.
    ''' </summary>
    Public Function Exist(ByVal pKbn As Integer, ByVal pData As String, ByVal pTable As String, ByVal pItem As String, Optional ByVal pCond As String = "") As Boolean
        Exist = False
        Dim SQL As String = ""

        SQL = "SELECT " & pItem & " FROM " & pTable & " Where " & pItem & " = '" & Replace(pData, "'", "''") & "'"
        If pCond <> "" Then
            SQL &= " AND " & pCond
        End If
        SQL &= ";"
        Try
            Dim myMakeReader As OdbcDataReader = _database.ExecuteSql2(SQL, -1)
            If myMakeReader.HasRows Then
                ' Worked cases: pKbn 1 with a match gives True, and pKbn 0 with a match gives
                ' False. Without a match the answers swap, so 0 can serve as a "value is still
                ' free" check.
                If pKbn = 1 Then
                    Exist = True
                Else
                    Exist = False
                End If
            Else
                If pKbn = 1 Then
                    Exist = False
                Else
                    Exist = True
                End If
            End If
            myMakeReader.Dispose()
        Catch ex As Exception
            Throw New Exception("Exist " + ex.Message, ex)
        End Try
    End Function
    ''' <summary>
    ''' Long overload: same inverted-by-pKbn logic, but pData is written unquoted as a number, for
    ''' numeric key columns.
    ''' </summary>
    Public Function Exist(ByVal pKbn As Integer, ByVal pData As Long, ByVal pTable As String, ByVal pItem As String, Optional ByVal pCond As String = "") As Boolean
        Exist = False
        Dim SQL As String = ""

        SQL = "SELECT " & pItem & " FROM " & pTable & " Where " & pItem & " = " & pData
        If pCond <> "" Then
            SQL &= " AND " & pCond
        End If
        SQL &= ";"
        Try
            Dim myMakeReader As OdbcDataReader = _database.ExecuteSql2(SQL, -1)
            If myMakeReader.HasRows Then
                If pKbn = 1 Then
                    Exist = True
                Else
                    Exist = False
                End If
            Else
                If pKbn = 1 Then
                    Exist = False
                Else
                    Exist = True
                End If
            End If
            myMakeReader.Dispose()
        Catch ex As Exception
            Throw New Exception("Exist " + ex.Message, ex)
        End Try
    End Function
    ''' <summary>
    ''' Decimal overload: pData is written unquoted through VB string conversion. Otherwise it
    ''' behaves like the other two overloads.
    ''' </summary>
    Public Function Exist(ByVal pKbn As Integer, ByVal pData As Decimal, ByVal pTable As String, ByVal pItem As String, Optional ByVal pCond As String = "") As Boolean
        Exist = False
        Dim SQL As String = ""

        SQL = "SELECT " & pItem & " FROM " & pTable & " Where " & pItem & " = " & pData
        If pCond <> "" Then
            SQL &= " AND " & pCond
        End If
        SQL &= ";"
        Try
            Dim myMakeReader As OdbcDataReader = _database.ExecuteSql2(SQL, -1)
            If myMakeReader.HasRows Then
                If pKbn = 1 Then
                    Exist = True
                Else
                    Exist = False
                End If
            Else
                If pKbn = 1 Then
                    Exist = False
                Else
                    Exist = True
                End If
            End If
            myMakeReader.Dispose()
        Catch ex As Exception
            Throw New Exception("Exist " + ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Finds the GENGO row whose SDATE to EDATE range contains pDate and returns its GENGO followed
    ''' by a space and the year within that range. For example, if SDATE starts with year Y and
    ''' pDate with year Y+3, the number is 4. When no row matches, the result is "".
    ''' </summary>
    Public Function GetWareki(ByVal pDate As String) As String
        Dim Wareki As String = ""
        Dim myGENGO As String
        Dim myMakeReader As OdbcDataReader = Nothing
        Dim SQL As String = ""

        SQL = "SELECT * FROM GENGO Where SDATE <= '" & Replace(pDate, "'", "''") & "' AND EDATE >= '" & Replace(pDate, "'", "''") & "';"
        Try
            myMakeReader = _database.ExecuteSql2(SQL, -1)
            If myMakeReader.HasRows Then
                myMakeReader.Read()
                myGENGO = CStr(myMakeReader("GENGO"))
                Dim myGDATE As String = CStr(myMakeReader("SDATE"))
                ' Both pDate and SDATE must begin with a four-digit year, because their first four
                ' characters are parsed as integers. Otherwise Integer.Parse throws, and the error
                ' surfaces as a GetWareki exception.
                myGDATE = myGDATE.Substring(0, 4)
                myGDATE = CStr(Integer.Parse(pDate.Substring(0, 4)) - Integer.Parse(myGDATE) + 1)
                Wareki = myGENGO + " " + myGDATE
            End If
            myMakeReader.Dispose()
        Catch ex As Exception
            Throw New Exception("GetWareki " + ex.Message, ex)
        Finally
        End Try
        Return Wareki
    End Function
    ''' <summary>
    ''' Finds the GENGO2 row whose range contains pDate, adds its ADDNEN to the number in pDate's
    ''' first two characters, and keeps the rest of pDate unchanged. For example, "05" followed by
    ''' "/01" with ADDNEN 100 gives "105/01". When no row matches, the result is "".
    ''' </summary>
    Public Function GetSeireki(ByVal pDate As String) As String
        Dim Seireki As String = ""
        Dim myADDNEN As String
        Dim myMakeReader As OdbcDataReader = Nothing
        Dim SQL As String = ""

        SQL = "SELECT * FROM GENGO2 Where SDATE <= '" & Replace(pDate, "'", "''") & "' AND EDATE >= '" & Replace(pDate, "'", "''") & "';"
        Try
            myMakeReader = _database.ExecuteSql2(SQL, -1)
            If myMakeReader.HasRows Then
                myMakeReader.Read()
                myADDNEN = CStr(myMakeReader("ADDNEN"))
                ' Going through Integer drops leading zeros. With ADDNEN 0, "05" becomes "5", so
                ' the result can be shorter than the input.
                myADDNEN = CStr(Integer.Parse(pDate.Substring(0, 2)) + Integer.Parse(myADDNEN))
                Seireki = myADDNEN + pDate.Substring(2)
            End If
            myMakeReader.Dispose()
        Catch ex As Exception
            Throw New Exception("GetSeireki " + ex.Message, ex)
        Finally
        End Try
        Return Seireki
    End Function

    ''' <summary>
    ''' Deletes every GNERR row whose ERRCD equals the empty string and returns True once the
    ''' statement runs. Rows with any other ERRCD are kept.
    ''' </summary>
    Public Function ERRCD削() As Boolean
        Dim RET As Boolean = False
        Dim SQL As String

        SQL = "  Delete From GNERR as tb1 "
        SQL += " where tb1.ERRCD = '' "

        Try
            _database.ExecuteSql(SQL, -1)
            RET = True
        Catch ex As Exception
            Throw New Exception("ERRCD削 " + ex.Message, ex)
        Finally
        End Try
        Return RET
    End Function

    '************************************************************************************************
    '機能      : データリーダーから値を分別共通なしのCDデータ用
    '************************************************************************************************
    Public Function GetValue(ByVal myReader As OdbcDataReader, ByVal strName As String, ByVal pNum As Boolean) As String
        ' Reads the named column from the reader's current row. Read must already have been called
        ' on the reader before this method is used.
        GetValue = ""
        Dim iNum As Integer = 0

        ' GetOrdinal throws IndexOutOfRangeException when the reader has no column with this name.
        ' For expressions, that is why Refer reads through the "item" alias.
        iNum = myReader.GetOrdinal(strName)
        ' A DBNull becomes "0" when pNum is True and "" otherwise. Any other value is returned
        ' through its own ToString.
        If myReader.IsDBNull(iNum) Then
            If pNum = True Then
                GetValue = "0"
            Else
                GetValue = ""
            End If
        Else
            GetValue = myReader.GetValue(iNum).ToString
        End If

    End Function

End Class
