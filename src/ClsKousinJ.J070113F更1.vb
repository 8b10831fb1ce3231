Option Strict Off
Option Explicit On
Imports System.Data.OleDb

Imports System.Data.Odbc

Partial Public Class ClsKousinJ

#Region "時点データ入力チェック"

#Region "J070113F更新"
    ''' <summary>
    ''' J070113F更新
    ''' </summary>
    Public Function J070113F更1(ByVal gikbn1 As Integer) As Boolean

        '①初期処理

        Dim OdrRd_JISY08KF711 As OdbcDataReader = Nothing
        ' Seikyu stays False until every matching row has been updated; any failure is rethrown
        ' from the Catch block rather than returned as False.
        Dim Seikyu As Boolean = False


        Dim Sql As String

        '時点データのSQL
        Sql = "select "
        ' The stored J0018 and J0019 are selected so that a row with a nonzero 入力フラグ can keep its
        ' entered values in place of computed ones.
        Sql = Sql & " tb1.PKSEQ as tb1_PKSEQ"
        Sql = Sql & ",tb1.NENDO as tb1_NENDO"
        Sql = Sql & ",tb1.TUKI as tb1_TUKI"
        Sql = Sql & ",tb1.TCD as tb1_TCD"
        Sql = Sql & ",tb1.HCD as tb1_HCD"
        Sql = Sql & ",tb1.DIV as tb1_DIV"
        Sql = Sql & ",tb1.KBN as tb1_KBN"
        Sql = Sql & ",tb1.CHKKEY as tb1_CHKKEY"
        Sql = Sql & ",tb1.J0001 as tb1_J0001"
        Sql = Sql & ",tb1.J0002 as tb1_J0002"
        Sql = Sql & ",tb1.J0003 as tb1_J0003"
        Sql = Sql & ",tb1.J0004 as tb1_J0004"
        Sql = Sql & ",tb1.J0010 as tb1_J0010"
        Sql = Sql & ",tb1.J0011 as tb1_J0011"
        Sql = Sql & ",tb1.J0012 as tb1_J0012"
        Sql = Sql & ",tb1.J0013 as tb1_J0013"
        Sql = Sql & ",tb1.J0161 as tb1_J0161"
        Sql = Sql & ",tb1.J0014 as tb1_J0014"
        Sql = Sql & ",tb1.J0015 as tb1_J0015"
        Sql = Sql & ",tb1.J0016 as tb1_J0016"
        Sql = Sql & ",tb1.J0017 as tb1_J0017"
        Sql = Sql & ",tb1.J0018 as tb1_J0018"
        Sql = Sql & ",tb1.J0019 as tb1_J0019"
        Sql = Sql & ",tb1.入力フラグ as tb1_入力フラグ"
        Sql = Sql & " from JISY08KF711 as tb1"
        ' NENDO is compared as a quoted string, while TCD and HCD are compared as numbers.
        Sql = Sql & "  where tb1.NENDO =  '" & CStr(FiscalYear) & "' "
        Sql = Sql & " and  tb1.TCD =  " & PrefectureNumber.ToString()
        ' gikbn1 is written into the SQL as a literal. With 0, only InsurerNumber's rows match.
        ' With 1, every insurer whose 保険者マスタ SEL is 1 matches. Any other value matches no row. An
        ' insurer with no 保険者マスタ row gets NULL from the subquery and is left out.
        Sql = Sql & " and  ((tb1.HCD =  " & InsurerNumber.ToString() & "  and   " & gikbn1.ToString() & " = 0) or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString() & "= 1))"
        ' The HCD range applies to both branches, so in single-insurer mode an InsurerNumber
        ' outside 300 to 887 selects nothing.
        Sql = Sql & " and  tb1.HCD between 300 and 887 "
        Sql = Sql & " and  tb1.KBN = '7113' "


        ' Rebuilt for each row read, and each statement targets only that row through its PKSEQ.
        Dim Sql_UPDATE As String


        Try
            '②データ読込処理
            OdrRd_JISY08KF711 = _database.ExecuteSql2(Sql)

            ' With no matching rows nothing is updated and the function still returns True.
            If OdrRd_JISY08KF711.HasRows = True Then
                While OdrRd_JISY08KF711.Read()
                    ' 健保施設機能マスタの1百万円
                    Dim K1Hyakuman As String = Refer("JISY08F121", "J0001", "NENDO = '" & OdrRd_JISY08KF711("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdrRd_JISY08KF711("tb1_TCD") & " And " & "HCD" & " = " & OdrRd_JISY08KF711("tb1_HCD") & " And " & "DIV" & " = " & OdrRd_JISY08KF711("tb1_DIV"), "")
                    ' 入力フラグ is forced to 0 when the JISY08F121 J0001 lookup is empty, so such a
                    ' row is always recomputed and 0 is written back.
                    Dim 入力フラグ As Decimal
                    Dim 基礎率 As Decimal
                    Dim 率等 As Decimal
                    Dim 一般療養費額額 As Decimal
                    Dim 現金給付額 As Decimal

                    If K1Hyakuman = "" Then
                        入力フラグ = 0
                    Else
                        入力フラグ = OdrRd_JISY08KF711("tb1_入力フラグ")
                    End If

                    '率等を求めます

                    Dim nendo As Date
                    ' With 入力フラグ 0, 率等 is JISY08F121 J0017 rounded to 4 places, and 基礎率 is the
                    ' 区分コード 13 rate rounded to 8 places. 一般療養費額額 is (J0011 - J0014) × 率等, rounded
                    ' down. 現金給付額 is its 7/10 rounded down, minus J0161 × 率等 rounded down, plus
                    ' 一般療養費額額 × 基礎率 rounded down. Example: J0011 = 1000, J0014 = 200, 率等 = 0.5,
                    ' J0161 = 100 and 基礎率 = 0.1 give 400, then 280 - 50 + 40 = 270. With a nonzero
                    ' flag, J0018 and J0019 are used as stored.
                    Dim J0011 As Decimal    '医療給付費総額（実績）
                    Dim J0012 As Decimal    '他法給付額
                    Dim J0161 As Decimal    '高額療養費公費負担額（実績）
                    Dim J0014 As Decimal    '診療報酬請求分の25%対象額
                    Dim J0015 As Decimal    '手数料　定率分　調剤分
                    Dim J0016 As Decimal    '手数料　定率分　診療分
                    ' 大計率割合 is 0 when J0011 - J0014 is 0, which avoids dividing by zero. Otherwise
                    ' a ratio rounded to 8 places is multiplied by 一般療養費額額 and rounded down.
                    ' 大計率_24Ｆ is J0012 × 率等 rounded down. With a nonzero flag, both take the
                    ' stored J0019.
                    Dim 大計率割合 As Decimal
                    Dim 大計率_24Ｆ As Decimal


                    ' With Option Strict Off, the reader's Object values are converted implicitly
                    ' to Date and Decimal here.
                    nendo = OdrRd_JISY08KF711("tb1_NENDO")
                    J0011 = OdrRd_JISY08KF711("tb1_J0011")
                    J0012 = OdrRd_JISY08KF711("tb1_J0012")
                    J0161 = OdrRd_JISY08KF711("tb1_J0161")
                    J0014 = OdrRd_JISY08KF711("tb1_J0014")
                    J0015 = OdrRd_JISY08KF711("tb1_J0015")
                    J0016 = OdrRd_JISY08KF711("tb1_J0016")

                    '健保施設機能マスタに保存する値

                    '基礎率 = 基礎率マスタの率(年度=" & Nendo & "And 区分コード = 13)
                    基礎率 = _common.Round(Refer2("基礎率", "率", "年度 = '" & CStr(nendo) & "' And 区分コード = 13", ""), 8, enmRoundType.ROUND_OFF)

                    '率を求めます ' 健保施設機能-1-1Fの率(年度=" & Nendo & ")
                    率等 = _common.Round(Refer2("JISY08F121", "J0017", "NENDO = '" & OdrRd_JISY08KF711("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdrRd_JISY08KF711("tb1_TCD") & " And " & "HCD" & " = " & OdrRd_JISY08KF711("tb1_HCD") & " And " & "DIV" & " = " & OdrRd_JISY08KF711("tb1_DIV"), ""), 4, enmRoundType.ROUND_OFF)

                    一般療養費額額 = If(入力フラグ = 0, _common.Round(((J0011 - J0014) * 率等), 0, enmRoundType.ROUND_DOWN), OdrRd_JISY08KF711("tb1_J0018"))
                    現金給付額 = If(入力フラグ = 0, (_common.Round(一般療養費額額 * 7 / 10, 0, enmRoundType.ROUND_DOWN) - _common.Round(J0161 * 率等, 0, enmRoundType.ROUND_DOWN)) + _common.Round(一般療養費額額 * 基礎率, 0, enmRoundType.ROUND_DOWN), OdrRd_JISY08KF711("tb1_J0019"))
                    大計率割合 = If(入力フラグ = 0, If((J0011 - J0014) = 0, 0, _common.Round(_common.Round(((_common.Round((J0011 - J0014) * 7 / 10, 0, enmRoundType.ROUND_DOWN) - J0161) + J0016) / (J0011 - J0014), 8, enmRoundType.ROUND_OFF) * 一般療養費額額, 0, enmRoundType.ROUND_DOWN)), OdrRd_JISY08KF711("tb1_J0019"))
                    大計率_24Ｆ = If(入力フラグ = 0, _common.Round(J0012 * 率等, 0, enmRoundType.ROUND_DOWN), OdrRd_JISY08KF711("tb1_J0019"))

                    ' Only one of the three candidates is stored in J0019, chosen by DIV: 01 to 15
                    ' picks 現金給付額, 16 to 30 picks 大計率割合, and anything else picks 大計率_24Ｆ.
                    Dim Kin1 As Decimal = If(OdrRd_JISY08KF711("tb1_DIV") >= "01" And OdrRd_JISY08KF711("tb1_DIV") <= "15", 現金給付額, If(OdrRd_JISY08KF711("tb1_DIV") >= "16" And OdrRd_JISY08KF711("tb1_DIV") <= "30", 大計率割合, 大計率_24Ｆ))
                    Sql_UPDATE = "UPDATE JISY08KF711 SET "
                    ' Text copied from JISY08F121 has its single quotes doubled before it is
                    ' placed inside the quoted SQL value.
                    Sql_UPDATE = Sql_UPDATE & " J0001 =  '" & K1Hyakuman.Replace("'", "''") & "'"
                    Sql_UPDATE = Sql_UPDATE & ",J0002 =  '" & (Refer("JISY08F121", "J0002", "NENDO = '" & OdrRd_JISY08KF711("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdrRd_JISY08KF711("tb1_TCD") & " And " & "HCD" & " = " & OdrRd_JISY08KF711("tb1_HCD") & " And " & "DIV" & " = " & OdrRd_JISY08KF711("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    Sql_UPDATE = Sql_UPDATE & ",J0003 =  '" & (Refer("JISY08F121", "J0003", "NENDO = '" & OdrRd_JISY08KF711("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdrRd_JISY08KF711("tb1_TCD") & " And " & "HCD" & " = " & OdrRd_JISY08KF711("tb1_HCD") & " And " & "DIV" & " = " & OdrRd_JISY08KF711("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    Sql_UPDATE = Sql_UPDATE & ",J0004 =  '" & (Refer("JISY08F121", "J0004", "NENDO = '" & OdrRd_JISY08KF711("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdrRd_JISY08KF711("tb1_TCD") & " And " & "HCD" & " = " & OdrRd_JISY08KF711("tb1_HCD") & " And " & "DIV" & " = " & OdrRd_JISY08KF711("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    Sql_UPDATE = Sql_UPDATE & ",J0010 =  '" & (Refer("JISY08F121", "J0010", "NENDO = '" & OdrRd_JISY08KF711("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdrRd_JISY08KF711("tb1_TCD") & " And " & "HCD" & " = " & OdrRd_JISY08KF711("tb1_HCD") & " And " & "DIV" & " = " & OdrRd_JISY08KF711("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    ' J0013 is recomputed whatever the flag says. Example: 1000 - 100 - 200 - 50 =
                    ' 650.
                    Sql_UPDATE = Sql_UPDATE & ",J0013 =  " & J0011 - J0012 - J0014 - J0015
                    Sql_UPDATE = Sql_UPDATE & ",J0017 =  " & 率等
                    Sql_UPDATE = Sql_UPDATE & ",J0018 =  " & 一般療養費額額
                    Sql_UPDATE = Sql_UPDATE & ",J0019 =  " & Kin1
                    Sql_UPDATE = Sql_UPDATE & ",入力フラグ =  " & 入力フラグ
                    Sql_UPDATE = Sql_UPDATE & " where PKSEQ = " & OdrRd_JISY08KF711("tb1_PKSEQ") & ";"

                    ' The update runs while the reader is still open on the select's results.
                    _database.ExecuteSql(Sql_UPDATE)

                End While
            End If


            Seikyu = True

        Catch ex As Exception
            ' The method name is prefixed to the message, and the original exception is kept as
            ' the inner exception.
            Throw New Exception("J070113F更1 " & ex.Message, ex)
        Finally
            ' The reader is released here on both success and failure.
            If OdrRd_JISY08KF711 IsNot Nothing Then
                OdrRd_JISY08KF711.Dispose()
            End If

        End Try

        Return Seikyu

    End Function
#End Region

#End Region

End Class
