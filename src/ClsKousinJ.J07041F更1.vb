' Recalculates the adjustment columns of the JISY08F41 rows for the current fiscal year and
' prefecture, then writes them back one row at a time. gikbn1 decides which insurers' rows are
' read: 0 takes only this instance's insurer, and 1 takes every insurer whose 保険者マスタ row has SEL =
' 1. For each row, rates are looked up from 基礎率 and 附表事業名, truncated amounts are derived, J0019 is
' picked by DIV, and an UPDATE keyed by PKSEQ is issued. The function either returns True or
' throws, and the reader is disposed in Finally.
Imports System.Data.Odbc
Imports System.Web
Imports System.Web.HttpContext
Imports System.Web.UI.Page
Partial Public Class ClsKousinJ

#Region "機能：異動抽出データ　更新処理（附41）"
    '機能：異動抽出データ　更新処理（附41）
    '返り：True = 成功
    Public Function J07041F更1(gikbn1 As Integer) As Boolean

        Dim odr As OdbcDataReader = Nothing
        Dim wSql As String = ""
        ' The Catch rethrows, so False is never actually returned to the caller.
        J07041F更1 = False

        '異動抽出データ(附表４１)との紐付け
        wSql = "select "
        wSql &= " tb1.PKSEQ as tb1_PKSEQ"
        wSql &= ",tb1.NENDO as tb1_NENDO"
        wSql &= ",tb1.TUKI as tb1_TUKI"
        wSql &= ",tb1.TCD as tb1_TCD"
        wSql &= ",tb1.HCD as tb1_HCD"
        wSql &= ",tb1.DIV as tb1_DIV"
        wSql &= ",tb1.CHKKEY as tb1_CHKKEY"

        wSql &= ",tb1.J0001 as tb1_J0001"
        wSql &= ",tb1.J0002 as tb1_J0002"
        wSql &= ",tb1.J0003 as tb1_J0003"
        wSql &= ",tb1.J0004 as tb1_J0004"
        wSql &= ",tb1.J0010 as tb1_J0010"
        wSql &= ",tb1.J0011 as tb1_J0011"
        wSql &= ",tb1.J0012 as tb1_J0012"
        wSql &= ",tb1.J0013 as tb1_J0013"
        wSql &= ",tb1.J0014 as tb1_J0014"
        wSql &= ",tb1.J0015 as tb1_J0015"
        wSql &= ",tb1.J0016 as tb1_J0016"
        wSql &= ",tb1.J0017 as tb1_J0017"
        wSql &= ",tb1.J0018 as tb1_J0018"
        wSql &= ",tb1.J0019 as tb1_J0019"

        wSql &= " from JISY08F41 as tb1"

        ' gikbn1 is pasted in as a literal, so the query compares constants such as "0 = 0". Any
        ' value other than 0 or 1 matches no rows, and HCD is always limited to 1–887.
        wSql = wSql & "  where tb1.NENDO =  '" & Me.FiscalYear & "' " _
                    & " and  tb1.TCD =  " & Me.PrefectureNumber.ToString() & " " _
                    & " and  ((tb1.HCD =  " & Me.InsurerNumber.ToString() & "  and" _
                    & "   " & gikbn1.ToString() & " = 0) or (" _
                    & " (select SEL from 保険者マスタ where " _
                    & " TCD = tb1.TCD " _
                    & " and  HCD = tb1.HCD) " _
                    & " = 1  and " _
                    & "  " & gikbn1.ToString() & "= 1))" _
                    & "  and  tb1.HCD between 001 and 887 "

        Try
            'SQL作成・実行
            odr = _database.ExecuteSql2(wSql)

            If odr.HasRows Then
                While odr.Read()

                    ' NENDO is read as a Date and concatenated back as text into each lookup
                    ' filter below.
                    Dim wNendo As Date = odr("tb1_NENDO")
                    ' HCD 1–299 takes the 基礎率 row with 区分コード 09, and 300–887 takes the row with
                    ' 区分コード 13.
                    Dim wHCD As Decimal = odr("tb1_HCD")
                    Dim wJ0001 As String = If(IsDBNull(odr("tb1_J0001")), "", CStr(odr("tb1_J0001")))
                    Dim wJ0011 As Decimal = odr("tb1_J0011") '    84.定率分保険給付
                    Dim wJ0012 As Decimal = odr("tb1_J0012") '    85.定額分保険給付
                    Dim wJ0014 As Decimal = odr("tb1_J0014") '    87.省令基準による算定に伴う支給減
                    Dim wJ0015 As Decimal = odr("tb1_J0015") '    88.総合特別支援資格に伴う支給減
                    Dim wJ0016 As Decimal = odr("tb1_J0016") '    89.平成15年度における高額療養費に係る公費負担の医療給付分

                    '保険者番号により区分
                    Dim wHoseiRitu As Decimal = If(wHCD >= 1 And wHCD <= 299,
                                                   Refer2("基礎率", "率", "年度 = '" & wNendo & "' And 区分コード = 09", ""),
                                                   If(wHCD >= 300 And wHCD <= 887,
                                                      Refer2("基礎率", "率", "年度 = '" & wNendo & "' And 区分コード = 13", ""),
                                                      0))

                    ' This uses the same NENDO, 区分 = 2 and CD = J0001 key as the J0010 name lookup
                    ' further down.
                    Dim wChouseiRitsu As Decimal = Refer2("附表事業名", "調整率", "NENDO = '" & wNendo & "'" _
                       & " And 区分 = 2 And CD = '" & wJ0001 & "'", "")

                    ' The result is (J0011 − J0014) × adjustment rate, truncated to whole units;
                    ' the format-and-CDec round trip keeps it an integer. For example, (1,000,000
                    ' − 100,000) × 0.95 = 855,000.
                    Dim wJ0018 As Decimal = CDec(String.Format("{0:###,###,###,##0}", _common.Round((wJ0011 - wJ0014) * wChouseiRitsu, 0, enmRoundType.ROUND_DOWN)))

                    '給付費等の額（再掲）
                    Dim wFJ0017_1 As Decimal = CDec(String.Format("{0:###,###,###,##0}", _common.Round(wJ0018 * 8 / 10, 0, enmRoundType.ROUND_DOWN)))
                    ' Continuing the example, 855,000 × 8/10 = 684,000. With a base rate of 0.05,
                    ' this adds 42,750, giving wFJ0017 = 726,750.
                    Dim wFJ0017_2 As Decimal = CDec(String.Format("{0:###,###,###,##0}", _common.Round(wJ0018 * wHoseiRitu, 0, enmRoundType.ROUND_DOWN)))
                    Dim wFJ0017 As Decimal = wFJ0017_1 + wFJ0017_2

                    '給付費等の額（計）
                    Dim wFJ0017_3 As Decimal = CDec(String.Format("{0:###,###,###,##0}", _common.Round((wJ0011 - wJ0014) * 8 / 10, 0, enmRoundType.ROUND_DOWN) + (wJ0016)))
                    '給付費等の額（定率分）
                    Dim wFJ0017_4 As Decimal = CDec(If((wJ0011 - wJ0014) = 0, CObj(0), String.Format("{0:###,###,###,##0.00000000}", _common.Round(wFJ0017_3 / (wJ0011 - wJ0014), 8, enmRoundType.ROUND_OFF))))
                    '給付費等の額（除外補正分）
                    Dim wFJ0017_5 As Decimal = CDec(String.Format("{0:###,###,###,##0}", _common.Round(wFJ0017_4 * wJ0018, 0, enmRoundType.ROUND_DOWN)))
                    '定額分保険給付（再掲)
                    Dim wFJ0017_6 As Decimal = CDec(String.Format("{0:###,###,###,##0}", _common.Round(wJ0012 * wChouseiRitsu, 0, enmRoundType.ROUND_DOWN)))


                    ' DIV 1–9 stores the split amount, 10–18 stores the ratio-based exclusion
                    ' amount, and any other DIV stores the fixed-amount share.
                    Dim wJ0019 As Decimal = If(odr("tb1_DIV") >= 1 And odr("tb1_DIV") <= 9,
                                                wFJ0017,
                                                If(odr("tb1_DIV") >= 10 And odr("tb1_DIV") <= 18,
                                                   wFJ0017_5, wFJ0017_6))

                    wSql = "UPDATE JISY08F41 SET "
                    wSql &= " J0001 =  '" & wJ0001.Replace("'", "''") & "'"


                    ' A non-empty code is split into three 2-character parts, so it must have at
                    ' least 6 characters. A shorter code makes Substring throw, and that error is
                    ' rethrown below.
                    If wJ0001 = "" Then
                        wSql &= ",J0002 =  ''"
                        wSql &= ",J0003 =  ''"
                        wSql &= ",J0004 =  ''"
                    Else
                        wSql &= ",J0002 =  '" & wJ0001.Substring(0, 2).Replace("'", "''") & "'"
                        wSql &= ",J0003 =  '" & wJ0001.Substring(2, 2).Replace("'", "''") & "'"
                        wSql &= ",J0004 =  '" & wJ0001.Substring(4, 2).Replace("'", "''") & "'"
                    End If

                    wSql &= ",J0010 =  '" & Replace(Refer("附表事業名", "中名称", "NENDO = '" & wNendo & "'" _
                        & " And 区分 = 2 And CD = '" & wJ0001 & "'", ""), "'", "''") & "'"

                    ' J0013 is rebuilt from the row's own columns as J0011 − J0012 − J0014 −
                    ' J0015, not from the derived amounts.
                    wSql &= ",J0013 =  " & wJ0011 - wJ0012 - wJ0014 - wJ0015

                    wSql &= ",J0017 =  " & wChouseiRitsu

                    wSql &= ",J0018 =  " & wJ0018

                    wSql &= ",J0019 =  " & wJ0019

                    ' Each row is updated by its own PKSEQ, so every row read produces exactly one
                    ' UPDATE statement.
                    wSql += " where PKSEQ = " & odr("tb1_PKSEQ") & ";"

                    'SQL作成・実行
                    _database.ExecuteSql(wSql)
                End While
            End If

            ' This is also reached when no rows match, so an empty selection still counts as
            ' success.
            J07041F更1 = True
            Exit Function

        Catch ex As Exception
            ' The method name is prefixed to the message, and the original exception is kept as
            ' the inner exception.
            Throw New Exception("J07041F更1 " & ex.Message, ex)
        Finally
            '終了処理
            If odr IsNot Nothing Then odr.Dispose()
        End Try

    End Function
#End Region

End Class
