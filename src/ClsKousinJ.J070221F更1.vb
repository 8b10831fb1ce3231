' Recalculates derived columns of the JISY08KF721 rows with KBN '7221' for the current fiscal year
' and prefecture, and writes them back. Rows are chosen by FiscalYear, PrefectureNumber and
' InsurerNumber, which the class shares. For each row, the code reads a coefficient and copied
' columns from the JISY08F21C row with the same NENDO, TCD, HCD and DIV. It derives several
' amounts, picks one by DIV range and issues one UPDATE keyed by PKSEQ. The updates run through
' _database while the reader over the selected rows is still open.
Imports System.Data.Odbc


Partial Public Class ClsKousinJ

    '国保資格


    '年度

    Public Function J070221F更1(gikbn1 As Integer) As Boolean
        Dim r As OdbcDataReader = Nothing
        '条件が合うデータを取得
        Dim result As New Boolean
        Dim strSQL As String = "select "
        strSQL = strSQL & " tb1.PKSEQ as tb1_PKSEQ"
        strSQL = strSQL & ",tb1.NENDO as tb1_NENDO"
        strSQL = strSQL & ",tb1.TUKI as tb1_TUKI"
        strSQL = strSQL & ",tb1.TCD as tb1_TCD"
        strSQL = strSQL & ",tb1.HCD as tb1_HCD"
        strSQL = strSQL & ",tb1.DIV as tb1_DIV"
        strSQL = strSQL & ",tb1.KBN as tb1_KBN"
        strSQL = strSQL & ",tb1.CHKKEY as tb1_CHKKEY"
        strSQL = strSQL & ",tb1.J0001 as tb1_J0001"
        strSQL = strSQL & ",tb1.J0002 as tb1_J0002"
        strSQL = strSQL & ",tb1.J0003 as tb1_J0003"
        strSQL = strSQL & ",tb1.J0004 as tb1_J0004"
        strSQL = strSQL & ",tb1.J0010 as tb1_J0010"
        strSQL = strSQL & ",tb1.J0011 as tb1_J0011"
        strSQL = strSQL & ",tb1.J0012 as tb1_J0012"
        strSQL = strSQL & ",tb1.J0013 as tb1_J0013"
        strSQL = strSQL & ",tb1.J0014 as tb1_J0014"
        strSQL = strSQL & ",tb1.J0015 as tb1_J0015"
        strSQL = strSQL & ",tb1.J0016 as tb1_J0016"
        strSQL = strSQL & ",tb1.J0017 as tb1_J0017"
        strSQL = strSQL & ",tb1.J0018 as tb1_J0018"
        strSQL = strSQL & ",tb1.J0019 as tb1_J0019"
        strSQL = strSQL & " from JISY08KF721 as tb1"

        ' When gikbn1 is 0, only rows whose HCD equals InsurerNumber match. When gikbn1 is 1, rows
        ' match for any HCD whose 保険者マスタ row has SEL = 1. Any other value matches no rows. In
        ' every case HCD must lie between 300 and 887 inclusive. The values are concatenated into
        ' the SQL text.
        strSQL = strSQL & "  where tb1.NENDO =  '" & FiscalYear & "' " & " and " & " tb1.TCD =  " & PrefectureNumber.ToString & " " & " and " & " (" & "(" & "tb1.HCD =  " & InsurerNumber.ToString & " " & " and " & "  " & gikbn1.ToString & " " & " = 0" & ")" & " or " & "( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD) " & " = 1 " & " and " & "  " & gikbn1.ToString & "= 1" & ")" & ")" & " and " & " tb1.HCD between 300 and 887" & " and " & " tb1.KBN = '7221' "
        Try

            ' The reader stays open across the per-row updates below and is disposed in the
            ' Finally block.
            r = _database.ExecuteSql2(strSQL)
            If r.HasRows Then
                While r.Read


                    '年度
                    Dim ﾈﾝﾄﾞ As Date = r.Item("tb1_NENDO")
                    '標準報酬月額合計
                    Dim ﾋｮｳｼﾞｭﾝ_月額_合計 As Decimal = r.Item("tb1_J0011")

                    '標準賞与_額
                    Dim 標準賞与_額 As Decimal = r.Item("tb1_J0012")

                    '難病_外来_賦課合計
                    Dim 難病_外来_賦課合計 As Decimal = r.Item("tb1_J0014")

                    ' This value is used only in the J0013 difference written by the update.
                    Dim 難病_外来_算定額 As Decimal = r.Item("tb1_J0015")

                    '退職被保険者等再算定額
                    Dim 退職被保険者等再算定額 As Decimal = r.Item("tb1_J0016")

                    '賦課係数
                    Dim 賦課係数 As Decimal = _common.Round(Me.Refer2("JISY08F21C", "J0017", "NENDO = '" & r.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & r.Item("tb1_TCD") & " And " & "HCD" & " = " & r.Item("tb1_HCD") & " And " & "DIV" & " = " & r.Item("tb1_DIV"), ""), 4, enmRoundType.ROUND_OFF)

                    '上記以外の標準報酬月額計
                    Dim ﾋｮｳｼﾞｭﾝ_月額_上記以外の標準報酬月額計 As Decimal = _common.Round((ﾋｮｳｼﾞｭﾝ_月額_合計 - 難病_外来_賦課合計) * 賦課係数, 0, enmRoundType.ROUND_DOWN)
                    '40歳未満の退職被保険者等の上限
                    Dim 退職被保険者_40歳_年金の計算 As Decimal

                    ' This guard avoids dividing by zero when the outpatient total equals the
                    ' monthly total. Otherwise the ratio is (floor(90% of the difference) +
                    ' recalculated amount) / difference, rounded to 8 places, then multiplied by
                    ' the other-monthly total and floored. For example, a difference of 1000 with
                    ' a recalculated amount of 100 gives (900 + 100) / 1000 = 1.0.
                    If ﾋｮｳｼﾞｭﾝ_月額_合計 - 難病_外来_賦課合計 = 0 Then
                        退職被保険者_40歳_年金の計算 = 0
                    Else
                        退職被保険者_40歳_年金の計算 = _common.Round(_common.Round((_common.Round((ﾋｮｳｼﾞｭﾝ_月額_合計 - 難病_外来_賦課合計) * 9 / 10, 0, enmRoundType.ROUND_DOWN) + 退職被保険者等再算定額) / (ﾋｮｳｼﾞｭﾝ_月額_合計 - 難病_外来_賦課合計), 8, enmRoundType.ROUND_OFF) * ﾋｮｳｼﾞｭﾝ_月額_上記以外の標準報酬月額計, 0, enmRoundType.ROUND_DOWN)
                    End If


                    '賞与の額
                    Dim ｼｮｳｷﾞｮｳ_額 As Decimal = Me._common.Round(標準賞与_額 * 賦課係数, 0, enmRoundType.ROUND_DOWN)

                    '基礎係数(13)
                    Dim 基礎係数_13 As Decimal = Me._common.Round(Me.Refer2("基礎率", "率", "年度" & " = '" & ﾈﾝﾄﾞ & "'" & " And " & "区分コード" & " = 13", ""), 8, enmRoundType.ROUND_OFF)
                    '40歳未満の退職被保険者等の年金分の上限
                    Dim 賦課_40歳未満_退職被保険者等_年金 As Decimal = _common.Round(ﾋｮｳｼﾞｭﾝ_月額_上記以外の標準報酬月額計 * 9 / 10, 0, enmRoundType.ROUND_DOWN) + _common.Round(ﾋｮｳｼﾞｭﾝ_月額_上記以外の標準報酬月額計 * 基礎係数_13, 0, enmRoundType.ROUND_DOWN)


                    '適用区分
                    '20171127 H29版から値を改修する
                    Dim 適用区分 As Decimal
                    ' DIV is compared as text, so "01" through "09" selects the pension-limit
                    ' amount, "10" through "18" selects the retired-insured calculation, and any
                    ' other value falls through to the bonus amount.
                    If (r.Item("tb1_DIV") >= "01" And r.Item("tb1_DIV") <= "09") Then
                        適用区分 = 賦課_40歳未満_退職被保険者等_年金
                    ElseIf (r.Item("tb1_DIV") >= "10" And r.Item("tb1_DIV") <= "18") Then
                        適用区分 = 退職被保険者_40歳_年金の計算
                    Else
                        適用区分 = ｼｮｳｷﾞｮｳ_額
                    End If


                    ' One UPDATE is built and executed for each row read, so rows are written one
                    ' at a time rather than in a batch.
                    Dim strUpdate As String = "UPDATE JISY08KF721 SET "


                    ' J0001 through J0004 and J0010 are copied from the matching JISY08F21C row.
                    ' Each value has its single quotes doubled so it survives as a quoted SQL
                    ' literal.
                    strUpdate = strUpdate & " J0001 = " & " " & "'" & (Refer("JISY08F21C", "J0001", "NENDO = '" & r.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & r.Item("tb1_TCD") & " And " & "HCD" & " = " & r.Item("tb1_HCD") & " And " & "DIV" & " = " & r.Item("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    strUpdate = strUpdate & ",J0002 = " & " " & "'" & (Refer("JISY08F21C", "J0002", "NENDO = '" & r.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & r.Item("tb1_TCD") & " And " & "HCD" & " = " & r.Item("tb1_HCD") & " And " & "DIV" & " = " & r.Item("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                    strUpdate = strUpdate & ",J0003 = " & " " & "'" & (Refer("JISY08F21C", "J0003", "NENDO = '" & r.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & r.Item("tb1_TCD") & " And " & "HCD" & " = " & r.Item("tb1_HCD") & " And " & "DIV" & " = " & r.Item("tb1_DIV"), "") & "").Replace("'", "''") & "'"


                    strUpdate = strUpdate & ",J0004 = " & " " & "'" & (Refer("JISY08F21C", "J0004", "NENDO = '" & r.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & r.Item("tb1_TCD") & " And " & "HCD" & " = " & r.Item("tb1_HCD") & " And " & "DIV" & " = " & r.Item("tb1_DIV"), "") & "").Replace("'", "''") & "'"


                    strUpdate = strUpdate & ",J0010 = " & " " & "'" & (Refer("JISY08F21C", "J0010", "NENDO = '" & r.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & r.Item("tb1_TCD") & " And " & "HCD" & " = " & r.Item("tb1_HCD") & " And " & "DIV" & " = " & r.Item("tb1_DIV"), "") & "").Replace("'", "''") & "'"

                    ' J0013 is the monthly total minus the bonus and both intractable-disease
                    ' amounts. For example, 1000 - 200 - 50 - 30 writes 720.
                    strUpdate = strUpdate & ",J0013 = " & " " & (ﾋｮｳｼﾞｭﾝ_月額_合計 - 標準賞与_額 - 難病_外来_賦課合計 - 難病_外来_算定額)
                    strUpdate = strUpdate & ",J0017 = " & " " & 賦課係数
                    strUpdate = strUpdate & ",J0018 = " & " " & ﾋｮｳｼﾞｭﾝ_月額_上記以外の標準報酬月額計


                    strUpdate = strUpdate & ",J0019 = " & " " & 適用区分

                    ' PKSEQ identifies the single selected row being rewritten.
                    strUpdate += " where PKSEQ = " & r.Item("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(strUpdate)

                End While
            End If
            ' This is reached only after every row is processed. Any failure is rethrown instead,
            ' so the function either returns True or throws.
            result = True

        Catch ex As Exception
            ' The method name is prefixed to the message, and the original exception is kept as
            ' the inner exception.
            Throw New Exception("J070221F更1 " & ex.Message, ex)
        Finally
            ' The reader is disposed whether or not an update failed.
            If r IsNot Nothing Then r.Dispose()

        End Try
        Return result
    End Function

End Class
