' Recalculates and rewrites the contribution figures of the calculation-sheet rows of JISY08KF711
' with KBN '7111' for the fiscal year and prefecture held by the class. J070111F更1 reads the
' matching rows, looks up companion values in JISY08F121 for the same NENDO, TCD, HCD and DIV and
' a rate in 基礎率, and then issues one UPDATE per row keyed by PKSEQ. Rows whose input flag stays
' nonzero keep their stored J0018 and J0019, and only the copied text fields and J0013 and J0017
' are refreshed. The reader stays open while the updates run and is released in Finally.
Option Strict Off
Imports System.Data.Odbc

Partial Public Class ClsKousinJ
    '更新処理用クラス

    '☆ローカル変数 ------------------------------------------------------------------------------------------------
    '都道府県番号保険者番号年度


#Region "J022022 統括表・計算シートライン4"
    ''' <summary>J071111F更 計算シート</summary>
    Public Function J070111F更1(gikbn1 As Integer) As Boolean
        ' Opened by _database.ExecuteSql2 and disposed in Finally, so it must start as Nothing for
        ' the check there.
        Dim OdrReader As OdbcDataReader = Nothing   'DataReaderオブジェクト
        Dim strSQL As String
        Dim bln As Boolean

        ' The False default is never returned: the method either sets True after the loop or
        ' throws.
        J070111F更1 = False

        bln = False

        strSQL = "select "
        strSQL = strSQL & " " & "tb1.PKSEQ as tb1_PKSEQ"
        strSQL = strSQL & "," & "tb1.NENDO as tb1_NENDO"
        strSQL = strSQL & "," & "tb1.TUKI as tb1_TUKI"
        strSQL = strSQL & "," & "tb1.TCD as tb1_TCD"
        strSQL = strSQL & "," & "tb1.HCD as tb1_HCD"
        strSQL = strSQL & "," & "tb1.DIV as tb1_DIV"
        strSQL = strSQL & "," & "tb1.KBN as tb1_KBN"
        strSQL = strSQL & "," & "tb1.CHKKEY as tb1_CHKKEY"
        strSQL = strSQL & "," & "tb1.J0001 as tb1_J0001"
        strSQL = strSQL & "," & "tb1.J0002 as tb1_J0002"
        strSQL = strSQL & "," & "tb1.J0003 as tb1_J0003"
        strSQL = strSQL & "," & "tb1.J0004 as tb1_J0004"
        strSQL = strSQL & "," & "tb1.J0010 as tb1_J0010"
        strSQL = strSQL & "," & "tb1.J0011 as tb1_J0011"
        strSQL = strSQL & "," & "tb1.J0012 as tb1_J0012"
        strSQL = strSQL & "," & "tb1.J0013 as tb1_J0013"
        strSQL = strSQL & "," & "tb1.J0161 as tb1_J0161"
        strSQL = strSQL & "," & "tb1.J0014 as tb1_J0014"
        strSQL = strSQL & "," & "tb1.J0015 as tb1_J0015"
        strSQL = strSQL & "," & "tb1.J0016 as tb1_J0016"
        strSQL = strSQL & "," & "tb1.J0017 as tb1_J0017"
        strSQL = strSQL & "," & "tb1.J0018 as tb1_J0018"
        strSQL = strSQL & "," & "tb1.J0019 as tb1_J0019"
        strSQL = strSQL & "," & "tb1.入力フラグ as tb1_入力フラグ"
        strSQL = strSQL & " from JISY08KF711 as tb1"

        ' gikbn1 = 0 limits the rows to the class's InsurerNumber, and gikbn1 = 1 takes every
        ' insurer whose 保険者マスタ.SEL is 1; any other value matches no row and the method still
        ' returns True.
        strSQL = strSQL & "  where tb1.NENDO = " & " '" & FiscalYear & "'" & " " & " and " & " " & "tb1.TCD = " & " " & PrefectureNumber.ToString & " " & " and " & " " & "((tb1.HCD = " & " " & InsurerNumber.ToString & " " & " and " & "  " & gikbn1.ToString & " = 0) or ( (select SEL from 保険者マスタ where " & " TCD = tb1.TCD " & " and " & " HCD = tb1.HCD)  = 1 " & " and " & "  " & gikbn1.ToString & "= 1))" & " " & " and " & " tb1.HCD between 300 and 887" & " " & " and " & " " & "tb1.KBN = " & "'7111' "
        Try
            OdrReader = _database.ExecuteSql2(strSQL)

            If OdrReader.HasRows = True Then
                Do Until OdrReader.Read() = False
                    Dim j0001 As String
                    Dim flag As Decimal
                    Dim 年度 As Date
                    Dim j0011 As Decimal
                    Dim j0012 As Decimal
                    Dim j0161 As Decimal
                    Dim j0014 As Decimal
                    Dim j0015 As Decimal
                    Dim j0016 As Decimal
                    Dim 基礎率 As Decimal
                    Dim j0017 As Decimal
                    Dim j0018 As Decimal
                    Dim t1 As Decimal
                    Dim t2 As Decimal
                    Dim t3 As Decimal
                    Dim j0019 As Decimal
                    Dim strUpdateSql As String
                    ' J0001 from JISY08F121 decides whether the row is recalculated, and it is
                    ' also written back into the row below.
                    j0001 = Refer("JISY08F121", "J0001", "NENDO = '" & OdrReader("tb1_NENDO") & "'" &
                                  " And " & "TCD" & " = " & OdrReader("tb1_TCD") &
                                  " And " & "HCD" & " = " & OdrReader("tb1_HCD") &
                                  " And " & "DIV" & " = " & OdrReader("tb1_DIV"), "")
                    ' When the lookup yields an empty string the flag is forced to 0, so the row
                    ' is recomputed and its 入力フラグ is overwritten with 0.
                    If j0001 = "" Then
                        flag = 0
                    Else
                        flag = OdrReader("tb1_入力フラグ")
                    End If
                    年度 = OdrReader("tb1_NENDO")
                    j0011 = OdrReader("tb1_J0011")
                    j0012 = OdrReader("tb1_J0012")
                    j0161 = OdrReader("tb1_J0161")
                    j0014 = OdrReader("tb1_J0014")
                    j0015 = OdrReader("tb1_J0015")
                    j0016 = OdrReader("tb1_J0016")
                    基礎率 = _common.Round(Refer2("基礎率", "率", "年度 = '" & 年度 & "' And 区分コード = 13", ""), 8, enmRoundType.ROUND_OFF)
                    ' J0017 from JISY08F121 is rounded to 4 places, written back, and used as the
                    ' multiplier in J0018, t1 and t3.
                    j0017 = _common.Round(Refer2("JISY08F121", "J0017", "NENDO = '" & OdrReader("tb1_NENDO") & "'" &
                                        " And " & "TCD" & " = " & OdrReader("tb1_TCD") &
                                        " And " & "HCD" & " = " & OdrReader("tb1_HCD") &
                                        " And " & "DIV" & " = " & OdrReader("tb1_DIV"), ""), 4, enmRoundType.ROUND_OFF)
                    ' With J0011 = 1000, J0014 = 200 and J0017 = 0.5, J0018 becomes (1000 - 200) *
                    ' 0.5 = 400. A nonzero flag keeps the stored J0018.
                    j0018 = If(flag = 0, _common.Round((j0011 - j0014) * j0017, 0, enmRoundType.ROUND_DOWN), OdrReader("tb1_J0018"))
                    ' Continuing the example, with J0161 = 100 and 基礎率 = 0.1, t1 = 280 - 50 + 40 =
                    ' 270.
                    t1 = If(flag = 0, _common.Round(j0018 * 7 / 10, 0, enmRoundType.ROUND_DOWN) - _common.Round(j0161 * j0017, 0, enmRoundType.ROUND_DOWN) + _common.Round(j0018 * 基礎率, 0, enmRoundType.ROUND_DOWN), OdrReader("tb1_J0019"))
                    ' The zero guard avoids dividing by J0011 - J0014. With J0016 = 40, t2 = (560
                    ' - 100 + 40) / 800 = 0.625, rounded to 8 places, times 400, which gives 250.
                    t2 = If(flag = 0, If(j0011 - j0014 = 0, 0,
                                  _common.Round(_common.Round((_common.Round((j0011 - j0014) * 7 / 10, 0, enmRoundType.ROUND_DOWN) - j0161 + j0016) / (j0011 - j0014), 8, enmRoundType.ROUND_OFF) * j0018, 0, enmRoundType.ROUND_DOWN)), OdrReader("tb1_J0019"))
                    ' Each of t1, t2 and t3 falls back to the stored J0019 when the flag is
                    ' nonzero, so J0019 is unchanged whatever DIV is.
                    t3 = If(flag = 0, _common.Round(j0012 * j0017, 0, enmRoundType.ROUND_DOWN), OdrReader("tb1_J0019"))

                    ' DIV is compared against text bounds. Values from "01" to "15" take t1,
                    ' values from "16" to "30" take t2, and every other value takes t3.
                    If OdrReader("tb1_DIV") >= "01" And OdrReader("tb1_DIV") <= "15" Then
                        j0019 = t1
                    ElseIf OdrReader("tb1_DIV") >= "16" And OdrReader("tb1_DIV") <= "30" Then
                        j0019 = t2
                    Else
                        j0019 = t3
                    End If
                    strUpdateSql = "UPDATE JISY08KF711 SET "

                    ' Single quotes are doubled so that text copied from JISY08F121 can be
                    ' embedded in the literal.
                    strUpdateSql = strUpdateSql & " J0001 = " & " '" & Replace(j0001, "'", "''") & "'"

                    strUpdateSql = strUpdateSql & "," & "J0002 = " & " '" & Replace(Refer("JISY08F121", "J0002", "NENDO = '" & OdrReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdrReader("tb1_TCD") & " And " & "HCD" & " = " & OdrReader("tb1_HCD") & " And " & "DIV" & " = " & OdrReader("tb1_DIV"), ""), "'", "''") & "'"
                    strUpdateSql = strUpdateSql & "," & "J0003 = " & " '" & Replace(Refer("JISY08F121", "J0003", "NENDO = '" & OdrReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdrReader("tb1_TCD") & " And " & "HCD" & " = " & OdrReader("tb1_HCD") & " And " & "DIV" & " = " & OdrReader("tb1_DIV"), ""), "'", "''") & "'"
                    strUpdateSql = strUpdateSql & "," & "J0004 = " & " '" & Replace(Refer("JISY08F121", "J0004", "NENDO = '" & OdrReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdrReader("tb1_TCD") & " And " & "HCD" & " = " & OdrReader("tb1_HCD") & " And " & "DIV" & " = " & OdrReader("tb1_DIV"), ""), "'", "''") & "'"
                    strUpdateSql = strUpdateSql & "," & "J0010 = " & " '" & Replace(Refer("JISY08F121", "J0010", "NENDO = '" & OdrReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & OdrReader("tb1_TCD") & " And " & "HCD" & " = " & OdrReader("tb1_HCD") & " And " & "DIV" & " = " & OdrReader("tb1_DIV"), ""), "'", "''") & "'"
                    '被保険者数【修正】拠出金 = JISY08F121.J0011 - JISY08F121.J0012 - JISY08F121.J0014 - JISY08F121.J0015
                    strUpdateSql = strUpdateSql & "," & "J0013 = " & " " & (j0011 - j0012 - j0014 - j0015)
                    ' Numeric values are appended through default string conversion, without
                    ' quotes.
                    strUpdateSql = strUpdateSql & "," & "J0017 = " & " " & j0017
                    strUpdateSql = strUpdateSql & "," & "J0018 = " & " " & j0018
                    strUpdateSql = strUpdateSql & "," & "J0019 = " & " " & j0019
                    strUpdateSql = strUpdateSql & "," & "入力フラグ = " & " " & flag

                    ' PKSEQ from the current reader row picks the single row that is updated.
                    strUpdateSql += " where PKSEQ = " & OdrReader("tb1_PKSEQ") & ";"

                    ' Each update runs while the select reader is still open, one statement per
                    ' row. A failure stops the loop and leaves the earlier rows already updated.
                    Call _database.ExecuteSql(strUpdateSql)
                Loop
            End If

            ' This is reached only after every selected row has been updated, or at once when none
            ' were selected.
            bln = True

            J070111F更1 = bln
        Catch ex As Exception
            ' The exception is rethrown with the method name prefixed and the original kept as the
            ' inner exception.
            Throw New Exception("J070111F更1 " & ex.Message, ex)
        Finally
            ' Disposing here releases the reader on success and on failure alike.
            If OdrReader IsNot Nothing Then
                Call OdrReader.Dispose()    'DataReaderオブジェクト開放
            End If
        End Try
    End Function
#End Region
End Class
