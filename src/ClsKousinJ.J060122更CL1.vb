' Clears one block of figures in table JISY07011 for every row matching the current fiscal year,
' prefecture and insurer selection. A single SELECT builds the list of target rows. Its filter
' depends on gikbn1: 0 targets the insurer in InsurerNumber, and 1 targets every insurer whose
' 保険者マスタ row has SEL = 1. The loop then reads the rows one at a time and issues one UPDATE per
' row, keyed by PKSEQ. Each UPDATE blanks the text columns and zeroes the numeric columns in the
' J1xxxxx and J2xxxxx groups. The values FiscalYear, PrefectureNumber, InsurerNumber and _database
' are members of the partial class and must be set before the call.
Partial Public Class ClsKousinJ
    ''' <summary>
    ''' gikbn1 chooses which insurers are cleared, through the SQL predicate built below. With 0,
    ''' only HCD = InsurerNumber matches. With 1, every insurer flagged SEL = 1 in 保険者マスタ matches.
    ''' Any other value, such as 2, makes both branches false, so no rows are selected and the
    ''' method returns True with nothing changed.
    ''' </summary>
    Public Function J060122更CL1(ByVal gikbn1 As Integer) As Boolean

        ' Declared outside the Try so the Finally block can dispose it. It stays Nothing if
        ' ExecuteSql2 throws before returning a reader.
        Dim dr As System.Data.Odbc.OdbcDataReader = Nothing
        ' Starts False and is set to True only after every selected row has been updated. Failures
        ' leave through the Catch as an exception, so a normal return always yields True.
        Dim blnFlag As Boolean = False

        ' The SELECT text is assembled by plain concatenation. Every column is aliased with a tb1_
        ' prefix, and the loop below reads values from the reader by those aliased names.
        Dim sql As String = "select "
        ' PKSEQ is the row key the UPDATE uses in its WHERE clause, so it must stay in this list
        ' under the alias tb1_PKSEQ.
        sql = sql & " tb1.PKSEQ as tb1_PKSEQ"

        ' NENDO, TCD, HCD, DIV and CHKKEY are read back in the loop and written into the UPDATE
        ' unchanged, so these aliases must match the names used there.
        sql = sql & ",tb1.NENDO as tb1_NENDO"
        sql = sql & ",tb1.TUKI as tb1_TUKI"
        sql = sql & ",tb1.TCD as tb1_TCD"
        sql = sql & ",tb1.HCD as tb1_HCD"
        sql = sql & ",tb1.DIV as tb1_DIV"
        sql = sql & ",tb1.CHKKEY as tb1_CHKKEY"

        ' The J columns come in groups of nine, suffixed 01 to 09. There are twelve J1 groups and
        ' twelve J2 groups, 216 columns in all, and the UPDATE below lists the same 216 columns.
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

        ' The J1040 group is the last J1 group that the UPDATE sets to an empty string. The groups
        ' before it, J1001 to J1004, are blanked the same way.
        sql = sql & ",tb1.J104001 as tb1_J104001"
        sql = sql & ",tb1.J104002 as tb1_J104002"
        sql = sql & ",tb1.J104003 as tb1_J104003"
        sql = sql & ",tb1.J104004 as tb1_J104004"
        sql = sql & ",tb1.J104005 as tb1_J104005"
        sql = sql & ",tb1.J104006 as tb1_J104006"
        sql = sql & ",tb1.J104007 as tb1_J104007"
        sql = sql & ",tb1.J104008 as tb1_J104008"
        sql = sql & ",tb1.J104009 as tb1_J104009"

        ' From J1041 through J1645, seven groups of nine, the UPDATE writes the number 0 instead
        ' of an empty string.
        sql = sql & ",tb1.J104101 as tb1_J104101"
        sql = sql & ",tb1.J104102 as tb1_J104102"
        sql = sql & ",tb1.J104103 as tb1_J104103"
        sql = sql & ",tb1.J104104 as tb1_J104104"
        sql = sql & ",tb1.J104105 as tb1_J104105"
        sql = sql & ",tb1.J104106 as tb1_J104106"
        sql = sql & ",tb1.J104107 as tb1_J104107"
        sql = sql & ",tb1.J104108 as tb1_J104108"
        sql = sql & ",tb1.J104109 as tb1_J104109"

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

        sql = sql & ",tb1.J134101 as tb1_J134101"
        sql = sql & ",tb1.J134102 as tb1_J134102"
        sql = sql & ",tb1.J134103 as tb1_J134103"
        sql = sql & ",tb1.J134104 as tb1_J134104"
        sql = sql & ",tb1.J134105 as tb1_J134105"
        sql = sql & ",tb1.J134106 as tb1_J134106"
        sql = sql & ",tb1.J134107 as tb1_J134107"
        sql = sql & ",tb1.J134108 as tb1_J134108"
        sql = sql & ",tb1.J134109 as tb1_J134109"

        sql = sql & ",tb1.J134501 as tb1_J134501"
        sql = sql & ",tb1.J134502 as tb1_J134502"
        sql = sql & ",tb1.J134503 as tb1_J134503"
        sql = sql & ",tb1.J134504 as tb1_J134504"
        sql = sql & ",tb1.J134505 as tb1_J134505"
        sql = sql & ",tb1.J134506 as tb1_J134506"
        sql = sql & ",tb1.J134507 as tb1_J134507"
        sql = sql & ",tb1.J134508 as tb1_J134508"
        sql = sql & ",tb1.J134509 as tb1_J134509"

        sql = sql & ",tb1.J164101 as tb1_J164101"
        sql = sql & ",tb1.J164102 as tb1_J164102"
        sql = sql & ",tb1.J164103 as tb1_J164103"
        sql = sql & ",tb1.J164104 as tb1_J164104"
        sql = sql & ",tb1.J164105 as tb1_J164105"
        sql = sql & ",tb1.J164106 as tb1_J164106"
        sql = sql & ",tb1.J164107 as tb1_J164107"
        sql = sql & ",tb1.J164108 as tb1_J164108"
        sql = sql & ",tb1.J164109 as tb1_J164109"

        sql = sql & ",tb1.J164501 as tb1_J164501"
        sql = sql & ",tb1.J164502 as tb1_J164502"
        sql = sql & ",tb1.J164503 as tb1_J164503"
        sql = sql & ",tb1.J164504 as tb1_J164504"
        sql = sql & ",tb1.J164505 as tb1_J164505"
        sql = sql & ",tb1.J164506 as tb1_J164506"
        sql = sql & ",tb1.J164507 as tb1_J164507"
        sql = sql & ",tb1.J164508 as tb1_J164508"
        sql = sql & ",tb1.J164509 as tb1_J164509"

        ' The J2 groups repeat the J1 layout group for group, with the leading 1 replaced by 2.
        ' Both halves are cleared by the same rules.
        sql = sql & ",tb1.J200101 as tb1_J200101"
        sql = sql & ",tb1.J200102 as tb1_J200102"
        sql = sql & ",tb1.J200103 as tb1_J200103"
        sql = sql & ",tb1.J200104 as tb1_J200104"
        sql = sql & ",tb1.J200105 as tb1_J200105"
        sql = sql & ",tb1.J200106 as tb1_J200106"
        sql = sql & ",tb1.J200107 as tb1_J200107"
        sql = sql & ",tb1.J200108 as tb1_J200108"
        sql = sql & ",tb1.J200109 as tb1_J200109"

        sql = sql & ",tb1.J200201 as tb1_J200201"
        sql = sql & ",tb1.J200202 as tb1_J200202"
        sql = sql & ",tb1.J200203 as tb1_J200203"
        sql = sql & ",tb1.J200204 as tb1_J200204"
        sql = sql & ",tb1.J200205 as tb1_J200205"
        sql = sql & ",tb1.J200206 as tb1_J200206"
        sql = sql & ",tb1.J200207 as tb1_J200207"
        sql = sql & ",tb1.J200208 as tb1_J200208"
        sql = sql & ",tb1.J200209 as tb1_J200209"

        sql = sql & ",tb1.J200301 as tb1_J200301"
        sql = sql & ",tb1.J200302 as tb1_J200302"
        sql = sql & ",tb1.J200303 as tb1_J200303"
        sql = sql & ",tb1.J200304 as tb1_J200304"
        sql = sql & ",tb1.J200305 as tb1_J200305"
        sql = sql & ",tb1.J200306 as tb1_J200306"
        sql = sql & ",tb1.J200307 as tb1_J200307"
        sql = sql & ",tb1.J200308 as tb1_J200308"
        sql = sql & ",tb1.J200309 as tb1_J200309"

        sql = sql & ",tb1.J200401 as tb1_J200401"
        sql = sql & ",tb1.J200402 as tb1_J200402"
        sql = sql & ",tb1.J200403 as tb1_J200403"
        sql = sql & ",tb1.J200404 as tb1_J200404"
        sql = sql & ",tb1.J200405 as tb1_J200405"
        sql = sql & ",tb1.J200406 as tb1_J200406"
        sql = sql & ",tb1.J200407 as tb1_J200407"
        sql = sql & ",tb1.J200408 as tb1_J200408"
        sql = sql & ",tb1.J200409 as tb1_J200409"

        ' J2040 mirrors J1040 and is the last J2 group blanked with an empty string.
        sql = sql & ",tb1.J204001 as tb1_J204001"
        sql = sql & ",tb1.J204002 as tb1_J204002"
        sql = sql & ",tb1.J204003 as tb1_J204003"
        sql = sql & ",tb1.J204004 as tb1_J204004"
        sql = sql & ",tb1.J204005 as tb1_J204005"
        sql = sql & ",tb1.J204006 as tb1_J204006"
        sql = sql & ",tb1.J204007 as tb1_J204007"
        sql = sql & ",tb1.J204008 as tb1_J204008"
        sql = sql & ",tb1.J204009 as tb1_J204009"

        ' From J2041 through J2645, seven groups of nine, the UPDATE writes 0, mirroring J1041
        ' through J1645.
        sql = sql & ",tb1.J204101 as tb1_J204101"
        sql = sql & ",tb1.J204102 as tb1_J204102"
        sql = sql & ",tb1.J204103 as tb1_J204103"
        sql = sql & ",tb1.J204104 as tb1_J204104"
        sql = sql & ",tb1.J204105 as tb1_J204105"
        sql = sql & ",tb1.J204106 as tb1_J204106"
        sql = sql & ",tb1.J204107 as tb1_J204107"
        sql = sql & ",tb1.J204108 as tb1_J204108"
        sql = sql & ",tb1.J204109 as tb1_J204109"

        sql = sql & ",tb1.J204401 as tb1_J204401"
        sql = sql & ",tb1.J204402 as tb1_J204402"
        sql = sql & ",tb1.J204403 as tb1_J204403"
        sql = sql & ",tb1.J204404 as tb1_J204404"
        sql = sql & ",tb1.J204405 as tb1_J204405"
        sql = sql & ",tb1.J204406 as tb1_J204406"
        sql = sql & ",tb1.J204407 as tb1_J204407"
        sql = sql & ",tb1.J204408 as tb1_J204408"
        sql = sql & ",tb1.J204409 as tb1_J204409"

        sql = sql & ",tb1.J204501 as tb1_J204501"
        sql = sql & ",tb1.J204502 as tb1_J204502"
        sql = sql & ",tb1.J204503 as tb1_J204503"
        sql = sql & ",tb1.J204504 as tb1_J204504"
        sql = sql & ",tb1.J204505 as tb1_J204505"
        sql = sql & ",tb1.J204506 as tb1_J204506"
        sql = sql & ",tb1.J204507 as tb1_J204507"
        sql = sql & ",tb1.J204508 as tb1_J204508"
        sql = sql & ",tb1.J204509 as tb1_J204509"

        sql = sql & ",tb1.J234101 as tb1_J234101"
        sql = sql & ",tb1.J234102 as tb1_J234102"
        sql = sql & ",tb1.J234103 as tb1_J234103"
        sql = sql & ",tb1.J234104 as tb1_J234104"
        sql = sql & ",tb1.J234105 as tb1_J234105"
        sql = sql & ",tb1.J234106 as tb1_J234106"
        sql = sql & ",tb1.J234107 as tb1_J234107"
        sql = sql & ",tb1.J234108 as tb1_J234108"
        sql = sql & ",tb1.J234109 as tb1_J234109"

        sql = sql & ",tb1.J234501 as tb1_J234501"
        sql = sql & ",tb1.J234502 as tb1_J234502"
        sql = sql & ",tb1.J234503 as tb1_J234503"
        sql = sql & ",tb1.J234504 as tb1_J234504"
        sql = sql & ",tb1.J234505 as tb1_J234505"
        sql = sql & ",tb1.J234506 as tb1_J234506"
        sql = sql & ",tb1.J234507 as tb1_J234507"
        sql = sql & ",tb1.J234508 as tb1_J234508"
        sql = sql & ",tb1.J234509 as tb1_J234509"

        sql = sql & ",tb1.J264101 as tb1_J264101"
        sql = sql & ",tb1.J264102 as tb1_J264102"
        sql = sql & ",tb1.J264103 as tb1_J264103"
        sql = sql & ",tb1.J264104 as tb1_J264104"
        sql = sql & ",tb1.J264105 as tb1_J264105"
        sql = sql & ",tb1.J264106 as tb1_J264106"
        sql = sql & ",tb1.J264107 as tb1_J264107"
        sql = sql & ",tb1.J264108 as tb1_J264108"
        sql = sql & ",tb1.J264109 as tb1_J264109"

        sql = sql & ",tb1.J264501 as tb1_J264501"
        sql = sql & ",tb1.J264502 as tb1_J264502"
        sql = sql & ",tb1.J264503 as tb1_J264503"
        sql = sql & ",tb1.J264504 as tb1_J264504"
        sql = sql & ",tb1.J264505 as tb1_J264505"
        sql = sql & ",tb1.J264506 as tb1_J264506"
        sql = sql & ",tb1.J264507 as tb1_J264507"
        sql = sql & ",tb1.J264508 as tb1_J264508"
        sql = sql & ",tb1.J264509 as tb1_J264509"

        ' The same table is both read here and updated in the loop below. Rows are matched back to
        ' themselves only through PKSEQ.
        sql = sql & " from JISY07011 as tb1"
        ' FiscalYear is wrapped in single quotes, so NENDO is compared as a string literal.
        ' PrefectureNumber and InsurerNumber below are inserted without quotes as numeric
        ' literals.
        sql = sql & "  where tb1.NENDO =  '" & FiscalYear & "' "
        ' TCD is always fixed to the prefecture in PrefectureNumber, whichever branch of the
        ' insurer test below applies.
        sql = sql & " and  tb1.TCD =  " & PrefectureNumber.ToString & " "
        ' This opens the two-way insurer test. The first branch holds only when HCD equals
        ' InsurerNumber and gikbn1 is 0.
        sql = sql & " and  ((tb1.HCD =  " & InsurerNumber.ToString & " "
        ' The gikbn1 value is inlined as a literal, so the database evaluates a constant such as 0
        ' = 0 or 1 = 0. This switches a whole branch on or off inside one statement.
        sql = sql & " and   " & gikbn1.ToString & " = 0)"
        sql = sql & " or ( "
        ' This scalar subquery fetches SEL from the insurer master row with the same TCD and HCD.
        ' If no master row exists it yields NULL, the comparison with 1 is not true, and the row
        ' is excluded. It must return at most one row, or the SELECT fails and the error surfaces
        ' through the Catch.
        sql = sql & "(select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD) "
        ' The second branch holds only when the master flag is 1 and gikbn1 is 1. The closing
        ' parentheses end both the branch and the whole OR group.
        sql = sql & " = 1  and   " & gikbn1.ToString & "= 1))"
        ' BETWEEN is inclusive, so HCD 300 and 887 both qualify. For example, with gikbn1 = 0 and
        ' InsurerNumber = 250, no row can match and nothing is cleared.
        sql = sql & " and  tb1.HCD between 300 and 887  "
        ' DIV is compared to the unquoted literal 08, a numeric literal, which restricts the run
        ' to that single division value.
        sql = sql & " and  tb1.DIV = 08 "

        ' Rebuilt from scratch on each loop pass, so no text carries over from one row's UPDATE to
        ' the next.
        Dim sql2 As String

        Try

            ' ExecuteSql2 returns an open OdbcDataReader over the selected rows. The UPDATEs below
            ' are issued while this reader is still open and positioned on the current row.
            dr = _database.ExecuteSql2(sql)

            ' With no matching rows the loop is skipped entirely. Execution still reaches the line
            ' that sets blnFlag, so an empty match is reported as success.
            If dr.HasRows() Then
                ' Each Read advances to the next selected row. An exception from any UPDATE stops
                ' the loop at that row, and later rows are not visited.
                While dr.Read()

                    ' The SET list starts with the key columns, each assigned the value just read
                    ' from the same row. NENDO, TCD, HCD, DIV and CHKKEY therefore keep their
                    ' current values.
                    sql2 = "UPDATE JISY07011 SET "
                    ' NENDO is written back inside quotes, matching how it was compared in the
                    ' SELECT. TCD, HCD and DIV follow as bare values, exactly as the reader
                    ' returns them.
                    sql2 += " NENDO =  '" & dr("tb1_NENDO") & "'"
                    sql2 += ",TCD =  " & dr("tb1_TCD")
                    sql2 += ",HCD =  " & dr("tb1_HCD")
                    sql2 += ",DIV =  " & dr("tb1_DIV")
                    ' ToString turns a database null into an empty string, so CHKKEY is written
                    ' back either as its text or as an empty string. Each single quote in the text
                    ' is doubled so it stays inside the SQL string literal.
                    sql2 += ",CHKKEY =  '" & dr("tb1_CHKKEY").ToString.Replace("'", "''") & "'"

                    ' The first 45 assignments cover J1001 to J1004 and J1040 and write an empty
                    ' string, not NULL, into each column.
                    sql2 = sql2 & ",J100101 =  ''"
                    sql2 = sql2 & ",J100102 =  ''"
                    sql2 = sql2 & ",J100103 =  ''"
                    sql2 = sql2 & ",J100104 =  ''"
                    sql2 = sql2 & ",J100105 =  ''"
                    sql2 = sql2 & ",J100106 =  ''"
                    sql2 = sql2 & ",J100107 =  ''"
                    sql2 = sql2 & ",J100108 =  ''"
                    sql2 = sql2 & ",J100109 =  ''"
                    sql2 = sql2 & ",J100201 =  ''"
                    sql2 = sql2 & ",J100202 =  ''"
                    sql2 = sql2 & ",J100203 =  ''"
                    sql2 = sql2 & ",J100204 =  ''"
                    sql2 = sql2 & ",J100205 =  ''"
                    sql2 = sql2 & ",J100206 =  ''"
                    sql2 = sql2 & ",J100207 =  ''"
                    sql2 = sql2 & ",J100208 =  ''"
                    sql2 = sql2 & ",J100209 =  ''"
                    sql2 = sql2 & ",J100301 =  ''"
                    sql2 = sql2 & ",J100302 =  ''"
                    sql2 = sql2 & ",J100303 =  ''"
                    sql2 = sql2 & ",J100304 =  ''"
                    sql2 = sql2 & ",J100305 =  ''"
                    sql2 = sql2 & ",J100306 =  ''"
                    sql2 = sql2 & ",J100307 =  ''"
                    sql2 = sql2 & ",J100308 =  ''"
                    sql2 = sql2 & ",J100309 =  ''"
                    sql2 = sql2 & ",J100401 =  ''"
                    sql2 = sql2 & ",J100402 =  ''"
                    sql2 = sql2 & ",J100403 =  ''"
                    sql2 = sql2 & ",J100404 =  ''"
                    sql2 = sql2 & ",J100405 =  ''"
                    sql2 = sql2 & ",J100406 =  ''"
                    sql2 = sql2 & ",J100407 =  ''"
                    sql2 = sql2 & ",J100408 =  ''"
                    sql2 = sql2 & ",J100409 =  ''"
                    ' J1040 is the fifth and last J1 group to receive an empty string. Everything
                    ' after it in the J1 half becomes 0.
                    sql2 = sql2 & ",J104001 =  ''"
                    sql2 = sql2 & ",J104002 =  ''"
                    sql2 = sql2 & ",J104003 =  ''"
                    sql2 = sql2 & ",J104004 =  ''"
                    sql2 = sql2 & ",J104005 =  ''"
                    sql2 = sql2 & ",J104006 =  ''"
                    sql2 = sql2 & ",J104007 =  ''"
                    sql2 = sql2 & ",J104008 =  ''"
                    sql2 = sql2 & ",J104009 =  ''"
                    ' Concatenating the integer 0 produces the text "0". The next 63 assignments,
                    ' groups J1041, J1044, J1045, J1341, J1345, J1641 and J1645, each set their
                    ' column to the number zero.
                    sql2 = sql2 & ",J104101 =  " & 0
                    sql2 = sql2 & ",J104102 =  " & 0
                    sql2 = sql2 & ",J104103 =  " & 0
                    sql2 = sql2 & ",J104104 =  " & 0
                    sql2 = sql2 & ",J104105 =  " & 0
                    sql2 = sql2 & ",J104106 =  " & 0
                    sql2 = sql2 & ",J104107 =  " & 0
                    sql2 = sql2 & ",J104108 =  " & 0
                    sql2 = sql2 & ",J104109 =  " & 0
                    sql2 = sql2 & ",J104401 =  " & 0
                    sql2 = sql2 & ",J104402 =  " & 0
                    sql2 = sql2 & ",J104403 =  " & 0
                    sql2 = sql2 & ",J104404 =  " & 0
                    sql2 = sql2 & ",J104405 =  " & 0
                    sql2 = sql2 & ",J104406 =  " & 0
                    sql2 = sql2 & ",J104407 =  " & 0
                    sql2 = sql2 & ",J104408 =  " & 0
                    sql2 = sql2 & ",J104409 =  " & 0
                    sql2 = sql2 & ",J104501 =  " & 0
                    sql2 = sql2 & ",J104502 =  " & 0
                    sql2 = sql2 & ",J104503 =  " & 0
                    sql2 = sql2 & ",J104504 =  " & 0
                    sql2 = sql2 & ",J104505 =  " & 0
                    sql2 = sql2 & ",J104506 =  " & 0
                    sql2 = sql2 & ",J104507 =  " & 0
                    sql2 = sql2 & ",J104508 =  " & 0
                    sql2 = sql2 & ",J104509 =  " & 0
                    sql2 = sql2 & ",J134101 =  " & 0
                    sql2 = sql2 & ",J134102 =  " & 0
                    sql2 = sql2 & ",J134103 =  " & 0
                    sql2 = sql2 & ",J134104 =  " & 0
                    sql2 = sql2 & ",J134105 =  " & 0
                    sql2 = sql2 & ",J134106 =  " & 0
                    sql2 = sql2 & ",J134107 =  " & 0
                    sql2 = sql2 & ",J134108 =  " & 0
                    sql2 = sql2 & ",J134109 =  " & 0
                    sql2 = sql2 & ",J134501 =  " & 0
                    sql2 = sql2 & ",J134502 =  " & 0
                    sql2 = sql2 & ",J134503 =  " & 0
                    sql2 = sql2 & ",J134504 =  " & 0
                    sql2 = sql2 & ",J134505 =  " & 0
                    sql2 = sql2 & ",J134506 =  " & 0
                    sql2 = sql2 & ",J134507 =  " & 0
                    sql2 = sql2 & ",J134508 =  " & 0
                    sql2 = sql2 & ",J134509 =  " & 0
                    sql2 = sql2 & ",J164101 =  " & 0
                    sql2 = sql2 & ",J164102 =  " & 0
                    sql2 = sql2 & ",J164103 =  " & 0
                    sql2 = sql2 & ",J164104 =  " & 0
                    sql2 = sql2 & ",J164105 =  " & 0
                    sql2 = sql2 & ",J164106 =  " & 0
                    sql2 = sql2 & ",J164107 =  " & 0
                    sql2 = sql2 & ",J164108 =  " & 0
                    sql2 = sql2 & ",J164109 =  " & 0
                    sql2 = sql2 & ",J164501 =  " & 0
                    sql2 = sql2 & ",J164502 =  " & 0
                    sql2 = sql2 & ",J164503 =  " & 0
                    sql2 = sql2 & ",J164504 =  " & 0
                    sql2 = sql2 & ",J164505 =  " & 0
                    sql2 = sql2 & ",J164506 =  " & 0
                    sql2 = sql2 & ",J164507 =  " & 0
                    sql2 = sql2 & ",J164508 =  " & 0
                    sql2 = sql2 & ",J164509 =  " & 0
                    ' The J2 half follows the J1 pattern: 45 empty-string assignments for J2001 to
                    ' J2004 and J2040.
                    sql2 = sql2 & ",J200101 =  ''"
                    sql2 = sql2 & ",J200102 =  ''"
                    sql2 = sql2 & ",J200103 =  ''"
                    sql2 = sql2 & ",J200104 =  ''"
                    sql2 = sql2 & ",J200105 =  ''"
                    sql2 = sql2 & ",J200106 =  ''"
                    sql2 = sql2 & ",J200107 =  ''"
                    sql2 = sql2 & ",J200108 =  ''"
                    sql2 = sql2 & ",J200109 =  ''"
                    sql2 = sql2 & ",J200201 =  ''"
                    sql2 = sql2 & ",J200202 =  ''"
                    sql2 = sql2 & ",J200203 =  ''"
                    sql2 = sql2 & ",J200204 =  ''"
                    sql2 = sql2 & ",J200205 =  ''"
                    sql2 = sql2 & ",J200206 =  ''"
                    sql2 = sql2 & ",J200207 =  ''"
                    sql2 = sql2 & ",J200208 =  ''"
                    sql2 = sql2 & ",J200209 =  ''"
                    sql2 = sql2 & ",J200301 =  ''"
                    sql2 = sql2 & ",J200302 =  ''"
                    sql2 = sql2 & ",J200303 =  ''"
                    sql2 = sql2 & ",J200304 =  ''"
                    sql2 = sql2 & ",J200305 =  ''"
                    sql2 = sql2 & ",J200306 =  ''"
                    sql2 = sql2 & ",J200307 =  ''"
                    sql2 = sql2 & ",J200308 =  ''"
                    sql2 = sql2 & ",J200309 =  ''"
                    sql2 = sql2 & ",J200401 =  ''"
                    sql2 = sql2 & ",J200402 =  ''"
                    sql2 = sql2 & ",J200403 =  ''"
                    sql2 = sql2 & ",J200404 =  ''"
                    sql2 = sql2 & ",J200405 =  ''"
                    sql2 = sql2 & ",J200406 =  ''"
                    sql2 = sql2 & ",J200407 =  ''"
                    sql2 = sql2 & ",J200408 =  ''"
                    sql2 = sql2 & ",J200409 =  ''"
                    ' J2040 is blanked like J1040. The numeric J2 groups start right after this
                    ' group.
                    sql2 = sql2 & ",J204001 =  ''"
                    sql2 = sql2 & ",J204002 =  ''"
                    sql2 = sql2 & ",J204003 =  ''"
                    sql2 = sql2 & ",J204004 =  ''"
                    sql2 = sql2 & ",J204005 =  ''"
                    sql2 = sql2 & ",J204006 =  ''"
                    sql2 = sql2 & ",J204007 =  ''"
                    sql2 = sql2 & ",J204008 =  ''"
                    sql2 = sql2 & ",J204009 =  ''"
                    ' These are the last 63 assignments, groups J2041 through J2645, each set to
                    ' 0. No trailing comma follows the last one, so the WHERE clause can be
                    ' appended directly.
                    sql2 = sql2 & ",J204101 =  " & 0
                    sql2 = sql2 & ",J204102 =  " & 0
                    sql2 = sql2 & ",J204103 =  " & 0
                    sql2 = sql2 & ",J204104 =  " & 0
                    sql2 = sql2 & ",J204105 =  " & 0
                    sql2 = sql2 & ",J204106 =  " & 0
                    sql2 = sql2 & ",J204107 =  " & 0
                    sql2 = sql2 & ",J204108 =  " & 0
                    sql2 = sql2 & ",J204109 =  " & 0
                    sql2 = sql2 & ",J204401 =  " & 0
                    sql2 = sql2 & ",J204402 =  " & 0
                    sql2 = sql2 & ",J204403 =  " & 0
                    sql2 = sql2 & ",J204404 =  " & 0
                    sql2 = sql2 & ",J204405 =  " & 0
                    sql2 = sql2 & ",J204406 =  " & 0
                    sql2 = sql2 & ",J204407 =  " & 0
                    sql2 = sql2 & ",J204408 =  " & 0
                    sql2 = sql2 & ",J204409 =  " & 0
                    sql2 = sql2 & ",J204501 =  " & 0
                    sql2 = sql2 & ",J204502 =  " & 0
                    sql2 = sql2 & ",J204503 =  " & 0
                    sql2 = sql2 & ",J204504 =  " & 0
                    sql2 = sql2 & ",J204505 =  " & 0
                    sql2 = sql2 & ",J204506 =  " & 0
                    sql2 = sql2 & ",J204507 =  " & 0
                    sql2 = sql2 & ",J204508 =  " & 0
                    sql2 = sql2 & ",J204509 =  " & 0
                    sql2 = sql2 & ",J234101 =  " & 0
                    sql2 = sql2 & ",J234102 =  " & 0
                    sql2 = sql2 & ",J234103 =  " & 0
                    sql2 = sql2 & ",J234104 =  " & 0
                    sql2 = sql2 & ",J234105 =  " & 0
                    sql2 = sql2 & ",J234106 =  " & 0
                    sql2 = sql2 & ",J234107 =  " & 0
                    sql2 = sql2 & ",J234108 =  " & 0
                    sql2 = sql2 & ",J234109 =  " & 0
                    sql2 = sql2 & ",J234501 =  " & 0
                    sql2 = sql2 & ",J234502 =  " & 0
                    sql2 = sql2 & ",J234503 =  " & 0
                    sql2 = sql2 & ",J234504 =  " & 0
                    sql2 = sql2 & ",J234505 =  " & 0
                    sql2 = sql2 & ",J234506 =  " & 0
                    sql2 = sql2 & ",J234507 =  " & 0
                    sql2 = sql2 & ",J234508 =  " & 0
                    sql2 = sql2 & ",J234509 =  " & 0
                    sql2 = sql2 & ",J264101 =  " & 0
                    sql2 = sql2 & ",J264102 =  " & 0
                    sql2 = sql2 & ",J264103 =  " & 0
                    sql2 = sql2 & ",J264104 =  " & 0
                    sql2 = sql2 & ",J264105 =  " & 0
                    sql2 = sql2 & ",J264106 =  " & 0
                    sql2 = sql2 & ",J264107 =  " & 0
                    sql2 = sql2 & ",J264108 =  " & 0
                    sql2 = sql2 & ",J264109 =  " & 0
                    sql2 = sql2 & ",J264501 =  " & 0
                    sql2 = sql2 & ",J264502 =  " & 0
                    sql2 = sql2 & ",J264503 =  " & 0
                    sql2 = sql2 & ",J264504 =  " & 0
                    sql2 = sql2 & ",J264505 =  " & 0
                    sql2 = sql2 & ",J264506 =  " & 0
                    sql2 = sql2 & ",J264507 =  " & 0
                    sql2 = sql2 & ",J264508 =  " & 0
                    sql2 = sql2 & ",J264509 =  " & 0

                    ' The WHERE clause uses only PKSEQ from the current reader row. Each UPDATE
                    ' therefore touches exactly the row it was built from, or none if that key no
                    ' longer exists.
                    sql2 += " where PKSEQ = " & dr("tb1_PKSEQ") & ";"
                    ' One statement runs per selected row. For example, 40 matching rows produce
                    ' 40 separate UPDATE calls through _database.ExecuteSql.
                    _database.ExecuteSql(sql2)

                End While
            End If

            ' This is reached only after the reader is exhausted, meaning every selected row had
            ' its UPDATE issued without an exception.
            blnFlag = True

        Catch ex As Exception
            ' The original exception is wrapped with the method name prefixed to its message and
            ' kept as the InnerException. Callers can tell which clearing step failed and still
            ' inspect the underlying ODBC error.
            Throw New Exception("J060122更CL1 " & ex.Message, ex)
        Finally
            ' The null check covers the case where ExecuteSql2 itself threw and dr was never
            ' assigned. Otherwise the reader is disposed on both the success path and the error
            ' path.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try

        ' Only reached on the normal path, where blnFlag is True. Failures leave earlier through
        ' the rethrow in the Catch.
        Return blnFlag
    End Function


End Class
