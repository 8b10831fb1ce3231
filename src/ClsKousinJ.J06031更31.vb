' Builds the summary work rows in JISY07WK for the current fiscal year and prefecture. The method
' first empties JISY07WK, then reads qualifying base rows (DIV 1 to 18) from JISY08F31. For each
' row it adds decided-minus-re-examined counts from the DIV+18 partner row and from the matching
' JISY09F31 rows. It multiplies those counts by the row's claimed points and inserts one JISY07WK
' row per base row, so the table holds only this run's output.
Option Strict Off
Option Explicit On

Imports System.Data.Odbc

Partial Public Class ClsKousinJ

    '********************************************************************************
    '総括票2表3表作成
    '
    '               引数  gikbn1 : 1=後期高齢含む
    '********************************************************************************
    Public Function J06031更31(gikbn1 As Integer) As Boolean

        Dim myread As OdbcDataReader = Nothing

        Dim wSQL As String
        Dim RET As Boolean = False

        ' The delete runs outside the Try, so a failure here reaches the caller unwrapped and
        ' before any rows are read.
        _database.ExecuteSql("Delete From JISY07WK")

        '集計（補助含む）
        wSQL = "select "
        wSQL = wSQL & " tb1.NENDO as tb1_NENDO"
        wSQL = wSQL & ",tb1.TUKI as tb1_TUKI"
        wSQL = wSQL & ",tb1.TCD as tb1_TCD"
        wSQL = wSQL & ",tb1.HCD as tb1_HCD"
        wSQL = wSQL & ",tb1.DIV as tb1_DIV"
        wSQL = wSQL & ",tb1.CHKKEY as tb1_CHKKEY"
        wSQL = wSQL & ",tb1.J0001 as tb1_J0001"
        wSQL = wSQL & ",tb1.J0002 as tb1_J0002"
        wSQL = wSQL & ",tb1.J0003 as tb1_J0003"
        wSQL = wSQL & ",tb1.J0004 as tb1_J0004"
        wSQL = wSQL & ",tb1.J0010 as tb1_J0010"                                                          '施設名
        wSQL = wSQL & ",tb1.J0011 as tb1_J0011"                                                 '審査決定件数
        wSQL = wSQL & ",tb1.J0014 as tb1_J0014"                                                  '再審査件数
        wSQL = wSQL & ",tb1.J0017 as tb1_J0017"                                                              '請求点数

        wSQL = wSQL & " from JISY08F31 as tb1"

        ' FiscalYear is compared as a quoted string, while PrefectureNumber and InsurerNumber
        ' below go in as bare numbers.
        wSQL = wSQL & "  where tb1.NENDO =  '" & FiscalYear & "' "

        '登録県でない場合選択県のみ
        wSQL = wSQL & " and  tb1.TCD =  " & PrefectureNumber.ToString() & " "
        '後期高齢を含んでいるか
        wSQL = wSQL & " and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0) " &
                            "or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1 " &
                            " and   " & gikbn1.ToString & "= 1)) "

        '施設があること
        wSQL = wSQL & " and  tb1.J0010<>'' "
        wSQL = wSQL & " and  tb1.HCD between 300 and 887 "
        ' Only base divisions are read; their partner rows at DIV+18 (19 to 36) are reached
        ' through the subqueries and the Refer2 lookups, never as rows of their own.
        wSQL = wSQL & " and  tb1.DIV between 01 and 18 "
        ' A base row is kept if J0011 is nonzero on it or on any of its three partner rows, so a
        ' row whose own count is zero still produces output when a partner has activity.
        wSQL = wSQL & " and  (tb1.J0011<>0 " &
                      " or  ( (select J0011 from JISY08F31 where  NENDO = tb1.NENDO  and  TCD = tb1.TCD  and  HCD = tb1.HCD  and  DIV = tb1.DIV+18) <>0) " &
                      " or   (select J0011 from JISY09F31 where  NENDO = tb1.NENDO  and  TCD = tb1.TCD  and  HCD = tb1.HCD  and  DIV = tb1.DIV) <>0 " &
                      " or   (select J0011 from JISY09F31 where  NENDO = tb1.NENDO  and  TCD = tb1.TCD  and  HCD = tb1.HCD  and  DIV = tb1.DIV+18) <>0) "

        Try

            myread = _database.ExecuteSql2(wSQL)

            If myread.HasRows Then
                While myread.Read
                    Dim WK_KEIJ As Decimal
                    Dim WK_KDEN As Decimal
                    Dim WK_DENGK As Decimal
                    ' Late binding under Option Strict Off does the arithmetic. Example: J0011 =
                    ' 10 and J0014 = 2 on this row, and the DIV+18 row of JISY08F31 yields 3, so
                    ' WK_KEIJ = 10 - 2 + 3 = 11.
                    WK_KEIJ = CDec(myread("tb1_J0011") - myread("tb1_J0014") + Refer2("JISY08F31", "J0011-J0014", "NENDO = '" & myread("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myread("tb1_TCD") & " And " & "HCD" & " = " & myread("tb1_HCD") & " And " & "DIV" & " = " & myread("tb1_DIV") + 18, "") + 0)
                    ' The same J0011-J0014 expression is looked up in JISY09F31 for both DIV and
                    ' DIV+18. For example, results of 4 and 1 give WK_KDEN = 5.
                    WK_KDEN = CDec(Refer2("JISY09F31", "J0011-J0014", "NENDO = '" & myread("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myread("tb1_TCD") & " And " & "HCD" & " = " & myread("tb1_HCD") & " And " & "DIV" & " = " & myread("tb1_DIV"), "") + Refer2("JISY09F31", "J0011-J0014", "NENDO = '" & myread("tb1_NENDO") & "'" & " And " & "TCD" & " = " & myread("tb1_TCD") & " And " & "HCD" & " = " & myread("tb1_HCD") & " And " & "DIV" & " = " & myread("tb1_DIV") + 18, "") + 0)
                    WK_DENGK = WK_KEIJ + WK_KDEN

                    Dim WK_SEIKYUTEN As Decimal
                    Dim WK_SEIKYU_T As Decimal
                    WK_SEIKYUTEN = myread("tb1_J0017") + 0

                    Dim WK_TENKEI As Decimal
                    Dim WK_TENKEN As Decimal
                    ' Both counts use the same per-row point value J0017, truncated to whole
                    ' points. For example, at 120 points, 11 * 120 = 1320 and 5 * 120 = 600.
                    WK_TENKEI = _common.Round(WK_KEIJ * WK_SEIKYUTEN, 0, enmRoundType.ROUND_DOWN)
                    WK_TENKEN = _common.Round(WK_KDEN * WK_SEIKYUTEN, 0, enmRoundType.ROUND_DOWN)
                    WK_SEIKYU_T = WK_TENKEI + WK_TENKEN

                    wSQL = "insert into JISY07WK("
                    wSQL = wSQL & "  NENDO"
                    wSQL = wSQL & " ,TUKI"
                    wSQL = wSQL & " ,TCD"
                    wSQL = wSQL & " ,HCD"
                    wSQL = wSQL & " ,DIV"
                    wSQL = wSQL & " ,CHKKEY"
                    wSQL = wSQL & " ,J0001"
                    wSQL = wSQL & " ,J0002"
                    wSQL = wSQL & " ,J0003"
                    wSQL = wSQL & " ,J0004"
                    wSQL = wSQL & " ,J0040"
                    wSQL = wSQL & " ,J0041"
                    wSQL = wSQL & " ,J0042"
                    wSQL = wSQL & " ,J0044"
                    wSQL = wSQL & " ,J0045"
                    wSQL = wSQL & ")"
                    wSQL = wSQL & " values("
                    wSQL = wSQL & " " & "'" & myread("tb1_NENDO") & "'"
                    ' A null month is written as SQL null instead of a quoted empty value.
                    wSQL = wSQL & "," & IIf(IsDBNull(myread("tb1_TUKI")), "null", "'" & myread("tb1_TUKI") & "'")
                    wSQL = wSQL & "," & myread("tb1_TCD").ToString
                    wSQL = wSQL & "," & myread("tb1_HCD").ToString
                    wSQL = wSQL & "," & "'" & myread("tb1_DIV") & "'"
                    ' Doubling single quotes keeps the text columns from ending the string literal
                    ' early.
                    wSQL = wSQL & "," & "'" & Replace(myread("tb1_CHKKEY").ToString, "'", "''") & "'"
                    wSQL = wSQL & "," & "'" & Replace(myread("tb1_J0001").ToString, "'", "''") & "'"
                    wSQL = wSQL & "," & "'" & Replace(myread("tb1_J0002").ToString, "'", "''") & "'"
                    wSQL = wSQL & "," & "'" & Replace(myread("tb1_J0003").ToString, "'", "''") & "'"
                    wSQL = wSQL & "," & "'" & Replace(myread("tb1_J0004").ToString, "'", "''") & "'"
                    wSQL = wSQL & "," & "'" & Replace(myread("tb1_J0010").ToString, "'", "''") & "'"
                    ' J0040 receives the combined count (11 + 5 = 16 in the example), J0041 is
                    ' always written as 0, J0044 copies J0017, and J0045 receives the point total
                    ' (1920).
                    wSQL = wSQL & "," & "'" & CStr(WK_KEIJ + WK_KDEN) & "'"
                    wSQL = wSQL & "," & "0"
                    wSQL = wSQL & "," & "'" & myread("tb1_J0017") + 0 & "'"
                    wSQL = wSQL & "," & "'" & CStr(WK_TENKEI + WK_TENKEN) & "'"
                    wSQL = wSQL & ");"
                    _database.ExecuteSql(wSQL)
                End While
            End If

            ' The method returns True whenever it returns at all, because every caught error is
            ' rethrown with the method name prefixed.
            RET = True

        Catch ex As Exception
            Throw New Exception("J06031更31 " & ex.Message, ex)
        Finally
            ' The reader is disposed on both success and failure, including when the query returns
            ' no rows.
            If myread IsNot Nothing Then
                myread.Dispose()
            End If
        End Try

        Return RET

    End Function

End Class
