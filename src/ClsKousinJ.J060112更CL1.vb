' Clears a fixed block of J result columns in JISY07011 for the DIV 6 rows of the current fiscal
' year and prefecture whose HCD lies between 300 and 887. A single SELECT picks the target rows,
' and the gikbn1 argument chooses the scope: either the one insurer in InsurerNumber or every
' insurer flagged with SEL = 1 in 保険者マスタ. The rows are walked with an ODBC reader, and each row
' gets its own UPDATE keyed on PKSEQ, sent through _database.ExecuteSql while the reader is still
' open. FiscalYear, PrefectureNumber and InsurerNumber are spliced straight into the query text,
' so they must be set on the instance before the call. Errors are rethrown with the method name
' prefixed, and the reader is disposed on both paths.
Option Strict Off
Option Explicit On

Imports System.Data.OleDb
Imports System.Data.Odbc
Imports iTextSharp
Imports iTextSharp.text
Imports iTextSharp.text.pdf


Partial Public Class ClsKousinJ
    ''' <summary>
    ''' gikbn1 sets the row scope. A value of 0 limits the work to HCD = InsurerNumber, and 1 covers
    ''' every HCD whose 保険者マスタ entry has SEL = 1. Any other value satisfies neither branch of the
    ''' WHERE clause, so no row is read and nothing changes. The function returns True whenever it
    ''' returns at all, because every failure leaves through the rethrow in the Catch block. An
    ''' empty match also yields True.
    ''' </summary>
    Public Function J060112更CL1(ByVal gikbn1 As Integer) As Boolean
        ' Declared outside the Try so the Finally block can reach it. It stays Nothing if
        ' ExecuteSql2 throws, which is why the Finally tests for Nothing before disposing.
        Dim myReader As OdbcDataReader = Nothing
        ' Becomes True only after every matching row has been updated, and it is the only value
        ' returned.
        Dim flag As Boolean = False
        ' The select list holds the key columns (PKSEQ, NENDO, TCD, HCD, DIV, CHKKEY) followed by
        ' the same block of J columns that the UPDATE resets. Each column is aliased with a tb1_
        ' prefix, and the loop reads the key values back by those alias names, so renaming an
        ' alias means changing the matching myReader lookup.
        Dim sql As String = "select "
        ' PKSEQ supplies the WHERE of each per-row UPDATE.
        sql = sql & " tb1.PKSEQ as tb1_PKSEQ"
        sql = sql & ",tb1.NENDO as tb1_NENDO"
        sql = sql & ",tb1.TUKI as tb1_TUKI"
        sql = sql & ",tb1.TCD as tb1_TCD"
        sql = sql & ",tb1.HCD as tb1_HCD"
        sql = sql & ",tb1.DIV as tb1_DIV"
        sql = sql & ",tb1.CHKKEY as tb1_CHKKEY"
        ' The J columns come in groups of a four-digit stem with suffixes 01 to 09. Here stems
        ' 1001 to 1004 and 1040 appear, the same stems the UPDATE blanks with empty strings.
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
        ' Stems 1041, 1044, 1045, 1341, 1345, 1641 and 1645 follow; the UPDATE sets these to the
        ' number 0 rather than to an empty string.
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
        ' The 2xxx half is laid out like the 1xxx groups above: stems 2001 to 2004 and 2040, then
        ' 2041, 2044, 2045, 2341, 2345, 2641 and 2645. Each 1xxx stem has a 2xxx counterpart with
        ' the same suffixes.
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
        ' Only JISY07011 is read. The alias tb1 is needed because the correlated subquery in the
        ' WHERE refers back to tb1.TCD and tb1.HCD.
        sql = sql & " from JISY07011 as tb1"
        ' NENDO is compared as a quoted string and TCD and HCD as bare numbers, while 06 is a
        ' numeric literal matching DIV = 6. gikbn1 is spliced in as a constant, so at most one OR
        ' branch can hold. With gikbn1 = 0 and InsurerNumber = 312, only HCD 312 rows are taken.
        ' With gikbn1 = 1, a row is taken when the 保険者マスタ entry for its TCD and HCD has SEL = 1,
        ' and a missing entry yields NULL, so that row is skipped. The HCD range applies in both
        ' cases, so an InsurerNumber of 150 matches nothing.
        sql = sql & "  where tb1.NENDO =  '" & FiscalYear & "'  and  tb1.TCD =  " & PrefectureNumber.ToString & _
            "  and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & _
            " = 0) or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & _
            gikbn1.ToString & "= 1))  and  tb1.HCD between 300 and 887   and  tb1.DIV = 06 "
        ' Everything that touches the database sits inside the Try, so any driver or SQL error is
        ' rewrapped with the method name and the reader is still disposed.
        Try
            ' ExecuteSql2 returns an open reader for the select, and the updates below run while
            ' it is still positioned on rows of the same table.
            myReader = _database.ExecuteSql2(sql)
            ' With no matching rows the loop is skipped and the method still reports True.
            If myReader.HasRows Then
                ' Each Read advances to one selected row, and each row builds and executes its own
                ' UPDATE before the next Read.
                While myReader.Read
                    ' The SET list first rewrites NENDO, TCD, HCD, DIV and CHKKEY with the values
                    ' just read, so those columns keep their contents. The actual change is the
                    ' reset of the J block that follows.
                    Dim up As String = "UPDATE JISY07011 SET "
                    ' Single quotes in the value are doubled so it stays one SQL string literal;
                    ' for example, ab'c is written as 'ab''c'.
                    up = up & " NENDO =  '" & Replace(myReader("tb1_NENDO").ToString(), "'", "''") & "'"
                    ' TCD, HCD and DIV are concatenated without quotes, so they enter the
                    ' statement as numeric literals in whatever text form the reader value
                    ' converts to.
                    up = up & ",TCD =  " & myReader("tb1_TCD")
                    up = up & ",HCD =  " & myReader("tb1_HCD")
                    up = up & ",DIV =  " & myReader("tb1_DIV")
                    ' CHKKEY is escaped the same way as NENDO.
                    up = up & ",CHKKEY =  '" & Replace(myReader("tb1_CHKKEY").ToString(), "'", "''") & "'"
                    ' Stems 1001 to 1004 and 1040 are set to an empty string literal, because the
                    ' two quote characters inside the VB string produce '' in the SQL text.
                    up = up & ",J100101 =  ''"
                    up = up & ",J100102 =  ''"
                    up = up & ",J100103 =  ''"
                    up = up & ",J100104 =  ''"
                    up = up & ",J100105 =  ''"
                    up = up & ",J100106 =  ''"
                    up = up & ",J100107 =  ''"
                    up = up & ",J100108 =  ''"
                    up = up & ",J100109 =  ''"
                    up = up & ",J100201 =  ''"
                    up = up & ",J100202 =  ''"
                    up = up & ",J100203 =  ''"
                    up = up & ",J100204 =  ''"
                    up = up & ",J100205 =  ''"
                    up = up & ",J100206 =  ''"
                    up = up & ",J100207 =  ''"
                    up = up & ",J100208 =  ''"
                    up = up & ",J100209 =  ''"
                    up = up & ",J100301 =  ''"
                    up = up & ",J100302 =  ''"
                    up = up & ",J100303 =  ''"
                    up = up & ",J100304 =  ''"
                    up = up & ",J100305 =  ''"
                    up = up & ",J100306 =  ''"
                    up = up & ",J100307 =  ''"
                    up = up & ",J100308 =  ''"
                    up = up & ",J100309 =  ''"
                    up = up & ",J100401 =  ''"
                    up = up & ",J100402 =  ''"
                    up = up & ",J100403 =  ''"
                    up = up & ",J100404 =  ''"
                    up = up & ",J100405 =  ''"
                    up = up & ",J100406 =  ''"
                    up = up & ",J100407 =  ''"
                    up = up & ",J100408 =  ''"
                    up = up & ",J100409 =  ''"
                    up = up & ",J104001 =  ''"
                    up = up & ",J104002 =  ''"
                    up = up & ",J104003 =  ''"
                    up = up & ",J104004 =  ''"
                    up = up & ",J104005 =  ''"
                    up = up & ",J104006 =  ''"
                    up = up & ",J104007 =  ''"
                    up = up & ",J104008 =  ''"
                    up = up & ",J104009 =  ''"
                    ' From here, stems 1041, 1044, 1045, 1341, 1345, 1641 and 1645 are set to the
                    ' number 0. The & 0 turns the integer into the text 0, giving for example
                    ' ",J104101 =  0". When adding a column, follow the literal form its group
                    ' already uses here.
                    up = up & ",J104101 =  " & 0
                    up = up & ",J104102 =  " & 0
                    up = up & ",J104103 =  " & 0
                    up = up & ",J104104 =  " & 0
                    up = up & ",J104105 =  " & 0
                    up = up & ",J104106 =  " & 0
                    up = up & ",J104107 =  " & 0
                    up = up & ",J104108 =  " & 0
                    up = up & ",J104109 =  " & 0
                    up = up & ",J104401 =  " & 0
                    up = up & ",J104402 =  " & 0
                    up = up & ",J104403 =  " & 0
                    up = up & ",J104404 =  " & 0
                    up = up & ",J104405 =  " & 0
                    up = up & ",J104406 =  " & 0
                    up = up & ",J104407 =  " & 0
                    up = up & ",J104408 =  " & 0
                    up = up & ",J104409 =  " & 0
                    up = up & ",J104501 =  " & 0
                    up = up & ",J104502 =  " & 0
                    up = up & ",J104503 =  " & 0
                    up = up & ",J104504 =  " & 0
                    up = up & ",J104505 =  " & 0
                    up = up & ",J104506 =  " & 0
                    up = up & ",J104507 =  " & 0
                    up = up & ",J104508 =  " & 0
                    up = up & ",J104509 =  " & 0
                    up = up & ",J134101 =  " & 0
                    up = up & ",J134102 =  " & 0
                    up = up & ",J134103 =  " & 0
                    up = up & ",J134104 =  " & 0
                    up = up & ",J134105 =  " & 0
                    up = up & ",J134106 =  " & 0
                    up = up & ",J134107 =  " & 0
                    up = up & ",J134108 =  " & 0
                    up = up & ",J134109 =  " & 0
                    up = up & ",J134501 =  " & 0
                    up = up & ",J134502 =  " & 0
                    up = up & ",J134503 =  " & 0
                    up = up & ",J134504 =  " & 0
                    up = up & ",J134505 =  " & 0
                    up = up & ",J134506 =  " & 0
                    up = up & ",J134507 =  " & 0
                    up = up & ",J134508 =  " & 0
                    up = up & ",J134509 =  " & 0
                    up = up & ",J164101 =  " & 0
                    up = up & ",J164102 =  " & 0
                    up = up & ",J164103 =  " & 0
                    up = up & ",J164104 =  " & 0
                    up = up & ",J164105 =  " & 0
                    up = up & ",J164106 =  " & 0
                    up = up & ",J164107 =  " & 0
                    up = up & ",J164108 =  " & 0
                    up = up & ",J164109 =  " & 0
                    up = up & ",J164501 =  " & 0
                    up = up & ",J164502 =  " & 0
                    up = up & ",J164503 =  " & 0
                    up = up & ",J164504 =  " & 0
                    up = up & ",J164505 =  " & 0
                    up = up & ",J164506 =  " & 0
                    up = up & ",J164507 =  " & 0
                    up = up & ",J164508 =  " & 0
                    up = up & ",J164509 =  " & 0
                    ' The 2xxx half repeats the pattern: stems 2001 to 2004 and 2040 become empty
                    ' strings.
                    up = up & ",J200101 =  ''"
                    up = up & ",J200102 =  ''"
                    up = up & ",J200103 =  ''"
                    up = up & ",J200104 =  ''"
                    up = up & ",J200105 =  ''"
                    up = up & ",J200106 =  ''"
                    up = up & ",J200107 =  ''"
                    up = up & ",J200108 =  ''"
                    up = up & ",J200109 =  ''"
                    up = up & ",J200201 =  ''"
                    up = up & ",J200202 =  ''"
                    up = up & ",J200203 =  ''"
                    up = up & ",J200204 =  ''"
                    up = up & ",J200205 =  ''"
                    up = up & ",J200206 =  ''"
                    up = up & ",J200207 =  ''"
                    up = up & ",J200208 =  ''"
                    up = up & ",J200209 =  ''"
                    up = up & ",J200301 =  ''"
                    up = up & ",J200302 =  ''"
                    up = up & ",J200303 =  ''"
                    up = up & ",J200304 =  ''"
                    up = up & ",J200305 =  ''"
                    up = up & ",J200306 =  ''"
                    up = up & ",J200307 =  ''"
                    up = up & ",J200308 =  ''"
                    up = up & ",J200309 =  ''"
                    up = up & ",J200401 =  ''"
                    up = up & ",J200402 =  ''"
                    up = up & ",J200403 =  ''"
                    up = up & ",J200404 =  ''"
                    up = up & ",J200405 =  ''"
                    up = up & ",J200406 =  ''"
                    up = up & ",J200407 =  ''"
                    up = up & ",J200408 =  ''"
                    up = up & ",J200409 =  ''"
                    up = up & ",J204001 =  ''"
                    up = up & ",J204002 =  ''"
                    up = up & ",J204003 =  ''"
                    up = up & ",J204004 =  ''"
                    up = up & ",J204005 =  ''"
                    up = up & ",J204006 =  ''"
                    up = up & ",J204007 =  ''"
                    up = up & ",J204008 =  ''"
                    up = up & ",J204009 =  ''"
                    ' Stems 2041, 2044, 2045, 2341, 2345, 2641 and 2645 become 0, mirroring the
                    ' numeric 1xxx groups.
                    up = up & ",J204101 =  " & 0
                    up = up & ",J204102 =  " & 0
                    up = up & ",J204103 =  " & 0
                    up = up & ",J204104 =  " & 0
                    up = up & ",J204105 =  " & 0
                    up = up & ",J204106 =  " & 0
                    up = up & ",J204107 =  " & 0
                    up = up & ",J204108 =  " & 0
                    up = up & ",J204109 =  " & 0
                    up = up & ",J204401 =  " & 0
                    up = up & ",J204402 =  " & 0
                    up = up & ",J204403 =  " & 0
                    up = up & ",J204404 =  " & 0
                    up = up & ",J204405 =  " & 0
                    up = up & ",J204406 =  " & 0
                    up = up & ",J204407 =  " & 0
                    up = up & ",J204408 =  " & 0
                    up = up & ",J204409 =  " & 0
                    up = up & ",J204501 =  " & 0
                    up = up & ",J204502 =  " & 0
                    up = up & ",J204503 =  " & 0
                    up = up & ",J204504 =  " & 0
                    up = up & ",J204505 =  " & 0
                    up = up & ",J204506 =  " & 0
                    up = up & ",J204507 =  " & 0
                    up = up & ",J204508 =  " & 0
                    up = up & ",J204509 =  " & 0
                    up = up & ",J234101 =  " & 0
                    up = up & ",J234102 =  " & 0
                    up = up & ",J234103 =  " & 0
                    up = up & ",J234104 =  " & 0
                    up = up & ",J234105 =  " & 0
                    up = up & ",J234106 =  " & 0
                    up = up & ",J234107 =  " & 0
                    up = up & ",J234108 =  " & 0
                    up = up & ",J234109 =  " & 0
                    up = up & ",J234501 =  " & 0
                    up = up & ",J234502 =  " & 0
                    up = up & ",J234503 =  " & 0
                    up = up & ",J234504 =  " & 0
                    up = up & ",J234505 =  " & 0
                    up = up & ",J234506 =  " & 0
                    up = up & ",J234507 =  " & 0
                    up = up & ",J234508 =  " & 0
                    up = up & ",J234509 =  " & 0
                    up = up & ",J264101 =  " & 0
                    up = up & ",J264102 =  " & 0
                    up = up & ",J264103 =  " & 0
                    up = up & ",J264104 =  " & 0
                    up = up & ",J264105 =  " & 0
                    up = up & ",J264106 =  " & 0
                    up = up & ",J264107 =  " & 0
                    up = up & ",J264108 =  " & 0
                    up = up & ",J264109 =  " & 0
                    up = up & ",J264501 =  " & 0
                    up = up & ",J264502 =  " & 0
                    up = up & ",J264503 =  " & 0
                    up = up & ",J264504 =  " & 0
                    up = up & ",J264505 =  " & 0
                    up = up & ",J264506 =  " & 0
                    up = up & ",J264507 =  " & 0
                    up = up & ",J264508 =  " & 0
                    up = up & ",J264509 =  " & 0
                    ' Limits each UPDATE to rows carrying the PKSEQ of the row just read,
                    ' concatenated as a bare number.
                    up = up & " where PKSEQ = " & myReader("tb1_PKSEQ") & ";"
                    ' Each row's UPDATE is executed at once, with one call per row. This method
                    ' opens no transaction itself, so if a later row fails, rows already updated
                    ' stay changed unless a caller's transaction covers them.
                    _database.ExecuteSql(up)
                End While
            End If
            ' Reached only after the loop finishes without an exception, so True means every
            ' selected row's UPDATE was executed.
            flag = True
            ' Exit Try jumps to the Finally block and then to the Return.
            Exit Try
        Catch ex As Exception
            ' The method name is prefixed to the message and the original exception is kept as
            ' InnerException, so callers can see which step failed and still inspect the driver
            ' error. flag is never returned on this path.
            Throw New Exception("J060112更CL1 " & ex.Message, ex)
        Finally
            ' Runs on both success and failure. The Nothing check covers a failure in ExecuteSql2
            ' before any reader was assigned.
            If myReader IsNot Nothing Then
                myReader.Dispose()
            End If
        End Try
        ' Always True here, since the only path that leaves flag False ends in the Throw above.
        Return flag
    End Function
End Class
