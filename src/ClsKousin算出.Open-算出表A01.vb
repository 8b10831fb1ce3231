' Keeps one ODBC connection per instance and resets the 算出表A rows for one prefecture code and
' insurer number. Open connects the shared _database to the "kokuho" source and must come before
' 算出表A00 or 算出表A01, because both send their SQL through that same object; Close disconnects and
' disposes it. 算出表A00 deletes the matching rows, either for every DIV or for just one. 算出表A01
' reads the matching 保険者マスタ rows and inserts one zero-filled 算出表A row per match for the given DIV.
' Every method wraps a failure in a new exception whose message starts with the method name and
' keeps the original as the inner exception.
Imports System.Data.Odbc

Partial Public Class ClsKousin算出

    Public YearMonth As Date
    Public Division As Integer
    Private _checkKey As String

    Dim _commonHelper As New ClsCommon
    ''' <summary>
    ''' One ODBC wrapper, created with the instance and shared by every method here. Open, the SQL
    ''' methods and Close all act on this single object, so its connection state carries over from
    ''' one call to the next.
    ''' </summary>
    Dim _database As New OdbcDatabase
    ''' <summary>
    ''' Set to True only after Connect returns without error, and back to False only after Close
    ''' finishes. If Connect or Disconnect throws, the flag keeps its previous value.
    ''' </summary>
    Dim _isConnected As Boolean = False

    ''' <summary>
    ''' データベース接続
    ''' </summary>
    Function Open() As Boolean

        ' False is only the starting value. Every failure is rethrown from the Catch, so a caller
        ' sees either True or an exception, never False.
        Open = False

        Try

            ' The connection name "kokuho" is fixed, so every later SQL statement from this
            ' instance goes to that source.
            Call _database.Connect("kokuho")
            _isConnected = True
            Open = True

        Catch ex As Exception
            ' Prefixes the method name and keeps ex as InnerException, so the driver's original
            ' error and stack trace survive the rethrow.
            Throw New Exception("Open " & ex.Message, ex)
        End Try

    End Function
    ''' <summary>
    ''' データベース切断
    ''' </summary>
    Function Close() As Boolean

        ' As in Open, the result is either True or an exception.
        Close = False

        Try

            ' Disconnect runs before Dispose. If Disconnect throws, Dispose is skipped and
            ' _isConnected stays True.
            Call _database.Disconnect()
            ' This releases the single _database held by this instance, so it should be the last
            ' database call made through this object.
            Call _database.Dispose()
            _isConnected = False
            Close = True

        Catch ex As Exception
            Throw New Exception("Close " & ex.Message, ex)
        End Try

    End Function
    ''' <summary>
    ''' 算出表A00　削除
    ''' </summary>
    Public Function 算出表A00(Optional ByVal gDIV As Integer = 0) As Boolean

        ' Deletes 算出表A rows for the current prefecture code and insurer number. With gDIV left at
        ' 0, every division of that pair is removed; any other value removes only rows whose DIV
        ' equals it. For example, gDIV = 2 yields "where tb1.TCD = <code> and tb1.HCD = <number>
        ' and tb1.DIV = 2;". Rows with DIV 0 cannot be removed on their own, since 0 selects the
        ' all-divisions branch.
        Dim StrSql As String

        算出表A00 = False

        StrSql = " Delete From 算出表A as tb1 "

        If gDIV = 0 Then
            ' Both values are joined into the SQL text without quotes, so each must render as a
            ' plain numeric literal.
            StrSql &= " where tb1.TCD = " & PrefectureCode & " and tb1.HCD = " & InsurerNumber & ";"
        Else
            StrSql &= " where tb1.TCD = " & PrefectureCode & " and tb1.HCD = " & InsurerNumber & " and tb1.DIV = " & gDIV & ";"
        End If


        Try

            ' No row count is read, so a delete that matches nothing still returns True.
            Call _database.ExecuteSql(StrSql, -1)


            算出表A00 = True

        Catch ex As Exception
            Throw New Exception("算出表A00 " & ex.Message, ex)
        End Try

    End Function
    ''' <summary>
    ''' 算出表A01　追加
    ''' </summary>
    Public Function 算出表A01(ByVal gDIV As Integer) As Boolean

        ' Dr starts as Nothing so the Finally block can tell whether ExecuteSql2 ever handed back
        ' a reader.
        Dim Dr As OdbcDataReader = Nothing
        Dim StrSql As String
        Dim StrInsert As String

        算出表A01 = False

        ' Looks up the insurer master using the same prefecture code and insurer number that
        ' 算出表A00 uses. Each matching row becomes one insert below, and no match means no insert.
        StrSql = "select "
        StrSql &= " tb1.TCD as tb1_TCD"
        StrSql &= ",tb1.HCD as tb1_HCD"
        StrSql &= " from 保険者マスタ as tb1"
        StrSql += " where tb1.TCD = " & PrefectureCode.ToString & " and tb1.HCD = " & InsurerNumber.ToString & ";"

        Try

            ' The reader stays open for the whole loop, while each insert is sent through the same
            ' _database object.
            Dr = _database.ExecuteSql2(StrSql, -1)

            ' With no matching master row the loop is skipped and the method still returns True,
            ' leaving 算出表A with no row for this division.
            If Dr.HasRows Then

                Do While Dr.Read

                    ' The column list and the value list must stay in step. NENDO, TCD, HCD and
                    ' DIV come first, then each T column, in the same order, receives one literal
                    ' 0. Adding or removing a T column means adding or removing a matching value
                    ' line below.
                    StrInsert = "insert into 算出表A("
                    StrInsert &= "  NENDO"
                    StrInsert &= " ,TCD"
                    StrInsert &= " ,HCD"
                    StrInsert &= " ,DIV"
                    StrInsert &= " ,T11"
                    StrInsert &= " ,T12"
                    StrInsert &= " ,T13"
                    StrInsert &= " ,T14"
                    StrInsert &= " ,T15"
                    StrInsert &= " ,T21"
                    StrInsert &= " ,T22"
                    StrInsert &= " ,T23"
                    StrInsert &= " ,T24"
                    StrInsert &= " ,T25"
                    StrInsert &= " ,T31"
                    StrInsert &= " ,T32"
                    StrInsert &= " ,T33"
                    StrInsert &= " ,T34"
                    StrInsert &= " ,T35"
                    StrInsert &= " ,T41"
                    StrInsert &= " ,T42"
                    StrInsert &= " ,T43"
                    StrInsert &= " ,T44"
                    StrInsert &= " ,T45"
                    StrInsert &= " ,T51"
                    StrInsert &= " ,T52"
                    StrInsert &= " ,T53"
                    StrInsert &= " ,T54"
                    StrInsert &= " ,T55"
                    StrInsert &= " ,T61"
                    StrInsert &= " ,T62"
                    StrInsert &= " ,T63"
                    StrInsert &= " ,T64"
                    StrInsert &= " ,T65"
                    StrInsert &= " ,T71"
                    StrInsert &= " ,T72"
                    StrInsert &= " ,T73"
                    StrInsert &= " ,T74"
                    StrInsert &= " ,T75"
                    StrInsert &= " ,T81"
                    StrInsert &= " ,T82"
                    StrInsert &= " ,T83"
                    StrInsert &= " ,T84"
                    StrInsert &= " ,T85"
                    StrInsert &= " ,T91"
                    StrInsert &= " ,T92"
                    StrInsert &= " ,T93"
                    StrInsert &= " ,T94"
                    StrInsert &= " ,T95"
                    StrInsert &= " ,T101"
                    StrInsert &= " ,T102"
                    StrInsert &= " ,T103"
                    StrInsert &= " ,T104"
                    StrInsert &= " ,T105"
                    StrInsert &= " ,T111"
                    StrInsert &= " ,T112"
                    StrInsert &= " ,T113"
                    StrInsert &= " ,T114"
                    StrInsert &= " ,T115"
                    StrInsert &= " ,T211"
                    StrInsert &= " ,T212"
                    StrInsert &= " ,T213"
                    StrInsert &= " ,T214"
                    StrInsert &= " ,T221"
                    StrInsert &= " ,T222"
                    StrInsert &= " ,T223"
                    StrInsert &= " ,T224"
                    StrInsert &= " ,T231"
                    StrInsert &= " ,T232"
                    StrInsert &= " ,T233"
                    StrInsert &= " ,T234"
                    StrInsert &= " ,T241"
                    StrInsert &= " ,T242"
                    StrInsert &= " ,T243"
                    StrInsert &= " ,T244"
                    StrInsert &= " ,T251"
                    StrInsert &= " ,T252"
                    StrInsert &= " ,T253"
                    StrInsert &= " ,T254"
                    StrInsert &= " ,T261"
                    StrInsert &= " ,T262"
                    StrInsert &= " ,T263"
                    StrInsert &= " ,T264"
                    StrInsert &= " ,T271"
                    StrInsert &= " ,T272"
                    StrInsert &= " ,T273"
                    StrInsert &= " ,T274"
                    StrInsert &= " ,T281"
                    StrInsert &= " ,T282"
                    StrInsert &= " ,T283"
                    StrInsert &= " ,T284"
                    StrInsert &= " ,T291"
                    StrInsert &= " ,T292"
                    StrInsert &= " ,T293"
                    StrInsert &= " ,T294"
                    StrInsert &= " ,T301"
                    StrInsert &= " ,T302"
                    StrInsert &= " ,T303"
                    StrInsert &= " ,T304"
                    StrInsert &= " ,T311"
                    StrInsert &= " ,T312"
                    StrInsert &= " ,T313"
                    StrInsert &= " ,T314"
                    StrInsert &= " ,T411"
                    StrInsert &= " ,T412"
                    StrInsert &= " ,T413"
                    StrInsert &= " ,T414"
                    StrInsert &= " ,T415"
                    StrInsert &= " ,T511"
                    StrInsert &= " ,T512"
                    StrInsert &= " ,T513"
                    StrInsert &= " ,T514"
                    StrInsert &= " ,T515"
                    StrInsert &= " ,T611"
                    StrInsert &= " ,T612"
                    StrInsert &= " ,T613"
                    StrInsert &= " ,T614"
                    StrInsert &= " ,T621"
                    StrInsert &= " ,T622"
                    StrInsert &= " ,T623"
                    StrInsert &= " ,T624"
                    StrInsert &= " ,T631"
                    StrInsert &= " ,T632"
                    StrInsert &= " ,T633"
                    StrInsert &= " ,T634"
                    StrInsert &= " ,T641"
                    StrInsert &= " ,T642"
                    StrInsert &= " ,T643"
                    StrInsert &= " ,T644"
                    StrInsert &= " ,T651"
                    StrInsert &= " ,T652"
                    StrInsert &= " ,T653"
                    StrInsert &= " ,T654"
                    StrInsert &= " ,T661"
                    StrInsert &= " ,T662"
                    StrInsert &= " ,T663"
                    StrInsert &= " ,T664"
                    StrInsert &= " ,T671"
                    StrInsert &= " ,T672"
                    StrInsert &= " ,T673"
                    StrInsert &= " ,T674"
                    StrInsert &= " ,T681"
                    StrInsert &= " ,T682"
                    StrInsert &= " ,T683"
                    StrInsert &= " ,T684"
                    StrInsert &= " ,T691"
                    StrInsert &= " ,T692"
                    StrInsert &= " ,T693"
                    StrInsert &= " ,T694"
                    StrInsert &= ")"
                    StrInsert &= " values("
                    ' NENDO is the only quoted value and takes FiscalYear as text. TCD and HCD are
                    ' copied unquoted from the reader, and DIV is the gDIV argument.
                    StrInsert &= " '" & FiscalYear & "'"
                    StrInsert += "," & Dr.Item("tb1_TCD")
                    StrInsert += "," & Dr.Item("tb1_HCD")
                    StrInsert += "," & gDIV
                    ' One 0 per T column, from T11 through T694, so each new row starts with every
                    ' T value at zero.
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += "," & 0
                    StrInsert += ");"

                    ' The insert does not check whether the row already exists. Calling this twice
                    ' for the same DIV without 算出表A00(gDIV) in between sends the same key again.
                    _database.ExecuteSql(StrInsert, -1)

                Loop

            End If

            算出表A01 = True

        Catch ex As Exception
            ' A failure on any insert ends the loop. Rows inserted in earlier iterations are not
            ' removed here.
            Throw New Exception("算出表A01 " & ex.Message, ex)
        Finally
            ' Runs on success and failure alike, so the reader is released even when an insert
            ' throws. The Nothing check covers a failure inside ExecuteSql2 before Dr was
            ' assigned.
            If Dr IsNot Nothing Then
                Call Dr.Dispose()
            End If
        End Try
    End Function

End Class
