' Recomputes derived amounts for JISY08KF721 rows with KBN '7211Z' in the current fiscal year and
' prefecture, either for one insurer or for every insurer flagged in 保険者マスタ. For each selected
' row, a rate and text fields are looked up in JISY08F21F by the same NENDO, TCD, HCD and DIV, and
' a base rate is read from 基礎率. The row is then rewritten by PKSEQ. Option Strict Off lets reader
' values and lookup results be assigned to Decimal and Date without explicit conversion.
Option Strict Off
Option Explicit On
Imports System.Data.Odbc
Imports System.Math

Partial Public Class ClsKousinJ

#Region "償還払い(JISY08KF721更)"
    '///////////////////////////////////////////////////////////////////////////////////////
    ' 名称              : (J) 数量 を集計
    '///////////////////////////////////////////////////////////////////////////////////////
    Public Function J070211FZ更1(gikbn1 As Integer) As Boolean

        Dim rdta As OdbcDataReader = Nothing
        Dim result As Boolean = False
        Dim sql As String = ""

        '2006/4/4 Ver2_01(2)(EBF4)高額療養費多数回該当（出さない）------------------------
        sql = "select "
        sql = sql & " tb1.PKSEQ as tb1_PKSEQ"
        sql = sql & ",tb1.NENDO as tb1_NENDO"
        sql = sql & ",tb1.TUKI as tb1_TUKI"
        sql = sql & ",tb1.TCD as tb1_TCD"
        sql = sql & ",tb1.HCD as tb1_HCD"
        sql = sql & ",tb1.DIV as tb1_DIV"
        sql = sql & ",tb1.KBN as tb1_KBN"
        sql = sql & ",tb1.CHKKEY as tb1_CHKKEY"
        sql = sql & ",tb1.J0001 as tb1_J0001"
        sql = sql & ",tb1.J0002 as tb1_J0002"
        sql = sql & ",tb1.J0003 as tb1_J0003"
        sql = sql & ",tb1.J0004 as tb1_J0004"
        sql = sql & ",tb1.J0010 as tb1_J0010"
        sql = sql & ",tb1.J0011 as tb1_J0011"
        sql = sql & ",tb1.J0012 as tb1_J0012"
        sql = sql & ",tb1.J0013 as tb1_J0013"
        sql = sql & ",tb1.J0014 as tb1_J0014"
        sql = sql & ",tb1.J0015 as tb1_J0015"
        sql = sql & ",tb1.J0016 as tb1_J0016"
        sql = sql & ",tb1.J0017 as tb1_J0017"
        sql = sql & ",tb1.J0018 as tb1_J0018"
        sql = sql & ",tb1.J0019 as tb1_J0019"
        ' The filter that follows picks rows by gikbn1. With 0 it keeps only HCD equal to
        ' InsurerNumber, and with 1 it keeps any HCD whose 保険者マスタ SEL is 1. Any other value
        ' matches neither branch. HCD must also lie between 300 and 887 inclusive.
        sql = sql & " from JISY08KF721 as tb1"
        sql = sql & "  where tb1.NENDO =  '" & FiscalYear & "'" & _
                    "  and  tb1.TCD =  " & PrefectureNumber.ToString & _
                    "  and  (" & _
                      "(tb1.HCD =  " & InsurerNumber.ToString & _
                        "  and   " & gikbn1.ToString & " = 0" & _
                      ")" & _
                      " or (" & _
                        " (select SEL from 保険者マスタ where  TCD = tb1.TCD " & _
                        " and  HCD = tb1.HCD)" & _
                        "  = 1 " & _
                        " and   " & gikbn1.ToString & "= 1" & _
                      ")" & _
                    ")" & _
                    "  and  tb1.HCD between 300 and 887 " & _
                    " and  tb1.KBN = '7211Z' "

        '----------------------------------------------------------------------------------

        Try
            rdta = _database.ExecuteSql2(sql)
            Dim d1, d2, d3 As Decimal
            Dim dt As Date
            Dim updsql As String

            ' With no matching rows the loop is skipped and the method still returns True.
            If rdta.HasRows Then         '2014/4/23修正（レコードなしエラー対応）

                Do While rdta.Read
                    dt = rdta("tb1_NENDO")
                    ' d1 - d3 is the base used by the burden and 8/10 calculations below.
                    d1 = rdta("tb1_J0011") : d2 = rdta("tb1_J0012") : d3 = rdta("tb1_J0014")
                    Dim k1, k2, k3 As Decimal
                    k1 = rdta("tb1_J0015") : k2 = rdta("tb1_J0016")
                    ' k3 is the J0017 rate from the JISY08F21F row with the same four keys,
                    ' rounded to 4 decimals.
                    k3 = _common.Round(Refer2("JISY08F21F", "J0017", "NENDO = '" & rdta("tb1_NENDO") & "'" & " And " & "TCD" & _
                                " = " & rdta("tb1_TCD") & " And " & "HCD" & " = " & rdta("tb1_HCD") & " And " & _
                                "DIV" & " = " & rdta("tb1_DIV"), ""), 4, enmRoundType.ROUND_OFF)
                    Dim k4, ks18a As Decimal
                    ' k4 truncates (d1 - d3) * k3: with d1 = 1000, d3 = 200 and k3 = 0.3 it is
                    ' 240.
                    k4 = _common.Round((d1 - d3) * k3, 0, enmRoundType.ROUND_DOWN)        '負担額
                    ' A zero base would divide by zero, so ks18a is 0 in that case. Otherwise
                    ' (floor of 8/10 of the base + k2) / base is rounded to 8 decimals, multiplied
                    ' by k4, and truncated. With base 800, k2 = 50 and k4 = 240, this gives 690 /
                    ' 800 = 0.8625, so ks18a = 207.
                    ks18a = If((d1 - d3) = 0, 0, _common.Round(_common.Round((_common.Round((d1 - d3) * 8 / 10, 0, enmRoundType.ROUND_DOWN) + k2) / (d1 - d3), 8, enmRoundType.ROUND_OFF) * k4, 0, enmRoundType.ROUND_DOWN))
                    Dim h_kei As Decimal
                    ' With d2 = 500 and k3 = 0.3, h_kei is 150.
                    h_kei = _common.Round(d2 * k3, 0, enmRoundType.ROUND_DOWN)
                    Dim ks86, ks10 As Decimal
                    ' ks86 is the 率 for the row's year and 区分コード 13, rounded to 8 decimals.
                    ks86 = _common.Round(Refer2("基礎率", "率", "年度 = '" & dt & "' And 区分コード = 13", ""), 8, enmRoundType.ROUND_OFF)
                    ' Each part is truncated separately: with k4 = 240 and ks86 = 0.05 the result
                    ' is 192 + 12 = 204.
                    ks10 = _common.Round(k4 * 8 / 10, 0, enmRoundType.ROUND_DOWN) + _common.Round(k4 * ks86, 0, enmRoundType.ROUND_DOWN)
                    '--------------------------------------------------------------------------------------
                    Dim kei_J19 As Decimal '３割換算適用区分
                    ' DIV 01 to 15 takes ks10, DIV 16 to 30 takes ks18a, and any other DIV takes
                    ' h_kei.
                    kei_J19 = If(rdta("tb1_DIV") >= "01" And rdta("tb1_DIV") <= "15", ks10, _
                    If(rdta("tb1_DIV") >= "16" And rdta("tb1_DIV") <= "30", ks18a, h_kei))

                    updsql = "UPDATE JISY08KF721 SET "
                    ' J0001 to J0004 and J0010 are copied as text from the matching JISY08F21F
                    ' row. Single quotes are doubled so each value stays inside its SQL literal.
                    updsql = updsql & " J0001 =  '" & (Refer("JISY08F21F", "J0001", "NENDO = '" & rdta("tb1_NENDO") & "'" & " And " & "TCD" & _
                                " = " & rdta("tb1_TCD") & " And " & "HCD" & " = " & rdta("tb1_HCD") & " And " & _
                                "DIV" & " = " & rdta("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    updsql = updsql & ",J0002 =  '" & (Refer("JISY08F21F", "J0002", "NENDO = '" & rdta("tb1_NENDO") & "'" & " And " & "TCD" & _
                                        " = " & rdta("tb1_TCD") & " And " & "HCD" & " = " & rdta("tb1_HCD") & " And " & _
                                        "DIV" & " = " & rdta("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    updsql = updsql & ",J0003 =  '" & (Refer("JISY08F21F", "J0003", "NENDO = '" & rdta("tb1_NENDO") & "'" & " And " & "TCD" & _
                                        " = " & rdta("tb1_TCD") & " And " & "HCD" & " = " & rdta("tb1_HCD") & " And " & _
                                        "DIV" & " = " & rdta("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    updsql = updsql & ",J0004 =  '" & (Refer("JISY08F21F", "J0004", "NENDO = '" & rdta("tb1_NENDO") & "'" & " And " & "TCD" & _
                                        " = " & rdta("tb1_TCD") & " And " & "HCD" & " = " & rdta("tb1_HCD") & " And " & _
                                        "DIV" & " = " & rdta("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    updsql = updsql & ",J0010 =  '" & (Refer("JISY08F21F", "J0010", "NENDO = '" & rdta("tb1_NENDO") & "'" & " And " & "TCD" & _
                                        " = " & rdta("tb1_TCD") & " And " & "HCD" & " = " & rdta("tb1_HCD") & " And " & _
                                        "DIV" & " = " & rdta("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    ' For example, 1000 - 500 - 200 - 30 = 270.
                    updsql = updsql & ",J0013 =  " & (d1 - d2 - d3 - k1)
                    updsql = updsql & ",J0017 =  " & k3
                    updsql = updsql & ",J0018 =  " & k4
                    updsql = updsql & ",J0019 =  " & kei_J19
                    updsql += " where PKSEQ = " & rdta("tb1_PKSEQ") & ";"

                    ' Each row is written as soon as it is computed, one statement per row.
                    _database.ExecuteSql(updsql)

                Loop

            End If                      '　2014/4/23修正

            result = True                           '[4/10修正]  (2010/1/20コメント解除)
            Return result          '[4/10修正]  (2010/1/20コメント解除)

        Catch ex As Exception
            ' Any failure is rethrown with the method name prefixed to the message and the
            ' original kept as the inner exception.
            Throw New Exception("J070211FZ更1 " & ex.Message, ex)

        Finally
            ' The reader is disposed on both success and failure.
            If rdta IsNot Nothing Then rdta.Dispose()

        End Try
    End Function

#End Region

End Class
