Option Strict Off
Option Explicit On

Imports System.Data.OleDb
Imports System.Data.Odbc

Partial Public Class ClsKousinJ

#Region " J06021更CL1 "

    ''' <summary>
    ''' Clears the result columns of every matching JISY07021 record for FiscalYear and
    ''' PrefectureNumber. gikbn1 selects single-insurer or selected-insurers mode. Returns True once
    ''' all matched rows have been processed, including when none matched; failures surface as
    ''' exceptions rather than False.
    ''' </summary>
    Public Function J06021更CL1(ByVal gikbn1 As Integer) As Boolean

        ' tSql collects the SELECT one fragment at a time, and every fragment after the first
        ' begins with a space or a comma so that the pieces join into valid SQL without further
        ' separators. The WHERE clause takes its values from FiscalYear, PrefectureNumber,
        ' InsurerNumber and gikbn1.
        Dim tSql As String
        ' tSqlU holds the UPDATE for the current row only; it is assigned afresh at the top of
        ' each loop pass.
        Dim tSqlU As String
        ' readDr starts as Nothing so that the Finally block can tell whether a reader was ever
        ' opened before it disposes it.
        Dim readDr As OdbcDataReader = Nothing
        ' RET changes to True only after the loop ends. Because the Catch block always rethrows,
        ' the initial False is never returned.
        Dim RET As Boolean = False

        ' The keyword and the first column are kept as separate fragments, so the column list that
        ' follows can be reordered without touching the keyword.
        tSql = "select "

        ' The tb1_ aliases are the names the loop reads back through readDr(...), so renaming an
        ' alias here means changing the matching read in the UPDATE builder below.
        tSql &= " tb1.PKSEQ as tb1_PKSEQ"
        tSql &= ",tb1.NENDO as tb1_NENDO"
        tSql &= ",tb1.TUKI as tb1_TUKI"
        tSql &= ",tb1.TCD as tb1_TCD"
        tSql &= ",tb1.HCD as tb1_HCD"
        tSql &= ",tb1.DIV as tb1_DIV"
        tSql &= ",tb1.CHKKEY as tb1_CHKKEY"

        ' The J columns come in eight groups of nine, numbered 1001 to 1004, 1040, 1041, 1044 and
        ' 1045, each with suffixes 01 to 09. That gives 72 columns in this block, the same groups
        ' and order the UPDATE clears.
        tSql &= ",tb1.J100101 as tb1_J100101"
        tSql &= ",tb1.J100102 as tb1_J100102"
        tSql &= ",tb1.J100103 as tb1_J100103"
        tSql &= ",tb1.J100104 as tb1_J100104"
        tSql &= ",tb1.J100105 as tb1_J100105"
        tSql &= ",tb1.J100106 as tb1_J100106"
        tSql &= ",tb1.J100107 as tb1_J100107"
        tSql &= ",tb1.J100108 as tb1_J100108"
        tSql &= ",tb1.J100109 as tb1_J100109"
        tSql &= ",tb1.J100201 as tb1_J100201"
        tSql &= ",tb1.J100202 as tb1_J100202"
        tSql &= ",tb1.J100203 as tb1_J100203"
        tSql &= ",tb1.J100204 as tb1_J100204"
        tSql &= ",tb1.J100205 as tb1_J100205"
        tSql &= ",tb1.J100206 as tb1_J100206"
        tSql &= ",tb1.J100207 as tb1_J100207"
        tSql &= ",tb1.J100208 as tb1_J100208"
        tSql &= ",tb1.J100209 as tb1_J100209"
        tSql &= ",tb1.J100301 as tb1_J100301"
        tSql &= ",tb1.J100302 as tb1_J100302"
        tSql &= ",tb1.J100303 as tb1_J100303"
        tSql &= ",tb1.J100304 as tb1_J100304"
        tSql &= ",tb1.J100305 as tb1_J100305"
        tSql &= ",tb1.J100306 as tb1_J100306"
        tSql &= ",tb1.J100307 as tb1_J100307"
        tSql &= ",tb1.J100308 as tb1_J100308"
        tSql &= ",tb1.J100309 as tb1_J100309"
        tSql &= ",tb1.J100401 as tb1_J100401"
        tSql &= ",tb1.J100402 as tb1_J100402"
        tSql &= ",tb1.J100403 as tb1_J100403"
        tSql &= ",tb1.J100404 as tb1_J100404"
        tSql &= ",tb1.J100405 as tb1_J100405"
        tSql &= ",tb1.J100406 as tb1_J100406"
        tSql &= ",tb1.J100407 as tb1_J100407"
        tSql &= ",tb1.J100408 as tb1_J100408"
        tSql &= ",tb1.J100409 as tb1_J100409"
        tSql &= ",tb1.J104001 as tb1_J104001"
        tSql &= ",tb1.J104002 as tb1_J104002"
        tSql &= ",tb1.J104003 as tb1_J104003"
        tSql &= ",tb1.J104004 as tb1_J104004"
        tSql &= ",tb1.J104005 as tb1_J104005"
        tSql &= ",tb1.J104006 as tb1_J104006"
        tSql &= ",tb1.J104007 as tb1_J104007"
        tSql &= ",tb1.J104008 as tb1_J104008"
        tSql &= ",tb1.J104009 as tb1_J104009"
        tSql &= ",tb1.J104101 as tb1_J104101"
        tSql &= ",tb1.J104102 as tb1_J104102"
        tSql &= ",tb1.J104103 as tb1_J104103"
        tSql &= ",tb1.J104104 as tb1_J104104"
        tSql &= ",tb1.J104105 as tb1_J104105"
        tSql &= ",tb1.J104106 as tb1_J104106"
        tSql &= ",tb1.J104107 as tb1_J104107"
        tSql &= ",tb1.J104108 as tb1_J104108"
        tSql &= ",tb1.J104109 as tb1_J104109"
        tSql &= ",tb1.J104401 as tb1_J104401"
        tSql &= ",tb1.J104402 as tb1_J104402"
        tSql &= ",tb1.J104403 as tb1_J104403"
        tSql &= ",tb1.J104404 as tb1_J104404"
        tSql &= ",tb1.J104405 as tb1_J104405"
        tSql &= ",tb1.J104406 as tb1_J104406"
        tSql &= ",tb1.J104407 as tb1_J104407"
        tSql &= ",tb1.J104408 as tb1_J104408"
        tSql &= ",tb1.J104409 as tb1_J104409"
        tSql &= ",tb1.J104501 as tb1_J104501"
        tSql &= ",tb1.J104502 as tb1_J104502"
        tSql &= ",tb1.J104503 as tb1_J104503"
        tSql &= ",tb1.J104504 as tb1_J104504"
        tSql &= ",tb1.J104505 as tb1_J104505"
        tSql &= ",tb1.J104506 as tb1_J104506"
        tSql &= ",tb1.J104507 as tb1_J104507"
        tSql &= ",tb1.J104508 as tb1_J104508"
        tSql &= ",tb1.J104509 as tb1_J104509"
        ' This 2xxx block repeats the 1xxx groups with the same nine suffixes each, 72 more
        ' columns, so the SELECT lists 144 J columns in total.
        tSql &= ",tb1.J200101 as tb1_J200101"
        tSql &= ",tb1.J200102 as tb1_J200102"
        tSql &= ",tb1.J200103 as tb1_J200103"
        tSql &= ",tb1.J200104 as tb1_J200104"
        tSql &= ",tb1.J200105 as tb1_J200105"
        tSql &= ",tb1.J200106 as tb1_J200106"
        tSql &= ",tb1.J200107 as tb1_J200107"
        tSql &= ",tb1.J200108 as tb1_J200108"
        tSql &= ",tb1.J200109 as tb1_J200109"
        tSql &= ",tb1.J200201 as tb1_J200201"
        tSql &= ",tb1.J200202 as tb1_J200202"
        tSql &= ",tb1.J200203 as tb1_J200203"
        tSql &= ",tb1.J200204 as tb1_J200204"
        tSql &= ",tb1.J200205 as tb1_J200205"
        tSql &= ",tb1.J200206 as tb1_J200206"
        tSql &= ",tb1.J200207 as tb1_J200207"
        tSql &= ",tb1.J200208 as tb1_J200208"
        tSql &= ",tb1.J200209 as tb1_J200209"
        tSql &= ",tb1.J200301 as tb1_J200301"
        tSql &= ",tb1.J200302 as tb1_J200302"
        tSql &= ",tb1.J200303 as tb1_J200303"
        tSql &= ",tb1.J200304 as tb1_J200304"
        tSql &= ",tb1.J200305 as tb1_J200305"
        tSql &= ",tb1.J200306 as tb1_J200306"
        tSql &= ",tb1.J200307 as tb1_J200307"
        tSql &= ",tb1.J200308 as tb1_J200308"
        tSql &= ",tb1.J200309 as tb1_J200309"
        tSql &= ",tb1.J200401 as tb1_J200401"
        tSql &= ",tb1.J200402 as tb1_J200402"
        tSql &= ",tb1.J200403 as tb1_J200403"
        tSql &= ",tb1.J200404 as tb1_J200404"
        tSql &= ",tb1.J200405 as tb1_J200405"
        tSql &= ",tb1.J200406 as tb1_J200406"
        tSql &= ",tb1.J200407 as tb1_J200407"
        tSql &= ",tb1.J200408 as tb1_J200408"
        tSql &= ",tb1.J200409 as tb1_J200409"
        tSql &= ",tb1.J204001 as tb1_J204001"
        tSql &= ",tb1.J204002 as tb1_J204002"
        tSql &= ",tb1.J204003 as tb1_J204003"
        tSql &= ",tb1.J204004 as tb1_J204004"
        tSql &= ",tb1.J204005 as tb1_J204005"
        tSql &= ",tb1.J204006 as tb1_J204006"
        tSql &= ",tb1.J204007 as tb1_J204007"
        tSql &= ",tb1.J204008 as tb1_J204008"
        tSql &= ",tb1.J204009 as tb1_J204009"
        tSql &= ",tb1.J204101 as tb1_J204101"
        tSql &= ",tb1.J204102 as tb1_J204102"
        tSql &= ",tb1.J204103 as tb1_J204103"
        tSql &= ",tb1.J204104 as tb1_J204104"
        tSql &= ",tb1.J204105 as tb1_J204105"
        tSql &= ",tb1.J204106 as tb1_J204106"
        tSql &= ",tb1.J204107 as tb1_J204107"
        tSql &= ",tb1.J204108 as tb1_J204108"
        tSql &= ",tb1.J204109 as tb1_J204109"
        tSql &= ",tb1.J204401 as tb1_J204401"
        tSql &= ",tb1.J204402 as tb1_J204402"
        tSql &= ",tb1.J204403 as tb1_J204403"
        tSql &= ",tb1.J204404 as tb1_J204404"
        tSql &= ",tb1.J204405 as tb1_J204405"
        tSql &= ",tb1.J204406 as tb1_J204406"
        tSql &= ",tb1.J204407 as tb1_J204407"
        tSql &= ",tb1.J204408 as tb1_J204408"
        tSql &= ",tb1.J204409 as tb1_J204409"
        tSql &= ",tb1.J204501 as tb1_J204501"
        tSql &= ",tb1.J204502 as tb1_J204502"
        tSql &= ",tb1.J204503 as tb1_J204503"
        tSql &= ",tb1.J204504 as tb1_J204504"
        tSql &= ",tb1.J204505 as tb1_J204505"
        tSql &= ",tb1.J204506 as tb1_J204506"
        tSql &= ",tb1.J204507 as tb1_J204507"
        tSql &= ",tb1.J204508 as tb1_J204508"
        tSql &= ",tb1.J204509 as tb1_J204509"
        ' The tb1 alias matters beyond brevity: the correlated subquery on 保険者マスタ refers to
        ' tb1.TCD and tb1.HCD to find each row's own master record.
        tSql &= " from JISY07021 as tb1"
        ' NENDO is compared as text against FiscalYear converted to a string, so the stored NENDO
        ' values must use the same form that conversion produces.
        tSql &= "  where tb1.NENDO =  '" & FiscalYear & "'"
        ' TCD is compared as a number, with no quotes. For example, a PrefectureNumber of 13
        ' produces "and tb1.TCD = 13".
        tSql &= "  and  tb1.TCD =  " & PrefectureNumber.ToString
        ' This opens two parentheses that the subquery line closes. Traced with InsurerNumber 301
        ' and gikbn1 0, the clause reads "((tb1.HCD = 301 and 0 = 0) or ((select SEL ...) = 1 and
        ' 0= 1))", so only HCD 301 qualifies. With gikbn1 1, the first branch becomes "and 1 = 0"
        ' and is false, leaving the SEL test in control.
        tSql &= "  and  ((tb1.HCD =  " & InsurerNumber.ToString
        ' gikbn1 = 0 picks only the row for InsurerNumber, gikbn1 = 1 picks every insurer whose
        ' master record has SEL = 1, and any other value matches no rows. An insurer with no
        ' master row gives a NULL subquery result, so it is never picked in mode 1.
        tSql &= "  and   " & gikbn1.ToString & " = 0) or ( (select SEL from 保険者マスタ where "
        ' The trailing "))" closes both the subquery branch and the OR group opened on the HCD
        ' line. Adding a condition inside this group must keep that balance, or the following
        ' "and" clauses would attach to the wrong branch.
        tSql &= " TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1)) "
        ' This range applies in both modes, so an InsurerNumber outside 300 to 887 matches nothing
        ' even when gikbn1 = 0.
        tSql &= " and  tb1.HCD between 300 and 887 "
        ' 00 is an unquoted numeric literal, so it equals 0 and selects rows whose DIV is zero.
        ' The UPDATE writes DIV back unquoted in the same way.
        tSql &= " and  tb1.DIV = 00 "

        ' One Try covers both the SELECT and every UPDATE. Each UPDATE is a separate ExecuteSql
        ' call and the method opens no transaction itself, so a failure on one row leaves the
        ' statements already sent for earlier rows behind it.
        Try

            ' The reader stays open while each UPDATE is issued, one statement per row.
            readDr = _database.ExecuteSql2(tSql)

            ' With no matching rows nothing is updated and the method still returns True.
            If readDr.HasRows Then
                ' Read moves to the next matched row and returns False after the last one, which
                ' ends the loop; each pass handles exactly one row.
                Do While readDr.Read

                    ' tSqlU is assigned here rather than appended to, so the previous row's
                    ' statement never carries over into this one.
                    tSqlU = "UPDATE JISY07021 SET "

                    ' The key columns are written back with the values just read, so only the
                    ' result columns below actually change. Quotes are doubled to keep the text
                    ' literal intact, and appending "" turns a NULL NENDO or CHKKEY into an empty
                    ' string.
                    tSqlU += " NENDO =  '" & Replace(readDr("tb1_NENDO") & "", "'", "''") & "'"
                    ' These three values are spliced in unquoted. Any row that reaches this point
                    ' passed the TCD, HCD range and DIV conditions, so each of the three holds a
                    ' non-NULL number that can be written back as it was read.
                    tSqlU += ",TCD =  " & readDr("tb1_TCD")
                    tSqlU += ",HCD =  " & readDr("tb1_HCD")
                    tSqlU += ",DIV =  " & readDr("tb1_DIV")
                    tSqlU += ",CHKKEY =  '" & Replace(readDr("tb1_CHKKEY") & "", "'", "''") & "'"

                    ' Columns in the 1001 to 1004 and 1040 groups are cleared to '' and those in
                    ' the 1041, 1044 and 1045 groups to 0. The 2xxx block repeats the same split,
                    ' so keep the two blocks in step when adding columns.
                    tSqlU += ",J100101 =  ''"
                    tSqlU += ",J100102 =  ''"
                    tSqlU += ",J100103 =  ''"
                    tSqlU += ",J100104 =  ''"
                    tSqlU += ",J100105 =  ''"
                    tSqlU += ",J100106 =  ''"
                    tSqlU += ",J100107 =  ''"
                    tSqlU += ",J100108 =  ''"
                    tSqlU += ",J100109 =  ''"
                    tSqlU += ",J100201 =  ''"
                    tSqlU += ",J100202 =  ''"
                    tSqlU += ",J100203 =  ''"
                    tSqlU += ",J100204 =  ''"
                    tSqlU += ",J100205 =  ''"
                    tSqlU += ",J100206 =  ''"
                    tSqlU += ",J100207 =  ''"
                    tSqlU += ",J100208 =  ''"
                    tSqlU += ",J100209 =  ''"
                    tSqlU += ",J100301 =  ''"
                    tSqlU += ",J100302 =  ''"
                    tSqlU += ",J100303 =  ''"
                    tSqlU += ",J100304 =  ''"
                    tSqlU += ",J100305 =  ''"
                    tSqlU += ",J100306 =  ''"
                    tSqlU += ",J100307 =  ''"
                    tSqlU += ",J100308 =  ''"
                    tSqlU += ",J100309 =  ''"
                    tSqlU += ",J100401 =  ''"
                    tSqlU += ",J100402 =  ''"
                    tSqlU += ",J100403 =  ''"
                    tSqlU += ",J100404 =  ''"
                    tSqlU += ",J100405 =  ''"
                    tSqlU += ",J100406 =  ''"
                    tSqlU += ",J100407 =  ''"
                    tSqlU += ",J100408 =  ''"
                    tSqlU += ",J100409 =  ''"
                    tSqlU += ",J104001 =  ''"
                    tSqlU += ",J104002 =  ''"
                    tSqlU += ",J104003 =  ''"
                    tSqlU += ",J104004 =  ''"
                    tSqlU += ",J104005 =  ''"
                    tSqlU += ",J104006 =  ''"
                    tSqlU += ",J104007 =  ''"
                    tSqlU += ",J104008 =  ''"
                    tSqlU += ",J104009 =  ''"
                    ' Appending the Integer 0 with & converts it to the text "0", so this line
                    ' yields ",J104101 =  0", a numeric zero rather than an empty string.
                    tSqlU += ",J104101 =  " & 0
                    tSqlU += ",J104102 =  " & 0
                    tSqlU += ",J104103 =  " & 0
                    tSqlU += ",J104104 =  " & 0
                    tSqlU += ",J104105 =  " & 0
                    tSqlU += ",J104106 =  " & 0
                    tSqlU += ",J104107 =  " & 0
                    tSqlU += ",J104108 =  " & 0
                    tSqlU += ",J104109 =  " & 0
                    tSqlU += ",J104401 =  " & 0
                    tSqlU += ",J104402 =  " & 0
                    tSqlU += ",J104403 =  " & 0
                    tSqlU += ",J104404 =  " & 0
                    tSqlU += ",J104405 =  " & 0
                    tSqlU += ",J104406 =  " & 0
                    tSqlU += ",J104407 =  " & 0
                    tSqlU += ",J104408 =  " & 0
                    tSqlU += ",J104409 =  " & 0
                    tSqlU += ",J104501 =  " & 0
                    tSqlU += ",J104502 =  " & 0
                    tSqlU += ",J104503 =  " & 0
                    tSqlU += ",J104504 =  " & 0
                    tSqlU += ",J104505 =  " & 0
                    tSqlU += ",J104506 =  " & 0
                    tSqlU += ",J104507 =  " & 0
                    tSqlU += ",J104508 =  " & 0
                    tSqlU += ",J104509 =  " & 0

                    ' The 2xxx block follows the same pattern as above: groups 2001 to 2004 and
                    ' 2040 get '' from here, and groups 2041, 2044 and 2045 get 0 from J204101 on.
                    ' Every SET item after NENDO starts with its own comma, so a new column goes
                    ' in as ",NAME =  value".
                    tSqlU += ",J200101 =  ''"
                    tSqlU += ",J200102 =  ''"
                    tSqlU += ",J200103 =  ''"
                    tSqlU += ",J200104 =  ''"
                    tSqlU += ",J200105 =  ''"
                    tSqlU += ",J200106 =  ''"
                    tSqlU += ",J200107 =  ''"
                    tSqlU += ",J200108 =  ''"
                    tSqlU += ",J200109 =  ''"
                    tSqlU += ",J200201 =  ''"
                    tSqlU += ",J200202 =  ''"
                    tSqlU += ",J200203 =  ''"
                    tSqlU += ",J200204 =  ''"
                    tSqlU += ",J200205 =  ''"
                    tSqlU += ",J200206 =  ''"
                    tSqlU += ",J200207 =  ''"
                    tSqlU += ",J200208 =  ''"
                    tSqlU += ",J200209 =  ''"
                    tSqlU += ",J200301 =  ''"
                    tSqlU += ",J200302 =  ''"
                    tSqlU += ",J200303 =  ''"
                    tSqlU += ",J200304 =  ''"
                    tSqlU += ",J200305 =  ''"
                    tSqlU += ",J200306 =  ''"
                    tSqlU += ",J200307 =  ''"
                    tSqlU += ",J200308 =  ''"
                    tSqlU += ",J200309 =  ''"
                    tSqlU += ",J200401 =  ''"
                    tSqlU += ",J200402 =  ''"
                    tSqlU += ",J200403 =  ''"
                    tSqlU += ",J200404 =  ''"
                    tSqlU += ",J200405 =  ''"
                    tSqlU += ",J200406 =  ''"
                    tSqlU += ",J200407 =  ''"
                    tSqlU += ",J200408 =  ''"
                    tSqlU += ",J200409 =  ''"
                    tSqlU += ",J204001 =  ''"
                    tSqlU += ",J204002 =  ''"
                    tSqlU += ",J204003 =  ''"
                    tSqlU += ",J204004 =  ''"
                    tSqlU += ",J204005 =  ''"
                    tSqlU += ",J204006 =  ''"
                    tSqlU += ",J204007 =  ''"
                    tSqlU += ",J204008 =  ''"
                    tSqlU += ",J204009 =  ''"
                    ' From here to J204509, the 2041, 2044 and 2045 groups are set to numeric
                    ' zero, matching the 1041, 1044 and 1045 groups.
                    tSqlU += ",J204101 =  " & 0
                    tSqlU += ",J204102 =  " & 0
                    tSqlU += ",J204103 =  " & 0
                    tSqlU += ",J204104 =  " & 0
                    tSqlU += ",J204105 =  " & 0
                    tSqlU += ",J204106 =  " & 0
                    tSqlU += ",J204107 =  " & 0
                    tSqlU += ",J204108 =  " & 0
                    tSqlU += ",J204109 =  " & 0
                    tSqlU += ",J204401 =  " & 0
                    tSqlU += ",J204402 =  " & 0
                    tSqlU += ",J204403 =  " & 0
                    tSqlU += ",J204404 =  " & 0
                    tSqlU += ",J204405 =  " & 0
                    tSqlU += ",J204406 =  " & 0
                    tSqlU += ",J204407 =  " & 0
                    tSqlU += ",J204408 =  " & 0
                    tSqlU += ",J204409 =  " & 0
                    tSqlU += ",J204501 =  " & 0
                    tSqlU += ",J204502 =  " & 0
                    tSqlU += ",J204503 =  " & 0
                    tSqlU += ",J204504 =  " & 0
                    tSqlU += ",J204505 =  " & 0
                    tSqlU += ",J204506 =  " & 0
                    tSqlU += ",J204507 =  " & 0
                    tSqlU += ",J204508 =  " & 0
                    tSqlU += ",J204509 =  " & 0

                    ' PKSEQ alone identifies the row, so exactly the record read in this pass is
                    ' reset.
                    tSqlU += " where PKSEQ = " & readDr("tb1_PKSEQ") & ";"
                    ' This runs the UPDATE against JISY07021 while the SELECT over the same table
                    ' is still being read. The key and filter columns are written back with their
                    ' read values, so an updated row still satisfies the SELECT's conditions. The
                    ' trailing semicolon ends the single statement each call carries.
                    _database.ExecuteSql(tSqlU)

                Loop
            End If
            ' Reached only after every matched row has been updated without an exception.
            RET = True
        Catch ex As Exception
            ' The method name is prefixed to the message and the original exception is kept as the
            ' inner exception.
            Throw New Exception("J06021更CL1 " & ex.Message, ex)
        Finally
            ' Disposes the reader on both success and failure; it is Nothing if ExecuteSql2 itself
            ' failed.
            If readDr IsNot Nothing Then
                readDr.Dispose()
            End If
        End Try

        ' Placed after End Try. Because the Catch always rethrows, control reaches this line only
        ' on the success path, where RET has already been set.
        Return RET

    End Function
#End Region

End Class
