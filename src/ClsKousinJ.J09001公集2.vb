' Helpers of a partial class that build SQL text, run it over ODBC and turn the results into
' strings, numbers or flags. J09001公集2 reads the keys of the selected JISY10公 rows, then for each
' key reads J0081 and writes half of it, rounded down, into J0082. The Refer, Exist, GetWareki and
' GetSeireki methods each run one SELECT and read at most the first row. All methods except Refer5
' and GetValue use the shared _database object, so it must be connected before they are called;
' Refer5 opens and closes its own connection. Every method except GetValue rethrows any failure as
' a new Exception whose message starts with the method's name.
Option Explicit On

Imports System.Data.Odbc

Partial Public Class ClsKousinJ


    ''' <summary>
    ''' Keeps the key reader open while it runs a second SELECT and an UPDATE for each row, so the
    ''' connection must allow a reader and other commands at the same time. Returns True when all
    ''' rows are processed; on any error it throws instead of returning False.
    ''' </summary>
    Function J09001公集2() As Boolean

        Dim myReader As OdbcDataReader = Nothing
        Dim Reader2 As OdbcDataReader = Nothing

        'UPDATE JISY10公
        J09001公集2 = False

        'SQL文の作成 SELECT
        Dim sql As String = "select "

        'fields
        sql += " tb1.PKSEQ as tb1_PKSEQ"

        sql += " from JISY10公 as tb1"

        ' NENDO is compared as a quoted text literal and TCD as an unquoted number, so
        ' PrefectureNumber must format as a plain integer.
        sql += "  where tb1.NENDO =  " & "'" & FiscalYear & "'"
        sql += "   and  tb1.TCD =  " & PrefectureNumber.ToString
        ' Only the rows with HCD 999 and div 0 are updated; the per-row work below keys on PKSEQ
        ' alone.
        sql += "  and  tb1.HCD = 999 and div = 0;"

        Try
            'SQL実行
            myReader = _database.ExecuteSql2(sql)

            If myReader.HasRows = True Then
                Do Until myReader.Read = False
                    'SQL文の作成 update
                    'SQL文の作成 SELECT
                    sql = "select "

                    'fields
                    sql += " tb1.NENDO as tb1_NENDO"
                    sql += ",tb1.TUKI as tb1_TUKI"
                    sql += ",tb1.TCD as tb1_TCD"
                    sql += ",tb1.HCD as tb1_HCD"
                    sql += ",tb1.DIV as tb1_DIV"
                    sql += ",tb1.CHKKEY as tb1_CHKKEY"
                    sql += ",tb1.J0081 as tb1_J0081"
                    sql += ",tb1.SEL as tb1_SEL"
                    sql += ",tb1.CDATE as tb1_CDATE"

                    sql += " from JISY10公 as tb1"

                    ' The PKSEQ value is taken from the outer reader's current row, so this query
                    ' must run before myReader advances.
                    sql += " where PKSEQ = " & myReader("tb1_PKSEQ") & ";"
                    'SQL実行 select
                    Reader2 = _database.ExecuteSql2(sql)

                    '読込み
                    Reader2.Read()
                    ' CType to Decimal throws on a NULL J0081, which ends the whole loop through
                    ' the Catch; rows updated before that are not rolled back here.
                    Dim k As Decimal = CType(Reader2("tb1_J0081"), Decimal)
                    Dim sqlUpdate As String = "UPDATE JISY10公 SET "
                    ' The value is computed before the UPDATE text is finished: J0081 = 7 gives
                    ' 3.5, which is passed to _common.Round with 0 digits and ROUND_DOWN.
                    sqlUpdate += " J0082 =  " & _common.Round(k * 1 / 2, 0, enmRoundType.ROUND_DOWN)
                    sqlUpdate += " where PKSEQ = " & myReader("tb1_PKSEQ") & ";"
                    ' Reader2 is disposed before the UPDATE runs and before the next pass assigns
                    ' it again.
                    Reader2.Dispose()
                    _database.ExecuteSql(sqlUpdate)
                Loop
            End If

            J09001公集2 = True
            Exit Function
        Catch ex As Exception
            ' The original exception is kept as InnerException so its stack trace survives.
            Throw New Exception("J09001公集2 " & ex.Message, ex)
        Finally
            If Reader2 IsNot Nothing Then
                Reader2.Dispose()
            End If
            If myReader IsNot Nothing Then
                myReader.Dispose()
            End If
        End Try


    End Function

    ''' <summary>
    ''' Returns one column of the first row as a string, choosing "0" or "" for NULL or no row by
    ''' judging whether the column is numeric. pItem is used as raw SQL, and pCond is appended after
    ''' WHERE without changes.
    ''' </summary>
    Function Refer(ByVal pTable As String, ByVal pItem As String, Optional ByVal pCond As String = "", Optional ByVal pDsn As String = "") As String

        Dim R As String = ""
        Dim is_calclation As Boolean = False
        Dim myReader As OdbcDataReader = Nothing
        Dim sql As String = ""
        Dim tblSchema As DataTable = New DataTable

        Dim dataType As String
        Dim is_int As Boolean = False

        'Select句に計算式がある場合aliasをつける
        If pItem.IndexOf("+") >= 0 Or pItem.IndexOf("-") >= 0 Or pItem.IndexOf("*") >= 0 Or pItem.IndexOf("/") >= 0 Then
            ' Any of + - * / counts as a calculation, so the result is read through the alias
            ' "item" and is always treated as numeric.
            is_calclation = True
            is_int = True
            pItem = (pItem & " as item")
        End If

        'SQL文の作成 SELECT
        sql = "SELECT " & pItem & " FROM " & pTable

        'Where
        If pCond <> "" Then
            sql = sql & " Where " & pCond
        End If

        sql = sql + ";"

        Try
            'SQL実行 select

            If is_calclation = False Then
                ' The schema is only consulted for a plain column name. When no column matches,
                ' is_int stays False and an empty result gives "".
                tblSchema = _database.GetSchema(pTable.ToLower())
                For i As Integer = 0 To tblSchema.Rows.Count - 1
                    'カラム名が一致したらその型を取得
                    If tblSchema.Rows(i).Item("COLUMN_NAME").ToString() = pItem.ToLower() Then
                        dataType = tblSchema.Rows(i).Item("TYPE_NAME")
                        ' A TYPE_NAME such as int4 matches none of these words and is numeric,
                        ' while bpchar or timestamp contains a listed word and is text.
                        If dataType.IndexOf("varchar", StringComparison.OrdinalIgnoreCase) >= 0 _
                        Or dataType.IndexOf("char", StringComparison.OrdinalIgnoreCase) >= 0 _
                         Or dataType.IndexOf("date", StringComparison.OrdinalIgnoreCase) >= 0 _
                         Or dataType.IndexOf("time", StringComparison.OrdinalIgnoreCase) >= 0 _
                        Or dataType.IndexOf("timestamp", StringComparison.OrdinalIgnoreCase) >= 0 Then
                            is_int = False
                            Exit For
                        Else
                            is_int = True
                            Exit For
                        End If
                    End If
                Next
            End If


            myReader = _database.ExecuteSql2(sql)

            If myReader.HasRows = True Then
                ' Only the first row is read, even when the query returns more than one row.
                myReader.Read()

                If is_calclation = True Then
                    R = GetValue(myReader, "item", is_int)
                Else
                    R = GetValue(myReader, pItem, is_int)
                End If
            Else
                If is_int = True Then
                    R = "0"
                Else
                    R = ""
                End If

            End If

            myReader.Dispose()

        Catch ex As Exception
            Throw New Exception("Refer " & ex.Message, ex)
        Finally
            If myReader IsNot Nothing Then
                myReader.Dispose()
            End If
        End Try

        Return R

    End Function

    ''' <summary>
    ''' Returns the first column of the first row as a Decimal, or 0 when there are no rows. The
    ''' value is read by position, so the "item" alias does not change the result.
    ''' </summary>
    Function Refer2(ByVal pTable As String, ByVal pItem As String, Optional ByVal pCond As String = "", Optional ByVal pDsn As String = "") As Decimal

        Dim R As Decimal = 0
        Dim myReader As OdbcDataReader = Nothing
        Dim sql As String = ""

        Dim tblSchema As DataTable = New DataTable

        'Select句に計算式がある場合aliasをつける
        If pItem.IndexOf("+") >= 0 Or pItem.IndexOf("-") >= 0 Or pItem.IndexOf("*") >= 0 Or pItem.IndexOf("/") >= 0 Then
            pItem = (pItem & " as item")
        End If

        'SQL文の作成 SELECT
        sql = "SELECT " & pItem & " FROM " & pTable

        'Where
        If pCond <> "" Then
            sql = sql & " Where " & pCond
        End If

        sql = sql + ";"

        Try
            'SQL実行 select

            myReader = _database.ExecuteSql2(sql)

            If myReader.HasRows = True Then
                myReader.Read()

                ' CDec throws on a NULL value, which surfaces as a Refer2 exception.
                R = CDec(myReader(0))
            End If

            myReader.Dispose()

        Catch ex As Exception
            Throw New Exception("Refer2 " & ex.Message, ex)
        Finally
            If myReader IsNot Nothing Then
                myReader.Dispose()
            End If
        End Try

        Return R

    End Function

    ''' <summary>
    ''' Always wraps pItem in sum(), so it returns a total. For example, pItem AMT with pCond X=1
    ''' gives "SELECT sum(AMT) as item FROM T Where X=1;".
    ''' </summary>
    Function Refer3(ByVal pTable As String, ByVal pItem As String, Optional ByVal pCond As String = "", Optional ByVal pDsn As String = "") As Decimal

        Dim R As Decimal = 0
        Dim myReader As OdbcDataReader = Nothing
        Dim sql As String = ""
        Dim tblSchema As DataTable = New DataTable

        'SELECT SUM項目に必須

        pItem = "sum(" & pItem & ") as item"


        'SQL文の作成 SELECT
        sql = "SELECT " & pItem & " FROM " & pTable

        'Where
        If pCond <> "" Then
            sql = sql & " Where " & pCond
        End If

        sql = sql + ";"

        Try
            'SQL実行 select

            myReader = _database.ExecuteSql2(sql)

            If myReader.HasRows = True Then
                myReader.Read()

                ' SUM over no matching rows still returns one row holding NULL, so this check is
                ' what makes an empty match return 0.
                If Not myReader.IsDBNull(0) Then
                    R = CDec(myReader(0))
                End If
            End If

            myReader.Dispose()

        Catch ex As Exception
            Throw New Exception("Refer3 " & ex.Message, ex)
        Finally
            If myReader IsNot Nothing Then
                myReader.Dispose()
            End If
        End Try

        Return R

    End Function

    ''' <summary>
    ''' Counts rows through a fresh OdbcDatabase connected to the "kokuho" DSN, not through
    ''' _database. COUNT(NENDO) skips rows whose NENDO is NULL, and the table must have that column.
    ''' </summary>
    Function Refer5(ByVal pTable As String, Optional ByVal pCond As String = "", Optional ByVal pDsn As String = "") As Integer

        Dim R As Integer = 0
        Dim myReader As OdbcDataReader = Nothing
        Dim db As New OdbcDatabase
        Dim isConnected As Boolean = False
        Dim sql As String = ""
        Dim tblSchema As DataTable = New DataTable

        Dim pItem As String = "COUNT(NENDO) as CNT"

        'SQL文の作成 SELECT
        sql = "SELECT " & pItem & " FROM " & pTable

        'Where
        If pCond <> "" Then
            sql = sql & " Where " & pCond
        End If

        sql = sql + ";"

        Try
            db.Connect("kokuho")
            ' The flag is set only after Connect succeeds, so Finally calls Disconnect only on a
            ' connection that was opened.
            isConnected = True
            'SQL実行 select

            myReader = db.ExecuteSql2(sql, -1)

            If myReader.HasRows = True Then
                myReader.Read()

                R = CInt(myReader(0))
            End If

        Catch ex As Exception
            Throw New Exception("Refer5 " & ex.Message, ex)
        Finally
            If myReader IsNot Nothing Then
                myReader.Dispose()
            End If
            If isConnected Then
                db.Disconnect()
            End If
        End Try

        Return R

    End Function

    ''' <summary>
    ''' pKbn = 1 returns True when a matching row exists; any other pKbn inverts this and returns
    ''' True when none exists. The value is quoted with single quotes doubled, so pData O'Neil
    ''' becomes 'O''Neil'.
    ''' </summary>
    Function Exist(ByVal pKbn As Integer, ByVal pData As String, ByVal pTable As  _
    String, ByVal pItem As String, Optional ByVal pCond As String = "") As Boolean

        Dim R As Boolean = False
        ' There is no Finally here, so the reader is disposed only when no exception occurs.
        Dim myReader As OdbcDataReader
        Dim sql As String = ""

        'SQL文の作成 SELECT
        sql = "SELECT " & pItem & " FROM " & pTable & " Where " & pItem & " = '" & Replace(pData, "'", "''") & "'"

        If pCond <> "" Then
            sql = sql & " AND " & pCond
        End If

        sql = sql + ";"

        'SQL実行 select
        Try
            myReader = _database.ExecuteSql2(sql)

            If myReader.HasRows = True Then
                If pKbn = 1 Then
                    R = True
                Else
                    R = False
                End If
            Else
                If pKbn = 1 Then
                    R = False
                Else
                    R = True
                End If
            End If

            'Reader終了
            myReader.Dispose()

        Catch ex As Exception
            Throw New Exception("Exist " & ex.Message, ex)
        End Try

        Return R

    End Function

    '数値
    Function Exist(ByVal pKbn As Integer, ByVal pData As Long, ByVal pTable As  _
    String, ByVal pItem As String, Optional ByVal pCond As String = "") As Boolean

        Dim R As Boolean = False
        Dim myReader As OdbcDataReader
        Dim sql As String = ""

        'SQL文の作成 SELECT
        sql = "SELECT " & pItem & " FROM " & pTable & " Where " & pItem & " = " & pData

        If pCond <> "" Then
            sql = sql & " AND " & pCond
        End If

        sql = sql + ";"

        'SQL実行 select
        Try
            myReader = _database.ExecuteSql2(sql)

            If myReader.HasRows = True Then
                If pKbn = 1 Then
                    R = True
                Else
                    R = False
                End If
            Else
                If pKbn = 1 Then
                    R = False
                Else
                    R = True
                End If
            End If

            'Reader終了
            myReader.Dispose()

        Catch ex As Exception
            Throw New Exception("Exist " & ex.Message, ex)
        End Try

        Return R

    End Function
    '少数点
    Function Exist(ByVal pKbn As Integer, ByVal pData As Decimal, ByVal pTable As  _
    String, ByVal pItem As String, Optional ByVal pCond As String = "") As Boolean

        Dim R As Boolean = False
        Dim myReader As OdbcDataReader
        Dim sql As String = ""

        'SQL文の作成 SELECT
        sql = "SELECT " & pItem & " FROM " & pTable & " Where " & pItem & " = " & pData

        If pCond <> "" Then
            sql = sql & " AND " & pCond
        End If

        sql = sql + ";"

        'SQL実行 select
        Try
            myReader = _database.ExecuteSql2(sql)

            If myReader.HasRows = True Then
                If pKbn = 1 Then
                    R = True
                Else
                    R = False
                End If
            Else
                If pKbn = 1 Then
                    R = False
                Else
                    R = True
                End If
            End If

            'Reader終了
            myReader.Dispose()

        Catch ex As Exception
            Throw New Exception("Exist " & ex.Message, ex)
        End Try

        Return R

    End Function

    ''' <summary>
    ''' Finds the GENGO row whose SDATE..EDATE range holds pDate and returns its GENGO value, a
    ''' space and a year count. The range test compares strings, so pDate must sort in the same
    ''' format as the stored dates.
    ''' </summary>
    Function GetWareki(ByVal pDate As String) As String
        Dim R As String = ""
        Dim Gengo As String
        Dim Nen As String
        Dim myReader As OdbcDataReader = Nothing
        Dim sql As String = ""

        sql = "SELECT * FROM " & "GENGO" & " Where " & "SDATE" & " <= " & "'" & Replace(pDate, "'", "''") & "'" & " AND " & "EDATE" & " >= " & "'" & Replace(pDate, "'", "''") & "'" & ";"

        Try
            'SQL実行 select
            myReader = _database.ExecuteSql2(sql)

            If myReader.HasRows = True Then

                '読込み
                myReader.Read()

                Gengo = CType(myReader("GENGO"), String)
                Nen = CType(myReader("SDATE"), String)
                Nen = Nen.Substring(0, 4)

                ' The count starts at 1 in the SDATE year: an SDATE starting 2000 and a pDate
                ' starting 2003 give 2003 - 2000 + 1 = 4.
                Nen = CStr(Integer.Parse(pDate.Substring(0, 4)) - Integer.Parse(Nen) + 1)
                R = Gengo + " " + Nen

            End If
            'Reader終了
            myReader.Dispose()

            ' Returns "" when no range holds pDate.
            Return R

        Catch ex As Exception
            Throw New Exception("GetWareki " & ex.Message, ex)
        Finally
            If myReader IsNot Nothing Then
                myReader.Dispose()
            End If
        End Try

    End Function

    ''' <summary>
    ''' Adds ADDNEN from the matching GENGO2 row to the first two characters of pDate and keeps the
    ''' rest unchanged. For example, pDate "05/04/01" with ADDNEN 1900 gives "1905/04/01".
    ''' </summary>
    Function GetSeireki(ByVal pDate As String) As String
        Dim R As String = ""
        Dim Nen As String
        Dim myReader As OdbcDataReader = Nothing
        Dim sql As String = ""

        sql = "SELECT * FROM " & "GENGO2" & " Where " & "SDATE" & " <= " & "'" & Replace(pDate, "'", "''") & "'" & " AND " & "EDATE" & " >= " & "'" & Replace(pDate, "'", "''") & "'" & ";"

        Try
            'SQL実行 select
            myReader = _database.ExecuteSql2(sql)

            If myReader.HasRows = True Then
                '読込み
                myReader.Read()
                Nen = CType(myReader("ADDNEN"), String)

                ' Integer.Parse throws when the first two characters are not digits, and the error
                ' is rethrown as a GetSeireki exception.
                Nen = CStr(Integer.Parse(pDate.Substring(0, 2)) + Integer.Parse(Nen))
                R = Nen + pDate.Substring(2)
            End If

            'Reader終了
            myReader.Dispose()

            Return R

        Catch ex As Exception
            Throw New Exception("GetSeireki " & ex.Message, ex)
        Finally
            If myReader IsNot Nothing Then
                myReader.Dispose()
            End If
        End Try

    End Function

    ''' <summary>
    ''' Deletes the GNERR rows whose ERRCD equals the literal ''. It returns True or throws, never
    ''' False.
    ''' </summary>
    Public Function ERRCD削() As Boolean

        ERRCD削 = False

        Dim sql As String = "  Delete From " & "GNERR" & " as tb1 "

        sql += " where tb1.ERRCD = " & "''" & " "


        Try
            'SQL実行
            _database.ExecuteSql(sql)

            ERRCD削 = True
            Exit Function
        Catch ex As Exception
            Throw New Exception("ERRCD削 " & ex.Message, ex)
        Finally
        End Try


    End Function

    ''' <summary>
    ''' Resolves the column by name and returns its text. GetOrdinal throws IndexOutOfRangeException
    ''' when no column has that name.
    ''' </summary>
    Public Function GetValue(ByVal myReader As OdbcDataReader, ByVal strName As String, ByVal pNum As Boolean) As String

        Dim wIndex As Integer = 0
        Dim wRtn As String = ""

        wIndex = myReader.GetOrdinal(strName)

        ' For NULL, pNum picks "0" for numeric callers and "" for text callers, matching what
        ' Refer returns when there are no rows.
        If myReader.IsDBNull(wIndex) = True Then

            If pNum = True Then
                wRtn = "0"
            Else
                wRtn = ""
            End If
        Else
            wRtn = myReader.GetValue(wIndex).ToString()
        End If

        Return wRtn
    End Function
End Class
