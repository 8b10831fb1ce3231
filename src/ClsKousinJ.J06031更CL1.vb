' Resets the J-numbered columns of JISY07031 for rows of one prefecture and fiscal year. It reads
' the matching rows through an ODBC reader, then sends one UPDATE per row, keyed by PKSEQ. The row
' filter uses the class state FiscalYear, PrefectureNumber and InsurerNumber, plus the gikbn1
' argument. That argument chooses between one insurer and every insurer whose 保険者マスタ row has SEL =
' 1. Each UPDATE blanks the text groups, zeroes the 41, 44 and 45 groups and writes the 42, 47 and
' 48 groups back unchanged. The reader stays open while the updates run through the same _database
' object, and Finally disposes it on success and failure alike.
Imports System.Data.Odbc

Partial Public Class ClsKousinJ

    ''' <summary>
    ''' Returns True once every selected row has been updated, including when no row matches; any
    ''' failure while reading or updating comes out as an exception, not as a return value. gikbn1
    ''' is pasted into the WHERE text as a literal comparison. A value of 0 turns on the
    ''' single-insurer branch and 1 turns on the master-table branch. Any other value, for example
    ''' 2, makes both branches false, so nothing is selected and nothing is changed.
    ''' </summary>
    Public Function J06031更CL1(ByVal gikbn1 As Integer) As Boolean
        ' Stays Nothing until ExecuteSql2 returns, which lets the Finally block tell whether a
        ' reader was ever opened.
        Dim odbcReader As OdbcDataReader = Nothing
        ' Starts False and is set True only after the read-and-update loop finishes without
        ' throwing.
        Dim intERRsw As Boolean = False
        ' The SELECT is built as plain text and each column gets a tb1_ alias. The loop reads
        ' values back by those alias names, so renaming an alias here means changing the matching
        ' odbcReader(...) lookup as well.
        Dim pstrSQL As String = "select "
        ' PKSEQ is the only column the UPDATE's WHERE clause uses, so it must stay in this list.
        pstrSQL = pstrSQL & " tb1.PKSEQ as tb1_PKSEQ"
        pstrSQL = pstrSQL & ",tb1.NENDO as tb1_NENDO"
        pstrSQL = pstrSQL & ",tb1.TUKI as tb1_TUKI"
        ' TCD and HCD are both filtered on below and also written back into each updated row.
        pstrSQL = pstrSQL & ",tb1.TCD as tb1_TCD"
        pstrSQL = pstrSQL & ",tb1.HCD as tb1_HCD"
        pstrSQL = pstrSQL & ",tb1.DIV as tb1_DIV"
        pstrSQL = pstrSQL & ",tb1.CHKKEY as tb1_CHKKEY"
        ' Each J column name is a group code plus a suffix from 01 to 09, so every group has nine
        ' columns. The groups listed here are the same groups the UPDATE rewrites.
        pstrSQL = pstrSQL & ",tb1.J100101 as tb1_J100101"
        pstrSQL = pstrSQL & ",tb1.J100102 as tb1_J100102"
        pstrSQL = pstrSQL & ",tb1.J100103 as tb1_J100103"
        pstrSQL = pstrSQL & ",tb1.J100104 as tb1_J100104"
        pstrSQL = pstrSQL & ",tb1.J100105 as tb1_J100105"
        pstrSQL = pstrSQL & ",tb1.J100106 as tb1_J100106"
        pstrSQL = pstrSQL & ",tb1.J100107 as tb1_J100107"
        pstrSQL = pstrSQL & ",tb1.J100108 as tb1_J100108"
        pstrSQL = pstrSQL & ",tb1.J100109 as tb1_J100109"
        pstrSQL = pstrSQL & ",tb1.J100201 as tb1_J100201"
        pstrSQL = pstrSQL & ",tb1.J100202 as tb1_J100202"
        pstrSQL = pstrSQL & ",tb1.J100203 as tb1_J100203"
        pstrSQL = pstrSQL & ",tb1.J100204 as tb1_J100204"
        pstrSQL = pstrSQL & ",tb1.J100205 as tb1_J100205"
        pstrSQL = pstrSQL & ",tb1.J100206 as tb1_J100206"
        pstrSQL = pstrSQL & ",tb1.J100207 as tb1_J100207"
        pstrSQL = pstrSQL & ",tb1.J100208 as tb1_J100208"
        pstrSQL = pstrSQL & ",tb1.J100209 as tb1_J100209"
        pstrSQL = pstrSQL & ",tb1.J100301 as tb1_J100301"
        pstrSQL = pstrSQL & ",tb1.J100302 as tb1_J100302"
        pstrSQL = pstrSQL & ",tb1.J100303 as tb1_J100303"
        pstrSQL = pstrSQL & ",tb1.J100304 as tb1_J100304"
        pstrSQL = pstrSQL & ",tb1.J100305 as tb1_J100305"
        pstrSQL = pstrSQL & ",tb1.J100306 as tb1_J100306"
        pstrSQL = pstrSQL & ",tb1.J100307 as tb1_J100307"
        pstrSQL = pstrSQL & ",tb1.J100308 as tb1_J100308"
        pstrSQL = pstrSQL & ",tb1.J100309 as tb1_J100309"
        pstrSQL = pstrSQL & ",tb1.J100401 as tb1_J100401"
        pstrSQL = pstrSQL & ",tb1.J100402 as tb1_J100402"
        pstrSQL = pstrSQL & ",tb1.J100403 as tb1_J100403"
        pstrSQL = pstrSQL & ",tb1.J100404 as tb1_J100404"
        pstrSQL = pstrSQL & ",tb1.J100405 as tb1_J100405"
        pstrSQL = pstrSQL & ",tb1.J100406 as tb1_J100406"
        pstrSQL = pstrSQL & ",tb1.J100407 as tb1_J100407"
        pstrSQL = pstrSQL & ",tb1.J100408 as tb1_J100408"
        pstrSQL = pstrSQL & ",tb1.J100409 as tb1_J100409"
        pstrSQL = pstrSQL & ",tb1.J104001 as tb1_J104001"
        pstrSQL = pstrSQL & ",tb1.J104002 as tb1_J104002"
        pstrSQL = pstrSQL & ",tb1.J104003 as tb1_J104003"
        pstrSQL = pstrSQL & ",tb1.J104004 as tb1_J104004"
        pstrSQL = pstrSQL & ",tb1.J104005 as tb1_J104005"
        pstrSQL = pstrSQL & ",tb1.J104006 as tb1_J104006"
        pstrSQL = pstrSQL & ",tb1.J104007 as tb1_J104007"
        pstrSQL = pstrSQL & ",tb1.J104008 as tb1_J104008"
        pstrSQL = pstrSQL & ",tb1.J104009 as tb1_J104009"
        pstrSQL = pstrSQL & ",tb1.J104101 as tb1_J104101"
        pstrSQL = pstrSQL & ",tb1.J104102 as tb1_J104102"
        pstrSQL = pstrSQL & ",tb1.J104103 as tb1_J104103"
        pstrSQL = pstrSQL & ",tb1.J104104 as tb1_J104104"
        pstrSQL = pstrSQL & ",tb1.J104105 as tb1_J104105"
        pstrSQL = pstrSQL & ",tb1.J104106 as tb1_J104106"
        pstrSQL = pstrSQL & ",tb1.J104107 as tb1_J104107"
        pstrSQL = pstrSQL & ",tb1.J104108 as tb1_J104108"
        pstrSQL = pstrSQL & ",tb1.J104109 as tb1_J104109"
        pstrSQL = pstrSQL & ",tb1.J104201 as tb1_J104201"
        pstrSQL = pstrSQL & ",tb1.J104202 as tb1_J104202"
        pstrSQL = pstrSQL & ",tb1.J104203 as tb1_J104203"
        pstrSQL = pstrSQL & ",tb1.J104204 as tb1_J104204"
        pstrSQL = pstrSQL & ",tb1.J104205 as tb1_J104205"
        pstrSQL = pstrSQL & ",tb1.J104206 as tb1_J104206"
        pstrSQL = pstrSQL & ",tb1.J104207 as tb1_J104207"
        pstrSQL = pstrSQL & ",tb1.J104208 as tb1_J104208"
        pstrSQL = pstrSQL & ",tb1.J104209 as tb1_J104209"
        pstrSQL = pstrSQL & ",tb1.J104701 as tb1_J104701"
        pstrSQL = pstrSQL & ",tb1.J104702 as tb1_J104702"
        pstrSQL = pstrSQL & ",tb1.J104703 as tb1_J104703"
        pstrSQL = pstrSQL & ",tb1.J104704 as tb1_J104704"
        pstrSQL = pstrSQL & ",tb1.J104705 as tb1_J104705"
        pstrSQL = pstrSQL & ",tb1.J104706 as tb1_J104706"
        pstrSQL = pstrSQL & ",tb1.J104707 as tb1_J104707"
        pstrSQL = pstrSQL & ",tb1.J104708 as tb1_J104708"
        pstrSQL = pstrSQL & ",tb1.J104709 as tb1_J104709"
        pstrSQL = pstrSQL & ",tb1.J104801 as tb1_J104801"
        pstrSQL = pstrSQL & ",tb1.J104802 as tb1_J104802"
        pstrSQL = pstrSQL & ",tb1.J104803 as tb1_J104803"
        pstrSQL = pstrSQL & ",tb1.J104804 as tb1_J104804"
        pstrSQL = pstrSQL & ",tb1.J104805 as tb1_J104805"
        pstrSQL = pstrSQL & ",tb1.J104806 as tb1_J104806"
        pstrSQL = pstrSQL & ",tb1.J104807 as tb1_J104807"
        pstrSQL = pstrSQL & ",tb1.J104808 as tb1_J104808"
        pstrSQL = pstrSQL & ",tb1.J104809 as tb1_J104809"
        pstrSQL = pstrSQL & ",tb1.J104401 as tb1_J104401"
        pstrSQL = pstrSQL & ",tb1.J104402 as tb1_J104402"
        pstrSQL = pstrSQL & ",tb1.J104403 as tb1_J104403"
        pstrSQL = pstrSQL & ",tb1.J104404 as tb1_J104404"
        pstrSQL = pstrSQL & ",tb1.J104405 as tb1_J104405"
        pstrSQL = pstrSQL & ",tb1.J104406 as tb1_J104406"
        pstrSQL = pstrSQL & ",tb1.J104407 as tb1_J104407"
        pstrSQL = pstrSQL & ",tb1.J104408 as tb1_J104408"
        pstrSQL = pstrSQL & ",tb1.J104409 as tb1_J104409"
        pstrSQL = pstrSQL & ",tb1.J104501 as tb1_J104501"
        pstrSQL = pstrSQL & ",tb1.J104502 as tb1_J104502"
        pstrSQL = pstrSQL & ",tb1.J104503 as tb1_J104503"
        pstrSQL = pstrSQL & ",tb1.J104504 as tb1_J104504"
        pstrSQL = pstrSQL & ",tb1.J104505 as tb1_J104505"
        pstrSQL = pstrSQL & ",tb1.J104506 as tb1_J104506"
        pstrSQL = pstrSQL & ",tb1.J104507 as tb1_J104507"
        pstrSQL = pstrSQL & ",tb1.J104508 as tb1_J104508"
        pstrSQL = pstrSQL & ",tb1.J104509 as tb1_J104509"
        ' The J2 groups mirror the J1 groups one for one, with the same suffixes, and the UPDATE
        ' treats them the same way.
        pstrSQL = pstrSQL & ",tb1.J200101 as tb1_J200101"
        pstrSQL = pstrSQL & ",tb1.J200102 as tb1_J200102"
        pstrSQL = pstrSQL & ",tb1.J200103 as tb1_J200103"
        pstrSQL = pstrSQL & ",tb1.J200104 as tb1_J200104"
        pstrSQL = pstrSQL & ",tb1.J200105 as tb1_J200105"
        pstrSQL = pstrSQL & ",tb1.J200106 as tb1_J200106"
        pstrSQL = pstrSQL & ",tb1.J200107 as tb1_J200107"
        pstrSQL = pstrSQL & ",tb1.J200108 as tb1_J200108"
        pstrSQL = pstrSQL & ",tb1.J200109 as tb1_J200109"
        pstrSQL = pstrSQL & ",tb1.J200201 as tb1_J200201"
        pstrSQL = pstrSQL & ",tb1.J200202 as tb1_J200202"
        pstrSQL = pstrSQL & ",tb1.J200203 as tb1_J200203"
        pstrSQL = pstrSQL & ",tb1.J200204 as tb1_J200204"
        pstrSQL = pstrSQL & ",tb1.J200205 as tb1_J200205"
        pstrSQL = pstrSQL & ",tb1.J200206 as tb1_J200206"
        pstrSQL = pstrSQL & ",tb1.J200207 as tb1_J200207"
        pstrSQL = pstrSQL & ",tb1.J200208 as tb1_J200208"
        pstrSQL = pstrSQL & ",tb1.J200209 as tb1_J200209"
        pstrSQL = pstrSQL & ",tb1.J200301 as tb1_J200301"
        pstrSQL = pstrSQL & ",tb1.J200302 as tb1_J200302"
        pstrSQL = pstrSQL & ",tb1.J200303 as tb1_J200303"
        pstrSQL = pstrSQL & ",tb1.J200304 as tb1_J200304"
        pstrSQL = pstrSQL & ",tb1.J200305 as tb1_J200305"
        pstrSQL = pstrSQL & ",tb1.J200306 as tb1_J200306"
        pstrSQL = pstrSQL & ",tb1.J200307 as tb1_J200307"
        pstrSQL = pstrSQL & ",tb1.J200308 as tb1_J200308"
        pstrSQL = pstrSQL & ",tb1.J200309 as tb1_J200309"
        pstrSQL = pstrSQL & ",tb1.J200401 as tb1_J200401"
        pstrSQL = pstrSQL & ",tb1.J200402 as tb1_J200402"
        pstrSQL = pstrSQL & ",tb1.J200403 as tb1_J200403"
        pstrSQL = pstrSQL & ",tb1.J200404 as tb1_J200404"
        pstrSQL = pstrSQL & ",tb1.J200405 as tb1_J200405"
        pstrSQL = pstrSQL & ",tb1.J200406 as tb1_J200406"
        pstrSQL = pstrSQL & ",tb1.J200407 as tb1_J200407"
        pstrSQL = pstrSQL & ",tb1.J200408 as tb1_J200408"
        pstrSQL = pstrSQL & ",tb1.J200409 as tb1_J200409"
        pstrSQL = pstrSQL & ",tb1.J204001 as tb1_J204001"
        pstrSQL = pstrSQL & ",tb1.J204002 as tb1_J204002"
        pstrSQL = pstrSQL & ",tb1.J204003 as tb1_J204003"
        pstrSQL = pstrSQL & ",tb1.J204004 as tb1_J204004"
        pstrSQL = pstrSQL & ",tb1.J204005 as tb1_J204005"
        pstrSQL = pstrSQL & ",tb1.J204006 as tb1_J204006"
        pstrSQL = pstrSQL & ",tb1.J204007 as tb1_J204007"
        pstrSQL = pstrSQL & ",tb1.J204008 as tb1_J204008"
        pstrSQL = pstrSQL & ",tb1.J204009 as tb1_J204009"
        pstrSQL = pstrSQL & ",tb1.J204101 as tb1_J204101"
        pstrSQL = pstrSQL & ",tb1.J204102 as tb1_J204102"
        pstrSQL = pstrSQL & ",tb1.J204103 as tb1_J204103"
        pstrSQL = pstrSQL & ",tb1.J204104 as tb1_J204104"
        pstrSQL = pstrSQL & ",tb1.J204105 as tb1_J204105"
        pstrSQL = pstrSQL & ",tb1.J204106 as tb1_J204106"
        pstrSQL = pstrSQL & ",tb1.J204107 as tb1_J204107"
        pstrSQL = pstrSQL & ",tb1.J204108 as tb1_J204108"
        pstrSQL = pstrSQL & ",tb1.J204109 as tb1_J204109"
        pstrSQL = pstrSQL & ",tb1.J204201 as tb1_J204201"
        pstrSQL = pstrSQL & ",tb1.J204202 as tb1_J204202"
        pstrSQL = pstrSQL & ",tb1.J204203 as tb1_J204203"
        pstrSQL = pstrSQL & ",tb1.J204204 as tb1_J204204"
        pstrSQL = pstrSQL & ",tb1.J204205 as tb1_J204205"
        pstrSQL = pstrSQL & ",tb1.J204206 as tb1_J204206"
        pstrSQL = pstrSQL & ",tb1.J204207 as tb1_J204207"
        pstrSQL = pstrSQL & ",tb1.J204208 as tb1_J204208"
        pstrSQL = pstrSQL & ",tb1.J204209 as tb1_J204209"
        pstrSQL = pstrSQL & ",tb1.J204701 as tb1_J204701"
        pstrSQL = pstrSQL & ",tb1.J204702 as tb1_J204702"
        pstrSQL = pstrSQL & ",tb1.J204703 as tb1_J204703"
        pstrSQL = pstrSQL & ",tb1.J204704 as tb1_J204704"
        pstrSQL = pstrSQL & ",tb1.J204705 as tb1_J204705"
        pstrSQL = pstrSQL & ",tb1.J204706 as tb1_J204706"
        pstrSQL = pstrSQL & ",tb1.J204707 as tb1_J204707"
        pstrSQL = pstrSQL & ",tb1.J204708 as tb1_J204708"
        pstrSQL = pstrSQL & ",tb1.J204709 as tb1_J204709"
        pstrSQL = pstrSQL & ",tb1.J204801 as tb1_J204801"
        pstrSQL = pstrSQL & ",tb1.J204802 as tb1_J204802"
        pstrSQL = pstrSQL & ",tb1.J204803 as tb1_J204803"
        pstrSQL = pstrSQL & ",tb1.J204804 as tb1_J204804"
        pstrSQL = pstrSQL & ",tb1.J204805 as tb1_J204805"
        pstrSQL = pstrSQL & ",tb1.J204806 as tb1_J204806"
        pstrSQL = pstrSQL & ",tb1.J204807 as tb1_J204807"
        pstrSQL = pstrSQL & ",tb1.J204808 as tb1_J204808"
        pstrSQL = pstrSQL & ",tb1.J204809 as tb1_J204809"
        pstrSQL = pstrSQL & ",tb1.J204401 as tb1_J204401"
        pstrSQL = pstrSQL & ",tb1.J204402 as tb1_J204402"
        pstrSQL = pstrSQL & ",tb1.J204403 as tb1_J204403"
        pstrSQL = pstrSQL & ",tb1.J204404 as tb1_J204404"
        pstrSQL = pstrSQL & ",tb1.J204405 as tb1_J204405"
        pstrSQL = pstrSQL & ",tb1.J204406 as tb1_J204406"
        pstrSQL = pstrSQL & ",tb1.J204407 as tb1_J204407"
        pstrSQL = pstrSQL & ",tb1.J204408 as tb1_J204408"
        pstrSQL = pstrSQL & ",tb1.J204409 as tb1_J204409"
        pstrSQL = pstrSQL & ",tb1.J204501 as tb1_J204501"
        pstrSQL = pstrSQL & ",tb1.J204502 as tb1_J204502"
        pstrSQL = pstrSQL & ",tb1.J204503 as tb1_J204503"
        pstrSQL = pstrSQL & ",tb1.J204504 as tb1_J204504"
        pstrSQL = pstrSQL & ",tb1.J204505 as tb1_J204505"
        pstrSQL = pstrSQL & ",tb1.J204506 as tb1_J204506"
        pstrSQL = pstrSQL & ",tb1.J204507 as tb1_J204507"
        pstrSQL = pstrSQL & ",tb1.J204508 as tb1_J204508"
        pstrSQL = pstrSQL & ",tb1.J204509 as tb1_J204509"
        ' Rows are read from JISY07031, and the same table is the target of every UPDATE in the
        ' loop.
        pstrSQL = pstrSQL & " from JISY07031 as tb1"
        ' NENDO is compared with FiscalYear as a quoted text literal. TCD on the next line is
        ' compared with PrefectureNumber without quotes, so that comparison is numeric.
        pstrSQL = pstrSQL & "  where tb1.NENDO = " & " '" & FiscalYear & "' "
        pstrSQL = pstrSQL & " and " & " tb1.TCD = " & " " & PrefectureNumber.ToString & " "
        ' Worked example with gikbn1 = 0. This branch becomes (tb1.HCD = InsurerNumber and 0 = 0),
        ' so only rows of that one insurer pass. The second branch then contains 0= 1, which is
        ' false.
        pstrSQL = pstrSQL & " and " & " (" & "(tb1.HCD = " & " " & InsurerNumber.ToString & " " & " and   " & gikbn1.ToString & " = 0" & ")"
        ' With gikbn1 = 1 the first branch contains 1 = 0 and is false, so this branch decides
        ' alone. It keeps rows whose 保険者マスタ entry for the same TCD and HCD has SEL = 1. If no
        ' master row exists for that pair, the subquery yields NULL, the comparison is not true,
        ' and the row is skipped.
        pstrSQL = pstrSQL & " or " & "( (select SEL from 保険者マスタ where " & " TCD = tb1.TCD " & " and " & " HCD = tb1.HCD)" & "  = 1 " & " and   " & gikbn1.ToString & "= 1" & ")" & ")"
        ' Whatever gikbn1 is, only rows with HCD from 300 to 887 inclusive and DIV equal to zero
        ' qualify. For example, with gikbn1 = 0 and an InsurerNumber of 900, no row is selected.
        pstrSQL = pstrSQL & "  and " & " tb1.HCD between 300 and 887 " & " and " & " tb1.DIV = 00 "
        ' Both the read and every UPDATE run inside this Try, so a failure at any point reaches
        ' the same Catch and Finally.
        Try
            ' The returned reader stays open for the whole loop, so each UPDATE below runs while
            ' this result set is still being read.
            odbcReader = _database.ExecuteSql2(pstrSQL)
            ' With no matching rows nothing is executed, and the method still returns True.
            If odbcReader.HasRows Then
                ' Each pass advances one row and builds and runs exactly one UPDATE. Read returns
                ' False after the last row, which ends the loop.
                Do Until Not odbcReader.Read
                    ' A fresh statement is built for every row, so no SET text from an earlier row
                    ' carries over.
                    Dim sqlUpdate As String
                    sqlUpdate = "UPDATE JISY07031 SET "
                    ' NENDO is written back as quoted text with every single quote doubled, so a
                    ' value such as O'X becomes 'O''X' and the literal stays well formed. Because
                    ' the value is the one just read, the column ends up unchanged.
                    sqlUpdate &= " NENDO = " & " '" & Replace(odbcReader("tb1_NENDO").ToString(), "'", "''") & "'"
                    ' TCD, HCD and DIV are written without quotes, using the text form of the
                    ' values just read, so they also keep their current values.
                    sqlUpdate &= ",TCD = " & " " & odbcReader("tb1_TCD")
                    sqlUpdate &= ",HCD = " & " " & odbcReader("tb1_HCD")
                    sqlUpdate &= ",DIV = " & " " & odbcReader("tb1_DIV")
                    ' CHKKEY gets the same quote doubling as NENDO and is likewise written back
                    ' unchanged.
                    sqlUpdate &= ",CHKKEY = " & " '" & Replace(odbcReader("tb1_CHKKEY").ToString(), "'", "''") & "'"

                    ' Every J1001 column is set to an empty string; in the generated SQL this is
                    ' the two-quote literal ''.
                    sqlUpdate &= ",J100101 = " & " ''"
                    sqlUpdate &= ",J100102 = " & " ''"
                    sqlUpdate &= ",J100103 = " & " ''"
                    sqlUpdate &= ",J100104 = " & " ''"
                    sqlUpdate &= ",J100105 = " & " ''"
                    sqlUpdate &= ",J100106 = " & " ''"
                    sqlUpdate &= ",J100107 = " & " ''"
                    sqlUpdate &= ",J100108 = " & " ''"
                    sqlUpdate &= ",J100109 = " & " ''"

                    ' The J1002 group is blanked to empty strings in the same way.
                    sqlUpdate &= ",J100201 = " & " ''"
                    sqlUpdate &= ",J100202 = " & " ''"
                    sqlUpdate &= ",J100203 = " & " ''"
                    sqlUpdate &= ",J100204 = " & " ''"
                    sqlUpdate &= ",J100205 = " & " ''"
                    sqlUpdate &= ",J100206 = " & " ''"
                    sqlUpdate &= ",J100207 = " & " ''"
                    sqlUpdate &= ",J100208 = " & " ''"
                    sqlUpdate &= ",J100209 = " & " ''"

                    ' The J1003 group is also set to empty text.
                    sqlUpdate &= ",J100301 = " & " ''"
                    sqlUpdate &= ",J100302 = " & " ''"
                    sqlUpdate &= ",J100303 = " & " ''"
                    sqlUpdate &= ",J100304 = " & " ''"
                    sqlUpdate &= ",J100305 = " & " ''"
                    sqlUpdate &= ",J100306 = " & " ''"
                    sqlUpdate &= ",J100307 = " & " ''"
                    sqlUpdate &= ",J100308 = " & " ''"
                    sqlUpdate &= ",J100309 = " & " ''"

                    ' The J1004 group is the last of the J100 text groups and is blanked the same
                    ' way.
                    sqlUpdate &= ",J100401 = " & " ''"
                    sqlUpdate &= ",J100402 = " & " ''"
                    sqlUpdate &= ",J100403 = " & " ''"
                    sqlUpdate &= ",J100404 = " & " ''"
                    sqlUpdate &= ",J100405 = " & " ''"
                    sqlUpdate &= ",J100406 = " & " ''"
                    sqlUpdate &= ",J100407 = " & " ''"
                    sqlUpdate &= ",J100408 = " & " ''"
                    sqlUpdate &= ",J100409 = " & " ''"


                    ' The J1040 group is blanked to empty strings too. The J1041 group right after
                    ' it is written as the unquoted number 0 instead of empty text.
                    sqlUpdate &= ",J104001 = " & " ''"
                    sqlUpdate &= ",J104002 = " & " ''"
                    sqlUpdate &= ",J104003 = " & " ''"
                    sqlUpdate &= ",J104004 = " & " ''"
                    sqlUpdate &= ",J104005 = " & " ''"
                    sqlUpdate &= ",J104006 = " & " ''"
                    sqlUpdate &= ",J104007 = " & " ''"
                    sqlUpdate &= ",J104008 = " & " ''"
                    sqlUpdate &= ",J104009 = " & " ''"

                    '0にする
                    sqlUpdate &= ",J104101 = " & " " & 0
                    sqlUpdate &= ",J104102 = " & " " & 0
                    sqlUpdate &= ",J104103 = " & " " & 0
                    sqlUpdate &= ",J104104 = " & " " & 0
                    sqlUpdate &= ",J104105 = " & " " & 0
                    sqlUpdate &= ",J104106 = " & " " & 0
                    sqlUpdate &= ",J104107 = " & " " & 0
                    sqlUpdate &= ",J104108 = " & " " & 0
                    sqlUpdate &= ",J104109 = " & " " & 0

                    ' The J1042 group is the first whose values are kept. Each value is copied
                    ' from this row's tb1_ alias and written unquoted, so the column receives its
                    ' own current value in text form.
                    sqlUpdate &= ",J104201 = " & " " & odbcReader("tb1_J104201")
                    sqlUpdate &= ",J104202 = " & " " & odbcReader("tb1_J104202")
                    sqlUpdate &= ",J104203 = " & " " & odbcReader("tb1_J104203")
                    sqlUpdate &= ",J104204 = " & " " & odbcReader("tb1_J104204")
                    sqlUpdate &= ",J104205 = " & " " & odbcReader("tb1_J104205")
                    sqlUpdate &= ",J104206 = " & " " & odbcReader("tb1_J104206")
                    sqlUpdate &= ",J104207 = " & " " & odbcReader("tb1_J104207")
                    sqlUpdate &= ",J104208 = " & " " & odbcReader("tb1_J104208")
                    sqlUpdate &= ",J104209 = " & " " & odbcReader("tb1_J104209")

                    ' The J1047 group is carried over the same way as J1042.
                    sqlUpdate &= ",J104701 = " & " " & odbcReader("tb1_J104701")
                    sqlUpdate &= ",J104702 = " & " " & odbcReader("tb1_J104702")
                    sqlUpdate &= ",J104703 = " & " " & odbcReader("tb1_J104703")
                    sqlUpdate &= ",J104704 = " & " " & odbcReader("tb1_J104704")
                    sqlUpdate &= ",J104705 = " & " " & odbcReader("tb1_J104705")
                    sqlUpdate &= ",J104706 = " & " " & odbcReader("tb1_J104706")
                    sqlUpdate &= ",J104707 = " & " " & odbcReader("tb1_J104707")
                    sqlUpdate &= ",J104708 = " & " " & odbcReader("tb1_J104708")
                    sqlUpdate &= ",J104709 = " & " " & odbcReader("tb1_J104709")

                    ' The J1048 group is carried over as well. The J1041, J1044 and J1045 groups
                    ' on either side are the only numeric groups set to zero.
                    sqlUpdate &= ",J104801 = " & " " & odbcReader("tb1_J104801")
                    sqlUpdate &= ",J104802 = " & " " & odbcReader("tb1_J104802")
                    sqlUpdate &= ",J104803 = " & " " & odbcReader("tb1_J104803")
                    sqlUpdate &= ",J104804 = " & " " & odbcReader("tb1_J104804")
                    sqlUpdate &= ",J104805 = " & " " & odbcReader("tb1_J104805")
                    sqlUpdate &= ",J104806 = " & " " & odbcReader("tb1_J104806")
                    sqlUpdate &= ",J104807 = " & " " & odbcReader("tb1_J104807")
                    sqlUpdate &= ",J104808 = " & " " & odbcReader("tb1_J104808")
                    sqlUpdate &= ",J104809 = " & " " & odbcReader("tb1_J104809")

                    '0にする
                    sqlUpdate &= ",J104401 = " & " " & 0
                    sqlUpdate &= ",J104402 = " & " " & 0
                    sqlUpdate &= ",J104403 = " & " " & 0
                    sqlUpdate &= ",J104404 = " & " " & 0
                    sqlUpdate &= ",J104405 = " & " " & 0
                    sqlUpdate &= ",J104406 = " & " " & 0
                    sqlUpdate &= ",J104407 = " & " " & 0
                    sqlUpdate &= ",J104408 = " & " " & 0
                    sqlUpdate &= ",J104409 = " & " " & 0

                    '0にする
                    sqlUpdate &= ",J104501 = " & " " & 0
                    sqlUpdate &= ",J104502 = " & " " & 0
                    sqlUpdate &= ",J104503 = " & " " & 0
                    sqlUpdate &= ",J104504 = " & " " & 0
                    sqlUpdate &= ",J104505 = " & " " & 0
                    sqlUpdate &= ",J104506 = " & " " & 0
                    sqlUpdate &= ",J104507 = " & " " & 0
                    sqlUpdate &= ",J104508 = " & " " & 0
                    sqlUpdate &= ",J104509 = " & " " & 0

                    ' From here the J2 groups repeat the J1 pattern. J2001 to J2004 and J2040 are
                    ' blanked, J2041, J2044 and J2045 are zeroed, and J2042, J2047 and J2048 are
                    ' copied back from the row.
                    sqlUpdate &= ",J200101 = " & " ''"
                    sqlUpdate &= ",J200102 = " & " ''"
                    sqlUpdate &= ",J200103 = " & " ''"
                    sqlUpdate &= ",J200104 = " & " ''"
                    sqlUpdate &= ",J200105 = " & " ''"
                    sqlUpdate &= ",J200106 = " & " ''"
                    sqlUpdate &= ",J200107 = " & " ''"
                    sqlUpdate &= ",J200108 = " & " ''"
                    sqlUpdate &= ",J200109 = " & " ''"

                    ' The J2002 group is set to empty text.
                    sqlUpdate &= ",J200201 = " & " ''"
                    sqlUpdate &= ",J200202 = " & " ''"
                    sqlUpdate &= ",J200203 = " & " ''"
                    sqlUpdate &= ",J200204 = " & " ''"
                    sqlUpdate &= ",J200205 = " & " ''"
                    sqlUpdate &= ",J200206 = " & " ''"
                    sqlUpdate &= ",J200207 = " & " ''"
                    sqlUpdate &= ",J200208 = " & " ''"
                    sqlUpdate &= ",J200209 = " & " ''"

                    ' The J2003 group is set to empty text.
                    sqlUpdate &= ",J200301 = " & " ''"
                    sqlUpdate &= ",J200302 = " & " ''"
                    sqlUpdate &= ",J200303 = " & " ''"
                    sqlUpdate &= ",J200304 = " & " ''"
                    sqlUpdate &= ",J200305 = " & " ''"
                    sqlUpdate &= ",J200306 = " & " ''"
                    sqlUpdate &= ",J200307 = " & " ''"
                    sqlUpdate &= ",J200308 = " & " ''"
                    sqlUpdate &= ",J200309 = " & " ''"

                    ' The J2004 group is set to empty text, ending the J200 text groups.
                    sqlUpdate &= ",J200401 = " & " ''"
                    sqlUpdate &= ",J200402 = " & " ''"
                    sqlUpdate &= ",J200403 = " & " ''"
                    sqlUpdate &= ",J200404 = " & " ''"
                    sqlUpdate &= ",J200405 = " & " ''"
                    sqlUpdate &= ",J200406 = " & " ''"
                    sqlUpdate &= ",J200407 = " & " ''"
                    sqlUpdate &= ",J200408 = " & " ''"
                    sqlUpdate &= ",J200409 = " & " ''"


                    ' The J2040 group is blanked the same way as J1040 above.
                    sqlUpdate &= ",J204001 = " & " ''"
                    sqlUpdate &= ",J204002 = " & " ''"
                    sqlUpdate &= ",J204003 = " & " ''"
                    sqlUpdate &= ",J204004 = " & " ''"
                    sqlUpdate &= ",J204005 = " & " ''"
                    sqlUpdate &= ",J204006 = " & " ''"
                    sqlUpdate &= ",J204007 = " & " ''"
                    sqlUpdate &= ",J204008 = " & " ''"
                    sqlUpdate &= ",J204009 = " & " ''"

                    '0にする
                    sqlUpdate &= ",J204101 = " & " " & 0
                    sqlUpdate &= ",J204102 = " & " " & 0
                    sqlUpdate &= ",J204103 = " & " " & 0
                    sqlUpdate &= ",J204104 = " & " " & 0
                    sqlUpdate &= ",J204105 = " & " " & 0
                    sqlUpdate &= ",J204106 = " & " " & 0
                    sqlUpdate &= ",J204107 = " & " " & 0
                    sqlUpdate &= ",J204108 = " & " " & 0
                    sqlUpdate &= ",J204109 = " & " " & 0

                    ' As with J1042, these values come from the current row and are written back
                    ' unchanged.
                    sqlUpdate &= ",J204201 = " & " " & odbcReader("tb1_J204201")
                    sqlUpdate &= ",J204202 = " & " " & odbcReader("tb1_J204202")
                    sqlUpdate &= ",J204203 = " & " " & odbcReader("tb1_J204203")
                    sqlUpdate &= ",J204204 = " & " " & odbcReader("tb1_J204204")
                    sqlUpdate &= ",J204205 = " & " " & odbcReader("tb1_J204205")
                    sqlUpdate &= ",J204206 = " & " " & odbcReader("tb1_J204206")
                    sqlUpdate &= ",J204207 = " & " " & odbcReader("tb1_J204207")
                    sqlUpdate &= ",J204208 = " & " " & odbcReader("tb1_J204208")
                    sqlUpdate &= ",J204209 = " & " " & odbcReader("tb1_J204209")

                    ' The J2047 group is copied back the same way.
                    sqlUpdate &= ",J204701 = " & " " & odbcReader("tb1_J204701")
                    sqlUpdate &= ",J204702 = " & " " & odbcReader("tb1_J204702")
                    sqlUpdate &= ",J204703 = " & " " & odbcReader("tb1_J204703")
                    sqlUpdate &= ",J204704 = " & " " & odbcReader("tb1_J204704")
                    sqlUpdate &= ",J204705 = " & " " & odbcReader("tb1_J204705")
                    sqlUpdate &= ",J204706 = " & " " & odbcReader("tb1_J204706")
                    sqlUpdate &= ",J204707 = " & " " & odbcReader("tb1_J204707")
                    sqlUpdate &= ",J204708 = " & " " & odbcReader("tb1_J204708")
                    sqlUpdate &= ",J204709 = " & " " & odbcReader("tb1_J204709")

                    ' The J2048 group is the last one copied from the row. The zeroed J2044 and
                    ' J2045 groups follow it.
                    sqlUpdate &= ",J204801 = " & " " & odbcReader("tb1_J204801")
                    sqlUpdate &= ",J204802 = " & " " & odbcReader("tb1_J204802")
                    sqlUpdate &= ",J204803 = " & " " & odbcReader("tb1_J204803")
                    sqlUpdate &= ",J204804 = " & " " & odbcReader("tb1_J204804")
                    sqlUpdate &= ",J204805 = " & " " & odbcReader("tb1_J204805")
                    sqlUpdate &= ",J204806 = " & " " & odbcReader("tb1_J204806")
                    sqlUpdate &= ",J204807 = " & " " & odbcReader("tb1_J204807")
                    sqlUpdate &= ",J204808 = " & " " & odbcReader("tb1_J204808")
                    sqlUpdate &= ",J204809 = " & " " & odbcReader("tb1_J204809")

                    '0にする
                    sqlUpdate &= ",J204401 = " & " " & 0
                    sqlUpdate &= ",J204402 = " & " " & 0
                    sqlUpdate &= ",J204403 = " & " " & 0
                    sqlUpdate &= ",J204404 = " & " " & 0
                    sqlUpdate &= ",J204405 = " & " " & 0
                    sqlUpdate &= ",J204406 = " & " " & 0
                    sqlUpdate &= ",J204407 = " & " " & 0
                    sqlUpdate &= ",J204408 = " & " " & 0
                    sqlUpdate &= ",J204409 = " & " " & 0

                    '0にする
                    sqlUpdate &= ",J204501 = " & " " & 0
                    sqlUpdate &= ",J204502 = " & " " & 0
                    sqlUpdate &= ",J204503 = " & " " & 0
                    sqlUpdate &= ",J204504 = " & " " & 0
                    sqlUpdate &= ",J204505 = " & " " & 0
                    sqlUpdate &= ",J204506 = " & " " & 0
                    sqlUpdate &= ",J204507 = " & " " & 0
                    sqlUpdate &= ",J204508 = " & " " & 0
                    sqlUpdate &= ",J204509 = " & " " & 0

                    ' Only PKSEQ picks the target row, and the trailing semicolon ends the
                    ' statement. If several rows shared one PKSEQ, all of them would receive this
                    ' row's values.
                    sqlUpdate &= " where PKSEQ = " & odbcReader("tb1_PKSEQ") & ";"
                    ' The statement runs at once, one call per row. An exception here stops the
                    ' loop, so rows after the failing one are not processed.
                    _database.ExecuteSql(sqlUpdate)

                Loop
            End If
            ' Reached only when the loop ends normally, including the case with no rows.
            intERRsw = True

        Catch myException As Exception
            ' The method name is put in front of the message and the original exception is kept as
            ' InnerException, so callers see where the failure happened and still have the full
            ' cause.
            Throw New Exception("J06031更CL1 " & myException.Message, myException)
        Finally
            ' Runs on both success and failure. The Nothing check covers a failure inside
            ' ExecuteSql2 before the reader was assigned.
            If odbcReader IsNot Nothing Then
                odbcReader.Dispose()
            End If
        End Try
        ' Only reached after the Try block completes, at which point intERRsw is True; failures
        ' leave by the Throw in Catch instead.
        Return intERRsw
    End Function

End Class
