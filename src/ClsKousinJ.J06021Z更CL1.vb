Option Strict Off
Option Explicit On

Imports System.Data.Odbc
Partial Public Class ClsKousinJ

    '特会テーブル作成（１号被保険者等）
    Public Function J06021Z更CL1(gikbn1 As Integer) As Boolean
        ' objReader starts as Nothing so the Finally block can tell whether ExecuteSql2 ever
        ' handed back a reader. If building or running the select throws first, there is nothing
        ' to dispose and the guard skips the call.
        Dim objReader As OdbcDataReader = Nothing
        ' wUpdate holds one complete UPDATE statement at a time. It is reassigned, not appended
        ' to, at the start of each loop pass, so no text from the previous row's statement carries
        ' into the next one.
        Dim wUpdate As String
        ' wSQL is assembled once, before the Try, and run exactly once. Only the pieces that
        ' depend on FiscalYear, PrefectureNumber, InsurerNumber and gikbn1 change from call to
        ' call.
        Dim wSQL As String
        ' blnRet is set to True only after the select and every update have finished. Because the
        ' Catch block always rethrows, a caller either gets True or an exception, and False never
        ' comes back from this method.
        Dim blnRet As Boolean = False

        ' Only PKSEQ and the key columns of this result are read below. The other selected columns
        ' do not affect what gets cleared.
        wSQL = "select "
        ' Every column is aliased with a tb1_ prefix, and the reader lookups in the loop use those
        ' alias names. Renaming an alias here means changing the matching objReader("tb1_...")
        ' lookup as well, or that lookup fails at run time. PKSEQ goes unquoted into each update's
        ' where clause, so it must be a non-null number.
        wSQL &= " tb1.PKSEQ as tb1_PKSEQ"
        ' After the first column, each fragment begins with a comma and none ends with one. A new
        ' column added anywhere in the list must follow the same pattern, or the select text
        ' becomes invalid.
        wSQL &= ",tb1.NENDO as tb1_NENDO"
        wSQL &= ",tb1.TUKI as tb1_TUKI"
        wSQL &= ",tb1.TCD as tb1_TCD"
        wSQL &= ",tb1.HCD as tb1_HCD"
        wSQL &= ",tb1.DIV as tb1_DIV"
        wSQL &= ",tb1.CHKKEY as tb1_CHKKEY"
        wSQL &= ",tb1.J100101 as tb1_J100101"
        wSQL &= ",tb1.J100102 as tb1_J100102"
        wSQL &= ",tb1.J100103 as tb1_J100103"
        wSQL &= ",tb1.J100104 as tb1_J100104"
        wSQL &= ",tb1.J100105 as tb1_J100105"
        wSQL &= ",tb1.J100106 as tb1_J100106"
        wSQL &= ",tb1.J100107 as tb1_J100107"
        wSQL &= ",tb1.J100108 as tb1_J100108"
        wSQL &= ",tb1.J100109 as tb1_J100109"
        wSQL &= ",tb1.J100201 as tb1_J100201"
        wSQL &= ",tb1.J100202 as tb1_J100202"
        wSQL &= ",tb1.J100203 as tb1_J100203"
        wSQL &= ",tb1.J100204 as tb1_J100204"
        wSQL &= ",tb1.J100205 as tb1_J100205"
        wSQL &= ",tb1.J100206 as tb1_J100206"
        wSQL &= ",tb1.J100207 as tb1_J100207"
        wSQL &= ",tb1.J100208 as tb1_J100208"
        wSQL &= ",tb1.J100209 as tb1_J100209"
        wSQL &= ",tb1.J100301 as tb1_J100301"
        wSQL &= ",tb1.J100302 as tb1_J100302"
        wSQL &= ",tb1.J100303 as tb1_J100303"
        wSQL &= ",tb1.J100304 as tb1_J100304"
        wSQL &= ",tb1.J100305 as tb1_J100305"
        wSQL &= ",tb1.J100306 as tb1_J100306"
        wSQL &= ",tb1.J100307 as tb1_J100307"
        wSQL &= ",tb1.J100308 as tb1_J100308"
        wSQL &= ",tb1.J100309 as tb1_J100309"
        wSQL &= ",tb1.J100401 as tb1_J100401"
        wSQL &= ",tb1.J100402 as tb1_J100402"
        wSQL &= ",tb1.J100403 as tb1_J100403"
        wSQL &= ",tb1.J100404 as tb1_J100404"
        wSQL &= ",tb1.J100405 as tb1_J100405"
        wSQL &= ",tb1.J100406 as tb1_J100406"
        wSQL &= ",tb1.J100407 as tb1_J100407"
        wSQL &= ",tb1.J100408 as tb1_J100408"
        wSQL &= ",tb1.J100409 as tb1_J100409"
        wSQL &= ",tb1.J104001 as tb1_J104001"
        wSQL &= ",tb1.J104002 as tb1_J104002"
        wSQL &= ",tb1.J104003 as tb1_J104003"
        wSQL &= ",tb1.J104004 as tb1_J104004"
        wSQL &= ",tb1.J104005 as tb1_J104005"
        wSQL &= ",tb1.J104006 as tb1_J104006"
        wSQL &= ",tb1.J104007 as tb1_J104007"
        wSQL &= ",tb1.J104008 as tb1_J104008"
        wSQL &= ",tb1.J104009 as tb1_J104009"
        wSQL &= ",tb1.J104101 as tb1_J104101"
        wSQL &= ",tb1.J104102 as tb1_J104102"
        wSQL &= ",tb1.J104103 as tb1_J104103"
        wSQL &= ",tb1.J104104 as tb1_J104104"
        wSQL &= ",tb1.J104105 as tb1_J104105"
        wSQL &= ",tb1.J104106 as tb1_J104106"
        wSQL &= ",tb1.J104107 as tb1_J104107"
        wSQL &= ",tb1.J104108 as tb1_J104108"
        wSQL &= ",tb1.J104109 as tb1_J104109"
        wSQL &= ",tb1.J104401 as tb1_J104401"
        wSQL &= ",tb1.J104402 as tb1_J104402"
        wSQL &= ",tb1.J104403 as tb1_J104403"
        wSQL &= ",tb1.J104404 as tb1_J104404"
        wSQL &= ",tb1.J104405 as tb1_J104405"
        wSQL &= ",tb1.J104406 as tb1_J104406"
        wSQL &= ",tb1.J104407 as tb1_J104407"
        wSQL &= ",tb1.J104408 as tb1_J104408"
        wSQL &= ",tb1.J104409 as tb1_J104409"
        wSQL &= ",tb1.J104501 as tb1_J104501"
        wSQL &= ",tb1.J104502 as tb1_J104502"
        wSQL &= ",tb1.J104503 as tb1_J104503"
        wSQL &= ",tb1.J104504 as tb1_J104504"
        wSQL &= ",tb1.J104505 as tb1_J104505"
        wSQL &= ",tb1.J104506 as tb1_J104506"
        wSQL &= ",tb1.J104507 as tb1_J104507"
        wSQL &= ",tb1.J104508 as tb1_J104508"
        wSQL &= ",tb1.J104509 as tb1_J104509"
        wSQL &= ",tb1.J200101 as tb1_J200101"
        wSQL &= ",tb1.J200102 as tb1_J200102"
        wSQL &= ",tb1.J200103 as tb1_J200103"
        wSQL &= ",tb1.J200104 as tb1_J200104"
        wSQL &= ",tb1.J200105 as tb1_J200105"
        wSQL &= ",tb1.J200106 as tb1_J200106"
        wSQL &= ",tb1.J200107 as tb1_J200107"
        wSQL &= ",tb1.J200108 as tb1_J200108"
        wSQL &= ",tb1.J200109 as tb1_J200109"
        wSQL &= ",tb1.J200201 as tb1_J200201"
        wSQL &= ",tb1.J200202 as tb1_J200202"
        wSQL &= ",tb1.J200203 as tb1_J200203"
        wSQL &= ",tb1.J200204 as tb1_J200204"
        wSQL &= ",tb1.J200205 as tb1_J200205"
        wSQL &= ",tb1.J200206 as tb1_J200206"
        wSQL &= ",tb1.J200207 as tb1_J200207"
        wSQL &= ",tb1.J200208 as tb1_J200208"
        wSQL &= ",tb1.J200209 as tb1_J200209"
        wSQL &= ",tb1.J200301 as tb1_J200301"
        wSQL &= ",tb1.J200302 as tb1_J200302"
        wSQL &= ",tb1.J200303 as tb1_J200303"
        wSQL &= ",tb1.J200304 as tb1_J200304"
        wSQL &= ",tb1.J200305 as tb1_J200305"
        wSQL &= ",tb1.J200306 as tb1_J200306"
        wSQL &= ",tb1.J200307 as tb1_J200307"
        wSQL &= ",tb1.J200308 as tb1_J200308"
        wSQL &= ",tb1.J200309 as tb1_J200309"
        wSQL &= ",tb1.J200401 as tb1_J200401"
        wSQL &= ",tb1.J200402 as tb1_J200402"
        wSQL &= ",tb1.J200403 as tb1_J200403"
        wSQL &= ",tb1.J200404 as tb1_J200404"
        wSQL &= ",tb1.J200405 as tb1_J200405"
        wSQL &= ",tb1.J200406 as tb1_J200406"
        wSQL &= ",tb1.J200407 as tb1_J200407"
        wSQL &= ",tb1.J200408 as tb1_J200408"
        wSQL &= ",tb1.J200409 as tb1_J200409"
        wSQL &= ",tb1.J204001 as tb1_J204001"
        wSQL &= ",tb1.J204002 as tb1_J204002"
        wSQL &= ",tb1.J204003 as tb1_J204003"
        wSQL &= ",tb1.J204004 as tb1_J204004"
        wSQL &= ",tb1.J204005 as tb1_J204005"
        wSQL &= ",tb1.J204006 as tb1_J204006"
        wSQL &= ",tb1.J204007 as tb1_J204007"
        wSQL &= ",tb1.J204008 as tb1_J204008"
        wSQL &= ",tb1.J204009 as tb1_J204009"
        wSQL &= ",tb1.J204101 as tb1_J204101"
        wSQL &= ",tb1.J204102 as tb1_J204102"
        wSQL &= ",tb1.J204103 as tb1_J204103"
        wSQL &= ",tb1.J204104 as tb1_J204104"
        wSQL &= ",tb1.J204105 as tb1_J204105"
        wSQL &= ",tb1.J204106 as tb1_J204106"
        wSQL &= ",tb1.J204107 as tb1_J204107"
        wSQL &= ",tb1.J204108 as tb1_J204108"
        wSQL &= ",tb1.J204109 as tb1_J204109"
        wSQL &= ",tb1.J204401 as tb1_J204401"
        wSQL &= ",tb1.J204402 as tb1_J204402"
        wSQL &= ",tb1.J204403 as tb1_J204403"
        wSQL &= ",tb1.J204404 as tb1_J204404"
        wSQL &= ",tb1.J204405 as tb1_J204405"
        wSQL &= ",tb1.J204406 as tb1_J204406"
        wSQL &= ",tb1.J204407 as tb1_J204407"
        wSQL &= ",tb1.J204408 as tb1_J204408"
        wSQL &= ",tb1.J204409 as tb1_J204409"
        wSQL &= ",tb1.J204501 as tb1_J204501"
        wSQL &= ",tb1.J204502 as tb1_J204502"
        wSQL &= ",tb1.J204503 as tb1_J204503"
        wSQL &= ",tb1.J204504 as tb1_J204504"
        wSQL &= ",tb1.J204505 as tb1_J204505"
        wSQL &= ",tb1.J204506 as tb1_J204506"
        wSQL &= ",tb1.J204507 as tb1_J204507"
        wSQL &= ",tb1.J204508 as tb1_J204508"
        wSQL &= ",tb1.J204509 as tb1_J204509"
        ' The leading space separates the last alias from "from", because the column fragments
        ' carry no trailing space.
        wSQL &= " from JISY07021 as tb1"
        ' FiscalYear is wrapped in quotes, so NENDO is compared as text. The PrefectureNumber
        ' value on the next line goes in unquoted as a number. Both are members of the class, not
        ' parameters, so they must be set before this method is called.
        wSQL &= "  where tb1.NENDO =  '" & FiscalYear & "'"
        ' The repeated spaces in these " and " fragments are padding only. SQL treats runs of
        ' whitespace as one separator, so they don't change the query.
        wSQL &= " " & " and " & " "
        ' The prefecture filter sits outside the gikbn1 branches. That means that even with gikbn1
        ' = 1, only insurers of this one prefecture are considered.
        wSQL &= "tb1.TCD =  " & PrefectureNumber.ToString & " "
        ' This "and" joins the prefecture test to the whole parenthesised insurer choice. The
        ' outer "((" opened here and the "))" closed on the gikbn1 line wrap the OR, so every
        ' other condition applies to both branches.
        wSQL &= " and " & " "
        ' gikbn1 becomes a literal in the SQL, so only one branch can be true. With gikbn1 = 0 and
        ' InsurerNumber = 305 the text reads "(tb1.HCD = 305 and 0 = 0) or (... and 0= 1)", which
        ' selects insurer 305 only. With gikbn1 = 1 the first branch becomes "1 = 0" and the SEL
        ' test decides.
        wSQL &= "(" & "(" & "tb1.HCD =  " & InsurerNumber.ToString & " "
        ' The subquery must return at most one SEL per TCD and HCD. An insurer with no master row
        ' gives NULL, which never equals 1, so that insurer is skipped.
        wSQL &= " and " & "  " & gikbn1.ToString() & " = 0)" & " or " & "(" & " (select SEL from 保険者マスタ where " & " "
        ' The subquery is correlated: TCD and HCD here are matched against the current tb1 row.
        ' The unqualified names resolve to 保険者マスタ's own columns first, so each outer row looks up
        ' its own master entry.
        wSQL &= "TCD = tb1.TCD " & " "
        wSQL &= "and" & " "
        wSQL &= " HCD = tb1.HCD)" & " "
        wSQL &= " = 1" & " "
        wSQL &= " and " & " " & " "
        ' A gikbn1 outside 0 and 1 makes both branches false. For example, 2 gives "2 = 0" and "2=
        ' 1", so no row is selected, nothing is cleared and the method still returns True.
        wSQL &= gikbn1.ToString() & "= 1))"
        ' The closing "))" from the previous fragment ends the OR group before this "and".
        ' Dropping either parenthesis would let the remaining filters bind only to the second
        ' branch.
        wSQL &= " " & " and " & " "
        ' This range applies in both modes. An InsurerNumber outside 300 to 887 clears nothing.
        wSQL &= "tb1.HCD between 300 and 887 " & " "
        ' This "and" links the HCD range to the DIV test that follows. Keep the surrounding
        ' spaces, or the keywords run into the neighbouring text.
        wSQL &= " and " & " "
        ' DIV is compared as a number, so 02 is the same as 2.
        wSQL &= "tb1.DIV = 02" & " "
        ' The select and every per-row update sit inside the same Try. A failure at any point is
        ' wrapped by the one Catch below, and the shared Finally disposes the reader.
        Try
            ' The reader is consumed forward-only in the loop below. Each column is fetched by
            ' alias from the current row only.
            objReader = _database.ExecuteSql2(wSQL)
            ' With no matching rows nothing is updated, and the call still counts as success.
            If objReader.HasRows Then
                ' Read advances one row per pass and returns False after the last row, ending the
                ' loop. The HasRows test in front lets an empty result skip straight to the
                ' success flag.
                Do While objReader.Read
                    ' The statement touches only JISY07021, the same table the select reads. The
                    ' clearing is driven entirely by which rows the select returned.
                    wUpdate = "UPDATE JISY07021 SET "
                    ' The key columns are written back with the values just read, so each row
                    ' keeps its identity. Appending "" turns a database null into an empty string
                    ' before Replace runs. Doubling the quotes keeps a value that contains '
                    ' inside the SQL literal.
                    wUpdate &= " NENDO =  '" & Replace(objReader("tb1_NENDO") & "", "'", "''") & "'"
                    ' TCD, HCD and DIV go in unquoted. They must be non-null numbers, or the
                    ' statement is malformed.
                    wUpdate &= ",TCD =  " & objReader("tb1_TCD")
                    ' HCD and DIV are written back exactly as read. For example, a row read with
                    ' HCD 305 and DIV 2 produces ",HCD =  305" and ",DIV =  2", so these keys keep
                    ' their values.
                    wUpdate &= ",HCD =  " & objReader("tb1_HCD")
                    wUpdate &= ",DIV =  " & objReader("tb1_DIV")
                    ' CHKKEY is quoted and escaped the same way as NENDO. A stored value a'b is
                    ' written back as 'a''b', which the database reads as the original a'b.
                    wUpdate &= ",CHKKEY =  '" & Replace(objReader("tb1_CHKKEY") & "", "'", "''") & "'"
                    ' The J1001 to J1004 and J1040 groups are cleared to an empty string. The
                    ' J1041, J1044 and J1045 groups further down are set to 0 instead. Keep each
                    ' column's literal style matched to its column type when adding or moving
                    ' columns.
                    wUpdate &= ",J100101 =  ''"
                    wUpdate &= ",J100102 =  ''"
                    wUpdate &= ",J100103 =  ''"
                    wUpdate &= ",J100104 =  ''"
                    wUpdate &= ",J100105 =  ''"
                    wUpdate &= ",J100106 =  ''"
                    wUpdate &= ",J100107 =  ''"
                    wUpdate &= ",J100108 =  ''"
                    wUpdate &= ",J100109 =  ''"
                    wUpdate &= ",J100201 =  ''"
                    wUpdate &= ",J100202 =  ''"
                    wUpdate &= ",J100203 =  ''"
                    wUpdate &= ",J100204 =  ''"
                    wUpdate &= ",J100205 =  ''"
                    wUpdate &= ",J100206 =  ''"
                    wUpdate &= ",J100207 =  ''"
                    wUpdate &= ",J100208 =  ''"
                    wUpdate &= ",J100209 =  ''"
                    wUpdate &= ",J100301 =  ''"
                    wUpdate &= ",J100302 =  ''"
                    wUpdate &= ",J100303 =  ''"
                    wUpdate &= ",J100304 =  ''"
                    wUpdate &= ",J100305 =  ''"
                    wUpdate &= ",J100306 =  ''"
                    wUpdate &= ",J100307 =  ''"
                    wUpdate &= ",J100308 =  ''"
                    wUpdate &= ",J100309 =  ''"
                    wUpdate &= ",J100401 =  ''"
                    wUpdate &= ",J100402 =  ''"
                    wUpdate &= ",J100403 =  ''"
                    wUpdate &= ",J100404 =  ''"
                    wUpdate &= ",J100405 =  ''"
                    wUpdate &= ",J100406 =  ''"
                    wUpdate &= ",J100407 =  ''"
                    wUpdate &= ",J100408 =  ''"
                    wUpdate &= ",J100409 =  ''"
                    wUpdate &= ",J104001 =  ''"
                    wUpdate &= ",J104002 =  ''"
                    wUpdate &= ",J104003 =  ''"
                    wUpdate &= ",J104004 =  ''"
                    wUpdate &= ",J104005 =  ''"
                    wUpdate &= ",J104006 =  ''"
                    wUpdate &= ",J104007 =  ''"
                    wUpdate &= ",J104008 =  ''"
                    wUpdate &= ",J104009 =  ''"
                    ' The & operator turns the integer 0 into the text "0", giving ",J104101 =  0"
                    ' as an unquoted numeric literal. This is where the empty-string groups end
                    ' and the numeric groups begin.
                    wUpdate &= ",J104101 =  " & 0
                    wUpdate &= ",J104102 =  " & 0
                    wUpdate &= ",J104103 =  " & 0
                    wUpdate &= ",J104104 =  " & 0
                    wUpdate &= ",J104105 =  " & 0
                    wUpdate &= ",J104106 =  " & 0
                    wUpdate &= ",J104107 =  " & 0
                    wUpdate &= ",J104108 =  " & 0
                    wUpdate &= ",J104109 =  " & 0
                    wUpdate &= ",J104401 =  " & 0
                    wUpdate &= ",J104402 =  " & 0
                    wUpdate &= ",J104403 =  " & 0
                    wUpdate &= ",J104404 =  " & 0
                    wUpdate &= ",J104405 =  " & 0
                    wUpdate &= ",J104406 =  " & 0
                    wUpdate &= ",J104407 =  " & 0
                    wUpdate &= ",J104408 =  " & 0
                    wUpdate &= ",J104409 =  " & 0
                    wUpdate &= ",J104501 =  " & 0
                    wUpdate &= ",J104502 =  " & 0
                    wUpdate &= ",J104503 =  " & 0
                    wUpdate &= ",J104504 =  " & 0
                    wUpdate &= ",J104505 =  " & 0
                    wUpdate &= ",J104506 =  " & 0
                    wUpdate &= ",J104507 =  " & 0
                    wUpdate &= ",J104508 =  " & 0
                    wUpdate &= ",J104509 =  " & 0
                    ' The J2 blocks mirror the J1 blocks. The J2001 to J2004 and J2040 groups get
                    ' '', and the J2041, J2044 and J2045 groups get 0.
                    wUpdate &= ",J200101 =  ''"
                    wUpdate &= ",J200102 =  ''"
                    wUpdate &= ",J200103 =  ''"
                    wUpdate &= ",J200104 =  ''"
                    wUpdate &= ",J200105 =  ''"
                    wUpdate &= ",J200106 =  ''"
                    wUpdate &= ",J200107 =  ''"
                    wUpdate &= ",J200108 =  ''"
                    wUpdate &= ",J200109 =  ''"
                    wUpdate &= ",J200201 =  ''"
                    wUpdate &= ",J200202 =  ''"
                    wUpdate &= ",J200203 =  ''"
                    wUpdate &= ",J200204 =  ''"
                    wUpdate &= ",J200205 =  ''"
                    wUpdate &= ",J200206 =  ''"
                    wUpdate &= ",J200207 =  ''"
                    wUpdate &= ",J200208 =  ''"
                    wUpdate &= ",J200209 =  ''"
                    wUpdate &= ",J200301 =  ''"
                    wUpdate &= ",J200302 =  ''"
                    wUpdate &= ",J200303 =  ''"
                    wUpdate &= ",J200304 =  ''"
                    wUpdate &= ",J200305 =  ''"
                    wUpdate &= ",J200306 =  ''"
                    wUpdate &= ",J200307 =  ''"
                    wUpdate &= ",J200308 =  ''"
                    wUpdate &= ",J200309 =  ''"
                    wUpdate &= ",J200401 =  ''"
                    wUpdate &= ",J200402 =  ''"
                    wUpdate &= ",J200403 =  ''"
                    wUpdate &= ",J200404 =  ''"
                    wUpdate &= ",J200405 =  ''"
                    wUpdate &= ",J200406 =  ''"
                    wUpdate &= ",J200407 =  ''"
                    wUpdate &= ",J200408 =  ''"
                    wUpdate &= ",J200409 =  ''"
                    wUpdate &= ",J204001 =  ''"
                    wUpdate &= ",J204002 =  ''"
                    wUpdate &= ",J204003 =  ''"
                    wUpdate &= ",J204004 =  ''"
                    wUpdate &= ",J204005 =  ''"
                    wUpdate &= ",J204006 =  ''"
                    wUpdate &= ",J204007 =  ''"
                    wUpdate &= ",J204008 =  ''"
                    wUpdate &= ",J204009 =  ''"
                    ' Same boundary as in the J1 block: J2040 above took '', and from J2041 on
                    ' each column takes the numeric 0.
                    wUpdate &= ",J204101 =  " & 0
                    wUpdate &= ",J204102 =  " & 0
                    wUpdate &= ",J204103 =  " & 0
                    wUpdate &= ",J204104 =  " & 0
                    wUpdate &= ",J204105 =  " & 0
                    wUpdate &= ",J204106 =  " & 0
                    wUpdate &= ",J204107 =  " & 0
                    wUpdate &= ",J204108 =  " & 0
                    wUpdate &= ",J204109 =  " & 0
                    wUpdate &= ",J204401 =  " & 0
                    wUpdate &= ",J204402 =  " & 0
                    wUpdate &= ",J204403 =  " & 0
                    wUpdate &= ",J204404 =  " & 0
                    wUpdate &= ",J204405 =  " & 0
                    wUpdate &= ",J204406 =  " & 0
                    wUpdate &= ",J204407 =  " & 0
                    wUpdate &= ",J204408 =  " & 0
                    wUpdate &= ",J204409 =  " & 0
                    wUpdate &= ",J204501 =  " & 0
                    wUpdate &= ",J204502 =  " & 0
                    wUpdate &= ",J204503 =  " & 0
                    wUpdate &= ",J204504 =  " & 0
                    wUpdate &= ",J204505 =  " & 0
                    wUpdate &= ",J204506 =  " & 0
                    wUpdate &= ",J204507 =  " & 0
                    wUpdate &= ",J204508 =  " & 0
                    wUpdate &= ",J204509 =  " & 0
                    ' Each row gets its own UPDATE keyed by PKSEQ, sent while the reader is still
                    ' open. The connection behind _database must allow a statement to run during
                    ' an open read. If one update fails, the rows already updated stay cleared.
                    wUpdate &= " where PKSEQ = " & objReader("tb1_PKSEQ") & ";"
                    ' One UPDATE is sent per selected row, in reader order. With three matching
                    ' rows the method issues four statements in total: the select plus three
                    ' updates.
                    _database.ExecuteSql(wUpdate)
                Loop
            End If
            ' This point is reached both after an empty result and after every row has been
            ' updated. In both cases the run counts as complete.
            blnRet = True

        Catch ex As Exception
            ' The original exception is kept as InnerException, so the SQL error details survive
            ' the rethrow.
            Throw New Exception("J06021Z更CL1 " & ex.Message, ex) ' 例外が発生したら例外をスロー
        Finally
            ' This runs on both success and failure, so the reader is closed even when an update
            ' throws.
            If objReader IsNot Nothing Then objReader.Dispose()
        End Try
        ' When this line is reached, blnRet is already True. Every failing path leaves the method
        ' through the rethrow instead.
        Return blnRet
    End Function
End Class
