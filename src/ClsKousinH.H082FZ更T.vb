' Recomputes derived code columns for every HENY092F21 row of the current fiscal year, prefecture
' and insurer. Each selected row's DIV picks a code from 地単コード through Refer. That code is written
' to H0001, split into H0002 to H0004, and used with Refer2 to look up an adjustment rate in 附表事業名
' for H0017. Updates run one per row through _database while the select reader is still open, and
' the function returns True once every row is processed.
Imports System.Data.Odbc

Partial Public Class ClsKousinH

	Function H082FZ更T() As Boolean
		Dim myReader As OdbcDataReader = Nothing
		' Starts as False; only a completed pass reaches the True assignment, and any failure
		' leaves through the rethrow instead.
		H082FZ更T = False
		Dim strSQL As String
		strSQL = "select "
		strSQL = strSQL & " tb1.PKSEQ as tb1_PKSEQ"
		strSQL = strSQL & ",tb1.H0001 as tb1_H0001"
		strSQL = strSQL & ",tb1.DIV as tb1_DIV"
		strSQL = strSQL & ",tb1.NENDO as tb1_NENDO"
		strSQL = strSQL & ",tb1.TCD as tb1_TCD"
		strSQL = strSQL & ",tb1.HCD as tb1_HCD"
		strSQL = strSQL & ",tb1.H0002 as tb1_H0002"
		strSQL = strSQL & ",tb1.H0003 as tb1_H0003"
		strSQL = strSQL & ",tb1.H0004 as tb1_H0004"
		strSQL = strSQL & ",tb1.H0017 as tb1_H0017"
		strSQL = strSQL & " from HENY092F21 as tb1"
		' NENDO is matched as quoted text, while TCD and HCD below are placed unquoted, as
		' numbers.
		strSQL = strSQL & "  where tb1.NENDO =  '" & FiscalYear & "' "
		strSQL = strSQL & " and " & " tb1.TCD =  " & PrefectureNumber.ToString & " "
		strSQL = strSQL & " and " & " tb1.HCD =  " & InsurerNumber.ToString
		Try
			myReader = _database.ExecuteSql2(strSQL)
			With myReader
				Dim wk1 As String
				Dim strSQL1 As String
				' With no matching rows nothing is updated, yet the function still reports True.
				If .HasRows Then
					Do Until .Read = False
						' DIV is compared as text in four bands of fifteen, alternating CD1 and
						' CD2 with offsets 00, 15, 30 and 45; for example, "17" reads column
						' CD22 (CD2 and 17 - 15). A DIV outside "01"–"60" gives an empty code.
						wk1 = If((.Item("tb1_DIV") >= "01" And .Item("tb1_DIV") <= "15"), Refer("地単コード", "CD1" & (.Item("tb1_DIV") - 0), "NENDO = '" & .Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & .Item("tb1_TCD") & " And " & "HCD" & " = " & .Item("tb1_HCD") & " And " & "HJKBN" & " = " & "1" & " And " & "DIV" & " = " & "5", ""), If((.Item("tb1_DIV") >= "16" And .Item("tb1_DIV") <= "30"), Refer("地単コード", "CD2" & (.Item("tb1_DIV") - 15), "NENDO = '" & .Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & .Item("tb1_TCD") & " And " & "HCD" & " = " & .Item("tb1_HCD") & " And " & "HJKBN" & " = " & "1" & " And " & "DIV" & " = " & "5", ""), If((.Item("tb1_DIV") >= "31" And .Item("tb1_DIV") <= "45"), Refer("地単コード", "CD1" & (.Item("tb1_DIV") - 30), "NENDO = '" & .Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & .Item("tb1_TCD") & " And " & "HCD" & " = " & .Item("tb1_HCD") & " And " & "HJKBN" & " = " & "1" & " And " & "DIV" & " = " & "5", ""), If((.Item("tb1_DIV") >= "46" And .Item("tb1_DIV") <= "60"), Refer("地単コード", "CD2" & (.Item("tb1_DIV") - 45), "NENDO = '" & .Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & .Item("tb1_TCD") & " And " & "HCD" & " = " & .Item("tb1_HCD") & " And " & "HJKBN" & " = " & "1" & " And " & "DIV" & " = " & "5", ""), ""))))
						strSQL1 = "UPDATE HENY092F21 SET "
						' Repeats the lookup that built wk1, so H0001 receives the same code, with
						' single quotes doubled for the SQL literal.
						strSQL1 = strSQL1 & " H0001 =  '" & Replace(If((.Item("tb1_DIV") >= "01" And .Item("tb1_DIV") <= "15"), Refer("地単コード", "CD1" & (.Item("tb1_DIV") - 0), "NENDO = '" & .Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & .Item("tb1_TCD") & " And " & "HCD" & " = " & .Item("tb1_HCD") & " And " & "HJKBN" & " = " & "1" & " And " & "DIV" & " = " & "5", ""), If((.Item("tb1_DIV") >= "16" And .Item("tb1_DIV") <= "30"), Refer("地単コード", "CD2" & (.Item("tb1_DIV") - 15), "NENDO = '" & .Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & .Item("tb1_TCD") & " And " & "HCD" & " = " & .Item("tb1_HCD") & " And " & "HJKBN" & " = " & "1" & " And " & "DIV" & " = " & "5", ""), If((.Item("tb1_DIV") >= "31" And .Item("tb1_DIV") <= "45"), Refer("地単コード", "CD1" & (.Item("tb1_DIV") - 30), "NENDO = '" & .Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & .Item("tb1_TCD") & " And " & "HCD" & " = " & .Item("tb1_HCD") & " And " & "HJKBN" & " = " & "1" & " And " & "DIV" & " = " & "5", ""), If((.Item("tb1_DIV") >= "46" And .Item("tb1_DIV") <= "60"), Refer("地単コード", "CD2" & (.Item("tb1_DIV") - 45), "NENDO = '" & .Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & .Item("tb1_TCD") & " And " & "HCD" & " = " & .Item("tb1_HCD") & " And " & "HJKBN" & " = " & "1" & " And " & "DIV" & " = " & "5", ""), "")))), "'", "''") & "'"
						' H0002 to H0004 take two-character slices from positions 2, 4 and 6; for
						' a code "abcdefg" they get "bc", "de" and "fg", and a shorter code yields
						' shorter or empty slices.
						strSQL1 = strSQL1 & ",H0002 =  '" & Replace(Mid(wk1, 2, 2), "'", "''") & "'"
						strSQL1 = strSQL1 & ",H0003 =  '" & Replace(Mid(wk1, 4, 2), "'", "''") & "'"
						strSQL1 = strSQL1 & ",H0004 =  '" & Replace(Mid(wk1, 6, 2), "'", "''") & "'"
						' The rate found for this code is rounded to four decimal places with
						' ROUND_OFF and written unquoted, as a number.
						strSQL1 = strSQL1 & ",H0017 =  " & _commonHelper.Round(Refer2("附表事業名", "調整率", "NENDO = '" & .Item("tb1_NENDO") & "'" & " And " & "区分" & " = " & "1" & " And " & "CD" & " = " & "'" & wk1 & "'", ""), 4, enmRoundType.ROUND_OFF)
						' PKSEQ pins each update to the row just read.
						strSQL1 += " where PKSEQ = " & .Item("tb1_PKSEQ") & ";"
						_database.ExecuteSql(strSQL1)
					Loop
				End If
			End With
			H082FZ更T = True
		Catch ex As Exception
			' Puts the method name in front of the message and keeps the original exception as the
			' inner exception.
			Throw New Exception("H082FZ更T " & ex.Message, ex)
		Finally
			' Runs on both success and failure; myReader is still Nothing if ExecuteSql2 threw
			' before returning.
			If myReader IsNot Nothing Then myReader.Dispose()
		End Try
	End Function

End Class
