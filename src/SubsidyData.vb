Imports System.Data.Odbc
''' <summary>
''' Maintains per-prefecture, per-insurer subsidy settings and clears period data, all through the
''' one connection held in db. A caller sets PrefectureNumber and InsurerNumber, plus FiscalYear
''' where it is used. It then opens the connection (Open, or the constructor that takes a caller's
''' OdbcDatabase) before any other call and ends with Close. 事業登録前 seeds 地単事業名 and 基本設定前 copies
''' those rows into 地単事業設定 for FiscalYear; 基本DT更新 then carries prior-year values forward, and 変更率更新
''' and 実績率更新 derive 小CD codes from 給付割合 rates. The bulk methods read single values through Refer,
''' Refer2 and GetValue on the same connection; Refer3 and Last instead connect their own
''' OdbcDatabase with "kokuho".
''' </summary>
Public Class SubsidyData
    ''' <summary>
    ''' Written into every query below as the TCD filter or TCD column value, so it must be set
    ''' before any seeding, update or delete call.
    ''' </summary>
    Public PrefectureNumber As Integer
    ''' <summary>
    ''' Written into every query below as the HCD filter or HCD column value, alongside
    ''' PrefectureNumber.
    ''' </summary>
    Public InsurerNumber As Integer
    Public YearMonth As Date
    ''' <summary>
    ''' Used as the NENDO value by 基本設定前, both in its existence check and in its inserts. It is
    ''' turned into text by implicit conversion, so that text must match how NENDO is stored.
    ''' </summary>
    Public FiscalYear As Date
    Public Division As Integer
    Public g削除年度 As Date

    Private gchkkey As String

    Private cm As New ClsCommon()

    ''' <summary>
    ''' Declared without a type, so every call on it is late-bound and resolves against whichever
    ''' object the constructor or Open assigned.
    ''' </summary>
    Private db
    'バックアップ中フラグ
    Public gBack As Boolean = False

    ''' <summary>
    ''' Set to True wherever a connection is obtained (shared in the constructor, or connected in
    ''' Open) and reset to False by Close.
    ''' </summary>
    Private ConFlg As Boolean = False

    ''' <summary>
    ''' Leaves db unassigned, so Open must run before any query method; until then every call on db
    ''' meets Nothing and throws.
    ''' </summary>
    Public Sub New()
    End Sub

    Public Sub New(_db As OdbcDatabase)
        ' A non-null _db is used as is, so this instance and the caller work on the same object.
        ' Close here would then disconnect the caller's connection as well. With Nothing the
        ' instance builds and connects its own through Open.
        If Not _db Is Nothing Then
            '共有するIFを得る
            db = _db

            '接続フラグ
            ConFlg = True
        Else
            '今まで通りとする
            Call Open()
        End If
    End Sub

    'DBオープン override
    Public Function Open() As Boolean
        ' The wrapper type is fixed by gBack at this moment; changing gBack later does not switch
        ' an object that is already connected.
        If gBack = True Then
            db = New OdbcDatabase2()
        Else
            db = New OdbcDatabase()
        End If
        ' Only ever returned as True. A failed Connect throws, and the catch below rethrows it
        ' with an "Open " prefix and the original as the inner exception.
        Dim ret As Boolean = False

        Try
            ' Connect is given no argument here, unlike the overload below, which passes a data
            ' source name.
            db.Connect()
            '接続フラグ
            ConFlg = True
            ret = True
        Catch ex As Exception
            'エラーが起きた場合の処理
            '呼び出し﨟にエラーを渡す
            Throw New Exception("Open " + ex.Message, ex)
        Finally
            '最後に必ず行う処理
        End Try

        Return ret
    End Function


    'DBオープン override
    Public Function Open(pDsn As String) As Boolean
        ' Same sequence as the parameterless Open: pick the wrapper by gBack, connect, flag it,
        ' and throw on failure. The only difference is that pDsn is handed to Connect.
        If gBack = True Then
            db = New OdbcDatabase2()
        Else
            db = New OdbcDatabase()
        End If
        Dim ret As Boolean = False

        Try
            db.Connect(pDsn)
            '接続フラグ
            ConFlg = True
            ' Reached only after Connect has returned without an exception.
            ret = True
        Catch ex As Exception
            'エラーが起きた場合の処理
            '呼び出し﨟にエラーを渡す
            Throw New Exception("Open " + ex.Message, ex)
        Finally
            '最後に必ず行う処理
        End Try

        Return ret
    End Function

    'DBクローズ
    Public Function Close() As Boolean
        ' Like Open, this never returns False to the caller: either every step succeeds or the
        ' wrapped exception propagates.
        Close = False

        Try
            ' Disconnect runs for every wrapper type. Dispose follows only when gBack is False, so
            ' with gBack True the same object stays assigned to db, disconnected but not disposed.
            db.Disconnect()
            If gBack = False Then
                db.Dispose()
            End If
            '接続フラグ
            ConFlg = False

            Close = True
        Catch ex As Exception
            'エラーが起きた場合の処理
            '呼び出し元にエラーを渡す
            Throw New Exception("Close " + ex.Message, ex)
        Finally
            '最後に必ず行う処理
        End Try

    End Function

    '********************************************************************************
    '事業登録前
    '
    'パラメタ  : なし
    '戻り値    : True=OK,False=NG
    '********************************************************************************
    Public Function 事業登録前() As Boolean
        ' Seeds 地単事業名 for the current TCD and HCD with one row per NO taken from 番号表. The CD and
        ' 事業名 values are looked up in 事業M by that NO.
        Dim myRecordset As OdbcDataReader = Nothing
        Dim SQL As String = ""
        事業登録前 = False

        ' The NOT EXISTS subquery is not correlated with tb1, so it acts as all-or-nothing. If
        ' 地単事業名 already has any row for this HCD and TCD, no NO is selected and nothing is
        ' inserted. With none, NO 1 to 9 are returned in ascending order and nine rows are
        ' inserted.
        SQL = "select "
        SQL += " tb1.NO as tb1_NO"
        SQL += " from 番号表 as tb1"
        SQL += " where tb1.NO between 1 and 9 and NOT EXISTS(SELECT HCD FROM 地単事業名 WHERE HCD = " & CStr(InsurerNumber) & " And TCD = " & CStr(PrefectureNumber) & ")"
        SQL += " order by tb1.NO asc;"

        Try

            ' The inserts and the Refer and Refer2 lookups below all run on db while this reader
            ' is still open over the selection.
            myRecordset = db.ExecuteSql2(SQL)
            Dim pSql As String
            ' An empty selection (already seeded, or 番号表 lacks 1 to 9) skips the loop and still
            ' returns True.
            If myRecordset.HasRows = True Then
                Do Until myRecordset.Read <> True
                    pSql = "insert into 地単事業名("
                    pSql += "  TCD"
                    pSql += " ,HCD"
                    pSql += " ,NO"
                    pSql += " ,CD"
                    pSql += " ,事業名"
                    pSql += ")"
                    pSql += " values("
                    pSql += " " & CStr(PrefectureNumber)
                    pSql += "," & CStr(InsurerNumber)
                    ' NO is written unquoted as a number into the insert, while the lookups below
                    ' compare 事業M.NO against it as a quoted literal.
                    pSql &= "," & myRecordset("tb1_NO")
                    ' Refer2 yields 0 when 事業M has no row for this NO or its CD is null, so CD is
                    ' then inserted as 0 rather than failing.
                    pSql += "," & Refer2("事業M", "CD", "NO = '" & myRecordset("tb1_NO") & "'")
                    ' Refer returns an empty string when 事業M has no row, or "0" if the schema
                    ' reports 事業名 as non-text. Single quotes are doubled so a name containing one
                    ' stays a single SQL literal.
                    pSql += ",'" & Replace(Refer("事業M", "事業名", "NO = '" & myRecordset("tb1_NO") & "'"), "'", "''") & "'"
                    pSql += ");"

                    ' Each row is inserted by its own statement, so a failure partway leaves the
                    ' rows already inserted in place when the exception propagates.
                    db.ExecuteSql(pSql)
                Loop
            End If

            事業登録前 = True

        Catch ex As Exception
            'エラーが起きた場合の処理
            '呼び出し元にエラーを渡す
            Throw New Exception("事業登録前 " + ex.Message, ex)
        Finally
            '最後に必ず行う処理
            If myRecordset IsNot Nothing Then myRecordset.Dispose()
        End Try

    End Function
    '********************************************************************************
    '基本設定前
    '
    'パラメタ  : なし
    '戻り値    : True=OK,False=NG
    '********************************************************************************
    Public Function 基本設定前() As Boolean
        ' Copies every 地単事業名 row of the current TCD and HCD into 地単事業設定 for FiscalYear, with
        ' counts, rates and codes at their initial values.
        Dim myRecordset As OdbcDataReader = Nothing
        Dim SQL As String = ""
        基本設定前 = False

        SQL = "select "
        SQL += " tb1.TCD as tb1_TCD"
        SQL += ",tb1.HCD as tb1_HCD"
        SQL += ",tb1.NO as tb1_NO"
        SQL += ",tb1.CD as tb1_CD"
        SQL += ",tb1.事業名 as tb1_事業名"
        SQL += " from 地単事業名 as tb1"
        ' The guard is again uncorrelated and all-or-nothing. If 地単事業設定 holds even one row for
        ' FiscalYear, TCD and HCD, nothing is copied, so a second call adds no duplicates but also
        ' does not fill in missing NO values.
        SQL += " where tb1.TCD = " & CStr(PrefectureNumber) & " and tb1.HCD = " & CStr(InsurerNumber) & " and NOT EXISTS(SELECT NENDO FROM 地単事業設定 WHERE NENDO = '" & FiscalYear & "' And TCD = " & CStr(PrefectureNumber) & " And HCD = " & CStr(InsurerNumber) & ")"
        SQL += " order by tb1.NO asc;"

        Try

            ' Rows come back ordered by NO, and one insert is executed per row while the reader
            ' stays open.
            myRecordset = db.ExecuteSql2(SQL)

            Dim pSql As String
            If myRecordset.HasRows = True Then
                Do Until myRecordset.Read <> True
                    pSql = "insert into 地単事業設定("
                    pSql += "  TCD"
                    pSql += " ,HCD"
                    pSql += " ,NENDO"
                    pSql += " ,NO"
                    pSql += " ,CD"
                    pSql += " ,事業名"
                    pSql += " ,一般被保険者数"
                    pSql += " ,地単被保険者数01"
                    pSql += " ,地単被保険者数02"
                    pSql += " ,地単被保険者数03"
                    pSql += " ,地単被保険者数04"
                    pSql += " ,地単被保険者数05"
                    pSql += " ,地単給付割合"
                    pSql += " ,変更申請_大CD"
                    pSql += " ,変更申請_中CD"
                    pSql += " ,変更申請_小CD01"
                    pSql += " ,変更申請_小CD02"
                    pSql += " ,変更申請_小CD03"
                    pSql += " ,変更申請_小CD04"
                    pSql += " ,変更申請_小CD05"
                    pSql += " ,変更申請_小CD06"
                    pSql += " ,変更申請_小CD07"
                    pSql += " ,変更申請_小CD08"
                    pSql += " ,変更申請_小CD09"
                    pSql += " ,変更申請_小CD10"
                    pSql += " ,実績報告_大CD"
                    pSql += " ,実績報告_中CD"
                    pSql += " ,実績報告_小CD01"
                    pSql += " ,実績報告_小CD02"
                    pSql += " ,実績報告_小CD03"
                    pSql += " ,実績報告_小CD04"
                    pSql += " ,実績報告_小CD05"
                    pSql += " ,実績報告_小CD06"
                    pSql += " ,実績報告_小CD07"
                    pSql += " ,実績報告_小CD08"
                    pSql += " ,実績報告_小CD09"
                    pSql += " ,実績報告_小CD10"
                    pSql += " ,現物償還区分"
                    pSql += " ,該当１号２号区分"
                    pSql += " ,給付割合01"
                    pSql += " ,給付割合02"
                    pSql += " ,給付割合03"
                    pSql += " ,給付割合04"
                    pSql += " ,給付割合05"
                    pSql += ")"
                    pSql += " values("
                    ' TCD, HCD, NO and CD come straight from the source row. NENDO is
                    ' CStr(FiscalYear), the same text form used in the guard above.
                    pSql &= " " & myRecordset("tb1_TCD")
                    pSql &= "," & myRecordset("tb1_HCD")
                    pSql += ",'" & CStr(FiscalYear) & "'"
                    pSql &= "," & myRecordset("tb1_NO")
                    pSql &= "," & myRecordset("tb1_CD")
                    ' ToString turns a DBNull 事業名 into an empty string before quote doubling, so a
                    ' missing name is inserted as ''.
                    pSql &= ",'" & Replace(myRecordset("tb1_事業名").ToString(), "'", "''") & "'"
                    ' Counts and 地単給付割合 start at 0. The insert lists only 地単被保険者数01 to 05 and
                    ' 給付割合01 to 05, so columns 06 to 10 take whatever the table supplies.
                    pSql += "," & CStr(0) '一般被保険者数"
                    pSql += "," & CStr(0) '地単被保険者数01"
                    pSql += "," & CStr(0) '地単被保険者数02"
                    pSql += "," & CStr(0) '地単被保険者数03"
                    pSql += "," & CStr(0) '地単被保険者数04"
                    pSql += "," & CStr(0) '地単被保険者数05"
                    pSql += "," & CStr(0) '地単給付割合"
                    ' All 変更申請 and 実績報告 code columns start as empty strings. 変更率更新, 実績率更新 and
                    ' 基本DT更新 fill them in later.
                    pSql += ",''" '変更申請_大CD"
                    pSql += ",''" '変更申請_中CD"
                    pSql += ",''" '変更申請_小CD01"
                    pSql += ",''" '変更申請_小CD02"
                    pSql += ",''" '変更申請_小CD03"
                    pSql += ",''" '変更申請_小CD04"
                    pSql += ",''" '変更申請_小CD05"
                    pSql += ",''" '変更申請_小CD06"
                    pSql += ",''" '変更申請_小CD07"
                    pSql += ",''" '変更申請_小CD08"
                    pSql += ",''" '変更申請_小CD09"
                    pSql += ",''" '変更申請_小CD10"
                    pSql += ",''" '実績報告_大CD"
                    pSql += ",''" '実績報告_中CD"
                    pSql += ",''" '実績報告_小CD01"
                    pSql += ",''" '実績報告_小CD02"
                    pSql += ",''" '実績報告_小CD03"
                    pSql += ",''" '実績報告_小CD04"
                    pSql += ",''" '実績報告_小CD05"
                    pSql += ",''" '実績報告_小CD06"
                    pSql += ",''" '実績報告_小CD07"
                    pSql += ",''" '実績報告_小CD08"
                    pSql += ",''" '実績報告_小CD09"
                    pSql += ",''" '実績報告_小CD10"
                    ' 現物償還区分, 該当１号２号区分 and the five rates start at 0. While 給付割合 is 0, the
                    ' rate-to-code methods leave the matching 小CD empty.
                    pSql += "," & CStr(0) '現物償還区分
                    pSql += "," & CStr(0) '該当１号２号区分
                    pSql += "," & CStr(0) '給付割合01
                    pSql += "," & CStr(0) '給付割合02
                    pSql += "," & CStr(0) '給付割合03
                    pSql += "," & CStr(0) '給付割合04
                    pSql += "," & CStr(0) '給付割合05
                    pSql += ");"

                    db.ExecuteSql(pSql)
                Loop
            End If

            基本設定前 = True

        Catch ex As Exception
            'エラーが起きた場合の処理
            '呼び出し元にエラーを渡す
            Throw New Exception("基本設定前 " + ex.Message, ex)
        Finally
            '最後に必ず行う処理
            If myRecordset IsNot Nothing Then myRecordset.Dispose()
        End Try

    End Function

    '********************************************************************************
    '変更率更新
    '
    '戻り値    : True=OK,False=NG
    '********************************************************************************
    Public Function 変更率更新(gNENDO1 As String, gTCD1 As Integer, gHCD1 As Integer) As Boolean
        ' Recomputes 変更申請_小CD01 to 04 for every 地単事業設定 row of the given year, TCD and HCD from the
        ' row's 給付割合 values and its 変更申請_大CD.
        Dim myRecordset As OdbcDataReader = Nothing
        Dim SQL As String = ""
        変更率更新 = False

        ' gNENDO1 is the only string argument and has its quotes doubled. gTCD1 and gHCD1 are
        ' integers written in directly.
        SQL = "select "
        SQL += " tb1.NENDO as tb1_NENDO"
        SQL += ",tb1.TCD as tb1_TCD"
        SQL += ",tb1.HCD as tb1_HCD"
        SQL += ",tb1.NO as tb1_NO"
        SQL += ",tb1.CD as tb1_CD"
        SQL += ",tb1.変更申請_大CD  as tb1_変更申請_大CD"
        SQL += ",tb1.給付割合01 as tb1_給付割合01"
        SQL += ",tb1.給付割合02 as tb1_給付割合02"
        SQL += ",tb1.給付割合03 as tb1_給付割合03"
        SQL += ",tb1.給付割合04 as tb1_給付割合04"
        SQL += ",tb1.給付割合05 as tb1_給付割合05"
        SQL += ",tb1.給付割合06 as tb1_給付割合06"
        SQL += ",tb1.給付割合07 as tb1_給付割合07"
        SQL += ",tb1.給付割合08 as tb1_給付割合08"
        SQL += ",tb1.給付割合09 as tb1_給付割合09"
        SQL += ",tb1.給付割合10 as tb1_給付割合10"
        SQL += " from 地単事業設定 as tb1"
        SQL += "  where tb1.NENDO = '" & Replace(gNENDO1, "'", "''") & "' and tb1.TCD = " & CStr(gTCD1) & " and tb1.HCD = " & CStr(gHCD1)
        SQL += ";"

        Try


            myRecordset = db.ExecuteSql2(SQL)
            Dim pSql As String
            Dim pDai As String

            ' No matching rows means no updates, and the method still returns True.
            If myRecordset.HasRows = True Then
                '更新
                Do Until myRecordset.Read <> True
                    '変更申請の大CD
                    If IsDBNull(myRecordset("tb1_変更申請_大CD")) Then
                        pDai = ""
                    Else
                        pDai = CStr(myRecordset("tb1_変更申請_大CD"))
                    End If

                    ' Only 給付割合01, 03, 04 and 05 feed codes, in that order into 小CD01 to 04; the
                    ' other selected rates do not take part. Each row gets one UPDATE setting all
                    ' four columns.
                    pSql = "UPDATE 地単事業設定 SET "
                    '01　10割
                    If myRecordset("tb1_給付割合01") = 0 Or Trim(pDai) = "" Then
                        pSql += " 変更申請_小CD01 = ''"
                    Else
                        ' The rate is matched exactly against 10 down to 7 in steps of 0.5, so 10
                        ' gives '01', 8.5 gives '04' and 7 gives '07'. Any value between or
                        ' outside the steps, such as 8.2, falls to Case Else and clears the code.
                        Select Case myRecordset("tb1_給付割合01")
                            Case 10
                                pSql += " 変更申請_小CD01 = '01'"
                            Case 9.5
                                pSql += " 変更申請_小CD01 = '02'"
                            Case 9
                                pSql += " 変更申請_小CD01 = '03'"
                            Case 8.5
                                pSql += " 変更申請_小CD01 = '04'"
                            Case 8
                                pSql += " 変更申請_小CD01 = '05'"
                            Case 7.5
                                pSql += " 変更申請_小CD01 = '06'"
                            Case 7
                                pSql += " 変更申請_小CD01 = '07'"
                            Case Else
                                pSql += " 変更申請_小CD01 = ''"
                        End Select
                    End If

                    '03　10割
                    If myRecordset("tb1_給付割合03") = 0 Or Trim(pDai) = "" Then
                        pSql += ",変更申請_小CD02 = ''"
                    Else
                        Select Case myRecordset("tb1_給付割合03")
                            Case 10
                                pSql += ",変更申請_小CD02 = '30'"
                            Case 9.5
                                pSql += ",変更申請_小CD02 = '31'"
                            Case 9
                                pSql += ",変更申請_小CD02 = '32'"
                            Case 8.5
                                pSql += ",変更申請_小CD02 = '33'"
                            Case 8
                                pSql += ",変更申請_小CD02 = '34'"
                            Case Else
                                pSql += ",変更申請_小CD02 = ''"
                        End Select
                    End If

                    '04　10割
                    If myRecordset("tb1_給付割合04") = 0 Or Trim(pDai) = "" Then
                        pSql += ",変更申請_小CD03 = ''"
                    Else
                        Select Case myRecordset("tb1_給付割合04")
                            Case 10
                                pSql += ",変更申請_小CD03 = '19'"
                            Case 9.5
                                pSql += ",変更申請_小CD03 = '20'"
                            Case 9
                                pSql += ",変更申請_小CD03 = '21'"
                            Case 8.5
                                pSql += ",変更申請_小CD03 = '22'"
                            Case 8
                                pSql += ",変更申請_小CD03 = '23'"
                            Case 7.5
                                pSql += ",変更申請_小CD03 = '24'"
                            Case 7
                                pSql += ",変更申請_小CD03 = '25'"
                            Case Else
                                pSql += ",変更申請_小CD03 = ''"
                        End Select
                    End If

                    '05　10割
                    If myRecordset("tb1_給付割合05") = 0 Or Trim(pDai) = "" Then
                        pSql += ",変更申請_小CD04 = ''"
                    Else
                        Select Case myRecordset("tb1_給付割合05")
                            Case 10
                                pSql += ",変更申請_小CD04 = '11'"
                            Case 9.5
                                pSql += ",変更申請_小CD04 = '12'"
                            Case 9
                                pSql += ",変更申請_小CD04 = '13'"
                            Case 8.5
                                pSql += ",変更申請_小CD04 = '14'"
                            Case 8
                                pSql += ",変更申請_小CD04 = '15'"
                            Case Else
                                pSql += ",変更申請_小CD04 = ''"
                        End Select
                    End If


                    ' The WHERE uses the full key read from this very row (NENDO, TCD, HCD, NO,
                    ' CD), so each UPDATE touches the row it was built from and no other.
                    pSql &= " where NENDO = '" & myRecordset("tb1_NENDO") & "' and TCD = " & myRecordset("tb1_TCD") & " and HCD = " & myRecordset("tb1_HCD") & " and NO = " & myRecordset("tb1_NO") & " and CD = " & myRecordset("tb1_CD")
                    pSql += ";"

                    db.ExecuteSql(pSql)
                Loop
            End If

            変更率更新 = True

        Catch ex As Exception
            'エラーが起きた場合の処理
            '呼び出し元にエラーを渡す
            Throw New Exception("変更率更新 " + ex.Message, ex)

        Finally
            '最後に必ず行う処理
            If myRecordset IsNot Nothing Then myRecordset.Dispose()
        End Try

    End Function

    '********************************************************************************
    '実績率更新
    '
    '戻り値    : True=OK,False=NG
    '********************************************************************************
    Public Function 実績率更新(gNENDO1 As String, gTCD1 As Integer, gHCD1 As Integer) As Boolean
        ' Same procedure as 変更率更新, but it reads 実績報告_大CD and writes 実績報告_小CD01 to 04. A change to
        ' one mapping usually needs checking against the other method.
        Dim myRecordset As OdbcDataReader = Nothing
        Dim SQL As String = ""
        実績率更新 = False

        SQL = "select "
        SQL += " tb1.NENDO as tb1_NENDO"
        SQL += ",tb1.TCD as tb1_TCD"
        SQL += ",tb1.HCD as tb1_HCD"
        SQL += ",tb1.NO as tb1_NO"
        SQL += ",tb1.CD as tb1_CD"
        SQL += ",tb1.実績報告_大CD  as tb1_実績報告_大CD"
        SQL += ",tb1.給付割合01 as tb1_給付割合01"
        SQL += ",tb1.給付割合02 as tb1_給付割合02"
        SQL += ",tb1.給付割合03 as tb1_給付割合03"
        SQL += ",tb1.給付割合04 as tb1_給付割合04"
        SQL += ",tb1.給付割合05 as tb1_給付割合05"
        SQL += ",tb1.給付割合06 as tb1_給付割合06"
        SQL += ",tb1.給付割合07 as tb1_給付割合07"
        SQL += ",tb1.給付割合08 as tb1_給付割合08"
        SQL += ",tb1.給付割合09 as tb1_給付割合09"
        SQL += ",tb1.給付割合10 as tb1_給付割合10"
        SQL += " from 地単事業設定 as tb1"
        SQL += "  where tb1.NENDO = '" & Replace(gNENDO1, "'", "''") & "' and tb1.TCD = " & CStr(gTCD1) & " and tb1.HCD = " & CStr(gHCD1)
        SQL += ";"

        Try


            ' Updates run while this reader is still open, one statement per selected row.
            myRecordset = db.ExecuteSql2(SQL)
            Dim pSql As String
            Dim pDai As String

            If myRecordset.HasRows = True Then
                '更新
                Do Until myRecordset.Read <> True
                    '実績報告の大CD
                    If IsDBNull(myRecordset("tb1_実績報告_大CD")) Then
                        pDai = ""
                    Else
                        pDai = CStr(myRecordset("tb1_実績報告_大CD"))
                    End If

                    pSql = "UPDATE 地単事業設定 SET "
                    '01　10割
                    If myRecordset("tb1_給付割合01") = 0 Or Trim(pDai) = "" Then
                        pSql += " 実績報告_小CD01 = ''"
                    Else
                        Select Case myRecordset("tb1_給付割合01")
                            Case 10
                                pSql += " 実績報告_小CD01 = '01'"
                            Case 9.5
                                pSql += " 実績報告_小CD01 = '02'"
                            Case 9
                                pSql += " 実績報告_小CD01 = '03'"
                            Case 8.5
                                pSql += " 実績報告_小CD01 = '04'"
                            Case 8
                                pSql += " 実績報告_小CD01 = '05'"
                            Case 7.5
                                pSql += " 実績報告_小CD01 = '06'"
                            Case 7
                                pSql += " 実績報告_小CD01 = '07'"
                            Case Else
                                pSql += " 実績報告_小CD01 = ''"
                        End Select
                    End If

                    '03　10割
                    If myRecordset("tb1_給付割合03") = 0 Or Trim(pDai) = "" Then
                        pSql += ",実績報告_小CD02 = ''"
                    Else
                        Select Case myRecordset("tb1_給付割合03")
                            Case 10
                                pSql += ",実績報告_小CD02 = '30'"
                            Case 9.5
                                pSql += ",実績報告_小CD02 = '31'"
                            Case 9
                                pSql += ",実績報告_小CD02 = '32'"
                            Case 8.5
                                pSql += ",実績報告_小CD02 = '33'"
                            Case 8
                                pSql += ",実績報告_小CD02 = '34'"
                            Case Else
                                pSql += ",実績報告_小CD02 = ''"
                        End Select
                    End If

                    '04　10割
                    If myRecordset("tb1_給付割合04") = 0 Or Trim(pDai) = "" Then
                        pSql += ",実績報告_小CD03 = ''"
                    Else
                        Select Case myRecordset("tb1_給付割合04")
                            Case 10
                                pSql += ",実績報告_小CD03 = '24'"
                            Case 9.5
                                pSql += ",実績報告_小CD03 = '25'"
                            Case 9
                                pSql += ",実績報告_小CD03 = '26'"
                            Case 8.5
                                pSql += ",実績報告_小CD03 = '27'"
                            Case 8
                                pSql += ",実績報告_小CD03 = '28'"
                            Case 7.5
                                pSql += ",実績報告_小CD03 = '29'"
                            Case 7
                                pSql += ",実績報告_小CD03 = '23'"
                            Case Else
                                pSql += ",実績報告_小CD03 = ''"
                        End Select
                    End If

                    '05　10割
                    If myRecordset("tb1_給付割合05") = 0 Or Trim(pDai) = "" Then
                        pSql += ",実績報告_小CD04 = ''"
                    Else
                        Select Case myRecordset("tb1_給付割合05")
                            Case 10
                                pSql += ",実績報告_小CD04 = '11'"
                            Case 9.5
                                pSql += ",実績報告_小CD04 = '12'"
                            Case 9
                                pSql += ",実績報告_小CD04 = '13'"
                            Case 8.5
                                pSql += ",実績報告_小CD04 = '14'"
                            Case 8
                                pSql += ",実績報告_小CD04 = '15'"
                            Case Else
                                pSql += ",実績報告_小CD04 = ''"
                        End Select
                    End If


                    ' Keyed on the row's own five key columns, so only that row is updated.
                    pSql &= " where NENDO = '" & myRecordset("tb1_NENDO") & "' and TCD = " & myRecordset("tb1_TCD") & " and HCD = " & myRecordset("tb1_HCD") & " and NO = " & myRecordset("tb1_NO") & " and CD = " & myRecordset("tb1_CD")
                    pSql += ";"

                    db.ExecuteSql(pSql)
                Loop
            End If

            実績率更新 = True

        Catch ex As Exception
            'エラーが起きた場合の処理
            '呼び出し元にエラーを渡す
            Throw New Exception("実績率更新 " + ex.Message, ex)

        Finally
            '最後に必ず行う処理
            If myRecordset IsNot Nothing Then myRecordset.Dispose()
        End Try

    End Function


    '********************************************************************************
    '基本DT更新
    '
    '戻り値    : True=OK,False=NG
    '********************************************************************************
    Public Function 基本DT更新(gNENDO1 As String, gTCD1 As Integer, gHCD1 As Integer) As Boolean
        ' For each 地単事業設定 row of the given year, TCD and HCD, it overwrites counts, rates and
        ' every code with the values of the row one year earlier that has the same NO and CD.
        Dim myRecordset As OdbcDataReader = Nothing
        Dim SQL As String = ""
        基本DT更新 = False

        SQL = "select "
        SQL += " tb1.NENDO as tb1_NENDO"
        SQL += ",tb1.TCD as tb1_TCD"
        SQL += ",tb1.HCD as tb1_HCD"
        SQL += ",tb1.一般被保険者数   as tb1_一般被保険者数"
        SQL += ",tb1.地単被保険者数01 as tb1_地単被保険者数01"
        SQL += ",tb1.地単被保険者数02 as tb1_地単被保険者数02"
        SQL += ",tb1.地単被保険者数03 as tb1_地単被保険者数03"
        SQL += ",tb1.地単被保険者数04 as tb1_地単被保険者数04"
        SQL += ",tb1.地単被保険者数05 as tb1_地単被保険者数05"
        SQL += ",tb1.地単被保険者数06 as tb1_地単被保険者数06"
        SQL += ",tb1.地単被保険者数07 as tb1_地単被保険者数07"
        SQL += ",tb1.地単被保険者数08 as tb1_地単被保険者数08"
        SQL += ",tb1.地単被保険者数09 as tb1_地単被保険者数09"
        SQL += ",tb1.地単被保険者数10 as tb1_地単被保険者数10"
        SQL += ",tb1.NO as tb1_NO"
        SQL += ",tb1.CD as tb1_CD"
        SQL += ",tb1.地単給付割合    as tb1_地単給付割合"
        SQL += ",tb1.変更申請_大CD   as tb1_変更申請_大CD"
        SQL += ",tb1.変更申請_中CD   as tb1_変更申請_中CD"
        SQL += ",tb1.変更申請_小CD01 as tb1_変更申請_小CD01"
        SQL += ",tb1.変更申請_小CD02 as tb1_変更申請_小CD02"
        SQL += ",tb1.変更申請_小CD03 as tb1_変更申請_小CD03"
        SQL += ",tb1.変更申請_小CD04 as tb1_変更申請_小CD04"
        SQL += ",tb1.変更申請_小CD05 as tb1_変更申請_小CD05"
        SQL += ",tb1.変更申請_小CD06 as tb1_変更申請_小CD06"
        SQL += ",tb1.変更申請_小CD07 as tb1_変更申請_小CD07"
        SQL += ",tb1.変更申請_小CD08 as tb1_変更申請_小CD08"
        SQL += ",tb1.変更申請_小CD09 as tb1_変更申請_小CD09"
        SQL += ",tb1.変更申請_小CD10 as tb1_変更申請_小CD10"
        SQL += ",tb1.実績報告_大CD   as tb1_実績報告_大CD"
        SQL += ",tb1.実績報告_中CD   as tb1_実績報告_中CD"
        SQL += ",tb1.実績報告_小CD01 as tb1_実績報告_小CD01"
        SQL += ",tb1.実績報告_小CD02 as tb1_実績報告_小CD02"
        SQL += ",tb1.実績報告_小CD03 as tb1_実績報告_小CD03"
        SQL += ",tb1.実績報告_小CD04 as tb1_実績報告_小CD04"
        SQL += ",tb1.実績報告_小CD05 as tb1_実績報告_小CD05"
        SQL += ",tb1.実績報告_小CD06 as tb1_実績報告_小CD06"
        SQL += ",tb1.実績報告_小CD07 as tb1_実績報告_小CD07"
        SQL += ",tb1.実績報告_小CD08 as tb1_実績報告_小CD08"
        SQL += ",tb1.実績報告_小CD09 as tb1_実績報告_小CD09"
        SQL += ",tb1.実績報告_小CD10 as tb1_実績報告_小CD10"
        SQL += ",tb1.現物償還区分     as tb1_現物償還区分"
        SQL += ",tb1.該当１号２号区分 as tb1_該当１号２号区分"
        SQL += ",tb1.給付割合01 as tb1_給付割合01"
        SQL += ",tb1.給付割合02 as tb1_給付割合02"
        SQL += ",tb1.給付割合03 as tb1_給付割合03"
        SQL += ",tb1.給付割合04 as tb1_給付割合04"
        SQL += ",tb1.給付割合05 as tb1_給付割合05"
        SQL += ",tb1.給付割合06 as tb1_給付割合06"
        SQL += ",tb1.給付割合07 as tb1_給付割合07"
        SQL += ",tb1.給付割合08 as tb1_給付割合08"
        SQL += ",tb1.給付割合09 as tb1_給付割合09"
        SQL += ",tb1.給付割合10 as tb1_給付割合10"
        SQL += " from 地単事業設定 as tb1"
        ' gNENDO1 has its quotes doubled. Many of the selected columns are not read below, because
        ' the copy takes its values from the prior-year row, not this one.
        SQL += "  where tb1.NENDO = '" & Replace(gNENDO1, "'", "''") & "' and tb1.TCD = " & CStr(gTCD1) & " and tb1.HCD = " & CStr(gHCD1) & ";"

        Try


            myRecordset = db.ExecuteSql2(SQL)

            Dim pSql As String
            Dim pNen As Date
            Dim pNumber As Decimal

            If myRecordset.HasRows = True Then
                Do Until myRecordset.Read <> True
                    ' DateAdd moves the row's NENDO back one calendar year, keeping month and day.
                    ' pNen is then written into the lookups via implicit Date-to-string
                    ' conversion, so that text has to match stored NENDO values.
                    pNen = DateAdd("yyyy", -1, myRecordset("tb1_NENDO"))
                    ' 一般被保険者数 is looked up without NO or CD, from whichever prior-year row of this
                    ' TCD and HCD Refer2 reads first with a positive count. When no such row
                    ' exists it is 0.
                    pNumber = Refer2("地単事業設定", "一般被保険者数", "TCD = " & myRecordset("tb1_TCD") & " And HCD = " & myRecordset("tb1_HCD") & " And NENDO = '" & pNen & "' And 一般被保険者数 > 0")
                    pSql = "UPDATE 地単事業設定 SET "
                    ' Refer2 only sees positive counts here, so the guard leaves pNumber unchanged
                    ' or replaces a non-positive value with 0.
                    pSql += " 一般被保険者数 =  " & CStr(If(pNumber > 0, pNumber, 0))
                    ' Every remaining column is read by its own single-value query against the
                    ' prior-year row with the same NO and CD. That makes 48 lookups per row,
                    ' counting 一般被保険者数 above.
                    pSql += ",地単被保険者数01 =  " & CStr(Refer2("地単事業設定", "地単被保険者数01", "TCD = " & myRecordset("tb1_TCD") & " And HCD = " & myRecordset("tb1_HCD") & " And NENDO = '" & pNen & "' And NO = " & myRecordset("tb1_NO") & " And CD = " & myRecordset("tb1_CD")))
                    pSql += ",地単被保険者数02 =  " & CStr(Refer2("地単事業設定", "地単被保険者数02", "TCD = " & myRecordset("tb1_TCD") & " And HCD = " & myRecordset("tb1_HCD") & " And NENDO = '" & pNen & "' And NO = " & myRecordset("tb1_NO") & " And CD = " & myRecordset("tb1_CD")))
                    pSql += ",地単被保険者数03 =  " & CStr(Refer2("地単事業設定", "地単被保険者数03", "TCD = " & myRecordset("tb1_TCD") & " And HCD = " & myRecordset("tb1_HCD") & " And NENDO = '" & pNen & "' And NO = " & myRecordset("tb1_NO") & " And CD = " & myRecordset("tb1_CD")))
                    pSql += ",地単被保険者数04 =  " & CStr(Refer2("地単事業設定", "地単被保険者数04", "TCD = " & myRecordset("tb1_TCD") & " And HCD = " & myRecordset("tb1_HCD") & " And NENDO = '" & pNen & "' And NO = " & myRecordset("tb1_NO") & " And CD = " & myRecordset("tb1_CD")))
                    pSql += ",地単被保険者数05 =  " & CStr(Refer2("地単事業設定", "地単被保険者数05", "TCD = " & myRecordset("tb1_TCD") & " And HCD = " & myRecordset("tb1_HCD") & " And NENDO = '" & pNen & "' And NO = " & myRecordset("tb1_NO") & " And CD = " & myRecordset("tb1_CD")))
                    pSql += ",地単被保険者数06 =  " & CStr(Refer2("地単事業設定", "地単被保険者数06", "TCD = " & myRecordset("tb1_TCD") & " And HCD = " & myRecordset("tb1_HCD") & " And NENDO = '" & pNen & "' And NO = " & myRecordset("tb1_NO") & " And CD = " & myRecordset("tb1_CD")))
                    pSql += ",地単被保険者数07 =  " & CStr(Refer2("地単事業設定", "地単被保険者数07", "TCD = " & myRecordset("tb1_TCD") & " And HCD = " & myRecordset("tb1_HCD") & " And NENDO = '" & pNen & "' And NO = " & myRecordset("tb1_NO") & " And CD = " & myRecordset("tb1_CD")))
                    pSql += ",地単被保険者数08 =  " & CStr(Refer2("地単事業設定", "地単被保険者数08", "TCD = " & myRecordset("tb1_TCD") & " And HCD = " & myRecordset("tb1_HCD") & " And NENDO = '" & pNen & "' And NO = " & myRecordset("tb1_NO") & " And CD = " & myRecordset("tb1_CD")))
                    pSql += ",地単被保険者数09 =  " & CStr(Refer2("地単事業設定", "地単被保険者数09", "TCD = " & myRecordset("tb1_TCD") & " And HCD = " & myRecordset("tb1_HCD") & " And NENDO = '" & pNen & "' And NO = " & myRecordset("tb1_NO") & " And CD = " & myRecordset("tb1_CD")))
                    pSql += ",地単被保険者数10 =  " & CStr(Refer2("地単事業設定", "地単被保険者数10", "TCD = " & myRecordset("tb1_TCD") & " And HCD = " & myRecordset("tb1_HCD") & " And NENDO = '" & pNen & "' And NO = " & myRecordset("tb1_NO") & " And CD = " & myRecordset("tb1_CD")))
                    ' Refer2 returns 0 both for a missing prior-year row and for a null value. A
                    ' row with no prior-year twin therefore has all its numeric columns reset to
                    ' 0, not left as they were.
                    pSql += ",地単給付割合 =  " & CStr(Refer2("地単事業設定", "地単給付割合", "TCD = " & myRecordset("tb1_TCD") & " And HCD = " & myRecordset("tb1_HCD") & " And NENDO = '" & pNen & "' And NO = " & myRecordset("tb1_NO") & " And CD = " & myRecordset("tb1_CD")))
                    ' Text columns go through Refer, which returns '' for a missing row or null
                    ' text; the result has its quotes doubled and is quoted again here. Without a
                    ' prior-year twin, every code is cleared.
                    pSql += ",変更申請_大CD =  '" & Replace(Refer("地単事業設定", "変更申請_大CD", "TCD = " & myRecordset("tb1_TCD") & " And HCD = " & myRecordset("tb1_HCD") & " And NENDO = '" & pNen & "' And NO = " & myRecordset("tb1_NO") & " And CD = " & myRecordset("tb1_CD")), "'", "''") & "'"
                    pSql += ",変更申請_中CD =  '" & Replace(Refer("地単事業設定", "変更申請_中CD", "TCD = " & myRecordset("tb1_TCD") & " And HCD = " & myRecordset("tb1_HCD") & " And NENDO = '" & pNen & "' And NO = " & myRecordset("tb1_NO") & " And CD = " & myRecordset("tb1_CD")), "'", "''") & "'"
                    pSql += ",変更申請_小CD01 =  '" & Replace(Refer("地単事業設定", "変更申請_小CD01", "TCD = " & myRecordset("tb1_TCD") & " And HCD = " & myRecordset("tb1_HCD") & " And NENDO = '" & pNen & "' And NO = " & myRecordset("tb1_NO") & " And CD = " & myRecordset("tb1_CD")), "'", "''") & "'"
                    pSql += ",変更申請_小CD02 =  '" & Replace(Refer("地単事業設定", "変更申請_小CD02", "TCD = " & myRecordset("tb1_TCD") & " And HCD = " & myRecordset("tb1_HCD") & " And NENDO = '" & pNen & "' And NO = " & myRecordset("tb1_NO") & " And CD = " & myRecordset("tb1_CD")), "'", "''") & "'"
                    pSql += ",変更申請_小CD03 =  '" & Replace(Refer("地単事業設定", "変更申請_小CD03", "TCD = " & myRecordset("tb1_TCD") & " And HCD = " & myRecordset("tb1_HCD") & " And NENDO = '" & pNen & "' And NO = " & myRecordset("tb1_NO") & " And CD = " & myRecordset("tb1_CD")), "'", "''") & "'"
                    pSql += ",変更申請_小CD04 =  '" & Replace(Refer("地単事業設定", "変更申請_小CD04", "TCD = " & myRecordset("tb1_TCD") & " And HCD = " & myRecordset("tb1_HCD") & " And NENDO = '" & pNen & "' And NO = " & myRecordset("tb1_NO") & " And CD = " & myRecordset("tb1_CD")), "'", "''") & "'"
                    pSql += ",変更申請_小CD05 =  '" & Replace(Refer("地単事業設定", "変更申請_小CD05", "TCD = " & myRecordset("tb1_TCD") & " And HCD = " & myRecordset("tb1_HCD") & " And NENDO = '" & pNen & "' And NO = " & myRecordset("tb1_NO") & " And CD = " & myRecordset("tb1_CD")), "'", "''") & "'"
                    pSql += ",変更申請_小CD06 =  '" & Replace(Refer("地単事業設定", "変更申請_小CD06", "TCD = " & myRecordset("tb1_TCD") & " And HCD = " & myRecordset("tb1_HCD") & " And NENDO = '" & pNen & "' And NO = " & myRecordset("tb1_NO") & " And CD = " & myRecordset("tb1_CD")), "'", "''") & "'"
                    pSql += ",変更申請_小CD07 =  '" & Replace(Refer("地単事業設定", "変更申請_小CD07", "TCD = " & myRecordset("tb1_TCD") & " And HCD = " & myRecordset("tb1_HCD") & " And NENDO = '" & pNen & "' And NO = " & myRecordset("tb1_NO") & " And CD = " & myRecordset("tb1_CD")), "'", "''") & "'"
                    pSql += ",変更申請_小CD08 =  '" & Replace(Refer("地単事業設定", "変更申請_小CD08", "TCD = " & myRecordset("tb1_TCD") & " And HCD = " & myRecordset("tb1_HCD") & " And NENDO = '" & pNen & "' And NO = " & myRecordset("tb1_NO") & " And CD = " & myRecordset("tb1_CD")), "'", "''") & "'"
                    pSql += ",変更申請_小CD09 =  '" & Replace(Refer("地単事業設定", "変更申請_小CD09", "TCD = " & myRecordset("tb1_TCD") & " And HCD = " & myRecordset("tb1_HCD") & " And NENDO = '" & pNen & "' And NO = " & myRecordset("tb1_NO") & " And CD = " & myRecordset("tb1_CD")), "'", "''") & "'"
                    pSql += ",変更申請_小CD10 =  '" & Replace(Refer("地単事業設定", "変更申請_小CD10", "TCD = " & myRecordset("tb1_TCD") & " And HCD = " & myRecordset("tb1_HCD") & " And NENDO = '" & pNen & "' And NO = " & myRecordset("tb1_NO") & " And CD = " & myRecordset("tb1_CD")), "'", "''") & "'"
                    pSql += ",実績報告_大CD =  '" & Replace(Refer("地単事業設定", "実績報告_大CD", "TCD = " & myRecordset("tb1_TCD") & " And HCD = " & myRecordset("tb1_HCD") & " And NENDO = '" & pNen & "' And NO = " & myRecordset("tb1_NO") & " And CD = " & myRecordset("tb1_CD")), "'", "''") & "'"
                    pSql += ",実績報告_中CD =  '" & Replace(Refer("地単事業設定", "実績報告_中CD", "TCD = " & myRecordset("tb1_TCD") & " And HCD = " & myRecordset("tb1_HCD") & " And NENDO = '" & pNen & "' And NO = " & myRecordset("tb1_NO") & " And CD = " & myRecordset("tb1_CD")), "'", "''") & "'"
                    pSql += ",実績報告_小CD01 =  '" & Replace(Refer("地単事業設定", "実績報告_小CD01", "TCD = " & myRecordset("tb1_TCD") & " And HCD = " & myRecordset("tb1_HCD") & " And NENDO = '" & pNen & "' And NO = " & myRecordset("tb1_NO") & " And CD = " & myRecordset("tb1_CD")), "'", "''") & "'"
                    pSql += ",実績報告_小CD02 =  '" & Replace(Refer("地単事業設定", "実績報告_小CD02", "TCD = " & myRecordset("tb1_TCD") & " And HCD = " & myRecordset("tb1_HCD") & " And NENDO = '" & pNen & "' And NO = " & myRecordset("tb1_NO") & " And CD = " & myRecordset("tb1_CD")), "'", "''") & "'"
                    pSql += ",実績報告_小CD03 =  '" & Replace(Refer("地単事業設定", "実績報告_小CD03", "TCD = " & myRecordset("tb1_TCD") & " And HCD = " & myRecordset("tb1_HCD") & " And NENDO = '" & pNen & "' And NO = " & myRecordset("tb1_NO") & " And CD = " & myRecordset("tb1_CD")), "'", "''") & "'"
                    pSql += ",実績報告_小CD04 =  '" & Replace(Refer("地単事業設定", "実績報告_小CD04", "TCD = " & myRecordset("tb1_TCD") & " And HCD = " & myRecordset("tb1_HCD") & " And NENDO = '" & pNen & "' And NO = " & myRecordset("tb1_NO") & " And CD = " & myRecordset("tb1_CD")), "'", "''") & "'"
                    pSql += ",実績報告_小CD05 =  '" & Replace(Refer("地単事業設定", "実績報告_小CD05", "TCD = " & myRecordset("tb1_TCD") & " And HCD = " & myRecordset("tb1_HCD") & " And NENDO = '" & pNen & "' And NO = " & myRecordset("tb1_NO") & " And CD = " & myRecordset("tb1_CD")), "'", "''") & "'"
                    pSql += ",実績報告_小CD06 =  '" & Replace(Refer("地単事業設定", "実績報告_小CD06", "TCD = " & myRecordset("tb1_TCD") & " And HCD = " & myRecordset("tb1_HCD") & " And NENDO = '" & pNen & "' And NO = " & myRecordset("tb1_NO") & " And CD = " & myRecordset("tb1_CD")), "'", "''") & "'"
                    pSql += ",実績報告_小CD07 =  '" & Replace(Refer("地単事業設定", "実績報告_小CD07", "TCD = " & myRecordset("tb1_TCD") & " And HCD = " & myRecordset("tb1_HCD") & " And NENDO = '" & pNen & "' And NO = " & myRecordset("tb1_NO") & " And CD = " & myRecordset("tb1_CD")), "'", "''") & "'"
                    pSql += ",実績報告_小CD08 =  '" & Replace(Refer("地単事業設定", "実績報告_小CD08", "TCD = " & myRecordset("tb1_TCD") & " And HCD = " & myRecordset("tb1_HCD") & " And NENDO = '" & pNen & "' And NO = " & myRecordset("tb1_NO") & " And CD = " & myRecordset("tb1_CD")), "'", "''") & "'"
                    pSql += ",実績報告_小CD09 =  '" & Replace(Refer("地単事業設定", "実績報告_小CD09", "TCD = " & myRecordset("tb1_TCD") & " And HCD = " & myRecordset("tb1_HCD") & " And NENDO = '" & pNen & "' And NO = " & myRecordset("tb1_NO") & " And CD = " & myRecordset("tb1_CD")), "'", "''") & "'"
                    pSql += ",実績報告_小CD10 =  '" & Replace(Refer("地単事業設定", "実績報告_小CD10", "TCD = " & myRecordset("tb1_TCD") & " And HCD = " & myRecordset("tb1_HCD") & " And NENDO = '" & pNen & "' And NO = " & myRecordset("tb1_NO") & " And CD = " & myRecordset("tb1_CD")), "'", "''") & "'"
                    ' 現物償還区分 and 該当１号２号区分 are copied as numbers through Refer2, so null or missing
                    ' becomes 0.
                    pSql += ",現物償還区分 =  " & CStr(Refer2("地単事業設定", "現物償還区分", "TCD = " & myRecordset("tb1_TCD") & " And HCD = " & myRecordset("tb1_HCD") & " And NENDO = '" & pNen & "' And NO = " & myRecordset("tb1_NO") & " And CD = " & myRecordset("tb1_CD")))
                    pSql += ",該当１号２号区分 =  " & CStr(Refer2("地単事業設定", "該当１号２号区分", "TCD = " & myRecordset("tb1_TCD") & " And HCD = " & myRecordset("tb1_HCD") & " And NENDO = '" & pNen & "' And NO = " & myRecordset("tb1_NO") & " And CD = " & myRecordset("tb1_CD")))
                    ' All ten rates are copied, including 06 to 10, which 基本設定前 does not set.
                    pSql += ",給付割合01 =  " & CStr(Refer2("地単事業設定", "給付割合01", "TCD = " & myRecordset("tb1_TCD") & " And HCD = " & myRecordset("tb1_HCD") & " And NENDO = '" & pNen & "' And NO = " & myRecordset("tb1_NO") & " And CD = " & myRecordset("tb1_CD")))
                    pSql += ",給付割合02 =  " & CStr(Refer2("地単事業設定", "給付割合02", "TCD = " & myRecordset("tb1_TCD") & " And HCD = " & myRecordset("tb1_HCD") & " And NENDO = '" & pNen & "' And NO = " & myRecordset("tb1_NO") & " And CD = " & myRecordset("tb1_CD")))
                    pSql += ",給付割合03 =  " & CStr(Refer2("地単事業設定", "給付割合03", "TCD = " & myRecordset("tb1_TCD") & " And HCD = " & myRecordset("tb1_HCD") & " And NENDO = '" & pNen & "' And NO = " & myRecordset("tb1_NO") & " And CD = " & myRecordset("tb1_CD")))
                    pSql += ",給付割合04 =  " & CStr(Refer2("地単事業設定", "給付割合04", "TCD = " & myRecordset("tb1_TCD") & " And HCD = " & myRecordset("tb1_HCD") & " And NENDO = '" & pNen & "' And NO = " & myRecordset("tb1_NO") & " And CD = " & myRecordset("tb1_CD")))
                    pSql += ",給付割合05 =  " & CStr(Refer2("地単事業設定", "給付割合05", "TCD = " & myRecordset("tb1_TCD") & " And HCD = " & myRecordset("tb1_HCD") & " And NENDO = '" & pNen & "' And NO = " & myRecordset("tb1_NO") & " And CD = " & myRecordset("tb1_CD")))
                    pSql += ",給付割合06 =  " & CStr(Refer2("地単事業設定", "給付割合06", "TCD = " & myRecordset("tb1_TCD") & " And HCD = " & myRecordset("tb1_HCD") & " And NENDO = '" & pNen & "' And NO = " & myRecordset("tb1_NO") & " And CD = " & myRecordset("tb1_CD")))
                    pSql += ",給付割合07 =  " & CStr(Refer2("地単事業設定", "給付割合07", "TCD = " & myRecordset("tb1_TCD") & " And HCD = " & myRecordset("tb1_HCD") & " And NENDO = '" & pNen & "' And NO = " & myRecordset("tb1_NO") & " And CD = " & myRecordset("tb1_CD")))
                    pSql += ",給付割合08 =  " & CStr(Refer2("地単事業設定", "給付割合08", "TCD = " & myRecordset("tb1_TCD") & " And HCD = " & myRecordset("tb1_HCD") & " And NENDO = '" & pNen & "' And NO = " & myRecordset("tb1_NO") & " And CD = " & myRecordset("tb1_CD")))
                    pSql += ",給付割合09 =  " & CStr(Refer2("地単事業設定", "給付割合09", "TCD = " & myRecordset("tb1_TCD") & " And HCD = " & myRecordset("tb1_HCD") & " And NENDO = '" & pNen & "' And NO = " & myRecordset("tb1_NO") & " And CD = " & myRecordset("tb1_CD")))
                    pSql += ",給付割合10 =  " & CStr(Refer2("地単事業設定", "給付割合10", "TCD = " & myRecordset("tb1_TCD") & " And HCD = " & myRecordset("tb1_HCD") & " And NENDO = '" & pNen & "' And NO = " & myRecordset("tb1_NO") & " And CD = " & myRecordset("tb1_CD")))

                    ' The target is identified by this row's own NENDO, TCD, HCD, NO and CD, not
                    ' by pNen, so only current-year rows are written.
                    pSql += "  where NENDO = '" & myRecordset("tb1_NENDO") & "' and TCD = " & myRecordset("tb1_TCD") & " and HCD = " & myRecordset("tb1_HCD") & " and NO = " & myRecordset("tb1_NO") & " and CD = " & myRecordset("tb1_CD") & ";"

                    db.ExecuteSql(pSql)
                Loop
            End If

            基本DT更新 = True

        Catch ex As Exception
            'エラーが起きた場合の処理
            '呼び出し元にエラーを渡す
            Throw New Exception("基本DT更新 " + ex.Message, ex)

        Finally
            '最後に必ず行う処理
            If myRecordset IsNot Nothing Then myRecordset.Dispose()
        End Try

    End Function

    '********************************************************************************
    'TFPD削除(対象期間)   
    '
    '戻り値    : True=OK,False=NG
    '********************************************************************************
    Public Function Tafpd削(gSYM As Date, gEYM As Date) As Boolean
        ' Returns True after the delete runs, even if no row matched. A failing statement throws
        ' with the "Tafpd削 " prefix instead.
        Tafpd削 = False

        Dim sql As String
        ' BETWEEN includes both ends, so rows whose TUKI equals gSYM or gEYM are removed too. If
        ' gSYM is later than gEYM, nothing matches. CStr renders the dates in the current
        ' culture's format, which has to match how TUKI is compared.
        sql = "  Delete From TFPDDATA as tb1 "
        sql += " where tb1.TUKI between '" & CStr(gSYM) & "' and '" & CStr(gEYM) & "' and tb1.TCD = " & CStr(PrefectureNumber) & " and tb1.HCD = " & CStr(InsurerNumber) & ";"

        Try

            db.ExecuteSql(sql)
            Tafpd削 = True

        Catch ex As Exception
            'エラーが起きた場合の処理
            '呼び出し元にエラーを渡す
            Throw New Exception("Tafpd削 " + ex.Message, ex)
        Finally
            '最後に必ず行う処理
        End Try

    End Function

    '********************************************************************************
    '保険給付削除(対象期間)   
    '
    '戻り値    : True=OK,False=NG
    '********************************************************************************
    Public Function 保険給付削(gSYM As Date, gEYM As Date) As Boolean
        保険給付削 = False

        Dim sql As String
        ' Same inclusive TUKI range and TCD/HCD filter as Tafpd削, applied to 保険給付. Each of these
        ' delete methods runs one statement on db and does not read a row count.
        sql = "  Delete From 保険給付 as tb1 "
        sql += " where tb1.TUKI between '" & CStr(gSYM) & "' and '" & CStr(gEYM) & "' and tb1.TCD = " & CStr(PrefectureNumber) & " and tb1.HCD = " & CStr(InsurerNumber) & ";"

        Try

            db.ExecuteSql(sql)
            保険給付削 = True

        Catch ex As Exception
            'エラーが起きた場合の処理
            '呼び出し元にエラーを渡す
            Throw New Exception("保険給付削 " + ex.Message, ex)
        Finally
            '最後に必ず行う処理
        End Try

    End Function

    '********************************************************************************
    '徴収金削除(対象期間)   
    '
    '戻り値    : True=OK,False=NG
    '********************************************************************************
    Public Function 徴収金削(gSYM As Date, gEYM As Date) As Boolean
        徴収金削 = False

        Dim sql As String
        ' Clears 徴収金 for the inclusive TUKI range of the current TCD and HCD. Other insurers' rows
        ' and months outside the range are untouched.
        sql = "  Delete From 徴収金 as tb1 "
        sql += " where tb1.TUKI between '" & CStr(gSYM) & "' and '" & CStr(gEYM) & "' and tb1.TCD = " & CStr(PrefectureNumber) & " and tb1.HCD = " & CStr(InsurerNumber) & ";"

        Try

            db.ExecuteSql(sql)
            徴収金削 = True

        Catch ex As Exception
            'エラーが起きた場合の処理
            '呼び出し元にエラーを渡す
            Throw New Exception("徴収金削 " + ex.Message, ex)
        Finally
            '最後に必ず行う処理
        End Try

    End Function

    '********************************************************************************
    '療養費削除(対象期間)   
    '
    '戻り値    : True=OK,False=NG
    '********************************************************************************
    Public Function 療養費削(gSYM As Date, gEYM As Date) As Boolean
        療養費削 = False

        Dim sql As String
        ' Targets 秋田療養費 with the same TUKI range and key filter, wrapping any failure with the
        ' "療養費削 " prefix.
        sql = "  Delete From 秋田療養費 as tb1 "
        sql += " where tb1.TUKI between '" & CStr(gSYM) & "' and '" & CStr(gEYM) & "' and tb1.TCD = " & CStr(PrefectureNumber) & " and tb1.HCD = " & CStr(InsurerNumber) & ";"

        Try

            db.ExecuteSql(sql)
            療養費削 = True

        Catch ex As Exception
            'エラーが起きた場合の処理
            '呼び出し元にエラーを渡す
            Throw New Exception("療養費削 " + ex.Message, ex)
        Finally
            '最後に必ず行う処理
        End Try

    End Function

    '********************************************************************************
    '移送費削除(対象期間)   
    '
    '戻り値    : True=OK,False=NG
    '********************************************************************************
    Public Function 移送費削(gSYM As Date, gEYM As Date) As Boolean
        移送費削 = False

        Dim sql As String
        ' Targets 秋田移送費 with the same inclusive TUKI range and TCD/HCD filter.
        sql = "  Delete From 秋田移送費 as tb1 "
        sql += " where tb1.TUKI between '" & CStr(gSYM) & "' and '" & CStr(gEYM) & "' and tb1.TCD = " & CStr(PrefectureNumber) & " and tb1.HCD = " & CStr(InsurerNumber) & ";"

        Try

            db.ExecuteSql(sql)
            移送費削 = True

        Catch ex As Exception
            'エラーが起きた場合の処理
            '呼び出し元にエラーを渡す
            Throw New Exception("移送費削 " + ex.Message, ex)
        Finally
            '最後に必ず行う処理
        End Try

    End Function

    '********************************************************************************
    '退職振替削除(対象期間)   
    '
    '戻り値    : True=OK,False=NG
    '********************************************************************************
    Public Function 退職振替削(gSYY As Date, gEYY As Date) As Boolean
        退職振替削 = False

        Dim sql As String
        ' Filters on NENDO instead of TUKI, so the arguments are meant as year values, compared
        ' inclusively by their CStr text.
        sql = "  Delete From 退職振替 as tb1 "
        sql += " where tb1.NENDO between '" & CStr(gSYY) & "' And '" & CStr(gEYY) & "' and tb1.TCD = " & CStr(PrefectureNumber) & " and tb1.HCD = " & CStr(InsurerNumber) & ";"

        Try

            db.ExecuteSql(sql)
            退職振替削 = True

        Catch ex As Exception
            'エラーが起きた場合の処理
            '呼び出し元にエラーを渡す
            Throw New Exception("退職振替削 " + ex.Message, ex)
        Finally
            '最後に必ず行う処理
        End Try

    End Function

    '********************************************************************************
    '食事差額削除(対象期間)   
    '
    '戻り値    : True=OK,False=NG
    '********************************************************************************
    Public Function 食事差額削(gSYM As Date, gEYM As Date) As Boolean
        食事差額削 = False

        Dim sql As String
        ' Removes 食事差額 rows whose TUKI falls inside the inclusive range for the current prefecture
        ' and insurer numbers.
        sql = "  Delete From 食事差額 as tb1 "
        sql += " where tb1.TUKI between '" & CStr(gSYM) & "' and '" & CStr(gEYM) & "' and tb1.TCD = " & CStr(PrefectureNumber) & " and tb1.HCD = " & CStr(InsurerNumber) & ";"

        Try

            db.ExecuteSql(sql)
            食事差額削 = True

        Catch ex As Exception
            'エラーが起きた場合の処理
            '呼び出し元にエラーを渡す
            Throw New Exception("食事差額削 " + ex.Message, ex)
        Finally
            '最後に必ず行う処理
        End Try

    End Function

    '********************************************************************************
    '高介合算削除(対象期間)   
    '
    '戻り値    : True=OK,False=NG
    '********************************************************************************
    Public Function 高介合算削(gSYM As Date, gEYM As Date) As Boolean
        高介合算削 = False

        Dim sql As String
        ' Removes 高介合算 rows for the inclusive TUKI range, filtered by the current TCD and HCD.
        sql = "  Delete From 高介合算 as tb1 "
        sql += " where tb1.TUKI between '" & CStr(gSYM) & "' and '" & CStr(gEYM) & "' and tb1.TCD = " & CStr(PrefectureNumber) & " and tb1.HCD = " & CStr(InsurerNumber) & ";"

        Try

            db.ExecuteSql(sql)
            高介合算削 = True

        Catch ex As Exception
            'エラーが起きた場合の処理
            '呼び出し元にエラーを渡す
            Throw New Exception("高介合算削 " + ex.Message, ex)
        Finally
            '最後に必ず行う処理
        End Try

    End Function

    '********************************************************************************
    '高額療養削除(対象期間)   
    '
    '戻り値    : True=OK,False=NG
    '********************************************************************************
    Public Function 高額療養削(gSYM As Date, gEYM As Date) As Boolean
        高額療養削 = False

        Dim sql As String
        ' Removes 高額療養 rows for the inclusive TUKI range, filtered by the current TCD and HCD; it
        ' reports success the same way as the other delete methods.
        sql = "  Delete From 高額療養 as tb1 "
        sql += " where tb1.TUKI between '" & CStr(gSYM) & "' and '" & CStr(gEYM) & "' and tb1.TCD = " & CStr(PrefectureNumber) & " and tb1.HCD = " & CStr(InsurerNumber) & ";"

        Try

            db.ExecuteSql(sql)
            高額療養削 = True

        Catch ex As Exception
            'エラーが起きた場合の処理
            '呼び出し元にエラーを渡す
            Throw New Exception("高額療養削 " + ex.Message, ex)
        Finally
            '最後に必ず行う処理
        End Try

    End Function

    '********************************************************************************
    '単項目参照関数
    '
    'パラメタ  : pTable - テーブル名
    '            pItem - 項目名
    '            pCond - 条件
    '            pDsn - データベース名
    '********************************************************************************
    Public Function Refer(pTable As String, pItem As String, Optional pCond As String = "", Optional pDsn As String = "") As String
        ' Returns the first row's value of one column or expression as text. When the value is
        ' null, or no row matches, it returns "0" for a numeric column and "" for a text one.
        Refer = ""

        Dim Calc As Boolean = False
        Dim myRecordset As OdbcDataReader = Nothing
        Dim SQL As String = ""
        Dim myTable As New DataTable()
        Dim i As Integer
        Dim ColType As String
        Dim TypeNum As Boolean = False

        '項目に演算が含まれていたか判定する
        If (pItem.IndexOf("+") >= 0) Or (pItem.IndexOf("-") >= 0) Or (pItem.IndexOf("*") >= 0) Or (pItem.IndexOf("/") >= 0) Then
            Calc = True
            TypeNum = True
            pItem &= " as item"
        End If

        'SQL文の編集
        SQL = "SELECT " & pItem & " FROM " & pTable
        If pCond <> "" Then SQL = SQL & " Where " & pCond
        SQL = SQL & ";"

        Try

            ' For a plain column, the type is taken from db.GetSchema so the empty-result default
            ' can match it. If the name is not found in the schema, TypeNum stays False and the
            ' default is "".
            If Calc = False Then
                'データ型を取得する（文字列になる予定のフィールドはカンマと空文字を補正する）
                myTable = db.GetSchema(pTable.ToLower)

                For i = 0 To myTable.Rows.Count - 1
                    ' The compare uses pItem lower-cased against COLUMN_NAME as returned, so pItem
                    ' must name the column as the schema lists it, apart from letter case.
                    If myTable.Rows(i).Item("COLUMN_NAME").ToString = pItem.ToLower Then
                        ColType = myTable.Rows(i).Item("TYPE_NAME")
                        ' Matching is by substring, so "char" already covers varchar and "time"
                        ' covers timestamp. Any other type name, such as integer or decimal,
                        ' counts as numeric.
                        If (ColType.IndexOf("varchar", StringComparison.OrdinalIgnoreCase) >= 0) Or
                            (ColType.IndexOf("char", StringComparison.OrdinalIgnoreCase) >= 0) Or
                            (ColType.IndexOf("date", StringComparison.OrdinalIgnoreCase) >= 0) Or
                            (ColType.IndexOf("time", StringComparison.OrdinalIgnoreCase) >= 0) Or
                            (ColType.IndexOf("timestamp", StringComparison.OrdinalIgnoreCase) >= 0) Then
                            TypeNum = False
                            Exit For
                        Else
                            TypeNum = True
                            Exit For
                        End If
                    End If
                Next i

            End If

            ' Only the first row is read; the query has no ORDER BY, so which row that is depends
            ' on the database.
            myRecordset = db.ExecuteSql2(SQL)

            If myRecordset.HasRows = True Then

                myRecordset.Read()

                If Calc = True Then
                    ' GetValue applies the same null rule per type: a null in the first row gives
                    ' "0" when numeric and "" otherwise.
                    Refer = GetValue(myRecordset, "item", TypeNum)
                Else
                    Refer = GetValue(myRecordset, pItem, TypeNum)
                End If

            Else

                ' With no rows, the default again depends on TypeNum. For example, a numeric
                ' column with no matching row gives "0", a text column gives "".
                If TypeNum = True Then
                    Refer = "0"
                Else
                    Refer = ""
                End If

            End If

            myRecordset.Dispose()

        Catch ex As Exception
            'エラーが起きた場合の処理
            '呼び出し元にエラーを渡す
            Throw New Exception("Refer " + ex.Message, ex)
        Finally
            '最後に必ず行う処理
        End Try

    End Function

    '********************************************************************************
    '単項目参照関数
    '
    'パラメタ  : pTable - テーブル名
    '            pItem - 項目名
    '            pCond - 条件
    '            pDsn - データベース名
    '********************************************************************************
    Public Function Refer2(pTable As String, pItem As String, Optional pCond As String = "", Optional pDsn As String = "") As Decimal
        ' Returns the first column of the first row as Decimal, or 0 when there is no row or the
        ' value is null. It makes no schema lookup, unlike Refer.
        Refer2 = 0
        Dim myRecordset As OdbcDataReader = Nothing
        Dim SQL As String = ""

        '項目に演算が含まれていたか判定する
        If (pItem.IndexOf("+") >= 0) Or (pItem.IndexOf("-") >= 0) Or (pItem.IndexOf("*") >= 0) Or (pItem.IndexOf("/") >= 0) Then
            ' Expressions get the alias only for readability of the SQL. The value is always read
            ' by position 0, so aliasing does not change the result.
            pItem &= " as item"
        End If

        'SQL文の編集
        SQL = "SELECT " & pItem & " FROM " & pTable
        If pCond <> "" Then SQL = SQL & " Where " & pCond
        SQL = SQL & ";"

        Try

            myRecordset = db.ExecuteSql2(SQL)

            If myRecordset.HasRows = True Then

                myRecordset.Read()
                If IsDBNull(myRecordset(0)) = False Then
                    ' The value is implicitly converted to Decimal, so a non-numeric text value
                    ' throws and comes back wrapped with the "Refer2 " prefix.
                    Refer2 = myRecordset(0)
                End If

            End If

            myRecordset.Dispose()

        Catch ex As Exception
            'エラーが起きた場合の処理
            '呼び出し元にエラーを渡す
            Throw New Exception("Refer2 " + ex.Message, ex)
        Finally
            '最後に必ず行う処理
        End Try

    End Function

    '********************************************************************************
    '単項目参照関数
    '
    'パラメタ  : pTable - テーブル名
    '            pItem - 項目名
    '            pCond - 条件
    '            pDsn - データベース名
    '********************************************************************************
    Public Function Refer3(pTable As String, pItem As String, Optional pCond As String = "", Optional pDsn As String = "") As Decimal
        ' Returns the SUM of pItem over the matching rows as Decimal, or 0 when the sum is null.
        Refer3 = 0
        Dim myRecordset As OdbcDataReader = Nothing
        ' This local db hides the class field, so the sum runs on a fresh OdbcDatabase connected
        ' with "kokuho". It does not use the instance's connection or its gBack choice.
        Dim db As New OdbcDatabase()

        Dim SQL As String = ""

        '項目の合計を取得する
        pItem = "sum(" & pItem & ") as item"

        'SQL文の編集
        SQL = "SELECT " & pItem & " FROM " & pTable
        ' pCond is appended verbatim after Where, so callers supply complete SQL condition text,
        ' quotes included.
        If pCond <> "" Then SQL = SQL & " Where " & pCond
        SQL = SQL & ";"

        Try

            db.Connect("kokuho")

            myRecordset = db.ExecuteSql2(SQL, -1)

            If myRecordset.HasRows = True Then

                myRecordset.Read()
                ' SUM over zero rows, or over only null values, gives NULL in SQL, which becomes 0
                ' here. Rows of 100, 200 and null sum to 300, since SUM skips nulls.
                If IsDBNull(myRecordset(0)) = False Then
                    Refer3 = myRecordset(0)
                Else
                    Refer3 = 0
                End If

            End If

            ' The private connection is disconnected before the reader is disposed, on the success
            ' path.
            db.Disconnect()
            myRecordset.Dispose()

        Catch ex As Exception
            'エラーが起きた場合の処理
            '呼び出し元にエラーを渡す
            Throw New Exception("Refer3 " + ex.Message, ex)
        Finally
            '最後に必ず行う処理
        End Try

    End Function

    Public Function Last(pTable As String, pItem As String, Optional pCond As String = "", Optional pDsn As String = "") As Decimal
        ' Returns the MAX of pItem over matching rows, using its own "kokuho" connection like
        ' Refer3. No rows or an all-null column leave 0.
        Last = 0
        Dim myRecordset As OdbcDataReader = Nothing
        Dim db As New OdbcDatabase()

        Dim SQL As String = ""

        '項目の最大値を取得する
        pItem = "max(" & pItem & ") as item"

        'SQL文の編集
        SQL = "SELECT " & pItem & " FROM " & pTable
        If pCond <> "" Then SQL = SQL & " Where " & pCond
        SQL = SQL & ";"

        Try

            db.Connect("kokuho")

            myRecordset = db.ExecuteSql2(SQL, -1)

            If myRecordset.HasRows = True Then

                myRecordset.Read()
                If IsDBNull(myRecordset(0)) = False Then
                    ' The maximum is converted implicitly to Decimal, so a column whose maximum is
                    ' not numeric throws here.
                    Last = myRecordset(0)
                End If

            End If

            db.Disconnect()
            myRecordset.Dispose()

        Catch ex As Exception
            'エラーが起きた場合の処理
            '呼び出し元にエラーを渡す
            Throw New Exception("Refer3 " + ex.Message, ex)
        Finally
            '最後に必ず行う処理
        End Try

    End Function

    '********************************************************************************
    '存在確認関数
    '
    'パラメタ  : pKbn - 確認区分(1:存在,2:未存在)
    '            pData - データ
    '            pTable - テーブル名
    '            pItem  - 項目名
    '            pCond - 条件
    '戻り値    : True=OK,False=NG
    '********************************************************************************
    Public Function Exist(pKbn As Integer, pData As String, pTable As String, pItem As String, Optional pCond As String = "") As Boolean
        ' Reports whether a row exists with pItem equal to pData (plus pCond if given). pKbn 1
        ' asks "exists"; any other value, such as 2, asks "absent", so the result is inverted.
        Exist = False
        Dim SQL As String = ""

        'SQL文の編集
        SQL = "SELECT " & pItem & " FROM " & pTable & " Where " & pItem & " = '" & Replace(pData, "'", "''") & "'"
        If pCond <> "" Then SQL = SQL & " AND " & pCond
        SQL = SQL & ";"

        Try
            Dim myRecordset As OdbcDataReader = Nothing

            myRecordset = db.ExecuteSql2(SQL)

            ' Only HasRows is checked; no row is read. For example, pKbn 2 with a matching row
            ' gives False, and pKbn 2 with none gives True.
            If myRecordset.HasRows = True Then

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
            myRecordset.Dispose()

        Catch ex As Exception
            'エラーが起きた場合の処理
            '呼び出し元にエラーを渡す
            Throw New Exception("Exist " + ex.Message, ex)
        Finally
            '最後に必ず行う処理
        End Try

    End Function

    '********************************************************************************
    '存在確認関数
    '
    'パラメタ  : pKbn - 確認区分(1:存在,2:未存在)
    '            pData - データ
    '            pTable - テーブル名
    '            pItem  - 項目名
    '            pCond - 条件
    '戻り値    : True=OK,False=NG
    '********************************************************************************
    Public Function Exist(pKbn As Integer, pData As Long, pTable As String, pItem As String, Optional pCond As String = "") As Boolean
        ' Same existence rule as the string overload, with pData written unquoted as an integer
        ' literal.
        Exist = False
        Dim SQL As String = ""

        'SQL文の編集
        SQL = "SELECT " & pItem & " FROM " & pTable & " Where " & pItem & " = " & pData
        If pCond <> "" Then SQL = SQL & " AND " & pCond
        SQL = SQL & ";"

        Try
            Dim myRecordset As OdbcDataReader = Nothing

            myRecordset = db.ExecuteSql2(SQL)

            If myRecordset.HasRows = True Then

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
            myRecordset.Dispose()

        Catch ex As Exception
            'エラーが起きた場合の処理
            '呼び出し元にエラーを渡す
            Throw New Exception("Exist " + ex.Message, ex)
        Finally
            '最後に必ず行う処理
        End Try

    End Function

    '********************************************************************************
    '存在確認関数
    '
    'パラメタ  : pKbn - 確認区分(1:存在,2:未存在)
    '            pData - データ
    '            pTable - テーブル名
    '            pItem  - 項目名
    '            pCond - 条件
    '戻り値    : True=OK,False=NG
    '********************************************************************************
    Public Function Exist(pKbn As Integer, pData As Decimal, pTable As String, pItem As String, Optional pCond As String = "") As Boolean
        ' Same existence rule, with a Decimal written unquoted.
        Exist = False
        Dim SQL As String = ""

        'SQL文の編集
        SQL = "SELECT " & pItem & " FROM " & pTable & " Where " & pItem & " = " & pData
        If pCond <> "" Then SQL = SQL & " AND " & pCond
        SQL = SQL & ";"

        Try
            Dim myRecordset As OdbcDataReader = Nothing

            myRecordset = db.ExecuteSql2(SQL)

            If myRecordset.HasRows = True Then

                ' pKbn 1 returns True when at least one row matches; other pKbn values return the
                ' opposite.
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
            myRecordset.Dispose()

        Catch ex As Exception
            'エラーが起きた場合の処理
            '呼び出し元にエラーを渡す
            Throw New Exception("Exist " + ex.Message, ex)
        Finally
            '最後に必ず行う処理
        End Try

    End Function

    '********************************************************************************
    '和暦へ変換  
    '********************************************************************************
    Public Function GetWareki(pDate As String) As String
        ' Converts a date string to an era label plus era year, using the GENGO row whose SDATE to
        ' EDATE range contains pDate. It returns "" when no row covers it.
        GetWareki = ""
        Dim pNen As String
        Dim myRecordset As OdbcDataReader = Nothing

        Dim SQL As String = ""

        ' The range test compares text, so pDate must be written in the same year-first form as
        ' SDATE and EDATE for the bounds to order correctly.
        SQL = "SELECT * FROM GENGO Where SDATE <= '" & Replace(pDate, "'", "''") & "' AND EDATE >= '" & Replace(pDate, "'", "''") & "';"
        Try

            myRecordset = db.ExecuteSql2(SQL)

            If myRecordset.HasRows = True Then

                myRecordset.Read()
                ' Only the first covering row is used if ranges overlap.
                Dim pGengo As String = myRecordset("GENGO")
                pNen = myRecordset("SDATE")
                pNen = pNen.Substring(0, 4)
                ' Era year = year of pDate − year of SDATE + 1, both taken from the first four
                ' characters. If pDate's year is three greater than SDATE's, the result is the era
                ' value, a space and 4; the same year gives 1.
                pNen = Integer.Parse(pDate.Substring(0, 4)) - Integer.Parse(pNen) + 1
                ' pNen was assigned an Integer and is converted back to text here. A pDate shorter
                ' than four characters, or non-digits there, throws and is wrapped as GetWareki.
                GetWareki = pGengo & " " & pNen

            End If

            myRecordset.Dispose()

        Catch ex As Exception
            'エラーが起きた場合の処理
            '呼び出し元にエラーを渡す
            Throw New Exception("GetWareki " + ex.Message, ex)
        Finally
        End Try

    End Function

    '********************************************************************************
    '西暦へ変換  
    '********************************************************************************
    Public Function GetSeireki(pDate As String) As String
        ' Converts an era-relative date string back to a full year by adding the ADDNEN of the
        ' GENGO2 row whose range contains pDate. It returns "" when no row covers it.
        GetSeireki = ""
        Dim pNen As String
        Dim myRecordset As OdbcDataReader = Nothing

        Dim SQL As String = ""

        ' pDate is compared as given against SDATE and EDATE, so GENGO2 must store its ranges in
        ' the same era-relative text form as pDate.
        SQL = "SELECT * FROM GENGO2 Where SDATE <= '" & Replace(pDate, "'", "''") & "' AND EDATE >= '" & Replace(pDate, "'", "''") & "';"
        Try

            myRecordset = db.ExecuteSql2(SQL)

            If myRecordset.HasRows = True Then

                myRecordset.Read()
                pNen = myRecordset("ADDNEN")
                ' The first two characters are read as the era year and added to ADDNEN. For
                ' example, "05" followed by the rest, with ADDNEN 100, gives 105.
                pNen = Integer.Parse(pDate.Substring(0, 2)) + Integer.Parse(pNen)
                ' Everything after the first two characters is appended unchanged, so month and
                ' day keep the layout they had in pDate.
                GetSeireki = pNen & pDate.Substring(2)

            End If

            myRecordset.Dispose()

        Catch ex As Exception
            'エラーが起きた場合の処理
            '呼び出し元にエラーを渡す
            Throw New Exception("GetSeireki " + ex.Message, ex)
        Finally
        End Try

    End Function

    '********************************************************************************
    'ERRCD削除    
    '
    'パラメタ  : なし
    '戻り値    : True=OK,False=NG
    '********************************************************************************
    Public Function ERRCD削() As Boolean
        ' Deletes GNERR rows whose ERRCD is the empty string, across every TCD and HCD, since no
        ' key filter is applied.
        ERRCD削 = False

        Dim sql As String
        sql = "  Delete From GNERR as tb1 "
        ' Only exact empty strings match; rows with a null ERRCD are not removed by this equality.
        sql += " where tb1.ERRCD = '' "

        Try

            db.ExecuteSql(sql)
            ERRCD削 = True

        Catch ex As Exception
            'エラーが起きた場合の処理
            '呼び出し元にエラーを渡す
            Throw New Exception("ERRCD削 " + ex.Message, ex)
        Finally
            '最後に必ず行う処理
        End Try

    End Function
    ''' <summary>
    ''' Reads a named column from the reader's current row as text; Refer depends on this to apply
    ''' its type-based null default.
    ''' </summary>
    Public Function GetValue(myReader As OdbcDataReader, strName As String, pNum As Boolean) As String
        Dim ptr As Integer
        Dim ret As String = ""

        ' GetOrdinal throws when the reader has no column of that name, which is why Refer passes
        ' the alias item for expressions.
        ptr = myReader.GetOrdinal(strName)
        ' A null gives "0" when pNum is True and "" otherwise, so numeric callers always receive
        ' parseable text.
        If myReader.IsDBNull(ptr) = True Then
            If pNum = True Then
                ret = "0"
            Else
                ret = ""
            End If
        Else
            ' A non-null value goes through ToString, so numbers and dates come out in the current
            ' culture's format.
            ret = myReader.GetValue(ptr).ToString()
        End If

        Return (ret)
    End Function
End Class
