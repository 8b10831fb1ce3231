' Rebuilds the work table JISY07WK for the current fiscal year and prefecture from the JISY08F111
' rows of the chosen insurers. The table is emptied first. Qualifying rows are then read one at a
' time, and each becomes one insert. Amounts for each inserted row come from Refer2 lookups into
' JISY08KF731 and JISY08F111. Each lookup adds the value for the row's DIV to the value for
' DIV+18.
Partial Public Class ClsKousinJ
    ''' <summary>
    ''' gikbn1 chooses the insurer filter. With 0, only InsurerNumber's rows are taken. With 1, rows
    ''' of every insurer whose SEL is 1 in 保険者マスタ are taken. Any other value makes both branches
    ''' false, so no rows are selected.
    ''' </summary>
    Public Function J060121更31(gikbn1 As Integer) As Boolean
        Dim sR As Odbc.OdbcDataReader = Nothing  '作業用レコードセット
        ' Stays False until the loop finishes. Every error is rethrown, so whenever the function
        ' returns, it returns True.
        Dim 処理フラグ As Boolean = False

        Dim sql As String

        ''作業用データ「JISY07WK」をクリア
        _database.ExecuteSql("Delete From JISY07WK")

        'SQL文の編集
        sql = "select "
        ' The tb1_ aliases are the names the reader is indexed by below, so an alias and its
        ' sR(...) lookup must be renamed together.
        sql = sql & " tb1.NENDO as tb1_NENDO"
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
        sql = sql & ",tb1.J0017 as tb1_J0017"
        sql = sql & ",tb1.J0011 as tb1_J0011"
        sql = sql & ",tb1.J0014 as tb1_J0014"
        sql = sql & " from JISY08F111 as tb1"

        ' Rows also need a non-empty J0010, HCD from 300 to 887 and DIV from 1 to 18. J0011 must
        ' be nonzero either on the row itself or on its partner row with DIV+18. For example, a
        ' DIV 5 row with J0011 = 0 still qualifies if the DIV 23 row has a nonzero J0011. The
        ' gikbn1 tests are compared as literals inside SQL, such as "0 = 0".
        sql = sql & "  where tb1.NENDO =  " & "'" & FiscalYear & "'" & " " & " and" & " " & " tb1.TCD =  " & PrefectureNumber.ToString & " " & " and" & " " & " ((tb1.HCD =  " & InsurerNumber.ToString & "" & " " & " and   " & gikbn1.ToString & " = 0) or" & " " _
                            & "( (select SEL from 保険者マスタ where" & " " & " TCD = tb1.TCD" & " " & " and" & " " & " HCD = tb1.HCD)" & " " & " = 1" & " " & " and   " & gikbn1.ToString & "= 1))" & " " _
                            & " and" & " " & " tb1.J0010<>''" & " " & " and" & " " & " tb1.HCD between 300 and 887" & " " & " and" & " " & " tb1.DIV between 01 and 18" & " " _
                            & " and" & " " & " (tb1.J0011<>0" & " " & " or" & " " & " ( (select J0011 from JISY08F111 where" & " " & " NENDO = tb1.NENDO" & " " & " and" & " " & " TCD = tb1.TCD" & " " & " and" & " " & " HCD = tb1.HCD" _
                             & " " & " and" & " " & " DIV = tb1.DIV+18) <>0)) "


        Try
            ' The reader stays open for the whole loop and is closed in Finally.
            sR = _database.ExecuteSql2(sql)  ' SQL文の実行

            ' With no matching rows, JISY07WK is left empty and the function still returns True.
            If sR.HasRows() Then

                Do While sR.Read()

                    'INSERT文の編集

                    sql = "insert into JISY07WK("
                    sql = sql & "  NENDO"
                    sql = sql & " ,TUKI"
                    sql = sql & " ,TCD"
                    sql = sql & " ,HCD"
                    sql = sql & " ,DIV"
                    sql = sql & " ,CHKKEY"
                    sql = sql & " ,J0001"
                    sql = sql & " ,J0002"
                    sql = sql & " ,J0003"
                    sql = sql & " ,J0004"
                    ' Values are positional. The values after J0004 fill J0040 through J0041SORT
                    ' in this order, so adding or moving a column means moving its value too.
                    sql = sql & " ,J0040"
                    sql = sql & " ,J0041"
                    sql = sql & " ,J0042"
                    sql = sql & " ,J0044"
                    sql = sql & " ,J0045"
                    sql = sql & " ,J0341"
                    sql = sql & " ,J0345"
                    sql = sql & " ,J0641"
                    sql = sql & " ,J0645"
                    sql = sql & " ,J0041SORT"
                    sql = sql & ")"
                    sql = sql & " values("

                    '年度
                    sql = sql & " '" & SqlText(sR("tb1_NENDO")) & "'"

                    '月
                    sql = sql & "," & IIf(IsDBNull(sR("tb1_TUKI")), "null", "'" & SqlText(sR("tb1_TUKI")) & "'")

                    '都道府県
                    sql = sql & "," & sR("tb1_TCD").ToString

                    '保険者番号
                    sql = sql & "," & sR("tb1_HCD").ToString

                    '診療年月
                    sql = sql & ",'" & SqlText(sR("tb1_DIV")) & "'"

                    '被保険者番号
                    sql = sql & ",'" & SqlText(sR("tb1_CHKKEY")) & "'"

                    '患者氏名
                    sql = sql & ",'" & SqlText(sR("tb1_J0001")) & "'"

                    '入院入力区分
                    sql = sql & ",'" & SqlText(sR("tb1_J0002")) & "'"

                    '食事区分
                    sql = sql & ",'" & SqlText(sR("tb1_J0003")) & "'"

                    '生活療養区分
                    sql = sql & ",'" & SqlText(sR("tb1_J0004")) & "'"

                    'レセプト減点II当月（件数）
                    sql = sql & ",'" & SqlText(sR("tb1_J0010")) & "'"

                    'レセプト減点II当月（金額）
                    sql = sql & "," & Refer2("JISY08KF731", "J0011-J0014", "NENDO = '" & SqlText(sR("tb1_NENDO")) & "'" & " And " & "TCD" & " = " & sR("tb1_TCD") & " And " & "HCD" & " = " & sR("tb1_HCD") & " And " & "DIV" & " = " & sR("tb1_DIV") & " And " & "KBN" & " = " & "'7321'", "") + Refer2("JISY08KF731", "J0011-J0014", "NENDO = '" & SqlText(sR("tb1_NENDO")) & "'" & " And " & "TCD" & " = " & sR("tb1_TCD") & " And " & "HCD" & " = " & sR("tb1_HCD") & " And " & "DIV" & " = " & sR("tb1_DIV") + 18 & " And " & "KBN" & " = " & "'7321'", "") + 0 'レセプト減点II当月入院（金額）

                    'レセプト減点II当月入院食事（金額）
                    sql = sql & ",0"

                    'レセプト減点II当月（件数：入院外）
                    sql = sql & ",'" & sR("tb1_J0017") + 0 & "'"

                    'レセプト減点II当月（金額：入院外）
                    sql = sql & ",0" 'v2.1 add
                    ' Fills J0341 with the sum of the KBN '7322' lookups for DIV and DIV+18. In
                    ' VB, + binds tighter than &, so DIV 5 looks up 23.
                    sql = sql & "," & Refer2("JISY08KF731", "J0011-J0014", "NENDO = '" & SqlText(sR("tb1_NENDO")) & "'" & " And " & "TCD" & " = " & sR("tb1_TCD") & " And " & "HCD" & " = " & sR("tb1_HCD") & " And " & "DIV" & " = " & sR("tb1_DIV") & " And " & "KBN" & " = " & "'7322'", "") + Refer2("JISY08KF731", "J0011-J0014", "NENDO = '" & SqlText(sR("tb1_NENDO")) & "'" & " And " & "TCD" & " = " & sR("tb1_TCD") & " And " & "HCD" & " = " & sR("tb1_HCD") & " And " & "DIV" & " = " & sR("tb1_DIV") + 18 & " And " & "KBN" & " = " & "'7322'", "") + 0  'レセプト減点II当月（金額：入院外）

                    'レセプト減点II当月（件数：訪問看護）
                    sql = sql & ",0"

                    'レセプト減点II当月（金額：訪問看護）
                    sql = sql & "," & Refer2("JISY08KF731", "J0011-J0014", "NENDO = '" & SqlText(sR("tb1_NENDO")) & "'" & " And " & "TCD" & " = " & sR("tb1_TCD") & " And " & "HCD" & " = " & sR("tb1_HCD") & " And " & "DIV" & " = " & sR("tb1_DIV") & " And " & "KBN" & " = " & "'7323'", "") + Refer2("JISY08KF731", "J0011-J0014", "NENDO = '" & SqlText(sR("tb1_NENDO")) & "'" & " And " & "TCD" & " = " & sR("tb1_TCD") & " And " & "HCD" & " = " & sR("tb1_HCD") & " And " & "DIV" & " = " & sR("tb1_DIV") + 18 & " And " & "KBN" & " = " & "'7323'", "") + 0  'レセプト減点II当月（金額：訪問看護）
                    ' This 0 fills J0645. The J0641 value before it is the same DIV plus DIV+18
                    ' sum for KBN '7323'.
                    sql = sql & ",0" 'v2.1 add

                    '国保連査定点数計（入院外＋訪問看護）
                    sql = sql & "," & ((sR("tb1_J0011") - sR("tb1_J0014")) + (Refer2("JISY08F111", "J0011-J0014", "NENDO = '" & SqlText(sR("tb1_NENDO")) & "'" & " And " & "TCD" & " = " & sR("tb1_TCD") & " And " & "HCD" & " = " & sR("tb1_HCD") & " And " & "DIV" & " = " & sR("tb1_DIV") + 18, "")) + 0) 'レセプト減点II当月入院（金額）

                    'INSERT文の実行
                    sql = sql & ");"
                    ' Each source row is inserted with its own statement. A failure partway
                    ' through leaves the rows inserted so far in JISY07WK.
                    _database.ExecuteSql(sql)

                Loop
            End If

            処理フラグ = True

        Catch ex As Exception
            ' Prefixes the method name and keeps the original exception as InnerException.
            Throw New Exception("J060121更31 " & ex.Message, ex)

        Finally
            ' sR is still Nothing if ExecuteSql2 threw, hence the check before Dispose.
            If sR IsNot Nothing Then
                sR.Dispose()
            End If
        End Try

        ' Reached only after the Try block completed, so 処理フラグ is True here.
        Return 処理フラグ
    End Function

End Class
