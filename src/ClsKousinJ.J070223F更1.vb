' Recalculates rows of JISY08KF721 with KBN '7223' for the current FiscalYear and
' PrefectureNumber, restricted to HCD 300 to 887. For each row it copies J0001–J0004 and J0010
' from the JISY08F21C row with the same NENDO, TCD, HCD and DIV, derives J0013, J0017, J0018 and
' J0019, and updates the row by PKSEQ. The reader stays open while each UPDATE runs, and it is
' disposed in Finally.
Option Explicit On

Imports System.Data.Odbc

Partial Public Class ClsKousinJ

    Function J070223F更1(gikbn1 As Integer) As Boolean
        'SQL作成
        Dim SelSql As String
        Dim UPDSql As String
        Dim BrTbl As OdbcDataReader = Nothing
        Dim Ret As Boolean = False
        SelSql = "select "
        SelSql += " tb1.PKSEQ as tb1_PKSEQ"
        SelSql += ",tb1.NENDO as tb1_NENDO"
        SelSql += ",tb1.TUKI as tb1_TUKI"
        SelSql += ",tb1.TCD as tb1_TCD"
        SelSql += ",tb1.HCD as tb1_HCD"
        SelSql += ",tb1.DIV as tb1_DIV"
        SelSql += ",tb1.KBN as tb1_KBN"
        SelSql += ",tb1.CHKKEY as tb1_CHKKEY"
        SelSql += ",tb1.J0001 as tb1_J0001"
        SelSql += ",tb1.J0002 as tb1_J0002"
        SelSql += ",tb1.J0003 as tb1_J0003"
        SelSql += ",tb1.J0004 as tb1_J0004"
        SelSql += ",tb1.J0010 as tb1_J0010"
        SelSql += ",tb1.J0011 as tb1_J0011"
        SelSql += ",tb1.J0012 as tb1_J0012"
        SelSql += ",tb1.J0013 as tb1_J0013"
        SelSql += ",tb1.J0014 as tb1_J0014"
        SelSql += ",tb1.J0015 as tb1_J0015"
        SelSql += ",tb1.J0016 as tb1_J0016"
        SelSql += ",tb1.J0017 as tb1_J0017"
        SelSql += ",tb1.J0018 as tb1_J0018"
        SelSql += ",tb1.J0019 as tb1_J0019"
        SelSql += " from JISY08KF721 as tb1"
        ' FiscalYear, PrefectureNumber and InsurerNumber come from the class and are written into
        ' the SQL text as literals.
        SelSql += "  where " & "tb1.NENDO" & " = " & " '" & FiscalYear & "' " & " and " & " tb1.TCD" & " = " & " " & PrefectureNumber.ToString & " "
        SelSql += " and " & " ((tb1.HCD"
        SelSql += " = " & " " & InsurerNumber.ToString & " "
        ' gikbn1 is also written in as a literal, so it picks the branch. With 0, only rows for
        ' InsurerNumber are read. With 1, only rows whose 保険者マスタ SEL is 1 are read. With any other
        ' value, no row matches.
        SelSql += " and  " & " " & gikbn1.ToString & " " & " = 0" & ") or ("
        SelSql += " (select SEL from 保険者マスタ where " &
                    " TCD = tb1.TCD " &
                    " and  HCD = tb1.HCD) " &
                    " = 1 " &
                    " and  " & " " & gikbn1.ToString & "= 1)) "
        ' BETWEEN is inclusive, so HCD 300 and 887 are both read.
        SelSql += " and " & " tb1.HCD" & " between " & "300" & " and " & "887 "
        SelSql += " and " & " tb1.KBN" & " = " & "'7223' "
        Try
            BrTbl = _database.ExecuteSql2(SelSql)
            If BrTbl.HasRows Then
                Do While BrTbl.Read()
                    Dim wkNENDO As Date = BrTbl("tb1_NENDO")
                    Dim w介護給付費総額 As Decimal = BrTbl("tb1_J0011")
                    Dim w_51 As Decimal = BrTbl("tb1_J0012")
                    Dim w_53 As Decimal = BrTbl("tb1_J0014")
                    Dim w_54 As Decimal = BrTbl("tb1_J0015")
                    Dim w_55 As Decimal = BrTbl("tb1_J0016")
                    ' J0017 of the matching JISY08F21C row, rounded to 4 places. DIV is written
                    ' unquoted in this condition.
                    Dim w_57 As Decimal = _common.Round(Refer2("JISY08F21C", "J0017", "NENDO = " & "'" & BrTbl("tb1_NENDO") & "'" & " And " & "TCD" & " = " & BrTbl("tb1_TCD") & " And " & "HCD" & " = " & BrTbl("tb1_HCD") & " And " & "DIV" & " = " & BrTbl("tb1_DIV"), ""), 4, enmRoundType.ROUND_OFF)
                    ' The amount is floored. For example, J0011 1000, J0014 200 and a rate of 0.25
                    ' give (1000 − 200) × 0.25 = 200.
                    Dim w6介護給付費納付金額 As Decimal = _common.Round((w介護給付費総額 - w_53) * w_57, 0, enmRoundType.ROUND_DOWN)
                    ' The If returns 0 when the base is zero, so the division never divides by
                    ' zero. For example, a base of 800 and J0016 40 give (720 + 40) / 800 = 0.95;
                    ' times 200 and floored, that is 190.
                    Dim w60b As Decimal = If((w介護給付費総額 - w_53) = 0, 0, _common.Round(_common.Round((_common.Round((w介護給付費総額 - w_53) * 9 / 10, 0, enmRoundType.ROUND_DOWN) + w_55) / (w介護給付費総額 - w_53), 8, enmRoundType.ROUND_OFF) * w6介護給付費納付金額, 0, enmRoundType.ROUND_DOWN))
                    Dim w60c As Decimal = _common.Round(w_51 * w_57, 0, enmRoundType.ROUND_DOWN)
                    ' Rate from 基礎率 for the row's year with 区分コード 13, rounded to 8 places.
                    Dim w基礎率 As Decimal = _common.Round(Refer2("基礎率", "率", "年度 = '" & wkNENDO & "' And 区分コード = 13", ""), 8, enmRoundType.ROUND_OFF)
                    ' For example, w6介護給付費納付金額 200 and a rate of 0.1 give 180 + 20 = 200.
                    Dim w60a As Decimal = _common.Round(w6介護給付費納付金額 * 9 / 10, 0, enmRoundType.ROUND_DOWN) + _common.Round(w6介護給付費納付金額 * w基礎率, 0, enmRoundType.ROUND_DOWN)

                    ' DIV is compared as a string. "01"–"09" take w60a, "10"–"18" take w60b, and
                    ' every other value takes w60c.
                    Dim w_60 As Decimal = If(BrTbl("tb1_DIV") >= "01" And BrTbl("tb1_DIV") <= "09", w60a, If(BrTbl("tb1_DIV") >= "10" And BrTbl("tb1_DIV") <= "18", w60b, w60c))

                    'UPDATE発行
                    UPDSql = "UPDATE JISY08KF721 SET "
                    ' & "" turns a Nothing result into an empty string. Embedded single quotes are
                    ' doubled so the value stays inside its SQL literal.
                    UPDSql += " J0001 = " & " '" & (Refer("JISY08F21C", "J0001", "NENDO = " & "'" & BrTbl("tb1_NENDO") & "'" & " And " & "TCD" & " = " & BrTbl("tb1_TCD") & " And " & "HCD" & " = " & BrTbl("tb1_HCD") & " And " & "DIV" & " = " & BrTbl("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    UPDSql += ",J0002 = " & " '" & (Refer("JISY08F21C", "J0002", "NENDO = " & "'" & BrTbl("tb1_NENDO") & "'" & " And " & "TCD" & " = " & BrTbl("tb1_TCD") & " And " & "HCD" & " = " & BrTbl("tb1_HCD") & " And " & "DIV" & " = " & BrTbl("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    UPDSql += ",J0003 = " & " '" & (Refer("JISY08F21C", "J0003", "NENDO = " & "'" & BrTbl("tb1_NENDO") & "'" & " And " & "TCD" & " = " & BrTbl("tb1_TCD") & " And " & "HCD" & " = " & BrTbl("tb1_HCD") & " And " & "DIV" & " = " & BrTbl("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    UPDSql += ",J0004 = " & " '" & (Refer("JISY08F21C", "J0004", "NENDO = " & "'" & BrTbl("tb1_NENDO") & "'" & " And " & "TCD" & " = " & BrTbl("tb1_TCD") & " And " & "HCD" & " = " & BrTbl("tb1_HCD") & " And " & "DIV" & " = " & BrTbl("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    UPDSql += ",J0010 = " & " '" & (Refer("JISY08F21C", "J0010", "NENDO = " & "'" & BrTbl("tb1_NENDO") & "'" & " And " & "TCD" & " = " & BrTbl("tb1_TCD") & " And " & "HCD" & " = " & BrTbl("tb1_HCD") & " And " & "DIV" & " = " & BrTbl("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    ' J0013 is J0011 minus J0012, J0014 and J0015.
                    UPDSql += ",J0013 = " & " " & (w介護給付費総額 - w_51 - w_53 - w_54)
                    UPDSql += ",J0017 = " & " " & w_57
                    UPDSql += ",J0018 = " & " " & w6介護給付費納付金額
                    UPDSql += ",J0019 = " & " " & w_60
                    ' Each UPDATE touches only the row just read, identified by its PKSEQ.
                    UPDSql += " where PKSEQ = " & BrTbl("tb1_PKSEQ") & ";"

                    'UPDATE実行
                    _database.ExecuteSql(UPDSql)

                Loop
            End If
            ' The result is True whenever no exception occurred, including when no rows matched.
            Ret = True

        Catch oExcept As Exception
            ' The method name is prefixed to the message, and the original exception is kept as
            ' the inner exception.
            Throw New Exception("J070223F更1 " & oExcept.Message, oExcept)
        Finally
            'DataReader破棄
            If BrTbl IsNot Nothing Then
                ' The reader is disposed on both success and failure.
                BrTbl.Dispose()
            End If
        End Try
        Return (Ret)
    End Function

End Class
