' Builds a list of application and contact items for each insurer in two steps that share the work
' table HENY08WK. H0701更21 empties the table and refills it from HENY09F21. H0701更22 joins the
' table back to HENY08011 and copies each work row into the set of columns whose two-digit suffix
' matches the row's DIV. H0701更22 only finds rows that H0701更21 left behind, so the two must run
' in that order against the same database. Both pick insurers the same way from gikbn1,
' FiscalYear, PrefectureNumber and InsurerNumber, and both send one statement per reader row
' through _database.
Option Explicit On
Imports System.Data.Odbc

Partial Public Class ClsKousinH

    '*******************************************************************************
    '処理名:  保健申込、申込担当者等リスト作成（ＸＭＬに残らない項目のため、パフォーマンス対策ロジックとは別に作成）
    '*******************************************************************************
    Public Function H0701更21(ByVal gikbn1 As Integer) As Boolean

        ' Starts as Nothing so the Finally block can tell whether ExecuteSql2 ever returned a
        ' reader to dispose.
        Dim Rs1 As OdbcDataReader = Nothing
        Dim sql As String

        ' fg is only ever set to True before returning, so a failure reaches the caller as an
        ' exception and never as False.
        Dim fg As Boolean = False

        ' Emptying the work table first means H0701更22 sees only rows from this run. The delete
        ' sits outside the Try, so an error here is not prefixed with the method name.
        _database.ExecuteSql("Delete From HENY08WK")


        'Ｆ２１ → ＷＫ
        sql = "select "
        sql += " tb1.NENDO as tb1_NENDO"
        sql += ",tb1.TUKI as tb1_TUKI"
        sql += ",tb1.TCD as tb1_TCD"
        sql += ",tb1.HCD as tb1_HCD"
        sql += ",tb1.DIV as tb1_DIV"
        sql += ",tb1.CHKKEY as tb1_CHKKEY"
        sql += ",tb1.H0001 as tb1_H0001"
        sql += ",tb1.H0002 as tb1_H0002"
        sql += ",tb1.H0003 as tb1_H0003"
        sql += ",tb1.H0004 as tb1_H0004"
        sql += ",tb1.H0010 as tb1_H0010"
        sql += ",tb1.H0011 as tb1_H0011"
        sql += ",tb1.H0014 as tb1_H0014"
        sql += ",tb1.H0017 as tb1_H0017"
        ' Besides the insurer choice, a row is kept only if H0010 is non-empty, HCD is 300 to 887
        ' and DIV is 01 to 30. It must also have a non-zero H0011 of its own, or the row with the
        ' same NENDO, TCD and HCD and DIV 30 higher must have a non-zero H0011. For example, DIV 5
        ' passes when its own H0011 is 0 but the DIV 35 row's H0011 is 2.
        sql += " from HENY09F21 as tb1"
        ' gikbn1 is pasted in as a literal, so only one branch can be true. With 0 the clause
        ' becomes "HCD = InsurerNumber and 0 = 0", which keeps the single insurer. With 1 it keeps
        ' every insurer whose 保険者マスタ row has SEL = 1. Any other value matches neither branch and
        ' yields no rows.
        sql += "  where tb1.NENDO =  '" & FiscalYear & "'" _
            & " " & " and " & " tb1.TCD" & " =  " & PrefectureNumber.ToString & "" _
            & " " & " and " & " ((" & "tb1.HCD" & " =  " & InsurerNumber.ToString & "" _
            & " " & " and " & "  " & gikbn1.ToString & " = 0)" _
            & " or " & "(" & " (select SEL from 保険者マスタ where  TCD = tb1.TCD" _
            & " " & " and " & " HCD" & " = tb1.HCD" _
            & ")" & "  = 1" _
            & " " & " and " & "  " & gikbn1.ToString & "= 1" & "))" _
            & " " & " and " & " tb1.H0010" & "<>''" _
            & " " & " and " & " tb1.HCD" & " between 300" _
            & " and" & " 887" _
            & " " & " and " & " tb1.DIV" & " between 01" _
            & " and" & " 30" _
            & " " & " and " & " (" & "tb1.H0011" & "<>0" _
            & " or " & "(" & " (select H0011 from HENY09F21 where  NENDO = tb1.NENDO" _
            & " " & " and " & " TCD" & " = tb1.TCD" _
            & " " & " and " & " HCD" & " = tb1.HCD" _
            & " " & " and " & " DIV" & " = tb1.DIV+30" _
            & ")" & " <>0" _
            & "))" & " "

        Try

            Rs1 = _database.ExecuteSql2(sql)

            ' With no matching rows, nothing is inserted and the method still returns True,
            ' leaving the work table empty.
            If Rs1.HasRows Then

                While Rs1.Read

                    Dim wsql As String

                    '--- INSERT HENY08WK
                    wsql = "insert into HENY08WK("
                    wsql += "  NENDO"
                    wsql += " ,TUKI"
                    wsql += " ,TCD"
                    wsql += " ,HCD"
                    wsql += " ,DIV"
                    wsql += " ,GYO"
                    wsql += " ,CHKKEY"
                    wsql += " ,H0001"
                    wsql += " ,H0002"
                    wsql += " ,H0003"
                    wsql += " ,H0004"
                    wsql += " ,H0040"
                    wsql += " ,H0042"
                    wsql += " ,H0043"
                    wsql += " ,H0044"
                    wsql += " ,H0045"
                    wsql += " ,H0047"
                    wsql += " ,H0048"
                    wsql += ")"
                    wsql += " values("
                    ' NENDO, DIV and the text items are quoted through SqlText, while TCD and HCD
                    ' are written as bare numbers, and TUKI is always inserted as null.
                    wsql += " '" & SqlText(Rs1("tb1_NENDO")) & "'"
                    wsql += "," & "null"
                    wsql += "," & Rs1("tb1_TCD").ToString & ""
                    wsql += "," & Rs1("tb1_HCD").ToString & ""
                    wsql += ",'" & SqlText(Rs1("tb1_DIV")) & "'"
                    ' DIV is stored twice, so GYO starts equal to DIV; H0701更22 later copies GYO
                    ' into the HGYO2 column with the matching suffix.
                    wsql += ",'" & SqlText(Rs1("tb1_DIV")) & "'"
                    wsql += ",'" & SqlText(Rs1("tb1_CHKKEY")) & "'"
                    wsql += ",'" & SqlText(Rs1("tb1_H0001")) & "'"
                    wsql += ",'" & SqlText(Rs1("tb1_H0002")) & "'"
                    wsql += ",'" & SqlText(Rs1("tb1_H0003")) & "'"
                    wsql += ",'" & SqlText(Rs1("tb1_H0004")) & "'"
                    ' H0010 lands in H0040; the where clause already guarantees it is non-empty.
                    wsql += ",'" & SqlText(Rs1("tb1_H0010")) & "'"
                    ' H0042 is this row's H0011 minus H0014, plus whatever Refer2 gives for
                    ' H0011-H0014 on the row with the same NENDO, TCD and HCD and DIV + 30.
                    ' Because & binds more loosely than + and -, the sum is computed before it is
                    ' appended. Likewise DIV + 30 is added as a number, so DIV 5 gives "DIV = 35".
                    ' For example, H0011 8, H0014 3 and a Refer2 result of 4 give 9.
                    wsql += "," & Rs1("tb1_H0011") - Rs1("tb1_H0014") + Refer2("HENY09F21", "H0011-H0014", "NENDO = '" & SqlText(Rs1("tb1_NENDO")) & "'" & " And " & "TCD" & " = " & Rs1("tb1_TCD") & " And " & "HCD" & " = " & Rs1("tb1_HCD") & " And " & "DIV" & " = " & Rs1("tb1_DIV") + 30, "") + 0
                    ' H0043, H0044 and H0045 start at zero, as does H0048 below.
                    wsql += ",0"
                    wsql += ",0"
                    wsql += ",0"
                    ' Adding 0 turns H0017 into a number before it is written, quoted, into H0047.
                    wsql += ",'" & Rs1("tb1_H0017") + 0 & "'"
                    wsql += "," & 0
                    wsql += ");"

                    ' One insert per reader row, so the work table ends with one row for each
                    ' HENY09F21 row that passed the filter.
                    _database.ExecuteSql(wsql)

                End While

            End If

            fg = True

            Return fg

        Catch ex As Exception

            ' Prefixes the method name and keeps the original error as the inner exception.
            Throw New Exception("H0701更21 " & ex.Message, ex)

        Finally

            ' Runs on both success and failure; the Nothing check covers the case where
            ' ExecuteSql2 itself threw.
            If Rs1 IsNot Nothing Then
                Rs1.Dispose()
            End If

        End Try


    End Function

    '*******************************************************************************
    '処理名:  保健申込、申込担当者等リスト作成（ＸＭＬに残らない項目のため、パフォーマンス対策ロジックとは別に作成）
    '*******************************************************************************
    Public Function H0701更22(ByVal gikbn1 As Integer) As Boolean

        Dim Rs1 As OdbcDataReader = Nothing
        Dim sql As String

        Dim fg As Boolean = False

        ' The HENY08011 columns are read so the update below can write the same values back; the
        ' suffix columns are listed only for 01 to 09.
        sql = "select "
        sql += " tb1.PKSEQ as tb1_PKSEQ"
        sql += ",tb1.NENDO as tb1_NENDO"
        sql += ",tb1.TUKI as tb1_TUKI"
        sql += ",tb1.TCD as tb1_TCD"
        sql += ",tb1.HCD as tb1_HCD"
        sql += ",tb1.DIV as tb1_DIV"
        sql += ",tb1.CHKKEY as tb1_CHKKEY"
        sql += ",tb1.H2021 as tb1_H2021"
        sql += ",tb1.H2022 as tb1_H2022"
        sql += ",tb1.H2023 as tb1_H2023"
        sql += ",tb1.H2031 as tb1_H2031"
        sql += ",tb1.H2032 as tb1_H2032"
        sql += ",tb1.H2033 as tb1_H2033"
        sql += ",tb1.H200101 as tb1_H200101"
        sql += ",tb1.H200102 as tb1_H200102"
        sql += ",tb1.H200103 as tb1_H200103"
        sql += ",tb1.H200104 as tb1_H200104"
        sql += ",tb1.H200105 as tb1_H200105"
        sql += ",tb1.H200106 as tb1_H200106"
        sql += ",tb1.H200107 as tb1_H200107"
        sql += ",tb1.H200108 as tb1_H200108"
        sql += ",tb1.H200109 as tb1_H200109"
        sql += ",tb1.H200201 as tb1_H200201"
        sql += ",tb1.H200202 as tb1_H200202"
        sql += ",tb1.H200203 as tb1_H200203"
        sql += ",tb1.H200204 as tb1_H200204"
        sql += ",tb1.H200205 as tb1_H200205"
        sql += ",tb1.H200206 as tb1_H200206"
        sql += ",tb1.H200207 as tb1_H200207"
        sql += ",tb1.H200208 as tb1_H200208"
        sql += ",tb1.H200209 as tb1_H200209"
        sql += ",tb1.H200301 as tb1_H200301"
        sql += ",tb1.H200302 as tb1_H200302"
        sql += ",tb1.H200303 as tb1_H200303"
        sql += ",tb1.H200304 as tb1_H200304"
        sql += ",tb1.H200305 as tb1_H200305"
        sql += ",tb1.H200306 as tb1_H200306"
        sql += ",tb1.H200307 as tb1_H200307"
        sql += ",tb1.H200308 as tb1_H200308"
        sql += ",tb1.H200309 as tb1_H200309"
        sql += ",tb1.H200401 as tb1_H200401"
        sql += ",tb1.H200402 as tb1_H200402"
        sql += ",tb1.H200403 as tb1_H200403"
        sql += ",tb1.H200404 as tb1_H200404"
        sql += ",tb1.H200405 as tb1_H200405"
        sql += ",tb1.H200406 as tb1_H200406"
        sql += ",tb1.H200407 as tb1_H200407"
        sql += ",tb1.H200408 as tb1_H200408"
        sql += ",tb1.H200409 as tb1_H200409"
        sql += ",tb1.H204001 as tb1_H204001"
        sql += ",tb1.H204002 as tb1_H204002"
        sql += ",tb1.H204003 as tb1_H204003"
        sql += ",tb1.H204004 as tb1_H204004"
        sql += ",tb1.H204005 as tb1_H204005"
        sql += ",tb1.H204006 as tb1_H204006"
        sql += ",tb1.H204007 as tb1_H204007"
        sql += ",tb1.H204008 as tb1_H204008"
        sql += ",tb1.H204009 as tb1_H204009"
        sql += ",tb1.HGYO201 as tb1_HGYO201"
        sql += ",tb1.HGYO202 as tb1_HGYO202"
        sql += ",tb1.HGYO203 as tb1_HGYO203"
        sql += ",tb1.HGYO204 as tb1_HGYO204"
        sql += ",tb1.HGYO205 as tb1_HGYO205"
        sql += ",tb1.HGYO206 as tb1_HGYO206"
        sql += ",tb1.HGYO207 as tb1_HGYO207"
        sql += ",tb1.HGYO208 as tb1_HGYO208"
        sql += ",tb1.HGYO209 as tb1_HGYO209"
        sql += ",tb1.H204101 as tb1_H204101"
        sql += ",tb1.H204102 as tb1_H204102"
        sql += ",tb1.H204103 as tb1_H204103"
        sql += ",tb1.H204104 as tb1_H204104"
        sql += ",tb1.H204105 as tb1_H204105"
        sql += ",tb1.H204106 as tb1_H204106"
        sql += ",tb1.H204107 as tb1_H204107"
        sql += ",tb1.H204108 as tb1_H204108"
        sql += ",tb1.H204109 as tb1_H204109"
        sql += ",tb1.H204201 as tb1_H204201"
        sql += ",tb1.H204202 as tb1_H204202"
        sql += ",tb1.H204203 as tb1_H204203"
        sql += ",tb1.H204204 as tb1_H204204"
        sql += ",tb1.H204205 as tb1_H204205"
        sql += ",tb1.H204206 as tb1_H204206"
        sql += ",tb1.H204207 as tb1_H204207"
        sql += ",tb1.H204208 as tb1_H204208"
        sql += ",tb1.H204209 as tb1_H204209"
        sql += ",tb1.H204301 as tb1_H204301"
        sql += ",tb1.H204302 as tb1_H204302"
        sql += ",tb1.H204303 as tb1_H204303"
        sql += ",tb1.H204304 as tb1_H204304"
        sql += ",tb1.H204305 as tb1_H204305"
        sql += ",tb1.H204306 as tb1_H204306"
        sql += ",tb1.H204307 as tb1_H204307"
        sql += ",tb1.H204308 as tb1_H204308"
        sql += ",tb1.H204309 as tb1_H204309"
        sql += ",tb1.H204601 as tb1_H204601"
        sql += ",tb1.H204602 as tb1_H204602"
        sql += ",tb1.H204603 as tb1_H204603"
        sql += ",tb1.H204604 as tb1_H204604"
        sql += ",tb1.H204605 as tb1_H204605"
        sql += ",tb1.H204606 as tb1_H204606"
        sql += ",tb1.H204607 as tb1_H204607"
        sql += ",tb1.H204608 as tb1_H204608"
        sql += ",tb1.H204609 as tb1_H204609"
        sql += ",tb1.H204701 as tb1_H204701"
        sql += ",tb1.H204702 as tb1_H204702"
        sql += ",tb1.H204703 as tb1_H204703"
        sql += ",tb1.H204704 as tb1_H204704"
        sql += ",tb1.H204705 as tb1_H204705"
        sql += ",tb1.H204706 as tb1_H204706"
        sql += ",tb1.H204707 as tb1_H204707"
        sql += ",tb1.H204708 as tb1_H204708"
        sql += ",tb1.H204709 as tb1_H204709"
        sql += ",tb1.H2171 as tb1_H2171"
        sql += ",tb1.H2173 as tb1_H2173"
        sql += ",tb1.H2177 as tb1_H2177"
        sql += ",tb1.H2181 as tb1_H2181"
        sql += ",tb1.H2183 as tb1_H2183"
        sql += ",tb1.H2187 as tb1_H2187"
        ' The tb2 columns are the work row values that fill the slot chosen by tb2.DIV.
        sql += ",tb2.DIV as tb2_DIV"
        sql += ",tb2.H0001 as tb2_H0001"
        sql += ",tb2.H0002 as tb2_H0002"
        sql += ",tb2.H0003 as tb2_H0003"
        sql += ",tb2.H0004 as tb2_H0004"
        sql += ",tb2.H0040 as tb2_H0040"
        sql += ",tb2.GYO as tb2_GYO"
        sql += ",tb2.H0042 as tb2_H0042"
        sql += ",tb2.H0047 as tb2_H0047"
        sql += " from HENY08011 as tb1"
        ' The join matches NENDO, TCD and HCD but not DIV. Each HENY08011 row therefore pairs with
        ' every work row of the same insurer, and each pair produces its own update.
        sql += " inner join HENY08WK as tb2 on tb1.NENDO =  " & "tb2.NENDO" _
            & " and " & "tb1.TCD" & " =  " & "tb2.TCD" _
            & " and " & "tb1.HCD" & " =  " & "tb2.HCD"
        ' The insurer choice repeats H0701更21's rule for gikbn1. tb2.DIV <= 9 limits the work rows
        ' to those whose two-digit suffix, 01 to 09, appears among the columns selected above.
        sql += "  where tb1.NENDO =  '" & FiscalYear & "'" _
            & " " & " and " & " tb1.TCD" & " =  " & PrefectureNumber.ToString & "" _
            & " " & " and " & " ((" & "tb1.HCD" & " =  " & InsurerNumber.ToString & "" _
            & " " & " and " & "  " & gikbn1.ToString & " = 0)" _
            & " or " & "(" & " (select SEL from 保険者マスタ where  TCD = tb1.TCD" _
            & " " & " and " & " HCD" & " = tb1.HCD" _
            & ")" & "  = 1" _
            & " " & " and " & "  " & gikbn1.ToString & "= 1" & "))" _
            & " and " & " tb1.NENDO" & " = " & "tb2.NENDO" _
            & " " & " and " & " tb1.TCD" & " = " & "tb2.TCD" _
            & " " & " and " & " tb1.HCD" & " = " & "tb2.HCD" _
            & " " & " and " & " tb2.DIV" & " <= 9"

        Try

            Rs1 = _database.ExecuteSql2(sql)

            If Rs1.HasRows Then

                While Rs1.Read

                    Dim wsql As String

                    ' The update is keyed by PKSEQ. NENDO through H2033, and H2171 through H2187,
                    ' receive the values the select just read, so they stay as they were.
                    wsql = "UPDATE HENY08011 SET "
                    wsql += " NENDO =  '" & SqlText(Rs1("tb1_NENDO")) & "'"
                    wsql += ",TCD =  " & Rs1("tb1_TCD") & ""
                    wsql += ",HCD =  " & Rs1("tb1_HCD") & ""
                    wsql += ",DIV =  " & Rs1("tb1_DIV") & ""
                    wsql += ",CHKKEY =  '" & SqlText(Rs1("tb1_CHKKEY")) & "'"
                    wsql += ",H2021 =  " & Rs1("tb1_H2021") & ""
                    wsql += ",H2022 =  " & Rs1("tb1_H2022") & ""
                    wsql += ",H2023 =  " & Rs1("tb1_H2023") & ""
                    wsql += ",H2031 =  " & Rs1("tb1_H2031") & ""
                    wsql += ",H2032 =  " & Rs1("tb1_H2032") & ""
                    wsql += ",H2033 =  " & Rs1("tb1_H2033") & ""
                    Dim wDiv As Integer
                    ' The work table holds DIV as quoted text, so it is converted here to an
                    ' Integer for formatting.
                    wDiv = Rs1("tb2_DIV")
                    ' "d2" pads to two digits, so DIV 3 targets H200103, H200203 and so on. Each
                    ' update touches only one suffix set, so several work rows of one insurer fill
                    ' different slots of the same PKSEQ row in turn.
                    wsql += ",H2001" & wDiv.ToString("d2") & "=" & "'" & SqlText(Rs1("tb2_H0001")) & "'"
                    wsql += ",H2002" & wDiv.ToString("d2") & "=" & "'" & SqlText(Rs1("tb2_H0002")) & "'"
                    wsql += ",H2003" & wDiv.ToString("d2") & "=" & "'" & SqlText(Rs1("tb2_H0003")) & "'"
                    wsql += ",H2004" & wDiv.ToString("d2") & "=" & "'" & SqlText(Rs1("tb2_H0004")) & "'"
                    wsql += ",H2040" & wDiv.ToString("d2") & "=" & "'" & SqlText(Rs1("tb2_H0040")) & "'"
                    ' GYO, H0042 and H0047 go in unquoted, into HGYO2, H2041 and H2046 with the
                    ' same suffix, while H0040 above went into H2040.
                    wsql += ",HGYO2" & wDiv.ToString("d2") & "=" & "" & Rs1("tb2_GYO") & ""
                    wsql += ",H2041" & wDiv.ToString("d2") & "=" & "" & Rs1("tb2_H0042") & ""
                    wsql += ",H2046" & wDiv.ToString("d2") & "=" & "" & Rs1("tb2_H0047") & ""
                    wsql += ",H2171 =  " & Rs1("tb1_H2171") & ""
                    wsql += ",H2173 =  " & Rs1("tb1_H2173") & ""
                    wsql += ",H2177 =  " & Rs1("tb1_H2177") & ""
                    wsql += ",H2181 =  " & Rs1("tb1_H2181") & ""
                    wsql += ",H2183 =  " & Rs1("tb1_H2183") & ""
                    wsql += ",H2187 =  " & Rs1("tb1_H2187") & ""
                    wsql += " where PKSEQ = " & Rs1("tb1_PKSEQ") & ";"


                    ' One update per joined row, sent while the reader is still being read.
                    _database.ExecuteSql(wsql)

                End While

            End If

            fg = True

            Return fg

        Catch ex As Exception

            ' Same wrapping as in H0701更21, with this method's name as the prefix.
            Throw New Exception("H0701更22 " & ex.Message, ex)

        Finally

            If Rs1 IsNot Nothing Then
                Rs1.Dispose()
            End If

        End Try


    End Function

End Class
