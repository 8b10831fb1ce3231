Option Strict Off
Option Explicit On

Imports System.Data.Odbc

Partial Public Class ClsKousinJ



    '/////////////////////////////////////////////////////////////////////////////
    '//処理　：在宅初見者健康実態把握事業管理表
    '//戻り値：True=更新成功  False=更新失敗
    '/////////////////////////////////////////////////////////////////////////////
    Public Function J06001Z更23(ByVal gikbn1 As Integer) As Boolean
        ' Copies each work project (DIV 16 to 30) into the matching numbered columns of the DIV 04
        ' row in JISY07001. When no work row joins, it deletes the in-scope DIV 04 rows instead.
        Dim rtn As Boolean
        ' mySql first holds the join query and is then rebuilt for each UPDATE, or once for the
        ' DELETE, so no earlier text is carried into the next statement.
        Dim mySql As String
        ' Starts as Nothing so the Finally block can tell whether ExecuteSql2 returned a reader
        ' before it disposes it.
        Dim objcmd As OdbcDataReader = Nothing
        ' Project number from 1 to 15, taken from the work row's DIV and used as the last two
        ' digits of every target column name.
        Dim JigyoNum As Integer
        ' Stays False only until the Try completes; a failure leaves through the Catch instead of
        ' reaching the Return.
        rtn = False
        ' ----------- JISY07001 -----------

        '============================================================
        '事業所によって異なる値を読込む
        '============================================================
        mySql = "select "
        ' PKSEQ is the key each UPDATE targets, and NENDO, TCD and HCD are the join keys shared
        ' with JISY07WK.
        mySql += " tb1.PKSEQ as tb1_PKSEQ"
        mySql += ",tb1.NENDO as tb1_NENDO"
        mySql += ",tb1.TUKI as tb1_TUKI"
        mySql += ",tb1.TCD as tb1_TCD"
        mySql += ",tb1.HCD as tb1_HCD"
        mySql += ",tb1.DIV as tb1_DIV"
        mySql += ",tb1.CHKKEY as tb1_CHKKEY"
        mySql += ",tb1.J200101 as tb1_J200101"
        mySql += ",tb1.J200102 as tb1_J200102"
        mySql += ",tb1.J200103 as tb1_J200103"
        mySql += ",tb1.J200104 as tb1_J200104"
        mySql += ",tb1.J200105 as tb1_J200105"
        mySql += ",tb1.J200106 as tb1_J200106"
        mySql += ",tb1.J200107 as tb1_J200107"
        mySql += ",tb1.J200108 as tb1_J200108"
        mySql += ",tb1.J200109 as tb1_J200109"
        mySql += ",tb1.J200110 as tb1_J200110"
        mySql += ",tb1.J200111 as tb1_J200111"
        mySql += ",tb1.J200112 as tb1_J200112"
        mySql += ",tb1.J200113 as tb1_J200113"
        mySql += ",tb1.J200114 as tb1_J200114"
        mySql += ",tb1.J200115 as tb1_J200115"
        mySql += ",tb1.J200201 as tb1_J200201"
        mySql += ",tb1.J200202 as tb1_J200202"
        mySql += ",tb1.J200203 as tb1_J200203"
        mySql += ",tb1.J200204 as tb1_J200204"
        mySql += ",tb1.J200205 as tb1_J200205"
        mySql += ",tb1.J200206 as tb1_J200206"
        mySql += ",tb1.J200207 as tb1_J200207"
        mySql += ",tb1.J200208 as tb1_J200208"
        mySql += ",tb1.J200209 as tb1_J200209"
        mySql += ",tb1.J200210 as tb1_J200210"
        mySql += ",tb1.J200211 as tb1_J200211"
        mySql += ",tb1.J200212 as tb1_J200212"
        mySql += ",tb1.J200213 as tb1_J200213"
        mySql += ",tb1.J200214 as tb1_J200214"
        mySql += ",tb1.J200215 as tb1_J200215"
        mySql += ",tb1.J200301 as tb1_J200301"
        mySql += ",tb1.J200302 as tb1_J200302"
        mySql += ",tb1.J200303 as tb1_J200303"
        mySql += ",tb1.J200304 as tb1_J200304"
        mySql += ",tb1.J200305 as tb1_J200305"
        mySql += ",tb1.J200306 as tb1_J200306"
        mySql += ",tb1.J200307 as tb1_J200307"
        mySql += ",tb1.J200308 as tb1_J200308"
        mySql += ",tb1.J200309 as tb1_J200309"
        mySql += ",tb1.J200310 as tb1_J200310"
        mySql += ",tb1.J200311 as tb1_J200311"
        mySql += ",tb1.J200312 as tb1_J200312"
        mySql += ",tb1.J200313 as tb1_J200313"
        mySql += ",tb1.J200314 as tb1_J200314"
        mySql += ",tb1.J200315 as tb1_J200315"
        mySql += ",tb1.J200401 as tb1_J200401"
        mySql += ",tb1.J200402 as tb1_J200402"
        mySql += ",tb1.J200403 as tb1_J200403"
        mySql += ",tb1.J200404 as tb1_J200404"
        mySql += ",tb1.J200405 as tb1_J200405"
        mySql += ",tb1.J200406 as tb1_J200406"
        mySql += ",tb1.J200407 as tb1_J200407"
        mySql += ",tb1.J200408 as tb1_J200408"
        mySql += ",tb1.J200409 as tb1_J200409"
        mySql += ",tb1.J200410 as tb1_J200410"
        mySql += ",tb1.J200411 as tb1_J200411"
        mySql += ",tb1.J200412 as tb1_J200412"
        mySql += ",tb1.J200413 as tb1_J200413"
        mySql += ",tb1.J200414 as tb1_J200414"
        mySql += ",tb1.J200415 as tb1_J200415"
        mySql += ",tb1.J204001 as tb1_J204001"
        mySql += ",tb1.J204002 as tb1_J204002"
        mySql += ",tb1.J204003 as tb1_J204003"
        mySql += ",tb1.J204004 as tb1_J204004"
        mySql += ",tb1.J204005 as tb1_J204005"
        mySql += ",tb1.J204006 as tb1_J204006"
        mySql += ",tb1.J204007 as tb1_J204007"
        mySql += ",tb1.J204008 as tb1_J204008"
        mySql += ",tb1.J204009 as tb1_J204009"
        mySql += ",tb1.J204010 as tb1_J204010"
        mySql += ",tb1.J204011 as tb1_J204011"
        mySql += ",tb1.J204012 as tb1_J204012"
        mySql += ",tb1.J204013 as tb1_J204013"
        mySql += ",tb1.J204014 as tb1_J204014"
        mySql += ",tb1.J204015 as tb1_J204015"
        mySql += ",tb1.J204101 as tb1_J204101"
        mySql += ",tb1.J204102 as tb1_J204102"
        mySql += ",tb1.J204103 as tb1_J204103"
        mySql += ",tb1.J204104 as tb1_J204104"
        mySql += ",tb1.J204105 as tb1_J204105"
        mySql += ",tb1.J204106 as tb1_J204106"
        mySql += ",tb1.J204107 as tb1_J204107"
        mySql += ",tb1.J204108 as tb1_J204108"
        mySql += ",tb1.J204109 as tb1_J204109"
        mySql += ",tb1.J204110 as tb1_J204110"
        mySql += ",tb1.J204111 as tb1_J204111"
        mySql += ",tb1.J204112 as tb1_J204112"
        mySql += ",tb1.J204113 as tb1_J204113"
        mySql += ",tb1.J204114 as tb1_J204114"
        mySql += ",tb1.J204115 as tb1_J204115"
        mySql += ",tb1.J204201 as tb1_J204201"
        mySql += ",tb1.J204202 as tb1_J204202"
        mySql += ",tb1.J204203 as tb1_J204203"
        mySql += ",tb1.J204204 as tb1_J204204"
        mySql += ",tb1.J204205 as tb1_J204205"
        mySql += ",tb1.J204206 as tb1_J204206"
        mySql += ",tb1.J204207 as tb1_J204207"
        mySql += ",tb1.J204208 as tb1_J204208"
        mySql += ",tb1.J204209 as tb1_J204209"
        mySql += ",tb1.J204210 as tb1_J204210"
        mySql += ",tb1.J204211 as tb1_J204211"
        mySql += ",tb1.J204212 as tb1_J204212"
        mySql += ",tb1.J204213 as tb1_J204213"
        mySql += ",tb1.J204214 as tb1_J204214"
        mySql += ",tb1.J204215 as tb1_J204215"
        mySql += ",tb1.J204401 as tb1_J204401"
        mySql += ",tb1.J204402 as tb1_J204402"
        mySql += ",tb1.J204403 as tb1_J204403"
        mySql += ",tb1.J204404 as tb1_J204404"
        mySql += ",tb1.J204405 as tb1_J204405"
        mySql += ",tb1.J204406 as tb1_J204406"
        mySql += ",tb1.J204407 as tb1_J204407"
        mySql += ",tb1.J204408 as tb1_J204408"
        mySql += ",tb1.J204409 as tb1_J204409"
        mySql += ",tb1.J204410 as tb1_J204410"
        mySql += ",tb1.J204411 as tb1_J204411"
        mySql += ",tb1.J204412 as tb1_J204412"
        mySql += ",tb1.J204413 as tb1_J204413"
        mySql += ",tb1.J204414 as tb1_J204414"
        mySql += ",tb1.J204415 as tb1_J204415"
        mySql += ",tb1.J204501 as tb1_J204501"
        mySql += ",tb1.J204502 as tb1_J204502"
        mySql += ",tb1.J204503 as tb1_J204503"
        mySql += ",tb1.J204504 as tb1_J204504"
        mySql += ",tb1.J204505 as tb1_J204505"
        mySql += ",tb1.J204506 as tb1_J204506"
        mySql += ",tb1.J204507 as tb1_J204507"
        mySql += ",tb1.J204508 as tb1_J204508"
        mySql += ",tb1.J204509 as tb1_J204509"
        mySql += ",tb1.J204510 as tb1_J204510"
        mySql += ",tb1.J204511 as tb1_J204511"
        mySql += ",tb1.J204512 as tb1_J204512"
        mySql += ",tb1.J204513 as tb1_J204513"
        mySql += ",tb1.J204514 as tb1_J204514"
        mySql += ",tb1.J204515 as tb1_J204515"
        mySql += ",tb1.J204701 as tb1_J204701"
        mySql += ",tb1.J204702 as tb1_J204702"
        mySql += ",tb1.J204703 as tb1_J204703"
        mySql += ",tb1.J204704 as tb1_J204704"
        mySql += ",tb1.J204705 as tb1_J204705"
        mySql += ",tb1.J204706 as tb1_J204706"
        mySql += ",tb1.J204707 as tb1_J204707"
        mySql += ",tb1.J204708 as tb1_J204708"
        mySql += ",tb1.J204709 as tb1_J204709"
        mySql += ",tb1.J204710 as tb1_J204710"
        mySql += ",tb1.J204711 as tb1_J204711"
        mySql += ",tb1.J204712 as tb1_J204712"
        mySql += ",tb1.J204713 as tb1_J204713"
        mySql += ",tb1.J204714 as tb1_J204714"
        mySql += ",tb1.J204715 as tb1_J204715"
        mySql += ",tb1.J204801 as tb1_J204801"
        mySql += ",tb1.J204802 as tb1_J204802"
        mySql += ",tb1.J204803 as tb1_J204803"
        mySql += ",tb1.J204804 as tb1_J204804"
        mySql += ",tb1.J204805 as tb1_J204805"
        mySql += ",tb1.J204806 as tb1_J204806"
        mySql += ",tb1.J204807 as tb1_J204807"
        mySql += ",tb1.J204808 as tb1_J204808"
        mySql += ",tb1.J204809 as tb1_J204809"
        mySql += ",tb1.J204810 as tb1_J204810"
        mySql += ",tb1.J204811 as tb1_J204811"
        mySql += ",tb1.J204812 as tb1_J204812"
        mySql += ",tb1.J204813 as tb1_J204813"
        mySql += ",tb1.J204814 as tb1_J204814"
        mySql += ",tb1.J204815 as tb1_J204815"
        '//WK
        mySql += ",tb2.DIV as tb2_DIV"
        ' These seven work values are the ones copied: J0001 to J0004 and J0040 as quoted text,
        ' J0041 and J0044 as numbers, and their product into J2045.
        mySql += ",tb2.J0001 as tb2_J0001"
        mySql += ",tb2.J0002 as tb2_J0002"
        mySql += ",tb2.J0003 as tb2_J0003"
        mySql += ",tb2.J0004 as tb2_J0004"
        mySql += ",tb2.J0040 as tb2_J0040"
        mySql += ",tb2.J0041 as tb2_J0041"
        mySql += ",tb2.J0044 as tb2_J0044"
        ' The inner join keeps only DIV 04 rows that have at least one work row for the same year,
        ' prefecture and insurer, so the update branch never touches any other DIV 04 row.
        mySql += " from JISY07001 as tb1"
        mySql += " inner join JISY07WK as tb2"
        mySql += " on tb1.NENDO = " & " tb2.NENDO"
        mySql += " and tb1.TCD = " & " tb2.TCD"
        mySql += " and tb1.HCD = " & " tb2.HCD" '//ADD 2012/01/18

        ' FiscalYear is embedded as a quoted literal, while PrefectureNumber on the next line is
        ' embedded unquoted as a number.
        mySql += " " & " where tb1.NENDO = " & " '" & FiscalYear & "'" '//各DBで年度を保管しているとは限らない
        mySql += " " & " and  tb1.TCD = " & " " & PrefectureNumber.ToString & " "

        ' /// 2012/01/13 保険者情報 INSERT START
        mySql += " and  ((tb1.HCD = " & " " & InsurerNumber.ToString & " " & " and  " & " " & gikbn1.ToString & " = 0)" '//⑥コメント削除
        ' The subquery must return at most one row per TCD and HCD. An insurer with no master row
        ' compares as null and is left out.
        mySql += " or ( (select SEL from 保険者マスタ where " & " TCD = tb1.TCD " & " and " & " HCD = tb1.HCD) " & " = 1" '//⑥コメント削除
        ' gikbn1 is pasted in as a literal, so the tests read 0 = 0 or 1 = 1 and switch branches:
        ' with 0 only InsurerNumber's rows, with 1 every insurer whose 保険者マスタ SEL is 1. Any other
        ' value makes both branches false and nothing is selected.
        mySql += "  and  " & " " & gikbn1.ToString() & "= 1))"  '//ADD 20150212
        ' /// 2012/01/13 保険者情報 INSERT END

        mySql += " and  tb1.NENDO = tb2.NENDO"
        mySql += "  and  tb1.TCD = tb2.TCD"
        mySql += "  and  tb1.HCD = tb2.HCD" '//ADD 2012/01/18
        ' Concatenation yields tb1.DIV = 04, a number literal that compares equal to 4.
        mySql += "  and  tb1.DIV = " & "04"
        ' These bounds keep the derived project number in 1 to 15. Widening them would build
        ' column names such as J200116 that are not among the selected columns.
        mySql += "  and  tb2.DIV >= 16"
        mySql += "  and  tb2.DIV <= 30"

        Try
            ' ExecuteSql2 returns an open reader, and its rows are consumed one at a time while
            ' each UPDATE is issued.
            objcmd = _database.ExecuteSql2(mySql)
            ' HasRows decides the whole branch: a single joined row anywhere in scope means no
            ' deletion happens at all.
            If objcmd.HasRows = True Then
                '//==== 読込成功
                Do Until objcmd.Read <> True
                    '//コード変換
                    JigyoNum = objcmd("tb2_DIV") - &HF

                    '//WKからのコピー項目
                    mySql = "UPDATE JISY07001 SET "
                    ' ToString("d2") pads to two digits, so DIV 16 gives JigyoNum 1 and column
                    ' J200101, and DIV 30 gives 15 and J200115. Doubling single quotes keeps a
                    ' value such as ab'c inside one literal as 'ab''c'.
                    mySql += " J2001" & JigyoNum.ToString("d2") & "='" + objcmd("tb2_J0001").ToString().Replace("'", "''") + "'"
                    mySql += ",J2002" & JigyoNum.ToString("d2") & "='" + objcmd("tb2_J0002").ToString().Replace("'", "''") + "'"
                    mySql += ",J2003" & JigyoNum.ToString("d2") & "='" + objcmd("tb2_J0003").ToString().Replace("'", "''") + "'"
                    mySql += ",J2004" & JigyoNum.ToString("d2") & "='" + objcmd("tb2_J0004").ToString().Replace("'", "''") + "'"
                    mySql += ",J2040" & JigyoNum.ToString("d2") & "='" + objcmd("tb2_J0040").ToString().Replace("'", "''") + "'"
                    ' J0041 and J0044 are written without quotes, so they must read back as plain
                    ' numbers. The text columns above are quoted, with single quotes doubled.
                    mySql += ",J2041" & JigyoNum.ToString("d2") & "=" & objcmd("tb2_J0041")
                    mySql += ",J2044" & JigyoNum.ToString("d2") & "=" & objcmd("tb2_J0044")
                    ' /// 2011/09/12 端数処理
                    mySql += ",J2045" & JigyoNum.ToString("d2") & "=" & _
                                        String.Format("{0:###########0}", _common.Round(objcmd("tb2_J0041") * objcmd("tb2_J0044"), 0, enmRoundType.ROUND_DOWN))
                    ' Each update targets one DIV 04 row by its key. A DIV 04 row joined to
                    ' several work rows is updated once per work row, each time into a different
                    ' column set, so DIV 16 and DIV 17 for one insurer fill the 01 and 02 columns
                    ' of the same row.
                    mySql += " where PKSEQ = " & objcmd("tb1_PKSEQ") & ";"

                    ' No transaction is opened in this method, so an exception partway through
                    ' leaves the rows already updated as they are.
                    _database.ExecuteSql(mySql)
                Loop
            Else
                '//==== 読込失敗(削除)

                mySql = "Delete From JISY07001 as tb1 "
                ' /// 2012/01/12 保険者情報 INSERT START
                mySql += " where tb1.NENDO = " & " '" & FiscalYear & "' " & " and  tb1.TCD = " & " " & PrefectureNumber.ToString
                ' The delete repeats the select's insurer filter, so gikbn1 chooses the same
                ' insurers here.
                mySql += "  and  ((tb1.HCD = " & " " & InsurerNumber.ToString & " " & " and  " & " " & gikbn1.ToString & " = 0)" '//⑥コメント削除
                mySql += " or ( (select SEL from 保険者マスタ where " & " TCD = tb1.TCD " & " and " & " HCD = tb1.HCD) " & " = 1" '//⑥コメント削除
                mySql += "  and  " & " " & gikbn1.ToString() & "= 1))"  '20150224
                ' /// 2012/01/12 保険者情報 INSERT END

                mySql += " and  tb1.HCD between 001 and 299 "
                mySql += " and  tb1.DIV = " & "04 "

                ' A single statement removes all matching rows at once; no reader is involved.
                _database.ExecuteSql(mySql)
            End If

            ' The method returns True or throws, so callers never see False. Errors are rethrown
            ' with the method name in front of the message.
            rtn = True
        Catch ex As Exception
            ' The original exception is kept as the inner exception, so its type and stack trace
            ' survive the rethrow.
            Throw New Exception("J06001Z更23 " & ex.Message, ex)
        Finally
            ' The reader is disposed whether the loop ends normally or throws.
            If objcmd IsNot Nothing Then objcmd.Dispose()
        End Try

        Return rtn
    End Function

    '/////////////////////////////////////////////////////////////////////////////
    '//処理　：在宅初見者健康実態把握事業管理表
    '//戻り値：True=更新成功  False=更新失敗
    '/////////////////////////////////////////////////////////////////////////////
    '//統括分
    Public Function J06001Z更24(ByVal gikbn1 As Integer) As Boolean
        ' Sets the SEL flag on each in-scope DIV 04 row with HCD 1 to 299. 更25 deletes the rows
        ' flagged here, so this must run first. When no row is in scope nothing changes and True
        ' is still returned.
        Dim rtn As Boolean
        ' Holds the scope query first and is then rebuilt as one UPDATE per row read.
        Dim mySql As String
        Dim objcmd As OdbcDataReader = Nothing
        ' Receives what Refer5 returns for the current row and is compared with 16 below.
        Dim refHcnt As Decimal
        rtn = False
        ' ----------- JISY07001 -----------

        '============================================================
        '事業所によって異なる値を読込む
        '============================================================
        mySql = "select "
        ' PKSEQ picks the row to update; NENDO, TCD and HCD form the filter passed to Refer5.
        mySql += " tb1.PKSEQ as tb1_PKSEQ"
        mySql += ",tb1.SEL as tb1_SEL"
        mySql += ",tb1.NENDO as tb1_NENDO"
        mySql += ",tb1.TCD as tb1_TCD"
        mySql += ",tb1.HCD as tb1_HCD"
        mySql += " from JISY07001 as tb1"
        ' Same year and prefecture filter as 更23, again with the year quoted and the prefecture
        ' bare.
        mySql += " " & " where tb1.NENDO = " & " '" & FiscalYear & "'" '//各DBで年度を保管しているとは限らない
        mySql += " " & " and  tb1.TCD = " & " " & PrefectureNumber.ToString & " "
        ' /// 2011/11/04 共通処理 START
        mySql += " and  ((tb1.HCD = " & " " & InsurerNumber.ToString & " " & " and  " & " " & gikbn1.ToString & " = 0)"   '//⑥コメント削除
        mySql += " or ( (select SEL from 保険者マスタ where " & " TCD = tb1.TCD " & " and " & " HCD = tb1.HCD) " & " = 1"  '//⑥コメント削除
        ' gikbn1 picks the scope the same way as in 更23: 0 for InsurerNumber alone, 1 for the
        ' insurers flagged in 保険者マスタ.
        mySql += "  and  " & " " & gikbn1.ToString() & "= 1))" '20150212
        ' /// 2011/11/04 共通処理 END

        mySql += "  and  tb1.HCD between 001 and 299 "
        ' There is no join to JISY07WK here, so rows are visited even when the work table has
        ' nothing for them, and whatever Refer5 returns in that case decides the flag.
        mySql += " and  tb1.DIV = " & "04 "

        Try
            objcmd = _database.ExecuteSql2(mySql)
            If objcmd.HasRows = True Then
                '//==== 読込成功
                Do Until objcmd.Read <> True
                    ' Refer5 is asked about JISY07WK for this row's year, prefecture and insurer.
                    ' When its result is below 16, the lowest work DIV that 更23 copies, the row is
                    ' flagged SEL = 1; otherwise it is set to 0.
                    refHcnt = Refer5("JISY07WK", "NENDO = '" & objcmd("tb1_NENDO") & "'" & " And " & "TCD" & " = " & objcmd("tb1_TCD") _
                                       & " And " & "HCD" & " = " & objcmd("tb1_HCD"), "")
                    ' A fresh UPDATE is built for each row, so no text from the previous row is
                    ' carried over.
                    mySql = "UPDATE JISY07001 SET "
                    ' Every row in scope is rewritten, so a later run clears flags as well as
                    ' setting them.
                    mySql += " SEL =  " & If(refHcnt < 16, 1, 0)

                    ' For example, a Refer5 result of 15 writes SEL = 1 for this PKSEQ, and a
                    ' result of 16 writes SEL = 0.
                    mySql += " where PKSEQ = " & objcmd("tb1_PKSEQ") & ";"

                    ' Runs while the reader is still open. SEL is not part of the query's WHERE,
                    ' so changing it does not alter which rows are read.
                    _database.ExecuteSql(mySql)
                Loop
            End If
            ' Reached after the loop or when no row matched, so a False return is never produced.
            rtn = True
        Catch ex As Exception
            ' The prefix names this method; the inner exception carries the original failure.
            Throw New Exception("J06001Z更24 " & ex.Message, ex)
        Finally
            ' Disposing in Finally releases the reader even when Refer5 or an UPDATE throws.
            If objcmd IsNot Nothing Then objcmd.Dispose()
        End Try

        Return rtn
    End Function

    '// ====================================================================================
    '//    ＊  自分の都道府県のデータで市町村がすべて不在の場合その都道府県分の報告不要とする
    '//
    '// ====================================================================================
    '//統括分
    Public Function J06001Z更25() As Boolean
        ' Deletes the in-scope DIV 04 rows that 更24 flagged with SEL = 1. Scope is chosen by the
        ' Category field rather than a parameter, so Category must be set to 0 or 1 before
        ' calling.
        Dim rtn As Boolean
        ' Holds the one DELETE statement this method issues.
        Dim mySql As String

        ' Stays False only until the delete succeeds; a failure leaves through the Catch.
        rtn = False

        mySql = "  Delete From JISY07001 as tb1 "
        ' PrefectureNumber is concatenated without ToString; the & operator converts it to text
        ' itself.
        mySql += "  where tb1.NENDO =  '" & FiscalYear & "'  and  tb1.TCD =  " & PrefectureNumber
        ' /// 2012/01/12 保険者情報 INSERT START
        mySql += "  and  ((tb1.HCD =  " & InsurerNumber & "  and   " & Category & " = 0)"  '//⑥コメント削除
        mySql += " or ( (select SEL from 保険者マスタ where " & " TCD = tb1.TCD " & " and " & " HCD = tb1.HCD) " & " = 1"  '//⑥コメント削除
        ' With a Category other than 0 or 1, both branches are false and nothing is deleted, yet
        ' the method still returns True.
        mySql += "  and  " & " " & Category.ToString() & "= 1))" '20150215
        ' /// 2012/01/12 保険者情報 INSERT END

        mySql += "  and  tb1.HCD between 001 and 299"
        ' The DIV 04 and HCD 1 to 299 limits match the rows 更24 flags, so only rows it could have
        ' set to 1 are candidates.
        mySql += "  and  tb1.DIV = " & "04"
        ' tb1.SEL is this table's own flag, set by 更24. The SEL in the subquery above is the
        ' insurer master's column.
        mySql += "  and  tb1.SEL = 1 "

        Try
            ' Every matching row is deleted by one statement; nothing is read back.
            _database.ExecuteSql(mySql)

            ' True even when no row matched and nothing was deleted.
            rtn = True
        Catch ex As Exception
            ' Any database failure is rethrown with the method name in front and the original as
            ' the inner exception.
            Throw New Exception("J06001Z更25 " & ex.Message, ex)
        End Try

        Return rtn
    End Function

End Class
