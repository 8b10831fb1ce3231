' Recalculates the premium figures of each JISY08KF731 row of kind '7314' for the current fiscal
' year and prefecture, and writes them back one row at a time. One query picks the rows, either
' for the single InsurerNumber or for the insurers flagged SEL = 1 in 保険者マスタ. The reader is
' walked, and each row is updated in place. Per row, J0017 and the text columns J0001–J0004 and
' J0010 come from the JISY08F31 row with the same NENDO, TCD, HCD and DIV, while the other amounts
' are derived from J0011, J0012, J0014, J0015 and J0016.
Imports System.Data.Odbc
Imports System.Data.OleDb
Imports System.Data.SqlClient
Partial Public Class ClsKousinJ

    '事業所帳票用保険料日報（独自）集計（都道府県支部・被験者別）
    Public Function J070314F更1(ByVal gikbn1 As Integer) As Boolean
        Dim Rs1 As OdbcDataReader = Nothing
        ' Only set to True after every row is processed; on any error the exception is rethrown
        ' instead.
        J070314F更1 = False
        Dim SQLstr As String

        Dim upSQLstr As String

        SQLstr = "select "
        SQLstr += " tb1.PKSEQ as tb1_PKSEQ"
        SQLstr += ",tb1.NENDO as tb1_NENDO"
        SQLstr += ",tb1.TUKI as tb1_TUKI"
        SQLstr += ",tb1.TCD as tb1_TCD"
        SQLstr += ",tb1.HCD as tb1_HCD"
        SQLstr += ",tb1.DIV as tb1_DIV"
        SQLstr += ",tb1.KBN as tb1_KBN"
        SQLstr += ",tb1.CHKKEY as tb1_CHKKEY"
        SQLstr += ",tb1.J0001 as tb1_J0001"
        SQLstr += ",tb1.J0002 as tb1_J0002"
        SQLstr += ",tb1.J0003 as tb1_J0003"
        SQLstr += ",tb1.J0004 as tb1_J0004"
        SQLstr += ",tb1.J0010 as tb1_J0010"
        SQLstr += ",tb1.J0011 as tb1_J0011"
        SQLstr += ",tb1.J0012 as tb1_J0012"
        SQLstr += ",tb1.J0013 as tb1_J0013"
        SQLstr += ",tb1.J0014 as tb1_J0014"
        SQLstr += ",tb1.J0015 as tb1_J0015"
        SQLstr += ",tb1.J0016 as tb1_J0016"
        SQLstr += ",tb1.J0017 as tb1_J0017"
        SQLstr += ",tb1.J0018 as tb1_J0018"
        SQLstr += ",tb1.J0019 as tb1_J0019"
        SQLstr += " from JISY08KF731 as tb1"

        SQLstr += "  where tb1.NENDO =  '" & FiscalYear & "'"
        SQLstr += "  and  tb1.TCD =  " & PrefectureNumber.ToString
        SQLstr += "  and  ((tb1.HCD =  " & InsurerNumber.ToString
        ' gikbn1 = 0 keeps only HCD = InsurerNumber, and gikbn1 = 1 keeps HCDs whose 保険者マスタ row
        ' under the same TCD has SEL = 1.
        SQLstr += "  and   " & gikbn1.ToString & " = 0) or ( (select SEL from 保険者マスタ where " & " TCD = tb1.TCD " & " and " & " HCD = tb1.HCD" & ")  = 1 " & " and   " & gikbn1.ToString & "= 1))"

        ' The HCD range and KBN filters apply on top of either insurer choice.
        SQLstr += "  and  tb1.HCD between 300 and 887"
        SQLstr += "  and  tb1.KBN = '7314' "

        Try
            ' If ExecuteSql2 throws, Rs1 stays Nothing and the Finally block skips disposal.
            Rs1 = _database.ExecuteSql2(SQLstr)
            If Rs1.HasRows Then

                Do While Rs1.Read()


                    ' NENDO is converted to Date, and this Date value, not the raw column, is
                    ' concatenated into the 基礎率 lookup for 区分コード 13.
                    Dim wNENDO1 As Date = CType(Rs1.Item("tb1_NENDO"), Date)
                    Dim wJ00111 As Decimal = Rs1.Item("tb1_J0011")
                    Dim wJ00121 As Decimal = Rs1.Item("tb1_J0012")
                    Dim wJ00141 As Decimal = Rs1.Item("tb1_J0014")
                    Dim wJ00151 As Decimal = Rs1.Item("tb1_J0015")
                    Dim wJ00161 As Decimal = Rs1.Item("tb1_J0016")
                    ' J0017 is the rate taken from the matching JISY08F31 row; it multiplies both
                    ' the J0011 − J0014 base and J0012, and is stored back unchanged.
                    Dim wJ00171 As Decimal = Refer2("JISY08F31", "J0017", "NENDO = '" & Rs1.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & Rs1.Item("tb1_TCD") & " And " & "HCD" & " = " & Rs1.Item("tb1_HCD") & " And " & "DIV" & " = " & Rs1.Item("tb1_DIV"), "")

                    ''①
                    Dim wkJ0012 As Decimal = _common.Round((wJ00111 - wJ00141) * wJ00171, 0, enmRoundType.ROUND_DOWN)
                    '●算定区分毎の事務費率
                    Dim wkJimuhi As Decimal = Refer2("基礎率", "率", "年度 = '" & wNENDO1 & "' And " & "区分コード = 13", "")
                    ''②
                    Dim wkJimuhi1 As Decimal = _common.Round(wkJ0012 * 7 / 10, 0, enmRoundType.ROUND_DOWN) + _common.Round(wkJ0012 * wkJimuhi, 0, enmRoundType.ROUND_DOWN)
                    ' ''③
                    Dim wkJ0013a As Decimal = _common.Round(If(wJ00111 - wJ00141 = 0, 0, _common.Round((_common.Round((wJ00111 - wJ00141) * 7 / 10, 0, enmRoundType.ROUND_DOWN) + wJ00161) / (wJ00111 - wJ00141), 8, enmRoundType.ROUND_OFF) * wkJ0012), 0, enmRoundType.ROUND_DOWN)
                    ' wkJ0013b rounds J0012 × J0017 down, the amount used when DIV falls in
                    ' neither range below.
                    Dim wkJ0013b As Decimal = _common.Round(wJ00121 * wJ00171, 0, enmRoundType.ROUND_DOWN)
                    ' DIV is compared as text: "01"–"09" selects wkJimuhi1, "10"–"18" selects
                    ' wkJ0013a, and anything else selects wkJ0013b; wkJ0013a is 0 when J0011
                    ' equals J0014, which avoids dividing by zero. Example: J0011 1000, J0014 200,
                    ' J0016 40, J0017 0.5 and rate 0.05 give wkJ0012 400, wkJimuhi1 280 + 20 =
                    ' 300, and wkJ0013a (560 + 40) / 800 = 0.75 × 400 = 300.
                    Dim wkJ0013kbn As Decimal = If(Rs1.Item("tb1_DIV") >= "01" And Rs1.Item("tb1_DIV") <= "09", wkJimuhi1, If(Rs1.Item("tb1_DIV") >= "10" And Rs1.Item("tb1_DIV") <= "18", wkJ0013a, wkJ0013b))

                    upSQLstr = "UPDATE JISY08KF731 SET "
                    ' Text columns are copied with single quotes doubled so each value stays one
                    ' SQL string literal.
                    upSQLstr &= " J0001 =  '" & (Refer("JISY08F31", "J0001", "NENDO = '" & Rs1.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & Rs1.Item("tb1_TCD") & " And " & "HCD" & " = " & Rs1.Item("tb1_HCD") & " And " & "DIV" & " = " & Rs1.Item("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    upSQLstr &= ",J0002 =  '" & (Refer("JISY08F31", "J0002", "NENDO = '" & Rs1.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & Rs1.Item("tb1_TCD") & " And " & "HCD" & " = " & Rs1.Item("tb1_HCD") & " And " & "DIV" & " = " & Rs1.Item("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    upSQLstr &= ",J0003 =  '" & (Refer("JISY08F31", "J0003", "NENDO = '" & Rs1.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & Rs1.Item("tb1_TCD") & " And " & "HCD" & " = " & Rs1.Item("tb1_HCD") & " And " & "DIV" & " = " & Rs1.Item("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    upSQLstr &= ",J0004 =  '" & (Refer("JISY08F31", "J0004", "NENDO = '" & Rs1.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & Rs1.Item("tb1_TCD") & " And " & "HCD" & " = " & Rs1.Item("tb1_HCD") & " And " & "DIV" & " = " & Rs1.Item("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    upSQLstr &= ",J0010 =  '" & (Refer("JISY08F31", "J0010", "NENDO = '" & Rs1.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & Rs1.Item("tb1_TCD") & " And " & "HCD" & " = " & Rs1.Item("tb1_HCD") & " And " & "DIV" & " = " & Rs1.Item("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    ' J0013 is the remainder J0011 − J0012 − J0014 − J0015, e.g. 1000 − 100 − 200
                    ' − 50 = 650.
                    upSQLstr &= ",J0013 =  " & wJ00111 - wJ00121 - wJ00141 - wJ00151
                    upSQLstr &= ",J0017 =  " & wJ00171
                    upSQLstr &= ",J0018 =  " & wkJ0012
                    upSQLstr &= ",J0019 =  " & wkJ0013kbn
                    ' One UPDATE is issued per row, keyed by PKSEQ, while the reader is still
                    ' open.
                    upSQLstr += " where PKSEQ = " & Rs1("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(upSQLstr)

                Loop
            End If
            J070314F更1 = True
        Catch ex As Exception
            ' The method name is prefixed to the message, and the original exception is kept as
            ' the inner exception.
            Throw New Exception("J070314F更1 " & ex.Message, ex)
        Finally
            ' The reader is disposed whether the loop completed or threw.
            If Rs1 IsNot Nothing Then Rs1.Dispose()
        End Try
    End Function

End Class
