' Recalculates and writes back the computed (right-hand) columns of HENY101F11 for the fiscal year
' and prefecture held by the class. It reads the matching rows, looks up figures for the same
' NENDO/TCD/HCD/DIV key in HENY09F11 and a rate in 基礎率, and derives the amounts. Each row's UPDATE
' runs inside the read loop. The input flag decides between recalculating and keeping the stored
' H0018/H0019 values.
Option Explicit On
Imports System.Data.OleDb
Imports System.Web
Imports System.Web.UI.WebControls
Partial Public Class ClsKousinH
    'クラス

    ''' <summary>
    ''' HENY101F11の計算データ（右側）の更新
    ''' </summary>
    Public Function H091F更1(ByVal gikbn1 As Integer) As Boolean

        ' Disposed in the Finally block so the reader is released even when a row fails.
        Dim tmpDr As Odbc.OdbcDataReader = Nothing 'DataReaderの作成
        Dim result As Boolean = False 'Retern値
        Dim sqlstr, sqlstr2 As String

        sqlstr = "select "
        sqlstr &= " tb1.PKSEQ as tb1_PKSEQ"
        sqlstr &= ",tb1.NENDO as tb1_NENDO"
        sqlstr &= ",tb1.TUKI as tb1_TUKI"
        sqlstr &= ",tb1.TCD as tb1_TCD"
        sqlstr &= ",tb1.HCD as tb1_HCD"
        sqlstr &= ",tb1.DIV as tb1_DIV"
        sqlstr &= ",tb1.CHKKEY as tb1_CHKKEY"
        sqlstr &= ",tb1.H0001 as tb1_H0001"
        sqlstr &= ",tb1.H0002 as tb1_H0002"
        sqlstr &= ",tb1.H0003 as tb1_H0003"
        sqlstr &= ",tb1.H0004 as tb1_H0004"
        sqlstr &= ",tb1.H0010 as tb1_H0010"
        sqlstr &= ",tb1.H0011 as tb1_H0011"
        sqlstr &= ",tb1.H0012 as tb1_H0012"
        sqlstr &= ",tb1.H0013 as tb1_H0013"
        sqlstr &= ",tb1.H0161 as tb1_H0161"
        sqlstr &= ",tb1.H0014 as tb1_H0014"
        sqlstr &= ",tb1.H0015 as tb1_H0015"
        sqlstr &= ",tb1.H0016 as tb1_H0016"
        sqlstr &= ",tb1.H0017 as tb1_H0017"
        sqlstr &= ",tb1.H0018 as tb1_H0018"
        sqlstr &= ",tb1.H0019 as tb1_H0019"
        sqlstr &= ",tb1.入力フラグ as tb1_入力フラグ"
        sqlstr &= " from HENY101F11 as tb1"
        ' NENDO is compared as a quoted string, while TCD and HCD are written as bare numbers.
        sqlstr &= "  where tb1.NENDO = " & " '" & FiscalYear & "' "
        sqlstr &= " and  tb1.TCD = " & " " & PrefectureNumber.ToString & " "
        sqlstr &= " and " & " ("
        ' gikbn1 is embedded as a literal, so the SQL itself evaluates "0 = 0" or "1 = 1" to pick
        ' the branch. With 0 only the class's own insurer is read; with 1 every insurer whose
        ' 保険者マスタ.SEL is 1 is read.
        sqlstr &= "(tb1.HCD = " & " " & InsurerNumber.ToString & " " & " and  " & " " & gikbn1.ToString & " " & "= 0)"
        sqlstr &= " or" & " " & "( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and  " & " " & gikbn1.ToString & "= 1)"
        sqlstr &= ")"
        ' BETWEEN is inclusive, so HCD 300 and 887 are both processed.
        sqlstr &= "  and " & " tb1.HCD between 300 and 887 "
        Try

            tmpDr = _database.ExecuteSql2(sqlstr)


            If tmpDr.HasRows = True Then
                While tmpDr.Read

                    ' The same four-part key is rebuilt for every HENY09F11 lookup below. Its
                    ' H0001 value both fills H0001 and decides the input flag.
                    Dim hengakudm As String = Me.Refer("HENY09F11", "H0001", "NENDO = '" & tmpDr("tb1_NENDO") & "'" & " And " & _
                                                   "TCD" & " = " & tmpDr("tb1_TCD") & " And " & _
                                                   "HCD" & " = " & tmpDr("tb1_HCD") & " And " & _
                                                   "DIV" & " = " & tmpDr("tb1_DIV"), "")

                    Dim nyuryoku As Decimal
                    ' An empty lookup result forces the flag to 0, so the row is recalculated and
                    ' its flag is reset to 0 on update.
                    If hengakudm = "" Then
                        nyuryoku = 0
                    Else
                        nyuryoku = tmpDr("tb1_入力フラグ")
                    End If

                    '変更計 I4
                    Dim H0011 As Decimal = tmpDr("tb1_H0011")

                    '法定給付費 I4
                    Dim H0012 As Decimal = tmpDr("tb1_H0012")

                    '健保程度 I5
                    Dim H0161 As Decimal = tmpDr("tb1_H0161")

                    '保険者負担金 I5
                    Dim H0014 As Decimal = tmpDr("tb1_H0014")

                    '高療養 I5
                    Dim H0015 As Decimal = tmpDr("tb1_H0015")

                    '計算見込額 I5
                    Dim H0016 As Decimal = tmpDr("tb1_H0016")

                    '実績率 F
                    Dim keys As String = "NENDO = '" & tmpDr("tb1_NENDO") & "'" & " And " & _
                                                   "TCD" & " = " & tmpDr("tb1_TCD") & " And " & _
                                                   "HCD" & " = " & tmpDr("tb1_HCD") & " And " & _
                                                   "DIV" & " = " & tmpDr("tb1_DIV")
                    ' h0017 is kept to 4 decimal places.
                    Dim h0017 As Decimal = _commonHelper.Round(Me.Refer2("HENY09F11", "H0017", keys, ""), 4, enmRoundType.ROUND_OFF)

                    ''策定率
                    keys = "年度 = '" & FiscalYear & "' And 区分コード = 05"
                    ' The 区分コード 05 rate is read again for every row, although its key depends only
                    ' on FiscalYear.
                    Dim saitei_ritu As Decimal = _commonHelper.Round(Me.Refer2("基礎率", "率", keys, ""), 4, enmRoundType.ROUND_OFF)

                    '使用額　H0018 (0)
                    Dim h0018 As Decimal = If(nyuryoku = 0, _commonHelper.Round((((H0011 - H0014) * h0017)), 0, enmRoundType.ROUND_DOWN), tmpDr("tb1_H0018"))

                    '予防接種 H0019
                    Dim h0019_1 As Decimal = If(nyuryoku = 0, _commonHelper.Round(If((H0011 - H0014) <> 0, _commonHelper.Round((_commonHelper.Round((H0011 - H0014) * 7 / 10, 0, enmRoundType.ROUND_DOWN) - H0161 + H0016) / (H0011 - H0014), 4, enmRoundType.ROUND_DOWN) * h0018, 0), 0, enmRoundType.ROUND_DOWN), tmpDr("tb1_H0019"))

                    '実績法定給付費
                    Dim H0023 As Decimal = If(nyuryoku = 0, _commonHelper.Round((H0012 * h0017), 0, enmRoundType.ROUND_DOWN), tmpDr("tb1_H0019"))

                    '高額医療 H0019
                    Dim h0019_4 As Decimal = If(nyuryoku = 0, ((_commonHelper.Round((h0018 * 7 / 10), 0, enmRoundType.ROUND_DOWN) - ((_commonHelper.Round((H0161 * h0017), 0, enmRoundType.ROUND_DOWN))) + _commonHelper.Round((h0018 * saitei_ritu), 0, enmRoundType.ROUND_DOWN))), tmpDr("tb1_H0019"))


                    Dim wH0019 As Decimal
                    ' DIV selects which candidate becomes H0019: 31–60 uses H0023, 16–30 uses
                    ' h0019_1, and anything else uses h0019_4.
                    If tmpDr("tb1_DIV") >= "31" And tmpDr("tb1_DIV") <= "60" Then
                        wH0019 = H0023

                    ElseIf tmpDr("tb1_DIV") >= "16" And tmpDr("tb1_DIV") <= "30" Then
                        wH0019 = h0019_1
                    Else
                        wH0019 = h0019_4
                    End If

                    'UPDATE Byてんか
                    sqlstr2 = "UPDATE HENY101F11 SET "
                    ' If() turns Nothing into "", and doubling single quotes keeps the value a
                    ' valid SQL literal.
                    sqlstr2 &= " H0001" & " = " & " '" & If(hengakudm, "").Replace("'", "''") & "'"

                    ' H0002, H0003, H0004 and H0010 are each fetched with a separate lookup using
                    ' the same key.
                    sqlstr2 &= ",H0002" & " = " & " '" & If(Me.Refer("HENY09F11", "H0002", "NENDO = '" & tmpDr("tb1_NENDO") & "'" & " And " & _
                                                   "TCD" & " = " & tmpDr("tb1_TCD") & " And " & _
                                                   "HCD" & " = " & tmpDr("tb1_HCD") & " And " & _
                                                   "DIV" & " = " & tmpDr("tb1_DIV"), ""), "").Replace("'", "''") & "'"

                    sqlstr2 &= ",H0003" & " = " & " '" & If(Me.Refer("HENY09F11", "H0003", "NENDO = '" & tmpDr("tb1_NENDO") & "'" & " And " & _
                                                   "TCD" & " = " & tmpDr("tb1_TCD") & " And " & _
                                                   "HCD" & " = " & tmpDr("tb1_HCD") & " And " & _
                                                   "DIV" & " = " & tmpDr("tb1_DIV"), ""), "").Replace("'", "''") & "'"

                    sqlstr2 &= ",H0004" & " = " & " '" & If(Me.Refer("HENY09F11", "H0004", "NENDO = '" & tmpDr("tb1_NENDO") & "'" & " And " & _
                                                   "TCD" & " = " & tmpDr("tb1_TCD") & " And " & _
                                                   "HCD" & " = " & tmpDr("tb1_HCD") & " And " & _
                                                   "DIV" & " = " & tmpDr("tb1_DIV"), ""), "").Replace("'", "''") & "'"

                    sqlstr2 &= ",H0010" & " = " & " '" & If(Me.Refer("HENY09F11", "H0010", "NENDO = '" & tmpDr("tb1_NENDO") & "'" & " And " & _
                                                   "TCD" & " = " & tmpDr("tb1_TCD") & " And " & _
                                                   "HCD" & " = " & tmpDr("tb1_HCD") & " And " & _
                                                   "DIV" & " = " & tmpDr("tb1_DIV"), ""), "").Replace("'", "''") & "'"

                    ' H0013 is recalculated whatever the input flag is.
                    sqlstr2 &= ",H0013" & " = " & (H0011 - H0012 - H0014 - H0015)

                    ' Rounding again does not change h0017, which was already rounded the same way
                    ' when it was read.
                    sqlstr2 &= ",H0017" & " = " & (_commonHelper.Round(h0017, 4, enmRoundType.ROUND_OFF))
                    sqlstr2 &= ",H0018" & " = " & (_commonHelper.Round(h0018, 0, enmRoundType.ROUND_DOWN))
                    sqlstr2 &= ",H0019" & " = " & (wH0019)
                    ' Writing the flag back records whether the row was recalculated (0) or kept
                    ' its stored values.
                    sqlstr2 &= ",入力フラグ" & " = " & nyuryoku
                    ' PKSEQ limits the update to the row currently being read.
                    sqlstr2 += " where PKSEQ = " & tmpDr("tb1_PKSEQ") & ";"

                    ' Each row is updated immediately while the reader is still open, so rows
                    ' before a failure stay updated.
                    _database.ExecuteSql(sqlstr2)

                End While
            End If


            ' Set only after every row has been updated. Because errors are rethrown, the method
            ' either returns True or throws.
            result = True 'Return値
        Catch ex As Exception
            ' The method name is prefixed to the message, and the original exception is kept as
            ' the inner exception.
            Throw New Exception("H091F更1 " & ex.Message, ex)
        Finally
            If tmpDr IsNot Nothing Then tmpDr.Dispose() 'DataReaderの解放
        End Try

        Return result

    End Function

End Class
