Option Explicit On

Imports System.Data.Odbc
Imports BRINOVAN.Const_vb

Partial Public Class ClsKousin月年

    ''' <summary>
    ''' For every GETUC02 row of the month, prefecture and insurer given by YearMonth,
    ''' PrefectureCode and InsurerNumber, this overwrites the selected G0C columns with totals
    ''' fetched through Refer2 from named source tables. The function either returns True or throws;
    ''' it never returns False.
    ''' </summary>
    Public Function 月報転記2() As Boolean
        ' The reader starts as Nothing so the Finally block can tell whether ExecuteSql2 got as
        ' far as assigning it.
        Dim reader As OdbcDataReader = Nothing
        ' This becomes True only after all rows are processed, including when no rows match.
        ' Because the Catch always rethrows, a False value never reaches the Return.
        Dim blnRtn As Boolean = False
        ' This is the select statement that finds the report rows; the per-row UPDATE text is kept
        ' separately in strSql.
        Dim sql As String

        ' Columns are aliased with a tb1_ prefix, and the loop reads them by those alias names.
        ' Renaming an alias breaks the matching reader.Item call.
        sql = "select "
        ' PKSEQ is the only key the UPDATE uses to find its row again, so it must stay in this
        ' select list.
        sql += " tb1.PKSEQ as tb1_PKSEQ"
        ' NENDO is selected with the rest, but the UPDATE conditions are built only from TUKI,
        ' TCD, HCD and PKSEQ.
        sql += ",tb1.NENDO as tb1_NENDO"
        ' TUKI, TCD and HCD are read back from each row and reused as the lookup conditions. The
        ' source totals therefore always match the row's own month, prefecture and insurer.
        sql += ",tb1.TUKI as tb1_TUKI"
        ' TCD is the prefecture key; it is matched against PrefectureCode below.
        sql += ",tb1.TCD as tb1_TCD"
        ' HCD is the insurer key; it is matched against InsurerNumber below.
        sql += ",tb1.HCD as tb1_HCD"
        ' Every lookup below uses DIV = 2, whatever value this row's DIV holds.
        sql += ",tb1.DIV as tb1_DIV"
        sql += ",tb1.CHKKEY as tb1_CHKKEY"
        ' 1***** acd   t111 食事差額                  attr: 数式項目(0010101) () (範囲: nil)
        sql += ",tb1.G0C187 as tb1_G0C187"
        ' 2***** acd   t112                           attr: 数式項目(0010101) () (範囲: nil)
        sql += ",tb1.G0C188 as tb1_G0C188"
        ' 3***** acd   t113                           attr: 数式項目(0010101) () (範囲: nil)
        sql += ",tb1.G0C189 as tb1_G0C189"
        ' 4***** acd   t114                           attr: 数式項目(0010101) () (範囲: nil)
        sql += ",tb1.G0C190 as tb1_G0C190"
        ' 5***** acd   t115                           attr: 数式項目(0010101) () (範囲: nil)
        sql += ",tb1.G0C192 as tb1_G0C192"
        ' 6***** acd   t116                           attr: 数式項目(0010101) () (範囲: nil)
        sql += ",tb1.G0C193 as tb1_G0C193"
        ' 7***** acd   t121 食事負担額                attr: 数式項目(0010101) () (範囲: nil)
        sql += ",tb1.G0C194 as tb1_G0C194"
        ' 8***** acd   t122                           attr: 数式項目(0010101) () (範囲: nil)
        sql += ",tb1.G0C195 as tb1_G0C195"
        ' 9***** acd   t123                           attr: 数式項目(0010101) () (範囲: nil)
        sql += ",tb1.G0C196 as tb1_G0C196"
        ' 10***** acd   t124                           attr: 数式項目(0010101) () (範囲: nil)
        sql += ",tb1.G0C198 as tb1_G0C198"
        ' 11***** acd   t125                           attr: 数式項目(0010101) () (範囲: nil)
        sql += ",tb1.G0C199 as tb1_G0C199"
        ' 12***** acd   t126                           attr: 数式項目(0010101) () (範囲: nil)
        sql += ",tb1.G0C200 as tb1_G0C200"
        ' 13***** acd   t127                           attr: 数式項目(0010101) () (範囲: nil)
        sql += ",tb1.G0C201 as tb1_G0C201"
        ' 14***** acd   t128                           attr: 数式項目(0010101) () (範囲: nil)
        sql += ",tb1.G0C203 as tb1_G0C203"
        ' ＊＊秋田療養費＊＊
        ' 12***** acd   rk071 和暦 年                  attr: 数式項目(0010101) () (範囲: nil)
        sql += ",tb1.G0C216 as tb1_G0C216"
        ' 13***** acd   rk072 月                       attr: 数式項目(0010101) () (範囲: nil)
        sql += ",tb1.G0C217 as tb1_G0C217"
        ' 14***** acd   rk073 1*費用額(9位)            attr: 数式項目(0010101) () (範囲: nil)
        sql += ",tb1.G0C218 as tb1_G0C218"
        ' 15***** acd   rk074 2*一部負担額金            attr: 数式項目(0010101) () (範囲: nil)
        sql += ",tb1.G0C219 as tb1_G0C219"
        ' 16***** acd   rk07A 3.A 処置点数              attr: 数式項目(0010101) () (範囲: nil)
        sql += ",tb1.G0C221 as tb1_G0C221"
        ' ＊＊秋田県移送費＊＊
        ' 28***** acd   ik11 和暦 年                   attr: 数式項目(0010101) () (範囲: nil)
        sql += ",tb1.G0C228 as tb1_G0C228"
        ' 29***** acd   ik12 月                        attr: 数式項目(0010101) () (範囲: nil)
        sql += ",tb1.G0C229 as tb1_G0C229"
        ' 30***** acd   ik13 1*対象人員(9位)           attr: 数式項目(0010101) () (範囲: nil)
        sql += ",tb1.G0C230 as tb1_G0C230"
        ' 31***** acd   ik14 2*対象回数(9位)           attr: 数式項目(0010101) () (範囲: nil)
        sql += ",tb1.G0C231 as tb1_G0C231"
        ' 32***** acd   ik15 3*一部負担金              attr: 数式項目(0010101) () (範囲: nil)
        sql += ",tb1.G0C233 as tb1_G0C233"
        ' 通常給付
        ' 23***** acd   t11 件数                       attr: 数式項目(0010101) () (範囲: nil)
        sql += ",tb1.G0C438 as tb1_G0C438"
        ' 24***** acd   t12 日数                       attr: 数式項目(0010101) () (範囲: nil)
        sql += ",tb1.G0C439 as tb1_G0C439"
        ' 25***** acd   t13 費用額                     attr: 数式項目(0010101) () (範囲: nil)
        sql += ",tb1.G0C440 as tb1_G0C440"
        ' 26***** acd   t21 件数                       attr: 数式項目(0010101) () (範囲: nil)
        sql += ",tb1.G0C441 as tb1_G0C441"
        ' 27***** acd   t22 日数                       attr: 数式項目(0010101) () (範囲: nil)
        sql += ",tb1.G0C442 as tb1_G0C442"
        ' 28***** acd   t23 費用額                     attr: 数式項目(0010101) () (範囲: nil)
        sql += ",tb1.G0C443 as tb1_G0C443"
        ' 29***** acd   t31 件数                       attr: 数式項目(0010101) () (範囲: nil)
        sql += ",tb1.G0C444 as tb1_G0C444"
        ' 30***** acd   t32 日数                       attr: 数式項目(0010101) () (範囲: nil)
        sql += ",tb1.G0C445 as tb1_G0C445"
        ' 31***** acd   t33 費用額                     attr: 数式項目(0010101) () (範囲: nil)
        sql += ",tb1.G0C446 as tb1_G0C446"
        ' 32***** acd   t41 件数                       attr: 数式項目(0010101) () (範囲: nil)
        sql += ",tb1.G0C450 as tb1_G0C450"
        ' 33***** acd   t42 日数                       attr: 数式項目(0010101) () (範囲: nil)
        sql += ",tb1.G0C451 as tb1_G0C451"
        ' 34***** acd   t43 費用額                     attr: 数式項目(0010101) () (範囲: nil)
        sql += ",tb1.G0C452 as tb1_G0C452"
        ' 35***** acd   t261 現物（出産育児）          attr: 数式項目(0010101) () (範囲: nil)
        sql += ",tb1.G0C453 as tb1_G0C453"
        ' 36***** acd   t262 現金（出産育児）          attr: 数式項目(0010101) () (範囲: nil)
        sql += ",tb1.G0C454 as tb1_G0C454"
        ' 37***** acd   t263 現金（出産育児）一時金    attr: 数式項目(0010101) () (範囲: nil)
        sql += ",tb1.G0C455 as tb1_G0C455"
        ' 38***** acd   t271 現金（葬祭費）            attr: 数式項目(0010101) () (範囲: nil)
        sql += ",tb1.G0C456 as tb1_G0C456"
        ' 39***** acd   t272 現金（葬祭費）            attr: 数式項目(0010101) () (範囲: nil)
        sql += ",tb1.G0C457 as tb1_G0C457"
        ' 40***** acd   t273 現金（葬祭費）一時金      attr: 数式項目(0010101) () (範囲: nil)
        sql += ",tb1.G0C458 as tb1_G0C458"
        ' 高額療養費
        ' 17***** acd   t2311 現物                     attr: 数式項目(0010101) () (範囲: nil)
        sql += ",tb1.G0C222 as tb1_G0C222"
        ' 18***** acd   t2312 現金（申請）             attr: 数式項目(0010101) () (範囲: nil)
        sql += ",tb1.G0C223 as tb1_G0C223"
        ' 19***** acd   t2313 現金（現物化）           attr: 数式項目(0010101) () (範囲: nil)
        sql += ",tb1.G0C224 as tb1_G0C224"
        ' 20***** acd   th232 延件数                   attr: 数式項目(0010101) () (範囲: nil)
        sql += ",tb1.G0C225 as tb1_G0C225"
        ' 21***** acd   th234 負担額                   attr: 数式項目(0010101) () (範囲: nil)
        sql += ",tb1.G0C227 as tb1_G0C227"
        ' The same table is both read here and updated in the loop; only the G0C columns named in
        ' the UPDATE change.
        sql += " from GETUC02 as tb1"
        ' TUKI is compared as a quoted string. Single quotes in YearMonth are doubled so a quote
        ' inside the value cannot end the literal early.
        sql += " where tb1.TUKI = '" & Replace(CStr(YearMonth), "'", "''") & "'"
        ' TCD and HCD are compared without quotes, so PrefectureCode and InsurerNumber must render
        ' as plain numeric text.
        sql += " and tb1.TCD = " & PrefectureCode.ToString
        ' Together with TUKI and TCD, HCD narrows the read to one insurer. Every row it returns is
        ' rewritten by the loop below.
        sql += " and tb1.HCD = " & InsurerNumber.ToString
        ' The statement ends with a semicolon, just as each UPDATE does.
        sql += ";"

        Try
            ' A single reader over the select result drives the loop. The UPDATEs go through
            ' ExecuteSql while this reader is still open.
            reader = _database.ExecuteSql2(sql)

            ' When nothing matches, the loop is skipped, no UPDATE is issued, and the function
            ' still returns True.
            If reader.HasRows Then
                ' This holds the UPDATE text for one row at a time.
                Dim strSql As String

                ' The reader is forward-only, so each report row is read and updated exactly once,
                ' in the order the select returns them.
                Do While (reader.Read())
                    ' The SET list is rebuilt from scratch for each row. Only this first
                    ' assignment has no leading comma; every later one starts with a comma, so the
                    ' first entry must stay first or the statement will not parse.
                    strSql = "UPDATE GETUC02 SET "
                    ' 1***** acd   t111 食事差額                  attr: 数式項目(0010101) () (範囲: nil)
                    strSql += " G0C187 =  " & Refer2("保険給付", "T281", "TUKI = '" & reader.Item("tb1_TUKI") & "' And TCD = " & reader.Item("tb1_TCD") & " And HCD = " & reader.Item("tb1_HCD") & " And DIV = 2", "")
                    ' 2***** acd   t112                           attr: 数式項目(0010101) () (範囲: nil)
                    strSql += ",G0C188 =  " & Refer2("保険給付", "T283", "TUKI = '" & reader.Item("tb1_TUKI") & "' And TCD = " & reader.Item("tb1_TCD") & " And HCD = " & reader.Item("tb1_HCD") & " And DIV = 2", "")
                    ' 3***** acd   t113                           attr: 数式項目(0010101) () (範囲: nil)
                    strSql += ",G0C189 =  " & Refer2("保険給付", "T284", "TUKI = '" & reader.Item("tb1_TUKI") & "' And TCD = " & reader.Item("tb1_TCD") & " And HCD = " & reader.Item("tb1_HCD") & " And DIV = 2", "")
                    ' 4***** acd   t114                           attr: 数式項目(0010101) () (範囲: nil)
                    strSql += ",G0C190 =  " & Refer2("保険給付", "T285", "TUKI = '" & reader.Item("tb1_TUKI") & "' And TCD = " & reader.Item("tb1_TCD") & " And HCD = " & reader.Item("tb1_HCD") & " And DIV = 2", "")
                    ' 5***** acd   t115                           attr: 数式項目(0010101) () (範囲: nil)
                    strSql += ",G0C192 =  " & Refer2("保険給付", "T286", "TUKI = '" & reader.Item("tb1_TUKI") & "' And TCD = " & reader.Item("tb1_TCD") & " And HCD = " & reader.Item("tb1_HCD") & " And DIV = 2", "")
                    ' 6***** acd   t116                           attr: 数式項目(0010101) () (範囲: nil)
                    strSql += ",G0C193 =  " & Refer2("保険給付", "T261", "TUKI = '" & reader.Item("tb1_TUKI") & "' And TCD = " & reader.Item("tb1_TCD") & " And HCD = " & reader.Item("tb1_HCD") & " And DIV = 2", "")
                    ' 7***** acd   t121 食事負担額                attr: 数式項目(0010101) () (範囲: nil)
                    strSql += ",G0C194 =  " & Refer2("保険給付", "T263", "TUKI = '" & reader.Item("tb1_TUKI") & "' And TCD = " & reader.Item("tb1_TCD") & " And HCD = " & reader.Item("tb1_HCD") & " And DIV = 2", "")
                    ' 8***** acd   t122                           attr: 数式項目(0010101) () (範囲: nil)
                    strSql += ",G0C195 =  " & Refer2("保険給付", "T264", "TUKI = '" & reader.Item("tb1_TUKI") & "' And TCD = " & reader.Item("tb1_TCD") & " And HCD = " & reader.Item("tb1_HCD") & " And DIV = 2", "")
                    ' 9***** acd   t123                           attr: 数式項目(0010101) () (範囲: nil)
                    strSql += ",G0C196 =  " & Refer2("保険給付", "T265", "TUKI = '" & reader.Item("tb1_TUKI") & "' And TCD = " & reader.Item("tb1_TCD") & " And HCD = " & reader.Item("tb1_HCD") & " And DIV = 2", "")
                    ' 10***** acd   t124                           attr: 数式項目(0010101) () (範囲: nil)
                    strSql += ",G0C198 =  " & Refer2("保険給付", "T266", "TUKI = '" & reader.Item("tb1_TUKI") & "' And TCD = " & reader.Item("tb1_TCD") & " And HCD = " & reader.Item("tb1_HCD") & " And DIV = 2", "")
                    ' 11***** acd   t125                           attr: 数式項目(0010101) () (範囲: nil)
                    strSql += ",G0C199 =  " & Refer2("食事差額", "T111", "TUKI = '" & reader.Item("tb1_TUKI") & "' And TCD = " & reader.Item("tb1_TCD") & " And HCD = " & reader.Item("tb1_HCD") & " And DIV = 2", "")
                    ' 12***** acd   t126                           attr: 数式項目(0010101) () (範囲: nil)
                    strSql += ",G0C200 =  " & Refer2("食事差額", "T114", "TUKI = '" & reader.Item("tb1_TUKI") & "' And TCD = " & reader.Item("tb1_TCD") & " And HCD = " & reader.Item("tb1_HCD") & " And DIV = 2", "")
                    ' 13***** acd   t127                           attr: 数式項目(0010101) () (範囲: nil)
                    strSql += ",G0C201 =  " & Refer2("食事差額", "T115", "TUKI = '" & reader.Item("tb1_TUKI") & "' And TCD = " & reader.Item("tb1_TCD") & " And HCD = " & reader.Item("tb1_HCD") & " And DIV = 2", "")
                    ' 14***** acd   t128                           attr: 数式項目(0010101) () (範囲: nil)
                    strSql += ",G0C203 =  " & Refer2("食事差額", "T116", "TUKI = '" & reader.Item("tb1_TUKI") & "' And TCD = " & reader.Item("tb1_TCD") & " And HCD = " & reader.Item("tb1_HCD") & " And DIV = 2", "")
                    ' ＊＊秋田療養費＊＊
                    ' 15***** acd   rk071 和暦 年                  attr: 数式項目(0010101) () (範囲: nil)
                    strSql += ",G0C216 =  " & Refer2("秋田療養費", "RK271", "TUKI = '" & reader.Item("tb1_TUKI") & "' And TCD = " & reader.Item("tb1_TCD") & " And HCD = " & reader.Item("tb1_HCD") & " And DIV = 2", "")
                    ' 16***** acd   rk072 月                       attr: 数式項目(0010101) () (範囲: nil)
                    strSql += ",G0C217 =  " & Refer2("秋田療養費", "RK272", "TUKI = '" & reader.Item("tb1_TUKI") & "' And TCD = " & reader.Item("tb1_TCD") & " And HCD = " & reader.Item("tb1_HCD") & " And DIV = 2", "")
                    ' 17***** acd   rk073 1*費用額(9位)            attr: 数式項目(0010101) () (範囲: nil)
                    strSql += ",G0C218 =  " & Refer2("秋田療養費", "RK273", "TUKI = '" & reader.Item("tb1_TUKI") & "' And TCD = " & reader.Item("tb1_TCD") & " And HCD = " & reader.Item("tb1_HCD") & " And DIV = 2", "")
                    ' 18***** acd   rk074 2*一部負担額金            attr: 数式項目(0010101) () (範囲: nil)
                    strSql += ",G0C219 =  " & Refer2("秋田療養費", "RK274", "TUKI = '" & reader.Item("tb1_TUKI") & "' And TCD = " & reader.Item("tb1_TCD") & " And HCD = " & reader.Item("tb1_HCD") & " And DIV = 2", "")
                    ' 19***** acd   rk07A 3.A 処置点数              attr: 数式項目(0010101) () (範囲: nil)
                    strSql += ",G0C221 =  " & Refer2("秋田療養費", "RK275", "TUKI = '" & reader.Item("tb1_TUKI") & "' And TCD = " & reader.Item("tb1_TCD") & " And HCD = " & reader.Item("tb1_HCD") & " And DIV = 2", "")
                    ' ＊＊秋田県移送費＊＊
                    ' 28***** acd   ik11 和暦 年                   attr: 数式項目(0010101) () (範囲: nil)
                    strSql += ",G0C228 =  " & Refer2("秋田移送費", "IK31", "TUKI = '" & reader.Item("tb1_TUKI") & "' And TCD = " & reader.Item("tb1_TCD") & " And HCD = " & reader.Item("tb1_HCD") & " And DIV = 2", "")
                    ' 29***** acd   ik12 月                        attr: 数式項目(0010101) () (範囲: nil)
                    strSql += ",G0C229 =  " & Refer2("秋田移送費", "IK32", "TUKI = '" & reader.Item("tb1_TUKI") & "' And TCD = " & reader.Item("tb1_TCD") & " And HCD = " & reader.Item("tb1_HCD") & " And DIV = 2", "")
                    ' 30***** acd   ik13 1*対象人員(9位)           attr: 数式項目(0010101) () (範囲: nil)
                    strSql += ",G0C230 =  " & Refer2("秋田移送費", "IK33", "TUKI = '" & reader.Item("tb1_TUKI") & "' And TCD = " & reader.Item("tb1_TCD") & " And HCD = " & reader.Item("tb1_HCD") & " And DIV = 2", "")
                    ' 31***** acd   ik14 2*対象回数(9位)           attr: 数式項目(0010101) () (範囲: nil)
                    strSql += ",G0C231 =  " & Refer2("秋田移送費", "IK34", "TUKI = '" & reader.Item("tb1_TUKI") & "' And TCD = " & reader.Item("tb1_TCD") & " And HCD = " & reader.Item("tb1_HCD") & " And DIV = 2", "")
                    ' 32***** acd   ik15 3*一部負担金              attr: 数式項目(0010101) () (範囲: nil)
                    strSql += ",G0C233 =  " & Refer2("秋田移送費", "IK35", "TUKI = '" & reader.Item("tb1_TUKI") & "' And TCD = " & reader.Item("tb1_TCD") & " And HCD = " & reader.Item("tb1_HCD") & " And DIV = 2", "")
                    ' 通常給付
                    ' 23***** acd   t11 件数                       attr: 数式項目(0010101) () (範囲: nil)
                    strSql += ",G0C438 =  " & Refer2("保険給付", "T11", "TUKI = '" & reader.Item("tb1_TUKI") & "' And TCD = " & reader.Item("tb1_TCD") & " And HCD = " & reader.Item("tb1_HCD") & " And DIV = 2", "")
                    ' 24***** acd   t12 日数                       attr: 数式項目(0010101) () (範囲: nil)
                    strSql += ",G0C439 =  " & Refer2("保険給付", "T12", "TUKI = '" & reader.Item("tb1_TUKI") & "' And TCD = " & reader.Item("tb1_TCD") & " And HCD = " & reader.Item("tb1_HCD") & " And DIV = 2", "")
                    ' 25***** acd   t13 費用額                     attr: 数式項目(0010101) () (範囲: nil)
                    strSql += ",G0C440 =  " & Refer2("保険給付", "T13", "TUKI = '" & reader.Item("tb1_TUKI") & "' And TCD = " & reader.Item("tb1_TCD") & " And HCD = " & reader.Item("tb1_HCD") & " And DIV = 2", "")
                    ' 26***** acd   t21 件数                       attr: 数式項目(0010101) () (範囲: nil)
                    strSql += ",G0C441 =  " & Refer2("保険給付", "T21", "TUKI = '" & reader.Item("tb1_TUKI") & "' And TCD = " & reader.Item("tb1_TCD") & " And HCD = " & reader.Item("tb1_HCD") & " And DIV = 2", "")
                    ' 27***** acd   t22 日数                       attr: 数式項目(0010101) () (範囲: nil)
                    strSql += ",G0C442 =  " & Refer2("保険給付", "T22", "TUKI = '" & reader.Item("tb1_TUKI") & "' And TCD = " & reader.Item("tb1_TCD") & " And HCD = " & reader.Item("tb1_HCD") & " And DIV = 2", "")
                    ' 28***** acd   t23 費用額                     attr: 数式項目(0010101) () (範囲: nil)
                    strSql += ",G0C443 =  " & Refer2("保険給付", "T23", "TUKI = '" & reader.Item("tb1_TUKI") & "' And TCD = " & reader.Item("tb1_TCD") & " And HCD = " & reader.Item("tb1_HCD") & " And DIV = 2", "")
                    ' 29***** acd   t31 件数                       attr: 数式項目(0010101) () (範囲: nil)
                    strSql += ",G0C444 =  " & Refer2("保険給付", "T31", "TUKI = '" & reader.Item("tb1_TUKI") & "' And TCD = " & reader.Item("tb1_TCD") & " And HCD = " & reader.Item("tb1_HCD") & " And DIV = 2", "")
                    ' 30***** acd   t32 日数                       attr: 数式項目(0010101) () (範囲: nil)
                    strSql += ",G0C445 =  " & Refer2("保険給付", "T32", "TUKI = '" & reader.Item("tb1_TUKI") & "' And TCD = " & reader.Item("tb1_TCD") & " And HCD = " & reader.Item("tb1_HCD") & " And DIV = 2", "")
                    ' 31***** acd   t33 費用額                     attr: 数式項目(0010101) () (範囲: nil)
                    strSql += ",G0C446 =  " & Refer2("保険給付", "T33", "TUKI = '" & reader.Item("tb1_TUKI") & "' And TCD = " & reader.Item("tb1_TCD") & " And HCD = " & reader.Item("tb1_HCD") & " And DIV = 2", "")
                    ' 32***** acd   t41 件数                       attr: 数式項目(0010101) () (範囲: nil)
                    strSql += ",G0C450 =  " & Refer2("保険給付", "T41", "TUKI = '" & reader.Item("tb1_TUKI") & "' And TCD = " & reader.Item("tb1_TCD") & " And HCD = " & reader.Item("tb1_HCD") & " And DIV = 2", "")
                    ' 33***** acd   t42 日数                       attr: 数式項目(0010101) () (範囲: nil)
                    strSql += ",G0C451 =  " & Refer2("保険給付", "T42", "TUKI = '" & reader.Item("tb1_TUKI") & "' And TCD = " & reader.Item("tb1_TCD") & " And HCD = " & reader.Item("tb1_HCD") & " And DIV = 2", "")
                    ' 34***** acd   t43 費用額                     attr: 数式項目(0010101) () (範囲: nil)
                    strSql += ",G0C452 =  " & Refer2("保険給付", "T43", "TUKI = '" & reader.Item("tb1_TUKI") & "' And TCD = " & reader.Item("tb1_TCD") & " And HCD = " & reader.Item("tb1_HCD") & " And DIV = 2", "")
                    ' 35***** acd   t261 現物（出産育児）          attr: 数式項目(0010101) () (範囲: nil)
                    strSql += ",G0C453 =  " & Refer2("保険給付", "T261", "TUKI = '" & reader.Item("tb1_TUKI") & "' And TCD = " & reader.Item("tb1_TCD") & " And HCD = " & reader.Item("tb1_HCD") & " And DIV = 2", "")
                    ' 36***** acd   t262 現金（出産育児）          attr: 数式項目(0010101) () (範囲: nil)
                    strSql += ",G0C454 =  " & Refer2("保険給付", "T262", "TUKI = '" & reader.Item("tb1_TUKI") & "' And TCD = " & reader.Item("tb1_TCD") & " And HCD = " & reader.Item("tb1_HCD") & " And DIV = 2", "")
                    ' 37***** acd   t263 現金（出産育児）一時金    attr: 数式項目(0010101) () (範囲: nil)
                    strSql += ",G0C455 =  " & Refer2("保険給付", "T263", "TUKI = '" & reader.Item("tb1_TUKI") & "' And TCD = " & reader.Item("tb1_TCD") & " And HCD = " & reader.Item("tb1_HCD") & " And DIV = 2", "")
                    ' 38***** acd   t271 現金（葬祭費）            attr: 数式項目(0010101) () (範囲: nil)
                    strSql += ",G0C456 =  " & Refer2("保険給付", "T271", "TUKI = '" & reader.Item("tb1_TUKI") & "' And TCD = " & reader.Item("tb1_TCD") & " And HCD = " & reader.Item("tb1_HCD") & " And DIV = 2", "")
                    ' 39***** acd   t272 現金（葬祭費）            attr: 数式項目(0010101) () (範囲: nil)
                    strSql += ",G0C457 =  " & Refer2("保険給付", "T272", "TUKI = '" & reader.Item("tb1_TUKI") & "' And TCD = " & reader.Item("tb1_TCD") & " And HCD = " & reader.Item("tb1_HCD") & " And DIV = 2", "")
                    ' 40***** acd   t273 現金（葬祭費）一時金      attr: 数式項目(0010101) () (範囲: nil)
                    strSql += ",G0C458 =  " & Refer2("保険給付", "T273", "TUKI = '" & reader.Item("tb1_TUKI") & "' And TCD = " & reader.Item("tb1_TCD") & " And HCD = " & reader.Item("tb1_HCD") & " And DIV = 2", "")
                    ' Restricting the UPDATE to the PKSEQ of the row just read is what keeps each
                    ' statement to one row; without it every row of GETUC02 would receive this
                    ' row's values.
                    strSql += " where PKSEQ = " & reader.Item("tb1_PKSEQ") & ";"
                    ' One UPDATE is sent per report row. This method opens no transaction of its
                    ' own, so if a later row fails, rows already updated keep their new values.
                    _database.ExecuteSql(strSql)
                Loop
            End If

            ' This line is reached only after every matching row has been updated without an
            ' exception.
            blnRtn = True

        Catch ex As Exception
            ' The method name is put in front of the message, and the original exception is kept
            ' as InnerException so its stack trace survives.
            Throw New Exception("月報転記2 " & ex.Message, ex)
        Finally
            ' The reader is disposed on both the normal and the exception path. The Nothing check
            ' covers a failure in ExecuteSql2 before it was assigned.
            If reader IsNot Nothing Then
                reader.Dispose()
            End If
        End Try
        ' Any failure has already been thrown from the Catch, so this always returns True.
        Return blnRtn
    End Function

End Class
