' Copies per-insurer figures from JISY08F31 into the JISY07WK work table, then spreads them into
' numbered column groups of JISY07001 rows. J06001更31 empties JISY07WK and inserts one row for
' each qualifying JISY08F31 row with DIV 1 to 18, folding in the row whose DIV is 18 higher.
' J06001更23 joins JISY07WK back to the DIV 00 rows of JISY07001 on NENDO, TCD and HCD. It writes
' each work row into the columns whose two-digit suffix equals that work row's DIV. Both methods
' restrict rows by FiscalYear and PrefectureNumber and choose insurers the same way through
' gikbn1, so J06001更23 only sees what J06001更31 last left in the work table. Both wrap any failure
' in an exception prefixed with the method name and otherwise return True.
Imports System.Data.Odbc

Partial Public Class ClsKousinJ

    ''' <summary>
    ''' Issues one UPDATE per joined row. The tb2.DIV &lt;= 15 filter leaves out work rows with DIV
    ''' 16 to 18, which J06001更31 does store, so only suffixes 01 to 15 are ever written.
    ''' </summary>
    Function J06001更23(ByVal gikbn1 As Integer) As Boolean
        Dim Rs As OdbcDataReader = Nothing
        Dim result As Boolean = False
        Dim sql As String
        ' Every selected column gets a tb1_ or tb2_ alias so that columns present in both tables,
        ' such as DIV, can be read separately by name in the loop.
        sql = "select "
        sql = sql & " tb1.PKSEQ as tb1_PKSEQ"
        sql = sql & ",tb1.NENDO as tb1_NENDO"
        sql = sql & ",tb1.TUKI as tb1_TUKI"
        sql = sql & ",tb1.TCD as tb1_TCD"
        sql = sql & ",tb1.HCD as tb1_HCD"
        sql = sql & ",tb1.DIV as tb1_DIV"
        sql = sql & ",tb1.CHKKEY as tb1_CHKKEY"
        sql = sql & ",tb1.J200101 as tb1_J200101"
        sql = sql & ",tb1.J200102 as tb1_J200102"
        sql = sql & ",tb1.J200103 as tb1_J200103"
        sql = sql & ",tb1.J200104 as tb1_J200104"
        sql = sql & ",tb1.J200105 as tb1_J200105"
        sql = sql & ",tb1.J200106 as tb1_J200106"
        sql = sql & ",tb1.J200107 as tb1_J200107"
        sql = sql & ",tb1.J200108 as tb1_J200108"
        sql = sql & ",tb1.J200109 as tb1_J200109"
        sql = sql & ",tb1.J200110 as tb1_J200110"
        sql = sql & ",tb1.J200111 as tb1_J200111"
        sql = sql & ",tb1.J200112 as tb1_J200112"
        sql = sql & ",tb1.J200113 as tb1_J200113"
        sql = sql & ",tb1.J200114 as tb1_J200114"
        sql = sql & ",tb1.J200115 as tb1_J200115"
        sql = sql & ",tb1.J200201 as tb1_J200201"
        sql = sql & ",tb1.J200202 as tb1_J200202"
        sql = sql & ",tb1.J200203 as tb1_J200203"
        sql = sql & ",tb1.J200204 as tb1_J200204"
        sql = sql & ",tb1.J200205 as tb1_J200205"
        sql = sql & ",tb1.J200206 as tb1_J200206"
        sql = sql & ",tb1.J200207 as tb1_J200207"
        sql = sql & ",tb1.J200208 as tb1_J200208"
        sql = sql & ",tb1.J200209 as tb1_J200209"
        sql = sql & ",tb1.J200210 as tb1_J200210"
        sql = sql & ",tb1.J200211 as tb1_J200211"
        sql = sql & ",tb1.J200212 as tb1_J200212"
        sql = sql & ",tb1.J200213 as tb1_J200213"
        sql = sql & ",tb1.J200214 as tb1_J200214"
        sql = sql & ",tb1.J200215 as tb1_J200215"
        sql = sql & ",tb1.J200301 as tb1_J200301"
        sql = sql & ",tb1.J200302 as tb1_J200302"
        sql = sql & ",tb1.J200303 as tb1_J200303"
        sql = sql & ",tb1.J200304 as tb1_J200304"
        sql = sql & ",tb1.J200305 as tb1_J200305"
        sql = sql & ",tb1.J200306 as tb1_J200306"
        sql = sql & ",tb1.J200307 as tb1_J200307"
        sql = sql & ",tb1.J200308 as tb1_J200308"
        sql = sql & ",tb1.J200309 as tb1_J200309"
        sql = sql & ",tb1.J200310 as tb1_J200310"
        sql = sql & ",tb1.J200311 as tb1_J200311"
        sql = sql & ",tb1.J200312 as tb1_J200312"
        sql = sql & ",tb1.J200313 as tb1_J200313"
        sql = sql & ",tb1.J200314 as tb1_J200314"
        sql = sql & ",tb1.J200315 as tb1_J200315"
        sql = sql & ",tb1.J200401 as tb1_J200401"
        sql = sql & ",tb1.J200402 as tb1_J200402"
        sql = sql & ",tb1.J200403 as tb1_J200403"
        sql = sql & ",tb1.J200404 as tb1_J200404"
        sql = sql & ",tb1.J200405 as tb1_J200405"
        sql = sql & ",tb1.J200406 as tb1_J200406"
        sql = sql & ",tb1.J200407 as tb1_J200407"
        sql = sql & ",tb1.J200408 as tb1_J200408"
        sql = sql & ",tb1.J200409 as tb1_J200409"
        sql = sql & ",tb1.J200410 as tb1_J200410"
        sql = sql & ",tb1.J200411 as tb1_J200411"
        sql = sql & ",tb1.J200412 as tb1_J200412"
        sql = sql & ",tb1.J200413 as tb1_J200413"
        sql = sql & ",tb1.J200414 as tb1_J200414"
        sql = sql & ",tb1.J200415 as tb1_J200415"
        sql = sql & ",tb1.J204001 as tb1_J204001"
        sql = sql & ",tb1.J204002 as tb1_J204002"
        sql = sql & ",tb1.J204003 as tb1_J204003"
        sql = sql & ",tb1.J204004 as tb1_J204004"
        sql = sql & ",tb1.J204005 as tb1_J204005"
        sql = sql & ",tb1.J204006 as tb1_J204006"
        sql = sql & ",tb1.J204007 as tb1_J204007"
        sql = sql & ",tb1.J204008 as tb1_J204008"
        sql = sql & ",tb1.J204009 as tb1_J204009"
        sql = sql & ",tb1.J204010 as tb1_J204010"
        sql = sql & ",tb1.J204011 as tb1_J204011"
        sql = sql & ",tb1.J204012 as tb1_J204012"
        sql = sql & ",tb1.J204013 as tb1_J204013"
        sql = sql & ",tb1.J204014 as tb1_J204014"
        sql = sql & ",tb1.J204015 as tb1_J204015"
        sql = sql & ",tb1.J204101 as tb1_J204101"
        sql = sql & ",tb1.J204102 as tb1_J204102"
        sql = sql & ",tb1.J204103 as tb1_J204103"
        sql = sql & ",tb1.J204104 as tb1_J204104"
        sql = sql & ",tb1.J204105 as tb1_J204105"
        sql = sql & ",tb1.J204106 as tb1_J204106"
        sql = sql & ",tb1.J204107 as tb1_J204107"
        sql = sql & ",tb1.J204108 as tb1_J204108"
        sql = sql & ",tb1.J204109 as tb1_J204109"
        sql = sql & ",tb1.J204110 as tb1_J204110"
        sql = sql & ",tb1.J204111 as tb1_J204111"
        sql = sql & ",tb1.J204112 as tb1_J204112"
        sql = sql & ",tb1.J204113 as tb1_J204113"
        sql = sql & ",tb1.J204114 as tb1_J204114"
        sql = sql & ",tb1.J204115 as tb1_J204115"
        sql = sql & ",tb1.J204201 as tb1_J204201"
        sql = sql & ",tb1.J204202 as tb1_J204202"
        sql = sql & ",tb1.J204203 as tb1_J204203"
        sql = sql & ",tb1.J204204 as tb1_J204204"
        sql = sql & ",tb1.J204205 as tb1_J204205"
        sql = sql & ",tb1.J204206 as tb1_J204206"
        sql = sql & ",tb1.J204207 as tb1_J204207"
        sql = sql & ",tb1.J204208 as tb1_J204208"
        sql = sql & ",tb1.J204209 as tb1_J204209"
        sql = sql & ",tb1.J204210 as tb1_J204210"
        sql = sql & ",tb1.J204211 as tb1_J204211"
        sql = sql & ",tb1.J204212 as tb1_J204212"
        sql = sql & ",tb1.J204213 as tb1_J204213"
        sql = sql & ",tb1.J204214 as tb1_J204214"
        sql = sql & ",tb1.J204215 as tb1_J204215"
        sql = sql & ",tb1.J204401 as tb1_J204401"
        sql = sql & ",tb1.J204402 as tb1_J204402"
        sql = sql & ",tb1.J204403 as tb1_J204403"
        sql = sql & ",tb1.J204404 as tb1_J204404"
        sql = sql & ",tb1.J204405 as tb1_J204405"
        sql = sql & ",tb1.J204406 as tb1_J204406"
        sql = sql & ",tb1.J204407 as tb1_J204407"
        sql = sql & ",tb1.J204408 as tb1_J204408"
        sql = sql & ",tb1.J204409 as tb1_J204409"
        sql = sql & ",tb1.J204410 as tb1_J204410"
        sql = sql & ",tb1.J204411 as tb1_J204411"
        sql = sql & ",tb1.J204412 as tb1_J204412"
        sql = sql & ",tb1.J204413 as tb1_J204413"
        sql = sql & ",tb1.J204414 as tb1_J204414"
        sql = sql & ",tb1.J204415 as tb1_J204415"
        sql = sql & ",tb1.J204501 as tb1_J204501"
        sql = sql & ",tb1.J204502 as tb1_J204502"
        sql = sql & ",tb1.J204503 as tb1_J204503"
        sql = sql & ",tb1.J204504 as tb1_J204504"
        sql = sql & ",tb1.J204505 as tb1_J204505"
        sql = sql & ",tb1.J204506 as tb1_J204506"
        sql = sql & ",tb1.J204507 as tb1_J204507"
        sql = sql & ",tb1.J204508 as tb1_J204508"
        sql = sql & ",tb1.J204509 as tb1_J204509"
        sql = sql & ",tb1.J204510 as tb1_J204510"
        sql = sql & ",tb1.J204511 as tb1_J204511"
        sql = sql & ",tb1.J204512 as tb1_J204512"
        sql = sql & ",tb1.J204513 as tb1_J204513"
        sql = sql & ",tb1.J204514 as tb1_J204514"
        sql = sql & ",tb1.J204515 as tb1_J204515"
        sql = sql & ",tb1.J204701 as tb1_J204701"
        sql = sql & ",tb1.J204702 as tb1_J204702"
        sql = sql & ",tb1.J204703 as tb1_J204703"
        sql = sql & ",tb1.J204704 as tb1_J204704"
        sql = sql & ",tb1.J204705 as tb1_J204705"
        sql = sql & ",tb1.J204706 as tb1_J204706"
        sql = sql & ",tb1.J204707 as tb1_J204707"
        sql = sql & ",tb1.J204708 as tb1_J204708"
        sql = sql & ",tb1.J204709 as tb1_J204709"
        sql = sql & ",tb1.J204710 as tb1_J204710"
        sql = sql & ",tb1.J204711 as tb1_J204711"
        sql = sql & ",tb1.J204712 as tb1_J204712"
        sql = sql & ",tb1.J204713 as tb1_J204713"
        sql = sql & ",tb1.J204714 as tb1_J204714"
        sql = sql & ",tb1.J204715 as tb1_J204715"
        sql = sql & ",tb1.J204801 as tb1_J204801"
        sql = sql & ",tb1.J204802 as tb1_J204802"
        sql = sql & ",tb1.J204803 as tb1_J204803"
        sql = sql & ",tb1.J204804 as tb1_J204804"
        sql = sql & ",tb1.J204805 as tb1_J204805"
        sql = sql & ",tb1.J204806 as tb1_J204806"
        sql = sql & ",tb1.J204807 as tb1_J204807"
        sql = sql & ",tb1.J204808 as tb1_J204808"
        sql = sql & ",tb1.J204809 as tb1_J204809"
        sql = sql & ",tb1.J204810 as tb1_J204810"
        sql = sql & ",tb1.J204811 as tb1_J204811"
        sql = sql & ",tb1.J204812 as tb1_J204812"
        sql = sql & ",tb1.J204813 as tb1_J204813"
        sql = sql & ",tb1.J204814 as tb1_J204814"
        sql = sql & ",tb1.J204815 as tb1_J204815"
        sql = sql & ",tb2.DIV as tb2_DIV"
        sql = sql & ",tb2.J0001 as tb2_J0001"
        sql = sql & ",tb2.J0002 as tb2_J0002"
        sql = sql & ",tb2.J0003 as tb2_J0003"
        sql = sql & ",tb2.J0004 as tb2_J0004"
        sql = sql & ",tb2.J0040 as tb2_J0040"
        sql = sql & ",tb2.J0041 as tb2_J0041"
        sql = sql & ",tb2.J0044 as tb2_J0044"
        sql = sql & " from JISY07001 as tb1"
        sql = sql & " inner join JISY07WK as tb2 on tb1.NENDO =  tb2.NENDO and tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD"
        ' FiscalYear goes into the text as a quoted string, while PrefectureNumber and
        ' InsurerNumber go in as unquoted numbers.
        sql = sql & "  where tb1.NENDO =  '" & FiscalYear & "' "
        sql = sql & " and  tb1.TCD =  " & PrefectureNumber.ToString() & " "           '*** 2020/06/24 ***
        ' gikbn1 sets the scope. With 0, only rows of InsurerNumber match. With 1, every insurer
        ' whose 保険者マスタ row for the same TCD and HCD has SEL = 1 matches. Any other value matches
        ' nothing, so the loop never runs and the method still returns True.
        sql = sql & " and  ((tb1.HCD =  " & InsurerNumber.ToString() & "  and   " & gikbn1.ToString() & " = 0) or ( (select SEL from 保険者マスタ where "
        sql = sql & " TCD = tb1.TCD "     '*** 2020/06/24 ***
        sql = sql & " and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString() & "= 1))"
        sql = sql & " and  tb1.NENDO = tb2.NENDO "     '*** 2020/06/24 ***
        sql = sql & " and  tb1.TCD = tb2.TCD "     '*** 2020/06/24 ***
        sql = sql & " and  tb1.HCD = tb2.HCD "     '*** 2020/06/24 ***
        ' Only the DIV 00 row of each insurer in JISY07001 receives values, so all work rows for
        ' one insurer land in that single row.
        sql = sql & " and  tb1.DIV = 00 "
        sql = sql & " and  tb2.DIV <= 15"
        Try
            Rs = _database.ExecuteSql2(sql)
            ' An empty result skips the loop entirely, and the method still reports True.
            If Rs.HasRows = True Then
                Do Until Rs.Read = False
                    ' The work row's DIV chooses the column group, and "d2" pads it to two digits.
                    ' For example, DIV 3 targets J200103, J200203, J200303, J200403, J204003,
                    ' J204103, J204403 and J204503.
                    Dim no As Integer = Rs("tb2_DIV")
                    Dim sql2 As String = "UPDATE JISY07001 SET "     '*** 2020/06/24 ***
                    ' The four J000x values and J0040 are written as quoted text through SqlText.
                    ' J0041 and J0044 below go in unquoted, as numbers.
                    sql2 += " J2001" & no.ToString("d2") & "='" + SqlText(Rs("tb2_J0001")) + "'"
                    sql2 += ",J2002" & no.ToString("d2") & "='" + SqlText(Rs("tb2_J0002")) + "'"
                    sql2 += ",J2003" & no.ToString("d2") & "='" + SqlText(Rs("tb2_J0003")) + "'"
                    sql2 += ",J2004" & no.ToString("d2") & "='" + SqlText(Rs("tb2_J0004")) + "'"
                    sql2 += ",J2040" & no.ToString("d2") & "='" + SqlText(Rs("tb2_J0040")) + "'"
                    ' J2041nn and J2044nn take the work row's J0041 and J0044 exactly as the
                    ' reader returns them.
                    sql2 += ",J2041" & no.ToString("d2") & "=" & Rs("tb2_J0041")
                    sql2 += ",J2044" & no.ToString("d2") & "=" & Rs("tb2_J0044")
                    ' J2045nn is computed here rather than copied, because J06001更31 stores J0045
                    ' as 0. The product J0041 × J0044 is passed to _common.Round with 0 places and
                    ' ROUND_DOWN. The pattern has no decimal places or group separators, so the
                    ' SQL receives a plain integer literal.
                    sql2 = sql2 & ",J2045" & no.ToString("d2") & "=" & String.Format("{0:###########0}", _common.Round(CDec(Rs("tb2_J0041") * Rs("tb2_J0044")), 0, enmRoundType.ROUND_DOWN))        '2020/05/12 ***
                    ' PKSEQ pins the update to one JISY07001 row. Several work rows for the same
                    ' NENDO, TCD and HCD all update that row, each filling its own suffix group.
                    ' If two work rows share a DIV, the later one read overwrites the earlier.
                    sql2 += " where PKSEQ = " & Rs("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(sql2)
                Loop
            End If
            result = True
        Catch ex As Exception
            ' The new exception carries the method name in its message and keeps the original as
            ' InnerException. Because it propagates, result is never returned as False.
            Throw New Exception("J06001更23 " & ex.Message, ex)
        Finally
            ' The reader is disposed whether the loop finishes or throws. The Nothing check covers
            ' the case where ExecuteSql2 itself failed before Rs was assigned.
            If Rs IsNot Nothing Then Rs.Dispose()
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Rebuilds JISY07WK from scratch for the selected insurers. Each kept row pairs a DIV 1 to 18
    ''' row of JISY08F31 with its partner row at DIV + 18.
    ''' </summary>
    Function J06001更31(ByVal gikbn1 As Integer) As Boolean             '2020/05/11
        Dim Rs As OdbcDataReader = Nothing
        Dim result As Boolean = False
        ' The delete runs before the Try and has no condition. The whole work table is therefore
        ' emptied on every call, including rows of insurers outside the current selection. A
        ' failure here propagates without the method-name prefix.
        _database.ExecuteSql("Delete From JISY07WK")
        Dim sql As String
        sql = "select "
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
        sql = sql & ",tb1.J0011 as tb1_J0011"
        sql = sql & ",tb1.J0014 as tb1_J0014"
        sql = sql & ",tb1.J0017 as tb1_J0017"
        ' Only JISY08F31 is read; the partner rows are reached through the subquery and Refer2
        ' rather than a join.
        sql = sql & " from JISY08F31 as tb1"
        sql = sql & "  where tb1.NENDO =  '" & FiscalYear & "' "
        sql = sql & " and  tb1.TCD =  " & PrefectureNumber.ToString() & " "     '*** 2020/06/24 ***
        ' This uses the same gikbn1 rule as J06001更23: 0 selects InsurerNumber alone, 1 selects
        ' every insurer flagged SEL = 1, and any other value selects nothing.
        sql = sql & " and  ((tb1.HCD =  " & InsurerNumber.ToString() & "  and   " & gikbn1.ToString() & " = 0) or ( (select SEL from 保険者マスタ where "
        sql = sql & " TCD = tb1.TCD "     '*** 2020/06/24 ***
        sql = sql & " and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString() & "= 1)) "
        ' Rows with an empty J0010 are skipped, since J0010 becomes the J0040 text that J06001更23
        ' writes out.
        sql = sql & " and  tb1.J0010<>'' "
        sql = sql & " and  tb1.HCD between 001 and 299 "
        ' Only DIV 1 to 18 rows are copied. Rows with DIV 19 and up are never inserted themselves;
        ' they are read only as partners of the row 18 below them.
        sql = sql & " and  tb1.DIV between 01 and 18 "
        ' A row qualifies if its own J0011 is nonzero or its partner's J0011 is nonzero. For
        ' example, DIV 5 with J0011 = 0 is still copied when DIV 23 has J0011 = 40. If no partner
        ' exists, the subquery yields null, the comparison is not true, and only the row's own
        ' J0011 decides.
        sql = sql & " and  (tb1.J0011<>0 "
        sql = sql & " or  ( (select J0011 from JISY08F31 where "
        sql = sql & " NENDO = tb1.NENDO "     '*** 2020/06/17 ***
        sql = sql & " and  TCD = tb1.TCD "     '*** 2020/06/17 ***
        sql = sql & " and  HCD = tb1.HCD "     '*** 2020/06/17 ***
        sql = sql & " and  DIV = tb1.DIV+18) <>0)) "
        Try
            Rs = _database.ExecuteSql2(sql)
            If Rs.HasRows = True Then
                ' Each qualifying source row produces exactly one work row, inserted while the
                ' reader is still advancing.
                Do Until Rs.Read = False
                    'INSERT文での追加
                    Dim sql2 As String = "insert into JISY07WK("
                    sql2 += "  NENDO"
                    sql2 += " ,TUKI"
                    sql2 += " ,TCD"
                    sql2 += " ,HCD"
                    sql2 += " ,DIV"
                    sql2 += " ,CHKKEY"
                    sql2 += " ,J0001"
                    sql2 += " ,J0002"
                    sql2 += " ,J0003"
                    sql2 += " ,J0004"
                    sql2 += " ,J0040"
                    sql2 += " ,J0041"
                    sql2 += " ,J0042"
                    sql2 += " ,J0044"
                    sql2 += " ,J0045"
                    sql2 += ")"
                    sql2 += " values("
                    sql2 += " '" + SqlText(Rs("tb1_NENDO")) + "'"
                    ' TUKI is the one column tested for DBNull: a null is stored as SQL null
                    ' instead of as quoted text.
                    sql2 += "," + IIf(IsDBNull(Rs("tb1_TUKI")), "null", "'" & SqlText(Rs("tb1_TUKI")) & "'")
                    ' TCD, HCD and DIV are written unquoted, so they keep the numeric form that
                    ' J06001更23's join and DIV filter compare against.
                    sql2 += "," & Rs("tb1_TCD").ToString()
                    sql2 += "," & Rs("tb1_HCD").ToString()
                    sql2 += "," & Rs("tb1_DIV").ToString()
                    sql2 += ",'" + SqlText(Rs("tb1_CHKKEY")) + "'"
                    sql2 += ",'" + SqlText(Rs("tb1_J0001")) + "'"
                    sql2 += ",'" + SqlText(Rs("tb1_J0002")) + "'"
                    sql2 += ",'" + SqlText(Rs("tb1_J0003")) + "'"
                    sql2 += ",'" + SqlText(Rs("tb1_J0004")) + "'"
                    sql2 += ",'" + SqlText(Rs("tb1_J0010")) + "'"
                    ' J0041 is this row's J0011 minus J0014, plus what Refer2 returns for
                    ' J0011-J0014 on the partner row. Because + binds tighter than &,
                    ' Rs("tb1_DIV") + 18 is added before being joined into the condition, so DIV 5
                    ' looks up DIV = 23. For example, own values 500 and 120 with a partner result
                    ' of 80 give 460.
                    sql2 += "," & (Rs("tb1_J0011") - Rs("tb1_J0014") + Refer2("JISY08F31", "J0011-J0014", "NENDO = '" & SqlText(Rs("tb1_NENDO")) & "'" & " And " & "TCD" & " = " & Rs("tb1_TCD") & " And " & "HCD" & " = " & Rs("tb1_HCD") & " And " & "DIV" & " = " & Rs("tb1_DIV") + 18, "")).ToString
                    ' J0042 always starts at 0.
                    sql2 += ",0"
                    ' J0044 copies J0017 unchanged; J06001更23 later multiplies it by J0041 to fill
                    ' J2045.
                    sql2 += "," & Rs("tb1_J0017").ToString()
                    ' J0045 is stored as 0, because J06001更23 derives the J2045 product itself
                    ' instead of reading this column.
                    sql2 += ",0"
                    sql2 += ");"
                    _database.ExecuteSql(sql2)
                Loop
            End If
            ' result becomes True only after every insert has succeeded. When there are no rows,
            ' the empty table left by the delete is the outcome.
            result = True
        Catch ex As Exception
            ' The exception is rewrapped exactly as in J06001更23, but here the prefix is J06001更31
            ' so the caller can tell which step failed.
            Throw New Exception("J06001更31 " & ex.Message, ex)
        Finally
            If Rs IsNot Nothing Then Rs.Dispose()
        End Try
        Return result
    End Function

End Class
