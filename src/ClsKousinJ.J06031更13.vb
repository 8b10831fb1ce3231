' Copies per-division figures from the work table JISY07WK into numbered column slots of the
' matching division-00 row of JISY07031, for the current fiscal year and prefecture. One SELECT
' joins the two tables on year, prefecture code and insurer code. Each joined row then drives one
' UPDATE, keyed by PKSEQ, that writes the work row's values into the column group whose last two
' digits equal the work row's DIV. Several work rows for the same target row therefore fill
' different slots of that row through separate updates. The scope comes from the class state
' FiscalYear, PrefectureNumber and InsurerNumber plus the gikbn1 argument, and both statements run
' through _database.
Option Strict Off
Option Explicit On

Imports System.Data.OleDb
Imports System.Data.Odbc
Imports VB = Microsoft.VisualBasic
Imports System.Security.Cryptography

Partial Public Class ClsKousinJ

    '更新対象保健者
    '================================================
    '  　管理情報の世帯単位特別（高額療養費）更新
    '================================================
    Function J06031更13(gikbn1 As Integer) As Boolean
        ' Declared outside the Try so the Finally block can dispose the reader whether the loop
        ' completes or throws.
        Dim dbLastRead As OdbcDataReader = Nothing
        Dim sql As String
        ' Working copies of the count, the rounded value and the amount from the current work row,
        ' reassigned on every row.
        Dim Tb2_J0041 As Decimal
        Dim Tb2_J0044 As Decimal
        Dim Tb2_J0045 As Decimal

        ' Holds the work row's DIV, which picks the two-digit suffix of the target columns.
        Dim index As Integer
        Dim wUpsql As String

        ' This False default is never what the caller receives: success sets True and any failure
        ' rethrows, so callers see either True or an exception.
        J06031更13 = False

        ' Every column is aliased with its table prefix so same-named columns from both tables,
        ' such as DIV, can be read separately as tb1_DIV and tb2_DIV.
        sql = "select "
        sql = sql & " tb1.PKSEQ as tb1_PKSEQ"
        sql = sql & ",tb1.NENDO as tb1_NENDO"
        sql = sql & ",tb1.TUKI as tb1_TUKI"
        sql = sql & ",tb1.TCD as tb1_TCD"
        sql = sql & ",tb1.HCD as tb1_HCD"
        sql = sql & ",tb1.DIV as tb1_DIV"
        sql = sql & ",tb1.CHKKEY as tb1_CHKKEY"
        sql = sql & ",tb1.J100101 as tb1_J100101"
        sql = sql & ",tb1.J100102 as tb1_J100102"
        sql = sql & ",tb1.J100103 as tb1_J100103"
        sql = sql & ",tb1.J100104 as tb1_J100104"
        sql = sql & ",tb1.J100105 as tb1_J100105"
        sql = sql & ",tb1.J100106 as tb1_J100106"
        sql = sql & ",tb1.J100107 as tb1_J100107"
        sql = sql & ",tb1.J100108 as tb1_J100108"
        sql = sql & ",tb1.J100109 as tb1_J100109"
        sql = sql & ",tb1.J100201 as tb1_J100201"
        sql = sql & ",tb1.J100202 as tb1_J100202"
        sql = sql & ",tb1.J100203 as tb1_J100203"
        sql = sql & ",tb1.J100204 as tb1_J100204"
        sql = sql & ",tb1.J100205 as tb1_J100205"
        sql = sql & ",tb1.J100206 as tb1_J100206"
        sql = sql & ",tb1.J100207 as tb1_J100207"
        sql = sql & ",tb1.J100208 as tb1_J100208"
        sql = sql & ",tb1.J100209 as tb1_J100209"
        sql = sql & ",tb1.J100301 as tb1_J100301"
        sql = sql & ",tb1.J100302 as tb1_J100302"
        sql = sql & ",tb1.J100303 as tb1_J100303"
        sql = sql & ",tb1.J100304 as tb1_J100304"
        sql = sql & ",tb1.J100305 as tb1_J100305"
        sql = sql & ",tb1.J100306 as tb1_J100306"
        sql = sql & ",tb1.J100307 as tb1_J100307"
        sql = sql & ",tb1.J100308 as tb1_J100308"
        sql = sql & ",tb1.J100309 as tb1_J100309"
        sql = sql & ",tb1.J100401 as tb1_J100401"
        sql = sql & ",tb1.J100402 as tb1_J100402"
        sql = sql & ",tb1.J100403 as tb1_J100403"
        sql = sql & ",tb1.J100404 as tb1_J100404"
        sql = sql & ",tb1.J100405 as tb1_J100405"
        sql = sql & ",tb1.J100406 as tb1_J100406"
        sql = sql & ",tb1.J100407 as tb1_J100407"
        sql = sql & ",tb1.J100408 as tb1_J100408"
        sql = sql & ",tb1.J100409 as tb1_J100409"
        sql = sql & ",tb1.J104001 as tb1_J104001"
        sql = sql & ",tb1.J104002 as tb1_J104002"
        sql = sql & ",tb1.J104003 as tb1_J104003"
        sql = sql & ",tb1.J104004 as tb1_J104004"
        sql = sql & ",tb1.J104005 as tb1_J104005"
        sql = sql & ",tb1.J104006 as tb1_J104006"
        sql = sql & ",tb1.J104007 as tb1_J104007"
        sql = sql & ",tb1.J104008 as tb1_J104008"
        sql = sql & ",tb1.J104009 as tb1_J104009"
        sql = sql & ",tb1.J104101 as tb1_J104101"
        sql = sql & ",tb1.J104102 as tb1_J104102"
        sql = sql & ",tb1.J104103 as tb1_J104103"
        sql = sql & ",tb1.J104104 as tb1_J104104"
        sql = sql & ",tb1.J104105 as tb1_J104105"
        sql = sql & ",tb1.J104106 as tb1_J104106"
        sql = sql & ",tb1.J104107 as tb1_J104107"
        sql = sql & ",tb1.J104108 as tb1_J104108"
        sql = sql & ",tb1.J104109 as tb1_J104109"
        sql = sql & ",tb1.J104201 as tb1_J104201"
        sql = sql & ",tb1.J104202 as tb1_J104202"
        sql = sql & ",tb1.J104203 as tb1_J104203"
        sql = sql & ",tb1.J104204 as tb1_J104204"
        sql = sql & ",tb1.J104205 as tb1_J104205"
        sql = sql & ",tb1.J104206 as tb1_J104206"
        sql = sql & ",tb1.J104207 as tb1_J104207"
        sql = sql & ",tb1.J104208 as tb1_J104208"
        sql = sql & ",tb1.J104209 as tb1_J104209"
        sql = sql & ",tb1.J104401 as tb1_J104401"
        sql = sql & ",tb1.J104402 as tb1_J104402"
        sql = sql & ",tb1.J104403 as tb1_J104403"
        sql = sql & ",tb1.J104404 as tb1_J104404"
        sql = sql & ",tb1.J104405 as tb1_J104405"
        sql = sql & ",tb1.J104406 as tb1_J104406"
        sql = sql & ",tb1.J104407 as tb1_J104407"
        sql = sql & ",tb1.J104408 as tb1_J104408"
        sql = sql & ",tb1.J104409 as tb1_J104409"
        sql = sql & ",tb1.J104501 as tb1_J104501"
        sql = sql & ",tb1.J104502 as tb1_J104502"
        sql = sql & ",tb1.J104503 as tb1_J104503"
        sql = sql & ",tb1.J104504 as tb1_J104504"
        sql = sql & ",tb1.J104505 as tb1_J104505"
        sql = sql & ",tb1.J104506 as tb1_J104506"
        sql = sql & ",tb1.J104507 as tb1_J104507"
        sql = sql & ",tb1.J104508 as tb1_J104508"
        sql = sql & ",tb1.J104509 as tb1_J104509"
        sql = sql & ",tb1.J104701 as tb1_J104701"
        sql = sql & ",tb1.J104702 as tb1_J104702"
        sql = sql & ",tb1.J104703 as tb1_J104703"
        sql = sql & ",tb1.J104704 as tb1_J104704"
        sql = sql & ",tb1.J104705 as tb1_J104705"
        sql = sql & ",tb1.J104706 as tb1_J104706"
        sql = sql & ",tb1.J104707 as tb1_J104707"
        sql = sql & ",tb1.J104708 as tb1_J104708"
        sql = sql & ",tb1.J104709 as tb1_J104709"
        sql = sql & ",tb1.J104801 as tb1_J104801"
        sql = sql & ",tb1.J104802 as tb1_J104802"
        sql = sql & ",tb1.J104803 as tb1_J104803"
        sql = sql & ",tb1.J104804 as tb1_J104804"
        sql = sql & ",tb1.J104805 as tb1_J104805"
        sql = sql & ",tb1.J104806 as tb1_J104806"
        sql = sql & ",tb1.J104807 as tb1_J104807"
        sql = sql & ",tb1.J104808 as tb1_J104808"
        sql = sql & ",tb1.J104809 as tb1_J104809"
        sql = sql & ",tb2.DIV as tb2_DIV"
        sql = sql & ",tb2.J0001 as tb2_J0001"
        sql = sql & ",tb2.J0002 as tb2_J0002"
        sql = sql & ",tb2.J0003 as tb2_J0003"
        sql = sql & ",tb2.J0004 as tb2_J0004"
        sql = sql & ",tb2.J0040 as tb2_J0040"
        sql = sql & ",tb2.J0041 as tb2_J0041"
        sql = sql & ",tb2.J0044 as tb2_J0044"
        sql = sql & ",tb2.J0045 as tb2_J0045"
        sql = sql & " from JISY07031 as tb1 inner join JISY07WK as tb2 on tb1.NENDO =  tb2.NENDO and tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD"
        ' gikbn1 is written into the SQL as a literal, so it decides which OR branch can hold: 0
        ' limits the run to InsurerNumber, and 1 takes every insurer whose 保険者マスタ row has SEL = 1.
        ' Any other value matches no row; the loop is then skipped and the function still returns
        ' True. Only division-00 target rows are joined, and only work rows with DIV up to 9.
        sql = sql & "  where tb1.NENDO =  '" & FiscalYear & "' " & " and  tb1.TCD =  " & PrefectureNumber.ToString & " " & " and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0) or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1))" & " and  tb1.NENDO = tb2.NENDO " & " and  tb1.TCD = tb2.TCD " & " and  tb1.HCD = tb2.HCD " & " and  tb1.DIV = 00 and tb2.DIV <= 9"

        Try
            ' The reader returned here stays open while each UPDATE is issued through ExecuteSql.
            dbLastRead = _database.ExecuteSql2(sql)
            ' With no matching rows nothing is written and the method still reports success.
            If dbLastRead.HasRows Then
                Do While dbLastRead.Read

                    ' With Option Strict Off the field is converted implicitly, so a NULL in J0041
                    ' or J0045 fails the conversion and ends the whole run through the Catch.
                    Tb2_J0041 = dbLastRead.Item("tb2_J0041")       '件数
                    ' Only J0044 is passed through CDec and _common.Round with 4 digits and
                    ' ROUND_OFF before being written; the count and amount are written as read.
                    Tb2_J0044 = _common.Round(CDec(dbLastRead.Item("tb2_J0044")), 4, enmRoundType.ROUND_OFF)
                    Tb2_J0045 = dbLastRead.Item("tb2_J0045")       '金額

                    '更新準備
                    wUpsql = "UPDATE JISY07031 SET "
                    ' The key columns, CHKKEY and the J1042, J1047 and J1048 groups are set to the
                    ' values just read from this same tb1 row, so the UPDATE leaves them
                    ' unchanged. Only the DIV-indexed slots added below receive new values.
                    wUpsql = wUpsql & " NENDO =  " & "'" & dbLastRead.Item("tb1_NENDO") & "'"
                    wUpsql = wUpsql & ",TCD =  " & dbLastRead.Item("tb1_TCD")
                    wUpsql = wUpsql & ",HCD =  " & dbLastRead.Item("tb1_HCD")
                    wUpsql = wUpsql & ",DIV =  " & dbLastRead.Item("tb1_DIV")
                    ' Single quotes are doubled so an apostrophe inside the value stays within the
                    ' SQL literal; for example O'Neil is written as 'O''Neil'.
                    wUpsql = wUpsql & ",CHKKEY =  " & "'" & dbLastRead.Item("tb1_CHKKEY").ToString.Replace("'", "''") & "'"
                    ' Numeric columns are concatenated without quotes, using the string form of
                    ' the value the reader returned.
                    wUpsql = wUpsql & ",J104201 =  " & dbLastRead.Item("tb1_J104201")
                    wUpsql = wUpsql & ",J104202 =  " & dbLastRead.Item("tb1_J104202")
                    wUpsql = wUpsql & ",J104203 =  " & dbLastRead.Item("tb1_J104203")
                    wUpsql = wUpsql & ",J104204 =  " & dbLastRead.Item("tb1_J104204")
                    wUpsql = wUpsql & ",J104205 =  " & dbLastRead.Item("tb1_J104205")
                    wUpsql = wUpsql & ",J104206 =  " & dbLastRead.Item("tb1_J104206")
                    wUpsql = wUpsql & ",J104207 =  " & dbLastRead.Item("tb1_J104207")
                    wUpsql = wUpsql & ",J104208 =  " & dbLastRead.Item("tb1_J104208")
                    wUpsql = wUpsql & ",J104209 =  " & dbLastRead.Item("tb1_J104209")
                    wUpsql = wUpsql & ",J104701 =  " & dbLastRead.Item("tb1_J104701")
                    wUpsql = wUpsql & ",J104702 =  " & dbLastRead.Item("tb1_J104702")
                    wUpsql = wUpsql & ",J104703 =  " & dbLastRead.Item("tb1_J104703")
                    wUpsql = wUpsql & ",J104704 =  " & dbLastRead.Item("tb1_J104704")
                    wUpsql = wUpsql & ",J104705 =  " & dbLastRead.Item("tb1_J104705")
                    wUpsql = wUpsql & ",J104706 =  " & dbLastRead.Item("tb1_J104706")
                    wUpsql = wUpsql & ",J104707 =  " & dbLastRead.Item("tb1_J104707")
                    wUpsql = wUpsql & ",J104708 =  " & dbLastRead.Item("tb1_J104708")
                    wUpsql = wUpsql & ",J104709 =  " & dbLastRead.Item("tb1_J104709")
                    wUpsql = wUpsql & ",J104801 =  " & dbLastRead.Item("tb1_J104801")
                    wUpsql = wUpsql & ",J104802 =  " & dbLastRead.Item("tb1_J104802")
                    wUpsql = wUpsql & ",J104803 =  " & dbLastRead.Item("tb1_J104803")
                    wUpsql = wUpsql & ",J104804 =  " & dbLastRead.Item("tb1_J104804")
                    wUpsql = wUpsql & ",J104805 =  " & dbLastRead.Item("tb1_J104805")
                    wUpsql = wUpsql & ",J104806 =  " & dbLastRead.Item("tb1_J104806")
                    wUpsql = wUpsql & ",J104807 =  " & dbLastRead.Item("tb1_J104807")
                    wUpsql = wUpsql & ",J104808 =  " & dbLastRead.Item("tb1_J104808")
                    wUpsql = wUpsql & ",J104809 =  " & dbLastRead.Item("tb1_J104809")


                    ' Formatting with "d2" gives a two-digit suffix. For example, DIV 3 becomes
                    ' "03", so the prefix J1001 becomes J100103. The DIV <= 9 filter keeps the
                    ' suffix within 00 to 09.
                    index = dbLastRead.Item("tb2_DIV")
                    ' The five text fields J0001 to J0004 and J0040 go into quoted slot columns
                    ' with the same doubled-quote handling as CHKKEY.
                    wUpsql = wUpsql & ",J1001" & index.ToString("d2") & "=" & "'" & dbLastRead.Item("tb2_J0001").ToString.Replace("'", "''") & "'"
                    wUpsql = wUpsql & ",J1002" & index.ToString("d2") & "=" & "'" & dbLastRead.Item("tb2_J0002").ToString.Replace("'", "''") & "'"
                    wUpsql = wUpsql & ",J1003" & index.ToString("d2") & "=" & "'" & dbLastRead.Item("tb2_J0003").ToString.Replace("'", "''") & "'"
                    wUpsql = wUpsql & ",J1004" & index.ToString("d2") & "=" & "'" & dbLastRead.Item("tb2_J0004").ToString.Replace("'", "''") & "'"
                    wUpsql = wUpsql & ",J1040" & index.ToString("d2") & "=" & "'" & dbLastRead.Item("tb2_J0040").ToString.Replace("'", "''") & "'"

                    ' The three figures go into the J1041, J1044 and J1045 slots unquoted, as the
                    ' Decimal's string form.
                    wUpsql = wUpsql & ",J1041" & index.ToString("d2") & "=" & Tb2_J0041
                    wUpsql = wUpsql & ",J1044" & index.ToString("d2") & "=" & Tb2_J0044
                    wUpsql = wUpsql & ",J1045" & index.ToString("d2") & "=" & Tb2_J0045

                    ' PKSEQ alone identifies the tb1 row to change, so each statement touches
                    ' exactly the row the joined result came from.
                    wUpsql = wUpsql & " where PKSEQ = " & dbLastRead.Item("tb1_PKSEQ") & ";"
                    ' Runs once per joined row, so a target with several work rows is updated
                    ' several times, each time filling one more slot.
                    _database.ExecuteSql(wUpsql)
                Loop
            End If

            '正常終了
            J06031更13 = True

        Catch ex As Exception
            ' The message is prefixed with the method name and the original exception is kept as
            ' InnerException, so callers can tell which update step failed.
            Throw New Exception("J06031更13 " & ex.Message, ex)
        Finally
            ' The reader is disposed on both the success and the failure path.
            If dbLastRead IsNot Nothing Then
                dbLastRead.Dispose()
            End If
        End Try


    End Function
End Class
