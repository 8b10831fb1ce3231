' Copies meal-cost-difference rows from 食事差額 into 分解ファイル, one insert per source row. The three
' functions differ only in the column group they read (T61–T66, T71–T76, T81–T86) and the fixed
' 事業NO they write (6, 7, 8). Each one filters 食事差額 by an inclusive TUKI range, the class-level
' PrefectureNumber and InsurerNumber, and the caller's DIV. It then walks the reader, and for each
' row looks up a label and code in 地単事業設定 keyed by that row's NENDO, TCD and HCD plus the fixed
' 事業NO. These functions only insert; they neither delete nor update existing 分解ファイル rows.
Imports System.Data.Odbc

Partial Public Class ClsKousin集計

    '*  処理概要   :食事差額分の更新処理(06)
    '*  戻り値　　 :True=正常終了、False=異常終了
    Public Function 食事差額分06(ByVal gS_TUKI As String, ByVal gE_TUKI As String, ByVal gDIV As Integer, ByVal g内訳NM As String) As Boolean
        ' Starts as Nothing so the Finally block can tell whether ExecuteSql2 ever returned a
        ' reader; if the select itself throws, there is nothing to dispose.
        Dim tb1_Reader As OdbcDataReader = Nothing
        Dim strSQL As String
        Dim strSQL2 As String
        ' Declared Decimal, so concatenation renders it as a plain integer such as 6, both in the
        ' insert values and in the 地単事業設定 where clauses.
        Dim ins事業NO As Decimal
        Dim strSQL_fol As String
        食事差額分06 = False

        '集計対象データ作成
        strSQL = "select "
        strSQL += " tb1.NENDO as tb1_NENDO"
        strSQL += ",tb1.TUKI as tb1_TUKI"
        strSQL += ",tb1.TCD as tb1_TCD"
        strSQL += ",tb1.HCD as tb1_HCD"
        ' Only T61, T62, T64, T65 and T66 are read; T63 is not selected, and the 費用額 column is
        ' filled with the literal 0 instead.
        strSQL += ",tb1.T61 as tb1_T61"
        strSQL += ",tb1.T62 as tb1_T62"
        strSQL += ",tb1.T64 as tb1_T64"
        strSQL += ",tb1.T65 as tb1_T65"
        strSQL += ",tb1.T66 as tb1_T66"
        strSQL += " from 食事差額 as tb1"

        ' The TUKI bounds are quoted with single quotes doubled, so a bound such as O'X stays one
        ' literal. TCD, HCD and DIV are numeric and go in unquoted, and between includes both
        ' ends.
        strSQL2 = "  where tb1.TUKI between '" & Replace(gS_TUKI, "'", "''") & "' and '" & Replace(gE_TUKI, "'", "''") & "' and tb1.TCD = " & PrefectureNumber.ToString & " and tb1.HCD = " & InsurerNumber.ToString & " and tb1.DIV = " & gDIV & ";"

        Try
            ' The reader stays open for the whole loop while the inserts and the Refer/Refer2
            ' lookups run through the same _database object.
            tb1_Reader = _database.ExecuteSql2(strSQL & strSQL2, -1)

            '食事差額データ
            If tb1_Reader.HasRows = True Then
                ' This fixed number fills 内訳CD and 事業NO and is the NO key for both 地単事業設定 lookups.
                ' With no matching rows nothing is inserted and the function still returns True.
                ins事業NO = 6
                While tb1_Reader.Read

                    strSQL_fol = "insert into 分解ファイル("
                    strSQL_fol += "  NENDO"
                    strSQL_fol += " ,TUKI"
                    strSQL_fol += " ,TUKI_S"
                    strSQL_fol += " ,TCD"
                    strSQL_fol += " ,HCD"
                    strSQL_fol += " ,帳票CD"
                    strSQL_fol += " ,被保CD"
                    strSQL_fol += " ,内訳CD"
                    strSQL_fol += " ,内訳NM"
                    strSQL_fol += " ,事業NO"
                    strSQL_fol += " ,事業CD"
                    strSQL_fol += " ,件数"
                    strSQL_fol += " ,日数"
                    strSQL_fol += " ,費用額"
                    strSQL_fol += " ,保険者負担"
                    strSQL_fol += " ,一部負担"
                    strSQL_fol += " ,他法負担"
                    strSQL_fol += ")"
                    strSQL_fol += " values("
                    strSQL_fol += " '" & tb1_Reader("tb1_NENDO") & "'"
                    strSQL_fol += ",'" & tb1_Reader("tb1_TUKI") & "'"
                    ' TUKI_S is TUKI moved back two calendar months by DateAdd, which needs TUKI
                    ' to convert to a Date. A month-end day is clamped, so day 31 becomes day 30
                    ' when the target month has 30 days. The result is then turned into text by
                    ' VB's Date-to-String conversion before quoting.
                    strSQL_fol += ",'" & DateAdd("m", -2, tb1_Reader("tb1_TUKI")) & "'"
                    strSQL_fol += "," & tb1_Reader("tb1_TCD")
                    strSQL_fol += "," & tb1_Reader("tb1_HCD")
                    ' 帳票CD is always 2 here, and 被保CD receives gDIV, the same value used to filter
                    ' the source rows.
                    strSQL_fol += "," & 2
                    strSQL_fol += "," & gDIV
                    strSQL_fol += "," & ins事業NO
                    ' A non-empty g内訳NM becomes the label for every row. Otherwise the label is
                    ' the fixed prefix plus 事業名, looked up by NO, NENDO, TCD and HCD of the
                    ' current row. Either way, single quotes are doubled before the value is
                    ' quoted.
                    strSQL_fol += ",'" & Replace(If(g内訳NM <> "", g内訳NM, "差額支給分　－　" & Refer("地単事業設定", "事業名", "NO = " & ins事業NO & " And NENDO = '" & tb1_Reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & tb1_Reader("tb1_TCD") & " And " & "HCD" & " = " & tb1_Reader("tb1_HCD"), "")), "'", "''") & "'"
                    strSQL_fol += "," & ins事業NO
                    ' 事業CD comes from the same 地単事業設定 key through Refer2 and is spliced in
                    ' unquoted, so the returned value has to form a valid literal for the insert
                    ' to succeed.
                    strSQL_fol += "," & Refer2("地単事業設定", "CD", "NO = " & ins事業NO & " And NENDO = '" & tb1_Reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & tb1_Reader("tb1_TCD") & " And " & "HCD" & " = " & tb1_Reader("tb1_HCD"), "")
                    ' Values map to columns by position: T61 goes to 件数, T62 to 日数, 0 to 費用額, T64
                    ' to 保険者負担, T65 to 一部負担 and T66 to 他法負担.
                    strSQL_fol += "," & tb1_Reader("tb1_T61")
                    strSQL_fol += "," & tb1_Reader("tb1_T62")
                    strSQL_fol += "," & 0
                    strSQL_fol += "," & tb1_Reader("tb1_T64")
                    strSQL_fol += "," & tb1_Reader("tb1_T65")
                    strSQL_fol += "," & tb1_Reader("tb1_T66")
                    strSQL_fol += ");"

                    ' Each source row is inserted immediately as its own statement; rows inserted
                    ' before a failing one are not undone by this code.
                    _database.ExecuteSql(strSQL_fol, -1)
                End While
            End If

            食事差額分06 = True

        Catch ex As Exception
            ' Any failure is rethrown with the function name prefixed and the original kept as
            ' InnerException. Callers therefore see either True or an exception, and the initial
            ' False never reaches them.
            Throw New Exception("食事差額分06 " & ex.Message, ex)
        Finally
            ' Runs on both success and failure, closing the reader that ExecuteSql2 opened.
            If tb1_Reader IsNot Nothing Then
                tb1_Reader.Dispose()
            End If
        End Try
    End Function
    '*  処理概要   :食事差額分の更新処理(07)
    '*  戻り値　　 :True=正常終了、False=異常終了
    Public Function 食事差額分07(ByVal gS_TUKI As String, ByVal gE_TUKI As String, ByVal gDIV As Integer, ByVal g内訳NM As String) As Boolean
        Dim tb1_Reader As OdbcDataReader = Nothing
        Dim strSQL As String
        Dim strSQL2 As String
        Dim ins事業NO As Decimal
        Dim strSQL_fol As String
        食事差額分07 = False

        '集計対象データ作成
        strSQL = "select "
        strSQL += " tb1.NENDO as tb1_NENDO"
        strSQL += ",tb1.TUKI as tb1_TUKI"
        strSQL += ",tb1.TCD as tb1_TCD"
        strSQL += ",tb1.HCD as tb1_HCD"
        ' Reads the 7x column group; as in 食事差額分06, T73 is not selected and 費用額 is written as 0.
        strSQL += ",tb1.T71 as tb1_T71"
        strSQL += ",tb1.T72 as tb1_T72"
        strSQL += ",tb1.T74 as tb1_T74"
        strSQL += ",tb1.T75 as tb1_T75"
        strSQL += ",tb1.T76 as tb1_T76"
        strSQL += " from 食事差額 as tb1"

        strSQL2 = "  where tb1.TUKI between '" & Replace(gS_TUKI, "'", "''") & "' and '" & Replace(gE_TUKI, "'", "''") & "' and tb1.TCD = " & PrefectureNumber.ToString & " and tb1.HCD = " & InsurerNumber.ToString & " and tb1.DIV = " & gDIV & ";"

        Try
            tb1_Reader = _database.ExecuteSql2(strSQL & strSQL2, -1)

            '食事差額データ
            If tb1_Reader.HasRows = True Then
                ' 事業NO 7 selects the 地単事業設定 entry used for both the default label and 事業CD, and it
                ' also fills 内訳CD.
                ins事業NO = 7
                While tb1_Reader.Read

                    strSQL_fol = "insert into 分解ファイル("
                    strSQL_fol += "  NENDO"
                    strSQL_fol += " ,TUKI"
                    strSQL_fol += " ,TUKI_S"
                    strSQL_fol += " ,TCD"
                    strSQL_fol += " ,HCD"
                    strSQL_fol += " ,帳票CD"
                    strSQL_fol += " ,被保CD"
                    strSQL_fol += " ,内訳CD"
                    strSQL_fol += " ,内訳NM"
                    strSQL_fol += " ,事業NO"
                    strSQL_fol += " ,事業CD"
                    strSQL_fol += " ,件数"
                    strSQL_fol += " ,日数"
                    strSQL_fol += " ,費用額"
                    strSQL_fol += " ,保険者負担"
                    strSQL_fol += " ,一部負担"
                    strSQL_fol += " ,他法負担"
                    strSQL_fol += ")"
                    strSQL_fol += " values("
                    strSQL_fol += " '" & tb1_Reader("tb1_NENDO") & "'"
                    strSQL_fol += ",'" & tb1_Reader("tb1_TUKI") & "'"
                    ' The two-month shift works as in 食事差額分06, including clamping to the last day
                    ' of a shorter target month.
                    strSQL_fol += ",'" & DateAdd("m", -2, tb1_Reader("tb1_TUKI")) & "'"
                    strSQL_fol += "," & tb1_Reader("tb1_TCD")
                    strSQL_fol += "," & tb1_Reader("tb1_HCD")
                    strSQL_fol += "," & 2
                    strSQL_fol += "," & gDIV
                    strSQL_fol += "," & ins事業NO
                    ' Because ins事業NO is 7 here, the default label reads a different 地単事業設定 row
                    ' than 食事差額分06 does for the same NENDO, TCD and HCD.
                    strSQL_fol += ",'" & Replace(If(g内訳NM <> "", g内訳NM, "差額支給分　－　" & Refer("地単事業設定", "事業名", "NO = " & ins事業NO & " And NENDO = '" & tb1_Reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & tb1_Reader("tb1_TCD") & " And " & "HCD" & " = " & tb1_Reader("tb1_HCD"), "")), "'", "''") & "'"
                    strSQL_fol += "," & ins事業NO
                    strSQL_fol += "," & Refer2("地単事業設定", "CD", "NO = " & ins事業NO & " And NENDO = '" & tb1_Reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & tb1_Reader("tb1_TCD") & " And " & "HCD" & " = " & tb1_Reader("tb1_HCD"), "")
                    ' T71 and T72 become 件数 and 日数; T74, T75 and T76 become 保険者負担, 一部負担 and 他法負担.
                    strSQL_fol += "," & tb1_Reader("tb1_T71")
                    strSQL_fol += "," & tb1_Reader("tb1_T72")
                    strSQL_fol += "," & 0
                    strSQL_fol += "," & tb1_Reader("tb1_T74")
                    strSQL_fol += "," & tb1_Reader("tb1_T75")
                    strSQL_fol += "," & tb1_Reader("tb1_T76")
                    strSQL_fol += ");"

                    _database.ExecuteSql(strSQL_fol, -1)
                End While
            End If

            食事差額分07 = True

        Catch ex As Exception
            ' The 食事差額分07 prefix in the message identifies which of the three variants failed.
            Throw New Exception("食事差額分07 " & ex.Message, ex)
        Finally
            If tb1_Reader IsNot Nothing Then
                tb1_Reader.Dispose()
            End If
        End Try
    End Function
    '*  処理概要   :食事差額分の更新処理(08)
    '*  戻り値　　 :True=正常終了、False=異常終了
    Public Function 食事差額分08(ByVal gS_TUKI As String, ByVal gE_TUKI As String, ByVal gDIV As Integer, ByVal g内訳NM As String) As Boolean
        Dim tb1_Reader As OdbcDataReader = Nothing
        Dim strSQL As String
        Dim strSQL2 As String
        Dim ins事業NO As Decimal
        Dim strSQL_fol As String
        食事差額分08 = False

        '集計対象データ作成
        strSQL = "select "
        strSQL += " tb1.NENDO as tb1_NENDO"
        strSQL += ",tb1.TUKI as tb1_TUKI"
        strSQL += ",tb1.TCD as tb1_TCD"
        strSQL += ",tb1.HCD as tb1_HCD"
        ' Reads the 8x column group; the mapping to 分解ファイル columns matches the other two functions
        ' position for position.
        strSQL += ",tb1.T81 as tb1_T81"
        strSQL += ",tb1.T82 as tb1_T82"
        strSQL += ",tb1.T84 as tb1_T84"
        strSQL += ",tb1.T85 as tb1_T85"
        strSQL += ",tb1.T86 as tb1_T86"
        strSQL += " from 食事差額 as tb1"

        strSQL2 = "  where tb1.TUKI between '" & Replace(gS_TUKI, "'", "''") & "' and '" & Replace(gE_TUKI, "'", "''") & "' and tb1.TCD = " & PrefectureNumber.ToString & " and tb1.HCD = " & InsurerNumber.ToString & " and tb1.DIV = " & gDIV & ";"

        Try
            tb1_Reader = _database.ExecuteSql2(strSQL & strSQL2, -1)

            '食事差額データ
            If tb1_Reader.HasRows = True Then
                ' Each variant re-runs the same 食事差額 filter, so producing all three groups reads
                ' the matching source rows three times.
                ins事業NO = 8
                While tb1_Reader.Read

                    strSQL_fol = "insert into 分解ファイル("
                    strSQL_fol += "  NENDO"
                    strSQL_fol += " ,TUKI"
                    strSQL_fol += " ,TUKI_S"
                    strSQL_fol += " ,TCD"
                    strSQL_fol += " ,HCD"
                    strSQL_fol += " ,帳票CD"
                    strSQL_fol += " ,被保CD"
                    strSQL_fol += " ,内訳CD"
                    strSQL_fol += " ,内訳NM"
                    strSQL_fol += " ,事業NO"
                    strSQL_fol += " ,事業CD"
                    strSQL_fol += " ,件数"
                    strSQL_fol += " ,日数"
                    strSQL_fol += " ,費用額"
                    strSQL_fol += " ,保険者負担"
                    strSQL_fol += " ,一部負担"
                    strSQL_fol += " ,他法負担"
                    strSQL_fol += ")"
                    strSQL_fol += " values("
                    strSQL_fol += " '" & tb1_Reader("tb1_NENDO") & "'"
                    strSQL_fol += ",'" & tb1_Reader("tb1_TUKI") & "'"
                    strSQL_fol += ",'" & DateAdd("m", -2, tb1_Reader("tb1_TUKI")) & "'"
                    strSQL_fol += "," & tb1_Reader("tb1_TCD")
                    strSQL_fol += "," & tb1_Reader("tb1_HCD")
                    strSQL_fol += "," & 2
                    strSQL_fol += "," & gDIV
                    strSQL_fol += "," & ins事業NO
                    ' g内訳NM takes precedence when non-empty, so the label is then the same for
                    ' every row and does not reflect 事業NO 8.
                    strSQL_fol += ",'" & Replace(If(g内訳NM <> "", g内訳NM, "差額支給分　－　" & Refer("地単事業設定", "事業名", "NO = " & ins事業NO & " And NENDO = '" & tb1_Reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & tb1_Reader("tb1_TCD") & " And " & "HCD" & " = " & tb1_Reader("tb1_HCD"), "")), "'", "''") & "'"
                    strSQL_fol += "," & ins事業NO
                    ' The 事業CD lookup is keyed by NO = 8 plus the current row's NENDO, TCD and
                    ' HCD.
                    strSQL_fol += "," & Refer2("地単事業設定", "CD", "NO = " & ins事業NO & " And NENDO = '" & tb1_Reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & tb1_Reader("tb1_TCD") & " And " & "HCD" & " = " & tb1_Reader("tb1_HCD"), "")
                    strSQL_fol += "," & tb1_Reader("tb1_T81")
                    strSQL_fol += "," & tb1_Reader("tb1_T82")
                    strSQL_fol += "," & 0
                    strSQL_fol += "," & tb1_Reader("tb1_T84")
                    strSQL_fol += "," & tb1_Reader("tb1_T85")
                    strSQL_fol += "," & tb1_Reader("tb1_T86")
                    strSQL_fol += ");"

                    ' Executed once per row while the select reader on 食事差額 is still open.
                    _database.ExecuteSql(strSQL_fol, -1)
                End While
            End If

            食事差額分08 = True

        Catch ex As Exception
            ' The 食事差額分08 prefix in the message identifies which of the three variants failed.
            Throw New Exception("食事差額分08 " & ex.Message, ex)
        Finally
            If tb1_Reader IsNot Nothing Then
                tb1_Reader.Dispose()
            End If
        End Try
    End Function

End Class
