' Copies per-insurer work values from JISY07WK into the matching fiscal-year rows of JISY07031. It
' selects each JISY07031 row whose DIV is 0, joined with every JISY07WK row for the same NENDO,
' TCD and HCD whose DIV is at most 9. For each joined pair it issues one UPDATE against that
' PKSEQ. The column names written are chosen from the work row's DIV. Because one JISY07031 row
' can join several work rows, the same PKSEQ is updated once per work row, and each pass fills a
' different two-digit column group. The query is read through `_database.ExecuteSql2` while each
' UPDATE runs through `_database.ExecuteSql` in the same loop.
Option Explicit On

Imports System.Data.Odbc

Partial Public Class ClsKousinJ

    '****************************************************************************************************
    'VB更新処理　2017/10/03　介護報酬改定処理
    '****************************************************************************************************

    '***********************************************************************************
    'VB更新　J06031更23
    '***********************************************************************************
    Public Function J06031更23(ByVal gikbn1 As Integer) As Boolean

        ' Held outside the Try so the Finally block can dispose whatever reader was opened,
        ' including when a later step throws.
        Dim objReader As OdbcDataReader = Nothing
        Dim flag As Boolean = False
        Dim strSQLa As String = ""

        Dim insSQL As String

        ' Numeric work values are pulled into Decimal locals before being appended. Converting a
        ' DBNull column to Decimal throws, and the Catch block reports that with the method name
        ' prefixed.
        Dim j0041 As Decimal
        Dim j0044 As Decimal
        Dim j0045 As Decimal

    '----- 2013.04a 修正開始 -----
        strSQLa = "select "
        ' Every column is aliased with its table prefix (tb1_ or tb2_), because both tables have
        ' NENDO, TCD, HCD and DIV. The reader lookups below must use these aliases.
        strSQLa &= " tb1.PKSEQ as tb1_PKSEQ"            'レコード連番
        '2008/7/15 ADD------------------------------------------------------------Start
        strSQLa &= ",tb1.NENDO as tb1_NENDO"            '年度
        strSQLa &= ",tb1.TUKI as tb1_TUKI"              '検索月
        strSQLa &= ",tb1.TCD as tb1_TCD"                '市町村コード
        strSQLa &= ",tb1.HCD as tb1_HCD"                '保険者番号
        strSQLa &= ",tb1.DIV as tb1_DIV"                 '集計区分
        strSQLa &= ",tb1.CHKKEY as tb1_CHKKEY"           'レコードキー
        strSQLa &= ",tb1.J200101 as tb1_J200101"
        strSQLa &= ",tb1.J200102 as tb1_J200102"
        strSQLa &= ",tb1.J200103 as tb1_J200103"
        strSQLa &= ",tb1.J200104 as tb1_J200104"
        strSQLa &= ",tb1.J200105 as tb1_J200105"
        strSQLa &= ",tb1.J200106 as tb1_J200106"
        strSQLa &= ",tb1.J200107 as tb1_J200107"
        strSQLa &= ",tb1.J200108 as tb1_J200108"
        strSQLa &= ",tb1.J200109 as tb1_J200109"
        strSQLa &= ",tb1.J200201 as tb1_J200201"
        strSQLa &= ",tb1.J200202 as tb1_J200202"
        strSQLa &= ",tb1.J200203 as tb1_J200203"
        strSQLa &= ",tb1.J200204 as tb1_J200204"
        strSQLa &= ",tb1.J200205 as tb1_J200205"
        strSQLa &= ",tb1.J200206 as tb1_J200206"
        strSQLa &= ",tb1.J200207 as tb1_J200207"
        strSQLa &= ",tb1.J200208 as tb1_J200208"
        strSQLa &= ",tb1.J200209 as tb1_J200209"
        strSQLa &= ",tb1.J200301 as tb1_J200301"
        strSQLa &= ",tb1.J200302 as tb1_J200302"
        strSQLa &= ",tb1.J200303 as tb1_J200303"
        strSQLa &= ",tb1.J200304 as tb1_J200304"
        strSQLa &= ",tb1.J200305 as tb1_J200305"
        strSQLa &= ",tb1.J200306 as tb1_J200306"
        strSQLa &= ",tb1.J200307 as tb1_J200307"
        strSQLa &= ",tb1.J200308 as tb1_J200308"
        strSQLa &= ",tb1.J200309 as tb1_J200309"
        strSQLa &= ",tb1.J200401 as tb1_J200401"
        strSQLa &= ",tb1.J200402 as tb1_J200402"
        strSQLa &= ",tb1.J200403 as tb1_J200403"
        strSQLa &= ",tb1.J200404 as tb1_J200404"
        strSQLa &= ",tb1.J200405 as tb1_J200405"
        strSQLa &= ",tb1.J200406 as tb1_J200406"
        strSQLa &= ",tb1.J200407 as tb1_J200407"
        strSQLa &= ",tb1.J200408 as tb1_J200408"
        strSQLa &= ",tb1.J200409 as tb1_J200409"
        strSQLa &= ",tb1.J204001 as tb1_J204001"
        strSQLa &= ",tb1.J204002 as tb1_J204002"
        strSQLa &= ",tb1.J204003 as tb1_J204003"
        strSQLa &= ",tb1.J204004 as tb1_J204004"
        strSQLa &= ",tb1.J204005 as tb1_J204005"
        strSQLa &= ",tb1.J204006 as tb1_J204006"
        strSQLa &= ",tb1.J204007 as tb1_J204007"
        strSQLa &= ",tb1.J204008 as tb1_J204008"
        strSQLa &= ",tb1.J204009 as tb1_J204009"
        strSQLa &= ",tb1.J204101 as tb1_J204101"
        strSQLa &= ",tb1.J204102 as tb1_J204102"
        strSQLa &= ",tb1.J204103 as tb1_J204103"
        strSQLa &= ",tb1.J204104 as tb1_J204104"
        strSQLa &= ",tb1.J204105 as tb1_J204105"
        strSQLa &= ",tb1.J204106 as tb1_J204106"
        strSQLa &= ",tb1.J204107 as tb1_J204107"
        strSQLa &= ",tb1.J204108 as tb1_J204108"
        strSQLa &= ",tb1.J204109 as tb1_J204109"
        strSQLa &= ",tb1.J204201 as tb1_J204201"
        strSQLa &= ",tb1.J204202 as tb1_J204202"
        strSQLa &= ",tb1.J204203 as tb1_J204203"
        strSQLa &= ",tb1.J204204 as tb1_J204204"
        strSQLa &= ",tb1.J204205 as tb1_J204205"
        strSQLa &= ",tb1.J204206 as tb1_J204206"
        strSQLa &= ",tb1.J204207 as tb1_J204207"
        strSQLa &= ",tb1.J204208 as tb1_J204208"
        strSQLa &= ",tb1.J204209 as tb1_J204209"
        strSQLa &= ",tb1.J204401 as tb1_J204401"
        strSQLa &= ",tb1.J204402 as tb1_J204402"
        strSQLa &= ",tb1.J204403 as tb1_J204403"
        strSQLa &= ",tb1.J204404 as tb1_J204404"
        strSQLa &= ",tb1.J204405 as tb1_J204405"
        strSQLa &= ",tb1.J204406 as tb1_J204406"
        strSQLa &= ",tb1.J204407 as tb1_J204407"
        strSQLa &= ",tb1.J204408 as tb1_J204408"
        strSQLa &= ",tb1.J204409 as tb1_J204409"
        strSQLa &= ",tb1.J204501 as tb1_J204501"
        strSQLa &= ",tb1.J204502 as tb1_J204502"
        strSQLa &= ",tb1.J204503 as tb1_J204503"
        strSQLa &= ",tb1.J204504 as tb1_J204504"
        strSQLa &= ",tb1.J204505 as tb1_J204505"
        strSQLa &= ",tb1.J204506 as tb1_J204506"
        strSQLa &= ",tb1.J204507 as tb1_J204507"
        strSQLa &= ",tb1.J204508 as tb1_J204508"
        strSQLa &= ",tb1.J204509 as tb1_J204509"
        strSQLa &= ",tb1.J204701 as tb1_J204701"
        strSQLa &= ",tb1.J204702 as tb1_J204702"
        strSQLa &= ",tb1.J204703 as tb1_J204703"
        strSQLa &= ",tb1.J204704 as tb1_J204704"
        strSQLa &= ",tb1.J204705 as tb1_J204705"
        strSQLa &= ",tb1.J204706 as tb1_J204706"
        strSQLa &= ",tb1.J204707 as tb1_J204707"
        strSQLa &= ",tb1.J204708 as tb1_J204708"
        strSQLa &= ",tb1.J204709 as tb1_J204709"
        strSQLa &= ",tb1.J204801 as tb1_J204801"
        strSQLa &= ",tb1.J204802 as tb1_J204802"
        strSQLa &= ",tb1.J204803 as tb1_J204803"
        strSQLa &= ",tb1.J204804 as tb1_J204804"
        strSQLa &= ",tb1.J204805 as tb1_J204805"
        strSQLa &= ",tb1.J204806 as tb1_J204806"
        strSQLa &= ",tb1.J204807 as tb1_J204807"
        strSQLa &= ",tb1.J204808 as tb1_J204808"
        strSQLa &= ",tb1.J204809 as tb1_J204809"
        '2008/7/15 ADD------------------------------------------------------------end
        strSQLa &= ",tb2.DIV as tb2_DIV"                '集計区分
        ' tb2.J0001–J0004 and J0040 are later written as quoted text, while J0041, J0044 and J0045
        ' are written as bare numbers.
        strSQLa &= ",tb2.J0001 as tb2_J0001"
        strSQLa &= ",tb2.J0002 as tb2_J0002"
        strSQLa &= ",tb2.J0003 as tb2_J0003"
        strSQLa &= ",tb2.J0004 as tb2_J0004"
        strSQLa &= ",tb2.J0040 as tb2_J0040"
        strSQLa &= ",tb2.J0041 as tb2_J0041"
        strSQLa &= ",tb2.J0044 as tb2_J0044"
        strSQLa &= ",tb2.J0045 as tb2_J0045"
        ' The join does not include DIV. That is why one DIV-0 row of tb1 pairs with every DIV 0–9
        ' row of tb2 for the same year, prefecture and insurer.
        strSQLa &= " from JISY07031 as tb1"
        strSQLa &= " inner join JISY07WK as tb2 on tb1.NENDO =  tb2.NENDO and tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD"
        ' FiscalYear is compared as a quoted string, and PrefectureNumber and InsurerNumber as
        ' bare numbers. How gikbn1 selects the insurer: 0 limits the rows to InsurerNumber only. 1
        ' takes every insurer whose 保険者マスタ.SEL is 1 for that TCD/HCD. Any other value satisfies
        ' neither branch and selects nothing.
        strSQLa &= "  where tb1.NENDO =  '" & FiscalYear & "'" _
                      & "  and  tb1.TCD =  " & PrefectureNumber.ToString() _
                      & "  and  ((tb1.HCD =  " & InsurerNumber.ToString() & "  and   " & gikbn1.ToString() & " = 0) or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString() & "= 1))" _
                        & " and  tb1.NENDO = tb2.NENDO  and  tb1.TCD = tb2.TCD  and  tb1.HCD = tb2.HCD" _
                        & "  and  tb2.DIV <= 9" _
                        & "  and  tb1.DIV = 00"
    '----- 2013.04a 修正終了 -----
        Try
            '取得したデータをデータリーダーに格納する
            objReader = _database.ExecuteSql2(strSQLa)
            ' With no matching rows, nothing is updated and the method still returns True.
            If objReader.HasRows Then
                While objReader.Read

                    '----- 2013.04a 追加開始 -----
                    j0041 = objReader("tb2_J0041")
                    ' Only J0044 goes through `_common.Round`, with 4 and ROUND_OFF. J0041 and
                    ' J0045 are written exactly as read.
                    j0044 = _common.Round(objReader("tb2_J0044"), 4, enmRoundType.ROUND_OFF)
                    j0045 = objReader("tb2_J0045")
                    '----- 2013.04a 追加終了 -----

                    insSQL = "UPDATE JISY07031 SET "
                    ' The key columns and the J2042xx/J2047xx/J2048xx groups are set back to the
                    ' values just read for this row. Their stored contents therefore stay as they
                    ' were, and the statement starts with fixed columns before the DIV-dependent
                    ' ones are appended.
                    insSQL = insSQL & " NENDO =  '" & objReader("tb1_NENDO") & "'"
                    insSQL = insSQL & ",TCD =  " & objReader("tb1_TCD")
                    insSQL = insSQL & ",HCD =  " & objReader("tb1_HCD")
                    insSQL = insSQL & ",DIV =  " & objReader("tb1_DIV")
                    ' CHKKEY is text, so single quotes are doubled to keep the literal intact
                    ' inside the concatenated SQL. The numeric columns that follow are appended
                    ' unquoted.
                    insSQL = insSQL & ",CHKKEY =  '" & objReader("tb1_CHKKEY").ToString().Replace("'", "''") & "'"
                    insSQL = insSQL & ",J204201 =  " & objReader("tb1_J204201")
                    insSQL = insSQL & ",J204202 =  " & objReader("tb1_J204202")
                    insSQL = insSQL & ",J204203 =  " & objReader("tb1_J204203")
                    insSQL = insSQL & ",J204204 =  " & objReader("tb1_J204204")
                    insSQL = insSQL & ",J204205 =  " & objReader("tb1_J204205")
                    insSQL = insSQL & ",J204206 =  " & objReader("tb1_J204206")
                    insSQL = insSQL & ",J204207 =  " & objReader("tb1_J204207")
                    insSQL = insSQL & ",J204208 =  " & objReader("tb1_J204208")
                    insSQL = insSQL & ",J204209 =  " & objReader("tb1_J204209")
                    insSQL = insSQL & ",J204701 =  " & objReader("tb1_J204701")
                    insSQL = insSQL & ",J204702 =  " & objReader("tb1_J204702")
                    insSQL = insSQL & ",J204703 =  " & objReader("tb1_J204703")
                    insSQL = insSQL & ",J204704 =  " & objReader("tb1_J204704")
                    insSQL = insSQL & ",J204705 =  " & objReader("tb1_J204705")
                    insSQL = insSQL & ",J204706 =  " & objReader("tb1_J204706")
                    insSQL = insSQL & ",J204707 =  " & objReader("tb1_J204707")
                    insSQL = insSQL & ",J204708 =  " & objReader("tb1_J204708")
                    insSQL = insSQL & ",J204709 =  " & objReader("tb1_J204709")
                    insSQL = insSQL & ",J204801 =  " & objReader("tb1_J204801")
                    insSQL = insSQL & ",J204802 =  " & objReader("tb1_J204802")
                    insSQL = insSQL & ",J204803 =  " & objReader("tb1_J204803")
                    insSQL = insSQL & ",J204804 =  " & objReader("tb1_J204804")
                    insSQL = insSQL & ",J204805 =  " & objReader("tb1_J204805")
                    insSQL = insSQL & ",J204806 =  " & objReader("tb1_J204806")
                    insSQL = insSQL & ",J204807 =  " & objReader("tb1_J204807")
                    insSQL = insSQL & ",J204808 =  " & objReader("tb1_J204808")
                    insSQL = insSQL & ",J204809 =  " & objReader("tb1_J204809")

                    ' The work row's DIV picks the target column suffix. For example, DIV 3
                    ' formats with "d2" as "03", so J0001 lands in J200103 and J0041 lands in
                    ' J204103. The query's `tb2.DIV <= 9` filter bounds the suffix to at most 09.
                    Dim wdiv As Integer = objReader("tb2_DIV")
                    ' Text values from the work row are quoted, with embedded single quotes
                    ' doubled, the same way as CHKKEY.
                    insSQL = insSQL & ",J2001" & wdiv.ToString("d2") & "='" & objReader("tb2_J0001").ToString().Replace("'", "''") & "'"
                    insSQL = insSQL & ",J2002" & wdiv.ToString("d2") & "='" & objReader("tb2_J0002").ToString().Replace("'", "''") & "'"
                    insSQL = insSQL & ",J2003" & wdiv.ToString("d2") & "='" & objReader("tb2_J0003").ToString().Replace("'", "''") & "'"
                    insSQL = insSQL & ",J2004" & wdiv.ToString("d2") & "='" & objReader("tb2_J0004").ToString().Replace("'", "''") & "'"
                    insSQL = insSQL & ",J2040" & wdiv.ToString("d2") & "='" & objReader("tb2_J0040").ToString().Replace("'", "''") & "'"


                    '----- 2013.04a 修正開始 -----
                    insSQL = insSQL & ",J2041" & wdiv.ToString("d2") & "=" & j0041
                    insSQL = insSQL & ",J2044" & wdiv.ToString("d2") & "=" & j0044
                    insSQL = insSQL & ",J2045" & wdiv.ToString("d2") & "=" & j0045
                    '----- 2013.04a 修正終了 -----

                    insSQL = insSQL & " where PKSEQ = " & objReader("tb1_PKSEQ") & ";"
                    ' Each UPDATE targets a single row by PKSEQ. When several work DIVs exist,
                    ' this runs several times for the same PKSEQ, each time filling a different
                    ' column group.
                    _database.ExecuteSql(insSQL)
                End While
            End If
            ' Reached only after every row has been processed. Because any exception is rethrown,
            ' a call that returns at all returns True.
            flag = True

        Catch ex As Exception
            ' The message is prefixed with the method name and the original exception is kept as
            ' the inner exception, so callers can see which update step failed.
            Throw New Exception("J06031更23 " & ex.Message, ex)
        Finally
            ' The reader is disposed whether the loop finished or threw. If ExecuteSql2 itself
            ' failed, the reader is still Nothing and nothing is disposed.
            If objReader IsNot Nothing Then
                objReader.Dispose()
            End If
        End Try

        ' Returns the flag set after the loop; a failure surfaces as the rethrown exception.
        Return flag

    End Function
End Class
