' Recalculates the contribution amounts of each JISY08F11B row for the current FiscalYear and
' PrefectureNumber, then writes them back row by row. Rows come from one insurer (gikbn1 = 0) or
' from every insurer flagged SEL = 1 in 保険者マスタ (gikbn1 = 1). For each row, the matching JISY08F121
' row, keyed by NENDO, TCD, HCD and DIV, supplies the rate and the J0001 to J0010 text. Refer2 and
' 基礎率 supply the base rate. An UPDATE keyed on PKSEQ is sent while the reader is still open.
' Option Strict Off lets the untyped reader values convert to Decimal and Date without casts.
Option Strict Off
Imports System.Data.Odbc
Partial Public Class ClsKousinJ


#Region "グローバル変数定義"


#End Region

#Region "事業年度内更新・受診者更新関数"
    '--------------------------------------------------------------------------------
    '    機能：事業年度内更新・受診者更新関数
    '    引数：一括更新区分　0:本体　1:本体 + 出向先
    '    戻値：
    '--------------------------------------------------------------------------------
    Public Function J07016F更1(gikbn1 As Integer) As Boolean

        Dim rs As OdbcDataReader = Nothing
        Dim strSQL As String

        ' The result only becomes True after the loop finishes; any failure is rethrown, so
        ' callers see an exception rather than False.
        J07016F更1 = False

        strSQL = "select "
        ' テーブル１."ＰＫＳＥＱ" as tb_PKSEQ
        strSQL = strSQL & " tb1.PKSEQ as tb1_PKSEQ"
        ' テーブル１."年度" as tb_NENDO
        strSQL = strSQL & ",tb1.NENDO as tb1_NENDO"
        ' テーブル１."月" as tb_TUKI
        strSQL = strSQL & ",tb1.TUKI as tb1_TUKI"
        ' テーブル１."都道府県番号" as tb_TCD
        strSQL = strSQL & ",tb1.TCD as tb1_TCD"
        ' テーブル１."保険者番号" as tb_HCD
        strSQL = strSQL & ",tb1.HCD as tb1_HCD"
        ' テーブル１."データ区分" as tb_DIV
        strSQL = strSQL & ",tb1.DIV as tb1_DIV"
        ' テーブル１."CHKKEY" as tb_CHKKEY
        strSQL = strSQL & ",tb1.CHKKEY as tb1_CHKKEY"
        ' テーブル１."J0001" as tb_J0001
        strSQL = strSQL & ",tb1.J0001 as tb1_J0001"
        ' テーブル１."J0002" as tb_J0002
        strSQL = strSQL & ",tb1.J0002 as tb1_J0002"
        ' テーブル１."J0003" as tb_J0003
        strSQL = strSQL & ",tb1.J0003 as tb1_J0003"
        ' テーブル１."J0004" as tb_J0004
        strSQL = strSQL & ",tb1.J0004 as tb1_J0004"
        ' テーブル１."J0010" as tb_J0010
        strSQL = strSQL & ",tb1.J0010 as tb1_J0010"
        ' テーブル１."J0011" as tb_J0011
        strSQL = strSQL & ",tb1.J0011 as tb1_J0011"
        ' テーブル１."J0012" as tb_J0012
        strSQL = strSQL & ",tb1.J0012 as tb1_J0012"
        ' テーブル１."J0013" as tb_J0013
        strSQL = strSQL & ",tb1.J0013 as tb1_J0013"
        ' テーブル１."J0161" as tb_J0161
        strSQL = strSQL & ",tb1.J0161 as tb1_J0161"
        ' テーブル１."J0014" as tb_J0014
        strSQL = strSQL & ",tb1.J0014 as tb1_J0014"
        ' テーブル１."J0015" as tb_J0015
        strSQL = strSQL & ",tb1.J0015 as tb1_J0015"
        ' テーブル１."J0016" as tb_J0016
        strSQL = strSQL & ",tb1.J0016 as tb1_J0016"
        ' テーブル１."J0017" as tb_J0017
        strSQL = strSQL & ",tb1.J0017 as tb1_J0017"
        ' テーブル１."J0018" as tb_J0018
        strSQL = strSQL & ",tb1.J0018 as tb1_J0018"
        ' テーブル１."J0019" as tb_J0019
        strSQL = strSQL & ",tb1.J0019 as tb1_J0019"
        ' テーブル１."入力フラグ" as tb_入力フラグ
        strSQL = strSQL & ",tb1.入力フラグ as tb1_入力フラグ"

        strSQL = strSQL & " from JISY08F11B as tb1"
        ' gikbn1 is written into the SQL as a literal, so each branch switches itself on or off.
        ' If gikbn1 is 0, only InsurerNumber is selected. If it is 1, every HCD in the prefecture
        ' whose master SEL is 1 is selected. Any other value selects no rows. The HCD range 001 to
        ' 299 applies in both modes.
        strSQL = strSQL & " " & " where " _
                         & "tb1.NENDO" & " = " & " '" & FiscalYear & "' " & " and " _
                         & " " _
                         & "tb1.TCD" & " = " & " " & PrefectureNumber.ToString & " " & " and " _
                         & " " _
                         & "((tb1.HCD" & " = " & " " & InsurerNumber.ToString & " " & " and   " & gikbn1.ToString & " = 0)" _
                         & " or " _
                         & "( (select SEL from 保険者マスタ where " _
                         & " TCD = tb1.TCD" & " " & " and " _
                         & " HCD = tb1.HCD" & ")" _
                         & " " & " = 1 " & " and   " & gikbn1.ToString & "= 1" & ")" & ")" _
                         & " " & " and " & " " _
                         & "tb1.HCD" & " between 001 and 299" & " "

        Try
            rs = _database.ExecuteSql2(strSQL)

            ' With no matching rows nothing is updated and the function still returns True.
            If rs.HasRows Then

                Do While (rs.Read())

                    '入力フラグを判定する
                    '（事業者健診か受診者責任分のデータ入力かを判定)
                    Dim strkey As String
                    Dim 事業主健診 As Decimal
                    ' An empty J0001 here means no usable JISY08F121 row. The flag then becomes 0
                    ' and all amounts are recalculated. Otherwise the stored 入力フラグ is kept, and
                    ' when it is nonzero the stored J0018 and J0019 are carried through unchanged.
                    strkey = Me.Refer("JISY08F121", "J0001", "NENDO = '" & rs("tb1_NENDO") & "'" & " And " &
                                                                            "TCD" & " = " & rs("tb1_TCD") & " And " &
                                                                            "HCD" & " = " & rs("tb1_HCD") & " And " &
                                                                            "DIV" & " = " & rs("tb1_DIV"), "")
                    If strkey = "" Then
                        '事業主健診
                        事業主健診 = 0
                    Else
                        '受診者責任分
                        事業主健診 = rs("tb1_入力フラグ")
                    End If


                    Dim J0002 As Date
                    Dim J0011 As Decimal
                    Dim J0012 As Decimal
                    Dim J0014 As Decimal
                    Dim J0015 As Decimal
                    Dim J0016 As Decimal
                    Dim J0161 As Decimal

                    'J寄金額計算用
                    J0002 = rs("tb1_NENDO")
                    J0011 = rs("tb1_J0011")        'J被保険者数
                    J0012 = rs("tb1_J0012")        '（被保険者数　うち被扶養者数）
                    J0161 = rs("tb1_J0161")        '標準報酬総額
                    J0014 = rs("tb1_J0014")        '計算基礎額_被保険者数
                    J0015 = rs("tb1_J0015")        '計算基礎額_被扶養者数
                    J0016 = rs("tb1_J0016")        '計算基礎額_加算額

                    Dim mk09 As Decimal
                    Dim js2 As Decimal
                    Dim js3 As Decimal
                    Dim js4 As Decimal
                    Dim js1 As Decimal
                    Dim js5 As Decimal
                    Dim js100 As Decimal
                    Dim J0019 As Decimal
                    Dim J0019a As Decimal
                    Dim J0019b As Decimal
                    Dim J0019c As Decimal
                    Dim 基礎率9 As Decimal

                    Dim 基金事仕率 As Decimal

                    基礎率9 = Refer2("基礎率", "率", "年度 = '" & J0002 & "'" & " And " & "区分コード = 09", "")

                    基金事仕率 = Refer2("JISY08F121", "J0017", "NENDO = '" & rs("tb1_NENDO") & "'" & " And " &
                                                                            "TCD" & " = " & rs("tb1_TCD") & " And " &
                                                                            "HCD" & " = " & rs("tb1_HCD") & " And " &
                                                                            "DIV" & " = " & rs("tb1_DIV"), "")

                    ' Worked example with J0011 = 120, J0014 = 20 and rate 0.5: floor(100 × 0.5)
                    ' gives mk09 = 50. With a nonzero flag, the stored J0018 is used instead.
                    mk09 = If(事業主健診 = 0, _common.Round((J0011 - J0014) * 基金事仕率, 0, enmRoundType.ROUND_DOWN), rs("tb1_J0018"))    'mk09　被保険者数＋被扶養者数　概算掛金額(事業主)

                    ' With mk09 = 50, floor(35.0) gives js2 = 35.
                    js2 = _common.Round((mk09 * 7 / 10), 0, enmRoundType.ROUND_DOWN)
                    js3 = _common.Round((J0161 * 基金事仕率), 0, enmRoundType.ROUND_DOWN)                                            'js3　標準報酬総額　概算掛金額(事業主)

                    js4 = _common.Round((mk09 * 基礎率9), 0, enmRoundType.ROUND_DOWN)                                                  'js4　計算基礎額　計算基礎額　概算掛金額(事業主)

                    ' js1 starts as floor((J0011 − J0014) × 0.7), for example floor(70.0) = 70.
                    ' Then J0161 is subtracted and J0016 is added.
                    js1 = _common.Round((J0011 - J0014) * 7 / 10, 0, enmRoundType.ROUND_DOWN)
                    js1 = js1 - J0161
                    js1 = js1 + J0016
                    ' The per-person figure is rounded to 8 places. It is forced to 0 when the
                    ' divisor J0011 − J0014 is zero, which avoids a division by zero.
                    js5 = If(J0011 - J0014 = 0, 0, _common.Round(js1 / (J0011 - J0014), 8, enmRoundType.ROUND_OFF))
                    ' js100 spreads that per-person figure over mk09. For example, js5 = 0.25 and
                    ' mk09 = 50 give 12.
                    js100 = _common.Round(js5 * mk09, 0, enmRoundType.ROUND_DOWN)

                    'J寄金額
                    J0019a = If(事業主健診 = 0, (js2 - js3) + js4, rs("tb1_J0019"))
                    J0019b = If(事業主健診 = 0, js100, rs("tb1_J0019"))
                    J0019c = If(事業主健診 = 0, _common.Round(J0012 * 基金事仕率, 0, enmRoundType.ROUND_DOWN), rs("tb1_J0019"))

                    'J寄金額
                    If rs("tb1_DIV") >= 1 And rs("tb1_DIV") <= 15 Then
                        J0019 = J0019a
                    ElseIf rs("tb1_DIV") >= 16 And rs("tb1_DIV") <= 30 Then
                        J0019 = J0019b
                    Else
                        J0019 = J0019c
                    End If

                    Dim strUpd事業年度内 As String

                    strUpd事業年度内 = "UPDATE JISY08F11B SET "
                    ' The J0001 to J0010 values are copied as quoted text with single quotes
                    ' doubled. Each Refer call repeats the same four-key lookup on JISY08F121.
                    strUpd事業年度内 = strUpd事業年度内 & " J0001 = " & " '" & strkey.Replace("'", "''") & "'"
                    strUpd事業年度内 = strUpd事業年度内 & ",J0002 = " & " '" & (Refer("JISY08F121", "J0002", "NENDO = '" & rs("tb1_NENDO") & "'" & " And " &
                                                                                                           "TCD" & " = " & rs("tb1_TCD") & " And " &
                                                                                                           "HCD" & " = " & rs("tb1_HCD") & " And " &
                                                                                                           "DIV" & " = " & rs("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    strUpd事業年度内 = strUpd事業年度内 & ",J0003 = " & " '" & (Refer("JISY08F121", "J0003", "NENDO = '" & rs("tb1_NENDO") & "'" & " And " &
                                                                                                               "TCD" & " = " & rs("tb1_TCD") & " And " &
                                                                                                               "HCD" & " = " & rs("tb1_HCD") & " And " &
                                                                                                               "DIV" & " = " & rs("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    strUpd事業年度内 = strUpd事業年度内 & ",J0004 = " & " '" & (Refer("JISY08F121", "J0004", "NENDO = '" & rs("tb1_NENDO") & "'" & " And " &
                                                                                                               "TCD" & " = " & rs("tb1_TCD") & " And " &
                                                                                                               "HCD" & " = " & rs("tb1_HCD") & " And " &
                                                                                                               "DIV" & " = " & rs("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    strUpd事業年度内 = strUpd事業年度内 & ",J0010 = " & " '" & (Refer("JISY08F121", "J0010", "NENDO = '" & rs("tb1_NENDO") & "'" & " And " &
                                                                                                          "TCD" & " = " & rs("tb1_TCD") & " And " &
                                                                                                          "HCD" & " = " & rs("tb1_HCD") & " And " &
                                                                                                          "DIV" & " = " & rs("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    ' J0013 is recalculated from the four counts. For example, 120 − 30 − 20 − 10
                    ' gives 60.
                    strUpd事業年度内 = strUpd事業年度内 & ",J0013 = " & " " & (J0011 - J0012 - J0014 - J0015)
                    strUpd事業年度内 = strUpd事業年度内 & ",J0017 = " & " " & 基金事仕率
                    strUpd事業年度内 = strUpd事業年度内 & ",J0018 = " & " " & mk09
                    strUpd事業年度内 = strUpd事業年度内 & ",J0019 = " & " " & J0019
                    ' The flag is written back, so a row that was recalculated keeps 0. A later
                    ' run then recalculates it again unless J0001 is found.
                    strUpd事業年度内 = strUpd事業年度内 & ",入力フラグ = " & " " & 事業主健診
                    ' PKSEQ from the current reader row ties each UPDATE to exactly the row just
                    ' read.
                    strUpd事業年度内 += " where " & "PKSEQ" & " = " & rs("tb1_PKSEQ") & ";"

                    _database.ExecuteSql(strUpd事業年度内)

                Loop
            End If

            J07016F更1 = True

        Catch ex As Exception
            ' The function name is added to the message, and the original exception is kept as the
            ' inner exception.
            Throw New Exception("J07016F更1 " + ex.Message, ex)
        Finally
            ' The reader is closed on both success and failure, because ExecuteSql2 may have
            ' failed before assigning it.
            If rs IsNot Nothing Then
                rs.Dispose()
            End If
        End Try

    End Function
#End Region


End Class
