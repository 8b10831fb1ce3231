' Recalculates and rewrites the derived columns of JISY08KF721 rows with KBN '7222' and HCD from
' 300 to 887 for the current FiscalYear and PrefectureNumber. gikbn1 picks the insurers: 0 limits
' the query to InsurerNumber, and 1 takes every insurer whose 保険者マスタ SEL is 1. For each selected
' row, the method reads counts from the row itself and reference values from JISY08F21C and 基礎率.
' It derives the rates and target counts with staged rounding, then issues one UPDATE keyed by
' PKSEQ while the reader is still open.
Imports System.Data.Odbc


Partial Public Class ClsKousinJ


    Function J070222F更1(ByVal gikbn1 As Integer) As Boolean

        '****************************************************************
        'クエリーを発行する
        '****************************************************************

        Dim dr As Odbc.OdbcDataReader = Nothing
        J070222F更1 = False

        Dim strsql As String = ""
        strsql = "select "
        strsql &= " tb1.PKSEQ as tb1_PKSEQ"
        strsql &= ",tb1.NENDO as tb1_NENDO"
        strsql &= ",tb1.TUKI as tb1_TUKI"
        strsql &= ",tb1.TCD as tb1_TCD"
        strsql &= ",tb1.HCD as tb1_HCD"
        strsql &= ",tb1.DIV as tb1_DIV"
        strsql &= ",tb1.KBN as tb1_KBN"
        strsql &= ",tb1.CHKKEY as tb1_CHKKEY"
        strsql &= ",tb1.J0001 as tb1_J0001"
        strsql &= ",tb1.J0002 as tb1_J0002"
        strsql &= ",tb1.J0003 as tb1_J0003"
        strsql &= ",tb1.J0004 as tb1_J0004"
        strsql &= ",tb1.J0010 as tb1_J0010"
        strsql &= ",tb1.J0011 as tb1_J0011"
        strsql &= ",tb1.J0012 as tb1_J0012"
        strsql &= ",tb1.J0013 as tb1_J0013"
        strsql &= ",tb1.J0014 as tb1_J0014"
        strsql &= ",tb1.J0015 as tb1_J0015"
        strsql &= ",tb1.J0016 as tb1_J0016"
        strsql &= ",tb1.J0017 as tb1_J0017"
        strsql &= ",tb1.J0018 as tb1_J0018"
        strsql &= ",tb1.J0019 as tb1_J0019"
        strsql &= " from JISY08KF721 as tb1"

        ' The gikbn1 literal is compared with 0 and 1 inside the SQL, so only one half of the OR
        ' can be true. Any other value matches no rows.
        strsql &= "  where tb1.NENDO =  '" & FiscalYear & "'" & " " & " and " & " " & "tb1.TCD =  " & PrefectureNumber.ToString & " " & " and " _
                 & " " & "(" _
                 & "(tb1.HCD =  " & InsurerNumber.ToString & " " & " and   " & gikbn1.ToString & " = 0) or" _
                 & " ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and " _
                 & " HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1))" _
                 & " " & " and " & " " & "tb1.HCD between 300 and 887 " & " and " & " " & "tb1.KBN = '7222' " & ""


        Try
            dr = _database.ExecuteSql2(strsql)

            ' When nothing matches, no update is issued and the method still returns True.
            If Not dr.HasRows Then
            Else
                While dr.Read
                    Dim w_年度 As Date = dr("tb1_NENDO")  '年度

                    Dim w_当月加入者数 As Decimal = dr("tb1_J0011")  '当月加入者数
                    Dim w_うち特定健康診査対象者数 As Decimal = dr("tb1_J0012")  'うち特定健康診査対象者数
                    Dim w_受診者数_集団 As Decimal = dr("tb1_J0014")  '受診者数_集団
                    Dim w_受診者数_個別 As Decimal = dr("tb1_J0015")  '受診者数_個別
                    Dim w_受診者数_共同実施 As Decimal = dr("tb1_J0016")  '受診者数_共同実施
                    ' The 実施割合 comes from the JISY08F21C row sharing this row's NENDO, TCD, HCD
                    ' and DIV, rounded to 4 places.
                    Dim w_実施割合 As Decimal = _common.Round(Refer2("JISY08F21C", "J0017", "NENDO = '" & dr("tb1_NENDO") _
                                            & "'" _
                                             & " And " _
                                            & "TCD" & " = " & dr("tb1_TCD") _
                                                & " And " _
                                            & "HCD" & " = " & dr("tb1_HCD") _
                                                & " And " _
                                            & "DIV" & " = " & dr("tb1_DIV") _
                                          , ""), 4, enmRoundType.ROUND_OFF) '実施割合

                    ' 実施率 is the non-group population times 実施割合, floored. For example, 100
                    ' members, 20 group examinees and a ratio of 0.25 give floor(80 × 0.25) = 20.
                    Dim w_実施率 As Decimal = _common.Round((w_当月加入者数 - w_受診者数_集団) * w_実施割合, 0, enmRoundType.ROUND_DOWN)
                    Dim w_年間実施率 As Decimal
                    ' This guard avoids dividing by zero when every member is a group examinee.
                    If w_当月加入者数 - w_受診者数_集団 = 0 Then
                        w_年間実施率 = 0
                    Else
                        ' 90% of the non-group population is floored, then 共同実施 is added and the
                        ' sum is divided by that population. The result is rounded to 8 places,
                        ' scaled by 実施率 and floored. With 80 non-group members, 4 joint examinees
                        ' and 実施率 20, this gives (72 + 4) / 80 = 0.95, and 0.95 × 20 = 19.
                        w_年間実施率 = _common.Round(((_common.Round(((_common.Round((w_当月加入者数 - w_受診者数_集団) * 9 / 10, 0, enmRoundType.ROUND_DOWN)) _
                            + w_受診者数_共同実施) / (w_当月加入者数 - w_受診者数_集団), 8, enmRoundType.ROUND_OFF)) * w_実施率), 0, enmRoundType.ROUND_DOWN)
                    End If

                    Dim w_今回対象人数 As Decimal = _common.Round(w_うち特定健康診査対象者数 * w_実施割合, 0, enmRoundType.ROUND_DOWN) '今回対象人数
                    ' The 基礎率 rate for 区分コード 13 in this row's year is rounded to 8 places. It is
                    ' applied on the next line to 実施率.
                    Dim w_年間対象者数1 As Decimal = _common.Round(Refer2("基礎率", "率", "年度 = '" & w_年度 & "' And 区分コード = 13", ""), 8, enmRoundType.ROUND_OFF)

                    ' Each term is floored on its own before adding. With 実施率 20 and a rate of
                    ' 0.5, this gives 18 + 10 = 28.
                    Dim w_計算1 As Decimal = _common.Round((w_実施率 * 9 / 10), 0, enmRoundType.ROUND_DOWN) + _common.Round((w_実施率 * w_年間対象者数1), 0, enmRoundType.ROUND_DOWN)

                    Dim w_年間対象者数 As Decimal
                    ' DIV 01–09 takes 計算1, DIV 10–18 takes 年間実施率, and any other DIV falls back to
                    ' 今回対象人数.
                    If dr("tb1_DIV") >= "01" And dr("tb1_DIV") <= "09" Then
                        w_年間対象者数 = w_計算1
                    ElseIf dr("tb1_DIV") >= "10" And dr("tb1_DIV") <= "18" Then
                        w_年間対象者数 = w_年間実施率
                    Else
                        w_年間対象者数 = w_今回対象人数
                    End If

                    ' strsql is reused for the UPDATE. The SELECT text is no longer needed once
                    ' the reader is open.
                    strsql = "UPDATE JISY08KF721 SET "
                    ' J0001–J0004 and J0010 are copied as text from the matching JISY08F21C row.
                    ' Embedded single quotes are doubled so the value stays inside its SQL
                    ' literal.
                    strsql &= " J0001 =  '" & (Refer("JISY08F21C", "J0001", _
                                                    "NENDO = '" & dr("tb1_NENDO") & "'" _
                                                     & " And " _
                                                    & "TCD" & " = " & dr("tb1_TCD") _
                                                        & " And " _
                                                    & "HCD" & " = " & dr("tb1_HCD") _
                                                        & " And " _
                                                    & "DIV" & " = " & dr("tb1_DIV") _
                                                  , "") & "").Replace("'", "''") & "'"
                    strsql &= ",J0002 =  '" & (Refer("JISY08F21C", "J0002", _
                                                    "NENDO = '" & dr("tb1_NENDO") & "'" _
                                                     & " And " _
                                                    & "TCD" & " = " & dr("tb1_TCD") _
                                                        & " And " _
                                                    & "HCD" & " = " & dr("tb1_HCD") _
                                                        & " And " _
                                                    & "DIV" & " = " & dr("tb1_DIV") _
                                                  , "") & "").Replace("'", "''") & "'"
                    strsql &= ",J0003 =  '" & (Refer("JISY08F21C", "J0003", _
                                                    "NENDO = '" & dr("tb1_NENDO") & "'" _
                                                     & " And " _
                                                    & "TCD" & " = " & dr("tb1_TCD") _
                                                        & " And " _
                                                    & "HCD" & " = " & dr("tb1_HCD") _
                                                        & " And " _
                                                    & "DIV" & " = " & dr("tb1_DIV") _
                                                  , "") & "").Replace("'", "''") & "'"
                    strsql &= ",J0004 =  '" & (Refer("JISY08F21C", "J0004", _
                                                    "NENDO = '" & dr("tb1_NENDO") & "'" _
                                                     & " And " _
                                                    & "TCD" & " = " & dr("tb1_TCD") _
                                                        & " And " _
                                                    & "HCD" & " = " & dr("tb1_HCD") _
                                                        & " And " _
                                                    & "DIV" & " = " & dr("tb1_DIV") _
                                                  , "") & "").Replace("'", "''") & "'"

                    strsql &= ",J0010 =  '" & (Refer("JISY08F21C", "J0010", _
                                                    "NENDO = '" & dr("tb1_NENDO") & "'" _
                                                     & " And " _
                                                    & "TCD" & " = " & dr("tb1_TCD") _
                                                        & " And " _
                                                    & "HCD" & " = " & dr("tb1_HCD") _
                                                        & " And " _
                                                    & "DIV" & " = " & dr("tb1_DIV") _
                                                  , "") & "").Replace("'", "''") & "'"
                    ' J0013 holds the remainder after subtracting targets and both examinee counts
                    ' from members. For example, 100 − 60 − 20 − 15 gives 5.
                    strsql &= ",J0013 =  " & w_当月加入者数 - w_うち特定健康診査対象者数 - w_受診者数_集団 - w_受診者数_個別
                    strsql &= ",J0017 =  " & w_実施割合
                    strsql &= ",J0018 =  " & w_実施率
                    strsql &= ",J0019 =  " & w_年間対象者数

                    ' PKSEQ limits each UPDATE to the row currently being read.
                    strsql += " where PKSEQ = " & dr("tb1_PKSEQ") & ";"

                    ' Each update runs immediately, one statement per source row, during the read
                    ' loop.
                    _database.ExecuteSql(strsql)
                End While
            End If
            J070222F更1 = True

        Catch ex As Exception
            ' Any failure in the query, lookups or updates is rethrown with the method name
            ' prefixed, and the original exception is kept as the inner exception.
            Throw New Exception("J070222F更1 " & ex.Message, ex)
        Finally
            ' The reader is disposed whether the loop finished or threw.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try

    End Function


End Class
