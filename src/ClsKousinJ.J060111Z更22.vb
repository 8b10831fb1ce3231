Imports System.Data.Odbc
Partial Public Class ClsKousinJ

    ''' <summary>
    ''' Clears the count and amount fields of every JISY07011 row matching FiscalYear,
    ''' PrefectureNumber and DIV 04. It either returns True or throws, so the False set at the start
    ''' is never returned to a caller.
    ''' </summary>
    Function J060111Z更22(gikbn1 As Integer) As Boolean
        ' Declared before the Try so the Finally block can reach it; only the select call inside
        ' the Try assigns it, and this one reader feeds every UPDATE in the loop.
        Dim rd As OdbcDataReader = Nothing
        ' Holds only the select. Its where clause puts gikbn1 in as a literal: with gikbn1 = 0 the
        ' text reads "0 = 0" and "0= 1", so only the InsurerNumber branch can hold; with 1 only
        ' the SEL branch can; with 2 neither can, and no row is returned.
        Dim strSQL As String
        ' Reset to "UPDATE JISY07011 SET " at the start of each pass, so a statement never carries
        ' text from the previous row.
        Dim S_upd As String

        ' Assigning the function name sets the pending return value without leaving the function.
        ' The True after the loop is the only later assignment, and it is reached only after every
        ' row's UPDATE has run.
        J060111Z更22 = False
        '更新データ取得 
        strSQL = "select "
        ' PKSEQ identifies the row for the later UPDATE, and the key columns are read so they can
        ' be written back unchanged. The J columns selected here are not read from the reader.
        strSQL = strSQL & " tb1.PKSEQ as tb1_PKSEQ"
        ' NENDO is written back later inside single quotes as text, while TCD, HCD and DIV go back
        ' bare, as numbers.
        strSQL = strSQL & ",tb1.NENDO as tb1_NENDO"
        strSQL = strSQL & ",tb1.TUKI as tb1_TUKI"
        strSQL = strSQL & ",tb1.TCD as tb1_TCD"
        strSQL = strSQL & ",tb1.HCD as tb1_HCD"
        strSQL = strSQL & ",tb1.DIV as tb1_DIV"
        ' CHKKEY is read only so it can be written back, with any single quote doubled.
        strSQL = strSQL & ",tb1.CHKKEY as tb1_CHKKEY"
        ' J2001 to J2004 each have nine slots, 01 to 09. J060111Z更23 fills one slot per JISY07WK
        ' row using i = DIV - 9, so work DIV 14 lands in slot 05.
        strSQL = strSQL & ",tb1.J200101 as tb1_J200101"
        strSQL = strSQL & ",tb1.J200102 as tb1_J200102"
        strSQL = strSQL & ",tb1.J200103 as tb1_J200103"
        strSQL = strSQL & ",tb1.J200104 as tb1_J200104"
        strSQL = strSQL & ",tb1.J200105 as tb1_J200105"
        strSQL = strSQL & ",tb1.J200106 as tb1_J200106"
        strSQL = strSQL & ",tb1.J200107 as tb1_J200107"
        strSQL = strSQL & ",tb1.J200108 as tb1_J200108"
        strSQL = strSQL & ",tb1.J200109 as tb1_J200109"
        strSQL = strSQL & ",tb1.J200201 as tb1_J200201"
        strSQL = strSQL & ",tb1.J200202 as tb1_J200202"
        strSQL = strSQL & ",tb1.J200203 as tb1_J200203"
        strSQL = strSQL & ",tb1.J200204 as tb1_J200204"
        strSQL = strSQL & ",tb1.J200205 as tb1_J200205"
        strSQL = strSQL & ",tb1.J200206 as tb1_J200206"
        strSQL = strSQL & ",tb1.J200207 as tb1_J200207"
        strSQL = strSQL & ",tb1.J200208 as tb1_J200208"
        strSQL = strSQL & ",tb1.J200209 as tb1_J200209"
        strSQL = strSQL & ",tb1.J200301 as tb1_J200301"
        strSQL = strSQL & ",tb1.J200302 as tb1_J200302"
        strSQL = strSQL & ",tb1.J200303 as tb1_J200303"
        strSQL = strSQL & ",tb1.J200304 as tb1_J200304"
        strSQL = strSQL & ",tb1.J200305 as tb1_J200305"
        strSQL = strSQL & ",tb1.J200306 as tb1_J200306"
        strSQL = strSQL & ",tb1.J200307 as tb1_J200307"
        strSQL = strSQL & ",tb1.J200308 as tb1_J200308"
        strSQL = strSQL & ",tb1.J200309 as tb1_J200309"
        strSQL = strSQL & ",tb1.J200401 as tb1_J200401"
        strSQL = strSQL & ",tb1.J200402 as tb1_J200402"
        strSQL = strSQL & ",tb1.J200403 as tb1_J200403"
        strSQL = strSQL & ",tb1.J200404 as tb1_J200404"
        strSQL = strSQL & ",tb1.J200405 as tb1_J200405"
        strSQL = strSQL & ",tb1.J200406 as tb1_J200406"
        strSQL = strSQL & ",tb1.J200407 as tb1_J200407"
        strSQL = strSQL & ",tb1.J200408 as tb1_J200408"
        strSQL = strSQL & ",tb1.J200409 as tb1_J200409"
        strSQL = strSQL & ",tb1.J204001 as tb1_J204001"
        strSQL = strSQL & ",tb1.J204002 as tb1_J204002"
        strSQL = strSQL & ",tb1.J204003 as tb1_J204003"
        strSQL = strSQL & ",tb1.J204004 as tb1_J204004"
        strSQL = strSQL & ",tb1.J204005 as tb1_J204005"
        strSQL = strSQL & ",tb1.J204006 as tb1_J204006"
        strSQL = strSQL & ",tb1.J204007 as tb1_J204007"
        strSQL = strSQL & ",tb1.J204008 as tb1_J204008"
        strSQL = strSQL & ",tb1.J204009 as tb1_J204009"
        ' J2041 is the first numeric group. J060111Z更23 puts the work row's J0041 value here and
        ' uses it times the rounded point price for J2045.
        strSQL = strSQL & ",tb1.J204101 as tb1_J204101"
        strSQL = strSQL & ",tb1.J204102 as tb1_J204102"
        strSQL = strSQL & ",tb1.J204103 as tb1_J204103"
        strSQL = strSQL & ",tb1.J204104 as tb1_J204104"
        strSQL = strSQL & ",tb1.J204105 as tb1_J204105"
        strSQL = strSQL & ",tb1.J204106 as tb1_J204106"
        strSQL = strSQL & ",tb1.J204107 as tb1_J204107"
        strSQL = strSQL & ",tb1.J204108 as tb1_J204108"
        strSQL = strSQL & ",tb1.J204109 as tb1_J204109"
        ' J2044 holds the point price itself in J060111Z更23, rounded to four places, rather than a
        ' count or an amount.
        strSQL = strSQL & ",tb1.J204401 as tb1_J204401"
        strSQL = strSQL & ",tb1.J204402 as tb1_J204402"
        strSQL = strSQL & ",tb1.J204403 as tb1_J204403"
        strSQL = strSQL & ",tb1.J204404 as tb1_J204404"
        strSQL = strSQL & ",tb1.J204405 as tb1_J204405"
        strSQL = strSQL & ",tb1.J204406 as tb1_J204406"
        strSQL = strSQL & ",tb1.J204407 as tb1_J204407"
        strSQL = strSQL & ",tb1.J204408 as tb1_J204408"
        strSQL = strSQL & ",tb1.J204409 as tb1_J204409"
        strSQL = strSQL & ",tb1.J204501 as tb1_J204501"
        strSQL = strSQL & ",tb1.J204502 as tb1_J204502"
        strSQL = strSQL & ",tb1.J204503 as tb1_J204503"
        strSQL = strSQL & ",tb1.J204504 as tb1_J204504"
        strSQL = strSQL & ",tb1.J204505 as tb1_J204505"
        strSQL = strSQL & ",tb1.J204506 as tb1_J204506"
        strSQL = strSQL & ",tb1.J204507 as tb1_J204507"
        strSQL = strSQL & ",tb1.J204508 as tb1_J204508"
        strSQL = strSQL & ",tb1.J204509 as tb1_J204509"
        ' J2341 and J2641 take the J0341 count and the J0641 days in J060111Z更23. J2345 and J2645
        ' take each of those values times the rounded point price.
        strSQL = strSQL & ",tb1.J234101 as tb1_J234101"
        strSQL = strSQL & ",tb1.J234102 as tb1_J234102"
        strSQL = strSQL & ",tb1.J234103 as tb1_J234103"
        strSQL = strSQL & ",tb1.J234104 as tb1_J234104"
        strSQL = strSQL & ",tb1.J234105 as tb1_J234105"
        strSQL = strSQL & ",tb1.J234106 as tb1_J234106"
        strSQL = strSQL & ",tb1.J234107 as tb1_J234107"
        strSQL = strSQL & ",tb1.J234108 as tb1_J234108"
        strSQL = strSQL & ",tb1.J234109 as tb1_J234109"
        strSQL = strSQL & ",tb1.J234501 as tb1_J234501"
        strSQL = strSQL & ",tb1.J234502 as tb1_J234502"
        strSQL = strSQL & ",tb1.J234503 as tb1_J234503"
        strSQL = strSQL & ",tb1.J234504 as tb1_J234504"
        strSQL = strSQL & ",tb1.J234505 as tb1_J234505"
        strSQL = strSQL & ",tb1.J234506 as tb1_J234506"
        strSQL = strSQL & ",tb1.J234507 as tb1_J234507"
        strSQL = strSQL & ",tb1.J234508 as tb1_J234508"
        strSQL = strSQL & ",tb1.J234509 as tb1_J234509"
        strSQL = strSQL & ",tb1.J264101 as tb1_J264101"
        strSQL = strSQL & ",tb1.J264102 as tb1_J264102"
        strSQL = strSQL & ",tb1.J264103 as tb1_J264103"
        strSQL = strSQL & ",tb1.J264104 as tb1_J264104"
        strSQL = strSQL & ",tb1.J264105 as tb1_J264105"
        strSQL = strSQL & ",tb1.J264106 as tb1_J264106"
        strSQL = strSQL & ",tb1.J264107 as tb1_J264107"
        strSQL = strSQL & ",tb1.J264108 as tb1_J264108"
        strSQL = strSQL & ",tb1.J264109 as tb1_J264109"
        strSQL = strSQL & ",tb1.J264501 as tb1_J264501"
        strSQL = strSQL & ",tb1.J264502 as tb1_J264502"
        strSQL = strSQL & ",tb1.J264503 as tb1_J264503"
        strSQL = strSQL & ",tb1.J264504 as tb1_J264504"
        strSQL = strSQL & ",tb1.J264505 as tb1_J264505"
        strSQL = strSQL & ",tb1.J264506 as tb1_J264506"
        strSQL = strSQL & ",tb1.J264507 as tb1_J264507"
        strSQL = strSQL & ",tb1.J264508 as tb1_J264508"
        ' 108 J columns are listed in all: five text groups and seven numeric groups of nine slots
        ' each. The UPDATE below sets the same 108.
        strSQL = strSQL & ",tb1.J264509 as tb1_J264509"
        ' The filter below also fixes DIV to 04, which compares as the number 4. The SEL subquery
        ' is evaluated per row against the row's own TCD and HCD.
        strSQL = strSQL & " from JISY07011 as tb1"

        '抽出（検索）条件
        strSQL = strSQL & "  where tb1.NENDO =  '" & FiscalYear & "'" _
                    & " " & " and  " & "tb1.TCD =  " & PrefectureNumber.ToString & " " & " and  " & "((tb1.HCD =  " & InsurerNumber.ToString & " " & " and  " & " " & gikbn1.ToString & " = 0) or ( " _
                    & "(select SEL from 保険者マスタ where  " _
                    & "TCD = tb1.TCD " & " and  " & "HCD = tb1.HCD" & ")  = 1 " & " and  " & " " & gikbn1.ToString & "= 1))" & " " & " and  " & "tb1.DIV = 04 "
        'ＳＱＬ実行
        Try
            ' rd stays Nothing if this call throws, which is why the Finally checks it before
            ' disposing.
            rd = _database.ExecuteSql2(strSQL)
            ' With no matching rows nothing is updated and the method still returns True.
            If rd.HasRows Then
                ' Each pass reads one matching row and sends one UPDATE for it. Read returns False
                ' after the last row, which ends the loop.
                While rd.Read
                    'UPDATE文作成
                    S_upd = "UPDATE JISY07011 SET "
                    ' The keys are set to the values just read, so the row keeps its identity and
                    ' only the J fields change.
                    S_upd = S_upd & " NENDO =  '" & rd("tb1_NENDO") & "'"
                    ' TCD, HCD and DIV are joined in unquoted, so the text of each value becomes a
                    ' numeric literal in the statement.
                    S_upd = S_upd & ",TCD =  " & rd("tb1_TCD")
                    S_upd = S_upd & ",HCD =  " & rd("tb1_HCD")
                    ' The select admits only rows where DIV is 4, because 04 in the filter
                    ' compares as 4. DIV is therefore written back with the value the row already
                    ' holds, and the row does not move to another DIV.
                    S_upd = S_upd & ",DIV =  " & rd("tb1_DIV")
                    ' A null CHKKEY reads as DBNull, and its ToString is an empty string, so such
                    ' a row gets '' written back rather than null.
                    S_upd = S_upd & ",CHKKEY =  '" & rd("tb1_CHKKEY").ToString.Replace("'", "''") & "'"
                    ' The J2001 to J2004 and J2040 groups are blanked with an empty string, not
                    ' zeroed. Changing them to 0 changes what later readers see as "no value".
                    S_upd = S_upd & ",J200101 =  ''"
                    ' Counting J200101 above, 45 columns are set to '': nine each for J2001,
                    ' J2002, J2003, J2004 and J2040.
                    S_upd = S_upd & ",J200102 =  ''"
                    S_upd = S_upd & ",J200103 =  ''"
                    S_upd = S_upd & ",J200104 =  ''"
                    S_upd = S_upd & ",J200105 =  ''"
                    S_upd = S_upd & ",J200106 =  ''"
                    S_upd = S_upd & ",J200107 =  ''"
                    S_upd = S_upd & ",J200108 =  ''"
                    S_upd = S_upd & ",J200109 =  ''"
                    ' In J060111Z更23, the J2002 slots, like J2001, J2003 and J2004, get quoted
                    ' text from the work row's J0002. The '' here is the same kind of value those
                    ' writes put back.
                    S_upd = S_upd & ",J200201 =  ''"
                    S_upd = S_upd & ",J200202 =  ''"
                    S_upd = S_upd & ",J200203 =  ''"
                    S_upd = S_upd & ",J200204 =  ''"
                    S_upd = S_upd & ",J200205 =  ''"
                    S_upd = S_upd & ",J200206 =  ''"
                    S_upd = S_upd & ",J200207 =  ''"
                    S_upd = S_upd & ",J200208 =  ''"
                    S_upd = S_upd & ",J200209 =  ''"
                    S_upd = S_upd & ",J200301 =  ''"
                    S_upd = S_upd & ",J200302 =  ''"
                    S_upd = S_upd & ",J200303 =  ''"
                    S_upd = S_upd & ",J200304 =  ''"
                    S_upd = S_upd & ",J200305 =  ''"
                    S_upd = S_upd & ",J200306 =  ''"
                    S_upd = S_upd & ",J200307 =  ''"
                    S_upd = S_upd & ",J200308 =  ''"
                    S_upd = S_upd & ",J200309 =  ''"
                    S_upd = S_upd & ",J200401 =  ''"
                    S_upd = S_upd & ",J200402 =  ''"
                    S_upd = S_upd & ",J200403 =  ''"
                    S_upd = S_upd & ",J200404 =  ''"
                    S_upd = S_upd & ",J200405 =  ''"
                    S_upd = S_upd & ",J200406 =  ''"
                    S_upd = S_upd & ",J200407 =  ''"
                    S_upd = S_upd & ",J200408 =  ''"
                    S_upd = S_upd & ",J200409 =  ''"
                    ' J2040 is cleared the same way as J2001 to J2004. This matches the quoted
                    ' text that J060111Z更23 writes into these slots from JISY07WK.J0040.
                    S_upd = S_upd & ",J204001 =  ''"
                    S_upd = S_upd & ",J204002 =  ''"
                    S_upd = S_upd & ",J204003 =  ''"
                    S_upd = S_upd & ",J204004 =  ''"
                    S_upd = S_upd & ",J204005 =  ''"
                    S_upd = S_upd & ",J204006 =  ''"
                    S_upd = S_upd & ",J204007 =  ''"
                    S_upd = S_upd & ",J204008 =  ''"
                    S_upd = S_upd & ",J204009 =  ''"
                    ' From J2041 on, every field is set to the number 0 rather than blank. There
                    ' are nine fields per group: 01 to 09.
                    S_upd = S_upd & ",J204101 =  " & 0
                    ' The 0 is appended as a bare digit, so these columns get a numeric zero. 63
                    ' columns are set this way, nine for each of the seven groups.
                    S_upd = S_upd & ",J204102 =  " & 0
                    S_upd = S_upd & ",J204103 =  " & 0
                    S_upd = S_upd & ",J204104 =  " & 0
                    S_upd = S_upd & ",J204105 =  " & 0
                    S_upd = S_upd & ",J204106 =  " & 0
                    S_upd = S_upd & ",J204107 =  " & 0
                    S_upd = S_upd & ",J204108 =  " & 0
                    S_upd = S_upd & ",J204109 =  " & 0
                    ' J2044 slots hold the point price in J060111Z更23. After this update, a slot
                    ' that no JISY07WK row fills keeps 0 here and in its amount columns.
                    S_upd = S_upd & ",J204401 =  " & 0
                    S_upd = S_upd & ",J204402 =  " & 0
                    S_upd = S_upd & ",J204403 =  " & 0
                    S_upd = S_upd & ",J204404 =  " & 0
                    S_upd = S_upd & ",J204405 =  " & 0
                    S_upd = S_upd & ",J204406 =  " & 0
                    S_upd = S_upd & ",J204407 =  " & 0
                    S_upd = S_upd & ",J204408 =  " & 0
                    S_upd = S_upd & ",J204409 =  " & 0
                    ' In J060111Z更23, J2045 slots hold the J2041 value times the rounded price,
                    ' rounded with ROUND_DOWN to 0 places. For example, 7 at a price of 10.25
                    ' gives the product 71.75 before rounding.
                    S_upd = S_upd & ",J204501 =  " & 0
                    S_upd = S_upd & ",J204502 =  " & 0
                    S_upd = S_upd & ",J204503 =  " & 0
                    S_upd = S_upd & ",J204504 =  " & 0
                    S_upd = S_upd & ",J204505 =  " & 0
                    S_upd = S_upd & ",J204506 =  " & 0
                    S_upd = S_upd & ",J204507 =  " & 0
                    S_upd = S_upd & ",J204508 =  " & 0
                    S_upd = S_upd & ",J204509 =  " & 0
                    ' J2341 slots take the J0341 count from JISY07WK when J060111Z更23 runs.
                    S_upd = S_upd & ",J234101 =  " & 0
                    S_upd = S_upd & ",J234102 =  " & 0
                    S_upd = S_upd & ",J234103 =  " & 0
                    S_upd = S_upd & ",J234104 =  " & 0
                    S_upd = S_upd & ",J234105 =  " & 0
                    S_upd = S_upd & ",J234106 =  " & 0
                    S_upd = S_upd & ",J234107 =  " & 0
                    S_upd = S_upd & ",J234108 =  " & 0
                    S_upd = S_upd & ",J234109 =  " & 0
                    ' J2345 pairs with J2341 as its amount, the count times the rounded price, and
                    ' both are zeroed here together.
                    S_upd = S_upd & ",J234501 =  " & 0
                    S_upd = S_upd & ",J234502 =  " & 0
                    S_upd = S_upd & ",J234503 =  " & 0
                    S_upd = S_upd & ",J234504 =  " & 0
                    S_upd = S_upd & ",J234505 =  " & 0
                    S_upd = S_upd & ",J234506 =  " & 0
                    S_upd = S_upd & ",J234507 =  " & 0
                    S_upd = S_upd & ",J234508 =  " & 0
                    S_upd = S_upd & ",J234509 =  " & 0
                    ' J2641 slots take the J0641 days, and J2645 below holds their amount,
                    ' following the same pattern as J2341 and J2345.
                    S_upd = S_upd & ",J264101 =  " & 0
                    S_upd = S_upd & ",J264102 =  " & 0
                    S_upd = S_upd & ",J264103 =  " & 0
                    S_upd = S_upd & ",J264104 =  " & 0
                    S_upd = S_upd & ",J264105 =  " & 0
                    S_upd = S_upd & ",J264106 =  " & 0
                    S_upd = S_upd & ",J264107 =  " & 0
                    S_upd = S_upd & ",J264108 =  " & 0
                    ' J264109 ends the J2641 group. Slot 09 is the one J060111Z更23 fills from work
                    ' DIV 18, the top of its 10 to 18 range.
                    S_upd = S_upd & ",J264109 =  " & 0
                    S_upd = S_upd & ",J264501 =  " & 0
                    S_upd = S_upd & ",J264502 =  " & 0
                    S_upd = S_upd & ",J264503 =  " & 0
                    S_upd = S_upd & ",J264504 =  " & 0
                    S_upd = S_upd & ",J264505 =  " & 0
                    S_upd = S_upd & ",J264506 =  " & 0
                    S_upd = S_upd & ",J264507 =  " & 0
                    S_upd = S_upd & ",J264508 =  " & 0
                    ' This last assignment has no trailing comma, because the where clause is
                    ' appended next with its own leading space.
                    S_upd = S_upd & ",J264509 =  " & 0
                    ' PKSEQ alone selects the row, so exactly the rows returned by the select are
                    ' touched, one statement each.
                    S_upd = S_upd & " where PKSEQ = " & rd("tb1_PKSEQ") & ";"

                    ' Each row is updated while the reader is still open on the same _database. An
                    ' exception partway through leaves the rows already sent as they were written.
                    _database.ExecuteSql(S_upd)
                End While
            End If

            '実行ＯＫ
            J060111Z更22 = True
        Catch ex As Exception
            ' The method name is prefixed to the message and the original exception kept as
            ' InnerException, so callers can tell which update routine failed.
            Throw New Exception("J060111Z更22 " & ex.Message, ex)
        Finally
            ' The reader is disposed on success and on failure.
            If rd IsNot Nothing Then rd.Dispose()
        End Try
    End Function
End Class
