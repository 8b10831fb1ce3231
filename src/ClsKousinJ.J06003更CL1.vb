Partial Public Class ClsKousinJ
#Region "変数定義"
#End Region
#Region "J06003更CL1"
    ''' <summary>
    ''' Clears the detail figures of JISY07001 rows for FiscalYear and PrefectureNumber that have
    ''' DIV 2 and an HCD from 1 to 299. gikbn1 picks the rows: 0 takes only the rows of
    ''' InsurerNumber, and 1 takes every insurer whose 保険者マスタ row has SEL = 1. Any other value
    ''' matches no row, and the call still returns True. Returns True on success; every failure is
    ''' thrown, so False is never returned.
    ''' </summary>
    Public Function J06003更CL1(ByVal gikbn1 As Integer) As Boolean
        ' Declared outside the Try so that the Finally block can still reach it after an exception
        ' is raised inside the Try.
        Dim reader As Odbc.OdbcDataReader = Nothing
        ' Stays False until the loop over the selected rows has finished without throwing; no
        ' other statement in the method changes it.
        Dim ret As Boolean = False
        ' Built once, before the Try, from FiscalYear, PrefectureNumber, InsurerNumber and gikbn1,
        ' using their values at this point. For example, PrefectureNumber 13, InsurerNumber 5 and
        ' gikbn1 0 give a WHERE tail holding "tb1.TCD =  13" and "((tb1.HCD =  5  and   0 = 0) or
        ' (... and   0= 1))". Only the first branch can be true, so only HCD 5 rows of prefecture
        ' 13 remain.
        Dim SQL As String
        ' Assigned afresh with = at the top of each loop pass, not appended to, so each UPDATE
        ' holds the clauses for one row only and no text carries over from the previous row.
        Dim UPDSQL As String

        ' Rows are picked by this query and then updated one by one by PKSEQ, so the WHERE clause
        ' alone decides which rows get cleared.
        SQL = "select "
        ' The alias tb1_PKSEQ is the name the update loop reads with reader("tb1_PKSEQ"). Renaming
        ' this alias means changing that lookup too; otherwise the reader throws when the loop
        ' reads its first row.
        SQL += " tb1.PKSEQ as tb1_PKSEQ"
        ' Each column gets a tb1_ alias and is read by that name rather than by position, so the
        ' order of these select lines can change without affecting the loop.
        SQL += ",tb1.NENDO as tb1_NENDO"
        ' TUKI is not part of the WHERE clause, so every TUKI value for a matching year,
        ' prefecture, insurer and DIV is selected and cleared in the same call.
        SQL += ",tb1.TUKI as tb1_TUKI"
        ' TCD and HCD also link each row to 保険者マスタ, because the correlated subquery below matches
        ' on tb1.TCD and tb1.HCD.
        SQL += ",tb1.TCD as tb1_TCD"
        ' HCD is tested twice below: once by the gikbn1 branch and once by the 1 to 299 range. A
        ' row is selected only if it passes both tests.
        SQL += ",tb1.HCD as tb1_HCD"
        SQL += ",tb1.DIV as tb1_DIV"
        SQL += ",tb1.CHKKEY as tb1_CHKKEY"
        ' The J1 detail columns come in groups of fifteen, with suffixes 01 to 15. J1001 to J1004
        ' give 4 × 15 = 60 columns, and J1040, J1041, J1044 and J1045 give another 60, so 120 J1
        ' columns are selected.
        SQL += ",tb1.J100101 as tb1_J100101"
        SQL += ",tb1.J100102 as tb1_J100102"
        SQL += ",tb1.J100103 as tb1_J100103"
        SQL += ",tb1.J100104 as tb1_J100104"
        SQL += ",tb1.J100105 as tb1_J100105"
        SQL += ",tb1.J100106 as tb1_J100106"
        SQL += ",tb1.J100107 as tb1_J100107"
        SQL += ",tb1.J100108 as tb1_J100108"
        SQL += ",tb1.J100109 as tb1_J100109"
        SQL += ",tb1.J100110 as tb1_J100110"
        SQL += ",tb1.J100111 as tb1_J100111"
        SQL += ",tb1.J100112 as tb1_J100112"
        SQL += ",tb1.J100113 as tb1_J100113"
        SQL += ",tb1.J100114 as tb1_J100114"
        SQL += ",tb1.J100115 as tb1_J100115"
        ' Second J100 group, suffixes 201 to 215. The update loop empties this group as text, just
        ' like the first group.
        SQL += ",tb1.J100201 as tb1_J100201"
        SQL += ",tb1.J100202 as tb1_J100202"
        SQL += ",tb1.J100203 as tb1_J100203"
        SQL += ",tb1.J100204 as tb1_J100204"
        SQL += ",tb1.J100205 as tb1_J100205"
        SQL += ",tb1.J100206 as tb1_J100206"
        SQL += ",tb1.J100207 as tb1_J100207"
        SQL += ",tb1.J100208 as tb1_J100208"
        SQL += ",tb1.J100209 as tb1_J100209"
        SQL += ",tb1.J100210 as tb1_J100210"
        SQL += ",tb1.J100211 as tb1_J100211"
        SQL += ",tb1.J100212 as tb1_J100212"
        SQL += ",tb1.J100213 as tb1_J100213"
        SQL += ",tb1.J100214 as tb1_J100214"
        SQL += ",tb1.J100215 as tb1_J100215"
        SQL += ",tb1.J100301 as tb1_J100301"
        SQL += ",tb1.J100302 as tb1_J100302"
        SQL += ",tb1.J100303 as tb1_J100303"
        SQL += ",tb1.J100304 as tb1_J100304"
        SQL += ",tb1.J100305 as tb1_J100305"
        SQL += ",tb1.J100306 as tb1_J100306"
        SQL += ",tb1.J100307 as tb1_J100307"
        SQL += ",tb1.J100308 as tb1_J100308"
        SQL += ",tb1.J100309 as tb1_J100309"
        SQL += ",tb1.J100310 as tb1_J100310"
        SQL += ",tb1.J100311 as tb1_J100311"
        SQL += ",tb1.J100312 as tb1_J100312"
        SQL += ",tb1.J100313 as tb1_J100313"
        SQL += ",tb1.J100314 as tb1_J100314"
        SQL += ",tb1.J100315 as tb1_J100315"
        ' Fourth and last J100 group. The J100 groups are numbered 1 to 4, while the J104 groups
        ' that follow are numbered 0, 1, 4 and 5; this select names no J1042xx or J1043xx column.
        SQL += ",tb1.J100401 as tb1_J100401"
        SQL += ",tb1.J100402 as tb1_J100402"
        SQL += ",tb1.J100403 as tb1_J100403"
        SQL += ",tb1.J100404 as tb1_J100404"
        SQL += ",tb1.J100405 as tb1_J100405"
        SQL += ",tb1.J100406 as tb1_J100406"
        SQL += ",tb1.J100407 as tb1_J100407"
        SQL += ",tb1.J100408 as tb1_J100408"
        SQL += ",tb1.J100409 as tb1_J100409"
        SQL += ",tb1.J100410 as tb1_J100410"
        SQL += ",tb1.J100411 as tb1_J100411"
        SQL += ",tb1.J100412 as tb1_J100412"
        SQL += ",tb1.J100413 as tb1_J100413"
        SQL += ",tb1.J100414 as tb1_J100414"
        SQL += ",tb1.J100415 as tb1_J100415"
        ' J1040xx is the only J104 group that the update empties as text. J1041xx, J1044xx and
        ' J1045xx are set to 0 instead.
        SQL += ",tb1.J104001 as tb1_J104001"
        SQL += ",tb1.J104002 as tb1_J104002"
        SQL += ",tb1.J104003 as tb1_J104003"
        SQL += ",tb1.J104004 as tb1_J104004"
        SQL += ",tb1.J104005 as tb1_J104005"
        SQL += ",tb1.J104006 as tb1_J104006"
        SQL += ",tb1.J104007 as tb1_J104007"
        SQL += ",tb1.J104008 as tb1_J104008"
        SQL += ",tb1.J104009 as tb1_J104009"
        SQL += ",tb1.J104010 as tb1_J104010"
        SQL += ",tb1.J104011 as tb1_J104011"
        SQL += ",tb1.J104012 as tb1_J104012"
        SQL += ",tb1.J104013 as tb1_J104013"
        SQL += ",tb1.J104014 as tb1_J104014"
        SQL += ",tb1.J104015 as tb1_J104015"
        ' First of the three J104 groups that the update zeroes rather than empties.
        SQL += ",tb1.J104101 as tb1_J104101"
        SQL += ",tb1.J104102 as tb1_J104102"
        SQL += ",tb1.J104103 as tb1_J104103"
        SQL += ",tb1.J104104 as tb1_J104104"
        SQL += ",tb1.J104105 as tb1_J104105"
        SQL += ",tb1.J104106 as tb1_J104106"
        SQL += ",tb1.J104107 as tb1_J104107"
        SQL += ",tb1.J104108 as tb1_J104108"
        SQL += ",tb1.J104109 as tb1_J104109"
        SQL += ",tb1.J104110 as tb1_J104110"
        SQL += ",tb1.J104111 as tb1_J104111"
        SQL += ",tb1.J104112 as tb1_J104112"
        SQL += ",tb1.J104113 as tb1_J104113"
        SQL += ",tb1.J104114 as tb1_J104114"
        SQL += ",tb1.J104115 as tb1_J104115"
        SQL += ",tb1.J104401 as tb1_J104401"
        SQL += ",tb1.J104402 as tb1_J104402"
        SQL += ",tb1.J104403 as tb1_J104403"
        SQL += ",tb1.J104404 as tb1_J104404"
        SQL += ",tb1.J104405 as tb1_J104405"
        SQL += ",tb1.J104406 as tb1_J104406"
        SQL += ",tb1.J104407 as tb1_J104407"
        SQL += ",tb1.J104408 as tb1_J104408"
        SQL += ",tb1.J104409 as tb1_J104409"
        SQL += ",tb1.J104410 as tb1_J104410"
        SQL += ",tb1.J104411 as tb1_J104411"
        SQL += ",tb1.J104412 as tb1_J104412"
        SQL += ",tb1.J104413 as tb1_J104413"
        SQL += ",tb1.J104414 as tb1_J104414"
        SQL += ",tb1.J104415 as tb1_J104415"
        SQL += ",tb1.J104501 as tb1_J104501"
        SQL += ",tb1.J104502 as tb1_J104502"
        SQL += ",tb1.J104503 as tb1_J104503"
        SQL += ",tb1.J104504 as tb1_J104504"
        SQL += ",tb1.J104505 as tb1_J104505"
        SQL += ",tb1.J104506 as tb1_J104506"
        SQL += ",tb1.J104507 as tb1_J104507"
        SQL += ",tb1.J104508 as tb1_J104508"
        SQL += ",tb1.J104509 as tb1_J104509"
        SQL += ",tb1.J104510 as tb1_J104510"
        SQL += ",tb1.J104511 as tb1_J104511"
        SQL += ",tb1.J104512 as tb1_J104512"
        SQL += ",tb1.J104513 as tb1_J104513"
        SQL += ",tb1.J104514 as tb1_J104514"
        SQL += ",tb1.J104515 as tb1_J104515"
        ' The J2 block repeats the J1 layout column for column, adding 120 more columns. The
        ' select therefore returns 7 key columns plus 240 detail columns, 247 in all.
        SQL += ",tb1.J200101 as tb1_J200101"
        SQL += ",tb1.J200102 as tb1_J200102"
        SQL += ",tb1.J200103 as tb1_J200103"
        SQL += ",tb1.J200104 as tb1_J200104"
        SQL += ",tb1.J200105 as tb1_J200105"
        SQL += ",tb1.J200106 as tb1_J200106"
        SQL += ",tb1.J200107 as tb1_J200107"
        SQL += ",tb1.J200108 as tb1_J200108"
        SQL += ",tb1.J200109 as tb1_J200109"
        SQL += ",tb1.J200110 as tb1_J200110"
        SQL += ",tb1.J200111 as tb1_J200111"
        SQL += ",tb1.J200112 as tb1_J200112"
        SQL += ",tb1.J200113 as tb1_J200113"
        SQL += ",tb1.J200114 as tb1_J200114"
        SQL += ",tb1.J200115 as tb1_J200115"
        ' Second J200 group; the four J200 groups mirror J1001 to J1004 and are emptied as text.
        SQL += ",tb1.J200201 as tb1_J200201"
        SQL += ",tb1.J200202 as tb1_J200202"
        SQL += ",tb1.J200203 as tb1_J200203"
        SQL += ",tb1.J200204 as tb1_J200204"
        SQL += ",tb1.J200205 as tb1_J200205"
        SQL += ",tb1.J200206 as tb1_J200206"
        SQL += ",tb1.J200207 as tb1_J200207"
        SQL += ",tb1.J200208 as tb1_J200208"
        SQL += ",tb1.J200209 as tb1_J200209"
        SQL += ",tb1.J200210 as tb1_J200210"
        SQL += ",tb1.J200211 as tb1_J200211"
        SQL += ",tb1.J200212 as tb1_J200212"
        SQL += ",tb1.J200213 as tb1_J200213"
        SQL += ",tb1.J200214 as tb1_J200214"
        SQL += ",tb1.J200215 as tb1_J200215"
        SQL += ",tb1.J200301 as tb1_J200301"
        SQL += ",tb1.J200302 as tb1_J200302"
        SQL += ",tb1.J200303 as tb1_J200303"
        SQL += ",tb1.J200304 as tb1_J200304"
        SQL += ",tb1.J200305 as tb1_J200305"
        SQL += ",tb1.J200306 as tb1_J200306"
        SQL += ",tb1.J200307 as tb1_J200307"
        SQL += ",tb1.J200308 as tb1_J200308"
        SQL += ",tb1.J200309 as tb1_J200309"
        SQL += ",tb1.J200310 as tb1_J200310"
        SQL += ",tb1.J200311 as tb1_J200311"
        SQL += ",tb1.J200312 as tb1_J200312"
        SQL += ",tb1.J200313 as tb1_J200313"
        SQL += ",tb1.J200314 as tb1_J200314"
        SQL += ",tb1.J200315 as tb1_J200315"
        SQL += ",tb1.J200401 as tb1_J200401"
        SQL += ",tb1.J200402 as tb1_J200402"
        SQL += ",tb1.J200403 as tb1_J200403"
        SQL += ",tb1.J200404 as tb1_J200404"
        SQL += ",tb1.J200405 as tb1_J200405"
        SQL += ",tb1.J200406 as tb1_J200406"
        SQL += ",tb1.J200407 as tb1_J200407"
        SQL += ",tb1.J200408 as tb1_J200408"
        SQL += ",tb1.J200409 as tb1_J200409"
        SQL += ",tb1.J200410 as tb1_J200410"
        SQL += ",tb1.J200411 as tb1_J200411"
        SQL += ",tb1.J200412 as tb1_J200412"
        SQL += ",tb1.J200413 as tb1_J200413"
        SQL += ",tb1.J200414 as tb1_J200414"
        SQL += ",tb1.J200415 as tb1_J200415"
        ' J2040xx plays the same part as J1040xx: it is the only J204 group that is emptied as
        ' text.
        SQL += ",tb1.J204001 as tb1_J204001"
        SQL += ",tb1.J204002 as tb1_J204002"
        SQL += ",tb1.J204003 as tb1_J204003"
        SQL += ",tb1.J204004 as tb1_J204004"
        SQL += ",tb1.J204005 as tb1_J204005"
        SQL += ",tb1.J204006 as tb1_J204006"
        SQL += ",tb1.J204007 as tb1_J204007"
        SQL += ",tb1.J204008 as tb1_J204008"
        SQL += ",tb1.J204009 as tb1_J204009"
        SQL += ",tb1.J204010 as tb1_J204010"
        SQL += ",tb1.J204011 as tb1_J204011"
        SQL += ",tb1.J204012 as tb1_J204012"
        SQL += ",tb1.J204013 as tb1_J204013"
        SQL += ",tb1.J204014 as tb1_J204014"
        SQL += ",tb1.J204015 as tb1_J204015"
        ' Start of the zeroed J204 groups, which are J2041xx, J2044xx and J2045xx.
        SQL += ",tb1.J204101 as tb1_J204101"
        SQL += ",tb1.J204102 as tb1_J204102"
        SQL += ",tb1.J204103 as tb1_J204103"
        SQL += ",tb1.J204104 as tb1_J204104"
        SQL += ",tb1.J204105 as tb1_J204105"
        SQL += ",tb1.J204106 as tb1_J204106"
        SQL += ",tb1.J204107 as tb1_J204107"
        SQL += ",tb1.J204108 as tb1_J204108"
        SQL += ",tb1.J204109 as tb1_J204109"
        SQL += ",tb1.J204110 as tb1_J204110"
        SQL += ",tb1.J204111 as tb1_J204111"
        SQL += ",tb1.J204112 as tb1_J204112"
        SQL += ",tb1.J204113 as tb1_J204113"
        SQL += ",tb1.J204114 as tb1_J204114"
        SQL += ",tb1.J204115 as tb1_J204115"
        SQL += ",tb1.J204401 as tb1_J204401"
        SQL += ",tb1.J204402 as tb1_J204402"
        SQL += ",tb1.J204403 as tb1_J204403"
        SQL += ",tb1.J204404 as tb1_J204404"
        SQL += ",tb1.J204405 as tb1_J204405"
        SQL += ",tb1.J204406 as tb1_J204406"
        SQL += ",tb1.J204407 as tb1_J204407"
        SQL += ",tb1.J204408 as tb1_J204408"
        SQL += ",tb1.J204409 as tb1_J204409"
        SQL += ",tb1.J204410 as tb1_J204410"
        SQL += ",tb1.J204411 as tb1_J204411"
        SQL += ",tb1.J204412 as tb1_J204412"
        SQL += ",tb1.J204413 as tb1_J204413"
        SQL += ",tb1.J204414 as tb1_J204414"
        SQL += ",tb1.J204415 as tb1_J204415"
        SQL += ",tb1.J204501 as tb1_J204501"
        SQL += ",tb1.J204502 as tb1_J204502"
        SQL += ",tb1.J204503 as tb1_J204503"
        SQL += ",tb1.J204504 as tb1_J204504"
        SQL += ",tb1.J204505 as tb1_J204505"
        SQL += ",tb1.J204506 as tb1_J204506"
        SQL += ",tb1.J204507 as tb1_J204507"
        SQL += ",tb1.J204508 as tb1_J204508"
        SQL += ",tb1.J204509 as tb1_J204509"
        SQL += ",tb1.J204510 as tb1_J204510"
        SQL += ",tb1.J204511 as tb1_J204511"
        SQL += ",tb1.J204512 as tb1_J204512"
        SQL += ",tb1.J204513 as tb1_J204513"
        SQL += ",tb1.J204514 as tb1_J204514"
        ' Last selected column. It has no trailing comma, so the from clause can follow directly.
        SQL += ",tb1.J204515 as tb1_J204515"
        ' The alias tb1 is required, not just shorthand: the subquery on 保険者マスタ refers to tb1.TCD
        ' and tb1.HCD to tie each lookup to the row being tested.
        SQL += " from JISY07001 as tb1"
        ' The fiscal year is compared as text inside single quotes.
        SQL += "  where tb1.NENDO =  " & "'" & FiscalYear & "'" & ""
        ' PrefectureNumber goes in as a bare number, so TCD is compared numerically.
        SQL += "  and  tb1.TCD =  " & PrefectureNumber.ToString() & ""
        ' The two branches are switched by comparing the gikbn1 literal inside the SQL. With
        ' gikbn1 = 0 only the first branch can hold, and with gikbn1 = 1 only the second can.
        SQL += "  and  ((tb1.HCD =  " & InsurerNumber.ToString() & ""
        ' When 保険者マスタ has no row for the insurer, the subquery yields NULL, the comparison is not
        ' true, and the row is skipped. As a scalar subquery it must yield at most one row per TCD
        ' and HCD.
        SQL += "  and   " & gikbn1.ToString() & " = 0) or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString() & "= 1))"
        ' Applies to both branches. 001 is the number 1, so the range is 1 to 299 inclusive. An
        ' insurer outside it is never cleared, even when its SEL is 1.
        SQL += "  and  tb1.HCD between 001 and 299"
        ' 02 is the number 2. Only DIV 2 rows are cleared, and rows of the same insurer with
        ' another DIV stay untouched.
        SQL += "  and  tb1.DIV = 02 "
        ' The SQL text is built outside the Try, so only the select, the row loop and the updates
        ' get the method-name prefix when they fail.
        Try
            ' The result is taken as an OdbcDataReader. If ExecuteSql2 returns Nothing, HasRows
            ' throws, and the error is wrapped below.
            reader = _database.ExecuteSql2(SQL)
            ' No matching rows is not an error: the loop is skipped and True is returned.
            If reader.HasRows = True Then
                '該当データが有る場合
                While reader.Read() = True
                    ' 更新
                    UPDSQL = "UPDATE JISY07001 SET "
                    ' J100101 to J100415 and J104001 to J104015 are text columns and are emptied
                    ' to ''.
                    UPDSQL += " J100101 = ''"
                    ' Every SET clause after the first begins with a comma. The first clause,
                    ' J100101, has none, so whichever column is listed first must keep that form,
                    ' or the statement would read "SET ," and fail.
                    UPDSQL += ",J100102 = ''"
                    UPDSQL += ",J100103 = ''"
                    UPDSQL += ",J100104 = ''"
                    UPDSQL += ",J100105 = ''"
                    UPDSQL += ",J100106 = ''"
                    UPDSQL += ",J100107 = ''"
                    UPDSQL += ",J100108 = ''"
                    UPDSQL += ",J100109 = ''"
                    UPDSQL += ",J100110 = ''"
                    UPDSQL += ",J100111 = ''"
                    UPDSQL += ",J100112 = ''"
                    UPDSQL += ",J100113 = ''"
                    UPDSQL += ",J100114 = ''"
                    UPDSQL += ",J100115 = ''"
                    ' Second J100 group. Across the four J100 groups, 4 × 15 = 60 text columns are
                    ' emptied in this run of clauses.
                    UPDSQL += ",J100201 = ''"
                    UPDSQL += ",J100202 = ''"
                    UPDSQL += ",J100203 = ''"
                    UPDSQL += ",J100204 = ''"
                    UPDSQL += ",J100205 = ''"
                    UPDSQL += ",J100206 = ''"
                    UPDSQL += ",J100207 = ''"
                    UPDSQL += ",J100208 = ''"
                    UPDSQL += ",J100209 = ''"
                    UPDSQL += ",J100210 = ''"
                    UPDSQL += ",J100211 = ''"
                    UPDSQL += ",J100212 = ''"
                    UPDSQL += ",J100213 = ''"
                    UPDSQL += ",J100214 = ''"
                    UPDSQL += ",J100215 = ''"
                    UPDSQL += ",J100301 = ''"
                    UPDSQL += ",J100302 = ''"
                    UPDSQL += ",J100303 = ''"
                    UPDSQL += ",J100304 = ''"
                    UPDSQL += ",J100305 = ''"
                    UPDSQL += ",J100306 = ''"
                    UPDSQL += ",J100307 = ''"
                    UPDSQL += ",J100308 = ''"
                    UPDSQL += ",J100309 = ''"
                    UPDSQL += ",J100310 = ''"
                    UPDSQL += ",J100311 = ''"
                    UPDSQL += ",J100312 = ''"
                    UPDSQL += ",J100313 = ''"
                    UPDSQL += ",J100314 = ''"
                    UPDSQL += ",J100315 = ''"
                    ' Fourth J100 group, the last of the J100 columns to be emptied.
                    UPDSQL += ",J100401 = ''"
                    UPDSQL += ",J100402 = ''"
                    UPDSQL += ",J100403 = ''"
                    UPDSQL += ",J100404 = ''"
                    UPDSQL += ",J100405 = ''"
                    UPDSQL += ",J100406 = ''"
                    UPDSQL += ",J100407 = ''"
                    UPDSQL += ",J100408 = ''"
                    UPDSQL += ",J100409 = ''"
                    UPDSQL += ",J100410 = ''"
                    UPDSQL += ",J100411 = ''"
                    UPDSQL += ",J100412 = ''"
                    UPDSQL += ",J100413 = ''"
                    UPDSQL += ",J100414 = ''"
                    UPDSQL += ",J100415 = ''"
                    ' J1040xx is the fifth run of text columns, bringing the J1 text total to 60 +
                    ' 15 = 75 columns set to ''.
                    UPDSQL += ",J104001 = ''"
                    UPDSQL += ",J104002 = ''"
                    UPDSQL += ",J104003 = ''"
                    UPDSQL += ",J104004 = ''"
                    UPDSQL += ",J104005 = ''"
                    UPDSQL += ",J104006 = ''"
                    UPDSQL += ",J104007 = ''"
                    UPDSQL += ",J104008 = ''"
                    UPDSQL += ",J104009 = ''"
                    UPDSQL += ",J104010 = ''"
                    UPDSQL += ",J104011 = ''"
                    UPDSQL += ",J104012 = ''"
                    UPDSQL += ",J104013 = ''"
                    UPDSQL += ",J104014 = ''"
                    UPDSQL += ",J104015 = ''"
                    ' J104101 to J104115, J104401 to J104415 and J104501 to J104515 are amount
                    ' columns and are set to the literal 0 instead of ''.
                    UPDSQL += ",J104101 =  " & CStr(0)
                    ' CStr(0) yields "0", so each clause reads, for example, ",J104102 =  0", an
                    ' unquoted numeric literal rather than a quoted string.
                    UPDSQL += ",J104102 =  " & CStr(0)
                    UPDSQL += ",J104103 =  " & CStr(0)
                    UPDSQL += ",J104104 =  " & CStr(0)
                    UPDSQL += ",J104105 =  " & CStr(0)
                    UPDSQL += ",J104106 =  " & CStr(0)
                    UPDSQL += ",J104107 =  " & CStr(0)
                    UPDSQL += ",J104108 =  " & CStr(0)
                    UPDSQL += ",J104109 =  " & CStr(0)
                    UPDSQL += ",J104110 =  " & CStr(0)
                    UPDSQL += ",J104111 =  " & CStr(0)
                    UPDSQL += ",J104112 =  " & CStr(0)
                    UPDSQL += ",J104113 =  " & CStr(0)
                    UPDSQL += ",J104114 =  " & CStr(0)
                    UPDSQL += ",J104115 =  " & CStr(0)
                    ' Second zeroed group, J104401 to J104415. J1042xx and J1043xx appear in
                    ' neither the select nor this UPDATE, so they keep their values.
                    UPDSQL += ",J104401 =  " & CStr(0)
                    UPDSQL += ",J104402 =  " & CStr(0)
                    UPDSQL += ",J104403 =  " & CStr(0)
                    UPDSQL += ",J104404 =  " & CStr(0)
                    UPDSQL += ",J104405 =  " & CStr(0)
                    UPDSQL += ",J104406 =  " & CStr(0)
                    UPDSQL += ",J104407 =  " & CStr(0)
                    UPDSQL += ",J104408 =  " & CStr(0)
                    UPDSQL += ",J104409 =  " & CStr(0)
                    UPDSQL += ",J104410 =  " & CStr(0)
                    UPDSQL += ",J104411 =  " & CStr(0)
                    UPDSQL += ",J104412 =  " & CStr(0)
                    UPDSQL += ",J104413 =  " & CStr(0)
                    UPDSQL += ",J104414 =  " & CStr(0)
                    UPDSQL += ",J104415 =  " & CStr(0)
                    ' Third zeroed group. Together with J1041xx and J1044xx, this makes 3 × 15 =
                    ' 45 zeroed J1 columns, so the J1 part sets 75 + 45 = 120 columns, matching
                    ' the 120 J1 columns selected.
                    UPDSQL += ",J104501 =  " & CStr(0)
                    UPDSQL += ",J104502 =  " & CStr(0)
                    UPDSQL += ",J104503 =  " & CStr(0)
                    UPDSQL += ",J104504 =  " & CStr(0)
                    UPDSQL += ",J104505 =  " & CStr(0)
                    UPDSQL += ",J104506 =  " & CStr(0)
                    UPDSQL += ",J104507 =  " & CStr(0)
                    UPDSQL += ",J104508 =  " & CStr(0)
                    UPDSQL += ",J104509 =  " & CStr(0)
                    UPDSQL += ",J104510 =  " & CStr(0)
                    UPDSQL += ",J104511 =  " & CStr(0)
                    UPDSQL += ",J104512 =  " & CStr(0)
                    UPDSQL += ",J104513 =  " & CStr(0)
                    UPDSQL += ",J104514 =  " & CStr(0)
                    ' Last J1 clause. The J2 clauses are appended straight after it, each with its
                    ' own leading comma.
                    UPDSQL += ",J104515 =  " & CStr(0)
                    ' The J2 block mirrors the J1 block: the same suffixes and the same split
                    ' between emptied text and zeroed amounts.
                    UPDSQL += ",J200101 = ''"
                    ' This first J2 clause keeps its leading comma because it continues the SET
                    ' list started by J100101.
                    UPDSQL += ",J200102 = ''"
                    UPDSQL += ",J200103 = ''"
                    UPDSQL += ",J200104 = ''"
                    UPDSQL += ",J200105 = ''"
                    UPDSQL += ",J200106 = ''"
                    UPDSQL += ",J200107 = ''"
                    UPDSQL += ",J200108 = ''"
                    UPDSQL += ",J200109 = ''"
                    UPDSQL += ",J200110 = ''"
                    UPDSQL += ",J200111 = ''"
                    UPDSQL += ",J200112 = ''"
                    UPDSQL += ",J200113 = ''"
                    UPDSQL += ",J200114 = ''"
                    UPDSQL += ",J200115 = ''"
                    ' Second J200 group, emptied as text like J100201 to J100215.
                    UPDSQL += ",J200201 = ''"
                    UPDSQL += ",J200202 = ''"
                    UPDSQL += ",J200203 = ''"
                    UPDSQL += ",J200204 = ''"
                    UPDSQL += ",J200205 = ''"
                    UPDSQL += ",J200206 = ''"
                    UPDSQL += ",J200207 = ''"
                    UPDSQL += ",J200208 = ''"
                    UPDSQL += ",J200209 = ''"
                    UPDSQL += ",J200210 = ''"
                    UPDSQL += ",J200211 = ''"
                    UPDSQL += ",J200212 = ''"
                    UPDSQL += ",J200213 = ''"
                    UPDSQL += ",J200214 = ''"
                    UPDSQL += ",J200215 = ''"
                    ' Third J200 group, again emptied as text.
                    UPDSQL += ",J200301 = ''"
                    UPDSQL += ",J200302 = ''"
                    UPDSQL += ",J200303 = ''"
                    UPDSQL += ",J200304 = ''"
                    UPDSQL += ",J200305 = ''"
                    UPDSQL += ",J200306 = ''"
                    UPDSQL += ",J200307 = ''"
                    UPDSQL += ",J200308 = ''"
                    UPDSQL += ",J200309 = ''"
                    UPDSQL += ",J200310 = ''"
                    UPDSQL += ",J200311 = ''"
                    UPDSQL += ",J200312 = ''"
                    UPDSQL += ",J200313 = ''"
                    UPDSQL += ",J200314 = ''"
                    UPDSQL += ",J200315 = ''"
                    ' Fourth J200 group, the last J200 text run before J2040xx.
                    UPDSQL += ",J200401 = ''"
                    UPDSQL += ",J200402 = ''"
                    UPDSQL += ",J200403 = ''"
                    UPDSQL += ",J200404 = ''"
                    UPDSQL += ",J200405 = ''"
                    UPDSQL += ",J200406 = ''"
                    UPDSQL += ",J200407 = ''"
                    UPDSQL += ",J200408 = ''"
                    UPDSQL += ",J200409 = ''"
                    UPDSQL += ",J200410 = ''"
                    UPDSQL += ",J200411 = ''"
                    UPDSQL += ",J200412 = ''"
                    UPDSQL += ",J200413 = ''"
                    UPDSQL += ",J200414 = ''"
                    UPDSQL += ",J200415 = ''"
                    ' J2040xx is the text group of J204, like J1040xx in the J1 part. It brings
                    ' the J2 text total to 75 columns.
                    UPDSQL += ",J204001 = ''"
                    UPDSQL += ",J204002 = ''"
                    UPDSQL += ",J204003 = ''"
                    UPDSQL += ",J204004 = ''"
                    UPDSQL += ",J204005 = ''"
                    UPDSQL += ",J204006 = ''"
                    UPDSQL += ",J204007 = ''"
                    UPDSQL += ",J204008 = ''"
                    UPDSQL += ",J204009 = ''"
                    UPDSQL += ",J204010 = ''"
                    UPDSQL += ",J204011 = ''"
                    UPDSQL += ",J204012 = ''"
                    UPDSQL += ",J204013 = ''"
                    UPDSQL += ",J204014 = ''"
                    UPDSQL += ",J204015 = ''"
                    ' As in the J1 block, J204101 to J204515 are set to 0.
                    UPDSQL += ",J204101 =  " & CStr(0)
                    ' Start of the zeroed J2 run: J2041xx, J2044xx and J2045xx, 45 columns. Across
                    ' both blocks the statement holds 150 '' clauses and 90 zero clauses, 240 SET
                    ' clauses in all.
                    UPDSQL += ",J204102 =  " & CStr(0)
                    UPDSQL += ",J204103 =  " & CStr(0)
                    UPDSQL += ",J204104 =  " & CStr(0)
                    UPDSQL += ",J204105 =  " & CStr(0)
                    UPDSQL += ",J204106 =  " & CStr(0)
                    UPDSQL += ",J204107 =  " & CStr(0)
                    UPDSQL += ",J204108 =  " & CStr(0)
                    UPDSQL += ",J204109 =  " & CStr(0)
                    UPDSQL += ",J204110 =  " & CStr(0)
                    UPDSQL += ",J204111 =  " & CStr(0)
                    UPDSQL += ",J204112 =  " & CStr(0)
                    UPDSQL += ",J204113 =  " & CStr(0)
                    UPDSQL += ",J204114 =  " & CStr(0)
                    UPDSQL += ",J204115 =  " & CStr(0)
                    ' Second zeroed J2 group, matching J104401 to J104415.
                    UPDSQL += ",J204401 =  " & CStr(0)
                    UPDSQL += ",J204402 =  " & CStr(0)
                    UPDSQL += ",J204403 =  " & CStr(0)
                    UPDSQL += ",J204404 =  " & CStr(0)
                    UPDSQL += ",J204405 =  " & CStr(0)
                    UPDSQL += ",J204406 =  " & CStr(0)
                    UPDSQL += ",J204407 =  " & CStr(0)
                    UPDSQL += ",J204408 =  " & CStr(0)
                    UPDSQL += ",J204409 =  " & CStr(0)
                    UPDSQL += ",J204410 =  " & CStr(0)
                    UPDSQL += ",J204411 =  " & CStr(0)
                    UPDSQL += ",J204412 =  " & CStr(0)
                    UPDSQL += ",J204413 =  " & CStr(0)
                    UPDSQL += ",J204414 =  " & CStr(0)
                    UPDSQL += ",J204415 =  " & CStr(0)
                    ' Third zeroed J2 group, matching J104501 to J104515.
                    UPDSQL += ",J204501 =  " & CStr(0)
                    UPDSQL += ",J204502 =  " & CStr(0)
                    UPDSQL += ",J204503 =  " & CStr(0)
                    UPDSQL += ",J204504 =  " & CStr(0)
                    UPDSQL += ",J204505 =  " & CStr(0)
                    UPDSQL += ",J204506 =  " & CStr(0)
                    UPDSQL += ",J204507 =  " & CStr(0)
                    UPDSQL += ",J204508 =  " & CStr(0)
                    UPDSQL += ",J204509 =  " & CStr(0)
                    UPDSQL += ",J204510 =  " & CStr(0)
                    UPDSQL += ",J204511 =  " & CStr(0)
                    UPDSQL += ",J204512 =  " & CStr(0)
                    UPDSQL += ",J204513 =  " & CStr(0)
                    UPDSQL += ",J204514 =  " & CStr(0)
                    ' Last SET clause. It has no trailing comma, so the where clause can be
                    ' appended directly after it.
                    UPDSQL += ",J204515 =  " & CStr(0)
                    ' Each UPDATE targets exactly one row, by the PKSEQ read back from the select,
                    ' so only rows that matched the selection are changed. It runs while the
                    ' reader over the same table is still open.
                    UPDSQL += " where PKSEQ = " & reader("tb1_PKSEQ") & ";"
                    ' Rows are updated one at a time, and nothing here rolls back. If an update
                    ' throws partway, the rows already cleared stay cleared, and the remaining
                    ' rows are left as they were.
                    _database.ExecuteSql(UPDSQL)
                End While
            End If
            ' Reached only after every matched row has been updated.
            ret = True
        Catch ex As Exception
            ' The method name is put before the message so callers can tell which step failed. The
            ' original exception is kept as the inner exception.
            Throw New Exception("J06003更CL1 " & ex.Message, ex)
        Finally
            ' reader is still Nothing when ExecuteSql2 itself threw. Disposing it in Finally
            ' closes it on both success and failure.
            If reader IsNot Nothing Then
                ' Runs before the wrapped exception leaves the method, so the reader is already
                ' closed by the time any caller handles the failure.
                reader.Dispose()
            End If
        End Try
        ' Always True here, because every failure path throws before reaching this line.
        Return ret

    End Function

#End Region
End Class
