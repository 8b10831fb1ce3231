' Fills the local-subsidy code fields of HENY09F11 for one fiscal year, prefecture number and
' insurer number. The rows are read first. For each row, a code is looked up in 地単コード, choosing
' the column from the row's DIV. That code is written to H0001 and split into H0002–H0004. An
' adjustment rate found by that same code is rounded and stored in H0017. Each row is updated by
' its PKSEQ as soon as it is read.
Option Explicit On

Imports System.Data.Odbc

Partial Public Class ClsKousinH

    '**********************************************************************************
    '　機能：	地単コード設定 *地単・補助金
    '
    '　引数：	None
    '
    '　戻値：	True:成功、False：失敗
    '
    '　機能：地単コード設定
    '
    '**********************************************************************************
    Function H081F更T() As Boolean
        Dim Sql As String
        ' The reader is declared outside Try so that Finally can dispose it, and it starts as
        ' Nothing so that a failure before ExecuteSql2 returns is handled too.
        Dim dw As OdbcDataReader = Nothing
        Dim wSql As String
        ' Every exception is rethrown below, so callers get either True or an exception; this
        ' False is only the starting value.
        H081F更T = False

        Sql = "select "
        Sql = Sql & " tb1.PKSEQ as tb1_PKSEQ"
        Sql = Sql & ",tb1.H0001 as tb1_H0001"
        Sql = Sql & ",tb1.DIV as tb1_DIV"
        Sql = Sql & ",tb1.NENDO as tb1_NENDO"
        Sql = Sql & ",tb1.TCD as tb1_TCD"
        Sql = Sql & ",tb1.HCD as tb1_HCD"
        Sql = Sql & ",tb1.H0002 as tb1_H0002"
        Sql = Sql & ",tb1.H0003 as tb1_H0003"
        Sql = Sql & ",tb1.H0004 as tb1_H0004"
        Sql = Sql & ",tb1.H0017 as tb1_H0017"
        Sql = Sql & " from HENY09F11 as tb1"

        ' FiscalYear is quoted as text, while PrefectureNumber and InsurerNumber go in as bare
        ' numbers, so TCD and HCD are compared without quotes.
        Sql = Sql & "  where tb1.NENDO =  '" & FiscalYear & "' " _
                          & " and  tb1.TCD =  " & PrefectureNumber.ToString & " " _
                          & " and  tb1.HCD =  " & InsurerNumber.ToString & ""
        Try

            dw = _database.ExecuteSql2(Sql)   'SQL実行
            ' DIV picks the lookup column: 01–15 reads CD1 plus DIV, 16–30 reads CD2 plus DIV-15,
            ' 31–45 reads CD1 plus DIV-30, and 46–60 reads CD2 plus DIV-45. For example, "17"
            ' reads CD22 and "33" reads CD13. Any other DIV gives an empty code. The range tests
            ' compare DIV as text, and the subtraction turns it into a number. Each lookup also
            ' requires the row's year, TCD and HCD, with HJKBN 1 and DIV 1.
            If dw.HasRows = True Then
                'レコード数分繰り返し
                Do While dw.Read = True

                    '地単コード名称設定
                    Dim Wk地単コード As String = If(dw("tb1_DIV") >= "01" And dw("tb1_DIV") <= "15" = True, Refer("地単コード", "CD1" & (dw("tb1_DIV") - 0), "NENDO = '" & dw("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dw("tb1_TCD") & " And " & "HCD" & " = " & dw("tb1_HCD") & " And " & "HJKBN" & " = " & "1" & " And " & "DIV" & " = " & "1", ""), If(dw("tb1_DIV") >= "16" And dw("tb1_DIV") <= "30" = True, Refer("地単コード", "CD2" & (dw("tb1_DIV") - 15), "NENDO = '" & dw("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dw("tb1_TCD") & " And " & "HCD" & " = " & dw("tb1_HCD") & " And " & "HJKBN" & " = " & "1" & " And " & "DIV" & " = " & "1", ""), If(dw("tb1_DIV") >= "31" And dw("tb1_DIV") <= "45" = True, Refer("地単コード", "CD1" & (dw("tb1_DIV") - 30), "NENDO = '" & dw("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dw("tb1_TCD") & " And " & "HCD" & " = " & dw("tb1_HCD") & " And " & "HJKBN" & " = " & "1" & " And " & "DIV" & " = " & "1", ""), If(dw("tb1_DIV") >= "46" And dw("tb1_DIV") <= "60" = True, Refer("地単コード", "CD2" & (dw("tb1_DIV") - 45), "NENDO = '" & dw("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dw("tb1_TCD") & " And " & "HCD" & " = " & dw("tb1_HCD") & " And " & "HJKBN" & " = " & "1" & " And " & "DIV" & " = " & "1", ""), ""))))

                    wSql = "UPDATE HENY09F11 SET "
                    ' This repeats the lookup for Wk地単コード. Keep both identical, or H0001 will
                    ' disagree with H0002–H0004. Mid is one-based and skips the first
                    ' character: "X123456" gives H0002 "12", H0003 "34", H0004 "56". A shorter
                    ' code gives shorter or empty parts.
                    wSql = wSql & " H0001 =  '" & Replace(If(dw("tb1_DIV") >= "01" And dw("tb1_DIV") <= "15" = True, Refer("地単コード", "CD1" & (dw("tb1_DIV") - 0), "NENDO = '" & dw("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dw("tb1_TCD") & " And " & "HCD" & " = " & dw("tb1_HCD") & " And " & "HJKBN" & " = " & "1" & " And " & "DIV" & " = " & "1", ""), If(dw("tb1_DIV") >= "16" And dw("tb1_DIV") <= "30" = True, Refer("地単コード", "CD2" & (dw("tb1_DIV") - 15), "NENDO = '" & dw("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dw("tb1_TCD") & " And " & "HCD" & " = " & dw("tb1_HCD") & " And " & "HJKBN" & " = " & "1" & " And " & "DIV" & " = " & "1", ""), If(dw("tb1_DIV") >= "31" And dw("tb1_DIV") <= "45" = True, Refer("地単コード", "CD1" & (dw("tb1_DIV") - 30), "NENDO = '" & dw("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dw("tb1_TCD") & " And " & "HCD" & " = " & dw("tb1_HCD") & " And " & "HJKBN" & " = " & "1" & " And " & "DIV" & " = " & "1", ""), If(dw("tb1_DIV") >= "46" And dw("tb1_DIV") <= "60" = True, Refer("地単コード", "CD2" & (dw("tb1_DIV") - 45), "NENDO = '" & dw("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dw("tb1_TCD") & " And " & "HCD" & " = " & dw("tb1_HCD") & " And " & "HJKBN" & " = " & "1" & " And " & "DIV" & " = " & "1", ""), "")))), "'", "''") & "'" _
                              & ",H0002 =  '" & Replace(Mid(Wk地単コード, 2, 2), "'", "''") & "'" _
                              & ",H0003 =  '" & Replace(Mid(Wk地単コード, 4, 2), "'", "''") & "'" _
                              & ",H0004 =  '" & Replace(Mid(Wk地単コード, 6, 2), "'", "''") & "'" _
                              & ",H0017 =  " & _commonHelper.Round(Refer2("附表事業名", "調整率", "NENDO = '" & dw("tb1_NENDO") & "'" & " And " & "区分" & " = " & "1" & " And " & "CD" & " = " & "'" & Wk地単コード & "'", ""), 4, enmRoundType.ROUND_OFF)
                    ' H0017, built just above, is 調整率 from 附表事業名 for the row's year with 区分 1 and
                    ' CD equal to the new code, rounded to 4 places with ROUND_OFF.
                    wSql = wSql + (" where PKSEQ = " & dw("tb1_PKSEQ") & ";")

                    ' One UPDATE is issued per row before the next row is read.
                    _database.ExecuteSql(wSql)

                Loop
            End If

            ' This is reached after every row has been updated, and also when the query finds no
            ' rows.
            H081F更T = True

        Catch ex As Exception
            ' The method name is added as a prefix to the message, and the original exception is
            ' kept as the inner exception.
            Throw New Exception("H081F更T " & ex.Message, ex)
        Finally
            ' The reader is disposed on both success and failure.
            If dw IsNot Nothing Then dw.Dispose()

        End Try

    End Function

End Class
