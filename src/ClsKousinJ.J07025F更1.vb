' Recomputes grant figures in JISY08F21A for the class's FiscalYear and PrefectureNumber, then
' writes each row back. It selects the matching rows and, for each one, looks up its fixed rate
' and copied amounts in JISY08F21C by NENDO, TCD, HCD and DIV. It also reads an incentive rate
' from 基礎率 through Refer2 and Refer. It derives candidate amounts with round-down arithmetic
' through _common.Round, and issues one UPDATE per row keyed by PKSEQ through _database while the
' reader stays open.
Imports System.Data.Odbc
Imports KLTAPP00.ClsUserInfo
Imports System.Web.UI.WebControls.Expressions
Imports System.Web.UI
Imports System.Web
Imports System.Drawing.Drawing2D

Partial Public Class ClsKousinJ
	''' <summary>
	''' When gikbn1 is 0, only the row for InsurerNumber is updated. When it is 1, every insurer
	''' whose 保険者マスタ.SEL is 1 is updated. Any other value matches no rows. The function returns True
	''' once the loop ends, and errors are thrown rather than returned as False.
	''' </summary>
	Public Function J07025F更1(gikbn1 As Integer) As Boolean
		Dim dr As OdbcDataReader = Nothing
		Dim sSql As String
		Dim sSql1 As String
		J07025F更1 = False
		sSql = "select "
		sSql = sSql & " tb1.PKSEQ as tb1_PKSEQ"							'PKSEQ
		sSql = sSql & ",tb1.NENDO as tb1_NENDO"							'年度
		sSql = sSql & ",tb1.TUKI as tb1_TUKI"							'月
		sSql = sSql & ",tb1.TCD as tb1_TCD"								'レセプト電算処理システムの都道府県番号+2桁0詰
		sSql = sSql & ",tb1.HCD as tb1_HCD"								'レセプト電算処理システムの保険者番号
		sSql = sSql & ",tb1.DIV as tb1_DIV"								'処理区分で、「1」~「9」
		sSql = sSql & ",tb1.CHKKEY as tb1_CHKKEY"						'チェックキー
		sSql = sSql & ",tb1.J0001 as tb1_J0001"							'①事業交付金　現年度分請求額1
		sSql = sSql & ",tb1.J0002 as tb1_J0002"							'①事業交付金　現年度分請求額2
		sSql = sSql & ",tb1.J0003 as tb1_J0003"							'①事業交付金　過年度分請求額
		sSql = sSql & ",tb1.J0004 as tb1_J0004"							'①事業交付金　還付額
		sSql = sSql & ",tb1.J0010 as tb1_J0010"							'②保険者機能強化推進交付金　交付額
		sSql = sSql & ",tb1.J0011 as tb1_J0011"							'総額（１＋２）
		sSql = sSql & ",tb1.J0012 as tb1_J0012"							'イ）介護予防・生活支援サービス事業費
		sSql = sSql & ",tb1.J0013 as tb1_J0013"							'ア）認知症施策推進事業費
		sSql = sSql & ",tb1.J0014 as tb1_J0014"							'２	 ロ）一般介護予防事業費
		sSql = sSql & ",tb1.J0015 as tb1_J0015"							'３	 ハ）包括的支援事業（地域ケア会議推進事業を除く）・任意事業費
		sSql = sSql & ",tb1.J0016 as tb1_J0016"							'４	 ニ）地域ケア会議推進事業費
		sSql = sSql & ",tb1.J0017 as tb1_J0017"							'定率（保険者機能強化推進交付金）
		sSql = sSql & ",tb1.J0018 as tb1_J0018"							'保険者機能強化推進交付金　要望額
		sSql = sSql & ",tb1.J0019 as tb1_J0019"							'調整前の保険者機能強化推進交付金が最大となる者
		sSql = sSql & " from JISY08F21A as tb1"							'事務費支払申請書③個人情報
		' The trailing range keeps HCD within 1 to 299, because 001 is read as a number.
		sSql = sSql & "  where tb1.NENDO = " & " '" & FiscalYear & "' " _
					& " and " & " tb1.TCD = " & " " & PrefectureNumber.ToString & " " _
					& " and " & " ((tb1.HCD = " & " " & InsurerNumber.ToString & " " & " and " & "  " & gikbn1.ToString & " = 0) or ( " _
					& "(select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " _
					& gikbn1.ToString & "= 1)) " _
					& " and  tb1.HCD between 001 and 299 "
		Try
			dr = _database.ExecuteSql2(sSql)
			If dr.HasRows Then
				While dr.Read
					Dim gNENDO As Date = dr("tb1_NENDO")								'年度
					Dim gJ0011 As Decimal = dr("tb1_J0011")								'総額（１＋２）
					Dim gJ0012 As Decimal = dr("tb1_J0012")								'イ）介護予防・生活支援サービス事業費
					Dim gJ0014 As Decimal = dr("tb1_J0014")								'２	 ロ）一般介護予防事業費
					Dim gJ0015 As Decimal = dr("tb1_J0015")								'３	 ハ）包括的支援事業（地域ケア会議推進事業を除く）・任意事業費
					Dim gJ0016 As Decimal = dr("tb1_J0016")								'４	 ニ）地域ケア会議推進事業費
					' Each lookup filters on the current row's own key values, which are
					' concatenated directly into the condition.
					Dim gJ0017 As Decimal = Refer2("JISY08F21C", "J0017", "NENDO = '" & dr("tb1_NENDO") & "'" _
							& " And TCD = " & dr("tb1_TCD") & " And HCD = " & dr("tb1_HCD") & " And DIV = " & dr("tb1_DIV"), "")		'定率（保険者機能強化推進交付金）
					'効率性インセンティブ交付率
					Dim gRITU As Decimal = Refer2( _
						"基礎率" _
						, "率" _
						, "年度 = '" & gNENDO & "' And 区分コード = " & "09" _
						, "" _
						)
					' Example: J0011 = 1,000,000, J0014 = 200,000 and J0017 = 0.5 give
					' floor(800,000 × 0.5) = 400,000. The format-then-CDec round trip keeps the
					' already rounded whole value.
					Dim gJ0013 As Decimal = CDec(String.Format("{0:###,###,###,##0}", _common.Round((gJ0011 - gJ0014) * gJ0017, 0, enmRoundType.ROUND_DOWN)))
					Dim gJ0010 As Decimal = CDec(String.Format("{0:###,###,###,##0}", _common.Round(gJ0013 * 9 / 10, 0, enmRoundType.ROUND_DOWN)))                          '②保険者機能強化推進交付金　交付額
					Dim gJ0018 As Decimal = CDec(String.Format("{0:###,###,###,##0}", _common.Round(gJ0013 * gRITU, 0, enmRoundType.ROUND_DOWN)))  '保険者機能強化推進交付金　要望額
					' Continuing the example with gRITU = 0.1: gJ0010 = 360,000 and gJ0018 =
					' 40,000, so gJ0010a = 400,000.
					Dim gJ0010a As Decimal = gJ0010 + gJ0018
					' With J0016 = 30,000: floor(800,000 × 9/10) + 30,000 = 750,000.
					Dim gJ0010b As Decimal = CDec(String.Format("{0:###,###,###,##0}", _common.Round((gJ0011 - gJ0014) * 9 / 10, 0, enmRoundType.ROUND_DOWN) + gJ0016))
					' A zero base yields 0 instead of dividing by zero. Otherwise the ratio is
					' rounded to 8 decimals, for example 750,000 / 800,000 = 0.9375.
					Dim gJ0010c As Decimal = CDec(If((gJ0011 - gJ0014) = 0, 0, String.Format("{0:###,###,###,##0.00000000}", _common.Round(gJ0010b / (gJ0011 - gJ0014), 8, enmRoundType.ROUND_OFF))))
					' In the example, floor(0.9375 × 400,000) = 375,000.
					Dim gJ0018a As Decimal = CDec(String.Format("{0:###,###,###,##0}", _common.Round(gJ0010c * gJ0013, 0, enmRoundType.ROUND_DOWN)))                        '要望額
					Dim gJ0018b As Decimal = CDec(String.Format("{0:###,###,###,##0}", _common.Round(gJ0012 * gJ0017, 0, enmRoundType.ROUND_DOWN)))

					' DIV 1–9 picks gJ0010a and DIV 10–18 picks gJ0018a. Any other DIV picks
					' gJ0018b, the rate applied to item イ only.
					Dim gJ0019 As Decimal = If(dr("tb1_DIV") >= 1 And dr("tb1_DIV") <= 9, gJ0010a, If(dr("tb1_DIV") >= 10 And dr("tb1_DIV") <= 18, gJ0018a, gJ0018b))        '調整前の保険者機能強化推進交付金が最大となる者
					sSql1 = "UPDATE JISY08F21A SET "
					' J0001 through J0010 are copied from the matching JISY08F21C row. Quotes are
					' doubled so each value stays inside its SQL string literal.
					sSql1 = sSql1 & " J0001 = " & " '" & (Refer("JISY08F21C", "J0001", "NENDO = '" & dr("tb1_NENDO") & "'" _
									& " And TCD = " & dr("tb1_TCD") & " And HCD = " & dr("tb1_HCD") & " And DIV = " & dr("tb1_DIV"), "") & "").Replace("'", "''") & "'"
					sSql1 = sSql1 & ",J0002 = " & " '" & (Refer("JISY08F21C", "J0002", "NENDO = '" & dr("tb1_NENDO") & "'" _
									& " And TCD = " & dr("tb1_TCD") & " And HCD = " & dr("tb1_HCD") & " And DIV = " & dr("tb1_DIV"), "") & "").Replace("'", "''") & "'"
					sSql1 = sSql1 & ",J0003 = " & " '" & (Refer("JISY08F21C", "J0003", "NENDO = '" & dr("tb1_NENDO") & "'" _
									& " And TCD = " & dr("tb1_TCD") & " And HCD = " & dr("tb1_HCD") & " And DIV = " & dr("tb1_DIV"), "") & "").Replace("'", "''") & "'"
					sSql1 = sSql1 & ",J0004 = " & " '" & (Refer("JISY08F21C", "J0004", "NENDO = '" & dr("tb1_NENDO") & "'" _
									& " And TCD = " & dr("tb1_TCD") & " And HCD = " & dr("tb1_HCD") & " And DIV = " & dr("tb1_DIV"), "") & "").Replace("'", "''") & "'"
					sSql1 = sSql1 & ",J0010 = " & " '" & (Refer("JISY08F21C", "J0010", "NENDO = '" & dr("tb1_NENDO") & "'" _
									& " And TCD = " & dr("tb1_TCD") & " And HCD = " & dr("tb1_HCD") & " And DIV = " & dr("tb1_DIV"), "") & "").Replace("'", "''") & "'"
					' The stored J0013 is the total minus items イ, ロ and ハ, not the rate-based
					' gJ0013 computed above.
					sSql1 = sSql1 & ",J0013 =  " & gJ0011 - gJ0012 - gJ0014 - gJ0015
					sSql1 = sSql1 & ",J0017 =  " & gJ0017			'定率（保険者機能強化推進交付金）
					sSql1 = sSql1 & ",J0018 =  " & gJ0013			'保険者機能強化推進交付金　要望額
					sSql1 = sSql1 & ",J0019 =  " & gJ0019			'調整前の保険者機能強化推進交付金が最大となる者
					' Each UPDATE touches only the row currently being read, identified by its
					' PKSEQ.
					sSql1 += " where PKSEQ = " & dr("tb1_PKSEQ") & ";"
					_database.ExecuteSql(sSql1)
				End While
			End If
			J07025F更1 = True
		Catch ex As Exception
			' The method name is prefixed to the message so the caller can tell which step failed,
			' and the original exception is kept as the inner exception.
			Throw New Exception("J07025F更1 " & ex.Message, ex)
		Finally
			If dr IsNot Nothing Then
				' The reader is released on both success and failure.
				dr.Dispose()
			End If
		End Try
	End Function
End Class
