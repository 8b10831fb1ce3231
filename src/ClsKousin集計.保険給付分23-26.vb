' Copies inpatient meal-cost figures from 保険給付 into 分解ファイル, one insert per source row, under four
' breakdown codes, 23 to 26. Each method selects the rows whose TUKI falls in the given range and
' whose TCD, HCD and DIV match the class's PrefectureNumber, its InsurerNumber and the given DIV.
' It then writes each row's keys, a start month three months earlier, 帳票CD 1, the DIV as 被保CD, its
' own 内訳CD, a label, 事業NO and 事業CD, and six amounts from its own T column group. Methods 23 and 24
' take a label suffix and 事業CD from 地単事業設定. Methods 25 and 26 use fixed labels and zeros. Option
' Strict Off lets the late-bound reader values be joined with & and passed to DateAdd.
Option Strict Off
Imports System.Data.Odbc
Partial Public Class ClsKousin集計

    ''' <summary>
    ''' Reads the T231 to T236 group of each matching 保険給付 row and writes it to 分解ファイル under 内訳CD
    ''' 23. gS_TUKI and gE_TUKI are both inclusive bounds. gDIV filters the source rows and is also
    ''' stored as 被保CD. A non-empty g内訳NM replaces the label that would otherwise be built.
    ''' </summary>
    Public Function 保険給付分23(ByVal gS_TUKI As String, ByVal gE_TUKI As String, ByVal gDIV As Integer,
    ByVal g内訳NM As String) As Boolean

        Dim reader As OdbcDataReader = Nothing
        Dim result As Boolean = False
        Dim strSQL As String = "select "
        strSQL = strSQL & " tb1.NENDO as tb1_NENDO"
        strSQL = strSQL & ",tb1.TUKI as tb1_TUKI"
        strSQL = strSQL & ",tb1.TCD as tb1_TCD"
        strSQL = strSQL & ",tb1.HCD as tb1_HCD"
        strSQL = strSQL & ",tb1.T231 as tb1_T231"
        strSQL = strSQL & ",tb1.T232 as tb1_T232"
        strSQL = strSQL & ",tb1.T233 as tb1_T233"
        strSQL = strSQL & ",tb1.T234 as tb1_T234"
        strSQL = strSQL & ",tb1.T235 as tb1_T235"
        strSQL = strSQL & ",tb1.T236 as tb1_T236"
        strSQL = strSQL & " from 保険給付 as tb1"
        strSQL = strSQL & "  where  "
        ' TUKI is compared as text with between, so both bounds are inclusive and must use the
        ' stored format. Single quotes in the bounds are doubled so that they stay inside the
        ' literal.
        strSQL = strSQL & "tb1.TUKI between " & "'" & Replace(gS_TUKI, "'", "''") & "' and '" & Replace(gE_TUKI, "'", "''") & "' and "
        ' The prefecture and insurer numbers come from class members, not parameters, and are
        ' written unquoted as numbers. All four methods filter on this same pair.
        strSQL = strSQL & "tb1.TCD = " & PrefectureNumber.ToString & " and "
        strSQL = strSQL & "tb1.HCD = " & InsurerNumber.ToString & " and "
        ' gDIV is an Integer, so it is added without quotes. The same value is written to 被保CD
        ' later, so each inserted row carries the DIV it was selected with.
        strSQL = strSQL & "tb1.DIV = " & gDIV & ";"
        Try
            ' One reader walks the whole result. Each row's insert goes out through a separate
            ' ExecuteSql call while that reader is still open.
            reader = _database.ExecuteSql2(strSQL, -1)
            ' When no rows match, nothing is inserted and the method still returns True.
            If reader.HasRows Then
                Do While reader.Read
                    Dim innersql As String
                    ' wNo is the NO key for the 地単事業設定 lookups below. The literal 8 written to
                    ' 事業NO must stay equal to it, or the stored 事業NO will not match the row its
                    ' name and CD came from.
                    Dim wNo As Decimal = 8
                    ' The column list and the values list below are matched by position. Any
                    ' column added or moved here needs the same change in the values.
                    innersql = "insert into 分解ファイル("
                    innersql = innersql & "  NENDO"
                    innersql = innersql & " ,TUKI"
                    innersql = innersql & " ,TUKI_S"
                    innersql = innersql & " ,TCD"
                    innersql = innersql & " ,HCD"
                    innersql = innersql & " ,帳票CD"
                    innersql = innersql & " ,被保CD"
                    innersql = innersql & " ,内訳CD"
                    innersql = innersql & " ,内訳NM"
                    innersql = innersql & " ,事業NO"                                                      '2018/11/06
                    innersql = innersql & " ,事業CD"                                                      '2018/11/06
                    innersql = innersql & " ,件数"
                    innersql = innersql & " ,日数"
                    innersql = innersql & " ,費用額"
                    innersql = innersql & " ,保険者負担"
                    innersql = innersql & " ,一部負担"
                    innersql = innersql & " ,他法負担"
                    innersql = innersql & ")"
                    innersql = innersql & " values("
                    ' NENDO and TUKI are quoted as text. TCD and HCD follow unquoted as numbers.
                    innersql = innersql & " '" & reader.Item("tb1_NENDO") & "'"
                    innersql = innersql & ",'" & reader.Item("tb1_TUKI") & "'"
                    ' TUKI_S is TUKI moved back three months by late-bound DateAdd. For example,
                    ' 2019/05/31 gives 2019/02/28, because DateAdd clamps to the last day of the
                    ' shorter month. The resulting Date becomes text through & in the current
                    ' culture's format before it is quoted.
                    innersql = innersql & ",'" & DateAdd("m", -3, reader.Item("tb1_TUKI")) & "'"
                    innersql = innersql & "," & reader.Item("tb1_TCD")
                    innersql = innersql & "," & reader.Item("tb1_HCD")
                    ' 帳票CD is fixed at 1 in all four methods.
                    innersql = innersql & "," & 1                                                         '2018/11/06
                    innersql = innersql & "," & gDIV
                    ' 内訳CD 23 belongs with the T231 to T236 columns read above. Keep the code and
                    ' the column group together when editing or copying a method.
                    innersql = innersql & "," & 23
                    ' With an empty g内訳NM, the label is a fixed prefix plus the 事業名 that Refer
                    ' returns for this row's NENDO, TCD and HCD with NO = wNo. A name supplied by
                    ' the caller is used as given, after its quotes are doubled.
                    innersql = innersql & ",'" & If(g内訳NM <> "", Replace(g内訳NM, "'", "''"),
                                            "入院時食事療養費分　－　" & Refer("地単事業設定", "事業名", "NO = " & wNo & " And NENDO = '" & reader.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader.Item("tb1_TCD") & " And " & "HCD" & " = " & reader.Item("tb1_HCD"), "")) & "'"
                    innersql = innersql & "," & 8
                    ' 事業CD comes from the same 地単事業設定 row through Refer2 and is appended without
                    ' quotes, so it enters the SQL as a bare literal.
                    innersql = innersql & "," & Refer2("地単事業設定", "CD", "NO = " & wNo & " And NENDO = '" & reader.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader.Item("tb1_TCD") & " And " & "HCD" & " = " & reader.Item("tb1_HCD"), "")
                    ' The six amounts map by position to 件数, 日数, 費用額, 保険者負担, 一部負担 and 他法負担. So
                    ' T231 becomes 件数 and T236 becomes 他法負担, and reordering either list breaks the
                    ' mapping.
                    innersql = innersql & "," & reader.Item("tb1_T231")
                    innersql = innersql & "," & reader.Item("tb1_T232")
                    innersql = innersql & "," & reader.Item("tb1_T233")
                    innersql = innersql & "," & reader.Item("tb1_T234")
                    innersql = innersql & "," & reader.Item("tb1_T235")
                    innersql = innersql & "," & reader.Item("tb1_T236")
                    innersql = innersql & ");"
                    ' Each row is inserted on its own. Nothing here removes earlier inserts if a
                    ' later one throws, and running the method twice for the same range inserts
                    ' the rows twice.
                    _database.ExecuteSql(innersql, -1)
                Loop
            End If
            ' Reached only after every selected row has been inserted.
            result = True
        Catch ex As Exception
            ' The method name is put in front of the message and the original exception is kept as
            ' InnerException, so the caller can tell which breakdown failed.
            Throw New Exception("保険給付分23 " & ex.Message, ex)
        Finally
            ' Runs on both success and failure. The Nothing test covers the case where ExecuteSql2
            ' throws before reader is assigned.
            If reader IsNot Nothing Then reader.Dispose()
        End Try
        ' The Catch always rethrows, so a normal return is always True. A failure reaches the
        ' caller as an exception, never as False.
        Return result
    End Function

    ''' <summary>
    ''' Same flow as 保険給付分23, but it reads T241 to T246, writes 内訳CD 24, and takes its label suffix
    ''' and 事業CD from the 地単事業設定 row with NO 9.
    ''' </summary>
    Public Function 保険給付分24(ByVal gS_TUKI As String, ByVal gE_TUKI As String, ByVal gDIV As Integer,
    ByVal g内訳NM As String) As Boolean

        Dim reader As OdbcDataReader = Nothing
        Dim result As Boolean = False
        Dim strSQL As String = "select "
        strSQL = strSQL & " tb1.NENDO as tb1_NENDO"
        strSQL = strSQL & ",tb1.TUKI as tb1_TUKI"
        strSQL = strSQL & ",tb1.TCD as tb1_TCD"
        strSQL = strSQL & ",tb1.HCD as tb1_HCD"
        strSQL = strSQL & ",tb1.T241 as tb1_T241"
        strSQL = strSQL & ",tb1.T242 as tb1_T242"
        strSQL = strSQL & ",tb1.T243 as tb1_T243"
        strSQL = strSQL & ",tb1.T244 as tb1_T244"
        strSQL = strSQL & ",tb1.T245 as tb1_T245"
        strSQL = strSQL & ",tb1.T246 as tb1_T246"
        strSQL = strSQL & " from 保険給付 as tb1"
        strSQL = strSQL & "  where  "
        ' Same inclusive text range with doubled quotes as in 保険給付分23.
        strSQL = strSQL & "tb1.TUKI between " & "'" & Replace(gS_TUKI, "'", "''") & "' and '" & Replace(gE_TUKI, "'", "''") & "' and "
        strSQL = strSQL & "tb1.TCD = " & PrefectureNumber.ToString & " and "
        strSQL = strSQL & "tb1.HCD = " & InsurerNumber.ToString & " and "
        strSQL = strSQL & "tb1.DIV = " & gDIV & ";"
        Try
            reader = _database.ExecuteSql2(strSQL, -1)
            If reader.HasRows Then
                Do While reader.Read
                    Dim innersql As String
                    ' wNo must stay equal to the 9 written to 事業NO below, since both identify the
                    ' same 地単事業設定 row.
                    Dim wNo As Decimal = 9
                    innersql = "insert into 分解ファイル("
                    innersql = innersql & "  NENDO"
                    innersql = innersql & " ,TUKI"
                    innersql = innersql & " ,TUKI_S"
                    innersql = innersql & " ,TCD"
                    innersql = innersql & " ,HCD"
                    innersql = innersql & " ,帳票CD"
                    innersql = innersql & " ,被保CD"
                    innersql = innersql & " ,内訳CD"
                    innersql = innersql & " ,内訳NM"
                    innersql = innersql & " ,事業NO"                                                      '2018/11/06
                    innersql = innersql & " ,事業CD"                                                      '2018/11/06
                    innersql = innersql & " ,件数"
                    innersql = innersql & " ,日数"
                    innersql = innersql & " ,費用額"
                    innersql = innersql & " ,保険者負担"
                    innersql = innersql & " ,一部負担"
                    innersql = innersql & " ,他法負担"
                    innersql = innersql & ")"
                    innersql = innersql & " values("
                    innersql = innersql & " '" & reader.Item("tb1_NENDO") & "'"
                    innersql = innersql & ",'" & reader.Item("tb1_TUKI") & "'"
                    ' TUKI_S is again three months before TUKI, with month-end days clamped.
                    innersql = innersql & ",'" & DateAdd("m", -3, reader.Item("tb1_TUKI")) & "'"
                    innersql = innersql & "," & reader.Item("tb1_TCD")
                    innersql = innersql & "," & reader.Item("tb1_HCD")
                    innersql = innersql & "," & 1                                                         '2018/11/06
                    innersql = innersql & "," & gDIV
                    ' 内訳CD 24 goes with the T241 to T246 group.
                    innersql = innersql & "," & 24
                    ' The default label uses the same 入院時食事療養費分 prefix as 保険給付分23. Rows from the
                    ' two methods differ in 内訳CD, in 事業NO and in the looked-up suffix.
                    innersql = innersql & ",'" & If(g内訳NM <> "", Replace(g内訳NM, "'", "''"),
                                            "入院時食事療養費分　－　" & Refer("地単事業設定", "事業名", "NO = " & wNo & " And NENDO = '" & reader.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader.Item("tb1_TCD") & " And " & "HCD" & " = " & reader.Item("tb1_HCD"), "")) & "'"    '2018/11/06
                    innersql = innersql & "," & 9
                    ' 事業CD is looked up with NO 9, the same key used for the label.
                    innersql = innersql & "," & Refer2("地単事業設定", "CD", "NO = " & wNo & " And NENDO = '" & reader.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader.Item("tb1_TCD") & " And " & "HCD" & " = " & reader.Item("tb1_HCD"), "")
                    ' T241 to T246 fill 件数 through 他法負担 in this order.
                    innersql = innersql & "," & reader.Item("tb1_T241")
                    innersql = innersql & "," & reader.Item("tb1_T242")
                    innersql = innersql & "," & reader.Item("tb1_T243")
                    innersql = innersql & "," & reader.Item("tb1_T244")
                    innersql = innersql & "," & reader.Item("tb1_T245")
                    innersql = innersql & "," & reader.Item("tb1_T246")
                    innersql = innersql & ");"
                    _database.ExecuteSql(innersql, -1)
                Loop
            End If
            result = True
        Catch ex As Exception
            ' The prefix names this method, so errors from 23 and 24 stay distinguishable.
            Throw New Exception("保険給付分24 " & ex.Message, ex)
        Finally
            If reader IsNot Nothing Then reader.Dispose()
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Same flow again for T251 to T256 under 内訳CD 25, but without any 地単事業設定 lookup.
    ''' </summary>
    Public Function 保険給付分25(ByVal gS_TUKI As String, ByVal gE_TUKI As String, ByVal gDIV As Integer,
    ByVal g内訳NM As String) As Boolean

        Dim reader As OdbcDataReader = Nothing
        Dim result As Boolean = False
        Dim strSQL As String = "select "
        strSQL = strSQL & " tb1.NENDO as tb1_NENDO"
        strSQL = strSQL & ",tb1.TUKI as tb1_TUKI"
        strSQL = strSQL & ",tb1.TCD as tb1_TCD"
        strSQL = strSQL & ",tb1.HCD as tb1_HCD"
        strSQL = strSQL & ",tb1.T251 as tb1_T251"
        strSQL = strSQL & ",tb1.T252 as tb1_T252"
        strSQL = strSQL & ",tb1.T253 as tb1_T253"
        strSQL = strSQL & ",tb1.T254 as tb1_T254"
        strSQL = strSQL & ",tb1.T255 as tb1_T255"
        strSQL = strSQL & ",tb1.T256 as tb1_T256"
        strSQL = strSQL & " from 保険給付 as tb1"
        strSQL = strSQL & "  where  "
        strSQL = strSQL & "tb1.TUKI between " & "'" & Replace(gS_TUKI, "'", "''") & "' and '" & Replace(gE_TUKI, "'", "''") & "' and "
        strSQL = strSQL & "tb1.TCD = " & PrefectureNumber.ToString & " and "
        strSQL = strSQL & "tb1.HCD = " & InsurerNumber.ToString & " and "
        strSQL = strSQL & "tb1.DIV = " & gDIV & ";"
        Try
            reader = _database.ExecuteSql2(strSQL, -1)
            ' When nothing matches, nothing is inserted and True is returned.
            If reader.HasRows Then
                Do While reader.Read
                    Dim innersql As String
                    innersql = "insert into 分解ファイル("
                    innersql = innersql & "  NENDO"
                    innersql = innersql & " ,TUKI"
                    innersql = innersql & " ,TUKI_S"
                    innersql = innersql & " ,TCD"
                    innersql = innersql & " ,HCD"
                    innersql = innersql & " ,帳票CD"
                    innersql = innersql & " ,被保CD"
                    innersql = innersql & " ,内訳CD"
                    innersql = innersql & " ,内訳NM"
                    innersql = innersql & " ,事業NO"                                                      '2018/11/06
                    innersql = innersql & " ,事業CD"                                                      '2018/11/06
                    innersql = innersql & " ,件数"
                    innersql = innersql & " ,日数"
                    innersql = innersql & " ,費用額"
                    innersql = innersql & " ,保険者負担"
                    innersql = innersql & " ,一部負担"
                    innersql = innersql & " ,他法負担"
                    innersql = innersql & ")"
                    innersql = innersql & " values("
                    innersql = innersql & " '" & reader.Item("tb1_NENDO") & "'"                           '年度
                    innersql = innersql & ",'" & reader.Item("tb1_TUKI") & "'"                            '月
                    ' TUKI_S is TUKI minus three months, as in the other methods.
                    innersql = innersql & ",'" & DateAdd("m", -3, reader.Item("tb1_TUKI")) & "'"          '月
                    innersql = innersql & "," & reader.Item("tb1_TCD")                                    '都道府件
                    innersql = innersql & "," & reader.Item("tb1_HCD")                                    '保険者
                    innersql = innersql & "," & 1                                                         '2018/11/06
                    innersql = innersql & "," & gDIV
                    ' 内訳CD 25 pairs with the T251 group.
                    innersql = innersql & "," & 25
                    ' The fallback label is fixed text here, not a looked-up name. A non-empty
                    ' g内訳NM still overrides it after its quotes are doubled.
                    innersql = innersql & ",'" & If(g内訳NM <> "", Replace(g内訳NM, "'", "''"), _
                                            "入院時食事療養費分　－　一般") & "'"
                    ' 事業NO and 事業CD are both written as 0, in place of the 地単事業設定 values that
                    ' methods 23 and 24 insert.
                    innersql = innersql & "," & 0                                                         '2018/11/06
                    innersql = innersql & "," & 0                                                         '2018/11/06
                    ' T251 to T256 fill 件数 through 他法負担 by position.
                    innersql = innersql & "," & reader.Item("tb1_T251")
                    innersql = innersql & "," & reader.Item("tb1_T252")
                    innersql = innersql & "," & reader.Item("tb1_T253")
                    innersql = innersql & "," & reader.Item("tb1_T254")
                    innersql = innersql & "," & reader.Item("tb1_T255")
                    innersql = innersql & "," & reader.Item("tb1_T256")
                    innersql = innersql & ");"
                    ' One insert per source row. A repeated call for the same range adds duplicate
                    ' rows.
                    _database.ExecuteSql(innersql, -1)
                Loop
            End If
            result = True
        Catch ex As Exception
            ' The method name goes in front of the message. The cause is kept as InnerException.
            Throw New Exception("保険給付分25 " & ex.Message, ex)
        Finally
            If reader IsNot Nothing Then reader.Dispose()
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Mirrors 保険給付分25 with the T261 to T266 group and 内訳CD 26. Its default label ends in 計 instead
    ''' of 一般.
    ''' </summary>
    Public Function 保険給付分26(ByVal gS_TUKI As String, ByVal gE_TUKI As String, ByVal gDIV As Integer,
    ByVal g内訳NM As String) As Boolean

        Dim reader As OdbcDataReader = Nothing
        Dim result As Boolean = False
        Dim strSQL As String = "select "
        strSQL = strSQL & " tb1.NENDO as tb1_NENDO"
        strSQL = strSQL & ",tb1.TUKI as tb1_TUKI"
        strSQL = strSQL & ",tb1.TCD as tb1_TCD"
        strSQL = strSQL & ",tb1.HCD as tb1_HCD"
        strSQL = strSQL & ",tb1.T261 as tb1_T261"
        strSQL = strSQL & ",tb1.T262 as tb1_T262"
        strSQL = strSQL & ",tb1.T263 as tb1_T263"
        strSQL = strSQL & ",tb1.T264 as tb1_T264"
        strSQL = strSQL & ",tb1.T265 as tb1_T265"
        strSQL = strSQL & ",tb1.T266 as tb1_T266"
        strSQL = strSQL & " from 保険給付 as tb1"
        strSQL = strSQL & "  where  "
        ' Both TUKI bounds are inclusive, and quotes are doubled before they are embedded.
        strSQL = strSQL & "tb1.TUKI between " & "'" & Replace(gS_TUKI, "'", "''") & "' and '" & Replace(gE_TUKI, "'", "''") & "' and "
        strSQL = strSQL & "tb1.TCD = " & PrefectureNumber.ToString & " and "
        strSQL = strSQL & "tb1.HCD = " & InsurerNumber.ToString & " and "
        strSQL = strSQL & "tb1.DIV = " & gDIV & ";"
        Try
            reader = _database.ExecuteSql2(strSQL, -1)
            If reader.HasRows Then
                Do While reader.Read
                    Dim innersql As String
                    innersql = "insert into 分解ファイル("
                    innersql = innersql & "  NENDO"
                    innersql = innersql & " ,TUKI"
                    innersql = innersql & " ,TUKI_S"
                    innersql = innersql & " ,TCD"
                    innersql = innersql & " ,HCD"
                    innersql = innersql & " ,帳票CD"
                    innersql = innersql & " ,被保CD"
                    innersql = innersql & " ,内訳CD"
                    innersql = innersql & " ,内訳NM"
                    innersql = innersql & " ,事業NO"                                                      '2018/11/06
                    innersql = innersql & " ,事業CD"                                                      '2018/11/06
                    innersql = innersql & " ,件数"
                    innersql = innersql & " ,日数"
                    innersql = innersql & " ,費用額"
                    innersql = innersql & " ,保険者負担"
                    innersql = innersql & " ,一部負担"
                    innersql = innersql & " ,他法負担"
                    innersql = innersql & ")"
                    innersql = innersql & " values("
                    innersql = innersql & " '" & reader.Item("tb1_NENDO") & "'"                           '年度
                    innersql = innersql & ",'" & reader.Item("tb1_TUKI") & "'"                            '月
                    ' TUKI_S is three months before TUKI. The Date is formatted by the current
                    ' culture when joined.
                    innersql = innersql & ",'" & DateAdd("m", -3, reader.Item("tb1_TUKI")) & "'"          '月
                    innersql = innersql & "," & reader.Item("tb1_TCD")                                    '都道府件
                    innersql = innersql & "," & reader.Item("tb1_HCD")                                    '保険者
                    innersql = innersql & "," & 1                                                         '2018/11/06
                    innersql = innersql & "," & gDIV
                    ' 内訳CD 26 pairs with the T261 group.
                    innersql = innersql & "," & 26
                    ' A non-empty g内訳NM replaces the fixed 計 label.
                    innersql = innersql & ",'" & If(g内訳NM <> "", Replace(g内訳NM, "'", "''"), _
                                            "入院時食事療養費分　－　計") & "'"
                    ' 事業NO and 事業CD are written as 0, as in 保険給付分25.
                    innersql = innersql & "," & 0                                                         '2018/11/06
                    innersql = innersql & "," & 0                                                         '2018/11/06
                    ' T261 to T266 fill 件数 through 他法負担 in the column order above.
                    innersql = innersql & "," & reader.Item("tb1_T261")
                    innersql = innersql & "," & reader.Item("tb1_T262")
                    innersql = innersql & "," & reader.Item("tb1_T263")
                    innersql = innersql & "," & reader.Item("tb1_T264")
                    innersql = innersql & "," & reader.Item("tb1_T265")
                    innersql = innersql & "," & reader.Item("tb1_T266")
                    innersql = innersql & ");"
                    _database.ExecuteSql(innersql, -1)
                Loop
            End If
            ' Set only after every row has been inserted.
            result = True
        Catch ex As Exception
            ' Failures are rethrown with this method's name in front, so callers never get False.
            Throw New Exception("保険給付分26 " & ex.Message, ex)
        Finally
            ' Disposes the reader whether or not an exception occurred, once it has been assigned.
            If reader IsNot Nothing Then reader.Dispose()
        End Try
        Return result
    End Function

End Class
