' Recomputes settlement payment figures for rows of JISY09F21A in the current fiscal year and
' prefecture, then writes them back. J08022F更1 selects either one insurer's rows or the rows of
' every insurer flagged SEL = 1 in 保険者マスタ. For each row it looks up a share rate in JISY08F21C and
' derives the amounts with fixed rounding. It then issues one UPDATE per row, keyed by PKSEQ.
' FiscalYear, PrefectureNumber, InsurerNumber, _database and _common come from the rest of the
' partial class.
Imports System.Data.Odbc

Partial Public Class ClsKousinJ

    ''' <summary>
    ''' Returns True once every selected row has been updated. Any failure is rethrown with the
    ''' method name prepended, so False is never actually returned.
    ''' </summary>
    Public Function J08022F更1(ByVal gikbn1 As Integer) As Boolean

        Dim dr As OdbcDataReader = Nothing
        Dim R As Boolean = False
        Dim sql As String = "select "
        sql &= " tb1.PKSEQ as tb1_PKSEQ"
        sql &= ",tb1.NENDO as tb1_NENDO"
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
        sql &= ",tb1.J0012 as tb1_J0012"
        sql &= ",tb1.J0013 as tb1_J0013"
        sql &= ",tb1.J0014 as tb1_J0014"
        sql &= ",tb1.J0015 as tb1_J0015"
        sql &= ",tb1.J0016 as tb1_J0016"
        sql &= ",tb1.J0017 as tb1_J0017"
        sql &= ",tb1.J0018 as tb1_J0018"
        sql &= ",tb1.J0019 as tb1_J0019"
        sql &= " from JISY09F21A as tb1"
        ' gikbn1 = 0 limits the rows to InsurerNumber. gikbn1 = 1 takes every HCD whose master row
        ' has SEL = 1. Any other value matches nothing. In every case HCD must lie between 300 and
        ' 887.
        sql &= "  where tb1.NENDO =  '" & FiscalYear & "' " & _
" and  tb1.TCD =  " & PrefectureNumber.ToString & " " & _
" and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0) or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1)) " & _
" and  tb1.HCD between 300 and 887 "
        Try
            dr = _database.ExecuteSql2(sql)
            If dr.HasRows Then
                Do Until dr.Read = False
                    Dim 年度 As Date = CDate(dr.Item("tb1_NENDO"))
                    ' The five amounts are read from J0011, J0012, J0014, J0015 and J0016, not
                    ' from the columns their variable names suggest.
                    Dim J0001_決算分定率連合会療養給付費等納付金 As Decimal = CDec(dr.Item("tb1_J0011"))
                    Dim J0002_決算分定率連合会療養給付費等納付金の内政管掌健康保険法関連分 As Decimal = CDec(dr.Item("tb1_J0012"))
                    Dim J0003_当初概算精算額 As Decimal = CDec(dr.Item("tb1_J0014"))
                    Dim J0004_月別概算精算額 As Decimal = CDec(dr.Item("tb1_J0015"))
                    Dim J0005_翌月以降概算精算額 As Decimal = CDec(dr.Item("tb1_J0016"))

                    ' The share rate comes from the JISY08F21C row with the same NENDO/TCD/HCD/DIV
                    ' key, rounded half-up to 4 places.
                    Dim J0017_決算分定率分分担率 As Decimal = _common.Round(Refer2("JISY08F21C", "J0017", "NENDO = '" & dr.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD") & " And " & "DIV" & " = " & dr.Item("tb1_DIV"), ""), 4, enmRoundType.ROUND_OFF)

                    ' Example: J0011 = 1000, J0014 = 200 and rate 0.25 give 800 × 0.25, truncated,
                    ' which is 200.
                    Dim J0018_決算年度納付金額 As Decimal = _common.Round((J0001_決算分定率連合会療養給付費等納付金 - J0003_当初概算精算額) * J0017_決算分定率分分担率, 0, enmRoundType.ROUND_DOWN)

                    ' This is 90% of the difference (truncated) plus J0016, divided by the
                    ' difference, rounded to 8 places, then multiplied by J0018. With a difference
                    ' of 800 and J0016 = 80: (720 + 80) / 800 = 1, so the result is 200. A zero
                    ' difference yields 0, which avoids dividing by zero.
                    Dim J0019_前期納付金額の特別加算額 As Decimal = If(J0001_決算分定率連合会療養給付費等納付金 - J0003_当初概算精算額 = 0, 0D, _common.Round(_common.Round((_common.Round((J0001_決算分定率連合会療養給付費等納付金 - J0003_当初概算精算額) * 9 / 10, 0, enmRoundType.ROUND_DOWN) + J0005_翌月以降概算精算額) / (J0001_決算分定率連合会療養給付費等納付金 - J0003_当初概算精算額), 8, enmRoundType.ROUND_OFF) * J0018_決算年度納付金額, 0, enmRoundType.ROUND_DOWN))

                    Dim J0019_内政管掌分 As Decimal = _common.Round(J0002_決算分定率連合会療養給付費等納付金の内政管掌健康保険法関連分 * J0017_決算分定率分分担率, 0, enmRoundType.ROUND_DOWN)

                    Dim 率 As Decimal = _common.Round(Refer2("基礎率", "率", "年度 = '" & 年度 & "' And 区分コード = 13", ""), 8, enmRoundType.ROUND_OFF)
                    ' This is 90% of J0018 plus J0018 × the 基礎率 code-13 rate, each part truncated.
                    ' With J0018 = 200 and a rate of 0.05: 180 + 10 = 190.
                    Dim J0019_決算年度納付金額計_E105 As Decimal = _common.Round(J0018_決算年度納付金額 * 9 / 10, 0, enmRoundType.ROUND_DOWN) + _common.Round(J0018_決算年度納付金額 * 率, 0, enmRoundType.ROUND_DOWN)

                    ' DIV "01"–"09" takes the 基礎率 total, "10"–"18" takes the special addition, and
                    ' any other DIV takes the 内政管掌 share.
                    Dim J0019_決算年度納付金額計 As Decimal = If(dr.Item("tb1_DIV") >= "01" And dr.Item("tb1_DIV") <= "09", J0019_決算年度納付金額計_E105, If(dr.Item("tb1_DIV") >= "10" And dr.Item("tb1_DIV") <= "18", J0019_前期納付金額の特別加算額, J0019_内政管掌分))

                    sql = "UPDATE JISY09F21A SET "
                    ' J0001–J0004 and J0010 are copied as text from the matching JISY08F21C row.
                    ' Single quotes are doubled so each value stays a valid SQL string literal.
                    sql &= " J0001 =  '" & (Refer("JISY08F21C", "J0001", "NENDO = '" & dr.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD") & " And " & "DIV" & " = " & dr.Item("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    sql &= ",J0002 =  '" & (Refer("JISY08F21C", "J0002", "NENDO = '" & dr.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD") & " And " & "DIV" & " = " & dr.Item("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    sql &= ",J0003 =  '" & (Refer("JISY08F21C", "J0003", "NENDO = '" & dr.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD") & " And " & "DIV" & " = " & dr.Item("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    sql &= ",J0004 =  '" & (Refer("JISY08F21C", "J0004", "NENDO = '" & dr.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD") & " And " & "DIV" & " = " & dr.Item("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    sql &= ",J0010 =  '" & (Refer("JISY08F21C", "J0010", "NENDO = '" & dr.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD") & " And " & "DIV" & " = " & dr.Item("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    ' J0013 is J0011 minus J0012, J0014 and J0015.
                    sql &= ",J0013 =  " & CStr(J0001_決算分定率連合会療養給付費等納付金 - J0002_決算分定率連合会療養給付費等納付金の内政管掌健康保険法関連分 - J0003_当初概算精算額 - J0004_月別概算精算額)
                    sql &= ",J0017 =  " & CStr(J0017_決算分定率分分担率)
                    sql &= ",J0018 =  " & CStr(J0018_決算年度納付金額)
                    sql &= ",J0019 =  " & CStr(J0019_決算年度納付金額計)
                    sql += " where PKSEQ = " & dr.Item("tb1_PKSEQ") & ";"
                    ' Each row gets its own UPDATE statement, sent while the reader is still open
                    ' on the same table.
                    _database.ExecuteSql(sql)
                Loop
            End If

            R = True
        Catch ex As Exception
            Throw New Exception("J08022F更1 " & ex.Message, ex)
        Finally
            ' The reader is disposed whether the loop completed or threw.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try
        Return R
    End Function

End Class
