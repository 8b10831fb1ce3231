Option Strict Off
Option Explicit On

Partial Public Class ClsKousinJ

    '--------------------------------------------------------------------------------
    '   更新I：調整率計算
    '   引数    gikbn1      (I ) 0:国保連取込
    '   返り値                True:更新成功, False:更新失敗
    '--------------------------------------------------------------------------------
    Function J07032F更1(ByVal gikbn1 As Integer) As Boolean

        ' The reader starts as Nothing so that the Finally block can tell whether ExecuteSql2
        ' returned before it disposes it.
        Dim dr As Odbc.OdbcDataReader = Nothing
        Dim sSQL As String
        Dim strebi As String

        ' wyy holds NENDO converted to a Date. When it is concatenated into the Refer2 keys, its
        ' text follows the current culture's date format.
        Dim wyy As Date
        Dim wjigyou As Decimal
        Dim wc0 As Decimal
        Dim wc1 As Decimal
        Dim wc3 As Decimal
        Dim wc4 As Decimal

        ' wc6 is the 基礎率 rate for the insurer's HCD band. wc7 is the 調整率 that Refer2 looks up in
        ' 附表事業名 by year, 区分 2 and the J0001 code.
        Dim wc6 As Decimal
        Dim wc7 As Decimal
        ' wc8 is the net (J0011 − J0014) times wc7, and wc9 is 80% of wc8.
        Dim wc8 As Decimal
        Dim wc9 As Decimal
        '20130618 Add is
        Dim wchousei As Decimal
        Dim wc10 As Decimal
        Dim wc11 As Decimal
        Dim wc12 As Decimal
        Dim wc13 As Decimal
        '20130618 Add ie
        Dim wc14 As Decimal
        Dim wc15 As Decimal

        J07032F更1 = False

        '検索SQL文の編集（データを取得します）
        sSQL = "select "
        ' Of these columns the loop reads only PKSEQ, NENDO, HCD, DIV, J0001, J0011, J0012, J0014,
        ' J0015 and J0016. The rest are selected but only overwritten.
        sSQL = sSQL & " tb1.PKSEQ as tb1_PKSEQ"
        sSQL = sSQL & ",tb1.NENDO as tb1_NENDO"
        sSQL = sSQL & ",tb1.TUKI as tb1_TUKI"
        sSQL = sSQL & ",tb1.TCD as tb1_TCD"
        sSQL = sSQL & ",tb1.HCD as tb1_HCD"
        sSQL = sSQL & ",tb1.DIV as tb1_DIV"
        sSQL = sSQL & ",tb1.CHKKEY as tb1_CHKKEY"
        sSQL = sSQL & ",tb1.J0001 as tb1_J0001"
        sSQL = sSQL & ",tb1.J0002 as tb1_J0002"
        sSQL = sSQL & ",tb1.J0003 as tb1_J0003"
        sSQL = sSQL & ",tb1.J0004 as tb1_J0004"
        sSQL = sSQL & ",tb1.J0010 as tb1_J0010"
        sSQL = sSQL & ",tb1.J0011 as tb1_J0011"
        sSQL = sSQL & ",tb1.J0012 as tb1_J0012"
        sSQL = sSQL & ",tb1.J0013 as tb1_J0013"
        sSQL = sSQL & ",tb1.J0014 as tb1_J0014"
        sSQL = sSQL & ",tb1.J0015 as tb1_J0015"
        sSQL = sSQL & ",tb1.J0016 as tb1_J0016"
        sSQL = sSQL & ",tb1.J0017 as tb1_J0017"
        sSQL = sSQL & ",tb1.J0018 as tb1_J0018"
        sSQL = sSQL & ",tb1.J0019 as tb1_J0019"
        '20130618 Add is
        sSQL = sSQL & " from JISY08F111 as tb1"
        '20130618 Add ie
        '20170421 mod is
        sSQL = sSQL & " " & " where tb1.NENDO = " & " '" & FiscalYear & "' " & " and " & " tb1.TCD = " & " " & PrefectureNumber & " " & " and " & " ((tb1.HCD = " & " " & _
                      InsurerNumber & " " & " and " & " " & gikbn1.ToString & " = 0)" & " or" & _
                      " ( (select SEL from 保険者マスタ " & _
                      "where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & "" & gikbn1.ToString & "= 1))" & _
                      " " & " and " & " " & _
                      "tb1.HCD between 001 and 887 "
        '20170421 mod ie

        Try
            ' gikbn1 is inlined as a literal. With 0 only InsurerNumber's row matches. With 1
            ' every insurer whose 保険者マスタ.SEL is 1 matches. Any other value matches nothing, yet
            ' True is still returned.
            dr = _database.ExecuteSql2(sSQL)

            If dr.HasRows = True Then

                While dr.Read

                    '基本項目の取得
                    wyy = dr("tb1_NENDO")
                    wjigyou = dr("tb1_HCD")
                    ' A null code is stored as empty, which blanks J0002 to J0004.
                    If IsDBNull(dr("tb1_J0001")) Then
                        strebi = ""
                    Else
                        strebi = dr("tb1_J0001")
                    End If
                    ' These columns convert straight to Decimal, so a NULL in any of them throws
                    ' and ends the loop through the Catch.
                    wc0 = dr("tb1_J0011")
                    wc1 = dr("tb1_J0012")
                    wc3 = dr("tb1_J0014")
                    wc4 = dr("tb1_J0015")
                    '20130618 Add is
                    '定率を取り込みます
                    wchousei = dr("tb1_J0016")
                    '20130618 Add ie

                    '20130618 mod is
                    If wjigyou >= 1 And wjigyou <= 299 Then
                        ' HCD 1 to 299 takes category 09 and 300 to 887 takes category 13.
                        wc6 = Refer2("基礎率", "率", "年度 = '" & wyy & "' And 区分コード = 09", "")
                    ElseIf wjigyou >= 300 And wjigyou <= 887 Then
                        wc6 = Refer2("基礎率", "率", "年度 = '" & wyy & "' And 区分コード = 13", "")
                    Else
                        ' An HCD outside both bands gets rate 0, so wc10 is 0 and wc11 is just the
                        ' 80% part.
                        wc6 = 0
                    End If
                    '20130618 mod ie

                    wc7 = Refer2("附表事業名", "調整率", "NENDO = '" & wyy & "' And 区分 = 2 And CD = '" & (strebi.Replace("'", "''")) & "'", "")

                    ' Each amount is rounded, formatted with group separators and parsed back by
                    ' CDec. Example: a base of 1000 at rate 0.25 gives 250.
                    wc8 = CDec(String.Format("{0:###,###,###,##0}", _common.Round((wc0 - wc3) * wc7, 0, enmRoundType.ROUND_DOWN)))
                    '20170421 mod is
                    wc9 = CDec(String.Format("{0:###,###,###,##0}", _common.Round(wc8 * 8 / 10, 0, enmRoundType.ROUND_DOWN)))
                    '20170421 mod ie

                    wc10 = CDec(String.Format("{0:###,###,###,##0}", _common.Round(wc8 * wc6, 0, enmRoundType.ROUND_DOWN)))
                    ' The two parts are rounded separately before they are added. Example: with
                    ' wc8 = 1,003 and rate 0.05, wc9 is 802 and wc10 is 50, so wc11 is 852.
                    wc11 = wc9 + wc10
                    '20170421 mod is
                    wc12 = CDec(String.Format("{0:###,###,###,##0}", _common.Round((wc0 - wc3) * 8 / 10, 0, enmRoundType.ROUND_DOWN) + wchousei))
                    '20170421 mod ie
                    wc13 = CDec(If((wc0 - wc3) = 0, 0, String.Format("{0:###,###,###,##0.00000000}", _common.Round((wc12 / (wc0 - wc3)), 8, enmRoundType.ROUND_OFF))))

                    ' wc12 is 80% of the net plus the fixed amount from J0016. wc13 is wc12 over
                    ' the net to 8 places, or 0 when the net is 0. wc14 applies that ratio to wc8.
                    ' Example: net 1,000 and J0016 of 50 give wc12 = 850 and wc13 = 0.85, so wc8
                    ' of 500 gives 425.
                    wc14 = CDec(String.Format("{0:###,###,###,##0}", _common.Round(wc13 * wc8, 0, enmRoundType.ROUND_DOWN)))

                    ' wc15 scales J0012 directly by wc7, not the net.
                    wc15 = CDec(String.Format("{0:###,###,###,##0}", _common.Round(wc1 * wc7, 0, enmRoundType.ROUND_DOWN)))

                    ' DIV 1 to 9 stores wc11, 10 to 18 stores wc14, and every other value stores
                    ' wc15.
                    Dim wc16 As Decimal = If(dr("tb1_DIV") >= 1 And dr("tb1_DIV") <= 9, wc11, If(dr("tb1_DIV") >= 10 And dr("tb1_DIV") <= 18, wc14, wc15))

                    ' sSQL is rebuilt from scratch for each row. The SELECT text is no longer
                    ' needed once the reader is open.
                    sSQL = "UPDATE JISY08F111 SET "
                    ' J0001 is written back unchanged with its quotes doubled. It is empty when
                    ' NULL was read.
                    sSQL = sSQL & " J0001 =  '" & strebi.Replace("'", "''") & "'"
                    '2020.02.03 mod is
                    If strebi = "" Then
                        sSQL = sSQL & ",J0002 =  ''"
                        sSQL = sSQL & ",J0003 =  ''"
                        sSQL = sSQL & ",J0004 =  ''"
                    Else
                        ' A non-empty code must be at least six characters; a shorter one makes
                        ' Substring throw, and the call ends with the wrapped exception.
                        sSQL = sSQL & ",J0002 =  '" & strebi.Substring(0, 2).Replace("'", "''") & "'"
                        ' A six-character code is split into characters 1–2, 3–4 and 5–6. Any
                        ' characters after the sixth are not stored.
                        sSQL = sSQL & ",J0003 =  '" & strebi.Substring(2, 2).Replace("'", "''") & "'"
                        sSQL = sSQL & ",J0004 =  '" & strebi.Substring(4, 2).Replace("'", "''") & "'"
                    End If
                    '2020.02.03 mod ie
                    sSQL = sSQL & ",J0010 =  " & "'" & ("" & Refer("附表事業名", "中名称", "NENDO = '" & wyy & "' And 区分 = 2 And CD = '" & (strebi.Replace("'", "''")) & "'", "")).Replace("'", "''") & "'"
                    ' Example: 1000 - 100 - 200 - 50 stores 650.
                    sSQL = sSQL & ",J0013 =  " & wc0 - wc1 - wc3 - wc4
                    ' Numbers are concatenated as text under the current culture. J0017 keeps the
                    ' rate that produced J0018.
                    sSQL = sSQL & ",J0017 =  " & wc7
                    sSQL = sSQL & ",J0018 =  " & wc8
                    sSQL = sSQL & ",J0019 =  " & wc16

                    ' Each update is keyed only on PKSEQ.
                    sSQL += " where PKSEQ = " & dr("tb1_PKSEQ") & ";"

                    ' Each row's UPDATE runs while the reader is still open on the SELECT.
                    _database.ExecuteSql(sSQL)
                End While
            End If

            ' This is True even when no row matched. Failures surface as the exception, so False
            ' is never returned.
            J07032F更1 = True

        Catch ex As Exception
            ' The method name is prefixed to the message, and the original exception is kept as
            ' InnerException.
            Throw New Exception("J07032F更1 " & ex.Message, ex)
        Finally
            If dr IsNot Nothing Then
                ' The reader is disposed whether the loop finished or threw.
                dr.Dispose()
            End If
        End Try

    End Function


End Class
