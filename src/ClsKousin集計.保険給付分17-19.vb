' Copies 保険給付 rows for one month range, prefecture, insurer and DIV into 分解ファイル, one insert per
' source row. The three functions share one flow and differ only in the T17x/T18x/T19x column
' group read, the 内訳CD written (17, 18, 19) and the 地単事業設定 NO used (2, 3, 4). Each opens a reader
' with ExecuteSql2 and, while still reading it, issues every insert through ExecuteSql, so both
' calls use _database inside the loop. PrefectureNumber and InsurerNumber are read from the class
' at call time.
Imports System.Data.Odbc

Partial Public Class ClsKousin集計

    ''' <summary>
    ''' Returns True whether rows were copied or none matched; every failure comes out as an
    ''' exception, so False is never returned.
    ''' </summary>
    Public Function 保険給付分17(ByVal gS_TUKI As String, ByVal gE_TUKI As String, _
                                         ByVal gDIV As Integer, ByVal g内訳NM As String) As Boolean
        Dim dr As OdbcDataReader = Nothing
        Dim flg As Boolean

        Dim strSQL As String

        strSQL = "select "
        strSQL &= " tb1.NENDO as tb1_NENDO"
        strSQL &= ",tb1.TUKI as tb1_TUKI"
        strSQL &= ",tb1.TCD as tb1_TCD"
        strSQL &= ",tb1.HCD as tb1_HCD"
        strSQL &= ",tb1.T171 as tb1_T171"
        strSQL &= ",tb1.T172 as tb1_T172"
        strSQL &= ",tb1.T173 as tb1_T173"
        strSQL &= ",tb1.T174 as tb1_T174"
        strSQL &= ",tb1.T175 as tb1_T175"
        strSQL &= ",tb1.T176 as tb1_T176"
        strSQL &= " from 保険給付 as tb1"
        ' BETWEEN compares both bounds as text, inclusive at each end, after single quotes are
        ' doubled; gDIV and the two class numbers go in unquoted, so only rows for the current
        ' PrefectureNumber and InsurerNumber are read.
        strSQL &= "  where tb1.TUKI between '" & Replace(gS_TUKI, "'", "''") & "' and '" & Replace(gE_TUKI, "'", "''") & "' and tb1.TCD = " & PrefectureNumber.ToString() & " and tb1.HCD = " & InsurerNumber.ToString() & " and tb1.DIV = " & gDIV & ";"

        Try
            dr = _database.ExecuteSql2(strSQL, -1)
            If dr.HasRows = True Then
                While (dr.Read())
                    Dim str As String
                    ' no picks the 地単事業設定 row (NO = 2) used both for the default 内訳NM and for
                    ' 事業CD, and matches the 事業NO written below.
                    Dim no As Decimal = 2
                    str = "insert into 分解ファイル("
                    str &= "  NENDO"
                    str &= " ,TUKI"
                    str &= " ,TUKI_S"
                    str &= " ,TCD"
                    str &= " ,HCD"
                    str &= " ,帳票CD"
                    str &= " ,被保CD"
                    str &= " ,内訳CD"
                    str &= " ,内訳NM"
                    str &= " ,事業NO"
                    str &= " ,事業CD"
                    str &= " ,件数"
                    str &= " ,日数"
                    str &= " ,費用額"
                    str &= " ,保険者負担"
                    str &= " ,一部負担"
                    str &= " ,他法負担"
                    str &= ")"
                    str &= " values("
                    str &= " '" & dr("tb1_NENDO") & "'"
                    str &= ",'" & dr("tb1_TUKI") & "'"
                    ' TUKI_S is TUKI moved back three months by DateAdd, which needs TUKI to
                    ' convert to a date; month 5 gives month 2, and month 2 gives month 11 of the
                    ' year before. The Date result is inserted in its string form.
                    str &= ",'" & DateAdd("m", -3, dr("tb1_TUKI")) & "'"
                    str &= "," & dr("tb1_TCD")
                    str &= "," & dr("tb1_HCD")
                    ' 帳票CD is always 1, 被保CD repeats the gDIV filter, and 内訳CD 17 marks rows built
                    ' from the T17x columns.
                    str &= "," & 1
                    str &= "," & gDIV
                    str &= "," & 17

                    ' A non-empty g内訳NM is used as given, with quotes doubled; an empty one is
                    ' replaced by the fixed prefix plus the 事業名 looked up by NO and by this row's
                    ' NENDO, TCD and HCD, also with quotes doubled.
                    str &= ",'" & If(g内訳NM <> "", Replace(g内訳NM, "'", "''"), "入院時食事療養費分　－　" & Replace(Refer("地単事業設定", "事業名", "NO = " & no & " And NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), ""), "'", "''")) & "'"

                    str &= "," & 2
                    ' 事業CD comes from the same 地単事業設定 row through Refer2 and is inserted unquoted,
                    ' so it must render as a literal the database accepts.
                    str &= "," & Refer2("地単事業設定", "CD", "NO = " & no & " And NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")

                    ' The six T17x values fill 件数, 日数, 費用額, 保険者負担, 一部負担 and 他法負担 in that order,
                    ' unquoted, so they must be numeric.
                    str &= "," & dr("tb1_T171")
                    str &= "," & dr("tb1_T172")
                    str &= "," & dr("tb1_T173")
                    str &= "," & dr("tb1_T174")
                    str &= "," & dr("tb1_T175")
                    str &= "," & dr("tb1_T176")
                    str &= ");"
                    ' Each insert runs as soon as it is built; rows inserted before a later
                    ' failure stay written, since nothing in this method rolls them back.
                    _database.ExecuteSql(str, -1)
                End While
            End If
            ' Reached only after the loop ends, including when the query returned no rows.
            flg = True
        Catch e As Exception
            ' The function name is prefixed to the message and the original exception kept as
            ' inner, so callers can tell which of 17, 18 or 19 failed.
            Throw New Exception("保険給付分17 " & e.Message, e)
        Finally
            ' Runs on success and on failure; dr is still Nothing if ExecuteSql2 threw before
            ' returning a reader.
            If dr IsNot Nothing Then dr.Dispose()
        End Try

        Return flg

    End Function

    ''' <summary>
    ''' Same flow as 保険給付分17, but reads T181 to T186, writes 内訳CD 18 and 事業NO 3, and looks up 地単事業設定
    ''' with NO = 3.
    ''' </summary>
    Public Function 保険給付分18(ByVal gS_TUKI As String, ByVal gE_TUKI As String, _
                                         ByVal gDIV As Integer, ByVal g内訳NM As String) As Boolean
        Dim dr As OdbcDataReader = Nothing
        Dim flg As Boolean

        Dim strSQL As String

        strSQL = "select "
        strSQL &= " tb1.NENDO as tb1_NENDO"
        strSQL &= ",tb1.TUKI as tb1_TUKI"
        strSQL &= ",tb1.TCD as tb1_TCD"
        strSQL &= ",tb1.HCD as tb1_HCD"
        strSQL &= ",tb1.T181 as tb1_T181"
        strSQL &= ",tb1.T182 as tb1_T182"
        strSQL &= ",tb1.T183 as tb1_T183"
        strSQL &= ",tb1.T184 as tb1_T184"
        strSQL &= ",tb1.T185 as tb1_T185"
        strSQL &= ",tb1.T186 as tb1_T186"
        strSQL &= " from 保険給付 as tb1"
        ' Same filter as 保険給付分17, so the same month range and DIV select the same source rows,
        ' only with different columns.
        strSQL &= "  where tb1.TUKI between '" & Replace(gS_TUKI, "'", "''") & "' and '" & Replace(gE_TUKI, "'", "''") & "' and tb1.TCD = " & PrefectureNumber.ToString() & " and tb1.HCD = " & InsurerNumber.ToString() & " and tb1.DIV = " & gDIV & ";"

        Try
            dr = _database.ExecuteSql2(strSQL, -1)
            If dr.HasRows = True Then
                While (dr.Read())
                    Dim str As String
                    Dim no As Decimal = 3
                    str = "insert into 分解ファイル("
                    str &= "  NENDO"
                    str &= " ,TUKI"
                    str &= " ,TUKI_S"
                    str &= " ,TCD"
                    str &= " ,HCD"
                    str &= " ,帳票CD"
                    str &= " ,被保CD"
                    str &= " ,内訳CD"
                    str &= " ,内訳NM"
                    str &= " ,事業NO"
                    str &= " ,事業CD"
                    str &= " ,件数"
                    str &= " ,日数"
                    str &= " ,費用額"
                    str &= " ,保険者負担"
                    str &= " ,一部負担"
                    str &= " ,他法負担"
                    str &= ")"
                    str &= " values("
                    str &= " '" & dr("tb1_NENDO") & "'"
                    str &= ",'" & dr("tb1_TUKI") & "'"
                    ' Same three-month shift as in 保険給付分17; TUKI_S is always derived, never read
                    ' from the source.
                    str &= ",'" & DateAdd("m", -3, dr("tb1_TUKI")) & "'"
                    str &= "," & dr("tb1_TCD")
                    str &= "," & dr("tb1_HCD")
                    str &= "," & 1
                    str &= "," & gDIV
                    str &= "," & 18

                    ' The default prefix text is identical to the one in 保険給付分17; only the
                    ' looked-up 事業名 differs, through NO = 3.
                    str &= ",'" & If(g内訳NM <> "", Replace(g内訳NM, "'", "''"), "入院時食事療養費分　－　" & Replace(Refer("地単事業設定", "事業名", "NO = " & no & " And NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), ""), "'", "''")) & "'"

                    str &= "," & 3
                    str &= "," & Refer2("地単事業設定", "CD", "NO = " & no & " And NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")

                    str &= "," & dr("tb1_T181")
                    str &= "," & dr("tb1_T182")
                    str &= "," & dr("tb1_T183")
                    str &= "," & dr("tb1_T184")
                    str &= "," & dr("tb1_T185")
                    str &= "," & dr("tb1_T186")
                    str &= ");"
                    _database.ExecuteSql(str, -1)
                End While
            End If
            flg = True
        Catch e As Exception
            ' Prefixes 保険給付分18 so the caller's message names this column group.
            Throw New Exception("保険給付分18 " & e.Message, e)
        Finally
            If dr IsNot Nothing Then dr.Dispose()
        End Try

        Return flg

    End Function

    ''' <summary>
    ''' Same flow as 保険給付分17, but reads T191 to T196, writes 内訳CD 19 and 事業NO 4, and looks up 地単事業設定
    ''' with NO = 4.
    ''' </summary>
    Public Function 保険給付分19(ByVal gS_TUKI As String, ByVal gE_TUKI As String, _
                                         ByVal gDIV As Integer, ByVal g内訳NM As String) As Boolean
        Dim dr As OdbcDataReader = Nothing
        Dim flg As Boolean

        Dim strSQL As String

        strSQL = "select "
        strSQL &= " tb1.NENDO as tb1_NENDO"
        strSQL &= ",tb1.TUKI as tb1_TUKI"
        strSQL &= ",tb1.TCD as tb1_TCD"
        strSQL &= ",tb1.HCD as tb1_HCD"
        strSQL &= ",tb1.T191 as tb1_T191"
        strSQL &= ",tb1.T192 as tb1_T192"
        strSQL &= ",tb1.T193 as tb1_T193"
        strSQL &= ",tb1.T194 as tb1_T194"
        strSQL &= ",tb1.T195 as tb1_T195"
        strSQL &= ",tb1.T196 as tb1_T196"
        strSQL &= " from 保険給付 as tb1"
        strSQL &= "  where tb1.TUKI between '" & Replace(gS_TUKI, "'", "''") & "' and '" & Replace(gE_TUKI, "'", "''") & "' and tb1.TCD = " & PrefectureNumber.ToString() & " and tb1.HCD = " & InsurerNumber.ToString() & " and tb1.DIV = " & gDIV & ";"

        Try
            dr = _database.ExecuteSql2(strSQL, -1)
            If dr.HasRows = True Then
                While (dr.Read())
                    Dim str As String
                    ' NO = 4 must stay equal to the 事業NO literal below, or the looked-up 事業名 and
                    ' 事業CD would describe a different 事業 than the row claims.
                    Dim no As Decimal = 4
                    str = "insert into 分解ファイル("
                    str &= "  NENDO"
                    str &= " ,TUKI"
                    str &= " ,TUKI_S"
                    str &= " ,TCD"
                    str &= " ,HCD"
                    str &= " ,帳票CD"
                    str &= " ,被保CD"
                    str &= " ,内訳CD"
                    str &= " ,内訳NM"
                    str &= " ,事業NO"
                    str &= " ,事業CD"
                    str &= " ,件数"
                    str &= " ,日数"
                    str &= " ,費用額"
                    str &= " ,保険者負担"
                    str &= " ,一部負担"
                    str &= " ,他法負担"
                    str &= ")"
                    str &= " values("
                    str &= " '" & dr("tb1_NENDO") & "'"
                    str &= ",'" & dr("tb1_TUKI") & "'"
                    str &= ",'" & DateAdd("m", -3, dr("tb1_TUKI")) & "'"
                    str &= "," & dr("tb1_TCD")
                    str &= "," & dr("tb1_HCD")
                    str &= "," & 1
                    str &= "," & gDIV
                    str &= "," & 19

                    str &= ",'" & If(g内訳NM <> "", Replace(g内訳NM, "'", "''"), "入院時食事療養費分　－　" & Replace(Refer("地単事業設定", "事業名", "NO = " & no & " And NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), ""), "'", "''")) & "'"

                    str &= "," & 4
                    ' 事業CD is looked up with the same condition as the default 内訳NM, so both come
                    ' from one 地単事業設定 row.
                    str &= "," & Refer2("地単事業設定", "CD", "NO = " & no & " And NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")

                    ' T191 to T196 map onto the same six amount columns, in the same order as in
                    ' the other two functions.
                    str &= "," & dr("tb1_T191")
                    str &= "," & dr("tb1_T192")
                    str &= "," & dr("tb1_T193")
                    str &= "," & dr("tb1_T194")
                    str &= "," & dr("tb1_T195")
                    str &= "," & dr("tb1_T196")
                    str &= ");"
                    _database.ExecuteSql(str, -1)
                End While
            End If
            ' Marks success only once every matched row has been inserted.
            flg = True
        Catch e As Exception
            Throw New Exception("保険給付分19 " & e.Message, e)
        Finally
            If dr IsNot Nothing Then dr.Dispose()
        End Try

        Return flg

    End Function

End Class
