' Clears and re-seeds the 算出表C table for the current PrefectureCode and InsurerNumber, by building
' SQL text and running it through _database. 算出表C00 deletes existing rows, either for every DIV or
' for one DIV. 算出表C01 reads the matching 保険者マスタ rows and inserts a template row for each one, with
' all T columns set to zero. 算出表C01 never deletes anything, so the two are meant to be used in
' order: clear first, then seed. Both methods report a failure by throwing, not by returning
' False.
Option Strict Off
Imports System.Data.Odbc
Imports System.Math
Partial Public Class ClsKousin算出

#Region "算出表クリア処理00"
    ''' <summary>
    ''' Deletes rows of 算出表C that match the class-level PrefectureCode and InsurerNumber. With the
    ''' default gDIV of 0, every DIV is removed; any other value removes only rows with that DIV.
    ''' NENDO is not part of the filter, so rows for every fiscal year under this prefecture and
    ''' insurer are deleted. The method returns True after the delete runs and otherwise throws, so
    ''' callers never actually receive False.
    ''' </summary>
    Public Function 算出表C00(Optional ByVal gDIV As Integer = 0) As Boolean
        算出表C00 = False

        ' The values are joined straight into the SQL text with no quotes, so they are treated as
        ' numbers. For example, PrefectureCode 1, InsurerNumber 100 and gDIV 2 give "where tb1.TCD
        ' = 1 and tb1.HCD = 100 and tb1.DIV = 2;". With gDIV 0, the "and tb1.DIV" part is left
        ' out.
        Dim 台帳 As String = "  Delete From 算出表C as tb1 "
        'gDIV=0は全てクリア
        If gDIV = 0 Then
            台帳 = 台帳 & " where tb1.TCD = " & PrefectureCode & " and tb1.HCD = " & InsurerNumber & ";"
        Else
            台帳 = 台帳 & " where tb1.TCD = " & PrefectureCode & " and tb1.HCD = " & InsurerNumber & " and tb1.DIV = " & gDIV & ";"
        End If
        Try
            ' Deleting zero rows is not treated as an error, so clearing an already empty table
            ' still returns True.
            _database.ExecuteSql(台帳, -1)

            算出表C00 = True

        Catch ex As Exception
            ' The message is prefixed with the method name, and the original exception is kept as
            ' InnerException, so callers can see which step failed.
            Throw New Exception("算出表C00 " + ex.Message, ex)

        End Try

    End Function
#End Region

#Region "市町村ごとの雛形のレコードの作成"
    ''' <summary>
    ''' Creates one template row in 算出表C for each 保険者マスタ row whose TCD and HCD match PrefectureCode
    ''' and InsurerNumber. Each row is stamped with FiscalYear and gDIV, and every T column starts
    ''' at zero for later steps to fill in. Existing rows are not checked. Calling this twice with
    ''' the same gDIV, without running 算出表C00 first, inserts a second set of rows unless a table
    ''' constraint rejects them.
    ''' </summary>
    Public Function 算出表C01(ByVal gDIV As Integer) As Boolean
        ' The reader starts as Nothing so that the Finally block can tell whether ExecuteSql2 ever
        ' returned one, which it will not have if the query threw.
        Dim reader As OdbcDataReader = Nothing

        算出表C01 = False
        ' Only TCD and HCD are read from the master. They are aliased as tb1_TCD and tb1_HCD, and
        ' the insert below reads them back by those alias names.
        Dim 台帳 As String

        台帳 = "select "
        台帳 &= " tb1.TCD as tb1_TCD"
        台帳 &= ",tb1.HCD as tb1_HCD"

        台帳 &= " from 保険者マスタ as tb1"
        台帳 = 台帳 & " where tb1.TCD = " & PrefectureCode.ToString & " and tb1.HCD = " & InsurerNumber.ToString & ";"
        Try
            ' The reader stays open while each insert runs through _database.ExecuteSql inside the
            ' loop.
            reader = _database.ExecuteSql2(台帳, -1)

            ' When no master row matches, nothing is inserted and the method still returns True,
            ' so an empty result is not reported as an error.
            If reader.HasRows = True Then
                ' One insert statement is built and run per master row. A failure on any row
                ' throws, leaving the rows inserted before it in place.
                While reader.Read = True

                    ' The value list matches the column list by position. NENDO is first, then
                    ' TCD, HCD and DIV, then one zero for each T column in the same order. Adding
                    ' or removing a T column therefore needs a matching change to the zeros at the
                    ' same position, or the insert fails or fills the wrong column. FiscalYear is
                    ' the only value wrapped in single quotes. The master TCD and HCD are joined
                    ' in unquoted, and the file-level Option Strict Off lets those Object values
                    ' from the reader be concatenated directly.
                    Dim 台帳1 As String = "insert into 算出表C("
                    台帳1 &= "  NENDO"
                    台帳1 &= " ,TCD"
                    台帳1 &= " ,HCD"
                    台帳1 &= " ,DIV"
                    台帳1 &= " ,T11"
                    台帳1 &= " ,T12"
                    台帳1 &= " ,T13"
                    台帳1 &= " ,T14"
                    台帳1 &= " ,T15"
                    台帳1 &= " ,T21"
                    台帳1 &= " ,T22"
                    台帳1 &= " ,T23"
                    台帳1 &= " ,T24"
                    台帳1 &= " ,T25"
                    台帳1 &= " ,T31"
                    台帳1 &= " ,T32"
                    台帳1 &= " ,T33"
                    台帳1 &= " ,T34"
                    台帳1 &= " ,T35"
                    台帳1 &= " ,T41"
                    台帳1 &= " ,T42"
                    台帳1 &= " ,T43"
                    台帳1 &= " ,T44"
                    台帳1 &= " ,T45"
                    台帳1 &= " ,T51"
                    台帳1 &= " ,T52"
                    台帳1 &= " ,T53"
                    台帳1 &= " ,T54"
                    台帳1 &= " ,T55"
                    台帳1 &= " ,T61"
                    台帳1 &= " ,T62"
                    台帳1 &= " ,T63"
                    台帳1 &= " ,T64"
                    台帳1 &= " ,T65"
                    台帳1 &= " ,T71"
                    台帳1 &= " ,T72"
                    台帳1 &= " ,T73"
                    台帳1 &= " ,T74"
                    台帳1 &= " ,T75"
                    台帳1 &= " ,T81"
                    台帳1 &= " ,T82"
                    台帳1 &= " ,T83"
                    台帳1 &= " ,T84"
                    台帳1 &= " ,T85"
                    台帳1 &= " ,T91"
                    台帳1 &= " ,T92"
                    台帳1 &= " ,T93"
                    台帳1 &= " ,T94"
                    台帳1 &= " ,T95"
                    台帳1 &= " ,T101"
                    台帳1 &= " ,T102"
                    台帳1 &= " ,T103"
                    台帳1 &= " ,T104"
                    台帳1 &= " ,T105"
                    台帳1 &= " ,T111"
                    台帳1 &= " ,T112"
                    台帳1 &= " ,T113"
                    台帳1 &= " ,T114"
                    台帳1 &= " ,T115"
                    台帳1 &= " ,T211"
                    台帳1 &= " ,T212"
                    台帳1 &= " ,T213"
                    台帳1 &= " ,T214"
                    台帳1 &= " ,T221"
                    台帳1 &= " ,T222"
                    台帳1 &= " ,T223"
                    台帳1 &= " ,T224"
                    台帳1 &= " ,T231"
                    台帳1 &= " ,T232"
                    台帳1 &= " ,T233"
                    台帳1 &= " ,T234"
                    台帳1 &= " ,T241"
                    台帳1 &= " ,T242"
                    台帳1 &= " ,T243"
                    台帳1 &= " ,T244"
                    台帳1 &= " ,T251"
                    台帳1 &= " ,T252"
                    台帳1 &= " ,T253"
                    台帳1 &= " ,T254"
                    台帳1 &= " ,T261"
                    台帳1 &= " ,T262"
                    台帳1 &= " ,T263"
                    台帳1 &= " ,T264"
                    台帳1 &= " ,T271"
                    台帳1 &= " ,T272"
                    台帳1 &= " ,T273"
                    台帳1 &= " ,T274"
                    台帳1 &= " ,T281"
                    台帳1 &= " ,T282"
                    台帳1 &= " ,T283"
                    台帳1 &= " ,T284"
                    台帳1 &= " ,T291"
                    台帳1 &= " ,T292"
                    台帳1 &= " ,T293"
                    台帳1 &= " ,T294"
                    台帳1 &= " ,T301"
                    台帳1 &= " ,T302"
                    台帳1 &= " ,T303"
                    台帳1 &= " ,T304"
                    台帳1 &= " ,T311"
                    台帳1 &= " ,T312"
                    台帳1 &= " ,T313"
                    台帳1 &= " ,T314"
                    台帳1 &= " ,T411"
                    台帳1 &= " ,T412"
                    台帳1 &= " ,T413"
                    台帳1 &= " ,T414"
                    台帳1 &= " ,T415"
                    台帳1 &= " ,T511"
                    台帳1 &= " ,T512"
                    台帳1 &= " ,T513"
                    台帳1 &= " ,T514"
                    台帳1 &= " ,T515"
                    台帳1 &= " ,T611"
                    台帳1 &= " ,T612"
                    台帳1 &= " ,T613"
                    台帳1 &= " ,T614"
                    台帳1 &= " ,T621"
                    台帳1 &= " ,T622"
                    台帳1 &= " ,T623"
                    台帳1 &= " ,T624"
                    台帳1 &= " ,T631"
                    台帳1 &= " ,T632"
                    台帳1 &= " ,T633"
                    台帳1 &= " ,T634"
                    台帳1 &= " ,T641"
                    台帳1 &= " ,T642"
                    台帳1 &= " ,T643"
                    台帳1 &= " ,T644"
                    台帳1 &= " ,T651"
                    台帳1 &= " ,T652"
                    台帳1 &= " ,T653"
                    台帳1 &= " ,T654"
                    台帳1 &= " ,T661"
                    台帳1 &= " ,T662"
                    台帳1 &= " ,T663"
                    台帳1 &= " ,T664"
                    台帳1 &= " ,T671"
                    台帳1 &= " ,T672"
                    台帳1 &= " ,T673"
                    台帳1 &= " ,T674"
                    台帳1 &= " ,T681"
                    台帳1 &= " ,T682"
                    台帳1 &= " ,T683"
                    台帳1 &= " ,T684"
                    台帳1 &= " ,T691"
                    台帳1 &= " ,T692"
                    台帳1 &= " ,T693"
                    台帳1 &= " ,T694"
                    台帳1 &= ")"
                    台帳1 &= " values("
                    台帳1 &= " '" & FiscalYear & "'"
                    台帳1 += "," & reader("tb1_TCD")
                    台帳1 += "," & reader("tb1_HCD")
                    台帳1 &= "," & gDIV
                    台帳1 &= "," & 0     'T11
                    台帳1 &= "," & 0
                    台帳1 &= "," & 0
                    台帳1 &= "," & 0
                    台帳1 &= "," & 0     'T15
                    台帳1 &= "," & 0     'T21
                    台帳1 &= "," & 0
                    台帳1 &= "," & 0
                    台帳1 &= "," & 0
                    台帳1 &= "," & 0     'T25
                    台帳1 &= "," & 0     'T31
                    台帳1 &= "," & 0
                    台帳1 &= "," & 0
                    台帳1 &= "," & 0
                    台帳1 &= "," & 0     'T35
                    台帳1 &= "," & 0     'T41
                    台帳1 &= "," & 0
                    台帳1 &= "," & 0
                    台帳1 &= "," & 0
                    台帳1 &= "," & 0     'T45
                    台帳1 &= "," & 0     'T51
                    台帳1 &= "," & 0
                    台帳1 &= "," & 0
                    台帳1 &= "," & 0
                    台帳1 &= "," & 0     'T55
                    台帳1 &= "," & 0     'T61
                    台帳1 &= "," & 0
                    台帳1 &= "," & 0
                    台帳1 &= "," & 0
                    台帳1 &= "," & 0     'T65
                    台帳1 &= "," & 0     'T71
                    台帳1 &= "," & 0
                    台帳1 &= "," & 0
                    台帳1 &= "," & 0
                    台帳1 &= "," & 0     'T75
                    台帳1 &= "," & 0     'T81
                    台帳1 &= "," & 0
                    台帳1 &= "," & 0
                    台帳1 &= "," & 0
                    台帳1 &= "," & 0     'T85
                    台帳1 &= "," & 0     'T91
                    台帳1 &= "," & 0
                    台帳1 &= "," & 0
                    台帳1 &= "," & 0
                    台帳1 &= "," & 0     'T95
                    台帳1 &= "," & 0     'T101
                    台帳1 &= "," & 0
                    台帳1 &= "," & 0
                    台帳1 &= "," & 0
                    台帳1 &= "," & 0     'T105
                    台帳1 &= "," & 0     'T111
                    台帳1 &= "," & 0
                    台帳1 &= "," & 0
                    台帳1 &= "," & 0
                    台帳1 &= "," & 0     'T115
                    台帳1 &= "," & 0     'T211
                    台帳1 &= "," & 0
                    台帳1 &= "," & 0
                    台帳1 &= "," & 0     'T214
                    台帳1 &= "," & 0     'T221
                    台帳1 &= "," & 0
                    台帳1 &= "," & 0
                    台帳1 &= "," & 0     'T224
                    台帳1 &= "," & 0     'T231
                    台帳1 &= "," & 0
                    台帳1 &= "," & 0
                    台帳1 &= "," & 0     'T234
                    台帳1 &= "," & 0     'T241
                    台帳1 &= "," & 0
                    台帳1 &= "," & 0
                    台帳1 &= "," & 0     'T244
                    台帳1 &= "," & 0     'T251
                    台帳1 &= "," & 0
                    台帳1 &= "," & 0
                    台帳1 &= "," & 0     'T254
                    台帳1 &= "," & 0     'T261
                    台帳1 &= "," & 0
                    台帳1 &= "," & 0
                    台帳1 &= "," & 0     'T264
                    台帳1 &= "," & 0     'T271
                    台帳1 &= "," & 0
                    台帳1 &= "," & 0
                    台帳1 &= "," & 0     'T274
                    台帳1 &= "," & 0     'T281
                    台帳1 &= "," & 0
                    台帳1 &= "," & 0
                    台帳1 &= "," & 0     'T284
                    台帳1 &= "," & 0     'T291
                    台帳1 &= "," & 0
                    台帳1 &= "," & 0
                    台帳1 &= "," & 0     'T294
                    台帳1 &= "," & 0     'T301
                    台帳1 &= "," & 0
                    台帳1 &= "," & 0
                    台帳1 &= "," & 0     'T304
                    台帳1 &= "," & 0     'T311
                    台帳1 &= "," & 0
                    台帳1 &= "," & 0
                    台帳1 &= "," & 0     'T314
                    台帳1 &= "," & 0     'T411
                    台帳1 &= "," & 0
                    台帳1 &= "," & 0
                    台帳1 &= "," & 0
                    台帳1 &= "," & 0     'T415
                    台帳1 &= "," & 0     'T511
                    台帳1 &= "," & 0
                    台帳1 &= "," & 0
                    台帳1 &= "," & 0
                    台帳1 &= "," & 0     'T515
                    台帳1 &= "," & 0     'T611
                    台帳1 &= "," & 0
                    台帳1 &= "," & 0
                    台帳1 &= "," & 0     'T614
                    台帳1 &= "," & 0     'T621
                    台帳1 &= "," & 0
                    台帳1 &= "," & 0
                    台帳1 &= "," & 0     'T624
                    台帳1 &= "," & 0     'T631
                    台帳1 &= "," & 0
                    台帳1 &= "," & 0
                    台帳1 &= "," & 0     'T634
                    台帳1 &= "," & 0     'T641
                    台帳1 &= "," & 0
                    台帳1 &= "," & 0
                    台帳1 &= "," & 0     'T644
                    台帳1 &= "," & 0     'T651
                    台帳1 &= "," & 0
                    台帳1 &= "," & 0
                    台帳1 &= "," & 0     'T654
                    台帳1 &= "," & 0     'T661
                    台帳1 &= "," & 0
                    台帳1 &= "," & 0
                    台帳1 &= "," & 0     'T664
                    台帳1 &= "," & 0     'T671
                    台帳1 &= "," & 0
                    台帳1 &= "," & 0
                    台帳1 &= "," & 0     'T674
                    台帳1 &= "," & 0     'T681
                    台帳1 &= "," & 0
                    台帳1 &= "," & 0
                    台帳1 &= "," & 0     'T684
                    台帳1 &= "," & 0     'T691
                    台帳1 &= "," & 0
                    台帳1 &= "," & 0
                    台帳1 &= "," & 0     'T694
                    台帳1 &= ");"

                    ' Each template row is written immediately as it is built, rather than being
                    ' collected and written at the end.
                    _database.ExecuteSql(台帳1, -1)
                End While
            End If

            算出表C01 = True

        Catch ex As Exception
            ' As in 算出表C00, the exception is rethrown with the method name as a prefix, so a False
            ' result is never returned to the caller.
            Throw New Exception("算出表C01 " + ex.Message, ex)

        Finally
            ' Disposing the reader in Finally releases it both after a normal finish and after an
            ' exception from the query or from any insert.
            If reader IsNot Nothing Then reader.Dispose()

        End Try

    End Function
#End Region

End Class
