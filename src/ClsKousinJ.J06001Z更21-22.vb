' Two batch steps on the same selection of rows: fiscal year, prefecture, and either the single
' configured insurer or every insurer whose 保険者マスタ SEL is 1, chosen by the gikbn1 argument.
' J06001Z更21 reads qualifying JISY08F21F rows and inserts one JISY07WK row for each, under a
' division number shifted by 30 and with a combined amount column. J06001Z更22 finds the JISY07001
' rows with DIV 4 and resets a fixed block of their columns to blank text or zero. Both methods
' read through _database.ExecuteSql2 and issue one ExecuteSql statement per row while the reader
' is still open. They wrap any failure in an exception prefixed with the method name, and
' EscapeSqlLiteral quotes the text values they insert.
Option Strict Off
Option Explicit On

Imports System.Data.Odbc

Partial Public Class ClsKousinJ

    ''' <summary>
    ''' Builds a filtered SELECT over JISY08F21F, then walks the reader and writes one INSERT into
    ''' JISY07WK for each row. Each inserted row carries DIV+30, a rebuilt CHKKEY and an amount that
    ''' combines the row with its DIV+30 companion.
    ''' </summary>
    Public Function J06001Z更21(ByVal gikbn1 As Integer) As Boolean
        Dim dr As OdbcDataReader = Nothing
        Dim sql As String
        Dim sqlU As String

        ' Every failure path rethrows from the Catch, so the method either returns True or raises
        ' an exception; it never returns this False.
        J06001Z更21 = False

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
        sql = sql & " from JISY08F21F as tb1"
        sql = sql & "  where tb1.NENDO =  '" & FiscalYear & "' " '2013//traniing
        '20130215345(s)↓
        sql = sql & " and  tb1.TCD =  " & PrefectureNumber.ToString & " "
        ' gikbn1 picks the insurer scope: 0 keeps only rows for InsurerNumber, and 1 keeps rows
        ' whose insurer has SEL = 1 in 保険者マスタ. The value is spliced in as a constant, so the
        ' database sees, for example, "0 = 0" or "1 = 1".
        sql = sql & " and  ((tb1.HCD =  " & InsurerNumber.ToString & " "
        sql = sql & " and   " & gikbn1.ToString & " = 0)"
        sql = sql & " or ("
        ' The correlated lookup matches on TCD and HCD. If an insurer has no master row, it yields
        ' null, null = 1 is not true, and that row is left out under gikbn1 = 1.
        sql = sql & " (select SEL"
        sql = sql & " from 保険者マスタ"
        sql = sql & " where "
        sql = sql & " TCD = tb1.TCD "
        sql = sql & " and  HCD = tb1.HCD) " & " = 1 "
        ' With any gikbn1 other than 0 or 1, both branches are false, no rows come back, and the
        ' method still returns True without writing anything.
        sql = sql & " and   " & gikbn1.ToString & "= 1)) "
        '20130215345(e)↑

        sql = sql & " and  tb1.J0010<>'' "

        '20130302318(s)↓
        sql = sql & " and  tb1.HCD between 001 and 299 "
        '20130322428(s)↓
        sql = sql & " and  tb1.DIV between 01 and 30 "   'Ver1.4 add
        '20130322428(e)↑

        sql = sql & " and  (tb1.J0011<>0 "
        ' A row qualifies if its own J0011 is nonzero, or if the row with the same NENDO/TCD/HCD
        ' and DIV+30 has nonzero J0011. With no such companion the subquery gives null, <>0 is not
        ' true, and only the row's own J0011 decides. The filters just above keep J0010 non-empty,
        ' which also drops nulls, and limit HCD to 1–299 and DIV to 1–30; 001 and 01 are plain
        ' numeric literals.
        sql = sql & " or  ( (select J0011"
        sql = sql & " from JISY08F21F"
        sql = sql & " where  NENDO = tb1.NENDO "
        sql = sql & " and  TCD = tb1.TCD "
        sql = sql & " and  HCD = tb1.HCD "
        ' Rows with DIV 1–30 pair with rows 31–60; for example, DIV 5 is checked against DIV 35.
        sql = sql & " and  DIV = tb1.DIV+30) <>0)) "
        '20130302318(e)↑

        Try
            ' The reader stays open while each row's INSERT runs through ExecuteSql. The Finally
            ' block disposes it whether or not the loop completes.
            dr = _database.ExecuteSql2(sql)

            ' An empty result skips the loop, and the method still reports True.
            If dr.HasRows Then
                While (dr.Read())
                    sqlU = "insert into JISY07WK("
                    sqlU = sqlU & "  NENDO"
                    sqlU = sqlU & " ,TUKI"
                    sqlU = sqlU & " ,TCD"
                    sqlU = sqlU & " ,HCD"
                    sqlU = sqlU & " ,DIV"
                    sqlU = sqlU & " ,CHKKEY"
                    sqlU = sqlU & " ,J0001"
                    sqlU = sqlU & " ,J0002"
                    sqlU = sqlU & " ,J0003"
                    sqlU = sqlU & " ,J0004"
                    sqlU = sqlU & " ,J0040"
                    sqlU = sqlU & " ,J0041"
                    sqlU = sqlU & " ,J0042"
                    sqlU = sqlU & " ,J0044"
                    sqlU = sqlU & " ,J0045"
                    sqlU = sqlU & ")"
                    sqlU = sqlU & " values("
                    ' EscapeSqlLiteral uses CStr, which throws on DBNull. The text columns passed
                    ' to it (NENDO, J0001–J0004, J0010) must therefore be non-null; J0010 is
                    ' already guaranteed non-null by the WHERE clause.
                    sqlU += " '" + EscapeSqlLiteral(dr("tb1_NENDO")) + "'"
                    ' A null TUKI is written as SQL null; anything else is quoted. IIf evaluates
                    ' both arms, so the ToString/escape call runs even when the value is DBNull.
                    sqlU += "," + IIf(IsDBNull(dr("tb1_TUKI")), "null", "'" & EscapeSqlLiteral(dr("tb1_TUKI").ToString) & "'")
                    sqlU = sqlU & "," & dr("tb1_TCD").ToString
                    sqlU = sqlU & "," & dr("tb1_HCD").ToString '2013//traniing
                    ' The stored division is shifted into the 31–60 range; for example, DIV 5 is
                    ' written as 35. Under Option Strict Off the + is late-bound on the reader
                    ' value.
                    sqlU = sqlU & "," & (dr("tb1_DIV") + 30).ToString
                    ' CHKKEY keeps its first 15 characters and appends the shifted division. For
                    ' example, a key starting "ABCDEFGHIJKLMNO" with DIV 5 becomes
                    ' "ABCDEFGHIJKLMNO35", always 17 characters since DIV+30 is two digits. A key
                    ' shorter than 15 characters makes Substring throw, and the Catch reports
                    ' that.
                    sqlU = sqlU & ",'" & EscapeSqlLiteral(dr("tb1_CHKKEY").ToString.Substring(0, 15)) & (dr("tb1_DIV") + 30).ToString & "'"


                    ' J0001–J0004 are copied unchanged into the same-named JISY07WK columns.
                    sqlU += ",'" + EscapeSqlLiteral(dr("tb1_J0001")) + "'"
                    sqlU += ",'" + EscapeSqlLiteral(dr("tb1_J0002")) + "'"
                    sqlU += ",'" + EscapeSqlLiteral(dr("tb1_J0003")) + "'"
                    sqlU += ",'" + EscapeSqlLiteral(dr("tb1_J0004")) + "'"
                    ' The source J0010 lands in the J0040 column of the work table.
                    sqlU += ",'" + EscapeSqlLiteral(dr("tb1_J0010")) + "'"    'Ver3.0 add ###
                    ' J0041 is this row's J0011 minus J0014, plus whatever Refer2 returns for the
                    ' expression "J0011-J0014" on the DIV+30 row with the same NENDO/TCD/HCD. For
                    ' example, J0011 = 1000 and J0014 = 200 give 800 before Refer2's result is
                    ' added.
                    sqlU = sqlU & "," & ((dr("tb1_J0011") - dr("tb1_J0014")) + Refer2("JISY08F21F", "J0011-J0014", "NENDO = '" & EscapeSqlLiteral(dr("tb1_NENDO")) & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "DIV" & " = " & (dr("tb1_DIV") + 30), "")).ToString
                    ' J0042 and J0045 are always inserted as the literal 0.
                    sqlU = sqlU & ",0"
                    ' J0017 goes into J0044 as an unquoted number via ToString.
                    sqlU = sqlU & "," & dr("tb1_J0017").ToString
                    sqlU = sqlU & ",0"
                    sqlU = sqlU & ");"
                    ' Each qualifying source row produces exactly one INSERT. No existing JISY07WK
                    ' rows are removed or checked here first.
                    _database.ExecuteSql(sqlU)
                End While
            End If

            ' This is reached only after every row has been inserted without an exception.
            J06001Z更21 = True
        Catch ex As Exception
            ' The method name is prepended to the message, and the original exception is kept as
            ' InnerException so the database error stays available.
            Throw New Exception("J06001Z更21 " + ex.Message, ex)
        Finally
            ' dr is still Nothing if ExecuteSql2 itself threw, hence the guard before disposing.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Converts the value with CStr and doubles every single quote so it can sit inside a '...'
    ''' literal; for example, A'B becomes A''B. DBNull makes CStr throw, and a Nothing value leaves
    ''' Replace with nothing to call on.
    ''' </summary>
    Private Shared Function EscapeSqlLiteral(ByVal value As Object) As String
        Return CStr(value).Replace("'", "''")
    End Function


    ''' <summary>
    ''' Selects the JISY07001 rows with DIV 4 for the same year, prefecture and insurer scope as
    ''' J06001Z更21. It then updates each row by its PKSEQ, blanking the J2001–J2004 and J2040 column
    ''' groups and zeroing the J2041, J2044 and J2045 groups.
    ''' </summary>
    Public Function J06001Z更22(ByVal gikbn1 As Integer) As Boolean
        Dim dr As OdbcDataReader = Nothing
        Dim sql As String
        Dim sqlU As String

        ' As in J06001Z更21, the Catch rethrows, so the result is True or an exception.
        J06001Z更22 = False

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
        sql = sql & " from JISY07001 as tb1"
        '20130215345(s)↓
        sql = sql & "  where tb1.NENDO =  '" & FiscalYear & "' " '2013//traniing
        ' The year, prefecture and gikbn1 insurer filter is identical to J06001Z更21. A gikbn1
        ' other than 0 or 1 selects nothing, and an insurer without a 保険者マスタ row is skipped under
        ' gikbn1 = 1.
        sql = sql & " and  tb1.TCD =  " & PrefectureNumber.ToString & " "
        sql = sql & " and  ((tb1.HCD =  " & InsurerNumber.ToString & " "
        sql = sql & " and   " & gikbn1.ToString & " = 0)"
        sql = sql & " or ("
        sql = sql & " (select SEL"
        sql = sql & " from 保険者マスタ"
        sql = sql & " where "
        sql = sql & " TCD = tb1.TCD "
        sql = sql & " and  HCD = tb1.HCD) " & " = 1 "
        sql = sql & " and   " & gikbn1.ToString & "= 1)) "
        '20130215345(e)↑
        sql = sql & " and  tb1.DIV = 04 "

        Try
            ' Each UPDATE is issued while this reader is still positioned on the row it came from.
            dr = _database.ExecuteSql2(sql)

            If dr.HasRows Then
                While (dr.Read())
                    ' One UPDATE per selected row, targeting that row alone through its PKSEQ.
                    sqlU = "UPDATE JISY07001 SET "

                    ' Seventy-five text columns (J2001xx, J2002xx, J2003xx, J2004xx, J2040xx, each
                    ' numbered 01–15) are set to empty strings.
                    sqlU = sqlU & " J200101 = ''"
                    sqlU = sqlU & ",J200102 = ''"
                    sqlU = sqlU & ",J200103 = ''"
                    sqlU = sqlU & ",J200104 = ''"
                    sqlU = sqlU & ",J200105 = ''"
                    sqlU = sqlU & ",J200106 = ''"
                    sqlU = sqlU & ",J200107 = ''"
                    sqlU = sqlU & ",J200108 = ''"
                    sqlU = sqlU & ",J200109 = ''"
                    sqlU = sqlU & ",J200110 = ''"
                    sqlU = sqlU & ",J200111 = ''"
                    sqlU = sqlU & ",J200112 = ''"
                    sqlU = sqlU & ",J200113 = ''"
                    sqlU = sqlU & ",J200114 = ''"
                    sqlU = sqlU & ",J200115 = ''"
                    sqlU = sqlU & ",J200201 = ''"
                    sqlU = sqlU & ",J200202 = ''"
                    sqlU = sqlU & ",J200203 = ''"
                    sqlU = sqlU & ",J200204 = ''"
                    sqlU = sqlU & ",J200205 = ''"
                    sqlU = sqlU & ",J200206 = ''"
                    sqlU = sqlU & ",J200207 = ''"
                    sqlU = sqlU & ",J200208 = ''"
                    sqlU = sqlU & ",J200209 = ''"
                    sqlU = sqlU & ",J200210 = ''"
                    sqlU = sqlU & ",J200211 = ''"
                    sqlU = sqlU & ",J200212 = ''"
                    sqlU = sqlU & ",J200213 = ''"
                    sqlU = sqlU & ",J200214 = ''"
                    sqlU = sqlU & ",J200215 = ''"
                    sqlU = sqlU & ",J200301 = ''"
                    sqlU = sqlU & ",J200302 = ''"
                    sqlU = sqlU & ",J200303 = ''"
                    sqlU = sqlU & ",J200304 = ''"
                    sqlU = sqlU & ",J200305 = ''"
                    sqlU = sqlU & ",J200306 = ''"
                    sqlU = sqlU & ",J200307 = ''"
                    sqlU = sqlU & ",J200308 = ''"
                    sqlU = sqlU & ",J200309 = ''"
                    sqlU = sqlU & ",J200310 = ''"
                    sqlU = sqlU & ",J200311 = ''"
                    sqlU = sqlU & ",J200312 = ''"
                    sqlU = sqlU & ",J200313 = ''"
                    sqlU = sqlU & ",J200314 = ''"
                    sqlU = sqlU & ",J200315 = ''"
                    sqlU = sqlU & ",J200401 = ''"
                    sqlU = sqlU & ",J200402 = ''"
                    sqlU = sqlU & ",J200403 = ''"
                    sqlU = sqlU & ",J200404 = ''"
                    sqlU = sqlU & ",J200405 = ''"
                    sqlU = sqlU & ",J200406 = ''"
                    sqlU = sqlU & ",J200407 = ''"
                    sqlU = sqlU & ",J200408 = ''"
                    sqlU = sqlU & ",J200409 = ''"
                    sqlU = sqlU & ",J200410 = ''"
                    sqlU = sqlU & ",J200411 = ''"
                    sqlU = sqlU & ",J200412 = ''"
                    sqlU = sqlU & ",J200413 = ''"
                    sqlU = sqlU & ",J200414 = ''"
                    sqlU = sqlU & ",J200415 = ''"
                    sqlU = sqlU & ",J204001 = ''"
                    sqlU = sqlU & ",J204002 = ''"
                    sqlU = sqlU & ",J204003 = ''"
                    sqlU = sqlU & ",J204004 = ''"
                    sqlU = sqlU & ",J204005 = ''"
                    sqlU = sqlU & ",J204006 = ''"
                    sqlU = sqlU & ",J204007 = ''"
                    sqlU = sqlU & ",J204008 = ''"
                    sqlU = sqlU & ",J204009 = ''"
                    sqlU = sqlU & ",J204010 = ''"
                    sqlU = sqlU & ",J204011 = ''"
                    sqlU = sqlU & ",J204012 = ''"
                    sqlU = sqlU & ",J204013 = ''"
                    sqlU = sqlU & ",J204014 = ''"
                    sqlU = sqlU & ",J204015 = ''"
                    ' Forty-five numeric columns (J2041xx, J2044xx, J2045xx, each 01–15) are set
                    ' to zero; concatenating the integer 0 produces the text "0". The J2042, J2047
                    ' and J2048 groups are left as they are.
                    sqlU = sqlU & ",J204101 =  " & 0
                    sqlU = sqlU & ",J204102 =  " & 0
                    sqlU = sqlU & ",J204103 =  " & 0
                    sqlU = sqlU & ",J204104 =  " & 0
                    sqlU = sqlU & ",J204105 =  " & 0
                    sqlU = sqlU & ",J204106 =  " & 0
                    sqlU = sqlU & ",J204107 =  " & 0
                    sqlU = sqlU & ",J204108 =  " & 0
                    sqlU = sqlU & ",J204109 =  " & 0
                    sqlU = sqlU & ",J204110 =  " & 0
                    sqlU = sqlU & ",J204111 =  " & 0
                    sqlU = sqlU & ",J204112 =  " & 0
                    sqlU = sqlU & ",J204113 =  " & 0
                    sqlU = sqlU & ",J204114 =  " & 0
                    sqlU = sqlU & ",J204115 =  " & 0
                    sqlU = sqlU & ",J204401 =  " & 0
                    sqlU = sqlU & ",J204402 =  " & 0
                    sqlU = sqlU & ",J204403 =  " & 0
                    sqlU = sqlU & ",J204404 =  " & 0
                    sqlU = sqlU & ",J204405 =  " & 0
                    sqlU = sqlU & ",J204406 =  " & 0
                    sqlU = sqlU & ",J204407 =  " & 0
                    sqlU = sqlU & ",J204408 =  " & 0
                    sqlU = sqlU & ",J204409 =  " & 0
                    sqlU = sqlU & ",J204410 =  " & 0
                    sqlU = sqlU & ",J204411 =  " & 0
                    sqlU = sqlU & ",J204412 =  " & 0
                    sqlU = sqlU & ",J204413 =  " & 0
                    sqlU = sqlU & ",J204414 =  " & 0
                    sqlU = sqlU & ",J204415 =  " & 0
                    sqlU = sqlU & ",J204501 =  " & 0
                    sqlU = sqlU & ",J204502 =  " & 0
                    sqlU = sqlU & ",J204503 =  " & 0
                    sqlU = sqlU & ",J204504 =  " & 0
                    sqlU = sqlU & ",J204505 =  " & 0
                    sqlU = sqlU & ",J204506 =  " & 0
                    sqlU = sqlU & ",J204507 =  " & 0
                    sqlU = sqlU & ",J204508 =  " & 0
                    sqlU = sqlU & ",J204509 =  " & 0
                    sqlU = sqlU & ",J204510 =  " & 0
                    sqlU = sqlU & ",J204511 =  " & 0
                    sqlU = sqlU & ",J204512 =  " & 0
                    sqlU = sqlU & ",J204513 =  " & 0
                    sqlU = sqlU & ",J204514 =  " & 0
                    sqlU = sqlU & ",J204515 =  " & 0
                    ' PKSEQ is placed unquoted, so the statement touches only the row just read.
                    sqlU += " where PKSEQ = " & dr("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(sqlU)
                End While
            End If

            ' This is reached only after every selected row has been updated.
            J06001Z更22 = True
        Catch ex As Exception
            ' The failure is wrapped with this method's name; the original error is kept as
            ' InnerException.
            Throw New Exception("J06001Z更22 " + ex.Message, ex)
        Finally
            ' This guard covers the case where ExecuteSql2 failed before a reader existed.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try
    End Function


End Class
