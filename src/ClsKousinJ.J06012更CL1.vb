Imports System.Data.Odbc

Partial Public Class ClsKousinJ

    '============================================================================
    '　機能：スプレッドデータ更新
    '============================================================================
    ''' <summary>
    ''' スプレッドデータ更新
    ''' </summary>
    ''' <param name="gikbn1">1:会議   0:他</param>
    Public Function J06012更CL1(gikbn1 As Integer) As Boolean

        ' Resets every matching JISY07011 record for the fiscal year, one UPDATE per record. When
        ' gikbn1 is 0, only the insurer in InsurerNumber is reset. When gikbn1 is 1, InsurerNumber
        ' is ignored and every insurer whose master row has SEL = 1 is reset. Any other gikbn1
        ' value matches no rows, so nothing changes and the result is still True.
        Dim dbReader As OdbcDataReader = Nothing
        ' bCHK becomes True only after the loop, so it reflects a completed run.
        Dim bCHK As Boolean = False
        ' The query reads the keys and every J10 and J20 entry, but the loop uses only PKSEQ,
        ' NENDO, TCD, HCD, DIV and CHKKEY. Every J column is overwritten whatever it held before.
        Dim Sql As String = "select "
        Sql = Sql & " tb1.PKSEQ as tb1_PKSEQ"
        Sql = Sql & ",tb1.NENDO as tb1_NENDO"
        Sql = Sql & ",tb1.TUKI as tb1_TUKI"
        Sql = Sql & ",tb1.TCD as tb1_TCD"
        Sql = Sql & ",tb1.HCD as tb1_HCD"
        Sql = Sql & ",tb1.DIV as tb1_DIV"
        Sql = Sql & ",tb1.CHKKEY as tb1_CHKKEY"
        ' J1001 to J1004 each take suffixes 01 to 09, which makes 36 text entries in this group.
        Sql = Sql & ",tb1.J100101 as tb1_J100101"
        Sql = Sql & ",tb1.J100102 as tb1_J100102"
        Sql = Sql & ",tb1.J100103 as tb1_J100103"
        Sql = Sql & ",tb1.J100104 as tb1_J100104"
        Sql = Sql & ",tb1.J100105 as tb1_J100105"
        Sql = Sql & ",tb1.J100106 as tb1_J100106"
        Sql = Sql & ",tb1.J100107 as tb1_J100107"
        Sql = Sql & ",tb1.J100108 as tb1_J100108"
        Sql = Sql & ",tb1.J100109 as tb1_J100109"
        Sql = Sql & ",tb1.J100201 as tb1_J100201"
        Sql = Sql & ",tb1.J100202 as tb1_J100202"
        Sql = Sql & ",tb1.J100203 as tb1_J100203"
        Sql = Sql & ",tb1.J100204 as tb1_J100204"
        Sql = Sql & ",tb1.J100205 as tb1_J100205"
        Sql = Sql & ",tb1.J100206 as tb1_J100206"
        Sql = Sql & ",tb1.J100207 as tb1_J100207"
        Sql = Sql & ",tb1.J100208 as tb1_J100208"
        Sql = Sql & ",tb1.J100209 as tb1_J100209"
        Sql = Sql & ",tb1.J100301 as tb1_J100301"
        Sql = Sql & ",tb1.J100302 as tb1_J100302"
        Sql = Sql & ",tb1.J100303 as tb1_J100303"
        Sql = Sql & ",tb1.J100304 as tb1_J100304"
        Sql = Sql & ",tb1.J100305 as tb1_J100305"
        Sql = Sql & ",tb1.J100306 as tb1_J100306"
        Sql = Sql & ",tb1.J100307 as tb1_J100307"
        Sql = Sql & ",tb1.J100308 as tb1_J100308"
        Sql = Sql & ",tb1.J100309 as tb1_J100309"
        Sql = Sql & ",tb1.J100401 as tb1_J100401"
        Sql = Sql & ",tb1.J100402 as tb1_J100402"
        Sql = Sql & ",tb1.J100403 as tb1_J100403"
        Sql = Sql & ",tb1.J100404 as tb1_J100404"
        Sql = Sql & ",tb1.J100405 as tb1_J100405"
        Sql = Sql & ",tb1.J100406 as tb1_J100406"
        Sql = Sql & ",tb1.J100407 as tb1_J100407"
        Sql = Sql & ",tb1.J100408 as tb1_J100408"
        Sql = Sql & ",tb1.J100409 as tb1_J100409"
        ' J1040, J1041, J1044 and J1045 follow, each with suffixes 01 to 09. Only the J1040
        ' entries are text.
        Sql = Sql & ",tb1.J104001 as tb1_J104001"
        Sql = Sql & ",tb1.J104002 as tb1_J104002"
        Sql = Sql & ",tb1.J104003 as tb1_J104003"
        Sql = Sql & ",tb1.J104004 as tb1_J104004"
        Sql = Sql & ",tb1.J104005 as tb1_J104005"
        Sql = Sql & ",tb1.J104006 as tb1_J104006"
        Sql = Sql & ",tb1.J104007 as tb1_J104007"
        Sql = Sql & ",tb1.J104008 as tb1_J104008"
        Sql = Sql & ",tb1.J104009 as tb1_J104009"
        Sql = Sql & ",tb1.J104101 as tb1_J104101"
        Sql = Sql & ",tb1.J104102 as tb1_J104102"
        Sql = Sql & ",tb1.J104103 as tb1_J104103"
        Sql = Sql & ",tb1.J104104 as tb1_J104104"
        Sql = Sql & ",tb1.J104105 as tb1_J104105"
        Sql = Sql & ",tb1.J104106 as tb1_J104106"
        Sql = Sql & ",tb1.J104107 as tb1_J104107"
        Sql = Sql & ",tb1.J104108 as tb1_J104108"
        Sql = Sql & ",tb1.J104109 as tb1_J104109"
        Sql = Sql & ",tb1.J104401 as tb1_J104401"
        Sql = Sql & ",tb1.J104402 as tb1_J104402"
        Sql = Sql & ",tb1.J104403 as tb1_J104403"
        Sql = Sql & ",tb1.J104404 as tb1_J104404"
        Sql = Sql & ",tb1.J104405 as tb1_J104405"
        Sql = Sql & ",tb1.J104406 as tb1_J104406"
        Sql = Sql & ",tb1.J104407 as tb1_J104407"
        Sql = Sql & ",tb1.J104408 as tb1_J104408"
        Sql = Sql & ",tb1.J104409 as tb1_J104409"
        Sql = Sql & ",tb1.J104501 as tb1_J104501"
        Sql = Sql & ",tb1.J104502 as tb1_J104502"
        Sql = Sql & ",tb1.J104503 as tb1_J104503"
        Sql = Sql & ",tb1.J104504 as tb1_J104504"
        Sql = Sql & ",tb1.J104505 as tb1_J104505"
        Sql = Sql & ",tb1.J104506 as tb1_J104506"
        Sql = Sql & ",tb1.J104507 as tb1_J104507"
        Sql = Sql & ",tb1.J104508 as tb1_J104508"
        Sql = Sql & ",tb1.J104509 as tb1_J104509"
        ' The J2 block repeats the J1 layout column for column, so the UPDATE clears both blocks
        ' with the same split between text and counts.
        Sql = Sql & ",tb1.J200101 as tb1_J200101"
        Sql = Sql & ",tb1.J200102 as tb1_J200102"
        Sql = Sql & ",tb1.J200103 as tb1_J200103"
        Sql = Sql & ",tb1.J200104 as tb1_J200104"
        Sql = Sql & ",tb1.J200105 as tb1_J200105"
        Sql = Sql & ",tb1.J200106 as tb1_J200106"
        Sql = Sql & ",tb1.J200107 as tb1_J200107"
        Sql = Sql & ",tb1.J200108 as tb1_J200108"
        Sql = Sql & ",tb1.J200109 as tb1_J200109"
        Sql = Sql & ",tb1.J200201 as tb1_J200201"
        Sql = Sql & ",tb1.J200202 as tb1_J200202"
        Sql = Sql & ",tb1.J200203 as tb1_J200203"
        Sql = Sql & ",tb1.J200204 as tb1_J200204"
        Sql = Sql & ",tb1.J200205 as tb1_J200205"
        Sql = Sql & ",tb1.J200206 as tb1_J200206"
        Sql = Sql & ",tb1.J200207 as tb1_J200207"
        Sql = Sql & ",tb1.J200208 as tb1_J200208"
        Sql = Sql & ",tb1.J200209 as tb1_J200209"
        Sql = Sql & ",tb1.J200301 as tb1_J200301"
        Sql = Sql & ",tb1.J200302 as tb1_J200302"
        Sql = Sql & ",tb1.J200303 as tb1_J200303"
        Sql = Sql & ",tb1.J200304 as tb1_J200304"
        Sql = Sql & ",tb1.J200305 as tb1_J200305"
        Sql = Sql & ",tb1.J200306 as tb1_J200306"
        Sql = Sql & ",tb1.J200307 as tb1_J200307"
        Sql = Sql & ",tb1.J200308 as tb1_J200308"
        Sql = Sql & ",tb1.J200309 as tb1_J200309"
        Sql = Sql & ",tb1.J200401 as tb1_J200401"
        Sql = Sql & ",tb1.J200402 as tb1_J200402"
        Sql = Sql & ",tb1.J200403 as tb1_J200403"
        Sql = Sql & ",tb1.J200404 as tb1_J200404"
        Sql = Sql & ",tb1.J200405 as tb1_J200405"
        Sql = Sql & ",tb1.J200406 as tb1_J200406"
        Sql = Sql & ",tb1.J200407 as tb1_J200407"
        Sql = Sql & ",tb1.J200408 as tb1_J200408"
        Sql = Sql & ",tb1.J200409 as tb1_J200409"
        Sql = Sql & ",tb1.J204001 as tb1_J204001"
        Sql = Sql & ",tb1.J204002 as tb1_J204002"
        Sql = Sql & ",tb1.J204003 as tb1_J204003"
        Sql = Sql & ",tb1.J204004 as tb1_J204004"
        Sql = Sql & ",tb1.J204005 as tb1_J204005"
        Sql = Sql & ",tb1.J204006 as tb1_J204006"
        Sql = Sql & ",tb1.J204007 as tb1_J204007"
        Sql = Sql & ",tb1.J204008 as tb1_J204008"
        Sql = Sql & ",tb1.J204009 as tb1_J204009"
        Sql = Sql & ",tb1.J204101 as tb1_J204101"
        Sql = Sql & ",tb1.J204102 as tb1_J204102"
        Sql = Sql & ",tb1.J204103 as tb1_J204103"
        Sql = Sql & ",tb1.J204104 as tb1_J204104"
        Sql = Sql & ",tb1.J204105 as tb1_J204105"
        Sql = Sql & ",tb1.J204106 as tb1_J204106"
        Sql = Sql & ",tb1.J204107 as tb1_J204107"
        Sql = Sql & ",tb1.J204108 as tb1_J204108"
        Sql = Sql & ",tb1.J204109 as tb1_J204109"
        Sql = Sql & ",tb1.J204401 as tb1_J204401"
        Sql = Sql & ",tb1.J204402 as tb1_J204402"
        Sql = Sql & ",tb1.J204403 as tb1_J204403"
        Sql = Sql & ",tb1.J204404 as tb1_J204404"
        Sql = Sql & ",tb1.J204405 as tb1_J204405"
        Sql = Sql & ",tb1.J204406 as tb1_J204406"
        Sql = Sql & ",tb1.J204407 as tb1_J204407"
        Sql = Sql & ",tb1.J204408 as tb1_J204408"
        Sql = Sql & ",tb1.J204409 as tb1_J204409"
        Sql = Sql & ",tb1.J204501 as tb1_J204501"
        Sql = Sql & ",tb1.J204502 as tb1_J204502"
        Sql = Sql & ",tb1.J204503 as tb1_J204503"
        Sql = Sql & ",tb1.J204504 as tb1_J204504"
        Sql = Sql & ",tb1.J204505 as tb1_J204505"
        Sql = Sql & ",tb1.J204506 as tb1_J204506"
        Sql = Sql & ",tb1.J204507 as tb1_J204507"
        Sql = Sql & ",tb1.J204508 as tb1_J204508"
        Sql = Sql & ",tb1.J204509 as tb1_J204509"
        ' Only JISY07011 is read, with no join, so each record appears once in the reader and gets
        ' exactly one UPDATE.
        Sql = Sql & " from JISY07011 as tb1"
        ' gikbn1 goes into the text as a constant test, so exactly one branch can hold. For
        ' example, gikbn1 = 1 gives "(HCD = n and 1 = 0) or (SEL = 1 and 1 = 1)", which leaves
        ' only the SEL branch.
        Sql = Sql & "  where tb1.NENDO =  '" & Me.FiscalYear & "'" & " " _
                  & " and  tb1.TCD =  " & Me.PrefectureNumber.ToString & " " _
                  & " and  ((tb1.HCD =  " & Me.InsurerNumber.ToString & " " _
                  & " and   " & gikbn1.ToString & " = 0) " _
                  & "or ( " _
                  & "(select SEL from 保険者マスタ where  TCD = tb1.TCD " _
                  & " and  HCD = tb1.HCD)  = 1 " _
                  & " and   " & gikbn1.ToString & "= 1)) " _
                  & " and  tb1.HCD between 300 and 887  " _
                  & " and  tb1.DIV = 01 "
        ' The Try covers the query and every update, so a failure in either gets the method-name
        ' prefix.
        Try
            ' The reader stays open for the whole loop, while the updates are sent through
            ' ExecuteSql separately.
            dbReader = _database.ExecuteSql2(Sql)
            ' With an empty result no UPDATE is issued, and the method still returns True.
            If dbReader.HasRows Then
                ' Sqli is reassigned at the start of each pass, so no text carries over from one
                ' record to the next.
                Dim Sqli As String
                ' Each pass advances one record, and the loop ends as soon as Read returns False,
                ' so each selected record is visited once.
                Do Until dbReader.Read = False

                    ' The statement sets the key write-back first. It then sets 45 blank text
                    ' entries and 27 zero counts for J1, the same 72 for J2, and ends with the
                    ' PKSEQ condition.
                    Sqli = "UPDATE JISY07011 SET "

                    ' The key fields are written back with the values just read, so they stay
                    ' unchanged. NENDO and CHKKEY are quoted as text, while TCD, HCD and DIV are
                    ' numeric.
                    Sqli += " NENDO =  '" & dbReader("tb1_NENDO") & "'"
                    Sqli += ",TCD =  " & dbReader("tb1_TCD")
                    Sqli += ",HCD =  " & dbReader("tb1_HCD")
                    Sqli += ",DIV =  " & dbReader("tb1_DIV")
                    ' Doubling single quotes keeps the literal intact, so a CHKKEY of ab'c is sent
                    ' as 'ab''c'.
                    Sqli += ",CHKKEY =  '" & dbReader("tb1_CHKKEY").ToString.Replace("'", "''") & "'"

                    ' Text entries are cleared to empty strings rather than NULL.
                    Sqli += ",J100101 =  ''"
                    ' The whole J1001 to J1004 range is blanked, suffixes 01 to 09 for each.
                    Sqli += ",J100102 =  ''"
                    Sqli += ",J100103 =  ''"
                    Sqli += ",J100104 =  ''"
                    Sqli += ",J100105 =  ''"
                    Sqli += ",J100106 =  ''"
                    Sqli += ",J100107 =  ''"
                    Sqli += ",J100108 =  ''"
                    Sqli += ",J100109 =  ''"
                    Sqli += ",J100201 =  ''"
                    Sqli += ",J100202 =  ''"
                    Sqli += ",J100203 =  ''"
                    Sqli += ",J100204 =  ''"
                    Sqli += ",J100205 =  ''"
                    Sqli += ",J100206 =  ''"
                    Sqli += ",J100207 =  ''"
                    Sqli += ",J100208 =  ''"
                    Sqli += ",J100209 =  ''"
                    Sqli += ",J100301 =  ''"
                    Sqli += ",J100302 =  ''"
                    Sqli += ",J100303 =  ''"
                    Sqli += ",J100304 =  ''"
                    Sqli += ",J100305 =  ''"
                    Sqli += ",J100306 =  ''"
                    Sqli += ",J100307 =  ''"
                    Sqli += ",J100308 =  ''"
                    Sqli += ",J100309 =  ''"
                    Sqli += ",J100401 =  ''"
                    Sqli += ",J100402 =  ''"
                    Sqli += ",J100403 =  ''"
                    Sqli += ",J100404 =  ''"
                    Sqli += ",J100405 =  ''"
                    Sqli += ",J100406 =  ''"
                    Sqli += ",J100407 =  ''"
                    Sqli += ",J100408 =  ''"
                    Sqli += ",J100409 =  ''"
                    ' The nine J1040 entries are text like the J100 group, so they are blanked
                    ' with '' too.
                    Sqli += ",J104001 =  ''"
                    Sqli += ",J104002 =  ''"
                    Sqli += ",J104003 =  ''"
                    Sqli += ",J104004 =  ''"
                    Sqli += ",J104005 =  ''"
                    Sqli += ",J104006 =  ''"
                    Sqli += ",J104007 =  ''"
                    Sqli += ",J104008 =  ''"
                    Sqli += ",J104009 =  ''"
                    ' This group and J104401 to J104509 hold counts and are set to 0. The J10400x
                    ' entries above are text and are blanked instead. The J2 block below follows
                    ' the same split.
                    Sqli += ",J104101 =  " & 0
                    ' The 0 is appended as the text 0, which gives for example ",J104101 =  0"
                    ' with no quotes.
                    Sqli += ",J104102 =  " & 0
                    Sqli += ",J104103 =  " & 0
                    Sqli += ",J104104 =  " & 0
                    Sqli += ",J104105 =  " & 0
                    Sqli += ",J104106 =  " & 0
                    Sqli += ",J104107 =  " & 0
                    Sqli += ",J104108 =  " & 0
                    Sqli += ",J104109 =  " & 0
                    Sqli += ",J104401 =  " & 0
                    Sqli += ",J104402 =  " & 0
                    Sqli += ",J104403 =  " & 0
                    Sqli += ",J104404 =  " & 0
                    Sqli += ",J104405 =  " & 0
                    Sqli += ",J104406 =  " & 0
                    Sqli += ",J104407 =  " & 0
                    Sqli += ",J104408 =  " & 0
                    Sqli += ",J104409 =  " & 0
                    Sqli += ",J104501 =  " & 0
                    Sqli += ",J104502 =  " & 0
                    Sqli += ",J104503 =  " & 0
                    Sqli += ",J104504 =  " & 0
                    Sqli += ",J104505 =  " & 0
                    Sqli += ",J104506 =  " & 0
                    Sqli += ",J104507 =  " & 0
                    Sqli += ",J104508 =  " & 0
                    Sqli += ",J104509 =  " & 0
                    ' J200101 to J204009 are blanked as text exactly as J100101 to J104009 were
                    ' above, 45 entries in all.
                    Sqli += ",J200101 =  ''"
                    Sqli += ",J200102 =  ''"
                    Sqli += ",J200103 =  ''"
                    Sqli += ",J200104 =  ''"
                    Sqli += ",J200105 =  ''"
                    Sqli += ",J200106 =  ''"
                    Sqli += ",J200107 =  ''"
                    Sqli += ",J200108 =  ''"
                    Sqli += ",J200109 =  ''"
                    Sqli += ",J200201 =  ''"
                    Sqli += ",J200202 =  ''"
                    Sqli += ",J200203 =  ''"
                    Sqli += ",J200204 =  ''"
                    Sqli += ",J200205 =  ''"
                    Sqli += ",J200206 =  ''"
                    Sqli += ",J200207 =  ''"
                    Sqli += ",J200208 =  ''"
                    Sqli += ",J200209 =  ''"
                    Sqli += ",J200301 =  ''"
                    Sqli += ",J200302 =  ''"
                    Sqli += ",J200303 =  ''"
                    Sqli += ",J200304 =  ''"
                    Sqli += ",J200305 =  ''"
                    Sqli += ",J200306 =  ''"
                    Sqli += ",J200307 =  ''"
                    Sqli += ",J200308 =  ''"
                    Sqli += ",J200309 =  ''"
                    Sqli += ",J200401 =  ''"
                    Sqli += ",J200402 =  ''"
                    Sqli += ",J200403 =  ''"
                    Sqli += ",J200404 =  ''"
                    Sqli += ",J200405 =  ''"
                    Sqli += ",J200406 =  ''"
                    Sqli += ",J200407 =  ''"
                    Sqli += ",J200408 =  ''"
                    Sqli += ",J200409 =  ''"
                    ' As with J1040, the nine J2040 entries are text and are cleared to ''.
                    Sqli += ",J204001 =  ''"
                    Sqli += ",J204002 =  ''"
                    Sqli += ",J204003 =  ''"
                    Sqli += ",J204004 =  ''"
                    Sqli += ",J204005 =  ''"
                    Sqli += ",J204006 =  ''"
                    Sqli += ",J204007 =  ''"
                    Sqli += ",J204008 =  ''"
                    Sqli += ",J204009 =  ''"
                    ' These counts mirror the J1041 to J1045 groups for the J2 block.
                    Sqli += ",J204101 =  " & 0
                    Sqli += ",J204102 =  " & 0
                    Sqli += ",J204103 =  " & 0
                    Sqli += ",J204104 =  " & 0
                    Sqli += ",J204105 =  " & 0
                    Sqli += ",J204106 =  " & 0
                    Sqli += ",J204107 =  " & 0
                    Sqli += ",J204108 =  " & 0
                    Sqli += ",J204109 =  " & 0
                    Sqli += ",J204401 =  " & 0
                    Sqli += ",J204402 =  " & 0
                    Sqli += ",J204403 =  " & 0
                    Sqli += ",J204404 =  " & 0
                    Sqli += ",J204405 =  " & 0
                    Sqli += ",J204406 =  " & 0
                    Sqli += ",J204407 =  " & 0
                    Sqli += ",J204408 =  " & 0
                    Sqli += ",J204409 =  " & 0
                    Sqli += ",J204501 =  " & 0
                    Sqli += ",J204502 =  " & 0
                    Sqli += ",J204503 =  " & 0
                    Sqli += ",J204504 =  " & 0
                    Sqli += ",J204505 =  " & 0
                    Sqli += ",J204506 =  " & 0
                    Sqli += ",J204507 =  " & 0
                    Sqli += ",J204508 =  " & 0
                    Sqli += ",J204509 =  " & 0
                    ' PKSEQ alone selects the row, so each statement changes exactly the record
                    ' that was read.
                    Sqli += " where PKSEQ = " & dbReader("tb1_PKSEQ") & ";"

                    ' Each UPDATE runs as its own statement while the reader is still open, and no
                    ' transaction is involved. If one fails partway through, the records already
                    ' reset stay reset, and the rest keep their values.
                    _database.ExecuteSql(Sqli)

                Loop
            End If
            ' This line is reached only when every UPDATE succeeded.
            bCHK = True

        Catch ex As Exception
            ' The method name is prefixed to the message and the original exception is kept as the
            ' inner exception. Callers therefore see a failure as an exception, never as False.
            Throw New Exception("J06012更CL1 " & ex.Message, ex)
        Finally
            ' The reader is disposed on both success and failure. If the query itself failed,
            ' dbReader is still Nothing and nothing is disposed.
            If dbReader IsNot Nothing Then
                ' Disposing here closes the reader that the update loop kept open.
                dbReader.Dispose()
            End If
        End Try

        ' Because any failure is rethrown, this always returns True when it returns at all.
        Return bCHK
    End Function

End Class
