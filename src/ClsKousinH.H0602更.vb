' Recomputes derived figures for each HENY072 row of the current fiscal year and prefecture and
' writes them back one row at a time. A data reader walks the selected rows. For each row two
' rates are fetched from HENY071, new values are derived from the row's own inputs and those
' rates, and one UPDATE is sent, keyed on PKSEQ. FiscalYear, PrefectureNumber, InsurerNumber,
' _database and _commonHelper are class members that are read throughout the run.
Imports System.Data.Odbc
Imports KLCommon
Imports KLCommonWithOdbc

Partial Public Class ClsKousinH
#Region "H0602_更新処理"
    ''' <summary>
    ''' Returns True once every matched row has been updated. Any failure is rethrown with the
    ''' method name added, not returned as False.
    ''' </summary>
    Public Function H0602更(gikbn1 As Integer) As Boolean
        Dim cnt As Odbc.OdbcDataReader = Nothing
        H0602更 = False
        ' 02.assy
        Dim sql As String = "select "
        ' Each column is aliased with a tb1_ prefix, and the loop reads values by those alias
        ' names, so renaming an alias here needs the matching change in the reads.
        sql &= " tb1.PKSEQ as tb1_PKSEQ"
        sql &= ",tb1.NENDO as tb1_NENDO"
        sql &= ",tb1.TUKI as tb1_TUKI"
        sql &= ",tb1.TCD as tb1_TCD"
        sql &= ",tb1.HCD as tb1_HCD"
        sql &= ",tb1.DIV as tb1_DIV"
        sql &= ",tb1.CHKKEY as tb1_CHKKEY"
        sql &= ",tb1.H0051 as tb1_H0051"
        sql &= ",tb1.H0052 as tb1_H0052"
        sql &= ",tb1.H0053 as tb1_H0053"
        sql &= ",tb1.H0061 as tb1_H0061"
        sql &= ",tb1.H0071 as tb1_H0071"
        sql &= ",tb1.H0073 as tb1_H0073"
        sql &= ",tb1.H0074 as tb1_H0074"
        sql &= ",tb1.H0081_A as tb1_H0081_A"
        sql &= ",tb1.H0092 as tb1_H0092"
        sql &= ",tb1.H0102 as tb1_H0102"
        sql &= ",tb1.H0112 as tb1_H0112"
        sql &= ",tb1.H0122 as tb1_H0122"
        sql &= ",tb1.H0134 as tb1_H0134"
        sql &= ",tb1.H0144 as tb1_H0144"
        sql &= ",tb1.H0154 as tb1_H0154"
        sql &= ",tb1.H0164 as tb1_H0164"
        sql &= ",tb1.H0174 as tb1_H0174"
        sql &= ",tb1.H0184 as tb1_H0184"
        sql &= ",tb1.H0192 as tb1_H0192"
        sql &= ",tb1.H0202 as tb1_H0202"
        sql &= ",tb1.H0212 as tb1_H0212"
        sql &= ",tb1.H0222 as tb1_H0222"
        sql &= ",tb1.H0234 as tb1_H0234"
        sql &= ",tb1.H0244 as tb1_H0244"
        sql &= ",tb1.H0254 as tb1_H0254"
        sql &= ",tb1.H0264 as tb1_H0264"
        sql &= ",tb1.H0274 as tb1_H0274"
        sql &= ",tb1.H0284 as tb1_H0284"
        sql &= ",tb1.H0291 as tb1_H0291"
        sql &= ",tb1.H0292 as tb1_H0292"
        sql &= ",tb1.H0293 as tb1_H0293"
        sql &= ",tb1.H0301 as tb1_H0301"
        sql &= ",tb1.H0311 as tb1_H0311"
        sql &= ",tb1.H0313 as tb1_H0313"
        sql &= ",tb1.H0314 as tb1_H0314"
        sql &= ",tb1.H0321 as tb1_H0321"
        sql &= ",tb1.H0331 as tb1_H0331"
        sql &= ",tb1.H0332 as tb1_H0332"
        sql &= ",tb1.H0333 as tb1_H0333"
        sql &= ",tb1.H0334 as tb1_H0334"
        sql &= ",tb1.H0341 as tb1_H0341"
        sql &= ",tb1.H0342 as tb1_H0342"
        sql &= ",tb1.H0343 as tb1_H0343"
        sql &= ",tb1.H0344 as tb1_H0344"
        sql &= ",tb1.H0351 as tb1_H0351"
        sql &= ",tb1.H0352 as tb1_H0352"
        sql &= ",tb1.H0353 as tb1_H0353"
        sql &= ",tb1.H0354 as tb1_H0354"
        sql &= ",tb1.H0372 as tb1_H0372"
        sql &= ",tb1.H0382 as tb1_H0382"
        sql &= " from HENY072 as tb1"
        ' Values are concatenated into the text. gikbn1 becomes a literal: with 0 the first branch
        ' reduces to HCD equal to InsurerNumber, with 1 the second branch keeps rows whose insurer
        ' master SEL is 1, and any other value matches no row. Both branches are also limited to
        ' HCD 300 through 887.
        sql &= " " _
            & " where tb1.NENDO =  '" & FiscalYear & "' " _
            & " and " & " tb1.TCD =  " & PrefectureNumber.ToString & " " _
            & " and " & " ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0) or ( (select SEL from 保険者マスタ where " & " TCD = tb1.TCD " & " and " & " HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1))" _
            & "  and  tb1.HCD between 300 and 887 " _
            & ""

        'gikbn1:0 - 国保の場合(保険者番号＞0)
        'gikbn1：1 - 国保以外も処理する場合(1:国保直営を含む場合）

        Try
            'SQL実行
            cnt = _database.ExecuteSql2(sql)

            ' With no matching rows the loop is skipped and the method still returns True.
            If cnt.HasRows = True Then
                While cnt.Read

                    ' Both rates come from the HENY071 row with the same NENDO, TCD and HCD. They
                    ' are truncated to three decimal places before use in the products below.
                    Dim H0411 = _commonHelper.Round(Refer2("HENY071", "H0041", "NENDO = '" & cnt("tb1_NENDO") & "'" & " And " & "TCD" & " = " & cnt("tb1_TCD") & " And " & "HCD" & " = " & cnt("tb1_HCD") & "", ""), 3, enmRoundType.ROUND_DOWN)
                    Dim H0431 = _commonHelper.Round(Refer2("HENY071", "H0043", "NENDO = '" & cnt("tb1_NENDO") & "'" & " And " & "TCD" & " = " & cnt("tb1_TCD") & " And " & "HCD" & " = " & cnt("tb1_HCD") & "", ""), 3, enmRoundType.ROUND_DOWN)

                    ' Each value is converted to Decimal; a database null here makes the
                    ' conversion throw, which ends the run through the Catch below.
                    Dim H0051 As Decimal = cnt("tb1_H0051")
                    Dim H0052 As Decimal = cnt("tb1_H0052")
                    Dim H0092 As Decimal = cnt("tb1_H0092")
                    Dim H0102 As Decimal = cnt("tb1_H0102")
                    Dim H0112 As Decimal = cnt("tb1_H0112")
                    Dim H0192 As Decimal = cnt("tb1_H0192")
                    Dim H0202 As Decimal = cnt("tb1_H0202")
                    Dim H0212 As Decimal = cnt("tb1_H0212")
                    Dim H0291 As Decimal = cnt("tb1_H0291")
                    Dim H0292 As Decimal = cnt("tb1_H0292")
                    Dim H0331 As Decimal = cnt("tb1_H0331")
                    Dim H0332 As Decimal = cnt("tb1_H0332")
                    Dim H0333 As Decimal = cnt("tb1_H0333")
                    Dim H0334 As Decimal = cnt("tb1_H0334")
                    Dim H0372 As Decimal = cnt("tb1_H0372")
                    Dim H0382 As Decimal = cnt("tb1_H0382")

                    ' Divides H0052 by the number of whole groups of eight in H0051. Below 8 that
                    ' divisor would be 0, so the result is forced to 0. Example: H0051 20 and
                    ' H0052 100 give 2 groups, so H0053 is 50.
                    Dim H0053 = _commonHelper.Round(If(H0051 < 8, 0, H0052 / _commonHelper.Round(H0051 / 8, 0, enmRoundType.ROUND_DOWN)), 0, enmRoundType.ROUND_DOWN)
                    ' Rate H0411 times the count, truncated; H0071 feeds H0061, H0074 and H0081_A
                    ' in the update.
                    Dim H0071 = _commonHelper.Round(H0411 * H0051, 0, enmRoundType.ROUND_DOWN)
                    Dim H0073 = _commonHelper.Round(H0431 * H0053, 0, enmRoundType.ROUND_DOWN)
                    Dim H0074 = _commonHelper.Round(H0071 / 12, 0, enmRoundType.ROUND_DOWN)
                    ' Takes the larger of floor((H0372-H0092)/6) and floor((H0102-H0092)/7), with
                    ' 0 as the lower limit. Example: H0092 100, H0372 160 and H0102 170 give 10
                    ' and 10, so H0122 is 10.
                    Dim H0122 = _commonHelper.Round(If(_commonHelper.Round((H0372 - H0092) / 6, 0, enmRoundType.ROUND_DOWN) > _commonHelper.Round((H0102 - H0092) / 7, 0, enmRoundType.ROUND_DOWN), If(_commonHelper.Round((H0372 - H0092) / 6, 0, enmRoundType.ROUND_DOWN) > 0, _commonHelper.Round((H0372 - H0092) / 6, 0, enmRoundType.ROUND_DOWN), 0), If(_commonHelper.Round((H0102 - H0092) / 7, 0, enmRoundType.ROUND_DOWN) > 0, _commonHelper.Round((H0102 - H0092) / 7, 0, enmRoundType.ROUND_DOWN), 0)), 0, enmRoundType.ROUND_DOWN)

                    ' Four steps start at H0102 plus one step, and only the first is clamped at 0.
                    ' Example: H0102 170 and H0122 10 give 180, 190, 200 and 210, so H0174 is 780.
                    Dim H0134 = If(H0102 + H0122 < 0, 0, H0102 + H0122)
                    Dim H0144 = H0134 + H0122
                    Dim H0154 = H0144 + H0122
                    Dim H0164 = H0154 + H0122

                    Dim H0174 As Decimal = H0134 + H0144 + H0154 + H0164

                    ' Same rule as H0122, applied to the H0192, H0202 and H0382 group; H0234
                    ' through H0274 repeat the stepping above.
                    Dim H0222 = _commonHelper.Round(If(_commonHelper.Round((H0382 - H0192) / 6, 0, enmRoundType.ROUND_DOWN) > _commonHelper.Round((H0202 - H0192) / 7, 0, enmRoundType.ROUND_DOWN), If(_commonHelper.Round((H0382 - H0192) / 6, 0, enmRoundType.ROUND_DOWN) > 0, _commonHelper.Round((H0382 - H0192) / 6, 0, enmRoundType.ROUND_DOWN), 0), If(_commonHelper.Round((H0202 - H0192) / 7, 0, enmRoundType.ROUND_DOWN) > 0, _commonHelper.Round((H0202 - H0192) / 7, 0, enmRoundType.ROUND_DOWN), 0)), 0, enmRoundType.ROUND_DOWN)

                    Dim H0234 = If(H0202 + H0222 < 0, 0, H0202 + H0222)
                    Dim H0244 = H0234 + H0222
                    Dim H0254 = H0244 + H0222
                    Dim H0264 = H0254 + H0222

                    Dim H0274 As Decimal = H0234 + H0244 + H0254 + H0264

                    ' Same chain as H0053 through H0074, applied to H0291 and H0292 with the same
                    ' two rates.
                    Dim H0293 = _commonHelper.Round(If(H0291 < 8, 0, H0292 / _commonHelper.Round(H0291 / 8, 0, enmRoundType.ROUND_DOWN)), 0, enmRoundType.ROUND_DOWN)
                    Dim H0301 = _commonHelper.Round(H0411 * H0291, 0, enmRoundType.ROUND_DOWN)
                    Dim H0313 = _commonHelper.Round(H0431 * H0293, 0, enmRoundType.ROUND_DOWN)
                    Dim H0314 = _commonHelper.Round(H0301 / 12, 0, enmRoundType.ROUND_DOWN)

                    ' Half of each value, truncated, so 15 gives 7. Each half is added back onto
                    ' its source for H0351 to H0354.
                    Dim H0341 = _commonHelper.Round(H0331 * 4 / 8, 0, enmRoundType.ROUND_DOWN)
                    Dim H0342 = _commonHelper.Round(H0332 * 4 / 8, 0, enmRoundType.ROUND_DOWN)
                    Dim H0343 = _commonHelper.Round(H0333 * 4 / 8, 0, enmRoundType.ROUND_DOWN)
                    Dim H0344 = _commonHelper.Round(H0334 * 4 / 8, 0, enmRoundType.ROUND_DOWN)

                    ' Reuses sql for the per-row UPDATE; values are written as text built from the
                    ' Decimal results.
                    sql = "UPDATE HENY072 SET "

                    sql &= " H0053 =  " & _commonHelper.Round(H0053, 0, enmRoundType.ROUND_DOWN)
                    ' H0061 stores the difference between the computed H0071 and the row's H0051,
                    ' not a rounded value.
                    sql &= ",H0061 =  " & H0071 - H0051
                    sql &= ",H0071 =  " & _commonHelper.Round(H0071, 0, enmRoundType.ROUND_DOWN)
                    sql &= ",H0073 =  " & _commonHelper.Round(H0073, 0, enmRoundType.ROUND_DOWN)
                    ' The H0074 column receives the product of the local H0073 and H0074, while
                    ' the monthly H0071/12 itself goes to H0081_A.
                    sql &= ",H0074 =  " & _commonHelper.Round(H0073 * H0074, 0, enmRoundType.ROUND_DOWN)
                    sql &= ",H0081_A =  " & _commonHelper.Round(H0071 / 12, 0, enmRoundType.ROUND_DOWN)
                    sql &= ",H0122 =  " & _commonHelper.Round(H0122, 0, enmRoundType.ROUND_DOWN)
                    sql &= ",H0134 =  " & H0134
                    sql &= ",H0144 =  " & H0144
                    sql &= ",H0154 =  " & H0154
                    sql &= ",H0164 =  " & H0164
                    sql &= ",H0174 =  " & H0174
                    ' The total is clamped at 0 before writing, and H0284 below is clamped the
                    ' same way.
                    sql &= ",H0184 =  " & If(H0112 + H0174 < 0, 0, H0112 + H0174)

                    sql &= ",H0222 =  " & _commonHelper.Round(H0222, 0, enmRoundType.ROUND_DOWN)
                    sql &= ",H0234 =  " & H0234
                    sql &= ",H0244 =  " & H0244
                    sql &= ",H0254 =  " & H0254
                    sql &= ",H0264 =  " & H0264
                    sql &= ",H0274 =  " & H0274
                    sql &= ",H0284 =  " & If(H0212 + H0274 < 0, 0, H0212 + H0274)

                    sql &= ",H0293 =  " & _commonHelper.Round(H0293, 0, enmRoundType.ROUND_DOWN)
                    ' The H0301 column gets the difference from H0291, and H0311 gets the computed
                    ' H0301 itself. H0314 and H0321 then follow the same split as H0074 and
                    ' H0081_A.
                    sql &= ",H0301 =  " & H0301 - H0291
                    sql &= ",H0311 =  " & _commonHelper.Round(H0301, 0, enmRoundType.ROUND_DOWN)
                    sql &= ",H0313 =  " & _commonHelper.Round(H0313, 0, enmRoundType.ROUND_DOWN)
                    sql &= ",H0314 =  " & _commonHelper.Round(H0313 * H0314, 0, enmRoundType.ROUND_DOWN)
                    sql &= ",H0321 =  " & _commonHelper.Round(H0314, 0, enmRoundType.ROUND_DOWN)
                    sql &= ",H0341 =  " & _commonHelper.Round(H0341, 0, enmRoundType.ROUND_DOWN)
                    sql &= ",H0342 =  " & _commonHelper.Round(H0342, 0, enmRoundType.ROUND_DOWN)
                    sql &= ",H0343 =  " & _commonHelper.Round(H0343, 0, enmRoundType.ROUND_DOWN)
                    sql &= ",H0344 =  " & _commonHelper.Round(H0344, 0, enmRoundType.ROUND_DOWN)
                    sql &= ",H0351 =  " & H0331 + H0341
                    sql &= ",H0352 =  " & H0332 + H0342
                    sql &= ",H0353 =  " & H0333 + H0343
                    sql &= ",H0354 =  " & H0334 + H0344

                    ' Targets the row just read by its PKSEQ value.
                    sql += " where PKSEQ = " & cnt("tb1_PKSEQ") & ";"

                    ' Each update is executed inside the read loop while the reader is still open.
                    _database.ExecuteSql(sql)

                End While
            End If
            H0602更 = True

        Catch ex As Exception
            ' Prefixes the method name to the message and keeps the original as the inner
            ' exception.
            Throw New Exception("H0602更 " + ex.Message, ex)
        Finally
            ' Closes the reader on both success and failure.
            If cnt IsNot Nothing Then
                cnt.Dispose()
            End If
        End Try
    End Function
#End Region
End Class
