' Recalculates derived amounts in JISY08F11C for one fiscal year and prefecture, row by row. One
' reader query selects the target rows. For each row, the JISY08F121 row with the same NENDO, TCD,
' HCD and DIV supplies the J0001–J0010 text columns and the J0017 rate, and 基礎率 supplies a rate
' for the year. Rows whose effective input flag is 0 get J0018 and J0019 recomputed, while other
' rows keep their stored amounts. Each row is written back with its own UPDATE keyed on PKSEQ
' while the reader is still open.
Option Strict Off
Option Explicit On

Imports System.Data.Odbc

Partial Public Class ClsKousinJ
    '更新用クラス

    'DB接続クラス
    '--------------------------------------------------------------------------------------
    '   事業所届 更新用 SQL
    '   
    '   RET     FALSE = ERROR     TRUE = OK
    '   gikbn1  0 = 単月分個人記録対象者更新    1 = 遡及対象者更新
    '--------------------------------------------------------------------------------------
    Public Function J07013F更1(gikbn1 As Integer) As Boolean
        Dim rs As OdbcDataReader = Nothing
        Dim MySql As String, SQL As String

        J07013F更1 = False

        MySql = "select "
        MySql = MySql + " tb1.PKSEQ as tb1_PKSEQ"
        MySql = MySql + ",tb1.NENDO as tb1_NENDO"
        MySql = MySql + ",tb1.TUKI as tb1_TUKI"
        MySql = MySql + ",tb1.TCD as tb1_TCD"
        MySql = MySql + ",tb1.HCD as tb1_HCD"
        MySql = MySql + ",tb1.DIV as tb1_DIV"
        MySql = MySql + ",tb1.CHKKEY as tb1_CHKKEY"
        MySql = MySql + ",tb1.J0001 as tb1_J0001"
        MySql = MySql + ",tb1.J0002 as tb1_J0002"
        MySql = MySql + ",tb1.J0003 as tb1_J0003"
        MySql = MySql + ",tb1.J0004 as tb1_J0004"
        MySql = MySql + ",tb1.J0010 as tb1_J0010"
        MySql = MySql + ",tb1.J0011 as tb1_J0011"
        MySql = MySql + ",tb1.J0012 as tb1_J0012"
        MySql = MySql + ",tb1.J0013 as tb1_J0013"
        MySql = MySql + ",tb1.J0161 as tb1_J0161"
        MySql = MySql + ",tb1.J0014 as tb1_J0014"
        MySql = MySql + ",tb1.J0015 as tb1_J0015"
        MySql = MySql + ",tb1.J0016 as tb1_J0016"
        MySql = MySql + ",tb1.J0017 as tb1_J0017"
        MySql = MySql + ",tb1.J0018 as tb1_J0018"
        MySql = MySql + ",tb1.入力フラグ as tb1_入力フラグ"
        MySql = MySql + ",tb1.J0019 as tb1_J0019"
        MySql = MySql + " from JISY08F11C as tb1"

        ' When gikbn1 is 0, only the current InsurerNumber matches. When it is 1, every insurer
        ' whose 保険者マスタ SEL is 1 matches. Any other value satisfies neither branch, so no rows are
        ' updated. HCD is also limited to 1–299.
        MySql = MySql + "  where tb1.NENDO =  '" & FiscalYear & "' " & " and " & " tb1.TCD =  " & PrefectureNumber.ToString & " " & " and " & _
                                           " ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0) or " & _
                                           "( " & _
                                           "(select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1" & _
                                           ")) " & " and  tb1.HCD between 001 and 299 "

        Try
            rs = _database.ExecuteSql2(MySql)
            ' When there are no rows, the loop is skipped and the function still returns True.
            If rs.HasRows Then
                While rs.Read

                    Dim w0 As String = Refer("JISY08F121", "J0001",
                                                "NENDO" & " = " & "'" & rs("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rs("tb1_TCD") & " And " & "HCD" & " = " & rs("tb1_HCD") & " And " & "DIV" & " = " & rs("tb1_DIV"), "")
                    ' An empty J0001 lookup forces the flag to 0, so that row is always
                    ' recalculated. Otherwise the stored 入力フラグ decides.
                    Dim nyuryokuF As Decimal = If(w0 = "", 0, rs("tb1_入力フラグ"))

                    Dim nendo As Date = rs("tb1_NENDO")
                    Dim j0011 As Decimal = rs("tb1_J0011")
                    Dim j0012 As Decimal = rs("tb1_J0012")
                    Dim j0161 As Decimal = rs("tb1_J0161")
                    Dim j0014 As Decimal = rs("tb1_J0014")
                    Dim j0015 As Decimal = rs("tb1_J0015")
                    Dim j0016 As Decimal = rs("tb1_J0016")

                    ' rr is the rate with 区分コード 09 for the row's year. It only feeds the DIV 1–15
                    ' amount, through w22.
                    Dim rr As Decimal = Refer2("基礎率", "率",
                                                    "年度 = '" & nendo & "' And 区分コード = 09", "")

                    Dim w17 As Decimal = Refer2("JISY08F121", "J0017",
                                                "NENDO" & " = " & "'" & rs("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rs("tb1_TCD") & " And " & "HCD" & " = " & rs("tb1_HCD") & " And " & "DIV" & " = " & rs("tb1_DIV"), "")


                    ' Example: J0011 = 1000, J0014 = 200 and a J0017 rate of 0.5 give J0018 = 800
                    ' × 0.5 = 400, rounded down to whole units.
                    Dim j0018 As Decimal = If(nyuryokuF = 0, _common.Round((j0011 - j0014) * w17, 0, enmRoundType.ROUND_DOWN), rs("tb1_J0018"))

                    Dim w18 As Decimal = _common.Round(j0018 * 7 / 10, 0, enmRoundType.ROUND_DOWN)
                    Dim w21 As Decimal = _common.Round(j0161 * w17, 0, enmRoundType.ROUND_DOWN)
                    Dim w22 As Decimal = _common.Round(j0018 * rr, 0, enmRoundType.ROUND_DOWN)

                    ' Continuing the example with J0161 = 100 and J0016 = 0: w23 = 560 − 100 + 0 =
                    ' 460.
                    Dim w23 As Decimal = _common.Round((j0011 - j0014) * 7 / 10, 0, enmRoundType.ROUND_DOWN) - j0161 + j0016

                    ' The ratio is kept to 8 decimal places, and a zero base yields 0 instead of
                    ' dividing by zero. In the example, 460 / 800 = 0.575, so w29 = 0.575 × 400 =
                    ' 230.
                    Dim w26 As Decimal = If(j0011 - j0014 = 0, 0, _common.Round(w23 / (j0011 - j0014), 8, enmRoundType.ROUND_OFF))
                    Dim w29 As Decimal = _common.Round(w26 * j0018, 0, enmRoundType.ROUND_DOWN)

                    ' All three candidates are computed for every row. When the flag is nonzero,
                    ' each one equals the stored J0019, so that amount is kept. In the example
                    ' with rr = 0.1, gdiv1 = 280 − 50 + 40 = 270.
                    Dim gdiv1 As Decimal = If(nyuryokuF = 0, w18 - w21 + w22, rs("tb1_J0019")) '短期 (DIV : 01～15)
                    Dim gdiv2 As Decimal = If(nyuryokuF = 0, w29, rs("tb1_J0019"))          '長期 (DIV : 16～30)
                    Dim gdiv3 As Decimal = If(nyuryokuF = 0, _common.Round(j0012 * w17, 0, enmRoundType.ROUND_DOWN), rs("tb1_J0019"))

                    ' DIV 1–15 takes gdiv1, DIV 16–30 takes gdiv2, and any other DIV takes gdiv3,
                    ' which is based on J0012.
                    Dim J0019 As Decimal = If(rs("tb1_DIV") >= 1 And (rs("tb1_DIV") <= 15), gdiv1, If(rs("tb1_DIV") >= 16 And (rs("tb1_DIV") <= 30), gdiv2, gdiv3))


                    SQL = "UPDATE JISY08F11C SET "
                    ' Single quotes in the text copied from JISY08F121 are doubled so each value
                    ' stays inside its SQL string literal.
                    SQL = SQL + " J0001 =  " & "'" & Replace(w0, "'", "''") & "'"
                    SQL = SQL + ",J0002 =  " & "'" & Replace(Refer("JISY08F121", "J0002",
                    "NENDO" & " = " & "'" & rs("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rs("tb1_TCD") & " And " & "HCD" & " = " & rs("tb1_HCD") & " And " & "DIV" & " = " & rs("tb1_DIV"), ""), "'", "''") & "'"
                    SQL = SQL + ",J0003 =  " & "'" & Replace(Refer("JISY08F121", "J0003",
                    "NENDO" & " = " & "'" & rs("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rs("tb1_TCD") & " And " & "HCD" & " = " & rs("tb1_HCD") & " And " & "DIV" & " = " & rs("tb1_DIV"), ""), "'", "''") & "'"
                    SQL = SQL + ",J0004 =  " & "'" & Replace(Refer("JISY08F121", "J0004",
                    "NENDO" & " = " & "'" & rs("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rs("tb1_TCD") & " And " & "HCD" & " = " & rs("tb1_HCD") & " And " & "DIV" & " = " & rs("tb1_DIV"), ""), "'", "''") & "'"
                    SQL = SQL + ",J0010 =  " & "'" & Replace(Refer("JISY08F121", "J0010",
                    "NENDO" & " = " & "'" & rs("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rs("tb1_TCD") & " And " & "HCD" & " = " & rs("tb1_HCD") & " And " & "DIV" & " = " & rs("tb1_DIV"), ""), "'", "''") & "'"
                    ' J0013 is recomputed from the stored amounts on every row, whatever the flag.
                    SQL = SQL + ",J0013 =  " & j0011 - j0012 - j0014 - j0015 '退職一時金フィールド
                    SQL = SQL + ",J0017 =  " & w17
                    SQL = SQL + ",J0018 =  " & j0018
                    SQL = SQL + ",J0019 =  " & J0019
                    ' The effective flag is written back, so a row whose lookup was empty is
                    ' stored with 0.
                    SQL = SQL + ",入力フラグ =  " & nyuryokuF

                    SQL = SQL + " where PKSEQ = " & rs("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(SQL)

                End While
            End If
            J07013F更1 = True
        Catch ex As Exception
            ' Errors are rethrown with the method name prefixed and the original kept as the inner
            ' exception. Callers therefore get either True or an exception.
            Throw New Exception("J07013F更1 " & ex.Message, ex)
        Finally
            ' Disposing in Finally closes the reader even when an UPDATE fails partway through the
            ' loop.
            If rs IsNot Nothing Then
                rs.Dispose()
            End If
        End Try
    End Function

End Class
