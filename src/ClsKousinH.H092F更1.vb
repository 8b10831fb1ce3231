Imports System.Data.SqlClient
Imports System.Data.Odbc

Partial Public Class ClsKousinH
    '抽出項目

    '■■■■■ H092F更新 ■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■
    Public Function H092F更1(ByVal gikbn1 As Integer) As Boolean
        ' The reader is declared outside the Try so that the Finally block can dispose it even
        ' when ExecuteSql2 or a later update throws.
        Dim OdbcDataReader As OdbcDataReader = Nothing
        ' returnCode stays False until the whole loop has finished, and a failure rethrows instead
        ' of returning, so callers get either True or an exception.
        Dim returnCode As Boolean = False
        Dim query As String = ""

        ' These amounts are overwritten from each row in turn, so no value carries over from one
        ' record to the next.
        Dim r保料額 As Decimal
        Dim r保料額補 As Decimal
        Dim r審料額 As Decimal
        Dim r審料額補 As Decimal
        Dim r率 As Decimal
        ' rSyohin holds the H0017 factor from HENY09F21 for the row's key. It scales both rHoken
        ' and rgaku2.
        Dim rSyohin As Decimal
        Dim rHoken As Decimal
        Dim rRitu As Decimal
        Dim rgaku1 As Decimal
        Dim rgaku2 As Decimal
        Dim rgaku3 As Decimal
        Dim rgaku As Decimal
        '決算データから更新--------------------------------------------------------

        
        query = "select "
        ' Every column is aliased with a tb1_ prefix, and the reader lookups below use those
        ' aliases, so renaming an alias here means changing the matching reader calls as well.
        query += " tb1.PKSEQ as tb1_PKSEQ"
        query += ",tb1.NENDO as tb1_NENDO"
        query += ",tb1.TUKI as tb1_TUKI"
        query += ",tb1.TCD as tb1_TCD"
        query += ",tb1.HCD as tb1_HCD"
        query += ",tb1.DIV as tb1_DIV"
        query += ",tb1.CHKKEY as tb1_CHKKEY"
        query += ",tb1.H0001 as tb1_H0001"
        query += ",tb1.H0002 as tb1_H0002"
        query += ",tb1.H0003 as tb1_H0003"
        query += ",tb1.H0004 as tb1_H0004"
        query += ",tb1.H0010 as tb1_H0010"
        query += ",tb1.H0011 as tb1_H0011"
        query += ",tb1.H0012 as tb1_H0012"
        query += ",tb1.H0013 as tb1_H0013"
        query += ",tb1.H0014 as tb1_H0014"
        query += ",tb1.H0015 as tb1_H0015"
        query += ",tb1.H0016 as tb1_H0016"
        query += ",tb1.H0017 as tb1_H0017"
        query += ",tb1.H0018 as tb1_H0018"
        query += ",tb1.H0019 as tb1_H0019"
        query += " from HENY101F21 as tb1"
        ' With gikbn1 = 0 only InsurerNumber is updated, and with gikbn1 = 1 every insurer whose
        ' 保険者マスタ.SEL is 1 is updated. Any other value matches no row. The HCD range of 300 to 887
        ' applies in both cases. FiscalYear is compared as quoted text, while TCD and HCD are
        ' compared as numbers.
        query += "  where tb1.NENDO =  '" & FiscalYear & "' " _
             & " and  tb1.TCD =  " & PrefectureNumber.ToString() & " " _
             & " and  ((tb1.HCD =  " & InsurerNumber.ToString & " " _
             & " and   " & gikbn1.ToString & " = 0) or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " _
             & gikbn1.ToString & "= 1))" _
             & "  and  tb1.HCD between 300 and 887 "
        Try
            'データリーダー取得
            OdbcDataReader = _database.ExecuteSql2(query)

            ' When nothing matches, no update is sent and the function still returns True.
            If OdbcDataReader.HasRows Then
                Do While OdbcDataReader.Read

                        'データリーダーから取得
                        r保料額 = OdbcDataReader("tb1_H0011")
                        ' The columns are converted to Decimal on assignment, so a NULL column
                        ' throws and stops the run. Rows already updated before that point are not
                        ' undone here.
                        r保料額補 = OdbcDataReader("tb1_H0012")
                        r審料額 = OdbcDataReader("tb1_H0014")
                        r審料額補 = OdbcDataReader("tb1_H0015")
                        ' r率 is the H0016 adjustment that is added to eight tenths of the base in
                        ' the rgaku1 ratio.
                        r率 = OdbcDataReader("tb1_H0016")
                        ' The lookup key is built from the current row's own NENDO, TCD, HCD and
                        ' DIV, with NENDO quoted. The factor is rounded to four decimal places.
                        rSyohin = _commonHelper.Round(Refer2("HENY09F21" _
                                      , "H0017", "NENDO = " & "'" & OdbcDataReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdbcDataReader("tb1_TCD") & " And " & "HCD" & " = " & OdbcDataReader("tb1_HCD") & " And " & "DIV" & " = " & OdbcDataReader("tb1_DIV"), ""), 4, enmRoundType.ROUND_OFF)

                        ' Premium minus review fee, times the H0017 factor, rounded to whole
                        ' units. For example, (1000 - 200) * 0.5 gives 400.
                        rHoken = _commonHelper.Round((r保料額 - r審料額) * rSyohin, 0, enmRoundType.ROUND_DOWN)
                        ' When premium equals review fee, this yields 0 instead of dividing by
                        ' zero. For example, with a difference of 800 and r率 60: 640 + 60 = 700,
                        ' 700 / 800 = 0.875, and 0.875 * 400 = 350.
                        rgaku1 = _commonHelper.Round(If(r保料額 - r審料額 <> 0, _commonHelper.Round((_commonHelper.Round((r保料額 - r審料額) * 8 / 10, 0, enmRoundType.ROUND_DOWN) + r率) / (r保料額 - r審料額), 4, enmRoundType.ROUND_DOWN) * rHoken, 0D), 0, enmRoundType.ROUND_DOWN)
                        ' This gives the adjustment amount. For example, r保料額補 of 1000 with
                        ' rSyohin of 0.5 gives 500.
                        rgaku2 = _commonHelper.Round(r保料額補 * rSyohin, 0, enmRoundType.ROUND_DOWN)
                        ' The condition uses only FiscalYear, so every row gets the same rate.
                        rRitu = _commonHelper.Round(Refer2("基礎率", "率", "年度 = '" & FiscalYear & "' And 区分コード = 05", ""), 4, enmRoundType.ROUND_OFF)
                        ' Each part is rounded separately before adding, so the sum can differ
                        ' from rounding the total. For example, rHoken 400 and rRitu 0.1 give 320
                        ' + 40 = 360.
                        rgaku3 = _commonHelper.Round(rHoken * 8 / 10, 0, enmRoundType.ROUND_DOWN) + _commonHelper.Round(rHoken * rRitu, 0, enmRoundType.ROUND_DOWN)

                ' DIV 31 to 60 takes the adjustment amount, 16 to 30 the ratio-scaled amount, and
                ' any other value the base-rate amount.
                If OdbcDataReader("tb1_DIV") >= "31" And OdbcDataReader("tb1_DIV") <= "60" Then
                        rgaku = rgaku2
                    ElseIf OdbcDataReader("tb1_DIV") >= "16" And OdbcDataReader("tb1_DIV") <= "30" Then
                        rgaku = rgaku1
                    Else
                        ' Rows outside both DIV ranges take rgaku3, which is eight tenths of
                        ' rHoken plus rHoken times the 基礎率 rate.
                        rgaku = rgaku3
                    End If

                    '更新編集
                    query = "UPDATE HENY101F21 SET "
                    ' Reference values are copied from HENY09F21 by the same NENDO, TCD, HCD and
                    ' DIV key.
                    query += " H0001 =  " & "'" & SqlText(Refer("HENY09F21", "H0001", "NENDO = " & "'" & OdbcDataReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdbcDataReader("tb1_TCD") & " And " & "HCD" & " = " & OdbcDataReader("tb1_HCD") & " And " & "DIV" & " = " & OdbcDataReader("tb1_DIV"), "")) & "'"
                    ' Each copied column runs its own Refer lookup with the same key, so one
                    ' update costs five separate reads of HENY09F21.
                    query += ",H0002 =  " & "'" & SqlText(Refer("HENY09F21", "H0002", "NENDO = " & "'" & OdbcDataReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdbcDataReader("tb1_TCD") & " And " & "HCD" & " = " & OdbcDataReader("tb1_HCD") & " And " & "DIV" & " = " & OdbcDataReader("tb1_DIV"), "")) & "'"
                    query += ",H0003 =  " & "'" & SqlText(Refer("HENY09F21", "H0003", "NENDO = " & "'" & OdbcDataReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdbcDataReader("tb1_TCD") & " And " & "HCD" & " = " & OdbcDataReader("tb1_HCD") & " And " & "DIV" & " = " & OdbcDataReader("tb1_DIV"), "")) & "'"
                        query += ",H0004 =  " & "'" & SqlText(Refer("HENY09F21", "H0004", "NENDO = " & "'" & OdbcDataReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdbcDataReader("tb1_TCD") & " And " & "HCD" & " = " & OdbcDataReader("tb1_HCD") & " And " & "DIV" & " = " & OdbcDataReader("tb1_DIV"), "")) & "'"

                        query += ",H0010 =  " & "'" & SqlText(Refer("HENY09F21", "H0010", "NENDO = " & "'" & OdbcDataReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdbcDataReader("tb1_TCD") & " And " & "HCD" & " = " & OdbcDataReader("tb1_HCD") & " And " & "DIV" & " = " & OdbcDataReader("tb1_DIV"), "")) & "'"
                    ' Net amount. For example, 1000 - 50 - 200 - 30 gives 720.
                    query += ",H0013 =  " & (r保料額 - r保料額補 - r審料額 - r審料額補)
                        ' rSyohin and rHoken are already rounded the same way, so these calls
                        ' leave the values unchanged.
                        query += ",H0017 =  " & _commonHelper.Round(rSyohin, 4, enmRoundType.ROUND_OFF)
                        query += ",H0018 =  " & _commonHelper.Round(rHoken, 0, enmRoundType.ROUND_DOWN)
                        ' H0019 receives whichever of rgaku1, rgaku2 or rgaku3 the DIV test chose.
                        ' The other two are computed but discarded.
                        query += ",H0019 =  " & rgaku
                        ' PKSEQ ties the update to exactly the row currently being read.
                        query += " where PKSEQ = " & OdbcDataReader("tb1_PKSEQ") & ";"


                    ' Each row's update is sent while the reader is still open, one statement per
                    ' row. A failure part-way through leaves the earlier rows already changed.
                    _database.ExecuteSql(query)


                Loop
            End If

            returnCode = True
        Catch ex As Exception
            ' Keeps the original exception as the inner exception and prefixes the method name.
            Throw New Exception("H092F更1 " + ex.Message, ex)
        Finally
            If OdbcDataReader IsNot Nothing Then
                ' Dispose runs on both the success path and the failure path.
                OdbcDataReader.Dispose()
            End If
        End Try

        ' The only way to reach this line with True is through the completed loop. Every failure
        ' leaves through the rethrow in the Catch instead.
        Return returnCode
    End Function

End Class
