' Copies rows of JISY08F21F into the work table JISY07WK, one insert per qualifying row, and
' stores each row under the companion division DIV+30. J060112Z更21 reads the source rows through
' _database.ExecuteSql2. It builds each insert from the row plus totals fetched through Refer2
' from JISY08KF721 and JISY08F21F, then runs it through _database.ExecuteSql. FiscalYear,
' PrefectureNumber and InsurerNumber must be set on the class before the call.
Partial Public Class ClsKousinJ
    'データベースオブジェクトの宣言

    ''' <summary>
    ''' 前期高齢者医療費等差額附加金の更新
    ''' </summary>
    ''' <param name="gikbn1">改ページ単位区分</param>
    ''' <returns>True-正常終了/False-エラー終了</returns>
    ''' <remarks>Acsess[J060112Z更2.bas]からコンバート</remarks>
    Public Function J060112Z更21(gikbn1 As Integer) As Boolean
        J060112Z更21 = False

        ' Starts as Nothing so the Finally block can tell whether a reader was ever opened before
        ' disposing it.
        Dim odr As Odbc.OdbcDataReader = Nothing

        Dim strSQL As String
        ' Reused for three totals in turn, each the sum of the Refer2 results for one KBN code at
        ' DIV and at DIV+30.
        Dim w_sg As Decimal

        '附加金入力票の項目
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
        strSQL += ",tb1.J0017 as tb1_J0017"
        strSQL += ",tb1.J0011 as tb1_J0011"
        strSQL += ",tb1.J0014 as tb1_J0014"

        strSQL += " from JISY08F21F as tb1"
        ' With gikbn1 = 0 only the current InsurerNumber qualifies, with gikbn1 = 1 any insurer
        ' whose SEL in 保険者マスタ is 1 qualifies, and any other value matches no row. A row also needs
        ' a non-empty J0010, HCD 300 to 887 and DIV 1 to 30, and either its own J0011 or the J0011
        ' of its DIV+30 row must be non-zero.
        strSQL += "  where " &
            "tb1.NENDO =  " & "'" & FiscalYear & "'" & " " &
            " and  tb1.TCD =  " & PrefectureNumber.ToString & " " &
            " and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString &
            " = 0) or ( (select SEL from 保険者マスタ where " &
            " TCD = tb1.TCD " & " and " & " HCD = tb1.HCD" & ") " &
            " = 1 " & " and   " & gikbn1.ToString &
            "= 1)) " &
            " and  tb1.J0010<>'' " &
            " and  tb1.HCD between 300 and 887 " &
            " and  tb1.DIV between 01 and 30 " &
            " and  (tb1.J0011<>0 " &
            " or  ( (select J0011 from " &
            "JISY08F21F" & " where " &
            " NENDO = tb1.NENDO " &
            " and " & " TCD" & " = " & "tb1.TCD " &
            " and " & " HCD" & " = " & "tb1.HCD " &
            " and " & " DIV" & " = " & "tb1.DIV+30" & ")" & " <>0)) "

        Try

            odr = _database.ExecuteSql2(strSQL)
            ' No qualifying rows counts as success and nothing is inserted.
            If odr.HasRows = False Then
                J060112Z更21 = True
                Exit Function
            End If

            While odr.Read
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
                strSQL += " ,J0341"
                strSQL += " ,J0345"
                strSQL += " ,J0641"
                strSQL += " ,J0645"
                strSQL += " ,J0041SORT"
                strSQL += ")"
                ' Values follow the column list one for one, and J0010 fills J0040. DIV is written
                ' as DIV+30, so a row with DIV 5 is stored as '35', and CHKKEY becomes its first
                ' 15 characters followed by 35. A CHKKEY shorter than 15 characters makes
                ' Substring throw, which ends the run through the Catch.
                strSQL += " values("

                '年度
                strSQL += " '" & SqlText(odr("tb1_NENDO")) & "'"

                '月次
                strSQL += "," & IIf(IsDBNull(odr("tb1_TUKI")), "null", "'" & SqlText(odr("tb1_TUKI")) & "'")

                '都道府県番号
                strSQL += "," & odr("tb1_TCD").ToString

                '保険者番号
                strSQL += "," & odr("tb1_HCD").ToString

                'CSVファイル区分
                strSQL += ",'" & (odr("tb1_DIV") + 30) & "'"

                'キー項目
                strSQL += ",'" & SqlText(odr("tb1_CHKKEY").ToString.Substring(0, 15) & (odr("tb1_DIV") + 30)) & "'"

                '医療の種類
                strSQL += ",'" & SqlText(odr("tb1_J0001")) & "'"

                '医療の種類
                strSQL += ",'" & SqlText(odr("tb1_J0002")) & "'"

                '附加金の額
                strSQL += ",'" & SqlText(odr("tb1_J0003")) & "'"

                '附加金の額
                strSQL += ",'" & SqlText(odr("tb1_J0004")) & "'"

                '事業所名称
                strSQL += ",'" & SqlText(odr("tb1_J0010")) & "'"

                ' J0041 gets the 7214Z total from JISY08KF721 for DIV plus that for DIV+30. J0042
                ' is then 0, and J0044 takes J0017, with + 0 forcing a numeric value.
                w_sg = Refer2("JISY08KF721", "J0011-J0014", "NENDO = '" & SqlText(odr("tb1_NENDO")) & "'" & " And " & "TCD" & " = " & odr("tb1_TCD") & " And " & "HCD" & " = " & odr("tb1_HCD") & " And " & "DIV" & " = " & odr("tb1_DIV") & " And " & "KBN" & " = " & "'7214Z'", "")
                w_sg = w_sg + Refer2("JISY08KF721", "J0011-J0014", "NENDO = '" & SqlText(odr("tb1_NENDO")) & "'" & " And " & "TCD" & " = " & odr("tb1_TCD") & " And " & "HCD" & " = " & odr("tb1_HCD") & " And " & "DIV" & " = " & odr("tb1_DIV") + 30 & " And " & "KBN" & " = " & "'7214Z'", "")
                strSQL += "," & w_sg
                strSQL += ",0"
                strSQL += ",'" & (odr("tb1_J0017") + 0) & "'"

                strSQL += ",0"

                ' J0341 gets the same pair total for KBN 7215Z, followed by 0 for J0345.
                w_sg = Refer2("JISY08KF721", "J0011-J0014", "NENDO = '" & SqlText(odr("tb1_NENDO")) & "'" & " And " & "TCD" & " = " & odr("tb1_TCD") & " And " & "HCD" & " = " & odr("tb1_HCD") & " And " & "DIV" & " = " & odr("tb1_DIV") & " And " & "KBN" & " = " & "'7215Z'", "")
                w_sg = w_sg + Refer2("JISY08KF721", "J0011-J0014", "NENDO = '" & SqlText(odr("tb1_NENDO")) & "'" & " And " & "TCD" & " = " & odr("tb1_TCD") & " And " & "HCD" & " = " & odr("tb1_HCD") & " And " & "DIV" & " = " & odr("tb1_DIV") + 30 & " And " & "KBN" & " = " & "'7215Z'", "")
                strSQL += "," & w_sg
                strSQL += ",0"

                ' J0641 gets the pair total for KBN 7216Z, followed by 0 for J0645.
                w_sg = Refer2("JISY08KF721", "J0011-J0014", "NENDO = '" & SqlText(odr("tb1_NENDO")) & "'" & " And " & "TCD" & " = " & odr("tb1_TCD") & " And " & "HCD" & " = " & odr("tb1_HCD") & " And " & "DIV" & " = " & odr("tb1_DIV") & " And " & "KBN" & " = " & "'7216Z'", "")
                w_sg = w_sg + Refer2("JISY08KF721", "J0011-J0014", "NENDO = '" & SqlText(odr("tb1_NENDO")) & "'" & " And " & "TCD" & " = " & odr("tb1_TCD") & " And " & "HCD" & " = " & odr("tb1_HCD") & " And " & "DIV" & " = " & odr("tb1_DIV") + 30 & " And " & "KBN" & " = " & "'7216Z'", "")
                strSQL += "," & w_sg
                strSQL += ",0"

                ' J0041SORT is this row's J0011 minus J0014 plus the same difference taken from
                ' the DIV+30 row of JISY08F21F, for example 1000 - 200 + (300 - 0) = 1100.
                strSQL += "," & (odr("tb1_J0011") - odr("tb1_J0014") + Refer2("JISY08F21F", "J0011-J0014", "NENDO = '" & SqlText(odr("tb1_NENDO")) & "'" & " And " & "TCD" & " = " & odr("tb1_TCD") & " And " & "HCD" & " = " & odr("tb1_HCD") & " And " & "DIV" & " = " & odr("tb1_DIV") + 30, "") + 0)
                strSQL += ");"

                _database.ExecuteSql(strSQL)
            End While
            J060112Z更21 = True

        Catch ex As Exception
            ' Wraps any failure with the function name in front of the message and keeps the
            ' original as the inner exception, so the caller gets an exception rather than a False
            ' result.
            Throw New Exception("J060112Z更21 " & ex.Message, ex)
        Finally
            ' Runs on every exit, including the early return for an empty result.
            If odr IsNot Nothing Then
                odr.Dispose()
            End If
        End Try
    End Function

End Class
