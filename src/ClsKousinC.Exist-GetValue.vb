' Builds SQL text, runs it through the shared _database object and reads the results for
' ClsKousinC lookups. Exist tests whether a value appears in a table column, GetWareki and
' GetSeireki convert dates using the date ranges in the GENGO and GENGO2 tables, and ERRCD削
' deletes GNERR rows with an empty ERRCD. GetValue turns a column of a reader the caller already
' holds into a string. Each query method wraps any error in a new Exception whose message starts
' with the method name and keeps the original as the inner exception.
Imports System.Data.Odbc

Partial Public Class ClsKousinC
    Public Function Exist(ByVal pKbn As Integer, ByVal pData As Decimal, _
                          ByVal pTable As String, ByVal pItem As String, Optional ByVal pCond As String = "") As Boolean

        Dim s As String = ""

        Exist = False

        ' pData is appended without quotes, so pItem is compared as a number; pCond, when not
        ' empty, is appended as written as an extra AND clause.
        s = "SELECT " & pItem & " FROM " & pTable & " Where " & pItem & " = " & pData
        If pCond <> "" Then
            s = s & " AND " & pCond
        End If
        s = s & ";"

        Try
            Dim myReader As OdbcDataReader
            myReader = _database.ExecuteSql2(s)

            If myReader.HasRows Then
                ' pKbn = 1 asks whether a matching row exists; any other value inverts the answer,
                ' so pKbn = 0 returns True only when no row matches.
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
            myReader.Dispose()

        Catch ex As Exception
            Throw New Exception("Exist " + ex.Message, ex)
        End Try

    End Function
    Public Function GetWareki(ByVal pDate As String) As String
        Dim mySeireki As String
        Dim myReader As OdbcDataReader = Nothing
        Dim strSQL As String = ""

        GetWareki = ""

        strSQL = "SELECT * FROM GENGO Where SDATE <= '" & Replace(pDate, "'", "''") & "' AND EDATE >= '" & Replace(pDate, "'", "''") & "';"
        Try
            myReader = _database.ExecuteSql2(strSQL)
            ' When no GENGO range covers pDate, the result stays an empty string.
            If myReader.HasRows = True Then
                myReader.Read()
                Dim strGengo As String = myReader.Item("GENGO")
                mySeireki = myReader.Item("SDATE")
                mySeireki = mySeireki.Substring(0, 4)
                ' The era's start year counts as year 1: a pDate starting 2020 with an SDATE
                ' starting 2019 gives 2020 - 2019 + 1 = 2.
                mySeireki = (Integer.Parse(pDate.Substring(0, 4)) - Integer.Parse(mySeireki) + 1).ToString
                GetWareki = strGengo + " " + mySeireki
            End If
            myReader.Dispose()
        Catch ex As Exception
            Throw New Exception("GetWareki " + ex.Message, ex)
        Finally
        End Try
        Return GetWareki
    End Function
    Public Function GetSeireki(ByVal pDate As String) As String
        Dim myAddNen As String
        Dim myReader As OdbcDataReader = Nothing
        Dim strSQL As String = ""

        GetSeireki = ""

        strSQL = "SELECT * FROM GENGO2 Where SDATE <= '" & Replace(pDate, "'", "''") & "' AND EDATE >= '" & Replace(pDate, "'", "''") & "';"
        Try
            myReader = _database.ExecuteSql2(strSQL)
            If myReader.HasRows = True Then
                myReader.Read()
                myAddNen = myReader.Item("ADDNEN")
                ' The first two characters of pDate are shifted by ADDNEN and the rest is kept, so
                ' "05" with ADDNEN 2018 gives "2023" followed by pDate from its third character.
                myAddNen = (Integer.Parse(pDate.Substring(0, 2)) + Integer.Parse(myAddNen)).ToString
                GetSeireki = myAddNen + pDate.Substring(2)
            End If
            myReader.Dispose()
        Catch ex As Exception
            Throw New Exception("GetSeireki " + ex.Message, ex)
        Finally
        End Try
        Return GetSeireki
    End Function
    Public Function ERRCD削() As Boolean
        Dim rtn As Boolean = False
        Dim strSQL As String

        strSQL = "  Delete From GNERR as tb1 "
        strSQL += " where tb1.ERRCD = '' "

        Try
            _database.ExecuteSql(strSQL)

            ' rtn becomes True only after the delete runs, and a failure throws instead, so
            ' callers never receive False.
            rtn = True
        Catch ex As Exception
            Throw New Exception("ERRCD削 " + ex.Message, ex)
        Finally
        End Try

        Return rtn

    End Function
    Public Function GetValue(myReader As OdbcDataReader, strName As String, ByVal pNum As Boolean) As String
        Dim n As Integer = 0
        GetValue = ""

        n = myReader.GetOrdinal(strName)
        ' A NULL becomes "0" for numeric columns and "" otherwise, so callers can parse the result
        ' without checking for null.
        If myReader.IsDBNull(n) = True Then
            If pNum = True Then
                GetValue = "0"
            Else
                GetValue = ""
            End If
        Else
            GetValue = myReader.GetValue(n).ToString
        End If
    End Function
End Class
