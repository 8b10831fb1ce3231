Imports System.Web
Imports System.Web.UI
Imports System.Data.Odbc

Partial Public Class ClsKousinH

    ''' <summary>
    ''' H0703更CL1
    ''' </summary>
    ''' <param name="gikbn1">区分</param>
    ''' <returns>bool</returns>
    Public Function H0703更CL1(ByVal gikbn1 As Integer) As Boolean

        'データ取得用
        Dim dataReader As OdbcDataReader = Nothing
        ' Becomes True only after every matching row has been updated. Any failure is rethrown
        ' instead of returning False, so a call that returns always returns True.
        Dim flag As Boolean = False

        'HENY08031の更新
        Dim sql As String = "select "
        ' PKSEQ is the key for each row's update. The other columns are read so the totals that
        ' are kept can be written back with their current values.
        sql += " tb1.PKSEQ as tb1_PKSEQ"
        ' NENDO is compared with FiscalYear as a quoted literal in the where clause, and the
        ' update also wraps it in quotes, so both statements treat the column as text. For
        ' example, a FiscalYear of X adds the condition tb1.NENDO =  'X' to the filter.
        sql += ",tb1.NENDO as tb1_NENDO"
        ' TUKI is read here but never appears in the update, so it keeps its stored value.
        sql += ",tb1.TUKI as tb1_TUKI"
        ' TCD is compared with PrefectureNumber without quotes, so it is matched as a number. The
        ' correlated subquery in the where clause reads tb1.TCD from the same row, so the master
        ' lookup uses that row's own TCD.
        sql += ",tb1.TCD as tb1_TCD"
        ' HCD has two roles in the filter. With gikbn1 = 0 it must equal InsurerNumber. With
        ' gikbn1 = 1 it is the second key into 保険者マスタ, along with TCD, so a row matches only when
        ' its own (TCD, HCD) pair has SEL = 1 in the master.
        sql += ",tb1.HCD as tb1_HCD"
        ' DIV plays no part in the filter. It is read so the update can write the same value back
        ' without quotes, next to the other identifying columns.
        sql += ",tb1.DIV as tb1_DIV"
        ' The H1 and H2 groups use the same column suffixes. The update blanks, zeroes or keeps
        ' each suffix the same way in both groups.
        sql += ",tb1.H100101 as tb1_H100101"
        ' Blocks H1001xx through H1004xx each run from suffix 01 to 09, nine columns per block.
        ' The update sets every one of them to an empty string, so the values read here do not
        ' change the outcome.
        sql += ",tb1.H100102 as tb1_H100102"
        sql += ",tb1.H100103 as tb1_H100103"
        sql += ",tb1.H100104 as tb1_H100104"
        sql += ",tb1.H100105 as tb1_H100105"
        sql += ",tb1.H100106 as tb1_H100106"
        sql += ",tb1.H100107 as tb1_H100107"
        sql += ",tb1.H100108 as tb1_H100108"
        sql += ",tb1.H100109 as tb1_H100109"
        ' Block H1003xx is blanked like the two blocks before it.
        sql += ",tb1.H100201 as tb1_H100201"
        sql += ",tb1.H100202 as tb1_H100202"
        sql += ",tb1.H100203 as tb1_H100203"
        sql += ",tb1.H100204 as tb1_H100204"
        sql += ",tb1.H100205 as tb1_H100205"
        sql += ",tb1.H100206 as tb1_H100206"
        sql += ",tb1.H100207 as tb1_H100207"
        sql += ",tb1.H100208 as tb1_H100208"
        sql += ",tb1.H100209 as tb1_H100209"
        sql += ",tb1.H100301 as tb1_H100301"
        sql += ",tb1.H100302 as tb1_H100302"
        sql += ",tb1.H100303 as tb1_H100303"
        sql += ",tb1.H100304 as tb1_H100304"
        sql += ",tb1.H100305 as tb1_H100305"
        sql += ",tb1.H100306 as tb1_H100306"
        sql += ",tb1.H100307 as tb1_H100307"
        sql += ",tb1.H100308 as tb1_H100308"
        sql += ",tb1.H100309 as tb1_H100309"
        ' H1004xx is the last of the four leading H1 blocks that the update blanks.
        sql += ",tb1.H100401 as tb1_H100401"
        sql += ",tb1.H100402 as tb1_H100402"
        sql += ",tb1.H100403 as tb1_H100403"
        sql += ",tb1.H100404 as tb1_H100404"
        sql += ",tb1.H100405 as tb1_H100405"
        sql += ",tb1.H100406 as tb1_H100406"
        sql += ",tb1.H100407 as tb1_H100407"
        sql += ",tb1.H100408 as tb1_H100408"
        sql += ",tb1.H100409 as tb1_H100409"
        ' Block 1040 is the last H1 block the update turns into empty strings. Every block after
        ' it, up to 1049, is written without quotes and is either zeroed or written back.
        sql += ",tb1.H104001 as tb1_H104001"
        sql += ",tb1.H104002 as tb1_H104002"
        sql += ",tb1.H104003 as tb1_H104003"
        sql += ",tb1.H104004 as tb1_H104004"
        sql += ",tb1.H104005 as tb1_H104005"
        sql += ",tb1.H104006 as tb1_H104006"
        sql += ",tb1.H104007 as tb1_H104007"
        sql += ",tb1.H104008 as tb1_H104008"
        sql += ",tb1.H104009 as tb1_H104009"
        ' Block 1041 is one of the four H1 blocks (1041, 1043, 1046 and 1047) that the update sets
        ' to 0, whatever value is read here.
        sql += ",tb1.H104101 as tb1_H104101"
        sql += ",tb1.H104102 as tb1_H104102"
        sql += ",tb1.H104103 as tb1_H104103"
        sql += ",tb1.H104104 as tb1_H104104"
        sql += ",tb1.H104105 as tb1_H104105"
        sql += ",tb1.H104106 as tb1_H104106"
        sql += ",tb1.H104107 as tb1_H104107"
        sql += ",tb1.H104108 as tb1_H104108"
        sql += ",tb1.H104109 as tb1_H104109"
        ' Block 1043 is zeroed by the update, the same way as 1041.
        sql += ",tb1.H104301 as tb1_H104301"
        sql += ",tb1.H104302 as tb1_H104302"
        sql += ",tb1.H104303 as tb1_H104303"
        sql += ",tb1.H104304 as tb1_H104304"
        sql += ",tb1.H104305 as tb1_H104305"
        sql += ",tb1.H104306 as tb1_H104306"
        sql += ",tb1.H104307 as tb1_H104307"
        sql += ",tb1.H104308 as tb1_H104308"
        sql += ",tb1.H104309 as tb1_H104309"
        ' Block 1044 is the first block whose read values matter. The update copies each H1044xx
        ' value from this row into its own SET clause, so these nine columns come through the
        ' reset unchanged.
        sql += ",tb1.H104401 as tb1_H104401"
        sql += ",tb1.H104402 as tb1_H104402"
        sql += ",tb1.H104403 as tb1_H104403"
        sql += ",tb1.H104404 as tb1_H104404"
        sql += ",tb1.H104405 as tb1_H104405"
        sql += ",tb1.H104406 as tb1_H104406"
        sql += ",tb1.H104407 as tb1_H104407"
        sql += ",tb1.H104408 as tb1_H104408"
        sql += ",tb1.H104409 as tb1_H104409"
        ' Blocks 1046 and 1047 are zeroed. Across the H1 group the pattern is: blank 1001 to 1004
        ' and 1040, zero 1041, 1043, 1046 and 1047, and keep 1044, 1048 and 1049.
        sql += ",tb1.H104601 as tb1_H104601"
        sql += ",tb1.H104602 as tb1_H104602"
        sql += ",tb1.H104603 as tb1_H104603"
        sql += ",tb1.H104604 as tb1_H104604"
        sql += ",tb1.H104605 as tb1_H104605"
        sql += ",tb1.H104606 as tb1_H104606"
        sql += ",tb1.H104607 as tb1_H104607"
        sql += ",tb1.H104608 as tb1_H104608"
        sql += ",tb1.H104609 as tb1_H104609"
        sql += ",tb1.H104701 as tb1_H104701"
        sql += ",tb1.H104702 as tb1_H104702"
        sql += ",tb1.H104703 as tb1_H104703"
        sql += ",tb1.H104704 as tb1_H104704"
        sql += ",tb1.H104705 as tb1_H104705"
        sql += ",tb1.H104706 as tb1_H104706"
        sql += ",tb1.H104707 as tb1_H104707"
        sql += ",tb1.H104708 as tb1_H104708"
        sql += ",tb1.H104709 as tb1_H104709"
        ' Blocks 1048 and 1049 are kept in the same way as 1044. A stored 7 in H104801 is read
        ' here, written as H104801 =  7, and stays 7.
        sql += ",tb1.H104801 as tb1_H104801"
        sql += ",tb1.H104802 as tb1_H104802"
        sql += ",tb1.H104803 as tb1_H104803"
        sql += ",tb1.H104804 as tb1_H104804"
        sql += ",tb1.H104805 as tb1_H104805"
        sql += ",tb1.H104806 as tb1_H104806"
        sql += ",tb1.H104807 as tb1_H104807"
        sql += ",tb1.H104808 as tb1_H104808"
        sql += ",tb1.H104809 as tb1_H104809"
        sql += ",tb1.H104901 as tb1_H104901"
        sql += ",tb1.H104902 as tb1_H104902"
        sql += ",tb1.H104903 as tb1_H104903"
        sql += ",tb1.H104904 as tb1_H104904"
        sql += ",tb1.H104905 as tb1_H104905"
        sql += ",tb1.H104906 as tb1_H104906"
        sql += ",tb1.H104907 as tb1_H104907"
        sql += ",tb1.H104908 as tb1_H104908"
        sql += ",tb1.H104909 as tb1_H104909"
        ' The H2 group starts here and repeats the H1 suffixes one for one. H2001xx pairs with
        ' H1001xx and is blanked in the same way.
        sql += ",tb1.H200101 as tb1_H200101"
        sql += ",tb1.H200102 as tb1_H200102"
        sql += ",tb1.H200103 as tb1_H200103"
        sql += ",tb1.H200104 as tb1_H200104"
        sql += ",tb1.H200105 as tb1_H200105"
        sql += ",tb1.H200106 as tb1_H200106"
        sql += ",tb1.H200107 as tb1_H200107"
        sql += ",tb1.H200108 as tb1_H200108"
        sql += ",tb1.H200109 as tb1_H200109"
        sql += ",tb1.H200201 as tb1_H200201"
        sql += ",tb1.H200202 as tb1_H200202"
        sql += ",tb1.H200203 as tb1_H200203"
        sql += ",tb1.H200204 as tb1_H200204"
        sql += ",tb1.H200205 as tb1_H200205"
        sql += ",tb1.H200206 as tb1_H200206"
        sql += ",tb1.H200207 as tb1_H200207"
        sql += ",tb1.H200208 as tb1_H200208"
        sql += ",tb1.H200209 as tb1_H200209"
        sql += ",tb1.H200301 as tb1_H200301"
        sql += ",tb1.H200302 as tb1_H200302"
        sql += ",tb1.H200303 as tb1_H200303"
        sql += ",tb1.H200304 as tb1_H200304"
        sql += ",tb1.H200305 as tb1_H200305"
        sql += ",tb1.H200306 as tb1_H200306"
        sql += ",tb1.H200307 as tb1_H200307"
        sql += ",tb1.H200308 as tb1_H200308"
        sql += ",tb1.H200309 as tb1_H200309"
        ' H2004xx closes the four leading H2 blocks that are blanked, matching H1004xx.
        sql += ",tb1.H200401 as tb1_H200401"
        sql += ",tb1.H200402 as tb1_H200402"
        sql += ",tb1.H200403 as tb1_H200403"
        sql += ",tb1.H200404 as tb1_H200404"
        sql += ",tb1.H200405 as tb1_H200405"
        sql += ",tb1.H200406 as tb1_H200406"
        sql += ",tb1.H200407 as tb1_H200407"
        sql += ",tb1.H200408 as tb1_H200408"
        sql += ",tb1.H200409 as tb1_H200409"
        ' H2040xx is the last H2 block blanked to an empty string, matching H1040xx.
        sql += ",tb1.H204001 as tb1_H204001"
        sql += ",tb1.H204002 as tb1_H204002"
        sql += ",tb1.H204003 as tb1_H204003"
        sql += ",tb1.H204004 as tb1_H204004"
        sql += ",tb1.H204005 as tb1_H204005"
        sql += ",tb1.H204006 as tb1_H204006"
        sql += ",tb1.H204007 as tb1_H204007"
        sql += ",tb1.H204008 as tb1_H204008"
        sql += ",tb1.H204009 as tb1_H204009"
        ' H2041xx and H2043xx mirror H1041xx and H1043xx, and the update sets them to 0.
        sql += ",tb1.H204101 as tb1_H204101"
        sql += ",tb1.H204102 as tb1_H204102"
        sql += ",tb1.H204103 as tb1_H204103"
        sql += ",tb1.H204104 as tb1_H204104"
        sql += ",tb1.H204105 as tb1_H204105"
        sql += ",tb1.H204106 as tb1_H204106"
        sql += ",tb1.H204107 as tb1_H204107"
        sql += ",tb1.H204108 as tb1_H204108"
        sql += ",tb1.H204109 as tb1_H204109"
        sql += ",tb1.H204301 as tb1_H204301"
        sql += ",tb1.H204302 as tb1_H204302"
        sql += ",tb1.H204303 as tb1_H204303"
        sql += ",tb1.H204304 as tb1_H204304"
        sql += ",tb1.H204305 as tb1_H204305"
        sql += ",tb1.H204306 as tb1_H204306"
        sql += ",tb1.H204307 as tb1_H204307"
        sql += ",tb1.H204308 as tb1_H204308"
        sql += ",tb1.H204309 as tb1_H204309"
        ' H2044xx, like H1044xx, is selected so that each value can be written back unchanged.
        sql += ",tb1.H204401 as tb1_H204401"
        sql += ",tb1.H204402 as tb1_H204402"
        sql += ",tb1.H204403 as tb1_H204403"
        sql += ",tb1.H204404 as tb1_H204404"
        sql += ",tb1.H204405 as tb1_H204405"
        sql += ",tb1.H204406 as tb1_H204406"
        sql += ",tb1.H204407 as tb1_H204407"
        sql += ",tb1.H204408 as tb1_H204408"
        sql += ",tb1.H204409 as tb1_H204409"
        ' H2046xx and H2047xx are zeroed, mirroring the H1 blocks with the same suffixes.
        sql += ",tb1.H204601 as tb1_H204601"
        sql += ",tb1.H204602 as tb1_H204602"
        sql += ",tb1.H204603 as tb1_H204603"
        sql += ",tb1.H204604 as tb1_H204604"
        sql += ",tb1.H204605 as tb1_H204605"
        sql += ",tb1.H204606 as tb1_H204606"
        sql += ",tb1.H204607 as tb1_H204607"
        sql += ",tb1.H204608 as tb1_H204608"
        sql += ",tb1.H204609 as tb1_H204609"
        sql += ",tb1.H204701 as tb1_H204701"
        sql += ",tb1.H204702 as tb1_H204702"
        sql += ",tb1.H204703 as tb1_H204703"
        sql += ",tb1.H204704 as tb1_H204704"
        sql += ",tb1.H204705 as tb1_H204705"
        sql += ",tb1.H204706 as tb1_H204706"
        sql += ",tb1.H204707 as tb1_H204707"
        sql += ",tb1.H204708 as tb1_H204708"
        sql += ",tb1.H204709 as tb1_H204709"
        ' H2048xx and H2049xx are carried from this row into the update. After the reset they hold
        ' the same values they held before.
        sql += ",tb1.H204801 as tb1_H204801"
        sql += ",tb1.H204802 as tb1_H204802"
        sql += ",tb1.H204803 as tb1_H204803"
        sql += ",tb1.H204804 as tb1_H204804"
        sql += ",tb1.H204805 as tb1_H204805"
        sql += ",tb1.H204806 as tb1_H204806"
        sql += ",tb1.H204807 as tb1_H204807"
        sql += ",tb1.H204808 as tb1_H204808"
        sql += ",tb1.H204809 as tb1_H204809"
        sql += ",tb1.H204901 as tb1_H204901"
        sql += ",tb1.H204902 as tb1_H204902"
        sql += ",tb1.H204903 as tb1_H204903"
        sql += ",tb1.H204904 as tb1_H204904"
        sql += ",tb1.H204905 as tb1_H204905"
        sql += ",tb1.H204906 as tb1_H204906"
        sql += ",tb1.H204907 as tb1_H204907"
        sql += ",tb1.H204908 as tb1_H204908"
        sql += ",tb1.H204909 as tb1_H204909"
        ' The alias tb1 is used in two ways. The correlated subquery refers to tb1.TCD and
        ' tb1.HCD, and each column alias starts with tb1_, which is the name every reader lookup
        ' in the loop uses. If the alias or any column alias is renamed, each
        ' dataReader("tb1_...") lookup must be changed to match.
        sql += " from HENY08031 as tb1"
        ' The gikbn1 value is placed into the SQL as a literal, so the database picks the branch.
        ' With gikbn1 = 0 the second branch reads "0= 1" and fails, so only rows whose HCD equals
        ' InsurerNumber match. With gikbn1 = 1 the first branch reads "1 = 0" and fails, so every
        ' insurer in the prefecture whose 保険者マスタ row has SEL = 1 matches. With any other value
        ' neither branch holds, no row is selected, and the method still returns True.
        sql += "  where tb1.NENDO = " & " '" & FiscalYear & "' " & " and  tb1.TCD = " & " " & PrefectureNumber.ToString & " " & " and  ((tb1.HCD = " & " " & InsurerNumber.ToString & " " & " and   " & gikbn1.ToString & " = 0) or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD) " & " = 1 " & " and   " & gikbn1.ToString & "= 1)) "

        ' The Try covers the select and every per-row update. An exception from any statement ends
        ' the loop at once, and later rows are left unprocessed. In the gikbn1 = 1 branch, a row
        ' with no 保険者マスタ entry for its TCD and HCD makes the subquery yield NULL. Because NULL = 1
        ' is not true in SQL, that row is not selected.
        Try

            'データ取得
            dataReader = _database.ExecuteSql2(sql)

            'データが存在している場合、ループ
            If dataReader.HasRows = True Then
                ' Each row read gets its own UPDATE, sent while the reader is still open. This
                ' method opens no transaction of its own. If a statement fails partway through,
                ' rows updated earlier in the loop are not undone here.
                While dataReader.Read()

                    ' A fresh statement is built for each row. It carries every changed column in
                    ' one UPDATE, so each row is reset by a single statement rather than one
                    ' column at a time. The text ends with a semicolon after the PKSEQ condition.
                    Dim sqlupdate As String

                    'HENY08031 更新用SQL
                    sqlupdate = "UPDATE HENY08031 SET "

                    ' NENDO, TCD, HCD and DIV are set to the values just read from the same row,
                    ' so they stay as they are. The row is still matched only by PKSEQ.
                    sqlupdate += " NENDO = " & " '" & dataReader("tb1_NENDO") & "'"
                    ' TCD, HCD and DIV are spliced in without quotes, as the where clause does for
                    ' TCD and HCD. For example, a row read with TCD 13 adds ,TCD =  13, including
                    ' the double space that the concatenation produces.
                    sqlupdate += ",TCD = " & " " & dataReader("tb1_TCD")
                    sqlupdate += ",HCD = " & " " & dataReader("tb1_HCD")
                    sqlupdate += ",DIV = " & " " & dataReader("tb1_DIV")
                    ' H100101–H100409 and H104001–H104009 are set to an empty string, not NULL.
                    ' They are text columns, so each value is wrapped in quotes.
                    sqlupdate += ",H100101 = " & " '" & "" & "'"
                    ' Each blank assignment comes out as, for example, ,H100102 =  '' with the
                    ' empty string between the quotes.
                    sqlupdate += ",H100102 = " & " '" & "" & "'"
                    sqlupdate += ",H100103 = " & " '" & "" & "'"
                    sqlupdate += ",H100104 = " & " '" & "" & "'"
                    sqlupdate += ",H100105 = " & " '" & "" & "'"
                    sqlupdate += ",H100106 = " & " '" & "" & "'"
                    sqlupdate += ",H100107 = " & " '" & "" & "'"
                    sqlupdate += ",H100108 = " & " '" & "" & "'"
                    sqlupdate += ",H100109 = " & " '" & "" & "'"
                    sqlupdate += ",H100201 = " & " '" & "" & "'"
                    sqlupdate += ",H100202 = " & " '" & "" & "'"
                    sqlupdate += ",H100203 = " & " '" & "" & "'"
                    sqlupdate += ",H100204 = " & " '" & "" & "'"
                    sqlupdate += ",H100205 = " & " '" & "" & "'"
                    sqlupdate += ",H100206 = " & " '" & "" & "'"
                    sqlupdate += ",H100207 = " & " '" & "" & "'"
                    sqlupdate += ",H100208 = " & " '" & "" & "'"
                    sqlupdate += ",H100209 = " & " '" & "" & "'"
                    ' H1003xx is blanked exactly like H1001xx and H1002xx.
                    sqlupdate += ",H100301 = " & " '" & "" & "'"
                    sqlupdate += ",H100302 = " & " '" & "" & "'"
                    sqlupdate += ",H100303 = " & " '" & "" & "'"
                    sqlupdate += ",H100304 = " & " '" & "" & "'"
                    sqlupdate += ",H100305 = " & " '" & "" & "'"
                    sqlupdate += ",H100306 = " & " '" & "" & "'"
                    sqlupdate += ",H100307 = " & " '" & "" & "'"
                    sqlupdate += ",H100308 = " & " '" & "" & "'"
                    sqlupdate += ",H100309 = " & " '" & "" & "'"
                    ' H1004xx is the last of the four leading H1 blocks that are set to empty
                    ' strings.
                    sqlupdate += ",H100401 = " & " '" & "" & "'"
                    sqlupdate += ",H100402 = " & " '" & "" & "'"
                    sqlupdate += ",H100403 = " & " '" & "" & "'"
                    sqlupdate += ",H100404 = " & " '" & "" & "'"
                    sqlupdate += ",H100405 = " & " '" & "" & "'"
                    sqlupdate += ",H100406 = " & " '" & "" & "'"
                    sqlupdate += ",H100407 = " & " '" & "" & "'"
                    sqlupdate += ",H100408 = " & " '" & "" & "'"
                    sqlupdate += ",H100409 = " & " '" & "" & "'"
                    ' Block 1040 ends the run of quoted assignments in H1. From 1041 onward each
                    ' value is written as a bare number or as the value read from the row.
                    sqlupdate += ",H104001 = " & " '" & "" & "'"
                    sqlupdate += ",H104002 = " & " '" & "" & "'"
                    sqlupdate += ",H104003 = " & " '" & "" & "'"
                    sqlupdate += ",H104004 = " & " '" & "" & "'"
                    sqlupdate += ",H104005 = " & " '" & "" & "'"
                    sqlupdate += ",H104006 = " & " '" & "" & "'"
                    sqlupdate += ",H104007 = " & " '" & "" & "'"
                    sqlupdate += ",H104008 = " & " '" & "" & "'"
                    sqlupdate += ",H104009 = " & " '" & "" & "'"
                    ' H1041xx and H1043xx are numeric and are reset to 0.
                    sqlupdate += ",H104101 = " & " " & 0
                    sqlupdate += ",H104102 = " & " " & 0
                    sqlupdate += ",H104103 = " & " " & 0
                    sqlupdate += ",H104104 = " & " " & 0
                    sqlupdate += ",H104105 = " & " " & 0
                    sqlupdate += ",H104106 = " & " " & 0
                    sqlupdate += ",H104107 = " & " " & 0
                    sqlupdate += ",H104108 = " & " " & 0
                    sqlupdate += ",H104109 = " & " " & 0
                    ' Block 1043 gets the same literal 0 as 1041. The & operator turns the integer
                    ' 0 into the text 0, so each line adds, for example, ,H104301 =  0.
                    sqlupdate += ",H104301 = " & " " & 0
                    sqlupdate += ",H104302 = " & " " & 0
                    sqlupdate += ",H104303 = " & " " & 0
                    sqlupdate += ",H104304 = " & " " & 0
                    sqlupdate += ",H104305 = " & " " & 0
                    sqlupdate += ",H104306 = " & " " & 0
                    sqlupdate += ",H104307 = " & " " & 0
                    sqlupdate += ",H104308 = " & " " & 0
                    sqlupdate += ",H104309 = " & " " & 0
                    ' H1044xx is kept: each column is written back with the value read from this
                    ' row.
                    sqlupdate += ",H104401 = " & " " & dataReader("tb1_H104401")
                    sqlupdate += ",H104402 = " & " " & dataReader("tb1_H104402")
                    sqlupdate += ",H104403 = " & " " & dataReader("tb1_H104403")
                    sqlupdate += ",H104404 = " & " " & dataReader("tb1_H104404")
                    sqlupdate += ",H104405 = " & " " & dataReader("tb1_H104405")
                    sqlupdate += ",H104406 = " & " " & dataReader("tb1_H104406")
                    sqlupdate += ",H104407 = " & " " & dataReader("tb1_H104407")
                    sqlupdate += ",H104408 = " & " " & dataReader("tb1_H104408")
                    ' H104409 ends the kept 1044 block. The next line goes back to writing 0.
                    sqlupdate += ",H104409 = " & " " & dataReader("tb1_H104409")
                    ' H1046xx and H1047xx are reset to 0.
                    sqlupdate += ",H104601 = " & " " & 0
                    sqlupdate += ",H104602 = " & " " & 0
                    sqlupdate += ",H104603 = " & " " & 0
                    sqlupdate += ",H104604 = " & " " & 0
                    sqlupdate += ",H104605 = " & " " & 0
                    sqlupdate += ",H104606 = " & " " & 0
                    sqlupdate += ",H104607 = " & " " & 0
                    sqlupdate += ",H104608 = " & " " & 0
                    sqlupdate += ",H104609 = " & " " & 0
                    ' Block 1047 ends the second zeroed run. Blocks 1041, 1043, 1046 and 1047
                    ' together give 36 columns per group that are set to 0 on every matched row.
                    sqlupdate += ",H104701 = " & " " & 0
                    sqlupdate += ",H104702 = " & " " & 0
                    sqlupdate += ",H104703 = " & " " & 0
                    sqlupdate += ",H104704 = " & " " & 0
                    sqlupdate += ",H104705 = " & " " & 0
                    sqlupdate += ",H104706 = " & " " & 0
                    sqlupdate += ",H104707 = " & " " & 0
                    sqlupdate += ",H104708 = " & " " & 0
                    sqlupdate += ",H104709 = " & " " & 0
                    ' H1048xx and H1049xx are kept by writing back the values that were read.
                    sqlupdate += ",H104801 = " & " " & dataReader("tb1_H104801")
                    ' Each kept value is inserted as the reader returns it, without quotes, in the
                    ' same form as the 1044 block.
                    sqlupdate += ",H104802 = " & " " & dataReader("tb1_H104802")
                    sqlupdate += ",H104803 = " & " " & dataReader("tb1_H104803")
                    sqlupdate += ",H104804 = " & " " & dataReader("tb1_H104804")
                    sqlupdate += ",H104805 = " & " " & dataReader("tb1_H104805")
                    sqlupdate += ",H104806 = " & " " & dataReader("tb1_H104806")
                    sqlupdate += ",H104807 = " & " " & dataReader("tb1_H104807")
                    sqlupdate += ",H104808 = " & " " & dataReader("tb1_H104808")
                    sqlupdate += ",H104809 = " & " " & dataReader("tb1_H104809")
                    ' Block 1049 is the last H1 block and is written back the same way as 1048.
                    ' After this line, every selected H1 column has been given a blank, a 0 or its
                    ' read value.
                    sqlupdate += ",H104901 = " & " " & dataReader("tb1_H104901")
                    sqlupdate += ",H104902 = " & " " & dataReader("tb1_H104902")
                    sqlupdate += ",H104903 = " & " " & dataReader("tb1_H104903")
                    sqlupdate += ",H104904 = " & " " & dataReader("tb1_H104904")
                    sqlupdate += ",H104905 = " & " " & dataReader("tb1_H104905")
                    sqlupdate += ",H104906 = " & " " & dataReader("tb1_H104906")
                    sqlupdate += ",H104907 = " & " " & dataReader("tb1_H104907")
                    sqlupdate += ",H104908 = " & " " & dataReader("tb1_H104908")
                    sqlupdate += ",H104909 = " & " " & dataReader("tb1_H104909")
                    ' The H2 group follows the H1 layout exactly. H200101–H200409 and
                    ' H204001–H204009 become empty strings, and the rules below for 2041 through
                    ' 2049 match those for 1041 through 1049. A change to one group's rule should
                    ' be made in the other as well.
                    sqlupdate += ",H200101 = " & " '" & "" & "'"
                    sqlupdate += ",H200102 = " & " '" & "" & "'"
                    sqlupdate += ",H200103 = " & " '" & "" & "'"
                    sqlupdate += ",H200104 = " & " '" & "" & "'"
                    sqlupdate += ",H200105 = " & " '" & "" & "'"
                    sqlupdate += ",H200106 = " & " '" & "" & "'"
                    sqlupdate += ",H200107 = " & " '" & "" & "'"
                    sqlupdate += ",H200108 = " & " '" & "" & "'"
                    sqlupdate += ",H200109 = " & " '" & "" & "'"
                    ' H2002xx is blanked like H1002xx.
                    sqlupdate += ",H200201 = " & " '" & "" & "'"
                    sqlupdate += ",H200202 = " & " '" & "" & "'"
                    sqlupdate += ",H200203 = " & " '" & "" & "'"
                    sqlupdate += ",H200204 = " & " '" & "" & "'"
                    sqlupdate += ",H200205 = " & " '" & "" & "'"
                    sqlupdate += ",H200206 = " & " '" & "" & "'"
                    sqlupdate += ",H200207 = " & " '" & "" & "'"
                    sqlupdate += ",H200208 = " & " '" & "" & "'"
                    sqlupdate += ",H200209 = " & " '" & "" & "'"
                    sqlupdate += ",H200301 = " & " '" & "" & "'"
                    sqlupdate += ",H200302 = " & " '" & "" & "'"
                    sqlupdate += ",H200303 = " & " '" & "" & "'"
                    sqlupdate += ",H200304 = " & " '" & "" & "'"
                    sqlupdate += ",H200305 = " & " '" & "" & "'"
                    sqlupdate += ",H200306 = " & " '" & "" & "'"
                    sqlupdate += ",H200307 = " & " '" & "" & "'"
                    sqlupdate += ",H200308 = " & " '" & "" & "'"
                    sqlupdate += ",H200309 = " & " '" & "" & "'"
                    ' H2004xx is blanked like H1004xx, and is the last of the four leading H2
                    ' blocks.
                    sqlupdate += ",H200401 = " & " '" & "" & "'"
                    sqlupdate += ",H200402 = " & " '" & "" & "'"
                    sqlupdate += ",H200403 = " & " '" & "" & "'"
                    sqlupdate += ",H200404 = " & " '" & "" & "'"
                    sqlupdate += ",H200405 = " & " '" & "" & "'"
                    sqlupdate += ",H200406 = " & " '" & "" & "'"
                    sqlupdate += ",H200407 = " & " '" & "" & "'"
                    sqlupdate += ",H200408 = " & " '" & "" & "'"
                    sqlupdate += ",H200409 = " & " '" & "" & "'"
                    ' H2040xx is blanked the same way as H1040xx. It is the last H2 block written
                    ' in quotes.
                    sqlupdate += ",H204001 = " & " '" & "" & "'"
                    sqlupdate += ",H204002 = " & " '" & "" & "'"
                    sqlupdate += ",H204003 = " & " '" & "" & "'"
                    sqlupdate += ",H204004 = " & " '" & "" & "'"
                    sqlupdate += ",H204005 = " & " '" & "" & "'"
                    sqlupdate += ",H204006 = " & " '" & "" & "'"
                    sqlupdate += ",H204007 = " & " '" & "" & "'"
                    sqlupdate += ",H204008 = " & " '" & "" & "'"
                    sqlupdate += ",H204009 = " & " '" & "" & "'"
                    ' H2041xx and H2043xx are reset to 0, as in the H1 group.
                    sqlupdate += ",H204101 = " & " " & 0
                    sqlupdate += ",H204102 = " & " " & 0
                    sqlupdate += ",H204103 = " & " " & 0
                    sqlupdate += ",H204104 = " & " " & 0
                    sqlupdate += ",H204105 = " & " " & 0
                    sqlupdate += ",H204106 = " & " " & 0
                    sqlupdate += ",H204107 = " & " " & 0
                    sqlupdate += ",H204108 = " & " " & 0
                    sqlupdate += ",H204109 = " & " " & 0
                    ' H2043xx is zeroed as H1043xx is.
                    sqlupdate += ",H204301 = " & " " & 0
                    sqlupdate += ",H204302 = " & " " & 0
                    sqlupdate += ",H204303 = " & " " & 0
                    sqlupdate += ",H204304 = " & " " & 0
                    sqlupdate += ",H204305 = " & " " & 0
                    sqlupdate += ",H204306 = " & " " & 0
                    sqlupdate += ",H204307 = " & " " & 0
                    sqlupdate += ",H204308 = " & " " & 0
                    sqlupdate += ",H204309 = " & " " & 0
                    ' H2044xx is kept, as H1044xx is.
                    sqlupdate += ",H204401 = " & " " & dataReader("tb1_H204401")
                    ' Each H2044xx value is read from the current row under its tb1_ alias, so the
                    ' lookup name must match the alias in the select list.
                    sqlupdate += ",H204402 = " & " " & dataReader("tb1_H204402")
                    sqlupdate += ",H204403 = " & " " & dataReader("tb1_H204403")
                    sqlupdate += ",H204404 = " & " " & dataReader("tb1_H204404")
                    sqlupdate += ",H204405 = " & " " & dataReader("tb1_H204405")
                    sqlupdate += ",H204406 = " & " " & dataReader("tb1_H204406")
                    sqlupdate += ",H204407 = " & " " & dataReader("tb1_H204407")
                    sqlupdate += ",H204408 = " & " " & dataReader("tb1_H204408")
                    sqlupdate += ",H204409 = " & " " & dataReader("tb1_H204409")
                    ' H2046xx and H2047xx are reset to 0.
                    sqlupdate += ",H204601 = " & " " & 0
                    sqlupdate += ",H204602 = " & " " & 0
                    sqlupdate += ",H204603 = " & " " & 0
                    sqlupdate += ",H204604 = " & " " & 0
                    sqlupdate += ",H204605 = " & " " & 0
                    sqlupdate += ",H204606 = " & " " & 0
                    sqlupdate += ",H204607 = " & " " & 0
                    sqlupdate += ",H204608 = " & " " & 0
                    sqlupdate += ",H204609 = " & " " & 0
                    ' H2047xx completes the zeroed H2 blocks, matching H1047xx, so 36 H2 columns
                    ' are set to 0 on each matched row, as in H1.
                    sqlupdate += ",H204701 = " & " " & 0
                    sqlupdate += ",H204702 = " & " " & 0
                    sqlupdate += ",H204703 = " & " " & 0
                    sqlupdate += ",H204704 = " & " " & 0
                    sqlupdate += ",H204705 = " & " " & 0
                    sqlupdate += ",H204706 = " & " " & 0
                    sqlupdate += ",H204707 = " & " " & 0
                    sqlupdate += ",H204708 = " & " " & 0
                    sqlupdate += ",H204709 = " & " " & 0
                    ' H2048xx and H2049xx are kept, as in the H1 group.
                    sqlupdate += ",H204801 = " & " " & dataReader("tb1_H204801")
                    ' H2048xx is written back from the values read for this row, as H1048xx is.
                    sqlupdate += ",H204802 = " & " " & dataReader("tb1_H204802")
                    sqlupdate += ",H204803 = " & " " & dataReader("tb1_H204803")
                    sqlupdate += ",H204804 = " & " " & dataReader("tb1_H204804")
                    sqlupdate += ",H204805 = " & " " & dataReader("tb1_H204805")
                    sqlupdate += ",H204806 = " & " " & dataReader("tb1_H204806")
                    sqlupdate += ",H204807 = " & " " & dataReader("tb1_H204807")
                    sqlupdate += ",H204808 = " & " " & dataReader("tb1_H204808")
                    sqlupdate += ",H204809 = " & " " & dataReader("tb1_H204809")
                    ' H2049xx is the final kept block, and the line after it closes the SET list.
                    ' A new column added to the select for write-back also needs its assignment
                    ' placed before the where clause.
                    sqlupdate += ",H204901 = " & " " & dataReader("tb1_H204901")
                    sqlupdate += ",H204902 = " & " " & dataReader("tb1_H204902")
                    sqlupdate += ",H204903 = " & " " & dataReader("tb1_H204903")
                    sqlupdate += ",H204904 = " & " " & dataReader("tb1_H204904")
                    sqlupdate += ",H204905 = " & " " & dataReader("tb1_H204905")
                    sqlupdate += ",H204906 = " & " " & dataReader("tb1_H204906")
                    sqlupdate += ",H204907 = " & " " & dataReader("tb1_H204907")
                    sqlupdate += ",H204908 = " & " " & dataReader("tb1_H204908")
                    ' This is the last SET assignment. No comma follows it, and the where clause
                    ' is added directly after it.
                    sqlupdate += ",H204909 = " & " " & dataReader("tb1_H204909")
                    ' Only the row just read is changed, because PKSEQ comes from that same reader
                    ' row.
                    sqlupdate += " where PKSEQ = " & dataReader("tb1_PKSEQ") & ";"

                    'HENY08031 更新
                    _database.ExecuteSql(sqlupdate)

                End While

            End If

            ' Reached when every update has run, and also when no row matched at all. An empty
            ' result therefore counts as success.
            flag = True

        Catch ex As Exception
            ' The method name is added to the front of the message, and the original exception is
            ' kept as the inner exception. Because of this, a caller sees either True or an
            ' exception, never False.
            Throw New Exception("H0703更CL1 " & ex.Message, ex)
        Finally
            ' The reader is still Nothing if ExecuteSql2 threw, so it is checked before disposing.
            ' Disposal runs on both the success path and the failure path.
            If dataReader IsNot Nothing Then
                ' The reader is disposed only here, after the loop. It therefore stays open while
                ' every update in the loop is sent, and the rows can still be read one by one as
                ' each statement is built.
                dataReader.Dispose()
            End If
        End Try

        ' Reached only on the success path, so this always returns True.
        Return flag

    End Function

End Class
