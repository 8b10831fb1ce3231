' Builds the HENY08WK work table from HENY09F11 figures, then uses it to flag and remove rows of
' HENY08003A for the current FiscalYear and PrefectureNumber. H07更11 empties HENY08WK and writes
' one row per qualifying source row, merging each division with its companion division 30 higher.
' H07Z更24 counts the HENY08WK rows per insurer and sets SEL in HENY08003A, and H07Z更25 deletes the
' HENY08003A rows whose SEL is 1, so each step reads what the one before it wrote. Each method
' returns True or wraps the error with its own name and rethrows.
Imports System.Data.Odbc

Partial Public Class ClsKousinH

    ''' --------------------------------------------------------------------
    ''' <summary>
    '''定期テーブル 自動チェックの処理 </summary>
    ''' <remarks></remarks>
    ''' --------------------------------------------------------------------
    Public Function H07Z更24(ByVal gikbn1 As Integer) As Boolean

        Dim dR As OdbcDataReader = Nothing
        Dim bRet As Boolean = False

        '加算チェック対象データ取得
        Dim sql As String = "select "
        sql += " tb1.PKSEQ as tb1_PKSEQ"
        sql += ",tb1.NENDO as tb1_NENDO"
        sql += ",tb1.TCD as tb1_TCD"
        sql += ",tb1.HCD as tb1_HCD"
        sql += ",tb1.SEL as tb1_SEL"
        ' The filter appended next puts gikbn1 into the SQL as a literal: with 0 only the current
        ' InsurerNumber matches, with 1 every insurer whose 保険者マスタ SEL is 1 matches, and any other
        ' value matches nothing. Insurer codes are limited to 1 through 299.
        sql += " from HENY08003A as tb1"
        sql += "  where tb1.NENDO =  '" & FiscalYear & "' " & " and  tb1.TCD =  " & PrefectureNumber.ToString() & "  and  ((tb1.HCD =  " & InsurerNumber.ToString() & "  and   " & gikbn1.ToString() & " = 0)" & " or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1" & "  and   " & gikbn1.ToString() & "= 1)" & ") " & " and  tb1.HCD between 001 and 299 "

        Try
            dR = _database.ExecuteSql2(sql)
            '該当データあり
            If dR.HasRows Then
                Do While dR.Read

                    ' Counts the HENY08WK rows for the same year, prefecture and insurer, so the
                    ' result depends on what H07更11 last wrote.
                    Dim 行数 = Refer2("HENY08WK", "count(NENDO) as cnt", "NENDO = '" & EscapeQuotes(dR("tb1_NENDO")) & "'" & " And " & "TCD" & " = " & dR("tb1_TCD") & " And " & "HCD" & " = " & dR("tb1_HCD"), "")

                    sql = "UPDATE HENY08003A SET "
                    ' An insurer with 15 work rows gets SEL 1 and one with 16 or more gets SEL 0;
                    ' H07Z更25 later deletes the SEL 1 rows.
                    sql += " SEL =  " & If(行数 < 16, 1, 0)
                    sql += " where PKSEQ = " & dR("tb1_PKSEQ") & ";"

                    _database.ExecuteSql(sql)

                Loop
            End If
            ' Reached only when every update succeeds; failures leave through the rethrow, so the
            ' function returns True or throws.
            bRet = True

        Catch ex As Exception
            Throw New Exception("H07Z更24 " & ex.Message, ex)
        Finally
            ' The reader is disposed even when a query or update fails.
            If dR IsNot Nothing Then
                dR.Dispose()
            End If
        End Try

        Return bRet

    End Function

    ''' --------------------------------------------------------------------
    ''' <summary>
    '''定期テーブル 自動チェックの処理 </summary>
    ''' <remarks></remarks>
    ''' --------------------------------------------------------------------
    Public Function H07Z更25() As Boolean

        Dim bRet As Boolean = False

        Dim sql As String
        sql = "  Delete From HENY08003A as tb1 "

        ' Removes only the rows that H07Z更24 marked with SEL 1 for this year and prefecture.
        sql += " where tb1.NENDO ='" & FiscalYear & "' and tb1.TCD = " & PrefectureNumber & " and tb1.SEL = 1"

        Try
            _database.ExecuteSql(sql)
            bRet = True
        Catch ex As Exception
            Throw New Exception("H07Z更25 " & ex.Message, ex)
        End Try

        Return bRet

    End Function

    ''' --------------------------------------------------------------------
    ''' <summary>
    '''作業テーブル HENY08WK の作成処理 </summary>
    ''' <remarks>
    ''' </remarks>
    ''' --------------------------------------------------------------------
    Public Function H07更11(ByVal gikbn1 As Integer) As Boolean

        Dim dR As OdbcDataReader = Nothing
        Dim bRet As Boolean = False
        ' Clears the whole work table, not just this year or prefecture, and runs outside the Try,
        ' so an error here is not wrapped with the method name.
        _database.ExecuteSql("Delete From HENY08WK")

        '対象データ取得
        Dim sql As String = "Select "
        sql += " tb1.NENDO As tb1_NENDO"
        sql += ",tb1.TUKI As tb1_TUKI"
        sql += ",tb1.TCD As tb1_TCD"
        sql += ",tb1.HCD As tb1_HCD"
        sql += ",tb1.DIV As tb1_DIV"
        sql += ",tb1.CHKKEY As tb1_CHKKEY"
        sql += ",tb1.H0001 As tb1_H0001"
        sql += ",tb1.H0002 As tb1_H0002"
        sql += ",tb1.H0003 As tb1_H0003"
        sql += ",tb1.H0004 As tb1_H0004"
        sql += ",tb1.H0010 As tb1_H0010"
        sql += ",tb1.H0011 As tb1_H0011"
        sql += ",tb1.H0014 As tb1_H0014"
        sql += ",tb1.H0017 As tb1_H0017"
        sql += " from HENY09F11 As tb1"
        ' Rows need a non-empty H0010, an insurer code of 1–299 and a division of 1–30, and either
        ' their own H0011 or the H0011 of the row with division DIV+30 must be non-zero. The
        ' gikbn1 insurer filter works as in H07Z更24.
        sql += "  where tb1.NENDO =  '" & FiscalYear & "' " &
" and  tb1.TCD =  " & PrefectureNumber.ToString() &
"  and  ((tb1.HCD =  " & InsurerNumber.ToString() & "  and   " & gikbn1.ToString() & " = 0)" &
" or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1" &
"  and   " & gikbn1.ToString() & "= 1)" &
")  and  tb1.H0010<>''  and  tb1.HCD between 001 and 299  and  tb1.DIV between 01 and 30  and " &
" (tb1.H0011<>0 or ( (select H0011 from HENY09F11 where  NENDO = tb1.NENDO  and  TCD = tb1.TCD  and " &
" HCD = tb1.HCD  and  DIV = tb1.DIV+30) <>0)) "

        Try
            dR = _database.ExecuteSql2(sql)

            '該当データあり
            If dR.HasRows Then

                '対象データ読込
                Do While dR.Read
                    sql = "insert into HENY08WK("
                    sql += "  NENDO"
                    sql += " ,TUKI"
                    sql += " ,TCD"
                    sql += " ,HCD"
                    sql += " ,DIV"
                    sql += " ,CHKKEY"
                    sql += " ,H0001"
                    sql += " ,H0002"
                    sql += " ,H0003"
                    sql += " ,H0004"
                    sql += " ,H0040"
                    sql += " ,H0042"
                    sql += " ,H0043"
                    sql += " ,H0044"
                    sql += " ,H0045"
                    sql += " ,H0047"
                    sql += " ,H0048"
                    sql += ")"
                    sql += " values("
                    sql += " '" & EscapeQuotes(dR("tb1_NENDO")) & "'"
                    ' TUKI is always left null.
                    sql += ",null"
                    sql += "," & dR("tb1_TCD").ToString()
                    sql += "," & dR("tb1_HCD").ToString()
                    sql += ",'" & EscapeQuotes(dR("tb1_DIV")) & "'"
                    sql += ",'" & EscapeQuotes(dR("tb1_CHKKEY")) & "'"
                    sql += ",'" & EscapeQuotes(dR("tb1_H0001")) & "'"
                    sql += ",'" & EscapeQuotes(dR("tb1_H0002")) & "'"
                    sql += ",'" & EscapeQuotes(dR("tb1_H0003")) & "'"
                    sql += ",'" & EscapeQuotes(dR("tb1_H0004")) & "'"
                    ' The source H0010 is stored in H0040.
                    sql += ",'" & EscapeQuotes(dR("tb1_H0010")) & "'"
                    ' H0042 is this row's H0011 minus H0014 plus the same difference for division
                    ' DIV+30; for example 10−3 here and 5−1 in the companion row give 7+4 = 11.
                    sql += "," & dR("tb1_H0011") - dR("tb1_H0014") + Refer2("HENY09F11", "H0011-H0014", "NENDO = '" & EscapeQuotes(dR("tb1_NENDO")) & "'" & " And " & "TCD" & " = " & dR("tb1_TCD") & " And " & "HCD" & " = " & dR("tb1_HCD") & " And " & "DIV" & " = " & dR("tb1_DIV") + 30, "") + 0
                    ' H0043, H0044, H0045 and H0048 always start at zero.
                    sql += ",0"
                    sql += ",0"
                    sql += ",0"
                    ' H0017 is written into H0047 as a quoted value.
                    sql += ",'" & (dR("tb1_H0017") + 0) & "'"
                    sql += ",0"
                    sql += ");"

                    _database.ExecuteSql(sql)
                Loop
            End If
            bRet = True

        Catch ex As Exception
            Throw New Exception("H07更11 " & ex.Message, ex)
        Finally
            If dR IsNot Nothing Then
                dR.Dispose()
            End If
        End Try

        Return bRet

    End Function

End Class
