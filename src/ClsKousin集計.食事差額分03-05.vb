' Copies rows of 食事差額 for one TCD, HCD and DIV and a range of TUKI into 分解ファイル, writing one
' inserted record per source row. 食事差額分03, 04 and 05 run the same steps. They differ only in the
' columns they read (T31–T36, T41–T46, T51–T56) and in the number 3, 4 or 5. That number is
' written as 内訳CD and 事業NO and picks the 地単事業設定 entry used for 内訳NM and 事業CD. Each method builds a
' select and walks its reader, and for every row it builds an insert and runs it through
' _database.ExecuteSql while the reader is still open. TCD and HCD in the filter come from the
' class members PrefectureNumber and InsurerNumber, so those members decide which rows are copied.
Imports System.Data.Odbc

Partial Public Class ClsKousin集計

    ''' <summary>
    ''' Returns True once every matching row has been inserted; any failure is rethrown wrapped, so
    ''' False is never actually returned to the caller.
    ''' </summary>
    Public Function 食事差額分03(ByVal gS_TUKI As String _
                             , ByVal gE_TUKI As String _
                             , ByVal gDIV As Integer _
                             , ByVal g内訳NM As String) As Boolean

        ' Declared outside the Try so the Finally block can dispose it; it stays Nothing if
        ' ExecuteSql2 throws.
        Dim dr As OdbcDataReader = Nothing
        Dim r As Boolean = False

        ' ＳＱＬ文を作成する
        Dim strsql As String
        strsql = "select "
        strsql += " tb1.NENDO as tb1_NENDO"
        strsql += ",tb1.TUKI as tb1_TUKI"
        strsql += ",tb1.TCD as tb1_TCD"
        strsql += ",tb1.HCD as tb1_HCD"

        strsql += ",tb1.T31 as tb1_T31"
        strsql += ",tb1.T32 as tb1_T32"
        strsql += ",tb1.T34 as tb1_T34"
        strsql += ",tb1.T35 as tb1_T35"
        strsql += ",tb1.T36 as tb1_T36"
        strsql += " from 食事差額 as tb1"

        ' BETWEEN includes both ends, and the bounds are compared as quoted literals exactly as
        ' passed; single quotes in them are doubled so they stay inside the literal.
        strsql += "  where tb1.TUKI between '" & Replace(gS_TUKI, "'", "''") & "' and '" & Replace(gE_TUKI, "'", "''") & "'"
        ' TCD, HCD and DIV narrow the rows to PrefectureNumber, InsurerNumber and the caller's
        ' gDIV; the same gDIV is written back as 被保CD.
        strsql += " and tb1.TCD = " & PrefectureNumber.ToString
        strsql += " and tb1.HCD = " & InsurerNumber.ToString
        strsql += " and tb1.DIV = " & gDIV
        strsql += ";"

        ' ＳＱＬ文の実行
        Try
            dr = _database.ExecuteSql2(strsql, -1)
            ' With no matching rows nothing is inserted, but the method still returns True.
            If dr.HasRows = True Then
                While dr.Read

                    Dim seikyuucnt As Decimal
                    ' Same value as 内訳CD and 事業NO below; it is the NO of the 地単事業設定 entry used for
                    ' both 内訳NM and 事業CD.
                    seikyuucnt = 3

                    Dim ins As String

                    ins = "insert into 分解ファイル("

                    ins += "  NENDO"
                    ins += " ,TUKI"
                    ins += " ,TUKI_S"
                    ins += " ,TCD"
                    ins += " ,HCD"
                    ins += " ,帳票CD"
                    ins += " ,被保CD"
                    ins += " ,内訳CD"
                    ins += " ,内訳NM"
                    ins += " ,事業NO"
                    ins += " ,事業CD"
                    ins += " ,件数"
                    ins += " ,日数"
                    ins += " ,費用額"
                    ins += " ,保険者負担"
                    ins += " ,一部負担"
                    ins += " ,他法負担"

                    ins += ")"

                    ins += " values("

                    ins += " '" & dr("tb1_NENDO") & "'"        'NENDO
                    ins += ",'" & dr("tb1_TUKI") & "'"         'TUKI
                    ' TUKI_S is TUKI moved back two calendar months by DateAdd. For example, a
                    ' month-5 TUKI gives month 3, and month 1 gives month 11 of the year before.
                    ' The value passes through Date and back to text, so its format follows VB's
                    ' Date-to-String conversion, not the source column.
                    ins += ",'" & DateAdd("m", -2, dr("tb1_TUKI")) & "'"
                    ins += "," & dr("tb1_TCD")     'TCD
                    ins += "," & dr("tb1_HCD")     'HCD
                    ' 帳票CD is fixed at 2 in all three methods.
                    ins += "," & 2          '帳票CD
                    ins += "," & gDIV           '被保CD
                    ins += "," & 3  '内訳CD

                    ' A non-empty g内訳NM is used as given. An empty one, or Nothing, since VB's <>
                    ' treats Nothing as "", falls back to the fixed prefix plus the 事業名 from
                    ' Refer. Refer gets the 地単事業設定 row where NO = seikyuucnt and NENDO, TCD and
                    ' HCD match this row, with "" as last argument. Single quotes in the final
                    ' text are doubled.
                    ins += ",'" & Replace(If(g内訳NM <> "", g内訳NM, "差額支給分　－　" & Refer("地単事業設定", "事業名", "NO = " & seikyuucnt & " And NENDO = '" & dr("tb1_NENDO") & "' And " _
                                     & "TCD" & " = " & dr("tb1_TCD") & " And " _
                                     & "HCD" & " = " & dr("tb1_HCD") _
                                     , "")), "'", "''") & "'" '内訳NM
                    ins += "," & 3                              '事業NO
                    ' 事業CD comes from Refer2 with the same 地単事業設定 condition; its result is
                    ' appended without quotes, so it is written as it comes back.
                    ins += "," & Refer2("地単事業設定", "CD", "NO = " & seikyuucnt & " And NENDO = '" & dr("tb1_NENDO") & "' And " _
                                                     & "TCD" & " = " & dr("tb1_TCD") & " And " _
                                                     & "HCD" & " = " & dr("tb1_HCD") _
                                                     , "") '事業CD

                    ' Values line up with the column list: T31 → 件数, T32 → 日数, fixed 0 → 費用額, T34
                    ' → 保険者負担, T35 → 一部負担, T36 → 他法負担; no T33 is read.
                    ins += "," & dr("tb1_T31")
                    ins += "," & dr("tb1_T32")
                    ins += "," & 0
                    ins += "," & dr("tb1_T34")
                    ins += "," & dr("tb1_T35")
                    ins += "," & dr("tb1_T36")

                    ins += ");"

                    ' One insert per source row, run while dr is still open.
                    _database.ExecuteSql(ins, -1)

                End While
            End If

            r = True

        Catch ex As Exception
            ' Prefixes the message with the method name and keeps the original exception as
            ' InnerException.
            Throw New Exception("食事差額分03 " & ex.Message, ex)
        Finally
            ' Disposes the reader whether the loop ends normally or by an exception.
            If dr IsNot Nothing Then dr.Dispose()
        End Try

        Return r

    End Function

    ''' <summary>
    ''' Same steps as 食事差額分03, but reads T41–T46 and uses 4 for seikyuucnt, 内訳CD and 事業NO.
    ''' </summary>
    Public Function 食事差額分04(ByVal gS_TUKI As String _
                             , ByVal gE_TUKI As String _
                             , ByVal gDIV As Integer _
                             , ByVal g内訳NM As String) As Boolean

        Dim dr As OdbcDataReader = Nothing
        Dim r As Boolean = False

        ' ＳＱＬ文を作成する
        Dim strsql As String
        strsql = "select "
        strsql += " tb1.NENDO as tb1_NENDO"
        strsql += ",tb1.TUKI as tb1_TUKI"
        strsql += ",tb1.TCD as tb1_TCD"
        strsql += ",tb1.HCD as tb1_HCD"

        strsql += ",tb1.T41 as tb1_T41"
        strsql += ",tb1.T42 as tb1_T42"
        strsql += ",tb1.T44 as tb1_T44"
        strsql += ",tb1.T45 as tb1_T45"
        strsql += ",tb1.T46 as tb1_T46"
        strsql += " from 食事差額 as tb1"

        strsql += "  where tb1.TUKI between '" & Replace(gS_TUKI, "'", "''") & "' and '" & Replace(gE_TUKI, "'", "''") & "'"
        strsql += " and tb1.TCD = " & PrefectureNumber.ToString
        strsql += " and tb1.HCD = " & InsurerNumber.ToString
        strsql += " and tb1.DIV = " & gDIV

        strsql += ";"

        ' ＳＱＬ文の実行
        Try
            dr = _database.ExecuteSql2(strsql, -1)
            If dr.HasRows = True Then
                While dr.Read

                    Dim seikyuucnt As Decimal
                    ' 4 selects the 地単事業設定 entry with NO = 4 for both 内訳NM and 事業CD.
                    seikyuucnt = 4

                    Dim ins As String

                    ins = "insert into 分解ファイル("

                    ins += "  NENDO"
                    ins += " ,TUKI"
                    ins += " ,TUKI_S"
                    ins += " ,TCD"
                    ins += " ,HCD"
                    ins += " ,帳票CD"
                    ins += " ,被保CD"
                    ins += " ,内訳CD"
                    ins += " ,内訳NM"
                    ins += " ,事業NO"
                    ins += " ,事業CD"
                    ins += " ,件数"
                    ins += " ,日数"
                    ins += " ,費用額"
                    ins += " ,保険者負担"
                    ins += " ,一部負担"
                    ins += " ,他法負担"

                    ins += ")"

                    ins += " values("

                    ins += " '" & dr("tb1_NENDO") & "'"        'NENDO
                    ins += ",'" & dr("tb1_TUKI") & "'"         'TUKI
                    ' Same two-month shift as in 食事差額分03.
                    ins += ",'" & DateAdd("m", -2, dr("tb1_TUKI")) & "'"
                    ins += "," & dr("tb1_TCD")     'TCD
                    ins += "," & dr("tb1_HCD")     'HCD
                    ins += "," & 2          '帳票CD
                    ins += "," & gDIV           '被保CD
                    ins += "," & 4  '内訳CD

                    ins += ",'" & Replace(If(g内訳NM <> "", g内訳NM, "差額支給分　－　" & Refer("地単事業設定", "事業名", "NO = " & seikyuucnt & " And NENDO = '" & dr("tb1_NENDO") & "' And " _
                                     & "TCD" & " = " & dr("tb1_TCD") & " And " _
                                     & "HCD" & " = " & dr("tb1_HCD") _
                                     , "")), "'", "''") & "'" '内訳NM
                    ins += "," & 4                              '事業NO
                    ins += "," & Refer2("地単事業設定", "CD", "NO = " & seikyuucnt & " And NENDO = '" & dr("tb1_NENDO") & "' And " _
                                                     & "TCD" & " = " & dr("tb1_TCD") & " And " _
                                                     & "HCD" & " = " & dr("tb1_HCD") _
                                                     , "") '事業CD

                    ' T41 → 件数, T42 → 日数, fixed 0 → 費用額, then T44, T45, T46 into 保険者負担, 一部負担,
                    ' 他法負担.
                    ins += "," & dr("tb1_T41")
                    ins += "," & dr("tb1_T42")
                    ins += "," & 0
                    ins += "," & dr("tb1_T44")
                    ins += "," & dr("tb1_T45")
                    ins += "," & dr("tb1_T46")
                    ins += ");"

                    _database.ExecuteSql(ins, -1)

                End While
            End If

            r = True

        Catch ex As Exception
            ' The prefix names this method so a failure here can be told apart from 03 and 05.
            Throw New Exception("食事差額分04 " & ex.Message, ex)
        Finally
            If dr IsNot Nothing Then dr.Dispose()
        End Try

        Return r

    End Function

    ''' <summary>
    ''' Same steps again with T51–T56 and the number 5.
    ''' </summary>
    Public Function 食事差額分05(ByVal gS_TUKI As String _
                             , ByVal gE_TUKI As String _
                             , ByVal gDIV As Integer _
                             , ByVal g内訳NM As String) As Boolean

        Dim dr As OdbcDataReader = Nothing
        Dim r As Boolean = False

        ' ＳＱＬ文を作成する
        Dim strsql As String
        strsql = "select "
        strsql += " tb1.NENDO as tb1_NENDO"
        strsql += ",tb1.TUKI as tb1_TUKI"
        strsql += ",tb1.TCD as tb1_TCD"
        strsql += ",tb1.HCD as tb1_HCD"

        strsql += ",tb1.T51 as tb1_T51"
        strsql += ",tb1.T52 as tb1_T52"
        strsql += ",tb1.T54 as tb1_T54"
        strsql += ",tb1.T55 as tb1_T55"
        strsql += ",tb1.T56 as tb1_T56"

        strsql += " from 食事差額 as tb1"

        ' Same TUKI, TCD, HCD and DIV filter as the other two, so equal arguments read the same
        ' 食事差額 rows, only other columns.
        strsql += "  where tb1.TUKI between '" & Replace(gS_TUKI, "'", "''") & "' and '" & Replace(gE_TUKI, "'", "''") & "'"
        strsql += " and tb1.TCD = " & PrefectureNumber.ToString
        strsql += " and tb1.HCD = " & InsurerNumber.ToString
        strsql += " and tb1.DIV = " & gDIV
        strsql += ";"

        ' ＳＱＬ文の実行
        Try
            dr = _database.ExecuteSql2(strsql, -1)
            If dr.HasRows = True Then
                While dr.Read

                    Dim seikyuucnt As Decimal
                    ' 5 selects the 地単事業設定 entry with NO = 5.
                    seikyuucnt = 5

                    Dim ins As String

                    ins = "insert into 分解ファイル("

                    ins += "  NENDO"
                    ins += " ,TUKI"
                    ins += " ,TUKI_S"
                    ins += " ,TCD"
                    ins += " ,HCD"
                    ins += " ,帳票CD"
                    ins += " ,被保CD"
                    ins += " ,内訳CD"
                    ins += " ,内訳NM"
                    ins += " ,事業NO"
                    ins += " ,事業CD"
                    ins += " ,件数"
                    ins += " ,日数"
                    ins += " ,費用額"
                    ins += " ,保険者負担"
                    ins += " ,一部負担"
                    ins += " ,他法負担"

                    ins += ")"

                    ins += " values("

                    ins += " '" & dr("tb1_NENDO") & "'"        'NENDO
                    ins += ",'" & dr("tb1_TUKI") & "'"         'TUKI
                    ins += ",'" & DateAdd("m", -2, dr("tb1_TUKI")) & "'"
                    ins += "," & dr("tb1_TCD")     'TCD
                    ins += "," & dr("tb1_HCD")     'HCD
                    ins += "," & 2          '帳票CD
                    ins += "," & gDIV           '被保CD
                    ins += "," & 5  '内訳CD

                    ' The name falls back to Refer only when g内訳NM is empty. A caller passing one
                    ' name to all three methods therefore gets the same 内訳NM on every record, told
                    ' apart only by 内訳CD and 事業NO.
                    ins += ",'" & Replace(If(g内訳NM <> "", g内訳NM, "差額支給分　－　" & Refer("地単事業設定", "事業名", "NO = " & seikyuucnt & " And NENDO = '" & dr("tb1_NENDO") & "' And " _
                                     & "TCD" & " = " & dr("tb1_TCD") & " And " _
                                     & "HCD" & " = " & dr("tb1_HCD") _
                                     , "")), "'", "''") & "'" '内訳NM
                    ins += "," & 5                              '事業NO
                    ins += "," & Refer2("地単事業設定", "CD", "NO = " & seikyuucnt & " And NENDO = '" & dr("tb1_NENDO") & "' And " _
                                                     & "TCD" & " = " & dr("tb1_TCD") & " And " _
                                                     & "HCD" & " = " & dr("tb1_HCD") _
                                                     , "") '事業CD

                    ' T51 → 件数, T52 → 日数, fixed 0 → 費用額, then T54, T55, T56 into 保険者負担, 一部負担,
                    ' 他法負担.
                    ins += "," & dr("tb1_T51")
                    ins += "," & dr("tb1_T52")
                    ins += "," & 0
                    ins += "," & dr("tb1_T54")
                    ins += "," & dr("tb1_T55")
                    ins += "," & dr("tb1_T56")
                    ins += ");"

                    _database.ExecuteSql(ins, -1)

                End While
            End If

            ' Reached only after every row has been inserted.
            r = True

        Catch ex As Exception
            Throw New Exception("食事差額分05 " & ex.Message, ex)
        Finally
            ' Runs on both paths, so the reader is released even when an insert fails.
            If dr IsNot Nothing Then dr.Dispose()
        End Try

        Return r

    End Function
End Class
