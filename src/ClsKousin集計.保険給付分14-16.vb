' Copies insurance benefit figures from 保険給付 into 分解ファイル, with one breakdown per function:
' 保険給付分14, 15 and 16 each read their own six-column group (T141–T146, T151–T156, T161–T166). Each
' one selects rows for a month range, the class's PrefectureNumber and InsurerNumber, and a DIV
' value, then issues one insert per source row. The six values fill 件数, 日数, 費用額, 保険者負担, 一部負担 and
' 他法負担 in that order. The 14 and 16 breakdowns label rows through 地単事業設定 lookups with Refer and
' Refer2, while 15 uses fixed text and zeros. Option Strict Off lets the Object values read from
' the reader be joined into SQL text with &.
Option Strict Off
Imports System.Data.Odbc

Partial Public Class ClsKousin集計

    '========================================================================================
    'メンバー変数
    '========================================================================================
    '----------------------------------------------------------------
    '========================================================================================
    '保険給付分（14）
    '========================================================================================
    Public Function 保険給付分14(ByVal gS_TUKI As String, ByVal gE_TUKI As String, ByVal gDIV As Integer, ByVal g内訳NM As String) As Boolean
        '----------------------------------------------------------------
        Dim Rs As OdbcDataReader = Nothing
        ' Rebuilt for each statement: first the select, then one insert per row read.
        Dim sqlstr As String
        ' Used as the NO key of the 地単事業設定 lookups; it always holds the same value as the literal
        ' written to 事業NO.
        Dim ncnt As Decimal

        ' Set to True only once every row has been inserted; any failure is rethrown, so the
        ' caller gets True or an exception.
        Dim rtn_code As Boolean = False
        '----------------------------------------------------------------
        sqlstr = "select "
        sqlstr &= " tb1.NENDO as tb1_NENDO"
        sqlstr &= ",tb1.TUKI as tb1_TUKI"
        sqlstr &= ",tb1.TCD as tb1_TCD"
        sqlstr &= ",tb1.HCD as tb1_HCD"
        sqlstr &= ",tb1.T141 as tb1_T141"
        sqlstr &= ",tb1.T142 as tb1_T142"
        sqlstr &= ",tb1.T143 as tb1_T143"
        sqlstr &= ",tb1.T144 as tb1_T144"
        sqlstr &= ",tb1.T145 as tb1_T145"
        sqlstr &= ",tb1.T146 as tb1_T146"
        sqlstr &= " from 保険給付 as tb1"
        ' Single quotes in the bounds are doubled so each value stays inside its SQL literal;
        ' BETWEEN includes both the start and the end month.
        sqlstr &= "  where tb1.TUKI between '" & Replace(gS_TUKI, "'", "''") & "' and '" & Replace(gE_TUKI, "'", "''") & "'"
        ' PrefectureNumber and InsurerNumber are class members, so each call covers only the
        ' currently selected prefecture and insurer.
        sqlstr &= " and tb1.TCD = " & PrefectureNumber.ToString
        sqlstr &= " and tb1.HCD = " & InsurerNumber.ToString
        ' The same gDIV is written to 被保CD below, so inserted rows keep the division they were
        ' selected by.
        sqlstr &= " and tb1.DIV = " & gDIV & ";"
        '----------------------------------------------------------------
        Try
            ' The reader stays open while the loop runs further statements through the same
            ' _database object.
            Rs = _database.ExecuteSql2(sqlstr, -1)
            '-----------------------------------------
            If Rs.HasRows = True Then
                ' Loops while Read returns True; with no matching rows nothing is inserted and the
                ' function still returns True.
                Do Until Rs.Read <> True
                    ' NO 9 selects the 地単事業設定 row whose 事業名 and CD label this breakdown.
                    ncnt = 9
                    ' The column list and the values list are matched by position, so any added
                    ' column needs a value at the same place.
                    sqlstr = "insert into 分解ファイル("
                    sqlstr &= "  NENDO"
                    sqlstr &= " ,TUKI"
                    sqlstr &= " ,TUKI_S"
                    sqlstr &= " ,TCD"
                    sqlstr &= " ,HCD"
                    sqlstr &= " ,帳票CD"
                    sqlstr &= " ,被保CD"
                    sqlstr &= " ,内訳CD"
                    sqlstr &= " ,内訳NM"
                    sqlstr &= " ,事業NO"
                    sqlstr &= " ,事業CD"
                    sqlstr &= " ,件数"
                    sqlstr &= " ,日数"
                    sqlstr &= " ,費用額"
                    sqlstr &= " ,保険者負担"
                    sqlstr &= " ,一部負担"
                    sqlstr &= " ,他法負担"
                    sqlstr &= ")"

                    sqlstr &= " values("
                    sqlstr &= " '" & Rs("tb1_NENDO") & "'"
                    sqlstr &= ",'" & Rs("tb1_TUKI") & "'"
                    ' TUKI_S is three months before TUKI, for example a TUKI of 2017-07-01 gives
                    ' 2017-04-01; the text form of the date follows the current culture.
                    sqlstr &= ",'" & DateAdd("m", -3, Rs("tb1_TUKI")) & "'" 'h29.4
                    sqlstr &= "," & Rs("tb1_TCD")
                    sqlstr &= "," & Rs("tb1_HCD")

                    ' 帳票CD is always 1 in all three breakdowns; only 内訳CD tells them apart.
                    sqlstr &= "," & "1"
                    sqlstr &= "," & gDIV
                    ' 内訳CD 14 matches this function's T14x columns.
                    sqlstr &= "," & "14"
                    ' In Visual Basic a Nothing string compares equal to "", so Nothing also takes
                    ' the default label.
                    If g内訳NM <> "" Then
                        sqlstr &= ",'" & Replace(g内訳NM, "'", "''") & "'"
                    Else
                        ' The default label is a fixed prefix plus the 事業名 from 地単事業設定 for NO 9,
                        ' matched on the row's own NENDO, TCD and HCD. Quotes in the looked-up
                        ' name are doubled.
                        sqlstr &= ",'" & "入院時食事療養費以外分　－　" & Replace(Refer("地単事業設定", "事業名", "NO = " & ncnt & " And NENDO = '" & Rs("tb1_NENDO") & "'" & " And " & "TCD" & " = " & Rs("tb1_TCD") & " And " & "HCD" & " = " & Rs("tb1_HCD"), ""), "'", "''") & "'"
                    End If
                    sqlstr &= "," & "9"
                    ' The CD from Refer2 is inserted without quotes, as a bare value.
                    sqlstr &= "," & (Refer2("地単事業設定", "CD", "NO = " & ncnt & " And NENDO = '" & Rs("tb1_NENDO") & "'" & " And " & "TCD" & " = " & Rs("tb1_TCD") & " And " & "HCD" & " = " & Rs("tb1_HCD"), ""))

                    ' T141 to T146 go into 件数 through 他法負担, in the order the columns are listed
                    ' above.
                    sqlstr &= "," & Rs("tb1_T141")
                    sqlstr &= "," & Rs("tb1_T142")
                    sqlstr &= "," & Rs("tb1_T143")
                    sqlstr &= "," & Rs("tb1_T144")
                    sqlstr &= "," & Rs("tb1_T145")
                    sqlstr &= "," & Rs("tb1_T146")
                    sqlstr &= ");"
                    '----------------------------------------------------------------
                    _database.ExecuteSql(sqlstr, -1)

                Loop
            End If

            ' Reached only after the reader is exhausted and every insert has run.
            rtn_code = True

        Catch ex As Exception
            ' Prefixes the method name so the failing breakdown can be identified, and keeps the
            ' original as the inner exception.
            Throw New Exception("保険給付分14 " & ex.Message, ex)
        Finally
            ' Runs on success and on failure alike, so the reader is released even when an insert
            ' throws.
            If Rs IsNot Nothing Then
                Rs.Dispose()
            End If
        End Try

        Return rtn_code
    End Function

    '========================================================================================
    '保険給付分（15）
    '========================================================================================
    Public Function 保険給付分15(ByVal gS_TUKI As String, ByVal gE_TUKI As String, ByVal gDIV As Integer, ByVal g内訳NM As String) As Boolean
        ' Unlike 14 and 16, this breakdown needs no NO key, because it makes no 地単事業設定 lookup.
        Dim Rs As OdbcDataReader = Nothing
        Dim sqlstr As String
        '----------------------------------------------------------------
        Dim rtn_code As Boolean = False
        '----------------------------------------------------------------
        sqlstr = "select "
        sqlstr &= " tb1.NENDO as tb1_NENDO"
        sqlstr &= ",tb1.TUKI as tb1_TUKI"
        sqlstr &= ",tb1.TCD as tb1_TCD"
        sqlstr &= ",tb1.HCD as tb1_HCD"
        sqlstr &= ",tb1.T151 as tb1_T151"
        sqlstr &= ",tb1.T152 as tb1_T152"
        sqlstr &= ",tb1.T153 as tb1_T153"
        sqlstr &= ",tb1.T154 as tb1_T154"
        sqlstr &= ",tb1.T155 as tb1_T155"
        sqlstr &= ",tb1.T156 as tb1_T156"
        sqlstr &= " from 保険給付 as tb1"
        sqlstr &= "  where tb1.TUKI between '" & Replace(gS_TUKI, "'", "''") & "' and '" & Replace(gE_TUKI, "'", "''") & "'"
        sqlstr &= " and tb1.TCD = " & PrefectureNumber.ToString
        sqlstr &= " and tb1.HCD = " & InsurerNumber.ToString
        sqlstr &= " and tb1.DIV = " & gDIV & ";"
        '----------------------------------------------------------------
        Try
            Rs = _database.ExecuteSql2(sqlstr, -1)
            '-----------------------------------------
            If Rs.HasRows = True Then
                ' Same row-by-row loop as 保険給付分14; an empty result inserts nothing.
                Do Until Rs.Read <> True
                    sqlstr = "insert into 分解ファイル("
                    sqlstr &= "  NENDO"
                    sqlstr &= " ,TUKI"
                    sqlstr &= " ,TUKI_S"
                    sqlstr &= " ,TCD"
                    sqlstr &= " ,HCD"
                    sqlstr &= " ,帳票CD"
                    sqlstr &= " ,被保CD"
                    sqlstr &= " ,内訳CD"
                    sqlstr &= " ,内訳NM"
                    sqlstr &= " ,事業NO"
                    sqlstr &= " ,事業CD"
                    sqlstr &= " ,件数"
                    sqlstr &= " ,日数"
                    sqlstr &= " ,費用額"
                    sqlstr &= " ,保険者負担"
                    sqlstr &= " ,一部負担"
                    sqlstr &= " ,他法負担"
                    sqlstr &= ")"

                    sqlstr &= " values("
                    sqlstr &= " '" & Rs("tb1_NENDO") & "'"
                    sqlstr &= ",'" & Rs("tb1_TUKI") & "'"
                    sqlstr &= ",'" & DateAdd("m", -3, Rs("tb1_TUKI")) & "'" 'h29.4
                    sqlstr &= "," & Rs("tb1_TCD")
                    sqlstr &= "," & Rs("tb1_HCD")

                    sqlstr &= "," & "1"
                    sqlstr &= "," & gDIV
                    ' 内訳CD 15 matches the T15x columns selected above.
                    sqlstr &= "," & "15"
                    If g内訳NM <> "" Then
                        sqlstr &= ",'" & Replace(g内訳NM, "'", "''") & "'"
                    Else
                        ' With no caller label, every row gets the same fixed text and no lookup
                        ' is made.
                        sqlstr &= ",'" & "入院時食事療養費以外分　－　一般" & "'"
                    End If
                    ' 事業NO and 事業CD are both written as 0, since this breakdown has no 地単事業設定
                    ' entry.
                    sqlstr &= "," & "0"
                    sqlstr &= "," & "0"

                    ' T151 to T156 fill 件数 through 他法負担 in column order.
                    sqlstr &= "," & Rs("tb1_T151")
                    sqlstr &= "," & Rs("tb1_T152")
                    sqlstr &= "," & Rs("tb1_T153")
                    sqlstr &= "," & Rs("tb1_T154")
                    sqlstr &= "," & Rs("tb1_T155")
                    sqlstr &= "," & Rs("tb1_T156")
                    sqlstr &= ");"
                    '----------------------------------------------------------------
                    _database.ExecuteSql(sqlstr, -1)

                Loop
            End If

            rtn_code = True

        Catch ex As Exception
            ' Prefixes this method's name and keeps the original as the inner exception.
            Throw New Exception("保険給付分15 " & ex.Message, ex)
        Finally
            If Rs IsNot Nothing Then
                Rs.Dispose()
            End If
        End Try

        Return rtn_code
    End Function

    '========================================================================================
    '保険給付分（16）
    '========================================================================================
    Public Function 保険給付分16(ByVal gS_TUKI As String, ByVal gE_TUKI As String, ByVal gDIV As Integer, ByVal g内訳NM As String) As Boolean
        Dim Rs As OdbcDataReader = Nothing
        Dim sqlstr As String
        Dim ncnt As Decimal

        Dim rtn_code As Boolean = False
        '----------------------------------------------------------------
        sqlstr = "select "
        sqlstr &= " tb1.NENDO as tb1_NENDO"
        sqlstr &= ",tb1.TUKI as tb1_TUKI"
        sqlstr &= ",tb1.TCD as tb1_TCD"
        sqlstr &= ",tb1.HCD as tb1_HCD"
        sqlstr &= ",tb1.T161 as tb1_T161"
        sqlstr &= ",tb1.T162 as tb1_T162"
        sqlstr &= ",tb1.T163 as tb1_T163"
        sqlstr &= ",tb1.T164 as tb1_T164"
        sqlstr &= ",tb1.T165 as tb1_T165"
        sqlstr &= ",tb1.T166 as tb1_T166"
        sqlstr &= " from 保険給付 as tb1"
        sqlstr &= "  where tb1.TUKI between '" & Replace(gS_TUKI, "'", "''") & "' and '" & Replace(gE_TUKI, "'", "''") & "'"
        sqlstr &= " and tb1.TCD = " & PrefectureNumber.ToString
        sqlstr &= " and tb1.HCD = " & InsurerNumber.ToString
        sqlstr &= " and tb1.DIV = " & gDIV & ";"
        '----------------------------------------------------------------
        Try
            Rs = _database.ExecuteSql2(sqlstr, -1)
            '-----------------------------------------
            If Rs.HasRows = True Then
                Do Until Rs.Read <> True
                    ' NO 1 keys the 地単事業設定 lookups for this breakdown, and 1 is also written to
                    ' 事業NO.
                    ncnt = 1
                    sqlstr = "insert into 分解ファイル("
                    sqlstr &= "  NENDO"
                    sqlstr &= " ,TUKI"
                    sqlstr &= " ,TUKI_S"
                    sqlstr &= " ,TCD"
                    sqlstr &= " ,HCD"
                    sqlstr &= " ,帳票CD"
                    sqlstr &= " ,被保CD"
                    sqlstr &= " ,内訳CD"
                    sqlstr &= " ,内訳NM"
                    sqlstr &= " ,事業NO"
                    sqlstr &= " ,事業CD"
                    sqlstr &= " ,件数"
                    sqlstr &= " ,日数"
                    sqlstr &= " ,費用額"
                    sqlstr &= " ,保険者負担"
                    sqlstr &= " ,一部負担"
                    sqlstr &= " ,他法負担"
                    sqlstr &= ")"

                    sqlstr &= " values("
                    sqlstr &= " '" & Rs("tb1_NENDO") & "'"
                    sqlstr &= ",'" & Rs("tb1_TUKI") & "'"
                    sqlstr &= ",'" & DateAdd("m", -3, Rs("tb1_TUKI")) & "'" 'h29.4
                    sqlstr &= "," & Rs("tb1_TCD")
                    sqlstr &= "," & Rs("tb1_HCD")

                    sqlstr &= "," & "1"
                    sqlstr &= "," & gDIV
                    ' 内訳CD 16 matches the T16x columns selected above.
                    sqlstr &= "," & "16"
                    If g内訳NM <> "" Then
                        sqlstr &= ",'" & Replace(g内訳NM, "'", "''") & "'"
                    Else
                        ' The default label uses a different prefix from 14 plus the 事業名 for NO 1,
                        ' matched on the row's NENDO, TCD and HCD; quotes in the name are doubled.
                        sqlstr &= ",'" & "入院時食事療養費分　－　" & Replace(Refer("地単事業設定", "事業名", "NO = " & ncnt & " And NENDO = '" & Rs("tb1_NENDO") & "'" & " And " & "TCD" & " = " & Rs("tb1_TCD") & " And " & "HCD" & " = " & Rs("tb1_HCD"), ""), "'", "''") & "'"
                    End If
                    ' Kept equal to ncnt so that 事業NO and the looked-up 事業CD refer to the same
                    ' 地単事業設定 row.
                    sqlstr &= "," & "1"
                    ' Looks up CD with the same condition as the label, and inserts the result
                    ' without quotes.
                    sqlstr &= "," & (Refer2("地単事業設定", "CD", "NO = " & ncnt & " And NENDO = '" & Rs("tb1_NENDO") & "'" & " And " & "TCD" & " = " & Rs("tb1_TCD") & " And " & "HCD" & " = " & Rs("tb1_HCD"), ""))

                    ' T161 to T166 fill 件数 through 他法負担 in column order.
                    sqlstr &= "," & Rs("tb1_T161")
                    sqlstr &= "," & Rs("tb1_T162")
                    sqlstr &= "," & Rs("tb1_T163")
                    sqlstr &= "," & Rs("tb1_T164")
                    sqlstr &= "," & Rs("tb1_T165")
                    sqlstr &= "," & Rs("tb1_T166")
                    sqlstr &= ");"
                    '----------------------------------------------------------------
                    _database.ExecuteSql(sqlstr, -1)

                Loop
            End If

            rtn_code = True

        Catch ex As Exception
            ' Prefixes this method's name and keeps the original as the inner exception.
            Throw New Exception("保険給付分16 " & ex.Message, ex)
        Finally
            If Rs IsNot Nothing Then
                Rs.Dispose()
            End If
        End Try

        Return rtn_code
    End Function

    '================================================================================
    ' End Class
    '================================================================================

End Class
