Option Strict Off
Option Explicit On

Imports System.Data.Odbc
Imports System.Math

Partial Public Class ClsKousinH

    '----------------------------------------------------------------------------------------
    'HENY08003 の対象レコードを再設定する(CL3)
    '----------------------------------------------------------------------------------------
    Public Function H07更CL3(ByVal Category As Integer) As Boolean
        ' Rs starts as Nothing so the Finally block can tell whether ExecuteSql2 returned a reader
        ' before a failure.
        Dim Rs As OdbcDataReader = Nothing
        ' SQLstr is used only for the select. The per-row statements are built in strUpd.
        Dim SQLstr As String
        ' The result stays False until every selected row has been updated. The function never
        ' returns False, though: on any failure the Catch block throws.
        H07更CL3 = False
        ' The select names 13 groups of 15 numbered columns, from H2001 to H2049, plus six key
        ' columns. No H2045 column is named, so neither the select nor the UPDATE touches one.
        SQLstr = "select "
        ' PKSEQ is read only to build the WHERE clause of each UPDATE.
        SQLstr = SQLstr & " tb1.PKSEQ as tb1_PKSEQ"
        ' NENDO is read back so it can be written into the same row again, quoted.
        SQLstr = SQLstr & ",tb1.NENDO as tb1_NENDO"
        SQLstr = SQLstr & ",tb1.TUKI as tb1_TUKI"
        SQLstr = SQLstr & ",tb1.TCD as tb1_TCD"
        SQLstr = SQLstr & ",tb1.HCD as tb1_HCD"
        SQLstr = SQLstr & ",tb1.DIV as tb1_DIV"
        ' Suffixes 01 to 15 run in the same order in every group, and the UPDATE lists them in
        ' that same order.
        SQLstr = SQLstr & ",tb1.H200101 as tb1_H200101"
        SQLstr = SQLstr & ",tb1.H200102 as tb1_H200102"
        SQLstr = SQLstr & ",tb1.H200103 as tb1_H200103"
        SQLstr = SQLstr & ",tb1.H200104 as tb1_H200104"
        SQLstr = SQLstr & ",tb1.H200105 as tb1_H200105"
        SQLstr = SQLstr & ",tb1.H200106 as tb1_H200106"
        SQLstr = SQLstr & ",tb1.H200107 as tb1_H200107"
        SQLstr = SQLstr & ",tb1.H200108 as tb1_H200108"
        SQLstr = SQLstr & ",tb1.H200109 as tb1_H200109"
        SQLstr = SQLstr & ",tb1.H200110 as tb1_H200110"
        SQLstr = SQLstr & ",tb1.H200111 as tb1_H200111"
        SQLstr = SQLstr & ",tb1.H200112 as tb1_H200112"
        SQLstr = SQLstr & ",tb1.H200113 as tb1_H200113"
        SQLstr = SQLstr & ",tb1.H200114 as tb1_H200114"
        SQLstr = SQLstr & ",tb1.H200115 as tb1_H200115"
        ' Each block from here on repeats the H2001 pattern with different group digits. Adding a
        ' column means inserting a line here and a matching line in the UPDATE.
        SQLstr = SQLstr & ",tb1.H200201 as tb1_H200201"
        SQLstr = SQLstr & ",tb1.H200202 as tb1_H200202"
        SQLstr = SQLstr & ",tb1.H200203 as tb1_H200203"
        SQLstr = SQLstr & ",tb1.H200204 as tb1_H200204"
        SQLstr = SQLstr & ",tb1.H200205 as tb1_H200205"
        SQLstr = SQLstr & ",tb1.H200206 as tb1_H200206"
        SQLstr = SQLstr & ",tb1.H200207 as tb1_H200207"
        SQLstr = SQLstr & ",tb1.H200208 as tb1_H200208"
        SQLstr = SQLstr & ",tb1.H200209 as tb1_H200209"
        SQLstr = SQLstr & ",tb1.H200210 as tb1_H200210"
        SQLstr = SQLstr & ",tb1.H200211 as tb1_H200211"
        SQLstr = SQLstr & ",tb1.H200212 as tb1_H200212"
        SQLstr = SQLstr & ",tb1.H200213 as tb1_H200213"
        SQLstr = SQLstr & ",tb1.H200214 as tb1_H200214"
        SQLstr = SQLstr & ",tb1.H200215 as tb1_H200215"
        SQLstr = SQLstr & ",tb1.H200301 as tb1_H200301"
        SQLstr = SQLstr & ",tb1.H200302 as tb1_H200302"
        SQLstr = SQLstr & ",tb1.H200303 as tb1_H200303"
        SQLstr = SQLstr & ",tb1.H200304 as tb1_H200304"
        SQLstr = SQLstr & ",tb1.H200305 as tb1_H200305"
        SQLstr = SQLstr & ",tb1.H200306 as tb1_H200306"
        SQLstr = SQLstr & ",tb1.H200307 as tb1_H200307"
        SQLstr = SQLstr & ",tb1.H200308 as tb1_H200308"
        SQLstr = SQLstr & ",tb1.H200309 as tb1_H200309"
        SQLstr = SQLstr & ",tb1.H200310 as tb1_H200310"
        SQLstr = SQLstr & ",tb1.H200311 as tb1_H200311"
        SQLstr = SQLstr & ",tb1.H200312 as tb1_H200312"
        SQLstr = SQLstr & ",tb1.H200313 as tb1_H200313"
        SQLstr = SQLstr & ",tb1.H200314 as tb1_H200314"
        SQLstr = SQLstr & ",tb1.H200315 as tb1_H200315"
        SQLstr = SQLstr & ",tb1.H200401 as tb1_H200401"
        SQLstr = SQLstr & ",tb1.H200402 as tb1_H200402"
        SQLstr = SQLstr & ",tb1.H200403 as tb1_H200403"
        SQLstr = SQLstr & ",tb1.H200404 as tb1_H200404"
        SQLstr = SQLstr & ",tb1.H200405 as tb1_H200405"
        SQLstr = SQLstr & ",tb1.H200406 as tb1_H200406"
        SQLstr = SQLstr & ",tb1.H200407 as tb1_H200407"
        SQLstr = SQLstr & ",tb1.H200408 as tb1_H200408"
        SQLstr = SQLstr & ",tb1.H200409 as tb1_H200409"
        SQLstr = SQLstr & ",tb1.H200410 as tb1_H200410"
        SQLstr = SQLstr & ",tb1.H200411 as tb1_H200411"
        SQLstr = SQLstr & ",tb1.H200412 as tb1_H200412"
        SQLstr = SQLstr & ",tb1.H200413 as tb1_H200413"
        SQLstr = SQLstr & ",tb1.H200414 as tb1_H200414"
        SQLstr = SQLstr & ",tb1.H200415 as tb1_H200415"
        ' H2040 is the last of the five groups that the UPDATE empties.
        SQLstr = SQLstr & ",tb1.H204001 as tb1_H204001"
        SQLstr = SQLstr & ",tb1.H204002 as tb1_H204002"
        SQLstr = SQLstr & ",tb1.H204003 as tb1_H204003"
        SQLstr = SQLstr & ",tb1.H204004 as tb1_H204004"
        SQLstr = SQLstr & ",tb1.H204005 as tb1_H204005"
        SQLstr = SQLstr & ",tb1.H204006 as tb1_H204006"
        SQLstr = SQLstr & ",tb1.H204007 as tb1_H204007"
        SQLstr = SQLstr & ",tb1.H204008 as tb1_H204008"
        SQLstr = SQLstr & ",tb1.H204009 as tb1_H204009"
        SQLstr = SQLstr & ",tb1.H204010 as tb1_H204010"
        SQLstr = SQLstr & ",tb1.H204011 as tb1_H204011"
        SQLstr = SQLstr & ",tb1.H204012 as tb1_H204012"
        SQLstr = SQLstr & ",tb1.H204013 as tb1_H204013"
        SQLstr = SQLstr & ",tb1.H204014 as tb1_H204014"
        SQLstr = SQLstr & ",tb1.H204015 as tb1_H204015"
        ' H2041 begins the numeric groups. H2041 to H2043 are zeroed in the UPDATE.
        SQLstr = SQLstr & ",tb1.H204101 as tb1_H204101"
        SQLstr = SQLstr & ",tb1.H204102 as tb1_H204102"
        SQLstr = SQLstr & ",tb1.H204103 as tb1_H204103"
        SQLstr = SQLstr & ",tb1.H204104 as tb1_H204104"
        SQLstr = SQLstr & ",tb1.H204105 as tb1_H204105"
        SQLstr = SQLstr & ",tb1.H204106 as tb1_H204106"
        SQLstr = SQLstr & ",tb1.H204107 as tb1_H204107"
        SQLstr = SQLstr & ",tb1.H204108 as tb1_H204108"
        SQLstr = SQLstr & ",tb1.H204109 as tb1_H204109"
        SQLstr = SQLstr & ",tb1.H204110 as tb1_H204110"
        SQLstr = SQLstr & ",tb1.H204111 as tb1_H204111"
        SQLstr = SQLstr & ",tb1.H204112 as tb1_H204112"
        SQLstr = SQLstr & ",tb1.H204113 as tb1_H204113"
        SQLstr = SQLstr & ",tb1.H204114 as tb1_H204114"
        SQLstr = SQLstr & ",tb1.H204115 as tb1_H204115"
        SQLstr = SQLstr & ",tb1.H204201 as tb1_H204201"
        SQLstr = SQLstr & ",tb1.H204202 as tb1_H204202"
        SQLstr = SQLstr & ",tb1.H204203 as tb1_H204203"
        SQLstr = SQLstr & ",tb1.H204204 as tb1_H204204"
        SQLstr = SQLstr & ",tb1.H204205 as tb1_H204205"
        SQLstr = SQLstr & ",tb1.H204206 as tb1_H204206"
        SQLstr = SQLstr & ",tb1.H204207 as tb1_H204207"
        SQLstr = SQLstr & ",tb1.H204208 as tb1_H204208"
        SQLstr = SQLstr & ",tb1.H204209 as tb1_H204209"
        SQLstr = SQLstr & ",tb1.H204210 as tb1_H204210"
        SQLstr = SQLstr & ",tb1.H204211 as tb1_H204211"
        SQLstr = SQLstr & ",tb1.H204212 as tb1_H204212"
        SQLstr = SQLstr & ",tb1.H204213 as tb1_H204213"
        SQLstr = SQLstr & ",tb1.H204214 as tb1_H204214"
        SQLstr = SQLstr & ",tb1.H204215 as tb1_H204215"
        SQLstr = SQLstr & ",tb1.H204301 as tb1_H204301"
        SQLstr = SQLstr & ",tb1.H204302 as tb1_H204302"
        SQLstr = SQLstr & ",tb1.H204303 as tb1_H204303"
        SQLstr = SQLstr & ",tb1.H204304 as tb1_H204304"
        SQLstr = SQLstr & ",tb1.H204305 as tb1_H204305"
        SQLstr = SQLstr & ",tb1.H204306 as tb1_H204306"
        SQLstr = SQLstr & ",tb1.H204307 as tb1_H204307"
        SQLstr = SQLstr & ",tb1.H204308 as tb1_H204308"
        SQLstr = SQLstr & ",tb1.H204309 as tb1_H204309"
        SQLstr = SQLstr & ",tb1.H204310 as tb1_H204310"
        SQLstr = SQLstr & ",tb1.H204311 as tb1_H204311"
        SQLstr = SQLstr & ",tb1.H204312 as tb1_H204312"
        SQLstr = SQLstr & ",tb1.H204313 as tb1_H204313"
        SQLstr = SQLstr & ",tb1.H204314 as tb1_H204314"
        SQLstr = SQLstr & ",tb1.H204315 as tb1_H204315"
        ' H2044 is the first of the three groups whose read values are written back unchanged.
        SQLstr = SQLstr & ",tb1.H204401 as tb1_H204401"
        SQLstr = SQLstr & ",tb1.H204402 as tb1_H204402"
        SQLstr = SQLstr & ",tb1.H204403 as tb1_H204403"
        SQLstr = SQLstr & ",tb1.H204404 as tb1_H204404"
        SQLstr = SQLstr & ",tb1.H204405 as tb1_H204405"
        SQLstr = SQLstr & ",tb1.H204406 as tb1_H204406"
        SQLstr = SQLstr & ",tb1.H204407 as tb1_H204407"
        SQLstr = SQLstr & ",tb1.H204408 as tb1_H204408"
        SQLstr = SQLstr & ",tb1.H204409 as tb1_H204409"
        SQLstr = SQLstr & ",tb1.H204410 as tb1_H204410"
        SQLstr = SQLstr & ",tb1.H204411 as tb1_H204411"
        SQLstr = SQLstr & ",tb1.H204412 as tb1_H204412"
        SQLstr = SQLstr & ",tb1.H204413 as tb1_H204413"
        SQLstr = SQLstr & ",tb1.H204414 as tb1_H204414"
        SQLstr = SQLstr & ",tb1.H204415 as tb1_H204415"
        ' H2046 and H2047 follow and are zeroed in the UPDATE.
        SQLstr = SQLstr & ",tb1.H204601 as tb1_H204601"
        SQLstr = SQLstr & ",tb1.H204602 as tb1_H204602"
        SQLstr = SQLstr & ",tb1.H204603 as tb1_H204603"
        SQLstr = SQLstr & ",tb1.H204604 as tb1_H204604"
        SQLstr = SQLstr & ",tb1.H204605 as tb1_H204605"
        SQLstr = SQLstr & ",tb1.H204606 as tb1_H204606"
        SQLstr = SQLstr & ",tb1.H204607 as tb1_H204607"
        SQLstr = SQLstr & ",tb1.H204608 as tb1_H204608"
        SQLstr = SQLstr & ",tb1.H204609 as tb1_H204609"
        SQLstr = SQLstr & ",tb1.H204610 as tb1_H204610"
        SQLstr = SQLstr & ",tb1.H204611 as tb1_H204611"
        SQLstr = SQLstr & ",tb1.H204612 as tb1_H204612"
        SQLstr = SQLstr & ",tb1.H204613 as tb1_H204613"
        SQLstr = SQLstr & ",tb1.H204614 as tb1_H204614"
        SQLstr = SQLstr & ",tb1.H204615 as tb1_H204615"
        SQLstr = SQLstr & ",tb1.H204701 as tb1_H204701"
        SQLstr = SQLstr & ",tb1.H204702 as tb1_H204702"
        SQLstr = SQLstr & ",tb1.H204703 as tb1_H204703"
        SQLstr = SQLstr & ",tb1.H204704 as tb1_H204704"
        SQLstr = SQLstr & ",tb1.H204705 as tb1_H204705"
        SQLstr = SQLstr & ",tb1.H204706 as tb1_H204706"
        SQLstr = SQLstr & ",tb1.H204707 as tb1_H204707"
        SQLstr = SQLstr & ",tb1.H204708 as tb1_H204708"
        SQLstr = SQLstr & ",tb1.H204709 as tb1_H204709"
        SQLstr = SQLstr & ",tb1.H204710 as tb1_H204710"
        SQLstr = SQLstr & ",tb1.H204711 as tb1_H204711"
        SQLstr = SQLstr & ",tb1.H204712 as tb1_H204712"
        SQLstr = SQLstr & ",tb1.H204713 as tb1_H204713"
        SQLstr = SQLstr & ",tb1.H204714 as tb1_H204714"
        SQLstr = SQLstr & ",tb1.H204715 as tb1_H204715"
        ' H2048 and H2049 are the other two groups read back and rewritten with their own values.
        SQLstr = SQLstr & ",tb1.H204801 as tb1_H204801"
        SQLstr = SQLstr & ",tb1.H204802 as tb1_H204802"
        SQLstr = SQLstr & ",tb1.H204803 as tb1_H204803"
        SQLstr = SQLstr & ",tb1.H204804 as tb1_H204804"
        SQLstr = SQLstr & ",tb1.H204805 as tb1_H204805"
        SQLstr = SQLstr & ",tb1.H204806 as tb1_H204806"
        SQLstr = SQLstr & ",tb1.H204807 as tb1_H204807"
        SQLstr = SQLstr & ",tb1.H204808 as tb1_H204808"
        SQLstr = SQLstr & ",tb1.H204809 as tb1_H204809"
        SQLstr = SQLstr & ",tb1.H204810 as tb1_H204810"
        SQLstr = SQLstr & ",tb1.H204811 as tb1_H204811"
        SQLstr = SQLstr & ",tb1.H204812 as tb1_H204812"
        SQLstr = SQLstr & ",tb1.H204813 as tb1_H204813"
        SQLstr = SQLstr & ",tb1.H204814 as tb1_H204814"
        SQLstr = SQLstr & ",tb1.H204815 as tb1_H204815"
        ' H2049 is the last group selected, and the FROM clause follows its 15th column.
        SQLstr = SQLstr & ",tb1.H204901 as tb1_H204901"
        SQLstr = SQLstr & ",tb1.H204902 as tb1_H204902"
        SQLstr = SQLstr & ",tb1.H204903 as tb1_H204903"
        SQLstr = SQLstr & ",tb1.H204904 as tb1_H204904"
        SQLstr = SQLstr & ",tb1.H204905 as tb1_H204905"
        SQLstr = SQLstr & ",tb1.H204906 as tb1_H204906"
        SQLstr = SQLstr & ",tb1.H204907 as tb1_H204907"
        SQLstr = SQLstr & ",tb1.H204908 as tb1_H204908"
        SQLstr = SQLstr & ",tb1.H204909 as tb1_H204909"
        SQLstr = SQLstr & ",tb1.H204910 as tb1_H204910"
        SQLstr = SQLstr & ",tb1.H204911 as tb1_H204911"
        SQLstr = SQLstr & ",tb1.H204912 as tb1_H204912"
        SQLstr = SQLstr & ",tb1.H204913 as tb1_H204913"
        SQLstr = SQLstr & ",tb1.H204914 as tb1_H204914"
        SQLstr = SQLstr & ",tb1.H204915 as tb1_H204915"
        ' Only PKSEQ, NENDO, TCD, HCD, DIV and the H2044, H2048 and H2049 groups are read back
        ' below. The other selected columns are overwritten with fixed values.
        SQLstr = SQLstr & " from HENY08003 as tb1"
        ' Category selects the rows. With 0, only the row for InsurerNumber is taken. With 1,
        ' every insurer whose SEL in 保険者マスタ is 1 for the same TCD and HCD is taken, whatever
        ' InsurerNumber holds. Any other value matches no rows, so nothing is updated and the
        ' method still returns True. The subquery must give at most one master row per TCD and
        ' HCD, or the database rejects the statement. A row with no master entry gives NULL, which
        ' is not 1, so that insurer is skipped.
        SQLstr = SQLstr & "  where tb1.NENDO =  '" & Replace(CStr(FiscalYear), "'", "''") & "' " & " and  tb1.TCD =  " & PrefectureNumber.ToString & "  and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & Category.ToString & " = 0) or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & Category.ToString & "= 1)) "
        ' Building the select does not touch the database, so only its execution and the loop sit
        ' inside the Try.
        Try
            ' The reader stays open while the per-row updates are run through
            ' _database.ExecuteSql.
            Rs = _database.ExecuteSql2(SQLstr)
            ' strUpd is declared once and is overwritten at the start of each pass.
            Dim strUpd As String
            ' When no row matches, the loop is skipped and the method still reports success.
            If Rs.HasRows = True Then
                ' This loops while Read returns True, so each selected row is handled exactly
                ' once, in reader order.
                Do Until Rs.Read <> True
                    ' The statement is rebuilt from scratch for every row, so no values carry over
                    ' from the previous row.
                    strUpd = "UPDATE HENY08003 SET "
                    ' NENDO, TCD, HCD and DIV are written back with their own values, so the row
                    ' keeps its fiscal year, prefecture, insurer and division. NENDO is quoted
                    ' with its quotes doubled. TCD, HCD and DIV go in unquoted and must be numeric
                    ' and non-NULL.
                    strUpd = strUpd & " NENDO =  '" & Replace(Rs.Item("tb1_NENDO").ToString, "'", "''") & "'"
                    ' The select filters on tb1.TCD = PrefectureNumber, so the TCD written back
                    ' always equals that prefecture number. With Category 0 the HCD likewise
                    ' equals InsurerNumber.
                    strUpd = strUpd & ",TCD =  " & Rs.Item("tb1_TCD")
                    strUpd = strUpd & ",HCD =  " & Rs.Item("tb1_HCD")
                    ' DIV is never filtered on, so every DIV row for a matched insurer and year is
                    ' reset.
                    strUpd = strUpd & ",DIV =  " & Rs.Item("tb1_DIV")
                    ' The H2001 to H2004 and H2040 columns are text code fields, and every one
                    ' becomes an empty string. That is 5 groups of 15 suffixes, 01 to 15, so 75
                    ' columns.
                    strUpd = strUpd & ",H200101 =  ''"
                    ' Each '' is an SQL empty text literal, so these columns end up holding an
                    ' empty string rather than NULL.
                    strUpd = strUpd & ",H200102 =  ''"
                    strUpd = strUpd & ",H200103 =  ''"
                    strUpd = strUpd & ",H200104 =  ''"
                    strUpd = strUpd & ",H200105 =  ''"
                    strUpd = strUpd & ",H200106 =  ''"
                    strUpd = strUpd & ",H200107 =  ''"
                    strUpd = strUpd & ",H200108 =  ''"
                    strUpd = strUpd & ",H200109 =  ''"
                    strUpd = strUpd & ",H200110 =  ''"
                    strUpd = strUpd & ",H200111 =  ''"
                    strUpd = strUpd & ",H200112 =  ''"
                    strUpd = strUpd & ",H200113 =  ''"
                    strUpd = strUpd & ",H200114 =  ''"
                    strUpd = strUpd & ",H200115 =  ''"
                    ' The H2002 block repeats the H2001 pattern column for column. Only the group
                    ' digits change from block to block.
                    strUpd = strUpd & ",H200201 =  ''"
                    strUpd = strUpd & ",H200202 =  ''"
                    strUpd = strUpd & ",H200203 =  ''"
                    strUpd = strUpd & ",H200204 =  ''"
                    strUpd = strUpd & ",H200205 =  ''"
                    strUpd = strUpd & ",H200206 =  ''"
                    strUpd = strUpd & ",H200207 =  ''"
                    strUpd = strUpd & ",H200208 =  ''"
                    strUpd = strUpd & ",H200209 =  ''"
                    strUpd = strUpd & ",H200210 =  ''"
                    strUpd = strUpd & ",H200211 =  ''"
                    strUpd = strUpd & ",H200212 =  ''"
                    strUpd = strUpd & ",H200213 =  ''"
                    strUpd = strUpd & ",H200214 =  ''"
                    strUpd = strUpd & ",H200215 =  ''"
                    strUpd = strUpd & ",H200301 =  ''"
                    strUpd = strUpd & ",H200302 =  ''"
                    strUpd = strUpd & ",H200303 =  ''"
                    strUpd = strUpd & ",H200304 =  ''"
                    strUpd = strUpd & ",H200305 =  ''"
                    strUpd = strUpd & ",H200306 =  ''"
                    strUpd = strUpd & ",H200307 =  ''"
                    strUpd = strUpd & ",H200308 =  ''"
                    strUpd = strUpd & ",H200309 =  ''"
                    strUpd = strUpd & ",H200310 =  ''"
                    strUpd = strUpd & ",H200311 =  ''"
                    strUpd = strUpd & ",H200312 =  ''"
                    strUpd = strUpd & ",H200313 =  ''"
                    strUpd = strUpd & ",H200314 =  ''"
                    strUpd = strUpd & ",H200315 =  ''"
                    strUpd = strUpd & ",H200401 =  ''"
                    strUpd = strUpd & ",H200402 =  ''"
                    strUpd = strUpd & ",H200403 =  ''"
                    strUpd = strUpd & ",H200404 =  ''"
                    strUpd = strUpd & ",H200405 =  ''"
                    strUpd = strUpd & ",H200406 =  ''"
                    strUpd = strUpd & ",H200407 =  ''"
                    strUpd = strUpd & ",H200408 =  ''"
                    strUpd = strUpd & ",H200409 =  ''"
                    strUpd = strUpd & ",H200410 =  ''"
                    strUpd = strUpd & ",H200411 =  ''"
                    strUpd = strUpd & ",H200412 =  ''"
                    strUpd = strUpd & ",H200413 =  ''"
                    strUpd = strUpd & ",H200414 =  ''"
                    strUpd = strUpd & ",H200415 =  ''"
                    ' H2040 is the last text group reset, and the numeric groups start after its
                    ' 15th column.
                    strUpd = strUpd & ",H204001 =  ''"
                    strUpd = strUpd & ",H204002 =  ''"
                    strUpd = strUpd & ",H204003 =  ''"
                    strUpd = strUpd & ",H204004 =  ''"
                    strUpd = strUpd & ",H204005 =  ''"
                    strUpd = strUpd & ",H204006 =  ''"
                    strUpd = strUpd & ",H204007 =  ''"
                    strUpd = strUpd & ",H204008 =  ''"
                    strUpd = strUpd & ",H204009 =  ''"
                    strUpd = strUpd & ",H204010 =  ''"
                    strUpd = strUpd & ",H204011 =  ''"
                    strUpd = strUpd & ",H204012 =  ''"
                    strUpd = strUpd & ",H204013 =  ''"
                    strUpd = strUpd & ",H204014 =  ''"
                    strUpd = strUpd & ",H204015 =  ''"
                    ' The H2041 to H2043 groups are numeric and are set to 0, not to an empty
                    ' string. That is 45 columns, 15 per group.
                    strUpd = strUpd & ",H204101 =  " & 0
                    ' Appending the Integer 0 with & turns it into the text 0, so each of these
                    ' clauses ends in an unquoted numeric literal.
                    strUpd = strUpd & ",H204102 =  " & 0
                    strUpd = strUpd & ",H204103 =  " & 0
                    strUpd = strUpd & ",H204104 =  " & 0
                    strUpd = strUpd & ",H204105 =  " & 0
                    strUpd = strUpd & ",H204106 =  " & 0
                    strUpd = strUpd & ",H204107 =  " & 0
                    strUpd = strUpd & ",H204108 =  " & 0
                    strUpd = strUpd & ",H204109 =  " & 0
                    strUpd = strUpd & ",H204110 =  " & 0
                    strUpd = strUpd & ",H204111 =  " & 0
                    strUpd = strUpd & ",H204112 =  " & 0
                    strUpd = strUpd & ",H204113 =  " & 0
                    strUpd = strUpd & ",H204114 =  " & 0
                    strUpd = strUpd & ",H204115 =  " & 0
                    ' H2042 group, zeroed exactly like H2041.
                    strUpd = strUpd & ",H204201 =  " & 0
                    strUpd = strUpd & ",H204202 =  " & 0
                    strUpd = strUpd & ",H204203 =  " & 0
                    strUpd = strUpd & ",H204204 =  " & 0
                    strUpd = strUpd & ",H204205 =  " & 0
                    strUpd = strUpd & ",H204206 =  " & 0
                    strUpd = strUpd & ",H204207 =  " & 0
                    strUpd = strUpd & ",H204208 =  " & 0
                    strUpd = strUpd & ",H204209 =  " & 0
                    strUpd = strUpd & ",H204210 =  " & 0
                    strUpd = strUpd & ",H204211 =  " & 0
                    strUpd = strUpd & ",H204212 =  " & 0
                    strUpd = strUpd & ",H204213 =  " & 0
                    strUpd = strUpd & ",H204214 =  " & 0
                    strUpd = strUpd & ",H204215 =  " & 0
                    ' H2043 group, the last zeroed group before the H2044 values that are kept.
                    strUpd = strUpd & ",H204301 =  " & 0
                    strUpd = strUpd & ",H204302 =  " & 0
                    strUpd = strUpd & ",H204303 =  " & 0
                    strUpd = strUpd & ",H204304 =  " & 0
                    strUpd = strUpd & ",H204305 =  " & 0
                    strUpd = strUpd & ",H204306 =  " & 0
                    strUpd = strUpd & ",H204307 =  " & 0
                    strUpd = strUpd & ",H204308 =  " & 0
                    strUpd = strUpd & ",H204309 =  " & 0
                    strUpd = strUpd & ",H204310 =  " & 0
                    strUpd = strUpd & ",H204311 =  " & 0
                    strUpd = strUpd & ",H204312 =  " & 0
                    strUpd = strUpd & ",H204313 =  " & 0
                    strUpd = strUpd & ",H204314 =  " & 0
                    strUpd = strUpd & ",H204315 =  " & 0
                    ' The H2044 group is written back with the value just read, so it keeps its
                    ' current amount. The value is placed unquoted, so the column must hold a
                    ' non-NULL number whose text form the database accepts as a numeric literal.
                    strUpd = strUpd & ",H204401 =  " & Rs.Item("tb1_H204401")
                    ' Rs.Item returns Object. With Option Strict Off, the & operator converts it
                    ' to text at run time, which is why no explicit conversion appears.
                    strUpd = strUpd & ",H204402 =  " & Rs.Item("tb1_H204402")
                    strUpd = strUpd & ",H204403 =  " & Rs.Item("tb1_H204403")
                    strUpd = strUpd & ",H204404 =  " & Rs.Item("tb1_H204404")
                    strUpd = strUpd & ",H204405 =  " & Rs.Item("tb1_H204405")
                    strUpd = strUpd & ",H204406 =  " & Rs.Item("tb1_H204406")
                    strUpd = strUpd & ",H204407 =  " & Rs.Item("tb1_H204407")
                    strUpd = strUpd & ",H204408 =  " & Rs.Item("tb1_H204408")
                    strUpd = strUpd & ",H204409 =  " & Rs.Item("tb1_H204409")
                    strUpd = strUpd & ",H204410 =  " & Rs.Item("tb1_H204410")
                    strUpd = strUpd & ",H204411 =  " & Rs.Item("tb1_H204411")
                    strUpd = strUpd & ",H204412 =  " & Rs.Item("tb1_H204412")
                    strUpd = strUpd & ",H204413 =  " & Rs.Item("tb1_H204413")
                    strUpd = strUpd & ",H204414 =  " & Rs.Item("tb1_H204414")
                    strUpd = strUpd & ",H204415 =  " & Rs.Item("tb1_H204415")
                    ' The H2046 and H2047 groups are zeroed as well. Together with H2041 to H2043,
                    ' five groups of 15 are cleared and three groups of 15 are kept.
                    strUpd = strUpd & ",H204601 =  " & 0
                    strUpd = strUpd & ",H204602 =  " & 0
                    strUpd = strUpd & ",H204603 =  " & 0
                    strUpd = strUpd & ",H204604 =  " & 0
                    strUpd = strUpd & ",H204605 =  " & 0
                    strUpd = strUpd & ",H204606 =  " & 0
                    strUpd = strUpd & ",H204607 =  " & 0
                    strUpd = strUpd & ",H204608 =  " & 0
                    strUpd = strUpd & ",H204609 =  " & 0
                    strUpd = strUpd & ",H204610 =  " & 0
                    strUpd = strUpd & ",H204611 =  " & 0
                    strUpd = strUpd & ",H204612 =  " & 0
                    strUpd = strUpd & ",H204613 =  " & 0
                    strUpd = strUpd & ",H204614 =  " & 0
                    strUpd = strUpd & ",H204615 =  " & 0
                    ' H2047 group, zeroed right after H2046.
                    strUpd = strUpd & ",H204701 =  " & 0
                    strUpd = strUpd & ",H204702 =  " & 0
                    strUpd = strUpd & ",H204703 =  " & 0
                    strUpd = strUpd & ",H204704 =  " & 0
                    strUpd = strUpd & ",H204705 =  " & 0
                    strUpd = strUpd & ",H204706 =  " & 0
                    strUpd = strUpd & ",H204707 =  " & 0
                    strUpd = strUpd & ",H204708 =  " & 0
                    strUpd = strUpd & ",H204709 =  " & 0
                    strUpd = strUpd & ",H204710 =  " & 0
                    strUpd = strUpd & ",H204711 =  " & 0
                    strUpd = strUpd & ",H204712 =  " & 0
                    strUpd = strUpd & ",H204713 =  " & 0
                    strUpd = strUpd & ",H204714 =  " & 0
                    strUpd = strUpd & ",H204715 =  " & 0
                    ' The H2048 and H2049 groups are kept unchanged in the same way as H2044. The
                    ' same non-NULL numeric rule applies to all 30 columns.
                    strUpd = strUpd & ",H204801 =  " & Rs.Item("tb1_H204801")
                    ' The H2048 values are fetched by their tb1_ aliases. An alias missing from
                    ' the select makes Rs.Item throw, and the Catch rethrows that error with the
                    ' method-name prefix.
                    strUpd = strUpd & ",H204802 =  " & Rs.Item("tb1_H204802")
                    strUpd = strUpd & ",H204803 =  " & Rs.Item("tb1_H204803")
                    strUpd = strUpd & ",H204804 =  " & Rs.Item("tb1_H204804")
                    strUpd = strUpd & ",H204805 =  " & Rs.Item("tb1_H204805")
                    strUpd = strUpd & ",H204806 =  " & Rs.Item("tb1_H204806")
                    strUpd = strUpd & ",H204807 =  " & Rs.Item("tb1_H204807")
                    strUpd = strUpd & ",H204808 =  " & Rs.Item("tb1_H204808")
                    strUpd = strUpd & ",H204809 =  " & Rs.Item("tb1_H204809")
                    strUpd = strUpd & ",H204810 =  " & Rs.Item("tb1_H204810")
                    strUpd = strUpd & ",H204811 =  " & Rs.Item("tb1_H204811")
                    strUpd = strUpd & ",H204812 =  " & Rs.Item("tb1_H204812")
                    strUpd = strUpd & ",H204813 =  " & Rs.Item("tb1_H204813")
                    strUpd = strUpd & ",H204814 =  " & Rs.Item("tb1_H204814")
                    strUpd = strUpd & ",H204815 =  " & Rs.Item("tb1_H204815")
                    ' H2049 is the last group in the SET list, so the WHERE clause follows its
                    ' 15th column directly.
                    strUpd = strUpd & ",H204901 =  " & Rs.Item("tb1_H204901")
                    strUpd = strUpd & ",H204902 =  " & Rs.Item("tb1_H204902")
                    strUpd = strUpd & ",H204903 =  " & Rs.Item("tb1_H204903")
                    strUpd = strUpd & ",H204904 =  " & Rs.Item("tb1_H204904")
                    strUpd = strUpd & ",H204905 =  " & Rs.Item("tb1_H204905")
                    strUpd = strUpd & ",H204906 =  " & Rs.Item("tb1_H204906")
                    strUpd = strUpd & ",H204907 =  " & Rs.Item("tb1_H204907")
                    strUpd = strUpd & ",H204908 =  " & Rs.Item("tb1_H204908")
                    strUpd = strUpd & ",H204909 =  " & Rs.Item("tb1_H204909")
                    strUpd = strUpd & ",H204910 =  " & Rs.Item("tb1_H204910")
                    strUpd = strUpd & ",H204911 =  " & Rs.Item("tb1_H204911")
                    strUpd = strUpd & ",H204912 =  " & Rs.Item("tb1_H204912")
                    strUpd = strUpd & ",H204913 =  " & Rs.Item("tb1_H204913")
                    strUpd = strUpd & ",H204914 =  " & Rs.Item("tb1_H204914")
                    strUpd = strUpd & ",H204915 =  " & Rs.Item("tb1_H204915")
                    ' Each statement touches only the row read, matched by its PKSEQ. One UPDATE
                    ' is sent per row, and this method does not undo rows already updated when a
                    ' later row fails.
                    strUpd = strUpd & " where PKSEQ = " & Rs.Item("tb1_PKSEQ") & ";"
                    ' The UPDATE runs through _database.ExecuteSql while Rs is still open on the
                    ' select, so each statement changes a row the reader has already passed.
                    _database.ExecuteSql(strUpd)
                Loop
            End If
            ' This is reached only after the last UPDATE has run without an exception.
            H07更CL3 = True
        Catch ex As Exception
            ' The message is prefixed with the method name and the original exception is kept as
            ' the inner exception. A caller can therefore see which reset failed and what the
            ' database reported.
            Throw New Exception("H07更CL3 " & ex.Message, ex)
        Finally
            ' The reader is closed on both success and failure. An open reader would otherwise
            ' stay tied to its connection after an exception.
            If Rs IsNot Nothing Then
                Rs.Dispose()
            End If
            ' Clearing the local reference after Dispose leaves Rs as Nothing for the rest of the
            ' Finally block, which is the end of the method.
            Rs = Nothing
        End Try
    End Function

End Class
