' Recomputes derived columns on the HCD 999 rows of two tables for the current FiscalYear and
' PrefectureNumber, and supplies single-value lookup helpers that build SQL text and read one
' result. The update routines select matching rows through _database.ExecuteSql2, then send one
' UPDATE per row through _database.ExecuteSql, keyed on PKSEQ. Refer converts NULL or missing
' results to "0" or "" through GetValue. Refer2, Refer3 and Last return a Decimal and fall back to
' 0. The Exist overloads test for a matching row, and GetWareki and GetSeireki convert dates
' through the GENGO and GENGO2 tables. Every Try block here rethrows failures as a new exception
' whose message starts with a method label and whose inner exception is the original.
Imports System.Data.Odbc
Partial Public Class ClsKousinH
    ''' <summary>
    ''' Reads each HENY08002公 row for FiscalYear, PrefectureNumber and HCD 999, and writes six sum
    ''' columns back into that same row. res becomes True only after the loop finishes, and any
    ''' failure is rethrown, so a normal return is always True, including when no rows match.
    ''' </summary>
    Public Function H07B公集2() As Boolean
        Dim myReader As OdbcDataReader = Nothing

        Dim res As Boolean = False
        Dim cmdSelect As String
        Dim cmdUpdTBL As String

        cmdSelect = "select "
        cmdSelect = cmdSelect & " tb1.PKSEQ as tb1_PKSEQ"
        cmdSelect = cmdSelect & ",tb1.NENDO as tb1_NENDO"
        cmdSelect = cmdSelect & ",tb1.TUKI as tb1_TUKI"
        cmdSelect = cmdSelect & ",tb1.TCD as tb1_TCD"
        cmdSelect = cmdSelect & ",tb1.HCD as tb1_HCD"
        cmdSelect = cmdSelect & ",tb1.DIV as tb1_DIV"
        cmdSelect = cmdSelect & ",tb1.CHKKEY as tb1_CHKKEY"
        cmdSelect = cmdSelect & ",tb1.H5211 as tb1_H5211"
        cmdSelect = cmdSelect & ",tb1.H5214 as tb1_H5214"
        cmdSelect = cmdSelect & ",tb1.H5241 as tb1_H5241"
        cmdSelect = cmdSelect & ",tb1.H5244 as tb1_H5244"
        cmdSelect = cmdSelect & ",tb1.H5252 as tb1_H5252"
        cmdSelect = cmdSelect & ",tb1.H5272 as tb1_H5272"
        cmdSelect = cmdSelect & ",tb1.H5291 as tb1_H5291"
        cmdSelect = cmdSelect & ",tb1.H5292 as tb1_H5292"
        cmdSelect = cmdSelect & ",tb1.H5293 as tb1_H5293"
        cmdSelect = cmdSelect & ",tb1.H5301 as tb1_H5301"
        cmdSelect = cmdSelect & ",tb1.H5302 as tb1_H5302"
        cmdSelect = cmdSelect & ",tb1.H5303 as tb1_H5303"
        cmdSelect = cmdSelect & ",tb1.H5311 as tb1_H5311"
        cmdSelect = cmdSelect & ",tb1.H5312 as tb1_H5312"
        cmdSelect = cmdSelect & ",tb1.H5313 as tb1_H5313"
        cmdSelect = cmdSelect & ",tb1.H5321 as tb1_H5321"
        cmdSelect = cmdSelect & ",tb1.H5322 as tb1_H5322"
        cmdSelect = cmdSelect & ",tb1.H5323 as tb1_H5323"
        cmdSelect = cmdSelect & ",tb1.SEL as tb1_SEL"
        cmdSelect = cmdSelect & ",tb1.CDATE as tb1_CDATE"
        cmdSelect = cmdSelect & " from HENY08002公 as tb1"
        ' NENDO is compared as a quoted string and TCD as an unquoted number, so FiscalYear must
        ' fit a text column and PrefectureNumber must render as a plain number.
        cmdSelect = cmdSelect & "  where tb1.NENDO =  '" & FiscalYear & "'" _
                                 & "  and  tb1.TCD =  " & PrefectureNumber.ToString & " and" _
                                  & "  tb1.HCD = 999 " _
                              & ""
        Try
            myReader = _database.ExecuteSql2(cmdSelect)
            If myReader.HasRows Then
                While myReader.Read
                    ' Each value is converted implicitly from the reader's Object to Decimal, so a
                    ' NULL in any of these columns throws, and the run ends through the Catch
                    ' below.
                    Dim H5211 As Decimal = myReader("tb1_H5211")
                    Dim H5241 As Decimal = myReader("tb1_H5241")
                    Dim H5252 As Decimal = myReader("tb1_H5252")
                    Dim H5272 As Decimal = myReader("tb1_H5272")
                    Dim H5291 As Decimal = myReader("tb1_H5291")
                    Dim H5292 As Decimal = myReader("tb1_H5292")
                    Dim H5301 As Decimal = myReader("tb1_H5301")
                    Dim H5302 As Decimal = myReader("tb1_H5302")
                    Dim H5311 As Decimal = myReader("tb1_H5311")
                    Dim H5312 As Decimal = myReader("tb1_H5312")
                    Dim H5321 As Decimal = myReader("tb1_H5321")
                    Dim H5322 As Decimal = myReader("tb1_H5322")
                    cmdUpdTBL = "UPDATE HENY08002公 SET "
                    ' Each target column is the sum of two source columns read above, and the
                    ' pairs are not always adjacent numbers. For example, H5211 = 10 and H5272 = 5
                    ' writes H5214 = 15.
                    cmdUpdTBL = cmdUpdTBL & " H5214 =  " & (H5211 + H5272)   ''診療科
                    cmdUpdTBL = cmdUpdTBL & ",H5244 =  " & (H5241 + H5252)   ''診療科
                    cmdUpdTBL = cmdUpdTBL & ",H5293 =  " & (H5291 + H5292)   ''診療科
                    cmdUpdTBL = cmdUpdTBL & ",H5303 =  " & (H5301 + H5302)   ''診療科
                    cmdUpdTBL = cmdUpdTBL & ",H5313 =  " & (H5311 + H5312)   ''診療科
                    cmdUpdTBL = cmdUpdTBL & ",H5323 =  " & (H5321 + H5322)   ''診療科
                    ' PKSEQ comes from the row just read, so each UPDATE changes only that row.
                    cmdUpdTBL += " where PKSEQ = " & myReader("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(cmdUpdTBL)
                End While
            End If
            res = True
        Catch ex As Exception
            ' The original exception is kept as the inner exception, so callers can still inspect
            ' the underlying ODBC error.
            Throw New Exception("H07B公集2 " & ex.Message, ex)
        Finally
            ' The reader is disposed whether the loop completed or threw partway. Rows updated
            ' before a failure are not rolled back here.
            If myReader IsNot Nothing Then
                myReader.Dispose()
            End If
        End Try
        Return res
    End Function
    ''' <summary>
    ''' Uses the same selection as H07B公集2 but over HENY11公, and sets H0082 in each matching row to
    ''' half of H0081, rounded down to zero decimal places.
    ''' </summary>
    Public Function H10公集2() As Boolean
        Dim myReader As OdbcDataReader = Nothing

        Dim res As Boolean = False
        Dim cmdSelect As String
        Dim cmdUpdTBL As String

        cmdSelect = "select "
        cmdSelect = cmdSelect & " tb1.PKSEQ as tb1_PKSEQ"
        cmdSelect = cmdSelect & ",tb1.NENDO as tb1_NENDO"
        cmdSelect = cmdSelect & ",tb1.TUKI as tb1_TUKI"
        cmdSelect = cmdSelect & ",tb1.TCD as tb1_TCD"
        cmdSelect = cmdSelect & ",tb1.HCD as tb1_HCD"
        cmdSelect = cmdSelect & ",tb1.DIV as tb1_DIV"
        cmdSelect = cmdSelect & ",tb1.CHKKEY as tb1_CHKKEY"
        cmdSelect = cmdSelect & ",tb1.H0081 as tb1_H0081"
        cmdSelect = cmdSelect & ",tb1.SEL as tb1_SEL"
        cmdSelect = cmdSelect & ",tb1.CDATE as tb1_CDATE"
        cmdSelect = cmdSelect & " from HENY11公 as tb1"
        cmdSelect = cmdSelect & "  where tb1.NENDO =  '" & FiscalYear & "'" _
                                 & "  and  tb1.TCD =  " & PrefectureNumber.ToString & " and" _
                                  & "  tb1.HCD = 999 " _
                              & ""
        Try
            myReader = _database.ExecuteSql2(cmdSelect)
            If myReader.HasRows Then
                While myReader.Read
                    Dim H0081 As Decimal = myReader("tb1_H0081")
                    cmdUpdTBL = "UPDATE HENY11公 SET "
                    ' _commonHelper.Round rounds down to 0 decimals. For example, H0081 = 7 gives
                    ' 7 * 1 / 2 = 3.5, which writes H0082 = 3, while H0081 = 8 writes 4.
                    cmdUpdTBL = cmdUpdTBL & " H0082 =  " & _commonHelper.Round(H0081 * 1 / 2, 0, enmRoundType.ROUND_DOWN)  '診療科
                    cmdUpdTBL += " where PKSEQ = " & myReader("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(cmdUpdTBL)
                End While
            End If
            res = True
        Catch ex As Exception
            Throw New Exception("H10公集2 " & ex.Message, ex)
        Finally
            If myReader IsNot Nothing Then
                myReader.Dispose()
            End If
        End Try

        Return res
    End Function
    '''-----------------------------------------------------------------------------''' 
    '''   機能      : SqlServerテーブルより該当レコードを抽出し指定項目の値を返す   '''
    '''   パラメータ: pTable = テーブル名                                           '''
    '''             : pItem = 対象項目                                              '''
    '''             : pCond = 抽出条件                                              '''
    '''   戻り値    : 該当項目の値                                                  '''
    '''-----------------------------------------------------------------------------'''
    Public Function Refer(pTable As String, pItem As String, Optional pCond As String = "", Optional pDsn As String = "") As String
        ' Returns the first row's pItem value as text. Whether the value is numeric decides the
        ' fallback: "0" for a numeric result, "" for text or dates, whether the row is missing or
        ' the value is NULL.
        Dim res As String = ""
        Dim isExpression As Boolean = False
        Dim myReader As OdbcDataReader = Nothing
        Dim cmdSelect As String = ""
        Dim tbl As New DataTable
        Dim wColType As String
        Dim isNumber As Boolean = False
        ''**ADD  2011.10.15   型と項目数制御を追加
        If pItem.IndexOf("+") >= 0 Or pItem.IndexOf("-") >= 0 Or pItem.IndexOf("*") >= 0 Or pItem.IndexOf("/") >= 0 Then
            ' Any +, -, * or / in pItem makes it an expression. It is then assumed numeric and
            ' aliased as item, so GetValue can find the result by that name. A column name
            ' containing a hyphen is also treated this way.
            isExpression = True
            isNumber = True
            pItem += " as item"    ''項目が引き算の時にNULLで返るのを避ける
        End If
        ' pTable, pItem and pCond are pasted into the SQL unchanged. pCond must be the body of a
        ' WHERE clause, without the keyword.
        cmdSelect = "SELECT " & pItem & " FROM " & pTable
        If pCond <> "" Then
            cmdSelect = cmdSelect & " Where " & pCond
        End If
        cmdSelect = cmdSelect & ";"

        Try
            ' Only a plain column name gets a schema lookup. The match compares COLUMN_NAME with
            ' the lower-cased pItem, so a schema that reports mixed-case names finds no match and
            ' leaves isNumber False.
            If isExpression = False Then
                ''スキーマ情報の取得
                tbl = _database.GetSchema(pTable.ToLower)

                For i = 0 To tbl.Rows.Count - 1
                    ''**MOD  2011.10.15   ユーザーパラメータを変更
                    If tbl.Rows(i)("COLUMN_NAME").ToString = pItem.ToLower Then
                        ' TYPE_NAME holds the database's type name. It is tested by substring,
                        ' ignoring case, against the text and date/time names in the next
                        ' condition.
                        wColType = tbl.Rows(i)("TYPE_NAME")

                        ' Text, date and time columns return "" when NULL or missing. All other
                        ' types return "0". If no schema row matches, isNumber stays False and "" is
                        ' returned.
                        If wColType.IndexOf("varchar", StringComparison.OrdinalIgnoreCase) >= 0 Or
                           wColType.IndexOf("char", StringComparison.OrdinalIgnoreCase) >= 0 Or
                           wColType.IndexOf("date", StringComparison.OrdinalIgnoreCase) >= 0 Or
                           wColType.IndexOf("time", StringComparison.OrdinalIgnoreCase) >= 0 Or
                           wColType.IndexOf("timestamp", StringComparison.OrdinalIgnoreCase) >= 0 Then
                            isNumber = False
                        Else
                            isNumber = True
                        End If
                        ' Stops at the first schema row whose name matches.
                        Exit For
                    End If
                Next
            End If
            myReader = _database.ExecuteSql2(cmdSelect)
            If myReader.HasRows Then
                ' Only the first row is read. With no ORDER BY, which row that is depends on the
                ' database when several rows match.
                myReader.Read()
                ''**MOD  2011.10.15   ユーザーパラメータを変更
                If isExpression = True Then
                    res = GetValue(myReader, "item", isNumber)
                Else
                    ' pItem doubles as the result column name here. If the returned column is
                    ' named differently from pItem, GetOrdinal inside GetValue throws and the
                    ' error is rethrown below.
                    res = GetValue(myReader, pItem, isNumber)
                End If
            Else
                ' With no rows, the same numeric-or-text rule used by GetValue for NULL decides
                ' the result.
                If isNumber = True Then
                    res = "0"
                Else
                    res = ""
                End If
            End If
        Catch ex As Exception
            Throw New Exception("Refer " & ex.Message, ex)
        Finally
            If myReader IsNot Nothing Then
                myReader.Dispose()
            End If
        End Try
        Return res
    End Function
    '''-----------------------------------------------------------------------------''' 
    '''   機能      : SqlServerテーブルより該当レコードを抽出し指定項目の値を返す   '''
    '''   パラメータ: pTable = テーブル名                                           '''
    '''             : pItem = 対象項目                                              '''
    '''             : pCond = 抽出条件                                              '''
    '''   戻り値    : 該当項目の値                                                  '''
    '''-----------------------------------------------------------------------------'''
    Public Function Refer2(pTable As String, pItem As String, Optional pCond As String = "", Optional pDsn As String = "") As Decimal
        ' Returns the first column of the first row as a Decimal, or 0 if there is no row or the
        ' value is NULL. There is no schema check, so a non-numeric value fails conversion and is
        ' rethrown as a Refer2 error.
        Dim res As Decimal = 0
        Dim myReader As OdbcDataReader = Nothing
        Dim cmdSelect As String = ""
        Dim tbl As New DataTable

        ''**ADD
        If pItem.IndexOf("+") >= 0 Or pItem.IndexOf("-") >= 0 Or pItem.IndexOf("*") >= 0 Or pItem.IndexOf("/") >= 0 Then
            ' The result is read by ordinal 0, so the item alias only names the column. The result
            ' is found even without it.
            pItem += " as item"    ''項目が引き算の時にNULLで返るのを避ける
        End If
        cmdSelect = "SELECT " & pItem & " FROM " & pTable
        If pCond <> "" Then
            cmdSelect = cmdSelect & " Where " & pCond
        End If
        cmdSelect = cmdSelect & ";"

        Try

            myReader = _database.ExecuteSql2(cmdSelect)
            If myReader.HasRows Then
                myReader.Read()
                If Not IsDBNull(myReader(0)) Then
                    res = myReader(0)
                End If
            End If
        Catch ex As Exception
            Throw New Exception("Refer2 " & ex.Message, ex)
        Finally
            If myReader IsNot Nothing Then
                myReader.Dispose()
            End If
        End Try
        Return res
    End Function
    '''-----------------------------------------------------------------------------''' 
    '''   機能      : SqlServerテーブルより該当レコードを抽出し指定項目の値を返す   '''
    '''             :             sum版                                             '''
    '''   パラメータ: pTable = テーブル名                                           '''
    '''             : pItem = 対象項目                                              '''
    '''             : pCond = 抽出条件                                              '''
    '''   戻り値    : 該当項目の値                                                  '''
    '''-----------------------------------------------------------------------------'''
    Public Function Refer3(pTable As String, pItem As String, Optional pCond As String = "", Optional pDsn As String = "") As Decimal
        ' Wrapping pItem in sum() makes the query return a single aggregate row. When nothing
        ' matches, SUM gives NULL, which stays 0. For example, pItem "A-B" over rows (5,2) and
        ' (3,1) returns 5.
        Dim res As Decimal = 0
        Dim myReader As OdbcDataReader = Nothing
        Dim cmdSelect As String = ""
        Dim tbl As New DataTable

        pItem = "sum(" & pItem & ") as item"    ''項目が引き算の時にNULLで返るのを避ける
        cmdSelect = "SELECT " & pItem & " FROM " & pTable
        If pCond <> "" Then
            cmdSelect = cmdSelect & " Where " & pCond
        End If
        cmdSelect = cmdSelect & ";"

        Try

            myReader = _database.ExecuteSql2(cmdSelect)
            If myReader.HasRows Then
                myReader.Read()
                If Not IsDBNull(myReader(0)) Then
                    res = myReader(0)
                End If
            End If
        Catch ex As Exception
            Throw New Exception("Refer3 " & ex.Message, ex)
        Finally
            If myReader IsNot Nothing Then
                myReader.Dispose()
            End If
        End Try
        Return res
    End Function
    '''-----------------------------------------------------------------------------'''
    '''   機能      : テーブルの最終レコードより項目の値を返す
    '''-----------------------------------------------------------------------------'''
    Public Function Last(pTable As String, pItem As String, Optional pCond As String = "", Optional pDsn As String = "") As Decimal
        ' Returns the maximum of pItem over the matching rows, not a row chosen by position. It
        ' opens its own OdbcDatabase connection instead of using the shared _database.
        Dim res As Decimal = 0
        Dim myReader As OdbcDataReader = Nothing
        Dim db As New OdbcDatabase
        Dim cmdSelect As String = ""
        Dim tbl As New DataTable

        pItem = "max(" & pItem & ") as item"
        cmdSelect = "SELECT " & pItem & " FROM " & pTable
        If pCond <> "" Then
            cmdSelect = cmdSelect & " Where " & pCond
        End If
        cmdSelect = cmdSelect & ";"

        Try
            ' This connection belongs to this call only. The Finally block disconnects it on every
            ' path, including when Connect itself throws.
            db.Connect("kokuho")
            myReader = db.ExecuteSql2(cmdSelect, -1)

            ' An aggregate always yields one row, so in practice the fallback of 0 comes from NULL
            ' when no rows match.
            If myReader.HasRows Then
                myReader.Read()
                If Not IsDBNull(myReader(0)) Then
                    res = myReader(0)
                End If
            End If

        Catch ex As Exception
            Throw New Exception("Refer3 " & ex.Message, ex)
        Finally
            If myReader IsNot Nothing Then
                myReader.Dispose()
            End If
            db.Disconnect()
        End Try
        Return res
    End Function
    '''-----------------------------------------------------------------------------''' 
    '''   機能      : 該当レコードがテーブル内に存在するか確認し結果に返す         '''
    '''-----------------------------------------------------------------------------'''
    Public Function Exist(pKbn As Integer, pData As String, pTable As String, pItem As String, Optional pCond As String = "") As Boolean
        ' A pKbn of 1 asks whether a match exists. Any other value inverts the answer, so pKbn = 2
        ' returns True when no row has pItem equal to pData.
        Dim res As Boolean = False
        Dim myReader As OdbcDataReader
        Dim cmdSelect As String = ""
        ' pData is quoted with its single quotes doubled. For example, O'Neil becomes 'O''Neil'.
        ' pItem and pCond are inserted as given, and pCond is joined with AND.
        cmdSelect = "SELECT " & pItem & " FROM " & pTable & " Where " & pItem & " = '" & Replace(pData, "'", "''") & "'"
        If pCond <> "" Then
            cmdSelect = cmdSelect & " AND " & pCond
        End If
        cmdSelect = cmdSelect & ";"

        Try

            myReader = _database.ExecuteSql2(cmdSelect)
            ' Only HasRows is checked and nothing is read, so the selected column is used only in
            ' the WHERE test.
            If myReader.HasRows Then
                If pKbn = 1 Then
                    res = True
                Else
                    res = False
                End If
            Else
                If pKbn = 1 Then
                    res = False
                Else
                    res = True
                End If
            End If
            myReader.Dispose()

        Catch ex As Exception
            Throw New Exception("Exist " & ex.Message, ex)
        End Try

        Return res
    End Function
    '''-----------------------------------------------------------------------------''' 
    '''   機能      : 該当レコードがテーブル内に存在するか確認し結果に返す         '''
    '''-----------------------------------------------------------------------------'''
    Public Function Exist(pKbn As Integer, pData As Long, pTable As String, pItem As String, Optional pCond As String = "") As Boolean
        ' In this Long overload, pData is inserted unquoted, so pItem must be a column that
        ' compares against a number.
        Dim res As Boolean = False
        Dim myReader As OdbcDataReader
        Dim cmdSelect As String = ""
        cmdSelect = "SELECT " & pItem & " FROM " & pTable & " Where " & pItem & " = " & pData
        If pCond <> "" Then
            cmdSelect = cmdSelect & " AND " & pCond
        End If
        cmdSelect = cmdSelect & ";"

        Try
            myReader = _database.ExecuteSql2(cmdSelect)
            If myReader.HasRows Then
                If pKbn = 1 Then
                    res = True
                Else
                    res = False
                End If
            Else
                If pKbn = 1 Then
                    res = False
                Else
                    res = True
                End If
            End If
            myReader.Dispose()
        Catch ex As Exception
            Throw New Exception("Exist " & ex.Message, ex)
        End Try

        Return res
    End Function
    '''-----------------------------------------------------------------------------''' 
    '''   機能      : 該当レコードがテーブル内に存在するか確認し結果に返す         '''
    '''-----------------------------------------------------------------------------'''
    Public Function Exist(pKbn As Integer, pData As Decimal, pTable As String, pItem As String, Optional pCond As String = "") As Boolean
        ' In this Decimal overload, pData is converted to text by the & operator and inserted
        ' unquoted. pKbn follows the same rules as the other overloads.
        Dim res As Boolean = False
        Dim myReader As OdbcDataReader
        Dim cmdSelect As String = ""
        cmdSelect = "SELECT " & pItem & " FROM " & pTable & " Where " & pItem & " = " & pData
        If pCond <> "" Then
            cmdSelect = cmdSelect & " AND " & pCond
        End If
        cmdSelect = cmdSelect & ";"

        Try
            myReader = _database.ExecuteSql2(cmdSelect)
            If myReader.HasRows Then
                If pKbn = 1 Then
                    res = True
                Else
                    res = False
                End If
            Else
                If pKbn = 1 Then
                    res = False
                Else
                    res = True
                End If
            End If
            myReader.Dispose()
        Catch ex As Exception
            Throw New Exception("Exist " & ex.Message, ex)
        End Try

        Return res
    End Function
    ''' <summary>
    ''' Finds the GENGO row whose SDATE to EDATE range contains pDate. It returns that row's GENGO
    ''' value, a space, and the year within that range, counting the starting year as 1. With no
    ''' matching row, it returns "".
    ''' </summary>
    Public Function GetWareki(pDate As String) As String
        Dim res As String = ""
        Dim myReader As OdbcDataReader = Nothing
        Dim cmdSelect As String = ""
        Dim wGengo As String
        Dim wNen As String
        ' SDATE and EDATE are compared as quoted strings, so pDate must use the same text format
        ' as those columns, with the four-digit year first.
        cmdSelect = "SELECT * FROM GENGO Where SDATE <= '" & Replace(pDate, "'", "''") & "' AND EDATE >= '" & Replace(pDate, "'", "''") & "';"

        Try
            myReader = _database.ExecuteSql2(cmdSelect)
            If myReader.HasRows Then
                myReader.Read()

                wGengo = myReader("GENGO")
                wNen = myReader("SDATE")
                wNen = wNen.Substring(0, 4)

                ' The year is the difference of the first four characters plus one. For example,
                ' SDATE starting 2019 and pDate starting 2021 gives 3, so the result is the GENGO
                ' value followed by " 3".
                wNen = (Integer.Parse(pDate.Substring(0, 4)) - Integer.Parse(wNen)) + 1

                res = wGengo & " " & wNen.ToString

            End If
        Catch ex As Exception
            Throw New Exception("GetWareki " & ex.Message, ex)
        Finally
            If myReader IsNot Nothing Then
                myReader.Dispose()
            End If
        End Try
        Return res
    End Function
    ''' <summary>
    ''' Converts pDate by adding the matching GENGO2 row's ADDNEN to the number in pDate's first two
    ''' characters. The rest of pDate is kept unchanged. With no matching row, it returns "".
    ''' </summary>
    Public Function GetSeireki(pDate As String) As String
        Dim res As String = ""
        Dim myReader As OdbcDataReader = Nothing
        Dim cmdSelect As String = ""
        Dim wSeireki As String
        ' The range test compares pDate as text against SDATE and EDATE, so pDate must have the
        ' same layout as those stored values.
        cmdSelect = "SELECT * FROM GENGO2 Where SDATE <= '" & Replace(pDate, "'", "''") & "' AND EDATE >= '" & Replace(pDate, "'", "''") & "';"

        Try
            myReader = _database.ExecuteSql2(cmdSelect)
            If myReader.HasRows Then
                myReader.Read()
                wSeireki = myReader("ADDNEN")

                ' For example, pDate "05/04/01" with ADDNEN 1990 gives 5 + 1990 = 1995, so the
                ' result is "1995/04/01". A non-numeric two-character prefix throws from
                ' Integer.Parse.
                wSeireki = Integer.Parse(pDate.Substring(0, 2)) + Integer.Parse(wSeireki)

                res = wSeireki.ToString & pDate.Substring(2)

            End If
        Catch ex As Exception
            Throw New Exception("GetSeireki " & ex.Message, ex)
        Finally
            If myReader IsNot Nothing Then
                myReader.Dispose()
            End If
        End Try
        Return res
    End Function
    ''' <summary>
    ''' Deletes every GNERR row whose ERRCD equals the empty string literal. Returns True once
    ''' ExecuteSql completes, and otherwise rethrows with the method name prefixed.
    ''' </summary>
    Public Function ERRCD削() As Boolean
        Dim res As Boolean = False
        Dim cmdDel As String

        cmdDel = "  Delete From GNERR as tb1 "
        cmdDel = cmdDel & " where tb1.ERRCD = '' "

        Try
            _database.ExecuteSql(cmdDel)
            res = True
        Catch ex As Exception
            Throw New Exception("ERRCD削 " & ex.Message, ex)
        Finally
        End Try
        Return res
    End Function
    ''' <summary>
    '''  項目に情報があれば取得、なければ指定された戻り値を返す
    ''' </summary>
    Public Function GetValue(myReader As OdbcDataReader, strName As String, pNum As Boolean) As String
        ' Reads one column by name from the reader's current row, so Read must already have
        ' returned True. GetOrdinal throws if the name is not in the result.
        Dim res As String = ""
        Dim addOrder As Integer = 0

        addOrder = myReader.GetOrdinal(strName)

        ' For a NULL value, pNum chooses the fallback. For example, pNum True gives "0" and pNum
        ' False gives "".
        If myReader.IsDBNull(addOrder) Then
            If pNum Then
                res = "0"
            Else
                res = ""
            End If
        Else
            ' A non-NULL value is turned into text by ToString, so numbers and dates take the
            ' provider's type and the current culture's format.
            res = myReader.GetValue(addOrder).ToString()
        End If

        Return res
    End Function

End Class
