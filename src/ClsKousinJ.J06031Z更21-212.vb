Option Strict Off
Option Explicit On

Partial Public Class ClsKousinJ

    '******************************************************************************
    '処理名：保険者統合更新処理
    '
    '  機能：保険者統合時に対象の保険者情報をワークテーブルに更写しする。
    '******************************************************************************
    'J06031Z　更写　　2011.05.16
    Public Function J06031Z更21(gikbn1 As Integer) As Boolean
        ' The reader starts as Nothing so the Finally block can tell whether ExecuteSql2 ever
        ' returned one before it disposes it.
        Dim reader As Odbc.OdbcDataReader = Nothing
        Dim strSQL As String

        ' The result stays False until the loop has finished. Every failure leaves by throwing, so
        ' a caller only ever sees True from a normal return.
        J06031Z更21 = False
        ' Each selected column gets a tb1_ alias, and the loop reads values back by those alias
        ' names, so renaming an alias here means changing every reader lookup below.
        strSQL = "select "
        strSQL = strSQL & " tb1.NENDO" _
                        & " as tb1_NENDO"
        strSQL = strSQL & ",tb1.TUKI" _
                        & " as tb1_TUKI"
        strSQL = strSQL & ",tb1.TCD" _
                        & " as tb1_TCD"
        strSQL = strSQL & ",tb1.HCD" _
                        & " as tb1_HCD"
        strSQL = strSQL & ",tb1.DIV" _
                        & " as tb1_DIV"
        strSQL = strSQL & ",tb1.CHKKEY" _
                        & " as tb1_CHKKEY"
        strSQL = strSQL & ",tb1.J0001" _
                        & " as tb1_J0001"
        strSQL = strSQL & ",tb1.J0002" _
                        & " as tb1_J0002"
        strSQL = strSQL & ",tb1.J0003" _
                        & " as tb1_J0003"
        strSQL = strSQL & ",tb1.J0004" _
                        & " as tb1_J0004"
        strSQL = strSQL & ",tb1.J0010" _
                        & " as tb1_J0010"
        strSQL = strSQL & ",tb1.J0011" _
                        & " as tb1_J0011"
        strSQL = strSQL & ",tb1.J0014" _
                        & " as tb1_J0014"
        strSQL = strSQL & ",tb1.J0017" _
                        & " as tb1_J0017"

        ' Besides the insurer scope, a row needs a J0010 that is neither null nor empty, an HCD
        ' from 300 to 887, and a DIV in 01-03 or 16-18. It also needs a nonzero J0011 on itself,
        ' on its DIV+30 row in JISY08F21F, or on a JISY09F21B row whose DIVY7 is DIV or DIV+30. A
        ' subquery that finds no row yields null, so that OR branch does not match.
        strSQL = strSQL & " from JISY08F21F as tb1"
        ' gikbn1 = 0 selects only InsurerNumber, and gikbn1 = 1 selects every insurer whose master
        ' row has SEL = 1. Any other value matches no rows, so nothing is inserted and True is
        ' returned.
        strSQL = strSQL & "  where tb1.NENDO =  '" & FiscalYear & "'" _
                 & "  and  tb1.TCD =  " & PrefectureNumber.ToString _
                 & "  and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0)" _
                 & " or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1 " _
                 & " and   " & gikbn1.ToString & "= 1)) " _
                 & " and  tb1.J0010<>'' " _
                 & " and  tb1.HCD between 300 and 887 " _
                 & " and  (tb1.DIV between 01 and 03 " _
                 & " or  tb1.DIV between 16 and 18) " _
                 & " and  (tb1.J0011<>0 " _
                 & " or  ( (select J0011 from JISY08F21F where  NENDO = tb1.NENDO  and  TCD = tb1.TCD  and  HCD = tb1.HCD  and  DIV = tb1.DIV+30) <>0) " _
                 & " or   (select J0011 from JISY09F21B where  NENDO = tb1.NENDO  and  TCD = tb1.TCD  and  HCD = tb1.HCD  and  DIVY7 = tb1.DIV) <>0 " _
                 & " or   (select J0011 from JISY09F21B where  NENDO = tb1.NENDO  and  TCD = tb1.TCD  and  HCD = tb1.HCD  and  DIVY7 = tb1.DIV+30) <>0) "

        Try
            ' ExecuteSql2 returns an open reader over the select. The inserts below run through
            ' ExecuteSql while this reader is still being read.
            reader = _database.ExecuteSql2(strSQL)
            ' With no matching rows the method still returns True and inserts nothing.
            If reader.HasRows Then
                ' Each qualifying source row produces exactly one insert into JISY07WK.
                Do While reader.Read
                    ' The count for the DIV+30 row is added to this row's own J0011-J0014. For
                    ' example, DIV 2 also reads DIV 32.
                    Dim decTokutei As Decimal = reader("tb1_J0011") - reader("tb1_J0014") + Refer2("JISY08F21F", "J0011-J0014",
                         "NENDO = " & "'" & reader("tb1_NENDO") & "'" & " And " _
                        & "TCD" & " = " & reader("tb1_TCD") & " And " _
                        & "HCD" & " = " & reader("tb1_HCD") & " And " _
                        & "DIV" & " = " & (reader("tb1_DIV") + 30), "") + 0

                    ' decJumi adds the J0011-J0014 values of the JISY09F21B rows whose DIVY7
                    ' equals this DIV and DIV+30. For DIV 16 that reads DIVY7 16 and 46.
                    Dim decJumi As Decimal = Refer2("JISY09F21B", "J0011-J0014",
                         "NENDO = " & "'" & reader("tb1_NENDO") & "'" & " And " _
                        & "TCD" & " = " & reader("tb1_TCD") & " And " _
                        & "HCD" & " = " & reader("tb1_HCD") & " And " _
                        & "DIVY7" & " = " & reader("tb1_DIV"), "") + Refer2("JISY09F21B", "J0011-J0014",
                         "NENDO = " & "'" & reader("tb1_NENDO") & "'" & " And " _
                        & "TCD" & " = " & reader("tb1_TCD") & " And " _
                        & "HCD" & " = " & reader("tb1_HCD") & " And " _
                        & "DIVY7" & " = " & reader("tb1_DIV") + 30, "") + 0

                    Dim decTotal As Decimal = decTokutei + decJumi
                    ' rate is the source row's J0017. It multiplies both parts and is also written
                    ' unchanged to J0044.
                    Dim rate As Decimal = reader("tb1_J0017") + 0
                    ' Each part is rounded on its own before the parts are added, so J0045 is the
                    ' sum of two rounded values and can differ from rounding decTotal * rate once.
                    Dim dblJTensu1 As Decimal = _common.Round(decTokutei * rate, 0, enmRoundType.ROUND_DOWN) '点数
                    Dim dblJTensu2 As Decimal = _common.Round(decJumi * rate, 0, enmRoundType.ROUND_DOWN) '点数

                    ' dblJTtl holds the same sum that is written to J0045 below.
                    Dim dblJTtl As Decimal = dblJTensu1 + dblJTensu2 '点数

                    ' Target columns differ from the source: J0010 goes to J0042, the unrated
                    ' total to J0040, the rate to J0044 and the rounded points to J0045. NENDO
                    ' through J0004 keep their names.
                    strSQL = "insert into JISY07WK("
                    strSQL = strSQL & "  NENDO"
                    strSQL = strSQL & " ,TUKI"
                    strSQL = strSQL & " ,TCD"
                    strSQL = strSQL & " ,HCD"
                    strSQL = strSQL & " ,DIV"
                    strSQL = strSQL & " ,CHKKEY"
                    strSQL = strSQL & " ,J0001"
                    strSQL = strSQL & " ,J0002"
                    strSQL = strSQL & " ,J0003"
                    strSQL = strSQL & " ,J0004"
                    strSQL = strSQL & " ,J0040"
                    strSQL = strSQL & " ,J0041"
                    strSQL = strSQL & " ,J0042"
                    strSQL = strSQL & " ,J0044"
                    strSQL = strSQL & " ,J0045"

                    strSQL = strSQL & ")"

                    strSQL = strSQL & " values("
                    ' NENDO is quoted as text, while TCD and HCD below are written unquoted as
                    ' numbers.
                    strSQL = strSQL & " '" & reader("tb1_NENDO") & "'"
                    ' A null TUKI stays SQL null instead of becoming an empty string.
                    strSQL = strSQL & "," & IIf(IsDBNull(reader("tb1_TUKI")), "null", "'" & SqlText(reader("tb1_TUKI")) & "'")
                    strSQL = strSQL & "," & reader("tb1_TCD").ToString
                    strSQL = strSQL & "," & reader("tb1_HCD").ToString
                    ' The written DIV is the source DIV plus 30. Because + binds tighter than &,
                    ' the addition happens before concatenation, so DIV 2 writes 32.
                    strSQL = strSQL & ",'" & reader("tb1_DIV") + 30 & "'"
                    ' CHKKEY keeps its first 15 characters and ends with the new DIV. A key
                    ' shorter than 15 characters makes Substring throw, and the Catch below
                    ' reports that failure.
                    strSQL = strSQL & ",'" & SqlText(reader("tb1_CHKKEY").ToString.Substring(0, 15)) & reader("tb1_DIV") + 30 & "'"
                    ' SqlText is applied to each copied text value before it is placed between
                    ' quotes.
                    strSQL = strSQL & ",'" & SqlText(reader("tb1_J0001")) & "'"
                    strSQL = strSQL & ",'" & SqlText(reader("tb1_J0002")) & "'"
                    strSQL = strSQL & ",'" & SqlText(reader("tb1_J0003")) & "'"
                    strSQL = strSQL & ",'" & SqlText(reader("tb1_J0004")) & "'"
                    strSQL = strSQL & ",'" & SqlText(reader("tb1_J0010")) & "'"
                    ' J0040 is the sum before the rate is applied. For decTokutei 20 and decJumi
                    ' 10 it is 30.
                    strSQL = strSQL & ",'" & (decTokutei + decJumi) & "'"
                    ' J0041 is always written as 0 here.
                    strSQL = strSQL & ",0"
                    strSQL = strSQL & ",'" & reader("tb1_J0017") + 0 & "'"
                    ' Take decTokutei 15, decJumi 15 and rate 0.5. Each part gives 7.5, which is
                    ' rounded down to 7, so J0045 is 14 rather than the 15 that a single rounding
                    ' of 30 * 0.5 would give.
                    strSQL = strSQL & ",'" & (dblJTensu1 + dblJTensu2) & "'" '点数

                    strSQL = strSQL & ");"

                    ' Each insert runs at once. This method opens no transaction, so if a later
                    ' row fails, the rows already inserted stay in JISY07WK.
                    _database.ExecuteSql(strSQL)

                Loop
            End If
            ' True is set only after every row has been inserted.
            J06031Z更21 = True
            Exit Function
        Catch ex As Exception
            ' The method name is prefixed so the caller can tell which pass failed. The original
            ' exception is kept as the inner exception.
            Throw New Exception("J06031Z更21 " & ex.Message, ex)
        Finally
            ' The reader is disposed on both success and failure, including after Exit Function.
            If Not reader Is Nothing Then
                reader.Dispose()
            End If
        End Try
    End Function
    'J06031Z　更写　　2011.05.16
    Public Function J06031Z更212(gikbn1 As Integer) As Boolean
        ' The reader starts as Nothing for the same Finally check as in J06031Z更21.
        Dim reader As Odbc.OdbcDataReader = Nothing
        Dim strSQL As String

        ' The result follows the same False-until-done rule as J06031Z更21.
        J06031Z更212 = False
        strSQL = "select "
        strSQL = strSQL & " tb1.NENDO" _
                        & " as tb1_NENDO"
        strSQL = strSQL & ",tb1.TUKI" _
                        & " as tb1_TUKI"
        strSQL = strSQL & ",tb1.TCD" _
                        & " as tb1_TCD"
        strSQL = strSQL & ",tb1.HCD" _
                        & " as tb1_HCD"
        strSQL = strSQL & ",tb1.DIV" _
                        & " as tb1_DIV"
        strSQL = strSQL & ",tb1.CHKKEY" _
                        & " as tb1_CHKKEY"
        strSQL = strSQL & ",tb1.J0001" _
                        & " as tb1_J0001"
        strSQL = strSQL & ",tb1.J0002" _
                        & " as tb1_J0002"
        strSQL = strSQL & ",tb1.J0003" _
                        & " as tb1_J0003"
        strSQL = strSQL & ",tb1.J0004" _
                        & " as tb1_J0004"
        strSQL = strSQL & ",tb1.J0010" _
                        & " as tb1_J0010"
        strSQL = strSQL & ",tb1.J0011" _
                        & " as tb1_J0011"
        strSQL = strSQL & ",tb1.J0014" _
                        & " as tb1_J0014"
        strSQL = strSQL & ",tb1.J0017" _
                        & " as tb1_J0017"

        ' The DIV ranges 04-15 and 19-30 complement J06031Z更21's 01-03 and 16-18 within 01-30, so
        ' each DIV from 01 to 30 falls in the range of only one of the two methods. A row
        ' qualifies here only through a nonzero J0011 on itself or on its DIV+30 row in
        ' JISY08F21F.
        strSQL = strSQL & " from JISY08F21F as tb1"
        ' J06031Z更21 uses the same insurer selection. Only the DIV ranges and the extra JISY09F21B
        ' conditions differ.
        strSQL = strSQL & "  where tb1.NENDO =  '" & FiscalYear & "'" _
                 & "  and  tb1.TCD =  " & PrefectureNumber.ToString _
                 & "  and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0)" _
                 & " or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1 " _
                 & " and   " & gikbn1.ToString & "= 1)) " _
                 & " and  tb1.J0010<>'' " _
                 & " and  tb1.HCD between 300 and 887 " _
                 & " and  (tb1.DIV between 04 and 15 " _
                 & " or  tb1.DIV between 19 and 30)" _
                 & " and  (tb1.J0011<>0 " _
                 & " or  ( (select J0011 from JISY08F21F where  NENDO = tb1.NENDO  and  TCD = tb1.TCD  and  HCD = tb1.HCD  and  DIV = tb1.DIV+30) <>0)) "

        Try
            reader = _database.ExecuteSql2(strSQL)
            ' With no rows, nothing is inserted and the result is still True.
            If reader.HasRows Then
                Do While reader.Read
                    ' As in J06031Z更21, this is the row's own J0011-J0014 plus that of its DIV+30
                    ' row, so DIV 5 also reads DIV 35.
                    Dim decTokutei As Decimal = reader("tb1_J0011") - reader("tb1_J0014") + Refer2("JISY08F21F", "J0011-J0014",
                         "NENDO = " & "'" & reader("tb1_NENDO") & "'" & " And " _
                        & "TCD" & " = " & reader("tb1_TCD") & " And " _
                        & "HCD" & " = " & reader("tb1_HCD") & " And " _
                        & "DIV" & " = " & (reader("tb1_DIV") + 30), "") + 0

                    ' JISY09F21B is not read for these DIV values, so its part and its points stay
                    ' zero.
                    Dim decJumi As Decimal = 0

                    Dim decTotal As Decimal = decTokutei + decJumi
                    ' Here rate feeds only dblJTensu1, and J0044 still receives the source J0017.
                    Dim rate As Decimal = reader("tb1_J0017") + 0
                    ' Only one part is rated, so J0045 comes from a single rounding down. For
                    ' decTokutei 7 and rate 1.5 that is 10.5, written as 10.
                    Dim dblJTensu1 As Decimal = _common.Round(decTokutei * rate, 0, enmRoundType.ROUND_DOWN) '点数
                    Dim dblJTensu2 As Decimal = 0 '点数

                    Dim dblJTtl As Decimal = dblJTensu1 + dblJTensu2 '点数

                    ' The insert fills the same JISY07WK columns in the same order as J06031Z更21.
                    strSQL = "insert into JISY07WK("
                    strSQL = strSQL & "  NENDO"
                    strSQL = strSQL & " ,TUKI"
                    strSQL = strSQL & " ,TCD"
                    strSQL = strSQL & " ,HCD"
                    strSQL = strSQL & " ,DIV"
                    strSQL = strSQL & " ,CHKKEY"
                    strSQL = strSQL & " ,J0001"
                    strSQL = strSQL & " ,J0002"
                    strSQL = strSQL & " ,J0003"
                    strSQL = strSQL & " ,J0004"
                    strSQL = strSQL & " ,J0040"
                    strSQL = strSQL & " ,J0041"
                    strSQL = strSQL & " ,J0042"
                    strSQL = strSQL & " ,J0044"
                    strSQL = strSQL & " ,J0045"

                    strSQL = strSQL & ")"

                    strSQL = strSQL & " values("
                    strSQL = strSQL & " '" & reader("tb1_NENDO") & "'"
                    strSQL = strSQL & "," & IIf(IsDBNull(reader("tb1_TUKI")), "null", "'" & SqlText(reader("tb1_TUKI")) & "'")
                    strSQL = strSQL & "," & reader("tb1_TCD").ToString
                    strSQL = strSQL & "," & reader("tb1_HCD").ToString
                    ' This matches J06031Z更21, with the written DIV equal to the source DIV plus
                    ' 30 and CHKKEY rebuilt from the same 15-character prefix.
                    strSQL = strSQL & ",'" & reader("tb1_DIV") + 30 & "'"
                    strSQL = strSQL & ",'" & SqlText(reader("tb1_CHKKEY").ToString.Substring(0, 15)) & reader("tb1_DIV") + 30 & "'"
                    strSQL = strSQL & ",'" & SqlText(reader("tb1_J0001")) & "'"
                    strSQL = strSQL & ",'" & SqlText(reader("tb1_J0002")) & "'"
                    strSQL = strSQL & ",'" & SqlText(reader("tb1_J0003")) & "'"
                    strSQL = strSQL & ",'" & SqlText(reader("tb1_J0004")) & "'"
                    strSQL = strSQL & ",'" & SqlText(reader("tb1_J0010")) & "'"
                    ' With decJumi fixed at 0, J0040 equals decTokutei.
                    strSQL = strSQL & ",'" & (decTokutei + decJumi) & "'"
                    strSQL = strSQL & ",0"
                    strSQL = strSQL & ",'" & reader("tb1_J0017") + 0 & "'"
                    strSQL = strSQL & ",'" & (dblJTensu1 + dblJTensu2) & "'" '点数

                    strSQL = strSQL & ");"

                    ' As in J06031Z更21, each insert runs at once, and earlier inserts are not
                    ' undone if a later one fails.
                    _database.ExecuteSql(strSQL)

                Loop
            End If
            J06031Z更212 = True
            Exit Function
        Catch ex As Exception
            ' The J06031Z更212 prefix tells this pass's failures apart from those of J06031Z更21.
            Throw New Exception("J06031Z更212 " & ex.Message, ex)
        Finally
            If Not reader Is Nothing Then
                ' The reader is disposed on success and on failure alike.
                reader.Dispose()
            End If
        End Try
    End Function
End Class
