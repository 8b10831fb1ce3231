' Builds a per-division work table and copies its values into the input/output table for the
' current fiscal year and prefecture. J06006更41 empties JISY07WK and refills it from JISY08F41B,
' one work row per qualifying division. J06006更33 reads that work table joined to JISY07002B and
' writes each work row into the slot columns numbered by its DIV, so J06006更41 must run first.
' Both methods use FiscalYear, PrefectureNumber, InsurerNumber and _database, and both take
' gikbn1. With gikbn1 = 0 they handle only InsurerNumber; with 1 they handle every insurer whose
' 保険者マスタ.SEL is 1; any other value matches no rows.
Imports System.Data.Odbc

Partial Public Class ClsKousinJ

#Region "J06006更33 入力･出力情報(入力情報01)のコピー"
    ''' <summary>
    ''' Returns True once every matched row has been updated. A failure surfaces as an exception
    ''' whose message starts with the method name and which keeps the original as its inner
    ''' exception.
    ''' </summary>
    Public Function J06006更33(ByVal gikbn1 As Integer) As Boolean
        Dim dr As OdbcDataReader = Nothing
        J06006更33 = False

        Dim strSQL As String
        ' The tb1 columns follow the pattern group + two-digit slot, with slots 01 to 09 for each
        ' group, which is the naming the UPDATE below rebuilds from DIV.
        strSQL = "select "
        strSQL += " tb1.PKSEQ as tb1_PKSEQ"
        strSQL += ",tb1.NENDO as tb1_NENDO"
        strSQL += ",tb1.TUKI as tb1_TUKI"
        strSQL += ",tb1.TCD as tb1_TCD"
        strSQL += ",tb1.HCD as tb1_HCD"
        strSQL += ",tb1.DIV as tb1_DIV"
        strSQL += ",tb1.CHKKEY as tb1_CHKKEY"
        strSQL += ",tb1.J300101 as tb1_J300101"
        strSQL += ",tb1.J300102 as tb1_J300102"
        strSQL += ",tb1.J300103 as tb1_J300103"
        strSQL += ",tb1.J300104 as tb1_J300104"
        strSQL += ",tb1.J300105 as tb1_J300105"
        strSQL += ",tb1.J300106 as tb1_J300106"
        strSQL += ",tb1.J300107 as tb1_J300107"
        strSQL += ",tb1.J300108 as tb1_J300108"
        strSQL += ",tb1.J300109 as tb1_J300109"
        strSQL += ",tb1.J300201 as tb1_J300201"
        strSQL += ",tb1.J300202 as tb1_J300202"
        strSQL += ",tb1.J300203 as tb1_J300203"
        strSQL += ",tb1.J300204 as tb1_J300204"
        strSQL += ",tb1.J300205 as tb1_J300205"
        strSQL += ",tb1.J300206 as tb1_J300206"
        strSQL += ",tb1.J300207 as tb1_J300207"
        strSQL += ",tb1.J300208 as tb1_J300208"
        strSQL += ",tb1.J300209 as tb1_J300209"
        strSQL += ",tb1.J300301 as tb1_J300301"
        strSQL += ",tb1.J300302 as tb1_J300302"
        strSQL += ",tb1.J300303 as tb1_J300303"
        strSQL += ",tb1.J300304 as tb1_J300304"
        strSQL += ",tb1.J300305 as tb1_J300305"
        strSQL += ",tb1.J300306 as tb1_J300306"
        strSQL += ",tb1.J300307 as tb1_J300307"
        strSQL += ",tb1.J300308 as tb1_J300308"
        strSQL += ",tb1.J300309 as tb1_J300309"
        strSQL += ",tb1.J300401 as tb1_J300401"
        strSQL += ",tb1.J300402 as tb1_J300402"
        strSQL += ",tb1.J300403 as tb1_J300403"
        strSQL += ",tb1.J300404 as tb1_J300404"
        strSQL += ",tb1.J300405 as tb1_J300405"
        strSQL += ",tb1.J300406 as tb1_J300406"
        strSQL += ",tb1.J300407 as tb1_J300407"
        strSQL += ",tb1.J300408 as tb1_J300408"
        strSQL += ",tb1.J300409 as tb1_J300409"
        strSQL += ",tb1.J304001 as tb1_J304001"
        strSQL += ",tb1.J304002 as tb1_J304002"
        strSQL += ",tb1.J304003 as tb1_J304003"
        strSQL += ",tb1.J304004 as tb1_J304004"
        strSQL += ",tb1.J304005 as tb1_J304005"
        strSQL += ",tb1.J304006 as tb1_J304006"
        strSQL += ",tb1.J304007 as tb1_J304007"
        strSQL += ",tb1.J304008 as tb1_J304008"
        strSQL += ",tb1.J304009 as tb1_J304009"
        strSQL += ",tb1.J304101 as tb1_J304101"
        strSQL += ",tb1.J304102 as tb1_J304102"
        strSQL += ",tb1.J304103 as tb1_J304103"
        strSQL += ",tb1.J304104 as tb1_J304104"
        strSQL += ",tb1.J304105 as tb1_J304105"
        strSQL += ",tb1.J304106 as tb1_J304106"
        strSQL += ",tb1.J304107 as tb1_J304107"
        strSQL += ",tb1.J304108 as tb1_J304108"
        strSQL += ",tb1.J304109 as tb1_J304109"
        strSQL += ",tb1.J304401 as tb1_J304401"
        strSQL += ",tb1.J304402 as tb1_J304402"
        strSQL += ",tb1.J304403 as tb1_J304403"
        strSQL += ",tb1.J304404 as tb1_J304404"
        strSQL += ",tb1.J304405 as tb1_J304405"
        strSQL += ",tb1.J304406 as tb1_J304406"
        strSQL += ",tb1.J304407 as tb1_J304407"
        strSQL += ",tb1.J304408 as tb1_J304408"
        strSQL += ",tb1.J304409 as tb1_J304409"
        strSQL += ",tb1.J304501 as tb1_J304501"
        strSQL += ",tb1.J304502 as tb1_J304502"
        strSQL += ",tb1.J304503 as tb1_J304503"
        strSQL += ",tb1.J304504 as tb1_J304504"
        strSQL += ",tb1.J304505 as tb1_J304505"
        strSQL += ",tb1.J304506 as tb1_J304506"
        strSQL += ",tb1.J304507 as tb1_J304507"
        strSQL += ",tb1.J304508 as tb1_J304508"
        strSQL += ",tb1.J304509 as tb1_J304509"
        strSQL += ",tb2.DIV as tb2_DIV"
        strSQL += ",tb2.J0001 as tb2_J0001"
        strSQL += ",tb2.J0002 as tb2_J0002"
        strSQL += ",tb2.J0003 as tb2_J0003"
        strSQL += ",tb2.J0004 as tb2_J0004"
        strSQL += ",tb2.J0040 as tb2_J0040"
        strSQL += ",tb2.J0041 as tb2_J0041"
        strSQL += ",tb2.J0044 as tb2_J0044"
        strSQL += " from JISY07002B as tb1"
        strSQL += " inner join JISY07WK as tb2 on tb1.NENDO =  tb2.NENDO and tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD"
        strSQL += "  where tb1.NENDO =  '" & FiscalYear & "'  and  tb1.TCD =  " & PrefectureNumber.ToString & "  and "
        ' The insurer filter is built from gikbn1 itself, so the database evaluates "0 = 0" or "1
        ' = 1" to pick between a single insurer and the SEL-flagged insurers.
        strSQL += " ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0) or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1))"
        ' DIV <= 9 keeps only slots 01 to 09, so work rows with DIV 10 to 18 written by J06006更41
        ' are never copied here.
        strSQL += " and  tb1.NENDO = tb2.NENDO  and  tb1.TCD = tb2.TCD  and  tb1.HCD = tb2.HCD  and  tb2.DIV <= 9"

        Try
            dr = _database.ExecuteSql2(strSQL)

            If dr.HasRows() Then
                While dr.Read()

                    ' DIV picks the target slot. For example, DIV 3 formats as "03" and the row
                    ' writes J300103, J300203, J300303, J300403, J304003, J304103, J304403 and
                    ' J304503.
                    Dim intDIV As Integer = dr("tb2_DIV")
                    strSQL = "UPDATE JISY07002B SET "
                    strSQL += " J3001" & intDIV.ToString("d2") & "='" & EscapeSqlText(dr("tb2_J0001")) & "'"
                    strSQL += ",J3002" & intDIV.ToString("d2") & "='" & EscapeSqlText(dr("tb2_J0002")) & "'"
                    strSQL += ",J3003" & intDIV.ToString("d2") & "='" & EscapeSqlText(dr("tb2_J0003")) & "'"
                    strSQL += ",J3004" & intDIV.ToString("d2") & "='" & EscapeSqlText(dr("tb2_J0004")) & "'"
                    strSQL += ",J3040" & intDIV.ToString("d2") & "='" & EscapeSqlText(dr("tb2_J0040")) & "'"
                    ' J0041 and J0044 are concatenated without quotes and go into the SQL as
                    ' numeric literals.
                    strSQL += ",J3041" & intDIV.ToString("d2") & "=" & dr("tb2_J0041")
                    strSQL += ",J3044" & intDIV.ToString("d2") & "=" & dr("tb2_J0044")
                    ' The slot's J3045 is the product J0041 × J0044 rounded down to 0 decimals,
                    ' formatted as a whole number with no separators. For example, 3 × 1.5 = 4.5
                    ' is written as 4.
                    strSQL += ",J3045" & intDIV.ToString("d2") & "=" & String.Format("{0:###########0}", _common.Round(dr("tb2_J0041") * dr("tb2_J0044"), 0, enmRoundType.ROUND_DOWN))

                    ' Each join row updates only its own DIV slot. Several work rows for the same
                    ' year, prefecture and insurer therefore fill different slots of the same
                    ' JISY07002B row.
                    strSQL += " where PKSEQ = " & dr("tb1_PKSEQ") & ";"

                    _database.ExecuteSql(strSQL)

                End While
            End If

            ' This line is reached only when every UPDATE has run. No matching rows also yields
            ' True.
            J06006更33 = True
        Catch ex As Exception
            Throw New Exception("J06006更33 " & ex.Message, ex)
        Finally
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try
    End Function
#End Region

#Region "J06006更41 計算結果(計算結果01)入力･修正"
    ''' <summary>
    ''' Rebuilds JISY07WK from JISY08F41B rows for the selected insurers and returns True when all
    ''' inserts have run. A failure inside the Try is rethrown with the method name prefixed.
    ''' </summary>
    Public Function J06006更41(ByVal gikbn1 As Integer) As Boolean
        Dim dr As OdbcDataReader = Nothing
        J06006更41 = False

        ' The whole work table is cleared, not only the current year or prefecture. The statement
        ' sits outside the Try, so its errors are not prefixed with the method name.
        _database.ExecuteSql("Delete From JISY07WK")

        'SQLテキストの作成
        Dim strSQL As String
        strSQL = "select "
        strSQL += " tb1.NENDO as tb1_NENDO"
        strSQL += ",tb1.TUKI as tb1_TUKI"
        strSQL += ",tb1.TCD as tb1_TCD"
        strSQL += ",tb1.HCD as tb1_HCD"
        strSQL += ",tb1.DIV as tb1_DIV"
        strSQL += ",tb1.CHKKEY as tb1_CHKKEY"
        strSQL += ",tb1.J0001 as tb1_J0001"
        strSQL += ",tb1.J0002 as tb1_J0002"
        strSQL += ",tb1.J0003 as tb1_J0003"
        strSQL += ",tb1.J0004 as tb1_J0004"
        strSQL += ",tb1.J0010 as tb1_J0010"
        strSQL += ",tb1.J0011 as tb1_J0011"
        strSQL += ",tb1.J0014 as tb1_J0014"
        strSQL += ",tb1.J0017 as tb1_J0017"
        strSQL += " from JISY08F41B as tb1"
        strSQL += "  where tb1.NENDO =  '" & FiscalYear & "'  and  tb1.TCD =  " & PrefectureNumber.ToString & "  and "
        strSQL += " ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0) or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1))"
        ' Only rows with non-empty J0010 qualify, with insurer codes 1 to 299 and DIV 1 to 18.
        strSQL += " and  tb1.J0010<>''"
        strSQL += " and  tb1.HCD between 001 and 299"
        strSQL += " and  tb1.DIV between 01 and 18"
        ' A row also qualifies when its own J0011 is zero, provided its companion row at DIV + 18
        ' has a non-zero J0011. For example, DIV 5 is checked against DIV 23.
        strSQL += " and  (tb1.J0011<>0  or  ( (select J0011 from JISY08F41B where  NENDO = tb1.NENDO  and  TCD = tb1.TCD  and  HCD = tb1.HCD  and  DIV = tb1.DIV+18) <>0)) "

        Try
            dr = _database.ExecuteSql2(strSQL)

            If dr.HasRows() Then

                While dr.Read()
                    'SQLテキストの作成
                    strSQL = "insert into JISY07WK("
                    strSQL += "  NENDO"
                    strSQL += " ,TUKI"
                    strSQL += " ,TCD"
                    strSQL += " ,HCD"
                    strSQL += " ,DIV"
                    strSQL += " ,CHKKEY"
                    strSQL += " ,J0001"
                    strSQL += " ,J0002"
                    strSQL += " ,J0003"
                    strSQL += " ,J0004"
                    strSQL += " ,J0040"
                    strSQL += " ,J0041"
                    strSQL += " ,J0042"
                    strSQL += " ,J0044"
                    strSQL += " ,J0045"
                    strSQL += ")"
                    strSQL += " values("
                    strSQL += " '" & EscapeSqlText(dr("tb1_NENDO")) & "'"
                    ' A null TUKI is written as SQL null rather than as a quoted string.
                    strSQL += "," & IIf(IsDBNull(dr("tb1_TUKI")), "null", "'" & EscapeSqlText(dr("tb1_TUKI")) & "'")
                    strSQL += "," & dr("tb1_TCD").ToString
                    strSQL += "," & dr("tb1_HCD").ToString
                    strSQL += "," & dr("tb1_DIV").ToString
                    strSQL += ",'" & EscapeSqlText(dr("tb1_CHKKEY")) & "'"
                    strSQL += ",'" & EscapeSqlText(dr("tb1_J0001")) & "'"
                    strSQL += ",'" & EscapeSqlText(dr("tb1_J0002")) & "'"
                    strSQL += ",'" & EscapeSqlText(dr("tb1_J0003")) & "'"
                    strSQL += ",'" & EscapeSqlText(dr("tb1_J0004")) & "'"
                    strSQL += ",'" & EscapeSqlText(dr("tb1_J0010")) & "'"
                    ' J0041 combines the row's J0011 − J0014 with the same difference that Refer2
                    ' reads from the companion row at DIV + 18. For example, 100 − 30 on DIV 5
                    ' plus 50 − 10 on DIV 23 gives 110.
                    strSQL += "," & (dr("tb1_J0011") - dr("tb1_J0014") + Refer2("JISY08F41B", "J0011-J0014", "NENDO = '" & EscapeSqlText(dr("tb1_NENDO")) & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And HCD" & " = " & dr("tb1_HCD") & " And DIV" & " = " & dr("tb1_DIV") + 18, "")).ToString
                    ' J0042 starts at 0.
                    strSQL += ",0"
                    ' J0044 carries J0017 unchanged. J06006更33 later multiplies it by J0041.
                    strSQL += "," & dr("tb1_J0017").ToString
                    ' J0045 is inserted as 0. J06006更33 computes the J3045 product itself and does
                    ' not read it.
                    strSQL += ",0"
                    strSQL += ");"

                    _database.ExecuteSql(strSQL)

                End While

            End If
            ' True here means every qualifying row was inserted, including the case where there
            ' were none.
            J06006更41 = True
        Catch ex As Exception
            Throw New Exception("J06006更41 " & ex.Message, ex)
        Finally
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try
    End Function
#End Region

End Class
