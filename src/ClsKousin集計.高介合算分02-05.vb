' Copies one section of the 高介合算 amounts into 分解ファイル. There is one method per section: 高介合算分02
' reads T21–T23, 03 reads T31–T33, 04 reads T41–T43 and 05 reads T51–T53. Each method selects the
' rows for the class's PrefectureNumber and InsurerNumber, the given DIV and the TUKI range, then
' inserts one row through _database for each row it reads. Every inserted row gets form code 7,
' the caller's DIV as 被保CD, the section number as 内訳CD and a 事業NO one lower. That 事業NO also keys
' the name and code lookups in 地単事業設定. Nothing here deletes or checks for existing rows, so a
' repeated call issues the same inserts again.
Imports System.Data.Odbc

Partial Public Class ClsKousin集計

#Region "高額介護合算決定支給額通知書 第２項から第５項"
    ''' <summary>
    ''' Section 2 writes 内訳CD 2 and 事業NO 1. gS_TUKI and gE_TUKI bound TUKI, gDIV filters DIV and is
    ''' stored as 被保CD, and a non-empty g内訳NM replaces the looked-up label.
    ''' </summary>
    Public Function 高介合算分02(ByVal gS_TUKI As String, ByVal gE_TUKI As String, gDIV As Integer, ByVal g内訳NM As String) As Boolean
        Dim rd As OdbcDataReader = Nothing
        Dim rtn As Boolean = False

        Dim sql As String = "select "
        sql = sql & " tb1.NENDO as tb1_NENDO"
        sql = sql & ",tb1.TUKI as tb1_TUKI"
        sql = sql & ",tb1.TCD as tb1_TCD"
        sql = sql & ",tb1.HCD as tb1_HCD"
        sql = sql & ",tb1.T21 as tb1_T21"
        sql = sql & ",tb1.T22 as tb1_T22"
        sql = sql & ",tb1.T23 as tb1_T23"
        sql = sql & " from 高介合算 as tb1"
        ' Quotes in the month bounds are doubled so they stay inside the string literals. BETWEEN
        ' includes both bounds, so passing the same month twice selects just that month.
        sql = sql & "  where tb1.TUKI between '" & Replace(gS_TUKI, "'", "''") & "' and '" & Replace(gE_TUKI, "'", "''") & "' and "
        ' PrefectureNumber and InsurerNumber come from the class, so only rows for the current
        ' prefecture and insurer are split.
        sql = sql & "tb1.TCD = " & PrefectureNumber.ToString & " and "
        sql = sql & "tb1.HCD = " & InsurerNumber.ToString & " and "
        sql = sql & "tb1.DIV = " & gDIV & ""
        sql = sql & ";"

        Try
            ' The reader stays open while the loop runs inserts on the same _database object; it
            ' is released only in the Finally block.
            rd = _database.ExecuteSql2(sql, -1)

            ' With no matching rows nothing is inserted and the method still reports success.
            If rd.HasRows Then

                While rd.Read
                    Dim t_sql As String
                    ' k selects the 地単事業設定 row (NO = k) for this section. It is 1 here and rises
                    ' by one per section, up to 4 in 高介合算分05.
                    Dim k As Decimal = 1

                    t_sql = "insert into 分解ファイル("
                    t_sql = t_sql & "  NENDO"
                    t_sql = t_sql & " ,TUKI"
                    t_sql = t_sql & " ,TUKI_S"
                    t_sql = t_sql & " ,TCD"
                    t_sql = t_sql & " ,HCD"
                    t_sql = t_sql & " ,帳票CD"
                    t_sql = t_sql & " ,被保CD"
                    t_sql = t_sql & " ,内訳CD"
                    t_sql = t_sql & " ,内訳NM"
                    t_sql = t_sql & " ,事業NO"
                    t_sql = t_sql & " ,事業CD"
                    t_sql = t_sql & " ,支払義務"
                    t_sql = t_sql & " ,支払済"
                    t_sql = t_sql & " ,徴収金"
                    t_sql = t_sql & ")"
                    t_sql = t_sql & " values("
                    t_sql = t_sql & " '" & rd("tb1_NENDO") & "'"
                    t_sql = t_sql & ",'" & rd("tb1_TUKI") & "'"
                    ' TUKI_S is TUKI moved back two months. DateAdd converts the value to a Date,
                    ' so a May month gives March of the same year and a February month gives
                    ' December of the year before. The Date is then written as text in the current
                    ' culture's date format.
                    t_sql = t_sql & ",'" & DateAdd("m", -2, rd("tb1_TUKI")) & "'"
                    t_sql = t_sql & "," & rd("tb1_TCD")
                    t_sql = t_sql & "," & rd("tb1_HCD")
                    ' 帳票CD is fixed at 7 for every section; the next two values are 被保CD (gDIV)
                    ' and 内訳CD (the section number, 2 here).
                    t_sql = t_sql & "," & 7
                    t_sql = t_sql & "," & gDIV
                    t_sql = t_sql & "," & 2
                    ' The If operator evaluates only the chosen branch, so the 事業名 lookup runs
                    ' only when g内訳NM is empty. That lookup is keyed by NO = k plus the current
                    ' row's NENDO, TCD and HCD. Either way, quotes in the label are doubled before
                    ' it goes into the literal.
                    t_sql = t_sql & ",'" & Replace(If(g内訳NM <> "", g内訳NM, "地方単独事業分　－　" & Refer("地単事業設定", "事業名", "NO = " & k & " And NENDO = '" & rd("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rd("tb1_TCD") & " And " & "HCD" & " = " & rd("tb1_HCD"), "")), "'", "''") & "'"
                    ' 事業NO equals k, so the recorded number matches the 地単事業設定 row the name and
                    ' code were taken from.
                    t_sql = t_sql & "," & 1
                    ' Unlike the label, the 事業CD lookup always runs, and its result is appended
                    ' without quotes, so it is emitted as a raw SQL value.
                    t_sql = t_sql & "," & Refer2("地単事業設定", "CD", "NO = " & k & " And NENDO = '" & rd("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rd("tb1_TCD") & " And " & "HCD" & " = " & rd("tb1_HCD"), "")
                    ' T21, T22 and T23 fill 支払義務, 支払済 and 徴収金 in that order, appended without
                    ' quotes.
                    t_sql = t_sql & "," & rd("tb1_T21")
                    t_sql = t_sql & "," & rd("tb1_T22")
                    t_sql = t_sql & "," & rd("tb1_T23")
                    t_sql = t_sql & ");"
                    ' Each insert runs immediately as its source row is read, one statement per
                    ' row.
                    _database.ExecuteSql(t_sql, -1)
                End While
            End If

            ' rtn becomes True only after every row is inserted. Any failure leaves through the
            ' Catch, so a False result is never returned.
            rtn = True

        Catch ex As Exception
            ' The method name is prefixed to the message so a caller running several sections can
            ' tell which one failed; the original exception is kept as the inner exception.
            Throw New Exception("高介合算分02 " & ex.Message, ex)
        Finally
            If rd IsNot Nothing Then rd.Dispose()
        End Try
        Return rtn
    End Function

    ''' <summary>
    ''' Section 3 follows the same flow as 高介合算分02 but reads T31–T33, writes 内訳CD 3 and uses 地単事業設定
    ''' NO 2 as 事業NO.
    ''' </summary>
    Public Function 高介合算分03(ByVal gS_TUKI As String, ByVal gE_TUKI As String, gDIV As Integer, ByVal g内訳NM As String) As Boolean
        Dim rd As OdbcDataReader = Nothing
        Dim rtn As Boolean = False

        Dim sql As String = "select "
        sql = sql & " tb1.NENDO as tb1_NENDO"
        sql = sql & ",tb1.TUKI as tb1_TUKI"
        sql = sql & ",tb1.TCD as tb1_TCD"
        sql = sql & ",tb1.HCD as tb1_HCD"
        sql = sql & ",tb1.T31 as tb1_T31"
        sql = sql & ",tb1.T32 as tb1_T32"
        sql = sql & ",tb1.T33 as tb1_T33"
        sql = sql & " from 高介合算 as tb1"
        sql = sql & "  where tb1.TUKI between '" & Replace(gS_TUKI, "'", "''") & "' and '" & Replace(gE_TUKI, "'", "''") & "' and "
        sql = sql & "tb1.TCD = " & PrefectureNumber.ToString & " and "
        sql = sql & "tb1.HCD = " & InsurerNumber.ToString & " and "
        sql = sql & "tb1.DIV = " & gDIV & ""
        sql = sql & ";"

        Try
            rd = _database.ExecuteSql2(sql, -1)

            If rd.HasRows Then

                While rd.Read
                    Dim t_sql As String
                    ' k = 2 keys both the 事業名 and the CD lookups for this section.
                    Dim k As Decimal = 2

                    t_sql = "insert into 分解ファイル("
                    t_sql = t_sql & "  NENDO"
                    t_sql = t_sql & " ,TUKI"
                    t_sql = t_sql & " ,TUKI_S"
                    t_sql = t_sql & " ,TCD"
                    t_sql = t_sql & " ,HCD"
                    t_sql = t_sql & " ,帳票CD"
                    t_sql = t_sql & " ,被保CD"
                    t_sql = t_sql & " ,内訳CD"
                    t_sql = t_sql & " ,内訳NM"
                    t_sql = t_sql & " ,事業NO"
                    t_sql = t_sql & " ,事業CD"
                    t_sql = t_sql & " ,支払義務"
                    t_sql = t_sql & " ,支払済"
                    t_sql = t_sql & " ,徴収金"
                    t_sql = t_sql & ")"
                    t_sql = t_sql & " values("
                    t_sql = t_sql & " '" & rd("tb1_NENDO") & "'"
                    t_sql = t_sql & ",'" & rd("tb1_TUKI") & "'"
                    t_sql = t_sql & ",'" & DateAdd("m", -2, rd("tb1_TUKI")) & "'"
                    t_sql = t_sql & "," & rd("tb1_TCD")
                    t_sql = t_sql & "," & rd("tb1_HCD")
                    t_sql = t_sql & "," & 7
                    t_sql = t_sql & "," & gDIV
                    ' 内訳CD 3 marks this section's rows in 分解ファイル.
                    t_sql = t_sql & "," & 3
                    t_sql = t_sql & ",'" & Replace(If(g内訳NM <> "", g内訳NM, "地方単独事業分　－　" & Refer("地単事業設定", "事業名", "NO = " & k & " And NENDO = '" & rd("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rd("tb1_TCD") & " And " & "HCD" & " = " & rd("tb1_HCD"), "")), "'", "''") & "'"
                    ' 事業NO 2 matches k.
                    t_sql = t_sql & "," & 2
                    t_sql = t_sql & "," & Refer2("地単事業設定", "CD", "NO = " & k & " And NENDO = '" & rd("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rd("tb1_TCD") & " And " & "HCD" & " = " & rd("tb1_HCD"), "")
                    ' T31, T32 and T33 fill 支払義務, 支払済 and 徴収金.
                    t_sql = t_sql & "," & rd("tb1_T31")
                    t_sql = t_sql & "," & rd("tb1_T32")
                    t_sql = t_sql & "," & rd("tb1_T33")
                    t_sql = t_sql & ");"
                    _database.ExecuteSql(t_sql, -1)
                End While
            End If

            rtn = True

        Catch ex As Exception
            ' The prefix names section 3 in the rethrown message.
            Throw New Exception("高介合算分03 " & ex.Message, ex)
        Finally
            If rd IsNot Nothing Then rd.Dispose()
        End Try
        Return rtn
    End Function

    ''' <summary>
    ''' Section 4 follows the same flow but reads T41–T43, writes 内訳CD 4 and uses 地単事業設定 NO 3 as
    ''' 事業NO.
    ''' </summary>
    Public Function 高介合算分04(ByVal gS_TUKI As String, ByVal gE_TUKI As String, gDIV As Integer, ByVal g内訳NM As String) As Boolean
        Dim rd As OdbcDataReader = Nothing
        Dim rtn As Boolean = False

        Dim sql As String = "select "
        sql = sql & " tb1.NENDO as tb1_NENDO"
        sql = sql & ",tb1.TUKI as tb1_TUKI"
        sql = sql & ",tb1.TCD as tb1_TCD"
        sql = sql & ",tb1.HCD as tb1_HCD"
        sql = sql & ",tb1.T41 as tb1_T41"
        sql = sql & ",tb1.T42 as tb1_T42"
        sql = sql & ",tb1.T43 as tb1_T43"
        sql = sql & " from 高介合算 as tb1"
        sql = sql & "  where tb1.TUKI between '" & Replace(gS_TUKI, "'", "''") & "' and '" & Replace(gE_TUKI, "'", "''") & "' and "
        sql = sql & "tb1.TCD = " & PrefectureNumber.ToString & " and "
        sql = sql & "tb1.HCD = " & InsurerNumber.ToString & " and "
        sql = sql & "tb1.DIV = " & gDIV & ""
        sql = sql & ";"

        Try
            rd = _database.ExecuteSql2(sql, -1)

            If rd.HasRows Then

                While rd.Read
                    Dim t_sql As String
                    ' k = 3 keys both the 事業名 and the CD lookups for this section.
                    Dim k As Decimal = 3

                    t_sql = "insert into 分解ファイル("
                    t_sql = t_sql & "  NENDO"
                    t_sql = t_sql & " ,TUKI"
                    t_sql = t_sql & " ,TUKI_S"
                    t_sql = t_sql & " ,TCD"
                    t_sql = t_sql & " ,HCD"
                    t_sql = t_sql & " ,帳票CD"
                    t_sql = t_sql & " ,被保CD"
                    t_sql = t_sql & " ,内訳CD"
                    t_sql = t_sql & " ,内訳NM"
                    t_sql = t_sql & " ,事業NO"
                    t_sql = t_sql & " ,事業CD"
                    t_sql = t_sql & " ,支払義務"
                    t_sql = t_sql & " ,支払済"
                    t_sql = t_sql & " ,徴収金"
                    t_sql = t_sql & ")"
                    t_sql = t_sql & " values("
                    t_sql = t_sql & " '" & rd("tb1_NENDO") & "'"
                    t_sql = t_sql & ",'" & rd("tb1_TUKI") & "'"
                    t_sql = t_sql & ",'" & DateAdd("m", -2, rd("tb1_TUKI")) & "'"
                    t_sql = t_sql & "," & rd("tb1_TCD")
                    t_sql = t_sql & "," & rd("tb1_HCD")
                    t_sql = t_sql & "," & 7
                    t_sql = t_sql & "," & gDIV
                    ' 内訳CD 4 marks this section's rows.
                    t_sql = t_sql & "," & 4
                    t_sql = t_sql & ",'" & Replace(If(g内訳NM <> "", g内訳NM, "地方単独事業分　－　" & Refer("地単事業設定", "事業名", "NO = " & k & " And NENDO = '" & rd("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rd("tb1_TCD") & " And " & "HCD" & " = " & rd("tb1_HCD"), "")), "'", "''") & "'"
                    ' 事業NO 3 matches k.
                    t_sql = t_sql & "," & 3
                    t_sql = t_sql & "," & Refer2("地単事業設定", "CD", "NO = " & k & " And NENDO = '" & rd("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rd("tb1_TCD") & " And " & "HCD" & " = " & rd("tb1_HCD"), "")
                    ' T41, T42 and T43 fill 支払義務, 支払済 and 徴収金.
                    t_sql = t_sql & "," & rd("tb1_T41")
                    t_sql = t_sql & "," & rd("tb1_T42")
                    t_sql = t_sql & "," & rd("tb1_T43")
                    t_sql = t_sql & ");"
                    _database.ExecuteSql(t_sql, -1)
                End While
            End If

            rtn = True

        Catch ex As Exception
            ' The prefix names section 4 in the rethrown message.
            Throw New Exception("高介合算分04 " & ex.Message, ex)
        Finally
            If rd IsNot Nothing Then rd.Dispose()
        End Try
        Return rtn
    End Function

    ''' <summary>
    ''' Section 5 follows the same flow but reads T51–T53, writes 内訳CD 5 and uses 地単事業設定 NO 4 as
    ''' 事業NO.
    ''' </summary>
    Public Function 高介合算分05(ByVal gS_TUKI As String, ByVal gE_TUKI As String, gDIV As Integer, ByVal g内訳NM As String) As Boolean
        Dim rd As OdbcDataReader = Nothing
        Dim rtn As Boolean = False

        Dim sql As String = "select "
        sql = sql & " tb1.NENDO as tb1_NENDO"
        sql = sql & ",tb1.TUKI as tb1_TUKI"
        sql = sql & ",tb1.TCD as tb1_TCD"
        sql = sql & ",tb1.HCD as tb1_HCD"
        sql = sql & ",tb1.T51 as tb1_T51"
        sql = sql & ",tb1.T52 as tb1_T52"
        sql = sql & ",tb1.T53 as tb1_T53"
        sql = sql & " from 高介合算 as tb1"
        sql = sql & "  where tb1.TUKI between '" & Replace(gS_TUKI, "'", "''") & "' and '" & Replace(gE_TUKI, "'", "''") & "' and "
        sql = sql & "tb1.TCD = " & PrefectureNumber.ToString & " and "
        sql = sql & "tb1.HCD = " & InsurerNumber.ToString & " and "
        sql = sql & "tb1.DIV = " & gDIV & ""
        sql = sql & ";"

        Try
            rd = _database.ExecuteSql2(sql, -1)

            If rd.HasRows Then

                While rd.Read
                    Dim t_sql As String
                    ' k = 4 is the highest 地単事業設定 NO used by these four sections.
                    Dim k As Decimal = 4

                    t_sql = "insert into 分解ファイル("
                    t_sql = t_sql & "  NENDO"
                    t_sql = t_sql & " ,TUKI"
                    t_sql = t_sql & " ,TUKI_S"
                    t_sql = t_sql & " ,TCD"
                    t_sql = t_sql & " ,HCD"
                    t_sql = t_sql & " ,帳票CD"
                    t_sql = t_sql & " ,被保CD"
                    t_sql = t_sql & " ,内訳CD"
                    t_sql = t_sql & " ,内訳NM"
                    t_sql = t_sql & " ,事業NO"
                    t_sql = t_sql & " ,事業CD"
                    t_sql = t_sql & " ,支払義務"
                    t_sql = t_sql & " ,支払済"
                    t_sql = t_sql & " ,徴収金"
                    t_sql = t_sql & ")"
                    t_sql = t_sql & " values("
                    t_sql = t_sql & " '" & rd("tb1_NENDO") & "'"
                    t_sql = t_sql & ",'" & rd("tb1_TUKI") & "'"
                    t_sql = t_sql & ",'" & DateAdd("m", -2, rd("tb1_TUKI")) & "'"
                    t_sql = t_sql & "," & rd("tb1_TCD")
                    t_sql = t_sql & "," & rd("tb1_HCD")
                    t_sql = t_sql & "," & 7
                    t_sql = t_sql & "," & gDIV
                    ' 内訳CD 5 marks this section's rows.
                    t_sql = t_sql & "," & 5
                    t_sql = t_sql & ",'" & Replace(If(g内訳NM <> "", g内訳NM, "地方単独事業分　－　" & Refer("地単事業設定", "事業名", "NO = " & k & " And NENDO = '" & rd("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rd("tb1_TCD") & " And " & "HCD" & " = " & rd("tb1_HCD"), "")), "'", "''") & "'"
                    ' 事業NO 4 matches k.
                    t_sql = t_sql & "," & 4
                    t_sql = t_sql & "," & Refer2("地単事業設定", "CD", "NO = " & k & " And NENDO = '" & rd("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rd("tb1_TCD") & " And " & "HCD" & " = " & rd("tb1_HCD"), "")
                    ' T51, T52 and T53 fill 支払義務, 支払済 and 徴収金.
                    t_sql = t_sql & "," & rd("tb1_T51")
                    t_sql = t_sql & "," & rd("tb1_T52")
                    t_sql = t_sql & "," & rd("tb1_T53")
                    t_sql = t_sql & ");"
                    _database.ExecuteSql(t_sql, -1)
                End While
            End If

            rtn = True

        Catch ex As Exception
            ' The prefix names section 5 in the rethrown message.
            Throw New Exception("高介合算分05 " & ex.Message, ex)
        Finally
            If rd IsNot Nothing Then rd.Dispose()
        End Try
        ' Reached only after every selected row has been inserted, or when there were none.
        Return rtn
    End Function
#End Region
End Class
