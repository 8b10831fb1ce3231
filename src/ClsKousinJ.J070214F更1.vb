' Recalculates the category-7214 rows of JISY08KF721 for the current fiscal year and prefecture,
' one row at a time. J070214F更1 reads the matching rows, looks up each row's rate in JISY08F221
' and a base rate in 基礎率, derives rounded amounts from the row's own J0011–J0016 figures, and
' writes them back with an UPDATE keyed on PKSEQ. Columns J0001–J0004 and J0010 are copied from
' the JISY08F221 row with the same NENDO, TCD, HCD and DIV. The reader is disposed in Finally, and
' any failure is rethrown with the function name prefixed.
Imports BRINOVAN.Const.Const05
Imports System.Data.Odbc
Imports LORVARIA

Partial Public Class ClsKousinJ

    '*********************************************************
    '記号：J0702～J0703F更* 
    '*********************************************************
    Public Function J070214F更1(ByVal gikbn1 As Integer) As Boolean
        ' False is only the starting value: a failure throws instead of returning, so callers see
        ' either True or an exception.
        J070214F更1 = False
        Dim dr As Odbc.OdbcDataReader = Nothing
        Dim strsql As String = ""
        Dim strsql2 As String = ""
        Dim y As Date               '年度
        Dim j0011 As Decimal   '掛－当年度
        Dim j0012 As Decimal   '掛－任意継続者
        Dim j0014 As Decimal   '減免額－再掲
        Dim j0015 As Decimal   '拠出金等交付対象額
        Dim j0016 As Decimal   '前年度精算額
        Dim j0017 As Decimal   '補助率
        Dim j0018 As Decimal   '負担率
        Dim j0013 As Decimal   '交付額＿標準報酬額補正後設立定年

        Try
            strsql = "select "
            strsql &= " tb1.PKSEQ as tb1_PKSEQ"
            strsql &= ",tb1.NENDO as tb1_NENDO"
            strsql &= ",tb1.TUKI as tb1_TUKI"
            strsql &= ",tb1.TCD as tb1_TCD"
            strsql &= ",tb1.HCD as tb1_HCD"
            strsql &= ",tb1.DIV as tb1_DIV"
            strsql &= ",tb1.KBN as tb1_KBN"
            strsql &= ",tb1.CHKKEY as tb1_CHKKEY"
            strsql &= ",tb1.J0001 as tb1_J0001"
            strsql &= ",tb1.J0002 as tb1_J0002"
            strsql &= ",tb1.J0003 as tb1_J0003"
            strsql &= ",tb1.J0004 as tb1_J0004"
            strsql &= ",tb1.J0010 as tb1_J0010"
            strsql &= ",tb1.J0011 as tb1_J0011"
            strsql &= ",tb1.J0012 as tb1_J0012"
            strsql &= ",tb1.J0013 as tb1_J0013"
            strsql &= ",tb1.J0014 as tb1_J0014"
            strsql &= ",tb1.J0015 as tb1_J0015"
            strsql &= ",tb1.J0016 as tb1_J0016"
            strsql &= ",tb1.J0017 as tb1_J0017"
            strsql &= ",tb1.J0018 as tb1_J0018"
            strsql &= ",tb1.J0019 as tb1_J0019"
            strsql &= " from JISY08KF721 as tb1"
            ' gikbn1 picks the insurer scope: 0 limits rows to InsurerNumber, 1 takes every
            ' insurer whose SEL in 保険者マスタ is 1, and any other value matches no row. In every case
            ' HCD must lie in 300–887.
            strsql = strsql & "  where tb1.NENDO =  '" & FiscalYear & "'" _
                & "  and  tb1.TCD =  " & PrefectureNumber.ToString _
                & "  and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0)" _
                & " or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1))" _
                & "  and  tb1.HCD between 300 and 887" _
                & "  and  tb1.KBN = '7214' "

            dr = _database.ExecuteSql2(strsql)

            ' With no matching rows nothing is updated and the function still returns True.
            If dr.HasRows = True Then
                While dr.Read()
                    '----------------------------------
                    '前年度精算額計算
                    '----------------------------------
                    y = dr("tb1_NENDO")                  '年度
                    j0011 = dr("tb1_J0011")              '掛－当年度
                    j0012 = dr("tb1_J0012")              '掛－任意継続者
                    j0014 = dr("tb1_J0014")              '減免額－再掲
                    j0015 = dr("tb1_J0015")              '拠出金等交付対象額
                    j0016 = dr("tb1_J0016")              '前年度精算額
                    ' The rate comes from the JISY08F221 row with the same keys and is used for
                    ' both j0013 and e3.
                    j0017 = Refer2("JISY08F221", "J0017", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "DIV" & " = " & dr("tb1_DIV"), "")   '補助率
                    ' Example: J0011 1000, J0014 100 and rate 0.5 give floor(900 × 0.5) = 450.
                    j0013 = _common.Round((j0011 - j0014) * j0017, 0, enmRoundType.ROUND_DOWN)                        '決算額＿標準報酬額補正後当年度

                    '負担率計算
                    Dim c As Decimal = Refer2("基礎率", "率", "年度 = '" & y & "'" & " And " & "区分コード = 13", "")
                    ' Continuing with c = 0.1: d1 = floor(450 × 8/10) = 360 and d2 = floor(450 ×
                    ' 0.1) = 45, each truncated separately before adding, giving 405.
                    Dim d1 As Decimal = _common.Round(j0013 * 8 / 10, 0, enmRoundType.ROUND_DOWN)
                    Dim d2 As Decimal = _common.Round(j0013 * c, 0, enmRoundType.ROUND_DOWN)
                    ' j0018 is not written by the UPDATE below; the DIV 01–15 branch recomputes
                    ' the same sum for J0019.
                    j0018 = d1 + d2

                    Dim e1 As Decimal
                    ' A zero base (J0011 equal to J0014) sets e1 to 0 instead of dividing by zero.
                    If j0011 - j0014 = 0 Then
                        e1 = 0
                    Else
                        ' Ratio of 80% of the base (truncated) plus the previous-year settlement
                        ' J0016 to the base, kept to 8 places; e.g. (720 + 90) / 900 = 0.9.
                        e1 = _common.Round((_common.Round((j0011 - j0014) * 8 / 10, 0, enmRoundType.ROUND_DOWN) + j0016) / (j0011 - j0014), 8, enmRoundType.ROUND_OFF)
                    End If
                    ' Example: floor(0.9 × 450) = 405.
                    Dim e2 As Decimal = _common.Round(e1 * j0013, 0, enmRoundType.ROUND_DOWN)
                    ' J0012 times the same rate, e.g. floor(50 × 0.5) = 25.
                    Dim e3 As Decimal = _common.Round(j0012 * j0017, 0, enmRoundType.ROUND_DOWN)

                    Dim j0019 As Decimal
                    ' DIV band chooses the amount written to J0019: 01–15 the d1 + d2 sum, 16–30
                    ' e2, anything else e3.
                    If dr("tb1_DIV") >= "01" And dr("tb1_DIV") <= "15" Then
                        j0019 = d1 + d2
                    ElseIf dr("tb1_DIV") >= "16" And dr("tb1_DIV") <= "30" Then
                        j0019 = e2
                    Else
                        j0019 = e3
                    End If

                    '値セット
                    strsql2 = "UPDATE JISY08KF721 SET "
                    ' Refer's result is concatenated with "" to get a string, and single quotes
                    ' are doubled so the value stays inside the SQL literal.
                    strsql2 &= " J0001 = " & " '" & (Refer("JISY08F221", "J0001", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "DIV" & " = " & dr("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    strsql2 &= ",J0002 = " & " '" & (Refer("JISY08F221", "J0002", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "DIV" & " = " & dr("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    strsql2 &= ",J0003 = " & " '" & (Refer("JISY08F221", "J0003", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "DIV" & " = " & dr("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    strsql2 &= ",J0004 = " & " '" & (Refer("JISY08F221", "J0004", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "DIV" & " = " & dr("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    strsql2 &= ",J0010 = " & " '" & (Refer("JISY08F221", "J0010", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "DIV" & " = " & dr("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    ' J0013 stores the net figure J0011 − J0012 − J0014 − J0015, e.g. 1000 − 50 −
                    ' 100 − J0015; numbers are appended unquoted.
                    strsql2 &= ",J0013 = " & " " & j0011 - j0012 - j0014 - j0015
                    strsql2 &= ",J0017 = " & " " & j0017             '補助率
                    ' Receives j0013, the truncated base × rate, not the j0018 sum.
                    strsql2 &= ",J0018 = " & " " & j0013             '負担率
                    strsql2 &= ",J0019 = " & " " & j0019             '交付額
                    ' PKSEQ of the row being read keys the update, so each selected row is updated
                    ' once.
                    strsql2 += " where PKSEQ = " & dr("tb1_PKSEQ") & ";"

                    ' Runs while the reader is still open on the select; each row is updated
                    ' before the next is read.
                    _database.ExecuteSql(strsql2)
                    '------------------------------------------------
                End While
            End If

            J070214F更1 = True
        Catch ex As Exception
            ' The original exception is kept as the inner exception.
            Throw New Exception("J070214F更1 " & ex.Message, ex)
        Finally
            ' The reader is disposed whether the loop completed or threw.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try
    End Function
End Class
