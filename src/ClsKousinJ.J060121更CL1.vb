' Resets a block of values in table JISY07011 for one fiscal year and prefecture. A SELECT first
' picks the rows with DIV 05 and an HCD from 300 to 887. Depending on gikbn1, it takes either the
' class's current insurer or every insurer that the 保険者マスタ table flags with SEL = 1. Each selected
' row is then rewritten by its PKSEQ: the UPDATE keeps the key fields and resets the J10 and J20
' column families, with text columns set to empty strings and numeric columns set to zero. The
' query reads the class members FiscalYear, PrefectureNumber and InsurerNumber, so they must hold
' the target values before the call. All SQL runs through the shared _database object.
Imports System.Data.Odbc

Partial Public Class ClsKousinJ

#Region "J"
    ''' <summary>
    ''' gikbn1 chooses the scope. 0 limits the work to InsurerNumber, and 1 widens it to every
    ''' insurer of the prefecture whose master entry has SEL = 1. Any other value makes both
    ''' branches of the filter false, so no row is selected, nothing is updated, and True is still
    ''' returned.
    ''' </summary>
    Public Function J060121更CL1(ByVal gikbn1 As Integer) As Boolean
        ' Declared before the Try so that the Finally block can reach it. It stays Nothing if
        ' ExecuteSql2 throws before returning a reader.
        Dim RS05 As OdbcDataReader = Nothing
        ' Becomes True only after the loop ends. Because the Catch always rethrows, callers see
        ' either True or an exception.
        Dim RtnSagaku As Boolean = False

        ' Every column gets a tb1_ alias, and the loop reads values back by these aliases.
        ' Renaming a column here therefore also means changing the matching RS05("tb1_...") lookup
        ' below.
        Dim strSQL As String = "select "
        strSQL += " tb1.PKSEQ as tb1_PKSEQ"
        strSQL += ",tb1.NENDO as tb1_NENDO"
        strSQL += ",tb1.TUKI as tb1_TUKI"
        strSQL += ",tb1.TCD as tb1_TCD"
        strSQL += ",tb1.HCD as tb1_HCD"
        strSQL += ",tb1.DIV as tb1_DIV"
        strSQL += ",tb1.CHKKEY as tb1_CHKKEY"
        ' The J columns are built as J plus a four-digit group code plus a suffix from 01 to 09,
        ' which gives nine columns per group. The list covers 24 groups (216 columns), and the
        ' UPDATE resets them in the same order.
        strSQL += ",tb1.J100101 as tb1_J100101"
        strSQL += ",tb1.J100102 as tb1_J100102"
        strSQL += ",tb1.J100103 as tb1_J100103"
        strSQL += ",tb1.J100104 as tb1_J100104"
        strSQL += ",tb1.J100105 as tb1_J100105"
        strSQL += ",tb1.J100106 as tb1_J100106"
        strSQL += ",tb1.J100107 as tb1_J100107"
        strSQL += ",tb1.J100108 as tb1_J100108"
        strSQL += ",tb1.J100109 as tb1_J100109"
        strSQL += ",tb1.J100201 as tb1_J100201"
        strSQL += ",tb1.J100202 as tb1_J100202"
        strSQL += ",tb1.J100203 as tb1_J100203"
        strSQL += ",tb1.J100204 as tb1_J100204"
        strSQL += ",tb1.J100205 as tb1_J100205"
        strSQL += ",tb1.J100206 as tb1_J100206"
        strSQL += ",tb1.J100207 as tb1_J100207"
        strSQL += ",tb1.J100208 as tb1_J100208"
        strSQL += ",tb1.J100209 as tb1_J100209"
        strSQL += ",tb1.J100301 as tb1_J100301"
        strSQL += ",tb1.J100302 as tb1_J100302"
        strSQL += ",tb1.J100303 as tb1_J100303"
        strSQL += ",tb1.J100304 as tb1_J100304"
        strSQL += ",tb1.J100305 as tb1_J100305"
        strSQL += ",tb1.J100306 as tb1_J100306"
        strSQL += ",tb1.J100307 as tb1_J100307"
        strSQL += ",tb1.J100308 as tb1_J100308"
        strSQL += ",tb1.J100309 as tb1_J100309"
        strSQL += ",tb1.J100401 as tb1_J100401"
        strSQL += ",tb1.J100402 as tb1_J100402"
        strSQL += ",tb1.J100403 as tb1_J100403"
        strSQL += ",tb1.J100404 as tb1_J100404"
        strSQL += ",tb1.J100405 as tb1_J100405"
        strSQL += ",tb1.J100406 as tb1_J100406"
        strSQL += ",tb1.J100407 as tb1_J100407"
        strSQL += ",tb1.J100408 as tb1_J100408"
        strSQL += ",tb1.J100409 as tb1_J100409"
        ' Group 1040 is the last text group of the J10 family. From 1041 onward the UPDATE treats
        ' the columns as numeric.
        strSQL += ",tb1.J104001 as tb1_J104001"
        strSQL += ",tb1.J104002 as tb1_J104002"
        strSQL += ",tb1.J104003 as tb1_J104003"
        strSQL += ",tb1.J104004 as tb1_J104004"
        strSQL += ",tb1.J104005 as tb1_J104005"
        strSQL += ",tb1.J104006 as tb1_J104006"
        strSQL += ",tb1.J104007 as tb1_J104007"
        strSQL += ",tb1.J104008 as tb1_J104008"
        strSQL += ",tb1.J104009 as tb1_J104009"
        strSQL += ",tb1.J104101 as tb1_J104101"
        strSQL += ",tb1.J104102 as tb1_J104102"
        strSQL += ",tb1.J104103 as tb1_J104103"
        strSQL += ",tb1.J104104 as tb1_J104104"
        strSQL += ",tb1.J104105 as tb1_J104105"
        strSQL += ",tb1.J104106 as tb1_J104106"
        strSQL += ",tb1.J104107 as tb1_J104107"
        strSQL += ",tb1.J104108 as tb1_J104108"
        strSQL += ",tb1.J104109 as tb1_J104109"
        strSQL += ",tb1.J104401 as tb1_J104401"
        strSQL += ",tb1.J104402 as tb1_J104402"
        strSQL += ",tb1.J104403 as tb1_J104403"
        strSQL += ",tb1.J104404 as tb1_J104404"
        strSQL += ",tb1.J104405 as tb1_J104405"
        strSQL += ",tb1.J104406 as tb1_J104406"
        strSQL += ",tb1.J104407 as tb1_J104407"
        strSQL += ",tb1.J104408 as tb1_J104408"
        strSQL += ",tb1.J104409 as tb1_J104409"
        strSQL += ",tb1.J104501 as tb1_J104501"
        strSQL += ",tb1.J104502 as tb1_J104502"
        strSQL += ",tb1.J104503 as tb1_J104503"
        strSQL += ",tb1.J104504 as tb1_J104504"
        strSQL += ",tb1.J104505 as tb1_J104505"
        strSQL += ",tb1.J104506 as tb1_J104506"
        strSQL += ",tb1.J104507 as tb1_J104507"
        strSQL += ",tb1.J104508 as tb1_J104508"
        strSQL += ",tb1.J104509 as tb1_J104509"
        strSQL += ",tb1.J134101 as tb1_J134101"
        strSQL += ",tb1.J134102 as tb1_J134102"
        strSQL += ",tb1.J134103 as tb1_J134103"
        strSQL += ",tb1.J134104 as tb1_J134104"
        strSQL += ",tb1.J134105 as tb1_J134105"
        strSQL += ",tb1.J134106 as tb1_J134106"
        strSQL += ",tb1.J134107 as tb1_J134107"
        strSQL += ",tb1.J134108 as tb1_J134108"
        strSQL += ",tb1.J134109 as tb1_J134109"
        strSQL += ",tb1.J134501 as tb1_J134501"
        strSQL += ",tb1.J134502 as tb1_J134502"
        strSQL += ",tb1.J134503 as tb1_J134503"
        strSQL += ",tb1.J134504 as tb1_J134504"
        strSQL += ",tb1.J134505 as tb1_J134505"
        strSQL += ",tb1.J134506 as tb1_J134506"
        strSQL += ",tb1.J134507 as tb1_J134507"
        strSQL += ",tb1.J134508 as tb1_J134508"
        strSQL += ",tb1.J134509 as tb1_J134509"
        strSQL += ",tb1.J164101 as tb1_J164101"
        strSQL += ",tb1.J164102 as tb1_J164102"
        strSQL += ",tb1.J164103 as tb1_J164103"
        strSQL += ",tb1.J164104 as tb1_J164104"
        strSQL += ",tb1.J164105 as tb1_J164105"
        strSQL += ",tb1.J164106 as tb1_J164106"
        strSQL += ",tb1.J164107 as tb1_J164107"
        strSQL += ",tb1.J164108 as tb1_J164108"
        strSQL += ",tb1.J164109 as tb1_J164109"
        strSQL += ",tb1.J164501 as tb1_J164501"
        strSQL += ",tb1.J164502 as tb1_J164502"
        strSQL += ",tb1.J164503 as tb1_J164503"
        strSQL += ",tb1.J164504 as tb1_J164504"
        strSQL += ",tb1.J164505 as tb1_J164505"
        strSQL += ",tb1.J164506 as tb1_J164506"
        strSQL += ",tb1.J164507 as tb1_J164507"
        strSQL += ",tb1.J164508 as tb1_J164508"
        strSQL += ",tb1.J164509 as tb1_J164509"
        ' The J20 family repeats the J10 layout with the leading 1 of each group code raised to 2.
        ' For example, J100101 pairs with J200101 and J164509 with J264509.
        strSQL += ",tb1.J200101 as tb1_J200101"
        strSQL += ",tb1.J200102 as tb1_J200102"
        strSQL += ",tb1.J200103 as tb1_J200103"
        strSQL += ",tb1.J200104 as tb1_J200104"
        strSQL += ",tb1.J200105 as tb1_J200105"
        strSQL += ",tb1.J200106 as tb1_J200106"
        strSQL += ",tb1.J200107 as tb1_J200107"
        strSQL += ",tb1.J200108 as tb1_J200108"
        strSQL += ",tb1.J200109 as tb1_J200109"
        strSQL += ",tb1.J200201 as tb1_J200201"
        strSQL += ",tb1.J200202 as tb1_J200202"
        strSQL += ",tb1.J200203 as tb1_J200203"
        strSQL += ",tb1.J200204 as tb1_J200204"
        strSQL += ",tb1.J200205 as tb1_J200205"
        strSQL += ",tb1.J200206 as tb1_J200206"
        strSQL += ",tb1.J200207 as tb1_J200207"
        strSQL += ",tb1.J200208 as tb1_J200208"
        strSQL += ",tb1.J200209 as tb1_J200209"
        strSQL += ",tb1.J200301 as tb1_J200301"
        strSQL += ",tb1.J200302 as tb1_J200302"
        strSQL += ",tb1.J200303 as tb1_J200303"
        strSQL += ",tb1.J200304 as tb1_J200304"
        strSQL += ",tb1.J200305 as tb1_J200305"
        strSQL += ",tb1.J200306 as tb1_J200306"
        strSQL += ",tb1.J200307 as tb1_J200307"
        strSQL += ",tb1.J200308 as tb1_J200308"
        strSQL += ",tb1.J200309 as tb1_J200309"
        strSQL += ",tb1.J200401 as tb1_J200401"
        strSQL += ",tb1.J200402 as tb1_J200402"
        strSQL += ",tb1.J200403 as tb1_J200403"
        strSQL += ",tb1.J200404 as tb1_J200404"
        strSQL += ",tb1.J200405 as tb1_J200405"
        strSQL += ",tb1.J200406 as tb1_J200406"
        strSQL += ",tb1.J200407 as tb1_J200407"
        strSQL += ",tb1.J200408 as tb1_J200408"
        strSQL += ",tb1.J200409 as tb1_J200409"
        strSQL += ",tb1.J204001 as tb1_J204001"
        strSQL += ",tb1.J204002 as tb1_J204002"
        strSQL += ",tb1.J204003 as tb1_J204003"
        strSQL += ",tb1.J204004 as tb1_J204004"
        strSQL += ",tb1.J204005 as tb1_J204005"
        strSQL += ",tb1.J204006 as tb1_J204006"
        strSQL += ",tb1.J204007 as tb1_J204007"
        strSQL += ",tb1.J204008 as tb1_J204008"
        strSQL += ",tb1.J204009 as tb1_J204009"
        strSQL += ",tb1.J204101 as tb1_J204101"
        strSQL += ",tb1.J204102 as tb1_J204102"
        strSQL += ",tb1.J204103 as tb1_J204103"
        strSQL += ",tb1.J204104 as tb1_J204104"
        strSQL += ",tb1.J204105 as tb1_J204105"
        strSQL += ",tb1.J204106 as tb1_J204106"
        strSQL += ",tb1.J204107 as tb1_J204107"
        strSQL += ",tb1.J204108 as tb1_J204108"
        strSQL += ",tb1.J204109 as tb1_J204109"
        strSQL += ",tb1.J204401 as tb1_J204401"
        strSQL += ",tb1.J204402 as tb1_J204402"
        strSQL += ",tb1.J204403 as tb1_J204403"
        strSQL += ",tb1.J204404 as tb1_J204404"
        strSQL += ",tb1.J204405 as tb1_J204405"
        strSQL += ",tb1.J204406 as tb1_J204406"
        strSQL += ",tb1.J204407 as tb1_J204407"
        strSQL += ",tb1.J204408 as tb1_J204408"
        strSQL += ",tb1.J204409 as tb1_J204409"
        strSQL += ",tb1.J204501 as tb1_J204501"
        strSQL += ",tb1.J204502 as tb1_J204502"
        strSQL += ",tb1.J204503 as tb1_J204503"
        strSQL += ",tb1.J204504 as tb1_J204504"
        strSQL += ",tb1.J204505 as tb1_J204505"
        strSQL += ",tb1.J204506 as tb1_J204506"
        strSQL += ",tb1.J204507 as tb1_J204507"
        strSQL += ",tb1.J204508 as tb1_J204508"
        strSQL += ",tb1.J204509 as tb1_J204509"
        strSQL += ",tb1.J234101 as tb1_J234101"
        strSQL += ",tb1.J234102 as tb1_J234102"
        strSQL += ",tb1.J234103 as tb1_J234103"
        strSQL += ",tb1.J234104 as tb1_J234104"
        strSQL += ",tb1.J234105 as tb1_J234105"
        strSQL += ",tb1.J234106 as tb1_J234106"
        strSQL += ",tb1.J234107 as tb1_J234107"
        strSQL += ",tb1.J234108 as tb1_J234108"
        strSQL += ",tb1.J234109 as tb1_J234109"
        strSQL += ",tb1.J234501 as tb1_J234501"
        strSQL += ",tb1.J234502 as tb1_J234502"
        strSQL += ",tb1.J234503 as tb1_J234503"
        strSQL += ",tb1.J234504 as tb1_J234504"
        strSQL += ",tb1.J234505 as tb1_J234505"
        strSQL += ",tb1.J234506 as tb1_J234506"
        strSQL += ",tb1.J234507 as tb1_J234507"
        strSQL += ",tb1.J234508 as tb1_J234508"
        strSQL += ",tb1.J234509 as tb1_J234509"
        strSQL += ",tb1.J264101 as tb1_J264101"
        strSQL += ",tb1.J264102 as tb1_J264102"
        strSQL += ",tb1.J264103 as tb1_J264103"
        strSQL += ",tb1.J264104 as tb1_J264104"
        strSQL += ",tb1.J264105 as tb1_J264105"
        strSQL += ",tb1.J264106 as tb1_J264106"
        strSQL += ",tb1.J264107 as tb1_J264107"
        strSQL += ",tb1.J264108 as tb1_J264108"
        strSQL += ",tb1.J264109 as tb1_J264109"
        strSQL += ",tb1.J264501 as tb1_J264501"
        strSQL += ",tb1.J264502 as tb1_J264502"
        strSQL += ",tb1.J264503 as tb1_J264503"
        strSQL += ",tb1.J264504 as tb1_J264504"
        strSQL += ",tb1.J264505 as tb1_J264505"
        strSQL += ",tb1.J264506 as tb1_J264506"
        strSQL += ",tb1.J264507 as tb1_J264507"
        strSQL += ",tb1.J264508 as tb1_J264508"
        strSQL += ",tb1.J264509 as tb1_J264509"

        ' The alias tb1 is also what the correlated subquery in the filter uses to match master
        ' rows to each candidate row.
        strSQL += " from JISY07011 as tb1"
        ' FiscalYear goes in as a quoted string, while PrefectureNumber, InsurerNumber and gikbn1
        ' go in as bare numbers. Because gikbn1 becomes a literal, each branch turns into a
        ' constant test. With gikbn1 = 0 and InsurerNumber = 350, the text reads (tb1.HCD = 350
        ' and 0 = 0) or (... and 0= 1), so only insurer 350 qualifies. With gikbn1 = 1, the lookup
        ' in 保険者マスタ decides row by row. A missing master entry yields NULL, which never equals 1,
        ' so that row is skipped.
        strSQL += "  where tb1.NENDO =  '" & FiscalYear & "' " & _
            " and  tb1.TCD =  " & PrefectureNumber.ToString & " " & _
            " and " & _
            " (" & _
            "(tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0)" & _
            " or" & _
            " ( (select SEL from 保険者マスタ" & _
            " where " & _
            " TCD = tb1.TCD " & _
            " and " & _
            " HCD = tb1.HCD)" & _
            "  = 1  and   " & gikbn1.ToString & "= 1)" & _
            ")" & _
            "  and  tb1.HCD between 300 and 887  " & _
            " and  tb1.DIV = 05 "
        ' The query, the row loop and every UPDATE sit in one Try, so a failure at any stage takes
        ' the same error path.
        Try
            ' ExecuteSql2 returns a data reader. The per-row UPDATEs below are issued through
            ' _database while this reader is still open and being read.
            RS05 = _database.ExecuteSql2(strSQL)

            ' When nothing matches, the loop is skipped and the method still reports success.
            If RS05.HasRows Then
                ' Each pass advances one row, and the loop ends once Read returns False, so every
                ' selected row gets exactly one UPDATE statement.
                Do Until Not RS05.Read

                    '3.レコード取得
                    strSQL = "UPDATE JISY07011 SET "
                    ' NENDO and CHKKEY are written back with the values just read, so the row
                    ' keeps its identity. Single quotes are doubled so that a value such as O'X
                    ' becomes the literal 'O''X' and the statement stays well formed. TUKI is not
                    ' in the SET list and keeps its stored value.
                    strSQL += " NENDO =  '" & Convert.ToString(RS05("tb1_NENDO")).Replace("'", "''") & "'"
                    ' TCD, HCD and DIV are appended without quotes, so they go in as numeric
                    ' literals in the form the reader's value converts to text. They are rewritten
                    ' with their own values.
                    strSQL += ",TCD =  " & RS05("tb1_TCD")
                    strSQL += ",HCD =  " & RS05("tb1_HCD")
                    strSQL += ",DIV =  " & RS05("tb1_DIV")
                    strSQL += ",CHKKEY =  '" & Convert.ToString(RS05("tb1_CHKKEY")).Replace("'", "''") & "'"
                    ' Groups J1001 to J1004 plus J1040 are cleared to empty strings, which is 5
                    ' groups of 9, or 45 columns.
                    strSQL += ",J100101 =  ''"
                    strSQL += ",J100102 =  ''"
                    strSQL += ",J100103 =  ''"
                    strSQL += ",J100104 =  ''"
                    strSQL += ",J100105 =  ''"
                    strSQL += ",J100106 =  ''"
                    strSQL += ",J100107 =  ''"
                    strSQL += ",J100108 =  ''"
                    strSQL += ",J100109 =  ''"
                    strSQL += ",J100201 =  ''"
                    strSQL += ",J100202 =  ''"
                    strSQL += ",J100203 =  ''"
                    strSQL += ",J100204 =  ''"
                    strSQL += ",J100205 =  ''"
                    strSQL += ",J100206 =  ''"
                    strSQL += ",J100207 =  ''"
                    strSQL += ",J100208 =  ''"
                    strSQL += ",J100209 =  ''"
                    strSQL += ",J100301 =  ''"
                    strSQL += ",J100302 =  ''"
                    strSQL += ",J100303 =  ''"
                    strSQL += ",J100304 =  ''"
                    strSQL += ",J100305 =  ''"
                    strSQL += ",J100306 =  ''"
                    strSQL += ",J100307 =  ''"
                    strSQL += ",J100308 =  ''"
                    strSQL += ",J100309 =  ''"
                    strSQL += ",J100401 =  ''"
                    strSQL += ",J100402 =  ''"
                    strSQL += ",J100403 =  ''"
                    strSQL += ",J100404 =  ''"
                    strSQL += ",J100405 =  ''"
                    strSQL += ",J100406 =  ''"
                    strSQL += ",J100407 =  ''"
                    strSQL += ",J100408 =  ''"
                    strSQL += ",J100409 =  ''"
                    strSQL += ",J104001 =  ''"
                    strSQL += ",J104002 =  ''"
                    strSQL += ",J104003 =  ''"
                    strSQL += ",J104004 =  ''"
                    strSQL += ",J104005 =  ''"
                    strSQL += ",J104006 =  ''"
                    strSQL += ",J104007 =  ''"
                    strSQL += ",J104008 =  ''"
                    strSQL += ",J104009 =  ''"
                    ' Groups J1041, J1044, J1045, J1341, J1345, J1641 and J1645 are numeric and
                    ' are reset to zero, which is 7 groups of 9, or 63 columns. The & 0 simply
                    ' appends the digit, giving text such as ",J104101 =  0".
                    strSQL += ",J104101 =  " & 0
                    strSQL += ",J104102 =  " & 0
                    strSQL += ",J104103 =  " & 0
                    strSQL += ",J104104 =  " & 0
                    strSQL += ",J104105 =  " & 0
                    strSQL += ",J104106 =  " & 0
                    strSQL += ",J104107 =  " & 0
                    strSQL += ",J104108 =  " & 0
                    strSQL += ",J104109 =  " & 0
                    strSQL += ",J104401 =  " & 0
                    strSQL += ",J104402 =  " & 0
                    strSQL += ",J104403 =  " & 0
                    strSQL += ",J104404 =  " & 0
                    strSQL += ",J104405 =  " & 0
                    strSQL += ",J104406 =  " & 0
                    strSQL += ",J104407 =  " & 0
                    strSQL += ",J104408 =  " & 0
                    strSQL += ",J104409 =  " & 0
                    strSQL += ",J104501 =  " & 0
                    strSQL += ",J104502 =  " & 0
                    strSQL += ",J104503 =  " & 0
                    strSQL += ",J104504 =  " & 0
                    strSQL += ",J104505 =  " & 0
                    strSQL += ",J104506 =  " & 0
                    strSQL += ",J104507 =  " & 0
                    strSQL += ",J104508 =  " & 0
                    strSQL += ",J104509 =  " & 0
                    strSQL += ",J134101 =  " & 0
                    strSQL += ",J134102 =  " & 0
                    strSQL += ",J134103 =  " & 0
                    strSQL += ",J134104 =  " & 0
                    strSQL += ",J134105 =  " & 0
                    strSQL += ",J134106 =  " & 0
                    strSQL += ",J134107 =  " & 0
                    strSQL += ",J134108 =  " & 0
                    strSQL += ",J134109 =  " & 0
                    strSQL += ",J134501 =  " & 0
                    strSQL += ",J134502 =  " & 0
                    strSQL += ",J134503 =  " & 0
                    strSQL += ",J134504 =  " & 0
                    strSQL += ",J134505 =  " & 0
                    strSQL += ",J134506 =  " & 0
                    strSQL += ",J134507 =  " & 0
                    strSQL += ",J134508 =  " & 0
                    strSQL += ",J134509 =  " & 0
                    strSQL += ",J164101 =  " & 0
                    strSQL += ",J164102 =  " & 0
                    strSQL += ",J164103 =  " & 0
                    strSQL += ",J164104 =  " & 0
                    strSQL += ",J164105 =  " & 0
                    strSQL += ",J164106 =  " & 0
                    strSQL += ",J164107 =  " & 0
                    strSQL += ",J164108 =  " & 0
                    strSQL += ",J164109 =  " & 0
                    strSQL += ",J164501 =  " & 0
                    strSQL += ",J164502 =  " & 0
                    strSQL += ",J164503 =  " & 0
                    strSQL += ",J164504 =  " & 0
                    strSQL += ",J164505 =  " & 0
                    strSQL += ",J164506 =  " & 0
                    strSQL += ",J164507 =  " & 0
                    strSQL += ",J164508 =  " & 0
                    strSQL += ",J164509 =  " & 0
                    ' The J20 family is reset the same way as the J10 one. Here, groups J2001 to
                    ' J2004 and J2040 receive empty strings.
                    strSQL += ",J200101 =  ''"
                    strSQL += ",J200102 =  ''"
                    strSQL += ",J200103 =  ''"
                    strSQL += ",J200104 =  ''"
                    strSQL += ",J200105 =  ''"
                    strSQL += ",J200106 =  ''"
                    strSQL += ",J200107 =  ''"
                    strSQL += ",J200108 =  ''"
                    strSQL += ",J200109 =  ''"
                    strSQL += ",J200201 =  ''"
                    strSQL += ",J200202 =  ''"
                    strSQL += ",J200203 =  ''"
                    strSQL += ",J200204 =  ''"
                    strSQL += ",J200205 =  ''"
                    strSQL += ",J200206 =  ''"
                    strSQL += ",J200207 =  ''"
                    strSQL += ",J200208 =  ''"
                    strSQL += ",J200209 =  ''"
                    strSQL += ",J200301 =  ''"
                    strSQL += ",J200302 =  ''"
                    strSQL += ",J200303 =  ''"
                    strSQL += ",J200304 =  ''"
                    strSQL += ",J200305 =  ''"
                    strSQL += ",J200306 =  ''"
                    strSQL += ",J200307 =  ''"
                    strSQL += ",J200308 =  ''"
                    strSQL += ",J200309 =  ''"
                    strSQL += ",J200401 =  ''"
                    strSQL += ",J200402 =  ''"
                    strSQL += ",J200403 =  ''"
                    strSQL += ",J200404 =  ''"
                    strSQL += ",J200405 =  ''"
                    strSQL += ",J200406 =  ''"
                    strSQL += ",J200407 =  ''"
                    strSQL += ",J200408 =  ''"
                    strSQL += ",J200409 =  ''"
                    strSQL += ",J204001 =  ''"
                    strSQL += ",J204002 =  ''"
                    strSQL += ",J204003 =  ''"
                    strSQL += ",J204004 =  ''"
                    strSQL += ",J204005 =  ''"
                    strSQL += ",J204006 =  ''"
                    strSQL += ",J204007 =  ''"
                    strSQL += ",J204008 =  ''"
                    strSQL += ",J204009 =  ''"
                    ' Groups J2041 through J2645 receive 0. After this statement runs, each of the
                    ' 216 selected J columns of the row is either blank or zero.
                    strSQL += ",J204101 =  " & 0
                    strSQL += ",J204102 =  " & 0
                    strSQL += ",J204103 =  " & 0
                    strSQL += ",J204104 =  " & 0
                    strSQL += ",J204105 =  " & 0
                    strSQL += ",J204106 =  " & 0
                    strSQL += ",J204107 =  " & 0
                    strSQL += ",J204108 =  " & 0
                    strSQL += ",J204109 =  " & 0
                    strSQL += ",J204401 =  " & 0
                    strSQL += ",J204402 =  " & 0
                    strSQL += ",J204403 =  " & 0
                    strSQL += ",J204404 =  " & 0
                    strSQL += ",J204405 =  " & 0
                    strSQL += ",J204406 =  " & 0
                    strSQL += ",J204407 =  " & 0
                    strSQL += ",J204408 =  " & 0
                    strSQL += ",J204409 =  " & 0
                    strSQL += ",J204501 =  " & 0
                    strSQL += ",J204502 =  " & 0
                    strSQL += ",J204503 =  " & 0
                    strSQL += ",J204504 =  " & 0
                    strSQL += ",J204505 =  " & 0
                    strSQL += ",J204506 =  " & 0
                    strSQL += ",J204507 =  " & 0
                    strSQL += ",J204508 =  " & 0
                    strSQL += ",J204509 =  " & 0
                    strSQL += ",J234101 =  " & 0
                    strSQL += ",J234102 =  " & 0
                    strSQL += ",J234103 =  " & 0
                    strSQL += ",J234104 =  " & 0
                    strSQL += ",J234105 =  " & 0
                    strSQL += ",J234106 =  " & 0
                    strSQL += ",J234107 =  " & 0
                    strSQL += ",J234108 =  " & 0
                    strSQL += ",J234109 =  " & 0
                    strSQL += ",J234501 =  " & 0
                    strSQL += ",J234502 =  " & 0
                    strSQL += ",J234503 =  " & 0
                    strSQL += ",J234504 =  " & 0
                    strSQL += ",J234505 =  " & 0
                    strSQL += ",J234506 =  " & 0
                    strSQL += ",J234507 =  " & 0
                    strSQL += ",J234508 =  " & 0
                    strSQL += ",J234509 =  " & 0
                    strSQL += ",J264101 =  " & 0
                    strSQL += ",J264102 =  " & 0
                    strSQL += ",J264103 =  " & 0
                    strSQL += ",J264104 =  " & 0
                    strSQL += ",J264105 =  " & 0
                    strSQL += ",J264106 =  " & 0
                    strSQL += ",J264107 =  " & 0
                    strSQL += ",J264108 =  " & 0
                    strSQL += ",J264109 =  " & 0
                    strSQL += ",J264501 =  " & 0
                    strSQL += ",J264502 =  " & 0
                    strSQL += ",J264503 =  " & 0
                    strSQL += ",J264504 =  " & 0
                    strSQL += ",J264505 =  " & 0
                    strSQL += ",J264506 =  " & 0
                    strSQL += ",J264507 =  " & 0
                    strSQL += ",J264508 =  " & 0
                    strSQL += ",J264509 =  " & 0

                    ' PKSEQ comes from the same reader row and limits the UPDATE to that one
                    ' record. It is appended unquoted, so it goes in as a numeric literal.
                    strSQL += " where PKSEQ = " & RS05("tb1_PKSEQ") & ";"

                    ' Each row's UPDATE runs before the next Read. This method starts no
                    ' transaction and issues no rollback, so a failure on a later row leaves
                    ' earlier rows already reset as far as this code is concerned.
                    _database.ExecuteSql(strSQL)
                Loop
            End If

            ' Reached only when the query and every UPDATE completed without an exception.
            RtnSagaku = True
        Catch ex As Exception
            ' Errors from the query, a column lookup or an UPDATE are rethrown with the method
            ' name placed in front of the original message. The original exception is kept as
            ' InnerException so its stack trace survives.
            Throw New Exception("J060121更CL1 " & ex.Message, ex)
        Finally
            ' Runs on both success and failure, so the reader is released even while an exception
            ' is being rethrown. The Nothing check covers the case where ExecuteSql2 itself failed
            ' and no reader was assigned.
            If RS05 IsNot Nothing Then
                RS05.Dispose()
            End If
        End Try
        ' This line can only return True, because every failure leaves the method through the
        ' Throw in the Catch above.
        Return RtnSagaku
    End Function
#End Region
End Class
