' Blanks the detail figures of chosen JISY07011 rows for one fiscal year and prefecture, only for
' DIV 07 rows whose HCD lies from 300 to 887. A SELECT first picks the rows, either for the
' class's single InsurerNumber or for every insurer flagged SEL = 1 in 保険者マスタ, as gikbn1 decides.
' Then, while the reader is still open, one UPDATE per row writes the key columns back with the
' values just read, sets the quoted detail columns to empty literals and sets the numeric ones to
' 0. The function returns True when the pass ends, and on any error it throws instead of
' returning.
Partial Public Class ClsKousinJ

    ''' <summary>
    ''' gikbn1 chooses the scope: 0 limits the pass to the rows of InsurerNumber, and 1 widens it to
    ''' every insurer in the prefecture whose master row has SEL = 1. Any other value matches no
    ''' row. For example, with 2 both "2 = 0" and "2 = 1" are false, so nothing is updated and the
    ''' result is still True.
    ''' </summary>
    Public Function J060112Z更CL1(ByVal gikbn1 As Integer) As Boolean
        ' One string holds the SELECT first and is then reused for each UPDATE, because the SELECT
        ' text is not needed once the reader exists.
        Dim sql As String
        ' Starting the reader at Nothing lets the Finally block tell whether ExecuteSql2 ever
        ' returned one before it disposes it.
        Dim dr As Odbc.OdbcDataReader = Nothing
        ' False is the default result, but an error leaves through the rethrow below, so a caller
        ' in practice sees either True or an exception.
        J060112Z更CL1 = False

        ' Each column is aliased with a tb1_ prefix, and the loop reads values back by those
        ' aliases, so renaming an alias here means renaming it in dr.Item as well.
        sql = "select "
        ' PKSEQ is the value the UPDATE's WHERE clause matches on, so it must stay in this list.
        sql = sql & " tb1.PKSEQ as tb1_PKSEQ"          'PKSEQ
        sql = sql & ",tb1.NENDO as tb1_NENDO"          '年度
        sql = sql & ",tb1.TUKI as tb1_TUKI"            '月
        sql = sql & ",tb1.TCD as tb1_TCD"              '都道府県番号
        sql = sql & ",tb1.HCD as tb1_HCD"              '保険者番号
        sql = sql & ",tb1.DIV as tb1_DIV"              '区分
        sql = sql & ",tb1.CHKKEY as tb1_CHKKEY"        '伝票番号
        ' The J columns come in blocks of nine numbered suffixes, 01 to 09. The same blocks appear
        ' again in the UPDATE, where each one is either blanked or zeroed.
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
        ' The J2 blocks repeat the J1 layout with the same suffixes, and the UPDATE treats them
        ' the same way: blanks for J2001 to J2004 and J2040, zeros for the rest.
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
        sql = sql & ",tb1.J204001 as tb1_J204001"
        sql = sql & ",tb1.J204002 as tb1_J204002"
        sql = sql & ",tb1.J204003 as tb1_J204003"
        sql = sql & ",tb1.J204004 as tb1_J204004"
        sql = sql & ",tb1.J204005 as tb1_J204005"
        sql = sql & ",tb1.J204006 as tb1_J204006"
        sql = sql & ",tb1.J204007 as tb1_J204007"
        sql = sql & ",tb1.J204008 as tb1_J204008"
        sql = sql & ",tb1.J204009 as tb1_J204009"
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
        ' Only one table is read, and the insurer master is consulted only through the correlated
        ' subquery in the filter below.
        sql = sql & " from JISY07011 as tb1"
        ' FiscalYear is embedded inside single quotes as text, while the numbers that follow are
        ' embedded bare, so NENDO is compared as a string here.
        sql = sql & "  where tb1.NENDO = " & " '" & FiscalYear & "' "
        ' PrefectureNumber is embedded unquoted through ToString, which restricts both branches of
        ' the insurer filter below to a single TCD.
        sql = sql & " " & " and " & " tb1.TCD = " & " " & PrefectureNumber.ToString & " "
        ' Both sides of this OR compare the embedded gikbn1 with a constant, so exactly one side
        ' can hold for a given call. With gikbn1 = 0 the test reduces to HCD = InsurerNumber. With
        ' gikbn1 = 1 it reduces to the master's SEL for this row's TCD and HCD being 1. If no
        ' master row exists, the subquery yields NULL, the comparison is not true and the row is
        ' skipped.
        sql = sql & " and " & " ((tb1.HCD = " & " " & InsurerNumber.ToString & " " & " and " & "  " & gikbn1.ToString & " = 0)" & " or " & "" & "( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and  " & " " & gikbn1.ToString & "= 1)" & ")" & ""
        ' BETWEEN is inclusive, so HCD 300 and 887 are both included while 299 and 888 are left
        ' out, whatever the scope chosen by gikbn1.
        sql = sql & "  and  tb1.HCD between 300 and 887 " '国保組合のみ
        '帳票区分 04後期高齢者 05国保 07国保組合
        sql = sql & "  and " & " tb1.DIV = 07 "   '05国保 07国保組合

        ' The Try covers the query, the read loop and every UPDATE, so a failure on any one row
        ' stops the loop. Rows already updated stay as they are, because no transaction is used
        ' here.
        Try
            ' ExecuteSql2 returns an open data reader on the shared _database, and the per-row
            ' UPDATEs below run through the same object while this reader is still open.
            dr = _database.ExecuteSql2(sql)
            ' If nothing matches, the loop is skipped and the function still reports success. An
            ' empty selection is therefore not an error.
            If dr.HasRows Then

                ' Each row is read, its UPDATE is built and run, and only then does the next Read
                ' happen, so updates are applied in the order the SELECT returns rows.
                Do While dr.Read()
                    ' The UPDATE rebuilds the whole SET list for every row, even though the blank
                    ' and zero values never change from row to row. Only the key values and PKSEQ
                    ' differ.
                    sql = "UPDATE JISY07011 SET "
                    ' NENDO is written back with the value just read, wrapped in quotes like the
                    ' SELECT filter, so the row keeps its year.
                    sql = sql & " NENDO =  " & "'" & dr.Item("tb1_NENDO") & "'"
                    ' TCD, HCD and DIV are written back unquoted, as the reader returns them,
                    ' keeping each row's numeric keys the same as before.
                    sql = sql & ",TCD =  " & dr.Item("tb1_TCD")
                    sql = sql & ",HCD =  " & dr.Item("tb1_HCD")
                    sql = sql & ",DIV =  " & dr.Item("tb1_DIV")
                    ' Single quotes in CHKKEY are doubled before the value is quoted, so a key
                    ' such as A'1 is written as 'A''1' and the literal stays closed. A database
                    ' null becomes an empty string through ToString.
                    sql = sql & ",CHKKEY =  " & "'" & dr.Item("tb1_CHKKEY").ToString.Replace("'", "''") & "'"
                    ' The J1001 to J1004 blocks and the J1040 block get quoted empty literals,
                    ' while the blocks from J1041 onward get the number 0.
                    sql = sql & ",J100101 =  " & "''"
                    sql = sql & ",J100102 =  " & "''"
                    sql = sql & ",J100103 =  " & "''"
                    sql = sql & ",J100104 =  " & "''"
                    sql = sql & ",J100105 =  " & "''"
                    sql = sql & ",J100106 =  " & "''"
                    sql = sql & ",J100107 =  " & "''"
                    sql = sql & ",J100108 =  " & "''"
                    sql = sql & ",J100109 =  " & "''"
                    sql = sql & ",J100201 =  " & "''"
                    sql = sql & ",J100202 =  " & "''"
                    sql = sql & ",J100203 =  " & "''"
                    sql = sql & ",J100204 =  " & "''"
                    sql = sql & ",J100205 =  " & "''"
                    sql = sql & ",J100206 =  " & "''"
                    sql = sql & ",J100207 =  " & "''"
                    sql = sql & ",J100208 =  " & "''"
                    sql = sql & ",J100209 =  " & "''"
                    sql = sql & ",J100301 =  " & "''"
                    sql = sql & ",J100302 =  " & "''"
                    sql = sql & ",J100303 =  " & "''"
                    sql = sql & ",J100304 =  " & "''"
                    sql = sql & ",J100305 =  " & "''"
                    sql = sql & ",J100306 =  " & "''"
                    sql = sql & ",J100307 =  " & "''"
                    sql = sql & ",J100308 =  " & "''"
                    sql = sql & ",J100309 =  " & "''"
                    sql = sql & ",J100401 =  " & "''"
                    sql = sql & ",J100402 =  " & "''"
                    sql = sql & ",J100403 =  " & "''"
                    sql = sql & ",J100404 =  " & "''"
                    sql = sql & ",J100405 =  " & "''"
                    sql = sql & ",J100406 =  " & "''"
                    sql = sql & ",J100407 =  " & "''"
                    sql = sql & ",J100408 =  " & "''"
                    sql = sql & ",J100409 =  " & "''"
                    sql = sql & ",J104001 =  " & "''"
                    sql = sql & ",J104002 =  " & "''"
                    sql = sql & ",J104003 =  " & "''"
                    sql = sql & ",J104004 =  " & "''"
                    sql = sql & ",J104005 =  " & "''"
                    sql = sql & ",J104006 =  " & "''"
                    sql = sql & ",J104007 =  " & "''"
                    sql = sql & ",J104008 =  " & "''"
                    sql = sql & ",J104009 =  " & "''"
                    ' From here, the J1041, J1044 and J1045 blocks are set to the unquoted literal
                    ' 0, which VB's & turns into the character "0" in the SQL text.
                    sql = sql & ",J104101 =  " & 0
                    sql = sql & ",J104102 =  " & 0
                    sql = sql & ",J104103 =  " & 0
                    sql = sql & ",J104104 =  " & 0
                    sql = sql & ",J104105 =  " & 0
                    sql = sql & ",J104106 =  " & 0
                    sql = sql & ",J104107 =  " & 0
                    sql = sql & ",J104108 =  " & 0
                    sql = sql & ",J104109 =  " & 0
                    sql = sql & ",J104401 =  " & 0
                    sql = sql & ",J104402 =  " & 0
                    sql = sql & ",J104403 =  " & 0
                    sql = sql & ",J104404 =  " & 0
                    sql = sql & ",J104405 =  " & 0
                    sql = sql & ",J104406 =  " & 0
                    sql = sql & ",J104407 =  " & 0
                    sql = sql & ",J104408 =  " & 0
                    sql = sql & ",J104409 =  " & 0
                    sql = sql & ",J104501 =  " & 0
                    sql = sql & ",J104502 =  " & 0
                    sql = sql & ",J104503 =  " & 0
                    sql = sql & ",J104504 =  " & 0
                    sql = sql & ",J104505 =  " & 0
                    sql = sql & ",J104506 =  " & 0
                    sql = sql & ",J104507 =  " & 0
                    sql = sql & ",J104508 =  " & 0
                    sql = sql & ",J104509 =  " & 0
                    ' The J1341 and J1345 blocks are zeroed like the J104 blocks above, which
                    ' completes the J1 side before the J2 side begins.
                    sql = sql & ",J134101 =  " & 0
                    sql = sql & ",J134102 =  " & 0
                    sql = sql & ",J134103 =  " & 0
                    sql = sql & ",J134104 =  " & 0
                    sql = sql & ",J134105 =  " & 0
                    sql = sql & ",J134106 =  " & 0
                    sql = sql & ",J134107 =  " & 0
                    sql = sql & ",J134108 =  " & 0
                    sql = sql & ",J134109 =  " & 0
                    sql = sql & ",J134501 =  " & 0
                    sql = sql & ",J134502 =  " & 0
                    sql = sql & ",J134503 =  " & 0
                    sql = sql & ",J134504 =  " & 0
                    sql = sql & ",J134505 =  " & 0
                    sql = sql & ",J134506 =  " & 0
                    sql = sql & ",J134507 =  " & 0
                    sql = sql & ",J134508 =  " & 0
                    sql = sql & ",J134509 =  " & 0
                    ' The J2 side mirrors the J1 side: J2001 to J2004 and J2040 are blanked here,
                    ' and the numeric blocks that follow are zeroed.
                    sql = sql & ",J200101 =  " & "''"
                    sql = sql & ",J200102 =  " & "''"
                    sql = sql & ",J200103 =  " & "''"
                    sql = sql & ",J200104 =  " & "''"
                    sql = sql & ",J200105 =  " & "''"
                    sql = sql & ",J200106 =  " & "''"
                    sql = sql & ",J200107 =  " & "''"
                    sql = sql & ",J200108 =  " & "''"
                    sql = sql & ",J200109 =  " & "''"
                    sql = sql & ",J200201 =  " & "''"
                    sql = sql & ",J200202 =  " & "''"
                    sql = sql & ",J200203 =  " & "''"
                    sql = sql & ",J200204 =  " & "''"
                    sql = sql & ",J200205 =  " & "''"
                    sql = sql & ",J200206 =  " & "''"
                    sql = sql & ",J200207 =  " & "''"
                    sql = sql & ",J200208 =  " & "''"
                    sql = sql & ",J200209 =  " & "''"
                    sql = sql & ",J200301 =  " & "''"
                    sql = sql & ",J200302 =  " & "''"
                    sql = sql & ",J200303 =  " & "''"
                    sql = sql & ",J200304 =  " & "''"
                    sql = sql & ",J200305 =  " & "''"
                    sql = sql & ",J200306 =  " & "''"
                    sql = sql & ",J200307 =  " & "''"
                    sql = sql & ",J200308 =  " & "''"
                    sql = sql & ",J200309 =  " & "''"
                    sql = sql & ",J200401 =  " & "''"
                    sql = sql & ",J200402 =  " & "''"
                    sql = sql & ",J200403 =  " & "''"
                    sql = sql & ",J200404 =  " & "''"
                    sql = sql & ",J200405 =  " & "''"
                    sql = sql & ",J200406 =  " & "''"
                    sql = sql & ",J200407 =  " & "''"
                    sql = sql & ",J200408 =  " & "''"
                    sql = sql & ",J200409 =  " & "''"
                    sql = sql & ",J204001 =  " & "''"
                    sql = sql & ",J204002 =  " & "''"
                    sql = sql & ",J204003 =  " & "''"
                    sql = sql & ",J204004 =  " & "''"
                    sql = sql & ",J204005 =  " & "''"
                    sql = sql & ",J204006 =  " & "''"
                    sql = sql & ",J204007 =  " & "''"
                    sql = sql & ",J204008 =  " & "''"
                    sql = sql & ",J204009 =  " & "''"
                    ' The J2041, J2044 and J2045 blocks are zeroed, matching J1041, J1044 and
                    ' J1045 on the J1 side.
                    sql = sql & ",J204101 =  " & 0
                    sql = sql & ",J204102 =  " & 0
                    sql = sql & ",J204103 =  " & 0
                    sql = sql & ",J204104 =  " & 0
                    sql = sql & ",J204105 =  " & 0
                    sql = sql & ",J204106 =  " & 0
                    sql = sql & ",J204107 =  " & 0
                    sql = sql & ",J204108 =  " & 0
                    sql = sql & ",J204109 =  " & 0
                    sql = sql & ",J204401 =  " & 0
                    sql = sql & ",J204402 =  " & 0
                    sql = sql & ",J204403 =  " & 0
                    sql = sql & ",J204404 =  " & 0
                    sql = sql & ",J204405 =  " & 0
                    sql = sql & ",J204406 =  " & 0
                    sql = sql & ",J204407 =  " & 0
                    sql = sql & ",J204408 =  " & 0
                    sql = sql & ",J204409 =  " & 0
                    sql = sql & ",J204501 =  " & 0
                    sql = sql & ",J204502 =  " & 0
                    sql = sql & ",J204503 =  " & 0
                    sql = sql & ",J204504 =  " & 0
                    sql = sql & ",J204505 =  " & 0
                    sql = sql & ",J204506 =  " & 0
                    sql = sql & ",J204507 =  " & 0
                    sql = sql & ",J204508 =  " & 0
                    sql = sql & ",J204509 =  " & 0
                    ' The J2341 and J2345 blocks are zeroed, matching J1341 and J1345.
                    sql = sql & ",J234101 =  " & 0
                    sql = sql & ",J234102 =  " & 0
                    sql = sql & ",J234103 =  " & 0
                    sql = sql & ",J234104 =  " & 0
                    sql = sql & ",J234105 =  " & 0
                    sql = sql & ",J234106 =  " & 0
                    sql = sql & ",J234107 =  " & 0
                    sql = sql & ",J234108 =  " & 0
                    sql = sql & ",J234109 =  " & 0
                    sql = sql & ",J234501 =  " & 0
                    sql = sql & ",J234502 =  " & 0
                    sql = sql & ",J234503 =  " & 0
                    sql = sql & ",J234504 =  " & 0
                    sql = sql & ",J234505 =  " & 0
                    sql = sql & ",J234506 =  " & 0
                    sql = sql & ",J234507 =  " & 0
                    sql = sql & ",J234508 =  " & 0
                    sql = sql & ",J234509 =  " & 0
                    ' The J2641 and J2645 blocks have no J1 counterpart in either the SELECT or
                    ' the UPDATE, and they are zeroed here like the other numeric blocks.
                    sql = sql & ",J264101 =  " & 0
                    sql = sql & ",J264102 =  " & 0
                    sql = sql & ",J264103 =  " & 0
                    sql = sql & ",J264104 =  " & 0
                    sql = sql & ",J264105 =  " & 0
                    sql = sql & ",J264106 =  " & 0
                    sql = sql & ",J264107 =  " & 0
                    sql = sql & ",J264108 =  " & 0
                    sql = sql & ",J264109 =  " & 0
                    sql = sql & ",J264501 =  " & 0
                    sql = sql & ",J264502 =  " & 0
                    sql = sql & ",J264503 =  " & 0
                    sql = sql & ",J264504 =  " & 0
                    sql = sql & ",J264505 =  " & 0
                    sql = sql & ",J264506 =  " & 0
                    sql = sql & ",J264507 =  " & 0
                    sql = sql & ",J264508 =  " & 0
                    sql = sql & ",J264509 =  " & 0
                    ' The WHERE clause targets rows whose PKSEQ equals the one just read, so each
                    ' UPDATE touches only the rows with that key and never the whole table.
                    sql = sql & " where PKSEQ = " & dr.Item("tb1_PKSEQ") & ";"

                    ' The UPDATE runs right away, before the next Read, and nothing is batched or
                    ' rolled back if a later row fails.
                    _database.ExecuteSql(sql)
                Loop
            End If
            ' True is set only after every selected row has been updated, or right after an empty
            ' result.
            J060112Z更CL1 = True
        Catch ex As Exception
            ' The exception is rethrown with the method name put in front of its message, and the
            ' original error is kept as the inner exception, so callers can tell which clearing
            ' step failed.
            Throw New Exception("J060112Z更CL1 " & ex.Message, ex)
        Finally
            ' The reader is disposed whether the loop finished or threw. The Nothing check covers
            ' the case where ExecuteSql2 itself failed before a reader was assigned.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try
    End Function

End Class
