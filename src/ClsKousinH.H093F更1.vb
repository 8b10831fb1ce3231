' Recalculates stored rows of HENY101F31 for the current FiscalYear and PrefectureNumber, covering
' either the single InsurerNumber or every insurer marked with SEL = 1 in 保険者マスタ. For each
' selected row it reads the matching HENY09F31 row and a 基礎率 rate through Refer and Refer2. From
' these it derives H0013, H0017, H0018 and H0019, then writes them back with one UPDATE per row
' keyed by PKSEQ. The reader from _database.ExecuteSql2 stays open while each UPDATE runs through
' _database.ExecuteSql, and the Finally block disposes it.
Option Explicit On
Imports System.Data.Odbc

Partial Public Class ClsKousinH

    ''' <summary>
    ''' A normal return always gives True, because any failure is rethrown rather than turned into
    ''' False.
    ''' </summary>
    Public Function H093F更1(ByVal gikbn1 As Integer) As Boolean
        Dim tb1 As OdbcDataReader = Nothing
        Dim MySql As String
        Dim ret As Boolean = False

        MySql = "select "
        MySql = MySql & " tb1.PKSEQ as tb1_PKSEQ"
        MySql = MySql & ",tb1.NENDO as tb1_NENDO"
        MySql = MySql & ",tb1.TUKI as tb1_TUKI"
        MySql = MySql & ",tb1.TCD as tb1_TCD"
        MySql = MySql & ",tb1.HCD as tb1_HCD"
        MySql = MySql & ",tb1.DIV as tb1_DIV"
        MySql = MySql & ",tb1.CHKKEY as tb1_CHKKEY"
        MySql = MySql & ",tb1.H0001 as tb1_H0001"
        MySql = MySql & ",tb1.H0002 as tb1_H0002"
        MySql = MySql & ",tb1.H0003 as tb1_H0003"
        MySql = MySql & ",tb1.H0004 as tb1_H0004"
        MySql = MySql & ",tb1.H0010 as tb1_H0010"
        MySql = MySql & ",tb1.H0011 as tb1_H0011"
        MySql = MySql & ",tb1.H0012 as tb1_H0012"
        MySql = MySql & ",tb1.H0013 as tb1_H0013"
        MySql = MySql & ",tb1.H0014 as tb1_H0014"
        MySql = MySql & ",tb1.H0015 as tb1_H0015"
        MySql = MySql & ",tb1.H0016 as tb1_H0016"
        MySql = MySql & ",tb1.H0017 as tb1_H0017"
        MySql = MySql & ",tb1.H0018 as tb1_H0018"
        MySql = MySql & ",tb1.H0019 as tb1_H0019"
        MySql = MySql & ",tb1.入力フラグ as tb1_入力フラグ"

        MySql = MySql & " from HENY101F31 as tb1"

        ' gikbn1 selects the insurer filter: 0 keeps only InsurerNumber, 1 keeps every insurer
        ' whose 保険者マスタ row has SEL = 1, and any other value matches no row. In every case HCD must
        ' lie between 300 and 887 inclusive.
        MySql = MySql & "  where tb1.NENDO =  '" & FiscalYear & "' " _
            & " and  tb1.TCD =  " & PrefectureNumber.ToString() & " " _
            & " and  ((tb1.HCD =  " & InsurerNumber.ToString() & " " _
            & " and   " & gikbn1.ToString() & " = 0) or ( ( " _
            & "select SEL from 保険者マスタ where " _
            & " TCD = tb1.TCD" _
            & " and  HCD = tb1.HCD" _
            & ")  = 1" _
            & " and   " & gikbn1.ToString() & "= 1))" _
            & " and  tb1.HCD between 300 and 887 "

        Try
            tb1 = _database.ExecuteSql2(MySql)

            If tb1.HasRows Then
                While tb1.Read

                    'H0001_都道府県
                    Dim vH0001 As Decimal

                    Dim tH0001 As String

                    ' HENY09F31 is matched on the same NENDO, TCD, HCD and DIV as the current row,
                    ' and the same condition is reused for every lookup below.
                    tH0001 = Refer("HENY09F31", "H0001", "NENDO = '" & tb1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & tb1("tb1_TCD") & " And " & "HCD" & " = " & tb1("tb1_HCD") & " And " & "DIV" & " = " & tb1("tb1_DIV"), "")

                    ' An empty H0001 sets vH0001 to 0. Otherwise vH0001 takes the row's stored
                    ' 入力フラグ. A value of 0 makes H0018 and H0019 be recomputed, while a non-zero
                    ' value keeps the stored ones.
                    If tH0001 = "" Then
                        vH0001 = 0
                    Else
                        vH0001 = tb1("tb1_入力フラグ")
                    End If

                    'H0011_一般医療給付費総額
                    Dim vH0011 As Decimal = tb1("tb1_H0011")
                    'H0012_一般療養給付費等
                    Dim vH0012 As Decimal = tb1("tb1_H0012")
                    'H0014_退職医療給付費
                    Dim vH0014 As Decimal = tb1("tb1_H0014")
                    'H0015_三医療分調整
                    Dim vH0015 As Decimal = tb1("tb1_H0015")
                    'H0016_一般分調整
                    Dim vH0016 As Decimal = tb1("tb1_H0016")

                    ' When vH0001 is 0, H0018 is (H0011 − H0014) × H0017, truncated. H0019 scales
                    ' H0018 by (70% of that base + H0016) / base, truncated to 4 places, and is 0
                    ' when the base is 0. Example: H0011 1000, H0014 200, H0017 0.5 give H0018
                    ' 400; then 560 + H0016 40 = 600, 600 / 800 = 0.75, so H0019 is 300.
                    Dim vH0017 As Decimal
                    Dim vH0018 As Decimal
                    Dim vH0019 As Decimal

                    'H0017_総　額　率
                    vH0017 = _commonHelper.Round(Refer2("HENY09F31", "H0017", "NENDO = '" & tb1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & tb1("tb1_TCD") & " And " & "HCD" & " = " & tb1("tb1_HCD") & " And " & "DIV" & " = " & tb1("tb1_DIV"), ""), 4, enmRoundType.ROUND_OFF)

                    '率検索
                    'NENDO
                    Dim vRATES As Decimal = _commonHelper.Round(Refer2("基礎率", "率", "年度 = '" & FiscalYear & "' And 区分コード = 05", ""), 4, enmRoundType.ROUND_OFF)

                    '入力フラグ（0 = データなし・1 = データあり）によって計算式を変える
                    'H0018_一般療養給付費＊
                    vH0018 = If(vH0001 = 0, _commonHelper.Round((vH0011 - vH0014) * vH0017, 0, enmRoundType.ROUND_DOWN), tb1("tb1_H0018"))

                    'H0019_在総額＊7/10
                    vH0019 = If(vH0001 = 0, _commonHelper.Round(If((vH0011 - vH0014) <> 0,
                    _commonHelper.Round((_commonHelper.Round((vH0011 - vH0014) * 7 / 10, 0, enmRoundType.ROUND_DOWN) + vH0016) / (vH0011 - vH0014), 4, enmRoundType.ROUND_DOWN) * vH0018, 0), 0, enmRoundType.ROUND_DOWN), tb1("tb1_H0019"))

                    ' This H0019 variant, used for DIV 19 to 36, is H0012 × H0017 truncated; for
                    ' example, 300 × 0.5 gives 150.
                    Dim vH0019_1936 As Decimal
                    vH0019_1936 = If(vH0001 = 0, _commonHelper.Round(vH0012 * vH0017, 0, enmRoundType.ROUND_DOWN), tb1("tb1_H0019"))

                    ' This variant, used for DIV outside 10 to 36, adds 70% of H0018 to H0018 ×
                    ' the 基礎率 rate (区分コード 05), each truncated. H0018 400 with rate 0.1 gives 280 +
                    ' 40 = 320.
                    Dim vH0019_1018 As Decimal
                    vH0019_1018 = If(vH0001 = 0, _commonHelper.Round(vH0018 * 7 / 10, 0, enmRoundType.ROUND_DOWN) + _commonHelper.Round(vH0018 * vRATES, 0, enmRoundType.ROUND_DOWN), tb1("tb1_H0019"))

                    Dim vH0019Result As Decimal

                    ' DIV is checked against the bounds "10" to "18" for the ratio-based vH0019,
                    ' then "19" to "36" for vH0019_1936; every other DIV uses vH0019_1018.
                    vH0019Result = If(tb1("tb1_DIV") >= "19" And tb1("tb1_DIV") <= "36", vH0019_1936,
                     If(tb1("tb1_DIV") >= "10" And tb1("tb1_DIV") <= "18", vH0019, vH0019_1018))

                    MySql = "UPDATE HENY101F31 SET "
                    ' The text columns H0001 to H0004 and H0010 are copied from the same HENY09F31
                    ' row, with single quotes doubled so each value stays inside its SQL literal.
                    MySql = MySql & " H0001 =  '" & tH0001.Replace("'", "''") & "'"
                    MySql = MySql & ",H0002 =  '" & Refer("HENY09F31", "H0002", "NENDO = '" & tb1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & tb1("tb1_TCD") & " And " & "HCD" & " = " & tb1("tb1_HCD") & " And " & "DIV" & " = " & tb1("tb1_DIV"), "").Replace("'", "''") & "'"
                    MySql = MySql & ",H0003 =  '" & Refer("HENY09F31", "H0003", "NENDO = '" & tb1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & tb1("tb1_TCD") & " And " & "HCD" & " = " & tb1("tb1_HCD") & " And " & "DIV" & " = " & tb1("tb1_DIV"), "").Replace("'", "''") & "'"
                    MySql = MySql & ",H0004 =  '" & Refer("HENY09F31", "H0004", "NENDO = '" & tb1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & tb1("tb1_TCD") & " And " & "HCD" & " = " & tb1("tb1_HCD") & " And " & "DIV" & " = " & tb1("tb1_DIV"), "").Replace("'", "''") & "'"
                    MySql = MySql & ",H0010 =  '" & Refer("HENY09F31", "H0010", "NENDO = '" & tb1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & tb1("tb1_TCD") & " And " & "HCD" & " = " & tb1("tb1_HCD") & " And " & "DIV" & " = " & tb1("tb1_DIV"), "").Replace("'", "''") & "'"
                    'H0013_計
                    MySql = MySql & ",H0013 =  " & vH0011 - vH0012 - vH0014 - vH0015
                    ' H0017 and H0018 are rounded again to the same places as before. A recomputed
                    ' value is therefore unchanged, while a stored H0018 kept from the row is cut
                    ' to a whole number.
                    MySql = MySql & ",H0017 =  " & _commonHelper.Round(vH0017, 4, enmRoundType.ROUND_OFF)
                    MySql = MySql & ",H0018 =  " & _commonHelper.Round(vH0018, 0, enmRoundType.ROUND_DOWN)
                    MySql = MySql & ",H0019 =  " & vH0019Result

                    ' A row whose HENY09F31 H0001 was empty is saved with 入力フラグ 0.
                    MySql = MySql & ",入力フラグ =  " & vH0001
                    MySql += " where PKSEQ = " & tb1("tb1_PKSEQ") & ";"

                    _database.ExecuteSql(MySql)

                End While
            End If

            ret = True

            Exit Try

        Catch ex As Exception
            ' A failure in the select or in any UPDATE stops the remaining rows. It is rethrown
            ' with the method name prefixed and the original kept as the inner exception.
            Throw New Exception("H093F更1 " & ex.Message, ex)
        Finally
            ' The Finally block runs on both success and failure, so the reader is released either
            ' way.
            If tb1 IsNot Nothing Then tb1.Dispose()
        End Try

        Return ret
    End Function

End Class
