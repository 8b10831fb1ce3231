' Resets one group of fields in the JISY07031 table for the current fiscal year and prefecture,
' either for a single insurer or for every insurer flagged in the insurer master, depending on the
' argument. The method reads the matching DIV 0 rows through an ODBC reader. For each row it
' builds and runs an UPDATE keyed on PKSEQ. That update sets the J1001–J1004 and J1040 groups to
' empty strings, sets the J1041, J1044 and J1045 groups to zero, and writes the J1042, J1047 and
' J1048 groups back with the values just read. It depends on the class members FiscalYear,
' PrefectureNumber, InsurerNumber and _database being set before it is called.
Imports System.Data.Odbc


Partial Public Class ClsKousinJ

    '----------------------------------------------------------------------
    Public Function J06031更12(gikbn1 As Integer) As Boolean
        ' The reader is declared outside the Try so the Finally block can dispose it even when the
        ' query or an update throws.
        Dim reader As OdbcDataReader = Nothing
        ' Stays False only until the loop finishes; since every failure is rethrown, a caller sees
        ' either True or an exception.
        Dim result As Boolean = False
        ' Each column is aliased with a tb1_ prefix, and the update loop reads values back by
        ' these aliases, so renaming an alias here means changing the matching reader lookup
        ' below.
        Dim sql As String = "select "
        sql += " tb1.PKSEQ as tb1_PKSEQ"
        sql += ",tb1.NENDO as tb1_NENDO"
        sql += ",tb1.TUKI as tb1_TUKI"
        sql += ",tb1.TCD as tb1_TCD"
        sql += ",tb1.HCD as tb1_HCD"
        sql += ",tb1.DIV as tb1_DIV"
        sql += ",tb1.CHKKEY as tb1_CHKKEY"
        sql += ",tb1.J100101 as tb1_J100101"
        sql += ",tb1.J100102 as tb1_J100102"
        sql += ",tb1.J100103 as tb1_J100103"
        sql += ",tb1.J100104 as tb1_J100104"
        sql += ",tb1.J100105 as tb1_J100105"
        sql += ",tb1.J100106 as tb1_J100106"
        sql += ",tb1.J100107 as tb1_J100107"
        sql += ",tb1.J100108 as tb1_J100108"
        sql += ",tb1.J100109 as tb1_J100109"
        sql += ",tb1.J100201 as tb1_J100201"
        sql += ",tb1.J100202 as tb1_J100202"
        sql += ",tb1.J100203 as tb1_J100203"
        sql += ",tb1.J100204 as tb1_J100204"
        sql += ",tb1.J100205 as tb1_J100205"
        sql += ",tb1.J100206 as tb1_J100206"
        sql += ",tb1.J100207 as tb1_J100207"
        sql += ",tb1.J100208 as tb1_J100208"
        sql += ",tb1.J100209 as tb1_J100209"
        sql += ",tb1.J100301 as tb1_J100301"
        sql += ",tb1.J100302 as tb1_J100302"
        sql += ",tb1.J100303 as tb1_J100303"
        sql += ",tb1.J100304 as tb1_J100304"
        sql += ",tb1.J100305 as tb1_J100305"
        sql += ",tb1.J100306 as tb1_J100306"
        sql += ",tb1.J100307 as tb1_J100307"
        sql += ",tb1.J100308 as tb1_J100308"
        sql += ",tb1.J100309 as tb1_J100309"
        sql += ",tb1.J100401 as tb1_J100401"
        sql += ",tb1.J100402 as tb1_J100402"
        sql += ",tb1.J100403 as tb1_J100403"
        sql += ",tb1.J100404 as tb1_J100404"
        sql += ",tb1.J100405 as tb1_J100405"
        sql += ",tb1.J100406 as tb1_J100406"
        sql += ",tb1.J100407 as tb1_J100407"
        sql += ",tb1.J100408 as tb1_J100408"
        sql += ",tb1.J100409 as tb1_J100409"
        sql += ",tb1.J104001 as tb1_J104001"
        sql += ",tb1.J104002 as tb1_J104002"
        sql += ",tb1.J104003 as tb1_J104003"
        sql += ",tb1.J104004 as tb1_J104004"
        sql += ",tb1.J104005 as tb1_J104005"
        sql += ",tb1.J104006 as tb1_J104006"
        sql += ",tb1.J104007 as tb1_J104007"
        sql += ",tb1.J104008 as tb1_J104008"
        sql += ",tb1.J104009 as tb1_J104009"
        sql += ",tb1.J104101 as tb1_J104101"
        sql += ",tb1.J104102 as tb1_J104102"
        sql += ",tb1.J104103 as tb1_J104103"
        sql += ",tb1.J104104 as tb1_J104104"
        sql += ",tb1.J104105 as tb1_J104105"
        sql += ",tb1.J104106 as tb1_J104106"
        sql += ",tb1.J104107 as tb1_J104107"
        sql += ",tb1.J104108 as tb1_J104108"
        sql += ",tb1.J104109 as tb1_J104109"
        sql += ",tb1.J104201 as tb1_J104201"
        sql += ",tb1.J104202 as tb1_J104202"
        sql += ",tb1.J104203 as tb1_J104203"
        sql += ",tb1.J104204 as tb1_J104204"
        sql += ",tb1.J104205 as tb1_J104205"
        sql += ",tb1.J104206 as tb1_J104206"
        sql += ",tb1.J104207 as tb1_J104207"
        sql += ",tb1.J104208 as tb1_J104208"
        sql += ",tb1.J104209 as tb1_J104209"
        sql += ",tb1.J104401 as tb1_J104401"
        sql += ",tb1.J104402 as tb1_J104402"
        sql += ",tb1.J104403 as tb1_J104403"
        sql += ",tb1.J104404 as tb1_J104404"
        sql += ",tb1.J104405 as tb1_J104405"
        sql += ",tb1.J104406 as tb1_J104406"
        sql += ",tb1.J104407 as tb1_J104407"
        sql += ",tb1.J104408 as tb1_J104408"
        sql += ",tb1.J104409 as tb1_J104409"
        sql += ",tb1.J104501 as tb1_J104501"
        sql += ",tb1.J104502 as tb1_J104502"
        sql += ",tb1.J104503 as tb1_J104503"
        sql += ",tb1.J104504 as tb1_J104504"
        sql += ",tb1.J104505 as tb1_J104505"
        sql += ",tb1.J104506 as tb1_J104506"
        sql += ",tb1.J104507 as tb1_J104507"
        sql += ",tb1.J104508 as tb1_J104508"
        sql += ",tb1.J104509 as tb1_J104509"
        sql += ",tb1.J104701 as tb1_J104701"
        sql += ",tb1.J104702 as tb1_J104702"
        sql += ",tb1.J104703 as tb1_J104703"
        sql += ",tb1.J104704 as tb1_J104704"
        sql += ",tb1.J104705 as tb1_J104705"
        sql += ",tb1.J104706 as tb1_J104706"
        sql += ",tb1.J104707 as tb1_J104707"
        sql += ",tb1.J104708 as tb1_J104708"
        sql += ",tb1.J104709 as tb1_J104709"
        sql += ",tb1.J104801 as tb1_J104801"
        sql += ",tb1.J104802 as tb1_J104802"
        sql += ",tb1.J104803 as tb1_J104803"
        sql += ",tb1.J104804 as tb1_J104804"
        sql += ",tb1.J104805 as tb1_J104805"
        sql += ",tb1.J104806 as tb1_J104806"
        sql += ",tb1.J104807 as tb1_J104807"
        sql += ",tb1.J104808 as tb1_J104808"
        sql += ",tb1.J104809 as tb1_J104809"
        sql += " from JISY07031 as tb1"
        ' gikbn1 is compared inside the SQL itself to pick one of two branches. With gikbn1 = 0
        ' the left branch becomes "0 = 0", and only rows whose HCD equals InsurerNumber match.
        ' With gikbn1 = 1 the right branch becomes "1= 1", and rows for any HCD match as long as
        ' the 保険者マスタ row with the same TCD and HCD has SEL = 1. Any other value, such as 2, makes
        ' both branches false, so nothing is selected and the method still returns True.
        ' FiscalYear is quoted while the numbers are inserted bare, and DIV = 00 compares against
        ' zero.
        sql += "  where tb1.NENDO =  '" & FiscalYear & "'  and  tb1.TCD =  " & PrefectureNumber.ToString & "  and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0) or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1))  and  tb1.DIV = 00 "
        Try
            Dim updateSql As String
            ' ExecuteSql2 returns an open reader over the selection; the updates below go through
            ' ExecuteSql one at a time while this reader is still positioned on the current row.
            reader = _database.ExecuteSql2(sql)
            ' With no matching rows the loop is skipped and the method still reports success.
            If reader.HasRows Then
                While reader.Read()
                    ' updateSql is reassigned here rather than appended to, so each row gets a
                    ' fresh statement and nothing carries over from the previous one.
                    updateSql = "UPDATE JISY07031 SET "
                    ' The key columns NENDO, TCD, HCD and DIV are written back with the values
                    ' just read, so they do not change; NENDO keeps its quotes to match how it is
                    ' compared in the select.
                    updateSql += " NENDO =  '" & reader("tb1_NENDO") & "'"
                    updateSql += ",TCD =  " & reader("tb1_TCD")
                    updateSql += ",HCD =  " & reader("tb1_HCD")
                    updateSql += ",DIV =  " & reader("tb1_DIV")
                    ' CHKKEY is the only read value that is escaped: each single quote is doubled,
                    ' so a key such as A'B is written as 'A''B'.
                    updateSql += ",CHKKEY =  '" & reader("tb1_CHKKEY").ToString.Replace("'", "''") & "'"
                    ' The nine-column groups (suffixes 01 through 09) from J1001 through J1004 and
                    ' J1040 are cleared to empty strings.
                    updateSql += ",J100101 =  ''"
                    updateSql += ",J100102 =  ''"
                    updateSql += ",J100103 =  ''"
                    updateSql += ",J100104 =  ''"
                    updateSql += ",J100105 =  ''"
                    updateSql += ",J100106 =  ''"
                    updateSql += ",J100107 =  ''"
                    updateSql += ",J100108 =  ''"
                    updateSql += ",J100109 =  ''"
                    updateSql += ",J100201 =  ''"
                    updateSql += ",J100202 =  ''"
                    updateSql += ",J100203 =  ''"
                    updateSql += ",J100204 =  ''"
                    updateSql += ",J100205 =  ''"
                    updateSql += ",J100206 =  ''"
                    updateSql += ",J100207 =  ''"
                    updateSql += ",J100208 =  ''"
                    updateSql += ",J100209 =  ''"
                    updateSql += ",J100301 =  ''"
                    updateSql += ",J100302 =  ''"
                    updateSql += ",J100303 =  ''"
                    updateSql += ",J100304 =  ''"
                    updateSql += ",J100305 =  ''"
                    updateSql += ",J100306 =  ''"
                    updateSql += ",J100307 =  ''"
                    updateSql += ",J100308 =  ''"
                    updateSql += ",J100309 =  ''"
                    updateSql += ",J100401 =  ''"
                    updateSql += ",J100402 =  ''"
                    updateSql += ",J100403 =  ''"
                    updateSql += ",J100404 =  ''"
                    updateSql += ",J100405 =  ''"
                    updateSql += ",J100406 =  ''"
                    updateSql += ",J100407 =  ''"
                    updateSql += ",J100408 =  ''"
                    updateSql += ",J100409 =  ''"
                    updateSql += ",J104001 =  ''"
                    updateSql += ",J104002 =  ''"
                    updateSql += ",J104003 =  ''"
                    updateSql += ",J104004 =  ''"
                    updateSql += ",J104005 =  ''"
                    updateSql += ",J104006 =  ''"
                    updateSql += ",J104007 =  ''"
                    updateSql += ",J104008 =  ''"
                    updateSql += ",J104009 =  ''"
                    ' The J1041 group is set to zero; the & 0 concatenates the digit 0 into the
                    ' SQL text.
                    updateSql += ",J104101 =  " & 0
                    updateSql += ",J104102 =  " & 0
                    updateSql += ",J104103 =  " & 0
                    updateSql += ",J104104 =  " & 0
                    updateSql += ",J104105 =  " & 0
                    updateSql += ",J104106 =  " & 0
                    updateSql += ",J104107 =  " & 0
                    updateSql += ",J104108 =  " & 0
                    updateSql += ",J104109 =  " & 0
                    ' J1042 values are copied back unchanged from the row just read and are
                    ' inserted unquoted, as they came from the reader.
                    updateSql += ",J104201 =  " & reader("tb1_J104201")
                    updateSql += ",J104202 =  " & reader("tb1_J104202")
                    updateSql += ",J104203 =  " & reader("tb1_J104203")
                    updateSql += ",J104204 =  " & reader("tb1_J104204")
                    updateSql += ",J104205 =  " & reader("tb1_J104205")
                    updateSql += ",J104206 =  " & reader("tb1_J104206")
                    updateSql += ",J104207 =  " & reader("tb1_J104207")
                    updateSql += ",J104208 =  " & reader("tb1_J104208")
                    updateSql += ",J104209 =  " & reader("tb1_J104209")
                    ' The J1044 and J1045 groups are zeroed the same way as J1041.
                    updateSql += ",J104401 =  " & 0
                    updateSql += ",J104402 =  " & 0
                    updateSql += ",J104403 =  " & 0
                    updateSql += ",J104404 =  " & 0
                    updateSql += ",J104405 =  " & 0
                    updateSql += ",J104406 =  " & 0
                    updateSql += ",J104407 =  " & 0
                    updateSql += ",J104408 =  " & 0
                    updateSql += ",J104409 =  " & 0
                    updateSql += ",J104501 =  " & 0
                    updateSql += ",J104502 =  " & 0
                    updateSql += ",J104503 =  " & 0
                    updateSql += ",J104504 =  " & 0
                    updateSql += ",J104505 =  " & 0
                    updateSql += ",J104506 =  " & 0
                    updateSql += ",J104507 =  " & 0
                    updateSql += ",J104508 =  " & 0
                    updateSql += ",J104509 =  " & 0
                    ' J1047 and J1048 are also written back with their current values, so among
                    ' the J104 columns only the 40, 41, 44 and 45 groups actually change.
                    updateSql += ",J104701 =  " & reader("tb1_J104701")
                    updateSql += ",J104702 =  " & reader("tb1_J104702")
                    updateSql += ",J104703 =  " & reader("tb1_J104703")
                    updateSql += ",J104704 =  " & reader("tb1_J104704")
                    updateSql += ",J104705 =  " & reader("tb1_J104705")
                    updateSql += ",J104706 =  " & reader("tb1_J104706")
                    updateSql += ",J104707 =  " & reader("tb1_J104707")
                    updateSql += ",J104708 =  " & reader("tb1_J104708")
                    updateSql += ",J104709 =  " & reader("tb1_J104709")
                    updateSql += ",J104801 =  " & reader("tb1_J104801")
                    updateSql += ",J104802 =  " & reader("tb1_J104802")
                    updateSql += ",J104803 =  " & reader("tb1_J104803")
                    updateSql += ",J104804 =  " & reader("tb1_J104804")
                    updateSql += ",J104805 =  " & reader("tb1_J104805")
                    updateSql += ",J104806 =  " & reader("tb1_J104806")
                    updateSql += ",J104807 =  " & reader("tb1_J104807")
                    updateSql += ",J104808 =  " & reader("tb1_J104808")
                    updateSql += ",J104809 =  " & reader("tb1_J104809")
                    ' The PKSEQ read from the select restricts each UPDATE to the row carrying
                    ' that key, the one the reader is currently on.
                    updateSql += " where PKSEQ = " & reader("tb1_PKSEQ") & ";"
                    ' Each row is updated by its own statement. This method starts no transaction
                    ' itself, so an error on a later row does not by itself undo updates already
                    ' sent.
                    _database.ExecuteSql(updateSql)
                End While
            End If
            ' Reached only after every selected row has been updated, or when none were selected.
            result = True
        Catch ex As Exception
            ' The method name is prefixed to the message so the caller can tell which step failed,
            ' and the original exception is kept as the inner exception.
            Throw New Exception("J06031更12 " & ex.Message, ex)
        Finally
            ' Disposing the reader closes it; the null check covers a failure in ExecuteSql2
            ' before any reader was returned.
            If reader IsNot Nothing Then
                reader.Dispose()
            End If
        End Try
        Return result
    End Function

End Class
