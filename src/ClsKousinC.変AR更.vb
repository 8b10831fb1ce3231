' Recalculates derived amounts on 様式AR rows for one fiscal year and prefecture, and writes them
' back one row at a time. 変AR更 selects the rows in scope and reads four service amounts for each
' of six groups. It turns each group's sum into thousands and caps it with a value looked up in
' 様式ARTBL01 for the row's area code and year. The capped values also feed A012, unless the row's
' 入力フラグ is 1. ToSqlText quotes every text value placed into the UPDATE.
Imports System.Data.Odbc

Partial Public Class ClsKousinC

#Region "AR数式更新処理"
	''' <summary>
	''' Returns True once every selected row has been updated, including when no row is selected; a
	''' failure is rethrown rather than returned as False. gikbn1 sets the scope: 0 limits rows to
	''' InsurerNumber, and 1 takes each insurer whose 保険者マスタ row has SEL = 1. Any other value
	''' matches no rows, so nothing is updated.
	''' </summary>
	Public Function 変AR更(gikbn1 As Integer) As Boolean
		Dim OdrAR更 As OdbcDataReader = Nothing

		' Every column is aliased with a tb1_ prefix, and the loop reads values by these aliases,
		' so renaming an alias means renaming its read as well.
		Dim StrSQL_AR更 As String = "select "
		StrSQL_AR更 += " tb1.PKSEQ as tb1_PKSEQ"
		StrSQL_AR更 += ",tb1.年度 as tb1_年度"
		StrSQL_AR更 += ",tb1.都道府県番号 as tb1_都道府県番号"
		StrSQL_AR更 += ",tb1.保険者番号 as tb1_保険者番号"
		StrSQL_AR更 += ",tb1.A011 as tb1_A011"
		StrSQL_AR更 += ",tb1.A012 as tb1_A012"
		StrSQL_AR更 += ",tb1.入力フラグ as tb1_入力フラグ"
		StrSQL_AR更 += ",tb1.A201 as tb1_A201"
		StrSQL_AR更 += ",tb1.A202 as tb1_A202"
		StrSQL_AR更 += ",tb1.A203 as tb1_A203"
		StrSQL_AR更 += ",tb1.A291 as tb1_A291"
		StrSQL_AR更 += ",tb1.A292 as tb1_A292"
		StrSQL_AR更 += ",tb1.A293 as tb1_A293"
		StrSQL_AR更 += ",tb1.A024 as tb1_A024"
		StrSQL_AR更 += ",tb1.A025 as tb1_A025"
		StrSQL_AR更 += ",tb1.A026 as tb1_A026"
		StrSQL_AR更 += ",tb1.A204 as tb1_A204"
		StrSQL_AR更 += ",tb1.A205 as tb1_A205"
		StrSQL_AR更 += ",tb1.A206 as tb1_A206"
		StrSQL_AR更 += ",tb1.A294 as tb1_A294"
		StrSQL_AR更 += ",tb1.A295 as tb1_A295"
		StrSQL_AR更 += ",tb1.A296 as tb1_A296"
		StrSQL_AR更 += ",tb1.A212 as tb1_A212"
		StrSQL_AR更 += ",tb1.A222 as tb1_A222"
		StrSQL_AR更 += ",tb1.A232 as tb1_A232"
		StrSQL_AR更 += ",tb1.A242 as tb1_A242"
		StrSQL_AR更 += ",tb1.A302 as tb1_A302"
		StrSQL_AR更 += ",tb1.A312 as tb1_A312"
		StrSQL_AR更 += ",tb1.A322 as tb1_A322"
		StrSQL_AR更 += ",tb1.A332 as tb1_A332"
		StrSQL_AR更 += ",tb1.A082 as tb1_A082"
		StrSQL_AR更 += ",tb1.A092 as tb1_A092"
		StrSQL_AR更 += ",tb1.A102 as tb1_A102"
		StrSQL_AR更 += ",tb1.A112 as tb1_A112"
		StrSQL_AR更 += ",tb1.A252 as tb1_A252"
		StrSQL_AR更 += ",tb1.A262 as tb1_A262"
		StrSQL_AR更 += ",tb1.A272 as tb1_A272"
		StrSQL_AR更 += ",tb1.A282 as tb1_A282"
		StrSQL_AR更 += ",tb1.A392 as tb1_A392"
		StrSQL_AR更 += ",tb1.A402 as tb1_A402"
		StrSQL_AR更 += ",tb1.A412 as tb1_A412"
		StrSQL_AR更 += ",tb1.A422 as tb1_A422"
		StrSQL_AR更 += ",tb1.省令8条 as tb1_省令8条"
		StrSQL_AR更 += ",tb1.A081 as tb1_A081"
		StrSQL_AR更 += ",tb1.A091 as tb1_A091"
		StrSQL_AR更 += ",tb1.A101 as tb1_A101"
		StrSQL_AR更 += ",tb1.A111 as tb1_A111"
		StrSQL_AR更 += ",tb1.A211 as tb1_A211"
		StrSQL_AR更 += ",tb1.A221 as tb1_A221"
		StrSQL_AR更 += ",tb1.A231 as tb1_A231"
		StrSQL_AR更 += ",tb1.A241 as tb1_A241"
		StrSQL_AR更 += ",tb1.A251 as tb1_A251"
		StrSQL_AR更 += ",tb1.A261 as tb1_A261"
		StrSQL_AR更 += ",tb1.A271 as tb1_A271"
		StrSQL_AR更 += ",tb1.A281 as tb1_A281"
		StrSQL_AR更 += ",tb1.A301 as tb1_A301"
		StrSQL_AR更 += ",tb1.A311 as tb1_A311"
		StrSQL_AR更 += ",tb1.A321 as tb1_A321"
		StrSQL_AR更 += ",tb1.A331 as tb1_A331"
		StrSQL_AR更 += ",tb1.A391 as tb1_A391"
		StrSQL_AR更 += ",tb1.A401 as tb1_A401"
		StrSQL_AR更 += ",tb1.A411 as tb1_A411"
		StrSQL_AR更 += ",tb1.A421 as tb1_A421"
		StrSQL_AR更 += ",tb1.A431 as tb1_A431"
		StrSQL_AR更 += ",tb1.A432 as tb1_A432"
		StrSQL_AR更 += ",tb1.A433 as tb1_A433"
		StrSQL_AR更 += ",tb1.A441 as tb1_A441"
		StrSQL_AR更 += ",tb1.A442 as tb1_A442"
		StrSQL_AR更 += ",tb1.A451 as tb1_A451"
		StrSQL_AR更 += ",tb1.A452 as tb1_A452"
		StrSQL_AR更 += ",tb1.A461 as tb1_A461"
		StrSQL_AR更 += ",tb1.A462 as tb1_A462"
		StrSQL_AR更 += ",tb1.A471 as tb1_A471"
		StrSQL_AR更 += ",tb1.A472 as tb1_A472"
		StrSQL_AR更 += " from 様式AR as tb1"

		' gikbn1 is written into both branches as a literal, so the database decides which branch
		' applies. With 0 only the first test can hold; with 1 only the second can, which compares
		' the scalar SEL from 保険者マスタ matched on TCD and HCD.
		StrSQL_AR更 += "  where " _
		 & "tb1.年度 =  '" & FiscalYear & "' " _
		 & " and " _
		 & " tb1.都道府県番号 =  " & PrefectureNumber.ToString() & " " _
		 & " and " _
		 & " (( " & gikbn1.ToString() & " = 0 " _
		 & " and " _
		 & " tb1.保険者番号 =  " & InsurerNumber.ToString() & ")" _
		 & " or " _
		 & " ( " & gikbn1.ToString() & "= 1 " _
		 & " and " _
		 & "  (select SEL from 保険者マスタ where " _
		 & " TCD = tb1.都道府県番号 " _
		 & " and " _
		 & " HCD = tb1.保険者番号)" _
		 & " = 1)) " _
		 & ""

		Try
			' The reader stays open for the whole loop, and each row is updated through
			' _database.ExecuteSql before the next Read.
			OdrAR更 = _database.ExecuteSql2(StrSQL_AR更)

			If OdrAR更.HasRows Then
				Dim strSQL3 As String
				Do While OdrAR更.Read()
					'''''対象データ取得
					Dim wﾈﾝﾄﾞ As Date
					Dim w都道府県番号 As Decimal
					Dim w保険者番号 As Decimal
					Dim wservice_1 As Decimal
					Dim wservice_2 As Decimal
					Dim wservice_3 As Decimal
					Dim wservice_4 As Decimal
					Dim wservice_5 As Decimal
					Dim wservice_6 As Decimal
					Dim wservice_7 As Decimal
					Dim wservice_8 As Decimal
					Dim wservice_9 As Decimal
					Dim wservice_10 As Decimal
					Dim wservice_11 As Decimal
					Dim wservice_12 As Decimal
					Dim wservice_13 As Decimal
					Dim wservice_14 As Decimal
					Dim wservice_15 As Decimal
					Dim wservice_16 As Decimal
					Dim wservice_17 As Decimal
					Dim wservice_18 As Decimal
					Dim wservice_19 As Decimal
					Dim wservice_20 As Decimal
					Dim wservice_21 As Decimal
					Dim wservice_22 As Decimal
					Dim wservice_23 As Decimal
					Dim wservice_24 As Decimal

					wﾈﾝﾄﾞ = OdrAR更("tb1_年度")
					w都道府県番号 = OdrAR更("tb1_都道府県番号")
					w保険者番号 = OdrAR更("tb1_保険者番号")
					' Amounts 1–4 feed WA201, 5–8 WA204, 9–12 WA024, 13–16 WA205, 17–20 WA206 and
					' 21–24 WA431. Each value is assigned straight from the reader into a Decimal,
					' so a null amount fails the conversion and ends the whole run through the
					' Catch.
					wservice_1 = OdrAR更("tb1_A212")
					wservice_2 = OdrAR更("tb1_A222")
					wservice_3 = OdrAR更("tb1_A232")
					wservice_4 = OdrAR更("tb1_A242")
					wservice_5 = OdrAR更("tb1_A302")
					wservice_6 = OdrAR更("tb1_A312")
					wservice_7 = OdrAR更("tb1_A322")
					wservice_8 = OdrAR更("tb1_A332")
					wservice_9 = OdrAR更("tb1_A082")
					wservice_10 = OdrAR更("tb1_A092")
					wservice_11 = OdrAR更("tb1_A102")
					wservice_12 = OdrAR更("tb1_A112")
					wservice_13 = OdrAR更("tb1_A252")
					wservice_14 = OdrAR更("tb1_A262")
					wservice_15 = OdrAR更("tb1_A272")
					wservice_16 = OdrAR更("tb1_A282")
					wservice_17 = OdrAR更("tb1_A392")
					wservice_18 = OdrAR更("tb1_A402")
					wservice_19 = OdrAR更("tb1_A412")
					wservice_20 = OdrAR更("tb1_A422")
					wservice_21 = OdrAR更("tb1_A442")
					wservice_22 = OdrAR更("tb1_A452")
					wservice_23 = OdrAR更("tb1_A462")
					wservice_24 = OdrAR更("tb1_A472")

					'添字ｾｯﾄ（地域区分ｺｰﾄﾞ）
					Dim w地域区分ｺｰﾄﾞ As Decimal = Refer2("様式X1", "X024", "年度 = '" & wﾈﾝﾄﾞ & "' And 都道府県番号 = " & w都道府県番号 & " And 保険者番号 = " & w保険者番号, "")

					' Adds four amounts, divides by 1000 and rounds to whole units through
					' _commonHelper.Round. For example, 100,000 + 50,000 + 60,000 + 40,000 =
					' 250,000, which gives 250.
					Dim WA201 As Decimal = _commonHelper.Round((wservice_1 + wservice_2 + wservice_3 + wservice_4) / 1000, 0, enmRoundType.ROUND_OFF)
					' The cap is the TBL03 column of the 様式ARTBL01 row whose SH to EH range
					' contains the area code for the same year. It is looked up only when the
					' total is positive and is 0 otherwise. The other groups use TBL05, TBL02,
					' TBL04, TBL06 and TBL01 in the same way.
					Dim WA291 As Decimal = If(WA201 > 0, Refer2("様式ARTBL01", "TBL03", w地域区分ｺｰﾄﾞ & " >= SH And " & w地域区分ｺｰﾄﾞ & " <= EH And NENDO = '" & wﾈﾝﾄﾞ & "'", ""), 0)
					' Keeps the smaller of total and cap. A total of 250 with a cap of 180 gives
					' 180, while a total of 120 gives 120. A zero total gives 0, because the cap
					' is then 0 as well.
					Dim w理上A201 As Decimal = If(WA201 >= WA291, WA291, WA201)

					Dim WA204 As Decimal = _commonHelper.Round((wservice_5 + wservice_6 + wservice_7 + wservice_8) / 1000, 0, enmRoundType.ROUND_OFF)
					Dim WA294 As Decimal = If(WA204 > 0, Refer2("様式ARTBL01", "TBL05", w地域区分ｺｰﾄﾞ & " >= SH And " & w地域区分ｺｰﾄﾞ & " <= EH And NENDO = '" & wﾈﾝﾄﾞ & "'", ""), 0)
					Dim w理上A204 As Decimal = If(WA204 >= WA294, WA294, WA204)

					Dim WA024 As Decimal = _commonHelper.Round((wservice_9 + wservice_10 + wservice_11 + wservice_12) / 1000, 0, enmRoundType.ROUND_OFF)
					Dim WA025 As Decimal = If(WA024 > 0, Refer2("様式ARTBL01", "TBL02", w地域区分ｺｰﾄﾞ & " >= SH And " & w地域区分ｺｰﾄﾞ & " <= EH And NENDO = '" & wﾈﾝﾄﾞ & "'", ""), 0)
					Dim w理上A024 As Decimal = If(WA024 >= WA025, WA025, WA024)

					Dim WA205 As Decimal = _commonHelper.Round((wservice_13 + wservice_14 + wservice_15 + wservice_16) / 1000, 0, enmRoundType.ROUND_OFF)
					Dim WA295 As Decimal = If(WA205 > 0, Refer2("様式ARTBL01", "TBL04", w地域区分ｺｰﾄﾞ & " >= SH And " & w地域区分ｺｰﾄﾞ & " <= EH And NENDO = '" & wﾈﾝﾄﾞ & "'", ""), 0)
					Dim w理上A205 As Decimal = If(WA205 >= WA295, WA295, WA205)

					Dim WA206 As Decimal = _commonHelper.Round((wservice_17 + wservice_18 + wservice_19 + wservice_20) / 1000, 0, enmRoundType.ROUND_OFF)
					Dim WA296 As Decimal = If(WA206 > 0, Refer2("様式ARTBL01", "TBL06", w地域区分ｺｰﾄﾞ & " >= SH And " & w地域区分ｺｰﾄﾞ & " <= EH And NENDO = '" & wﾈﾝﾄﾞ & "'", ""), 0)
					Dim w理上A206 As Decimal = If(WA206 >= WA296, WA296, WA206)

					Dim WA431 As Decimal = _commonHelper.Round((wservice_21 + wservice_22 + wservice_23 + wservice_24) / 1000, 0, enmRoundType.ROUND_OFF)
					Dim WA432 As Decimal = If(WA431 > 0, Refer2("様式ARTBL01", "TBL01", w地域区分ｺｰﾄﾞ & " >= SH And " & w地域区分ｺｰﾄﾞ & " <= EH And NENDO = '" & wﾈﾝﾄﾞ & "'", ""), 0)
					Dim w理上A431 As Decimal = If(WA431 >= WA432, WA432, WA431)


					' Null text columns become empty strings, so they are written back as ''
					' rather than NULL. Other values are written back unchanged apart from the
					' quote doubling done by ToSqlText.
					Dim wA081 As String = If(IsDBNull(OdrAR更("tb1_A081")) = True, "", OdrAR更("tb1_A081"))
					Dim wA091 As String = If(IsDBNull(OdrAR更("tb1_A091")) = True, "", OdrAR更("tb1_A091"))
					Dim wA101 As String = If(IsDBNull(OdrAR更("tb1_A101")) = True, "", OdrAR更("tb1_A101"))
					Dim wA111 As String = If(IsDBNull(OdrAR更("tb1_A111")) = True, "", OdrAR更("tb1_A111"))
					Dim wA211 As String = If(IsDBNull(OdrAR更("tb1_A211")) = True, "", OdrAR更("tb1_A211"))
					Dim wA221 As String = If(IsDBNull(OdrAR更("tb1_A221")) = True, "", OdrAR更("tb1_A221"))
					Dim wA231 As String = If(IsDBNull(OdrAR更("tb1_A231")) = True, "", OdrAR更("tb1_A231"))
					Dim wA241 As String = If(IsDBNull(OdrAR更("tb1_A241")) = True, "", OdrAR更("tb1_A241"))
					Dim wA251 As String = If(IsDBNull(OdrAR更("tb1_A251")) = True, "", OdrAR更("tb1_A251"))
					Dim wA261 As String = If(IsDBNull(OdrAR更("tb1_A261")) = True, "", OdrAR更("tb1_A261"))
					Dim wA271 As String = If(IsDBNull(OdrAR更("tb1_A271")) = True, "", OdrAR更("tb1_A271"))
					Dim wA281 As String = If(IsDBNull(OdrAR更("tb1_A281")) = True, "", OdrAR更("tb1_A281"))
					Dim wA301 As String = If(IsDBNull(OdrAR更("tb1_A301")) = True, "", OdrAR更("tb1_A301"))
					Dim wA311 As String = If(IsDBNull(OdrAR更("tb1_A311")) = True, "", OdrAR更("tb1_A311"))
					Dim wA321 As String = If(IsDBNull(OdrAR更("tb1_A321")) = True, "", OdrAR更("tb1_A321"))
					Dim wA331 As String = If(IsDBNull(OdrAR更("tb1_A331")) = True, "", OdrAR更("tb1_A331"))
					Dim wA391 As String = If(IsDBNull(OdrAR更("tb1_A391")) = True, "", OdrAR更("tb1_A391"))
					Dim wA401 As String = If(IsDBNull(OdrAR更("tb1_A401")) = True, "", OdrAR更("tb1_A401"))
					Dim wA411 As String = If(IsDBNull(OdrAR更("tb1_A411")) = True, "", OdrAR更("tb1_A411"))
					Dim wA421 As String = If(IsDBNull(OdrAR更("tb1_A421")) = True, "", OdrAR更("tb1_A421"))
					Dim wA441 As String = If(IsDBNull(OdrAR更("tb1_A441")) = True, "", OdrAR更("tb1_A441"))
					Dim wA451 As String = If(IsDBNull(OdrAR更("tb1_A451")) = True, "", OdrAR更("tb1_A451"))
					Dim wA461 As String = If(IsDBNull(OdrAR更("tb1_A461")) = True, "", OdrAR更("tb1_A461"))
					Dim wA471 As String = If(IsDBNull(OdrAR更("tb1_A471")) = True, "", OdrAR更("tb1_A471"))

					'対象データをUPDATE
					strSQL3 = "UPDATE 様式AR SET "
					' A011 receives the same area code that drove every SH to EH lookup above,
					' written as a bare number.
					strSQL3 = strSQL3 & " A011 =  " & w地域区分ｺｰﾄﾞ
					' A012 is recomputed only when 入力フラグ is not 1, as the sum of the six capped
					' values (e.g. 180 + 120 + 0 + 0 + 0 + 0 = 300). When 入力フラグ is 1, the row's
					' current A012 is written back unchanged.
					strSQL3 += ",A012 =  " & If(OdrAR更("tb1_入力フラグ") <> 1, (w理上A431 + w理上A024 + w理上A201 + w理上A205 + w理上A204 + w理上A206), OdrAR更("tb1_A012"))
					' Each group writes its total, cap and capped value into three columns, and
					' those columns do not always follow the variable names. WA201 fills
					' A201–A203, WA204 fills A291–A293, WA024 fills A024–A026, WA205 fills
					' A204–A206, WA206 fills A294–A296, and WA431 fills A431–A433.
					strSQL3 += ",A201 =  " & WA201
					strSQL3 += ",A202 =  " & WA291
					strSQL3 += ",A203 =  " & w理上A201
					strSQL3 += ",A291 =  " & WA204
					strSQL3 += ",A292 =  " & WA294
					strSQL3 += ",A293 =  " & w理上A204
					strSQL3 += ",A024 =  " & WA024
					strSQL3 += ",A025 =  " & WA025
					strSQL3 += ",A026 =  " & w理上A024
					strSQL3 += ",A204 =  " & WA205
					strSQL3 += ",A205 =  " & WA295
					strSQL3 += ",A206 =  " & w理上A205
					strSQL3 += ",A294 =  " & WA206
					strSQL3 += ",A295 =  " & WA296
					strSQL3 += ",A296 =  " & w理上A206
					' 省令8条 is replaced by the value Refer returns for column 変更 of 算定省令, using the
					' row's year, prefecture and insurer.
					strSQL3 += ",省令8条 =  '" & ToSqlText(Refer("算定省令", "変更", "NENDO = '" & wﾈﾝﾄﾞ & "' And TCD = " & w都道府県番号 & " And HCD = " & w保険者番号, "")) & "'"
					strSQL3 += ",A081 = '" & ToSqlText(wA081) & "'"
					strSQL3 += ",A091 = '" & ToSqlText(wA091) & "'"
					strSQL3 += ",A101 = '" & ToSqlText(wA101) & "'"
					strSQL3 += ",A111 = '" & ToSqlText(wA111) & "'"
					strSQL3 += ",A211 = '" & ToSqlText(wA211) & "'"
					strSQL3 += ",A221 = '" & ToSqlText(wA221) & "'"
					strSQL3 += ",A231 = '" & ToSqlText(wA231) & "'"
					strSQL3 += ",A241 = '" & ToSqlText(wA241) & "'"
					strSQL3 += ",A251 = '" & ToSqlText(wA251) & "'"
					strSQL3 += ",A261 = '" & ToSqlText(wA261) & "'"
					strSQL3 += ",A271 = '" & ToSqlText(wA271) & "'"
					strSQL3 += ",A281 = '" & ToSqlText(wA281) & "'"
					strSQL3 += ",A301 = '" & ToSqlText(wA301) & "'"
					strSQL3 += ",A311 = '" & ToSqlText(wA311) & "'"
					strSQL3 += ",A321 = '" & ToSqlText(wA321) & "'"
					strSQL3 += ",A331 = '" & ToSqlText(wA331) & "'"
					strSQL3 += ",A391 = '" & ToSqlText(wA391) & "'"
					strSQL3 += ",A401 = '" & ToSqlText(wA401) & "'"
					strSQL3 += ",A411 = '" & ToSqlText(wA411) & "'"
					strSQL3 += ",A421 = '" & ToSqlText(wA421) & "'"
					strSQL3 += ",A431 =  " & WA431
					strSQL3 += ",A432 =  " & WA432
					strSQL3 += ",A433 =  " & w理上A431
					strSQL3 += ",A441 = '" & ToSqlText(wA441) & "'"
					strSQL3 += ",A451 = '" & ToSqlText(wA451) & "'"
					strSQL3 += ",A461 = '" & ToSqlText(wA461) & "'"
					strSQL3 += ",A471 = '" & ToSqlText(wA471) & "'"

					' The update targets only the row with the PKSEQ just read.
					strSQL3 += " where PKSEQ = " & OdrAR更("tb1_PKSEQ") & ";"
					_database.ExecuteSql(strSQL3)
				Loop
			End If
			Return True

		Catch ex As Exception
			' The method name is prefixed to the message and the original exception is kept as
			' InnerException. Updates already run for earlier rows are not undone here.
			Throw New Exception("変AR更 " & ex.Message, ex)
		Finally
			' Runs on success and on failure alike, so the reader is disposed even when an update
			' throws partway through the loop.
			If OdrAR更 IsNot Nothing Then
				OdrAR更.Dispose()
			End If
		End Try
	End Function

	''' <summary>
	''' Concatenating with an empty string turns Nothing into "" and turns any object into text.
	''' Each single quote is then doubled so the value can sit between the quotes the UPDATE places
	''' around it; for example, it's becomes it''s.
	''' </summary>
	Private Shared Function ToSqlText(value As Object) As String
		Return ("" & value).Replace("'", "''")
	End Function
#End Region

End Class
