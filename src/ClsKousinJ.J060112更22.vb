' Resets the division 06 records of JISY07011 for the current fiscal year and prefecture.
' Depending on the argument, it does this either for one insurer or for every insurer whose
' insurer-master row has SEL = 1. One SELECT through _database.ExecuteSql2 yields a reader. For
' each row it returns, an UPDATE keyed by PKSEQ is sent through _database.ExecuteSql. That UPDATE
' writes the key columns back with the values just read, sets 45 text columns to empty strings and
' sets 63 numeric columns to zero. The class members FiscalYear, PrefectureNumber and
' InsurerNumber feed the WHERE clause, so they must hold the intended values before the call.
Option Explicit On
Imports System.Data.SqlClient
Imports System.Data.Odbc

Partial Public Class ClsKousinJ

    '****************************************************************************
    '　機能：JISY07011 区分06 レコードの項目初期化(更22用)
    '  引数：0:都道府県番号、保険者番号で指定
    '      ：1:保険者マスタで選択された保険者(SEL=1)
    '****************************************************************************
#Disable Warning BC42105 ' 関数は、すべてのパスで値を返すとは限りません
#Disable Warning BC42105 ' 関数は、すべてのパスで値を返すとは限りません
    ''' <summary>
    ''' Returns True once every matched row has been updated, and also when no row matches. Any
    ''' failure from the select, a read or an update is rethrown as a wrapped exception instead of
    ''' returning. If gikbn1 is neither 0 nor 1, neither branch of the insurer filter can be true,
    ''' so nothing is selected and the result is still True.
    ''' </summary>
    Public Function J060112更22(ByVal gikbn1 As Integer) As Boolean
#Enable Warning BC42105 ' 関数は、すべてのパスで値を返すとは限りません
#Enable Warning BC42105 ' 関数は、すべてのパスで値を返すとは限りません
        ' Starts as Nothing so the Finally block can tell whether ExecuteSql2 ever produced a
        ' reader before trying to dispose it.
        Dim tb1Odr As OdbcDataReader = Nothing

        ' Only the success path after the loop changes this. The error path throws, so False is
        ' never actually returned.
        Dim rtn = False

        Dim sql As String
        ' Each column is given a tb1_ alias, and the loop reads values back through these aliases.
        ' Only PKSEQ, NENDO, TCD, HCD, DIV and CHKKEY are read there, so those six aliases must
        ' stay in step with the reader lookups below.
        sql = "select "
        sql = sql & " tb1.PKSEQ as tb1_PKSEQ"
        sql = sql & ",tb1.NENDO as tb1_NENDO"
        sql = sql & ",tb1.TUKI as tb1_TUKI"
        sql = sql & ",tb1.TCD as tb1_TCD"
        sql = sql & ",tb1.HCD as tb1_HCD"
        sql = sql & ",tb1.DIV as tb1_DIV"
        sql = sql & ",tb1.CHKKEY as tb1_CHKKEY"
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

        ' All columns come from the single table JISY07011. The insurer master is touched only by
        ' the scalar subquery in the filter.
        sql = sql & " from JISY07011 as tb1"


        ' NENDO is compared as a quoted string literal built from FiscalYear. TCD and HCD further
        ' down are compared as unquoted numbers.
        sql = sql & "  where tb1.NENDO =  '" & FiscalYear & "' "

        sql = sql & " and  tb1.TCD =  " & PrefectureNumber.ToString & " "
        ' gikbn1 is placed into the SQL text as a literal, so each branch becomes a constant test
        ' the server can evaluate. For example, with gikbn1 = 0 and InsurerNumber = 12, the text
        ' reads "(tb1.HCD = 12 and 0 = 0) or (... and 0= 1)". Only rows of insurer 12 pass.
        sql = sql & " and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0) or "
        ' With gikbn1 = 1, the first branch is always false, and a row passes only if its
        ' insurer-master row (same TCD and HCD) has SEL = 1. If no master row exists, the subquery
        ' yields NULL, which is not equal to 1, so the row is skipped. If several master rows
        ' match, the scalar subquery makes the server raise an error, which the Catch below wraps.
        sql = sql & " ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1 "
        ' The literal 06 is numeric and equals 6, so DIV is matched as a number.
        sql = sql & " and   " & gikbn1.ToString & "= 1))  and  tb1.DIV = 06 "


        Try
            ' The reader stays open for the whole loop while the updates below are run one by one
            ' through the same _database object.
            tb1Odr = _database.ExecuteSql2(sql)

            Dim updsql As String

            ' With no rows, the loop body is skipped and the method still reports success.
            If tb1Odr.HasRows = True Then
                '編集
                Do Until tb1Odr.Read() = False

                    ' One UPDATE statement is built per row read. NENDO, TCD, HCD and DIV are
                    ' written back with their own values, so the row's identifying columns stay
                    ' the same.
                    updsql = "UPDATE JISY07011 SET "
                    updsql = updsql & " NENDO =  '" & tb1Odr("tb1_NENDO") & "'"
                    updsql = updsql & ",TCD =  " & tb1Odr("tb1_TCD")
                    updsql = updsql & ",HCD =  " & tb1Odr("tb1_HCD")
                    updsql = updsql & ",DIV =  " & tb1Odr("tb1_DIV")
                    ' Single quotes inside CHKKEY are doubled so the value stays one SQL string
                    ' literal. For example, O'K becomes 'O''K'.
                    updsql = updsql & ",CHKKEY =  '" & Replace(tb1Odr("tb1_CHKKEY").ToString(), "'", "''") & "'"
                    ' J200101–J200409 (four groups of nine) and J204001–J204009 are set to the
                    ' empty string literal '', not NULL.
                    updsql = updsql & ",J200101 =  ''"
                    updsql = updsql & ",J200102 =  ''"
                    updsql = updsql & ",J200103 =  ''"
                    updsql = updsql & ",J200104 =  ''"
                    updsql = updsql & ",J200105 =  ''"
                    updsql = updsql & ",J200106 =  ''"
                    updsql = updsql & ",J200107 =  ''"
                    updsql = updsql & ",J200108 =  ''"
                    updsql = updsql & ",J200109 =  ''"
                    updsql = updsql & ",J200201 =  ''"
                    updsql = updsql & ",J200202 =  ''"
                    updsql = updsql & ",J200203 =  ''"
                    updsql = updsql & ",J200204 =  ''"
                    updsql = updsql & ",J200205 =  ''"
                    updsql = updsql & ",J200206 =  ''"
                    updsql = updsql & ",J200207 =  ''"
                    updsql = updsql & ",J200208 =  ''"
                    updsql = updsql & ",J200209 =  ''"
                    updsql = updsql & ",J200301 =  ''"
                    updsql = updsql & ",J200302 =  ''"
                    updsql = updsql & ",J200303 =  ''"
                    updsql = updsql & ",J200304 =  ''"
                    updsql = updsql & ",J200305 =  ''"
                    updsql = updsql & ",J200306 =  ''"
                    updsql = updsql & ",J200307 =  ''"
                    updsql = updsql & ",J200308 =  ''"
                    updsql = updsql & ",J200309 =  ''"
                    updsql = updsql & ",J200401 =  ''"
                    updsql = updsql & ",J200402 =  ''"
                    updsql = updsql & ",J200403 =  ''"
                    updsql = updsql & ",J200404 =  ''"
                    updsql = updsql & ",J200405 =  ''"
                    updsql = updsql & ",J200406 =  ''"
                    updsql = updsql & ",J200407 =  ''"
                    updsql = updsql & ",J200408 =  ''"
                    updsql = updsql & ",J200409 =  ''"
                    updsql = updsql & ",J204001 =  ''"
                    updsql = updsql & ",J204002 =  ''"
                    updsql = updsql & ",J204003 =  ''"
                    updsql = updsql & ",J204004 =  ''"
                    updsql = updsql & ",J204005 =  ''"
                    updsql = updsql & ",J204006 =  ''"
                    updsql = updsql & ",J204007 =  ''"
                    updsql = updsql & ",J204008 =  ''"
                    updsql = updsql & ",J204009 =  ''"
                    ' Concatenating the Integer 0 appends an unquoted numeral, so J204101–J204509
                    ' in three groups of nine and the J2341/J2345/J2641/J2645 groups are set to
                    ' numeric zero.
                    updsql = updsql & ",J204101 =  " & 0
                    updsql = updsql & ",J204102 =  " & 0
                    updsql = updsql & ",J204103 =  " & 0
                    updsql = updsql & ",J204104 =  " & 0
                    updsql = updsql & ",J204105 =  " & 0
                    updsql = updsql & ",J204106 =  " & 0
                    updsql = updsql & ",J204107 =  " & 0
                    updsql = updsql & ",J204108 =  " & 0
                    updsql = updsql & ",J204109 =  " & 0
                    updsql = updsql & ",J204401 =  " & 0
                    updsql = updsql & ",J204402 =  " & 0
                    updsql = updsql & ",J204403 =  " & 0
                    updsql = updsql & ",J204404 =  " & 0
                    updsql = updsql & ",J204405 =  " & 0
                    updsql = updsql & ",J204406 =  " & 0
                    updsql = updsql & ",J204407 =  " & 0
                    updsql = updsql & ",J204408 =  " & 0
                    updsql = updsql & ",J204409 =  " & 0
                    updsql = updsql & ",J204501 =  " & 0
                    updsql = updsql & ",J204502 =  " & 0
                    updsql = updsql & ",J204503 =  " & 0
                    updsql = updsql & ",J204504 =  " & 0
                    updsql = updsql & ",J204505 =  " & 0
                    updsql = updsql & ",J204506 =  " & 0
                    updsql = updsql & ",J204507 =  " & 0
                    updsql = updsql & ",J204508 =  " & 0
                    updsql = updsql & ",J204509 =  " & 0
                    updsql = updsql & ",J234101 =  " & 0
                    updsql = updsql & ",J234102 =  " & 0
                    updsql = updsql & ",J234103 =  " & 0
                    updsql = updsql & ",J234104 =  " & 0
                    updsql = updsql & ",J234105 =  " & 0
                    updsql = updsql & ",J234106 =  " & 0
                    updsql = updsql & ",J234107 =  " & 0
                    updsql = updsql & ",J234108 =  " & 0
                    updsql = updsql & ",J234109 =  " & 0
                    updsql = updsql & ",J234501 =  " & 0
                    updsql = updsql & ",J234502 =  " & 0
                    updsql = updsql & ",J234503 =  " & 0
                    updsql = updsql & ",J234504 =  " & 0
                    updsql = updsql & ",J234505 =  " & 0
                    updsql = updsql & ",J234506 =  " & 0
                    updsql = updsql & ",J234507 =  " & 0
                    updsql = updsql & ",J234508 =  " & 0
                    updsql = updsql & ",J234509 =  " & 0
                    updsql = updsql & ",J264101 =  " & 0
                    updsql = updsql & ",J264102 =  " & 0
                    updsql = updsql & ",J264103 =  " & 0
                    updsql = updsql & ",J264104 =  " & 0
                    updsql = updsql & ",J264105 =  " & 0
                    updsql = updsql & ",J264106 =  " & 0
                    updsql = updsql & ",J264107 =  " & 0
                    updsql = updsql & ",J264108 =  " & 0
                    updsql = updsql & ",J264109 =  " & 0
                    updsql = updsql & ",J264501 =  " & 0
                    updsql = updsql & ",J264502 =  " & 0
                    updsql = updsql & ",J264503 =  " & 0
                    updsql = updsql & ",J264504 =  " & 0
                    updsql = updsql & ",J264505 =  " & 0
                    updsql = updsql & ",J264506 =  " & 0
                    updsql = updsql & ",J264507 =  " & 0
                    updsql = updsql & ",J264508 =  " & 0
                    updsql = updsql & ",J264509 =  " & 0

                    ' PKSEQ comes from the row currently under the reader, so each statement
                    ' changes exactly the record just read. The statement ends with a semicolon.
                    updsql = updsql & " where PKSEQ = " & tb1Odr("tb1_PKSEQ") & ";"
                    'DB更新
                    _database.ExecuteSql(updsql)

                Loop

            End If

            ' Reached after the reader is exhausted, whether it produced zero rows or many.
            rtn = True

        Catch ex As Exception
            ' The method name is prefixed to the message so the caller can see where the failure
            ' happened. The original exception is kept as InnerException.
            Throw New Exception("J060112更22 " & ex.Message, ex)
        Finally
            ' Runs on both the success and the error path, so the reader is disposed even when an
            ' update fails partway through the loop.
            If tb1Odr IsNot Nothing Then tb1Odr.Dispose()
        End Try
        ' Only the success path gets here, so the value returned is always True.
        Return rtn
    End Function

End Class
