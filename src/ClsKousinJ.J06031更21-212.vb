' Fills the work table JISY07WK from JISY08F221 records of FiscalYear and PrefectureNumber,
' writing one row per selected record with a base amount and a billed amount. J06031更21 empties
' JISY07WK first and handles DIV 01–09 and 16–24, pairing each record with the DIV+30 rows of
' JISY08F221 and the DIV and DIV+30 rows of JISY09F21. J06031更212 handles DIV 10–15 and 25–30
' against JISY09F21B keyed by DIVY7 and appends without clearing. Both read through ExecuteSql2
' and send each insert through ExecuteSql while the reader is still open.
Option Strict Off
Option Explicit On
Imports System.Data.Odbc
Imports System.Math

Partial Public Class ClsKousinJ

#Region "更新（既発生）"
    ''' <summary>
    ''' J06031更21:柔整データ作成（画面取込対象）
    ''' </summary>
    ''' <returns>True:正常終了, False:異常終了</returns>
    ''' <remarks></remarks>
    Public Function J06031更21(ByVal gikbn1 As Integer) As Boolean

        ' dr starts as Nothing so the Finally block can tell whether ExecuteSql2 returned a reader
        ' before a failure.
        Dim dr As OdbcDataReader = Nothing
        Dim ret As Boolean = False
        Dim sql As String

        '****************************************************************
        ' 1.ワークテーブル(JISY07WK)データ削除
        '****************************************************************
        _database.ExecuteSql("Delete From JISY07WK")

        '****************************************************************
        ' 2.実日数情報(JISY08F221)読込
        '****************************************************************
        sql = "select "
        ' Columns are aliased with a tb1_ prefix and every dr(...) lookup below uses these
        ' aliases, so renaming one means changing the matching lookups too.
        sql += " tb1.NENDO as tb1_NENDO"            ' 年度
        sql += ",tb1.TUKI as tb1_TUKI"              ' 処理月
        sql += ",tb1.TCD as tb1_TCD"                ' 都道府県番号
        sql += ",tb1.HCD as tb1_HCD"                ' 保険者番号
        sql += ",tb1.DIV as tb1_DIV"                ' 作成区分  
        sql += ",tb1.CHKKEY as tb1_CHKKEY"          ' チェックキー
        sql += ",tb1.J0001 as tb1_J0001"
        sql += ",tb1.J0002 as tb1_J0002"
        sql += ",tb1.J0003 as tb1_J0003"
        sql += ",tb1.J0004 as tb1_J0004"
        sql += ",tb1.J0010 as tb1_J0010"            ' 計算日付
        sql += ",tb1.J0011 as tb1_J0011"            ' 申請金額(請求金額)
        sql += ",tb1.J0014 as tb1_J0014"            ' 減免区分
        sql += ",tb1.J0017 as tb1_J0017"            ' 負担割合
        sql += " from JISY08F221 as tb1"
        ' gikbn1 picks the insurer filter: 0 keeps only InsurerNumber, 1 keeps insurers with SEL =
        ' 1 in 保険者マスタ, and any other value matches no row. A record also needs a non-empty J0010,
        ' HCD 300–887, and at least one non-zero J0011 among itself, its DIV+30 twin in
        ' JISY08F221, or the DIV and DIV+30 rows of JISY09F21. A subquery that finds no row yields
        ' NULL, and NULL <> 0 is not true, so an absent twin never qualifies a record.
        sql += "  where tb1.NENDO =  '" & FiscalYear & "'" _
            & " " & " and  tb1.TCD =  " & PrefectureNumber.ToString _
            & " " & " and  ((tb1.HCD =  " & InsurerNumber.ToString _
            & " " & " and   " & gikbn1.ToString & " = 0) or ( (select SEL from 保険者マスタ where" & " " & " TCD = tb1.TCD  and  HCD = tb1.HCD)" _
            & " " & " = 1  and   " & gikbn1.ToString & "= 1))" _
            & " " & " and  tb1.J0010<>''" _
            & " " & " and  tb1.HCD between 300 and 887" _
            & " " & " and  (tb1.DIV between 01 and 09  or  tb1.DIV between 16 and 24)" _
            & " " & " and  (tb1.J0011<>0" & " " & " or " & " ( (select J0011 from JISY08F221 where" & " " & " NENDO = tb1.NENDO" & " " & " and  TCD = tb1.TCD" & " " & " and  HCD = tb1.HCD" & " " & " and  DIV = tb1.DIV+30) <>0) " & " or " _
            & " " & " (select J0011 from JISY09F21 where" & " " & " NENDO = tb1.NENDO" & " " & " and  TCD = tb1.TCD" & " " & " and  HCD = tb1.HCD" & " " & " and  DIV = tb1.DIV) <>0 " & " or " & " " & " (select J0011 from JISY09F21 where" & " " & " NENDO = tb1.NENDO" & " " & " and  TCD = tb1.TCD" & " " & " and  HCD = tb1.HCD" & " " & " and  DIV = tb1.DIV+30) <>0) "
        Try
            dr = _database.ExecuteSql2(sql)

            ' With no rows the loop is skipped and True is still returned, leaving JISY07WK empty
            ' after the delete.
            If dr.HasRows Then

                ' Each row read produces exactly one insert; nothing in the loop skips a row.
                While dr.Read

                    '対象金額
                    Dim tempIchigaTaisyou As Decimal = CDec(dr("tb1_J0011") - dr("tb1_J0014") + Refer2("JISY08F221", "J0011-J0014", "NENDO = '" & SqlText(dr("tb1_NENDO")) & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "DIV" & " = " & dr("tb1_DIV") + 30, "") + 0)
                    ' Other-table part: the sum of the J0011-J0014 values Refer2 returns for the
                    ' JISY09F21 rows at the same DIV and at DIV+30.
                    Dim tempInchigaTaisyou As Decimal = CDec(Refer2("JISY09F21", "J0011-J0014", "NENDO = '" & SqlText(dr("tb1_NENDO")) & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "DIV" & " = " & dr("tb1_DIV"), "") + Refer2("JISY09F21", "J0011-J0014", "NENDO = '" & SqlText(dr("tb1_NENDO")) & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "DIV" & " = " & dr("tb1_DIV") + 30, "") + 0)

                    ' The base amount stored in J0041 is the sum of both parts before any rate is
                    ' applied.
                    Dim wtargetMonkingaku As Decimal = tempIchigaTaisyou + tempInchigaTaisyou

                    '金額
                    Dim wFutankenri As Decimal = CDec(dr("tb1_J0017") + 0)

                    ' Each part is multiplied by J0017 and rounded down to zero decimals on its
                    ' own before the two are added. The total can therefore be lower than rounding
                    ' the combined product: parts 1235 and 565 at 0.3 give 370.5→370 and
                    ' 169.5→169, so 539, whereas 1800 × 0.3 would give 540.
                    Dim SeikyuTignnoKingaku As Decimal = _common.Round(tempIchigaTaisyou * wFutankenri, 0, enmRoundType.ROUND_DOWN)
                    Dim nonSeikyuTignnoKingaku As Decimal = _common.Round(tempInchigaTaisyou * wFutankenri, 0, enmRoundType.ROUND_DOWN)

                    Dim wKingaku As Decimal = SeikyuTignnoKingaku + nonSeikyuTignnoKingaku

                    '****************************************************************
                    ' 請求データ作成
                    '****************************************************************
                    sql = "insert into JISY07WK("
                    sql += "  NENDO"
                    sql += " ,TUKI"
                    sql += " ,TCD"
                    sql += " ,HCD"
                    sql += " ,DIV"
                    sql += " ,CHKKEY"
                    sql += " ,J0001"
                    sql += " ,J0002"
                    sql += " ,J0003"
                    sql += " ,J0004"
                    sql += " ,J0040"      ' 申清求日付
                    sql += " ,J0041"      ' 申請書類基本金額
                    sql += " ,J0042"      ' 内訳金額(既発生)
                    sql += " ,J0044"      ' 請求金額(既発生)
                    sql += " ,J0045"      ' 負担割合
                    sql += ")"

                    ' Values bind to the column list by position, so any change to that list needs
                    ' the same change in order here.
                    sql += " values("
                    sql += " '" & SqlText(dr("tb1_NENDO")) & "'"                                                    ' 年度
                    ' IIf is an ordinary function, so both branches are evaluated and SqlText
                    ' receives the field even when it is DBNull; only the chosen string is used,
                    ' giving an unquoted SQL null for DBNull.
                    sql += "," & IIf(IsDBNull(dr("tb1_TUKI")), "null", "'" & SqlText(dr("tb1_TUKI")) & "'")         ' 処理月
                    ' TCD and HCD go in unquoted as numbers, while the other key columns are
                    ' quoted text passed through SqlText.
                    sql += "," & dr("tb1_TCD").ToString                                                             ' 都道府県番号
                    sql += "," & dr("tb1_HCD").ToString                                                             ' 保険者番号
                    sql += ",'" & SqlText(dr("tb1_DIV")) & "'"                                                      ' 作成区分
                    sql += ",'" & SqlText(dr("tb1_CHKKEY")) & "'"                                                   ' チェックキー
                    sql += ",'" & SqlText(dr("tb1_J0001")) & "'"
                    sql += ",'" & SqlText(dr("tb1_J0002")) & "'"
                    sql += ",'" & SqlText(dr("tb1_J0003")) & "'"
                    sql += ",'" & SqlText(dr("tb1_J0004")) & "'"
                    sql += ",'" & SqlText(dr("tb1_J0010")) & "'"                                                    ' 計算日付
                    ' Decimal amounts are turned into text by the default VB conversion and sent
                    ' quoted, leaving the database to convert them to the column type.
                    sql += ",'" & wtargetMonkingaku & "'"                                                     ' 申請書類基本金額
                    ' J0042 is always written as 0 here.
                    sql += ",0"                                                                                     ' 内訳金額(既発生)
                    sql += ",'" & CDec(dr("tb1_J0017") + 0) & "'"                                                   ' 負担割合
                    sql += ",'" & wKingaku & "'"                                                              ' 請求金額(既発生)
                    sql += ");"

                    ' The insert runs at once, one statement per record, while dr still has the
                    ' select open.
                    _database.ExecuteSql(sql)

                End While

            End If

            ' ret becomes True only after every insert succeeded; failures are rethrown below, so
            ' the method returns True or throws and never returns False.
            ret = True

        Catch ex As Exception
            ' The method name is prefixed to the message and the original exception is kept as
            ' InnerException.
            Throw New Exception("J06031更21 " & ex.Message, ex)
        Finally
            ' The reader is disposed on both success and failure, and skipped if ExecuteSql2 never
            ' returned one.
            If dr IsNot Nothing Then dr.Dispose()
        End Try

        Return ret

    End Function

    ''' <summary>
    ''' J06031更212:柔整データ作成（画面取込対象）
    ''' </summary>
    ''' <returns>True:正常終了, False:異常終了</returns>
    ''' <remarks></remarks>
    Public Function J06031更212(ByVal gikbn1 As Integer) As Boolean

        ' Same flow as J06031更21, but without the initial delete of JISY07WK.
        Dim dr As OdbcDataReader = Nothing
        Dim ret As Boolean = False
        Dim sql As String

        '****************************************************************
        ' 2.実日数情報(JISY08F221)読込
        '****************************************************************
        sql = "select "
        sql += " tb1.NENDO as tb1_NENDO"            ' 年度
        sql += ",tb1.TUKI as tb1_TUKI"              ' 処理月
        sql += ",tb1.TCD as tb1_TCD"                ' 都道府県番号
        sql += ",tb1.HCD as tb1_HCD"                ' 保険者番号
        sql += ",tb1.DIV as tb1_DIV"                ' 作成区分  
        sql += ",tb1.CHKKEY as tb1_CHKKEY"          ' チェックキー
        sql += ",tb1.J0001 as tb1_J0001"
        sql += ",tb1.J0002 as tb1_J0002"
        sql += ",tb1.J0003 as tb1_J0003"
        sql += ",tb1.J0004 as tb1_J0004"
        sql += ",tb1.J0010 as tb1_J0010"            ' 計算日付
        sql += ",tb1.J0011 as tb1_J0011"            ' 申請金額(請求金額)
        sql += ",tb1.J0014 as tb1_J0014"            ' 減免区分
        sql += ",tb1.J0017 as tb1_J0017"            ' 負担割合
        sql += " from JISY08F221 as tb1"

        ' Filters match J06031更21 except that DIV is 10–15 or 25–30 and the JISY09F21B subqueries
        ' compare DIVY7 with DIV and DIV+30. For DIV 25–30 the twin lookups therefore look at
        ' 55–60. Since nothing clears JISY07WK here, these rows are added to whatever the table
        ' already holds, such as rows J06031更21 wrote.
        sql += "  where tb1.NENDO =  '" & FiscalYear & "'" _
            & " " & " and  tb1.TCD =  " & PrefectureNumber.ToString _
            & " " & " and  ((tb1.HCD =  " & InsurerNumber.ToString _
            & " " & " and   " & gikbn1.ToString & " = 0) or ( (select SEL from 保険者マスタ where" & " " & " TCD = tb1.TCD  and  HCD = tb1.HCD)" _
            & " " & " = 1  and   " & gikbn1.ToString & "= 1))" _
            & " " & " and  tb1.J0010<>''" _
            & " " & " and  tb1.HCD between 300 and 887" _
            & " " & " and  (tb1.DIV between 10 and 15  or  tb1.DIV between 25 and 30)" _
            & " " & " and  (tb1.J0011<>0" & " " & " or " & " ( (select J0011 from JISY08F221 where" & " " & " NENDO = tb1.NENDO" & " " & " and  TCD = tb1.TCD" & " " & " and  HCD = tb1.HCD" & " " & " and  DIV = tb1.DIV+30) <>0) " & " or " _
            & " " & " (select J0011 from JISY09F21B where" & " " & " NENDO = tb1.NENDO" & " " & " and  TCD = tb1.TCD" & " " & " and  HCD = tb1.HCD" & " " & " and  DIVY7 = tb1.DIV) <>0 " & " or " & " " & " (select J0011 from JISY09F21B where" & " " & " NENDO = tb1.NENDO" & " " & " and  TCD = tb1.TCD" & " " & " and  HCD = tb1.HCD" & " " & " and  DIVY7 = tb1.DIV+30) <>0) "

        Try

            dr = _database.ExecuteSql2(sql)

            ' With no rows nothing is inserted, True is still returned and JISY07WK keeps its
            ' earlier content.
            If dr.HasRows Then

                While dr.Read

                    '対象金額
                    Dim tempIchigaTaisyou As Decimal = CDec(dr("tb1_J0011") - dr("tb1_J0014") + Refer2("JISY08F221", "J0011-J0014", "NENDO = '" & SqlText(dr("tb1_NENDO")) & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "DIV" & " = " & dr("tb1_DIV") + 30, "") + 0)
                    ' Other-table part comes from JISY09F21B matched on DIVY7, e.g. DIV 12 reads
                    ' DIVY7 12 and 42.
                    Dim tempInchigaTaisyou As Decimal = CDec(Refer2("JISY09F21B", "J0011-J0014", "NENDO = '" & SqlText(dr("tb1_NENDO")) & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "DIVY7" & " = " & dr("tb1_DIV"), "") + Refer2("JISY09F21B", "J0011-J0014", "NENDO = '" & SqlText(dr("tb1_NENDO")) & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "DIVY7" & " = " & dr("tb1_DIV") + 30, "") + 0)

                    Dim wtargetMonkingaku As Decimal = tempIchigaTaisyou + tempInchigaTaisyou

                    '金額
                    Dim wFutankenri As Decimal = CDec(dr("tb1_J0017") + 0)

                    ' Same separate round-down per part as in J06031更21, so the sum can fall below
                    ' rounding the combined product.
                    Dim SeikyuTignnoKingaku As Decimal = _common.Round(tempIchigaTaisyou * wFutankenri, 0, enmRoundType.ROUND_DOWN)
                    Dim nonSeikyuTignnoKingaku As Decimal = _common.Round(tempInchigaTaisyou * wFutankenri, 0, enmRoundType.ROUND_DOWN)

                    Dim wKingaku As Decimal = SeikyuTignnoKingaku + nonSeikyuTignnoKingaku

                    '****************************************************************
                    ' 請求データ作成
                    '****************************************************************
                    sql = "insert into JISY07WK("
                    sql += "  NENDO"
                    sql += " ,TUKI"
                    sql += " ,TCD"
                    sql += " ,HCD"
                    sql += " ,DIV"
                    sql += " ,CHKKEY"
                    sql += " ,J0001"
                    sql += " ,J0002"
                    sql += " ,J0003"
                    sql += " ,J0004"
                    sql += " ,J0040"      ' 申清求日付
                    sql += " ,J0041"      ' 申請書類基本金額
                    sql += " ,J0042"      ' 内訳金額(既発生)
                    sql += " ,J0044"      ' 請求金額(既発生)
                    sql += " ,J0045"      ' 負担割合
                    sql += ")"

                    ' Values stay in the column-list order above because they bind by position.
                    sql += " values("
                    sql += " '" & SqlText(dr("tb1_NENDO")) & "'"                                                    ' 年度
                    sql += "," & IIf(IsDBNull(dr("tb1_TUKI")), "null", "'" & SqlText(dr("tb1_TUKI")) & "'")         ' 処理月
                    sql += "," & dr("tb1_TCD").ToString                                                             ' 都道府県番号
                    sql += "," & dr("tb1_HCD").ToString                                                             ' 保険者番号
                    sql += ",'" & SqlText(dr("tb1_DIV")) & "'"                                                      ' 作成区分
                    sql += ",'" & SqlText(dr("tb1_CHKKEY")) & "'"                                                   ' チェックキー
                    sql += ",'" & SqlText(dr("tb1_J0001")) & "'"
                    sql += ",'" & SqlText(dr("tb1_J0002")) & "'"
                    sql += ",'" & SqlText(dr("tb1_J0003")) & "'"
                    sql += ",'" & SqlText(dr("tb1_J0004")) & "'"
                    sql += ",'" & SqlText(dr("tb1_J0010")) & "'"                                                    ' 計算日付
                    sql += ",'" & wtargetMonkingaku & "'"                                                     ' 申請書類基本金額
                    sql += ",0"                                                                                     ' 内訳金額(既発生)
                    sql += ",'" & CDec(dr("tb1_J0017") + 0) & "'"                                                   ' 負担割合
                    sql += ",'" & wKingaku & "'"                                                              ' 請求金額(既発生)
                    sql += ");"

                    ' One insert per record, run while the reader is still open.
                    _database.ExecuteSql(sql)

                End While

            End If

            ' Reached only after every insert succeeded; otherwise the Catch rethrows.
            ret = True

        Catch ex As Exception
            ' The message is prefixed with this method's name, with the original exception kept as
            ' InnerException.
            Throw New Exception("J06031更212 " & ex.Message, ex)
        Finally
            ' Disposes the reader on every exit path where one was created.
            If dr IsNot Nothing Then dr.Dispose()
        End Try

        Return ret

    End Function

#End Region

End Class
