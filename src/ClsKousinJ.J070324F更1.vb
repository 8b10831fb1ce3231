' Recalculates the amounts on each JISY08KF731 row with KBN '7324' for the current fiscal year and
' prefecture, and writes them back. Each row gets its base rate and its J0001–J0004 and J0010
' values from the JISY08F111 row with the same NENDO, TCD, HCD and DIV. A second rate comes from
' the 基礎率 table. An UPDATE is issued for each row while the reader is still being iterated. Any
' exception is rethrown with the function name added in front.
Imports System.Data.Odbc

Partial Public Class ClsKousinJ

    ' 変数定義

    ' 共通クラス

    '**************************************************
    ' 処理概要 : J070324F更新１ 診療担当額
    ' 　 注意！: 月毎更新になる（４月X 1～５月X 0）のため、４月は確定
    ' パラメタ :  gikbn1 = 点検("0") 確定("1")
    ' 戻り値   : True----Sucsess , False----Error
    '**************************************************
    Public Function J070324F更1(ByVal gikbn1 As Integer) As Boolean
        ' Starts as Nothing so the Finally block can tell whether ExecuteSql2 ever returned a
        ' reader.
        Dim Rs As OdbcDataReader = Nothing
        Dim SQLstr As String = ""
        Dim SQLstrU As String
        ' Because NENDO is held as a Date, the 基礎率 lookup below uses the Date's string form, not
        ' the raw column text.
        Dim tb1_NENDO As Date
        ' Rate from the 基礎率 table for this row's year with 区分コード 13. It is used only in the 診療報酬額
        ' formula.
        Dim 率 As Decimal
        Dim SV_J0011 As Decimal
        Dim SV_J0012 As Decimal
        Dim SV_J0014 As Decimal
        Dim SV_J0015 As Decimal
        Dim SV_J0016 As Decimal
        Dim SV_J0018 As Decimal
        Dim SV_J0019 As Decimal
        Dim 高確診療報酬額 As Decimal
        ' Base rate from JISY08F111.J0017 for the row's key. It scales J0018 and the transfer
        ' amount, and it is also written back to J0017.
        Dim SV_基礎率 As Decimal
        Dim 診療報酬額 As Decimal
        Dim 健保移送_割合内訳 As Decimal

        ' SQL文の編集０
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

        ' In the filter below, gikbn1 = 0 keeps only the current insurer's rows. gikbn1 = 1 keeps
        ' every insurer whose 保険者マスタ SEL is 1. Any other value matches no row. HCD must also lie
        ' between 300 and 887.
        SQLstr += " from JISY08KF731 as tb1"


        ' SQL文の編集２
        SQLstr += "  where tb1.NENDO =  '" & FiscalYear & "' " _
                            & " and  tb1.TCD =  " & PrefectureNumber.ToString & " " _
                            & " and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString + " = 0)" _
                            & " or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD) " _
                            & " = 1  and   " & gikbn1.ToString & "= 1))" _
                            & " and  tb1.HCD between 300 and 887 " _
                            & " and  tb1.KBN = '7324' "

        Try

            Rs = _database.ExecuteSql2(SQLstr)
            ' With no matching rows the loop is skipped and the function still returns True.
            If Rs.HasRows Then
                While Rs.Read()


                    tb1_NENDO = Rs("tb1_NENDO")                 '年度
                    SV_J0011 = Rs("tb1_J0011")                  '療養費の額
                    SV_J0012 = Rs("tb1_J0012")                  '入院時の行政庁が定めた食事代
                    SV_J0014 = Rs("tb1_J0014")                  '入院時食事標準負担額と治療時の一部負担金額の合算額
                    SV_J0015 = Rs("tb1_J0015")                  '移送費差引額
                    SV_J0016 = Rs("tb1_J0016")                  '高額　診療＋食事の額
                    ' 基礎率決定
                    SV_基礎率 = Refer2("JISY08F111", "J0017", "NENDO = '" & Rs("tb1_NENDO") & "'" _
                                                & " And " & "TCD" & " = " & Rs("tb1_TCD") _
                                                & " And " & "HCD" & " = " & Rs("tb1_HCD") _
                                                & " And " & "DIV" & " = " & Rs("tb1_DIV") _
                                                , "")

                    ' For example, J0011 = 10000, J0014 = 2000 and a base rate of 0.7 give 8000 ×
                    ' 0.7 = 5600, truncated toward zero.
                    SV_J0018 = _common.Round(((SV_J0011 - SV_J0014) * SV_基礎率), 0, enmRoundType.ROUND_DOWN)                     ' 　療養費　＝　（療養の給付等に要した費用‐食事代相当）×　基礎率

                    率 = Refer2("基礎率", "率", "年度 = '" & tb1_NENDO & "' And 区分コード = 13", "")
                    '
                    ' 　診療報酬額   ＝（療養費 * 8 ）/ 10  + （療養費 * 率）
                    ' 　高額療養費　＝（（療養の給付等に要した費用‐食事代相当) * 8 ）/ 10 + 高額　診療＋食事の額 )/(療養の給付等に要した費用‐食事代相当) * 療養費
                    ' 　移送　　　　＝　入院時の食事代　*　基礎率
                    診療報酬額 = _common.Round(SV_J0018 * 8 / 10, 0, enmRoundType.ROUND_DOWN) _
                                + _common.Round(SV_J0018 * 率, 0, enmRoundType.ROUND_DOWN)

                    ' 2013/07/25高額６－２＝０円
                    If (SV_J0011 - SV_J0014) = 0 Then
                        高確診療報酬額 = 0
                    Else
                        高確診療報酬額 = _common.Round((_common.Round((SV_J0011 - SV_J0014) * 8 / 10, 0, enmRoundType.ROUND_DOWN) _
                            + SV_J0016) / (SV_J0011 - SV_J0014), 8, enmRoundType.ROUND_OFF) * SV_J0018
                    End If
                    高確診療報酬額 = _common.Round(高確診療報酬額, 0, enmRoundType.ROUND_DOWN)
                    '

                    健保移送_割合内訳 = _common.Round(SV_J0012 * SV_基礎率, 0, enmRoundType.ROUND_DOWN)

                    ' 2013/07/25 診療　は入院ステータスの場合　８－３　高額＋食生　高額
                    ' 2013/08/21 診療　は入院ステータスの場合　７－３　高額＋食生
                    If Rs("tb1_DIV") >= "01" And Rs("tb1_DIV") <= "09" Then
                        ' DIV 01–09 takes 診療報酬額. Each of its two parts is truncated separately.
                        ' With J0018 = 5600 and 率 = 0.1, this is 4480 + 560 = 5040.
                        SV_J0019 = 診療報酬額                                            ' 診療報酬
                    ElseIf Rs("tb1_DIV") >= "10" And Rs("tb1_DIV") <= "18" Then
                        ' DIV 10–18 takes the high-cost amount. With J0011 − J0014 = 8000 and
                        ' J0016 = 800, the ratio is (6400 + 800) / 8000 = 0.9, rounded to 8
                        ' places, and 0.9 × 5600 = 5040. A zero difference skips the division and
                        ' yields 0.
                        SV_J0019 = 高確診療報酬額                                        ' 高額＋食生高額
                    Else
                        ' Any other DIV takes J0012 × base rate, truncated. For example, 1000 ×
                        ' 0.7 = 700.
                        SV_J0019 = 健保移送_割合内訳                                     ' 移送高額
                    End If

                    ' UPDATE 処理へ　UPDATE文の編集
                    SQLstrU = "UPDATE JISY08KF731 SET "

                    ' The five text columns are copied from the same JISY08F111 key. Appending ""
                    ' turns a Nothing result into an empty string, and doubling single quotes
                    ' keeps the value a valid SQL literal.
                    SQLstrU += " J0001 =  '" & (Refer("JISY08F111", "J0001", _
                                                    "NENDO = '" & Rs("tb1_NENDO") & "'" _
                                                & " And " & "TCD" & " = " & Rs("tb1_TCD") _
                                                & " And " & "HCD" & " = " & Rs("tb1_HCD") _
                                                & " And " & "DIV" & " = " & Rs("tb1_DIV") _
                                            , "") & "").Replace("'", "''") & "'"
                    SQLstrU += ",J0002 =  '" & (Refer("JISY08F111", "J0002", _
                                                            "NENDO = '" & Rs("tb1_NENDO") & "'" _
                                                        & " And " & "TCD" & " = " & Rs("tb1_TCD") _
                                                        & " And " & "HCD" & " = " & Rs("tb1_HCD") _
                                                        & " And " & "DIV" & " = " & Rs("tb1_DIV") _
                                                    , "") & "").Replace("'", "''") & "'"
                    SQLstrU += ",J0003 =  '" & (Refer("JISY08F111", "J0003", _
                                                            "NENDO = '" & Rs("tb1_NENDO") & "'" _
                                                        & " And " & "TCD" & " = " & Rs("tb1_TCD") _
                                                        & " And " & "HCD" & " = " & Rs("tb1_HCD") _
                                                        & " And " & "DIV" & " = " & Rs("tb1_DIV") _
                                                    , "") & "").Replace("'", "''") & "'"
                    SQLstrU += ",J0004 =  '" & (Refer("JISY08F111", "J0004", _
                                                            "NENDO = '" & Rs("tb1_NENDO") & "'" _
                                                        & " And " & "TCD" & " = " & Rs("tb1_TCD") _
                                                        & " And " & "HCD" & " = " & Rs("tb1_HCD") _
                                                        & " And " & "DIV" & " = " & Rs("tb1_DIV") _
                                                    , "") & "").Replace("'", "''") & "'"
                    SQLstrU += ",J0010 =  '" & (Refer("JISY08F111", "J0010", _
                                                            "NENDO = '" & Rs("tb1_NENDO") & "'" _
                                                        & " And " & "TCD" & " = " & Rs("tb1_TCD") _
                                                        & " And " & "HCD" & " = " & Rs("tb1_HCD") _
                                                        & " And " & "DIV" & " = " & Rs("tb1_DIV") _
                                                    , "") & "").Replace("'", "''") & "'"
                    ' Because & binds looser than -, the four-way difference is computed as a
                    ' Decimal before it is appended. With the example figures and J0012 = 1000,
                    ' J0015 = 500, the result is 10000 − 1000 − 2000 − 500 = 6500.
                    SQLstrU += ",J0013 =  " & SV_J0011 - SV_J0012 - SV_J0014 - SV_J0015
                    ' The base rate is stored so J0017 on this row matches the rate used in J0018
                    ' and J0019.
                    SQLstrU += ",J0017 =  " & SV_基礎率
                    SQLstrU += ",J0018 =  " & SV_J0018
                    SQLstrU += ",J0019 =  " & SV_J0019
                    ' PKSEQ limits each UPDATE to the single row just read.
                    SQLstrU += " where PKSEQ = " & Rs("tb1_PKSEQ") & ";"
                    ' Runs once per row. An exception here jumps to the Catch, so rows already
                    ' updated stay changed and the rest are not touched.
                    _database.ExecuteSql(SQLstrU)

                End While
            End If

            ' ｘｘｘｘ　処理（正常終了）と判断する：戻り値にTRUEを返します
            J070324F更1 = True

        Catch ex As Exception
            ' エラー時　"J070324F更1 " にエラー内容をくっつけて返す
            Throw New Exception("J070324F更1 " + ex.Message, ex)
        Finally
            ' The reader is disposed on both success and failure.
            If Rs IsNot Nothing Then
                Rs.Dispose()
            End If
        End Try

        ' 通過点
        Return (J070324F更1)

    End Function

End Class
