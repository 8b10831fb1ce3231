' Recalculates derived amount columns in the JISY062 table and writes them back row by row.
' J0502H更 selects the rows for the current FiscalYear and PrefectureNumber, limited either to
' InsurerNumber or to every insurer flagged in 保険者マスタ. For each row it builds some values from
' Refer2 sums over JISKT223 and JISKT222 for the same NENDO/TCD/HCD, and takes others from the
' stored row. It then issues one UPDATE per row, keyed by PKSEQ, while the reader stays open. Any
' failure is rethrown with the method name prefixed, and the reader is disposed in every case.
Partial Public Class ClsKousinJ

    '共通DBクラス

    ''' <summary>
    ''' J0502H).出納整理表更新
    ''' </summary>
    Public Function J0502H更(gikbn1 As Integer) As Boolean
        Dim dr As Odbc.OdbcDataReader = Nothing
        ' Default result. Every failure is rethrown rather than returned, so a normal return is
        ' True once all selected rows have been processed.
        J0502H更 = False

        Dim strSql As String
        Dim strSqlU As String

        ' The SELECT reads every J00xx column of the row, but only J0012, J0022 and the
        ' J007x–J010x totals are used as inputs. The other columns are overwritten by the UPDATE
        ' below.
        strSql = "select "
        strSql = strSql & " tb1.PKSEQ as tb1_PKSEQ"
        strSql = strSql & ",tb1.NENDO as tb1_NENDO"
        strSql = strSql & ",tb1.TUKI as tb1_TUKI"
        strSql = strSql & ",tb1.TCD as tb1_TCD"
        strSql = strSql & ",tb1.HCD as tb1_HCD"
        strSql = strSql & ",tb1.DIV as tb1_DIV"
        strSql = strSql & ",tb1.CHKKEY as tb1_CHKKEY"
        strSql = strSql & ",tb1.J0011 as tb1_J0011"
        strSql = strSql & ",tb1.J0012 as tb1_J0012"
        strSql = strSql & ",tb1.J0013 as tb1_J0013"
        strSql = strSql & ",tb1.J0016 as tb1_J0016"
        strSql = strSql & ",tb1.J0021 as tb1_J0021"
        strSql = strSql & ",tb1.J0022 as tb1_J0022"
        strSql = strSql & ",tb1.J0023 as tb1_J0023"
        strSql = strSql & ",tb1.J0026 as tb1_J0026"

        strSql = strSql & ",tb1.J0032 as tb1_J0032"
        strSql = strSql & ",tb1.J0042 as tb1_J0042"

        strSql = strSql & ",tb1.J0051 as tb1_J0051"
        strSql = strSql & ",tb1.J0052 as tb1_J0052"
        strSql = strSql & ",tb1.J0053 as tb1_J0053"
        strSql = strSql & ",tb1.J0056 as tb1_J0056"
        strSql = strSql & ",tb1.J0061 as tb1_J0061"
        strSql = strSql & ",tb1.J0062 as tb1_J0062"
        strSql = strSql & ",tb1.J0063 as tb1_J0063"
        strSql = strSql & ",tb1.J0066 as tb1_J0066"

        strSql = strSql & ",tb1.J0071 as tb1_J0071"
        strSql = strSql & ",tb1.J0072 as tb1_J0072"
        strSql = strSql & ",tb1.J0073 as tb1_J0073"
        strSql = strSql & ",tb1.J0076 as tb1_J0076"
        strSql = strSql & ",tb1.J0081 as tb1_J0081"
        strSql = strSql & ",tb1.J0082 as tb1_J0082"
        strSql = strSql & ",tb1.J0083 as tb1_J0083"
        strSql = strSql & ",tb1.J0086 as tb1_J0086"
        strSql = strSql & ",tb1.J0091 as tb1_J0091"
        strSql = strSql & ",tb1.J0092 as tb1_J0092"
        strSql = strSql & ",tb1.J0093 as tb1_J0093"
        strSql = strSql & ",tb1.J0096 as tb1_J0096"

        strSql = strSql & ",tb1.J0101 as tb1_J0101"
        strSql = strSql & ",tb1.J0102 as tb1_J0102"
        strSql = strSql & ",tb1.J0103 as tb1_J0103"
        strSql = strSql & ",tb1.J0106 as tb1_J0106"

        strSql = strSql & " from JISY062 as tb1"
        ' gikbn1 picks the scope. With 0, only the row whose HCD equals InsurerNumber matches.
        ' With 1, every HCD whose 保険者マスタ SEL is 1 for the same TCD matches. Any other value
        ' satisfies neither branch, so no rows are selected and the method returns True without
        ' updating anything. HCD is always limited to 300–887 and DIV to 01.
        strSql = strSql & "  where tb1.NENDO =  '" & FiscalYear & "' " & _
                            " and  tb1.TCD =  " & PrefectureNumber.ToString() & " " & _
                            " and  ((tb1.HCD =  " & InsurerNumber.ToString() & "  and " & _
                            "  " & gikbn1.ToString() & " = 0) or " & _
                            "( (select SEL from 保険者マスタ where " & _
                            " TCD = tb1.TCD " & _
                            " and  HCD = tb1.HCD)  = 1 " & _
                            " and   " & gikbn1.ToString() & "= 1)) " & _
                            " and  tb1.HCD between 300 and 887 " & _
                            " and  tb1.DIV = 01 "

        Try
            dr = _database.ExecuteSql2(strSql)
            ' An empty result skips the loop entirely, which is not treated as an error.
            If dr.HasRows Then
                Do While dr.Read
                    ' Each J value is the sum of two Refer2 lookups, one on JISKT223 and one on
                    ' JISKT222, filtered by the current row's NENDO, TCD and HCD.
                    Dim J11 As Decimal = Refer2("JISKT223", "J1002", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "") + Refer2("JISKT222", "J3002", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    'J0012 不動産収入(家賃) 
                    Dim J12 As Decimal = dr("tb1_J0012")
                    ' The column argument is an expression, so each lookup returns the sum of two
                    ' columns. For example, J1004+J1024 is added to J3004+J3024.
                    Dim J13 As Decimal = Refer2("JISKT223", "J1004+J1024", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "") + Refer2("JISKT222", "J3004+J3024", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim J16 As Decimal = Refer2("JISKT223", "J1007+J1027", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "") + Refer2("JISKT222", "J3007+J3027", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim J21 As Decimal = Refer2("JISKT223", "J1052+J1072", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "") + Refer2("JISKT222", "J3052+J3072", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    'J0022 不動産収入(駐車場) 
                    Dim J22 As Decimal = dr("tb1_J0022")
                    Dim J23 As Decimal = Refer2("JISKT223", "J1054+J1074", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "") + Refer2("JISKT222", "J3054+J3074", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    Dim J26 As Decimal = Refer2("JISKT223", "J1057+J1077", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "") + Refer2("JISKT222", "J3057+J3077", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), "")
                    'J0071 府内ｼｬ歳入合計(家賃) 
                    Dim J71 As Decimal = dr("tb1_J0071")
                    'J0072 府内ｼｬ歳出合計(家賃) 
                    Dim J72 As Decimal = dr("tb1_J0072")
                    'J0076 府内ｼｬ差引計(家賃) 
                    Dim J76 As Decimal = dr("tb1_J0076")
                    'J0081 府内ｼｬ歳入計(駐車場) 
                    Dim J81 As Decimal = dr("tb1_J0081")
                    'J0082 府内ｼｬ歳出計(駐車場) 
                    Dim J82 As Decimal = dr("tb1_J0082")
                    'J0086 府内ｼｬ差引計(駐車場) 
                    Dim J86 As Decimal = dr("tb1_J0086")
                    'J0091 府内ｼｬ合計歳入計(F) 
                    Dim J91 As Decimal = dr("tb1_J0091")
                    'J0092 府内ｼｬ合計歳出計(F) 
                    Dim J92 As Decimal = dr("tb1_J0092")
                    'J0096 府内ｼｬ合計差引計(F) 
                    Dim J96 As Decimal = dr("tb1_J0096")
                    'J0101 担当施設管理全体歳入計 
                    Dim J101 As Decimal = dr("tb1_J0101")
                    'J0102 担当施設管理全体歳出計 
                    Dim J102 As Decimal = dr("tb1_J0102")
                    'J0106 担当施設管理全体差引計 
                    Dim J106 As Decimal = dr("tb1_J0106")

                    ' The 3-suffixed totals are derived rather than read: 3 = 1 − 2 − 6. For
                    ' example, J91=1000, J92=600 and J96=100 give J93=300.
                    Dim J93 As Decimal = J91 - J92 - J96
                    Dim J103 As Decimal = J101 - J102 - J106

                    strSqlU = "UPDATE " & "JISY062" & " SET "

                    strSqlU = strSqlU & " J0011 =  " & J11
                    strSqlU = strSqlU & ",J0013 =  " & J13
                    strSqlU = strSqlU & ",J0016 =  " & J16
                    strSqlU = strSqlU & ",J0021 =  " & J21
                    strSqlU = strSqlU & ",J0023 =  " & J23
                    strSqlU = strSqlU & ",J0026 =  " & J26

                    ' J0051–J0066 hold the recomputed or stored amounts minus the row's stored
                    ' totals. J11/J12/J13/J16 are paired with J91/J92/J93/J96, and J21/J22/J23/J26
                    ' with J101/J102/J103/J106. J0053 and J0063 therefore use the freshly derived
                    ' J93 and J103, not the values read from the row.
                    strSqlU = strSqlU & ",J0051 =  " & J11 - J91
                    strSqlU = strSqlU & ",J0052 =  " & J12 - J92
                    strSqlU = strSqlU & ",J0053 =  " & J13 - J93
                    strSqlU = strSqlU & ",J0056 =  " & J16 - J96
                    strSqlU = strSqlU & ",J0061 =  " & J21 - J101
                    strSqlU = strSqlU & ",J0062 =  " & J22 - J102
                    strSqlU = strSqlU & ",J0063 =  " & J23 - J103
                    strSqlU = strSqlU & ",J0066 =  " & J26 - J106

                    ' J0073 and J0083 are recomputed with the same 1 − 2 − 6 rule, from the stored
                    ' J0071/J0072/J0076 and J0081/J0082/J0086.
                    strSqlU = strSqlU & ",J0073 =  " & J71 - J72 - J76
                    strSqlU = strSqlU & ",J0083 =  " & J81 - J82 - J86

                    strSqlU = strSqlU & ",J0093 =  " & J93
                    strSqlU = strSqlU & ",J0103 =  " & J103

                    ' PKSEQ limits each UPDATE to the single row currently being read.
                    strSqlU += " where PKSEQ = " & dr("tb1_PKSEQ") & ";"

                    ' The UPDATE runs on the shared _database while the reader from ExecuteSql2 is
                    ' still open, one statement per row.
                    _database.ExecuteSql(strSqlU)

                Loop
            End If
            J0502H更 = True
        Catch ex As Exception
            ' The method name is prefixed to the message, and the original exception is kept as
            ' InnerException.
            Throw New Exception("J0502H更 " & ex.Message, ex)
        Finally
            ' dr is still Nothing if ExecuteSql2 threw, so Dispose is only called on a reader that
            ' was actually obtained.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try

    End Function

End Class
