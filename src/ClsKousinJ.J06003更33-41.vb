' Copies per-insurer figures from JISY08F41C into the DIV 02 rows of JISY07002, staging them in
' the work table JISY07WK. J06003更41 empties JISY07WK and fills it with one row for each
' qualifying JISY08F41C row, adding in the figures of the matching row at DIV+18. J06003更33 then
' joins JISY07WK to JISY07002 on NENDO, TCD and HCD. It writes each work row into the column set
' whose last two digits equal that row's DIV. Both methods filter by FiscalYear, PrefectureNumber
' and the gikbn1 insurer switch, and both either return True or throw an exception that starts
' with the method name.
Option Explicit On 

Imports System.Data.Odbc
Imports Microsoft.VisualBasic

Partial Public Class ClsKousinJ

	''' <summary>
	''' gikbn1 picks the insurer scope: 0 keeps only InsurerNumber, 1 keeps every insurer whose
	''' 保険者マスタ SEL is 1, and any other value matches no rows. The method reads the JISY07WK rows
	''' that J06003更41 writes.
	''' </summary>
	Public Function J06003更33(ByVal gikbn1 As Integer) As Boolean
		Dim reader As OdbcDataReader = Nothing

		Dim RtnSq As Boolean = False

		Dim sql As String = "select "
		sql += " tb1.PKSEQ as tb1_PKSEQ"
		sql += ",tb1.NENDO as tb1_NENDO"
		sql += ",tb1.TUKI as tb1_TUKI"
		sql += ",tb1.TCD as tb1_TCD"
		sql += ",tb1.HCD as tb1_HCD"
		sql += ",tb1.DIV as tb1_DIV"
		sql += ",tb1.CHKKEY as tb1_CHKKEY"
		sql += ",tb1.J300101 as tb1_J300101"
		sql += ",tb1.J300102 as tb1_J300102"
		sql += ",tb1.J300103 as tb1_J300103"
		sql += ",tb1.J300104 as tb1_J300104"
		sql += ",tb1.J300105 as tb1_J300105"
		sql += ",tb1.J300106 as tb1_J300106"
		sql += ",tb1.J300107 as tb1_J300107"
		sql += ",tb1.J300108 as tb1_J300108"
		sql += ",tb1.J300109 as tb1_J300109"
		sql += ",tb1.J300201 as tb1_J300201"
		sql += ",tb1.J300202 as tb1_J300202"
		sql += ",tb1.J300203 as tb1_J300203"
		sql += ",tb1.J300204 as tb1_J300204"
		sql += ",tb1.J300205 as tb1_J300205"
		sql += ",tb1.J300206 as tb1_J300206"
		sql += ",tb1.J300207 as tb1_J300207"
		sql += ",tb1.J300208 as tb1_J300208"
		sql += ",tb1.J300209 as tb1_J300209"
		sql += ",tb1.J300301 as tb1_J300301"
		sql += ",tb1.J300302 as tb1_J300302"
		sql += ",tb1.J300303 as tb1_J300303"
		sql += ",tb1.J300304 as tb1_J300304"
		sql += ",tb1.J300305 as tb1_J300305"
		sql += ",tb1.J300306 as tb1_J300306"
		sql += ",tb1.J300307 as tb1_J300307"
		sql += ",tb1.J300308 as tb1_J300308"
		sql += ",tb1.J300309 as tb1_J300309"
		sql += ",tb1.J300401 as tb1_J300401"
		sql += ",tb1.J300402 as tb1_J300402"
		sql += ",tb1.J300403 as tb1_J300403"
		sql += ",tb1.J300404 as tb1_J300404"
		sql += ",tb1.J300405 as tb1_J300405"
		sql += ",tb1.J300406 as tb1_J300406"
		sql += ",tb1.J300407 as tb1_J300407"
		sql += ",tb1.J300408 as tb1_J300408"
		sql += ",tb1.J300409 as tb1_J300409"
		sql += ",tb1.J304001 as tb1_J304001"
		sql += ",tb1.J304002 as tb1_J304002"
		sql += ",tb1.J304003 as tb1_J304003"
		sql += ",tb1.J304004 as tb1_J304004"
		sql += ",tb1.J304005 as tb1_J304005"
		sql += ",tb1.J304006 as tb1_J304006"
		sql += ",tb1.J304007 as tb1_J304007"
		sql += ",tb1.J304008 as tb1_J304008"
		sql += ",tb1.J304009 as tb1_J304009"
		sql += ",tb1.J304101 as tb1_J304101"
		sql += ",tb1.J304102 as tb1_J304102"
		sql += ",tb1.J304103 as tb1_J304103"
		sql += ",tb1.J304104 as tb1_J304104"
		sql += ",tb1.J304105 as tb1_J304105"
		sql += ",tb1.J304106 as tb1_J304106"
		sql += ",tb1.J304107 as tb1_J304107"
		sql += ",tb1.J304108 as tb1_J304108"
		sql += ",tb1.J304109 as tb1_J304109"
		sql += ",tb1.J304401 as tb1_J304401"
		sql += ",tb1.J304402 as tb1_J304402"
		sql += ",tb1.J304403 as tb1_J304403"
		sql += ",tb1.J304404 as tb1_J304404"
		sql += ",tb1.J304405 as tb1_J304405"
		sql += ",tb1.J304406 as tb1_J304406"
		sql += ",tb1.J304407 as tb1_J304407"
		sql += ",tb1.J304408 as tb1_J304408"
		sql += ",tb1.J304409 as tb1_J304409"
		sql += ",tb1.J304501 as tb1_J304501"
		sql += ",tb1.J304502 as tb1_J304502"
		sql += ",tb1.J304503 as tb1_J304503"
		sql += ",tb1.J304504 as tb1_J304504"
		sql += ",tb1.J304505 as tb1_J304505"
		sql += ",tb1.J304506 as tb1_J304506"
		sql += ",tb1.J304507 as tb1_J304507"
		sql += ",tb1.J304508 as tb1_J304508"
		sql += ",tb1.J304509 as tb1_J304509"
		sql += ",tb2.DIV as tb2_DIV"
		sql += ",tb2.J0001 as tb2_J0001"
		sql += ",tb2.J0002 as tb2_J0002"
		sql += ",tb2.J0003 as tb2_J0003"
		sql += ",tb2.J0004 as tb2_J0004"
		sql += ",tb2.J0040 as tb2_J0040"
		sql += ",tb2.J0041 as tb2_J0041"
		sql += ",tb2.J0044 as tb2_J0044"
		sql += " from JISY07002 as tb1"
		sql += " inner join JISY07WK as tb2 on tb1.NENDO =  tb2.NENDO and tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD"
		' FiscalYear goes into the query as a quoted string, while the prefecture and insurer
		' numbers go in unquoted as numbers.
		sql += " " & " where tb1.NENDO =  " & "'" & FiscalYear & "'"
		sql += " " & " and  tb1.TCD =  " & PrefectureNumber.ToString()
		sql += " " & " and  ((tb1.HCD =  " & InsurerNumber.ToString() & "  and   " & gikbn1.ToString() & " = 0) or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString() & "= 1))"
		sql += " " & "and  tb1.NENDO = tb2.NENDO  and  tb1.TCD = tb2.TCD  and  tb1.HCD = tb2.HCD"
		' Only the DIV 02 rows of JISY07002 are updated. Limiting tb2.DIV to 9 or less keeps the
		' target column suffixes to 01 through 09, so work rows with DIV 10 to 18 are ignored
		' here.
		sql += " " & " and  tb1.DIV = 02"
		sql += " " & " and  tb2.DIV <= 9"
		Try
			reader = _database.ExecuteSql2(sql)

			' When no rows match, nothing is updated and the method still returns True.
			If reader.HasRows Then
				Dim sqlu As String
				While reader.Read = True
					' The work row's DIV chooses the column suffix: for DIV 3, ToString("d2")
					' gives "03", so J0001 goes to J300103 and J0041 goes to J304103.
					Dim sDIV As Integer = reader("tb2_DIV")
					'valrirex02 後期左側
					sqlu = "UPDATE JISY07002 SET "
					sqlu &= " J3001" + sDIV.ToString("d2") & "=" & SqlQuote(reader("tb2_J0001"))
					sqlu &= ",J3002" + sDIV.ToString("d2") & "=" & SqlQuote(reader("tb2_J0002"))
					sqlu &= ",J3003" + sDIV.ToString("d2") & "=" & SqlQuote(reader("tb2_J0003"))
					sqlu &= ",J3004" + sDIV.ToString("d2") & "=" & SqlQuote(reader("tb2_J0004"))
					sqlu &= ",J3040" + sDIV.ToString("d2") & "=" & SqlQuote(reader("tb2_J0040"))
					' J0041 and J0044 are written unquoted as numbers, unlike the text columns
					' above, which go through SqlQuote.
					sqlu &= ",J3041" + sDIV.ToString("d2") + "=" & reader("tb2_J0041")
					sqlu &= ",J3044" + sDIV.ToString("d2") + "=" & reader("tb2_J0044")
					' The amount is the product of J0041 and J0044, passed to _common.Round with
					' zero digits and ROUND_DOWN, then formatted with no separators. For J0041 of
					' 5500 and J0044 of 3, it writes 16500.
					sqlu &= ",J3045" & sDIV.ToString("d2") & "=" & String.Format("{0:###########0}", _common.Round(reader("tb2_J0041") * reader("tb2_J0044"), 0, enmRoundType.ROUND_DOWN)) 'J304501-09(保健事業健診後期高齢者額（円）)
					' Each statement updates only the single JISY07002 row whose PKSEQ came from
					' the joined read.
					sqlu &= " where PKSEQ = " & reader("tb1_PKSEQ") & ";"
					_database.ExecuteSql(sqlu)
				End While
			End If
			RtnSq = True
		Catch ex As Exception
            ' Errors are rethrown with the method name added in front and the original kept as the
            ' inner exception, so the caller gets either True or an exception.
            Throw New Exception("J06003更33" & " " & ex.Message, ex)
		Finally
			' The reader is disposed whether the method succeeds or fails.
			If reader IsNot Nothing Then reader.Dispose()
		End Try
		Return RtnSq
	End Function

	''' <summary>
	''' Rebuilds the JISY07WK work table that J06003更33 reads, using the same gikbn1 insurer scope
	''' rule.
	''' </summary>
	Public Function J06003更41(ByVal gikbn1 As Integer) As Boolean
		Dim reader As OdbcDataReader = Nothing
		Dim RtnSq As Boolean = False

		' This deletes every JISY07WK row, not just those for this year or prefecture. It runs
		' outside the Try, so a failure here does not get the method name added to its message.
		_database.ExecuteSql("Delete From JISY07WK")
		Dim sql As String = "select "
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
		sql += " from JISY08F41C as tb1"
		'Skeyxが入力された行を対象にする
		sql += " " & " where tb1.NENDO =  " & "'" & FiscalYear & "'"
        sql += " " & " and  tb1.TCD =  " & PrefectureNumber.ToString()
        sql += " " & " and  ((tb1.HCD =  " & InsurerNumber.ToString() & "  and   " & gikbn1.ToString() & " = 0) or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString() & "= 1))"
        ' Rows with an empty J0010 are skipped, and HCD is limited to 1 through 299.
        sql += " " & " and  tb1.J0010<>''"
		sql += " " & " and  tb1.HCD between 001 and 299"
		' DIV is limited to 1 through 18, and each row's partner is the row at DIV+18. A row
		' qualifies if its own J0011 or its partner's J0011 is nonzero, so a row with zero J0011
		' is still copied when its partner has a value.
		sql += " " & " and  tb1.DIV between 01 and 18"

		'後期高齢
		sql += " " & " and  (tb1.J0011<>0  or " _
				  & " ( " _
				  & "(select " _
				  & "J0011 from JISY08F41C " _
				  & "where  " _
				  & "NENDO = tb1.NENDO  and  " _
				  & "TCD = tb1.TCD  and  " _
				  & "HCD = tb1.HCD  and  " _
				  & "DIV = tb1.DIV+18" _
				  & ") <>0" _
				  & ")) "
		Try
			reader = _database.ExecuteSql2(sql)
			If reader.HasRows Then
				Dim sqli As String
				While reader.Read = True
					'対象データが作成できたら、JISY07WKテーブルへ書込む 

					sqli = "insert into JISY07WK("
					sqli &= "  NENDO"
					sqli &= " ,TUKI"
					sqli &= " ,TCD"
					sqli &= " ,HCD"
					sqli &= " ,DIV"
					sqli &= " ,CHKKEY"
					sqli &= " ,J0001"
					sqli &= " ,J0002"
					sqli &= " ,J0003"
					sqli &= " ,J0004"
					sqli &= " ,J0040"
					sqli &= " ,J0041"
					sqli &= " ,J0042"
					sqli &= " ,J0044"
					sqli &= " ,J0045"
					sqli &= ")"

					sqli &= " values("
					sqli &= " " & SqlQuote(reader("tb1_NENDO"))
					' A null TUKI is written as SQL null. Other text values are quoted with
					' SqlQuote, and TCD, HCD and DIV go in unquoted.
					sqli &= "," + IIf(IsDBNull(reader("tb1_TUKI")), "null", SqlQuote(reader("tb1_TUKI")))
					sqli &= "," & reader("tb1_TCD").ToString
					sqli &= "," & reader("tb1_HCD").ToString
					sqli &= "," & reader("tb1_DIV").ToString
					sqli &= "," & SqlQuote(reader("tb1_CHKKEY"))
					sqli &= "," & SqlQuote(reader("tb1_J0001"))
					sqli &= "," & SqlQuote(reader("tb1_J0002"))
					sqli &= "," & SqlQuote(reader("tb1_J0003"))
					sqli &= "," & SqlQuote(reader("tb1_J0004"))
					' J0010 is stored in J0040, which J06003更33 later writes into the J3040
					' columns.
					sqli &= "," & SqlQuote(reader("tb1_J0010"))
					' J0041 is this row's J0011 minus J0014, plus the same difference read through
					' Refer2 from the DIV+18 row. For DIV 3 with 5000 and 1000, and DIV 21 with
					' 2000 and 500, it stores 4000 + 1500 = 5500.
					sqli &= "," & (reader("tb1_J0011") - reader("tb1_J0014") + Refer2("JISY08F41C", "J0011-J0014", "NENDO = " & SqlQuote(reader("tb1_NENDO")) & " And " _
																					& "TCD" & " = " & reader("tb1_TCD") & " And " _
																					& "HCD" & " = " & reader("tb1_HCD") & " And " _
																					& "DIV" & " = " & reader("tb1_DIV") + 18, "")).ToString()
					' J0042 and J0045 are inserted as 0. J0017 is carried into J0044, which
					' J06003更33 multiplies with J0041.
					sqli &= "," & 0 & "" 'J0042(給付割合の分子)
					sqli &= "," & reader("tb1_J0017").ToString & "" 'J0044(給付の割合の分母) '特例条件
					sqli &= "," & 0 & "" 'J0045(保健事業健診後期高齢者額（円）)

					sqli &= ");"
					_database.ExecuteSql(sqli)
				End While
			End If
			RtnSq = True
		Catch ex As Exception
            ' As in J06003更33, failures are rethrown with the method name added, so this method
            ' returns True or throws.
            Throw New Exception("J06003更41" & " " & ex.Message, ex)
        Finally
			If reader IsNot Nothing Then reader.Dispose()
		End Try
		Return RtnSq
	End Function

End Class
