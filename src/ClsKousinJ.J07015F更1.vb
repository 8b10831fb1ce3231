' Recalculates derived columns for each JISY08F11A row that matches FiscalYear and
' PrefectureNumber and has HCD between 1 and 299, then writes them back. Which insurers are
' included depends on gikbn1: 0 keeps only InsurerNumber, 1 keeps insurers whose 保険者マスタ SEL is 1,
' and any other value matches nothing. Each row takes its text columns and J0017 rate from the
' JISY08F121 row with the same NENDO, TCD, HCD and DIV, plus a rate from 基礎率. Updates are issued
' one row at a time by PKSEQ while the reader is still open.
Imports System.Data.Odbc

Partial Public Class ClsKousinJ
    Public Function J07015F更1(ByVal gikbn1 As Integer) As Boolean
        Dim dr As OdbcDataReader = Nothing
        Dim rtn As Boolean = False
        Dim sql As String = ""
        sql = "select "
        sql = sql & " tb1.PKSEQ as tb1_PKSEQ"
        sql = sql & ",tb1.NENDO as tb1_NENDO"
        sql = sql & ",tb1.TUKI as tb1_TUKI"
        sql = sql & ",tb1.TCD as tb1_TCD"
        sql = sql & ",tb1.HCD as tb1_HCD"
        sql = sql & ",tb1.DIV as tb1_DIV"
        sql = sql & ",tb1.CHKKEY as tb1_CHKKEY"
        sql = sql & ",tb1.J0001 as tb1_J0001"
        sql = sql & ",tb1.J0002 as tb1_J0002"
        sql = sql & ",tb1.J0003 as tb1_J0003"
        sql = sql & ",tb1.J0004 as tb1_J0004"
        sql = sql & ",tb1.J0010 as tb1_J0010"
        sql = sql & ",tb1.J0011 as tb1_J0011"
        sql = sql & ",tb1.J0012 as tb1_J0012"
        sql = sql & ",tb1.J0013 as tb1_J0013"
        sql = sql & ",tb1.J0161 as tb1_J0161"
        sql = sql & ",tb1.J0014 as tb1_J0014"
        sql = sql & ",tb1.J0015 as tb1_J0015"
        sql = sql & ",tb1.J0016 as tb1_J0016"
        sql = sql & ",tb1.J0017 as tb1_J0017"
        sql = sql & ",tb1.J0018 as tb1_J0018"
        sql = sql & ",tb1.J0019 as tb1_J0019"
        sql = sql & ",tb1.入力フラグ as tb1_入力フラグ"
        sql = sql & " from JISY08F11A as tb1"
        ' The gikbn1 value is inlined into both OR branches, so exactly one branch can be true for
        ' a given call.
        sql = sql & "  where tb1.NENDO =  '" & FiscalYear & "'" & _
                    "  and  tb1.TCD =  " & PrefectureNumber.ToString() & _
                    "  and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0) or ( " & _
                    "(select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString() & "= 1))" & _
                    "  and  tb1.HCD between 001 and 299 "
        Try
            dr = _database.ExecuteSql2(sql)
            ' A query with no rows skips the loop and still returns True.
            If dr.HasRows = True Then
                While dr.Read()
                    ' An empty J0001 from JISY08F121 is what later forces 入力フラグ to 0 and a full
                    ' recalculation.
                    Dim s07v As String = Refer("JISY08F121", "J0001", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "DIV" & " = " & dr("tb1_DIV"), "")
                    Dim nyuflg As Decimal
                    ' With nyuflg 0, every value computed below replaces the stored one. Otherwise
                    ' the stored J0018 and J0019 are kept.
                    If s07v = "" Then
                        nyuflg = 0
                    Else
                        nyuflg = dr("tb1_入力フラグ")
                    End If
                    Dim nENDO As Date = dr("tb1_NENDO")
                    Dim j0011 As Decimal = dr("tb1_J0011")
                    Dim j0012 As Decimal = dr("tb1_J0012")
                    Dim j0161 As Decimal = dr("tb1_J0161")
                    Dim j0014 As Decimal = dr("tb1_J0014")
                    Dim j0015 As Decimal = dr("tb1_J0015")
                    Dim j0016 As Decimal = dr("tb1_J0016")
                    ' The 基礎率 rate with 区分コード 09 is applied to J0018 in j16.
                    Dim j0017 As Decimal = Refer2("基礎率", "率", "年度 = '" & nENDO & "' And 区分コード = 09", "")
                    Dim j0018entAft As Decimal = Refer2("JISY08F121", "J0017", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "DIV" & " = " & dr("tb1_DIV"), "")
                    ' Example: J0011 1000, J0014 200 and rate 0.5 give (1000-200)*0.5 = 400,
                    ' rounded down.
                    Dim j0018 As Decimal = If(nyuflg = 0, _common.Round((j0011 - j0014) * j0018entAft, 0, enmRoundType.ROUND_DOWN), dr("tb1_J0018"))
                    ' Seventy percent of J0018, rounded down; 400 gives 280.
                    Dim j1 As Decimal = _common.Round((j0018 * 7) / 10, 0, enmRoundType.ROUND_DOWN)
                    Dim j0161ent As Decimal = _common.Round((j0161 * j0018entAft), 0, enmRoundType.ROUND_DOWN)
                    Dim j16 As Decimal = _common.Round((j0018 * j0017), 0, enmRoundType.ROUND_DOWN)
                    ' The same 70% share is taken on the unrounded base J0011-J0014, less J0161
                    ' and plus J0016.
                    Dim j0019Pent As Decimal = _common.Round(((j0011 - j0014) * 7) / 10, 0, enmRoundType.ROUND_DOWN) - j0161 + j0016
                    ' Turns j0019Pent into a per-unit rate to 8 decimals; a zero base gives 0
                    ' instead of dividing by zero.
                    Dim j0019pentAft As Decimal = If(j0011 - j0014 = 0, 0, _common.Round(j0019Pent / (j0011 - j0014), 8, enmRoundType.ROUND_OFF))
                    Dim j19 As Decimal = _common.Round(j0019pentAft * j0018, 0, enmRoundType.ROUND_DOWN)
                    ' Three candidate J0019 values, one per DIV band; when nyuflg is not 0 all
                    ' three equal the stored J0019.
                    Dim j0019 As Decimal = If(nyuflg = 0, j1 - j0161ent + j16, dr("tb1_J0019"))
                    Dim j0019I As Decimal = If(nyuflg = 0, j19, dr("tb1_J0019"))
                    Dim j0019J As Decimal = If(nyuflg = 0, _common.Round((j0012 * j0018entAft), 0, enmRoundType.ROUND_DOWN), dr("tb1_J0019"))
                    Dim PKVAL As Decimal
                    ' DIV 1–15 takes j0019, DIV 16–30 takes j0019I, and any other DIV (0,
                    ' negative, over 30) falls to j0019J.
                    PKVAL = If(dr("tb1_DIV") >= 1 And dr("tb1_DIV") <= 15, j0019, If(dr("tb1_DIV") >= 16 And dr("tb1_DIV") <= 30, j0019I, j0019J))
                    ' Text values have single quotes doubled before being embedded; J0013 is
                    ' recomputed as J0011-J0012-J0014-J0015 on every run regardless of nyuflg.
                    sql = "UPDATE JISY08F11A SET " & _
                        " J0001 =  '" & Replace(s07v, "'", "''") & "'" & _
                        ",J0002 =  '" & Replace(Refer("JISY08F121", "J0002", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "DIV" & " = " & dr("tb1_DIV"), ""), "'", "''") & "'" & _
                        ",J0003 =  '" & Replace(Refer("JISY08F121", "J0003", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "DIV" & " = " & dr("tb1_DIV"), ""), "'", "''") & "'" & _
                        ",J0004 =  '" & Replace(Refer("JISY08F121", "J0004", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "DIV" & " = " & dr("tb1_DIV"), ""), "'", "''") & "'" & _
                        ",J0010 =  '" & Replace(Refer("JISY08F121", "J0010", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "DIV" & " = " & dr("tb1_DIV"), ""), "'", "''") & "'" & _
                        ",J0013 =  " & j0011 - j0012 - j0014 - j0015 & _
                        ",J0017 =  " & j0018entAft & _
                        ",J0018 =  " & j0018 & _
                        ",J0019 =  " & PKVAL & _
                        ",入力フラグ =  " & nyuflg
                    ' PKSEQ identifies the single row being updated.
                    sql += " where PKSEQ = " & dr("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(sql)
                End While
            End If
            rtn = True
            Return rtn
        Catch ex As Exception
            ' The message is prefixed with the method name and the original exception is kept as
            ' the inner exception.
            Throw New Exception("J07015F更1 " + ex.Message, ex)
        Finally
            ' The reader is disposed whether the loop finished or threw.
            If dr IsNot Nothing Then dr.Dispose()
        End Try
    End Function
End Class
