' Copies work-table figures from JISY07WK into the matching rows of JISY07031 for the current
' fiscal year and prefecture. One select joins the two tables on NENDO, TCD and HCD, and each
' joined row produces one UPDATE of the JISY07031 row whose PKSEQ it carries. The work row's DIV
' (10 to 18) picks which two-digit column slot (01 to 09) receives its values. With Option Strict
' Off, reader values in Object form are converted to Decimal, Integer and String at run time.
Option Strict Off
Option Explicit On
Imports System.Data.Odbc

Partial Public Class ClsKousinJ

    ''' <summary>
    ''' gikbn1 chooses the scope: 0 limits the select to InsurerNumber, and 1 covers every insurer
    ''' whose 保険者マスタ SEL is 1. Any other value matches no rows, so nothing is updated. The function
    ''' returns True or throws; it never ends with the False set below.
    ''' </summary>
    Public Function J06031Z更23(gikbn1 As Integer) As Boolean
        Dim myreader As OdbcDataReader = Nothing
        Dim sql As String = Nothing
        Dim strSQL As String = Nothing

        ' These hold one work row's count and amounts while its UPDATE is built, and they are
        ' overwritten on each loop pass.
        Dim JJJ0010_J0041 As Decimal
        Dim JJJ0010_J0044 As Decimal
        Dim JJJ0010_J0045 As Decimal

        J06031Z更23 = False

        ''  SQL文を生成し、レコードをselect

        sql = "select "
        ' Only some selected columns are used below: the J2042xx, J2047xx and J2048xx groups and
        ' the tb2 figures.
        sql += " tb1.PKSEQ as tb1_PKSEQ"
        sql += ",tb1.NENDO as tb1_NENDO"
        sql += ",tb1.TUKI as tb1_TUKI"
        sql += ",tb1.TCD as tb1_TCD"
        sql += ",tb1.HCD as tb1_HCD"
        sql += ",tb1.DIV as tb1_DIV"
        sql += ",tb1.CHKKEY as tb1_CHKKEY"
        sql += ",tb1.J200101 as tb1_J200101"
        sql += ",tb1.J200102 as tb1_J200102"
        sql += ",tb1.J200103 as tb1_J200103"
        sql += ",tb1.J200104 as tb1_J200104"
        sql += ",tb1.J200105 as tb1_J200105"
        sql += ",tb1.J200106 as tb1_J200106"
        sql += ",tb1.J200107 as tb1_J200107"
        sql += ",tb1.J200108 as tb1_J200108"
        sql += ",tb1.J200109 as tb1_J200109"
        sql += ",tb1.J200201 as tb1_J200201"
        sql += ",tb1.J200202 as tb1_J200202"
        sql += ",tb1.J200203 as tb1_J200203"
        sql += ",tb1.J200204 as tb1_J200204"
        sql += ",tb1.J200205 as tb1_J200205"
        sql += ",tb1.J200206 as tb1_J200206"
        sql += ",tb1.J200207 as tb1_J200207"
        sql += ",tb1.J200208 as tb1_J200208"
        sql += ",tb1.J200209 as tb1_J200209"
        sql += ",tb1.J200301 as tb1_J200301"
        sql += ",tb1.J200302 as tb1_J200302"
        sql += ",tb1.J200303 as tb1_J200303"
        sql += ",tb1.J200304 as tb1_J200304"
        sql += ",tb1.J200305 as tb1_J200305"
        sql += ",tb1.J200306 as tb1_J200306"
        sql += ",tb1.J200307 as tb1_J200307"
        sql += ",tb1.J200308 as tb1_J200308"
        sql += ",tb1.J200309 as tb1_J200309"
        sql += ",tb1.J200401 as tb1_J200401"
        sql += ",tb1.J200402 as tb1_J200402"
        sql += ",tb1.J200403 as tb1_J200403"
        sql += ",tb1.J200404 as tb1_J200404"
        sql += ",tb1.J200405 as tb1_J200405"
        sql += ",tb1.J200406 as tb1_J200406"
        sql += ",tb1.J200407 as tb1_J200407"
        sql += ",tb1.J200408 as tb1_J200408"
        sql += ",tb1.J200409 as tb1_J200409"

        sql += ",tb1.J204001 as tb1_J204001"
        sql += ",tb1.J204002 as tb1_J204002"
        sql += ",tb1.J204003 as tb1_J204003"
        sql += ",tb1.J204004 as tb1_J204004"
        sql += ",tb1.J204005 as tb1_J204005"
        sql += ",tb1.J204006 as tb1_J204006"
        sql += ",tb1.J204007 as tb1_J204007"
        sql += ",tb1.J204008 as tb1_J204008"
        sql += ",tb1.J204009 as tb1_J204009"
        sql += ",tb1.J204101 as tb1_J204101"
        sql += ",tb1.J204102 as tb1_J204102"
        sql += ",tb1.J204103 as tb1_J204103"
        sql += ",tb1.J204104 as tb1_J204104"
        sql += ",tb1.J204105 as tb1_J204105"
        sql += ",tb1.J204106 as tb1_J204106"
        sql += ",tb1.J204107 as tb1_J204107"
        sql += ",tb1.J204108 as tb1_J204108"
        sql += ",tb1.J204109 as tb1_J204109"
        sql += ",tb1.J204201 as tb1_J204201"
        sql += ",tb1.J204202 as tb1_J204202"
        sql += ",tb1.J204203 as tb1_J204203"
        sql += ",tb1.J204204 as tb1_J204204"
        sql += ",tb1.J204205 as tb1_J204205"
        sql += ",tb1.J204206 as tb1_J204206"
        sql += ",tb1.J204207 as tb1_J204207"
        sql += ",tb1.J204208 as tb1_J204208"
        sql += ",tb1.J204209 as tb1_J204209"
        sql += ",tb1.J204401 as tb1_J204401"
        sql += ",tb1.J204402 as tb1_J204402"
        sql += ",tb1.J204403 as tb1_J204403"
        sql += ",tb1.J204404 as tb1_J204404"
        sql += ",tb1.J204405 as tb1_J204405"
        sql += ",tb1.J204406 as tb1_J204406"
        sql += ",tb1.J204407 as tb1_J204407"
        sql += ",tb1.J204408 as tb1_J204408"
        sql += ",tb1.J204409 as tb1_J204409"
        sql += ",tb1.J204501 as tb1_J204501"
        sql += ",tb1.J204502 as tb1_J204502"
        sql += ",tb1.J204503 as tb1_J204503"
        sql += ",tb1.J204504 as tb1_J204504"
        sql += ",tb1.J204505 as tb1_J204505"
        sql += ",tb1.J204506 as tb1_J204506"
        sql += ",tb1.J204507 as tb1_J204507"
        sql += ",tb1.J204508 as tb1_J204508"
        sql += ",tb1.J204509 as tb1_J204509"

        sql += ",tb1.J204701 as tb1_J204701"
        sql += ",tb1.J204702 as tb1_J204702"
        sql += ",tb1.J204703 as tb1_J204703"
        sql += ",tb1.J204704 as tb1_J204704"
        sql += ",tb1.J204705 as tb1_J204705"
        sql += ",tb1.J204706 as tb1_J204706"
        sql += ",tb1.J204707 as tb1_J204707"
        sql += ",tb1.J204708 as tb1_J204708"
        sql += ",tb1.J204709 as tb1_J204709"
        sql += ",tb1.J204801 as tb1_J204801"
        sql += ",tb1.J204802 as tb1_J204802"
        sql += ",tb1.J204803 as tb1_J204803"
        sql += ",tb1.J204804 as tb1_J204804"
        sql += ",tb1.J204805 as tb1_J204805"
        sql += ",tb1.J204806 as tb1_J204806"
        sql += ",tb1.J204807 as tb1_J204807"
        sql += ",tb1.J204808 as tb1_J204808"
        sql += ",tb1.J204809 as tb1_J204809"
        ' tb2_DIV sets the target slot, and J0001 to J0045 are the values written into it.
        sql += ",tb2.DIV as tb2_DIV"
        sql += ",tb2.J0001 as tb2_J0001"
        sql += ",tb2.J0002 as tb2_J0002"
        sql += ",tb2.J0003 as tb2_J0003"
        sql += ",tb2.J0004 as tb2_J0004"
        sql += ",tb2.J0040 as tb2_J0040"
        sql += ",tb2.J0041 as tb2_J0041"
        sql += ",tb2.J0044 as tb2_J0044"
        sql += ",tb2.J0045 as tb2_J0045"
        sql += " from JISY07031 as tb1"
        sql += " inner join JISY07WK as tb2 on tb1.NENDO =  tb2.NENDO and tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD"
        ' gikbn1 is placed into the text as a literal, so "0 = 0" or "1 = 1" is evaluated by the
        ' database to turn a branch on. The join conditions are repeated from the ON clause.
        ' tb2.DIV from 10 to 18 gives slots 01 to 09, and tb1.DIV = 02 limits updates to one kind
        ' of target row.
        sql += "  where " & "tb1.NENDO =  '" & FiscalYear & "' " & " and  " & "tb1.TCD =  " & PrefectureNumber.ToString & " " & " and " & " ((tb1.HCD =  " & InsurerNumber.ToString() & " " & " and " & "  " & gikbn1.ToString() & " = 0)" & " or ( " & "(select SEL from 保険者マスタ where " & " TCD = tb1.TCD " & " and " & " HCD = tb1.HCD)" & "  = 1 " & " and " & "  " & gikbn1.ToString() & "= 1)) and " & " tb1.NENDO = tb2.NENDO " & " and " & " tb1.TCD = tb2.TCD " & " and " & " tb1.HCD = tb2.HCD " & " and " & " tb2.DIV >= 10 " & " and " & " tb2.DIV <= 18 " & " and " & " tb1.DIV = 02"
        Try

            myreader = _database.ExecuteSql2(sql)
            ' With no rows the loop is skipped and the function still returns True.
            If myreader.HasRows = True Then

                ' One JISY07031 row can pair with several work rows that have different DIV
                ' values. Each pair issues its own UPDATE to the same PKSEQ and fills a different
                ' slot, so all of them are kept.
                Do Until myreader.Read = False

                    JJJ0010_J0041 = myreader("tb2_J0041")           '共通審査分(BE+BF)の件数
                    ' Rounded to 4 decimal places before writing, for example 1.234567 becomes
                    ' 1.2346 if ROUND_OFF rounds half up.
                    JJJ0010_J0044 = _common.Round(myreader("tb2_J0044"), 4, enmRoundType.ROUND_OFF)

                    JJJ0010_J0045 = myreader("tb2_J0045")
                    ''共通                                                                                                                                                    '更新SQLの生成
                    strSQL = "UPDATE JISY07031 SET "
                    ' The key columns and the groups below are written back with the values just
                    ' read, so they stay unchanged. Only the slot columns added after them change.
                    strSQL += " NENDO =  " & "'" & myreader("tb1_NENDO") & "'"
                    strSQL += ",TCD =  " & myreader("tb1_TCD")
                    strSQL += ",HCD =  " & myreader("tb1_HCD")
                    strSQL += ",DIV =  " & myreader("tb1_DIV")
                    ' CHKKEY is text, so embedded single quotes are doubled to keep the literal
                    ' intact. Numeric columns are concatenated unquoted.
                    strSQL += ",CHKKEY =  " & "'" & myreader("tb1_CHKKEY").ToString().Replace("'", "''") & "'"
                    ' The J2042, J2047 and J2048 groups are copied for all nine slots, whatever
                    ' the DIV.
                    strSQL += ",J204201 =  " & myreader("tb1_J204201")
                    strSQL += ",J204202 =  " & myreader("tb1_J204202")
                    strSQL += ",J204203 =  " & myreader("tb1_J204203")
                    strSQL += ",J204204 =  " & myreader("tb1_J204204")
                    strSQL += ",J204205 =  " & myreader("tb1_J204205")
                    strSQL += ",J204206 =  " & myreader("tb1_J204206")
                    strSQL += ",J204207 =  " & myreader("tb1_J204207")
                    strSQL += ",J204208 =  " & myreader("tb1_J204208")
                    strSQL += ",J204209 =  " & myreader("tb1_J204209")
                    strSQL += ",J204701 =  " & myreader("tb1_J204701")
                    strSQL += ",J204702 =  " & myreader("tb1_J204702")
                    strSQL += ",J204703 =  " & myreader("tb1_J204703")
                    strSQL += ",J204704 =  " & myreader("tb1_J204704")
                    strSQL += ",J204705 =  " & myreader("tb1_J204705")
                    strSQL += ",J204706 =  " & myreader("tb1_J204706")
                    strSQL += ",J204707 =  " & myreader("tb1_J204707")
                    strSQL += ",J204708 =  " & myreader("tb1_J204708")
                    strSQL += ",J204709 =  " & myreader("tb1_J204709")
                    strSQL += ",J204801 =  " & myreader("tb1_J204801")
                    strSQL += ",J204802 =  " & myreader("tb1_J204802")
                    strSQL += ",J204803 =  " & myreader("tb1_J204803")
                    strSQL += ",J204804 =  " & myreader("tb1_J204804")
                    strSQL += ",J204805 =  " & myreader("tb1_J204805")
                    strSQL += ",J204806 =  " & myreader("tb1_J204806")
                    strSQL += ",J204807 =  " & myreader("tb1_J204807")
                    strSQL += ",J204808 =  " & myreader("tb1_J204808")
                    strSQL += ",J204809 =  " & myreader("tb1_J204809")

                    '10,20,30の[貴組合]の値を更新する
                    Dim j As Integer = myreader("tb2_DIV") - 9

                    ' Slot j is tb2_DIV minus 9, written with two digits. For example, DIV 13
                    ' gives j = 4, so this sets J200104, and the lines below set J200204, J200304
                    ' and so on up to J204504.
                    strSQL += ",J2001" & j.ToString("d2") & "=" & "'" & myreader("tb2_J0001").ToString().Replace("'", "''") & "'"
                    strSQL += ",J2002" & j.ToString("d2") & "=" & "'" & myreader("tb2_J0002").ToString().Replace("'", "''") & "'"
                    strSQL += ",J2003" & j.ToString("d2") & "=" & "'" & myreader("tb2_J0003").ToString().Replace("'", "''") & "'"
                    strSQL += ",J2004" & j.ToString("d2") & "=" & "'" & myreader("tb2_J0004").ToString().Replace("'", "''") & "'"

                    ' J0001 to J0004 and J0040 are written as quoted text with quotes doubled.
                    ' J0041, J0044 and J0045 below go in as bare numbers.
                    strSQL += ",J2040" & j.ToString("d2") & "=" & "'" & myreader("tb2_J0040").ToString().Replace("'", "''") & "'"
                    ' J0041 holds the count for the shared review part, in line with its source
                    ' comment.
                    strSQL += ",J2041" & j.ToString("d2") & "=" & JJJ0010_J0041
                    '報告書の文字がおかしいために変更
                    strSQL += ",J2044" & j.ToString("d2") & "=" & JJJ0010_J0044
                    strSQL += ",J2045" & j.ToString("d2") & "=" & JJJ0010_J0045

                    ' PKSEQ alone identifies the target row. The trailing semicolon ends the
                    ' single statement.
                    strSQL += " where PKSEQ = " & myreader("tb1_PKSEQ") & ";"
                    ' Each UPDATE runs immediately, while the reader is still open on the select
                    ' result. Rows updated earlier in the loop stay updated if a later row fails.
                    _database.ExecuteSql(strSQL)
                Loop

            End If
            ' Reached after every joined row has been processed or when there were none. Exit
            ' Function leaves before the Catch, and the Finally still runs.
            J06031Z更23 = True
            Exit Function
        Catch ex As Exception
            ' The error is rethrown with the method name prefixed and the original exception kept
            ' as InnerException, so the caller sees which step failed.
            Throw New Exception("J06031Z更23 " & ex.Message, ex)
        Finally
            ' The reader is disposed on both success and failure. The null check covers a failure
            ' inside ExecuteSql2 before any reader was assigned.
            If myreader IsNot Nothing Then
                myreader.Dispose()
            End If
        End Try
    End Function

End Class
