' Clears a fixed block of stored figures in JISY07001A for one fiscal year, one prefecture and a
' chosen insurer scope. A select built from the class's FiscalYear, PrefectureNumber and
' InsurerNumber values and the gikbn1 switch finds the target rows. Each row found is rewritten by
' its own UPDATE keyed on PKSEQ, sent while the reader is still walking the result. The method
' returns True once the walk ends, wraps any failure in a new exception that carries the method
' name, and disposes the reader on every path.
Imports System.Data.Odbc

Partial Public Class ClsKousinJ

    ' 更生公費マスター

    Public Function J06005更CL1(ByVal gikbn1 As Integer) As Boolean

        ' Stays Nothing until ExecuteSql2 returns. This lets the Finally block tell whether there
        ' is a reader to dispose when the query itself fails.
        Dim tmpReader As OdbcDataReader = Nothing
        ' Becomes True only after every matched row has been updated. Because the Catch always
        ' rethrows, a caller sees either True or an exception and never receives False.
        Dim ret As Boolean = False
        ' Holds the select that picks the rows to clear. It is assembled piece by piece and
        ' executed once.
        Dim sql As String = ""

        ' Rebuilt from scratch for each row read, so no text from one row's UPDATE carries into
        ' the next.
        Dim updstr As String

        ' The select names 199 columns in all: PKSEQ; then NENDO, TUKI, TCD, HCD, DIV and CHKKEY;
        ' then the same 192 J columns that the UPDATE later sets. Each column is aliased with a
        ' tb1_ prefix.
        sql = "select "

        ' tb1_PKSEQ is the alias the loop uses to read each row's key back out of the reader.
        ' Renaming it here means changing the lookup in the UPDATE's WHERE as well.
        sql = sql + " tb1.PKSEQ as tb1_PKSEQ"   '' PKSEQ

        ' NENDO is the column the WHERE matches against FiscalYear, so every returned row carries
        ' that fiscal year.
        sql = sql + ",tb1.NENDO as tb1_NENDO"   '' 年度

        sql = sql + ",tb1.TUKI as tb1_TUKI"     '' 月

        ' TCD and HCD are the columns the WHERE ties to PrefectureNumber and InsurerNumber. They
        ' are also the columns the correlated lookup in 保険者マスタ joins on.
        sql = sql + ",tb1.TCD as tb1_TCD"       '' 都道府県

        sql = sql + ",tb1.HCD as tb1_HCD"       '' 保険者

        sql = sql + ",tb1.DIV as tb1_DIV"

        sql = sql + ",tb1.CHKKEY as tb1_CHKKEY"


        ' The J1001 to J1004 groups each run from suffix 01 to 15, fifteen columns per group. The
        ' UPDATE sets all sixty of them to an empty string literal.
        sql = sql + ",tb1.J100101 as tb1_J100101"

        sql = sql + ",tb1.J100102 as tb1_J100102"

        sql = sql + ",tb1.J100103 as tb1_J100103"

        sql = sql + ",tb1.J100104 as tb1_J100104"

        sql = sql + ",tb1.J100105 as tb1_J100105"

        sql = sql + ",tb1.J100106 as tb1_J100106"

        sql = sql + ",tb1.J100107 as tb1_J100107"

        sql = sql + ",tb1.J100108 as tb1_J100108"

        sql = sql + ",tb1.J100109 as tb1_J100109"

        sql = sql + ",tb1.J100110 as tb1_J100110"

        sql = sql + ",tb1.J100111 as tb1_J100111"

        sql = sql + ",tb1.J100112 as tb1_J100112"

        sql = sql + ",tb1.J100113 as tb1_J100113"

        sql = sql + ",tb1.J100114 as tb1_J100114"

        sql = sql + ",tb1.J100115 as tb1_J100115"

        sql = sql + ",tb1.J100201 as tb1_J100201"

        sql = sql + ",tb1.J100202 as tb1_J100202"

        sql = sql + ",tb1.J100203 as tb1_J100203"

        sql = sql + ",tb1.J100204 as tb1_J100204"

        sql = sql + ",tb1.J100205 as tb1_J100205"

        sql = sql + ",tb1.J100206 as tb1_J100206"

        sql = sql + ",tb1.J100207 as tb1_J100207"

        sql = sql + ",tb1.J100208 as tb1_J100208"

        sql = sql + ",tb1.J100209 as tb1_J100209"

        sql = sql + ",tb1.J100210 as tb1_J100210"

        sql = sql + ",tb1.J100211 as tb1_J100211"

        sql = sql + ",tb1.J100212 as tb1_J100212"

        sql = sql + ",tb1.J100213 as tb1_J100213"

        sql = sql + ",tb1.J100214 as tb1_J100214"

        sql = sql + ",tb1.J100215 as tb1_J100215"

        sql = sql + ",tb1.J100301 as tb1_J100301"

        sql = sql + ",tb1.J100302 as tb1_J100302"

        sql = sql + ",tb1.J100303 as tb1_J100303"

        sql = sql + ",tb1.J100304 as tb1_J100304"

        sql = sql + ",tb1.J100305 as tb1_J100305"

        sql = sql + ",tb1.J100306 as tb1_J100306"

        sql = sql + ",tb1.J100307 as tb1_J100307"

        sql = sql + ",tb1.J100308 as tb1_J100308"

        sql = sql + ",tb1.J100309 as tb1_J100309"

        sql = sql + ",tb1.J100310 as tb1_J100310"

        sql = sql + ",tb1.J100311 as tb1_J100311"

        sql = sql + ",tb1.J100312 as tb1_J100312"

        sql = sql + ",tb1.J100313 as tb1_J100313"

        sql = sql + ",tb1.J100314 as tb1_J100314"

        sql = sql + ",tb1.J100315 as tb1_J100315"

        sql = sql + ",tb1.J100401 as tb1_J100401"

        sql = sql + ",tb1.J100402 as tb1_J100402"

        sql = sql + ",tb1.J100403 as tb1_J100403"

        sql = sql + ",tb1.J100404 as tb1_J100404"

        sql = sql + ",tb1.J100405 as tb1_J100405"

        sql = sql + ",tb1.J100406 as tb1_J100406"

        sql = sql + ",tb1.J100407 as tb1_J100407"

        sql = sql + ",tb1.J100408 as tb1_J100408"

        sql = sql + ",tb1.J100409 as tb1_J100409"

        sql = sql + ",tb1.J100410 as tb1_J100410"

        sql = sql + ",tb1.J100411 as tb1_J100411"

        sql = sql + ",tb1.J100412 as tb1_J100412"

        sql = sql + ",tb1.J100413 as tb1_J100413"

        sql = sql + ",tb1.J100414 as tb1_J100414"

        sql = sql + ",tb1.J100415 as tb1_J100415"

        ' J1040 01 to 15 is the one group in the J104 range that the UPDATE sets to an empty
        ' string. The J1041, J1044 and J1045 groups that follow are set to the number 0 instead.
        sql = sql + ",tb1.J104001 as tb1_J104001"

        sql = sql + ",tb1.J104002 as tb1_J104002"

        sql = sql + ",tb1.J104003 as tb1_J104003"

        sql = sql + ",tb1.J104004 as tb1_J104004"

        sql = sql + ",tb1.J104005 as tb1_J104005"

        sql = sql + ",tb1.J104006 as tb1_J104006"

        sql = sql + ",tb1.J104007 as tb1_J104007"

        sql = sql + ",tb1.J104008 as tb1_J104008"

        sql = sql + ",tb1.J104009 as tb1_J104009"

        sql = sql + ",tb1.J104010 as tb1_J104010"

        sql = sql + ",tb1.J104011 as tb1_J104011"

        sql = sql + ",tb1.J104012 as tb1_J104012"

        sql = sql + ",tb1.J104013 as tb1_J104013"

        sql = sql + ",tb1.J104014 as tb1_J104014"

        sql = sql + ",tb1.J104015 as tb1_J104015"

        ' The J1041 group, fifteen columns, is one of the numerically zeroed groups in the UPDATE.
        sql = sql + ",tb1.J104101 as tb1_J104101"

        sql = sql + ",tb1.J104102 as tb1_J104102"

        sql = sql + ",tb1.J104103 as tb1_J104103"

        sql = sql + ",tb1.J104104 as tb1_J104104"

        sql = sql + ",tb1.J104105 as tb1_J104105"

        sql = sql + ",tb1.J104106 as tb1_J104106"

        sql = sql + ",tb1.J104107 as tb1_J104107"

        sql = sql + ",tb1.J104108 as tb1_J104108"

        sql = sql + ",tb1.J104109 as tb1_J104109"

        sql = sql + ",tb1.J104110 as tb1_J104110"

        sql = sql + ",tb1.J104111 as tb1_J104111"

        sql = sql + ",tb1.J104112 as tb1_J104112"

        sql = sql + ",tb1.J104113 as tb1_J104113"

        sql = sql + ",tb1.J104114 as tb1_J104114"

        sql = sql + ",tb1.J104115 as tb1_J104115"

        ' The J1044 group follows J1041 directly. Neither the select nor the UPDATE has a J1042 or
        ' J1043 group.
        sql = sql + ",tb1.J104401 as tb1_J104401"

        sql = sql + ",tb1.J104402 as tb1_J104402"

        sql = sql + ",tb1.J104403 as tb1_J104403"

        sql = sql + ",tb1.J104404 as tb1_J104404"

        sql = sql + ",tb1.J104405 as tb1_J104405"

        sql = sql + ",tb1.J104406 as tb1_J104406"

        sql = sql + ",tb1.J104407 as tb1_J104407"

        sql = sql + ",tb1.J104408 as tb1_J104408"

        sql = sql + ",tb1.J104409 as tb1_J104409"

        sql = sql + ",tb1.J104410 as tb1_J104410"

        sql = sql + ",tb1.J104411 as tb1_J104411"

        sql = sql + ",tb1.J104412 as tb1_J104412"

        sql = sql + ",tb1.J104413 as tb1_J104413"

        sql = sql + ",tb1.J104414 as tb1_J104414"

        sql = sql + ",tb1.J104415 as tb1_J104415"

        ' J1045 01 to 15 closes the J1 side: 120 J1 columns in total, eight groups of fifteen.
        sql = sql + ",tb1.J104501 as tb1_J104501"

        sql = sql + ",tb1.J104502 as tb1_J104502"

        sql = sql + ",tb1.J104503 as tb1_J104503"

        sql = sql + ",tb1.J104504 as tb1_J104504"

        sql = sql + ",tb1.J104505 as tb1_J104505"

        sql = sql + ",tb1.J104506 as tb1_J104506"

        sql = sql + ",tb1.J104507 as tb1_J104507"

        sql = sql + ",tb1.J104508 as tb1_J104508"

        sql = sql + ",tb1.J104509 as tb1_J104509"

        sql = sql + ",tb1.J104510 as tb1_J104510"

        sql = sql + ",tb1.J104511 as tb1_J104511"

        sql = sql + ",tb1.J104512 as tb1_J104512"

        sql = sql + ",tb1.J104513 as tb1_J104513"

        sql = sql + ",tb1.J104514 as tb1_J104514"

        sql = sql + ",tb1.J104515 as tb1_J104515"

        ' The J2 groups use suffixes 01 to 09, nine columns per group rather than fifteen. J2001
        ' to J2004 together hold 36 columns.
        sql = sql + ",tb1.J200101 as tb1_J200101"

        sql = sql + ",tb1.J200102 as tb1_J200102"

        sql = sql + ",tb1.J200103 as tb1_J200103"

        sql = sql + ",tb1.J200104 as tb1_J200104"

        sql = sql + ",tb1.J200105 as tb1_J200105"

        sql = sql + ",tb1.J200106 as tb1_J200106"

        sql = sql + ",tb1.J200107 as tb1_J200107"

        sql = sql + ",tb1.J200108 as tb1_J200108"

        sql = sql + ",tb1.J200109 as tb1_J200109"

        sql = sql + ",tb1.J200201 as tb1_J200201"

        sql = sql + ",tb1.J200202 as tb1_J200202"

        sql = sql + ",tb1.J200203 as tb1_J200203"

        sql = sql + ",tb1.J200204 as tb1_J200204"

        sql = sql + ",tb1.J200205 as tb1_J200205"

        sql = sql + ",tb1.J200206 as tb1_J200206"

        sql = sql + ",tb1.J200207 as tb1_J200207"

        sql = sql + ",tb1.J200208 as tb1_J200208"

        sql = sql + ",tb1.J200209 as tb1_J200209"

        sql = sql + ",tb1.J200301 as tb1_J200301"

        sql = sql + ",tb1.J200302 as tb1_J200302"

        sql = sql + ",tb1.J200303 as tb1_J200303"

        sql = sql + ",tb1.J200304 as tb1_J200304"

        sql = sql + ",tb1.J200305 as tb1_J200305"

        sql = sql + ",tb1.J200306 as tb1_J200306"

        sql = sql + ",tb1.J200307 as tb1_J200307"

        sql = sql + ",tb1.J200308 as tb1_J200308"

        sql = sql + ",tb1.J200309 as tb1_J200309"

        sql = sql + ",tb1.J200401 as tb1_J200401"

        sql = sql + ",tb1.J200402 as tb1_J200402"

        sql = sql + ",tb1.J200403 as tb1_J200403"

        sql = sql + ",tb1.J200404 as tb1_J200404"

        sql = sql + ",tb1.J200405 as tb1_J200405"

        sql = sql + ",tb1.J200406 as tb1_J200406"

        sql = sql + ",tb1.J200407 as tb1_J200407"

        sql = sql + ",tb1.J200408 as tb1_J200408"

        sql = sql + ",tb1.J200409 as tb1_J200409"

        ' J2040 mirrors J1040 with nine columns and is set to an empty string. J2041, J2044 and
        ' J2045 below are zeroed numerically, giving 72 J2 columns in eight groups of nine.
        sql = sql + ",tb1.J204001 as tb1_J204001"

        sql = sql + ",tb1.J204002 as tb1_J204002"

        sql = sql + ",tb1.J204003 as tb1_J204003"

        sql = sql + ",tb1.J204004 as tb1_J204004"

        sql = sql + ",tb1.J204005 as tb1_J204005"

        sql = sql + ",tb1.J204006 as tb1_J204006"

        sql = sql + ",tb1.J204007 as tb1_J204007"

        sql = sql + ",tb1.J204008 as tb1_J204008"

        sql = sql + ",tb1.J204009 as tb1_J204009"

        sql = sql + ",tb1.J204101 as tb1_J204101"

        sql = sql + ",tb1.J204102 as tb1_J204102"

        sql = sql + ",tb1.J204103 as tb1_J204103"

        sql = sql + ",tb1.J204104 as tb1_J204104"

        sql = sql + ",tb1.J204105 as tb1_J204105"

        sql = sql + ",tb1.J204106 as tb1_J204106"

        sql = sql + ",tb1.J204107 as tb1_J204107"

        sql = sql + ",tb1.J204108 as tb1_J204108"

        sql = sql + ",tb1.J204109 as tb1_J204109"

        sql = sql + ",tb1.J204401 as tb1_J204401"

        sql = sql + ",tb1.J204402 as tb1_J204402"

        sql = sql + ",tb1.J204403 as tb1_J204403"

        sql = sql + ",tb1.J204404 as tb1_J204404"

        sql = sql + ",tb1.J204405 as tb1_J204405"

        sql = sql + ",tb1.J204406 as tb1_J204406"

        sql = sql + ",tb1.J204407 as tb1_J204407"

        sql = sql + ",tb1.J204408 as tb1_J204408"

        sql = sql + ",tb1.J204409 as tb1_J204409"

        sql = sql + ",tb1.J204501 as tb1_J204501"

        sql = sql + ",tb1.J204502 as tb1_J204502"

        sql = sql + ",tb1.J204503 as tb1_J204503"

        sql = sql + ",tb1.J204504 as tb1_J204504"

        sql = sql + ",tb1.J204505 as tb1_J204505"

        sql = sql + ",tb1.J204506 as tb1_J204506"

        sql = sql + ",tb1.J204507 as tb1_J204507"

        sql = sql + ",tb1.J204508 as tb1_J204508"

        sql = sql + ",tb1.J204509 as tb1_J204509"

        ' Rows come only from JISY07001A. The range filter at the end of the WHERE keeps HCD
        ' between 1 and 299, because 001 is read as the plain number 1. Insurer codes outside that
        ' range are never touched, even when gikbn1 = 1 would pick them in 保険者マスタ.
        sql = sql + " from JISY07001A as tb1"
        ' NENDO must equal FiscalYear as a quoted literal and TCD must equal PrefectureNumber.
        ' gikbn1 is then pasted into the SQL as a switch. With 0 the text reads (tb1.HCD = n and 0
        ' = 0) or (... and 0= 1), so only insurer InsurerNumber matches. With 1 the first branch
        ' has 1 = 0, so only rows whose 保険者マスタ entry for the same TCD and HCD has SEL = 1 match. A
        ' missing entry gives NULL there and the row is excluded. Any other value falsifies both
        ' branches, selects nothing, and still returns True.
        sql = sql + "  where tb1.NENDO =  '" & FiscalYear & "' " _
                        & " and  tb1.TCD =  " & PrefectureNumber.ToString & " " _
                        & " and  ((tb1.HCD =  " & InsurerNumber.ToString & " " _
                        & " and   " & gikbn1.ToString & " = 0) " _
                        & "or ( " _
                        & "(select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1 " _
                        & " and   " & gikbn1.ToString & "= 1)) " _
                        & " and  tb1.HCD between 001 and 299 "

        ' The query and every UPDATE run inside one Try, so a failure at any row stops the loop
        ' there. This method starts no transaction of its own, so it does not undo UPDATEs already
        ' sent for earlier rows.
        Try

            ' ExecuteSql2 hands back the OdbcDataReader used below. The reader has to stay open
            ' through the loop, because each row's key is read from it just before that row's
            ' UPDATE.
            tmpReader = _database.ExecuteSql2(sql)

            ' With no matching rows the loop is skipped and control still reaches ret = True, so
            ' an empty selection counts as success.
            If tmpReader.HasRows = True Then

                ' Each Read advances to the next matched row, and one UPDATE is sent between
                ' reads. For example, five matched rows mean five separate UPDATE statements, each
                ' touching one row.
                Do While tmpReader.Read
                    ' Each statement sets the same 192 J columns that the select lists. The first
                    ' assignment has no leading comma and every later one starts with one, so any
                    ' reordering must keep the first entry comma-free.
                    updstr = "UPDATE JISY07001A SET "

                    ' Text-style columns get the two-quote literal '' in the SQL. The J1041,
                    ' J1044, J1045, J2041, J2044 and J2045 groups further down get an unquoted 0.
                    updstr = updstr + " J100101 = ''"                    '' 年度201804

                    updstr = updstr + ",J100102 = ''"                    '' 年度201805

                    updstr = updstr + ",J100103 = ''"                    '' 年度201806

                    updstr = updstr + ",J100104 = ''"                    '' 年度201807

                    updstr = updstr + ",J100105 = ''"                    '' 年度201808

                    updstr = updstr + ",J100106 = ''"                    '' 年度201809

                    updstr = updstr + ",J100107 = ''"                    '' 年度201810

                    updstr = updstr + ",J100108 = ''"                    '' 年度201811

                    updstr = updstr + ",J100109 = ''"                    '' 年度201812

                    updstr = updstr + ",J100110 = ''"                    '' 年度201901

                    updstr = updstr + ",J100111 = ''"                    '' 年度201902

                    updstr = updstr + ",J100112 = ''"                    '' 年度201903

                    updstr = updstr + ",J100113 = ''"                    '' 年度201904

                    updstr = updstr + ",J100114 = ''"                    '' 年度201905

                    updstr = updstr + ",J100115 = ''"                    '' 年度合計

                    ' J100201 to J100215 repeat the fifteen-column pattern of J1001 and are also
                    ' set to ''.
                    updstr = updstr + ",J100201 = ''"                    '' 年度201804

                    updstr = updstr + ",J100202 = ''"                    '' 年度201805

                    updstr = updstr + ",J100203 = ''"                    '' 年度201806

                    updstr = updstr + ",J100204 = ''"                    '' 年度201807

                    updstr = updstr + ",J100205 = ''"                    '' 年度201808

                    updstr = updstr + ",J100206 = ''"                    '' 年度201809

                    updstr = updstr + ",J100207 = ''"                    '' 年度201810

                    updstr = updstr + ",J100208 = ''"                    '' 年度201811

                    updstr = updstr + ",J100209 = ''"                    '' 年度201812

                    updstr = updstr + ",J100210 = ''"                    '' 年度201901

                    updstr = updstr + ",J100211 = ''"                    '' 年度201902

                    updstr = updstr + ",J100212 = ''"                    '' 年度201903

                    updstr = updstr + ",J100213 = ''"                    '' 年度201904

                    updstr = updstr + ",J100214 = ''"                    '' 年度201905

                    updstr = updstr + ",J100215 = ''"                    '' 年度合計

                    ' J1003 is the third fifteen-column J1 block set to ''.
                    updstr = updstr + ",J100301 = ''"                    '' 年度201804

                    updstr = updstr + ",J100302 = ''"                    '' 年度201805

                    updstr = updstr + ",J100303 = ''"                    '' 年度201806

                    updstr = updstr + ",J100304 = ''"                    '' 年度201807

                    updstr = updstr + ",J100305 = ''"                    '' 年度201808

                    updstr = updstr + ",J100306 = ''"                    '' 年度201809

                    updstr = updstr + ",J100307 = ''"                    '' 年度201810

                    updstr = updstr + ",J100308 = ''"                    '' 年度201811

                    updstr = updstr + ",J100309 = ''"                    '' 年度201812

                    updstr = updstr + ",J100310 = ''"                    '' 年度201901

                    updstr = updstr + ",J100311 = ''"                    '' 年度201902

                    updstr = updstr + ",J100312 = ''"                    '' 年度201903

                    updstr = updstr + ",J100313 = ''"                    '' 年度201904

                    updstr = updstr + ",J100314 = ''"                    '' 年度201905

                    updstr = updstr + ",J100315 = ''"                    '' 年度合計

                    ' J1004 is the last of the four fifteen-column J1 blocks set to ''.
                    updstr = updstr + ",J100401 = ''"                    '' 年度201804

                    updstr = updstr + ",J100402 = ''"                    '' 年度201805

                    updstr = updstr + ",J100403 = ''"                    '' 年度201806

                    updstr = updstr + ",J100404 = ''"                    '' 年度201807

                    updstr = updstr + ",J100405 = ''"                    '' 年度201808

                    updstr = updstr + ",J100406 = ''"                    '' 年度201809

                    updstr = updstr + ",J100407 = ''"                    '' 年度201810

                    updstr = updstr + ",J100408 = ''"                    '' 年度201811

                    updstr = updstr + ",J100409 = ''"                    '' 年度201812

                    updstr = updstr + ",J100410 = ''"                    '' 年度201901

                    updstr = updstr + ",J100411 = ''"                    '' 年度201902

                    updstr = updstr + ",J100412 = ''"                    '' 年度201903

                    updstr = updstr + ",J100413 = ''"                    '' 年度201904

                    updstr = updstr + ",J100414 = ''"                    '' 年度201905

                    updstr = updstr + ",J100415 = ''"                    '' 年度合計

                    ' From here to J104015 the J1040 group is also set to an empty string literal
                    ' rather than a number, unlike the J104 groups that follow it.
                    updstr = updstr + ",J104001 = ''"                    '' 医療費12ヵ月分平均（被保険者実人員）（現年度分）

                    updstr = updstr + ",J104002 = ''"                    '' 医療費12ヵ月分平均（被保険者実人員）（過年度分（滞納繰越分を除く））

                    updstr = updstr + ",J104003 = ''"                    '' 医療費12ヵ月分平均（被保険者実人員）（滞納繰越分）

                    updstr = updstr + ",J104004 = ''"                    '' 医療費12ヵ月分平均（被保険者実人員）（更正査定）

                    updstr = updstr + ",J104005 = ''"                    '' 医療費12ヵ月分平均（被保険者実人員）（合計）

                    updstr = updstr + ",J104006 = ''"                    '' 共同事業交付金（現年度分）

                    updstr = updstr + ",J104007 = ''"                    '' 共同事業交付金（過年度分（滞納繰越分を除く））

                    updstr = updstr + ",J104008 = ''"                    '' 共同事業交付金（滞納繰越分）

                    updstr = updstr + ",J104009 = ''"                    '' 共同事業交付金（更正査定）

                    updstr = updstr + ",J104010 = ''"                    '' 共同事業交付金（合計）

                    updstr = updstr + ",J104011 = ''"                    '' 基準準備額（現年度分）

                    updstr = updstr + ",J104012 = ''"                    '' 基準準備額（過年度分（滞納繰越分を除く））

                    updstr = updstr + ",J104013 = ''"                    '' 基準準備額（滞納繰越分）

                    updstr = updstr + ",J104014 = ''"                    '' 基準準備額（更正査定）

                    updstr = updstr + ",J104015 = ''"                    '' 基準準備額（合計）

                    ' Concatenating the integer 0 with & turns it into the text 0, so this piece
                    ' becomes ,J104101 =  0 with no quotes, a numeric zero in the SQL.
                    updstr = updstr + ",J104101 =  " & 0                    '' 医療費12ヵ月分平均（現年度分）

                    updstr = updstr + ",J104102 =  " & 0                    '' 医療費12ヵ月分平均（過年度分（滞納繰越分を除く））

                    updstr = updstr + ",J104103 =  " & 0                    '' 医療費12ヵ月分平均（滞納繰越分）

                    updstr = updstr + ",J104104 =  " & 0                    '' 医療費12ヵ月分平均（更正査定）

                    updstr = updstr + ",J104105 =  " & 0                    '' 医療費12ヵ月分平均（合計）

                    updstr = updstr + ",J104106 =  " & 0                    '' 財政安定化支援事業費拠出金（現年度分）

                    updstr = updstr + ",J104107 =  " & 0                    '' 財政安定化支援事業費拠出金（過年度分（滞納繰越分を除く））

                    updstr = updstr + ",J104108 =  " & 0                    '' 財政安定化支援事業費拠出金（滞納繰越分）

                    updstr = updstr + ",J104109 =  " & 0                    '' 財政安定化支援事業費拠出金（更正査定）

                    updstr = updstr + ",J104110 =  " & 0                    '' 財政安定化支援事業費拠出金（合計）

                    updstr = updstr + ",J104111 =  " & 0                    '' 後期高齢者支援金（現年度分）

                    updstr = updstr + ",J104112 =  " & 0                    '' 後期高齢者支援金（過年度分（滞納繰越分を除く））

                    updstr = updstr + ",J104113 =  " & 0                    '' 後期高齢者支援金（滞納繰越分）

                    updstr = updstr + ",J104114 =  " & 0                    '' 後期高齢者支援金（更正査定）

                    updstr = updstr + ",J104115 =  " & 0                    '' 後期高齢者支援金（合計）

                    ' J1044 01 to 15 is zeroed in the same & 0 form as J1041.
                    updstr = updstr + ",J104401 =  " & 0                    '' 介護納付金（現年度分）

                    updstr = updstr + ",J104402 =  " & 0                    '' 介護納付金（過年度分（滞納繰越分を除く））

                    updstr = updstr + ",J104403 =  " & 0                    '' 介護納付金（滞納繰越分）

                    updstr = updstr + ",J104404 =  " & 0                    '' 介護納付金（更正査定）

                    updstr = updstr + ",J104405 =  " & 0                    '' 介護納付金（合計）

                    updstr = updstr + ",J104406 =  " & 0                    '' 地方公務員共済組合拠出金（現年度分）

                    updstr = updstr + ",J104407 =  " & 0                    '' 地方公務員共済組合拠出金（過年度分（滞納繰越分を除く））

                    updstr = updstr + ",J104408 =  " & 0                    '' 地方公務員共済組合拠出金（滞納繰越分）

                    updstr = updstr + ",J104409 =  " & 0                    '' 地方公務員共済組合拠出金（更正査定）

                    updstr = updstr + ",J104410 =  " & 0                    '' 地方公務員共済組合拠出金（合計）

                    updstr = updstr + ",J104411 =  " & 0                    '' 都道府県分（現年度分）

                    updstr = updstr + ",J104412 =  " & 0                    '' 都道府県分（過年度分（滞納繰越分を除く））

                    updstr = updstr + ",J104413 =  " & 0                    '' 都道府県分（滞納繰越分）

                    updstr = updstr + ",J104414 =  " & 0                    '' 都道府県分（更正査定）

                    updstr = updstr + ",J104415 =  " & 0                    '' 都道府県分（合計）

                    ' J1045 01 to 15 is the last numerically zeroed J1 group; the J2 columns
                    ' follow.
                    updstr = updstr + ",J104501 =  " & 0                    '' 一般被保険者分（現年度分）

                    updstr = updstr + ",J104502 =  " & 0                    '' 一般被保険者分（過年度分（滞納繰越分を除く））

                    updstr = updstr + ",J104503 =  " & 0                    '' 一般被保険者分（滞納繰越分）

                    updstr = updstr + ",J104504 =  " & 0                    '' 一般被保険者分（更正査定）

                    updstr = updstr + ",J104505 =  " & 0                    '' 一般被保険者分（合計）

                    updstr = updstr + ",J104506 =  " & 0                    '' 退職被保険者等分（現年度分）

                    updstr = updstr + ",J104507 =  " & 0                    '' 退職被保険者等分（過年度分（滞納繰越分を除く））

                    updstr = updstr + ",J104508 =  " & 0                    '' 退職被保険者等分（滞納繰越分）

                    updstr = updstr + ",J104509 =  " & 0                    '' 退職被保険者等分（更正査定）

                    updstr = updstr + ",J104510 =  " & 0                    '' 退職被保険者等分（合計）

                    updstr = updstr + ",J104511 =  " & 0                    '' 加算額（現年度分）

                    updstr = updstr + ",J104512 =  " & 0                    '' 加算額（過年度分（滞納繰越分を除く））

                    updstr = updstr + ",J104513 =  " & 0                    '' 加算額（滞納繰越分）

                    updstr = updstr + ",J104514 =  " & 0                    '' 加算額（更正査定）

                    updstr = updstr + ",J104515 =  " & 0                    '' 加算額（合計）

                    ' The J2 part of the SET list covers suffixes 01 to 09 in each group, matching
                    ' the nine-column J2 groups in the select. J2001 through J2004 are set to ''.
                    updstr = updstr + ",J200101 = ''"                    '' 年度201804

                    updstr = updstr + ",J200102 = ''"                    '' 年度201805

                    updstr = updstr + ",J200103 = ''"                    '' 年度201806

                    updstr = updstr + ",J200104 = ''"                    '' 年度201807

                    updstr = updstr + ",J200105 = ''"                    '' 年度201808

                    updstr = updstr + ",J200106 = ''"                    '' 年度201809

                    updstr = updstr + ",J200107 = ''"                    '' 年度201810

                    updstr = updstr + ",J200108 = ''"                    '' 年度201811

                    updstr = updstr + ",J200109 = ''"                    '' 年度201812

                    ' J2002 01 to 09 is set to '' in the same way as J2001.
                    updstr = updstr + ",J200201 = ''"                    '' 年度201804

                    updstr = updstr + ",J200202 = ''"                    '' 年度201805

                    updstr = updstr + ",J200203 = ''"                    '' 年度201806

                    updstr = updstr + ",J200204 = ''"                    '' 年度201807

                    updstr = updstr + ",J200205 = ''"                    '' 年度201808

                    updstr = updstr + ",J200206 = ''"                    '' 年度201809

                    updstr = updstr + ",J200207 = ''"                    '' 年度201810

                    updstr = updstr + ",J200208 = ''"                    '' 年度201811

                    updstr = updstr + ",J200209 = ''"                    '' 年度201812

                    ' J2003 01 to 09 follows the same nine-column pattern.
                    updstr = updstr + ",J200301 = ''"                    '' 年度201804

                    updstr = updstr + ",J200302 = ''"                    '' 年度201805

                    updstr = updstr + ",J200303 = ''"                    '' 年度201806

                    updstr = updstr + ",J200304 = ''"                    '' 年度201807

                    updstr = updstr + ",J200305 = ''"                    '' 年度201808

                    updstr = updstr + ",J200306 = ''"                    '' 年度201809

                    updstr = updstr + ",J200307 = ''"                    '' 年度201810

                    updstr = updstr + ",J200308 = ''"                    '' 年度201811

                    updstr = updstr + ",J200309 = ''"                    '' 年度201812

                    ' J2004 01 to 09 is the last of the four J2 blocks set to ''.
                    updstr = updstr + ",J200401 = ''"                    '' 年度201804

                    updstr = updstr + ",J200402 = ''"                    '' 年度201805

                    updstr = updstr + ",J200403 = ''"                    '' 年度201806

                    updstr = updstr + ",J200404 = ''"                    '' 年度201807

                    updstr = updstr + ",J200405 = ''"                    '' 年度201808

                    updstr = updstr + ",J200406 = ''"                    '' 年度201809

                    updstr = updstr + ",J200407 = ''"                    '' 年度201810

                    updstr = updstr + ",J200408 = ''"                    '' 年度201811

                    updstr = updstr + ",J200409 = ''"                    '' 年度201812

                    ' J2040 01 to 09 is the J2 counterpart of J1040 and likewise receives an empty
                    ' string literal.
                    updstr = updstr + ",J204001 = ''"                    '' 医療費12ヵ月分平均（被保険者実人員）（現年度分）

                    updstr = updstr + ",J204002 = ''"                    '' 医療費12ヵ月分平均（被保険者実人員）（過年度分（滞納繰越分を除く））

                    updstr = updstr + ",J204003 = ''"                    '' 医療費12ヵ月分平均（被保険者実人員）（滞納繰越分）

                    updstr = updstr + ",J204004 = ''"                    '' 医療費12ヵ月分平均（被保険者実人員）（更正査定）

                    updstr = updstr + ",J204005 = ''"                    '' 医療費12ヵ月分平均（被保険者実人員）（合計）

                    updstr = updstr + ",J204006 = ''"                    '' 共同事業交付金（現年度分）

                    updstr = updstr + ",J204007 = ''"                    '' 共同事業交付金（過年度分（滞納繰越分を除く））

                    updstr = updstr + ",J204008 = ''"                    '' 共同事業交付金（滞納繰越分）

                    updstr = updstr + ",J204009 = ''"                    '' 共同事業交付金（更正査定）

                    ' J2041, J2044 and J2045 get a numeric 0 in the same & 0 form. These groups
                    ' stop at 09, so J104110 to J104115 and the like have no J2 counterparts in
                    ' this statement.
                    updstr = updstr + ",J204101 =  " & 0                    '' 医療費12ヵ月分平均（現年度分）

                    updstr = updstr + ",J204102 =  " & 0                    '' 医療費12ヵ月分平均（過年度分（滞納繰越分を除く））

                    updstr = updstr + ",J204103 =  " & 0                    '' 医療費12ヵ月分平均（滞納繰越分）

                    updstr = updstr + ",J204104 =  " & 0                    '' 医療費12ヵ月分平均（更正査定）

                    updstr = updstr + ",J204105 =  " & 0                    '' 医療費12ヵ月分平均（合計）

                    updstr = updstr + ",J204106 =  " & 0                    '' 財政安定化支援事業費拠出金（現年度分）

                    updstr = updstr + ",J204107 =  " & 0                    '' 財政安定化支援事業費拠出金（過年度分（滞納繰越分を除く））

                    updstr = updstr + ",J204108 =  " & 0                    '' 財政安定化支援事業費拠出金（滞納繰越分）

                    updstr = updstr + ",J204109 =  " & 0                    '' 財政安定化支援事業費拠出金（更正査定）

                    ' J2044 01 to 09 is zeroed like J1044, but over nine columns.
                    updstr = updstr + ",J204401 =  " & 0                    '' 介護納付金（現年度分）

                    updstr = updstr + ",J204402 =  " & 0                    '' 介護納付金（過年度分（滞納繰越分を除く））

                    updstr = updstr + ",J204403 =  " & 0                    '' 介護納付金（滞納繰越分）

                    updstr = updstr + ",J204404 =  " & 0                    '' 介護納付金（更正査定）

                    updstr = updstr + ",J204405 =  " & 0                    '' 介護納付金（合計）

                    updstr = updstr + ",J204406 =  " & 0                    '' 地方公務員共済組合拠出金（現年度分）

                    updstr = updstr + ",J204407 =  " & 0                    '' 地方公務員共済組合拠出金（過年度分（滞納繰越分を除く））

                    updstr = updstr + ",J204408 =  " & 0                    '' 地方公務員共済組合拠出金（滞納繰越分）

                    updstr = updstr + ",J204409 =  " & 0                    '' 地方公務員共済組合拠出金（更正査定）

                    ' J2045 01 to 09 ends the SET list. J204509 is the last assignment and is
                    ' followed directly by the WHERE appended below.
                    updstr = updstr + ",J204501 =  " & 0                    '' 一般被保険者分（現年度分）

                    updstr = updstr + ",J204502 =  " & 0                    '' 一般被保険者分（過年度分（滞納繰越分を除く））

                    updstr = updstr + ",J204503 =  " & 0                    '' 一般被保険者分（滞納繰越分）

                    updstr = updstr + ",J204504 =  " & 0                    '' 一般被保険者分（更正査定）

                    updstr = updstr + ",J204505 =  " & 0                    '' 一般被保険者分（合計）

                    updstr = updstr + ",J204506 =  " & 0                    '' 退職被保険者等分（現年度分）

                    updstr = updstr + ",J204507 =  " & 0                    '' 退職被保険者等分（過年度分（滞納繰越分を除く））

                    updstr = updstr + ",J204508 =  " & 0                    '' 退職被保険者等分（滞納繰越分）

                    updstr = updstr + ",J204509 =  " & 0                    '' 退職被保険者等分（更正査定）

                    ' The WHERE targets one row by the PKSEQ value read from the current reader
                    ' row, concatenated as text. A PKSEQ of 1234, for example, makes the statement
                    ' end with where PKSEQ = 1234;. The leading space before where separates it
                    ' from the last SET item.
                    updstr += " where PKSEQ = " & tmpReader("tb1_PKSEQ") & ";"
                    ' ExecuteSql runs the statement before the next Read. Any error it raises
                    ' leaves the loop and is wrapped by the Catch below.
                    _database.ExecuteSql(updstr)

                Loop

            End If

            ' Reached only when the select and every per-row UPDATE completed without an
            ' exception, including the case of zero matched rows.
            ret = True

        Catch ex As Exception
            ' The new message is the method name, a space and the original message, for example
            ' J06005更CL1 followed by the ODBC error text. The original exception is kept as
            ' InnerException, so its stack trace survives for the caller.
            Throw New Exception("J06005更CL1 " & ex.Message, ex)
        Finally
            ' Runs on success and failure alike. The Nothing check covers the case where
            ' ExecuteSql2 threw before any reader was assigned.
            If tmpReader IsNot Nothing Then
                ' Disposing the reader closes it and releases its result set once the loop or the
                ' failure is over.
                tmpReader.Dispose()
            End If
        End Try

        ' Because the Catch always throws, this line returns only True.
        Return ret

    End Function

End Class
