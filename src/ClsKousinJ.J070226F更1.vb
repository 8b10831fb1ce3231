' Recomputes derived amounts for the category-7226 rows of JISY08KF721 in the current fiscal year
' and prefecture, for insurer codes 300 to 887. One select drives a read loop, and each row gets
' its own UPDATE keyed by PKSEQ, issued while the reader is still open. For every row, a rate
' J0017 and several text columns come from the JISY08F21C row with the same NENDO, TCD, HCD and
' DIV, and a base rate comes from 基礎率. FiscalYear, PrefectureNumber and InsurerNumber are class
' state that must be set before calling.
Option Explicit On

Imports System
Imports System.Math
Imports System.Data.Odbc

Partial Public Class ClsKousinJ

    ''' <summary>
    ''' JISY08KF721更新処理(J070226F更1)
    ''' </summary>
    Public Function J070226F更1(ByVal gikbn1 As Integer) As Boolean
        ' Kept outside the Try so the Finally block can dispose it even when the query itself
        ' throws.
        Dim rs As OdbcDataReader = Nothing
        J070226F更1 = False
        Dim strsql As String = "select "
        strsql += " tb1.PKSEQ as tb1_PKSEQ"
        strsql += ",tb1.NENDO as tb1_NENDO"
        strsql += ",tb1.TUKI as tb1_TUKI"
        strsql += ",tb1.TCD as tb1_TCD"
        strsql += ",tb1.HCD as tb1_HCD"
        strsql += ",tb1.DIV as tb1_DIV"
        strsql += ",tb1.KBN as tb1_KBN"
        strsql += ",tb1.CHKKEY as tb1_CHKKEY"
        strsql += ",tb1.J0001 as tb1_J0001"
        strsql += ",tb1.J0002 as tb1_J0002"
        strsql += ",tb1.J0003 as tb1_J0003"
        strsql += ",tb1.J0004 as tb1_J0004"
        strsql += ",tb1.J0010 as tb1_J0010"
        strsql += ",tb1.J0011 as tb1_J0011"
        strsql += ",tb1.J0012 as tb1_J0012"
        strsql += ",tb1.J0013 as tb1_J0013"
        strsql += ",tb1.J0014 as tb1_J0014"
        strsql += ",tb1.J0015 as tb1_J0015"
        strsql += ",tb1.J0016 as tb1_J0016"
        strsql += ",tb1.J0017 as tb1_J0017"
        strsql += ",tb1.J0018 as tb1_J0018"
        strsql += ",tb1.J0019 as tb1_J0019"
        strsql += " from JISY08KF721 as tb1"
        ' gikbn1 is inlined into both OR branches. With 0, only the row for InsurerNumber matches;
        ' with 1, every insurer whose 保険者マスタ SEL is 1 matches. Any other value makes both branches
        ' false, so no rows are updated and the function still returns True.
        strsql += "  where tb1.NENDO =  '" & FiscalYear & "' " _
           & " and  tb1.TCD =  " & PrefectureNumber.ToString & " " _
           & " and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and " _
           & "  " & gikbn1.ToString & " = 0) or " _
           & "( (select SEL from 保険者マスタ where " _
           & " TCD = tb1.TCD " _
           & " and  HCD = tb1.HCD) " _
           & " = 1 " _
           & " and   " & gikbn1.ToString & "= 1))" _
           & "  and  tb1.HCD between 300 and 887" _
           & "  and  tb1.KBN = '7226' "
        Try
            rs = _database.ExecuteSql2(strsql)
            If rs.HasRows = True Then
                Do While rs.Read
                    Dim nendo As Date = rs.Item("tb1_NENDO")
                    Dim j0011 As Decimal = rs.Item("tb1_J0011")
                    Dim j0012 As Decimal = rs.Item("tb1_J0012")
                    Dim j0014 As Decimal = rs.Item("tb1_J0014")
                    Dim j0015 As Decimal = rs.Item("tb1_J0015")
                    Dim j0016 As Decimal = rs.Item("tb1_J0016")
                    ' Refer2 fetches the rate J0017 from the JISY08F21C row with the same year,
                    ' prefecture, insurer and DIV. That rate feeds J0018 and the third J0019
                    ' candidate, and is written back unchanged.
                    Dim j0017 As Decimal = Refer2("JISY08F21C", "J0017",
                        "NENDO = '" & rs.Item("tb1_NENDO") & "'" _
                        & " And " _
                        & "TCD" & " = " & rs.Item("tb1_TCD") _
                        & " And " _
                        & "HCD" & " = " & rs.Item("tb1_HCD") _
                        & " And " _
                        & "DIV" & " = " & rs.Item("tb1_DIV"),
                        ""
                        )
                    ' Example: J0011=1000, J0014=200, J0017=0.35 gives (1000-200)*0.35=280, so
                    ' J0018=280.
                    Dim j0018 As Decimal = _common.Round((j0011 - j0014) * j0017, 0, enmRoundType.ROUND_DOWN)
                    ' Base rate for the row's year, taken from 基礎率 under 区分コード 13.
                    Dim tmp As Decimal = Refer2("基礎率", "率", "年度 = '" & nendo & "' And 区分コード = 13", "")
                    ' This is nine tenths of J0018 plus J0018 times the base rate, each rounded
                    ' down separately. With J0018=280 and a rate of 0.05, that is 252+14=266.
                    Dim j0012_1 As Decimal = _common.Round(j0018 * 9 / 10, 0, enmRoundType.ROUND_DOWN) + _common.Round(j0018 * tmp, 0, enmRoundType.ROUND_DOWN)
                    ' The ratio ((J0011-J0014)*0.9 rounded down, plus J0016) divided by
                    ' (J0011-J0014) is rounded to 8 places, multiplied by J0018, then rounded
                    ' down. For example, (720+40)/800=0.95, and 0.95*280=266. When J0011 equals
                    ' J0014, the ratio is forced to 0 to avoid dividing by zero.
                    Dim j0012_2 As Decimal = _common.Round(If(j0011 - j0014 = 0, 0, _common.Round((_common.Round((j0011 - j0014) * 9 / 10, 0, enmRoundType.ROUND_DOWN) + j0016) / (j0011 - j0014), 8, enmRoundType.ROUND_OFF) * j0018), 0, enmRoundType.ROUND_DOWN)
                    ' This candidate uses the stored J0012 instead of the net amount. For example,
                    ' J0012=500 with J0017=0.35 gives 175.
                    Dim j0012_3 As Decimal = _common.Round(j0012 * j0017, 0, enmRoundType.ROUND_DOWN)
                    ' DIV chooses the formula: values from "01" to "09" use the base-rate formula,
                    ' "10" to "18" use the ratio formula, and anything else uses the J0012
                    ' formula.
                    Dim j0019 As Decimal = If((rs.Item("tb1_DIV") >= "01" And rs.Item("tb1_DIV") <= "09"), j0012_1, If((rs.Item("tb1_DIV") >= "10" And rs.Item("tb1_DIV") <= "18"), j0012_2, j0012_3))
                    Dim strUpd As String = "UPDATE JISY08KF721 SET "
                    ' J0001 to J0004 and J0010 are copied as text from the same JISY08F21C row.
                    ' Single quotes are doubled so the value stays inside the SQL literal.
                    strUpd += " J0001 =  '" & (Refer("JISY08F21C", "J0001",
                                                     "NENDO = '" & rs.Item("tb1_NENDO") & "'" _
                                                     & " And " _
                    & "TCD" & " = " & rs.Item("tb1_TCD") _
                    & " And " _
                    & "HCD" & " = " & rs.Item("tb1_HCD") _
                    & " And " _
                    & "DIV" & " = " & rs.Item("tb1_DIV"),
                    ""
                        ) & "").Replace("'", "''") & "'"
                    strUpd += ",J0002 =  '" & (Refer("JISY08F21C", "J0002",
                                                     "NENDO = '" & rs.Item("tb1_NENDO") & "'" _
                                                     & " And " _
                    & "TCD" & " = " & rs.Item("tb1_TCD") _
                    & " And " _
                    & "HCD" & " = " & rs.Item("tb1_HCD") _
                    & " And " _
                    & "DIV" & " = " & rs.Item("tb1_DIV"),
                    ""
                        ) & "").Replace("'", "''") & "'"
                    strUpd += ",J0003 =  '" & (Refer("JISY08F21C", "J0003",
                                                     "NENDO = '" & rs.Item("tb1_NENDO") & "'" _
                                                     & " And " _
                    & "TCD" & " = " & rs.Item("tb1_TCD") _
                    & " And " _
                    & "HCD" & " = " & rs.Item("tb1_HCD") _
                    & " And " _
                    & "DIV" & " = " & rs.Item("tb1_DIV"),
                    ""
                        ) & "").Replace("'", "''") & "'"
                    strUpd += ",J0004 =  '" & (Refer("JISY08F21C", "J0004",
                                                     "NENDO = '" & rs.Item("tb1_NENDO") & "'" _
                                                     & " And " _
                    & "TCD" & " = " & rs.Item("tb1_TCD") _
                    & " And " _
                    & "HCD" & " = " & rs.Item("tb1_HCD") _
                    & " And " _
                    & "DIV" & " = " & rs.Item("tb1_DIV"),
                    ""
                        ) & "").Replace("'", "''") & "'"
                    strUpd += ",J0010 =  '" & (Refer("JISY08F21C", "J0010",
                                                     "NENDO = '" & rs.Item("tb1_NENDO") & "'" _
                                                     & " And " _
                    & "TCD" & " = " & rs.Item("tb1_TCD") _
                    & " And " _
                    & "HCD" & " = " & rs.Item("tb1_HCD") _
                    & " And " _
                    & "DIV" & " = " & rs.Item("tb1_DIV"),
                    ""
                        ) & "").Replace("'", "''") & "'"
                    ' J0013 is rebuilt from the row's stored J0012, not from the newly computed
                    ' J0019.
                    strUpd += ",J0013 =  " & (j0011 - j0012 - j0014 - j0015)
                    strUpd += ",J0017 =  " & (j0017)
                    strUpd += ",J0018 =  " & (j0018)
                    strUpd += ",J0019 =  " & (j0019)
                    strUpd += " where PKSEQ = " & rs.Item("tb1_PKSEQ") & ";"
                    ' Each row is updated as soon as it is read, so an exception partway through
                    ' leaves earlier rows already changed.
                    _database.ExecuteSql(strUpd)
                Loop
            End If
            ' Reached both when rows were updated and when the query returned none.
            J070226F更1 = True
        Catch ex As Exception
            ' Prefixes the method name to the message and keeps the original exception as the
            ' inner exception.
            Throw New Exception("J070226F更1 " & ex.Message, ex)
        Finally
            If rs IsNot Nothing Then rs.Dispose()
        End Try
    End Function
End Class
