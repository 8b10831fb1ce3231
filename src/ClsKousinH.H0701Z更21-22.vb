' Moves insurer rows between tables for one fiscal year and prefecture. Each method is scoped
' either to the single insurer in InsurerNumber (gikbn1 = 0) or to every insurer flagged SEL = 1
' in 保険者マスタ (gikbn1 = 1). H0701Z更21 reads HENY092F21 and inserts one HENY08WK row per match,
' shifted to DIV + 30. H0701Z更22 joins HENY08011A to the HENY08WK rows with DIV 10 to 18 and
' writes each one into a numbered column slot of the HENY08011A row. Both build SQL as text, quote
' strings through SqlText, and use FiscalYear, PrefectureNumber, InsurerNumber and _database from
' elsewhere in the class.
Option Strict Off
Imports System.Data.Odbc

Partial Public Class ClsKousinH

    ''' <summary>
    ''' Makes a value fit inside a single-quoted SQL literal. The value becomes text by
    ''' concatenation with an empty string, so Nothing becomes empty, and each single quote is
    ''' doubled, e.g. a'b becomes a''b. The caller still supplies the surrounding quotes.
    ''' </summary>
    Private Shared Function SqlText(ByVal value As Object) As String
        Dim s As String = "" & value
        Return s.Replace("'", "''")
    End Function

    '==============================================================================
    '　機能：（更新）事業集計データ（保険者負担）抽出　出珍（エラー時の復旧用）
    '　引数：gikbn1（0:指定保険者 1:選択保険者）
    '　戻値：True:正常終了
    '==============================================================================
    Public Function H0701Z更21(ByVal gikbn1 As Integer) As Boolean

        ' Declared outside the Try so the Finally block can dispose the reader whether the loop
        ' completes or throws.
        Dim rs As Odbc.OdbcDataReader = Nothing
        Dim strSQL1 As String
        Dim strSQL2 As String

        Dim rc As Boolean

        ' Set to True only after every row has been inserted. Because the Catch rethrows, a caller
        ' gets True or an exception, never False.
        rc = False      'True:正常終了

        Try
            strSQL1 = "select "
            strSQL1 = strSQL1 & " tb1.NENDO as tb1_NENDO"
            strSQL1 = strSQL1 & ",tb1.TUKI as tb1_TUKI"
            strSQL1 = strSQL1 & ",tb1.TCD as tb1_TCD"
            strSQL1 = strSQL1 & ",tb1.HCD as tb1_HCD"
            strSQL1 = strSQL1 & ",tb1.DIV as tb1_DIV"
            strSQL1 = strSQL1 & ",tb1.CHKKEY as tb1_CHKKEY"
            strSQL1 = strSQL1 & ",tb1.H0001 as tb1_H0001"
            strSQL1 = strSQL1 & ",tb1.H0002 as tb1_H0002"
            strSQL1 = strSQL1 & ",tb1.H0003 as tb1_H0003"
            strSQL1 = strSQL1 & ",tb1.H0004 as tb1_H0004"
            strSQL1 = strSQL1 & ",tb1.H0010 as tb1_H0010"
            strSQL1 = strSQL1 & ",tb1.H0011 as tb1_H0011"
            strSQL1 = strSQL1 & ",tb1.H0014 as tb1_H0014"
            strSQL1 = strSQL1 & ",tb1.H0017 as tb1_H0017"
            strSQL1 = strSQL1 & " from HENY092F21 as tb1"
            ' Year is quoted as text, while prefecture and insurer are inlined as numbers. gikbn1
            ' is inlined into both branches so only one branch can hold: 0 keeps InsurerNumber
            ' alone, and 1 keeps insurers whose master row has SEL = 1, where the subquery must
            ' yield at most one row per TCD/HCD. Rows also need a non-empty H0010, HCD 300 to 887,
            ' DIV 1 to 30, and a nonzero H0011 on the row itself or on its partner row with DIV +
            ' 30. A missing partner makes that comparison unknown, so the row then survives only
            ' on its own H0011.
            strSQL1 = strSQL1 _
                & "  where tb1.NENDO =  '" & FiscalYear & "' " _
                & " and  tb1.TCD =  " & PrefectureNumber.ToString & " " _
                & " and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0) " _
                & "or " _
                & "( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD) " _
                & " = 1 " _
                & " and   " & gikbn1.ToString & "= 1))  and " _
                & " tb1.H0010<>''  and  tb1.HCD between 300 and 887" _
                & "  and  tb1.DIV between 01 and 30 " _
                & " and  (tb1.H0011<>0 or " _
                & "( (select H0011 from HENY092F21 where  NENDO = tb1.NENDO  and" _
                & "  TCD = tb1.TCD  and  HCD = tb1.HCD  and  DIV = tb1.DIV+30) <>0)) "

            ' The reader returned here drives the insert loop, and each insert is issued through
            ' ExecuteSql while this reader is still open.
            rs = _database.ExecuteSql2(strSQL1)

            ' With no matching rows nothing is inserted and the method still returns True.
            If rs.HasRows Then
                Do While rs.Read()
                    ' One HENY08WK row is built per source row, and this column list must match
                    ' the values list below one for one.
                    strSQL2 = "insert into HENY08WK("
                    strSQL2 = strSQL2 & "  NENDO"
                    strSQL2 = strSQL2 & " ,TUKI"
                    strSQL2 = strSQL2 & " ,TCD"
                    strSQL2 = strSQL2 & " ,HCD"
                    strSQL2 = strSQL2 & " ,DIV"
                    strSQL2 = strSQL2 & " ,GYO"
                    strSQL2 = strSQL2 & " ,CHKKEY"
                    strSQL2 = strSQL2 & " ,H0001"
                    strSQL2 = strSQL2 & " ,H0002"
                    strSQL2 = strSQL2 & " ,H0003"
                    strSQL2 = strSQL2 & " ,H0004"
                    strSQL2 = strSQL2 & " ,H0040"
                    strSQL2 = strSQL2 & " ,H0042"
                    strSQL2 = strSQL2 & " ,H0043"
                    strSQL2 = strSQL2 & " ,H0044"
                    strSQL2 = strSQL2 & " ,H0045"
                    strSQL2 = strSQL2 & " ,H0047"
                    strSQL2 = strSQL2 & " ,H0048"
                    strSQL2 = strSQL2 & ")"
                    strSQL2 = strSQL2 & " values("
                    strSQL2 = strSQL2 & " '" & SqlText(rs.Item("tb1_NENDO")) & "'"
                    ' TUKI is written as SQL null rather than copied from the source row.
                    strSQL2 = strSQL2 & ",null"
                    strSQL2 = strSQL2 & "," & rs.Item("tb1_TCD").ToString
                    strSQL2 = strSQL2 & "," & rs.Item("tb1_HCD").ToString
                    ' The + binds before &, so DIV is offset first: a source DIV of 5 gives '35',
                    ' which is stored as quoted text in both DIV and GYO.
                    strSQL2 = strSQL2 & ",'" & rs.Item("tb1_DIV") + 30 & "'"
                    strSQL2 = strSQL2 & ",'" & rs.Item("tb1_DIV") + 30 & "'"
                    ' CHKKEY keeps its first 15 characters and gets the shifted DIV appended, e.g.
                    ' DIV 5 appends 35. A key shorter than 15 characters makes Substring throw,
                    ' which surfaces through the Catch as a wrapped exception.
                    strSQL2 = strSQL2 & ",'" & SqlText(rs.Item("tb1_CHKKEY").ToString.Substring(0, 15) & rs.Item("tb1_DIV") + 30) & "'"
                    strSQL2 = strSQL2 & ",'" & SqlText(rs.Item("tb1_H0001")) & "'"
                    strSQL2 = strSQL2 & ",'" & SqlText(rs.Item("tb1_H0002")) & "'"
                    strSQL2 = strSQL2 & ",'" & SqlText(rs.Item("tb1_H0003")) & "'"
                    strSQL2 = strSQL2 & ",'" & SqlText(rs.Item("tb1_H0004")) & "'"
                    ' The source H0010 lands in the H0040 column.
                    strSQL2 = strSQL2 & ",'" & SqlText(rs.Item("tb1_H0010")) & "'"
                    ' H0042 is the row's own H0011 - H0014 plus the value Refer2 gives for
                    ' H0011-H0014 on the partner HENY092F21 row with the same year, prefecture and
                    ' insurer and DIV + 30. Example: H0011 100, H0014 20 and a partner difference
                    ' of 30 give 110.
                    strSQL2 = strSQL2 & "," & rs.Item("tb1_H0011") - rs.Item("tb1_H0014") + Refer2("HENY092F21", "H0011-H0014", "NENDO = '" & SqlText(rs.Item("tb1_NENDO")) & "'" & " And " & "TCD" & " = " & rs.Item("tb1_TCD") & " And " & "HCD" & " = " & rs.Item("tb1_HCD") & " And " & "DIV" & " = " & rs.Item("tb1_DIV") + 30, "") + 0
                    ' H0043, H0044 and H0045 start at zero.
                    strSQL2 = strSQL2 & ",0"
                    strSQL2 = strSQL2 & ",0"
                    strSQL2 = strSQL2 & ",0"
                    ' H0017 + 0 is written into H0047 as a quoted literal, and H0048 starts at
                    ' zero.
                    strSQL2 = strSQL2 & ",'" & rs.Item("tb1_H0017") + 0 & "'"
                    strSQL2 = strSQL2 & ",0"
                    strSQL2 = strSQL2 & ");"
                    _database.ExecuteSql(strSQL2)
                Loop
            End If

            ' Reached only after the reader is exhausted. Exit Try still runs Finally before the
            ' Return.
            rc = True       'True:正常終了
            Exit Try
        Catch ex As Exception
            ' Puts the method name in front of the message and keeps the original as the inner
            ' exception, so a failing select or insert can be traced to this step. Rows inserted
            ' before the failure are not undone here.
            Throw New Exception("H0701Z更21 " & ex.Message, ex)
        Finally
            ' rs stays Nothing if ExecuteSql2 throws, hence the check before Dispose.
            If rs IsNot Nothing Then
                rs.Dispose()
            End If
        End Try

        Return rc

    End Function
    '==============================================================================
    '　機能：（更新）事業保険者集計入力 処理年度前年度補正データ抽出（更新）
    '　引数：gikbn1（0:指定保険者 1:選択保険者）
    '　戻値：True:正常終了
    '==============================================================================
    Public Function H0701Z更22(ByVal gikbn1 As Integer) As Boolean

        ' Declared outside the Try so Finally can always dispose it.
        Dim rs As Odbc.OdbcDataReader = Nothing
        Dim strSQL1 As String
        Dim strSQL2 As String
        ' Slot number 1 to 9, derived from the work row's DIV. It picks which of the nine numbered
        ' column groups in HENY08011A receives the values.
        Dim i As Integer

        Dim rc As Boolean

        ' Becomes True only after every update has run, and failures are rethrown instead of
        ' returning False.
        rc = False      'True:正常終了

        Try
            ' Reads the whole HENY08011A row, including all nine slots, plus the fields of the
            ' matched HENY08WK row that get copied into a slot.
            strSQL1 = "select "
            strSQL1 = strSQL1 & " tb1.PKSEQ as tb1_PKSEQ"
            strSQL1 = strSQL1 & ",tb1.NENDO as tb1_NENDO"
            strSQL1 = strSQL1 & ",tb1.TUKI as tb1_TUKI"
            strSQL1 = strSQL1 & ",tb1.TCD as tb1_TCD"
            strSQL1 = strSQL1 & ",tb1.HCD as tb1_HCD"
            strSQL1 = strSQL1 & ",tb1.DIV as tb1_DIV"
            strSQL1 = strSQL1 & ",tb1.CHKKEY as tb1_CHKKEY"
            strSQL1 = strSQL1 & ",tb1.H2021 as tb1_H2021"
            strSQL1 = strSQL1 & ",tb1.H2022 as tb1_H2022"
            strSQL1 = strSQL1 & ",tb1.H2023 as tb1_H2023"
            strSQL1 = strSQL1 & ",tb1.H2031 as tb1_H2031"
            strSQL1 = strSQL1 & ",tb1.H2032 as tb1_H2032"
            strSQL1 = strSQL1 & ",tb1.H2033 as tb1_H2033"
            strSQL1 = strSQL1 & ",tb1.H200101 as tb1_H200101"
            strSQL1 = strSQL1 & ",tb1.H200102 as tb1_H200102"
            strSQL1 = strSQL1 & ",tb1.H200103 as tb1_H200103"
            strSQL1 = strSQL1 & ",tb1.H200104 as tb1_H200104"
            strSQL1 = strSQL1 & ",tb1.H200105 as tb1_H200105"
            strSQL1 = strSQL1 & ",tb1.H200106 as tb1_H200106"
            strSQL1 = strSQL1 & ",tb1.H200107 as tb1_H200107"
            strSQL1 = strSQL1 & ",tb1.H200108 as tb1_H200108"
            strSQL1 = strSQL1 & ",tb1.H200109 as tb1_H200109"
            strSQL1 = strSQL1 & ",tb1.H200201 as tb1_H200201"
            strSQL1 = strSQL1 & ",tb1.H200202 as tb1_H200202"
            strSQL1 = strSQL1 & ",tb1.H200203 as tb1_H200203"
            strSQL1 = strSQL1 & ",tb1.H200204 as tb1_H200204"
            strSQL1 = strSQL1 & ",tb1.H200205 as tb1_H200205"
            strSQL1 = strSQL1 & ",tb1.H200206 as tb1_H200206"
            strSQL1 = strSQL1 & ",tb1.H200207 as tb1_H200207"
            strSQL1 = strSQL1 & ",tb1.H200208 as tb1_H200208"
            strSQL1 = strSQL1 & ",tb1.H200209 as tb1_H200209"
            strSQL1 = strSQL1 & ",tb1.H200301 as tb1_H200301"
            strSQL1 = strSQL1 & ",tb1.H200302 as tb1_H200302"
            strSQL1 = strSQL1 & ",tb1.H200303 as tb1_H200303"
            strSQL1 = strSQL1 & ",tb1.H200304 as tb1_H200304"
            strSQL1 = strSQL1 & ",tb1.H200305 as tb1_H200305"
            strSQL1 = strSQL1 & ",tb1.H200306 as tb1_H200306"
            strSQL1 = strSQL1 & ",tb1.H200307 as tb1_H200307"
            strSQL1 = strSQL1 & ",tb1.H200308 as tb1_H200308"
            strSQL1 = strSQL1 & ",tb1.H200309 as tb1_H200309"
            strSQL1 = strSQL1 & ",tb1.H200401 as tb1_H200401"
            strSQL1 = strSQL1 & ",tb1.H200402 as tb1_H200402"
            strSQL1 = strSQL1 & ",tb1.H200403 as tb1_H200403"
            strSQL1 = strSQL1 & ",tb1.H200404 as tb1_H200404"
            strSQL1 = strSQL1 & ",tb1.H200405 as tb1_H200405"
            strSQL1 = strSQL1 & ",tb1.H200406 as tb1_H200406"
            strSQL1 = strSQL1 & ",tb1.H200407 as tb1_H200407"
            strSQL1 = strSQL1 & ",tb1.H200408 as tb1_H200408"
            strSQL1 = strSQL1 & ",tb1.H200409 as tb1_H200409"
            strSQL1 = strSQL1 & ",tb1.H204001 as tb1_H204001"
            strSQL1 = strSQL1 & ",tb1.H204002 as tb1_H204002"
            strSQL1 = strSQL1 & ",tb1.H204003 as tb1_H204003"
            strSQL1 = strSQL1 & ",tb1.H204004 as tb1_H204004"
            strSQL1 = strSQL1 & ",tb1.H204005 as tb1_H204005"
            strSQL1 = strSQL1 & ",tb1.H204006 as tb1_H204006"
            strSQL1 = strSQL1 & ",tb1.H204007 as tb1_H204007"
            strSQL1 = strSQL1 & ",tb1.H204008 as tb1_H204008"
            strSQL1 = strSQL1 & ",tb1.H204009 as tb1_H204009"
            strSQL1 = strSQL1 & ",tb1.HGYO201 as tb1_HGYO201"
            strSQL1 = strSQL1 & ",tb1.HGYO202 as tb1_HGYO202"
            strSQL1 = strSQL1 & ",tb1.HGYO203 as tb1_HGYO203"
            strSQL1 = strSQL1 & ",tb1.HGYO204 as tb1_HGYO204"
            strSQL1 = strSQL1 & ",tb1.HGYO205 as tb1_HGYO205"
            strSQL1 = strSQL1 & ",tb1.HGYO206 as tb1_HGYO206"
            strSQL1 = strSQL1 & ",tb1.HGYO207 as tb1_HGYO207"
            strSQL1 = strSQL1 & ",tb1.HGYO208 as tb1_HGYO208"
            strSQL1 = strSQL1 & ",tb1.HGYO209 as tb1_HGYO209"
            strSQL1 = strSQL1 & ",tb1.H204101 as tb1_H204101"
            strSQL1 = strSQL1 & ",tb1.H204102 as tb1_H204102"
            strSQL1 = strSQL1 & ",tb1.H204103 as tb1_H204103"
            strSQL1 = strSQL1 & ",tb1.H204104 as tb1_H204104"
            strSQL1 = strSQL1 & ",tb1.H204105 as tb1_H204105"
            strSQL1 = strSQL1 & ",tb1.H204106 as tb1_H204106"
            strSQL1 = strSQL1 & ",tb1.H204107 as tb1_H204107"
            strSQL1 = strSQL1 & ",tb1.H204108 as tb1_H204108"
            strSQL1 = strSQL1 & ",tb1.H204109 as tb1_H204109"
            strSQL1 = strSQL1 & ",tb1.H204201 as tb1_H204201"
            strSQL1 = strSQL1 & ",tb1.H204202 as tb1_H204202"
            strSQL1 = strSQL1 & ",tb1.H204203 as tb1_H204203"
            strSQL1 = strSQL1 & ",tb1.H204204 as tb1_H204204"
            strSQL1 = strSQL1 & ",tb1.H204205 as tb1_H204205"
            strSQL1 = strSQL1 & ",tb1.H204206 as tb1_H204206"
            strSQL1 = strSQL1 & ",tb1.H204207 as tb1_H204207"
            strSQL1 = strSQL1 & ",tb1.H204208 as tb1_H204208"
            strSQL1 = strSQL1 & ",tb1.H204209 as tb1_H204209"
            strSQL1 = strSQL1 & ",tb1.H204301 as tb1_H204301"
            strSQL1 = strSQL1 & ",tb1.H204302 as tb1_H204302"
            strSQL1 = strSQL1 & ",tb1.H204303 as tb1_H204303"
            strSQL1 = strSQL1 & ",tb1.H204304 as tb1_H204304"
            strSQL1 = strSQL1 & ",tb1.H204305 as tb1_H204305"
            strSQL1 = strSQL1 & ",tb1.H204306 as tb1_H204306"
            strSQL1 = strSQL1 & ",tb1.H204307 as tb1_H204307"
            strSQL1 = strSQL1 & ",tb1.H204308 as tb1_H204308"
            strSQL1 = strSQL1 & ",tb1.H204309 as tb1_H204309"
            strSQL1 = strSQL1 & ",tb1.H204601 as tb1_H204601"
            strSQL1 = strSQL1 & ",tb1.H204602 as tb1_H204602"
            strSQL1 = strSQL1 & ",tb1.H204603 as tb1_H204603"
            strSQL1 = strSQL1 & ",tb1.H204604 as tb1_H204604"
            strSQL1 = strSQL1 & ",tb1.H204605 as tb1_H204605"
            strSQL1 = strSQL1 & ",tb1.H204606 as tb1_H204606"
            strSQL1 = strSQL1 & ",tb1.H204607 as tb1_H204607"
            strSQL1 = strSQL1 & ",tb1.H204608 as tb1_H204608"
            strSQL1 = strSQL1 & ",tb1.H204609 as tb1_H204609"
            strSQL1 = strSQL1 & ",tb1.H204701 as tb1_H204701"
            strSQL1 = strSQL1 & ",tb1.H204702 as tb1_H204702"
            strSQL1 = strSQL1 & ",tb1.H204703 as tb1_H204703"
            strSQL1 = strSQL1 & ",tb1.H204704 as tb1_H204704"
            strSQL1 = strSQL1 & ",tb1.H204705 as tb1_H204705"
            strSQL1 = strSQL1 & ",tb1.H204706 as tb1_H204706"
            strSQL1 = strSQL1 & ",tb1.H204707 as tb1_H204707"
            strSQL1 = strSQL1 & ",tb1.H204708 as tb1_H204708"
            strSQL1 = strSQL1 & ",tb1.H204709 as tb1_H204709"
            strSQL1 = strSQL1 & ",tb1.H2171 as tb1_H2171"
            strSQL1 = strSQL1 & ",tb1.H2173 as tb1_H2173"
            strSQL1 = strSQL1 & ",tb1.H2177 as tb1_H2177"
            strSQL1 = strSQL1 & ",tb1.H2181 as tb1_H2181"
            strSQL1 = strSQL1 & ",tb1.H2183 as tb1_H2183"
            strSQL1 = strSQL1 & ",tb1.H2187 as tb1_H2187"

            strSQL1 = strSQL1 & ",tb2.DIV as tb2_DIV"
            strSQL1 = strSQL1 & ",tb2.H0001 as tb2_H0001"
            strSQL1 = strSQL1 & ",tb2.H0002 as tb2_H0002"
            strSQL1 = strSQL1 & ",tb2.H0003 as tb2_H0003"
            strSQL1 = strSQL1 & ",tb2.H0004 as tb2_H0004"
            strSQL1 = strSQL1 & ",tb2.H0040 as tb2_H0040"
            strSQL1 = strSQL1 & ",tb2.GYO as tb2_GYO"
            strSQL1 = strSQL1 & ",tb2.H0042 as tb2_H0042"
            strSQL1 = strSQL1 & ",tb2.H0047 as tb2_H0047"
            strSQL1 = strSQL1 & " from HENY08011A as tb1"
            ' Each HENY08011A row pairs with every HENY08WK row of the same year, prefecture and
            ' insurer, so one target row can come back several times, once per work row.
            strSQL1 = strSQL1 & " inner join HENY08WK as tb2 on tb1.NENDO =  tb2.NENDO and tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD"
            ' Uses the same insurer scoping through gikbn1 as H0701Z更21, and repeats the join keys
            ' in the WHERE clause. Only work rows with DIV 10 to 18 pass, which maps them to slots
            ' 1 to 9. Rows inserted by H0701Z更21 carry DIV 31 to 60, so they are not picked up
            ' here.
            strSQL1 = strSQL1 & "  where tb1.NENDO =  '" & FiscalYear & "' " _
                & " and  tb1.TCD =  " & PrefectureNumber.ToString & "  and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and " _
                & "  " & gikbn1.ToString & " = 0) " _
                & "or" _
                & " ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD) " _
                & " = 1 " _
                & " and   " & gikbn1.ToString & "= 1)) and  tb1.NENDO = tb2.NENDO  and  tb1.TCD = tb2.TCD  " _
                & "and  tb1.HCD = tb2.HCD" _
                & "  and  tb2.DIV >= 10" _
                & "  and  tb2.DIV <= 18"

            ' The reader stays open while each update below runs through ExecuteSql.
            rs = _database.ExecuteSql2(strSQL1)

            ' With no matches nothing is updated and True is returned.
            If rs.HasRows Then
                Do While rs.Read()
                    ' Key fields, CHKKEY and the H2171 to H2187 totals are set back to the values
                    ' just read from the same row, so only the slot columns actually change.
                    strSQL2 = "UPDATE HENY08011A SET "
                    strSQL2 = strSQL2 & " NENDO =  '" & SqlText(rs.Item("tb1_NENDO")) & "'"
                    strSQL2 = strSQL2 & ",TCD =  " & rs.Item("tb1_TCD")
                    strSQL2 = strSQL2 & ",HCD =  " & rs.Item("tb1_HCD")
                    strSQL2 = strSQL2 & ",DIV =  " & rs.Item("tb1_DIV")
                    strSQL2 = strSQL2 & ",CHKKEY =  '" & SqlText(rs.Item("tb1_CHKKEY")) & "'"
                    ' Example: work DIV 12 gives i = 3, which d2 formats as 03, so the columns
                    ' touched are H200103 through H200403, H204003, HGYO203, H204103 and H204603.
                    ' If two work rows share a DIV for the same insurer, the one read last wins,
                    ' and the select has no ORDER BY.
                    i = rs.Item("tb2_DIV") - 9
                    ' Work H0001 to H0004 and H0040 fill the text columns of the chosen slot,
                    ' quoted through SqlText.
                    strSQL2 = strSQL2 & ",H2001" & i.ToString("d2") & "='" & SqlText(rs.Item("tb2_H0001")) & "'"
                    strSQL2 = strSQL2 & ",H2002" & i.ToString("d2") & "='" & SqlText(rs.Item("tb2_H0002")) & "'"
                    strSQL2 = strSQL2 & ",H2003" & i.ToString("d2") & "='" & SqlText(rs.Item("tb2_H0003")) & "'"
                    strSQL2 = strSQL2 & ",H2004" & i.ToString("d2") & "='" & SqlText(rs.Item("tb2_H0004")) & "'"
                    strSQL2 = strSQL2 & ",H2040" & i.ToString("d2") & "='" & SqlText(rs.Item("tb2_H0040")) & "'"
                    ' GYO, H0042 and H0047 go in unquoted as numbers: GYO goes to HGYO2xx, H0042
                    ' to H2041xx and H0047 to H2046xx.
                    strSQL2 = strSQL2 & ",HGYO2" & i.ToString("d2") & "=" & rs.Item("tb2_GYO")
                    strSQL2 = strSQL2 & ",H2041" & i.ToString("d2") & "=" & rs.Item("tb2_H0042")
                    strSQL2 = strSQL2 & ",H2046" & i.ToString("d2") & "=" & rs.Item("tb2_H0047")
                    strSQL2 = strSQL2 & ",H2171 =  " & rs.Item("tb1_H2171")
                    strSQL2 = strSQL2 & ",H2173 =  " & rs.Item("tb1_H2173")
                    strSQL2 = strSQL2 & ",H2177 =  " & rs.Item("tb1_H2177")
                    strSQL2 = strSQL2 & ",H2181 =  " & rs.Item("tb1_H2181")
                    strSQL2 = strSQL2 & ",H2183 =  " & rs.Item("tb1_H2183")
                    strSQL2 = strSQL2 & ",H2187 =  " & rs.Item("tb1_H2187")
                    ' PKSEQ taken from the joined record selects the target row, rather than the
                    ' year, prefecture and insurer key.
                    strSQL2 = strSQL2 & " where PKSEQ = " & rs.Item("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(strSQL2)

                Loop
            End If
            ' Reached only after every joined row has been applied, and Exit Try still passes
            ' through Finally.
            rc = True       'True:正常終了
            Exit Try
        Catch ex As Exception
            ' Wraps the failure with the method name while keeping the original as the inner
            ' exception. Updates already issued are not rolled back here.
            Throw New Exception("H0701Z更22 " & ex.Message, ex)
        Finally
            ' rs is still Nothing if the select itself failed.
            If rs IsNot Nothing Then
                rs.Dispose()
            End If
        End Try
        ' Only ever returns True, because every failure path rethrows.
        Return rc
    End Function

End Class
