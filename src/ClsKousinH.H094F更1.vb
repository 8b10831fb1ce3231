' Recalculates and rewrites the rows of HENY101F41 for the current fiscal year and prefecture. For
' each row read, it copies H0001 to H0004 and H0010 from the HENY09F41 row with the same year,
' TCD, HCD and DIV. It recomputes the adjustment amounts only when the input flag is 0, then
' issues one UPDATE per row, keyed on PKSEQ. The function either returns True or throws.
Imports System.Data.Odbc

Partial Public Class ClsKousinH

    Public Function H094F更1(ByVal gikbn1 As Integer) As Boolean
        Dim dr2 As OdbcDataReader = Nothing
        Dim strSQL As String = ""
        Dim st2 As String
        Dim ret As Boolean

        Dim kbn入力ﾌﾗｸﾞ As Decimal
        Dim H0011 As Decimal
        Dim H0012 As Decimal
        Dim H0014 As Decimal
        Dim H0015 As Decimal
        Dim H0016 As Decimal
        Dim H0017 As Decimal
        Dim H0017_A As Decimal
        Dim H0018 As Decimal
        Dim H0019 As Decimal
        Dim gkMO As Decimal
        Dim gkby As Decimal

        ret = False

        strSQL = "select "
        strSQL = strSQL & " tb1.PKSEQ as tb1_PKSEQ"
        strSQL = strSQL & ",tb1.NENDO as tb1_NENDO"
        strSQL = strSQL & ",tb1.TUKI as tb1_TUKI"
        strSQL = strSQL & ",tb1.TCD as tb1_TCD"
        strSQL = strSQL & ",tb1.HCD as tb1_HCD"
        strSQL = strSQL & ",tb1.DIV as tb1_DIV"
        strSQL = strSQL & ",tb1.CHKKEY as tb1_CHKKEY"
        strSQL = strSQL & ",tb1.H0001 as tb1_H0001"
        strSQL = strSQL & ",tb1.H0002 as tb1_H0002"
        strSQL = strSQL & ",tb1.H0003 as tb1_H0003"
        strSQL = strSQL & ",tb1.H0004 as tb1_H0004"
        strSQL = strSQL & ",tb1.H0010 as tb1_H0010"
        strSQL = strSQL & ",tb1.H0011 as tb1_H0011"
        strSQL = strSQL & ",tb1.H0012 as tb1_H0012"
        strSQL = strSQL & ",tb1.H0013 as tb1_H0013"
        strSQL = strSQL & ",tb1.H0014 as tb1_H0014"
        strSQL = strSQL & ",tb1.H0015 as tb1_H0015"
        strSQL = strSQL & ",tb1.H0016 as tb1_H0016"
        strSQL = strSQL & ",tb1.H0017 as tb1_H0017"
        strSQL = strSQL & ",tb1.H0018 as tb1_H0018"
        strSQL = strSQL & ",tb1.H0019 as tb1_H0019"
        strSQL = strSQL & ",tb1.入力フラグ as tb1_入力フラグ"
        strSQL = strSQL & " from HENY101F41 as tb1"
        ' gikbn1 = 0 limits the rows to the current InsurerNumber, and gikbn1 = 1 takes every
        ' insurer whose SEL in 保険者マスタ is 1. Any other value matches no rows. Either way, HCD must
        ' lie in 300..887.
        strSQL = strSQL & " " & " where tb1.NENDO = " & " '" & FiscalYear & "' " _
            & " and " & " tb1.TCD = " & " " & PrefectureNumber.ToString & " " _
            & " and " & " ((tb1.HCD = " & " " & InsurerNumber.ToString & " " & " and " & " " & gikbn1.ToString & " = 0)" _
            & " or " & "( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD) " & " = 1 " & " and " & " " & gikbn1.ToString & "= 1))" _
            & "  and  tb1.HCD between 300 and 887 "
        Try

            dr2 = _database.ExecuteSql2(strSQL)

            ' With no matching rows nothing is updated, yet ret still becomes True.
            If dr2.HasRows Then

                While dr2.Read()

                    Dim h0001Value As String = Refer("HENY09F41", "H0001", "NENDO = '" & dr2("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr2("tb1_TCD") & " And " & "HCD" & " = " & dr2("tb1_HCD") & " And " & "DIV" & " = " & dr2("tb1_DIV"), "")
                    ' An empty H0001 lookup forces the flag to 0, so the row is treated as
                    ' provisional and recalculated even if its stored flag says otherwise.
                    If h0001Value = "" Then
                        kbn入力ﾌﾗｸﾞ = 0
                    Else
                        kbn入力ﾌﾗｸﾞ = dr2("tb1_入力フラグ")
                    End If

                    H0011 = dr2("tb1_H0011")
                    H0012 = dr2("tb1_H0012")
                    H0014 = dr2("tb1_H0014")
                    H0015 = dr2("tb1_H0015")
                    H0016 = dr2("tb1_H0016")
                    Dim strSQL2 As String
                    ' H0017 comes from HENY09F41, not from this row's own H0017, and is rounded to
                    ' 4 places. H0017_A is the 基礎率 rate for 区分コード 05 in the current fiscal year.
                    H0017 = _commonHelper.Round(Refer2("HENY09F41", "H0017", "NENDO = '" & dr2("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr2("tb1_TCD") & " And " & "HCD" & " = " & dr2("tb1_HCD") & " And " & "DIV" & " = " & dr2("tb1_DIV"), ""), 4, enmRoundType.ROUND_OFF)
                    strSQL2 = "年度 = '" & FiscalYear & "' And 区分コード = 05"
                    H0017_A = _commonHelper.Round(Refer2("基礎率", "率", strSQL2, ""), 4, enmRoundType.ROUND_OFF)

                    If kbn入力ﾌﾗｸﾞ = 0 Then
                        '仮計算の場合は、画面上で計算される項目を計算
                        H0018 = _commonHelper.Round((H0011 - H0014) * H0017, 0, enmRoundType.ROUND_DOWN) '金額調整
                        H0019 = _commonHelper.Round(If(((H0011 - H0014) = 0), 0, _commonHelper.Round((_commonHelper.Round(((H0011 - H0014) * 8) / 10, 0, enmRoundType.ROUND_DOWN) + H0016) / (H0011 - H0014), 4, enmRoundType.ROUND_DOWN) * (H0018)), 0, enmRoundType.ROUND_DOWN) '保険料調整
                        ' gkMO applies the rate to H0012 instead: H0012=300 gives 150. gkby with
                        ' H0018=400 and H0017_A=0.1 gives 320+40=360.
                        gkMO = _commonHelper.Round(H0012 * H0017, 0, enmRoundType.ROUND_DOWN)
                        gkby = _commonHelper.Round(((H0018 * 8) / 10), 0, enmRoundType.ROUND_DOWN) + _commonHelper.Round(H0018 * H0017_A, 0, enmRoundType.ROUND_DOWN)
                    Else
                        ' For a row with a nonzero flag, the stored H0018 and H0019 are kept. All
                        ' three candidates take the stored H0019, so the DIV choice below leaves
                        ' it unchanged.
                        H0018 = dr2("tb1_H0018")
                        H0019 = dr2("tb1_H0019")
                        gkMO = dr2("tb1_H0019")
                        gkby = dr2("tb1_H0019")
                    End If

                    Dim h0019Value As Decimal
                    ' DIV 19..36 stores gkMO, DIV 10..18 stores H0019, and any other DIV stores
                    ' gkby.
                    If (dr2("tb1_DIV") >= "19" And dr2("tb1_DIV") <= "36") Then
                        h0019Value = gkMO
                    ElseIf (dr2("tb1_DIV") >= "10" And dr2("tb1_DIV") <= "18") Then
                        h0019Value = H0019
                    Else
                        h0019Value = gkby
                    End If

                    st2 = "UPDATE HENY101F41 SET "
                    st2 = st2 & " H0001 = " & " '" & SqlText(h0001Value) & "'"
                    st2 = st2 & ",H0002 = " & " '" & SqlText(Refer("HENY09F41", "H0002", "NENDO = '" & dr2("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr2("tb1_TCD") & " And " & "HCD" & " = " & dr2("tb1_HCD") & " And " & "DIV" & " = " & dr2("tb1_DIV"), "")) & "'"
                    st2 = st2 & ",H0003 = " & " '" & SqlText(Refer("HENY09F41", "H0003", "NENDO = '" & dr2("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr2("tb1_TCD") & " And " & "HCD" & " = " & dr2("tb1_HCD") & " And " & "DIV" & " = " & dr2("tb1_DIV"), "")) & "'"
                    st2 = st2 & ",H0004 = " & " '" & SqlText(Refer("HENY09F41", "H0004", "NENDO = '" & dr2("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr2("tb1_TCD") & " And " & "HCD" & " = " & dr2("tb1_HCD") & " And " & "DIV" & " = " & dr2("tb1_DIV"), "")) & "'"
                    st2 = st2 & ",H0010 = " & " '" & SqlText(Refer("HENY09F41", "H0010", "NENDO = '" & dr2("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr2("tb1_TCD") & " And " & "HCD" & " = " & dr2("tb1_HCD") & " And " & "DIV" & " = " & dr2("tb1_DIV"), "")) & "'"
                    ' H0013 is recomputed from the row's own values whatever the flag is.
                    st2 = st2 & ",H0013 = " & " " & (H0011 - H0012 - H0014 - H0015)
                    st2 = st2 & ",H0017 = " & " " & _commonHelper.Round((H0017), 4, enmRoundType.ROUND_OFF)
                    st2 = st2 & ",H0018 = " & " " & _commonHelper.Round((H0018), 0, enmRoundType.ROUND_DOWN)
                    st2 = st2 & ",H0019 = " & " " & h0019Value
                    ' The flag is written back, so a row whose H0001 lookup was empty ends with
                    ' flag 0.
                    st2 = st2 & ",入力フラグ = " & " " & kbn入力ﾌﾗｸﾞ
                    st2 += " where PKSEQ = " & dr2("tb1_PKSEQ") & ";"
                    ' Each UPDATE runs while dr2 is still open and reading, one statement per row.
                    _database.ExecuteSql(st2)
                End While
            End If

            ret = True

        Catch ex As Exception
            ' The method name is prefixed to the message and the original exception is kept as the
            ' inner exception. The Finally block still disposes the reader.
            Throw New Exception("H094F更1 " & ex.Message, ex)
        Finally

            If Not dr2 Is Nothing Then
                dr2.Dispose()
            End If

        End Try

        Return ret

    End Function
End Class
