' Recomputes a fixed set of G0C columns in one month's rows of GETUC0 for the current prefecture
' and insurer, taking each value from other categorized figures. The method first reads the
' matching rows through _database.ExecuteSql2. For each row it builds one UPDATE whose SET values
' each come from a Refer2 call, and runs it through _database.ExecuteSql. Each Refer2 call gets a
' category, an item code and a filter on that row's TUKI, TCD and HCD with DIV = 0. The read is
' narrowed by the class's YearMonth, PrefectureCode and InsurerNumber, so these must be set before
' the call.
Imports System.Configuration '追加 2012 08/01
Imports System.Data.OleDb  'データベース接続に必要
Partial Public Class ClsKousin月年

    ''' <summary>
    ''' Returns True once every matching row has had its UPDATE issued, and also when no row
    ''' matches. A failure is never reported as False; it is rethrown wrapped, so callers see either
    ''' True or an exception.
    ''' </summary>
    Public Function 月報転記1() As Boolean

        ' Declared outside the Try and set to Nothing so the Finally block can test it; if
        ' ExecuteSql2 throws, it stays Nothing and nothing is disposed.
        Dim dbReader As System.Data.Odbc.OdbcDataReader = Nothing

        月報転記1 = False
        Dim stSQL As String

        ' The select list pulls the key columns plus the G0C columns the update rewrites, each
        ' aliased with a tb1_ prefix. The loop reads fields back by these aliases, so renaming one
        ' here needs the same change wherever dbReader(...) is indexed.
        stSQL = "select "
        stSQL += " tb1.PKSEQ as tb1_PKSEQ"
        stSQL += ",tb1.NENDO as tb1_NENDO"
        stSQL += ",tb1.TUKI as tb1_TUKI"
        stSQL += ",tb1.TCD as tb1_TCD"
        stSQL += ",tb1.HCD as tb1_HCD"
        stSQL += ",tb1.DIV as tb1_DIV"
        stSQL += ",tb1.CHKKEY as tb1_CHKKEY"

        stSQL += ",tb1.G0C001 as tb1_G0C001"
        stSQL += ",tb1.G0C002 as tb1_G0C002"
        stSQL += ",tb1.G0C003 as tb1_G0C003"
        stSQL += ",tb1.G0C004 as tb1_G0C004"
        stSQL += ",tb1.G0C006 as tb1_G0C006"
        stSQL += ",tb1.G0C181 as tb1_G0C181"
        stSQL += ",tb1.G0C182 as tb1_G0C182"
        stSQL += ",tb1.G0C183 as tb1_G0C183"
        stSQL += ",tb1.G0C184 as tb1_G0C184"
        stSQL += ",tb1.G0C186 as tb1_G0C186"
        stSQL += ",tb1.G0C094 as tb1_G0C094"
        stSQL += ",tb1.G0C095 as tb1_G0C095"
        stSQL += ",tb1.G0C096 as tb1_G0C096"
        stSQL += ",tb1.G0C098 as tb1_G0C098"
        stSQL += ",tb1.G0C007 as tb1_G0C007"
        stSQL += ",tb1.G0C008 as tb1_G0C008"
        stSQL += ",tb1.G0C009 as tb1_G0C009"
        stSQL += ",tb1.G0C010 as tb1_G0C010"
        stSQL += ",tb1.G0C012 as tb1_G0C012"
        stSQL += ",tb1.G0C013 as tb1_G0C013"
        stSQL += ",tb1.G0C014 as tb1_G0C014"
        stSQL += ",tb1.G0C015 as tb1_G0C015"
        stSQL += ",tb1.G0C016 as tb1_G0C016"

        stSQL += ",tb1.G0C018 as tb1_G0C018"
        stSQL += ",tb1.G0C099 as tb1_G0C099"
        stSQL += ",tb1.G0C100 as tb1_G0C100"
        stSQL += ",tb1.G0C101 as tb1_G0C101"
        stSQL += ",tb1.G0C102 as tb1_G0C102"
        stSQL += ",tb1.G0C104 as tb1_G0C104"
        stSQL += ",tb1.G0C075 as tb1_G0C075"
        stSQL += ",tb1.G0C076 as tb1_G0C076"
        stSQL += ",tb1.G0C077 as tb1_G0C077"
        stSQL += ",tb1.G0C078 as tb1_G0C078"
        stSQL += ",tb1.G0C079 as tb1_G0C079"
        stSQL += ",tb1.G0C080 as tb1_G0C080"
        stSQL += ",tb1.G0C081 as tb1_G0C081"
        stSQL += ",tb1.G0C082 as tb1_G0C082"
        stSQL += ",tb1.G0C083 as tb1_G0C083"
        stSQL += ",tb1.G0C087 as tb1_G0C087"
        stSQL += ",tb1.G0C088 as tb1_G0C088"
        stSQL += ",tb1.G0C089 as tb1_G0C089"
        stSQL += ",tb1.G0C107 as tb1_G0C107"
        stSQL += ",tb1.G0C108 as tb1_G0C108"
        stSQL += ",tb1.G0C109 as tb1_G0C109"
        stSQL += ",tb1.G0C110 as tb1_G0C110"
        stSQL += ",tb1.G0C111 as tb1_G0C111"
        stSQL += ",tb1.G0C112 as tb1_G0C112"

        stSQL += ",tb1.G0C144 as tb1_G0C144"
        stSQL += ",tb1.G0C145 as tb1_G0C145"
        stSQL += ",tb1.G0C146 as tb1_G0C146"
        stSQL += ",tb1.G0C147 as tb1_G0C147"
        stSQL += ",tb1.G0C150 as tb1_G0C150"

        ' GETUC0 is both the source of the rows being read and the table the loop updates.
        stSQL += " from GETUC0 as tb1"
        ' YearMonth is quoted as text with any single quote doubled (a value O'K becomes 'O''K').
        ' PrefectureCode and InsurerNumber are written unquoted, as numeric literals. Together the
        ' three narrow the read to one month of one prefecture and insurer.
        stSQL += " where tb1.TUKI = '" & Replace(CStr(YearMonth), "'", "''") & "' and tb1.TCD = " & PrefectureCode.ToString & " and tb1.HCD = " & InsurerNumber.ToString & ";"

        Try 'メソッドの先頭のブロック

            ' ExecuteSql2 supplies an ODBC reader that is consumed forward-only while each UPDATE
            ' is issued through ExecuteSql on the same _database object.
            dbReader = Me._database.ExecuteSql2(stSQL)

            ' With no rows the loop is skipped and the method still sets its result to True.
            If dbReader.HasRows Then
                While dbReader.Read
                    ' One statement is built per row. SET clauses are appended in a fixed order,
                    ' the first without a leading comma and each later one with one. The WHERE on
                    ' PKSEQ is added last.
                    Dim stSQL2 As String = "UPDATE GETUC0 SET "

                    ' Refer2's result is pasted into the SET clause as it comes back, so it must
                    ' be a valid SQL value expression. Every lookup uses the same filter built
                    ' from this row's TUKI, TCD and HCD plus DIV = 0. For a row with TUKI A, TCD 5
                    ' and HCD 12 it reads TUKI = 'A' And TCD = 5 And HCD = 12 And DIV = 0. The
                    ' fourth argument is an empty string in every call.
                    stSQL2 &= " G0C001 = " & Refer2("保険給付", "T281", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 0", "")
                    stSQL2 &= ",G0C002 = " & Refer2("保険給付", "T283", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 0", "")
                    stSQL2 &= ",G0C003 = " & Refer2("保険給付", "T284", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 0", "")
                    stSQL2 &= ",G0C004 = " & Refer2("保険給付", "T285", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 0", "")
                    stSQL2 &= ",G0C006 = " & Refer2("保険給付", "T286", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 0", "")

                    stSQL2 &= ",G0C181 = " & Refer2("保険給付", "T261", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 0", "")
                    stSQL2 &= ",G0C182 = " & Refer2("保険給付", "T263", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 0", "")
                    stSQL2 &= ",G0C183 = " & Refer2("保険給付", "T264", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 0", "")
                    stSQL2 &= ",G0C184 = " & Refer2("保険給付", "T265", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 0", "")
                    stSQL2 &= ",G0C186 = " & Refer2("保険給付", "T266", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 0", "")

                    ' The next four columns come from the 食事差額 category, items T111 and T114 to
                    ' T116, in that order.
                    stSQL2 &= ",G0C094 = " & Refer2("食事差額", "T111", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 0", "")
                    stSQL2 &= ",G0C095 = " & Refer2("食事差額", "T114", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 0", "")
                    stSQL2 &= ",G0C096 = " & Refer2("食事差額", "T115", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 0", "")
                    stSQL2 &= ",G0C098 = " & Refer2("食事差額", "T116", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 0", "")

                    ' The 秋田療養費 category supplies nine columns from items RK211 to RK215 and RK261
                    ' to RK265; the target column numbers pass over G0C011 and G0C017.
                    stSQL2 &= ",G0C007 = " & Refer2("秋田療養費", "RK211", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 0", "")
                    stSQL2 &= ",G0C008 = " & Refer2("秋田療養費", "RK212", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 0", "")
                    stSQL2 &= ",G0C009 = " & Refer2("秋田療養費", "RK213", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 0", "")
                    stSQL2 &= ",G0C010 = " & Refer2("秋田療養費", "RK214", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 0", "")
                    stSQL2 &= ",G0C012 = " & Refer2("秋田療養費", "RK215", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 0", "")
                    stSQL2 &= ",G0C013 = " & Refer2("秋田療養費", "RK261", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 0", "")
                    stSQL2 &= ",G0C014 = " & Refer2("秋田療養費", "RK262", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 0", "")
                    stSQL2 &= ",G0C015 = " & Refer2("秋田療養費", "RK263", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 0", "")
                    stSQL2 &= ",G0C016 = " & Refer2("秋田療養費", "RK264", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 0", "")
                    stSQL2 &= ",G0C018 = " & Refer2("秋田療養費", "RK265", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 0", "")

                    ' The 秋田移送費 category feeds G0C099 to G0C102 and G0C104 from IK31 to IK35 in
                    ' order.
                    stSQL2 &= ",G0C099 = " & Refer2("秋田移送費", "IK31", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 0", "")
                    stSQL2 &= ",G0C100 = " & Refer2("秋田移送費", "IK32", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 0", "")
                    stSQL2 &= ",G0C101 = " & Refer2("秋田移送費", "IK33", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 0", "")
                    stSQL2 &= ",G0C102 = " & Refer2("秋田移送費", "IK34", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 0", "")
                    stSQL2 &= ",G0C104 = " & Refer2("秋田移送費", "IK35", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 0", "")

                    ' These return to the 保険給付 category: items T11 to T43 map in order onto G0C075
                    ' to G0C083 and then G0C087 to G0C089.
                    stSQL2 &= ",G0C075 = " & Refer2("保険給付", "T11", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 0", "")
                    stSQL2 &= ",G0C076 = " & Refer2("保険給付", "T12", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 0", "")
                    stSQL2 &= ",G0C077 = " & Refer2("保険給付", "T13", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 0", "")
                    stSQL2 &= ",G0C078 = " & Refer2("保険給付", "T21", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 0", "")
                    stSQL2 &= ",G0C079 = " & Refer2("保険給付", "T22", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 0", "")
                    stSQL2 &= ",G0C080 = " & Refer2("保険給付", "T23", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 0", "")
                    stSQL2 &= ",G0C081 = " & Refer2("保険給付", "T31", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 0", "")
                    stSQL2 &= ",G0C082 = " & Refer2("保険給付", "T32", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 0", "")
                    stSQL2 &= ",G0C083 = " & Refer2("保険給付", "T33", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 0", "")
                    stSQL2 &= ",G0C087 = " & Refer2("保険給付", "T41", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 0", "")
                    stSQL2 &= ",G0C088 = " & Refer2("保険給付", "T42", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 0", "")
                    stSQL2 &= ",G0C089 = " & Refer2("保険給付", "T43", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 0", "")

                    ' Items T261 and T263 were already looked up above for G0C181 and G0C182 with
                    ' the same filter. So G0C107 receives the same value as G0C181, and G0C109 the
                    ' same value as G0C182.
                    stSQL2 &= ",G0C107 = " & Refer2("保険給付", "T261", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 0", "")
                    stSQL2 &= ",G0C108 = " & Refer2("保険給付", "T262", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 0", "")
                    stSQL2 &= ",G0C109 = " & Refer2("保険給付", "T263", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 0", "")
                    stSQL2 &= ",G0C110 = " & Refer2("保険給付", "T271", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 0", "")
                    stSQL2 &= ",G0C111 = " & Refer2("保険給付", "T272", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 0", "")
                    stSQL2 &= ",G0C112 = " & Refer2("保険給付", "T273", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 0", "")

                    ' PKSEQ from the current row limits the update to rows carrying that key. It
                    ' is concatenated unquoted, so it is written as a numeric literal.
                    stSQL2 += " where PKSEQ = " & dbReader("tb1_PKSEQ") & ";"

                    ' Updates are issued one per row as the reader advances. The method opens no
                    ' transaction around them, so rows handled before a failure have already had
                    ' their statement sent.
                    Me._database.ExecuteSql(stSQL2)

                End While
            End If
            月報転記1 = True
        Catch ex As Exception
            ' The method name is prefixed to the message and the original exception is kept as
            ' InnerException, so the caller can tell which step failed and still reach the cause.
            ' The False assigned at the start is therefore never returned.
            Throw New Exception("月報転記1 " & ex.Message, ex)
        Finally
            ' Runs on success and on failure alike, releasing the reader from ExecuteSql2. The
            ' Nothing test covers a failure that happened before the reader was assigned.
            If dbReader IsNot Nothing Then
                dbReader.Dispose()
            End If
        End Try
    End Function

End Class
