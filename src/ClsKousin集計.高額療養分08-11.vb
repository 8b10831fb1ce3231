' Copies amounts from 高額療養 rows into breakdown rows of 分解ファイル, with one function per breakdown
' code 8 to 11. The four functions differ only in which column digits they read, the breakdown
' code they write and the 地単事業設定 NO they look up. Each selects the rows whose TUKI falls in the
' given range for the class's PrefectureNumber, InsurerNumber and the given DIV. It then issues
' one insert per row through _database, mapping the three amount columns in order to 支払義務, 支払済 and
' 徴収金. Codes 8 to 10 fetch a business name and CD by NO 7 to 9, while code 11 writes a total row
' with business number and CD 0.
Imports System.Data.Odbc

Partial Public Class ClsKousin集計

    '機能：高額療養分08更新処理
    '引数：(in)    gS_TUKI   :開始_月
    '    ：(in)    gE_TUKI   :終了_月
    '    ：(in)    gDIV      :被保CD
    '    ：(in)    g内訳NM   :帳票内訳
    '戻値：True=OK
    '作成：桁だけが異なる関数群

    Public Function 高額療養分08(gS_TUKI As String,
                             gE_TUKI As String,
                             gDIV As Integer,
                             g内訳NM As String) As Boolean

        ' Declared before the Try so the Finally block can dispose the reader even when
        ' ExecuteSql2 or an insert throws.
        Dim OdbcReader As OdbcDataReader = Nothing
        高額療養分08 = False

        ' Builds the source query, aliasing each column with a tb1_ prefix so the loop below reads
        ' fields by those alias names.
        Dim sql As String = ""
        sql += "select "
        sql += " tb1.NENDO as tb1_NENDO"
        sql += ",tb1.TUKI as tb1_TUKI"
        sql += ",tb1.TCD as tb1_TCD"
        sql += ",tb1.HCD as tb1_HCD"
        sql += ",tb1.T81 as tb1_T81"
        sql += ",tb1.T82 as tb1_T82"
        sql += ",tb1.T83 as tb1_T83"
        sql += " from 高額療養 as tb1"
        ' Quotes in the month bounds are doubled so they cannot end the string literal early; the
        ' between test includes both ends, so gS_TUKI equal to gE_TUKI selects a single month.
        sql += String.Format("  where tb1.TUKI between '{0}' and '{1}' and tb1.TCD = {2} and tb1.HCD = {3} and tb1.DIV = {4};",
                              Replace(gS_TUKI, "'", "''"), Replace(gE_TUKI, "'", "''"), PrefectureNumber.ToString, InsurerNumber.ToString, gDIV)

        Try

            ' Every row of this reader is consumed before the function returns, and one insert is
            ' issued per row while the reader is still open.
            OdbcReader = _database.ExecuteSql2(sql, -1)

            ' With no matching rows the loop is skipped and the function still reports True, so an
            ' empty month range is not an error.
            If OdbcReader.HasRows Then
                While OdbcReader.Read

                    Dim sSql As String ' SQL文
                    Dim Ukey As Decimal

                    ' Ukey selects the 地単事業設定 row whose NO is 7, which matches the 事業NO written
                    ' below; as a Decimal it concatenates as plain 7 in the filter text.
                    Ukey = 7

                    'SQL文全体作成
                    sSql = "insert into 分解ファイル("
                    sSql = sSql & "  NENDO"
                    sSql = sSql & " ,TUKI"
                    sSql = sSql & " ,TUKI_S"
                    sSql = sSql & " ,TCD"
                    sSql = sSql & " ,HCD"
                    sSql = sSql & " ,帳票CD"
                    sSql = sSql & " ,被保CD"
                    sSql = sSql & " ,内訳CD"
                    sSql = sSql & " ,内訳NM"
                    sSql = sSql & " ,事業NO"
                    sSql = sSql & " ,事業CD"
                    sSql = sSql & " ,支払義務"
                    sSql = sSql & " ,支払済"
                    sSql = sSql & " ,徴収金"
                    sSql = sSql & ")"
                    sSql = sSql & " values("
                    sSql = sSql & " '" & OdbcReader("tb1_NENDO") & "'"            '年度YYYYはフィールドにSetするとエラー
                    sSql = sSql & ",'" & OdbcReader("tb1_TUKI") & "'"
                    ' TUKI_S is TUKI moved back two months by DateAdd, so a month-3 value becomes
                    ' month 1 and a month-1 value becomes month 11 of the prior year. The row's
                    ' value must convert to a Date or DateAdd throws, and the result is turned
                    ' into text when concatenated.
                    sSql = sSql & ",'" & DateAdd("m", -2, OdbcReader("tb1_TUKI")) & "'"     'Key:Between用
                    sSql = sSql & "," & OdbcReader("tb1_TCD")
                    sSql = sSql & "," & OdbcReader("tb1_HCD")
                    sSql = sSql & "," & 5                                       '帳票CD
                    sSql = sSql & "," & gDIV                                    '被保CD
                    ' The literal 08 is just the integer 8, so the inserted text is 8 with no
                    ' leading zero.
                    sSql = sSql & "," & 08                                      '内訳CD
                    ' A non-empty g内訳NM overrides the name for every row. When it is empty, the
                    ' name is the fixed prefix followed by the 事業名 that Refer returns for this
                    ' row's NENDO, TCD, HCD and NO 7. Quotes are doubled in either case so the
                    ' name stays one literal.
                    sSql = sSql & ",'" & If(g内訳NM <> "", Replace(g内訳NM, "'", "''"), "地方単独事業分　－　" & Replace(Refer("地単事業設定", "事業名", "NO = " & Ukey & " And NENDO = '" & OdbcReader("tb1_NENDO") & "' And " & "TCD" & " = " & OdbcReader("tb1_TCD") & " And " & "HCD" & " = " & OdbcReader("tb1_HCD"), ""), "'", "''")) & "'"    '内訳NM
                    sSql = sSql & "," & 7                                       '事業NO
                    ' Refer2 uses the same filter as the name lookup above, so the name and CD
                    ' come from the same 地単事業設定 row; its result is inserted unquoted.
                    sSql = sSql & "," & Refer2("地単事業設定", "CD", "NO = " & Ukey & " And NENDO = '" & OdbcReader("tb1_NENDO") & "' And " & "TCD" & " = " & OdbcReader("tb1_TCD") & " And " & "HCD" & " = " & OdbcReader("tb1_HCD"), "")  '事業CD
                    ' T81, T82 and T83 go unquoted into 支払義務, 支払済 and 徴収金 in that order, matching
                    ' the column list above.
                    sSql = sSql & "," & OdbcReader("tb1_T81")
                    sSql = sSql & "," & OdbcReader("tb1_T82")
                    sSql = sSql & "," & OdbcReader("tb1_T83")
                    sSql = sSql & ");"

                    ' Each insert is executed at once, so rows inserted before a later failure
                    ' stay in 分解ファイル.
                    _database.ExecuteSql(sSql, -1)
                End While
            End If

            高額療養分08 = True

        Catch ex As Exception
            ' The failure is rethrown with the function name prefixed and the original kept as the
            ' inner exception. A failed call therefore surfaces as an exception, never as a False
            ' result.
            Throw New Exception("高額療養分08 " & ex.Message, ex)
        Finally
            ' The reader is disposed on both the success and failure paths, and the Nothing check
            ' covers a failure before ExecuteSql2 returns.
            If OdbcReader IsNot Nothing Then OdbcReader.Dispose()
        End Try

    End Function

    '機能：高額療養分09更新処理

    Public Function 高額療養分09(gS_TUKI As String,
                             gE_TUKI As String,
                             gDIV As Integer,
                             g内訳NM As String) As Boolean

        Dim OdbcReader As OdbcDataReader = Nothing
        高額療養分09 = False

        Dim sql As String = ""
        sql += "select "
        sql += " tb1.NENDO as tb1_NENDO"
        sql += ",tb1.TUKI as tb1_TUKI"
        sql += ",tb1.TCD as tb1_TCD"
        sql += ",tb1.HCD as tb1_HCD"
        sql += ",tb1.T91 as tb1_T91"
        sql += ",tb1.T92 as tb1_T92"
        sql += ",tb1.T93 as tb1_T93"
        sql += " from 高額療養 as tb1"
        ' Uses the same month, prefecture, insurer and DIV filter as code 8, so both functions
        ' read the same 高額療養 rows.
        sql += String.Format("  where tb1.TUKI between '{0}' and '{1}' and tb1.TCD = {2} and tb1.HCD = {3} and tb1.DIV = {4};",
                              Replace(gS_TUKI, "'", "''"), Replace(gE_TUKI, "'", "''"), PrefectureNumber.ToString, InsurerNumber.ToString, gDIV)

        Try

            OdbcReader = _database.ExecuteSql2(sql, -1)

            If OdbcReader.HasRows Then
                While OdbcReader.Read

                    Dim sSql As String ' SQL文
                    Dim Ukey As Decimal

                    ' NO 8 in 地単事業設定 pairs with 事業NO 8 below.
                    Ukey = 8

                    'SQL文全体作成
                    sSql = "insert into 分解ファイル("
                    sSql = sSql & "  NENDO"
                    sSql = sSql & " ,TUKI"
                    sSql = sSql & " ,TUKI_S"
                    sSql = sSql & " ,TCD"
                    sSql = sSql & " ,HCD"
                    sSql = sSql & " ,帳票CD"
                    sSql = sSql & " ,被保CD"
                    sSql = sSql & " ,内訳CD"
                    sSql = sSql & " ,内訳NM"
                    sSql = sSql & " ,事業NO"
                    sSql = sSql & " ,事業CD"
                    sSql = sSql & " ,支払義務"
                    sSql = sSql & " ,支払済"
                    sSql = sSql & " ,徴収金"
                    sSql = sSql & ")"
                    sSql = sSql & " values("
                    sSql = sSql & " '" & OdbcReader("tb1_NENDO") & "'"            '年度YYYYはフィールドにSetするとエラー
                    sSql = sSql & ",'" & OdbcReader("tb1_TUKI") & "'"
                    sSql = sSql & ",'" & DateAdd("m", -2, OdbcReader("tb1_TUKI")) & "'"     'Key:Between用
                    sSql = sSql & "," & OdbcReader("tb1_TCD")
                    sSql = sSql & "," & OdbcReader("tb1_HCD")
                    sSql = sSql & "," & 5                                       '帳票CD
                    sSql = sSql & "," & gDIV                                    '被保CD
                    ' The literal 09 is the integer 9, inserted as 9.
                    sSql = sSql & "," & 09                                      '内訳CD
                    ' Same naming rule as code 8, but the lookup uses NO 8.
                    sSql = sSql & ",'" & If(g内訳NM <> "", Replace(g内訳NM, "'", "''"), "地方単独事業分　－　" & Replace(Refer("地単事業設定", "事業名", "NO = " & Ukey & " And NENDO = '" & OdbcReader("tb1_NENDO") & "' And " & "TCD" & " = " & OdbcReader("tb1_TCD") & " And " & "HCD" & " = " & OdbcReader("tb1_HCD"), ""), "'", "''")) & "'"    '内訳NM
                    sSql = sSql & "," & 8                                       '事業NO
                    sSql = sSql & "," & Refer2("地単事業設定", "CD", "NO = " & Ukey & " And NENDO = '" & OdbcReader("tb1_NENDO") & "' And " & "TCD" & " = " & OdbcReader("tb1_TCD") & " And " & "HCD" & " = " & OdbcReader("tb1_HCD"), "")  '事業CD
                    ' Columns T91 to T93 feed the three amount fields in order.
                    sSql = sSql & "," & OdbcReader("tb1_T91")
                    sSql = sSql & "," & OdbcReader("tb1_T92")
                    sSql = sSql & "," & OdbcReader("tb1_T93")
                    sSql = sSql & ");"

                    _database.ExecuteSql(sSql, -1)
                End While
            End If

            高額療養分09 = True

        Catch ex As Exception
            ' Wrapping the exception with the function name shows which of the four functions
            ' failed.
            Throw New Exception("高額療養分09 " & ex.Message, ex)
        Finally
            If OdbcReader IsNot Nothing Then OdbcReader.Dispose()
        End Try

    End Function

    '機能：高額療養分10更新処理

    Public Function 高額療養分10(gS_TUKI As String,
                             gE_TUKI As String,
                             gDIV As Integer,
                             g内訳NM As String) As Boolean

        Dim OdbcReader As OdbcDataReader = Nothing
        高額療養分10 = False

        Dim sql As String = ""
        sql += "select "
        sql += " tb1.NENDO as tb1_NENDO"
        sql += ",tb1.TUKI as tb1_TUKI"
        sql += ",tb1.TCD as tb1_TCD"
        sql += ",tb1.HCD as tb1_HCD"
        sql += ",tb1.T101 as tb1_T101"
        sql += ",tb1.T102 as tb1_T102"
        sql += ",tb1.T103 as tb1_T103"
        sql += " from 高額療養 as tb1"
        ' The filter matches the other functions, so each source row yields one breakdown row per
        ' function that is run.
        sql += String.Format("  where tb1.TUKI between '{0}' and '{1}' and tb1.TCD = {2} and tb1.HCD = {3} and tb1.DIV = {4};",
                              Replace(gS_TUKI, "'", "''"), Replace(gE_TUKI, "'", "''"), PrefectureNumber.ToString, InsurerNumber.ToString, gDIV)

        Try

            OdbcReader = _database.ExecuteSql2(sql, -1)

            If OdbcReader.HasRows Then
                While OdbcReader.Read

                    Dim sSql As String ' SQL文
                    Dim Ukey As Decimal

                    ' NO 9 in 地単事業設定 pairs with 事業NO 9 below.
                    Ukey = 9

                    'SQL文全体作成
                    sSql = "insert into 分解ファイル("
                    sSql = sSql & "  NENDO"
                    sSql = sSql & " ,TUKI"
                    sSql = sSql & " ,TUKI_S"
                    sSql = sSql & " ,TCD"
                    sSql = sSql & " ,HCD"
                    sSql = sSql & " ,帳票CD"
                    sSql = sSql & " ,被保CD"
                    sSql = sSql & " ,内訳CD"
                    sSql = sSql & " ,内訳NM"
                    sSql = sSql & " ,事業NO"
                    sSql = sSql & " ,事業CD"
                    sSql = sSql & " ,支払義務"
                    sSql = sSql & " ,支払済"
                    sSql = sSql & " ,徴収金"
                    sSql = sSql & ")"
                    sSql = sSql & " values("
                    sSql = sSql & " '" & OdbcReader("tb1_NENDO") & "'"            '年度YYYYはフィールドにSetするとエラー
                    sSql = sSql & ",'" & OdbcReader("tb1_TUKI") & "'"
                    sSql = sSql & ",'" & DateAdd("m", -2, OdbcReader("tb1_TUKI")) & "'"     'Key:Between用
                    sSql = sSql & "," & OdbcReader("tb1_TCD")
                    sSql = sSql & "," & OdbcReader("tb1_HCD")
                    sSql = sSql & "," & 5                                       '帳票CD
                    sSql = sSql & "," & gDIV                                    '被保CD
                    sSql = sSql & "," & 10                                      '内訳CD
                    ' Same naming rule as code 8, but the lookup uses NO 9.
                    sSql = sSql & ",'" & If(g内訳NM <> "", Replace(g内訳NM, "'", "''"), "地方単独事業分　－　" & Replace(Refer("地単事業設定", "事業名", "NO = " & Ukey & " And NENDO = '" & OdbcReader("tb1_NENDO") & "' And " & "TCD" & " = " & OdbcReader("tb1_TCD") & " And " & "HCD" & " = " & OdbcReader("tb1_HCD"), ""), "'", "''")) & "'"    '内訳NM
                    sSql = sSql & "," & 9                                       '事業NO
                    sSql = sSql & "," & Refer2("地単事業設定", "CD", "NO = " & Ukey & " And NENDO = '" & OdbcReader("tb1_NENDO") & "' And " & "TCD" & " = " & OdbcReader("tb1_TCD") & " And " & "HCD" & " = " & OdbcReader("tb1_HCD"), "")  '事業CD
                    ' Columns T101 to T103 feed the three amount fields in order.
                    sSql = sSql & "," & OdbcReader("tb1_T101")
                    sSql = sSql & "," & OdbcReader("tb1_T102")
                    sSql = sSql & "," & OdbcReader("tb1_T103")
                    sSql = sSql & ");"

                    _database.ExecuteSql(sSql, -1)
                End While
            End If

            高額療養分10 = True

        Catch ex As Exception
            Throw New Exception("高額療養分10 " & ex.Message, ex)
        Finally
            ' Disposal matches the other functions.
            If OdbcReader IsNot Nothing Then OdbcReader.Dispose()
        End Try

    End Function

    '機能：高額療養分11更新処理

    Public Function 高額療養分11(gS_TUKI As String,
                            gE_TUKI As String,
                            gDIV As Integer,
                            g内訳NM As String) As Boolean

        Dim OdbcReader As OdbcDataReader = Nothing
        高額療養分11 = False

        Dim sql As String = ""
        sql += "select "
        sql += " tb1.NENDO as tb1_NENDO"
        sql += ",tb1.TUKI as tb1_TUKI"
        sql += ",tb1.TCD as tb1_TCD"
        sql += ",tb1.HCD as tb1_HCD"
        sql += ",tb1.T111 as tb1_T111"
        sql += ",tb1.T112 as tb1_T112"
        sql += ",tb1.T113 as tb1_T113"
        sql += " from 高額療養 as tb1"
        sql += String.Format("  where tb1.TUKI between '{0}' and '{1}' and tb1.TCD = {2} and tb1.HCD = {3} and tb1.DIV = {4};",
                              Replace(gS_TUKI, "'", "''"), Replace(gE_TUKI, "'", "''"), PrefectureNumber.ToString, InsurerNumber.ToString, gDIV)

        Try
            ' Unlike codes 8 to 10, this function uses no Ukey and makes no 地単事業設定 lookups.
            OdbcReader = _database.ExecuteSql2(sql, -1)

            If OdbcReader.HasRows Then
                While OdbcReader.Read

                    Dim sSql As String ' SQL文

                    'SQL文全体作成
                    sSql = "insert into 分解ファイル("
                    sSql = sSql & "  NENDO"
                    sSql = sSql & " ,TUKI"
                    sSql = sSql & " ,TUKI_S"
                    sSql = sSql & " ,TCD"
                    sSql = sSql & " ,HCD"
                    sSql = sSql & " ,帳票CD"
                    sSql = sSql & " ,被保CD"
                    sSql = sSql & " ,内訳CD"
                    sSql = sSql & " ,内訳NM"
                    sSql = sSql & " ,事業NO"
                    sSql = sSql & " ,事業CD"
                    sSql = sSql & " ,支払義務"
                    sSql = sSql & " ,支払済"
                    sSql = sSql & " ,徴収金"
                    sSql = sSql & ")"
                    sSql = sSql & " values("
                    sSql = sSql & " '" & OdbcReader("tb1_NENDO") & "'"            '年度YYYYはフィールドにSetするとエラー
                    sSql = sSql & ",'" & OdbcReader("tb1_TUKI") & "'"
                    sSql = sSql & ",'" & DateAdd("m", -2, OdbcReader("tb1_TUKI")) & "'"     'Key:Between用
                    sSql = sSql & "," & OdbcReader("tb1_TCD")
                    sSql = sSql & "," & OdbcReader("tb1_HCD")
                    sSql = sSql & "," & 5                                       '帳票CD
                    sSql = sSql & "," & gDIV                                    '被保CD
                    sSql = sSql & "," & 11                                      '内訳CD
                    ' Without an override, the name is the fixed total label rather than a
                    ' looked-up business name.
                    sSql = sSql & ",'" & If(g内訳NM <> "", Replace(g内訳NM, "'", "''"), "地方単独事業分　－　計") & "'"                                '内訳NM
                    ' 事業NO and 事業CD are both 0 here, which sets this total row apart from the
                    ' per-business rows coded 7 to 9.
                    sSql = sSql & "," & 0                                       '事業NO
                    sSql = sSql & "," & 0                                       '事業CD
                    ' Columns T111 to T113 feed the three amount fields in order.
                    sSql = sSql & "," & OdbcReader("tb1_T111")
                    sSql = sSql & "," & OdbcReader("tb1_T112")
                    sSql = sSql & "," & OdbcReader("tb1_T113")
                    sSql = sSql & ");"

                    _database.ExecuteSql(sSql, -1)
                End While
            End If

            高額療養分11 = True

        Catch ex As Exception
            ' The rethrow keeps the original exception as the inner exception, as in the other
            ' functions.
            Throw New Exception("高額療養分11 " & ex.Message, ex)
        Finally
            If OdbcReader IsNot Nothing Then OdbcReader.Dispose()
        End Try

    End Function

End Class
