' Recomputes derived columns for each row of JISY08F221 selected by fiscal year, prefecture and
' insurer, and writes them back row by row. One open reader drives the loop, and each row gets its
' own UPDATE keyed by PKSEQ while the reader stays open. Each row's rates come from lookups in 基礎率
' and 附表事業名, chosen by the row's HCD and J0001. SqlText doubles single quotes in every text value
' built into those statements.
Option Strict Off
Option Explicit On

Imports System.Data.Odbc

Partial Public Class ClsKousinJ

    ''' <summary>JISY08F221の若人データを更新する。
    '''（修正：H24.10.17）
    ''' </summary>
    ''' <param name="gikbn1">１：JIインタフェースの処理の時に１を指定する。
    ''' それ以外の処理をする時は、０を指定する。</param>
    Public Function J07021F更1(ByVal gikbn1 As Integer) As Boolean
        Dim J07021FReader As OdbcDataReader = Nothing
        Dim J07021F更1Ret As Boolean = False
        Dim strSQL As String

        strSQL = "select "
        strSQL = strSQL & " tb1.PKSEQ as tb1_PKSEQ"
        strSQL = strSQL & ",tb1.NENDO as tb1_NENDO"
        strSQL = strSQL & ",tb1.TUKI as tb1_TUKI"
        strSQL = strSQL & ",tb1.TCD as tb1_TCD"
        strSQL = strSQL & ",tb1.HCD as tb1_HCD"
        strSQL = strSQL & ",tb1.DIV as tb1_DIV"
        strSQL = strSQL & ",tb1.CHKKEY as tb1_CHKKEY"
        strSQL = strSQL & ",tb1.J0001 as tb1_J0001"
        strSQL = strSQL & ",tb1.J0002 as tb1_J0002"
        strSQL = strSQL & ",tb1.J0003 as tb1_J0003"
        strSQL = strSQL & ",tb1.J0004 as tb1_J0004"
        strSQL = strSQL & ",tb1.J0010 as tb1_J0010"
        strSQL = strSQL & ",tb1.J0011 as tb1_J0011"
        strSQL = strSQL & ",tb1.J0012 as tb1_J0012"
        strSQL = strSQL & ",tb1.J0013 as tb1_J0013"
        strSQL = strSQL & ",tb1.J0014 as tb1_J0014"
        strSQL = strSQL & ",tb1.J0015 as tb1_J0015"
        strSQL = strSQL & ",tb1.J0016 as tb1_J0016"
        strSQL = strSQL & ",tb1.J0017 as tb1_J0017"
        strSQL = strSQL & ",tb1.J0018 as tb1_J0018"
        strSQL = strSQL & ",tb1.J0019 as tb1_J0019"

        strSQL = strSQL & " from JISY08F221 as tb1"
        ' Rows are limited to the current FiscalYear and PrefectureNumber. The bracketed OR below
        ' then picks the insurer scope from gikbn1.
        strSQL = strSQL & "  where tb1.NENDO = " & " '" & Me.FiscalYear & "' " & " and " & " tb1.TCD = " & " " & PrefectureNumber.ToString & " " & " and "
        strSQL = strSQL & " (" '20091124修正
        ' With gikbn1 = 0, only rows of the current InsurerNumber match. With gikbn1 = 1, only
        ' insurers whose 保険者マスタ.SEL is 1 match. Any other value matches no row.
        strSQL = strSQL & "(tb1.HCD = " & " " & InsurerNumber.ToString & " " & " and " & "  " & gikbn1.ToString & " = 0" & ")" '20120811修正
        strSQL = strSQL & " or"
        strSQL = strSQL & " (" '20120811修正
        strSQL = strSQL & " (select SEL from 保険者マスタ where " & " TCD = tb1.TCD " _
                            & " and " & " HCD = tb1.HCD)" _
                            & "  = 1 " & " and " & "  " & gikbn1.ToString & "= 1" & ")" '20120811修正
        strSQL = strSQL & ")"

        '2009/11/19追加↓
        strSQL = strSQL & " and " & " tb1.HCD between 001 and 887 " '（H24.10.17）
        '2009/11/19追加↑

        Try
            ' The method returns True only if every fetched row is updated. When the query finds
            ' no rows, nothing is updated and it still returns True.
            J07021FReader = _database.ExecuteSql2(strSQL)
            If J07021FReader.HasRows = True Then
                Do Until J07021FReader.Read = False
                    Dim DR1 As Date
                    Dim DR2 As Decimal
                    Dim D000 As String
                    Dim D012, D013, D014, D015, D016 As Decimal
                    DR1 = CDate(J07021FReader("tb1_NENDO"))
                    DR2 = CDec(J07021FReader("tb1_HCD"))

                    ' A null J0001 becomes an empty string, so the lookups below search for CD =
                    ' ''.
                    If IsDBNull(J07021FReader("tb1_J0001")) = True Then
                        D000 = ""
                    Else
                        D000 = J07021FReader("tb1_J0001")
                    End If

                    D012 = J07021FReader("tb1_J0011")
                    D013 = J07021FReader("tb1_J0012")
                    D015 = J07021FReader("tb1_J0014")
                    D016 = J07021FReader("tb1_J0015")
                    D014 = J07021FReader("tb1_J0016")

                    '保険者交付率
                    Dim h交付率1 As Decimal = 0
                    Dim k交付率1 As Decimal = 0
                    ' HCD 1–299 takes rate category 09 and HCD 300–887 takes category 13. Only one
                    ' of the two variables is ever non-zero, so their sum R010 is simply the rate
                    ' that applied.
                    If DR2 >= 1 And DR2 <= 299 Then
                        h交付率1 = Refer2("基礎率", "率", "年度 = '" & DR1 & "'" & " And " & "区分コード = 09", "")
                    ElseIf DR2 >= 300 And DR2 <= 887 Then
                        '（H24.10.17）
                        k交付率1 = Refer2("基礎率", "率", "年度 = '" & DR1 & "'" & " And " & "区分コード = 13", "")
                    End If
                    Dim R010 As Decimal = h交付率1 + k交付率1
                    '保険者行政費
                    Dim K010 As Decimal = Refer2("附表事業名", "調整率", "NENDO = '" & DR1 & "'" & " And " & "区分 = 2" & " And " & "CD = " & "'" & SqlText(D000) & "'", "")
                    ' R011 is (J0011 − J0014) × 調整率, rounded down to a whole number. For example,
                    ' with 1000, 200 and a rate of 0.5, R011 is 400.
                    Dim R011 As Decimal = CDec(String.Format("{0:###,###,###,##0}", _common.Round((D012 - D015) * K010, 0, enmRoundType.ROUND_DOWN)))
                    Dim 行政費8割 As Decimal = CDec(String.Format("{0:###,###,###,##0}", _common.Round((R011 * 8 / 10), 0, enmRoundType.ROUND_DOWN)))
                    ' With R011 = 400 and R010 = 0.3, the 80% share is 320 and the rate share is
                    ' 120, so 行政費 is 440.
                    Dim 行政費交付率 As Decimal = CDec(String.Format("{0:###,###,###,##0}", _common.Round((R011 * R010), 0, enmRoundType.ROUND_DOWN)))
                    Dim 行政費 As Decimal = 行政費8割 + 行政費交付率
                    '保険者拠出金
                    Dim K013 As Decimal = CDec(String.Format("{0:###,###,###,##0}", _common.Round((D012 - D015) * 8 / 10, 0, enmRoundType.ROUND_DOWN) + D014))
                    ' The ratio is rounded to 8 places. A zero denominator gives 0 instead of a
                    ' division error, so R013 is 0 too. For example, 700 / 800 = 0.875, and 0.875
                    ' × 400 = 350.
                    Dim R012 As Decimal = CDec(If((D012 - D015) = 0, 0, String.Format("{0:###,###,###,##0.00000000}", _common.Round(K013 / (D012 - D015), 8, enmRoundType.ROUND_OFF))))
                    Dim R013 As Decimal = CDec(String.Format("{0:###,###,###,##0}", _common.Round(R012 * R011, 0, enmRoundType.ROUND_DOWN)))
                    '保険者特別対策費
                    Dim 特別対策費 As Decimal = CDec(String.Format("{0:###,###,###,##0}", _common.Round(D013 * K010, 0, enmRoundType.ROUND_DOWN)))

                    ' DIV 1–15 stores 行政費 and DIV 16–30 stores R013. Any other DIV stores 特別対策費
                    ' (J0012 × 調整率).
                    Dim DR19 As Decimal = If(J07021FReader("tb1_DIV") >= 1 And J07021FReader("tb1_DIV") <= 15, 行政費, If(J07021FReader("tb1_DIV") >= 16 And J07021FReader("tb1_DIV") <= 30, R013, 特別対策費))

                    strSQL = "UPDATE JISY08F221 SET "
                    strSQL = strSQL & " J0001 = " & " '" & SqlText(D000) & "'"
                    ' A non-empty J0001 is split into three 2-character codes. A value shorter
                    ' than 6 characters makes Substring throw, which lands in the Catch below.
                    If D000 = "" Then
                        strSQL = strSQL & ",J0002 = " & " ''"
                        strSQL = strSQL & ",J0003 = " & " ''"
                        strSQL = strSQL & ",J0004 = " & " ''"
                    Else
                        strSQL = strSQL & ",J0002 = " & " '" & SqlText(D000.Substring(0, 2)) & "'"
                        strSQL = strSQL & ",J0003 = " & " '" & SqlText(D000.Substring(2, 2)) & "'"
                        strSQL = strSQL & ",J0004 = " & " '" & SqlText(D000.Substring(4, 2)) & "'"
                    End If
                    strSQL = strSQL & ",J0010 = " & " '" & SqlText(Refer("附表事業名", "中名称", "NENDO = '" & DR1 & "'" & " And " & "区分 = 2" & " And " & "CD = " & "'" & SqlText(D000) & "'", "")) & "'"
                    ' J0013 is J0011 minus J0012, J0014 and J0015.
                    strSQL = strSQL & ",J0013 = " & " " & (D012 - D013 - D015 - D016) & ""
                    strSQL = strSQL & ",J0017 = " & " " & K010 & ""
                    strSQL = strSQL & ",J0018 = " & " " & R011 & ""
                    strSQL = strSQL & ",J0019 = " & " " & DR19 & ""
                    strSQL = strSQL & " where PKSEQ = " & J07021FReader("tb1_PKSEQ") & ";"

                    _database.ExecuteSql(strSQL)
                Loop
            End If

            J07021F更1Ret = True
        Catch ex As Exception
            ' Any failure ends the loop and is rethrown with the method name in front. Rows
            ' already updated by then stay updated.
            Throw New Exception("J07021F更1 " & ex.Message, ex)
        Finally
            ' The reader is disposed on both success and failure.
            If J07021FReader IsNot Nothing Then
                J07021FReader.Dispose()
            End If
        End Try
        Return J07021F更1Ret
    End Function

    ''' <summary>
    ''' Convert.ToString turns Nothing into an empty string. Each ' is doubled so the value can sit
    ''' inside a quoted SQL literal.
    ''' </summary>
    Private Shared Function SqlText(ByVal value As Object) As String
        Return Convert.ToString(value).Replace("'", "''")
    End Function
End Class
