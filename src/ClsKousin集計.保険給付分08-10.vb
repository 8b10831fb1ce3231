' Copies benefit figures from 保険給付 into 分解ファイル for one month range, one DIV value, and this
' instance's PrefectureNumber and InsurerNumber, writing one insert per selected source row. Each
' of the three public functions selects a different group of six numeric columns and runs
' ExecuteSql2 to read them. For each row it builds an insert that fixes 帳票CD at 1, sets its own
' 内訳CD and 事業NO, and calls Refer and Refer2 against 地単事業設定 for the name and code. The functions
' differ only in those columns, codes and the error prefix, and they share the SqlText quoting
' helper.
Imports System.Web
Imports System.Data.Odbc

Partial Public Class ClsKousin集計

    ''' <summary>
    ''' Reads columns T81 to T86 and writes them with 内訳CD 8 and 事業NO 3. It returns True once every
    ''' row is inserted, and True also when no rows match; any failure is rethrown instead of
    ''' returning False.
    ''' </summary>
    Public Function 保険給付分08(ByVal gS_TUKI As String, ByVal gE_TUKI As String, ByVal gDIV As Integer, ByVal g内訳NM As String) As Boolean
        Dim oReader As OdbcDataReader = Nothing
        Dim blnReader As Boolean = False

        Dim wsql As String = "select "
        wsql &= " tb1.NENDO as tb1_NENDO"
        wsql &= ",tb1.TUKI as tb1_TUKI"
        wsql &= ",tb1.TCD as tb1_TCD"
        wsql &= ",tb1.HCD as tb1_HCD"
        wsql &= ",tb1.T81 as tb1_T81"
        wsql &= ",tb1.T82 as tb1_T82"
        wsql &= ",tb1.T83 as tb1_T83"
        wsql &= ",tb1.T84 as tb1_T84"
        wsql &= ",tb1.T85 as tb1_T85"
        wsql &= ",tb1.T86 as tb1_T86"
        wsql &= " from 保険給付 as tb1"
        ' Both ends of BETWEEN are inclusive, and each month bound has its quotes doubled because
        ' it is placed inside a quoted SQL literal.
        wsql &= "  where tb1.TUKI between '" & Replace(gS_TUKI, "'", "''") & "' and '" & Replace(gE_TUKI, "'", "''") & "'"
        wsql &= " and tb1.TCD = " & Me.PrefectureNumber.ToString()
        wsql &= " and tb1.HCD = " & Me.InsurerNumber.ToString()
        ' gDIV is appended as a bare number and is written again later as 被保CD, so the inserted
        ' rows carry the same DIV value used to filter them.
        wsql &= " and tb1.DIV = " & gDIV
        wsql &= ";"

        Try
            oReader = _database.ExecuteSql2(wsql, -1)
            ' When no rows match, the loop is skipped and blnReader is still set to True, so an
            ' empty range is not treated as an error.
            If oReader.HasRows = True Then
                Do Until oReader.Read() = False
                    ' wNo feeds the NO condition of both 地単事業設定 lookups and must stay equal to the
                    ' literal 3 written as 事業NO below. If the two drift apart, the name and code
                    ' would come from a different 事業 than the one recorded.
                    Dim wNo As Decimal = 3 '事業NO
                    Dim sql1 As String
                    sql1 = "insert into 分解ファイル("
                    sql1 &= "  NENDO"  '--年度
                    sql1 &= " ,TUKI"  '--月
                    sql1 &= " ,TUKI_S"  '--月 開始日
                    sql1 &= " ,TCD"  '--都道府県CD
                    sql1 &= " ,HCD"  '--保険者CD
                    sql1 &= " ,帳票CD"  '--帳票CD
                    sql1 &= " ,被保CD"  '--被保険者種別CD
                    sql1 &= " ,内訳CD"  '--内訳CD
                    sql1 &= " ,内訳NM"  '--内訳名称
                    sql1 &= " ,事業NO"  '--事業NO
                    sql1 &= " ,事業CD"  '--事業CD
                    sql1 &= " ,件数"  '--件数
                    sql1 &= " ,日数"  '--日数
                    sql1 &= " ,費用額"
                    sql1 &= " ,保険者負担"
                    sql1 &= " ,一部負担"
                    sql1 &= " ,他法負担"
                    sql1 &= ")"
                    sql1 &= " values("
                    sql1 &= " '" & SqlText(oReader("tb1_NENDO")) & "'"  '--年度
                    sql1 &= ",'" & SqlText(oReader("tb1_TUKI")) & "'"  '--月
                    ' DateAdd takes three months off the row's TUKI, so a June month gives March
                    ' of the same year and a January month gives October of the year before. The
                    ' resulting Date is turned into text by the default conversion, so its format
                    ' follows the current culture settings.
                    sql1 &= ",'" & DateAdd("m", -3, oReader("tb1_TUKI")) & "'" '--月 開始日
                    ' TCD and HCD are copied from the source row unquoted; because of the WHERE
                    ' clause they always equal PrefectureNumber and InsurerNumber.
                    sql1 &= "," & oReader("tb1_TCD") '--都道府県CD
                    sql1 &= "," & oReader("tb1_HCD") '--保険者CD
                    sql1 &= "," & 1 '--帳票CD
                    sql1 &= "," & gDIV '--被保険者種別CD
                    sql1 &= "," & 8 '--内訳CD
                    ' A non-empty g内訳NM is used as the name as it is, with quotes doubled.
                    ' Otherwise the name is the fixed prefix followed by the 事業名 from Refer,
                    ' filtered by NO, NENDO, TCD and HCD, and SqlText quotes the whole joined
                    ' string.
                    sql1 &= ",'" & If(g内訳NM <> "", Replace(g内訳NM, "'", "''"), SqlText("入院時食事療養費以外分　－　" & Refer("地単事業設定", "事業名",
                                                                               "NO = " & CStr(wNo) & " And NENDO = '" & SqlText(oReader("tb1_NENDO")) & "'" &
                                                                               " And " & "TCD" & " = " & oReader("tb1_TCD") &
                                                                               " And " & "HCD" & " = " & oReader("tb1_HCD"), ""))) & "'"
                    sql1 &= "," & 3 '--事業NO
                    ' The Refer2 result is appended without quotes, so the 事業CD value goes into
                    ' the SQL as a bare literal.
                    sql1 &= "," & Refer2("地単事業設定", "CD",
                                              "NO = " & CStr(wNo) & " And NENDO = '" & SqlText(oReader("tb1_NENDO")) & "'" &
                                              " And " & "TCD" & " = " & oReader("tb1_TCD") &
                                              " And " & "HCD" & " = " & oReader("tb1_HCD"), "")
                    ' The six source columns map in order to 件数, 日数, 費用額, 保険者負担, 一部負担 and 他法負担 and
                    ' are appended unquoted.
                    sql1 &= "," & oReader("tb1_T81") '--件数
                    sql1 &= "," & oReader("tb1_T82") '--日数
                    sql1 &= "," & oReader("tb1_T83")
                    sql1 &= "," & oReader("tb1_T84")
                    sql1 &= "," & oReader("tb1_T85")
                    sql1 &= "," & oReader("tb1_T86")
                    sql1 &= ");"
                    ' Each insert runs at once while the reader is still open. If a later row
                    ' fails, the inserts this method already ran for earlier rows are left in
                    ' place.
                    _database.ExecuteSql(sql1, -1)
                Loop
            End If
            blnReader = True
        Catch ex As Exception
            ' The method name is added in front of the message and the original exception is kept
            ' as InnerException, so callers can tell which of the three functions failed.
            Throw New Exception("保険給付分08 " & ex.Message, ex)
        Finally
            ' The reader is disposed here whether the loop finished or the wrapped exception is on
            ' its way out.
            If oReader IsNot Nothing Then
                oReader.Dispose()
            End If
        End Try
        Return blnReader
    End Function

    ''' <summary>
    ''' Same flow as 保険給付分08, but it reads T91 to T96 and writes 内訳CD 9 and 事業NO 4.
    ''' </summary>
    Public Function 保険給付分09(ByVal gS_TUKI As String, ByVal gE_TUKI As String, ByVal gDIV As Integer, ByVal g内訳NM As String) As Boolean
        Dim oReader As OdbcDataReader = Nothing
        Dim blnReader As Boolean = False

        Dim wsql As String = "select "
        wsql &= " tb1.NENDO as tb1_NENDO"
        wsql &= ",tb1.TUKI as tb1_TUKI"
        wsql &= ",tb1.TCD as tb1_TCD"
        wsql &= ",tb1.HCD as tb1_HCD"
        wsql &= ",tb1.T91 as tb1_T91"
        wsql &= ",tb1.T92 as tb1_T92"
        wsql &= ",tb1.T93 as tb1_T93"
        wsql &= ",tb1.T94 as tb1_T94"
        wsql &= ",tb1.T95 as tb1_T95"
        wsql &= ",tb1.T96 as tb1_T96"
        wsql &= " from 保険給付 as tb1"
        wsql &= "  where tb1.TUKI between '" & Replace(gS_TUKI, "'", "''") & "' and '" & Replace(gE_TUKI, "'", "''") & "'"
        wsql &= " and tb1.TCD = " & Me.PrefectureNumber.ToString()
        wsql &= " and tb1.HCD = " & Me.InsurerNumber.ToString()
        wsql &= " and tb1.DIV = " & gDIV
        wsql &= ";"

        Try
            oReader = _database.ExecuteSql2(wsql, -1)
            If oReader.HasRows = True Then
                Do Until oReader.Read() = False
                    ' This must match the 事業NO literal 4 so that both lookups and the inserted row
                    ' refer to the same 事業.
                    Dim wNo As Decimal = 4 '事業NO
                    Dim sql1 As String
                    sql1 = "insert into 分解ファイル("
                    sql1 &= "  NENDO"  '--年度
                    sql1 &= " ,TUKI"  '--月
                    sql1 &= " ,TUKI_S"  '--月 開始日
                    sql1 &= " ,TCD"  '--都道府県CD
                    sql1 &= " ,HCD"  '--保険者CD
                    sql1 &= " ,帳票CD"  '--帳票CD
                    sql1 &= " ,被保CD"  '--被保険者種別CD
                    sql1 &= " ,内訳CD"  '--内訳CD
                    sql1 &= " ,内訳NM"  '--内訳名称
                    sql1 &= " ,事業NO"  '--事業NO
                    sql1 &= " ,事業CD"  '--事業CD
                    sql1 &= " ,件数"  '--件数
                    sql1 &= " ,日数"  '--日数
                    sql1 &= " ,費用額"
                    sql1 &= " ,保険者負担"
                    sql1 &= " ,一部負担"
                    sql1 &= " ,他法負担"
                    sql1 &= ")"
                    sql1 &= " values("
                    sql1 &= " '" & SqlText(oReader("tb1_NENDO")) & "'"  '--年度
                    sql1 &= ",'" & SqlText(oReader("tb1_TUKI")) & "'"  '--月
                    ' As in 保険給付分08, TUKI_S is TUKI minus three months, formatted by the default
                    ' Date-to-text conversion.
                    sql1 &= ",'" & DateAdd("m", -3, oReader("tb1_TUKI")) & "'" '--月 開始日
                    sql1 &= "," & oReader("tb1_TCD") '--都道府県CD
                    sql1 &= "," & oReader("tb1_HCD") '--保険者CD
                    sql1 &= "," & 1 '--帳票CD
                    sql1 &= "," & gDIV '--被保険者種別CD
                    sql1 &= "," & 9 '--内訳CD
                    ' The same fixed prefix is used here as in 保険給付分08; only the NO value in the
                    ' lookup differs.
                    sql1 &= ",'" & If(g内訳NM <> "", Replace(g内訳NM, "'", "''"), SqlText("入院時食事療養費以外分　－　" & Refer("地単事業設定", "事業名",
                                                                               "NO = " & CStr(wNo) & " And NENDO = '" & SqlText(oReader("tb1_NENDO")) & "'" &
                                                                               " And " & "TCD" & " = " & oReader("tb1_TCD") &
                                                                               " And " & "HCD" & " = " & oReader("tb1_HCD"), ""))) & "'"
                    sql1 &= "," & 4 '--事業NO
                    sql1 &= "," & Refer2("地単事業設定", "CD",
                                              "NO = " & CStr(wNo) & " And NENDO = '" & SqlText(oReader("tb1_NENDO")) & "'" &
                                              " And " & "TCD" & " = " & oReader("tb1_TCD") &
                                              " And " & "HCD" & " = " & oReader("tb1_HCD"), "")
                    ' The order T91 to T96 must match the column list of the insert: 件数, 日数, 費用額,
                    ' 保険者負担, 一部負担, 他法負担.
                    sql1 &= "," & oReader("tb1_T91") '--件数
                    sql1 &= "," & oReader("tb1_T92") '--日数
                    sql1 &= "," & oReader("tb1_T93")
                    sql1 &= "," & oReader("tb1_T94")
                    sql1 &= "," & oReader("tb1_T95")
                    sql1 &= "," & oReader("tb1_T96")
                    sql1 &= ");"
                    _database.ExecuteSql(sql1, -1)
                Loop
            End If
            blnReader = True
        Catch ex As Exception
            Throw New Exception("保険給付分09 " & ex.Message, ex)
        Finally
            If oReader IsNot Nothing Then
                oReader.Dispose()
            End If
        End Try
        Return blnReader
    End Function

    ''' <summary>
    ''' Same flow again, reading T101 to T106 with 内訳CD 10 and 事業NO 5.
    ''' </summary>
    Public Function 保険給付分10(ByVal gS_TUKI As String, ByVal gE_TUKI As String, ByVal gDIV As Integer, ByVal g内訳NM As String) As Boolean
        Dim oReader As OdbcDataReader = Nothing
        Dim blnReader As Boolean = False

        Dim wsql As String = "select "
        wsql &= " tb1.NENDO as tb1_NENDO"
        wsql &= ",tb1.TUKI as tb1_TUKI"
        wsql &= ",tb1.TCD as tb1_TCD"
        wsql &= ",tb1.HCD as tb1_HCD"
        wsql &= ",tb1.T101 as tb1_T101"
        wsql &= ",tb1.T102 as tb1_T102"
        wsql &= ",tb1.T103 as tb1_T103"
        wsql &= ",tb1.T104 as tb1_T104"
        wsql &= ",tb1.T105 as tb1_T105"
        wsql &= ",tb1.T106 as tb1_T106"
        wsql &= " from 保険給付 as tb1"
        wsql &= "  where tb1.TUKI between '" & Replace(gS_TUKI, "'", "''") & "' and '" & Replace(gE_TUKI, "'", "''") & "'"
        wsql &= " and tb1.TCD = " & Me.PrefectureNumber.ToString()
        wsql &= " and tb1.HCD = " & Me.InsurerNumber.ToString()
        wsql &= " and tb1.DIV = " & gDIV
        wsql &= ";"

        Try
            oReader = _database.ExecuteSql2(wsql, -1)
            If oReader.HasRows = True Then
                Do Until oReader.Read() = False
                    ' This must match the 事業NO literal 5 written below.
                    Dim wNo As Decimal = 5 '事業NO
                    Dim sql1 As String
                    sql1 = "insert into 分解ファイル("
                    sql1 &= "  NENDO"  '--年度
                    sql1 &= " ,TUKI"  '--月
                    sql1 &= " ,TUKI_S"  '--月 開始日
                    sql1 &= " ,TCD"  '--都道府県CD
                    sql1 &= " ,HCD"  '--保険者CD
                    sql1 &= " ,帳票CD"  '--帳票CD
                    sql1 &= " ,被保CD"  '--被保険者種別CD
                    sql1 &= " ,内訳CD"  '--内訳CD
                    sql1 &= " ,内訳NM"  '--内訳名称
                    sql1 &= " ,事業NO"  '--事業NO
                    sql1 &= " ,事業CD"  '--事業CD
                    sql1 &= " ,件数"  '--件数
                    sql1 &= " ,日数"  '--日数
                    sql1 &= " ,費用額"
                    sql1 &= " ,保険者負担"
                    sql1 &= " ,一部負担"
                    sql1 &= " ,他法負担"
                    sql1 &= ")"
                    sql1 &= " values("
                    sql1 &= " '" & SqlText(oReader("tb1_NENDO")) & "'"  '--年度
                    sql1 &= ",'" & SqlText(oReader("tb1_TUKI")) & "'"  '--月
                    sql1 &= ",'" & DateAdd("m", -3, oReader("tb1_TUKI")) & "'" '--月 開始日
                    sql1 &= "," & oReader("tb1_TCD") '--都道府県CD
                    sql1 &= "," & oReader("tb1_HCD") '--保険者CD
                    sql1 &= "," & 1 '--帳票CD
                    sql1 &= "," & gDIV '--被保険者種別CD
                    sql1 &= "," & 10 '--内訳CD
                    ' When g内訳NM is empty, the name again takes the same fixed prefix, with the
                    ' 事業名 for NO 5 joined after it.
                    sql1 &= ",'" & If(g内訳NM <> "", Replace(g内訳NM, "'", "''"), SqlText("入院時食事療養費以外分　－　" & Refer("地単事業設定", "事業名",
                                                                               "NO = " & CStr(wNo) & " And NENDO = '" & SqlText(oReader("tb1_NENDO")) & "'" &
                                                                               " And " & "TCD" & " = " & oReader("tb1_TCD") &
                                                                               " And " & "HCD" & " = " & oReader("tb1_HCD"), ""))) & "'"
                    sql1 &= "," & 5 '--事業NO
                    sql1 &= "," & Refer2("地単事業設定", "CD",
                                              "NO = " & CStr(wNo) & " And NENDO = '" & SqlText(oReader("tb1_NENDO")) & "'" &
                                              " And " & "TCD" & " = " & oReader("tb1_TCD") &
                                              " And " & "HCD" & " = " & oReader("tb1_HCD"), "")
                    ' T101 to T106 go into the insert in the same order as the other two functions
                    ' use.
                    sql1 &= "," & oReader("tb1_T101") '--件数
                    sql1 &= "," & oReader("tb1_T102") '--日数
                    sql1 &= "," & oReader("tb1_T103")
                    sql1 &= "," & oReader("tb1_T104")
                    sql1 &= "," & oReader("tb1_T105")
                    sql1 &= "," & oReader("tb1_T106")
                    sql1 &= ");"
                    _database.ExecuteSql(sql1, -1)
                Loop
            End If
            blnReader = True
        Catch ex As Exception
            Throw New Exception("保険給付分10 " & ex.Message, ex)
        Finally
            If oReader IsNot Nothing Then
                oReader.Dispose()
            End If
        End Try
        Return blnReader
    End Function

    ''' <summary>
    ''' Converts any value to text and doubles single quotes so the result can be placed between the
    ''' quotes the callers write. Nothing and DBNull.Value become an empty string.
    ''' </summary>
    Private Shared Function SqlText(ByVal value As Object) As String
        Return Convert.ToString(value).Replace("'", "''")
    End Function

End Class
