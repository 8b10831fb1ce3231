' Runs two update steps of the ClsKousinJ class, both limited by the same filter on fiscal year,
' prefecture and insurer. J06001Z更CL1 reads the matching DIV 4 rows of JISY07001. For each row it
' blanks the J2001 to J2004 blocks and the J2040 block, and sets the J2041, J2044 and J2045 blocks
' to 0. J06001更11 empties the work table JISY07WK, then copies qualifying JISY08F121 rows with DIV
' 1 to 30 into it, adding amounts from each row's companion row whose DIV is 30 higher. Both
' methods build SQL text by concatenation, stream rows through an OdbcDataReader from
' _database.ExecuteSql2 and send one statement per row through _database.ExecuteSql. Option Strict
' Off lets the late-bound arithmetic and concatenation on reader values compile.
Option Strict Off
Imports System.Data.Odbc

Partial Public Class ClsKousinJ


    '---------------------------------------------------------------------------------------------------%
    '　機能　　: 　標準負担額減額の更新
    '　返り値　: 　True  --> 　正常終了
    '　機能説明: 　数値項目
    '---------------------------------------------------------------------------------------------------%
    Public Function J06001Z更CL1(ByVal gikbn1 As Integer) As Boolean

        Dim rs As OdbcDataReader = Nothing
        Dim sql As String

        J06001Z更CL1 = False

        ' PKSEQ is the only selected value read back below, where it keys each row's update.
        sql = "select "
        sql += " tb1.PKSEQ as tb1_PKSEQ"
        sql += ",tb1.NENDO as tb1_NENDO"
        sql += ",tb1.TUKI as tb1_TUKI"
        sql += ",tb1.TCD as tb1_TCD"
        sql += ",tb1.HCD as tb1_HCD"
        sql += ",tb1.DIV as tb1_DIV"
        sql += ",tb1.CHKKEY as tb1_CHKKEY"

        sql += ",tb1.J200101 as tb1_J200101"
        sql += ",tb1.J200102 as tb1_J200102"
        sql += ",tb1.J200103 as tb1_J200103"
        sql += ",tb1.J200104 as tb1_J200104"
        sql += ",tb1.J200105 as tb1_J200105"
        sql += ",tb1.J200106 as tb1_J200106"
        sql += ",tb1.J200107 as tb1_J200107"
        sql += ",tb1.J200108 as tb1_J200108"
        sql += ",tb1.J200109 as tb1_J200109"
        sql += ",tb1.J200110 as tb1_J200110"
        sql += ",tb1.J200111 as tb1_J200111"
        sql += ",tb1.J200112 as tb1_J200112"
        sql += ",tb1.J200113 as tb1_J200113"
        sql += ",tb1.J200114 as tb1_J200114"
        sql += ",tb1.J200115 as tb1_J200115"
        sql += ",tb1.J200201 as tb1_J200201"
        sql += ",tb1.J200202 as tb1_J200202"
        sql += ",tb1.J200203 as tb1_J200203"
        sql += ",tb1.J200204 as tb1_J200204"
        sql += ",tb1.J200205 as tb1_J200205"
        sql += ",tb1.J200206 as tb1_J200206"
        sql += ",tb1.J200207 as tb1_J200207"
        sql += ",tb1.J200208 as tb1_J200208"
        sql += ",tb1.J200209 as tb1_J200209"
        sql += ",tb1.J200210 as tb1_J200210"
        sql += ",tb1.J200211 as tb1_J200211"
        sql += ",tb1.J200212 as tb1_J200212"
        sql += ",tb1.J200213 as tb1_J200213"
        sql += ",tb1.J200214 as tb1_J200214"
        sql += ",tb1.J200215 as tb1_J200215"
        sql += ",tb1.J200301 as tb1_J200301"
        sql += ",tb1.J200302 as tb1_J200302"
        sql += ",tb1.J200303 as tb1_J200303"
        sql += ",tb1.J200304 as tb1_J200304"
        sql += ",tb1.J200305 as tb1_J200305"
        sql += ",tb1.J200306 as tb1_J200306"
        sql += ",tb1.J200307 as tb1_J200307"
        sql += ",tb1.J200308 as tb1_J200308"
        sql += ",tb1.J200309 as tb1_J200309"
        sql += ",tb1.J200310 as tb1_J200310"
        sql += ",tb1.J200311 as tb1_J200311"
        sql += ",tb1.J200312 as tb1_J200312"
        sql += ",tb1.J200313 as tb1_J200313"
        sql += ",tb1.J200314 as tb1_J200314"
        sql += ",tb1.J200315 as tb1_J200315"
        sql += ",tb1.J200401 as tb1_J200401"
        sql += ",tb1.J200402 as tb1_J200402"
        sql += ",tb1.J200403 as tb1_J200403"
        sql += ",tb1.J200404 as tb1_J200404"
        sql += ",tb1.J200405 as tb1_J200405"
        sql += ",tb1.J200406 as tb1_J200406"
        sql += ",tb1.J200407 as tb1_J200407"
        sql += ",tb1.J200408 as tb1_J200408"
        sql += ",tb1.J200409 as tb1_J200409"
        sql += ",tb1.J200410 as tb1_J200410"
        sql += ",tb1.J200411 as tb1_J200411"
        sql += ",tb1.J200412 as tb1_J200412"
        sql += ",tb1.J200413 as tb1_J200413"
        sql += ",tb1.J200414 as tb1_J200414"
        sql += ",tb1.J200415 as tb1_J200415"

        sql += ",tb1.J204001 as tb1_J204001"
        sql += ",tb1.J204002 as tb1_J204002"
        sql += ",tb1.J204003 as tb1_J204003"
        sql += ",tb1.J204004 as tb1_J204004"
        sql += ",tb1.J204005 as tb1_J204005"
        sql += ",tb1.J204006 as tb1_J204006"
        sql += ",tb1.J204007 as tb1_J204007"
        sql += ",tb1.J204008 as tb1_J204008"
        sql += ",tb1.J204009 as tb1_J204009"
        sql += ",tb1.J204010 as tb1_J204010"
        sql += ",tb1.J204011 as tb1_J204011"
        sql += ",tb1.J204012 as tb1_J204012"
        sql += ",tb1.J204013 as tb1_J204013"
        sql += ",tb1.J204014 as tb1_J204014"
        sql += ",tb1.J204015 as tb1_J204015"
        sql += ",tb1.J204101 as tb1_J204101"
        sql += ",tb1.J204102 as tb1_J204102"
        sql += ",tb1.J204103 as tb1_J204103"
        sql += ",tb1.J204104 as tb1_J204104"
        sql += ",tb1.J204105 as tb1_J204105"
        sql += ",tb1.J204106 as tb1_J204106"
        sql += ",tb1.J204107 as tb1_J204107"
        sql += ",tb1.J204108 as tb1_J204108"
        sql += ",tb1.J204109 as tb1_J204109"
        sql += ",tb1.J204110 as tb1_J204110"
        sql += ",tb1.J204111 as tb1_J204111"
        sql += ",tb1.J204112 as tb1_J204112"
        sql += ",tb1.J204113 as tb1_J204113"
        sql += ",tb1.J204114 as tb1_J204114"
        sql += ",tb1.J204115 as tb1_J204115"
        sql += ",tb1.J204201 as tb1_J204201"
        sql += ",tb1.J204202 as tb1_J204202"
        sql += ",tb1.J204203 as tb1_J204203"
        sql += ",tb1.J204204 as tb1_J204204"
        sql += ",tb1.J204205 as tb1_J204205"
        sql += ",tb1.J204206 as tb1_J204206"
        sql += ",tb1.J204207 as tb1_J204207"
        sql += ",tb1.J204208 as tb1_J204208"
        sql += ",tb1.J204209 as tb1_J204209"
        sql += ",tb1.J204210 as tb1_J204210"
        sql += ",tb1.J204211 as tb1_J204211"
        sql += ",tb1.J204212 as tb1_J204212"
        sql += ",tb1.J204213 as tb1_J204213"
        sql += ",tb1.J204214 as tb1_J204214"
        sql += ",tb1.J204215 as tb1_J204215"
        sql += ",tb1.J204701 as tb1_J204701"
        sql += ",tb1.J204702 as tb1_J204702"
        sql += ",tb1.J204703 as tb1_J204703"
        sql += ",tb1.J204704 as tb1_J204704"
        sql += ",tb1.J204705 as tb1_J204705"
        sql += ",tb1.J204706 as tb1_J204706"
        sql += ",tb1.J204707 as tb1_J204707"
        sql += ",tb1.J204708 as tb1_J204708"
        sql += ",tb1.J204709 as tb1_J204709"
        sql += ",tb1.J204710 as tb1_J204710"
        sql += ",tb1.J204711 as tb1_J204711"
        sql += ",tb1.J204712 as tb1_J204712"
        sql += ",tb1.J204713 as tb1_J204713"
        sql += ",tb1.J204714 as tb1_J204714"
        sql += ",tb1.J204715 as tb1_J204715"
        sql += ",tb1.J204801 as tb1_J204801"
        sql += ",tb1.J204802 as tb1_J204802"
        sql += ",tb1.J204803 as tb1_J204803"
        sql += ",tb1.J204804 as tb1_J204804"
        sql += ",tb1.J204805 as tb1_J204805"
        sql += ",tb1.J204806 as tb1_J204806"
        sql += ",tb1.J204807 as tb1_J204807"
        sql += ",tb1.J204808 as tb1_J204808"
        sql += ",tb1.J204809 as tb1_J204809"
        sql += ",tb1.J204810 as tb1_J204810"
        sql += ",tb1.J204811 as tb1_J204811"
        sql += ",tb1.J204812 as tb1_J204812"
        sql += ",tb1.J204813 as tb1_J204813"
        sql += ",tb1.J204814 as tb1_J204814"
        sql += ",tb1.J204815 as tb1_J204815"
        sql += ",tb1.J204401 as tb1_J204401"
        sql += ",tb1.J204402 as tb1_J204402"
        sql += ",tb1.J204403 as tb1_J204403"
        sql += ",tb1.J204404 as tb1_J204404"
        sql += ",tb1.J204405 as tb1_J204405"
        sql += ",tb1.J204406 as tb1_J204406"
        sql += ",tb1.J204407 as tb1_J204407"
        sql += ",tb1.J204408 as tb1_J204408"
        sql += ",tb1.J204409 as tb1_J204409"
        sql += ",tb1.J204410 as tb1_J204410"
        sql += ",tb1.J204411 as tb1_J204411"
        sql += ",tb1.J204412 as tb1_J204412"
        sql += ",tb1.J204413 as tb1_J204413"
        sql += ",tb1.J204414 as tb1_J204414"
        sql += ",tb1.J204415 as tb1_J204415"
        sql += ",tb1.J204501 as tb1_J204501"
        sql += ",tb1.J204502 as tb1_J204502"
        sql += ",tb1.J204503 as tb1_J204503"
        sql += ",tb1.J204504 as tb1_J204504"
        sql += ",tb1.J204505 as tb1_J204505"
        sql += ",tb1.J204506 as tb1_J204506"
        sql += ",tb1.J204507 as tb1_J204507"
        sql += ",tb1.J204508 as tb1_J204508"
        sql += ",tb1.J204509 as tb1_J204509"
        sql += ",tb1.J204510 as tb1_J204510"
        sql += ",tb1.J204511 as tb1_J204511"
        sql += ",tb1.J204512 as tb1_J204512"
        sql += ",tb1.J204513 as tb1_J204513"
        sql += ",tb1.J204514 as tb1_J204514"
        sql += ",tb1.J204515 as tb1_J204515"

        sql += " from JISY07001 as tb1"
        ' FiscalYear is compared as quoted text. PrefectureNumber, InsurerNumber and gikbn1 are
        ' inserted as bare numbers, so each must render as plain digits for the statement to
        ' parse.
        sql += "  where tb1.NENDO =  '" & FiscalYear & "' "
        sql += " and  tb1.TCD =  " & PrefectureNumber.ToString() & " "
        ' gikbn1 becomes a literal in the SQL, so the database picks the branch. With gikbn1 = 1
        ' the text reads "(tb1.HCD = n and 1 = 0) or ((select SEL ...) = 1 and 1= 1)", which
        ' leaves only the SEL test deciding.
        sql += " and  ((tb1.HCD =  " & InsurerNumber.ToString() & " "
        sql += " and   " & gikbn1.ToString() & " = 0) or ( "
        ' This correlated subquery matches on the row's own TCD and HCD. An insurer with no master
        ' row gives NULL, which never equals 1, so that insurer's rows are excluded.
        sql += "(select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD) " & " = 1 "
        sql += " and   " & gikbn1.ToString() & "= 1)) "
        ' Leading zeros are ordinary numeric literals here, so the filter means HCD 1 through 299
        ' and DIV exactly 4.
        sql += " and  tb1.HCD between 001 and 299  and  tb1.DIV = 04 "

        Try
            ' The reader stays open while the per-row updates below run.
            rs = _database.ExecuteSql2(sql)

            ' HasRows only skips the loop when the result is empty. The function still returns
            ' True in that case.
            If rs.HasRows = True Then
                Dim sql2 As String
                ' Read moves to the next row before each pass and ends the loop when it returns
                ' False. The first row is therefore processed and no row is handled twice.
                Do Until rs.Read <> True
                    ' The statement is rebuilt for every row, and only its WHERE part changes. The
                    ' J200 blocks and the J2040 block are set to empty strings.
                    sql2 = "UPDATE JISY07001 SET "
                    sql2 += " J200101 = ''"
                    sql2 += ",J200102 = ''"
                    sql2 += ",J200103 = ''"
                    sql2 += ",J200104 = ''"
                    sql2 += ",J200105 = ''"
                    sql2 += ",J200106 = ''"
                    sql2 += ",J200107 = ''"
                    sql2 += ",J200108 = ''"
                    sql2 += ",J200109 = ''"
                    sql2 += ",J200110 = ''"
                    sql2 += ",J200111 = ''"
                    sql2 += ",J200112 = ''"
                    sql2 += ",J200113 = ''"
                    sql2 += ",J200114 = ''"
                    sql2 += ",J200115 = ''"
                    sql2 += ",J200201 = ''"
                    sql2 += ",J200202 = ''"
                    sql2 += ",J200203 = ''"
                    sql2 += ",J200204 = ''"
                    sql2 += ",J200205 = ''"
                    sql2 += ",J200206 = ''"
                    sql2 += ",J200207 = ''"
                    sql2 += ",J200208 = ''"
                    sql2 += ",J200209 = ''"
                    sql2 += ",J200210 = ''"
                    sql2 += ",J200211 = ''"
                    sql2 += ",J200212 = ''"
                    sql2 += ",J200213 = ''"
                    sql2 += ",J200214 = ''"
                    sql2 += ",J200215 = ''"
                    sql2 += ",J200301 = ''"
                    sql2 += ",J200302 = ''"
                    sql2 += ",J200303 = ''"
                    sql2 += ",J200304 = ''"
                    sql2 += ",J200305 = ''"
                    sql2 += ",J200306 = ''"
                    sql2 += ",J200307 = ''"
                    sql2 += ",J200308 = ''"
                    sql2 += ",J200309 = ''"
                    sql2 += ",J200310 = ''"
                    sql2 += ",J200311 = ''"
                    sql2 += ",J200312 = ''"
                    sql2 += ",J200313 = ''"
                    sql2 += ",J200314 = ''"
                    sql2 += ",J200315 = ''"
                    sql2 += ",J200401 = ''"
                    sql2 += ",J200402 = ''"
                    sql2 += ",J200403 = ''"
                    sql2 += ",J200404 = ''"
                    sql2 += ",J200405 = ''"
                    sql2 += ",J200406 = ''"
                    sql2 += ",J200407 = ''"
                    sql2 += ",J200408 = ''"
                    sql2 += ",J200409 = ''"
                    sql2 += ",J200410 = ''"
                    sql2 += ",J200411 = ''"
                    sql2 += ",J200412 = ''"
                    sql2 += ",J200413 = ''"
                    sql2 += ",J200414 = ''"
                    sql2 += ",J200415 = ''"

                    sql2 += ",J204001 = ''"
                    sql2 += ",J204002 = ''"
                    sql2 += ",J204003 = ''"
                    sql2 += ",J204004 = ''"
                    sql2 += ",J204005 = ''"
                    sql2 += ",J204006 = ''"
                    sql2 += ",J204007 = ''"
                    sql2 += ",J204008 = ''"
                    sql2 += ",J204009 = ''"
                    sql2 += ",J204010 = ''"
                    sql2 += ",J204011 = ''"
                    sql2 += ",J204012 = ''"
                    sql2 += ",J204013 = ''"
                    sql2 += ",J204014 = ''"
                    sql2 += ",J204015 = ''"
                    ' From here the J2041, J2044 and J2045 blocks get the number 0, since & 0
                    ' renders the digit 0. The J2042, J2047 and J2048 blocks are selected above
                    ' but not changed.
                    sql2 += ",J204101 =  " & 0
                    sql2 += ",J204102 =  " & 0
                    sql2 += ",J204103 =  " & 0
                    sql2 += ",J204104 =  " & 0
                    sql2 += ",J204105 =  " & 0
                    sql2 += ",J204106 =  " & 0
                    sql2 += ",J204107 =  " & 0
                    sql2 += ",J204108 =  " & 0
                    sql2 += ",J204109 =  " & 0
                    sql2 += ",J204110 =  " & 0
                    sql2 += ",J204111 =  " & 0
                    sql2 += ",J204112 =  " & 0
                    sql2 += ",J204113 =  " & 0
                    sql2 += ",J204114 =  " & 0
                    sql2 += ",J204115 =  " & 0

                    sql2 += ",J204401 =  " & 0
                    sql2 += ",J204402 =  " & 0
                    sql2 += ",J204403 =  " & 0
                    sql2 += ",J204404 =  " & 0
                    sql2 += ",J204405 =  " & 0
                    sql2 += ",J204406 =  " & 0
                    sql2 += ",J204407 =  " & 0
                    sql2 += ",J204408 =  " & 0
                    sql2 += ",J204409 =  " & 0
                    sql2 += ",J204410 =  " & 0
                    sql2 += ",J204411 =  " & 0
                    sql2 += ",J204412 =  " & 0
                    sql2 += ",J204413 =  " & 0
                    sql2 += ",J204414 =  " & 0
                    sql2 += ",J204415 =  " & 0
                    sql2 += ",J204501 =  " & 0
                    sql2 += ",J204502 =  " & 0
                    sql2 += ",J204503 =  " & 0
                    sql2 += ",J204504 =  " & 0
                    sql2 += ",J204505 =  " & 0
                    sql2 += ",J204506 =  " & 0
                    sql2 += ",J204507 =  " & 0
                    sql2 += ",J204508 =  " & 0
                    sql2 += ",J204509 =  " & 0
                    sql2 += ",J204510 =  " & 0
                    sql2 += ",J204511 =  " & 0
                    sql2 += ",J204512 =  " & 0
                    sql2 += ",J204513 =  " & 0
                    sql2 += ",J204514 =  " & 0
                    sql2 += ",J204515 =  " & 0

                    ' PKSEQ is written unquoted, so the update hits the rows whose PKSEQ equals
                    ' the value just read.
                    sql2 += " where PKSEQ = " & rs("tb1_PKSEQ") & ";"

                    _database.ExecuteSql(sql2)
                Loop
            End If
            ' This is reached only after every selected row has been updated.
            J06001Z更CL1 = True

        Catch ex As Exception
            ' The message is prefixed with the method name and the original exception is kept as
            ' InnerException, so callers can tell which step failed.
            Throw New Exception("J06001Z更CL1 " & ex.Message, ex)
        Finally
            ' The Nothing check covers ExecuteSql2 failing before the reader was assigned.
            ' Disposing here closes the reader on both success and failure.
            If rs IsNot Nothing Then
                rs.Dispose()
            End If
        End Try

        Return J06001Z更CL1
    End Function

    '---------------------------------------------------------------------------------------------------%
    '　機能　　: 　第６次一部負担減額点検16（高額療養費資格有り）
    '　返り値　: 　True  --> 　正常終了
    '　機能説明: 　数値項目
    '---------------------------------------------------------------------------------------------------%
    Public Function J06001更11(ByVal gikbn1 As Integer) As Boolean

        ' Like J06001Z更CL1, this method returns True or throws, and gikbn1 selects the insurer
        ' scope in the same way.
        Dim rs As OdbcDataReader = Nothing
        Dim sql As String
        Dim sql2 As String

        J06001更11 = False

        ' The work table is cleared before the select, so after a run it holds only this run's
        ' rows, and rerunning replaces its contents instead of appending. This call is outside the
        ' Try, so a failure here propagates without the method-name prefix.
        _database.ExecuteSql("Delete From JISY07WK")

        sql = "select "
        sql += " tb1.NENDO as tb1_NENDO"
        sql += ",tb1.TUKI as tb1_TUKI"
        sql += ",tb1.TCD as tb1_TCD"
        sql += ",tb1.HCD as tb1_HCD"
        sql += ",tb1.DIV as tb1_DIV"
        sql += ",tb1.CHKKEY as tb1_CHKKEY"

        sql += ",tb1.J0001 as tb1_J0001"
        sql += ",tb1.J0002 as tb1_J0002"
        sql += ",tb1.J0003 as tb1_J0003"
        sql += ",tb1.J0004 as tb1_J0004"
        sql += ",tb1.J0010 as tb1_J0010"
        sql += ",tb1.J0011 as tb1_J0011"
        sql += ",tb1.J0014 as tb1_J0014"
        sql += ",tb1.J0017 as tb1_J0017"
        sql += " from JISY08F121 as tb1"
        sql += "  where tb1.NENDO =  '" & FiscalYear & "' "
        sql += " and  tb1.TCD =  " & PrefectureNumber.ToString() & " "
        sql += " and  ((tb1.HCD =  " & InsurerNumber.ToString() & " "
        sql += " and   " & gikbn1.ToString() & " = 0) or ( "
        sql += "(select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD) " & " = 1 "
        sql += " and   " & gikbn1.ToString() & "= 1)) "
        ' Only rows with a non-empty J0010 are copied, because that value fills J0040 in the work
        ' table.
        sql += " and  tb1.J0010<>''"
        ' Base rows are DIV 1 to 30. Their companion rows have DIV 31 to 60 and are reached only
        ' through the subqueries, never selected directly.
        sql += "  and  tb1.HCD between 001 and 299  and  tb1.DIV between 01 and 30 "
        ' A row qualifies if its own J0011 is nonzero or its companion's J0011 is nonzero. If the
        ' companion row is missing, the subquery gives NULL, the comparison is not true, and only
        ' the row's own J0011 counts. For example, a DIV 5 row with J0011 = 0 is kept only when
        ' the DIV 35 row has a nonzero J0011.
        sql += " and " & " (tb1.J0011<>0 " _
            & " or " & " ( " & "(select J0011 from JISY08F121 where  NENDO = tb1.NENDO  and  TCD = tb1.TCD  and  HCD = tb1.HCD  and  DIV = tb1.DIV+30) " & "<>0" _
            & ")) "

        Try
            rs = _database.ExecuteSql2(sql)

            If rs.HasRows = True Then

                Do Until rs.Read <> True
                    ' The column list must stay in the same order as the values appended below.
                    ' J0040 takes J0010, J0041 takes the combined amount, J0044 takes J0017, and
                    ' J0042 and J0045 are fixed at 0.
                    sql2 = "insert into JISY07WK("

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

                    ' Text columns are wrapped in quotes after EscapeQuotes doubles any embedded
                    ' single quote, so a quote in the data cannot end the literal early.
                    sql2 += " '" + EscapeQuotes(rs("tb1_NENDO")) + "'"               '年度
                    ' IIf evaluates both arms before choosing one. The quoted form is built even
                    ' when TUKI is null, but only the literal null is written in that case.
                    sql2 += "," + IIf(IsDBNull(rs("tb1_TUKI")) = True, "null", "'" & EscapeQuotes(rs("tb1_TUKI")) & "'")
                    ' TCD, HCD and DIV are written unquoted, as numbers.
                    sql2 += "," & rs("tb1_TCD").ToString             '都道府県番号
                    sql2 += "," & rs("tb1_HCD").ToString             '保険者番号
                    sql2 += "," & rs("tb1_DIV").ToString             'データ区分
                    sql2 += ",'" + EscapeQuotes(rs("tb1_CHKKEY")) + "'"             '整合キー
                    sql2 += ",'" + EscapeQuotes(rs("tb1_J0001")) + "'"               '被保険者番号
                    sql2 += ",'" + EscapeQuotes(rs("tb1_J0002")) + "'"               '世帯番号
                    sql2 += ",'" + EscapeQuotes(rs("tb1_J0003")) + "'"               '生年月日
                    sql2 += ",'" + EscapeQuotes(rs("tb1_J0004")) + "'"               '性別
                    sql2 += ",'" + EscapeQuotes(rs("tb1_J0010")) + "'"       '一部負担減額免除等（交付申請->認定証），必須

                    ' J0041 is the row's own J0011 minus J0014, plus the companion row's
                    ' J0011-J0014 as returned by Refer2. Because + binds tighter than &, the
                    ' lookup key is DIV+30. For example, DIV 5 with J0011 1000 and J0014 200, and
                    ' Refer2 returning 300 for DIV 35, gives 800 + 300 = 1100. Subtracting reader
                    ' values relies on late binding under Option Strict Off.
                    sql2 += "," & ((rs("tb1_J0011") - rs("tb1_J0014")) + Refer2("JISY08F121", "J0011-J0014", "NENDO = '" & EscapeQuotes(rs("tb1_NENDO")) & "'" & " And " & "TCD" & " = " & rs("tb1_TCD") & " And " & "HCD" & " = " & rs("tb1_HCD") & " And " & "DIV" & " = " & rs("tb1_DIV") + 30, "")).ToString

                    sql2 += ",0"

                    ' J0017 is copied unquoted, as its ToString text, into J0044.
                    sql2 += "," & rs("tb1_J0017").ToString


                    sql2 += ",0"
                    sql2 += ");"


                    ' Each source row produces one insert, sent while the reader is still open.
                    _database.ExecuteSql(sql2)

                Loop
            End If

            ' This is reached only after every qualifying row has been inserted.
            J06001更11 = True

        Catch ex As Exception
            ' The message is prefixed with the method name and the original exception is kept as
            ' InnerException, as in J06001Z更CL1.
            Throw New Exception("J06001更11 " & ex.Message, ex)
        Finally
            ' The reader is disposed whether the loop finished or threw. The Nothing check covers
            ' a failed select.
            If rs IsNot Nothing Then
                rs.Dispose()
            End If
        End Try

        Return J06001更11
    End Function

    ''' <summary>
    ''' Doubles each single quote in a String so the value can sit inside a '...' SQL literal; for
    ''' example, a'b becomes a''b. Any non-String value, including DBNull, is returned unchanged and
    ''' left to the caller's concatenation to format.
    ''' </summary>
    Private Shared Function EscapeQuotes(ByVal value As Object) As Object
        If TypeOf value Is String Then
            Return DirectCast(value, String).Replace("'", "''")
        End If
        Return value
    End Function
End Class
