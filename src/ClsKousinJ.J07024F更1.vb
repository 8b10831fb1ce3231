Option Explicit On

Imports System.Data.Odbc

Partial Public Class ClsKousinJ

#Region "補助者人件費データの更新(現年)"
    ''' <summary>
    ''' Recalculates each JISY08F21E row that matches FiscalYear, PrefectureNumber and gikbn1. It
    ''' rewrites J0013 and J0017 to J0019 from amounts on the row and from JISY08F21C and 基礎率, and
    ''' copies the text columns J0001 to J0004 and J0010 from JISY08F21C.
    ''' </summary>
    Public Function J07024F更1(ByVal gikbn1 As Integer) As Boolean

        ' Starts as Nothing so the Finally block can tell whether ExecuteSql2 ever returned a
        ' reader.
        Dim dr As OdbcDataReader = Nothing
        ' Assigning to the function name sets the return value, which is replaced with True only
        ' after the loop completes.
        J07024F更1 = False

        ' Of the selected columns, the loop reads only PKSEQ, NENDO, TCD, HCD, DIV and J0011,
        ' J0012, J0014, J0015 and J0016. The other columns are overwritten by the UPDATE.
        Dim strSQL As String = "select "
        strSQL = strSQL & " tb1.PKSEQ as tb1_PKSEQ"
        strSQL = strSQL & ",tb1.NENDO as tb1_NENDO"
        strSQL = strSQL & ",tb1.TUKI as tb1_TUKI"
        strSQL = strSQL & ",tb1.TCD as tb1_TCD"
        strSQL = strSQL & ",tb1.HCD as tb1_HCD"
        strSQL = strSQL & ",tb1.DIV as tb1_DIV"
        strSQL = strSQL & ",tb1.CHKKEY as tb1_CHKKEY"
        strSQL = strSQL & ",tb1.J0001 as tb1_J0001"
        strSQL = strSQL & ",tb1.J0002 as tb1_J0002"
        strSQL = strSQL & ",tb1.J0003 as tb1_J0003"
        strSQL = strSQL & ",tb1.J0004 as tb1_J0004"
        strSQL = strSQL & ",tb1.J0010 as tb1_J0010"
        strSQL = strSQL & ",tb1.J0011 as tb1_J0011"
        strSQL = strSQL & ",tb1.J0012 as tb1_J0012"
        strSQL = strSQL & ",tb1.J0013 as tb1_J0013"
        strSQL = strSQL & ",tb1.J0014 as tb1_J0014"
        strSQL = strSQL & ",tb1.J0015 as tb1_J0015"
        strSQL = strSQL & ",tb1.J0016 as tb1_J0016"
        strSQL = strSQL & ",tb1.J0017 as tb1_J0017"
        strSQL = strSQL & ",tb1.J0018 as tb1_J0018"
        strSQL = strSQL & ",tb1.J0019 as tb1_J0019"
        strSQL = strSQL & " from JISY08F21E as tb1"
        ' gikbn1 = 0 selects only InsurerNumber; gikbn1 = 1 selects every insurer whose 保険者マスタ SEL
        ' is 1; any other value selects no rows. Either way HCD must fall between 1 and 299.
        strSQL = strSQL & "  where tb1.NENDO =  '" & FiscalYear & "'" &
            "  and  tb1.TCD =  " & PrefectureNumber.ToString &
            "  and  ((tb1.HCD =  " & InsurerNumber.ToString &
            "  and   " & gikbn1.ToString & " = 0)" &
            " or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1))" &
            "  and  tb1.HCD between 001 and 299 "

        Try
            ' The reader stays open through the loop while each row's UPDATE goes through
            ' _database.ExecuteSql.
            dr = _database.ExecuteSql2(strSQL)

            If dr.HasRows = True Then
                Do While dr.Read()
                    '各項目に転記
                    Dim ﾈﾝﾄﾞ As Date = CDate(dr!tb1_NENDO)
                    ' CDec throws on a DBNull, so a NULL amount ends the run at that row.
                    Dim 金額 As Decimal = CDec(dr!tb1_J0011)
                    Dim 直接経費計 As Decimal = CDec(dr!tb1_J0012)
                    Dim 施設整備及び大型備品設備費 As Decimal = CDec(dr!tb1_J0014)
                    Dim 人件費対象の補助金以外の収入額 As Decimal = CDec(dr!tb1_J0015)
                    Dim 雑収入_その他 As Decimal = CDec(dr!tb1_J0016)
                    '雑収入_その他の割合
                    Dim 雑収入_その他の割合 As Decimal = Refer2("JISY08F21C", "J0017", "NENDO = " & "'" & dr!tb1_NENDO & "'" & " And " & "TCD" & " = " & dr!tb1_TCD & " And " & "HCD" & " = " & dr!tb1_HCD & " And " & "DIV" & " = " & dr!tb1_DIV, "")
                    Dim 基礎率 As Decimal = Refer2("基礎率", "率", "年度 = " & "'" & ﾈﾝﾄﾞ & "'" & " And " & "区分コード = 09", "")
                    '計算項目「本体施設分補助対象額（A)」
                    Dim 本体施設分補助対象額 As Decimal = CDec(String.Format("{0:###,###,###,##0}", _common.Round((金額 - 施設整備及び大型備品設備費) * 雑収入_その他の割合, 0, enmRoundType.ROUND_DOWN)))
                    ' Round already leaves no decimals, so the format-and-parse round trip through
                    ' String.Format and CDec keeps the value. CDec reads back the group separators
                    ' of the current culture.
                    Dim 計算式1 As Decimal = CDec(String.Format("{0:###,###,###,##0}", _common.Round(本体施設分補助対象額 * 9 / 10, 0, enmRoundType.ROUND_DOWN)))
                    ' 計算式1 and 計算式2 are rounded separately before they are added, so their sum can
                    ' differ from A × (0.9 + 基礎率) rounded once.
                    Dim 計算式2 As Decimal = CDec(String.Format("{0:###,###,###,##0}", _common.Round(本体施設分補助対象額 * 基礎率, 0, enmRoundType.ROUND_DOWN)))
                    ' For example, A = 500,000 and 基礎率 0.05 give 450,000 + 25,000 = 475,000.
                    Dim 計算式3 As Decimal = 計算式1 + 計算式2
                    '計算項目「直接経費対象額（B）」
                    Dim 直接経費対象額 As Decimal = CDec(String.Format("{0:###,###,###,##0}", _common.Round((金額 - 施設整備及び大型備品設備費) * 9 / 10, 0, enmRoundType.ROUND_DOWN) + 雑収入_その他))
                    '計算項目「補助対象相当率」
                    Dim 補助対象相当率 As Decimal = CDec(If(金額 - 施設整備及び大型備品設備費 = 0, 0, String.Format("{0:###,###,###,##0.00000000}", _common.Round(直接経費対象額 / (金額 - 施設整備及び大型備品設備費), 8, enmRoundType.ROUND_OFF))))
                    ' The rate is rounded to 8 places first. When 金額 equals 施設整備及び大型備品設備費, the
                    ' rate is 0 and so is 計算式5. Example: a base of 1,000,000 with 雑収入_その他 0 gives
                    ' B = 900,000, a rate of 0.90000000, and 計算式5 = A × 0.9.
                    Dim 計算式5 As Decimal = CDec(String.Format("{0:###,###,###,##0}", _common.Round(補助対象相当率 * 本体施設分補助対象額, 0, enmRoundType.ROUND_DOWN)))
                    ' 計算式6 scales 直接経費計 (J0012) by the ratio instead of using the 金額 − 施設 base.
                    ' For example, 200,000 × 0.5 gives 100,000.
                    Dim 計算式6 As Decimal = CDec(String.Format("{0:###,###,###,##0}", _common.Round(直接経費計 * 雑収入_その他の割合, 0, enmRoundType.ROUND_DOWN)))
                    ' DIV 1–9 takes 計算式3, DIV 10–18 takes 計算式5, and every other division takes
                    ' 計算式6.
                    Dim 計算式7 As Decimal = If(dr!tb1_DIV >= 1 And dr!tb1_DIV <= 9, 計算式3, If(dr!tb1_DIV >= 10 And dr!tb1_DIV <= 18, 計算式5, 計算式6))

                    strSQL = "UPDATE JISY08F21E SET "
                    ' Reference text comes from the JISY08F21C row with the same year, prefecture,
                    ' insurer and division.
                    strSQL = strSQL & " J0001 = " & " " & "'" & QuoteText(Refer("JISY08F21C", "J0001", "NENDO = " & "'" & dr!tb1_NENDO & "'" & " And " & "TCD" & " = " & dr!tb1_TCD & " And " & "HCD" & " = " & dr!tb1_HCD & " And " & "DIV" & " = " & dr!tb1_DIV, "")) & "'"
                    ' Each text column costs its own Refer call with the same WHERE clause, so
                    ' every row issues five lookups against JISY08F21C.
                    strSQL = strSQL & ",J0002 = " & " " & "'" & QuoteText(Refer("JISY08F21C", "J0002", "NENDO = " & "'" & dr!tb1_NENDO & "'" & " And " & "TCD" & " = " & dr!tb1_TCD & " And " & "HCD" & " = " & dr!tb1_HCD & " And " & "DIV" & " = " & dr!tb1_DIV, "")) & "'"
                    strSQL = strSQL & ",J0003 = " & " " & "'" & QuoteText(Refer("JISY08F21C", "J0003", "NENDO = " & "'" & dr!tb1_NENDO & "'" & " And " & "TCD" & " = " & dr!tb1_TCD & " And " & "HCD" & " = " & dr!tb1_HCD & " And " & "DIV" & " = " & dr!tb1_DIV, "")) & "'"
                    strSQL = strSQL & ",J0004 = " & " " & "'" & QuoteText(Refer("JISY08F21C", "J0004", "NENDO = " & "'" & dr!tb1_NENDO & "'" & " And " & "TCD" & " = " & dr!tb1_TCD & " And " & "HCD" & " = " & dr!tb1_HCD & " And " & "DIV" & " = " & dr!tb1_DIV, "")) & "'"
                    strSQL = strSQL & ",J0010 = " & " " & "'" & QuoteText(Refer("JISY08F21C", "J0010", "NENDO = " & "'" & dr!tb1_NENDO & "'" & " And " & "TCD" & " = " & dr!tb1_TCD & " And " & "HCD" & " = " & dr!tb1_HCD & " And " & "DIV" & " = " & dr!tb1_DIV, "")) & "'"
                    ' For example, 1,000,000 − 200,000 − 100,000 − 50,000 = 650,000.
                    strSQL = strSQL & ",J0013 = " & " " & 金額 - 直接経費計 - 施設整備及び大型備品設備費 - 人件費対象の補助金以外の収入額
                    ' J0017 is overwritten with the ratio read from JISY08F21C, so the stored
                    ' ratio follows that table.
                    strSQL = strSQL & ",J0017 = " & " " & 雑収入_その他の割合
                    ' J0018 keeps A itself, and J0019 gets whichever formula the DIV range
                    ' selected.
                    strSQL = strSQL & ",J0018 = " & " " & 本体施設分補助対象額
                    strSQL = strSQL & ",J0019 = " & " " & 計算式7
                    ' PKSEQ of the row just read limits each UPDATE to that single record.
                    strSQL = strSQL & " where PKSEQ = " & dr!tb1_PKSEQ & ";"
                    ' Each UPDATE runs on its own as soon as it is built. If a later row fails,
                    ' the rows before it keep their new values.
                    _database.ExecuteSql(strSQL)
                Loop
            End If

            ' This is also True when no record matched. Failures throw instead of returning False.
            J07024F更1 = True

        Catch ex As Exception
            ' The message is prefixed with the method name, and the original exception is kept as
            ' the inner exception.
            Throw New Exception("J07024F更1 " & ex.Message, ex)
        Finally
            ' Runs on success and on failure. dr is still Nothing here only when ExecuteSql2
            ' threw.
            If dr IsNot Nothing Then dr.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Single quotes are doubled so the text fits inside a SQL string literal. Nothing becomes an
    ''' empty string.
    ''' </summary>
    Private Shared Function QuoteText(ByVal value As Object) As String
        ' Convert.ToString also turns DBNull into an empty string, so a NULL reference text is
        ' written as ''.
        Return Convert.ToString(value).Replace("'", "''")
    End Function
#End Region

End Class
