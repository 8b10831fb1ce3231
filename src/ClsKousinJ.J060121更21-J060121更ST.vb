' Builds the insurer work table JISY07WK for the monthly update, then renumbers its rows.
' J060121更21 empties the work table and refills it from the JISY08F21C rows of the current
' FiscalYear and PrefectureNumber, adding totals looked up through Refer2. J060121更ST then reads
' the filled table back and rewrites each row's DIV as a rank within its insurer. J060121更ST only
' sees rows that J060121更21 has written, so the two must run in that order on the same _database.
' Both build SQL by concatenating values, with text passed through SqlText.
Partial Public Class ClsKousinJ

#Region " 変数定義 "

#End Region

#Region " 資格・確認・回収・返戻管理表（年月別）月更新用 "

    ''' <summary> 資格・確認・回収・返戻管理表（年月別）月更新実行  </summary>
    Public Function J060121更21(ByVal gikbn1 As Integer) As Boolean

        ' Whenever this returns, it returns True; any failure is rethrown, so blnRtn is only a
        ' success flag.
        Dim dr As Odbc.OdbcDataReader = Nothing
        Dim blnRtn As Boolean = False
        Dim strSQL As String
        Dim strInsSQL As String

        'ワーク削除
        _database.ExecuteSql("Delete From JISY07WK")

        ' Source rows are limited to the current fiscal year and prefecture, a non-empty J0010,
        ' HCD 300 to 887 and DIV 1 to 18.
        strSQL = "select "
        strSQL = strSQL & " tb1.NENDO as tb1_NENDO"
        strSQL = strSQL & ",tb1.TUKI as tb1_TUKI"
        strSQL = strSQL & ",tb1.TCD as tb1_TCD"
        strSQL = strSQL & ",tb1.HCD as tb1_HCD"
        strSQL = strSQL & ",tb1.DIV as tb1_DIV"
        strSQL = strSQL & ",tb1.CHKKEY as tb1_CHKKEY"
        strSQL = strSQL & ",tb1.J0001 as tb1_J0001"
        strSQL = strSQL & ",tb1.J0002 as tb1_J0002"
        strSQL = strSQL & ",tb1.J0003 as tb1_J0003"
        strSQL = strSQL & ",tb1.J0004 as tb1_J0004"
        strSQL = strSQL & ",tb1.J0010 as tb1_J0010"
        strSQL = strSQL & ",tb1.J0017 as tb1_J0017"
        strSQL = strSQL & ",tb1.J0011 as tb1_J0011"
        strSQL = strSQL & ",tb1.J0014 as tb1_J0014"
        strSQL = strSQL & " from JISY08F21C as tb1"
        strSQL = strSQL & "  where tb1.NENDO =  '" & FiscalYear & "' "
        strSQL = strSQL & " and  tb1.TCD =  " & PrefectureNumber.ToString & " "
        strSQL = strSQL & " and  "
        ' With gikbn1 = 0 only InsurerNumber is taken; with 1, every insurer whose 保険者マスタ SEL is
        ' 1; any other value matches no row, which leaves the work table empty.
        strSQL = strSQL & "(" 'A
        strSQL = strSQL & "(" 'B
        strSQL = strSQL & "tb1.HCD =  " & InsurerNumber.ToString & " "
        strSQL = strSQL & " and   " & gikbn1.ToString & " = 0"
        strSQL = strSQL & ")" 'B
        strSQL = strSQL & " or "
        strSQL = strSQL & "("
        strSQL = strSQL & " (select SEL from 保険者マスタ where " & " TCD = tb1.TCD " & " and " & " HCD = tb1.HCD" & ") " & " = 1 "
        strSQL = strSQL & " and   " & gikbn1.ToString & "= 1"
        strSQL = strSQL & ")" 'B
        strSQL = strSQL & ")" 'A
        strSQL = strSQL & "  and  tb1.J0010<>''"
        strSQL = strSQL & "  and  tb1.HCD between 300 and 887"
        strSQL = strSQL & "  and  tb1.DIV between 01 and 18"
        ' Each DIV 1–18 row pairs with the row whose DIV is 18 higher, e.g. DIV 5 with DIV 23; a
        ' row is kept if J0011 is non-zero on either one.
        strSQL = strSQL & "  and  (tb1.J0011<>0"
        strSQL = strSQL & "  or  ("
        strSQL = strSQL & " (select J0011 from JISY08F21C where "
        strSQL = strSQL & " NENDO = tb1.NENDO"
        strSQL = strSQL & "  and  TCD = tb1.TCD"
        strSQL = strSQL & "  and  HCD = tb1.HCD"
        strSQL = strSQL & "  and  DIV = tb1.DIV+18"
        strSQL = strSQL & ")" & " <>0"
        strSQL = strSQL & ")"
        strSQL = strSQL & ") "

        Try

            dr = _database.ExecuteSql2(strSQL)
            ' With no matching rows nothing is inserted, so the work table stays empty after the
            ' delete and the method still succeeds.
            If dr.HasRows = True Then

                Do Until dr.Read = False

                    strInsSQL = "insert into JISY07WK("
                    strInsSQL = strInsSQL & "  NENDO"
                    strInsSQL = strInsSQL & " ,TUKI"
                    strInsSQL = strInsSQL & " ,TCD"
                    strInsSQL = strInsSQL & " ,HCD"
                    strInsSQL = strInsSQL & " ,DIV"
                    strInsSQL = strInsSQL & " ,CHKKEY"
                    strInsSQL = strInsSQL & " ,J0001"
                    strInsSQL = strInsSQL & " ,J0002"
                    strInsSQL = strInsSQL & " ,J0003"
                    strInsSQL = strInsSQL & " ,J0004"
                    strInsSQL = strInsSQL & " ,J0040"
                    strInsSQL = strInsSQL & " ,J0041"
                    strInsSQL = strInsSQL & " ,J0042"
                    strInsSQL = strInsSQL & " ,J0044"
                    strInsSQL = strInsSQL & " ,J0045"
                    strInsSQL = strInsSQL & " ,J0341"
                    strInsSQL = strInsSQL & " ,J0345"
                    strInsSQL = strInsSQL & " ,J0641"
                    strInsSQL = strInsSQL & " ,J0645"
                    strInsSQL = strInsSQL & " ,J0041SORT"
                    strInsSQL = strInsSQL & ")"
                    strInsSQL = strInsSQL & " values("
                    strInsSQL = strInsSQL & " '" & SqlText(dr("tb1_NENDO")) & "'"
                    ' A null TUKI is written as SQL null rather than as a quoted empty value.
                    strInsSQL = strInsSQL & "," & IIf(IsDBNull(dr("tb1_TUKI")) = True, "null", "'" & SqlText(dr("tb1_TUKI")) & "'")
                    strInsSQL = strInsSQL & "," & dr("tb1_TCD").ToString()
                    strInsSQL = strInsSQL & "," & dr("tb1_HCD").ToString()
                    strInsSQL = strInsSQL & ",'" & SqlText(dr("tb1_DIV")) & "'"
                    strInsSQL = strInsSQL & ",'" & SqlText(dr("tb1_CHKKEY")) & "'"
                    strInsSQL = strInsSQL & ",'" & SqlText(dr("tb1_J0001")) & "'"
                    strInsSQL = strInsSQL & ",'" & SqlText(dr("tb1_J0002")) & "'"
                    strInsSQL = strInsSQL & ",'" & SqlText(dr("tb1_J0003")) & "'"
                    strInsSQL = strInsSQL & ",'" & SqlText(dr("tb1_J0004")) & "'"
                    ' Values are positional, so this J0010 lands in J0040, and every later value
                    ' must stay in the same order as the column list above.
                    strInsSQL = strInsSQL & ",'" & SqlText(dr("tb1_J0010")) & "'"

                    ' J0041 adds two Refer2 lookups of J0011-J0014 in JISY08KF721 with KBN '7221':
                    ' one for the row's own DIV and one for its paired DIV + 18.
                    strInsSQL = strInsSQL & "," & (Refer2("JISY08KF721", "J0011-J0014", "NENDO = '" & SqlText(dr("tb1_NENDO")) & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "DIV" & " = " & dr("tb1_DIV") & " And " & "KBN" & " = " & "'7221'", "") + Refer2("JISY08KF721", "J0011-J0014", "NENDO = '" & SqlText(dr("tb1_NENDO")) & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "DIV" & " = " & (dr("tb1_DIV") + 18) & " And " & "KBN" & " = " & "'7221'", "") + 0)

                    '==0
                    strInsSQL = strInsSQL & ",0"

                    ' J0017 is written into J0044 as a quoted value; J0042, J0045, J0345 and J0645
                    ' are always written as 0.
                    strInsSQL = strInsSQL & ",'" & (dr("tb1_J0017") + 0) & "'"

                    '==0
                    strInsSQL = strInsSQL & ",0"

                    ' J0341 is built like J0041, but from KBN '7222'.
                    strInsSQL = strInsSQL & "," & (Refer2("JISY08KF721", "J0011-J0014", "NENDO = '" & SqlText(dr("tb1_NENDO")) & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "DIV" & " = " & dr("tb1_DIV") & " And " & "KBN" & " = " & "'7222'", "") + Refer2("JISY08KF721", "J0011-J0014", "NENDO = '" & SqlText(dr("tb1_NENDO")) & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "DIV" & " = " & (dr("tb1_DIV") + 18) & " And " & "KBN" & " = " & "'7222'", "") + 0)

                    '==0
                    strInsSQL = strInsSQL & ",0"

                    ' J0641 is built like J0041, but from KBN '7223'.
                    strInsSQL = strInsSQL & "," & (Refer2("JISY08KF721", "J0011-J0014", "NENDO = '" & SqlText(dr("tb1_NENDO")) & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "DIV" & " = " & dr("tb1_DIV") & " And " & "KBN" & " = " & "'7223'", "") + Refer2("JISY08KF721", "J0011-J0014", "NENDO = '" & SqlText(dr("tb1_NENDO")) & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "DIV" & " = " & (dr("tb1_DIV") + 18) & " And " & "KBN" & " = " & "'7223'", "") + 0)

                    '==0
                    strInsSQL = strInsSQL & ",0"

                    ' J0041SORT is this row's J0011 - J0014 plus the Refer2 result for the paired
                    ' DIV + 18 row in JISY08F21C; e.g. J0011 10, J0014 3 and a paired result of 4
                    ' give 11. J060121更ST later orders rows by this value.
                    strInsSQL = strInsSQL & "," & (dr!tb1_J0011 - dr!tb1_J0014 + Refer2("JISY08F21C", "J0011-J0014", "NENDO = '" & SqlText(dr("tb1_NENDO")) & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "DIV" & " = " & (dr("tb1_DIV") + 18), "") + 0)

                    strInsSQL = strInsSQL & ");"

                    _database.ExecuteSql(strInsSQL)
                Loop

            End If

            blnRtn = True

        Catch ex As Exception
            ' The method name is prefixed to the message and the original exception is kept as the
            ' inner exception.
            Throw New Exception("J060121更21 " & ex.Message, ex)
        Finally
            ' The reader is disposed on both the success and the failure path.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try

        Return blnRtn

    End Function

    ''' <summary>
    ''' Ranks the JISY07WK rows written by J060121更21: within each TCD/HCD group, DIV is overwritten
    ''' with 1, 2, 3… in descending J0041SORT order. It returns True whenever it returns and
    ''' rethrows failures with its name prefixed.
    ''' </summary>
    Public Function J060121更ST() As Boolean

        Dim dr As Odbc.OdbcDataReader = Nothing
        Dim blnRtn As Boolean = False
        Dim strSQL As String
        Dim strINSSQL As String
        Dim bwTCD As Integer = 0
        Dim bwHCD As Integer = 0
        Dim bwDIV As Integer = 0

        strSQL = "select "
        strSQL = strSQL & " tb1.NENDO as tb1_NENDO"
        strSQL = strSQL & ",tb1.TUKI as tb1_TUKI"
        strSQL = strSQL & ",tb1.TCD as tb1_TCD"
        strSQL = strSQL & ",tb1.HCD as tb1_HCD"
        strSQL = strSQL & ",tb1.DIV as tb1_DIV"
        strSQL = strSQL & ",tb1.CHKKEY as tb1_CHKKEY"
        strSQL = strSQL & ",tb1.J0001 as tb1_J0001"
        strSQL = strSQL & ",tb1.J0002 as tb1_J0002"
        strSQL = strSQL & ",tb1.J0003 as tb1_J0003"
        strSQL = strSQL & ",tb1.J0004 as tb1_J0004"
        strSQL = strSQL & ",tb1.J0040 as tb1_J0040"
        strSQL = strSQL & ",tb1.J0041 as tb1_J0041"
        strSQL = strSQL & ",tb1.J0042 as tb1_J0042"
        strSQL = strSQL & ",tb1.J0044 as tb1_J0044"
        strSQL = strSQL & ",tb1.J0045 as tb1_J0045"
        strSQL = strSQL & ",tb1.J0341 as tb1_J0341"
        strSQL = strSQL & ",tb1.J0345 as tb1_J0345"
        strSQL = strSQL & ",tb1.J0641 as tb1_J0641"
        strSQL = strSQL & ",tb1.J0645 as tb1_J0645"
        strSQL = strSQL & ",tb1.J0041SORT as tb1_J0041SORT"

        strSQL = strSQL & " from JISY07WK as tb1"
        ' This ordering defines the rank: HCD keeps each group together, the larger J0041SORT
        ' comes first, and J0001 breaks ties. TCD is not in the sort because every row came from
        ' one prefecture.
        strSQL = strSQL & " order by tb1.HCD,tb1.J0041SORT desc,tb1.J0001;"

        Try
            dr = _database.ExecuteSql2(strSQL)
            If dr.HasRows = True Then
                Do Until dr.Read = False
                    'DB用事業所TCDとSOTの変数TCDの比較処理
                    If (bwTCD <> dr.Item("tb1_TCD")) Or (bwHCD <> dr.Item("tb1_HCD")) Then
                        bwTCD = dr.Item("tb1_TCD")
                        bwHCD = dr.Item("tb1_HCD")
                        ' bwTCD and bwHCD start at 0 and stored HCD values are at least 300, so
                        ' the first row read always starts a new group.
                        bwDIV = 1
                    Else
                        bwDIV += 1
                    End If

                    strINSSQL = "UPDATE JISY07WK SET "
                    strINSSQL = strINSSQL & " DIV =  " & bwDIV
                    ' The update is keyed on CHKKEY alone, so it touches every work row with that
                    ' CHKKEY.
                    strINSSQL = strINSSQL & (" where CHKKEY ='" & SqlText(dr("tb1_CHKKEY")) & "';")
                    _database.ExecuteSql(strINSSQL)

                Loop


            End If

            ' An empty work table means no updates, and the method still reports success.
            blnRtn = True
        Catch ex As Exception
            Throw New Exception("J060121更ST " & ex.Message, ex)
        Finally
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try

        Return blnRtn

    End Function


#End Region

End Class
