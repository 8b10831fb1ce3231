' Recomputes derived amounts for each JISY08KF731 row with KBN '7311' in the current fiscal year
' and prefecture and HCD from 300 to 887, then writes them back by PKSEQ. Per row, it reads a rate
' from JISY08F31 and a basic rate from 基礎率, derives several rounded amounts, and picks one of them
' by DIV. It copies text columns from the matching JISY08F31 row.
Option Strict Off
Option Explicit On

Imports System.Data.Odbc
Imports Microsoft.VisualBasic
Imports System.Web.UI
Imports System.Web

Partial Public Class ClsKousinJ

    ''' <summary>
    ''' gikbn1 = 0 limits rows to InsurerNumber, and 1 to insurers whose 保険者マスタ SEL is 1; any other
    ''' value matches no rows, yet the function still returns True.
    ''' </summary>
    Function J070311F更1(ByVal gikbn1 As Integer) As Boolean
        Dim dr As OdbcDataReader = Nothing
        Dim Ret As Boolean = False
        Dim SQL As String

        Dim W_Value1 As Decimal
        Dim W_Value5 As Decimal

        SQL = "select "
        SQL = SQL & " tb1.PKSEQ as tb1_PKSEQ"
        SQL = SQL & ",tb1.NENDO as tb1_NENDO"
        SQL = SQL & ",tb1.TUKI as tb1_TUKI"
        SQL = SQL & ",tb1.TCD as tb1_TCD"
        SQL = SQL & ",tb1.HCD as tb1_HCD"
        SQL = SQL & ",tb1.DIV as tb1_DIV"
        SQL = SQL & ",tb1.KBN as tb1_KBN"
        SQL = SQL & ",tb1.CHKKEY as tb1_CHKKEY"
        SQL = SQL & ",tb1.J0001 as tb1_J0001"
        SQL = SQL & ",tb1.J0002 as tb1_J0002"
        SQL = SQL & ",tb1.J0003 as tb1_J0003"
        SQL = SQL & ",tb1.J0004 as tb1_J0004"
        SQL = SQL & ",tb1.J0010 as tb1_J0010"
        SQL = SQL & ",tb1.J0011 as tb1_J0011"
        SQL = SQL & ",tb1.J0012 as tb1_J0012"
        SQL = SQL & ",tb1.J0013 as tb1_J0013"
        SQL = SQL & ",tb1.J0014 as tb1_J0014"
        SQL = SQL & ",tb1.J0015 as tb1_J0015"
        SQL = SQL & ",tb1.J0016 as tb1_J0016"
        SQL = SQL & ",tb1.J0017 as tb1_J0017"
        SQL = SQL & ",tb1.J0018 as tb1_J0018"
        SQL = SQL & ",tb1.J0019 as tb1_J0019"
        SQL = SQL & " from JISY08KF731 as tb1"
        ' gikbn1 is inlined as a literal, so the database itself decides which branch of the OR
        ' applies.
        SQL = SQL & "  where tb1.NENDO =  '" & FiscalYear & "' " _
                  & " and  tb1.TCD =  " & PrefectureNumber.ToString() _
                  & " and  ((tb1.HCD =  " & InsurerNumber.ToString() _
                  & " and   " & gikbn1.ToString() & " = 0)" _
                  & " or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD " _
                  & " and  HCD = tb1.HCD)  = 1 " _
                  & " and   " & gikbn1.ToString() & "= 1))" _
                  & " and  tb1.HCD between 300 and 887" _
                  & " and  tb1.KBN = '7311' "

        Try

            dr = _database.ExecuteSql2(SQL)

            If dr.HasRows Then
                While dr.Read()
                    Dim W_Nendo As Date = CDate(dr("tb1_NENDO"))
                    Dim W_Kyoufu As Decimal = CDec(dr("tb1_J0011"))
                    Dim W_Hinyou As Decimal = CDec(dr("tb1_J0012"))
                    Dim W_F As Decimal = CDec(dr("tb1_J0014"))
                    Dim W_H As Decimal = CDec(dr("tb1_J0015"))
                    Dim W_G1 As Decimal = CDec(dr("tb1_J0016"))
                    ' The rate is taken from the JISY08F31 row with the same NENDO, TCD, HCD and
                    ' DIV, rounded to 4 places.
                    Dim W_M4 As Decimal = _common.Round(Refer2("JISY08F31", "J0017", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "DIV" & " = " & dr("tb1_DIV"), ""), 4, enmRoundType.ROUND_OFF)
                    Dim W_K4 As Decimal
                    Dim W_K1 As Decimal
                    Dim W_M8 As Decimal
                    Dim W_A1 As Decimal

                    ' Example: J0011 1000, J0014 200 and rate 0.5 give 400, with the fraction
                    ' dropped.
                    W_K4 = _common.Round((W_Kyoufu - W_F) * W_M4, 0, enmRoundType.ROUND_DOWN)

                    ' A zero base would make the ratio below divide by zero, so K1 is set to 0
                    ' instead.
                    If W_Kyoufu - W_F = 0 Then
                        W_K1 = 0
                    Else
                        ' The ratio is (floor(70% of base) + J0016) / base, rounded to 8 places,
                        ' then applied to K4 and floored. Example: base 800 and J0016 40 give (560
                        ' + 40) / 800 = 0.75, and 0.75 × 400 = 300.
                        W_K1 = _common.Round(_common.Round((_common.Round(((W_Kyoufu - W_F) * 7) / 10, 0, enmRoundType.ROUND_DOWN) + W_G1) / (W_Kyoufu - W_F), 8, enmRoundType.ROUND_OFF) * W_K4, 0, enmRoundType.ROUND_DOWN)
                    End If

                    W_M8 = _common.Round(W_Hinyou * W_M4, 0, enmRoundType.ROUND_DOWN)

                    ' The basic rate with 区分コード 13 is matched on the year from NENDO, as converted
                    ' to Date, and rounded to 8 places.
                    W_A1 = _common.Round(Refer2("基礎率", "率", "年度 = '" & W_Nendo & "' And 区分コード = 13", ""), 8, enmRoundType.ROUND_OFF)

                    ' Example: K4 400 and rate 0.1 give 280 + 40 = 320.
                    W_Value1 = _common.Round((W_K4 * 7) / 10, 0, enmRoundType.ROUND_DOWN) + _common.Round(W_K4 * W_A1, 0, enmRoundType.ROUND_DOWN)

                    ' DIV is compared as text, so only two-character codes "01"–"09" and "10"–"18"
                    ' pick Value1 and K1. Everything else, including a value like "1", falls to
                    ' M8.
                    If dr("tb1_DIV") >= "01" And dr("tb1_DIV") <= "09" Then
                        W_Value5 = W_Value1

                    ElseIf dr("tb1_DIV") >= "10" And dr("tb1_DIV") <= "18" Then
                        W_Value5 = W_K1

                    Else
                        W_Value5 = W_M8

                    End If

                    SQL = "UPDATE JISY08KF731 SET "

                    ' J0001–J0004 and J0010 are copied from JISY08F31 with quotes doubled, so the
                    ' text stays inside the SQL literal.
                    SQL = SQL & " J0001 =  '" & Replace(Refer("JISY08F31", "J0001", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "DIV" & " = " & dr("tb1_DIV"), ""), "'", "''") & "'"
                    SQL = SQL & ",J0002 =  '" & Replace(Refer("JISY08F31", "J0002", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "DIV" & " = " & dr("tb1_DIV"), ""), "'", "''") & "'"
                    SQL = SQL & ",J0003 =  '" & Replace(Refer("JISY08F31", "J0003", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "DIV" & " = " & dr("tb1_DIV"), ""), "'", "''") & "'"
                    SQL = SQL & ",J0004 =  '" & Replace(Refer("JISY08F31", "J0004", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "DIV" & " = " & dr("tb1_DIV"), ""), "'", "''") & "'"
                    SQL = SQL & ",J0010 =  '" & Replace(Refer("JISY08F31", "J0010", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "DIV" & " = " & dr("tb1_DIV"), ""), "'", "''") & "'"
                    ' J0013 is J0011 minus J0012, J0014 and J0015.
                    SQL = SQL & ",J0013 =  " & W_Kyoufu - W_Hinyou - W_F - W_H
                    SQL = SQL & ",J0017 =  " & W_M4
                    SQL = SQL & ",J0018 =  " & W_K4
                    SQL = SQL & ",J0019 =  " & W_Value5
                    SQL += " where PKSEQ = " & dr("tb1_PKSEQ") & ";"

                    _database.ExecuteSql(SQL)

                End While
            End If

            ' This is reached only if every update succeeded. An empty result still counts as
            ' success.
            Ret = True

        Catch ex As Exception
            ' The function name is prefixed and the cause kept as InnerException.
            Throw New Exception("J070311F更1 " & ex.Message, ex)
        Finally
            ' The reader is disposed on both success and failure.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try

        Return Ret

    End Function

End Class
