' Recomputes six total columns on the JISY07011 rows that match the current fiscal year,
' prefecture and insurer scope, setting each total to the sum of its nine sub-columns and writing
' it back row by row. One SELECT feeds a forward-only reader. For each row read, an UPDATE keyed
' by PKSEQ is built from that row's values and run through _database.ExecuteSql. FiscalYear,
' PrefectureNumber and InsurerNumber come from the rest of the partial class and must be set
' before the call. Option Strict Off lets Object values from the reader be concatenated into SQL
' and assigned to Date without explicit casts.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient

Partial Public Class ClsKousinJ

    ''' <summary>
    ''' 02J060112Z更　給付実績情報(震災年度)（更新）
    '''   Ｃ</summary>
    Public Function J060112Z更51(ByVal gikbn1 As Integer) As Boolean
        ' Any failure leaves by rethrowing from the Catch below, so callers only ever see True or
        ' an exception, never this False.
        J060112Z更51 = False

        ' Starts as Nothing so the Finally block can tell whether ExecuteSql2 returned a reader
        ' before something failed.
        Dim dr As Odbc.OdbcDataReader = Nothing
        Dim sql As String

        '給付実績情報履歴テーブル
        '基本情報テーブル読込み
        sql = "select "
        ' The tb1_ aliases are the keys the dr(...) lookups below use, so renaming a column on
        ' either side breaks the lookup at run time.
        sql &= " tb1.PKSEQ as tb1_PKSEQ"
        sql &= ",tb1.NENDO as tb1_NENDO"
        sql &= ",tb1.TUKI as tb1_TUKI"
        sql &= ",tb1.TCD as tb1_TCD"
        sql &= ",tb1.HCD as tb1_HCD"
        sql &= ",tb1.DIV as tb1_DIV"
        sql &= ",tb1.CHKKEY as tb1_CHKKEY"
        sql &= ",tb1.J200101 as tb1_J200101"
        sql &= ",tb1.J200102 as tb1_J200102"
        sql &= ",tb1.J200103 as tb1_J200103"
        sql &= ",tb1.J200104 as tb1_J200104"
        sql &= ",tb1.J200105 as tb1_J200105"
        sql &= ",tb1.J200106 as tb1_J200106"
        sql &= ",tb1.J200107 as tb1_J200107"
        sql &= ",tb1.J200108 as tb1_J200108"
        sql &= ",tb1.J200109 as tb1_J200109"
        sql &= ",tb1.J200201 as tb1_J200201"
        sql &= ",tb1.J200202 as tb1_J200202"
        sql &= ",tb1.J200203 as tb1_J200203"
        sql &= ",tb1.J200204 as tb1_J200204"
        sql &= ",tb1.J200205 as tb1_J200205"
        sql &= ",tb1.J200206 as tb1_J200206"
        sql &= ",tb1.J200207 as tb1_J200207"
        sql &= ",tb1.J200208 as tb1_J200208"
        sql &= ",tb1.J200209 as tb1_J200209"
        sql &= ",tb1.J200301 as tb1_J200301"
        sql &= ",tb1.J200302 as tb1_J200302"
        sql &= ",tb1.J200303 as tb1_J200303"
        sql &= ",tb1.J200304 as tb1_J200304"
        sql &= ",tb1.J200305 as tb1_J200305"
        sql &= ",tb1.J200306 as tb1_J200306"
        sql &= ",tb1.J200307 as tb1_J200307"
        sql &= ",tb1.J200308 as tb1_J200308"
        sql &= ",tb1.J200309 as tb1_J200309"
        sql &= ",tb1.J200401 as tb1_J200401"
        sql &= ",tb1.J200402 as tb1_J200402"
        sql &= ",tb1.J200403 as tb1_J200403"
        sql &= ",tb1.J200404 as tb1_J200404"
        sql &= ",tb1.J200405 as tb1_J200405"
        sql &= ",tb1.J200406 as tb1_J200406"
        sql &= ",tb1.J200407 as tb1_J200407"
        sql &= ",tb1.J200408 as tb1_J200408"
        sql &= ",tb1.J200409 as tb1_J200409"
        sql &= ",tb1.J204001 as tb1_J204001"
        sql &= ",tb1.J204002 as tb1_J204002"
        sql &= ",tb1.J204003 as tb1_J204003"
        sql &= ",tb1.J204004 as tb1_J204004"
        sql &= ",tb1.J204005 as tb1_J204005"
        sql &= ",tb1.J204006 as tb1_J204006"
        sql &= ",tb1.J204007 as tb1_J204007"
        sql &= ",tb1.J204008 as tb1_J204008"
        sql &= ",tb1.J204009 as tb1_J204009"
        sql &= ",tb1.J204101 as tb1_J204101"
        sql &= ",tb1.J204102 as tb1_J204102"
        sql &= ",tb1.J204103 as tb1_J204103"
        sql &= ",tb1.J204104 as tb1_J204104"
        sql &= ",tb1.J204105 as tb1_J204105"
        sql &= ",tb1.J204106 as tb1_J204106"
        sql &= ",tb1.J204107 as tb1_J204107"
        sql &= ",tb1.J204108 as tb1_J204108"
        sql &= ",tb1.J204109 as tb1_J204109"
        sql &= ",tb1.J204401 as tb1_J204401"
        sql &= ",tb1.J204402 as tb1_J204402"
        sql &= ",tb1.J204403 as tb1_J204403"
        sql &= ",tb1.J204404 as tb1_J204404"
        sql &= ",tb1.J204405 as tb1_J204405"
        sql &= ",tb1.J204406 as tb1_J204406"
        sql &= ",tb1.J204407 as tb1_J204407"
        sql &= ",tb1.J204408 as tb1_J204408"
        sql &= ",tb1.J204409 as tb1_J204409"
        sql &= ",tb1.J204501 as tb1_J204501"
        sql &= ",tb1.J204502 as tb1_J204502"
        sql &= ",tb1.J204503 as tb1_J204503"
        sql &= ",tb1.J204504 as tb1_J204504"
        sql &= ",tb1.J204505 as tb1_J204505"
        sql &= ",tb1.J204506 as tb1_J204506"
        sql &= ",tb1.J204507 as tb1_J204507"
        sql &= ",tb1.J204508 as tb1_J204508"
        sql &= ",tb1.J204509 as tb1_J204509"
        sql &= ",tb1.J2201 as tb1_J2201"
        sql &= ",tb1.J2205 as tb1_J2205"
        sql &= ",tb1.J234101 as tb1_J234101"
        sql &= ",tb1.J234102 as tb1_J234102"
        sql &= ",tb1.J234103 as tb1_J234103"
        sql &= ",tb1.J234104 as tb1_J234104"
        sql &= ",tb1.J234105 as tb1_J234105"
        sql &= ",tb1.J234106 as tb1_J234106"
        sql &= ",tb1.J234107 as tb1_J234107"
        sql &= ",tb1.J234108 as tb1_J234108"
        sql &= ",tb1.J234109 as tb1_J234109"
        sql &= ",tb1.J234501 as tb1_J234501"
        sql &= ",tb1.J234502 as tb1_J234502"
        sql &= ",tb1.J234503 as tb1_J234503"
        sql &= ",tb1.J234504 as tb1_J234504"
        sql &= ",tb1.J234505 as tb1_J234505"
        sql &= ",tb1.J234506 as tb1_J234506"
        sql &= ",tb1.J234507 as tb1_J234507"
        sql &= ",tb1.J234508 as tb1_J234508"
        sql &= ",tb1.J234509 as tb1_J234509"
        sql &= ",tb1.J2501 as tb1_J2501"
        sql &= ",tb1.J2505 as tb1_J2505"
        sql &= ",tb1.J264101 as tb1_J264101"
        sql &= ",tb1.J264102 as tb1_J264102"
        sql &= ",tb1.J264103 as tb1_J264103"
        sql &= ",tb1.J264104 as tb1_J264104"
        sql &= ",tb1.J264105 as tb1_J264105"
        sql &= ",tb1.J264106 as tb1_J264106"
        sql &= ",tb1.J264107 as tb1_J264107"
        sql &= ",tb1.J264108 as tb1_J264108"
        sql &= ",tb1.J264109 as tb1_J264109"
        sql &= ",tb1.J264501 as tb1_J264501"
        sql &= ",tb1.J264502 as tb1_J264502"
        sql &= ",tb1.J264503 as tb1_J264503"
        sql &= ",tb1.J264504 as tb1_J264504"
        sql &= ",tb1.J264505 as tb1_J264505"
        sql &= ",tb1.J264506 as tb1_J264506"
        sql &= ",tb1.J264507 as tb1_J264507"
        sql &= ",tb1.J264508 as tb1_J264508"
        sql &= ",tb1.J264509 as tb1_J264509"
        sql &= ",tb1.J2801 as tb1_J2801"
        sql &= ",tb1.J2805 as tb1_J2805"
        sql &= " from JISY07011 as tb1"
        ' FiscalYear is quoted as a string literal, while PrefectureNumber and InsurerNumber are
        ' inserted unquoted as numbers.
        sql &= "  where tb1.NENDO =  '" & FiscalYear & "' "
        sql &= " and  tb1.TCD =  " & PrefectureNumber.ToString & " "
        ' gikbn1 chooses the scope. With 0, only rows whose HCD equals InsurerNumber match. With
        ' 1, rows match whose insurer has SEL = 1 in 保険者マスタ. With any other value neither branch
        ' can be true, so no rows are read and the method returns True without updating anything.
        sql &= " and  ((tb1.HCD =  " & InsurerNumber.ToString & " "  '国保のみ表示
        ' The subquery looks up the master row for the same TCD and HCD. If no master row exists,
        ' it yields NULL, the comparison with 1 is not true, and the row is left out.
        sql &= " and   " & gikbn1.ToString & " = 0) or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1 " '選択されてる広域も含む
        sql &= " and   " & gikbn1.ToString & "= 1))"  '広域全て表示の場合
        ' This range and the DIV filter apply on top of both scope branches, so a row outside
        ' 300–887 is never updated even when it is selected in the master.
        sql &= " and  tb1.HCD between 300 and 887 "
        sql &= " and  tb1.DIV = 07 "

        Try
            dr = _database.ExecuteSql2(sql)
            If dr.HasRows Then
                ' Reads until Read returns False, so each selected row is visited exactly once.
                Do Until dr.Read <> True
                    ' With Option Strict Off, NENDO is converted to Date at run time. A value that
                    ' cannot be converted throws here and ends the whole run through the Catch.
                    Dim w_nengetu As Date = dr("tb1_NENDO")

                    '外来_療養諸費_一般療養給付費（医診）
                    Dim w_桁上合計1 As Decimal = CDec(dr("tb1_J204101")) + CDec(dr("tb1_J204102")) + CDec(dr("tb1_J204103")) + CDec(dr("tb1_J204104")) + CDec(dr("tb1_J204105")) + CDec(dr("tb1_J204106")) + CDec(dr("tb1_J204107")) + CDec(dr("tb1_J204108")) + CDec(dr("tb1_J204109"))
                    ' Each total pairs a block of nine columns with one destination:
                    ' J20410x→J2201, J20450x→J2205, J23410x→J2501, J23450x→J2505, J26410x→J2801
                    ' and J26450x→J2805. CDec throws on DBNull, so a NULL in any of these 54
                    ' columns aborts the loop. Rows updated before that point are not undone by
                    ' this method.
                    Dim w_桁上合計2 As Decimal = CDec(dr("tb1_J204501")) + CDec(dr("tb1_J204502")) + CDec(dr("tb1_J204503")) + CDec(dr("tb1_J204504")) + CDec(dr("tb1_J204505")) + CDec(dr("tb1_J204506")) + CDec(dr("tb1_J204507")) + CDec(dr("tb1_J204508")) + CDec(dr("tb1_J204509"))
                    Dim w_桁上合計3 As Decimal = CDec(dr("tb1_J234101")) + CDec(dr("tb1_J234102")) + CDec(dr("tb1_J234103")) + CDec(dr("tb1_J234104")) + CDec(dr("tb1_J234105")) + CDec(dr("tb1_J234106")) + CDec(dr("tb1_J234107")) + CDec(dr("tb1_J234108")) + CDec(dr("tb1_J234109"))
                    Dim w_桁上合計4 As Decimal = CDec(dr("tb1_J234501")) + CDec(dr("tb1_J234502")) + CDec(dr("tb1_J234503")) + CDec(dr("tb1_J234504")) + CDec(dr("tb1_J234505")) + CDec(dr("tb1_J234506")) + CDec(dr("tb1_J234507")) + CDec(dr("tb1_J234508")) + CDec(dr("tb1_J234509"))
                    Dim w_桁上合計5 As Decimal = CDec(dr("tb1_J264101")) + CDec(dr("tb1_J264102")) + CDec(dr("tb1_J264103")) + CDec(dr("tb1_J264104")) + CDec(dr("tb1_J264105")) + CDec(dr("tb1_J264106")) + CDec(dr("tb1_J264107")) + CDec(dr("tb1_J264108")) + CDec(dr("tb1_J264109"))
                    Dim w_桁上合計6 As Decimal = CDec(dr("tb1_J264501")) + CDec(dr("tb1_J264502")) + CDec(dr("tb1_J264503")) + CDec(dr("tb1_J264504")) + CDec(dr("tb1_J264505")) + CDec(dr("tb1_J264506")) + CDec(dr("tb1_J264507")) + CDec(dr("tb1_J264508")) + CDec(dr("tb1_J264509"))

                    'UPDATE
                    sql = "UPDATE JISY07011 SET "
                    ' NENDO, TCD, HCD and DIV are written back with the values just read from the
                    ' same row, so in effect only the six totals change.
                    sql &= " NENDO =  '" & dr("tb1_NENDO") & "'"
                    sql &= ",TCD =  " & dr("tb1_TCD")
                    sql &= ",HCD =  " & dr("tb1_HCD")
                    sql &= ",DIV =  " & dr("tb1_DIV")
                    ' Doubling single quotes keeps the key a valid literal: a key O'K is written
                    ' as 'O''K'.
                    sql &= ",CHKKEY =  '" & Replace(dr("tb1_CHKKEY").ToString(), "'", "''") & "'"
                    ' For example, if J204101 to J204109 hold 100, 200, … 900, then w_桁上合計1 is
                    ' 4500 and J2201 becomes 4500.
                    sql &= ",J2201 =  " & w_桁上合計1
                    sql &= ",J2205 =  " & w_桁上合計2
                    sql &= ",J2501 =  " & w_桁上合計3
                    sql &= ",J2505 =  " & w_桁上合計4
                    sql &= ",J2801 =  " & w_桁上合計5
                    sql &= ",J2805 =  " & w_桁上合計6
                    ' PKSEQ alone identifies the row, so exactly the row just read is updated.
                    sql &= " where PKSEQ = " & dr("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(sql)
                Loop
            End If
            ' Set only after the loop finishes, so True means every selected row was updated. An
            ' empty result also returns True.
            J060112Z更51 = True
        Catch ex As Exception
            ' Prefixes the method name to the message and keeps the original exception as the
            ' inner exception for diagnosis.
            Throw New Exception("J060112Z更51 " & ex.Message, ex)
        Finally
            ' Runs on both success and failure. The reader stays Nothing only when ExecuteSql2
            ' itself failed.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try
        Exit Function

    End Function

End Class
