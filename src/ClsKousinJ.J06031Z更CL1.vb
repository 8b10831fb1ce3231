' Clears selected figures in table JISY07031 for one set of rows. It selects the rows for the
' class's FiscalYear and PrefectureNumber whose HCD lies between 300 and 887 and whose DIV is 2,
' narrowed either to InsurerNumber or to insurers flagged in 保険者マスタ, depending on gikbn1. It then
' sends one UPDATE per row, keyed by PKSEQ, through the same _database object while the reader is
' still open on the select. Each UPDATE blanks or zeroes most column blocks, writes the
' J1042/J1047/J1048 and J2042/J2047/J2048 blocks back with the values just read, and leaves all
' other rows untouched.
Option Strict Off
Option Explicit On

Imports System.Data.Odbc

Partial Public Class ClsKousinJ

    ''' <summary>
    ''' gikbn1 picks the insurer filter: 0 limits the work to the single insurer in InsurerNumber,
    ''' and 1 takes every insurer whose SEL is 1 in 保険者マスタ. Any other value satisfies neither branch
    ''' of the filter, so no row is read and the function still returns True. The result is True
    ''' once all matching rows are rewritten; a failure is rethrown rather than reported as False.
    ''' </summary>
    Function J06031Z更CL1(ByVal gikbn1 As Integer) As Boolean

        'データリーダークラス
        Dim myReader_TRKTB As OdbcDataReader = Nothing

        ' The function name doubles as the result variable. It holds False until the loop
        ' finishes, but the only other way out is the rethrow in the Catch, so callers never
        ' actually receive False.
        J06031Z更CL1 = False

        ' SQLSelect is built once; SQLUpdate is rebuilt from scratch for every row inside the
        ' loop, so no text carries over from one row to the next.
        Dim SQLSelect As String
        Dim SQLUpdate As String

        ' Every column is aliased with a tb1_ prefix, and the loop reads values back only by these
        ' aliases. Renaming an alias here without changing the matching myReader_TRKTB("tb1_...")
        ' lookup below makes that lookup fail at run time.
        SQLSelect = "select "

        ' PKSEQ is the key the UPDATE's WHERE clause uses, so each rewrite hits exactly the row it
        ' was read from.
        SQLSelect &= " tb1.PKSEQ as tb1_PKSEQ"
        SQLSelect &= ",tb1.NENDO as tb1_NENDO"
        SQLSelect &= ",tb1.TUKI as tb1_TUKI"
        SQLSelect &= ",tb1.TCD as tb1_TCD"
        SQLSelect &= ",tb1.HCD as tb1_HCD"
        SQLSelect &= ",tb1.DIV as tb1_DIV"
        SQLSelect &= ",tb1.CHKKEY as tb1_CHKKEY"
        ' The J1001 to J1004 and J1040 blocks are read here, but the UPDATE sets them to empty
        ' strings without looking at what was read.
        SQLSelect &= ",tb1.J100101 as tb1_J100101"
        SQLSelect &= ",tb1.J100102 as tb1_J100102"
        SQLSelect &= ",tb1.J100103 as tb1_J100103"
        SQLSelect &= ",tb1.J100104 as tb1_J100104"
        SQLSelect &= ",tb1.J100105 as tb1_J100105"
        SQLSelect &= ",tb1.J100106 as tb1_J100106"
        SQLSelect &= ",tb1.J100107 as tb1_J100107"
        SQLSelect &= ",tb1.J100108 as tb1_J100108"
        SQLSelect &= ",tb1.J100109 as tb1_J100109"
        SQLSelect &= ",tb1.J100201 as tb1_J100201"
        SQLSelect &= ",tb1.J100202 as tb1_J100202"
        SQLSelect &= ",tb1.J100203 as tb1_J100203"
        SQLSelect &= ",tb1.J100204 as tb1_J100204"
        SQLSelect &= ",tb1.J100205 as tb1_J100205"
        SQLSelect &= ",tb1.J100206 as tb1_J100206"
        SQLSelect &= ",tb1.J100207 as tb1_J100207"
        SQLSelect &= ",tb1.J100208 as tb1_J100208"
        SQLSelect &= ",tb1.J100209 as tb1_J100209"
        SQLSelect &= ",tb1.J100301 as tb1_J100301"
        SQLSelect &= ",tb1.J100302 as tb1_J100302"
        SQLSelect &= ",tb1.J100303 as tb1_J100303"
        SQLSelect &= ",tb1.J100304 as tb1_J100304"
        SQLSelect &= ",tb1.J100305 as tb1_J100305"
        SQLSelect &= ",tb1.J100306 as tb1_J100306"
        SQLSelect &= ",tb1.J100307 as tb1_J100307"
        SQLSelect &= ",tb1.J100308 as tb1_J100308"
        SQLSelect &= ",tb1.J100309 as tb1_J100309"
        SQLSelect &= ",tb1.J100401 as tb1_J100401"
        SQLSelect &= ",tb1.J100402 as tb1_J100402"
        SQLSelect &= ",tb1.J100403 as tb1_J100403"
        SQLSelect &= ",tb1.J100404 as tb1_J100404"
        SQLSelect &= ",tb1.J100405 as tb1_J100405"
        SQLSelect &= ",tb1.J100406 as tb1_J100406"
        SQLSelect &= ",tb1.J100407 as tb1_J100407"
        SQLSelect &= ",tb1.J100408 as tb1_J100408"
        SQLSelect &= ",tb1.J100409 as tb1_J100409"
        SQLSelect &= ",tb1.J104001 as tb1_J104001"
        SQLSelect &= ",tb1.J104002 as tb1_J104002"
        SQLSelect &= ",tb1.J104003 as tb1_J104003"
        SQLSelect &= ",tb1.J104004 as tb1_J104004"
        SQLSelect &= ",tb1.J104005 as tb1_J104005"
        SQLSelect &= ",tb1.J104006 as tb1_J104006"
        SQLSelect &= ",tb1.J104007 as tb1_J104007"
        SQLSelect &= ",tb1.J104008 as tb1_J104008"
        SQLSelect &= ",tb1.J104009 as tb1_J104009"
        ' Of the J104 blocks, only J1042, J1047 and J1048 are actually used from the reader. The
        ' UPDATE copies them back unchanged, while J1041, J1044 and J1045 are overwritten with 0.
        SQLSelect &= ",tb1.J104101 as tb1_J104101"
        SQLSelect &= ",tb1.J104102 as tb1_J104102"
        SQLSelect &= ",tb1.J104103 as tb1_J104103"
        SQLSelect &= ",tb1.J104104 as tb1_J104104"
        SQLSelect &= ",tb1.J104105 as tb1_J104105"
        SQLSelect &= ",tb1.J104106 as tb1_J104106"
        SQLSelect &= ",tb1.J104107 as tb1_J104107"
        SQLSelect &= ",tb1.J104108 as tb1_J104108"
        SQLSelect &= ",tb1.J104109 as tb1_J104109"
        SQLSelect &= ",tb1.J104201 as tb1_J104201"
        SQLSelect &= ",tb1.J104202 as tb1_J104202"
        SQLSelect &= ",tb1.J104203 as tb1_J104203"
        SQLSelect &= ",tb1.J104204 as tb1_J104204"
        SQLSelect &= ",tb1.J104205 as tb1_J104205"
        SQLSelect &= ",tb1.J104206 as tb1_J104206"
        SQLSelect &= ",tb1.J104207 as tb1_J104207"
        SQLSelect &= ",tb1.J104208 as tb1_J104208"
        SQLSelect &= ",tb1.J104209 as tb1_J104209"
        SQLSelect &= ",tb1.J104701 as tb1_J104701"
        SQLSelect &= ",tb1.J104702 as tb1_J104702"
        SQLSelect &= ",tb1.J104703 as tb1_J104703"
        SQLSelect &= ",tb1.J104704 as tb1_J104704"
        SQLSelect &= ",tb1.J104705 as tb1_J104705"
        SQLSelect &= ",tb1.J104706 as tb1_J104706"
        SQLSelect &= ",tb1.J104707 as tb1_J104707"
        SQLSelect &= ",tb1.J104708 as tb1_J104708"
        SQLSelect &= ",tb1.J104709 as tb1_J104709"
        SQLSelect &= ",tb1.J104801 as tb1_J104801"
        SQLSelect &= ",tb1.J104802 as tb1_J104802"
        SQLSelect &= ",tb1.J104803 as tb1_J104803"
        SQLSelect &= ",tb1.J104804 as tb1_J104804"
        SQLSelect &= ",tb1.J104805 as tb1_J104805"
        SQLSelect &= ",tb1.J104806 as tb1_J104806"
        SQLSelect &= ",tb1.J104807 as tb1_J104807"
        SQLSelect &= ",tb1.J104808 as tb1_J104808"
        SQLSelect &= ",tb1.J104809 as tb1_J104809"
        SQLSelect &= ",tb1.J104401 as tb1_J104401"
        SQLSelect &= ",tb1.J104402 as tb1_J104402"
        SQLSelect &= ",tb1.J104403 as tb1_J104403"
        SQLSelect &= ",tb1.J104404 as tb1_J104404"
        SQLSelect &= ",tb1.J104405 as tb1_J104405"
        SQLSelect &= ",tb1.J104406 as tb1_J104406"
        SQLSelect &= ",tb1.J104407 as tb1_J104407"
        SQLSelect &= ",tb1.J104408 as tb1_J104408"
        SQLSelect &= ",tb1.J104409 as tb1_J104409"
        SQLSelect &= ",tb1.J104501 as tb1_J104501"
        SQLSelect &= ",tb1.J104502 as tb1_J104502"
        SQLSelect &= ",tb1.J104503 as tb1_J104503"
        SQLSelect &= ",tb1.J104504 as tb1_J104504"
        SQLSelect &= ",tb1.J104505 as tb1_J104505"
        SQLSelect &= ",tb1.J104506 as tb1_J104506"
        SQLSelect &= ",tb1.J104507 as tb1_J104507"
        SQLSelect &= ",tb1.J104508 as tb1_J104508"
        SQLSelect &= ",tb1.J104509 as tb1_J104509"
        ' The J2 columns mirror the J1 layout one for one, and the UPDATE treats them in the same
        ' way: J2001 to J2004 and J2040 are blanked, J2041, J2044 and J2045 are zeroed, and J2042,
        ' J2047 and J2048 are kept.
        SQLSelect &= ",tb1.J200101 as tb1_J200101"
        SQLSelect &= ",tb1.J200102 as tb1_J200102"
        SQLSelect &= ",tb1.J200103 as tb1_J200103"
        SQLSelect &= ",tb1.J200104 as tb1_J200104"
        SQLSelect &= ",tb1.J200105 as tb1_J200105"
        SQLSelect &= ",tb1.J200106 as tb1_J200106"
        SQLSelect &= ",tb1.J200107 as tb1_J200107"
        SQLSelect &= ",tb1.J200108 as tb1_J200108"
        SQLSelect &= ",tb1.J200109 as tb1_J200109"
        SQLSelect &= ",tb1.J200201 as tb1_J200201"
        SQLSelect &= ",tb1.J200202 as tb1_J200202"
        SQLSelect &= ",tb1.J200203 as tb1_J200203"
        SQLSelect &= ",tb1.J200204 as tb1_J200204"
        SQLSelect &= ",tb1.J200205 as tb1_J200205"
        SQLSelect &= ",tb1.J200206 as tb1_J200206"
        SQLSelect &= ",tb1.J200207 as tb1_J200207"
        SQLSelect &= ",tb1.J200208 as tb1_J200208"
        SQLSelect &= ",tb1.J200209 as tb1_J200209"
        SQLSelect &= ",tb1.J200301 as tb1_J200301"
        SQLSelect &= ",tb1.J200302 as tb1_J200302"
        SQLSelect &= ",tb1.J200303 as tb1_J200303"
        SQLSelect &= ",tb1.J200304 as tb1_J200304"
        SQLSelect &= ",tb1.J200305 as tb1_J200305"
        SQLSelect &= ",tb1.J200306 as tb1_J200306"
        SQLSelect &= ",tb1.J200307 as tb1_J200307"
        SQLSelect &= ",tb1.J200308 as tb1_J200308"
        SQLSelect &= ",tb1.J200309 as tb1_J200309"
        SQLSelect &= ",tb1.J200401 as tb1_J200401"
        SQLSelect &= ",tb1.J200402 as tb1_J200402"
        SQLSelect &= ",tb1.J200403 as tb1_J200403"
        SQLSelect &= ",tb1.J200404 as tb1_J200404"
        SQLSelect &= ",tb1.J200405 as tb1_J200405"
        SQLSelect &= ",tb1.J200406 as tb1_J200406"
        SQLSelect &= ",tb1.J200407 as tb1_J200407"
        SQLSelect &= ",tb1.J200408 as tb1_J200408"
        SQLSelect &= ",tb1.J200409 as tb1_J200409"
        SQLSelect &= ",tb1.J204001 as tb1_J204001"
        SQLSelect &= ",tb1.J204002 as tb1_J204002"
        SQLSelect &= ",tb1.J204003 as tb1_J204003"
        SQLSelect &= ",tb1.J204004 as tb1_J204004"
        SQLSelect &= ",tb1.J204005 as tb1_J204005"
        SQLSelect &= ",tb1.J204006 as tb1_J204006"
        SQLSelect &= ",tb1.J204007 as tb1_J204007"
        SQLSelect &= ",tb1.J204008 as tb1_J204008"
        SQLSelect &= ",tb1.J204009 as tb1_J204009"
        SQLSelect &= ",tb1.J204101 as tb1_J204101"
        SQLSelect &= ",tb1.J204102 as tb1_J204102"
        SQLSelect &= ",tb1.J204103 as tb1_J204103"
        SQLSelect &= ",tb1.J204104 as tb1_J204104"
        SQLSelect &= ",tb1.J204105 as tb1_J204105"
        SQLSelect &= ",tb1.J204106 as tb1_J204106"
        SQLSelect &= ",tb1.J204107 as tb1_J204107"
        SQLSelect &= ",tb1.J204108 as tb1_J204108"
        SQLSelect &= ",tb1.J204109 as tb1_J204109"
        SQLSelect &= ",tb1.J204201 as tb1_J204201"
        SQLSelect &= ",tb1.J204202 as tb1_J204202"
        SQLSelect &= ",tb1.J204203 as tb1_J204203"
        SQLSelect &= ",tb1.J204204 as tb1_J204204"
        SQLSelect &= ",tb1.J204205 as tb1_J204205"
        SQLSelect &= ",tb1.J204206 as tb1_J204206"
        SQLSelect &= ",tb1.J204207 as tb1_J204207"
        SQLSelect &= ",tb1.J204208 as tb1_J204208"
        SQLSelect &= ",tb1.J204209 as tb1_J204209"
        SQLSelect &= ",tb1.J204701 as tb1_J204701"
        SQLSelect &= ",tb1.J204702 as tb1_J204702"
        SQLSelect &= ",tb1.J204703 as tb1_J204703"
        SQLSelect &= ",tb1.J204704 as tb1_J204704"
        SQLSelect &= ",tb1.J204705 as tb1_J204705"
        SQLSelect &= ",tb1.J204706 as tb1_J204706"
        SQLSelect &= ",tb1.J204707 as tb1_J204707"
        SQLSelect &= ",tb1.J204708 as tb1_J204708"
        SQLSelect &= ",tb1.J204709 as tb1_J204709"
        SQLSelect &= ",tb1.J204801 as tb1_J204801"
        SQLSelect &= ",tb1.J204802 as tb1_J204802"
        SQLSelect &= ",tb1.J204803 as tb1_J204803"
        SQLSelect &= ",tb1.J204804 as tb1_J204804"
        SQLSelect &= ",tb1.J204805 as tb1_J204805"
        SQLSelect &= ",tb1.J204806 as tb1_J204806"
        SQLSelect &= ",tb1.J204807 as tb1_J204807"
        SQLSelect &= ",tb1.J204808 as tb1_J204808"
        SQLSelect &= ",tb1.J204809 as tb1_J204809"
        SQLSelect &= ",tb1.J204401 as tb1_J204401"
        SQLSelect &= ",tb1.J204402 as tb1_J204402"
        SQLSelect &= ",tb1.J204403 as tb1_J204403"
        SQLSelect &= ",tb1.J204404 as tb1_J204404"
        SQLSelect &= ",tb1.J204405 as tb1_J204405"
        SQLSelect &= ",tb1.J204406 as tb1_J204406"
        SQLSelect &= ",tb1.J204407 as tb1_J204407"
        SQLSelect &= ",tb1.J204408 as tb1_J204408"
        SQLSelect &= ",tb1.J204409 as tb1_J204409"
        SQLSelect &= ",tb1.J204501 as tb1_J204501"
        SQLSelect &= ",tb1.J204502 as tb1_J204502"
        SQLSelect &= ",tb1.J204503 as tb1_J204503"
        SQLSelect &= ",tb1.J204504 as tb1_J204504"
        SQLSelect &= ",tb1.J204505 as tb1_J204505"
        SQLSelect &= ",tb1.J204506 as tb1_J204506"
        SQLSelect &= ",tb1.J204507 as tb1_J204507"
        SQLSelect &= ",tb1.J204508 as tb1_J204508"
        SQLSelect &= ",tb1.J204509 as tb1_J204509"

        ' Only table JISY07031 is read and updated. 保険者マスタ is consulted solely inside the filter
        ' below.
        SQLSelect &= " from JISY07031 as tb1"
        ' FiscalYear is compared as a quoted string. PrefectureNumber and InsurerNumber below go
        ' in as bare numbers, so the NENDO column is matched as text while TCD and HCD are matched
        ' as numbers.
        SQLSelect &= "  where tb1.NENDO =  '" & FiscalYear & "' "
        SQLSelect &= " and  tb1.TCD =  " & PrefectureNumber.ToString() & " "
        ' The two branches are joined by OR, and each carries a constant test built from gikbn1.
        ' Only the branch whose constant test is true can match. For example, with gikbn1 = 0 and
        ' InsurerNumber = 350, the text reads "(HCD = 350 and 0 = 0) or (SEL = 1 and 0 = 1)". Only
        ' insurer 350 qualifies.
        SQLSelect &= " and  ((tb1.HCD =  " & InsurerNumber.ToString() & " "
        SQLSelect &= " and   " & gikbn1.ToString() & " = 0) or ( "
        ' A scalar subquery that looks up the master row with the same TCD and HCD as the data
        ' row. If no master row exists it yields NULL, the comparison with 1 is not true, and the
        ' data row is skipped. If it returns more than one row, the database raises an error,
        ' which reaches the Catch below.
        SQLSelect &= "(select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1 "
        ' With gikbn1 = 1, the text becomes "(HCD = ... and 1 = 0) or (SEL = 1 and 1 = 1)". The
        ' InsurerNumber branch drops out, and every HCD in the prefecture whose master row has SEL
        ' = 1 qualifies.
        SQLSelect &= " and   " & gikbn1.ToString() & "= 1)) "

        ' This range applies on top of both branches. For instance, gikbn1 = 0 with an
        ' InsurerNumber of 250 selects nothing, because 250 lies below 300.
        SQLSelect &= " and  tb1.HCD between 300 and 887 "
        ' The literal 02 is a numeric literal, so rows are matched where DIV equals 2.
        SQLSelect &= " and  tb1.DIV = 02 "
        ' Everything that touches the database runs inside this Try, so any failure of the select
        ' or of a single UPDATE ends the loop at once. This method opens no transaction of its
        ' own, so updates already sent before a failure are kept or undone only according to how
        ' _database is set up.
        Try

            ' The reader is forward-only and stays open for the whole loop. Every UPDATE below is
            ' executed while it is still positioned on a row.
            myReader_TRKTB = _database.ExecuteSql2(SQLSelect)

            ' HasRows guards the loop. With no matching rows the function skips straight to
            ' returning True.
            If myReader_TRKTB.HasRows Then
                While myReader_TRKTB.Read()
                    ' The statement is rebuilt per row. Its SET list first rewrites the
                    ' identifying columns with their own just-read values, so NENDO, TCD, HCD, DIV
                    ' and CHKKEY end up as they were.
                    SQLUpdate = "UPDATE JISY07031 SET "
                    ' NENDO is re-quoted as text, matching how the select compared it. TCD, HCD
                    ' and DIV below are written unquoted, as read.
                    SQLUpdate &= " NENDO =  '" & myReader_TRKTB("tb1_NENDO") & "'"
                    SQLUpdate &= ",TCD =  " & myReader_TRKTB("tb1_TCD")
                    SQLUpdate &= ",HCD =  " & myReader_TRKTB("tb1_HCD")
                    SQLUpdate &= ",DIV =  " & myReader_TRKTB("tb1_DIV")
                    ' CHKKEY is the one copied text value. Doubling each single quote keeps a
                    ' value such as O'A as the literal 'O''A' instead of ending the string early.
                    SQLUpdate &= ",CHKKEY =  '" & myReader_TRKTB("tb1_CHKKEY").ToString().Replace("'", "''") & "'"

                    ' The text columns of the J1001 to J1004 and J1040 blocks, 45 in all, are set
                    ' to the empty string.
                    SQLUpdate &= ",J100101 =  ''"
                    SQLUpdate &= ",J100102 =  ''"
                    SQLUpdate &= ",J100103 =  ''"
                    SQLUpdate &= ",J100104 =  ''"
                    SQLUpdate &= ",J100105 =  ''"
                    SQLUpdate &= ",J100106 =  ''"
                    SQLUpdate &= ",J100107 =  ''"
                    SQLUpdate &= ",J100108 =  ''"
                    SQLUpdate &= ",J100109 =  ''"
                    SQLUpdate &= ",J100201 =  ''"
                    SQLUpdate &= ",J100202 =  ''"
                    SQLUpdate &= ",J100203 =  ''"
                    SQLUpdate &= ",J100204 =  ''"
                    SQLUpdate &= ",J100205 =  ''"
                    SQLUpdate &= ",J100206 =  ''"
                    SQLUpdate &= ",J100207 =  ''"
                    SQLUpdate &= ",J100208 =  ''"
                    SQLUpdate &= ",J100209 =  ''"
                    SQLUpdate &= ",J100301 =  ''"
                    SQLUpdate &= ",J100302 =  ''"
                    SQLUpdate &= ",J100303 =  ''"
                    SQLUpdate &= ",J100304 =  ''"
                    SQLUpdate &= ",J100305 =  ''"
                    SQLUpdate &= ",J100306 =  ''"
                    SQLUpdate &= ",J100307 =  ''"
                    SQLUpdate &= ",J100308 =  ''"
                    SQLUpdate &= ",J100309 =  ''"
                    SQLUpdate &= ",J100401 =  ''"
                    SQLUpdate &= ",J100402 =  ''"
                    SQLUpdate &= ",J100403 =  ''"
                    SQLUpdate &= ",J100404 =  ''"
                    SQLUpdate &= ",J100405 =  ''"
                    SQLUpdate &= ",J100406 =  ''"
                    SQLUpdate &= ",J100407 =  ''"
                    SQLUpdate &= ",J100408 =  ''"
                    SQLUpdate &= ",J100409 =  ''"
                    SQLUpdate &= ",J104001 =  ''"
                    SQLUpdate &= ",J104002 =  ''"
                    SQLUpdate &= ",J104003 =  ''"
                    SQLUpdate &= ",J104004 =  ''"
                    SQLUpdate &= ",J104005 =  ''"
                    SQLUpdate &= ",J104006 =  ''"
                    SQLUpdate &= ",J104007 =  ''"
                    SQLUpdate &= ",J104008 =  ''"
                    SQLUpdate &= ",J104009 =  ''"
                    ' The J1041 block is set to 0. The & 0 appends the character "0", so the SQL
                    ' reads "J104101 = 0".
                    SQLUpdate &= ",J104101 =  " & 0
                    SQLUpdate &= ",J104102 =  " & 0
                    SQLUpdate &= ",J104103 =  " & 0
                    SQLUpdate &= ",J104104 =  " & 0
                    SQLUpdate &= ",J104105 =  " & 0
                    SQLUpdate &= ",J104106 =  " & 0
                    SQLUpdate &= ",J104107 =  " & 0
                    SQLUpdate &= ",J104108 =  " & 0
                    SQLUpdate &= ",J104109 =  " & 0
                    ' The J1042 block is written back with the value just read, so its stored
                    ' figures are unchanged. Each value is appended as it comes from the reader,
                    ' with no quoting, so these columns are handled as numbers.
                    SQLUpdate &= ",J104201 =  " & myReader_TRKTB("tb1_J104201")
                    SQLUpdate &= ",J104202 =  " & myReader_TRKTB("tb1_J104202")
                    SQLUpdate &= ",J104203 =  " & myReader_TRKTB("tb1_J104203")
                    SQLUpdate &= ",J104204 =  " & myReader_TRKTB("tb1_J104204")
                    SQLUpdate &= ",J104205 =  " & myReader_TRKTB("tb1_J104205")
                    SQLUpdate &= ",J104206 =  " & myReader_TRKTB("tb1_J104206")
                    SQLUpdate &= ",J104207 =  " & myReader_TRKTB("tb1_J104207")
                    SQLUpdate &= ",J104208 =  " & myReader_TRKTB("tb1_J104208")
                    SQLUpdate &= ",J104209 =  " & myReader_TRKTB("tb1_J104209")
                    ' The J1047 block is preserved in the same way as J1042, from the same reader
                    ' row.
                    SQLUpdate &= ",J104701 =  " & myReader_TRKTB("tb1_J104701")
                    SQLUpdate &= ",J104702 =  " & myReader_TRKTB("tb1_J104702")
                    SQLUpdate &= ",J104703 =  " & myReader_TRKTB("tb1_J104703")
                    SQLUpdate &= ",J104704 =  " & myReader_TRKTB("tb1_J104704")
                    SQLUpdate &= ",J104705 =  " & myReader_TRKTB("tb1_J104705")
                    SQLUpdate &= ",J104706 =  " & myReader_TRKTB("tb1_J104706")
                    SQLUpdate &= ",J104707 =  " & myReader_TRKTB("tb1_J104707")
                    SQLUpdate &= ",J104708 =  " & myReader_TRKTB("tb1_J104708")
                    SQLUpdate &= ",J104709 =  " & myReader_TRKTB("tb1_J104709")
                    ' The J1048 block is preserved in the same way, so three of the J104 blocks
                    ' survive the reset.
                    SQLUpdate &= ",J104801 =  " & myReader_TRKTB("tb1_J104801")
                    SQLUpdate &= ",J104802 =  " & myReader_TRKTB("tb1_J104802")
                    SQLUpdate &= ",J104803 =  " & myReader_TRKTB("tb1_J104803")
                    SQLUpdate &= ",J104804 =  " & myReader_TRKTB("tb1_J104804")
                    SQLUpdate &= ",J104805 =  " & myReader_TRKTB("tb1_J104805")
                    SQLUpdate &= ",J104806 =  " & myReader_TRKTB("tb1_J104806")
                    SQLUpdate &= ",J104807 =  " & myReader_TRKTB("tb1_J104807")
                    SQLUpdate &= ",J104808 =  " & myReader_TRKTB("tb1_J104808")
                    SQLUpdate &= ",J104809 =  " & myReader_TRKTB("tb1_J104809")
                    ' The J1044 and J1045 blocks, 18 columns together, are zeroed just like J1041.
                    SQLUpdate &= ",J104401 =  " & 0
                    SQLUpdate &= ",J104402 =  " & 0
                    SQLUpdate &= ",J104403 =  " & 0
                    SQLUpdate &= ",J104404 =  " & 0
                    SQLUpdate &= ",J104405 =  " & 0
                    SQLUpdate &= ",J104406 =  " & 0
                    SQLUpdate &= ",J104407 =  " & 0
                    SQLUpdate &= ",J104408 =  " & 0
                    SQLUpdate &= ",J104409 =  " & 0
                    SQLUpdate &= ",J104501 =  " & 0
                    SQLUpdate &= ",J104502 =  " & 0
                    SQLUpdate &= ",J104503 =  " & 0
                    SQLUpdate &= ",J104504 =  " & 0
                    SQLUpdate &= ",J104505 =  " & 0
                    SQLUpdate &= ",J104506 =  " & 0
                    SQLUpdate &= ",J104507 =  " & 0
                    SQLUpdate &= ",J104508 =  " & 0
                    SQLUpdate &= ",J104509 =  " & 0

                    ' The second half applies the same pattern to the J2 columns. A change to
                    ' which J1 blocks are kept or cleared usually needs the same change here.
                    SQLUpdate &= ",J200101 =  ''"
                    SQLUpdate &= ",J200102 =  ''"
                    SQLUpdate &= ",J200103 =  ''"
                    SQLUpdate &= ",J200104 =  ''"
                    SQLUpdate &= ",J200105 =  ''"
                    SQLUpdate &= ",J200106 =  ''"
                    SQLUpdate &= ",J200107 =  ''"
                    SQLUpdate &= ",J200108 =  ''"
                    SQLUpdate &= ",J200109 =  ''"
                    SQLUpdate &= ",J200201 =  ''"
                    SQLUpdate &= ",J200202 =  ''"
                    SQLUpdate &= ",J200203 =  ''"
                    SQLUpdate &= ",J200204 =  ''"
                    SQLUpdate &= ",J200205 =  ''"
                    SQLUpdate &= ",J200206 =  ''"
                    SQLUpdate &= ",J200207 =  ''"
                    SQLUpdate &= ",J200208 =  ''"
                    SQLUpdate &= ",J200209 =  ''"
                    SQLUpdate &= ",J200301 =  ''"
                    SQLUpdate &= ",J200302 =  ''"
                    SQLUpdate &= ",J200303 =  ''"
                    SQLUpdate &= ",J200304 =  ''"
                    SQLUpdate &= ",J200305 =  ''"
                    SQLUpdate &= ",J200306 =  ''"
                    SQLUpdate &= ",J200307 =  ''"
                    SQLUpdate &= ",J200308 =  ''"
                    SQLUpdate &= ",J200309 =  ''"
                    SQLUpdate &= ",J200401 =  ''"
                    SQLUpdate &= ",J200402 =  ''"
                    SQLUpdate &= ",J200403 =  ''"
                    SQLUpdate &= ",J200404 =  ''"
                    SQLUpdate &= ",J200405 =  ''"
                    SQLUpdate &= ",J200406 =  ''"
                    SQLUpdate &= ",J200407 =  ''"
                    SQLUpdate &= ",J200408 =  ''"
                    SQLUpdate &= ",J200409 =  ''"
                    SQLUpdate &= ",J204001 =  ''"
                    SQLUpdate &= ",J204002 =  ''"
                    SQLUpdate &= ",J204003 =  ''"
                    SQLUpdate &= ",J204004 =  ''"
                    SQLUpdate &= ",J204005 =  ''"
                    SQLUpdate &= ",J204006 =  ''"
                    SQLUpdate &= ",J204007 =  ''"
                    SQLUpdate &= ",J204008 =  ''"
                    SQLUpdate &= ",J204009 =  ''"
                    ' The J2041 block is zeroed, as J1041 was.
                    SQLUpdate &= ",J204101 =  " & 0
                    SQLUpdate &= ",J204102 =  " & 0
                    SQLUpdate &= ",J204103 =  " & 0
                    SQLUpdate &= ",J204104 =  " & 0
                    SQLUpdate &= ",J204105 =  " & 0
                    SQLUpdate &= ",J204106 =  " & 0
                    SQLUpdate &= ",J204107 =  " & 0
                    SQLUpdate &= ",J204108 =  " & 0
                    SQLUpdate &= ",J204109 =  " & 0
                    ' The J2042, J2047 and J2048 blocks are copied back from the reader in the
                    ' same way as their J1 counterparts.
                    SQLUpdate &= ",J204201 =  " & myReader_TRKTB("tb1_J204201")
                    SQLUpdate &= ",J204202 =  " & myReader_TRKTB("tb1_J204202")
                    SQLUpdate &= ",J204203 =  " & myReader_TRKTB("tb1_J204203")
                    SQLUpdate &= ",J204204 =  " & myReader_TRKTB("tb1_J204204")
                    SQLUpdate &= ",J204205 =  " & myReader_TRKTB("tb1_J204205")
                    SQLUpdate &= ",J204206 =  " & myReader_TRKTB("tb1_J204206")
                    SQLUpdate &= ",J204207 =  " & myReader_TRKTB("tb1_J204207")
                    SQLUpdate &= ",J204208 =  " & myReader_TRKTB("tb1_J204208")
                    SQLUpdate &= ",J204209 =  " & myReader_TRKTB("tb1_J204209")
                    SQLUpdate &= ",J204701 =  " & myReader_TRKTB("tb1_J204701")
                    SQLUpdate &= ",J204702 =  " & myReader_TRKTB("tb1_J204702")
                    SQLUpdate &= ",J204703 =  " & myReader_TRKTB("tb1_J204703")
                    SQLUpdate &= ",J204704 =  " & myReader_TRKTB("tb1_J204704")
                    SQLUpdate &= ",J204705 =  " & myReader_TRKTB("tb1_J204705")
                    SQLUpdate &= ",J204706 =  " & myReader_TRKTB("tb1_J204706")
                    SQLUpdate &= ",J204707 =  " & myReader_TRKTB("tb1_J204707")
                    SQLUpdate &= ",J204708 =  " & myReader_TRKTB("tb1_J204708")
                    SQLUpdate &= ",J204709 =  " & myReader_TRKTB("tb1_J204709")
                    SQLUpdate &= ",J204801 =  " & myReader_TRKTB("tb1_J204801")
                    SQLUpdate &= ",J204802 =  " & myReader_TRKTB("tb1_J204802")
                    SQLUpdate &= ",J204803 =  " & myReader_TRKTB("tb1_J204803")
                    SQLUpdate &= ",J204804 =  " & myReader_TRKTB("tb1_J204804")
                    SQLUpdate &= ",J204805 =  " & myReader_TRKTB("tb1_J204805")
                    SQLUpdate &= ",J204806 =  " & myReader_TRKTB("tb1_J204806")
                    SQLUpdate &= ",J204807 =  " & myReader_TRKTB("tb1_J204807")
                    SQLUpdate &= ",J204808 =  " & myReader_TRKTB("tb1_J204808")
                    SQLUpdate &= ",J204809 =  " & myReader_TRKTB("tb1_J204809")
                    ' The J2044 and J2045 blocks are zeroed, which completes the per-row SET list.
                    SQLUpdate &= ",J204401 =  " & 0
                    SQLUpdate &= ",J204402 =  " & 0
                    SQLUpdate &= ",J204403 =  " & 0
                    SQLUpdate &= ",J204404 =  " & 0
                    SQLUpdate &= ",J204405 =  " & 0
                    SQLUpdate &= ",J204406 =  " & 0
                    SQLUpdate &= ",J204407 =  " & 0
                    SQLUpdate &= ",J204408 =  " & 0
                    SQLUpdate &= ",J204409 =  " & 0
                    SQLUpdate &= ",J204501 =  " & 0
                    SQLUpdate &= ",J204502 =  " & 0
                    SQLUpdate &= ",J204503 =  " & 0
                    SQLUpdate &= ",J204504 =  " & 0
                    SQLUpdate &= ",J204505 =  " & 0
                    SQLUpdate &= ",J204506 =  " & 0
                    SQLUpdate &= ",J204507 =  " & 0
                    SQLUpdate &= ",J204508 =  " & 0
                    SQLUpdate &= ",J204509 =  " & 0

                    ' The row is matched by PKSEQ alone, taken from the same reader row, so each
                    ' UPDATE touches exactly one record. A trailing semicolon ends the statement.
                    SQLUpdate &= " where PKSEQ = " & myReader_TRKTB("tb1_PKSEQ") & ";"
                    ' Each row costs one round trip: for n selected rows, n separate UPDATE
                    ' statements are executed in the order the reader returns them.
                    _database.ExecuteSql(SQLUpdate)
                End While
            End If
            ' This is reached only after the reader is exhausted without an exception, which
            ' covers both the no-row case and the case where every row was updated.
            J06031Z更CL1 = True
        Catch ex As Exception
            ' The method name is prefixed to the message so the caller can tell which step failed.
            ' The original exception is kept as InnerException for its details.
            Throw New Exception("J06031Z更CL1 " & ex.Message, ex)
        Finally
            ' The reader is disposed whether the loop finished or threw. The null check covers the
            ' case where ExecuteSql2 failed before any reader was assigned.
            If myReader_TRKTB IsNot Nothing Then
                myReader_TRKTB.Dispose()
            End If
        End Try

        ' Reached only on success, so the value returned here is True.
        Return J06031Z更CL1

    End Function

End Class
