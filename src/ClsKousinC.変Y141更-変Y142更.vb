' Recalculates derived columns in two form tables for the class's current FiscalYear,
' PrefectureNumber and insurer scope, using the shared _database connection. 変Y141更 reads each
' matching 様式Y11 row with DIV = 4, computes Y209, Y216 and Y217 from that row's own figures, and
' writes them back by PKSEQ together with its text columns. 変Y142更 reads matching 様式Y12 rows and
' copies the corresponding 様式Y11 figures into Y2107–Y2117 through Refer2, and takes 省令8条 from 算定省令
' through Refer. Because Y12 copies Y209, Y216 and Y217 from Y11, running 変Y141更 first makes those
' copies reflect the recalculated values.
Imports System.Data.Odbc

Partial Public Class ClsKousinC



#Region "レコード修正"
    ''' <summary>
    ''' gikbn1 selects the scope. 0 keeps only the row for InsurerNumber. 1 keeps every insurer in
    ''' the prefecture whose 保険者マスタ SEL is 1. Any other value fails both branches, so no rows match
    ''' and the method still returns True.
    ''' </summary>
    Public Function 変Y141更(ByVal gikbn1 As Integer) As Boolean
        Dim dr As OdbcDataReader = Nothing
        Dim flag As Boolean = False

        Dim SQLSTR As String = "select "

        SQLSTR += " tb1.PKSEQ as tb1_PKSEQ"
        SQLSTR += ",tb1.年度 as tb1_年度"
        SQLSTR += ",tb1.都道府県番号 as tb1_都道府県番号"
        SQLSTR += ",tb1.保険者番号 as tb1_保険者番号"

        SQLSTR += ",tb1.Y207 as tb1_Y207"
        SQLSTR += ",tb1.Y208 as tb1_Y208"
        SQLSTR += ",tb1.Y209 as tb1_Y209"
        SQLSTR += ",tb1.Y218 as tb1_Y218"
        SQLSTR += ",tb1.Y210 as tb1_Y210"
        SQLSTR += ",tb1.Y211 as tb1_Y211"
        SQLSTR += ",tb1.Y212 as tb1_Y212"
        SQLSTR += ",tb1.Y216 as tb1_Y216"
        SQLSTR += ",tb1.Y217 as tb1_Y217"
        SQLSTR += ",tb1.Y300 as tb1_Y300"
        SQLSTR += ",tb1.Y400 as tb1_Y400"
        SQLSTR += ",tb1.Y500 as tb1_Y500"
        SQLSTR += ",tb1.Y600 as tb1_Y600"
        SQLSTR += ",tb1.Y700 as tb1_Y700"
        SQLSTR += ",tb1.Y800 as tb1_Y800"
        SQLSTR += ",tb1.Y900 as tb1_Y900"

        SQLSTR += " from 様式Y11 as tb1"

        ' gikbn1 goes into the SQL as a literal comparison such as "0 = 0". The database therefore
        ' chooses the active branch, and one query text serves both scopes.
        SQLSTR += "  where tb1.年度 =  '" & FiscalYear & "' " _
               & " and  tb1.都道府県番号 =  " & PrefectureNumber.ToString & " " _
               & " and  (( " & gikbn1.ToString & " = 0 " _
               & " and  tb1.保険者番号 =  " & InsurerNumber.ToString & ")" _
               & "  or  ( " & gikbn1.ToString & "= 1" _
               & "  and   (select SEL from 保険者マスタ where  TCD = tb1.都道府県番号  and  HCD = tb1.保険者番号)  = 1))" _
               & "  and  tb1.DIV = 4 "

        Try
            dr = _database.ExecuteSql2(SQLSTR)

            If dr.HasRows Then

                Do While dr.Read()


                    ' CType of a DBNull to Decimal throws. A null in any of these five numeric
                    ' columns aborts the loop through the Catch, and rows updated before it stay
                    ' updated.
                    Dim y207 As Decimal = CType(dr("tb1_Y207"), Decimal)
                    Dim y208 As Decimal = CType(dr("tb1_Y208"), Decimal)
                    Dim y210 As Decimal = CType(dr("tb1_Y210"), Decimal)
                    Dim y211 As Decimal = CType(dr("tb1_Y211"), Decimal)
                    Dim y212 As Decimal = CType(dr("tb1_Y212"), Decimal)

                    ' Null text columns become empty strings, so rewriting them stores '' where
                    ' NULL was. Non-null values are written back unchanged.
                    Dim y300 As String = If(IsDBNull(dr("tb1_Y300")), "", dr("tb1_Y300"))
                    Dim y400 As String = If(IsDBNull(dr("tb1_Y400")), "", dr("tb1_Y400"))
                    Dim y500 As String = If(IsDBNull(dr("tb1_Y500")), "", dr("tb1_Y500"))
                    Dim y600 As String = If(IsDBNull(dr("tb1_Y600")), "", dr("tb1_Y600"))
                    Dim y700 As String = If(IsDBNull(dr("tb1_Y700")), "", dr("tb1_Y700"))
                    Dim y800 As String = If(IsDBNull(dr("tb1_Y800")), "", dr("tb1_Y800"))
                    Dim y900 As String = If(IsDBNull(dr("tb1_Y900")), "", dr("tb1_Y900"))

                    SQLSTR = "UPDATE 様式Y11 SET "
                    ' Worked example: Y207=100, Y208=20, Y210=30, Y211=10 gives Y209=40 and
                    ' Y216=70. With Y212=5, Y217 is 25. The results are concatenated unquoted as
                    ' numeric literals.
                    SQLSTR += " Y209 =  " & ((y207 - y208 - y210 - y211))
                    SQLSTR += ",Y216 =  " & ((y207 - y210))
                    SQLSTR += ",Y217 =  " & ((y208 + y212))

                    ' Doubling single quotes keeps each value inside its SQL string literal. For
                    ' example, a'b is written as 'a''b'.
                    SQLSTR += ",Y300 = '" & y300.Replace("'", "''") & "'"
                    SQLSTR += ",Y400 = '" & y400.Replace("'", "''") & "'"
                    SQLSTR += ",Y500 = '" & y500.Replace("'", "''") & "'"
                    SQLSTR += ",Y600 = '" & y600.Replace("'", "''") & "'"
                    SQLSTR += ",Y700 = '" & y700.Replace("'", "''") & "'"
                    SQLSTR += ",Y800 = '" & y800.Replace("'", "''") & "'"
                    SQLSTR += ",Y900 = '" & y900.Replace("'", "''") & "'"
                    ' PKSEQ from the row just read limits each UPDATE to that single row.
                    SQLSTR += " where PKSEQ = " & dr("tb1_PKSEQ") & ";"

                    _database.ExecuteSql(SQLSTR)

                Loop

            End If

            ' flag is set only after every row has been processed. Any failure throws instead, so
            ' callers see either True or an exception, never False.
            flag = True

        Catch oExcept As Exception
            ' The method name is prefixed to the message, and the original error is kept as
            ' InnerException.
            Throw New Exception("変Y141更 " & oExcept.Message, oExcept)
        Finally
            ' The reader is disposed on both the success and the failure paths.
            If dr IsNot Nothing Then dr.Dispose()

        End Try

        Return flag

    End Function

    ''' <summary>
    ''' Uses the same year, prefecture, gikbn1 and DIV = 4 filter as 変Y141更, but applies it to
    ''' 様式Y12.
    ''' </summary>
    Public Function 変Y142更(ByVal gikbn1 As Integer) As Boolean
        Dim dr As OdbcDataReader = Nothing
        Dim flag As Boolean = False

        Dim SQLSTR As String = "select "

        SQLSTR += " tb1.PKSEQ as tb1_PKSEQ"
        SQLSTR += ",tb1.年度 as tb1_年度"
        SQLSTR += ",tb1.都道府県番号 as tb1_都道府県番号"
        SQLSTR += ",tb1.保険者番号 as tb1_保険者番号"

        SQLSTR += ",tb1.Y2107 as tb1_Y2107"
        SQLSTR += ",tb1.Y2108 as tb1_Y2108"
        SQLSTR += ",tb1.Y2109 as tb1_Y2109"
        SQLSTR += ",tb1.Y2110 as tb1_Y2110"
        SQLSTR += ",tb1.Y2111 as tb1_Y2111"
        SQLSTR += ",tb1.Y2112 as tb1_Y2112"
        SQLSTR += ",tb1.Y2116 as tb1_Y2116"
        SQLSTR += ",tb1.Y2117 as tb1_Y2117"

        SQLSTR += ",tb1.省令8条 as tb1_省令8条"

        SQLSTR += ",tb1.Y1000 as tb1_Y1000"
        SQLSTR += ",tb1.Y1100 as tb1_Y1100"
        SQLSTR += ",tb1.Y1200 as tb1_Y1200"
        SQLSTR += ",tb1.Y1300 as tb1_Y1300"
        SQLSTR += ",tb1.Y1400 as tb1_Y1400"
        SQLSTR += ",tb1.Y1500 as tb1_Y1500"

        SQLSTR += " from 様式Y12 as tb1"

        SQLSTR += "  where tb1.年度 =  '" & FiscalYear & "' " _
               & " and  tb1.都道府県番号 =  " & PrefectureNumber.ToString & " " _
               & " and  (( " & gikbn1.ToString & " = 0 " _
               & " and  tb1.保険者番号 =  " & InsurerNumber.ToString & ")" _
               & "  or  ( " & gikbn1.ToString & "= 1" _
               & "  and   (select SEL from 保険者マスタ where  TCD = tb1.都道府県番号  and  HCD = tb1.保険者番号)  = 1))" _
               & "  and  tb1.DIV = 4 "

        Try
            dr = _database.ExecuteSql2(SQLSTR)

            If dr.HasRows Then

                Do While dr.Read()

                    ' 年度 is read as a Date and concatenated directly into the Refer2 and Refer
                    ' filters. The year literal therefore takes VB's default Date-to-String form.
                    Dim 年度 As Date = CType(dr("tb1_年度"), Date)
                    Dim 都道府県 As Decimal = CType(dr("tb1_都道府県番号"), Decimal)
                    Dim 保険者 As Decimal = CType(dr("tb1_保険者番号"), Decimal)

                    Dim y1000 As String = If(IsDBNull(dr("tb1_Y1000")), "", dr("tb1_Y1000"))
                    Dim y1100 As String = If(IsDBNull(dr("tb1_Y1100")), "", dr("tb1_Y1100"))
                    Dim y1200 As String = If(IsDBNull(dr("tb1_Y1200")), "", dr("tb1_Y1200"))
                    Dim y1300 As String = If(IsDBNull(dr("tb1_Y1300")), "", dr("tb1_Y1300"))
                    Dim y1400 As String = If(IsDBNull(dr("tb1_Y1400")), "", dr("tb1_Y1400"))
                    Dim y1500 As String = If(IsDBNull(dr("tb1_Y1500")), "", dr("tb1_Y1500"))

                    SQLSTR = "UPDATE 様式Y12 SET "
                    ' Each column makes its own Refer2 lookup of the 様式Y11 row that has the same
                    ' year, prefecture, insurer and DIV 4. That is eight queries for every Y12
                    ' row. The result is inserted unquoted, so it must read as a numeric SQL
                    ' value.
                    SQLSTR += " Y2107 =  " & (Refer2("様式Y11", "Y207", "年度 = '" & 年度 & "' And 都道府県番号 = " & 都道府県 & " And 保険者番号 = " & 保険者 & " And DIV = 4", ""))
                    SQLSTR += ",Y2108 =  " & (Refer2("様式Y11", "Y208", "年度 = '" & 年度 & "' And 都道府県番号 = " & 都道府県 & " And 保険者番号 = " & 保険者 & " And DIV = 4", ""))
                    SQLSTR += ",Y2109 =  " & (Refer2("様式Y11", "Y209", "年度 = '" & 年度 & "' And 都道府県番号 = " & 都道府県 & " And 保険者番号 = " & 保険者 & " And DIV = 4", ""))
                    SQLSTR += ",Y2110 =  " & (Refer2("様式Y11", "Y210", "年度 = '" & 年度 & "' And 都道府県番号 = " & 都道府県 & " And 保険者番号 = " & 保険者 & " And DIV = 4", ""))
                    SQLSTR += ",Y2111 =  " & (Refer2("様式Y11", "Y211", "年度 = '" & 年度 & "' And 都道府県番号 = " & 都道府県 & " And 保険者番号 = " & 保険者 & " And DIV = 4", ""))
                    SQLSTR += ",Y2112 =  " & (Refer2("様式Y11", "Y212", "年度 = '" & 年度 & "' And 都道府県番号 = " & 都道府県 & " And 保険者番号 = " & 保険者 & " And DIV = 4", ""))
                    SQLSTR += ",Y2116 =  " & (Refer2("様式Y11", "Y216", "年度 = '" & 年度 & "' And 都道府県番号 = " & 都道府県 & " And 保険者番号 = " & 保険者 & " And DIV = 4", ""))
                    SQLSTR += ",Y2117 =  " & (Refer2("様式Y11", "Y217", "年度 = '" & 年度 & "' And 都道府県番号 = " & 都道府県 & " And 保険者番号 = " & 保険者 & " And DIV = 4", ""))

                    ' As in 変Y141更, null text columns are rewritten as empty strings with their
                    ' quotes doubled.
                    SQLSTR += ",Y1000 = '" & y1000.Replace("'", "''") & "'"
                    SQLSTR += ",Y1100 = '" & y1100.Replace("'", "''") & "'"
                    SQLSTR += ",Y1200 = '" & y1200.Replace("'", "''") & "'"
                    SQLSTR += ",Y1300 = '" & y1300.Replace("'", "''") & "'"
                    SQLSTR += ",Y1400 = '" & y1400.Replace("'", "''") & "'"
                    SQLSTR += ",Y1500 = '" & y1500.Replace("'", "''") & "'"
                    ' 省令8条 takes the 変更 column of 算定省令, keyed by NENDO, TCD and HCD. Its quotes
                    ' are doubled because it is embedded as a text literal.
                    SQLSTR += ",省令8条 =  '" & Replace(Refer("算定省令", "変更", "NENDO = '" & 年度 & "' And TCD = " & 都道府県 & " And HCD = " & 保険者, ""), "'", "''") & "'"

                    SQLSTR += " where PKSEQ = " & dr("tb1_PKSEQ") & ";"

                    _database.ExecuteSql(SQLSTR)

                Loop

            End If

            ' True is reached only when every selected Y12 row has been updated without an
            ' exception.
            flag = True

        Catch oExcept As Exception
            Throw New Exception("変Y142更 " & oExcept.Message, oExcept)
        Finally
            If dr IsNot Nothing Then dr.Dispose()

        End Try

        Return flag

    End Function
#End Region

End Class
