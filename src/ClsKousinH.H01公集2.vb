' Recalculates the summary columns of the HENY01公 rows for the current fiscal year and prefecture
' whose HCD is 999, using figures from HENY12公, HENY11公 and HENY08002公. One query selects the
' matching rows. Each row is then read in turn: three counts are looked up in HENY12公, six are
' taken from the row itself, and their differences are split into an increase part and a decrease
' part. An UPDATE keyed on PKSEQ writes the lookups, totals and differences back to that row.
' FiscalYear, PrefectureNumber and _database are shared class state and must be set before the
' call.
Partial Public Class ClsKousinH

    ''' <summary>
    ''' Returns True once every selected row has been updated. Any failure is rethrown instead of
    ''' returned, so a normal return is never False.
    ''' </summary>
    Function H01公集2() As Boolean
        Dim dr As System.Data.Odbc.OdbcDataReader = Nothing

        H01公集2 = False

        ' The aliased columns are read back by their tb1_ names. Only the H0082/H0083, H0142/H0143
        ' and H0122/H0123 values and PKSEQ feed the update. FiscalYear is compared as a quoted
        ' string, while PrefectureNumber is compared as a bare number.
        Dim S As String = "select "
        S &= " tb1.PKSEQ as tb1_PKSEQ"
        S &= ",tb1.NENDO as tb1_NENDO"
        S &= ",tb1.TUKI as tb1_TUKI"
        S &= ",tb1.TCD as tb1_TCD"
        S &= ",tb1.HCD as tb1_HCD"
        S &= ",tb1.DIV as tb1_DIV"
        S &= ",tb1.CHKKEY as tb1_CHKKEY"
        S &= ",tb1.H0061 as tb1_H0061"
        S &= ",tb1.H0063 as tb1_H0063"
        S &= ",tb1.H0064 as tb1_H0064"
        S &= ",tb1.H0065 as tb1_H0065"
        S &= ",tb1.H0071 as tb1_H0071"
        S &= ",tb1.H0072 as tb1_H0072"
        S &= ",tb1.H0073 as tb1_H0073"
        S &= ",tb1.H0074 as tb1_H0074"
        S &= ",tb1.H0075 as tb1_H0075"
        S &= ",tb1.H0081 as tb1_H0081"
        S &= ",tb1.H0082 as tb1_H0082"
        S &= ",tb1.H0083 as tb1_H0083"
        S &= ",tb1.H0084 as tb1_H0084"
        S &= ",tb1.H0085 as tb1_H0085"
        S &= ",tb1.H0141 as tb1_H0141"
        S &= ",tb1.H0142 as tb1_H0142"
        S &= ",tb1.H0143 as tb1_H0143"
        S &= ",tb1.H0144 as tb1_H0144"
        S &= ",tb1.H0145 as tb1_H0145"
        S &= ",tb1.H0121 as tb1_H0121"
        S &= ",tb1.H0122 as tb1_H0122"
        S &= ",tb1.H0123 as tb1_H0123"
        S &= ",tb1.H0124 as tb1_H0124"
        S &= ",tb1.H0125 as tb1_H0125"
        S &= ",tb1.H0309 as tb1_H0309"
        S &= ",tb1.SEL as tb1_SEL"
        S &= ",tb1.CDATE as tb1_CDATE"
        S &= " from HENY01公 as tb1"
        S &= "  where tb1.NENDO =  '" & FiscalYear & "' " _
            & " and  tb1.TCD =  " & PrefectureNumber.ToString _
            & " and  tb1.HCD = 999 "

        Try
            dr = _database.ExecuteSql2(S)	'SQL実行
            Dim sqlUpd As String
            ' If no row matches, nothing is updated and the function still returns True.
            If dr.HasRows = True Then
                Do While dr.Read()

                    ' Every Refer2 lookup in this loop uses the NENDO, TCD and HCD of the current
                    ' row, so the values always come from the matching row of the other table.
                    Dim H0062_前 As Decimal = Refer2("HENY12公", _
                                                     "H0062", _
                                                     "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), _
                                                     "")

                    Dim H0082_前 As Decimal = dr("tb1_H0082")   '精算前末頭数は集計マスタから計算せず元データ
                    Dim H0083_前 As Decimal = dr("tb1_H0083")

                    '==============================================
                    'a:変換前妊娠頭数
                    'd:変換前精産頭数
                    Dim H0152_前 As Decimal = Refer2("HENY12公", _
                         "H0152", _
                         "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), _
                         "")
                    Dim H0142_前 As Decimal = dr("tb1_H0142")   '精算前末頭数は集計マスタから計算せず元データ
                    Dim H0143_前 As Decimal = dr("tb1_H0143")

                    'b:変換前空胎頭数
                    'e:変換前空胎頭数
                    Dim H0132_前 As Decimal = Refer2("HENY12公", _
                                                     "H0132", _
                                                     "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), _
                                                     "")
                    Dim H0122_前 As Decimal = dr("tb1_H0122")   '精算前末頭数は集計マスタから計算せず元データ
                    ' The three HENY12公 lookups are compared against H0082, H0142 and H0122 to get
                    ' the conversion differences below. H0083, H0143 and H0123 are only used in
                    ' the H0073 total and the H0309 flag.
                    Dim H0123_前 As Decimal = dr("tb1_H0123")

                    '増減計算
                    '変換による増
                    Dim fH0083_増減 As Decimal = If(H0062_前 > H0082_前, H0062_前 - H0082_前, 0)
                    '変換による減
                    Dim vH0083_増減 As Decimal = If(H0082_前 > H0062_前, H0082_前 - H0062_前, 0)
                    '変換による増
                    Dim fH0143_増減 As Decimal = If(H0152_前 > H0142_前, H0152_前 - H0142_前, 0)
                    '変換による減
                    Dim vH0143_増減 As Decimal = If(H0142_前 > H0152_前, H0142_前 - H0152_前, 0)
                    '変換による増
                    Dim fH0123_増減 As Decimal = If(H0132_前 > H0122_前, H0132_前 - H0122_前, 0)
                    '変換による減
                    Dim vH0123_増減 As Decimal = If(H0122_前 > H0132_前, H0122_前 - H0132_前, 0)

                    ' The SET list is built by string concatenation. Each Decimal and each Refer2
                    ' result is inserted as unquoted text, except H0309, which is quoted.
                    sqlUpd = "UPDATE HENY01公 SET "

                    '精算前頭数
                    sqlUpd &= " H0061 =  " & Refer2("HENY11公", _
                                                          "H0535", _
                                                          "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), _
                                                          "")
                    '精算後頭数	
                    sqlUpd &= ",H0063 =  " & Refer2("HENY08002公", _
                                                         "H5244", _
                                                         "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), _
                                                         "")
                    ' H0063 and H0064 both come from the same HENY08002公 row, but from different
                    ' columns (H5244 and H5214).
                    sqlUpd &= ",H0064 =  " & Refer2("HENY08002公", _
                                             "H5214", _
                                             "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), _
                                             "")
                    '初期頭数	
                    sqlUpd &= ",H0065 =  " & Refer2("HENY11公", _
                                                         "H0073", _
                                                         "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD"), _
                                                         "")
                    '計算
                    '変更後頭数	
                    sqlUpd &= ",H0071 =  " & H0062_前 + H0152_前 + H0132_前
                    '変更後産子数	
                    sqlUpd &= ",H0072 =  " & H0082_前 + H0142_前 + H0122_前
                    '変更後精産頭数	
                    sqlUpd &= ",H0073 =  " & H0083_前 + H0143_前 + H0123_前
                    '変換による増	
                    sqlUpd &= ",H0074 =  " & fH0083_増減 + fH0143_増減 + fH0123_増減
                    '変換による減	
                    sqlUpd &= ",H0075 =  " & vH0083_増減 + vH0143_増減 + vH0123_増減

                    ' Of each increase/decrease pair, at most one side is nonzero. For example,
                    ' H0062_前 = 10 and H0082_前 = 7 give H0084 = 3 and H0085 = 0. With the values
                    ' swapped, the result is H0084 = 0 and H0085 = 3, and equal values give 0 for
                    ' both. H0074 and H0075 are the sums of the three pairs.
                    sqlUpd &= ",H0081 =  " & H0062_前
                    sqlUpd &= ",H0084 =  " & fH0083_増減
                    sqlUpd &= ",H0085 =  " & vH0083_増減

                    ' This block and the next repeat the same pattern, pairing H0152_前 with
                    ' H0142_前 and H0132_前 with H0122_前.
                    sqlUpd &= ",H0141 =  " & H0152_前
                    sqlUpd &= ",H0144 =  " & fH0143_増減
                    sqlUpd &= ",H0145 =  " & vH0143_増減

                    sqlUpd &= ",H0121 =  " & H0132_前
                    sqlUpd &= ",H0124 =  " & fH0123_増減
                    sqlUpd &= ",H0125 =  " & vH0123_増減

                    ' The flag is '1' only when the looked-up H0062 is strictly less than the
                    ' row's H0083. For example, 5 against 8 gives '1', and 8 against 8 gives '0'.
                    sqlUpd &= ",H0309 =  '" & If(H0062_前 < H0083_前, "1", "0") & "'"

                    ' Each row gets its own UPDATE, executed right away while the reader is still
                    ' positioned on that row.
                    sqlUpd += " where PKSEQ = " & dr("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(sqlUpd)	'SQL実行
                Loop
            End If
            H01公集2 = True

        Catch ex As Exception
            ' The function name is prefixed to the message, and the original exception is kept as
            ' the inner exception.
            Throw New Exception("H01公集2 " & ex.Message, ex)
        Finally
            ' The reader is disposed on both success and failure. dr stays Nothing if ExecuteSql2
            ' itself threw.
            If dr IsNot Nothing Then dr.Dispose()
        End Try

    End Function

End Class
