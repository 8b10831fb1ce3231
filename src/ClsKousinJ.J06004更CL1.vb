Imports System.Data.Odbc

Partial Public Class ClsKousinJ

    ''' <summary>
    ''' Clears the reported items of JISY07001 for one fiscal year, one prefecture and DIV 3. Text
    ''' items become empty and count items become 0, and the scope is chosen by gikbn1.
    ''' PrefectureNumber, InsurerNumber, FiscalYear and _database have to be set before the call.
    ''' </summary>
    Public Function J06004更CL1(gikbn1 As Integer) As Boolean
        ' Declared before the Try so that the Finally block can see it. Starting at Nothing is
        ' what lets the Finally test tell a select that never returned apart from an open reader.
        Dim reader As OdbcDataReader = Nothing
        ' This stays False only until the loop finishes. Every failure path throws instead of
        ' returning.
        J06004更CL1 = False
        '健康センター自局分
        Dim sql As String = ""
        ' The select text is built by appending one fragment per line. Only the first column has
        ' no leading comma, and every later column fragment starts with one, so a column inserted
        ' anywhere but the front needs its own comma. Each column gets an alias with the prefix
        ' tb1_, and the row is later read by that alias, so the key has to be fetched as
        ' tb1_PKSEQ, not as PKSEQ.
        sql = "select "
        'tb1
        sql = sql & " tb1.PKSEQ as tb1_PKSEQ"
        ' After PKSEQ come the record's descriptive columns NENDO, TUKI, TCD, HCD, DIV and CHKKEY.
        ' NENDO, TCD, HCD and DIV are the same columns the where conditions filter on, so each
        ' returned row carries the values that made it match.
        sql = sql & ",tb1.NENDO as tb1_NENDO"
        sql = sql & ",tb1.TUKI as tb1_TUKI"
        sql = sql & ",tb1.TCD as tb1_TCD"
        ' HCD is the column the scope condition tests. With PrefectureNumber 13, InsurerNumber 5
        ' and gikbn1 0, that condition reads (tb1.HCD = 5 and 0 = 0) or (... and 0= 1), which
        ' reduces to HCD = 5. With gikbn1 1 it reads (tb1.HCD = 5 and 1 = 0) or (SEL ... = 1 and
        ' 1= 1), so HCD 5 is cleared only when its master row has SEL = 1, and so is every other
        ' flagged insurer in prefecture 13.
        sql = sql & ",tb1.HCD as tb1_HCD"
        sql = sql & ",tb1.DIV as tb1_DIV"
        sql = sql & ",tb1.CHKKEY as tb1_CHKKEY"
        ' The item columns start here. They come in runs of fifteen that share a prefix and end in
        ' 01 to 15, for example J100101 to J100115 under J1001. This run and the next three,
        ' J1002, J1003 and J1004, give 60 columns that the update sets to ''.
        sql = sql & ",tb1.J100101 as tb1_J100101"
        sql = sql & ",tb1.J100102 as tb1_J100102"
        sql = sql & ",tb1.J100103 as tb1_J100103"
        sql = sql & ",tb1.J100104 as tb1_J100104"
        sql = sql & ",tb1.J100105 as tb1_J100105"
        sql = sql & ",tb1.J100106 as tb1_J100106"
        sql = sql & ",tb1.J100107 as tb1_J100107"
        sql = sql & ",tb1.J100108 as tb1_J100108"
        sql = sql & ",tb1.J100109 as tb1_J100109"
        sql = sql & ",tb1.J100110 as tb1_J100110"
        sql = sql & ",tb1.J100111 as tb1_J100111"
        sql = sql & ",tb1.J100112 as tb1_J100112"
        sql = sql & ",tb1.J100113 as tb1_J100113"
        sql = sql & ",tb1.J100114 as tb1_J100114"
        sql = sql & ",tb1.J100115 as tb1_J100115"
        sql = sql & ",tb1.J100201 as tb1_J100201"
        sql = sql & ",tb1.J100202 as tb1_J100202"
        sql = sql & ",tb1.J100203 as tb1_J100203"
        sql = sql & ",tb1.J100204 as tb1_J100204"
        sql = sql & ",tb1.J100205 as tb1_J100205"
        sql = sql & ",tb1.J100206 as tb1_J100206"
        sql = sql & ",tb1.J100207 as tb1_J100207"
        sql = sql & ",tb1.J100208 as tb1_J100208"
        sql = sql & ",tb1.J100209 as tb1_J100209"
        sql = sql & ",tb1.J100210 as tb1_J100210"
        sql = sql & ",tb1.J100211 as tb1_J100211"
        sql = sql & ",tb1.J100212 as tb1_J100212"
        sql = sql & ",tb1.J100213 as tb1_J100213"
        sql = sql & ",tb1.J100214 as tb1_J100214"
        sql = sql & ",tb1.J100215 as tb1_J100215"
        sql = sql & ",tb1.J100301 as tb1_J100301"
        sql = sql & ",tb1.J100302 as tb1_J100302"
        sql = sql & ",tb1.J100303 as tb1_J100303"
        sql = sql & ",tb1.J100304 as tb1_J100304"
        sql = sql & ",tb1.J100305 as tb1_J100305"
        sql = sql & ",tb1.J100306 as tb1_J100306"
        sql = sql & ",tb1.J100307 as tb1_J100307"
        sql = sql & ",tb1.J100308 as tb1_J100308"
        sql = sql & ",tb1.J100309 as tb1_J100309"
        sql = sql & ",tb1.J100310 as tb1_J100310"
        sql = sql & ",tb1.J100311 as tb1_J100311"
        sql = sql & ",tb1.J100312 as tb1_J100312"
        sql = sql & ",tb1.J100313 as tb1_J100313"
        sql = sql & ",tb1.J100314 as tb1_J100314"
        sql = sql & ",tb1.J100315 as tb1_J100315"
        sql = sql & ",tb1.J100401 as tb1_J100401"
        sql = sql & ",tb1.J100402 as tb1_J100402"
        sql = sql & ",tb1.J100403 as tb1_J100403"
        sql = sql & ",tb1.J100404 as tb1_J100404"
        sql = sql & ",tb1.J100405 as tb1_J100405"
        sql = sql & ",tb1.J100406 as tb1_J100406"
        sql = sql & ",tb1.J100407 as tb1_J100407"
        sql = sql & ",tb1.J100408 as tb1_J100408"
        sql = sql & ",tb1.J100409 as tb1_J100409"
        sql = sql & ",tb1.J100410 as tb1_J100410"
        sql = sql & ",tb1.J100411 as tb1_J100411"
        sql = sql & ",tb1.J100412 as tb1_J100412"
        sql = sql & ",tb1.J100413 as tb1_J100413"
        sql = sql & ",tb1.J100414 as tb1_J100414"
        sql = sql & ",tb1.J100415 as tb1_J100415"
        ' J1040 is the last text run of the first block. It follows the J1001 to J1004 runs and
        ' the update clears it to '' as well, giving 75 text columns in this block before the
        ' count runs begin.
        sql = sql & ",tb1.J104001 as tb1_J104001"
        sql = sql & ",tb1.J104002 as tb1_J104002"
        sql = sql & ",tb1.J104003 as tb1_J104003"
        sql = sql & ",tb1.J104004 as tb1_J104004"
        sql = sql & ",tb1.J104005 as tb1_J104005"
        sql = sql & ",tb1.J104006 as tb1_J104006"
        sql = sql & ",tb1.J104007 as tb1_J104007"
        sql = sql & ",tb1.J104008 as tb1_J104008"
        sql = sql & ",tb1.J104009 as tb1_J104009"
        sql = sql & ",tb1.J104010 as tb1_J104010"
        sql = sql & ",tb1.J104011 as tb1_J104011"
        sql = sql & ",tb1.J104012 as tb1_J104012"
        sql = sql & ",tb1.J104013 as tb1_J104013"
        sql = sql & ",tb1.J104014 as tb1_J104014"
        sql = sql & ",tb1.J104015 as tb1_J104015"
        ' J1041 opens the count runs. Together with J1044 and J1045 below, it makes 45 columns in
        ' this block that the update sets to the number 0 rather than to ''.
        sql = sql & ",tb1.J104101 as tb1_J104101"
        sql = sql & ",tb1.J104102 as tb1_J104102"
        sql = sql & ",tb1.J104103 as tb1_J104103"
        sql = sql & ",tb1.J104104 as tb1_J104104"
        sql = sql & ",tb1.J104105 as tb1_J104105"
        sql = sql & ",tb1.J104106 as tb1_J104106"
        sql = sql & ",tb1.J104107 as tb1_J104107"
        sql = sql & ",tb1.J104108 as tb1_J104108"
        sql = sql & ",tb1.J104109 as tb1_J104109"
        sql = sql & ",tb1.J104110 as tb1_J104110"
        sql = sql & ",tb1.J104111 as tb1_J104111"
        sql = sql & ",tb1.J104112 as tb1_J104112"
        sql = sql & ",tb1.J104113 as tb1_J104113"
        sql = sql & ",tb1.J104114 as tb1_J104114"
        sql = sql & ",tb1.J104115 as tb1_J104115"
        ' The select jumps from J1041 straight to J1044. No J1042 or J1043 column appears in this
        ' list or in the update, so this method never reads or changes any such column.
        sql = sql & ",tb1.J104401 as tb1_J104401"
        sql = sql & ",tb1.J104402 as tb1_J104402"
        sql = sql & ",tb1.J104403 as tb1_J104403"
        sql = sql & ",tb1.J104404 as tb1_J104404"
        sql = sql & ",tb1.J104405 as tb1_J104405"
        sql = sql & ",tb1.J104406 as tb1_J104406"
        sql = sql & ",tb1.J104407 as tb1_J104407"
        sql = sql & ",tb1.J104408 as tb1_J104408"
        sql = sql & ",tb1.J104409 as tb1_J104409"
        sql = sql & ",tb1.J104410 as tb1_J104410"
        sql = sql & ",tb1.J104411 as tb1_J104411"
        sql = sql & ",tb1.J104412 as tb1_J104412"
        sql = sql & ",tb1.J104413 as tb1_J104413"
        sql = sql & ",tb1.J104414 as tb1_J104414"
        sql = sql & ",tb1.J104415 as tb1_J104415"
        ' J1045 closes the first block in the select. Every alias is the column name with tb1_ in
        ' front, for example tb1_J104515, so each selected column can be matched to its update
        ' target by eye.
        sql = sql & ",tb1.J104501 as tb1_J104501"
        sql = sql & ",tb1.J104502 as tb1_J104502"
        sql = sql & ",tb1.J104503 as tb1_J104503"
        sql = sql & ",tb1.J104504 as tb1_J104504"
        sql = sql & ",tb1.J104505 as tb1_J104505"
        sql = sql & ",tb1.J104506 as tb1_J104506"
        sql = sql & ",tb1.J104507 as tb1_J104507"
        sql = sql & ",tb1.J104508 as tb1_J104508"
        sql = sql & ",tb1.J104509 as tb1_J104509"
        sql = sql & ",tb1.J104510 as tb1_J104510"
        sql = sql & ",tb1.J104511 as tb1_J104511"
        sql = sql & ",tb1.J104512 as tb1_J104512"
        sql = sql & ",tb1.J104513 as tb1_J104513"
        sql = sql & ",tb1.J104514 as tb1_J104514"
        sql = sql & ",tb1.J104515 as tb1_J104515"
        ' The second block mirrors the first: the same prefixes and the same 01 to 15 suffixes,
        ' with J2 in place of J1, in the same order. The update treats each J2 column the way it
        ' treats the matching J1 column, text as '' and counts as 0.
        sql = sql & ",tb1.J200101 as tb1_J200101"
        sql = sql & ",tb1.J200102 as tb1_J200102"
        sql = sql & ",tb1.J200103 as tb1_J200103"
        sql = sql & ",tb1.J200104 as tb1_J200104"
        sql = sql & ",tb1.J200105 as tb1_J200105"
        sql = sql & ",tb1.J200106 as tb1_J200106"
        sql = sql & ",tb1.J200107 as tb1_J200107"
        sql = sql & ",tb1.J200108 as tb1_J200108"
        sql = sql & ",tb1.J200109 as tb1_J200109"
        sql = sql & ",tb1.J200110 as tb1_J200110"
        sql = sql & ",tb1.J200111 as tb1_J200111"
        sql = sql & ",tb1.J200112 as tb1_J200112"
        sql = sql & ",tb1.J200113 as tb1_J200113"
        sql = sql & ",tb1.J200114 as tb1_J200114"
        sql = sql & ",tb1.J200115 as tb1_J200115"
        sql = sql & ",tb1.J200201 as tb1_J200201"
        sql = sql & ",tb1.J200202 as tb1_J200202"
        sql = sql & ",tb1.J200203 as tb1_J200203"
        sql = sql & ",tb1.J200204 as tb1_J200204"
        sql = sql & ",tb1.J200205 as tb1_J200205"
        sql = sql & ",tb1.J200206 as tb1_J200206"
        sql = sql & ",tb1.J200207 as tb1_J200207"
        sql = sql & ",tb1.J200208 as tb1_J200208"
        sql = sql & ",tb1.J200209 as tb1_J200209"
        sql = sql & ",tb1.J200210 as tb1_J200210"
        sql = sql & ",tb1.J200211 as tb1_J200211"
        sql = sql & ",tb1.J200212 as tb1_J200212"
        sql = sql & ",tb1.J200213 as tb1_J200213"
        sql = sql & ",tb1.J200214 as tb1_J200214"
        sql = sql & ",tb1.J200215 as tb1_J200215"
        sql = sql & ",tb1.J200301 as tb1_J200301"
        sql = sql & ",tb1.J200302 as tb1_J200302"
        sql = sql & ",tb1.J200303 as tb1_J200303"
        sql = sql & ",tb1.J200304 as tb1_J200304"
        sql = sql & ",tb1.J200305 as tb1_J200305"
        sql = sql & ",tb1.J200306 as tb1_J200306"
        sql = sql & ",tb1.J200307 as tb1_J200307"
        sql = sql & ",tb1.J200308 as tb1_J200308"
        sql = sql & ",tb1.J200309 as tb1_J200309"
        sql = sql & ",tb1.J200310 as tb1_J200310"
        sql = sql & ",tb1.J200311 as tb1_J200311"
        sql = sql & ",tb1.J200312 as tb1_J200312"
        sql = sql & ",tb1.J200313 as tb1_J200313"
        sql = sql & ",tb1.J200314 as tb1_J200314"
        sql = sql & ",tb1.J200315 as tb1_J200315"
        sql = sql & ",tb1.J200401 as tb1_J200401"
        sql = sql & ",tb1.J200402 as tb1_J200402"
        sql = sql & ",tb1.J200403 as tb1_J200403"
        sql = sql & ",tb1.J200404 as tb1_J200404"
        sql = sql & ",tb1.J200405 as tb1_J200405"
        sql = sql & ",tb1.J200406 as tb1_J200406"
        sql = sql & ",tb1.J200407 as tb1_J200407"
        sql = sql & ",tb1.J200408 as tb1_J200408"
        sql = sql & ",tb1.J200409 as tb1_J200409"
        sql = sql & ",tb1.J200410 as tb1_J200410"
        sql = sql & ",tb1.J200411 as tb1_J200411"
        sql = sql & ",tb1.J200412 as tb1_J200412"
        sql = sql & ",tb1.J200413 as tb1_J200413"
        sql = sql & ",tb1.J200414 as tb1_J200414"
        sql = sql & ",tb1.J200415 as tb1_J200415"
        ' J2040 is the last text run of the second block. With J2001 to J2004 it gives another 75
        ' text columns, so the select names 150 text columns and 90 count columns in all, 240 item
        ' columns per record.
        sql = sql & ",tb1.J204001 as tb1_J204001"
        sql = sql & ",tb1.J204002 as tb1_J204002"
        sql = sql & ",tb1.J204003 as tb1_J204003"
        sql = sql & ",tb1.J204004 as tb1_J204004"
        sql = sql & ",tb1.J204005 as tb1_J204005"
        sql = sql & ",tb1.J204006 as tb1_J204006"
        sql = sql & ",tb1.J204007 as tb1_J204007"
        sql = sql & ",tb1.J204008 as tb1_J204008"
        sql = sql & ",tb1.J204009 as tb1_J204009"
        sql = sql & ",tb1.J204010 as tb1_J204010"
        sql = sql & ",tb1.J204011 as tb1_J204011"
        sql = sql & ",tb1.J204012 as tb1_J204012"
        sql = sql & ",tb1.J204013 as tb1_J204013"
        sql = sql & ",tb1.J204014 as tb1_J204014"
        sql = sql & ",tb1.J204015 as tb1_J204015"
        sql = sql & ",tb1.J204101 as tb1_J204101"
        sql = sql & ",tb1.J204102 as tb1_J204102"
        sql = sql & ",tb1.J204103 as tb1_J204103"
        sql = sql & ",tb1.J204104 as tb1_J204104"
        sql = sql & ",tb1.J204105 as tb1_J204105"
        sql = sql & ",tb1.J204106 as tb1_J204106"
        sql = sql & ",tb1.J204107 as tb1_J204107"
        sql = sql & ",tb1.J204108 as tb1_J204108"
        sql = sql & ",tb1.J204109 as tb1_J204109"
        sql = sql & ",tb1.J204110 as tb1_J204110"
        sql = sql & ",tb1.J204111 as tb1_J204111"
        sql = sql & ",tb1.J204112 as tb1_J204112"
        sql = sql & ",tb1.J204113 as tb1_J204113"
        sql = sql & ",tb1.J204114 as tb1_J204114"
        sql = sql & ",tb1.J204115 as tb1_J204115"
        ' J2044 follows J2041 directly, mirroring the first block, where J1044 follows J1041 with
        ' nothing between them.
        sql = sql & ",tb1.J204401 as tb1_J204401"
        sql = sql & ",tb1.J204402 as tb1_J204402"
        sql = sql & ",tb1.J204403 as tb1_J204403"
        sql = sql & ",tb1.J204404 as tb1_J204404"
        sql = sql & ",tb1.J204405 as tb1_J204405"
        sql = sql & ",tb1.J204406 as tb1_J204406"
        sql = sql & ",tb1.J204407 as tb1_J204407"
        sql = sql & ",tb1.J204408 as tb1_J204408"
        sql = sql & ",tb1.J204409 as tb1_J204409"
        sql = sql & ",tb1.J204410 as tb1_J204410"
        sql = sql & ",tb1.J204411 as tb1_J204411"
        sql = sql & ",tb1.J204412 as tb1_J204412"
        sql = sql & ",tb1.J204413 as tb1_J204413"
        sql = sql & ",tb1.J204414 as tb1_J204414"
        sql = sql & ",tb1.J204415 as tb1_J204415"
        sql = sql & ",tb1.J204501 as tb1_J204501"
        sql = sql & ",tb1.J204502 as tb1_J204502"
        sql = sql & ",tb1.J204503 as tb1_J204503"
        sql = sql & ",tb1.J204504 as tb1_J204504"
        sql = sql & ",tb1.J204505 as tb1_J204505"
        sql = sql & ",tb1.J204506 as tb1_J204506"
        sql = sql & ",tb1.J204507 as tb1_J204507"
        sql = sql & ",tb1.J204508 as tb1_J204508"
        sql = sql & ",tb1.J204509 as tb1_J204509"
        sql = sql & ",tb1.J204510 as tb1_J204510"
        sql = sql & ",tb1.J204511 as tb1_J204511"
        sql = sql & ",tb1.J204512 as tb1_J204512"
        sql = sql & ",tb1.J204513 as tb1_J204513"
        sql = sql & ",tb1.J204514 as tb1_J204514"
        sql = sql & ",tb1.J204515 as tb1_J204515"
        ' The table is aliased tb1 so that the subquery in the conditions below can refer to the
        ' outer row's TCD and HCD. For each candidate row it looks up SEL in 保険者マスタ for that same
        ' pair. NENDO is compared as quoted text, while TCD, HCD and DIV are compared as numbers.
        ' If no master row exists for the pair, the subquery yields NULL. NULL = 1 is not true, so
        ' in the gikbn1 = 1 mode that record is not selected.
        sql = sql & " from JISY07001 as tb1"
        '健康センター自局分
        sql = sql & "  where tb1.NENDO = " & " '" & CType(FiscalYear, String) & "' "
        ' TCD is compared as an unquoted number, so PrefectureNumber is inserted with ToString and
        ' no padding. For example, 1 becomes "1", not "01".
        sql = sql & " " & " and " & " " & " tb1.TCD = " & " " & PrefectureNumber.ToString & " "
        ' gikbn1 picks the scope. When it is 0, only this insurer's records (HCD = InsurerNumber)
        ' match. When it is 1, every record whose insurer master row has SEL = 1 matches, whatever
        ' InsurerNumber holds. Any other value makes both branches false, so no record is cleared
        ' and the method still returns True.
        sql = sql & " " & " and " & " " & " (" & "(tb1.HCD = " & " " & InsurerNumber.ToString & " " & " and" & "  " & gikbn1.ToString + " = 0) or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD " & " and " & " HCD = tb1.HCD" & ") " & " = 1 " & " and" & "  " & gikbn1.ToString + "= 1)) "
        ' The literals 001 and 299 are numbers, so the leading zeros carry no meaning and the
        ' range is 1 to 299 inclusive. This bound applies in both gikbn1 modes, so a flagged
        ' insurer with an HCD outside it is still left alone.
        sql = sql & " " & " and " & " " & " tb1.HCD between 001 and 299 "
        ' 03 is the numeric value 3. Only records of this DIV are cleared; other DIV values for
        ' the same year and insurer keep their figures.
        sql = sql & " " & " and " & " " & " tb1.DIV = 03 "
        ' The select and all the updates sit in one Try, so a failure at any point goes through
        ' the same Catch and Finally. The where text is complete at this point and is not changed
        ' while the loop runs.
        Try
            ' The select runs once and the reader stays open for the whole loop. Rows are cleared
            ' in the order the reader returns them.
            reader = _database.ExecuteSql2(sql)
            ' When nothing matches, no update is sent and the method still reports success.
            If reader.HasRows = True Then
                ' Declared once outside the loop. The first assignment inside the loop replaces
                ' the whole string rather than appending to it, so each pass starts from a fresh
                ' UPDATE. Without that reset, every statement would carry the previous record's
                ' text in front of it.
                Dim sqlup As String
                '既存の内容をクリア
                Do While reader.Read = True
                    ' The SET list names exactly the item columns that the select lists, in the
                    ' same order. A column added to the table has to be added to both lists to be
                    ' cleared.
                    sqlup = "UPDATE JISY07001 SET "
                    '20200907変更 10.報告データ項目の確認処理及び画面から入力した数値・文字のマスク表示 ここから
                    sqlup = sqlup & " J100101 = ''"
                    ' The first assignment above has no leading comma and every later one starts
                    ' with one. An item moved to the front of this list must lose its comma, and a
                    ' new item added after it must have one, or the SET list is no longer valid
                    ' SQL.
                    sqlup = sqlup & ",J100102 = ''"
                    sqlup = sqlup & ",J100103 = ''"
                    sqlup = sqlup & ",J100104 = ''"
                    sqlup = sqlup & ",J100105 = ''"
                    sqlup = sqlup & ",J100106 = ''"
                    sqlup = sqlup & ",J100107 = ''"
                    sqlup = sqlup & ",J100108 = ''"
                    sqlup = sqlup & ",J100109 = ''"
                    sqlup = sqlup & ",J100110 = ''"
                    sqlup = sqlup & ",J100111 = ''"
                    sqlup = sqlup & ",J100112 = ''"
                    sqlup = sqlup & ",J100113 = ''"
                    sqlup = sqlup & ",J100114 = ''"
                    sqlup = sqlup & ",J100115 = ''"
                    sqlup = sqlup & ",J100201 = ''"
                    sqlup = sqlup & ",J100202 = ''"
                    sqlup = sqlup & ",J100203 = ''"
                    sqlup = sqlup & ",J100204 = ''"
                    sqlup = sqlup & ",J100205 = ''"
                    sqlup = sqlup & ",J100206 = ''"
                    sqlup = sqlup & ",J100207 = ''"
                    sqlup = sqlup & ",J100208 = ''"
                    sqlup = sqlup & ",J100209 = ''"
                    sqlup = sqlup & ",J100210 = ''"
                    sqlup = sqlup & ",J100211 = ''"
                    sqlup = sqlup & ",J100212 = ''"
                    sqlup = sqlup & ",J100213 = ''"
                    sqlup = sqlup & ",J100214 = ''"
                    sqlup = sqlup & ",J100215 = ''"
                    sqlup = sqlup & ",J100301 = ''"
                    sqlup = sqlup & ",J100302 = ''"
                    sqlup = sqlup & ",J100303 = ''"
                    sqlup = sqlup & ",J100304 = ''"
                    sqlup = sqlup & ",J100305 = ''"
                    sqlup = sqlup & ",J100306 = ''"
                    sqlup = sqlup & ",J100307 = ''"
                    sqlup = sqlup & ",J100308 = ''"
                    sqlup = sqlup & ",J100309 = ''"
                    sqlup = sqlup & ",J100310 = ''"
                    sqlup = sqlup & ",J100311 = ''"
                    sqlup = sqlup & ",J100312 = ''"
                    sqlup = sqlup & ",J100313 = ''"
                    sqlup = sqlup & ",J100314 = ''"
                    sqlup = sqlup & ",J100315 = ''"
                    sqlup = sqlup & ",J100401 = ''"
                    sqlup = sqlup & ",J100402 = ''"
                    sqlup = sqlup & ",J100403 = ''"
                    sqlup = sqlup & ",J100404 = ''"
                    sqlup = sqlup & ",J100405 = ''"
                    sqlup = sqlup & ",J100406 = ''"
                    sqlup = sqlup & ",J100407 = ''"
                    sqlup = sqlup & ",J100408 = ''"
                    sqlup = sqlup & ",J100409 = ''"
                    sqlup = sqlup & ",J100410 = ''"
                    sqlup = sqlup & ",J100411 = ''"
                    sqlup = sqlup & ",J100412 = ''"
                    sqlup = sqlup & ",J100413 = ''"
                    sqlup = sqlup & ",J100414 = ''"
                    sqlup = sqlup & ",J100415 = ''"
                    ' J1040 is cleared to '' like the J1001 to J1004 runs above. Whether a column
                    ' gets '' or 0 follows its prefix: J1001 to J1004 and J1040 are cleared as
                    ' text, while J1041, J1044 and J1045 are cleared as counts.
                    sqlup = sqlup & ",J104001 = ''"
                    sqlup = sqlup & ",J104002 = ''"
                    sqlup = sqlup & ",J104003 = ''"
                    sqlup = sqlup & ",J104004 = ''"
                    sqlup = sqlup & ",J104005 = ''"
                    sqlup = sqlup & ",J104006 = ''"
                    sqlup = sqlup & ",J104007 = ''"
                    sqlup = sqlup & ",J104008 = ''"
                    sqlup = sqlup & ",J104009 = ''"
                    sqlup = sqlup & ",J104010 = ''"
                    sqlup = sqlup & ",J104011 = ''"
                    sqlup = sqlup & ",J104012 = ''"
                    sqlup = sqlup & ",J104013 = ''"
                    sqlup = sqlup & ",J104014 = ''"
                    sqlup = sqlup & ",J104015 = ''"
                    '20200907変更 ここまで
                    sqlup = sqlup & ",J104101 =  " & CType(0, String)
                    ' CType(0, String) yields "0", so each count column receives the unquoted
                    ' numeric literal 0. This line, for example, adds ",J104102 =  0". The two
                    ' spaces after the equals sign make no difference to the SQL.
                    sqlup = sqlup & ",J104102 =  " & CType(0, String)
                    sqlup = sqlup & ",J104103 =  " & CType(0, String)
                    sqlup = sqlup & ",J104104 =  " & CType(0, String)
                    sqlup = sqlup & ",J104105 =  " & CType(0, String)
                    sqlup = sqlup & ",J104106 =  " & CType(0, String)
                    sqlup = sqlup & ",J104107 =  " & CType(0, String)
                    sqlup = sqlup & ",J104108 =  " & CType(0, String)
                    sqlup = sqlup & ",J104109 =  " & CType(0, String)
                    sqlup = sqlup & ",J104110 =  " & CType(0, String)
                    sqlup = sqlup & ",J104111 =  " & CType(0, String)
                    sqlup = sqlup & ",J104112 =  " & CType(0, String)
                    sqlup = sqlup & ",J104113 =  " & CType(0, String)
                    sqlup = sqlup & ",J104114 =  " & CType(0, String)
                    sqlup = sqlup & ",J104115 =  " & CType(0, String)
                    '243-4
                    sqlup = sqlup & ",J104401 =  " & CType(0, String)
                    ' The J1044 run gets the same 0 literal as the J1041 run. The order here
                    ' matches the select, but within one UPDATE the SET order has no effect on the
                    ' result, because each assignment is a constant and none depends on another
                    ' column.
                    sqlup = sqlup & ",J104402 =  " & CType(0, String)
                    sqlup = sqlup & ",J104403 =  " & CType(0, String)
                    sqlup = sqlup & ",J104404 =  " & CType(0, String)
                    sqlup = sqlup & ",J104405 =  " & CType(0, String)
                    sqlup = sqlup & ",J104406 =  " & CType(0, String)
                    sqlup = sqlup & ",J104407 =  " & CType(0, String)
                    sqlup = sqlup & ",J104408 =  " & CType(0, String)
                    sqlup = sqlup & ",J104409 =  " & CType(0, String)
                    sqlup = sqlup & ",J104410 =  " & CType(0, String)
                    sqlup = sqlup & ",J104411 =  " & CType(0, String)
                    sqlup = sqlup & ",J104412 =  " & CType(0, String)
                    sqlup = sqlup & ",J104413 =  " & CType(0, String)
                    sqlup = sqlup & ",J104414 =  " & CType(0, String)
                    sqlup = sqlup & ",J104415 =  " & CType(0, String)
                    '245
                    sqlup = sqlup & ",J104501 =  " & CType(0, String)
                    ' J1045 is the last count run of the first block. The J200101 line that
                    ' follows starts with a comma like any other item, so no extra separator is
                    ' needed where the two blocks meet.
                    sqlup = sqlup & ",J104502 =  " & CType(0, String)
                    sqlup = sqlup & ",J104503 =  " & CType(0, String)
                    sqlup = sqlup & ",J104504 =  " & CType(0, String)
                    sqlup = sqlup & ",J104505 =  " & CType(0, String)
                    sqlup = sqlup & ",J104506 =  " & CType(0, String)
                    sqlup = sqlup & ",J104507 =  " & CType(0, String)
                    sqlup = sqlup & ",J104508 =  " & CType(0, String)
                    sqlup = sqlup & ",J104509 =  " & CType(0, String)
                    sqlup = sqlup & ",J104510 =  " & CType(0, String)
                    sqlup = sqlup & ",J104511 =  " & CType(0, String)
                    sqlup = sqlup & ",J104512 =  " & CType(0, String)
                    sqlup = sqlup & ",J104513 =  " & CType(0, String)
                    sqlup = sqlup & ",J104514 =  " & CType(0, String)
                    sqlup = sqlup & ",J104515 =  " & CType(0, String)
                    '20200907変更 10.報告データ項目の確認処理及び画面から入力した数値・文字のマスク表示 ここから
                    sqlup = sqlup & ",J200101 = ''"
                    ' The second block begins. J2001 to J2004 are cleared to '' just as their J1
                    ' counterparts are, 60 columns in all, followed by the J2040 run below.
                    sqlup = sqlup & ",J200102 = ''"
                    sqlup = sqlup & ",J200103 = ''"
                    sqlup = sqlup & ",J200104 = ''"
                    sqlup = sqlup & ",J200105 = ''"
                    sqlup = sqlup & ",J200106 = ''"
                    sqlup = sqlup & ",J200107 = ''"
                    sqlup = sqlup & ",J200108 = ''"
                    sqlup = sqlup & ",J200109 = ''"
                    sqlup = sqlup & ",J200110 = ''"
                    sqlup = sqlup & ",J200111 = ''"
                    sqlup = sqlup & ",J200112 = ''"
                    sqlup = sqlup & ",J200113 = ''"
                    sqlup = sqlup & ",J200114 = ''"
                    sqlup = sqlup & ",J200115 = ''"
                    sqlup = sqlup & ",J200201 = ''"
                    sqlup = sqlup & ",J200202 = ''"
                    sqlup = sqlup & ",J200203 = ''"
                    sqlup = sqlup & ",J200204 = ''"
                    sqlup = sqlup & ",J200205 = ''"
                    sqlup = sqlup & ",J200206 = ''"
                    sqlup = sqlup & ",J200207 = ''"
                    sqlup = sqlup & ",J200208 = ''"
                    sqlup = sqlup & ",J200209 = ''"
                    sqlup = sqlup & ",J200210 = ''"
                    sqlup = sqlup & ",J200211 = ''"
                    sqlup = sqlup & ",J200212 = ''"
                    sqlup = sqlup & ",J200213 = ''"
                    sqlup = sqlup & ",J200214 = ''"
                    sqlup = sqlup & ",J200215 = ''"
                    sqlup = sqlup & ",J200301 = ''"
                    sqlup = sqlup & ",J200302 = ''"
                    sqlup = sqlup & ",J200303 = ''"
                    sqlup = sqlup & ",J200304 = ''"
                    sqlup = sqlup & ",J200305 = ''"
                    sqlup = sqlup & ",J200306 = ''"
                    sqlup = sqlup & ",J200307 = ''"
                    sqlup = sqlup & ",J200308 = ''"
                    sqlup = sqlup & ",J200309 = ''"
                    sqlup = sqlup & ",J200310 = ''"
                    sqlup = sqlup & ",J200311 = ''"
                    sqlup = sqlup & ",J200312 = ''"
                    sqlup = sqlup & ",J200313 = ''"
                    sqlup = sqlup & ",J200314 = ''"
                    sqlup = sqlup & ",J200315 = ''"
                    sqlup = sqlup & ",J200401 = ''"
                    sqlup = sqlup & ",J200402 = ''"
                    sqlup = sqlup & ",J200403 = ''"
                    sqlup = sqlup & ",J200404 = ''"
                    sqlup = sqlup & ",J200405 = ''"
                    sqlup = sqlup & ",J200406 = ''"
                    sqlup = sqlup & ",J200407 = ''"
                    sqlup = sqlup & ",J200408 = ''"
                    sqlup = sqlup & ",J200409 = ''"
                    sqlup = sqlup & ",J200410 = ''"
                    sqlup = sqlup & ",J200411 = ''"
                    sqlup = sqlup & ",J200412 = ''"
                    sqlup = sqlup & ",J200413 = ''"
                    sqlup = sqlup & ",J200414 = ''"
                    sqlup = sqlup & ",J200415 = ''"
                    ' J2040 closes the text part of the second block, mirroring J1040 in the
                    ' first, and brings the text columns cleared per record to 150.
                    sqlup = sqlup & ",J204001 = ''"
                    sqlup = sqlup & ",J204002 = ''"
                    sqlup = sqlup & ",J204003 = ''"
                    sqlup = sqlup & ",J204004 = ''"
                    sqlup = sqlup & ",J204005 = ''"
                    sqlup = sqlup & ",J204006 = ''"
                    sqlup = sqlup & ",J204007 = ''"
                    sqlup = sqlup & ",J204008 = ''"
                    sqlup = sqlup & ",J204009 = ''"
                    sqlup = sqlup & ",J204010 = ''"
                    sqlup = sqlup & ",J204011 = ''"
                    sqlup = sqlup & ",J204012 = ''"
                    sqlup = sqlup & ",J204013 = ''"
                    sqlup = sqlup & ",J204014 = ''"
                    sqlup = sqlup & ",J204015 = ''"
                    '20200907変更 ここまで
                    sqlup = sqlup & ",J204101 =  " & CType(0, String)
                    ' The second block's count runs start here: J2041, then J2044 and J2045, 45
                    ' columns set to 0, mirroring J1041, J1044 and J1045.
                    sqlup = sqlup & ",J204102 =  " & CType(0, String)
                    sqlup = sqlup & ",J204103 =  " & CType(0, String)
                    sqlup = sqlup & ",J204104 =  " & CType(0, String)
                    sqlup = sqlup & ",J204105 =  " & CType(0, String)
                    sqlup = sqlup & ",J204106 =  " & CType(0, String)
                    sqlup = sqlup & ",J204107 =  " & CType(0, String)
                    sqlup = sqlup & ",J204108 =  " & CType(0, String)
                    sqlup = sqlup & ",J204109 =  " & CType(0, String)
                    sqlup = sqlup & ",J204110 =  " & CType(0, String)
                    sqlup = sqlup & ",J204111 =  " & CType(0, String)
                    sqlup = sqlup & ",J204112 =  " & CType(0, String)
                    sqlup = sqlup & ",J204113 =  " & CType(0, String)
                    sqlup = sqlup & ",J204114 =  " & CType(0, String)
                    sqlup = sqlup & ",J204115 =  " & CType(0, String)
                    '243-4
                    sqlup = sqlup & ",J204401 =  " & CType(0, String)
                    ' The J2044 run, again with the bare 0 literal, placed right after J2041 as it
                    ' is in the select.
                    sqlup = sqlup & ",J204402 =  " & CType(0, String)
                    sqlup = sqlup & ",J204403 =  " & CType(0, String)
                    sqlup = sqlup & ",J204404 =  " & CType(0, String)
                    sqlup = sqlup & ",J204405 =  " & CType(0, String)
                    sqlup = sqlup & ",J204406 =  " & CType(0, String)
                    sqlup = sqlup & ",J204407 =  " & CType(0, String)
                    sqlup = sqlup & ",J204408 =  " & CType(0, String)
                    sqlup = sqlup & ",J204409 =  " & CType(0, String)
                    sqlup = sqlup & ",J204410 =  " & CType(0, String)
                    sqlup = sqlup & ",J204411 =  " & CType(0, String)
                    sqlup = sqlup & ",J204412 =  " & CType(0, String)
                    sqlup = sqlup & ",J204413 =  " & CType(0, String)
                    sqlup = sqlup & ",J204414 =  " & CType(0, String)
                    sqlup = sqlup & ",J204415 =  " & CType(0, String)
                    '245
                    sqlup = sqlup & ",J204501 =  " & CType(0, String)
                    sqlup = sqlup & ",J204502 =  " & CType(0, String)
                    sqlup = sqlup & ",J204503 =  " & CType(0, String)
                    sqlup = sqlup & ",J204504 =  " & CType(0, String)
                    sqlup = sqlup & ",J204505 =  " & CType(0, String)
                    sqlup = sqlup & ",J204506 =  " & CType(0, String)
                    sqlup = sqlup & ",J204507 =  " & CType(0, String)
                    sqlup = sqlup & ",J204508 =  " & CType(0, String)
                    sqlup = sqlup & ",J204509 =  " & CType(0, String)
                    sqlup = sqlup & ",J204510 =  " & CType(0, String)
                    sqlup = sqlup & ",J204511 =  " & CType(0, String)
                    sqlup = sqlup & ",J204512 =  " & CType(0, String)
                    sqlup = sqlup & ",J204513 =  " & CType(0, String)
                    sqlup = sqlup & ",J204514 =  " & CType(0, String)
                    ' J204515 ends the SET list. It has no trailing comma, and the where clause
                    ' appended next begins with a space, so the two join into valid SQL.
                    sqlup = sqlup & ",J204515 =  " & CType(0, String)
                    ' Each record is cleared by its own UPDATE keyed on PKSEQ, sent while the
                    ' reader is still positioned on that row. Nothing in this method rolls back
                    ' records already cleared if a later update fails, so an error part way
                    ' through leaves some records cleared and the rest untouched.
                    sqlup += " where PKSEQ = " & reader("tb1_PKSEQ") & ";"
                    ' Each call sends one complete UPDATE for one record, so the number of
                    ' statements equals the number of matched rows: three matching records mean
                    ' three calls. The key comes from the reader row as tb1_PKSEQ and is inserted
                    ' unquoted, so a PKSEQ of 57 gives " where PKSEQ = 57;" and the update touches
                    ' only rows with that key.
                    _database.ExecuteSql(sqlup)
                Loop
            End If
            ' This is reached after the last record is cleared, or right away when no record
            ' matched.
            J06004更CL1 = True
        Catch ex As Exception
            ' Every failure, whether in the select or in any update, is rethrown with the method
            ' name in front and the original kept as the inner exception. So the function ends
            ' with True or with an exception, never with False.
            Throw New Exception("J06004更CL1 " & ex.Message, ex)
        Finally
            ' The reader is Nothing if ExecuteSql2 itself threw. Otherwise it is disposed here on
            ' both the success and the error path, after all updates have run.
            If reader IsNot Nothing Then
                ' Dispose runs in the Finally. On the error path this happens before the wrapped
                ' exception leaves the method, and on the success path it happens after the return
                ' value has already been set to True.
                reader.Dispose()
            End If
        End Try

        ' Exit Function leaves with the value last assigned to J06004更CL1, which on this path is
        ' True. The exception path never reaches this line, because the Throw in the Catch ends
        ' the method once the Finally has run.
        Exit Function

    End Function
End Class
