' Recalculates and rewrites rows of JISY09F41 for the current fiscal year and prefecture whose
' insurer number lies between 300 and 887, taking a rate and several text fields from the
' JISY08F41 row with the same NENDO, TCD, HCD and DIV. J0804F更1 reads the target rows through one
' data reader, derives J0013, J0017, J0018 and J0019 for each, and sends one UPDATE per row keyed
' by PKSEQ. It depends on the class members FiscalYear, PrefectureNumber, InsurerNumber, _database
' and _common, and on the Refer and Refer2 lookups.
Option Explicit On
Imports System.Data.Odbc
Imports System.Data.SqlClient
Imports Microsoft.Reporting.WebForms

Partial Public Class ClsKousinJ

#Region "変数"

#End Region

#Region "J0804F更1"
    ''' <summary>
    ''' J0804F更1用
    ''' </summary>
    Public Function J0804F更1(ByVal gikbn1 As Integer) As Boolean
        ' Starts as Nothing so the Finally block disposes the reader only if the query actually
        ' opened one.
        Dim dataReader As OdbcDataReader = Nothing
        J0804F更1 = False
        Dim sql As String = "select "
        sql += " tb1.PKSEQ as tb1_PKSEQ"
        sql += ",tb1.NENDO as tb1_NENDO"
        sql += ",tb1.TUKI as tb1_TUKI"
        sql += ",tb1.TCD as tb1_TCD"
        sql += ",tb1.HCD as tb1_HCD"
        sql += ",tb1.DIV as tb1_DIV"
        sql += ",tb1.CHKKEY as tb1_CHKKEY"
        sql += ",tb1.J0001 as tb1_J0001"
        sql += ",tb1.J0002 as tb1_J0002"
        sql += ",tb1.J0003 as tb1_J0003"
        sql += ",tb1.J0004 as tb1_J0004"
        sql += ",tb1.J0010 as tb1_J0010"
        sql += ",tb1.J0011 as tb1_J0011"
        sql += ",tb1.J0012 as tb1_J0012"
        sql += ",tb1.J0013 as tb1_J0013"
        sql += ",tb1.J0014 as tb1_J0014"
        sql += ",tb1.J0015 as tb1_J0015"
        sql += ",tb1.J0016 as tb1_J0016"
        sql += ",tb1.J0017 as tb1_J0017"
        sql += ",tb1.J0018 as tb1_J0018"
        sql += ",tb1.J0019 as tb1_J0019"
        sql += " from JISY09F41 as tb1"
        ' gikbn1 picks the insurer scope inside the SQL itself: 0 keeps only rows for
        ' InsurerNumber, 1 keeps rows whose insurer has SEL = 1 in 保険者マスタ, and any other value
        ' matches no rows.
        sql += "  where tb1.NENDO =  '" & FiscalYear & "' " & " and " & " tb1.TCD =  " & PrefectureNumber.ToString & " " & " and " _
                & " ((tb1.HCD =  " & InsurerNumber.ToString & " " & " and " & "  " & gikbn1.ToString & " = 0) or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD) " _
                & " = 1  and " & "  " & gikbn1.ToString & "= 1))" _
                & " " & " and " & " tb1.HCD between 300 and 887 "
        Try
            dataReader = _database.ExecuteSql2(sql)
            Dim sSQL As String
            Dim gﾈﾝﾄﾞtmp As Date
            If dataReader.HasRows = True Then
                While dataReader.Read
                    gﾈﾝﾄﾞtmp = dataReader.Item("tb1_NENDO")
                    Dim J0011 As Decimal = dataReader.Item("tb1_J0011")
                    Dim J0012 As Decimal = dataReader.Item("tb1_J0012")
                    Dim J0014 As Decimal = dataReader.Item("tb1_J0014")
                    Dim J0015 As Decimal = dataReader.Item("tb1_J0015")
                    Dim J0016 As Decimal = dataReader.Item("tb1_J0016")
                    ' The rate comes from the JISY08F41 row with the same key and is rounded to 4
                    ' decimals before use. It feeds both J0018 and J0018_2 and is stored back as
                    ' J0017.
                    Dim J0017 As Decimal = _common.Round(Refer2("JISY08F41", "J0017", "NENDO = '" & dataReader.Item("tb1_NENDO") & "'" & " And " _
                                                     & "TCD" & " = " & dataReader.Item("tb1_TCD") & " And " _
                                                     & "HCD" & " = " & dataReader.Item("tb1_HCD") & " And " _
                                                     & "DIV" & " = " & dataReader.Item("tb1_DIV"), ""), 4, enmRoundType.ROUND_OFF)
                    ' Example: J0011 = 1000, J0014 = 200 and J0017 = 0.1234 give 800 × 0.1234 =
                    ' 98.72, which rounds down to 98.
                    Dim J0018 As Decimal = _common.Round((J0011 - J0014) * J0017, 0, enmRoundType.ROUND_DOWN)
                    Dim J0018_1 As Decimal
                    ' Guards the division below, since a zero base would otherwise raise a
                    ' divide-by-zero error.
                    If (J0011 - J0014) = 0 Then
                        J0018_1 = 0
                    Else
                        ' Continuing the example with J0016 = 60: 800 × 8 / 10 = 640, plus 60
                        ' gives 700. Then 700 / 800 = 0.875, rounded to 8 places, and 0.875 × 98 =
                        ' 85.75, which rounds down to 85.
                        J0018_1 = _common.Round(_common.Round((_common.Round(((J0011 - J0014) * 8) / 10, 0, enmRoundType.ROUND_DOWN) + J0016) / (J0011 - J0014), 8, enmRoundType.ROUND_OFF) * J0018, 0, enmRoundType.ROUND_DOWN)
                    End If
                    Dim J0018_2 As Decimal = _common.Round(J0012 * J0017, 0, enmRoundType.ROUND_DOWN)
                    ' The rate is looked up for the row's year with 区分コード 13 and rounded to 8
                    ' places.
                    Dim J0019_s As Decimal = _common.Round(Refer2("基礎率", "率", "年度 = '" & gﾈﾝﾄﾞtmp & "' And 区分コード = 13", ""), 8, enmRoundType.ROUND_OFF)
                    ' With J0018 = 98 and a rate of 0.05: 98 × 0.8 = 78.4 gives 78, and 98 × 0.05
                    ' = 4.9 gives 4. Each part is rounded down separately, so the sum is 82.
                    Dim J0019_1 As Decimal = _common.Round(J0018 * 8 / 10, 0, enmRoundType.ROUND_DOWN) + _common.Round(J0018 * J0019_s, 0, enmRoundType.ROUND_DOWN)
                    ' DIV is compared against string bounds: "01" to "09" takes J0019_1, "10" to
                    ' "18" takes J0018_1, and every other DIV takes J0018_2.
                    Dim J0019 As Decimal = If(dataReader.Item("tb1_DIV") >= "01" And dataReader.Item("tb1_DIV") <= "09", J0019_1, If(dataReader.Item("tb1_DIV") >= "10" And dataReader.Item("tb1_DIV") <= "18", J0018_1, J0018_2))
                    sSQL = "UPDATE JISY09F41 SET "
                    ' J0001 to J0004 and J0010 are copied as text from JISY08F41. Single quotes
                    ' are doubled so each value stays inside its SQL string literal.
                    sSQL += " J0001 =  '" & (Refer("JISY08F41", "J0001", "NENDO = '" & dataReader.Item("tb1_NENDO") & "'" & " And " _
                                                     & "TCD" & " = " & dataReader.Item("tb1_TCD") & " And " _
                                                     & "HCD" & " = " & dataReader.Item("tb1_HCD") & " And " _
                                                     & "DIV" & " = " & dataReader.Item("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    sSQL += ",J0002 =  '" & (Refer("JISY08F41", "J0002", "NENDO = '" & dataReader.Item("tb1_NENDO") & "'" & " And " _
                                                     & "TCD" & " = " & dataReader.Item("tb1_TCD") & " And " _
                                                     & "HCD" & " = " & dataReader.Item("tb1_HCD") & " And " _
                                                     & "DIV" & " = " & dataReader.Item("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    sSQL += ",J0003 =  '" & (Refer("JISY08F41", "J0003", "NENDO = '" & dataReader.Item("tb1_NENDO") & "'" & " And " _
                                                     & "TCD" & " = " & dataReader.Item("tb1_TCD") & " And " _
                                                     & "HCD" & " = " & dataReader.Item("tb1_HCD") & " And " _
                                                     & "DIV" & " = " & dataReader.Item("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    sSQL += ",J0004 =  '" & (Refer("JISY08F41", "J0004", "NENDO = '" & dataReader.Item("tb1_NENDO") & "'" & " And " _
                                                     & "TCD" & " = " & dataReader.Item("tb1_TCD") & " And " _
                                                     & "HCD" & " = " & dataReader.Item("tb1_HCD") & " And " _
                                                     & "DIV" & " = " & dataReader.Item("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    sSQL += ",J0010 =  '" & (Refer("JISY08F41", "J0010", "NENDO = '" & dataReader.Item("tb1_NENDO") & "'" & " And " _
                                                     & "TCD" & " = " & dataReader.Item("tb1_TCD") & " And " _
                                                     & "HCD" & " = " & dataReader.Item("tb1_HCD") & " And " _
                                                     & "DIV" & " = " & dataReader.Item("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    ' J0013 is recomputed from the values just read instead of being copied.
                    sSQL += ",J0013 =  " & J0011 - J0012 - J0014 - J0015
                    sSQL += ",J0017 =  " & J0017
                    sSQL += ",J0018 =  " & J0018
                    sSQL += ",J0019 =  " & J0019
                    ' PKSEQ limits each UPDATE to the single row currently being read.
                    sSQL += " where PKSEQ = " & dataReader.Item("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(sSQL)

                End While
            End If
            ' Set after the loop, so the result is also True when no rows matched. Any failure
            ' leaves through the Catch block instead.
            J0804F更1 = True
            Exit Function
        Catch ex As Exception
            ' Rethrows with the function name prefixed to the message and keeps the original
            ' exception as the inner exception.
            Throw New Exception("J0804F更1 " & ex.Message, ex)
        Finally
            ' Runs on success, early exit and exception alike, so the reader is always released.
            If dataReader IsNot Nothing Then dataReader.Dispose()
        End Try
    End Function

#End Region


End Class
