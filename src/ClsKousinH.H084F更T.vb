Imports System.Data.Odbc

Partial Public Class ClsKousinH

#Region "変数宣言"

    'データベース

#End Region


#Region "ヘッダ更新処理"
    ''' <summary>
    ''' Refills the project-code columns and the adjustment rate of every HENY09F41 row for
    ''' FiscalYear, PrefectureNumber and InsurerNumber. Each row's DIV picks one CD column of its
    ''' 地単コード record. That code is written to H0001, split into H0002 to H0004, and used to look up
    ''' the 附表事業名 rate stored in H0017. Rows are read through one reader and updated by one UPDATE
    ''' each, keyed on PKSEQ, and the method returns True or throws.
    ''' </summary>
    Public Function H084F更T() As Boolean
        Dim rsA As OdbcDataReader = Nothing
        Dim blnReturn As Boolean = False

        Dim strSQLa As String
        Dim strSQL As String

        strSQLa = "select "
        strSQLa &= " tb1.PKSEQ as tb1_PKSEQ"
        strSQLa &= ",tb1.H0001 as tb1_H0001"
        strSQLa &= ",tb1.DIV as tb1_DIV"
        strSQLa &= ",tb1.NENDO as tb1_NENDO"
        strSQLa &= ",tb1.TCD as tb1_TCD"
        strSQLa &= ",tb1.HCD as tb1_HCD"
        strSQLa &= ",tb1.H0002 as tb1_H0002"
        strSQLa &= ",tb1.H0003 as tb1_H0003"
        strSQLa &= ",tb1.H0004 as tb1_H0004"
        strSQLa &= ",tb1.H0017 as tb1_H0017"

        strSQLa &= " from HENY09F41 as tb1"

        ' Unlike H084F更1, this reads a single insurer, with no gikbn1 switch and no HCD range.
        strSQLa &= "  where tb1.NENDO =  '" & FiscalYear & "'  and  tb1.TCD =  " & PrefectureNumber.ToString & "  and  tb1.HCD =  " & InsurerNumber.ToString
        strSQL = strSQLa

        Try
            'SQL文の実行
            rsA = _database.ExecuteSql2(strSQL)

            '該当データありの場合
            If rsA.HasRows Then
                '読込
                Do Until rsA.Read = False

                    Dim strH0001 As String
                    ' DIV 01-09 and 19-27 map to CD1 columns and DIV 10-18 and 28-36 map to CD2,
                    ' with the digit after CD1 or CD2 running from 1 to 9. So DIV 12 and DIV 30
                    ' both read CD23, DIV 05 reads CD15, and any other DIV gives an empty code.
                    ' The lookup is filtered on this row's NENDO, TCD and HCD with HJKBN 1 and DIV
                    ' 4.
                    strH0001 = If(rsA!tb1_DIV >= "01" And rsA!tb1_DIV <= "09",
                        Refer("地単コード", "CD1" & (rsA!tb1_DIV - 0), "NENDO = '" & rsA!tb1_NENDO & "'" & " And " & "TCD" & " = " & rsA!tb1_TCD & " And " & "HCD" & " = " & rsA!tb1_HCD & " And " & "HJKBN" & " = " & "1" & " And " & "DIV" & " = " & "4", ""),
                        If(rsA!tb1_DIV >= "10" And rsA!tb1_DIV <= "18",
                        Refer("地単コード", "CD2" & (rsA!tb1_DIV - 9), "NENDO = '" & rsA!tb1_NENDO & "'" & " And " & "TCD" & " = " & rsA!tb1_TCD & " And " & "HCD" & " = " & rsA!tb1_HCD & " And " & "HJKBN" & " = " & "1" & " And " & "DIV" & " = " & "4", ""),
                        If(rsA!tb1_DIV >= "19" And rsA!tb1_DIV <= "27",
                        Refer("地単コード", "CD1" & (rsA!tb1_DIV - 18), "NENDO = '" & rsA!tb1_NENDO & "'" & " And " & "TCD" & " = " & rsA!tb1_TCD & " And " & "HCD" & " = " & rsA!tb1_HCD & " And " & "HJKBN" & " = " & "1" & " And " & "DIV" & " = " & "4", ""),
                        If(rsA!tb1_DIV >= "28" And rsA!tb1_DIV <= "36",
                        Refer("地単コード", "CD2" & (rsA!tb1_DIV - 27), "NENDO = '" & rsA!tb1_NENDO & "'" & " And " & "TCD" & " = " & rsA!tb1_TCD & " And " & "HCD" & " = " & rsA!tb1_HCD & " And " & "HJKBN" & " = " & "1" & " And " & "DIV" & " = " & "4", ""),
                        ""))))

                    strSQL = "UPDATE HENY09F41 SET "
                    ' H0001 repeats the same DIV-to-column lookup as strH0001, with single quotes
                    ' doubled for the SQL literal.
                    strSQL &= " H0001 =  '" & Replace(If(rsA!tb1_DIV >= "01" And rsA!tb1_DIV <= "09",
                        Refer("地単コード", "CD1" & (rsA!tb1_DIV - 0), "NENDO = '" & rsA!tb1_NENDO & "'" & " And " & "TCD" & " = " & rsA!tb1_TCD & " And " & "HCD" & " = " & rsA!tb1_HCD & " And " & "HJKBN" & " = " & "1" & " And " & "DIV" & " = " & "4", ""),
                        If(rsA!tb1_DIV >= "10" And rsA!tb1_DIV <= "18",
                        Refer("地単コード", "CD2" & (rsA!tb1_DIV - 9), "NENDO = '" & rsA!tb1_NENDO & "'" & " And " & "TCD" & " = " & rsA!tb1_TCD & " And " & "HCD" & " = " & rsA!tb1_HCD & " And " & "HJKBN" & " = " & "1" & " And " & "DIV" & " = " & "4", ""),
                        If(rsA!tb1_DIV >= "19" And rsA!tb1_DIV <= "27",
                        Refer("地単コード", "CD1" & (rsA!tb1_DIV - 18), "NENDO = '" & rsA!tb1_NENDO & "'" & " And " & "TCD" & " = " & rsA!tb1_TCD & " And " & "HCD" & " = " & rsA!tb1_HCD & " And " & "HJKBN" & " = " & "1" & " And " & "DIV" & " = " & "4", ""),
                        If(rsA!tb1_DIV >= "28" And rsA!tb1_DIV <= "36",
                        Refer("地単コード", "CD2" & (rsA!tb1_DIV - 27), "NENDO = '" & rsA!tb1_NENDO & "'" & " And " & "TCD" & " = " & rsA!tb1_TCD & " And " & "HCD" & " = " & rsA!tb1_HCD & " And " & "HJKBN" & " = " & "1" & " And " & "DIV" & " = " & "4", ""),
                        "")))), "'", "''") & "'"
                    ' Mid is one-based, so H0002 to H0004 take characters 2-3, 4-5 and 6-7 of the
                    ' code, and a shorter code yields shorter or empty parts rather than an error.
                    ' Example: ABCDEFG gives BC, DE and FG.
                    strSQL &= ",H0002 =  '" & Replace(Mid(strH0001, 2, 2), "'", "''") & "'"
                    strSQL &= ",H0003 =  '" & Replace(Mid(strH0001, 4, 2), "'", "''") & "'"
                    strSQL &= ",H0004 =  '" & Replace(Mid(strH0001, 6, 2), "'", "''") & "'"
                    ' H0017 is the 附表事業名 調整率 for this code with 区分 1, rounded to four places.
                    strSQL &= ",H0017 =  " & _commonHelper.Round(Refer2("附表事業名", "調整率", "NENDO = '" & rsA!tb1_NENDO & "'" & " And " & "区分" & " = " & "1" & " And " & "CD" & " = " & "'" & strH0001 & "'", ""), 4, enmRoundType.ROUND_OFF)

                    strSQL &= " where PKSEQ = " & rsA!tb1_PKSEQ & ";"

                    'SQL文の実行
                    _database.ExecuteSql(strSQL)

                Loop

            End If

            ' This line is reached only after every row is written, and because the Catch
            ' rethrows, False is never returned.
            blnReturn = True

        Catch ex As Exception
            Throw New Exception("H084F更T " & ex.Message, ex)
        Finally
            If rsA IsNot Nothing Then
                Call rsA.Dispose()
            End If
        End Try

        Return blnReturn

    End Function
#End Region

End Class
