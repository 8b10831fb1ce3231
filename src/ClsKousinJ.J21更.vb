' Recomputes and writes back the derived amounts of JISY21 rows for the current fiscal year and
' prefecture. J21更 selects the rows in scope. For each row it derives four calculated amounts,
' four totals and four excess amounts from that row's own columns, then issues one UPDATE keyed by
' PKSEQ before reading the next row. Option Strict Off lets the reader's Object values be compared
' with 1 and assigned to Decimal variables without explicit casts.
Option Strict Off
Option Explicit On
Imports System
Imports System.Data.Odbc
Imports System.Web

Partial Public Class ClsKousinJ

    ''' -----------------------------------------------------------------------------------------------------
    ''' 最終データ更新処理 
    ''' ----------------------------------------------------------------------------------------------------- 
    Public Function J21更(gikbn1 As Integer) As Boolean
        ' These hold the J0011 to J0014 values. Only their sum is used, as the base that each
        ' slot's rate multiplies.
        Dim 振込 As Decimal  '  [ﾚｽﾎﾟﾝｽﾃﾞｰﾀ) 54.4.13
        Dim 返送 As Decimal  '  [ﾚｽﾎﾟﾝｽﾃﾞｰﾀ) 54.4.13
        Dim 決定 As Decimal  '  [ﾚｽﾎﾟﾝｽﾃﾞｰﾀ) 54.4.13
        Dim 不能 As Decimal  '  [ﾚｽﾎﾟﾝｽﾃﾞｰﾀ) 54.4.13

        ' Holds the rounded J0081 rate for slot 1. Slots 2 to 4 keep their rates in variables
        ' declared inside the loop.
        Dim その他直験髄按灸鍼柔骨指電変温マ訪広小充算 As Decimal

        Dim dr As OdbcDataReader = Nothing
        Dim WK_SQL As String
        ' Stays False until the loop finishes. On failure the caller gets the wrapped exception,
        ' not a False result.
        J21更 = False
        WK_SQL = "select "

        WK_SQL += " tb1.PKSEQ as tb1_PKSEQ"

        WK_SQL += ",tb1.NENDO as tb1_NENDO"
        WK_SQL += ",tb1.TUKI as tb1_TUKI"
        WK_SQL += ",tb1.TCD as tb1_TCD"
        WK_SQL += ",tb1.HCD as tb1_HCD"
        WK_SQL += ",tb1.DIV as tb1_DIV"
        WK_SQL += ",tb1.CHKKEY as tb1_CHKKEY"
        WK_SQL += ",tb1.J0011 as tb1_J0011"
        WK_SQL += ",tb1.J0012 as tb1_J0012"
        WK_SQL += ",tb1.J0013 as tb1_J0013"
        WK_SQL += ",tb1.J0014 as tb1_J0014"
        WK_SQL += ",tb1.J0081 as tb1_J0081"
        WK_SQL += ",tb1.J0031 as tb1_J0031"
        WK_SQL += ",tb1.J0901 as tb1_J0901"
        WK_SQL += ",tb1.J0082 as tb1_J0082"
        WK_SQL += ",tb1.J0032 as tb1_J0032"
        WK_SQL += ",tb1.J0902 as tb1_J0902"
        WK_SQL += ",tb1.J0083 as tb1_J0083"
        WK_SQL += ",tb1.J0033 as tb1_J0033"
        WK_SQL += ",tb1.J0903 as tb1_J0903"
        WK_SQL += ",tb1.J0084 as tb1_J0084"
        WK_SQL += ",tb1.J0034 as tb1_J0034"
        WK_SQL += ",tb1.J0904 as tb1_J0904"
        WK_SQL += ",tb1.J0041 as tb1_J0041"
        WK_SQL += ",tb1.J0042 as tb1_J0042"
        WK_SQL += ",tb1.J0043 as tb1_J0043"
        WK_SQL += ",tb1.J0044 as tb1_J0044"
        WK_SQL += ",tb1.J0051 as tb1_J0051"
        WK_SQL += ",tb1.J0052 as tb1_J0052"
        WK_SQL += ",tb1.J0053 as tb1_J0053"
        WK_SQL += ",tb1.J0054 as tb1_J0054"
        WK_SQL += ",tb1.J0061 as tb1_J0061"
        WK_SQL += ",tb1.J0062 as tb1_J0062"
        WK_SQL += ",tb1.J0063 as tb1_J0063"
        WK_SQL += ",tb1.J0064 as tb1_J0064"
        WK_SQL += ",tb1.J0071 as tb1_J0071"
        WK_SQL += ",tb1.J0072 as tb1_J0072"
        WK_SQL += ",tb1.J0073 as tb1_J0073"
        WK_SQL += ",tb1.J0074 as tb1_J0074"

        WK_SQL += " from JISY21 as tb1"
        ' With gikbn1 = 0 only the row of the current InsurerNumber is taken. With gikbn1 = 1
        ' every HCD whose 保険者マスタ SEL is 1 for the same TCD is taken. Any other gikbn1 value
        ' matches nothing. Both modes are further limited to HCD 300 through 887.
        WK_SQL += "  where tb1.NENDO =  '" & FiscalYear & "' " _
                & " and  tb1.TCD =  " & PrefectureNumber.ToString _
                & "  and  ((tb1.HCD =  " & InsurerNumber.ToString _
                & "  and   " & gikbn1.ToString & " = 0)" _
                & " or ( (select SEL from 保険者マスタ where " _
                & " TCD = tb1.TCD " _
                & " and  HCD = tb1.HCD) " _
                & " = 1 " _
                & " and   " & gikbn1.ToString & "= 1)) " _
                & " and  tb1.HCD between 300 and 887 "
        Try
            dr = _database.ExecuteSql2(WK_SQL)

            ' When no rows match, nothing is updated and the function still returns True.
            If dr.HasRows Then    '  [更新処理] 54.3.27

                While dr.Read()
                    振込 = dr("tb1_J0011") '54.4.13
                    返送 = dr("tb1_J0012") '54.4.13
                    決定 = dr("tb1_J0013") '54.4.13
                    不能 = dr("tb1_J0014") '54.4.13

                    その他直験髄按灸鍼柔骨指電変温マ訪広小充算 = _common.Round(CDec(dr("tb1_J0081")), 9, enmRoundType.ROUND_OFF)
                    ' A J0901 flag of 1 keeps the stored J0031 amount unchanged. Otherwise the
                    ' amount is the four-value sum times the rounded rate, rounded again. For
                    ' example, values 10, 2, 3 and 1 with a rate of 0.5 give 16 × 0.5 = 8 before
                    ' the final rounding.
                    Dim 算定額1 As Decimal = If(dr("tb1_J0901") = 1, dr("tb1_J0031"), _common.Round((振込 + 返送 + 不能 + 決定) * その他直験髄按灸鍼柔骨指電変温マ訪広小充算, 9, enmRoundType.ROUND_OFF))

                    Dim その他直験飲非航 As Decimal = _common.Round(CDec(dr("tb1_J0082")), 9, enmRoundType.ROUND_OFF)
                    ' Slots 2 to 4 repeat slot 1's rule, each with its own flag (J0902 to J0904),
                    ' stored amount and rate.
                    Dim 算定額2 As Decimal = If(dr("tb1_J0902") = 1, dr("tb1_J0032"), _common.Round((振込 + 返送 + 不能 + 決定) * その他直験飲非航, 9, enmRoundType.ROUND_OFF))

                    Dim その他艇自車緊上冠弁 As Decimal = _common.Round(CDec(dr("tb1_J0083")), 9, enmRoundType.ROUND_OFF)
                    Dim 算定額3 As Decimal = If(dr("tb1_J0903") = 1, dr("tb1_J0033"), _common.Round((振込 + 返送 + 不能 + 決定) * その他艇自車緊上冠弁, 9, enmRoundType.ROUND_OFF))

                    Dim その他食茶文阪タ宿寄 As Decimal = _common.Round(CDec(dr("tb1_J0084")), 9, enmRoundType.ROUND_OFF)
                    Dim 算定額4 As Decimal = If(dr("tb1_J0904") = 1, dr("tb1_J0034"), _common.Round((振込 + 返送 + 不能 + 決定) * その他食茶文阪タ宿寄, 9, enmRoundType.ROUND_OFF))

                    Dim 内容変更1 As Decimal = dr("tb1_J0041")
                    Dim 内容変更2 As Decimal = dr("tb1_J0042")
                    Dim 内容変更3 As Decimal = dr("tb1_J0043")
                    Dim 内容変更4 As Decimal = dr("tb1_J0044")

                    Dim 差額1 As Decimal = dr("tb1_J0061")
                    Dim 差額2 As Decimal = dr("tb1_J0062")
                    Dim 差額3 As Decimal = dr("tb1_J0063")
                    Dim 差額4 As Decimal = dr("tb1_J0064")

                    ' Each total is the slot's calculated amount plus its J004n adjustment, and it
                    ' is written to J005n.
                    Dim 計12_1 As Decimal = 算定額1 + 内容変更1
                    Dim 計12_2 As Decimal = 算定額2 + 内容変更2
                    Dim 計12_3 As Decimal = 算定額3 + 内容変更3

                    Dim 計12_4 As Decimal = 算定額4 + 内容変更4

                    WK_SQL = "UPDATE JISY21 SET "
                    WK_SQL += " J0031 =  " & 算定額1
                    WK_SQL += ",J0032 =  " & 算定額2
                    WK_SQL += ",J0033 =  " & 算定額3
                    WK_SQL += ",J0034 =  " & 算定額4
                    WK_SQL += ",J0051 =  " & 計12_1
                    WK_SQL += ",J0052 =  " & 計12_2
                    WK_SQL += ",J0053 =  " & 計12_3
                    WK_SQL += ",J0054 =  " & 計12_4

                    ' The excess is the amount by which the J006n value exceeds the total, floored
                    ' at zero. For example, J0061 = 100 with a total of 80 gives 20, and J0061 =
                    ' 50 with a total of 80 gives 0.
                    WK_SQL += ",J0071 =  " & If(差額1 <= 計12_1, 0, 差額1 - 計12_1)
                    WK_SQL += ",J0072 =  " & If(差額2 <= 計12_2, 0, 差額2 - 計12_2)
                    WK_SQL += ",J0073 =  " & If(差額3 <= 計12_3, 0, 差額3 - 計12_3)
                    WK_SQL += ",J0074 =  " & If(差額4 <= 計12_4, 0, 差額4 - 計12_4)
                    ' PKSEQ from the current reader row ties each UPDATE to the row whose values
                    ' were just read. The update runs before the next Read.
                    WK_SQL += " where PKSEQ = " & dr("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(WK_SQL)

                End While
            End If
            J21更 = True
        Catch ex As Exception
            ' Prefixes the method name to the message and keeps the original exception as
            ' InnerException.
            Throw New Exception("J21更 " & ex.Message, ex)
        Finally
            ' Disposes the reader after both success and failure.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try
    End Function

End Class
