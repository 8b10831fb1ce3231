' Moves per-insurer figures from JISY08F221 into the DIV 00 rows of JISY07001, using the work
' table JISY07WK in between. J06001更21 empties JISY07WK and refills it with one row for each
' qualifying source row with DIV 1 to 30. J06001更13 then reads those work rows, joined to the
' matching DIV 00 row of JISY07001, and writes each one into the column set whose two-digit suffix
' equals the work row's DIV. J06001更13 sees only what J06001更21 last wrote, so the fill must run
' first, for the same FiscalYear, PrefectureNumber and gikbn1. Both methods build their SQL by
' string concatenation and rethrow errors with their own name as a prefix.
Imports System.Data.Odbc
Imports BRINOVAN.Const
Imports BRINOVAN.Funcs

Partial Public Class ClsKousinJ

    '20090521
    '----------------------------------------------------------------------
    '   更新前 データ検索（振替データ）
    '---------------------------------------------------------------------
    Function J06001更13(gikbn1 As Integer) As Boolean

        Dim dr_tg1 As OdbcDataReader = Nothing
        Dim tg1_Sql As String
        Dim Sql As String

        ' Any failure is rethrown, so a caller gets either True or an exception, never False.
        J06001更13 = False

        ' Columns are aliased with tb1_ and tb2_ prefixes so the reader can tell JISY07001 fields
        ' from JISY07WK fields that share names such as DIV.
        tg1_Sql = "select "
        tg1_Sql += " tb1.PKSEQ as tb1_PKSEQ"
        tg1_Sql += ",tb1.NENDO as tb1_NENDO"
        tg1_Sql += ",tb1.TUKI as tb1_TUKI"
        tg1_Sql += ",tb1.TCD as tb1_TCD"
        tg1_Sql += ",tb1.HCD as tb1_HCD"
        tg1_Sql += ",tb1.DIV as tb1_DIV"
        tg1_Sql += ",tb1.CHKKEY as tb1_CHKKEY"
        tg1_Sql += ",tb1.J100101 as tb1_J100101"
        tg1_Sql += ",tb1.J100102 as tb1_J100102"
        tg1_Sql += ",tb1.J100103 as tb1_J100103"
        tg1_Sql += ",tb1.J100104 as tb1_J100104"
        tg1_Sql += ",tb1.J100105 as tb1_J100105"
        tg1_Sql += ",tb1.J100106 as tb1_J100106"
        tg1_Sql += ",tb1.J100107 as tb1_J100107"
        tg1_Sql += ",tb1.J100108 as tb1_J100108"
        tg1_Sql += ",tb1.J100109 as tb1_J100109"
        tg1_Sql += ",tb1.J100110 as tb1_J100110"
        tg1_Sql += ",tb1.J100111 as tb1_J100111"
        tg1_Sql += ",tb1.J100112 as tb1_J100112"
        tg1_Sql += ",tb1.J100113 as tb1_J100113"
        tg1_Sql += ",tb1.J100114 as tb1_J100114"
        tg1_Sql += ",tb1.J100115 as tb1_J100115"
        tg1_Sql += ",tb1.J100201 as tb1_J100201"
        tg1_Sql += ",tb1.J100202 as tb1_J100202"
        tg1_Sql += ",tb1.J100203 as tb1_J100203"
        tg1_Sql += ",tb1.J100204 as tb1_J100204"
        tg1_Sql += ",tb1.J100205 as tb1_J100205"
        tg1_Sql += ",tb1.J100206 as tb1_J100206"
        tg1_Sql += ",tb1.J100207 as tb1_J100207"
        tg1_Sql += ",tb1.J100208 as tb1_J100208"
        tg1_Sql += ",tb1.J100209 as tb1_J100209"
        tg1_Sql += ",tb1.J100210 as tb1_J100210"
        tg1_Sql += ",tb1.J100211 as tb1_J100211"
        tg1_Sql += ",tb1.J100212 as tb1_J100212"
        tg1_Sql += ",tb1.J100213 as tb1_J100213"
        tg1_Sql += ",tb1.J100214 as tb1_J100214"
        tg1_Sql += ",tb1.J100215 as tb1_J100215"
        tg1_Sql += ",tb1.J100301 as tb1_J100301"
        tg1_Sql += ",tb1.J100302 as tb1_J100302"
        tg1_Sql += ",tb1.J100303 as tb1_J100303"
        tg1_Sql += ",tb1.J100304 as tb1_J100304"
        tg1_Sql += ",tb1.J100305 as tb1_J100305"
        tg1_Sql += ",tb1.J100306 as tb1_J100306"
        tg1_Sql += ",tb1.J100307 as tb1_J100307"
        tg1_Sql += ",tb1.J100308 as tb1_J100308"
        tg1_Sql += ",tb1.J100309 as tb1_J100309"
        tg1_Sql += ",tb1.J100310 as tb1_J100310"
        tg1_Sql += ",tb1.J100311 as tb1_J100311"
        tg1_Sql += ",tb1.J100312 as tb1_J100312"
        tg1_Sql += ",tb1.J100313 as tb1_J100313"
        tg1_Sql += ",tb1.J100314 as tb1_J100314"
        tg1_Sql += ",tb1.J100315 as tb1_J100315"
        tg1_Sql += ",tb1.J100401 as tb1_J100401"
        tg1_Sql += ",tb1.J100402 as tb1_J100402"
        tg1_Sql += ",tb1.J100403 as tb1_J100403"
        tg1_Sql += ",tb1.J100404 as tb1_J100404"
        tg1_Sql += ",tb1.J100405 as tb1_J100405"
        tg1_Sql += ",tb1.J100406 as tb1_J100406"
        tg1_Sql += ",tb1.J100407 as tb1_J100407"
        tg1_Sql += ",tb1.J100408 as tb1_J100408"
        tg1_Sql += ",tb1.J100409 as tb1_J100409"
        tg1_Sql += ",tb1.J100410 as tb1_J100410"
        tg1_Sql += ",tb1.J100411 as tb1_J100411"
        tg1_Sql += ",tb1.J100412 as tb1_J100412"
        tg1_Sql += ",tb1.J100413 as tb1_J100413"
        tg1_Sql += ",tb1.J100414 as tb1_J100414"
        tg1_Sql += ",tb1.J100415 as tb1_J100415"
        tg1_Sql += ",tb1.J104001 as tb1_J104001"
        tg1_Sql += ",tb1.J104002 as tb1_J104002"
        tg1_Sql += ",tb1.J104003 as tb1_J104003"
        tg1_Sql += ",tb1.J104004 as tb1_J104004"
        tg1_Sql += ",tb1.J104005 as tb1_J104005"
        tg1_Sql += ",tb1.J104006 as tb1_J104006"
        tg1_Sql += ",tb1.J104007 as tb1_J104007"
        tg1_Sql += ",tb1.J104008 as tb1_J104008"
        tg1_Sql += ",tb1.J104009 as tb1_J104009"
        tg1_Sql += ",tb1.J104010 as tb1_J104010"
        tg1_Sql += ",tb1.J104011 as tb1_J104011"
        tg1_Sql += ",tb1.J104012 as tb1_J104012"
        tg1_Sql += ",tb1.J104013 as tb1_J104013"
        tg1_Sql += ",tb1.J104014 as tb1_J104014"
        tg1_Sql += ",tb1.J104015 as tb1_J104015"
        tg1_Sql += ",tb1.J104101 as tb1_J104101"
        tg1_Sql += ",tb1.J104102 as tb1_J104102"
        tg1_Sql += ",tb1.J104103 as tb1_J104103"
        tg1_Sql += ",tb1.J104104 as tb1_J104104"
        tg1_Sql += ",tb1.J104105 as tb1_J104105"
        tg1_Sql += ",tb1.J104106 as tb1_J104106"
        tg1_Sql += ",tb1.J104107 as tb1_J104107"
        tg1_Sql += ",tb1.J104108 as tb1_J104108"
        tg1_Sql += ",tb1.J104109 as tb1_J104109"
        tg1_Sql += ",tb1.J104110 as tb1_J104110"
        tg1_Sql += ",tb1.J104111 as tb1_J104111"
        tg1_Sql += ",tb1.J104112 as tb1_J104112"
        tg1_Sql += ",tb1.J104113 as tb1_J104113"
        tg1_Sql += ",tb1.J104114 as tb1_J104114"
        tg1_Sql += ",tb1.J104115 as tb1_J104115"
        tg1_Sql += ",tb1.J104201 as tb1_J104201"
        tg1_Sql += ",tb1.J104202 as tb1_J104202"
        tg1_Sql += ",tb1.J104203 as tb1_J104203"
        tg1_Sql += ",tb1.J104204 as tb1_J104204"
        tg1_Sql += ",tb1.J104205 as tb1_J104205"
        tg1_Sql += ",tb1.J104206 as tb1_J104206"
        tg1_Sql += ",tb1.J104207 as tb1_J104207"
        tg1_Sql += ",tb1.J104208 as tb1_J104208"
        tg1_Sql += ",tb1.J104209 as tb1_J104209"
        tg1_Sql += ",tb1.J104210 as tb1_J104210"
        tg1_Sql += ",tb1.J104211 as tb1_J104211"
        tg1_Sql += ",tb1.J104212 as tb1_J104212"
        tg1_Sql += ",tb1.J104213 as tb1_J104213"
        tg1_Sql += ",tb1.J104214 as tb1_J104214"
        tg1_Sql += ",tb1.J104215 as tb1_J104215"
        tg1_Sql += ",tb1.J104401 as tb1_J104401"
        tg1_Sql += ",tb1.J104402 as tb1_J104402"
        tg1_Sql += ",tb1.J104403 as tb1_J104403"
        tg1_Sql += ",tb1.J104404 as tb1_J104404"
        tg1_Sql += ",tb1.J104405 as tb1_J104405"
        tg1_Sql += ",tb1.J104406 as tb1_J104406"
        tg1_Sql += ",tb1.J104407 as tb1_J104407"
        tg1_Sql += ",tb1.J104408 as tb1_J104408"
        tg1_Sql += ",tb1.J104409 as tb1_J104409"
        tg1_Sql += ",tb1.J104410 as tb1_J104410"
        tg1_Sql += ",tb1.J104411 as tb1_J104411"
        tg1_Sql += ",tb1.J104412 as tb1_J104412"
        tg1_Sql += ",tb1.J104413 as tb1_J104413"
        tg1_Sql += ",tb1.J104414 as tb1_J104414"
        tg1_Sql += ",tb1.J104415 as tb1_J104415"
        tg1_Sql += ",tb1.J104501 as tb1_J104501"
        tg1_Sql += ",tb1.J104502 as tb1_J104502"
        tg1_Sql += ",tb1.J104503 as tb1_J104503"
        tg1_Sql += ",tb1.J104504 as tb1_J104504"
        tg1_Sql += ",tb1.J104505 as tb1_J104505"
        tg1_Sql += ",tb1.J104506 as tb1_J104506"
        tg1_Sql += ",tb1.J104507 as tb1_J104507"
        tg1_Sql += ",tb1.J104508 as tb1_J104508"
        tg1_Sql += ",tb1.J104509 as tb1_J104509"
        tg1_Sql += ",tb1.J104510 as tb1_J104510"
        tg1_Sql += ",tb1.J104511 as tb1_J104511"
        tg1_Sql += ",tb1.J104512 as tb1_J104512"
        tg1_Sql += ",tb1.J104513 as tb1_J104513"
        tg1_Sql += ",tb1.J104514 as tb1_J104514"
        tg1_Sql += ",tb1.J104515 as tb1_J104515"
        tg1_Sql += ",tb1.J104701 as tb1_J104701"
        tg1_Sql += ",tb1.J104702 as tb1_J104702"
        tg1_Sql += ",tb1.J104703 as tb1_J104703"
        tg1_Sql += ",tb1.J104704 as tb1_J104704"
        tg1_Sql += ",tb1.J104705 as tb1_J104705"
        tg1_Sql += ",tb1.J104706 as tb1_J104706"
        tg1_Sql += ",tb1.J104707 as tb1_J104707"
        tg1_Sql += ",tb1.J104708 as tb1_J104708"
        tg1_Sql += ",tb1.J104709 as tb1_J104709"
        tg1_Sql += ",tb1.J104710 as tb1_J104710"
        tg1_Sql += ",tb1.J104711 as tb1_J104711"
        tg1_Sql += ",tb1.J104712 as tb1_J104712"
        tg1_Sql += ",tb1.J104713 as tb1_J104713"
        tg1_Sql += ",tb1.J104714 as tb1_J104714"
        tg1_Sql += ",tb1.J104715 as tb1_J104715"
        tg1_Sql += ",tb1.J104801 as tb1_J104801"
        tg1_Sql += ",tb1.J104802 as tb1_J104802"
        tg1_Sql += ",tb1.J104803 as tb1_J104803"
        tg1_Sql += ",tb1.J104804 as tb1_J104804"
        tg1_Sql += ",tb1.J104805 as tb1_J104805"
        tg1_Sql += ",tb1.J104806 as tb1_J104806"
        tg1_Sql += ",tb1.J104807 as tb1_J104807"
        tg1_Sql += ",tb1.J104808 as tb1_J104808"
        tg1_Sql += ",tb1.J104809 as tb1_J104809"
        tg1_Sql += ",tb1.J104810 as tb1_J104810"
        tg1_Sql += ",tb1.J104811 as tb1_J104811"
        tg1_Sql += ",tb1.J104812 as tb1_J104812"
        tg1_Sql += ",tb1.J104813 as tb1_J104813"
        tg1_Sql += ",tb1.J104814 as tb1_J104814"
        tg1_Sql += ",tb1.J104815 as tb1_J104815"
        ' The tb2 fields feed the UPDATE: DIV picks the target suffix and the J00xx values become
        ' the new contents.
        tg1_Sql += ",tb2.DIV as tb2_DIV"
        tg1_Sql += ",tb2.J0001 as tb2_J0001"
        tg1_Sql += ",tb2.J0002 as tb2_J0002"
        tg1_Sql += ",tb2.J0003 as tb2_J0003"
        tg1_Sql += ",tb2.J0004 as tb2_J0004"
        tg1_Sql += ",tb2.J0040 as tb2_J0040"
        tg1_Sql += ",tb2.J0041 as tb2_J0041"
        tg1_Sql += ",tb2.J0044 as tb2_J0044"
        tg1_Sql += " from JISY07001 as tb1"
        ' Each DIV 00 row of JISY07001 pairs with every JISY07WK row of the same NENDO, TCD and
        ' HCD, so one target row can get several UPDATEs, one per work-row DIV.
        tg1_Sql += " inner join JISY07WK as tb2 on tb1.NENDO =  tb2.NENDO and tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD"
        ' gikbn1 is pasted in as a literal, so the SQL compares it with 0 and 1 itself. With 0,
        ' only InsurerNumber qualifies. With 1, every insurer in the prefecture whose 保険者マスタ SEL
        ' is 1 qualifies. Any other value matches neither branch, so no rows come back and nothing
        ' is changed. An insurer with no master row gives a null subquery result, which never
        ' equals 1. tb2.DIV <= 15 keeps the suffix within slots 01 to 15, so work rows with DIV 16
        ' to 30 are never transferred.
        tg1_Sql += "  where tb1.NENDO =  '" & FiscalYear & "'" &
                    "  and  tb1.TCD =  " & PrefectureNumber.ToString() &
                    "  and  ((tb1.HCD =  " & InsurerNumber.ToString() & "  and   " & gikbn1.ToString() & " = 0) " & ' 20130206 半角スペース追加 Case.031
                    "or ( (select SEL" & ' 20130206 半角スペース追加 Case.031
                    " from 保険者マスタ" &
                    " where  TCD = tb1.TCD" &
                    "  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString() & "= 1))" &
                    " and  tb1.NENDO = tb2.NENDO" & ' 20130206 半角スペース追加 Case.031
                    "  and  tb1.TCD = tb2.TCD" &
                    "  and  tb1.HCD = tb2.HCD" &
                    "  and  tb1.DIV = 00" &
                    "  and  tb2.DIV <= 15" ' 20130206 半角スペース追加 Case.031

        Try
            dr_tg1 = _database.ExecuteSql2(tg1_Sql)
            ' With no matching rows, no UPDATE is issued and the method still reports success.
            If dr_tg1.HasRows Then
                Do While dr_tg1.Read()
                    Dim Where分 As Integer
                    ' The work row's DIV becomes the column suffix through ToString("d2"); for
                    ' example, DIV 7 gives "07", so J0001 lands in J100107 and J0041 in J104107.
                    Where分 = dr_tg1("tb2_DIV")
                    Sql = "UPDATE JISY07001 SET "
                    ' Text fields go through SqlText inside single quotes; J0040 in the work table
                    ' holds the source J0010 value that J06001更21 copied.
                    Sql += " J1001" & Where分.ToString("d2") & "='" + SqlText(dr_tg1("tb2_J0001")) + "'"
                    Sql += ",J1002" & Where分.ToString("d2") & "='" + SqlText(dr_tg1("tb2_J0002")) + "'"
                    Sql += ",J1003" & Where分.ToString("d2") & "='" + SqlText(dr_tg1("tb2_J0003")) + "'"
                    Sql += ",J1004" & Where分.ToString("d2") & "='" + SqlText(dr_tg1("tb2_J0004")) + "'"
                    Sql += ",J1040" & Where分.ToString("d2") & "='" + SqlText(dr_tg1("tb2_J0040")) + "'"
                    ' J0041 and J0044 are written unquoted, as numbers, exactly as the reader
                    ' returns them.
                    Sql += ",J1041" & Where分.ToString("d2") & "=" & dr_tg1("tb2_J0041")
                    Sql += ",J1044" & Where分.ToString("d2") & "=" & dr_tg1("tb2_J0044")
                    ' J1045 is J0041 × J0044 passed through _common.Round with zero decimals and
                    ' ROUND_DOWN, then formatted with a pattern that prints digits with no group
                    ' separators and at least one digit. For example, 12 × 250.9 = 3010.8 is
                    ' written as 3010. The work table's own J0045 is not used, since J06001更21
                    ' stores 0 there.
                    Sql += ",J1045" & Where分.ToString("d2") & "=" & String.Format("{0:###########0}", _common.Round(dr_tg1("tb2_J0041") * dr_tg1("tb2_J0044"), 0, enmRoundType.ROUND_DOWN)) '--- 18.04 ADD
                    ' The UPDATE targets the PKSEQ read from tb1, so it hits the row found by the
                    ' join instead of matching again on NENDO, TCD and HCD.
                    Sql += " where PKSEQ = " & dr_tg1("tb1_PKSEQ") & ";" '--- 18.06 Upd tb1_J100615 →tb1_PKSEQ

                    ' Each UPDATE runs at once while the reader is still open, one statement per
                    ' work row.
                    _database.ExecuteSql(Sql)
                Loop
            End If

            ' Reached only when every UPDATE ran without throwing.
            J06001更13 = True

        Catch ex As Exception
            ' The caught exception is kept as the inner exception, and its message is prefixed
            ' with the method name so the failing step can be found.
            Throw New Exception("J06001更13 " & ex.Message, ex)
        Finally
            ' The reader is disposed even when the query or an UPDATE fails; it stays Nothing if
            ' ExecuteSql2 itself threw.
            If dr_tg1 IsNot Nothing Then
                dr_tg1.Dispose()
            End If
        End Try

    End Function

    ''' <summary>
    ''' Rebuilds JISY07WK from JISY08F221 for the selected insurers. Each qualifying row becomes one
    ''' work row whose J0041 adds its own J0011 − J0014 to the same difference from its DIV+30
    ''' companion row.
    ''' </summary>
    Function J06001更21(gikbn1 As Integer) As Boolean

        Dim dr_tg1 As OdbcDataReader = Nothing
        Dim tg1_Sql As String
        Dim Sql As String

        ' As in J06001更13, callers get True or an exception, never False.
        J06001更21 = False

        '削除

        _database.ExecuteSql("Delete From JISY07WK")

        ' JISY07WK was emptied just above, outside the Try, so old rows never mix with this run's
        ' rows, and a failed delete reaches the caller without the method-name prefix.
        tg1_Sql = "select "
        tg1_Sql += " tb1.NENDO as tb1_NENDO"
        tg1_Sql += ",tb1.TUKI as tb1_TUKI"
        tg1_Sql += ",tb1.TCD as tb1_TCD"
        tg1_Sql += ",tb1.HCD as tb1_HCD"
        tg1_Sql += ",tb1.DIV as tb1_DIV"
        tg1_Sql += ",tb1.CHKKEY as tb1_CHKKEY"
        tg1_Sql += ",tb1.J0001 as tb1_J0001"
        tg1_Sql += ",tb1.J0002 as tb1_J0002"
        tg1_Sql += ",tb1.J0003 as tb1_J0003"
        tg1_Sql += ",tb1.J0004 as tb1_J0004"
        tg1_Sql += ",tb1.J0010 as tb1_J0010"
        tg1_Sql += ",tb1.J0011 as tb1_J0011"
        tg1_Sql += ",tb1.J0014 as tb1_J0014"
        tg1_Sql += ",tb1.J0017 as tb1_J0017"
        tg1_Sql += " from JISY08F221 as tb1"

        ' Insurer selection through gikbn1 works as in J06001更13. Beyond that, a row qualifies
        ' only if J0010 is not empty, HCD is 1 to 299, DIV is 1 to 30, and either its own J0011 or
        ' the J0011 of the same insurer's row at DIV+30 is nonzero. For example, DIV 5 with J0011
        ' = 0 still qualifies when the DIV 35 row has J0011 = 250. With no DIV+30 row the subquery
        ' is null, so the row then needs its own nonzero J0011.
        tg1_Sql += "  where tb1.NENDO =  '" & FiscalYear & "'" &
                    "  and  tb1.TCD =  " & PrefectureNumber.ToString() &
                    "  and  ((tb1.HCD =  " & InsurerNumber.ToString() & "  and   " & gikbn1.ToString() & " = 0) " & ' 20130206 半角スペース追加 Case.031
                    "or ( (select SEL" & ' 20130206 半角スペース追加 Case.031
                    " from 保険者マスタ" &
                    " where  TCD = tb1.TCD" &
                    "  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString() & "= 1))" &
                    "  and  tb1.J0010<>''" & ' 20130206 半角スペース追加 Case.031
                    "  and  tb1.HCD between 001 and 299" &
                    "  and  tb1.DIV between 01 and 30" & ' 20130206 半角スペース追加 Case.031
                    "  and  (tb1.J0011<>0" &
                    "  or  ( (select J0011" &
                    " from JISY08F221" &
                    " where  NENDO = tb1.NENDO" &
                    "  and  TCD = tb1.TCD" &
                    "  and  HCD = tb1.HCD" &
                    "  and  DIV = tb1.DIV+30) <>0)) " ' 20130206 半角スペース追加 Case.031

        Try
            dr_tg1 = _database.ExecuteSql2(tg1_Sql)
            If dr_tg1.HasRows Then
                Do While dr_tg1.Read()
                    ' NENDO, TCD, HCD and DIV are kept so that J06001更13 can join back on them and
                    ' use DIV as the column suffix.
                    Sql = "insert into JISY07WK("
                    Sql += "  NENDO"
                    Sql += " ,TUKI"
                    Sql += " ,TCD"
                    Sql += " ,HCD"
                    Sql += " ,DIV"
                    Sql += " ,CHKKEY"
                    Sql += " ,J0001"
                    Sql += " ,J0002"
                    Sql += " ,J0003"
                    Sql += " ,J0004"
                    Sql += " ,J0040"
                    Sql += " ,J0041"
                    Sql += " ,J0042"
                    Sql += " ,J0044"
                    Sql += " ,J0045"
                    Sql += ")"
                    Sql += " values("
                    Sql += " '" + SqlText(dr_tg1("tb1_NENDO")) + "'"                            'NENDO
                    ' A null TUKI is written as SQL null; any other value is quoted after SqlText.
                    Sql += "," + IIf(IsDBNull(dr_tg1("tb1_TUKI")), "null", "'" & SqlText(dr_tg1("tb1_TUKI")) & "'") 'TUKI
                    ' TCD, HCD and DIV are written unquoted, as numbers.
                    Sql += "," & dr_tg1("tb1_TCD").ToString()                          'TCD
                    Sql += "," & dr_tg1("tb1_HCD").ToString()                          'HCD
                    Sql += "," & dr_tg1("tb1_DIV").ToString()                          'DIV
                    Sql += ",'" + SqlText(dr_tg1("tb1_CHKKEY")) + "'"                           'CHKKEY
                    Sql += ",'" + SqlText(dr_tg1("tb1_J0001")) + "'"                            'J0001
                    Sql += ",'" + SqlText(dr_tg1("tb1_J0002")) + "'"                            'J0002
                    Sql += ",'" + SqlText(dr_tg1("tb1_J0003")) + "'"                            'J0003
                    Sql += ",'" + SqlText(dr_tg1("tb1_J0004")) + "'"                            'J0004
                    ' Source J0010 is stored in J0040, the field that J06001更13 copies into
                    ' J1040xx.
                    Sql += ",'" + SqlText(dr_tg1("tb1_J0010")) + "'"                            'J0040
                    ' J0041 is this row's J0011 − J0014 plus the same difference, read through
                    ' Refer2, from the row whose DIV is 30 higher. The + 30 binds before &, so DIV
                    ' 5 builds the condition DIV = 35. For example, 100 − 20 at DIV 5 plus 50 − 10
                    ' at DIV 35 gives 120.
                    Sql += "," & (dr_tg1("tb1_J0011") - dr_tg1("tb1_J0014") + Refer2("JISY08F221", "J0011-J0014", "NENDO = '" & SqlText(dr_tg1("tb1_NENDO")) & "'" & " And " & "TCD" & " = " & dr_tg1("tb1_TCD") & " And " & "HCD" & " = " & dr_tg1("tb1_HCD") & " And " & "DIV" & " = " & dr_tg1("tb1_DIV") + 30, "")).ToString()   'J0041
                    ' J0042 here and J0045 two lines below are stored as 0; J06001更13 reads
                    ' neither and computes J1045 itself.
                    Sql += ",0"                                                       ' J0042

                    ' Source J0017 becomes J0044, the multiplier that J06001更13 applies to J0041
                    ' when it fills J1045.
                    Sql += "," & dr_tg1("tb1_J0017").ToString()                       'j0044
                    Sql += ",0"
                    Sql += ");"

                    ' Inserts run one at a time while the reader stays open.
                    _database.ExecuteSql(Sql)

                Loop
            End If

            ' Reached only once every qualifying row has been inserted.
            J06001更21 = True

        Catch ex As Exception
            ' Wrapped like the errors of J06001更13, with the caught exception kept as the inner
            ' one.
            Throw New Exception("J06001更21 " & ex.Message, ex)
        Finally
            ' Disposes the reader on every path out of the Try, whether it ends normally or by an
            ' exception.
            If dr_tg1 IsNot Nothing Then
                dr_tg1.Dispose()
            End If
        End Try

    End Function

End Class
