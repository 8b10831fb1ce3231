' Reads rows from an ODBC database through the late-bound Connection object and writes them to CSV
' files, with helpers for shifting dates, formatting era years from the GENGO table, fetching
' single values and checking whether rows exist. Open must run before any other method, because
' every query goes through Connection.ExecuteSql2, and Close ends the session. Each of the three
' CSV exports builds one SELECT, writes a quoted header line and then streams the reader row by
' row. For every row it calls GetWareki2 for the year field and Refer for a name field while the
' main reader is still open. OUTCNT holds the row count of the latest export and CheckCount adds
' those counts up across exports. An export whose count stays 0 deletes its file.
Imports System.Data.Odbc

Public Class InsuranceCsvExporter
    ''' <summary>
    ''' Holds the connection object that Open creates, and it is Nothing until Open has run. It is
    ''' declared without a type, so Connect, Disconnect, Dispose, ExecuteSql2 and GetSchema are all
    ''' bound at run time, and a member the object lacks fails only when the call runs.
    ''' </summary>
    Public Connection
    ''' <summary>
    ''' Chooses which connection class Open creates: OdbcDatabase2 when True, OdbcDatabase
    ''' otherwise. It also decides whether Close disposes the object, so it should keep the same
    ''' value from Open to Close for the two to agree.
    ''' </summary>
    Public gBack As Boolean = False
    ''' <summary>
    ''' Set True only after Connect returns and False only after a successful Close; a Connect or
    ''' Disconnect that throws leaves it as it was.
    ''' </summary>
    Dim ConFlg As Boolean = False       '接続フラグ True:接続済み
    ''' <summary>
    ''' Number of data lines written by the most recent CSV export. Each export sets it to 0 right
    ''' after writing its header and adds one per data line, and its Finally block reads it to
    ''' decide whether to delete the file.
    ''' </summary>
    Public OUTCNT As Integer = 0
    ''' <summary>
    ''' Running total of data lines across exports. Each export that ends adds its OUTCNT here
    ''' unless it deleted its file, and nothing in this class sets it back, so it grows across calls
    ''' until a caller resets it.
    ''' </summary>
    Public CheckCount As Integer = 0
    ''' <summary>
    ''' Untyped two-dimensional array with indexes 0 to 100 by 0 to 5, allocated when the instance
    ''' is created.
    ''' </summary>
    Public FieldValues(100, 5)

    '==========================================================
    'OPEN処理
#Region "Open"
    '----------------------------------------------------------
    '           Open
    '----------------------------------------------------------
    Public Function Open() As Boolean
        ' Creates a new connection object on every call and connects it with that class's default
        ' settings. The new object replaces whatever Connection held before, and the earlier
        ' object is not closed here. The result is True on success; a failing Connect is rethrown,
        ' so the function never returns False to a caller.
        If gBack Then
            Connection = New OdbcDatabase2
        Else
            Connection = New OdbcDatabase
        End If
        Open = False
        Try
            ' ConFlg and the True result are set only after Connect returns, so a throw here
            ' leaves both unchanged.
            Connection.Connect()
            ConFlg = True
            Open = True
        Catch ex As Exception
            ' The caught exception stays attached as InnerException, so the driver's own error and
            ' stack remain available behind the "Open " prefix.
            Throw New Exception("Open " & ex.Message, ex)
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Works like the parameterless Open, but passes pDsn to Connect so that the caller chooses the
    ''' data source. Whatever Connect does with that name is up to the chosen connection class.
    ''' </summary>
    Public Function Open(pDsn As String) As Boolean
        If gBack Then
            Connection = New OdbcDatabase2
        Else
            Connection = New OdbcDatabase
        End If
        Open = False
        Try
            Connection.Connect(pDsn)
            ConFlg = True
            Open = True
        Catch ex As Exception
            Throw New Exception("Open " & ex.Message, ex)
        Finally
        End Try
    End Function
#End Region
    '
    '----------------------------------------------------------
    'CLOSE処理
#Region "Close"
    '----------------------------------------------------------
    '           CLOSE
    '----------------------------------------------------------
    Public Function Close() As Boolean
        ' Disconnects the connection and, only when gBack is False, disposes it as well.
        ' Connection must already hold an object from Open. Otherwise the late-bound call on
        ' Nothing throws, and that is rethrown with a "Close " prefix. Like Open, it returns True
        ' or throws.
        Close = False
        Try
            Connection.Disconnect()
            ' With gBack True the object in Connection is disconnected but not disposed, so it is
            ' still reachable through the field after Close.
            If Not gBack Then
                Connection.Dispose()
            End If
            ConFlg = False
            Close = True
        Catch ex As Exception
            Throw New Exception("Close " & ex.Message, ex)
        Finally
        End Try
    End Function
#End Region
    '
    '----------------------------------------------------------
    'ｵｰﾊﾞｰﾛｰﾄﾞ処理
#Region "Overload"
    '----------------------------------------------------------
    '           HIdukeWA
    '----------------------------------------------------------
    Public Function HIdukeWA(pDate As String, KAZU As String, pYM As String) As String
        ' Shifts a date string by KAZU years, months or days and returns the shifted date as text.
        ' The input is kept in strDate before pDate is rewritten, so the empty case can return
        ' exactly what came in.
        Dim strDate As String = pDate
        Dim newDate As Date
        Try
            ' An empty date comes straight back as "" with no parsing or shifting, so blank input
            ' gives blank output instead of a parse error.
            If pDate = "" Then
                HIdukeWA = strDate
                Exit Function
            End If
            ' Only a length of exactly 8 is treated as yyyyMMdd: "20240131" becomes "2024/01/31".
            ' Any other length goes to Date.Parse as given and must already be in a form the
            ' current culture accepts.
            If Len(pDate) = 8 Then
                pDate = Mid(pDate, 1, 4) & "/" & Mid(pDate, 5, 2) & "/" & Mid(pDate, 7, 2)
            End If
            ' Date.Parse follows the current culture and throws on text it cannot read. The catch
            ' below rethrows that with a "HizukeWa " prefix.
            newDate = Date.Parse(pDate)
            ' pYM picks the unit by exact, case-sensitive match on "Y", "M" or "D". Any other
            ' value shifts nothing, but the date is still parsed and reformatted. KAZU is a string
            ' that is turned into an integer at each call, so a non-numeric KAZU throws.
            If pYM = "Y" Then
                newDate = newDate.AddYears(KAZU)
            End If
            If pYM = "M" Then
                ' AddMonths keeps the day when the target month has it and otherwise uses that
                ' month's last day. "20240131" with KAZU "1" and pYM "M" gives 29 February 2024,
                ' and KAZU "-1" gives 31 December 2023.
                newDate = newDate.AddMonths(KAZU)
            End If
            If pYM = "D" Then
                newDate = newDate.AddDays(CInt(KAZU))
            End If
            ' ToString with no format gives the current culture's general date and time. The
            ' result therefore carries a time part and is not in the eight-digit form that may
            ' have come in.
            strDate = newDate.ToString()
            HIdukeWA = strDate
        Catch ex As Exception
            Throw New Exception("HizukeWa " & ex.Message, ex)
        Finally
        End Try
    End Function


    '----------------------------------------------------------
    '           GetWareki
    '----------------------------------------------------------
    Public Function GetWareki(pDate As String) As String
        ' Returns the era name and the era-relative year for pDate from the GENGO row whose SDATE
        ' to EDATE range contains the date. The year is pDate's first four characters minus
        ' SDATE's first four, plus 1, padded to two digits. The result is two spaces, the era
        ' name, a space and that year, or "" when no row matches.
        Dim retData As String = ""
        Dim fDate As String = ""  ' 元号
        Dim wDate As String  ' 日付

        ' Normalising to yyyyMMdd lets the date be compared as quoted text against SDATE and
        ' EDATE. pDate must still begin with a four-digit year, because the year arithmetic below
        ' reads pDate itself rather than this normalised value.
        wDate = Date.Parse(pDate).ToString("yyyyMMdd")

        Dim myReader As OdbcDataReader = Nothing

        Dim mySQL As String = ""
        ' Only the digits produced by ToString("yyyyMMdd") go inside the quotes. If more than one
        ' row matches, only the first row the driver returns is used.
        mySQL = ("Select * FROM " & "GENGO Where SDATE <= '" & wDate & "' AND EDATE >= '" & wDate & "';")

        Try
            myReader = Connection.ExecuteSql2(mySQL)
            If myReader.HasRows Then
                myReader.Read()
                fDate = myReader("GENGO")
                ' Only the first four characters of SDATE, its year, take part in the calculation
                ' below.
                wDate = myReader("SDATE")
                wDate = wDate.Substring(0, 4)
                ' Example: pDate "2020/05/01" with SDATE "20190501" gives 2020 - 2019 + 1 = 2,
                ' formatted "02". The same date with an SDATE year of 1989 gives 32 as "32".
                wDate = (Integer.Parse(pDate.Substring(0, 4)) - Integer.Parse(wDate) + 1).ToString("00")
                retData = ("  " & fDate & " " & wDate)
            End If
            GetWareki = retData
            myReader.Dispose()
            Exit Function
        Catch ex As Exception
            Throw New Exception("GetWareki " & ex.Message, ex)
        Finally
            If myReader IsNot Nothing Then myReader.Dispose()
        End Try
    End Function

    '----------------------------------------------------------
    '           GetWarekiYM 年月まで
    '----------------------------------------------------------
    Public Function GetWarekiYM(pDate As String) As String
        ' Does the same GENGO lookup and year arithmetic as GetWareki, then appends the two
        ' characters at zero-based positions 5 and 6 of pDate as the month. That step expects
        ' pDate shaped like "yyyy/MM/dd" or "yyyy-MM-dd", with the month right after a
        ' one-character separator. It returns "" when no era row covers the date.
        Dim retData As String = ""
        Dim fDate As String = ""    ' 元号
        Dim wDate As String  ' 日付
        wDate = Date.Parse(pDate).ToString("yyyyMMdd")

        Dim mySQL As String = ""
        mySQL = ("Select * FROM " & "GENGO Where SDATE <= '" & wDate & "' AND EDATE >= '" & wDate & "';")

        Dim myReader As OdbcDataReader = Nothing
        Try
            myReader = Connection.ExecuteSql2(mySQL)
            If myReader.HasRows Then
                myReader.Read()
                fDate = myReader("GENGO")
                wDate = myReader("SDATE")
                wDate = wDate.Substring(0, 4)
                wDate = (Integer.Parse(pDate.Substring(0, 4)) - Integer.Parse(wDate) + 1).ToString("00")
                ' Example: "2020/05/01" in an era whose SDATE starts with 2019 yields two spaces,
                ' the era name, a space and then "0205": year and month with no separator between
                ' them.
                retData = ("  " & fDate & " " & wDate) & pDate.Substring(5, 2)

            End If
            ' Exit Function still runs Finally, which disposes the reader before the value reaches
            ' the caller.
            GetWarekiYM = retData
            Exit Function
        Catch ex As Exception
            Throw New Exception("GetWarekiYM " & ex.Message, ex)
        Finally
            If myReader IsNot Nothing Then myReader.Dispose()
        End Try
    End Function

    '----------------------------------------------------------
    '           GetWareki2 指定された書式で和暦出力
    '----------------------------------------------------------
    Public Function GetWareki2(pDate As String, FMT As String) As String
        ' Formats pDate by filling placeholders in FMT, which is upper-cased first so that "gg"
        ' and "GG" both work. GG becomes the era name, JJ the two-digit era year, MM and DD the
        ' zero-padded month and day, and ZM and ZD the month and day padded with a leading space.
        ' When no GENGO row covers the date, the result is "" and the rest of FMT is dropped as
        ' well.
        Dim retData As String = ""
        Dim fDate As String = ""    ' 元号
        Dim wDate As String  ' 日付
        Dim sDate As String  ' 日付
        Dim sFMT As String  'フォーマット

        Dim myReader As OdbcDataReader = Nothing

        Dim mySQL As String = ""

        Dim wFMM As String
        Dim wFDD As String

        ' sDate is the normalised yyyyMMdd form and supplies the month and day below. The era
        ' year, as in GetWareki, still comes from pDate's own first four characters.
        sDate = Date.Parse(pDate).ToString("yyyyMMdd")
        ' Upper-casing covers the whole format, so lower-case letters in literal text change too,
        ' and a lower-case "mm" or "dd" is filled in like its upper-case form.
        sFMT = FMT.ToUpper()
        mySQL = ("Select * FROM " & "GENGO Where SDATE <= '" & sDate & "' AND EDATE >= '" & sDate & "';")

        Try
            myReader = Connection.ExecuteSql2(mySQL)
            If myReader.HasRows Then
                myReader.Read()
                fDate = myReader("GENGO")
                wDate = myReader("SDATE")
                wDate = wDate.Substring(0, 4)
                ' The integer result lands in the String wDate through implicit conversion; Val
                ' turns it back into a number so the "00" format can pad it.
                wDate = Integer.Parse(pDate.Substring(0, 4)) - Integer.Parse(wDate) + 1
                retData = sFMT
                ' Replacements run in order on the result as it grows: GG, then JJ, MM and DD,
                ' then ZM and ZD. With "ggJJ年度", the format the exports pass, the result is the
                ' era name, the two-digit year and 年度; for an era year of 2 that is the era name
                ' followed by "02年度".
                retData = retData.Replace("GG", fDate)
                retData = retData.Replace("JJ", Val(wDate).ToString("00"))
                ' Month and day come from sDate positions 4–5 and 6–7: "20200501" gives "05" for
                ' MM and "01" for DD.
                retData = retData.Replace("MM", sDate.Substring(4, 2))
                retData = retData.Replace("DD", sDate.Substring(6, 2))
                ' Checks sFMT, not the partly filled result. ZM drops the leading zero and pads
                ' with a space instead: month "05" becomes Val 5, then " 5" after the prefix, and
                ' Right keeps " 5"; month "12" becomes " 12", and Right keeps "12".
                If sFMT.IndexOf("ZM") >= 0 Then
                    wFMM = " " & Val(sDate.Substring(4, 2)).ToString
                    wFMM = Right(wFMM, 2)
                    retData = retData.Replace("ZM", wFMM)
                End If
                If sFMT.IndexOf("ZD") >= 0 Then
                    ' Same padding for the day: day "07" becomes " 7", while day "23" stays "23".
                    wFDD = " " & Val(sDate.Substring(6, 2)).ToString
                    wFDD = Right(wFDD, 2)
                    retData = retData.Replace("ZD", wFDD)
                End If

            End If
            GetWareki2 = retData

        Catch ex As Exception
            Throw New Exception("GetWarekiYM2 " & ex.Message, ex)
        Finally

            If myReader IsNot Nothing Then myReader.Dispose()

        End Try
    End Function

    Public Function BuildDisplayFlag(SRTWK(,) As String, CNT As Integer) As String
        Dim HIT As Boolean = False

        Return HIT

    End Function
#End Region


    '----------------------------------------------------------
    '           Refer 
    '----------------------------------------------------------
#Region "Refer"
    ''' <summary>
    ''' Returns one value as text from the first row of SELECT pItem FROM pTable, with pCond as the
    ''' WHERE clause when it is not empty. It first decides whether the value is numeric, so that a
    ''' missing row or a NULL comes back as "0" instead of "". Expressions count as numeric, plain
    ''' columns are classified from the table's schema, and GetValue does the NULL mapping. pTable,
    ''' pItem and pCond are placed into the SQL text exactly as given.
    ''' </summary>
    Public Function Refer(pTable As String, pItem As String, Optional pCond As String = "") As String
        Dim retData As String = ""
        Dim AsItem As Boolean = False
        Dim myReader As OdbcDataReader = Nothing
        Dim mySQL As String = ""
        Dim myDt As New DataTable
        Dim iType As String
        ' Decides what a NULL or a missing row turns into: "0" when True, "" when False.
        Dim isNumeric As Boolean = False

        ' An item containing "+", "-", "* " or "/ " is taken as an expression. It gets the alias
        ' item so the reader can find it by name, and it is numeric without any schema lookup. "*"
        ' and "/" count only when a space follows them, so "A*B" goes down the plain-column path.
        If pItem.IndexOf("+") >= 0 Or pItem.IndexOf("-") >= 0 Or pItem.IndexOf("* ") >= 0 Or pItem.IndexOf("/ ") >= 0 Then
            AsItem = True
            isNumeric = True
            pItem += " As item"
        End If

        ' Example: Refer("T", "A + B", "K = 1") sends SELECT A + B As item FROM T Where K = 1;
        ' while Refer("T", "NAME") sends SELECT NAME FROM T;.
        mySQL = "SELECT " & pItem & " FROM " & pTable

        ' pCond is inserted after Where as it stands, for example "TCD = 13 AND HCD = 7" from the
        ' exports, so it must be a complete condition on its own.
        If pCond <> "" Then
            mySQL = mySQL & " Where " & pCond

        End If
        mySQL = mySQL & ";"

        Try
            If Not AsItem Then
                ' GetSchema receives the table name in lower case, and the rows it returns are
                ' read through their COLUMN_NAME and TYPE_NAME columns.
                myDt = Connection.GetSchema(pTable.ToLower())
                For cnt As Integer = 0 To myDt.Rows.Count - 1
                    ' This matches only when the schema reports the column name in lower case.
                    ' With no match isNumeric stays False, and the value is handled as text: NULL or no
                    ' row gives "".
                    If myDt.Rows(cnt)("COLUMN_NAME").ToString() = pItem.ToLower() Then
                        iType = myDt.Rows(cnt)("TYPE_NAME")
                        ' A type name containing char, date or time in any letter case marks the
                        ' value as text; that also covers varchar, datetime and timestamp. Any
                        ' other type, such as integer or decimal, marks it as numeric.
                        If iType.IndexOf("varchar", System.StringComparison.OrdinalIgnoreCase) >= 0 Or
                            iType.IndexOf("char", System.StringComparison.OrdinalIgnoreCase) >= 0 Or
                            iType.IndexOf("Date", System.StringComparison.OrdinalIgnoreCase) >= 0 Or
                            iType.IndexOf("time", System.StringComparison.OrdinalIgnoreCase) >= 0 Or
                            iType.IndexOf("timestamp", System.StringComparison.OrdinalIgnoreCase) >= 0 Then
                            isNumeric = False
                        Else
                            isNumeric = True
                        End If
                        ' The loop stops at the first schema row with a matching name, so that row
                        ' alone decides the type.
                        Exit For
                    End If
                Next cnt
            End If
            myReader = Connection.ExecuteSql2(mySQL)
            ' Only the first row is read, and any further rows that pCond allows are ignored.
            If myReader.HasRows Then
                myReader.Read()
                If AsItem Then
                    ' Expressions are read back through their alias item and plain columns through
                    ' pItem itself. The column name the driver reports must therefore match pItem,
                    ' or GetOrdinal throws.
                    retData = GetValue(myReader, "item", isNumeric)
                Else
                    retData = GetValue(myReader, pItem, isNumeric)
                End If
            Else
                ' No row at all is treated the same way as a NULL value: numeric gives "0" and
                ' text gives "".
                If isNumeric Then
                    retData = "0"
                Else
                    retData = ""
                End If
            End If
            myReader.Dispose()
            Return retData

        Catch ex As Exception
            ' Wrapped with only "Refer" as the message; the driver's error text stays available in
            ' InnerException.
            Throw New Exception("Refer", ex)
        Finally
            If myReader IsNot Nothing Then myReader.Dispose()
        End Try
    End Function
    '----------------------------------------------------------
    '           Refer2  数値取得
    '----------------------------------------------------------
    Public Function Refer2(pTable As String, pItem As String, Optional pCond As String = "") As Decimal
        ' Returns the first column of the first row as Decimal, or 0 when the query returns no
        ' rows. It builds the same SQL as Refer, including the item alias for expressions, but
        ' reads by position 0 and does no schema lookup or text/number classification.
        Dim retData As Decimal = 0
        Dim myReader As OdbcDataReader = Nothing
        Dim mySQL As String = ""

        If pItem.IndexOf("+") >= 0 Or pItem.IndexOf("-") >= 0 Or pItem.IndexOf("* ") >= 0 Or pItem.IndexOf("/ ") >= 0 Then
            pItem += " As item"
        End If

        ' Example: Refer2("T", "SUM(X)", "K = 1") sends SELECT SUM(X) FROM T Where K = 1; and
        ' returns that sum as Decimal.
        mySQL = "SELECT " & pItem & " FROM " & pTable

        If pCond <> "" Then
            mySQL = mySQL & " Where " & pCond
        End If
        mySQL = mySQL & ";"

        Try
            myReader = Connection.ExecuteSql2(mySQL)
            ' A missing row leaves retData at 0, so a 0 result cannot tell an empty result set
            ' from a stored zero.
            If myReader.HasRows Then
                myReader.Read()
                ' myReader(0) is an Object that is converted to Decimal on assignment. An integer
                ' 12 becomes 12D, and a value that cannot be converted throws and is rethrown with
                ' the "Refer2 " prefix.
                retData = myReader(0)
            End If
            myReader.Dispose()

        Catch ex As Exception
            Throw New Exception("Refer2 " & ex.Message, ex)
        Finally
            If myReader IsNot Nothing Then myReader.Dispose()
        End Try
        ' The return comes after Finally, so the reader is already disposed when the caller gets
        ' the value.
        Return retData
    End Function

    ''' <summary>
    ''' Reads one named column from the reader's current row as text. Read must already have moved
    ''' to a row, and strName must match a column name or alias, or GetOrdinal throws. NULL becomes
    ''' "0" when pNum is True and "" when it is False; any other value becomes its ToString().
    ''' </summary>
    Public Function GetValue(ByVal myReader As OdbcDataReader, ByVal strName As String, pNum As Boolean) As String
        Dim ret As String = ""
        Dim ord As Integer = 0

        ord = myReader.GetOrdinal(strName)
        If myReader.IsDBNull(ord) Then
            If pNum Then
                ret = "0"
            Else
                ret = ""
            End If
        Else
            ret = myReader.GetValue(ord).ToString()
        End If
        Return ret
    End Function
#End Region

    '----------------------------------------------------------
    '           Exist 
    '           True:存在 False:NOT存在
    '----------------------------------------------------------
#Region "Exist"
    ''' <summary>
    ''' Strips commas from the end of inSTR by scanning backwards to the last character that is not
    ''' a comma and keeping everything up to it. Example: "a,b,," checks positions 5 and 4, stops at
    ''' "b" with j = 3 and returns "a,b". An empty string returns "" because the loop never runs and
    ''' j stays 0. When every character is a comma, the loop runs out with j = 1, so ",,," returns
    ''' ",".
    ''' </summary>
    Private Function TrimTrailingComma(inSTR As String) As String
        Dim i As Integer = 0
        Dim j As Integer = inSTR.Length
        Dim ch As String

        j = inSTR.Length
        For i = j To 1 Step -1
            j = i
            ch = Mid(inSTR, i, 1)
            If ch <> "," Then
                Exit For
            End If
        Next i
        Return Mid(inSTR, 1, j)
    End Function
    ''' <summary>
    ''' Parses pValue as a 64-bit integer in the invariant culture and writes it back out, so only
    ''' an optional minus sign and digits reach the SQL text. NumberStyles.Integer allows
    ''' surrounding white space and a leading sign: " 013" gives "13" and "+5" gives "5". Text with
    ''' other characters, such as "1.5" or "7 OR 1", throws FormatException. A value outside the
    ''' Long range throws OverflowException, and Nothing throws ArgumentNullException.
    ''' </summary>
    Private Function ToNumericLiteral(pValue As String) As String
        Return Long.Parse(pValue, System.Globalization.NumberStyles.Integer, System.Globalization.CultureInfo.InvariantCulture).ToString(System.Globalization.CultureInfo.InvariantCulture)
    End Function
    ''' <summary>
    ''' Reports whether the WHERE pItem = pData query, narrowed by pCond, returns any row. pKbn = 1
    ''' gives True when a row is found. Any other pKbn inverts the answer and gives True when no row
    ''' is found. pItem, pTable and pCond go into the SQL text as given, and pItem is used in both
    ''' the select list and the condition.
    ''' </summary>
    Public Function Exist(pKbn As Integer, pData As String, pTable As String, pItem As String, Optional pCond As String = "") As Boolean
        Exist = False
        Dim myReader As OdbcDataReader = Nothing
        Dim mySQL As String = ""

        ' pData becomes a quoted string literal with each single quote doubled, and Nothing
        ' becomes an empty string, so "ab'c" is sent as 'ab''c'.
        mySQL = "SELECT " & pItem & " FROM " & pTable & " Where " & pItem & "= '" & If(pData, "").Replace("'", "''") & "'"

        If pCond <> "" Then
            ' pCond is joined with AND, so it must be a complete condition by itself, such as "X =
            ' 0".
            mySQL = mySQL & " AND " & pCond
        End If
        mySQL = mySQL & ";"

        Try
            myReader = Connection.ExecuteSql2(mySQL)
            ' The answer depends only on HasRows; Read just moves to the first row, and none of
            ' the row's values are read.
            If myReader.HasRows Then
                myReader.Read()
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
            ' Exit Function still runs Finally, so the reader is disposed before the result
            ' returns.
            Exit Function

        Catch ex As Exception
            Throw New Exception("Exist1 " & ex.Message, ex)
        Finally
            If myReader IsNot Nothing Then myReader.Dispose()
        End Try
    End Function
    ''' <summary>
    ''' Same check as the String overload, but pData is written as an unquoted number, so pItem must
    ''' be a column the database can compare with a number. For example, 42 with pItem "ID" gives
    ''' ... Where ID= 42.
    ''' </summary>
    Public Function Exist(pKbn As Integer, pData As Long, pTable As String, pItem As String, Optional pCond As String = "") As Boolean
        Exist = False
        Dim myReader As OdbcDataReader = Nothing
        Dim mySQL As String = ""

        mySQL = "SELECT " & pItem & " FROM " & pTable & " Where " & pItem & "= " & pData
        If pCond <> "" Then
            mySQL = mySQL & " AND " & pCond
        End If
        mySQL = mySQL & ";"

        Try
            myReader = Connection.ExecuteSql2(mySQL)
            If myReader.HasRows Then
                myReader.Read()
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
            Exit Function

        Catch ex As Exception
            Throw New Exception("Exist2 " & ex.Message, ex)
        Finally
            If myReader IsNot Nothing Then myReader.Dispose()
        End Try
    End Function
    ''' <summary>
    ''' Same check again with a Decimal value written unquoted. The &amp; operator converts it with
    ''' the current culture, so 12.5 is sent as 12.5 where that culture uses a period as its decimal
    ''' separator.
    ''' </summary>
    Public Function Exist(pKbn As Integer, pData As Decimal, pTable As String, pItem As String, Optional pCond As String = "") As Boolean
        Exist = False
        Dim myReader As OdbcDataReader = Nothing
        Dim mySQL As String = ""

        mySQL = "SELECT " & pItem & " FROM " & pTable & " Where " & pItem & "= " & pData
        If pCond <> "" Then
            mySQL = mySQL & " AND " & pCond
        End If
        mySQL = mySQL & ";"

        Try
            myReader = Connection.ExecuteSql2(mySQL)
            If myReader.HasRows Then
                myReader.Read()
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
            Exit Function

        Catch ex As Exception
            Throw New Exception("Exist3 " & ex.Message, ex)
        Finally
            If myReader IsNot Nothing Then myReader.Dispose()
        End Try
    End Function
#End Region

#Region "算出表用CSV取込処理"
    ''' <summary>
    ''' Writes the rows of 算出表A that match pﾈﾝﾄﾞ, pﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ and pﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, and DIV when pDIV
    ''' is not 0, to a CSV file at pPATH. The file gets a quoted header line, then one line per row:
    ''' the era year, the two codes padded with zeros, a name from 保険者マスタ, a DIV label and the 145 T
    ''' columns, 150 fields in all. It returns True when it finishes. A failure inside the Try is
    ''' rethrown with a "算出表ACSV " prefix after Finally has closed the file and disposed the reader.
    ''' </summary>
    Public Function 算出表ACSV(pPATH As String, pﾈﾝﾄﾞ As String, pﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, pﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String, Optional pDIV As Integer = 0) As Boolean
        算出表ACSV = False
        Dim myReader As OdbcDataReader = Nothing
        Dim mySQL As String = ""
        Dim strW As String = ""
        Dim writerOpen As Boolean = False

        '================================================================================================================================================================
        mySQL = "select "

        ' Every column gets a tb1_ alias, and the row loop reads each value back by that alias. A
        ' column added here must also be added to the header and to the loop, in the same
        ' position, or the data lines and the header stop lining up.
        mySQL = mySQL & " tb1.NENDO As tb1_NENDO"
        mySQL = mySQL & ",tb1.TCD As tb1_TCD"
        mySQL = mySQL & ",tb1.HCD As tb1_HCD"
        mySQL = mySQL & ",tb1.DIV As tb1_DIV"
        ' tb1_DIV2 is only a sort key. It maps DIV 0, 1, 5, 2, 3, 4 to 0 through 5, so DIV 5 rows
        ' come out between DIV 1 and DIV 2. A DIV outside 0–5 gets NULL, and where those rows fall
        ' is up to the database's NULL ordering.
        mySQL = mySQL & ",case when tb1.DIV = 0 then 0 when tb1.DIV = 1 then 1 when tb1.DIV = 5 then 2 when tb1.DIV = 2 then 3 when tb1.DIV = 3 then 4 when tb1.DIV = 4 then 5 end as tb1_DIV2"

        ' First block, T11 to T115: groups 1 through 11 with five columns each, suffixes 1 to 5,
        ' 55 columns in all.
        mySQL = mySQL & ",tb1.T11 As tb1_T11"
        mySQL = mySQL & ",tb1.T12 As tb1_T12"
        mySQL = mySQL & ",tb1.T13 As tb1_T13"
        mySQL = mySQL & ",tb1.T14 As tb1_T14"
        mySQL = mySQL & ",tb1.T15 As tb1_T15"
        mySQL = mySQL & ",tb1.T21 As tb1_T21"
        mySQL = mySQL & ",tb1.T22 As tb1_T22"
        mySQL = mySQL & ",tb1.T23 As tb1_T23"
        mySQL = mySQL & ",tb1.T24 As tb1_T24"
        mySQL = mySQL & ",tb1.T25 As tb1_T25"
        mySQL = mySQL & ",tb1.T31 As tb1_T31"
        mySQL = mySQL & ",tb1.T32 As tb1_T32"
        mySQL = mySQL & ",tb1.T33 As tb1_T33"
        mySQL = mySQL & ",tb1.T34 As tb1_T34"
        mySQL = mySQL & ",tb1.T35 As tb1_T35"
        mySQL = mySQL & ",tb1.T41 As tb1_T41"
        mySQL = mySQL & ",tb1.T42 As tb1_T42"
        mySQL = mySQL & ",tb1.T43 As tb1_T43"
        mySQL = mySQL & ",tb1.T44 As tb1_T44"
        mySQL = mySQL & ",tb1.T45 As tb1_T45"
        mySQL = mySQL & ",tb1.T51 As tb1_T51"
        mySQL = mySQL & ",tb1.T52 As tb1_T52"
        mySQL = mySQL & ",tb1.T53 As tb1_T53"
        mySQL = mySQL & ",tb1.T54 As tb1_T54"
        mySQL = mySQL & ",tb1.T55 As tb1_T55"
        mySQL = mySQL & ",tb1.T61 As tb1_T61"
        mySQL = mySQL & ",tb1.T62 As tb1_T62"
        mySQL = mySQL & ",tb1.T63 As tb1_T63"
        mySQL = mySQL & ",tb1.T64 As tb1_T64"
        mySQL = mySQL & ",tb1.T65 As tb1_T65"
        mySQL = mySQL & ",tb1.T71 As tb1_T71"
        mySQL = mySQL & ",tb1.T72 As tb1_T72"
        mySQL = mySQL & ",tb1.T73 As tb1_T73"
        mySQL = mySQL & ",tb1.T74 As tb1_T74"
        mySQL = mySQL & ",tb1.T75 As tb1_T75"
        mySQL = mySQL & ",tb1.T81 As tb1_T81"
        mySQL = mySQL & ",tb1.T82 As tb1_T82"
        mySQL = mySQL & ",tb1.T83 As tb1_T83"
        mySQL = mySQL & ",tb1.T84 As tb1_T84"
        mySQL = mySQL & ",tb1.T85 As tb1_T85"
        mySQL = mySQL & ",tb1.T91 As tb1_T91"
        mySQL = mySQL & ",tb1.T92 As tb1_T92"
        mySQL = mySQL & ",tb1.T93 As tb1_T93"
        mySQL = mySQL & ",tb1.T94 As tb1_T94"
        mySQL = mySQL & ",tb1.T95 As tb1_T95"
        mySQL = mySQL & ",tb1.T101 As tb1_T101"
        mySQL = mySQL & ",tb1.T102 As tb1_T102"
        mySQL = mySQL & ",tb1.T103 As tb1_T103"
        mySQL = mySQL & ",tb1.T104 As tb1_T104"
        mySQL = mySQL & ",tb1.T105 As tb1_T105"
        mySQL = mySQL & ",tb1.T111 As tb1_T111"
        mySQL = mySQL & ",tb1.T112 As tb1_T112"
        mySQL = mySQL & ",tb1.T113 As tb1_T113"
        mySQL = mySQL & ",tb1.T114 As tb1_T114"
        mySQL = mySQL & ",tb1.T115 As tb1_T115"
        ' Second block, T211 to T314: groups 21 through 31 with four columns each, suffixes 1 to
        ' 4, 44 columns in all.
        mySQL = mySQL & ",tb1.T211 As tb1_T211"
        mySQL = mySQL & ",tb1.T212 As tb1_T212"
        mySQL = mySQL & ",tb1.T213 As tb1_T213"
        mySQL = mySQL & ",tb1.T214 As tb1_T214"
        mySQL = mySQL & ",tb1.T221 As tb1_T221"
        mySQL = mySQL & ",tb1.T222 As tb1_T222"
        mySQL = mySQL & ",tb1.T223 As tb1_T223"
        mySQL = mySQL & ",tb1.T224 As tb1_T224"
        mySQL = mySQL & ",tb1.T231 As tb1_T231"
        mySQL = mySQL & ",tb1.T232 As tb1_T232"
        mySQL = mySQL & ",tb1.T233 As tb1_T233"
        mySQL = mySQL & ",tb1.T234 As tb1_T234"
        mySQL = mySQL & ",tb1.T241 As tb1_T241"
        mySQL = mySQL & ",tb1.T242 As tb1_T242"
        mySQL = mySQL & ",tb1.T243 As tb1_T243"
        mySQL = mySQL & ",tb1.T244 As tb1_T244"
        mySQL = mySQL & ",tb1.T251 As tb1_T251"
        mySQL = mySQL & ",tb1.T252 As tb1_T252"
        mySQL = mySQL & ",tb1.T253 As tb1_T253"
        mySQL = mySQL & ",tb1.T254 As tb1_T254"
        mySQL = mySQL & ",tb1.T261 As tb1_T261"
        mySQL = mySQL & ",tb1.T262 As tb1_T262"
        mySQL = mySQL & ",tb1.T263 As tb1_T263"
        mySQL = mySQL & ",tb1.T264 As tb1_T264"
        mySQL = mySQL & ",tb1.T271 As tb1_T271"
        mySQL = mySQL & ",tb1.T272 As tb1_T272"
        mySQL = mySQL & ",tb1.T273 As tb1_T273"
        mySQL = mySQL & ",tb1.T274 As tb1_T274"
        mySQL = mySQL & ",tb1.T281 As tb1_T281"
        mySQL = mySQL & ",tb1.T282 As tb1_T282"
        mySQL = mySQL & ",tb1.T283 As tb1_T283"
        mySQL = mySQL & ",tb1.T284 As tb1_T284"
        mySQL = mySQL & ",tb1.T291 As tb1_T291"
        mySQL = mySQL & ",tb1.T292 As tb1_T292"
        mySQL = mySQL & ",tb1.T293 As tb1_T293"
        mySQL = mySQL & ",tb1.T294 As tb1_T294"
        mySQL = mySQL & ",tb1.T301 As tb1_T301"
        mySQL = mySQL & ",tb1.T302 As tb1_T302"
        mySQL = mySQL & ",tb1.T303 As tb1_T303"
        mySQL = mySQL & ",tb1.T304 As tb1_T304"
        mySQL = mySQL & ",tb1.T311 As tb1_T311"
        mySQL = mySQL & ",tb1.T312 As tb1_T312"
        mySQL = mySQL & ",tb1.T313 As tb1_T313"
        mySQL = mySQL & ",tb1.T314 As tb1_T314"
        ' T411 to T415, five columns, written as plain values like the blocks before them.
        mySQL = mySQL & ",tb1.T411 As tb1_T411"
        mySQL = mySQL & ",tb1.T412 As tb1_T412"
        mySQL = mySQL & ",tb1.T413 As tb1_T413"
        mySQL = mySQL & ",tb1.T414 As tb1_T414"
        mySQL = mySQL & ",tb1.T415 As tb1_T415"
        ' T511 to T515, five columns. This block is present in the 算出表A and 算出表C exports and
        ' absent from 算出表BCSV.
        mySQL = mySQL & ",tb1.T511 As tb1_T511"
        mySQL = mySQL & ",tb1.T512 As tb1_T512"
        mySQL = mySQL & ",tb1.T513 As tb1_T513"
        mySQL = mySQL & ",tb1.T514 As tb1_T514"
        mySQL = mySQL & ",tb1.T515 As tb1_T515"
        ' Last block, T611 to T694: groups 61 through 69 with four columns each. The fourth column
        ' of each group, T614 through T694, is the one the row loop formats with one decimal
        ' place.
        mySQL = mySQL & ",tb1.T611 As tb1_T611"
        mySQL = mySQL & ",tb1.T612 As tb1_T612"
        mySQL = mySQL & ",tb1.T613 As tb1_T613"
        mySQL = mySQL & ",tb1.T614 As tb1_T614"
        mySQL = mySQL & ",tb1.T621 As tb1_T621"
        mySQL = mySQL & ",tb1.T622 As tb1_T622"
        mySQL = mySQL & ",tb1.T623 As tb1_T623"
        mySQL = mySQL & ",tb1.T624 As tb1_T624"
        mySQL = mySQL & ",tb1.T631 As tb1_T631"
        mySQL = mySQL & ",tb1.T632 As tb1_T632"
        mySQL = mySQL & ",tb1.T633 As tb1_T633"
        mySQL = mySQL & ",tb1.T634 As tb1_T634"
        mySQL = mySQL & ",tb1.T641 As tb1_T641"
        mySQL = mySQL & ",tb1.T642 As tb1_T642"
        mySQL = mySQL & ",tb1.T643 As tb1_T643"
        mySQL = mySQL & ",tb1.T644 As tb1_T644"
        mySQL = mySQL & ",tb1.T651 As tb1_T651"
        mySQL = mySQL & ",tb1.T652 As tb1_T652"
        mySQL = mySQL & ",tb1.T653 As tb1_T653"
        mySQL = mySQL & ",tb1.T654 As tb1_T654"
        mySQL = mySQL & ",tb1.T661 As tb1_T661"
        mySQL = mySQL & ",tb1.T662 As tb1_T662"
        mySQL = mySQL & ",tb1.T663 As tb1_T663"
        mySQL = mySQL & ",tb1.T664 As tb1_T664"
        mySQL = mySQL & ",tb1.T671 As tb1_T671"
        mySQL = mySQL & ",tb1.T672 As tb1_T672"
        mySQL = mySQL & ",tb1.T673 As tb1_T673"
        mySQL = mySQL & ",tb1.T674 As tb1_T674"
        mySQL = mySQL & ",tb1.T681 As tb1_T681"
        mySQL = mySQL & ",tb1.T682 As tb1_T682"
        mySQL = mySQL & ",tb1.T683 As tb1_T683"
        mySQL = mySQL & ",tb1.T684 As tb1_T684"
        mySQL = mySQL & ",tb1.T691 As tb1_T691"
        mySQL = mySQL & ",tb1.T692 As tb1_T692"
        mySQL = mySQL & ",tb1.T693 As tb1_T693"
        mySQL = mySQL & ",tb1.T694 As tb1_T694"


        ' The year filter is quoted with single quotes doubled, and Nothing becomes empty. The two
        ' codes pass through ToNumericLiteral, so a code that is not a whole number throws here,
        ' before the output file is opened or touched.
        mySQL = mySQL & " from 算出表A As tb1 "
        ' pDIV 0 means no DIV filter, so every DIV is returned. Any other value restricts the
        ' output to that one DIV, so DIV 0 rows cannot be requested alone through pDIV.
        If pDIV = 0 Then
            mySQL = mySQL & " where tb1.NENDO ='" & If(pﾈﾝﾄﾞ, "").Replace("'", "''") & "' and tb1.TCD = " & ToNumericLiteral(pﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & " and tb1.HCD = " & ToNumericLiteral(pﾎｹﾝｼｬﾊﾞﾝｺﾞｳ)
        Else
            mySQL = mySQL & " where tb1.NENDO ='" & If(pﾈﾝﾄﾞ, "").Replace("'", "''") & "' and tb1.TCD = " & ToNumericLiteral(pﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & " and tb1.HCD = " & ToNumericLiteral(pﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) & " and tb1.DIV = " & pDIV
        End If
        ' Rows sort by year, TCD and HCD, then by the tb1_DIV2 alias, which has to stay in the
        ' select list for this ORDER BY to find it.
        mySQL = mySQL & " order by tb1.NENDO , tb1.TCD , tb1.HCD , tb1_DIV2"
        mySQL = mySQL & ";"

        算出表ACSV = False

        ' Output uses code page 932, not the default UTF-8 of StreamWriter, so any program reading
        ' these files has to decode them with that code page.
        Dim Sjis As System.Text.Encoding = System.Text.Encoding.GetEncoding(932)
        ' Append is False, so an existing file at pPATH is overwritten. The writer is created
        ' before Try, so a bad path or a locked file throws without the "算出表ACSV" prefix, without
        ' running Finally, and without any change to OUTCNT or CheckCount.
        Dim sw1 As New System.IO.StreamWriter(pPATH, False, Sjis)

        ' writerOpen stays True while sw1 is open and the normal path has not closed it yet. Finally
        ' closes the writer only while the flag is set, so it is closed exactly once on both
        ' success and failure.
        writerOpen = True
        Try

            ' Header row, with every field quoted. Header fields are written in full, and only
            ' data lines pass through TrimTrailingComma.
            strW = ""
            ' The header fields name the leading columns and then one #-label per T column, in the
            ' same order as the SELECT list. Any change in column order must be made here too.
            strW = strW & """年度"""
            strW = strW & ",""都道府県番号"""
            strW = strW & ",""保険者番号"""
            strW = strW & ",""保険者名"""
            strW = strW & ",""被保険者区分"""
            strW = strW & ",""#11"""
            strW = strW & ",""#12"""
            strW = strW & ",""#13"""
            strW = strW & ",""#14"""
            strW = strW & ",""#15"""
            strW = strW & ",""#21"""
            strW = strW & ",""#22"""
            strW = strW & ",""#23"""
            strW = strW & ",""#24"""
            strW = strW & ",""#25"""
            strW = strW & ",""#31"""
            strW = strW & ",""#32"""
            strW = strW & ",""#33"""
            strW = strW & ",""#34"""
            strW = strW & ",""#35"""
            strW = strW & ",""#41"""
            strW = strW & ",""#42"""
            strW = strW & ",""#43"""
            strW = strW & ",""#44"""
            strW = strW & ",""#45"""
            strW = strW & ",""#51"""
            strW = strW & ",""#52"""
            strW = strW & ",""#53"""
            strW = strW & ",""#54"""
            strW = strW & ",""#55"""
            strW = strW & ",""#61"""
            strW = strW & ",""#62"""
            strW = strW & ",""#63"""
            strW = strW & ",""#64"""
            strW = strW & ",""#65"""
            strW = strW & ",""#71"""
            strW = strW & ",""#72"""
            strW = strW & ",""#73"""
            strW = strW & ",""#74"""
            strW = strW & ",""#75"""
            strW = strW & ",""#81"""
            strW = strW & ",""#82"""
            strW = strW & ",""#83"""
            strW = strW & ",""#84"""
            strW = strW & ",""#85"""
            strW = strW & ",""#91"""
            strW = strW & ",""#92"""
            strW = strW & ",""#93"""
            strW = strW & ",""#94"""
            strW = strW & ",""#95"""
            strW = strW & ",""#101"""
            strW = strW & ",""#102"""
            strW = strW & ",""#103"""
            strW = strW & ",""#104"""
            strW = strW & ",""#105"""
            strW = strW & ",""#111"""
            strW = strW & ",""#112"""
            strW = strW & ",""#113"""
            strW = strW & ",""#114"""
            strW = strW & ",""#115"""
            strW = strW & ",""#211"""
            strW = strW & ",""#212"""
            strW = strW & ",""#213"""
            strW = strW & ",""#214"""
            strW = strW & ",""#221"""
            strW = strW & ",""#222"""
            strW = strW & ",""#223"""
            strW = strW & ",""#224"""
            strW = strW & ",""#231"""
            strW = strW & ",""#232"""
            strW = strW & ",""#233"""
            strW = strW & ",""#234"""
            strW = strW & ",""#241"""
            strW = strW & ",""#242"""
            strW = strW & ",""#243"""
            strW = strW & ",""#244"""
            strW = strW & ",""#251"""
            strW = strW & ",""#252"""
            strW = strW & ",""#253"""
            strW = strW & ",""#254"""
            strW = strW & ",""#261"""
            strW = strW & ",""#262"""
            strW = strW & ",""#263"""
            strW = strW & ",""#264"""
            strW = strW & ",""#271"""
            strW = strW & ",""#272"""
            strW = strW & ",""#273"""
            strW = strW & ",""#274"""
            strW = strW & ",""#281"""
            strW = strW & ",""#282"""
            strW = strW & ",""#283"""
            strW = strW & ",""#284"""
            strW = strW & ",""#291"""
            strW = strW & ",""#292"""
            strW = strW & ",""#293"""
            strW = strW & ",""#294"""
            strW = strW & ",""#301"""
            strW = strW & ",""#302"""
            strW = strW & ",""#303"""
            strW = strW & ",""#304"""
            strW = strW & ",""#311"""
            strW = strW & ",""#312"""
            strW = strW & ",""#313"""
            strW = strW & ",""#314"""
            strW = strW & ",""#411"""
            strW = strW & ",""#412"""
            strW = strW & ",""#413"""
            strW = strW & ",""#414"""
            strW = strW & ",""#415"""
            strW = strW & ",""#511"""
            strW = strW & ",""#512"""
            strW = strW & ",""#513"""
            strW = strW & ",""#514"""
            strW = strW & ",""#515"""
            strW = strW & ",""#611"""
            strW = strW & ",""#612"""
            strW = strW & ",""#613"""
            strW = strW & ",""#614"""
            strW = strW & ",""#621"""
            strW = strW & ",""#622"""
            strW = strW & ",""#623"""
            strW = strW & ",""#624"""
            strW = strW & ",""#631"""
            strW = strW & ",""#632"""
            strW = strW & ",""#633"""
            strW = strW & ",""#634"""
            strW = strW & ",""#641"""
            strW = strW & ",""#642"""
            strW = strW & ",""#643"""
            strW = strW & ",""#644"""
            strW = strW & ",""#651"""
            strW = strW & ",""#652"""
            strW = strW & ",""#653"""
            strW = strW & ",""#654"""
            strW = strW & ",""#661"""
            strW = strW & ",""#662"""
            strW = strW & ",""#663"""
            strW = strW & ",""#664"""
            strW = strW & ",""#671"""
            strW = strW & ",""#672"""
            strW = strW & ",""#673"""
            strW = strW & ",""#674"""
            strW = strW & ",""#681"""
            strW = strW & ",""#682"""
            strW = strW & ",""#683"""
            strW = strW & ",""#684"""
            strW = strW & ",""#691"""
            strW = strW & ",""#692"""
            strW = strW & ",""#693"""
            strW = strW & ",""#694"""
            ' The header line is written before the query runs. When the query fails or returns
            ' nothing, the file holds only this line until Finally deletes it.
            sw1.WriteLine(strW)

            ' OUTCNT is reset only after the header is written, so it counts data lines and never
            ' the header.
            OUTCNT = 0

            ' The main reader stays open for the whole loop, while GetWareki2 and Refer send their
            ' own queries through the same Connection for every row.
            myReader = Connection.ExecuteSql2(mySQL)

            If myReader.HasRows Then

                While myReader.Read

                    strW = ""
                    ' NENDO goes to GetWareki2 as text, so it must be a value Date.Parse accepts,
                    ' and its first four characters must be the year. A year with no GENGO row
                    ' gives an empty quoted field instead of an error.
                    strW = strW & """" & GetWareki2(myReader("tb1_NENDO"), "ggJJ年度") & """"
                    ' Val reads the stored code as a number and the format pads it: TCD 1 gives
                    ' "01", and HCD 7 with "000" gives "007". A value with more digits than the
                    ' format keeps all of them, so 1234 stays "1234".
                    strW = strW & "," & (Val(myReader("tb1_TCD"))).ToString("00")
                    strW = strW & "," & (Val(myReader("tb1_HCD"))).ToString("000")
                    ' Looks up HNM for this row's TCD and HCD, using the raw database values in
                    ' the condition. Refer classifies HNM through the schema, so when HNM is a
                    ' text column, a missing match or a NULL gives an empty quoted name.
                    strW = strW & ",""" & Refer("保険者マスタ", "HNM", "TCD = " & myReader("tb1_TCD") & " AND HCD = " & myReader("tb1_HCD")) & """"
                    ' Maps DIV 0 to 5 to six fixed labels in brackets, and any other value writes
                    ' an empty quoted field. These six values are the same ones the CASE sort key
                    ' covers.
                    strW = strW & ",""" & If(myReader("tb1_DIV") = 0, "【全 体 分】", If(myReader("tb1_DIV") = 1, "【一 般 分】", If(myReader("tb1_DIV") = 2, "【７０歳以上一般分】", If(myReader("tb1_DIV") = 3, "【７０歳以上現役並み所得者分】", If(myReader("tb1_DIV") = 4, "【未就学児分】", If(myReader("tb1_DIV") = 5, "【前期高齢者分】", "")))))) & """"
                    ' The T values are appended unquoted, in the text form each driver value
                    ' converts to, so numeric columns appear as plain numbers separated by commas.
                    strW = strW & "," & myReader("tb1_T11")
                    strW = strW & "," & myReader("tb1_T12")
                    strW = strW & "," & myReader("tb1_T13")
                    strW = strW & "," & myReader("tb1_T14")
                    strW = strW & "," & myReader("tb1_T15")
                    strW = strW & "," & myReader("tb1_T21")
                    strW = strW & "," & myReader("tb1_T22")
                    strW = strW & "," & myReader("tb1_T23")
                    strW = strW & "," & myReader("tb1_T24")
                    strW = strW & "," & myReader("tb1_T25")
                    strW = strW & "," & myReader("tb1_T31")
                    strW = strW & "," & myReader("tb1_T32")
                    strW = strW & "," & myReader("tb1_T33")
                    strW = strW & "," & myReader("tb1_T34")
                    strW = strW & "," & myReader("tb1_T35")
                    strW = strW & "," & myReader("tb1_T41")
                    strW = strW & "," & myReader("tb1_T42")
                    strW = strW & "," & myReader("tb1_T43")
                    strW = strW & "," & myReader("tb1_T44")
                    strW = strW & "," & myReader("tb1_T45")
                    strW = strW & "," & myReader("tb1_T51")
                    strW = strW & "," & myReader("tb1_T52")
                    strW = strW & "," & myReader("tb1_T53")
                    strW = strW & "," & myReader("tb1_T54")
                    strW = strW & "," & myReader("tb1_T55")
                    strW = strW & "," & myReader("tb1_T61")
                    strW = strW & "," & myReader("tb1_T62")
                    strW = strW & "," & myReader("tb1_T63")
                    strW = strW & "," & myReader("tb1_T64")
                    strW = strW & "," & myReader("tb1_T65")
                    strW = strW & "," & myReader("tb1_T71")
                    strW = strW & "," & myReader("tb1_T72")
                    strW = strW & "," & myReader("tb1_T73")
                    strW = strW & "," & myReader("tb1_T74")
                    strW = strW & "," & myReader("tb1_T75")
                    strW = strW & "," & myReader("tb1_T81")
                    strW = strW & "," & myReader("tb1_T82")
                    strW = strW & "," & myReader("tb1_T83")
                    strW = strW & "," & myReader("tb1_T84")
                    strW = strW & "," & myReader("tb1_T85")
                    strW = strW & "," & myReader("tb1_T91")
                    strW = strW & "," & myReader("tb1_T92")
                    strW = strW & "," & myReader("tb1_T93")
                    strW = strW & "," & myReader("tb1_T94")
                    strW = strW & "," & myReader("tb1_T95")
                    strW = strW & "," & myReader("tb1_T101")
                    strW = strW & "," & myReader("tb1_T102")
                    strW = strW & "," & myReader("tb1_T103")
                    strW = strW & "," & myReader("tb1_T104")
                    strW = strW & "," & myReader("tb1_T105")
                    strW = strW & "," & myReader("tb1_T111")
                    strW = strW & "," & myReader("tb1_T112")
                    strW = strW & "," & myReader("tb1_T113")
                    strW = strW & "," & myReader("tb1_T114")
                    strW = strW & "," & myReader("tb1_T115")
                    strW = strW & "," & myReader("tb1_T211")
                    strW = strW & "," & myReader("tb1_T212")
                    strW = strW & "," & myReader("tb1_T213")
                    strW = strW & "," & myReader("tb1_T214")
                    strW = strW & "," & myReader("tb1_T221")
                    strW = strW & "," & myReader("tb1_T222")
                    strW = strW & "," & myReader("tb1_T223")
                    strW = strW & "," & myReader("tb1_T224")
                    strW = strW & "," & myReader("tb1_T231")
                    strW = strW & "," & myReader("tb1_T232")
                    strW = strW & "," & myReader("tb1_T233")
                    strW = strW & "," & myReader("tb1_T234")
                    strW = strW & "," & myReader("tb1_T241")
                    strW = strW & "," & myReader("tb1_T242")
                    strW = strW & "," & myReader("tb1_T243")
                    strW = strW & "," & myReader("tb1_T244")
                    strW = strW & "," & myReader("tb1_T251")
                    strW = strW & "," & myReader("tb1_T252")
                    strW = strW & "," & myReader("tb1_T253")
                    strW = strW & "," & myReader("tb1_T254")
                    strW = strW & "," & myReader("tb1_T261")
                    strW = strW & "," & myReader("tb1_T262")
                    strW = strW & "," & myReader("tb1_T263")
                    strW = strW & "," & myReader("tb1_T264")
                    strW = strW & "," & myReader("tb1_T271")
                    strW = strW & "," & myReader("tb1_T272")
                    strW = strW & "," & myReader("tb1_T273")
                    strW = strW & "," & myReader("tb1_T274")
                    strW = strW & "," & myReader("tb1_T281")
                    strW = strW & "," & myReader("tb1_T282")
                    strW = strW & "," & myReader("tb1_T283")
                    strW = strW & "," & myReader("tb1_T284")
                    strW = strW & "," & myReader("tb1_T291")
                    strW = strW & "," & myReader("tb1_T292")
                    strW = strW & "," & myReader("tb1_T293")
                    strW = strW & "," & myReader("tb1_T294")
                    strW = strW & "," & myReader("tb1_T301")
                    strW = strW & "," & myReader("tb1_T302")
                    strW = strW & "," & myReader("tb1_T303")
                    strW = strW & "," & myReader("tb1_T304")
                    strW = strW & "," & myReader("tb1_T311")
                    strW = strW & "," & myReader("tb1_T312")
                    strW = strW & "," & myReader("tb1_T313")
                    strW = strW & "," & myReader("tb1_T314")
                    strW = strW & "," & myReader("tb1_T411")
                    strW = strW & "," & myReader("tb1_T412")
                    strW = strW & "," & myReader("tb1_T413")
                    strW = strW & "," & myReader("tb1_T414")
                    strW = strW & "," & myReader("tb1_T415")
                    strW = strW & "," & myReader("tb1_T511")
                    strW = strW & "," & myReader("tb1_T512")
                    strW = strW & "," & myReader("tb1_T513")
                    strW = strW & "," & myReader("tb1_T514")
                    strW = strW & "," & myReader("tb1_T515")
                    strW = strW & "," & myReader("tb1_T611")
                    strW = strW & "," & myReader("tb1_T612")
                    strW = strW & "," & myReader("tb1_T613")
                    ' Decimal.Parse reads the value's text, and the "0.0" format keeps exactly one
                    ' decimal place: 12.34 gives "12.3" and 5 gives "5.0". A value that does not
                    ' parse as a number throws and ends the export.
                    strW = strW & "," & Decimal.Parse(myReader("tb1_T614")).ToString("0.0")
                    strW = strW & "," & myReader("tb1_T621")
                    strW = strW & "," & myReader("tb1_T622")
                    strW = strW & "," & myReader("tb1_T623")
                    strW = strW & "," & Decimal.Parse(myReader("tb1_T624")).ToString("0.0")
                    strW = strW & "," & myReader("tb1_T631")
                    strW = strW & "," & myReader("tb1_T632")
                    strW = strW & "," & myReader("tb1_T633")
                    strW = strW & "," & Decimal.Parse(myReader("tb1_T634")).ToString("0.0")
                    strW = strW & "," & myReader("tb1_T641")
                    strW = strW & "," & myReader("tb1_T642")
                    strW = strW & "," & myReader("tb1_T643")
                    strW = strW & "," & Decimal.Parse(myReader("tb1_T644")).ToString("0.0")
                    strW = strW & "," & myReader("tb1_T651")
                    strW = strW & "," & myReader("tb1_T652")
                    strW = strW & "," & myReader("tb1_T653")
                    strW = strW & "," & Decimal.Parse(myReader("tb1_T654")).ToString("0.0")
                    strW = strW & "," & myReader("tb1_T661")
                    strW = strW & "," & myReader("tb1_T662")
                    strW = strW & "," & myReader("tb1_T663")
                    strW = strW & "," & Decimal.Parse(myReader("tb1_T664")).ToString("0.0")
                    strW = strW & "," & myReader("tb1_T671")
                    strW = strW & "," & myReader("tb1_T672")
                    strW = strW & "," & myReader("tb1_T673")
                    strW = strW & "," & Decimal.Parse(myReader("tb1_T674")).ToString("0.0")
                    strW = strW & "," & myReader("tb1_T681")
                    strW = strW & "," & myReader("tb1_T682")
                    strW = strW & "," & myReader("tb1_T683")
                    strW = strW & "," & Decimal.Parse(myReader("tb1_T684")).ToString("0.0")
                    strW = strW & "," & myReader("tb1_T691")
                    strW = strW & "," & myReader("tb1_T692")
                    strW = strW & "," & myReader("tb1_T693")
                    strW = strW & "," & Decimal.Parse(myReader("tb1_T694")).ToString("0.0")

                    ' The last field is the formatted T694, which is never empty, so TrimTrailingComma
                    ' leaves these lines as built.
                    sw1.WriteLine(TrimTrailingComma(strW))
                    ' Counted only after the line has been written, so OUTCNT always equals the
                    ' number of data lines in the file.
                    OUTCNT = OUTCNT + 1
                End While
            End If

            ' The normal path closes the writer here and clears writerOpen, so Finally does not close it
            ' again.
            sw1.Close()
            writerOpen = False

            ' Exit Try goes through Finally and then on to the True result after End Try.
            Exit Try

        Catch ex As Exception
            ' Finally still runs, closing the writer and tidying up the file, before this wrapped
            ' exception leaves the method.
            Throw New Exception("算出表ACSV " & ex.Message, ex)
        Finally

            If writerOpen Then
                sw1.Close()
            End If

            ' OUTCNT 0 means only the header was written, so the file is deleted. Otherwise OUTCNT
            ' is added to CheckCount. That also happens when an exception came after some rows,
            ' and those rows stay in the file.
            If OUTCNT = 0 And System.IO.File.Exists(pPATH) Then
                System.IO.File.Delete(pPATH)
            Else
                CheckCount = CheckCount + OUTCNT
            End If

            ' The reader is Nothing when the failure came before the query, such as while writing
            ' the header, so the check avoids disposing Nothing.
            If myReader IsNot Nothing Then myReader.Dispose()

        End Try

        算出表ACSV = True

    End Function
    ''' <summary>
    ''' Same export as 算出表ACSV, run against table 算出表B. Its select list, header and row layout leave
    ''' out T511 to T515, so each line has 145 fields where the 算出表A and 算出表C files have 150.
    ''' Filtering, sorting, encoding, counting and file clean-up follow 算出表ACSV, and failures carry
    ''' the "算出表BCSV " prefix.
    ''' </summary>
    Public Function 算出表BCSV(pPATH As String, pﾈﾝﾄﾞ As String, pﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, pﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String, Optional pDIV As Integer = 0) As Boolean
        算出表BCSV = False
        Dim myReader As OdbcDataReader = Nothing
        Dim mySQL As String = ""
        Dim strW As String = ""
        Dim writerOpen As Boolean = False

        '================================================================================================================================================================
        mySQL = "select "

        mySQL = mySQL & " tb1.NENDO As tb1_NENDO"
        mySQL = mySQL & ",tb1.TCD As tb1_TCD"
        mySQL = mySQL & ",tb1.HCD As tb1_HCD"
        mySQL = mySQL & ",tb1.DIV As tb1_DIV"
        ' Same DIV-to-sort-key mapping as the other exports: a DIV 5 row gets key 2 and sorts
        ' after DIV 1 and before DIV 2.
        mySQL = mySQL & ",case when tb1.DIV = 0 then 0 when tb1.DIV = 1 then 1 when tb1.DIV = 5 then 2 when tb1.DIV = 2 then 3 when tb1.DIV = 3 then 4 when tb1.DIV = 4 then 5 end as tb1_DIV2"

        ' The T1x to T11x block here matches 算出表ACSV, 55 columns from T11 to T115.
        mySQL = mySQL & ",tb1.T11 As tb1_T11"
        mySQL = mySQL & ",tb1.T12 As tb1_T12"
        mySQL = mySQL & ",tb1.T13 As tb1_T13"
        mySQL = mySQL & ",tb1.T14 As tb1_T14"
        mySQL = mySQL & ",tb1.T15 As tb1_T15"
        mySQL = mySQL & ",tb1.T21 As tb1_T21"
        mySQL = mySQL & ",tb1.T22 As tb1_T22"
        mySQL = mySQL & ",tb1.T23 As tb1_T23"
        mySQL = mySQL & ",tb1.T24 As tb1_T24"
        mySQL = mySQL & ",tb1.T25 As tb1_T25"
        mySQL = mySQL & ",tb1.T31 As tb1_T31"
        mySQL = mySQL & ",tb1.T32 As tb1_T32"
        mySQL = mySQL & ",tb1.T33 As tb1_T33"
        mySQL = mySQL & ",tb1.T34 As tb1_T34"
        mySQL = mySQL & ",tb1.T35 As tb1_T35"
        mySQL = mySQL & ",tb1.T41 As tb1_T41"
        mySQL = mySQL & ",tb1.T42 As tb1_T42"
        mySQL = mySQL & ",tb1.T43 As tb1_T43"
        mySQL = mySQL & ",tb1.T44 As tb1_T44"
        mySQL = mySQL & ",tb1.T45 As tb1_T45"
        mySQL = mySQL & ",tb1.T51 As tb1_T51"
        mySQL = mySQL & ",tb1.T52 As tb1_T52"
        mySQL = mySQL & ",tb1.T53 As tb1_T53"
        mySQL = mySQL & ",tb1.T54 As tb1_T54"
        mySQL = mySQL & ",tb1.T55 As tb1_T55"
        mySQL = mySQL & ",tb1.T61 As tb1_T61"
        mySQL = mySQL & ",tb1.T62 As tb1_T62"
        mySQL = mySQL & ",tb1.T63 As tb1_T63"
        mySQL = mySQL & ",tb1.T64 As tb1_T64"
        mySQL = mySQL & ",tb1.T65 As tb1_T65"
        mySQL = mySQL & ",tb1.T71 As tb1_T71"
        mySQL = mySQL & ",tb1.T72 As tb1_T72"
        mySQL = mySQL & ",tb1.T73 As tb1_T73"
        mySQL = mySQL & ",tb1.T74 As tb1_T74"
        mySQL = mySQL & ",tb1.T75 As tb1_T75"
        mySQL = mySQL & ",tb1.T81 As tb1_T81"
        mySQL = mySQL & ",tb1.T82 As tb1_T82"
        mySQL = mySQL & ",tb1.T83 As tb1_T83"
        mySQL = mySQL & ",tb1.T84 As tb1_T84"
        mySQL = mySQL & ",tb1.T85 As tb1_T85"
        mySQL = mySQL & ",tb1.T91 As tb1_T91"
        mySQL = mySQL & ",tb1.T92 As tb1_T92"
        mySQL = mySQL & ",tb1.T93 As tb1_T93"
        mySQL = mySQL & ",tb1.T94 As tb1_T94"
        mySQL = mySQL & ",tb1.T95 As tb1_T95"
        mySQL = mySQL & ",tb1.T101 As tb1_T101"
        mySQL = mySQL & ",tb1.T102 As tb1_T102"
        mySQL = mySQL & ",tb1.T103 As tb1_T103"
        mySQL = mySQL & ",tb1.T104 As tb1_T104"
        mySQL = mySQL & ",tb1.T105 As tb1_T105"
        mySQL = mySQL & ",tb1.T111 As tb1_T111"
        mySQL = mySQL & ",tb1.T112 As tb1_T112"
        mySQL = mySQL & ",tb1.T113 As tb1_T113"
        mySQL = mySQL & ",tb1.T114 As tb1_T114"
        mySQL = mySQL & ",tb1.T115 As tb1_T115"
        mySQL = mySQL & ",tb1.T211 As tb1_T211"
        mySQL = mySQL & ",tb1.T212 As tb1_T212"
        mySQL = mySQL & ",tb1.T213 As tb1_T213"
        mySQL = mySQL & ",tb1.T214 As tb1_T214"
        mySQL = mySQL & ",tb1.T221 As tb1_T221"
        mySQL = mySQL & ",tb1.T222 As tb1_T222"
        mySQL = mySQL & ",tb1.T223 As tb1_T223"
        mySQL = mySQL & ",tb1.T224 As tb1_T224"
        mySQL = mySQL & ",tb1.T231 As tb1_T231"
        mySQL = mySQL & ",tb1.T232 As tb1_T232"
        mySQL = mySQL & ",tb1.T233 As tb1_T233"
        mySQL = mySQL & ",tb1.T234 As tb1_T234"
        mySQL = mySQL & ",tb1.T241 As tb1_T241"
        mySQL = mySQL & ",tb1.T242 As tb1_T242"
        mySQL = mySQL & ",tb1.T243 As tb1_T243"
        mySQL = mySQL & ",tb1.T244 As tb1_T244"
        mySQL = mySQL & ",tb1.T251 As tb1_T251"
        mySQL = mySQL & ",tb1.T252 As tb1_T252"
        mySQL = mySQL & ",tb1.T253 As tb1_T253"
        mySQL = mySQL & ",tb1.T254 As tb1_T254"
        mySQL = mySQL & ",tb1.T261 As tb1_T261"
        mySQL = mySQL & ",tb1.T262 As tb1_T262"
        mySQL = mySQL & ",tb1.T263 As tb1_T263"
        mySQL = mySQL & ",tb1.T264 As tb1_T264"
        mySQL = mySQL & ",tb1.T271 As tb1_T271"
        mySQL = mySQL & ",tb1.T272 As tb1_T272"
        mySQL = mySQL & ",tb1.T273 As tb1_T273"
        mySQL = mySQL & ",tb1.T274 As tb1_T274"
        mySQL = mySQL & ",tb1.T281 As tb1_T281"
        mySQL = mySQL & ",tb1.T282 As tb1_T282"
        mySQL = mySQL & ",tb1.T283 As tb1_T283"
        mySQL = mySQL & ",tb1.T284 As tb1_T284"
        mySQL = mySQL & ",tb1.T291 As tb1_T291"
        mySQL = mySQL & ",tb1.T292 As tb1_T292"
        mySQL = mySQL & ",tb1.T293 As tb1_T293"
        mySQL = mySQL & ",tb1.T294 As tb1_T294"
        mySQL = mySQL & ",tb1.T301 As tb1_T301"
        mySQL = mySQL & ",tb1.T302 As tb1_T302"
        mySQL = mySQL & ",tb1.T303 As tb1_T303"
        mySQL = mySQL & ",tb1.T304 As tb1_T304"
        mySQL = mySQL & ",tb1.T311 As tb1_T311"
        mySQL = mySQL & ",tb1.T312 As tb1_T312"
        mySQL = mySQL & ",tb1.T313 As tb1_T313"
        mySQL = mySQL & ",tb1.T314 As tb1_T314"
        ' After T415 the list goes straight to T611. The header and the row loop skip the T5xx
        ' block in the same way, and all three must stay aligned.
        mySQL = mySQL & ",tb1.T411 As tb1_T411"
        mySQL = mySQL & ",tb1.T412 As tb1_T412"
        mySQL = mySQL & ",tb1.T413 As tb1_T413"
        mySQL = mySQL & ",tb1.T414 As tb1_T414"
        mySQL = mySQL & ",tb1.T415 As tb1_T415"
        mySQL = mySQL & ",tb1.T611 As tb1_T611"
        mySQL = mySQL & ",tb1.T612 As tb1_T612"
        mySQL = mySQL & ",tb1.T613 As tb1_T613"
        mySQL = mySQL & ",tb1.T614 As tb1_T614"
        mySQL = mySQL & ",tb1.T621 As tb1_T621"
        mySQL = mySQL & ",tb1.T622 As tb1_T622"
        mySQL = mySQL & ",tb1.T623 As tb1_T623"
        mySQL = mySQL & ",tb1.T624 As tb1_T624"
        mySQL = mySQL & ",tb1.T631 As tb1_T631"
        mySQL = mySQL & ",tb1.T632 As tb1_T632"
        mySQL = mySQL & ",tb1.T633 As tb1_T633"
        mySQL = mySQL & ",tb1.T634 As tb1_T634"
        mySQL = mySQL & ",tb1.T641 As tb1_T641"
        mySQL = mySQL & ",tb1.T642 As tb1_T642"
        mySQL = mySQL & ",tb1.T643 As tb1_T643"
        mySQL = mySQL & ",tb1.T644 As tb1_T644"
        mySQL = mySQL & ",tb1.T651 As tb1_T651"
        mySQL = mySQL & ",tb1.T652 As tb1_T652"
        mySQL = mySQL & ",tb1.T653 As tb1_T653"
        mySQL = mySQL & ",tb1.T654 As tb1_T654"
        mySQL = mySQL & ",tb1.T661 As tb1_T661"
        mySQL = mySQL & ",tb1.T662 As tb1_T662"
        mySQL = mySQL & ",tb1.T663 As tb1_T663"
        mySQL = mySQL & ",tb1.T664 As tb1_T664"
        mySQL = mySQL & ",tb1.T671 As tb1_T671"
        mySQL = mySQL & ",tb1.T672 As tb1_T672"
        mySQL = mySQL & ",tb1.T673 As tb1_T673"
        mySQL = mySQL & ",tb1.T674 As tb1_T674"
        mySQL = mySQL & ",tb1.T681 As tb1_T681"
        mySQL = mySQL & ",tb1.T682 As tb1_T682"
        mySQL = mySQL & ",tb1.T683 As tb1_T683"
        mySQL = mySQL & ",tb1.T684 As tb1_T684"
        mySQL = mySQL & ",tb1.T691 As tb1_T691"
        mySQL = mySQL & ",tb1.T692 As tb1_T692"
        mySQL = mySQL & ",tb1.T693 As tb1_T693"
        mySQL = mySQL & ",tb1.T694 As tb1_T694"


        ' Only the table name differs from the other two exports; the filter, the pDIV rule and
        ' the ordering are the same.
        mySQL = mySQL & " from 算出表B As tb1 "
        If pDIV = 0 Then
            mySQL = mySQL & " where tb1.NENDO ='" & If(pﾈﾝﾄﾞ, "").Replace("'", "''") & "' and tb1.TCD = " & ToNumericLiteral(pﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & " and tb1.HCD = " & ToNumericLiteral(pﾎｹﾝｼｬﾊﾞﾝｺﾞｳ)
        Else
            ' A nonzero pDIV is appended as an unquoted integer, so 3 gives "and tb1.DIV = 3" and
            ' only DIV 3 rows come back.
            mySQL = mySQL & " where tb1.NENDO ='" & If(pﾈﾝﾄﾞ, "").Replace("'", "''") & "' and tb1.TCD = " & ToNumericLiteral(pﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & " and tb1.HCD = " & ToNumericLiteral(pﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) & " and tb1.DIV = " & pDIV
        End If
        ' Ordering by year, codes and then the DIV2 key keeps each code pair's DIV rows together,
        ' in the label order set by the CASE mapping.
        mySQL = mySQL & " order by tb1.NENDO , tb1.TCD , tb1.HCD , tb1_DIV2"
        mySQL = mySQL & ";"

        算出表BCSV = False

        ' Same code page 932 output as the other exports, so the three files share one encoding.
        Dim Sjis As System.Text.Encoding = System.Text.Encoding.GetEncoding(932)
        ' Opened before Try, as in 算出表ACSV. The file is overwritten, and a failure here escapes
        ' without the prefix or any clean-up.
        Dim sw1 As New System.IO.StreamWriter(pPATH, False, Sjis)

        ' writerOpen marks that sw1 still needs a Close, either from the normal path below or from
        ' Finally after a failure.
        writerOpen = True
        Try

            ' The header starts empty and each field is appended with its own leading comma,
            ' except the first, so no trim is needed.
            strW = ""
            strW = strW & """年度"""
            strW = strW & ",""都道府県番号"""
            strW = strW & ",""保険者番号"""
            strW = strW & ",""保険者名"""
            strW = strW & ",""被保険者区分"""
            strW = strW & ",""#11"""
            strW = strW & ",""#12"""
            strW = strW & ",""#13"""
            strW = strW & ",""#14"""
            strW = strW & ",""#15"""
            strW = strW & ",""#21"""
            strW = strW & ",""#22"""
            strW = strW & ",""#23"""
            strW = strW & ",""#24"""
            strW = strW & ",""#25"""
            strW = strW & ",""#31"""
            strW = strW & ",""#32"""
            strW = strW & ",""#33"""
            strW = strW & ",""#34"""
            strW = strW & ",""#35"""
            strW = strW & ",""#41"""
            strW = strW & ",""#42"""
            strW = strW & ",""#43"""
            strW = strW & ",""#44"""
            strW = strW & ",""#45"""
            strW = strW & ",""#51"""
            strW = strW & ",""#52"""
            strW = strW & ",""#53"""
            strW = strW & ",""#54"""
            strW = strW & ",""#55"""
            strW = strW & ",""#61"""
            strW = strW & ",""#62"""
            strW = strW & ",""#63"""
            strW = strW & ",""#64"""
            strW = strW & ",""#65"""
            strW = strW & ",""#71"""
            strW = strW & ",""#72"""
            strW = strW & ",""#73"""
            strW = strW & ",""#74"""
            strW = strW & ",""#75"""
            strW = strW & ",""#81"""
            strW = strW & ",""#82"""
            strW = strW & ",""#83"""
            strW = strW & ",""#84"""
            strW = strW & ",""#85"""
            strW = strW & ",""#91"""
            strW = strW & ",""#92"""
            strW = strW & ",""#93"""
            strW = strW & ",""#94"""
            strW = strW & ",""#95"""
            strW = strW & ",""#101"""
            strW = strW & ",""#102"""
            strW = strW & ",""#103"""
            strW = strW & ",""#104"""
            strW = strW & ",""#105"""
            strW = strW & ",""#111"""
            strW = strW & ",""#112"""
            strW = strW & ",""#113"""
            strW = strW & ",""#114"""
            strW = strW & ",""#115"""
            strW = strW & ",""#211"""
            strW = strW & ",""#212"""
            strW = strW & ",""#213"""
            strW = strW & ",""#214"""
            strW = strW & ",""#221"""
            strW = strW & ",""#222"""
            strW = strW & ",""#223"""
            strW = strW & ",""#224"""
            strW = strW & ",""#231"""
            strW = strW & ",""#232"""
            strW = strW & ",""#233"""
            strW = strW & ",""#234"""
            strW = strW & ",""#241"""
            strW = strW & ",""#242"""
            strW = strW & ",""#243"""
            strW = strW & ",""#244"""
            strW = strW & ",""#251"""
            strW = strW & ",""#252"""
            strW = strW & ",""#253"""
            strW = strW & ",""#254"""
            strW = strW & ",""#261"""
            strW = strW & ",""#262"""
            strW = strW & ",""#263"""
            strW = strW & ",""#264"""
            strW = strW & ",""#271"""
            strW = strW & ",""#272"""
            strW = strW & ",""#273"""
            strW = strW & ",""#274"""
            strW = strW & ",""#281"""
            strW = strW & ",""#282"""
            strW = strW & ",""#283"""
            strW = strW & ",""#284"""
            strW = strW & ",""#291"""
            strW = strW & ",""#292"""
            strW = strW & ",""#293"""
            strW = strW & ",""#294"""
            strW = strW & ",""#301"""
            strW = strW & ",""#302"""
            strW = strW & ",""#303"""
            strW = strW & ",""#304"""
            strW = strW & ",""#311"""
            strW = strW & ",""#312"""
            strW = strW & ",""#313"""
            strW = strW & ",""#314"""
            strW = strW & ",""#411"""
            strW = strW & ",""#412"""
            strW = strW & ",""#413"""
            strW = strW & ",""#414"""
            strW = strW & ",""#415"""
            ' The header jumps from #415 straight to #611, matching the select list and the row
            ' loop of this export.
            strW = strW & ",""#611"""
            strW = strW & ",""#612"""
            strW = strW & ",""#613"""
            strW = strW & ",""#614"""
            strW = strW & ",""#621"""
            strW = strW & ",""#622"""
            strW = strW & ",""#623"""
            strW = strW & ",""#624"""
            strW = strW & ",""#631"""
            strW = strW & ",""#632"""
            strW = strW & ",""#633"""
            strW = strW & ",""#634"""
            strW = strW & ",""#641"""
            strW = strW & ",""#642"""
            strW = strW & ",""#643"""
            strW = strW & ",""#644"""
            strW = strW & ",""#651"""
            strW = strW & ",""#652"""
            strW = strW & ",""#653"""
            strW = strW & ",""#654"""
            strW = strW & ",""#661"""
            strW = strW & ",""#662"""
            strW = strW & ",""#663"""
            strW = strW & ",""#664"""
            strW = strW & ",""#671"""
            strW = strW & ",""#672"""
            strW = strW & ",""#673"""
            strW = strW & ",""#674"""
            strW = strW & ",""#681"""
            strW = strW & ",""#682"""
            strW = strW & ",""#683"""
            strW = strW & ",""#684"""
            strW = strW & ",""#691"""
            strW = strW & ",""#692"""
            strW = strW & ",""#693"""
            strW = strW & ",""#694"""
            ' The header goes out before the query. A failing query therefore leaves a header-only
            ' file, and Finally deletes it, because OUTCNT has already been reset to 0 just below.
            sw1.WriteLine(strW)

            ' Reset between the header and the query, so a count left over from an earlier export
            ' does not carry into this one once the query has started.
            OUTCNT = 0

            ' The same Connection serves this reader and, inside the loop, the GENGO and 保険者マスタ
            ' lookups.
            myReader = Connection.ExecuteSql2(mySQL)

            If myReader.HasRows Then

                While myReader.Read

                    strW = ""
                    ' Example: a NENDO in the second year of its GENGO era comes out as the era
                    ' name followed by "02年度", in double quotes.
                    strW = strW & """" & GetWareki2(myReader("tb1_NENDO"), "ggJJ年度") & """"
                    ' Zero-padded to two digits through Val; a stored 5 is written as "05".
                    strW = strW & "," & (Val(myReader("tb1_TCD"))).ToString("00")
                    strW = strW & "," & (Val(myReader("tb1_HCD"))).ToString("000")
                    ' Each row costs a GetSchema call and a query in Refer, plus the GENGO query
                    ' in GetWareki2, so the work per row grows with the number of rows the export
                    ' writes.
                    strW = strW & ",""" & Refer("保険者マスタ", "HNM", "TCD = " & myReader("tb1_TCD") & " AND HCD = " & myReader("tb1_HCD")) & """"
                    ' The label comes from DIV itself, not from the DIV2 sort key. An unknown DIV
                    ' gives an empty quoted field.
                    strW = strW & ",""" & If(myReader("tb1_DIV") = 0, "【全 体 分】", If(myReader("tb1_DIV") = 1, "【一 般 分】", If(myReader("tb1_DIV") = 2, "【７０歳以上一般分】", If(myReader("tb1_DIV") = 3, "【７０歳以上現役並み所得者分】", If(myReader("tb1_DIV") = 4, "【未就学児分】", If(myReader("tb1_DIV") = 5, "【前期高齢者分】", "")))))) & """"
                    ' From here on each T value is appended without quotes, in the same order as
                    ' the select list and the header.
                    strW = strW & "," & myReader("tb1_T11")
                    strW = strW & "," & myReader("tb1_T12")
                    strW = strW & "," & myReader("tb1_T13")
                    strW = strW & "," & myReader("tb1_T14")
                    strW = strW & "," & myReader("tb1_T15")
                    strW = strW & "," & myReader("tb1_T21")
                    strW = strW & "," & myReader("tb1_T22")
                    strW = strW & "," & myReader("tb1_T23")
                    strW = strW & "," & myReader("tb1_T24")
                    strW = strW & "," & myReader("tb1_T25")
                    strW = strW & "," & myReader("tb1_T31")
                    strW = strW & "," & myReader("tb1_T32")
                    strW = strW & "," & myReader("tb1_T33")
                    strW = strW & "," & myReader("tb1_T34")
                    strW = strW & "," & myReader("tb1_T35")
                    strW = strW & "," & myReader("tb1_T41")
                    strW = strW & "," & myReader("tb1_T42")
                    strW = strW & "," & myReader("tb1_T43")
                    strW = strW & "," & myReader("tb1_T44")
                    strW = strW & "," & myReader("tb1_T45")
                    strW = strW & "," & myReader("tb1_T51")
                    strW = strW & "," & myReader("tb1_T52")
                    strW = strW & "," & myReader("tb1_T53")
                    strW = strW & "," & myReader("tb1_T54")
                    strW = strW & "," & myReader("tb1_T55")
                    strW = strW & "," & myReader("tb1_T61")
                    strW = strW & "," & myReader("tb1_T62")
                    strW = strW & "," & myReader("tb1_T63")
                    strW = strW & "," & myReader("tb1_T64")
                    strW = strW & "," & myReader("tb1_T65")
                    strW = strW & "," & myReader("tb1_T71")
                    strW = strW & "," & myReader("tb1_T72")
                    strW = strW & "," & myReader("tb1_T73")
                    strW = strW & "," & myReader("tb1_T74")
                    strW = strW & "," & myReader("tb1_T75")
                    strW = strW & "," & myReader("tb1_T81")
                    strW = strW & "," & myReader("tb1_T82")
                    strW = strW & "," & myReader("tb1_T83")
                    strW = strW & "," & myReader("tb1_T84")
                    strW = strW & "," & myReader("tb1_T85")
                    strW = strW & "," & myReader("tb1_T91")
                    strW = strW & "," & myReader("tb1_T92")
                    strW = strW & "," & myReader("tb1_T93")
                    strW = strW & "," & myReader("tb1_T94")
                    strW = strW & "," & myReader("tb1_T95")
                    strW = strW & "," & myReader("tb1_T101")
                    strW = strW & "," & myReader("tb1_T102")
                    strW = strW & "," & myReader("tb1_T103")
                    strW = strW & "," & myReader("tb1_T104")
                    strW = strW & "," & myReader("tb1_T105")
                    strW = strW & "," & myReader("tb1_T111")
                    strW = strW & "," & myReader("tb1_T112")
                    strW = strW & "," & myReader("tb1_T113")
                    strW = strW & "," & myReader("tb1_T114")
                    strW = strW & "," & myReader("tb1_T115")
                    strW = strW & "," & myReader("tb1_T211")
                    strW = strW & "," & myReader("tb1_T212")
                    strW = strW & "," & myReader("tb1_T213")
                    strW = strW & "," & myReader("tb1_T214")
                    strW = strW & "," & myReader("tb1_T221")
                    strW = strW & "," & myReader("tb1_T222")
                    strW = strW & "," & myReader("tb1_T223")
                    strW = strW & "," & myReader("tb1_T224")
                    strW = strW & "," & myReader("tb1_T231")
                    strW = strW & "," & myReader("tb1_T232")
                    strW = strW & "," & myReader("tb1_T233")
                    strW = strW & "," & myReader("tb1_T234")
                    strW = strW & "," & myReader("tb1_T241")
                    strW = strW & "," & myReader("tb1_T242")
                    strW = strW & "," & myReader("tb1_T243")
                    strW = strW & "," & myReader("tb1_T244")
                    strW = strW & "," & myReader("tb1_T251")
                    strW = strW & "," & myReader("tb1_T252")
                    strW = strW & "," & myReader("tb1_T253")
                    strW = strW & "," & myReader("tb1_T254")
                    strW = strW & "," & myReader("tb1_T261")
                    strW = strW & "," & myReader("tb1_T262")
                    strW = strW & "," & myReader("tb1_T263")
                    strW = strW & "," & myReader("tb1_T264")
                    strW = strW & "," & myReader("tb1_T271")
                    strW = strW & "," & myReader("tb1_T272")
                    strW = strW & "," & myReader("tb1_T273")
                    strW = strW & "," & myReader("tb1_T274")
                    strW = strW & "," & myReader("tb1_T281")
                    strW = strW & "," & myReader("tb1_T282")
                    strW = strW & "," & myReader("tb1_T283")
                    strW = strW & "," & myReader("tb1_T284")
                    strW = strW & "," & myReader("tb1_T291")
                    strW = strW & "," & myReader("tb1_T292")
                    strW = strW & "," & myReader("tb1_T293")
                    strW = strW & "," & myReader("tb1_T294")
                    strW = strW & "," & myReader("tb1_T301")
                    strW = strW & "," & myReader("tb1_T302")
                    strW = strW & "," & myReader("tb1_T303")
                    strW = strW & "," & myReader("tb1_T304")
                    strW = strW & "," & myReader("tb1_T311")
                    strW = strW & "," & myReader("tb1_T312")
                    strW = strW & "," & myReader("tb1_T313")
                    strW = strW & "," & myReader("tb1_T314")
                    strW = strW & "," & myReader("tb1_T411")
                    strW = strW & "," & myReader("tb1_T412")
                    strW = strW & "," & myReader("tb1_T413")
                    strW = strW & "," & myReader("tb1_T414")
                    strW = strW & "," & myReader("tb1_T415")
                    ' In this layout the T6xx block starts right after T415.
                    strW = strW & "," & myReader("tb1_T611")
                    strW = strW & "," & myReader("tb1_T612")
                    strW = strW & "," & myReader("tb1_T613")
                    ' The same one-decimal format applies to each column ending in 4 in the T6xx
                    ' block: 3 gives "3.0" and 3.14 gives "3.1".
                    strW = strW & "," & Decimal.Parse(myReader("tb1_T614")).ToString("0.0")
                    strW = strW & "," & myReader("tb1_T621")
                    strW = strW & "," & myReader("tb1_T622")
                    strW = strW & "," & myReader("tb1_T623")
                    strW = strW & "," & Decimal.Parse(myReader("tb1_T624")).ToString("0.0")
                    strW = strW & "," & myReader("tb1_T631")
                    strW = strW & "," & myReader("tb1_T632")
                    strW = strW & "," & myReader("tb1_T633")
                    strW = strW & "," & Decimal.Parse(myReader("tb1_T634")).ToString("0.0")
                    strW = strW & "," & myReader("tb1_T641")
                    strW = strW & "," & myReader("tb1_T642")
                    strW = strW & "," & myReader("tb1_T643")
                    strW = strW & "," & Decimal.Parse(myReader("tb1_T644")).ToString("0.0")
                    strW = strW & "," & myReader("tb1_T651")
                    strW = strW & "," & myReader("tb1_T652")
                    strW = strW & "," & myReader("tb1_T653")
                    strW = strW & "," & Decimal.Parse(myReader("tb1_T654")).ToString("0.0")
                    strW = strW & "," & myReader("tb1_T661")
                    strW = strW & "," & myReader("tb1_T662")
                    strW = strW & "," & myReader("tb1_T663")
                    strW = strW & "," & Decimal.Parse(myReader("tb1_T664")).ToString("0.0")
                    strW = strW & "," & myReader("tb1_T671")
                    strW = strW & "," & myReader("tb1_T672")
                    strW = strW & "," & myReader("tb1_T673")
                    strW = strW & "," & Decimal.Parse(myReader("tb1_T674")).ToString("0.0")
                    strW = strW & "," & myReader("tb1_T681")
                    strW = strW & "," & myReader("tb1_T682")
                    strW = strW & "," & myReader("tb1_T683")
                    strW = strW & "," & Decimal.Parse(myReader("tb1_T684")).ToString("0.0")
                    strW = strW & "," & myReader("tb1_T691")
                    strW = strW & "," & myReader("tb1_T692")
                    strW = strW & "," & myReader("tb1_T693")
                    strW = strW & "," & Decimal.Parse(myReader("tb1_T694")).ToString("0.0")

                    ' The finished line goes through TrimTrailingComma and is written in code page
                    ' 932; OUTCNT then counts it.
                    sw1.WriteLine(TrimTrailingComma(strW))
                    OUTCNT = OUTCNT + 1
                End While
            End If

            ' Normal completion closes the writer here, which flushes the buffered lines to disk
            ' before Finally checks OUTCNT.
            sw1.Close()
            ' Cleared so Finally does not call Close a second time on a writer that is already
            ' closed.
            writerOpen = False

            ' Jumps to Finally and then to the True result.
            Exit Try

        Catch ex As Exception
            ' The wrapper keeps the caught exception as InnerException; Finally's clean-up has
            ' already run when it reaches the caller.
            Throw New Exception("算出表BCSV " & ex.Message, ex)
        Finally

            ' Reached with writerOpen True only when something inside the Try threw before the
            ' normal Close.
            If writerOpen Then
                sw1.Close()
            End If

            ' A header-only file is removed. A file with at least one data line is kept, and its
            ' count is added to CheckCount.
            If OUTCNT = 0 And System.IO.File.Exists(pPATH) Then
                System.IO.File.Delete(pPATH)
            Else
                CheckCount = CheckCount + OUTCNT
            End If

            ' Disposed last, after the file decision, and only when the query was actually issued.
            If myReader IsNot Nothing Then myReader.Dispose()

        End Try

        算出表BCSV = True

    End Function

    ''' <summary>
    ''' Same export as 算出表ACSV, run against table 算出表C, with the same 150-field layout including
    ''' T511 to T515. The table name and the "算出表CCSV " prefix on rethrown errors are the only
    ''' differences. OUTCNT and CheckCount are updated in the same way.
    ''' </summary>
    Public Function 算出表CCSV(pPATH As String, pﾈﾝﾄﾞ As String, pﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, pﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String, Optional pDIV As Integer = 0) As Boolean
        算出表CCSV = False
        Dim myReader As OdbcDataReader = Nothing
        Dim mySQL As String = ""
        Dim strW As String = ""
        Dim writerOpen As Boolean = False

        '================================================================================================================================================================
        mySQL = "select "

        mySQL = mySQL & " tb1.NENDO As tb1_NENDO"
        mySQL = mySQL & ",tb1.TCD As tb1_TCD"
        mySQL = mySQL & ",tb1.HCD As tb1_HCD"
        mySQL = mySQL & ",tb1.DIV As tb1_DIV"
        ' Sort key as in the other exports: DIV 0 to key 0, DIV 1 to 1, DIV 5 to 2, DIV 2 to 3,
        ' DIV 3 to 4, DIV 4 to 5.
        mySQL = mySQL & ",case when tb1.DIV = 0 then 0 when tb1.DIV = 1 then 1 when tb1.DIV = 5 then 2 when tb1.DIV = 2 then 3 when tb1.DIV = 3 then 4 when tb1.DIV = 4 then 5 end as tb1_DIV2"

        ' T11 to T115, groups 1 through 11 with five columns each, read back under their tb1_
        ' aliases in the loop below.
        mySQL = mySQL & ",tb1.T11 As tb1_T11"
        mySQL = mySQL & ",tb1.T12 As tb1_T12"
        mySQL = mySQL & ",tb1.T13 As tb1_T13"
        mySQL = mySQL & ",tb1.T14 As tb1_T14"
        mySQL = mySQL & ",tb1.T15 As tb1_T15"
        mySQL = mySQL & ",tb1.T21 As tb1_T21"
        mySQL = mySQL & ",tb1.T22 As tb1_T22"
        mySQL = mySQL & ",tb1.T23 As tb1_T23"
        mySQL = mySQL & ",tb1.T24 As tb1_T24"
        mySQL = mySQL & ",tb1.T25 As tb1_T25"
        mySQL = mySQL & ",tb1.T31 As tb1_T31"
        mySQL = mySQL & ",tb1.T32 As tb1_T32"
        mySQL = mySQL & ",tb1.T33 As tb1_T33"
        mySQL = mySQL & ",tb1.T34 As tb1_T34"
        mySQL = mySQL & ",tb1.T35 As tb1_T35"
        mySQL = mySQL & ",tb1.T41 As tb1_T41"
        mySQL = mySQL & ",tb1.T42 As tb1_T42"
        mySQL = mySQL & ",tb1.T43 As tb1_T43"
        mySQL = mySQL & ",tb1.T44 As tb1_T44"
        mySQL = mySQL & ",tb1.T45 As tb1_T45"
        mySQL = mySQL & ",tb1.T51 As tb1_T51"
        mySQL = mySQL & ",tb1.T52 As tb1_T52"
        mySQL = mySQL & ",tb1.T53 As tb1_T53"
        mySQL = mySQL & ",tb1.T54 As tb1_T54"
        mySQL = mySQL & ",tb1.T55 As tb1_T55"
        mySQL = mySQL & ",tb1.T61 As tb1_T61"
        mySQL = mySQL & ",tb1.T62 As tb1_T62"
        mySQL = mySQL & ",tb1.T63 As tb1_T63"
        mySQL = mySQL & ",tb1.T64 As tb1_T64"
        mySQL = mySQL & ",tb1.T65 As tb1_T65"
        mySQL = mySQL & ",tb1.T71 As tb1_T71"
        mySQL = mySQL & ",tb1.T72 As tb1_T72"
        mySQL = mySQL & ",tb1.T73 As tb1_T73"
        mySQL = mySQL & ",tb1.T74 As tb1_T74"
        mySQL = mySQL & ",tb1.T75 As tb1_T75"
        mySQL = mySQL & ",tb1.T81 As tb1_T81"
        mySQL = mySQL & ",tb1.T82 As tb1_T82"
        mySQL = mySQL & ",tb1.T83 As tb1_T83"
        mySQL = mySQL & ",tb1.T84 As tb1_T84"
        mySQL = mySQL & ",tb1.T85 As tb1_T85"
        mySQL = mySQL & ",tb1.T91 As tb1_T91"
        mySQL = mySQL & ",tb1.T92 As tb1_T92"
        mySQL = mySQL & ",tb1.T93 As tb1_T93"
        mySQL = mySQL & ",tb1.T94 As tb1_T94"
        mySQL = mySQL & ",tb1.T95 As tb1_T95"
        mySQL = mySQL & ",tb1.T101 As tb1_T101"
        mySQL = mySQL & ",tb1.T102 As tb1_T102"
        mySQL = mySQL & ",tb1.T103 As tb1_T103"
        mySQL = mySQL & ",tb1.T104 As tb1_T104"
        mySQL = mySQL & ",tb1.T105 As tb1_T105"
        mySQL = mySQL & ",tb1.T111 As tb1_T111"
        mySQL = mySQL & ",tb1.T112 As tb1_T112"
        mySQL = mySQL & ",tb1.T113 As tb1_T113"
        mySQL = mySQL & ",tb1.T114 As tb1_T114"
        mySQL = mySQL & ",tb1.T115 As tb1_T115"
        ' T211 to T314, groups 21 through 31 with four columns each.
        mySQL = mySQL & ",tb1.T211 As tb1_T211"
        mySQL = mySQL & ",tb1.T212 As tb1_T212"
        mySQL = mySQL & ",tb1.T213 As tb1_T213"
        mySQL = mySQL & ",tb1.T214 As tb1_T214"
        mySQL = mySQL & ",tb1.T221 As tb1_T221"
        mySQL = mySQL & ",tb1.T222 As tb1_T222"
        mySQL = mySQL & ",tb1.T223 As tb1_T223"
        mySQL = mySQL & ",tb1.T224 As tb1_T224"
        mySQL = mySQL & ",tb1.T231 As tb1_T231"
        mySQL = mySQL & ",tb1.T232 As tb1_T232"
        mySQL = mySQL & ",tb1.T233 As tb1_T233"
        mySQL = mySQL & ",tb1.T234 As tb1_T234"
        mySQL = mySQL & ",tb1.T241 As tb1_T241"
        mySQL = mySQL & ",tb1.T242 As tb1_T242"
        mySQL = mySQL & ",tb1.T243 As tb1_T243"
        mySQL = mySQL & ",tb1.T244 As tb1_T244"
        mySQL = mySQL & ",tb1.T251 As tb1_T251"
        mySQL = mySQL & ",tb1.T252 As tb1_T252"
        mySQL = mySQL & ",tb1.T253 As tb1_T253"
        mySQL = mySQL & ",tb1.T254 As tb1_T254"
        mySQL = mySQL & ",tb1.T261 As tb1_T261"
        mySQL = mySQL & ",tb1.T262 As tb1_T262"
        mySQL = mySQL & ",tb1.T263 As tb1_T263"
        mySQL = mySQL & ",tb1.T264 As tb1_T264"
        mySQL = mySQL & ",tb1.T271 As tb1_T271"
        mySQL = mySQL & ",tb1.T272 As tb1_T272"
        mySQL = mySQL & ",tb1.T273 As tb1_T273"
        mySQL = mySQL & ",tb1.T274 As tb1_T274"
        mySQL = mySQL & ",tb1.T281 As tb1_T281"
        mySQL = mySQL & ",tb1.T282 As tb1_T282"
        mySQL = mySQL & ",tb1.T283 As tb1_T283"
        mySQL = mySQL & ",tb1.T284 As tb1_T284"
        mySQL = mySQL & ",tb1.T291 As tb1_T291"
        mySQL = mySQL & ",tb1.T292 As tb1_T292"
        mySQL = mySQL & ",tb1.T293 As tb1_T293"
        mySQL = mySQL & ",tb1.T294 As tb1_T294"
        mySQL = mySQL & ",tb1.T301 As tb1_T301"
        mySQL = mySQL & ",tb1.T302 As tb1_T302"
        mySQL = mySQL & ",tb1.T303 As tb1_T303"
        mySQL = mySQL & ",tb1.T304 As tb1_T304"
        mySQL = mySQL & ",tb1.T311 As tb1_T311"
        mySQL = mySQL & ",tb1.T312 As tb1_T312"
        mySQL = mySQL & ",tb1.T313 As tb1_T313"
        mySQL = mySQL & ",tb1.T314 As tb1_T314"
        mySQL = mySQL & ",tb1.T411 As tb1_T411"
        mySQL = mySQL & ",tb1.T412 As tb1_T412"
        mySQL = mySQL & ",tb1.T413 As tb1_T413"
        mySQL = mySQL & ",tb1.T414 As tb1_T414"
        mySQL = mySQL & ",tb1.T415 As tb1_T415"
        ' Unlike 算出表BCSV, this export selects the T511 to T515 block between T415 and T611.
        mySQL = mySQL & ",tb1.T511 As tb1_T511"
        mySQL = mySQL & ",tb1.T512 As tb1_T512"
        mySQL = mySQL & ",tb1.T513 As tb1_T513"
        mySQL = mySQL & ",tb1.T514 As tb1_T514"
        mySQL = mySQL & ",tb1.T515 As tb1_T515"
        ' T611 to T694, nine groups of four, where the last column of each group gets one-decimal
        ' formatting in the loop.
        mySQL = mySQL & ",tb1.T611 As tb1_T611"
        mySQL = mySQL & ",tb1.T612 As tb1_T612"
        mySQL = mySQL & ",tb1.T613 As tb1_T613"
        mySQL = mySQL & ",tb1.T614 As tb1_T614"
        mySQL = mySQL & ",tb1.T621 As tb1_T621"
        mySQL = mySQL & ",tb1.T622 As tb1_T622"
        mySQL = mySQL & ",tb1.T623 As tb1_T623"
        mySQL = mySQL & ",tb1.T624 As tb1_T624"
        mySQL = mySQL & ",tb1.T631 As tb1_T631"
        mySQL = mySQL & ",tb1.T632 As tb1_T632"
        mySQL = mySQL & ",tb1.T633 As tb1_T633"
        mySQL = mySQL & ",tb1.T634 As tb1_T634"
        mySQL = mySQL & ",tb1.T641 As tb1_T641"
        mySQL = mySQL & ",tb1.T642 As tb1_T642"
        mySQL = mySQL & ",tb1.T643 As tb1_T643"
        mySQL = mySQL & ",tb1.T644 As tb1_T644"
        mySQL = mySQL & ",tb1.T651 As tb1_T651"
        mySQL = mySQL & ",tb1.T652 As tb1_T652"
        mySQL = mySQL & ",tb1.T653 As tb1_T653"
        mySQL = mySQL & ",tb1.T654 As tb1_T654"
        mySQL = mySQL & ",tb1.T661 As tb1_T661"
        mySQL = mySQL & ",tb1.T662 As tb1_T662"
        mySQL = mySQL & ",tb1.T663 As tb1_T663"
        mySQL = mySQL & ",tb1.T664 As tb1_T664"
        mySQL = mySQL & ",tb1.T671 As tb1_T671"
        mySQL = mySQL & ",tb1.T672 As tb1_T672"
        mySQL = mySQL & ",tb1.T673 As tb1_T673"
        mySQL = mySQL & ",tb1.T674 As tb1_T674"
        mySQL = mySQL & ",tb1.T681 As tb1_T681"
        mySQL = mySQL & ",tb1.T682 As tb1_T682"
        mySQL = mySQL & ",tb1.T683 As tb1_T683"
        mySQL = mySQL & ",tb1.T684 As tb1_T684"
        mySQL = mySQL & ",tb1.T691 As tb1_T691"
        mySQL = mySQL & ",tb1.T692 As tb1_T692"
        mySQL = mySQL & ",tb1.T693 As tb1_T693"
        mySQL = mySQL & ",tb1.T694 As tb1_T694"


        ' Only the table name changes here; the WHERE and ORDER BY that follow are built as in the
        ' A export.
        mySQL = mySQL & " from 算出表C As tb1 "
        If pDIV = 0 Then
            ' Example: pﾈﾝﾄﾞ "2020", pﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ " 13" and pﾎｹﾝｼｬﾊﾞﾝｺﾞｳ "7" give where
            ' tb1.NENDO ='2020' and tb1.TCD = 13 and tb1.HCD = 7.
            mySQL = mySQL & " where tb1.NENDO ='" & If(pﾈﾝﾄﾞ, "").Replace("'", "''") & "' and tb1.TCD = " & ToNumericLiteral(pﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & " and tb1.HCD = " & ToNumericLiteral(pﾎｹﾝｼｬﾊﾞﾝｺﾞｳ)
        Else
            ' A nonzero pDIV adds the DIV condition, leaving one DIV group per code pair.
            mySQL = mySQL & " where tb1.NENDO ='" & If(pﾈﾝﾄﾞ, "").Replace("'", "''") & "' and tb1.TCD = " & ToNumericLiteral(pﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & " and tb1.HCD = " & ToNumericLiteral(pﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) & " and tb1.DIV = " & pDIV
        End If
        ' The ordering puts each code pair's DIV rows in the CASE key order, so a reader of the
        ' file sees DIV 5 right after DIV 1.
        mySQL = mySQL & " order by tb1.NENDO , tb1.TCD , tb1.HCD , tb1_DIV2"
        mySQL = mySQL & ";"

        算出表CCSV = False

        ' Same code page 932 output as the other two exports.
        Dim Sjis As System.Text.Encoding = System.Text.Encoding.GetEncoding(932)
        ' The file at pPATH is replaced, not appended to, and this line sits before the Try, so a
        ' failure here is not wrapped.
        Dim sw1 As New System.IO.StreamWriter(pPATH, False, Sjis)

        ' Stays True until the normal path closes sw1, so Finally knows whether a Close is still
        ' due.
        writerOpen = True
        Try

            ' The header is built field by field; only the first field lacks a leading comma.
            strW = ""
            strW = strW & """年度"""
            strW = strW & ",""都道府県番号"""
            strW = strW & ",""保険者番号"""
            strW = strW & ",""保険者名"""
            strW = strW & ",""被保険者区分"""
            strW = strW & ",""#11"""
            strW = strW & ",""#12"""
            strW = strW & ",""#13"""
            strW = strW & ",""#14"""
            strW = strW & ",""#15"""
            strW = strW & ",""#21"""
            strW = strW & ",""#22"""
            strW = strW & ",""#23"""
            strW = strW & ",""#24"""
            strW = strW & ",""#25"""
            strW = strW & ",""#31"""
            strW = strW & ",""#32"""
            strW = strW & ",""#33"""
            strW = strW & ",""#34"""
            strW = strW & ",""#35"""
            strW = strW & ",""#41"""
            strW = strW & ",""#42"""
            strW = strW & ",""#43"""
            strW = strW & ",""#44"""
            strW = strW & ",""#45"""
            strW = strW & ",""#51"""
            strW = strW & ",""#52"""
            strW = strW & ",""#53"""
            strW = strW & ",""#54"""
            strW = strW & ",""#55"""
            strW = strW & ",""#61"""
            strW = strW & ",""#62"""
            strW = strW & ",""#63"""
            strW = strW & ",""#64"""
            strW = strW & ",""#65"""
            strW = strW & ",""#71"""
            strW = strW & ",""#72"""
            strW = strW & ",""#73"""
            strW = strW & ",""#74"""
            strW = strW & ",""#75"""
            strW = strW & ",""#81"""
            strW = strW & ",""#82"""
            strW = strW & ",""#83"""
            strW = strW & ",""#84"""
            strW = strW & ",""#85"""
            strW = strW & ",""#91"""
            strW = strW & ",""#92"""
            strW = strW & ",""#93"""
            strW = strW & ",""#94"""
            strW = strW & ",""#95"""
            strW = strW & ",""#101"""
            strW = strW & ",""#102"""
            strW = strW & ",""#103"""
            strW = strW & ",""#104"""
            strW = strW & ",""#105"""
            strW = strW & ",""#111"""
            strW = strW & ",""#112"""
            strW = strW & ",""#113"""
            strW = strW & ",""#114"""
            strW = strW & ",""#115"""
            strW = strW & ",""#211"""
            strW = strW & ",""#212"""
            strW = strW & ",""#213"""
            strW = strW & ",""#214"""
            strW = strW & ",""#221"""
            strW = strW & ",""#222"""
            strW = strW & ",""#223"""
            strW = strW & ",""#224"""
            strW = strW & ",""#231"""
            strW = strW & ",""#232"""
            strW = strW & ",""#233"""
            strW = strW & ",""#234"""
            strW = strW & ",""#241"""
            strW = strW & ",""#242"""
            strW = strW & ",""#243"""
            strW = strW & ",""#244"""
            strW = strW & ",""#251"""
            strW = strW & ",""#252"""
            strW = strW & ",""#253"""
            strW = strW & ",""#254"""
            strW = strW & ",""#261"""
            strW = strW & ",""#262"""
            strW = strW & ",""#263"""
            strW = strW & ",""#264"""
            strW = strW & ",""#271"""
            strW = strW & ",""#272"""
            strW = strW & ",""#273"""
            strW = strW & ",""#274"""
            strW = strW & ",""#281"""
            strW = strW & ",""#282"""
            strW = strW & ",""#283"""
            strW = strW & ",""#284"""
            strW = strW & ",""#291"""
            strW = strW & ",""#292"""
            strW = strW & ",""#293"""
            strW = strW & ",""#294"""
            strW = strW & ",""#301"""
            strW = strW & ",""#302"""
            strW = strW & ",""#303"""
            strW = strW & ",""#304"""
            strW = strW & ",""#311"""
            strW = strW & ",""#312"""
            strW = strW & ",""#313"""
            strW = strW & ",""#314"""
            strW = strW & ",""#411"""
            strW = strW & ",""#412"""
            strW = strW & ",""#413"""
            strW = strW & ",""#414"""
            strW = strW & ",""#415"""
            ' Header labels #511 to #515 come in the same position as the T511 to T515 select
            ' columns, keeping the 150-field layout.
            strW = strW & ",""#511"""
            strW = strW & ",""#512"""
            strW = strW & ",""#513"""
            strW = strW & ",""#514"""
            strW = strW & ",""#515"""
            strW = strW & ",""#611"""
            strW = strW & ",""#612"""
            strW = strW & ",""#613"""
            strW = strW & ",""#614"""
            strW = strW & ",""#621"""
            strW = strW & ",""#622"""
            strW = strW & ",""#623"""
            strW = strW & ",""#624"""
            strW = strW & ",""#631"""
            strW = strW & ",""#632"""
            strW = strW & ",""#633"""
            strW = strW & ",""#634"""
            strW = strW & ",""#641"""
            strW = strW & ",""#642"""
            strW = strW & ",""#643"""
            strW = strW & ",""#644"""
            strW = strW & ",""#651"""
            strW = strW & ",""#652"""
            strW = strW & ",""#653"""
            strW = strW & ",""#654"""
            strW = strW & ",""#661"""
            strW = strW & ",""#662"""
            strW = strW & ",""#663"""
            strW = strW & ",""#664"""
            strW = strW & ",""#671"""
            strW = strW & ",""#672"""
            strW = strW & ",""#673"""
            strW = strW & ",""#674"""
            strW = strW & ",""#681"""
            strW = strW & ",""#682"""
            strW = strW & ",""#683"""
            strW = strW & ",""#684"""
            strW = strW & ",""#691"""
            strW = strW & ",""#692"""
            strW = strW & ",""#693"""
            strW = strW & ",""#694"""
            ' Written before the query. If no data line follows, Finally deletes the file again.
            sw1.WriteLine(strW)

            ' From here on OUTCNT counts only this export's data lines.
            OUTCNT = 0

            ' The reader stays open while the per-row lookups below run their own queries on the
            ' same Connection.
            myReader = Connection.ExecuteSql2(mySQL)

            If myReader.HasRows Then

                While myReader.Read

                    strW = ""
                    ' Same year field as the other exports: the era name, the two-digit era year
                    ' and 年度, in quotes, or an empty quoted field when no era row covers NENDO.
                    strW = strW & """" & GetWareki2(myReader("tb1_NENDO"), "ggJJ年度") & """"
                    ' Stored TCD and HCD are formatted to two and three digits, so 7 becomes "07"
                    ' here and "007" on the next line.
                    strW = strW & "," & (Val(myReader("tb1_TCD"))).ToString("00")
                    strW = strW & "," & (Val(myReader("tb1_HCD"))).ToString("000")
                    ' Name lookup in 保険者マスタ by the raw TCD and HCD of this row.
                    strW = strW & ",""" & Refer("保険者マスタ", "HNM", "TCD = " & myReader("tb1_TCD") & " AND HCD = " & myReader("tb1_HCD")) & """"
                    ' Six known DIV values get labels and anything else gets an empty quoted
                    ' field, as in the other two exports.
                    strW = strW & ",""" & If(myReader("tb1_DIV") = 0, "【全 体 分】", If(myReader("tb1_DIV") = 1, "【一 般 分】", If(myReader("tb1_DIV") = 2, "【７０歳以上一般分】", If(myReader("tb1_DIV") = 3, "【７０歳以上現役並み所得者分】", If(myReader("tb1_DIV") = 4, "【未就学児分】", If(myReader("tb1_DIV") = 5, "【前期高齢者分】", "")))))) & """"
                    strW = strW & "," & myReader("tb1_T11")
                    strW = strW & "," & myReader("tb1_T12")
                    strW = strW & "," & myReader("tb1_T13")
                    strW = strW & "," & myReader("tb1_T14")
                    strW = strW & "," & myReader("tb1_T15")
                    strW = strW & "," & myReader("tb1_T21")
                    strW = strW & "," & myReader("tb1_T22")
                    strW = strW & "," & myReader("tb1_T23")
                    strW = strW & "," & myReader("tb1_T24")
                    strW = strW & "," & myReader("tb1_T25")
                    strW = strW & "," & myReader("tb1_T31")
                    strW = strW & "," & myReader("tb1_T32")
                    strW = strW & "," & myReader("tb1_T33")
                    strW = strW & "," & myReader("tb1_T34")
                    strW = strW & "," & myReader("tb1_T35")
                    strW = strW & "," & myReader("tb1_T41")
                    strW = strW & "," & myReader("tb1_T42")
                    strW = strW & "," & myReader("tb1_T43")
                    strW = strW & "," & myReader("tb1_T44")
                    strW = strW & "," & myReader("tb1_T45")
                    strW = strW & "," & myReader("tb1_T51")
                    strW = strW & "," & myReader("tb1_T52")
                    strW = strW & "," & myReader("tb1_T53")
                    strW = strW & "," & myReader("tb1_T54")
                    strW = strW & "," & myReader("tb1_T55")
                    strW = strW & "," & myReader("tb1_T61")
                    strW = strW & "," & myReader("tb1_T62")
                    strW = strW & "," & myReader("tb1_T63")
                    strW = strW & "," & myReader("tb1_T64")
                    strW = strW & "," & myReader("tb1_T65")
                    strW = strW & "," & myReader("tb1_T71")
                    strW = strW & "," & myReader("tb1_T72")
                    strW = strW & "," & myReader("tb1_T73")
                    strW = strW & "," & myReader("tb1_T74")
                    strW = strW & "," & myReader("tb1_T75")
                    strW = strW & "," & myReader("tb1_T81")
                    strW = strW & "," & myReader("tb1_T82")
                    strW = strW & "," & myReader("tb1_T83")
                    strW = strW & "," & myReader("tb1_T84")
                    strW = strW & "," & myReader("tb1_T85")
                    strW = strW & "," & myReader("tb1_T91")
                    strW = strW & "," & myReader("tb1_T92")
                    strW = strW & "," & myReader("tb1_T93")
                    strW = strW & "," & myReader("tb1_T94")
                    strW = strW & "," & myReader("tb1_T95")
                    strW = strW & "," & myReader("tb1_T101")
                    strW = strW & "," & myReader("tb1_T102")
                    strW = strW & "," & myReader("tb1_T103")
                    strW = strW & "," & myReader("tb1_T104")
                    strW = strW & "," & myReader("tb1_T105")
                    strW = strW & "," & myReader("tb1_T111")
                    strW = strW & "," & myReader("tb1_T112")
                    strW = strW & "," & myReader("tb1_T113")
                    strW = strW & "," & myReader("tb1_T114")
                    strW = strW & "," & myReader("tb1_T115")
                    strW = strW & "," & myReader("tb1_T211")
                    strW = strW & "," & myReader("tb1_T212")
                    strW = strW & "," & myReader("tb1_T213")
                    strW = strW & "," & myReader("tb1_T214")
                    strW = strW & "," & myReader("tb1_T221")
                    strW = strW & "," & myReader("tb1_T222")
                    strW = strW & "," & myReader("tb1_T223")
                    strW = strW & "," & myReader("tb1_T224")
                    strW = strW & "," & myReader("tb1_T231")
                    strW = strW & "," & myReader("tb1_T232")
                    strW = strW & "," & myReader("tb1_T233")
                    strW = strW & "," & myReader("tb1_T234")
                    strW = strW & "," & myReader("tb1_T241")
                    strW = strW & "," & myReader("tb1_T242")
                    strW = strW & "," & myReader("tb1_T243")
                    strW = strW & "," & myReader("tb1_T244")
                    strW = strW & "," & myReader("tb1_T251")
                    strW = strW & "," & myReader("tb1_T252")
                    strW = strW & "," & myReader("tb1_T253")
                    strW = strW & "," & myReader("tb1_T254")
                    strW = strW & "," & myReader("tb1_T261")
                    strW = strW & "," & myReader("tb1_T262")
                    strW = strW & "," & myReader("tb1_T263")
                    strW = strW & "," & myReader("tb1_T264")
                    strW = strW & "," & myReader("tb1_T271")
                    strW = strW & "," & myReader("tb1_T272")
                    strW = strW & "," & myReader("tb1_T273")
                    strW = strW & "," & myReader("tb1_T274")
                    strW = strW & "," & myReader("tb1_T281")
                    strW = strW & "," & myReader("tb1_T282")
                    strW = strW & "," & myReader("tb1_T283")
                    strW = strW & "," & myReader("tb1_T284")
                    strW = strW & "," & myReader("tb1_T291")
                    strW = strW & "," & myReader("tb1_T292")
                    strW = strW & "," & myReader("tb1_T293")
                    strW = strW & "," & myReader("tb1_T294")
                    strW = strW & "," & myReader("tb1_T301")
                    strW = strW & "," & myReader("tb1_T302")
                    strW = strW & "," & myReader("tb1_T303")
                    strW = strW & "," & myReader("tb1_T304")
                    strW = strW & "," & myReader("tb1_T311")
                    strW = strW & "," & myReader("tb1_T312")
                    strW = strW & "," & myReader("tb1_T313")
                    strW = strW & "," & myReader("tb1_T314")
                    strW = strW & "," & myReader("tb1_T411")
                    strW = strW & "," & myReader("tb1_T412")
                    strW = strW & "," & myReader("tb1_T413")
                    strW = strW & "," & myReader("tb1_T414")
                    strW = strW & "," & myReader("tb1_T415")
                    ' The T511 to T515 values come between T415 and T611, matching their header
                    ' position.
                    strW = strW & "," & myReader("tb1_T511")
                    strW = strW & "," & myReader("tb1_T512")
                    strW = strW & "," & myReader("tb1_T513")
                    strW = strW & "," & myReader("tb1_T514")
                    strW = strW & "," & myReader("tb1_T515")
                    strW = strW & "," & myReader("tb1_T611")
                    strW = strW & "," & myReader("tb1_T612")
                    strW = strW & "," & myReader("tb1_T613")
                    ' One decimal place on T614 and on each later column ending in 4 of this
                    ' block: 10 gives "10.0".
                    strW = strW & "," & Decimal.Parse(myReader("tb1_T614")).ToString("0.0")
                    strW = strW & "," & myReader("tb1_T621")
                    strW = strW & "," & myReader("tb1_T622")
                    strW = strW & "," & myReader("tb1_T623")
                    strW = strW & "," & Decimal.Parse(myReader("tb1_T624")).ToString("0.0")
                    strW = strW & "," & myReader("tb1_T631")
                    strW = strW & "," & myReader("tb1_T632")
                    strW = strW & "," & myReader("tb1_T633")
                    strW = strW & "," & Decimal.Parse(myReader("tb1_T634")).ToString("0.0")
                    strW = strW & "," & myReader("tb1_T641")
                    strW = strW & "," & myReader("tb1_T642")
                    strW = strW & "," & myReader("tb1_T643")
                    strW = strW & "," & Decimal.Parse(myReader("tb1_T644")).ToString("0.0")
                    strW = strW & "," & myReader("tb1_T651")
                    strW = strW & "," & myReader("tb1_T652")
                    strW = strW & "," & myReader("tb1_T653")
                    strW = strW & "," & Decimal.Parse(myReader("tb1_T654")).ToString("0.0")
                    strW = strW & "," & myReader("tb1_T661")
                    strW = strW & "," & myReader("tb1_T662")
                    strW = strW & "," & myReader("tb1_T663")
                    strW = strW & "," & Decimal.Parse(myReader("tb1_T664")).ToString("0.0")
                    strW = strW & "," & myReader("tb1_T671")
                    strW = strW & "," & myReader("tb1_T672")
                    strW = strW & "," & myReader("tb1_T673")
                    strW = strW & "," & Decimal.Parse(myReader("tb1_T674")).ToString("0.0")
                    strW = strW & "," & myReader("tb1_T681")
                    strW = strW & "," & myReader("tb1_T682")
                    strW = strW & "," & myReader("tb1_T683")
                    strW = strW & "," & Decimal.Parse(myReader("tb1_T684")).ToString("0.0")
                    strW = strW & "," & myReader("tb1_T691")
                    strW = strW & "," & myReader("tb1_T692")
                    strW = strW & "," & myReader("tb1_T693")
                    strW = strW & "," & Decimal.Parse(myReader("tb1_T694")).ToString("0.0")

                    ' Each data line is trimmed and written, then counted on the next line.
                    sw1.WriteLine(TrimTrailingComma(strW))
                    OUTCNT = OUTCNT + 1
                End While
            End If

            ' Closing here flushes the data before Finally runs its OUTCNT check on the file.
            sw1.Close()
            ' Prevents a second Close in Finally on the normal path.
            writerOpen = False

            ' Normal exit goes through Finally and then returns True.
            Exit Try

        Catch ex As Exception
            ' Errors inside the Try come out with the "算出表CCSV " prefix and keep the caught
            ' exception as InnerException.
            Throw New Exception("算出表CCSV " & ex.Message, ex)
        Finally

            ' Closes the writer only after a failure inside the Try; on the normal path it is
            ' already closed.
            If writerOpen Then
                sw1.Close()
            End If

            ' A file holding only its header line is deleted; otherwise this export's OUTCNT is
            ' added to CheckCount.
            If OUTCNT = 0 And System.IO.File.Exists(pPATH) Then
                System.IO.File.Delete(pPATH)
            Else
                CheckCount = CheckCount + OUTCNT
            End If

            ' The reader is disposed last, and only if the query was issued.
            If myReader IsNot Nothing Then myReader.Dispose()

        End Try

        算出表CCSV = True

    End Function
#End Region
End Class
