' Recalculates and rewrites the KBN '7415' rows of JISY08KF741 for the current fiscal year and
' prefecture, limited to insurer codes 300–887. gikbn1 chooses the rows: 0 takes only
' InsurerNumber, and 1 takes every insurer whose 保険者マスタ SEL is 1. For each row, text fields and
' the insured count are copied from the JISY08F41 row with the same NENDO, TCD, HCD and DIV, and
' J0013, J0018 and J0019 are computed from the row's own amounts. One UPDATE per row is issued by
' PKSEQ while the reader is still open. Errors are rethrown with the method name prefixed.
Option Strict Off
Option Explicit On

Imports System.Data.Odbc

Partial Public Class ClsKousinJ
#Region "クラス及び列挙体定義"

#End Region

#Region "変数定義"

#End Region

#Region "データ更新処理"

    ''' <summary>
    ''' 実ファイル更新処理
    ''' </summary>
    Public Function J070415F更1(ByVal gikbn1 As Integer) As Boolean
        Dim J070115FReader As OdbcDataReader = Nothing
        ' Set True only after the loop finishes, so it reports that the run completed, even with
        ' zero rows, not that rows were found.
        Dim recordexist As Boolean = False
        Dim strJ070115F As String = ""

        '実ファイル読込
        strJ070115F = "select "
        strJ070115F = strJ070115F & " tb1.PKSEQ as tb1_PKSEQ"
        strJ070115F = strJ070115F & ",tb1.NENDO as tb1_NENDO"
        strJ070115F = strJ070115F & ",tb1.TUKI as tb1_TUKI"
        strJ070115F = strJ070115F & ",tb1.TCD as tb1_TCD"
        strJ070115F = strJ070115F & ",tb1.HCD as tb1_HCD"
        strJ070115F = strJ070115F & ",tb1.DIV as tb1_DIV"
        strJ070115F = strJ070115F & ",tb1.KBN as tb1_KBN"
        strJ070115F = strJ070115F & ",tb1.CHKKEY as tb1_CHKKEY"
        strJ070115F = strJ070115F & ",tb1.J0001 as tb1_J0001"
        strJ070115F = strJ070115F & ",tb1.J0002 as tb1_J0002"
        strJ070115F = strJ070115F & ",tb1.J0003 as tb1_J0003"
        strJ070115F = strJ070115F & ",tb1.J0004 as tb1_J0004"
        strJ070115F = strJ070115F & ",tb1.J0010 as tb1_J0010"
        strJ070115F = strJ070115F & ",tb1.J0011 as tb1_J0011"
        strJ070115F = strJ070115F & ",tb1.J0012 as tb1_J0012"
        strJ070115F = strJ070115F & ",tb1.J0013 as tb1_J0013"
        strJ070115F = strJ070115F & ",tb1.J0014 as tb1_J0014"
        strJ070115F = strJ070115F & ",tb1.J0015 as tb1_J0015"
        strJ070115F = strJ070115F & ",tb1.J0016 as tb1_J0016"
        strJ070115F = strJ070115F & ",tb1.J0017 as tb1_J0017"
        strJ070115F = strJ070115F & ",tb1.J0018 as tb1_J0018"
        strJ070115F = strJ070115F & ",tb1.J0019 as tb1_J0019"
        strJ070115F = strJ070115F & " from JISY08KF741 as tb1"
        strJ070115F = strJ070115F & "  where tb1.NENDO =  '" & FiscalYear & "' "
        strJ070115F = strJ070115F & " and  tb1.TCD =  " & PrefectureNumber.ToString
        ' gikbn1 is written into the SQL as a literal, so at most one branch of the OR can hold: 0
        ' gives the single insurer, 1 gives the SEL test, and any other value selects nothing.
        strJ070115F = strJ070115F & " and  ((tb1.HCD =  " & InsurerNumber.ToString & " " & " and   " & gikbn1.ToString & " = 0)" '           国(振分先として存在していれば、とりわけ国保以外も更新を掛ける)
        ' The correlated subquery reads SEL for the row's own TCD and HCD.
        strJ070115F = strJ070115F & " or ( (select SEL from 保険者マスタ where " & " TCD = tb1.TCD " & " and " _
         & " HCD = tb1.HCD)  = 1 " & " and   " & gikbn1.ToString & "= 1))"
        ' The range and KBN filters apply to both branches, so an InsurerNumber outside 300–887
        ' matches no rows.
        strJ070115F = strJ070115F & " and  tb1.HCD between 300 and 887 " & " and  tb1.KBN = '7415' "
        Try
            J070115FReader = _database.ExecuteSql2(strJ070115F)
            If J070115FReader.HasRows = True Then
                Do While J070115FReader.Read
                    Dim strUpdate070115F As String = "" '実ファイル更新文字列

                    '共通変数取得()
                    Dim J0011 As Date = CDate(J070115FReader("tb1_NENDO"))
                    ' These are the row's current values before the update; a NULL in any of them
                    ' makes CDec throw, which ends the whole run through the Catch.
                    Dim sasiki As Decimal = CDec(J070115FReader("tb1_J0011"))
                    Dim sirr As Decimal = CDec(J070115FReader("tb1_J0012"))
                    Dim tosoc As Decimal = CDec(J070115FReader("tb1_J0014"))
                    Dim tosoijs As Decimal = CDec(J070115FReader("tb1_J0015"))
                    Dim sijs As Decimal = CDec(J070115FReader("tb1_J0016"))
                    '被保険者数
                    Dim wkJ0017 As Decimal = Refer2("JISY08F41", "J0017", "NENDO = '" & J070115FReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & J070115FReader("tb1_TCD") & " And " & "HCD" & " = " & J070115FReader("tb1_HCD") & " And " & "DIV" & " = " & J070115FReader("tb1_DIV"), "")
                    '収入計
                    Dim nyu1 As Decimal = _common.Round(((sasiki - tosoc) * wkJ0017), 0, enmRoundType.ROUND_DOWN)
                    '率
                    Dim wkJ00h As Decimal = Refer2("基礎率", "率", "年度 = '" & J0011 & "' And 区分コード = 13", "")
                    '収入計（８／１０＋率）
                    Dim nyuhi As Decimal = _common.Round((nyu1 * 8 / 10), 0, enmRoundType.ROUND_DOWN) + _common.Round((nyu1 * wkJ00h), 0, enmRoundType.ROUND_DOWN)
                    '収入計（実支出-投薬_調剤）
                    Dim nyuj As Decimal = _common.Round(If((sasiki - tosoc) = 0, 0, _common.Round(((_common.Round(((sasiki - tosoc) * 8 / 10), 0, enmRoundType.ROUND_DOWN) + sijs) / (sasiki - tosoc)), 8, enmRoundType.ROUND_OFF) * nyu1), 0, enmRoundType.ROUND_DOWN)
                    '見込み額
                    Dim Jyukyu As Decimal = _common.Round(sirr * wkJ0017, 0, enmRoundType.ROUND_DOWN)
                    ' DIV is compared as text: "01"–"09" uses nyuhi, "10"–"18" uses nyuj, and
                    ' anything else uses Jyukyu. Example: J0011=1000, J0014=200, count 3 gives
                    ' nyu1=2400; with rate 0.1, nyuhi=1920+240=2160; with J0016=40,
                    ' nyuj=round((640+40)/800)=0.85×2400=2040; with J0012=500, Jyukyu=1500.
                    Dim wkJ0019 As Decimal = If(J070115FReader("tb1_DIV") >= "01" And J070115FReader("tb1_DIV") <= "09", nyuhi, If(J070115FReader("tb1_DIV") >= "10" And J070115FReader("tb1_DIV") <= "18", nyuj, Jyukyu))

                    'J0017(被保険者数)
                    strUpdate070115F = "UPDATE JISY08KF741 SET "
                    ' Each copied field makes its own Refer call with the same key, and single
                    ' quotes are doubled so the value stays inside the SQL literal.
                    strUpdate070115F = strUpdate070115F & " J0001 =  '" & Replace(Refer("JISY08F41", "J0001", "NENDO = '" & J070115FReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & J070115FReader("tb1_TCD") & " And " & "HCD" & " = " & J070115FReader("tb1_HCD") & " And " & "DIV" & " = " & J070115FReader("tb1_DIV"), ""), "'", "''") & "'"
                    strUpdate070115F = strUpdate070115F & ",J0002 =  '" & Replace(Refer("JISY08F41", "J0002", "NENDO = '" & J070115FReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & J070115FReader("tb1_TCD") & " And " & "HCD" & " = " & J070115FReader("tb1_HCD") & " And " & "DIV" & " = " & J070115FReader("tb1_DIV"), ""), "'", "''") & "'"
                    strUpdate070115F = strUpdate070115F & ",J0003 =  '" & Replace(Refer("JISY08F41", "J0003", "NENDO = '" & J070115FReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & J070115FReader("tb1_TCD") & " And " & "HCD" & " = " & J070115FReader("tb1_HCD") & " And " & "DIV" & " = " & J070115FReader("tb1_DIV"), ""), "'", "''") & "'"
                    strUpdate070115F = strUpdate070115F & ",J0004 =  '" & Replace(Refer("JISY08F41", "J0004", "NENDO = '" & J070115FReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & J070115FReader("tb1_TCD") & " And " & "HCD" & " = " & J070115FReader("tb1_HCD") & " And " & "DIV" & " = " & J070115FReader("tb1_DIV"), ""), "'", "''") & "'"
                    strUpdate070115F = strUpdate070115F & ",J0010 =  '" & Replace(Refer("JISY08F41", "J0010", "NENDO = '" & J070115FReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & J070115FReader("tb1_TCD") & " And " & "HCD" & " = " & J070115FReader("tb1_HCD") & " And " & "DIV" & " = " & J070115FReader("tb1_DIV"), ""), "'", "''") & "'"
                    ' J0013 is J0011 − J0012 − J0014 − J0015, all taken from the row as it was
                    ' read.
                    strUpdate070115F = strUpdate070115F & ",J0013 =  " & sasiki - sirr - tosoc - tosoijs
                    ' The insured count from JISY08F41 replaces the stored J0017, and J0018 takes
                    ' nyu1, which was derived from that count.
                    strUpdate070115F = strUpdate070115F & ",J0017 =  " & wkJ0017
                    strUpdate070115F = strUpdate070115F & ",J0018 =  " & nyu1
                    strUpdate070115F = strUpdate070115F & ",J0019 =  " & wkJ0019
                    ' PKSEQ ties the update to exactly the row that was read.
                    strUpdate070115F += " where PKSEQ = " & J070115FReader("tb1_PKSEQ") & ";"

                    ' Runs at once for each row on the same database object while the reader is
                    ' still open.
                    _database.ExecuteSql(strUpdate070115F)

                Loop
            End If
            recordexist = True
        Catch ex As Exception
            ' The original exception is kept as the inner exception, and its message is prefixed
            ' with the method name.
            Throw New Exception("J070415F更1 " & ex.Message, ex)
        Finally
            ' Runs on both success and failure, so the reader is released even when an update
            ' throws.
            If J070115FReader IsNot Nothing Then
                J070115FReader.Dispose()
            End If
        End Try

        Return recordexist
    End Function

#End Region

End Class
