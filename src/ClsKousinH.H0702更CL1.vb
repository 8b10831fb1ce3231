' Clears one fiscal year's block of H columns in table HENY08021 for one prefecture, either for
' the insurer in InsurerNumber or for every insurer flagged SEL = 1 in 保険者マスタ. The method first
' reads the matching rows through an ODBC reader. For each row it then builds and runs an UPDATE
' keyed by PKSEQ that blanks the text columns and zeroes the numeric ones. It depends on the class
' members FiscalYear, PrefectureNumber, InsurerNumber and _database being set before the call. Any
' failure is rethrown with the method name prefixed, and the reader is disposed on every path.
Imports System.Data.Odbc
Partial Public Class ClsKousinH

    ''' <summary>
    ''' gikbn1 picks the scope: 0 limits the work to InsurerNumber, 1 limits it to insurers whose
    ''' 保険者マスタ row has SEL = 1, and any other value matches no rows, so nothing is changed. The
    ''' method returns True once every matched row has been updated; on failure it throws rather
    ''' than returning False.
    ''' </summary>
    Public Function H0702更CL1(ByVal gikbn1 As Integer) As Boolean
        ' Declared outside the Try so the Finally block can dispose it whether the query or a
        ' later UPDATE throws.
        Dim rs1 As OdbcDataReader = Nothing
        ' Stays False until the loop finishes; because the Catch always rethrows, a return with
        ' this still False cannot happen.
        Dim flag_seigo As Boolean = False
        Dim strsql As String
        Dim sqltxt As String

        ' Each selected column gets a tb1_ alias, and the loop reads values back through rs1 by
        ' those aliases, so renaming an alias here means changing the matching rs1(...) lookup as
        ' well.
        strsql = "select "
        ' PKSEQ is the only value used in the UPDATE's WHERE clause, so it decides which row each
        ' statement touches.
        strsql += " tb1.PKSEQ as tb1_PKSEQ"
        strsql += ",tb1.NENDO as tb1_NENDO"
        strsql += ",tb1.TUKI as tb1_TUKI"
        strsql += ",tb1.TCD as tb1_TCD"
        strsql += ",tb1.HCD as tb1_HCD"
        strsql += ",tb1.DIV as tb1_DIV"
        ' Column names are a group code followed by an index from 01 to 09, so each group has nine
        ' columns; groups 1001 to 1004 hold values cleared to empty strings below.
        strsql += ",tb1.H100101 as tb1_H100101"
        strsql += ",tb1.H100102 as tb1_H100102"
        strsql += ",tb1.H100103 as tb1_H100103"
        strsql += ",tb1.H100104 as tb1_H100104"
        strsql += ",tb1.H100105 as tb1_H100105"
        strsql += ",tb1.H100106 as tb1_H100106"
        strsql += ",tb1.H100107 as tb1_H100107"
        strsql += ",tb1.H100108 as tb1_H100108"
        strsql += ",tb1.H100109 as tb1_H100109"
        strsql += ",tb1.H100201 as tb1_H100201"
        strsql += ",tb1.H100202 as tb1_H100202"
        strsql += ",tb1.H100203 as tb1_H100203"
        strsql += ",tb1.H100204 as tb1_H100204"
        strsql += ",tb1.H100205 as tb1_H100205"
        strsql += ",tb1.H100206 as tb1_H100206"
        strsql += ",tb1.H100207 as tb1_H100207"
        strsql += ",tb1.H100208 as tb1_H100208"
        strsql += ",tb1.H100209 as tb1_H100209"
        strsql += ",tb1.H100301 as tb1_H100301"
        strsql += ",tb1.H100302 as tb1_H100302"
        strsql += ",tb1.H100303 as tb1_H100303"
        strsql += ",tb1.H100304 as tb1_H100304"
        strsql += ",tb1.H100305 as tb1_H100305"
        strsql += ",tb1.H100306 as tb1_H100306"
        strsql += ",tb1.H100307 as tb1_H100307"
        strsql += ",tb1.H100308 as tb1_H100308"
        strsql += ",tb1.H100309 as tb1_H100309"
        strsql += ",tb1.H100401 as tb1_H100401"
        strsql += ",tb1.H100402 as tb1_H100402"
        strsql += ",tb1.H100403 as tb1_H100403"
        strsql += ",tb1.H100404 as tb1_H100404"
        strsql += ",tb1.H100405 as tb1_H100405"
        strsql += ",tb1.H100406 as tb1_H100406"
        strsql += ",tb1.H100407 as tb1_H100407"
        strsql += ",tb1.H100408 as tb1_H100408"
        strsql += ",tb1.H100409 as tb1_H100409"
        ' Group 1040 is blanked like 1001 to 1004, while groups 1041, 1042, 1043, 1046 and 1047
        ' are set to zero in the UPDATE.
        strsql += ",tb1.H104001 as tb1_H104001"
        strsql += ",tb1.H104002 as tb1_H104002"
        strsql += ",tb1.H104003 as tb1_H104003"
        strsql += ",tb1.H104004 as tb1_H104004"
        strsql += ",tb1.H104005 as tb1_H104005"
        strsql += ",tb1.H104006 as tb1_H104006"
        strsql += ",tb1.H104007 as tb1_H104007"
        strsql += ",tb1.H104008 as tb1_H104008"
        strsql += ",tb1.H104009 as tb1_H104009"
        strsql += ",tb1.H104101 as tb1_H104101"
        strsql += ",tb1.H104102 as tb1_H104102"
        strsql += ",tb1.H104103 as tb1_H104103"
        strsql += ",tb1.H104104 as tb1_H104104"
        strsql += ",tb1.H104105 as tb1_H104105"
        strsql += ",tb1.H104106 as tb1_H104106"
        strsql += ",tb1.H104107 as tb1_H104107"
        strsql += ",tb1.H104108 as tb1_H104108"
        strsql += ",tb1.H104109 as tb1_H104109"
        strsql += ",tb1.H104201 as tb1_H104201"
        strsql += ",tb1.H104202 as tb1_H104202"
        strsql += ",tb1.H104203 as tb1_H104203"
        strsql += ",tb1.H104204 as tb1_H104204"
        strsql += ",tb1.H104205 as tb1_H104205"
        strsql += ",tb1.H104206 as tb1_H104206"
        strsql += ",tb1.H104207 as tb1_H104207"
        strsql += ",tb1.H104208 as tb1_H104208"
        strsql += ",tb1.H104209 as tb1_H104209"
        strsql += ",tb1.H104301 as tb1_H104301"
        strsql += ",tb1.H104302 as tb1_H104302"
        strsql += ",tb1.H104303 as tb1_H104303"
        strsql += ",tb1.H104304 as tb1_H104304"
        strsql += ",tb1.H104305 as tb1_H104305"
        strsql += ",tb1.H104306 as tb1_H104306"
        strsql += ",tb1.H104307 as tb1_H104307"
        strsql += ",tb1.H104308 as tb1_H104308"
        strsql += ",tb1.H104309 as tb1_H104309"
        strsql += ",tb1.H104601 as tb1_H104601"
        strsql += ",tb1.H104602 as tb1_H104602"
        strsql += ",tb1.H104603 as tb1_H104603"
        strsql += ",tb1.H104604 as tb1_H104604"
        strsql += ",tb1.H104605 as tb1_H104605"
        strsql += ",tb1.H104606 as tb1_H104606"
        strsql += ",tb1.H104607 as tb1_H104607"
        strsql += ",tb1.H104608 as tb1_H104608"
        strsql += ",tb1.H104609 as tb1_H104609"
        strsql += ",tb1.H104701 as tb1_H104701"
        strsql += ",tb1.H104702 as tb1_H104702"
        strsql += ",tb1.H104703 as tb1_H104703"
        strsql += ",tb1.H104704 as tb1_H104704"
        strsql += ",tb1.H104705 as tb1_H104705"
        strsql += ",tb1.H104706 as tb1_H104706"
        strsql += ",tb1.H104707 as tb1_H104707"
        strsql += ",tb1.H104708 as tb1_H104708"
        strsql += ",tb1.H104709 as tb1_H104709"
        ' The H2 block repeats the H1 group layout and is treated the same way: 2001 to 2004 and
        ' 2040 are blanked, and 2041, 2042, 2043, 2046 and 2047 are zeroed.
        strsql += ",tb1.H200101 as tb1_H200101"
        strsql += ",tb1.H200102 as tb1_H200102"
        strsql += ",tb1.H200103 as tb1_H200103"
        strsql += ",tb1.H200104 as tb1_H200104"
        strsql += ",tb1.H200105 as tb1_H200105"
        strsql += ",tb1.H200106 as tb1_H200106"
        strsql += ",tb1.H200107 as tb1_H200107"
        strsql += ",tb1.H200108 as tb1_H200108"
        strsql += ",tb1.H200109 as tb1_H200109"
        strsql += ",tb1.H200201 as tb1_H200201"
        strsql += ",tb1.H200202 as tb1_H200202"
        strsql += ",tb1.H200203 as tb1_H200203"
        strsql += ",tb1.H200204 as tb1_H200204"
        strsql += ",tb1.H200205 as tb1_H200205"
        strsql += ",tb1.H200206 as tb1_H200206"
        strsql += ",tb1.H200207 as tb1_H200207"
        strsql += ",tb1.H200208 as tb1_H200208"
        strsql += ",tb1.H200209 as tb1_H200209"
        strsql += ",tb1.H200301 as tb1_H200301"
        strsql += ",tb1.H200302 as tb1_H200302"
        strsql += ",tb1.H200303 as tb1_H200303"
        strsql += ",tb1.H200304 as tb1_H200304"
        strsql += ",tb1.H200305 as tb1_H200305"
        strsql += ",tb1.H200306 as tb1_H200306"
        strsql += ",tb1.H200307 as tb1_H200307"
        strsql += ",tb1.H200308 as tb1_H200308"
        strsql += ",tb1.H200309 as tb1_H200309"
        strsql += ",tb1.H200401 as tb1_H200401"
        strsql += ",tb1.H200402 as tb1_H200402"
        strsql += ",tb1.H200403 as tb1_H200403"
        strsql += ",tb1.H200404 as tb1_H200404"
        strsql += ",tb1.H200405 as tb1_H200405"
        strsql += ",tb1.H200406 as tb1_H200406"
        strsql += ",tb1.H200407 as tb1_H200407"
        strsql += ",tb1.H200408 as tb1_H200408"
        strsql += ",tb1.H200409 as tb1_H200409"
        strsql += ",tb1.H204001 as tb1_H204001"
        strsql += ",tb1.H204002 as tb1_H204002"
        strsql += ",tb1.H204003 as tb1_H204003"
        strsql += ",tb1.H204004 as tb1_H204004"
        strsql += ",tb1.H204005 as tb1_H204005"
        strsql += ",tb1.H204006 as tb1_H204006"
        strsql += ",tb1.H204007 as tb1_H204007"
        strsql += ",tb1.H204008 as tb1_H204008"
        strsql += ",tb1.H204009 as tb1_H204009"
        strsql += ",tb1.H204101 as tb1_H204101"
        strsql += ",tb1.H204102 as tb1_H204102"
        strsql += ",tb1.H204103 as tb1_H204103"
        strsql += ",tb1.H204104 as tb1_H204104"
        strsql += ",tb1.H204105 as tb1_H204105"
        strsql += ",tb1.H204106 as tb1_H204106"
        strsql += ",tb1.H204107 as tb1_H204107"
        strsql += ",tb1.H204108 as tb1_H204108"
        strsql += ",tb1.H204109 as tb1_H204109"
        strsql += ",tb1.H204201 as tb1_H204201"
        strsql += ",tb1.H204202 as tb1_H204202"
        strsql += ",tb1.H204203 as tb1_H204203"
        strsql += ",tb1.H204204 as tb1_H204204"
        strsql += ",tb1.H204205 as tb1_H204205"
        strsql += ",tb1.H204206 as tb1_H204206"
        strsql += ",tb1.H204207 as tb1_H204207"
        strsql += ",tb1.H204208 as tb1_H204208"
        strsql += ",tb1.H204209 as tb1_H204209"
        strsql += ",tb1.H204301 as tb1_H204301"
        strsql += ",tb1.H204302 as tb1_H204302"
        strsql += ",tb1.H204303 as tb1_H204303"
        strsql += ",tb1.H204304 as tb1_H204304"
        strsql += ",tb1.H204305 as tb1_H204305"
        strsql += ",tb1.H204306 as tb1_H204306"
        strsql += ",tb1.H204307 as tb1_H204307"
        strsql += ",tb1.H204308 as tb1_H204308"
        strsql += ",tb1.H204309 as tb1_H204309"
        strsql += ",tb1.H204601 as tb1_H204601"
        strsql += ",tb1.H204602 as tb1_H204602"
        strsql += ",tb1.H204603 as tb1_H204603"
        strsql += ",tb1.H204604 as tb1_H204604"
        strsql += ",tb1.H204605 as tb1_H204605"
        strsql += ",tb1.H204606 as tb1_H204606"
        strsql += ",tb1.H204607 as tb1_H204607"
        strsql += ",tb1.H204608 as tb1_H204608"
        strsql += ",tb1.H204609 as tb1_H204609"
        strsql += ",tb1.H204701 as tb1_H204701"
        strsql += ",tb1.H204702 as tb1_H204702"
        strsql += ",tb1.H204703 as tb1_H204703"
        strsql += ",tb1.H204704 as tb1_H204704"
        strsql += ",tb1.H204705 as tb1_H204705"
        strsql += ",tb1.H204706 as tb1_H204706"
        strsql += ",tb1.H204707 as tb1_H204707"
        strsql += ",tb1.H204708 as tb1_H204708"
        strsql += ",tb1.H204709 as tb1_H204709"
        ' The tb1 alias is required because the subquery in the WHERE clause refers to tb1.TCD and
        ' tb1.HCD of the outer row.
        strsql += " from HENY08021 as tb1"
        ' gikbn1 is spliced in as a literal so that one OR branch collapses. With gikbn1 = 0 the
        ' text reads "0 = 0" and "0= 1", leaving only tb1.HCD = InsurerNumber. With gikbn1 = 1
        ' only the 保険者マスタ branch survives, matching every insurer in the prefecture whose SEL is
        ' 1. An insurer with no 保険者マスタ row yields NULL, which is not equal to 1, so its rows are
        ' skipped.
        strsql += "  where tb1.NENDO =  '" & FiscalYear & "'  and  tb1.TCD =  " & PrefectureNumber.ToString() & "  and  ((tb1.HCD =  " & InsurerNumber.ToString() & "  and   " & gikbn1.ToString() & " = 0) or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString() & "= 1)) "

        Try
            ' ExecuteSql2 returns a reader that stays open while each UPDATE is issued through
            ' ExecuteSql inside the loop.
            rs1 = _database.ExecuteSql2(strsql)
            ' When no row matches, nothing is updated and the method still returns True.
            If rs1.HasRows Then
                ' Read moves to the next row and returns False after the last one, which ends the
                ' loop.
                Do Until rs1.Read = False
                    ' The SET list writes NENDO, TCD, HCD and DIV back with the values the row
                    ' already holds, so in effect only the H columns change.
                    sqltxt = "UPDATE HENY08021 SET "
                    ' NENDO is wrapped in single quotes as a text literal, while TCD, HCD and DIV
                    ' are concatenated as bare values.
                    sqltxt += " NENDO =  '" & rs1("tb1_NENDO") & "'"
                    sqltxt += ",TCD =  " & rs1("tb1_TCD")
                    sqltxt += ",HCD =  " & rs1("tb1_HCD")
                    sqltxt += ",DIV =  " & rs1("tb1_DIV")
                    ' Text columns are cleared by assigning the SQL empty-string literal.
                    sqltxt += ",H100101 =  ''"
                    sqltxt += ",H100102 =  ''"
                    sqltxt += ",H100103 =  ''"
                    sqltxt += ",H100104 =  ''"
                    sqltxt += ",H100105 =  ''"
                    sqltxt += ",H100106 =  ''"
                    sqltxt += ",H100107 =  ''"
                    sqltxt += ",H100108 =  ''"
                    sqltxt += ",H100109 =  ''"
                    sqltxt += ",H100201 =  ''"
                    sqltxt += ",H100202 =  ''"
                    sqltxt += ",H100203 =  ''"
                    sqltxt += ",H100204 =  ''"
                    sqltxt += ",H100205 =  ''"
                    sqltxt += ",H100206 =  ''"
                    sqltxt += ",H100207 =  ''"
                    sqltxt += ",H100208 =  ''"
                    sqltxt += ",H100209 =  ''"
                    sqltxt += ",H100301 =  ''"
                    sqltxt += ",H100302 =  ''"
                    sqltxt += ",H100303 =  ''"
                    sqltxt += ",H100304 =  ''"
                    sqltxt += ",H100305 =  ''"
                    sqltxt += ",H100306 =  ''"
                    sqltxt += ",H100307 =  ''"
                    sqltxt += ",H100308 =  ''"
                    sqltxt += ",H100309 =  ''"
                    sqltxt += ",H100401 =  ''"
                    sqltxt += ",H100402 =  ''"
                    sqltxt += ",H100403 =  ''"
                    sqltxt += ",H100404 =  ''"
                    sqltxt += ",H100405 =  ''"
                    sqltxt += ",H100406 =  ''"
                    sqltxt += ",H100407 =  ''"
                    sqltxt += ",H100408 =  ''"
                    sqltxt += ",H100409 =  ''"
                    ' Group 1040 takes the text treatment (empty string) rather than zero, unlike
                    ' the groups that follow it.
                    sqltxt += ",H104001 =  ''"
                    sqltxt += ",H104002 =  ''"
                    sqltxt += ",H104003 =  ''"
                    sqltxt += ",H104004 =  ''"
                    sqltxt += ",H104005 =  ''"
                    sqltxt += ",H104006 =  ''"
                    sqltxt += ",H104007 =  ''"
                    sqltxt += ",H104008 =  ''"
                    sqltxt += ",H104009 =  ''"
                    ' Concatenating the Integer 0 yields the literal 0, so every column in groups
                    ' 1041, 1042, 1043, 1046 and 1047 is reset to zero.
                    sqltxt += ",H104101 =  " & 0
                    sqltxt += ",H104102 =  " & 0
                    sqltxt += ",H104103 =  " & 0
                    sqltxt += ",H104104 =  " & 0
                    sqltxt += ",H104105 =  " & 0
                    sqltxt += ",H104106 =  " & 0
                    sqltxt += ",H104107 =  " & 0
                    sqltxt += ",H104108 =  " & 0
                    sqltxt += ",H104109 =  " & 0
                    sqltxt += ",H104201 =  " & 0
                    sqltxt += ",H104202 =  " & 0
                    sqltxt += ",H104203 =  " & 0
                    sqltxt += ",H104204 =  " & 0
                    sqltxt += ",H104205 =  " & 0
                    sqltxt += ",H104206 =  " & 0
                    sqltxt += ",H104207 =  " & 0
                    sqltxt += ",H104208 =  " & 0
                    sqltxt += ",H104209 =  " & 0
                    sqltxt += ",H104301 =  " & 0
                    sqltxt += ",H104302 =  " & 0
                    sqltxt += ",H104303 =  " & 0
                    sqltxt += ",H104304 =  " & 0
                    sqltxt += ",H104305 =  " & 0
                    sqltxt += ",H104306 =  " & 0
                    sqltxt += ",H104307 =  " & 0
                    sqltxt += ",H104308 =  " & 0
                    sqltxt += ",H104309 =  " & 0
                    sqltxt += ",H104601 =  " & 0
                    sqltxt += ",H104602 =  " & 0
                    sqltxt += ",H104603 =  " & 0
                    sqltxt += ",H104604 =  " & 0
                    sqltxt += ",H104605 =  " & 0
                    sqltxt += ",H104606 =  " & 0
                    sqltxt += ",H104607 =  " & 0
                    sqltxt += ",H104608 =  " & 0
                    sqltxt += ",H104609 =  " & 0
                    sqltxt += ",H104701 =  " & 0
                    sqltxt += ",H104702 =  " & 0
                    sqltxt += ",H104703 =  " & 0
                    sqltxt += ",H104704 =  " & 0
                    sqltxt += ",H104705 =  " & 0
                    sqltxt += ",H104706 =  " & 0
                    sqltxt += ",H104707 =  " & 0
                    sqltxt += ",H104708 =  " & 0
                    sqltxt += ",H104709 =  " & 0
                    ' The H2 text groups 2001 to 2004, and 2040 below, are blanked exactly as
                    ' their H1 counterparts are.
                    sqltxt += ",H200101 =  ''"
                    sqltxt += ",H200102 =  ''"
                    sqltxt += ",H200103 =  ''"
                    sqltxt += ",H200104 =  ''"
                    sqltxt += ",H200105 =  ''"
                    sqltxt += ",H200106 =  ''"
                    sqltxt += ",H200107 =  ''"
                    sqltxt += ",H200108 =  ''"
                    sqltxt += ",H200109 =  ''"
                    sqltxt += ",H200201 =  ''"
                    sqltxt += ",H200202 =  ''"
                    sqltxt += ",H200203 =  ''"
                    sqltxt += ",H200204 =  ''"
                    sqltxt += ",H200205 =  ''"
                    sqltxt += ",H200206 =  ''"
                    sqltxt += ",H200207 =  ''"
                    sqltxt += ",H200208 =  ''"
                    sqltxt += ",H200209 =  ''"
                    sqltxt += ",H200301 =  ''"
                    sqltxt += ",H200302 =  ''"
                    sqltxt += ",H200303 =  ''"
                    sqltxt += ",H200304 =  ''"
                    sqltxt += ",H200305 =  ''"
                    sqltxt += ",H200306 =  ''"
                    sqltxt += ",H200307 =  ''"
                    sqltxt += ",H200308 =  ''"
                    sqltxt += ",H200309 =  ''"
                    sqltxt += ",H200401 =  ''"
                    sqltxt += ",H200402 =  ''"
                    sqltxt += ",H200403 =  ''"
                    sqltxt += ",H200404 =  ''"
                    sqltxt += ",H200405 =  ''"
                    sqltxt += ",H200406 =  ''"
                    sqltxt += ",H200407 =  ''"
                    sqltxt += ",H200408 =  ''"
                    sqltxt += ",H200409 =  ''"
                    sqltxt += ",H204001 =  ''"
                    sqltxt += ",H204002 =  ''"
                    sqltxt += ",H204003 =  ''"
                    sqltxt += ",H204004 =  ''"
                    sqltxt += ",H204005 =  ''"
                    sqltxt += ",H204006 =  ''"
                    sqltxt += ",H204007 =  ''"
                    sqltxt += ",H204008 =  ''"
                    sqltxt += ",H204009 =  ''"
                    ' The H2 numeric groups 2041, 2042, 2043, 2046 and 2047 are zeroed, mirroring
                    ' the H1 block.
                    sqltxt += ",H204101 =  " & 0
                    sqltxt += ",H204102 =  " & 0
                    sqltxt += ",H204103 =  " & 0
                    sqltxt += ",H204104 =  " & 0
                    sqltxt += ",H204105 =  " & 0
                    sqltxt += ",H204106 =  " & 0
                    sqltxt += ",H204107 =  " & 0
                    sqltxt += ",H204108 =  " & 0
                    sqltxt += ",H204109 =  " & 0
                    sqltxt += ",H204201 =  " & 0
                    sqltxt += ",H204202 =  " & 0
                    sqltxt += ",H204203 =  " & 0
                    sqltxt += ",H204204 =  " & 0
                    sqltxt += ",H204205 =  " & 0
                    sqltxt += ",H204206 =  " & 0
                    sqltxt += ",H204207 =  " & 0
                    sqltxt += ",H204208 =  " & 0
                    sqltxt += ",H204209 =  " & 0
                    sqltxt += ",H204301 =  " & 0
                    sqltxt += ",H204302 =  " & 0
                    sqltxt += ",H204303 =  " & 0
                    sqltxt += ",H204304 =  " & 0
                    sqltxt += ",H204305 =  " & 0
                    sqltxt += ",H204306 =  " & 0
                    sqltxt += ",H204307 =  " & 0
                    sqltxt += ",H204308 =  " & 0
                    sqltxt += ",H204309 =  " & 0
                    sqltxt += ",H204601 =  " & 0
                    sqltxt += ",H204602 =  " & 0
                    sqltxt += ",H204603 =  " & 0
                    sqltxt += ",H204604 =  " & 0
                    sqltxt += ",H204605 =  " & 0
                    sqltxt += ",H204606 =  " & 0
                    sqltxt += ",H204607 =  " & 0
                    sqltxt += ",H204608 =  " & 0
                    sqltxt += ",H204609 =  " & 0
                    sqltxt += ",H204701 =  " & 0
                    sqltxt += ",H204702 =  " & 0
                    sqltxt += ",H204703 =  " & 0
                    sqltxt += ",H204704 =  " & 0
                    sqltxt += ",H204705 =  " & 0
                    sqltxt += ",H204706 =  " & 0
                    sqltxt += ",H204707 =  " & 0
                    sqltxt += ",H204708 =  " & 0
                    sqltxt += ",H204709 =  " & 0
                    ' The row is matched on PKSEQ alone, and the trailing semicolon closes the
                    ' statement text handed to ExecuteSql.
                    sqltxt += " where PKSEQ = " & rs1("tb1_PKSEQ") & ";"

                    ' One UPDATE is sent per row read. An exception on any row stops the loop and
                    ' goes to the Catch, and rows already handled are not revisited by this
                    ' method.
                    _database.ExecuteSql(sqltxt)
                Loop
            End If
            ' Reached only when the query and every UPDATE ran without an exception.
            flag_seigo = True
        Catch ex As Exception
            ' The method name is prefixed to the message and the original exception is kept as
            ' InnerException, so callers can tell which clearing routine failed and still see the
            ' underlying error.
            Throw New Exception("H0702更CL1 " & ex.Message, ex)
        Finally
            ' Runs after success and after an error alike. The Nothing check covers an exception
            ' raised inside ExecuteSql2 before rs1 was assigned.
            If rs1 IsNot Nothing Then
                rs1.Dispose()
            End If
        End Try
        ' Reached only after the Try block completes, so the value returned here is True.
        Return flag_seigo
    End Function

End Class
