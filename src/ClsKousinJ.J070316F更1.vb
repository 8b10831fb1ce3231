' Recomputes and writes back derived amounts for each JISY08KF731 row with KBN '7316' in the
' current fiscal year and prefecture. One SELECT is read through an OdbcDataReader; for each row,
' a multiplier and several copied values are looked up in JISY08F31 by NENDO, TCD, HCD and DIV,
' and a rate is looked up in 基礎率. Amounts are computed from these, and one UPDATE per row, keyed
' by PKSEQ, is issued while the reader is still open. Any exception is rethrown with the method
' name prefixed.
Imports System.Data.Odbc

Partial Public Class ClsKousinJ

    ' 養護老人ホーム
    Public Function J070316F更1(ByVal gikbn1 As Integer) As Boolean
        Dim rtn As Boolean = False
        Dim taisyoym As Date
        Dim dr As OdbcDataReader = Nothing
        Dim str As String
        Dim s As String
        Dim ss As String
        Dim st As String

        Dim tougetuLC01 As Decimal
        Dim kairyouLC02 As Decimal
        Dim hoyouritu1 As Decimal
        Dim kokuhiritu As Decimal
        Dim km As Decimal
        Dim wk1 As Decimal
        Dim wk2 As Decimal
        Dim wk3 As Decimal
        Dim wk4 As Decimal
        Dim wk5 As Decimal
        Dim ss2 As Decimal
        Dim wk7 As Decimal

        str = "select "
        str = str & " tb1.PKSEQ as tb1_PKSEQ"
        str = str & ",tb1.NENDO as tb1_NENDO"
        str = str & ",tb1.TUKI as tb1_TUKI"
        str = str & ",tb1.TCD as tb1_TCD"
        str = str & ",tb1.HCD as tb1_HCD"
        str = str & ",tb1.DIV as tb1_DIV"
        str = str & ",tb1.KBN as tb1_KBN"
        str = str & ",tb1.CHKKEY as tb1_CHKKEY"
        str = str & ",tb1.J0001 as tb1_J0001"
        str = str & ",tb1.J0002 as tb1_J0002"
        str = str & ",tb1.J0003 as tb1_J0003"
        str = str & ",tb1.J0004 as tb1_J0004"
        str = str & ",tb1.J0010 as tb1_J0010"
        str = str & ",tb1.J0011 as tb1_J0011"
        str = str & ",tb1.J0012 as tb1_J0012"
        str = str & ",tb1.J0013 as tb1_J0013"
        str = str & ",tb1.J0014 as tb1_J0014"
        str = str & ",tb1.J0015 as tb1_J0015"
        str = str & ",tb1.J0016 as tb1_J0016"
        str = str & ",tb1.J0017 as tb1_J0017"
        str = str & ",tb1.J0018 as tb1_J0018"
        str = str & ",tb1.J0019 as tb1_J0019"

        str = str & " from JISY08KF731 as tb1"
        str = str & "  where tb1.NENDO = " & " '" & FiscalYear & "' "
        str = str & " and " & " tb1.TCD = " & " " & PrefectureNumber.ToString() & " "

        ' gikbn1 picks the insurer filter: 0 keeps only rows whose HCD equals InsurerNumber, and 1
        ' keeps rows whose 保険者マスタ entry has SEL = 1. Any other value fails both branches and
        ' selects nothing.
        str = str & " and  ((tb1.HCD =  " & InsurerNumber.ToString() & "  and " & "  " & gikbn1.ToString() & " = 0)" & " or" & " ( (select SEL from 保険者マスタ where " & " TCD = tb1.TCD " & " and " & " HCD = tb1.HCD)" & "  = 1 " & " and  " & " " & gikbn1.ToString() & "= 1))"

        ' BETWEEN is inclusive, so HCD 300 and 887 themselves are included.
        str = str & "  and " & " tb1.HCD" & " between" & " 300 and 887 "
        str = str & " and " & " tb1.KBN = " & "'7316' "

        Try
            dr = _database.ExecuteSql2(str)
            If dr.HasRows Then
                Do Until dr.Read() = False
                    taisyoym = dr("tb1_NENDO")
                    tougetuLC01 = dr("tb1_J0011")
                    kairyouLC02 = dr("tb1_J0012")
                    hoyouritu1 = dr("tb1_J0014")
                    kokuhiritu = dr("tb1_J0015")
                    km = dr("tb1_J0016")
                    ' wk1 is the JISY08F31 J0017 for the same NENDO, TCD, HCD and DIV. It scales
                    ' both the 公費 and 国保 amounts and is written back as J0017.
                    wk1 = Refer2("JISY08F31", "J0017", "NENDO" & " = " & "'" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "DIV" & " = " & dr("tb1_DIV"), "")
                    '公費　ヌ
                    wk4 = _common.Round((tougetuLC01 - hoyouritu1) * wk1, 0, enmRoundType.ROUND_DOWN)
                    ss = "基礎率"
                    s = "率"
                    st = "年度 = '" & taisyoym & "' And 区分コード = 13"
                    ' The rate for this row's year with 区分コード 13 feeds wk2 only.
                    ss2 = Refer2(ss, s, st, "")
                    'ワ
                    wk2 = _common.Round(wk4 * 7 / 10, 0, enmRoundType.ROUND_DOWN) + _common.Round(wk4 * ss2, 0, enmRoundType.ROUND_DOWN)

                    '請求額（公費）　ヲ
                    wk3 = _common.Round(If(tougetuLC01 - hoyouritu1 = 0, 0D, _common.Round((_common.Round((tougetuLC01 - hoyouritu1) * 7 / 10, 0, enmRoundType.ROUND_DOWN) + km) / (tougetuLC01 - hoyouritu1), 8, enmRoundType.ROUND_OFF) * wk4), 0, enmRoundType.ROUND_DOWN)
                    '国保　ヨ
                    wk5 = _common.Round(kairyouLC02 * wk1, 0, enmRoundType.ROUND_DOWN)

                    '請求額（国保）　ヲ
                    wk7 = If(dr("tb1_DIV") >= "01" And dr("tb1_DIV") <= "09", wk2, If(dr("tb1_DIV") >= "10" And dr("tb1_DIV") <= "18", wk3, wk5))

                    s = "UPDATE JISY08KF731 SET "
                    ' The source values are written as quoted literals with single quotes doubled.
                    s = s & " J0001 = " & " '" & (Refer("JISY08F31", "J0001", "NENDO" & " = " & "'" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "DIV" & " = " & dr("tb1_DIV"), "") & "").Replace("'", "''") & "'"              '件数
                    s = s & ",J0002 = " & " '" & (Refer("JISY08F31", "J0002", "NENDO" & " = " & "'" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "DIV" & " = " & dr("tb1_DIV"), "") & "").Replace("'", "''") & "'"              '日数
                    s = s & ",J0003 = " & " '" & (Refer("JISY08F31", "J0003", "NENDO" & " = " & "'" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "DIV" & " = " & dr("tb1_DIV"), "") & "").Replace("'", "''") & "'"              '人員
                    s = s & ",J0004 = " & " '" & (Refer("JISY08F31", "J0004", "NENDO" & " = " & "'" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "DIV" & " = " & dr("tb1_DIV"), "") & "").Replace("'", "''") & "'"              '決定額
                    s = s & ",J0010 = " & " '" & (Refer("JISY08F31", "J0010", "NENDO" & " = " & "'" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "DIV" & " = " & dr("tb1_DIV"), "") & "").Replace("'", "''") & "'"              '決定額
                    ' The remainder after subtracting J0012, J0014 and J0015 from J0011 is stored
                    ' as 自己負担額.
                    s = s & ",J0013 = " & " " & (tougetuLC01 - kairyouLC02 - hoyouritu1 - kokuhiritu)              '自己負担額
                    s = s & ",J0017 = " & " " & wk1              '点数
                    s = s & ",J0018 = " & " " & wk4              '請求額（公費）
                    s = s & ",J0019 = " & " " & wk7

                    ' Each UPDATE touches only the row just read, identified by its PKSEQ.
                    s += " where PKSEQ = " & dr("tb1_PKSEQ") & ";"

                    '実行
                    _database.ExecuteSql(s)
                Loop
            End If
            ' This is reached only when every row was updated without error, and also when no rows
            ' matched.
            rtn = True
        Catch ex As Exception
            Throw New Exception("J070316F更1 " & ex.Message, ex)
        Finally
            ' The reader is disposed even when the query or an update throws.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try
        Return rtn
    End Function
End Class
