' Builds two batch steps for one fiscal year, prefecture and insurer selection, both run against
' the shared _database connection. J06004更21 empties the work table JISY07WK and refills it from
' JISY08F21E rows, folding in each row's partner row whose DIV is 18 higher. J06004更22 finds the
' DIV 3 rows of JISY07001 and resets their J2001xx–J2004xx and J2040xx columns to empty strings
' and their J2041xx, J2044xx and J2045xx columns to 0, one UPDATE per row keyed by PKSEQ. Both
' read FiscalYear, PrefectureNumber and InsurerNumber, and treat gikbn1 the same way. Option
' Strict Off lets the Object values from the reader be used directly in arithmetic.
Option Strict Off
Option Explicit On

Imports System.Data.Odbc
Imports System


Partial Public Class ClsKousinJ

    ''' <summary>
    ''' Returns True when the loop finishes, including when nothing matches; any failure inside the
    ''' Try comes back as an exception, not as False.
    ''' </summary>
    Function J06004更21(ByVal gikbn1 As Integer) As Boolean
        Dim sql As String
        Dim reader As OdbcDataReader = Nothing
        '高額該当者
        Call _database.ExecuteSql("Delete From JISY07WK")

        ' Each column is aliased with a tb1_ prefix, and the insert loop reads the values back by
        ' those aliases.
        sql = "select "
        sql &= " tb1.NENDO as tb1_NENDO"
        sql &= ",tb1.TUKI as tb1_TUKI"
        sql &= ",tb1.TCD as tb1_TCD"
        sql &= ",tb1.HCD as tb1_HCD"
        sql &= ",tb1.DIV as tb1_DIV"
        sql &= ",tb1.CHKKEY as tb1_CHKKEY"
        sql &= ",tb1.J0001 as tb1_J0001"
        sql &= ",tb1.J0002 as tb1_J0002"
        sql &= ",tb1.J0003 as tb1_J0003"
        sql &= ",tb1.J0004 as tb1_J0004"
        sql &= ",tb1.J0010 as tb1_J0010"
        sql &= ",tb1.J0011 as tb1_J0011"
        sql &= ",tb1.J0014 as tb1_J0014"
        sql &= ",tb1.J0017 as tb1_J0017"

        sql &= " from JISY08F21E as tb1"
        ' NENDO is compared as a quoted string, while TCD and HCD are compared as bare numbers.
        sql &= "  where tb1.NENDO =  '" & FiscalYear & "'"
        sql &= "  and  tb1.TCD =  " & PrefectureNumber.ToString
        ' gikbn1 is written into the SQL as a literal, so the database chooses the branch: 0 keeps
        ' only the configured insurer's HCD, and 1 keeps every HCD whose 保険者マスタ row for the same
        ' TCD/HCD has SEL = 1. With any other value neither branch holds and no rows come back.
        sql &= "  and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0)"
        sql &= " or ( (select SEL from 保険者マスタ where "
        sql &= " TCD = tb1.TCD"
        sql &= "  and"
        sql &= "  HCD = tb1.HCD"
        sql &= ")"
        sql &= "  = 1"
        sql &= "  and   "
        sql &= gikbn1.ToString
        sql &= "= 1))"
        sql &= "  and  tb1.J0010<>''"
        ' The leading zeros are numeric literals, so this is HCD 1 through 299; likewise DIV 1
        ' through 18 on the next line.
        sql &= "  and  tb1.HCD between 001 and 299"
        sql &= "  and  tb1.DIV between 01 and 18"
        sql &= "  and  (tb1.J0011<>0"
        ' A row qualifies if its own J0011 is nonzero or its partner row (same NENDO/TCD/HCD, DIV
        ' + 18, e.g. DIV 5 pairs with DIV 23) has a nonzero J0011. If no partner row exists the
        ' subquery gives NULL, the comparison is not true, and only the row's own J0011 counts.
        sql &= "  or  ( (select J0011 from JISY08F21E where  NENDO = tb1.NENDO  and  TCD = tb1.TCD  and  HCD = tb1.HCD  and  DIV = tb1.DIV+18) <>0)) "


        ' Only the select and the insert loop are inside the Try, so only their errors get the
        ' method-name prefix.
        Try

            reader = _database.ExecuteSql2(sql)
            ' An empty result skips the loop, leaving JISY07WK empty after the earlier delete.
            If reader.HasRows = True Then
                While reader.Read = True

                    ' Fifteen target columns line up by position with the fifteen values appended
                    ' below: the first ten are copied as is, then J0010 goes to J0040, the
                    ' combined amount to J0041, J0017 to J0044, and J0042 and J0045 get 0.
                    sql = "insert into JISY07WK("
                    sql &= "  NENDO"
                    sql &= " ,TUKI"
                    sql &= " ,TCD"
                    sql &= " ,HCD"
                    sql &= " ,DIV"
                    sql &= " ,CHKKEY"
                    sql &= " ,J0001"
                    sql &= " ,J0002"
                    sql &= " ,J0003"
                    sql &= " ,J0004"
                    sql &= " ,J0040"
                    sql &= " ,J0041"
                    sql &= " ,J0042"
                    sql &= " ,J0044"
                    sql &= " ,J0045"
                    sql &= ")"
                    sql &= " values("

                    sql &= " " & SqlQuote(reader("tb1_NENDO"))
                    ' A NULL TUKI is written as the literal null rather than passed to SqlQuote.
                    sql &= "," & IIf(IsDBNull(reader("tb1_TUKI")) = True, "null", SqlQuote(reader("tb1_TUKI")))

                    ' TCD, HCD and DIV are inserted unquoted, matching how they are compared as
                    ' numbers in the select.
                    sql &= "," & reader("tb1_TCD").ToString
                    sql &= "," & reader("tb1_HCD").ToString
                    sql &= "," & reader("tb1_DIV").ToString
                    sql &= "," & SqlQuote(reader("tb1_CHKKEY"))
                    sql &= "," & SqlQuote(reader("tb1_J0001"))
                    sql &= "," & SqlQuote(reader("tb1_J0002"))
                    sql &= "," & SqlQuote(reader("tb1_J0003"))
                    sql &= "," & SqlQuote(reader("tb1_J0004"))

                    sql &= "," & SqlQuote(reader("tb1_J0010"))

                    ' The amount is this row's J0011 − J0014 plus the expression J0011-J0014 that
                    ' Refer2 reads from the partner row. In the condition, + binds tighter than &,
                    ' so reader("tb1_DIV") + 18 is added first (DIV 5 gives "DIV = 23"). For
                    ' example, 1000 − 200 plus a partner 500 − 100 gives 1200.
                    sql &= "," & (reader("tb1_J0011") - reader("tb1_J0014") + Refer2("JISY08F21E", "J0011-J0014", "NENDO = " & SqlQuote(reader("tb1_NENDO")) & " And " & "TCD" & " = " & reader("tb1_TCD") & " And " & "HCD" & " = " & reader("tb1_HCD") & " And " & "DIV" & " = " & reader("tb1_DIV") + 18, "")).ToString
                    sql &= ",0"
                    sql &= "," & reader("tb1_J0017").ToString
                    sql &= ",0"
                    sql &= ");"


                    ' Issued while reader is still open and reading, so the connection behind
                    ' _database must allow a command during an open reader.
                    Call _database.ExecuteSql(sql)

                End While

            End If

            ' Setting the function name as a variable sets the return value, and it is reached
            ' only after every row has been inserted.
            J06004更21 = True
        Catch ex As Exception
            ' The original exception is kept as InnerException, and its message is prefixed so the
            ' failing step can be identified.
            Throw New Exception("J06004更21 " + ex.Message, ex)
        Finally
            ' reader is still Nothing if ExecuteSql2 threw, so the check avoids a
            ' NullReferenceException; disposing in Finally releases the reader on both success and
            ' failure.
            If Not reader Is Nothing Then
                reader.Dispose()
            End If
        End Try

    End Function

    ''' <summary>
    ''' Uses the same result convention as J06004更21: True on completion, and an exception with the
    ''' method name prefixed on failure. Unlike J06004更21, it clears no table first.
    ''' </summary>
    Function J06004更22(ByVal gikbn1 As Integer) As Boolean
        Dim sql As String
        Dim reader As OdbcDataReader = Nothing

        '該当なしの場合
        sql = "select "
        ' PKSEQ is the value the update loop uses to target each row; the other selected columns
        ' are read but not referenced afterwards.
        sql &= " tb1.PKSEQ as tb1_PKSEQ"
        sql &= ",tb1.NENDO as tb1_NENDO"
        sql &= ",tb1.TUKI as tb1_TUKI"
        sql &= ",tb1.TCD as tb1_TCD"
        sql &= ",tb1.HCD as tb1_HCD"
        sql &= ",tb1.DIV as tb1_DIV"
        sql &= ",tb1.CHKKEY as tb1_CHKKEY"
        sql &= ",tb1.J200101 as tb1_J200101"
        sql &= ",tb1.J200102 as tb1_J200102"
        sql &= ",tb1.J200103 as tb1_J200103"
        sql &= ",tb1.J200104 as tb1_J200104"
        sql &= ",tb1.J200105 as tb1_J200105"
        sql &= ",tb1.J200106 as tb1_J200106"
        sql &= ",tb1.J200107 as tb1_J200107"
        sql &= ",tb1.J200108 as tb1_J200108"
        sql &= ",tb1.J200109 as tb1_J200109"
        sql &= ",tb1.J200110 as tb1_J200110"
        sql &= ",tb1.J200111 as tb1_J200111"
        sql &= ",tb1.J200112 as tb1_J200112"
        sql &= ",tb1.J200113 as tb1_J200113"
        sql &= ",tb1.J200114 as tb1_J200114"
        sql &= ",tb1.J200115 as tb1_J200115"
        sql &= ",tb1.J200201 as tb1_J200201"
        sql &= ",tb1.J200202 as tb1_J200202"
        sql &= ",tb1.J200203 as tb1_J200203"
        sql &= ",tb1.J200204 as tb1_J200204"
        sql &= ",tb1.J200205 as tb1_J200205"
        sql &= ",tb1.J200206 as tb1_J200206"
        sql &= ",tb1.J200207 as tb1_J200207"
        sql &= ",tb1.J200208 as tb1_J200208"
        sql &= ",tb1.J200209 as tb1_J200209"
        sql &= ",tb1.J200210 as tb1_J200210"
        sql &= ",tb1.J200211 as tb1_J200211"
        sql &= ",tb1.J200212 as tb1_J200212"
        sql &= ",tb1.J200213 as tb1_J200213"
        sql &= ",tb1.J200214 as tb1_J200214"
        sql &= ",tb1.J200215 as tb1_J200215"
        sql &= ",tb1.J200301 as tb1_J200301"
        sql &= ",tb1.J200302 as tb1_J200302"
        sql &= ",tb1.J200303 as tb1_J200303"
        sql &= ",tb1.J200304 as tb1_J200304"
        sql &= ",tb1.J200305 as tb1_J200305"
        sql &= ",tb1.J200306 as tb1_J200306"
        sql &= ",tb1.J200307 as tb1_J200307"
        sql &= ",tb1.J200308 as tb1_J200308"
        sql &= ",tb1.J200309 as tb1_J200309"
        sql &= ",tb1.J200310 as tb1_J200310"
        sql &= ",tb1.J200311 as tb1_J200311"
        sql &= ",tb1.J200312 as tb1_J200312"
        sql &= ",tb1.J200313 as tb1_J200313"
        sql &= ",tb1.J200314 as tb1_J200314"
        sql &= ",tb1.J200315 as tb1_J200315"
        sql &= ",tb1.J200401 as tb1_J200401"
        sql &= ",tb1.J200402 as tb1_J200402"
        sql &= ",tb1.J200403 as tb1_J200403"
        sql &= ",tb1.J200404 as tb1_J200404"
        sql &= ",tb1.J200405 as tb1_J200405"
        sql &= ",tb1.J200406 as tb1_J200406"
        sql &= ",tb1.J200407 as tb1_J200407"
        sql &= ",tb1.J200408 as tb1_J200408"
        sql &= ",tb1.J200409 as tb1_J200409"
        sql &= ",tb1.J200410 as tb1_J200410"
        sql &= ",tb1.J200411 as tb1_J200411"
        sql &= ",tb1.J200412 as tb1_J200412"
        sql &= ",tb1.J200413 as tb1_J200413"
        sql &= ",tb1.J200414 as tb1_J200414"
        sql &= ",tb1.J200415 as tb1_J200415"


        sql &= ",tb1.J204001 as tb1_J204001"
        sql &= ",tb1.J204002 as tb1_J204002"
        sql &= ",tb1.J204003 as tb1_J204003"
        sql &= ",tb1.J204004 as tb1_J204004"
        sql &= ",tb1.J204005 as tb1_J204005"
        sql &= ",tb1.J204006 as tb1_J204006"
        sql &= ",tb1.J204007 as tb1_J204007"
        sql &= ",tb1.J204008 as tb1_J204008"
        sql &= ",tb1.J204009 as tb1_J204009"
        sql &= ",tb1.J204010 as tb1_J204010"
        sql &= ",tb1.J204011 as tb1_J204011"
        sql &= ",tb1.J204012 as tb1_J204012"
        sql &= ",tb1.J204013 as tb1_J204013"
        sql &= ",tb1.J204014 as tb1_J204014"
        sql &= ",tb1.J204015 as tb1_J204015"

        sql &= ",tb1.J204101 as tb1_J204101"
        sql &= ",tb1.J204102 as tb1_J204102"
        sql &= ",tb1.J204103 as tb1_J204103"
        sql &= ",tb1.J204104 as tb1_J204104"
        sql &= ",tb1.J204105 as tb1_J204105"
        sql &= ",tb1.J204106 as tb1_J204106"
        sql &= ",tb1.J204107 as tb1_J204107"
        sql &= ",tb1.J204108 as tb1_J204108"
        sql &= ",tb1.J204109 as tb1_J204109"
        sql &= ",tb1.J204110 as tb1_J204110"
        sql &= ",tb1.J204111 as tb1_J204111"
        sql &= ",tb1.J204112 as tb1_J204112"
        sql &= ",tb1.J204113 as tb1_J204113"
        sql &= ",tb1.J204114 as tb1_J204114"
        sql &= ",tb1.J204115 as tb1_J204115"

        sql &= ",tb1.J204401 as tb1_J204401"
        sql &= ",tb1.J204402 as tb1_J204402"
        sql &= ",tb1.J204403 as tb1_J204403"
        sql &= ",tb1.J204404 as tb1_J204404"
        sql &= ",tb1.J204405 as tb1_J204405"
        sql &= ",tb1.J204406 as tb1_J204406"
        sql &= ",tb1.J204407 as tb1_J204407"
        sql &= ",tb1.J204408 as tb1_J204408"
        sql &= ",tb1.J204409 as tb1_J204409"
        sql &= ",tb1.J204410 as tb1_J204410"
        sql &= ",tb1.J204411 as tb1_J204411"
        sql &= ",tb1.J204412 as tb1_J204412"
        sql &= ",tb1.J204413 as tb1_J204413"
        sql &= ",tb1.J204414 as tb1_J204414"
        sql &= ",tb1.J204415 as tb1_J204415"

        sql &= ",tb1.J204501 as tb1_J204501"
        sql &= ",tb1.J204502 as tb1_J204502"
        sql &= ",tb1.J204503 as tb1_J204503"
        sql &= ",tb1.J204504 as tb1_J204504"
        sql &= ",tb1.J204505 as tb1_J204505"
        sql &= ",tb1.J204506 as tb1_J204506"
        sql &= ",tb1.J204507 as tb1_J204507"
        sql &= ",tb1.J204508 as tb1_J204508"
        sql &= ",tb1.J204509 as tb1_J204509"
        sql &= ",tb1.J204510 as tb1_J204510"
        sql &= ",tb1.J204511 as tb1_J204511"
        sql &= ",tb1.J204512 as tb1_J204512"
        sql &= ",tb1.J204513 as tb1_J204513"
        sql &= ",tb1.J204514 as tb1_J204514"
        sql &= ",tb1.J204515 as tb1_J204515"

        sql &= " from JISY07001 as tb1"
        ' This uses the same year, prefecture and gikbn1 insurer filter as J06004更21, so both
        ' methods act on the same set of insurers for a given gikbn1.
        sql &= "  where tb1.NENDO =  '" & FiscalYear & "'"

        sql &= "  and  tb1.TCD =  " & PrefectureNumber.ToString
        sql &= "  and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0)"
        sql &= " or ( (select SEL from 保険者マスタ where "
        sql &= " TCD = tb1.TCD"
        sql &= "  and"
        sql &= "  HCD = tb1.HCD"
        sql &= ")"
        sql &= "  = 1"
        sql &= "  and   "
        sql &= gikbn1.ToString
        sql &= "= 1))"
        ' 03 is a numeric literal, so only rows with DIV 3 are reset.
        sql &= "  and  tb1.DIV = 03 "

        Try

            ' Each UPDATE below writes to JISY07001 while this reader over the same table is still
            ' open, so the connection has the same open-reader requirement as the insert loop in
            ' J06004更21.
            reader = _database.ExecuteSql2(sql)
            If reader.HasRows = True Then
                While reader.Read = True

                    ' The 75 columns J2001xx–J2004xx and J2040xx (suffixes 01–15) become empty
                    ' strings.
                    sql = "UPDATE JISY07001 SET "
                    sql &= " J200101 = ''"
                    sql &= ",J200102 = ''"
                    sql &= ",J200103 = ''"
                    sql &= ",J200104 = ''"
                    sql &= ",J200105 = ''"
                    sql &= ",J200106 = ''"
                    sql &= ",J200107 = ''"
                    sql &= ",J200108 = ''"
                    sql &= ",J200109 = ''"
                    sql &= ",J200110 = ''"
                    sql &= ",J200111 = ''"
                    sql &= ",J200112 = ''"
                    sql &= ",J200113 = ''"
                    sql &= ",J200114 = ''"
                    sql &= ",J200115 = ''"
                    sql &= ",J200201 = ''"
                    sql &= ",J200202 = ''"
                    sql &= ",J200203 = ''"
                    sql &= ",J200204 = ''"
                    sql &= ",J200205 = ''"
                    sql &= ",J200206 = ''"
                    sql &= ",J200207 = ''"
                    sql &= ",J200208 = ''"
                    sql &= ",J200209 = ''"
                    sql &= ",J200210 = ''"
                    sql &= ",J200211 = ''"
                    sql &= ",J200212 = ''"
                    sql &= ",J200213 = ''"
                    sql &= ",J200214 = ''"
                    sql &= ",J200215 = ''"
                    sql &= ",J200301 = ''"
                    sql &= ",J200302 = ''"
                    sql &= ",J200303 = ''"
                    sql &= ",J200304 = ''"
                    sql &= ",J200305 = ''"
                    sql &= ",J200306 = ''"
                    sql &= ",J200307 = ''"
                    sql &= ",J200308 = ''"
                    sql &= ",J200309 = ''"
                    sql &= ",J200310 = ''"
                    sql &= ",J200311 = ''"
                    sql &= ",J200312 = ''"
                    sql &= ",J200313 = ''"
                    sql &= ",J200314 = ''"
                    sql &= ",J200315 = ''"
                    sql &= ",J200401 = ''"
                    sql &= ",J200402 = ''"
                    sql &= ",J200403 = ''"
                    sql &= ",J200404 = ''"
                    sql &= ",J200405 = ''"
                    sql &= ",J200406 = ''"
                    sql &= ",J200407 = ''"
                    sql &= ",J200408 = ''"
                    sql &= ",J200409 = ''"
                    sql &= ",J200410 = ''"
                    sql &= ",J200411 = ''"
                    sql &= ",J200412 = ''"
                    sql &= ",J200413 = ''"
                    sql &= ",J200414 = ''"
                    sql &= ",J200415 = ''"

                    sql &= ",J204001 = ''"
                    sql &= ",J204002 = ''"
                    sql &= ",J204003 = ''"
                    sql &= ",J204004 = ''"
                    sql &= ",J204005 = ''"
                    sql &= ",J204006 = ''"
                    sql &= ",J204007 = ''"
                    sql &= ",J204008 = ''"
                    sql &= ",J204009 = ''"
                    sql &= ",J204010 = ''"
                    sql &= ",J204011 = ''"
                    sql &= ",J204012 = ''"
                    sql &= ",J204013 = ''"
                    sql &= ",J204014 = ''"
                    sql &= ",J204015 = ''"

                    ' " & 0" appends the digit 0, so these 45 columns are set to the number zero
                    ' rather than an empty string.
                    sql &= ",J204101 =  " & 0
                    sql &= ",J204102 =  " & 0
                    sql &= ",J204103 =  " & 0
                    sql &= ",J204104 =  " & 0
                    sql &= ",J204105 =  " & 0
                    sql &= ",J204106 =  " & 0
                    sql &= ",J204107 =  " & 0
                    sql &= ",J204108 =  " & 0
                    sql &= ",J204109 =  " & 0
                    sql &= ",J204110 =  " & 0
                    sql &= ",J204111 =  " & 0
                    sql &= ",J204112 =  " & 0
                    sql &= ",J204113 =  " & 0
                    sql &= ",J204114 =  " & 0
                    sql &= ",J204115 =  " & 0

                    sql &= ",J204401 =  " & 0
                    sql &= ",J204402 =  " & 0
                    sql &= ",J204403 =  " & 0
                    sql &= ",J204404 =  " & 0
                    sql &= ",J204405 =  " & 0
                    sql &= ",J204406 =  " & 0
                    sql &= ",J204407 =  " & 0
                    sql &= ",J204408 =  " & 0
                    sql &= ",J204409 =  " & 0
                    sql &= ",J204410 =  " & 0
                    sql &= ",J204411 =  " & 0
                    sql &= ",J204412 =  " & 0
                    sql &= ",J204413 =  " & 0
                    sql &= ",J204414 =  " & 0
                    sql &= ",J204415 =  " & 0

                    sql &= ",J204501 =  " & 0
                    sql &= ",J204502 =  " & 0
                    sql &= ",J204503 =  " & 0
                    sql &= ",J204504 =  " & 0
                    sql &= ",J204505 =  " & 0
                    sql &= ",J204506 =  " & 0
                    sql &= ",J204507 =  " & 0
                    sql &= ",J204508 =  " & 0
                    sql &= ",J204509 =  " & 0
                    sql &= ",J204510 =  " & 0
                    sql &= ",J204511 =  " & 0
                    sql &= ",J204512 =  " & 0
                    sql &= ",J204513 =  " & 0
                    sql &= ",J204514 =  " & 0
                    sql &= ",J204515 =  " & 0
                    ' Keying on PKSEQ means each UPDATE touches only the row just read, whatever
                    ' the filter matched.
                    sql += " where PKSEQ = " & reader("tb1_PKSEQ") & ";"

                    ' Each row's UPDATE runs as a separate statement as the loop reaches it, so
                    ' rows reset before a failure stay reset.
                    Call _database.ExecuteSql(sql)

                End While
            End If

            ' Reached only if every matched row was updated without an exception.
            J06004更22 = True
        Catch ex As Exception
            ' The method name is prefixed to the message so the caller can tell which step failed,
            ' with the original kept as InnerException.
            Throw New Exception("J06004更22 " + ex.Message, ex)
        Finally
            ' As in J06004更21, reader stays Nothing if the select itself failed, so Dispose runs
            ' only on a reader that was actually opened.
            If Not reader Is Nothing Then
                reader.Dispose()
            End If
        End Try

    End Function


End Class
