' Recomputes derived columns for JISY08KF721 rows of kind '7216Z' in the current fiscal year and
' prefecture, with HCD between 300 and 887. The rows come either from one insurer (gikbn1 = 0) or
' from every insurer flagged SEL = 1 in 保険者マスタ (gikbn1 = 1). For each row it fetches J0017 and the
' text columns from the JISY08F21F row with the same NENDO, TCD, HCD and DIV. It also reads a rate
' from 基礎率, derives J0018 and J0019, and writes them back with an UPDATE keyed on PKSEQ. The
' reader stays open while the updates run.
Imports System.Data.Odbc

Partial Public Class ClsKousinJ

    '------------------------------------------------------------------------------------
    '　処理名：データ更新
    '　引数　：gikbn1
    '　戻値　：正常：True、異常：False
    '------------------------------------------------------------------------------------
    Public Function J070216FZ更1(ByVal gikbn1 As Integer) As Boolean
        ' The reader is disposed in Finally, so it is released on every exit, including the early
        ' return when there are no rows.
        Dim rs As OdbcDataReader = Nothing
        Dim WhereStr As String

        J070216FZ更1 = False

        'SELECT文の編集
        WhereStr = "select "
        WhereStr = WhereStr & " tb1.PKSEQ as tb1_PKSEQ"
        WhereStr = WhereStr & ",tb1.NENDO as tb1_NENDO"
        WhereStr = WhereStr & ",tb1.TUKI as tb1_TUKI"
        WhereStr = WhereStr & ",tb1.TCD as tb1_TCD"
        WhereStr = WhereStr & ",tb1.HCD as tb1_HCD"
        WhereStr = WhereStr & ",tb1.DIV as tb1_DIV"
        WhereStr = WhereStr & ",tb1.KBN as tb1_KBN"
        WhereStr = WhereStr & ",tb1.CHKKEY as tb1_CHKKEY"
        WhereStr = WhereStr & ",tb1.J0001 as tb1_J0001"
        WhereStr = WhereStr & ",tb1.J0002 as tb1_J0002"
        WhereStr = WhereStr & ",tb1.J0003 as tb1_J0003"
        WhereStr = WhereStr & ",tb1.J0004 as tb1_J0004"
        WhereStr = WhereStr & ",tb1.J0010 as tb1_J0010"
        WhereStr = WhereStr & ",tb1.J0011 as tb1_J0011"
        WhereStr = WhereStr & ",tb1.J0012 as tb1_J0012"
        WhereStr = WhereStr & ",tb1.J0013 as tb1_J0013"
        WhereStr = WhereStr & ",tb1.J0014 as tb1_J0014"
        WhereStr = WhereStr & ",tb1.J0015 as tb1_J0015"
        WhereStr = WhereStr & ",tb1.J0016 as tb1_J0016"
        WhereStr = WhereStr & ",tb1.J0017 as tb1_J0017"
        WhereStr = WhereStr & ",tb1.J0018 as tb1_J0018"
        WhereStr = WhereStr & ",tb1.J0019 as tb1_J0019"
        WhereStr = WhereStr & " from JISY08KF721 as tb1"
        ' gikbn1 is embedded as a literal, so one side of the OR is constant. With 0 only
        ' InsurerNumber's rows match, with 1 only insurers whose SEL is 1 match, and any other
        ' value matches nothing through this clause.
        WhereStr = WhereStr & "  where tb1.NENDO =  '" & FiscalYear & "' " _
                            & " and  tb1.TCD =  " & PrefectureNumber.ToString & " " _
                            & " and  ((tb1.HCD =  " & InsurerNumber.ToString & " " _
                            & " and   " & gikbn1.ToString & " = 0) or ( " _
                            & "(select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1)) " _
                            & " and  tb1.HCD between 300 and 887 " _
                            & " and  tb1.KBN = '7216Z' "

        Try

            'SELECT文の発行
            rs = _database.ExecuteSql2(WhereStr)

            'レコードが存在しない時
            If rs.HasRows = True Then
            Else
                ' No matching rows counts as success and nothing is updated.
                J070216FZ更1 = True
                Exit Function
            End If

            Do While rs.Read

                Dim 年度 As Date
                Dim 資格件数 As Decimal
                Dim 給付件数 As Decimal
                Dim 減免件数 As Decimal
                Dim 支給件数 As Decimal
                Dim 不支給件数 As Decimal

                年度 = rs.Item("tb1_NENDO")
                資格件数 = rs.Item("tb1_J0011")
                給付件数 = rs.Item("tb1_J0012")
                減免件数 = rs.Item("tb1_J0014")
                支給件数 = rs.Item("tb1_J0015")
                不支給件数 = rs.Item("tb1_J0016")
                ' J0017 is looked up per row from JISY08F21F, matched on the same year,
                ' prefecture, insurer and DIV as the current row.
                Dim J0017 As Decimal = Refer2("JISY08F21F", "J0017", "NENDO = '" & rs.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rs.Item("tb1_TCD") & " And " & "HCD" & " = " & rs.Item("tb1_HCD") & " And " & "DIV" & " = " & rs.Item("tb1_DIV"), "")

                Dim J0018 As Decimal
                ' J0018 is (資格件数 − 減免件数) × J0017, truncated: 100 − 10 = 90, and 90 × 2.5 = 225.
                J0018 = _common.Round((資格件数 - 減免件数) * J0017, 0, enmRoundType.ROUND_DOWN)

                Dim 率 As Decimal
                率 = Refer2("基礎率", "率", "年度 = '" & 年度 & "' And 区分コード = 13", "")

                Dim 確定額 As Decimal
                確定額 = _common.Round((J0018 * 8) / 10, 0, enmRoundType.ROUND_DOWN) + _common.Round((J0018 * 率), 0, enmRoundType.ROUND_DOWN)

                Dim 拠出率 As Decimal
                拠出率 = _common.Round(If((資格件数 - 減免件数) = 0, 0, _common.Round((_common.Round((資格件数 - 減免件数) * 8 / 10, 0, enmRoundType.ROUND_DOWN) + 不支給件数) _
                        / (資格件数 - 減免件数), 8, enmRoundType.ROUND_OFF) * J0018), 0, enmRoundType.ROUND_DOWN)

                Dim 保留額 As Decimal
                保留額 = _common.Round(給付件数 * J0017, 0, enmRoundType.ROUND_DOWN)

                Dim J0019 As Decimal
                ' DIV picks the stored amount: "01"–"15" gives 確定額, "16"–"30" gives 拠出率, and
                ' anything else gives 保留額.
                J0019 = If(rs.Item("tb1_DIV") >= "01" And rs.Item("tb1_DIV") <= "15", 確定額, _
                       If(rs.Item("tb1_DIV") >= "16" And rs.Item("tb1_DIV") <= "30", 拠出率, 保留額))

                'UPDATE文の編集
                WhereStr = "UPDATE JISY08KF721 SET "
                ' J0001–J0010 are copied as text from the matching JISY08F21F row, with single
                ' quotes doubled before embedding.
                WhereStr = WhereStr & " J0001 =  '" & (Refer("JISY08F21F", "J0001", "NENDO = '" & rs.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rs.Item("tb1_TCD") & " And " & "HCD" & " = " & rs.Item("tb1_HCD") & " And " & "DIV" & " = " & rs.Item("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                WhereStr = WhereStr & ",J0002 =  '" & (Refer("JISY08F21F", "J0002", "NENDO = '" & rs.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rs.Item("tb1_TCD") & " And " & "HCD" & " = " & rs.Item("tb1_HCD") & " And " & "DIV" & " = " & rs.Item("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                WhereStr = WhereStr & ",J0003 =  '" & (Refer("JISY08F21F", "J0003", "NENDO = '" & rs.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rs.Item("tb1_TCD") & " And " & "HCD" & " = " & rs.Item("tb1_HCD") & " And " & "DIV" & " = " & rs.Item("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                WhereStr = WhereStr & ",J0004 =  '" & (Refer("JISY08F21F", "J0004", "NENDO = '" & rs.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rs.Item("tb1_TCD") & " And " & "HCD" & " = " & rs.Item("tb1_HCD") & " And " & "DIV" & " = " & rs.Item("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                WhereStr = WhereStr & ",J0010 =  '" & (Refer("JISY08F21F", "J0010", "NENDO = '" & rs.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & rs.Item("tb1_TCD") & " And " & "HCD" & " = " & rs.Item("tb1_HCD") & " And " & "DIV" & " = " & rs.Item("tb1_DIV"), "") & "").Replace("'", "''") & "'"
                ' J0013 is the remainder 資格件数 − 給付件数 − 減免件数 − 支給件数, for example 100 − 20 − 10 − 60
                ' = 10.
                WhereStr = WhereStr & ",J0013 =  " & 資格件数 - 給付件数 - 減免件数 - 支給件数
                WhereStr = WhereStr & ",J0017 =  " & J0017
                WhereStr = WhereStr & ",J0018 =  " & J0018
                WhereStr = WhereStr & ",J0019 =  " & J0019

                ' PKSEQ ties the update to the row currently being read.
                WhereStr += " where PKSEQ = " & rs.Item("tb1_PKSEQ") & ";"

                'UPDATE文の発行
                _database.ExecuteSql(WhereStr)

            Loop

            J070216FZ更1 = True

        Catch ex As Exception
            ' The method name is prefixed to the message and the original exception is kept as the
            ' inner one.
            Throw New Exception("J070216FZ更1 " & ex.Message, ex)
        Finally
            If rs IsNot Nothing Then rs.Dispose()
        End Try

    End Function

End Class
