' Two routines that select rows for the fiscal year and prefecture held on the class and then
' write one statement per selected row. J06012更CL2 reads JISY07012 rows with DIV 1 and rewrites
' each one, keeping its key fields and CHKKEY while blanking the text columns and zeroing the
' numeric columns of the J3/J4 groups. J06012更21 empties JISY07WK and refills it from JISY08F21C
' rows with DIV 1–18, adding a value that combines each row with the partner row whose DIV is 18
' higher. Both choose insurers by gikbn1: 0 matches only the class's InsurerNumber, and 1 matches
' every insurer whose 保険者マスタ SEL is 1. Both return True when the loop completes and otherwise
' rethrow the failure prefixed with the method name.
Option Explicit On

Imports System.Data.SqlClient
Imports System.Data.Odbc
Imports Microsoft.VisualBasic
Partial Public Class ClsKousinJ

    '-------------------------------------------------
    Public Function J06012更CL2(ByVal gikbn1 As Integer) As Boolean
        '-------------------------------------------------

        Dim MyReader As OdbcDataReader = Nothing

        ' Stays False until the whole loop has finished; because every failure is rethrown, a
        ' caller sees either True or an exception, never False.
        Dim myrtn As Boolean = False
        Dim myCmd As String

        ' The tb1_ aliases are the names the update loop uses to read values back from MyReader,
        ' so renaming an alias here means changing every MyReader lookup that uses it.
        myCmd = "select "
        myCmd = myCmd + " tb1.PKSEQ as tb1_PKSEQ"
        myCmd = myCmd + ",tb1.NENDO as tb1_NENDO"
        myCmd = myCmd + ",tb1.TUKI as tb1_TUKI"
        myCmd = myCmd + ",tb1.TCD as tb1_TCD"
        myCmd = myCmd + ",tb1.HCD as tb1_HCD"
        myCmd = myCmd + ",tb1.DIV as tb1_DIV"
        myCmd = myCmd + ",tb1.CHKKEY as tb1_CHKKEY"
        myCmd = myCmd + ",tb1.J300101 as tb1_J300101"
        myCmd = myCmd + ",tb1.J300102 as tb1_J300102"
        myCmd = myCmd + ",tb1.J300103 as tb1_J300103"
        myCmd = myCmd + ",tb1.J300104 as tb1_J300104"
        myCmd = myCmd + ",tb1.J300105 as tb1_J300105"
        myCmd = myCmd + ",tb1.J300106 as tb1_J300106"
        myCmd = myCmd + ",tb1.J300107 as tb1_J300107"
        myCmd = myCmd + ",tb1.J300201 as tb1_J300201"
        myCmd = myCmd + ",tb1.J300202 as tb1_J300202"
        myCmd = myCmd + ",tb1.J300203 as tb1_J300203"
        myCmd = myCmd + ",tb1.J300204 as tb1_J300204"
        myCmd = myCmd + ",tb1.J300205 as tb1_J300205"
        myCmd = myCmd + ",tb1.J300206 as tb1_J300206"
        myCmd = myCmd + ",tb1.J300207 as tb1_J300207"
        myCmd = myCmd + ",tb1.J300301 as tb1_J300301"
        myCmd = myCmd + ",tb1.J300302 as tb1_J300302"
        myCmd = myCmd + ",tb1.J300303 as tb1_J300303"
        myCmd = myCmd + ",tb1.J300304 as tb1_J300304"
        myCmd = myCmd + ",tb1.J300305 as tb1_J300305"
        myCmd = myCmd + ",tb1.J300306 as tb1_J300306"
        myCmd = myCmd + ",tb1.J300307 as tb1_J300307"
        myCmd = myCmd + ",tb1.J300401 as tb1_J300401"
        myCmd = myCmd + ",tb1.J300402 as tb1_J300402"
        myCmd = myCmd + ",tb1.J300403 as tb1_J300403"
        myCmd = myCmd + ",tb1.J300404 as tb1_J300404"
        myCmd = myCmd + ",tb1.J300405 as tb1_J300405"
        myCmd = myCmd + ",tb1.J300406 as tb1_J300406"
        myCmd = myCmd + ",tb1.J300407 as tb1_J300407"
        myCmd = myCmd + ",tb1.J304001 as tb1_J304001"
        myCmd = myCmd + ",tb1.J304002 as tb1_J304002"
        myCmd = myCmd + ",tb1.J304003 as tb1_J304003"
        myCmd = myCmd + ",tb1.J304004 as tb1_J304004"
        myCmd = myCmd + ",tb1.J304005 as tb1_J304005"
        myCmd = myCmd + ",tb1.J304006 as tb1_J304006"
        myCmd = myCmd + ",tb1.J304007 as tb1_J304007"
        myCmd = myCmd + ",tb1.J304101 as tb1_J304101"
        myCmd = myCmd + ",tb1.J304102 as tb1_J304102"
        myCmd = myCmd + ",tb1.J304103 as tb1_J304103"
        myCmd = myCmd + ",tb1.J304104 as tb1_J304104"
        myCmd = myCmd + ",tb1.J304105 as tb1_J304105"
        myCmd = myCmd + ",tb1.J304106 as tb1_J304106"
        myCmd = myCmd + ",tb1.J304107 as tb1_J304107"
        myCmd = myCmd + ",tb1.J304401 as tb1_J304401"
        myCmd = myCmd + ",tb1.J304402 as tb1_J304402"
        myCmd = myCmd + ",tb1.J304403 as tb1_J304403"
        myCmd = myCmd + ",tb1.J304404 as tb1_J304404"
        myCmd = myCmd + ",tb1.J304405 as tb1_J304405"
        myCmd = myCmd + ",tb1.J304406 as tb1_J304406"
        myCmd = myCmd + ",tb1.J304407 as tb1_J304407"
        myCmd = myCmd + ",tb1.J304501 as tb1_J304501"
        myCmd = myCmd + ",tb1.J304502 as tb1_J304502"
        myCmd = myCmd + ",tb1.J304503 as tb1_J304503"
        myCmd = myCmd + ",tb1.J304504 as tb1_J304504"
        myCmd = myCmd + ",tb1.J304505 as tb1_J304505"
        myCmd = myCmd + ",tb1.J304506 as tb1_J304506"
        myCmd = myCmd + ",tb1.J304507 as tb1_J304507"
        myCmd = myCmd + ",tb1.J400101 as tb1_J400101"
        myCmd = myCmd + ",tb1.J400102 as tb1_J400102"
        myCmd = myCmd + ",tb1.J400103 as tb1_J400103"
        myCmd = myCmd + ",tb1.J400104 as tb1_J400104"
        myCmd = myCmd + ",tb1.J400105 as tb1_J400105"
        myCmd = myCmd + ",tb1.J400106 as tb1_J400106"
        myCmd = myCmd + ",tb1.J400107 as tb1_J400107"
        myCmd = myCmd + ",tb1.J400201 as tb1_J400201"
        myCmd = myCmd + ",tb1.J400202 as tb1_J400202"
        myCmd = myCmd + ",tb1.J400203 as tb1_J400203"
        myCmd = myCmd + ",tb1.J400204 as tb1_J400204"
        myCmd = myCmd + ",tb1.J400205 as tb1_J400205"
        myCmd = myCmd + ",tb1.J400206 as tb1_J400206"
        myCmd = myCmd + ",tb1.J400207 as tb1_J400207"
        myCmd = myCmd + ",tb1.J400301 as tb1_J400301"
        myCmd = myCmd + ",tb1.J400302 as tb1_J400302"
        myCmd = myCmd + ",tb1.J400303 as tb1_J400303"
        myCmd = myCmd + ",tb1.J400304 as tb1_J400304"
        myCmd = myCmd + ",tb1.J400305 as tb1_J400305"
        myCmd = myCmd + ",tb1.J400306 as tb1_J400306"
        myCmd = myCmd + ",tb1.J400307 as tb1_J400307"
        myCmd = myCmd + ",tb1.J400401 as tb1_J400401"
        myCmd = myCmd + ",tb1.J400402 as tb1_J400402"
        myCmd = myCmd + ",tb1.J400403 as tb1_J400403"
        myCmd = myCmd + ",tb1.J400404 as tb1_J400404"
        myCmd = myCmd + ",tb1.J400405 as tb1_J400405"
        myCmd = myCmd + ",tb1.J400406 as tb1_J400406"
        myCmd = myCmd + ",tb1.J400407 as tb1_J400407"
        myCmd = myCmd + ",tb1.J404001 as tb1_J404001"
        myCmd = myCmd + ",tb1.J404002 as tb1_J404002"
        myCmd = myCmd + ",tb1.J404003 as tb1_J404003"
        myCmd = myCmd + ",tb1.J404004 as tb1_J404004"
        myCmd = myCmd + ",tb1.J404005 as tb1_J404005"
        myCmd = myCmd + ",tb1.J404006 as tb1_J404006"
        myCmd = myCmd + ",tb1.J404007 as tb1_J404007"
        myCmd = myCmd + ",tb1.J404101 as tb1_J404101"
        myCmd = myCmd + ",tb1.J404102 as tb1_J404102"
        myCmd = myCmd + ",tb1.J404103 as tb1_J404103"
        myCmd = myCmd + ",tb1.J404104 as tb1_J404104"
        myCmd = myCmd + ",tb1.J404105 as tb1_J404105"
        myCmd = myCmd + ",tb1.J404106 as tb1_J404106"
        myCmd = myCmd + ",tb1.J404107 as tb1_J404107"
        myCmd = myCmd + ",tb1.J404401 as tb1_J404401"
        myCmd = myCmd + ",tb1.J404402 as tb1_J404402"
        myCmd = myCmd + ",tb1.J404403 as tb1_J404403"
        myCmd = myCmd + ",tb1.J404404 as tb1_J404404"
        myCmd = myCmd + ",tb1.J404405 as tb1_J404405"
        myCmd = myCmd + ",tb1.J404406 as tb1_J404406"
        myCmd = myCmd + ",tb1.J404407 as tb1_J404407"
        myCmd = myCmd + ",tb1.J404501 as tb1_J404501"
        myCmd = myCmd + ",tb1.J404502 as tb1_J404502"
        myCmd = myCmd + ",tb1.J404503 as tb1_J404503"
        myCmd = myCmd + ",tb1.J404504 as tb1_J404504"
        myCmd = myCmd + ",tb1.J404505 as tb1_J404505"
        myCmd = myCmd + ",tb1.J404506 as tb1_J404506"
        myCmd = myCmd + ",tb1.J404507 as tb1_J404507"
        myCmd = myCmd + " from JISY07012 as tb1"
        ' FiscalYear is embedded as a quoted string literal, while PrefectureNumber and
        ' InsurerNumber are embedded as bare numbers.
        myCmd = myCmd + "  where tb1.NENDO =  '" + FiscalYear + "' "
        myCmd = myCmd + " and  tb1.TCD =  " + PrefectureNumber.ToString
        ' gikbn1 is spliced in as a constant, so at most one branch of the OR can hold: with 0 the
        ' row's HCD must equal InsurerNumber, and with 1 the insurer's SEL in 保険者マスタ must be 1.
        ' Any other value, for example 2, makes both branches false and selects nothing.
        myCmd = myCmd + "  and  ((tb1.HCD =  " + InsurerNumber.ToString + "  and   " + gikbn1.ToString + " = 0) or "
        ' The scalar subquery finds the 保険者マスタ row by the same TCD and HCD. If no such master row
        ' exists it yields NULL, the comparison with 1 is not true, and the data row is left out
        ' in mode 1.
        myCmd = myCmd + "( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " + gikbn1.ToString + "= 1))"
        ' The HCD range applies in both modes, so in mode 0 an InsurerNumber outside 300–887
        ' selects no rows at all.
        myCmd = myCmd + "  and  tb1.HCD between 300 and 887"
        ' Only rows whose DIV equals 1 are cleared by this method.
        myCmd = myCmd + "  and  tb1.DIV = 01 "


        Try
            ' The reader stays open while the loop runs one update per row through ExecuteSql, and
            ' it is released only in the Finally block.
            MyReader = _database.ExecuteSql2(myCmd)

            ' When nothing matches, the loop is skipped, no update runs, and the method still
            ' returns True.
            If MyReader.HasRows = True Then

                Dim Upcmd As String

                Do While MyReader.Read() = True

                    ' Each row gets its own UPDATE. NENDO, TCD, HCD and DIV are written back with
                    ' the values just read, so they keep their values. CHKKEY is re-quoted with
                    ' any single quote doubled, so a key containing an apostrophe still forms a
                    ' valid literal.
                    Upcmd = "UPDATE JISY07012 SET "
                    ' NENDO is written back as a quoted string, while TCD, HCD and DIV below go in
                    ' unquoted, matching how the select compared them.
                    Upcmd = Upcmd + " NENDO =  '" & MyReader("tb1_NENDO") & "'"

                    Upcmd = Upcmd + ",TCD =  " & MyReader("tb1_TCD")
                    Upcmd = Upcmd + ",HCD =  " & MyReader("tb1_HCD")
                    Upcmd = Upcmd + ",DIV =  " & MyReader("tb1_DIV")
                    Upcmd = Upcmd + ",CHKKEY =  '" & MyReader("tb1_CHKKEY").ToString.Replace("'", "''") & "'"

                    ' The text columns of groups J3001–J3004 and J3040, suffixes 01 to 07, are set
                    ' to the empty string.
                    Upcmd = Upcmd + ",J300101 =  ''"
                    Upcmd = Upcmd + ",J300102 =  ''"
                    Upcmd = Upcmd + ",J300103 =  ''"
                    Upcmd = Upcmd + ",J300104 =  ''"
                    Upcmd = Upcmd + ",J300105 =  ''"
                    Upcmd = Upcmd + ",J300106 =  ''"
                    Upcmd = Upcmd + ",J300107 =  ''"
                    Upcmd = Upcmd + ",J300201 =  ''"
                    Upcmd = Upcmd + ",J300202 =  ''"
                    Upcmd = Upcmd + ",J300203 =  ''"
                    Upcmd = Upcmd + ",J300204 =  ''"
                    Upcmd = Upcmd + ",J300205 =  ''"
                    Upcmd = Upcmd + ",J300206 =  ''"
                    Upcmd = Upcmd + ",J300207 =  ''"
                    Upcmd = Upcmd + ",J300301 =  ''"
                    Upcmd = Upcmd + ",J300302 =  ''"
                    Upcmd = Upcmd + ",J300303 =  ''"
                    Upcmd = Upcmd + ",J300304 =  ''"
                    Upcmd = Upcmd + ",J300305 =  ''"
                    Upcmd = Upcmd + ",J300306 =  ''"
                    Upcmd = Upcmd + ",J300307 =  ''"
                    Upcmd = Upcmd + ",J300401 =  ''"
                    Upcmd = Upcmd + ",J300402 =  ''"
                    Upcmd = Upcmd + ",J300403 =  ''"
                    Upcmd = Upcmd + ",J300404 =  ''"
                    Upcmd = Upcmd + ",J300405 =  ''"
                    Upcmd = Upcmd + ",J300406 =  ''"
                    Upcmd = Upcmd + ",J300407 =  ''"
                    Upcmd = Upcmd + ",J304001 =  ''"
                    Upcmd = Upcmd + ",J304002 =  ''"
                    Upcmd = Upcmd + ",J304003 =  ''"
                    Upcmd = Upcmd + ",J304004 =  ''"
                    Upcmd = Upcmd + ",J304005 =  ''"
                    Upcmd = Upcmd + ",J304006 =  ''"
                    Upcmd = Upcmd + ",J304007 =  ''"

                    ' The numeric groups J3041, J3044 and J3045 are set to zero. The expression "
                    ' =  " & 0 yields the text " =  0".
                    Upcmd = Upcmd + ",J304101 =  " & 0
                    Upcmd = Upcmd + ",J304102 =  " & 0
                    Upcmd = Upcmd + ",J304103 =  " & 0
                    Upcmd = Upcmd + ",J304104 =  " & 0
                    Upcmd = Upcmd + ",J304105 =  " & 0
                    Upcmd = Upcmd + ",J304106 =  " & 0
                    Upcmd = Upcmd + ",J304107 =  " & 0

                    Upcmd = Upcmd + ",J304401 =  " & 0
                    Upcmd = Upcmd + ",J304402 =  " & 0
                    Upcmd = Upcmd + ",J304403 =  " & 0
                    Upcmd = Upcmd + ",J304404 =  " & 0
                    Upcmd = Upcmd + ",J304405 =  " & 0
                    Upcmd = Upcmd + ",J304406 =  " & 0
                    Upcmd = Upcmd + ",J304407 =  " & 0

                    Upcmd = Upcmd + ",J304501 =  " & 0
                    Upcmd = Upcmd + ",J304502 =  " & 0
                    Upcmd = Upcmd + ",J304503 =  " & 0
                    Upcmd = Upcmd + ",J304504 =  " & 0
                    Upcmd = Upcmd + ",J304505 =  " & 0
                    Upcmd = Upcmd + ",J304506 =  " & 0
                    Upcmd = Upcmd + ",J304507 =  " & 0

                    ' The J4 columns repeat the J3 layout: text groups J4001–J4004 and J4040 are
                    ' set to empty strings.
                    Upcmd = Upcmd + ",J400101 =  ''"
                    Upcmd = Upcmd + ",J400102 =  ''"
                    Upcmd = Upcmd + ",J400103 =  ''"
                    Upcmd = Upcmd + ",J400104 =  ''"
                    Upcmd = Upcmd + ",J400105 =  ''"
                    Upcmd = Upcmd + ",J400106 =  ''"
                    Upcmd = Upcmd + ",J400107 =  ''"
                    Upcmd = Upcmd + ",J400201 =  ''"
                    Upcmd = Upcmd + ",J400202 =  ''"
                    Upcmd = Upcmd + ",J400203 =  ''"
                    Upcmd = Upcmd + ",J400204 =  ''"
                    Upcmd = Upcmd + ",J400205 =  ''"
                    Upcmd = Upcmd + ",J400206 =  ''"
                    Upcmd = Upcmd + ",J400207 =  ''"
                    Upcmd = Upcmd + ",J400301 =  ''"
                    Upcmd = Upcmd + ",J400302 =  ''"
                    Upcmd = Upcmd + ",J400303 =  ''"
                    Upcmd = Upcmd + ",J400304 =  ''"
                    Upcmd = Upcmd + ",J400305 =  ''"
                    Upcmd = Upcmd + ",J400306 =  ''"
                    Upcmd = Upcmd + ",J400307 =  ''"
                    Upcmd = Upcmd + ",J400401 =  ''"
                    Upcmd = Upcmd + ",J400402 =  ''"
                    Upcmd = Upcmd + ",J400403 =  ''"
                    Upcmd = Upcmd + ",J400404 =  ''"
                    Upcmd = Upcmd + ",J400405 =  ''"
                    Upcmd = Upcmd + ",J400406 =  ''"
                    Upcmd = Upcmd + ",J400407 =  ''"
                    Upcmd = Upcmd + ",J404001 =  ''"
                    Upcmd = Upcmd + ",J404002 =  ''"
                    Upcmd = Upcmd + ",J404003 =  ''"
                    Upcmd = Upcmd + ",J404004 =  ''"
                    Upcmd = Upcmd + ",J404005 =  ''"
                    Upcmd = Upcmd + ",J404006 =  ''"
                    Upcmd = Upcmd + ",J404007 =  ''"

                    ' The numeric groups J4041, J4044 and J4045 are zeroed, the same as their J3
                    ' counterparts.
                    Upcmd = Upcmd + ",J404101 =  " & 0
                    Upcmd = Upcmd + ",J404102 =  " & 0
                    Upcmd = Upcmd + ",J404103 =  " & 0
                    Upcmd = Upcmd + ",J404104 =  " & 0
                    Upcmd = Upcmd + ",J404105 =  " & 0
                    Upcmd = Upcmd + ",J404106 =  " & 0
                    Upcmd = Upcmd + ",J404107 =  " & 0

                    Upcmd = Upcmd + ",J404401 =  " & 0
                    Upcmd = Upcmd + ",J404402 =  " & 0
                    Upcmd = Upcmd + ",J404403 =  " & 0
                    Upcmd = Upcmd + ",J404404 =  " & 0
                    Upcmd = Upcmd + ",J404405 =  " & 0
                    Upcmd = Upcmd + ",J404406 =  " & 0
                    Upcmd = Upcmd + ",J404407 =  " & 0

                    Upcmd = Upcmd + ",J404501 =  " & 0
                    Upcmd = Upcmd + ",J404502 =  " & 0
                    Upcmd = Upcmd + ",J404503 =  " & 0
                    Upcmd = Upcmd + ",J404504 =  " & 0
                    Upcmd = Upcmd + ",J404505 =  " & 0
                    Upcmd = Upcmd + ",J404506 =  " & 0
                    Upcmd = Upcmd + ",J404507 =  " & 0

                    ' Limits the statement to rows with the PKSEQ of the current reader row, which
                    ' ties each update to the row just read.
                    Upcmd = Upcmd + (" where PKSEQ = " & MyReader("tb1_PKSEQ") & ";")

                    _database.ExecuteSql(Upcmd)

                Loop
            End If

            ' Reached only after every selected row has been updated without an exception.
            myrtn = True

        Catch ex As Exception
            ' Keeps the original exception as InnerException and adds the method name to the
            ' message. Updates executed before the failure are not undone by this method.
            Throw New Exception("J06012更CL2 " + ex.Message, ex)
        Finally
            ' Runs on both the success and the failure path. The null check covers a failure
            ' inside ExecuteSql2 that happens before MyReader is assigned.
            If MyReader IsNot Nothing Then MyReader.Dispose()
        End Try

        Return myrtn
    End Function

    '-------------------------------------------------
    Public Function J06012更21(ByVal gikbn1 As Integer) As Boolean
        '-------------------------------------------------
        Dim MyReader As OdbcDataReader = Nothing

        ' Stays False until every row has been copied; any failure is rethrown, so False never
        ' reaches the caller.
        Dim myrtn As Boolean = False
        Dim myCmd As String

        ' Empties the work table before selecting, so afterwards it holds only this call's rows.
        ' This runs outside the Try, so a failure here reaches the caller without the method-name
        ' prefix.
        _database.ExecuteSql("Delete From JISY07WK")

        ' Reads the key columns, the text fields J0001–J0004 and J0010, and the numbers J0011,
        ' J0014 and J0017 that feed the insert below.
        myCmd = "select "
        myCmd = myCmd + " tb1.NENDO as tb1_NENDO"
        myCmd = myCmd + ",tb1.TUKI as tb1_TUKI"
        myCmd = myCmd + ",tb1.TCD as tb1_TCD"
        myCmd = myCmd + ",tb1.HCD as tb1_HCD"
        myCmd = myCmd + ",tb1.DIV as tb1_DIV"
        myCmd = myCmd + ",tb1.CHKKEY as tb1_CHKKEY"
        myCmd = myCmd + ",tb1.J0001 as tb1_J0001"
        myCmd = myCmd + ",tb1.J0002 as tb1_J0002"
        myCmd = myCmd + ",tb1.J0003 as tb1_J0003"
        myCmd = myCmd + ",tb1.J0004 as tb1_J0004"
        myCmd = myCmd + ",tb1.J0010 as tb1_J0010"
        myCmd = myCmd + ",tb1.J0011 as tb1_J0011"
        myCmd = myCmd + ",tb1.J0014 as tb1_J0014"
        myCmd = myCmd + ",tb1.J0017 as tb1_J0017"

        myCmd = myCmd + " from JISY08F21C as tb1"
        ' Year, prefecture and insurer filtering are the same as in J06012更CL2, including the
        ' gikbn1 switch between one insurer and every insurer whose SEL is 1.
        myCmd = myCmd + "  where tb1.NENDO =  '" + FiscalYear + "' "
        myCmd = myCmd + " and  tb1.TCD =  " + PrefectureNumber.ToString
        myCmd = myCmd + "  and  ((tb1.HCD =  " + InsurerNumber.ToString + "  and   " + gikbn1.ToString + " = 0) or "
        myCmd = myCmd + "( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " + gikbn1.ToString + "= 1))"
        ' Rows whose J0010 is empty are not copied.
        myCmd = myCmd + "  and  tb1.J0010<>''"
        myCmd = myCmd + "  and  tb1.HCD between 300 and 887"
        ' Only DIV 1–18 rows are copied. Rows with DIV 19–36 are not copied themselves but are
        ' read as partners of the row whose DIV is 18 lower.
        myCmd = myCmd + "  and  tb1.DIV between 01 and 18"
        ' A row is kept if its own J0011 is nonzero or its partner row (same NENDO, TCD and HCD,
        ' DIV + 18) has a nonzero J0011. For example, DIV 3 with J0011 = 0 is kept when DIV 21 has
        ' J0011 = 5. If no partner exists the subquery is NULL, so the row then needs its own
        ' nonzero J0011.
        myCmd = myCmd + "  and  (tb1.J0011<>0 " _
                       + " or  " _
                       + "( (select J0011 from JISY08F21C where  NENDO = tb1.NENDO " _
                       + " and  TCD = tb1.TCD " _
                       + " and  HCD = tb1.HCD " _
                       + " and  DIV = tb1.DIV+18) " _
                       + "<>0)) "


        Try
            ' The reader stays open while each insert is executed inside the loop, and it is
            ' released in the Finally block.
            MyReader = _database.ExecuteSql2(myCmd)

            ' With no qualifying rows the work table stays empty, and the method still returns
            ' True.
            If MyReader.HasRows = True Then

                Dim Inscmd As String

                Do While MyReader.Read() = True

                    ' Builds one insert per source row. The 15 names in the column list must stay
                    ' in the same order as the 15 values appended after "values(".
                    Inscmd = "insert into JISY07WK("

                    Inscmd = Inscmd + "  NENDO"
                    Inscmd = Inscmd + " ,TUKI"
                    Inscmd = Inscmd + " ,TCD"
                    Inscmd = Inscmd + " ,HCD"

                    Inscmd = Inscmd + " ,DIV"

                    Inscmd = Inscmd + " ,CHKKEY"

                    Inscmd = Inscmd + " ,J0001"
                    Inscmd = Inscmd + " ,J0002"
                    Inscmd = Inscmd + " ,J0003"
                    Inscmd = Inscmd + " ,J0004"

                    ' Source J0010 goes into J0040, the computed difference goes into J0041, J0017
                    ' goes into J0044, and J0042 and J0045 are written as 0.
                    Inscmd = Inscmd + " ,J0040"
                    Inscmd = Inscmd + " ,J0041"
                    Inscmd = Inscmd + " ,J0042"
                    Inscmd = Inscmd + " ,J0044"
                    Inscmd = Inscmd + " ,J0045"

                    Inscmd = Inscmd + ")"
                    Inscmd = Inscmd + " values("
                    Inscmd = Inscmd + (" '" & MyReader("tb1_NENDO") & "'")

                    ' A null TUKI is written as SQL null. Any other value is quoted.
                    Inscmd = Inscmd + "," & IIf(IsDBNull(MyReader("tb1_TUKI")), "null", "'" & MyReader("tb1_TUKI") & "'")

                    Inscmd = Inscmd + "," & MyReader("tb1_TCD").ToString
                    Inscmd = Inscmd + "," & MyReader("tb1_HCD").ToString
                    ' DIV is written here as a quoted value, unlike the bare DIV in the J06012更CL2
                    ' update.
                    Inscmd = Inscmd + (",'" & MyReader("tb1_DIV") & "'")

                    Inscmd = Inscmd + (",'" & MyReader("tb1_CHKKEY").ToString.Replace("'", "''") & "'")

                    ' Single quotes are doubled in every copied text field so the literal stays
                    ' intact.
                    Inscmd = Inscmd + (",'" & MyReader("tb1_J0001").ToString.Replace("'", "''") & "'")
                    Inscmd = Inscmd + (",'" & MyReader("tb1_J0002").ToString.Replace("'", "''") & "'")
                    Inscmd = Inscmd + (",'" & MyReader("tb1_J0003").ToString.Replace("'", "''") & "'")
                    Inscmd = Inscmd + (",'" & MyReader("tb1_J0004").ToString.Replace("'", "''") & "'")

                    Inscmd = Inscmd + (",'" & MyReader("tb1_J0010").ToString.Replace("'", "''") & "'")

                    ' J0041 is this row's J0011 minus J0014, plus Refer2's J0011-J0014 for the
                    ' partner row. Because + binds tighter than &, DIV + 18 is added before
                    ' concatenation, so DIV 3 gives "DIV = 21". Example: row 100 − 30 plus partner
                    ' 50 − 20 gives 100, written unquoted. The Object arithmetic is resolved at
                    ' run time.
                    Inscmd = Inscmd + "," & ((MyReader("tb1_J0011") - MyReader("tb1_J0014")) +
                        (Refer2("JISY08F21C", "J0011-J0014", "NENDO = '" & MyReader("tb1_NENDO") & "'" _
                        & " And " & "TCD" & " = " & MyReader("tb1_TCD") _
                        & " And " & "HCD" & " = " & MyReader("tb1_HCD") _
                        & " And " & "DIV" & " = " & MyReader("tb1_DIV") + 18, "")) + 0)

                    ' The J0042 column is written as 0.
                    Inscmd = Inscmd + "," & 0
                    ' Adding 0 forces J0017 through numeric evaluation before it is written,
                    ' quoted, into J0044.
                    Inscmd = Inscmd + (",'" & (MyReader("tb1_J0017") + 0) & "'")

                    ' The J0045 column is written as 0.
                    Inscmd = Inscmd + "," & 0

                    Inscmd = Inscmd + ");"

                    ' Each insert runs as soon as it is built, so rows copied before a failure
                    ' stay in JISY07WK.
                    _database.ExecuteSql(Inscmd)

                Loop
            End If

            ' Reached only after every qualifying row has been inserted.
            myrtn = True

        Catch ex As Exception
            ' Adds the method name to the message and keeps the original exception as
            ' InnerException.
            Throw New Exception("J06012更21 " + ex.Message, ex)
        Finally
            ' Releases the reader on every path. The null check covers a failure in ExecuteSql2
            ' before MyReader is assigned.
            If MyReader IsNot Nothing Then MyReader.Dispose()
        End Try

        ' Returns True on completion; on failure control has already left through the rethrow.
        Return myrtn
    End Function
End Class
