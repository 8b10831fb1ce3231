' Recalculates the derived columns of 様式26 rows for the current FiscalYear and PrefectureNumber,
' and writes them back row by row. Rows are selected, and for each row its stored inputs are
' combined with values pulled from 様式Y3, 様式X3 and 様式X1 through Refer2 and from 算定省令 through Refer.
' An UPDATE keyed by PKSEQ is then issued while the reader is still open on the next rows. Any
' failure is rethrown with the method name prefixed, and the reader is disposed in every case.
Imports System.Data.Odbc

Partial Public Class ClsKousinC
    '更新・ｸﾗｽ　全体用

#Region "Formukeisan様式26()"

    ''' <summary>
    ''' 様式26計算(デフォルトクエリー)
    ''' </summary>
    ''' <remarks>外部仕様_データ管理編_第3部_様式マスタメンテナンス処理(PG_KH00310)</remarks>
    Public Function 変26更(gikbn1 As Integer) As Boolean
        Dim DR1 As OdbcDataReader = Nothing 'データリーダー
        ' Set to True only after every selected row has been updated; on any error the method
        ' throws instead of returning.
        Dim RtnValue As Boolean = False    '戻り値

        Dim SQL As String = ""
        Dim SQL_U As String = ""

        ' Dimension of the query below: select only, then per-row Refer2 lookups, then one UPDATE
        ' per row.
        Try

            'データクエリー作成
            SQL = "select " '1番目のコロン削除 2020/02/21
            SQL &= " tb1.PKSEQ as tb1_PKSEQ" 'PKSEQ
            SQL &= ",tb1.年度 as tb1_年度" '年度
            SQL &= ",tb1.都道府県番号 as tb1_都道府県番号" '都道府県番号
            SQL &= ",tb1.保険者番号 as tb1_保険者番号" '保険者番号
            SQL &= ",tb1.D011 as tb1_D011" 'D011
            SQL &= ",tb1.D012 as tb1_D012" 'D012
            SQL &= ",tb1.D013 as tb1_D013" 'D013
            SQL &= ",tb1.D014 as tb1_D014" 'D014
            SQL &= ",tb1.D015 as tb1_D015" 'D015
            SQL &= ",tb1.D021 as tb1_D021" 'D021
            SQL &= ",tb1.D022 as tb1_D022" 'D022
            SQL &= ",tb1.D023 as tb1_D023" 'D023
            SQL &= ",tb1.D024 as tb1_D024" 'D024
            SQL &= ",tb1.D025 as tb1_D025" 'D025
            SQL &= ",tb1.D032 as tb1_D032" 'D032
            SQL &= ",tb1.D034 as tb1_D034" 'D034
            SQL &= ",tb1.D035 as tb1_D035" 'D035
            SQL &= ",tb1.D041 as tb1_D041" 'D041
            SQL &= ",tb1.D042 as tb1_D042" 'D042
            SQL &= ",tb1.D043 as tb1_D043" 'D043
            SQL &= ",tb1.D044 as tb1_D044" 'D044
            SQL &= ",tb1.D045 as tb1_D045" 'D045
            SQL &= ",tb1.D052 as tb1_D052" 'D052
            SQL &= ",tb1.D052B as tb1_D052B" 'D052B
            SQL &= ",tb1.D053 as tb1_D053" 'D053
            SQL &= ",tb1.D058 as tb1_D058" 'D058
            SQL &= ",tb1.D054 as tb1_D054" 'D054
            SQL &= ",tb1.D061 as tb1_D061" 'D061
            SQL &= ",tb1.D062 as tb1_D062" 'D062
            SQL &= ",tb1.D062B as tb1_D062B" 'D062B
            SQL &= ",tb1.D063 as tb1_D063" 'D063
            SQL &= ",tb1.D068 as tb1_D068" 'D068
            SQL &= ",tb1.D064 as tb1_D064" 'D064
            SQL &= ",tb1.D065 as tb1_D065" 'D065
            SQL &= ",tb1.D066 as tb1_D066" 'D066
            SQL &= ",tb1.D067 as tb1_D067" 'D067
            SQL &= ",tb1.D101 as tb1_D101" 'D101
            SQL &= ",tb1.D102 as tb1_D102" 'D102
            SQL &= ",tb1.D103 as tb1_D103" 'D103
            SQL &= ",tb1.D104 as tb1_D104" 'D104
            SQL &= ",tb1.省令8条 as tb1_省令8条"
            SQL &= " from 様式26 as tb1"
            SQL &= "  where tb1.年度 =  '" & FiscalYear & "' "
            SQL &= " and  tb1.都道府県番号 =  " & PrefectureNumber.ToString() & " "
            ' gikbn1 is written into the SQL as a literal, so exactly one branch can hold: with 0,
            ' only the row of InsurerNumber matches; with 1, e.g. "(1 = 0 …) or (1= 1 …)", every
            ' insurer whose 保険者マスタ SEL is 1 matches. Any other value matches no rows and the
            ' method still returns True.
            SQL &= " and  (( " & gikbn1.ToString() & " = 0"
            SQL &= "  and  tb1.保険者番号 =  " & InsurerNumber.ToString() & ")"
            SQL &= "  or  ( " & gikbn1.ToString() & "= 1"
            SQL &= "  and   (select SEL from 保険者マスタ where  TCD = tb1.都道府県番号  and  HCD = tb1.保険者番号)  = 1)) "

            DR1 = _database.ExecuteSql2(SQL)

            ' With no matching rows nothing is updated and the method still succeeds.
            If DR1.HasRows() = True Then

                While DR1.Read()
                    ' Each field is cast directly from the reader, so a NULL in any of these
                    ' columns raises a cast error that the Catch wraps.
                    Dim tb1_年度 As Date = DR1.Item("tb1_年度")
                    Dim tb1_都道府県番号 As Decimal = DR1.Item("tb1_都道府県番号")
                    Dim tb1_保険者番号 As Decimal = DR1.Item("tb1_保険者番号")
                    Dim tb1_D011 As Decimal = DR1.Item("tb1_D011")
                    Dim tb1_D012 As Decimal = DR1.Item("tb1_D012")
                    Dim tb1_D014 As Decimal = DR1.Item("tb1_D014")
                    Dim tb1_D015 As Decimal = DR1.Item("tb1_D015")
                    Dim tb1_D021 As Decimal = DR1.Item("tb1_D021")
                    Dim tb1_D022 As Decimal = DR1.Item("tb1_D022")
                    Dim tb1_D024 As Decimal = DR1.Item("tb1_D024")
                    Dim tb1_D025 As Decimal = DR1.Item("tb1_D025")
                    Dim tb1_D032 As Decimal = DR1.Item("tb1_D032")
                    Dim tb1_D034 As Decimal = DR1.Item("tb1_D034")
                    Dim tb1_D035 As Decimal = DR1.Item("tb1_D035")
                    Dim tb1_D065 As Decimal = DR1.Item("tb1_D065")

                    ' Every lookup uses the same key (年度, 都道府県番号, 保険者番号) taken from the current
                    ' row, so the referenced forms must hold a row for the same insurer.
                    Dim Ry3_Y055 As Decimal = Me.Refer2("様式Y3", "Y055", "年度 = '" & tb1_年度 & "'" & " And 都道府県番号 = " & tb1_都道府県番号 & " And 保険者番号 = " & tb1_保険者番号, "")
                    Dim Ry3_Y056 As Decimal = Me.Refer2("様式Y3", "Y056", "年度 = '" & tb1_年度 & "'" & " And 都道府県番号 = " & tb1_都道府県番号 & " And 保険者番号 = " & tb1_保険者番号, "")
                    Dim Rx3_X674 As Decimal = Me.Refer2("様式X3", "X674", "年度 = '" & tb1_年度 & "'" & " And 都道府県番号 = " & tb1_都道府県番号 & " And 保険者番号 = " & tb1_保険者番号, "")
                    Dim xD013 As Decimal = tb1_D011 - tb1_D012 - tb1_D014 - tb1_D015 'D013
                    Dim xD023 As Decimal = tb1_D021 - tb1_D022 - tb1_D024 - tb1_D025 'D023
                    Dim xD041 As Decimal = tb1_D011 + tb1_D021 'D041
                    Dim xD052 As Decimal = Ry3_Y055 + Ry3_Y056 'D052
                    ' The column argument is the expression X074-X174, so the difference of the
                    ' two columns is returned as a single value.
                    Dim Rx3_X074_X174 As Decimal = Me.Refer2("様式X3", "X074-X174", "年度 = '" & tb1_年度 & "'" & " And 都道府県番号 = " & tb1_都道府県番号 & " And 保険者番号 = " & tb1_保険者番号, "")
                    ' X674 is scaled by 1/1000, rounded and halved, then subtracted from Y056 plus
                    ' the X3 difference. That result and Y055 are each multiplied by 0.41 and
                    ' rounded, and the sum is clamped at 0. Example: X674=4000 gives 4, halved to
                    ' 2; (100+50-2)*0.41=60.68 rounds to 61; Y055=200 gives 82; so D053=143.
                    Dim xD053 As Decimal = If(Me._commonHelper.Round((Ry3_Y056 + Rx3_X074_X174 - Me._commonHelper.Round(Rx3_X674 / 1000, 0, enmRoundType.ROUND_OFF) / 2) * 0.41, 0, enmRoundType.ROUND_OFF) + Me._commonHelper.Round(Ry3_Y055 * 0.41, 0, enmRoundType.ROUND_OFF) < 0, 0, Me._commonHelper.Round((Ry3_Y056 + Rx3_X074_X174 - Me._commonHelper.Round(Rx3_X674 / 1000, 0, enmRoundType.ROUND_OFF) / 2) * 0.41, 0, enmRoundType.ROUND_OFF) + Me._commonHelper.Round(Ry3_Y055 * 0.41, 0, enmRoundType.ROUND_OFF)) 'D053

                    Dim xD058 As Decimal = Me._commonHelper.Round(Rx3_X674 / 1000, 0, enmRoundType.ROUND_OFF) 'D058
                    ' D054 is not clamped here; a negative result is kept and only D102 below
                    ' floors it at 0.
                    Dim xD054 As Decimal = xD052 + Rx3_X074_X174 - xD053 - xD058 'D054
                    ' The sum of D012 and D022 and the value of D032 are each scaled and rounded
                    ' separately before adding, so the result can differ by one from rounding
                    ' their total.
                    Dim xD062 As Decimal = Me._commonHelper.Round((tb1_D012 + tb1_D022) / 1000, 0, enmRoundType.ROUND_OFF) + Me._commonHelper.Round((tb1_D032) / 1000, 0, enmRoundType.ROUND_OFF) 'D062
                    ' The ratio is rounded to five places before multiplying. Example: 143/300
                    ' gives 0.47667; times D062=50 gives 23.8335, which rounds to 24. A zero D052
                    ' yields 0 instead of dividing.
                    Dim xD063 As Decimal = Me._commonHelper.Round(If(xD052 = 0, 0, Me._commonHelper.Round(xD053 / xD052, 5, enmRoundType.ROUND_OFF) * xD062), 0, enmRoundType.ROUND_OFF) 'D063
                    ' Truncated, not rounded, to five places; zero when D052 is 0.
                    Dim xD066 As Decimal = If(xD052 = 0, 0, Me._commonHelper.Round(xD062 / xD052, 5, enmRoundType.ROUND_DOWN)) 'D066
                    Dim xD062B As Decimal = Me._commonHelper.Round(Rx3_X074_X174 * xD066, 0, enmRoundType.ROUND_OFF)
                    ' X044 is looked up twice, once for the zero test and once as the divisor.
                    ' When it is 0, D067 is 0.
                    Dim xD067 As Decimal = If(Me.Refer2("様式X1", "X044", "年度 = '" & tb1_年度 & "'" & " And 都道府県番号 = " & tb1_都道府県番号 & " And 保険者番号 = " & tb1_保険者番号, "") = 0, 0, Me._commonHelper.Round(tb1_D065 / Me.Refer2("様式X1", "X044", "年度 = '" & tb1_年度 & "'" & " And 都道府県番号 = " & tb1_都道府県番号 & " And 保険者番号 = " & tb1_保険者番号, ""), 5, enmRoundType.ROUND_DOWN)) 'D067

                    Dim xD068 As Decimal = Me._commonHelper.Round(Rx3_X674 / 1000 * xD067, 0, enmRoundType.ROUND_OFF)
                    ' D064 depends on D062B and D068, so those two must be computed first.
                    Dim xD064 As Decimal = xD062 + xD062B - xD063 - xD068 'D064

                    Dim xD101 As Decimal = If(xD064 < 0, 0, xD064) 'D101
                    Dim xD102 As Decimal = If(xD054 < 0, 0, xD054) 'D102
                    ' Percentage truncated to an integer. Example: D101=10 and D102=250 give 4.
                    Dim xD103 As Decimal = If(xD102 = 0, 0, Me._commonHelper.Round(xD101 / xD102 * 100, 0, enmRoundType.ROUND_DOWN)) 'D103
                    SQL_U = "UPDATE 様式26 SET "
                    ' Values are concatenated with their default string conversion, so the text
                    ' form of Decimal is what the database receives.
                    SQL_U &= " D013 =  " & xD013 ' 様式マスタ（様式26）の修正 2020/02/28
                    SQL_U &= ",D023 =  " & xD023
                    SQL_U &= ",D041 =  " & xD041
                    ' D042, D044 and D045 are sums of the row's stored inputs computed inline, not
                    ' held in variables.
                    SQL_U &= ",D042 =  " & tb1_D012 + tb1_D022 + tb1_D032
                    SQL_U &= ",D043 =  " & xD013 + xD023
                    SQL_U &= ",D044 =  " & tb1_D014 + tb1_D024 + tb1_D034
                    SQL_U &= ",D045 =  " & tb1_D015 + tb1_D025 + tb1_D035
                    SQL_U &= ",D052 =  " & xD052
                    SQL_U &= ",D052B =  " & Rx3_X074_X174
                    SQL_U &= ",D053 =  " & xD053
                    SQL_U &= ",D058 =  " & xD058
                    SQL_U &= ",D054 =  " & xD054
                    ' D061 is D041 scaled by 1/1000 and rounded.
                    SQL_U &= ",D061 =  " & Me._commonHelper.Round(xD041 / 1000, 0, enmRoundType.ROUND_OFF)
                    SQL_U &= ",D062 =  " & xD062
                    SQL_U &= ",D062B =  " & xD062B
                    SQL_U &= ",D063 =  " & xD063
                    SQL_U &= ",D068 =  " & xD068
                    SQL_U &= ",D064 =  " & xD064
                    SQL_U &= ",D066 =  " & xD066
                    SQL_U &= ",D067 =  " & xD067
                    SQL_U &= ",D101 =  " & xD101
                    SQL_U &= ",D102 =  " & xD102
                    SQL_U &= ",D103 =  " & xD103
                    ' D104 is 80% of D101, truncated, only when D103 is at least 3; for example,
                    ' D101=10 gives 8. Otherwise it is 0.
                    SQL_U &= ",D104 =  " & If(xD103 >= 3, Me._commonHelper.Round(xD101 * 0.8, 0, enmRoundType.ROUND_DOWN), 0)
                    ' Single quotes in the 算定省令 text are doubled so the value stays inside the SQL
                    ' string literal.
                    SQL_U &= ",省令8条 =  '" & Replace(Me.Refer("算定省令", "変更", "NENDO = '" & tb1_年度 & "'" & " And TCD = " & tb1_都道府県番号 & " And HCD = " & tb1_保険者番号, ""), "'", "''") & "'"
                    ' PKSEQ from the current reader row identifies the single row being rewritten.
                    SQL_U &= " where PKSEQ = " & DR1("tb1_PKSEQ") & ";"

                    ' Runs once per row, before the next Read, so rows are updated in the order
                    ' the reader returns them.
                    _database.ExecuteSql(SQL_U)
                End While
            End If

            RtnValue = True

        Catch ex As Exception
            ' The original exception is kept as InnerException, and the message gains the method
            ' name.
            Throw New Exception("変26更 " & ex.Message, ex)
        Finally
            ' The reader may still be Nothing if the query failed, hence the check before
            ' disposing.
            If DR1 IsNot Nothing Then
                DR1.Dispose()
            End If
        End Try

        Return RtnValue

    End Function

#End Region

End Class
