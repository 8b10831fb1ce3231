' Recalculates amounts for the JISY08F31B rows of one fiscal year and prefecture, then writes them
' back one row at a time. For each row it reads counts and coefficients, looks up a rate in
' JISY08F111 and a base rate in 基礎率, and derives several truncated amounts. It picks one of two
' results by DIV and issues an UPDATE keyed by PKSEQ, which also copies five text columns from
' JISY08F111. It relies on FiscalYear, PrefectureNumber, InsurerNumber, _database, _common, Refer
' and Refer2 from the rest of the class.
Option Strict Off
Imports System.Data.Odbc
Partial Public Class ClsKousinJ
    Public Function J07036F更1(ByVal gikbn1 As Integer) As Boolean

        Dim myreader As OdbcDataReader = Nothing
        Dim result As Boolean = False
        Dim sql As String
        Dim sqlupd As String

        'T（H）
        sql = "select "
        sql &= " tb1.PKSEQ as tb1_PKSEQ"
        sql &= ",tb1.NENDO as tb1_NENDO"
        sql &= ",tb1.TUKI as tb1_TUKI"
        sql &= ",tb1.TCD as tb1_TCD"
        sql &= ",tb1.HCD as tb1_HCD"
        sql &= ",tb1.DIV as tb1_DIV"
        sql &= ",tb1.CHKKEY as tb1_CHKKEY"
        sql &= ",tb1.J0001 as tb1_J0001"
        sql &= ",tb1.J0002 as tb1_J0002"
        sql &= ",tb1.J0003 as tb1_J0003"
        sql &= ",tb1.J0004 as tb1_J0004"
        sql &= ",tb1.J0010 as tb1_J0010"
        sql &= ",tb1.J0011 as tb1_J0011"
        sql &= ",tb1.J0012 as tb1_J0012"
        sql &= ",tb1.J0013 as tb1_J0013"
        sql &= ",tb1.J0014 as tb1_J0014"
        sql &= ",tb1.J0015 as tb1_J0015"
        sql &= ",tb1.J0016 as tb1_J0016"
        sql &= ",tb1.J0017 as tb1_J0017"
        sql &= ",tb1.J0018 as tb1_J0018"
        sql &= ",tb1.J0019 as tb1_J0019"
        sql &= " from JISY08F31B as tb1"
        ' gikbn1 = 0 selects only the current InsurerNumber, and gikbn1 = 1 selects every insurer
        ' whose 保険者マスタ SEL is 1. Any other value matches no rows, and the method then still
        ' returns True. The literal 001 is numeric, so the range is HCD 1 to 299.
        sql &= "  where tb1.NENDO =  '" & FiscalYear & "' " _
                      & " and  tb1.TCD =  " & PrefectureNumber.ToString & " " _
                      & " and  (" _
                        & "(" _
                            & "tb1.HCD =  " & InsurerNumber.ToString & " " _
                            & " and   " & gikbn1.ToString & " = 0" _
                        & ")" _
                        & " or ( (select SEL from 保険者マスタ where " _
                            & " TCD = tb1.TCD " _
                            & " and  HCD = tb1.HCD)  = 1" _
                            & "  and   " & gikbn1.ToString & "= 1" _
                        & "))" _
                      & "  and  tb1.HCD between 001 and 299 " _
                    & ""
        Try
            myreader = _database.ExecuteSql2(sql)
            'レコードが無くなるまでループ
            If myreader.HasRows Then
            While myreader.Read

                Dim w_nen As Date
                Dim 分子 As Decimal
                Dim 分母 As Decimal
                Dim 認定者数 As Decimal
                '率前期、係数
                Dim p1率まえ As Decimal
                Dim p2係数 As Decimal
                Dim w1率 As Decimal
                Dim w9台帳利用者数 As Decimal
                Dim w37納入義務額計 As Decimal
                Dim w39納入義務額計 As Decimal
                Dim w40納入義務額計 As Decimal
                Dim w41納入義務額計 As Decimal
                Dim w43納入義務額 As Decimal
                Dim w44納入義務額 As Decimal
                Dim w39納入義務額 As Decimal

                ' w_nen is a Date, so when it is concatenated into the 基礎率 filter below, it is
                ' turned back into text in the current culture's date format rather than the raw
                ' NENDO text.
                w_nen = myreader("tb1_NENDO")

                分子 = myreader("tb1_J0011")
                分母 = myreader("tb1_J0012")
                認定者数 = myreader("tb1_J0014")
                p1率まえ = myreader("tb1_J0015")
                p2係数 = myreader("tb1_J0016")

                '①負担率
                w1率 = Refer2("JISY08F111", "J0017", _
                                "NENDO = '" & myreader("tb1_NENDO") & "'" _
                                & " And " & "TCD" & " = " & myreader("tb1_TCD") _
                                & " And " & "HCD" & " = " & myreader("tb1_HCD") _
                                & " And " & "DIV" & " = " & myreader("tb1_DIV"), "")
                w9台帳利用者数 = Refer2("基礎率", "率", "年度 = '" & w_nen & "'" & " And " & "区分コード" & " = " & "09", "")

                'PR
                w39納入義務額計 = CDec(String.Format("{0:###,###,###,##0}", _common.Round((分子 - 認定者数) * w1率, 0, enmRoundType.ROUND_DOWN)))

                'PS
                w37納入義務額計 = CDec(String.Format("{0:###,###,###,##0}", _common.Round(w39納入義務額計 * 8 / 10, 0, enmRoundType.ROUND_DOWN)))

                'PT
                w40納入義務額計 = CDec(String.Format("{0:###,###,###,##0}", _common.Round(w39納入義務額計 * w9台帳利用者数, 0, enmRoundType.ROUND_DOWN)))

                ' This sum becomes the final amount for DIV 1 to 9.
                w43納入義務額 = w37納入義務額計 + w40納入義務額計

                'PU
                w41納入義務額計 = CDec(String.Format("{0:###,###,###,##0}", _common.Round((分子 - 認定者数) * 8 / 10, 0, enmRoundType.ROUND_DOWN) + p2係数))

                ' Guards the division below; when 分子 equals 認定者数, the per-unit ratio and therefore
                ' the PV amount are 0.
                If 分子 - 認定者数 = 0 Then
                    w44納入義務額 = 0
                Else
                    ' Per-unit ratio kept to eight decimals with ROUND_OFF. Example: 82 / 100 =
                    ' 0.82.
                    w44納入義務額 = CDec(String.Format("{0:###,###,###,##0.00000000}", _common.Round(w41納入義務額計 / (分子 - 認定者数), 8, enmRoundType.ROUND_OFF)))
                End If


                'PV
                w44納入義務額 = CDec(String.Format("{0:###,###,###,##0}", _common.Round(w44納入義務額 * w39納入義務額計, 0, enmRoundType.ROUND_DOWN)))

                'PW
                w39納入義務額 = CDec(String.Format("{0:###,###,###,##0}", _common.Round(分母 * w1率, 0, enmRoundType.ROUND_DOWN)))


                If myreader("tb1_DIV") >= 1 And myreader("tb1_DIV") <= 9 Then

                    w39納入義務額 = w43納入義務額

                ElseIf myreader("tb1_DIV") >= 10 And myreader("tb1_DIV") <= 18 Then

                    w39納入義務額 = w44納入義務額

                End If

                ' Each UPDATE is built and run inside the read loop. The text columns are fetched
                ' per column with the same four-key filter, and single quotes are doubled before
                ' being embedded.
                sqlupd = "UPDATE JISY08F31B SET "
                sqlupd &= " J0001 =  " _
                               & "'" & (Refer("JISY08F111", "J0001",
                               "NENDO = '" & myreader("tb1_NENDO") & "'" _
                               & " And " & "TCD" & " = " & myreader("tb1_TCD") _
                               & " And " & "HCD" & " = " & myreader("tb1_HCD") _
                               & " And " & "DIV" & " = " & myreader("tb1_DIV"), "") & "").Replace("'", "''") & "'" _
                             & ""
                sqlupd &= ",J0002 =  " _
                               & "'" & (Refer("JISY08F111", "J0002",
                               "NENDO = '" & myreader("tb1_NENDO") & "'" _
                               & " And " & "TCD" & " = " & myreader("tb1_TCD") _
                               & " And " & "HCD" & " = " & myreader("tb1_HCD") _
                               & " And " & "DIV" & " = " & myreader("tb1_DIV"), "") & "").Replace("'", "''") & "'" _
                             & ""
                sqlupd &= ",J0003 =  " _
                               & "'" & (Refer("JISY08F111", "J0003",
                               "NENDO = '" & myreader("tb1_NENDO") & "'" _
                               & " And " & "TCD" & " = " & myreader("tb1_TCD") _
                               & " And " & "HCD" & " = " & myreader("tb1_HCD") _
                               & " And " & "DIV" & " = " & myreader("tb1_DIV"), "") & "").Replace("'", "''") & "'" _
                             & ""
                sqlupd &= ",J0004 =  " _
                               & "'" & (Refer("JISY08F111", "J0004",
                               "NENDO = '" & myreader("tb1_NENDO") & "'" _
                               & " And " & "TCD" & " = " & myreader("tb1_TCD") _
                               & " And " & "HCD" & " = " & myreader("tb1_HCD") _
                               & " And " & "DIV" & " = " & myreader("tb1_DIV"), "") & "").Replace("'", "''") & "'" _
                             & ""
                sqlupd &= ",J0010 =  " _
                               & "'" & (Refer("JISY08F111", "J0010",
                               "NENDO = '" & myreader("tb1_NENDO") & "'" _
                               & " And " & "TCD" & " = " & myreader("tb1_TCD") _
                               & " And " & "HCD" & " = " & myreader("tb1_HCD") _
                               & " And " & "DIV" & " = " & myreader("tb1_DIV"), "") & "").Replace("'", "''") & "'" _
                             & ""
                ' The Decimal result is concatenated straight into the SQL text. Example: 120 − 90
                ' − 20 − 5 writes 5.
                sqlupd &= ",J0013 =  " _
                               & 分子 - 分母 - 認定者数 - p1率まえ _
                               & ""

                sqlupd &= ",J0017 =  " _
                               & w1率 _
                               & ""
                sqlupd &= ",J0018 =  " _
                               & w39納入義務額計 _
                               & ""
                sqlupd &= ",J0019 =  " _
                               & w39納入義務額 _
                               & ""
                ' PKSEQ limits the update to exactly the row just read.
                sqlupd &= " where PKSEQ = " & myreader("tb1_PKSEQ") & ";"
                _database.ExecuteSql(sqlupd)
                End While
            End If

            ' Reached only when every row has been processed, or there were none, so the function
            ' either returns True or throws.
            result = True
        Catch ex As Exception
            ' Prefixes the method name and keeps the original exception as the inner exception.
            Throw New Exception("J07036F更1 " & ex.Message, ex)
        Finally
            ' Disposal sits in Finally, so the reader is released on both success and failure.
            If myreader IsNot Nothing Then
                myreader.Dispose()
            End If
        End Try

        Return result

    End Function

End Class
