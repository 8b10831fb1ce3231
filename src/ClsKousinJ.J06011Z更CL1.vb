Partial Public Class ClsKousinJ
    '更新用

    ''' <summary>
    ''' Clears the J1 and J2 item groups in JISY07011 for one fiscal year and prefecture, but only
    ''' for division 2 rows with HCD from 300 to 887. With gikbn1 = 0 only InsurerNumber is touched;
    ''' with gikbn1 = 1 every insurer whose master row has SEL = 1 is touched. Any other gikbn1
    ''' value matches no rows. Returns True when it completes, including when nothing matched.
    ''' Failures reach the caller as exceptions, never as False.
    ''' </summary>
    Public Function J06011Z更CL1(ByVal gikbn1 As Integer) As Boolean
        ' Starts as Nothing so the Finally block can tell whether ExecuteSql2 ever returned a
        ' reader. If the query fails before assignment, Dr stays Nothing and Dispose is skipped.
        Dim Dr As Odbc.OdbcDataReader = Nothing
        ' The query is built by appending text, with every value concatenated straight into the
        ' SQL rather than passed as an ODBC parameter. Each literal's quoting is therefore done by
        ' hand here and in the UPDATE below.
        Dim Msql As String = Nothing
        ' Stays False only if an exception escapes, and the Catch below rethrows in that case.
        J06011Z更CL1 = False

        ' Every column gets a tb1_ alias, and the loop reads fields only through these aliases.
        ' Renaming an alias here means changing the matching Dr("tb1_...") lookup in the loop as
        ' well.
        Msql = "select "
        ' PKSEQ is read back at the end of each row's UPDATE to aim that statement at exactly the
        ' row just read. The other key columns are only rewritten with their own values.
        Msql += " tb1.PKSEQ as tb1_PKSEQ"
        Msql += ",tb1.NENDO as tb1_NENDO"
        Msql += ",tb1.TUKI as tb1_TUKI"
        Msql += ",tb1.TCD as tb1_TCD"
        Msql += ",tb1.HCD as tb1_HCD"
        Msql += ",tb1.DIV as tb1_DIV"
        ' CHKKEY is read so the UPDATE can write it back unchanged. A NULL becomes empty text
        ' there, and any quote inside is doubled.
        Msql += ",tb1.CHKKEY as tb1_CHKKEY"
        ' The J1 columns come in groups of nine: J10010x, J10020x, J10030x and J10040x, then
        ' J10400x, J10410x, J10440x and J10450x. The UPDATE clears them in the same order.
        Msql += ",tb1.J100101 as tb1_J100101"
        Msql += ",tb1.J100102 as tb1_J100102"
        Msql += ",tb1.J100103 as tb1_J100103"
        Msql += ",tb1.J100104 as tb1_J100104"
        Msql += ",tb1.J100105 as tb1_J100105"
        Msql += ",tb1.J100106 as tb1_J100106"
        Msql += ",tb1.J100107 as tb1_J100107"
        Msql += ",tb1.J100108 as tb1_J100108"
        Msql += ",tb1.J100109 as tb1_J100109"
        Msql += ",tb1.J100201 as tb1_J100201"
        Msql += ",tb1.J100202 as tb1_J100202"
        Msql += ",tb1.J100203 as tb1_J100203"
        Msql += ",tb1.J100204 as tb1_J100204"
        Msql += ",tb1.J100205 as tb1_J100205"
        Msql += ",tb1.J100206 as tb1_J100206"
        Msql += ",tb1.J100207 as tb1_J100207"
        Msql += ",tb1.J100208 as tb1_J100208"
        Msql += ",tb1.J100209 as tb1_J100209"
        Msql += ",tb1.J100301 as tb1_J100301"
        Msql += ",tb1.J100302 as tb1_J100302"
        Msql += ",tb1.J100303 as tb1_J100303"
        Msql += ",tb1.J100304 as tb1_J100304"
        Msql += ",tb1.J100305 as tb1_J100305"
        Msql += ",tb1.J100306 as tb1_J100306"
        Msql += ",tb1.J100307 as tb1_J100307"
        Msql += ",tb1.J100308 as tb1_J100308"
        Msql += ",tb1.J100309 as tb1_J100309"
        Msql += ",tb1.J100401 as tb1_J100401"
        Msql += ",tb1.J100402 as tb1_J100402"
        Msql += ",tb1.J100403 as tb1_J100403"
        Msql += ",tb1.J100404 as tb1_J100404"
        Msql += ",tb1.J100405 as tb1_J100405"
        Msql += ",tb1.J100406 as tb1_J100406"
        Msql += ",tb1.J100407 as tb1_J100407"
        Msql += ",tb1.J100408 as tb1_J100408"
        Msql += ",tb1.J100409 as tb1_J100409"
        ' The J10400x group is the last J1 group that the UPDATE resets to empty text. The three
        ' groups after it are reset to the number 0 instead.
        Msql += ",tb1.J104001 as tb1_J104001"
        Msql += ",tb1.J104002 as tb1_J104002"
        Msql += ",tb1.J104003 as tb1_J104003"
        Msql += ",tb1.J104004 as tb1_J104004"
        Msql += ",tb1.J104005 as tb1_J104005"
        Msql += ",tb1.J104006 as tb1_J104006"
        Msql += ",tb1.J104007 as tb1_J104007"
        Msql += ",tb1.J104008 as tb1_J104008"
        Msql += ",tb1.J104009 as tb1_J104009"
        ' The J10410x, J10440x and J10450x groups selected from here to the end of J1 are the ones
        ' the UPDATE sets to 0.
        Msql += ",tb1.J104101 as tb1_J104101"
        Msql += ",tb1.J104102 as tb1_J104102"
        Msql += ",tb1.J104103 as tb1_J104103"
        Msql += ",tb1.J104104 as tb1_J104104"
        Msql += ",tb1.J104105 as tb1_J104105"
        Msql += ",tb1.J104106 as tb1_J104106"
        Msql += ",tb1.J104107 as tb1_J104107"
        Msql += ",tb1.J104108 as tb1_J104108"
        Msql += ",tb1.J104109 as tb1_J104109"
        Msql += ",tb1.J104401 as tb1_J104401"
        Msql += ",tb1.J104402 as tb1_J104402"
        Msql += ",tb1.J104403 as tb1_J104403"
        Msql += ",tb1.J104404 as tb1_J104404"
        Msql += ",tb1.J104405 as tb1_J104405"
        Msql += ",tb1.J104406 as tb1_J104406"
        Msql += ",tb1.J104407 as tb1_J104407"
        Msql += ",tb1.J104408 as tb1_J104408"
        Msql += ",tb1.J104409 as tb1_J104409"
        Msql += ",tb1.J104501 as tb1_J104501"
        Msql += ",tb1.J104502 as tb1_J104502"
        Msql += ",tb1.J104503 as tb1_J104503"
        Msql += ",tb1.J104504 as tb1_J104504"
        Msql += ",tb1.J104505 as tb1_J104505"
        Msql += ",tb1.J104506 as tb1_J104506"
        Msql += ",tb1.J104507 as tb1_J104507"
        Msql += ",tb1.J104508 as tb1_J104508"
        Msql += ",tb1.J104509 as tb1_J104509"
        ' The J2 block repeats J1's layout with the leading 1 replaced by 2, so both blocks are
        ' cleared by the same pattern: four text groups, one more text group, then three numeric
        ' groups.
        Msql += ",tb1.J200101 as tb1_J200101"
        Msql += ",tb1.J200102 as tb1_J200102"
        Msql += ",tb1.J200103 as tb1_J200103"
        Msql += ",tb1.J200104 as tb1_J200104"
        Msql += ",tb1.J200105 as tb1_J200105"
        Msql += ",tb1.J200106 as tb1_J200106"
        Msql += ",tb1.J200107 as tb1_J200107"
        Msql += ",tb1.J200108 as tb1_J200108"
        Msql += ",tb1.J200109 as tb1_J200109"
        Msql += ",tb1.J200201 as tb1_J200201"
        Msql += ",tb1.J200202 as tb1_J200202"
        Msql += ",tb1.J200203 as tb1_J200203"
        Msql += ",tb1.J200204 as tb1_J200204"
        Msql += ",tb1.J200205 as tb1_J200205"
        Msql += ",tb1.J200206 as tb1_J200206"
        Msql += ",tb1.J200207 as tb1_J200207"
        Msql += ",tb1.J200208 as tb1_J200208"
        Msql += ",tb1.J200209 as tb1_J200209"
        Msql += ",tb1.J200301 as tb1_J200301"
        Msql += ",tb1.J200302 as tb1_J200302"
        Msql += ",tb1.J200303 as tb1_J200303"
        Msql += ",tb1.J200304 as tb1_J200304"
        Msql += ",tb1.J200305 as tb1_J200305"
        Msql += ",tb1.J200306 as tb1_J200306"
        Msql += ",tb1.J200307 as tb1_J200307"
        Msql += ",tb1.J200308 as tb1_J200308"
        Msql += ",tb1.J200309 as tb1_J200309"
        Msql += ",tb1.J200401 as tb1_J200401"
        Msql += ",tb1.J200402 as tb1_J200402"
        Msql += ",tb1.J200403 as tb1_J200403"
        Msql += ",tb1.J200404 as tb1_J200404"
        Msql += ",tb1.J200405 as tb1_J200405"
        Msql += ",tb1.J200406 as tb1_J200406"
        Msql += ",tb1.J200407 as tb1_J200407"
        Msql += ",tb1.J200408 as tb1_J200408"
        Msql += ",tb1.J200409 as tb1_J200409"
        ' As in J1, J20400x is the last J2 group reset to empty text. J20410x through J20450x that
        ' follow are reset to 0.
        Msql += ",tb1.J204001 as tb1_J204001"
        Msql += ",tb1.J204002 as tb1_J204002"
        Msql += ",tb1.J204003 as tb1_J204003"
        Msql += ",tb1.J204004 as tb1_J204004"
        Msql += ",tb1.J204005 as tb1_J204005"
        Msql += ",tb1.J204006 as tb1_J204006"
        Msql += ",tb1.J204007 as tb1_J204007"
        Msql += ",tb1.J204008 as tb1_J204008"
        Msql += ",tb1.J204009 as tb1_J204009"
        Msql += ",tb1.J204101 as tb1_J204101"
        Msql += ",tb1.J204102 as tb1_J204102"
        Msql += ",tb1.J204103 as tb1_J204103"
        Msql += ",tb1.J204104 as tb1_J204104"
        Msql += ",tb1.J204105 as tb1_J204105"
        Msql += ",tb1.J204106 as tb1_J204106"
        Msql += ",tb1.J204107 as tb1_J204107"
        Msql += ",tb1.J204108 as tb1_J204108"
        Msql += ",tb1.J204109 as tb1_J204109"
        Msql += ",tb1.J204401 as tb1_J204401"
        Msql += ",tb1.J204402 as tb1_J204402"
        Msql += ",tb1.J204403 as tb1_J204403"
        Msql += ",tb1.J204404 as tb1_J204404"
        Msql += ",tb1.J204405 as tb1_J204405"
        Msql += ",tb1.J204406 as tb1_J204406"
        Msql += ",tb1.J204407 as tb1_J204407"
        Msql += ",tb1.J204408 as tb1_J204408"
        Msql += ",tb1.J204409 as tb1_J204409"
        Msql += ",tb1.J204501 as tb1_J204501"
        Msql += ",tb1.J204502 as tb1_J204502"
        Msql += ",tb1.J204503 as tb1_J204503"
        Msql += ",tb1.J204504 as tb1_J204504"
        Msql += ",tb1.J204505 as tb1_J204505"
        Msql += ",tb1.J204506 as tb1_J204506"
        Msql += ",tb1.J204507 as tb1_J204507"
        Msql += ",tb1.J204508 as tb1_J204508"
        Msql += ",tb1.J204509 as tb1_J204509"
        ' The alias tb1 lets the SEL subquery in the WHERE clause correlate on tb1.TCD and
        ' tb1.HCD. Each candidate row is thereby checked against its own insurer's master row.
        Msql += " from JISY07011 as tb1"

        ' Parentheses keep both insurer branches inside the year and prefecture filter. Without
        ' them the OR would drop the NENDO and TCD conditions for one branch. The HCD range and
        ' DIV test apply to both branches.
        Msql &= "  where tb1.NENDO = " & " '" & FiscalYear & "' " & " and " & " tb1.TCD = " & " " & PrefectureNumber.ToString & " " & " and " & " (" &
                 "(tb1.HCD = " & " " & InsurerNumber.ToString & " " & " and " & " " & gikbn1.ToString & " = 0) or " &
                 "( " &
                 " (select SEL from 保険者マスタ" & " where " & " TCD = tb1.TCD " & " and " & " HCD = tb1.HCD)  = 1 " & " and " & " " & gikbn1.ToString & "= 1" & ")" &
                 ") " & " and " & " tb1.HCD between 300 and 887  " & " and " & " tb1.DIV = 02 "

        ' Only failures from running the SELECT or the UPDATEs are wrapped with the method-name
        ' prefix. The query text above is built before the Try.
        Try
            ' The reader stays open for the whole loop, so the ExecuteSql calls below must be able
            ' to run while it is still open.
            Dr = _database.ExecuteSql2(Msql) 'READ
            ' Declared once outside the loop but reassigned with = at the start of each row. No
            ' text from the previous row's statement carries over.
            Dim sql_update As String

            ' With no matching rows the loop is skipped and the method still returns True.
            If Dr.HasRows = True Then

                ' Each row gets its own UPDATE, and this method opens no transaction around them.
                ' An exception partway stops the loop, and rows already processed remain cleared.
                While Dr.Read

                    ' The UPDATE never sets PKSEQ or TUKI, so those keep their stored values. TCD,
                    ' HCD, DIV, NENDO and CHKKEY are set to what was just read.
                    sql_update = "UPDATE JISY07011 SET "
                    ' The key columns are written back with the values just read, so only the J
                    ' columns change. Appending "" turns a NULL NENDO or CHKKEY into an empty
                    ' string, and doubling single quotes keeps the value intact inside the
                    ' literal.
                    sql_update += " NENDO = " & " '" & CStr(Dr("tb1_NENDO") & "").Replace("'", "''") & "'"
                    ' TCD, HCD and DIV are not quoted. They cannot be NULL here because the WHERE
                    ' clause compared each of them to a value.
                    sql_update += "," & "TCD = " & " " & Dr("tb1_TCD")
                    ' HCD passed the 300 to 887 range test, so it is a plain number. For HCD 450
                    ' this appends ",HCD =  450", with two spaces from the separate " " piece.
                    sql_update += "," & "HCD = " & " " & Dr("tb1_HCD")
                    ' Every row here passed tb1.DIV = 02, so this writes the same DIV back. The
                    ' value is concatenated unquoted, just as it was compared unquoted in the
                    ' WHERE clause.
                    sql_update += "," & "DIV = " & " " & Dr("tb1_DIV")
                    ' For a CHKKEY of O'K this appends ",CHKKEY =  'O''K'", so the database stores
                    ' O'K again. For NULL it appends ",CHKKEY =  ''".
                    sql_update += "," & "CHKKEY = " & " '" & CStr(Dr("tb1_CHKKEY") & "").Replace("'", "''") & "'"
                    'J1
                    sql_update += "," & "J100101 = " & " " & "''"
                    ' The VB text "''" is two quote characters, which form an empty SQL string
                    ' literal. This line appends ",J100102 =  ''".
                    sql_update += "," & "J100102 = " & " " & "''"
                    sql_update += "," & "J100103 = " & " " & "''"
                    sql_update += "," & "J100104 = " & " " & "''"
                    sql_update += "," & "J100105 = " & " " & "''"
                    sql_update += "," & "J100106 = " & " " & "''"
                    sql_update += "," & "J100107 = " & " " & "''"
                    sql_update += "," & "J100108 = " & " " & "''"
                    sql_update += "," & "J100109 = " & " " & "''"
                    ' The J10020x group is cleared the same way, and so are J10030x and J10040x
                    ' after it. Each column's item starts with a comma, which keeps the SET list
                    ' well formed without tracking the first item.
                    sql_update += "," & "J100201 = " & " " & "''"
                    sql_update += "," & "J100202 = " & " " & "''"
                    sql_update += "," & "J100203 = " & " " & "''"
                    sql_update += "," & "J100204 = " & " " & "''"
                    sql_update += "," & "J100205 = " & " " & "''"
                    sql_update += "," & "J100206 = " & " " & "''"
                    sql_update += "," & "J100207 = " & " " & "''"
                    sql_update += "," & "J100208 = " & " " & "''"
                    sql_update += "," & "J100209 = " & " " & "''"
                    sql_update += "," & "J100301 = " & " " & "''"
                    sql_update += "," & "J100302 = " & " " & "''"
                    sql_update += "," & "J100303 = " & " " & "''"
                    sql_update += "," & "J100304 = " & " " & "''"
                    sql_update += "," & "J100305 = " & " " & "''"
                    sql_update += "," & "J100306 = " & " " & "''"
                    sql_update += "," & "J100307 = " & " " & "''"
                    sql_update += "," & "J100308 = " & " " & "''"
                    sql_update += "," & "J100309 = " & " " & "''"
                    sql_update += "," & "J100401 = " & " " & "''"
                    sql_update += "," & "J100402 = " & " " & "''"
                    sql_update += "," & "J100403 = " & " " & "''"
                    sql_update += "," & "J100404 = " & " " & "''"
                    sql_update += "," & "J100405 = " & " " & "''"
                    sql_update += "," & "J100406 = " & " " & "''"
                    sql_update += "," & "J100407 = " & " " & "''"
                    sql_update += "," & "J100408 = " & " " & "''"
                    sql_update += "," & "J100409 = " & " " & "''"
                    ' J10400x is still reset to empty text, matching the select list's order. The
                    ' switch to numeric zero happens only at J104101.
                    sql_update += "," & "J104001 = " & " " & "''"
                    sql_update += "," & "J104002 = " & " " & "''"
                    sql_update += "," & "J104003 = " & " " & "''"
                    sql_update += "," & "J104004 = " & " " & "''"
                    sql_update += "," & "J104005 = " & " " & "''"
                    sql_update += "," & "J104006 = " & " " & "''"
                    sql_update += "," & "J104007 = " & " " & "''"
                    sql_update += "," & "J104008 = " & " " & "''"
                    sql_update += "," & "J104009 = " & " " & "''"
                    ' From here to the end of J1 the value is the number 0, not a quoted string.
                    sql_update += "," & "J104101 = " & " " & 0
                    ' The Integer 0 is turned into text by &, so this appends ",J104102 =  0". The
                    ' SQL gets a numeric literal, not a quoted string.
                    sql_update += "," & "J104102 = " & " " & 0
                    sql_update += "," & "J104103 = " & " " & 0
                    sql_update += "," & "J104104 = " & " " & 0
                    sql_update += "," & "J104105 = " & " " & 0
                    sql_update += "," & "J104106 = " & " " & 0
                    sql_update += "," & "J104107 = " & " " & 0
                    sql_update += "," & "J104108 = " & " " & 0
                    sql_update += "," & "J104109 = " & " " & 0
                    ' The J10440x group also gets the numeric 0, like J10410x before it and
                    ' J10450x after it.
                    sql_update += "," & "J104401 = " & " " & 0
                    sql_update += "," & "J104402 = " & " " & 0
                    sql_update += "," & "J104403 = " & " " & 0
                    sql_update += "," & "J104404 = " & " " & 0
                    sql_update += "," & "J104405 = " & " " & 0
                    sql_update += "," & "J104406 = " & " " & 0
                    sql_update += "," & "J104407 = " & " " & 0
                    sql_update += "," & "J104408 = " & " " & 0
                    sql_update += "," & "J104409 = " & " " & 0
                    ' J10450x is the last J1 group. The next append starts the J2 block, still
                    ' with a leading comma, so the list continues without a gap.
                    sql_update += "," & "J104501 = " & " " & 0
                    sql_update += "," & "J104502 = " & " " & 0
                    sql_update += "," & "J104503 = " & " " & 0
                    sql_update += "," & "J104504 = " & " " & 0
                    sql_update += "," & "J104505 = " & " " & 0
                    sql_update += "," & "J104506 = " & " " & 0
                    sql_update += "," & "J104507 = " & " " & 0
                    sql_update += "," & "J104508 = " & " " & 0
                    sql_update += "," & "J104509 = " & " " & 0
                    'J2
                    sql_update += "," & "J200101 = " & " " & "''"
                    ' J2 is reset with the same split as J1. Its 01xx to 40xx groups become empty
                    ' text and its 41xx, 44xx and 45xx groups become 0.
                    sql_update += "," & "J200102 = " & " " & "''"
                    sql_update += "," & "J200103 = " & " " & "''"
                    sql_update += "," & "J200104 = " & " " & "''"
                    sql_update += "," & "J200105 = " & " " & "''"
                    sql_update += "," & "J200106 = " & " " & "''"
                    sql_update += "," & "J200107 = " & " " & "''"
                    sql_update += "," & "J200108 = " & " " & "''"
                    sql_update += "," & "J200109 = " & " " & "''"
                    ' The J20020x, J20030x and J20040x groups follow, each reset to empty text
                    ' like the matching J1 groups.
                    sql_update += "," & "J200201 = " & " " & "''"
                    sql_update += "," & "J200202 = " & " " & "''"
                    sql_update += "," & "J200203 = " & " " & "''"
                    sql_update += "," & "J200204 = " & " " & "''"
                    sql_update += "," & "J200205 = " & " " & "''"
                    sql_update += "," & "J200206 = " & " " & "''"
                    sql_update += "," & "J200207 = " & " " & "''"
                    sql_update += "," & "J200208 = " & " " & "''"
                    sql_update += "," & "J200209 = " & " " & "''"
                    sql_update += "," & "J200301 = " & " " & "''"
                    sql_update += "," & "J200302 = " & " " & "''"
                    sql_update += "," & "J200303 = " & " " & "''"
                    sql_update += "," & "J200304 = " & " " & "''"
                    sql_update += "," & "J200305 = " & " " & "''"
                    sql_update += "," & "J200306 = " & " " & "''"
                    sql_update += "," & "J200307 = " & " " & "''"
                    sql_update += "," & "J200308 = " & " " & "''"
                    sql_update += "," & "J200309 = " & " " & "''"
                    sql_update += "," & "J200401 = " & " " & "''"
                    sql_update += "," & "J200402 = " & " " & "''"
                    sql_update += "," & "J200403 = " & " " & "''"
                    sql_update += "," & "J200404 = " & " " & "''"
                    sql_update += "," & "J200405 = " & " " & "''"
                    sql_update += "," & "J200406 = " & " " & "''"
                    sql_update += "," & "J200407 = " & " " & "''"
                    sql_update += "," & "J200408 = " & " " & "''"
                    sql_update += "," & "J200409 = " & " " & "''"
                    ' J20400x is the last J2 group reset to empty text before the numeric groups
                    ' begin.
                    sql_update += "," & "J204001 = " & " " & "''"
                    sql_update += "," & "J204002 = " & " " & "''"
                    sql_update += "," & "J204003 = " & " " & "''"
                    sql_update += "," & "J204004 = " & " " & "''"
                    sql_update += "," & "J204005 = " & " " & "''"
                    sql_update += "," & "J204006 = " & " " & "''"
                    sql_update += "," & "J204007 = " & " " & "''"
                    sql_update += "," & "J204008 = " & " " & "''"
                    sql_update += "," & "J204009 = " & " " & "''"
                    ' From J204101 to the end of J2 the value is the number 0 again, mirroring
                    ' J104101 onward.
                    sql_update += "," & "J204101 = " & " " & 0
                    sql_update += "," & "J204102 = " & " " & 0
                    sql_update += "," & "J204103 = " & " " & 0
                    sql_update += "," & "J204104 = " & " " & 0
                    sql_update += "," & "J204105 = " & " " & 0
                    sql_update += "," & "J204106 = " & " " & 0
                    sql_update += "," & "J204107 = " & " " & 0
                    sql_update += "," & "J204108 = " & " " & 0
                    sql_update += "," & "J204109 = " & " " & 0
                    ' The J20440x group is numeric 0 too, followed by J20450x, the final group of
                    ' the SET list.
                    sql_update += "," & "J204401 = " & " " & 0
                    sql_update += "," & "J204402 = " & " " & 0
                    sql_update += "," & "J204403 = " & " " & 0
                    sql_update += "," & "J204404 = " & " " & 0
                    sql_update += "," & "J204405 = " & " " & 0
                    sql_update += "," & "J204406 = " & " " & 0
                    sql_update += "," & "J204407 = " & " " & 0
                    sql_update += "," & "J204408 = " & " " & 0
                    sql_update += "," & "J204409 = " & " " & 0
                    sql_update += "," & "J204501 = " & " " & 0
                    sql_update += "," & "J204502 = " & " " & 0
                    sql_update += "," & "J204503 = " & " " & 0
                    sql_update += "," & "J204504 = " & " " & 0
                    sql_update += "," & "J204505 = " & " " & 0
                    sql_update += "," & "J204506 = " & " " & 0
                    sql_update += "," & "J204507 = " & " " & 0
                    sql_update += "," & "J204508 = " & " " & 0
                    ' This is the last SET item. Because each item adds its own leading comma and
                    ' the first item, NENDO, has none, no trailing comma is left before the WHERE
                    ' clause.
                    sql_update += "," & "J204509 = " & " " & 0

                    ' PKSEQ alone identifies the row and is concatenated without quotes, so it
                    ' must be numeric. The semicolon ends the statement.
                    sql_update += " where PKSEQ = " & Dr("tb1_PKSEQ") & ";"

                    ' Runs each row's UPDATE as soon as it is built, before the next Read. If it
                    ' throws, the loop ends, Catch wraps the error, and Finally still disposes Dr.
                    _database.ExecuteSql(sql_update)

                End While

            End If

            ' Reached both after the last row and when HasRows was False. Setting True only here
            ' means a normal return always reports success.
            J06011Z更CL1 = True

        Catch ex As Exception
            ' The method name is added to the front of the message, and the original exception is
            ' kept as the inner exception so its stack trace is preserved.
            Throw New Exception("J06011Z更CL1 " + ex.Message, ex)
        Finally
            ' Finally runs after the Catch rethrows as well, so the reader is disposed on both
            ' success and failure. The Nothing check covers the case where ExecuteSql2 failed
            ' before Dr was assigned.
            If Dr IsNot Nothing Then Dr.Dispose()
        End Try
    End Function

End Class
