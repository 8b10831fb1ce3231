' Copies benefit figures from the 保険給付 table into 分解ファイル, one breakdown at a time. Each of the
' three functions selects the rows whose TUKI lies in the given range and that match this object's
' PrefectureNumber, InsurerNumber and the given DIV. For each row it inserts one record that
' carries six of the row's T columns along with a fixed 内訳CD and 事業NO. The business name and code
' are looked up in 地単事業設定 through Refer and Refer2. All database work goes through the shared
' _database member. The reader is opened with ExecuteSql2, and the inserts are issued with
' ExecuteSql.
Partial Public Class ClsKousin集計

    ''' <summary>
    ''' Produces breakdown 11, which uses columns T111 to T116 and 事業NO 6. It returns True after
    ''' every matching row has been inserted. Any failure is rethrown as an exception instead of
    ''' returning False.
    ''' </summary>
    Function 保険給付分11(ByVal gS_TUKI As String, ByVal gE_TUKI As String, ByVal gDIV As Int32, ByVal g内訳NM As String) As Boolean
        Dim reader As System.Data.odbc.odbcDataReader = Nothing
        Dim fRtn As Boolean = False
        Dim SqlState As String = ""
        SqlState &= "select "
        SqlState &= " tb1.NENDO as tb1_NENDO"
        SqlState &= ",tb1.TUKI as tb1_TUKI"
        SqlState &= ",tb1.TCD as tb1_TCD"
        SqlState &= ",tb1.HCD as tb1_HCD"
        SqlState &= ",tb1.T111 as tb1_T111"
        SqlState &= ",tb1.T112 as tb1_T112"
        SqlState &= ",tb1.T113 as tb1_T113"
        SqlState &= ",tb1.T114 as tb1_T114"
        SqlState &= ",tb1.T115 as tb1_T115"
        SqlState &= ",tb1.T116 as tb1_T116"
        SqlState &= " from 保険給付 as tb1"
        ' Single quotes in the two month bounds are doubled so they stay inside their SQL
        ' literals. TCD, HCD and DIV are numeric and are left unquoted. BETWEEN includes both
        ' bounds, and TUKI is compared as the stored column type.
        SqlState &= "  where tb1.TUKI between " & "'" & Replace(gS_TUKI, "'", "''") & "'" & " and " & "'" & Replace(gE_TUKI, "'", "''") & "'" & " and tb1.TCD = " & PrefectureNumber.ToString & " and tb1.HCD = " & InsurerNumber.ToString & " and tb1.DIV = " & gDIV & ";"
        Try
            reader = _database.ExecuteSql2(SqlState, -1)
            ' When no rows match, nothing is inserted, and the function still reaches fRtn = True.
            If reader.HasRows Then
                While reader.Read
                    Dim fld As String
                    Dim fNO As Decimal = 6
                    fld = "insert into 分解ファイル("
                    fld &= "  NENDO"
                    fld &= " ,TUKI"
                    fld &= " ,TUKI_S"
                    fld &= " ,TCD"
                    fld &= " ,HCD"
                    fld &= " ,帳票CD"
                    fld &= " ,被保CD"
                    fld &= " ,内訳CD"
                    fld &= " ,内訳NM"
                    fld &= " ,事業NO"
                    fld &= " ,事業CD"
                    fld &= " ,件数"
                    fld &= " ,日数"
                    fld &= " ,費用額"
                    fld &= " ,保険者負担"
                    fld &= " ,一部負担"
                    fld &= " ,他法負担"
                    fld &= ")"
                    fld &= " values("
                    fld &= " " & "'" & reader("tb1_NENDO") & "'"              '年度
                    fld &= "," & "'" & reader("tb1_TUKI") & "'"               '月
                    ' TUKI_S is the row's TUKI converted to a Date and moved back three months.
                    ' For example, a fourth month gives the first month of the same year, and a
                    ' second month gives the eleventh month of the previous year. The result is
                    ' embedded as VB's string form of that Date.
                    fld &= ",'" & DateAdd("m", -3, reader("tb1_TUKI")) & "'"  '月
                    fld &= "," & reader("tb1_TCD")                '当初都道府県番号
                    fld &= "," & reader("tb1_HCD")                '当初保険者番号
                    fld &= "," & 1                                '帳票CD
                    fld &= "," & gDIV                             '被保CD
                    fld &= "," & 11                               '内訳CD
                    ' A non-empty g内訳NM is used as it is. Otherwise the name is the fixed prefix
                    ' plus 事業名 from the 地単事業設定 row matching fNO, the row's NENDO, TCD and HCD.
                    ' Quotes are doubled after the choice is made, so quotes in a looked-up name
                    ' are escaped too.
                    fld &= ",'" & Replace(If(g内訳NM <> "", g内訳NM, "入院時食事療養費以外分　－　" & Refer("地単事業設定", "事業名", "NO = " & fNO & " And NENDO = " & "'" & reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader("tb1_TCD") & " And " & "HCD" & " = " & reader("tb1_HCD"), "")), "'", "''") & "'"
                    fld &= "," & 6                                 '事業NO
                    ' 事業CD uses the same criteria as the name lookup, so the code and the default
                    ' name come from the same settings row. The value is appended unquoted.
                    fld &= "," & Refer2("地単事業設定", "CD", "NO = " & fNO & " And NENDO = " & "'" & reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader("tb1_TCD") & " And " & "HCD" & " = " & reader("tb1_HCD"), "")   '事業CD
                    ' The six selected columns map in order to 件数, 日数, 費用額, 保険者負担, 一部負担 and 他法負担,
                    ' and are appended unquoted as numbers.
                    fld &= "," & reader("tb1_T111")               '件数
                    fld &= "," & reader("tb1_T112")               '日数
                    fld &= "," & reader("tb1_T113")               '費用額
                    fld &= "," & reader("tb1_T114")               '保険者負担
                    fld &= "," & reader("tb1_T115")               '一部負担
                    fld &= "," & reader("tb1_T116")               '他法負担
                    fld &= ");"
                    ' Each source row gets its own insert, run while the reader is still open on
                    ' the select.
                    Call _database.ExecuteSql(fld, -1)
                End While
            End If
            fRtn = True
        Catch ex As Exception
            ' The method name is prepended to the message, and the original exception is kept as
            ' the inner exception so its stack trace survives.
            Throw New Exception("保険給付分11 " & ex.Message, ex)
        Finally
            ' The reader is disposed on both success and failure. The Nothing check covers a
            ' failure inside ExecuteSql2 before the reader was assigned.
            If reader IsNot Nothing Then reader.Dispose()
        End Try
        Return fRtn
    End Function
    ''' <summary>
    ''' Same flow as 保険給付分11, but for breakdown 12. It reads columns T121 to T126 and writes 内訳CD 12
    ''' with 事業NO 7.
    ''' </summary>
    Function 保険給付分12(ByVal gS_TUKI As String, ByVal gE_TUKI As String, ByVal gDIV As Int32, ByVal g内訳NM As String) As Boolean
        Dim reader As System.Data.odbc.odbcDataReader = Nothing
        Dim fRtn As Boolean = False
        Dim SqlState As String = ""
        SqlState &= "select "
        SqlState &= " tb1.NENDO as tb1_NENDO"
        SqlState &= ",tb1.TUKI as tb1_TUKI"
        SqlState &= ",tb1.TCD as tb1_TCD"
        SqlState &= ",tb1.HCD as tb1_HCD"
        SqlState &= ",tb1.T121 as tb1_T121"
        SqlState &= ",tb1.T122 as tb1_T122"
        SqlState &= ",tb1.T123 as tb1_T123"
        SqlState &= ",tb1.T124 as tb1_T124"
        SqlState &= ",tb1.T125 as tb1_T125"
        SqlState &= ",tb1.T126 as tb1_T126"
        SqlState &= " from 保険給付 as tb1"
        ' The filter is identical to the other two methods. Only the selected T columns differ, so
        ' the same source rows feed all three breakdowns.
        SqlState &= "  where tb1.TUKI between " & "'" & Replace(gS_TUKI, "'", "''") & "'" & " and " & "'" & Replace(gE_TUKI, "'", "''") & "'" & " and tb1.TCD = " & PrefectureNumber.ToString & " and tb1.HCD = " & InsurerNumber.ToString & " and tb1.DIV = " & gDIV & ";"
        Try
            reader = _database.ExecuteSql2(SqlState, -1)
            If reader.HasRows Then
                While reader.Read
                    Dim fld As String
                    Dim fNO As Decimal = 7
                    fld = "insert into 分解ファイル("
                    fld &= "  NENDO"
                    fld &= " ,TUKI"
                    fld &= " ,TUKI_S"
                    fld &= " ,TCD"
                    fld &= " ,HCD"
                    fld &= " ,帳票CD"
                    fld &= " ,被保CD"
                    fld &= " ,内訳CD"
                    fld &= " ,内訳NM"
                    fld &= " ,事業NO"
                    fld &= " ,事業CD"
                    fld &= " ,件数"
                    fld &= " ,日数"
                    fld &= " ,費用額"
                    fld &= " ,保険者負担"
                    fld &= " ,一部負担"
                    fld &= " ,他法負担"
                    fld &= ")"
                    fld &= " values("
                    fld &= " " & "'" & reader("tb1_NENDO") & "'"              '年度
                    fld &= "," & "'" & reader("tb1_TUKI") & "'"               '月
                    fld &= ",'" & DateAdd("m", -3, reader("tb1_TUKI")) & "'"  '月
                    fld &= "," & reader("tb1_TCD")                '当初都道府県番号
                    fld &= "," & reader("tb1_HCD")                '当初保険者番号
                    fld &= "," & 1                                '帳票CD
                    fld &= "," & gDIV                             '被保CD
                    fld &= "," & 12                               '内訳CD
                    ' The default name has the same fixed prefix text as breakdowns 11 and 13.
                    ' Only the 事業名 looked up through fNO 7 tells the breakdowns apart.
                    fld &= ",'" & Replace(If(g内訳NM <> "", g内訳NM, "入院時食事療養費以外分　－　" & Refer("地単事業設定", "事業名", "NO = " & fNO & " And NENDO = " & "'" & reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader("tb1_TCD") & " And " & "HCD" & " = " & reader("tb1_HCD"), "")), "'", "''") & "'"
                    fld &= "," & 7                                 '事業NO
                    fld &= "," & Refer2("地単事業設定", "CD", "NO = " & fNO & " And NENDO = " & "'" & reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader("tb1_TCD") & " And " & "HCD" & " = " & reader("tb1_HCD"), "")   '事業CD
                    ' The column order here must follow the insert's column list: T121 goes to 件数,
                    ' through T126 to 他法負担.
                    fld &= "," & reader("tb1_T121")               '件数
                    fld &= "," & reader("tb1_T122")               '日数
                    fld &= "," & reader("tb1_T123")               '費用額
                    fld &= "," & reader("tb1_T124")               '保険者負担
                    fld &= "," & reader("tb1_T125")               '一部負担
                    fld &= "," & reader("tb1_T126")               '他法負担
                    fld &= ");"
                    Call _database.ExecuteSql(fld, -1)
                End While
            End If
            ' Reached only after the loop finishes without an exception.
            fRtn = True
        Catch ex As Exception
            ' The prefix names this method, so a failure can be traced to breakdown 12.
            Throw New Exception("保険給付分12 " & ex.Message, ex)
        Finally
            If reader IsNot Nothing Then reader.Dispose()
        End Try
        Return fRtn
    End Function
    ''' <summary>
    ''' Same flow again, for breakdown 13. It reads columns T131 to T136 and writes 内訳CD 13 with
    ''' 事業NO 8.
    ''' </summary>
    Function 保険給付分13(ByVal gS_TUKI As String, ByVal gE_TUKI As String, ByVal gDIV As Int32, ByVal g内訳NM As String) As Boolean
        Dim reader As System.Data.odbc.odbcDataReader = Nothing
        Dim fRtn As Boolean = False
        Dim SqlState As String = ""
        SqlState &= "select "
        SqlState &= " tb1.NENDO as tb1_NENDO"
        SqlState &= ",tb1.TUKI as tb1_TUKI"
        SqlState &= ",tb1.TCD as tb1_TCD"
        SqlState &= ",tb1.HCD as tb1_HCD"
        SqlState &= ",tb1.T131 as tb1_T131"
        SqlState &= ",tb1.T132 as tb1_T132"
        SqlState &= ",tb1.T133 as tb1_T133"
        SqlState &= ",tb1.T134 as tb1_T134"
        SqlState &= ",tb1.T135 as tb1_T135"
        SqlState &= ",tb1.T136 as tb1_T136"
        SqlState &= " from 保険給付 as tb1"
        SqlState &= "  where tb1.TUKI between " & "'" & Replace(gS_TUKI, "'", "''") & "'" & " and " & "'" & Replace(gE_TUKI, "'", "''") & "'" & " and tb1.TCD = " & PrefectureNumber.ToString & " and tb1.HCD = " & InsurerNumber.ToString & " and tb1.DIV = " & gDIV & ";"
        Try
            reader = _database.ExecuteSql2(SqlState, -1)
            If reader.HasRows Then
                While reader.Read
                    Dim fld As String
                    Dim fNO As Decimal = 8
                    fld = "insert into 分解ファイル("
                    fld &= "  NENDO"
                    fld &= " ,TUKI"
                    fld &= " ,TUKI_S"
                    fld &= " ,TCD"
                    fld &= " ,HCD"
                    fld &= " ,帳票CD"
                    fld &= " ,被保CD"
                    fld &= " ,内訳CD"
                    fld &= " ,内訳NM"
                    fld &= " ,事業NO"
                    fld &= " ,事業CD"
                    fld &= " ,件数"
                    fld &= " ,日数"
                    fld &= " ,費用額"
                    fld &= " ,保険者負担"
                    fld &= " ,一部負担"
                    fld &= " ,他法負担"
                    fld &= ")"
                    fld &= " values("
                    fld &= " " & "'" & reader("tb1_NENDO") & "'"              '年度
                    fld &= "," & "'" & reader("tb1_TUKI") & "'"               '月
                    ' The three-month shift is the same as in the other breakdowns, so TUKI_S
                    ' lines up across all three for one source row.
                    fld &= ",'" & DateAdd("m", -3, reader("tb1_TUKI")) & "'"  '月
                    fld &= "," & reader("tb1_TCD")                '当初都道府県番号
                    fld &= "," & reader("tb1_HCD")                '当初保険者番号
                    fld &= "," & 1                                '帳票CD
                    fld &= "," & gDIV                             '被保CD
                    fld &= "," & 13                               '内訳CD
                    ' A caller-supplied g内訳NM overrides the 地単事業設定 lookup for every inserted row
                    ' in this call.
                    fld &= ",'" & Replace(If(g内訳NM <> "", g内訳NM, "入院時食事療養費以外分　－　" & Refer("地単事業設定", "事業名", "NO = " & fNO & " And NENDO = " & "'" & reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader("tb1_TCD") & " And " & "HCD" & " = " & reader("tb1_HCD"), "")), "'", "''") & "'"
                    fld &= "," & 8                                 '事業NO
                    fld &= "," & Refer2("地単事業設定", "CD", "NO = " & fNO & " And NENDO = " & "'" & reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader("tb1_TCD") & " And " & "HCD" & " = " & reader("tb1_HCD"), "")   '事業CD
                    ' T131 to T136 fill the same six amount columns in the same order as the other
                    ' breakdowns.
                    fld &= "," & reader("tb1_T131")               '件数
                    fld &= "," & reader("tb1_T132")               '日数
                    fld &= "," & reader("tb1_T133")               '費用額
                    fld &= "," & reader("tb1_T134")               '保険者負担
                    fld &= "," & reader("tb1_T135")               '一部負担
                    fld &= "," & reader("tb1_T136")               '他法負担
                    fld &= ");"
                    Call _database.ExecuteSql(fld, -1)
                End While
            End If
            fRtn = True
        Catch ex As Exception
            ' The prefix names this method, so a failure can be traced to breakdown 13.
            Throw New Exception("保険給付分13 " & ex.Message, ex)
        Finally
            If reader IsNot Nothing Then reader.Dispose()
        End Try
        Return fRtn
    End Function
End Class
