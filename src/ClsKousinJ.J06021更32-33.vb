' Clears and then refills the per-slot item columns of JISY07022 rows that match the current
' fiscal year, prefecture and insurer selection. Both public methods build the same row filter
' from FiscalYear, PrefectureNumber, InsurerNumber and the gikbn1 switch. Each reads the matching
' rows through _database.ExecuteSql2 and sends one UPDATE per row, keyed on PKSEQ, through
' _database.ExecuteSql. J06021更32 blanks all seven slot groups 01 to 07, while J06021更33 copies
' values from the JISY07WK work table into the slot named by each work row's DIV. Calling 更32
' before 更33 leaves slots with no work row empty or zero rather than holding values from an
' earlier run.
Imports System.Data.Odbc

Partial Public Class ClsKousinJ

    ''' <summary>
    ''' Prepares a value for a single-quoted SQL literal. Nothing and DBNull both become an empty
    ''' string, so a null column read back is written out as '', and each quote is doubled, e.g. a'b
    ''' becomes a''b.
    ''' </summary>
    Private Shared Function EscapeLiteral(ByVal value As Object) As String
        If value Is Nothing OrElse TypeOf value Is DBNull Then Return String.Empty
        Return CStr(value).Replace("'", "''")
    End Function
    ''' <summary>
    ''' J06021更32 J表JISY07022の請求内訳を初期化
    ''' </summary>
    Public Function J06021更32(ByVal gikbn1 As Integer) As Boolean
        ' Declared outside the Try so the Finally block can dispose the reader whether or not the
        ' query succeeded.
        Dim r As OdbcDataReader = Nothing
        Dim ret As Boolean = False

        Dim sql As String = "select "
        sql &= " tb1.PKSEQ as tb1_PKSEQ"
        sql &= ",tb1.NENDO as tb1_NENDO"
        sql &= ",tb1.TUKI as tb1_TUKI"
        sql &= ",tb1.TCD as tb1_TCD"
        sql &= ",tb1.HCD as tb1_HCD"
        sql &= ",tb1.DIV as tb1_DIV"
        sql &= ",tb1.CHKKEY as tb1_CHKKEY"
        sql &= ",tb1.J300101 as tb1_J300101"
        sql &= ",tb1.J300102 as tb1_J300102"
        sql &= ",tb1.J300103 as tb1_J300103"
        sql &= ",tb1.J300104 as tb1_J300104"
        sql &= ",tb1.J300105 as tb1_J300105"
        sql &= ",tb1.J300106 as tb1_J300106"
        sql &= ",tb1.J300107 as tb1_J300107"
        sql &= ",tb1.J300201 as tb1_J300201"
        sql &= ",tb1.J300202 as tb1_J300202"
        sql &= ",tb1.J300203 as tb1_J300203"
        sql &= ",tb1.J300204 as tb1_J300204"
        sql &= ",tb1.J300205 as tb1_J300205"
        sql &= ",tb1.J300206 as tb1_J300206"
        sql &= ",tb1.J300207 as tb1_J300207"
        sql &= ",tb1.J300301 as tb1_J300301"
        sql &= ",tb1.J300302 as tb1_J300302"
        sql &= ",tb1.J300303 as tb1_J300303"
        sql &= ",tb1.J300304 as tb1_J300304"
        sql &= ",tb1.J300305 as tb1_J300305"
        sql &= ",tb1.J300306 as tb1_J300306"
        sql &= ",tb1.J300307 as tb1_J300307"
        sql &= ",tb1.J300401 as tb1_J300401"
        sql &= ",tb1.J300402 as tb1_J300402"
        sql &= ",tb1.J300403 as tb1_J300403"
        sql &= ",tb1.J300404 as tb1_J300404"
        sql &= ",tb1.J300405 as tb1_J300405"
        sql &= ",tb1.J300406 as tb1_J300406"
        sql &= ",tb1.J300407 as tb1_J300407"
        sql &= ",tb1.J304001 as tb1_J304001"
        sql &= ",tb1.J304002 as tb1_J304002"
        sql &= ",tb1.J304003 as tb1_J304003"
        sql &= ",tb1.J304004 as tb1_J304004"
        sql &= ",tb1.J304005 as tb1_J304005"
        sql &= ",tb1.J304006 as tb1_J304006"
        sql &= ",tb1.J304007 as tb1_J304007"
        sql &= ",tb1.J304101 as tb1_J304101"
        sql &= ",tb1.J304102 as tb1_J304102"
        sql &= ",tb1.J304103 as tb1_J304103"
        sql &= ",tb1.J304104 as tb1_J304104"
        sql &= ",tb1.J304105 as tb1_J304105"
        sql &= ",tb1.J304106 as tb1_J304106"
        sql &= ",tb1.J304107 as tb1_J304107"
        sql &= ",tb1.J304401 as tb1_J304401"
        sql &= ",tb1.J304402 as tb1_J304402"
        sql &= ",tb1.J304403 as tb1_J304403"
        sql &= ",tb1.J304404 as tb1_J304404"
        sql &= ",tb1.J304405 as tb1_J304405"
        sql &= ",tb1.J304406 as tb1_J304406"
        sql &= ",tb1.J304407 as tb1_J304407"
        sql &= ",tb1.J304501 as tb1_J304501"
        sql &= ",tb1.J304502 as tb1_J304502"
        sql &= ",tb1.J304503 as tb1_J304503"
        sql &= ",tb1.J304504 as tb1_J304504"
        sql &= ",tb1.J304505 as tb1_J304505"
        sql &= ",tb1.J304506 as tb1_J304506"
        sql &= ",tb1.J304507 as tb1_J304507"

        sql &= " from JISY07022 as tb1"

        ' gikbn1 chooses the insurer scope. With 0, only rows whose HCD equals InsurerNumber are
        ' kept; with 1, rows are kept whose insurer has SEL = 1 in 保険者マスタ for the same TCD and
        ' HCD. Any other value matches no row, so nothing is updated and the method still returns
        ' True. Only DIV 0 rows of the current FiscalYear and PrefectureNumber are touched.
        sql &= "  where tb1.NENDO =  '" & FiscalYear & "' " _
        & " and " & " tb1.TCD =  " & PrefectureNumber.ToString & " " _
        & " and " & " ((tb1.HCD =  " & InsurerNumber.ToString & " " _
        & " and " & "  " & gikbn1.ToString & " = 0) or ( (select SEL from 保険者マスタ where " _
        & " TCD = tb1.TCD " _
        & " and " & " HCD = tb1.HCD) " _
        & " = 1 " _
        & " and " & "  " & gikbn1.ToString & "= 1)) " _
        & " and " & " tb1.DIV = 00 "

        Try
            r = _database.ExecuteSql2(sql)
            ' An empty result skips the loop entirely and still counts as success.
            If r.HasRows Then
                Dim sql2 As String
                While r.Read
                    sql2 = "UPDATE JISY07022 SET "
                    ' The key columns are written back with the values just read, so they stay as
                    ' they were; the row itself is picked by PKSEQ at the end of the statement.
                    sql2 &= " NENDO =  '" & EscapeLiteral(r.Item("tb1_NENDO")) & "'"
                    sql2 &= ",TCD =  " & r.Item("tb1_TCD")
                    sql2 &= ",HCD =  " & r.Item("tb1_HCD")
                    sql2 &= ",DIV =  " & r.Item("tb1_DIV")
                    sql2 &= ",CHKKEY =  '" & EscapeLiteral(r.Item("tb1_CHKKEY")) & "'"
                    ' Text columns J3001, J3002, J3003, J3004 and J3040 of every slot 01 to 07
                    ' become empty strings.
                    sql2 &= ",J300101 =  ''"
                    sql2 &= ",J300102 =  ''"
                    sql2 &= ",J300103 =  ''"
                    sql2 &= ",J300104 =  ''"
                    sql2 &= ",J300105 =  ''"
                    sql2 &= ",J300106 =  ''"
                    sql2 &= ",J300107 =  ''"
                    sql2 &= ",J300201 =  ''"
                    sql2 &= ",J300202 =  ''"
                    sql2 &= ",J300203 =  ''"
                    sql2 &= ",J300204 =  ''"
                    sql2 &= ",J300205 =  ''"
                    sql2 &= ",J300206 =  ''"
                    sql2 &= ",J300207 =  ''"
                    sql2 &= ",J300301 =  ''"
                    sql2 &= ",J300302 =  ''"
                    sql2 &= ",J300303 =  ''"
                    sql2 &= ",J300304 =  ''"
                    sql2 &= ",J300305 =  ''"
                    sql2 &= ",J300306 =  ''"
                    sql2 &= ",J300307 =  ''"
                    sql2 &= ",J300401 =  ''"
                    sql2 &= ",J300402 =  ''"
                    sql2 &= ",J300403 =  ''"
                    sql2 &= ",J300404 =  ''"
                    sql2 &= ",J300405 =  ''"
                    sql2 &= ",J300406 =  ''"
                    sql2 &= ",J300407 =  ''"
                    sql2 &= ",J304001 =  ''"
                    sql2 &= ",J304002 =  ''"
                    sql2 &= ",J304003 =  ''"
                    sql2 &= ",J304004 =  ''"
                    sql2 &= ",J304005 =  ''"
                    sql2 &= ",J304006 =  ''"
                    sql2 &= ",J304007 =  ''"
                    ' Numeric columns J3041, J3044 and J3045 of every slot 01 to 07 become 0.
                    sql2 &= ",J304101 =  " & 0
                    sql2 &= ",J304102 =  " & 0
                    sql2 &= ",J304103 =  " & 0
                    sql2 &= ",J304104 =  " & 0
                    sql2 &= ",J304105 =  " & 0
                    sql2 &= ",J304106 =  " & 0
                    sql2 &= ",J304107 =  " & 0
                    sql2 &= ",J304401 =  " & 0
                    sql2 &= ",J304402 =  " & 0
                    sql2 &= ",J304403 =  " & 0
                    sql2 &= ",J304404 =  " & 0
                    sql2 &= ",J304405 =  " & 0
                    sql2 &= ",J304406 =  " & 0
                    sql2 &= ",J304407 =  " & 0
                    sql2 &= ",J304501 =  " & 0
                    sql2 &= ",J304502 =  " & 0
                    sql2 &= ",J304503 =  " & 0
                    sql2 &= ",J304504 =  " & 0
                    sql2 &= ",J304505 =  " & 0
                    sql2 &= ",J304506 =  " & 0
                    sql2 &= ",J304507 =  " & 0
                    ' PKSEQ is spliced unquoted, as a number.
                    sql2 &= " where PKSEQ = " & r.Item("tb1_PKSEQ") & ";"

                    ' Each row is updated on its own while the reader is still open. If a later
                    ' update throws, the rows already updated stay changed, because this method
                    ' opens no transaction.
                    _database.ExecuteSql(sql2)
                End While
            End If
            ' Reached only when every query and update completed without an exception.
            ret = True
        Catch ex As Exception
            ' Failures are rethrown with the method name prefixed and the original exception kept
            ' as the inner exception, so callers see an exception rather than a False result.
            Throw New Exception("J06021更32 " & ex.Message, ex)
        Finally
            ' Runs on both success and failure, closing the select's reader.
            If r IsNot Nothing Then r.Dispose()
        End Try

        Return ret

    End Function
    ''' <summary>
    ''' J06021更33 J表JISY07022の保険者単位返戻提出に品目別情報を設定
    ''' </summary>
    Public Function J06021更33(ByVal gikbn1 As Integer) As Boolean
        Dim r As OdbcDataReader = Nothing
        Dim ret As Boolean = False

        Dim sql As String = "select "
        sql &= " tb1.PKSEQ as tb1_PKSEQ"
        sql &= ",tb1.NENDO as tb1_NENDO"
        sql &= ",tb1.TUKI as tb1_TUKI"
        sql &= ",tb1.TCD as tb1_TCD"
        sql &= ",tb1.HCD as tb1_HCD"
        sql &= ",tb1.DIV as tb1_DIV"
        sql &= ",tb1.CHKKEY as tb1_CHKKEY"
        sql &= ",tb1.J300101 as tb1_J300101"
        sql &= ",tb1.J300102 as tb1_J300102"
        sql &= ",tb1.J300103 as tb1_J300103"
        sql &= ",tb1.J300104 as tb1_J300104"
        sql &= ",tb1.J300105 as tb1_J300105"
        sql &= ",tb1.J300106 as tb1_J300106"
        sql &= ",tb1.J300107 as tb1_J300107"
        sql &= ",tb1.J300201 as tb1_J300201"
        sql &= ",tb1.J300202 as tb1_J300202"
        sql &= ",tb1.J300203 as tb1_J300203"
        sql &= ",tb1.J300204 as tb1_J300204"
        sql &= ",tb1.J300205 as tb1_J300205"
        sql &= ",tb1.J300206 as tb1_J300206"
        sql &= ",tb1.J300207 as tb1_J300207"
        sql &= ",tb1.J300301 as tb1_J300301"
        sql &= ",tb1.J300302 as tb1_J300302"
        sql &= ",tb1.J300303 as tb1_J300303"
        sql &= ",tb1.J300304 as tb1_J300304"
        sql &= ",tb1.J300305 as tb1_J300305"
        sql &= ",tb1.J300306 as tb1_J300306"
        sql &= ",tb1.J300307 as tb1_J300307"
        sql &= ",tb1.J300401 as tb1_J300401"
        sql &= ",tb1.J300402 as tb1_J300402"
        sql &= ",tb1.J300403 as tb1_J300403"
        sql &= ",tb1.J300404 as tb1_J300404"
        sql &= ",tb1.J300405 as tb1_J300405"
        sql &= ",tb1.J300406 as tb1_J300406"
        sql &= ",tb1.J300407 as tb1_J300407"
        sql &= ",tb1.J304001 as tb1_J304001"
        sql &= ",tb1.J304002 as tb1_J304002"
        sql &= ",tb1.J304003 as tb1_J304003"
        sql &= ",tb1.J304004 as tb1_J304004"
        sql &= ",tb1.J304005 as tb1_J304005"
        sql &= ",tb1.J304006 as tb1_J304006"
        sql &= ",tb1.J304007 as tb1_J304007"
        sql &= ",tb1.J304101 as tb1_J304101"
        sql &= ",tb1.J304102 as tb1_J304102"
        sql &= ",tb1.J304103 as tb1_J304103"
        sql &= ",tb1.J304104 as tb1_J304104"
        sql &= ",tb1.J304105 as tb1_J304105"
        sql &= ",tb1.J304106 as tb1_J304106"
        sql &= ",tb1.J304107 as tb1_J304107"
        sql &= ",tb1.J304401 as tb1_J304401"
        sql &= ",tb1.J304402 as tb1_J304402"
        sql &= ",tb1.J304403 as tb1_J304403"
        sql &= ",tb1.J304404 as tb1_J304404"
        sql &= ",tb1.J304405 as tb1_J304405"
        sql &= ",tb1.J304406 as tb1_J304406"
        sql &= ",tb1.J304407 as tb1_J304407"
        sql &= ",tb1.J304501 as tb1_J304501"
        sql &= ",tb1.J304502 as tb1_J304502"
        sql &= ",tb1.J304503 as tb1_J304503"
        sql &= ",tb1.J304504 as tb1_J304504"
        sql &= ",tb1.J304505 as tb1_J304505"
        sql &= ",tb1.J304506 as tb1_J304506"
        sql &= ",tb1.J304507 as tb1_J304507"

        sql &= ",tb2.DIV as tb2_DIV"
        sql &= ",tb2.J0001 as tb2_J0001"
        sql &= ",tb2.J0002 as tb2_J0002"
        sql &= ",tb2.J0003 as tb2_J0003"
        sql &= ",tb2.J0004 as tb2_J0004"
        sql &= ",tb2.J0040 as tb2_J0040"
        sql &= ",tb2.J0041 as tb2_J0041"
        sql &= ",tb2.J0044 as tb2_J0044"

        sql &= " from JISY07022 as tb1"

        ' Each JISY07022 row pairs with every work row that has the same NENDO, TCD and HCD. A
        ' single tb1 row can therefore come back several times, once per work-row DIV.
        sql &= " inner join JISY07WK as tb2 " _
        & "on " & "tb1.NENDO = " & " tb2.NENDO " _
        & "and " & "tb1.TCD = " & " tb2.TCD " _
        & "and " & "tb1.HCD = " & " tb2.HCD"

        ' Same scope filter as J06021更32. tb2.DIV <= 7 caps the slot suffix built below at 07, the
        ' highest column group.
        sql &= "  where tb1.NENDO =  '" & FiscalYear & "' " _
        & " and " & " tb1.TCD =  " & PrefectureNumber.ToString & " " _
        & " and " & " ((tb1.HCD =  " & InsurerNumber.ToString & " " _
        & " and " & "  " & gikbn1.ToString & " = 0) or ( (select SEL from 保険者マスタ where " _
        & " TCD = tb1.TCD " _
        & " and " & " HCD = tb1.HCD) " _
        & " = 1 " _
        & " and " & "  " & gikbn1.ToString & "= 1))" _
        & " and " & " tb1.NENDO = tb2.NENDO " _
        & " and " & " tb1.TCD = tb2.TCD " _
        & " and " & " tb1.HCD = tb2.HCD " _
        & " and " & " tb1.DIV = 00" _
        & " and " & "tb2.DIV <= 7"

        Try
            r = _database.ExecuteSql2(sql)
            If r.HasRows Then
                Dim sql2 As String
                While r.Read
                    Dim tb2_Div As Integer
                    Dim tb2_j0041 As Decimal
                    Dim tb2_j0044 As Decimal

                    ' The implicit conversion from the reader value to Decimal throws
                    ' InvalidCastException on a null J0041, which the Catch below wraps.
                    tb2_j0041 = r.Item("tb2_J0041")
                    ' J0044 is rounded to four decimal places with ROUND_OFF before it is stored.
                    ' The product below also uses this rounded value, not the raw one.
                    tb2_j0044 = _common.Round(r.Item("tb2_J0044"), 4, enmRoundType.ROUND_OFF)

                    sql2 = "UPDATE JISY07022 SET "
                    sql2 &= " NENDO =  '" & EscapeLiteral(r.Item("tb1_NENDO")) & "'"
                    sql2 &= ",TCD =  " & r.Item("tb1_TCD")
                    sql2 &= ",HCD =  " & r.Item("tb1_HCD")
                    sql2 &= ",DIV =  " & r.Item("tb1_DIV")
                    sql2 &= ",CHKKEY =  '" & EscapeLiteral(r.Item("tb1_CHKKEY")) & "'"

                    ' The work row's DIV picks the slot: formatted with "d2", DIV 3 gives "03", so
                    ' the values land in J300103, J300203, J300303, J300403 and J304003.
                    tb2_Div = r.Item("tb2_DIV")
                    ' Text values from the work row are quoted and escaped; slots for other DIV
                    ' values are not mentioned, so this update leaves them as they are.
                    sql2 &= ",J3001" & tb2_Div.ToString("d2") & "=" & "'" & EscapeLiteral(r.Item("tb2_J0001")) & "'"
                    sql2 &= ",J3002" & tb2_Div.ToString("d2") & "=" & "'" & EscapeLiteral(r.Item("tb2_J0002")) & "'"
                    sql2 &= ",J3003" & tb2_Div.ToString("d2") & "=" & "'" & EscapeLiteral(r.Item("tb2_J0003")) & "'"
                    sql2 &= ",J3004" & tb2_Div.ToString("d2") & "=" & "'" & EscapeLiteral(r.Item("tb2_J0004")) & "'"

                    sql2 &= ",J3040" & tb2_Div.ToString("d2") & "=" & "'" & EscapeLiteral(r.Item("tb2_J0040")) & "'"
                    ' Decimal values are spliced unquoted, as numbers.
                    sql2 &= ",J3041" & tb2_Div.ToString("d2") & "=" & tb2_j0041
                    sql2 &= ",J3044" & tb2_Div.ToString("d2") & "=" & tb2_j0044
                    ' J3045 holds the product of J0041 and the rounded J0044, passed to Round with
                    ' zero places and ROUND_DOWN. For example, J0041 = 12 and a rounded J0044 of
                    ' 1.2346 give 14.8152 before that rounding.
                    sql2 &= ",J3045" & tb2_Div.ToString("d2") & "=" & _common.Round(tb2_j0041 * tb2_j0044, 0, enmRoundType.ROUND_DOWN)

                    ' Several work rows for the same tb1 row each send their own UPDATE on the
                    ' same PKSEQ, each filling a different slot. If two work rows share a DIV, the
                    ' one read last wins.
                    sql2 &= " where PKSEQ = " & r.Item("tb1_PKSEQ") & ";"

                    ' As in J06021更32, updates run one per joined row with no transaction, so a
                    ' failure part way leaves the earlier slots already written.
                    _database.ExecuteSql(sql2)
                End While
            End If
            ' Success is signalled only after every joined row has been written.
            ret = True
        Catch ex As Exception
            ' Same wrapping as J06021更32: the caller receives an exception naming this method
            ' instead of a False result.
            Throw New Exception("J06021更33 " & ex.Message, ex)
        Finally
            ' Disposes the reader on every path out of the Try.
            If r IsNot Nothing Then r.Dispose()
        End Try

        Return ret

    End Function
End Class
