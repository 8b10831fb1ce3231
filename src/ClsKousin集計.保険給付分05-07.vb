' Copies the rows of 保険給付 for one month range, prefecture, insurer and DIV value into 分解ファイル, with
' one insert per source row. Each of the three methods takes a different group of six columns
' (T51–T56, T61–T66 or T71–T76) and tags it with its own 内訳CD of 5, 6 or 7. Each method builds a
' select string and reads it through _database.ExecuteSql2, then builds and runs an insert string
' through _database.ExecuteSql for every row read. The 06 and 07 methods also look up a business
' name and code in 地単事業設定 through Refer and Refer2, keyed by business number 1 or 2 and the row's
' NENDO, TCD and HCD. Option Strict Off lets the Object values from the reader be concatenated and
' passed to DateAdd without explicit conversions.
Option Strict Off
Option Explicit On

Imports System.Data.Odbc
Partial Public Class ClsKousin集計

    ''' <summary>
    '''5. 保険給付計
    ''' </summary>
    Public Function 保険給付分05(ByVal gS_TUKI As String, ByVal gE_TUKI As String, ByVal gDIV As Integer, ByVal g内訳NM As String) As Boolean
        ' Starts as Nothing so the Finally block can tell whether ExecuteSql2 returned a reader
        ' before a failure.
        Dim dr As OdbcDataReader = Nothing
        ' Stays False unless the whole read-and-insert loop finishes; any failure throws instead,
        ' so callers see either True or an exception.
        Dim wret As Boolean = False

        Dim wSQL As String = "select "
        wSQL += " tb1.NENDO as tb1_NENDO"
        wSQL += ",tb1.TUKI as tb1_TUKI"
        wSQL += ",tb1.TCD as tb1_TCD"
        wSQL += ",tb1.HCD as tb1_HCD"
        wSQL += ",tb1.T51 as tb1_T51"
        wSQL += ",tb1.T52 as tb1_T52"
        wSQL += ",tb1.T53 as tb1_T53"
        wSQL += ",tb1.T54 as tb1_T54"
        wSQL += ",tb1.T55 as tb1_T55"
        wSQL += ",tb1.T56 as tb1_T56"
        wSQL += " from 保険給付 as tb1"
        ' The month bounds are compared with between, so both ends are included; doubling any
        ' single quote keeps a quote in the argument from ending the SQL literal.
        wSQL += "  where tb1.TUKI between '" & Replace(gS_TUKI, "'", "''") & "' and '" & Replace(gE_TUKI, "'", "''") & "'"
        ' PrefectureNumber and InsurerNumber are class members, not parameters, so they must
        ' already be set when this runs; they are embedded unquoted.
        wSQL += " and tb1.TCD = " & PrefectureNumber.ToString & ""
        wSQL += " and tb1.HCD = " & InsurerNumber.ToString & ""
        ' gDIV both filters the source rows here and is written back as 被保CD in each insert, so
        ' output rows carry the DIV they were selected by.
        wSQL += " and tb1.DIV = " & gDIV & ";"
        Try
            dr = _database.ExecuteSql2(wSQL, -1)    'SQL文の実行
            ' With no matching rows nothing is inserted and the method still returns True.
            If dr.HasRows Then         'データが取得できた場合
                Do While (dr.Read() = True)     'データが取得できる間繰り返す
                    ' The insert is rebuilt for each row; the value list below must stay in the
                    ' same order as this seventeen-column list.
                    Dim wINSERT As String = "insert into 分解ファイル("
                    wINSERT += "  NENDO"
                    wINSERT += " ,TUKI"
                    wINSERT += " ,TUKI_S"
                    wINSERT += " ,TCD"
                    wINSERT += " ,HCD"

                    wINSERT += " ,帳票CD"
                    wINSERT += " ,被保CD"
                    wINSERT += " ,内訳CD"
                    wINSERT += " ,内訳NM"

                    wINSERT += " ,事業NO"
                    wINSERT += " ,事業CD"

                    wINSERT += " ,件数"
                    wINSERT += " ,日数"
                    wINSERT += " ,費用額"
                    wINSERT += " ,保険者負担"
                    wINSERT += " ,一部負担"
                    wINSERT += " ,他法負担"
                    wINSERT += ")"
                    wINSERT += " values("

                    ' Reader values are concatenated as they come. TUKI_S is derived by DateAdd as
                    ' three months before TUKI: a TUKI in April gives January of the same year,
                    ' and a TUKI in February gives November of the year before.
                    wINSERT += " '" & dr.Item("tb1_NENDO") & "'"

                    '処理年月
                    wINSERT += ",'" & dr.Item("tb1_TUKI") & "'"
                    '診療年月
                    wINSERT += ",'" & DateAdd("m", -3, dr.Item("tb1_TUKI")) & "'"
                    '都道府県番号
                    wINSERT += "," & dr.Item("tb1_TCD") & ""
                    '保険者番号
                    wINSERT += "," & dr.Item("tb1_HCD") & ""
                    '帳票CD
                    wINSERT += "," & 1 & ""
                    '被保CD
                    wINSERT += "," & gDIV & ""
                    '内訳CD
                    wINSERT += "," & 5 & ""
                    '内訳NM
                    wINSERT += ",'" & If(g内訳NM <> "", Replace(g内訳NM, "'", "''"), "入院時食事療養費以外分　－　計") & "'"

                    '事業No.
                    wINSERT += "," & 0 & ""
                    '事業CD
                    wINSERT += "," & 0 & ""

                    '件数
                    wINSERT += "," & dr.Item("tb1_T51") & ""
                    '日数
                    wINSERT += "," & dr.Item("tb1_T52") & ""
                    '費用額
                    wINSERT += "," & dr.Item("tb1_T53") & ""
                    '保険者負担
                    wINSERT += "," & dr.Item("tb1_T54") & ""
                    '一部負担
                    wINSERT += "," & dr.Item("tb1_T55") & ""
                    '他法負担
                    wINSERT += "," & dr.Item("tb1_T56") & ""

                    ' 内訳NM falls back to a fixed label when g内訳NM is empty or Nothing, since VB
                    ' compares Nothing equal to "". 事業NO and 事業CD are fixed at 0 because this
                    ' group has no 地単事業設定 lookup.
                    wINSERT += ");"

                    ' Each row is inserted by its own ExecuteSql call while the reader is still
                    ' open.
                    _database.ExecuteSql(wINSERT, -1)
                Loop
            End If
            wret = True
            ' GoTo leaves the Try block, which still runs Finally to dispose the reader before the
            ' return.
            GoTo STP_END
        Catch ex As Exception
            Dim wMsg As String
            wMsg = "保険給付分05 " & ex.Message
            ' Prefixing the method name shows which of 05, 06 or 07 failed, and the original
            ' exception is kept as InnerException.
            Throw New Exception(wMsg, ex)
        Finally
            ' dr is still Nothing when ExecuteSql2 itself threw, so it is checked before
            ' disposing.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try
STP_END:
        Return wret
    End Function

    ''' <summary>
    '''6. その他の給付
    ''' </summary>
    Public Function 保険給付分06(ByVal gS_TUKI As String, ByVal gE_TUKI As String, ByVal gDIV As Integer, ByVal g内訳NM As String) As Boolean
        Dim dr As OdbcDataReader = Nothing
        Dim wret As Boolean = False

        Dim wSQL As String = "select "
        wSQL += " tb1.NENDO as tb1_NENDO"
        wSQL += ",tb1.TUKI as tb1_TUKI"
        wSQL += ",tb1.TCD as tb1_TCD"
        wSQL += ",tb1.HCD as tb1_HCD"
        wSQL += ",tb1.T61 as tb1_T61"
        wSQL += ",tb1.T62 as tb1_T62"
        wSQL += ",tb1.T63 as tb1_T63"
        wSQL += ",tb1.T64 as tb1_T64"
        wSQL += ",tb1.T65 as tb1_T65"
        wSQL += ",tb1.T66 as tb1_T66"
        wSQL += " from 保険給付 as tb1"
        wSQL += "  where tb1.TUKI between '" & Replace(gS_TUKI, "'", "''") & "' and '" & Replace(gE_TUKI, "'", "''") & "'"
        wSQL += " and tb1.TCD = " & PrefectureNumber.ToString & ""
        wSQL += " and tb1.HCD = " & InsurerNumber.ToString & ""
        wSQL += " and tb1.DIV = " & gDIV & ";"
        Try
            dr = _database.ExecuteSql2(wSQL, -1)    'SQL文の実行
            If dr.HasRows Then         'データが取得できた場合
                Do While (dr.Read() = True)     'データが取得できる間繰り返す
                    ' Business number 1 selects the 地単事業設定 row for both the name and the code, and
                    ' matches the literal 1 written to 事業NO below; changing one without the other
                    ' would make them disagree.
                    Dim w地単事業NO As Decimal = 1
                    Dim wINSERT As String = "insert into 分解ファイル("
                    wINSERT += "  NENDO"
                    wINSERT += " ,TUKI"
                    wINSERT += " ,TUKI_S"
                    wINSERT += " ,TCD"
                    wINSERT += " ,HCD"

                    wINSERT += " ,帳票CD"
                    wINSERT += " ,被保CD"
                    wINSERT += " ,内訳CD"
                    wINSERT += " ,内訳NM"

                    wINSERT += " ,事業NO"
                    wINSERT += " ,事業CD"

                    wINSERT += " ,件数"
                    wINSERT += " ,日数"
                    wINSERT += " ,費用額"
                    wINSERT += " ,保険者負担"
                    wINSERT += " ,一部負担"
                    wINSERT += " ,他法負担"
                    wINSERT += ")"
                    wINSERT += " values("

                    ' The fallback 内訳NM joins a fixed prefix with the 事業名 that Refer finds for NO
                    ' 1 and this row's NENDO, TCD and HCD, doubling quotes in the looked-up name.
                    ' 事業CD comes from Refer2 on the same condition and is inserted without quotes.
                    wINSERT += " '" & dr.Item("tb1_NENDO") & "'"

                    '処理年月
                    wINSERT += ",'" & dr.Item("tb1_TUKI") & "'"
                    '診療年月
                    wINSERT += ",'" & DateAdd("m", -3, dr.Item("tb1_TUKI")) & "'"
                    '都道府県番号
                    wINSERT += "," & dr.Item("tb1_TCD") & ""
                    '保険者番号
                    wINSERT += "," & dr.Item("tb1_HCD") & ""
                    '帳票CD
                    wINSERT += "," & 1 & ""
                    '被保CD
                    wINSERT += "," & gDIV & ""
                    '内訳CD
                    wINSERT += "," & 6 & ""
                    '内訳NM
                    wINSERT += ",'" & If(g内訳NM <> "", Replace(g内訳NM, "'", "''"), "入院時食事療養費以外分　－　" & Replace(Refer("地単事業設定", "事業名", "NO = " & w地単事業NO & " And NENDO = '" & dr.Item("tb1_NENDO") & "' And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD") & "", ""), "'", "''")) & "'"

                    '事業No.
                    wINSERT += "," & 1 & ""
                    '事業CD
                    wINSERT += "," & Refer2("地単事業設定", "CD", "NO = " & w地単事業NO & " And NENDO = '" & dr.Item("tb1_NENDO") & "' And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD") & "", "") & ""

                    '件数
                    wINSERT += "," & dr.Item("tb1_T61") & ""
                    '日数
                    wINSERT += "," & dr.Item("tb1_T62") & ""
                    '費用額
                    wINSERT += "," & dr.Item("tb1_T63") & ""
                    '保険者負担
                    wINSERT += "," & dr.Item("tb1_T64") & ""
                    '一部負担
                    wINSERT += "," & dr.Item("tb1_T65") & ""
                    '他法負担
                    wINSERT += "," & dr.Item("tb1_T66") & ""

                    ' T61 to T66 fill 件数 through 他法負担 in order, the same layout 保険給付分05 uses for
                    ' T51 to T56.
                    wINSERT += ");"

                    _database.ExecuteSql(wINSERT, -1)
                Loop
            End If
            wret = True
            GoTo STP_END
        Catch ex As Exception
            Dim wMsg As String
            ' Uses the same wrapping as 保険給付分05, tagged with this method's name.
            wMsg = "保険給付分06 " & ex.Message
            Throw New Exception(wMsg, ex)
        Finally
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try
STP_END:
        Return wret
    End Function

    ''' <summary>
    '''7. 訪問看護療養費等（再掲）
    ''' </summary>
    Public Function 保険給付分07(ByVal gS_TUKI As String, ByVal gE_TUKI As String, ByVal gDIV As Integer, ByVal g内訳NM As String) As Boolean
        Dim dr As OdbcDataReader = Nothing
        Dim wret As Boolean = False

        Dim wSQL As String = "select "
        wSQL += " tb1.NENDO as tb1_NENDO"
        wSQL += ",tb1.TUKI as tb1_TUKI"
        wSQL += ",tb1.TCD as tb1_TCD"
        wSQL += ",tb1.HCD as tb1_HCD"
        wSQL += ",tb1.T71 as tb1_T71"
        wSQL += ",tb1.T72 as tb1_T72"
        wSQL += ",tb1.T73 as tb1_T73"
        wSQL += ",tb1.T74 as tb1_T74"
        wSQL += ",tb1.T75 as tb1_T75"
        wSQL += ",tb1.T76 as tb1_T76"
        wSQL += " from 保険給付 as tb1"
        wSQL += "  where tb1.TUKI between '" & Replace(gS_TUKI, "'", "''") & "' and '" & Replace(gE_TUKI, "'", "''") & "'"
        wSQL += " and tb1.TCD = " & PrefectureNumber.ToString & ""
        wSQL += " and tb1.HCD = " & InsurerNumber.ToString & ""
        wSQL += " and tb1.DIV = " & gDIV & ";"
        Try
            dr = _database.ExecuteSql2(wSQL, -1)    'SQL文の実行
            If dr.HasRows Then         'データが取得できた場合
                Do While (dr.Read() = True)     'データが取得できる間繰り返す
                    ' Business number 2 drives both lookups and must match the literal 2 written
                    ' to 事業NO. Otherwise this method repeats 保険給付分06 with T71–T76 and 内訳CD 7.
                    Dim w地単事業NO As Decimal = 2
                    Dim wINSERT As String = "insert into 分解ファイル("
                    wINSERT += "  NENDO"
                    wINSERT += " ,TUKI"
                    wINSERT += " ,TUKI_S"
                    wINSERT += " ,TCD"
                    wINSERT += " ,HCD"

                    wINSERT += " ,帳票CD"
                    wINSERT += " ,被保CD"
                    wINSERT += " ,内訳CD"
                    wINSERT += " ,内訳NM"

                    wINSERT += " ,事業NO"
                    wINSERT += " ,事業CD"

                    wINSERT += " ,件数"
                    wINSERT += " ,日数"
                    wINSERT += " ,費用額"
                    wINSERT += " ,保険者負担"
                    wINSERT += " ,一部負担"
                    wINSERT += " ,他法負担"
                    wINSERT += ")"
                    wINSERT += " values("

                    ' Because VB's If operator evaluates only the chosen branch, the Refer name
                    ' lookup runs only when g内訳NM is empty. The Refer2 code lookup runs for every
                    ' row.
                    wINSERT += " '" & dr.Item("tb1_NENDO") & "'"

                    '処理年月
                    wINSERT += ",'" & dr.Item("tb1_TUKI") & "'"
                    '診療年月
                    wINSERT += ",'" & DateAdd("m", -3, dr.Item("tb1_TUKI")) & "'"
                    '都道府県番号
                    wINSERT += "," & dr.Item("tb1_TCD") & ""
                    '保険者番号
                    wINSERT += "," & dr.Item("tb1_HCD") & ""
                    '帳票CD
                    wINSERT += "," & 1 & ""
                    '被保CD
                    wINSERT += "," & gDIV & ""
                    '内訳CD
                    wINSERT += "," & 7 & ""
                    '内訳NM
                    wINSERT += ",'" & If(g内訳NM <> "", Replace(g内訳NM, "'", "''"), "入院時食事療養費以外分　－　" & Replace(Refer("地単事業設定", "事業名", "NO = " & w地単事業NO & " And NENDO = '" & dr.Item("tb1_NENDO") & "' And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD") & "", ""), "'", "''")) & "'"

                    '事業No.
                    wINSERT += "," & 2 & ""
                    '事業CD
                    wINSERT += "," & Refer2("地単事業設定", "CD", "NO = " & w地単事業NO & " And NENDO = '" & dr.Item("tb1_NENDO") & "' And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD") & "", "") & ""

                    '件数
                    wINSERT += "," & dr.Item("tb1_T71") & ""
                    '日数
                    wINSERT += "," & dr.Item("tb1_T72") & ""
                    '費用額
                    wINSERT += "," & dr.Item("tb1_T73") & ""
                    '保険者負担
                    wINSERT += "," & dr.Item("tb1_T74") & ""
                    '一部負担
                    wINSERT += "," & dr.Item("tb1_T75") & ""
                    '他法負担
                    wINSERT += "," & dr.Item("tb1_T76") & ""

                    wINSERT += ");"

                    ' Each row of the T71–T76 group becomes one 分解ファイル row.
                    _database.ExecuteSql(wINSERT, -1)
                Loop
            End If
            wret = True
            GoTo STP_END
        Catch ex As Exception
            Dim wMsg As String
            wMsg = "保険給付分07 " & ex.Message
            ' Uses the same wrapping as the other two methods, tagged with this method's name.
            Throw New Exception(wMsg, ex)
        Finally
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try
STP_END:
        Return wret
    End Function

End Class
