' Two batch steps over the yearly tables, both limited to the current FiscalYear and
' PrefectureNumber and to an insurer set chosen by gikbn1. The first, J06002更21, empties the work
' table JISY07WK and refills it from JISY08F21C. Each DIV 1–18 row there is combined with its
' partner row at DIV+18. The second, J06002更22, resets a fixed set of columns in the DIV 01 rows
' of JISY07001. Each method reads rows into an OdbcDataReader and runs one SQL statement per row
' through _database, then returns True. Any failure is rethrown as a new exception whose message
' starts with the method name. Option Strict Off is what lets the Object values from the reader be
' added and subtracted by late binding.
Option Strict Off
Option Explicit On
Imports System.Data.Odbc
Partial Public Class ClsKousinJ

	''' <summary>
	''' Builds JISY07WK from JISY08F21C. Every selected row with DIV 1–18 becomes one work row, and
	''' its amount (J0041) includes the figures of the row at DIV+18 for the same year, prefecture
	''' and insurer.
	''' </summary>
	Public Function J06002更21(gikbn1 As Integer) As Boolean
		Dim Wret As Boolean = False
		Dim rs1 As OdbcDataReader = Nothing
		Dim sqlstr As String
		' Every existing row is deleted first, whatever its year or insurer, so each call rebuilds
		' the work table from scratch and does not add to rows from an earlier run.
		_database.ExecuteSql("Delete From JISY07WK")
		sqlstr = "select "
		sqlstr &= " tb1.NENDO as tb1_NENDO"
		sqlstr &= ",tb1.TUKI as tb1_TUKI"
		sqlstr &= ",tb1.TCD as tb1_TCD"
		sqlstr &= ",tb1.HCD as tb1_HCD"
		sqlstr &= ",tb1.DIV as tb1_DIV"
		sqlstr &= ",tb1.CHKKEY as tb1_CHKKEY"
		sqlstr &= ",tb1.J0001 as tb1_J0001"
		sqlstr &= ",tb1.J0002 as tb1_J0002"
		sqlstr &= ",tb1.J0003 as tb1_J0003"
		sqlstr &= ",tb1.J0004 as tb1_J0004"
		sqlstr &= ",tb1.J0010 as tb1_J0010"
		sqlstr &= ",tb1.J0011 as tb1_J0011"
		sqlstr &= ",tb1.J0014 as tb1_J0014"
		sqlstr &= ",tb1.J0017 as tb1_J0017"
		sqlstr &= " from " & "JISY08F21C as tb1"
		' FiscalYear is compared as quoted text, while PrefectureNumber is spliced in as a bare
		' number. Both come from class state, not from the parameters.
		sqlstr &= "  where tb1.NENDO =  '" & FiscalYear & "' " & " and " & " tb1.TCD =  " & PrefectureNumber.ToString & " "
		' gikbn1 picks the insurer set. With 0, only rows whose HCD equals InsurerNumber pass.
		' With 1, rows pass when the 保険者マスタ row for that TCD/HCD has SEL = 1; if that master row
		' is missing, the subquery is null and the row is dropped. Any other value matches neither
		' branch, so nothing is inserted.
		sqlstr &= " and " & " ((tb1.HCD =  " & InsurerNumber.ToString & " " & " and  " & " " & gikbn1.ToString & " = 0) or ( (select SEL from " & "保険者マスタ" & " where " & " TCD = tb1.TCD " & " and " & " HCD = tb1.HCD) " & " = 1 " & " and  " & " " & gikbn1.ToString & "= 1)) "
		sqlstr &= " and " & " tb1.J0010<>''"
		' The leading zeros in 001 and 01 make no difference; HCD and DIV are compared as plain
		' numbers, so the ranges are 1–299 and 1–18.
		sqlstr &= " and " & " tb1.HCD between 001 and 299"
		sqlstr &= " and " & " tb1.DIV between 01 and 18"
		' A row is also kept when its own J0011 is 0, as long as the partner row at DIV+18 has a
		' non-zero J0011. If there is no partner row, the subquery is null and only the row's own
		' J0011 can qualify it. For example, a DIV 3 row with J0011 = 0 is still kept if the DIV
		' 21 row has J0011 = 500.
		sqlstr &= " and " & " (tb1.J0011<>0 " & " or " & " ( (select J0011 from " & "JISY08F21C" & " where " & " NENDO = tb1.NENDO " & " and " & " TCD = tb1.TCD " & " and " & " HCD = tb1.HCD " & " and " & " DIV = tb1.DIV+18) <>0)) "

		Try
			' HasRows is checked before reading, so an empty result skips the loop and still
			' counts as success.
			rs1 = _database.ExecuteSql2(sqlstr)
			If rs1.HasRows = True Then
				Do While rs1.Read
					sqlstr = "insert into JISY07WK("
					sqlstr &= "  NENDO"
					sqlstr &= " ,TUKI"
					sqlstr &= " ,TCD"
					sqlstr &= " ,HCD"
					sqlstr &= " ,DIV"
					sqlstr &= " ,CHKKEY"
					sqlstr &= " ,J0001"
					sqlstr &= " ,J0002"
					sqlstr &= " ,J0003"
					sqlstr &= " ,J0004"
					sqlstr &= " ,J0040"
					sqlstr &= " ,J0041"
					sqlstr &= " ,J0042"
					sqlstr &= " ,J0044"
					sqlstr &= " ,J0045"
					sqlstr &= ")"
					sqlstr &= " values("
					' Text columns go through QuoteText and are wrapped in single quotes. NENDO is
					' never written as null, unlike TUKI.
					sqlstr += " '" + QuoteText(rs1("tb1_NENDO")) + "'"
					' A DBNull TUKI is written as the SQL literal null; any other value is quoted
					' text. IIf evaluates both branches, but QuoteText only reaches the insert
					' text when the value is not null.
					sqlstr += "," + IIf(IsDBNull(rs1("tb1_TUKI")), "null", "'" & QuoteText(rs1("tb1_TUKI")) & "'")
					' TCD, HCD and DIV are numeric columns, so they are added unquoted through
					' ToString.
					sqlstr &= "," & rs1("tb1_TCD").ToString
					sqlstr &= "," & rs1("tb1_HCD").ToString
					sqlstr &= "," & rs1("tb1_DIV").ToString
					sqlstr += ",'" + QuoteText(rs1("tb1_CHKKEY")) + "'"
					sqlstr += ",'" + QuoteText(rs1("tb1_J0001")) + "'"
					sqlstr += ",'" + QuoteText(rs1("tb1_J0002")) + "'"
					sqlstr += ",'" + QuoteText(rs1("tb1_J0003")) + "'"
					sqlstr += ",'" + QuoteText(rs1("tb1_J0004")) + "'"
					' The J0010 value from the source table is stored in the work column J0040.
					sqlstr += ",'" + QuoteText(rs1("tb1_J0010")) + "'"
					' J0041 is this row's J0011 minus J0014, plus the J0011-J0014 value that
					' Refer2 returns for the row with the same NENDO, TCD and HCD and with DIV +
					' 18. For example, DIV 5 with J0011 = 100 and J0014 = 30 gives 70. If the DIV
					' 23 row gives 50 − 10 = 40, the result is 110.
					sqlstr &= "," & ((rs1("tb1_J0011") - rs1("tb1_J0014")) + Refer2("JISY08F21C", "J0011-J0014", "NENDO = '" & QuoteText(rs1("tb1_NENDO")) & "'" & " And " & "TCD" & " = " & rs1("tb1_TCD") & " And " & "HCD" & " = " & rs1("tb1_HCD") & " And " & "DIV" & " = " & (rs1("tb1_DIV") + 18), "")).ToString
					' J0042 and J0045 always start at 0. J0044 receives the source J0017.
					sqlstr &= ",0"
					sqlstr &= "," & rs1("tb1_J0017").ToString
					sqlstr &= ",0"
					sqlstr &= ");"

					_database.ExecuteSql(sqlstr)
				Loop
			End If
			' This is reached only when every insert has run. Any exception is rethrown, so the
			' method returns True or throws; it never returns False.
			Wret = True
		Catch ex As Exception
			' The caller gets the method name in front of the message, and the original exception
			' is kept as the inner exception.
			Throw New Exception("J06002更21 " & ex.Message, ex)
		Finally
			' The reader is disposed on both success and failure, so its connection resources are
			' released even when an insert fails partway through.
			If rs1 IsNot Nothing Then rs1.Dispose()
		End Try
		Return Wret
	End Function


	''' <summary>
	''' Clears working columns in the JISY07001 rows with DIV 01 for the same year, prefecture and
	''' insurer filter as J06002更21. Each matching row is updated separately by its PKSEQ.
	''' </summary>
	Public Function J06002更22(gikbn1 As Integer) As Boolean
		Dim Wret As Boolean = False
		Dim rs1 As OdbcDataReader = Nothing
		Dim sqlstr As String
		sqlstr = "select "
		' PKSEQ is the key the UPDATE below targets. The other selected columns are not read back
		' by this method.
		sqlstr &= " tb1.PKSEQ as tb1_PKSEQ"
		sqlstr &= ",tb1.NENDO as tb1_NENDO"
		sqlstr &= ",tb1.TUKI as tb1_TUKI"
		sqlstr &= ",tb1.TCD as tb1_TCD"
		sqlstr &= ",tb1.HCD as tb1_HCD"
		sqlstr &= ",tb1.DIV as tb1_DIV"
		sqlstr &= ",tb1.CHKKEY as tb1_CHKKEY"

		sqlstr &= ",tb1.J200101 as tb1_J200101"
		sqlstr &= ",tb1.J200102 as tb1_J200102"
		sqlstr &= ",tb1.J200103 as tb1_J200103"
		sqlstr &= ",tb1.J200104 as tb1_J200104"
		sqlstr &= ",tb1.J200105 as tb1_J200105"
		sqlstr &= ",tb1.J200106 as tb1_J200106"
		sqlstr &= ",tb1.J200107 as tb1_J200107"
		sqlstr &= ",tb1.J200108 as tb1_J200108"
		sqlstr &= ",tb1.J200109 as tb1_J200109"
		sqlstr &= ",tb1.J200110 as tb1_J200110"
		sqlstr &= ",tb1.J200111 as tb1_J200111"
		sqlstr &= ",tb1.J200112 as tb1_J200112"
		sqlstr &= ",tb1.J200113 as tb1_J200113"
		sqlstr &= ",tb1.J200114 as tb1_J200114"
		sqlstr &= ",tb1.J200115 as tb1_J200115"

		sqlstr &= ",tb1.J200201 as tb1_J200201"
		sqlstr &= ",tb1.J200202 as tb1_J200202"
		sqlstr &= ",tb1.J200203 as tb1_J200203"
		sqlstr &= ",tb1.J200204 as tb1_J200204"
		sqlstr &= ",tb1.J200205 as tb1_J200205"
		sqlstr &= ",tb1.J200206 as tb1_J200206"
		sqlstr &= ",tb1.J200207 as tb1_J200207"
		sqlstr &= ",tb1.J200208 as tb1_J200208"
		sqlstr &= ",tb1.J200209 as tb1_J200209"
		sqlstr &= ",tb1.J200210 as tb1_J200210"
		sqlstr &= ",tb1.J200211 as tb1_J200211"
		sqlstr &= ",tb1.J200212 as tb1_J200212"
		sqlstr &= ",tb1.J200213 as tb1_J200213"
		sqlstr &= ",tb1.J200214 as tb1_J200214"
		sqlstr &= ",tb1.J200215 as tb1_J200215"

		sqlstr &= ",tb1.J200301 as tb1_J200301"
		sqlstr &= ",tb1.J200302 as tb1_J200302"
		sqlstr &= ",tb1.J200303 as tb1_J200303"
		sqlstr &= ",tb1.J200304 as tb1_J200304"
		sqlstr &= ",tb1.J200305 as tb1_J200305"
		sqlstr &= ",tb1.J200306 as tb1_J200306"
		sqlstr &= ",tb1.J200307 as tb1_J200307"
		sqlstr &= ",tb1.J200308 as tb1_J200308"
		sqlstr &= ",tb1.J200309 as tb1_J200309"
		sqlstr &= ",tb1.J200310 as tb1_J200310"
		sqlstr &= ",tb1.J200311 as tb1_J200311"
		sqlstr &= ",tb1.J200312 as tb1_J200312"
		sqlstr &= ",tb1.J200313 as tb1_J200313"
		sqlstr &= ",tb1.J200314 as tb1_J200314"
		sqlstr &= ",tb1.J200315 as tb1_J200315"

		sqlstr &= ",tb1.J200401 as tb1_J200401"
		sqlstr &= ",tb1.J200402 as tb1_J200402"
		sqlstr &= ",tb1.J200403 as tb1_J200403"
		sqlstr &= ",tb1.J200404 as tb1_J200404"
		sqlstr &= ",tb1.J200405 as tb1_J200405"
		sqlstr &= ",tb1.J200406 as tb1_J200406"
		sqlstr &= ",tb1.J200407 as tb1_J200407"
		sqlstr &= ",tb1.J200408 as tb1_J200408"
		sqlstr &= ",tb1.J200409 as tb1_J200409"
		sqlstr &= ",tb1.J200410 as tb1_J200410"
		sqlstr &= ",tb1.J200411 as tb1_J200411"
		sqlstr &= ",tb1.J200412 as tb1_J200412"
		sqlstr &= ",tb1.J200413 as tb1_J200413"
		sqlstr &= ",tb1.J200414 as tb1_J200414"
		sqlstr &= ",tb1.J200415 as tb1_J200415"

		sqlstr &= ",tb1.J204001 as tb1_J204001"
		sqlstr &= ",tb1.J204002 as tb1_J204002"
		sqlstr &= ",tb1.J204003 as tb1_J204003"
		sqlstr &= ",tb1.J204004 as tb1_J204004"
		sqlstr &= ",tb1.J204005 as tb1_J204005"
		sqlstr &= ",tb1.J204006 as tb1_J204006"
		sqlstr &= ",tb1.J204007 as tb1_J204007"
		sqlstr &= ",tb1.J204008 as tb1_J204008"
		sqlstr &= ",tb1.J204009 as tb1_J204009"
		sqlstr &= ",tb1.J204010 as tb1_J204010"
		sqlstr &= ",tb1.J204011 as tb1_J204011"
		sqlstr &= ",tb1.J204012 as tb1_J204012"
		sqlstr &= ",tb1.J204013 as tb1_J204013"
		sqlstr &= ",tb1.J204014 as tb1_J204014"
		sqlstr &= ",tb1.J204015 as tb1_J204015"

		sqlstr &= ",tb1.J204101 as tb1_J204101"
		sqlstr &= ",tb1.J204102 as tb1_J204102"
		sqlstr &= ",tb1.J204103 as tb1_J204103"
		sqlstr &= ",tb1.J204104 as tb1_J204104"
		sqlstr &= ",tb1.J204105 as tb1_J204105"
		sqlstr &= ",tb1.J204106 as tb1_J204106"
		sqlstr &= ",tb1.J204107 as tb1_J204107"
		sqlstr &= ",tb1.J204108 as tb1_J204108"
		sqlstr &= ",tb1.J204109 as tb1_J204109"
		sqlstr &= ",tb1.J204110 as tb1_J204110"
		sqlstr &= ",tb1.J204111 as tb1_J204111"
		sqlstr &= ",tb1.J204112 as tb1_J204112"
		sqlstr &= ",tb1.J204113 as tb1_J204113"
		sqlstr &= ",tb1.J204114 as tb1_J204114"
		sqlstr &= ",tb1.J204115 as tb1_J204115"

		sqlstr &= ",tb1.J204201 as tb1_J204201"
		sqlstr &= ",tb1.J204202 as tb1_J204202"
		sqlstr &= ",tb1.J204203 as tb1_J204203"
		sqlstr &= ",tb1.J204204 as tb1_J204204"
		sqlstr &= ",tb1.J204205 as tb1_J204205"
		sqlstr &= ",tb1.J204206 as tb1_J204206"
		sqlstr &= ",tb1.J204207 as tb1_J204207"
		sqlstr &= ",tb1.J204208 as tb1_J204208"
		sqlstr &= ",tb1.J204209 as tb1_J204209"
		sqlstr &= ",tb1.J204210 as tb1_J204210"
		sqlstr &= ",tb1.J204211 as tb1_J204211"
		sqlstr &= ",tb1.J204212 as tb1_J204212"
		sqlstr &= ",tb1.J204213 as tb1_J204213"
		sqlstr &= ",tb1.J204214 as tb1_J204214"
		sqlstr &= ",tb1.J204215 as tb1_J204215"

		sqlstr &= ",tb1.J204401 as tb1_J204401"
		sqlstr &= ",tb1.J204402 as tb1_J204402"
		sqlstr &= ",tb1.J204403 as tb1_J204403"
		sqlstr &= ",tb1.J204404 as tb1_J204404"
		sqlstr &= ",tb1.J204405 as tb1_J204405"
		sqlstr &= ",tb1.J204406 as tb1_J204406"
		sqlstr &= ",tb1.J204407 as tb1_J204407"
		sqlstr &= ",tb1.J204408 as tb1_J204408"
		sqlstr &= ",tb1.J204409 as tb1_J204409"
		sqlstr &= ",tb1.J204410 as tb1_J204410"
		sqlstr &= ",tb1.J204411 as tb1_J204411"
		sqlstr &= ",tb1.J204412 as tb1_J204412"
		sqlstr &= ",tb1.J204413 as tb1_J204413"
		sqlstr &= ",tb1.J204414 as tb1_J204414"
		sqlstr &= ",tb1.J204415 as tb1_J204415"

		sqlstr &= ",tb1.J204501 as tb1_J204501"
		sqlstr &= ",tb1.J204502 as tb1_J204502"
		sqlstr &= ",tb1.J204503 as tb1_J204503"
		sqlstr &= ",tb1.J204504 as tb1_J204504"
		sqlstr &= ",tb1.J204505 as tb1_J204505"
		sqlstr &= ",tb1.J204506 as tb1_J204506"
		sqlstr &= ",tb1.J204507 as tb1_J204507"
		sqlstr &= ",tb1.J204508 as tb1_J204508"
		sqlstr &= ",tb1.J204509 as tb1_J204509"
		sqlstr &= ",tb1.J204510 as tb1_J204510"
		sqlstr &= ",tb1.J204511 as tb1_J204511"
		sqlstr &= ",tb1.J204512 as tb1_J204512"
		sqlstr &= ",tb1.J204513 as tb1_J204513"
		sqlstr &= ",tb1.J204514 as tb1_J204514"
		sqlstr &= ",tb1.J204515 as tb1_J204515"

		sqlstr &= ",tb1.J204701 as tb1_J204701"
		sqlstr &= ",tb1.J204702 as tb1_J204702"
		sqlstr &= ",tb1.J204703 as tb1_J204703"
		sqlstr &= ",tb1.J204704 as tb1_J204704"
		sqlstr &= ",tb1.J204705 as tb1_J204705"
		sqlstr &= ",tb1.J204706 as tb1_J204706"
		sqlstr &= ",tb1.J204707 as tb1_J204707"
		sqlstr &= ",tb1.J204708 as tb1_J204708"
		sqlstr &= ",tb1.J204709 as tb1_J204709"
		sqlstr &= ",tb1.J204710 as tb1_J204710"
		sqlstr &= ",tb1.J204711 as tb1_J204711"
		sqlstr &= ",tb1.J204712 as tb1_J204712"
		sqlstr &= ",tb1.J204713 as tb1_J204713"
		sqlstr &= ",tb1.J204714 as tb1_J204714"
		sqlstr &= ",tb1.J204715 as tb1_J204715"

		sqlstr &= ",tb1.J204801 as tb1_J204801"
		sqlstr &= ",tb1.J204802 as tb1_J204802"
		sqlstr &= ",tb1.J204803 as tb1_J204803"
		sqlstr &= ",tb1.J204804 as tb1_J204804"
		sqlstr &= ",tb1.J204805 as tb1_J204805"
		sqlstr &= ",tb1.J204806 as tb1_J204806"
		sqlstr &= ",tb1.J204807 as tb1_J204807"
		sqlstr &= ",tb1.J204808 as tb1_J204808"
		sqlstr &= ",tb1.J204809 as tb1_J204809"
		sqlstr &= ",tb1.J204810 as tb1_J204810"
		sqlstr &= ",tb1.J204811 as tb1_J204811"
		sqlstr &= ",tb1.J204812 as tb1_J204812"
		sqlstr &= ",tb1.J204813 as tb1_J204813"
		sqlstr &= ",tb1.J204814 as tb1_J204814"
		sqlstr &= ",tb1.J204815 as tb1_J204815"
		sqlstr &= " from " & "JISY07001 as tb1"


		' This is the same year, prefecture and gikbn1 insurer filter as J06002更21: 0 means only
		' InsurerNumber, and 1 means insurers with SEL = 1 in 保険者マスタ.
		sqlstr &= "  where tb1.NENDO =  '" & FiscalYear & "' " & " and " & " tb1.TCD =  " & PrefectureNumber.ToString & " "
		sqlstr &= " and " & " ((tb1.HCD =  " & InsurerNumber.ToString & " " & " and  " & " " & gikbn1.ToString & " = 0) or ( (select SEL from " & "保険者マスタ" & " where " & " TCD = tb1.TCD " & " and " & " HCD = tb1.HCD) " & " = 1 " & " and  " & " " & gikbn1.ToString & "= 1)) "
		' Only DIV 01 rows are reset; rows with other DIV values in JISY07001 are left as they
		' are.
		sqlstr &= " and " & " tb1.DIV = 01 "

		Try
			rs1 = _database.ExecuteSql2(sqlstr)
			If rs1.HasRows = True Then
				Do While rs1.Read
					' One UPDATE is built for each selected row and run while the reader is still
					' open on the same table.
					sqlstr = "UPDATE JISY07001 SET "

					' The J2001, J2002, J2003, J2004 and J2040 groups, each with suffixes 01 to
					' 15, are set to empty text. That is 75 columns in all.
					sqlstr &= " J200101 = ''"
					sqlstr &= ",J200102 = ''"
					sqlstr &= ",J200103 = ''"
					sqlstr &= ",J200104 = ''"
					sqlstr &= ",J200105 = ''"
					sqlstr &= ",J200106 = ''"
					sqlstr &= ",J200107 = ''"
					sqlstr &= ",J200108 = ''"
					sqlstr &= ",J200109 = ''"
					sqlstr &= ",J200110 = ''"
					sqlstr &= ",J200111 = ''"
					sqlstr &= ",J200112 = ''"
					sqlstr &= ",J200113 = ''"
					sqlstr &= ",J200114 = ''"
					sqlstr &= ",J200115 = ''"

					sqlstr &= ",J200201 = ''"
					sqlstr &= ",J200202 = ''"
					sqlstr &= ",J200203 = ''"
					sqlstr &= ",J200204 = ''"
					sqlstr &= ",J200205 = ''"
					sqlstr &= ",J200206 = ''"
					sqlstr &= ",J200207 = ''"
					sqlstr &= ",J200208 = ''"
					sqlstr &= ",J200209 = ''"
					sqlstr &= ",J200210 = ''"
					sqlstr &= ",J200211 = ''"
					sqlstr &= ",J200212 = ''"
					sqlstr &= ",J200213 = ''"
					sqlstr &= ",J200214 = ''"
					sqlstr &= ",J200215 = ''"

					sqlstr &= ",J200301 = ''"
					sqlstr &= ",J200302 = ''"
					sqlstr &= ",J200303 = ''"
					sqlstr &= ",J200304 = ''"
					sqlstr &= ",J200305 = ''"
					sqlstr &= ",J200306 = ''"
					sqlstr &= ",J200307 = ''"
					sqlstr &= ",J200308 = ''"
					sqlstr &= ",J200309 = ''"
					sqlstr &= ",J200310 = ''"
					sqlstr &= ",J200311 = ''"
					sqlstr &= ",J200312 = ''"
					sqlstr &= ",J200313 = ''"
					sqlstr &= ",J200314 = ''"
					sqlstr &= ",J200315 = ''"

					sqlstr &= ",J200401 = ''"
					sqlstr &= ",J200402 = ''"
					sqlstr &= ",J200403 = ''"
					sqlstr &= ",J200404 = ''"
					sqlstr &= ",J200405 = ''"
					sqlstr &= ",J200406 = ''"
					sqlstr &= ",J200407 = ''"
					sqlstr &= ",J200408 = ''"
					sqlstr &= ",J200409 = ''"
					sqlstr &= ",J200410 = ''"
					sqlstr &= ",J200411 = ''"
					sqlstr &= ",J200412 = ''"
					sqlstr &= ",J200413 = ''"
					sqlstr &= ",J200414 = ''"
					sqlstr &= ",J200415 = ''"

					sqlstr &= ",J204001 = ''"
					sqlstr &= ",J204002 = ''"
					sqlstr &= ",J204003 = ''"
					sqlstr &= ",J204004 = ''"
					sqlstr &= ",J204005 = ''"
					sqlstr &= ",J204006 = ''"
					sqlstr &= ",J204007 = ''"
					sqlstr &= ",J204008 = ''"
					sqlstr &= ",J204009 = ''"
					sqlstr &= ",J204010 = ''"
					sqlstr &= ",J204011 = ''"
					sqlstr &= ",J204012 = ''"
					sqlstr &= ",J204013 = ''"
					sqlstr &= ",J204014 = ''"
					sqlstr &= ",J204015 = ''"

					' The J2041, J2044 and J2045 groups, again suffixes 01 to 15, are set to the
					' number 0 instead of empty text, which is 45 columns. The J2042, J2047 and
					' J2048 groups selected above are not changed.
					sqlstr &= ",J204101 =  " & 0
					sqlstr &= ",J204102 =  " & 0
					sqlstr &= ",J204103 =  " & 0
					sqlstr &= ",J204104 =  " & 0
					sqlstr &= ",J204105 =  " & 0
					sqlstr &= ",J204106 =  " & 0
					sqlstr &= ",J204107 =  " & 0
					sqlstr &= ",J204108 =  " & 0
					sqlstr &= ",J204109 =  " & 0
					sqlstr &= ",J204110 =  " & 0
					sqlstr &= ",J204111 =  " & 0
					sqlstr &= ",J204112 =  " & 0
					sqlstr &= ",J204113 =  " & 0
					sqlstr &= ",J204114 =  " & 0
					sqlstr &= ",J204115 =  " & 0

					sqlstr &= ",J204401 =  " & 0
					sqlstr &= ",J204402 =  " & 0
					sqlstr &= ",J204403 =  " & 0
					sqlstr &= ",J204404 =  " & 0
					sqlstr &= ",J204405 =  " & 0
					sqlstr &= ",J204406 =  " & 0
					sqlstr &= ",J204407 =  " & 0
					sqlstr &= ",J204408 =  " & 0
					sqlstr &= ",J204409 =  " & 0
					sqlstr &= ",J204410 =  " & 0
					sqlstr &= ",J204411 =  " & 0
					sqlstr &= ",J204412 =  " & 0
					sqlstr &= ",J204413 =  " & 0
					sqlstr &= ",J204414 =  " & 0
					sqlstr &= ",J204415 =  " & 0

					sqlstr &= ",J204501 =  " & 0
					sqlstr &= ",J204502 =  " & 0
					sqlstr &= ",J204503 =  " & 0
					sqlstr &= ",J204504 =  " & 0
					sqlstr &= ",J204505 =  " & 0
					sqlstr &= ",J204506 =  " & 0
					sqlstr &= ",J204507 =  " & 0
					sqlstr &= ",J204508 =  " & 0
					sqlstr &= ",J204509 =  " & 0
					sqlstr &= ",J204510 =  " & 0
					sqlstr &= ",J204511 =  " & 0
					sqlstr &= ",J204512 =  " & 0
					sqlstr &= ",J204513 =  " & 0
					sqlstr &= ",J204514 =  " & 0
					sqlstr &= ",J204515 =  " & 0

					' Matching on PKSEQ limits each UPDATE to the row just read, and the semicolon
					' ends the statement.
					sqlstr += " where PKSEQ = " & rs1("tb1_PKSEQ") & ";"
					_database.ExecuteSql(sqlstr)
				Loop
			End If
			' Success is set only after every matching row has been updated. An empty result also
			' returns True.
			Wret = True
		Catch ex As Exception
			' A failure is wrapped with this method's name in the same way as J06002更21, and the
			' reader is still disposed in the Finally block below.
			Throw New Exception("J06002更22 " & ex.Message, ex)
		Finally
			If rs1 IsNot Nothing Then rs1.Dispose()
		End Try
		Return Wret
	End Function

End Class
