' Recomputes derived amounts for each selected JISY08F31D row and writes them back to that row.
' Each row's rate J0017 and the descriptive fields come from the JISY08F111 row with the same
' NENDO, TCD, HCD and DIV. A rate from 基礎率 for the row's year also feeds the calculation. Rows are
' read through one reader and updated one by one by PKSEQ.
Option Strict Off
Option Explicit On
Imports System.Data.Odbc
Partial Public Class ClsKousinJ

    ''' <summary>
    ''' gikbn1 picks the row filter: 0 keeps only the current InsurerNumber, and 1 keeps every
    ''' insurer whose 保険者マスタ SEL is 1. Returns True when every row has been processed, including
    ''' when none match.
    ''' </summary>
    Public Function J07034F更1(gikbn1 As Integer) As Boolean
        Dim dr As OdbcDataReader = Nothing
        Dim sql As String = Nothing
        J07034F更1 = False

        sql = "select "
        sql = sql & " tb1.PKSEQ as tb1_PKSEQ"
        sql = sql & ",tb1.NENDO as tb1_NENDO"
        sql = sql & ",tb1.TUKI as tb1_TUKI"
        sql = sql & ",tb1.TCD as tb1_TCD"
        sql = sql & ",tb1.HCD as tb1_HCD"
        sql = sql & ",tb1.DIV as tb1_DIV"
        sql = sql & ",tb1.CHKKEY as tb1_CHKKEY"
        sql = sql & ",tb1.J0001 as tb1_J0001"
        sql = sql & ",tb1.J0002 as tb1_J0002"
        sql = sql & ",tb1.J0003 as tb1_J0003"
        sql = sql & ",tb1.J0004 as tb1_J0004"
        sql = sql & ",tb1.J0010 as tb1_J0010"
        sql = sql & ",tb1.J0011 as tb1_J0011"
        sql = sql & ",tb1.J0012 as tb1_J0012"
        sql = sql & ",tb1.J0013 as tb1_J0013"
        sql = sql & ",tb1.J0014 as tb1_J0014"
        sql = sql & ",tb1.J0015 as tb1_J0015"
        sql = sql & ",tb1.J0016 as tb1_J0016"
        sql = sql & ",tb1.J0017 as tb1_J0017"
        sql = sql & ",tb1.J0018 as tb1_J0018"
        sql = sql & ",tb1.J0019 as tb1_J0019"
        sql = sql & " from JISY08F31D as tb1"
        ' Both gikbn1 branches also need NENDO = FiscalYear, TCD = PrefectureNumber and HCD from 1
        ' to 299. A gikbn1 other than 0 or 1 satisfies neither branch, so no row is selected.
        sql = sql & "  where tb1.NENDO = " & " '" & FiscalYear & "' " & " and " _
             & " tb1.TCD = " & " " & PrefectureNumber.ToString & " " & " and " _
             & " ((tb1.HCD = " & " " & InsurerNumber.ToString & " " & " and  " & gikbn1.ToString & " = 0) or ( " _
             & "(select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1 " _
             & " and  " & gikbn1.ToString & "= 1)) " _
                    & " and " _
                & " tb1.HCD between 001 and 299 "
        Try
            ' The reader is assigned before any row is read so that Finally can dispose it even if
            ' a later step throws.
            dr = CType(_database.ExecuteSql2(sql), OdbcDataReader)

            '-------------------------------------------------
            'データがあるだけ回す
            '-------------------------------------------------
            If dr.HasRows = True Then
                Do While dr.Read = True

                    Dim DB_NENDO As Date = dr("tb1_NENDO")
                    Dim DB_J0011 As Decimal = dr("tb1_J0011")
                    Dim DB_J0012 As Decimal = dr("tb1_J0012")
                    Dim DB_J0014 As Decimal = dr("tb1_J0014")
                    Dim DB_J0015 As Decimal = dr("tb1_J0015")
                    Dim DB_J0016 As Decimal = dr("tb1_J0016")
                    Dim y_J0017 As Decimal
                    ' The rate is looked up by the row's full key (NENDO, TCD, HCD, DIV) and is
                    ' reused both for the calculations and for the J0017 written back.
                    y_J0017 = Refer2("JISY08F111", "J0017", "NENDO = '" & dr("tb1_NENDO") & "' And " _
                                                          & "TCD" & " = " & dr("tb1_TCD") & " And " _
                                                          & "HCD" & " = " & dr("tb1_HCD") & " And " _
                                                          & "DIV" & " = " & dr("tb1_DIV"), "")


                    '率をとる
                    Dim wRitu As Decimal
                    ' The same rate is read again for every row, keyed by that row's year.
                    wRitu = Refer2("基礎率", "率", "年度 = '" & DB_NENDO & "' And " _
                                                  & "区分コード" & " = " & "09", "")
                    Dim J0019 As Decimal = 0

                    Dim J0014 As Decimal
                    ' Example: DB_J0011 1000, DB_J0014 200 and rate 0.5 give (1000-200)*0.5 = 400,
                    ' rounded down. Each amount goes through a grouped format string and is then
                    ' converted back to Decimal.
                    J0014 = CType(String.Format("{0:###,###,###,##0}", _common.Round((DB_J0011 - DB_J0014) * y_J0017, 0, enmRoundType.ROUND_DOWN)), Decimal)
                    Dim J0015 As Decimal
                    ' Continuing the example, 400*8/10 gives 320.
                    J0015 = CType(String.Format("{0:###,###,###,##0}", _common.Round((J0014 * 8) / 10, 0, enmRoundType.ROUND_DOWN)), Decimal)

                    Dim J0016 As Decimal
                    ' With wRitu 0.1, 400*0.1 gives 40, so J0012 below becomes 320+40 = 360.
                    J0016 = CType(String.Format("{0:###,###,###,##0}", _common.Round(J0014 * wRitu, 0, enmRoundType.ROUND_DOWN)), Decimal)

                    Dim J0012 As Decimal
                    J0012 = J0015 + J0016

                    Dim J0020 As Decimal
                    ' This uses the stored values rather than the scaled J0014. In the example,
                    ' 800*8/10 = 640, plus DB_J0016.
                    J0020 = CType(String.Format("{0:###,###,###,##0}", _common.Round((DB_J0011 - DB_J0014) * 8 / 10, 0, enmRoundType.ROUND_DOWN) + DB_J0016), Decimal)
                    '遡及率
                    Dim J0018 As Decimal
                    ' A zero base yields a ratio of 0 instead of dividing by zero. Otherwise
                    ' J0020/base is rounded to 8 decimal places with ROUND_OFF. For example,
                    ' 640/800 gives 0.80000000.
                    J0018 = CType(If(DB_J0011 - DB_J0014 = 0, 0, String.Format("{0:###,###,###,##0.00000000}", _common.Round(J0020 / (DB_J0011 - DB_J0014), 8, enmRoundType.ROUND_OFF))), Decimal)
                    '遡及額
                    Dim J0011 As Decimal
                    ' The ratio is applied to the scaled amount: 0.8*400 gives 320.
                    J0011 = CType(String.Format("{0:###,###,###,##0}", _common.Round(J0018 * J0014, 0, enmRoundType.ROUND_DOWN)), Decimal)


                    Dim J0013 As Decimal
                    J0013 = CType(String.Format("{0:###,###,###,##0}", _common.Round(DB_J0012 * y_J0017, 0, enmRoundType.ROUND_DOWN)), Decimal)

                    ' The DIV value chooses which result is stored. DIV 1 to 9 takes J0012, DIV 10
                    ' to 18 takes J0011, and any other DIV takes J0013. The computed J0011 and
                    ' J0013 are used only for this choice.
                    J0019 = If(dr("tb1_DIV") >= 1 And dr("tb1_DIV") <= 9, J0012, If(dr("tb1_DIV") >= 10 And dr("tb1_DIV") <= 18, J0011, J0013))

                    Dim sql1 As String
                    sql1 = "UPDATE JISY08F31D SET "
                    ' J0001 to J0004 and J0010 are copied as text from the JISY08F111 row with the
                    ' same key. Single quotes are doubled so the values stay inside SQL string
                    ' literals.
                    sql1 = sql1 & " J0001 = " & " " _
                         & "'" & (Refer("JISY08F111", "J0001", "NENDO = '" & dr("tb1_NENDO") & "' And " _
                                                              & "TCD" & " = " & dr("tb1_TCD") & " And " _
                                                              & "HCD" & " = " & dr("tb1_HCD") & " And " _
                                                              & "DIV" & " = " & dr("tb1_DIV"), "") & "").Replace("'", "''") & "'" _
                         & ",J0002 = " & " " _
                         & "'" & (Refer("JISY08F111", "J0002", "NENDO = '" & dr("tb1_NENDO") & "' And " _
                                                              & "TCD" & " = " & dr("tb1_TCD") & " And " _
                                                              & "HCD" & " = " & dr("tb1_HCD") & " And " _
                                                              & "DIV" & " = " & dr("tb1_DIV"), "") & "").Replace("'", "''") & "'" _
                         & ",J0003 = " & " " _
                         & "'" & (Refer("JISY08F111", "J0003", "NENDO = '" & dr("tb1_NENDO") & "' And " _
                                                              & "TCD" & " = " & dr("tb1_TCD") & " And " _
                                                              & "HCD" & " = " & dr("tb1_HCD") & " And " _
                                                              & "DIV" & " = " & dr("tb1_DIV"), "") & "").Replace("'", "''") & "'" _
                         & ",J0004 = " & " " _
                         & "'" & (Refer("JISY08F111", "J0004", "NENDO = '" & dr("tb1_NENDO") & "' And " _
                                                              & "TCD" & " = " & dr("tb1_TCD") & " And " _
                                                              & "HCD" & " = " & dr("tb1_HCD") & " And " _
                                                              & "DIV" & " = " & dr("tb1_DIV"), "") & "").Replace("'", "''") & "'" _
                         & ",J0010 = " & " " _
                         & "'" & (Refer("JISY08F111", "J0010", "NENDO = '" & dr("tb1_NENDO") & "' And " _
                                                              & "TCD" & " = " & dr("tb1_TCD") & " And " _
                                                              & "HCD" & " = " & dr("tb1_HCD") & " And " _
                                                              & "DIV" & " = " & dr("tb1_DIV"), "") & "").Replace("'", "''") & "'" _
                         & ",J0013 = " & " " _
                         & DB_J0011 - DB_J0012 - DB_J0014 - DB_J0015
                    ' J0013 above is taken from the stored values, not from the J0013 computed
                    ' earlier. J0018 receives the scaled amount J0014, not the ratio.
                    sql1 = sql1 & ",J0017 = " & " " & y_J0017 _
                                & ",J0018 = " & " " & J0014 _
                                & ",J0019 = " & " " & J0019
                    ' PKSEQ limits each update to exactly the row just read.
                    sql1 += " where PKSEQ = " & dr("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(sql1)
                Loop
            End If
            '-------------------------------------------------

            J07034F更1 = True
            ' Exit Function still runs Finally, so the reader is disposed on success as well.
            Exit Function

        Catch ex As Exception
            ' The method name is prefixed to the message, and the original exception is kept as
            ' the inner exception.
            Throw New Exception("J07034F更1 " & ex.Message, ex)
        Finally
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try

    End Function
End Class
