' Clears the H1 and H2 item columns of table HENY08011 for one fiscal year and prefecture.
' Depending on the integer switch, it clears them for the class's current insurer or for every
' insurer flagged in 保険者マスタ. The single method first reads the matching rows with one SELECT
' through _database.ExecuteSql2. While walking that reader, it builds and runs one UPDATE per row
' through _database.ExecuteSql, keyed on PKSEQ, blanking quoted item columns to an empty string
' and setting HGYO and numeric item columns to 0. The filter values come from the class members
' FiscalYear, PrefectureNumber and InsurerNumber, which the query reads at call time.
Imports BRINOVAN.Const.Cls〇害

Partial Public Class ClsKousinH

    '変数

    ''' <summary>
    ''' 広域連合市町村 更新区分1を超えている項目は"0"に洗い替え
    ''' </summary>
    Public Function H0701更CL1( _
                     ByVal gikbn1 As Integer) As Boolean

        ' Reader over the selected rows. It starts as Nothing so the Finally block can tell
        ' whether ExecuteSql2 ever returned one before disposing it.
        Dim Rs As Odbc.OdbcDataReader = Nothing
        Dim Sql As String = ""
        ' Holds one UPDATE statement at a time and is rebuilt from scratch for each row read, so
        ' no text carries over between rows.
        Dim RtnSQL As String = ""
        ' Stays False unless the whole select-and-update pass finishes, and any failure throws
        ' instead, so a caller only ever receives True.
        Dim RetBln As Boolean = False

        ' Each column is aliased with a tb1_ prefix, and the update loop looks values up by those
        ' aliases (tb1_PKSEQ, tb1_NENDO, tb1_TCD, tb1_HCD, tb1_DIV), so renaming an alias here
        ' means changing the matching Rs(...) lookup below.
        Sql = "select "
        Sql = Sql & " tb1.PKSEQ as tb1_PKSEQ"
        Sql = Sql & ",tb1.NENDO as tb1_NENDO"
        Sql = Sql & ",tb1.TUKI as tb1_TUKI"
        Sql = Sql & ",tb1.TCD as tb1_TCD"
        Sql = Sql & ",tb1.HCD as tb1_HCD"
        Sql = Sql & ",tb1.DIV as tb1_DIV"

        ' The item columns follow a fixed pattern: a group prefix (H1001 to H1004, H1040, HGYO1,
        ' H1041 to H1043, H1046, H1047) followed by a two-digit suffix 01 to 09, giving nine
        ' columns per group.
        Sql = Sql & ",tb1.H100101 as tb1_H100101"
        Sql = Sql & ",tb1.H100102 as tb1_H100102"
        Sql = Sql & ",tb1.H100103 as tb1_H100103"
        Sql = Sql & ",tb1.H100104 as tb1_H100104"
        Sql = Sql & ",tb1.H100105 as tb1_H100105"
        Sql = Sql & ",tb1.H100106 as tb1_H100106"
        Sql = Sql & ",tb1.H100107 as tb1_H100107"
        Sql = Sql & ",tb1.H100108 as tb1_H100108"
        Sql = Sql & ",tb1.H100109 as tb1_H100109"
        Sql = Sql & ",tb1.H100201 as tb1_H100201"
        Sql = Sql & ",tb1.H100202 as tb1_H100202"
        Sql = Sql & ",tb1.H100203 as tb1_H100203"
        Sql = Sql & ",tb1.H100204 as tb1_H100204"
        Sql = Sql & ",tb1.H100205 as tb1_H100205"
        Sql = Sql & ",tb1.H100206 as tb1_H100206"
        Sql = Sql & ",tb1.H100207 as tb1_H100207"
        Sql = Sql & ",tb1.H100208 as tb1_H100208"
        Sql = Sql & ",tb1.H100209 as tb1_H100209"
        Sql = Sql & ",tb1.H100301 as tb1_H100301"
        Sql = Sql & ",tb1.H100302 as tb1_H100302"
        Sql = Sql & ",tb1.H100303 as tb1_H100303"
        Sql = Sql & ",tb1.H100304 as tb1_H100304"
        Sql = Sql & ",tb1.H100305 as tb1_H100305"
        Sql = Sql & ",tb1.H100306 as tb1_H100306"
        Sql = Sql & ",tb1.H100307 as tb1_H100307"
        Sql = Sql & ",tb1.H100308 as tb1_H100308"
        Sql = Sql & ",tb1.H100309 as tb1_H100309"
        Sql = Sql & ",tb1.H100401 as tb1_H100401"
        Sql = Sql & ",tb1.H100402 as tb1_H100402"
        Sql = Sql & ",tb1.H100403 as tb1_H100403"
        Sql = Sql & ",tb1.H100404 as tb1_H100404"
        Sql = Sql & ",tb1.H100405 as tb1_H100405"
        Sql = Sql & ",tb1.H100406 as tb1_H100406"
        Sql = Sql & ",tb1.H100407 as tb1_H100407"
        Sql = Sql & ",tb1.H100408 as tb1_H100408"
        Sql = Sql & ",tb1.H100409 as tb1_H100409"
        Sql = Sql & ",tb1.H104001 as tb1_H104001"
        Sql = Sql & ",tb1.H104002 as tb1_H104002"
        Sql = Sql & ",tb1.H104003 as tb1_H104003"
        Sql = Sql & ",tb1.H104004 as tb1_H104004"
        Sql = Sql & ",tb1.H104005 as tb1_H104005"
        Sql = Sql & ",tb1.H104006 as tb1_H104006"
        Sql = Sql & ",tb1.H104007 as tb1_H104007"
        Sql = Sql & ",tb1.H104008 as tb1_H104008"
        Sql = Sql & ",tb1.H104009 as tb1_H104009"
        Sql = Sql & ",tb1.HGYO101 as tb1_HGYO101"
        Sql = Sql & ",tb1.HGYO102 as tb1_HGYO102"
        Sql = Sql & ",tb1.HGYO103 as tb1_HGYO103"
        Sql = Sql & ",tb1.HGYO104 as tb1_HGYO104"
        Sql = Sql & ",tb1.HGYO105 as tb1_HGYO105"
        Sql = Sql & ",tb1.HGYO106 as tb1_HGYO106"
        Sql = Sql & ",tb1.HGYO107 as tb1_HGYO107"
        Sql = Sql & ",tb1.HGYO108 as tb1_HGYO108"
        Sql = Sql & ",tb1.HGYO109 as tb1_HGYO109"
        Sql = Sql & ",tb1.H104101 as tb1_H104101"
        Sql = Sql & ",tb1.H104102 as tb1_H104102"
        Sql = Sql & ",tb1.H104103 as tb1_H104103"
        Sql = Sql & ",tb1.H104104 as tb1_H104104"
        Sql = Sql & ",tb1.H104105 as tb1_H104105"
        Sql = Sql & ",tb1.H104106 as tb1_H104106"
        Sql = Sql & ",tb1.H104107 as tb1_H104107"
        Sql = Sql & ",tb1.H104108 as tb1_H104108"
        Sql = Sql & ",tb1.H104109 as tb1_H104109"
        Sql = Sql & ",tb1.H104201 as tb1_H104201"
        Sql = Sql & ",tb1.H104202 as tb1_H104202"
        Sql = Sql & ",tb1.H104203 as tb1_H104203"
        Sql = Sql & ",tb1.H104204 as tb1_H104204"
        Sql = Sql & ",tb1.H104205 as tb1_H104205"
        Sql = Sql & ",tb1.H104206 as tb1_H104206"
        Sql = Sql & ",tb1.H104207 as tb1_H104207"
        Sql = Sql & ",tb1.H104208 as tb1_H104208"
        Sql = Sql & ",tb1.H104209 as tb1_H104209"
        Sql = Sql & ",tb1.H104301 as tb1_H104301"
        Sql = Sql & ",tb1.H104302 as tb1_H104302"
        Sql = Sql & ",tb1.H104303 as tb1_H104303"
        Sql = Sql & ",tb1.H104304 as tb1_H104304"
        Sql = Sql & ",tb1.H104305 as tb1_H104305"
        Sql = Sql & ",tb1.H104306 as tb1_H104306"
        Sql = Sql & ",tb1.H104307 as tb1_H104307"
        Sql = Sql & ",tb1.H104308 as tb1_H104308"
        Sql = Sql & ",tb1.H104309 as tb1_H104309"
        Sql = Sql & ",tb1.H104601 as tb1_H104601"
        Sql = Sql & ",tb1.H104602 as tb1_H104602"
        Sql = Sql & ",tb1.H104603 as tb1_H104603"
        Sql = Sql & ",tb1.H104604 as tb1_H104604"
        Sql = Sql & ",tb1.H104605 as tb1_H104605"
        Sql = Sql & ",tb1.H104606 as tb1_H104606"
        Sql = Sql & ",tb1.H104607 as tb1_H104607"
        Sql = Sql & ",tb1.H104608 as tb1_H104608"
        Sql = Sql & ",tb1.H104609 as tb1_H104609"
        Sql = Sql & ",tb1.H104701 as tb1_H104701"
        Sql = Sql & ",tb1.H104702 as tb1_H104702"
        Sql = Sql & ",tb1.H104703 as tb1_H104703"
        Sql = Sql & ",tb1.H104704 as tb1_H104704"
        Sql = Sql & ",tb1.H104705 as tb1_H104705"
        Sql = Sql & ",tb1.H104706 as tb1_H104706"
        Sql = Sql & ",tb1.H104707 as tb1_H104707"
        Sql = Sql & ",tb1.H104708 as tb1_H104708"
        Sql = Sql & ",tb1.H104709 as tb1_H104709"
        ' The H2 block repeats exactly the same groups and suffixes as the H1 block, with 2 in
        ' place of 1 in each prefix.
        Sql = Sql & ",tb1.H200101 as tb1_H200101"
        Sql = Sql & ",tb1.H200102 as tb1_H200102"
        Sql = Sql & ",tb1.H200103 as tb1_H200103"
        Sql = Sql & ",tb1.H200104 as tb1_H200104"
        Sql = Sql & ",tb1.H200105 as tb1_H200105"
        Sql = Sql & ",tb1.H200106 as tb1_H200106"
        Sql = Sql & ",tb1.H200107 as tb1_H200107"
        Sql = Sql & ",tb1.H200108 as tb1_H200108"
        Sql = Sql & ",tb1.H200109 as tb1_H200109"
        Sql = Sql & ",tb1.H200201 as tb1_H200201"
        Sql = Sql & ",tb1.H200202 as tb1_H200202"
        Sql = Sql & ",tb1.H200203 as tb1_H200203"
        Sql = Sql & ",tb1.H200204 as tb1_H200204"
        Sql = Sql & ",tb1.H200205 as tb1_H200205"
        Sql = Sql & ",tb1.H200206 as tb1_H200206"
        Sql = Sql & ",tb1.H200207 as tb1_H200207"
        Sql = Sql & ",tb1.H200208 as tb1_H200208"
        Sql = Sql & ",tb1.H200209 as tb1_H200209"
        Sql = Sql & ",tb1.H200301 as tb1_H200301"
        Sql = Sql & ",tb1.H200302 as tb1_H200302"
        Sql = Sql & ",tb1.H200303 as tb1_H200303"
        Sql = Sql & ",tb1.H200304 as tb1_H200304"
        Sql = Sql & ",tb1.H200305 as tb1_H200305"
        Sql = Sql & ",tb1.H200306 as tb1_H200306"
        Sql = Sql & ",tb1.H200307 as tb1_H200307"
        Sql = Sql & ",tb1.H200308 as tb1_H200308"
        Sql = Sql & ",tb1.H200309 as tb1_H200309"
        Sql = Sql & ",tb1.H200401 as tb1_H200401"
        Sql = Sql & ",tb1.H200402 as tb1_H200402"
        Sql = Sql & ",tb1.H200403 as tb1_H200403"
        Sql = Sql & ",tb1.H200404 as tb1_H200404"
        Sql = Sql & ",tb1.H200405 as tb1_H200405"
        Sql = Sql & ",tb1.H200406 as tb1_H200406"
        Sql = Sql & ",tb1.H200407 as tb1_H200407"
        Sql = Sql & ",tb1.H200408 as tb1_H200408"
        Sql = Sql & ",tb1.H200409 as tb1_H200409"
        Sql = Sql & ",tb1.H204001 as tb1_H204001"
        Sql = Sql & ",tb1.H204002 as tb1_H204002"
        Sql = Sql & ",tb1.H204003 as tb1_H204003"
        Sql = Sql & ",tb1.H204004 as tb1_H204004"
        Sql = Sql & ",tb1.H204005 as tb1_H204005"
        Sql = Sql & ",tb1.H204006 as tb1_H204006"
        Sql = Sql & ",tb1.H204007 as tb1_H204007"
        Sql = Sql & ",tb1.H204008 as tb1_H204008"
        Sql = Sql & ",tb1.H204009 as tb1_H204009"
        Sql = Sql & ",tb1.HGYO201 as tb1_HGYO201"
        Sql = Sql & ",tb1.HGYO202 as tb1_HGYO202"
        Sql = Sql & ",tb1.HGYO203 as tb1_HGYO203"
        Sql = Sql & ",tb1.HGYO204 as tb1_HGYO204"
        Sql = Sql & ",tb1.HGYO205 as tb1_HGYO205"
        Sql = Sql & ",tb1.HGYO206 as tb1_HGYO206"
        Sql = Sql & ",tb1.HGYO207 as tb1_HGYO207"
        Sql = Sql & ",tb1.HGYO208 as tb1_HGYO208"
        Sql = Sql & ",tb1.HGYO209 as tb1_HGYO209"
        Sql = Sql & ",tb1.H204101 as tb1_H204101"
        Sql = Sql & ",tb1.H204102 as tb1_H204102"
        Sql = Sql & ",tb1.H204103 as tb1_H204103"
        Sql = Sql & ",tb1.H204104 as tb1_H204104"
        Sql = Sql & ",tb1.H204105 as tb1_H204105"
        Sql = Sql & ",tb1.H204106 as tb1_H204106"
        Sql = Sql & ",tb1.H204107 as tb1_H204107"
        Sql = Sql & ",tb1.H204108 as tb1_H204108"
        Sql = Sql & ",tb1.H204109 as tb1_H204109"
        Sql = Sql & ",tb1.H204201 as tb1_H204201"
        Sql = Sql & ",tb1.H204202 as tb1_H204202"
        Sql = Sql & ",tb1.H204203 as tb1_H204203"
        Sql = Sql & ",tb1.H204204 as tb1_H204204"
        Sql = Sql & ",tb1.H204205 as tb1_H204205"
        Sql = Sql & ",tb1.H204206 as tb1_H204206"
        Sql = Sql & ",tb1.H204207 as tb1_H204207"
        Sql = Sql & ",tb1.H204208 as tb1_H204208"
        Sql = Sql & ",tb1.H204209 as tb1_H204209"
        Sql = Sql & ",tb1.H204301 as tb1_H204301"
        Sql = Sql & ",tb1.H204302 as tb1_H204302"
        Sql = Sql & ",tb1.H204303 as tb1_H204303"
        Sql = Sql & ",tb1.H204304 as tb1_H204304"
        Sql = Sql & ",tb1.H204305 as tb1_H204305"
        Sql = Sql & ",tb1.H204306 as tb1_H204306"
        Sql = Sql & ",tb1.H204307 as tb1_H204307"
        Sql = Sql & ",tb1.H204308 as tb1_H204308"
        Sql = Sql & ",tb1.H204309 as tb1_H204309"
        Sql = Sql & ",tb1.H204601 as tb1_H204601"
        Sql = Sql & ",tb1.H204602 as tb1_H204602"
        Sql = Sql & ",tb1.H204603 as tb1_H204603"
        Sql = Sql & ",tb1.H204604 as tb1_H204604"
        Sql = Sql & ",tb1.H204605 as tb1_H204605"
        Sql = Sql & ",tb1.H204606 as tb1_H204606"
        Sql = Sql & ",tb1.H204607 as tb1_H204607"
        Sql = Sql & ",tb1.H204608 as tb1_H204608"
        Sql = Sql & ",tb1.H204609 as tb1_H204609"
        Sql = Sql & ",tb1.H204701 as tb1_H204701"
        Sql = Sql & ",tb1.H204702 as tb1_H204702"
        Sql = Sql & ",tb1.H204703 as tb1_H204703"
        Sql = Sql & ",tb1.H204704 as tb1_H204704"
        Sql = Sql & ",tb1.H204705 as tb1_H204705"
        Sql = Sql & ",tb1.H204706 as tb1_H204706"
        Sql = Sql & ",tb1.H204707 as tb1_H204707"
        Sql = Sql & ",tb1.H204708 as tb1_H204708"
        Sql = Sql & ",tb1.H204709 as tb1_H204709"
        ' The filter that follows refers to 保険者マスタ through a correlated subquery on the row's own
        ' TCD and HCD. An insurer with no master row gives NULL there, and NULL = 1 is not true,
        ' so such rows are dropped when gikbn1 is 1.
        Sql = Sql & " from HENY08011 as tb1"
        ' NENDO is compared as a quoted text literal, while TCD and HCD are compared as bare
        ' numbers. gikbn1 is spliced into both OR branches so that at most one can hold: with
        ' InsurerNumber 5 and gikbn1 0 the test reads (HCD = 5 and 0 = 0) or (SEL = 1 and 0 = 1),
        ' selecting only insurer 5. With gikbn1 1 it reads (HCD = 5 and 1 = 0) or (SEL = 1 and 1 =
        ' 1), selecting every insurer of the prefecture whose master SEL is 1. Any other value
        ' makes both branches false.
        Sql = Sql & "  where tb1.NENDO =  '" & FiscalYear & "' " & _
                    " and  tb1.TCD =  " & PrefectureNumber.ToString & " " & _
                    " and  ((tb1.HCD =  " & InsurerNumber.ToString & " " & _
                    " and   " & gikbn1.ToString & " = 0) " & _
                    "or ( " & _
                    "(select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD) " & _
                    " = 1  " & _
                    "and   " & gikbn1.ToString & "= 1)) "

        ' Everything from running the query to the last update sits in one Try, so a failure on
        ' any row stops the loop. Updates already issued for earlier rows are not undone by this
        ' method.
        Try
            ' ExecuteSql2 returns an ODBC data reader over the selected rows, and that reader
            ' stays open while the updates below run through ExecuteSql.
            Rs = _database.ExecuteSql2(Sql)
            ' When nothing matches, for example gikbn1 other than 0 or 1 or no rows for the year,
            ' the loop is skipped and the method still reaches RetBln = True.
            If Rs.HasRows = True Then

                ' Each Read advances to the next selected row, and every row yields exactly one
                ' UPDATE, so N matched rows cause N separate statements.
                While Rs.Read()

                    ' Plain assignment rather than += discards the statement left over from the
                    ' previous row.
                    RtnSQL = "UPDATE HENY08011 SET "

                    ' NENDO, TCD, HCD and DIV are written back with the values just read from the
                    ' same row, so these columns keep their content. NENDO is re-quoted as text,
                    ' and the other three are inserted unquoted, matching how the filter treats
                    ' TCD and HCD.
                    RtnSQL += " NENDO =  '" & Rs("tb1_NENDO") & "'"
                    RtnSQL += ",TCD =  " & Rs("tb1_TCD")
                    RtnSQL += ",HCD =  " & Rs("tb1_HCD")
                    RtnSQL += ",DIV =  " & Rs("tb1_DIV")

                    ' The H1 groups H1001 to H1004 and H1040 are set to an empty quoted string,
                    ' not to NULL or 0.
                    RtnSQL += ",H100101 =  ''"
                    RtnSQL += ",H100102 =  ''"
                    RtnSQL += ",H100103 =  ''"
                    RtnSQL += ",H100104 =  ''"
                    RtnSQL += ",H100105 =  ''"
                    RtnSQL += ",H100106 =  ''"
                    RtnSQL += ",H100107 =  ''"
                    RtnSQL += ",H100108 =  ''"
                    RtnSQL += ",H100109 =  ''"
                    RtnSQL += ",H100201 =  ''"
                    RtnSQL += ",H100202 =  ''"
                    RtnSQL += ",H100203 =  ''"
                    RtnSQL += ",H100204 =  ''"
                    RtnSQL += ",H100205 =  ''"
                    RtnSQL += ",H100206 =  ''"
                    RtnSQL += ",H100207 =  ''"
                    RtnSQL += ",H100208 =  ''"
                    RtnSQL += ",H100209 =  ''"
                    RtnSQL += ",H100301 =  ''"
                    RtnSQL += ",H100302 =  ''"
                    RtnSQL += ",H100303 =  ''"
                    RtnSQL += ",H100304 =  ''"
                    RtnSQL += ",H100305 =  ''"
                    RtnSQL += ",H100306 =  ''"
                    RtnSQL += ",H100307 =  ''"
                    RtnSQL += ",H100308 =  ''"
                    RtnSQL += ",H100309 =  ''"
                    RtnSQL += ",H100401 =  ''"
                    RtnSQL += ",H100402 =  ''"
                    RtnSQL += ",H100403 =  ''"
                    RtnSQL += ",H100404 =  ''"
                    RtnSQL += ",H100405 =  ''"
                    RtnSQL += ",H100406 =  ''"
                    RtnSQL += ",H100407 =  ''"
                    RtnSQL += ",H100408 =  ''"
                    RtnSQL += ",H100409 =  ''"
                    RtnSQL += ",H104001 =  ''"
                    RtnSQL += ",H104002 =  ''"
                    RtnSQL += ",H104003 =  ''"
                    RtnSQL += ",H104004 =  ''"
                    RtnSQL += ",H104005 =  ''"
                    RtnSQL += ",H104006 =  ''"
                    RtnSQL += ",H104007 =  ''"
                    RtnSQL += ",H104008 =  ''"
                    RtnSQL += ",H104009 =  ''"
                    ' From HGYO1 onward, the H1 groups HGYO1, H1041 to H1043, H1046 and H1047 are
                    ' set to the number 0. The & 0 & "" concatenation only turns the integer 0
                    ' into the text 0 inside the statement.
                    RtnSQL += ",HGYO101 =  " & 0 & ""
                    RtnSQL += ",HGYO102 =  " & 0 & ""
                    RtnSQL += ",HGYO103 =  " & 0 & ""
                    RtnSQL += ",HGYO104 =  " & 0 & ""
                    RtnSQL += ",HGYO105 =  " & 0 & ""
                    RtnSQL += ",HGYO106 =  " & 0 & ""
                    RtnSQL += ",HGYO107 =  " & 0 & ""
                    RtnSQL += ",HGYO108 =  " & 0 & ""
                    RtnSQL += ",HGYO109 =  " & 0 & ""
                    RtnSQL += ",H104101 =  " & 0 & ""
                    RtnSQL += ",H104102 =  " & 0 & ""
                    RtnSQL += ",H104103 =  " & 0 & ""
                    RtnSQL += ",H104104 =  " & 0 & ""
                    RtnSQL += ",H104105 =  " & 0 & ""
                    RtnSQL += ",H104106 =  " & 0 & ""
                    RtnSQL += ",H104107 =  " & 0 & ""
                    RtnSQL += ",H104108 =  " & 0 & ""
                    RtnSQL += ",H104109 =  " & 0 & ""
                    RtnSQL += ",H104201 =  " & 0 & ""
                    RtnSQL += ",H104202 =  " & 0 & ""
                    RtnSQL += ",H104203 =  " & 0 & ""
                    RtnSQL += ",H104204 =  " & 0 & ""
                    RtnSQL += ",H104205 =  " & 0 & ""
                    RtnSQL += ",H104206 =  " & 0 & ""
                    RtnSQL += ",H104207 =  " & 0 & ""
                    RtnSQL += ",H104208 =  " & 0 & ""
                    RtnSQL += ",H104209 =  " & 0 & ""
                    RtnSQL += ",H104301 =  " & 0 & ""
                    RtnSQL += ",H104302 =  " & 0 & ""
                    RtnSQL += ",H104303 =  " & 0 & ""
                    RtnSQL += ",H104304 =  " & 0 & ""
                    RtnSQL += ",H104305 =  " & 0 & ""
                    RtnSQL += ",H104306 =  " & 0 & ""
                    RtnSQL += ",H104307 =  " & 0 & ""
                    RtnSQL += ",H104308 =  " & 0 & ""
                    RtnSQL += ",H104309 =  " & 0 & ""
                    RtnSQL += ",H104601 =  " & 0 & ""
                    RtnSQL += ",H104602 =  " & 0 & ""
                    RtnSQL += ",H104603 =  " & 0 & ""
                    RtnSQL += ",H104604 =  " & 0 & ""
                    RtnSQL += ",H104605 =  " & 0 & ""
                    RtnSQL += ",H104606 =  " & 0 & ""
                    RtnSQL += ",H104607 =  " & 0 & ""
                    RtnSQL += ",H104608 =  " & 0 & ""
                    RtnSQL += ",H104609 =  " & 0 & ""
                    RtnSQL += ",H104701 =  " & 0 & ""
                    RtnSQL += ",H104702 =  " & 0 & ""
                    RtnSQL += ",H104703 =  " & 0 & ""
                    RtnSQL += ",H104704 =  " & 0 & ""
                    RtnSQL += ",H104705 =  " & 0 & ""
                    RtnSQL += ",H104706 =  " & 0 & ""
                    RtnSQL += ",H104707 =  " & 0 & ""
                    RtnSQL += ",H104708 =  " & 0 & ""
                    RtnSQL += ",H104709 =  " & 0 & ""

                    ' The H2 block mirrors the H1 split: groups H2001 to H2004 and H2040 become
                    ' empty strings.
                    RtnSQL += ",H200101 =  ''"
                    RtnSQL += ",H200102 =  ''"
                    RtnSQL += ",H200103 =  ''"
                    RtnSQL += ",H200104 =  ''"
                    RtnSQL += ",H200105 =  ''"
                    RtnSQL += ",H200106 =  ''"
                    RtnSQL += ",H200107 =  ''"
                    RtnSQL += ",H200108 =  ''"
                    RtnSQL += ",H200109 =  ''"
                    RtnSQL += ",H200201 =  ''"
                    RtnSQL += ",H200202 =  ''"
                    RtnSQL += ",H200203 =  ''"
                    RtnSQL += ",H200204 =  ''"
                    RtnSQL += ",H200205 =  ''"
                    RtnSQL += ",H200206 =  ''"
                    RtnSQL += ",H200207 =  ''"
                    RtnSQL += ",H200208 =  ''"
                    RtnSQL += ",H200209 =  ''"
                    RtnSQL += ",H200301 =  ''"
                    RtnSQL += ",H200302 =  ''"
                    RtnSQL += ",H200303 =  ''"
                    RtnSQL += ",H200304 =  ''"
                    RtnSQL += ",H200305 =  ''"
                    RtnSQL += ",H200306 =  ''"
                    RtnSQL += ",H200307 =  ''"
                    RtnSQL += ",H200308 =  ''"
                    RtnSQL += ",H200309 =  ''"
                    RtnSQL += ",H200401 =  ''"
                    RtnSQL += ",H200402 =  ''"
                    RtnSQL += ",H200403 =  ''"
                    RtnSQL += ",H200404 =  ''"
                    RtnSQL += ",H200405 =  ''"
                    RtnSQL += ",H200406 =  ''"
                    RtnSQL += ",H200407 =  ''"
                    RtnSQL += ",H200408 =  ''"
                    RtnSQL += ",H200409 =  ''"
                    RtnSQL += ",H204001 =  ''"
                    RtnSQL += ",H204002 =  ''"
                    RtnSQL += ",H204003 =  ''"
                    RtnSQL += ",H204004 =  ''"
                    RtnSQL += ",H204005 =  ''"
                    RtnSQL += ",H204006 =  ''"
                    RtnSQL += ",H204007 =  ''"
                    RtnSQL += ",H204008 =  ''"
                    RtnSQL += ",H204009 =  ''"
                    ' HGYO2, H2041 to H2043, H2046 and H2047 become 0, matching the numeric part
                    ' of the H1 block.
                    RtnSQL += ",HGYO201 =  " & 0 & ""
                    RtnSQL += ",HGYO202 =  " & 0 & ""
                    RtnSQL += ",HGYO203 =  " & 0 & ""
                    RtnSQL += ",HGYO204 =  " & 0 & ""
                    RtnSQL += ",HGYO205 =  " & 0 & ""
                    RtnSQL += ",HGYO206 =  " & 0 & ""
                    RtnSQL += ",HGYO207 =  " & 0 & ""
                    RtnSQL += ",HGYO208 =  " & 0 & ""
                    RtnSQL += ",HGYO209 =  " & 0 & ""
                    RtnSQL += ",H204101 =  " & 0 & ""
                    RtnSQL += ",H204102 =  " & 0 & ""
                    RtnSQL += ",H204103 =  " & 0 & ""
                    RtnSQL += ",H204104 =  " & 0 & ""
                    RtnSQL += ",H204105 =  " & 0 & ""
                    RtnSQL += ",H204106 =  " & 0 & ""
                    RtnSQL += ",H204107 =  " & 0 & ""
                    RtnSQL += ",H204108 =  " & 0 & ""
                    RtnSQL += ",H204109 =  " & 0 & ""
                    RtnSQL += ",H204201 =  " & 0 & ""
                    RtnSQL += ",H204202 =  " & 0 & ""
                    RtnSQL += ",H204203 =  " & 0 & ""
                    RtnSQL += ",H204204 =  " & 0 & ""
                    RtnSQL += ",H204205 =  " & 0 & ""
                    RtnSQL += ",H204206 =  " & 0 & ""
                    RtnSQL += ",H204207 =  " & 0 & ""
                    RtnSQL += ",H204208 =  " & 0 & ""
                    RtnSQL += ",H204209 =  " & 0 & ""
                    RtnSQL += ",H204301 =  " & 0 & ""
                    RtnSQL += ",H204302 =  " & 0 & ""
                    RtnSQL += ",H204303 =  " & 0 & ""
                    RtnSQL += ",H204304 =  " & 0 & ""
                    RtnSQL += ",H204305 =  " & 0 & ""
                    RtnSQL += ",H204306 =  " & 0 & ""
                    RtnSQL += ",H204307 =  " & 0 & ""
                    RtnSQL += ",H204308 =  " & 0 & ""
                    RtnSQL += ",H204309 =  " & 0 & ""
                    RtnSQL += ",H204601 =  " & 0 & ""
                    RtnSQL += ",H204602 =  " & 0 & ""
                    RtnSQL += ",H204603 =  " & 0 & ""
                    RtnSQL += ",H204604 =  " & 0 & ""
                    RtnSQL += ",H204605 =  " & 0 & ""
                    RtnSQL += ",H204606 =  " & 0 & ""
                    RtnSQL += ",H204607 =  " & 0 & ""
                    RtnSQL += ",H204608 =  " & 0 & ""
                    RtnSQL += ",H204609 =  " & 0 & ""
                    RtnSQL += ",H204701 =  " & 0 & ""
                    RtnSQL += ",H204702 =  " & 0 & ""
                    RtnSQL += ",H204703 =  " & 0 & ""
                    RtnSQL += ",H204704 =  " & 0 & ""
                    RtnSQL += ",H204705 =  " & 0 & ""
                    RtnSQL += ",H204706 =  " & 0 & ""
                    RtnSQL += ",H204707 =  " & 0 & ""
                    RtnSQL += ",H204708 =  " & 0 & ""
                    RtnSQL += ",H204709 =  " & 0 & ""

                    ' The WHERE uses only PKSEQ, so each statement targets the rows carrying the
                    ' PKSEQ value just read from the reader.
                    RtnSQL += " where PKSEQ = " & Rs("tb1_PKSEQ") & ";"

                    ' The update runs immediately, one round trip per row, while the reader is
                    ' still positioned on that row. Its return value is not examined.
                    _database.ExecuteSql(RtnSQL)

                End While

            End If

            ' Reached only when the select and every update finished without an exception,
            ' including the case of zero matched rows.
            RetBln = True

        Catch ex As Exception
            ' Any failure is rethrown with the method name prefixed to the message and the
            ' original exception kept as InnerException, so the caller can see which step failed.
            Throw New Exception("H0701更CL1 " + ex.Message, ex)
        Finally
            ' Rs is still Nothing if ExecuteSql2 itself failed, hence the check. Otherwise the
            ' reader is disposed whether the loop finished or threw.
            If Rs IsNot Nothing Then
                Rs.Dispose()
            End If

        End Try

        ' Always True when reached, since every failure path leaves through the Throw above.
        Return RetBln

    End Function

End Class
