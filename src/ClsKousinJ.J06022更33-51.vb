' Recomputes columns of the yearly tables JISY07022 and JISY07021 for the fiscal year, prefecture
' and insurer held on the instance (FiscalYear, PrefectureNumber, InsurerNumber), whose values are
' concatenated straight into the SQL, so they must hold the target keys before either call. Both
' methods build one SELECT whose WHERE clause uses gikbn1 to target either the single insurer
' InsurerNumber (0) or every insurer flagged SEL = 1 in 保険者マスタ (1). Each then walks the reader and
' issues one UPDATE per row, keyed by PKSEQ, through _database.ExecuteSql. J06022更33 copies
' work-table values from JISY07WK into the column group picked by each work row's DIV. J06022更51
' derives subtotals and totals from the row's own columns plus two Refer2 lookups on JISY0912A.
Partial Public Class ClsKousinJ

#Region "イベント、プロパティ、変数定義"
    '都道府県コード
    '保険者コード
    '年度
#End Region

#Region "J060更新関連"

    ''' <summary>
    ''' JISY07WK の値で JISY07022 を更新する
    ''' </summary>
    Public Overloads Function J06022更33(ByVal gikbn1 As Integer) As Boolean

        ' Declared outside the Try so the Finally block can dispose it whether the query or a
        ' later update fails.
        Dim reader As Odbc.OdbcDataReader = Nothing

        ' Stays False until the whole loop finishes; because the Catch rethrows, the method
        ' returns True whenever it returns normally, and failures surface only as exceptions.
        Dim Result As Boolean = False

        ' The tb1_/tb2_ aliases keep the columns both tables share (NENDO, TCD, HCD, DIV) apart
        ' when they are read by name below.
        Dim sql As String = "select "
        sql += " tb1.PKSEQ as tb1_PKSEQ"
        sql += ",tb1.NENDO as tb1_NENDO"
        sql += ",tb1.TUKI as tb1_TUKI"
        sql += ",tb1.TCD as tb1_TCD"
        sql += ",tb1.HCD as tb1_HCD"
        sql += ",tb1.DIV as tb1_DIV"
        sql += ",tb1.CHKKEY as tb1_CHKKEY"
        sql += ",tb1.J300101 as tb1_J300101"
        sql += ",tb1.J300102 as tb1_J300102"
        sql += ",tb1.J300103 as tb1_J300103"
        sql += ",tb1.J300104 as tb1_J300104"
        sql += ",tb1.J300105 as tb1_J300105"
        sql += ",tb1.J300106 as tb1_J300106"
        sql += ",tb1.J300107 as tb1_J300107"
        sql += ",tb1.J300201 as tb1_J300201"
        sql += ",tb1.J300202 as tb1_J300202"
        sql += ",tb1.J300203 as tb1_J300203"
        sql += ",tb1.J300204 as tb1_J300204"
        sql += ",tb1.J300205 as tb1_J300205"
        sql += ",tb1.J300206 as tb1_J300206"
        sql += ",tb1.J300207 as tb1_J300207"
        sql += ",tb1.J300301 as tb1_J300301"
        sql += ",tb1.J300302 as tb1_J300302"
        sql += ",tb1.J300303 as tb1_J300303"
        sql += ",tb1.J300304 as tb1_J300304"
        sql += ",tb1.J300305 as tb1_J300305"
        sql += ",tb1.J300306 as tb1_J300306"
        sql += ",tb1.J300307 as tb1_J300307"
        sql += ",tb1.J300401 as tb1_J300401"
        sql += ",tb1.J300402 as tb1_J300402"
        sql += ",tb1.J300403 as tb1_J300403"
        sql += ",tb1.J300404 as tb1_J300404"
        sql += ",tb1.J300405 as tb1_J300405"
        sql += ",tb1.J300406 as tb1_J300406"
        sql += ",tb1.J300407 as tb1_J300407"
        sql += ",tb1.J304001 as tb1_J304001"
        sql += ",tb1.J304002 as tb1_J304002"
        sql += ",tb1.J304003 as tb1_J304003"
        sql += ",tb1.J304004 as tb1_J304004"
        sql += ",tb1.J304005 as tb1_J304005"
        sql += ",tb1.J304006 as tb1_J304006"
        sql += ",tb1.J304007 as tb1_J304007"
        sql += ",tb1.J304101 as tb1_J304101"
        sql += ",tb1.J304102 as tb1_J304102"
        sql += ",tb1.J304103 as tb1_J304103"
        sql += ",tb1.J304104 as tb1_J304104"
        sql += ",tb1.J304105 as tb1_J304105"
        sql += ",tb1.J304106 as tb1_J304106"
        sql += ",tb1.J304107 as tb1_J304107"
        sql += ",tb1.J304401 as tb1_J304401"
        sql += ",tb1.J304402 as tb1_J304402"
        sql += ",tb1.J304403 as tb1_J304403"
        sql += ",tb1.J304404 as tb1_J304404"
        sql += ",tb1.J304405 as tb1_J304405"
        sql += ",tb1.J304406 as tb1_J304406"
        sql += ",tb1.J304407 as tb1_J304407"
        sql += ",tb1.J304501 as tb1_J304501"
        sql += ",tb1.J304502 as tb1_J304502"
        sql += ",tb1.J304503 as tb1_J304503"
        sql += ",tb1.J304504 as tb1_J304504"
        sql += ",tb1.J304505 as tb1_J304505"
        sql += ",tb1.J304506 as tb1_J304506"
        sql += ",tb1.J304507 as tb1_J304507"
        ' tb2.DIV picks which of the seven column groups in JISY07022 receives this work row's
        ' values; the J0001 to J0044 fields are the values copied.
        sql += ",tb2.DIV as tb2_DIV"
        sql += ",tb2.J0001 as tb2_J0001"
        sql += ",tb2.J0002 as tb2_J0002"
        sql += ",tb2.J0003 as tb2_J0003"
        sql += ",tb2.J0004 as tb2_J0004"
        sql += ",tb2.J0040 as tb2_J0040"
        sql += ",tb2.J0041 as tb2_J0041"
        sql += ",tb2.J0044 as tb2_J0044"
        sql += " from JISY07022 as tb1"
        ' Each JISY07022 row is paired with every JISY07WK row of the same year, prefecture and
        ' insurer, so one target row can appear once per work-row DIV.
        sql += " inner join JISY07WK as tb2 on tb1.NENDO =  tb2.NENDO and tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD"
        ' With gikbn1 = 0 only HCD = InsurerNumber matches; with gikbn1 = 1 only insurers whose
        ' 保険者マスタ SEL is 1 match; any other value satisfies neither branch, so nothing is updated
        ' and True is returned. An insurer with no master row yields a NULL subquery and is
        ' excluded. tb2.DIV <= 7 caps the column suffix at 07.
        sql += " " & " where tb1.NENDO =  '" & FiscalYear & "' " & " and  tb1.TCD =  " & PrefectureNumber.ToString & " " & " and  ((tb1.HCD =  " & InsurerNumber.ToString & _
        " and   " & gikbn1.ToString & " = 0) or ( (select SEL from 保険者マスタ where " & " TCD = tb1.TCD " & " and HCD = tb1.HCD)  = 1  and   " & _
        gikbn1.ToString & "= 1)) and  tb1.NENDO = tb2.NENDO  and  tb1.TCD = tb2.TCD  and  tb1.HCD = tb2.HCD  and  tb1.DIV = 01 and tb2.DIV <= 7"

        Try

            ' When the query returns no rows, HasRows is False, the loop is skipped and nothing is
            ' written.
            reader = _database.ExecuteSql2(sql)
            If reader.HasRows Then

                ' Declared as Decimal so the head count and unit price multiply without
                ' floating-point error.
                Dim J0041 As Decimal
                Dim J0044 As Decimal
                While reader.Read
                    J0041 = reader.Item("tb2_J0041")
                    ' The unit price is rounded to 4 decimals before it is stored and before the
                    ' multiplication, so the stored J3044xx and the derived J3045xx come from the
                    ' same value.
                    J0044 = _common.Round(reader.Item("tb2_J0044"), 4, enmRoundType.ROUND_OFF)
                    ' Key columns are rewritten with the values just read from the same row, and
                    ' text values have single quotes doubled so they stay inside their SQL
                    ' literals.
                    sql = "UPDATE JISY07022 SET "
                    sql += " NENDO =  '" & reader.Item("tb1_NENDO") & "'"
                    sql += ",TCD =  " & reader.Item("tb1_TCD")
                    sql += ",HCD =  " & reader.Item("tb1_HCD")
                    sql += ",DIV =  " & reader.Item("tb1_DIV")
                    sql += ",CHKKEY =  '" & reader.Item("tb1_CHKKEY").ToString().Replace("'", "''") & "'"

                    ' The work row's DIV becomes a two-digit column suffix: DIV 3 formats as "03",
                    ' so J0001 is written to J300103 and J0041 to J304103.
                    Dim nZero2 As Integer = reader.Item("tb2_DIV")
                    sql += ",J3001" & nZero2.ToString("d2") & "=" & "'" & reader.Item("tb2_J0001").ToString().Replace("'", "''") & "'"
                    sql += ",J3002" & nZero2.ToString("d2") & "=" & "'" & reader.Item("tb2_J0002").ToString().Replace("'", "''") & "'"
                    sql += ",J3003" & nZero2.ToString("d2") & "=" & "'" & reader.Item("tb2_J0003").ToString().Replace("'", "''") & "'"
                    sql += ",J3004" & nZero2.ToString("d2") & "=" & "'" & reader.Item("tb2_J0004").ToString().Replace("'", "''") & "'"
                    sql += ",J3040" & nZero2.ToString("d2") & "=" & "'" & reader.Item("tb2_J0040").ToString().Replace("'", "''") & "'"

                    ' Numeric values are appended without quotes.
                    sql += ",J3041" & nZero2.ToString("d2") & "=" & CStr(J0041)    '受診者数
                    sql += ",J3044" & nZero2.ToString("d2") & "=" & CStr(J0044)    '平均単価
                    ' The total is the head count times the already rounded unit price, rounded at
                    ' 0 places in ROUND_DOWN mode; e.g. 12 × 1234.5679 = 14814.8148 is what gets
                    ' rounded.
                    sql += ",J3045" & nZero2.ToString("d2") & "=" & _common.Round(J0041 * J0044, 0, enmRoundType.ROUND_DOWN)    '合計金額
                    ' PKSEQ identifies the single target row. If two work rows share a DIV for the
                    ' same key, the later UPDATE overwrites the earlier one's columns.
                    sql += " where PKSEQ = " & reader.Item("tb1_PKSEQ") & ";"

                    ' Each UPDATE is executed as soon as it is built, while the SELECT reader is
                    ' still open on the same _database object.
                    _database.ExecuteSql(sql)

                End While

            End If

            Result = True

        Catch ex As Exception
            ' The method name is prefixed to the message and the original exception is kept as
            ' InnerException, so callers can tell which update step failed.
            Throw New Exception("J06022更33 " & ex.Message, ex)
        Finally
            If reader IsNot Nothing Then
                reader.Dispose()
            End If
        End Try

        Return Result
    End Function

    ''' <summary>
    '''  人間ドックを更新する
    ''' </summary>
    Public Function J06022更51(ByVal gikbn1 As Integer) As Boolean

        ' As in J06022更33, declared outside the Try so Finally can always dispose it.
        Dim reader As Odbc.OdbcDataReader = Nothing

        Dim Result As Boolean = False

        ' Only JISY07021 is read here. Every value written back is computed from this row's own
        ' columns or from the Refer2 lookups below.
        Dim sql As String = "select "
        sql += " tb1.PKSEQ as tb1_PKSEQ"
        sql += ",tb1.NENDO as tb1_NENDO"
        sql += ",tb1.TUKI as tb1_TUKI"
        sql += ",tb1.TCD as tb1_TCD"
        sql += ",tb1.HCD as tb1_HCD"
        sql += ",tb1.DIV as tb1_DIV"
        sql += ",tb1.CHKKEY as tb1_CHKKEY"
        sql += ",tb1.J2021 as tb1_J2021"
        sql += ",tb1.J2031 as tb1_J2031"
        sql += ",tb1.J200101 as tb1_J200101"
        sql += ",tb1.J200102 as tb1_J200102"
        sql += ",tb1.J200103 as tb1_J200103"
        sql += ",tb1.J200104 as tb1_J200104"
        sql += ",tb1.J200105 as tb1_J200105"
        sql += ",tb1.J200106 as tb1_J200106"
        sql += ",tb1.J200107 as tb1_J200107"
        sql += ",tb1.J200108 as tb1_J200108"
        sql += ",tb1.J200109 as tb1_J200109"
        sql += ",tb1.J200201 as tb1_J200201"
        sql += ",tb1.J200202 as tb1_J200202"
        sql += ",tb1.J200203 as tb1_J200203"
        sql += ",tb1.J200204 as tb1_J200204"
        sql += ",tb1.J200205 as tb1_J200205"
        sql += ",tb1.J200206 as tb1_J200206"
        sql += ",tb1.J200207 as tb1_J200207"
        sql += ",tb1.J200208 as tb1_J200208"
        sql += ",tb1.J200209 as tb1_J200209"
        sql += ",tb1.J200301 as tb1_J200301"
        sql += ",tb1.J200302 as tb1_J200302"
        sql += ",tb1.J200303 as tb1_J200303"
        sql += ",tb1.J200304 as tb1_J200304"
        sql += ",tb1.J200305 as tb1_J200305"
        sql += ",tb1.J200306 as tb1_J200306"
        sql += ",tb1.J200307 as tb1_J200307"
        sql += ",tb1.J200308 as tb1_J200308"
        sql += ",tb1.J200309 as tb1_J200309"
        sql += ",tb1.J200401 as tb1_J200401"
        sql += ",tb1.J200402 as tb1_J200402"
        sql += ",tb1.J200403 as tb1_J200403"
        sql += ",tb1.J200404 as tb1_J200404"
        sql += ",tb1.J200405 as tb1_J200405"
        sql += ",tb1.J200406 as tb1_J200406"
        sql += ",tb1.J200407 as tb1_J200407"
        sql += ",tb1.J200408 as tb1_J200408"
        sql += ",tb1.J200409 as tb1_J200409"
        sql += ",tb1.J204001 as tb1_J204001"
        sql += ",tb1.J204002 as tb1_J204002"
        sql += ",tb1.J204003 as tb1_J204003"
        sql += ",tb1.J204004 as tb1_J204004"
        sql += ",tb1.J204005 as tb1_J204005"
        sql += ",tb1.J204006 as tb1_J204006"
        sql += ",tb1.J204007 as tb1_J204007"
        sql += ",tb1.J204008 as tb1_J204008"
        sql += ",tb1.J204009 as tb1_J204009"
        sql += ",tb1.J204101 as tb1_J204101"
        sql += ",tb1.J204102 as tb1_J204102"
        sql += ",tb1.J204103 as tb1_J204103"
        sql += ",tb1.J204104 as tb1_J204104"
        sql += ",tb1.J204105 as tb1_J204105"
        sql += ",tb1.J204106 as tb1_J204106"
        sql += ",tb1.J204107 as tb1_J204107"
        sql += ",tb1.J204108 as tb1_J204108"
        sql += ",tb1.J204109 as tb1_J204109"
        sql += ",tb1.J204401 as tb1_J204401"
        sql += ",tb1.J204402 as tb1_J204402"
        sql += ",tb1.J204403 as tb1_J204403"
        sql += ",tb1.J204404 as tb1_J204404"
        sql += ",tb1.J204405 as tb1_J204405"
        sql += ",tb1.J204406 as tb1_J204406"
        sql += ",tb1.J204407 as tb1_J204407"
        sql += ",tb1.J204408 as tb1_J204408"
        sql += ",tb1.J204409 as tb1_J204409"
        sql += ",tb1.J204501 as tb1_J204501"
        sql += ",tb1.J204502 as tb1_J204502"
        sql += ",tb1.J204503 as tb1_J204503"
        sql += ",tb1.J204504 as tb1_J204504"
        sql += ",tb1.J204505 as tb1_J204505"
        sql += ",tb1.J204506 as tb1_J204506"
        sql += ",tb1.J204507 as tb1_J204507"
        sql += ",tb1.J204508 as tb1_J204508"
        sql += ",tb1.J204509 as tb1_J204509"
        sql += ",tb1.J2201 as tb1_J2201"
        sql += ",tb1.J2205 as tb1_J2205"
        sql += ",tb1.J2211 as tb1_J2211"
        sql += ",tb1.J2215 as tb1_J2215"
        sql += " from JISY07021 as tb1"
        ' Same gikbn1 insurer selection as in J06022更33, further limited to insurer codes 300
        ' through 887 inclusive and to rows with DIV 1.
        sql += " " & " where tb1.NENDO =  '" & FiscalYear & "' " & " and  tb1.TCD =  " & PrefectureNumber.ToString & " " & " and  ((tb1.HCD =  " & InsurerNumber.ToString & _
        " and   " & gikbn1.ToString & " = 0) or ( (select SEL from 保険者マスタ where " & " TCD = tb1.TCD " & " and HCD = tb1.HCD)  = 1  and   " & _
        gikbn1.ToString & "= 1)) " & _
        " and  tb1.HCD between 300 and 887 " & _
        " and  tb1.DIV = 01 "

        Try

            ' With no matching rows the loop is skipped and the method still returns True.
            reader = _database.ExecuteSql2(sql)
            If reader.HasRows Then

                While reader.Read
                    Dim dtNendo As Date        '年度
                    Dim J2021 As Decimal   '平成〇年度入院時医療食事負担標準自己負担額<全職員>（特例措置以外）
                    Dim J2031 As Decimal   '平成〇年度入院時食事療養標準負担額（70・75歳以上一般所得者）<全職員>（特例措置）
                    Dim J200101 As Decimal
                    Dim J200102 As Decimal
                    Dim J200103 As Decimal
                    Dim J200104 As Decimal
                    Dim J200105 As Decimal
                    Dim J200106 As Decimal
                    Dim J200107 As Decimal
                    Dim J200108 As Decimal
                    Dim J200109 As Decimal
                    Dim J204501 As Decimal
                    Dim J204502 As Decimal
                    Dim J204503 As Decimal
                    Dim J204504 As Decimal
                    Dim J204505 As Decimal
                    Dim J204506 As Decimal
                    Dim J204507 As Decimal
                    Dim J204508 As Decimal
                    Dim J204509 As Decimal

                    Dim J22first As Decimal    '人間ドック一般の小計＝6歳未満の乳幼児～再掲のうち退職被保険者及び被扶養者
                    Dim J22x As Decimal    '人間ドック乳幼児の小計＝入院時生活療養費及び食事療養費の額＜一般＞(特例措置以外)
                    dtNendo = reader.Item("tb1_NENDO")

                    ' Refer2 is given the table JISY0912A, a column expression built from sums and
                    ' differences, and a condition built from this row's NENDO, TCD and HCD; its
                    ' result is converted to Decimal. J2031 uses a second expression of the same
                    ' kind.
                    J2021 = Refer2("JISY0912A", "J0011-J0015+J0071-J0075+J0171-J0175", "NENDO = '" & reader.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader.Item("tb1_TCD") & " And " & "HCD" & " = " & reader.Item("tb1_HCD"), "")
                    J2031 = Refer2("JISY0912A", "J0031-J0035+J0051-J0055+J0091-J0095+J0111-J0115+J0161-J0165", "NENDO = '" & reader.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader.Item("tb1_TCD") & " And " & "HCD" & " = " & reader.Item("tb1_HCD"), "")

                    ' The variables named J2001xx are loaded from the J2041xx columns, not from
                    ' J2001xx. A NULL in any of these columns makes the implicit Decimal
                    ' conversion throw, which surfaces through the Catch below.
                    J200101 = reader.Item("tb1_J204101")
                    J200102 = reader.Item("tb1_J204102")
                    J200103 = reader.Item("tb1_J204103")
                    J200104 = reader.Item("tb1_J204104")
                    J200105 = reader.Item("tb1_J204105")
                    J200106 = reader.Item("tb1_J204106")
                    J200107 = reader.Item("tb1_J204107")
                    J200108 = reader.Item("tb1_J204108")
                    J200109 = reader.Item("tb1_J204109")
                    ' J22first is the sum of the nine columns J204101 to J204109 and is written to
                    ' J2201.
                    J22first = J200101 + J200102 + J200103 + J200104 + J200105 + J200106 + J200107 + J200108 + J200109
                    J204501 = reader.Item("tb1_J204501")
                    J204502 = reader.Item("tb1_J204502")
                    J204503 = reader.Item("tb1_J204503")
                    J204504 = reader.Item("tb1_J204504")
                    J204505 = reader.Item("tb1_J204505")
                    J204506 = reader.Item("tb1_J204506")
                    J204507 = reader.Item("tb1_J204507")
                    J204508 = reader.Item("tb1_J204508")
                    J204509 = reader.Item("tb1_J204509")
                    ' J22x is the sum of the nine columns J204501 to J204509 and is written to
                    ' J2205.
                    J22x = J204501 + J204502 + J204503 + J204504 + J204505 + J204506 + J204507 + J204508 + J204509


                    ' Key columns are rewritten with their own values, quote-escaped for CHKKEY;
                    ' the computed columns are appended unquoted as numbers.
                    sql = "UPDATE JISY07021 SET "
                    sql += " NENDO =  '" & reader.Item("tb1_NENDO") & "'"
                    sql += ",TCD =  " & reader.Item("tb1_TCD")
                    sql += ",HCD =  " & reader.Item("tb1_HCD")
                    sql += ",DIV =  " & reader.Item("tb1_DIV")
                    sql += ",CHKKEY =  '" & reader.Item("tb1_CHKKEY").ToString().Replace("'", "''") & "'"
                    sql += ",J2021 =  " & CStr(J2021)

                    sql += ",J2031 =  " & CStr(J2031)
                    sql += ",J2201 =  " & CStr(J22first)
                    sql += ",J2205 =  " & CStr(J22x)
                    ' The two grand totals share J2021 + J2031 and differ only in the subtotal
                    ' added; e.g. J2021 = 100, J2031 = 50, J22first = 30 and J22x = 20 give J2211
                    ' = 180 and J2215 = 170.
                    sql += ",J2211 =  " & CStr(J2021 + J2031 + J22first)
                    sql += ",J2215 =  " & CStr(J2021 + J2031 + J22x)
                    ' PKSEQ identifies the single row being rewritten, which is the same row the
                    ' values were read from.
                    sql += " where PKSEQ = " & reader.Item("tb1_PKSEQ") & ";"


                    ' Executed per row while the reader is still open, so each row's update is
                    ' issued before the next row is read.
                    _database.ExecuteSql(sql)

                End While

            End If

            Result = True

        Catch ex As Exception
            ' The method name is prefixed to the message and the original exception is kept as
            ' InnerException.
            Throw New Exception("J06022更51 " & ex.Message, ex)
        Finally
            ' Runs on both success and failure, so the reader opened by ExecuteSql2 is disposed
            ' before the method returns or rethrows.
            If reader IsNot Nothing Then
                reader.Dispose()
            End If
        End Try

        Return Result
    End Function


#End Region

End Class
