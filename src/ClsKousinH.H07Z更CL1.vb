' Resets rows in HENY08003A for the fiscal year and prefecture held by the instance, either for
' one insurer or for every insurer whose master row has SEL = 1, depending on Category. A select
' fetches the matching rows, and each row is then read in turn and rewritten through its PKSEQ
' key. The rewrite blanks the H2001–H2004 and H2040 text groups, zeroes the H2041–H2043, H2046 and
' H2047 groups, and writes the H2044, H2048 and H2049 groups back with the values just read.
' FiscalYear, PrefectureNumber, InsurerNumber and _database must be set before the call. Option
' Strict Off lets reader values, which are typed Object, be joined straight into SQL text with the
' & operator.
Option Strict Off
Imports System
Imports System.Data.SqlClient
Imports System.Math
Imports System.Web

Partial Public Class ClsKousinH

    '   過去データを更新する(レセ電連番＝0)
    Public Function H07Z更CL1(ByVal Category As Integer) As Boolean

        ' Starts as Nothing so the Finally block can tell whether the select ever returned a
        ' reader before it tries to dispose it.
        Dim R1 As Odbc.OdbcDataReader = Nothing
        ' The result stays False unless the whole loop completes. Every failure leaves through the
        ' rethrow in the Catch block, so a caller sees either True or an exception.
        H07Z更CL1 = False
        Dim SQL As String = ""
        Dim SQLU As String = ""
        ' Each column gets a tb1_ alias, and the loop looks up reader values by these aliases. If
        ' a column is renamed here, the matching R1("tb1_...") lookup below must change with it,
        ' or the lookup fails at run time.
        SQL = "select "
        SQL += " tb1.PKSEQ as tb1_PKSEQ"
        SQL += ",tb1.NENDO as tb1_NENDO"
        SQL += ",tb1.TUKI as tb1_TUKI"
        SQL += ",tb1.TCD as tb1_TCD"
        SQL += ",tb1.HCD as tb1_HCD"
        SQL += ",tb1.DIV as tb1_DIV"
        SQL += ",tb1.H200101 as tb1_H200101"
        SQL += ",tb1.H200102 as tb1_H200102"
        SQL += ",tb1.H200103 as tb1_H200103"
        SQL += ",tb1.H200104 as tb1_H200104"
        SQL += ",tb1.H200105 as tb1_H200105"
        SQL += ",tb1.H200106 as tb1_H200106"
        SQL += ",tb1.H200107 as tb1_H200107"
        SQL += ",tb1.H200108 as tb1_H200108"
        SQL += ",tb1.H200109 as tb1_H200109"
        SQL += ",tb1.H200110 as tb1_H200110"
        SQL += ",tb1.H200111 as tb1_H200111"
        SQL += ",tb1.H200112 as tb1_H200112"
        SQL += ",tb1.H200113 as tb1_H200113"
        SQL += ",tb1.H200114 as tb1_H200114"
        SQL += ",tb1.H200115 as tb1_H200115"
        SQL += ",tb1.H200201 as tb1_H200201"
        SQL += ",tb1.H200202 as tb1_H200202"
        SQL += ",tb1.H200203 as tb1_H200203"
        SQL += ",tb1.H200204 as tb1_H200204"
        SQL += ",tb1.H200205 as tb1_H200205"
        SQL += ",tb1.H200206 as tb1_H200206"
        SQL += ",tb1.H200207 as tb1_H200207"
        SQL += ",tb1.H200208 as tb1_H200208"
        SQL += ",tb1.H200209 as tb1_H200209"
        SQL += ",tb1.H200210 as tb1_H200210"
        SQL += ",tb1.H200211 as tb1_H200211"
        SQL += ",tb1.H200212 as tb1_H200212"
        SQL += ",tb1.H200213 as tb1_H200213"
        SQL += ",tb1.H200214 as tb1_H200214"
        SQL += ",tb1.H200215 as tb1_H200215"
        SQL += ",tb1.H200301 as tb1_H200301"
        SQL += ",tb1.H200302 as tb1_H200302"
        SQL += ",tb1.H200303 as tb1_H200303"
        SQL += ",tb1.H200304 as tb1_H200304"
        SQL += ",tb1.H200305 as tb1_H200305"
        SQL += ",tb1.H200306 as tb1_H200306"
        SQL += ",tb1.H200307 as tb1_H200307"
        SQL += ",tb1.H200308 as tb1_H200308"
        SQL += ",tb1.H200309 as tb1_H200309"
        SQL += ",tb1.H200310 as tb1_H200310"
        SQL += ",tb1.H200311 as tb1_H200311"
        SQL += ",tb1.H200312 as tb1_H200312"
        SQL += ",tb1.H200313 as tb1_H200313"
        SQL += ",tb1.H200314 as tb1_H200314"
        SQL += ",tb1.H200315 as tb1_H200315"
        SQL += ",tb1.H200401 as tb1_H200401"
        SQL += ",tb1.H200402 as tb1_H200402"
        SQL += ",tb1.H200403 as tb1_H200403"
        SQL += ",tb1.H200404 as tb1_H200404"
        SQL += ",tb1.H200405 as tb1_H200405"
        SQL += ",tb1.H200406 as tb1_H200406"
        SQL += ",tb1.H200407 as tb1_H200407"
        SQL += ",tb1.H200408 as tb1_H200408"
        SQL += ",tb1.H200409 as tb1_H200409"
        SQL += ",tb1.H200410 as tb1_H200410"
        SQL += ",tb1.H200411 as tb1_H200411"
        SQL += ",tb1.H200412 as tb1_H200412"
        SQL += ",tb1.H200413 as tb1_H200413"
        SQL += ",tb1.H200414 as tb1_H200414"
        SQL += ",tb1.H200415 as tb1_H200415"
        SQL += ",tb1.H204001 as tb1_H204001"
        SQL += ",tb1.H204002 as tb1_H204002"
        SQL += ",tb1.H204003 as tb1_H204003"
        SQL += ",tb1.H204004 as tb1_H204004"
        SQL += ",tb1.H204005 as tb1_H204005"
        SQL += ",tb1.H204006 as tb1_H204006"
        SQL += ",tb1.H204007 as tb1_H204007"
        SQL += ",tb1.H204008 as tb1_H204008"
        SQL += ",tb1.H204009 as tb1_H204009"
        SQL += ",tb1.H204010 as tb1_H204010"
        SQL += ",tb1.H204011 as tb1_H204011"
        SQL += ",tb1.H204012 as tb1_H204012"
        SQL += ",tb1.H204013 as tb1_H204013"
        SQL += ",tb1.H204014 as tb1_H204014"
        SQL += ",tb1.H204015 as tb1_H204015"
        SQL += ",tb1.H204101 as tb1_H204101"
        SQL += ",tb1.H204102 as tb1_H204102"
        SQL += ",tb1.H204103 as tb1_H204103"
        SQL += ",tb1.H204104 as tb1_H204104"
        SQL += ",tb1.H204105 as tb1_H204105"
        SQL += ",tb1.H204106 as tb1_H204106"
        SQL += ",tb1.H204107 as tb1_H204107"
        SQL += ",tb1.H204108 as tb1_H204108"
        SQL += ",tb1.H204109 as tb1_H204109"
        SQL += ",tb1.H204110 as tb1_H204110"
        SQL += ",tb1.H204111 as tb1_H204111"
        SQL += ",tb1.H204112 as tb1_H204112"
        SQL += ",tb1.H204113 as tb1_H204113"
        SQL += ",tb1.H204114 as tb1_H204114"
        SQL += ",tb1.H204115 as tb1_H204115"
        SQL += ",tb1.H204201 as tb1_H204201"
        SQL += ",tb1.H204202 as tb1_H204202"
        SQL += ",tb1.H204203 as tb1_H204203"
        SQL += ",tb1.H204204 as tb1_H204204"
        SQL += ",tb1.H204205 as tb1_H204205"
        SQL += ",tb1.H204206 as tb1_H204206"
        SQL += ",tb1.H204207 as tb1_H204207"
        SQL += ",tb1.H204208 as tb1_H204208"
        SQL += ",tb1.H204209 as tb1_H204209"
        SQL += ",tb1.H204210 as tb1_H204210"
        SQL += ",tb1.H204211 as tb1_H204211"
        SQL += ",tb1.H204212 as tb1_H204212"
        SQL += ",tb1.H204213 as tb1_H204213"
        SQL += ",tb1.H204214 as tb1_H204214"
        SQL += ",tb1.H204215 as tb1_H204215"
        SQL += ",tb1.H204301 as tb1_H204301"
        SQL += ",tb1.H204302 as tb1_H204302"
        SQL += ",tb1.H204303 as tb1_H204303"
        SQL += ",tb1.H204304 as tb1_H204304"
        SQL += ",tb1.H204305 as tb1_H204305"
        SQL += ",tb1.H204306 as tb1_H204306"
        SQL += ",tb1.H204307 as tb1_H204307"
        SQL += ",tb1.H204308 as tb1_H204308"
        SQL += ",tb1.H204309 as tb1_H204309"
        SQL += ",tb1.H204310 as tb1_H204310"
        SQL += ",tb1.H204311 as tb1_H204311"
        SQL += ",tb1.H204312 as tb1_H204312"
        SQL += ",tb1.H204313 as tb1_H204313"
        SQL += ",tb1.H204314 as tb1_H204314"
        SQL += ",tb1.H204315 as tb1_H204315"
        SQL += ",tb1.H204401 as tb1_H204401"
        SQL += ",tb1.H204402 as tb1_H204402"
        SQL += ",tb1.H204403 as tb1_H204403"
        SQL += ",tb1.H204404 as tb1_H204404"
        SQL += ",tb1.H204405 as tb1_H204405"
        SQL += ",tb1.H204406 as tb1_H204406"
        SQL += ",tb1.H204407 as tb1_H204407"
        SQL += ",tb1.H204408 as tb1_H204408"
        SQL += ",tb1.H204409 as tb1_H204409"
        SQL += ",tb1.H204410 as tb1_H204410"
        SQL += ",tb1.H204411 as tb1_H204411"
        SQL += ",tb1.H204412 as tb1_H204412"
        SQL += ",tb1.H204413 as tb1_H204413"
        SQL += ",tb1.H204414 as tb1_H204414"
        SQL += ",tb1.H204415 as tb1_H204415"
        SQL += ",tb1.H204601 as tb1_H204601"
        SQL += ",tb1.H204602 as tb1_H204602"
        SQL += ",tb1.H204603 as tb1_H204603"
        SQL += ",tb1.H204604 as tb1_H204604"
        SQL += ",tb1.H204605 as tb1_H204605"
        SQL += ",tb1.H204606 as tb1_H204606"
        SQL += ",tb1.H204607 as tb1_H204607"
        SQL += ",tb1.H204608 as tb1_H204608"
        SQL += ",tb1.H204609 as tb1_H204609"
        SQL += ",tb1.H204610 as tb1_H204610"
        SQL += ",tb1.H204611 as tb1_H204611"
        SQL += ",tb1.H204612 as tb1_H204612"
        SQL += ",tb1.H204613 as tb1_H204613"
        SQL += ",tb1.H204614 as tb1_H204614"
        SQL += ",tb1.H204615 as tb1_H204615"
        SQL += ",tb1.H204701 as tb1_H204701"
        SQL += ",tb1.H204702 as tb1_H204702"
        SQL += ",tb1.H204703 as tb1_H204703"
        SQL += ",tb1.H204704 as tb1_H204704"
        SQL += ",tb1.H204705 as tb1_H204705"
        SQL += ",tb1.H204706 as tb1_H204706"
        SQL += ",tb1.H204707 as tb1_H204707"
        SQL += ",tb1.H204708 as tb1_H204708"
        SQL += ",tb1.H204709 as tb1_H204709"
        SQL += ",tb1.H204710 as tb1_H204710"
        SQL += ",tb1.H204711 as tb1_H204711"
        SQL += ",tb1.H204712 as tb1_H204712"
        SQL += ",tb1.H204713 as tb1_H204713"
        SQL += ",tb1.H204714 as tb1_H204714"
        SQL += ",tb1.H204715 as tb1_H204715"
        SQL += ",tb1.H204801 as tb1_H204801"
        SQL += ",tb1.H204802 as tb1_H204802"
        SQL += ",tb1.H204803 as tb1_H204803"
        SQL += ",tb1.H204804 as tb1_H204804"
        SQL += ",tb1.H204805 as tb1_H204805"
        SQL += ",tb1.H204806 as tb1_H204806"
        SQL += ",tb1.H204807 as tb1_H204807"
        SQL += ",tb1.H204808 as tb1_H204808"
        SQL += ",tb1.H204809 as tb1_H204809"
        SQL += ",tb1.H204810 as tb1_H204810"
        SQL += ",tb1.H204811 as tb1_H204811"
        SQL += ",tb1.H204812 as tb1_H204812"
        SQL += ",tb1.H204813 as tb1_H204813"
        SQL += ",tb1.H204814 as tb1_H204814"
        SQL += ",tb1.H204815 as tb1_H204815"
        SQL += ",tb1.H204901 as tb1_H204901"
        SQL += ",tb1.H204902 as tb1_H204902"
        SQL += ",tb1.H204903 as tb1_H204903"
        SQL += ",tb1.H204904 as tb1_H204904"
        SQL += ",tb1.H204905 as tb1_H204905"
        SQL += ",tb1.H204906 as tb1_H204906"
        SQL += ",tb1.H204907 as tb1_H204907"
        SQL += ",tb1.H204908 as tb1_H204908"
        SQL += ",tb1.H204909 as tb1_H204909"
        SQL += ",tb1.H204910 as tb1_H204910"
        SQL += ",tb1.H204911 as tb1_H204911"
        SQL += ",tb1.H204912 as tb1_H204912"
        SQL += ",tb1.H204913 as tb1_H204913"
        SQL += ",tb1.H204914 as tb1_H204914"
        SQL += ",tb1.H204915 as tb1_H204915"
        SQL += " from HENY08003A as tb1"
        ' NENDO is compared as a quoted string. Any single quote in FiscalYear is doubled first,
        ' so a value like 20'1 becomes '20''1' and stays inside the literal.
        SQL += "  where tb1.NENDO =  '" & Replace(CStr(FiscalYear), "'", "''") & "' "
        ' TCD is compared as a bare number, so PrefectureNumber must format as a plain numeric
        ' literal. Without quotes, a non-numeric value would break the statement.
        SQL += " and  tb1.TCD =  " & PrefectureNumber.ToString & " "
        ' Category switches between two branches that are pasted in as constants. With Category =
        ' 0, the test becomes "HCD = InsurerNumber and 0 = 0", so only the current insurer
        ' matches. With Category = 1, the first branch is "and 1 = 0" (false), and a row matches
        ' when the insurer master has SEL = 1 for that TCD and HCD. Any other value makes both
        ' branches false, so no rows are touched and the function still returns True. The subquery
        ' must find at most one master row per TCD/HCD pair, or the database rejects the scalar
        ' comparison.
        SQL += " and  ((tb1.HCD =  " & InsurerNumber.ToString & " and   " & Category.ToString & " = 0) or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & Category.ToString & "= 1)) "

        ' The select, the read loop and every update share one Try. The first failing statement
        ' stops all remaining rows, and updates already sent are not undone here.
        Try
            '------------------------------------------------------------------------------------------------------------------------------------------------------
            '開発環境固有のコードを記述（Start）
            '------------------------------------------------------------------------------------------------------------------------------------------------------
            R1 = _database.ExecuteSql2(SQL)
            '------------------------------------------------------------------------------------------------------------------------------------------------------
            '開発環境固有のコードを記述（End）
            '------------------------------------------------------------------------------------------------------------------------------------------------------
            If R1.HasRows = True Then
                ' Rows are processed one at a time. Each UPDATE is issued while R1 is still open
                ' on the current row, so _database must allow a command to run while this reader
                ' is active.
                Do While R1.Read
                    '更新
                    SQLU = "UPDATE HENY08003A SET "
                    ' NENDO, TCD, HCD and DIV are written back with the values just read, so the
                    ' row keeps its identity. NENDO is re-quoted with the same quote doubling used
                    ' in the select.
                    SQLU += " NENDO =  '" & Replace(R1("tb1_NENDO").ToString(), "'", "''") & "'"
                    ' TCD, HCD and DIV are joined unquoted, as they were read, so the SQL text
                    ' depends on how each reader value converts to a string.
                    SQLU += ",TCD =  " & R1("tb1_TCD")
                    SQLU += ",HCD =  " & R1("tb1_HCD")
                    SQLU += ",DIV =  " & R1("tb1_DIV")
                    ' The H2001 to H2004 groups, 15 columns each, are set to the empty string
                    ' rather than NULL.
                    SQLU += ",H200101 =  ''"
                    SQLU += ",H200102 =  ''"
                    SQLU += ",H200103 =  ''"
                    SQLU += ",H200104 =  ''"
                    SQLU += ",H200105 =  ''"
                    SQLU += ",H200106 =  ''"
                    SQLU += ",H200107 =  ''"
                    SQLU += ",H200108 =  ''"
                    SQLU += ",H200109 =  ''"
                    SQLU += ",H200110 =  ''"
                    SQLU += ",H200111 =  ''"
                    SQLU += ",H200112 =  ''"
                    SQLU += ",H200113 =  ''"
                    SQLU += ",H200114 =  ''"
                    SQLU += ",H200115 =  ''"
                    SQLU += ",H200201 =  ''"
                    SQLU += ",H200202 =  ''"
                    SQLU += ",H200203 =  ''"
                    SQLU += ",H200204 =  ''"
                    SQLU += ",H200205 =  ''"
                    SQLU += ",H200206 =  ''"
                    SQLU += ",H200207 =  ''"
                    SQLU += ",H200208 =  ''"
                    SQLU += ",H200209 =  ''"
                    SQLU += ",H200210 =  ''"
                    SQLU += ",H200211 =  ''"
                    SQLU += ",H200212 =  ''"
                    SQLU += ",H200213 =  ''"
                    SQLU += ",H200214 =  ''"
                    SQLU += ",H200215 =  ''"
                    SQLU += ",H200301 =  ''"
                    SQLU += ",H200302 =  ''"
                    SQLU += ",H200303 =  ''"
                    SQLU += ",H200304 =  ''"
                    SQLU += ",H200305 =  ''"
                    SQLU += ",H200306 =  ''"
                    SQLU += ",H200307 =  ''"
                    SQLU += ",H200308 =  ''"
                    SQLU += ",H200309 =  ''"
                    SQLU += ",H200310 =  ''"
                    SQLU += ",H200311 =  ''"
                    SQLU += ",H200312 =  ''"
                    SQLU += ",H200313 =  ''"
                    SQLU += ",H200314 =  ''"
                    SQLU += ",H200315 =  ''"
                    SQLU += ",H200401 =  ''"
                    SQLU += ",H200402 =  ''"
                    SQLU += ",H200403 =  ''"
                    SQLU += ",H200404 =  ''"
                    SQLU += ",H200405 =  ''"
                    SQLU += ",H200406 =  ''"
                    SQLU += ",H200407 =  ''"
                    SQLU += ",H200408 =  ''"
                    SQLU += ",H200409 =  ''"
                    SQLU += ",H200410 =  ''"
                    SQLU += ",H200411 =  ''"
                    SQLU += ",H200412 =  ''"
                    SQLU += ",H200413 =  ''"
                    SQLU += ",H200414 =  ''"
                    SQLU += ",H200415 =  ''"
                    ' The H2040 group is cleared to the empty string in the same way, which ends
                    ' the text columns of the update.
                    SQLU += ",H204001 =  ''"
                    SQLU += ",H204002 =  ''"
                    SQLU += ",H204003 =  ''"
                    SQLU += ",H204004 =  ''"
                    SQLU += ",H204005 =  ''"
                    SQLU += ",H204006 =  ''"
                    SQLU += ",H204007 =  ''"
                    SQLU += ",H204008 =  ''"
                    SQLU += ",H204009 =  ''"
                    SQLU += ",H204010 =  ''"
                    SQLU += ",H204011 =  ''"
                    SQLU += ",H204012 =  ''"
                    SQLU += ",H204013 =  ''"
                    SQLU += ",H204014 =  ''"
                    SQLU += ",H204015 =  ''"
                    ' Starting here, the H2041, H2042 and H2043 groups are set to the numeric
                    ' literal 0. The & turns the integer 0 into the text "0" inside the statement.
                    SQLU += ",H204101 =  " & 0
                    SQLU += ",H204102 =  " & 0
                    SQLU += ",H204103 =  " & 0
                    SQLU += ",H204104 =  " & 0
                    SQLU += ",H204105 =  " & 0
                    SQLU += ",H204106 =  " & 0
                    SQLU += ",H204107 =  " & 0
                    SQLU += ",H204108 =  " & 0
                    SQLU += ",H204109 =  " & 0
                    SQLU += ",H204110 =  " & 0
                    SQLU += ",H204111 =  " & 0
                    SQLU += ",H204112 =  " & 0
                    SQLU += ",H204113 =  " & 0
                    SQLU += ",H204114 =  " & 0
                    SQLU += ",H204115 =  " & 0
                    SQLU += ",H204201 =  " & 0
                    SQLU += ",H204202 =  " & 0
                    SQLU += ",H204203 =  " & 0
                    SQLU += ",H204204 =  " & 0
                    SQLU += ",H204205 =  " & 0
                    SQLU += ",H204206 =  " & 0
                    SQLU += ",H204207 =  " & 0
                    SQLU += ",H204208 =  " & 0
                    SQLU += ",H204209 =  " & 0
                    SQLU += ",H204210 =  " & 0
                    SQLU += ",H204211 =  " & 0
                    SQLU += ",H204212 =  " & 0
                    SQLU += ",H204213 =  " & 0
                    SQLU += ",H204214 =  " & 0
                    SQLU += ",H204215 =  " & 0
                    SQLU += ",H204301 =  " & 0
                    SQLU += ",H204302 =  " & 0
                    SQLU += ",H204303 =  " & 0
                    SQLU += ",H204304 =  " & 0
                    SQLU += ",H204305 =  " & 0
                    SQLU += ",H204306 =  " & 0
                    SQLU += ",H204307 =  " & 0
                    SQLU += ",H204308 =  " & 0
                    SQLU += ",H204309 =  " & 0
                    SQLU += ",H204310 =  " & 0
                    SQLU += ",H204311 =  " & 0
                    SQLU += ",H204312 =  " & 0
                    SQLU += ",H204313 =  " & 0
                    SQLU += ",H204314 =  " & 0
                    SQLU += ",H204315 =  " & 0
                    ' The H2044 group is not cleared. Each column is rewritten with its current
                    ' value from the reader, so this group comes out of the update unchanged.
                    SQLU += ",H204401 =  " & R1("tb1_H204401")
                    SQLU += ",H204402 =  " & R1("tb1_H204402")
                    SQLU += ",H204403 =  " & R1("tb1_H204403")
                    SQLU += ",H204404 =  " & R1("tb1_H204404")
                    SQLU += ",H204405 =  " & R1("tb1_H204405")
                    SQLU += ",H204406 =  " & R1("tb1_H204406")
                    SQLU += ",H204407 =  " & R1("tb1_H204407")
                    SQLU += ",H204408 =  " & R1("tb1_H204408")
                    SQLU += ",H204409 =  " & R1("tb1_H204409")
                    SQLU += ",H204410 =  " & R1("tb1_H204410")
                    SQLU += ",H204411 =  " & R1("tb1_H204411")
                    SQLU += ",H204412 =  " & R1("tb1_H204412")
                    SQLU += ",H204413 =  " & R1("tb1_H204413")
                    SQLU += ",H204414 =  " & R1("tb1_H204414")
                    SQLU += ",H204415 =  " & R1("tb1_H204415")
                    ' The H2046 and H2047 groups are zeroed like the H2041–H2043 groups. The H2045
                    ' group is never named in this statement, so the database leaves it as it is.
                    SQLU += ",H204601 =  " & 0
                    SQLU += ",H204602 =  " & 0
                    SQLU += ",H204603 =  " & 0
                    SQLU += ",H204604 =  " & 0
                    SQLU += ",H204605 =  " & 0
                    SQLU += ",H204606 =  " & 0
                    SQLU += ",H204607 =  " & 0
                    SQLU += ",H204608 =  " & 0
                    SQLU += ",H204609 =  " & 0
                    SQLU += ",H204610 =  " & 0
                    SQLU += ",H204611 =  " & 0
                    SQLU += ",H204612 =  " & 0
                    SQLU += ",H204613 =  " & 0
                    SQLU += ",H204614 =  " & 0
                    SQLU += ",H204615 =  " & 0
                    SQLU += ",H204701 =  " & 0
                    SQLU += ",H204702 =  " & 0
                    SQLU += ",H204703 =  " & 0
                    SQLU += ",H204704 =  " & 0
                    SQLU += ",H204705 =  " & 0
                    SQLU += ",H204706 =  " & 0
                    SQLU += ",H204707 =  " & 0
                    SQLU += ",H204708 =  " & 0
                    SQLU += ",H204709 =  " & 0
                    SQLU += ",H204710 =  " & 0
                    SQLU += ",H204711 =  " & 0
                    SQLU += ",H204712 =  " & 0
                    SQLU += ",H204713 =  " & 0
                    SQLU += ",H204714 =  " & 0
                    SQLU += ",H204715 =  " & 0
                    ' The H2048 and H2049 groups keep their values, copied from the reader in the
                    ' same way as the H2044 group.
                    SQLU += ",H204801 =  " & R1("tb1_H204801")
                    SQLU += ",H204802 =  " & R1("tb1_H204802")
                    SQLU += ",H204803 =  " & R1("tb1_H204803")
                    SQLU += ",H204804 =  " & R1("tb1_H204804")
                    SQLU += ",H204805 =  " & R1("tb1_H204805")
                    SQLU += ",H204806 =  " & R1("tb1_H204806")
                    SQLU += ",H204807 =  " & R1("tb1_H204807")
                    SQLU += ",H204808 =  " & R1("tb1_H204808")
                    SQLU += ",H204809 =  " & R1("tb1_H204809")
                    SQLU += ",H204810 =  " & R1("tb1_H204810")
                    SQLU += ",H204811 =  " & R1("tb1_H204811")
                    SQLU += ",H204812 =  " & R1("tb1_H204812")
                    SQLU += ",H204813 =  " & R1("tb1_H204813")
                    SQLU += ",H204814 =  " & R1("tb1_H204814")
                    SQLU += ",H204815 =  " & R1("tb1_H204815")
                    SQLU += ",H204901 =  " & R1("tb1_H204901")
                    SQLU += ",H204902 =  " & R1("tb1_H204902")
                    SQLU += ",H204903 =  " & R1("tb1_H204903")
                    SQLU += ",H204904 =  " & R1("tb1_H204904")
                    SQLU += ",H204905 =  " & R1("tb1_H204905")
                    SQLU += ",H204906 =  " & R1("tb1_H204906")
                    SQLU += ",H204907 =  " & R1("tb1_H204907")
                    SQLU += ",H204908 =  " & R1("tb1_H204908")
                    SQLU += ",H204909 =  " & R1("tb1_H204909")
                    SQLU += ",H204910 =  " & R1("tb1_H204910")
                    SQLU += ",H204911 =  " & R1("tb1_H204911")
                    SQLU += ",H204912 =  " & R1("tb1_H204912")
                    SQLU += ",H204913 =  " & R1("tb1_H204913")
                    SQLU += ",H204914 =  " & R1("tb1_H204914")
                    SQLU += ",H204915 =  " & R1("tb1_H204915")

                    ' PKSEQ from the current reader row picks exactly the record that was read.
                    ' Without this WHERE clause, each pass would overwrite every row in the table
                    ' with this row's kept values.
                    SQLU += " where PKSEQ = " & R1("tb1_PKSEQ") & ";"
                    ' The update runs once per row read. Its result is not checked here, so only
                    ' an exception from _database stops the loop.
                    _database.ExecuteSql(SQLU)

                Loop
            End If
            ' This point is reached both when the select found no rows, which skips the loop, and
            ' when every row has been rewritten.
            H07Z更CL1 = True
        Catch ex As Exception
            ' The original exception is kept as the inner exception. Its message is prefixed with
            ' the method name, so a caller can tell which reset step failed.
            Throw New Exception("H07Z更CL1 " & ex.Message, ex)

        Finally
            ' Runs on both success and failure, so the reader is released even when an update
            ' throws in the middle of the loop.
            If R1 IsNot Nothing Then
                R1.Dispose()
            End If
        End Try
    End Function

End Class
