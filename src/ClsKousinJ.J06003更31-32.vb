' Prepares two data sets for one fiscal year and prefecture, using the class's shared FiscalYear,
' PrefectureNumber, InsurerNumber and _database. J06003更31 empties the work table JISY07WK and
' refills it from JISY08F31C. Each copied row gets a combined previous-month figure that also
' draws on its companion row eighteen DIV codes higher. J06003更32 resets the patient-count columns
' of every matching DIV 02 row in JISY07002. In both methods gikbn1 chooses the insurer scope: 0
' means only InsurerNumber, 1 means every insurer whose 保険者マスタ SEL is 1. Each method returns True
' or throws an exception prefixed with its own name.
Partial Public Class ClsKousinJ
    '○要介護者負担金

    Public Function J06003更31(gikbn1 As Integer) As Boolean      ''2009/01/14 - 09
        ' Rebuilds JISY07WK from JISY08F31C one row at a time. Each source row becomes one INSERT
        ' built from its values, so the work table ends up holding exactly the rows this query
        ' selects.
        Dim dr As Odbc.OdbcDataReader = Nothing

        J06003更31 = False
        ' Deletes every row in the work table, whatever its year or insurer, so each call replaces
        ' earlier contents instead of adding to them. This runs outside the Try, so a failure here
        ' reaches the caller without the method-name prefix.
        _database.ExecuteSql("Delete From JISY07WK")
        '要介護者負担金項目テーブル
        Dim sql As String
        sql = "select "
        sql &= " tb1.NENDO as tb1_NENDO" '年度
        sql &= ",tb1.TUKI as tb1_TUKI" '月
        sql &= ",tb1.TCD as tb1_TCD" '都道府県都道府県
        sql &= ",tb1.HCD as tb1_HCD" '保険者
        sql &= ",tb1.DIV as tb1_DIV" '項目
        sql &= ",tb1.CHKKEY as tb1_CHKKEY" '0:ノーマル 1:再提出
        sql &= ",tb1.J0001 as tb1_J0001" '(特別な事情)
        sql &= ",tb1.J0002 as tb1_J0002" '(今回対象処遇)
        sql &= ",tb1.J0003 as tb1_J0003" '0:未決定・不明 1:３月見込額の75％
        sql &= ",tb1.J0004 as tb1_J0004" '(CSV用備考)
        sql &= ",tb1.J0010 as tb1_J0010" '今回対象者数
        sql &= ",tb1.J0011 as tb1_J0011" '前月集計
        sql &= ",tb1.J0014 as tb1_J0014" '減
        sql &= ",tb1.J0017 as tb1_J0017" '定率総額
        sql &= " from JISY08F31C as tb1"
        ' FiscalYear is compared as a quoted string, while PrefectureNumber and InsurerNumber are
        ' compared as bare numbers.
        sql &= "  where tb1.NENDO = " & " '" & FiscalYear & "'"
        sql &= " " & " and  tb1.TCD =  " & PrefectureNumber.ToString
        ' gikbn1 is placed straight into the SQL text. With 0, only the current insurer matches.
        ' With 1, every insurer in the prefecture whose master row has SEL = 1 matches. Any other
        ' value matches neither branch, so nothing is selected and the work table stays empty.
        sql &= " " & " and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0) or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1))"
        ' Rows whose J0010 is an empty string are skipped.
        sql &= " " & " and  tb1.J0010<>''"
        sql &= " " & " and  tb1.HCD between 001 and 299"                              ''2008/09/19追加
        ' Only base rows with DIV 1–18 are read. Each one is paired with a companion row whose DIV
        ' is 18 higher, which this query and the calculation below both use.
        sql &= " " & " and  tb1.DIV between 01 and 18"                                ''2008/09/19追加{tb1.DIV between 19 and 36--->01 and 18}
        sql &= " " & " and  (tb1.J0011<>0 "
        ' A base row is kept if its own J0011 is nonzero or its companion row's J0011 is nonzero.
        ' A row with zero in both places is dropped.
        sql &= " " & "or  " & "( " & "(select J0011 from JISY08F31C where  NENDO = tb1.NENDO " & " and  TCD = tb1.TCD " & " and  HCD = tb1.HCD " & " and  DIV = tb1.DIV+18) <>0" & ")) "
        Try
            dr = _database.ExecuteSql2(sql)
            If dr.HasRows Then
                Dim sql2 As String
                ' Each row is inserted while the reader is still open. No row is written when the
                ' query returns nothing, yet the method still returns True.
                While dr.Read
                    sql2 = "insert into JISY07WK("
                    sql2 &= "  NENDO"       '年度
                    sql2 &= " ,TUKI"        '月
                    sql2 &= " ,TCD"         '都道府県都道府県
                    sql2 &= " ,HCD"         '保険者
                    sql2 &= " ,DIV"         '項目
                    sql2 &= " ,CHKKEY"      '0:ノーマル 1:再提出
                    sql2 &= " ,J0001"       '(特別な事情)
                    sql2 &= " ,J0002"       '(今回対象処遇)
                    sql2 &= " ,J0003"       '0:未決定・不明 1:３月見込額の75％
                    sql2 &= " ,J0004"       '(CSV用備考)
                    sql2 &= " ,J0040"       '今回対象者数
                    sql2 &= " ,J0041"       '前月集計
                    sql2 &= " ,J0042"       '減
                    sql2 &= " ,J0044"       '定率総額
                    sql2 &= " ,J0045"       '増
                    sql2 &= ")"
                    sql2 &= " values("
                    sql2 += " '" + SqlText(dr("tb1_NENDO")) + "'"
                    ' A null TUKI is written as SQL null; any other value goes through SqlText and
                    ' is quoted.
                    sql2 += "," + IIf(IsDBNull(dr("tb1_TUKI")), "null", "'" & SqlText(dr("tb1_TUKI")) & "'")
                    ' TCD, HCD and DIV are written unquoted, as numbers.
                    sql2 &= "," & dr("tb1_TCD").ToString           '都道府県都道府県
                    sql2 &= "," & dr("tb1_HCD").ToString           '保険者
                    sql2 &= "," & dr("tb1_DIV").ToString           '項目
                    sql2 += ",'" + SqlText(dr("tb1_CHKKEY")) + "'"          '0:ノーマル 1:再提出
                    sql2 += ",'" + SqlText(dr("tb1_J0001")) + "'"           '(特別な事情)
                    sql2 += ",'" + SqlText(dr("tb1_J0002")) + "'"           '(今回対象処遇)
                    sql2 += ",'" + SqlText(dr("tb1_J0003")) + "'"           '0:未決定・不明 1:３月見込額の75％
                    sql2 += ",'" + SqlText(dr("tb1_J0004")) + "'"           '(CSV用備考)
                    ' The values shift columns here: source J0010 goes to J0040, and source J0017
                    ' goes to J0044 below.
                    sql2 += ",'" + SqlText(dr("tb1_J0010")) + "'"         '今回対象者数
                    ' J0041 is this row's J0011 minus J0014, plus what Refer2 returns for the
                    ' expression J0011-J0014 on the companion row with DIV + 18. Example: DIV 3
                    ' with J0011 = 100 and J0014 = 20, and row DIV 21 giving 30, stores 80 + 30 =
                    ' 110. The arithmetic is late-bound on the reader's Object values.
                    sql2 &= "," & ((dr("tb1_J0011") - dr("tb1_J0014")) + Refer2("JISY08F31C", "J0011-J0014", "NENDO = '" & SqlText(dr("tb1_NENDO")) & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "DIV" & " = " & (dr("tb1_DIV") + 18), "")).ToString      '前月集計 2009/02/12 '2009/02/20
                    ' The decrease (J0042) and increase (J0045) columns always start at 0 in the
                    ' work table.
                    sql2 &= "," & "0"                            '減
                    sql2 &= "," & dr("tb1_J0017").ToString           '定率総額
                    sql2 &= "," & "0"                              '増
                    sql2 &= ");"
                    _database.ExecuteSql(sql2)
                End While
            End If
            ' Reached only after every row has been inserted. Any failure jumps to Catch, so the
            ' earlier False is never what the caller receives.
            J06003更31 = True
        Catch ex As Exception
            ' Adds the method name to the message and keeps the original exception as the inner
            ' exception.
            Throw New Exception("J06003更31 " & ex.Message, ex)
        Finally
            ' Runs on both success and failure, so the reader is closed even when an insert
            ' throws.
            If dr IsNot Nothing Then
                Call dr.Dispose()
            End If
        End Try
        Return J06003更31
    End Function

    Public Function J06003更32(gikbn1 As Integer) As Boolean
        ' Finds the DIV 02 rows of JISY07002 for the chosen insurer scope and clears their count
        ' columns one row at a time. Each row is updated by its PKSEQ.
        Dim dr As Odbc.OdbcDataReader = Nothing

        J06003更32 = False
        '要介護者負担金給付管理対象実績
        Dim sql As String
        sql = "select "
        ' Many columns are selected, but only PKSEQ is read, to target each UPDATE.
        sql &= " tb1.PKSEQ as tb1_PKSEQ"
        sql &= ",tb1.NENDO as tb1_NENDO" '年度
        sql &= ",tb1.TUKI as tb1_TUKI" '月
        sql &= ",tb1.TCD as tb1_TCD" '都道府県都道府県
        sql &= ",tb1.HCD as tb1_HCD" '保険者
        sql &= ",tb1.DIV as tb1_DIV" '項目
        sql &= ",tb1.CHKKEY as tb1_CHKKEY" '0:ノーマル 1:再提出
        sql &= ",tb1.J300101 as tb1_J300101" '在宅_入院患者(25年)
        sql &= ",tb1.J300102 as tb1_J300102" '在宅_入院患者(24年)
        sql &= ",tb1.J300103 as tb1_J300103" '在宅_入院患者(23年)
        sql &= ",tb1.J300104 as tb1_J300104" '在宅_入院患者(22年)
        sql &= ",tb1.J300105 as tb1_J300105" '在宅_入院患者(21年)
        sql &= ",tb1.J300106 as tb1_J300106" '在宅_入院患者(20年)
        sql &= ",tb1.J300107 as tb1_J300107" '在宅_入院患者(19年)
        sql &= ",tb1.J300108 as tb1_J300108" '在宅_入院患者(18年)
        sql &= ",tb1.J300109 as tb1_J300109" '在宅_入院患者(17年)
        sql &= ",tb1.J300201 as tb1_J300201" '不在_入院患者(25年)
        sql &= ",tb1.J300202 as tb1_J300202" '不在_入院患者(24年)
        sql &= ",tb1.J300203 as tb1_J300203" '不在_入院患者(23年)
        sql &= ",tb1.J300204 as tb1_J300204" '不在_入院患者(22年)
        sql &= ",tb1.J300205 as tb1_J300205" '不在_入院患者(21年)
        sql &= ",tb1.J300206 as tb1_J300206" '不在_入院患者(20年)
        sql &= ",tb1.J300207 as tb1_J300207" '不在_入院患者(19年)
        sql &= ",tb1.J300208 as tb1_J300208" '不在_入院患者(18年)
        sql &= ",tb1.J300209 as tb1_J300209" '不在_入院患者(17年)
        sql &= ",tb1.J300301 as tb1_J300301" '訪問_入院患者(25年)
        sql &= ",tb1.J300302 as tb1_J300302" '訪問_入院患者(24年)
        sql &= ",tb1.J300303 as tb1_J300303" '訪問_入院患者(23年)
        sql &= ",tb1.J300304 as tb1_J300304" '訪問_入院患者(22年)
        sql &= ",tb1.J300305 as tb1_J300305" '訪問_入院患者(21年)
        sql &= ",tb1.J300306 as tb1_J300306" '訪問_入院患者(20年)
        sql &= ",tb1.J300307 as tb1_J300307" '訪問_入院患者(19年)
        sql &= ",tb1.J300308 as tb1_J300308" '訪問_入院患者(18年)
        sql &= ",tb1.J300309 as tb1_J300309" '訪問_入院患者(17年)
        sql &= ",tb1.J300401 as tb1_J300401" '訪看_入院患者(25年)
        sql &= ",tb1.J300402 as tb1_J300402" '訪看_入院患者(24年)
        sql &= ",tb1.J300403 as tb1_J300403" '訪看_入院患者(23年)
        sql &= ",tb1.J300404 as tb1_J300404" '訪看_入院患者(22年)
        sql &= ",tb1.J300405 as tb1_J300405" '訪看_入院患者(21年)
        sql &= ",tb1.J300406 as tb1_J300406" '訪看_入院患者(20年)
        sql &= ",tb1.J300407 as tb1_J300407" '訪看_入院患者(19年)
        sql &= ",tb1.J300408 as tb1_J300408" '訪看_入院患者(18年)
        sql &= ",tb1.J300409 as tb1_J300409" '訪看_入院患者(17年)
        sql &= ",tb1.J304001 as tb1_J304001" '再提出_在宅_入院患者(25年)
        sql &= ",tb1.J304002 as tb1_J304002" '再提出_在宅_入院患者(24年)
        sql &= ",tb1.J304003 as tb1_J304003" '再提出_在宅_入院患者(23年)
        sql &= ",tb1.J304004 as tb1_J304004" '再提出_在宅_入院患者(22年)
        sql &= ",tb1.J304005 as tb1_J304005" '再提出_在宅_入院患者(21年)
        sql &= ",tb1.J304006 as tb1_J304006" '再提出_在宅_入院患者(20年)
        sql &= ",tb1.J304007 as tb1_J304007" '再提出_在宅_入院患者(19年)
        sql &= ",tb1.J304008 as tb1_J304008" '再提出_在宅_入院患者(18年)
        sql &= ",tb1.J304009 as tb1_J304009" '再提出_在宅_入院患者(17年)
        sql &= ",tb1.J304101 as tb1_J304101" '再提出_不在_入院患者(25年)
        sql &= ",tb1.J304102 as tb1_J304102" '再提出_不在_入院患者(24年)
        sql &= ",tb1.J304103 as tb1_J304103" '再提出_不在_入院患者(23年)
        sql &= ",tb1.J304104 as tb1_J304104" '再提出_不在_入院患者(22年)
        sql &= ",tb1.J304105 as tb1_J304105" '再提出_不在_入院患者(21年)
        sql &= ",tb1.J304106 as tb1_J304106" '再提出_不在_入院患者(20年)
        sql &= ",tb1.J304107 as tb1_J304107" '再提出_不在_入院患者(19年)
        sql &= ",tb1.J304108 as tb1_J304108" '再提出_不在_入院患者(18年)
        sql &= ",tb1.J304109 as tb1_J304109" '再提出_不在_入院患者(17年)
        sql &= ",tb1.J304401 as tb1_J304401" '再提出_訪問_入院患者(25年)
        sql &= ",tb1.J304402 as tb1_J304402" '再提出_訪問_入院患者(24年)
        sql &= ",tb1.J304403 as tb1_J304403" '再提出_訪問_入院患者(23年)
        sql &= ",tb1.J304404 as tb1_J304404" '再提出_訪問_入院患者(22年)
        sql &= ",tb1.J304405 as tb1_J304405" '再提出_訪問_入院患者(21年)
        sql &= ",tb1.J304406 as tb1_J304406" '再提出_訪問_入院患者(20年)
        sql &= ",tb1.J304407 as tb1_J304407" '再提出_訪問_入院患者(19年)
        sql &= ",tb1.J304408 as tb1_J304408" '再提出_訪問_入院患者(18年)
        sql &= ",tb1.J304409 as tb1_J304409" '再提出_訪問_入院患者(17年)
        sql &= ",tb1.J304501 as tb1_J304501" '再提出_訪看_入院患者(25年)
        sql &= ",tb1.J304502 as tb1_J304502" '再提出_訪看_入院患者(24年)
        sql &= ",tb1.J304503 as tb1_J304503" '再提出_訪看_入院患者(23年)
        sql &= ",tb1.J304504 as tb1_J304504" '再提出_訪看_入院患者(22年)
        sql &= ",tb1.J304505 as tb1_J304505" '再提出_訪看_入院患者(21年)
        sql &= ",tb1.J304506 as tb1_J304506" '再提出_訪看_入院患者(20年)
        sql &= ",tb1.J304507 as tb1_J304507" '再提出_訪看_入院患者(19年)
        sql &= ",tb1.J304508 as tb1_J304508" '再提出_訪看_入院患者(18年)
        sql &= ",tb1.J304509 as tb1_J304509" '再提出_訪看_入院患者(17年)
        sql &= " from JISY07002 as tb1"
        sql &= "  where tb1.NENDO = " & " '" & FiscalYear & "'"
        sql &= " " & " and  tb1.TCD =  " & PrefectureNumber.ToString
        ' Uses the same gikbn1 insurer filter as J06003更31: 0 for the current insurer, 1 for all
        ' insurers with SEL = 1, and no rows for any other value.
        sql &= " " & " and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0) or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1))"
        ' Only DIV 02 rows are reset. Rows of every other DIV are left untouched.
        sql &= " " & " and  tb1.DIV = 02 "
        Try
            dr = _database.ExecuteSql2(sql)
            If dr.HasRows Then
                Dim sql2 As String
                While dr.Read
                    ' Blanks the J3001xx–J3004xx groups and the J3040xx group with empty strings.
                    ' The remaining resubmission groups are set to numeric 0.
                    sql2 = "UPDATE JISY07002 SET "
                    sql2 &= " J300101 = ''"       '在宅_入院患者(25年)
                    sql2 &= ",J300102 = ''"       '在宅_入院患者(24年)
                    sql2 &= ",J300103 = ''"       '在宅_入院患者(23年)
                    sql2 &= ",J300104 = ''"       '在宅_入院患者(22年)
                    sql2 &= ",J300105 = ''"       '在宅_入院患者(21年)
                    sql2 &= ",J300106 = ''"       '在宅_入院患者(20年)
                    sql2 &= ",J300107 = ''"       '在宅_入院患者(19年)
                    sql2 &= ",J300108 = ''"       '在宅_入院患者(18年)
                    sql2 &= ",J300109 = ''"       '在宅_入院患者(17年)
                    sql2 &= ",J300201 = ''"       '不在_入院患者(25年)
                    sql2 &= ",J300202 = ''"       '不在_入院患者(24年)
                    sql2 &= ",J300203 = ''"       '不在_入院患者(23年)
                    sql2 &= ",J300204 = ''"       '不在_入院患者(22年)
                    sql2 &= ",J300205 = ''"       '不在_入院患者(21年)
                    sql2 &= ",J300206 = ''"       '不在_入院患者(20年)
                    sql2 &= ",J300207 = ''"       '不在_入院患者(19年)
                    sql2 &= ",J300208 = ''"       '不在_入院患者(18年)
                    sql2 &= ",J300209 = ''"       '不在_入院患者(17年)
                    sql2 &= ",J300301 = ''"       '訪問_入院患者(25年)
                    sql2 &= ",J300302 = ''"       '訪問_入院患者(24年)
                    sql2 &= ",J300303 = ''"       '訪問_入院患者(23年)
                    sql2 &= ",J300304 = ''"       '訪問_入院患者(22年)
                    sql2 &= ",J300305 = ''"       '訪問_入院患者(21年)
                    sql2 &= ",J300306 = ''"       '訪問_入院患者(20年)
                    sql2 &= ",J300307 = ''"       '訪問_入院患者(19年)
                    sql2 &= ",J300308 = ''"       '訪問_入院患者(18年)
                    sql2 &= ",J300309 = ''"       '訪問_入院患者(17年)
                    sql2 &= ",J300401 = ''"       '訪看_入院患者(25年)
                    sql2 &= ",J300402 = ''"       '訪看_入院患者(24年)
                    sql2 &= ",J300403 = ''"       '訪看_入院患者(23年)
                    sql2 &= ",J300404 = ''"       '訪看_入院患者(22年)
                    sql2 &= ",J300405 = ''"       '訪看_入院患者(21年)
                    sql2 &= ",J300406 = ''"       '訪看_入院患者(20年)
                    sql2 &= ",J300407 = ''"       '訪看_入院患者(19年)
                    sql2 &= ",J300408 = ''"       '訪看_入院患者(18年)
                    sql2 &= ",J300409 = ''"       '訪看_入院患者(17年)
                    sql2 &= ",J304001 = ''"       '再提出_在宅_入院患者(25年)
                    sql2 &= ",J304002 = ''"       '再提出_在宅_入院患者(24年)
                    sql2 &= ",J304003 = ''"       '再提出_在宅_入院患者(23年)
                    sql2 &= ",J304004 = ''"       '再提出_在宅_入院患者(22年)
                    sql2 &= ",J304005 = ''"       '再提出_在宅_入院患者(21年)
                    sql2 &= ",J304006 = ''"       '再提出_在宅_入院患者(20年)
                    sql2 &= ",J304007 = ''"       '再提出_在宅_入院患者(19年)
                    sql2 &= ",J304008 = ''"       '再提出_在宅_入院患者(18年)
                    sql2 &= ",J304009 = ''"       '再提出_在宅_入院患者(17年)
                    ' From here on the value is the number 0, concatenated as the text "0", not an
                    ' empty string.
                    sql2 &= ",J304101 =  " & 0     '再提出_不在_入院患者(25年)
                    sql2 &= ",J304102 =  " & 0     '再提出_不在_入院患者(24年)
                    sql2 &= ",J304103 =  " & 0     '再提出_不在_入院患者(23年)
                    sql2 &= ",J304104 =  " & 0     '再提出_不在_入院患者(22年)
                    sql2 &= ",J304105 =  " & 0     '再提出_不在_入院患者(21年)
                    sql2 &= ",J304106 =  " & 0     '再提出_不在_入院患者(20年)
                    sql2 &= ",J304107 =  " & 0     '再提出_不在_入院患者(19年)
                    sql2 &= ",J304108 =  " & 0     '再提出_不在_入院患者(18年)
                    sql2 &= ",J304109 =  " & 0     '再提出_不在_入院患者(17年)
                    sql2 &= ",J304401 =  " & 0     '再提出_訪問_入院患者(25年)
                    sql2 &= ",J304402 =  " & 0     '再提出_訪問_入院患者(24年)
                    sql2 &= ",J304403 =  " & 0     '再提出_訪問_入院患者(23年)
                    sql2 &= ",J304404 =  " & 0     '再提出_訪問_入院患者(22年)
                    sql2 &= ",J304405 =  " & 0     '再提出_訪問_入院患者(21年)
                    sql2 &= ",J304406 =  " & 0     '再提出_訪問_入院患者(20年)
                    sql2 &= ",J304407 =  " & 0     '再提出_訪問_入院患者(19年)
                    sql2 &= ",J304408 =  " & 0     '再提出_訪問_入院患者(18年)
                    sql2 &= ",J304409 =  " & 0     '再提出_訪問_入院患者(17年)
                    sql2 &= ",J304501 =  " & 0     '再提出_訪看_入院患者(25年)
                    sql2 &= ",J304502 =  " & 0     '再提出_訪看_入院患者(24年)
                    sql2 &= ",J304503 =  " & 0     '再提出_訪看_入院患者(23年)
                    sql2 &= ",J304504 =  " & 0     '再提出_訪看_入院患者(22年)
                    sql2 &= ",J304505 =  " & 0     '再提出_訪看_入院患者(21年)
                    sql2 &= ",J304506 =  " & 0     '再提出_訪看_入院患者(20年)
                    sql2 &= ",J304507 =  " & 0     '再提出_訪看_入院患者(19年)
                    sql2 &= ",J304508 =  " & 0     '再提出_訪看_入院患者(18年)
                    sql2 &= ",J304509 =  " & 0     '再提出_訪看_入院患者(17年)
                    ' Each UPDATE touches only the row whose PKSEQ was just read, so one UPDATE
                    ' runs for each selected row.
                    sql2 += " where PKSEQ = " & dr("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(sql2)
                End While
            End If
            ' Reached only after all updates succeed; if none were selected, the method still
            ' returns True.
            J06003更32 = True
        Catch ex As Exception
            Throw New Exception("J06003更32 " & ex.Message, ex)
        Finally
            If dr IsNot Nothing Then
                Call dr.Dispose()
            End If
        End Try
        Return J06003更32
    End Function

End Class
