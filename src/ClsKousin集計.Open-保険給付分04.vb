''' <summary>
''' 更新集計
''' </summary>
Partial Public Class ClsKousin集計
    Public YearMonth As Date
    Public FiscalYear As Date
    Public Division As Integer

    Private _checkKey As String

    Dim _common As New ClsCommon
    Dim _database As New OdbcDatabase

    Dim _isConnected As Boolean = False

    ''' <summary>
    ''' Connects the shared database object to the ODBC source named kokuho and marks the instance
    ''' connected. Any failure is rethrown with an "Open " prefix and the original kept as inner
    ''' exception, so a caller never gets False back. Open has to succeed before any 保険給付分 method
    ''' runs, because they all send their SQL through _database.
    ''' </summary>
    Public Function Open() As Boolean
        Open = False
        Try
            Call _database.Connect("kokuho")
            _isConnected = True
            Open = True
        Catch ex As Exception
            Throw New Exception("Open " & ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Disconnects before disposing, then clears the connected flag. As with Open, an error is
    ''' rethrown with a "Close " prefix rather than reported through a False result.
    ''' </summary>
    Public Function Close() As Boolean
        Close = False
        Try
            Call _database.Disconnect()
            Call _database.Dispose()
            _isConnected = False
            Close = True
        Catch ex As Exception
            Throw New Exception("Close " & ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' 保険給付分00
    ''' </summary>
    ''' <param name="gS_TUKI">対象年月</param>
    ''' <param name="gE_TUKI">対象年月</param>
    Public Function 保険給付分00(ByVal gS_TUKI As String, ByVal gE_TUKI As String, ByVal gDIV As Integer, ByVal g内訳NM As String) As Boolean
        ' Declared outside the Try so the Finally block can dispose the reader whether the loop
        ' completes or throws.
        Dim dr As Odbc.OdbcDataReader = Nothing
        保険給付分00 = False
        Dim insSQL As String
        Dim strSQL As String
        ' Reads the six T281–T286 amounts from each 保険給付 row that matches the month range,
        ' division and the class's PrefectureNumber and InsurerNumber. Each matching row becomes
        ' one total line (breakdown code 0) in 分解ファイル.
        strSQL = "select "
        strSQL = strSQL & " tb1.NENDO as tb1_NENDO"
        strSQL = strSQL & ",tb1.TUKI as tb1_TUKI"
        strSQL = strSQL & ",tb1.TCD as tb1_TCD"
        strSQL = strSQL & ",tb1.HCD as tb1_HCD" '保険者番号
        strSQL = strSQL & ",tb1.T281 as tb1_T281"
        strSQL = strSQL & ",tb1.T282 as tb1_T282"
        strSQL = strSQL & ",tb1.T283 as tb1_T283"
        strSQL = strSQL & ",tb1.T284 as tb1_T284"
        strSQL = strSQL & ",tb1.T285 as tb1_T285"
        strSQL = strSQL & ",tb1.T286 as tb1_T286"
        strSQL = strSQL & " from 保険給付 as tb1"
        ' BETWEEN keeps both end months. Single quotes in the month strings are doubled so they
        ' stay inside the SQL literal. gDIV, PrefectureNumber and InsurerNumber are numbers, so
        ' they go in unquoted.
        strSQL = strSQL & "  where tb1.TUKI between '" & Replace(gS_TUKI, "'", "''") & "' and '" & Replace(gE_TUKI, "'", "''") & "'"
        strSQL = strSQL & " and tb1.TCD = " & PrefectureNumber.ToString()
        strSQL = strSQL & " and tb1.HCD = " & InsurerNumber.ToString()
        strSQL = strSQL & " and tb1.DIV = " & gDIV & ";"

        Try
            ' The reader stays open while the loop below runs a separate insert for each row it
            ' returns.
            dr = _database.ExecuteSql2(strSQL, -1)
            ' When no row matches, nothing is inserted and the method still returns True.
            If dr.HasRows Then
                ' There is one insert per source row. Nothing here checks whether 分解ファイル already
                ' holds lines for the same month and division, so calling twice adds the rows
                ' twice.
                While dr.Read()
                    insSQL = "insert into 分解ファイル("
                    insSQL = insSQL & "  NENDO" '年度
                    insSQL = insSQL & " ,TUKI" '対象年月
                    insSQL = insSQL & " ,TUKI_S" '対象年月
                    insSQL = insSQL & " ,TCD" '都道府県番号
                    insSQL = insSQL & " ,HCD" '保険者番号
                    insSQL = insSQL & " ,帳票CD" '帳票CD
                    insSQL = insSQL & " ,被保CD" '被保険者
                    insSQL = insSQL & " ,内訳CD" '内訳CD
                    insSQL = insSQL & " ,内訳NM" '内訳名
                    insSQL = insSQL & " ,事業NO" '事業NO
                    insSQL = insSQL & " ,事業CD"
                    insSQL = insSQL & " ,件数" '件数
                    insSQL = insSQL & " ,日数" '日数
                    insSQL = insSQL & " ,費用額"
                    insSQL = insSQL & " ,保険者負担" '保険者負担
                    insSQL = insSQL & " ,一部負担" '一部負担
                    insSQL = insSQL & " ,他法負担" '他法負担
                    insSQL = insSQL & ")"
                    insSQL = insSQL & " values("
                    ' NENDO and TUKI are copied as quoted text in whatever string form the &
                    ' operator gives the reader values.
                    insSQL = insSQL & " '" & dr.Item("tb1_NENDO") & "'" '年度
                    insSQL = insSQL & ",'" & dr.Item("tb1_TUKI") & "'" '対象年月
                    ' TUKI_S is the row's month moved back three months. July gives April of the
                    ' same year, and February gives November of the previous year. TUKI must be
                    ' readable as a date, or DateAdd throws and the Catch wraps the error. The
                    ' resulting Date becomes text in the current culture's date format.
                    insSQL = insSQL & ",'" & DateAdd("m", -3, dr.Item("tb1_TUKI")) & "'"
                    insSQL = insSQL & "," & dr.Item("tb1_TCD") '都道府県番号
                    insSQL = insSQL & "," & dr.Item("tb1_HCD") '保険者番号
                    ' The form code is fixed at 1, and 被保CD takes the caller's gDIV, so lines
                    ' built for different divisions stay apart in 分解ファイル.
                    insSQL = insSQL & "," & 1 '帳票番号
                    insSQL = insSQL & "," & gDIV '被保険者
                    insSQL = insSQL & "," & 0 '内訳コード
                    ' A non-empty g内訳NM replaces the default total label, with its quotes doubled.
                    ' An empty string falls back to the fixed label.
                    insSQL = insSQL & ",'" & If(g内訳NM <> "", Replace(g内訳NM, "'", "''"), "合　　　計") & "'" '内訳
                    insSQL = insSQL & "," & 0 '事業NO
                    insSQL = insSQL & "," & 0 '事業CD
                    ' Unlike the code 1–4 breakdowns, the total line copies all six source
                    ' amounts, including the three burden columns.
                    insSQL = insSQL & "," & dr.Item("tb1_T281") '件数
                    insSQL = insSQL & "," & dr.Item("tb1_T282") '日数
                    insSQL = insSQL & "," & dr.Item("tb1_T283") '費用額
                    insSQL = insSQL & "," & dr.Item("tb1_T284") '保険者負担
                    insSQL = insSQL & "," & dr.Item("tb1_T285") '一部負担
                    insSQL = insSQL & "," & dr.Item("tb1_T286") '他法負担
                    insSQL = insSQL & ");"
                    ' Each insert runs as soon as it is built, and no transaction wraps the loop.
                    ' If a later row fails, the rows already inserted stay in 分解ファイル.
                    Call _database.ExecuteSql(insSQL, -1)
                End While
            End If
            ' This is the only way the method returns. The False assigned at the start never
            ' reaches the caller, because every failure leaves through the Catch.
            Return True
        Catch ex As Exception
            ' Putting the method name before the message, with the original kept as inner
            ' exception, lets a caller that runs several of these steps see which one failed.
            Throw New Exception("保険給付分00 " & ex.Message, ex)
        Finally
            ' dr is still Nothing if ExecuteSql2 itself threw, hence the check before disposing.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' 保険給付分01
    ''' </summary>
    ''' <param name="gS_TUKI">対象年月</param>
    ''' <param name="gE_TUKI">対象年月</param>
    Public Function 保険給付分01(ByVal gS_TUKI As String, ByVal gE_TUKI As String, ByVal gDIV As Integer, ByVal g内訳NM As String) As Boolean
        ' The flow is the same as 保険給付分00: select, insert one line per row, then dispose the
        ' reader in Finally. Only the columns read, the breakdown code and the default label
        ' differ.
        Dim dr As Odbc.OdbcDataReader = Nothing
        保険給付分01 = False
        Dim insSQL As String
        Dim strSQL As String
        ' Only the three T11–T13 columns are read. They fill count, days and cost for breakdown
        ' code 1.
        strSQL = "select "
        strSQL = strSQL & " tb1.NENDO as tb1_NENDO"
        strSQL = strSQL & ",tb1.TUKI as tb1_TUKI"
        strSQL = strSQL & ",tb1.TCD as tb1_TCD"
        strSQL = strSQL & ",tb1.HCD as tb1_HCD" '保険者番号
        strSQL = strSQL & ",tb1.T11 as tb1_T11"
        strSQL = strSQL & ",tb1.T12 as tb1_T12"
        strSQL = strSQL & ",tb1.T13 as tb1_T13"
        strSQL = strSQL & " from 保険給付 as tb1"
        ' This is the same month, prefecture, insurer and division filter as the total line, so
        ' each breakdown line has a total line for the same month.
        strSQL = strSQL & "  where tb1.TUKI between '" & Replace(gS_TUKI, "'", "''") & "' and '" & Replace(gE_TUKI, "'", "''") & "'"
        strSQL = strSQL & " and tb1.TCD = " & PrefectureNumber.ToString()
        strSQL = strSQL & " and tb1.HCD = " & InsurerNumber.ToString()
        strSQL = strSQL & " and tb1.DIV = " & gDIV & ";"

        Try
            dr = _database.ExecuteSql2(strSQL, -1)
            If dr.HasRows Then
                While dr.Read()
                    insSQL = "insert into 分解ファイル("
                    insSQL = insSQL & "  NENDO" '年度
                    insSQL = insSQL & " ,TUKI" '対象年月
                    insSQL = insSQL & " ,TUKI_S" '対象年月
                    insSQL = insSQL & " ,TCD" '都道府県番号
                    insSQL = insSQL & " ,HCD" '保険者番号
                    insSQL = insSQL & " ,帳票CD" '帳票CD
                    insSQL = insSQL & " ,被保CD" '被保険者
                    insSQL = insSQL & " ,内訳CD" '内訳CD
                    insSQL = insSQL & " ,内訳NM" '内訳名
                    insSQL = insSQL & " ,事業NO"
                    insSQL = insSQL & " ,事業CD"
                    insSQL = insSQL & " ,件数" '件数
                    insSQL = insSQL & " ,日数" '日数
                    insSQL = insSQL & " ,費用額"
                    insSQL = insSQL & " ,保険者負担" '保険者負担
                    insSQL = insSQL & " ,一部負担" '一部負担
                    insSQL = insSQL & " ,他法負担" '他法負担
                    insSQL = insSQL & ")"
                    insSQL = insSQL & " values("
                    insSQL = insSQL & " '" & dr.Item("tb1_NENDO") & "'" '年度
                    insSQL = insSQL & ",'" & dr.Item("tb1_TUKI") & "'" '対象年月
                    ' This is the same three-month shift as the total line, so TUKI_S agrees
                    ' between the total and breakdown lines for one month.
                    insSQL = insSQL & ",'" & DateAdd("m", -3, dr.Item("tb1_TUKI")) & "'"
                    insSQL = insSQL & "," & dr.Item("tb1_TCD") '都道府県番号
                    insSQL = insSQL & "," & dr.Item("tb1_HCD") '保険者番号
                    insSQL = insSQL & "," & 1 '帳票番号
                    insSQL = insSQL & "," & gDIV '被保険者
                    ' Breakdown code 1. With an empty g内訳NM the fixed label for this breakdown is
                    ' stored.
                    insSQL = insSQL & "," & 1 '内訳コード
                    insSQL = insSQL & ",'" & If(g内訳NM <> "", Replace(g内訳NM, "'", "''"), "入院時食事療養費以外分　－　入院") & "'" '内訳
                    insSQL = insSQL & "," & 0 '事業NO
                    insSQL = insSQL & "," & 0 '事業CD
                    insSQL = insSQL & "," & dr.Item("tb1_T11") '件数
                    insSQL = insSQL & "," & dr.Item("tb1_T12") '日数
                    insSQL = insSQL & "," & dr.Item("tb1_T13") '費用額
                    ' The insurer, patient and other-law burden columns are always written as 0
                    ' here, because the source row supplies only count, days and cost for this
                    ' breakdown.
                    insSQL = insSQL & "," & 0 '保険者負担
                    insSQL = insSQL & "," & 0 '一部負担
                    insSQL = insSQL & "," & 0 '他法負担
                    insSQL = insSQL & ");"
                    ' As in the total step, each row is inserted immediately with no surrounding
                    ' transaction.
                    Call _database.ExecuteSql(insSQL, -1)
                End While
            End If
            Return True
        Catch ex As Exception
            ' The "保険給付分01 " prefix marks this breakdown as the failing step.
            Throw New Exception("保険給付分01 " & ex.Message, ex)
        Finally
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' 保険給付分02
    ''' </summary>
    ''' <param name="gS_TUKI">対象年月</param>
    ''' <param name="gE_TUKI">対象年月</param>
    Public Function 保険給付分02(ByVal gS_TUKI As String, ByVal gE_TUKI As String, ByVal gDIV As Integer, ByVal g内訳NM As String) As Boolean
        Dim dr As Odbc.OdbcDataReader = Nothing
        保険給付分02 = False
        Dim insSQL As String
        Dim strSQL As String
        ' This step reads T21–T23 and writes them under breakdown code 2. The query and insert
        ' otherwise match 保険給付分01.
        strSQL = "select "
        strSQL = strSQL & " tb1.NENDO as tb1_NENDO"
        strSQL = strSQL & ",tb1.TUKI as tb1_TUKI"
        strSQL = strSQL & ",tb1.TCD as tb1_TCD"
        strSQL = strSQL & ",tb1.HCD as tb1_HCD" '保険者番号
        strSQL = strSQL & ",tb1.T21 as tb1_T21"
        strSQL = strSQL & ",tb1.T22 as tb1_T22" '日数
        strSQL = strSQL & ",tb1.T23 as tb1_T23"
        strSQL = strSQL & " from 保険給付 as tb1"
        ' The month literals get the same quote doubling as in the other steps.
        strSQL = strSQL & "  where tb1.TUKI between '" & Replace(gS_TUKI, "'", "''") & "' and '" & Replace(gE_TUKI, "'", "''") & "'"
        strSQL = strSQL & " and tb1.TCD = " & PrefectureNumber.ToString()
        strSQL = strSQL & " and tb1.HCD = " & InsurerNumber.ToString()
        strSQL = strSQL & " and tb1.DIV = " & gDIV & ";"

        Try
            dr = _database.ExecuteSql2(strSQL, -1)
            If dr.HasRows Then
                While dr.Read()
                    insSQL = "insert into 分解ファイル("
                    insSQL = insSQL & "  NENDO" '年度
                    insSQL = insSQL & " ,TUKI" '対象年月
                    insSQL = insSQL & " ,TUKI_S" '対象年月
                    insSQL = insSQL & " ,TCD" '都道府県番号
                    insSQL = insSQL & " ,HCD" '保険者番号
                    insSQL = insSQL & " ,帳票CD" '帳票CD
                    insSQL = insSQL & " ,被保CD" '被保険者
                    insSQL = insSQL & " ,内訳CD" '内訳CD
                    insSQL = insSQL & " ,内訳NM" '内訳名
                    insSQL = insSQL & " ,事業NO" '事業NO
                    insSQL = insSQL & " ,事業CD"
                    insSQL = insSQL & " ,件数" '件数
                    insSQL = insSQL & " ,日数" '日数
                    insSQL = insSQL & " ,費用額"
                    insSQL = insSQL & " ,保険者負担" '保険者負担
                    insSQL = insSQL & " ,一部負担" '一部負担
                    insSQL = insSQL & " ,他法負担" '他法負担
                    insSQL = insSQL & ")"
                    insSQL = insSQL & " values("
                    insSQL = insSQL & " '" & dr.Item("tb1_NENDO") & "'" '年度
                    insSQL = insSQL & ",'" & dr.Item("tb1_TUKI") & "'" '対象年月
                    ' This is the same three-month shift used by every step, so TUKI_S lines up
                    ' across the total and the four breakdowns.
                    insSQL = insSQL & ",'" & DateAdd("m", -3, dr.Item("tb1_TUKI")) & "'"
                    insSQL = insSQL & "," & dr.Item("tb1_TCD") '都道府県番号
                    insSQL = insSQL & "," & dr.Item("tb1_HCD") '保険者番号
                    insSQL = insSQL & "," & 1 '帳票番号
                    insSQL = insSQL & "," & gDIV '被保険者
                    ' Breakdown code 2. Each of the four breakdown methods writes its own 内訳CD, 1
                    ' through 4, while the total line uses 0.
                    insSQL = insSQL & "," & 2 '内訳コード
                    ' An empty g内訳NM falls back to this breakdown's fixed label. Otherwise the
                    ' caller's label is stored with its quotes doubled.
                    insSQL = insSQL & ",'" & If(g内訳NM <> "", Replace(g内訳NM, "'", "''"), "入院時食事療養費以外分　－　入院外") & "'" '内訳
                    insSQL = insSQL & "," & 0 '事業NO
                    insSQL = insSQL & "," & 0 '事業CD
                    ' The source's count, days and cost map in that order to 件数, 日数 and 費用額.
                    insSQL = insSQL & "," & dr.Item("tb1_T21") '件数
                    insSQL = insSQL & "," & dr.Item("tb1_T22") '日数
                    insSQL = insSQL & "," & dr.Item("tb1_T23") '費用額
                    ' The burden columns are zero, as in every breakdown line.
                    insSQL = insSQL & "," & 0 '保険者負担
                    insSQL = insSQL & "," & 0 '一部負担
                    insSQL = insSQL & "," & 0 '他法負担
                    insSQL = insSQL & ");"
                    ' Inserts from this step are not undone if a later row throws.
                    Call _database.ExecuteSql(insSQL, -1)
                End While
            End If
            Return True
        Catch ex As Exception
            ' The "保険給付分02 " prefix marks this breakdown as the failing step.
            Throw New Exception("保険給付分02 " & ex.Message, ex)
        Finally
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' 保険給付分03
    ''' </summary>
    ''' <param name="gS_TUKI">対象年月</param>
    ''' <param name="gE_TUKI">対象年月</param>
    Public Function 保険給付分03(ByVal gS_TUKI As String, ByVal gE_TUKI As String, ByVal gDIV As Integer, ByVal g内訳NM As String) As Boolean
        Dim dr As Odbc.OdbcDataReader = Nothing
        保険給付分03 = False
        Dim insSQL As String
        Dim strSQL As String
        ' This step reads T31–T33 and writes them under breakdown code 3, using the same filter
        ' and insert layout as the other breakdowns.
        strSQL = "select "
        strSQL = strSQL & " tb1.NENDO as tb1_NENDO"
        strSQL = strSQL & ",tb1.TUKI as tb1_TUKI"
        strSQL = strSQL & ",tb1.TCD as tb1_TCD"
        strSQL = strSQL & ",tb1.HCD as tb1_HCD" '保険者番号
        strSQL = strSQL & ",tb1.T31 as tb1_T31"
        strSQL = strSQL & ",tb1.T32 as tb1_T32" '日数
        strSQL = strSQL & ",tb1.T33 as tb1_T33"
        strSQL = strSQL & " from 保険給付 as tb1"
        strSQL = strSQL & "  where tb1.TUKI between '" & Replace(gS_TUKI, "'", "''") & "' and '" & Replace(gE_TUKI, "'", "''") & "'"
        strSQL = strSQL & " and tb1.TCD = " & PrefectureNumber.ToString()
        strSQL = strSQL & " and tb1.HCD = " & InsurerNumber.ToString()
        strSQL = strSQL & " and tb1.DIV = " & gDIV & ";"

        Try
            dr = _database.ExecuteSql2(strSQL, -1)
            If dr.HasRows Then
                While dr.Read()
                    insSQL = "insert into 分解ファイル("
                    insSQL = insSQL & "  NENDO" '年度
                    insSQL = insSQL & " ,TUKI" '対象年月
                    insSQL = insSQL & " ,TUKI_S" '対象年月
                    insSQL = insSQL & " ,TCD" '都道府県番号
                    insSQL = insSQL & " ,HCD" '保険者番号
                    insSQL = insSQL & " ,帳票CD" '帳票CD
                    insSQL = insSQL & " ,被保CD" '被保険者
                    insSQL = insSQL & " ,内訳CD" '内訳CD
                    insSQL = insSQL & " ,内訳NM" '内訳名
                    insSQL = insSQL & " ,事業NO" '事業NO
                    insSQL = insSQL & " ,事業CD"
                    insSQL = insSQL & " ,件数" '件数
                    insSQL = insSQL & " ,日数" '日数
                    insSQL = insSQL & " ,費用額"
                    insSQL = insSQL & " ,保険者負担" '保険者負担
                    insSQL = insSQL & " ,一部負担" '一部負担
                    insSQL = insSQL & " ,他法負担" '他法負担
                    insSQL = insSQL & ")"
                    insSQL = insSQL & " values("
                    insSQL = insSQL & " '" & dr.Item("tb1_NENDO") & "'" '年度
                    insSQL = insSQL & ",'" & dr.Item("tb1_TUKI") & "'" '対象年月
                    insSQL = insSQL & ",'" & DateAdd("m", -3, dr.Item("tb1_TUKI")) & "'"
                    insSQL = insSQL & "," & dr.Item("tb1_TCD") '都道府県番号
                    insSQL = insSQL & "," & dr.Item("tb1_HCD") '保険者番号
                    insSQL = insSQL & "," & 1 '帳票番号
                    insSQL = insSQL & "," & gDIV '被保険者
                    ' Breakdown code 3. It is written alongside codes 0, 1, 2 and 4 for the same
                    ' month and division when all five steps run.
                    insSQL = insSQL & "," & 3 '内訳コード
                    ' The default label applies only when g内訳NM is an empty string.
                    insSQL = insSQL & ",'" & If(g内訳NM <> "", Replace(g内訳NM, "'", "''"), "入院時食事療養費以外分　－　歯科") & "'" '内訳
                    insSQL = insSQL & "," & 0 '事業NO
                    insSQL = insSQL & "," & 0 '事業CD
                    ' The T3x columns fill count, days and cost, and the three burden columns
                    ' below stay 0.
                    insSQL = insSQL & "," & dr.Item("tb1_T31") '件数
                    insSQL = insSQL & "," & dr.Item("tb1_T32") '日数
                    insSQL = insSQL & "," & dr.Item("tb1_T33") '費用額
                    insSQL = insSQL & "," & 0 '保険者負担
                    insSQL = insSQL & "," & 0 '一部負担
                    insSQL = insSQL & "," & 0 '他法負担
                    insSQL = insSQL & ");"
                    ' This insert runs at once, with no transaction shared with the earlier steps.
                    Call _database.ExecuteSql(insSQL, -1)
                End While
            End If
            Return True
        Catch ex As Exception
            ' The "保険給付分03 " prefix marks this breakdown as the failing step.
            Throw New Exception("保険給付分03 " & ex.Message, ex)
        Finally
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' 保険給付分04
    ''' </summary>
    ''' <param name="gS_TUKI">対象年月</param>
    ''' <param name="gE_TUKI">対象年月</param>
    Public Function 保険給付分04(ByVal gS_TUKI As String, ByVal gE_TUKI As String, ByVal gDIV As Integer, ByVal g内訳NM As String) As Boolean
        Dim dr As Odbc.OdbcDataReader = Nothing
        保険給付分04 = False
        Dim insSQL As String
        Dim strSQL As String
        ' This step reads T41–T43 and writes them under breakdown code 4, the last of the
        ' breakdown codes written by these methods.
        strSQL = "select "
        strSQL = strSQL & " tb1.NENDO as tb1_NENDO"
        strSQL = strSQL & ",tb1.TUKI as tb1_TUKI"
        strSQL = strSQL & ",tb1.TCD as tb1_TCD"
        strSQL = strSQL & ",tb1.HCD as tb1_HCD" '保険者番号
        strSQL = strSQL & ",tb1.T41 as tb1_T41"
        strSQL = strSQL & ",tb1.T42 as tb1_T42" '日数
        strSQL = strSQL & ",tb1.T43 as tb1_T43"
        strSQL = strSQL & " from 保険給付 as tb1"
        ' This is the same inclusive month range and quote doubling as the other four steps.
        strSQL = strSQL & "  where tb1.TUKI between '" & Replace(gS_TUKI, "'", "''") & "' and '" & Replace(gE_TUKI, "'", "''") & "'"
        strSQL = strSQL & " and tb1.TCD = " & PrefectureNumber.ToString()
        strSQL = strSQL & " and tb1.HCD = " & InsurerNumber.ToString()
        strSQL = strSQL & " and tb1.DIV = " & gDIV & ";"

        Try
            dr = _database.ExecuteSql2(strSQL, -1)
            If dr.HasRows Then
                While dr.Read()
                    insSQL = "insert into 分解ファイル("
                    insSQL = insSQL & "  NENDO" '年度
                    insSQL = insSQL & " ,TUKI" '対象年月
                    insSQL = insSQL & " ,TUKI_S" '対象年月
                    insSQL = insSQL & " ,TCD" '都道府県番号
                    insSQL = insSQL & " ,HCD" '保険者番号
                    insSQL = insSQL & " ,帳票CD" '帳票CD
                    insSQL = insSQL & " ,被保CD" '被保険者
                    insSQL = insSQL & " ,内訳CD" '内訳CD
                    insSQL = insSQL & " ,内訳NM" '内訳名
                    insSQL = insSQL & " ,事業NO" '事業NO
                    insSQL = insSQL & " ,事業CD"
                    insSQL = insSQL & " ,件数" '件数
                    insSQL = insSQL & " ,日数" '日数
                    insSQL = insSQL & " ,費用額"
                    insSQL = insSQL & " ,保険者負担" '保険者負担
                    insSQL = insSQL & " ,一部負担" '一部負担
                    insSQL = insSQL & " ,他法負担" '他法負担
                    insSQL = insSQL & ")"
                    insSQL = insSQL & " values("
                    insSQL = insSQL & " '" & dr.Item("tb1_NENDO") & "'" '年度
                    insSQL = insSQL & ",'" & dr.Item("tb1_TUKI") & "'" '対象年月
                    insSQL = insSQL & ",'" & DateAdd("m", -3, dr.Item("tb1_TUKI")) & "'"
                    insSQL = insSQL & "," & dr.Item("tb1_TCD") '都道府県番号
                    insSQL = insSQL & "," & dr.Item("tb1_HCD") '保険者番号
                    insSQL = insSQL & "," & 1 '帳票番号
                    insSQL = insSQL & "," & gDIV '被保険者
                    ' Breakdown code 4, with its own default label when g内訳NM is empty.
                    insSQL = insSQL & "," & 4 '内訳コード
                    insSQL = insSQL & ",'" & If(g内訳NM <> "", Replace(g内訳NM, "'", "''"), "入院時食事療養費以外分　－　調剤") & "'" '内訳
                    insSQL = insSQL & "," & 0 '事業NO
                    insSQL = insSQL & "," & 0 '事業CD
                    ' The T4x columns fill count, days and cost, and the three burden columns stay
                    ' 0.
                    insSQL = insSQL & "," & dr.Item("tb1_T41") '件数
                    insSQL = insSQL & "," & dr.Item("tb1_T42") '日数
                    insSQL = insSQL & "," & dr.Item("tb1_T43") '費用額
                    insSQL = insSQL & "," & 0 '保険者負担
                    insSQL = insSQL & "," & 0 '一部負担
                    insSQL = insSQL & "," & 0 '他法負担
                    insSQL = insSQL & ");"
                    ' None of the five steps shares a transaction. If this one fails, lines
                    ' already written by earlier steps remain in 分解ファイル.
                    Call _database.ExecuteSql(insSQL, -1)
                End While
            End If
            Return True
        Catch ex As Exception
            ' The "保険給付分04 " prefix marks this breakdown as the failing step.
            Throw New Exception("保険給付分04 " & ex.Message, ex)
        Finally
            ' The reader is closed whether the method returns or throws.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try
    End Function

End Class
