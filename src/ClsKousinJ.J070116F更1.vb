' Recomputes and writes back JISY08KF711 rows of kind 7116 for the current FiscalYear and
' PrefectureNumber, limited to HCD 300 to 887 and filtered by gikbn1. Each row read through dr
' draws reference values from JISY08F121 and a rate from 基礎率. It then derives J0018 and a J0019
' chosen by DIV range, and issues an UPDATE on the same PKSEQ while the reader is still open. Any
' failure is rethrown with the method name prefixed.
Option Explicit On

Imports System.Data.SqlClient
Imports System.Data.Odbc
Partial Public Class ClsKousinJ

    ' **********************************************************************************
    '	処理概要：JISY08KF711 区分7116 入力データ更新
    ' **********************************************************************************
    Public Function J070116F更1(ByVal gikbn1 As Integer) As Boolean
        Dim sn As String

        ' Declared up front as Nothing so the Finally block can dispose it whichever step fails.
        Dim dr As OdbcDataReader = Nothing

        ' The only explicit return is True after the loop and errors leave through the rethrow, so
        ' callers see True or an exception.
        J070116F更1 = False
        ' The tb1_ aliases built here are the names dr.Item reads inside the loop.
        sn = "select "
        sn = sn & " tb1.PKSEQ as tb1_PKSEQ"
        sn = sn & ",tb1.NENDO as tb1_NENDO"
        sn = sn & ",tb1.TUKI as tb1_TUKI"
        sn = sn & ",tb1.TCD as tb1_TCD"
        sn = sn & ",tb1.HCD as tb1_HCD"
        sn = sn & ",tb1.DIV as tb1_DIV"
        sn = sn & ",tb1.KBN as tb1_KBN"
        sn = sn & ",tb1.CHKKEY as tb1_CHKKEY"

        sn = sn & ",tb1.J0001 as tb1_J0001"
        sn = sn & ",tb1.J0002 as tb1_J0002"
        sn = sn & ",tb1.J0003 as tb1_J0003"
        sn = sn & ",tb1.J0004 as tb1_J0004"

        sn = sn & ",tb1.J0010 as tb1_J0010"
        sn = sn & ",tb1.J0011 as tb1_J0011"
        sn = sn & ",tb1.J0012 as tb1_J0012"
        ' 2018/06/26 標準報酬改定対応 ADD START
        sn = sn & ",tb1.J0013 as tb1_J0013"
        ' 2018/06/26 標準報酬改定対応 ADD END

        sn = sn & ",tb1.J0161 as tb1_J0161"
        sn = sn & ",tb1.J0014 as tb1_J0014"
        sn = sn & ",tb1.J0015 as tb1_J0015"
        sn = sn & ",tb1.J0016 as tb1_J0016"
        sn = sn & ",tb1.J0017 as tb1_J0017"
        ' 2018/06/26 標準報酬改定対応 ADD START
        sn = sn & ",tb1.J0018 as tb1_J0018"
        sn = sn & ",tb1.J0019 as tb1_J0019"
        ' 2018/06/26 標準報酬改定対応 ADD END

        sn = sn & ",tb1.入力フラグ as tb1_入力フラグ"

        sn = sn & " from JISY08KF711 as tb1"
        ' NENDO is compared as quoted text, while TCD and HCD are compared unquoted as numbers.
        sn = sn & "  where tb1.NENDO =  '" & FiscalYear & "' "
        sn = sn & " and  tb1.TCD =  " & PrefectureNumber.ToString
        ' 2019/01/31 担当者券種4000番台追加 ADD START
        sn = sn & "  and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0) or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1))"
        ' 2019/01/31 担当者券種4000番台追加 ADD END
        sn = sn & "  and  tb1.HCD between 300 and 887 "
        ' With the gikbn1 condition, 0 matches only HCD = InsurerNumber and 1 matches any HCD
        ' whose 保険者マスタ row has SEL = 1. Any other gikbn1 matches no row, so nothing is updated and
        ' True is returned.
        sn = sn & " and  tb1.KBN = '7116' "

        Try
            dr = _database.ExecuteSql2(sn)

            ' With no matching rows the loop is skipped and the method still returns True.
            If dr.HasRows Then
                While (dr.Read())
                    '標準計算報酬月額
                    Dim w_J0001 As String = Refer("JISY08F121", "J0001", "NENDO = '" & dr.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD") & " And " & "DIV" & " = " & dr.Item("tb1_DIV"), "")
                    Dim w_NewFlg As Decimal
                    If w_J0001 = "" Then
                        w_NewFlg = 0
                    Else
                        ' A nonzero stored flag keeps the stored J0018 and J0019 instead of
                        ' recomputing them.
                        w_NewFlg = dr.Item("tb1_入力フラグ")
                    End If

                    '年度
                    Dim w_NENDO As Date = dr.Item("tb1_NENDO")
                    '所得月額
                    Dim w_J0011 As Decimal = dr.Item("tb1_J0011")
                    '支払月額
                    Dim w_J0012 As Decimal = dr.Item("tb1_J0012")
                    'その他
                    Dim w_J0161 As Decimal = dr.Item("tb1_J0161")
                    '調整
                    Dim w_J0014 As Decimal = dr.Item("tb1_J0014")
                    '不足額
                    Dim w_J0015 As Decimal = dr.Item("tb1_J0015")
                    '被保険者数
                    Dim w_J0016 As Decimal = dr.Item("tb1_J0016")
                    '保険料率
                    Dim w_Rate As Decimal = Refer2("基礎率", "率", "年度 = '" & w_NENDO & "' And 区分コード = 13", "")
                    '印字用保険料率
                    Dim w_J0017 As Decimal = Refer2("JISY08F121", "J0017", "NENDO = '" & dr.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD") & " And " & "DIV" & " = " & dr.Item("tb1_DIV"), "")
                    ' 2018/06/26 標準報酬改定対応 ADD START
                    '標準報酬月額
                    Dim w_J0018 As Decimal = If(w_NewFlg = 0, _common.Round((w_J0011 - w_J0014) * w_J0017, 0, enmRoundType.ROUND_DOWN), dr.Item("tb1_J0018"))
                    '当月総額(変動分のみ)
                    Dim w_J0019 As Decimal
                    ' Example: J0011 = 300000, J0014 = 0 and J0017 = 0.05 give J0018 = 15000. With
                    ' J0161 = 20000 and w_Rate = 0.1, this gives 10500 - 1000 + 1500 = 11000; each
                    ' term is floored separately.
                    w_J0019 = If(w_NewFlg = 0, _common.Round(((w_J0018 * 7) / 10), 0, enmRoundType.ROUND_DOWN) - _common.Round(w_J0161 * w_J0017, 0, enmRoundType.ROUND_DOWN) + _common.Round(w_J0018 * w_Rate, 0, enmRoundType.ROUND_DOWN), dr.Item("tb1_J0019"))
                    '健康保険分（介護非該当者）
                    Dim w_J0019_1 As Decimal
                    ' The zero check guards the division. Example: with base 300000, J0161 = 20000
                    ' and J0016 = 10, the ratio is 190010 / 300000 = 0.63336667 at 8 places; times
                    ' 15000 this is floored to 9500.
                    w_J0019_1 = If(w_NewFlg = 0, _common.Round(If((w_J0011 - w_J0014) = 0, 0, (_common.Round(((_common.Round(((w_J0011 - w_J0014) * 7) / 10, 0, enmRoundType.ROUND_DOWN) - w_J0161 + w_J0016) / (w_J0011 - w_J0014)), 8, enmRoundType.ROUND_OFF) * w_J0018)), 0, enmRoundType.ROUND_DOWN), dr.Item("tb1_J0019"))
                    '介護保険者分（介護非該当者）
                    Dim w_J0019_2 As Decimal
                    ' J0012 times J0017, floored; example 100000 × 0.05 = 5000.
                    w_J0019_2 = If(w_NewFlg = 0, _common.Round((w_J0012 * w_J0017), 0, enmRoundType.ROUND_DOWN), dr.Item("tb1_J0019"))

                    Dim w_J0019_3 As Decimal
                    ' DIV is compared as text. "01" to "15" take w_J0019, "16" to "30" take
                    ' w_J0019_1, and anything else takes w_J0019_2; for example "5" sorts above
                    ' "30". With a nonzero flag all three hold the stored J0019.
                    w_J0019_3 = If(dr.Item("tb1_DIV") >= "01" And dr.Item("tb1_DIV") <= "15", w_J0019, If(dr.Item("tb1_DIV") >= "16" And dr.Item("tb1_DIV") <= "30", w_J0019_1, w_J0019_2))
                    ' 2018/06/26 標準報酬改定対応 ADD END

                    '更新() ###############################################################################################################

                    Dim wU As String
                    wU = "UPDATE JISY08KF711 SET "
                    ' Text values go through SqlTextLiteral; J0002 to J0010 each run their own
                    ' lookup with the same NENDO/TCD/HCD/DIV key.
                    wU = wU & " J0001 =  " & SqlTextLiteral(w_J0001)
                    wU = wU & ",J0002 =  " & SqlTextLiteral(Refer("JISY08F121", "J0002", "NENDO = '" & dr.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD") & " And " & "DIV" & " = " & dr.Item("tb1_DIV"), ""))
                    wU = wU & ",J0003 =  " & SqlTextLiteral(Refer("JISY08F121", "J0003", "NENDO = '" & dr.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD") & " And " & "DIV" & " = " & dr.Item("tb1_DIV"), ""))
                    wU = wU & ",J0004 =  " & SqlTextLiteral(Refer("JISY08F121", "J0004", "NENDO = '" & dr.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD") & " And " & "DIV" & " = " & dr.Item("tb1_DIV"), ""))
                    wU = wU & ",J0010 =  " & SqlTextLiteral(Refer("JISY08F121", "J0010", "NENDO = '" & dr.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD") & " And " & "DIV" & " = " & dr.Item("tb1_DIV"), ""))
                    ' Subtraction binds before &, so the computed difference is appended; it is
                    ' written whatever the flag.
                    wU = wU & ",J0013 =  " & w_J0011 - w_J0012 - w_J0014 - w_J0015
                    wU = wU & ",J0017 =  " & w_J0017

                    ' 2018/06/26 標準報酬改定対応 ADD START
                    wU = wU & ",J0018 =  " & w_J0018
                    ' The DIV-selected value computed above is written here.
                    wU = wU & ",J0019 =  " & w_J0019_3
                    ' 2018/06/26 標準報酬改定対応 ADD END

                    wU = wU & ",入力フラグ =  " & w_NewFlg

                    ' PKSEQ ties the update to the row just read.
                    wU = wU & " where PKSEQ = " & dr.Item("tb1_PKSEQ") & ";"

                    ' One UPDATE is sent per row while dr is still open.
                    _database.ExecuteSql(wU)

                End While
            End If

            Return True
        Catch ex As Exception
            ' The original exception is kept as the inner exception.
            Throw New Exception("J070116F更1 " & ex.Message, ex)
        Finally
            ' Runs on success and failure alike, so the reader is released either way.
            If dr IsNot Nothing Then dr.Dispose()
        End Try
    End Function
End Class
