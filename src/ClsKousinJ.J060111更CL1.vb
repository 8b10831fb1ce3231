Imports System.Data.Odbc

Partial Public Class ClsKousinJ

    ''' <summary>
    ''' Clears the detail columns of the JISY07011 rows that match FiscalYear, PrefectureNumber, DIV
    ''' 03 and an HCD from 300 through 887. gikbn1 picks the scope: 0 clears only the row for
    ''' InsurerNumber, and 1 clears every insurer whose 保険者マスタ row has SEL = 1. Any other value
    ''' makes both branches false, so nothing is selected and the call still returns True.
    ''' </summary>
    Function J060111更CL1(ByVal gikbn1 As Integer) As Boolean
        ' dr starts as Nothing so that the Finally block can tell whether a reader was ever
        ' obtained before it tries to dispose one.
        Dim dr As OdbcDataReader = Nothing
        ' blnReturn is set to True in only one place, after the loop has finished, so the starting
        ' False is left in place only on paths that end by throwing.
        Dim blnReturn As Boolean = False
        ' sql holds the single SELECT statement, and it is fully built before the Try block
        ' begins.
        Dim sql As String = ""
        ' sqlu holds one UPDATE statement at a time. It is reassigned at the start of each row, so
        ' text from an earlier row never carries over into the next statement.
        Dim sqlu As String = ""
        ' Every column gets a tb1_ alias because the reader below reads columns by alias
        ' (tb1_PKSEQ, tb1_NENDO and so on). Renaming an alias here means changing the matching
        ' dr.Item call.
        sql = "select "
        ' PKSEQ is the column the UPDATE's where clause uses to address each row, so it must stay
        ' in this select list even if other columns are dropped.
        sql = sql & " tb1.PKSEQ as tb1_PKSEQ"
        sql = sql & ",tb1.NENDO as tb1_NENDO"
        sql = sql & ",tb1.TUKI as tb1_TUKI"
        sql = sql & ",tb1.TCD as tb1_TCD"
        sql = sql & ",tb1.HCD as tb1_HCD"
        sql = sql & ",tb1.DIV as tb1_DIV"
        ' Of all the selected columns, the loop reads back only PKSEQ, NENDO, TCD, HCD, DIV and
        ' CHKKEY. Every detail column from here on is overwritten with a constant rather than with
        ' the value read.
        sql = sql & ",tb1.CHKKEY as tb1_CHKKEY"
        ' Detail columns come in groups of nine, with suffixes 01 through 09. The J10 section has
        ' 12 groups (J1001 to J1004, J1040, J1041, J1044, J1045, J1341, J1345, J1641 and J1645),
        ' which gives 108 columns. The J20 section mirrors it with another 108, so 216 detail
        ' columns appear here and the same 216 appear in the SET list below.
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
        ' The J20 section starts here and uses the same twelve groups with J2 in place of J1, so
        ' J134101 pairs with J234101 and J164509 pairs with J264509.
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
        ' The alias tb1 is also what the correlated subquery on 保険者マスタ refers to, through tb1.TCD
        ' and tb1.HCD. Renaming it means changing those references as well as the select list.
        sql = sql & " from JISY07011 as tb1"
        '対象テーブルへの更新処理
        sql = sql & "  where tb1.NENDO = " + " '" & FiscalYear & "'"
        ' NENDO is compared as a quoted text literal, while TCD and HCD are compared as bare
        ' numbers. FiscalYear must therefore match the stored text exactly.
        sql = sql & " " + " and " + " tb1.TCD =  " + PrefectureNumber.ToString()
        ' Worked example with gikbn1 = 0 and InsurerNumber = 512: the text reads "(tb1.HCD = 512
        ' and 0 = 0) or ((select SEL ...) = 1 and 0 = 1)". The second branch is then
        ' constant-false, so only HCD 512 is chosen, whatever its SEL value. The outer "((" opened
        ' here keeps the OR inside one group. Because AND binds tighter than OR, without that
        ' group the master-table branch would escape the NENDO and TCD filters.
        sql = sql & " " + " and " + " ((tb1.HCD =  " + InsurerNumber.ToString()
        ' gikbn1 is written into the SQL as a literal, so the mode test becomes a constant
        ' comparison. With gikbn1 = 1 the text reads "(tb1.HCD = n and 1 = 0) or ((select SEL ...)
        ' = 1 and 1 = 1)". The first branch can then never hold, and InsurerNumber has no effect.
        sql = sql & " " + " and   " + gikbn1.ToString() + " = 0) or ("
        ' This subquery must return at most one row per TCD and HCD pair. If an insurer has no
        ' master row, the subquery yields NULL and the comparison is not true. That insurer's rows
        ' are then left untouched in the all-insurer mode.
        sql = sql & " (select SEL from 保険者マスタ where " + " TCD = tb1.TCD " + " and " + " HCD = tb1.HCD) " + " = 1 "
        ' This "))" closes both the OR branch and the outer group opened at the HCD test. Across
        ' these lines there are three opening and three closing parentheses, and they must stay
        ' balanced for the trailing HCD range and DIV filters to apply to both branches.
        sql = sql & " and   " + gikbn1.ToString & "= 1))"
        ' The HCD range and the DIV filter apply in both modes. With gikbn1 = 0, an InsurerNumber
        ' outside 300 through 887 matches nothing.
        sql = sql & " " + " and " + " tb1.HCD between 300 and 887 "
        ' DIV is compared with the bare literal 03, which SQL reads as the number 3, so rows match
        ' on that numeric value rather than on the text "03".
        sql = sql & " " + " and " + " tb1.DIV = 03 "
        ' A single Try covers both the SELECT and every per-row UPDATE, so a failure in either one
        ' is reported through the same wrapped exception.
        Try
            ' The reader is stored in dr before any update runs, which is what lets Finally
            ' dispose it even when a later UPDATE throws partway through the loop.
            dr = _database.ExecuteSql2(sql)
            ' An empty result is not an error: no update runs and the function returns True.
            If dr.HasRows Then
                ' Each UPDATE is issued while this reader is still open on the current row.
                Do While dr.Read()

                    ' Plain assignment rather than appending starts a fresh statement for this
                    ' row. The SET list that follows always has the same 221 columns: five key
                    ' columns plus the 216 detail columns.
                    sqlu = "UPDATE JISY07011 SET "
                    ' The key columns are written back with the values just read, so they keep
                    ' their values. Text values have single quotes doubled so they stay inside the
                    ' literal, e.g. O'K is written as 'O''K'.
                    sqlu = sqlu + (" NENDO =  '" & dr.Item("tb1_NENDO").ToString().Replace("'", "''") & "'")
                    ' TCD, HCD and DIV are written unquoted, so the values read back must be valid
                    ' numeric literals.
                    sqlu = sqlu + (",TCD =  " & dr.Item("tb1_TCD"))
                    ' NENDO, TCD, HCD and DIV are written back with their current values, so every
                    ' column the SELECT filters on keeps its value. Running the method again with
                    ' the same arguments therefore picks up the same rows and clears them again.
                    sqlu = sqlu + (",HCD =  " & dr.Item("tb1_HCD"))
                    sqlu = sqlu + (",DIV =  " & dr.Item("tb1_DIV"))
                    ' Only NENDO opens without a comma, and every later SET item, CHKKEY included,
                    ' starts with its own comma. NENDO must therefore stay first, or the statement
                    ' gains a stray or missing comma.
                    sqlu = sqlu + (",CHKKEY =  '" & dr.Item("tb1_CHKKEY").ToString().Replace("'", "''") & "'")
                    ' Text detail columns are set to an empty string, not NULL. The groups J1001
                    ' through J1004 and J1040 take '', and the groups from J1041 on take 0. Each
                    ' literal has to suit its column's type, so moving a column from one list to
                    ' the other changes what is stored.
                    sqlu = sqlu + ",J100101 =  " + "''"
                    sqlu = sqlu + ",J100102 =  " + "''"
                    sqlu = sqlu + ",J100103 =  " + "''"
                    sqlu = sqlu + ",J100104 =  " + "''"
                    sqlu = sqlu + ",J100105 =  " + "''"
                    sqlu = sqlu + ",J100106 =  " + "''"
                    sqlu = sqlu + ",J100107 =  " + "''"
                    sqlu = sqlu + ",J100108 =  " + "''"
                    sqlu = sqlu + ",J100109 =  " + "''"
                    sqlu = sqlu + ",J100201 =  " + "''"
                    sqlu = sqlu + ",J100202 =  " + "''"
                    sqlu = sqlu + ",J100203 =  " + "''"
                    sqlu = sqlu + ",J100204 =  " + "''"
                    sqlu = sqlu + ",J100205 =  " + "''"
                    sqlu = sqlu + ",J100206 =  " + "''"
                    sqlu = sqlu + ",J100207 =  " + "''"
                    sqlu = sqlu + ",J100208 =  " + "''"
                    sqlu = sqlu + ",J100209 =  " + "''"
                    sqlu = sqlu + ",J100301 =  " + "''"
                    sqlu = sqlu + ",J100302 =  " + "''"
                    sqlu = sqlu + ",J100303 =  " + "''"
                    sqlu = sqlu + ",J100304 =  " + "''"
                    sqlu = sqlu + ",J100305 =  " + "''"
                    sqlu = sqlu + ",J100306 =  " + "''"
                    sqlu = sqlu + ",J100307 =  " + "''"
                    sqlu = sqlu + ",J100308 =  " + "''"
                    sqlu = sqlu + ",J100309 =  " + "''"
                    sqlu = sqlu + ",J100401 =  " + "''"
                    sqlu = sqlu + ",J100402 =  " + "''"
                    sqlu = sqlu + ",J100403 =  " + "''"
                    sqlu = sqlu + ",J100404 =  " + "''"
                    sqlu = sqlu + ",J100405 =  " + "''"
                    sqlu = sqlu + ",J100406 =  " + "''"
                    sqlu = sqlu + ",J100407 =  " + "''"
                    sqlu = sqlu + ",J100408 =  " + "''"
                    sqlu = sqlu + ",J100409 =  " + "''"
                    ' J1040 is the last text group in the J10 section. The numbering jumps from
                    ' J1004 to J1040, so the order here follows the SELECT list rather than a
                    ' continuous run of numbers.
                    sqlu = sqlu + ",J104001 =  " + "''"
                    sqlu = sqlu + ",J104002 =  " + "''"
                    sqlu = sqlu + ",J104003 =  " + "''"
                    sqlu = sqlu + ",J104004 =  " + "''"
                    sqlu = sqlu + ",J104005 =  " + "''"
                    sqlu = sqlu + ",J104006 =  " + "''"
                    sqlu = sqlu + ",J104007 =  " + "''"
                    sqlu = sqlu + ",J104008 =  " + "''"
                    sqlu = sqlu + ",J104009 =  " + "''"
                    ' From here through J164509 the columns are numeric and are set to 0.
                    sqlu = sqlu + ",J104101 =  " & 0
                    sqlu = sqlu + ",J104102 =  " & 0
                    sqlu = sqlu + ",J104103 =  " & 0
                    sqlu = sqlu + ",J104104 =  " & 0
                    sqlu = sqlu + ",J104105 =  " & 0
                    sqlu = sqlu + ",J104106 =  " & 0
                    sqlu = sqlu + ",J104107 =  " & 0
                    sqlu = sqlu + ",J104108 =  " & 0
                    sqlu = sqlu + ",J104109 =  " & 0
                    ' The numeric groups keep the same order as in the SELECT list: J1041, J1044,
                    ' J1045, J1341, J1345, J1641 and J1645, nine columns each.
                    sqlu = sqlu + ",J104401 =  " & 0
                    sqlu = sqlu + ",J104402 =  " & 0
                    sqlu = sqlu + ",J104403 =  " & 0
                    sqlu = sqlu + ",J104404 =  " & 0
                    sqlu = sqlu + ",J104405 =  " & 0
                    sqlu = sqlu + ",J104406 =  " & 0
                    sqlu = sqlu + ",J104407 =  " & 0
                    sqlu = sqlu + ",J104408 =  " & 0
                    sqlu = sqlu + ",J104409 =  " & 0
                    sqlu = sqlu + ",J104501 =  " & 0
                    sqlu = sqlu + ",J104502 =  " & 0
                    sqlu = sqlu + ",J104503 =  " & 0
                    sqlu = sqlu + ",J104504 =  " & 0
                    sqlu = sqlu + ",J104505 =  " & 0
                    sqlu = sqlu + ",J104506 =  " & 0
                    sqlu = sqlu + ",J104507 =  " & 0
                    sqlu = sqlu + ",J104508 =  " & 0
                    sqlu = sqlu + ",J104509 =  " & 0
                    ' Groups J1341 and J1345 add 18 more numeric columns. Like every other detail
                    ' value, they receive the literal 0 regardless of what was read from the row.
                    sqlu = sqlu + ",J134101 =  " & 0
                    sqlu = sqlu + ",J134102 =  " & 0
                    sqlu = sqlu + ",J134103 =  " & 0
                    sqlu = sqlu + ",J134104 =  " & 0
                    sqlu = sqlu + ",J134105 =  " & 0
                    sqlu = sqlu + ",J134106 =  " & 0
                    sqlu = sqlu + ",J134107 =  " & 0
                    sqlu = sqlu + ",J134108 =  " & 0
                    sqlu = sqlu + ",J134109 =  " & 0
                    sqlu = sqlu + ",J134501 =  " & 0
                    sqlu = sqlu + ",J134502 =  " & 0
                    sqlu = sqlu + ",J134503 =  " & 0
                    sqlu = sqlu + ",J134504 =  " & 0
                    sqlu = sqlu + ",J134505 =  " & 0
                    sqlu = sqlu + ",J134506 =  " & 0
                    sqlu = sqlu + ",J134507 =  " & 0
                    sqlu = sqlu + ",J134508 =  " & 0
                    sqlu = sqlu + ",J134509 =  " & 0
                    sqlu = sqlu + ",J164101 =  " & 0
                    sqlu = sqlu + ",J164102 =  " & 0
                    sqlu = sqlu + ",J164103 =  " & 0
                    sqlu = sqlu + ",J164104 =  " & 0
                    sqlu = sqlu + ",J164105 =  " & 0
                    sqlu = sqlu + ",J164106 =  " & 0
                    sqlu = sqlu + ",J164107 =  " & 0
                    sqlu = sqlu + ",J164108 =  " & 0
                    sqlu = sqlu + ",J164109 =  " & 0
                    sqlu = sqlu + ",J164501 =  " & 0
                    sqlu = sqlu + ",J164502 =  " & 0
                    sqlu = sqlu + ",J164503 =  " & 0
                    sqlu = sqlu + ",J164504 =  " & 0
                    sqlu = sqlu + ",J164505 =  " & 0
                    sqlu = sqlu + ",J164506 =  " & 0
                    sqlu = sqlu + ",J164507 =  " & 0
                    sqlu = sqlu + ",J164508 =  " & 0
                    ' J164509 closes the J10 section. That section holds 45 text columns in five
                    ' groups set to '' and 63 numeric columns in seven groups set to 0, which adds
                    ' up to 108.
                    sqlu = sqlu + ",J164509 =  " & 0
                    ' Section J20 follows the same layout as J10. Groups J2001 through J2004 and
                    ' J2040 are cleared to '', and the groups from J2041 on are set to 0.
                    sqlu = sqlu + ",J200101 =  " + "''"
                    sqlu = sqlu + ",J200102 =  " + "''"
                    sqlu = sqlu + ",J200103 =  " + "''"
                    sqlu = sqlu + ",J200104 =  " + "''"
                    sqlu = sqlu + ",J200105 =  " + "''"
                    sqlu = sqlu + ",J200106 =  " + "''"
                    sqlu = sqlu + ",J200107 =  " + "''"
                    sqlu = sqlu + ",J200108 =  " + "''"
                    sqlu = sqlu + ",J200109 =  " + "''"
                    sqlu = sqlu + ",J200201 =  " + "''"
                    sqlu = sqlu + ",J200202 =  " + "''"
                    sqlu = sqlu + ",J200203 =  " + "''"
                    sqlu = sqlu + ",J200204 =  " + "''"
                    sqlu = sqlu + ",J200205 =  " + "''"
                    sqlu = sqlu + ",J200206 =  " + "''"
                    sqlu = sqlu + ",J200207 =  " + "''"
                    sqlu = sqlu + ",J200208 =  " + "''"
                    sqlu = sqlu + ",J200209 =  " + "''"
                    sqlu = sqlu + ",J200301 =  " + "''"
                    sqlu = sqlu + ",J200302 =  " + "''"
                    sqlu = sqlu + ",J200303 =  " + "''"
                    sqlu = sqlu + ",J200304 =  " + "''"
                    sqlu = sqlu + ",J200305 =  " + "''"
                    sqlu = sqlu + ",J200306 =  " + "''"
                    sqlu = sqlu + ",J200307 =  " + "''"
                    sqlu = sqlu + ",J200308 =  " + "''"
                    sqlu = sqlu + ",J200309 =  " + "''"
                    sqlu = sqlu + ",J200401 =  " + "''"
                    sqlu = sqlu + ",J200402 =  " + "''"
                    sqlu = sqlu + ",J200403 =  " + "''"
                    sqlu = sqlu + ",J200404 =  " + "''"
                    sqlu = sqlu + ",J200405 =  " + "''"
                    sqlu = sqlu + ",J200406 =  " + "''"
                    sqlu = sqlu + ",J200407 =  " + "''"
                    sqlu = sqlu + ",J200408 =  " + "''"
                    sqlu = sqlu + ",J200409 =  " + "''"
                    ' J2040 is the last text group of the J20 section, matching J1040, so the J20
                    ' section also has 45 text columns cleared to ''.
                    sqlu = sqlu + ",J204001 =  " + "''"
                    sqlu = sqlu + ",J204002 =  " + "''"
                    sqlu = sqlu + ",J204003 =  " + "''"
                    sqlu = sqlu + ",J204004 =  " + "''"
                    sqlu = sqlu + ",J204005 =  " + "''"
                    sqlu = sqlu + ",J204006 =  " + "''"
                    sqlu = sqlu + ",J204007 =  " + "''"
                    sqlu = sqlu + ",J204008 =  " + "''"
                    sqlu = sqlu + ",J204009 =  " + "''"
                    ' From J204101 through J264509, 63 numeric columns are set to 0, the same
                    ' count as in the J10 section.
                    sqlu = sqlu + ",J204101 =  " & 0
                    sqlu = sqlu + ",J204102 =  " & 0
                    sqlu = sqlu + ",J204103 =  " & 0
                    sqlu = sqlu + ",J204104 =  " & 0
                    sqlu = sqlu + ",J204105 =  " & 0
                    sqlu = sqlu + ",J204106 =  " & 0
                    sqlu = sqlu + ",J204107 =  " & 0
                    sqlu = sqlu + ",J204108 =  " & 0
                    sqlu = sqlu + ",J204109 =  " & 0
                    sqlu = sqlu + ",J204401 =  " & 0
                    sqlu = sqlu + ",J204402 =  " & 0
                    sqlu = sqlu + ",J204403 =  " & 0
                    sqlu = sqlu + ",J204404 =  " & 0
                    sqlu = sqlu + ",J204405 =  " & 0
                    sqlu = sqlu + ",J204406 =  " & 0
                    sqlu = sqlu + ",J204407 =  " & 0
                    sqlu = sqlu + ",J204408 =  " & 0
                    sqlu = sqlu + ",J204409 =  " & 0
                    sqlu = sqlu + ",J204501 =  " & 0
                    sqlu = sqlu + ",J204502 =  " & 0
                    sqlu = sqlu + ",J204503 =  " & 0
                    sqlu = sqlu + ",J204504 =  " & 0
                    sqlu = sqlu + ",J204505 =  " & 0
                    sqlu = sqlu + ",J204506 =  " & 0
                    sqlu = sqlu + ",J204507 =  " & 0
                    sqlu = sqlu + ",J204508 =  " & 0
                    sqlu = sqlu + ",J204509 =  " & 0
                    ' Groups J2341 and J2345 pair with J1341 and J1345. Adding or removing a group
                    ' in one section without the other breaks the one-to-one layout between the
                    ' two sections.
                    sqlu = sqlu + ",J234101 =  " & 0
                    sqlu = sqlu + ",J234102 =  " & 0
                    sqlu = sqlu + ",J234103 =  " & 0
                    sqlu = sqlu + ",J234104 =  " & 0
                    sqlu = sqlu + ",J234105 =  " & 0
                    sqlu = sqlu + ",J234106 =  " & 0
                    sqlu = sqlu + ",J234107 =  " & 0
                    sqlu = sqlu + ",J234108 =  " & 0
                    sqlu = sqlu + ",J234109 =  " & 0
                    sqlu = sqlu + ",J234501 =  " & 0
                    sqlu = sqlu + ",J234502 =  " & 0
                    sqlu = sqlu + ",J234503 =  " & 0
                    sqlu = sqlu + ",J234504 =  " & 0
                    sqlu = sqlu + ",J234505 =  " & 0
                    sqlu = sqlu + ",J234506 =  " & 0
                    sqlu = sqlu + ",J234507 =  " & 0
                    sqlu = sqlu + ",J234508 =  " & 0
                    sqlu = sqlu + ",J234509 =  " & 0
                    sqlu = sqlu + ",J264101 =  " & 0
                    sqlu = sqlu + ",J264102 =  " & 0
                    sqlu = sqlu + ",J264103 =  " & 0
                    sqlu = sqlu + ",J264104 =  " & 0
                    sqlu = sqlu + ",J264105 =  " & 0
                    sqlu = sqlu + ",J264106 =  " & 0
                    sqlu = sqlu + ",J264107 =  " & 0
                    sqlu = sqlu + ",J264108 =  " & 0
                    sqlu = sqlu + ",J264109 =  " & 0
                    sqlu = sqlu + ",J264501 =  " & 0
                    sqlu = sqlu + ",J264502 =  " & 0
                    sqlu = sqlu + ",J264503 =  " & 0
                    sqlu = sqlu + ",J264504 =  " & 0
                    sqlu = sqlu + ",J264505 =  " & 0
                    sqlu = sqlu + ",J264506 =  " & 0
                    sqlu = sqlu + ",J264507 =  " & 0
                    sqlu = sqlu + ",J264508 =  " & 0
                    ' J264509 is the last SET item and has no comma after it, because the where
                    ' clause appended next starts with its own leading space.
                    sqlu = sqlu + ",J264509 =  " & 0
                    ' Each row is targeted by PKSEQ alone, so exactly the row just read is
                    ' updated; the filters above are not repeated here.
                    sqlu = sqlu + (" where PKSEQ = " & dr.Item("tb1_PKSEQ") & ";")

                    ' Rows are updated one at a time, and nothing here rolls back earlier updates.
                    ' If a later update fails, the rows already cleared stay cleared and the
                    ' exception below reports the failure.
                    _database.ExecuteSql(sqlu)
                Loop
            End If
            ' blnReturn becomes True only after every selected row has been updated.
            blnReturn = True
        Catch ex As Exception
            ' The message is prefixed with the method name, and the original exception is kept as
            ' the inner exception. Because every failure throws, this function never returns
            ' False.
            Throw New Exception("J060111更CL1 " + ex.Message, ex)
        Finally
            ' dr is still Nothing when ExecuteSql2 itself throws, hence the check. Otherwise the
            ' reader is disposed on both success and failure.
            If dr IsNot Nothing Then
                ' The reader stays open for the whole loop and is disposed only here, after the
                ' last UPDATE has run or after the first one that failed.
                dr.Dispose()
            End If
        End Try
        ' Only the normal path reaches this line, after the loop has processed every selected row,
        ' or none at all if the SELECT matched nothing.
        Return blnReturn
    End Function

End Class
