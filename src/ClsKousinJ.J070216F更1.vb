' Recomputes and stores derived amounts on the 7216 rows of JISY08KF721 for one fiscal year and
' prefecture. J070216F更1 reads the matching rows. For each row it fetches the J0017 factor and the
' J0001–J0004 and J0010 values from JISY08F221 by year, prefecture, insurer and DIV, and a rate
' from 基礎率. It then issues one UPDATE per row, keyed on PKSEQ. The selection uses the class's
' FiscalYear, PrefectureNumber and InsurerNumber, so these must be set before the call.
Option Explicit On

Imports System.Data.Odbc

Partial Public Class ClsKousinJ

#Region "手当"
    ''' <summary>
    ''' gikbn1 = 0 limits the run to the InsurerNumber insurer, and gikbn1 = 1 takes every insurer
    ''' whose 保険者マスタ SEL is 1. Any other value matches no rows, so the function returns True without
    ''' updating anything.
    ''' </summary>
    Public Function J070216F更1(gikbn1 As Integer) As Boolean
        Dim dtrK1 As OdbcDataReader = Nothing
        J070216F更1 = False

        Dim pSQL As String = "select "

        ' ***個別データ列セット***
        pSQL += " tb1.PKSEQ as tb1_PKSEQ"
        pSQL += ",tb1.NENDO as tb1_NENDO"
        pSQL += ",tb1.TUKI as tb1_TUKI"
        pSQL += ",tb1.TCD as tb1_TCD"
        pSQL += ",tb1.HCD as tb1_HCD"
        pSQL += ",tb1.DIV as tb1_DIV"
        pSQL += ",tb1.KBN as tb1_KBN"
        pSQL += ",tb1.CHKKEY as tb1_CHKKEY"
        pSQL += ",tb1.J0001 as tb1_J0001"
        pSQL += ",tb1.J0002 as tb1_J0002"
        pSQL += ",tb1.J0003 as tb1_J0003"
        pSQL += ",tb1.J0004 as tb1_J0004"

        pSQL += ",tb1.J0010 as tb1_J0010"
        pSQL += ",tb1.J0011 as tb1_J0011"
        pSQL += ",tb1.J0012 as tb1_J0012"
        pSQL += ",tb1.J0013 as tb1_J0013"
        pSQL += ",tb1.J0014 as tb1_J0014"
        pSQL += ",tb1.J0015 as tb1_J0015"
        pSQL += ",tb1.J0016 as tb1_J0016"
        pSQL += ",tb1.J0017 as tb1_J0017"
        pSQL += ",tb1.J0018 as tb1_J0018"
        pSQL += ",tb1.J0019 as tb1_J0019"

        ' 共通できる条件を前段で設定
        pSQL += " from JISY08KF721 as tb1"
        ' Both gikbn1 branches still require HCD 300–887 and KBN '7216'; the values are
        ' concatenated directly into the SQL text.
        pSQL += "  where tb1.NENDO =  '" & FiscalYear & "' " _
             & " and  tb1.TCD =  " & PrefectureNumber.ToString & "  and " _
             & " ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0)" _
             & " or ( (select SEL from 保険者マスタ where" _
             & "  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1 " _
             & " and   " & gikbn1.ToString & "= 1)) " _
             & " and  tb1.HCD between 300 and 887" _
             & "  and  tb1.KBN = '7216' "

        Try

            dtrK1 = _database.ExecuteSql2(pSQL)

            ' With no matching rows the loop is skipped and the result is still True.
            If dtrK1.HasRows = True Then
                Dim aaaa As String
                While dtrK1.Read()

                    '更新処理 共通
                    Dim J0011_D As Decimal
                    Dim J0012_D2 As Decimal
                    Dim J0014 As Decimal

                    Dim J0010_D As Decimal
                    Dim KDATE As Date

                    Dim J0016 As Decimal
                    Dim J0017 As Decimal

                    Dim J0090A As Decimal
                    Dim J0091A As Decimal
                    Dim J0095 As Decimal
                    Dim J0095A As Decimal

                    KDATE = dtrK1("tb1_NENDO")

                    J0011_D = dtrK1("tb1_J0011")
                    J0012_D2 = dtrK1("tb1_J0012")
                    J0014 = dtrK1("tb1_J0014")
                    ' J0010_D is loaded from the J0015 column and is used only in the J0013
                    ' difference.
                    J0010_D = dtrK1("tb1_J0015")
                    J0016 = dtrK1("tb1_J0016")
                    ' J0017 comes from the JISY08F221 row with the same NENDO, TCD, HCD and DIV;
                    ' it scales both J0090A and J0091B.
                    J0017 = Refer2("JISY08F221", "J0017", "NENDO = " & "'" & dtrK1("tb1_NENDO") & "'" _
                                               & " And " & "TCD" & " = " & dtrK1("tb1_TCD") _
                                  & " And " & "HCD" & " = " & dtrK1("tb1_HCD") _
                                  & " And " & "DIV" & " = " & dtrK1("tb1_DIV"), "")

                    ' Example: J0011 1000, J0014 200 and J0017 0.5 give (1000 - 200) * 0.5 = 400.
                    J0090A = _common.Round(((J0011_D - J0014) * J0017), 0, enmRoundType.ROUND_DOWN)

                    ' Rate for the year under 区分コード 13; it adds a second, separately rounded term
                    ' to J0095.
                    J0091A = Refer2("基礎率", "率",
                                     "年度 = '" & KDATE & "' And " &
                                     "区分コード = 13", "")

                    ' Each term is rounded before adding, e.g. J0090A 400 and a rate of 0.1 give
                    ' 320 + 40 = 360.
                    J0095 = _common.Round(J0090A * 8 / 10, 0, enmRoundType.ROUND_DOWN) + _common.Round((J0090A * J0091A), 0, enmRoundType.ROUND_DOWN)
                    ' Ratio of 80% of the J0011 - J0014 base plus J0016, over the base, rounded to
                    ' 8 places and applied to J0090A; a zero base yields 0 instead of dividing by
                    ' zero. Example: base 800 and J0016 40 give (640 + 40) / 800 = 0.85, times 400
                    ' = 340.
                    J0095A = _common.Round(If((J0011_D - J0014) = 0, 0D,
                                              _common.Round((_common.Round((J0011_D - J0014) * 8 / 10, 0, enmRoundType.ROUND_DOWN) + J0016) / (J0011_D - J0014), 8, enmRoundType.ROUND_OFF) * J0090A), 0, enmRoundType.ROUND_DOWN)

                    Dim J0091B As Decimal

                    ' Amount for DIVs outside both ranges, based on J0012 rather than the J0011 -
                    ' J0014 base.
                    J0091B = _common.Round((J0012_D2 * J0017), 0, enmRoundType.ROUND_DOWN)

                    Dim J0090 As Decimal

                    ' DIV 01–15 stores J0095, DIV 16–30 stores J0095A, and any other DIV stores
                    ' J0091B.
                    J0090 = If(dtrK1("tb1_DIV") >= "01" And dtrK1("tb1_DIV") <= "15", J0095,
                               If(dtrK1("tb1_DIV") >= "16" And dtrK1("tb1_DIV") <= "30", J0095A, J0091B))

                    'データセット
                    aaaa = "UPDATE JISY08KF721 SET "
                    ' J0001–J0004 and J0010 are copied as quoted text from the matching JISY08F221
                    ' row, passed through SqlText before being embedded.
                    aaaa += " J0001 =  '" & SqlText(Refer("JISY08F221", "J0001", "NENDO = " & "'" & dtrK1("tb1_NENDO") & "'" _
                                  & " And " & "TCD" & " = " & dtrK1("tb1_TCD") _
                                  & " And " & "HCD" & " = " & dtrK1("tb1_HCD") _
                                  & " And " & "DIV" & " = " & dtrK1("tb1_DIV"), "")) & "'"
                    aaaa += ",J0002 =  '" & SqlText(Refer("JISY08F221", "J0002", "NENDO = " & "'" & dtrK1("tb1_NENDO") & "'" _
                                  & " And " & "TCD" & " = " & dtrK1("tb1_TCD") _
                                  & " And " & "HCD" & " = " & dtrK1("tb1_HCD") _
                                  & " And " & "DIV" & " = " & dtrK1("tb1_DIV"), "")) & "'"
                    aaaa += ",J0003 =  '" & SqlText(Refer("JISY08F221", "J0003", "NENDO = " & "'" & dtrK1("tb1_NENDO") & "'" _
                                  & " And " & "TCD" & " = " & dtrK1("tb1_TCD") _
                                  & " And " & "HCD" & " = " & dtrK1("tb1_HCD") _
                                  & " And " & "DIV" & " = " & dtrK1("tb1_DIV"), "")) & "'"
                    aaaa += ",J0004 =  '" & SqlText(Refer("JISY08F221", "J0004", "NENDO = " & "'" & dtrK1("tb1_NENDO") & "'" _
                                  & " And " & "TCD" & " = " & dtrK1("tb1_TCD") _
                                  & " And " & "HCD" & " = " & dtrK1("tb1_HCD") _
                                  & " And " & "DIV" & " = " & dtrK1("tb1_DIV"), "")) & "'"
                    aaaa += ",J0010 =  '" & SqlText(Refer("JISY08F221", "J0010", "NENDO = " & "'" & dtrK1("tb1_NENDO") & "'" _
                                  & " And " & "TCD" & " = " & dtrK1("tb1_TCD") _
                                  & " And " & "HCD" & " = " & dtrK1("tb1_HCD") _
                                  & " And " & "DIV" & " = " & dtrK1("tb1_DIV"), "")) & "'"
                    ' J0013 is J0011 minus J0012, J0014 and the J0015 value, e.g. 1000 - 100 - 200
                    ' - 50 = 650.
                    aaaa += ",J0013 =  " & J0011_D - J0012_D2 - J0014 - J0010_D
                    aaaa += ",J0017 =  " & J0017
                    aaaa += ",J0018 =  " & J0090A
                    aaaa += ",J0019 =  " & J0090

                    ' Each row is updated individually by its PKSEQ while the reader is still
                    ' open.
                    aaaa += " where PKSEQ = " & dtrK1("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(aaaa)
                End While
            End If

            J070216F更1 = True

        Catch ex As Exception

            ' Prefixes the method name to the message and keeps the original exception as the
            ' inner exception.
            Throw New Exception("J070216F更1 " & ex.Message, ex)

        Finally
            ' Runs on both success and failure, so the reader is released even if an UPDATE
            ' throws.
            If dtrK1 IsNot Nothing Then
                dtrK1.Dispose()
            End If
        End Try
    End Function

#End Region

End Class
