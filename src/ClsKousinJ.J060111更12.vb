Imports System.Data.Odbc

Partial Public Class ClsKousinJ
    '-----------------------------------------------------
    Public Function J060111更12(ByVal gikbn1 As Integer) As Boolean
        '-----------------------------------------------------
        Dim readerG1 As OdbcDataReader = Nothing
        ' disImg holds SQL text for the whole method. It is first the SELECT, then on each pass of
        ' the loop it is rebuilt from scratch as that row's UPDATE, so nothing from the SELECT
        ' text carries into an UPDATE.
        Dim disImg As String
        ' Clears the figures of every matching DIV 3 row for one fiscal year. Every path either
        ' sets True or throws, so the method never returns False. It also returns True when no row
        ' matched.
        J060111更12 = False
        'SELECT文の生成
        disImg = "select "
        ' Each selected column gets a tb1_ alias, and the loop reads values only through those
        ' aliases, such as readerG1("tb1_PKSEQ"). Renaming an alias here means changing every
        ' lookup of it below, or the reader throws at run time when asked for a name it does not
        ' have, and the Catch rethrows that.
        disImg = disImg & " tb1.PKSEQ as tb1_PKSEQ"
        disImg = disImg & ",tb1.NENDO as tb1_NENDO"
        disImg = disImg & ",tb1.TUKI as tb1_TUKI"
        disImg = disImg & ",tb1.TCD as tb1_TCD"
        disImg = disImg & ",tb1.HCD as tb1_HCD"
        disImg = disImg & ",tb1.DIV as tb1_DIV"
        disImg = disImg & ",tb1.CHKKEY as tb1_CHKKEY"
        ' The figure columns come in groups of nine with suffixes 01 to 09: J1001 to J1004, J1040,
        ' J1041, J1044, J1045, J1341, J1345, J1641 and J1645, which is 108 columns. The UPDATE
        ' below sets exactly these 108, so a group added or removed here must be mirrored there.
        disImg = disImg & ",tb1.J100101 as tb1_J100101"
        disImg = disImg & ",tb1.J100102 as tb1_J100102"
        disImg = disImg & ",tb1.J100103 as tb1_J100103"
        disImg = disImg & ",tb1.J100104 as tb1_J100104"
        disImg = disImg & ",tb1.J100105 as tb1_J100105"
        disImg = disImg & ",tb1.J100106 as tb1_J100106"
        disImg = disImg & ",tb1.J100107 as tb1_J100107"
        disImg = disImg & ",tb1.J100108 as tb1_J100108"
        disImg = disImg & ",tb1.J100109 as tb1_J100109"
        disImg = disImg & ",tb1.J100201 as tb1_J100201"
        disImg = disImg & ",tb1.J100202 as tb1_J100202"
        disImg = disImg & ",tb1.J100203 as tb1_J100203"
        disImg = disImg & ",tb1.J100204 as tb1_J100204"
        disImg = disImg & ",tb1.J100205 as tb1_J100205"
        disImg = disImg & ",tb1.J100206 as tb1_J100206"
        disImg = disImg & ",tb1.J100207 as tb1_J100207"
        disImg = disImg & ",tb1.J100208 as tb1_J100208"
        disImg = disImg & ",tb1.J100209 as tb1_J100209"
        disImg = disImg & ",tb1.J100301 as tb1_J100301"
        disImg = disImg & ",tb1.J100302 as tb1_J100302"
        disImg = disImg & ",tb1.J100303 as tb1_J100303"
        disImg = disImg & ",tb1.J100304 as tb1_J100304"
        disImg = disImg & ",tb1.J100305 as tb1_J100305"
        disImg = disImg & ",tb1.J100306 as tb1_J100306"
        disImg = disImg & ",tb1.J100307 as tb1_J100307"
        disImg = disImg & ",tb1.J100308 as tb1_J100308"
        disImg = disImg & ",tb1.J100309 as tb1_J100309"
        disImg = disImg & ",tb1.J100401 as tb1_J100401"
        disImg = disImg & ",tb1.J100402 as tb1_J100402"
        disImg = disImg & ",tb1.J100403 as tb1_J100403"
        disImg = disImg & ",tb1.J100404 as tb1_J100404"
        disImg = disImg & ",tb1.J100405 as tb1_J100405"
        disImg = disImg & ",tb1.J100406 as tb1_J100406"
        disImg = disImg & ",tb1.J100407 as tb1_J100407"
        disImg = disImg & ",tb1.J100408 as tb1_J100408"
        disImg = disImg & ",tb1.J100409 as tb1_J100409"
        disImg = disImg & ",tb1.J104001 as tb1_J104001"
        disImg = disImg & ",tb1.J104002 as tb1_J104002"
        disImg = disImg & ",tb1.J104003 as tb1_J104003"
        disImg = disImg & ",tb1.J104004 as tb1_J104004"
        disImg = disImg & ",tb1.J104005 as tb1_J104005"
        disImg = disImg & ",tb1.J104006 as tb1_J104006"
        disImg = disImg & ",tb1.J104007 as tb1_J104007"
        disImg = disImg & ",tb1.J104008 as tb1_J104008"
        disImg = disImg & ",tb1.J104009 as tb1_J104009"
        disImg = disImg & ",tb1.J104101 as tb1_J104101"
        disImg = disImg & ",tb1.J104102 as tb1_J104102"
        disImg = disImg & ",tb1.J104103 as tb1_J104103"
        disImg = disImg & ",tb1.J104104 as tb1_J104104"
        disImg = disImg & ",tb1.J104105 as tb1_J104105"
        disImg = disImg & ",tb1.J104106 as tb1_J104106"
        disImg = disImg & ",tb1.J104107 as tb1_J104107"
        disImg = disImg & ",tb1.J104108 as tb1_J104108"
        disImg = disImg & ",tb1.J104109 as tb1_J104109"
        disImg = disImg & ",tb1.J104401 as tb1_J104401"
        disImg = disImg & ",tb1.J104402 as tb1_J104402"
        disImg = disImg & ",tb1.J104403 as tb1_J104403"
        disImg = disImg & ",tb1.J104404 as tb1_J104404"
        disImg = disImg & ",tb1.J104405 as tb1_J104405"
        disImg = disImg & ",tb1.J104406 as tb1_J104406"
        disImg = disImg & ",tb1.J104407 as tb1_J104407"
        disImg = disImg & ",tb1.J104408 as tb1_J104408"
        disImg = disImg & ",tb1.J104409 as tb1_J104409"
        disImg = disImg & ",tb1.J104501 as tb1_J104501"
        disImg = disImg & ",tb1.J104502 as tb1_J104502"
        disImg = disImg & ",tb1.J104503 as tb1_J104503"
        disImg = disImg & ",tb1.J104504 as tb1_J104504"
        disImg = disImg & ",tb1.J104505 as tb1_J104505"
        disImg = disImg & ",tb1.J104506 as tb1_J104506"
        disImg = disImg & ",tb1.J104507 as tb1_J104507"
        disImg = disImg & ",tb1.J104508 as tb1_J104508"
        disImg = disImg & ",tb1.J104509 as tb1_J104509"
        disImg = disImg & ",tb1.J134101 as tb1_J134101"
        disImg = disImg & ",tb1.J134102 as tb1_J134102"
        disImg = disImg & ",tb1.J134103 as tb1_J134103"
        disImg = disImg & ",tb1.J134104 as tb1_J134104"
        disImg = disImg & ",tb1.J134105 as tb1_J134105"
        disImg = disImg & ",tb1.J134106 as tb1_J134106"
        disImg = disImg & ",tb1.J134107 as tb1_J134107"
        disImg = disImg & ",tb1.J134108 as tb1_J134108"
        disImg = disImg & ",tb1.J134109 as tb1_J134109"
        disImg = disImg & ",tb1.J134501 as tb1_J134501"
        disImg = disImg & ",tb1.J134502 as tb1_J134502"
        disImg = disImg & ",tb1.J134503 as tb1_J134503"
        disImg = disImg & ",tb1.J134504 as tb1_J134504"
        disImg = disImg & ",tb1.J134505 as tb1_J134505"
        disImg = disImg & ",tb1.J134506 as tb1_J134506"
        disImg = disImg & ",tb1.J134507 as tb1_J134507"
        disImg = disImg & ",tb1.J134508 as tb1_J134508"
        disImg = disImg & ",tb1.J134509 as tb1_J134509"
        disImg = disImg & ",tb1.J164101 as tb1_J164101"
        disImg = disImg & ",tb1.J164102 as tb1_J164102"
        disImg = disImg & ",tb1.J164103 as tb1_J164103"
        disImg = disImg & ",tb1.J164104 as tb1_J164104"
        disImg = disImg & ",tb1.J164105 as tb1_J164105"
        disImg = disImg & ",tb1.J164106 as tb1_J164106"
        disImg = disImg & ",tb1.J164107 as tb1_J164107"
        disImg = disImg & ",tb1.J164108 as tb1_J164108"
        disImg = disImg & ",tb1.J164109 as tb1_J164109"
        disImg = disImg & ",tb1.J164501 as tb1_J164501"
        disImg = disImg & ",tb1.J164502 as tb1_J164502"
        disImg = disImg & ",tb1.J164503 as tb1_J164503"
        disImg = disImg & ",tb1.J164504 as tb1_J164504"
        disImg = disImg & ",tb1.J164505 as tb1_J164505"
        disImg = disImg & ",tb1.J164506 as tb1_J164506"
        disImg = disImg & ",tb1.J164507 as tb1_J164507"
        disImg = disImg & ",tb1.J164508 as tb1_J164508"
        disImg = disImg & ",tb1.J164509 as tb1_J164509"
        ' The table is aliased tb1 so the subquery in the WHERE clause can refer to the outer row
        ' as tb1.TCD and tb1.HCD, apart from the master's own TCD and HCD. There is no ORDER BY,
        ' so matched rows are updated in whatever order the database returns them.
        disImg = disImg & " from JISY07011 as tb1"
        ' gikbn1 sets the scope. With 0, only rows whose HCD equals InsurerNumber match. With 1,
        ' every insurer of the prefecture matches if its 保険者マスタ row has SEL = 1. Any other value
        ' matches nothing. Under 1, an insurer with no master row is left out, because the
        ' subquery yields null. FiscalYear goes into the text through VB's Date-to-String
        ' conversion, so that text must equal what NENDO holds. DIV = 03 compares with the number
        ' 3.
        disImg = disImg & "  where tb1.NENDO =  '" & FiscalYear & "' " _
                & " and  tb1.TCD =  " & Me.PrefectureNumber.ToString() & " " _
                & " and  ((tb1.HCD =  " & Me.InsurerNumber.ToString() & " " _
                & " and   " & gikbn1.ToString() & " = 0) or ( " _
                & "(select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD) " _
                & " = 1  and   " & gikbn1.ToString() & "= 1)) " _
                & " and  tb1.DIV = 03 "
        ' Take PrefectureNumber 13, InsurerNumber 101 and gikbn1 0. The condition built above then
        ' reads tb1.TCD = 13 and ((tb1.HCD = 101 and 0 = 0) or ((select SEL ...) = 1 and 0= 1))
        ' and tb1.DIV = 03, so the second branch is false for every row and only insurer 101 is
        ' touched. The string building sits before Try, so a failure there is not wrapped by the
        ' Catch.
        Try
            ' The reader stays open while each UPDATE inside the loop runs. It is released only in
            ' Finally.
            readerG1 = _database.ExecuteSql2(disImg)
            ' When no row matches, Read would also return False on its first call, so this check
            ' only skips the loop. Either way the method goes on to return True.
            If readerG1.HasRows = True Then
                ' Each call to Read moves to the next matched row and returns False after the
                ' last, which ends the loop. Exactly one UPDATE is built and run per row.
                Do Until readerG1.Read() = False
                    'UPDATE文の生成
                    disImg = "UPDATE JISY07011 SET "
                    ' The key columns NENDO, TCD, HCD, DIV and CHKKEY are written back with the
                    ' values just read, so each row keeps its keys. Appending "" turns a DBNull
                    ' into an empty string before single quotes are doubled.
                    disImg = disImg & " NENDO =  '" & Replace(readerG1("tb1_NENDO") & "", "'", "''") & "'"
                    ' TCD, HCD and DIV are written without quotes. Every matched row has non-null
                    ' values in all three, since the WHERE clause compared each with a value and a
                    ' comparison with null never matches. These lines therefore always emit a
                    ' number rather than an empty string.
                    disImg = disImg & ",TCD =  " & readerG1("tb1_TCD")
                    disImg = disImg & ",HCD =  " & readerG1("tb1_HCD")
                    disImg = disImg & ",DIV =  " & readerG1("tb1_DIV")
                    ' CHKKEY gets the same escaping as NENDO: a stored value O'K is written as
                    ' 'O''K', which the database reads back as O'K.
                    disImg = disImg & ",CHKKEY =  '" & Replace(readerG1("tb1_CHKKEY") & "", "'", "''") & "'"
                    ' Columns J100101 through J104009 are cleared with an empty string. The groups
                    ' from J104101 onward get 0. A column added to either list must go in the
                    ' group that matches its type.
                    disImg = disImg & ",J100101 =  ''"
                    disImg = disImg & ",J100102 =  ''"
                    disImg = disImg & ",J100103 =  ''"
                    disImg = disImg & ",J100104 =  ''"
                    disImg = disImg & ",J100105 =  ''"
                    disImg = disImg & ",J100106 =  ''"
                    disImg = disImg & ",J100107 =  ''"
                    disImg = disImg & ",J100108 =  ''"
                    disImg = disImg & ",J100109 =  ''"
                    disImg = disImg & ",J100201 =  ''"
                    disImg = disImg & ",J100202 =  ''"
                    disImg = disImg & ",J100203 =  ''"
                    disImg = disImg & ",J100204 =  ''"
                    disImg = disImg & ",J100205 =  ''"
                    disImg = disImg & ",J100206 =  ''"
                    disImg = disImg & ",J100207 =  ''"
                    disImg = disImg & ",J100208 =  ''"
                    disImg = disImg & ",J100209 =  ''"
                    disImg = disImg & ",J100301 =  ''"
                    disImg = disImg & ",J100302 =  ''"
                    disImg = disImg & ",J100303 =  ''"
                    disImg = disImg & ",J100304 =  ''"
                    disImg = disImg & ",J100305 =  ''"
                    disImg = disImg & ",J100306 =  ''"
                    disImg = disImg & ",J100307 =  ''"
                    disImg = disImg & ",J100308 =  ''"
                    disImg = disImg & ",J100309 =  ''"
                    disImg = disImg & ",J100401 =  ''"
                    disImg = disImg & ",J100402 =  ''"
                    disImg = disImg & ",J100403 =  ''"
                    disImg = disImg & ",J100404 =  ''"
                    disImg = disImg & ",J100405 =  ''"
                    disImg = disImg & ",J100406 =  ''"
                    disImg = disImg & ",J100407 =  ''"
                    disImg = disImg & ",J100408 =  ''"
                    disImg = disImg & ",J100409 =  ''"
                    disImg = disImg & ",J104001 =  ''"
                    disImg = disImg & ",J104002 =  ''"
                    disImg = disImg & ",J104003 =  ''"
                    disImg = disImg & ",J104004 =  ''"
                    disImg = disImg & ",J104005 =  ''"
                    disImg = disImg & ",J104006 =  ''"
                    disImg = disImg & ",J104007 =  ''"
                    disImg = disImg & ",J104008 =  ''"
                    disImg = disImg & ",J104009 =  ''"
                    ' From here to the end of the list, each cleared column is set to the number 0
                    ' rather than an empty string.
                    disImg = disImg & ",J104101 =  " & 0
                    ' The 0 is appended as a bare number, so the SQL reads J104102 =  0 with no
                    ' quotes, unlike the '' used for the earlier groups.
                    disImg = disImg & ",J104102 =  " & 0
                    disImg = disImg & ",J104103 =  " & 0
                    disImg = disImg & ",J104104 =  " & 0
                    disImg = disImg & ",J104105 =  " & 0
                    disImg = disImg & ",J104106 =  " & 0
                    disImg = disImg & ",J104107 =  " & 0
                    disImg = disImg & ",J104108 =  " & 0
                    disImg = disImg & ",J104109 =  " & 0
                    disImg = disImg & ",J104401 =  " & 0
                    disImg = disImg & ",J104402 =  " & 0
                    disImg = disImg & ",J104403 =  " & 0
                    disImg = disImg & ",J104404 =  " & 0
                    disImg = disImg & ",J104405 =  " & 0
                    disImg = disImg & ",J104406 =  " & 0
                    disImg = disImg & ",J104407 =  " & 0
                    disImg = disImg & ",J104408 =  " & 0
                    disImg = disImg & ",J104409 =  " & 0
                    disImg = disImg & ",J104501 =  " & 0
                    disImg = disImg & ",J104502 =  " & 0
                    disImg = disImg & ",J104503 =  " & 0
                    disImg = disImg & ",J104504 =  " & 0
                    disImg = disImg & ",J104505 =  " & 0
                    disImg = disImg & ",J104506 =  " & 0
                    disImg = disImg & ",J104507 =  " & 0
                    disImg = disImg & ",J104508 =  " & 0
                    disImg = disImg & ",J104509 =  " & 0
                    disImg = disImg & ",J134101 =  " & 0
                    disImg = disImg & ",J134102 =  " & 0
                    disImg = disImg & ",J134103 =  " & 0
                    disImg = disImg & ",J134104 =  " & 0
                    disImg = disImg & ",J134105 =  " & 0
                    disImg = disImg & ",J134106 =  " & 0
                    disImg = disImg & ",J134107 =  " & 0
                    disImg = disImg & ",J134108 =  " & 0
                    disImg = disImg & ",J134109 =  " & 0
                    disImg = disImg & ",J134501 =  " & 0
                    disImg = disImg & ",J134502 =  " & 0
                    disImg = disImg & ",J134503 =  " & 0
                    disImg = disImg & ",J134504 =  " & 0
                    disImg = disImg & ",J134505 =  " & 0
                    disImg = disImg & ",J134506 =  " & 0
                    disImg = disImg & ",J134507 =  " & 0
                    disImg = disImg & ",J134508 =  " & 0
                    disImg = disImg & ",J134509 =  " & 0
                    disImg = disImg & ",J164101 =  " & 0
                    disImg = disImg & ",J164102 =  " & 0
                    disImg = disImg & ",J164103 =  " & 0
                    disImg = disImg & ",J164104 =  " & 0
                    disImg = disImg & ",J164105 =  " & 0
                    disImg = disImg & ",J164106 =  " & 0
                    disImg = disImg & ",J164107 =  " & 0
                    disImg = disImg & ",J164108 =  " & 0
                    disImg = disImg & ",J164109 =  " & 0
                    disImg = disImg & ",J164501 =  " & 0
                    disImg = disImg & ",J164502 =  " & 0
                    disImg = disImg & ",J164503 =  " & 0
                    disImg = disImg & ",J164504 =  " & 0
                    disImg = disImg & ",J164505 =  " & 0
                    disImg = disImg & ",J164506 =  " & 0
                    disImg = disImg & ",J164507 =  " & 0
                    disImg = disImg & ",J164508 =  " & 0
                    ' This is the last SET item and has no trailing comma. The WHERE text that
                    ' follows starts with a space, so the two do not run together.
                    disImg = disImg & ",J164509 =  " & 0
                    ' Only the row read in this pass is changed, since the WHERE clause uses PKSEQ
                    ' alone.
                    disImg = disImg & " where PKSEQ = " & readerG1("tb1_PKSEQ") & ";"
                    ' Each row's UPDATE runs as its own statement while the SELECT reader is still
                    ' open. Nothing here rolls back: if the call throws on the fifth row, the four
                    ' earlier UPDATEs have already been executed, and the exception leaves the
                    ' loop through Catch without reaching later rows.
                    _database.ExecuteSql(disImg)
                Loop
            End If
            ' This is reached after the loop ends or when nothing matched. The caller gets no
            ' count of changed rows, so True alone does not tell it whether any row was cleared.
            J060111更12 = True
            Exit Function
        Catch ex As Exception
            ' The message is prefixed with the method name, and the original exception is kept as
            ' InnerException.
            Throw New Exception("J060111更12 " & ex.Message, ex)
        Finally
            ' This runs after Exit Function and after the rethrow alike, so an opened reader is
            ' always disposed.
            If readerG1 IsNot Nothing Then
                ' Dispose releases the reader and the result set it holds. The Nothing check
                ' covers the case where ExecuteSql2 threw before readerG1 was assigned.
                readerG1.Dispose()
            End If
        End Try
    End Function
End Class
